' Sets the visible captions of an accounting start-up form to match the client's language code. A
' single private routine reads Id_LinguaClient and picks one of five Select Case branches. Each
' branch writes literal strings into the Text property of the form's tab pages, Button controls,
' Command controls, Label21 and TabPage1. English, Spanish, Portuguese and French have their own
' branches, and any other code falls through to Italian captions. The routine only writes display
' text and returns nothing, so running it again after the code changes simply overwrites every
' caption with the newly chosen set.
Partial Friend Class Avvio_contabilita
    Inherits System.Windows.Forms.Form

#Region "Codice generato da Progettazione Windows Form "

#End Region

    ''' <summary>
    ''' Translates the form's captions in place by assigning string literals to control Text
    ''' properties. Every branch sets the same controls, so switching from one language to another
    ''' leaves no caption showing text from the earlier language. A caller must invoke it after the
    ''' controls exist, because it only reads the controls through Me and creates nothing. It holds
    ''' no state of its own, and calling it twice with the same code gives the same result.
    ''' </summary>
    Private Sub TraduciFormAvvio_contabilita()
        ' With Resume Next in force, an assignment that raises an error is skipped and execution
        ' continues with the following statement. One bad control therefore costs only its own
        ' caption, while the remaining captions in the chosen branch are still written. The same
        ' handler also swallows any error raised while evaluating Id_LinguaClient in the Select
        ' Case, so such a failure passes silently instead of reaching the caller.
        On Error Resume Next

        ' The language code is evaluated once and compared against the four literal codes in
        ' order, and the first match wins. For example, "FR" selects the French branch and sets
        ' the first general-ledger tab to "Comptabilité générale". A code such as "DE", or any
        ' value matching none of the four, lands in Case Else and gets the Italian captions.
        Select Case Id_LinguaClient

            ' The English branch. The code value "EN" is the only one that produces these
            ' captions, and no other branch reuses them.
            Case "EN"

                ' Within every branch the tab-page captions come first, then Button1 to Button20,
                ' then the Command controls, then Label21 and TabPage1. A control added to the
                ' form needs a line in all five branches. Otherwise it would keep whatever caption
                ' it had before this routine ran.
                Me._SSTab1_TabPage0.Text = "General Ledger"
                Me._SSTab1_TabPage1.Text = "Closures/archive"
                Me._SSTab1_TabPage2.Text = "Exchange differences"
                Me._SSTab3_TabPage0.Text = "Protections"
                Me._SSTab3_TabPage1.Text = "Project to NGO"
                Me._SSTab3_TabPage2.Text = "Financial to NGO"
                Me._SSTab3_TabPage3.Text = "Annual closures"
                Me._SSTab3_TabPage4.Text = "Archieve"

                ' In this branch several buttons receive identical text, for example Button3 and
                ' Button10 both read "Rounding" and Button2 and Button11 both read "Closing
                ' BADGE". Editing one of these lines changes only that control's caption, never
                ' its twin's.
                Me.Button1.Text = "Search Mistakes by BADGE"
                Me.Button10.Text = "Rounding"
                Me.Button11.Text = "Closing BADGE"
                Me.Button12.Text = "Automatic Closures Fields"
                Me.Button13.Text = "Closure Funds Sent"
                Me.Button14.Text = "Automatic Closures Fields"
                Me.Button15.Text = "Enter Exchange Differences"
                Me.Button16.Text = "Closures Deb/Creditors"
                Me.Button17.Text = "Closures Asset Projects"
                Me.Button18.Text = "Automatic Closures Deb/Creditor"
                Me.Button19.Text = "Check Openings"
                Me.Button2.Text = "Closing BADGE"
                Me.Button20.Text = "Import Electronic Invoices"
                Me.Button3.Text = "Rounding"
                Me.Button4.Text = "Diversion Currency Project"
                Me.Button5.Text = "Diversion of currencies"
                Me.Button6.Text = "Divert to close"
                Me.Button7.Text = "Closure for End of Period"
                Me.Button8.Text = "Divert to close"
                Me.Button9.Text = "Diversion of currencies"

                ' The Command controls take captions that partly repeat Button captions. For
                ' example, Command50 and Button15 both read "Enter Exchange Differences" here.
                ' Each assignment is independent, so the text of a Command and of a Button must be
                ' kept in step by hand if they are meant to match.
                Me.Command1.Text = "Enter Staff Payment"
                Me.Command10.Text = "Payment perceiver"
                Me.Command11.Text = "Debit Note to Donor"
                Me.Command18.Text = "Managing Forfait"
                Me.Command2.Text = "Allocation to projects"
                Me.Command26.Text = "Purchases - settlement"
                Me.Command32.Text = "Closures Deb/Creditors"
                Me.Command34.Text = "Closure Funds Sent"
                Me.Command4.Text = "Payment to Staff"
                Me.Command5.Text = "Enter Book-Keeping"
                Me.Command50.Text = "Enter Exchange Differences"
                Me.Command51.Text = "Automatic Closures Fields"
                Me.Command52.Text = "Automatic Closures Fields"
                Me.Command62.Text = "Lock Branch"
                Me.Command63.Text = "Closure Fiscal Period"
                Me.Command64.Text = "Archiving projects"
                Me.Command65.Text = "Closures Asset Projects"
                Me.Command66.Text = "Closing Balances by Project"
                Me.Command67.Text = "Closing accounts by project"
                Me.Command68.Text = "Income Fiscal Year Ends"
                Me.Command69.Text = "Lock Project"
                Me.Command7.Text = "Delete Series from BK"
                Me.Command71.Text = "Withholding Tax"
                Me.Command72.Text = "Compute Financial"
                Me.Command73.Text = "Import InforEuro"
                Me.Command74.Text = "Import OER"
                Me.Command75.Text = "Asset Register"
                Me.Command78.Text = "Automatic Closures Deb/Creditor"
                Me.Command79.Text = "Fixed Assets - Management"
                Me.Command8.Text = "Edit Accounting"
                Me.Command80.Text = "Enter Manually"
                Me.Command9.Text = "Find errors"

                ' Label21 and TabPage1 close each branch. TabPage1 carries the electronic-invoice
                ' caption that Button20's import text refers to in every language.
                Me.Label21.Text = "Book-Keeping"
                Me.TabPage1.Text = "Electronic Invoices"

            ' The Spanish branch, chosen only when the code equals "ES". It assigns exactly the
            ' same controls as the English branch, in the same order, so the two can be compared
            ' line by line when a caption is added or renamed.
            Case "ES"

                ' As in every branch, the three _SSTab1 pages are set before the five _SSTab3
                ' pages. A caption is tied to its page only by the control name on the left, so
                ' reordering these lines has no visible effect.
                Me._SSTab1_TabPage0.Text = "Contabilidad General"
                Me._SSTab1_TabPage1.Text = "Cierres/Archivo"
                Me._SSTab1_TabPage2.Text = "Diferencias de cambio"
                Me._SSTab3_TabPage0.Text = "Protecciones"
                Me._SSTab3_TabPage1.Text = "Proyecto para ONG"
                Me._SSTab3_TabPage2.Text = "Capital a las ONG"
                Me._SSTab3_TabPage3.Text = "Cierres anuales"
                Me._SSTab3_TabPage4.Text = "Arquivar"

                Me.Button1.Text = "Buscar errores por BADGE"
                Me.Button10.Text = "Arredondamento"
                Me.Button11.Text = "Cierres BADGE - Financeiro"
                Me.Button12.Text = "Cierres automáticos Field"
                Me.Button13.Text = "Cierre fondos enviados"
                Me.Button14.Text = "Cierres automáticos Field"
                Me.Button15.Text = "Entrar diferencias de cambio"
                Me.Button16.Text = "Cierres de activos Deu/Acreedore"
                Me.Button17.Text = "Cierres Activos Proyectos"
                Me.Button18.Text = "Cierres automáticos Deu/Acreedore"
                Me.Button19.Text = "Verificar aperturas"
                Me.Button2.Text = "Cierres BADGE - Financeiro"
                Me.Button20.Text = "Importar Facturas Electrónicas"
                Me.Button3.Text = "Arredondamento"
                Me.Button4.Text = "Desvio Projeto  Moeda"
                Me.Button5.Text = "Desvio de moedas"
                Me.Button6.Text = "Desviar para fechar"
                Me.Button7.Text = "Encerramento para Fim do Período"
                Me.Button8.Text = "Desviar para fechar"
                Me.Button9.Text = "Desvio de moedas"

                Me.Command1.Text = "Reg. Pago Personal"
                Me.Command10.Text = "Perceptor pago"
                Me.Command11.Text = "Nota de Débito ao Doador"
                Me.Command18.Text = "Presupuesto Forfait"
                Me.Command2.Text = "Asignación a proyectos"
                Me.Command26.Text = "Compra - Pago"
                Me.Command32.Text = "Cierres de activos Deu/Acreedore"
                Me.Command34.Text = "Cierre fondos enviados"
                Me.Command4.Text = "pagamento ao pessoal"
                Me.Command5.Text = "Contabilidad"
                Me.Command50.Text = "Entrar diferencias de cambio"
                Me.Command51.Text = "Cierres automáticos Field"
                Me.Command52.Text = "Cierres automáticos Field"
                Me.Command62.Text = "Bloquea Rama"
                Me.Command63.Text = "Cierres Anual"
                Me.Command64.Text = "Almacenamiento proyectos"
                Me.Command65.Text = "Cierres Activos Proyectos"
                Me.Command66.Text = "Cierre de Proyecto Balance"
                Me.Command67.Text = "Entrar cierre de proyecto"
                Me.Command68.Text = "Ingresos Fin Ejercicio Fiscal"
                Me.Command69.Text = "Bloquea Proyecto"
                Me.Command7.Text = "Eliminar Serie de BK"
                Me.Command71.Text = "Retención De Impuestos"
                Me.Command72.Text = "Calcular Activos"
                Me.Command73.Text = "Importación InforEuro"
                Me.Command74.Text = "Importación TCO"
                Me.Command75.Text = "Registro de Activos"
                Me.Command78.Text = "Cierres automáticos Deu/Acreedore"
                Me.Command79.Text = "Activos fijos - Gestión"
                Me.Command8.Text = "Enmendar Contabilidad"
                Me.Command80.Text = "Inserción Manual"
                Me.Command9.Text = "Buscar Errores"

                Me.Label21.Text = "Escrituração"
                Me.TabPage1.Text = "Facturas Electrónicas"

            ' The Portuguese branch is selected by the code "PO". This is the literal string the
            ' comparison uses, so a client code with any other spelling reaches Case Else and
            ' shows Italian text instead.
            Case "PO"

                ' These tab captions overwrite the ones already on the pages, just as in the other
                ' branches. Because each branch sets all eight pages, a form first shown in one
                ' language and later switched to Portuguese will show no leftover tab titles.
                Me._SSTab1_TabPage0.Text = "Contabilidade Geral"
                Me._SSTab1_TabPage1.Text = "Closures/arquivo"
                Me._SSTab1_TabPage2.Text = "Diferenças de câmbio"
                Me._SSTab3_TabPage0.Text = "Proteções"
                Me._SSTab3_TabPage1.Text = "Projeto de ONG"
                Me._SSTab3_TabPage2.Text = "Capital para ONGs"
                Me._SSTab3_TabPage3.Text = "Fechamentos anuais"
                Me._SSTab3_TabPage4.Text = "Archivar"

                Me.Button1.Text = "Pesquisa Erros BADGEs"
                Me.Button10.Text = "Redondeo"
                Me.Button11.Text = "Closures BADGE  - Financiero"
                Me.Button12.Text = "Cierres automáticos Field"
                Me.Button13.Text = "Encerramento fundos enviados"
                Me.Button14.Text = "Cierres automáticos Field"
                Me.Button15.Text = "Insira diferenças cambiais"
                Me.Button16.Text = "Closures de Cre/Devedores"
                Me.Button17.Text = "Closures Ativos Projetos"
                Me.Button18.Text = "Closures Cre/Devedores automáticas"
                Me.Button19.Text = "Verifique as vagas"
                Me.Button2.Text = "Closures BADGE  - Financiero"
                Me.Button20.Text = "Importar Faturas Eletrónicas"
                Me.Button3.Text = "Redondeo"
                Me.Button4.Text = "Desvío de moneda Proyecto"
                Me.Button5.Text = "Desvío de monedas"
                Me.Button6.Text = "Desviar para cerrar"
                Me.Button7.Text = "Cierre por Fin de Período"
                Me.Button8.Text = "Desviar para cerrar"
                Me.Button9.Text = "Desvío de monedas"

                Me.Command1.Text = "Reg. pago Pay Roll"
                Me.Command10.Text = "Percipient Pagamento"
                Me.Command11.Text = "Nota de débito al donante"
                Me.Command18.Text = "Forfait Orçamento"
                Me.Command2.Text = "Distribuir Projetos"
                Me.Command26.Text = "Compra - Pagamento"
                Me.Command32.Text = "Closures de Cre/Devedores"
                Me.Command34.Text = "Encerramento fundos enviados"
                Me.Command4.Text = "pago al personal"
                Me.Command5.Text = "Contabilidade"
                Me.Command50.Text = "Insira diferenças cambiais"
                Me.Command51.Text = "Cierres automáticos Field"
                Me.Command52.Text = "Cierres automáticos Field"
                Me.Command62.Text = "Bloco Filial"
                Me.Command63.Text = "Closures para Balanço"
                Me.Command64.Text = "Projetos armazenamento"
                Me.Command65.Text = "Closures Ativos Projetos"
                Me.Command66.Text = "Encerramento do Projeto de Ativos"
                Me.Command67.Text = "Fechando contas do projeto"
                Me.Command68.Text = "Renda fiscais anos termina"
                Me.Command69.Text = "Bloco Projeto"
                Me.Command7.Text = "P.Nota Series Remover"
                Me.Command71.Text = "Retido na Fonte"
                Me.Command72.Text = "Calcular Patrimonial"
                Me.Command73.Text = "Import InforEuro"
                Me.Command74.Text = "Importação TCO"
                Me.Command75.Text = "Ingresar de Ativos"
                Me.Command78.Text = "Closures Cre/Devedores automáticas"
                Me.Command79.Text = "Imobilizado - Gestão"
                Me.Command8.Text = "Correção Contabilidade"
                Me.Command80.Text = "Inserção manual"
                Me.Command9.Text = "Pesquisar Erros"

                Me.Label21.Text = "Teneduría de libros"
                Me.TabPage1.Text = "Faturas Eletrónicas"

            ' The French branch, taken only for the code "FR". It sets the same controls as the
            ' other branches, so the form ends up fully relabelled.
            Case "FR"

                ' Setting a page's Text changes only the label shown on its tab. The page's
                ' contents and which page is selected are not touched by this routine.
                Me._SSTab1_TabPage0.Text = "Comptabilité générale"
                Me._SSTab1_TabPage1.Text = "Serrar/archives"
                Me._SSTab1_TabPage2.Text = "Différ. d'échange"
                Me._SSTab3_TabPage0.Text = "Protections"
                Me._SSTab3_TabPage1.Text = "Projet a ONG"
                Me._SSTab3_TabPage2.Text = "Capital pour les ONG"
                Me._SSTab3_TabPage3.Text = "Serrar annuelles"
                Me._SSTab3_TabPage4.Text = "Archiver"

                Me.Button1.Text = "Recherche erreurs BADGE"
                Me.Button10.Text = "Arrondi"
                Me.Button11.Text = "Serrar BADGE"
                Me.Button12.Text = "Serrar automatiques Field"
                Me.Button13.Text = "Fermeture fonds envoyés"
                Me.Button14.Text = "Serrar automatiques Field"
                Me.Button15.Text = "Entrez les différences de change"
                Me.Button16.Text = "Serrar actifs Déb/Créanciers"
                Me.Button17.Text = "Serrar actifs Projets"
                Me.Button18.Text = "Serrar automatiques Déb/Créanciers"
                Me.Button19.Text = "Vérifier les ouvertures"
                Me.Button2.Text = "Serrar BADGE"
                Me.Button20.Text = "Importer des factures électroniques"
                Me.Button3.Text = "Arrondi"
                Me.Button4.Text = "Détournement Projet e monnaie"
                Me.Button5.Text = "Détournement de devises"
                Me.Button6.Text = "Détourner pour fermer"
                Me.Button7.Text = "Fermeture pour fin de période"
                Me.Button8.Text = "Détourner pour fermer"
                Me.Button9.Text = "Détournement de devises"

                Me.Command1.Text = "Reg. paiement de salaire"
                Me.Command10.Text = "Paiement percipient"
                Me.Command11.Text = "Note de débit au donateur"
                Me.Command18.Text = "Forfait Budget"
                Me.Command2.Text = "Projets de dépannage"
                Me.Command26.Text = "Achat - paiement"
                Me.Command32.Text = "Serrar actifs Déb/Créanciers"
                Me.Command34.Text = "Fermeture fonds envoyés"
                Me.Command4.Text = "Paiement au personnel"
                Me.Command5.Text = "Insertion Comptabilité"
                Me.Command50.Text = "Entrez les différences de change"
                Me.Command51.Text = "Serrar automatiques Field"
                Me.Command52.Text = "Serrar automatiques Field"
                Me.Command62.Text = "Branche - bloquer"
                Me.Command63.Text = "Serrar Balance"
                Me.Command64.Text = "Stockage de Projets"
                Me.Command65.Text = "Serrar actifs Projets"
                Me.Command66.Text = "Clôture Asset projet"
                Me.Command67.Text = "Clôture des comptes du projet"
                Me.Command68.Text = "Revenu année fiscale se termine"
                Me.Command69.Text = "Bloquer projet"
                Me.Command7.Text = "Effacer P.Nota série"
                Me.Command71.Text = "Retenue à la source"
                Me.Command72.Text = "Calculer Asset"
                Me.Command73.Text = "Importer InforEuro"
                Me.Command74.Text = "Importer TCO"
                Me.Command75.Text = "Asset inscrire"
                Me.Command78.Text = "Serrar automatiques Déb/Créanciers"
                Me.Command79.Text = "Immobilisations - Gestion"
                Me.Command8.Text = "Correction de Comptabilité"
                Me.Command80.Text = "Insertion manuelle"
                Me.Command9.Text = "Recherche erreur"

                Me.Label21.Text = "Tenue de livre compte"
                Me.TabPage1.Text = "Factures électroniques"

            ' Case Else is the fallback for every code not matched above, including unknown or
            ' mistyped codes. The form therefore always ends with a complete set of captions, here
            ' in Italian, rather than with some captions left unset.
            Case Else

                ' These Italian tab captions are applied whenever no listed language code matched.
                ' To add a new language, insert a Case above this Else, or the new code will keep
                ' landing here.
                Me._SSTab1_TabPage0.Text = "Contabilità Generale"
                Me._SSTab1_TabPage1.Text = "Chiusure/archivio"
                Me._SSTab1_TabPage2.Text = "Differenze Cambio"
                Me._SSTab3_TabPage0.Text = "Protezioni"
                Me._SSTab3_TabPage1.Text = "Progetto a ONG"
                Me._SSTab3_TabPage2.Text = "Patrimoniali a ONG"
                Me._SSTab3_TabPage3.Text = "Chiusure Bilancio"
                Me._SSTab3_TabPage4.Text = "Archivia"

                ' Unlike the English branch, the fallback gives Button12 and Button14 different
                ' captions, "Field" versus "Sedi". It does the same for Command51 and Command52.
                ' Captions that are shared in one language can therefore differ in another, so
                ' each branch must be edited on its own.
                Me.Button1.Text = "Ricerca Errori BADGE"
                Me.Button10.Text = "Arrotondamenti"
                Me.Button11.Text = "Chiusure Patrimoniali BADGE"
                Me.Button12.Text = "Chiusure Automatiche Field"
                Me.Button13.Text = "Chiusura Invio Fondi"
                Me.Button14.Text = "Chiusure Automatiche Sedi"
                Me.Button15.Text = "Registrazione Diff. Cambio"
                Me.Button16.Text = "Chiusure Patrimoniali Contatti"
                Me.Button17.Text = "Chiusure Patrimoniali Progetti"
                Me.Button18.Text = "Chiusure Automatiche Contatti"
                Me.Button19.Text = "Controlla Aperture"
                Me.Button2.Text = "Chiusure Patrimoniali BADGE"
                Me.Button20.Text = "Importa Fatture Elettroniche"
                Me.Button3.Text = "Arrotondamenti"
                Me.Button4.Text = "Giroconto Valuta Progetto"
                Me.Button5.Text = "Giroconto Valuta"
                Me.Button6.Text = "Chiusura Con G/Conto"
                Me.Button7.Text = "Chiusure Bilancio Fine Es."
                Me.Button8.Text = "Chiusura Con G/Conto"
                Me.Button9.Text = "Giroconto Valuta"

                ' The fallback Command captions cover the same 32 Command controls named in the
                ' other branches. A control whose Text assignment fails is skipped under Resume
                ' Next, and the remaining lines still run.
                Me.Command1.Text = "Reg. Pagamento  Buste"
                Me.Command10.Text = "Pagamento  Percipienti"
                Me.Command11.Text = "Note di Addebito Donor"
                Me.Command18.Text = "Gestione N.Debito Forfait"
                Me.Command2.Text = "Ripartizione ai progetti"
                Me.Command26.Text = "Pagamento Acquisto"
                Me.Command32.Text = "Chiusure Patrimoniali Contatti"
                Me.Command34.Text = "Chiusura Invio Fondi"
                Me.Command4.Text = "Pagamento  Buste Loco"
                Me.Command5.Text = "Inserimento"
                Me.Command50.Text = "Registrazione Diff. Cambio"
                Me.Command51.Text = "Chiusure Automatiche Sedi"
                Me.Command52.Text = "Chiusure Automatiche Field"
                Me.Command62.Text = "Blocca Sede"
                Me.Command63.Text = "Chiusure per Bilancio"
                Me.Command64.Text = "Archiviazione progetti"
                Me.Command65.Text = "Chiusure Patrimoniali Progetti"
                Me.Command66.Text = "Chiusura Patrimoniali Progetto"
                Me.Command67.Text = "Contabilizza Chiusura progetto"
                Me.Command68.Text = "Proventi Fine Esercizio"
                Me.Command69.Text = "Blocca Progetto"
                Me.Command7.Text = "Canc. Serie P.Nota"
                Me.Command71.Text = "Ritenute Fiscali"
                Me.Command72.Text = "Calcola Patrimoniali"
                Me.Command73.Text = "Importa InforEuro"
                Me.Command74.Text = "Importa BdI"
                Me.Command75.Text = "Registra Patrimoniali"
                Me.Command78.Text = "Chiusure Automatiche Contatti"
                Me.Command79.Text = "Cespiti - Gestione"
                Me.Command8.Text = "Correzione Contabilità"
                Me.Command80.Text = "Registrazione Manuale"
                Me.Command9.Text = "Ricerca errori"

                ' Label21 and TabPage1 are the last assignments in every branch. After this line
                ' the Select Case ends and the routine returns with no further processing or
                ' refresh call of its own.
                Me.Label21.Text = "Contabilità"
                Me.TabPage1.Text = "Fatture Elettroniche"

        End Select

    End Sub

End Class
