' Handles mouse and keyboard input on the DataGridCPO grid, which shows rows of the table named in
' NomeTabellaCPO, each with a spunta flag and euro deposit and withdrawal amounts. Clicks,
' double-clicks and Ctrl key combinations write the flag or a euro amount, sending SQL through
' EseguiSqlComm. They then call RidimensionaCPO and recompute the totals shown in TDareCPO,
' TAvereCPO, SaldoCPO and BalanceCPO. The handlers share the form-level positions PosStartCPO1 and
' PosDgvCPO1, which the click, key and begin-edit handlers refresh from the grid. Most statements
' run under On Error Resume Next, so a failing step is skipped instead of stopping the handler.
Partial Friend Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Double-clicking in the Eurodepositi or Europrelievi column reads the row's original amount
    ''' and its descrizione. It passes them, with the date in DataFine, to CambioUIC and stores the
    ''' result in the matching euro column.
    ''' </summary>
    Private Sub DataGridCPO_CellContentDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles DataGridCPO.CellContentDoubleClick

        On Error Resume Next

        ' The column comes from the current cell, but the amount and description come from the row
        ' in e.RowIndex.
        Dim i As Integer = DataGridCPO.CurrentCell.ColumnIndex
        Dim s As String = DataGridCPO.Columns(i).Name

        If LCase(s) = "eurodepositi" Then
            Dim impoDare As Double = DataGridCPO.Rows(e.RowIndex).Cells("Importodepositi").Value
            Dim descr1 As String = DataGridCPO.Rows(e.RowIndex).Cells("descrizione").Value
            If Not IsNt(impoDare) And Not impoDare Like "euro" Then
                ' The result goes to row PosDgvCPO1, the row index last saved by the click, key or
                ' begin-edit handlers, not directly to e.RowIndex.
                DataGridCPO.Rows(PosDgvCPO1).Cells("Eurodepositi").Value = CambioUIC(descr1, impoDare, DataFine.Text)
            End If
        Else
            If LCase(s) = "europrelievi" Then
                Dim impoAvere As Double = DataGridCPO.Rows(e.RowIndex).Cells("importoprelievi").Value
                Dim descr1 As String = DataGridCPO.Rows(e.RowIndex).Cells("descrizione").Value
                If Not IsNt(impoAvere) And Not impoAvere Like "euro" Then
                    DataGridCPO.Rows(PosDgvCPO1).Cells("Europrelievi").Value = CambioUIC(descr1, impoAvere, DataFine.Text)
                End If
            End If
        End If

    End Sub
    ''' <summary>
    ''' Saves the scroll and row position on every key release, then handles F12, F3 and Ctrl
    ''' shortcuts that change the spunta flag and refresh the totals.
    ''' </summary>
    Private Sub DataGridCPO_KeyUp(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles DataGridCPO.KeyUp

        On Error Resume Next

        If DataGridCPO Is Nothing Then Exit Sub

        ' The position is saved here so that it is kept for both the F12 branch and the other
        ' keys.
        PosStartCPO1 = DataGridCPO.FirstDisplayedScrollingRowIndex
        PosDgvCPO1 = DataGridCPO.CurrentRow.Index
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            DataGridCPO.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGridCPO.Rows
                r.Height = 19
            Next
        Else
            On Error Resume Next
            If IsNt(DataGridCPO.Rows.Count) Then Exit Sub

            PosStartCPO1 = DataGridCPO.FirstDisplayedScrollingRowIndex
            ' Zeroing first means that if reading CurrentRow fails, Resume Next skips the next
            ' assignment and the index stays 0 instead of keeping an older value.
            PosDgvCPO1 = 0
            PosDgvCPO1 = DataGridCPO.CurrentRow.Index
            x = PosDgvCPO1
            y = PosStartCPO1

            If eventArgs.Control = False And eventArgs.KeyCode = Keys.Enter Then

            End If

            ' And binds tighter than Or, so this reads as (Ctrl and OemOpenBrackets) or F3, and F3
            ' alone also shows the help.
            If eventArgs.Control And eventArgs.KeyCode = Keys.OemOpenBrackets Or eventArgs.KeyCode = Keys.F3 Then
                MsgBox("<Ctrl> + A - Togli il conto" & vbCrLf &
                       "<Ctrl> + B - Aggiungi il conto" & vbCrLf &
                       S_InfoCtrlX_UnSelectAll() & vbCrLf &
                       S_InfoCtrlZ_SelectAll() & vbCrLf &
                       "Doppio-Click Su Importo in Euro applica InforEuro" & vbCrLf)
                Exit Sub
            End If

            ' Ctrl+A clears spunta on every row whose idConto matches the current row of
            ' DataGrid1, not of DataGridCPO.
            If eventArgs.Control And eventArgs.KeyCode = Keys.A Then
                N_riga = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idtransazione").Value
                sql = "update " & NomeTabellaCPO & " set spunta = 0 where idConto = " & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idconto").Value
                EseguiSqlComm(sql)
                RidimensionaCPO()
                ' Totals are set to 0.00 first, so they stay at zero when the sums come back null
                ' because no rows match.
                TDareCPO.Text = FormatNumber(0, 2)
                TAvereCPO.Text = FormatNumber(0, 2)
                SaldoCPO.Text = FormatNumber(0, 2)

                BalanceCPO.Text = FormatNumber(0, 2)

                Dim rs As ADODB.Recordset = rrcd1
                ' Sums only the flagged rows: dare is the total of Eurodepositi and avere the
                ' total of europrelievi where spunta is non-zero.
                rs.Open("select sum(Eurodepositi) as dare, sum(europrelievi) as avere from " & NomeTabellaCPO & " where not spunta = 0", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If Not rs.EOF Then
                    If Not IsNt(rs.Fields("dare").Value) Then
                        TDareCPO.Text = FormatNumber(rs.Fields("dare").Value, 2)
                    End If
                    If Not IsNt(rs.Fields("avere").Value) Then
                        TAvereCPO.Text = FormatNumber(rs.Fields("avere").Value, 2)
                    End If
                    ' Adding 0 to the formatted text makes VB convert it back to a number before
                    ' subtracting. For example, with dare 150.00 and avere 40.00, SaldoCPO shows
                    ' 110.00.
                    SaldoCPO.Text = FormatNumber(TDareCPO.Text + 0 - (TAvereCPO.Text + 0), 2)
                End If
                rs.Close()
                rs = Nothing

                Dim rs1 As ADODB.Recordset = rrcd1
                ' The same sums without a filter give BalanceCPO, the deposits minus withdrawals
                ' over every row, flagged or not.
                rs1.Open("select sum(Eurodepositi) as dare, sum(europrelievi) as avere from " & NomeTabellaCPO, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If Not rs1.EOF Then
                    If Not IsNt(rs1.Fields("dare").Value) Then
                        BalanceCPO.Text = FormatNumber(rs1.Fields("dare").Value, 2)
                    End If
                    If Not IsNt(rs1.Fields("avere").Value) Then
                        ' BalanceCPO already holds the formatted deposit total here, so the
                        ' withdrawal total is taken from it. For example, 500.00 - 120.00 gives
                        ' 380.00.
                        BalanceCPO.Text = FormatNumber(BalanceCPO.Text + 0 - rs1.Fields("avere").Value, 2)
                    End If
                End If
                rs1.Close()
                rs1 = Nothing

            End If

            ' Ctrl+B works like Ctrl+A but sets spunta to 1 for the matching idConto, then
            ' recomputes the same four totals.
            If eventArgs.Control And eventArgs.KeyCode = Keys.B Then
                N_riga = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idtransazione").Value
                sql = "update " & NomeTabellaCPO & " set spunta = 1 where idConto = " & DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idconto").Value
                EseguiSqlComm(sql)
                RidimensionaCPO()
                TDareCPO.Text = FormatNumber(0, 2)
                TAvereCPO.Text = FormatNumber(0, 2)
                SaldoCPO.Text = FormatNumber(0, 2)
                BalanceCPO.Text = FormatNumber(0, 2)
                Dim rs As ADODB.Recordset = rrcd1
                rs.Open("select sum(Eurodepositi) as dare, sum(europrelievi) as avere from " & NomeTabellaCPO & " where not spunta = 0", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If Not rs.EOF Then
                    If Not IsNt(rs.Fields("dare").Value) Then
                        TDareCPO.Text = FormatNumber(rs.Fields("dare").Value, 2)
                    End If
                    If Not IsNt(rs.Fields("avere").Value) Then
                        TAvereCPO.Text = FormatNumber(rs.Fields("avere").Value, 2)
                    End If
                    SaldoCPO.Text = FormatNumber(TDareCPO.Text + 0 - (TAvereCPO.Text + 0), 2)
                End If
                rs.Close()
                rs = Nothing

                Dim rs1 As ADODB.Recordset = rrcd1
                rs1.Open("select sum(Eurodepositi) as dare, sum(europrelievi) as avere from " & NomeTabellaCPO, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If Not rs1.EOF Then
                    If Not IsNt(rs1.Fields("dare").Value) Then
                        BalanceCPO.Text = FormatNumber(rs1.Fields("dare").Value, 2)
                    End If
                    If Not IsNt(rs1.Fields("avere").Value) Then
                        BalanceCPO.Text = FormatNumber(BalanceCPO.Text + 0 - rs1.Fields("avere").Value, 2)
                    End If
                End If
                rs1.Close()
                rs1 = Nothing
            End If

            ' Ctrl+X asks for confirmation, then clears spunta row by row. Each grid row sends its
            ' own update keyed by idtransazione.
            If eventArgs.Control And eventArgs.KeyCode = Keys.X Then
                If MsgBox(S_Ask_UnFlagtAll(), MsgBoxStyle.Question + vbYesNo) = vbNo Then
                    Exit Sub
                End If
                C_rig = 0
                ' With an empty grid, Rows.Count is 0, so the loop ends at once and no update is
                ' sent.
                Do Until C_rig = DataGridCPO.Rows.Count
                    DataGridCPO.Rows(C_rig).Selected = True
                    N_rigaCPO = DataGridCPO.Rows(C_rig).Cells("idtransazione").Value
                    DataGridCPO.Rows(C_rig).Selected = True
                    sql = "update " & NomeTabellaCPO & " set spunta = 0 where idtransazione = " & N_rigaCPO
                    EseguiSqlComm(sql)
                    DataGridCPO.Rows(C_rig).Selected = True
                    C_rig += 1
                Loop
                RidimensionaCPO()
                TDareCPO.Text = FormatNumber(0, 2)
                TAvereCPO.Text = FormatNumber(0, 2)
                SaldoCPO.Text = FormatNumber(0, 2)
                BalanceCPO.Text = FormatNumber(0, 2)

                Dim rs As ADODB.Recordset = rrcd1
                rs.Open("select sum(Eurodepositi) as dare, sum(europrelievi) as avere from " & NomeTabellaCPO & " where not spunta = 0", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If Not rs.EOF Then
                    If Not IsNt(rs.Fields("dare").Value) Then
                        TDareCPO.Text = FormatNumber(rs.Fields("dare").Value, 2)
                    End If
                    If Not IsNt(rs.Fields("avere").Value) Then
                        TAvereCPO.Text = FormatNumber(rs.Fields("avere").Value, 2)
                    End If
                    SaldoCPO.Text = FormatNumber(TDareCPO.Text + 0 - (TAvereCPO.Text + 0), 2)
                End If
                rs.Close()
                rs = Nothing

                Dim rs1 As ADODB.Recordset = rrcd1
                rs1.Open("select sum(Eurodepositi) as dare, sum(europrelievi) as avere from " & NomeTabellaCPO, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If Not rs1.EOF Then
                    If Not IsNt(rs1.Fields("dare").Value) Then
                        BalanceCPO.Text = FormatNumber(rs1.Fields("dare").Value, 2)
                    End If
                    If Not IsNt(rs1.Fields("avere").Value) Then
                        BalanceCPO.Text = FormatNumber(BalanceCPO.Text + 0 - rs1.Fields("avere").Value, 2)
                    End If
                End If
                rs1.Close()
                rs1 = Nothing
            End If

            ' Ctrl+Z asks for confirmation, then sets spunta to 1 for each grid row by
            ' idtransazione and refreshes the totals as the other shortcuts do.
            If eventArgs.Control And eventArgs.KeyCode = Keys.Z Then
                On Error Resume Next
                If MsgBox(S_Ask_FlagAll(), MsgBoxStyle.Question + vbYesNo) = vbNo Then Exit Sub
                C_rig = 0
                Do Until C_rig = DataGridCPO.Rows.Count
                    DataGridCPO.Rows(C_rig).Selected = True
                    N_rigaCPO = DataGridCPO.Rows(C_rig).Cells("idtransazione").Value
                    sql = "update " & NomeTabellaCPO & " set spunta = 1 where idtransazione = " & N_rigaCPO
                    EseguiSqlComm(sql)
                    DataGridCPO.Rows(C_rig).Selected = True
                    C_rig += 1
                Loop
                RidimensionaCPO()
                TDareCPO.Text = FormatNumber(0, 2)
                TAvereCPO.Text = FormatNumber(0, 2)
                SaldoCPO.Text = FormatNumber(0, 2)
                BalanceCPO.Text = FormatNumber(0, 2)

                Dim rs As ADODB.Recordset = rrcd1
                rs.Open("select sum(Eurodepositi) as dare, sum(europrelievi) as avere from " & NomeTabellaCPO & " where not spunta = 0", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If Not rs.EOF Then
                    If Not IsNt(rs.Fields("dare").Value) Then
                        TDareCPO.Text = FormatNumber(rs.Fields("dare").Value, 2)
                    End If
                    If Not IsNt(rs.Fields("avere").Value) Then
                        TAvereCPO.Text = FormatNumber(rs.Fields("avere").Value, 2)
                    End If
                    SaldoCPO.Text = FormatNumber(TDareCPO.Text + 0 - (TAvereCPO.Text + 0), 2)
                End If
                rs.Close()
                rs = Nothing

                Dim rs1 As ADODB.Recordset = rrcd1
                rs1.Open("select sum(Eurodepositi) as dare, sum(europrelievi) as avere from " & NomeTabellaCPO, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If Not rs1.EOF Then
                    If Not IsNt(rs1.Fields("dare").Value) Then
                        BalanceCPO.Text = FormatNumber(rs1.Fields("dare").Value, 2)
                    End If
                    If Not IsNt(rs1.Fields("avere").Value) Then
                        BalanceCPO.Text = FormatNumber(BalanceCPO.Text + 0 - rs1.Fields("avere").Value, 2)
                    End If
                End If
                rs1.Close()
                rs1 = Nothing
            End If

        End If

    End Sub
    ''' <summary>
    ''' A single click saves the position and the row's IdTransazione. It then either opens the
    ''' saldo columns for editing or toggles the spunta flag in the database.
    ''' </summary>
    Private Sub DataGridCPO_CellMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles DataGridCPO.CellMouseClick
        On Error Resume Next

        If DataGridCPO Is Nothing Then Exit Sub
        If IsNt(DataGridCPO.Rows.Count) Then Exit Sub
        ' A negative row index means a header click, which has no data row to act on.
        If e.RowIndex < 0 Then Exit Sub

        PosStartCPO1 = DataGridCPO.FirstDisplayedScrollingRowIndex
        PosDgvCPO1 = DataGridCPO.CurrentRow.Index
        x = PosDgvCPO1
        y = PosStartCPO1
        N_rigaCPO = DataGridCPO.Rows(PosDgvCPO1).Cells("IdTransazione").Value
        Dim s As String = DataGridCPO.Columns(e.ColumnIndex).Name

        If LCase(s) = "saldodare" Or LCase(s) = "saldoavere" Then
            ' Opening the editor on a single click lets the saldodare and saldoavere cells be
            ' typed into at once. Passing True selects the cell's whole content.
            Me.DataGridCPO.BeginEdit(True)
        Else
            If LCase(s) = "spunta" Then
                Dim xC As Integer = ControllaCheckCell(DataGridCPO, e.ColumnIndex)
                PosStartCPO1 = DataGridCPO.FirstDisplayedScrollingRowIndex
                PosDgvCPO1 = DataGridCPO.CurrentRow.Index
                ' The value returned by ControllaCheckCell is negated before it is stored. A
                ' return of -1 is written as 1, and 0 stays 0.
                xC = xC * -1
                sql = "update " & NomeTabellaCPO & " set spunta = " & xC
                sql = sql & vbCrLf & "  where IdTransazione = " & N_rigaCPO
                EseguiSqlComm(sql)

                ' After the flag is written, RidimensionaCPO is called and CalcolaTotaliCPO
                ' recomputes the totals. The shortcut keys do this recomputation inline instead.
                RidimensionaCPO()

                CalcolaTotaliCPO()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Records the row position and IdTransazione just before a cell edit starts. It also keeps the
    ''' cell's value from before the edit in SalvaValoreCPO.
    ''' </summary>
    Private Sub DataGridCPO_CellBeginEdit(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles DataGridCPO.CellBeginEdit

        PosStartCPO1 = DataGridCPO.FirstDisplayedScrollingRowIndex
        PosDgvCPO1 = 0
        PosDgvCPO1 = DataGridCPO.CurrentRow.Index
        ' x and y take PosDgvDCPO1 and PosStartDCPO1, not the PosDgvCPO1 and PosStartCPO1 values
        ' set just above.
        x = PosDgvDCPO1
        y = PosStartDCPO1
        C_rigaCPO = DataGridCPO.Rows(DataGridCPO.CurrentRow.Index).Cells("IdTransazione").Value
        Dim s As String = DataGridCPO.Columns(e.ColumnIndex).Name
        ' Error skipping starts only here, so a failure in the lines above, such as a missing
        ' CurrentRow, is not skipped.
        On Error Resume Next
        SalvaValoreCPO = DataGridCPO.Rows(PosDgvCPO1).Cells(s).Value


    End Sub
End Class
