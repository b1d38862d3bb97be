' Form code for splitting an amount across projects, resetting grid row heights and translating
' captions. The amount box runs the main flow on Enter or Tab: it checks and formats the amount,
' saves it, recomputes the balance, prepares the next insertion, and may offer to save the whole
' entry through Command2. F12 on either grid resets its row heights, and
' TraduciFormM_partitadoppia_RipartisciPatr sets captions by client language. With Option Strict
' Off, text and numbers convert implicitly, as when the numeric difference in the balance is
' assigned to saldoeuro.Text.
Option Strict Off
Option Explicit On

Partial Friend Class M_Partitadoppia_RipartisciPatr
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs only for Enter or Tab; other keys pass through to the text box unchanged.
    ''' </summary>
    Private Sub Importo_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Importo.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Key codes 13 and 9 are the Enter and Tab characters.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            ' And here is not short-circuiting, so IsNt is called even when the text is not
            ' numeric.
            If IsNumeric(Importo.Text) And IsNt(Importo.Text) = False Then


                ' The text goes through ImportoConVirgola so that FormatNumber can format the
                ' result of ControllaVirgola to two decimals, for example 1234.5 as 1,234.50 under
                ' a locale with those separators.
                ImportoConVirgola = Importo.Text
                Call ControllaVirgola(ImportoConVirgola)
                Importo.Text = FormatNumber(ImportoConVirgola, 2)
                Data.Focus()

                Call Close_rrcd()
                ' Errore is cleared before Salvataggio so that the check after Ridimensiona does
                ' not act on a value left over from an earlier call.
                Errore = False
                Call Salvataggio()



                ' Ridimensiona runs before the Errore check, so the layout is redone even when the
                ' method stops there.
                Call Ridimensiona()

                If Errore = True Then Exit Sub

                ' The balance is recalculated, and the input is cleared for a new line, only after
                ' the save runs without Errore being set.
                Call Calcola_balance()

                Call Azzera()
                Call Prepara_inserimento()
                ' From here to the end of the method, a failing statement is skipped and the next
                ' one runs. If Dare or avere holds text that CDbl cannot convert, saldoeuro keeps
                ' its old value.
                On Error Resume Next
                Call Ridimensiona()
                ' The balance is debit minus credit, for example 150 minus 100 gives 50, which is
                ' stored in saldoeuro as text.
                saldoeuro.Text = CDbl(Dare.Text) - CDbl(avere.Text)

                ' The save prompt appears only when IsNt returns True for the balance text.
                If IsNt(saldoeuro.Text) = True Then
                    If MsgBox(S_SalvoPn, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                        ' On Yes, the Command2 handler is called directly, and the remaining
                        ' amount to split is set back to 0.
                        Call Command2_Click(Command2, New System.EventArgs())
                        Call Azzera()
                        ImportoDaRipartire = 0
                    Else
                        ' On No, the form is reset for another line, and focus moves to the
                        ' project selector so entry can go on.
                        Call Azzera()
                        Call Prepara_inserimento()
                        DcProgetto.Focus()
                    End If
                End If
            Else
                ' Text that is not numeric, or that IsNt rejects, is replaced by zero formatted to
                ' two decimals.
                Importo.Text = FormatNumber(0, 2)
            End If
        End If
        ' KeyAscii is not changed in this method, so the key is written back as typed and Handled
        ' is set only for a null character.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        On Error Resume Next
        ' Any error in this handler is skipped silently because of the On Error Resume Next above.
        If DataGrid1 Is Nothing Then Exit Sub

        If KeyCode = System.Windows.Forms.Keys.F12 Then
            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            DataGrid1.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid1.Rows
                r.Height = 19
            Next
        End If
    End Sub

    Private Sub DataGrid2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid2.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        On Error Resume Next
        If DataGrid2 Is Nothing Then Exit Sub

        If KeyCode = System.Windows.Forms.Keys.F12 Then
            ' This works like F12 on DataGrid1: the rows shown, and rows added later, get height 19.
            DataGrid2.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid2.Rows
                r.Height = 19
            Next
        End If
    End Sub
    ''' <summary>
    ''' Sets form captions from Id_LinguaClient: EN, ES, PO and FR each have their own branch, and
    ''' any other code gets Italian.
    ''' </summary>
    Private Sub TraduciFormM_partitadoppia_RipartisciPatr()

        ' An error on one caption is skipped so that the remaining captions are still set.
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Frame3.Text = "Total"
                frame5.Text = "Amount for the project"
                Label1.Text = "Date"
                Label11.Text = "Description"
                Label12.Text = "Date"
                Label13.Text = "Amount"
                Label15.Text = "Project"
                Label16.Text = "Balance"
                Label17.Text = "Project"
                Label18.Text = "Debit"
                Label19.Text = "Credit"
                Label2.Text = "Report Date"
                Label20.Text = "B-Item"
                ' Label21 is set only in the EN and default branches, so under ES, PO or FR it
                ' keeps the text it had before.
                Label21.Text = "Divert Financial Records"
                Label22.Text = "Branch"
                Label23.Text = "Currency"
                Label24.Text = "Field"
                Label25.Text = "Field"
                Label26.Text = "Total amount of the line"
                Label27.Text = "Proportion to be distributed"
                Label3.Text = "Record Nr"
                Label4.Text = "Debit"
                Label5.Text = "Branch"
                Label6.Text = "Credit"
                Label7.Text = "Report Date"
                Label8.Text = "Balance"

            Case "ES" 'SPAGNOLO
                Frame3.Text = "Totales"
                frame5.Text = "Monto del proyecto"
                Label1.Text = "Fecha"
                Label11.Text = "Descripción"
                Label12.Text = "Fecha"
                Label13.Text = "Importe"
                Label15.Text = "Proyecto"
                Label16.Text = "Balanza"
                Label17.Text = "Proyecto"
                Label18.Text = "Débito"
                Label19.Text = "Haber"
                Label2.Text = "Informe Fecha"
                Label20.Text = "P. Cuenta"
                Label22.Text = "Rama Principal"
                Label23.Text = "Moneda"
                Label24.Text = "Rama Adm."
                Label25.Text = "Rama Adm."
                Label26.Text = "Importe total de la línea"
                Label27.Text = "Proporción que se distribuirá"
                Label3.Text = "Nr. Registro"
                Label4.Text = "Débito"
                Label5.Text = "Rama Principal"
                Label6.Text = "Haber"
                Label7.Text = "Informe Fecha"
                Label8.Text = "Saldos"


            Case "PO"
                Frame3.Text = "Totais"
                frame5.Text = "Valor de o projeto"
                Label1.Text = "Data"
                Label11.Text = "Descrição"
                Label12.Text = "Data"
                Label13.Text = "Valor"
                Label15.Text = "Projeto"
                Label16.Text = "Saldo Da Conta"
                Label17.Text = "Projeto"
                Label18.Text = "Débito"
                ' The PO branch assigns this exact credit caption to both Label19 and Label6.
                Label19.Text = "Have"
                Label2.Text = "Data do relatório"
                Label20.Text = "Rubro"
                Label22.Text = "Filial Comp."
                Label23.Text = "Moeda"
                Label24.Text = "Filial debitado"
                Label25.Text = "Filial debitado"
                Label26.Text = "Valor total da linha"
                Label27.Text = "Proporção de ser dividido"
                Label3.Text = "Nr. Inscrição"
                Label4.Text = "Débito"
                Label5.Text = "Filial Comp."
                Label6.Text = "Have"
                Label7.Text = "Data do relatório"
                Label8.Text = "Saldos"

            Case "FR"

                Frame3.Text = "Totaux"
                frame5.Text = "Montant pour le projet"
                Label1.Text = "Date"
                Label11.Text = "Description"
                Label12.Text = "Date"
                Label13.Text = "Montant"
                Label15.Text = "Projet"
                Label16.Text = "Solde du compte"
                Label17.Text = "Projet"
                Label18.Text = "Donner"
                Label19.Text = "Crédit"
                Label2.Text = "Date du rapport"
                Label20.Text = "Article"
                Label22.Text = "Branche Compétence"
                Label23.Text = "Devise"
                Label24.Text = "Branche Adm"
                Label25.Text = "Branche Adm"
                Label26.Text = "Montant total de la ligne"
                Label27.Text = "Proportion d'être divisé"
                Label3.Text = "Nr inscription"
                Label4.Text = "Donner"
                Label5.Text = "Branche Compétence"
                Label6.Text = "Crédit"
                Label7.Text = "Date du rapport"
                Label8.Text = "Soldes"


            Case Else
                ' The default branch also covers an empty or unrecognised Id_LinguaClient.
                Frame3.Text = "Totali"
                frame5.Text = "Importo sul progetto"
                Label1.Text = "Data"
                Label11.Text = "Descrizione"
                Label12.Text = "Data"
                Label13.Text = "Importo"
                Label15.Text = "Progetto"
                Label16.Text = "Saldo Conto"
                Label17.Text = "Progetto"
                Label18.Text = "Dare"
                Label19.Text = "Avere"
                Label2.Text = "Data report"
                Label20.Text = "B-Item"
                Label22.Text = "Sede Competenza"
                ' This is the Italian caption for Label21, matching the EN branch's text.
                Label21.Text = "Giroconti Reg. Patrimoniali"
                Label23.Text = "Valuta"
                Label24.Text = "Sede Amministrativa"
                Label25.Text = "Sede Amministrativa"
                Label26.Text = "Importo totale della riga"
                Label27.Text = "Proporzione da ripartire"
                Label3.Text = "Nr.Registrazione"
                Label4.Text = "Dare"
                Label5.Text = "Sede Competenza"
                Label6.Text = "Avere"
                Label7.Text = "Data report"
                Label8.Text = "Saldo"
        End Select
    End Sub
End Class
