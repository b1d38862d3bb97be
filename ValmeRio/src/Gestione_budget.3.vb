' Loads a project's budget rows into DataGrid1 and lays the grid out by column position.
' Ridimensiona builds a SELECT on the TmpRevision table for NomePc. Which budget column it reads,
' and in what order the other columns come, depends on F_ValutaReport(C_Progetto) and the number
' in revisione. It then runs the query on the shared connection cs, binds the result and sets
' widths, formats, headers and visibility by index. DataGrid1_Enter saves the scroll row and
' current row in PosStart1 and PosDgv1, and Ridimensiona reapplies them after rebinding, so the
' grid keeps its place across reloads.
Imports System.ComponentModel
Imports System.Data.Odbc
Imports System.Data.SqlClient
Imports System.Data.Common
Imports Microsoft.VisualBasic.Interaction
Imports Microsoft.VisualBasic.Strings

Imports ValmeRio.ModuliUniversali

Partial Friend Class Gestione_budget
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Declared WithEvents so that Handles clauses can attach event handlers to the button.
	''' </summary>
	Public WithEvents Button21 As System.Windows.Forms.Button

#Region "Micro_ridimensionamento"
	''' <summary>
	''' Rebuilds DataGrid1 from scratch. It composes the query in the shared sql variable, loads the
	''' rows into a new DataTable, binds them through a BindingSource, then formats the columns by
	''' position. The query must therefore always produce the same column order for a given branch.
	''' </summary>
	Private Sub Ridimensiona()
		Dim Tabella As DataTable
		Dim Dgv As BindingSource
		' Any error while the SQL text is built, such as revisione.Text not converting to a
		' number, is skipped here rather than stopping the reload.
		On Error Resume Next 'per errori sulla griglia
        sql = "Select "
        ' The table name is TmpRevision followed by NomePc, so each value of NomePc reads its own
        ' table. The prefix is repeated on id, idValuta and idconto because the joined valute
        ' table also has an id column.
        sql = sql & vbCrLf & "  TmpRevision" & NomePc & ".id,"
        sql = sql & vbCrLf & "  TmpRevision" & NomePc & ".idValuta,"
        sql = sql & vbCrLf & "  numeroconto,"
        sql = sql & vbCrLf & "  nomeconto,"
        sql = sql & vbCrLf & "  contoreport,"
        ' Column 5 is the budget for the revision shown in revisione. For example, with
        ' F_ValutaReport returning 1001 and revisione showing 2, it is BudgetRevised2. Revision 0,
        ' or any number outside 1 to 5, falls back to budgetapproved when the result is 1001 and
        ' to budgetproposal otherwise.
        Select Case F_ValutaReport(C_Progetto)
            Case 1001
                If CDbl(revisione.Text) = 0 Then
                    sql = sql & vbCrLf & "  cast((budgetapproved) as decimal (18,2)) as budgetapproved,"
                ElseIf CDbl(revisione.Text) = 1 Then
                    sql = sql & vbCrLf & "  cast((BudgetRevised1) as decimal (18,2)) as BudgetRevised1,"
                ElseIf CDbl(revisione.Text) = 2 Then
                    sql = sql & vbCrLf & "  cast((BudgetRevised2) as decimal (18,2)) as BudgetRevised2,"
                ElseIf CDbl(revisione.Text) = 3 Then
                    sql = sql & vbCrLf & "  cast((BudgetRevised3) as decimal (18,2)) as BudgetRevised3,"
                ElseIf CDbl(revisione.Text) = 4 Then
                    sql = sql & vbCrLf & "  cast((BudgetRevised4) as decimal (18,2)) as BudgetRevised4,"
                ElseIf CDbl(revisione.Text) = 5 Then
                    sql = sql & vbCrLf & "  cast((BudgetRevised5) as decimal (18,2)) as BudgetRevised5,"
                Else
                    sql = sql & vbCrLf & "  cast((budgetapproved) as decimal (18,2)) as budgetapproved,"
                End If

            Case Else
                If CDbl(revisione.Text) = 0 Then
                    sql = sql & vbCrLf & "  cast((budgetproposal) as decimal (18,2)) as budgetproposal,"
                ElseIf CDbl(revisione.Text) = 1 Then
                    sql = sql & vbCrLf & "  cast((BudgetRevised1) as decimal (18,2)) as BudgetRevised1,"
                ElseIf CDbl(revisione.Text) = 2 Then
                    sql = sql & vbCrLf & "  cast((BudgetRevised2) as decimal (18,2)) as BudgetRevised2,"
                ElseIf CDbl(revisione.Text) = 3 Then
                    sql = sql & vbCrLf & "  cast((BudgetRevised3) as decimal (18,2)) as BudgetRevised3,"
                ElseIf CDbl(revisione.Text) = 4 Then
                    sql = sql & vbCrLf & "  cast((BudgetRevised4) as decimal (18,2)) as BudgetRevised4,"
                ElseIf CDbl(revisione.Text) = 5 Then
                    sql = sql & vbCrLf & "  cast((BudgetRevised5) as decimal (18,2)) as BudgetRevised5,"
                Else
                    sql = sql & vbCrLf & "  cast((budgetproposal) as decimal (18,2)) as budgetproposal,"
                End If
        End Select
        ' The two branches return the same number of columns but in a different order. With 1001,
        ' columns 6–17 are expenses_*, 18–29 euroexpenses_* and 30–41 budget_*. Otherwise, 6–17
        ' are euroexpenses_*, 18–29 budget_* and 30–41 expenses_*. The index-based layout below
        ' applies to both orders.
        Select Case F_ValutaReport(C_Progetto)
            Case 1001
                sql = sql & vbCrLf & "  cast((expenses_1_1) as decimal (18,2)) as expenses_1_1,"
                sql = sql & vbCrLf & "  cast((expenses_2_1) as decimal (18,2)) as expenses_2_1,"
                sql = sql & vbCrLf & "  Cast ((expenses_1_2 ) as decimal (18,2)) as expenses_1_2,"
                sql = sql & vbCrLf & "  Cast ((expenses_2_2) as decimal (18,2)) as expenses_2_2,"
                sql = sql & vbCrLf & "  Cast ((expenses_1_3) as decimal (18,2)) as expenses_1_3,"
                sql = sql & vbCrLf & "  Cast ((expenses_2_3) as decimal (18,2)) as expenses_2_3,"
                sql = sql & vbCrLf & "  Cast ((expenses_1_4) as decimal (18,2)) as expenses_1_4,"
                sql = sql & vbCrLf & "  Cast ((expenses_2_4) as decimal (18,2)) as expenses_2_4,"
                sql = sql & vbCrLf & "  Cast ((expenses_1_5) as decimal (18,2)) as expenses_1_5,"
                sql = sql & vbCrLf & "  Cast ((expenses_2_5) as decimal (18,2)) as expenses_2_5,"
                sql = sql & vbCrLf & "  Cast ((expenses_1_6) as decimal (18,2)) as expenses_1_6,"
                sql = sql & vbCrLf & "  Cast ((expenses_2_6) as decimal (18,2)) as expenses_2_6,"


                sql = sql & vbCrLf & "  Cast ((euroexpenses_1_1) as decimal (18,2)) as euroexpenses_1_1,"
                sql = sql & vbCrLf & "  Cast ((euroexpenses_2_1) as decimal (18,2)) as euroexpenses_2_1,"
                sql = sql & vbCrLf & "  Cast ((euroexpenses_1_2) as decimal (18,2)) as euroexpenses_1_2,"
                sql = sql & vbCrLf & "  Cast ((euroexpenses_2_2) as decimal (18,2)) as euroexpenses_2_2,"
                sql = sql & vbCrLf & "  Cast ((euroexpenses_1_3) as decimal (18,2)) as euroexpenses_1_3,"
                sql = sql & vbCrLf & "  Cast ((euroexpenses_2_3) as decimal (18,2)) as euroexpenses_2_3,"
                sql = sql & vbCrLf & "  Cast ((euroexpenses_1_4) as decimal (18,2)) as euroexpenses_1_4,"
                sql = sql & vbCrLf & "  Cast ((euroexpenses_2_4) as decimal (18,2)) as euroexpenses_2_4,"
                sql = sql & vbCrLf & "  Cast ((euroexpenses_1_5) as decimal (18,2)) as euroexpenses_1_5,"
                sql = sql & vbCrLf & "  Cast ((euroexpenses_2_5) as decimal (18,2)) as euroexpenses_2_5,"
                sql = sql & vbCrLf & "  Cast ((euroexpenses_1_6) as decimal (18,2)) as euroexpenses_1_6,"
                sql = sql & vbCrLf & "  Cast ((euroexpenses_2_6) as decimal (18,2)) as euroexpenses_2_6,"

                sql = sql & vbCrLf & "  Cast ((budget_1_1) as decimal (18,2)) as budget_1_1,"
                sql = sql & vbCrLf & "  Cast ((budget_2_1) as decimal (18,2)) as budget_2_1,"
                sql = sql & vbCrLf & "  Cast ((budget_1_2) as decimal (18,2)) as budget_1_2,"
                sql = sql & vbCrLf & "  Cast ((budget_2_2) as decimal (18,2)) as budget_2_2,"
                sql = sql & vbCrLf & "  Cast ((budget_1_3) as decimal (18,2)) as budget_1_3,"
                sql = sql & vbCrLf & "  Cast ((budget_2_3) as decimal (18,2)) as budget_2_3,"
                sql = sql & vbCrLf & "  Cast ((budget_1_4) as decimal (18,2)) as budget_1_4,"
                sql = sql & vbCrLf & "  Cast ((budget_2_4) as decimal (18,2)) as budget_2_4,"
                sql = sql & vbCrLf & "  Cast ((budget_1_5) as decimal (18,2)) as budget_1_5,"
                sql = sql & vbCrLf & "  Cast ((budget_2_5) as decimal (18,2)) as budget_2_5,"
                sql = sql & vbCrLf & "  Cast ((budget_1_6) as decimal (18,2)) as budget_1_6,"
                sql = sql & vbCrLf & "  Cast ((budget_2_6) as decimal (18,2)) as budget_2_6,"

                sql = sql & vbCrLf & "  pcontribution, "
                sql = sql & vbCrLf & "  O_contribution,"
                sql = sql & vbCrLf & "  QuotaTerzi,"
                sql = sql & vbCrLf & "  QuotaOng,"
                sql = sql & vbCrLf & "  QuotaAltri,"
                ' Quote is the sum of the three shares. In this branch it is cast to two decimals;
                ' in the other branch the raw sum is returned.
                sql = sql & vbCrLf & "  cast((QuotaTerzi+QuotaOng+QuotaAltri)as decimal (18,2)) as Quote,"
                sql = sql & vbCrLf & "  valute.descrizione,"
                sql = sql & vbCrLf & "  TmpRevision" & NomePc & ".idconto "
                ' Column 50 holds whichever of budgetproposal or budgetapproved column 5 does not
                ' already hold when the revision is 0. Here it is budgetproposal.
                sql = sql & vbCrLf & " , Cast ((budgetproposal ) as decimal (18,2)) as budgetproposal"

            Case Else

                sql = sql & vbCrLf & "  Cast ((euroexpenses_1_1) as decimal (18,2)) as euroexpenses_1_1,"
                sql = sql & vbCrLf & "  Cast ((euroexpenses_2_1) as decimal (18,2)) as euroexpenses_2_1,"
                sql = sql & vbCrLf & "  Cast ((euroexpenses_1_2) as decimal (18,2)) as euroexpenses_1_2,"
                sql = sql & vbCrLf & "  Cast ((euroexpenses_2_2) as decimal (18,2)) as euroexpenses_2_2,"
                sql = sql & vbCrLf & "  Cast ((euroexpenses_1_3) as decimal (18,2)) as euroexpenses_1_3,"
                sql = sql & vbCrLf & "  Cast ((euroexpenses_2_3) as decimal (18,2)) as euroexpenses_2_3,"
                sql = sql & vbCrLf & "  Cast ((euroexpenses_1_4) as decimal (18,2)) as euroexpenses_1_4,"
                sql = sql & vbCrLf & "  Cast ((euroexpenses_2_4) as decimal (18,2)) as euroexpenses_2_4,"
                sql = sql & vbCrLf & "  Cast ((euroexpenses_1_5) as decimal (18,2)) as euroexpenses_1_5,"
                sql = sql & vbCrLf & "  Cast ((euroexpenses_2_5) as decimal (18,2)) as euroexpenses_2_5,"
                sql = sql & vbCrLf & "  Cast ((euroexpenses_1_6) as decimal (18,2)) as euroexpenses_1_6,"
                sql = sql & vbCrLf & "  Cast ((euroexpenses_2_6) as decimal (18,2)) as euroexpenses_2_6,"
                sql = sql & vbCrLf & "  Cast ((budget_1_1) as decimal (18,2)) as budget_1_1,"
                sql = sql & vbCrLf & "  Cast ((budget_2_1) as decimal (18,2)) as budget_2_1,"
                sql = sql & vbCrLf & "  Cast ((budget_1_2) as decimal (18,2)) as budget_1_2,"
                sql = sql & vbCrLf & "  Cast ((budget_2_2) as decimal (18,2)) as budget_2_2,"
                sql = sql & vbCrLf & "  Cast ((budget_1_3) as decimal (18,2)) as budget_1_3,"
                sql = sql & vbCrLf & "  Cast ((budget_2_3) as decimal (18,2)) as budget_2_3,"
                sql = sql & vbCrLf & "  Cast ((budget_1_4) as decimal (18,2)) as budget_1_4,"
                sql = sql & vbCrLf & "  Cast ((budget_2_4) as decimal (18,2)) as budget_2_4,"
                sql = sql & vbCrLf & "  Cast ((budget_1_5) as decimal (18,2)) as budget_1_5,"
                sql = sql & vbCrLf & "  Cast ((budget_2_5) as decimal (18,2)) as budget_2_5,"

                sql = sql & vbCrLf & "  Cast ((budget_1_6) as decimal (18,2)) as budget_1_6,"
                sql = sql & vbCrLf & "  Cast ((budget_2_6) as decimal (18,2)) as budget_2_6,"

                sql = sql & vbCrLf & "  cast((expenses_1_1) as decimal (18,2)) as expenses_1_1,"
                sql = sql & vbCrLf & "  cast((expenses_2_1) as decimal (18,2)) as expenses_2_1,"
                sql = sql & vbCrLf & "  Cast ((expenses_1_2 ) as decimal (18,2)) as expenses_1_2,"
                sql = sql & vbCrLf & "  Cast ((expenses_2_2) as decimal (18,2)) as expenses_2_2,"
                sql = sql & vbCrLf & "  Cast ((expenses_1_3) as decimal (18,2)) as expenses_1_3,"
                sql = sql & vbCrLf & "  Cast ((expenses_2_3) as decimal (18,2)) as expenses_2_3,"
                sql = sql & vbCrLf & "  Cast ((expenses_1_4) as decimal (18,2)) as expenses_1_4,"
                sql = sql & vbCrLf & "  Cast ((expenses_2_4) as decimal (18,2)) as expenses_2_4,"
                sql = sql & vbCrLf & "  Cast ((expenses_1_5) as decimal (18,2)) as expenses_1_5,"
                sql = sql & vbCrLf & "  Cast ((expenses_2_5) as decimal (18,2)) as expenses_2_5,"
                sql = sql & vbCrLf & "  Cast ((expenses_1_6) as decimal (18,2)) as expenses_1_6,"
                sql = sql & vbCrLf & "  Cast ((expenses_2_6) as decimal (18,2)) as expenses_2_6,"

                sql = sql & vbCrLf & "  pcontribution, "
                sql = sql & vbCrLf & "  O_contribution,"
                sql = sql & vbCrLf & "  QuotaTerzi,"
                sql = sql & vbCrLf & "  QuotaOng,"
                sql = sql & vbCrLf & "  QuotaAltri,"
                sql = sql & vbCrLf & "  (QuotaTerzi+QuotaOng+QuotaAltri) as Quote,"
                sql = sql & vbCrLf & "  valute.descrizione,"
                sql = sql & vbCrLf & "  TmpRevision" & NomePc & ".idconto "
                sql = sql & vbCrLf & " , Cast ((Budgetapproved ) as decimal (18,2)) as budgetapproved"
        End Select
        ' Rate is always the last column, index 51. With 1001 it is fixed at 1.0000. Otherwise it
        ' is budgetproposal divided by budgetapproved, for example 1200 / 1000 = 1.2. A zero
        ' approved budget gives 1 instead of dividing by zero.
        Select Case F_ValutaReport(C_Progetto)
            Case 1001
                sql = sql & vbCrLf & " , cast((1.0000) as decimal(18,4)) as Rate"
            Case Else
                sql = sql & vbCrLf & " ,"
                sql = sql & vbCrLf & "  (case when budgetapproved = 0 then 1 else (budgetproposal/budgetapproved) end )  as Rate"
        End Select
        sql = sql & vbCrLf & "  from "
        sql = sql & vbCrLf & "  TmpRevision" & NomePc & " left join valute "
        sql = sql & vbCrLf & "  on TmpRevision" & NomePc & ".idValuta = valute.id"

        ' Drops report accounts whose code ends in ".0" or ".00". For example, "3.0" and "3.00"
        ' are excluded, while "3.01" and "3.10" are kept.
        sql = sql & vbCrLf & "  where (not right(contoreport,2) = '.0' "
        sql = sql & vbCrLf & "  and not right(contoreport,3) = '.00')"
        sql = sql & vbCrLf & "  order by "
        sql = sql & vbCrLf & "  contoreport,"
        sql = sql & vbCrLf & "  budgetapproved desc"
        ' From here until layout starts, errors during the query and binding are shown in a
        ' message box. Resume Next then continues with the statement after the one that failed.
        On Error GoTo errori
        Apri_Cs()
        Tabella = New DataTable
        Command = cs.CreateCommand
        Command.CommandText = sql
        ' Keeps the exact query text in StringaExportDataGrid1 so it remains available after the
        ' command is disposed.
        StringaExportDataGrid1 = Command.CommandText
        Tabella.Clear()
        Tabella.Load(Command.ExecuteReader)

        Command.Dispose()
        DataGrid1.InitializeLifetimeService()
        ' Binding through a new BindingSource replaces the previous data entirely. Nothing from
        ' the last load is reused.
        Dgv = New BindingSource(Tabella, Nothing)
        DataGrid1.ReadOnly = False

        DataGrid1.DataSource = Dgv
        Dim Colonn As DataGridViewColumn
        If Not DataGrid1.DataSource Is Nothing Then
            For Each Colonn In DataGrid1.Columns
                ' Each header cell is wrapped in a DataGridViewAutoFilterColumnHeaderCell built
                ' from the existing one, giving every column a filter header. Font size is set in
                ' pixels.
                Colonn.HeaderCell = New DataGridViewAutoFilterColumnHeaderCell(Colonn.HeaderCell)
                Colonn.DefaultCellStyle.Font = New Font("Microsoft Sans Serif", 10.2!, GraphicsUnit.Pixel)
            Next Colonn
        End If
        DataGrid1.RowTemplate.Height = 19

        ' The connection is closed once the rows are loaded and bound, so the layout steps below
        ' do not need it.
        Cs_close(cs, Command)
        DataGrid1.ReadOnly = True
        ' Layout errors are ignored from here on. If the query failed and the grid has no columns,
        ' every indexed access below is skipped silently instead of raising a message.
        On Error Resume Next
        DataGrid1.Columns(0).Visible = False 'id
        DataGrid1.Columns(1).Visible = False 'idValuta
        DataGrid1.Columns(2).Visible = False 'numeroconto
        DataGrid1.Columns(3).Width = 250    'nomeconto
        DataGrid1.Columns(4).Width = 120    'contoreport
        ' Columns 5 to 41 hold the budget and the 36 period amounts. They share width, two-decimal
        ' format and right alignment. Columns 6–29 are then hidden, leaving column 5 and the 30–41
        ' block visible.
        For i = 5 To 41
            DataGrid1.Columns(i).Width = 95
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight

        Next i
        For i = 6 To 29
            DataGrid1.Columns(i).Visible = False
        Next i
        DataGrid1.Columns(42).Visible = False
        DataGrid1.Columns(43).Visible = False
        DataGrid1.Columns(5).HeaderText = "Bdg.Tot." & vbCrLf & CStr(DateArray(0)) 'budget
        ' Columns 30–41 are headed with DateArray(1) to DateArray(12), and their visibility
        ' depends on Colonne_Renamed. Only i below Colonne_Renamed stays visible, except that i =
        ' 12 stays visible when Colonne_Renamed is 12. For example, Colonne_Renamed = 4 shows
        ' columns 30–32, while 12 shows all twelve.
        For i = 1 To 12
            DataGrid1.Columns(i + 29).HeaderText = "Budget " & vbCrLf & CStr(DateArray(i))
            DataGrid1.Columns(i + 29).Width = 110
            DataGrid1.Columns(i + 29).Visible = True
            DataGrid1.Columns(i + 29).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            If i > Colonne_Renamed Then
                DataGrid1.Columns(i + 29).Visible = False
            End If
            If i = Colonne_Renamed And i < 12 Then
                DataGrid1.Columns(i + 29).Visible = False

            End If
        Next i
        DataGrid1.Columns(44).Width = 70
        DataGrid1.Columns(45).Width = 70
        DataGrid1.Columns(46).Width = 70
        DataGrid1.Columns(47).Width = 70
        ' Columns 44–47 are QuotaTerzi, QuotaOng, QuotaAltri and the computed Quote total.
        DataGrid1.Columns(44).HeaderText = "Quota" & vbCrLf & "Terzi"
        DataGrid1.Columns(45).HeaderText = "Quota" & vbCrLf & "ONG"
        DataGrid1.Columns(46).HeaderText = "Quota" & vbCrLf & "Altri"
        DataGrid1.Columns(47).HeaderText = "Quota" & vbCrLf & "Totali"
        On Error Resume Next
        ' Name lookups are used because these names sit at column 5 or column 50 depending on the
        ' branch and revision. When a name is absent, the error is skipped. With revision 0 both
        ' names exist, so column 5's "Bdg.Tot." header set above is replaced by "Budget".
        DataGrid1.Columns("budgetproposal").HeaderText = "Budget"
        DataGrid1.Columns("budgetapproved").HeaderText = "Budget"


        If V_vellalor = True Then
            DataGrid1.Columns(44).Visible = False
            DataGrid1.Columns(45).Visible = False
            DataGrid1.Columns(46).Visible = False
            DataGrid1.Columns(47).Visible = False

        End If

        ' The share columns are hidden when V_vellalor is True and shown otherwise. This loop also
        ' gives them the two-decimal format.
        For i = 44 To 47
            DataGrid1.Columns(i).Width = 70
            DataGrid1.Columns(i).Visible = Not (V_vellalor = True)
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.00"

        Next i

        ' Hides columns 48 to 50 (descrizione, idconto and the extra budget column). The next loop
        ' makes column 50 visible again with four decimals.
        For i = 48 To DataGrid1.Columns.Count - 2
            DataGrid1.Columns(i).Visible = False
        Next i
        For i = DataGrid1.Columns.Count - 2 To DataGrid1.Columns.Count - 2
            DataGrid1.Columns(i).Width = 120
            DataGrid1.Columns(i).Visible = True
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.0000"
        Next i

        ' The last column, Rate, is shown with four decimals.
        For i = DataGrid1.Columns.Count - 1 To DataGrid1.Columns.Count - 1
            DataGrid1.Columns(i).Width = 70
            DataGrid1.Columns(i).Visible = True
            DataGrid1.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
            DataGrid1.Columns(i).DefaultCellStyle.Format = "#,##0.0000"
        Next i


        On Error Resume Next
        ' Restores the scroll row and selected row saved by DataGrid1_Enter. The default selection
        ' on the first displayed row and on row 0 is cleared first. If the saved indexes no longer
        ' exist after the reload, the errors are skipped and the grid keeps its default position.
        DataGrid1.FirstDisplayedScrollingRowIndex = PosStart1
        DataGrid1.Rows(DataGrid1.FirstDisplayedScrollingRowIndex).Selected = False
        DataGrid1.Rows(0).Selected = False
        DataGrid1.Rows(PosDgv1).Selected = True


        ' Called last, after all columns, headers and the selection are in place.
        TraduciFormDataGrid_gestione_budget()
        RidimensionaTotali()
        ' Stops execution before it falls into the error handler below.
        Exit Sub
errori:
        ' Shows the error and continues with the statement after the one that failed, so a failed
        ' query still leads into the layout steps.
        MsgBox(Err.Description)
        Resume Next
    End Sub
#End Region
    ''' <summary>
    ''' When the grid gains focus, it records where the user is so that Ridimensiona can restore the
    ''' same position after the next reload. It then calls Azzera and Visualizza_controlli.
    ''' </summary>
    Private Sub DataGrid1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.Enter
        On Error Resume Next
        ' Leaves early, without saving the position or calling Azzera, when IsNt returns True for
        ' the row count.
        If IsNt(DataGrid1.Rows.Count) = True Then Exit Sub
        On Error Resume Next 'errori di vuoto!!!!!!!!
        PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
        ' If there is no current row, this line fails and is skipped. PosDgv1 then keeps its
        ' previous value, and Azzera and Visualizza_controlli still run.
        PosDgv1 = DataGrid1.CurrentRow.Index
        Azzera()

        Visualizza_controlli()

    End Sub

End Class
