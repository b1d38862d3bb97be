' Event handlers and one loader for a data-entry form. They fill combo boxes from SQL text built
' in the shared sql field, then move focus from field to field: date, project, commercial sede,
' administrative sede or contacts, cash account, description. Form-level values hold the current
' choices (PD_ProgR, PD_SedeCom, PD_SedeAmm, PD_Val, PD_Ccassa). Choosing a project fills in the
' sede and currency that are still empty, then reloads the accounts through AECarica_Conti.
' Several handlers give an empty administrative sede the value Id_SedeGlobale, so later steps can
' expect it to be set.
Imports System.Drawing.Color
Imports System.Math
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Partial Friend Class I_PD
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Fills the two account combos DCBItem2IDP and DcBitem1IDP. If PD_ContoBanca or PD_ContoRicavo
	''' is already set, it shows that account's name and report code as the combo text.
	''' </summary>
	Private Sub CaricaIDP_Conti()
		' Appends a filter on contoreport to the WHERE clauses. Accounts whose report code ends in
		' ".0" or ".00" are left out, so a code like "X.00" is dropped and "X.01" stays.
		ApriDbSede.Stringa = " and not (contoreport Like '%.0')  and not (contoreport Like '%.00')"
		
		'solo conti cassa e ordinari: per banca: sede
		sql = "select "
		sql = sql & vbCrLf & " conti.IdConto, "
		sql = sql & vbCrLf & " conti.NomeConto + ' ' + conti.contoreport as nomeconto"
		sql = sql & vbCrLf & " FROM conti "
		sql = sql & vbCrLf & " where "
		sql = sql & vbCrLf & "( "
		
		' StringaFinCash supplies the account conditions that go inside the parentheses opened
		' just above.
		sql = sql & StringaFinCash
		sql = sql & vbCrLf & ")  " & Stringa
		sql = sql & vbCrLf & " ORDER BY  conti.NomeConto + ' ' + conti.contoreport "
		' The list loaded into DCBItem2IDP is the query that StringaBancaLoco returns for the
		' current commercial sede PD_SedeCom.
		sql = StringaBancaLoco(PD_SedeCom, 0)
		CaricaCB(DCBItem2IDP, sql, "nomeconto", "idconto")
		
		'Ricavi
		sql = "select "
		sql = sql & vbCrLf & " IdConto, "
		sql = sql & vbCrLf & " conti.NomeConto + ' ' + conti.contoreport as NomeConto,"
		sql = sql & vbCrLf & " IdProgetto,"
		sql = sql & vbCrLf & " IdGruppoCoge,"
		sql = sql & vbCrLf & " conti.IDTipoConto, "
		sql = sql & vbCrLf & " conti.idmastro,  "
		sql = sql & vbCrLf & " gruppicoge.budgetitem"
		sql = sql & vbCrLf & " FROM conti "
		sql = sql & vbCrLf & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
		sql = sql & vbCrLf & " where "
		' Revenue accounts must be in mastro 1 and belong to one of the groups A.1.2, A.1.3 or
		' A.1.5. The inner join also leaves out any account with no matching gruppicoge row.
		sql = sql & vbCrLf & " conti.idmastro = 1  "
		sql = sql & vbCrLf & " and ("
		sql = sql & vbCrLf & " conti.idgruppi like 'A.1.2'  "
		sql = sql & vbCrLf & " or conti.idgruppi like 'A.1.3'  "
		sql = sql & vbCrLf & " or conti.idgruppi like 'A.1.5'  "
		sql = sql & vbCrLf & ")    " & Stringa
		
		sql = sql & vbCrLf & " order by conti.NomeConto + ' ' + conti.contoreport "
		CaricaCB(DcBitem1IDP, sql, "nomeconto", "idconto")
		
		' IsNt guards both lookups, so an empty id leaves the combo text as it is instead of
		' running a lookup.
		If Not IsNt(PD_ContoBanca) Then
			DCBItem2IDP.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoBanca)
		End If
		If Not IsNt(PD_ContoRicavo) Then
			DcBitem1IDP.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoRicavo)
		End If
		
	End Sub
	
	''' <summary>
	''' Runs when the user commits a project choice. It checks the entry date against that project,
	''' sets the sede and currency values that are still empty, reloads the accounts and moves focus
	''' according to the project id.
	''' </summary>
	Private Sub AEDcProgettoL_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AEDcProgettoL.SelectionChangeCommitted
		If AEDcProgettoL.SelectedValue Is Nothing Then
			Exit Sub
		End If
		' PD_ProgR is set before the date check, so it keeps the new project even when the check
		' fails and focus goes back to the date.
		PD_ProgR = AEDcProgettoL.SelectedValue
		
		AEDcProgettoL.Text = AEDcProgettoL.GetItemText(AEDcProgettoL.SelectedItem)
		Cursor = System.Windows.Forms.Cursors.Default
		
		
		' The same date is passed as both bounds, so the check covers a single day for this
		' project and the global sede. CDate throws if AEIddate does not hold a date.
		If ControllaDate(CDate(AEIddate.Text), CDate(AEIddate.Text), PD_ProgR, Id_SedeGlobale) = False Then
			MsgBox(S_WrongDate, MsgBoxStyle.Critical)
			AEIddate.Focus()
			Exit Sub
		End If
		
		
		
			' For project 10000001 the commercial sede is not taken from the project here and the
			' sede box keeps a white background. Any other project sets the sede from the project
			' and tints the box. Both branches reload the currency list.
			If PD_ProgR = 10000001 Then
				sql = StringaDcValute
				AEDCSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
				CaricaCB(AEDataCombo3, sql, "descrizione", "id")
			Else
				PD_SedeCom = Sede_progetto(PD_ProgR)
				AEDCSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
				
				sql = StringaDcValute
				CaricaCB(AEDataCombo3, sql, "descrizione", "id")
			End If
			
			If IsNt(PD_SedeAmm) Then
				PD_SedeAmm = Id_SedeGlobale
			End If
			
			' This runs for every project, including 10000001. So a missing sede is still derived
			' from the project before the defaults are shown.
			If IsNt(PD_SedeCom) Then
				PD_SedeCom = Sede_progetto(PD_ProgR)
			End If
			' The default currency is the global sede's currency, not the project's.
			If IsNt(PD_Val) Then
				PD_Val = F_IdValutaSede(Id_SedeGlobale)
			End If
			
			AEDataCombo3.Text = CaricaValore("valute", "descrizione", "id", PD_Val)
			AEDcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
			AEDCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
			AEDCSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
			
			' AECarica_Conti runs after PD_SedeCom and PD_SedeAmm are final, so the account list
			' matches the sede just chosen.
			AECarica_Conti()
			If Not IsNt(PD_Ccassa) Then
				AEDCBItem.Text = CaricaValore("conti", "nomeconto", "idConto", PD_Ccassa)
			End If
			
			' For project ids above 10000001 the sede is fixed by the project, so the sede box is
			' skipped. Focus goes to the administrative sede when UsaSedeAmm is set, otherwise to
			' the cash account.
			If PD_ProgR > 10000001 Then
				If UsaSedeAmm Then
					AEDCSedeAmm.Focus()
					Exit Sub
				Else
					AEDCBItem.Focus()
					Exit Sub
				End If
			End If
			
			' The remaining case is ids up to 10000001. The sede box is enabled, and it gets focus
			' only if no sede could be found. For example, project 10000001 with no sede from
			' Sede_progetto stops here for a manual choice.
			If IsNt(PD_SedeCom) Then
				AEDCSede.Enabled = True
				AEDCSede.Enabled = True
				AEDCSede.Focus()
			Else
				AEDCSede.Enabled = True
				AEDCSede.Enabled = True
				If UsaSedeAmm Then
					AEDCSedeAmm.Focus()
					Exit Sub
				Else
					AEDCBItem.Focus()
					Exit Sub
				End If
			End If
			
	End Sub
	
	''' <summary>
	''' The date must be valid before a project can be picked, since the project handlers parse
	''' AEIddate with CDate.
	''' </summary>
	Private Sub AEDcProgettoL_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AEDcProgettoL.Enter
		If IsDate(AEIddate.Text) = False Then
			AEIddate.Focus()
			Exit Sub
		End If
		With AEDcProgettoL
			.Select(0, Len(.Text))
		End With
	End Sub
	''' <summary>
	''' Enter (13) or Tab (9) confirms the current PD_ProgR with the same defaults as the selection
	''' handler. It does not run the date check or reload the currency list.
	''' </summary>
	Private Sub AEDcProgettoL_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles AEDcProgettoL.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True
			If IsNt(PD_ProgR) Then
				Exit Sub
			End If
			
			AEDcProgettoL.Text = CaricaValore("Progetti", "titolobreve", "id", PD_ProgR)
			' The sede is taken from the project only for ids above 10000001. Otherwise any sede
			' already chosen is kept.
			If PD_ProgR > 10000001 Then
				PD_SedeCom = Sede_progetto(PD_ProgR)
			End If
			If IsNt(PD_SedeAmm) Then
				PD_SedeAmm = Id_SedeGlobale
			End If
			
			If IsNt(PD_Val) Then
				PD_Val = F_IdValutaSede(Id_SedeGlobale)
			End If
			AEDataCombo3.Text = CaricaValore("valute", "descrizione", "id", PD_Val)
			
			AEDcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
			AEDCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
			AEDCSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
			
			AECarica_Conti()
			If Not IsNt(PD_Ccassa) Then
				AEDCBItem.Text = CaricaValore("conti", "nomeconto", "idConto", PD_Ccassa)
			End If
			If PD_ProgR > 10000001 Then
				If UsaSedeAmm Then
					AEDCSedeAmm.Focus()
					Exit Sub
				Else
					AEDCBItem.Focus()
					Exit Sub
				End If
			Else
				' For project ids up to 10000001 focus always goes to the sede box, even when a
				' sede is already set.
				AEDCSede.Enabled = True
				AEDCSede.Enabled = True
				AEDCSede.Focus()
				Exit Sub
			End If
		End If
		
	End Sub
	Private Sub AEDcProgettoL_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles AEDcProgettoL.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		' KeyData keeps the modifier keys in its high word. Dividing by &H10000 leaves only those
		' bits, so 0 means no Shift, Ctrl or Alt is held.
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		' F8 searches open projects (chiuso 0 or null) whose short title contains the typed text.
		' Controlla_Likestringa processes the text before it goes inside the LIKE pattern.
		If KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then
			sql = "Select id,titolobreve FROM progetti"
			sql = sql & vbCrLf & " where "
			sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(AEDcProgettoL.Text) & "%' "
			sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
			CaricaCB(AEDcProgettoL, sql, "TitoloBreve", "id")
			' Errors are ignored from here to the end of the handler, so failing to show the
			' previous project's title does not interrupt the user.
			On Error Resume Next
			AEDcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
			With AEDcProgettoL
				.Select(0, Len(.Text))
			End With
		End If
		
		' F9 lists every project, closed ones included, in title order.
		If KeyCode = System.Windows.Forms.Keys.F9 And Shift = 0 Then
			sql = "Select id,titolobreve FROM progetti"
			sql = sql & vbCrLf & "    order by titolobreve"
			CaricaCB(AEDcProgettoL, sql, "TitoloBreve", "id")
			On Error Resume Next
			
			AEDcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
			With AEDcProgettoL
				.Select(0, Len(.Text))
			End With
		End If
	End Sub
	
	''' <summary>
	''' Stores the chosen cash account in PD_Ccassa and moves on to the description.
	''' </summary>
	Private Sub AEDCBitem_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AEDCBItem.SelectionChangeCommitted
		If AEDCBItem.SelectedValue Is Nothing Then
			Exit Sub
		End If
		
		PD_Ccassa = AEDCBItem.SelectedValue
		AEDCBItem.Text = AEDCBItem.GetItemText(AEDCBItem.SelectedItem)
		AEDescription.Focus()
		
	End Sub
	Private Sub AEDCBitem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AEDCBItem.Enter
		With AEDCBItem
			.Select(0, Len(AEDCBItem.Text))
		End With
	End Sub
	''' <summary>
	''' Enter or Tab moves on only once an account is set. Otherwise focus stays on the account box.
	''' </summary>
	Private Sub AEDCBitem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles AEDCBItem.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True
			If Not IsNt(PD_Ccassa) Then
				AEDescription.Focus()
				Exit Sub
			End If
		End If
		
	End Sub
	Private Sub AEDCBitem_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles AEDCBItem.KeyUp
		Dim KeyCode As Short = e.KeyCode
		Dim Shift As Short = e.KeyData \ &H10000
		' Delete clears both the stored account id and the visible text, so the account counts as
		' unset again.
		If KeyCode = System.Windows.Forms.Keys.Delete And Shift = 0 Then
			PD_Ccassa = Nothing
			AEDCBItem.Text = ""
		End If
		' F7 loads the list that StringaBancaLoco returns for the current commercial sede.
		If KeyCode = System.Windows.Forms.Keys.F7 And Shift = 0 Then
			'solo conti cassa e ordinari: per banca: sede
			sql = StringaBancaLoco(PD_SedeCom, 0)
			CaricaCB(AEDCBItem, sql, "NomeConto", "idconto")
			On Error Resume Next
			If Not IsNt(PD_Ccassa) Then
				AEDCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Ccassa)
			End If
		End If
		' F8 lists accounts in mastro 3 whose group starts with "C.IV.". The typed text is matched
		' against the name, the report code or both joined by a space, so "Cassa 12" can match
		' across the two fields.
		If KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then
			' visualizzo i conti interbanca
			sql = "select "
			sql = sql & vbCrLf & " conti.IdConto, "
			sql = sql & vbCrLf & " conti.NomeConto+ ' ' +  conti.contoreport as nomeconto"
			sql = sql & vbCrLf & " from conti "
			sql = sql & vbCrLf & " where "
			sql = sql & vbCrLf & " IdMastro = 3 and IdGruppi like 'C.IV.%' "
			sql = sql & vbCrLf & " AND (nomeconto like '%" & Controlla_Likestringa(AEDCBItem.Text) & "%' "
			sql = sql & vbCrLf & " or Contoreport like '%" & Controlla_Likestringa(AEDCBItem.Text) & "%' "
			sql = sql & vbCrLf & " or conti.NomeConto+ ' ' +  conti.contoreport like '%" & Controlla_Likestringa(AEDCBItem.Text) & "%') "
			sql = sql & vbCrLf & " ORDER BY conti.NomeConto+ ' ' +  conti.contoreport"
			' This list is loaded with CaricaCB2, while the other keys use CaricaCB.
			CaricaCB2(AEDCBItem, sql, "nomeconto", "idconto")
			On Error Resume Next
			If Not IsNt(PD_Ccassa) Then
				AEDCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Ccassa)
			End If
		End If
		' F9 loads the list that StringaBancaHq(1) returns. After the list is reloaded, any
		' account already chosen is shown again.
		If KeyCode = System.Windows.Forms.Keys.F9 And Shift = 0 Then
			' visualizzo tutte le banche e i conti casse ordinari non passivi e non POS
			sql = "select "
			sql = sql & vbCrLf & " conti.IdConto, "
			sql = sql & vbCrLf & " conti.NomeConto+ ' ' +  conti.contoreport as nomeconto"
			sql = sql & vbCrLf & " from conti "
			sql = sql & vbCrLf & " where "
			sql = sql & vbCrLf & "( "
			sql = sql & vbCrLf & StringaFinCashItalia()
			If Not IsNt(F_ContoInvii()) Then
				sql = sql & " or conti.idconto = " & F_ContoInvii()
			End If
			sql = sql & ")  "
			sql = sql & vbCrLf & " ORDER BY  conti.NomeConto+ ' ' +  conti.contoreport "
			sql = StringaBancaHq(1)
			CaricaCB(AEDCBItem, sql, "NomeConto", "idconto")
			On Error Resume Next
			If Not IsNt(PD_Ccassa) Then
				AEDCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Ccassa)
			End If
		End If
	End Sub
	
	''' <summary>
	''' Saves the chosen commercial sede and gives the administrative sede its default if it is
	''' empty. Focus goes to the administrative sede or the cash account depending on UsaSedeAmm.
	''' </summary>
	Private Sub AEDCSede_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AEDCSede.SelectionChangeCommitted
		If AEDCSede.SelectedValue Is Nothing Then
			Exit Sub
		End If
		PD_SedeCom = AEDCSede.SelectedValue
		AEDCSede.Text = AEDCSede.GetItemText(AEDCSede.SelectedItem)
		
		If IsNt(PD_SedeAmm) Then
			PD_SedeAmm = Id_SedeGlobale
			AEDCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
		End If
		
		
		If UsaSedeAmm Then
			AEDCSedeAmm.Focus()
			Exit Sub
		Else
			AEDCBItem.Focus()
		End If
		
	End Sub
	''' <summary>
	''' For project ids above 10000001 the sede cannot be edited here. On entry the sede is reset
	''' from the project, the administrative sede is reset to the global sede, and focus jumps away.
	''' </summary>
	Private Sub AEDCSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AEDCSede.Enter
		' SE IL PROGETTO NON E' LO STATUTORIO
		If Not IsNt(PD_ProgR) And PD_ProgR > 10000001 Then
			PD_SedeCom = Sede_progetto(PD_ProgR)
			' PD_SedeAmm is cleared so the check just below always resets it to Id_SedeGlobale.
			' Any earlier administrative choice is dropped whenever this box is entered.
			PD_SedeAmm = Nothing
			If IsNt(PD_SedeAmm) Then
				PD_SedeAmm = Id_SedeGlobale
				AEDCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
			End If
			If UsaSedeAmm Then
				AEDCSedeAmm.Focus()
				Exit Sub
			Else
				AEDcContatti.Focus()
				Exit Sub
			End If
		End If
		
	End Sub
	''' <summary>
	''' Enter or Tab makes sure an administrative sede is set and shown. Focus then goes to the
	''' administrative sede or to contacts depending on UsaSedeAmm.
	''' </summary>
	Private Sub AEDCSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles AEDCSede.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True
			If IsNt(PD_SedeAmm) Then
				PD_SedeAmm = Id_SedeGlobale
				AEDCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
			End If
			If Not IsNt(PD_SedeAmm) Then
				AEDCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
				
				If UsaSedeAmm Then
					AEDCSedeAmm.Focus()
				Else
					AEDcContatti.Focus()
					Exit Sub
				End If
			End If
		End If
	End Sub
	
	''' <summary>
	''' Saves the chosen administrative sede and moves to contacts.
	''' </summary>
	Private Sub AEDCSedeAmm_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AEDCSedeAmm.SelectionChangeCommitted
		If AEDCSedeAmm.SelectedValue Is Nothing Then
			Exit Sub
		End If
		PD_SedeAmm = AEDCSedeAmm.SelectedValue
		AEDCSedeAmm.Text = AEDCSedeAmm.GetItemText(AEDCSedeAmm.SelectedItem)
		If Not IsNt(PD_SedeAmm) Then
			AEDcContatti.Focus()
			Exit Sub
		End If
	End Sub
	Private Sub AEDCSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AEDCSedeAmm.Enter
		' A project must be chosen first, because the sede defaults depend on it.
		If IsNt(PD_ProgR) Then
			AEDcProgettoL.Focus()
			Exit Sub
		End If
		
		If IsNt(PD_SedeAmm) Then
			PD_SedeAmm = Id_SedeGlobale
			AEDCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
		End If
		
		With AEDCSedeAmm
			.Select(0, Len(.Text))
		End With
	End Sub
	''' <summary>
	''' Enter or Tab moves to contacts only once an administrative sede is set.
	''' </summary>
	Private Sub AEDCSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles AEDCSedeAmm.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True
			If Not IsNt(PD_SedeAmm) Then
				AEDcContatti.Focus()
				Exit Sub
			End If
		End If
	End Sub
	
End Class
