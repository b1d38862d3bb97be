' Maintains the GruppiCoGe classification rows shown in DataGrid1. Ridimensiona queries the table,
' with optional filters, binds the result to the grid and restores the previous scroll position
' and selection. Visualizza copies the current grid row into the edit controls and form-level
' fields. Salvataggio writes those controls back through the ADODB recordset rrcd1, either
' updating the row whose key is in N_riga or adding a new row, and then reloads the grid. Inline
' grid edits go through CellEndEdit, which stores only the Dettagli column. N_riga, PosDgv1,
' PosStart1 and SalvaValore are shared by these methods and are cleared after a save, so a later
' call does not reuse a stale row.
Imports System.Data.SqlClient
Partial Class Classificazione_coge
	Inherits System.Windows.Forms.Form

#Region "Codice generato da Progettazione Windows Form "
#End Region

	''' <summary>
	''' When a cell edit ends, writes the value to the same-named GruppiCoGe field of the row
	''' identified by its IdAutonumber cell, then reloads the grid.
	''' </summary>
	Private Sub DataGrid1_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DataGrid1.CellEndEdit
		If DataGrid1 Is Nothing Then Exit Sub

		If IsNothing.IsNt(DataGrid1.Rows.Count) Then Exit Sub
		If IsNothing.IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value) Then Exit Sub
		' N_riga is the row key shared with Salvataggio and Visualizza. It is cleared again before
		' this method returns on both the save path and the non-Dettagli path.
		N_riga = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value
		If IsNothing.IsNt(N_riga) Then Ridimensiona() : SalvaValore = "" : Exit Sub


		Dim colname As String = DataGrid1.Columns(e.ColumnIndex).Name
		Dim colindex As Integer

		colindex = e.ColumnIndex

		' Only the Dettagli column goes on to the database write. For any other column, a null
		' cell gets SalvaValore back; otherwise the shared state is reset and nothing is stored,
		' so BExcl, CDir and CFix edits are not persisted here.
		Select Case colname
			Case "Dettagli"
			Case Else
				' The row index comes from PosDgv1, the position last recorded by Visualizza or by
				' a previous save, not from CurrentRow.
				If IsDBNull(DataGrid1.Rows(PosDgv1).Cells(colname).Value) = True Then
					DataGrid1.Rows(PosDgv1).Cells(colname).Value = SalvaValore
					SalvaValore = ""
					Exit Sub
				Else
					N_riga = 0
					SalvaValore = ""
					Exit Sub
				End If
		End Select

		' A cleared Dettagli cell is refilled from SalvaValore, so no null is written to the
		' table.
		If IsDBNull(DataGrid1.Rows(PosDgv1).Cells(colname).Value) = True Then
			DataGrid1.Rows(PosDgv1).Cells(colname).Value = SalvaValore
			SalvaValore = ""

			Exit Sub
		End If

		Dim Valore As String = DataGrid1.Rows(PosDgv1).Cells(colname).Value
		Valore = Trim(Valore)
		sql = "SELECT * FROM Gruppicoge  where  IdAutonumber=" & N_riga


		With rrcd1
			' A keyset cursor with pessimistic locking lets the recordset update the row in place.
			' The field is chosen by the grid column name, so grid column names must match
			' GruppiCoGe field names.
			.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			If Not .EOF Then
				.Fields(colname).Value = Valore
				.Update()
			End If
			.Close()
		End With

		' Scroll position and current row are captured before Ridimensiona rebinds the grid, which
		' then scrolls back and reselects the same row.
		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = 0
		PosDgv1 = DataGrid1.CurrentRow.Index


		Ridimensiona()

		N_riga = 0
		SalvaValore = ""


		N_transizione = 0
		Sede_Passaggio = 0

	End Sub

	''' <summary>
	''' Rebuilds the grid from GruppiCoGe joined to MacroContiCoGe. The formatting below addresses
	''' columns by position, so it depends on the SELECT order: 0 IDGruppo, 1 Gruppi, 2 Sottogruppi,
	''' 3 Dettagli, 4 Category, 5 Number, 6 Number1, 7 BudgetItem, 8 BExcl, 9 IdGruppi, 10 CDir, 11
	''' CFix, 12 IdSottogruppi, 13-14 the two IDMacro, 15 Natura, 16 IDBilCee, 17 idautonumber.
	''' </summary>
	Private Sub Ridimensiona()

		On Error Resume Next
		sql = "SELECT "
		sql &= vbCrLf & " GruppiCoGe.IDGruppo, "
		sql &= vbCrLf & " GruppiCoGe.Gruppi, "
		sql &= vbCrLf & " GruppiCoGe.Sottogruppi, "
		sql &= vbCrLf & " GruppiCoGe.Dettagli,"
		sql &= vbCrLf & " GruppiCoGe.Category, "
		sql &= vbCrLf & " GruppiCoGe.Number, "
		sql &= vbCrLf & " GruppiCoGe.Number1, "
		sql &= vbCrLf & " GruppiCoGe.BudgetItem, "
		sql &= vbCrLf & " GruppiCoGe.BExcl, "
		sql &= vbCrLf & " GruppiCoGe.IdGruppi, "
		sql &= vbCrLf & " GruppiCoGe.CDir, "
		sql &= vbCrLf & " GruppiCoGe.CFix, "
		sql &= vbCrLf & " GruppiCoGe.IdSottogruppi,"
		sql &= vbCrLf & " GruppiCoGe.Idmacro, "
		sql &= vbCrLf & " MacroContiCoGe.IDMacro, "
		sql &= vbCrLf & " MacroContiCoGe.Natura, "
		sql &= vbCrLf & " GruppiCoGe.IDBilCee, "
		sql &= vbCrLf & " gruppicoge.idautonumber "

		sql &= vbCrLf & " FROM GruppiCoGe "

		sql &= vbCrLf & " left JOIN MacroContiCoGe ON GruppiCoGe.IDMacro = MacroContiCoGe.IDMacro"

		' When Id_SedeGlobale is above 1, the list is limited to macro 3 and to IdGruppi codes
		' matching C.IV.%.2. Check1 then narrows it further.
		If Id_SedeGlobale > 1 Then

			sql &= vbCrLf & " WHERE (gruppicoge.idmacro =3) AND (gruppicoge.IDGruppi like 'C.IV.%.2')"

			If Check1.Checked = True Then
				' With Check1 ticked, only rows needing attention remain: those whose
				' IdGruppi/IdMacro pair has no gruppicogericlcee entry, or whose BudgetItem is
				' used by more than one row. For example, two rows sharing BudgetItem A1 both
				' appear even if they are classified.
				sql &= vbCrLf & " AND (not exists ("
				sql &= vbCrLf & "       select idcodice from gruppicogericlcee where"
				sql &= vbCrLf & "              idcodice = gruppicoge.idgruppi"
				sql &= vbCrLf & "              and idmacroconticoge = gruppicoge.idmacro"
				sql &= vbCrLf & " )"

				sql &= vbCrLf & " OR ((SELECT COUNT(C.BudgetItem) AS Conta"
				sql &= vbCrLf & "       FROM   gruppicoge AS C"
				sql &= vbCrLf & " WHERE (BudgetItem = gruppicoge.BudgetItem)) > 1)) "
			End If
		Else
			If Check1.Checked = True Then

				sql &= vbCrLf & " WHERE not exists ("
				sql &= vbCrLf & "       select idcodice from gruppicogericlcee where"
				sql &= vbCrLf & "              idcodice = gruppicoge.idgruppi"
				sql &= vbCrLf & "              and idmacroconticoge = gruppicoge.idmacro"
				sql &= vbCrLf & " )"

				sql &= vbCrLf & " OR ((SELECT COUNT(C.BudgetItem) AS Conta"
				sql &= vbCrLf & "       FROM   gruppicoge AS C"
				sql &= vbCrLf & " WHERE (BudgetItem = gruppicoge.BudgetItem)) > 1) "
			End If

		End If
		sql &= vbCrLf & " ORDER BY "
		sql &= vbCrLf & " GruppiCoGe.budgetitem"

		' From here a failure shows the error text and ends the method, which skips the layout and
		' the selection restore.
		On Error GoTo errorihandler
		Apri_Cs()
		Elenco = New DataTable

		Command = cs.CreateCommand

		Command.CommandText = sql

		' The exact query text is kept in StringaExportDataGrid1 so that other code can reuse it.
		StringaExportDataGrid1 = Command.CommandText

		Elenco.Clear()
		Elenco.Load(Command.ExecuteReader)
		Command.Dispose()

		DataGrid1.InitializeLifetimeService()

		Dim bs As BindingSource

		bs = New BindingSource(Elenco, vbNullString)

		DataGrid1.ReadOnly = False

		' Binding through a BindingSource and replacing the header cells with auto-filter cells
		' enables per-column filtering; F12 in DataGrid1_KeyUp clears it.
		DataGrid1.DataSource = bs


		If DataGrid1.DataSource IsNot Nothing Then

			For Each column As DataGridViewColumn In DataGrid1.Columns
				column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
				column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
			Next
		End If

		DataGrid1.AutoResizeColumns()
		DataGrid1.AutoResizeRows()

		Cs_close(cs, Command)
		DataGrid1.Refresh()
		DataGrid1.ReadOnly = False

		' Every column is first set read-only and yellow. Then only the BExcl, CDir, CFix and
		' Dettagli columns become editable and white, so only these can raise CellEndEdit.
		For i = 0 To DataGrid1.Columns.Count - 1
			DataGrid1.Columns(i).ReadOnly = True
			DataGrid1.Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
		Next
		DataGrid1.Columns("BExcl").ReadOnly = False
		DataGrid1.Columns("CDir").ReadOnly = False
		DataGrid1.Columns("CFix").ReadOnly = False
		DataGrid1.Columns("Dettagli").ReadOnly = False
		DataGrid1.Columns("BExcl").DefaultCellStyle.BackColor = Color.White
		DataGrid1.Columns("CDir").DefaultCellStyle.BackColor = Color.White
		DataGrid1.Columns("CFix").DefaultCellStyle.BackColor = Color.White
		DataGrid1.Columns("Dettagli").DefaultCellStyle.BackColor = Color.White
		' Indexes 8, 10 and 11 are BExcl, CDir and CFix in the SELECT order.
		DataGrid1.Columns(8).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
		DataGrid1.Columns(10).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
		DataGrid1.Columns(11).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter

		' Columns 1-3 hold the group texts and columns 4-6 the Category, Number and Number1 codes,
		' so each pair gets the same header.
		DataGrid1.Columns(1).HeaderText = "Mastro"
		DataGrid1.Columns(2).HeaderText = "Conto"
		DataGrid1.Columns(3).HeaderText = "Sottoconto"

		DataGrid1.Columns(4).HeaderText = "Mastro"
		DataGrid1.Columns(5).HeaderText = "Conto"
		DataGrid1.Columns(6).HeaderText = "Sottoconto"

		DataGrid1.Columns(9).HeaderText = "IV Cee"
		DataGrid1.Columns(10).HeaderText = "Costi Dir."
		DataGrid1.Columns(13).HeaderText = "Tipo"

		DataGrid1.Columns(0).Visible = False

		DataGrid1.Columns(1).Width = 240
		DataGrid1.Columns(2).Width = 300
		DataGrid1.Columns(3).Width = 320

		DataGrid1.Columns(4).Width = 60
		DataGrid1.Columns(5).Width = 60
		DataGrid1.Columns(6).Width = 60
		DataGrid1.Columns(7).Width = 80
		DataGrid1.Columns(8).Width = 60
		DataGrid1.Columns(9).Width = 60
		DataGrid1.Columns(10).Width = 60
		DataGrid1.Columns(11).Visible = False
		DataGrid1.Columns(12).Visible = False
		DataGrid1.Columns(13).Visible = False
		DataGrid1.Columns(14).Visible = False
		DataGrid1.Columns(15).Width = 120
		DataGrid1.Columns(16).Visible = False
		DataGrid1.Columns(17).Visible = False

		' The CDir column (index 10) stays visible only when Id_SedeGlobale equals 1.
		If Id_SedeGlobale <> 1 Then
			DataGrid1.Columns(10).Visible = False
		End If

		TraduciFormDataGrid_classificazione_coge()

		' Errors are ignored from here, so an empty grid or a saved position now out of range does
		' not stop the reload.
		On Error Resume Next

		DataGrid1.Rows(0).Selected = False
		' The previous scroll position and row are restored only when PosDgv1 holds a position
		' recorded by CellEndEdit or Visualizza.
		If IsNothing.IsNt(PosDgv1) = False Then


			DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1

			DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False

			DataGrid1.Rows(0).Selected = False
			DataGrid1.Rows(PosDgv1).Selected = True

		End If
		Exit Sub
