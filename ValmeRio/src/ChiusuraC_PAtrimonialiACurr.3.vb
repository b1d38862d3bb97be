' Loads the rows of the working table named by NomeTabellaGv into the editable DataGridGV grid.
' The rows are joined to account, contact, group, currency, site and project tables, and the
' columns are then laid out by position. The cell and key handlers save the scroll position in
' PosStart1GV, the current row in PosDgv1GV and the row's IdTransazione. Each tick, edit or bulk
' flag is written straight to the table, and RidimensionaGV then reloads the grid and restores
' that position. Flag changes also call CalcolaTotaliGV to recompute the totals.
' Prepara_inserimentoGV empties the table and resets the input fields.
Imports System.Data.SqlClient

Partial Friend Class ChiusuraC_PAtrimonialiACurr
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One shared font, created once for the class, that RidimensionaGV assigns to every column's
    ''' default cell style on each reload.
    ''' </summary>
    Private Shared ReadOnly FontGV As New Font("Microsoft Sans Serif", 12.2, GraphicsUnit.Pixel)

    ''' <summary>
    ''' Rebuilds the grid from scratch: query, fill a DataTable, bind it through a new
    ''' BindingSource, add filter headers, then size, format and hide columns by index. The indices
    ''' follow the select list: 0 IdTransazione, 5 Spunta, 7–10 Importo/Euro amounts, 11–12
    ''' DValuta/AValuta, 13–14 SaldoDare/SaldoAvere, 15 TassoReport, 16–23 ids, then Comp, Field and
    ''' badge. Reordering the select list breaks every index below. With Resume Next in force, a
    ''' failing statement is skipped and the next one runs.
    ''' </summary>
    Private Sub RidimensionaGV()
        On Error Resume Next
        sql = "select IdTransazione,"
        sql += vbCrLf + "  gruppicoge.budgetitem ,"
        sql += vbCrLf + "  conti.nomeconto ,"
        sql += vbCrLf + "  contatti.NomeSocietà ,"
        sql += vbCrLf + "  TitoloBreve ,"
        sql += vbCrLf + " Cast (( " & NomeTabellaGv & ".Spunta) as Bit) As Spunta ,"
        sql += vbCrLf + "  valute.descrizione ,"
        sql += vbCrLf + "  ImportoDepositi  ,"
        sql += vbCrLf + "  ImportoPrelievi  ,"
        sql += vbCrLf + "  EuroDepositi ,"
        sql += vbCrLf + "  EuroPrelievi , "
        sql += vbCrLf + "  DValuta ,"
        sql += vbCrLf + "  AValuta , "
        sql += vbCrLf + "  SaldoDare,"
        sql += vbCrLf + "  SaldoAvere,"
        sql += vbCrLf + "  TassoReport,  "
        sql += vbCrLf + NomeTabellaGv & ".IdProgetto  ,"
        sql += vbCrLf + NomeTabellaGv & ".idgruppo ,"
        sql += vbCrLf + NomeTabellaGv & ".IDConto,"
        sql += vbCrLf + NomeTabellaGv & ".IDContatto ,"
        sql += vbCrLf + NomeTabellaGv & ".IdValuta,"
        sql += vbCrLf + NomeTabellaGv & ".idprogettorendiconto ,"
        sql += vbCrLf + NomeTabellaGv & ".IdSedeCompetenza,"
        sql += vbCrLf + NomeTabellaGv & ".IdSedeAmm,"
        sql += vbCrLf + " E.città as Comp,"
        sql += vbCrLf + " EE.città as Field,"
        sql += vbCrLf + NomeTabellaGv & ".badge"
        sql += vbCrLf + " from "
        sql += vbCrLf + NomeTabellaGv
        ' The inner joins drop any row whose account, group, currency, either site or project has
        ' no match. Contacts use a left join, so a row without a contact stays, with an empty
        ' NomeSocietà. Progetti is joined but none of its columns is selected, so it only filters
        ' rows.
        sql += vbCrLf + "  inner join conti on "
        sql += vbCrLf + NomeTabellaGv & ".idconto = conti.idconto"
        sql += vbCrLf + "  left join contatti on "
        sql += vbCrLf + NomeTabellaGv & ".idcontatto = contatti.idcontatto"
        sql += vbCrLf + "  inner join gruppicoge on "
        sql += vbCrLf + NomeTabellaGv & ".idgruppo = gruppicoge.idgruppo"
        sql += vbCrLf + "  inner join valute on "
        sql += vbCrLf + NomeTabellaGv & ".idValuta = valute.id"
        sql += vbCrLf + "  inner join Elencosedi E on "
        sql += vbCrLf + NomeTabellaGv & ".idsedecompetenza = E.idsede"
        sql += vbCrLf + "  inner join Elencosedi EE on "
        sql += vbCrLf + NomeTabellaGv & ".idsedeAmm = EE.idsede"
        sql += vbCrLf + "  inner join Progetti PR on "
        sql += vbCrLf + NomeTabellaGv & ".idprogettorendiconto = PR.id"
        sql += vbCrLf + " order by "
        sql += vbCrLf + "  gruppicoge.budgetitem ,"
        sql += vbCrLf + "  conti.nomeconto ,"
        sql += vbCrLf + "  contatti.NomeSocietà , "
        sql += vbCrLf + "  TitoloBreve"

        Apri_Cs()

        Dim Du As New DataTable

        Command01GV = cs.CreateCommand
        Command01GV.CommandText = sql

        ' Keeps the exact query text of the last reload in a form-level variable.
        StringaExportDataGridGV = Command01GV.CommandText
        Du.Clear()
        ' Load consumes the whole reader into the table before the command is disposed.
        Du.Load(Command01GV.ExecuteReader)
        Command01GV.Dispose()

        DataGridGV.InitializeLifetimeService()

        Dim TU As New BindingSource
        TU.DataSource = Du

        DataGridGV.ReadOnly = False
        DataGridGV.DataSource = TU

        If DataGridGV.DataSource IsNot Nothing Then
            For Each column As DataGridViewColumn In DataGridGV.Columns
                ' Each header cell is replaced by a filter header cell built from the original
                ' one.
                column.HeaderCell =
            New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = FontGV
            Next
        End If

        DataGridGV.RowTemplate.Height = 18

        Cs_close(cs, Command01GV)

        DataGridGV.ReadOnly = False

        ' Resume Next is set again because the column lookups below use fixed indices.
        On Error Resume Next
        i = 6
        Do Until i > 9
            DataGridGV.Columns.Item(i).ReadOnly = False
            i += 1
        Loop

        ' IdTransazione is hidden, but the event handlers still read it by name as the row key.
        DataGridGV.Columns.Item(0).Visible = False
        DataGridGV.Columns.Item(1).Width = 90
        DataGridGV.Columns.Item(2).Width = 200
        DataGridGV.Columns.Item(3).Width = 200
        DataGridGV.Columns.Item(5).Width = 70


        DataGridGV.Columns.Item(7).Width = 100
        DataGridGV.Columns.Item(8).Width = 100
        DataGridGV.Columns.Item(9).Width = 100
        DataGridGV.Columns.Item(10).Width = 100



        ' The last two columns (Field and badge, with 27 columns) are set to 50 here, and the loop
        ' at the second-last column block later resets them to 120.
        DataGridGV.Columns.Item(DataGridGV.Columns.Count - 2).Width = 50
        DataGridGV.Columns.Item(DataGridGV.Columns.Count - 1).Width = 50


        ' Columns 7–10 are ImportoDepositi, ImportoPrelievi, EuroDepositi and EuroPrelievi, so
        ' these headers relabel the amount columns.
        DataGridGV.Columns.Item(7).HeaderText = "Saldo D Val"
        DataGridGV.Columns.Item(8).HeaderText = "Saldo A Val"
        DataGridGV.Columns.Item(9).HeaderText = "Saldo D €"
        DataGridGV.Columns.Item(10).HeaderText = "Saldo A €"

        ' Columns 13 and 14 are SaldoDare and SaldoAvere, the two balance columns CellEndEdit
        ' writes back.
        DataGridGV.Columns.Item(13).HeaderText = "G/Conto Dare"
        DataGridGV.Columns.Item(14).HeaderText = "G/Conto Avere"

        ' With 27 columns this hides indices 16 to 23, the id columns. Comp, Field and badge stay
        ' visible.
        For i = 16 To DataGridGV.Columns.Count - 4
            DataGridGV.Columns.Item(i).Visible = False
        Next

        For i = DataGridGV.Columns.Count - 2 To DataGridGV.Columns.Count - 1
            DataGridGV.Columns.Item(i).Width = 120
        Next

        For i = 7 To 10
            DataGridGV.Columns.Item(i).DefaultCellStyle.Format = "#,##0.00"
            DataGridGV.Columns.Item(i).Width = 100
            DataGridGV.Columns.Item(i).DefaultCellStyle.Alignment =
    DataGridViewContentAlignment.MiddleRight
        Next

        For i = 13 To 14
            DataGridGV.Columns.Item(i).DefaultCellStyle.Format = "#,##0.00"
            DataGridGV.Columns.Item(i).Width = 100
            DataGridGV.Columns.Item(i).DefaultCellStyle.Alignment =
