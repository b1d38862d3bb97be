' Rebuilds the database view PreparaStampaSpeseYear, which gives one row per grouped account of
' the budget table named by Nome_tabella. Each row carries approved and revised budget sums, the
' ledger amount realized in each yearly period, and the realized total. The method drops the old
' view, builds a single CREATE VIEW statement in the module-level sql string, and runs it on the
' module-level connection cn. It reads shared state (Id_Progetto, Id_Valuta, NomeContabilità,
' DataRep) and writes defaults back into some of it. Through ByRef N_Interim it returns how many
' BudgetRealizzatoN and dataPeridoN column pairs the view has.
Imports ADODB
Imports System.Reflection
Partial Module StampaRicevuta


    ''' <summary>
    ''' Of DateArray only element 0 is read; it starts the first period and the total. DataFine is
    ''' the end of the total and the cap on later periods. Mese is the month whose last day closes
    ''' each period. DataInizio is only written out as a literal column. N_Interim selects the
    ''' budget columns on input and holds the period count on return. Nome_tabella is pasted into
    ''' the SQL as a table name, so it must name a table with all the columns used below.
    ''' </summary>
    Public Sub StampaBudgetSpeseYear(ByRef Nome_tabella As String, ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date, ByRef DataFine As Date, ByRef Mese As Integer, ByRef DataInizio As Date)
        'N-interim=Numero di bgdget
        'N-revisione=Numero di revisioni
        'DateArray=Array con delle date quindi data precedente
        'DataFine data finale di tipo procedente 31-12-2001
        'DataInizio data finale Corrente 15-11-2002
        On Error Resume Next


        '_____________________________
        Dim data As Date
        ' Holds the start date of the period being built inside the loop, so the second copy of
        ' that period's subquery can compute the same date range again.
        Dim dataPeriodo As Date

        ' The view is dropped before it is created again. When the view does not exist yet, the
        ' error is swallowed by On Error Resume Next. If the CREATE VIEW below fails, no view is
        ' left and the error reaches the caller.
        sql = "drop view PreparaStampaSpeseYear"
        cn.Execute(sql)

        ' Id_Valuta is shared state, so this default stays after the call. The value 1001 also
        ' decides below whether BudgetApproved sums the budget_* columns or the expenses_*
        ' columns.
        If IsNothing.IsNt(Id_Valuta) Then Id_Valuta = 1001

        ' Every select column is appended with its own trailing comma, and only the final
        ' BudgetRealizzato column has none. Any column inserted between blocks must keep that
        ' pattern, or the statement breaks before FROM.
        sql = " CREATE VIEW [PreparaStampaSpeseYear] AS "
        sql = sql & vbCrLf & " SELECT TOP 100 PERCENT "
        ' Project and currency go in as literal constants, so every row of the view repeats them,
        ' and they need no entry in the GROUP BY below.
        sql = sql & Id_Progetto & " as IDprogetto, "
        sql = sql & Id_Valuta & " as IDValuta, "
        ' Both dates are only emitted as constant columns through StringaData. None of the sums
        ' below is filtered by DataInizio.
        sql = sql & StringaData(DataInizio) & " as DataInizio, "
        sql = sql & StringaData(DataFine) & " as datafine, "

        ' These budget-table columns are repeated in the GROUP BY at the end. A column added here
        ' must be added there too.
        sql = sql & Nome_tabella & ".idconto, "

        sql = sql & vbCrLf & " ContiTitoli.BudgetItem as BudgetItem,"
        sql = sql & vbCrLf & " conti.category,"
        sql = sql & vbCrLf & " Conti.IdTitolo,"

        sql = sql & Nome_tabella & ".ContoReport, "
        sql = sql & Nome_tabella & ".NomeConto, "
        sql = sql & Nome_tabella & ".PContribution,  "
        sql = sql & Nome_tabella & ".O_Contribution,  "

        '______________________________________________________________
        If IsNothing.IsNt(N_Interim) Then N_Interim = 1

        ' N_Interim sets how many columns go into the sum, taken in the order budget_1_1,
        ' budget_2_1, budget_1_2, budget_2_2 and so on. The n-th column is budget_1_k for odd n
        ' and budget_2_k for even n, with k = (n + 1) \ 2. For N_Interim = 5 the sum is budget_1_1
        ' + budget_2_1 + budget_1_2 + budget_2_2 + budget_1_3.
        If Id_Valuta = 1001 Then
            Select Case N_Interim
                Case 1
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".budget_1_1) As BudgetApproved,  "
                Case 2
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".budget_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_1"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
                Case 3
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".budget_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_2"
                    sql = sql & vbCrLf & ") As BudgetApproved , "
                Case 4
                    '4
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".budget_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_2"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
                Case 5
                    '5
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".budget_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_3"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
                Case 6
                    '6
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".budget_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_3"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
                Case 7
                    '7
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".budget_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_4"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
                Case 8
                    '8
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".budget_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_4"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_4"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
                Case 9
                    '9
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".budget_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_4"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_4"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_5"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
                Case 10
                    '10
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".budget_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_4"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_4"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_5"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_5"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
                Case 11
                    '11
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".budget_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_4"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_4"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_5"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_5"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_6"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
                Case 12
                    '12
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".budget_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_4"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_4"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_5"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_5"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_6"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_6"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "

                ' Any value outside 1 to 12, such as 0, a negative number or 13, sums all twelve
                ' columns, exactly as case 12 does.
                Case Else
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".budget_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_4"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_4"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_5"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_5"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_6"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_6"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
            End Select

        Else

            If IsNothing.IsNt(N_Interim) Then N_Interim = 1

            ' Uses the same column order as the budget branch, but on the expenses_* columns. The
            ' alias stays BudgetApproved, so the view has the same columns whatever Id_Valuta is.
            Select Case N_Interim
                Case 1
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".expenses_1_1) As BudgetApproved,  "
                Case 2
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".expenses_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_1"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
                Case 3
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".expenses_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_2"
                    sql = sql & vbCrLf & ") As BudgetApproved , "
                Case 4
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".expenses_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_2"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
                Case 5
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".expenses_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_3"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
                Case 6
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".expenses_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_3"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
                Case 7
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".expenses_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_4"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
                Case 8
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".expenses_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_4"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_4"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
                Case 9
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".expenses_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_4"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_4"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_5"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
                Case 10
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".expenses_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_4"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_4"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_5"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_5"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
                Case 11
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".expenses_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_4"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_4"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_5"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_5"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_6"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
                Case 12
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".expenses_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_4"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_4"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_5"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_5"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_6"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_6"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "

                ' Values outside 1 to 12 sum all twelve expenses columns, as case 12 does.
                Case Else
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".expenses_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_4"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_4"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_5"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_5"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_6"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_6"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
            End Select


        End If

        '-----------------------------------------------------------------------------
        If IsNothing.IsNt(N_revisione) Then N_revisione = 0
        ' FirstBudgetRevised sums the table's own BudgetApproved column. The BudgetApproved alias
        ' built above is not visible inside the same select list, so this sum is a separate
        ' figure. For N_revisione = 3, revision is sum(Revision1) + sum(Revision2) +
        ' sum(Revision3), and BudgetRevised is sum(BudgetRevised3) alone.
        Select Case N_revisione
            Case 1
                '1°
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetApproved) as FirstBudgetRevised"
                sql = sql & vbCrLf & ", sum(" & Nome_tabella & ".Revision1) As revision,"
                sql = sql & vbCrLf & " sum(" & Nome_tabella & ".BudgetRevised1) As BudgetRevised  "
            Case 2
                '2° '
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetApproved) as FirstBudgetRevised"
                sql = sql & vbCrLf & ", (sum(" & Nome_tabella & ".Revision1)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision2)) As revision,"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised2) as BudgetRevised  "
            Case 3
                '3°
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetApproved) as FirstBudgetRevised"
                sql = sql & vbCrLf & ", (sum(" & Nome_tabella & ".Revision1)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision2)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision3)) As revision,"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised3) As BudgetRevised  "
            Case 4
                '4° '
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetApproved) as FirstBudgetRevised"
                sql = sql & vbCrLf & ", (sum(" & Nome_tabella & ".Revision1)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision2)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision3)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision4)) As revision,"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised4) as BudgetRevised  "
            Case 5
                '5°
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetApproved) as FirstBudgetRevised"
                sql = sql & vbCrLf & ", (sum(" & Nome_tabella & ".Revision1)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision2)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision3)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision4)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision5)) As revision,"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised5) as BudgetRevised  "
            ' Covers 0, which is the default when IsNothing.IsNt holds, along with anything above
            ' 5 or below 1. Revision and BudgetRevised become literal zeros, so the view keeps the
            ' same column set.
            Case Else
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetApproved) as FirstBudgetRevised"
                sql = sql & vbCrLf & ", 0 As revision,"
                sql = sql & vbCrLf & "0 as BudgetRevised  "
        End Select
        ' None of the revision blocks ends with a comma, so the separator before the realized
        ' columns is added once here.
        sql = sql & vbCrLf & ", "
        '-----------------------------------------------------------------------------

        If IsNothing.IsNt(NomeContabilità) Then
            ' NomeContabilità is the ledger table that every subquery below reads. Because it is
            ' shared state, this default remains after the call.
            NomeContabilità = "Partitadoppia"
        End If


        ' Each realized column has the form CASE WHEN (subquery) IS NULL THEN 0 ELSE (same
        ' subquery) END. SUM over no matching ledger rows gives NULL, and that case is shown as 0.
        ' Both copies must keep identical filters, or the NULL test and the returned value would
        ' describe different rows.
        sql = sql & vbCrLf & " CASE WHEN "            ' è uno stato di avanzamento
        sql = sql & vbCrLf & "("
        ' The balance is debit minus credit (DareRendiconto - AvereRendiconto), cast to
        ' decimal(18, 2). For ledger rows of 100 debit and 30 credit the column shows 70.00.
        sql = sql & vbCrLf & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
        sql = sql & vbCrLf & " FROM " & NomeContabilità & " "
        ' This correlates the subquery with the outer row: the unaliased ledger table is the inner
        ' one, and B is the alias used only by the NOT EXISTS test below.
        sql = sql & vbCrLf & " where " & NomeContabilità & ".IDConto = " & Nome_tabella & ".IDConto "

        '_______ aggiunto 21-04-2022
        sql = sql & vbCrLf & " and "

        ' DateSerial rebuilds DateArray(0) from its year, month and day. The lower bound is
        ' therefore a plain date at midnight.
        data = DateSerial(Year(DateArray(0)), Month(DateArray(0)), Day(DateArray(0)))

        ' The shared flag DataRep chooses whether ranges filter on DataReport or on
        ' datatransazione. Every range in the statement tests the same flag, so all columns use
        ' the same date column.
        If DataRep = False Then
            sql = sql & vbCrLf & " datatransazione between " & StringaData(data)
        Else
            sql = sql & vbCrLf & " DataReport between " & StringaData(data)
        End If

        ' The first period ends on the last day of month Mese. That is in the same year when
        ' DateArray(0)'s month comes before Mese, and in the next year otherwise. DateSerial(y,
        ' Mese + 1, 0) is the day before the first of month Mese + 1, and month 13 rolls into
        ' January. For 15 Nov 2002 with Mese = 6, month 11 is not below 6, giving DateSerial(2003,
        ' 7, 0) = 30 Jun 2003. For 1 Dec 2021 with Mese = 12 the result is 31 Dec 2022. Unlike
        ' later periods, this end is not capped at DataFine.
        If Month(DateArray(0)) < Mese Or Month(DateArray(0)) = 0 Then
            data = DateSerial(Year(DateArray(0)), Mese + 1, 0)
        Else
            data = DateSerial(Year(DateArray(0)) + 1, Mese + 1, 0)
        End If


        ' BETWEEN includes both bounds, so ledger rows dated on the start day or the end day are
        ' counted.
        sql = sql & vbCrLf & " and " & StringaData(data)

        ' This drops every ledger row whose transaction, matched on NumeroTransazione and idsede,
        ' has any line on the accounts returned by Id_contoApertura, Id_contoChiusuraP or
        ' Id_contoChiusuraE. Such transactions add nothing to any realized amount. The three
        ' functions are called each time the filter is built, and their results go in as literals.
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " )))  "
        sql = sql & vbCrLf & " )"

        ' This is the ELSE copy of the same subquery, returned when the first copy is not NULL.
        sql = sql & vbCrLf & " IS NULL THEN 0 ELSE"
        sql = sql & vbCrLf & "("
        sql = sql & vbCrLf & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
        sql = sql & vbCrLf & " FROM " & NomeContabilità & " "
        sql = sql & vbCrLf & " where " & NomeContabilità & ".IDConto = " & Nome_tabella & ".IDConto "

        '_______ aggiunto 21-04-2022
        sql = sql & vbCrLf & " and "

        ' By this point data has moved to the period end, so it is rebuilt from DateArray(0). That
        ' gives the ELSE copy the same lower bound as the NULL test.
        data = DateSerial(Year(DateArray(0)), Month(DateArray(0)), Day(DateArray(0)))

        If DataRep = False Then
            sql = sql & vbCrLf & " datatransazione between " & StringaData(data)
        Else
            sql = sql & vbCrLf & " DataReport between " & StringaData(data)
        End If

        ' This repeats the end-date rule above, so both copies of BudgetRealizzato1 cover the same
        ' range.
        If Month(DateArray(0)) < Mese Or Month(DateArray(0)) = 0 Then
            data = DateSerial(Year(DateArray(0)), Mese + 1, 0)
        Else
            data = DateSerial(Year(DateArray(0)) + 1, Mese + 1, 0)
        End If

        sql = sql & vbCrLf & " and " & StringaData(data)

        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " )))  "
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " END "
        sql = sql & vbCrLf & " AS "


        ' dataPerido1 carries the end date of the first period, spelled dataPerido in every column
        ' name. The same value in data is where the loop starts.
        sql = sql & vbCrLf & " BudgetRealizzato1, "
        sql = sql & StringaData(data) & " as dataPerido1,"
        ' i counts the period columns emitted so far. The loop continues while the last period
        ' ended before DataFine and i has not passed N_Interim. Each pass increments i first and
        ' then emits column i, so there can be up to N_Interim + 1 periods. With DateArray(0) = 1
        ' Jan 2020, Mese = 12, DataFine = 31 Dec 2022 and N_Interim = 5, the periods are 2020,
        ' 2021 and 2022, and the loop stops when data reaches DataFine.
        i = 1
        Do While data < DataFine

            ' The guard runs before i is incremented. With N_Interim = 3, passes still run for i =
            ' 1, 2 and 3, emitting columns 2, 3 and 4.
            If i > N_Interim Then Exit Do

            i = i + 1
            sql = sql & vbCrLf & " CASE WHEN "
            sql = sql & vbCrLf & "("
            sql = sql & vbCrLf & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
            sql = sql & vbCrLf & " FROM " & NomeContabilità & " "
            sql = sql & vbCrLf & " where " & NomeContabilità & ".IDConto = " & Nome_tabella & ".IDConto "

            '_______ aggiunto 21-04-2022
            sql = sql & vbCrLf & " and "

            ' The next period starts the day after the previous end. DateSerial rolls day overflow
            ' into the next month, so 31 Dec 2020 gives DateSerial(2020, 12, 32) = 1 Jan 2021.
            data = DateSerial(Year(data), Month(data), Day(data) + 1)
            ' The start is saved because data is overwritten with the period end before the ELSE
            ' copy needs the start again.
            dataPeriodo = data


            If DataRep = False Then
                sql = sql & vbCrLf & " datatransazione between " & StringaData(data)
            Else
                sql = sql & vbCrLf & " DataReport between " & StringaData(data)
            End If


            'PROVA
            If Month(data) < Mese Then
                ' Each start falls on the day after the last day of Mese, so its month is Mese +
                ' 1, or January when Mese is 12. With Mese = 12, a start of 1 Jan 2021 gives 31
                ' Dec 2021. With Mese = 6, a start of 1 Jul 2021 gives DateSerial(2022, 7, 0) = 30
                ' Jun 2022.
                data = DateSerial(Year(data), Mese + 1, 0)
            Else
                data = DateSerial(Year(data) + 1, Mese + 1, 0)
            End If
            ' The cap makes the last period end exactly on DataFine even when it covers less than
            ' a year. With Mese = 12 and DataFine = 15 Nov 2022, a start of 1 Jan 2022 ends on 15
            ' Nov 2022. After capping, data equals DataFine, so the loop test fails and no further
            ' period is emitted.
            If data > DataFine Then
                data = DataFine
            End If

            ' The upper bound is the possibly capped period end computed just above.
            sql = sql & vbCrLf & " and " & StringaData(data)

            ' This applies the same exclusion of transactions that touch the opening or closing
            ' accounts, as in the first period.
            sql = sql & vbCrLf & " and (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " )))  "

            sql = sql & vbCrLf & " )"
            ' As with BudgetRealizzato1, a period with no matching ledger rows shows 0 instead of
            ' NULL.
            sql = sql & vbCrLf & " IS NULL THEN 0 ELSE"
            sql = sql & vbCrLf & "("
            sql = sql & vbCrLf & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
            sql = sql & vbCrLf & " FROM " & NomeContabilità & " "
            sql = sql & vbCrLf & " where " & NomeContabilità & ".IDConto = " & Nome_tabella & ".IDConto "

            '_______ aggiunto 21-04-2022
            sql = sql & vbCrLf & " and "

            ' data is reset to the saved start so the ELSE copy recomputes the same end. Without
            ' this, the second subquery would begin after the current period and return a
            ' different range than the NULL test.
            data = dataPeriodo


            If DataRep = False Then
                sql = sql & vbCrLf & " datatransazione between " & StringaData(data)
            Else
                sql = sql & vbCrLf & " DataReport between " & StringaData(data)
            End If


            'PROVA
            If Month(data) < Mese Then
                ' This repeats the end-date rule of the NULL-test copy, including the DataFine cap
                ' below, so both copies match.
                data = DateSerial(Year(data), Mese + 1, 0)
            Else
                data = DateSerial(Year(data) + 1, Mese + 1, 0)
            End If
            If data > DataFine Then
                data = DataFine
            End If

            sql = sql & vbCrLf & " and " & StringaData(data)

            sql = sql & vbCrLf & " and (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " )))  "

            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " END "
            sql = sql & vbCrLf & " AS "

            ' Column names take the current i, giving BudgetRealizzato2 with dataPerido2, then
            ' BudgetRealizzato3 with dataPerido3, and so on. data now holds this period's end,
            ' which the next loop pass starts from.
            sql = sql & vbCrLf & " BudgetRealizzato" & i & ", "
            sql = sql & StringaData(data) & " as dataPerido" & i & ","

        Loop

        ' N_Interim is overwritten with the number of per-period column pairs in the view. The
        ' earlier example with the years 2020 to 2022 returns 3, whatever value was passed in.
        N_Interim = i

        '_______________
        sql = sql & vbCrLf & " CASE WHEN "
        ' The unnumbered BudgetRealizzato column is the realized total from DateArray(0) to
        ' DataFine in a single range. It uses the same debit-minus-credit sum and the same
        ' transaction exclusion as the periods.
        sql = sql & vbCrLf & "("
        sql = sql & vbCrLf & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2))"
        sql = sql & vbCrLf & " FROM " & NomeContabilità & " "
        sql = sql & vbCrLf & " where " & NomeContabilità & ".IDConto = " & Nome_tabella & ".IDConto "

        '_______ aggiunto 21-04-2022
        sql = sql & vbCrLf & " and "
        ' data still holds the last period end from the loop, so the lower bound is rebuilt from
        ' DateArray(0).
        data = DateSerial(Year(DateArray(0)), Month(DateArray(0)), Day(DateArray(0)))

        If DataRep = False Then
            sql = sql & vbCrLf & " datatransazione between " & StringaData(data)
        Else
            sql = sql & vbCrLf & " DataReport between " & StringaData(data)
        End If

        ' The upper bound is DataFine itself, not a month-end computed from Mese.
        sql = sql & vbCrLf & " and " & StringaData(DataFine)

        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " )))  "

        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " IS NULL THEN 0 ELSE"
        sql = sql & vbCrLf & "("
        sql = sql & vbCrLf & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2))"
        sql = sql & vbCrLf & " FROM " & NomeContabilità & " "
        sql = sql & vbCrLf & " where " & NomeContabilità & ".IDConto = " & Nome_tabella & ".IDConto "

        '_______ aggiunto 21-04-2022
        sql = sql & vbCrLf & " and "
        ' The ELSE copy of the total gets the same lower bound as its NULL test.
        data = DateSerial(Year(DateArray(0)), Month(DateArray(0)), Day(DateArray(0)))

        If DataRep = False Then
            sql = sql & vbCrLf & " datatransazione between " & StringaData(data)
        Else
            sql = sql & vbCrLf & " DataReport between " & StringaData(data)
        End If

        ' Its upper bound is also DataFine, matching the NULL-test copy.
        sql = sql & vbCrLf & " and " & StringaData(DataFine)

        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " )))  "

        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " END "
        sql = sql & vbCrLf & " AS "

        ' This is the last select column and the only one without a trailing comma, so FROM can
        ' follow directly.
        sql = sql & vbCrLf & " BudgetRealizzato" & ""

        ' The LEFT JOINs keep budget rows whose idconto has no conti row, or whose IdTitolo has no
        ' ContiTitoli row. For those rows BudgetItem, category and IdTitolo come out NULL.
        sql = sql & vbCrLf & " FROM " & Nome_tabella & "  "
        sql = sql & vbCrLf & " left JOIN conti ON "
        sql = sql & Nome_tabella & ".idconto = conti.idconto"
        sql = sql & vbCrLf & " LEFT JOIN ContiTitoli  ON  Conti.IdTitolo = ContiTitoli.IdTitolo"


        ' Every non-aggregate, non-constant select column must be listed here. The correlated
        ' subqueries refer only to Nome_tabella.IDConto, which is grouped. Budget rows that share
        ' all these values collapse into one view row, with their budget and revision figures
        ' summed.
        sql = sql & vbCrLf & " GROUP BY "

        '-------------
        'Se la contabilità è stata fatta sul numero pari di progetto
        sql = sql & vbCrLf & " ContiTitoli.BudgetItem,"
        sql = sql & vbCrLf & " conti.category,"
        sql = sql & vbCrLf & " Conti.IdTitolo,"

        ' These must match the budget-table columns selected at the top, one for one.
        sql = sql & Nome_tabella & ".idconto, "
        sql = sql & Nome_tabella & ".ContoReport, "
        sql = sql & Nome_tabella & ".NomeConto, "
        sql = sql & Nome_tabella & ".PContribution,  "
        sql = sql & Nome_tabella & ".O_Contribution  "

        ' Error trapping is reset here, so a SQL error raised by CREATE VIEW reaches the caller.
        On Error GoTo 0
        ' Error trapping is off by this point, so a malformed statement, for example from a
        ' missing column in Nome_tabella, raises an error in the caller.
        cn.Execute(sql)

    End Sub

End Module
