' Sets the captions of the PagamentiEmissione4 form to the client's language. One routine reads
' the language code in Id_LinguaClient and writes fixed texts into the labels, check boxes and tab
' page titles of the form's invoice payment, bill insertion and submission areas. Each language
' branch assigns the same controls in the same order, so after a call every one of them shows a
' caption from a single language. The routine only sets Text properties and reads no data. The
' controls must already exist when it runs, and calling it again just overwrites the captions. The
' file also declares a nested cell type whose name hides the standard Windows Forms combo box cell
' inside this form.
Imports System.Data.Odbc
Partial Class PagamentiEmissione4
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Has no parameters and no return value; its only input is the form-wide language code, and
    ''' its only effect is on the Text of controls declared in the other half of this partial class.
    ''' </summary>
    Private Sub TraduciFormPagamentiEmissione4()
        ' The match is on exact two-letter codes (EN, ES, PO, FR). Any other value, including the
        ' Italian default, falls through to Case Else, so the Italian texts are the fallback for
        ' every unrecognised code.
        Select Case Id_LinguaClient
            ' English branch. To add a language, copy a whole branch and keep every assignment,
            ' because a control skipped in one branch keeps whatever caption it showed before.
            Case "EN"
                ' The first six assignments cover the invoice payment area: project, BIC, euro
                ' flag, IBAN, SEPA flag and town.
                Label29.Text = "Project"
                Label28.Text = "BIC - SWIFT"
                CheckEuro.Text = "Payment In €"
                Label6.Text = "IBAN"
                ' There are two SEPA check boxes, CheckSepa1 here and CheckSepa in the submission
                ' area, and each is captioned separately.
                CheckSepa1.Text = "SEPA"
                Label10.Text = "Town"

                'bollette
                TabPage2.Text = "Insertion of bills"
                ' CheckBox2 and CheckEuro carry the same euro payment caption but are separate
                ' controls, so both are set.
                CheckBox2.Text = "Payment In €"
                Label15.Text = "Data Presentation"
                Label4.Text = "BIC - SWIFT"
                lblLabels3.Text = "Disposal amount"
                ' Label36 is the amount expressed in the currency that Label17 names. It sits next
                ' to lblLabels3 and Label14, which hold the presentation and issue amounts.
                Label36.Text = "Amount Currency"
                Label17.Text = "Currency"
                Label13.Text = "CBI"
                Label11.Text = "Country"
                Label14.Text = "Issue Amount"
                Label20.Text = "SIA"
                Label5.Text = "Account Nr."
                ' CheckBox1 in the bill area and CheckEstero in the submission area both carry the
                ' foreign payment caption, and each branch sets both.
                CheckBox1.Text = "International Payment"
                Label2.Text = "Bank Name"

                'bollette fisse
                TabPage3.Text = "Submission"

                ' The submission area uses its own set of controls (Label19, lblLabels0 and the
                ' rest), which repeat captions already given to the bill area controls such as the
                ' CBI code, date, currency and bank name.
                Label19.Text = "CBI"
                lblLabels0.Text = "Data Presentation"
                Label22.Text = "Branch"
                Label9.Text = "Currency"
                Label7.Text = "Bank Name"
                CheckSepa.Text = "SEPA"
                lblLabels1.Text = "Account"
                ' lblLabels2, Label25, Label27 and lblLabels4 caption four different amounts: the
                ' payments, the amount to send, the bank amount and the list total. Keep them
                ' distinct when translating.
                lblLabels2.Text = "Amount of Payments"
                Label3.Text = "Account Nr."
                Label1.Text = "IBAN"
                Label16.Text = "Description"
                Label25.Text = "Sending Amount"
                Label12.Text = "SIA Code"
                Label27.Text = "Bank Amount"
                Label8.Text = "Nominee"
                lblLabels4.Text = "Total List"
                Label23.Text = "Account"
                Label18.Text = "Value Date"
                Label56.Text = "Credit Bank"
                ' Label21 holds the longest caption in each branch, the manual transfer of funds
                ' title. Longer translations may need more label width in the designer.
                Label21.Text = "Submission of Transfer of Funds"
                CheckEstero.Text = "Int.Payment"
            ' Spanish branch. It sets the same controls as the English one in the same order.
            Case "ES"
                Label29.Text = "Proyecto"
                Label28.Text = "BIC-SWIFT"
                CheckEuro.Text = "Pago em Euro"
                Label6.Text = "IBAN"
                CheckSepa1.Text = "SEPA"
                Label10.Text = "Ciudad"

                'bollette
                TabPage2.Text = "Inserción de billetes"
                CheckBox2.Text = "Pago em Euro"
                Label15.Text = "Fecha Presentación"
                Label4.Text = "BIC-SWIFT"
                lblLabels3.Text = "Monto Presentación"
                Label36.Text = "Importe moneda"
                Label17.Text = "Moneda"
                Label13.Text = "CBI"
                Label11.Text = "Pays"
                Label14.Text = "Monto de emisión"
                Label20.Text = "SIA"
                Label5.Text = "C/Corriente"
                CheckBox1.Text = "Pago al estero"
                Label2.Text = "Nome do banco"

                'bollette fisse
                TabPage3.Text = "Emitir"

                Label19.Text = "CBI"
                lblLabels0.Text = "Fecha Presentación"
                Label22.Text = "Rama Principal"
                Label9.Text = "Moneda"
                Label7.Text = "Nome do banco"
                CheckSepa.Text = "SEPA"
                lblLabels1.Text = "Cuenta"
                lblLabels2.Text = "Monto de pagos"
                Label3.Text = "C/Corriente"
                Label1.Text = "IBAN"
                Label16.Text = "Descripción"
                Label25.Text = "Monto de envío"
                Label12.Text = "SIA"
                Label27.Text = "Banco"
                Label8.Text = "Nominado"
                lblLabels4.Text = "Total Factura"
                Label23.Text = "Cuenta"
                Label18.Text = "Fecha De Validacion"
                Label56.Text = "banco de crédito"
                Label21.Text = "Envío de fondos de emisión manual"
                CheckEstero.Text = "Pago al estero"
            ' Branch for the PO code, with the same control set as the others.
            Case "PO"
                Label29.Text = "Projeto"
                Label28.Text = "BIC-SWIFT"
                CheckEuro.Text = "Pago En €"
                Label6.Text = "IBAN"
                CheckSepa1.Text = "SEPA"
                Label10.Text = "Cidade"

                'bollette
                TabPage2.Text = "Inserção de contas"
                CheckBox2.Text = "Pago En €"
                Label15.Text = "Dados Apresentação"
                Label4.Text = "BIC-SWIFT"
                lblLabels3.Text = "Montante Apresentação"
                Label36.Text = "Valor Moeda"
                Label17.Text = "Moeda"
                Label13.Text = "CBI"
                Label11.Text = "Paìs"
                Label14.Text = "Valor da emissão"
                Label20.Text = "SIA"
                Label5.Text = "Banco C/Corrente"
                CheckBox1.Text = "Pago Internacional"
                Label2.Text = "Nombre del banco"

                'bollette fisse
                TabPage3.Text = "Emissão Riba"

                Label19.Text = "CBI"
                lblLabels0.Text = "Dados Apresentação"
                Label22.Text = "Filial Comp."
                Label9.Text = "Moeda"
                Label7.Text = "Nombre del banco"
                CheckSepa.Text = "SEPA"
                lblLabels1.Text = "Conta"
                lblLabels2.Text = "Pagamentos Montante"
                Label3.Text = "Banco C/Corrente"
                Label1.Text = "IBAN"
                Label16.Text = "Descrição"
                Label25.Text = "Valor de envio"
                Label12.Text = "SIA"
                Label27.Text = "Banco"
                Label8.Text = "Nomeado"
                lblLabels4.Text = "Bill total"
                Label23.Text = "Conta"
                Label18.Text = "Valor Data"
                Label56.Text = "Banco de Crédito"
                Label21.Text = "Emissão manual de envio de fundos"
                CheckEstero.Text = "Pago Internacional"
            ' French branch, with the same control set as the others.
            Case "FR"
                Label29.Text = "Projet"
                Label28.Text = "BIC-SWIFT"
                CheckEuro.Text = "Paiement En €"
                Label6.Text = "IBAN"
                CheckSepa1.Text = "SEPA"
                Label10.Text = "Ville"

                'bollette
                TabPage2.Text = "Insertion des factures"
                CheckBox2.Text = "Paiement En €"
                Label15.Text = "Présentation de données"
                Label4.Text = "BIC-SWIFT"
                lblLabels3.Text = "Montant Présentation"
                Label36.Text = "Montant Devise"
                Label17.Text = "Devise"
                Label13.Text = "CBI"
                Label11.Text = "Pays"
                Label14.Text = "Montant d'émission"
                Label20.Text = "SIA"
                Label5.Text = "C/bancaire"
                CheckBox1.Text = "Paiement international"
                Label2.Text = "Nom de banque"

                'bollette fisse
                TabPage3.Text = "Problème distinct"

                Label19.Text = "CBI"
                lblLabels0.Text = "Présentation de données"
                Label22.Text = "Branche Compétence"
                Label9.Text = "Devise"
                Label7.Text = "Nom de banque"
                CheckSepa.Text = "SEPA"
                lblLabels1.Text = "Compte"
                lblLabels2.Text = "Montant Paiements"
                Label3.Text = "C/bancaire"
                Label1.Text = "IBAN"
                Label16.Text = "Description"
                Label25.Text = "Montant d'envoi"
                Label12.Text = "SIA"
                Label27.Text = "Banque"
                Label8.Text = "Nominé"
                lblLabels4.Text = "Bill total"
                Label23.Text = "Compte"
                Label18.Text = "Date de valeur"
                Label56.Text = "Banque de crédit"
                Label21.Text = "Émission manuelle Envoi de fonds"
                CheckEstero.Text = "Paiement international"
            ' The default branch is the only one that also runs for an empty or unknown language
            ' code, so it must stay complete for the form to show captions in every case.
            Case Else

                'pagamenti con fattura
                Label29.Text = "Progetto"
                ' The Italian captions use longer forms for some fields, such as Codice CBI and
                ' Codice SIA, where the other branches use the short code.
                Label28.Text = "BIC - SWIFT"
                CheckEuro.Text = "Pag. in Euro"
                Label6.Text = "IBAN"
                CheckSepa1.Text = "Pag. SEPA"
                Label10.Text = "Citta"

                'bollette
                TabPage2.Text = "Inserimento Distinte"
                CheckBox2.Text = "Pag. in Euro"
                Label15.Text = "Data Presentazione"
                Label4.Text = "BIC - SWIFT"
                lblLabels3.Text = "Importo Presentazione"
                Label36.Text = "Importo Val"
                Label17.Text = "Valuta"
                Label13.Text = "Codice CBI"
                Label11.Text = "Stato"
                Label14.Text = "Importo Emissione"
                Label20.Text = "Codice SIA"
                Label5.Text = "C/Corrente"
                CheckBox1.Text = "Pag. Estero"
                Label2.Text = "Nome Banca"

                'bollette fisse
                TabPage3.Text = "Emissione Distinta"

                ' Label19 and Label12 in the submission area mirror Label13 and Label20 in the
                ' bill area, which show the CBI and SIA codes.
                Label19.Text = "Codice CBI"
                lblLabels0.Text = "Data Presentazione"
                Label22.Text = "Sede Competenza"
                Label9.Text = "Valuta"
                Label7.Text = "Nome Banca"
                CheckSepa.Text = "Pag. SEPA"
                lblLabels1.Text = "Conto"
                lblLabels2.Text = "Importo Pagamenti"
                Label3.Text = "C/Corrente"
                Label1.Text = "IBAN"
                Label16.Text = "Descrizione"
                Label25.Text = "Importo Invio"
                Label12.Text = "Codice SIA"
                Label27.Text = "Importo Banca"
                Label8.Text = "Intestatario"
                lblLabels4.Text = "Totale Distinta"
                Label23.Text = "Conto"
                Label18.Text = "Data Valuta"
                Label56.Text = "Banca Credito"
                Label21.Text = "Emissione Manuale Invio Fondi"
                ' This is the last assignment of the default branch. After End Select, every
                ' covered control holds a caption from the branch that matched.
                CheckEstero.Text = "Pag. Estero"
        End Select

    End Sub

    ''' <summary>
    ''' Derives directly from DataGridViewCell and adds no members, so it has only the base cell
    ''' behaviour. Because a nested type wins name lookup over imported namespaces, any unqualified
    ''' DataGridViewComboBoxCell written inside this form, including its designer half, refers to
    ''' this class. The Windows Forms combo box cell has to be written with its full namespace here.
    ''' </summary>
    Public Class DataGridViewComboBoxCell
        Inherits System.Windows.Forms.DataGridViewCell

        ''' <summary>
        ''' An empty parameterless constructor that only runs the implicit base constructor. It lets
        ''' code create the cell with New and no arguments.
        ''' </summary>
        Public Sub New()
        End Sub
    End Class

End Class