DataGridViewContentAlignment.MiddleRight
        Next
        ' DValuta and AValuta are formatted, but they are hidden.
        For i = 11 To 12
            DataGridGV.Columns.Item(i).DefaultCellStyle.Format = "#,##0.00"
            DataGridGV.Columns.Item(i).Visible = False

            DataGridGV.Columns.Item(i).DefaultCellStyle.Alignment =
DataGridViewContentAlignment.MiddleRight
        Next

        ' TassoReport is shown with six decimals, matching the scale of the rate value.
        For i = 15 To 15
            DataGridGV.Columns.Item(i).DefaultCellStyle.Format = "#,##0.000000"
            DataGridGV.Columns.Item(i).DefaultCellStyle.Alignment =
DataGridViewContentAlignment.MiddleRight
        Next

        On Error Resume Next
        ' Restores the view saved by the handlers. PosStart1GV becomes the first displayed row,
        ' and the row at PosDgv1GV is selected instead of the default first row.
        DataGridGV.Rows.Item(0).Selected = False
        If IsNt(PosDgv1GV) = False Then
            DataGridGV.FirstDisplayedScrollingRowIndex = PosStart1GV
            DataGridGV.Rows.Item(DataGridGV.FirstDisplayedScrollingRowIndex).Selected = False

            DataGridGV.Rows.Item(0).Selected = False
            DataGridGV.Rows.Item(PosDgv1GV).Selected = True
        End If

    End Sub

    ''' <summary>
    ''' Does nothing while Errore is set. Otherwise it clears the project, date and row state and
    ''' empties the working table; the grid itself is not reloaded here.
    ''' </summary>
    Private Sub Prepara_inserimentoGV()

        If Errore = True Then
            Exit Sub
        End If

        C_Progetto = 0
        DataFine.Text = ""
        DataTransazione.Text = ""
        DcProgettoL.Text = "Seleziona"
        N_RigaGV = 0

        ' The delete has no condition, so every row of the working table is removed.
        EseguiSqlComm("delete from " & NomeTabellaGv)
        On Error Resume Next
        DcProgettoL.Focus()

    End Sub

    ''' <summary>
    ''' Clearing the saved row index on a header click stops the next reload from reselecting a row
    ''' whose position may no longer match.
    ''' </summary>
    Private Sub DataGridGV_ColumnHeaderMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) _
        Handles DataGridGV.ColumnHeaderMouseClick

        PosDgv1GV = 0


    End Sub

    ''' <summary>
    ''' Acts only on the Spunta column. The new flag value from ControllaCheckCell is stored for the
    ''' clicked row, and then the grid is reloaded and the totals recomputed.
    ''' </summary>
    Private Sub DataGridGV_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) _
        Handles DataGridGV.CellMouseClick

        On Error Resume Next
        If IsNt(C_Conto) = True Then Exit Sub
        If DataGridGV Is Nothing Then Exit Sub
        If IsNt(DataGridGV.Rows.Count) = True Then Exit Sub
        If e.RowIndex < 0 Then Exit Sub

        Dim colName As String = DataGridGV.Columns(e.ColumnIndex).Name
        Select Case LCase(colName)
            Case "spunta"
                Dim M As Integer
                M = ControllaCheckCell(DataGridGV, e.ColumnIndex)

                ' The position is saved before the update because RidimensionaGV rebinds the grid
                ' and uses these values to restore scroll and selection.
                PosStart1GV = DataGridGV.FirstDisplayedScrollingRowIndex
                PosDgv1GV = DataGridGV.CurrentRow.Index
                N_RigaGV = DataGridGV.Rows(DataGridGV.CurrentRow.Index).Cells("IdTransazione").Value

                ' The row is identified by its IdTransazione, not by its grid position, so sorting
                ' or filtering the grid does not change which record is updated.
                sql = "update " & NomeTabellaGv & " set spunta = " & M
                sql += vbCrLf + "  where IdTransazione = " & N_RigaGV

                EseguiSqlComm(sql)
                RidimensionaGV()
                CalcolaTotaliGV()

        End Select

    End Sub

    ''' <summary>
    ''' Runs before a cell is edited. It records the scroll position, the current row and its
    ''' IdTransazione in C_Riga, which CellEndEdit uses in its WHERE clause, and keeps the old cell
    ''' value in SalvaValore.
    ''' </summary>
    Private Sub DataGridGV_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) _
        Handles DataGridGV.CellBeginEdit

        PosStart1GV = DataGridGV.FirstDisplayedScrollingRowIndex
        PosDgv1GV = 0

        PosDgv1GV = DataGridGV.CurrentRow.Index
        C_Riga = DataGridGV.Rows(DataGridGV.CurrentRow.Index).Cells("IdTransazione").Value

        Dim colName As String = DataGridGV.Columns(e.ColumnIndex).Name
        On Error Resume Next
        SalvaValore = DataGridGV.Rows(PosDgv1GV).Cells(colName).Value

    End Sub

    ''' <summary>
    ''' Persists an edit to SaldoDare, SaldoAvere or TassoReport through a keyset recordset with a
    ''' pessimistic lock on the row whose IdTransazione equals C_Riga. Edits in other columns are
    ''' not written, and the reload at the end shows the stored value again.
    ''' </summary>
    Private Sub DataGridGV_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) _
        Handles DataGridGV.CellEndEdit

        If DataGridGV Is Nothing Then Exit Sub
        If IsNt(DataGridGV.Rows.Count) = True Then Exit Sub

        PosStart1GV = DataGridGV.FirstDisplayedScrollingRowIndex

        PosDgv1GV = DataGridGV.CurrentRow.Index
        If IsNt(DataGridGV.Rows(PosDgv1GV).Cells("IdTransazione").Value) = True Then Exit Sub

        Dim colName As String = DataGridGV.Columns(e.ColumnIndex).Name
        On Error Resume Next
        Dim M As String = DataGridGV.Rows(PosDgv1GV).Cells(colName).Value

        On Error GoTo errore
        ' Turns dots into commas before converting. Under a culture whose decimal separator is a
        ' comma, "12.50" becomes "12,50", parses to 12.5 and is stored back in M as "12,5".
        If IsNumeric(M) = True Then
            M = Replace(M, ".", ",")
            Dim U As Double = M
            M = U
        End If

        sql += vbCrLf + " ,  [SaldoDare] [Decimal] (18,2)  NULL "
        sql += vbCrLf + " ,  [SaldoAvere] [Decimal] (18,2)  NULL "
        sql += vbCrLf + " ,  [TassoReport] [Decimal] (18,6)  NULL "

        ' Like with no wildcard characters matches only the exact column name, so each branch
        ' handles one column.
        If colName Like "SaldoDare" Then

            ' An empty cell stores DBNull instead of zero.
            Dim Dato As Object = DBNull.Value

            If M <> "" Then Dato = CDbl(M)

            Dim rs As ADODB.Recordset

            ' The recordset opened here is the shared rrcd1, so the error path can cancel and
            ' close it.
            rs = rrcd1

            sql = "Select  " & colName & " from " & NomeTabellaGv & ""
            sql = sql & vbCrLf + " where  IdTransazione=" & C_Riga
            rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' Field 0 is the edited column, because the query selects only that column.
            rs(0).Value = Dato
            rs.Update()
            rs.Close()
            rs = Nothing

        ElseIf colName Like "SaldoAvere" Then

            Dim Dato As Object = DBNull.Value

            If M <> "" Then Dato = CDbl(M)

            Dim rs As ADODB.Recordset

            rs = rrcd1

            sql = "Select  " & colName & " from " & NomeTabellaGv & ""
            sql = sql & vbCrLf + " where  IdTransazione=" & C_Riga
            rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            rs(0).Value = Dato
            rs.Update()
            rs.Close()
            rs = Nothing

        ElseIf colName Like "TassoReport" Then

            Dim Dato As Object = DBNull.Value

            If M <> "" Then Dato = CDbl(M)

            Dim rs As ADODB.Recordset

            rs = rrcd1

            sql = "Select  " & colName & " from " & NomeTabellaGv & ""
            sql = sql & vbCrLf + " where  IdTransazione=" & C_Riga
            rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            rs(0).Value = Dato
            rs.Update()
            rs.Close()
            rs = Nothing

        End If

        ' The reload replaces the grid rows, so the position is read again afterwards from the
        ' rebuilt grid.
        RidimensionaGV()

        PosStart1GV = DataGridGV.FirstDisplayedScrollingRowIndex
        PosDgv1GV = 0
        PosDgv1GV = DataGridGV.CurrentRow.Index


        Exit Sub

