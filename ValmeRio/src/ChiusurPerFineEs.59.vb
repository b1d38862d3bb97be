' Part of the ChiusurPerFineEs form that lists the rows of the table named by NomeTabellaCaONG in
' DataGridCaOng, lets the user flag them and keeps four summary text boxes in step.
' RidimensionaCaONG reloads the grid through a SqlClient command, while CalcolaTotaliCaOng reads
' the sums through the ADODB recordset rrcd1 on cn. Clicking a Sel or Loco cell, or pressing
' Ctrl+X or Ctrl+Z, runs UPDATE statements through EseguiSqlComm. It then calls CalcolaTotaliCaOng
' followed by RidimensionaCaONG, so totals and grid are rebuilt from the stored rows rather than
' from grid edits. Double-clicking a row passes its ids to the MovimentiFiltri_Pd form through
' shared variables and hides this form.
Imports System.Data.SqlClient
Imports ADODB
Partial Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form

    Private Sub CalcolaTotaliCaOng()
        ' Any failing query or field read is skipped, so a label whose query fails keeps the text
        ' it already had.
        On Error Resume Next


        Dim T As Double = 0

        ' Only these two labels are cleared up front; TEntering is cleared further down before its
        ' own query.
        TOneriSGSel.Text = FormatNumber(0, 2)
        TOneriSG.Text = FormatNumber(0, 2)

        With rrcd1

            ' First total: SaldoOneriE over the selected rows only (Sel = 1), shown in
            ' TOneriSGSel.
            sql = "select sum(SaldoOneriE) as dare from " & NomeTabellaCaONG
            sql = sql & vbCrLf & " WHERE Sel = 1 "
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            ' A SUM with no GROUP BY returns one row even when nothing matches, holding NULL; the
            ' IsDBNull test then leaves T at 0, so the label shows 0.00.
            If Not .EOF Then
                If Not IsDBNull(.Fields("dare").Value) Then T = .Fields("dare").Value
                TOneriSGSel.Text = FormatNumber(T, 2)
            End If

            .Close()
            ' T is reset before each query so that a NULL sum shows 0.00 instead of the previous
            ' total.
            T = 0
            sql = sql & vbCrLf & ",  [SaldoOneri] [Decimal] (18,2)  NULL "
            ' Same selected-rows filter, but on SaldoOneri instead of SaldoOneriE; the result goes
            ' to TOneriSGV.
            sql = "select sum(SaldoOneri) as dare from " & NomeTabellaCaONG
            sql = sql & vbCrLf & " WHERE Sel = 1 "
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not .EOF Then
                If Not IsDBNull(.Fields("dare").Value) Then T = .Fields("dare").Value
                TOneriSGV.Text = FormatNumber(T, 2)
            End If

            .Close()

            T = 0
            ' No WHERE here: SaldoOneriE over every row, so TOneriSGSel is the selected part of
            ' TOneriSG, e.g. rows of 100 (Sel 1) and 50 (Sel 0) give 100.00 and 150.00.
            sql = "select sum(SaldoOneriE) as dare from " & NomeTabellaCaONG
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsDBNull(.Fields("dare").Value) Then T = .Fields("dare").Value
                TOneriSG.Text = FormatNumber(T, 2)
            End If
            .Close()


            TEntering.Text = 0

            T = 0
            ' SaldoEnterE is summed over all rows regardless of Sel.
            sql = "select sum(SaldoEnterE) as dare from " & NomeTabellaCaONG
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If Not IsDBNull(.Fields("dare").Value) Then T = .Fields("dare").Value
                TEntering.Text = FormatNumber(T, 2)
            End If
            .Close()
        End With

    End Sub
    ''' <summary>
    ''' Reloads DataGridCaOng from scratch; the inner joins with Conti, Progetti and ElencoSedi
    ''' leave out any row whose account, project or seat id has no match there.
    ''' </summary>
    Private Sub RidimensionaCaONG()

        ' Errors in the query and binding steps show the message, save the SQL text via
        ' SalvaInTxtComando and resume with the next statement.
        On Error GoTo errore

        ' The order of this select list fixes the grid column indexes used below: 0 Sel, 1 Loco, 2
        ' Città, 3 TitoloBreve, 4 IsoValuta, 5 ContoReport, 6 NomeConto, 7 to 12 the six amounts,
        ' 13 onward the ids. Adding or moving a column shifts every header, width and format.
        sql = "SELECT "
        sql = sql & vbCrLf & " T.Sel"
        sql = sql & vbCrLf & ", T.Loco   "
        sql = sql & vbCrLf & " ,E.Città"
        sql = sql & vbCrLf & " ,P.TitoloBreve"
        sql = sql & vbCrLf & " , T.IsoValuta"
        sql = sql & vbCrLf & " , C.ContoReport"
        sql = sql & vbCrLf & " , C.NomeConto"
        sql = sql & vbCrLf & " , SaldoOneri"
        sql = sql & vbCrLf & " , SaldoOneriE"
        sql = sql & vbCrLf & " , GrandTot "
        sql = sql & vbCrLf & " , GrandTotE"
        sql = sql & vbCrLf & " , SaldoEnter"
        sql = sql & vbCrLf & " , SaldoEnterE"
        ' These id columns end up hidden, but the click handlers read them from the grid rows by
        ' these names, IdRiga included.
        sql = sql & vbCrLf & " ,T.IdProgetto  "
        sql = sql & vbCrLf & " ,T.IdSedeCompetenza "
        sql = sql & vbCrLf & " ,T.IdContoOneri  "
        sql = sql & vbCrLf & " ,T.Id as IdRiga"


        sql = sql & vbCrLf & " FROM " & NomeTabellaCaONG & " AS T"
        sql = sql & vbCrLf & " INNER Join Conti C on C.IdConto = T.idcontoOneri"
        sql = sql & vbCrLf & " INNER Join Progetti P   on P.Id = T.idprogetto"
        sql = sql & vbCrLf & " INNER Join ElencoSedi E on E.IdSede = T.IdSedeCompetenza"

        sql = sql & vbCrLf & " ORDER BY"
        sql = sql & vbCrLf & "  E.Città"
        sql = sql & vbCrLf & " , P.TitoloBreve"
        sql = sql & vbCrLf & " , T.IsoValuta"
        sql = sql & vbCrLf & " , C.ContoReport"


        Apri_Cs()

        ' CommandCPO runs on the connection opened by Apri_Cs, and its SQL text is also kept in
        ' StringaExportCPO1.
        CommandCPO = cs.CreateCommand
        CommandCPO.CommandText = sql
        StringaExportCPO1 = CommandCPO.CommandText

        ' Righe is emptied and refilled from the reader on every reload, so the grid shows the
        ' table as it is now.
        Righe.Clear()
        Righe.Load(CommandCPO.ExecuteReader())
        CommandCPO.Dispose()
        DataGridCaOng.InitializeLifetimeService()
        Dim bindingSource1 As New BindingSource


        ' The grid is bound through a new BindingSource on each reload.
        bindingSource1.DataSource = Righe
        DataGridCaOng.ReadOnly = False

        DataGridCaOng.DataSource = bindingSource1

        If Not DataGridCaOng.DataSource Is Nothing Then
            For Each column As DataGridViewColumn In DataGridCaOng.Columns
                ' Each header cell is replaced by a DataGridViewAutoFilterColumnHeaderCell built
                ' from the existing one; this runs after binding because only then do the columns
                ' exist.
                column.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(column.HeaderCell)
                column.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 12.2, GraphicsUnit.Pixel)

            Next
        End If
        With DataGridCaOng
            .AutoResizeColumns()
            .RowTemplate.Height = 18

        End With
        ' The connection and command are closed once the rows sit in Righe; the grid works on
        ' Righe from here on.
        Cs_close(cs, CommandCPO)
        DataGridCaOng.ReadOnly = False

        ' From here on, errors are silently skipped, so a grid with fewer columns than the indexes
        ' below just leaves the missing ones unstyled.
        On Error Resume Next

        With DataGridCaOng
            ' Sel and Loco (columns 0 and 1) are white and the rest light yellow; every column is
            ' left editable.
            For i = 0 To 1
                .Columns(i).DefaultCellStyle.BackColor = Color.White
                .Columns(i).ReadOnly = False
            Next
            For i = 2 To .Columns.Count - 1
                .Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
                .Columns(i).ReadOnly = False

            Next
            .Refresh()
        End With

        With DataGridCaOng
            ' Column 1 (Loco) keeps its field name as header, and columns 5 and 6 both read
            ' B.Line.
            .Columns(0).HeaderText = "Sel"
            .Columns(2).HeaderText = "Sede"
            .Columns(3).HeaderText = "Progetto"
            .Columns(4).HeaderText = "Val Report"
            .Columns(5).HeaderText = "B.Line"
            .Columns(6).HeaderText = "B.Line"
            .Columns(7).HeaderText = "Oneri"
            .Columns(8).HeaderText = "Oneri Euro"
            .Columns(9).HeaderText = "Saldo"
            .Columns(10).HeaderText = "Saldo Euro"
            .Columns(11).HeaderText = "Saldo Reg."
            .Columns(12).HeaderText = "Saldo Reg.Euro"

            .Columns(0).Width = 50
            .Columns(1).Width = 50
            .Columns(2).Width = 140

            .Columns(3).Width = 220

            .Columns(4).Width = 50
            .Columns(5).Width = 90
            .Columns(6).Width = 250


            For i = 7 To 12

                ' The six amount columns use the two-decimal thousands format, e.g. 1234.5 shows
                ' as 1,234.50 under an English culture, right aligned.
                .Columns(i).DefaultCellStyle.Format = "#,##0.00"
                .Columns(i).Width = 120
                .Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            Next


            ' Everything after the amounts, that is, the id columns, is hidden.
            For i = 13 To .Columns.Count - 1

                .Columns(i).Visible = False

            Next


        End With

        Exit Sub
