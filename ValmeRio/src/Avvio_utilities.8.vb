' Sets the captions of this form's buttons, title label and tab pages to match the client language
' code in Id_LinguaClient. A single Select Case picks English, Spanish, Portuguese or French
' wording for the codes "EN", "ES", "PO" and "FR", and uses Italian wording for any other value.
' Every branch assigns the same twenty-one captions: Button1 to Button4, twelve Command buttons,
' Label21 and TabPage0 to TabPage3. Because of this, running it again after the language changes
' replaces every caption, and none keeps text from an earlier language.
Partial Class Avvio_utilities
    Inherits System.Windows.Forms.Form

    Private Sub TraduciFormAvvio_utilities()

        ' With this in effect, an assignment that raises an error is skipped and execution carries
        ' on with the next caption. A failure therefore leaves only that one control with its
        ' previous text, while the rest of the branch still runs.
        On Error Resume Next

        ' The value is compared only against the four literal codes. Any other value, including an
        ' empty string or Nothing, goes to Case Else and gets the Italian captions.
        Select Case Id_LinguaClient

            Case "EN"

                ' Some captions are the same text in more than one branch, such as "Main Chart Of
                ' Account" here and in Case Else. Changing the wording in one branch does not
                ' change it in the others.
                Me.Button1.Text = "Backups"
                Me.Button2.Text = "Main Chart Of Account"
                Me.Button3.Text = "Import Different to Different Currency and Euro"
                Me.Button4.Text = "Import Different to Different Currency"
                Me.Command1.Text = "Import Project"
                Me.Command12.Text = "Connect Db for prints"
                Me.Command13.Text = "Restore File for Prints"
                Me.Command17.Text = "Synchro History"
                Me.Command18.Text = "Verify Book Keeping"
                Me.Command2.Text = "Compute Data by Head Branch"
                Me.Command3.Text = "Import Bookkeeping"
                Me.Command35.Text = "Titles"
                Me.Command37.Text = "Select Language"
                Me.Command38.Text = "Translate"
                Me.Command6.Text = "WIP - Book Keeping"
                Me.Command9.Text = "Export File by Project"
                Me.Label21.Text = "Utilities"
                ' Tab pages are set without the Me qualifier, but they are members of the same
                ' form instance as the buttons, so the effect is the same.
                TabPage0.Text = "Accounting Excel"
                TabPage1.Text = "Check"
                TabPage2.Text = "Translate"
                TabPage3.Text = "Utilities"

            Case "ES"

                Me.Button1.Text = "Copias de seguridad"
                Me.Button2.Text = "Plan de cuentas principal"
                Me.Button3.Text = "Importar diferentes monedas y euros"
                Me.Button4.Text = "Importar diferente a diferente moneda"
                Me.Command1.Text = "Importación Proyecto"
                Me.Command12.Text = "Conecte Db para impresiones"
                Me.Command13.Text = "Restaurar archivos para Impresiones"
                Me.Command17.Text = "Historia Synchro"
                Me.Command18.Text = "Cheques Cuentas"
                Me.Command2.Text = "Parar Datos por Rama"
                Me.Command3.Text = "Importación Contabilidad"
                Me.Command35.Text = "Títulos"
                Me.Command37.Text = "Seleccione el idioma"
                Me.Command38.Text = "Traducir"
                Me.Command6.Text = "Progreso de la contabilidad"
                Me.Command9.Text = "Calcular Datos de Proyecto"
                Me.Label21.Text = "Utilidades"
                TabPage0.Text = "Contabilidad Excel"
                TabPage1.Text = "Verificar"
                TabPage2.Text = "Traducir"
                TabPage3.Text = "Utilidades"

            Case "PO"

                ' The Portuguese branch assigns the same set of controls in the same order as the
                ' other branches. When a control is added to the form, it needs a line in every
                ' branch, or it keeps whatever caption it had before.
                Me.Button1.Text = "Cópias de segurança"
                Me.Button2.Text = "Plano de conta principal"
                Me.Button3.Text = "Importar diferentes para diferentes moedas e euros"
                Me.Button4.Text = "Importar  diferente para diferente moeda"
                Me.Command1.Text = "Importação projeto"
                Me.Command12.Text = "Conecte Db para impressões"
                Me.Command13.Text = "Restaurar impressão arquivo"
                Me.Command17.Text = "História Synchro"
                Me.Command18.Text = "Verificar Contas"
                Me.Command2.Text = "Preparar dados para Filial"
                Me.Command3.Text = "Importação Contabilidade"
                Me.Command35.Text = "Títulos"
                Me.Command37.Text = "Selecione o idioma"
                Me.Command38.Text = "Traduzir"
                Me.Command6.Text = "Progresso da contabilidade"
                Me.Command9.Text = "Preparar Dados para o Projeto"
                ' Label21 and TabPage3 get the same "Utilities" text as the English and fallback
                ' branches, not a translated word.
                Me.Label21.Text = "Utilities"
                TabPage0.Text = "Contabilidade Excel"
                TabPage1.Text = "Controlar"
                TabPage2.Text = "Traduzir"
                TabPage3.Text = "Utilities"

            Case "FR"

                Me.Button1.Text = "Sauvegardes"
                Me.Button2.Text = "Plan comptable principal"
                Me.Button3.Text = "Importation différente dans différentes devises et euros"
                Me.Button4.Text = "Importer différent  différente Devise"
                Me.Command1.Text = "Importer un projet"
                Me.Command12.Text = "Connectez Db pour des tirages"
                Me.Command13.Text = "Restaurer Imprimer fichier"
                Me.Command17.Text = "Histoire Synchro"
                Me.Command18.Text = "Vérification des comptes"
                Me.Command2.Text = "Préparer données pour Branche"
                Me.Command3.Text = "Importation Comptabilité"
                Me.Command35.Text = "Titres"
                Me.Command37.Text = "Choisir la langue"
                Me.Command38.Text = "Traduire"
                Me.Command6.Text = "Progrès de la comptabilité"
                Me.Command9.Text = "Préparer les données pour le projet"
                Me.Label21.Text = "Utilitaires"
                TabPage0.Text = "Comptabilité Excel"
                TabPage1.Text = "Vérifier"
                TabPage2.Text = "Traduire"
                TabPage3.Text = "Utilitaires"


            ' This fallback runs for every code other than the four listed above. Most of its
            ' captions are Italian, but Button2 and Command37 use the same English text as the
            ' "EN" branch.
            Case Else

                Me.Button1.Text = "Backup"
                Me.Button2.Text = "Main Chart Of Account"
                Me.Button3.Text = "Importazione Diversi a Diversi Valuta ed Euro"
                Me.Button4.Text = "Importazione Diversi a Diversi Valuta"
                Me.Command1.Text = "Importazione Progetto"
                Me.Command12.Text = "Collega Db per le stampe"
                Me.Command13.Text = "Ripristina File Stampe"
                Me.Command17.Text = "Storia Synchro"
                Me.Command18.Text = "Verifica Contabilità"
                Me.Command2.Text = "Prepara dati per Sede"
                Me.Command3.Text = "Importazione PartitaDoppia"
                Me.Command35.Text = "Titoli"
                Me.Command37.Text = "Select Language"
                Me.Command38.Text = "Traduci"
                Me.Command6.Text = "Stato avanzamento Contabilità"
                Me.Command9.Text = "Prepara dati per Progetto"
                ' Label21 and TabPage3 share this caption in this branch, and in the English and
                ' Portuguese branches as well, so changing one does not update the other.
                Me.Label21.Text = "Utilities"
                TabPage0.Text = "Contabilità Excel"
                TabPage1.Text = "Check"
                TabPage2.Text = "Traduzione"
                TabPage3.Text = "Utilities"

        End Select

    End Sub

End Class
