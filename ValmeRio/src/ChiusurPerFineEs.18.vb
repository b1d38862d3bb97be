' Shows the rows of the work table named by NomeTabellaGv in DataGridGV, lets the user tick rows
' and type Dare/Avere amounts, and writes each change straight back to that table. RidimensionaGV
' is the single loader. It queries the table joined to its lookup tables, rebinds the grid,
' reapplies the column layout and editability, and restores the scroll position and selected row
' held in PosStart1GV and PosDgv1GV. The grid handlers keep those two fields and C_RigaGV current,
' and the saving paths record them before calling RidimensionaGV, so a reload puts the user back
' where they were. Prepara_inserimentoGV empties the work table before a new selection.
Partial Friend Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The saved scroll offset and selected row are copied into D1 and Start1 first and written
    ''' back at the end, so the reload keeps the user's place. With On Error Resume Next, a failing
    ''' step is skipped and the rest still runs, for example a column index beyond the result.
    ''' </summary>
    Private Sub RidimensionaGV()
        On Error Resume Next
        Dim D1 As Integer = PosDgv1GV
        Dim Start1 As Integer = PosStart1GV

        ' The order of this select fixes the column indexes used below: 0 IdTransazione, 5 Spunta,
        ' 7 to 10 the deposit and withdrawal amounts, 11 and 12 DValuta and AValuta, 13 SaldoDare,
        ' 14 SaldoAvere, 15 TassoReport, 16 to 23 the id columns, then Comp, Field and badge as
        ' the last three. Adding or moving a field shifts every index-based setting.
        sql = "select IdTransazione,"
        sql = sql & vbCrLf & "  gruppicoge.budgetitem ,"
        sql = sql & vbCrLf & "  conti.nomeconto ,"
        sql = sql & vbCrLf & "  contatti.NomeSocietà ,"
        sql = sql & vbCrLf & "  TitoloBreve ,"
        ' Spunta is cast to Bit so the grid binds it as a Boolean and draws a check box.
        sql = sql & vbCrLf & " Cast (( " & NomeTabellaGv & ".Spunta) as Bit) " & "As Spunta ,"
        sql = sql & vbCrLf & "  valute.descrizione ,"
        sql = sql & vbCrLf & "  ImportoDepositi  ,"
        sql = sql & vbCrLf & "  ImportoPrelievi  ,"
        sql = sql & vbCrLf & "  EuroDepositi ,"
        sql = sql & vbCrLf & "  EuroPrelievi , "
        sql = sql & vbCrLf & "  DValuta ,"
        sql = sql & vbCrLf & "  AValuta , "
        sql = sql & vbCrLf & "  SaldoDare,"
        sql = sql & vbCrLf & "  SaldoAvere,"
        sql = sql & vbCrLf & "  TassoReport,  "

        sql = sql & vbCrLf & NomeTabellaGv & ".IdProgetto  ,"
        sql = sql & vbCrLf & NomeTabellaGv & ".idgruppo ,"
        sql = sql & vbCrLf & NomeTabellaGv & ".IDConto,"
        sql = sql & vbCrLf & NomeTabellaGv & ".IDContatto ,"
        sql = sql & vbCrLf & NomeTabellaGv & ".IdValuta,"
        sql = sql & vbCrLf & NomeTabellaGv & ".idprogettorendiconto ,"
        sql = sql & vbCrLf & NomeTabellaGv & ".IdSedeCompetenza,"
        sql = sql & vbCrLf & NomeTabellaGv & ".IdSedeAmm,"

        sql = sql & vbCrLf & " E.città as Comp,"
        sql = sql & vbCrLf & " EE.città as Field,"
        sql = sql & vbCrLf & NomeTabellaGv & ".badge"
        sql = sql & vbCrLf & " from "
        sql = sql & vbCrLf & NomeTabellaGv
        ' The inner joins drop any work row whose account, group, currency, either site or
        ' reporting project has no match. Only the contact is a left join, so NomeSocietà may be
        ' null.
        sql = sql & vbCrLf & "  inner join conti on "
        sql = sql & NomeTabellaGv & ".idconto = conti.idconto"
        sql = sql & vbCrLf & "  left join contatti on "
        sql = sql & NomeTabellaGv & ".idcontatto = contatti.idcontatto"
        sql = sql & vbCrLf & "  inner join gruppicoge on "
        sql = sql & NomeTabellaGv & ".idgruppo = gruppicoge.idgruppo"
        sql = sql & vbCrLf & "  inner join valute on "
        sql = sql & NomeTabellaGv & ".idValuta = valute.id"
        sql = sql & vbCrLf & "  inner join Elencosedi E on "
        sql = sql & NomeTabellaGv & ".idsedecompetenza = E.idsede"
        sql = sql & vbCrLf & "  inner join Elencosedi EE on "
        sql = sql & NomeTabellaGv & ".idsedeAmm = EE.idsede"
        sql = sql & vbCrLf & "  inner join Progetti PR on "
        sql = sql & NomeTabellaGv & ".idprogettorendiconto = PR.id"
        sql = sql & vbCrLf & " order by "
        sql = sql & vbCrLf & "  gruppicoge.budgetitem ,"
        sql = sql & vbCrLf & "  conti.nomeconto ,"
        sql = sql & vbCrLf & "  contatti.NomeSocietà , "
        sql = sql & vbCrLf & "  TitoloBreve"

        ApriDbSede.Stringa = PosDgv1GV
        Apri_Cs()

        Dim TbDataGridGV As New DataTable
        Command01GV = cs.CreateCommand
        Command01GV.CommandText = sql
        StringaExportDataGridGV = Command01GV.CommandText
        TbDataGridGV.Clear()
        'Carica il comando nella data table 1 
        TbDataGridGV.Load(Command01GV.ExecuteReader)
        Command01GV.Dispose()
        DataGridGV.InitializeLifetimeService()
        'carica la data table sulla source 1 
        Dim source1 As New BindingSource(TbDataGridGV, Nothing)
        DataGridGV.ReadOnly = False
        DataGridGV.DataSource = source1

        If Not DataGridGV.DataSource Is Nothing Then
            For Each column As DataGridViewColumn In DataGridGV.Columns
                ' Each header cell is replaced by an auto-filter header cell built from the
                ' existing one.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 12.2F, GraphicsUnit.Pixel)
            Next
        End If
        DataGridGV.RowTemplate.Height = 18
        ' The connection is closed once the data is loaded; from here on the grid works only on
        ' the DataTable.
        Cs_close(cs, Command01GV)
        ' Every column starts light yellow. Columns 13 and 14 then get a LightCyan style, and
        ' column 5 gets the same colour at the end, so the cyan columns are the ones the user can
        ' change.
        For i = 0 To DataGridGV.Columns.Count - 1
            DataGridGV.Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
        Next
        Dim dgvCellStyle As New DataGridViewCellStyle
        dgvCellStyle.BackColor = Color.LightCyan
        DataGridGV.Columns(13).DefaultCellStyle = dgvCellStyle
        DataGridGV.Columns(14).DefaultCellStyle = dgvCellStyle
        DataGridGV.ReadOnly = False
        On Error Resume Next
        ' Only Spunta (5), SaldoDare (13) and SaldoAvere (14) are left editable; every other
        ' column is read-only.
        For i = 0 To 4
            DataGridGV.Columns(i).ReadOnly = True
        Next
        For i = 5 To 5
            DataGridGV.Columns(i).ReadOnly = False
        Next
        For i = 6 To 12
            DataGridGV.Columns(i).ReadOnly = True
        Next
        For i = 13 To 14
            DataGridGV.Columns(i).ReadOnly = False
        Next
        For i = 15 To DataGridGV.Columns.Count - 1
            DataGridGV.Columns(i).ReadOnly = True
        Next
        DataGridGV.Columns(0).Visible = False
        DataGridGV.Columns(1).Width = 90
        DataGridGV.Columns(2).Width = 200
        DataGridGV.Columns(3).Width = 200
        DataGridGV.Columns(5).Width = 70
        DataGridGV.Columns(7).Width = 100
        DataGridGV.Columns(8).Width = 100
        DataGridGV.Columns(9).Width = 100
        DataGridGV.Columns(10).Width = 100
        ' With this query, Count-2 and Count-1 are Field and badge; both are widened again to 120
        ' below.
        DataGridGV.Columns(DataGridGV.Columns.Count - 2).Width = 50
        DataGridGV.Columns(DataGridGV.Columns.Count - 1).Width = 50
        ' Columns 7 to 10 are relabelled as Dare/Avere balances in currency and in euro, and
        ' columns 13 and 14 as ledger Dare/Avere.
        Me.DataGridGV.Columns(7).HeaderText = "Saldo D Val"
        Me.DataGridGV.Columns(8).HeaderText = "Saldo A Val"
        Me.DataGridGV.Columns(9).HeaderText = "Saldo D €"
        Me.DataGridGV.Columns(10).HeaderText = "Saldo A €"
        Me.DataGridGV.Columns(13).HeaderText = "G/Conto Dare"
        Me.DataGridGV.Columns(14).HeaderText = "G/Conto Avere"
        ' With 27 columns this hides 16 through 23, the id columns, and leaves Comp, Field and
        ' badge visible at the end.
        For i = 16 To DataGridGV.Columns.Count - 4
            DataGridGV.Columns(i).Visible = False
        Next
        For i = DataGridGV.Columns.Count - 2 To DataGridGV.Columns.Count - 1
            DataGridGV.Columns(i).Width = 120
        Next
        ' Amounts get two decimals with digit grouping and are right-aligned, so 1234.5 shows as
        ' 1,234.50 with the culture's separators.
        For i = 7 To 10
            DataGridGV.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGridGV.Columns(i).Width = 100
            DataGridGV.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        For i = 13 To 14
            DataGridGV.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGridGV.Columns(i).Width = 100
            DataGridGV.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        ' DValuta and AValuta are formatted but hidden.
        For i = 11 To 12
            DataGridGV.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGridGV.Columns(i).Visible = False
            DataGridGV.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next i
        ' TassoReport shows six decimals, so 1.1 appears as 1.100000.
        For i = 15 To 15
            DataGridGV.Columns(i).DefaultCellStyle.Format = "#,##0.000000"
            DataGridGV.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        Next
        DataGridGV.Columns(5).ReadOnly = False
        DataGridGV.Columns(5).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        DataGridGV.Columns(5).DefaultCellStyle.BackColor = Color.LightCyan
        On Error Resume Next
        ' The saved position is restored: the grid scrolls back, the top visible row and row 0 are
        ' deselected, and only the saved row is selected. If the saved index no longer exists, the
        ' error is skipped and no row is selected.
        PosDgv1GV = D1
        PosStart1GV = Start1
        If (IsNothing.IsNt(PosDgv1GV)) = False Then
            DataGridGV.FirstDisplayedScrollingRowIndex = PosStart1GV
            DataGridGV.Rows(DataGridGV.FirstDisplayedScrollingRowIndex).Selected = False
            DataGridGV.Rows(0).Selected = False
            DataGridGV.Rows(PosDgv1GV).Selected = True
        End If

    End Sub

    ''' <summary>
    ''' Does nothing when ApriDbSede.Errore is set. Otherwise it clears C_Progetto and N_RigaGV,
    ''' sets DcProgettoL to "Seleziona", deletes every row of the work table and gives DcProgettoL
    ''' focus, so the next RidimensionaGV shows an empty grid.
    ''' </summary>
    Private Sub Prepara_inserimentoGV()
        If ApriDbSede.Errore Then
            Exit Sub
        End If

        C_Progetto = 0

        DcProgettoL.Text = "Seleziona"
        N_RigaGV = 0
        EseguiSqlComm("delete from " & NomeTabellaGv)
        On Error Resume Next
        DcProgettoL.Focus()
    End Sub
    ''' <summary>
    ''' Records the position first. A click on a SaldoDare or SaldoAvere cell opens it for editing
    ''' at once with its content selected; a click on Spunta stores the toggled value and reloads.
    ''' </summary>
    Private Sub DataGridGV_CellMouseClick(ByVal sender1 As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DataGridGV.CellMouseClick
        On Error Resume Next
        If DataGridGV Is Nothing Then Exit Sub
        If (IsNothing.IsNt(DataGridGV.Rows.Count)) Then Exit Sub
        If e.RowIndex < 0 Then Exit Sub
        PosStart1GV = DataGridGV.FirstDisplayedScrollingRowIndex
        PosDgv1GV = DataGridGV.CurrentRow.Index

        Dim nColName As String = DataGridGV.Columns.Item(e.ColumnIndex).Name
        sql = sql & vbCrLf & "  SaldoDare,"
        sql = sql & vbCrLf & "  SaldoAvere,"
        ' Names are compared in lower case, so the casing of the column name does not matter.
        If LCase(nColName) = LCase("SaldoDare") Or LCase(nColName) = LCase("SaldoAvere") Then
            DataGridGV.BeginEdit(True)
        ElseIf LCase(nColName) = LCase("Spunta") Then

            Dim Tmskr As Integer
            Tmskr = ControllaCheckCell(DataGridGV, e.ColumnIndex)

            ' The record is found by IdTransazione rather than by grid position, so sorting or
            ' filtering the grid does not change which record is updated.
            N_RigaGV = (DataGridGV.Rows(DataGridGV.CurrentRow.Index).Cells("IdTransazione").Value)
            ' The value from ControllaCheckCell is negated before it is stored: -1 is written as
            ' 1, and 0 stays 0.
            Tmskr = Tmskr * -1
            sql = "update " & NomeTabellaGv & " set spunta = " & Tmskr
            sql = sql & vbCrLf & "  where IdTransazione = " & N_RigaGV
            cn.Execute(sql)
            ' The reload makes the tick shown match what was stored, and CalcolaTotaliGV then
            ' recomputes the totals.
            ApriDbSede.Stringa = PosDgv1GV
            RidimensionaGV()
            CalcolaTotaliGV()
        End If
    End Sub
    ''' <summary>
    ''' Before an edit, this records the position, keeps the record id in C_RigaGV and keeps the
    ''' cell's old value in SalvaValore. CellEndEdit relies on C_RigaGV to find the record to
    ''' update.
    ''' </summary>
    Private Sub DataGridGV_CellBeginEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellCancelEventArgs) Handles DataGridGV.CellBeginEdit
        PosStart1GV = DataGridGV.FirstDisplayedScrollingRowIndex
        PosDgv1GV = 0
        PosDgv1GV = DataGridGV.CurrentRow.Index

        C_RigaGV = DataGridGV.Rows(DataGridGV.CurrentRow.Index).Cells("IdTransazione").Value
        Dim Aggiorna As String
        Aggiorna = DataGridGV.Columns.Item(e.ColumnIndex).Name
        On Error Resume Next
        SalvaValore = DataGridGV.Rows(PosDgv1GV).Cells(Aggiorna).Value
    End Sub
    ''' <summary>
    ''' Writes the edited value back to the work table, then reloads the grid.
    ''' </summary>
    Private Sub DataGridGV_CellEndEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridGV.CellEndEdit
        If DataGridGV Is Nothing Then Exit Sub
        If (IsNothing.IsNt(DataGridGV.Rows.Count)) Then Exit Sub
        PosStart1GV = DataGridGV.FirstDisplayedScrollingRowIndex
        PosDgv1GV = DataGridGV.CurrentRow.Index
        ' Ends here when IsNothing.IsNt flags the row's IdTransazione, so no update is attempted.
        If IsNothing.IsNt(DataGridGV.Rows(PosDgv1GV).Cells("IdTransazione").Value) Then Exit Sub
        Dim Aggiorna As String
        Dim soldo As String
        Aggiorna = DataGridGV.Columns.Item(e.ColumnIndex).Name
        On Error Resume Next
        soldo = DataGridGV.Rows(PosDgv1GV).Cells(Aggiorna).Value
        ' From here, any runtime error jumps to L0, whose Resume Next continues at the statement
        ' after the failing one. A bad value therefore skips that step instead of stopping the
        ' save and reload.
        On Error GoTo L0
        ' "." is turned into the culture's decimal separator before conversion. Where that
        ' separator is ",", "12.5" becomes "12,5" and converts to 12.5, instead of the dot being
        ' read as a thousands separator.
        If IsNumeric(soldo) Then
            soldo = Replace(soldo, ".", System.Globalization.CultureInfo.CurrentCulture.NumberFormat.NumberDecimalSeparator)
            Dim dbl As Double = CDbl(soldo)
            soldo = CStr(dbl)
        End If
        sql = sql & vbCrLf & " ,  [SaldoDare] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [SaldoAvere] [Decimal] (18,2)  NULL "
        sql = sql & vbCrLf & " ,  [TassoReport] [Decimal] (18,6)  NULL "
        ' Like with no wildcard characters compares the whole name, so each branch matches exactly
        ' one column.
        If Aggiorna Like "SaldoDare" Then
            Dim valoreDare As Double = CDbl(soldo)
            ' Each branch opens a one-field recordset on the edited record with ADO cursor type 1
            ' (keyset) and lock type 2 (pessimistic), so the field can be written. It sets the
            ' converted number, commits with Update and closes. rrcd1 is shared, so it has to be
            ' closed before the next save opens it.
            With rrcd1
                sql = "Select  " & Aggiorna & " from " & NomeTabellaGv & ""
                sql = sql & vbCrLf & " where  IdTransazione=" & C_RigaGV
                .Open(sql, cn, 1, 2)
                .Fields(0).Value = valoreDare
                .Update()
                .Close()
            End With

        ElseIf Aggiorna Like "SaldoAvere" Then
            Dim valoreAvere As Double = CDbl(soldo)
            With rrcd1
                sql = "Select  " & Aggiorna & " from " & NomeTabellaGv & ""
                sql = sql & vbCrLf & " where  IdTransazione=" & C_RigaGV
                .Open(sql, cn, 1, 2)
                .Fields(0).Value = valoreAvere
                .Update()
                .Close()
            End With
        ElseIf Aggiorna Like "TassoReport" Then
            Dim TassoReport As Double = CDbl(soldo)
            With rrcd1
                sql = "Select  " & Aggiorna & " from " & NomeTabellaGv & ""
                sql = sql & vbCrLf & " where  IdTransazione=" & C_RigaGV
                .Open(sql, cn, 1, 2)
                .Fields(0).Value = TassoReport
                .Update()
                .Close()
            End With
        End If
        ' After the reload, the position is read again from the rebuilt grid.
        RidimensionaGV()
        PosStart1GV = DataGridGV.FirstDisplayedScrollingRowIndex
        PosDgv1GV = 0
        PosDgv1GV = DataGridGV.CurrentRow.Index
        ' Exit Sub keeps the normal path from falling into the error label.
        Exit Sub
L0:
        Resume Next

    End Sub
    ''' <summary>
    ''' Records the position and record id, and keeps the entered cell's value in SalvaValore, which
    ''' is cleared first and stays empty when the cell holds DBNull.
    ''' </summary>
    Private Sub DataGridGV_CellEnter(sender As Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridGV.CellEnter
        If (IsNothing.IsNt(DataGridGV.Rows.Count)) Then Exit Sub
        PosStart1GV = DataGridGV.FirstDisplayedScrollingRowIndex
        PosDgv1GV = 0
        PosDgv1GV = DataGridGV.CurrentRow.Index
        C_RigaGV = DataGridGV.Rows(DataGridGV.CurrentRow.Index).Cells("IdTransazione").Value
        Dim Aggiorna As String
        Aggiorna = DataGridGV.Columns.Item(e.ColumnIndex).Name
        SalvaValore = ""
        If IsDBNull(DataGridGV.Rows(PosDgv1GV).Cells(Aggiorna).Value) = False Then
            SalvaValore = DataGridGV.Rows(PosDgv1GV).Cells(Aggiorna).Value
        End If
    End Sub
    ''' <summary>
    ''' Every key release records the position before acting on the key.
    ''' </summary>
    Private Sub DataGridGV_KeyUp(eventSender As Object, eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGridGV.KeyUp
        On Error Resume Next
        If DataGridGV Is Nothing Then Exit Sub
        PosStart1GV = DataGridGV.FirstDisplayedScrollingRowIndex
        PosDgv1GV = DataGridGV.CurrentRow.Index
        If eventArgs.KeyCode = Keys.F12 Then
            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            DataGridGV.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGridGV.Rows
                r.Height = 19
            Next
        Else
            On Error Resume Next
            If (IsNothing.IsNt(DataGridGV.Rows.Count)) Then Exit Sub
            PosStart1GV = DataGridGV.FirstDisplayedScrollingRowIndex
            PosDgv1GV = 0
            PosDgv1GV = DataGridGV.CurrentRow.Index
            ' And binds tighter than Or, so this fires for Ctrl+[ or for F3 alone. Both show the
            ' help text for the Ctrl+Z and Ctrl+X shortcuts.
            If eventArgs.Control And eventArgs.KeyCode = Keys.OemOpenBrackets Or eventArgs.KeyCode = Keys.F3 Then
                MsgBox(S_InfoCtrlZ_SelectAll & vbCrLf & S_InfoCtrlX_UnSelectAll)
            ElseIf eventArgs.Control And eventArgs.KeyCode = Keys.X Then
                If MsgBox(S_Ask_UnFlagtAll, MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.No Then Exit Sub
                C_rig = 0
                ' The loop ends when C_rig reaches Rows.Count. Under On Error Resume Next, a
                ' failing update for one row is skipped and the loop goes on.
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
                TDareGV.Text = FormatNumber(0, 2)
                TAvereGV.Text = FormatNumber(0, 2)
                SaldoGV.Text = FormatNumber(0, 2)
                BalanceGV.Text = FormatNumber(0, 2)
                CalcolaTotaliGV()
            ElseIf eventArgs.Control And eventArgs.KeyCode = Keys.Z Then
                If MsgBox(S_Ask_FlagAll, MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.No Then Exit Sub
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
                TDareGV.Text = FormatNumber(0, 2)
                TAvereGV.Text = FormatNumber(0, 2)
                SaldoGV.Text = FormatNumber(0, 2)
                BalanceGV.Text = FormatNumber(0, 2)
                CalcolaTotaliGV()
            End If
        End If
    End Sub
End Class
