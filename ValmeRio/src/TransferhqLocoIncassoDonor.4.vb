' Handlers for a data-entry form that records one locally collected transfer: a date, a project, a
' competence and an administrative sede, a currency, a bank account, an optional contact, and the
' amounts. Each selection handler copies the chosen combo value into a shared variable
' (C_ProgettoRendiconto, C_SedeCompetenza, C_SedeAmm, C_Valuta_2, C_contobanca, C_Contatto) and
' moves focus to the next control. Iddate must hold a valid date before the project is handled,
' because the project handlers pass CDate(Iddate.Text) to ControllaDate. Command1_Click checks all
' stored values, calls Aggiorna_LggIncassoInLoco and then SalvataggioIncassoInLoco, and then
' either closes the form or clears it for another entry.
Partial Friend Class TransferhqLocoIncassoDonor
	Inherits System.Windows.Forms.Form

	Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcProgetto.SelectionChangeCommitted
		Dim mBook As Object
		
		' With no selected item the handler exits and the previously stored project id stays in
		' C_ProgettoRendiconto.
		If DcProgetto.SelectedValue Is Nothing Then Exit Sub
		
		mBook = DcProgetto.SelectedValue
		C_ProgettoRendiconto = mBook
		
		' Writing back the item's display text makes the box show the project title rather than
		' the stored id.
		DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)
		
		
		Frame4.Enabled = True
		Frame5.Enabled = True
		' Only ids strictly above 10000001 take their sede from the project. For example, 10000002
		' enters this branch, while 10000001 itself goes to the Else branch, where the user picks
		' the sede.
		If C_ProgettoRendiconto > 10000001 Then
			' The date is passed as both ends of the range, so only the single posting date is
			' checked against the project and the global sede. On failure, Carica_Conti is
			' skipped.
			If Not ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_ProgettoRendiconto, Id_SedeGlobale) Then
				Call MsgBox(S_WrongDate, MsgBoxStyle.Critical)
				Iddate.Focus()
				Exit Sub
			End If
			
			
			' The administrative sede starts equal to the project's sede.
			' ComboSedeAmm_SelectionChangeCommitted can change it later.
			C_SedeCompetenza = Sede_progetto(C_ProgettoRendiconto)
			C_SedeAmm = C_SedeCompetenza
			
			ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
			ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
			' When UsaSedeAmm is set, the user must confirm the administrative sede and the
			' competence sede is locked. Otherwise the administrative combo ends up disabled and
			' focus jumps to the currency combo.
			If UsaSedeAmm Then
				ComboSedeAmm.Enabled = True
				ComboSede.Enabled = False
				ComboSedeAmm.Enabled = True
				ComboSedeAmm.Focus()
			Else
				
				ComboSedeAmm.Enabled = True
				ComboSedeAmm.Enabled = False
				DataCombo3.Focus()
				
			End If
		Else
			If Not ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_ProgettoRendiconto, Id_SedeGlobale) Then
				Call MsgBox(S_WrongDate, MsgBoxStyle.Critical)
				Iddate.Focus()
				Exit Sub
			End If
			
			
			
			' In this branch the competence sede combo stays enabled, so the user chooses the sede
			' by hand.
			If UsaSedeAmm Then
				ComboSede.Enabled = True
				ComboSede.Enabled = True
				ComboSede.Focus()
				
				ComboSedeAmm.Enabled = True
				ComboSedeAmm.Enabled = True
			Else
				
				ComboSede.Enabled = True
				ComboSede.Enabled = True
				
				
				ComboSedeAmm.Enabled = True
				ComboSedeAmm.Enabled = False
				DataCombo3.Focus()
				
			End If
		End If
		' Carica_Conti is reached only after ControllaDate has accepted the date.
		Carica_Conti()
	End Sub
	
	''' <summary>
	''' Acts as a gate: focus is sent back to Iddate until it holds a date that Formatta_data
	''' accepts and DataDefinitivaLeggi approves. If Formatta_data rejects the value and
	''' IsNt(Val_Data) is true, neither branch runs and focus stays on the project combo.
	''' </summary>
	Private Sub DcProgetto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Enter
		If Not IsDate(Iddate.Text) Then
			Iddate.Focus()
			Exit Sub
		End If
		Val_Data = Iddate.Text
		Formatta_data(Val_Data, valida)
		If Not valida And Not IsNt(Val_Data) Then
			With Iddate
				.Select(0, Len(.Text))
			End With
			Iddate.Focus()
			Exit Sub
		ElseIf valida Then 
			' The value normalised by Formatta_data replaces the typed text before
			' DataDefinitivaLeggi checks it.
			Iddate.Text = Val_Data
			If DataDefinitivaLeggi(CDate(Iddate.Text)) Then
			Else
				Call MsgBox(S_WrongDate, MsgBoxStyle.Exclamation)
				Iddate.Focus()
				
				Exit Sub
				
				
			End If
			
			DcProgetto.Focus()
		End If
	End Sub
	
	''' <summary>
	''' Enter (13) or Tab (9) repeats the focus routing of the selection handler, using the project
	''' id already stored. It does no date check and no sede lookup.
	''' </summary>
	Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			Frame4.Enabled = True
			Frame5.Enabled = True
			If C_ProgettoRendiconto > 10000001 Then
				If UsaSedeAmm Then
					ComboSedeAmm.Enabled = True
					ComboSede.Enabled = False
					ComboSedeAmm.Enabled = True
					ComboSedeAmm.Focus()
				Else
					
					ComboSedeAmm.Enabled = True
					ComboSedeAmm.Enabled = False
					DataCombo3.Focus()
				End If
			Else
				If UsaSedeAmm Then
					ComboSede.Enabled = True
					ComboSede.Enabled = True
					ComboSede.Focus()
					
					
				Else
					
					ComboSede.Enabled = True
					ComboSede.Enabled = True
					
					DataCombo3.Focus()
				End If
			End If
			
		End If
	End Sub
	
	''' <summary>
	''' F8 without modifiers filters the project list by the typed text and shows only projects
	''' whose chiuso is 0 or null. F9 reloads every project, closed ones included.
	''' </summary>
	Private Sub DcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.Shift
		If KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then
			sql = "Select id,titolobreve from progetti"
			If InStr(1, sql, "where") = 0 Then
				sql = sql & vbCrLf & " where "
			Else
				sql = sql & vbCrLf & " and "
			End If
			' The typed text passes through Controlla_Likestringa and is wrapped in % on both
			' sides, so typing "acq" lists every title containing acq.
			sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DcProgetto.Text) & "%' "
			sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
			Call CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
			' From here to the end of the handler, errors are ignored, including in the F9 block
			' below. The box then shows the title of the project already stored and selects it for
			' overtyping.
			On Error Resume Next
			DcProgetto.Text = CaricaValore("Progetti", "titolobreve", "id", C_ProgettoRendiconto)
			
			
			With DcProgetto
				.Select(0, Len(.Text))
			End With
			
		End If
		If KeyCode = System.Windows.Forms.Keys.F9 And Shift = 0 Then
			sql = "Select id,titolobreve from progetti"
			sql = sql & vbCrLf & "    order by titolobreve"
			Call CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
			On Error Resume Next
			DcProgetto.Text = CaricaValore("Progetti", "titolobreve", "id", C_ProgettoRendiconto)
			
			With DcProgetto
				.Select(0, Len(.Text))
			End With
			
		End If
	End Sub
	
	''' <summary>
	''' On leaving the combo with a project stored, the date is re-checked and the project's idsede
	''' is read from Progetti into C_SedeCompetenza. The handler then shows that sede's city and
	''' loads the sede's currencies into DataCombo3.
	''' </summary>
	Private Sub DcProgetto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Leave
		
		If IsNt(C_ProgettoRendiconto) Then
			Exit Sub
		End If
		If Not IsDate(Iddate.Text) Then
			Iddate.Focus()
			Exit Sub
		End If
		
		If Not ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_ProgettoRendiconto, Id_SedeGlobale) Then
			Call MsgBox(S_WrongDate, MsgBoxStyle.Critical)
			Iddate.Focus()
			Exit Sub
		End If
		
		'cerco la sede
		
		TblInput = "select * from Progetti where id = "
		TblInput = TblInput & C_ProgettoRendiconto
		' C_sede_1 defaults to Id_SedeGlobale when empty.
		If IsNt(C_sede_1) Then C_sede_1 = Id_SedeGlobale
		rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		rrcd0.MoveFirst()
		' The loop stops on the first row whose id equals the stored project, so idsede is read
		' from that row.
		Do Until rrcd0.EOF
			If rrcd0.Fields("id").Value = C_ProgettoRendiconto Then Exit Do
			rrcd0.MoveNext()
		Loop 
		C_SedeCompetenza = rrcd0.Fields("idsede").Value
		rrcd0.Close()
		rrcd0.Open("Select * from elencosedi where idsede=" & C_SedeCompetenza, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		If Not rrcd0.EOF Then
			ComboSede.Text = rrcd0.Fields("Città").Value
		End If
		rrcd0.Close()
		' The busy cursor is shown while the currency list loads and is restored at the end of the
		' handler.
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		Call CaricaCB(DataCombo3, StringaCaricaValute(C_SedeCompetenza), "descrizione", "id")
		
		' For project 10000001 the currency list is reloaded from the global sede, replacing the
		' list just loaded from the project's sede.
		If C_ProgettoRendiconto = 10000001 Then
			Call CaricaCB(DataCombo3, StringaCaricaValute(Id_SedeGlobale), "descrizione", "id")
		End If
		On Error Resume Next
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	''' <summary>
	''' Stores the bank account and enables Command1. If no contact is stored and any of the three
	''' accounts needs a contact or badge according to F_UsaContatto or F_UsaBadge, focus goes to
	''' the contact combo. Command1_Click repeats the same six checks.
	''' </summary>
	Private Sub DCBanca1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBanca1.SelectionChangeCommitted
		Dim mBook As Object
		
		If DCBanca1.SelectedValue Is Nothing Then Exit Sub
		
		mBook = DCBanca1.SelectedValue
		C_contobanca = mBook
		
		DCBanca1.Text = DCBanca1.GetItemText(DCBanca1.SelectedItem)
		Command1.Enabled = True
		If IsNt(C_Contatto) And F_UsaContatto(F_AvereIntroitiDonor) Then
			DataCombo2.Focus()
		ElseIf IsNt(C_Contatto) And F_UsaContatto(F_DareIntroitiDonor) Then 
			DataCombo2.Focus()
		ElseIf IsNt(C_Contatto) And F_UsaContatto(Id_ContoIntroiti) Then 
			DataCombo2.Focus()
		ElseIf IsNt(C_Contatto) And F_UsaBadge(F_AvereIntroitiDonor) Then 
			DataCombo2.Focus()
		ElseIf IsNt(C_Contatto) And F_UsaBadge(F_DareIntroitiDonor) Then 
			DataCombo2.Focus()
		ElseIf IsNt(C_Contatto) And F_UsaBadge(Id_ContoIntroiti) Then 
			DataCombo2.Focus()
		Else
			Command1.Enabled = True
			Command1.Focus()
		End If
	End Sub
	
	Private Sub DCBanca1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBanca1.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			' Enter or Tab does nothing until a bank account has been stored.
			If IsNt(C_contobanca) Then Exit Sub
			If IsNt(C_Contatto) And F_UsaContatto(F_AvereIntroitiDonor) Then
				DataCombo2.Focus()
			ElseIf IsNt(C_Contatto) And F_UsaContatto(F_DareIntroitiDonor) Then 
				DataCombo2.Focus()
			ElseIf IsNt(C_Contatto) And F_UsaContatto(Id_ContoIntroiti) Then 
				DataCombo2.Focus()
			ElseIf IsNt(C_Contatto) And F_UsaBadge(F_AvereIntroitiDonor) Then 
				DataCombo2.Focus()
			ElseIf IsNt(C_Contatto) And F_UsaBadge(F_DareIntroitiDonor) Then 
				DataCombo2.Focus()
			ElseIf IsNt(C_Contatto) And F_UsaBadge(Id_ContoIntroiti) Then 
				DataCombo2.Focus()
			Else
				Command1.Enabled = True
				Command1.Focus()
			End If
		End If
	End Sub
	
	''' <summary>
	''' A manual sede choice also resets the administrative sede to the same value, discarding any
	''' earlier ComboSedeAmm choice.
	''' </summary>
	Private Sub ComboSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSede.SelectionChangeCommitted
		Dim mBook As Object
		
		If ComboSede.SelectedValue Is Nothing Then Exit Sub
		
		mBook = ComboSede.SelectedValue
		C_SedeCompetenza = mBook
		
		ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)
		C_SedeAmm = C_SedeCompetenza
		ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
		If UsaSedeAmm Then
			ComboSedeAmm.Enabled = True
			ComboSedeAmm.Enabled = True
			ComboSedeAmm.Focus()
		Else
			
			ComboSedeAmm.Enabled = True
			ComboSedeAmm.Enabled = False
			DataCombo3.Focus()
			
		End If
	End Sub
	
	''' <summary>
	''' On entering the combo, a project above 10000001 overwrites the sede with the project's own
	''' sede and may move focus away. Any other project resets both sedi to Id_SedeGlobale. A manual
	''' choice therefore only survives if it is made after this handler runs.
	''' </summary>
	Private Sub ComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Enter
		
		If Not IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
			C_SedeCompetenza = Sede_progetto(C_ProgettoRendiconto)
			
			C_SedeAmm = C_SedeCompetenza
			ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
			ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
			If UsaSedeAmm Then
				ComboSedeAmm.Enabled = True
				ComboSedeAmm.Enabled = True
				ComboSedeAmm.Focus()
			Else
				
				ComboSedeAmm.Enabled = True
				ComboSedeAmm.Enabled = False
				DataCombo3.Focus()
				
			End If
		Else
			C_SedeCompetenza = Id_SedeGlobale
			C_SedeAmm = C_SedeCompetenza
			ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
			ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
		End If
		
	End Sub
	
	Private Sub ComboSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			' Focus moves to the currency combo only once a competence sede is stored.
			If Not IsNt(C_SedeCompetenza) Then DataCombo3.Focus()
		End If
	End Sub
	
	Private Sub ComboSedeAmm_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted
		Dim mBook As Object
		
		If ComboSedeAmm.SelectedValue Is Nothing Then Exit Sub
		
		mBook = ComboSedeAmm.SelectedValue
		' Only the administrative sede changes here. C_SedeCompetenza keeps the project's or the
		' user's choice.
		C_SedeAmm = mBook
		
		ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)
		DataCombo3.Enabled = True
		DataCombo3.Focus()
	End Sub
	
	Private Sub ComboSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm.Enter
		' Selecting the whole text lets typing replace the current city.
		ComboSedeAmm.Select(0, Len(ComboSedeAmm.Text))
	End Sub
	Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			If Not IsNt(C_SedeAmm) Then
				DataCombo3.Enabled = True
				DataCombo3.Focus()
			End If
		End If
	End Sub
	
	''' <summary>
	''' Checks run in a fixed order (date, bank, project, transfer account, contact, description,
	''' then date and amounts), and focus goes to the first missing field. When C_ContoTransfers is
	''' empty the handler exits with no message and no focus change.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		If Not IsDate(Iddate.Text) Then
			Iddate.Focus()
			Exit Sub
		ElseIf IsNt(C_contobanca) Then 
			DCBanca1.Focus()
			Exit Sub
		ElseIf IsNt(C_ProgettoRendiconto) Then 
			DcProgetto.Focus()
			Exit Sub
		ElseIf IsNt(C_ContoTransfers) Then 
			Exit Sub
		ElseIf IsNt(C_Contatto) And F_UsaContatto(F_AvereIntroitiDonor) Then 
			DataCombo2.Focus()
			Exit Sub
		ElseIf IsNt(C_Contatto) And F_UsaContatto(F_DareIntroitiDonor) Then 
			DataCombo2.Focus()
			Exit Sub
		ElseIf IsNt(C_Contatto) And F_UsaContatto(Id_ContoIntroiti) Then 
			DataCombo2.Focus()
			Exit Sub
		ElseIf IsNt(C_Contatto) And F_UsaBadge(F_AvereIntroitiDonor) Then 
			DataCombo2.Focus()
			Exit Sub
		ElseIf IsNt(C_Contatto) And F_UsaBadge(F_DareIntroitiDonor) Then 
			DataCombo2.Focus()
			Exit Sub
		ElseIf IsNt(C_Contatto) And F_UsaBadge(Id_ContoIntroiti) Then 
			DataCombo2.Focus()
			Exit Sub
		ElseIf IsNt(Description.Text) Then 
			Description.Focus()
			Exit Sub
		End If
		' Id_Progetto is assigned before the remaining checks, so it keeps the project id even if
		' a later check stops the save.
		Id_Progetto = C_ProgettoRendiconto
		If Not ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_ProgettoRendiconto, Id_SedeGlobale) Then
			Call MsgBox(S_WrongDate, MsgBoxStyle.Critical)
			Iddate.Focus()
			Exit Sub
		ElseIf Not IsNumeric(NetTransferred.Text) Then 
			Call MsgBox(S_WrongData, MsgBoxStyle.OkOnly)
			NetTransferred.Focus()
			Exit Sub
			
		ElseIf IsNt(C_Valuta_2) Then 
			Call MsgBox(S_WrongData, MsgBoxStyle.OkOnly)
			DataCombo3.Focus()
			Exit Sub
		ElseIf IsNt(NetTransferred.Text) Then 
			Call MsgBox(S_WrongData, MsgBoxStyle.OkOnly)
			NetTransferred.Focus()
			Exit Sub
		ElseIf Not IsNumeric(grossbirr.Text) And C_Valuta_2 > 1001 Then 
			Call MsgBox(S_WrongData, MsgBoxStyle.OkOnly)
			grossbirr.Focus()
			Exit Sub
		End If
		
		TblInput3 = "TransfersHQ"
		' A missing contact becomes 0, so F_Badge always receives a number.
		If IsNt(C_Contatto) Then C_Contatto = 0
		N_Badge = F_Badge(C_Contatto)
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		Call Aggiorna_LggIncassoInLoco()
		' A posting that failed (ErrIncasso) leaves the transfer number empty: nothing else is saved
		' and the entry stays on the form.
		If IsNt(Numerotransazione.Text) Then
			Me.Cursor = System.Windows.Forms.Cursors.Default
			Exit Sub
		End If
		
		' Saving runs only after the posting step has produced a transfer number.
		Call SalvataggioIncassoInLoco()
		
		
		Numerotransazione.Text = 0
		NumerotransazioneIncasso.Text = 0
		
		Id_Transferhq = 0
		Me.Cursor = System.Windows.Forms.Cursors.Default
		N_Badge = ""
		' When either of the forms e_Transferhq or TransfershqcambiaValutaIE is loaded, this form
		' closes. Otherwise the fields return to their "Seleziona" and "0,00" placeholders for a
		' new entry. This branch clears only the project and currency ids; the stored bank, sede
		' and contact ids keep their values.
		If IsLd("e_Transferhq") Then
			Me.Close()
		ElseIf IsLd("TransfershqcambiaValutaIE") Then 
			Me.Close()
		Else
			DcProgetto.Text = "Seleziona"
			DCBanca1.Text = "Seleziona"
			ComboSede.Text = "Seleziona"
			DataCombo3.Text = "Seleziona"
			Iddate.Text = ""
			C_ProgettoRendiconto = 0
			C_Valuta_2 = 0
			grossbirr.Text = "0,00"
			NetTransferred.Text = "0,00"
			Numerotransazione.Text = ""
			DataCombo2.Enabled = False
		End If
		
	End Sub
	
	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		Me.Close()
	End Sub
	
	Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted
		Dim mbook As Object
		
		If DataCombo2.SelectedValue Is Nothing Then Exit Sub
		
		' Errors from reading or converting the selected value are ignored for the rest of the
		' handler. The badge is refreshed and Command1 focused only when a contact was stored.
		On Error Resume Next
		DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
		mbook = DataCombo2.SelectedValue
		C_Contatto = mbook
		DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
		If Not IsNt(C_Contatto) Then
			N_Badge = F_Badge(C_Contatto)
			Command1.Enabled = True
			Command1.Focus()
		End If
	End Sub
	
	Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter
		With DataCombo2
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		' Only Enter (13) is handled here, not Tab.
		If KeyAscii = 13 Then
			On Error Resume Next
			If Not IsNt(C_Contatto) Then
				N_Badge = F_Badge(C_Contatto)
				Command1.Enabled = True
				Command1.Focus()
			End If
		End If
	End Sub
	
	Private Sub DataCombo3_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo3.SelectionChangeCommitted
		Dim mBook As Object
		
		If DataCombo3.SelectedValue Is Nothing Then Exit Sub
		
		mBook = DataCombo3.SelectedValue
		C_Valuta_2 = mBook
		
		DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)
		' Currency 1001 goes straight to the net amount. Any other currency goes first to
		' grossbirr, which Command1_Click requires to be numeric for ids above 1001.
		If C_Valuta_2 = 1001 Then
			NetTransferred.Focus()
		Else
			grossbirr.Focus()
		End If
	End Sub
End Class
