Option Strict Off
Option Explicit On
Imports System
Partial Friend Class I_PD
	Inherits System.Windows.Forms.Form
	' Set False, beside BPLErrore_Dati, when a payslip date is wrong.
	Dim ImportoOk As Boolean
	
	''' <summary>
	''' Both bank combos get the same account list: cash groups in mastro 3 and group D.03.I in
	''' mastro 2, without report codes ending in .0 or .00.
	''' </summary>
	Private Sub AVCCarica_Conti()
		
		'UPGRADE_WARNING: Couldn't resolve default property of object sql. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		Stringa = " and not (conti.ContoReport like '%.0')  and not (conti.ContoReport like '%.00')"
		
		sql = "select "
		sql = sql & vbCrLf & " conti.IdConto, "
		sql = sql & vbCrLf & "  NomeConto + ' ' +  contoreport as NomeConto"
		sql = sql & vbCrLf & " FROM conti "
		
		sql = sql & vbCrLf & " WHERE     "
		' The outer parentheses hold the whole OR, so the contoreport exclusions in Stringa,
		' appended after them, apply to both branches; inside, each AND binds before the OR.
		sql = sql & vbCrLf & " ((IdGruppi LIKE N'C.IV.%.1') AND (IDMastro = 3)"
		sql = sql & vbCrLf & "  OR (IdGruppi = N'D.03.I') AND (IDMastro = 2))"
		
		
		'è solo un incasso, devono prendere i conti dove vanno effettivamente i soldi: conti gruppocoge = c.iv 1.xxx e mastro=1
		'UPGRADE_WARNING: Couldn't resolve default property of object sql. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
		sql = sql & Stringa
		
		sql = sql & vbCrLf & " ORDER BY   NomeConto + ' ' +  contoreport "
		
		
		CaricaCB(AVCDCBanca1, sql, "NomeConto", "idconto")

			CaricaCB(ACVDcBanca2, sql, "NomeConto", "idconto")
		
		' From here an error while restoring a previous choice is skipped, so the combo text stays
		' unchanged.
		On Error Resume Next
		
		If IsNt(PD_Conto) = False Then
			'UPGRADE_ISSUE: Control AVCDCBanca1 non supportato dalla funzione Upgrade Wizard. Fare clic qui per altre informazioni: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="1DC38343-973B-45CF-9BD4-E1356C304CFE"'
			'UPGRADE_ISSUE: Control AVCDCBanca1 non supportato dalle proprietà dinamiche. Fare clic qui per altre informazioni: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="1DC38343-973B-45CF-9BD4-E1356C304CFE"'
			AVCDCBanca1.Text = CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", CStr(PD_Conto))
		End If
		If IsNt(PD_ContoCp) = False Then
			
			'UPGRADE_ISSUE: Control ACVDcBanca2 non supportato dalle proprietà dinamiche. Fare clic qui per altre informazioni: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="1DC38343-973B-45CF-9BD4-E1356C304CFE"'
			ACVDcBanca2.Text = CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", CStr(PD_ContoCp))
			
		End If
		
	End Sub
	
	
	''' <summary>
	''' Loads mastro 4 accounts of the current project plus those of project 10000001. With no
	''' project, the list is left as it was.
	''' </summary>
	Private Sub AVCCarica_Conti_C()
		
		'Lista progetto e titolo del contoprogetto=pd_prog se pd_prog diverso da vuoto
		
		If IsNt(PD_ProgR) = True Then Exit Sub
		
		TblInput = "select "
		TblInput = TblInput & vbCrLf & " IdConto, "
		TblInput = TblInput & vbCrLf & " contoreport + ' ' + NomeConto  as NomeConto"
		TblInput = TblInput & vbCrLf & " FROM conti "
		' The inner join drops accounts with no matching gruppicoge row.
		TblInput = TblInput & vbCrLf & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
		TblInput = TblInput & vbCrLf & " WHERE  "
		TblInput = TblInput & vbCrLf & " (conti.idprogetto = " & PD_ProgR & " Or conti.idprogetto = 10000001)"

		TblInput = TblInput & vbCrLf & " And (conti.idmastro=4)"
		
		TblInput = TblInput & vbCrLf & " ORDER BY   contoreport + ' ' + NomeConto"

		
		CaricaCB(ACVDcSpese, TblInput, "NomeConto", "idconto")
		
		'UPGRADE_WARNING: On Error Resume Next has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="9B7D5ADD-D8FE-4819-A37E-2EB4984A8EDA"'
		On Error Resume Next
		
		If IsNt(PD_ContoSpese) = False Then
			'UPGRADE_ISSUE: Control ACVDcSpese non supportato dalle proprietà dinamiche. Fare clic qui per altre informazioni: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="1DC38343-973B-45CF-9BD4-E1356C304CFE"'
			ACVDcSpese.Text = CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", CStr(PD_ContoSpese))
		End If
	End Sub
	
	''' <summary>
	''' Expense accounts of the generic project 10000001, plus those of the current project when it
	''' is a different one.
	''' </summary>
	Private Sub AVCCarica_Conti_C_spese()
		
		sql = "select "
		sql = sql & vbCrLf & " IdConto, "
		sql = sql & vbCrLf & "  NomeConto + ' ' +  contoreport as NomeConto,"
		sql = sql & vbCrLf & " IdProgetto,"
		sql = sql & vbCrLf & " IdGruppoCoge,"
		sql = sql & vbCrLf & " conti.IDTipoConto, "
		sql = sql & vbCrLf & " conti.idmastro,  "
		sql = sql & vbCrLf & " gruppicoge.budgetitem"
		sql = sql & vbCrLf & " FROM conti "
		sql = sql & vbCrLf & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
		
		
		sql = sql & vbCrLf & " WHERE  "
		' The lowercased company name is matched as a prefix, so the test ignores case; this picks
		' which first group of conditions opens the WHERE clause.
		If LCase(ApriDbSede.Nome_Azienda) Like "emergency*" = False Then
			
			' This parenthesis stays open through the contoreport and idmastro filters and is
			' closed at the line with "not conti.idmastro>4)".
			sql = sql & vbCrLf & " (conti.idmastro = 4"
		Else
			sql = sql & vbCrLf & " (gruppicoge.budgetitem like '050.030%'"
			
		End If
		
		sql = sql & vbCrLf & " and conti.idprogetto = 10000001"
		
		'è un progetto generico.
		
		sql = sql & vbCrLf & " and not conti.contoreport like '%.0'"
		' This excludes mastri above 4 and closes the first group.
		sql = sql & vbCrLf & " and  not conti.idmastro>4)"
		
		'aggiungo i conti del progetto solo se è piu grande di 10000001, altrimenti lo metto due volte
		If IsNt(PD_ProgR) = False And PD_ProgR > 10000001 Then
			' OR joins two separately bracketed groups, so the project's own accounts repeat the
			' contoreport and idmastro filters instead of inheriting them.
			sql = sql & vbCrLf & " or "
			sql = sql & vbCrLf & " (conti.idprogetto = " & PD_ProgR
			sql = sql & vbCrLf & " and not conti.contoreport like '%.0'"
			sql = sql & vbCrLf & " and  not conti.idmastro>4)"
		End If
		
		sql = sql & vbCrLf & " ORDER BY   NomeConto + ' ' +  contoreport "
		
		CaricaCB(ACVDcSpese, sql, "NomeConto", "idconto")
		
		
		'UPGRADE_WARNING: On Error Resume Next has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="9B7D5ADD-D8FE-4819-A37E-2EB4984A8EDA"'
		On Error Resume Next
		
		If IsNt(PD_ContoSpese) = False Then
			'UPGRADE_ISSUE: Control ACVDcSpese non supportato dalle proprietà dinamiche. Fare clic qui per altre informazioni: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="1DC38343-973B-45CF-9BD4-E1356C304CFE"'
			ACVDcSpese.Text = CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", CStr(PD_ContoSpese))
		End If
	End Sub
	
	''' <summary>
	''' Clears the account and contact ids and the entry fields. Amounts are written with a comma
	''' decimal separator.
	''' </summary>
	Private Sub AVCAzzera()
		PD_ValCr = 0
		PD_Conto = 0
		PD_ContoD = 0
		PD_ContoCp = 0
		PD_ContoSpese = 0
		PD_Contatto = 0
		N_Badge = ""
		ACVIddate.Text = ""
		ACVGrossbirr.Text = "0,00"
		AVCAmountInEuro.Text = "0,00"
		ACVBankcharges.Text = "0,00"
		ACVNumerotransazione_C.Text = ""
		ACVNumerotransazione_S.Text = ""
		ACVBankcharges.Text = "0,00"
		ACVCommand1.Enabled = False
		ACVDcSpese.Text = "Seleziona"
		
		' Net equals the euro amount minus bank charges. Both were just set to zero, so this shows
		' 0 with two decimals.
		ACVNettoCambiato.Text = FormatNumber(CDbl(AVCAmountInEuro.Text) + 0 - (CDbl(ACVBankcharges.Text) + 0), 2)
		
	End Sub
	
	Private Sub BPLCombo1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPLCombo1.SelectedIndexChanged
		BPLTotale_busta()
		BPLDatabusta.Focus()
	End Sub
	
	''' <summary>
	''' Handled stops Enter (13) and Tab (9) from reaching the combo. The envelope total is
	''' recomputed before focus moves to the date.
	''' </summary>
	Private Sub BPLCombo1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPLCombo1.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			
			BPLTotale_busta()
			
			BPLDatabusta.Focus()
		End If
	End Sub
	
	
	''' <summary>
	''' With no selection, PD_ContoCp keeps its previous value.
	''' </summary>
	Private Sub BPLDCBitem_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BPLDCBItem.SelectionChangeCommitted
		If BPLDCBItem.SelectedValue Is Nothing Then Return
		
		'UPGRADE_ISSUE: Control BPLDCBitem non supportato dalle proprietà dinamiche. Fare clic qui per altre informazioni: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="1DC38343-973B-45CF-9BD4-E1356C304CFE"'
		PD_ContoCp = Me.BPLDCBItem.SelectedValue()
		
		'UPGRADE_ISSUE: Control BPLDCBitem non supportato dalle proprietà dinamiche. Fare clic qui per altre informazioni: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="1DC38343-973B-45CF-9BD4-E1356C304CFE"'
		BPLDCBItem.Text = BPLDCBItem.GetItemText(BPLDCBItem.SelectedItem)
		
		
		' The text is reloaded from the database in the same "name report-code" form the lists
		' use.
		If IsNt(PD_ContoCp) = False Then
			'UPGRADE_ISSUE: Control BPLDCBitem non supportato dalle proprietà dinamiche. Fare clic qui per altre informazioni: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="1DC38343-973B-45CF-9BD4-E1356C304CFE"'
			BPLDCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoCp)
			
			BPLCaricaParametri()
			
			' The remaining budget is shown only after BPLCaricaParametri has run for the chosen
			' account.
			BPLSaldo1.Text = FormatNumber(Speso_budget(0, PD_ContoCp, PD_ProgR, 0, 0), 2)
			
		End If
		' V_vellalor decides whether the description field is enabled and comes next, or focus
		' goes to BLNrRes.
		If V_vellalor = True Then
			BPLCampoDes.Enabled = True
			BPLCampoDes.Focus()
		Else
			BLNrRes.Focus()
		End If
	End Sub
	
	''' <summary>
	''' The list is reloaded on every entry. The current account is shown and all its text selected,
	''' so typing replaces it.
	''' </summary>
	Private Sub BPLDCBitem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPLDCBItem.Enter
		
		
		' With no budget item chosen, any previously chosen expense account is cleared too.
		If IsNt(PD_ContoCp) = True Then
			PD_ContoSpese = 0
			
		End If
		
		BPLCaricaDcBitem()
		
		'UPGRADE_ISSUE: Control BPLDCBitem non supportato dalle proprietà dinamiche. Fare clic qui per altre informazioni: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="1DC38343-973B-45CF-9BD4-E1356C304CFE"'
		BPLDCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoCp)
		
		'UPGRADE_ISSUE: Control BPLDCBitem non supportato dalle proprietà dinamiche. Fare clic qui per altre informazioni: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="1DC38343-973B-45CF-9BD4-E1356C304CFE"'
		Call BPLDCBItem.Select(0, Len(BPLDCBItem.Text))
	End Sub
	
	''' <summary>
	''' Enter or Tab moves on only once an account is set. This path always enables the description
	''' field, without the V_vellalor check.
	''' </summary>
	Private Sub BPLDCBitem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles BPLDCBItem.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True
			If IsNt(PD_ContoCp) = False Then
				'UPGRADE_ISSUE: Control BPLDCBitem non supportato dalle proprietà dinamiche. Fare clic qui per altre informazioni: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="1DC38343-973B-45CF-9BD4-E1356C304CFE"'
				BPLDCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoCp)
				BPLCaricaParametri()
				
				BPLSaldo1.Text = FormatNumber(Speso_budget(0, PD_ContoCp, PD_ProgR, 0, 0), 2)
				
				BPLCampoDes.Enabled = True
				BPLCampoDes.Focus()
			End If
		End If
	End Sub
	
	
	Private Sub BPLDcProgetto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPLDCProgetto.Leave
		
		'UPGRADE_WARNING: On Error Resume Next has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="9B7D5ADD-D8FE-4819-A37E-2EB4984A8EDA"'
		On Error Resume Next
		' Without a project, focus is sent back to the project combo, so the field is left only
		' once a project is chosen.
		If IsNt(PD_ProgR) = True Then
			'UPGRADE_ISSUE: Control BPLDCProgetto non supportato dalle proprietà dinamiche. Fare clic qui per altre informazioni: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="1DC38343-973B-45CF-9BD4-E1356C304CFE"'
			Me.BPLDCProgetto.Focus()
		Else
			If IsNt(PD_ProgR) = True Then Exit Sub
			BPLCaricaDcBitem()
			
			' Both date checks set ImportoOk False and BPLErrore_Dati True and leave before the
			' offices are assigned.
			If Not IsDate(BPLDatabusta.Text) Or IsNt(BPLDatabusta.Text) Then
				MsgBox(S_WrongDate)
				BPLDatabusta.Focus()
				ImportoOk = False
				BPLErrore_Dati = True
				
				Me.Cursor = System.Windows.Forms.Cursors.Default
				
				Exit Sub
			End If
			
			
			If Not IsDate(BPLDataReport.Text) Or IsNt(BPLDataReport.Text) Then
				MsgBox(S_WrongDate)
				BPLDataReport.Focus()
				ImportoOk = False
				BPLErrore_Dati = True
				
				Me.Cursor = System.Windows.Forms.Cursors.Default
				
				Exit Sub
			End If
			
			' An invalid project date for the report only warns; the handler carries on.
			If DataValiditaProgetto(CDate(BPLDataReport.Text), PD_ProgR) = False Then MsgBox(S_NonElDate, MsgBoxStyle.Critical)
			
			' The envelope date is passed as both arguments. Unlike the check above, a failure
			' here stops the handler and returns focus to the date.
			If ControllaDate(CDate(BPLDatabusta.Text), CDate(BPLDatabusta.Text), PD_ProgR, 0) = False Then
				MsgBox(S_WrongDate, MsgBoxStyle.Critical)
				BPLDatabusta.Focus()
				Exit Sub
			End If
			
			'UPGRADE_ISSUE: Control BPLDCSede non supportato dalle proprietà dinamiche. Fare clic qui per altre informazioni: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="1DC38343-973B-45CF-9BD4-E1356C304CFE"'
			BPLDCSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFC0C0)
			
			' Without an operating office, the global office is the fallback before any
			' project-specific override.
			If IsNt(PD_SedeCom) = True Then PD_SedeCom = Id_SedeGlobale
			
			' le sedi vengono definite sempre qua!
			
			If PD_ProgR > 10000001 Then
				PD_SedeCom = Sede_progetto(PD_ProgR)
				
				
				If IsNt(PD_SedeAmm) = True Then PD_SedeAmm = Id_SedeGlobale
				If PD_SedeCom > 1 And PD_SedeAmm = 1 Then PD_SedeAmm = PD_SedeCom
			End If
			
			'UPGRADE_ISSUE: Control BPLDCSede non supportato dalle proprietà dinamiche. Fare clic qui per altre informazioni: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="1DC38343-973B-45CF-9BD4-E1356C304CFE"'
			BPLDCSede.Text = CaricaValore("elencosedi", "città", "idsede", CStr(PD_SedeCom))
			'UPGRADE_ISSUE: Control BPLDCSedeAmm non supportato dalle proprietà dinamiche. Fare clic qui per altre informazioni: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="1DC38343-973B-45CF-9BD4-E1356C304CFE"'
			BPLDCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", CStr(PD_SedeAmm))
			
			
			BPLControlliPersonalizzati()
			
		End If
		
		
		
	End Sub
	
	
	
	''' <summary>
	''' Focus moves to the advance only once a budget item is chosen; otherwise it stays here.
	''' </summary>
	Private Sub BPLDCBanca_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BPLDcBanca.SelectionChangeCommitted
		If BPLDcBanca.SelectedValue Is Nothing Then Return
		
		'UPGRADE_ISSUE: Control BPLDcBanca non supportato dalle proprietà dinamiche. Fare clic qui per altre informazioni: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="1DC38343-973B-45CF-9BD4-E1356C304CFE"'
		PD_ContoBanca = Me.BPLDcBanca.SelectedValue()
		
		'UPGRADE_ISSUE: Control BPLDcBanca non supportato dalle proprietà dinamiche. Fare clic qui per altre informazioni: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="1DC38343-973B-45CF-9BD4-E1356C304CFE"'
		BPLDcBanca.Text = BPLDcBanca.GetItemText(BPLDcBanca.SelectedItem)
		
		If IsNt(PD_ContoCp) = True Then Exit Sub
		
		
		
		BPLAdvance.Focus()
	End Sub
	
	''' <summary>
	''' The bank list is reloaded on every entry, and an empty account id becomes 0 before the
	''' lookup.
	''' </summary>
	Private Sub BPLDCBanca_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPLDcBanca.Enter
		
		BPLCaricaDcBanca()
		
		If IsNt(PD_ContoBanca) = True Then
			PD_ContoBanca = 0
		End If
		
		'UPGRADE_ISSUE: Control BPLDcBanca non supportato dalle proprietà dinamiche. Fare clic qui per altre informazioni: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="1DC38343-973B-45CF-9BD4-E1356C304CFE"'
		BPLDcBanca.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoBanca)
		'UPGRADE_ISSUE: Control BPLDcBanca non supportato dalle proprietà dinamiche. Fare clic qui per altre informazioni: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="1DC38343-973B-45CF-9BD4-E1356C304CFE"'
		Call BPLDcBanca.Select(0, Len(BPLDcBanca.Text))
	End Sub
	
	''' <summary>
	''' Enter or Tab goes to BPLAcconti, while a mouse selection goes to BPLAdvance.
	''' </summary>
	Private Sub BPLDCBanca_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles BPLDcBanca.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True
			If IsNt(PD_ContoBanca) = False Then
				BPLAcconti.Focus()
			End If
		End If
	End Sub
	
	
	''' <summary>
	''' When F_AnticipiEspatriati is empty, the advance is forced to 0,00 and skipped.
	''' </summary>
	Private Sub BPLAdvance_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPLAdvance.Enter
		If IsNt(F_AnticipiEspatriati) = True Then
			
			BPLAdvance.Text = "0,00"
			BPLLoan.Focus()
		Else
			
			'UPGRADE_ISSUE: Control BPLAdvance non supportato dalle proprietà dinamiche. Fare clic qui per altre informazioni: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="1DC38343-973B-45CF-9BD4-E1356C304CFE"'
			Call BPLAdvance.Select(0, Len(BPLAdvance.Text))
		End If
	End Sub
	
	''' <summary>
	''' Text that is not numeric becomes 0, so "abc" shows as 0,00 and focus still moves to the loan
	''' field.
	''' </summary>
	Private Sub BPLAdvance_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPLAdvance.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			If IsNumeric(BPLAdvance.Text) = True Then
				ImportoConVirgola = BPLAdvance.Text
				ControllaVirgola(ImportoConVirgola)
				BPLAdvance.Text = FormatNumber(ImportoConVirgola, 2)
			Else
				BPLAdvance.Text = FormatNumber(0, 2)
			End If
			BPLLoan.Focus()
		End If
	End Sub
	
	''' <summary>
	''' With no selection, the current project is kept.
	''' </summary>
	Private Sub BPLDcProgetto_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BPLDCProgetto.SelectionChangeCommitted
		If BPLDCProgetto.SelectedValue Is Nothing Then Return
		
		'UPGRADE_ISSUE: Control BPLDCProgetto non supportato dalle proprietà dinamiche. Fare clic qui per altre informazioni: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="1DC38343-973B-45CF-9BD4-E1356C304CFE"'
		PD_ProgR = Me.BPLDCProgetto.SelectedValue()
		
		'UPGRADE_ISSUE: Control BPLDCProgetto non supportato dalle proprietà dinamiche. Fare clic qui per altre informazioni: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="1DC38343-973B-45CF-9BD4-E1356C304CFE"'
		BPLDCProgetto.Text = BPLDCProgetto.GetItemText(BPLDCProgetto.SelectedItem)
		
		' Cleared on every project change.
		BPLC_Personalizza = False
		
		If IsDate(BPLDataReport.Text) AndAlso DataValiditaProgetto(CDate(BPLDataReport.Text), PD_ProgR) = False Then MsgBox(S_NonElDate, MsgBoxStyle.Critical)
		
		' The date warning above runs before this empty-project exit.
		If IsNt(PD_ProgR) = True Then Exit Sub
		
		
		BPLCaricaDcBitem()
		
		BPLDCSede.Enabled = True
		BPLDCSede.Focus()
	End Sub
	
	''' <summary>
	''' A DBNull project becomes 0 so the title lookup receives a number.
	''' </summary>
	Private Sub BPLDcProgetto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPLDCProgetto.Enter
		If IsDBNull(PD_ProgR) = True Then
			PD_ProgR = 0
		End If
		
		'UPGRADE_ISSUE: Control BPLDCProgetto non supportato dalle proprietà dinamiche. Fare clic qui per altre informazioni: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="1DC38343-973B-45CF-9BD4-E1356C304CFE"'
		BPLDCProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
		'UPGRADE_ISSUE: Control BPLDCProgetto non supportato dalle proprietà dinamiche. Fare clic qui per altre informazioni: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="1DC38343-973B-45CF-9BD4-E1356C304CFE"'
		Call BPLDCProgetto.Select(0, Len(BPLDCProgetto.Text))
	End Sub
	
	Private Sub BPLDcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles BPLDCProgetto.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True
			If IsNt(PD_ProgR) = False Then
				If DataValiditaProgetto(CDate(BPLDataReport.Text), PD_ProgR) = False Then MsgBox(S_NonElDate, MsgBoxStyle.Critical)
				
				BPLCaricaDcBitem()
				
				BPLDCSede.Enabled = True
				BPLDCSede.Focus()
			End If
		End If
	End Sub
	
	
	Private Sub BPLDcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles BPLDCProgetto.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		' Modifier keys live above the low 16 bits of KeyData, so 0 means no Shift, Ctrl or Alt.
		' Shift+F8 is &H10077, which gives 1 and is ignored.
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		If KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then
			
			'UPGRADE_WARNING: Couldn't resolve default property of object sql. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			sql = "Select id,titolobreve FROM progetti"
			sql = sql & vbCrLf & " where "
			
			'UPGRADE_ISSUE: Control BPLDCProgetto non supportato dalle proprietà dinamiche. Fare clic qui per altre informazioni: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="1DC38343-973B-45CF-9BD4-E1356C304CFE"'
			sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(BPLDCProgetto.Text) & "%' "
			
			' A NULL in Chiuso counts as open, so such projects stay in the F8 search results.
			sql = sql & vbCrLf & " AND (Chiuso=0 or Chiuso IS NULL) order by titolobreve"
			
			'UPGRADE_ISSUE: Control BPLDCProgetto non supportato dalle proprietà dinamiche. Fare clic qui per altre informazioni: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="1DC38343-973B-45CF-9BD4-E1356C304CFE"'
			Call CaricaCB(BPLDCProgetto, sql, "TitoloBreve", "id")
			
			'UPGRADE_WARNING: On Error Resume Next has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="9B7D5ADD-D8FE-4819-A37E-2EB4984A8EDA"'
			On Error Resume Next
			
			'UPGRADE_ISSUE: Control BPLDCProgetto non supportato dalle proprietà dinamiche. Fare clic qui per altre informazioni: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="1DC38343-973B-45CF-9BD4-E1356C304CFE"'
			BPLDCProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
			
			'UPGRADE_ISSUE: Control BPLDCProgetto non supportato dalle proprietà dinamiche. Fare clic qui per altre informazioni: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="1DC38343-973B-45CF-9BD4-E1356C304CFE"'
			BPLDCProgetto.Select(0, Len(BPLDCProgetto.Text))
			
		End If
		' F9 lists every project, including closed ones, with no title filter.
		If KeyCode = System.Windows.Forms.Keys.F9 And Shift = 0 Then
			
			'UPGRADE_WARNING: Couldn't resolve default property of object sql. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'
			sql = "Select id,titolobreve FROM progetti"
			
			sql = sql & vbCrLf & "  order by titolobreve"
			
			'UPGRADE_ISSUE: Control BPLDCProgetto non supportato dalle proprietà dinamiche. Fare clic qui per altre informazioni: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="1DC38343-973B-45CF-9BD4-E1356C304CFE"'
			Call CaricaCB(BPLDCProgetto, sql, "TitoloBreve", "id")
			
			'UPGRADE_WARNING: On Error Resume Next has a new behavior. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="9B7D5ADD-D8FE-4819-A37E-2EB4984A8EDA"'
			On Error Resume Next
			
			'UPGRADE_ISSUE: Control BPLDCProgetto non supportato dalle proprietà dinamiche. Fare clic qui per altre informazioni: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="1DC38343-973B-45CF-9BD4-E1356C304CFE"'
			BPLDCProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
			
			'UPGRADE_ISSUE: Control BPLDCProgetto non supportato dalle proprietà dinamiche. Fare clic qui per altre informazioni: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="1DC38343-973B-45CF-9BD4-E1356C304CFE"'
			Call BPLDCProgetto.Select(0, Len(BPLDCProgetto.Text))
			
		End If
		' Delete clears the project and both offices. The administrative office falls back to the
		' global office only when that id is above 1, otherwise it stays 0.
		If KeyCode = System.Windows.Forms.Keys.Delete Then
			
			PD_ProgR = System.Math.Round(0, 0)
			'UPGRADE_ISSUE: Control BPLDCProgetto non supportato dalle proprietà dinamiche. Fare clic qui per altre informazioni: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="1DC38343-973B-45CF-9BD4-E1356C304CFE"'
			BPLDCProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
			PD_SedeCom = System.Math.Round(0, 0)
			
			PD_SedeAmm = System.Math.Round(0, 0)
			If Id_SedeGlobale > 1 Then PD_SedeAmm = Id_SedeGlobale
		End If
	End Sub
	
	''' <summary>
	''' With no selection, the operating office is kept.
	''' </summary>
	Private Sub BPLDCSede_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BPLDCSede.SelectionChangeCommitted
		If BPLDCSede.SelectedValue Is Nothing Then Return
		
		'UPGRADE_ISSUE: Control BPLDCSede non supportato dalle proprietà dinamiche. Fare clic qui per altre informazioni: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="1DC38343-973B-45CF-9BD4-E1356C304CFE"'
		PD_SedeCom = Me.BPLDCSede.SelectedValue()
		
		'UPGRADE_ISSUE: Control BPLDCSede non supportato dalle proprietà dinamiche. Fare clic qui per altre informazioni: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="1DC38343-973B-45CF-9BD4-E1356C304CFE"'
		BPLDCSede.Text = BPLDCSede.GetItemText(BPLDCSede.SelectedItem)
		
		If IsNt(PD_SedeCom) = True Then Exit Sub
		'Carica i valori della sede
		CaricaCB(BPLDcValuta, StringaCaricaValute(PD_SedeCom), "descrizione", "id")
		
		'controllare sede proprietaria completo
		If UsaSedeAmm() = True Then
			'UPGRADE_ISSUE: Control BPLDCSedeAmm non supportato dalle proprietà dinamiche. Fare clic qui per altre informazioni: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="1DC38343-973B-45CF-9BD4-E1356C304CFE"'
			BPLDCSedeAmm.Enabled = True
			'UPGRADE_ISSUE: Control BPLDCSedeAmm non supportato dalle proprietà dinamiche. Fare clic qui per altre informazioni: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="1DC38343-973B-45CF-9BD4-E1356C304CFE"'
			BPLDCSedeAmm.Focus()
		Else
			' Without a separate administrative office, it is forced to the global one, and focus
			' skips straight to the budget item.
			PD_SedeAmm = Id_SedeGlobale
			
			BPLDCBItem.Enabled = True
			BPLDCBItem.Focus()
		End If
	End Sub
End Class
