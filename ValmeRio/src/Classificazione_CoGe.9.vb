' Sets the captions of this form's command button and labels to one of five languages chosen by
' the client language code Id_LinguaClient. English, Spanish, Portuguese and French each have
' their own case, and any other code falls through to the Italian captions.
Option Strict Off
Option Explicit On
Partial Friend Class Classificazione_coge
    Inherits System.Windows.Forms.Form

	''' <summary>
	''' Label7 is declared here and is captioned by the translation routine below, like the other
	''' labels.
	''' </summary>
	Public WithEvents Label7 As System.Windows.Forms.Label
	
    Private Sub TraduciFormClassificazione_coge()
        ' If assigning a caption raises an error, execution carries on with the next assignment,
        ' so one failing control does not leave the rest untranslated.
        On Error Resume Next

        ' The codes are matched exactly, so any other value, including an empty one, gets the
        ' Italian captions from Case Else.
        Select Case Id_LinguaClient
            Case "EN"
                Command2.Text = "DUPLICATE RCD"

                Label1.Text = "Ledger"
                Label2.Text = "Account"
                Label20.Text = "Find errors"
                Label21.Text = "Chart of Accounts"
                Label3.Text = "Sub-Account"
                ' Label4 names all three account levels in one caption. The English and Italian
                ' versions separate the words with runs of blanks, while the other languages use
                ' commas.
                Label4.Text = "Ledger          Account         Sub Account"
                Label5.Text = "Kind"
                Label6.Text = "Classify Cee"
                Label7.Text = "Direct Cost"
            Case "ES"

                Command2.Text = "Doblar REGISTRO"
                Label1.Text = "Maestro"
                Label2.Text = "Cuenta"
                Label20.Text = "Buscar Errores"
                Label21.Text = "Catálogo de cuentas"
                Label3.Text = "Subcuenta"
                Label4.Text = "Maestro, Cuenta, Subcuenta"
                Label5.Text = "Tipo"
                Label6.Text = "Balance Cee"
                Label7.Text = "Costo directo"
            Case "PO"
                Command2.Text = "DUPLICATE RECORDE"
                Label1.Text = "Mestre"
                Label2.Text = "Conta"
                Label20.Text = "Pesquisar Erros"
                Label21.Text = "Plano de Contas"
                Label3.Text = "Subconta"
                Label4.Text = "Mestre, conta, subconta"
                Label5.Text = "Tipo"
                Label6.Text = "Balanço Cee"
                Label7.Text = "Custo direto"

            Case "FR"

                Command2.Text = "DOUBLE RECORD"
                Label1.Text = "Maître"
                Label2.Text = "Compte"
                Label20.Text = "Recherche erreur"
                Label21.Text = "Plan comptable"
                Label3.Text = "Subaccount"
                Label4.Text = "Maître, compte, sous-compte"
                Label5.Text = "Types"
                Label6.Text = "Balances de Cee"
                Label7.Text = "Coût direct"

            Case Else
                Command2.Text = "DUPLICA RECORD"
                Label1.Text = "Mastro"
                Label2.Text = "Conto"
                Label20.Text = "Ricerca errori"
                Label21.Text = "Piano dei Conti"
                Label3.Text = "Sottoconto"
                Label4.Text = "Mastro   Conto  Sottoconto"
                Label5.Text = "Tipo"
                Label6.Text = "Bilancio Cee"
                Label7.Text = "Costo Diretto"

        End Select
    End Sub

End Class
