''' <summary>
''' Lets the user browse and check the exchange rates stored in table CambiUIC, and convert an
''' amount with a chosen rate. Choosing a currency, entering a start date or ticking CheckErr makes
''' Ridimensiona rebuild its SQL query and load the rows into DataGrid1. Each row carries flags for
''' duplicated or overlapping periods, for end dates that are not the month end, and for rates of 0
''' or 1. Double-clicking a row copies it into the edit boxes through Visualizza, and pressing Enter
''' in Importo divides the amount by the rate shown. The class-level IsoValuta and Absolute_Position
''' carry the current currency and the last viewed row between these handlers, so a reload can
''' filter by currency and scroll back.
''' </summary>
Friend Class CambiUICInterroga
    Inherits System.Windows.Forms.Form
    Dim IsoValuta As String
    ''' <summary>
    ''' Reused command object; Ridimensiona replaces it with cs.CreateCommand on every reload.
    ''' </summary>
    Dim Command As New SqlClient.SqlCommand
    ''' <summary>
    ''' Keeps the text of the last query used to fill DataGrid1.
    ''' </summary>
    Dim StringaExportDataGrid1 As String
    ''' <summary>
    ''' idautonumber of the rate row last shown, taken from the grid row or from the start-date
    ''' lookup in Inizio_Leave.
    ''' </summary>
    Dim C_cambio As Double
    Dim ImportoConVirgola As String

    Dim valida As Boolean

    Dim Val_Data As String
    ''' <summary>
    ''' Zero-based grid index of the row last copied by Visualizza; Ridimensiona and Azzera subtract
    ''' one from it to scroll and select after a reload.
    ''' </summary>
    Dim Absolute_Position As Double
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")
    ''' <summary>
    ''' Takes the committed list value, trimmed, as the currency, reloads the grid and moves to the
    ''' start date; with no selected value nothing changes.
    ''' </summary>
    Private Sub DCValute_SelectionChangeCommitted(sender As Object, e As System.EventArgs) Handles DCValute.SelectionChangeCommitted
        If Me.DCValute.SelectedValue Is Nothing Then

            Exit Sub
        End If

        IsoValuta = Me.DCValute.SelectedValue

        IsoValuta = Trim(IsoValuta)
        Me.DCValute.Text = IsoValuta
        Dim DCSelText As String = Trim(Me.DCValute.SelectedText)

        ' Errors from here on are skipped, so focus still reaches Inizio if the reload fails.
        On Error Resume Next
        Ridimensiona()

        Inizio.Focus()
    End Sub
    Private Sub DCValute_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DCValute.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Enter (13) or Tab (9) accept the typed text as the currency, even when it is not one of
        ' the listed values. The key is marked handled, so the box does not act on it a second
        ' time.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True


            IsoValuta = Trim(DCValute.Text)
            On Error Resume Next
            Ridimensiona()
            Inizio.Focus()
        End If
    End Sub
    Private Sub DCValute_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCValute.Enter

        With DCValute
            ' Selecting the whole text lets a new code overwrite the old one at the first
            ' keystroke.
            DCValute.Select(0, Len(DCValute.Text))

        End With
    End Sub

    Private Sub Command35_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command35.Click
        Me.Close()
    End Sub
    Private Sub DataGrid1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick
        ' Copies the clicked row into the edit boxes and clears the converted amount, because it
        ' belonged to the previous rate.
        Visualizza()
        Importo.Focus()
        ImportoEuro.Text = FormatNumber(0, 2)
    End Sub
    Private Sub CambiUICInterroga_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        TraduciFormCambiUicInterroga()
        On Error Resume Next
        ' Errors from filling the list or loading the grid are skipped so the form still opens;
        ' Ridimensiona returns early while no currency is set and CheckErr is unchecked.
        CaricaDcValute()
        Ridimensiona()

    End Sub
    ''' <summary>
    ''' Builds the rate query from the current currency, the start date box and CheckErr, runs it on
    ''' cs into a DataTable and binds it to DataGrid1 with auto-filter headers and fixed formatting,
    ''' then scrolls back to the remembered row.
    ''' </summary>
    Private Sub Ridimensiona()
        On Error Resume Next

        ' Without a currency or the error check there is no filter, so nothing is loaded instead
        ' of the whole table.
        If IsNt(IsoValuta) And CheckErr.CheckState <> CheckState.Checked Then
            Exit Sub
        End If
        sql = "SELECT "
        sql = sql & vbNewLine & " idautonumber,"
        sql = sql & vbNewLine & " isoValuta,"
        sql = sql & vbNewLine & " inizio,"
        sql = sql & vbNewLine & " fine,"
        sql = sql & vbNewLine & " tasso  "

        ' CheckE is 'Doubled' when another row of the same currency has the same start, or the
        ' same end while the start day is not the 31st.
        sql = sql & vbNewLine & ", CASE WHEN  (SELECT  COUNT(Inizio)  FROM   cambiUIC CIE WHERE Isovaluta = cambiUIC.Isovaluta AND Inizio = cambiUIC.Inizio) > 1 THEN 'Doubled'"
        sql = sql & vbNewLine & "  WHEN   (Select  COUNT(Fine)  FROM   cambiUIC CIE WHERE Isovaluta = cambiUIC.Isovaluta And Fine = cambiUIC.Fine and not Day(inizio) = 31) > 1 Then 'Doubled' "
        sql = sql & vbNewLine & "ELSE '' END AS CheckE"
        ' Err_date takes the first matching label. 'Date Error' means an earlier-starting row of
        ' that currency ends on or after this start. 'Wrong End Date' means the end is not EOMONTH
        ' of the start, for example a row ending on the 15th. 'Missing Rate' means a rate of 0 or
        ' 1.
        sql = sql & vbNewLine & ", CASE WHEN "
        sql = sql & vbNewLine & "         (SELECT MAX(Fine)  From  cambiUIC AS CD1 "
        sql = sql & vbNewLine & "              Where  (Inizio <  cambiUIC.Inizio) "
        sql = sql & vbNewLine & "              And (isoValuta =  cambiUIC.isoValuta))  "
        sql = sql & vbNewLine & " >= cambiUIC.Inizio AND NOT  (Day(Inizio) =31) "
        sql = sql & vbNewLine & " Then 'Date Error' "
        sql = sql & vbNewLine & " WHEN "
        sql = sql & vbNewLine & "      Fine  <> EOMONTH(Inizio)  Then 'Wrong End Date'"
        sql = sql & vbNewLine & " WHEN "
        sql = sql & vbNewLine & "        tasso = 1 Or tasso =0  Then 'Missing Rate'"
        sql = sql & vbNewLine & " ELSE '' END AS Err_date"
        sql = sql & vbNewLine & " FROM  CambiUIC "
        ' Length of the query before any WHERE clause, used below as the starting point of the
        ' search.
        Dim Lenori As Integer = Len(sql)
        If Not IsNt(IsoValuta) Then
            sql = sql & vbNewLine & " where isoValuta = @IsoValuta"
        End If
        If Not IsNt(Me.Inizio.Text) Then
            ' The subqueries above already contain "where", so the search starts at Lenori and
            ' finds only a clause added after them, choosing between "and" and "where".
            If InStr(Lenori, LCase(sql), "where") Then
                sql = sql & vbNewLine & " and "
            Else
                sql = sql & vbNewLine & " where "
            End If
            ' The date literal comes from MaggioreStringaData; the comparison is strict, so a row
            ' starting exactly on the entered date is left out.
            sql = sql & vbNewLine & "  inizio > " & ModuliUniversali.MaggioreStringaData(Me.Inizio.Text)
        End If
        ' With CheckErr ticked, only rows with a duplicated start or an overlap with an earlier
        ' period are kept; wrong end dates and missing rates are not part of this filter.
        If CheckErr.CheckState = CheckState.Checked Then
            If InStr(Lenori, LCase(sql), "where") Then
                sql = sql & vbNewLine & " and "
            Else
                sql = sql & vbNewLine & " where "
            End If
            sql = sql & vbNewLine & " ((SELECT Count(inizio) FROM CambiUic CIE Where Isovaluta=CambiUic.Isovaluta and Inizio=CambiUic.Inizio) > 1"
            sql = sql & vbNewLine & " OR"

            sql = sql & vbNewLine & " (SELECT MAX(Fine)  From  cambiUIC AS CD1   "
            sql = sql & vbNewLine & "    Where (Inizio <  cambiUIC.Inizio)  And (isoValuta =  cambiUIC.isoValuta))"
            sql = sql & vbNewLine & "  >= cambiUIC.Inizio AND NOT  (Day(Inizio) =31))"
        End If

        ' Sorting by currency and dates puts duplicates and overlaps next to each other.
        sql = sql & vbNewLine & " ORDER BY isoValuta,Inizio,Fine, idautonumber"
        Apri_Cs()

        Dim r As New DataTable
        Command = cs.CreateCommand()
        With Command
            .CommandText = sql
            If Not IsNt(IsoValuta) Then
                ' The parameter is added only when the WHERE text above contains @IsoValuta, so
                ' the two always match.
                .Parameters.AddWithValue("@IsoValuta", IsoValuta)
            End If
            StringaExportDataGrid1 = .CommandText

            r.Clear()
            r.Load(.ExecuteReader)
            Command.Dispose()
        End With


        DataGrid1.InitializeLifetimeService()
        Dim bs As New BindingSource(r, Nothing)

        DataGrid1.ReadOnly = False


        DataGrid1.DataSource = bs

        If Not DataGrid1.DataSource Is Nothing Then
            For Each col As DataGridViewColumn In Me.DataGrid1.Columns
                ' Each header is wrapped in an auto-filter header cell so the user can filter
                ' columns in the grid.
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
                col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If

        DataGrid1.AutoResizeColumns()
        DataGrid1.RowTemplate.Height = 19
        Cs_close(cs, Command)

        DataGrid1.ReadOnly = True
        On Error Resume Next
        ' Indexes follow the SELECT order: 0 idautonumber (hidden), 1 currency, 2 start, 3 end, 4
        ' rate; CheckE and Err_date keep their default settings.
        DataGrid1.Columns(0).Visible = False
        For i = 0 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).ReadOnly = True

        Next
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).HeaderText = "Iso Valuta"
        DataGrid1.Columns(1).Width = 40
        DataGrid1.Columns(2).HeaderText = "From"
        DataGrid1.Columns(2).Width = 100
        DataGrid1.Columns(3).Width = 100
        DataGrid1.Columns(3).HeaderText = "Up to"
        DataGrid1.Columns(4).Width = 120
        ' A rate of 1234.5 is shown as 1,234.5000, using the culture's separators.
        DataGrid1.Columns(4).DefaultCellStyle.Format = "#,##0.0000"
        DataGrid1.Columns(4).HeaderText = "Exchange rate "
        For i = 2 To 4
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next


        Call TraduciFormDataGrid_CambiUICInterroga()
        ' Restores the remembered row after the reload: it scrolls to index Absolute_Position - 1,
        ' clears the selection on the top row and on row 0, then selects that row; errors from
        ' indexes out of range are skipped.
        If Not IsNt(Absolute_Position) Then

            DataGrid1.FirstDisplayedScrollingRowIndex = Absolute_Position - 1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(Absolute_Position - 1).Selected = True

        End If

    End Sub
    ''' <summary>
    ''' Clears the currency, the dates, the rate and the current id, then reselects the remembered
    ''' grid row the same way Ridimensiona does.
    ''' </summary>
    Private Sub Azzera()

        C_cambio = 0
        IsoValuta = ""
        Me.Inizio.Text = ""
        Me.Fine.Text = ""
        Me.Tasso.Text = ""
        On Error Resume Next
        If Not IsNt(Absolute_Position) Then

            DataGrid1.FirstDisplayedScrollingRowIndex = Absolute_Position - 1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(Absolute_Position - 1).Selected = True

        End If
    End Sub

    Private Sub CambiUICInterroga_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Close_rrcd()
        Back_Form()

    End Sub
    ''' <summary>
    ''' Copies the id, currency, dates and rate of the current grid row into the form. Cells for
    ''' which IsNt holds leave their boxes unchanged, except the currency, which is cleared.
    ''' </summary>
    Private Sub Visualizza()


        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value) Then

            C_cambio = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value

        End If
        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IsoValuta").Value) Then

            IsoValuta = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IsoValuta").Value

            IsoValuta = Trim(IsoValuta)
            Me.DCValute.Text = IsoValuta
        Else
            IsoValuta = ""
        End If


        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Inizio").Value) Then

            Me.Inizio.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Inizio").Value

        End If


        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Fine").Value) Then

            Me.Fine.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Fine").Value

        End If


        If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Tasso").Value) Then

            ' The rate is shown with six decimals here, while the grid shows four.
            Me.Tasso.Text = FormatNumber(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Tasso").Value, 6)

        End If
        ' Saved so that the next reload can scroll back to this row.
        Absolute_Position = DataGrid1.CurrentRow.Index

    End Sub
    Private Sub Importo_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Importo.Enter

        With Importo
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Importo_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Importo.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Only Enter converts. A non-numeric amount becomes 0.00; otherwise ControllaVirgola
        ' processes the text before it is formatted with two decimals.
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNumeric(Me.Importo.Text) Then
                ImportoConVirgola = Me.Importo.Text
                ControllaVirgola(ImportoConVirgola)
                Me.Importo.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Me.Importo.Text = FormatNumber(0, 2)
            End If
            If Not IsNt(Me.Tasso.Text) Then
                ' Adding 0 turns the text into a number. The amount is divided by the rate, so 100
                ' with a rate of 1.25 gives 80.00.
                Me.ImportoEuro.Text = FormatNumber(Math.Round((Me.Importo.Text + 0) / (Me.Tasso.Text + 0), 2), 2)
                With Me.Importo
                    .Select(0, Len(.Text))
                End With
            End If
        End If
    End Sub

    Private Sub Inizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Inizio.Enter

        On Error Resume Next
        ' Entering the start date clears the end date and the rate, so values from the previous
        ' row do not stay beside a new date.
        Me.Fine.Text = ""
        Me.Tasso.Text = "0,000000"
        With Inizio
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Inizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Inizio.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Select Case KeyAscii
            ' Enter or Tab in the start date jump straight to the amount box.
            Case 13, 9
                eventArgs.Handled = True
                Me.Importo.Focus()

        End Select

    End Sub
    ''' <summary>
    ''' Checks and normalises the typed start date through Formatta_data. If a currency is set, it
    ''' then looks up the CambiUIC row that starts on exactly that date, fills the end date, rate
    ''' and C_cambio from it, and reloads the grid.
    ''' </summary>
    Private Sub Inizio_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Inizio.Leave
        Dim DataSelected As Date
        Val_Data = Me.Inizio.Text
        Call Formatta_data(Val_Data, valida)
        ' A non-empty date that Formatta_data rejects sends focus back with the text selected for
        ' correction.
        If valida = False And Not IsNt(Val_Data) Then

            With Inizio
                .Select(0, Len(.Text))
            End With

            Me.Inizio.Focus()

        Else
            If valida = True Then


                Me.Inizio.Text = Val_Data

            End If
        End If




        If Not IsNt(Me.DCValute.Text) And Not IsNt(Me.Inizio.Text) Then
            DataSelected = DateSerial(Year(Me.Inizio.Text), Month(Me.Inizio.Text), 1)
            TblInput = "Select "
            TblInput = TblInput & " * from CambiUIC"
            TblInput = TblInput & " where "

            TblInput = TblInput & " inizio = "
            ' The date is sent as year-month-day through CONVERT style 102, so the query does not
            ' depend on the client's date order.
            TblInput = TblInput & " CONVERT(DATETIME, '" & Year(Me.Inizio.Text) & "-" & Month(Me.Inizio.Text) & "-" & Day(Me.Inizio.Text) & "', 102)"
            If Not IsNt(Trim(Me.DCValute.Text)) Then
                TblInput = TblInput & " and "
                ' Single quotes in the currency are doubled so the text stays one SQL string
                ' literal.
                TblInput = TblInput & " isoValuta =  '" & Replace(Trim(Me.DCValute.Text), "'", "''") & "'"
            End If
            TblInput = TblInput & " order by "
            TblInput = TblInput & " isoValuta,inizio"
            rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            ' Only the first matching row is used; with duplicates, the ORDER BY decides which one
            ' that is.
            If Not rrcd0.EOF Then


                C_cambio = rrcd0.Fields("IdAutonumber").Value
                Me.Fine.Text = rrcd0.Fields("Fine").Value
                Me.Tasso.Text = FormatNumber(rrcd0.Fields("Tasso").Value, 6)


            End If
            rrcd0.Close()
            DataSelected = DateSerial(Year(Me.Inizio.Text), Month(Me.Inizio.Text), 0)
            On Error Resume Next ' For empty cmb

            ' Reloads the grid so that it lists rates starting after the date just entered.
            Call Ridimensiona()

        End If

    End Sub
    Private Sub CaricaDcValute()

        On Error Resume Next

        ' One entry per distinct Descrizione, with its lowest id. Both the value and the display
        ' member are the IsovaLuta alias, so the selected value is the description text itself.
        sql = "SELECT Min(id) as Id, Descrizione as Isovaluta  FROM " _
          & " Valute where not Descrizione is null" _
          & " group by Descrizione " _
          & " order BY Descrizione"


        Call CaricaValoriControlli.CaricaCB(DCValute, sql, "IsoValuta", "IsoValuta")

    End Sub
    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        Dim dataid As Double
        On Error Resume Next

        If DataGrid1 Is Nothing Then
            Exit Sub
        End If
        ' KeyCode 123 is F12. It sets the rows shown, and rows created later, to height 19.
        If eventArgs.KeyCode = 123 Then
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        ElseIf eventArgs.KeyCode = 68 Then
            ' Key code 68 is the D key. It deletes the current row from CambiUIC by its
            ' idautonumber through cn, with no confirmation, then reloads the grid.
            If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idautonumber").Value) Then
                dataid = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idautonumber").Value


                sql = "Delete from CambiUIC where idautonumber =" & dataid
                cn.Execute(sql)
                Call Ridimensiona()

            End If
        Else

        End If
    End Sub

    Private Sub CheckErr_CheckedChanged(sender As Object, e As EventArgs) Handles CheckErr.CheckedChanged
        ' Only ticking the box reloads; unticking leaves the filtered rows until the next reload.
        If CheckErr.CheckState = CheckState.Checked Then

            Call Ridimensiona()
        End If
    End Sub

    ''' <summary>
    ''' Sets the captions from Id_LinguaClient; any code not listed gets the Italian texts.
    ''' </summary>
    Private Sub TraduciFormCambiUicInterroga()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Me.CheckErr.Text = "Check ERR"
                Me.Label1.Text = "Amount"
                Me.Label2.Text = "Currency"
                Me.Label25.Text = "Banca d'Italia"
                Me.Label3.Text = "From"
                Me.Label4.Text = "To"
                Me.Label5.Text = "Exchange-rate"
                Me.Label6.Text = "Amount Conv."
            Case "ES"
                Me.CheckErr.Text = "Verifique ERRO"
                Me.Label1.Text = "Quantia"
                Me.Label2.Text = "Moeda"
                Me.Label25.Text = "Banca d'Italia"
                Me.Label3.Text = "De"
                Me.Label4.Text = "Para"
                Me.Label5.Text = "T. de cambio"
                Me.Label6.Text = "Valor conv."
            Case "PO"
                Me.CheckErr.Text = "Verificar error"
                Me.Label1.Text = "Cantidad"
                Me.Label2.Text = "Divisa"
                Me.Label25.Text = "Banca d'Italia"
                Me.Label3.Text = "De"
                Me.Label4.Text = "A"
                Me.Label5.Text = "Taxa de câmbio"
                Me.Label6.Text = "Cantidad conv."
            Case "FR"
                Me.CheckErr.Text = "Vérifier ERR"
                Me.Label1.Text = "Montant"
                Me.Label2.Text = "Devise"
                Me.Label25.Text = "Banca d'Italia"

                Me.Label3.Text = "Depuis"
                Me.Label4.Text = "À"
                Me.Label5.Text = "Taux de change"
                Me.Label6.Text = "Montant Conv."

            Case Else 'IT
                Me.CheckErr.Text = "Contr.ERR"
                Me.Label1.Text = "Importo"
                Me.Label2.Text = "Valuta"
                Me.Label25.Text = "Banca d'Italia"
                Me.Label3.Text = "Da"
                Me.Label4.Text = "A"
                Me.Label5.Text = "Tasso di Cambio"
                Me.Label6.Text = "Importo Conv."

        End Select

    End Sub
End Class
