' Shows the dizionario table in an editable DataGrid1 and writes each edited row back to the
' database. The grid is filled once through SqlClient on cs. Edits are saved through the ADODB
' recordset rrcd1 on cn. The cell handlers share three fields: CellEnter, CellClick and
' CellBeginEdit record the current row index, the first visible row and the row's IdAutoNumber.
' CellEndEdit and CellLeave then use that id to find and update the database row, and reset N_Riga
' to 0 afterwards.
Imports System.Data.SqlClient
Imports ADODB


Partial Friend Class TraduciTabelle
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' IdAutoNumber of the row being edited. It is set by the cell handlers and reset to 0 after
    ''' each write-back.
    ''' </summary>
    Dim N_Riga As Integer
    Dim Command01 As New SqlCommand
    ''' <summary>
    ''' PosDgv1 is the current row index and PosStart1 is the first visible row. Ridimensiona uses
    ''' them to restore scroll position and selection.
    ''' </summary>
    Dim PosDgv1, PosStart1 As Integer
    Dim StringaExportDataGrid1 As String
    ''' <summary>
    ''' Table behind the grid's BindingSource, so grid edits change its rows in memory only.
    ''' Database persistence happens in the ADODB handlers.
    ''' </summary>
    Dim elenco As New DataTable

    ''' <summary>
    ''' Closing the form raises FormClosed, which resets the cursor and calls Back_Form.
    ''' </summary>
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

        Me.Close()

    End Sub

    'Ridimensioni()era il Nome della Sub 
    'Ora, nella versione VB.NET, il riferimento con cui identificare le Sub
    'è il Metodo Ridimensiona ( ).
    Private Sub Ridimensiona()

        'Carica la DataGrid 
        On Error Resume Next

        ' The column order here fixes the indexes used below: 0 is IdAutoNumber (hidden), 1 is
        ' Italiano, and 6 and 7 are NomeTabella and BudgetItem (read-only).
        sql = "select IdAutoNumber ,"
        sql = sql + vbCrLf + " Italiano,"
        sql = sql + vbCrLf + " Inglese,"
        sql = sql + vbCrLf + " Francese,"
        sql = sql + vbCrLf + " Spagnolo,"
        sql = sql + vbCrLf + " Portoghese,"
        sql = sql + vbCrLf + " NomeTabella,"
        sql = sql + vbCrLf + " BudgetItem from dizionario "
        sql = sql + vbCrLf + "  Order by Italiano, BudgetItem"

        SalvaInTxtComando(sql)

        ' Opens cs for the query below; Cs_close releases it once the rows are loaded.
        Apri_Cs()

        ' A new table on each load, so rows from an earlier load cannot remain bound to the grid.
        elenco = New DataTable

        Command01 = cs.CreateCommand
        Command01.CommandText = sql

        StringaExportDataGrid1 = Command01.CommandText

        elenco.Clear()

        elenco.Load(Command01.ExecuteReader())
        Command01.Dispose()

        DataGrid1.InitializeLifetimeService()

        Dim bs As New BindingSource(elenco, Nothing)

        DataGrid1.ReadOnly = False

        ' The grid generates its columns when DataSource is set, so the header cells can only be
        ' replaced after this line.
        DataGrid1.DataSource = bs

        If DataGrid1.DataSource IsNot Nothing Then
            For Each column As DataGridViewColumn In DataGrid1.Columns
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
            Next
        End If

        DataGrid1.AutoResizeColumns()
        DataGrid1.RowTemplate.Height = 19

        Cs_close(cs, Command01)

        ' The id column is hidden but keeps its values, which the cell handlers read by the name
        ' "IdAutoNumber".
        DataGrid1.Columns(0).Visible = False
        DataGrid1.Columns(1).Width = 250

        For i = 6 To 7
            DataGrid1.Columns(i).ReadOnly = True
        Next

        ' If the grid has no rows, Rows(0) raises an error, and that error is skipped here.
        On Error Resume Next
        DataGrid1.Rows(0).Selected = False


        ' PosDgv1 is an Integer and never Nothing, so this block always runs. On a first load both
        ' positions are 0, so the grid scrolls to the top and selects row 0. Example: PosStart1 =
        ' 30 and PosDgv1 = 40 scroll to row 30 and select row 40.
        If Information.IsNothing(PosDgv1) = False Then

            DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
            DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
            DataGrid1.Rows(0).Selected = False
            DataGrid1.Rows(PosDgv1).Selected = True

        End If

    End Sub

    ''' <summary>
    ''' Keeps the grid 50 pixels smaller than the form in each direction. Example: an 800×600 form
    ''' gives a 750×550 grid.
    ''' </summary>
    Private Sub TraduciBItems_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Resize
        On Error Resume Next

        DataGrid1.Height = Me.Height - 50
        DataGrid1.Width = Me.Width - 50

    End Sub

    Private Sub TraduciBItems_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        Cursor.Current = Cursors.Default
        Back_Form()
    End Sub


    Private Sub TraduciBItems_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        On Error Resume Next

        Ridimensiona()

    End Sub

    ''' <summary>
    ''' Captures the row before editing starts, so CellEndEdit knows which dizionario record to
    ''' update.
    ''' </summary>
    Private Sub DataGrid1_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles DataGrid1.CellBeginEdit


        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex

        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index

        N_Riga = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutoNumber").Value

    End Sub

    Private Sub DataGrid1_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGrid1.CellClick
        ' Rows.Count is an Integer and never Nothing, so this test does not exit.
        If Information.IsNothing(DataGrid1.Rows.Count) = True Then Exit Sub

        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex

        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index

        N_Riga = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutoNumber").Value


    End Sub

    ''' <summary>
    ''' N_Riga is an Integer, so this check always passes. If no dizionario row has that id, the EOF
    ''' test skips the write. The record is opened keyset with pessimistic locking. Only the five
    ''' language columns are copied from grid row PosDgv1, and only when a cell's value is not
    ''' Nothing. NomeTabella and BudgetItem are never written back, matching their read-only grid
    ''' columns.
    ''' </summary>
    Private Sub DataGrid1_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DataGrid1.CellEndEdit

        If Information.IsNothing(N_Riga) = False Then

            With rrcd1

                .Open("select * from dizionario Where IdAutoNumber = " & N_Riga, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                If .EOF = False Then

                    If Information.IsNothing(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("Italiano").Value) = False Then .Fields("Italiano").Value = DataGrid1.Rows(PosDgv1).Cells("Italiano").Value
                    If Information.IsNothing(DataGrid1.Rows(PosDgv1).Cells("Inglese").Value) = False Then .Fields("Inglese").Value = DataGrid1.Rows(PosDgv1).Cells("Inglese").Value
                    If Information.IsNothing(DataGrid1.Rows(PosDgv1).Cells("Francese").Value) = False Then .Fields("Francese").Value = DataGrid1.Rows(PosDgv1).Cells("Francese").Value
                    If Information.IsNothing(DataGrid1.Rows(PosDgv1).Cells("Spagnolo").Value) = False Then .Fields("Spagnolo").Value = DataGrid1.Rows(PosDgv1).Cells("Spagnolo").Value
                    If Information.IsNothing(DataGrid1.Rows(PosDgv1).Cells("Portoghese").Value) = False Then .Fields("Portoghese").Value = DataGrid1.Rows(PosDgv1).Cells("Portoghese").Value

                    .Update()

                End If

                .Close()

            End With

        End If

        ' Clears the id after the write.
        N_Riga = 0


    End Sub

    Private Sub DataGrid1_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles DataGrid1.CellEnter
        If Information.IsNothing(DataGrid1.Rows.Count) = True Then Exit Sub

        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex

        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index

        N_Riga = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutoNumber").Value

    End Sub

    ''' <summary>
    ''' Runs the same write-back as CellEndEdit for the recorded row. It then records the position
    ''' and id again from CurrentRow, so N_Riga holds a row id again for the next save.
    ''' </summary>
    Private Sub DataGrid1_CellLeave(sender As Object, e As DataGridViewCellEventArgs) Handles DataGrid1.CellLeave

        If Information.IsNothing(N_Riga) = False Then

            With rrcd1

                .Open("select * from dizionario Where IdAutoNumber = " & N_Riga, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                If .EOF = False Then

                    If Information.IsNothing(DataGrid1.Rows(PosDgv1).Cells("Italiano").Value) = False Then .Fields("Italiano").Value = DataGrid1.Rows(PosDgv1).Cells("Italiano").Value
                    If Information.IsNothing(DataGrid1.Rows(PosDgv1).Cells("Inglese").Value) = False Then .Fields("Inglese").Value = DataGrid1.Rows(PosDgv1).Cells("Inglese").Value
                    If Information.IsNothing(DataGrid1.Rows(PosDgv1).Cells("Francese").Value) = False Then .Fields("Francese").Value = DataGrid1.Rows(PosDgv1).Cells("Francese").Value
                    If Information.IsNothing(DataGrid1.Rows(PosDgv1).Cells("Spagnolo").Value) = False Then .Fields("Spagnolo").Value = DataGrid1.Rows(PosDgv1).Cells("Spagnolo").Value
                    If Information.IsNothing(DataGrid1.Rows(PosDgv1).Cells("Portoghese").Value) = False Then .Fields("Portoghese").Value = DataGrid1.Rows(PosDgv1).Cells("Portoghese").Value

                    .Update()

                End If

                .Close()

            End With

        End If

        N_Riga = 0


        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex

        PosDgv1 = 0
        PosDgv1 = DataGrid1.CurrentRow.Index

        N_Riga = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("IdAutoNumber").Value

    End Sub
End Class
