' A Windows form that assigns an account to the rows with ID 5 and 10 of
' TabellaContiUtiliTransfersHQ. Those rows are shown in DataGrid2. Double-clicking a row stores
' its ID in C_Riga and loads its description and current account into the edit fields. The
' DCBItem1 list of accounts is filled at load and refilled with F8 (full list) or F9 (filtered by
' the typed text), and committing a choice sets C_Conto. Command8 writes C_Conto and its linked
' account to the row through an ADODB recordset, clears the shared state and reloads the grid.
Imports ADODB
Imports System.Data.SqlClient
Public Class SitgenCaDC
	Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Account ID chosen for the current row. It is taken from the row's idconto on double-click or
    ''' from a committed combo choice, and it is reset to 0 by Delete and after a save; Command8
    ''' writes it to idconto.
    ''' </summary>
    Dim C_Conto As Double
    ''' <summary>
    ''' ID of the row last double-clicked; 0 after a save.
    ''' </summary>
    Dim C_Riga As Integer
    ''' <summary>
    ''' Replaced by cs3.CreateCommand on every grid reload, so this initial instance is not the one
    ''' that runs the query.
    ''' </summary>
    Dim Command02 As New SqlCommand


    Private Sub DataGrid2_DoubleClick(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DataGrid2.DoubleClick
        ' The account is cleared to 0 before the lines that can fail, so a row whose idconto is
        ' DBNull leaves C_Conto at 0 instead of the previous row's account.
        If Not IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(0).Value) Then
            C_Riga = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("ID").Value
            C_Conto = 0
            ' From here on, a failed read, such as a DBNull description or idconto, is skipped and
            ' the remaining lines still run.
            On Error Resume Next
            descrizione.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Description").Value
            C_Conto = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idconto").Value
            ' Shows the account name for C_Conto by looking up nomeconto in conti by idconto.
            DCBItem1.Text = CaricaValore("conti", "nomeconto", "idconto", C_Conto)
            DCBItem1.Focus()
        End If
    End Sub
	
	Private Sub DCBitem1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles DCBItem1.Enter
        With DCBItem1
            ' Selecting the whole text on entry lets the next keystroke replace it, ready for an
            ' F9 search.
            .Select(0, Len(.Text))
        End With
    End Sub
	
	Private Sub DCBItem1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem1.KeyPress
        ' Codes 13 and 9 are Enter and Tab; focus jumps to the save button only when C_Conto
        ' passes the IsNt check.
        If (Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9) Then
            If Not IsNt(C_Conto) Then
                Command8.Focus()
            End If
        End If
    End Sub
	
	Private Sub DCBItem1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DCBItem1.KeyUp
        ' Delete without Shift clears both the chosen account and the visible text; e.Shift is
        ' compared with 0, that is False.
        If (e.KeyCode = System.Windows.Forms.Keys.Delete And e.Shift = 0) Then
            C_Conto = 0
            DCBItem1.Text = ""
        End If
        ' F9 refills the list with accounts whose code or name contains the typed text, under the
        ' same exclusions as the load query.
        If e.KeyValue = System.Windows.Forms.Keys.F9 Then
            If Not IsNt(DCBItem1.Text) Then
                sql = "SELECT     P.IdConto"
                sql = sql & vbCrLf & ", P.NomeConto + ' ' + P.Contoreport as NomeConto"
                sql = sql & vbCrLf & " FROM        conti AS P "
                sql = sql & vbCrLf & " where  "
                sql = sql & vbCrLf & " (IdProgetto = 10000001)"
                ' Summary codes are left out: for example "3.000" matches '%.000' and is excluded,
                ' while "3.10" matches none of the patterns and is kept.
                sql = sql & vbCrLf & " and NOT (ContoReport like '%.0'"
                sql = sql & vbCrLf & "  OR ContoReport like '%.00'"
                sql = sql & vbCrLf & "  OR ContoReport like '%.000'"
                sql = sql & vbCrLf & "  OR ContoReport like '%.0000')"
                sql = sql & vbCrLf & " and NOT ("
                ' Special accounts returned by these helper functions are never offered for
                ' selection.
                sql = sql & vbCrLf & " P.IDConto =  " & F_ContoInvii()
                sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoTransfersDaLoco()
                sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoTransfers()
                sql = sql & vbCrLf & " OR P.IDConto =  " & Id_ContoCreditiDonor()
                sql = sql & vbCrLf & " OR P.IDConto =  " & Id_ContoCreditiDonorLoco()
                sql = sql & vbCrLf & " OR P.IDConto =  " & Id_ContoProventiDonor()
                sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoPrestitiAProgetti()
                sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoTransfersDaLoco
                sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoInviiDaloco
                sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoInviiTraloco
                sql = sql & vbCrLf & " OR P.IDConto =  " & Id_ContoIntroiti()
                sql = sql & vbCrLf & " ) "
                
                sql = sql & vbCrLf & " and ("
                ' Doubling single quotes keeps the typed text inside the SQL literal, e.g. d'acqua
                ' becomes d''acqua.
                sql = sql & vbCrLf & " ContoReport like '%" & Replace(DCBItem1.Text, "'", "''") & "%'"
                sql = sql & vbCrLf & " OR NomeConto like '%" & Replace(DCBItem1.Text, "'", "''") & "%'"
                sql = sql & vbCrLf & " )"

                ' Accounts referenced in tipoanagrafica are excluded from the list.
                sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica where idconto = P.idconto)"

                sql = sql & vbCrLf & " order by P.NomeConto + ' ' + P.Contoreport"
                CaricaCB(DCBItem1, sql, "nomeconto", "IdConto")
            End If
            ' The text is cleared after the reload so the user picks from the new list; it is also
            ' cleared when nothing was typed.
            DCBItem1.Text = ""
        ElseIf e.KeyValue = System.Windows.Forms.Keys.F8 Then
            ' F8 reloads the full list with the same exclusions as F9 but no text filter.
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
            sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoTransfers()
            sql = sql & vbCrLf & " OR P.IDConto =  " & Id_ContoCreditiDonor()
            sql = sql & vbCrLf & " OR P.IDConto =  " & Id_ContoCreditiDonorLoco()
            sql = sql & vbCrLf & " OR P.IDConto =  " & Id_ContoProventiDonor()
            sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoPrestitiAProgetti()
            sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoTransfersDaLoco
            sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoInviiDaloco
            sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoInviiTraloco
            sql = sql & vbCrLf & " OR P.IDConto =  " & Id_ContoIntroiti()
            sql = sql & vbCrLf & " ) "
            sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica where idconto = P.idconto)"

            sql = sql & vbCrLf & " order by  P.NomeConto + ' ' + P.Contoreport"
            CaricaCB(DCBItem1, sql, "nomeconto", "IdConto")
            DCBItem1.Text = ""
        Else
        End If
    End Sub
	
	Private Sub DCBItem1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBItem1.SelectionChangeCommitted
        ' With no item selected, the previous C_Conto is kept.
        If DCBItem1.SelectedValue Is Nothing Then Exit Sub
        C_Conto = DCBItem1.SelectedValue
        DCBItem1.Text = DCBItem1.GetItemText(DCBItem1.SelectedItem)
        Command8.Focus()
    End Sub

    ''' <summary>
    ''' Translates the labels, fills the account list, then loads the grid.
    ''' </summary>
    Private Sub SitgenDC_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim NomeConto As String
        TraduciFormSitgenCaDC()
        ' Used as a suffix to build the four patterns .0, .00, .000 and .0000.
        NomeConto = ".0"
        sql = "SELECT     P.IdConto"
        sql = sql & vbCrLf & ", P.NomeConto + ' ' + P.Contoreport as NomeConto"
        sql = sql & vbCrLf & " FROM        conti AS P "
        sql = sql & vbCrLf & " where  "
        sql = sql & vbCrLf & " (IdProgetto = 10000001)"
        ' Codes ending in .0, .00, .000 and .0000 are excluded here, as in the F8 and F9 lists.
        sql = sql & vbCrLf & " and  not  (contoreport  Like '%" & NomeConto & "' OR contoreport Like '%" & NomeConto & "0' OR contoreport Like '%" & NomeConto & "00' OR contoreport Like '%" & NomeConto & "000')"
        sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica where idconto = P.idconto)"

        sql = sql & vbCrLf & " and NOT ("
        sql = sql & vbCrLf & " P.IDConto =  " & F_ContoInvii()
        sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoTransfersDaLoco()
        sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoTransfers()
        sql = sql & vbCrLf & " OR P.IDConto =  " & Id_ContoCreditiDonor()
        sql = sql & vbCrLf & " OR P.IDConto =  " & Id_ContoProventiDonor()
        sql = sql & vbCrLf & " OR P.IDConto =  " & Id_ContoCreditiDonorLoco()
        sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoPrestitiAProgetti()
        sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoTransfersDaLoco
        sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoInviiDaloco
        sql = sql & vbCrLf & " OR P.IDConto =  " & F_ContoInviiTraloco
        sql = sql & vbCrLf & " OR P.IDConto =  " & Id_ContoIntroiti()
        sql = sql & vbCrLf & " ) "

        ' Appended without vbCrLf; the leading space keeps it apart from the closing parenthesis.
        sql = sql & " ORDER BY "
        sql = sql & " NomeConto"
        ' Binds the list with NomeConto as the display text and IdConto as the value read back by
        ' SelectionChangeCommitted.
        CaricaCB(DCBItem1, sql, "NomeConto", "IdConto")
        Ridimensiona_TabDC()
    End Sub
    ''' <summary>
    ''' Reloads DataGrid2 with rows 5 and 10. The left joins keep a row visible even when its
    ''' project, group or account has no match, in which case NomeConto comes back empty.
    ''' </summary>
    Private Sub Ridimensiona_TabDC()
        Dim Dt As New DataTable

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
        sql = sql & vbCrLf & " TabellaContiUtiliTransfersHQ AS T "
        sql = sql & vbCrLf & " left JOIN progetti as P ON T.IdProgetto = P.ID"
        sql = sql & vbCrLf & " left JOIN gruppicoge ON T.IDConto1 = gruppicoge.IDGruppo"
        sql = sql & vbCrLf & " left JOIN conti AS C  ON T.IDConto = C.IdConto "
        sql = sql & vbCrLf & " WHERE T.Id=10"
        sql = sql & vbCrLf & " OR T.Id =5"
        sql = sql & vbCrLf & " order by T.Id"

        ' cs3 must be opened before CreateCommand and is closed by Cs_close after the data is
        ' loaded.
        Apri_Cs3()

        Command02 = cs3.CreateCommand()
        Command02.CommandText = sql

        Dt.Clear()
        ' Dt.Load reads the whole result set, so the grid no longer depends on the connection once
        ' it is closed.
        Dt.Load(Command02.ExecuteReader())
        Command02.Dispose()

        DataGrid2.InitializeLifetimeService()
        Dim bs As New BindingSource(Dt, Nothing)
        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = bs
        If DataGrid2.DataSource IsNot Nothing Then
            For Each column As DataGridViewColumn In DataGrid2.Columns
                ' Each header is replaced with an autofilter header cell that wraps the original
                ' one.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2F, GraphicsUnit.Pixel)
            Next
        End If
        DataGrid2.RowTemplate.Height = 19

        Cs_close(cs3, Command02)
        DataGrid2.Refresh()
        DataGrid2.ReadOnly = True
        ' From here on, a failing column index is skipped silently.
        On Error Resume Next
        ' Column 0 is ID; it stays hidden, but the double-click still reads it through
        ' Cells("ID").
        DataGrid2.Columns(0).Visible = False
        For i = 0 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).ReadOnly = True
        Next
        DataGrid2.Columns(0).Visible = False

        DataGrid2.Columns(1).HeaderText = "Descrizione"
        DataGrid2.Columns(1).Width = 180

        DataGrid2.Columns(2).HeaderText = "Conto"
        DataGrid2.Columns(2).Width = 270

        ' Only Description and NomeConto are shown; idconto and the other columns stay hidden but
        ' remain readable by the double-click handler.
        For i = 1 To 2
            DataGrid2.Columns(i).Visible = True
        Next
        For i = 3 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).Visible = False
        Next
    End Sub
	
	Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        ' Nothing is saved when no row has been picked.
        If IsNt(C_Riga) Then
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If

        On Error GoTo Rilascia
        ' Keyset cursor with pessimistic locking on the single row whose id is C_Riga.
        rrcd1.Open("Select * from TabellaContiUtiliTransfersHq where id = " & C_Riga, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic, -1)
        rrcd1!idconto = C_Conto
        ' idconto1 is derived from the new account by Conto_Collegato; the grid query joins it to
        ' gruppicoge.IDGruppo.
        rrcd1!idconto1 = Conto_Collegato(rrcd1!idconto)
        rrcd1.Update()
        rrcd1.Close()
        ' The row and account are cleared so that a new double-click is needed before the next
        ' save.
        C_Riga = 0
        C_Conto = 0
        descrizione.Text = ""
        DCBItem1.Text = ""
        Ridimensiona_TabDC()
        ' After a successful save, later errors no longer jump to Rilascia, so the cursor is
        ' restored and the sub exits normally.
        On Error Resume Next
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Exit Sub
Rilascia:
        ' The exception is captured first because the cleanup calls below could replace Err.
        Dim Errore As Exception = Err.GetException()
        If rrcd1.State <> ADODB.ObjectStateEnum.adStateClosed Then
            ' A pending edit is cancelled before Close so the row is released without writing
            ' partial values.
            If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
        Me.Cursor = System.Windows.Forms.Cursors.Default
        ' The original error is rethrown after the cleanup and cursor reset.
        Throw Errore
    End Sub
	
	Private Sub CommandClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CommandClose.Click
        Me.Close()
    End Sub

    Private Sub SitgenDC_Closing(ByVal eventSender As Object, ByVal eventArgs As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        ' Back_Form runs on every close, including the one triggered by CommandClose.
        Back_Form()
    End Sub
    Private Sub TraduciFormSitgenCaDC()
        ' A failing label assignment is skipped so translation never stops the form from loading.
        On Error Resume Next

        ' The labels are set only when IsLd passes for this form; any language code not listed
        ' gets the Case Else labels.
        If IsLd("SitgenCaDC") Then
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

        End If
    End Sub
End Class
