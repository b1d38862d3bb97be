' Lists double-entry ledger rows near a chosen registration number for one branch, so the user can
' pick a row and send it to a distribution form. Check1 decides which of two queries Ridimensiona
' builds. Unchecked, it shows rows for accounts with idmastro 1 or 4, along with their project
' title. Checked, it shows grouped rows for idmastro 2–3 on project 10000001, optionally filtered
' by the contact and account chosen in DataCombo2 and DataCombo3, with an extra Saldo column.
' Picking a row copies its transaction id, number and branch into shared variables before LoadForm
' opens the next form and this one hides. PosDgv1 and PosStart1 carry the selected row and scroll
' position across reloads, and Load purges orphan distribution rows and rebuilds a per-machine
' TempLgg table.
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Partial Friend Class RipartizioneSpese
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Branch id chosen in DataCombo1, defaulted from Id_SedeGlobale when DataCombo1 gets focus; it
	''' is concatenated straight into the SQL filters.
	''' </summary>
	Private C_Sede As Short
	''' <summary>
	''' Reassigned from cs.CreateCommand on every load, so it only ever holds the most recent query.
	''' </summary>
	Private Command01 As New SqlCommand
	''' <summary>
	''' Index of the row the user last acted on, reselected by Ridimensiona after the grid is
	''' rebound.
	''' </summary>
	Dim PosDgv1 As Integer
	''' <summary>
	''' First visible row index saved with PosDgv1, so the reloaded grid scrolls back to the same
	''' place.
	''' </summary>
	Dim PosStart1 As Integer
	''' <summary>
	''' Receives the text of the last query run by Ridimensiona.
	''' </summary>
	Dim StringaExportDataGrid1 As String
	''' <summary>
	''' Contact filter for checked mode; zero after Load and replaced whenever DataCombo2 commits a
	''' selection.
	''' </summary>
	Dim C_Contatto As Double
	''' <summary>
	''' Account filter for checked mode; zero after Load and replaced whenever DataCombo3 commits a
	''' selection.
	''' </summary>
	Dim C_Conto As Double
	Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")

	''' <summary>
	''' Builds the SQL for the mode set by Check1, loads it into a DataTable, binds it through a
	''' BindingSource and then styles columns by position. Finally it translates the grid and
	''' restores the saved selection. On Error Resume Next means any failing step is skipped and the
	''' rest still runs.
	''' </summary>
	Private Sub Ridimensiona()

		On Error Resume Next

		' Both a branch and a registration number are needed, because both end up inside the WHERE
		' clause.
		If IsNt(C_Sede) Then Exit Sub
		If IsNt(Text1.Text) Then Exit Sub

		' Unchecked mode shows ungrouped rows with their project title.
		If Check1.CheckState = System.Windows.Forms.CheckState.Unchecked Then
			TblInput = "SELECT "
			TblInput = TblInput & " NumeroTransazione, "
			TblInput = TblInput & " DataTransazione, "
			TblInput = TblInput & " Datareport, "
			TblInput = TblInput & " Partitadoppia.Description, "
			TblInput = TblInput & " Partitadoppia.IdSede, "
			TblInput = TblInput & " progetti.titolobreve,"
			TblInput = TblInput & " tipoiva, "
			TblInput = TblInput & " seziva, "
			' Importo is the signed movement: a row with 0 deposited and 150 withdrawn shows -150.
			TblInput = TblInput & " IdTransazione,(eurodepositi-europrelievi) as Importo "
			TblInput = TblInput & " From Partitadoppia"
			TblInput = TblInput & " inner join conti on conti.idconto = Partitadoppia.idconto"
			TblInput = TblInput & " inner join progetti on progetti.id = Partitadoppia.idprogettorendiconto"
			TblInput = TblInput & "  where "
			TblInput = TblInput & "  (conti.idmastro = 1 or conti.idmastro = 4) "
			TblInput = TblInput & " and (Partitadoppia.IdSede = " & C_Sede & ")"

			If Not IsNt(Text1.Text) Then
				' Window of ten either side with strict bounds: Text1 = 500 keeps numbers 491 to
				' 509. The OR branch repeats the same condition and closes the bracket opened
				' here, so the result is that single range.
				TblInput = TblInput & "  and  (NumeroTransazione > " & CDbl(Text1.Text) - 10 & " and NumeroTransazione < " & CDbl(Text1.Text) + 10
				TblInput = TblInput & "  or NumeroTransazione > " & CDbl(Text1.Text) - 10 & _
					" and NumeroTransazione < " & CDbl(Text1.Text) + 10 & ")"
			End If

			TblInput = TblInput & " ORDER BY NumeroTransazione, DataTransazione"
			' cs is used right after Apri_Cs; the command is created from it and released with
			' Cs_close once the grid is bound.
			Apri_Cs()
			Dim quale As DataTable = New DataTable
			Command01 = cs.CreateCommand
			Command01.CommandText = TblInput

			StringaExportDataGrid1 = Command01.CommandText
			quale.Clear()
			' DataTable.Load reads the whole reader, so the command can be disposed straight
			' afterwards.
			quale.Load(Command01.ExecuteReader)
			Command01.Dispose()

			DataGrid1.InitializeLifetimeService()

			' A null DataMember binds the whole table, so grid columns appear in SELECT order.
			Dim S As New BindingSource(quale, Nothing)
			' The grid is kept editable while header cells are swapped, and made read-only again
			' afterwards.
			DataGrid1.ReadOnly = False
			DataGrid1.DataSource = S
			If Not DataGrid1.DataSource Is Nothing Then
				Dim Col As DataGridViewColumn
				For Each Col In DataGrid1.Columns
					' Each header is wrapped in a DataGridViewAutoFilterColumnHeaderCell built
					' from the existing header, which gives every column a filter dropdown.
					Col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(Col.HeaderCell)
					Col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
				Next
			End If
			' Height 19 matches what the F12 handler in DataGrid1_KeyUp reapplies to existing
			' rows.
			DataGrid1.RowTemplate.Height = 19
			Cs_close(cs, Command01)

			DataGrid1.ReadOnly = True
			On Error Resume Next
			For i = 0 To (DataGrid1.Columns.Count - 1)
				DataGrid1.Columns(i).ReadOnly = True
			Next i

			' Indexes follow the SELECT list: 0 number, 1–2 dates, 3 description, 4 IdSede, 5
			' project title, 6 tipoiva, 7 seziva, 8 IdTransazione, 9 Importo. Adding a selected
			' column shifts every index after it.
			DataGrid1.Columns(0).HeaderText = "N.Registrazione"
			DataGrid1.Columns(0).Width = 100
			DataGrid1.Columns(1).HeaderText = "Data Reg."
			DataGrid1.Columns(1).Width = 100
			DataGrid1.Columns(2).HeaderText = "Data Rep."
			DataGrid1.Columns(2).Width = 100
			DataGrid1.Columns(3).HeaderText = "Descrizione movimento"
			DataGrid1.Columns(3).Width = 350
			DataGrid1.Columns(5).Width = 250
			DataGrid1.Columns(5).HeaderText = "Progetto"
			DataGrid1.Columns(4).Visible = False
			DataGrid1.Columns(6).Visible = False
			DataGrid1.Columns(6).Visible = False
			DataGrid1.Columns(7).Visible = False
			DataGrid1.Columns(8).Visible = False
			DataGrid1.Columns(10).Visible = False
			DataGrid1.Columns(9).DefaultCellStyle.Format = "#,##0.00"
			DataGrid1.Columns(9).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
		Else
			' Checked mode groups rows and adds a balance column; rows are restricted to idmastro
			' 2–3 on project 10000001.
			On Error Resume Next
			TblInput = "SELECT "
			TblInput = TblInput & " Partitadoppia.NumeroTransazione, "
			TblInput = TblInput & " Partitadoppia.DataTransazione, "
			TblInput = TblInput & " Partitadoppia.Datareport, "
			TblInput = TblInput & " Partitadoppia.Description, "
			TblInput = TblInput & " conti.nomeconto,"
			TblInput = TblInput & " Partitadoppia.tipoiva, "
			TblInput = TblInput & " Partitadoppia.seziva, "
			TblInput = TblInput & " Partitadoppia.Idconto,"
			TblInput = TblInput & " Partitadoppia.IdSede, "
			TblInput = TblInput & " Partitadoppia.Idprogettorendiconto,"
			TblInput = TblInput & " Partitadoppia.IdTransazione,"
			' Importo is summed over each group defined by the GROUP BY below.
			TblInput = TblInput & " sum(Partitadoppia.eurodepositi-Partitadoppia.europrelievi) as Importo "
			TblInput = TblInput & ", "
			' Saldo sums deposits minus withdrawals over rows on the same account whose project,
			' registration number and branch all differ from the outer row.
			TblInput = TblInput & " (select sum (C.eurodepositi-C.europrelievi) as expr1 from partitadoppia C "
			TblInput = TblInput & "         where partitadoppia.idconto = c.idconto    "
			TblInput = TblInput & "         and not  partitadoppia.idprogettorendiconto = c.idprogettorendiconto "
			TblInput = TblInput & "         and not  partitadoppia.numerotransazione = c.numerotransazione "
			TblInput = TblInput & "         and not  partitadoppia.idsede = c.idsede "
			TblInput = TblInput & " ) as Saldo"
			TblInput = TblInput & "         From Partitadoppia"
			TblInput = TblInput & "         inner join conti on conti.idconto = Partitadoppia.idconto"
			TblInput = TblInput & "         inner join progetti on progetti.id = Partitadoppia.idprogettorendiconto"
			TblInput = TblInput & "         where "
			TblInput = TblInput & "         (conti.idmastro between 2 and 3) "

			' Here branch and number filters are added only when both are set. BETWEEN is
			' inclusive, so Text1 = 500 keeps 490 to 510.
			If Not IsNt(Text1.Text) And Not IsNt(C_Sede) Then
				TblInput = TblInput & "         and (Partitadoppia.IdSede = " & C_Sede & ")"
				TblInput = TblInput & "  and   (Partitadoppia.NumeroTransazione between " & CDbl(Text1.Text) - 10 & " and  " & CDbl(Text1.Text) + 10 & ")"
			End If


			' Zero at load; once a contact is chosen in DataCombo2, every later checked-mode query
			' filters on it.
			If Not IsNt(C_Contatto) Then
				TblInput = TblInput & "         and  " & "(Partitadoppia.Idcontatto= " & C_Contatto & ")"
			End If

			If Not IsNt(C_Conto) Then
				TblInput = TblInput & "         and  " & "(Partitadoppia.Idconto= " & C_Conto & ")"
			End If
			TblInput = TblInput & " and Partitadoppia.Idprogettorendiconto = 10000001"

			' Both transitional accounts are excluded; Load warns and stops early when either
			' function returns a value IsNt accepts.
			TblInput = TblInput & " and not Partitadoppia.Idconto = " & F_IdContoTransitorioE()
			TblInput = TblInput & " and not Partitadoppia.Idconto = " & F_IdContoTransitorio()

			' Every non-aggregated selected column must appear here, including the outer columns
			' that the Saldo subquery refers to; a new selected column needs adding here too.
			TblInput = TblInput & " GROUP BY  "
			TblInput = TblInput & " Partitadoppia.NumeroTransazione, "
			TblInput = TblInput & " Partitadoppia.DataTransazione, "
			TblInput = TblInput & " Partitadoppia.Datareport, "
			TblInput = TblInput & " Partitadoppia.Description, "
			TblInput = TblInput & " Partitadoppia.IdSede, "
			TblInput = TblInput & " conti.nomeconto,"
			TblInput = TblInput & " Partitadoppia.Idconto,"
			TblInput = TblInput & " Partitadoppia.tipoiva, "
			TblInput = TblInput & " Partitadoppia.seziva, "
			TblInput = TblInput & " Partitadoppia.Idprogettorendiconto,"
			TblInput = TblInput & " Partitadoppia.IdTransazione"
			TblInput = TblInput & " ORDER BY NumeroTransazione, "
			TblInput = TblInput & " DataTransazione"
			Apri_Cs()
			Dim quale As DataTable = New DataTable
			Command01 = cs.CreateCommand
			Command01.CommandText = TblInput
			StringaExportDataGrid1 = Command01.CommandText
			quale.Clear()
			quale.Load(Command01.ExecuteReader)
			Command01.Dispose()

			DataGrid1.InitializeLifetimeService()

			Dim S As New BindingSource(quale, Nothing)
			DataGrid1.ReadOnly = False
			DataGrid1.DataSource = S
			If Not DataGrid1.DataSource Is Nothing Then
				Dim Col As DataGridViewColumn
				For Each Col In DataGrid1.Columns
					Col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(Col.HeaderCell)
					Col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
				Next
			End If
			DataGrid1.RowTemplate.Height = 19

			Cs_close(cs, Command01)

			DataGrid1.ReadOnly = True
			' Checked-mode indexes: 0 number, 1–2 dates, 3 description, 4 account name, 5 tipoiva,
			' 6 seziva, 7 Idconto, 8 IdSede, 9 project, 10 IdTransazione, 11 Importo, 12 Saldo.
			DataGrid1.Columns(0).HeaderText = "N.Registrazione"
			DataGrid1.Columns(0).Width = 100
			DataGrid1.Columns(1).HeaderText = "Data Reg."
			DataGrid1.Columns(1).Width = 100
			DataGrid1.Columns(2).HeaderText = "Data Rep."
			DataGrid1.Columns(2).Width = 100
			DataGrid1.Columns(3).HeaderText = "Descrizione movimento"
			DataGrid1.Columns(3).Width = 350
			DataGrid1.Columns(4).Width = 250
			DataGrid1.Columns(4).HeaderText = "Conto"
			DataGrid1.Columns(5).Visible = False
			DataGrid1.Columns(6).Visible = False
			DataGrid1.Columns(6).Visible = False
			DataGrid1.Columns(7).Visible = False
			DataGrid1.Columns(8).Visible = False
			DataGrid1.Columns(9).Visible = False
			DataGrid1.Columns(10).Visible = False
			DataGrid1.Columns(11).DefaultCellStyle.Format = "#,##0.00"
			DataGrid1.Columns(11).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
			DataGrid1.Columns(11).Width = 100
			DataGrid1.Columns(12).DefaultCellStyle.Format = "#,##0.00"
			DataGrid1.Columns(12).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
			DataGrid1.Columns(12).Width = 100
		End If
		' Runs after the headers are set for both modes, so the translated headers replace the
		' Italian ones above.
		TraduciFormDataGrid_RipartizioneSpese()
		On Error Resume Next

		' Clears the automatic selection of the first row before the saved position is applied.
		DataGrid1.Rows(0).Selected = False

		' Indexes that no longer exist after a reload raise errors, and the active On Error Resume
		' Next skips them.
		If Not IsNt(PosDgv1) Then
			DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
			DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
			DataGrid1.Rows(0).Selected = False
			DataGrid1.Rows(PosDgv1).Selected = True
		End If

	End Sub

	''' <summary>
	''' CaricaMovimenti and CaricaMovimentiFin both end in Ridimensiona, which reads Check1 itself;
	''' the branch only differs in guard order.
	''' </summary>
	Private Sub Check1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.Click
		If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
			CaricaMovimentiFin()
		Else
			CaricaMovimenti()
		End If
		If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
			Label21.Text = "Ripartizione Patrimoniali ai Progetti"
		Else
			Label21.Text = "Ripartizione Spese ai Progetti"
		End If
	End Sub

	''' <summary>
	''' Works only in unchecked mode, after Command1 or a double-click has stored a row's number and
	''' branch. No opens m_Ripartisci and Yes opens M_Partitadoppia_Ripartisci.
	''' </summary>
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then Exit Sub
		If IsNt(N_transizioneRipartita) Or IsNt(Sede_PassaggioRipartita) Then Exit Sub
		' Errore is cleared before the form opens; this form hides only if it is still False
		' afterwards, and it is cleared again for the next use.
		Errore = False
		If MsgBox(S_AskDistrRiga(), MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
			LoadForm("m_Ripartisci", True)
		Else
			LoadForm("M_Partitadoppia_Ripartisci", True)
		End If
		If Errore = False Then Me.Hide()
		Errore = False
	End Sub

	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
		LoadForm("StampaRipartizioni", True)
		Me.Hide()
	End Sub
	''' <summary>
	''' Checked-mode counterpart of Command1: it captures the current row and opens
	''' M_Partitadoppia_RipartisciPatr.
	''' </summary>
	Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command5.Click

		If Not Check1.CheckState = System.Windows.Forms.CheckState.Checked Then Exit Sub
		On Error Resume Next
		If Not IsNt(DataGrid1.Rows.Count) Then
			On Error Resume Next
			PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
			' Zeroed first so that, if reading CurrentRow fails and is skipped, row 0 is what gets
			' restored later.
			PosDgv1 = 0
			PosDgv1 = DataGrid1.CurrentRow.Index
			Id_Transazione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idtransazione").Value
			' Leaving here keeps the previously stored number and branch unchanged when the row
			' has no transaction id.
			If IsNt(Id_Transazione) Then Exit Sub
			N_transizioneRipartita = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
			Sede_PassaggioRipartita = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value
			LoadForm("M_Partitadoppia_RipartisciPatr", True)
			Me.Hide()
		End If
	End Sub

	''' <summary>
	''' Resets the cursor that the combo handlers set to AppStarting before calling in.
	''' </summary>
	Private Sub CaricaMovimenti()
		If IsNt(C_Sede) Then Exit Sub
		If IsNt(Text1.Text) Then Exit Sub
		Ridimensiona()

		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	Private Sub CaricaMovimentiFin()
		If IsNt(Text1.Text) Then Exit Sub
		If IsNt(C_Sede) Then Exit Sub
		Ridimensiona()

		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub

	''' <summary>
	''' Committing a branch stores it, reloads in the current mode and clears the stored transaction
	''' number, then moves focus to Command1.
	''' </summary>
	Private Sub DataCombo1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo1.SelectionChangeCommitted

		If DataCombo1.SelectedValue Is Nothing Then Exit Sub
		' SelectedValue is converted to Short because C_Sede is declared Short.
		C_Sede = DataCombo1.SelectedValue
		DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)
		If IsNt(C_Sede) Then Exit Sub
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting

		If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
			CaricaMovimentiFin()
		Else
			CaricaMovimenti()
		End If

		N_transizioneRipartita = 0
		DataGrid1.Enabled = True
		Command1.Enabled = True
		Command1.Focus()
	End Sub

	''' <summary>
	''' Enter (13) or Tab (9) reloads for the current branch; Handled stops the key being processed
	''' further.
	''' </summary>
	Private Sub DataCombo1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress

		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True

			If IsNt(C_Sede) Then
				DataCombo1.Focus()
				Exit Sub
			End If

			If IsNt(C_Sede) Then Exit Sub
			Me.Cursor = System.Windows.Forms.Cursors.AppStarting

			If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
				CaricaMovimentiFin()
			Else
				CaricaMovimenti()
			End If
			Me.Cursor = System.Windows.Forms.Cursors.Default

			N_transizioneRipartita = 0
			DataGrid1.Enabled = True
			Command1.Enabled = True

			Command1.Focus()
		End If

	End Sub

	''' <summary>
	''' Unchecked mode only. It stores the current row's position, transaction id, number and
	''' branch, then opens M_Partitadoppia_Ripartisci and hides this form.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then Exit Sub
		If IsNt(C_Sede) Then Exit Sub
		If Not IsNt(DataGrid1.Rows.Count) Then
			On Error Resume Next

			PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
			PosDgv1 = 0
			PosDgv1 = DataGrid1.CurrentRow.Index
			Id_Transazione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idtransazione").Value
			If IsNt(Id_Transazione) Then Exit Sub

			N_transizioneRipartita = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
			Sede_PassaggioRipartita = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value
			LoadForm("M_Partitadoppia_Ripartisci", True)
			Me.Hide()

		End If
	End Sub

	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		Me.Close()
	End Sub

	''' <summary>
	''' Choosing an account forces checked mode and reloads. Setting CheckState in code does not
	''' raise Click, so the title is not updated here.
	''' </summary>
	Private Sub DataCombo3_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo3.SelectionChangeCommitted

		If DataCombo3.SelectedValue Is Nothing Then Exit Sub
		' C_Conto is a Double, so SelectedValue is converted when assigned.
		C_Conto = 0
		C_Conto = DataCombo3.SelectedValue
		DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)
		Check1.CheckState = System.Windows.Forms.CheckState.Checked
		CaricaMovimentiFin()


	End Sub

	Private Sub DataCombo3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo3.Enter
		With DataCombo3
			DataCombo3.Select(0, Len(DataCombo3.Text))
		End With
	End Sub

	''' <summary>
	''' Choosing a contact forces checked mode and reloads with the contact filter; C_Conto stays as
	''' last chosen.
	''' </summary>
	Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted

		If DataCombo2.SelectedValue Is Nothing Then Exit Sub
		C_Contatto = 0
		C_Contatto = DataCombo2.SelectedValue
		DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
		Check1.CheckState = System.Windows.Forms.CheckState.Checked

		CaricaMovimentiFin()

	End Sub

	Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter
		With DataCombo2
			DataCombo2.Select(0, Len(DataCombo2.Text))
		End With
	End Sub

	''' <summary>
	''' A double-click only records the row and moves focus to Command1; unlike Command1 it stores
	''' values even when IdTransazione is empty.
	''' </summary>
	Private Sub DataGrid1_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataGrid1.DoubleClick

		On Error Resume Next
		If IsNt(DataGrid1.Rows.Count) Then Exit Sub
		On Error Resume Next
		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = DataGrid1.CurrentRow.Index

		If IsNt(DataGrid1.Rows.Count) Then Exit Sub


		N_transizioneRipartita = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("numerotransazione").Value
		Sede_PassaggioRipartita = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idsede").Value
		Id_Transazione = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idtransazione").Value
		Command1.Focus()

	End Sub

	''' <summary>
	''' The order matters: translate the form, purge orphan rows, fill the combos and read the start
	''' number. Then check both transitional accounts and rebuild the temp table.
	''' </summary>
	Private Sub RipartizioneSpese_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load


		TraduciFormRipartizioneSpese()
		On Error Resume Next

		' Removes distribution rows whose number and branch pair no longer exists in
		' Partitadoppia.
		sql = " delete FROM PartitaDoppiaRipartizioni"
		sql = sql & vbCrLf & " WHERE  not exists (Select numerotransazione from Partitadoppia"
		sql = sql & vbCrLf & " where numerotransazione = PartitaDoppiaRipartizioni.numerotransazione  "
		sql = sql & vbCrLf & " and idsede = PartitaDoppiaRipartizioni.idsede)"
		cn.Execute(sql)

		' Same purge keyed on the origin pair NumeroTransazioneOrigine and IdSedeOrigine.
		sql = "delete FROM PartitaDoppiaRipartizioni"
		sql = sql & vbCrLf & " WHERE    not exists (Select numerotransazione from Partitadoppia "
		sql = sql & vbCrLf & " where numerotransazione = PartitaDoppiaRipartizioni.NumeroTransazioneOrigine "
		sql = sql & vbCrLf & " and idsede = PartitaDoppiaRipartizioni.IdSedeOrigine)"
		cn.Execute(sql)
		On Error Resume Next

		Call CaricaCB(Me.DataCombo1, "SELECT IdSede, Città, IdStato From ElencoSedi ORDER BY Città", "città", "idsede")

		' The inner join and GROUP BY limit contacts to those that appear in Partitadoppia, one
		' entry each.
		Call CaricaCB(Me.DataCombo2, "SELECT  contatti.IdContatto, NomeSocietà From contatti inner join partitadoppia P on P.idcontatto=contatti.idcontatto group by contatti.IdContatto, NomeSocietà  ORDER BY NomeSocietà", "nomesocietà", "idcontatto")

		' Accounts are limited to idmastro 2–3, the same range the checked-mode query uses.
		Call CaricaCB(Me.DataCombo3, "SELECT  conti.IdConto, Nomeconto From conti inner join partitadoppia P on P.idconto=conti.idconto where conti.idmastro between 2 and 3  group by conti.IdConto, Nomeconto ORDER BY Nomeconto", "nomeconto", "idconto")

		C_Contatto = 0
		C_Conto = 0
		' Starts at 0 and stays so if contatorepd has no row.
		Text1.Text = 0


		rrcd1.Open("Select contatore from contatorepd", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		If rrcd1.EOF = False Then
			' FormatNumber with 0 decimals displays the counter as a whole number.
			Text1.Text = FormatNumber(rrcd1.Fields("Contatore").Value, 0)
		End If

		Close_rrcd()
		If Me.Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
			Label21.Text = "Ripartizione Patrimoniali ai Progetti"
		Else
			Label21.Text = "Ripartizione Spese ai Progetti"
		End If

		On Error Resume Next

		Text1.Focus()
		Dim Conto As Double
		' When either transitional account is missing, Load warns and returns before the temp
		' table is rebuilt and before the final focus.
		Conto = F_IdContoTransitorioE()
		If IsNt(Conto) = True Then
			MsgBox(S_WarnTransitorioEco)
			Exit Sub
		End If
		rrcd0.Close()

		Conto = F_IdContoTransitorio()
		If IsNt(Conto) = True Then
			MsgBox(S_WarnTransitorioPatr)
			Exit Sub
		End If


		' The table name is built from NomePc, one per machine. A failed DROP is skipped, and
		' CREATE runs only when VerificaEsisteTabella reports the table absent.
		sql = "DROP TABLE [TempLgg" & NomePc & "] "
		cn.Execute(sql)

		If VerificaEsisteTabella("TempLgg" & NomePc) = False Then
			sql = "CREATE TABLE [TempLgg" & NomePc & "] ("
			' Identity column numbered from 1 upward.
			sql = sql & vbCrLf & " [IDTransazione] int NOT NULL identity(1,1),"
			sql = sql & vbCrLf & " [NumeroTransazioneTemp] nvarchar (50) NULL,"
			sql = sql & vbCrLf & " [NumeroTransazione] int NULL,"
			sql = sql & vbCrLf & " [DataTransazione] smalldatetime NULL,"
			sql = sql & vbCrLf & " [IDConto] int NULL,"
			sql = sql & vbCrLf & " [IDContatto] int NULL,"
			sql = sql & vbCrLf & " [IdValuta] int NULL,"
			sql = sql & vbCrLf & " [ImportoDepositi] money not NULL default 0,"
			sql = sql & vbCrLf & " [ImportoPrelievi] money not NULL default 0,"
			sql = sql & vbCrLf & " [Description] nvarchar (255) NULL,"
			sql = sql & vbCrLf & " [Ref_Nr] nvarchar (255) NULL,"
			sql = sql & vbCrLf & " [EuroDepositi] money not NULL default 0,"
			sql = sql & vbCrLf & " [EuroPrelievi] money not NULL default 0,"
			sql = sql & vbCrLf & " [IdProgetto] int NULL,"
			sql = sql & vbCrLf & " [DataReport] smalldatetime NULL,"
			sql = sql & vbCrLf & " [ID_CPartita] int NULL,"
			sql = sql & vbCrLf & " [IDContatto1] int NULL,"
			sql = sql & vbCrLf & " [IdAutoNumber] int NULL,"
			sql = sql & vbCrLf & " [IdSede] int NULL,"
			sql = sql & vbCrLf & " [IdProgettoAdmin] int NULL,"
			sql = sql & vbCrLf & " [ProgressivoEuro] Decimal (18,2) NULL ,"
			sql = sql & vbCrLf & " [ProgressivoLocal] Decimal (18,2) NULL ,"
			sql = sql & vbCrLf & " [IdProgettoRendiconto] int NULL,"
			sql = sql & vbCrLf & " [idGruppo] int NULL,"
			sql = sql & vbCrLf & " [SezIva] int NULL,"
			sql = sql & vbCrLf & " [TipoIva] nvarchar (2) NULL,"
			sql = sql & vbCrLf & " [NumeroFattura] int NULL,"
			sql = sql & vbCrLf & " [NumeroFatturaAcquisto] nvarchar (15) NULL,"
			sql = sql & vbCrLf & " [DataFattura] smalldatetime NULL,"
			sql = sql & vbCrLf & " [TraIva] int NULL,"
			sql = sql & vbCrLf & " [Aliquota] float NULL,"
			sql = sql & vbCrLf & " [QuotaDeduzione] float NULL,"
			sql = sql & vbCrLf & " [TassoCambio] Decimal (18,2) NULL ,"
			sql = sql & vbCrLf & " [IdSedeCompetenza] int NULL"
			sql = sql & vbCrLf & ",[Spunta] [smallint] NULL"
			sql = sql & vbCrLf & ",[Correzione] [smallint] NULL"
			sql = sql & vbCrLf & ",[Definito] [smallint] NULL"
			sql = sql & vbCrLf & ", [idSedeAmm] int NULL,"
			sql = sql & vbCrLf & " [idPagamento] int NULL "
			sql = sql & vbCrLf & ", [badge] nvarchar(20) NULL"
			sql = sql & vbCrLf & ",[NrRes] INT NULL"
			sql = sql & vbCrLf & ",[Quantita] Decimal(12,2) NULL"
			sql = sql & vbCrLf & ",[Prezzo] Decimal(18,2) NULL"
			sql = sql & vbCrLf & ",[NrPr] nvarchar(20) NULL"
			sql = sql & vbCrLf & " )"
			cn.Execute(sql)
		End If
		Me.Text1.Focus()
	End Sub
	''' <summary>
	''' On first focus with no branch chosen, the branch defaults to Id_SedeGlobale and its city
	''' name is shown.
	''' </summary>
	Private Sub DataCombo1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo1.Enter

		If IsNt(C_Sede) = True Then
			C_Sede = Id_SedeGlobale
			DataCombo1.Text = CaricaValore("elencosedi", "città", "idsede", C_Sede)

		End If
		With DataCombo1
			.Select(0, Len(.Text))
		End With
	End Sub

	''' <summary>
	''' Back_Form runs whenever the form closes; any error it raises is ignored.
	''' </summary>
	Private Sub RipartizioneSpese_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
		On Error Resume Next
		Back_Form()
	End Sub
	Private Sub Text1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text1.Enter

		With Text1
			.Select(0, Len(.Text))
		End With

	End Sub
	''' <summary>
	''' Enter or Tab moves focus to DataCombo1 instead of inserting the key; leaving Text1 fires
	''' Text1_Leave.
	''' </summary>
	Private Sub Text1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			DataCombo1.Enabled = True
			DataCombo1.Focus()

		End If

	End Sub
	''' <summary>
	''' Reloads on leaving the number box; Ridimensiona still exits if no branch is set.
	''' </summary>
	Private Sub Text1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text1.Leave
		If Not IsNt(Text1.Text) Then
			On Error Resume Next
			Ridimensiona()
		End If
	End Sub
	''' <summary>
	''' F12 puts every current row back to the 19-pixel template height.
	''' </summary>
	Private Sub DataGrid1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid1.KeyUp
		On Error Resume Next
		If DataGrid1 Is Nothing Then Exit Sub

		If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
			DataGrid1.RowTemplate.Height = 19
			For Each r As DataGridViewRow In DataGrid1.Rows
				r.Height = 19
			Next

		Else

		End If
	End Sub
	''' <summary>
	''' Sets captions by Id_LinguaClient, with Italian as the fallback. Load sets Label21 again
	''' after calling this, so that title depends on Check1 instead.
	''' </summary>
	Private Sub TraduciFormRipartizioneSpese()

		On Error Resume Next
		Select Case Id_LinguaClient
			Case "EN"
				Command1.Text = "Divert Financials"
				Command2.Text = "Divert Economic Rcds."
				Command5.Text = "Close Asset Riga"
				Label1.Text = "Record Nr"
				Label2.Text = "Branch"
				Label21.Text = "Diversion of expenditures to Projects"
				Label3.Text = "Account"
				Label4.Text = "Payments"
				Label6.Text = "Deb/Creditor"
			Case "ES"
				Command1.Text = "Asignar por fila"
				Command2.Text = "Asignar Filas C/económica"
				Command5.Text = "Cerca de Activos Riga"
				Label1.Text = "Nr. Registro"
				Label2.Text = "ID Rama"
				Label21.Text = "Los gastos de remolque a Proyectos"
				Label3.Text = "Cuenta"
				Label4.Text = "Pagos"
				Label6.Text = "Deu/Acreedore"
			Case "PO"
				Command1.Text = "Distribuir Riga"
				Command2.Text = "Distribuir linhas C/econômica"
				Command5.Text = "Fechar Ativos Riga"
				Label1.Text = "Nr. Inscrição"
				Label2.Text = "Filial"
				Label21.Text = "Despesas de degradação para Projetos"
				Label3.Text = "Conta"
				Label4.Text = "Pagamentos"
				Label6.Text = "Cre/Devedores"
			Case "FR"
				Command1.Text = "Distribuer Riga"
				Command2.Text = "Répartir les rangs C/économique"
				Command5.Text = "Fermer Asset Riga"
				Label1.Text = "Nr inscription"
				Label2.Text = "Branche"
				Label21.Text = "Dépenses de dépannage à projets"
				Label3.Text = "Compte"
				Label4.Text = "Paiements"
				Label6.Text = "Déb/Créancier"
			Case Else
				Command1.Text = "Ripartisci Riga"
				Command2.Text = "Ripartisci Righe C/economici"
				Command5.Text = "Ripartisci Riga Patrimoniali"
				Label1.Text = "Nr.Registrazione"
				Label2.Text = "Id sede"
				Label21.Text = "Ripartizione Spese ai Progetti"
				Label3.Text = "Conto"
				Label4.Text = "Pagamenti"
				Label6.Text = "Contatto"
		End Select
	End Sub
End Class
