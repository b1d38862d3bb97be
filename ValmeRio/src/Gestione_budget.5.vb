' Builds a one-row totals query over the per-machine table TmpRevision plus NomePc and shows its
' result in DataGrid2 under DataGrid1. The select list changes with the report currency from
' F_ValutaReport and with the revision number in revisione. Every branch yields the same number of
' columns in a fixed order. The result is bound to DataGrid2, and visibility, width, alignment and
' format are then copied from DataGrid1 by column index. DataGrid1 must therefore already be laid
' out with a matching column order before this runs.
Partial Friend Class Gestione_budget
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rebuilds the shared sql string from scratch, runs it and rebinds DataGrid2, replacing
    ''' whatever it showed before. Because the query sums with no GROUP BY, it returns exactly one
    ''' row even when the table is empty; the sums are then NULL.
    ''' </summary>
    Private Sub RidimensionaTotali()
        ' The first five columns are constant placeholders (two zeros, three empty strings). They
        ' keep later sums at the same positions as the matching columns in DataGrid1, whose
        ' leading columns hold per-row descriptive data.
        sql = "Select "
        sql = sql & vbNewLine & " 0,"
        sql = sql & vbNewLine & " 0,"
        sql = sql & vbNewLine & " '',"
        sql = sql & vbNewLine & " '',"
        sql = sql & vbNewLine & " '',"

        ' The 1001 test is repeated in three Select blocks below. They must stay in agreement, or
        ' the column positions stop lining up with DataGrid1.
        Dim Valuta As Double = F_ValutaReport(C_Progetto)

        ' Column six is the budget total for the chosen revision. Revisions 1 to 5 map to
        ' BudgetRevised1..5 in both currencies. Revision 0, or any other number, falls back to
        ' budgetapproved when the currency is 1001 and to budgetproposal otherwise. For example,
        ' revisione = 7 in a non-1001 report sums budgetproposal.
        Select Case Valuta
            Case 1001
                ' revisione.Text is compared with integers, so the text is converted to a number
                ' before each test.
                If revisione.Text = 0 Then
                    sql = sql & vbNewLine & "  cast(sum(budgetapproved) as decimal (18,2)) as budgetapproved,"
                ElseIf revisione.Text = 1 Then
                    sql = sql & vbNewLine & "  cast(sum(BudgetRevised1) as decimal (18,2)) as BudgetRevised1,"
                ElseIf revisione.Text = 2 Then
                    sql = sql & vbNewLine & "  cast(sum(BudgetRevised2) as decimal (18,2)) as BudgetRevised2,"
                ElseIf revisione.Text = 3 Then
                    sql = sql & vbNewLine & "  cast(sum(BudgetRevised3) as decimal (18,2)) as BudgetRevised3,"
                ElseIf revisione.Text = 4 Then
                    sql = sql & vbNewLine & "  cast(sum(BudgetRevised4) as decimal (18,2)) as BudgetRevised4,"
                ElseIf revisione.Text = 5 Then
                    sql = sql & vbNewLine & "  cast(sum(BudgetRevised5) as decimal (18,2)) as BudgetRevised5,"
                Else
                    sql = sql & vbNewLine & "  cast(sum(budgetapproved) as decimal (18,2)) as budgetapproved,"
                End If
            Case Else
                If revisione.Text = 0 Then
                    sql = sql & vbNewLine & "  cast(sum(budgetproposal) as decimal (18,2)) as budgetproposal,"
                ElseIf revisione.Text = 1 Then
                    sql = sql & vbNewLine & "  cast(sum(BudgetRevised1) as decimal (18,2)) as BudgetRevised1,"
                ElseIf revisione.Text = 2 Then
                    sql = sql & vbNewLine & "  cast(sum(BudgetRevised2) as decimal (18,2)) as BudgetRevised2,"
                ElseIf revisione.Text = 3 Then
                    sql = sql & vbNewLine & "  cast(sum(BudgetRevised3) as decimal (18,2)) as BudgetRevised3,"
                ElseIf revisione.Text = 4 Then
                    sql = sql & vbNewLine & "  cast(sum(BudgetRevised4) as decimal (18,2)) as BudgetRevised4,"
                ElseIf revisione.Text = 5 Then
                    sql = sql & vbNewLine & "  cast(sum(BudgetRevised5) as decimal (18,2)) as BudgetRevised5,"
                Else
                    sql = sql & vbNewLine & "  cast(sum(budgetproposal) as decimal (18,2)) as budgetproposal,"
                End If
        End Select

        ' Both branches emit the same 36 sums, in different group order. For 1001 the order is
        ' expenses, euroexpenses, budget; otherwise it is euroexpenses, budget, expenses. Each
        ' group has 12 columns, named _1_ and _2_ for periods 1 to 6. DataGrid1 is expected to use
        ' the same order for the same currency.
        Select Case Valuta
            Case 1001
                sql = sql & vbNewLine & "  Cast(SUM(expenses_1_1) as decimal (18,2)) as expenses_1_1,"
                sql = sql & vbNewLine & "  Cast(SUM(expenses_2_1) as decimal (18,2)) as expenses_2_1,"
                sql = sql & vbNewLine & "  Cast( SUM(expenses_1_2 ) as decimal (18,2)) as expenses_1_2,"
                sql = sql & vbNewLine & "  Cast( SUM(expenses_2_2) as decimal (18,2)) as expenses_2_2,"
                sql = sql & vbNewLine & "  Cast( SUM(expenses_1_3) as decimal (18,2)) as expenses_1_3,"
                sql = sql & vbNewLine & "  Cast( SUM(expenses_2_3) as decimal (18,2)) as expenses_2_3,"
                sql = sql & vbNewLine & "  Cast( SUM(expenses_1_4) as decimal (18,2)) as expenses_1_4,"
                sql = sql & vbNewLine & "  Cast( SUM(expenses_2_4) as decimal (18,2)) as expenses_2_4,"
                sql = sql & vbNewLine & "  Cast( SUM(expenses_1_5) as decimal (18,2)) as expenses_1_5,"
                sql = sql & vbNewLine & "  Cast( SUM(expenses_2_5) as decimal (18,2)) as expenses_2_5,"
                sql = sql & vbNewLine & "  Cast( SUM(expenses_1_6) as decimal (18,2)) as expenses_1_6,"
                sql = sql & vbNewLine & "  Cast( SUM(expenses_2_6) as decimal (18,2)) as expenses_2_6,"

                sql = sql & vbNewLine & "  Cast( SUM(euroexpenses_1_1) as decimal (18,2)) as euroexpenses_1_1,"
                sql = sql & vbNewLine & "  Cast( SUM(euroexpenses_2_1) as decimal (18,2)) as euroexpenses_2_1,"
                sql = sql & vbNewLine & "  Cast( SUM(euroexpenses_1_2) as decimal (18,2)) as euroexpenses_1_2,"
                sql = sql & vbNewLine & "  Cast( SUM(euroexpenses_2_2) as decimal (18,2)) as euroexpenses_2_2,"
                sql = sql & vbNewLine & "  Cast( SUM(euroexpenses_1_3) as decimal (18,2)) as euroexpenses_1_3,"
                sql = sql & vbNewLine & "  Cast( SUM(euroexpenses_2_3) as decimal (18,2)) as euroexpenses_2_3,"
                sql = sql & vbNewLine & "  Cast( SUM(euroexpenses_1_4) as decimal (18,2)) as euroexpenses_1_4,"
                sql = sql & vbNewLine & "  Cast( SUM(euroexpenses_2_4) as decimal (18,2)) as euroexpenses_2_4,"
                sql = sql & vbNewLine & "  Cast( SUM(euroexpenses_1_5) as decimal (18,2)) as euroexpenses_1_5,"
                sql = sql & vbNewLine & "  Cast( SUM(euroexpenses_2_5) as decimal (18,2)) as euroexpenses_2_5,"
                sql = sql & vbNewLine & "  Cast( SUM(euroexpenses_1_6) as decimal (18,2)) as euroexpenses_1_6,"
                sql = sql & vbNewLine & "  Cast( SUM(euroexpenses_2_6) as decimal (18,2)) as euroexpenses_2_6,"

                sql = sql & vbNewLine & "  Cast( SUM(budget_1_1) as decimal (18,2)) as budget_1_1,"
                sql = sql & vbNewLine & "  Cast( SUM(budget_2_1) as decimal (18,2)) as budget_2_1,"
                sql = sql & vbNewLine & "  Cast( SUM(budget_1_2) as decimal (18,2)) as budget_1_2,"
                sql = sql & vbNewLine & "  Cast( SUM(budget_2_2) as decimal (18,2)) as budget_2_2,"
                sql = sql & vbNewLine & "  Cast( SUM(budget_1_3) as decimal (18,2)) as budget_1_3,"
                sql = sql & vbNewLine & "  Cast( SUM(budget_2_3) as decimal (18,2)) as budget_2_3,"
                sql = sql & vbNewLine & "  Cast( SUM(budget_1_4) as decimal (18,2)) as budget_1_4,"
                sql = sql & vbNewLine & "  Cast( SUM(budget_2_4) as decimal (18,2)) as budget_2_4,"
                sql = sql & vbNewLine & "  Cast( SUM(budget_1_5) as decimal (18,2)) as budget_1_5,"
                sql = sql & vbNewLine & "  Cast( SUM(budget_2_5) as decimal (18,2)) as budget_2_5,"
                sql = sql & vbNewLine & "  Cast( SUM(budget_1_6) as decimal (18,2)) as budget_1_6,"
                sql = sql & vbNewLine & "  Cast( SUM(budget_2_6) as decimal (18,2)) as budget_2_6,"
                ' Eight filler values follow: six zeros, an empty string and a zero. They keep the
                ' count equal to the other branch, so the last budget sum and Rate land at the
                ' same positions in both cases.
                sql = sql & vbNewLine & "  0, "
                sql = sql & vbNewLine & "  0,"
                sql = sql & vbNewLine & "  0,"
                sql = sql & vbNewLine & "  0,"
                sql = sql & vbNewLine & "  0,"
                sql = sql & vbNewLine & "  0,"
                sql = sql & vbNewLine & "  '',"
                sql = sql & vbNewLine & "  0 "
                ' The closing budget column is the opposite one from column six. In 1001 mode this
                ' is budgetproposal, while column six holds budgetapproved at revision 0.
                sql = sql & vbNewLine & " , Cast( SUM(budgetproposal ) as decimal (18,2)) as budgetproposal"
            Case Else

                sql = sql & vbNewLine & "  Cast( SUM(euroexpenses_1_1) as decimal (18,2)) as euroexpenses_1_1,"
                sql = sql & vbNewLine & "  Cast( SUM(euroexpenses_2_1) as decimal (18,2)) as euroexpenses_2_1,"
                sql = sql & vbNewLine & "  Cast( SUM(euroexpenses_1_2) as decimal (18,2)) as euroexpenses_1_2,"
                sql = sql & vbNewLine & "  Cast( SUM(euroexpenses_2_2) as decimal (18,2)) as euroexpenses_2_2,"
                sql = sql & vbNewLine & "  Cast( SUM(euroexpenses_1_3) as decimal (18,2)) as euroexpenses_1_3,"
                sql = sql & vbNewLine & "  Cast( SUM(euroexpenses_2_3) as decimal (18,2)) as euroexpenses_2_3,"
                sql = sql & vbNewLine & "  Cast( SUM(euroexpenses_1_4) as decimal (18,2)) as euroexpenses_1_4,"
                sql = sql & vbNewLine & "  Cast( SUM(euroexpenses_2_4) as decimal (18,2)) as euroexpenses_2_4,"
                sql = sql & vbNewLine & "  Cast( SUM(euroexpenses_1_5) as decimal (18,2)) as euroexpenses_1_5,"
                sql = sql & vbNewLine & "  Cast( SUM(euroexpenses_2_5) as decimal (18,2)) as euroexpenses_2_5,"
                sql = sql & vbNewLine & "  Cast( SUM(euroexpenses_1_6) as decimal (18,2)) as euroexpenses_1_6,"
                sql = sql & vbNewLine & "  Cast( SUM(euroexpenses_2_6) as decimal (18,2)) as euroexpenses_2_6,"

                sql = sql & vbNewLine & "  Cast( SUM(budget_1_1) as decimal (18,2)) as budget_1_1,"
                sql = sql & vbNewLine & "  Cast( SUM(budget_2_1) as decimal (18,2)) as budget_2_1,"
                sql = sql & vbNewLine & "  Cast( SUM(budget_1_2) as decimal (18,2)) as budget_1_2,"
                sql = sql & vbNewLine & "  Cast( SUM(budget_2_2) as decimal (18,2)) as budget_2_2,"
                sql = sql & vbNewLine & "  Cast( SUM(budget_1_3) as decimal (18,2)) as budget_1_3,"
                sql = sql & vbNewLine & "  Cast( SUM(budget_2_3) as decimal (18,2)) as budget_2_3,"
                sql = sql & vbNewLine & "  Cast( SUM(budget_1_4) as decimal (18,2)) as budget_1_4,"
                sql = sql & vbNewLine & "  Cast( SUM(budget_2_4) as decimal (18,2)) as budget_2_4,"
                sql = sql & vbNewLine & "  Cast( SUM(budget_1_5) as decimal (18,2)) as budget_1_5,"
                sql = sql & vbNewLine & "  Cast( SUM(budget_2_5) as decimal (18,2)) as budget_2_5,"
                sql = sql & vbNewLine & "  Cast( SUM(budget_1_6) as decimal (18,2)) as budget_1_6,"
                sql = sql & vbNewLine & "  Cast( SUM(budget_2_6) as decimal (18,2)) as budget_2_6,"

                sql = sql & vbNewLine & "  Cast(SUM(expenses_1_1) as decimal (18,2)) as expenses_1_1,"
                sql = sql & vbNewLine & "  Cast(SUM(expenses_2_1) as decimal (18,2)) as expenses_2_1,"
                sql = sql & vbNewLine & "  Cast( SUM(expenses_1_2 ) as decimal (18,2)) as expenses_1_2,"
                sql = sql & vbNewLine & "  Cast( SUM(expenses_2_2) as decimal (18,2)) as expenses_2_2,"
                sql = sql & vbNewLine & "  Cast( SUM(expenses_1_3) as decimal (18,2)) as expenses_1_3,"
                sql = sql & vbNewLine & "  Cast( SUM(expenses_2_3) as decimal (18,2)) as expenses_2_3,"
                sql = sql & vbNewLine & "  Cast( SUM(expenses_1_4) as decimal (18,2)) as expenses_1_4,"
                sql = sql & vbNewLine & "  Cast( SUM(expenses_2_4) as decimal (18,2)) as expenses_2_4,"
                sql = sql & vbNewLine & "  Cast( SUM(expenses_1_5) as decimal (18,2)) as expenses_1_5,"
                sql = sql & vbNewLine & "  Cast( SUM(expenses_2_5) as decimal (18,2)) as expenses_2_5,"
                sql = sql & vbNewLine & "  Cast( SUM(expenses_1_6) as decimal (18,2)) as expenses_1_6,"
                sql = sql & vbNewLine & "  Cast( SUM(expenses_2_6) as decimal (18,2)) as expenses_2_6,"

                ' The filler here matches the 1001 branch in count (six zeros, '' and 0). The
                ' sixth zero is named Quote, but only its position matters for the index-based
                ' formatting below.
                sql = sql & vbNewLine & "  0, "

                sql = sql & vbNewLine & "  0,"
                sql = sql & vbNewLine & "  0,"
                sql = sql & vbNewLine & "  0,"
                sql = sql & vbNewLine & "  0,"
                sql = sql & vbNewLine & "  0 as Quote,"
                sql = sql & vbNewLine & "  '',"
                sql = sql & vbNewLine & "  0 "
                ' In non-1001 mode the closing column is budgetapproved, the mirror of the 1001
                ' branch.
                sql = sql & vbNewLine & " , Cast( SUM(Budgetapproved ) as decimal (18,2)) as budgetapproved"
        End Select

        ' Rate is the last column. For 1001 it is the constant 1.0000. Otherwise it is total
        ' proposal divided by total approved. For example, 1200 / 1000 gives 1.2. An approved
        ' total of 0 gives 1, which avoids a division by zero. On an empty table the sums are
        ' NULL, so NULL = 0 is not true and the division yields NULL.
        Select Case Valuta
            Case 1001
                sql = sql & vbNewLine & " , cast((1.0000) as decimal(18,4)) as Rate"
            Case Else
                sql = sql & vbNewLine & " ,"
                sql = sql & vbNewLine & "  (case when sum(budgetapproved) = 0 then 1 else (SUM(budgetproposal)/SUM(budgetapproved)) end )  as Rate"
        End Select

        ' The source table name carries the NomePc suffix, so each machine reads its own staging
        ' table.
        sql = sql & vbNewLine & "  FROM TmpRevision" & NomePc
        ' The handler is armed only from here, so earlier failures, such as the numeric conversion
        ' of revisione.Text, reach the caller instead. After a failure, errore shows the message
        ' and Resume Next continues with the following statement. The grid is still rebound, even
        ' with an empty table.
        On Error GoTo errore
        Apri_Cs()
        Dim Tabella2 As New DataTable()

        Comtab2 = cs.CreateCommand
        Comtab2.CommandText = sql
        ' Keeps the exact SQL text that produced DataGrid2 in StringaExportDataGrid2 after it is
        ' assigned to the command.
        StringaExportDataGrid2 = Comtab2.CommandText
        Tabella2.Clear()
        ' Loads the single aggregate row into Tabella2. The grid is then bound through a new
        ' BindingSource each time, so earlier bindings are replaced.
        Tabella2.Load(Comtab2.ExecuteReader)
        Comtab2.Dispose()
        DataGrid2.InitializeLifetimeService()
        Dim bs2 As New BindingSource(Tabella2, Nothing)

        DataGrid2.ReadOnly = False
        DataGrid2.DataSource = bs2

        ' Each header cell is wrapped in an auto-filter header that takes the existing cell as its
        ' argument. Each column gets a 10.2-pixel font.
        If DataGrid2.DataSource IsNot Nothing Then
            For Each Colonna As DataGridViewColumn In DataGrid2.Columns
                Colonna.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(Colonna.HeaderCell)
                Colonna.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next
        End If

        DataGrid2.RowTemplate.Height = 19
        Cs_close(cs, Comtab2)

        DataGrid2.ReadOnly = True
        ' From here Resume Next replaces the errore handler. Any index failure in the copy loop,
        ' or on the row deselection, is skipped silently with no message.
        On Error Resume Next
        ' The loop runs over DataGrid2's columns but indexes DataGrid1 by the same number. With 52
        ' totals columns, DataGrid1 needs at least 52 columns for every one to be styled; higher
        ' indexes fail and are skipped under Resume Next.
        For i = 0 To DataGrid2.Columns.Count - 1
            ' Visibility is copied only one way. A DataGrid2 column is hidden when its DataGrid1
            ' twin is hidden, and is never made visible again here.
            If DataGrid1.Columns(i).Visible = False Then
                DataGrid2.Columns(i).Visible = False
            Else
            End If
            ' Width, alignment and number format are copied so each total sits under its detail
            ' column and shows the same format.
            DataGrid2.Columns(i).Width = DataGrid1.Columns(i).Width
            DataGrid2.Columns(i).DefaultCellStyle.Alignment = DataGrid1.Columns(i).DefaultCellStyle.Alignment
            DataGrid2.Columns(i).DefaultCellStyle.Format = DataGrid1.Columns(i).DefaultCellStyle.Format


        Next


        ' The single totals row is deselected. If the grid has no rows, the failing index is
        ' skipped under Resume Next.
        DataGrid2.Rows(0).Selected = False

        ' Exit Sub stops normal flow from dropping into the errore block.
        Exit Sub
errore:
        ' Shows the error text and then continues after the failing statement. Partial results can
        ' still be bound and formatted.
        MsgBox(Err.Description)
        Resume Next


    End Sub

End Class
