' Drives data entry and focus on a transfer form, covering the bank-charges amount, the project,
' the site and administrative-site combos, the currency combo, the bank account and the expense
' account. Committing a selection, or pressing Enter or Tab, stores an ID in a form-level variable
' (C_progetto_Crendiconto_C, C_SedeC, C_SedeAmm, C_ContoBanca_C, C_ContoSpese_C) that later
' handlers read. Focus is then moved forward, so the expected order is project, site,
' administrative site, currency, bank account and expense account, ending on Command1. Leaving the
' project combo reloads the site and the currency list. F8/F9 and Shift+B/F/R reload combo lists
' from the database.
Option Strict Off
Option Explicit On
Partial Friend Class TransfersLoanHq
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Currency list, filled in DcProgetto_Leave from StringaCaricaValute for the project's site
	''' and reselected from C_Valuta_2_C.
	''' </summary>
	Public WithEvents DataCombo3 As System.Windows.Forms.ComboBox
	''' <summary>
	''' Enabled together with Frame5 once a project or an administrative site has been committed.
	''' </summary>
	Public WithEvents Frame4 As System.Windows.Forms.GroupBox
	
	Private Sub Bankcharges_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Bankcharges.Enter
		With Bankcharges
			' Selects the whole amount so the next keystroke overwrites it instead of appending.
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub Bankcharges_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Bankcharges.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		' Enter (13) or Tab (9) confirms the amount, and Handled stops the key from reaching the
		' text box.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			Dim SS As String
			If IsNumeric(Bankcharges.Text) Then
				SS = Bankcharges.Text
				' SS is passed through ControllaVirgola, and the result is formatted with two
				' decimals using the current regional settings.
				ControllaVirgola(SS)
				Bankcharges.Text = FormatNumber(SS, 2)
				
				received.Focus()
			Else
				' Non-numeric input is not rejected but replaced by a formatted zero, and focus
				' still moves on to received.
				Bankcharges.Text = FormatNumber(0, 2)
				received.Focus()
			End If
		End If
	End Sub
	
	Private Sub Bankcharges_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Bankcharges.Leave
		If IsNumeric(Bankcharges.Text) Then
			Bankcharges.Text = FormatNumber(Bankcharges.Text, 2)
		Else
			' Writes a literal comma-decimal zero here, whereas the KeyPress path formats zero
			' with FormatNumber.
			Bankcharges.Text = "0,00"
		End If
		' The rate is gross divided by net, rounded to six places, e.g. gross 5500 and net 100
		' give 55,000000. The strings are divided directly, which relies on Option Strict Off
		' conversions.
		If IsNumeric(NetTransferred.Text) AndAlso IsNumeric(grossbirr.Text) AndAlso CDbl(NetTransferred.Text) <> 0 Then
			xRate_C = Math.Round(grossbirr.Text / NetTransferred.Text, 6)
			
			ExchangeRate.Text = FormatNumber(xRate_C, 6)
		Else
			' Without a numeric gross and a non-zero numeric net amount, the rate falls back to 1 so that ExchangeRate always shows a
			' value.
			xRate_C = 1
			ExchangeRate.Text = FormatNumber(xRate_C, 6)
		End If
	End Sub
	''' <summary>
	''' Stores the chosen project ID, enables both frames and picks the next control, then loads the
	''' accounts through Carica_Conti_C.
	''' </summary>
	Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DcProgetto.SelectionChangeCommitted
		If Not (DcProgetto.SelectedValue Is Nothing) Then
			C_progetto_Crendiconto_C = DcProgetto.SelectedValue
			DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)
			Frame4.Enabled = True
			Frame5.Enabled = True
			' Project IDs above 10000001 skip ComboSede entirely. The same threshold appears in
			' DcProgetto_KeyPress, DcProgetto_Leave and ComboSede_Enter, so all four must change
			' together.
			If C_progetto_Crendiconto_C > 10000001 Then
				'idsede=1E7 Sede2
				If UsaSedeAmm() Then
					ComboSedeAmm.Focus()
				Else
					DataCombo3.Focus()
				End If
			Else
				' With no site chosen yet, the site combo is enabled and focused so the user picks
				' one before moving on.
				If IsNt(C_SedeC) Then ' IF NULL
					ComboSede.Enabled = True
					ComboSede.Enabled = True
					ComboSede.Focus()
				Else
					If UsaSedeAmm() Then
						ComboSedeAmm.Focus()
					Else
						DataCombo3.Focus()
					End If
				End If
			End If
			
			'CARICA CONTI QUI
			
			Carica_Conti_C()
		End If
	End Sub
	''' <summary>
	''' Checks the balance date before the project, because every later date check reads
	''' IdDataBilancio.
	''' </summary>
	Private Sub DcProgetto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Enter
		' se in idatadilancio c'e una data diversa da quella in sessione si perde tempo
		' e piu conveniente spostare il focus
		If Not IsDate(IdDataBilancio.Text) Then
			IdDataBilancio.Focus()
			Exit Sub
		End If
		
		Val_Data = IdDataBilancio.Text
		
		' After this call the code reads valida and Val_Data, and it writes Val_Data back to the
		' box only when valida is True.
		Formatta_data(Val_Data, valida)
		
		' An invalid non-empty date sends focus back to the date box, but the handler keeps
		' running through the project checks below.
		If Not valida And Not IsNt(Val_Data) Then
			IdDataBilancio.Focus()
		Else
			If valida Then
				
				IdDataBilancio.Text = Val_Data
				DcProgetto.Focus()
			End If
		End If
		
		' Without a project there is nothing to validate the date against.
		If IsNt(C_progetto_Crendiconto_C) Then Exit Sub
		
		Dim dataScrittura As Date, DataOpe As Date
		If Not IsNt(IdDataBilancio.Text) And Not IsNt(IdDataBilancio.Text) And Not IsNt(C_progetto_Crendiconto_C) Then
			' Both the writing date and the operation date come from the same box, so
			' ControllaDate receives equal dates.
			dataScrittura = CDate(IdDataBilancio.Text)
			DataOpe = CDate(IdDataBilancio.Text)
			' A rejection shows S_WrongDate and skips the text selection at the end.
			If Not ControllaDate(dataScrittura, DataOpe, C_progetto_Crendiconto_C, Sede_Passaggio) Then
				MsgBox(S_WrongDate, MsgBoxStyle.Exclamation)
				Exit Sub
			End If
		End If
		With DcProgetto
			.Select(0, Len(.Text))
		End With
	End Sub
	''' <summary>
	''' Enter or Tab repeats the routing of DcProgetto_SelectionChangeCommitted, using the project
	''' ID already stored rather than SelectedValue.
	''' </summary>
	Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True
			Frame4.Enabled = True
			Frame5.Enabled = True
			If C_progetto_Crendiconto_C > 10000001 Then
				'idsede=1E7 Sede2
				If UsaSedeAmm() Then
					ComboSedeAmm.Focus()
				Else
					DataCombo3.Focus()
				End If
			Else
				
				If IsNt(C_SedeC) Then ' IF NULL
					ComboSede.Enabled = True
					ComboSede.Enabled = True
					ComboSede.Focus()
				Else
					If UsaSedeAmm() Then
						ComboSedeAmm.Focus()
					Else
						DataCombo3.Focus()
					End If
				End If
			End If
			'CARICA CONTI QUI
			
			Carica_Conti_C()
		End If
	End Sub
	
	''' <summary>
	''' F8 searches projects by substring, and F9 lists every project.
	''' </summary>
	Private Sub DcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto.KeyUp
		
		'  conti per contoreport
		' se ci sono conti che corrispondono visualizzi quelli,
		' se la ricerca specifica non porta a niente carica la ricerca estesa
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
			
			' nome breve del progetto
			sql = "Select id,titolobreve from progetti"
			' The query built just above never contains "where", so InStr returns 0 and " where "
			' is appended. The GoTo branch runs only if the base query gains its own filter.
			If InStr(1, sql, "where") = 0 Then
				
			Else
				sql = sql & vbCrLf & " and "
				GoTo tita
			End If
			sql = sql & vbCrLf & " where "
			
