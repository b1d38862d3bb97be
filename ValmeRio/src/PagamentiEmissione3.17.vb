' Puts translated captions on this payment form's labels, tab pages and check boxes. One method
' reads the language code in Id_LinguaClient and picks one of five fixed caption sets: English,
' Spanish, Portuguese, French, or the Italian set used for every other code. Each set writes the
' same controls, so calling the method again after the code changes replaces every caption. It
' keeps no state of its own and touches only control text. The nested DataGridViewComboBoxCell
' type is an empty subclass of DataGridViewCell declared inside the form.
Partial Class PagamentiEmissione3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Only writes Text properties. It reads nothing back from the controls and changes no data,
    ''' layout or check state. It must run after the designer controls exist, because each
    ''' assignment dereferences a control field. If a field is still Nothing, the error is swallowed
    ''' by the handler below and that caption stays as it was.
    ''' </summary>
    Private Sub TraduciFormPagamentiEmissione3()

        ' An error in any assignment is skipped and execution resumes at the following statement.
        ' One failing control therefore does not stop the remaining captions from being set, and
        ' no exception ever reaches the caller.
        On Error Resume Next

        ' Only the four literal codes below get their own branch. Any other value, an empty or
        ' unknown code included, reaches Case Else, so Italian rather than English is the
        ' fallback.
        Select Case Id_LinguaClient
            ' English captions. Keep the branches in step: a control left out of one branch keeps
            ' whatever text it had before. If the method has already run, that can be the previous
            ' language's caption.
            Case "EN"
                Label56.Text = "B.Line F7-F8-F9"
                Label37.Text = "Agency"
                Label35.Text = "Kind"
                Label33.Text = "Bank"
                Label31.Text = "SWIFT"
                Label29.Text = "Project"
                Label10.Text = "View: Digit B.Items"
                Label16.Text = "Description"
                Label25.Text = "Amount of payment"
                Label27.Text = "Bank Amount"
                ' Label21 gets this same English text in the EN, ES, PO and FR branches. Only Case
                ' Else gives it a different wording.
                TabPage3.Text = "Personal data"
                Label36.Text = "Amount in Currency"
                lblLabels0.Text = "Date of Submission"
                Label20.Text = "B.Line Withholding Tax"
                Label21.Text = "Submit manually  slips payment"
                ' The three check boxes are reached through Me while the labels are not. Both
                ' forms name the same form fields, so the prefix changes nothing.
                Me.CheckEstero.Text = "International Payment"
                lblLabels1.Text = "Account"
                lblLabels2.Text = "Amount of Payments"
                Label3.Text = "Account Nr."
                Label2.Text = "Bank Name"
                Label1.Text = "IBAN"
                Label30.Text = "Account Nr."
                Label8.Text = "Only B.Items Project A---->Z"
                Label38.Text = "CBI"
                Label39.Text = "SIA"
                Label28.Text = "BIC - SWIFT"
                Me.CheckSepa.Text = "SEPA"
                Me.CheckEuro.Text = "Payment In €"
                TabPage1.Text = "List"
                TabPage2.Text = "Currency Statistical Surveys"
                Label32.Text = "Nominee C/C"
                Label26.Text = "IBAN"
                Label24.Text = "VAT Number"
                Label23.Text = "TIN Number"
                Label6.Text = "Country"
                Label5.Text = "Distr"
                Label4.Text = "Town"
                Label13.Text = "Address"
                Label14.Text = "Name"
                Label22.Text = "Branch"
                Label7.Text = "Clear filters"
                Label11.Text = "ZIP Code"
                Label15.Text = "Receiver"
                Label12.Text = "Amount"
                Label19.Text = "Doc. Date"
                Label18.Text = "Doc. Number"
                Label17.Text = "Currency"
                Label9.Text = "Currency"
                Label34.Text = "BADGE"


            ' Spanish captions for the code "ES". They cover the same controls in the same order
            ' as the English branch, so a control added to one branch must be added here too.
            Case "ES"
                Label56.Text = "B. Línea F7-F8-F9"
                Label37.Text = "Sucursal"
                Label35.Text = "Tipo"
                Label33.Text = "Banco"
                Label31.Text = "SWIFT"
                Label29.Text = "Proyecto"
                Label10.Text = "Ver: Dígito B.Artículos"
                Label16.Text = "Descripción"
                Label25.Text = "Monto de pago"
                Label27.Text = "Importe"
                TabPage3.Text = "Información personal"
                Label36.Text = "Monto en moneda"
                lblLabels0.Text = "Fecha Presentación"
                Label20.Text = "B. Línea Retención de Impuestos"
                Label21.Text = "Submit manually  slips payment"
                Me.CheckEstero.Text = "Pago al estero"
                lblLabels1.Text = "C/Corriente"
                lblLabels2.Text = "Monto de pagos"
                Label3.Text = "C/Corriente"
                Label2.Text = "Nome do banco"
                Label1.Text = "IBAN"
                Label30.Text = "C/Corriente"
                Label8.Text = "Sólo B. Elementos Proyecto A---->Z"
                Label38.Text = "CBI"
                Label39.Text = "SIA"
                Label28.Text = "BIC-SWIFT"
                Me.CheckSepa.Text = "SEPA"
                Me.CheckEuro.Text = "Pago em Euro"
                TabPage1.Text = "Lista"
                TabPage2.Text = "Encuestas estadísticas de divisas"
                Label32.Text = "Nominado C/C"
                Label26.Text = "IBAN"
                Label24.Text = "Número de IVA"
                Label23.Text = "CF / Matr. / Designación"
                Label6.Text = "Pays"
                Label5.Text = "Prov"
                Label4.Text = "Ciudad"
                Label13.Text = "Dirección"
                Label14.Text = "Nombre"
                Label22.Text = "Rama Principal"
                Label7.Text = "Limpiar Filtros"
                Label11.Text = "CODE P."
                Label15.Text = "Receptor"
                Label12.Text = "Importe"
                Label19.Text = "Fecha Doc."
                Label18.Text = "Doc. Número"
                Label17.Text = "Moneda"
                Label9.Text = "Moneda"
                Label34.Text = "BADGE"


            ' Portuguese captions. The test is on the literal "PO", so only that exact value
            ' selects this branch; any other spelling of the code falls through to the Italian
            ' set.
            Case "PO"
                Label56.Text = "Linha B. F7-F8-F9"
                Label37.Text = "Agência"
                Label35.Text = "Tipo"
                Label33.Text = "Banco"
                Label31.Text = "SWIFT"
                Label29.Text = "Projeto"
                Label10.Text = "Visualizar: Dígito B.Itens"
                Label16.Text = "Descrição"
                Label25.Text = "Valor do Pagamento"
                Label27.Text = "Valor"
                TabPage3.Text = "Dados pessoais"
                Label36.Text = "Montante em moeda"
                lblLabels0.Text = "Dados Apresentação"
                Label20.Text = "C. Imposto Retido na Fonte"
                Label21.Text = "Submit manually  slips payment"
                Me.CheckEstero.Text = "Pago Internacional"
                lblLabels1.Text = "Banco C/Corrente"
                lblLabels2.Text = "Pagamentos Montante"
                Label3.Text = "Banco C/Corrente"
                Label2.Text = "Nombre del banco"
                Label1.Text = "IBAN"
                Label30.Text = "Banco C/Corrente"
                Label8.Text = "Somente B.Items Projeto A---->Z"
                Label38.Text = "CBI"
                Label39.Text = "SIA"
                Label28.Text = "BIC-SWIFT"
                Me.CheckSepa.Text = "SEPA"
                Me.CheckEuro.Text = "Pago En €"
                TabPage1.Text = "Lista"
                TabPage2.Text = "Pesquisas estatísticas monetárias"
                Label32.Text = "Nomeado C/C"
                Label26.Text = "IBAN"
                Label24.Text = "IVA"
                Label23.Text = "M/Matrs./ Designação"
                Label6.Text = "Paìs"
                Label5.Text = "Prov"
                Label4.Text = "Cidade"
                Label13.Text = "Endereço"
                Label14.Text = "Nome"
                Label22.Text = "Filial Comp."
                Label7.Text = "Limpar filtros"
                Label11.Text = "Código p."
                Label15.Text = "Receptor"
                Label12.Text = "Valor"
                Label19.Text = "Data Doc."
                Label18.Text = "Número Doc."
                Label17.Text = "Moeda"
                Label9.Text = "Moeda"
                Label34.Text = "BADGE"


            ' French captions for the code "FR", covering the same controls as every other branch.
            Case "FR"
                Label56.Text = "B. Ligne F7-F8-F9"
                Label37.Text = "Agence"
                Label35.Text = "Type Anagr."
                Label33.Text = "Banque"
                Label31.Text = "SWIFT"
                Label29.Text = "Projet"
                ' ChrW(160) is a no-break space. Placed on both sides of the colon, it gives the
                ' French spacing before a colon and keeps the label from wrapping between the
                ' word, the colon and the text that follows.
                Label10.Text = "Vue" & ChrW(160) & ":" & ChrW(160) & "Chiffre B.Items"
                Label16.Text = "Description"
                Label25.Text = "Montant du paiement"
                Label27.Text = "Montant"
                TabPage3.Text = "Données personnelles"
                Label36.Text = "Montant en devise"
                lblLabels0.Text = "Présentation de données"
                Label20.Text = "B. Retenue à la source en ligne"
                Label21.Text = "Submit manually  slips payment"
                Me.CheckEstero.Text = "Paiement international"
                lblLabels1.Text = "Banco C/Corrente"
                lblLabels2.Text = "Montant Paiements"
                Label3.Text = "C/bancaire"
                Label2.Text = "Nom de banque"
                Label1.Text = "IBAN"
                Label30.Text = "C/bancaire"
                Label8.Text = "Uniquement le projet B.Items A---->Z"
                Label38.Text = "CBI"
                Label39.Text = "SIA"
                Label28.Text = "BIC-SWIFT"
                Me.CheckSepa.Text = "SEPA"
                Me.CheckEuro.Text = "Paiement En €"
                TabPage1.Text = "Liste"
                TabPage2.Text = "Enquêtes statistiques monétaires"
                Label32.Text = "Nominé C/C"
                Label26.Text = "IBAN"
                Label24.Text = "Code Iva"
                Label23.Text = "CF / MATRS. / Désignation"
                Label6.Text = "Pays"
                Label5.Text = "Prov"
                Label4.Text = "Ville"
                Label13.Text = "Adresse"
                Label14.Text = "Nom"
                Label22.Text = "Branche Compétence"
                Label7.Text = "Effacer les filtres"
                Label11.Text = "CEP"
                Label15.Text = "Destinataire"
                Label12.Text = "Montant"
                Label19.Text = "Date de Doc."
                Label18.Text = "Nombre Doc."
                Label17.Text = "Devise"
                Label9.Text = "Devise"
                Label34.Text = "BADGE"


            ' Italian captions, shown for any value of Id_LinguaClient not matched above. This is
            ' also the text the form ends up with when the code is empty or unrecognised.
            Case Else
                Label56.Text = "B.Line F7-F8-F9"
                Label37.Text = "Sportello"
                Label35.Text = "Tipo Anagr."
                Label33.Text = "Banca"
                Label31.Text = "SWIFT"
                Label29.Text = "Progetto"
                Label10.Text = "Visualizza: Digit B.Items"
                Label16.Text = "Descrizione"
                Label25.Text = "Importo pagamento"
                Label27.Text = "Importo"
                TabPage3.Text = "Dati Anagrafici"
                Label36.Text = "Importo in Valuta"
                lblLabels0.Text = "Data Presentazione"
                Label20.Text = "B.Line Ritenuta Fiscale"
                Label21.Text = "Distinta Pagamenti Stipendi"
                Me.CheckEstero.Text = "Pag. Estero"
                lblLabels1.Text = "C/Corrente"
                lblLabels2.Text = "Importo Pagamenti"
                Label3.Text = "C/Corrente"
                Label2.Text = "Nome Banca"
                Label1.Text = "IBAN"
                Label30.Text = "C/Corrente"
                Label8.Text = "Solo B.Items Progetto A---->Z"
                Label38.Text = "Codice CBI"
                Label39.Text = "Codice SIA"
                Label28.Text = "BIC - SWIFT"
                Me.CheckSepa.Text = "Pag. SEPA"
                Me.CheckEuro.Text = "Pag. in Euro"
                TabPage1.Text = "List"
                TabPage2.Text = "Rilevazioni Statistiche Valutarie"
                Label32.Text = "Intestatario C/C"
                Label26.Text = "IBAN"
                Label24.Text = "Partita IVA"
                Label23.Text = "Codice Fiscale"
                Label6.Text = "Stato"
                Label5.Text = "Prov"
                Label4.Text = "Comune"
                Label13.Text = "Indirizzo"
                Label14.Text = "Nome"
                Label22.Text = "Sede Competenza"
                Label7.Text = "Rimuovi filtri"
                Label11.Text = "CAP"
                Label15.Text = "Creditore"
                Label12.Text = "Importo"
                Label19.Text = "Data Doc."
                Label18.Text = "Numero Doc."
                Label17.Text = "Valuta"
                Label9.Text = "Valuta"
                Label34.Text = "BADGE"

        End Select

    End Sub

    ''' <summary>
    ''' Because this type is nested in the form, an unqualified use of the name
    ''' DataGridViewComboBoxCell inside PagamentiEmissione3, in any of its partial files, resolves
    ''' to it rather than to System.Windows.Forms.DataGridViewComboBoxCell. Code there that needs
    ''' the framework combo-box cell must use the full namespace. It declares no members, so it
    ''' behaves only as DataGridViewCell provides.
    ''' </summary>
    Public Class DataGridViewComboBoxCell
        Inherits DataGridViewCell

    End Class

End Class
