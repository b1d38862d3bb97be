''' <summary>
''' Lists the invoices of every contact of one chosen anagraphic type, together with their payment
''' rows, and lets the user set or clear their Bloccata flag. Picking a type in DataCombo1 stores
''' its id in tipo: 1 routes every query to the client tables (ClientiCrediti/ClientiIncassi), any
''' other value to the supplier tables (FornitoriDebiti/FornitoriPagamenti). Double-clicking a row
''' flips the flag of that single invoice. Z blocks and X unblocks every invoice of the current
''' row's contact. After each change Ridimensiona re-queries and rebinds the grid, then restores the
''' scroll position and selection saved in PosStart1 and PosDgv1. All handlers build their
''' statements in the shared sql and sql1 variables.
''' </summary>
Friend Class FrmBloccaFatture
	Private C_Saldo As Decimal
	Private Command01 As New SqlClient.SqlCommand
	''' <summary>
	''' Index of the current row, captured before an update so that Ridimensiona can reselect the
	''' same row after the reload.
	''' </summary>
	Private PosDgv1 As Integer
	''' <summary>
	''' First visible row index, captured together with PosDgv1 so that the reload keeps the grid
	''' scrolled to the same place.
	''' </summary>
	Private PosStart1 As Integer
	''' <summary>
	''' Receives the text of the last query that Ridimensiona ran.
	''' </summary>
	Private StringaExportDataGrid1 As String
	Private C_fornitore As Double
	Private Absolute_Position As Double
	Private valida As Boolean
	''' <summary>
	''' IdTipoAnagrafica chosen in DataCombo1. It stays 0 until the user picks a type, so the first
	''' load takes the supplier branch.
	''' </summary>
	Private tipo As Double
	Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")

	''' <summary>
	''' Closing the form raises FormClosed, which calls Back_Form.
	''' </summary>
	Private Sub Command4_Click(eventSender As Object, eventArgs As EventArgs) Handles Command4.Click
		Close()
	End Sub

	''' <summary>
	''' SelectionChangeCommitted fires only on a user choice, so the reload below does not run while
	''' CaricaCB fills the list.
	''' </summary>
	Private Sub DataCombo1_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo1.SelectionChangeCommitted
		If DataCombo1.SelectedValue Is Nothing Then
			Exit Sub
		End If
		Cursor = Cursors.AppStarting
		' SelectedValue comes from the idTipoAnagrafica column, which CaricaCB sets as the value
		' member at load.
		tipo = CDbl(DataCombo1.SelectedValue)
		DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)

		Ridimensiona()
		Cursor = Cursors.Default
	End Sub

	Private Sub DataGrid1_DoubleClick(eventSender As Object, eventArgs As EventArgs) Handles DataGrid1.DoubleClick
		If IsNt(C_fornitore) = True Then
			Exit Sub
		End If
		If IsNt(DataGrid1.Rows.Count) = True Then
			Exit Sub
		End If
		' From here any failure, such as having no current row, is skipped and the next statement
		' runs, so a partial update is possible.
		On Error Resume Next
		' Position is saved before the update because Ridimensiona rebuilds the rows and would
		' otherwise lose the selection.
		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = DataGrid1.CurrentRow.Index
		If tipo = 1 Then
			sql = "update clienticrediti"
			sql1 = "update clientiincassi"
		Else '==== FORNITORI
			sql = "update fornitoridebiti"
			sql1 = "update fornitoripagamenti"
		End If
		' The stored flag decides the new value, so each double-click flips it. For example, a row
		' showing Bloccata True gets '0' written to both tables for its idDebito.
		If DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Bloccata").Value = True Then
			sql += vbCrLf & " set Bloccata =  '0'"
			sql1 += " set Bloccata =  '0'"
		Else
			sql += vbCrLf & " set bloccata =  '1'"
			sql1 += " set bloccata =  '1'"
		End If
		' The same iddebito filter goes to the invoice table and to its payment table, which keeps
		' the payment rows' flag in step with the invoice.
		sql += vbCrLf & " where iddebito = " & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idDebito").Value
		sql1 += " where iddebito = " & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idDebito").Value

		EseguiSqlComm(sql)
		EseguiSqlComm(sql1)
		On Error Resume Next
		Ridimensiona()
	End Sub

	Private Sub DataGrid1_KeyUp(eventSender As Object, eventArgs As KeyEventArgs) Handles DataGrid1.KeyUp
		On Error Resume Next
		If DataGrid1 Is Nothing Then Exit Sub
		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = DataGrid1.CurrentRow.Index
		' F12 drops the autofilter and resets row heights to 19, the same height Ridimensiona
		' gives the row template.
		If eventArgs.KeyCode = Keys.F12 Then
			DataGridViewAutoFilterColumnHeaderCell.RemoveFilter(DataGrid1)
			DataGrid1.RowTemplate.Height = 19
			For Each r As DataGridViewRow In DataGrid1.Rows
				r.Height = 19
			Next
		End If

		' Z blocks every invoice of the contact in the current row, not only the selected invoice.
		If eventArgs.KeyCode = Keys.Z Then
			On Error Resume Next
			If tipo = 1 Then
				sql = "update clienticrediti"
				sql1 = "update clientiincassi"
			Else '==== FORNITORI
				sql = "update fornitoridebiti"
				sql1 = "update fornitoripagamenti"
			End If
			sql += vbCrLf & " set Bloccata =  '1'"
			sql1 += " set Bloccata =  '1'"
			If tipo = 1 Then
				sql += vbCrLf & " where IDFornitore = " & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idFornitore").Value
				' The payment table has no contact column, so its rows are reached through the
				' iddebito values of that contact's invoices.
				sql1 += " where iddebito in (select iddebito from clienticrediti where IDFornitore = " & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idFornitore").Value & ")"
			Else '=================================<<< FORNITORI
				sql += vbCrLf & " where IDFornitore = " & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idFornitore").Value
				sql1 += " where iddebito in (select iddebito from fornitoridebiti where IDFornitore = " & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idFornitore").Value & ")"
			End If

			EseguiSqlComm(sql)
			EseguiSqlComm(sql1)
			' Rows are deleted by Id_Fornitore, a value held outside this form, not by the
			' idFornitore of the grid row.
			EseguiSqlComm("delete from ScadenziarioChiuso where  idcontatto= " + CStr(Id_Fornitore))
			Ridimensiona()
			On Error Resume Next
		End If

		' X mirrors Z with '0', clearing the flag on all of the contact's invoices and their
		' payment rows.
		If eventArgs.KeyCode = Keys.X Then
			On Error Resume Next
			If tipo = 1 Then
				sql = "update clienticrediti"
				sql1 = "update clientiincassi"
			Else '==== FORNITORI
				sql = "update fornitoridebiti"
				sql1 = "update fornitoripagamenti"
			End If
			sql += vbCrLf & " set Bloccata =  '0'"
			sql1 += " set Bloccata =  '0'"


			If tipo = 1 Then
				sql += vbCrLf & " where IDFornitore = " & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idFornitore").Value
				sql1 += " where iddebito in (select iddebito from clienticrediti where IDFornitore = " & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idFornitore").Value & ")"
			Else '=================================<<< FORNITORI
				sql += vbCrLf & " where IDFornitore = " & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idFornitore").Value
				sql1 += " where iddebito in (select iddebito from fornitoridebiti where IDFornitore = " & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idFornitore").Value & ")"
			End If

			EseguiSqlComm(sql)
			EseguiSqlComm(sql1)
			Ridimensiona()
			EseguiSqlComm(sql)
		End If
	End Sub

	''' <summary>
	''' The labels are translated first, then the type list is filled, then the grid loads with tipo
	''' still 0.
	''' </summary>
	Private Sub FrmBloccaFatture_Load(eventSender As Object, eventArgs As EventArgs) Handles MyBase.Load
		TraduciFormFrmBloccaFatture()
		' The combo offers only the types that are not in the excluded id list, sorted by name.
		sql = "SELECT TipoAnagrafica.IdTipoAnagrafica, TipoAnagrafica.TipoAnagrafe From TipoAnagrafica "
		sql += vbCrLf & " where not  "
		sql += vbCrLf & " "
		sql += vbCrLf & "  ( idtipoanagrafica = 1 "
		sql += vbCrLf & "   or idtipoanagrafica =  2   "
		sql += vbCrLf & "   or idtipoanagrafica = 4   "
		sql += vbCrLf & "   or idtipoanagrafica = 5   "
		sql += vbCrLf & "   or idtipoanagrafica = 6   "
		sql += vbCrLf & "   or idtipoanagrafica = 7   "
		sql += vbCrLf & "   or idtipoanagrafica = 8   "
		sql += vbCrLf & "   or idtipoanagrafica = 11   "
		sql += vbCrLf & "   or idtipoanagrafica = 12   "
		sql += vbCrLf & "   or idtipoanagrafica = 13   "
		sql += vbCrLf & "   or idtipoanagrafica = 17   "
		sql += vbCrLf & "   or idtipoanagrafica = 18   "
		sql += vbCrLf & "   or idtipoanagrafica = 19   "
		sql += vbCrLf & "   or idtipoanagrafica = 20   "
		sql += vbCrLf & "  )"
		sql += vbCrLf & " ORDER BY TipoAnagrafica.TipoAnagrafe"
		CaricaCB(DataCombo1, sql, "TipoAnagrafe", "idTipoAnagrafica")
		On Error Resume Next
		Ridimensiona()
	End Sub
	''' <summary>
	''' Builds the query for the current tipo, loads it into a fresh SaldiFornitori table, binds the
	''' grid to it, formats the columns and restores the saved position.
	''' </summary>
	Private Sub Ridimensiona()
		On Error Resume Next
		' Both branches use left joins, so an invoice with several payment rows appears once per
		' payment, and an invoice with none appears with empty Scadenze and Pagato.
		If tipo = 1 Then
			sql = "SELECT  "
			sql += vbCrLf & " ClientiCrediti.IdDebito,"
			sql += vbCrLf & " ClientiCrediti.NumeroFattura,"
			sql += vbCrLf & " ClientiCrediti.DataEmissione,"
			sql += vbCrLf & " ClientiCrediti.Descrizione, "
			sql += vbCrLf & " ClientiCrediti.ImportoDebito, "
			sql += vbCrLf & " ClientiIncassi.ImportoPagamento AS Scadenze,"
			sql += vbCrLf & " ClientiIncassi.ImportoPagato AS Pagato,"
			sql += vbCrLf & " ClientiCrediti.IdPagamento, "
			sql += vbCrLf & " CondizioniPagamento.Descrizione AS ModoPagamento, clienticrediti.bloccata,"
			sql += vbCrLf & " contatti.nomesocietà, ClientiCrediti.IdFornitore"
			sql += vbCrLf & " FROM  "
			sql += vbCrLf & " contatti "
			sql += vbCrLf & " inner join ClientiCrediti "
			sql += vbCrLf & " on contatti.idcontatto = ClientiCrediti.idfornitore"
			sql += vbCrLf & " left join ClientiIncassi "
			sql += vbCrLf & " ON ClientiCrediti.IdDebito = ClientiIncassi.IdDebito"
			sql += vbCrLf & " left join CondizioniPagamento"
			sql += vbCrLf & " ON ClientiCrediti.IdPagamento = CondizioniPagamento.IDPagamento"
			' In the client branch the type filter is always added. In the supplier branch it
			' depends on IsNt(tipo).
			sql += vbCrLf & " where contatti.IdTipoAnagrafica =" + CStr(tipo)
			sql += vbCrLf & " ORDER BY "
			sql += vbCrLf & " contatti.NomeSocietà, "
			sql += vbCrLf & " ClientiCrediti.DataEmissione, "
			sql += vbCrLf & " ClientiCrediti.NumeroFattura,"
			sql += vbCrLf & " ClientiCrediti.ImportoDebito"
		Else
			sql = "SELECT  "
			sql += vbCrLf & " FornitoriDebiti.IdDebito,"
			sql += vbCrLf & " FornitoriDebiti.NumeroFattura,"
			sql += vbCrLf & " FornitoriDebiti.DataEmissione,"
			sql += vbCrLf & " FornitoriDebiti.Descrizione, "
			sql += vbCrLf & " FornitoriDebiti.ImportoDebito, "
			sql += vbCrLf & " FornitoriPagamenti.ImportoPagamento AS Scadenze,"
			sql += vbCrLf & " FornitoriPagamenti.ImportoPagato AS Pagato,"
			sql += vbCrLf & " FornitoriDebiti.IdPagamento, "
			sql += vbCrLf & " CondizioniPagamento.Descrizione AS ModoPagamento, FornitoriDebiti.bloccata,"
			sql += vbCrLf & " contatti.nomesocietà, FornitoriDebiti.IdFornitore"
			sql += vbCrLf & " FROM  "
			sql += vbCrLf & " contatti "
			sql += vbCrLf & " inner join FornitoriDebiti "
			sql += vbCrLf & " on contatti.idcontatto = FornitoriDebiti.idfornitore"
			sql += vbCrLf & " left join FornitoriPagamenti "
			sql += vbCrLf & " ON FornitoriDebiti.IdDebito = FornitoriPagamenti.IdDebito"
			sql += vbCrLf & " left join CondizioniPagamento"
			sql += vbCrLf & " ON FornitoriDebiti.IdPagamento = CondizioniPagamento.IDPagamento"
			If IsNt(tipo) = False Then sql += vbCrLf & " where contatti.IdTipoAnagrafica =" + CStr(tipo)
			sql += vbCrLf & " ORDER BY "
			sql += vbCrLf & " contatti.NomeSocietà, "
			sql += vbCrLf & " FornitoriDebiti.DataEmissione, "
			sql += vbCrLf & " FornitoriDebiti.NumeroFattura,"
			sql += vbCrLf & " FornitoriDebiti.ImportoDebito"
		End If
		Apri_Cs()
		' A new table on each call drops the previous rows and any filter state bound to them.
		SaldiFornitori = New DataTable
		Command01 = cs.CreateCommand
		Command01.CommandText = sql
		StringaExportDataGrid1 = Command01.CommandText

		SaldiFornitori.Clear()
		SaldiFornitori.Load(Command01.ExecuteReader())
		Command01.Dispose()
		DataGrid1.InitializeLifetimeService()
		' A BindingSource over the table gives DataGridViewAutoFilterColumnHeaderCell the
		' filterable data source it works against.
		Dim Dv As New BindingSource(SaldiFornitori, vbNullString)

		DataGrid1.ReadOnly = False
		DataGrid1.DataSource = Dv
		If Not (DataGrid1.DataSource Is Nothing) Then
			For Each col As DataGridViewColumn In DataGrid1.Columns
				' Each header cell is wrapped again on every reload, because rebinding recreates
				' the columns.
				col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
				col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!,
				   GraphicsUnit.Pixel)
			Next
		End If
		DataGrid1.RowTemplate.Height = 19
		Cs_Close(cs, Command01)
		' ReadOnly is reset only after binding, once the columns exist.
		DataGrid1.ReadOnly = True
		On Error Resume Next
		' Column indexes follow the SELECT order: 0 IdDebito, 1 NumeroFattura, and so on up to 9
		' bloccata, 10 nomesocietà and 11 IdFornitore. Reordering the SELECT shifts every setting below.
		With DataGrid1
			For i = 1 To .Columns.Count - 1
				.Columns(i).ReadOnly = True
			Next i
			.Columns(6).ReadOnly = False
			.Columns(0).HeaderText = "Id*"
			.Columns(0).Visible = False
			.Columns(1).HeaderText = "Num. Fatt."
			.Columns(2).HeaderText = "Data emiss."
			.Columns(3).HeaderText = "Descrizione"
			.Columns(4).HeaderText = "Importo"
			.Columns(5).HeaderText = "Scadenze"
			.Columns(6).HeaderText = "Pagato"
			.Columns(7).HeaderText = "idpagamento"
			.Columns(8).HeaderText = "Modalità pagamento"
			.Columns(9).HeaderText = "Bloccato"

			.Columns(0).Visible = False
			.Columns(1).Width = 80
			.Columns(2).Width = 100
			.Columns(2).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
			.Columns(3).Width = 400
			.Columns(4).Width = 120
			.Columns(5).Width = 120
			.Columns(6).Width = 120
			.Columns(7).Visible = False
			.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
			.Columns(6).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
			.Columns(4).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
			.Columns(8).Visible = False
			.Columns(9).Width = 120
			.Columns(10).Width = 280
			.Columns(11).Visible = False
		End With

		' Four decimals are shown: an amount of 1234.5 appears as 1,234.5000, with separators
		' taken from the current culture.
		DataGrid1.Columns(4).DefaultCellStyle.Format = "#,##0.0000"
		DataGrid1.Columns(5).DefaultCellStyle.Format = "#,##0.0000"
		DataGrid1.Columns(6).DefaultCellStyle.Format = "#,##0.0000"
		DataGrid1.Columns(9).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
		On Error Resume Next
		DataGrid1.Rows(0).Selected = False
		' The saved row is scrolled into view and selected. Any error from an out-of-range index
		' after the row count shrinks is skipped under On Error Resume Next.
		If IsNt(PosDgv1) = False Then
			DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
			DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
			DataGrid1.Rows(0).Selected = False
			DataGrid1.Rows(PosDgv1).Selected = True
		Else
			DataGrid1.Rows(PosDgv1).Selected = False
		End If
		Exit Sub
l1:		MsgBox(Err.Description)
		Resume Next

	End Sub

	''' <summary>
	''' Back_Form runs after every close, whether it comes from Command4 or from the window itself.
	''' </summary>
	Private Sub FrmBloccaFatture_FormClosed(eventSender As Object, eventArgs As FormClosedEventArgs) Handles Me.FormClosed
		Back_Form()
	End Sub

	Private Sub TraduciFormFrmBloccaFatture()
		On Error Resume Next
		' Any language code outside EN, ES, PO and FR keeps the Italian labels.
		Select Case Id_LinguaClient
			Case "EN"
				'frmbloccafatture
				Label2.Text = "Kind Deb/Creditor"
				Label21.Text = "Lock Invoices"
			Case "ES"
				Label2.Text = "Tipo Deb/Acreedores"
				Label21.Text = "Bloquea facturas"
			Case "PO"
				Label2.Text = "Type Cre/Devedores"
				Label21.Text = "Bloco de Facturas"
			Case "FR"
				Label2.Text = "Type Déb/Créancier"
				Label21.Text = "Bloquer les factures"
			Case Else
				Label2.Text = "Tipo contatto"
				Label21.Text = "Blocca Fatture"
		End Select
	End Sub
End Class