' The typed text goes through Controlla_Likestringa before being embedded in the LIKE pattern, and
' closed projects (chiuso not 0 and not null) are excluded.
tita: sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa((DcProgetto.Text)) & "%' "
			sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
			
			CaricaCB(DcProgetto, sql, "titolobreve", "id")
			
			' Once enabled, On Error Resume Next stays in force for the rest of this handler,
			' including the F9 block, so lookup errors leave the combo text unchanged.
			On Error Resume Next
			DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Crendiconto_C)
			With DcProgetto
				.Select(0, Len(.Text))
			End With
			
		End If
		
		' Unlike F8, this lists every project, closed ones included, ordered by short title.
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
			sql = "Select id,titolobreve from progetti"
			
			sql = sql & vbCrLf & "    order by titolobreve"
			
			CaricaCB(DcProgetto, sql, "titolobreve", "id")
			
			On Error Resume Next
			
			DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Crendiconto_C)
			With DcProgetto
				.Select(0, Len(.Text))
			End With
			
		End If
		
	End Sub
	
	''' <summary>
	''' Leaving the project resolves the site and reloads the currency list for it.
	''' </summary>
	Private Sub DcProgetto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Leave
		If IsNt(C_progetto_Crendiconto_C) Then Exit Sub
		
		TblInput = "select * from Progetti where id = "
		TblInput = TblInput & C_progetto_Crendiconto_C
		
		' A missing site falls back to the global site ID.
		If IsNt(C_SedeC) Then
			C_SedeC = Id_SedeGlobale
		End If
		
		Dim ric As New ADODB.Recordset
		' For IDs above 10000001 the site is read from the project row's idsede. The loop scans
		' the recordset to the matching id, although the query already filters on that id.
		If C_progetto_Crendiconto_C > 10000001 Then
			ric.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			ric.MoveFirst()
			
			Do While Not ric.EOF
				If ric.Fields("id").Value = C_progetto_Crendiconto_C Then
					
					Exit Do
				End If
				ric.MoveNext()
				
			Loop
			
			C_SedeC = ric.Fields("idsede").Value
			ric.Close()
			ComboSede.Text = CaricaValore("elencosedi", "Città", "idsede", C_SedeC)
			
		End If
		Cursor = System.Windows.Forms.Cursors.AppStarting
		
		' Exactly 10000001 loads the currencies of the global site, and every other ID uses
		' C_SedeC.
		If C_progetto_Crendiconto_C = 10000001 Then
			CaricaCB(DataCombo3, StringaCaricaValute(Id_SedeGlobale), "descrizione", "id")
		Else
			CaricaCB(DataCombo3, StringaCaricaValute(C_SedeC), "descrizione", "id")
		End If
		On Error Resume Next
		
		' Reselects the previously chosen currency by its ID, and errors are ignored from here on.
		DataCombo3.Text = CaricaValore("valute", "descrizione", "id", C_Valuta_2_C)
		
		Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	''' <summary>
	''' After a bank account is chosen, empty bank charges go straight to Command1; otherwise the
	''' expense account combo is next.
	''' </summary>
	Private Sub DCBanca1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DCBanca1.SelectionChangeCommitted
		
		If Not (DCBanca1.SelectedValue Is Nothing) Then
			C_ContoBanca_C = DCBanca1.SelectedValue
			DCBanca1.Text = DCBanca1.GetItemText(DCBanca1.SelectedItem)
			If IsNt(Bankcharges.Text) Then
				Command1.Enabled = True
				Command1.Focus()
			ElseIf Not IsNt(Bankcharges.Text) Then
				DcSpese.Focus()
				
			End If
		End If
	End Sub
	
	Private Sub DCBanca1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBanca1.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True
			' Enter or Tab does nothing until a bank account has been committed.
			If IsNt(C_ContoBanca_C) Then Exit Sub
			If IsNt(Bankcharges.Text) Then
				Command1.Enabled = True
				Command1.Focus()
			ElseIf Not IsNt(Bankcharges.Text) Then
				DcSpese.Focus()
				
			End If
		End If
	End Sub
	
	Private Sub DcSpese_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DcSpese.SelectionChangeCommitted
		
		If Not (DcSpese.SelectedValue Is Nothing) Then
			C_ContoSpese_C = DcSpese.SelectedValue
			DcSpese.Text = DcSpese.GetItemText(DcSpese.SelectedItem)
			
			' Command1 is enabled only once an expense account ID exists.
			If Not IsNt(C_ContoSpese_C) Then
				Command1.Enabled = True
				Command1.Focus()
			End If
		End If
	End Sub
	
	Private Sub DcSpese_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcSpese.Enter
		
		' With no bank charges there is no expense account to pick, so focus jumps straight to
		' Command1.
		If IsNt(Bankcharges.Text) Then
			Command1.Enabled = True
			Command1.Focus()
		End If
		With DcSpese
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub DcSpese_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcSpese.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True
			On Error Resume Next
			' Without an expense account, focus stays in the combo.
			If IsNt(C_ContoSpese_C) Then Exit Sub
			
			If Not IsNt(C_ContoSpese_C) Then
				
				Command1.Enabled = True
				Command1.Focus()
			End If
		End If
	End Sub
	
	Private Sub DcSpese_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcSpese.KeyUp
		
		' Shift+B reloads the project's accounts ordered by report code then name. Report codes
		' ending in .0 or .00 are excluded through the filter stored in ApriDbSede.Stringa.
		If eventArgs.Shift And eventArgs.KeyCode = System.Windows.Forms.Keys.B Then
			ApriDbSede.Stringa = " and not (ContoReport like '%.0')  and not (ContoReport like '%.00')"
			
			TblInput = "select "
			TblInput = TblInput & " IdConto, "
			TblInput = TblInput & " contoreport + ' ' + NomeConto as NomeConto,"
			TblInput = TblInput & " contoreport,"
			TblInput = TblInput & " IdProgetto,"
			TblInput = TblInput & " IdGruppoCoge,"
			TblInput = TblInput & " conti.IDTipoConto, "
			TblInput = TblInput & " conti.idmastro,  "
			TblInput = TblInput & " gruppicoge.budgetitem"
			
			TblInput = TblInput & " from conti "
			TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
			
			' Without a project, no WHERE clause is added, so the .0/.00 filter is not applied and
			' every account is listed.
			If Not IsNt(C_progetto_Crendiconto_C) Then
				
				TblInput = TblInput & " WHERE "
				TblInput = TblInput & " (conti.idprogetto = " & C_progetto_Crendiconto_C & ApriDbSede.Stringa & ")"
			End If
			TblInput = TblInput & " ORDER BY  contoreport + ' ' + NomeConto "
			
			CaricaCB(DcSpese, TblInput, "nomeconto", "idconto")
			On Error Resume Next
			
		End If
		
		' Shift+F is the same list with the name placed before the report code, and it keeps the
		' current account shown.
		If eventArgs.Shift And eventArgs.KeyCode = System.Windows.Forms.Keys.F Then
			ApriDbSede.Stringa = " and not (ContoReport like '%.0')  and not (ContoReport like '%.00')"
			
			TblInput = "select "
			TblInput = TblInput & " IdConto, "
			TblInput = TblInput & " NomeConto + ' ' + contoreport as NomeConto,"
			TblInput = TblInput & " IdProgetto,"
			TblInput = TblInput & " IdGruppoCoge,"
			TblInput = TblInput & " conti.IDTipoConto, "
			TblInput = TblInput & " conti.idmastro,  "
			TblInput = TblInput & " gruppicoge.budgetitem"
			
			TblInput = TblInput & " from conti "
			TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
			
			If Not IsNt(C_progetto_Crendiconto_C) Then
				
				TblInput = TblInput & " WHERE "
				TblInput = TblInput & " (conti.idprogetto = " & C_progetto_Crendiconto_C & ApriDbSede.Stringa & ")"
			End If
			TblInput = TblInput & " ORDER BY  NomeConto + ' ' + contoreport "
			
			CaricaCB(DcSpese, TblInput, "nomeconto", "idconto")
			On Error Resume Next
			
			' Restores the displayed text in the same name-then-code form that Shift+F loads.
			If Not IsNt(C_ContoSpese_C) Then DcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_ContoSpese_C)
			
		End If
		' Shift+R reloads the accounts through Carica_Conti_C and redisplays the selected expense
		' account.
		If eventArgs.Shift And eventArgs.KeyCode = System.Windows.Forms.Keys.R Then
			
			Carica_Conti_C()
			
			If Not IsNt(C_ContoSpese_C) Then DcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_ContoSpese_C)
			
		End If
		
	End Sub
	
	Private Sub ComboSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles ComboSede.SelectionChangeCommitted
		
		If ComboSede.SelectedValue Is Nothing Then Exit Sub
		
		C_SedeC = ComboSede.SelectedValue
		ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)
		' The administrative site defaults to the operating site only when none has been chosen,
		' so an earlier explicit choice is kept.
		If IsNt(C_SedeAmm) And Not IsNt(C_SedeC) Then
			
			C_SedeAmm = C_SedeC
			
		End If
		If Not IsNt(C_SedeC) Then
			
			ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
			
			If UsaSedeAmm() Then
				ComboSedeAmm.Focus()
			Else
				DataCombo3.Focus()
			End If
			
		End If
	End Sub
	
	Private Sub ComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Enter
		' For project IDs above 10000001 the site comes from the project, and focus leaves
		' immediately, so the user cannot pick a different site.
		If Not IsNt(C_progetto_Crendiconto_C) And C_progetto_Crendiconto_C > 10000001 Then
			C_SedeC = Sede_progetto(C_progetto_Crendiconto_C)
			
			If IsNt(C_SedeAmm) And Not IsNt(C_SedeC) Then
				
				C_SedeAmm = C_SedeC
				
			End If
			If Not IsNt(C_SedeC) Then
				
				ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
				
				If UsaSedeAmm() Then
					ComboSedeAmm.Focus()
				Else
					DataCombo3.Focus()
				End If
				
			End If
		End If
		
		With ComboSede
			.Select(0, Len(.Text))
		End With
		
	End Sub
	
	Private Sub ComboSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True
			
			' Same defaulting as the selection handler, and the administrative site's city is
			' shown before routing focus.
			If IsNt(C_SedeAmm) And Not IsNt(C_SedeC) Then
				
				C_SedeAmm = C_SedeC
				
				ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
				
			End If
			
			If Not IsNt(C_SedeC) Then
				
				ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
				
				If UsaSedeAmm() Then
					ComboSedeAmm.Focus()
				Else
					DataCombo3.Focus()
				End If
				
			End If
			
		End If
	End Sub
	
	''' <summary>
	''' Committing the administrative site enables both frames and moves on to the currency combo.
	''' </summary>
	Private Sub ComboSedeAmm_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted
		If ComboSedeAmm.SelectedValue Is Nothing Then Exit Sub
		
		C_SedeAmm = ComboSedeAmm.SelectedValue
		ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)
		Frame4.Enabled = True
		Frame5.Enabled = True
		DataCombo3.Focus()
	End Sub
	
	Private Sub ComboSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm.Enter
		' On entry, an unset administrative site is copied from the operating site so the combo
		' shows a starting value.
		If IsNt(C_SedeAmm) And Not IsNt(C_SedeC) Then
			
			C_SedeAmm = C_SedeC
			
			ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
			
		End If
		ComboSedeAmm.Select(0, Len(ComboSedeAmm.Text))
		
	End Sub
	
	Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True
			' Enter or Tab moves on only when an administrative site is set.
			If Not IsNt(C_SedeAmm) Then
				Frame4.Enabled = True
				Frame5.Enabled = True
				DataCombo3.Focus()
			End If
			
		End If
	End Sub
	
End Class
