' Computes two balances for the account selected in DataGrid1 and shows them on the budget form.
' The first ADODB query reads this machine's TmpRevision table. It sums the budget column chosen
' by the revision number, minus twelve period columns, and puts the result in SaldoBudget. A
' second query sums deposits minus withdrawals from partitadoppia. The twelve Budget_x_y text
' boxes, each divided by the project rate, are taken from that sum, and the negated result goes to
' Text83. One Recordset object serves both queries, so the first must be closed before the second
' is opened.
Imports ADODB

Partial Friend Class Gestione_budget
    Inherits System.Windows.Forms.Form
    Private Sub Calcola_Totali_conto()

        Dim Saldo As Double
        ' Returns early, leaving both totals as they were, when IsNt holds for Contoreport.Text.
        If IsNt(Contoreport.Text) Then Exit Sub
        Dim Rs As New Recordset
        ' From here a runtime error jumps to Errore_Gestito, whose Resume Next continues at the
        ' statement after the one that failed, so a failed query leaves the earlier value in its
        ' box instead of stopping the routine.
        On Error GoTo Errore_Gestito
        ' Code 1001 deducts the Budget_x_y columns; any other code deducts the expenses_x_y
        ' columns instead.
        If F_ValutaReport(C_Progetto) = 1001 Then
            sql = "SELECT "

            If revisione.Text = 0 Then
                ' This test repeats the outer one and is always true here, so revision 0 sums
                ' budgetapproved.
                If F_ValutaReport(C_Progetto) = 1001 Then
                    sql = sql & vbCrLf & " Sum(budgetapproved "
                Else
                    sql = sql & vbCrLf & " Sum(budgetProposal "
                End If
            ElseIf revisione.Text = 1 Then
                sql = sql & vbCrLf & " Sum(budgetrevised1 "
            ElseIf revisione.Text = 2 Then
                sql = sql & vbCrLf & " Sum(budgetrevised2 "
            ElseIf revisione.Text = 3 Then
                sql = sql & vbCrLf & " Sum(budgetrevised3 "
            ElseIf revisione.Text = 4 Then
                sql = sql & vbCrLf & " Sum(budgetrevised4 "
            ElseIf revisione.Text = 5 Then
                sql = sql & vbCrLf & " Sum(budgetrevised5 "
            End If
            ' The twelve subtracted columns close the Sum( opened above, so each row adds its
            ' revision amount minus all periods, e.g. 1000 minus periods totalling 400 gives 600.
            sql = sql & vbCrLf & " -Budget_1_1-"
            sql = sql & vbCrLf & " Budget_2_1 -"
            sql = sql & vbCrLf & " Budget_1_2-"
            sql = sql & vbCrLf & " Budget_2_2- "
            sql = sql & vbCrLf & " Budget_1_3- "
            sql = sql & vbCrLf & " Budget_2_3- "
            sql = sql & vbCrLf & " Budget_1_4- "
            sql = sql & vbCrLf & "  Budget_2_4- "
            sql = sql & vbCrLf & " Budget_1_5- "
            sql = sql & vbCrLf & " Budget_2_5- "
            sql = sql & vbCrLf & " Budget_1_6- "
            sql = sql & vbCrLf & " Budget_2_6) As SommaBudget "
            ' The table name ends with NomePc, so each machine reads its own temporary table; the
            ' account id comes from the grid's current row, converted with CLng.
            sql = sql & vbCrLf & " FROM TmpRevision" & NomePc & " where idconto = " & CLng(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idconto").Value)
            Rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' A NULL sum, as when no row matches the account, shows 0.00.
            If Not IsNt(Rs.Fields(0).Value) Then SaldoBudget.Text = FormatNumber(Rs.Fields("SommaBudget").Value, 2) Else SaldoBudget.Text = FormatNumber(0, 2)
            Rs.Close()
        Else
            sql = "SELECT "

            If revisione.Text = 0 Then
                ' Outside code 1001, revision 0 sums the proposal column.
                sql = sql & vbCrLf & " Sum(budgetProposal "
            ElseIf revisione.Text = 1 Then
                sql = sql & vbCrLf & " Sum(budgetrevised1 "
            ElseIf revisione.Text = 2 Then
                sql = sql & vbCrLf & " Sum(budgetrevised2 "
            ElseIf revisione.Text = 3 Then
                sql = sql & vbCrLf & " Sum(budgetrevised3 "
            ElseIf revisione.Text = 4 Then
                sql = sql & vbCrLf & " Sum(budgetrevised4 "
            ElseIf revisione.Text = 5 Then
                sql = sql & vbCrLf & " Sum(budgetrevised5 "
            End If
            sql = sql & vbCrLf & " - expenses_1_1-"
            sql = sql & vbCrLf & " expenses_2_1 -"
            sql = sql & vbCrLf & " expenses_1_2-"
            sql = sql & vbCrLf & " expenses_2_2- "
            sql = sql & vbCrLf & " expenses_1_3- "
            sql = sql & vbCrLf & " expenses_2_3- "
            sql = sql & vbCrLf & " expenses_1_4- "
            sql = sql & vbCrLf & " expenses_2_4- "
            sql = sql & vbCrLf & " expenses_1_5- "
            sql = sql & vbCrLf & " expenses_2_5- "
            sql = sql & vbCrLf & " expenses_1_6- "
            sql = sql & vbCrLf & " expenses_2_6) As SommaBudget "
            sql = sql & vbCrLf & " FROM TmpRevision" & NomePc & " where idconto = " & CLng(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idconto").Value)
            Rs.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not IsNt(Rs.Fields(0).Value) Then SaldoBudget.Text = FormatNumber(Rs.Fields("SommaBudget").Value, 2) Else SaldoBudget.Text = FormatNumber(0, 2)
            Rs.Close()
        End If
        ' Massimo refers to the same Recordset, reopened on a new query after Rs was closed.
        Dim Massimo As Recordset = Rs
        ' Net movement for the account: deposits minus withdrawals over all its partitadoppia
        ' rows.
        sql = "Select sum(eurodepositi-europrelievi) as spese from partitadoppia where idconto = " & CLng(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells("idconto").Value)
        Massimo.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Saldo = 0
        If Not Massimo.EOF Then
            If Not IsNt(Massimo.Fields("Spese").Value) Then Saldo = Massimo.Fields("Spese").Value
        End If

        Massimo.Close()
        Massimo = Nothing

        ' Each period box is converted from text and divided by the project rate before it is
        ' deducted, e.g. a box of 200 at rate 2 removes 100; non-numeric text raises an error that
        ' Resume Next skips, leaving that deduction out.
        Saldo = Saldo - ((Budget_1_1.Text) / F_TassoBudget(C_Progetto) + 0)
        Saldo = Saldo - ((Budget_1_2.Text) / F_TassoBudget(C_Progetto) + 0)

        Saldo = Saldo - ((Budget_1_3.Text) / F_TassoBudget(C_Progetto) + 0)
        Saldo = Saldo - ((Budget_1_4.Text) / F_TassoBudget(C_Progetto) + 0)
        Saldo = Saldo - ((Budget_1_5.Text) / F_TassoBudget(C_Progetto) + 0)
        Saldo = Saldo - ((Budget_1_6.Text) / F_TassoBudget(C_Progetto) + 0)
        Saldo = Saldo - ((Budget_2_1.Text) / F_TassoBudget(C_Progetto) + 0)
        Saldo = Saldo - ((Budget_2_2.Text) / F_TassoBudget(C_Progetto) + 0)
        Saldo = Saldo - ((Budget_2_3.Text) / F_TassoBudget(C_Progetto) + 0)
        Saldo = Saldo - ((Budget_2_4.Text) / F_TassoBudget(C_Progetto) + 0)
        Saldo = Saldo - ((Budget_2_5.Text) / F_TassoBudget(C_Progetto) + 0)
        Saldo = Saldo - ((Budget_2_6.Text) / F_TassoBudget(C_Progetto) + 0)
        ' The result is negated for display, so a net movement of 500 with deductions of 600
        ' (Saldo -100) shows 100.00; the True arguments ask for a leading zero and parentheses
        ' around negatives.
        Text83.Text = FormatNumber(Saldo * -1, 2, True, True)
        ' Keeps normal flow from falling into the error handler.
        Exit Sub
Errore_Gestito:
        Resume Next
    End Sub
End Class
