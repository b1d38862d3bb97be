' Keeps the list of accounts recorded in TabellaContiUtiliFlag. The combo offers accounts from
' conti, and committing a choice (by selection, Enter or Tab) stores its idconto through
' Salvataggio. Ridimensiona then reloads the grid. Double-clicking a grid row copies its id and
' idconto into C_Autonumber and C_Conto, which the delete button uses. Those two fields are the
' form's shared state and are set back to 0 after each save or delete. Closing through Command4
' first removes rows whose idconto is null.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports System.Data
Friend Class Elenco_FlagConti
    Inherits System.Windows.Forms.Form
    Dim Command As New SqlCommand
    Dim StringaExportDataGrid2 As String
    ''' <summary>
    ''' Set only by Visualizza. Salvataggio uses it to scroll back to and reselect the same row
    ''' after the grid is rebuilt.
    ''' </summary>
    Dim Absolute_Position As Integer ' posizione assoluta nella tabella
    ''' <summary>
    ''' Account key picked in the combo or read from the grid. Both Salvataggio and the delete
    ''' button check it with IsNt before acting.
    ''' </summary>
    Dim C_Conto As Double
    Dim C_Sede As Double
    Dim C_dipendenza As Double
    ''' <summary>
    ''' ID of the grid row last opened by Visualizza. The delete button uses it as the target of the
    ''' delete.
    ''' </summary>
    Dim C_Autonumber As Double
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")
    ''' <summary>
    ''' Sets Errore and stops when IsNt holds for C_Conto, so callers check Errore before calling
    ''' Azzera.
    ''' </summary>
    Private Sub Salvataggio()
        If IsNt(C_Conto) Then
            MsgBox(S_MancaConto)
            Errore = True : Exit Sub
        End If
        ' Both branches build the same query, so the lookup is always by idconto, whether or not a
        ' row was opened from the grid.
        If Not IsNt(C_Autonumber) Then
            TblInput = " select * from " & "TabellaContiUtiliFlag"
            TblInput = TblInput & " where"
            TblInput = TblInput & " idconto =" & C_Conto
        Else
            TblInput = " select * from " & "TabellaContiUtiliFlag"
            TblInput = TblInput & " where"
            TblInput = TblInput & " idconto =" & C_Conto
        End If
        rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' Works as an upsert. With C_Conto = 42 and no matching row, a new row is added. If a row
        ' exists, its idconto is written back with the same value, so the same account is never
        ' stored twice.
        If rrcd1.EOF Then
            rrcd1.AddNew()
        End If
        rrcd1.Fields("idconto").Value = C_Conto
        rrcd1.Update()
        C_Conto = CDbl(0)
        C_Autonumber = CDbl(0)
        DataCombo1.Text = ""
        Close_rrcd()
        ' Errors from here on are ignored, so a failed refresh or an out-of-range scroll index
        ' does not interrupt the save.
        On Error Resume Next
        Ridimensiona()
        DataGrid2.FirstDisplayedScrollingRowIndex = Absolute_Position
        DataGrid2.Rows(DataGrid2.FirstDisplayedScrollingRowIndex).Selected = False
        DataGrid2.Rows(Absolute_Position).Selected = True
    End Sub

    Private Sub Command1_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command1.Click
        ' The delete needs the AB_Cancella permission and a row previously opened with Visualizza.
        If AB_Cancella = False Then
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        If Not IsNt(C_Autonumber) Then
            If MsgBox(S_SicuroCancella, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
                EseguiSqlComm("delete from " & "TabellaContiUtiliFlag where id = " & C_Autonumber)
            End If
            ' The fields are reset whether or not the user confirmed. Visualizza then reads
            ' whichever row is current in the reloaded grid back into them.
            C_Conto = CDbl(0)
            C_Autonumber = CDbl(0)
            On Error Resume Next
            Ridimensiona()
            Visualizza()
        End If
    End Sub

    Private Sub Command2_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command2.Click
        ' Errore is cleared first so that an error left over from an earlier save does not skip
        ' Azzera.
        Errore = False
        Salvataggio()
        If Errore = True Then Exit Sub
        Azzera()
    End Sub

    Private Sub Command3_Click()

    End Sub

    Private Sub Command4_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles Command4.Click
        ' Removes rows without an account before closing. Closing raises FormClosed, which calls
        ' Back_Form.
        EseguiSqlComm("Delete  from " & "TabellaContiUtiliFlag where idconto is null")
        Me.Close()
    End Sub
    Private Sub DataCombo1_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress
        ' Keys.Enter (13) and Keys.Tab (9) have the same values as the carriage-return and tab
        ' character codes, so only those two keys trigger a save.
        If VB.Asc(e.KeyChar) <> System.Windows.Forms.Keys.Enter And VB.Asc(e.KeyChar) <> System.Windows.Forms.Keys.Tab Then Exit Sub
        If IsNt(C_Conto) Then Exit Sub
        Errore = False
        Salvataggio()
        If Errore = True Then Exit Sub
        Azzera()
    End Sub
    Private Sub DataCombo1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo1.SelectionChangeCommitted
        If DataCombo1.SelectedValue Is Nothing Then Exit Sub
        ' A committed choice is saved at once, with no separate confirmation.
        C_Conto = DataCombo1.SelectedValue
        DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)
        Errore = False
        Salvataggio()
        If Errore = True Then Exit Sub
        Azzera()
    End Sub
    Private Sub DataGrid2_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGrid2.DoubleClick
        Visualizza()
    End Sub
    Private Sub Elenco_FlagConti_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
        TraduciFormElenco_FlagConti()
        On Error Resume Next
        ' Offers only project 10000001 accounts whose number is not '0' and that have no row in
        ' tabellacontiutiliTransfershq, sorted by name. The display column is nomeconto and the
        ' key column is idconto.
        sql = "SELECT IdConto, NomeConto, contoreport FROM conti  where idprogetto = 10000001 and not number = '0' "
        sql = sql & vbCrLf & " and not exists (select T.idconto from tabellacontiutiliTransfershq T where T.idconto=conti.idconto)"
        sql = sql & vbCrLf & " order by nomeconto"
        CaricaCB(DataCombo1, sql, "nomeconto", "idconto")
        On Error Resume Next
        Ridimensiona()
    End Sub
    ''' <summary>
    ''' Rebuilds the grid from TabellaContiUtiliFlag joined to conti and ordered by contoreport,
    ''' then by name. Accounts without a matching conti row drop out of the join.
    ''' </summary>
    Private Sub Ridimensiona()
        On Error Resume Next
        TblInput = "SELECT "
        TblInput = TblInput & " TabellaContiUtiliFlag.ID,"
        TblInput = TblInput & " conti.NomeConto, "
        TblInput = TblInput & " conti.contoreport, "
        TblInput = TblInput & " TabellaContiUtiliFlag.IdConto as idconto"
        TblInput = TblInput & " FROM "
        TblInput = TblInput & " TabellaContiUtiliFlag inner JOIN  "
        TblInput = TblInput & " conti ON TabellaContiUtiliFlag.IdConto = conti.IdConto"
        TblInput = TblInput & " order by"
        TblInput = TblInput & " conti.contoreport, "
        TblInput = TblInput & " conti.NomeConto "
        Apri_Cs()
        Elenco = New DataTable
        Command = cs.CreateCommand
        Command.CommandText = TblInput 'imposto il contenuto della variabile sql come comando SQL da eseguire
        ' Keeps the query text that was run in StringaExportDataGrid2.
        StringaExportDataGrid2 = Command.CommandText
        Elenco.Clear() 'cancella quello che c'è nel datatable
        Elenco.Load(Command.ExecuteReader())
        ' With On Error Resume Next in effect, a failed query shows up only here, as a message,
        ' and the grid is bound to whatever Elenco holds.
        If Err.Number <> 0 Then
            MsgBox(Err.Description, MsgBoxStyle.Exclamation)
            Err.Clear()
        End If
        Command.Dispose()
        DataGrid2.InitializeLifetimeService()
        Dim BindingData2 As New BindingSource(Elenco, Nothing)
        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = BindingData2
        If Not DataGrid2.DataSource Is Nothing Then
            Dim objEnumColumns As IEnumerator = DataGrid2.Columns.GetEnumerator
            Do While objEnumColumns.MoveNext
                Dim dtc As DataGridViewColumn = CType(objEnumColumns.Current, DataGridViewColumn)
                ' Each header is wrapped in an auto-filter header cell after binding, because the
                ' columns exist only once DataSource is set.
                dtc.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(dtc.HeaderCell)
                dtc.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2, GraphicsUnit.Pixel)
            Loop
            If TypeOf objEnumColumns Is IDisposable Then
                TryCast(objEnumColumns, IDisposable).Dispose()
            End If
        End If
        DataGrid2.RowTemplate.Height = 19
        Cs_close(cs, Command)
        DataGrid2.ReadOnly = True
        ' Hides ID and idconto by position, which relies on the SELECT column order: ID,
        ' NomeConto, contoreport, idconto. Visualizza still reads both hidden columns by name.
        DataGrid2.Columns(0).Visible = False
        DataGrid2.Columns(1).Width = 520
        DataGrid2.Columns(2).Width = 100
        DataGrid2.Columns(3).Visible = False
    End Sub
    Private Sub Azzera()
        C_Autonumber = CDbl(0)
        C_Conto = CDbl(0)
        DataCombo1.Text = ""
        On Error Resume Next
        Ridimensiona()
    End Sub
    Private Sub Visualizza()
        If IsNt(DataGrid2.Rows.Count) Then Exit Sub
        ' Records the row index before reading the cells, so later reloads can return to this
        ' position.
        Absolute_Position = DataGrid2.CurrentRow.Index
        Dim row As DataGridViewRow = Me.DataGrid2.Rows(Me.DataGrid2.CurrentRow.Index)

        On Error Resume Next
        ' Unreadable cells are skipped by the error handler, so a field can keep its previous
        ' value.
        C_Autonumber = row.Cells("id").Value
        C_Conto = row.Cells("idconto").Value
        If IsNt(row.Cells("nomeconto").Value) = False Then DataCombo1.Text = row.Cells("nomeconto").Value
        row = Nothing
        If Not IsNt(Absolute_Position) Then
            On Error Resume Next
            DataGrid2.FirstDisplayedScrollingRowIndex = Absolute_Position
            DataGrid2.Rows(DataGrid2.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid2.Rows(Absolute_Position).Selected = True
        End If

    End Sub

    Private Sub Elenco_FlagConti_FormClosed(ByVal eventSender As Object, ByVal eventArgs As FormClosedEventArgs) Handles MyBase.FormClosed
        On Error Resume Next
        Back_Form()
    End Sub

    Private Sub DataGrid2_KeyUp(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles DataGrid2.KeyUp
        On Error Resume Next
        If DataGrid2 Is Nothing Then Exit Sub
        Dim KeyCode As Integer = eventArgs.KeyCode
        ' Shift holds the modifier bits of KeyData, shifted down by 16 bits.
        Dim Shift As Integer = eventArgs.KeyData \ &H10000

        ' The height applies to the rows shown and to rows the grid creates afterwards.
        If KeyCode = System.Windows.Forms.Keys.F12 Then
            DataGrid2.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGrid2.Rows
                r.Height = 19
            Next
        Else
        End If
    End Sub

    Private Sub TraduciFormElenco_FlagConti()
        On Error Resume Next
        ' Any language code other than EN, ES, PO or FR shows the Italian text.
        Select Case Id_LinguaClient
            Case "EN"
                Label1.Text = "Account"
                Label21.Text = "Manage accounts flag"
            Case "ES"
                Label1.Text = "Cuenta"
                Label21.Text = "Administrar cuentas de Check"
            Case "PO"
                Label1.Text = "Conta"
                Label21.Text = "Gerenciamento de contas de Check"
            Case "FR"
                Label1.Text = "Compte"
                Label21.Text = "Gestion des comptes Check"
            Case Else
                Label1.Text = "Conto"
                Label21.Text = "Gestione conti flag"
        End Select
    End Sub

End Class
