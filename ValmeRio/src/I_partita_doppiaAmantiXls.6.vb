' Windows Forms handlers for a double-entry ledger form that reads and writes the partitadoppia
' table through ADODB recordsets on the connection cn and through EseguiSqlComm. Double-clicking a
' grid row loads that transaction, keyed by numerotransazione and idsede, for correction.
' Control-key combinations on the grid set or clear the spunta flag in partitadoppia and in the
' table named by NomeTabella. The amount and account fields format what is typed and move focus
' along the entry sequence. The handlers pass keys through shared variables such as N_transizione,
' Sede_Passaggio, C_Conto and C_IdGruppo, and they zero the transaction keys after use.
Imports ADODB

Partial Friend Class I_partita_doppiaAmantiXls
	Inherits System.Windows.Forms.Form

	Public WithEvents Saldo_Cassa1 As System.Windows.Forms.TextBox
	''' <summary>
	''' Saldo_Cassa1 and Saldo_Banca1 are refilled from Saldo_Cassa() and Saldo_Banca() each time
	''' Account is confirmed with a numeric amount.
	''' </summary>
	Public WithEvents Saldo_Banca1 As System.Windows.Forms.TextBox
	''' <summary>
	''' Set to "0,00" when an account needs no supplier, then filled from Valore_budget only when
	''' the account's idmastro is 4.
	''' </summary>
	Public WithEvents S_budget As System.Windows.Forms.TextBox
	Public WithEvents DescriptionF As System.Windows.Forms.TextBox
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents Option1_2 As System.Windows.Forms.RadioButton
	Public WithEvents Command7 As System.Windows.Forms.Button
	Public WithEvents Command6 As System.Windows.Forms.Button
	Public WithEvents Label21 As System.Windows.Forms.Label


Private Sub DataGrid2_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid2.DoubleClick
' Any failing statement moves on to the next one; a missing current row or unreadable key cell is
' caught through Err before the transaction keys are used.
On Error Resume Next

	If IsNothing.IsNt(DataGrid2.Rows.Count) = True Then Exit Sub

	' Clears supplier, badge and amount inputs before the chosen transaction is loaded.
	' Correzione_Guidata starts True, so the form hides after loading unless Correggi_Contabilità
	' turns it off.
	DataCombo1.Text = ""
	DataCombo2.Text = ""
	C_fornitore = 0
	C_fornitoreCp = 0
	DataCombo1.Visible = False
	DataCombo2.Visible = False
	Label15.Visible = False
	Account.Text = "0,00"
	Description.Text = ""
	DataCombo1.Visible = False
	DataCombo2.Visible = False
	Label15.Visible = False
	Correzione_Guidata = True

	' Resets Err so the check on Err.Number below reports only failures in reading the current row
	' and its key cells.
	Err.Clear()
	PosStart1 = DataGrid2.FirstDisplayedScrollingRowIndex
	PosDgv1 = 0
	PosDgv1 = DataGrid2.CurrentRow.Index

	PosStart1 = DataGrid2.FirstDisplayedScrollingRowIndex
	PosDgv1 = DataGrid2.CurrentRow.Index
	' A row with no idTransazione is not a saved transaction, so nothing is loaded.
	If IsNothing.IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idTransazione").Value) = True Then Exit Sub
	N_riga = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idtransazione").Value

	N_rigaStampa = N_riga


	Sede_Passaggio = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idsede").Value
	N_transizione = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("numerotransazione").Value
	' If any key read failed, both keys go back to 0 so later handlers never act on a half-read
	' transaction.
	If Err.Number <> 0 Then
		Sede_Passaggio = 0
		N_transizione = 0
		Exit Sub
	End If

	Option1_2.Checked = True

	CaricaDcBItem()
	Visualizza()
	Data.Focus()

	' Errore is cleared first so that only a flag raised inside Correggi_Contabilità is tested.
	' When it is raised, the form is reset for a new entry and the keys and record count are
	' zeroed.
	Errore = False
	Correggi_Contabilità()
	If Errore = True Then
		MsgBox(S_WarnDatiProtetti, MsgBoxStyle.OkOnly)
		Errore = False
		Prepara_inserimento()

		Sede_Passaggio = 0
		N_transizione = 0
		Nr_Record.Text = 0
		Cursor = System.Windows.Forms.Cursors.Default
		Exit Sub
	End If

	If Correzione_Guidata = True Then
		Me.Hide()
	Else
		' Counts the ledger rows that share this transaction number and site. More than two rows,
		' for example 3 rows for one transaction, opens m_partitadoppia_errori instead of the
		' normal correction view.
		sql = "select count(idtransazione) as Righe from partitadoppia "
		sql = sql + vbCrLf & " where "
		sql = sql + vbCrLf & " numerotransazione =" & N_transizione
		sql = sql + vbCrLf & " and "
		sql = sql + vbCrLf & " partitadoppia.idsede =" & Sede_Passaggio

		With rrcd1
			.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			If .EOF = False Then
				If .Fields("Righe").Value > 2 Then
					.Close()
					LoadForm("m_partitadoppia_errori", True)
					Me.Hide()
					Exit Sub
				End If
				.Close()
			End If

		End With
		' With two or fewer rows the transaction is shown again, the item list is reloaded and
		' ControllaSpunta runs.
		Visualizza()
		Option1_2.Checked = True
		CaricaDcBItem()
		ControllaSpunta()


	End If

