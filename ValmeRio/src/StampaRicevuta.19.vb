' Rebuilds two SQL Server views on the shared connection cn. Each time it drops the old view,
' assembles a CREATE VIEW statement in the shared Ssql string and executes it.
' StampaBudgetInterims builds StampaBudgetVis: per-account sums from the project's budget table,
' whose name comes from F_TabBudget. That includes revision totals picked by N_revisione, the
' project's start and end dates, and eighteen literal dates from ArrDate. PreparaElencoConti
' builds PreparaPrevisionale, which lists each account and idsedeamm pair in partitadoppia for one
' project. Both procedures show SQL errors in a message box instead of raising them.
Partial Module StampaRicevuta
    ''' <summary>
    ''' C_Progetto is ByRef. When IsNt reports it as null, it is replaced by 10000001 while the view
    ''' is built, and on every exit path it is set to 0. A caller that passed a null value therefore
    ''' gets 0 back.
    ''' </summary>
    Public Sub StampaBudgetInterims(ByRef C_Progetto As Double)

        ' Records that C_Progetto was substituted, so it can be reset before leaving.
        Dim FlagErr As Boolean
        ' The drop fails when the view does not exist yet. Errors are ignored here so that the
        ' CREATE VIEW below can still run.
        On Error Resume Next

        Ssql = "drop view StampaBudgetVis"
        cn.Execute(Ssql)
        ' From here on, an error jumps to Canc1, which shows the message and leaves without
        ' creating the view.
        On Error GoTo Canc1

        ' This call runs for every project. When none of the forms checked below is loaded, the
        ' Else branch calls it a second time.
        CaricaDateReport(C_Progetto)

        ' Errors are suppressed so that a non-numeric Revisions text, which makes CShort fail,
        ' skips the assignment. N_revisione then keeps its previous value.
        On Error Resume Next
        ' The first loaded form in this order wins. When Gestione_BudgetTabUn is loaded, nothing
        ' is read and N_revisione keeps whatever it already held.
        If IsLd("Gestione_BudgetTabUn") Then

        ElseIf IsLd("Gestione_BudgetReportAndSAL") Then
            ' This value drives the Select Case blocks below. Any value outside 1 to 5, including
            ' 0, falls into Case Else.
            N_revisione = CShort(Gestione_BudgetReportAndSAL.Revisions.Text)
        ElseIf IsLd("Gestione_BudgetReportAndSALExtra") Then
            N_revisione = CShort(Gestione_BudgetReportAndSALExtra.Revisions.Text)
        Else
            CaricaDateReport(C_Progetto)
        End If
        On Error GoTo Canc1

        If IsNt(C_Progetto) Then
            FlagErr = True
            C_Progetto = 10000001
        End If

        ' The table name is concatenated directly into the SQL and prefixes every budget column
        ' reference.
        Nome_tabella = F_TabBudget(C_Progetto)

        Ssql = " CREATE VIEW [StampaBudgetVis] AS "
        Ssql = Ssql & vbCrLf & " SELECT TOP 100 PERCENT "
        Ssql = Ssql & C_Progetto & " as IDprogetto, "
        Ssql = Ssql & Nome_tabella & ".IDValuta, "

        ' StringaData turns the dates into SQL literals. The end date is the later of the
        ' extension date and the end date. For example, end 30 June with extension 31 December
        ' gives 31 December, and equal dates give the end date.
        Ssql = Ssql & StringaData(F_DateStart(C_Progetto)) & " as DataInizio, "
        If F_DateProroga(C_Progetto) > F_DateEnd(C_Progetto) Then
            Ssql = Ssql & StringaData(F_DateProroga(C_Progetto))
        Else
            Ssql = Ssql & StringaData(F_DateEnd(C_Progetto))
        End If
        Ssql = Ssql & vbCrLf & " as datafine, "
        Ssql = Ssql & Nome_tabella & ".idconto, "

        Ssql = Ssql & vbCrLf & " ContiTitoli.BudgetItem as BudgetItem,"
        Ssql = Ssql & vbCrLf & " ContiTitoli.Titolo as TipoConto,"
        Ssql = Ssql & vbCrLf & " conti.category,"
        Ssql = Ssql & vbCrLf & " Conti.IdTitolo,"

        Ssql = Ssql & Nome_tabella & ".ContoReport, "
        Ssql = Ssql & Nome_tabella & ".NomeConto, "

        Ssql = Ssql & Nome_tabella & ".QuotaOng,  "
        Ssql = Ssql & Nome_tabella & ".QuotaTerzi,  "
        Ssql = Ssql & Nome_tabella & ".QuotaAltri,  "

        ' Id_Valuta is shared state, so a value already set, including one left from an earlier
        ' call, is used instead of the project's report currency.
        If IsNt(Id_Valuta) Then
            Id_Valuta = F_ValutaReport(C_Progetto)
        End If

        ' In the 1001 branch the revision figures are divided by the project's budget rate and the
        ' budget_* columns are summed. Every other value uses the expenses_* columns and
        ' budgetproposal, without conversion.
        If Id_Valuta = 1001 Then

            ' In this branch FirstBudgetApproved always comes from BudgetApproved, whatever the
            ' revision.
            Ssql = Ssql & "cast(sum(" & Nome_tabella & ".BudgetApproved) AS decimal(18, 2)) as FirstBudgetApproved"
            Select Case N_revisione
                Case 1
                    ' The rate is sent as an integer literal with six decimal places kept. For a
                    ' rate of 1.2345678, Int gives 1234567, so the SQL divides by 1234567 and
                    ' multiplies by 1000000, which is the same as dividing by 1.234567.
                    Ssql = Ssql & ", sum(" & Nome_tabella & ".Revision1 / " & Int(F_TassoBudget(C_Progetto) * 1000000) & "*1000000" & vbCrLf & ") As revision,"
                    Ssql = Ssql & " sum(" & Nome_tabella & ".BudgetRevised1 / " & Int(F_TassoBudget(C_Progetto) * 1000000) & "*1000000 ) As BudgetApproved  "

                Case 2
                    ' From revision 2 on, revision is the sum of Revision1 through RevisionN,
                    ' divided once by the rate. BudgetApproved comes from BudgetRevisedN, and
                    ' cases 3 to 5 extend the same pattern.
                    Ssql = Ssql & ", (" & "sum(" & Nome_tabella & ".Revision1) " & "+" & "sum(" & Nome_tabella & ".Revision2))" _
                                        & " / " & Int(F_TassoBudget(C_Progetto) * 1000000) & "*1000000 As revision,"

                    Ssql = Ssql & "sum(" & Nome_tabella & ".BudgetRevised2 / " & Int(F_TassoBudget(C_Progetto) * 1000000) & "*1000000) as BudgetApproved  "

                Case 3
                    Ssql = Ssql & ", (" & "sum(" & Nome_tabella & ".Revision1) " & "+" & "sum(" & Nome_tabella & ".Revision2)" & "+" & "sum(" & Nome_tabella & ".Revision3))" _
                                        & "  / " & Int(F_TassoBudget(C_Progetto) * 1000000) & "*1000000 as revision,"

                    Ssql = Ssql & "sum(" & Nome_tabella & ".BudgetRevised3 / " & Int(F_TassoBudget(C_Progetto) * 1000000) & "*1000000) As BudgetApproved  "

                Case 4
                    Ssql = Ssql & ", (" & "sum(" & Nome_tabella & ".Revision1) " & "+" & "sum(" & Nome_tabella & ".Revision2)" & "+" & "sum(" & Nome_tabella & ".Revision3)" & "+ " & "sum(" & Nome_tabella & ".Revision4))" _
                                        & " / " & Int(F_TassoBudget(C_Progetto) * 1000000) & "*1000000 As revision,"

                    Ssql = Ssql & "sum(" & Nome_tabella & ".BudgetRevised4 / " & Int(F_TassoBudget(C_Progetto) * 1000000) & "*1000000) as BudgetApproved  "

                Case 5
                    Ssql = Ssql & ", (" & "sum(" & Nome_tabella & ".Revision1) " & "+" & "sum(" & Nome_tabella & ".Revision2)" & "+" & "sum(" & Nome_tabella & ".Revision3)" & "+ " & "sum(" & Nome_tabella & ".Revision4)" _
                                                        & "+ " & "sum(" & Nome_tabella & ".Revision5))" & " / " & Int(F_TassoBudget(C_Progetto) * 1000000) & "*1000000 As revision,"

                    Ssql = Ssql & "sum(" & Nome_tabella & ".BudgetRevised5 / " & Int(F_TassoBudget(C_Progetto) * 1000000) & "*1000000) as BudgetApproved  "

                Case Else
                    ' With no valid revision number, revision is the constant 0 and BudgetApproved
                    ' repeats the original approved budget.
                    Ssql = Ssql & vbCrLf & ",0 As revision,"
                    Ssql = Ssql & "cast(sum(" & Nome_tabella & ".BudgetApproved) AS decimal(18, 2)) as BudgetApproved"

            End Select
            Ssql = Ssql & vbCrLf & ","
            ' The revision number is written as a literal, so every row of the view carries it.
            Ssql = Ssql & N_revisione & " as Revisione"
            ' The column pairs map in alternation: budget_1_k becomes Budget(2k-1) and budget_2_k
            ' becomes Budget(2k). For example, budget_2_3 becomes Budget6 and budget_1_6 becomes
            ' Budget11.
            Ssql = Ssql & vbCrLf & " ,cast( sum(budget_1_1 "
            Ssql = Ssql & vbCrLf & " )  AS decimal(18, 2))as Budget1"
            Ssql = Ssql & vbCrLf & ",cast(sum(budget_2_1 "
            Ssql = Ssql & vbCrLf & " )  AS decimal(18, 2)) as Budget2"
            Ssql = Ssql & vbCrLf & ",cast(sum(budget_1_2 "
            Ssql = Ssql & vbCrLf & " )  AS decimal(18, 2)) as Budget3"
            Ssql = Ssql & vbCrLf & ",cast(sum(budget_2_2 "
            Ssql = Ssql & vbCrLf & " )  AS decimal(18, 2)) as Budget4"
            Ssql = Ssql & vbCrLf & ",cast(sum(budget_1_3 "
            Ssql = Ssql & vbCrLf & " )  AS decimal(18, 2)) as Budget5"
            Ssql = Ssql & vbCrLf & ",cast(sum(budget_2_3 "
            Ssql = Ssql & vbCrLf & " ) AS decimal(18, 2)) as Budget6"
            Ssql = Ssql & vbCrLf & ",cast(sum(budget_1_4 "
            Ssql = Ssql & vbCrLf & " ) AS decimal(18, 2)) as Budget7"
            Ssql = Ssql & vbCrLf & ",cast(sum(budget_2_4 "
            Ssql = Ssql & vbCrLf & " )  AS decimal(18, 2))as Budget8"
            Ssql = Ssql & vbCrLf & ",cast(sum(budget_1_5 "
            Ssql = Ssql & vbCrLf & " )  AS decimal(18, 2)) as Budget9"
            Ssql = Ssql & vbCrLf & ",cast(sum(budget_2_5 "
            Ssql = Ssql & vbCrLf & " ) "
            Ssql = Ssql & " AS decimal(18, 2))as Budget10 "
            Ssql = Ssql & vbCrLf & ",cast(sum(budget_1_6"
            Ssql = Ssql & vbCrLf & " ) "
            Ssql = Ssql & " AS decimal(18, 2)) as Budget11"

            Ssql = Ssql & vbCrLf & ", cast(sum(budget_2_6) "
            Ssql = Ssql & " AS decimal(18, 2)) as Budget12"

            ' This adds Data0 through Data17 from ArrDate(0) through ArrDate(17). If ArrDate has
            ' fewer than 18 entries, the index error jumps to Canc1.
            For i = 0 To 17
                Ssql = Ssql & ", " & StringaData(ArrDate(i)) & " as Data" & i
            Next i
        Else
            ' FirstBudgetApproved comes from budgetproposal in every case here, and each sum is
            ' cast to decimal(18, 2) without rate conversion.
            Select Case N_revisione
                Case 1
                    Ssql = Ssql & "cast(sum(" & Nome_tabella & ".budgetproposal) " & " AS decimal(18, 2))as FirstBudgetApproved"
                    Ssql = Ssql & ", cast(" & "sum(" & Nome_tabella & ".Revision1) AS decimal(18, 2)) As revision,"
                    Ssql = Ssql & " cast(sum(" & Nome_tabella & ".BudgetRevised1) " & " AS decimal(18, 2)) as BudgetApproved  "
                Case 2
                    Ssql = Ssql & "cast(sum(" & Nome_tabella & ".budgetproposal) " & " AS decimal(18, 2))as FirstBudgetApproved"
                    Ssql = Ssql & ", cast((" & "sum(" & Nome_tabella & ".Revision1) " & " +" & " sum(" & Nome_tabella & ".Revision2)) " & " AS decimal(18, 2)) as revision,"
                    Ssql = Ssql & "cast(sum(" & Nome_tabella & ".BudgetRevised2) AS decimal(18, 2)) as BudgetApproved  "
                Case 3
                    Ssql = Ssql & "cast(sum(" & Nome_tabella & ".budgetproposal) " & " AS decimal(18, 2))as FirstBudgetApproved"
                    Ssql = Ssql & ", cast((" & "sum(" & Nome_tabella & ".Revision1) " & " +" & "sum(" & Nome_tabella & ".Revision2) " & " +" & "sum(" & Nome_tabella & ".Revision3))" & " AS decimal(18, 2)) As revision,"
                    Ssql = Ssql & "cast(sum(" & Nome_tabella & ".BudgetRevised3) " & " AS decimal(18, 2)) As BudgetApproved  "
                Case 4
                    Ssql = Ssql & "cast(sum(" & Nome_tabella & ".budgetproposal) " & " AS decimal(18, 2))as FirstBudgetApproved"
                    Ssql = Ssql & ", cast((" & "sum(" & Nome_tabella & ".Revision1) " & " +" & "sum(" & Nome_tabella & ".Revision2) " & " +" & "sum(" & Nome_tabella & ".Revision3) " & " +" & "sum(" & Nome_tabella & ".Revision4)) " & " AS decimal(18, 2)) as revision,"
                    Ssql = Ssql & "cast(sum(" & Nome_tabella & ".BudgetRevised4) " & " AS decimal(18, 2))as BudgetApproved  "
                Case 5
                    Ssql = Ssql & "cast(sum(" & Nome_tabella & ".budgetproposal) " & " AS decimal(18, 2))as FirstBudgetApproved"
                    Ssql = Ssql & ", cast((" & "sum(" & Nome_tabella & ".Revision1) " & " +" & "sum(" & Nome_tabella & ".Revision2) " & " +" & "sum(" & Nome_tabella & ".Revision3) " & " +" & _
                        "sum(" & Nome_tabella & ".Revision4) + " & "sum(" & Nome_tabella & ".Revision5)" & vbCrLf & ") " & " AS decimal(18, 2)) as revision,"
                    Ssql = Ssql & "cast(sum(" & Nome_tabella & ".BudgetRevised5)" & " AS decimal(18, 2)) as BudgetApproved  "
                Case Else
                    Ssql = Ssql & "cast(sum(" & Nome_tabella & ".budgetproposal)" & " AS decimal(18, 2)) as FirstBudgetApproved"
                    Ssql = Ssql & vbCrLf & ", " & "0 As revision,"
                    ' As in the other branch, Case Else gives revision 0, but here BudgetApproved
                    ' equals the proposal.
                    Ssql = Ssql & " cast(sum(" & Nome_tabella & ".budgetproposal)" & " AS decimal(18, 2)) as BudgetApproved  "
            End Select

            Ssql = Ssql & vbCrLf & ","
            Ssql = Ssql & N_revisione & " as Revisione"
            ' The expenses columns get the same Budget1 to Budget12 aliases and the same
            ' alternating mapping. Both branches therefore expose identical column names.
            Ssql = Ssql & vbCrLf & " ,cast( sum(expenses_1_1 "
            Ssql = Ssql & vbCrLf & " )  AS decimal(18, 2))as Budget1"
            Ssql = Ssql & vbCrLf & ",cast(sum(expenses_2_1 "
            Ssql = Ssql & vbCrLf & " )  AS decimal(18, 2)) as Budget2"
            Ssql = Ssql & vbCrLf & ",cast(sum(expenses_1_2 "
            Ssql = Ssql & vbCrLf & " )  AS decimal(18, 2)) as Budget3"
            Ssql = Ssql & vbCrLf & ",cast(sum(expenses_2_2 "
            Ssql = Ssql & vbCrLf & " )  AS decimal(18, 2)) as Budget4"
            Ssql = Ssql & vbCrLf & ",cast(sum(expenses_1_3 "
            Ssql = Ssql & vbCrLf & " )  AS decimal(18, 2)) as Budget5"
            Ssql = Ssql & vbCrLf & ",cast(sum(expenses_2_3 "
            Ssql = Ssql & vbCrLf & " ) AS decimal(18, 2)) as Budget6"
            Ssql = Ssql & vbCrLf & ",cast(sum(expenses_1_4 "
            Ssql = Ssql & vbCrLf & " ) AS decimal(18, 2)) as Budget7"
            Ssql = Ssql & vbCrLf & ",cast(sum(expenses_2_4 "
            Ssql = Ssql & vbCrLf & " )  AS decimal(18, 2))as Budget8"
            Ssql = Ssql & vbCrLf & ",cast(sum(expenses_1_5 "
            Ssql = Ssql & vbCrLf & " )  AS decimal(18, 2)) as Budget9"
            Ssql = Ssql & vbCrLf & ",cast(sum(expenses_2_5 "
            Ssql = Ssql & vbCrLf & " )  AS decimal(18, 2))as Budget10 "
            Ssql = Ssql & vbCrLf & ",cast(sum(expenses_1_6"
            Ssql = Ssql & vbCrLf & " )  AS decimal(18, 2)) as Budget11"
            Ssql = Ssql & vbCrLf & ", cast(sum(expenses_2_6) "
            Ssql = Ssql & " AS decimal(18, 2)) as Budget12"

            For i = 0 To 17
                Ssql = Ssql & ", " & StringaData(ArrDate(i)) & " as Data" & i
            Next i
        End If

        ' conti.number comes after the date columns in both branches.
        Ssql = Ssql & vbCrLf & ", conti.number"
        Ssql = Ssql & " FROM " & Nome_tabella & "  "
        ' The left joins keep budget rows with no matching account, and those rows get null conti
        ' and ContiTitoli columns.
        Ssql = Ssql & vbCrLf & " left JOIN conti ON " & Nome_tabella & ".idconto = conti.idconto"
        Ssql = Ssql & vbCrLf & " LEFT JOIN ContiTitoli  ON  Conti.IdTitolo=ContiTitoli.IdTitolo"

        ' The grouping also includes PContribution and O_Contribution, which are not selected.
        ' Rows that differ only in those columns therefore remain separate rows in the view.
        Ssql = Ssql & vbCrLf & " GROUP BY "


        Ssql = Ssql & vbCrLf & " ContiTitoli.BudgetItem,"
        Ssql = Ssql & vbCrLf & " ContiTitoli.Titolo,"
        Ssql = Ssql & vbCrLf & " conti.category,"
        Ssql = Ssql & vbCrLf & " Conti.IdTitolo,"

        Ssql = Ssql & Nome_tabella & ".idconto, "
        Ssql = Ssql & Nome_tabella & ".idValuta, "
        Ssql = Ssql & Nome_tabella & ".ContoReport, "
        Ssql = Ssql & Nome_tabella & ".NomeConto, "
        Ssql = Ssql & Nome_tabella & ".PContribution,  "
        Ssql = Ssql & Nome_tabella & ".idValuta, "
        Ssql = Ssql & Nome_tabella & ".O_Contribution,  "
        Ssql = Ssql & Nome_tabella & ".QuotaOng,  "

        Ssql = Ssql & Nome_tabella & ".QuotaTerzi,  "
        Ssql = Ssql & Nome_tabella & ".QuotaAltri  "

        Ssql = Ssql & vbCrLf & ", conti.number"

        ' An error while creating the view is shown, and Resume Next then continues to the
        ' C_Progetto reset. In that case the view may not exist afterwards.
        On Error GoTo Canc2

        cn.Execute(Ssql)

        ' This restores the 0 that the caller passed as a null project.
        If FlagErr Then C_Progetto = 0
        Exit Sub
' Canc1 is reached before the CREATE VIEW runs, so the old view is already dropped and no new one
' replaces it.
Canc1:
        MsgBox(Err.Description)
        If FlagErr Then C_Progetto = 0
        Exit Sub
Canc2:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' C_Progetto is only read here and is never changed.
    ''' </summary>
    Public Sub PreparaElencoConti(ByRef C_Progetto As Double)
        ' A failing drop, for example when the view does not exist yet, is ignored.
        On Error Resume Next

        Ssql = "drop view PreparaPrevisionale"
        cn.Execute(Ssql)

        Ssql = " CREATE VIEW [PreparaPrevisionale] AS ("

        Ssql = Ssql & vbCrLf & " SELECT TOP 100 PERCENT "
        Ssql = Ssql & vbCrLf & " Conti.IDprogetto, "
        Ssql = Ssql & vbCrLf & " P.idconto, "
        Ssql = Ssql & vbCrLf & " P.idsedeamm"
        ' partitadoppia is aliased P. The left join keeps entries whose account has no row in
        ' conti.
        Ssql = Ssql & vbCrLf & " FROM partitadoppia P  "
        Ssql = Ssql & vbCrLf & " left JOIN conti ON "
        Ssql = Ssql & vbCrLf & " P.idconto = conti.idconto"
        Ssql = Ssql & vbCrLf & " GROUP BY "
        Ssql = Ssql & vbCrLf & " Conti.IDprogetto, "
        Ssql = Ssql & vbCrLf & " P.idconto, "
        Ssql = Ssql & vbCrLf & " P.idsedeamm"
        ' The filter runs after grouping, and the project number is concatenated as text, so 12
        ' becomes "12". Groups from unmatched accounts have a null IDprogetto and never pass the
        ' filter.
        Ssql = Ssql & " Having conti.idprogetto = " & C_Progetto
        Ssql = Ssql & vbCrLf & ")"

        ' A failed CREATE VIEW is shown, and Resume Next then reaches Exit Sub.
        On Error GoTo Canc2
        cn.Execute(Ssql)
        Exit Sub
Canc2:
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Module