' On a conversion or recordset error, the message is shown and the error state is cleared. The
' pending update is cancelled and the shared recordset closed, and the reload makes the grid show
' the stored values.
errore:

        MsgBox(Err.Description, vbExclamation)
        On Error GoTo -1
        On Error Resume Next
        rrcd1.CancelUpdate()
        rrcd1.Close()
        RidimensionaGV()
    End Sub

    ''' <summary>
    ''' Saves the position and the row key each time a cell gains focus, and keeps its value in
    ''' SalvaValore, with DBNull stored as an empty string.
    ''' </summary>
    Private Sub DataGridGV_CellEnter(sender As Object, e As DataGridViewCellEventArgs) _
        Handles DataGridGV.CellEnter

        If IsNt(DataGridGV.Rows.Count) = True Then Exit Sub

        PosStart1GV = DataGridGV.FirstDisplayedScrollingRowIndex
        PosDgv1GV = 0

        PosDgv1GV = DataGridGV.CurrentRow.Index
        C_Riga = DataGridGV.Rows(DataGridGV.CurrentRow.Index).Cells("IdTransazione").Value

        Dim colName As String = DataGridGV.Columns(e.ColumnIndex).Name
        SalvaValore = ""
        If IsDBNull(DataGridGV.Rows(PosDgv1GV).Cells(colName).Value) = False Then
            SalvaValore = DataGridGV.Rows(PosDgv1GV).Cells(colName).Value
        End If
    End Sub

    ''' <summary>
    ''' F12 sets every row's height to 19. Ctrl+[ or F3 shows the key help. Ctrl+X and Ctrl+Z, after
    ''' confirmation, clear or set Spunta on every grid row, one UPDATE per row, and then reload the
    ''' grid and recompute the totals.
    ''' </summary>
    Private Sub DataGridGV_KeyUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) _
        Handles DataGridGV.KeyUp

        On Error Resume Next


        If DataGridGV Is Nothing Then Exit Sub

        PosStart1GV = DataGridGV.FirstDisplayedScrollingRowIndex
        PosDgv1GV = DataGridGV.CurrentRow.Index

        If eventArgs.KeyCode = Windows.Forms.Keys.F12 Then
            DataGridGV.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGridGV.Rows
                r.Height = 19
            Next

        Else

            On Error Resume Next
            If IsNt(DataGridGV.Rows.Count) = True Then Exit Sub

            PosStart1GV = DataGridGV.FirstDisplayedScrollingRowIndex
            PosDgv1GV = 0
            PosDgv1GV = DataGridGV.CurrentRow.Index

            ' And binds tighter than Or, so F3 shows the help with or without Ctrl, while the
            ' bracket key needs Ctrl.
            If eventArgs.Control And eventArgs.KeyCode = Windows.Forms.Keys.OemOpenBrackets _
            Or eventArgs.KeyCode = Windows.Forms.Keys.F3 Then
                MsgBox(S_InfoCtrlZ_SelectAll + vbCrLf + S_InfoCtrlX_UnSelectAll())
            Else
                If eventArgs.Control And eventArgs.KeyCode = Windows.Forms.Keys.X Then
                    If MsgBox(S_Ask_UnFlagtAll, vbYesNo + vbQuestion) = vbNo Then Exit Sub
                    C_rig = 0
                    ' The loop covers every row currently in the grid and reads each row's
                    ' IdTransazione before it is reloaded.
                    Do Until C_rig = DataGridGV.Rows.Count

                        DataGridGV.Rows(C_rig).Selected = True
                        N_RigaGV = DataGridGV.Rows(C_rig).Cells("IdTransazione").Value

                        DataGridGV.Rows(C_rig).Selected = True

                        sql = "update " & NomeTabellaGv & " set spunta = 0 where IdTransazione = " & N_RigaGV
                        EseguiSqlComm(sql)
                        DataGridGV.Rows(C_rig).Selected = True

                        C_rig = C_rig + 1
                    Loop
                    RidimensionaGV()

                    ' The totals are shown as zero first, and then CalcolaTotaliGV recomputes them
                    ' from the reloaded rows.
                    TDareGV.Text = FormatNumber(0, 2)
                    TAvereGV.Text = FormatNumber(0, 2)
                    SaldoGV.Text = FormatNumber(0, 2)
                    BalanceGV.Text = FormatNumber(0, 2)

                    CalcolaTotaliGV()
                End If

                If eventArgs.Control And eventArgs.KeyCode = Windows.Forms.Keys.Z Then
                    If MsgBox(S_Ask_FlagAll, vbYesNo + vbQuestion) = vbNo Then Exit Sub
                    C_rig = 0
                    Do Until C_rig = DataGridGV.Rows.Count

                        DataGridGV.Rows(C_rig).Selected = True
                        N_RigaGV = DataGridGV.Rows(C_rig).Cells("IdTransazione").Value
                        sql = "update " & NomeTabellaGv & " set spunta = 1 where IdTransazione = " & N_RigaGV
                        EseguiSqlComm(sql)
                        DataGridGV.Rows(C_rig).Selected = True

                        C_rig = C_rig + 1
                    Loop
                    RidimensionaGV()


                    ' Same reset as after Ctrl+X, so the totals shown reflect the rows that are
                    ' now all flagged.
                    TDareGV.Text = FormatNumber(0, 2)
                    TAvereGV.Text = FormatNumber(0, 2)
                    SaldoGV.Text = FormatNumber(0, 2)
                    BalanceGV.Text = FormatNumber(0, 2)

                    CalcolaTotaliGV()

                End If
            End If

        End If

    End Sub


End Class
