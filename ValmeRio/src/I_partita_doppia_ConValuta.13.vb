' Sets the visible captions of this form's buttons, labels and tab pages to text in the client's
' language. A single private routine does all the work. It first asks IsLd about this module's
' name and returns without touching anything when that check fails. Otherwise it branches on
' Id_LinguaClient and writes a fixed block of captions for English, Spanish, Portuguese or French,
' and any other value gets the Italian block. Every branch writes the same controls, so the only
' state involved is their Text properties plus the two outside values read at the start.
Partial Class I_partita_doppia_ConValuta
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Private, so it can only be called from code inside this class. It must run after the
    ''' controls have been created; otherwise each assignment fails and is skipped by the handler
    ''' below. Calling it again just rewrites every caption for the current value of
    ''' Id_LinguaClient.
    ''' </summary>
    Private Sub TraduciFormI_partita_doppia_ConValuta()

        ' With Resume Next, a failing assignment (for example on a control that is Nothing at that
        ' moment) is skipped and execution continues with the next caption. One bad control
        ' therefore never leaves the rest untranslated, but the failure is not reported to the
        ' caller.
        On Error Resume Next


        ' Kept equal to the class name. IsLd receives this string rather than the type, so
        ' renaming the class does not change the value that is checked.
        Const NomeModulo As String = "I_partita_doppia_ConValuta"


        ' When IsLd returns False, no caption is touched and every control keeps whatever text it
        ' already had, whether from the designer or from an earlier call.
        If Not IsLd(NomeModulo) Then Exit Sub


        ' Id_LinguaClient is compared with the codes below in order and the first match wins.
        ' Matching follows the project's Option Compare setting, which by default is
        ' case-sensitive, so under that default "en" would not hit the "EN" branch and would fall
        ' through to the Italian captions.
        Select Case Id_LinguaClient


            ' English block. Its captions are plain string literals with no lookup table behind
            ' them, so changing any wording means editing the matching line in this block
            ' directly.
            Case "EN"

                Button1.Text = "Payments"
                Button2.Text = "Cash from Donor"
                Button3.Text = "Compensation Between Projects"
                Button4.Text = "Distribute"
                ' In every block the ComContab captions come between the Button and Command
                ' captions. Order inside a block has no effect, because each line sets a different
                ' control and none reads another's text.
                ComContab11.Text = "Advance for Staff"
                ComContab14.Text = "Withdrawal from Bank"
                ComContab16.Text = "Cash from private donor"
                ComContab5.Text = "Local Staff"
                ComContab7.Text = "Purchases"
                Command16.Text = "Cash from Donor On Field"
                Command2.Text = "Send funds to Branch"
                Command21.Text = "Send funds to HQ"
                Command23.Text = "Cashed"
                Command27.Text = "Project Subscription"
                Command28.Text = "Transfers from HQ"
                Command30.Text = "Account diversion"
                Command40.Text = "Loan Between Projects"
                Command41.Text = "Transfers Received"
                Command42.Text = "Loans between Branches"
                Command55.Text = "Inserting perceiver"
                Command59.Text = "Pay Slipp HQ"
                Command6.Text = "Transfer to Field"
                Command7.Text = "Change of currency"
                Command70.Text = "Refund to ONG"
                Command8.Text = "Purchase Currency in HQ"

                ' Label13/Label14, Label23/Label24 and Label4/Label6 are three separate
                ' debit/credit caption pairs that carry the same words in each block. Rewording
                ' one pair should be repeated on the other two to keep the form consistent.
                Label1.Text = "Field"
                Label10.Text = "View: Digit B.Items"
                Label11.Text = "Description"
                Label12.Text = "Ref. Nr"
                Label13.Text = "Debit"
                Label14.Text = "Credit"
                Label15.Text = "Budget"
                Label16.Text = "Balance"
                Label17.Text = "Res. Nr."
                Label18.Text = "Doc. Number"
                Label19.Text = "Doc. Date"
                Label2.Text = "Date"
                Label20.Text = "Enter timetable automatically"
                Label21.Text = "Double entry"
                Label22.Text = "Branch"
                Label23.Text = "Debit"
                Label24.Text = "Credit"
                Label25.Text = "Fixed exchange"
                ' Label26 to Label28 carry a euro sign in all five blocks. They are the only
                ' captions here that name a currency, unlike the plain debit, credit and balance
                ' labels.
                Label26.Text = "€ Balance"
                Label27.Text = "€ CREDIT"
                Label28.Text = "€ DEBIT"
                Label29.Text = "Project"
                Label3.Text = "Report Date"
                Label30.Text = "Only B.Items Project A---->Z"
                Label31.Text = "Clear filters"
                Label32.Text = "Pr.Nt."
                Label33.Text = "Quantity"
                Label4.Text = "Debit"
                Label5.Text = "Deb/Creditor"
                Label6.Text = "Credit"
                Label7.Text = "Currency"
                Label8.Text = "Balance"
                Label9.Text = "Record Nr"


                ' Tab page captions are set last in each block. TabPage1 reads "Main" both here
                ' and in the fallback block.
                TabPage1.Text = "Main"
                TabPage2.Text = "Pay Slip and Suppliers"
                TabPage3.Text = "Projects"
                TabPage4.Text = "Currencies"

            ' Spanish block. Like every branch, it writes each of the same controls. A control
            ' added to the form needs a line in all five blocks, or it keeps its previous text in
            ' whichever languages lack one.
            Case "ES"

                Button1.Text = "Pagos"
                Button2.Text = "Efectivo del Donante"
                Button3.Text = "Compensação entre projetos"
                Button4.Text = "Distribuir"
                ComContab11.Text = "Avanço para funcionários"
                ComContab14.Text = "Retiro del banco"
                ComContab16.Text = "Dinheiro de doador privado"
                ComContab5.Text = "Personal Local"
                ComContab7.Text = "Compras"
                Command16.Text = "Efectivo del Donante"
                Command2.Text = "Enviar fondos a la sucursal"
                Command21.Text = "Enviar fondos a la sede"
                Command23.Text = "Cobrado"
                Command27.Text = "Assinatura do Projeto"
                Command28.Text = "Traslados desde las Oficinas"
                Command30.Text = "Cuenta desvío"
                Command40.Text = "Préstamo entre projetos"
                Command41.Text = "Transferências recebidas"
                Command42.Text = "Préstamos entre Sucursales"
                Command55.Text = "Inserción perceptor"
                Command59.Text = "Pay Roll Italy"
                Command6.Text = "Transferir para campo"
                Command7.Text = "Cambio de moneda"
                Command70.Text = "Reembolso para ONG"
                Command8.Text = "Compra de divisas en Sede"
                Label1.Text = "Rama Adm."
                Label10.Text = "Ver: Dígito B.Artículos"
                Label11.Text = "Descripción"
                Label12.Text = "Ref. Nº"
                Label13.Text = "Débito"
                Label14.Text = "Haber"
                Label15.Text = "Presupuesto"
                Label16.Text = "Balanza"
                Label17.Text = "Res. Nº."
                Label18.Text = "Doc. Número"
                Label19.Text = "Fecha Doc."
                Label2.Text = "Fecha"
                Label20.Text = "Entrar Programación automáticamente"
                Label21.Text = "Doble entrada"
                Label22.Text = "Rama Principal"
                Label23.Text = "Débito"
                Label24.Text = "Haber"
                Label25.Text = "Cambio fijo"
                Label26.Text = "€ Saldo"
                Label27.Text = "€ HABER"
                Label28.Text = "€ DEBE"
                Label29.Text = "Proyecto"
                Label3.Text = "Informe Fecha"
                Label30.Text = "Sólo B. Elementos Proyecto A---->Z"
                Label31.Text = "Limpiar Filtros"
                Label32.Text = "Pr.Nt."
                Label33.Text = "Quantidade"
                Label4.Text = "Débito"
                Label5.Text = "Deb/Acreedor"
                Label6.Text = "Haber"
                Label7.Text = "Moneda"
                Label8.Text = "Saldos"
                Label9.Text = "Nr. Registro"
                TabPage1.Text = "Principal"
                TabPage2.Text = "Salario y Proveedores"
                TabPage3.Text = "Proyectos"
                TabPage4.Text = "Monedas"

            ' "PO" is the only code this routine treats as Portuguese. A client value such as "PT"
            ' would not match here and would receive the Italian fallback captions instead.
            Case "PO"

                Button1.Text = "Pagamentos"
                Button2.Text = "Dinheiro de Doadores"
                Button3.Text = "Compensación entre proyectos"
                Button4.Text = "Distribuir"
                ComContab11.Text = "Anticipo para el personal"
                ComContab14.Text = "Retirada do Banco"
                ComContab16.Text = "Efectivo de donante privado"
                ComContab5.Text = "Staff local"
                ComContab7.Text = "Compras"
                Command16.Text = "Dinheiro de Doadores"
                Command2.Text = "Envie fundos para a filial"
                Command21.Text = "Envie fundos para a sede"
                Command23.Text = "Sacado"
                Command27.Text = "Suscripción de proyecto"
                Command28.Text = "Transferências dos Filials"
                Command30.Text = "Desvio de conta"
                Command40.Text = "Préstamo entre proyectos"
                Command41.Text = "Transferencias recibidas"
                Command42.Text = "Préstamo entre filiais"
                Command55.Text = "Inserindo percipient"
                Command59.Text = "Folha de pagamento"
                Command6.Text = "Transferencia al campo"
                Command7.Text = "Cambio de moneda"
                Command70.Text = "Reembolso a ONG"
                Command8.Text = "Compra de moeda no Sede"
                Label1.Text = "Filial debitado"
                Label10.Text = "Visualizar: Dígito B.Itens"
                Label11.Text = "Descrição"
                Label12.Text = "Ref. Nº"
                Label13.Text = "Débito"
                Label14.Text = "Have"
                Label15.Text = "Orçamento"
                Label16.Text = "Saldo Da Conta"
                Label17.Text = "Res. Nro."
                Label18.Text = "Número Doc."
                Label19.Text = "Data Doc."
                Label2.Text = "Data"
                Label20.Text = "Programação Calendario automática"
                Label21.Text = "Entrada dupla"
                Label22.Text = "Filial Comp."
                Label23.Text = "Débito"
                Label24.Text = "Have"
                Label25.Text = "Câmbios fixo"
                Label26.Text = "€ Balanço"
                Label27.Text = "HAVE €"
                Label28.Text = "€ DARE"
                Label29.Text = "Projeto"
                Label3.Text = "Data do relatório"
                Label30.Text = "Somente B.Items Projeto A---->Z"
                Label31.Text = "Limpar filtros"
                Label32.Text = "Pr.Nt."
                Label33.Text = "Cantidad"
                Label4.Text = "Débito"
                Label5.Text = "Cre/Devedores"
                Label6.Text = "Have"
                Label7.Text = "Moeda"
                Label8.Text = "Saldos"
                Label9.Text = "Nr. Inscrição"
                TabPage1.Text = "Principal"
                TabPage2.Text = "Salário e Fornecedores"
                TabPage3.Text = "Projetos"
                TabPage4.Text = "Moedas"


            ' French block, the last explicit language checked before the fallback.
            Case "FR"

                Button1.Text = "Paiements"
                Button2.Text = "Trésorerie provenant des donateurs"
                Button3.Text = "Compensation entre projets"
                Button4.Text = "Distribuer"
                ComContab11.Text = "Avance pour le personnel"
                ComContab14.Text = "Retrait de la banque"
                ComContab16.Text = "Argent provenant d'un donateur privé"
                ComContab5.Text = "Personnel local"
                ComContab7.Text = "Achats"
                Command16.Text = "Trésorerie provenant des donateurs"
                Command2.Text = "Envoyer des fonds à la succursale"
                Command21.Text = "Envoyer des fonds au siège"
                Command23.Text = "Encaissé"
                Command27.Text = "Abonnement au projet"
                Command28.Text = "Transferts de Branche"
                Command30.Text = "Détournement"
                Command40.Text = "Prêt entre projets"
                Command41.Text = "Transferts reçus"
                Command42.Text = "Prêts entre succursales"
                Command55.Text = "Insertion percipient"
                Command59.Text = "Paie Itali"
                Command6.Text = "Transfert vers le field"
                Command7.Text = "Changement de devise"
                Command70.Text = "Remboursement à l'ONG"
                Command8.Text = "Achetez devise dans siège"
                Label1.Text = "Branche Adm"
                Label10.Text = "Vue : Chiffre B.Items"
                Label11.Text = "Description"
                Label12.Text = "Réf. N°"
                Label13.Text = "Donner"
                Label14.Text = "Crédit"
                Label15.Text = "Budget"
                Label16.Text = "Solde du compte"
                Label17.Text = "Rés. N°"
                Label18.Text = "Nombre Doc."
                Label19.Text = "Date de Doc."
                Label2.Text = "Date"
                Label20.Text = "Calendrier automatique"
                Label21.Text = "Double entrée"
                Label22.Text = "Branche Compétence"
                Label23.Text = "Donner"
                Label24.Text = "Crédit"
                Label25.Text = "Changer fixe"
                Label26.Text = "€ Solde"
                Label27.Text = "HAVE €"
                Label28.Text = "€ DARE"
                Label29.Text = "Projet"
                Label3.Text = "Date du rapport"
                Label30.Text = "Uniquement le projet B.Items A---->Z"
                Label31.Text = "Effacer les filtres"
                Label32.Text = "Pr.Nt."
                Label33.Text = "Quantité"
                Label4.Text = "Donner"
                Label5.Text = "Déb/Créancier"
                Label6.Text = "Crédit"
                Label7.Text = "Devise"
                Label8.Text = "Soldes"
                Label9.Text = "Nr inscription"
                TabPage1.Text = "Principal"
                TabPage2.Text = "Salaire et fournisseurs"
                TabPage3.Text = "Projets"
                TabPage4.Text = "Devises"

            ' Any value not matched above lands here, including an empty string or an unexpected
            ' code. A new language must be added as its own Case above this line, because Case
            ' Else catches everything that reaches it.
            Case Else

                ' The fallback captions are Italian, with a few English terms left as they are,
                ' for example "Cash From Donor", "Local Staff" and "Purchases".
                Button1.Text = "Pagamenti"
                Button2.Text = "Cash From Donor"
                Button3.Text = "Compensazioni tra Progetti"
                Button4.Text = "Ripartisci"
                ComContab11.Text = "Anticipi Staff"
                ComContab14.Text = "Prelievo da Banca"
                ComContab16.Text = "Incasso da Donat. Privato"
                ComContab5.Text = "Local Staff"
                ComContab7.Text = "Purchases"
                Command16.Text = "Incasso Donor in Loco"
                Command2.Text = "Invia fondi a sedi"
                Command21.Text = "Invio fondi ad HQ"
                Command23.Text = "Incassi"
                Command27.Text = "Firma Progetto"
                Command28.Text = "Trasf. dalla Sede"
                Command30.Text = "Giroconto"
                Command40.Text = "Prestito tra Prog."
                Command41.Text = "Trasf. Ricevuti"
                Command42.Text = "Prestito tra sedi"
                Command55.Text = "Inserimento Percipienti"
                Command59.Text = "Buste Dipendenti"
                Command6.Text = "Trasf. A Loco"
                Command7.Text = "Cambio Valuta"
                Command70.Text = "Rimb. A ONG"
                Command8.Text = "Acquisto Valuta in Sede"
                Label1.Text = "Sede Amministrativa"
                Label10.Text = "Visualizza: Digit B.Items"
                Label11.Text = "Descrizione"
                Label12.Text = "Ref. Nr"
                Label13.Text = "Dare"
                Label14.Text = "Avere"
                Label15.Text = "Budget"
                Label16.Text = "Saldo Conto"
                Label17.Text = "Ris. Nr."
                Label18.Text = "Numero Doc."
                Label19.Text = "Data Doc."
                Label2.Text = "Data"
                Label20.Text = "Scadenziario Automatico"
                Label21.Text = "PartitaDoppia"
                Label22.Text = "Sede Competenza"
                Label23.Text = "Dare"
                Label24.Text = "Avere"
                Label25.Text = "Cambio Fisso"
                Label26.Text = "€ Saldo"
                Label27.Text = "€ AVERE"
                Label28.Text = "€ DARE"
                Label29.Text = "Progetto"
                Label3.Text = "Data report"
                Label30.Text = "Solo B.Items Progetto A---->Z"
                Label31.Text = "Elimina Filtri"
                Label32.Text = "PR. Nt."
                Label33.Text = "Quant."
                Label4.Text = "Dare"
                Label5.Text = "Fornitore"
                Label6.Text = "Avere"
                Label7.Text = "Valuta"
                Label8.Text = "Saldo"
                Label9.Text = "Nr registrazione"

                ' Fallback tab captions. TabPage1 keeps the English word "Main" while the other
                ' three are Italian.
                TabPage1.Text = "Main"
                TabPage2.Text = "Buste P. e fornitori"
                TabPage3.Text = "Progetti"
                ' After the last tab caption the Select ends and the routine returns. No explicit
                ' refresh or layout call follows; the Text assignments alone update what the form
                ' shows.
                TabPage4.Text = "Valute"

        End Select


    End Sub

End Class
