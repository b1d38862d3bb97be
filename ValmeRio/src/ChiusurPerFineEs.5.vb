' Keeps a grid of transactions stored in the table named by NomeTabellaCCG in step with that
' table, and shows totals for the rows whose Spunta flag is 1. A click on the "sel" column, or
' Ctrl+X or Ctrl+Z for every row, updates Spunta through EseguiSqlComm; each of these paths then
' calls RidimensionaCCG and CalcolaTotaliCCG. Edits to the amount columns are written back one
' field at a time through the shared recordset rrcd1 on connection cn. All handlers share the sql
' string, the row and scroll positions PosDgvCCG1 and PosStartCCG1, and the saved cell value
' SalvaValore. CellEnter and CellBeginEdit must fill SalvaValore and C_RigaCCG before CellEndEdit
' can use them.
Imports ADODB
Imports System.Windows.Forms.DataGridViewCell

Partial Friend Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Recomputes the four total labels from the flagged rows only. Under On Error Resume Next, a
    ''' failing query skips its steps, and the labels it would have set keep the zeros written at
    ''' the start.
    ''' </summary>
    Private Sub CalcolaTotaliCCG()
        On Error Resume Next
        TDareCCG.Text = FormatNumber(0, 2)
        TDareEuroCCG.Text = FormatNumber(0, 2)
        SaldoCCG.Text = FormatNumber(0, 2)
        TDareConvCCG.Text = FormatNumber(0, 2)
        TDareCCG.Text = FormatNumber(0, 2)
        TDareEuroCCG.Text = FormatNumber(0, 2)
        SaldoCCG.Text = FormatNumber(0, 2)
        TDareConvCCG.Text = FormatNumber(0, 2)

        ' SUM over no flagged rows gives one row holding NULL rather than no row, so the IsDBNull
        ' checks below are what keep the labels at zero in that case.
        sql = "select sum(SaldoValuta) as dare, sum(Importoprelievi) as avere from " & NomeTabellaCCG
        sql = sql & vbCrLf & " WHERE Spunta = 1 "
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Dim cd As Double
        Dim ca As Double
        Dim c As Double
        cd = 0
        ca = 0
        c = 0
        If Not rrcd1.EOF Then
            If Not IsDBNull(rrcd1.Fields("dare").Value) Then
                c = rrcd1.Fields("dare").Value
                cd = rrcd1.Fields("dare").Value
                TDareCCG.Text = FormatNumber(c, 2)
            End If
            If Not IsDBNull(rrcd1.Fields("avere").Value) Then
                ca = rrcd1.Fields("avere").Value
                TDareEuroCCG.Text = FormatNumber(ca, 2)
            End If
        End If
        ' c and ca stay 0 when their sum is NULL, so the difference is still defined. With a dare
        ' of 1000 and an avere of 250, TDareConvCCG shows 750,00 under the current regional
        ' format.
        cd = c - ca
        TDareConvCCG.Text = FormatNumber(cd, 2)
        rrcd1.Close()

        ' The balance is computed per row in SQL as SaldoAvere minus SaldoDare and then summed
        ' over the flagged rows. Rows where either column is NULL drop out of the sum.
        sql = "select sum(SaldoAvere-SaldoDare) as Saldo from " & NomeTabellaCCG
        sql = sql & vbCrLf & " WHERE Spunta = 1 "
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd1.EOF Then
            If Not IsDBNull(rrcd1.Fields("Saldo").Value) Then
                SaldoCCG.Text = FormatNumber(rrcd1.Fields("Saldo").Value, 2)
            End If
        End If
        rrcd1.Close()
    End Sub

    Private Sub DataGridCCG_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridCCG.ColumnHeaderMouseClick
        ' Sets the stored grid row back to 0 whenever a header is clicked.
        PosDgvCCG1 = 0
    End Sub

    Private Sub DataGridCCG_CellMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridCCG.CellMouseClick
        On Error Resume Next
        If DataGridCCG Is Nothing Then Exit Sub
        ' Clicks on the header row (RowIndex -1) and on any column other than "sel" are ignored;
        ' the name test ignores case.
        If IsNt(DataGridCCG.Rows.Count) Then Exit Sub
        If e.RowIndex < 0 Then Exit Sub
        Dim ColRif As String = DataGridCCG.Columns.Item(e.ColumnIndex).Name
        If LCase(ColRif) = "sel" Then Else Exit Sub

        Dim ck As Integer
        ' The value from ControllaCheckCell is negated before it is stored, so a value of -1 is
        ' written to Spunta as 1.
        ck = ControllaCheckCell(DataGridCCG, e.ColumnIndex)
        PosStartCCG1 = DataGridCCG.FirstDisplayedScrollingRowIndex
        ' The scroll and row positions are saved before RidimensionaCCG runs.
        PosDgvCCG1 = DataGridCCG.CurrentRow.Index
        N_rigaCCG = DataGridCCG.Rows(DataGridCCG.CurrentRow.Index).Cells("IdTransazione").Value
        ck = ck * -1
        ' The row is found by its IdTransazione cell, so a row without that value builds an update
        ' with an empty key.
        sql = "update " & NomeTabellaCCG & " set spunta = " & ck
        sql = sql & vbCrLf & "  where IdTransazione = " & N_rigaCCG
        Call EseguiSqlComm(sql)
        ' Called after the update so that the grid and the totals reflect the new Spunta value.
        RidimensionaCCG()
        CalcolaTotaliCCG()
    End Sub



    ''' <summary>
    ''' Records the row key in C_RigaCCG and the cell's value before editing in SalvaValore.
    ''' CellEndEdit writes to that key and puts that value back on rejection.
    ''' </summary>
    Private Sub DataGridCCG_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles DataGridCCG.CellBeginEdit
        'salvo il valore della cella
        PosStartCCG1 = DataGridCCG.FirstDisplayedScrollingRowIndex
        PosDgvCCG1 = 0
        PosDgvCCG1 = DataGridCCG.CurrentRow.Index
        C_RigaCCG = DataGridCCG.Rows(DataGridCCG.CurrentRow.Index).Cells("IdTransazione").Value
        Dim ColRif As String = DataGridCCG.Columns.Item(e.ColumnIndex).Name
        ' Only the final read of the cell is covered. A missing CurrentRow in the lines above
        ' still raises an error.
        On Error Resume Next
        SalvaValore = DataGridCCG.Rows.Item(PosDgvCCG1).Cells(ColRif).Value
    End Sub

    ''' <summary>
    ''' Validates an edited cell and writes it to the database. Any edit that cannot be saved puts
    ''' SalvaValore back into the cell.
    ''' </summary>
    Private Sub DataGridCCG_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridCCG.CellEndEdit
        Dim CampoCCG As String
        Dim Vt As Double
        If DataGridCCG Is Nothing Then Exit Sub
        If IsNt(DataGridCCG.Rows.Count) Then Exit Sub
        PosStartCCG1 = DataGridCCG.FirstDisplayedScrollingRowIndex
        PosDgvCCG1 = DataGridCCG.CurrentRow.Index
        If IsNt(DataGridCCG.Rows(PosDgvCCG1).Cells("IdTransazione").Value) Then Exit Sub

        Dim ColRif As String = DataGridCCG.Columns.Item(e.ColumnIndex).Name
        On Error Resume Next
        CampoCCG = DataGridCCG.Rows(PosDgvCCG1).Cells(ColRif).Value


        On Error GoTo L0
        ' Only SaldoValuta-like, SaldoEuro and SaldoEuroConv columns are editable; every other
        ' column gets its old value back at once. A column that passes this test but matches none
        ' of the exact names below reaches Prossimo with nothing written.
        If Not (LCase(ColRif) Like "saldovaluta*") And Not (LCase(ColRif) Like "saldoeuro") And Not (LCase(ColRif) Like "saldoeuroconv") Then
            DataGridCCG.Rows(PosDgvCCG1).Cells(ColRif).Value = SalvaValore
            Exit Sub
        End If
        ' The text is converted to Double with the current regional settings, so thousands and
        ' decimal separators are read as the user typed them. A value that is not a number puts
        ' the old value back and nothing is saved.
        If IsNumeric(CampoCCG) = True Then
            Vt = CDbl(CampoCCG)
            CampoCCG = Vt
        Else
            DataGridCCG.Rows(PosDgvCCG1).Cells(ColRif).Value = SalvaValore
            Exit Sub
        End If


        sql = sql & vbCrLf & " ,  [SaldoDare] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [SaldoAvere] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [TassoReport] [Decimal] (18,6)  NULL "

        sql = sql & vbCrLf & "  SaldoValuta , "
        sql = sql & vbCrLf & "  SaldoEuro,"
        sql = sql & vbCrLf & "  SaldoEuroConv,"

        Dim aTasso As Double
        ' Each branch opens a keyset, pessimistically locked recordset on the single edited column
        ' of row C_RigaCCG, sets field 0 and calls Update. The SQL type of that column decides any
        ' rounding, so 1,2345 typed into a Decimal(18,2) column is stored with two decimals.
        If ColRif Like "SaldoValuta" Then
            aTasso = CampoCCG
            sql = "Select  " & ColRif & " from " & NomeTabellaCCG & ""
            sql = sql & vbCrLf & " where  IdTransazione=" & C_RigaCCG
            Call rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd1.Fields(0).Value = aTasso
            rrcd1.Update()
            rrcd1.Close()
            GoTo Prossimo
        End If
        If ColRif Like "SaldoEuro" Then
            aTasso = CampoCCG
            sql = "Select  " & ColRif & " from " & NomeTabellaCCG & ""
            sql = sql & vbCrLf & " where  IdTransazione=" & C_RigaCCG
            Call rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd1.Fields(0).Value = aTasso
            rrcd1.Update()
            rrcd1.Close()
            GoTo Prossimo
        End If
        If ColRif Like "SaldoEuroConv" Then
            aTasso = CampoCCG
            sql = "Select  " & ColRif & " from " & NomeTabellaCCG & ""
            sql = sql & vbCrLf & " where  IdTransazione=" & C_RigaCCG
            Call rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            rrcd1.Fields(0).Value = aTasso
            rrcd1.Update()
            rrcd1.Close()
            GoTo Prossimo
        End If


' All three write branches join here. A failing step goes to L0, which reports the error and
' puts the old value back.
Prossimo:
        RidimensionaCCG()
        PosStartCCG1 = DataGridCCG.FirstDisplayedScrollingRowIndex
        PosDgvCCG1 = 0
        PosDgvCCG1 = DataGridCCG.CurrentRow.Index
        Exit Sub
' Resume Fallito clears the error state before the cleanup runs. The cleanup then switches to
' Resume Next, so a second failure cannot jump back here.
L0:
        MsgBox(Err.Description, vbExclamation)
        Resume Fallito
Fallito:
        On Error Resume Next
        ' A pending update on the still-open recordset is cancelled before it is closed.
        If rrcd1.State <> ObjectStateEnum.adStateClosed Then
            rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
        DataGridCCG.Rows(PosDgvCCG1).Cells(ColRif).Value = SalvaValore
    End Sub

    ''' <summary>
    ''' Stores the row key and the cell's value as the current cell changes. A DBNull cell is saved
    ''' as an empty string, so a rejected edit of an empty cell restores "".
    ''' </summary>
    Private Sub DataGridCCG_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridCCG.CellEnter
        If IsNt(DataGridCCG.Rows.Count) Then Exit Sub
        PosStartCCG1 = DataGridCCG.FirstDisplayedScrollingRowIndex
        PosDgvCCG1 = 0
        PosDgvCCG1 = DataGridCCG.CurrentRow.Index
        C_RigaCCG = DataGridCCG.Rows(DataGridCCG.CurrentRow.Index).Cells("IdTransazione").Value
        Dim ColRif As String = DataGridCCG.Columns.Item(e.ColumnIndex).Name
        SalvaValore = ""
        If IsDBNull(DataGridCCG.Rows.Item(PosDgvCCG1).Cells(ColRif).Value) = False Then SalvaValore = DataGridCCG.Rows.Item(PosDgvCCG1).Cells(ColRif).Value

    End Sub

    Private Sub DataGridCCG_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGridCCG.KeyUp
        On Error Resume Next
        If DataGridCCG Is Nothing Then Exit Sub

        PosStartCCG1 = DataGridCCG.FirstDisplayedScrollingRowIndex
        PosDgvCCG1 = DataGridCCG.CurrentRow.Index
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F12 Then
            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            DataGridCCG.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGridCCG.Rows
                r.Height = 19
            Next
        Else
            On Error Resume Next
            If IsNt(DataGridCCG.Rows.Count) Then Exit Sub
            PosStartCCG1 = DataGridCCG.FirstDisplayedScrollingRowIndex
            PosDgvCCG1 = 0
            PosDgvCCG1 = DataGridCCG.CurrentRow.Index


            ' And binds tighter than Or, so F3 shows the help alone, without Control, while the
            ' bracket key needs Control.
            If eventArgs.Control And eventArgs.KeyCode = Keys.OemOpenBrackets Or eventArgs.KeyCode = Keys.F3 Then
                MsgBox(S_InfoCtrlZ_SelectAll() & vbCrLf & S_InfoCtrlX_UnSelectAll())
            ElseIf eventArgs.Control And eventArgs.KeyCode = Keys.X Then
                If MsgBox(S_Ask_UnFlagtAll(), vbYesNo + vbQuestion) = vbNo Then
                    Exit Sub
                End If
                ' One UPDATE per grid row, keyed by IdTransazione, clears Spunta on every row
                ' shown, not only on the selected ones. Under On Error Resume Next, a row that
                ' fails is skipped and the loop goes on.
                C_rigCCG = 0
                Do Until C_rigCCG = DataGridCCG.Rows.Count
                    DataGridCCG.Rows(C_rigCCG).Selected = True
                    N_rigaCCG = DataGridCCG.Rows(C_rigCCG).Cells("IdTransazione").Value
                    DataGridCCG.Rows(C_rigCCG).Selected = True
                    sql = "update " & NomeTabellaCCG & " set spunta = 0 where IdTransazione = " & N_rigaCCG
                    Call EseguiSqlComm(sql)
                    DataGridCCG.Rows(C_rigCCG).Selected = True
                    C_rigCCG += 1
                Loop
                Call RidimensionaCCG()
                ' The labels are zeroed before the recount, so a recount that fails still leaves
                ' consistent zeros.
                TDareCCG.Text = FormatNumber(0, 2)
                TDareEuroCCG.Text = FormatNumber(0, 2)
                SaldoCCG.Text = FormatNumber(0, 2)
                TDareConvCCG.Text = FormatNumber(0, 2)
                CalcolaTotaliCCG()
                Exit Sub

            ElseIf eventArgs.Control And eventArgs.KeyCode = Keys.Z Then
                If MsgBox(S_Ask_FlagAll(), vbYesNo + vbQuestion) = vbNo Then
                    Exit Sub
                End If
                ' Same loop as Ctrl+X, but it sets Spunta to 1 on every row shown.
                C_rigCCG = 0
                Do Until C_rigCCG = DataGridCCG.Rows.Count
                    DataGridCCG.Rows(C_rigCCG).Selected = True
                    N_rigaCCG = DataGridCCG.Rows(C_rigCCG).Cells("IdTransazione").Value
                    sql = "update " & NomeTabellaCCG & " set spunta = 1 where IdTransazione = " & N_rigaCCG
                    Call EseguiSqlComm(sql)
                    DataGridCCG.Rows(C_rigCCG).Selected = True
                    C_rigCCG += 1
                Loop
                Call RidimensionaCCG()
                TDareCCG.Text = FormatNumber(0, 2)
                TDareEuroCCG.Text = FormatNumber(0, 2)
                SaldoCCG.Text = FormatNumber(0, 2)
                TDareConvCCG.Text = FormatNumber(0, 2)
                CalcolaTotaliCCG()
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Copies the current row's identifiers into the shared filter variables and then opens
    ''' MovimentiFiltri_Pd with this form's date range. All eight variables are cleared first, so
    ''' any cell that is empty for IsNt leaves its variable at 0 or "".
    ''' </summary>
    Private Sub DataGridCCG_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataGridCCG.DoubleClick
        If DataGridCCG Is Nothing Then Exit Sub
        On Error Resume Next
        If IsNt(DataGridCCG.Rows.Count) Then Exit Sub
        PosStartCCG1 = DataGridCCG.FirstDisplayedScrollingRowIndex
        PosDgvCCG1 = DataGridCCG.CurrentRow.Index
        Id_conto = 0
        Id_gruppoMastro = 0
        Id_Fornitore = 0
        N_Badge = ""
        Id_Progetto = 0
        Id_SedeAmm = 0
        Id_SedeCompetenza = 0
        Id_Valuta = 0

        ' The values are read by column name, so those columns must exist in the grid's data
        ' source.
        If IsNt(DataGridCCG.Rows(PosDgvCCG1).Cells("IdSedeAmm").Value) = False Then Id_SedeAmm = DataGridCCG.Rows(PosDgvCCG1).Cells("IdSedeAmm").Value
        If IsNt(DataGridCCG.Rows(PosDgvCCG1).Cells("IdSedeCompetenza").Value) = False Then Id_SedeCompetenza = DataGridCCG.Rows(PosDgvCCG1).Cells("IdSedeCompetenza").Value
        If IsNt(DataGridCCG.Rows(PosDgvCCG1).Cells("IdValuta").Value) = False Then Id_Valuta = DataGridCCG.Rows(PosDgvCCG1).Cells("IdValuta").Value
        If IsNt(DataGridCCG.Rows(PosDgvCCG1).Cells("IDgruppo").Value) = False Then Id_gruppoMastro = DataGridCCG.Rows(PosDgvCCG1).Cells("idgruppo").Value
        If IsNt(DataGridCCG.Rows(PosDgvCCG1).Cells("IDContatto").Value) = False Then Id_Fornitore = DataGridCCG.Rows(PosDgvCCG1).Cells("IDContatto").Value
        If IsNt(DataGridCCG.Rows(PosDgvCCG1).Cells("Badge").Value) = False Then N_Badge = DataGridCCG.Rows(PosDgvCCG1).Cells("Badge").Value
        If IsNt(DataGridCCG.Rows(PosDgvCCG1).Cells("idprogettorendiconto").Value) = False Then Id_Progetto = DataGridCCG.Rows(PosDgvCCG1).Cells("idprogettorendiconto").Value


        Cursor = Cursors.AppStarting

        MovimentiFiltri_Pd.DataInizio.Text = DataInizio.Text
        MovimentiFiltri_Pd.DataFine.Text = DataFine.Text

        ' Presets three filter checkboxes on the target form before LoadForm shows it.
        MovimentiFiltri_Pd.Check10.CheckState = CheckState.Checked
        MovimentiFiltri_Pd.Check7.CheckState = CheckState.Checked
        MovimentiFiltri_Pd.Check1.CheckState = CheckState.Unchecked

        LoadForm("MovimentiFiltri_Pd", True)
        Me.Hide()
        ' The identifiers are cleared again as soon as LoadForm returns, so they can only be read
        ' by code that runs during that call.
        Id_conto = 0
        Id_gruppoMastro = 0
        Id_Fornitore = 0
        N_Badge = ""
        Id_Progetto = 0
        Id_SedeAmm = 0
        Id_SedeCompetenza = 0
        Id_Valuta = 0
        Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Setting ThrowException to False stops the grid from raising formatting or parsing errors as
    ''' exceptions; the bad cell value is dropped without a message.
    ''' </summary>
    Private Sub DataGridCCG_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DataGridCCG.DataError
        Dim SError As String = e.ToString
        e.ThrowException = False
    End Sub
End Class
