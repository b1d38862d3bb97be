' Handles keyboard and focus behaviour for an asset-entry form. Each field selects all its text on
' entry, and Enter (or Tab on the numeric fields) moves focus along fixed chains: Titolo to Marca
' to DCStato to DCContatti, and Prezzo to Quantita to Euro to QuotaAmm to QuotaAmmAcc to Command2.
' Numeric fields pass their text through ControllaVirgola using the shared ImportoConVirgola
' variable, then are rewritten with two decimals. Confirming price or quantity recomputes Importo
' and Euro, calling Cambio for the exchange rate when C_Valuta is not 1001. The language combo
' hides itself and relabels every caption through TraduciFormCespitiInserimento.
Option Strict Off
Option Explicit On

Imports System.Math
Partial Friend Class CespitiInserimento
	Inherits System.Windows.Forms.Form
	
#Region "Windows Form Designer generated code "
#End Region 
	
	''' <summary>
	''' Fills DCStato from the Stati table sorted by description, showing DescStato and keeping
	''' idStato as the value, then shows the description that matches the current C_Stato. C_Stato
	''' is set to 0 first when empty, so the lookup always has a key. Errors after the list is
	''' loaded are ignored, so a C_Stato with no matching row does not stop the form.
	''' </summary>
	Private Sub CaricaDcStati()
		If IsNt(C_Stato) Then
			C_Stato = 0
		End If
		sql = "SELECT  "
		sql = sql & vbCrLf & " IdStato"
		sql = sql & vbCrLf & " ,DescStato"
		sql = sql & vbCrLf & " From Stati"
		sql = sql & vbCrLf & " order by DescStato"
		CaricaCB(DCStato, sql, "DescStato", "idStato")
		
		On Error Resume Next
		DCStato.Text = CaricaValore("Stati", "DescStato", "idStato", C_Stato)
	End Sub
	
	''' <summary>
	''' Each time the combo gets focus, its text is reset to the description of the stored C_Stato
	''' and fully selected, so typing replaces it.
	''' </summary>
	Private Sub DCStato_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCStato.Enter
		If IsNt(C_Stato) Then
			C_Stato = 0
		End If
		
		DCStato.Text = CaricaValore("Stati", "DescStato", "idStato", C_Stato)
		
		With DCStato
			.Select(0, Len(.Text))
		End With
	End Sub
	
	''' <summary>
	''' Enter moves on to DCContatti only when a state id is held; otherwise focus stays here.
	''' </summary>
	Private Sub DCStato_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DCStato.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		If KeyAscii = 13 Then
			If Not IsNt(C_Stato) Then
				DCStato.Text = CaricaValore("Stati", "DescStato", "idStato", C_Stato)
				DCContatti.Focus()
			End If
		End If
	End Sub
	
	''' <summary>
	''' Closes the form without saving anything in this handler.
	''' </summary>
	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		Me.Close()
	End Sub
	
	Private Sub Marca_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Marca.Enter
		With Marca
			.Select(0, Len(.Text))
		End With
	End Sub
	
	
	'Marca
	Private Sub Marca_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Marca.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		If KeyAscii = 13 Then
			If Not IsNt(Marca.Text) Then
				DCStato.Focus()
			End If
		End If
		
		' Writing the character back and marking the event handled when it is 0 follows the
		' pattern shared by every KeyPress handler here; since KeyAscii is not changed, no key is
		' suppressed.
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub Prezzo_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Prezzo.Enter
		With Prezzo
			.Select(0, Len(.Text))
		End With
	End Sub
	
	'Prezzo
	Private Sub Prezzo_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Prezzo.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		If KeyAscii = 13 Or KeyAscii = 9 Then
			' Errors from parsing or formatting are ignored from here on, so bad input leaves the
			' fields as they stand rather than raising.
			On Error Resume Next
			If Not IsNt(Prezzo.Text) Then
				ImportoConVirgola = Prezzo.Text
				Call ControllaVirgola(ImportoConVirgola)
				Prezzo.Text = FormatNumber(ImportoConVirgola, 2)
			Else
				' An empty price becomes zero, so the multiplication below always has two values.
				Prezzo.Text = "0,00"
			End If
			' The amount is price times quantity, for example 12,50 by 3 gives Importo 37,50.
			' Importo must be written before Cambio is called, because Cambio reads Importo.Text
			' to convert it.
			If Not IsNt(Prezzo.Text) And Not IsNt(Quantita.Text) Then
				Dim Imp As Decimal
				Imp = CDec((CDbl(Prezzo.Text) + 0) * (CDbl(Quantita.Text) + 0))
				Importo.Text = FormatNumber(Imp, 2, TriState.False)
				' With C_Valuta equal to 1001 the amount is copied to Euro as is; any other
				' currency is converted through Cambio.
				If C_Valuta = 1001 Then
					Euro.Text = FormatNumber(Imp, 2, TriState.False)
				Else
					Euro.Text = FormatNumber(Cambio(), 2, TriState.False)
				End If
			End If
			Quantita.Focus()
		End If
		
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub Euro_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Euro.Enter
		With Euro
			.Select(0, Len(.Text))
		End With
	End Sub
	
	'Euro
	Private Sub Euro_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Euro.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		If KeyAscii = 13 Or KeyAscii = 9 Then
			On Error Resume Next
			If Not IsNt(Euro.Text) Then
				ImportoConVirgola = Euro.Text
				Call ControllaVirgola(ImportoConVirgola)
				Euro.Text = FormatNumber(ImportoConVirgola, 2)
			Else
				Euro.Text = "0,00"
			End If
			QuotaAmm.Focus()
		End If
		
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub Quantita_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Quantita.Enter
		With Quantita
			.Select(0, Len(.Text))
		End With
	End Sub
	
	'Quantita
	Private Sub Quantita_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Quantita.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		If KeyAscii = 13 Or KeyAscii = 9 Then
			On Error Resume Next
			If Not IsNt(Quantita.Text) Then
				ImportoConVirgola = Quantita.Text
				Call ControllaVirgola(ImportoConVirgola)
				Quantita.Text = FormatNumber(ImportoConVirgola, 2)
			Else
				Quantita.Text = "0,00"
			End If
			' Runs only when both fields hold text; because Quantita was just set to a value, this
			' depends on Prezzo being filled.
			If Not IsNt(Prezzo.Text) And Not IsNt(Quantita.Text) Then
				Dim Imp As Decimal
				Imp = CDec((CDbl(Prezzo.Text) + 0) * (CDbl(Quantita.Text) + 0))
				Importo.Text = FormatNumber(Imp, 2, TriState.False)
				If C_Valuta = 1001 Then
					Euro.Text = FormatNumber(Imp, 2, TriState.False)
				Else
					Euro.Text = FormatNumber(Cambio(), 2, TriState.False)
				End If
			End If
			
			Euro.Focus()
		End If
		
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub QuotaAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles QuotaAmm.Enter
		With QuotaAmm
			.Select(0, Len(.Text))
		End With
	End Sub
	
	'QuotaAmm
	Private Sub QuotaAmm_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles QuotaAmm.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		If KeyAscii = 13 Or KeyAscii = 9 Then
			On Error Resume Next
			If Not IsNt(QuotaAmm.Text) Then
				ImportoConVirgola = QuotaAmm.Text
				Call ControllaVirgola(ImportoConVirgola)
				QuotaAmm.Text = FormatNumber(ImportoConVirgola, 2)
			Else
				QuotaAmm.Text = "0,00"
			End If
			QuotaAmmAcc.Focus()
		End If
		
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub QuotaAmmAcc_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles QuotaAmmAcc.Enter
		With QuotaAmmAcc
			.Select(0, Len(.Text))
		End With
	End Sub
	
	'QuotaAmmAcc
	Private Sub QuotaAmmAcc_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles QuotaAmmAcc.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		If KeyAscii = 13 Or KeyAscii = 9 Then
			On Error Resume Next
			If Not IsNt(QuotaAmmAcc.Text) Then
				ImportoConVirgola = QuotaAmmAcc.Text
				Call ControllaVirgola(ImportoConVirgola)
				QuotaAmmAcc.Text = FormatNumber(ImportoConVirgola, 2)
			Else
				QuotaAmmAcc.Text = "0,00"
			End If
			Command2.Focus()
		End If
		
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub Titolo_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Titolo.Enter
		With Titolo
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub NumeroFattura_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NumeroFattura.Enter
		With NumeroFattura
			.Select(0, Len(.Text))
		End With
	End Sub
	
	'Titolo
	Private Sub Titolo_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Titolo.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		If KeyAscii = 13 Then
			If Not IsNt(Titolo.Text) Then
				Marca.Focus()
			End If
		End If
		
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	'NumeroFattura
	Private Sub NumeroFattura_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NumeroFattura.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		If KeyAscii = 13 Then
			' The check is made on the control itself, not on its text; when it passes, focus goes
			' to DataInProcedura.
			If Not IsNt(NumeroFattura) Then
				DataInProcedura.Focus()
			End If
		End If
		
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	''' <summary>
	''' Returns Importo converted at the rate valid on a reference date, rounded to two decimals, or
	''' 0 when there is no currency, no date or no matching rate.
	''' </summary>
	Private Function Cambio() As Decimal
		Dim DataR As Date
		Cambio = New Decimal
		If IsNt(DCValute.Text) Then Exit Function
		' The reference date is the first filled field among DataTransazione, DataInstallazione
		' and DataAcquisto, in that order; DateSerial rebuilds it from year, month and day, so any
		' time part is dropped.
		If Not IsNt(DataTransazione.Text) Then
			DataR = DateSerial(Year(DataTransazione.Text), Month(DataTransazione.Text), Day(DataTransazione.Text))
		Else
			If Not IsNt(DataInstallazione.Text) Then
				DataR = DateSerial(Year(DataInstallazione.Text), Month(DataInstallazione.Text), Day(DataInstallazione.Text))
			Else
				If Not IsNt(DataAcquisto.Text) Then
					DataR = DateSerial(Year(DataAcquisto.Text), Month(DataAcquisto.Text), Day(DataAcquisto.Text))
				End If
			End If
		End If
		If Not IsDate(DataR) Or IsNt(DataR) Then Exit Function
        sql = "select * from "
        ' F_UsaUic selects which of the two rate tables is searched; both are queried with the
        ' same columns.
        If F_UsaUic() Then
            sql = sql & vbCrLf & " CambiUIC  "
        Else
            sql = sql & vbCrLf & " CambiInfoEuro  "
        End If

        ' Keeps rates whose period covers the date, inizio <= date <= fine, written as
        ' less-than-or-equal pairs, for the chosen ISO currency; single quotes in the currency
        ' text are doubled so they stay inside the literal. Newest start first puts the latest
        ' applicable period in the first row.
        sql = sql & vbCrLf & " where ("
		sql = sql & vbCrLf & " (inizio <" & StringaData(DataR)
		sql = sql & vbCrLf & " or inizio = " & StringaData(DataR) & ")"
		sql = sql & vbCrLf & " and  "
		sql = sql & vbCrLf & " (fine >" & StringaData(DataR)
		sql = sql & vbCrLf & " or fine = " & StringaData(DataR) & ")"
		sql = sql & vbCrLf & ") AND "
		sql = sql & vbCrLf & " ("
		sql = sql & vbCrLf & " isoValuta = '" & Replace(DCValute.Text, "'", "''")
		sql = sql & "' )"
		sql = sql & vbCrLf & " ORDER BY Inizio desc"
		
		Dim Imp As Decimal
		Dim TassoCambio As Decimal
		Imp = Nothing
		' The amount is read only when C_Valuta is above 1001; otherwise Imp stays zero and the
		' result is 0.
		If Not IsNt(Importo.Text) And C_Valuta > 1001 Then
			Imp = CDec(Importo.Text)
		End If
		rrcd30.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		
		On Error Resume Next
		If rrcd30.EOF Or rrcd30.BOF Then
			Cambio = 0
		Else
			If Not IsNt(rrcd30.Fields("Tasso").Value) Then
                ' The rate is scaled by one million and rounded, then divided back out below, so
                ' only six decimal places of the stored rate take part. Example: Tasso 1,25 gives
                ' 1250000; Importo 100 gives 100 / 1250000 * 1000000 = 80,00.
                TassoCambio = Math.Round(rrcd30.Fields("Tasso").Value * 1000000)
            End If
			If IsNt(TassoCambio) Then
				Cambio = 0
			Else
				Cambio = CDec(Round(CDec((Imp + 0) / TassoCambio * 1000000), 2))
			End If
		End If
		' The recordset is closed on every path that reaches the open, so the next call can reopen
		' rrcd30.
		rrcd30.Close()
	End Function
	
	''' <summary>
	''' Choosing any language hides the combo and relabels the form straight away.
	''' </summary>
	Private Sub ComboLingua_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.SelectedIndexChanged
		If ComboLingua.Text <> "" Then
			ComboLingua.Visible = False
			TraduciFormCespitiInserimento()
		End If
	End Sub
	
	''' <summary>
	''' The list is cleared before it is refilled, so repeated entries into the combo do not add
	''' duplicate codes; the current language from F_Lingua is preselected.
	''' </summary>
	Private Sub ComboLingua_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.Enter
		On Error Resume Next
		With ComboLingua
			.Items.Clear()
			.Items.Add("EN")
			.Items.Add("ES")
			.Items.Add("IT")
		End With
		ComboLingua.Text = F_Lingua("")
		With ComboLingua
			.Select(0, Len(.Text))
		End With
	End Sub
	
	''' <summary>
	''' Enter or Tab confirms the shown language in the same way as picking it from the list.
	''' </summary>
	Private Sub ComboLingua_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboLingua.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		If KeyAscii = 13 Or KeyAscii = 9 Then
			If ComboLingua.Text <> "" Then
				ComboLingua.Visible = False
				TraduciFormCespitiInserimento()
			End If
		End If
		
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	''' <summary>
	''' Captions are chosen by Id_LinguaClient, not by the combo text; EN, ES, PO and FR have their
	''' own sets, and every other value, IT included, falls through to the Italian captions. Errors
	''' are ignored, so a missing label does not stop the remaining ones.
	''' </summary>
	Private Sub TraduciFormCespitiInserimento()
		On Error Resume Next
		
		Select Case Id_LinguaClient
			Case "EN"
				Label21.Text = "Fixed Assets - Insert"
				Label24.Text = "Project A ----> Z"
				Label25.Text = "Digits - B.Items"
				Label26.Text = "Clear filters"
				Label6.Text = "Purchase procedures"
				
				lblLabels0.Text = "Invoice Nr."
				lblLabels1.Text = "BK Date"
				lblLabels10.Text = "Amount"
				lblLabels11.Text = "Depreciation Fund"
				lblLabels12.Text = "Quantity"
				lblLabels13.Text = "Currency"
				lblLabels14.Text = "Description:"
				lblLabels15.Text = "Model"
				lblLabels16.Text = "Deb/Creditor"
				lblLabels17.Text = "Account"
				lblLabels18.Text = "Project"
				lblLabels19.Text = "Inv. Date"
				lblLabels2.Text = "Short Name"
				lblLabels20.Text = "Purchase Date"
				lblLabels21.Text = "Start Procedure"
				lblLabels22.Text = "Field"
				lblLabels23.Text = "Origin"
				lblLabels24.Text = "Branch"
				lblLabels3.Text = "Depr. Rate"
				lblLabels4.Text = "Unit Price"
				lblLabels5.Text = "BK Number"
				lblLabels6.Text = "Conservation"
				lblLabels7.Text = "Depr. Rate"
				lblLabels8.Text = "Depr. Fund"
				lblLabels9.Text = "Euro"
				
			Case "ES"
				Label21.Text = "Activos fijos"
				Label24.Text = "Proyecto A ----> Z"
				Label25.Text = "Dígitos - B.Itens"
				Label26.Text = "Limpiar Filtros"
				Label6.Text = "Procedimientos de compra"
				
				lblLabels0.Text = "Factura Nr."
				lblLabels1.Text = "BK Fecha"
				lblLabels10.Text = "Importe"
				lblLabels11.Text = "Fondo de Amortización"
				lblLabels12.Text = "Cantidad"
				lblLabels13.Text = "Moneda"
				lblLabels14.Text = "Descripción:"
				lblLabels15.Text = "Marca:"
				lblLabels16.Text = "Deb/Acreedor"
				lblLabels17.Text = "Cuenta"
				lblLabels18.Text = "Proyecto"
				lblLabels19.Text = "Fecha Fact."
				lblLabels2.Text = "Título abreviado"
				lblLabels20.Text = "Fecha de compra"
				lblLabels21.Text = "Inicio Procedimiento"
				lblLabels22.Text = "Oficina cargado"
				lblLabels23.Text = "Origen"
				lblLabels24.Text = "Rama"
				lblLabels3.Text = "% amortización"
				lblLabels4.Text = "Precio Unitario"
				lblLabels5.Text = "Número De Reg"
				lblLabels6.Text = "Conservación"
				lblLabels7.Text = "% amortización"
				lblLabels8.Text = "Amort Fondo"
				lblLabels9.Text = "Euro"
				
			Case "PO"
				Label21.Text = "Imobilizado - Inserção"
				Label24.Text = "Projeto A ----> Z"
				Label25.Text = "Dígitos - B.Artículos"
				Label26.Text = "Limpar filtros"
				Label6.Text = "Procedim. de Compra"
				
				lblLabels0.Text = "Factura Nr."
				lblLabels1.Text = "BK Data"
				lblLabels10.Text = "Valor"
				lblLabels11.Text = "Fundo de Depreciação"
				lblLabels12.Text = "Quantidade"
				lblLabels13.Text = "Moeda"
				lblLabels14.Text = "Descrição:"
				lblLabels15.Text = "Marca:"
				lblLabels16.Text = "Cre/Devedores"
				lblLabels17.Text = "Conta"
				lblLabels18.Text = "Projeto"
				lblLabels19.Text = "Data Fatura"
				lblLabels2.Text = "Título curto"
				lblLabels20.Text = "Data De Compra"
				lblLabels21.Text = "Iniciar Processo"
				lblLabels22.Text = "Filial debitado"
				lblLabels23.Text = "Origem"
				lblLabels24.Text = "Filial"
				lblLabels3.Text = "% amortização"
				lblLabels4.Text = "Preço Unitário"
				lblLabels5.Text = "Nº de registro"
				lblLabels6.Text = "Conservação"
				lblLabels7.Text = "% amortização"
				lblLabels8.Text = "Amort. Fundo"
				lblLabels9.Text = "Euro"
				
			Case "FR"
				Label21.Text = "Immobilisations - Insertion"
				Label24.Text = "Projet A ----> Z"
				Label25.Text = "Chiffres - B.Items"
				Label26.Text = "Effacer les filtres"
				Label6.Text = "Procédures d'achat"
				
				lblLabels0.Text = "Facture Nr."
				lblLabels1.Text = "Date de BK"
				lblLabels10.Text = "Montant"
				lblLabels11.Text = "Fonds d'amortissement"
				lblLabels12.Text = "Quantité"
				lblLabels13.Text = "Devise"
				lblLabels14.Text = "Description:"
				lblLabels15.Text = "Marque"
				lblLabels16.Text = "Déb/Créancier"
				lblLabels17.Text = "Compte"
				lblLabels18.Text = "Projet"
				lblLabels19.Text = "Date F."
				lblLabels2.Text = "Titre abrégé"
				lblLabels20.Text = "Date D'Achat"
				lblLabels21.Text = "Démarrage Procédure"
				lblLabels22.Text = "Branche débité"
				lblLabels23.Text = "Origine"
				lblLabels24.Text = "Branche"
				lblLabels3.Text = "% amortissement"
				' Two zero-width spaces sit between the words, so the caption reads as Prix
				' Unitaire with invisible characters in between.
				lblLabels4.Text = "Prix " & ChrW(&H200B) & ChrW(&H200B) & "Unitaire"
				lblLabels5.Text = "Numéro"
				lblLabels6.Text = "Préservation"
				lblLabels7.Text = "% amortissement"
				lblLabels8.Text = "Amort. Fonds"
				lblLabels9.Text = "Euro"
				
			' The Italian set is the fallback, so an unknown or empty language code still leaves
			' every label filled.
			Case Else
				Label21.Text = "Cespiti - Inserimento"
				Label24.Text = "Progetto A---->Z"
				Label25.Text = "Digit B.Items"
				Label26.Text = "Elimina Filtri"
				Label6.Text = "Proc.Acquisto"
				
				lblLabels0.Text = "Nr. Fattura"
				lblLabels1.Text = "Data Pn"
				lblLabels10.Text = "Importo"
				lblLabels11.Text = "Quota Amm. Acc."
				lblLabels12.Text = "Quantità"
				lblLabels13.Text = "Valuta"
				lblLabels14.Text = "Descrizione:"
				lblLabels15.Text = "Marca:"
				lblLabels16.Text = "Fornitore"
				lblLabels17.Text = "Conto"
				lblLabels18.Text = "Progetto"
				lblLabels19.Text = "Data Fattura"
				lblLabels2.Text = "Titolo breve"
				lblLabels20.Text = "Data Acquisto"
				lblLabels21.Text = "Inizio Procedura"
				lblLabels22.Text = "Field"
				lblLabels23.Text = "Origine"
				lblLabels24.Text = "Sede"
				lblLabels3.Text = "Quota Amm."
				lblLabels4.Text = "Prezzo Unitario"
				lblLabels5.Text = "Numero PN"
				lblLabels6.Text = "Conservazione"
				lblLabels7.Text = "Quota Amm."
				lblLabels8.Text = "Fondo Amm."
				lblLabels9.Text = "Euro"
		End Select
		
	End Sub
End Class
