' A keyboard-driven entry sequence for one payroll envelope. Pressing Enter (or Tab, where
' handled) in a field tidies its numeric text through ControllaVirgola and FormatNumber, often
' recalculates with Totale_busta, and moves focus to the next field. Form-level state ties the
' handlers together: ImportoConVirgola serves as a scratch buffer for amounts, and Cd_conto,
' C_spese, C_Contatto, C_SedeCompetenza, C_SedeAmm and ArrContoIrpef0 to ArrContoIrpef7 carry the
' current selections. Command2 is enabled only from ArrAttuale; its click validates the
' selections, calls Registra, and then clears the form and the temporary envelope tables.
Option Strict Off
Option Explicit On
Partial Friend Class Gestionebustepagadipendentiinserimento_14
	Inherits System.Windows.Forms.Form

	Private Sub AlInail_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AlInail.KeyPress
		' KeyAscii 9 is Tab and 13 is Enter. Every KeyPress handler here compares against these
		' codes.
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Tab fills in missing defaults and keeps focus on AlInail, but it does not recompute
		' TotaleInail. Only Enter does that.
		If KeyAscii = 9 Then
			eventArgs.Handled = True
			If IsNothing.IsNt(QuotaInail.Text) Then
				QuotaInail.Text = 1
			End If
			If IsNothing.IsNt(AlInail.Text) Then
				AlInail.Text = 1
			End If
			AlInail.Focus()
			KeyAscii = 0
		End If
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			If IsNothing.IsNt(QuotaInail.Text) Then
				QuotaInail.Text = 1
			End If
			If IsNothing.IsNt(AlInail.Text) Then
				AlInail.Text = 1
			End If

			' A rate that is not numeric becomes 0 with three decimals, so the CDbl calls below do
			' not fail.
			If Not IsNumeric(AlInail.Text) Then
				AlInail.Text = FormatNumber(0, 3)
			End If
			ImportoConVirgola = AlInail.Text
			ControllaVirgola(ImportoConVirgola)

			If IsNothing.IsNt(TotaleInail.Text) Then
				TotaleInail.Text = "0,00"
			End If
			If IsNothing.IsNt(ImponibileInail.Text) Then
				ImponibileInail.Text = "0,00"
			End If
			If IsNothing.IsNt(InailDipendente.Text) Then
				InailDipendente.Text = "0,00"
			End If

			AlInail.Text = FormatNumber(ImportoConVirgola, 3)

			' The total is the taxable base times the rate as a percentage, rounded to 2 places.
			' For example, 1500,00 at 0,500 gives 1500 × 0,5 / 100 = 7,50.
			TotaleInail.Text = FormatNumber(System.Math.Round((CDbl(ImponibileInail.Text) + 0) * (CDbl(AlInail.Text) + 0) / 100, 2), 2)

			QuotaInail.Focus()
		End If
	End Sub
	Private Sub AltreTrattenute_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AltreTrattenute.Enter
		With AltreTrattenute
			' The whole text is selected on entry, so typing replaces the old value.
			.Select(0, Len(.Text))
		End With
	End Sub
	Private Sub AltreTrattenute_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AltreTrattenute.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Enter and Tab both commit here. A non-numeric value is replaced by 0,00 before focus
		' moves to ArrPrecedente.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			If IsNumeric(AltreTrattenute.Text) Then
				ImportoConVirgola = AltreTrattenute.Text
				ControllaVirgola(ImportoConVirgola)
				AltreTrattenute.Text = FormatNumber(ImportoConVirgola, 2)
			Else
				AltreTrattenute.Text = FormatNumber(0, 2)
			End If
			ArrPrecedente.Focus()
		End If
	End Sub
	Private Sub ArrAttuale_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ArrAttuale.Enter
		' The rounding amount is filled in only when the field is empty, so a value the user typed
		' is kept.
		If IsNothing.IsNt(ArrAttuale.Text) Then
			' The net pay is rounded to whole units and the unrounded net is subtracted. For
			' 1234,56 this gives 1235 − 1234,56 = 0,44, and for 1234,40 it gives −0,40. Math.Round
			' rounds midpoints to even by default, so 1234,50 gives 1234 and −0,50.
			ArrAttuale.Text = Math.Round(CDbl(NettoInBusta.Text) + 0, 0)
			ArrAttuale.Text = Math.Round(CDbl(ArrAttuale.Text) - CDbl(NettoInBusta.Text) + 0, 2)
			ArrAttuale.Text = FormatNumber(ArrAttuale.Text, 2)
		End If
		With ArrAttuale
			.Select(0, Len(.Text))
		End With
	End Sub
	Private Sub ArrAttuale_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ArrAttuale.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			If IsNumeric(ArrAttuale.Text) Then
				ImportoConVirgola = ArrAttuale.Text
				ControllaVirgola(ImportoConVirgola)
				ArrAttuale.Text = FormatNumber(ImportoConVirgola, 2)
			Else
				ArrAttuale.Text = FormatNumber(0, 2)
			End If
			' This Enter is the last step of the Acconti → AltreTrattenute → ArrPrecedente →
			' ArrAttuale chain. Totals are recalculated before Command2 is enabled and focused.
			Totale_busta()
			Command2.Enabled = True
			Command2.Focus()

		End If
	End Sub
	Private Sub ArrPrecedente_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ArrPrecedente.Enter
		With ArrPrecedente
			.Select(0, Len(.Text))
		End With
	End Sub
	Private Sub ArrPrecedente_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ArrPrecedente.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			If IsNumeric(ArrPrecedente.Text) Then
				ImportoConVirgola = ArrPrecedente.Text
				ControllaVirgola(ImportoConVirgola)
				ArrPrecedente.Text = FormatNumber(ImportoConVirgola, 2)
			Else
				ArrPrecedente.Text = FormatNumber(0, 2)
			End If
			Totale_busta()
			ArrAttuale.Focus()
		End If
	End Sub
	Private Sub Combo1_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo1.SelectedIndexChanged
		' Changing the selection recalculates totals at once, matching the Enter path in
		' Combo1_KeyPress.
		Totale_busta()
		Databusta.Focus()
	End Sub
	Private Sub Combo1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Combo1.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			Totale_busta()
			Databusta.Focus()
		End If
	End Sub
	Private Sub DCBItem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem.Enter

		' Errors raised while resizing the detail area are ignored, so entering the combo never
		' stops on them.
		On Error Resume Next

		Ridimensiona_dettaglio()

	End Sub
	Private Sub DCBItem_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBItem.SelectionChangeCommitted

		' A commit with no selected value leaves Cd_conto and the dependent fields unchanged.
		If DCBItem.SelectedValue Is Nothing Then
			Exit Sub
		End If

		Cd_conto = DCBItem.SelectedValue

		DCBItem.Text = DCBItem.GetItemText(DCBItem.SelectedItem)

		DCBItem.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
		' C_spese is taken from Conto_Collegato for the chosen account. Eurodepositi is unlocked
		' and made editable only after an account has been set.
		C_spese = Conto_Collegato(Cd_conto)
		Eurodepositi.Enabled = True
		Eurodepositi.ReadOnly = False
		Eurodepositi.Focus()

	End Sub
	Private Sub DCBItem_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem.KeyPress
		If Asc(e.KeyChar) = 9 Then

			' Tab moves on to InpsDipendente only when Controlla_progetti_busteTmp accepts the
			' lines for C_ProgettoRendiconto. Otherwise the user is warned and kept on DCBItem,
			' whose color is changed.
			If Controlla_primanota.Controlla_progetti_busteTmp(C_ProgettoRendiconto) = False Then
				MsgBox(S_WarnCambiaBLinesPerProg)

				On Error Resume Next
				Ridimensiona_dettaglio()
				DCBItem.BackColor = System.Drawing.ColorTranslator.FromOle(&HFF)
				DCBItem.Enabled = True
				DCBItem.Focus()
			Else
				InpsDipendente.Focus()
			End If

		ElseIf Asc(e.KeyChar) = 13 Then
			e.Handled = True
			' Enter advances to Eurodepositi only when an account is already held in Cd_conto.
			If Not IsNothing.IsNt(Cd_conto) Then
				C_spese = Conto_Collegato(Cd_conto)

				If Not IsNothing.IsNt(Cd_conto) Then
					Eurodepositi.Enabled = True
					Eurodepositi.ReadOnly = False
					Eurodepositi.Focus()
				End If

			End If

		End If
	End Sub
	Private Sub DCBItem_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCBItem.KeyUp
		' Shift is a Boolean, so comparing it with 0 means F5 without Shift. That key loads the
		' contact's account and shows its name using the SQL expression "nomeconto + ' ' +
		' contoreport".
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F5 And eventArgs.Shift = 0 Then
			Cd_conto = F_IdContoContatti(C_Contatto)
			DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", Cd_conto)

			C_spese = Conto_Collegato(Cd_conto)
			Eurodepositi.Enabled = True
			Eurodepositi.ReadOnly = False
			Eurodepositi.Focus()
		End If

	End Sub
	Private Sub DcProgetto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Enter
		' Focus is sent back to Databusta or DataReport while either is empty, which enforces the
		' date-first order.
		If IsNothing.IsNt(Databusta.Text) Then
			Databusta.Focus()
		ElseIf IsNothing.IsNt(DataReport.Text) Then
			DataReport.Focus()
		Else
			With DcProgetto
				.Select(0, Len(DcProgetto.Text))
			End With
		End If
	End Sub
	Private Sub Combo4_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo4.Leave
		' Prepara_inserimento runs before the resize, and only the resize is covered by On Error
		' Resume Next.
		Prepara_inserimento()

		On Error Resume Next

		Ridimensiona_dettaglio()

	End Sub
	Private Sub Acconti_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Acconti.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			If IsNumeric(Acconti.Text) Then
				ImportoConVirgola = Acconti.Text
				ControllaVirgola(ImportoConVirgola)
				Acconti.Text = FormatNumber(ImportoConVirgola, 2)
			Else
				Acconti.Text = FormatNumber(0, 2)
			End If
			Totale_busta()
			AltreTrattenute.Focus()
		End If
	End Sub
	Private Sub Combo1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo1.Enter
		' Combo1 cannot be used before a contact is chosen (C_Contatto = 0), so focus returns to
		' DataCombo1.
		If C_Contatto = 0 Then
			DataCombo1.Focus()
		End If
	End Sub
	Private Sub Combo1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Combo1.Leave
		If C_Contatto > 0 Then
			Databusta.Focus()
		End If
	End Sub
	Private Sub ComboSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSede.SelectionChangeCommitted

		If ComboSede.SelectedValue Is Nothing Then
			Exit Sub
		End If

		C_SedeCompetenza = ComboSede.SelectedValue

		ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)

		' The administrative site defaults to the competence site when it has none. Focus goes to
		' ComboSedeAmm only if UsaSedeAmm returns True.
		Prepara_inserimento()
		If Not IsNothing.IsNt(C_SedeCompetenza) Then
			If IsNothing.IsNt(C_SedeAmm) Then
				C_SedeAmm = C_SedeCompetenza
			End If
		End If
		ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
		If UsaSedeAmm() = True Then
			ComboSedeAmm.Focus()
		Else
			NrPr.Focus()
		End If
	End Sub
	''' <summary>
	''' Enter or Tab moves focus on only when C_SedeCompetenza is set. Otherwise focus stays on the
	''' combo.
	''' </summary>
	Private Sub ComboSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True
			Prepara_inserimento()
			If Not IsNothing.IsNt(C_SedeCompetenza) Then
				If IsNothing.IsNt(C_SedeAmm) Then
					C_SedeAmm = C_SedeCompetenza
					ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
				End If
				If UsaSedeAmm() = True Then
					ComboSedeAmm.Focus()
				Else
					NrPr.Focus()
				End If
			End If
		End If
	End Sub
	Private Sub ComboSedeAmm_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted

		If ComboSedeAmm.SelectedValue Is Nothing Then
			Exit Sub
		End If

		C_SedeAmm = ComboSedeAmm.SelectedValue

		ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)

		If Not IsNothing.IsNt(C_SedeAmm) Then
			NrPr.Focus()
		End If

	End Sub
	Private Sub ComboSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm.Enter
		' Without a project, entering this combo sends focus to DcProgetto first.
		If IsNothing.IsNt(C_ProgettoRendiconto) Then
			DcProgetto.Focus()
		Else
			If Not IsNothing.IsNt(C_SedeCompetenza) Then
				If IsNothing.IsNt(C_SedeAmm) Then
					C_SedeAmm = C_SedeCompetenza
					ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
				End If
			End If
			ComboSedeAmm.Select(0, Len(ComboSedeAmm.Text))

		End If
	End Sub
	Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			' Focus stays on the combo until an administrative site is set.
			If Not IsNothing.IsNt(C_SedeAmm) Then
				NrPr.Focus()
			End If
		End If
	End Sub
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click

		' Validation runs in a fixed order: other-funds accounts, then the eight IRPEF lines, then
		' totals, then sites, then saving. Each other-funds lookup is keyed by C_Contatto and
		' blocks the save only while TotaleAltriFondi has a value.
		If IsNothing.IsNt(FF_IdAltriFondiE(C_Contatto)) And Not IsNothing.IsNt(TotaleAltriFondi.Text) Then
			MsgBox(S_MancaConto & "  Altre Ritenute")
			Exit Sub
		ElseIf IsNothing.IsNt(FF_AltriFondiP(C_Contatto)) And Not IsNothing.IsNt(TotaleAltriFondi.Text) Then
			MsgBox(S_MancaConto & "  Altre Ritenute")
			Exit Sub
		ElseIf IsNothing.IsNt(FF_IdGAltriFondiE(C_Contatto)) And Not IsNothing.IsNt(TotaleAltriFondi.Text) Then
			MsgBox(S_MancaConto & "  Altre Ritenute")
			Exit Sub
		End If

		' Each IRPEF line follows the same rule. An amount without an account focuses that account
		' combo and aborts. An account without an amount is reset to 0. Lines are checked from 0
		' to 7, so the first incomplete line decides where focus goes.
		If Not IsNothing.IsNt(ImpIrpef0.Text) And IsNothing.IsNt(ArrContoIrpef0) Then
			DCIrpef0.Focus()
			Exit Sub
		ElseIf IsNothing.IsNt(ImpIrpef0.Text) And Not IsNothing.IsNt(ArrContoIrpef0) Then
			ArrContoIrpef0 = 0
		End If

		If Not IsNothing.IsNt(ImpIrpef1.Text) And IsNothing.IsNt(ArrContoIrpef1) Then
			DCIrpef1.Focus()
			Exit Sub
		ElseIf IsNothing.IsNt(ImpIrpef1.Text) And Not IsNothing.IsNt(ArrContoIrpef1) Then
			ArrContoIrpef1 = 0
		End If

		If Not IsNothing.IsNt(ImpIrpef2.Text) And IsNothing.IsNt(ArrContoIrpef2) Then
			DCIrpef2.Focus()
			Exit Sub
		ElseIf IsNothing.IsNt(ImpIrpef2.Text) And Not IsNothing.IsNt(ArrContoIrpef2) Then
			ArrContoIrpef2 = 0
		End If

		If Not IsNothing.IsNt(ImpIrpef3.Text) And IsNothing.IsNt(ArrContoIrpef3) Then
			DCIrpef3.Focus()
			Exit Sub
		ElseIf IsNothing.IsNt(ImpIrpef3.Text) And Not IsNothing.IsNt(ArrContoIrpef3) Then
			ArrContoIrpef3 = 0
		End If

		If Not IsNothing.IsNt(ImpIrpef4.Text) And IsNothing.IsNt(ArrContoIrpef4) Then
			DCIrpef4.Focus()
			Exit Sub
		ElseIf IsNothing.IsNt(ImpIrpef4.Text) And Not IsNothing.IsNt(ArrContoIrpef4) Then
			ArrContoIrpef4 = 0
		End If

		If Not IsNothing.IsNt(ImpIrpef5.Text) And IsNothing.IsNt(ArrContoIrpef5) Then
			DCIrpef5.Focus()
			Exit Sub
		ElseIf IsNothing.IsNt(ImpIrpef5.Text) And Not IsNothing.IsNt(ArrContoIrpef5) Then
			ArrContoIrpef5 = 0
		End If

		If Not IsNothing.IsNt(ImpIrpef6.Text) And IsNothing.IsNt(ArrContoIrpef6) Then
			DCIrpef6.Focus()
			Exit Sub
		ElseIf IsNothing.IsNt(ImpIrpef6.Text) And Not IsNothing.IsNt(ArrContoIrpef6) Then
			ArrContoIrpef6 = 0
		End If

		If Not IsNothing.IsNt(ImpIrpef7.Text) And IsNothing.IsNt(ArrContoIrpef7) Then
			DCIrpef7.Focus()
			Exit Sub
		ElseIf IsNothing.IsNt(ImpIrpef7.Text) And Not IsNothing.IsNt(ArrContoIrpef7) Then
			ArrContoIrpef7 = 0
		End If

		Totale_busta()

		' When the administrative site is empty but the competence site is set, the competence
		' site is copied in and the click is aborted. The user then confirms the site and clicks
		' again. The other two branches abort whenever either site is still missing.
		If IsNothing.IsNt(C_SedeAmm) And Not IsNothing.IsNt(C_SedeCompetenza) Then
			C_SedeAmm = C_SedeCompetenza
			ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
			If UsaSedeAmm() = True Then
				ComboSedeAmm.Focus()
			Else
				ComboSede.Focus()
			End If
			Exit Sub
		ElseIf IsNothing.IsNt(C_SedeAmm) Then
			If UsaSedeAmm() = True Then
				ComboSedeAmm.Focus()
			Else
				ComboSede.Focus()
			End If
			Exit Sub
		Else
			If IsNothing.IsNt(C_SedeCompetenza) Then
				ComboSede.Focus()
				Exit Sub
			End If
		End If

		' The envelope accounts are loaded just before Registra.
		CaricaContiBuste()

		Me.Cursor = Cursors.AppStarting
		' Errore_Dati is cleared before Registra. If it comes back True, nothing is reset, so the
		' user can correct the data on the form.
		Errore_Dati = False
		Registra()
		Me.Cursor = Cursors.Default
		If Errore_Dati = True Then
			Exit Sub
		End If
		Azzera()
		Azzera_dettaglio()
		DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
		DataCombo1.Enabled = True
		DataCombo1.Focus()

		DataCombo1.Text = ""
		NrPr.Text = ""
		DcProgetto.Text = ""

		TotaleImponibile.Text = 0
		TotaleImponibile.Text = "0,00"

		' Clearing BusteTesta plus NomePc and Tabella_Buste empties the temporary data, so the
		' next envelope starts from empty tables.
		EseguiSqlComm("delete  from BusteTesta" & NomePc)
		EseguiSqlComm("delete  from " & Tabella_Buste)
		Close_rrcd()

	End Sub
	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
		' Deleting needs the AB_Cancella permission and a Yes answer.
		If AB_Cancella = False Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		If MsgBox(S_SicuroCancella, MsgBoxStyle.YesNo + MsgBoxStyle.Question) <> MsgBoxResult.Yes Then
			Exit Sub
		End If
		If Not IsNothing.IsNt(DataGrid1.Rows.Count) Then
			' Only the grid's current row is deleted, by its IdAutonumber. Afterwards the detail
			' area is redrawn and St_TotaleEmolumento recalculates the totals.
			cn.Execute("delete  from " & Tabella_Buste & " where idautonumber =" & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value)
			On Error Resume Next
			Ridimensiona_dettaglio()
			Azzera_dettaglio()
			St_TotaleEmolumento()
			DCBItem.Enabled = True
			DCBItem.Focus()
		Else
			Exit Sub
		End If
	End Sub
	Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click
		' Close_rrcd runs before the form closes, as it also does after a save.
		Close_rrcd()
		Me.Close()
	End Sub
	Private Sub Databusta_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Databusta.Enter
		With Databusta
			.Select(0, Len(.Text))
		End With
	End Sub
	Private Sub Databusta_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Databusta.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim FormattaOk As Boolean
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			' Entering a date needs a selected account in C_Conto. Otherwise the user is sent back
			' to DataCombo1.
			If IsNothing.IsNt(C_Conto) Then
				Risposta = MsgBox(S_NonCompleto, MsgBoxStyle.Critical)
				DataCombo1.Focus()
				Exit Sub
			End If

			Dim DataBustaFormattata As String = Databusta.Text
			' Formatta_data rewrites DataBustaFormattata and reports success in FormattaOk. On
			' failure, Databusta keeps its raw text, selected for retyping.
			Formatta_data(DataBustaFormattata, FormattaOk)
			If FormattaOk = False Then
				With Databusta
					.Select(0, Len(.Text))
				End With
				Databusta.Focus()
				Exit Sub
			End If
			Databusta.Text = DataBustaFormattata

			' DataDefinitivaLeggi must accept the date before the entry frames appear.
			If DataDefinitivaLeggi(CDate(Databusta.Text)) = False Then
				MsgBox(S_WrongDate)
				Databusta.Focus()
				Exit Sub
			End If

			' The three frames become visible only after a valid, accepted date, and
			' Prepara_inserimento runs at that point. The focus changes that follow end on
			' DataReport.
			Frame1.Visible = True
			Frame2.Visible = True
			Frame3.Visible = True
			Prepara_inserimento()
			DataReport.Enabled = True
			DataReport.Focus()
			Combo1.Enabled = True
			Databusta.Enabled = True
			Databusta.Focus()
			DataReport.Focus()
		End If
	End Sub
	Private Sub Databusta_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Databusta.Leave
		' Leaving the date field enables DataReport even when the date was not validated.
		DataReport.Enabled = True
	End Sub
End Class
