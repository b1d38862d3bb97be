' Lets the user assign an account to each of a fixed set of rows in TabellaContiUtiliTransfersHq
' and save that choice. Load fills the account combo and then the grid. Double-clicking a grid row
' puts its ID in C_Riga and its current account in C_Conto. The combo changes C_Conto through F8
' for the full list, F9 for a list filtered by typed text, Delete to clear, or a picked item.
' Command8 writes C_Conto and a derived idconto1 to that row, then resets both fields and reloads
' the grid. The grid is read through the SqlClient connection cs3, the save goes through an ADODB
' recordset on cn, and every query is built in the shared module-level sql string.
Option Strict Off
Option Explicit On
Public Class SitgenChiusure
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Account chosen for the selected row; 0 means none, and this is the value Command8 writes to
    ''' idconto.
    ''' </summary>
    Dim C_Conto As Double
	''' <summary>
	''' ID of the grid row picked by double-click; Command8 updates only the
	''' TabellaContiUtiliTransfersHq row with this ID.
	''' </summary>
	Dim C_Riga As Integer
	Dim Command02 As New SqlClient.SqlCommand
	Private Sub DataGrid2_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid2.DoubleClick
		
		Dim myIndex02 As Integer
		
		' Column 0 is the hidden ID column, so a row without an ID is ignored.
		If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(0).Value) Then Exit Sub
		
		myIndex02 = DataGrid2.CurrentRow.Index
		
		' Cells are read by column name, so they still work although Ridimensiona_TabDC hides
		' every column but Description and NomeConto.
		C_Riga = DataGrid2.Rows(myIndex02).Cells("ID").Value
		
		' Errors below are skipped. A row whose idconto is null cannot be assigned to the Double,
		' so C_Conto stays 0.
		C_Conto = 0
		On Error Resume Next
		descrizione.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Description").Value
		C_Conto = DataGrid2.Rows(myIndex02).Cells("idconto").Value
		' The combo text is filled from CaricaValore on the conti table for the account id just
		' read.
		DCBItem1.Text = CaricaValore("conti", "nomeconto", "idconto", C_Conto)
		DCBItem1.Focus()
	End Sub
	
	Private Sub DCBitem1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem1.Enter
        With DCBItem1
            ' Selecting all text on entry lets typing replace the shown account name, ready for an
            ' F9 search.
            .Select(0, Len(.Text))
        End With
	End Sub
	
	Private Sub DCBItem1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem1.KeyPress
		' Enter (13) or Tab (9) moves straight to the save button Command8, unless IsNt reports
		' C_Conto as unset.
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			If Not IsNt(C_Conto) Then
				Command8.Focus()
			End If
		End If
	End Sub
	
	Private Sub DCBItem1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DCBItem1.KeyUp
		
		' Delete (46) without Shift clears the choice: C_Conto goes back to 0, so a following save
		' would write 0 to idconto.
		If e.KeyCode = 46 And e.Shift = 0 Then
			
			C_Conto = 0
			DCBItem1.Text = ""
			
		End If
		
		' F9 (120) reloads the combo with only the accounts whose ContoReport or NomeConto
		' contains the typed text; the rest of the filter matches the F8 and Load lists.
		If e.KeyValue = 120 Then
			
			If Not IsNt(DCBItem1.Text) Then
				sql = "SELECT     P.IdConto"
				sql = sql & vbCrLf & ", P.NomeConto + ' ' + P.Contoreport as NomeConto"
				sql = sql & vbCrLf & " FROM        conti AS P "
				sql = sql & vbCrLf & " where  "
				sql = sql & vbCrLf & " (IdProgetto = 10000001)"
				sql = sql & vbCrLf & " and NOT (ContoReport like '%.0'"
				sql = sql & vbCrLf & "  OR ContoReport like '%.00'"
				sql = sql & vbCrLf & "  OR ContoReport like '%.000'"
				sql = sql & vbCrLf & "  OR ContoReport like '%.0000')"
				sql = sql & vbCrLf & " and NOT ("
				sql = sql & vbCrLf & " P.IDConto =  " & F_ContoInvii()
				sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoTransfersDaLoco()
				sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoPrestitiAProgetti()
				sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoTransfersDaLoco()
				sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoInviiDaloco()
				sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoCompensazioni()
				sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoInviiTraloco()
				sql = sql & vbCrLf & " ) "
				sql = sql & vbCrLf & " and ("
				' Doubling single quotes keeps typed text inside the SQL literal: typing ab'c
				' yields like '%ab''c%'.
				sql = sql & vbCrLf & " ContoReport like '%" & Replace(DCBItem1.Text, "'", "''") & "%'"
				sql = sql & vbCrLf & " OR NomeConto like '%" & Replace(DCBItem1.Text, "'", "''") & "%'"
				sql = sql & vbCrLf & " )"
				' Accounts that appear in tipoanagrafica are never offered.
				sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica where idconto = P.idconto)"
				sql = sql & vbCrLf & " order by P.NomeConto + ' ' + P.Contoreport"
				
				CaricaCB(DCBItem1, sql, "nomeconto", "IdConto")
				
			End If
			
			' The text is cleared after the reload so the user picks from the new list.
			DCBItem1.Text = ""
			
		ElseIf e.KeyValue = 119 Then 
			
			' F8 (119) reloads the whole filtered account list, ignoring any typed text.
			sql = "SELECT     P.IdConto"
			sql = sql & vbCrLf & ", P.NomeConto + ' ' + P.Contoreport as NomeConto"
			sql = sql & vbCrLf & " FROM        conti AS P "
			sql = sql & vbCrLf & " where  "
			sql = sql & vbCrLf & " (IdProgetto = 10000001)"
			sql = sql & vbCrLf & " and NOT (ContoReport like '%.0'"
			sql = sql & vbCrLf & "  OR ContoReport like '%.00'"
			sql = sql & vbCrLf & "  OR ContoReport like '%.000'"
			sql = sql & vbCrLf & "  OR ContoReport like '%.0000')"
			sql = sql & vbCrLf & " and NOT ("
			sql = sql & vbCrLf & " P.IDConto =  " & F_ContoInvii()
			sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoTransfersDaLoco()
			sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoPrestitiAProgetti()
			sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoTransfersDaLoco()
			sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoInviiDaloco()
			sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoCompensazioni()
			sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoInviiTraloco()
			sql = sql & vbCrLf & " ) "
			sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica where idconto = P.idconto)"
			sql = sql & vbCrLf & " order by  P.NomeConto + ' ' + P.Contoreport"
			
			CaricaCB(DCBItem1, sql, "nomeconto", "IdConto")
			DCBItem1.Text = ""
		Else
		End If
	End Sub
	
	Private Sub DCBItem1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBItem1.SelectionChangeCommitted
		
		If Not DCBItem1.SelectedValue Is Nothing Then
			' SelectedValue is the IdConto column given to CaricaCB, so this is the account id the
			' save will write.
			C_Conto = DCBItem1.SelectedValue
			DCBItem1.Text = DCBItem1.GetItemText(DCBItem1.SelectedItem)
			Command8.Focus()
		End If
		
	End Sub
	
	Private Sub SitgenChiusure_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		
		' Labels are translated before the lists are loaded.
		TraduciFormSitgenChiusure()

        Dim F As String
        F = ".0"
        sql = "SELECT     P.IdConto"
        sql = sql & vbCrLf & ", P.NomeConto + ' ' + P.Contoreport as NomeConto"
        sql = sql & vbCrLf & " FROM        conti AS P "
        sql = sql & vbCrLf & " where  "
        sql = sql & vbCrLf & " (IdProgetto = 10000001)"
        ' Codes ending in .0, .00, .000 and .0000 are dropped here, as in the F8 and F9 lists.
        sql = sql & vbCrLf & " and  not  (contoreport  Like '%" & F & "' OR contoreport Like '%" & F & "0' OR contoreport Like '%" & F & "00' OR contoreport Like '%" & F & "000')"
        sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica where idconto = P.idconto)"
        sql = sql & vbCrLf & " and NOT ("
        sql = sql & vbCrLf & " P.IDConto =  " & F_ContoInvii()
        sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoTransfersDaLoco()
        sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoPrestitiAProgetti()
        sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoTransfersDaLoco()
        sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoInviiDaloco()
        sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoCompensazioni()
        sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoInviiTraloco()
        sql = sql & vbCrLf & " ) "
        sql = sql & " ORDER BY "
        sql = sql & " NomeConto"
		' Unlike the F8 and F9 lists, this one is ordered by the NomeConto alias, which already
		' has ContoReport appended.
		CaricaCB(DCBItem1, sql, "NomeConto", "IdConto")
		
		' The grid is loaded after the combo, and it is reloaded again after each save.
		Ridimensiona_TabDC()
		
	End Sub
	
	
	''' <summary>
	''' Fills DataGrid2 from TabellaContiUtiliTransfersHq, joining in the project, the account and
	''' the group, for a fixed set of row IDs only.
	''' </summary>
	Private Sub Ridimensiona_TabDC()
		
		sql = "SELECT "
		sql = sql & vbCrLf & "T.ID as ID"
		sql = sql & vbCrLf & ", T.Description"
		sql = sql & vbCrLf & ", C.NomeConto"
		sql = sql & vbCrLf & ", P.Type"
		sql = sql & vbCrLf & ", P.Number"
		sql = sql & vbCrLf & ", T.idconto"
		sql = sql & vbCrLf & ", T.idconto1"
		sql = sql & vbCrLf & ", gruppicoge.idgruppo"
		sql = sql & vbCrLf & ", gruppicoge.dettagli "
		sql = sql & vbCrLf & " FROM "
		sql = sql & vbCrLf & " TabellaContiUtiliTransfersHq AS T "
		' Left joins keep a row even when it has no account yet; NomeConto is then null and the
		' Conto column is blank.
		sql = sql & vbCrLf & " left JOIN progetti as P ON T.IdProgetto = P.ID"
		sql = sql & vbCrLf & " left JOIN gruppicoge ON T.IDConto1 = gruppicoge.IDGruppo"
		sql = sql & vbCrLf & " left JOIN conti AS C  ON T.IDConto = C.IdConto "
		sql = sql & vbCrLf & " WHERE "
		sql = sql & vbCrLf & "  ("
		' Only IDs 4-6, 8-9, 12-18, 23-27 and 30-31 are listed, so only these rows can be edited
		' here.
		sql = sql & vbCrLf & "   T.Id between 4 and 6"
		sql = sql & vbCrLf & "  OR T.Id between 8 and 9"
		sql = sql & vbCrLf & "  OR T.Id between 12 and 18"
		sql = sql & vbCrLf & "  OR T.Id between 23 and 27"
		sql = sql & vbCrLf & "  OR T.Id between 30 and 31"
		sql = sql & vbCrLf & "  OR T.Id = 14 )"
		sql = sql & vbCrLf & " order by T.Description"
		
		Apri_Cs3()
		Dim M As New DataTable
		Command02 = cs3.CreateCommand
		Command02.CommandText = sql
		M.Clear()
		' The reader is fully loaded into the DataTable before the command is disposed and cs3 is
		' closed, so the grid binds to detached data.
		M.Load(Command02.ExecuteReader)
		Command02.Dispose()
		
		DataGrid2.InitializeLifetimeService()
		Dim MySource As New BindingSource(M, Nothing)
		DataGrid2.ReadOnly = False
		DataGrid2.DataSource = MySource
        If DataGrid2.DataSource IsNot Nothing Then
            For Each column As DataGridViewColumn In DataGrid2.Columns
                ' Each header cell is replaced by an auto-filter header cell built from the
                ' original one.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid2.AutoResizeColumns()
		DataGrid2.AutoResizeRows()
		
		Cs_close(cs3, Command02)
		DataGrid2.Refresh()
		DataGrid2.ReadOnly = True
		
		
		' From here on, errors are skipped, so a missing column index does not stop the form.
		On Error Resume Next
		
		DataGrid2.Columns(0).Visible = False
		For i = 0 To DataGrid2.Columns.Count - 1
			DataGrid2.Columns(i).ReadOnly = True
		Next 
		
		
		
		' Column order follows the SELECT: 0 ID, 1 Description, 2 NomeConto, then Type, Number,
		' idconto, idconto1, idgruppo and dettagli, which stay hidden.
		DataGrid2.Columns(0).Visible = False
		DataGrid2.Columns(1).HeaderText = "Descrizione"
		DataGrid2.Columns(1).Width = 260
		DataGrid2.Columns(2).HeaderText = "Conto"
		DataGrid2.Columns(2).Width = 250
		For i = 1 To 2
			DataGrid2.Columns(i).Visible = True
		Next 
		For i = 3 To DataGrid2.Columns.Count - 1
			DataGrid2.Columns(i).Visible = False
		Next 
		
		
		
	End Sub
	
	
	
	''' <summary>
	''' Saves the account for the row in C_Riga; on failure the jump to Rilascia skips the reset
	''' below, so C_Riga and C_Conto are kept and the save can be retried.
	''' </summary>
	Private Sub Command8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command8.Click
		
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		
		If IsNt(C_Riga) Then
			Me.Cursor = System.Windows.Forms.Cursors.Default
			Exit Sub
		Else
			
			On Error GoTo Rilascia
			' A keyset cursor with pessimistic locking on cn holds the single row while it is
			' edited.
			rrcd1.Open("Select * from TabellaContiUtiliTransfersHq where id = " & C_Riga, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			
			rrcd1.Fields("idconto").Value = C_Conto
            ' idconto1 comes from Conto_Collegato of the account just written, and the grid joins
            ' it to gruppicoge.IDGruppo.
            rrcd1.Fields("idconto1").Value = Conto_Collegato(rrcd1.Fields("idconto").Value)
            rrcd1.Update()
			
			rrcd1.Close()
		End If
		
		' C_Riga is reset, so a second save needs a new double-click on a row.
		C_Riga = 0
		C_Conto = 0
		descrizione.Text = ""
		DCBItem1.Text = ""
		
		' Reloading shows the new account in the grid.
		Ridimensiona_TabDC()
		
		On Error Resume Next
		Me.Cursor = System.Windows.Forms.Cursors.Default
		' Exit Sub keeps the normal path from falling into the error handler below.
		Exit Sub
Rilascia:
		' The error is captured first so that it can be rethrown after the cleanup.
		Dim Errore As Exception = Err.GetException()
		If rrcd1.State <> ADODB.ObjectStateEnum.adStateClosed Then
			' A pending edit is cancelled before closing, so the locked row is released unchanged.
			If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
			rrcd1.Close()
		End If
		Me.Cursor = System.Windows.Forms.Cursors.Default
		' Rethrowing passes the original error to the caller once the cursor has been restored.
		Throw Errore
	End Sub
	
	Private Sub CommandClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CommandClose.Click
		Me.Close()
	End Sub
	
	Private Sub SitgenChiusure_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
		' Back_Form runs whenever the form closes, whether through CommandClose or otherwise.
		Call Back_Form()
	End Sub
	
	Private Sub TraduciFormSitgenChiusure()
		
		On Error Resume Next
		
		' Any code other than EN, ES, PO or FR gets the Italian text for Label5.
		Select Case Id_LinguaClient
			Case "EN" 'Inglese
				
				Label5.Text = "Description"
				Label6.Text = "Budget Item"
				
			Case "ES" 'Spagnolo
				
				Label5.Text = "Descripción"
				Label6.Text = "Artículos presupuestarios"
				
			Case "PO" 'Portoghese
				
				Label5.Text = "Descrição"
				Label6.Text = "Itens de orçamento"
				
				
			Case "FR" 'Francese
				
				Label5.Text = "Description"
				Label6.Text = "Postes budgétaires"
				
			Case Else
				
				Label5.Text = "Descrizione"
				Label6.Text = "Budget Item"
				
				
		End Select
		
	End Sub
End Class
