' A form for browsing and checking InforEuro exchange rates held in cambiInfoEuro and for
' converting an amount with a chosen rate. Picking a currency, leaving the start date, ticking the
' error check box and deleting a row all end in Ridimensiona, which rebuilds the SQL, reloads the
' grid and restores the last selected row. Double-clicking a row copies it into the edit fields
' through Visualizza, and Enter in the amount box divides the amount by that rate. The handlers
' share state through IsoValuta, C_cambio and Absolute_Position, so Visualizza and Inizio_Leave
' must set them before Ridimensiona or the conversion reads them.
Imports VB = Microsoft.VisualBasic
Class CambInfoEuroInterroga
    Dim IsoValuta As String
    ''' <summary>
    ''' Ridimensiona reassigns this from cs.CreateCommand on each refresh and disposes it once the
    ''' rows are read.
    ''' </summary>
    Dim Command As New SqlClient.SqlCommand
    ''' <summary>
    ''' Copy of the SQL last run by Ridimensiona.
    ''' </summary>
    Dim StringaExportDataGrid1 As String
    ''' <summary>
    ''' Id of the row last taken from the grid or found by Inizio_Leave. Azzera resets it to 0.
    ''' </summary>
    Dim C_cambio As Double

    Dim C_Progetto As Double


    Dim ImportoConVirgola As String

    Dim valida As Boolean
    Dim Val_Data As String

    ''' <summary>
    ''' Grid row index saved by Visualizza. Ridimensiona and Azzera scroll back to it after the grid
    ''' is rebound.
    ''' </summary>
    Dim Absolute_Position As Double
    Dim Salvataggio_dati As Boolean
    Dim Errore As Boolean

    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")

    ''' <summary>
    ''' SelectedValue holds the IsoValuta column, because CaricaDcValute binds that column as both
    ''' display and value. It is trimmed and written back before the grid is refreshed.
    ''' </summary>
    Private Sub DCValute_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCValute.SelectionChangeCommitted


        If DCValute.SelectedValue Is Nothing Then Exit Sub

        IsoValuta = DCValute.SelectedValue

        IsoValuta = Trim(IsoValuta)
        DCValute.Text = IsoValuta

        Dim SelValut = Trim(DCValute.SelectedText)

        ' Errors from the refresh or the focus change are swallowed, so a failed query leaves the
        ' old grid in place.
        On Error Resume Next
        Ridimensiona()
        Inizio.Focus()
    End Sub
    ''' <summary>
    ''' Enter (13) or Tab (9) commits typed text as the currency. Setting Handled keeps the key out
    ''' of the text.
    ''' </summary>
    Private Sub DCValute_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCValute.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            e.Handled = True

            IsoValuta = Trim(DCValute.Text)

            On Error Resume Next
            Ridimensiona()
            Inizio.Focus()
        End If
    End Sub
    Private Sub DCValute_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCValute.Enter
        With DCValute
            .Select(0, Len(DCValute.Text))
        End With
    End Sub



    Private Sub Command35_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command35.Click

        Me.Close()
    End Sub
    ''' <summary>
    ''' Clears the previous converted amount to 0.00, because it belonged to the rate of the row
    ''' shown before.
    ''' </summary>
    Private Sub DataGrid1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGridCambi.DoubleClick
        Visualizza()
        Importo.Focus()
        ImportoEuro.Text = FormatNumber(0, 2)
    End Sub
    ''' <summary>
    ''' The order matters: labels are translated first, then the combo is filled, then the grid is
    ''' loaded. Ridimensiona exits early when IsNt reports no currency and CheckErr is unchecked, so
    ''' the grid may stay empty until a currency is picked.
    ''' </summary>
    Private Sub CambInfoEuroInterroga_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load


        TraduciFormCambInfoEuroInterroga()


        On Error Resume Next
        CaricaDcValute()

        Ridimensiona()

    End Sub
    ''' <summary>
    ''' Two computed columns are added to each row. CheckE is 'Doubled' when another row of the same
    ''' currency has the same start date, or the same end date while the start day is not 31.
    ''' Err_date is tested in order. A USD row with tasso 1 gives 'Missing Rate', an EUR row with
    ''' tasso 1.2 gives 'Wrong Rate', and an EUR row with tasso 1 gives 'Not Necessary'.
    ''' </summary>
    Private Sub Ridimensiona()
        Dim LenSql As Integer


        On Error Resume Next
        If IsNt(IsoValuta) And (CheckErr.CheckState <> System.Windows.Forms.CheckState.Checked) Then Exit Sub
        sql = "SELECT "
        sql = sql & vbCrLf & " idautonumber,"
        sql = sql & vbCrLf & " isoValuta,"
        sql = sql & vbCrLf & " inizio,"
        sql = sql & vbCrLf & " fine,"
        sql = sql & vbCrLf & " tasso  "
        sql = sql & vbCrLf & ", CASE WHEN  (SELECT  COUNT(Inizio)  FROM   cambiInfoEuro CIE WHERE Isovaluta = cambiInfoEuro.Isovaluta AND Inizio = cambiInfoEuro.Inizio) > 1 THEN 'Doubled' "
        sql = sql & vbCrLf & "  WHEN   (Select  COUNT(Fine)  FROM   cambiInfoEuro CIE WHERE Isovaluta = cambiInfoEuro.Isovaluta And Fine = cambiInfoEuro.Fine and not Day(inizio) = 31) > 1 Then 'Doubled' "
        sql = sql & vbCrLf & "  ELSE '' END AS CheckE"
        sql = sql & vbCrLf & ", CASE WHEN "
        sql = sql & vbCrLf & "         (SELECT MAX(Fine)  From  cambiInfoEuro AS CD1 "
        sql = sql & vbCrLf & "              Where  (Inizio <  cambiInfoEuro.Inizio) "
        sql = sql & vbCrLf & "              And (isoValuta =  cambiInfoEuro.isoValuta))  "
        ' 'Date Error' means an earlier-starting row of the same currency ends on or after this
        ' row's start. Rows starting on day 31 are exempt.
        sql = sql & vbCrLf & " >= cambiInfoEuro.Inizio AND NOT  (Day(Inizio) =31) "
        sql = sql & vbCrLf & " Then 'Date Error' "
        sql = sql & vbCrLf & " WHEN "
        sql = sql & vbCrLf & "     (Not isoValuta like'eur%' AND   tasso = 1 Or tasso =0)  Then 'Missing Rate'"
        sql = sql & vbCrLf & " WHEN "
        sql = sql & vbCrLf & "       tasso = 0  Then 'Wrong Rate'"
        sql = sql & vbCrLf & " WHEN "
        sql = sql & vbCrLf & "     (isoValuta like'eur%' AND  NOT tasso = 1 )  Then 'Wrong Rate'"
        sql = sql & vbCrLf & " WHEN "
        sql = sql & vbCrLf & "     (isoValuta like'eur%' AND   tasso = 1 )  Then 'Not Necessary'"
        sql = sql & vbCrLf & " ELSE '' END AS Err_date"
        sql = sql & vbCrLf & " FROM  cambiInfoEuro "
        ' LenSql marks the end of the base query. InStr therefore starts searching there and
        ' ignores the WHERE clauses inside the subqueries above when it decides between " and "
        ' and " where ".
        LenSql = Len(sql)
        If Not IsNt(IsoValuta) Then
            ' Single quotes are doubled so the currency text stays one SQL literal.
            sql = sql & vbCrLf & " where isoValuta = '" & Replace(IsoValuta, "'", "''") & "'"
        End If

        If Not IsNt(Inizio.Text) Then
            If InStr(LenSql, LCase(sql), "where") Then
                sql = sql & vbCrLf & " and "
            Else
                sql = sql & vbCrLf & " where "
            End If
            ' The comparison is strict, so a row that starts exactly on the typed date is not
            ' listed.
            sql = sql & vbCrLf & "  inizio > " & MaggioreStringaData(Inizio.Text)
        End If

        If (CheckErr.CheckState = System.Windows.Forms.CheckState.Checked) Then

            If InStr(LenSql, LCase(sql), "where") Then
                sql = sql & vbCrLf & " and "
            Else
                sql = sql & vbCrLf & " where "
            End If
            ' In check mode only rows whose currency and start date occur more than once are kept.
            ' This is combined with the currency and date filters when those are set.
            sql = sql & vbCrLf & " (SELECT Count(inizio) FROM cambiInfoEuro CIE Where Isovaluta=cambiInfoEuro.Isovaluta and Inizio=cambiInfoEuro.Inizio) > 1"
        End If


        sql = sql & vbCrLf & " ORDER BY isoValuta,Inizio,Fine, idautonumber"
        Apri_Cs()

        Dim TblD_You As New DataTable



        Command = cs.CreateCommand
        Command.CommandText = sql
        StringaExportDataGrid1 = Command.CommandText

        TblD_You.Clear()
        ' DataTable.Load drains the reader completely before Cs_close runs, so the grid binds to
        ' in-memory rows that outlive the connection.
        TblD_You.Load(Command.ExecuteReader())

        Command.Dispose()

        DataGridCambi.InitializeLifetimeService()

        Dim BS As New BindingSource(TblD_You, Nothing)
        DataGridCambi.ReadOnly = False

        DataGridCambi.DataSource = BS

        If DataGridCambi.DataSource IsNot Nothing Then
            For Each dgvc As DataGridViewColumn In DataGridCambi.Columns

                ' Each header cell is wrapped in an auto-filter header cell that keeps the
                ' existing one.
                dgvc.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(dgvc.HeaderCell)
                dgvc.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)


            Next
        End If
        DataGridCambi.RowTemplate.Height = 19

        Cs_close(cs, Command)
        Me.DataGridCambi.ReadOnly = True


        On Error Resume Next

        With Me.DataGridCambi

            ' Columns are addressed by position in SELECT order: 0 id, 1 currency, 2 start, 3 end,
            ' 4 rate. CheckE and Err_date keep their defaults, and reordering the SELECT list
            ' would misapply these settings.
            .Columns(0).Visible = False
            For i = 0 To .Columns.Count() - 1

                .Columns(i).ReadOnly = True


            Next i

            .Columns(0).Visible = False
            .Columns(1).HeaderText = "Iso Valuta"

            .Columns(1).Width = 40

            .Columns(2).HeaderText = "From"
            .Columns(2).Width = 100

            .Columns(3).Width = 100
            .Columns(3).HeaderText = "Up to"

            .Columns(4).Width = 120
            ' The grid shows four decimals, while Visualizza copies six into Tasso.
            .Columns(4).DefaultCellStyle.Format = "#,##0.0000"
            .Columns(4).HeaderText = "Exchange rate "
            For i = 2 To 4
                .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Next i

        End With
        ' Runs after the hard-coded headers, so its texts are the ones applied last.
        TraduciFormDataGrid_cambInfoEuroInterroga()

        ' Clears the top row and row 0 before selecting the saved row. If the saved index is now
        ' past the last row, the error is swallowed by the On Error above.
        If Not IsNt(Absolute_Position) Then
            DataGridCambi.FirstDisplayedScrollingRowIndex = Absolute_Position

            DataGridCambi.Rows(DataGridCambi.FirstDisplayedScrollingRowIndex).Selected = False
            DataGridCambi.Rows(0).Selected = False

            DataGridCambi.Rows(Absolute_Position).Selected = True
        End If

    End Sub


    ''' <summary>
    ''' Empties the fields and selects the row above the saved one; for example, Absolute_Position 5
    ''' scrolls to and selects row 4.
    ''' </summary>
    Private Sub Azzera()
        C_cambio = 0
        IsoValuta = ""
        Inizio.Text = ""
        Fine.Text = ""
        Tasso.Text = ""


        On Error Resume Next
        If Not IsNt(Absolute_Position) Then
            DataGridCambi.FirstDisplayedScrollingRowIndex = Absolute_Position - 1

            DataGridCambi.Rows(DataGridCambi.FirstDisplayedScrollingRowIndex).Selected = False
            DataGridCambi.Rows(0).Selected = False

            DataGridCambi.Rows(Absolute_Position - 1).Selected = True
        End If

    End Sub


    Private Sub CambInfoEuroInterroga_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed

        Close_rrcd()
        Back_Form()

    End Sub


    ''' <summary>
    ''' Each field is copied only when IsNt reports a value, so an empty cell leaves that field's
    ''' previous text. The rate is shown with six decimals, and the row index is saved for the next
    ''' refresh.
    ''' </summary>
    Private Sub Visualizza()

        If Not IsNt(DataGridCambi.Rows(DataGridCambi.CurrentRow().Index).Cells("IdAutonumber").Value) Then C_cambio = DataGridCambi.Rows(DataGridCambi.CurrentRow().Index).Cells("IdAutonumber").Value
        If Not IsNt(DataGridCambi.Rows(DataGridCambi.CurrentRow().Index).Cells("IsoValuta").Value) Then
            IsoValuta = DataGridCambi.Rows(DataGridCambi.CurrentRow().Index).Cells("IsoValuta").Value

            IsoValuta = Trim(IsoValuta)
            DCValute.Text = IsoValuta
        Else
            IsoValuta = ""
        End If

        If Not IsNt(DataGridCambi.Rows(DataGridCambi.CurrentRow().Index).Cells("Inizio").Value) Then Inizio.Text = DataGridCambi.Rows(DataGridCambi.CurrentRow().Index).Cells("Inizio").Value
        If Not IsNt(DataGridCambi.Rows(DataGridCambi.CurrentRow().Index).Cells("Fine").Value) Then Fine.Text = DataGridCambi.Rows(DataGridCambi.CurrentRow().Index).Cells("Fine").Value
        If Not IsNt(DataGridCambi.Rows(DataGridCambi.CurrentRow().Index).Cells("Tasso").Value) Then Tasso.Text = FormatNumber(DataGridCambi.Rows(DataGridCambi.CurrentRow().Index).Cells("Tasso").Value, 6)

        Absolute_Position = DataGridCambi.CurrentRow().Index
    End Sub

    Private Sub Importo_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Importo.Enter
        With Importo
            .Select(0, Len(.Text))
        End With

    End Sub

    ''' <summary>
    ''' Enter normalises the amount through ControllaVirgola and formats it with two decimals;
    ''' non-numeric text becomes 0.00. Adding 0 makes VB turn both texts into numbers before
    ''' dividing. For example, 100 with a rate of 1.955830 gives 51.13. A zero or empty rate skips
    ''' the conversion.
    ''' </summary>
    Private Sub Importo_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Importo.KeyPress

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Then
            eventArgs.Handled = True
            If IsNumeric(Importo.Text) Then
                ImportoConVirgola = Importo.Text
                Call ControllaVirgola(ImportoConVirgola)
                Importo.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                Importo.Text = FormatNumber(0, 2)
            End If
            If Not IsNt(Tasso.Text) AndAlso CDbl(Tasso.Text) <> 0 Then
                ImportoEuro.Text = FormatNumber(Math.Round((Importo.Text + 0) / (Tasso.Text + 0), 2), 2)


                With Importo
                    .Select(0, Len(.Text))
                End With
            End If

        End If
    End Sub

    ''' <summary>
    ''' Clears the end date and sets the rate to zero in comma-decimal form. Any rate shown
    ''' afterwards therefore comes from the lookup in Inizio_Leave.
    ''' </summary>
    Private Sub Inizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Inizio.Enter


        On Error Resume Next
        Me.Fine.Text = ""
        Me.Tasso.Text = "0,000000"
        With Inizio
            .Select(0, Len(.Text))
        End With

    End Sub
    ''' <summary>
    ''' Moving focus to the amount box raises Inizio_Leave, which runs the lookup.
    ''' </summary>
    Private Sub Inizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Inizio.KeyPress

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True

            Importo.Focus()

        End If

    End Sub
    ''' <summary>
    ''' Formatta_data returns the normalised date in Val_Data and its validity in valida. Invalid,
    ''' non-empty text keeps focus in Inizio and stops here.
    ''' </summary>
    Private Sub Inizio_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Inizio.Leave

        Val_Data = Inizio.Text
        Call Formatta_data(Val_Data, valida)

        If Not valida And Not IsNt(Val_Data) Then

            With Inizio
                .Select(0, Len(.Text))
            End With
            Inizio.Focus()

            Exit Sub
        Else
            If valida Then

                Inizio.Text = Val_Data

            End If
        End If

        If Not IsNt(DCValute.Text) And Not IsNt(Inizio.Text) Then

            Dim Dta As Date = New Date(Year(Inizio.Text), Month(Inizio.Text), 1)

            TblInput = "Select "
            TblInput = TblInput & " * from cambiinfoeuro"

            TblInput = TblInput & " where "
            TblInput = TblInput & " inizio = "
            ' The literal is built from the date parts without zero padding; 5 March 2001 becomes
            ' '2001-3-5'.
            TblInput = TblInput & " CONVERT(DATETIME, '" & Year(Inizio.Text) & "-" & Month(Inizio.Text) & "-" & Day(Inizio.Text) & "', 102)"
            If Not IsNt(Trim(DCValute.Text)) Then
                TblInput = TblInput & " and "
                TblInput = TblInput & " isoValuta =  '" & Replace(Trim(DCValute.Text), "'", "''") & "'"
            End If
            TblInput = TblInput & " order by "
            TblInput = TblInput & " isoValuta,inizio"

            ' Only the first matching row is used to fill the id, end date and rate. When nothing
            ' matches, the cleared end date and the zero rate from Inizio_Enter remain.
            rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not rrcd0.EOF Then
                C_cambio = rrcd0.Fields("IdAutonumber").Value
                Fine.Text = rrcd0.Fields("Fine").Value
                Tasso.Text = FormatNumber(rrcd0.Fields("Tasso").Value, 6)
            End If
            rrcd0.Close()

            Dta = DateSerial(Year(Inizio.Text), Month(Inizio.Text), 0)

            On Error Resume Next
            ' Refreshes the grid so that it also applies the new start-date filter.
            Ridimensiona()
        End If
    End Sub
    ''' <summary>
    ''' Lists each distinct non-null Descrizione from Valute once, with its smallest id. That text
    ''' becomes both the shown item and SelectedValue.
    ''' </summary>
    Private Sub CaricaDcValute()

        sql = "SELECT Min(id) as Id, Descrizione as Isovaluta " &
" FROM " &
" Valute where not Descrizione is null group by Descrizione  order BY Descrizione"



        Call CaricaCB(DCValute, sql, "IsoValuta", "IsoValuta")

        On Error Resume Next
    End Sub


    ''' <summary>
    ''' Only ticking the box refreshes. Unticking leaves the duplicate-only list until the next
    ''' refresh.
    ''' </summary>
    Private Sub CheckErr_CheckedChanged(sender As Object, e As EventArgs) Handles CheckErr.CheckedChanged
        If CheckErr.CheckState = System.Windows.Forms.CheckState.Checked Then
            Call Ridimensiona()
        End If
    End Sub

    ''' <summary>
    ''' F12 resets every row height to 19. D deletes the current row's record by idautonumber at
    ''' once and then reloads the grid.
    ''' </summary>
    Private Sub DataGridCambi_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataGridCambi.KeyUp
        On Error Resume Next
        If DataGridCambi Is Nothing Then Exit Sub
        If eventArgs.KeyCode = Keys.F12 Then
            DataGridCambi.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGridCambi.Rows
                r.Height = 19
            Next
        ElseIf eventArgs.KeyCode = Keys.D Then

            If Not IsNt(DataGridCambi.Rows(DataGridCambi.CurrentRow().Index).Cells("idautonumber").Value) Then

                Dim idCambio As Double = DataGridCambi.Rows(DataGridCambi.CurrentRow().Index).Cells("idautonumber").Value

                sql = "Delete from CambiInfoEuro where idautonumber =" & idCambio

                cn.Execute(sql)
                Ridimensiona()
            End If

        End If

    End Sub
    ''' <summary>
    ''' Any language code not listed falls to the Italian texts. Label25 reads the same in every
    ''' language.
    ''' </summary>
    Private Sub TraduciFormCambInfoEuroInterroga()

        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"

                CheckErr.Text = "Check ERR"
                Label1.Text = "Amount"
                Label2.Text = "Currency"
                Label25.Text = "InforEuro"
                Label3.Text = "From"
                Label4.Text = "To"
                Label5.Text = "Exchange-rate"
                Label6.Text = "Amount Conv."
            Case "ES"
                CheckErr.Text = "Verifique ERRO"
                Label1.Text = "Quantia"
                Label2.Text = "Moeda"
                Label25.Text = "InforEuro"
                Label3.Text = "De"
                Label4.Text = "Para"
                Label5.Text = "T. de cambio"
                Label6.Text = "Valor conv."
            Case "PO"
                CheckErr.Text = "Verificar error"
                Label1.Text = "Cantidad"
                Label2.Text = "Divisa"
                Label25.Text = "InforEuro"
                Label3.Text = "De"
                Label4.Text = "A"
                Label5.Text = "Taxa de câmbio"
                Label6.Text = "Cantidad conv."
            Case "FR"
                CheckErr.Text = "Vérifier ERR"
                Label1.Text = "Montant"
                Label2.Text = "Devise"
                Label25.Text = "InforEuro"
                Label3.Text = "Depuis"
                Label4.Text = "À"
                Label5.Text = "Taux de change"
                Label6.Text = "Montant Conv."
            Case Else


                CheckErr.Text = "Contr.ERR"
                Label1.Text = "Importo"
                Label2.Text = "Valuta"
                Label25.Text = "InforEuro"
                Label3.Text = "Da"
                Label4.Text = "A"
                Label5.Text = "Tasso di Cambio"
                Label6.Text = "Importo Conv."
        End Select

    End Sub

End Class
