' A Windows Forms dialog that declares a group box and a set of labels and fills in their captions
' according to the client language code held in Id_LinguaClient. The translation routine
' overwrites every caption it touches, so it should run after the controls have been created. If
' it runs earlier, the missing controls make each assignment fail, and the error handler silently
' skips it, leaving those captions unset.
Partial Friend Class TransfersALocoCorrezione
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each control is declared WithEvents, so handlers elsewhere in the partial class can attach
    ''' to it with a Handles clause. The fields are public, so code outside the form can reach them
    ''' too.
    ''' </summary>
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label20 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label

    ''' <summary>
    ''' Sets the caption of each listed control from a fixed string for one language. Each branch
    ''' assigns the same set of controls, so switching the language code replaces every caption this
    ''' routine manages. Calling it again with a different code simply overwrites the previous
    ''' texts.
    ''' </summary>
    Private Sub TraduciFormTransfersALocoCorrezione()
        ' If any assignment raises an error, execution moves on to the next line. A failed caption
        ' therefore stays as it was, no exception reaches the caller, and the remaining captions
        ' are still set.
        On Error Resume Next

        ' The branch is chosen by comparing Id_LinguaClient with four exact codes. For example,
        ' "FR" selects the French captions. Any other value, including an empty string, reaches
        ' the Italian default below.
        Select Case Id_LinguaClient
            Case "EN"
                ' Frame1 gets "Euro" in every branch, so its caption does not depend on the
                ' language.
                Frame1.Text = "Euro"
                Label1.Text = "Date"
                Label10.Text = "Net sent"
                Label11.Text = "Transaction No"
                Label12.Text = "Expense account"
                Label13.Text = "Account to be debited"
                Label16.Text = "Charge in Curr"
                Label2.Text = "Project"
                Label20.Text = "Account funds transfer"
                Label21.Text = "Transfer to project"
                Label22.Text = "Branch"
                Label24.Text = "Field"
                ' Label27 gets "BADGE" in every branch, so its text does not change with the
                ' language.
                Label27.Text = "BADGE"
                Label3.Text = "Gross charged"
                ' Label4 and Label5 receive identical text in each branch. To change one without
                ' the other, the strings must be edited separately in all five branches.
                Label4.Text = "Expend. in Italy"
                Label5.Text = "Expend. in Italy"

                Label6.Text = "Description"
                Label7.Text = "€ net sent"
                Label8.Text = "Currency"
                Label9.Text = "Change in €"

            Case "ES"
                Frame1.Text = "Euro"
                Label1.Text = "Fecha"
                Label10.Text = "Enviado neto"
                Label11.Text = "Número de transacción"
                Label12.Text = "Cuenta de gastos"
                Label13.Text = "La cuenta de adeudo"
                Label16.Text = "Recargo en divisa"
                Label2.Text = "Proyecto"
                Label20.Text = "Cuenta Transferencias de fondos"
                Label21.Text = "Transferir para projeto"
                Label22.Text = "Rama Principal"
                Label24.Text = "Rama Adm."
                Label27.Text = "BADGE"
                Label3.Text = "Bruto cargado"
                Label4.Text = "Gastos en Italia"
                Label5.Text = "Gastos en Italia"

                Label6.Text = "Descripción"
                Label7.Text = "€ neto enviado"
                Label8.Text = "Moneda"
                Label9.Text = "Cambio en €"

            Case "PO"
                Frame1.Text = "Euro"
                Label1.Text = "Data"
                Label10.Text = "Net Postado"
                Label11.Text = "Transação Não"
                Label12.Text = "Conta de despesa"
                Label13.Text = "Conta a ser debitada"
                Label16.Text = "Val de Débito."
                Label2.Text = "Projeto"
                Label20.Text = "Cuenta  Transferências de fundos"
                Label21.Text = "Transferir al proyecto"
                Label22.Text = "Filial Comp."
                Label24.Text = "Filial debitado"
                Label27.Text = "BADGE"
                Label3.Text = "Cobrado Gross"
                Label4.Text = "Despesas na Itália"
                Label5.Text = "Despesas na Itália"

                Label6.Text = "Descrição"
                Label7.Text = "€ net enviado"
                Label8.Text = "Moeda"
                Label9.Text = "Câmbios em €"

            Case "FR"
                Frame1.Text = "Euro"
                Label1.Text = "Date"
                Label10.Text = "Posté net"
                Label11.Text = "Numéro de transaction"
                Label12.Text = "Compte de dépenses"
                Label13.Text = "Compte à débiter"
                Label16.Text = "Val de débit."
                Label2.Text = "Projet"
                Label20.Text = "Compte Transfère des fonds"
                Label21.Text = "Transfert vers le projet"
                Label22.Text = "Branche Compétence"
                Label24.Text = "Branche Adm"
                Label27.Text = "BADGE"
                Label3.Text = "Chargée brut"
                Label4.Text = "Dépenses en Italie"
                Label5.Text = "Dépenses en Italie"

                Label6.Text = "Description"
                Label7.Text = "€ nets envoié"
                Label8.Text = "Devise"
                Label9.Text = "Variation €"

            ' This branch is the fallback: it sets the Italian captions whenever none of the four
            ' codes above matches. To support a new language, add a Case above it that assigns the
            ' same controls. Any control the new Case leaves out keeps whatever text it had
            ' before.
            Case Else
                Frame1.Text = "Euro"
                Label1.Text = "Data"
                Label10.Text = "Netti inviati"
                Label11.Text = "N° transazione"
                Label12.Text = "Conto spese"
                Label13.Text = "Conto da addebitare"
                Label16.Text = "Addebito in val."
                Label2.Text = "Progetto"
                Label20.Text = "Conto dei trasferimenti fondi"
                Label21.Text = "Trasferimenti ai Progetti"
                Label22.Text = "Sede Competenza"
                Label24.Text = "Sede Amministrativa"
                Label27.Text = "BADGE"
                Label3.Text = "Lordo addebitato"
                Label4.Text = "Spese in Italia"
                Label5.Text = "Spese in Italia"

                Label6.Text = "Descrizione"
                Label7.Text = "€ netti inviati"
                Label8.Text = "Valuta"
                Label9.Text = "Cambio in €"

        End Select


    End Sub 'TraduciForm

End Class