End Sub

Private Sub DataGrid2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid2.KeyUp
On Error Resume Next
	If DataGrid2 Is Nothing Then Exit Sub
	' The scroll position and current row are saved on every key release, so Ridimensiona and
	' other code can come back to the same place in the grid.
	PosStart1 = DataGrid2.FirstDisplayedScrollingRowIndex
	PosDgv1 = DataGrid2.CurrentRow.Index

	If eventArgs.KeyCode = Keys.F12 Then
		' F12 removes the column auto-filter and refits row heights, then stops, so no other
		' shortcut is handled on that keystroke.
		DataGridViewAutoFilterColumnHeaderCell.RemoveFilter(DataGrid2)
		DataGrid2.AutoResizeRows()
		Exit Sub
	End If
	If eventArgs.Control And eventArgs.KeyCode = Keys.OemOpenBrackets Then
		MsgBox(S_Info_DblClick & vbCrLf & "<Ctrl> + S to Check/Un-Check the rekord" & vbCrLf & "<Ctrl> + Z Check all rekords  " & vbCrLf & "<Ctrl> + X to Un-Check all  rekords   ", MsgBoxStyle.OkOnly)
		Exit Sub
	End If

On Error Resume Next
	If IsNothing.IsNt(DataGrid2.Rows.Count) = True Then Exit Sub
	PosStart1 = DataGrid2.FirstDisplayedScrollingRowIndex
	PosDgv1 = 0
	PosDgv1 = DataGrid2.CurrentRow.Index

	'*****************************************************************************************
	If eventArgs.Control And eventArgs.KeyCode = Keys.S Then
		N_transizione = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("numerotransazione").Value

		Sede_Passaggio = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idsede").Value

		pos = DataGrid2.CurrentRow.Index
		If IsNothing.IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Spunta").Value) = True Then

			sql = "update partitadoppia "
			sql = sql + vbCrLf & " set spunta = 1 "
			sql = sql + vbCrLf & " where numerotransazione =" & N_transizione
			sql = sql + vbCrLf & " and idsede =" & Sede_Passaggio
			EseguiSqlComm(sql)
			sql = "update  " & NomeTabella
			sql = sql + vbCrLf & " set spunta = 1 "
			sql = sql + vbCrLf & " where numerotransazione =" & N_transizione
			sql = sql + vbCrLf & " and idsede =" & Sede_Passaggio
			EseguiSqlComm(sql)
			N_transizione = 0
			Sede_Passaggio = 0
		Else
			sql = "update partitadoppia "
			sql = sql + vbCrLf & " set spunta = 0 "
			sql = sql + vbCrLf & " where numerotransazione =" & N_transizione
			sql = sql + vbCrLf & " and idsede =" & Sede_Passaggio
			EseguiSqlComm(sql)
			sql = "update  " & NomeTabella
			sql = sql + vbCrLf & " set spunta = 0 "
			sql = sql + vbCrLf & " where numerotransazione =" & N_transizione
			sql = sql + vbCrLf & " and idsede =" & Sede_Passaggio
			EseguiSqlComm(sql)
			N_transizione = 0
			Sede_Passaggio = 0
		End If
		On Error Resume Next
		Ridimensiona()
	End If

	' Ctrl+Z asks for confirmation, then sets spunta = 1 for the transaction of each grid row in
	' turn. With 3 rows, C_rig takes the values 0, 1 and 2, and the loop stops at 3. Each row's
	' keys are zeroed after its two updates.
	If eventArgs.Control And eventArgs.KeyCode = Keys.Z Then
		If MsgBox(S_Sicuro, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then Exit Sub
		C_rig = 0
		DataGrid2.Rows(C_rig).Selected = True
		Do Until C_rig >= DataGrid2.Rows.Count
			DataGrid2.Rows(C_rig).Selected = True
			N_transizione = DataGrid2.Rows(C_rig).Cells("numerotransazione").Value
			Sede_Passaggio = DataGrid2.Rows(C_rig).Cells("idsede").Value
			pos = DataGrid2.CurrentRow.Index

			sql = "update partitadoppia "
			sql = sql + vbCrLf & " set spunta = 1 "
			sql = sql + vbCrLf & " where numerotransazione =" & N_transizione
			sql = sql + vbCrLf & " and idsede =" & Sede_Passaggio
			EseguiSqlComm(sql)
			sql = "update  " & NomeTabella
			sql = sql + vbCrLf & " set spunta = 1 "
			sql = sql + vbCrLf & " where numerotransazione =" & N_transizione
			sql = sql + vbCrLf & " and idsede =" & Sede_Passaggio
			EseguiSqlComm(sql)
			N_transizione = 0
			Sede_Passaggio = 0
			C_rig += 1
		Loop
		On Error Resume Next
		Ridimensiona()
	End If
	' Ctrl+X clears the flag only on rows with eurodepositi > 0 or importodepositi > 0. Rows that
	' hold only withdrawals keep their spunta value.
	If eventArgs.Control And eventArgs.KeyCode = Keys.X Then
		If MsgBox(S_Sicuro, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then Exit Sub
		C_rig = 0
		DataGrid2.Rows(C_rig).Selected = True
		Do Until C_rig >= DataGrid2.Rows.Count
			DataGrid2.Rows(C_rig).Selected = True
			N_transizione = DataGrid2.Rows(C_rig).Cells("numerotransazione").Value
			Sede_Passaggio = DataGrid2.Rows(C_rig).Cells("idsede").Value
			pos = DataGrid2.CurrentRow.Index

			sql = "update partitadoppia "
			sql = sql + vbCrLf & " set spunta = 0 "
			sql = sql + vbCrLf & " where numerotransazione =" & N_transizione
			sql = sql + vbCrLf & " and idsede =" & Sede_Passaggio
			sql = sql + vbCrLf & " and (eurodepositi > 0 or importodepositi > 0)"
			EseguiSqlComm(sql)
			sql = "update  " & NomeTabella
			sql = sql + vbCrLf & " set spunta = 0 "
			sql = sql + vbCrLf & " where numerotransazione =" & N_transizione
			sql = sql + vbCrLf & " and idsede =" & Sede_Passaggio
			sql = sql + vbCrLf & " and (eurodepositi > 0 or importodepositi > 0)"
			EseguiSqlComm(sql)
			N_transizione = 0
			Sede_Passaggio = 0
			C_rig += 1
		Loop
		On Error Resume Next
		Ridimensiona()
	End If

End Sub

Private Sub I_partita_doppiaAmantiXls_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
	Dim x As Double
	Dim AltezzaPulCom6 As Double = Command6.Top
	Dim y As Double
	Dim AltezzaPulCom7 As Double = Command7.Top
	x = Command6.Left
	y = Command7.Left

	' largo holds how much the grid has grown relative to largoInizio, measured before the grid is
	' resized below.
	largo = DataGrid2.Width
	largo = largo - largoInizio


	' The grid follows the form width with an 80-pixel margin, so a 1000-wide form gives a
	' 920-wide grid. Label21 spans the top edge, and Frame1 moves to 20 pixels below the grid's
	' bottom.
	DataGrid2.Width = Me.Width - 80

	Label21.Width = Me.Width
	Label21.SetBounds(0, 0, Me.Width, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y Or Windows.Forms.BoundsSpecified.Width)

	Frame1.SetBounds(Frame1.Left, DataGrid2.Height + DataGrid2.Top + 20, 0, 0, Windows.Forms.BoundsSpecified.X Or Windows.Forms.BoundsSpecified.Y)


End Sub

Private Sub ImportoF_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImportoF.Enter
	With ImportoF
		' Selects all existing text on entry, so typing replaces the value instead of appending to
		' it.
		.Select(0, Len(.Text))
	End With
End Sub

Private Sub ImportoF_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImportoF.KeyPress
	Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

	' Enter (13) or Tab (9) commits the value. A numeric entry goes through ControllaVirgola and
	' is formatted to two decimals, and anything else is blanked. LeggiTabella then runs and focus
	' moves to DescriptionF.
	If KeyAscii = 13 Or KeyAscii = 9 Then
		If IsNumeric(ImportoF.Text) Then
			ControllaVirgola(ImportoF.Text)
			ImportoF.Text = FormatNumber(ImportoF.Text, 2)
		Else
			ImportoF.Text = ""
		End If

		LeggiTabella()

		DescriptionF.Focus()
	End If

	eventArgs.KeyChar = Chr(KeyAscii)
	' KeyAscii is never changed in this handler, so only a NUL character would be marked handled.
	' Every other key, Enter and Tab included, still reaches the box.
	If KeyAscii = 0 Then
		eventArgs.Handled = True
	End If
End Sub


Private Sub Account_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Account.Enter
	' No project chosen means no account entry yet, so focus goes back to DcProgetto. An empty
	' amount becomes "0" before it is selected.
	If IsNothing.IsNt(C_Progetto) = True Then
		DcProgetto.Focus()
		Exit Sub
	End If


	If IsNothing.IsNt(Account.Text) = True Then Account.Text = "0"

	With Account
		.Select(0, Len(.Text))
	End With

End Sub

Private Sub Account_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles Account.KeyPress
	Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

	If KeyAscii = 13 Or KeyAscii = 9 Then


		' A numeric amount is formatted to two decimals, the cash and bank balances are
		' recomputed, and DcBitemCp is enabled and focused as the next step. A non-numeric amount
		' keeps focus with its text selected for retyping.
		If IsNumeric(Account.Text) Then
			If IsNothing.IsNt(Account.Text) = True Then
				Account.Focus()
			Else
				ControllaVirgola(Account.Text)
				Account.Text = FormatNumber(Account.Text, 2)
				Saldo_Cassa1.Text = Saldo_Cassa()
				Saldo_Banca1.Text = Saldo_Banca()
				DcBitemCp.Enabled = True
				DcBitemCp.Focus()
			End If
		Else
			Account.Focus()
			Account.SelectionStart = 0
			Account.SelectionLength = Len(Account.Text)
		End If
	End If

	eventArgs.KeyChar = Chr(KeyAscii)
	If KeyAscii = 0 Then
		eventArgs.Handled = True
	End If
End Sub


Private Sub DCBItem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem.Enter
	' Same project guard as Account_Enter: the item list cannot be used until C_Progetto has a
	' value.
	If IsNothing.IsNt(C_Progetto) = True Then
		DcProgetto.Focus()
		Exit Sub
	End If
	With DCBItem
		.Select(0, Len(.Text))
	End With

End Sub

Private Sub DCBItem_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCBItem.SelectionChangeCommitted

	If DCBItem.SelectedValue Is Nothing Then Exit Sub
	' The chosen account id becomes C_Conto, and Conto_Collegato maps it to the group in
	' C_IdGruppo, which the badge and supplier checks below need.
	C_Conto = DCBItem.SelectedValue

	DCBItem.Text = DCBItem.GetItemText(DCBItem.SelectedItem)

	If IsNothing.IsNt(C_Conto) = True Then
		DCBItem.Focus()
		Exit Sub
	End If


	C_IdGruppo = Conto_Collegato(C_Conto)

	If IsNothing.IsNt(C_Conto) = False And IsNothing.IsNt(C_IdGruppo) = False Then
		' For badge accounts, DataCombo2 is enabled with a white background and focused so a badge
		' can be picked, and the supplier path is skipped.
		If F_UsaBadge(C_Conto) = True Then

			Label15.Text = "Badge"
			DataCombo2.Enabled = True
			DataCombo2.Visible = True
			DataCombo2.BackColor = ColorTranslator.FromOle(&HFFFFFF)
			DataCombo2.Focus()

			Exit Sub
		End If
	End If

	If IsNothing.IsNt(C_Conto) = False And IsNothing.IsNt(C_IdGruppo) = False Then
		Variabile_passaggio = C_Conto
		Variabile_passaggio1 = C_IdGruppo

		' When IdContoLeggi returns False, the account needs no supplier. C_fornitore is zeroed,
		' the budget and spent amount are shown, and focus jumps to Description.
		If IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) = False Then

			DataCombo2.BackColor = ColorTranslator.FromOle(&HC0FFFF)
			C_fornitore = 0
			S_budget.Text = "0,00"
			If IsNothing.IsNt(C_Conto) = False Then
				rrcd0.Open("select idmastro,idprogetto from conti where idconto= " & C_Conto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
				' Only accounts whose idmastro is 4 show a budget, taken from Valore_budget with
				' the account's own project, and only they tint DCBItem.
				If rrcd0.Fields("Idmastro").Value = 4 Then
					S_budget.Text = FormatNumber(Valore_budget(rrcd0.Fields("idprogetto").Value, C_Conto), 2)
					DCBItem.BackColor = ColorTranslator.FromOle(&HFFFFC0)
				End If
				rrcd0.Close()
				Saldo1.Text = FormatNumber(Speso_budget_1(0, C_Conto, C_Progetto), 2)
			End If
			Description.Focus()
			Exit Sub
		End If

		' Otherwise the account needs a supplier, so Label15 and DataCombo2 are shown and
		' DataCombo2 takes focus.
		Label15.Visible = True
		Label15.Text = "Supplier"

		DataCombo2.Visible = True
		DataCombo2.BackColor = ColorTranslator.FromOle(&HFFFFFF)
		DataCombo2.Focus()
	End If

End Sub

Private Sub DCBItem_KeyPress(ByVal eventSender As System.Object, e As KeyPressEventArgs) Handles DCBItem.KeyPress

	' Only Enter or Tab confirm the account; every other key leaves the handler at once.
	If Asc(e.KeyChar) <> 13 And Asc(e.KeyChar) <> 9 Then Exit Sub

	If IsNothing.IsNt(C_Conto) = True Then
		DCBItem.Focus()
		Exit Sub
	End If


	If IsNothing.IsNt(C_Conto) = False Then
		' Repeats the SelectionChangeCommitted checks using the C_Conto already set, so confirming
		' by keyboard follows the same badge, no-supplier or supplier routes. The one difference
		' is that the no-supplier route also sets DataCombo2 to "Seleziona".
		C_IdGruppo = Conto_Collegato(C_Conto)
	End If

	If IsNothing.IsNt(C_Conto) = False And IsNothing.IsNt(C_IdGruppo) = False Then
		Variabile_passaggio = C_Conto
		Variabile_passaggio1 = C_IdGruppo
		If F_UsaBadge(C_Conto) = True Then

			Label15.Text = "Badge"
			DataCombo2.Enabled = True
			DataCombo2.Visible = True
			DataCombo2.BackColor = ColorTranslator.FromOle(&HFFFFFF)
			DataCombo2.Focus()

			Exit Sub
		End If

		If IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) = False Then

			DataCombo2.BackColor = ColorTranslator.FromOle(&HC0FFFF)
			C_fornitore = 0
			DataCombo2.Text = "Seleziona"
			S_budget.Text = "0,00"

			If IsNothing.IsNt(C_Conto) = False Then
				rrcd0.Open("select idmastro,idprogetto from conti where idconto= " & C_Conto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

				If rrcd0.Fields("Idmastro").Value = 4 Then
					S_budget.Text = FormatNumber(Valore_budget(rrcd0.Fields("idprogetto").Value, C_Conto), 2)
					DCBItem.BackColor = ColorTranslator.FromOle(&HFFFFC0)
				End If
				rrcd0.Close()
				Saldo1.Text = FormatNumber(Speso_budget_1(0, C_Conto, C_Progetto), 2)
			End If
			Description.Focus()
			Exit Sub
		End If

		Label15.Visible = True
		Label15.Text = "Supplier"
		DataCombo2.Visible = True
		DataCombo2.BackColor = ColorTranslator.FromOle(&HFFFFFF)
		DataCombo2.Focus()
	End If

End Sub


End Class
