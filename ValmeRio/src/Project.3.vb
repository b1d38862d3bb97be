' Manages the site, secondary-site, state, currency and rate-type combo boxes of the project form,
' plus two grids: one for the project's secondary sites (DataGrid1) and one for report dates
' (DataGrid3). Pressing Enter or Tab, or committing a selection, moves focus along DataCombo1,
' DataComboStato, DataCombo3, DcQuale and then ProjectLocation. A secondary site is edited by
' double-clicking a DataGrid1 row, which loads N_riga and C_SedeSecondaria. Committing DataCombo2
' or pressing Enter in it then calls SalvaSedeSecondaria, which writes to ProgettiSedi through ADO
' and reloads the grid with RidimensionaSedeSecondaria. PosStart1 and PosDgv1 remember the scroll
' position and selected row across reloads, and both grid loaders read them.
Partial Friend Class Project
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Index of the first visible DataGrid1 row, captured on double-click or key-up and restored as
	''' the scroll position after DataGrid1 or DataGrid3 is reloaded.
	''' </summary>
	Private PosStart1 As Double
	Private PosDgv1 As Double

	''' <summary>
	''' Exchange-rate type id, either picked in DcQuale or derived from the currency in DataCombo3.
	''' </summary>
	Private C_Quale As Double
	Private C_settore As Double
	''' <summary>
	''' Secondary-site id waiting to be saved, from DataCombo2 or a double-clicked grid row; set
	''' back to 0 after each save.
	''' </summary>
	Private C_SedeSecondaria As Double

	Private Sub AxDataCombo1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AxDataCombo1.Enter
		' Shows the current sector's name on entry, then selects all the text so typing replaces
		' it.
		If Not IsNt(C_settore) Then
			AxDataCombo1.Text = CaricaValore("settori", "tipo", "idSettore", C_settore)
		End If
		With AxDataCombo1
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub AxDataCombo1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AxDataCombo1.KeyPress
		' Character codes 13 and 9 are Enter and Tab; marking them handled stops the default key
		' action before focus moves on.
		If Asc(eventArgs.KeyChar) = 13 Or Asc(eventArgs.KeyChar) = 9 Then
			eventArgs.Handled = True
			DCProgetto.Focus()
		End If
	End Sub

	Private Sub DataCombo2_SelectionChangeCommitted(sender As System.Object, e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted

		If DataCombo2.SelectedValue Is Nothing Then
			Exit Sub
		End If

		C_SedeSecondaria = DataCombo2.SelectedValue
		DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
		' A committed selection is saved at once, so no separate confirm step exists.
		SalvaSedeSecondaria()

	End Sub

	Private Sub DataCombo2_Enter(eventSender As System.Object, eventArgs As System.EventArgs) Handles DataCombo2.Enter
		If Not IsNt(C_SedeSecondaria) Then
			DataCombo2.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeSecondaria)
		End If
		With DataCombo2
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub DataCombo2_KeyPress(eventSender As System.Object, e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True
			SalvaSedeSecondaria()
		End If
	End Sub
	''' <summary>
	''' Needs both a site and a project. With no row number it matches by project and site;
	''' otherwise it overwrites the row with that idautonumber. Example: N_riga 0, project 12, site
	''' 5 finds any existing 12/5 pair and rewrites it unchanged, so a repeat pick adds no
	''' duplicate; if no pair exists, AddNew inserts one.
	''' </summary>
	Private Sub SalvaSedeSecondaria()
		If IsNt(C_SedeSecondaria) Then
			Exit Sub
		End If
		If IsNt(Id_Progetto) Then Exit Sub


		With rrCd1
			sql = " select * from ProgettiSedi where "
			If IsNt(N_riga) Then
				sql &= vbCrLf & " idprogetto = " & Id_Progetto
				sql &= vbCrLf & " and idsede  = " & C_SedeSecondaria
			Else
				sql &= vbCrLf & " idautonumber  = " & N_riga
			End If
			' Keyset cursor with pessimistic locking, so the found row can be edited in place and
			' updated.
			.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			If .EOF Then
				.AddNew()
			End If
			.Fields("idprogetto").Value = Id_Progetto
			.Fields("idsede").Value = C_SedeSecondaria
			.Update()
			.Close()
		End With
		' From here on, errors are ignored for the rest of the method, for example when the grid
		' has fewer than three columns.
		On Error Resume Next
		DataGrid1.Columns(0).Width = 250
		DataGrid1.Columns(1).Visible = False
		DataGrid1.Columns(2).Visible = False

		DataCombo2.Text = ""
		RidimensionaSedeSecondaria()

		' Clearing both values makes the next DataCombo2 pick count as a new pairing, not an edit
		' of the last row.
		N_riga = 0
		C_SedeSecondaria = 0
	End Sub
	''' <summary>
	''' Reloads the project's secondary sites, joined to elencosedi for the city name and ordered by
	''' city, then binds them to DataGrid1. An unset project id becomes 0 before it goes into the
	''' query text, which is also kept in StringaExportDataGrid1.
	''' </summary>
	Private Sub RidimensionaSedeSecondaria()
		If IsNt(Id_Progetto) Then
			Id_Progetto = 0
		End If

		Apri_Cs()
		ElencoSedeSecondaria = New DataTable


		Command = cs.CreateCommand()
		Command.CommandText = "SELECT città, ProgettiSedi.idsede, idautonumber  from ProgettiSedi inner join elencosedi on elencosedi.idsede=progettisedi.idsede where idprogetto=" & Id_Progetto & " order by città"
		StringaExportDataGrid1 = Command.CommandText
		ElencoSedeSecondaria.Clear()
		ElencoSedeSecondaria.Load(Command.ExecuteReader)
		Command.Dispose()

		DataGrid1.InitializeLifetimeService()
		Dim origin As New BindingSource(ElencoSedeSecondaria, Nothing)
		DataGrid1.ReadOnly = False
		DataGrid1.DataSource = origin

		' Each column's header is wrapped in an auto-filter header cell and given a 10.2-pixel
		' font; this must happen after DataSource is set so the columns exist.
		For Each column As DataGridViewColumn In DataGrid1.Columns
			column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
			column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
		Next

		DataGrid1.RowTemplate.Height = 19

		Cs_close(cs, Command)
		DataGrid1.ReadOnly = True

		On Error Resume Next
		' Column order follows the SELECT: città is shown, while idsede and idautonumber are
		' hidden but still read by name in the grid handlers.
		DataGrid1.Columns(0).Width = 250
		DataGrid1.Columns(1).Visible = False
		DataGrid1.Columns(2).Visible = False
		On Error Resume Next

		' Clears the grid's default first-row selection; on an empty grid the error is skipped.
		DataGrid1.Rows(0).Selected = False

		' Restores the view from the last double-click or key-up. For example, PosStart1 10 and
		' PosDgv1 14 scroll row 10 to the top and select row 14; if the reloaded grid is shorter,
		' the failing lines are skipped.
		If Not IsNt(PosDgv1) Then
			DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
			DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
			DataGrid1.Rows(0).Selected = False
			DataGrid1.Rows(PosDgv1).Selected = True
		End If
	End Sub

	''' <summary>
	''' Loads the project's datereport rows into Elenco, ordered by kind, period and date, and binds
	''' them to DataGrid3.
	''' </summary>
	Private Sub RidimensionaDateInterim()
		If IsNt(Id_Progetto) Then
			Id_Progetto = 0
		End If

		Apri_Cs()
		Elenco = New DataTable


		ComOpt3 = cs.CreateCommand()
		sql = "SELECT "
		sql &= vbCrLf & " ID"
		sql &= vbCrLf & " , KindOfReport"
		sql &= vbCrLf & " , Periodo"
		sql &= vbCrLf & " , IdData"
		sql &= vbCrLf & " , IdAutoNumber"
		sql &= vbCrLf & "  FROM  "
		sql &= vbCrLf & " datereport "
		sql &= vbCrLf & " where id=" & Id_Progetto

		' When a date is entered in IdDateProroga and CheckBox3 is checked, only rows dated before
		' it are kept; the date literal comes from MinoreStringaData.
		If Not IsNt(IdDateProroga.Text) And CheckBox3.CheckState = CheckState.Checked Then
			sql &= vbCrLf & " and iddata <" & MinoreStringaData(CDate(IdDateProroga.Text))
		End If
		sql &= vbCrLf & " order by"
		sql &= vbCrLf & " KindOfReport"
		sql &= vbCrLf & " , Periodo"
		sql &= vbCrLf & " , IdData"

		ComOpt3.CommandText = sql
		StringaExportDataGrid3 = ComOpt3.CommandText
		Elenco.Clear()
		Elenco.Load(ComOpt3.ExecuteReader)
		ComOpt3.Dispose()

		DataGrid3.InitializeLifetimeService()
		Dim origin As New BindingSource(Elenco, Nothing)
		DataGrid3.ReadOnly = False
		DataGrid3.DataSource = origin

		For Each column As DataGridViewColumn In DataGrid3.Columns
			column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
			column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
		Next

		DataGrid3.RowTemplate.Height = 19

		Cs_close(cs, ComOpt3)
		DataGrid3.ReadOnly = True

		On Error Resume Next
		' ID and IdAutoNumber are hidden; only kind, period and date stay visible.
		DataGrid3.Columns(0).Visible = False
		DataGrid3.Columns(1).Width = 70
		DataGrid3.Columns(2).Width = 40
		DataGrid3.Columns(3).Width = 70
		DataGrid3.Columns(4).Visible = False
		On Error Resume Next

		DataGrid3.Rows(0).Selected = False

		' Reuses the position captured from DataGrid1, since no DataGrid3 handler here records its
		' own.
		If Not IsNt(PosDgv1) Then
			DataGrid3.FirstDisplayedScrollingRowIndex = PosStart1
			DataGrid3.Rows(DataGrid3.FirstDisplayedScrollingRowIndex).Selected = False
			DataGrid3.Rows(0).Selected = False
			DataGrid3.Rows(PosDgv1).Selected = True
		End If

		CheckBox2.Enabled = True
	End Sub
	''' <summary>
	''' Loads the clicked row's record id and site into N_riga and C_SedeSecondaria and shows the
	''' city in DataCombo2. The next commit or Enter there then overwrites this row instead of
	''' inserting one.
	''' </summary>
	Private Sub DataGrid1_DoubleClick(sender As Object, e As System.EventArgs) Handles DataGrid1.DoubleClick
		On Error Resume Next
		If IsNt(DataGrid1.Rows.Count) Then Exit Sub

		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = DataGrid1.CurrentRow.Index
		If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value) Then
			C_SedeSecondaria = 0
			N_riga = 0

			N_riga = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value
			C_SedeSecondaria = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value

			If Not IsNt(C_SedeSecondaria) Then
				DataCombo2.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeSecondaria)
			End If

			DataCombo2.Focus()

		End If

	End Sub
	Private Sub DataGrid1_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
		On Error Resume Next
		If DataGrid1 Is Nothing Then
			Exit Sub
		End If
		If IsNt(DataGrid1.Rows.Count) Then Exit Sub

		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = DataGrid1.CurrentRow.Index

		' Key code 123 is F12, which resets every row to the standard 19-pixel height.
		If e.KeyCode = 123 Then
			DataGrid1.RowTemplate.Height = 19
			For Each r As DataGridViewRow In DataGrid1.Rows
				r.Height = 19
			Next
		ElseIf e.KeyCode = Keys.D Then
			N_riga = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value
			sql = " DELETE from ProgettiSedi where "
			sql &= vbCrLf & " idautonumber  = " & N_riga
			cn.Execute(sql)
			RidimensionaSedeSecondaria()
		Else
		End If

	End Sub
	''' <summary>
	''' Takes the chosen main site. If a previous site (C_sede_old) is set, the user is asked before
	''' replacing it, and answering No restores the previous id.
	''' </summary>
	Private Sub DataCombo1_SelectionChangeCommitted(ByVal sender As System.Object,
		ByVal e As System.EventArgs) Handles DataCombo1.SelectionChangeCommitted


		If DataCombo1.SelectedValue Is Nothing Then
			Exit Sub
		End If

		C_Sede = DataCombo1.SelectedValue
		If C_sede_old <> 0 Then
			If MsgBox(S_SicSostituire, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
				C_Sede = C_sede_old
				DataCombo1.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)
			End If
		End If

		DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)
		DataComboStato.Focus()


	End Sub
	Private Sub DataCombo1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo1.KeyUp
		' F9 without Shift opens the site list form and hides this one.
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
			Me.Cursor = System.Windows.Forms.Cursors.AppStarting
			LoadForm("frm_elenco_sedi", True)
			Me.Hide()
			Me.Cursor = System.Windows.Forms.Cursors.Default
		End If
	End Sub

	Private Sub DataCombo1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo1.Enter
		DataCombo1.Select(0, Len(DataCombo1.Text))


	End Sub

	''' <summary>
	''' Enter or Tab only move on to the state combo once a site is chosen.
	''' </summary>
	Private Sub DataCombo1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True
			If Not IsNt(C_Sede) Then
				DataComboStato.Focus()
			End If
		End If
	End Sub
	''' <summary>
	''' On leaving the site combo, fills DataCombo3 with the currencies for that site, defaults the
	''' currency to 1001 if unset, and shows its description.
	''' </summary>
	Private Sub DataCombo1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo1.Leave
		If IsNt(C_Sede) Then Exit Sub
		CaricaCB(DataCombo3, StringaCaricaValute(C_Sede), "descrizione", "id")


		On Error Resume Next
		If IsNt(C_Valuta) Then
			C_Valuta = 1001
		End If
		DataCombo3.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)

	End Sub
	Private Sub DataCombo3_SelectionChangeCommitted(ByVal sender As System.Object,
		ByVal e As System.EventArgs) Handles DataCombo3.SelectionChangeCommitted

		If DataCombo3.SelectedValue Is Nothing Then
			Exit Sub
		End If

		' Stores the currency, then derives the rate type using the rule described below.
		C_Valuta = DataCombo3.SelectedValue
		DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)

		If IsDBNull(C_Quale) Then
			C_Quale = 0
		End If

		' Rate-type rule: for currency 1001 with no type chosen, type 1, or 2 when F_UsaUic is
		' true; with V_vellalor, type 7 unless the currency text is exactly "Usd", which keeps the
		' current type; otherwise type 3. The same rule is repeated in DataCombo3_KeyPress and
		' both must stay in step.
		If C_Valuta = 1001 And IsNt(C_Quale) Then
			C_Quale = 1
			If F_UsaUic() Then
				C_Quale = 2
			End If
		ElseIf V_vellalor = True Then
			If DataCombo3.Text Like "Usd" Then
			Else
				C_Quale = 7 'GBPOUND = 5
			End If
		Else
			C_Quale = 3
		End If
		' Id_LinguaClient is passed as the CambiWhat column to read the description from; sql only
		' holds it briefly and is cleared afterwards.
		sql = Id_LinguaClient
		DcQuale.Text = CaricaValore("CambiWhat", sql, "id", C_Quale)
		Sql = ""

		DcQuale.Focus()

	End Sub

	Private Sub DcQuale_SelectionChangeCommitted(ByVal sender As System.Object,
		ByVal e As System.EventArgs) Handles DcQuale.SelectionChangeCommitted

		If DcQuale.SelectedValue Is Nothing Then
			Exit Sub
		End If

		C_Quale = DcQuale.SelectedValue
		DcQuale.Text = DcQuale.GetItemText(DcQuale.SelectedItem)
		ProjectLocation.Focus()

	End Sub

	Private Sub DcQuale_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcQuale.Enter
		On Error Resume Next
		With DcQuale
			.Select(0, Len(.Text))
		End With

	End Sub
	Private Sub DcQuale_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcQuale.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			If Not IsNt(C_Quale) Then
			End If
			ProjectLocation.Focus()
		End If
	End Sub


	''' <summary>
	''' Applies the same rate-type rule as the commit handler, but it uses the currency already held
	''' in C_Valuta, first defaulting it to 1001.
	''' </summary>
	Private Sub DataCombo3_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo3.KeyPress
		Dim Keyascii As Short = Asc(e.KeyChar)
		If Keyascii = 13 Or Keyascii = 9 Then
			e.Handled = True


			If IsNt(C_Valuta) Then
				C_Valuta = 1001
			End If
			If IsDBNull(C_Quale) Then
				C_Quale = 0
			End If

			If C_Valuta = 1001 And IsNt(C_Quale) Then
				C_Quale = 1
				If F_UsaUic() Then
					C_Quale = 2
				End If
			ElseIf V_vellalor = True Then
				If DataCombo3.Text Like "Usd" Then
				Else
					C_Quale = 7 'GBPOUND = 5

				End If
			Else
				C_Quale = 3
			End If
			sql = Id_LinguaClient
			DcQuale.Text = CaricaValore("CambiWhat", sql, "id", C_Quale)
			sql = ""
			DcQuale.Focus()
		End If
	End Sub

	Private Sub DataComboStato_SelectionChangeCommitted(ByVal sender As System.Object,
		ByVal e As System.EventArgs) Handles DataComboStato.SelectionChangeCommitted

		If DataComboStato.SelectedValue Is Nothing Then
			Exit Sub
		End If

		C_Stato = DataComboStato.SelectedValue
		DataComboStato.Text = DataComboStato.GetItemText(DataComboStato.SelectedItem)
		DataCombo3.Focus()
	End Sub
	''' <summary>
	''' Only when a site is set and no state is chosen: takes the site's state from elencosedi,
	''' falls back to Id_StatoGlobale, and shows that state's description.
	''' </summary>
	Private Sub DataComboStato_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataComboStato.Enter
		If Not IsNt(C_Sede) And IsNt(C_Stato) Then
			C_Stato = CaricaValore("elencosedi", "idstato", "idsede", C_Sede)
			If IsNt(C_Stato) Then
				C_Stato = Id_StatoGlobale
			End If
			On Error Resume Next
			DataComboStato.Text = ""
			If Not IsNt(C_Stato) Then
				DataComboStato.Text = CaricaValore("stati", "descstato", "idstato", C_Stato)
			End If

		End If

	End Sub

	''' <summary>
	''' Enter or Tab moves on to the currency combo.
	''' </summary>
	Private Sub DataComboStato_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataComboStato.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True
			DataCombo3.Focus()
		End If
	End Sub

End Class
