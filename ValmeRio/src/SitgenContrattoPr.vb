' Lets the user change the account linked to a few fixed rows of TabellaContiUtiliTransfersHq. On
' load it translates the labels, fills the DCBItem1 combo with the accounts that can be chosen,
' and loads the rows with Id 3, 4 and 19 into DataGrid2. Double-clicking a grid row stores its ID
' in C_Riga and its account in C_Conto. Picking from the combo replaces C_Conto. Command8 writes
' C_Conto back to that row, clears both fields and reloads the grid. In the combo, F9 filters the
' list by the typed text, F8 reloads the full list and Delete clears the choice.
Imports System.Data.SqlClient
Partial Public Class SitgenContrattoPr
	
    ''' <summary>
    ''' Account id chosen for the row being edited, with 0 meaning none; it is set by a double-click
    ''' or a combo pick and reset after Command8 saves or when Delete is pressed.
    ''' </summary>
    Dim C_Conto As Double
	''' <summary>
	''' ID of the grid row being edited, taken on double-click and reset to 0 after a save.
	''' </summary>
	Dim C_Riga As Integer
    ''' <summary>
    ''' Replaced by a fresh cs3.CreateCommand on every grid reload.
    ''' </summary>
    Private Command02 As SqlCommand = New SqlCommand()

    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
	
    Private Sub DataGrid2_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid2.DoubleClick
        ' Rows whose first cell IsNt reports as empty are ignored, so C_Riga keeps its earlier
        ' value.
        If IsNt(DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells(0).Value) = True Then Exit Sub
        C_Riga = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("ID").Value
        C_Conto = 0

        ' From here on a failing line is skipped. A null idconto cell therefore leaves C_Conto at
        ' the 0 set above, while the description is still shown.
        On Error Resume Next
        descrizione.Text = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Description").Value
        C_Conto = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idconto").Value
        DCBItem1.Text = CaricaValore("conti", "nomeconto", "idconto", C_Conto)
        DCBItem1.Focus()
        Exit Sub
    End Sub

    Private Sub DCBitem1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem1.Enter
        With DCBItem1
            ' Selects the whole text on entry, so typing replaces the current account name.
            .Select(0, Len(.Text))
        End With

    End Sub
    Private Sub DCBItem1_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem1.KeyPress
        ' Keys.Enter (13) and Keys.Tab (9) are compared with the character code, so either key
        ' moves focus to the save button.
        If Asc(e.KeyChar) = System.Windows.Forms.Keys.Enter Or Asc(e.KeyChar) = System.Windows.Forms.Keys.Tab Then
            If IsNt(C_Conto) = True Then Exit Sub
            Command8.Focus()
        End If
    End Sub
    Private Sub DCBItem1_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DCBItem1.KeyUp
        ' Delete without Shift drops the chosen account, both the id and the shown text.
        If e.KeyCode = Keys.Delete And e.Shift = 0 Then
            C_Conto = 0
            DCBItem1.Text = ""
        End If



        ' F9 searches with the typed text only when IsNt says it is not empty. The text is cleared
        ' either way, so the user then opens the refilled list.
        If e.KeyValue = Windows.Forms.Keys.F9 Then
            If IsNt(DCBItem1.Text) = False Then
                sql = "SELECT     P.IdConto"
                sql = sql & vbCrLf & ", P.NomeConto + ' ' + P.Contoreport as NomeConto"
                sql = sql & vbCrLf & " FROM        conti AS P "
                sql = sql & vbCrLf & " where  "
                sql = sql & vbCrLf & " (IdProgetto = 10000001)"
                ' Drops codes ending in .0 through .0000. For example "12.00" is excluded and
                ' "12.05" is kept.
                sql = sql & vbCrLf & " and NOT (ContoReport like '%.0'"
                sql = sql & vbCrLf & "  OR ContoReport like '%.00'"
                sql = sql & vbCrLf & "  OR ContoReport like '%.000'"
                sql = sql & vbCrLf & "  OR ContoReport like '%.0000')"
                sql = sql & vbCrLf & " and NOT ("
                ' Also excludes the account returned by F_ContoPartners and, further down, any
                ' account listed in tipoanagrafica.
                sql = sql & vbCrLf & " P.IDConto =  " & F_ContoPartners()
                sql = sql & vbCrLf & " ) "
                sql = sql & vbCrLf & " and ("
                ' Doubling apostrophes keeps the typed text inside the literal. It matches as a
                ' substring of either the report code or the name.
                sql = sql & vbCrLf & " ContoReport like '%" & Replace(DCBItem1.Text, "'", "''") & "%'"
                sql = sql & vbCrLf & " OR NomeConto like '%" & Replace(DCBItem1.Text, "'", "''") & "%'"
                sql = sql & vbCrLf & " )"
                sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica where idconto = P.idconto)"
                sql = sql & vbCrLf & " order by P.NomeConto + ' ' + P.Contoreport"
                CaricaCB(DCBItem1, sql, "nomeconto", "IdConto")
            End If
            DCBItem1.Text = ""
        Else
            ' F8 runs the same query without the text filter, listing every eligible account.
            If e.KeyValue = Windows.Forms.Keys.F8 Then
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
                sql = sql & vbCrLf & " P.IDConto =  " & F_ContoPartners()
                sql = sql & vbCrLf & " ) "
                sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica where idconto = P.idconto)"
                sql = sql & vbCrLf & " order by  P.NomeConto + ' ' + P.Contoreport"
                CaricaCB(DCBItem1, sql, "nomeconto", "IdConto")
                DCBItem1.Text = ""
            Else
            End If
        End If

    End Sub
    Private Sub DCBItem1_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCBItem1.SelectionChangeCommitted
        ' SelectedValue is the IdConto value member given to CaricaCB, and the shown text is set
        ' to the item's display name.
        If DCBItem1.SelectedValue Is Nothing Then Exit Sub
        C_Conto = DCBItem1.SelectedValue
        DCBItem1.Text = DCBItem1.GetItemText(DCBItem1.SelectedItem)
        Command8.Focus()
    End Sub
    Private Sub SitgenContrattoPr_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        TraduciFormSitgenContrattoPr()

        ' Builds the same four suffix exclusions as the F8/F9 queries: ".0", ".00", ".000" and
        ' ".0000".
        Dim Validi As String = ".0"

        sql = "SELECT     P.IdConto"
        sql = sql & vbCrLf & ", P.NomeConto + ' ' + P.Contoreport as NomeConto"
        sql = sql & vbCrLf & " FROM        conti AS P "
        sql = sql & vbCrLf & " where  "
        sql = sql & vbCrLf & " (IdProgetto = 10000001)"
        sql = sql & vbCrLf & " and NOT ("
        sql = sql & vbCrLf & " P.IDConto =  " & F_ContoPartners()
        sql = sql & vbCrLf & " ) "
        sql = sql & vbCrLf & " and  not  (contoreport  Like '%" & Validi & "' OR contoreport Like '%" & Validi & "0' OR contoreport Like '%" & Validi & "00' OR contoreport Like '%" & Validi & "000')"
        sql = sql & vbCrLf & " and not exists (select idconto from tipoanagrafica where idconto = P.idconto)"
        sql = sql & " ORDER BY "
        sql = sql & " NomeConto"
        CaricaCB(DCBItem1, sql, "NomeConto", "IdConto")
        Ridimensiona_TabDC()
    End Sub

    ''' <summary>
    ''' Reloads DataGrid2 with rows 3, 4 and 19. Each row is joined to conti for the account name
    ''' and to gruppicoge through idconto1. It runs at load and after every save.
    ''' </summary>
    Private Sub Ridimensiona_TabDC()
        sql = "SELECT "
        sql = sql & vbCrLf & "T.ID as ID"
        sql = sql & vbCrLf & ", T.Description"
        sql = sql & vbCrLf & ", C.NomeConto"
        sql = sql & vbCrLf & ", T.idconto"
        sql = sql & vbCrLf & ", T.idconto1"
        sql = sql & vbCrLf & ", gruppicoge.idgruppo"
        sql = sql & vbCrLf & ", gruppicoge.dettagli "
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " TabellaContiUtiliTransfersHq AS T "
        ' Left joins keep a row even when its account or group is missing, which shows as an empty
        ' NomeConto.
        sql = sql & vbCrLf & " left JOIN gruppicoge ON T.IDConto1 = gruppicoge.IDGruppo"
        sql = sql & vbCrLf & " left JOIN conti AS C  ON T.IDConto = C.IdConto "
        sql = sql & vbCrLf & " WHERE T.Id=3 "
        sql = sql & vbCrLf & "  OR T.Id = 4 "
        sql = sql & vbCrLf & "  OR T.Id  =19"
        sql = sql & vbCrLf & " order by T.Description"

        Dim rDs4 As DataTable
        Apri_Cs3()
        rDs4 = New DataTable
        Command02 = cs3.CreateCommand
        Command02.CommandText = sql
        rDs4.Clear()
        ' The reader is fully loaded into the DataTable before binding, so the connection can be
        ' closed afterwards by Cs_close.
        rDs4.Load(Command02.ExecuteReader)
        Command02.Dispose()
        DataGrid2.InitializeLifetimeService()
        Dim gris As BindingSource = New BindingSource(rDs4, Nothing)
        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = gris
        If DataGrid2.DataSource IsNot Nothing Then
            For Each column As DataGridViewColumn In DataGrid2.Columns
                ' Wraps each header in DataGridViewAutoFilterColumnHeaderCell, giving every column
                ' a filter drop-down.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If

        DataGrid2.RowTemplate.Height = 19
        Cs_close(cs3, Command02)
        DataGrid2.Refresh()
        DataGrid2.ReadOnly = True

        ' Later layout steps are skipped silently if a column index does not exist.
        On Error Resume Next
        ' Layout is by position: 0 is ID, 1 is Description, 2 is NomeConto, and the rest are
        ' idconto, idconto1, idgruppo and dettagli. The double-click handler still reads ID and
        ' idconto by name from hidden cells.
        DataGrid2.Columns(0).Visible = False
        For i = 0 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).ReadOnly = True
        Next i

        DataGrid2.Columns(0).Visible = False

        DataGrid2.Columns(1).HeaderText = "Descrizione"
        DataGrid2.Columns(1).Width = 250

        DataGrid2.Columns(2).HeaderText = "Conto"
        DataGrid2.Columns(2).Width = 250
        For i = 1 To 2
            DataGrid2.Columns(i).Visible = True
        Next i

        ' Hides every column after NomeConto.
        For i = 3 To DataGrid2.Columns.Count - 1
            DataGrid2.Columns(i).Visible = False
        Next i

    End Sub

    ''' <summary>
    ''' Saves the chosen account into the row picked by double-click.
    ''' </summary>
    Private Sub Command8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Command8.Click
        Cursor = System.Windows.Forms.Cursors.WaitCursor

        ' The cursor is restored before leaving, since it was already set to wait.
        If IsNt(C_Riga) = True Then Cursor = System.Windows.Forms.Cursors.Default : Exit Sub
        On Error GoTo Rilascia
        ' Opens only that row as a keyset with pessimistic locking on cn, so it stays locked while
        ' edited.
        rrcd1.Open("Select * from TabellaContiUtiliTransfersHq where id = " & C_Riga, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rrcd1.Fields("idconto").Value = C_Conto
        ' idconto1 is derived from the new idconto through Conto_Collegato, keeping the two
        ' columns paired.
        rrcd1.Fields("idconto1").Value = Conto_Collegato(rrcd1.Fields("idconto").Value)
        rrcd1.Update()
        rrcd1.Close()

        ' Clears the edit state and form so the next save needs a new double-click; the reload
        ' then shows the new account.
        C_Conto = 0
        C_Riga = 0
        descrizione.Text = ""
        DCBItem1.Text = ""
        Ridimensiona_TabDC()
        On Error Resume Next
        Cursor = System.Windows.Forms.Cursors.Default
        Exit Sub
' Rilascia captures the error and cancels any pending edit. It closes the recordset if it is open,
' restores the cursor and rethrows to the caller.
Rilascia:
        Dim Errore As Exception = Err.GetException()
        If rrcd1.State <> ADODB.ObjectStateEnum.adStateClosed Then
            If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
        Cursor = System.Windows.Forms.Cursors.Default
        Throw Errore
    End Sub
    Private Sub CommandClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CommandClose.Click
        Close()
    End Sub

    ''' <summary>
    ''' Back_Form runs on every close, including through CommandClose.
    ''' </summary>
    Private Sub SitgenDC_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Back_Form()
    End Sub

    Private Sub TraduciFormSitgenContrattoPr()
        On Error Resume Next
        ' Any language code not listed, including an empty one, falls to Case Else.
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
