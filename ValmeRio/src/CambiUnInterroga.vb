' Lists exchange-rate periods from table CambiUN in a grid, flags overlapping, duplicate or
' rateless periods, and converts a typed amount by the chosen rate. Ridimensiona is the single
' query-and-rebind routine: the currency combo, the Inizio field, the error checkbox and the
' delete key each update the shared fields IsoValuta, DataComodo or Absolute_Position, then call
' it. Visualizza copies the current grid row into the edit fields. Inizio_Leave looks up one row
' by exact start date through an ADODB recordset and narrows the grid to that month onward. Most
' handlers run under On Error Resume Next, so failing steps are skipped rather than reported.
Imports ADODB
Imports System.Data.SqlClient


Friend Class CambiUnInterroga
	Inherits System.Windows.Forms.Form
    Public WithEvents Elenco As New DataTable
    ''' <summary>
    ''' Currency code used by Ridimensiona as the isoValuta filter; set from the combo or from the
    ''' grid row.
    ''' </summary>
    Dim IsoValuta As String

    Dim Command As New System.Data.SqlClient.SqlCommand
	Dim StringaExportDataGrid1 As String
	''' <summary>
	''' ID of the CambiUN row whose values are shown in the edit fields.
	''' </summary>
	Dim C_cambio As Double

    Dim ImportoConVirgola As String
    Dim valida As Boolean
    Dim Val_Data As String
    ''' <summary>
    ''' Grid row index saved before a reload so Ridimensiona can scroll back to and select the same
    ''' row.
    ''' </summary>
    Dim Absolute_Position As Double
    ''' <summary>
    ''' Lower bound for the start date filter in Ridimensiona; rows must start strictly after it.
    ''' </summary>
    Dim DataComodo As Date
    Private WithEvents ShowAllLabel As New System.Windows.Forms.ToolStripStatusLabel("Show &All")

	''' <summary>
	''' Commits a combo selection, then reloads the grid filtered to that currency and moves focus
	''' to the start date.
	''' </summary>
	Private Sub DCValute_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCValute.SelectionChangeCommitted
        If DCValute.SelectedValue Is Nothing Then Exit Sub
		IsoValuta = DCValute.SelectedValue
        IsoValuta = Trim(IsoValuta)
		DCValute.Text = IsoValuta
        Trim(DCValute.SelectedText)
        On Error Resume Next
        Ridimensiona()
        Inizio.Focus()
	End Sub

    Private Sub DCValute_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DCValute.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter (13) or Tab (9) commits the typed currency text the same way as a list selection.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            IsoValuta = Trim(DCValute.Text)
            On Error Resume Next
            Absolute_Position = DataGrid1.CurrentRow.Index
            Ridimensiona()
            Inizio.Focus()
        End If
	End Sub

	Private Sub DCValute_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCValute.Enter
		With DCValute
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub Command35_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command35.Click
        Me.Close()
	End Sub

	''' <summary>
	''' Double-clicking a row loads it into the edit fields and resets the converted amount to 0.00.
	''' </summary>
	Private Sub DataGrid1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick
        Visualizza()
        Importo.Focus()
        ImportoEuro.Text = FormatNumber(0, 2)
    End Sub

    ''' <summary>
    ''' Captions are translated before the first grid load, and the currency list is filled after
    ''' it.
    ''' </summary>
    Private Sub CambiUnInterroga_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error Resume Next
        TraduciFormCambiUnInterroga()

        Ridimensiona()
        CaricaDcValute()
	End Sub

	Private Sub Ridimensiona()

        On Error Resume Next

        ' Unless the error filter is ticked, the grid is reloaded only when IsNt does not flag
        ' IsoValuta.
        If IsNt(IsoValuta) And CheckErr.CheckState <> CheckState.Checked Then
            Exit Sub
        End If

        sql = "SELECT "
        sql = sql & vbCrLf & " ID"
        sql = sql & vbCrLf & " ,IsoValuta"
        sql = sql & vbCrLf & " ,Inizio"
        sql = sql & vbCrLf & " ,Fine"
        sql = sql & vbCrLf & " ,Tasso"
        ' CheckE is 'ERR' when another row has the same currency and the same start date.
        sql = sql & vbCrLf & ", CASE WHEN  (SELECT  COUNT(Inizio)  FROM   CambiUN CIE WHERE Isovaluta = CambiUN.Isovaluta AND Inizio = CambiUN.Inizio) > 1 THEN 'ERR' ELSE '' END AS CheckE"
        ' Err_date is 'Date Error' when the latest end among earlier-starting rows of the same
        ' currency reaches or passes this start, meaning the periods overlap; otherwise 'Missing
        ' Rate' when the rate is 0 or 1.
        sql = sql & vbCrLf & ", CASE WHEN "
        sql = sql & vbCrLf & "         (SELECT MAX(Fine)  From  cambiUN AS CD1 "
        sql = sql & vbCrLf & "              Where  (Inizio <  cambiUN.Inizio) "
        sql = sql & vbCrLf & "              And (isoValuta =  cambiUN.isoValuta))  "
        sql = sql & vbCrLf & " >= cambiUN.Inizio  "
        sql = sql & vbCrLf & " Then 'Date Error' "
        sql = sql & vbCrLf & " WHEN "
        sql = sql & vbCrLf & "        tasso = 1 Or tasso =0  Then 'Missing Rate'"
        sql = sql & vbCrLf & " ELSE '' END AS Err_date"
        sql = sql & vbCrLf & " ,IdValuta"
        sql = sql & vbCrLf & " ,IdProgetto"
        sql = sql & vbCrLf & " ,IdSede"
        sql = sql & vbCrLf & " ,TassoCalcolato"
        sql = sql & vbCrLf & " FROM  CambiUN"
        Dim LunghezzaSql As Integer
        LunghezzaSql = Len(sql)
        If Not IsNt(IsoValuta) Then
            ' The search starts at the end of the base query so the "Where" words inside its CASE
            ' subqueries are skipped. Only a where clause appended below is found: the first
            ' filter adds " where ", and each later one adds " and ".
            If InStr(LunghezzaSql, LCase(sql), "where") = 0 Then

                sql = sql & vbCrLf & " where "

            Else
                sql = sql & vbCrLf & " and "
            End If
            sql = sql & vbCrLf & " isoValuta = " & "'" & Replace(IsoValuta, "'", "''") & "'"
        End If

        If Not IsNt(DataComodo) Then

            If InStr(LunghezzaSql, LCase(sql), "where") = 0 Then
                sql = sql & vbCrLf & " where "
            Else
                sql = sql & vbCrLf & " and "
            End If
            ' StringaData formats DataComodo for the SQL text, so only periods starting after that
            ' day are listed.
            sql = sql & vbCrLf & " inizio > " & StringaData(DataComodo)
        End If

        If CheckErr.CheckState = CheckState.Checked Then

            If InStr(LunghezzaSql, LCase(sql), "where") = 0 Then
                sql = sql & vbCrLf & " where "
            Else
                sql = sql & vbCrLf & " and "
            End If
            ' In error mode a row is kept if it is a duplicate start, or if it overlaps an earlier
            ' period. Because AND binds tighter than OR, the year-after-2017 condition limits only
            ' the overlap branch.
            sql = sql & vbCrLf & " ((SELECT Count(inizio) FROM CambiUN CIE Where Isovaluta=CambiUN.Isovaluta and Inizio=CambiUN.Inizio) > 1"
            sql = sql & vbCrLf & " OR"
            sql = sql & vbCrLf & " (SELECT MAX(Fine)  From  cambiUN AS CD1   "
            sql = sql & vbCrLf & "    Where (Inizio <  cambiUN.Inizio)  And (isoValuta =  cambiUN.isoValuta))"
            sql = sql & vbCrLf & "  >= cambiUN.Inizio" & " AND Year(cambiUN.inizio) > 2017)"
        End If
        sql = sql & vbCrLf & "  ORDER BY isoValuta,Inizio,Fine, ID"
        Apri_Cs()

        Dim tb1 As New DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql
        StringaExportDataGrid1 = Command.CommandText
        tb1.Clear()
        ' Load reads every row into tb1, so the grid keeps its data after the connection is closed
        ' below.
        tb1.Load(Command.ExecuteReader)

        Command.Dispose()
        DataGrid1.InitializeLifetimeService()

        Dim bs1 As BindingSource = New BindingSource(tb1, Nothing)

        DataGrid1.ReadOnly = False
        DataGrid1.DataSource = bs1

        If Not (DataGrid1.DataSource Is Nothing) Then

            For Each C As DataGridViewColumn In DataGrid1.Columns
                ' Each column's header is wrapped in an auto-filter header cell, and the cell font
                ' is set to 10.2 pixels.
                C.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(C.HeaderCell)
                C.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid1.AutoResizeColumns()
        DataGrid1.RowTemplate.Height = 19

        Cs_close(cs, Command)

        DataGrid1.ReadOnly = True

        ' Column positions follow the SELECT order: 0 ID is hidden, 1–4 are currency, from, to and
        ' rate, 5–6 are the two error flags, and 7 onward are hidden.
        DataGrid1.Columns(0).Visible = False

        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True
        Next

        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).HeaderText = "Iso Valuta"
        DataGrid1.Columns(1).Width = 40

        DataGrid1.Columns(2).HeaderText = "From"
        DataGrid1.Columns(2).Width = 70

        DataGrid1.Columns(3).Width = 70
        DataGrid1.Columns(3).HeaderText = "Up to"

        DataGrid1.Columns(4).Width = 90
        ' The rate is shown with six decimals, matching the format Visualizza puts into Tasso.
        DataGrid1.Columns(4).DefaultCellStyle.Format = "#,##0.000000"
        DataGrid1.Columns(4).HeaderText = "Exchange rate "
        For i = 2 To 4
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next

        For i = 7 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).Visible = False
        Next

        TraduciFormDataGrid_cambiUnInterroga()

        ' Restores the saved position. For example, with Absolute_Position 10, row 9 becomes the
        ' first visible row and the only one selected after the others are cleared.
        If Not IsNt(Absolute_Position) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = Absolute_Position - 1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(Absolute_Position - 1).Selected = True
        End If
    End Sub

	''' <summary>
	''' Clears the current record ID, the currency filter and the three period fields.
	''' </summary>
	Private Sub Azzera()
		C_cambio = 0
		IsoValuta = ""
        Inizio.Text = ""
        Fine.Text = ""
		Tasso.Text = ""
        On Error Resume Next

    End Sub

	Private Sub CambiUnInterroga_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Close_rrcd()
        Back_Form()
	End Sub

	''' <summary>
	''' Each cell is read by column name, so the grid column order does not matter here. Empty cells
	''' leave the matching field unchanged, except the currency, which is cleared.
	''' </summary>
	Private Sub Visualizza()
		On Error Resume Next
		If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("ID").Value) Then
			C_cambio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("ID").Value
		End If
		If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IsoValuta").Value) Then
			IsoValuta = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IsoValuta").Value
            IsoValuta = Trim(IsoValuta)
            DCValute.Text = IsoValuta
        Else
            IsoValuta = ""
		End If
		If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Inizio").Value) Then
			Inizio.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Inizio").Value
        End If
		If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Fine").Value) Then
			Fine.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Fine").Value
		End If
		If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Tasso").Value) Then
			Tasso.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Tasso").Value, 6)
		End If

        ' Saves the row so the next Ridimensiona reselects it.
        Absolute_Position = DataGrid1.CurrentRow.Index
    End Sub

    Private Sub Importo_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Importo.Enter
        With Importo
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Importo_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Importo.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True

            ' Non-numeric input becomes 0.00; numeric input is passed through ControllaVirgola and
            ' then shown with two decimals.
            If IsNumeric(Importo.Text) Then
                ImportoConVirgola = Importo.Text
                ControllaVirgola(ImportoConVirgola)
                Importo.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Importo.Text = FormatNumber(0, 2)
            End If

            If Not IsNt(Tasso.Text) Then
                ' The converted amount is amount divided by rate, rounded to two decimals. For
                ' example, 150 at rate 1.5 gives 100.00.
                ImportoEuro.Text = FormatNumber(Math.Round((CDbl(Importo.Text) + 0) / (CDbl(Tasso.Text) + 0), 2), 2)
                With Importo
                    .Select(0, Len(.Text))
                End With
            End If

        End If

    End Sub

    ''' <summary>
    ''' Entering the start field reloads the grid first, keeping the current row, then clears the
    ''' end date and zeroes the rate so a new lookup starts from empty values.
    ''' </summary>
    Private Sub Inizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Inizio.Enter
        On Error Resume Next
        Absolute_Position = DataGrid1.CurrentRow.Index
        Ridimensiona()
        Fine.Text = ""
        ' The literal uses a comma as the decimal separator.
        Tasso.Text = "0,000000"
        With Inizio
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Inizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Inizio.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter or Tab skips straight to the amount field; the lookup happens in Inizio_Leave.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            Importo.Focus()
        End If
    End Sub
    Private Sub Inizio_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Inizio.Leave
        Val_Data = Inizio.Text
        ' Formatta_data sets valida and may rewrite Val_Data. Invalid non-empty input keeps focus
        ' in the field with its text selected.
        Formatta_data(Val_Data, valida)
        If Not valida And Not IsNt(Val_Data) Then
            With Inizio
                .Select(0, Len(.Text))
            End With
            Inizio.Focus()
            Exit Sub
        ElseIf valida Then
            Inizio.Text = Val_Data
        End If
        If Not IsNt(DCValute.Text) And Not IsNt(Inizio.Text) Then
            DataComodo = DateSerial(Year(Inizio.Text), Month(Inizio.Text), 1)
            TblInput = "Select "
            TblInput += " * from CambiUN"
            TblInput += " where "
            TblInput += " inizio = "
            ' CONVERT style 102 reads the yyyy-m-d text as a date, so the match does not depend on
            ' the client's date format.
            TblInput += " CONVERT(DATETIME, '" & Year(Inizio.Text) & "-" & Month(Inizio.Text) & "-" & Day(Inizio.Text) & "', 102)"

            If Not IsNt(Trim(DCValute.Text)) Then
                TblInput = TblInput & " and "
                TblInput = TblInput & " isoValuta =  " & "'" & Replace(Trim(DCValute.Text), "'", "''") & "'"
            End If

            TblInput += " order by "
            TblInput += " isoValuta,inizio"
            ' The recordset opens on the shared connection cn and is closed right after reading
            ' the first match.
            rrcd0.Open(TblInput, cn, cursortype:=ADODB.CursorTypeEnum.adOpenKeyset, locktype:=ADODB.LockTypeEnum.adLockPessimistic)

            ' Only the first match by currency and start is used; with no match, Fine and Tasso
            ' keep the values set on entering the field.
            If Not rrcd0.EOF Then
                C_cambio = rrcd0.Fields("id").Value
                Fine.Text = rrcd0.Fields("Fine").Value
                Tasso.Text = FormatNumber(rrcd0.Fields("Tasso").Value, 6)
            End If
            rrcd0.Close()

            ' Day 0 of the typed month is the last day of the previous month, so a start anywhere
            ' in March lists periods from 1 March onward.
            DataComodo = DateSerial(Year(Inizio.Text), Month(Inizio.Text), 0)
            On Error Resume Next
            Absolute_Position = DataGrid1.CurrentRow.Index
            Ridimensiona()
        End If
    End Sub

    Private Sub CaricaDcValute()
        On Error Resume Next

        ' Grouping by Descrizione gives one combo entry per currency text, using its lowest ID;
        ' null descriptions are excluded.
        sql = "SELECT Min(id) as Id, Descrizione as Isovaluta "
        sql = sql & " FROM  Valute where not Descrizione is null group by Descrizione "
        sql = sql & " order BY Descrizione"
        CaricaCB(DCValute, sql, "IsoValuta", "IsoValuta")

    End Sub

    Private Sub DataGrid1_KeyUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        On Error Resume Next

        If DataGrid1 Is Nothing Then Exit Sub

        ' F12 resets every row, and the template for new rows, to a height of 19.
        If eventArgs.KeyCode = Keys.F12 Then

            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next

        ElseIf eventArgs.KeyCode = Keys.D Then
            If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("ID").Value) Then
                Dim comodoID As Double
                comodoID = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("ID").Value
                sql = "Delete from CambiUN " & "where ID =" & comodoID
                cn.Execute(sql)
                Ridimensiona()
            End If

        Else

        End If

    End Sub
    Private Sub CheckErr_CheckedChanged(sender As Object, e As EventArgs) Handles CheckErr.CheckedChanged
        ' Only ticking reloads the grid; unticking leaves the error-only list until another action
        ' calls Ridimensiona.
        If CheckErr.CheckState = CheckState.Checked Then Ridimensiona()
    End Sub

    Private Sub TraduciFormCambiUnInterroga()
        On Error Resume Next

        Dim passa As String
        passa = Id_LinguaClient

        ' Captions follow the client language code; any code other than EN, ES, PO or FR gets the
        ' Italian texts.
        Select Case passa

            Case "EN"
                CheckErr.Text = "Check ERR"
                Label1.Text = "Amount"
                Label2.Text = "Currency"
                Label25.Text = "Exchange rate UN to USD"
                Label3.Text = "From"
                Label4.Text = "To"
                Label5.Text = "Exchange-rate"
                Label6.Text = "Amount Conv."
            Case "ES"
                CheckErr.Text = "Verifique ERRO"
                Label1.Text = "Quantia"
                Label2.Text = "Moeda"
                Label25.Text = "Cambio UN a USD"
                Label3.Text = "De"
                Label4.Text = "Para"
                Label5.Text = "T. de cambio"
                Label6.Text = "Valor conv."
            Case "PO"
                CheckErr.Text = "Verificar error"
                Label1.Text = "Cantidad"
                Label2.Text = "Divisa"
                Label25.Text = "Taxa de câmbio UN para USD"
                Label3.Text = "De"
                Label4.Text = "A"
                Label5.Text = "Taxa de câmbio"
                Label6.Text = "Cantidad conv."
            Case "FR"
                CheckErr.Text = "Vérifier ERR"
                Label1.Text = "Montant"
                Label2.Text = "Devise"
                Label25.Text = "Taux de change UN à USD"
                Label3.Text = "Depuis"
                Label4.Text = "À"
                Label5.Text = "Taux de change"
                Label6.Text = "Montant Conv."
            Case Else
                CheckErr.Text = "Contr.ERR"
                Label1.Text = "Importo"
                Label2.Text = "Valuta"
                Label25.Text = "Tasso Cambio UN in USD"
                Label3.Text = "Dal"
                Label4.Text = "Al"
                Label5.Text = "Tasso di Cambio"
                Label6.Text = "Importo Conv."
        End Select

    End Sub

End Class
