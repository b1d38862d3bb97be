' Lets the user change which account is linked to three fixed rows (IDs 7, 28 and 32) of
' TabellaContiUtiliTransfersHq. Loading the form fills the account combo and builds the grid of
' those rows. Double-clicking a row copies its ID into C_Riga, and its description and account
' into the edit fields. The combo's key handlers and its selection set C_Conto, and the save
' button writes C_Conto and a derived idconto1 back to the row, then rebuilds the grid. The grid
' is read through SqlClient on cs3, while saving goes through the ADODB connection cn.
Imports System.Data.SqlClient
Imports ADODB
Public Class SitgenTabFOng

	''' <summary>
	''' Account ID chosen for the row being edited, with 0 meaning none; it is set by the
	''' double-click, the combo selection and the Delete key.
	''' </summary>
	Dim C_Conto As Double
	''' <summary>
	''' ID of the row the save button updates; nothing in this form resets it after a save.
	''' </summary>
	Dim C_Riga As Integer
    Dim Command02 As New SqlCommand

	Private Sub DataGrid2_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid2.DoubleClick


		' C_Riga is the row ID that the save button writes to; the reads after On Error Resume
		' Next leave earlier values in place if a cell cannot be read, but C_Conto starts at 0.
		If IsNothing.IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(0).Value) Then Exit Sub
		C_Riga = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("ID").Value
		C_Conto = 0

		On Error Resume Next
		descrizione.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Description").Value
		' The idconto column is hidden in the grid but still read here by name, so the grid query
		' must keep selecting it.
		C_Conto = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idconto").Value
		DCBItem1.Text = CaricaValore("conti", "nomeconto", "idconto", C_Conto)
		DCBItem1.Focus()

	End Sub

	Private Sub DCBitem1_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DCBItem1.Enter
		With DCBItem1
			' Selecting all the text on entry lets a new search term replace the old one as it is
			' typed.
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub DCBItem1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem1.KeyPress
		' Enter (13) or Tab (9) moves focus to the save button, but only when IsNothing.IsNt does
		' not flag C_Conto.
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			If Not IsNothing.IsNt(C_Conto) Then
				Command8.Focus()
			End If
		End If
	End Sub

	Private Sub DCBItem1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DCBItem1.KeyUp
		'con il tasto canc cancella il testo
		If e.KeyCode = System.Windows.Forms.Keys.Delete And e.Shift = False Then
			' Delete without Shift clears both the chosen account and the text, so a save that
			' follows writes 0 as the account.
			C_Conto = 0
			DCBItem1.Text = ""
		End If
		'f9 cerca su nome conto report
		If e.KeyValue = 120 Then
			' F9 (key value 120) reloads the combo with only those accounts whose code or name
			' contains the typed text; with empty text it just clears the text.
			If Not IsNothing.IsNt(DCBItem1.Text) Then
                sql = "SELECT     P.IdConto"
                sql += vbCrLf & ", P.NomeConto + ' ' + P.Contoreport as NomeConto"
                sql += vbCrLf & " FROM        conti AS P "
                sql += vbCrLf & " where  "
                sql += vbCrLf & " (IdProgetto = 10000001)"
                sql += vbCrLf & " and NOT (ContoReport like '%.0'"
                sql += vbCrLf & "  OR ContoReport like '%.00'"
                sql += vbCrLf & "  OR ContoReport like '%.000'"
                sql += vbCrLf & "  OR ContoReport like '%.0000')"
                sql += vbCrLf & " and NOT ("
                sql += vbCrLf & " P.IDConto =  " & F_ContoPartners()
                sql += vbCrLf & " ) "
                sql += vbCrLf & " and ("
                ' Single quotes are doubled so that the literal stays closed, for example O'Neil
                ' becomes O''Neil inside the LIKE pattern.
                sql += vbCrLf & " ContoReport like '%" & Replace(DCBItem1.Text, "'", "''") & "%'"
                sql += vbCrLf & " OR NomeConto like '%" & Replace(DCBItem1.Text, "'", "''") & "%'"
                sql += vbCrLf & " )"
                sql += " and not exists (select idconto from tipoanagrafica where idconto = P.idconto)"
                sql += vbCrLf & " order by P.NomeConto + ' ' + P.Contoreport"
                CaricaCB(DCBItem1, sql, "nomeconto", "IdConto")
			End If

			' The text is cleared after reloading so the user picks from the narrowed list; the
			' selection handler then sets C_Conto.
			DCBItem1.Text = ""

		ElseIf e.KeyValue = 119 Then
            ' F8 (key value 119) reloads the full list without a text filter; unlike the load
            ' query, it does not leave out accounts already in TabellaContiUtili.
            sql = "SELECT     P.IdConto"
            sql += vbCrLf & ", P.NomeConto + ' ' + P.Contoreport as NomeConto"
            sql += vbCrLf & " FROM        conti AS P "
            sql += vbCrLf & " where  "
            sql += vbCrLf & " (IdProgetto = 10000001)"
            sql += vbCrLf & " and NOT (ContoReport like '%.0'"
            sql += vbCrLf & "  OR ContoReport like '%.00'"
            sql += vbCrLf & "  OR ContoReport like '%.000'"
            sql += vbCrLf & "  OR ContoReport like '%.0000')"
            sql += vbCrLf & " and NOT ("
            sql += vbCrLf & " P.IDConto =  " & F_ContoPartners()
            sql += vbCrLf & " ) "
            sql += " and not exists (select idconto from tipoanagrafica where idconto = P.idconto)"
            sql += vbCrLf & " order by  P.NomeConto + ' ' + P.Contoreport"
            CaricaCB(DCBItem1, sql, "nomeconto", "IdConto")
            DCBItem1.Text = ""

		End If
	End Sub

	Private Sub DCBItem1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBItem1.SelectionChangeCommitted
		If DCBItem1.SelectedValue Is Nothing Then Exit Sub
		C_Conto = DCBItem1.SelectedValue
		DCBItem1.Text = DCBItem1.GetItemText(DCBItem1.SelectedItem)
		Command8.Focus()
	End Sub


	Private Sub SitgenContrattoPr_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		Dim chiave As String
		TraduciFormSitgenTabFOng()
		' On the line that builds the NOT LIKE filter, chiave ".0" expands into the patterns
		' '%.0', '%.00', '%.000' and '%.0000', the same set the F8 and F9 lists exclude.
		chiave = ".0"

		' The starting list excludes codes ending in .0 to .0000, and also leaves out accounts
		' already in TabellaContiUtili.
		sql = "SELECT     P.IdConto"
		sql += vbCrLf & ", P.NomeConto + ' ' + P.Contoreport as NomeConto"
		sql += vbCrLf & " FROM        conti AS P "
		sql += vbCrLf & " where  "
		sql += vbCrLf & " (IdProgetto = 10000001)"
		sql += vbCrLf & " and NOT ("
		sql += vbCrLf & " P.IDConto =  " & F_ContoPartners()
		sql += vbCrLf & " ) "
		sql += vbCrLf & " and  not  (contoreport  Like '%" & chiave & "' OR contoreport Like '%" & chiave & "0' OR contoreport Like '%" & chiave & "00' OR contoreport Like '%" & chiave & "000')"
		sql += vbCrLf & " and not exists (select idconto from tipoanagrafica where idconto = P.idconto)"
		sql += vbCrLf & " and not exists (select idconto from TabellaContiUtili where idconto = P.idconto)"
		sql += " ORDER BY "
		sql += " NomeConto"
		CaricaCB(DCBItem1, sql, "NomeConto", "IdConto")

		Ridimensiona_TabFOng()
	End Sub
	Private Sub Ridimensiona_TabFOng()
		Dim rc As Integer
		sql = "SELECT "
		sql += vbCrLf & "T.ID as ID"
		sql += vbCrLf & ", T.Description"
		sql += vbCrLf & ", C.NomeConto"
		sql += vbCrLf & ", T.idconto"
		sql += vbCrLf & ", T.idconto1"
		sql += vbCrLf & ", gruppicoge.idgruppo"
		sql += vbCrLf & ", gruppicoge.dettagli "
		sql += vbCrLf & " FROM "
		sql += vbCrLf & " TabellaContiUtiliTransfersHq AS T "
		sql += vbCrLf & " left JOIN gruppicoge ON T.IDConto1 = gruppicoge.IDGruppo"
		sql += vbCrLf & " left JOIN conti AS C  ON T.IDConto = C.IdConto "
		sql += vbCrLf & " WHERE T.Id=7 "
		sql += vbCrLf & " OR T.id = 28 "
		sql += vbCrLf & " OR T.id = 32 "
		sql += vbCrLf & " order by T.Description"
        Apri_Cs3()
        Dim dt_1 As New DataTable
        ' The command is created from cs3, opened by Apri_Cs3, and is closed together with it by
        ' Cs_close once the table is loaded.
        Command02 = cs3.CreateCommand
        Command02.CommandText = sql
        dt_1.Clear()
        dt_1.Load(Command02.ExecuteReader())
        Command02.Dispose()
        DataGrid2.InitializeLifetimeService()
        Dim bs As New BindingSource(dt_1, Nothing)
        ' The grid stays editable while the auto-filter header cells are installed, and is set
        ' read-only again after the refresh.
        DataGrid2.ReadOnly = False  'per poter filtrare
        DataGrid2.DataSource = bs
        If DataGrid2.DataSource IsNot Nothing Then
            For Each col As DataGridViewColumn In DataGrid2.Columns
                col.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(col.HeaderCell)
                col.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid2.RowTemplate.Height = 19

        Cs_close(cs3, Command02)
        DataGrid2.Refresh()
        DataGrid2.ReadOnly = True
        ' From here on, a column index that does not exist is skipped silently instead of raising
        ' an error.
        On Error Resume Next
        DataGrid2.Columns(0).Visible = False

		rc = DataGrid2.Columns.Count - 1

		For i = 0 To rc
			DataGrid2.Columns(i).ReadOnly = True
		Next i

		DataGrid2.Columns(0).Visible = False
		DataGrid2.Columns(1).HeaderText = "Descrizione"
		DataGrid2.Columns(1).Width = 250
		DataGrid2.Columns(2).HeaderText = "Conto"
		DataGrid2.Columns(2).Width = 250
		For i = 1 To 2
			DataGrid2.Columns(i).Visible = True
		Next

		' Columns from index 3 (idconto, idconto1, idgruppo, dettagli) are hidden but stay bound,
		' which the double-click handler relies on.
		For i = 3 To DataGrid2.Columns.Count - 1
			DataGrid2.Columns(i).Visible = False
		Next

	End Sub
	Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click
		Cursor = Cursors.WaitCursor

		' Saving needs a row picked by double-click and a non-empty description; since a save
		' clears the description, another save needs a fresh double-click.
		If IsNothing.IsNt(C_Riga) Then
			Cursor = Cursors.Default
			Exit Sub
		End If
		If IsNothing.IsNt(descrizione.Text) Then
			Cursor = Cursors.Default
			Exit Sub
		End If
		On Error GoTo Rilascia
		' Opens a keyset cursor with pessimistic locking on the one row whose id equals C_Riga.
		rrcd1.Open("Select * from TabellaContiUtiliTransfersHq where id = " & C_Riga, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		rrcd1.Fields("idconto").Value = C_Conto
		' idconto1 is derived from the account just assigned, by way of Conto_Collegato; the grid
		' joins it to gruppicoge.
		rrcd1.Fields("idconto1").Value = Conto_Collegato(rrcd1.Fields("idconto").Value)

		rrcd1.Update()
		rrcd1.Close()
		C_Conto = 0
		descrizione.Text = ""
		DCBItem1.Text = ""

		' The grid is rebuilt so that the Conto column shows the account just saved.
		Ridimensiona_TabFOng()
		On Error Resume Next
		Cursor = Cursors.Default
		Exit Sub
Rilascia:
		' The exception is captured first, any pending edit is cancelled so the recordset can
		' close, and the cursor is restored before the original error is rethrown.
		Dim Errore As Exception = Err.GetException()
		If rrcd1.State <> ObjectStateEnum.adStateClosed Then
			If rrcd1.EditMode <> EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
			rrcd1.Close()
		End If
		Cursor = Cursors.Default
		Throw Errore
	End Sub

	Private Sub CommandClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandClose.Click
		Me.Close()
	End Sub

	Private Sub SitgenDC_Closing(ByVal eventSender As System.Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles Me.Closing
		' Back_Form runs on every close, including the one started by CommandClose.
		Back_Form()
	End Sub

	Private Sub TraduciFormSitgenTabFOng()
		On Error Resume Next
		' Any language code not listed falls through to an Italian description label paired with
		' the English "Budget Item".
		Select Case Id_LinguaClient
			Case "EN"
				Label5.Text = "Description"
				Label6.Text = "Budget Item"

			Case "ES"
				Label5.Text = "Descripción"
				Label6.Text = "Artículos presupuestarios"

			Case "PO"
				Label5.Text = "Descrição"
				Label6.Text = "Itens de orçamento"

			Case "FR"
				Label5.Text = "Description"
				Label6.Text = "Postes budgétaires"
			Case Else
				Label5.Text = "Descrizione"
				Label6.Text = "Budget Item"
		End Select

	End Sub
End Class
