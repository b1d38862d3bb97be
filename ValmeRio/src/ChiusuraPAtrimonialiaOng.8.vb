' Handles the transaction grid on this form. It converts amounts to euro, saves edited amounts,
' sets the spunta flag on one row or on every row of the table named by NomeTabellaCPO, and
' recomputes the totals. The handlers share form-level state: scroll start (PosStartCPO1), current
' row (PosDgvCPO1), transaction id (C_rigaCPO) and previous value (SalvaValoreCPO). For example,
' CellBeginEdit and CellEnter set C_rigaCPO, and CellEndEdit uses it to pick the row to write.
' After each database write RidimensionaCPO is called. Totals are SQL sums of Eurodepositi minus
' europrelievi.
Imports ADODB
Partial Friend Class ChiusuraPAtrimonialiaOng
    Inherits System.Windows.Forms.Form

    '-------------------------------------------------------------------------------
    '-------------------------------------------------------------------------------
    Private Sub DataGridCPO_CellContentDoubleClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridCPO.CellContentDoubleClick
        ' The column comes from the current cell but the row from e.RowIndex, and name checks use
        ' LCase so column-name case does not matter.
        Dim NomeCampoCell As String
        ' Any failing cell read or conversion is skipped silently, so a bad cell leaves the euro
        ' column unchanged instead of raising an error.
        On Error Resume Next
        NomeCampoCell = DataGridCPO.Columns(DataGridCPO.CurrentCell.ColumnIndex).Name
        If LCase(NomeCampoCell) = "eurodepositi" Then
            Dim ImportoDepo As Double
            Dim desc As String
            ImportoDepo = DataGridCPO.Rows(e.RowIndex).Cells("Importodepositi").Value
            desc = DataGridCPO.Rows(e.RowIndex).Cells("descrizione").Value
            ' Like "euro" has no wildcards, so only a descrizione that is exactly "euro" after
            ' LCase skips conversion. Any other description is passed to CambioUIC with the amount
            ' and the DataFine date.
            If Not (IsNt(ImportoDepo)) And Not (LCase(desc) Like "euro") Then
                ' The converted amount goes to the double-clicked row, e.RowIndex.
                DataGridCPO.Rows(e.RowIndex).Cells("Eurodepositi").Value = CambioUIC(desc, ImportoDepo, DataFine.Text)
            End If


        ElseIf LCase(NomeCampoCell) = "europrelievi" Then

            Dim ImportoPreli As Double
            Dim desc As String
            ImportoPreli = DataGridCPO.Rows(e.RowIndex).Cells("importoprelievi").Value
            desc = DataGridCPO.Rows(e.RowIndex).Cells("descrizione").Value
            ' Same rule as deposits, applied to the withdrawal amount and written to Europrelievi.
            If Not (IsNt(ImportoPreli)) And Not (LCase(desc) Like "euro") Then
                DataGridCPO.Rows(e.RowIndex).Cells("Europrelievi").Value = CambioUIC(desc, ImportoPreli, DataFine.Text)
            End If
        End If
    End Sub

    Private Sub DataGridCPO_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGridCPO.KeyUp

        On Error Resume Next
        If DataGridCPO Is Nothing Then Exit Sub


        ' The position is saved before the F12 check, so even the F12 path updates PosStartCPO1
        ' and PosDgvCPO1.
        PosStartCPO1 = DataGridCPO.FirstDisplayedScrollingRowIndex
        PosDgvCPO1 = DataGridCPO.CurrentRow.Index

        If eventArgs.KeyCode = Keys.F12 Then
            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            DataGridCPO.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGridCPO.Rows
                r.Height = 19
            Next
            Exit Sub
        End If

        '------------------------------------------
        ' TASTI FUNZIONE SU DATAGRID SPESE CAPITOLI
        '------------------------------------------
        On Error Resume Next
        If IsNt(DataGridCPO.Rows.Count) Then Exit Sub
        PosStartCPO1 = DataGridCPO.FirstDisplayedScrollingRowIndex
        PosDgvCPO1 = 0
        PosDgvCPO1 = DataGridCPO.CurrentRow.Index
        ' z, y and x keep the scroll start, current row and current column for handlers that
        ' restore the view later.
        z = PosStartCPO1
        y = DataGridCPO.CurrentCellAddress.Y
        x = DataGridCPO.CurrentCellAddress.X
        '---------------------------------------
        If Not eventArgs.Control And eventArgs.KeyCode = Keys.Enter Then
        End If
        '---------------------------------------
        'msgbox ctrltastoaccentato
        If (eventArgs.Control And eventArgs.KeyCode = 219) Or (eventArgs.KeyCode = Keys.F3) Then
            MsgBox(S_InfoCtrlZ_SelectAll() & vbCrLf & S_InfoCtrlX_UnSelectAll())
            Exit Sub
        End If
        '---------------------------------------
        'togli tutti i flag x tutte le righe
        If eventArgs.Control And eventArgs.KeyCode = Keys.X Then
            ' Answering No leaves the flags and totals untouched.
            If MsgBox(S_Ask_UnFlagtAll(), vbQuestion + vbYesNo) = vbNo Then Exit Sub

            C_rig = 0
            ' One UPDATE is run per grid row, keyed by idtransazione, so only rows shown in the
            ' grid are cleared. An empty grid runs zero iterations.
            Do Until C_rig = DataGridCPO.Rows.Count
                DataGridCPO.Rows(C_rig).Selected = True
                N_rigaCPO = DataGridCPO.Rows(C_rig).Cells("idtransazione").Value
                DataGridCPO.Rows(C_rig).Selected = True
                sql = "update " & NomeTabellaCPO & " set spunta = 0 where idtransazione = " & N_rigaCPO
                EseguiSqlComm(sql)
                DataGridCPO.Rows(C_rig).Selected = True

                C_rig = C_rig + 1
            Loop

            RidimensionaCPO()

            ' The totals are reset to 0.00 first, so a NULL sum (no flagged rows) leaves them at
            ' zero.
            TDareCPO.Text = FormatNumber(0, 2)
            TAvereCPO.Text = FormatNumber(0, 2)
            SaldoCPO.Text = FormatNumber(0, 2)

            BalanceCPO.Text = FormatNumber(0, 2)

            ' Selected totals count every row whose spunta is not 0, so -1 counts as flagged as
            ' well as 1. For example, dare 150 and avere 40 give SaldoCPO 110.00.
            rrcd1.Open("select sum(Eurodepositi) as dare, sum(europrelievi) as avere from " & NomeTabellaCPO & " where not spunta = 0", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not rrcd1.EOF Then
                If Not (IsNt(rrcd1.Fields("dare").Value)) Then TDareCPO.Text = FormatNumber(rrcd1.Fields("dare").Value, 2)
                If Not (IsNt(rrcd1.Fields("avere").Value)) Then TAvereCPO.Text = FormatNumber(rrcd1.Fields("avere").Value, 2)
                ' The formatted text is read back with CDbl, so the balance is computed from the
                ' values already rounded to two decimals.
                SaldoCPO.Text = FormatNumber((CDbl(TDareCPO.Text) + 0) - (CDbl(TAvereCPO.Text) + 0), 2)
            End If
            rrcd1.Close()
            ' BalanceCPO covers every row whatever its flag. It is first set to dare and then
            ' avere is subtracted, so a NULL dare with avere 30 gives -30.00.
            rrcd1.Open("select sum(Eurodepositi) as dare, sum(europrelievi) as avere from " & NomeTabellaCPO, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not rrcd1.EOF Then
                If Not (IsNt(rrcd1.Fields("dare").Value)) Then BalanceCPO.Text = FormatNumber(rrcd1.Fields("dare").Value, 2)
                If Not (IsNt(rrcd1.Fields("avere").Value)) Then BalanceCPO.Text = FormatNumber((CDbl(BalanceCPO.Text) + 0) - rrcd1.Fields("avere").Value, 2)
            End If
            rrcd1.Close()
        End If
        '---------------------------------------
        'metti tutti i flag x tutte le righe
        If eventArgs.Control And eventArgs.KeyCode = Keys.Z Then
            ' Mirrors Ctrl+X, but sets spunta to 1 on every grid row and then recomputes the same
            ' totals.
            If MsgBox(S_Ask_FlagAll(), vbQuestion + vbYesNo) = vbNo Then Exit Sub

            C_rig = 0
            Do Until C_rig = DataGridCPO.Rows.Count
                DataGridCPO.Rows(C_rig).Selected = True
                N_rigaCPO = DataGridCPO.Rows(C_rig).Cells("idtransazione").Value
                sql = "update " & NomeTabellaCPO & " set spunta = 1 where idtransazione = " & N_rigaCPO
                EseguiSqlComm(sql)
                DataGridCPO.Rows(C_rig).Selected = True

                C_rig = C_rig + 1
            Loop

            RidimensionaCPO()

            TDareCPO.Text = FormatNumber(0, 2)
            TAvereCPO.Text = FormatNumber(0, 2)
            SaldoCPO.Text = FormatNumber(0, 2)

            BalanceCPO.Text = FormatNumber(0, 2)

            rrcd1.Open("select sum(Eurodepositi) as dare, sum(europrelievi) as avere from " & NomeTabellaCPO & " where not spunta = 0", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not rrcd1.EOF Then
                If Not (IsNt(rrcd1.Fields("dare").Value)) Then TDareCPO.Text = FormatNumber(rrcd1.Fields("dare").Value, 2)
                If Not (IsNt(rrcd1.Fields("avere").Value)) Then TAvereCPO.Text = FormatNumber(rrcd1.Fields("avere").Value, 2)
                SaldoCPO.Text = FormatNumber((CDbl(TDareCPO.Text) + 0) - (CDbl(TAvereCPO.Text) + 0), 2)
            End If
            rrcd1.Close()
            rrcd1.Open("select sum(Eurodepositi) as dare, sum(europrelievi) as avere from " & NomeTabellaCPO, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not rrcd1.EOF Then
                If Not (IsNt(rrcd1.Fields("dare").Value)) Then BalanceCPO.Text = FormatNumber(rrcd1.Fields("dare").Value, 2)
                If Not (IsNt(rrcd1.Fields("avere").Value)) Then BalanceCPO.Text = FormatNumber((CDbl(BalanceCPO.Text) + 0) - rrcd1.Fields("avere").Value, 2)
            End If
            rrcd1.Close()
        End If
        '---------------------------------------
    End Sub

    Private Sub DataGridCPO_CellClick(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridCPO.CellClick
        If DataGridCPO Is Nothing Then Exit Sub

        ' The positions are captured before the update, because the reload in RidimensionaCPO can
        ' move the current row and the scroll.
        If IsNt(DataGridCPO.Rows.Count) Then Exit Sub
        PosStartCPO1 = DataGridCPO.FirstDisplayedScrollingRowIndex
        PosDgvCPO1 = 0
        PosDgvCPO1 = DataGridCPO.CurrentRow.Index
        z = PosStartCPO1
        y = DataGridCPO.CurrentCellAddress.Y
        x = DataGridCPO.CurrentCellAddress.X

        On Error Resume Next
        ' Column index -1 is the row header, which has no field to act on.
        If e.ColumnIndex = -1 Then Exit Sub
        Dim NomeCampoCell As String
        NomeCampoCell = DataGridCPO.Columns(e.ColumnIndex).Name
        If LCase(NomeCampoCell) = "spunta" Then
            Dim Contr1 As Integer
            ' The value from ControllaCheckCell is stored as the new flag without change, unlike
            ' CellMouseClick, which negates it. A mouse click on a spunta cell raises both events,
            ' and each handler writes spunta.
            Contr1 = ControllaCheckCell(DataGridCPO, e.ColumnIndex)
            N_rigaCPO = DataGridCPO.Rows(DataGridCPO.CurrentRow.Index).Cells("IdTransazione").Value

            sql = "update " & NomeTabellaCPO & " set spunta = " & Contr1
            sql = sql & vbCrLf & "  where IdTransazione = " & N_rigaCPO
            cn.Execute(sql)
            RidimensionaCPO()
            CalcolaTotaliCPO()
            On Error Resume Next
            DataGridCPO.Rows(0).Selected = False
            ' y and z were captured before the reload. The grid scrolls back to the old first row
            ' and reselects the row that was current, so a toggle does not lose the user's place.
            PosDgvCPO1 = y
            PosStartCPO1 = z
            If Not IsNt(PosDgvCPO1) Then
                DataGridCPO.FirstDisplayedScrollingRowIndex = PosStartCPO1
                DataGridCPO.Rows(DataGridCPO.FirstDisplayedScrollingRowIndex).Selected = False
                DataGridCPO.Rows(0).Selected = False
                DataGridCPO.Rows(PosDgvCPO1).Selected = True


            End If
            Exit Sub

        End If

        'n.b:il testo nuovo ha prima il testo vecchio dentro
        If (LCase(NomeCampoCell) <> "eurodepositi") And (LCase(NomeCampoCell) <> "europrelievi") And (LCase(NomeCampoCell) <> "importodepositi") And (LCase(NomeCampoCell) <> "importoprelievi") Then

            With TextBox1CPO
                .Text = "0"
                .Visible = False
            End With
            Label12.Visible = False

        Else
            With TextBox1CPO
                .Text = DataGridCPO.CurrentCell.Value
                .Visible = True
                Label12.Visible = True
                .Focus()
                .Select(0, Len(.Text))
            End With
            On Error Resume Next


        End If
    End Sub

    Private Sub DataGridCPO_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridCPO.CellMouseClick
        On Error Resume Next
        PosStartCPO1 = DataGridCPO.FirstDisplayedScrollingRowIndex
        PosDgvCPO1 = DataGridCPO.CurrentRow.Index
        If DataGridCPO Is Nothing Then Exit Sub


        If IsNt(DataGridCPO.Rows.Count) Then Exit Sub
        Dim NomeCampoCell As String
        NomeCampoCell = DataGridCPO.Columns(e.ColumnIndex).Name
        If LCase(NomeCampoCell) = "spunta" Then
            Dim Contr1 As Integer
            Contr1 = ControllaCheckCell(DataGridCPO, e.ColumnIndex)
            PosStartCPO1 = DataGridCPO.FirstDisplayedScrollingRowIndex
            PosDgvCPO1 = DataGridCPO.CurrentRow.Index
            N_rigaCPO = DataGridCPO.Rows(DataGridCPO.CurrentRow.Index).Cells("IdTransazione").Value

            ' The flag is negated before saving, so 1 becomes -1. The totals test "not spunta = 0"
            ' still counts -1 as flagged.
            Contr1 = Contr1 * -1
            sql = "update " & NomeTabellaCPO & " set spunta = " & Contr1
            sql = sql & vbCrLf & "  where IdTransazione = " & N_rigaCPO
            EseguiSqlComm(sql)
            RidimensionaCPO()

            CalcolaTotaliCPO()

        End If

    End Sub

    Private Sub DataGridCPO_CellBeginEdit(sender As Object, e As DataGridViewCellCancelEventArgs) Handles DataGridCPO.CellBeginEdit
        PosStartCPO1 = DataGridCPO.FirstDisplayedScrollingRowIndex
        PosDgvCPO1 = 0
        PosDgvCPO1 = DataGridCPO.CurrentRow.Index
        ' The transaction id is captured when editing starts, because CellEndEdit writes to the
        ' row with this id, not to whatever row is current when editing ends.
        C_rigaCPO = DataGridCPO.Rows(DataGridCPO.CurrentRow.Index).Cells("IdTransazione").Value
        Dim NomeCampo As String

        NomeCampo = DataGridCPO.Columns(e.ColumnIndex).Name
        'salva valore vecchio
        On Error Resume Next
        ' Keeps the cell's value from before the edit in SalvaValoreCPO.
        SalvaValoreCPO = DataGridCPO.Rows(PosDgvCPO1).Cells(NomeCampo).Value

    End Sub

    Private Sub DataGridCPO_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridCPO.CellEndEdit
        Dim NomeCampo As String
        If DataGridCPO Is Nothing Then Exit Sub
        If IsNt(DataGridCPO.Rows.Count) Then Exit Sub
        ' Uses PosDgvCPO1 as it stood at the start of the edit, before it is refreshed below.
        If IsNt(DataGridCPO.Rows(PosDgvCPO1).Cells("IdTransazione").Value) Then Exit Sub

        NomeCampo = DataGridCPO.Columns(e.ColumnIndex).Name
        Dim ValoreCampo As String
        Dim ImportoCampo As Double
        If NomeCampo Like "ImportoDepositi" Or NomeCampo Like "ImportoPrelievi" Or NomeCampo Like "EuroDepositi" Or NomeCampo Like "EuroPrelievi" Then
            On Error Resume Next
            ValoreCampo = DataGridCPO.Rows(PosDgvCPO1).Cells(NomeCampo).Value
            ' L0 only does Resume Next, so from here a failing statement is skipped and the next
            ' one runs.
            On Error GoTo L0
            If IsNumeric(ValoreCampo) Then
                ImportoCampo = CDbl(ValoreCampo)
                ValoreCampo = ImportoCampo
            End If
        End If
        PosStartCPO1 = DataGridCPO.FirstDisplayedScrollingRowIndex
        PosDgvCPO1 = DataGridCPO.CurrentRow.Index
        On Error Resume Next
        ValoreCampo = DataGridCPO.Rows(PosDgvCPO1).Cells(NomeCampo).Value
        ' Dots become commas before IsNumeric, so a typed "12.5" becomes "12,5". With a comma
        ' decimal separator this is read as 12.5.
        ValoreCampo = Replace(ValoreCampo, ".", ",")
        On Error GoTo L0
        If IsNumeric(ValoreCampo) Then
        End If
        sql = sql & vbCrLf & "  ImportoDepositi  ,"
        sql = sql & vbCrLf & "  ImportoPrelievi  ,"
        sql = sql & vbCrLf & "  EuroDepositi ,"
        sql = sql & vbCrLf & "  EuroPrelievi , "
        Dim ImportoNuovo As Double
        ' Only the four amount columns are saved, and only when the value is numeric. Edits to
        ' other columns are not written by this handler.
        If (NomeCampo Like "ImportoDepositi" Or NomeCampo Like "ImportoPrelievi" Or NomeCampo Like "EuroDepositi" Or NomeCampo Like "EuroPrelievi") And IsNumeric(ValoreCampo) Then
            ImportoNuovo = CDbl(ValoreCampo)
            With rrcd1
                ' Opens a keyset recordset holding just the edited column for the row C_rigaCPO.
                ' The new value is assigned to Fields(0) and written back through the ADO Update.
                sql = "Select  " & NomeCampo & " from " & NomeTabellaCPO
                sql = sql & vbCrLf & " where  IdTransazione=" & C_rigaCPO
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                .Fields(0).Value = ImportoNuovo
                .Update()
                .Close()
            End With
        End If
        ' After the save the grid is reloaded, the entry box is hidden, and the positions are
        ' taken again from the reloaded grid.
        RidimensionaCPO()
        With TextBox1CPO
            .Text = "0"
            .Visible = False
        End With
        PosStartCPO1 = DataGridCPO.FirstDisplayedScrollingRowIndex
        PosDgvCPO1 = 0
        PosDgvCPO1 = DataGridCPO.CurrentRow.Index
        Exit Sub
' Reached only through On Error GoTo L0. Execution resumes at the statement after the one that
' failed.
L0:
        Resume Next
    End Sub

    Private Sub DataGridCPO_CellEnter(sender As Object, e As DataGridViewCellEventArgs) Handles DataGridCPO.CellEnter
        If IsNt(DataGridCPO.Rows.Count) Then Exit Sub
        PosStartCPO1 = DataGridCPO.FirstDisplayedScrollingRowIndex
        PosDgvCPO1 = 0
        PosDgvCPO1 = DataGridCPO.CurrentRow.Index
        ' Every cell entry records the row's transaction id, the column name in NomeCellaCPO and
        ' the cell's current value.
        C_rigaCPO = DataGridCPO.Rows(DataGridCPO.CurrentRow.Index).Cells("IdTransazione").Value
        NomeCellaCPO = DataGridCPO.Columns(e.ColumnIndex).Name
        Dim NomeCampo As String = DataGridCPO.Columns(e.ColumnIndex).Name
        SalvaValoreCPO = ""
        ' A DBNull cell leaves SalvaValoreCPO as the empty string rather than storing DBNull.
        If Not IsDBNull(DataGridCPO.Rows(PosDgvCPO1).Cells(NomeCampo).Value) Then SalvaValoreCPO = DataGridCPO.Rows(PosDgvCPO1).Cells(NomeCampo).Value
    End Sub
End Class
