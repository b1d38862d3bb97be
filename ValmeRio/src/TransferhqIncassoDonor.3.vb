' Drives a keyboard-first entry form that records a donor income transfer. The user enters a date,
' then picks a project, the competent and administrative seats and a currency, then enters
' amounts, a description, a bank account and, when the accounts call for it, a contact. Each
' combo's commit handler, and its Enter/Tab key handler, copies the chosen id into a shared field
' (C_ProgettoRendiconto, C_SedeCompetenza, C_SedeAmm, C_Valuta_2, C_contobanca, C_Contatto) and
' moves focus to the next control, so the fields fill in that order. Leaving the project combo
' looks up the project's seat and reloads the currency list for it. Command1_Click re-checks every
' field in order, sends focus back to the first one that is missing, and only then calls the save
' routines.
Option Strict Off
Option Explicit On
Partial Friend Class TransferhqIncassoDonor
	Inherits System.Windows.Forms.Form
	
	
	Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcProgetto.SelectionChangeCommitted
		
		
		' A commit with no selected item leaves every shared field unchanged.
		If DcProgetto.SelectedValue Is Nothing Then Exit Sub
		
		C_ProgettoRendiconto = CDbl(DcProgetto.SelectedValue)
		' Sets the text from the committed item so the displayed title matches the id just stored.
		DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)
		
		Frame4.Enabled = True
		' Project ids above 10000001 go through the date check and skip the seat combo. Lower ids
		' enable ComboSede so a seat can be chosen. For example, id 10000002 takes the first
		' branch and id 500 takes the second.
		If C_ProgettoRendiconto > 10000001 Then
			
			If Not ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_ProgettoRendiconto, Id_SedeGlobale) Then
				MsgBox(S_WrongDate, MsgBoxStyle.Critical)
				Iddate.Focus()
				Exit Sub
			End If
			If UsaSedeAmm Then
				ComboSedeAmm.Focus()
			Else
				DataCombo3.Focus()
			End If
			
		Else
			If IsNt(C_SedeCompetenza) Then
				ComboSede.Enabled = True
				ComboSede.Focus()
			Else
				ComboSede.Enabled = True
				If UsaSedeAmm Then
					ComboSedeAmm.Focus()
				Else
					DataCombo3.Focus()
				End If
			End If
		End If
		
		' Runs after every path that reaches the end of the handler. A failed date check exits
		' before this call, so the account list is not reloaded.
		Carica_Conti
	End Sub
	
	Private Sub DcProgetto_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DcProgetto.Enter
		
		' Only a parseable date lets the user into the project combo. Otherwise focus is pushed
		' back to the date box.
		If Not IsDate(Iddate.Text) Then
			Iddate.Focus()
			Exit Sub
		End If
		
		Val_Data = Iddate.Text
		' Formatta_data sets valida. When it is set, the text left in Val_Data is written back
		' into Iddate before the definitive-date check.
		Formatta_data(Val_Data, valida)
		' An invalid date that is not empty is selected as a whole, so the next keystroke replaces
		' it.
		If Not (valida) And Not IsNt(Val_Data) Then
			With Iddate
				.SelectionStart = 0
				.SelectionLength = Len(.Text)
			End With
			Iddate.Focus()
			Exit Sub
		ElseIf valida Then
			Iddate.Text = Val_Data
			If DataDefinitivaLeggi(CDate(Iddate.Text)) Then
			Else
				MsgBox(S_WrongDate, MsgBoxStyle.Exclamation)
				Iddate.Focus()
				Exit Sub
			End If
			DcProgetto.Focus()
			Exit Sub
		End If
	End Sub
	
	Private Sub DcProgetto_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
		' Key codes 13 and 9 are Enter and Tab. They follow the same threshold as the commit
		' handler but without the date check.
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			Frame4.Enabled = True

			If C_ProgettoRendiconto > 10000001 Then
				DataCombo3.Focus()
			Else
				If IsNt(C_SedeCompetenza) Then
					ComboSede.Enabled = True
					ComboSede.Focus()
				Else

					DataCombo3.Focus()
				End If
			End If

		End If
	End Sub
	
	Private Sub DcProgetto_KeyUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto.KeyUp
		Dim Shift As Boolean = eventArgs.Shift
		Dim KeyCode As Short = eventArgs.KeyCode
		' Delete clears only the stored project id. The combo text stays as typed.
		If KeyCode = System.Windows.Forms.Keys.Delete And Shift = 0 Then
			C_ProgettoRendiconto = 0
		End If
		' F8 filters projects whose short title contains the typed text and keeps only those not
		' closed (chiuso 0 or null).
		If KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then
			sql = "Select id,titolobreve from progetti"
			
			' The query just built has no where clause, so this branch always appends " where "
			' and jumps past " and ". The title filter then follows directly.
			If InStr(1, sql, "where") Then
			Else
				sql = sql & vbCrLf & " where "
				GoTo lBL_Where_7_2020
			End If
			
			sql = sql & vbCrLf & " and "
