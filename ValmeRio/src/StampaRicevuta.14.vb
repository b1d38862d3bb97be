' Builds two database views that feed a report comparing a project's budget with its booked
' spending. The SQL text is assembled in the shared sql string and run on the shared connection
' cn. StampaBudgetSal first drops both views, then creates PreparaStampaSalTmp, which reads the
' budget table it is given, joins account, title and project data, and adds two ledger totals per
' account. It then creates PreparaStampaSal, which selects from the first view and sums its rows,
' so the first view must exist before the second is created. Id_Progetto, Id_Valuta,
' NomeContabilità and DataRep are shared values that shape the SQL, and any defaults assigned here
' stay in them after the call.
Partial Module StampaRicevuta


    ''' <summary>
    ''' Nome_tabella names the budget table and is spliced in as an identifier, so that table needs
    ''' the budget_, expenses_, Revision, BudgetRevised, BudgetApproved, budgetproposal,
    ''' PContribution, O_Contribution, ContoReport, NomeConto and idValuta columns the chosen
    ''' branches refer to. N_Interim picks how many period columns are added into BudgetApproved,
    ''' and N_revisione picks how many revisions are summed. Inizio and DataProroga bound the
    ''' eligible-spend window, and DateArray(0) and DataFine bound the realised-spend window.
    ''' Because the parameters are ByRef, the defaults set for N_Interim and N_revisione are written
    ''' back to the caller's variables.
    ''' </summary>
    Public Sub StampaBudgetSal(ByRef Nome_tabella As String, ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date, ByRef DataFine As Date, ByRef DataProroga As Date, ByRef Inizio As Date)
        ' Holds the start date of whichever ledger window is being written. It is recomputed
        ' before each of the four subqueries.
        Dim DataDa As Date
        ' Every error from here up to the first CREATE is skipped. This lets the drops below fail
        ' harmlessly when the views do not exist yet, but it also hides any failure while the SQL
        ' text is being built.
        On Error Resume Next
        ' The Tmp view is dropped before the view that selects from it. Both drops must run before
        ' the CREATEs, because CREATE VIEW fails on a name that already exists.
        sql = "drop view PreparaStampaSalTmp"
        cn.Execute(sql)
        sql = "drop view PreparaStampaSal"
        cn.Execute(sql)

        ' Id_Valuta is shared state, so this default stays after the call. The value 1001 selects
        ' the budget_ and BudgetApproved columns below, and any other value selects the expenses_
        ' and budgetproposal columns.
        If IsNt(Id_Valuta) Then Id_Valuta = 1001
        ' The first view computes the per-account figures. Its column names are the ones
        ' PreparaStampaSal selects and groups by, so renaming a column here means renaming it
        ' there too.
        sql = " CREATE VIEW [PreparaStampaSalTmp] AS "
        sql = sql & vbCrLf & " SELECT TOP 100 PERCENT "
        ' Project id, currency id and the three dates are written into the view as literals, so
        ' every row carries the same values, and the view must be rebuilt whenever any of them
        ' changes.
        sql = sql & Id_Progetto & " as IDprogetto, "
        sql = sql & Id_Valuta & " as IDValuta, "
        sql = sql & StringaData(DateArray(0)) & " as DataInizio, "
        sql = sql & StringaData(DataProroga) & " as DataEleggibile, "
        sql = sql & StringaData(DataFine) & " as datafine, "
        sql = sql & vbCrLf & " progettitermine.UltimoReport, "
        sql = sql & vbCrLf & " progettitermine.dataRendiconto as dataRendicontoPresentato,"
        ' The columns here and through O_Contribution are plain, not aggregated, so each one is
        ' also listed in the GROUP BY further down.
        sql = sql & Nome_tabella & ".idconto, "
        sql = sql & vbCrLf & " ContiTitoli.BudgetItem as BudgetItem,"
        sql = sql & vbCrLf & " conti.category,"
        sql = sql & vbCrLf & " Conti.IdTitolo,"
        sql = sql & Nome_tabella & ".ContoReport, "
        sql = sql & Nome_tabella & ".NomeConto, "
        sql = sql & Nome_tabella & ".PContribution,  "
        sql = sql & Nome_tabella & ".O_Contribution,  "

        ' An unset interim count falls back to one period. Because the parameter is ByRef, the 1
        ' is also stored in the caller's variable.
        If IsNt(N_Interim) Then N_Interim = 1
        ' The currency decides which family of period columns is summed into BudgetApproved:
        ' budget_ columns for 1001, expenses_ columns otherwise.
        If Id_Valuta = 1001 Then


            ' N_Interim = k adds the first k columns of the sequence budget_1_1, budget_2_1,
            ' budget_1_2, budget_2_2 … budget_2_6, in which the first index alternates and the
            ' second rises every two steps. For example, k = 3 gives sum(T.budget_1_1 + T.
            ' budget_2_1 + T. budget_1_2) As BudgetApproved, where T is Nome_tabella.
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
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".budget_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_2"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
                Case 5
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".budget_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_3"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
                Case 6
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".budget_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_3"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
                Case 7
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".budget_1_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_1"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_2"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_2_3"
                    sql = sql & vbCrLf & " + " & Nome_tabella & ". budget_1_4"
                    sql = sql & vbCrLf & ") As BudgetApproved,  "
                Case 8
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
                ' Values the cases do not list, such as 0, negatives or anything above 12, take
                ' all twelve columns, the same as Case 12.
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
            ' N_Interim was already defaulted before the outer If, so this test only repeats that
            ' default.
            If IsNt(N_Interim) Then N_Interim = 1
            ' Follows the same column order and counts as the budget_ branch, but uses expenses_
            ' columns. For example, N_Interim = 2 gives sum(T.expenses_1_1 + T. expenses_2_1). The
            ' result keeps the alias BudgetApproved, so the second view treats both branches
            ' alike.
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
        ' With no revision number, the Case Else branch below is used, and 0 is written back to
        ' the caller.
        If IsNt(N_revisione) Then N_revisione = 0
        If Id_Valuta = 1001 Then
            ' N_revisione = n produces three columns. FirstBudgetRevised is the summed
            ' BudgetApproved, revision adds sum(Revision1) through sum(Revisionn), and
            ' BudgetRevised takes sum(BudgetRevisedn). For example, with n = 3 and one row holding
            ' Revision1 = 100, Revision2 = -30 and Revision3 = 50, revision is 120 and
            ' BudgetRevised is that row's BudgetRevised3.
            Select Case N_revisione
                Case 1
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetApproved) as FirstBudgetRevised,"
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision1) As revision,"
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".BudgetRevised1) As BudgetRevised  "
                Case 2
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetApproved) as FirstBudgetRevised,"
                    sql = sql & vbCrLf & "(sum(" & Nome_tabella & ".Revision1)  +"
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision2)) As revision,"
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised2) as BudgetRevised  "
                Case 3
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetApproved) as FirstBudgetRevised,"
                    sql = sql & vbCrLf & "(sum(" & Nome_tabella & ".Revision1)  +"
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision2)  +"
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision3)) As revision,"
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised3) As BudgetRevised  "
                Case 4

                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetApproved) as FirstBudgetRevised,"
                    sql = sql & vbCrLf & "(sum(" & Nome_tabella & ".Revision1)  +"
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision2)  +"
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision3)  +"
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision4)) As revision,"
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised4) as BudgetRevised  "
                Case 5

                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetApproved) as FirstBudgetRevised,"
                    sql = sql & vbCrLf & "(sum(" & Nome_tabella & ".Revision1)  +"
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision2)  +"
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision3)  +"
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision4)  +"
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision5)) As revision,"
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised5) as BudgetRevised  "
                ' Used for 0, negatives and anything above 5. revision is the literal 0, and
                ' BudgetRevised repeats the approved total cast to decimal(18, 2).
                Case Else
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetApproved) as FirstBudgetRevised,"
                    sql = sql & vbCrLf & "0 As revision,"
                    sql = sql & vbCrLf & "cast( sum(" & Nome_tabella & ".BudgetApproved) AS decimal(18, 2)) as BudgetRevised  "
            End Select
        Else
            ' For other currencies, the baseline column is budgetproposal instead of
            ' BudgetApproved. The Revision and BudgetRevised columns are the same ones used in the
            ' 1001 branch.
            Select Case N_revisione
                Case 1
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".budgetproposal) as FirstBudgetRevised,"
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision1) As revision,"
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".BudgetRevised1) As BudgetRevised  "
                Case 2
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".budgetproposal) as FirstBudgetRevised,"
                    sql = sql & vbCrLf & "(sum(" & Nome_tabella & ".Revision1)  +"
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision2)) As revision,"
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised2) as BudgetRevised  "
                Case 3
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".budgetproposal) as FirstBudgetRevised,"
                    sql = sql & vbCrLf & "(sum(" & Nome_tabella & ".Revision1)  +"
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision2)  +"
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision3)) As revision,"
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised3) As BudgetRevised  "
                Case 4

                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".budgetproposal) as FirstBudgetRevised,"
                    sql = sql & vbCrLf & "(sum(" & Nome_tabella & ".Revision1)  +"
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision2)  +"
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision3)  +"
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision4)) As revision,"
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised4) as BudgetRevised  "
                Case 5

                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".budgetproposal) as FirstBudgetRevised,"
                    sql = sql & vbCrLf & "(sum(" & Nome_tabella & ".Revision1)  +"
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision2)  +"
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision3)  +"
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision4)  +"
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision5)) As revision,"
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised5) as BudgetRevised  "
                ' As in the 1001 branch, with no revision the baseline is reused, here
                ' budgetproposal, for both FirstBudgetRevised and BudgetRevised.
                Case Else
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Budgetproposal) as FirstBudgetRevised,"
                    sql = sql & vbCrLf & "0 As revision,"
                    sql = sql & vbCrLf & "cast( sum(" & Nome_tabella & ".Budgetproposal) AS decimal(18, 2)) as BudgetRevised  "
            End Select

        End If

        ' In every branch above, the BudgetRevised line ends without a comma, so this supplies the
        ' separator before SpeseEleggibili.
        sql = sql & vbCrLf & ", "
        ' NomeContabilità is the ledger table name spliced into the subqueries. This default stays
        ' in the shared variable after the call.
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        ' SUM over no matching ledger rows returns NULL, so the subquery is tested and turned into
        ' 0. The ELSE part repeats the same subquery to return the real total.
        sql = sql & vbCrLf & " CASE WHEN "
        sql = sql & vbCrLf & "("
        ' Net movement per account is debit minus credit. For example, rows of 500 debit and 120
        ' credit give 380.00.
        sql = sql & vbCrLf & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2))"
        sql = sql & vbCrLf & " FROM " & NomeContabilità & " "
        ' The subquery is correlated with the budget row's account. This works because IDConto is
        ' in the outer GROUP BY.
        sql = sql & vbCrLf & " where " & NomeContabilità & ".IDConto = " & Nome_tabella & ".IDConto "
        sql = sql & vbCrLf & " and "
        ' DateSerial keeps only the year, month and day of Inizio, so the window starts at
        ' midnight of that day.
        DataDa = DateSerial(Year(Inizio), Month(Inizio), Day(Inizio))

        ' DataRep decides which ledger date filters the rows: datatransazione when it is False,
        ' DataReport otherwise.
        If DataRep = False Then
            sql = sql & vbCrLf & " datatransazione between " & StringaData(DataDa)
        Else
            sql = sql & vbCrLf & " DataReport between " & StringaData(DataDa)
        End If

        ' BETWEEN includes both ends, so movements dated exactly on DataProroga count as eligible.
        sql = sql & vbCrLf & " and " & StringaData(DataProroga)
        ' A whole transaction is left out when any of its rows with the same NumeroTransazione and
        ' idsede is on the opening account or either closing account. For example, if transaction
        ' 42 at site 1 has one row on the opening account, its row on the budget account is
        ' excluded too.
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
        ' The transaction number is matched together with idsede, so a transaction is identified
        ' by both values, and equal numbers at different sites are not linked.
        sql = sql & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
        sql = sql & vbCrLf & " and (" '--------idconto di chiusura o apertura
        ' The opening and closing account ids are fetched and written into the text as literals.
        ' These calls run again for each of the four subqueries.
        sql = sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoApertura() '------idconto di apertura
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraP() ''ChiusuraP
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraE() ''ChiusuraE
        sql = sql & vbCrLf & " )))  "
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " IS NULL THEN 0 ELSE"

        ' The ELSE part must stay identical to the WHEN subquery above, or a non-NULL test could
        ' return a total computed under different rules.
        sql = sql & vbCrLf & "("
        sql = sql & vbCrLf & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2))"
        sql = sql & vbCrLf & " FROM " & NomeContabilità & " "
        sql = sql & vbCrLf & " where " & NomeContabilità & ".IDConto = " & Nome_tabella & ".IDConto "
        sql = sql & vbCrLf & " and "


        ' Gives the same start as before. Inizio still bounds the eligible-spend total in this
        ' repeated subquery.
        DataDa = DateSerial(Year(Inizio), Month(Inizio), Day(Inizio))

        If DataRep = False Then
            sql = sql & vbCrLf & " datatransazione between " & StringaData(DataDa)
        Else
            sql = sql & vbCrLf & " DataReport between " & StringaData(DataDa)
        End If



        ' The end of the window is again DataProroga, matching the WHEN part.
        sql = sql & vbCrLf & " and " & StringaData(DataProroga)
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
        sql = sql & vbCrLf & " and (" '--------idconto di chiusura o apertura
        sql = sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoApertura() '------idconto di apertura
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraP() ''ChiusuraP
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraE() ''ChiusuraE
        sql = sql & vbCrLf & " )))  "
        sql = sql & vbCrLf & " )"
        ' Closes the CASE. An account with no qualifying movements shows 0, not NULL.
        sql = sql & vbCrLf & " END "

        sql = sql & vbCrLf & " AS "
        ' SpeseEleggibili is the net ledger movement from Inizio to DataProroga.
        sql = sql & vbCrLf & " SpeseEleggibili,"

        ' The second ledger total uses the same rules but a different window, from DateArray(0) to
        ' DataFine.
        sql = sql & vbCrLf & " CASE WHEN "
        sql = sql & vbCrLf & "("
        sql = sql & vbCrLf & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2))"
        sql = sql & vbCrLf & " FROM " & NomeContabilità & " "
        sql = sql & vbCrLf & " where " & NomeContabilità & ".IDConto = " & Nome_tabella & ".IDConto "
        sql = sql & vbCrLf & " and "


        ' The start now comes from DateArray(0), which is also shown as DataInizio, so the array
        ' needs at least one element. DateSerial again drops the time of day.
        DataDa = DateSerial(Year(DateArray(0)), Month(DateArray(0)), Day(DateArray(0)))

        If DataRep = False Then
            sql = sql & vbCrLf & " datatransazione between " & StringaData(DataDa)
        Else
            sql = sql & vbCrLf & " DataReport between " & StringaData(DataDa)
        End If


        ' DataFine closes the realised-spend window, and the end day is included.
        sql = sql & vbCrLf & " and " & StringaData(DataFine)
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
        sql = sql & vbCrLf & " and (" '--------idconto di chiusura o apertura
        sql = sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoApertura() '------idconto di apertura
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraP() ''ChiusuraP
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraE() ''ChiusuraE
        sql = sql & vbCrLf & " )))  "
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " IS NULL THEN 0 ELSE"

        ' This copy must stay identical to the WHEN subquery just above it.
        sql = sql & vbCrLf & "("
        sql = sql & vbCrLf & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2))"
        sql = sql & vbCrLf & " FROM " & NomeContabilità & " "
        sql = sql & vbCrLf & " where " & NomeContabilità & ".IDConto = " & Nome_tabella & ".IDConto "
        sql = sql & vbCrLf & " and "


        ' Gives the same start as the previous assignment, so both halves of this CASE use the
        ' same window.
        DataDa = DateSerial(Year(DateArray(0)), Month(DateArray(0)), Day(DateArray(0)))

        If DataRep = False Then
            sql = sql & vbCrLf & " datatransazione between " & StringaData(DataDa)
        Else
            sql = sql & vbCrLf & " DataReport between " & StringaData(DataDa)
        End If

        ' The end again matches the WHEN part, so both halves cover the same period.
        sql = sql & vbCrLf & " and " & StringaData(DataFine)
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
        sql = sql & vbCrLf & " and (" '--------idconto di chiusura o apertura
        sql = sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoApertura() '------idconto di apertura
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraP() ''ChiusuraP
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraE() ''ChiusuraE
        sql = sql & vbCrLf & " )))  "
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " END "
        sql = sql & vbCrLf & " AS "
        ' BudgetRealizzato is the net ledger movement from DateArray(0) to DataFine.
        sql = sql & vbCrLf & "  BudgetRealizzato"
        ' Every row of the budget table is kept by the left joins. When there is no matching
        ' account, title or project, category, BudgetItem and the project columns come back NULL
        ' instead of the row being dropped.
        sql = sql & vbCrLf & " FROM " & Nome_tabella & "  "
        sql = sql & vbCrLf & " left JOIN conti ON " & Nome_tabella & ".idconto = conti.idconto"
        sql = sql & vbCrLf & " LEFT JOIN ContiTitoli  ON   Conti.IdTitolo = ContiTitoli.IdTitolo"

        sql = sql & vbCrLf & " LEFT OUTER JOIN"
        ' Project data is reached through the account's IdProgetto, not through Id_Progetto. The
        ' project id column is the literal written at the top.
        sql = sql & vbCrLf & " progettitermine ON progettitermine.ID = conti.IdProgetto"
        ' Every column in the select list that is neither aggregated nor a literal must appear
        ' here. A column added above from Nome_tabella or the joined tables needs a matching entry
        ' here.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " ContiTitoli.BudgetItem,"
        sql = sql & vbCrLf & " conti.category,"
        sql = sql & vbCrLf & " Conti.IdTitolo,"

        sql = sql & Nome_tabella & ".idconto, "
        ' idValuta of the budget table is grouped on but not selected. Rows of one account that
        ' differ only in idValuta therefore stay separate in the Tmp view, and PreparaStampaSal
        ' then sums them into one row.
        sql = sql & Nome_tabella & ".idValuta, "
        sql = sql & Nome_tabella & ".ContoReport, "
        sql = sql & Nome_tabella & ".NomeConto, "
        sql = sql & Nome_tabella & ".PContribution,  "
        sql = sql & Nome_tabella & ".O_Contribution,  "
        sql = sql & vbCrLf & " progettitermine.UltimoReport, "
        sql = sql & vbCrLf & " progettitermine.dataRendiconto"

        ' From here an error jumps to database_err, which raises it to the caller, so a failed
        ' CREATE stops the routine before the second view is attempted.
        On Error GoTo database_err
        ' Creates the Tmp view. Under the handler just set, a failure here raises to the caller
        ' before the second view is tried.
        cn.Execute(sql)

        ' The second view turns the Tmp rows into the figures the report reads, one row for each
        ' combination of the grouped columns.
        sql = " CREATE VIEW [PreparaStampaSal] AS "
        sql = sql & vbCrLf & " SELECT    "


        sql = sql & vbCrLf & " IDprogetto,"
        sql = sql & vbCrLf & " IDValuta, "
        sql = sql & vbCrLf & " DataInizio,"
        sql = sql & vbCrLf & " DataEleggibile,"


        sql = sql & vbCrLf & " datafine,"
        sql = sql & vbCrLf & " UltimoReport,"
        sql = sql & vbCrLf & " dataRendicontoPresentato,"
        sql = sql & vbCrLf & " BudgetItem,"
        sql = sql & vbCrLf & " category,"
        sql = sql & vbCrLf & " IdTitolo,"
        sql = sql & vbCrLf & " ContoReport,"
        sql = sql & vbCrLf & " NomeConto,"
        sql = sql & vbCrLf & " PContribution,"
        sql = sql & vbCrLf & " O_Contribution,"
        ' Each amount is summed across the Tmp rows of a group and cast to decimal(18, 2), so the
        ' report gets two decimal places whichever branch produced the column.
        sql = sql & vbCrLf & " CAST(SUM(BudgetApproved)  AS decimal(18, 2)) AS BudgetApproved,"
        sql = sql & vbCrLf & " CAST(SUM(FirstBudgetRevised)  AS decimal(18, 2)) AS FirstBudgetRevised,"
        sql = sql & vbCrLf & " CAST(SUM(revision)  AS decimal(18, 2)) AS revision,"
        sql = sql & vbCrLf & " CAST(SUM(BudgetRevised)  AS decimal(18, 2)) AS BudgetRevised,"

        sql = sql & vbCrLf & " CAST(SUM(SpeseEleggibili)  AS decimal(18, 2)) AS SpeseEleggibili,"
        sql = sql & vbCrLf & " CAST(SUM(BudgetRealizzato)  AS decimal(18, 2)) AS BudgetRealizzato"

        sql = sql & vbCrLf & " FROM "
        ' This view reads the Tmp view by name, so the Tmp view must exist when this CREATE runs.
        sql = sql & vbCrLf & " PreparaStampaSalTmp"
        ' The grouping list matches every non-aggregated column selected above. A column added to
        ' one list must also be added to the other.
        sql = sql & vbCrLf & " Group By"
        sql = sql & vbCrLf & " IDprogetto,"
        sql = sql & vbCrLf & " IDValuta, "
        sql = sql & vbCrLf & " DataInizio,"
        sql = sql & vbCrLf & " DataEleggibile,"

        sql = sql & vbCrLf & " datafine,"

        sql = sql & vbCrLf & " UltimoReport,"
        sql = sql & vbCrLf & " dataRendicontoPresentato,"
        sql = sql & vbCrLf & " BudgetItem,"
        sql = sql & vbCrLf & " category,"
        sql = sql & vbCrLf & " IdTitolo,"
        sql = sql & vbCrLf & " ContoReport,"
        sql = sql & vbCrLf & " NomeConto,"
        sql = sql & vbCrLf & " PContribution,"
        sql = sql & vbCrLf & " O_Contribution "


        ' Creates the final view. An error here goes to the handler, which re-raises it.
        cn.Execute(sql)
        ' Exit Sub keeps the normal path from running into database_err.
        Exit Sub


' Raises the error again so the caller sees the failure.
database_err:
        ' If only this second CREATE failed, PreparaStampaSalTmp has already been created and
        ' stays. The drops at the start of the next call remove it.
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Sub


End Module
