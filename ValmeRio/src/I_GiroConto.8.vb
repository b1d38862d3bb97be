' Sets up a form that records a movement between a debit side and a credit side, each with its own
' account, contact, project and site selections. When the form is shown, the Shown handler copies
' caller values such as Id_conto and Id_Fornitore into the debit-side fields. It then resolves an
' optional badge into a contact and fills each combo's text with a display string looked up from a
' database table by id. The lookups must run after these copies, since each one reads a field the
' earlier lines may just have set. A second routine sets the captions in English, Spanish,
' Portuguese or French, and falls back to Italian.
Imports System.math
Partial Friend Class I_GiroConto
	Inherits System.Windows.Forms.Form
	
	
	'Variabili d'appoggio
	
#Region "Codice generato da Progettazione Windows Form"
    ''' <summary>
    ''' Frame7 and these labels get their captions from TraduciFormI_Giroconto. Some pairs always
    ''' get the same text: Label10/Label11, Label2/Label16, Label3/Label22, Label7/Label32,
    ''' Label9/Label28, Label24/Label33, Label12/Label27, and Frame7/Label25.
    ''' </summary>
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label24 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label25 As System.Windows.Forms.Label
    Public WithEvents Label27 As System.Windows.Forms.Label
    Public WithEvents Frame7 As System.Windows.Forms.GroupBox
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label31 As System.Windows.Forms.Label
    Public WithEvents Label28 As System.Windows.Forms.Label
    Public WithEvents Label33 As System.Windows.Forms.Label
    Public WithEvents Label32 As System.Windows.Forms.Label
    Public WithEvents Label30 As System.Windows.Forms.Label
    Public WithEvents Label29 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label21 As System.Windows.Forms.Label
#End Region
	
	
	''' <summary>
	''' Handles Shown, which is raised the first time the form is displayed, so the combos are
	''' filled after the form is already visible.
	''' </summary>
	Private Sub I_GiroConto_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
		
		' Each value is copied only when IsNothing.IsNt returns False for it. When it returns
		' True, the debit field keeps whatever it held before, and the lookups below use that
		' older value.
		If IsNothing.IsNt(Id_conto) = False Then C_ContoDebito = Id_conto
		If IsNothing.IsNt(Id_Fornitore) = False Then C_ContattoDebito = Id_Fornitore
		If IsNothing.IsNt(Id_Valuta) = False Then C_Valuta = Id_Valuta
		If IsNothing.IsNt(Id_Progetto) = False Then C_progetto_Debito = Id_Progetto
		
		' A supplied badge replaces the debit contact taken from Id_Fornitore with the contact
		' whose badge matches. It is also kept in P_Badge for the credit combo below.
		If IsNothing.IsNt(P_BadgeOri) = False Then
			P_Badge = P_BadgeOri
			N_BadgeDebito = P_BadgeOri
			If IsNothing.IsNt(P_BadgeOri) = False Then
				DataCombo2.Text = CaricaLikeValore("contatti", "NomeSocietà  + ' ' + Badge", "badge", P_BadgeOri) 
				
				' From here to the end of the procedure, any runtime error is skipped and
				' execution resumes at the next statement. This only takes effect when a badge was
				' given, so without a badge a failing lookup below still raises. If the lookup on
				' the next line fails, C_ContattoDebito keeps the value copied from Id_Fornitore.
				On Error Resume Next 
				C_ContattoDebito = CaricaLikeValore("contatti", "idcontatto", "badge", P_BadgeOri) 
				If IsNothing.IsNt(C_ContattoDebito) = False Then
					' Id_Badge takes the matched contact id. N_BadgeDebito was first set to the
					' raw badge and is now replaced by F_Badge's result for that id.
					Id_Badge = C_ContattoDebito
					N_BadgeDebito = F_Badge(Id_Badge)
				End If
			End If
		End If
		' The project, currency, site and account combos show text looked up by id. The handler
		' never assigns C_SedeCompetenzaDebito or C_SedeAmmDebito, so the site combos use whatever
		' values those fields held when the form was shown.
		DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Debito) 
		DC_Valuta.Text = CaricaValore("valute", "descrizione", "id", C_Valuta) 
		ComboSede.Text = CaricaValore("elencosedi", "Città", "idsede", C_SedeCompetenzaDebito)
		ComboSedeAmm.Text = CaricaValore("elencosedi", "Città", "idsede", C_SedeAmmDebito)
		DCDebito.Text = CaricaValore("conti", "Nomeconto + ' ' + contoreport", "idconto", C_ContoDebito) 
		' This overwrites the badge-based text set above, now resolving the contact through
		' C_ContattoDebito. After a successful badge match, that field holds the same contact's
		' id.
		DataCombo2.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_ContattoDebito) 
		' The credit contact is first taken from C_ContattoCredito. When P_Badge is present, the
		' badge-matched contact replaces it, so a supplied P_BadgeOri makes both contact combos
		' show the same contact.
		DataCombo4.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_ContattoCredito) 
		If IsNothing.IsNt(P_Badge) = False Then
			DataCombo4.Text = CaricaLikeValore("contatti", "NomeSocietà + ' ' + Badge", "badge", P_Badge) 
		End If
		
		ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenzaDebito) 
		ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmDebito) 
	End Sub
	
	
	''' <summary>
	''' Sets the caption of Descrizione, Frame7 and every label declared in the designer region,
	''' chosen by Id_LinguaClient.
	''' </summary>
	Private Sub TraduciFormI_Giroconto()

		' Resume Next lets the remaining captions still be set if one assignment raises an error.
		On Error Resume Next 
		' Only the codes EN, ES, PO and FR are matched. Any other value reaches Case Else and gets
		' the Italian captions.
		Select Case Id_LinguaClient
			Case "EN" '-------------------------TRADUZIONE INGLESE ------------
				Descrizione.Text = "Diversion"
				Frame7.Text = "Credit"
				Label1.Text = "Date"
				Label10.Text = "Field"
				Label11.Text = "Field"
				Label12.Text = "Deb/Creditor"
				Label14.Text = "Debit"
				Label16.Text = "Project"
				Label2.Text = "Project"
				Label21.Text = "Diversion Between Projects"
				Label22.Text = "Branch"
				Label24.Text = "Only B.Items Project A---->Z"
				Label25.Text = "Credit"
				Label27.Text = "Deb/Creditor"
				Label28.Text = "Clear filters"
				Label29.Text = "Rkd Nr."
				Label3.Text = "Branch"
				Label30.Text = "Diversion Account"
				Label31.Text = "Fixed exchange"
				Label32.Text = "View: Digit B.Items"
				Label33.Text = "Only B.Items Project A---->Z"
				Label4.Text = "Currency"
				Label5.Text = "Description"
				Label6.Text = "Amount Curr"
				Label7.Text = "View: Digit B.Items"
				Label8.Text = "Euro"
				Label9.Text = "Clear filters"
			Case "ES" '-------------------------TRADUZIONE ISPANO ------------
				Descrizione.Text = "Desvio"
				Frame7.Text = "Haber"
				Label1.Text = "Fecha"
				Label10.Text = "Oficina cargado"
				Label11.Text = "Oficina cargado"
				Label12.Text = "Deb/Acreedor"
				Label14.Text = "Débito"
				Label16.Text = "Proyecto"
				Label2.Text = "Proyecto"
				Label21.Text = "Cuenta Giro Entre Proyectos"
				Label22.Text = "Rama"
				Label24.Text = "Sólo B. Elementos Proyecto A---->Z"
				Label25.Text = "Haber"
				Label27.Text = "Deb/Acreedor"
				Label28.Text = "Limpiar Filtros"
				Label29.Text = "Rkd Nº."
				Label3.Text = "Rama"
				Label30.Text = "Cuenta Diversion"
				Label31.Text = "Cambio fijo"
				Label32.Text = "Ver: Dígito B.Artículos"
				Label33.Text = "Sólo B. Elementos Proyecto A---->Z"
				Label4.Text = "Moneda"
				Label5.Text = "Descripción"
				Label6.Text = "Monto Curr"
				Label7.Text = "Ver: Dígito B.Artículos"
				Label8.Text = "Euro"
				Label9.Text = "Limpiar Filtros"
			Case "PO" '-------------------------TRADUZIONE PORTOHALLESE
				Descrizione.Text = "Desviación"
				Frame7.Text = "Have"
				Label1.Text = "Data"
				Label10.Text = "Filial debitado"
				Label11.Text = "Filial debitado"
				Label12.Text = "Cre/Devedores"
				Label14.Text = "Débito"
				Label16.Text = "Projeto"
				Label2.Text = "Projeto"
				Label21.Text = "Conta Giro entre projetos"
				Label22.Text = "Filial"
				Label24.Text = "Somente B.Items Projeto A---->Z"
				Label25.Text = "Have"
				Label27.Text = "Cre/Devedores"
				Label28.Text = "Limpar filtros"
				Label29.Text = "Rkd Nr."
				Label3.Text = "Filial"
				Label30.Text = "Conta Diversion"
				Label31.Text = "Câmbios fixo"
				Label32.Text = "Visualizar: Dígito B.Itens"
				Label33.Text = "Somente B.Items Projeto A---->Z"
				Label4.Text = "Moeda"
				Label5.Text = "Descrição"
				Label6.Text = "Montante Curr"
				Label7.Text = "Visualizar: Dígito B.Itens"
				Label8.Text = "Euro"
				Label9.Text = "Limpar filtros"
			Case "FR" '-------------------------TRADUZIONE FRANCESE -----------------
				Descrizione.Text = "Dérivation"
				Frame7.Text = "Crédit"
				Label1.Text = "Date"
				Label10.Text = "Branche débité"
				Label11.Text = "Branche débité"
				Label12.Text = "Déb/Créancier"
				Label14.Text = "Donner"
				Label16.Text = "Projet"
				Label2.Text = "Projet"
				Label21.Text = "Détournement Entre Projets"
				Label22.Text = "Branche"
				Label24.Text = "Uniquement le projet B.Items A---->Z"
				Label25.Text = "Crédit"
				Label27.Text = "Déb/Créancier"
				Label28.Text = "Effacer les filtres"
				Label29.Text = "Numéro de série"
				Label3.Text = "Branche"
				Label30.Text = "Compte Diversion"
				Label31.Text = "Changer fixe"
				' ChrW(160) is a non-breaking space, placed on both sides of the colon as French
				' typography expects, so the caption cannot wrap at the colon.
				Label32.Text = "Vue" & ChrW(160) & ":" & ChrW(160) & "Chiffre B.Items"
				Label33.Text = "Uniquement le projet B.Items A---->Z"
				Label4.Text = "Devise"
				Label5.Text = "Description"
				Label6.Text = "Montant Curr"
				Label7.Text = "Vue" & ChrW(160) & ":" & ChrW(160) & "Chiffre B.Items"
				Label8.Text = "Euro"
				Label9.Text = "Effacer les filtres"
				
			Case Else '-------------------------TRADUZIONE ITALIANO ------------
				Descrizione.Text = "G/Conto"
				Frame7.Text = "Avere"
				Label1.Text = "Data"
				Label10.Text = "Field"
				Label11.Text = "Field"
				Label12.Text = "Fornitore"
				Label14.Text = "Dare"
				Label16.Text = "Progetto"
				Label2.Text = "Progetto"
				Label21.Text = "Giro Conto Tra Progetti"
				Label22.Text = "Sede"
				Label24.Text = "Solo B.Items Progetto A---->Z"
				Label25.Text = "Avere"
				Label27.Text = "Fornitore"
				Label28.Text = "Elimina Filtri"
				Label29.Text = "Rkd Nr."
				Label3.Text = "Sede"
				Label30.Text = "Conto Appoggio"
				Label31.Text = "Cambio Fisso"
				Label32.Text = "Visualizza: Digit B.Items"
				Label33.Text = "Solo B.Items Progetto A---->Z"
				Label4.Text = "Valuta"
				Label5.Text = "Descrizione"
				Label6.Text = "Imp. Valuta"
				Label7.Text = "Visualizza: Digit B.Items"
				Label8.Text = "Euro"
				Label9.Text = "Elimina Filtri"
		End Select
	End Sub
End Class
