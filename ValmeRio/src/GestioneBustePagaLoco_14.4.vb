' Drives the data-entry chain of a payslip form through its combo boxes. Focus normally moves from
' project to competence seat, then optionally to an administrative seat, then to the account item,
' with bank and advance fields further on. Each Enter handler reloads or relabels its list from a
' stored id, and each SelectionChangeCommitted or Return handler stores the chosen id in a
' form-level variable and focuses the next control. Leave handlers check the dates and resolve
' seats. Later steps read the shared ids Cd_Progetto, C_SedeCompetenza, C_SedeAmm, Cd_conto and
' C_contoCp.
Partial Friend Class GestioneBustePagaLoco_14
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Reads the Conti row for Cd_conto and stores its IdGruppoCoge in C_spese. A budget is shown
	''' only for rows whose Idmastro is 4; any other row leaves S_budget at 0. It runs after an
	''' account is picked by selection or by Return.
	''' </summary>
	Private Sub CaricaParametri()
		Dim Totale As Double

		If IsNothing.IsNt(Cd_conto) Then Exit Sub

		TblInput = "select * from Conti where idconto = "
		TblInput = TblInput & Cd_conto 'Filtra sulla tabella dove il valore idconto è = a cdconto
		' From here on, an error shows its description and resumes at the next statement, so the
		' method carries on past a failing line instead of aborting.
		On Error GoTo Err_Parametri 'Avvia la procedura in caso di errore e la stampa con un msgbox
		rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		If Not rrcd0.EOF Then
			C_spese = rrcd0.Fields("IdGruppoCoge").Value
			S_budget.Text = 0
			If rrcd0.Fields("Idmastro").Value = 4 Then
				Totale = 0
				' Null budget columns count as zero. FirstBudget 1000 with Revisions 250 shows
				' 1250 with two decimals, and a null FirstBudget with Revisions 250 shows 250.
				If Not IsDBNull(rrcd0.Fields("FirstBudget").Value) Then Totale = rrcd0.Fields("FirstBudget").Value
				If Not IsDBNull(rrcd0.Fields("Revisions").Value) Then Totale = Totale + rrcd0.Fields("Revisions").Value
				S_budget.Text = FormatNumber(Totale, 2)
			End If
		End If
		rrcd0.Close()
		Exit Sub

Err_Parametri:
		MsgBox(Err.Description)
		Resume Next
	End Sub

	Private Sub DCBitem_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DCBItem.SelectionChangeCommitted

		If DCBItem.SelectedValue Is Nothing Then Exit Sub

		Cd_conto = DCBItem.SelectedValue
		DCBItem.Text = DCBItem.GetItemText(DCBItem.SelectedItem)

		If Not IsNothing.IsNt(Cd_conto) Then
			' Relabels the box as nomeconto and contoreport joined by a space, reloads the budget,
			' then puts the amount Speso_budget returns for this account and project into Saldo1.
			DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", Cd_conto)
			CaricaParametri()
			Saldo1.Text = FormatNumber(Speso_budget(0, Cd_conto, Cd_Progetto, 0, 0), 2)
		End If

		' The description field is enabled and focused even when the account check above fails.
		CampoDes.Enabled = True
		CampoDes.Focus()

	End Sub

	Private Sub DCBitem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem.Enter
		If IsNothing.IsNt(Cd_conto) Then
			C_Conto = 0
		End If

		' The item list is rebuilt on every entry, so it follows the project chosen earlier. The
		' stored account id is then turned back into its label and fully selected for overtyping.
		CaricaDcBitem()

		DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", Cd_conto)
		With DCBItem
			.Select(0, Len(DCBItem.Text))
		End With
	End Sub

	Private Sub DCBitem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem.KeyPress

		' Only Return is handled and other keys type normally. Return repeats the refresh done on
		' selection, but moves on to the description only when an account id is set.
		If Asc(e.KeyChar) = Keys.Return Then
			e.Handled = True
		Else
			Exit Sub
		End If

		If Not IsNothing.IsNt(Cd_conto) Then
			DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", Cd_conto)
			CaricaParametri()
			Saldo1.Text = FormatNumber(Speso_budget(0, Cd_conto, Cd_Progetto, 0, 0), 2)

			CampoDes.Enabled = True
			CampoDes.Focus()
		End If

	End Sub

	Private Sub DcProgetto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCProgetto.Leave

		On Error Resume Next

		' Without a project, focus is pulled back to the project box.
		If IsNothing.IsNt(Cd_Progetto) Then
			DCProgetto.Focus()
			Exit Sub
		End If
		If IsNothing.IsNt(Cd_Progetto) Then
			Exit Sub
		End If

		CaricaDcBitem()

		' Both dates must parse. A bad date sets Errore_Dati, resets the cursor and stops before
		' any seat is resolved.
		If Not IsDate(Databusta.Text) Or IsNothing.IsNt(Databusta.Text) Then
			MsgBox(S_WrongDate())
			Databusta.Focus()
			Errore_Dati = True
			Me.Cursor = System.Windows.Forms.Cursors.Default
			Exit Sub
		End If
		If Not IsDate(DataReport.Text) Or IsNothing.IsNt(DataReport.Text) Then
			MsgBox(S_WrongDate())
			DataReport.Focus()
			Errore_Dati = True
			Me.Cursor = System.Windows.Forms.Cursors.Default
			Exit Sub
		End If
		' A report date outside the project's validity only warns, and processing continues.
		If Not Funzioni_datadefinitiva.DataValiditaProgetto(CDate(DataReport.Text), Cd_Progetto) Then
			MsgBox(S_NonElDate(), MsgBoxStyle.Critical)
		End If

		' The payslip date is passed as both ends of the range with seat 0; DCSede_Leave repeats
		' this check with the chosen seat.
		If Not Funzioni_datadefinitiva.ControllaDate(CDate(Databusta.Text), CDate(Databusta.Text), Cd_Progetto, 0) Then
			MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
			Databusta.Focus()
			Exit Sub
		End If

		DCSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)

		' With no seat set, the global seat is used. Projects with an id above 10000001 take their
		' seat from Sede_progetto instead, so 10000002 does while 10000001 keeps the current seat.
		If IsNothing.IsNt(C_SedeCompetenza) Then
			C_SedeCompetenza = Identificasede.Id_SedeGlobale
		End If
		If Cd_Progetto > 10000001 Then
			C_SedeCompetenza = Sede_progetto(Cd_Progetto)
			If IsNothing.IsNt(C_SedeAmm) Then C_SedeAmm = Sede_progetto(Cd_Progetto)
			' An administrative seat still at 1 follows a competence seat above 1: competence 3
			' with admin 1 becomes 3 and 3.
			If C_SedeCompetenza > 1 And C_SedeAmm = 1 Then C_SedeAmm = C_SedeCompetenza

		End If
		DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
		DCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
		ControlliPersonalizzati()
	End Sub

	Private Sub DCBanca_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DcBanca.SelectionChangeCommitted

		If DcBanca.SelectedValue Is Nothing Then Exit Sub

		' Focus moves on to Advance only once a bank account id is stored.
		C_contoCp = DcBanca.SelectedValue
		DcBanca.Text = DcBanca.GetItemText(DcBanca.SelectedItem)

		If IsNothing.IsNt(C_contoCp) Then Exit Sub
		Advance.Focus()
	End Sub

	Private Sub DCBanca_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcBanca.Enter

		CaricaDcBanca()

		' The list is rebuilt first, then the stored bank id is shown as its label and selected.
		If IsNothing.IsNt(C_contoCp) Then
			C_contoCp = 0
		End If
		DcBanca.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contoCp)
		With DcBanca
			.Select(0, Len(DcBanca.Text))
		End With
	End Sub

	Private Sub DCBanca_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcBanca.KeyPress

		' Return with a bank account set sends focus to Acconti.
		If Asc(e.KeyChar) = Keys.Return Then
			e.Handled = True
			If Not IsNothing.IsNt(C_contoCp) Then
				Acconti.Focus()
			End If
		End If
	End Sub

	Private Sub Advance_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Advance.Enter
		' When IsNothing.IsNt holds for F_AnticipiEspatriati, the advance is forced to zero and
		' skipped, and focus jumps to Loan.
		If IsNothing.IsNt(F_AnticipiEspatriati) Then
			Advance.Text = "0,00"
			Loan.Focus()
			Exit Sub
		End If

		With Advance
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub Advance_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Advance.KeyPress

		Dim KeyAscii As Short = CShort(Asc(eventArgs.KeyChar))
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			' Numeric input goes through ControllaVirgola and is reformatted to two decimals.
			' Anything else becomes zero, and in both cases focus moves to Loan.
			If IsNumeric(Advance.Text) Then
				ImportoConVirgola = Advance.Text
				ControllaVirgola(ImportoConVirgola)
				Advance.Text = FormatNumber(ImportoConVirgola, 2)
			Else
				Advance.Text = FormatNumber(0, 2)
			End If
			Loan.Focus()
			Exit Sub
		End If
	End Sub

	Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DCProgetto.SelectionChangeCommitted

		If DCProgetto.SelectedValue Is Nothing Then Exit Sub

		Cd_Progetto = DCProgetto.SelectedValue
		DCProgetto.Text = DCProgetto.GetItemText(DCProgetto.SelectedItem)

		' Changing project clears C_Personalizza and rebuilds the item list before the seat box
		' opens.
		C_Personalizza = False
		If IsNothing.IsNt(Cd_Progetto) Then
			Exit Sub
		End If
		CaricaDcBitem()

		DCSede.Enabled = True
		DCSede.Focus()

	End Sub

	Private Sub CaricaDcProgetti()

		sql = "Select id,titolobreve from progetti order by titolobreve"

		' Fills the project list sorted by short title, then shows the current project's title.
		' Errors from that lookup are ignored.
		CaricaCB(DCProgetto, sql, "TitoloBreve", "id")

		On Error Resume Next

		DCProgetto.Text = CaricaValore("progetti", "titolobreve", "id", Cd_Progetto)

	End Sub

	Private Sub DcProgetto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCProgetto.Enter
		If IsNothing.IsNt(Cd_Progetto) Then
			Cd_Progetto = 0
		End If

		DCProgetto.Text = CaricaValore("progetti", "titolobreve", "id", Cd_Progetto)
		With DCProgetto
			.Select(0, Len(DCProgetto.Text))
		End With

	End Sub

	Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCProgetto.KeyPress

		If Asc(e.KeyChar) = Keys.Return Then
			e.Handled = True
		Else
			Exit Sub
		End If

		If Not IsNothing.IsNt(Cd_Progetto) Then
			' The report date is checked against the project only when it parses, and a failure
			' only warns.
			If IsDate(DataReport.Text) AndAlso Not Funzioni_datadefinitiva.DataValiditaProgetto(CDate(DataReport.Text), Cd_Progetto) Then
				MsgBox(S_NonElDate(), MsgBoxStyle.Critical)
			End If
			CaricaDcBitem()

			DCSede.Enabled = True
			DCSede.Focus()

		End If

	End Sub

	Private Sub DcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCProgetto.KeyUp

		' F8 without Shift narrows the project list to titles containing the typed text after it
		' passes through Controlla_Likestringa, and keeps the current project's title shown.
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then

			sql = "Select id,titolobreve from progetti"
			If InStr(1, sql, "where") = 0 Then
				sql = sql & vbCrLf & " where "
			Else
				sql = sql & vbCrLf & " and "
			End If
			sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa((DCProgetto.Text)) & "%' "
			sql = sql & vbCrLf & "  order by titolobreve"

			CaricaCB(DCProgetto, sql, "TitoloBreve", "id")

			On Error Resume Next
			DCProgetto.Text = CaricaValore("progetti", "titolobreve", "id", Cd_Progetto)
			With DCProgetto
				.Select(0, Len(.Text))
			End With

		End If
	End Sub

	Private Sub DCSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DCSede.SelectionChangeCommitted

		If DCSede.SelectedValue Is Nothing Then Exit Sub

		C_SedeCompetenza = DCSede.SelectedValue
		DCSede.Text = DCSede.GetItemText(DCSede.SelectedItem)

		If IsNothing.IsNt(C_SedeCompetenza) Then
			Exit Sub
		End If

		' The currency list depends on the competence seat, so it is reloaded whenever the seat
		' changes.
		CaricaCB(DcValuta, StringaCaricaValute(C_SedeCompetenza), "descrizione", "id")

		' When UsaSedeAmm is false, the administrative seat copies the competence seat and entry
		' skips straight to the item box.
		If UsaSedeAmm() Then
			DCSedeAmm.Enabled = True
			DCSedeAmm.Focus()
		Else
			C_SedeAmm = C_SedeCompetenza
			DCBItem.Enabled = True
			DCBItem.Focus()
		End If

	End Sub

	Private Sub DCSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCSede.Enter

		If IsNothing.IsNt(C_SedeCompetenza) Then
			C_SedeCompetenza = 0
		End If

		If Not IsNothing.IsNt(Cd_Progetto) Then
			' For these projects the seat comes from the project: the box is filled, tinted and
			' disabled, and focus passes on without an edit.
			If Cd_Progetto > 10000001 Then
				C_SedeCompetenza = Sede_progetto(Cd_Progetto)
				CaricaCB(DcValuta, StringaCaricaValute(C_SedeCompetenza), "descrizione", "id")

				DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
				DCSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
				DCSede.Enabled = False

				If UsaSedeAmm() Then
					DCSedeAmm.Enabled = True
					DCSedeAmm.Focus()
				Else
					C_SedeAmm = C_SedeCompetenza
					DCBItem.Enabled = True
					DCBItem.Focus()
				End If

				Exit Sub

			Else
				' Other projects keep an editable box in the default colour, falling back to the
				' global seat when none is set.
				If IsNothing.IsNt(C_SedeCompetenza) Then C_SedeCompetenza = Id_SedeGlobale
				DCSede.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
				DCSede.Enabled = True
				DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
			End If
		End If

		If C_SedeCompetenza > 1 And C_SedeAmm = 1 Then C_SedeAmm = C_SedeCompetenza

		DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
		DCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

		DCSede.Select(0, Len(DCSede.Text))

	End Sub

	Private Sub DCSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCSede.KeyPress

		If Asc(e.KeyChar) = Keys.Enter Then
			e.Handled = True
		Else
			Exit Sub
		End If

		If Not IsNothing.IsNt(C_SedeCompetenza) Then
			DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)

			If UsaSedeAmm() Then
				DCSedeAmm.Enabled = True
				DCSedeAmm.Enabled = True
				DCSedeAmm.Focus()
			Else
				C_SedeAmm = C_SedeCompetenza
				DCBItem.Enabled = True
				DCBItem.Enabled = True
				DCBItem.Focus()
			End If
		End If

	End Sub

	Private Sub DCSede_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCSede.Leave

		' Leaving the seat box without a project sends the user back to the project.
		If IsNothing.IsNt(Cd_Progetto) Then
			DCProgetto.Focus()
			Exit Sub
		End If

		If UsaSedeAmm() Then
			DCSedeAmm.Enabled = True
		Else
			C_SedeAmm = C_SedeCompetenza
			DCBItem.Enabled = True
		End If

		If Not IsDate(Databusta.Text) Or IsNothing.IsNt(Databusta.Text) Then
			MsgBox(S_WrongDate())
			Databusta.Focus()
			Errore_Dati = True
			Me.Cursor = System.Windows.Forms.Cursors.Default
			Exit Sub
		End If
		If Not IsDate(DataReport.Text) Or IsNothing.IsNt(DataReport.Text) Then
			MsgBox(S_WrongDate())
			DataReport.Focus()
			Errore_Dati = True
			Me.Cursor = System.Windows.Forms.Cursors.Default
			Exit Sub
		End If

		' Here the date check uses the chosen competence seat rather than 0.
		If Not Funzioni_datadefinitiva.ControllaDate(CDate(Databusta.Text), CDate(Databusta.Text), Cd_Progetto, C_SedeCompetenza) Then
			MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
			Databusta.Focus()
			Exit Sub
		End If

		DCSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
		If IsNothing.IsNt(C_SedeCompetenza) Then
			C_SedeCompetenza = Id_SedeGlobale
		End If

		If Cd_Progetto > 10000001 Then

			C_SedeCompetenza = Sede_progetto(Cd_Progetto)
			If IsNothing.IsNt(C_SedeAmm) Then C_SedeAmm = Sede_progetto(Cd_Progetto)

		End If
		' ControlliPersonalizzati runs before the seat labels are refreshed here, the reverse of
		' the order in DcProgetto_Leave.
		ControlliPersonalizzati()
		DCSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
		DCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)

	End Sub

	Private Sub DCSedeAmm_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles DCSedeAmm.SelectionChangeCommitted

		If DCSedeAmm.SelectedValue Is Nothing Then Exit Sub

		C_SedeAmm = DCSedeAmm.SelectedValue
		DCSedeAmm.Text = DCSedeAmm.GetItemText(DCSedeAmm.SelectedItem)

		' Focus moves to the item box only once an administrative seat id is stored.
		If IsNothing.IsNt(C_SedeAmm) Then
			Exit Sub
		End If

		DCBItem.Enabled = True
		DCBItem.Focus()
	End Sub
End Class
