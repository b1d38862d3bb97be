' Sets the visible text of a Windows Forms form's buttons, labels, frames, option buttons and tab
' pages to one of five caption sets, chosen by the language code held in Id_LinguaClient. The
' controls are public fields declared WithEvents. Any event handler declared with a Handles clause
' on a field stays bound to whichever control that field currently holds. The translation routine
' only writes Text properties and reads no other state, so it has no required order beyond the
' controls already existing. A code of "EN", "ES", "PO" or "FR" selects its own set, and every
' other value falls back to the Case Else set.
Partial Friend Class Gestione_BudgetReportAndSALExtra
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each field is Public and WithEvents, so other code can read it or assign a different control
    ''' to it. When that happens, handlers attached through a Handles clause are detached from the
    ''' old control and attached to the new one. The caption that control shows still comes only
    ''' from the translation routine's next run.
    ''' </summary>
    Public WithEvents CommandEco As System.Windows.Forms.Button
    Public WithEvents Command38 As System.Windows.Forms.Button
    Public WithEvents Command37 As System.Windows.Forms.Button
    Public WithEvents Command22 As System.Windows.Forms.Button
    Public WithEvents Command46 As System.Windows.Forms.Button
    Public WithEvents Command27 As System.Windows.Forms.Button
    Public WithEvents Command39 As System.Windows.Forms.Button
    Public WithEvents Command41 As System.Windows.Forms.Button
    ''' <summary>
    ''' The numeric suffixes on these labels do not follow the order in which the translation
    ''' routine assigns their captions. Finding or changing a label's text means searching by name
    ''' in each of the five language branches, not by position.
    ''' </summary>
    Public WithEvents Label37 As System.Windows.Forms.Label
    Public WithEvents Label35 As System.Windows.Forms.Label
    Public WithEvents Label19 As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents Label14 As System.Windows.Forms.Label
    ''' <summary>
    ''' DatafinetransEtichetta and Etichetta29 are ordinary labels like the numbered ones. Both
    ''' receive a caption in every language branch, so renaming either one means editing five
    ''' assignments.
    ''' </summary>
    Public WithEvents DatafinetransEtichetta As System.Windows.Forms.Label
    Public WithEvents Label32 As System.Windows.Forms.Label
    Public WithEvents Label31 As System.Windows.Forms.Label
    Public WithEvents Label30 As System.Windows.Forms.Label
    Public WithEvents Etichetta29 As System.Windows.Forms.Label
    Public WithEvents Label29 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label25 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label24 As System.Windows.Forms.Label
    Public WithEvents Label23 As System.Windows.Forms.Label
    Public WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label20 As System.Windows.Forms.Label
    Public WithEvents Label21 As System.Windows.Forms.Label
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    ''' <summary>
    ''' Button1 to Button7 each get a caption in every branch. A new button added here keeps
    ''' whatever text it had before the routine ran, under every language whose branch does not
    ''' assign it.
    ''' </summary>
    Public WithEvents Button5 As System.Windows.Forms.Button
    Public WithEvents Button4 As System.Windows.Forms.Button
    Public WithEvents Button3 As System.Windows.Forms.Button
    Public WithEvents Button2 As System.Windows.Forms.Button
    Public WithEvents Button1 As System.Windows.Forms.Button
    Public WithEvents Label40 As System.Windows.Forms.Label
    Public WithEvents Label38 As System.Windows.Forms.Label
    Public WithEvents Label39 As System.Windows.Forms.Label
    Public WithEvents Label41 As System.Windows.Forms.Label
    Public WithEvents Label42 As System.Windows.Forms.Label
    ''' <summary>
    ''' Command40, Command36 and Command24 use the short type name Button. That name must resolve
    ''' through a namespace imported for this file or project. They are captioned in each branch
    ''' exactly like the fully qualified buttons.
    ''' </summary>
    Public WithEvents Command40 As Button
    Public WithEvents Button6 As System.Windows.Forms.Button
    Public WithEvents Button7 As System.Windows.Forms.Button
    Public WithEvents Command36 As Button
    Public WithEvents Command24 As Button

    ''' <summary>
    ''' Private, so only code inside this class can call it. Every branch assigns the same controls,
    ''' so calling it again after Id_LinguaClient changes replaces each caption with the new
    ''' language's text. Calling it twice with the same code leaves the form unchanged.
    ''' </summary>
    Private Sub TraduciFormGestione_BudgetReportAndSALExtra()

        ' With On Error Resume Next, a failing assignment is skipped and the following statement
        ' runs; one example is setting Text on a field that is still Nothing. Without it, one bad
        ' control would stop the routine and leave every later caption in its previous language.
        ' Errors pass silently, so a caption that fails to update gives no message.
        On Error Resume Next

        ' Select Case compares Id_LinguaClient with the four literal codes in order and runs only
        ' the first branch that matches. A value matching none of them, such as "DE" or an empty
        ' value, runs Case Else. Whether "en" matches "EN" depends on the Option Compare setting
        ' in effect for the file.
        Select Case Id_LinguaClient
            ' The English set; the same controls are assigned in the same grouping in each of the
            ' following branches.
            Case "EN"

                Me.Button1.Text = "Budget"
                Button2.Text = "List Of Expenditures"
                Button3.Text = "Journal"
                Button4.Text = "MEP"
                Button5.Text = "Assets"
                Button6.Text = "Import PN"
                Button7.Text = "Recalculate"
                Command22.Text = "Bookkeeping"
                Command24.Text = "Import Account"
                Command27.Text = "Reports"
                Command36.Text = "Initialize"
                Command37.Text = "Lock Records"
                Command38.Text = "Out of Range"
                Command39.Text = "Analysis"
                Command40.Text = "Summary"
                Command41.Text = "Change difference"
                Command46.Text = "Std. Template"
                ' CommandEco and CommandFin show short captions that stay nearly identical across
                ' branches. A wording change for either button still has to be repeated in all
                ' five branches to stay consistent.
                CommandEco.Text = "Eco"
                CommandFin.Text = "Fin"

                ' DatafinetransEtichetta and Etichetta29 are set next to the three frame captions.
                ' Each branch keeps this grouping, which makes it easier to compare the same
                ' control's text across languages.
                Me.DatafinetransEtichetta.Text = "Until"
                Me.Etichetta29.Text = "Amendement"
                ' Frame1's caption holds two headings in one string, separated by an asterisk and
                ' runs of spaces. The spacing is what keeps the headings apart on screen, and it
                ' differs per branch: five spaces here, one in the ES text. Trimming or
                ' reformatting this string merges the headings.
                Me.Frame1.Text = "Exp ITA     *     Exp On Field *"
                Me.Frame3.Text = "Last Report"
                Me.Frame5.Text = "Grants"

                Me.Label1.Text = "NGO Field Cash"
                Me.Label10.Text = "Liquidity"
                Me.Label11.Text = "Exclude Closures"
                ' Captions ending in an asterisk use the marker that Label25's text associates
                ' with the F6 key. The asterisks are typed into each language's string rather than
                ' added by code, so the marker must be edited branch by branch.
                Me.Label12.Text = "Sent *"
                Me.Label13.Text = "Loan to Project"
                Me.Label14.Text = "Reimbursement to Ong  *"

                Me.Label15.Text = "Loans Received"
                Me.Label16.Text = "Data Import BK"
                Me.Label17.Text = "Installments"
                Me.Label18.Text = "Due to .Local S.    *"
                Me.Label19.Text = "Balance at disposal"
                Me.Label2.Text = "Project"
                Me.Label20.Text = "Suppliers Paid on Field *"

                Me.Label21.Text = "NGO diversions *"
                Me.Label22.Text = "Expat Paid on Field    *"
                Me.Label23.Text = "Balance at disposal"
                Me.Label24.Text = "Loco paid by HQ *"
                ' Label25 is the caption that explains the asterisk marker. Its wording is free
                ' text per language, so replacing the key it mentions means editing its string in
                ' all five branches.
                Me.Label25.Text = "F6 to watch at detailles"
                Me.Label27.Text = "Forfait %"

                Me.Label29.Text = "Use Doc. Date"
                Me.Label3.Text = "Date eligibility charges"

                Me.Label30.Text = "Nr. Interim"
                Me.Label31.Text = "Currency"
                Me.Label32.Text = "Book-Keeping between"
                Me.Label33.Text = "Other%"
                Me.Label34.Text = "NGO %"
                Me.Label35.Text = "Reimb received at HQ"
                Me.Label36.Text = "Report "
                Me.Label37.Text = "Other Payables"
                Me.Label38.Text = "From"
                Me.Label39.Text = "To"
                Me.Label4.Text = "Cash Expenditures"
                Me.Label40.Text = "Branch"
                Me.Label41.Text = "End"
                Me.Label42.Text = "Start"
                Me.Label5.Text = "Received *"

                ' Label6 packs two words into one caption, spaced so they appear apart on screen.
                ' The number of padding spaces differs per branch, so each language's spacing is
                ' set by hand and a new translation needs its own padding.
                Me.Label6.Text = "From         until"
                Me.Label7.Text = "Balance"
                Me.Label8.Text = "Cash Balance *"
                Me.Label9.Text = "Bank Balance"

                ' Option1 keeps the same text in every branch, while Option2 and Option4 change
                ' with the language.
                Me.Option1.Text = "InforEuro"
                Me.Option2.Text = "Average InforEuro"
                Me.Option4.Text = "Apply OER"

                ' Option50 and Option51 are captioned together in each branch; only their Text
                ' changes here, and their checked state is left as it was.
                Me.Option50.Text = "Use Summary Date"
                Me.Option51.Text = "Use Report Date"

                ' The tab page titles are assigned last. TabPage5 reads "Covers" in every branch,
                ' and TabPage4 keeps the English "Check and Report" in the EN, ES, PO and FR
                ' branches.
                TabPage3.Text = "Data - Apply rates"
                TabPage4.Text = "Check and Report"
                TabPage5.Text = "Covers"

            ' Spanish-code branch, matched when Id_LinguaClient equals "ES".
            Case "ES"

                Me.Button1.Text = "Presupuesto"
                Button2.Text = "Lista de gastos"
                Button3.Text = "Diário"
                Button4.Text = "MEP"
                Button5.Text = "Ativos"
                Button6.Text = "Importación PN"
                Button7.Text = "Recalcular"
                Command22.Text = "Contabilidad"
                Command24.Text = "Importar Cuenta"
                Command27.Text = "Informes"
                Command36.Text = "Inicializar"
                Command37.Text = "Bloquear registros"
                Command38.Text = "Fora de alcance"
                Command39.Text = "Análisis"
                Command40.Text = "Resumen"
                Command41.Text = "Diferença Cambio"
                ' Command46 shows "Std. Template" under every code, so its caption never changes
                ' with the language.
                Command46.Text = "Std. Template"
                CommandEco.Text = "Eco"
                CommandFin.Text = "Fin"

                Me.DatafinetransEtichetta.Text = "Até"
                Me.Etichetta29.Text = "Alteração"
                ' The ES Frame1 caption uses a single space around the asterisks. Its two headings
                ' therefore sit closer together than in the English set.
                Me.Frame1.Text = "Exp ITA * Exp Local*"
                Me.Frame3.Text = "Último Informe"
                Me.Frame5.Text = "Donaciones"

                Me.Label1.Text = "Ong en país Efectivo"
                Me.Label10.Text = "Liquidez"
                Me.Label11.Text = "Excluir Cierres"
                Me.Label12.Text = "Enviado *"
                Me.Label13.Text = "Préstamo para Projeto"
                Me.Label14.Text = "Reembolso para Ong*"

                Me.Label15.Text = "Préstamos recebidos"
                Me.Label16.Text = "Importación de datos de BK"
                Me.Label17.Text = "Parcelas"
                Me.Label18.Text = "Debito F.País *"
                Me.Label19.Text = "Saldo a disposición"
                Me.Label2.Text = "Proyecto"
                Me.Label20.Text = "Fornecedores pagos em país *"

                Me.Label21.Text = "Desvios de ONGs *"
                Me.Label22.Text = "Expatriado pago Local *"
                Me.Label23.Text = "Saldo a disposición"
                Me.Label24.Text = "En País pagado por HQ *"
                Me.Label25.Text = "F6 para ver en detalle"
                Me.Label27.Text = "Forfait%"

                Me.Label29.Text = "Utilice Documento Fecha"
                Me.Label3.Text = "Cargos Fecha de elegibilidad"

                Me.Label30.Text = "Nr. Interino"
                Me.Label31.Text = "Moeda"
                Me.Label32.Text = "Contabilidad entre"
                Me.Label33.Text = "Otros%"
                Me.Label34.Text = "Ong%"
                Me.Label35.Text = "Reembolso recibido en la sede"
                Me.Label36.Text = "Informe"
                Me.Label37.Text = "Outros Debito"
                Me.Label38.Text = "De"
                Me.Label39.Text = "Para"
                Me.Label4.Text = "Gastos en efectivo"
                Me.Label40.Text = " Filial"
                Me.Label41.Text = "Fim"
                Me.Label42.Text = "Começar"
                Me.Label5.Text = "Recibido *"

                Me.Label6.Text = "De            a"
                Me.Label7.Text = "Saldos"
                Me.Label8.Text = "Saldo de caixa *"
                Me.Label9.Text = "Saldo bancário"


                ' Option1 and the tab page texts below repeat strings from the English set. A
                ' change to those shared strings has to be made in each branch separately.
                Me.Option1.Text = "InforEuro"
                Me.Option2.Text = "Média InfoEuro"
                Me.Option4.Text = "Aplica TCO"

                Me.Option50.Text = "Uso Fecha Balance"
                Me.Option51.Text = "Usar Fecha de informe"

                TabPage3.Text = "Aplicar tasas - Data"
                TabPage4.Text = "Check and Report"
                TabPage5.Text = "Covers"


            ' Matched only by the exact code "PO". Any other code for this language, such as "PT",
            ' falls through to Case Else and gets that set.
            Case "PO"

                Me.Button1.Text = "Orçamento"
                Button2.Text = "Lista de despesas"
                Button3.Text = "Diario"
                Button4.Text = "MEP"
                Button5.Text = "Activos"
                Button6.Text = "Importação PN"
                Button7.Text = "Recalcular"
                Command22.Text = "Teneduría de libros"
                Command24.Text = "Importação Conta"
                Command27.Text = "Relatórios"
                Command36.Text = "Inicializar"
                Command37.Text = "Bloquear registros"
                Command38.Text = "Fuera de rango"
                Command39.Text = "Análise"
                Command40.Text = "Resumo"
                Command41.Text = "Diferencia Cambio"
                Command46.Text = "Std. Template"
                CommandEco.Text = "Eco"
                CommandFin.Text = "Fin"

                Me.DatafinetransEtichetta.Text = "Hasta"
                Me.Etichetta29.Text = "Enmienda"
                ' Frame1 again relies on embedded spaces to separate its two headings; this branch
                ' uses four spaces.
                Me.Frame1.Text = "Exp ITA *    Exp Local*"
                Me.Frame3.Text = "Último Relatório"
                Me.Frame5.Text = "Contribuições"

                Me.Label1.Text = "Ong Local Dinheiro"
                Me.Label10.Text = "Saldo líquido"
                Me.Label11.Text = "Excluir Escrituras fechamento"
                Me.Label12.Text = "Enviados *"

                Me.Label13.Text = "Préstamo para proyecto"
                Me.Label14.Text = "Reembolso a Ong *"

                Me.Label15.Text = "Préstamos recibidos"
                Me.Label16.Text = "Importar dados. Cont."
                Me.Label17.Text = "Cuotas"
                Me.Label18.Text = "Debiti F.Loco *"
                Me.Label19.Text = "Saldo Disponivel"
                Me.Label2.Text = "Projeto"
                Me.Label20.Text = "Proveedores pagados en pais*"

                Me.Label21.Text = "Desvíos de ONG *"
                Me.Label22.Text = "Expatriado pagado Local *"
                Me.Label23.Text = "Saldo Disponivel"
                Me.Label24.Text = "Pago Local pelo HQ *"
                Me.Label25.Text = "F6 para assistir em detalhe"
                Me.Label27.Text = "Forfait %"

                Me.Label29.Text = "Use Document Data"
                Me.Label3.Text = "Datas encargos de elegibilidade"

                Me.Label30.Text = "Nr. Interim"
                Me.Label31.Text = "Divisa"
                Me.Label32.Text = "Libros C. entre"
                Me.Label33.Text = "Outros%"
                Me.Label34.Text = "Ong%"
                Me.Label35.Text = "Reimb recebido na sede"
                Me.Label36.Text = "Relatório "
                Me.Label37.Text = "Otras Debito"
                Me.Label38.Text = "De"
                Me.Label39.Text = "A"
                Me.Label4.Text = "Despesas em dinheiro"
                Me.Label40.Text = "Rama"
                Me.Label41.Text = "Fin"
                Me.Label42.Text = "Comenzar"
                Me.Label5.Text = "Recebido *"

                ' Label6 here uses nine spaces between its two words, tuned separately from the
                ' other branches.
                Me.Label6.Text = "De         Para"
                Me.Label7.Text = "Saldos"
                Me.Label8.Text = "Saldo en efectivo *"
                Me.Label9.Text = "Saldo bancario"

                Me.Option1.Text = "InforEuro"
                Me.Option2.Text = "InfoEuro medio"
                Me.Option4.Text = "Aplicar TCO"

                Me.Option50.Text = "Use Data Balanço"
                Me.Option51.Text = "Use data relatório"

                TabPage3.Text = "Preparação de dados - Aplicar Câmbios"
                TabPage4.Text = "Check and Report"
                TabPage5.Text = "Covers"

            ' French-code branch, matched when Id_LinguaClient equals "FR".
            Case "FR"


                Me.Button1.Text = "Budget"
                Button2.Text = "Liste des dépenses"
                Button3.Text = "Journal"
                Button4.Text = "MEP"
                Button5.Text = "Actifs"
                Button6.Text = "Importer PN"
                Button7.Text = "Recalculer"
                Command22.Text = "Tenue de livre compte"
                Command24.Text = "Importer compte"
                Command27.Text = "Rapports"
                Command36.Text = "Initialiser"
                Command37.Text = "Verrouiller les enregistrements"
                Command38.Text = "Hors de portée"
                Command39.Text = "Analyse"
                Command40.Text = "Solde"
                Command41.Text = "Différence Changem."
                Command46.Text = "Std. Template"
                ' CommandEco's caption in this branch differs from the "Eco" used in the other
                ' four branches. It is the only command button whose short caption changes with
                ' the language.
                CommandEco.Text = "Écho"
                CommandFin.Text = "Fin"

                Me.DatafinetransEtichetta.Text = "Jusqu'à"
                Me.Etichetta29.Text = "Amendement"
                ' Frame1's caption in this branch uses single spaces around the asterisks, like
                ' the ES text.
                Me.Frame1.Text = "Exp ITA * Exp Sur field *"
                Me.Frame3.Text = "Dernier Rapport"
                Me.Frame5.Text = "Contributions"


                Me.Label1.Text = "Ong Locales trésorerie"
                Me.Label10.Text = "Solde liquide"
                Me.Label11.Text = "Exclure fermeture Écritures"
                Me.Label12.Text = "Envoyé *"
                Me.Label13.Text = "Prêt au projet"
                Me.Label14.Text = "Remboursement à Ong*"

                Me.Label15.Text = "Prêts reçus"
                Me.Label16.Text = "Importer des données. Cont."
                Me.Label17.Text = "Versements"
                Me.Label18.Text = "Debiti F. Locales *"
                Me.Label19.Text = "Solde disponible"
                Me.Label2.Text = "Projet"
                Me.Label20.Text = "Fournisseurs payés Locales *"

                Me.Label21.Text = "Détournements d'ONG*"
                Me.Label22.Text = "Expatrié payé Locales *"
                Me.Label23.Text = "Solde disponible"
                Me.Label24.Text = "Locales payé par HQ *"
                Me.Label25.Text = "F6 à surveiller en détail"
                Me.Label27.Text = "Forfait%"

                Me.Label29.Text = "Utilisez Document Date"
                Me.Label3.Text = "Dates charges d'admissibilité"

                Me.Label30.Text = "Nr. Intérimaire"
                Me.Label31.Text = "Devise"
                Me.Label32.Text = "Comptabilité entre"
                Me.Label33.Text = "Autre%"
                Me.Label34.Text = "Ong%"
                Me.Label35.Text = "Reimb reçu au QG"
                Me.Label36.Text = "Rapport"
                Me.Label37.Text = "Autres dettes"
                Me.Label38.Text = "Depuis"
                Me.Label39.Text = "À"
                Me.Label4.Text = "Dépenses en espèces"
                Me.Label40.Text = "Oficine"
                Me.Label41.Text = "Fin"
                Me.Label42.Text = "Commencer"
                Me.Label5.Text = "Reçu *"

                Me.Label6.Text = "Du         Au"
                Me.Label7.Text = "Soldes"
                Me.Label8.Text = "Solde de trésorerie *"
                Me.Label9.Text = "Solde bancaire"

                Me.Option1.Text = "InforEuro"
                Me.Option2.Text = "Moyenne InforEuro"
                Me.Option4.Text = "Appliquer TCO"

                Me.Option50.Text = "Utiliser la date Bilan"
                Me.Option51.Text = "Utilisation date de Rapport"


                ' TabPage3 receives a longer caption here than in the English set. Only the Text
                ' is written, so how the tab header fits the longer text depends on the tab
                ' control's own sizing settings.
                TabPage3.Text = "Préparation des données - Appliquer le changement"
                TabPage4.Text = "Check and Report"
                TabPage5.Text = "Covers"

            ' Fallback for every code not listed above, including an empty or unexpected value. It
            ' mixes Italian captions with English ones such as "List Of Expenditures", "Reports"
            ' and "Out of Range".
            Case Else

                Me.Button1.Text = "Budget"
                Button2.Text = "List Of Expenditures"
                Button3.Text = "Journal"
                Button4.Text = "MEP"
                Button5.Text = "Immobilizzaz."
                Button6.Text = "Importazione PN"
                Button7.Text = "Ricalcola"
                Command22.Text = "Contabilità"
                Command24.Text = "Importazione Conto"
                Command27.Text = "Reports"
                Command36.Text = "Inizializza"
                Command37.Text = "Blocca Rekords"
                Command38.Text = "Out of Range"
                Command39.Text = "Analisi Dati"
                Command40.Text = "Riepilogo"
                Command41.Text = "Diff.Cambio"
                Command46.Text = "Std. Template"
                CommandEco.Text = "Eco"
                CommandFin.Text = "Fin"

                Me.DatafinetransEtichetta.Text = "Sino a"
                Me.Etichetta29.Text = "Correzione"
                ' The Case Else Frame1 caption pads both headings with spaces and asterisks. That
                ' spacing is what keeps its two headings visually separate.
                Me.Frame1.Text = "Speso Italia    *    Speso Loco  *"
                Me.Frame3.Text = "Ultimo Report"
                Me.Frame5.Text = "Contributi"

                Me.Label1.Text = "Ong Loco Cash"
                Me.Label10.Text = "Saldo Liquido"
                ' Label11 and the labels that follow carry long runs of padding spaces before
                ' their asterisks in this branch, which line the markers up on screen. Shortening
                ' a caption changes where its asterisk appears.
                Me.Label11.Text = "Escludi Scritture di chiusura"
                Me.Label12.Text = "Inviati *"

                Me.Label13.Text = "Prestiti a Progetti    *"
                Me.Label14.Text = "Rimborsi a ONG      *"

                Me.Label15.Text = "Prestiti Ricevuti      *"
                Me.Label16.Text = "Data Import. Cont."
                Me.Label17.Text = "Introiti                    *"
                Me.Label18.Text = "Debiti F.Loco        *"
                Me.Label19.Text = "Saldo Disponibile"
                Me.Label2.Text = "Progetto"
                Me.Label20.Text = "F.Pagati Loco       *"

                Me.Label21.Text = "Ripartizioni ONG    *"
                Me.Label22.Text = "Exp.Pagati Loco    *"
                Me.Label23.Text = "Saldo Disponibile"
                Me.Label24.Text = "Loco pagati da HQ *"
                ' Only this branch's Label25 text starts with "* -->", explicitly tying the
                ' asterisk marker to the F6 key.
                Me.Label25.Text = "* --> F6 per dettaglio movimenti"
                Me.Label27.Text = "Forfait %"

                Me.Label29.Text = "Usa Data Documento"
                Me.Label3.Text = "Date eleggibilità oneri"
                Me.Label30.Text = "Nr. Interim"
                Me.Label31.Text = "Valuta"
                Me.Label32.Text = "Contabilità tra"
                Me.Label33.Text = "Altri %"
                Me.Label34.Text = "Ong %"
                Me.Label35.Text = "Rimborsi Ricevuti HQ *"
                Me.Label36.Text = "Rendiconto"
                Me.Label37.Text = "Altri Debiti *"
                Me.Label38.Text = "Da"
                Me.Label39.Text = "To"
                Me.Label4.Text = "Cash Costi            *"
                Me.Label40.Text = "Sede"
                Me.Label41.Text = "Fine"
                Me.Label42.Text = "Start"
                Me.Label5.Text = "Ricevuti *"
                Me.Label6.Text = "Dal             Al"
                Me.Label7.Text = "Saldo"
                Me.Label8.Text = "Saldo Cassa          *"
                Me.Label9.Text = "Saldo Banca          *"

                Me.Option1.Text = "InforEuro"
                Me.Option2.Text = "Average InforEuro"
                ' Option4's caption is an abbreviation here, while the other branches use a
                ' phrase. Only the displayed text differs; nothing in this routine changes what
                ' selecting the option does.
                Me.Option4.Text = "B.d.I."

                Me.Option50.Text = "Usa Data Bilancio"
                Me.Option51.Text = "Usa Data Report"

                ' Case Else is the only branch that translates TabPage4; TabPage5 keeps "Covers"
                ' even here.
                TabPage3.Text = "Preparazione Dati - Applica Cambio"
                TabPage4.Text = "Check e Report"
                TabPage5.Text = "Covers"


        End Select


    End Sub

End Class
