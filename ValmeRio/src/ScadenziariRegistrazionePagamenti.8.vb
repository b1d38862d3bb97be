' Handles keyboard entry on a search form for a reference number and three chained dates (due
' date, payment date, report date), copies the first grid into an Excel sheet, records the scroll
' and row position of the second grid, and sets control captions for the client language. The due
' date and the payment date are checked the same way: Formatta_data rewrites the typed text and
' reports success, then ControllaDate checks the date before focus moves to the next field.
' Ridimensiona runs after Enter in Ref_Nr and after a valid due date. The Excel export relies on
' GetExcel and FocusSheet to set the MyXl and xlSheet objects it then uses. PosStart2 and PosDgv2
' are shared fields written by the second grid's click handler.
Imports Microsoft.Office.Interop
Imports System.Data.SqlClient
Imports System.Drawing.Printing

Partial Friend Class ScadenziariRegistrazionePagamenti
    Inherits System.Windows.Forms.Form

#Region "Dichiarazione Dataset"

#End Region

    Private Sub Ref_Nr_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles Ref_Nr.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Enter is marked handled so the TextBox does not beep or insert it, and the key then
        ' triggers Ridimensiona.
        If KeyAscii = 13 Then
            eventArgs.Handled = True

            Ridimensiona()
        End If

    End Sub


    Private Sub DataScadenza_Enter(eventSender As Object, eventArgs As EventArgs) Handles DataScadenza.Enter

        With DataScadenza
            .Select(0, Len(.Text))

        End With

    End Sub

    Private Sub DataScadenza_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles DataScadenza.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Both Enter and Tab confirm the date; any other key passes through untouched.
        If KeyAscii = 13 Or KeyAscii = 9 Then

            Dim data As Date
            Dim lRighe As Boolean

            Dim xTxt As String = DataScadenza.Text

            Dim e As Boolean

            ' Formatta_data takes xTxt by reference and sets e; the code treats e as the success
            ' flag and xTxt as the rewritten text.
            Formatta_data(xTxt, e)

            If e = False Then

                ' On a format failure the whole text is selected and focus stays here, so the next
                ' keystroke replaces the bad entry.
                DataScadenza.SelectionStart = 0

                DataScadenza.SelectionLength = Len(DataScadenza.Text)

                DataScadenza.Focus()

            Else

                DataScadenza.Text = xTxt

                ' The text is converted implicitly to Date, and the same value is then passed
                ' again through CDate, so ControllaDate gets one date twice with the fixed code
                ' and the global site id.
                data = DataScadenza.Text

                lRighe = ControllaDate(data, CDate(DataScadenza.Text), 10000001, Id_SedeGlobale)

                If lRighe = False Then

                    MsgBox(S_WrongDate(), vbCritical)

                    DataScadenza.Focus()

                    DataScadenza.SelectionStart = 0

                    DataScadenza.SelectionLength = Len(DataScadenza.Text)

                Else

                    ' Only a due date accepted by both checks refreshes the form through
                    ' Ridimensiona and moves on to the payment date.
                    Ridimensiona()

                    Iddata.Focus()

                End If

            End If


        End If

        ' KeyAscii is never changed in this handler, so the key goes back unchanged; only a NUL
        ' character ends up marked as handled.
        eventArgs.KeyChar = Chr(KeyAscii)

        If KeyAscii = 0 Then

            eventArgs.Handled = True

        End If
    End Sub

    Private Sub Iddata_Enter(eventSender As Object, eventArgs As EventArgs) Handles Iddata.Enter

        ' If IsNt is true for the current text, the field is filled with today's date before the
        ' text is selected, so tabbing into an empty payment date offers today.
        If IsNt(Iddata.Text) Then Iddata.Text = Today

        With Iddata

            .Select(0, Len(.Text))

        End With

    End Sub

    Private Sub Iddata_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles Iddata.KeyPress

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then

            Dim data As Date
            Dim lRighe As Boolean
            Dim xTxt As String = Iddata.Text
            Dim e As Boolean


            Formatta_data(xTxt, e)


            If e = False Then

                Iddata.SelectionStart = 0

                Iddata.SelectionLength = Len(Iddata.Text)

                Iddata.Focus()

            Else

                Iddata.Text = xTxt

                data = Iddata.Text

                ' Same validation as the due date, with the same fixed code and the global site
                ' id.
                lRighe = ControllaDate(data, CDate(Iddata.Text), 10000001, Id_SedeGlobale)

                If lRighe = False Then

                    MsgBox(S_WrongDate(), vbCritical)

                    Iddata.Focus()

                    Iddata.SelectionStart = 0

                    Iddata.SelectionLength = Len(Iddata.Text)

                Else

                    ' When the payment date is accepted, the report date is filled with it only if
                    ' IsNt is true for the report date's text, so a date already typed there is
                    ' kept.
                    If IsNt(Data_report.Text) Then Data_report.Text = Iddata.Text

                    Data_report.Focus()

                End If

            End If

        End If

        eventArgs.KeyChar = Chr(KeyAscii)

        If KeyAscii = 0 Then

            eventArgs.Handled = True

        End If
    End Sub


    Private Sub EsportaInExcel()
        Dim ProgressivoBis As String

        ' Nothing is exported when the grid is missing or has no rows, so Excel is not opened for
        ' an empty result.
        If DataGrid1 IsNot Nothing AndAlso DataGrid1.Rows.Count > 0 Then

            ' GetExcel opens the workbook in the temp folder, and FocusSheet selects its sheet,
            ' which the xlSheet calls below then use.
            GetExcel(NomeFolderTemp & "\ExpForm.xlsx")

            MyXl.[Application].Visible = True

            FocusSheet("ExpForm")

            ' SelectAll must come before GetClipboardContent, which copies only the selected
            ' cells, so the whole grid goes to the clipboard.
            DataGrid1.SelectAll()

            Clipboard.SetDataObject(DataGrid1.GetClipboardContent())

            ' The paste lands at A1 of the active sheet, overwriting whatever that range held.
            xlSheet.Range("A1", ).Activate()

            xlSheet.Paste()

            xlSheet.Cells.Select()

            ' A fixed height of 14.4 is set first, and AutoFit then resizes rows and columns to
            ' the pasted content.
            xlSheet.Cells.RowHeight = 14.4

            xlSheet.Cells.EntireColumn.AutoFit()

            xlSheet.Cells.EntireRow.AutoFit()

            xlSheet.Columns("A:A").Select()

            ' The first pasted column is deleted and the rest shift left, so the data starts in
            ' column A.
            MyXl.Selection.Delete(Shift:=Excel.XlDirection.xlToLeft)

            ' The form's own name is what SalvaXls receives.
            ProgressivoBis = Me.Name

            SalvaXls(ProgressivoBis)

        End If

    End Sub


    Private Sub DataGrid2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGrid2.Click

        If IsNt(DataGrid2.Rows.Count) Then Exit Sub

        ' With errors resumed, a click while no row is current leaves PosDgv2 unchanged instead of
        ' raising an error.
        On Error Resume Next

        ' The first visible row index and the current row index are kept in the shared fields
        ' PosStart2 and PosDgv2.
        PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex

        PosDgv2 = DataGrid2.CurrentRow.Index

    End Sub

    Private Sub DataGrid2_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataGrid2.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode

        ' Errors are resumed here too, so a failure while resizing rows does not break out of the
        ' key handler.
        On Error Resume Next

        If DataGrid2 Is Nothing Then Exit Sub

        If KeyCode = System.Windows.Forms.Keys.F12 Then

            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            DataGrid2.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid2.Rows
                r.Height = 19
            Next


        Else

        End If


    End Sub


    Private Sub TraduciFormScadenziariRegistrazionePagamenti()
        ' Errors are resumed so a failed caption assignment does not stop the remaining captions
        ' from being set.
        On Error Resume Next

        ' Id_LinguaClient chooses one caption set; EN, ES, PO and FR each have their own branch.
        Select Case Id_LinguaClient

            Case "EN"

                Button2.Text = "Ledger"

                Excl1.Text = "Excl. Local Staff"
                Excl2.Text = "Excl. Expat"
                Excl3.Text = "Excl. Local Suppliers"
                Excl4.Text = "Excl. Staff in Force"
                Excl5.Text = "Excl. Staff"

                Label1.Text = "Due Date"
                Label10.Text = "Company Name"
                Label2.Text = "Bank to charge"
                Label21.Text = "Payment from Scheduled Payments"
                Label4.Text = "Report Date"
                Label5.Text = "Total Payment"
                Label6.Text = "Ref. Nr"
                Label8.Text = "Group"
                Label9.Text = "Payment Date"

                Solo1.Text = "Local Staff"
                Solo2.Text = "Expat"
                Solo3.Text = "Suppliers on Field"

                Solo4.Text = "Staff"
                Solo5.Text = "Ita suppliers"
                Solo6.Text = "Staff"

            Case "ES"

                Button2.Text = "Libro Major"

                Excl1.Text = "Excl. Equipe local"
                Excl2.Text = "Excl. Expatriado"
                Excl3.Text = "Excl. Fornecedores locais"
                Excl4.Text = "Excl. Estado-Maior em Força"
                Excl5.Text = "Excl. Funcionários"

                Label1.Text = "Fecha De Vencimiento"
                Label10.Text = "Nombre de la empresa"
                Label2.Text = "Bancos a cargar"
                Label21.Text = "Entrar Pagos por Programada"
                Label4.Text = "Informe Fecha"
                Label5.Text = "Total Pago"
                Label6.Text = "Ref. Nº"
                Label8.Text = "Grupo"
                Label9.Text = "Fecha de pago"

                Solo1.Text = "Personal Local"
                Solo2.Text = "Expatriado"
                Solo3.Text = "Fornecedores em campo"

                Solo4.Text = "Funcionários"
                Solo5.Text = "Fornecedores de Itá"
                Solo6.Text = "Funcionários"

            Case "PO"

                Button2.Text = "Livro-razão"

                Excl1.Text = "Excl. Personal local"
                Excl2.Text = "Excl. expatriado"
                Excl3.Text = "Excl. Proveedores locales"
                Excl4.Text = "Excl. Personal en vigor"
                Excl5.Text = "Excl. Personal"

                Label1.Text = "Data De Validade"
                Label10.Text = "Nome da empresa"
                Label2.Text = "Banco de cobrar"
                Label21.Text = "Registro Pagamentos de Programado"
                Label4.Text = "Data do relatório"
                Label5.Text = "Total de Pag.to"
                Label6.Text = "Ref. Nº"
                Label8.Text = "Grupo"
                Label9.Text = "Data De Pagamento"

                Solo1.Text = "Staff local"
                Solo2.Text = "expatriado"
                Solo3.Text = "Proveedores en el campo"

                Solo4.Text = "Personal"
                Solo5.Text = "Proveedores ita"
                Solo6.Text = "Personal"

            Case "FR"

                Button2.Text = "Grand livre"

                Excl1.Text = "Excl. Personnel local"
                Excl2.Text = "Excl. Expatrié"
                Excl3.Text = "Excl. Fournisseurs locaux"
                Excl4.Text = "Excl. Personnel en vigueur"
                Excl5.Text = "Excl. Personnel"

                Label1.Text = "Date D'Expiration"
                Label10.Text = "Nom de l'entreprise"
                Label2.Text = "Banque à appliquer"
                Label21.Text = "Entrez Paiements classé"
                Label4.Text = "Date du rapport"
                Label5.Text = "Paiement total"
                Label6.Text = "Réf. N°"
                Label8.Text = "Groupe"
                Label9.Text = "Date de Paiement"

                Solo1.Text = "Personnel local"
                Solo2.Text = "Expatrié"
                Solo3.Text = "Fournisseurs Locales"

                Solo4.Text = "Personnel"
                Solo5.Text = "Fournisseurs ita"
                Solo6.Text = "Personnel"

            ' Any other language code, including an empty one, gets the Italian captions.
            Case Else

                Button2.Text = "Partitario"

                Excl1.Text = "Excl. Local Staff"
                Excl2.Text = "Excl. Expat"
                Excl3.Text = "Excl. Fornitori Loco"
                Excl4.Text = "Excl. Dipendenti"
                Excl5.Text = "Excl. Collaboratori"

                Label1.Text = "Data Scadenza"
                Label10.Text = "Nome azienda"
                Label2.Text = "Banca da addebitare"
                Label21.Text = "Registrazione Pagamenti da Scadenziari"
                Label4.Text = "Data report"
                Label5.Text = "Totale Pag.to"
                Label6.Text = "Ref. Nr"
                Label8.Text = "Raggr."
                Label9.Text = "Data pagamento"

                Solo1.Text = "Local Staff"
                Solo2.Text = "Expat"
                Solo3.Text = "Fornitori Loco"

                Solo4.Text = "Dipendenti"
                Solo5.Text = "Forn. Italia"
                Solo6.Text = "Collaboratori"

        End Select

    End Sub


End Class
