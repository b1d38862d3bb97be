' Maintains a per-currency table of monthly exchange rates (CambiUic) from a single form. Choosing
' a currency in DCValute sets IsoValuta, and Ridimensiona reloads the grid with that currency's
' rows plus two computed check columns. Enter or Tab moves the cursor from the currency to the
' start date, the end date and then the rate. Leaving the start date fetches any existing row for
' that currency and start, and Enter on the rate calls Salvataggio, which writes through an ADODB
' recordset and reloads the grid. C_cambio carries the id of the row being edited between these
' steps, and double-clicking a grid row fills it through Visualizza.
Option Strict Off
Option Explicit On
Imports ADODB
Friend Class CambiUic
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Currency shown in the grid and written by Salvataggio; Ridimensiona does nothing while it is
	''' unset.
	''' </summary>
	Dim IsoValuta As String
	Dim Command As SqlClient.SqlCommand = New SqlClient.SqlCommand
	Dim StringaExportDataGrid1 As String
	''' <summary>
	''' idautonumber of the row being edited, set by Visualizza or Inizio_Leave; zero makes
	''' Salvataggio look the row up by currency and start date instead of by id.
	''' </summary>
	Dim C_cambio As Double
	Dim ImportoConVirgola As String
	''' <summary>
	''' Filled by Formatta_data together with Val_Data; the date leave handlers write the text back
	''' only when it comes back true.
	''' </summary>
	Dim valida As Boolean
	Dim Val_Data As String
	''' <summary>
	''' Grid row index recorded by Visualizza so that Ridimensiona can scroll back to and reselect
	''' the same row after a reload.
	''' </summary>
	Dim Absolute_Position As Double
	Public WithEvents Elenco As New DataTable
	Private Sub Command35_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command35.Click
		Me.Close()
	End Sub

	Private Sub DataGrid1_DoubleClick(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick
		' Loads the clicked row into the edit fields and then puts the cursor on the start date,
		' ready for Enter to walk through to the rate.
		Visualizza()
		Inizio.Focus()
	End Sub

	Private Sub DCValute_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCValute.SelectionChangeCommitted
        If DCValute.SelectedValue Is Nothing Then Exit Sub
		' The combo's value is the description text, because CaricaDcValute passes the Isovaluta
		' alias as both column arguments.
		IsoValuta = DCValute.SelectedValue
		IsoValuta = Trim(IsoValuta)
		Me.DCValute.Text = IsoValuta
		Trim(Me.DCValute.SelectedText)
		On Error Resume Next
        Ridimensiona()

		Inizio.Focus()

	End Sub

	Private Sub CaricaDcValute()
		
        On Error Resume Next
		' Grouping by Descrizione yields one entry per description even when Valute holds
		' duplicates; Min(id) only satisfies the grouping.
		sql = "SELECT Min(id) as Id, Descrizione as Isovaluta  FROM  Valute where not Descrizione is null group by Descrizione  order BY Descrizione"
		CaricaCB(DCValute, sql, "IsoValuta", "IsoValuta")
		
	End Sub
	Private Sub DCValute_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCValute.Enter
		With DCValute
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub DCValute_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCValute.KeyPress
		If Asc(e.KeyChar) = System.Windows.Forms.Keys.Enter Or Asc(e.KeyChar) = System.Windows.Forms.Keys.Tab Then
			e.Handled = True
			IsoValuta = Trim(Me.DCValute.Text)
            Ridimensiona()

			Inizio.Focus()
		End If
	End Sub
	Private Sub Fine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Fine.Enter
		' The end date cannot be edited before a valid start date exists.
		If IsNt(Inizio.Text) Or Not IsDate(Inizio.Text) Then
			Inizio.Focus()
			Exit Sub
		End If
		If IsNt(Fine.Text) Then
			' Day 0 of the following month is the last day of the start month: a start in March
			' gives DateSerial(year, 4, 0), which is 31 March. This matches the EOMONTH rule in
			' Ridimensiona's check.
			Fine.Text = DateSerial(Year(Inizio.Text), Month(Inizio.Text) + 1, 0)
		End If
		With Fine
			.Select(0, Len(.Text))
		End With
	End Sub
	Private Sub Fine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Fine.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			Tasso.Focus()
		End If
	End Sub

	Private Sub Fine_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Fine.Leave
		Val_Data = Fine.Text
        Formatta_data(Val_Data, valida)
		' An invalid, non-empty entry keeps the focus here with the text selected; an empty field
		' is allowed to lose focus.
		If valida = False And IsNt(Val_Data) = False Then
			With Fine
				.Select(0, Len(.Text))
			End With
			Fine.Focus()

		ElseIf valida = True Then
			Fine.Text = Val_Data


		End If
	End Sub
    Private Sub CambiUic_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        TraduciFormCambiUic()

        ' Before any currency is chosen, IsoValuta is still unset, so this call returns without
        ' querying.
        Call Ridimensiona()
        On Error Resume Next


        CaricaDcValute()

	End Sub
	
    Private Sub Ridimensiona()
        On Error Resume Next
        If IsNt(IsoValuta) Then Exit Sub

        sql = "SELECT  "
        sql = sql & vbCrLf & " idautonumber,"
        sql = sql & vbCrLf & " isoValuta,"
        sql = sql & vbCrLf & " inizio,"
        sql = sql & vbCrLf & " fine,"
        sql = sql & vbCrLf & " tasso  "
        ' CheckE flags 'Doubled' when more than one row of the same currency shares this start
        ' date. Inside the subquery the unqualified columns belong to CIE, so the second test
        ' counts same-currency rows with this end date while skipping rows that themselves start
        ' on day 31.
        sql = sql & vbCrLf & ", CASE WHEN  (SELECT  COUNT(Inizio)  FROM   cambiUIC CIE WHERE Isovaluta = cambiUIC.Isovaluta AND Inizio = cambiUIC.Inizio) > 1 THEN 'Doubled'"
        sql = sql & vbCrLf & "  WHEN   (Select  COUNT(Fine)  FROM   cambiUIC CIE WHERE Isovaluta = cambiUIC.Isovaluta And Fine = cambiUIC.Fine and not day(inizio) = 31) > 1 Then 'Doubled' "
        sql = sql & vbCrLf & "ELSE '' END AS CheckE"
        sql = sql & vbCrLf & ", CASE WHEN "
        ' Err_date takes the first matching case. 'Date Error' fires when the latest end date
        ' among earlier-starting rows of the currency reaches this start, meaning the periods
        ' overlap, unless this row starts on day 31. Next comes an end that is not the last day of
        ' the start month, then a rate of 0 or 1.
        sql = sql & vbCrLf & "         (" & _
                "SELECT MAX(Fine)  From  cambiUIC AS CD1 " & vbCrLf & _
                "              Where  (Inizio <  cambiUIC.Inizio) " & vbCrLf & _
                "              And (isoValuta =  cambiUIC.isoValuta))  " & vbCrLf & _
                " >= cambiUIC.Inizio AND NOT  (Day(Inizio) =31) "
        sql = sql & vbCrLf & " Then 'Date Error'"
        sql = sql & vbCrLf & " WHEN "
        sql = sql & vbCrLf & "      Fine  <> EOMONTH(Inizio)  Then 'Wrong End Date'"
        sql = sql & vbCrLf & " WHEN "
        sql = sql & vbCrLf & "        tasso = 1 Or tasso =0  Then 'Missing Rate'"
        sql = sql & vbCrLf & " ELSE '' END AS Err_date"


        sql = sql & vbCrLf & " FROM  CambiUic "
        If Not IsNt(IsoValuta) Then
            sql = sql & vbCrLf & " where isoValuta = @IsoValuta"
        End If
        sql = sql & vbCrLf & " ORDER BY isoValuta,Inizio,Fine"
        
        Apri_Cs()
        Dim dt As New DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql
        ' The parameter is always added, and it is used by the where clause built above.
        Command.Parameters.AddWithValue("@IsoValuta", IsoValuta)

        StringaExportDataGrid1 = Command.CommandText
        dt.Clear()
        dt.Load(Command.ExecuteReader())
        Command.Dispose()


        Me.DataGrid1.InitializeLifetimeService()
        Dim bindingSource1 As New BindingSource(dt, Nothing)

        Me.DataGrid1.ReadOnly = False
        Me.DataGrid1.DataSource = bindingSource1
        Dim col As DataGridViewColumn
        If Not DataGrid1.DataSource Is Nothing Then
            For Each col In DataGrid1.Columns
                ' Wraps each header in an auto-filter header cell so the user can filter the grid
                ' by column values.
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)


                col.DefaultCellStyle.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.2!, System.Drawing.GraphicsUnit.Pixel)

            Next col
        End If

        DataGrid1.AutoResizeColumns()
        DataGrid1.RowTemplate.Height = 19

        Cs_close(cs, Command)
        DataGrid1.ReadOnly = True
        On Error Resume Next
        ' Column indexes follow the select order: 0 idautonumber (hidden), 1 currency, 2 start, 3
        ' end, 4 rate; the two check columns keep their default layout.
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
        DataGrid1.Columns(4).DefaultCellStyle.Format = "#,##0.0000"
        DataGrid1.Columns(4).HeaderText = "Exchange rate "
        For i = 2 To 4
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next


        TraduciFormDataGrid_cambiUic()
        ' Scrolls back to the row last loaded by Visualizza and moves the selection there,
        ' replacing the first-row selection the reload creates.
        If Not IsNt(Absolute_Position) Then
            DataGrid1.FirstDisplayedScrollingRowIndex = Absolute_Position
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(Absolute_Position).Selected = True
        End If

    End Sub
    Private Sub Azzera()
        C_cambio = 0
        Inizio.Text = ""
        Fine.Text = ""
        Tasso.Text = ""

    End Sub
    Private Sub Salvataggio()
        ' Both dates must parse; otherwise Errore tells Tasso_KeyPress not to clear the fields.
        If Not IsDate(Inizio.Text) Then
            Risposta = MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Errore = True
            Exit Sub
        End If
        If Not IsDate(Fine.Text) Then
            Risposta = MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Errore = True
            Exit Sub
        End If

        ' A non-numeric rate is saved as zero, which Ridimensiona then reports as 'Missing Rate'.
        If Not IsNumeric(Tasso.Text) Then Tasso.Text = "0,00"


        If IsNt(C_cambio) Then
            ' With no id known, an existing row with this currency and start date is reused, so
            ' saving the same period twice updates it instead of adding a duplicate.
            TblInput = "select * from CambiUic " & _
                        " where Isovaluta ='" & Replace(IsoValuta, "'", "''") & "'" & _
                        " and inizio =" & StringaData(Inizio.Text)
            rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Else
            ' With a known id the row is updated by id, so changing the start date moves that row
            ' instead of creating a new one.
            TblInput = "select * from CambiUic " & _
                        " where idautonumber=" & C_cambio
            rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        End If

        ' From here, errors from field assignment or Update are not raised; they are examined
        ' through Err.Number after Update.
        On Error Resume Next
        ' No matching row means a new record is appended; otherwise the fields overwrite the found
        ' row.
        If rrcd1.EOF Then
            rrcd1.AddNew()
        End If
        rrcd1.Fields("IsoValuta").Value = IsoValuta
        rrcd1.Fields("Inizio").Value = Inizio.Text
        rrcd1.Fields("Fine").Value = Fine.Text
        rrcd1.Fields("Tasso").Value = Tasso.Text

        rrcd1.Update()
        If Err.Number <> 0 Then
            Errore = True
            Risposta = MsgBox(Err.Description, MsgBoxStyle.Critical)
            ' The pending edit is cancelled before closing, so a rejected update leaves the
            ' recordset unchanged.
            rrcd1.CancelUpdate()
            Close_rrcd()
            Exit Sub
        End If

        Close_rrcd()
        On Error Resume Next
        ' Resets the id so the next entry starts as a lookup by currency and start date, then
        ' reloads the grid to show the new check results.
        C_cambio = 0
        Ridimensiona()


    End Sub

	Private Sub CambiUic_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
		Close_rrcd()
        Back_Form()
	End Sub


    Private Sub Inizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Inizio.Enter
        With Inizio
            .Select(0, Len(.Text))
        End With
    End Sub
	Private Sub Inizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Inizio.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			Fine.Focus()
		End If
	End Sub
	Private Sub Inizio_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Inizio.Leave
		Val_Data = Inizio.Text
        Formatta_data(Val_Data, valida)
		If valida = False And IsNt(Val_Data) = False Then
			With Inizio
				.Select(0, Len(.Text))
			End With
			Inizio.Focus()

		ElseIf valida = True Then
			Inizio.Text = Val_Data


		End If

		' Uses the combo text rather than IsoValuta. Matching a stored period loads its end, rate
		' and id so that the following save updates that row.
		If IsNt(DCValute.Text) = False And IsNt(Inizio.Text) = False And IsDate(Inizio.Text) Then
			TblInput = "Select "
			TblInput = TblInput & " * from CambiUic"
			TblInput = TblInput & " where "
			TblInput = TblInput & " isoValuta like " & " '" & Replace(Trim(DCValute.Text), "'", "''") & "'"
			TblInput = TblInput & " and "
			TblInput = TblInput & " inizio = "
            ' The date is rebuilt from its Year, Month and Day parts for CONVERT style 102, so the
            ' query does not depend on the regional date format in the text box.
            TblInput = TblInput & " CONVERT(DATETIME, '" & Year(CDate(Inizio.Text)) & "-" & Month(CDate(Inizio.Text)) & "-" & Day(CDate(Inizio.Text)) & "', 102)"

			rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			If rrcd0.EOF = False Then
				C_cambio = rrcd0.Fields("IdAutonumber").Value
				Fine.Text = rrcd0.Fields("Fine").Value
				Tasso.Text = FormatNumber(rrcd0.Fields("Tasso").Value, 6)
			End If
			rrcd0.Close()
		End If
	End Sub

	Private Sub Tasso_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Tasso.Enter
		On Error Resume Next
		' Shows the rate with six decimals; text that cannot be formatted is left as typed, since
		' the error is ignored.
		Tasso.Text = FormatNumber(Tasso.Text, 6)
		With Tasso
			.Select(0, Len(.Text))
		End With
	End Sub
	Private Sub Tasso_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Tasso.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			If IsNt(Tasso.Text) = False Then
				ImportoConVirgola = Tasso.Text
				' The typed rate goes through ControllaVirgolaSei before being formatted to six
				' decimals.
				ControllaVirgolaSei(ImportoConVirgola)
                Tasso.Text = FormatNumber(ImportoConVirgola, 6)
			End If
			' A rate that is still not numeric keeps the focus here with the text selected, and
			' nothing is saved.
			If Not IsNumeric(Tasso.Text) Then
				With Tasso
					.Select(0, Len(.Text))
				End With
				Exit Sub
			End If
			' Errore is cleared first because Salvataggio sets it only on failure; the fields are
			' cleared and the cursor returns to the currency only after a successful save.
			Errore = False
			Salvataggio()
			If Errore = False Then
				Azzera()
				DCValute.Focus()
			End If

		End If
	End Sub
    Private Sub Visualizza()

        ' Reading CurrentRow fails when the grid has no current row; the error is skipped and the
        ' fields keep their values.
        On Error Resume Next
        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value) Then
            ' Setting C_cambio makes the next save update this grid row by its id.
            C_cambio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value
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


        ' Remembered so the grid returns to this row after the reload that follows a save.
        Absolute_Position = DataGrid1.CurrentRow.Index

    End Sub

	Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		On Error Resume Next
		If DataGrid1 Is Nothing Then Exit Sub

		' F12 resets every row, and the template for new rows, to the standard 19-pixel height.
		If KeyCode = System.Windows.Forms.Keys.F12 Then
			DataGrid1.RowTemplate.Height = 19
			For Each r As DataGridViewRow In DataGrid1.Rows
				r.Height = 19
			Next
			Exit Sub
		End If

	End Sub


    Private Sub TraduciFormCambiUic()
        On Error Resume Next

        ' Captions follow the client language code; any other code falls back to the Italian
        ' captions, and Label25 keeps the same text in every language.
        Select Case Id_LinguaClient
            Case "EN"
                Label2.Text = "Currency"
                Label25.Text = "Banca d'Italia"
                Label3.Text = "From"
                Label4.Text = "To"
                Label5.Text = "Rate"
            Case "ES"
                Label2.Text = "Moneda"
                Label25.Text = "Banca d'Italia"
                Label3.Text = "Del"
                Label4.Text = "A"
                Label5.Text = "Tarifa"

            Case "PO"
                Label2.Text = "Moeda"
                Label25.Text = "Banca d'Italia"
                Label3.Text = "De"
                Label4.Text = "A"
                Label5.Text = "Taxa"

            Case "FR"
                Label2.Text = "Devise"
                Label25.Text = "Banca d'Italia"
                Label3.Text = "De"
                Label4.Text = "Un"
                Label5.Text = "Taux"

            Case Else
                Label2.Text = "Valuta"
                Label25.Text = "Banca d'Italia"
                Label3.Text = "Dal"
                Label4.Text = "Al"
                Label5.Text = "Tasso"

        End Select

    End Sub
End Class
