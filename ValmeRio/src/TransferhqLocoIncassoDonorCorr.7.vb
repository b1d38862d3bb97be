' The form lets the user choose a language code from a combo box and rewrites its frame and label
' captions to match. When the combo gains focus it is refilled with three codes and the value from
' ImpostazioniInternazionali.F_Lingua is preselected. Picking an item, or pressing Enter or Tab
' with non-empty text, hides the combo, stores the code in the shared Id_LinguaClient and calls
' the translation routine. That routine reads only Id_LinguaClient, so the variable has to be set
' before every call.
Option Strict Off
Option Explicit On

Partial Friend Class TransferhqLocoIncassoDonorCorr
    Inherits System.Windows.Forms.Form

    Private Sub ComboLingua_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.SelectedIndexChanged

        ' An empty selection returns at once, leaving the combo visible and the captions
        ' unchanged.
        If Me.ComboLingua.Text = "" Then Exit Sub
        ' Hiding the combo ends the choice; nothing in this form shows it again.
        Me.ComboLingua.Visible = False
        ' The captions follow Id_LinguaClient, so the chosen code is stored there first.
        Id_LinguaClient = Me.ComboLingua.Text
        Call TraduciFormTransferhqLocoIncassoDonorCorr()

    End Sub

    Private Sub ComboLingua_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.Enter

        ' Errors while filling or selecting are skipped, so the combo still takes focus even if
        ' F_Lingua fails.
        On Error Resume Next
        With Me.ComboLingua
            ' Clearing first keeps the list at exactly three entries however often the control is
            ' entered.
            .Items.Clear()
            .Items.Add("EN")
            .Items.Add("ES")
            .Items.Add("IT")
        End With
        ' The translation routine also has PO and FR branches, which run only when Id_LinguaClient
        ' holds one of those codes.
        Me.ComboLingua.Text = ImpostazioniInternazionali.F_Lingua("")
        With Me.ComboLingua
            ' Selecting from position 0 for the whole length highlights the current code, so the
            ' next keystroke replaces it, e.g. "IT" is selected as characters 0 to 2.
            .Select(0, Len(.Text))
        End With

    End Sub

    Private Sub ComboLingua_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboLingua.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Key code 13 is Enter and 9 is Tab; either confirms the typed code in the same way the
        ' selection handler does, but only when the text is not empty.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If Me.ComboLingua.Text <> "" Then
                Me.ComboLingua.Visible = False
                Id_LinguaClient = Me.ComboLingua.Text
                Call TraduciFormTransferhqLocoIncassoDonorCorr()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub

    Private Sub TraduciFormTransferhqLocoIncassoDonorCorr()
        ' Errors are skipped, so a failing caption assignment does not stop the remaining captions
        ' from being set.
        On Error Resume Next

        ' Every branch sets the same fifteen captions, so switching language replaces all of them
        ' and leaves none from an earlier choice.
        Select Case Id_LinguaClient

            Case "EN"

                Frame1.Text = "Contra Value in €"
                Label1.Text = "Date"
                Label11.Text = "Record no."
                Label13.Text = "To Account."
                Label18.Text = "Currency"
                Label19.Text = "Rate"
                Label2.Text = "Project"
                Label21.Text = "Cash from Donor"
                Label22.Text = "Branch"
                Label3.Text = "Account Payable v/Donor"
                Label4.Text = "Record no."
                Label5.Text = "Field charged"
                Label6.Text = "Donor"
                Label8.Text = "Net Cashed"
                Label9.Text = "Description"

            Case "ES"

                Frame1.Text = "Contravalor en €"
                Label1.Text = "Fecha"
                Label11.Text = "Registro N."
                Label13.Text = "A la cuenta."
                Label18.Text = "Moeda"
                Label19.Text = "Tarifa"
                Label2.Text = "Projeto"
                Label21.Text = "Efectivo del Donante"
                Label22.Text = " Filial"
                Label3.Text = "Conta a Pagar v/Doador"
                Label4.Text = "Registro N."
                Label5.Text = "Filial cobrada"
                Label6.Text = "Donante"
                Label8.Text = "Neto cobrado"
                Label9.Text = "Descripción"

            Case "PO"

                Frame1.Text = "Contra Valor em €"
                Label1.Text = "Data"
                Label11.Text = "Registro Nr."
                Label13.Text = "Para conta."
                Label18.Text = "Divisa"
                Label19.Text = "Taxa"
                Label2.Text = "Proyecto"
                Label21.Text = "Dinheiro de Doadores"
                Label22.Text = "Rama"
                Label3.Text = "Cuenta por pagar v/Donante"
                Label4.Text = "Registro Nr."
                Label5.Text = "Oficina cargada"
                Label6.Text = "Doador"
                Label8.Text = "Cashed Net"
                Label9.Text = "Descrição"

            Case "FR"

                Frame1.Text = "Contre-valeur en €"
                Label1.Text = "Date"
                Label11.Text = "Enregistrez Nr."
                Label13.Text = "À comptes"
                Label18.Text = "Devise"
                Label19.Text = "Taux"
                Label2.Text = "Projet"
                Label21.Text = "Trésorerie provenant des donateurs"
                Label22.Text = "Oficine"
                Label3.Text = "Compte à payer contre le donateur"
                Label4.Text = "Enregistrez Nr."
                Label5.Text = "Champ chargé"
                Label6.Text = "Donateur"
                Label8.Text = "Encaissé net"
                Label9.Text = "Description"

            ' Any other code, including an empty one, gets the Italian captions.
            Case Else

                Frame1.Text = "Controvalore in €"
                Label1.Text = "Data"
                Label11.Text = "Record Nr."
                Label13.Text = "Al Conto"
                Label18.Text = "Valuta"
                Label19.Text = "Tasso"
                Label2.Text = "Progetto"
                Label21.Text = "Incasso Donor"
                Label22.Text = "Sede"
                Label3.Text = "Conto Debiti v/Donor"
                Label4.Text = "Record Nr."
                Label5.Text = "Field"
                Label6.Text = "Donor"
                Label8.Text = "Cash Netto"
                Label9.Text = "Descrizione"

        End Select

    End Sub

End Class