errorihandler:
		MsgBox(Err.Description)
	End Sub

	''' <summary>
	''' Clears the edit controls and shared selection fields before a new entry. C_idCodice is
	''' reloaded from gruppicogericlcee using key 0 rather than being set directly.
	''' </summary>
	Private Sub Azzera()

		DataCombo1.Text = ""
		DataCombo2.Text = ""
		Dettagli.Text = ""
		Number.Text = ""
		Number1.Text = ""
		Budgetitem.Text = ""
		Category.Text = ""
		Sottogruppo = ""

		C_Macro = 0
		CheckCD.CheckState = CheckState.Unchecked
		IdGruppo = ""
		IDsottogruppo = ""
		C_Mas = "" : C_Con = "" : C_SubC = ""

		DcCee.Text = ""
		C_Cee = 0

		C_idCodice = CaricaValore("gruppicogericlcee", "idcodice", "idautonumber", C_Cee)
		DCQuadroBil.Text = ""
	End Sub
	''' <summary>
	''' Saves the edit controls into GruppiCoGe, updating or inserting according to N_riga, then
	''' reloads the grid. If BudgetItem duplicates another row, it sets Errore and stops without
	''' writing.
	''' </summary>
	Private Sub Salvataggio()
		Dim Valore As String


		Dim IdVecchioGruppo As Double

		Budgetitem.Text = Trim(Budgetitem.Text)
		If IsNothing.IsNt(Budgetitem.Text) = False Then

			sql = "select * from gruppicoge where "
			' When editing, the row itself is excluded from the check. For example, N_riga 12 with
			' BudgetItem B7 conflicts only if some other row also has B7.
			If IsNothing.IsNt(N_riga) = False Then
				sql &= vbCrLf & " not idautonumber=" & N_riga
				sql &= vbCrLf & " and "
			End If
			sql &= vbCrLf & " budgetitem = '" & Replace(Budgetitem.Text, "'", "''") & "'"

			With rrcd1
				.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

				If Not .EOF Then
					MsgBox(S_DoubledNA)
					Errore = True
					.Close()
					Exit Sub
				End If
				.Close()
			End With
		End If


		IdGruppo = Trim(IdGruppo)
		IDsottogruppo = Trim(IDsottogruppo)
		' IdGruppo and IDsottogruppo are cut to their first 50 characters.
		If Len(IdGruppo) > 50 Then
			IdGruppo = Mid(IdGruppo, 1, 50)
		End If

		If Len(IDsottogruppo) > 50 Then
			IDsottogruppo = Mid(IDsottogruppo, 1, 50)
		End If

		Category.Text = Trim(Category.Text)
		Number.Text = Trim(Number.Text)
		Number1.Text = Trim(Number1.Text)
		Dettagli.Text = Trim(Dettagli.Text)

		' C_idCodice is derived from the chosen C_Cee, so IdGruppi and IDBilCee are written as a
		' matching pair.
		C_idCodice = CaricaValore("gruppicogericlcee", "idcodice", "idautonumber", C_Cee)


		' With no key, the whole table is opened only so that a new record can be appended.
		If IsNothing.IsNt(N_riga) = True Then

			sql = "select * from gruppicoge "
			With rrcd1
				.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

				.AddNew()
			End With
		Else

			sql = "select * from gruppicoge where idautonumber=" & N_riga
			With rrcd1
				.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


				' If the key is not found, a new record is added with the three flags at 0; CDir
				' becomes 1 when CheckCD is checked.
				If .EOF = True Then
					.AddNew()
					.Fields("BExcl").Value = 0
					.Fields("CDir").Value = 0
					.Fields("CFix").Value = 0
					If CheckCD.CheckState = CheckState.Checked Then
						.Fields("CDir").Value = 1
					End If
				Else
					' For an existing row, the old IdGruppo is kept so that linked conti rows can
					' be updated after the save.
					IdVecchioGruppo = .Fields("IdGruppo").Value
				End If

			End With
		End If

		' The handler resumes at the next statement, so a failing field assignment is skipped and
		' Update, the conti updates and the grid reload still run.
		On Error GoTo errorihandler
		With rrcd1
			.Fields("gruppi").Value = Trim(IdGruppo)
			.Fields("sottogruppi").Value = Trim(IDsottogruppo)
			.Fields("dettagli").Value = Dettagli.Text
			.Fields("category").Value = Category.Text
			.Fields("number").Value = Number.Text
			.Fields("number1").Value = Number1.Text
			.Fields("budgetitem").Value = Budgetitem.Text
			.Fields("IdMacro").Value = C_Macro
			.Fields("IdGruppi").Value = C_idCodice
			.Fields("IDBilCee").Value = C_Cee
			' CDir is only ever set to 1 here; an unchecked box leaves an existing row's value
			' unchanged.
			If CheckCD.CheckState = CheckState.Checked Then
				.Fields("CDir").Value = 1
			End If
			.Update()
			.Close()
		End With

		GiveIdGruppo()
		' After GiveIdGruppo, any row still without IDGruppo gets one built from its key and the
		' site. For example, idautonumber 57 with Id_SedeGlobale 2 gives 57 * 1000 + 2 = 57002.
		sql = "update gruppicoge set IDGruppo = idautonumber * 1000 + " & Id_SedeGlobale
		sql &= vbCrLf & " where IDGruppo is null or IDGruppo = 0"
		EseguiSqlComm(sql)

		' For an edited row, conti rows of project 10000001 that point at the old group id receive
		' the new IdGruppi code and the IdMacro as their mastro.
		If IsNothing.IsNt(IdVecchioGruppo) = False Then

			sql = "update conti "
			sql &= vbCrLf & "set idgruppi = '" & Replace(C_idCodice, "'", "''") & "'"
			sql &= vbCrLf & " where idgruppocoge=" & IdVecchioGruppo
			sql &= vbCrLf & " and idprogetto = 10000001"
			EseguiSqlComm(sql)

			sql = "update conti "
			sql &= vbCrLf & " set idmastro = " & C_Macro
			sql &= vbCrLf & " where idgruppocoge=" & IdVecchioGruppo
			sql &= vbCrLf & " and idprogetto = 10000001"
			EseguiSqlComm(sql)

		End If

		Close_rrcd()



		Ridimensiona()

		On Error Resume Next
		On Error Resume Next
		' The key is cleared, so the next save inserts a new row unless Visualizza sets N_riga
		' again.
		N_riga = 0
		IdVecchioGruppo = 0
		Exit Sub
errorihandler:
		Resume Next
	End Sub

	''' <summary>
	''' Loads the current grid row into the edit controls and shared fields used by Salvataggio, and
	''' records the scroll position and row for Ridimensiona. Errors are ignored throughout, so a
	''' failing cell read leaves that control as it was.
	''' </summary>
	Private Sub Visualizza()

		If IsNothing.IsNt(DataGrid1.Rows.Count) Then Exit Sub

		On Error Resume Next


		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = DataGrid1.CurrentRow.Index

		If IsNothing.IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value) = False Then
			N_riga = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutonumber").Value
		End If
		If IsNothing.IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdGruppo").Value) = False Then
		End If
		If IsNothing.IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Gruppo").Value) = False Then
			IdGruppo = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("gruppi").Value
			DataCombo1.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("gruppi").Value
		End If
		If IsNothing.IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("sottogruppi").Value) = False Then
			IDsottogruppo = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("sottogruppi").Value
			DataCombo2.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("sottogruppi").Value
		End If
		If IsNothing.IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("dettagli").Value) = False Then
			Dettagli.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("dettagli").Value
		End If
		If IsNothing.IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("category").Value) = False Then
			Category.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("category").Value
		End If
		If IsNothing.IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("number").Value) = False Then
			Number.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("number").Value
		End If
		If IsNothing.IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("number1").Value) = False Then
			Number1.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("number1").Value
		End If
		If IsNothing.IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("budgetitem").Value) = False Then
			Budgetitem.Text = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("budgetitem").Value
		End If

		On Error Resume Next
		If IsNothing.IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdMacro").Value) = False Then
			C_Macro = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdMacro").Value
			DCQuadroBil.Text = CaricaValore("macroconticoge", "Natura", "IDMacro", C_Macro)
		End If

		' IdGruppi is taken only when an IdMacro value was also found for the row.
		If IsNothing.IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdGruppi").Value) = False And IsNothing.IsNt(C_Macro) = False Then
			C_idCodice = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdGruppi").Value
		End If
		If IsNothing.IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IDBilCee").Value) = False Then
			C_Cee = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IDBilCee").Value
		End If

		sql &= vbCrLf & " GruppiCoGe.CDir, "

		If IsNothing.IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("CDir").Value) = False Then
			CheckCD.CheckState = CheckState.Checked
		Else
			CheckCD.CheckState = CheckState.Unchecked
		End If

		' Fills DcCee with the reclassification entries of the row's macro, each shown as IdCodice
		' followed by Conto and keyed by idautonumber. The displayed text is then set from C_Cee.
		CaricaCB(DcCee, "SELECT idautonumber,  IdCodice+ ' '+Conto AS Conto FROM GruppiCogeRiclCee where IDMacroContiCoge =" & C_Macro & " ORDER By Conto ", "Conto", "idautonumber")

		CaricaDcCee()
		DcCee.Text = CaricaValore("GruppiCogeRiclCee", " IdCodice+ ' '+Conto AS Conto", "idautonumber", C_Cee)


	End Sub
	''' <summary>
	''' F12 removes every filter applied through the auto-filter headers and resizes the rows to the
	''' unfiltered data.
	''' </summary>
	Private Sub DataGrid1_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataGrid1.KeyUp

		On Error Resume Next
		If DataGrid1 Is Nothing Then Exit Sub
		If eventArgs.KeyCode = Keys.F12 Then
			DataGridViewAutoFilterColumnHeaderCell.RemoveFilter(DataGrid1)
			DataGrid1.AutoResizeRows()
			Exit Sub
		End If
	End Sub

End Class