lBL_Where_7_2020:
			
			sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DcProgetto.Text) & "%' "
			sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
			
			CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
			
			' From here on, errors are ignored for the rest of the handler, so a failed title
			' lookup does not stop it. The combo text is then refilled from the current id and
			' fully selected.
			On Error Resume Next
			DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
			With DcProgetto
				.SelectionStart = 0
				.SelectionLength = Len(.Text)
			End With
			
		End If
		' F9 reloads every project, closed ones included, sorted by short title.
		If KeyCode = System.Windows.Forms.Keys.F9 And Shift = 0 Then
			
			sql = "Select id,titolobreve from progetti"
			sql = sql & vbCrLf & "    order by titolobreve"
			
			CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
			
			On Error Resume Next
			DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
			With DcProgetto
				.SelectionStart = 0
				.SelectionLength = Len(.Text)
			End With
			
		End If
	End Sub
	
	Private Sub DcProgetto_Leave(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DcProgetto.Leave
		Dim RsDonatori As ADODB.Recordset
		' Runs only once a project id has been stored. It fills C_SedeCompetenza, the seat name
		' and the currency list from that project.
		If Not IsNt(C_ProgettoRendiconto) Then
			
			TblInput = "select * from Progetti where id = " & C_ProgettoRendiconto
			
			' C_sede_1 falls back to the global seat id when no seat has been set yet.
			If IsNt(C_sede_1) Then
				C_sede_1 = Id_SedeGlobale
			End If
			
			RsDonatori = New ADODB.Recordset
			RsDonatori.Open(TblInput, cn, 1, 2)
			
			' The query already filters by id. The loop stops on the first matching row, whose
			' idsede becomes the competent seat.
			Do While Not RsDonatori.EOF
				If RsDonatori.Fields("id").Value = C_ProgettoRendiconto Then
					Exit Do
				End If
				RsDonatori.MoveNext()
			Loop
			
			C_SedeCompetenza = RsDonatori.Fields("idsede").Value
			
			RsDonatori.Close()
			
			' The same recordset is reused to read the seat's city name for display. If no seat
			' row exists, ComboSede keeps its text.
			RsDonatori.Open("Select * from elencosedi where idsede=" & C_SedeCompetenza, cn, 1, 2)
			If Not RsDonatori.EOF Then
				ComboSede.Text = RsDonatori.Fields("Città").Value
			End If
			RsDonatori.Close()
			
			
			Me.Cursor = System.Windows.Forms.Cursors.AppStarting
			
			' The currency list depends on the competent seat, so it is reloaded each time the
			' project combo is left.
			CaricaCB(DataCombo3, StringaCaricaValute(C_SedeCompetenza), "descrizione", "id")
			
			On Error Resume Next
			Me.Cursor = System.Windows.Forms.Cursors.Default
		End If
	End Sub
	
	
	Private Sub DCBItem2_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCBItem2.SelectionChangeCommitted
		
		If DCBItem2.SelectedValue Is Nothing Then Exit Sub
		C_contobanca = CDbl(DCBItem2.SelectedValue)
		DCBItem2.Text = DCBItem2.GetItemText(DCBItem2.SelectedItem)
		
		' Six checks, three accounts each tested with F_UsaContatto and then F_UsaBadge. The first
		' that returns true enables the contact combo. If none does, focus goes straight to the
		' save button.
		If F_UsaContatto(F_AvereIntroitiDonor) Then
			DataCombo2.Enabled = True
			DataCombo2.Focus()
			
		ElseIf F_UsaContatto(F_DareIntroitiDonor) Then
			DataCombo2.Enabled = True
			DataCombo2.Focus()
		ElseIf F_UsaContatto(Id_ContoIntroiti) Then
			DataCombo2.Enabled = True
			DataCombo2.Focus()
		ElseIf F_UsaBadge(F_AvereIntroitiDonor) Then
			DataCombo2.Enabled = True
			DataCombo2.Focus()
		ElseIf F_UsaBadge(F_DareIntroitiDonor) Then
			DataCombo2.Enabled = True
			DataCombo2.Focus()
		ElseIf F_UsaBadge(Id_ContoIntroiti) Then
			DataCombo2.Enabled = True
			DataCombo2.Focus()
		Else
			Command1.Enabled = True
			Command1.Focus()
		End If
	End Sub
	
	Private Sub DCBItem2_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem2.KeyPress
		
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			' Enter or Tab advances only once a bank account id has been committed.
			If Not IsNt(C_contobanca) Then
				
				If F_UsaContatto(F_AvereIntroitiDonor) Then
					DataCombo2.Enabled = True
					DataCombo2.Focus()
				ElseIf F_UsaContatto(F_DareIntroitiDonor) Then
					DataCombo2.Enabled = True
					DataCombo2.Focus()
				ElseIf F_UsaContatto(Id_ContoIntroiti) Then
					DataCombo2.Enabled = True
					DataCombo2.Focus()
				ElseIf F_UsaBadge(F_AvereIntroitiDonor) Then
					DataCombo2.Enabled = True
					DataCombo2.Focus()
				ElseIf F_UsaBadge(F_DareIntroitiDonor) Then
					DataCombo2.Enabled = True
					DataCombo2.Focus()
				ElseIf F_UsaBadge(Id_ContoIntroiti) Then
					DataCombo2.Enabled = True
					DataCombo2.Focus()
				Else
					Command1.Enabled = True
					Command1.Focus()
				End If
				
			End If
		End If
	End Sub
	
	
	Private Sub ComboSede_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboSede.SelectionChangeCommitted
		
		If ComboSede.SelectedValue Is Nothing Then Exit Sub
		C_SedeCompetenza = CDbl(ComboSede.SelectedValue)
		ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)
		' The administrative seat defaults to the competent seat only when it is still empty, so
		' an earlier explicit choice is kept.
		If IsNt(C_SedeAmm) And Not IsNt(C_SedeCompetenza) Then
			C_SedeAmm = C_SedeCompetenza
			ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
		End If

		If UsaSedeAmm Then
			ComboSedeAmm.Focus()

		Else

			DataCombo3.Focus()
		End If
	End Sub
	
	Private Sub ComboSede_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles ComboSede.Enter
		
		' For projects above the threshold, the seat comes from Sede_progetto instead of the
		' combo, and focus jumps past ComboSede.
		If Not IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
			C_SedeCompetenza = Sede_progetto(C_ProgettoRendiconto)

			' Resetting C_SedeAmm to 0 discards any earlier administrative seat choice each time
			' the combo is entered for such a project.
			C_SedeAmm = 0
			If IsNt(C_SedeAmm) And Not IsNt(C_SedeCompetenza) Then
				C_SedeAmm = C_SedeCompetenza
				ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
			End If
			If UsaSedeAmm Then
				ComboSedeAmm.Focus()

			Else

				DataCombo3.Focus()
			End If

		End If


	End Sub
	
	Private Sub ComboSede_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			
			If IsNt(C_SedeAmm) And Not IsNt(C_SedeCompetenza) Then
				C_SedeAmm = C_SedeCompetenza
			End If
			If Not IsNt(C_SedeCompetenza) Then
				' Refreshes the administrative seat name even when C_SedeAmm was already set.
				ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
				If UsaSedeAmm Then
					ComboSedeAmm.Focus()

				Else

					DataCombo3.Focus()
				End If
			End If
		End If
	End Sub
	
	Private Sub ComboSedeAmm_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted
		
		If ComboSedeAmm.SelectedValue Is Nothing Then Exit Sub
		
		C_SedeAmm = CDbl(ComboSedeAmm.SelectedValue)
		ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)
		If Not IsNt(C_SedeAmm) Then
			DataCombo3.Focus()
		End If

	End Sub
	
	Private Sub ComboSedeAmm_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles ComboSedeAmm.Enter
		
		' Without a project there is nothing to attach a seat to, so focus returns to the project
		' combo.
		If IsNt(C_ProgettoRendiconto) Then
			DcProgetto.Focus()
			Exit Sub
		End If
		' An empty administrative seat defaults to the global seat id.
		If IsNt(C_SedeAmm) Then
			C_SedeAmm = Id_SedeGlobale
			ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
		End If
		With ComboSedeAmm
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
		
	End Sub
	
	Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			If Not IsNt(C_SedeAmm) Then
				DataCombo3.Focus()
			End If
		End If
	End Sub
	
	Private Sub Command1_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command1.Click
		
		If Not IsDate(Iddate.Text) Then
			Iddate.Focus()
			Exit Sub
		End If
		If IsNt(C_ProgettoRendiconto) Then
			DcProgetto.Focus()
			Exit Sub
		End If
		' A missing C_ContoTransfers exits silently, with no message and no focus change.
		If IsNt(C_ContoTransfers) Then
			Exit Sub
		End If

		' The contact is required under the same six account checks that enabled DataCombo2.
		If IsNt(C_Contatto) And F_UsaContatto(F_AvereIntroitiDonor) Then
			DataCombo2.Focus()
			Exit Sub
		End If
		If IsNt(C_Contatto) And F_UsaContatto(F_DareIntroitiDonor) Then
			DataCombo2.Focus()
			Exit Sub
		End If
		
		If IsNt(C_Contatto) And F_UsaContatto(Id_ContoIntroiti) Then
			DataCombo2.Focus()
			Exit Sub
		End If
		If IsNt(C_Contatto) And F_UsaBadge(F_AvereIntroitiDonor) Then
			DataCombo2.Focus()
			Exit Sub
		End If
		If IsNt(C_Contatto) And F_UsaBadge(F_DareIntroitiDonor) Then
			DataCombo2.Focus()
			Exit Sub
		End If
		If IsNt(C_Contatto) And F_UsaBadge(Id_ContoIntroiti) Then
			DataCombo2.Focus()
			Exit Sub
		End If
		
		
		
		If IsNt(C_contobanca) Then
			DCBItem2.Focus()
			Exit Sub
		End If
		
		If IsNt(Description.Text) Then
			Description.Focus()
			Exit Sub
		End If
		' Id_Progetto is set before the date check and the save routines, which run later in this
		' handler.
		Id_Progetto = C_ProgettoRendiconto
		If Not ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_ProgettoRendiconto, Id_SedeGlobale) Then
			MsgBox(S_WrongDate, MsgBoxStyle.Critical)
			Iddate.Focus()
			Exit Sub
		End If
		' The net amount must be present and numeric. Both failures show the same incomplete
		' message.
		If IsNt(NetTransferred.Text) Then
			MsgBox(S_NonCompleto)
			NetTransferred.Focus()
			Exit Sub
		End If
		If Not IsNumeric(NetTransferred.Text) Then
			MsgBox(S_NonCompleto)
			NetTransferred.Focus()
			Exit Sub
		End If
		
		
		If IsDBNull(C_Contatto) Then C_Contatto = 0
		N_Badge = F_Badge(C_Contatto)
		If IsNt(C_Valuta_2) Then
			MsgBox(S_NonCompleto)
			DataCombo3.Focus()
			Exit Sub
		End If
		' The gross amount is checked only for currency ids above 1001. For example, 1001 skips
		' the check and 1002 requires a numeric value.
		If Not IsNumeric(grossbirr.Text) And C_Valuta_2 > 1001 Then
			MsgBox(S_NonCompleto)
			grossbirr.Focus()
			Exit Sub
		End If
		
		' The table name is set before the update and save calls. Aggiorna_LggIncassoDonor runs
		' before SalvataggioIncassoDonor.
		TblInput3 = "TransfersHQ"
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		Call Aggiorna_LggIncassoDonor
		Call SalvataggioIncassoDonor
		' Clears the transaction number and id so the next entry does not carry the previous
		' transaction.
		Numerotransazione.Text = 0
		Id_Transferhq = 0
		Me.Cursor = System.Windows.Forms.Cursors.Default

		' If either of the two named forms is loaded, this form closes after saving. Otherwise
		' every field is reset for another entry.
		If TreatForms.IsLd("e_Transferhq") Then
			Me.Close()
		ElseIf TreatForms.IsLd("TransfershqcambiaValutaie") Then
			Me.Close()
		Else
			DcProgetto.Text = "Seleziona"
			DCBItem2.Text = "Seleziona"
			ComboSede.Text = "Seleziona"
			ComboSedeAmm.Text = "Seleziona"

			DataCombo3.Text = "Seleziona"
			DataCombo2.Text = ""
			Iddate.Text = ""
			C_ProgettoRendiconto = 0
			C_Valuta_2 = 0
			C_SedeAmm = 0
			C_SedeCompetenza = 0
			C_Contatto = 0
			' Amount boxes are reset to "0,00", which uses a comma as the decimal separator.
			grossbirr.Text = "0,00"
			NetTransferred.Text = "0,00"

			Numerotransazione.Text = ""
			DataCombo2.Enabled = True
			N_Badge = ""
		End If
	End Sub
	
	Private Sub Command4_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command4.Click
		
		

		Me.Close()
	End Sub
	Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted
		
		If DataCombo2.SelectedValue Is Nothing Then Exit Sub
		
		' Errors from the conversion or the badge lookup are ignored, so a bad value leaves the
		' earlier contact in place.
		On Error Resume Next

		C_Contatto = CDbl(DataCombo2.SelectedValue)
		DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
		If Not IsNt(C_Contatto) Then
			N_Badge = F_Badge(C_Contatto)
			Command1.Enabled = True
			Command1.Focus()
		End If

	End Sub
	
	Private Sub DataCombo2_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DataCombo2.Enter
		With DataCombo2
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
		Exit Sub
	End Sub
	
	Private Sub DataCombo2_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
		' Unlike the other combos, only Enter (13) advances here, not Tab.
		If Asc(e.KeyChar) = 13 Then
			
			On Error Resume Next
			If Not IsNt(C_Contatto) Then
				N_Badge = F_Badge(C_Contatto)
				Command1.Enabled = True
				Command1.Focus()
			End If
		End If
	End Sub
	
	
	Private Sub DataCombo3_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataCombo3.SelectionChangeCommitted

		If DataCombo3.SelectedValue Is Nothing Then Exit Sub

		' Committing a currency sends focus to the gross amount, which Command1_Click requires for
		' ids above 1001.
		C_Valuta_2 = CDbl(DataCombo3.SelectedValue)
		DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)

		grossbirr.Focus()

	End Sub
	
	Private Sub DataCombo3_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo3.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			If Not IsNt(C_Valuta_2) Then
				grossbirr.Focus()
			End If
		End If
	End Sub
	
	Private Sub Description_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Description.Enter
		With Description
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
		
	End Sub
	
	Private Sub Description_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Description.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			' An empty description keeps focus on the box. Otherwise Enter or Tab moves to the
			' bank account combo.
			If Not IsNt(Description.Text) Then
				DCBItem2.Focus()
			End If
		End If
		' The key character is written back unchanged, and it is marked handled only when its code
		' is 0.
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
End Class
