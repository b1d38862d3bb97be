' Drives the entry sequence of a transfer correction form. Each control's Enter, KeyPress, KeyUp
' or SelectionChangeCommitted handler checks or loads its value into form-level variables, then
' moves focus to the next control. The project choice sets the competence office, the account
' label and the currency list, and leads on to the office combos. From the bank account combo the
' flow goes to the optional charges account, the badge combo and finally Command1. Shared
' variables such as C_ProgettoRendiconto, C_SedeCompetenza and C_SedeAmm carry choices between
' handlers, so later handlers depend on earlier ones having set them.
Option Strict Off
Option Explicit On
Partial Class TransfersALocoCorrezione
	Inherits System.Windows.Forms.Form

	Public WithEvents Descrizione As System.Windows.Forms.TextBox
	Public WithEvents Combo4 As System.Windows.Forms.TextBox
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents ComboSedeAmm As System.Windows.Forms.ComboBox

	''' <summary>
	''' Account id whose name is shown in Combo4 after a project is chosen; it is only read in the
	''' code shown here.
	''' </summary>
	Dim C_ContoTransfers As Double

	''' <summary>
	''' Administrative office id. It defaults to the competence office when the office combo is
	''' confirmed, or to Id_SedeGlobale when ComboSedeAmm is entered while it is still unset.
	''' </summary>
	Dim C_SedeAmm As Double

	''' <summary>
	''' Holds the raw amount text while ControllaVirgola processes it, before the numeric test and
	''' formatting.
	''' </summary>
	Dim ImportoConVirgola As String

	Private Sub AmountInCurrency_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AmountInCurrency.Enter
		With AmountInCurrency
			' Selects the whole text so that typing replaces the previous amount instead of
			' appending to it.
			.Select(0, Len(.Text))
		End With

	End Sub
	Private Sub AmountInCurrency_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AmountInCurrency.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

		' Enter (13) and Tab (9) both confirm the amount; marking the key as handled stops the
		' keystroke from reaching the text box.
		If (KeyAscii = 13) Or (KeyAscii = 9) Then

			eventArgs.Handled = True

			If IsNt(AmountInCurrency.Text) = False Then
				ImportoConVirgola = AmountInCurrency.Text
				' The text goes through ControllaVirgola before IsNumeric, so the test and
				' FormatNumber use the processed copy, not the raw box text.
				Call ControllaVirgola(ImportoConVirgola)
				If IsNumeric(ImportoConVirgola) = True Then
					' FormatNumber with 2 gives two decimal digits, so an input of 12.5 is shown
					' with the decimals 50.
					AmountInCurrency.Text = FormatNumber(ImportoConVirgola, 2)
				Else
					' Text that is still not numeric is replaced by a formatted zero rather than
					' rejected, so focus always moves on to ExchangeRate.
					AmountInCurrency.Text = FormatNumber(0, 2)
				End If
			Else
				AmountInCurrency.Text = FormatNumber(0, 2)
			End If

			Call ExchangeRate.Focus()

		End If
	End Sub
	Private Sub AmountInCurrency_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AmountInCurrency.Leave


		' Repeats the normalisation on leaving by mouse, where KeyPress does not run, but tests
		' the box text directly without ControllaVirgola.
		If IsNumeric(AmountInCurrency.Text) = True Then

			AmountInCurrency.Text = FormatNumber(AmountInCurrency.Text, 2)

		Else
			AmountInCurrency.Text = FormatNumber(0, 2)

		End If
	End Sub

	Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcProgetto.SelectionChangeCommitted
		If DcProgetto.SelectedValue Is Nothing Then
		Else
			C_ProgettoRendiconto = DcProgetto.SelectedValue
			DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)
			' Stops before the date check and lookups when the selected value gives IsNt True for
			' the project.
			If IsNt(C_ProgettoRendiconto) Then
				Exit Sub
			End If

			' The entry date is passed as both ends of the range, so only that single day is
			' checked against the project and Sede_Passaggio.
			If ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_ProgettoRendiconto, Sede_Passaggio) = False Then
				MsgBox(S_WrongDate, MsgBoxStyle.Critical)
				Iddate.Focus()
			Else

				If IsNt(C_ProgettoRendiconto) = False Then
					If IsNt(Idsede_1.Text) = False Then C_sede_1 = CDbl(Idsede_1.Text)
					' Falls back to the global office when the office text box gives no value.
					If IsNt(C_sede_1) Then C_sede_1 = Id_SedeGlobale

					' From here on, any failing lookup is skipped and execution continues with the
					' next statement, so the labels may simply stay unchanged.
					On Error Resume Next

					' Only project ids above 10000001 take their competence office from
					' Sede_progetto: 10000002 does, 10000001 does not, and the office is then left
					' to ComboSede.
					If C_ProgettoRendiconto > 10000001 Then
						C_SedeCompetenza = Sede_progetto(C_ProgettoRendiconto)
					End If

					ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
					Combo4.Text = CaricaValore("conti", "nomeconto", "idconto", C_ContoTransfers)
					Cursor = Cursors.AppStarting
					' The currency list depends on the project's office, so it is reloaded each
					' time the project changes.
					sql = StringaCaricaValute(Sede_progetto(C_ProgettoRendiconto))
					CaricaCB(DataCombo2, sql, "descrizione", "id")

					If IsNt(C_Valuta_1) Then
						' With no currency yet chosen, currency id 1001 is preselected.
						C_Valuta_1 = 1001
					End If
					If IsNt(C_Valuta_1) = False Then
						DataCombo2.Text = CaricaValore("valute", "descrizione", "id", C_Valuta_1)
					End If


				End If

				Cursor = Cursors.Default

				' The same threshold decides focus: projects with an office go on to the
				' administrative office (when UsaSedeAmm allows it) or the description; the others
				' need ComboSede.
				If C_ProgettoRendiconto > 10000001 Then


					If UsaSedeAmm() = True Then
						ComboSedeAmm.Focus()
					Else
						Descrizione.Focus()

					End If
				Else
					ComboSede.Focus()
				End If
			End If
		End If
	End Sub
	Private Sub DcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto.KeyUp

		' F8 without Shift filters projects by the typed text; F9 lists every project.
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then

			sql = "Select id,titolobreve from progetti"
			' Chooses whether the filter joins with "and" or "where" depending on whether the
			' query already contains a where clause.
			If InStr(1, sql, "where") <> 0 Then
				sql = sql & vbCrLf & " and "
			Else

				sql = sql & vbCrLf & " where "
			End If
			' Controlla_Likestringa processes the typed text before it goes inside the like
			' pattern, which matches it anywhere in the short title.
			sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DcProgetto.Text) & "%' "
			' Closed projects are left out, whether chiuso is 0 or null; the F9 list below keeps
			' them.
			sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
			CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
			On Error Resume Next
			' Restores the label of the current project after the list is reloaded, since
			' refilling the combo replaces its text.
			DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
			With DcProgetto
				.Select(0, Len(.Text))
			End With

		End If

		If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then

			sql = "Select id,titolobreve from progetti"
			sql = sql & vbCrLf & "    order by titolobreve"
			CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
			On Error Resume Next
			DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
			With DcProgetto
				.Select(0, Len(.Text))
			End With

		End If

	End Sub

	Private Sub DcProgetto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Enter

		' The project cannot be chosen before a valid date exists, because the date check below
		' needs it.
		If Not IsDate(Iddate.Text) Then
			Iddate.Focus()
			Exit Sub
		End If


		If ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_ProgettoRendiconto, Sede_Passaggio) = False Then
			MsgBox(S_WrongDate, MsgBoxStyle.Critical)
			Iddate.Focus()
		Else
			With DcProgetto
				.Select(0, Len(.Text))
			End With
		End If
	End Sub
	Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		' Keyboard confirmation repeats the selection logic, but always calls Sede_progetto
		' whatever the id, and has no default currency.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			e.Handled = True

			If IsNt(C_ProgettoRendiconto) Then
				Exit Sub
			End If
			If IsNt(C_ProgettoRendiconto) = False Then

				If IsNt(Idsede_1.Text) = False Then C_sede_1 = CDbl(Idsede_1.Text)
				If IsNt(C_sede_1) Then C_sede_1 = Id_SedeGlobale

				' Unlike the selection handler, this calls Sede_progetto for every project id, not
				' only those above 10000001.
				C_SedeCompetenza = Sede_progetto(C_ProgettoRendiconto)

				ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
				Combo4.Text = CaricaValore("conti", "nomeconto", "idconto", C_ContoTransfers)

				Cursor = Cursors.AppStarting
				sql = StringaCaricaValute(C_SedeCompetenza)

				CaricaCB(DataCombo2, sql, "descrizione", "id")
				If IsNt(C_Valuta_1) = False Then

					DataCombo2.Text = CaricaValore("valute", "descrizione", "id", C_Valuta_1)

				End If
				Cursor = Cursors.Default



				If CDbl(C_ProgettoRendiconto) > 10000001 Then
					If UsaSedeAmm() = True Then
						ComboSedeAmm.Focus()

					Else
						Descrizione.Focus()
					End If
				Else
					ComboSede.Focus()

				End If

			End If

		End If
	End Sub


	Private Sub DCBanca1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBanca1.SelectionChangeCommitted

		If DCBanca1.SelectedValue Is Nothing Then
			'no selection 
		Else
			' Besides the bank account, the linked account group returned by Conto_Collegato is
			' kept in C_idgruppo2.
			C_contobanca = DCBanca1.SelectedValue
			DCBanca1.Text = DCBanca1.GetItemText(DCBanca1.SelectedItem)
			C_idgruppo2 = Conto_Collegato(C_contobanca)
			' With no transfer charges entered, the charges account is skipped and the command
			' button is enabled at once.
			If IsNt(Transfercharges.Text) Then

				Command1.Enabled = True
				Command1.Focus()
			Else

				DcSpese.Enabled = True
				DcSpese.Focus()
			End If
		End If
	End Sub
	Private Sub DCBanca1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBanca1.Enter

		' The bank list is reloaded each time the combo gets focus.
		Call Carica_Conti()
		With DCBanca1
			.Select(0, Len(.Text))
		End With
	End Sub
	Private Sub DcSpese_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcSpese.Enter
		' The charges account only matters when a charge amount is present in either currency
		' field; otherwise focus jumps to the command button.
		If IsNt(TransfersChargeValuta.Text) And IsNt(Transfercharges.Text) Then
			Command1.Enabled = True
			Command1.Focus()
			Exit Sub
		End If

		Carica_Conti_spese()
		With DcSpese
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub DCBanca1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBanca1.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			e.Handled = True

			If IsNt(Transfercharges.Text) Then
				Command1.Enabled = True
				Command1.Focus()
			Else


				DcSpese.Enabled = True
				DcSpese.Focus()
			End If
		End If
	End Sub
	Private Sub DcSpese_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcSpese.SelectionChangeCommitted
		If DcSpese.SelectedValue Is Nothing Then
			'no selection 
		Else
			C_ContoSpese = DcSpese.SelectedValue

			DcSpese.Text = DcSpese.GetItemText(DcSpese.SelectedItem)
			' Stores the linked group of the charges account in C_idgruppo1, matching C_idgruppo2
			' for the bank side.
			C_idgruppo1 = Conto_Collegato(C_ContoSpese)

			If IsNt(C_ContoSpese) = False Then
				' Accounts for which F_UsaBadge is True need the badge combo DataCombo4 before the
				' form can be confirmed.
				If F_UsaBadge(C_ContoSpese) = True Then

					DataCombo4.Enabled = True
					DataCombo4.Focus()
				Else

					Command1.Enabled = True
					Command1.Focus()
				End If
			End If
		End If
	End Sub
	Private Sub DcSpese_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcSpese.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			' Enter or Tab is left unhandled until a charges account is set, so the key falls
			' through to the combo.
			If IsNt(C_ContoSpese) = False Then
				e.Handled = True

				If F_UsaBadge(C_ContoSpese) = True Then

					DataCombo4.Focus()
				Else
					Command1.Enabled = True
					Command1.Focus()
				End If
			End If
		End If
	End Sub
	Private Sub DcSpese_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcSpese.KeyUp
		If IsNt(C_ContoSpese) Then
			' Replaces an unset account with 0 so the label lookups below receive a number.
			C_ContoSpese = 0
		End If
		' Shift+F lists the project's accounts as name followed by report code, leaving out report
		' codes that end in .0 or .00; with no project, every account is listed.
		If eventArgs.Shift And eventArgs.KeyCode = System.Windows.Forms.Keys.F Then

			' This condition string is stored in ApriDbSede.Stringa and then concatenated into the
			' where clause below.
			ApriDbSede.Stringa = " and not (ContoReport like '%.0')  and not (ContoReport like '%.00')"
			sql = "select "
			sql = sql & vbCrLf & " IdConto, "
			sql = sql & vbCrLf & " NomeConto + ' ' +  contoreport as NomeConto,"
			sql = sql & vbCrLf & " IdProgetto,"
			sql = sql & vbCrLf & " IdGruppoCoge,"
			sql = sql & vbCrLf & " conti.IDTipoConto, "
			sql = sql & vbCrLf & " conti.idmastro,  "
			sql = sql & vbCrLf & " gruppicoge.budgetitem"
			sql = sql & vbCrLf & " from conti "
			sql = sql & vbCrLf & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
			If IsNt(C_ProgettoRendiconto) = False Then
				sql = sql & vbCrLf & " WHERE "
				sql = sql & vbCrLf & " (conti.idprogetto = " & C_ProgettoRendiconto & ApriDbSede.Stringa & ")"
			End If

			sql = sql & vbCrLf & " ORDER BY  NomeConto + ' ' +  contoreport "
			CaricaCB(DcSpese, sql, "NomeConto", "idconto")
			On Error Resume Next
			If IsNt(C_ContoSpese) = False Then
				DcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_ContoSpese)
			End If

		End If
		' Shift+R reloads the standard account list through Carica_Conti and restores the current
		' label.
		If eventArgs.Shift And eventArgs.KeyCode = System.Windows.Forms.Keys.R Then

			Call Carica_Conti()
			DcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_ContoSpese)

		End If
		' Shift+B lists the project's accounts with the report code first, leaving out codes
		' ending in .0 and accounts of idmastro 5.
		If eventArgs.Shift And eventArgs.KeyCode = System.Windows.Forms.Keys.B Then
			If IsNt(C_ProgettoRendiconto) = False Then

				sql = "select "
				sql = sql & vbCrLf & " IdConto, "
				sql = sql & vbCrLf & " contoreport + ' ' + NomeConto  as NomeConto,"
				sql = sql & vbCrLf & " IdProgetto,"
				sql = sql & vbCrLf & " IdGruppoCoge,"
				sql = sql & vbCrLf & " conti.IDTipoConto, "
				sql = sql & vbCrLf & " conti.idmastro,  "
				sql = sql & vbCrLf & " gruppicoge.budgetitem"
				sql = sql & vbCrLf & " from conti "
				sql = sql & vbCrLf & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
				sql = sql & vbCrLf & " WHERE  "

				sql = sql & vbCrLf & " conti.idprogetto = " & C_ProgettoRendiconto
				sql = sql & vbCrLf & " and not conti.contoreport like '%.0'"
				sql = sql & vbCrLf & " and  not conti.idmastro=5"

				sql = sql & vbCrLf & " ORDER BY  contoreport + ' ' + NomeConto   "
				CaricaCB(DcSpese, sql, "NomeConto", "idconto")
				On Error Resume Next

			End If
			' The label is reloaded even without a project, in the same code-then-name order as
			' the Shift+B list.
			If IsNt(C_ContoSpese) = False Then
				DcSpese.Text = CaricaValore("conti", "ContoReport + ' ' + nomeconto", "idconto", C_ContoSpese)
			End If

		End If
		Exit Sub


	End Sub


	Private Sub ComboSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSede.SelectionChangeCommitted
		If ComboSede.SelectedValue Is Nothing Then
			'no selection 
		Else
			C_SedeCompetenza = ComboSede.SelectedValue

			ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)
			' The administrative office copies the competence office only while it is still unset,
			' so an earlier explicit choice is kept.
			If IsNt(C_SedeAmm) And IsNt(C_SedeCompetenza) = False Then
				C_SedeAmm = C_SedeCompetenza
				ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
			End If
			If UsaSedeAmm() = True Then
				ComboSedeAmm.Focus()
			Else
				Descrizione.Focus()
			End If
		End If
	End Sub
	Private Sub ComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Enter
		' For projects above the threshold, the competence office is forced back to the project's
		' office on each entry, replacing any manual choice.
		If IsNt(C_ProgettoRendiconto) = False And C_ProgettoRendiconto > 10000001 Then

			C_SedeCompetenza = Sede_progetto(C_ProgettoRendiconto)

			ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
			If IsNt(C_SedeAmm) And IsNt(C_SedeCompetenza) = False Then
				C_SedeAmm = C_SedeCompetenza
				ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
			End If

		End If
		With ComboSede
			.Select(0, Len(.Text))
		End With

	End Sub
	Private Sub ComboSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			e.Handled = True
			If IsNt(C_SedeAmm) And IsNt(C_SedeCompetenza) = False Then
				C_SedeAmm = C_SedeCompetenza
				ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
			End If
			If IsNt(C_SedeCompetenza) = False Then
				' Refreshes the administrative office label even when it was already set, before
				' moving focus.
				ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

				If UsaSedeAmm() = True Then
					ComboSedeAmm.Focus()
				Else
					Descrizione.Focus()
				End If
			End If
		End If
	End Sub
	Private Sub ComboSedeAmm_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted
		If ComboSedeAmm.SelectedValue Is Nothing Then
			'no selection 
		Else
			C_SedeAmm = ComboSedeAmm.SelectedValue

			ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)
			' Focus moves to the description only once a usable administrative office is stored.
			If IsNt(C_SedeAmm) = False Then
				Descrizione.Focus()
			End If
		End If
	End Sub

	Private Sub ComboSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm.Enter

		' Without a project no office is needed, so focus skips ahead to the bank account.
		If IsNt(C_ProgettoRendiconto) Then
			DCBanca1.Focus()
			Exit Sub
		End If


		' Here the default is the global office rather than the competence office, unlike the
		' ComboSede handlers.
		If IsNt(C_SedeAmm) And IsNt(C_SedeCompetenza) = False Then
			C_SedeAmm = Id_SedeGlobale
			ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
		End If
		With ComboSedeAmm
			.Select(0, Len(.Text))
		End With


	End Sub
End Class