errore:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)

        ' Resume Next continues after the failing statement, so one failure does not stop the rest
        ' of the setup.
        Resume Next

    End Sub

    ''' <summary>
    ''' Writes the Sel or Loco flag of the clicked row to the table, then rebuilds the totals and
    ''' the grid.
    ''' </summary>
    Private Sub DataGridCaOng_CellMouseClick(sender As Object, e As DataGridViewCellMouseEventArgs) Handles DataGridCaOng.CellMouseClick

        On Error Resume Next

        If DataGridCaOng Is Nothing Then Exit Sub
        If IsNt(DataGridCaOng.Rows.Count) Then Exit Sub
        Dim ValoreSel As Integer

        Dim Colonna As String = DataGridCaOng.Columns(e.ColumnIndex).Name

        ' Only the two flag columns and real rows react; RowIndex is -1 on the header.
        If Not (Colonna = "Sel" Or Colonna = "Loco") Then Exit Sub
        If e.RowIndex < 0 Then Exit Sub
        ' The scroll position and the current row go into the shared PosStartCaONG and
        ' PosDgvCaONG; the row ids are then read from the current row, not from e.RowIndex.
        PosStartCaONG = DataGridCaOng.FirstDisplayedScrollingRowIndex
        PosDgvCaONG = DataGridCaOng.CurrentRow.Index

        ValoreSel = ControllaCheckCell(DataGridCaOng, e.ColumnIndex)

        Dim IdRiga As Object = DataGridCaOng.Rows(PosDgvCaONG).Cells("IdRiga").Value
        Dim IdProgetto As Object = DataGridCaOng.Rows(PosDgvCaONG).Cells("IdProgetto").Value

        ' A negative value from ControllaCheckCell is stored as 1, e.g. -1 becomes 1.
        If ValoreSel < 0 Then ValoreSel = 1

        ' The column name has been limited to Sel or Loco above; the row is found by its hidden
        ' IdRiga.
        sql = "update " & NomeTabellaCaONG & " set " & Colonna & " = " & ValoreSel
        sql = sql & vbCrLf & "  where Id = " & IdRiga

        EseguiSqlComm(sql)
        ' A Loco change covers the whole project: with IdProgetto 7 and value 1, every row of
        ' project 7 gets Loco = 1 and Progetti row 7 gets IncLoco = 1.
        If LCase(Colonna) = "loco" Then
            sql = "update " & NomeTabellaCaONG & " set " & Colonna & " = " & ValoreSel
            sql = sql & vbCrLf & "  where IdProgetto = " & IdProgetto

            EseguiSqlComm(sql)

            sql = "update Progetti set IncLoco  = " & ValoreSel
            sql = sql & vbCrLf & "  where Id = " & IdProgetto

            EseguiSqlComm(sql)
        End If

        IdRiga = 0
        ' Totals come first, then the grid reload, so both show the flags read back from the
        ' table.
        CalcolaTotaliCaOng()
        RidimensionaCaONG()
    End Sub

    ''' <summary>
    ''' Opens MovimentiFiltri_Pd for the current row, passing its project, account and seat ids
    ''' through shared variables.
    ''' </summary>
    Private Sub DataGridCaOng_DoubleClick(sender As Object, e As EventArgs) Handles DataGridCaOng.DoubleClick

        If DataGridCaOng Is Nothing Then Exit Sub

        On Error Resume Next

        If IsNt(DataGridCaOng.Rows.Count) Then Exit Sub


        PosStartCaONG = DataGridCaOng.FirstDisplayedScrollingRowIndex
        PosDgvCaONG = DataGridCaOng.CurrentRow.Index

        ' The shared ids are zeroed first, so a missing or empty cell leaves 0 or "" instead of a
        ' value from an earlier call; a cell lookup that fails is skipped by On Error Resume Next.
        Id_conto = 0
        Id_gruppoMastro = 0
        Id_Fornitore = 0
        N_Badge = ""
        Id_Progetto = 0
        Id_SedeAmm = 0
        Id_SedeCompetenza = 0
        Id_Valuta = 0
        If Not IsNt(DataGridCaOng.Rows(PosDgvCaONG).Cells("idprogetto").Value) Then Id_Progetto = DataGridCaOng.Rows(PosDgvCaONG).Cells("IDprogetto").Value
        If Not IsNt(DataGridCaOng.Rows(PosDgvCaONG).Cells("idContoOneri").Value) Then Id_conto = DataGridCaOng.Rows(PosDgvCaONG).Cells("idContoOneri").Value
        If Not IsNt(DataGridCaOng.Rows(PosDgvCaONG).Cells("IdSedeCompetenza").Value) Then Id_SedeCompetenza = DataGridCaOng.Rows(PosDgvCaONG).Cells("IdSedeCompetenza").Value
        If Not IsNt(DataGridCaOng.Rows(PosDgvCaONG).Cells("IdValuta").Value) Then Id_Valuta = DataGridCaOng.Rows(PosDgvCaONG).Cells("IdValuta").Value
        If Not IsNt(DataGridCaOng.Rows(PosDgvCaONG).Cells("Badge").Value) Then N_Badge = DataGridCaOng.Rows(PosDgvCaONG).Cells("Badge").Value

        Me.Cursor = Cursors.AppStarting

        ' The filter form gets the same date range as this form.
        MovimentiFiltri_Pd.DataInizio.Text = DataInizio.Text
        MovimentiFiltri_Pd.DataFine.Text = DataFine.Text

        MovimentiFiltri_Pd.Check10.CheckState = CheckState.Checked
        MovimentiFiltri_Pd.Check7.CheckState = CheckState.Checked
        MovimentiFiltri_Pd.Check15.CheckState = CheckState.Checked
        ' Check1 is set Unchecked here and Checked again below; the later assignment is the one
        ' that stays.
        MovimentiFiltri_Pd.Check1.CheckState = CheckState.Unchecked

        MovimentiFiltri_Pd.DataInizio.Text = DataInizio.Text
        MovimentiFiltri_Pd.DataFine.Text = DataFine.Text

        MovimentiFiltri_Pd.Check1.CheckState = CheckState.Checked
        MovimentiFiltri_Pd.Check5.CheckState = CheckState.Checked
        MovimentiFiltri_Pd.CheckBox2.CheckState = CheckState.Checked


        MovimentiFiltri_Pd.CheckBox1.CheckState = CheckState.Checked
        MovimentiFiltri_Pd.Check17.CheckState = CheckState.Unchecked

        MovimentiFiltri_Pd.CheckBox9.CheckState = CheckState.Unchecked

        ' This form is hidden only after LoadForm returns.
        LoadForm("MovimentiFiltri_Pd", True)
        Me.Cursor = Cursors.Default

        Me.Hide()
        ' The shared ids are cleared again so later code does not pick up this row's values.
        Id_conto = 0
        Id_gruppoMastro = 0
        Id_Fornitore = 0
        N_Badge = ""
        Id_Progetto = 0
        Id_SedeAmm = 0
        Id_SedeCompetenza = 0
        Id_Valuta = 0
    End Sub
    ''' <summary>
    ''' Grid shortcuts: F12 resets row height, Ctrl+[ or F3 shows help, Ctrl+X clears every flag and
    ''' Ctrl+Z sets every flag.
    ''' </summary>
    Private Sub DataGridCaOng_KeyUp(sender As Object, e As KeyEventArgs) Handles DataGridCaOng.KeyUp

        On Error Resume Next
        If DataGridCaOng Is Nothing Then Exit Sub

        PosStart1 = DataGridCaOng.FirstDisplayedScrollingRowIndex
        PosDgvCaONG = DataGridCaOng.CurrentRow.Index

        If e.KeyCode = Keys.F12 Then
            ' F12 puts the height of the rows shown, and of rows created later, back to 19.
            DataGridCaOng.RowTemplate.Height = 19
            For Each r As DataGridViewRow In DataGridCaOng.Rows
                r.Height = 19
            Next

            Exit Sub

        End If

        On Error Resume Next

        If IsNt(DataGridCaOng.Rows.Count) Then Exit Sub


        ' Ctrl+C stops here, so copying triggers nothing else.
        If e.KeyCode = Keys.C And e.Control Then Exit Sub

        PosStartCaONG = DataGridCaOng.FirstDisplayedScrollingRowIndex
        PosDgvCaONG = 0
        PosDgvCaONG = DataGridCaOng.CurrentRow.Index
        ' And binds tighter than Or, so this reads as (Ctrl and [) or F3, and F3 alone also shows
        ' the help.
        If e.Control And e.KeyCode = Keys.OemOpenBrackets Or e.KeyCode = Keys.F3 Then

            MsgBox(S_InfoCtrlZ_SelectAll & vbCrLf & S_InfoCtrlX_UnSelectAll)

            Exit Sub
        End If

        If e.Control And e.KeyCode = Keys.X Then
            If MsgBox(S_Ask_UnFlagtAll, vbQuestion + vbYesNo) = vbNo Then Exit Sub

            ' There is no WHERE, so after a Yes every row of the table is unflagged, including
            ' rows the joins keep out of the grid.
            sql = "update " & NomeTabellaCaONG & " set sel = 0 "
            EseguiSqlComm(sql)

            CalcolaTotaliCaOng()
            RidimensionaCaONG()

            Exit Sub
        End If
        If e.Control And e.KeyCode = Keys.Z Then
            If MsgBox(S_Ask_FlagAll, vbQuestion + vbYesNo) = vbNo Then Exit Sub

            ' Same for Ctrl+Z, which sets sel = 1 on every row; the totals and grid are then
            ' rebuilt as after Ctrl+X.
            sql = "update " & NomeTabellaCaONG & " set sel = 1 "
            EseguiSqlComm(sql)

            CalcolaTotaliCaOng()
            RidimensionaCaONG()

            Exit Sub
        End If

    End Sub

End Class
