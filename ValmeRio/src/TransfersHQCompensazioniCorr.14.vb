' Sets the visible captions of a Windows Forms dialog's labels and group boxes from a client
' language code. The fields declare the dialog's controls, and the single private method reads
' Id_LinguaClient and picks one of five caption sets. Every branch writes the Text of the same
' thirty controls, so a later call with a different code replaces every caption the method
' manages. Its error handling skips any assignment that fails instead of stopping, so a control
' that has not been created yet just keeps its old text.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Friend Class TransfersHQCompensazioniCorr
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets any method in the class bind to these controls' events through a Handles
    ''' clause. Public makes them reachable from outside the form.
    ''' </summary>
    Public WithEvents Label8 As System.Windows.Forms.Label
    ''' <summary>
    ''' A GroupBox shows its Text as the caption on its border, so Frame5 and Frame7 take translated
    ''' titles like the labels do.
    ''' </summary>
    Public WithEvents Frame5 As System.Windows.Forms.GroupBox
    Public WithEvents Label19 As System.Windows.Forms.Label
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label20 As System.Windows.Forms.Label
    Public WithEvents Label23 As System.Windows.Forms.Label
    Public WithEvents Label24 As System.Windows.Forms.Label
    Public WithEvents Label25 As System.Windows.Forms.Label
    Public WithEvents Label31 As System.Windows.Forms.Label
    Public WithEvents Label32 As System.Windows.Forms.Label
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents Label30 As System.Windows.Forms.Label
    Public WithEvents Frame7 As System.Windows.Forms.GroupBox
    Public WithEvents Label26 As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label22 As System.Windows.Forms.Label
	
	''' <summary>
	''' Must run after the controls exist. If a control is still Nothing, its assignment raises an
	''' error that the handler below skips, and that control keeps its previous caption.
	''' </summary>
	Private Sub TraduciFormTransfersHQCompensazioniCorr()
		
		' With Resume Next, a failure on one assignment moves on to the next line. So one bad
		' control never blocks the remaining captions, and no error reaches the caller.
		On Error Resume Next
		
		' Id_LinguaClient is not declared in this method and is read once per call. Any value
		' other than the four matched codes, including an empty one, goes to Case Else.
		Select Case Id_LinguaClient
			' Each branch assigns the same thirty controls in the same order, so adding a control
			' means adding a line to all five branches. Otherwise it keeps whatever text the last
			' call or the designer left.
			Case "EN"
                ' Descrizione gets the overall title for the exchange screen, set before the frame
                ' and label captions.
                Descrizione.Text = "Change of currency"
                Frame5.Text = "Change"
                Frame7.Text = "Currency received"
                Label1.Text = "Date"
                ' Label10 and Label11 get the same text here. In the other language branches they
                ' also share one caption, which they may differ from.
                Label10.Text = "Field"
                Label11.Text = "Field"
                Label12.Text = "Exchange Rate"
                Label13.Text = "Account"
                Label14.Text = "Debit to"
                Label16.Text = "Project"
                Label17.Text = "Net received"
                Label18.Text = "Local Expenditure"
                Label19.Text = "Exchange Rate"
                Label2.Text = "Project"
                Label20.Text = "Received"
                Label21.Text = "Exchange of currency"
                Label22.Text = "Branch"
                Label23.Text = "Currency"
                Label24.Text = "Expenditure"
                Label25.Text = "Credit to"
                Label26.Text = "Rkd Nr."
                Label3.Text = "Branch"
                Label30.Text = "Change difference"
                Label31.Text = "Difference"
                Label32.Text = "InforEuro F10"
                Label4.Text = "Currency"
                Label5.Text = "Description"
                Label6.Text = "Amount in Currency"
                Label8.Text = "Contra Value in €"
                Label9.Text = "Contra Value LiFo  in €"

            Case "ES"
                Descrizione.Text = "Cambio de moneda"
                Frame5.Text = "Cambiar"
                Frame7.Text = "Moneda recibida"
                Label1.Text = "Fecha"
                Label10.Text = "Oficina cargado"
                Label11.Text = "Oficina cargado"
                Label12.Text = "T. de cambio"
                Label13.Text = "Conta"
                Label14.Text = "Débito para"
                Label16.Text = "Projeto"
                Label17.Text = "Neta recibida"
                Label18.Text = "Gasto local"
                Label19.Text = "T. de cambio"
                Label2.Text = "Projeto"
                Label20.Text = "Recebido"
                Label21.Text = "Troca de moeda"
                Label22.Text = " Filial"
                Label23.Text = "Moeda"
                Label24.Text = "Gasto"
                Label25.Text = "Crédito para"
                Label26.Text = "Rkd Nº."
                Label3.Text = " Filial"
                Label30.Text = "Diferença Cambio"
                Label31.Text = "Diferencia"
                Label32.Text = "InfoEuro F10"
                Label4.Text = "Moeda"
                Label5.Text = "Descripción"
                Label6.Text = "Valor em moeda"
                Label8.Text = "Contravalor en €"
                Label9.Text = "Valor Contra LiFo en €"

            Case "PO"
                ' The PO set mixes wording that also appears in the ES branch, so the two codes do
                ' not give fully separate caption sets.
                Descrizione.Text = "Cambio de moneda"
                Frame5.Text = "Cambiar"
                Frame7.Text = "Moeda recebida"
                Label1.Text = "Data"
                Label10.Text = "Filial debitado"
                Label11.Text = "Filial debitado"
                Label12.Text = "Taxa de câmbio"
                Label13.Text = "Cuenta"
                Label14.Text = "Débito a"
                Label16.Text = "Proyecto"
                Label17.Text = "Líquido recebido"
                Label18.Text = "Despesas Locais"
                Label19.Text = "Taxa de câmbio"
                Label2.Text = "Proyecto"
                Label20.Text = "Recibió"
                Label21.Text = "Cambio de moneda"
                Label22.Text = "Rama"
                Label23.Text = "Divisa"
                Label24.Text = "Despesa"
                Label25.Text = "Crédito a"
                Label26.Text = "Rkd Nr."
                Label3.Text = "Rama"
                Label30.Text = "Diferencia Cambio"
                Label31.Text = "Diferença"
                Label32.Text = "InfoEuro F10"
                Label4.Text = "Divisa"
                Label5.Text = "Descrição"
                Label6.Text = "Cantidad en moneda"
                Label8.Text = "Contra Valor em €"
                Label9.Text = "Contra Valor LiFo em €"

            Case "FR"
                Descrizione.Text = "Changement de devise"
                Frame5.Text = "Changement"
                Frame7.Text = "Devise reçue"
                Label1.Text = "Date"
                Label10.Text = "Branche débité"
                Label11.Text = "Branche débité"
                Label12.Text = "Taux de change"
                Label13.Text = "Compte"
                Label14.Text = "Débit à"
                Label16.Text = "Projet"
                Label17.Text = "Net reçu"
                Label18.Text = "Dépenses locales"
                Label19.Text = "Taux de change"
                Label2.Text = "Projet"
                Label20.Text = "Reçu"
                Label21.Text = "Échange de devises"
                Label22.Text = "Oficine"
                Label23.Text = "Devise"
                Label24.Text = "Dépense"
                Label25.Text = "Crédit à"
                ' Label26's text changes from branch to branch. FR uses a longer phrase here than
                ' the short form used by the other branches, so the label must be wide enough for
                ' it.
                Label26.Text = "Numéro de série"
                Label3.Text = "Oficine"
                Label30.Text = "Différence Changem."
                Label31.Text = "Différence"
                Label32.Text = "InforEuro F10"
                Label4.Text = "Devise"
                Label5.Text = "Description"
                Label6.Text = "Montant en devise"
                Label8.Text = "Contre-valeur en €"
                Label9.Text = "Contre-valeur LiFo en €"
            ' This default branch is the fallback for every unmatched code. Changing its strings
            ' therefore affects every client whose code is not EN, ES, PO or FR.
            Case Else
                Descrizione.Text = "Cambio Valuta"
                Frame5.Text = "Cambio"
                Frame7.Text = "Valuta Ricevuta"
                Label1.Text = "Data"
                Label10.Text = "Field"
                Label11.Text = "Field"
                Label12.Text = "Tasso di Cambio"
                Label13.Text = "Conto"
                Label14.Text = "Addeb. A"
                Label16.Text = "Progetto"
                Label17.Text = "Netto Ricevuto"
                Label18.Text = "Oneri Locali"
                Label19.Text = "Tasso di Cambio"
                Label2.Text = "Progetto"
                ' The default set mixes in some English captions such as this one. Editing it
                ' changes only the fallback, not the EN branch.
                Label20.Text = "Received"
                Label21.Text = "Cambi Valuta"
                Label22.Text = "Sede"
                Label23.Text = "Valuta"
                Label24.Text = "Oneri"
                Label25.Text = "Accredita a"
                Label26.Text = "Rkd Nr."
                Label3.Text = "Sede"
                Label30.Text = "Diff.Cambio"
                Label31.Text = "Difference"
                Label32.Text = "InforEuro F10"
                Label4.Text = "Valuta"
                Label5.Text = "Description"
                Label6.Text = "Importo in Currency"
                Label8.Text = "Contra Value in €"
                ' The last assignment in the default branch. Since no statement follows the
                ' Select, the captions set above are the method's whole result.
                Label9.Text = "Contra Value LiFo  in €"

        End Select

    End Sub
End Class
