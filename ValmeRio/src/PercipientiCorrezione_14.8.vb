' Part of a Windows form that edits the detail lines of one record in percipientidettaglio, keyed
' by Id_percipienti, and keeps a gross/withholding/net summary in step with them. The gross comes
' from an ADODB sum over those detail rows on the shared connection cn, and the net is recomputed
' from that gross and ImpIrpef whenever Totale_Percipienti runs. Key handlers normalise typed
' amounts, and Enter or Tab moves focus along a fixed chain of controls. Picking a project
' validates the dates, reloads the budget items and fills the branch combos. State such as
' C_ProgettoRendiconto, C_SedeCompetenza and C_SedeAmm lives in shared variables that these
' handlers read and overwrite.
Imports ADODB

Partial Friend Class PercipientiCorrezione_14
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Labels whose captions TraduciFormPercipientiCorrezione replaces according to the client
	''' language.
	''' </summary>
	Public WithEvents Label25 As System.Windows.Forms.Label
	Public WithEvents Label24 As System.Windows.Forms.Label
	Public WithEvents Label26 As System.Windows.Forms.Label
	Public WithEvents Label31 As System.Windows.Forms.Label
	Public WithEvents Label14 As System.Windows.Forms.Label
	Public WithEvents Label10 As System.Windows.Forms.Label
	Public WithEvents Label12 As System.Windows.Forms.Label
	Public WithEvents Label13 As System.Windows.Forms.Label
	Public WithEvents Label44 As System.Windows.Forms.Label
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents Label40 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label38 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label37 As System.Windows.Forms.Label
	Public WithEvents Label36 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Label15 As System.Windows.Forms.Label
	Public WithEvents Label11 As System.Windows.Forms.Label

	
	''' <summary>
	''' Brings the amount boxes to valid two-decimal text, reloads the gross from the database and
	''' writes net = gross − withholding into NettoInPercipienti. For example, with a detail sum of
	''' 1000 and ImpIrpef "200,00", the net shows 800,00.
	''' </summary>
	Private Sub Totale_Percipienti()
		
		' The fallback literals use a comma as the decimal separator, so later IsNumeric/CDbl
		' parsing relies on the current culture using that separator.
		If Not IsNumeric(TotaleImponibile.Text) Then
			TotaleImponibile.Text = "0,00"
		End If
		
		If Not IsNumeric(Emolumentolordo.Text) Then
			Emolumentolordo.Text = "0,00"
		End If
		
		If IsNt(Emolumentolordo.Text) Then
			Emolumentolordo.Text = "0,00"
		End If
		
		If IsNt(TotaleImponibile.Text) Then
			TotaleImponibile.Text = "0,00"
		End If
		
		' The loop runs exactly once, for i = 0 only.
		For i = 0 To 0
			If IsNt(ImpIrpef.Text) Then
				ImpIrpef.Text = "0,00"
			End If
		Next 
		
		If IsNumeric(TotaleImponibile.Text) Then
			TotaleImponibile.Text = FormatNumber(TotaleImponibile.Text, 2)
		End If
		
		If IsNumeric(Emolumentolordo.Text) Then
			Emolumentolordo.Text = FormatNumber(Emolumentolordo.Text, 2)
		End If
		
		' rrcd1 is a shared recordset. It is closed at the end so the next caller can Open it
		' again, because ADODB raises an error when Open is called on an already open recordset.
		With rrcd1
			' Cursor type 1 and lock type 2 are adOpenKeyset and adLockPessimistic. Id_percipienti
			' is concatenated straight into the SQL text.
			.Open("Select sum (Eurodepositi) as Totale from percipientidettaglio where idpercipienti = " & Id_percipienti, cn, 1, 2)
			If Not .EOF Then
				' When there are no detail rows, SUM yields one null row, so the text set above is
				' kept rather than overwritten.
				If Not IsNt(.Fields("Totale").Value) Then
					Emolumentolordo.Text = FormatNumber(.Fields("Totale").Value, 2)
				End If
			End If
			.Close()
		End With
		
		
		NettoInPercipienti.Text = FormatNumber(CDbl(Emolumentolordo.Text) - CDbl(ImpIrpef.Text), 2)
		
		
	End Sub

	''' <summary>
	''' Selects all existing text, so typing replaces the amount instead of appending to it.
	''' </summary>
	Private Sub ImpIrpef_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles ImpIrpef.Enter
		With ImpIrpef
			.Select(0, Len(.Text))
		End With
	End Sub

	''' <summary>
	''' Only Enter (13) acts here. Handled suppresses the default keystroke processing, and focus
	''' then moves on to DcRitenuta.
	''' </summary>
	Private Sub ImpIrpef_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles ImpIrpef.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			If IsNumeric(ImpIrpef.Text) Then
				' ImportoConVirgola is a shared variable: it is handed to ControllaVirgola, and
				' its value afterwards is what gets formatted back into the box.
				ImportoConVirgola = ImpIrpef.Text
				Call ControllaVirgola(ImportoConVirgola)
				ImpIrpef.Text = FormatNumber(ImportoConVirgola, 2)
			Else
				ImpIrpef.Text = "0,00"
			End If
			DcRitenuta.Focus()
		End If
		
	End Sub

	
	''' <summary>
	''' Resets the net to 0 and loads the gross from the non-null detail amounts, falling back to
	''' "0,00". It then hands off to Totale_Percipienti, which runs its own sum and recomputes the
	''' net.
	''' </summary>
	Private Sub S_Totaleemolumento()
		NettoInPercipienti.Text = 0
		
		' This is a local recordset, unlike the shared rrcd1 used by Totale_Percipienti.
		Dim rsTotaleP As New ADODB.Recordset 
		
		'Apro e carico la variabile rs con il recordset
		With rsTotaleP
			.Open("SELECT Sum(eurodepositi)" & " AS SommaDiPercentualeProgetto FROM percipientidettaglio where not eurodepositi is null and idpercipienti=" & Id_percipienti, cn, 1, 2)
			
			' The EOF branch and the null branch both end with a gross of "0,00". A SUM with no
			' matching rows normally takes the null branch.
			If Not .EOF Then
				If Not IsNt(.Fields(0).Value) Then
					Emolumentolordo.Text = FormatNumber(.Fields(0).Value, 2)
				Else
					Emolumentolordo.Text = "0,00"
				End If
			Else
				Emolumentolordo.Text = "0,00"
			End If
			.Close()
		End With
		rsTotaleP = Nothing
		Call Totale_Percipienti()
		
	End Sub

	''' <summary>
	''' Clears the entry fields and the shared selection state ready for a new detail line, then
	''' reloads the totals from the database. C_ProgettoRendiconto and C_Contatto are zeroed more
	''' than once, with the same effect as zeroing them once.
	''' </summary>
	Private Sub Azzera()
		
		ArrContoIrpef = 0
		
		ImpIrpef.Text = FormatNumber(0, 2)

		DcRitenuta.Text = ""
		
		Errore_Dati = False
		
		C_ProgettoRendiconto = 0
		
		C_Contatto = 0
		
		C_ProgettoRendiconto = 0
		
		DataCombo1.Text = ""
		
		Combo1.Text = "Debito"
		
		C_Donor = 0
		
		DCBItem.Text = ""
		
		DcProgetto.Text = ""
		
		ComboSede.Text = ""
		
		' The currency id and the DCValute text are reset together, so both show the same default.
		C_Valuta = 1001
		
		DCValute.Text = "Euro"
		
		NettoInPercipienti.Text = "0"
		
		NumeroTransazione.Text = ""
		
		NumeroFattura.Text = ""
		
		C_Contatto = 0
		
		C_ProgettoRendiconto = 0
		
		Id_Percipienti_dettaglio = 0
		
		If Not IsNumeric(TotaleImponibile.Text) Then
			TotaleImponibile.Text = "0,00"
		End If
		
		If Not IsNumeric(Emolumentolordo.Text) Then
			Emolumentolordo.Text = "0,00"
		End If
		
		' Order matters: the detail area is cleared first, S_Totaleemolumento reloads the gross,
		' and Totale_Percipienti runs again after CaricaIrpefTemp so the net is recomputed with
		' whatever ImpIrpef holds at that point.
		Call Azzera_dettaglio()

		Call S_Totaleemolumento()
		
		Call CaricaIrpefTemp()

		Call Totale_Percipienti()

		' From here to the end of the method, a runtime error is skipped and execution continues
		' with the next statement. This covers any failure inside Ridimensiona_dettaglio.
		On Error Resume Next

		On Error Resume Next

		Call Ridimensiona_dettaglio()

	End Sub


	''' <summary>
	''' Option10–12 act as one exclusive group. Unchecking the other two raises their CheckedChanged
	''' handlers, but those see Checked = False and do nothing, so CaricaDcBItem runs once per
	''' selection.
	''' </summary>
	Private Sub Option10_CheckedChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Option10.CheckedChanged
		' eventSender is typed as Object, so .Checked is resolved by late binding at run time.
		If eventSender.Checked Then
			Option11.Checked = False
			Option12.Checked = False
			Call CaricaDcBItem()
		End If
	End Sub

	Private Sub Option11_CheckedChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Option11.CheckedChanged
		If eventSender.Checked Then
			Option10.Checked = False
			Option12.Checked = False
			Call CaricaDcBItem()
		End If
	End Sub

	Private Sub Option12_CheckedChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Option12.CheckedChanged
		If eventSender.Checked Then
			Option10.Checked = False
			Option11.Checked = False
			Call CaricaDcBItem()
		End If
	End Sub

	''' <summary>
	''' Enter or Tab saves the current detail line. Ref_Nr is cut to its first 50 characters before
	''' saving, for example 60 typed characters keep only 1–50.
	''' </summary>
	Private Sub Ref_Nr_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles Ref_Nr.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			
			If Len(Ref_Nr.Text) > 50 Then
				Ref_Nr.Text = Mid(Ref_Nr.Text, 1, 50)
			End If
			
			' Errore is cleared first so that only Salvataggio_dettaglio can set it. The detail
			' area is cleared and prepared for a new line only when the save left it False. Either
			' way focus returns to DCBItem.
			Errore = False
			Salvataggio_dettaglio()
			
			If Not Errore Then
				Azzera_dettaglio()
				Prepara_inserimento()
				DCBItem.Enabled = True
				DCBItem.Focus()
			Else
				DCBItem.Enabled = True
				DCBItem.Focus()
			End If
		End If
	End Sub

	''' <summary>
	''' Applies the same 50-character cut when focus leaves the box without Enter or Tab, such as by
	''' a mouse click.
	''' </summary>
	Private Sub Ref_Nr_Leave(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Ref_Nr.Leave
		
		On Error Resume Next
		
		If Len(Ref_Nr.Text) > 50 Then
			Ref_Nr.Text = Mid(Ref_Nr.Text, 1, 50)
		End If
		
	End Sub

	''' <summary>
	''' Stores the chosen project, checks its dates and then fills the branch combos. A project id
	''' above 10000001 takes its branch from the project, while no project falls back to the
	''' selected contact's branch or Id_SedeGlobale.
	''' </summary>
	Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DcProgetto.SelectionChangeCommitted
		If DcProgetto.SelectedValue Is Nothing Then
			Exit Sub
		End If
		
		C_ProgettoRendiconto = DcProgetto.SelectedValue
		DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)
		
		' From here on, runtime errors are skipped, including CDate failures on date text that
		' cannot be parsed.
		On Error Resume Next
		
		If Not IsNt(C_ProgettoRendiconto) Then
			Dim DataPercipienti_temp, datareport_temp As Date
			DataPercipienti_temp = CDate(DataPercipienti.Text)
			datareport_temp = CDate(DataReport.Text)
			
			
			' A failed date check cancels the selection and sends the user back to
			' DataPercipienti. A failed DataValiditaProgetto check below only warns and lets
			' processing go on.
			If Not ControllaDate(DataPercipienti_temp, datareport_temp, C_ProgettoRendiconto, Sede_Passaggio) Then
				MsgBox(S_WrongDate, MsgBoxStyle.Critical)
				DcProgetto.Text = ""
				DataPercipienti.Focus()
				Exit Sub
			End If
		End If
		
		If Not DataValiditaProgetto(CDate(DataReport.Text), C_ProgettoRendiconto) Then
			MsgBox(S_NonElDate, MsgBoxStyle.Critical)
		End If
		
		Call CaricaDcBItem()
		
		If Not IsNt(C_ProgettoRendiconto) Then
			' Only ids strictly above 10000001 enter this block. A non-empty id at or below that
			' value leaves the branch combos untouched.
			If C_ProgettoRendiconto > 10000001 Then
				' FromOle reads the value as BGR, so &HC0FFFF is a pale yellow. The branches where
				' the user picks the branch use &HFFFFFF, which is white.
				ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
				C_SedeCompetenza = Sede_progetto(C_ProgettoRendiconto)
				' C_SedeAmm is zeroed just before the IsNt test, so the administrative branch is
				' then taken from C_SedeCompetenza whenever IsNt treats zero as empty.
				C_SedeAmm = 0
				If Not IsNt(C_SedeCompetenza) Then
					If IsNt(C_SedeAmm) Then C_SedeAmm = C_SedeCompetenza
					ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
					ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
					If UsaSedeAmm() Then
						ComboSedeAmm.Focus()
					Else
						NrPr.Focus()
					End If
				End If
			End If
		Else
			' This runs only when no project is set and a contact is chosen but no competence
			' branch is known yet. The contact's idsede is used, with Id_SedeGlobale as the
			' fallback.
			If Not IsNt(C_Contatto) And IsNt(C_SedeCompetenza) Then
				With rrcd0
					' This uses the shared rrcd0 recordset, with C_Contatto concatenated into the
					' SQL text. The recordset is closed right after it is read.
					.Open("select idsede from contatti where idcontatto = " & C_Contatto, cn, 1, 2)
					If Not IsNt(.Fields("idsede").Value) Then
						C_SedeCompetenza = rrcd0.Fields("idsede").Value
					Else
						C_SedeCompetenza = Id_SedeGlobale
					End If
					.Close()
				End With
				
				If Not IsNt(C_SedeCompetenza) Then
					If IsNt(C_SedeAmm) Then
						C_SedeAmm = C_SedeCompetenza
					End If
				End If
				
				If Not IsNt(C_SedeCompetenza) Then
					If IsNt(C_SedeAmm) And Not IsNt(C_SedeCompetenza) Then
						C_SedeAmm = C_SedeCompetenza
					End If
					ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
					
					ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
					ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
					
					Call Carica_Valuta()
					
					ComboSede.Enabled = True
					
					ComboSede.Enabled = True
					
					ComboSede.Focus()
				Else
					ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
					
					Call Carica_Valuta()
					
					ComboSede.Enabled = True
					
					ComboSede.Enabled = True
					
					ComboSede.Focus()
				End If
			End If
		End If
	End Sub

	''' <summary>
	''' This is the keyboard path for the same checks as the selection handler. It does nothing
	''' until a project has been stored in C_ProgettoRendiconto.
	''' </summary>
	Private Sub DcProgetto_KeyPress(ByVal eventSender As Object, ByVal e As KeyPressEventArgs) Handles DcProgetto.KeyPress
		
		If IsNt(C_ProgettoRendiconto) Then
			Exit Sub
		End If
		
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			
			e.Handled = True
			
			If Not ControllaDate(CDate(DataPercipienti.Text), CDate(DataReport.Text), C_ProgettoRendiconto, Sede_Passaggio) Then
				MsgBox(S_WrongDate, MsgBoxStyle.Critical)
				DcProgetto.Text = ""
				DataPercipienti.Focus()
				Exit Sub
			End If
			
			If Not DataValiditaProgetto(CDate(DataReport.Text), C_ProgettoRendiconto) Then
				MsgBox(S_NonElDate, MsgBoxStyle.Critical)
			End If
			
			Call CaricaDcBItem()

			Call Carica_Valuta()
			
			' The branch rule differs from the selection handler: only an id exactly equal to
			' 10000001 leaves ComboSede white and editable. Any other id tints it, disables it and
			' moves focus to NrPr.
			If C_ProgettoRendiconto = 10000001 Then
				ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
				ComboSede.Enabled = True
				ComboSede.Focus()
			Else
				ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
				ComboSede.Enabled = False
				NrPr.Focus()
			End If
		End If
		
	End Sub

	''' <summary>
	''' Selects the whole amount for overwriting and makes sure DCBItem is enabled before focus can
	''' move there.
	''' </summary>
	Private Sub TotaleImponibile_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles TotaleImponibile.Enter
		On Error Resume Next
		
		With TotaleImponibile
			.Select(0, Len(.Text))
		End With
		
		DCBItem.Enabled = True
		
	End Sub

	''' <summary>
	''' This mirrors the ImpIrpef key handler, but it also accepts Tab and moves focus to DCBItem
	''' instead of DcRitenuta.
	''' </summary>
	Private Sub TotaleImponibile_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles TotaleImponibile.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			If IsNumeric(TotaleImponibile.Text) Then
				' The amount passes through the shared ImportoConVirgola and ControllaVirgola
				' before being formatted to two decimals. Non-numeric text becomes "0,00".
				ImportoConVirgola = TotaleImponibile.Text
				Call ControllaVirgola(ImportoConVirgola)
				TotaleImponibile.Text = FormatNumber(ImportoConVirgola, 2)
			Else
				TotaleImponibile.Text = "0,00"
			End If
			DCBItem.Enabled = True
			DCBItem.Enabled = True
			DCBItem.Focus()
		End If
		
	End Sub

	Private Sub DataGrid1_KeyUp(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles DataGrid1.KeyUp
		
		' Errors are skipped for the whole handler, so a failing height assignment does not raise
		' from the key event.
		On Error Resume Next
		
		If DataGrid1 Is Nothing Then
			Exit Sub
		End If
		
		' F12 puts the height of the rows shown, and of rows created later, back to 19.
		If eventArgs.KeyCode = Keys.F12 Then
			DataGrid1.RowTemplate.Height = 19
			For Each r As DataGridViewRow In DataGrid1.Rows
				r.Height = 19
			Next
		Else

		End If
		
	End Sub

	''' <summary>
	''' Sets the label captions for Id_LinguaClient. EN, ES, PO and FR each have their own set of
	''' captions, and any other value falls to Case Else, which sets the Italian captions.
	''' </summary>
	Private Sub TraduciFormPercipientiCorrezione()
		
		' Errors are skipped, so if one caption assignment fails, the remaining labels are still
		' set.
		On Error Resume Next
		
		Select Case Id_LinguaClient
			
			Case "EN"
				
				Label1.Text = "Deb/Creditor"
				
				Label10.Text = "Amount"
				
				Label11.Text = "Date Document"
				
				Label12.Text = "Description"
				
				Label13.Text = "Ref. Nr."
				
				Label14.Text = "Tax rate"
				
				Label15.Text = "Total Taxable"
				
				Label16.Text = "Pr.Nt."
				
				Label2.Text = "Budget Item"
				
				Label24.Text = "Project A ----> Z"
				
				Label25.Text = "Digits - B.Items"
				
				Label26.Text = "Clear filters"
				
				Label28.Text = "Net to Pay"
				
				Label3.Text = "Debit or Credit"
				
				Label31.Text = "VAT"
				
				Label35.Text = "Transaction Nr."
				
				Label36.Text = "Edit Withholded"
				
				Label37.Text = "Report Date"
				
				Label38.Text = "Project"
				
				Label4.Text = "Record Date"
				
				Label40.Text = "Withholding Tax"
				
				Label44.Text = "Total Taxable"
				
				Label5.Text = "Branch"
				
				Label6.Text = "Field"
				
				Label7.Text = "Currency"
				
				Label8.Text = "Doc. Number"
				
				Label9.Text = "Budget Item"
				
			Case "ES"
				
				Label1.Text = "Deb/Acreedor"
				
				Label10.Text = "Importe"
				
				Label11.Text = "Fecha del documento"
				
				Label12.Text = "Descripción"
				
				Label13.Text = "Ref. Nº."
				
				Label14.Text = "Tarifa impuestos renta personal"
				
				Label15.Text = "Total imponible"
				
				Label16.Text = "Pr.Nt."
				
				Label2.Text = "Itens de orçamento"
				
				Label24.Text = "Proyecto A ----> Z"
				
				Label25.Text = "Dígitos - B.Itens"
				
				Label26.Text = "Limpiar Filtros"
				
				Label28.Text = "Net pagar"
				
				Label3.Text = "Débito o Crédito"
				
				Label31.Text = "IVA"
				
				Label35.Text = "Transacción Número"
				
				Label36.Text = "Enmendar Perceptor"
				
				Label37.Text = "Informe Fecha"
				
				Label38.Text = "Proyecto"
				
				Label4.Text = "Fecha de Registro"
				
				Label40.Text = "Retención de impuestos"
				
				Label44.Text = "Imp total."
				
				Label5.Text = "Rama Principal"
				
				Label6.Text = "Rama Adm."
				
				Label7.Text = "Moneda"
				
				Label8.Text = "Doc. Número"
				
				Label9.Text = "Itens de orçamento"
				
			Case "PO"
				
				Label1.Text = "Cre/Devedores"
				
				Label10.Text = "Valor"
				
				Label11.Text = "Data do documento"
				
				Label12.Text = "Descrição"
				
				Label13.Text = "Ref. Nº"
				
				Label14.Text = "Taxa de IRS"
				
				Label15.Text = "Total Tributável"
				
				Label16.Text = "Pr.Nt."
				
				Label2.Text = "Artículos presupuestarios"
				
				Label24.Text = "Projeto A ----> Z"
				
				Label25.Text = "Dígitos - B.Artículos"
				
				Label26.Text = "Limpar filtros"
				
				Label28.Text = "Pagamento Líquido"
				
				Label3.Text = "Dívida ou Reversão"
				
				Label31.Text = "IVA"
				
				Label35.Text = "Transações Número"
				
				Label36.Text = "Correção Percipientes"
				
				Label37.Text = "Data do relatório"
				
				Label38.Text = "Projeto"
				
				Label4.Text = "Data de Entrada"
				
				Label40.Text = "Retido na Fonte"
				
				Label44.Text = "Total de Imp."
				
				Label5.Text = "Filial Comp."
				
				Label6.Text = "Filial debitado"
				
				Label7.Text = "Moeda"
				
				Label8.Text = "Número Doc."
				
				Label9.Text = "Artículos presupuestarios"
				
			Case "FR"
				
				Label1.Text = "Déb/Créancier"
				
				Label10.Text = "Montant"
				
				Label11.Text = "Date de document"
				
				Label12.Text = "Description"
				
				Label13.Text = "Réf. N°"
				
				Label14.Text = "Taux d'impôt sur le revenu des particuliers"
				
				Label15.Text = "Total taxable"
				
				Label16.Text = "Pr.Nt."
				
				Label2.Text = "Postes budgétaires"
				
				Label24.Text = "Projet A ----> Z"
				
				Label25.Text = "Chiffres - B.Items"
				
				Label26.Text = "Effacer les filtres"
				
				Label28.Text = "Bulletin paie net"
				
				Label3.Text = "Dette ou Reversal"
				
				Label31.Text = "T.V.A."
				
				Label35.Text = "Transactions Nombre"
				
				Label36.Text = "Correction Percepteurs"
				
				Label37.Text = "Date du rapport"
				
				Label38.Text = "Projet"
				
				Label4.Text = "Date d'inscription"
				
				Label40.Text = "Retenue à la source"
				
				Label44.Text = "Total Imp."
				
				Label5.Text = "Branche Compétence"
				
				Label6.Text = "Branche Adm"
				
				Label7.Text = "Devise"
				
				Label8.Text = "Nombre Doc."
				
				Label9.Text = "Postes budgétaires"
				
			' Case Else handles every language code not matched above, including an unset one.
			Case Else
				
				Label1.Text = "Fornitore"
				
				Label10.Text = "Importo"
				
				Label11.Text = "Data Documento"
				
				Label12.Text = "Descrizione"
				
				Label13.Text = "Ref. Nr."
				
				Label14.Text = "Aliquota Irpef"
				
				Label15.Text = "Totale  Imponibile"
				
				Label16.Text = "PR. Nt."
				
				Label2.Text = "Budget Item"
				
				Label24.Text = "Progetto A---->Z"
				
				Label25.Text = "Digit B.Items"
				
				Label26.Text = "Elimina Filtri"
				
				Label28.Text = "Netto da Pagare"
				
				Label3.Text = "Debito o Storno"
				
				Label31.Text = "I.v.a."
				
				Label35.Text = "Numero transazione"
				
				Label36.Text = "Correzione  Percipienti"
				
				Label37.Text = "Data report"
				
				Label38.Text = "Progetto"
				
				Label4.Text = "Data Registrazione"
				
				Label40.Text = "Ritenuta Fiscale"
				
				Label44.Text = "Totale Imp."
				
				Label5.Text = "Sede Competenza"
				
				Label6.Text = "Sede Amministrativa"
				
				Label7.Text = "Valuta"
				
				Label8.Text = "Numero Doc."
				
				Label9.Text = "Budget Item"
				
		End Select
	End Sub
End Class
