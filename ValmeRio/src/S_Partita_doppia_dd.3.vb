' Event handlers for the seat, account (DCBItem) and contact (DataCombo2) combos of a double-entry
' form. They share module-level state: C_Conto, C_IdGruppo_1, C_Contatto, Id_Badge, N_Badge and
' the Variabile_passaggio pair. The account is normally chosen before the contact, and the
' account's F_UsaBadge and IdContoLeggi results decide whether a contact is kept or cleared.
' Leaving the contact combo can recompute the account from the contact, so these values must stay
' in step with each other. Each handler moves focus forward: seat, then administrative seat or
' account, then contact, then Description.
Option Strict Off
Option Explicit On
Partial Friend Class S_Partita_doppia_dd
	Inherits System.Windows.Forms.Form

	Private Sub ComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Enter
		' Above project 10000001 the seat comes from the project and focus jumps ahead. For
		' example, 10000002 sets the seat, while 10000001 only selects the text so the user can
		' type over it.
		If (C_progetto_2 > 10000001) Then
			C_SedeCompetenza = Sede_progetto(C_progetto_2)
			ComboSede.text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
			' Id_SedeAmm is copied from the competence seat only when it is still unset and the
			' competence seat is set, so an administrative seat already chosen is kept.
			If IsNt(Id_SedeAmm) And IsNt(C_SedeCompetenza) = False Then Id_SedeAmm = C_SedeCompetenza
			ComboSede.text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
			ComboSedeAmm.text = CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)
			' UsaSedeAmm picks the next stop: the administrative seat combo, or straight to the
			' account combo.
			If UsaSedeAmm Then
				ComboSedeAmm.Focus()
			Else
				DCBItem.Focus()
			End If

			Exit Sub
		Else
			With ComboSede
				.Select(0, Len(.Text))
			End With
		End If
	End Sub

	Private Sub ComboSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		' Only Enter (13) and Tab (9) act; every other key is left to the combo.
		If KeyAscii <> 13 And KeyAscii <> 9 Then Exit Sub
		If IsNt(Id_SedeAmm) And IsNt(C_SedeCompetenza) = False Then Id_SedeAmm = C_SedeCompetenza
		ComboSedeAmm.text = CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)
		' Focus moves on only once a competence seat exists. Without one the user stays here.
		If IsNt(C_SedeCompetenza) = False Then
			If UsaSedeAmm = True Then
				ComboSedeAmm.Focus()
			Else
				Data.Focus()
			End If
		End If
	End Sub

	Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted
		If DataCombo2.SelectedValue Is Nothing Then Exit Sub
		' The stored id drives every later lookup. The display is then rewritten to the bare
		' company name, dropping the badge suffix shown in the list.
		C_Contatto = DataCombo2.SelectedValue
		DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
		DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)

		Description.Enabled = True

		Description.Focus()
	End Sub

	Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter
		' With an account set, badge accounts list every contact. The current entry is then
		' resolved in order: N_Badge first, then C_Contatto, then P_BadgeOri.
		If IsNt(C_Conto) = False Then
			If F_UsaBadge(C_Conto) Then
				sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà  " & "From contatti ORDER BY NomeSocietà  + ' ' + Badge"
				CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")
				If IsNt(N_Badge) = False Then
					DataCombo2.text = CaricaLikeValore("contatti", "NomeSocietà  + ' ' + Badge", "badge", N_Badge)
				ElseIf IsNt(C_Contatto) = False Then
					Id_Badge = C_Contatto
					N_Badge = F_Badge(Id_Badge)
					DataCombo2.Text = CaricaValore("contatti", "nomesocietà + ' ' + badge", "idcontatto", C_Contatto)
				ElseIf IsNt(P_BadgeOri) = False Then
					Id_Badge = C_fornitore_2 'per stornare le partite
					N_Badge = P_BadgeOri
					DataCombo2.Text = CaricaLikeValore("contatti", "NomeSocietà  + ' ' + Badge", "badge", N_Badge)
				End If
			Else
				Variabile_passaggio = C_Conto
				Variabile_passaggio1 = C_IdGruppo_1
				If IsNt(C_Conto) = False Then
					DCBItem.text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
				End If
				sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà  " & "From contatti"
				' The F_IdTipo text is appended straight after "From contatti" and before ORDER
				' BY, so it must form a valid clause at that point.
				If IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) Then
					sql = sql & F_IdTipo(C_Conto)
				End If
				sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge "
				CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")

			End If
			If IsNt(C_Contatto) = False Then DataCombo2.text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge ", "idcontatto", C_Contatto)
		Else
			' With no account, the pass-through pair is zeroed and the list is left unfiltered.
			Variabile_passaggio = 0
			Variabile_passaggio1 = 0
			If IsNt(C_Conto) = False Then
				DCBItem.text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
			End If
			sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà  " & "From contatti"
			sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge "
			CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")

			If IsNt(C_Contatto) = False Then
				DataCombo2.text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge ", "idcontatto", C_Contatto)
			End If
		End If


		With DataCombo2
			.Select(0, Len(.Text))
		End With

	End Sub


	Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		If KeyAscii = 13 Then
			' Enter shows the name alone and passes control to Description, matching
			' SelectionChangeCommitted.
			DataCombo2.text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
			Description.Enabled = True
			Description.Focus()

		End If
	End Sub

	Private Sub DataCombo2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo2.KeyUp
		' F3 sets Ripeti, opens anagrafica and hides this form. Delete clears the contact and
		' badge state. F8 rebuilds the list from the typed text.
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F3 And eventArgs.Shift = 0 Then
			Ripeti = True
			Id_Fornitore = 0

			LoadForm("anagrafica", True)
			Me.Hide()
		Else

			If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
				C_Contatto = 0
				Id_Fornitore = 0
				N_Badge = 0
				Id_Badge = 0

				DataCombo2.text = ""
			End If
			If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then

				sql = "SELECT  "
				sql = sql & vbCrLf & " IdContatto, "
				sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
				sql = sql & vbCrLf & " From contatti "
				sql = sql & vbCrLf & " where "
				' The typed text goes through Controlla_Likestringa before being placed in each
				' pattern. For example, "Ros" lists contacts whose name, badge or name plus badge
				' contains "Ros".
				sql = sql & vbCrLf & " nomesocietà like '%" & Controlla_Likestringa(DataCombo2.Text) & "%' "
				sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(DataCombo2.Text) & "%' "
				sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(DataCombo2.Text) & "%' "
				sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"

				CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")

				' From here on, errors are ignored so that a failed lookup for an unset contact
				' does not stop the handler.
				On Error Resume Next
				DataCombo2.text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
			End If
		End If
	End Sub

	Private Sub DataCombo2_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Leave
		If IsNt(C_Conto) = False Then
			On Error Resume Next
			' The budget is loaded only for accounts whose Idmastro is 4; otherwise it shows 0.
			' The amount spent is totalled by contact when one is set, and otherwise by account
			' and project.
			rrcd0.Open("select * from conti where idconto= " & C_Conto, cn, 1, 2)
			S_budget.Text = CStr(0)
			If rrcd0.Fields("Idmastro").Value = 4 Then
				S_budget.Text = FormatNumber(Valore_budget(C_progetto_2, C_Conto), 2)
			End If
			rrcd0.Close()

			If IsNt(C_Contatto) = False Then
				Saldo1.Text = FormatNumber(Speso_budget(C_Contatto, 0, 0, 0, 0), 2)
			Else

				Saldo1.Text = FormatNumber(Speso_budget(0, C_Conto, C_progetto_2, 0, 0), 2)

			End If
		End If

		If IsNt(C_Conto) = False Then

			' On badge accounts the contact is kept and its badge refreshed, and the handler stops
			' before the account can be re-derived.
			If F_UsaBadge(C_Conto) Then
				If IsNt(C_Contatto) = False Then
					Id_Badge = C_Contatto
					N_Badge = F_Badge(Id_Badge)
				End If
				DataCombo2.text = CaricaValore("contatti", "nomesocietà + ' ' + badge", "idcontatto", C_Contatto)
				DCBItem.text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)

				On Error Resume Next
				Exit Sub
			End If
		End If

		If IsNt(C_Contatto) = False Then
			' On other accounts a chosen contact overrides the account: the account is reread from
			' the contact and its linked group recomputed.
			C_Conto = IdContoRiLeggi(C_Contatto)
			C_IdGruppo_1 = Conto_Collegato(C_Conto)
			DCBItem.text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
			If IsNt(C_Conto) = False Then
				If IsNt(C_Contatto) = False Then
					Saldo1.Text = FormatNumber(Speso_budget(C_Contatto, 0, 0, 0, 0), 2)
				Else
					Saldo1.Text = FormatNumber(Speso_budget(0, C_Conto, C_progetto_2, 0, 0), 2)
				End If
			End If
		End If
		If IsNt(C_Conto) = False Then
			Variabile_passaggio = C_Conto
			Variabile_passaggio1 = C_IdGruppo_1
			' If the account neither uses badges nor passes IdContoLeggi, any contact is cleared,
			' because that account takes none.
			If (F_UsaBadge(C_Conto) = False) And Not (IdContoLeggi(Variabile_passaggio, Variabile_passaggio1)) Then
				Id_Badge = 0
				C_Contatto = 0
				N_Badge = ""
				DataCombo2.text = ""
			End If
		End If
	End Sub

	Private Sub DCBitem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		If KeyAscii = 13 Then
			' Enter applies the same rule as leaving the contact combo. A cleared contact sends
			' focus past the contact combo to Description.
			If IsNt(C_Conto) = False Then
				Variabile_passaggio = C_Conto
				Variabile_passaggio1 = C_IdGruppo_1
				If (F_UsaBadge(C_Conto) = False) And Not (IdContoLeggi(Variabile_passaggio, Variabile_passaggio1)) Then
					Id_Badge = 0
					C_Contatto = 0
					N_Badge = ""
					DataCombo2.text = ""
					Description.Focus()
					Exit Sub
				End If
			End If
			DataCombo2.Focus()
		End If
	End Sub

	Private Sub DCBitem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem.Enter
		With DCBItem
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub DCBitem_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCBItem.SelectionChangeCommitted
		If DCBItem.SelectedValue Is Nothing Then Exit Sub
		C_Conto = DCBItem.SelectedValue
		DCBItem.Text = DCBItem.GetItemText(DCBItem.SelectedItem)
		' The linked group must be refreshed before IdContoLeggi, which receives it through
		' Variabile_passaggio1.
		C_IdGruppo_1 = Conto_Collegato(C_Conto)
		If IsNt(C_Conto) = False Then
			Variabile_passaggio = C_Conto
			Variabile_passaggio1 = C_IdGruppo_1
			If (F_UsaBadge(C_Conto) = False) And Not (IdContoLeggi(Variabile_passaggio, Variabile_passaggio1)) Then
				Id_Badge = 0
				C_Contatto = 0
				N_Badge = ""
				DataCombo2.text = ""
				Description.Focus()
				Exit Sub
			End If
		End If
		' The contact combo is enabled only when the account can take a contact.
		DataCombo2.Enabled = True
		DataCombo2.Focus()
	End Sub

	Private Sub DCBItem_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCBItem.KeyUp
		' Delete clears only the account and its group. The contact is left in place until the
		' contact combo re-checks it.
		If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
			C_Conto = 0
			C_IdGruppo_1 = 0
		End If
	End Sub
End Class
