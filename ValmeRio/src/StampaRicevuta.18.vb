' Rebuilds two SQL Server views for a budget-versus-actual report: it drops PreparaStampaBudgetTmp
' and AAARep, then assembles each CREATE VIEW statement in the sql variable declared outside this
' method and runs it through cn. The first view totals, per account of Nome_tabella, the base
' budget, the cumulative revisions and twelve Budget columns, and adds realised amounts taken from
' the ledger table NomeContabilità, one per interim period plus one for the whole span to
' DataFine. The second view regroups the first, so it can only be created after it. Id_Valuta,
' Id_Progetto, DataRep and NomeContabilità are read from outside the method, and any failed CREATE
' shows the error and hands the statement text to SalvaInTxtComando.
Partial Module StampaRicevuta
    Public Sub StampaBudgetPeriodi(ByRef Nome_tabella As String, ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray2() As DateTime, ByRef DataFine As DateTime)

        ' Resume Next lets the DROP VIEW statements fail quietly when a view does not exist yet.
        ' It stays in force while the SQL text is built, until the handler is switched to
        ' InsertError just before the first CREATE.
        On Error Resume Next
        ' Holds the start date of each BETWEEN range. It is recomputed before every subquery copy.
        Dim dataincontoapertura As DateTime
        ' Each view is dropped before it is recreated because CREATE VIEW fails on a name that
        ' already exists.
        sql = "drop view PreparaStampaBudgetTmp"

        cn.Execute(sql)
        sql = "drop view  AAARep"

        cn.Execute(sql)
        ' A currency flagged by IsNt is replaced with 1001. That value sends the build into the
        ' first branch below, which reads the BudgetApproved and budget_x_y columns.
        If IsNt(Id_Valuta) = True Then Id_Valuta = 1001

        ' TOP 100 PERCENT is only there so the view definition is accepted in the usual SELECT
        ' form. The view has no ORDER BY.
        sql = " CREATE VIEW [PreparaStampaBudgetTmp] AS "
        sql = sql & vbCrLf & " SELECT TOP 100 PERCENT "
        ' Project, currency and both bounding dates are spliced in as literals, so every row of
        ' the view carries the same four constant values.
        sql = sql & vbCrLf & Id_Progetto & " as IDprogetto, "
        sql = sql & vbCrLf & Id_Valuta & " as IDValuta, "
        sql = sql & vbCrLf & StringaData(DateArray2(0)) & " as DataInizio, "
        sql = sql & vbCrLf & StringaData(DataFine) & " as datafine, "
        sql = sql & vbCrLf & Nome_tabella & ".idconto, "
        sql = sql & vbCrLf & " ContiTitoli.BudgetItem as BudgetItem,"
        sql = sql & vbCrLf & " conti.category,"
        sql = sql & vbCrLf & " conti.idTitolo,"



        ' Every plain column selected here must also be listed in the GROUP BY near the end.
        ' Otherwise the CREATE fails and control jumps to InsertError.
        sql = sql & vbCrLf & Nome_tabella & ".ContoReport, "
        sql = sql & vbCrLf & Nome_tabella & ".NomeConto, "
        sql = sql & vbCrLf & Nome_tabella & ".PContribution,  "
        sql = sql & vbCrLf & Nome_tabella & ".O_Contribution,  "
        ' For revision n, revision is the sum of Revision1 through Revision n, and BudgetApproved
        ' is BudgetRevised n. For example, N_revisione = 3 gives Revision1+Revision2+Revision3 and
        ' BudgetRevised3. Any value outside 1 to 5, including 0, yields revision 0 and repeats the
        ' base amount as BudgetApproved.
        If Id_Valuta = 1001 Then
            Select Case N_revisione
                Case 1
                    sql = sql & vbCrLf & "cast(sum(" & Nome_tabella & ".BudgetApproved)  AS decimal(18, 2))as FirstBudgetApproved"
                    sql = sql & vbCrLf & ", cast(sum(" & Nome_tabella & ".Revision1) AS decimal(18, 2)) As revision"
                    sql = sql & vbCrLf & ", cast(sum(" & Nome_tabella & ".BudgetRevised1)  AS decimal(18, 2)) as BudgetApproved  "


                Case 2
                    sql = sql & vbCrLf & "cast(sum(" & Nome_tabella & ".BudgetApproved)  AS decimal(18, 2))as FirstBudgetApproved"
                    sql = sql & vbCrLf & ", cast((sum(" & Nome_tabella & ".Revision1)  +"
                    sql = sql & " sum(" & Nome_tabella & ".Revision2))  AS decimal(18, 2)) as revision"
                    sql = sql & vbCrLf & ",cast(sum(" & Nome_tabella & ".BudgetRevised2) AS decimal(18, 2)) as BudgetApproved  "


                Case 3
                    sql = sql & vbCrLf & "cast(sum(" & Nome_tabella & ".BudgetApproved)  AS decimal(18, 2))as FirstBudgetApproved"
                    sql = sql & vbCrLf & ", cast((sum(" & Nome_tabella & ".Revision1)  +"
                    sql = sql & "sum(" & Nome_tabella & ".Revision2)  +"
                    sql = sql & "sum(" & Nome_tabella & ".Revision3)) AS decimal(18, 2)) As revision"
                    sql = sql & vbCrLf & ",cast(sum(" & Nome_tabella & ".BudgetRevised3)  AS decimal(18, 2)) As BudgetApproved  "


                Case 4
                    sql = sql & vbCrLf & "cast(sum(" & Nome_tabella & ".BudgetApproved)  AS decimal(18, 2))as FirstBudgetApproved"
                    sql = sql & vbCrLf & ", cast((sum(" & Nome_tabella & ".Revision1)  +"
                    sql = sql & "sum(" & Nome_tabella & ".Revision2)  +"
                    sql = sql & "sum(" & Nome_tabella & ".Revision3)  +"
                    sql = sql & "sum(" & Nome_tabella & ".Revision4))  AS decimal(18, 2)) as revision"
                    sql = sql & vbCrLf & ",cast(sum(" & Nome_tabella & ".BudgetRevised4)  AS decimal(18, 2))as BudgetApproved  "

                Case 5
                    sql = sql & vbCrLf & "cast(sum(" & Nome_tabella & ".BudgetApproved)  AS decimal(18, 2))as FirstBudgetApproved"
                    sql = sql & vbCrLf & ", cast((sum(" & Nome_tabella & ".Revision1)  +"
                    sql = sql & "sum(" & Nome_tabella & ".Revision2)  +"
                    sql = sql & "sum(" & Nome_tabella & ".Revision3)  +"
                    sql = sql & "sum(" & Nome_tabella & ".Revision4) + "
                    sql = sql & "sum(" & Nome_tabella & ".Revision5)"
                    sql = sql & ")  AS decimal(18, 2)) as revision"
                    sql = sql & vbCrLf & ",cast(sum(" & Nome_tabella & ".BudgetRevised5) AS decimal(18, 2)) as BudgetApproved  "
                Case Else
                    sql = sql & vbCrLf & "cast(sum(" & Nome_tabella & ".BudgetApproved) AS decimal(18, 2)) as FirstBudgetApproved"
                    sql = sql & vbCrLf & ", 0 As revision"
                    sql = sql & vbCrLf & ", cast(sum(" & Nome_tabella & ".BudgetApproved) AS decimal(18, 2)) as BudgetApproved  "


            End Select
            ' Revisione is a constant column. AAARep does not select it.
            sql = sql & vbCrLf & "," & N_revisione & " as Revisione"
            ' The twelve columns interleave two series: Budget(2k-1) comes from budget_1_k and
            ' Budget(2k) from budget_2_k, for k from 1 to 6. For example, Budget7 is budget_1_4
            ' and Budget8 is budget_2_4.
            sql = sql & vbCrLf & ",cast(sum(budget_1_1)  AS decimal(18, 2)) as Budget1"
            sql = sql & vbCrLf & ",cast(sum(budget_2_1)  AS decimal(18, 2)) as Budget2"
            sql = sql & vbCrLf & ",cast(sum(budget_1_2)  AS decimal(18, 2)) as Budget3"
            sql = sql & vbCrLf & ",cast(sum(budget_2_2)  AS decimal(18, 2)) as Budget4"
            sql = sql & vbCrLf & ",cast(sum(budget_1_3)  AS decimal(18, 2)) as Budget5"
            sql = sql & vbCrLf & ",cast(sum(budget_2_3)  AS decimal(18, 2)) as Budget6"
            sql = sql & vbCrLf & ",cast(sum(budget_1_4)  AS decimal(18, 2)) as Budget7"
            sql = sql & vbCrLf & ",cast(sum(budget_2_4)  AS decimal(18, 2)) as Budget8"
            sql = sql & vbCrLf & ",cast(sum(budget_1_5)  AS decimal(18, 2)) as Budget9"
            sql = sql & vbCrLf & ",cast(sum(budget_2_5)  AS decimal(18, 2)) as Budget10"
            sql = sql & vbCrLf & ",cast(sum(budget_1_6)  AS decimal(18, 2)) as Budget11"
            sql = sql & vbCrLf & ",cast(sum(budget_2_6)  AS decimal(18, 2)) as Budget12"
            ' Emits Data0 to Data17 as date literals, so the date array must hold at least 18
            ' entries.
            For i = 0 To 17
                sql = sql & vbCrLf & ", " & StringaData(DateArray2(i)) & " as Data" & i
            Next
        Else
            ' Same revision arithmetic as the branch above. Here the base amount comes from
            ' budgetproposal instead of BudgetApproved.
            Select Case N_revisione
                Case 1
                    sql = sql & vbCrLf & "cast(sum(" & Nome_tabella & ".budgetproposal)  AS decimal(18, 2))as FirstBudgetApproved"
                    sql = sql & vbCrLf & ", cast(sum(" & Nome_tabella & ".Revision1) AS decimal(18, 2)) As revision"
                    sql = sql & vbCrLf & ", cast(sum(" & Nome_tabella & ".BudgetRevised1)  AS decimal(18, 2)) as BudgetApproved  "


                Case 2
                    sql = sql & vbCrLf & "cast(sum(" & Nome_tabella & ".budgetproposal)  AS decimal(18, 2))as FirstBudgetApproved"
                    sql = sql & vbCrLf & ", cast((sum(" & Nome_tabella & ".Revision1)  +"
                    sql = sql & " sum(" & Nome_tabella & ".Revision2))  AS decimal(18, 2)) as revision"
                    sql = sql & vbCrLf & ",cast(sum(" & Nome_tabella & ".BudgetRevised2) AS decimal(18, 2)) as BudgetApproved  "


                Case 3
                    sql = sql & vbCrLf & "cast(sum(" & Nome_tabella & ".budgetproposal)  AS decimal(18, 2))as FirstBudgetApproved"
                    sql = sql & vbCrLf & ", cast((sum(" & Nome_tabella & ".Revision1)  +"
                    sql = sql & "sum(" & Nome_tabella & ".Revision2)  +"
                    sql = sql & "sum(" & Nome_tabella & ".Revision3)) AS decimal(18, 2)) As revision"
                    sql = sql & vbCrLf & ",cast(sum(" & Nome_tabella & ".BudgetRevised3)  AS decimal(18, 2)) As BudgetApproved  "


                Case 4
                    sql = sql & vbCrLf & "cast(sum(" & Nome_tabella & ".budgetproposal)  AS decimal(18, 2))as FirstBudgetApproved"
                    sql = sql & vbCrLf & ", cast((sum(" & Nome_tabella & ".Revision1)  +"
                    sql = sql & "sum(" & Nome_tabella & ".Revision2)  +"
                    sql = sql & "sum(" & Nome_tabella & ".Revision3)  +"
                    sql = sql & "sum(" & Nome_tabella & ".Revision4))  AS decimal(18, 2)) as revision"
                    sql = sql & vbCrLf & ",cast(sum(" & Nome_tabella & ".BudgetRevised4)  AS decimal(18, 2))as BudgetApproved  "

                Case 5
                    sql = sql & vbCrLf & "cast(sum(" & Nome_tabella & ".budgetproposal)  AS decimal(18, 2))as FirstBudgetApproved"
                    sql = sql & vbCrLf & ", cast((sum(" & Nome_tabella & ".Revision1)  +"
                    sql = sql & "sum(" & Nome_tabella & ".Revision2)  +"
                    sql = sql & "sum(" & Nome_tabella & ".Revision3)  +"
                    sql = sql & "sum(" & Nome_tabella & ".Revision4) + "
                    sql = sql & "sum(" & Nome_tabella & ".Revision5)"
                    sql = sql & ")  AS decimal(18, 2)) as revision"
                    sql = sql & vbCrLf & ",cast(sum(" & Nome_tabella & ".BudgetRevised5) AS decimal(18, 2)) as BudgetApproved  "
                Case Else
                    sql = sql & vbCrLf & "cast(sum(" & Nome_tabella & ".budgetproposal) AS decimal(18, 2)) as FirstBudgetApproved"
                    sql = sql & vbCrLf & ", 0 As revision"
                    sql = sql & vbCrLf & ", cast(sum(" & Nome_tabella & ".budgetproposal) AS decimal(18, 2)) as BudgetApproved  "


            End Select
            sql = sql & vbCrLf & ", " & N_revisione & " as Revisione"
            ' Uses the same interleaving as the other branch, applied to the expenses_1_k and
            ' expenses_2_k columns. For example, Budget3 is expenses_1_2.
            sql = sql & vbCrLf & ",cast(sum(expenses_1_1) AS decimal(18, 2))as Budget1"
            sql = sql & vbCrLf & ",cast(sum(expenses_2_1) AS decimal(18, 2)) as Budget2"
            sql = sql & vbCrLf & ",cast(sum(expenses_1_2) AS decimal(18, 2)) as Budget3"
            sql = sql & vbCrLf & ",cast(sum(expenses_2_2) AS decimal(18, 2)) as Budget4"
            sql = sql & vbCrLf & ",cast(sum(expenses_1_3) AS decimal(18, 2)) as Budget5"
            sql = sql & vbCrLf & ",cast(sum(expenses_2_3) AS decimal(18, 2)) as Budget6"
            sql = sql & vbCrLf & ",cast(sum(expenses_1_4) AS decimal(18, 2)) as Budget7"
            sql = sql & vbCrLf & ",cast(sum(expenses_2_4) AS decimal(18, 2))as Budget8"
            sql = sql & vbCrLf & ",cast(sum(expenses_1_5) AS decimal(18, 2)) as Budget9"
            sql = sql & vbCrLf & ",cast(sum(expenses_2_5) AS decimal(18, 2))as Budget10 "

            sql = sql & vbCrLf & ",cast(sum(expenses_1_6) AS decimal(18, 2)) as Budget11"
            sql = sql & vbCrLf & ",cast(sum(expenses_2_6) AS decimal(18, 2)) as Budget12"
            For i = 0 To 17
                sql = sql & vbCrLf & ", " & StringaData(ArrDate(i)) & " as Data" & i
            Next
        End If
        ' This comma separates the last Data column from the realised-amount columns, which always
        ' follow because the overall BudgetRealizzato column is emitted in every case.
        sql = sql & vbCrLf & ", "
        ' Each pass reads DateArray2(i + 1), so DateArray2 needs N_Interim + 1 entries. With
        ' N_Interim 0, only the overall BudgetRealizzato column is produced.
        ' NomeContabilità is spliced in as the ledger table name and defaults to Partitadoppia.
        If IsNt(NomeContabilità) = True Then NomeContabilità = "Partitadoppia"
        ' Each pass adds a BudgetRealizzato(i+1) column holding Dare minus Avere for the row's
        ' account, restricted to the period ending at DateArray2(i+1).
        For i = 0 To N_Interim - 1
            sql = sql & vbCrLf & " CASE WHEN "
            sql = sql & vbCrLf & "("
            ' The condition subquery and the value subquery below are identical text. Any change
            ' to the filter has to be made in both copies, or the NULL test and the returned
            ' amount will disagree.
            sql = sql & vbCrLf & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "

            sql = sql & vbCrLf & " FROM " & NomeContabilità & " "
            sql = sql & vbCrLf & " where " & NomeContabilità & ".IDConto = " & Nome_tabella & ".IDConto "
            sql = sql & vbCrLf & " and "
            ' BETWEEN includes both ends, so every period after the first starts the day after the
            ' previous boundary. DateSerial rolls the extra day over, e.g. 31 Mar becomes 1 Apr.
            ' With boundaries 1 Jan, 31 Mar and 30 Jun, period 1 covers 1 Jan to 31 Mar and period
            ' 2 covers 1 Apr to 30 Jun.
            dataincontoapertura = DateSerial(Year(DateArray2(i)), Month(DateArray2(i)), Day(DateArray2(i)) + 1)
            If i = 0 Then
                ' The first period keeps DateArray2(0) itself as its inclusive start. DateSerial
                ' also drops any time of day from that date.
                dataincontoapertura = DateSerial(Year(DateArray2(i)), Month(DateArray2(i)), Day(DateArray2(i)))
            End If
            ' DataRep chooses which ledger date column the period filter tests: datatransazione
            ' when False, DataReport when True.
            If DataRep = False Then
                sql = sql & vbCrLf & " datatransazione between " & StringaData(dataincontoapertura)
            Else
                sql = sql & vbCrLf & " DataReport between " & StringaData(dataincontoapertura)
            End If
            sql = sql & vbCrLf & " and " & StringaData(DateArray2(i + 1))


            ' Excludes every ledger row whose transaction, matched on both NumeroTransazione and
            ' idsede, has any line on one of the accounts returned by Id_contoApertura,
            ' Id_contoChiusuraP or Id_contoChiusuraE.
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
            ' SUM returns NULL when no ledger row matches, so the CASE turns an empty period into
            ' 0 rather than NULL.
            sql = sql & vbCrLf & " IS NULL THEN 0 ELSE"

            sql = sql & vbCrLf & "("
            sql = sql & vbCrLf & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "

            sql = sql & vbCrLf & " FROM " & NomeContabilità & " "
            sql = sql & vbCrLf & " where " & NomeContabilità & ".IDConto = " & Nome_tabella & ".IDConto "
            sql = sql & vbCrLf & " and "
            dataincontoapertura = DateSerial(Year(DateArray2(i)), Month(DateArray2(i)), Day(DateArray2(i)) + 1)
            If i = 0 Then
                dataincontoapertura = DateSerial(Year(DateArray2(i)), Month(DateArray2(i)), Day(DateArray2(i)))
            End If
            If DataRep = False Then
                sql = sql & vbCrLf & " datatransazione between " & StringaData(dataincontoapertura)
            Else
                sql = sql & vbCrLf & " DataReport between " & StringaData(dataincontoapertura)
            End If
            sql = sql & vbCrLf & " and " & StringaData(DateArray2(i + 1))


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
            ' The column name ends with a comma because another column always follows: the
            ' dataPerido column and then, after the loop, the overall total.
            sql = sql & vbCrLf & " BudgetRealizzato" & i + 1 & ", "
            'dataPerido
            sql = sql & StringaData(DateArray2(i + 1)) & " as dataPerido" & i + 1 & ","
        Next

        ' The overall column is always emitted, whatever N_Interim is. It sums the same filtered
        ' ledger movements from DateArray2(0) through DataFine, both dates included.
        sql = sql & vbCrLf & " CASE WHEN "
        sql = sql & vbCrLf & "("
        sql = sql & vbCrLf & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2))"

        sql = sql & vbCrLf & " FROM " & NomeContabilità & " "
        sql = sql & vbCrLf & " where " & NomeContabilità & ".IDConto = " & Nome_tabella & ".IDConto "
        sql = sql & vbCrLf & " and "
        ' No day is added here, so the overall range starts on the same date as the first period.
        dataincontoapertura = DateSerial(Year(DateArray2(0)), Month(DateArray2(0)), Day(DateArray2(0)))
        If DataRep = False Then
            sql = sql & vbCrLf & " datatransazione between " & StringaData(dataincontoapertura)
        Else
            sql = sql & vbCrLf & " DataReport between " & StringaData(dataincontoapertura)
        End If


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
        ' Same NULL-to-0 rule as for the period columns, with the subquery again written twice.
        sql = sql & vbCrLf & " IS NULL THEN 0 ELSE"

        sql = sql & vbCrLf & "("
        sql = sql & vbCrLf & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2))"

        sql = sql & vbCrLf & " FROM " & NomeContabilità & " "
        sql = sql & vbCrLf & " where " & NomeContabilità & ".IDConto = " & Nome_tabella & ".IDConto "
        sql = sql & vbCrLf & " and "
        dataincontoapertura = DateSerial(Year(DateArray2(0)), Month(DateArray2(0)), Day(DateArray2(0)))
        If DataRep = False Then
            sql = sql & vbCrLf & " datatransazione between " & StringaData(dataincontoapertura)
        Else
            sql = sql & vbCrLf & " DataReport between " & StringaData(dataincontoapertura)
        End If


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
        sql = sql & vbCrLf & " BudgetRealizzato"

        ' The left joins keep rows of Nome_tabella that have no matching conti or Contititoli row.
        ' Those rows get NULL BudgetItem, category and idTitolo and still appear in the view.
        sql = sql & vbCrLf & " FROM " & Nome_tabella & "  "
        sql = sql & vbCrLf & " left JOIN conti ON " & Nome_tabella & ".idconto = conti.idconto"
        sql = sql & vbCrLf & " left JOIN Contititoli ON  conti.IDtitolo = Contititoli.IDTitolo"




        ' The correlated subqueries refer to Nome_tabella.IDConto, which is allowed because
        ' idconto is a grouping column. Grouping also on the table's idValuta keeps one row per
        ' account and currency in that table.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " ContiTitoli.BudgetItem,"
        sql = sql & vbCrLf & " conti.category,"
        sql = sql & vbCrLf & " conti.idtitolo,"

        sql = sql & Nome_tabella & ".idValuta, "
        sql = sql & Nome_tabella & ".idconto, "

        sql = sql & Nome_tabella & ".ContoReport, "
        sql = sql & Nome_tabella & ".NomeConto, "
        sql = sql & Nome_tabella & ".PContribution,  "
        sql = sql & Nome_tabella & ".O_Contribution  "


        '---------------------------------------------------------

        On Error GoTo InsertError
        ' From here on, errors jump to InsertError instead of being skipped. A failed CREATE VIEW
        ' for the first view therefore also prevents AAARep from being attempted.
        cn.Execute(sql)
        '----------------Creando la vista per l'analisi----------------------------
        sql = " CREATE VIEW [AAARep] AS "
        ' AAARep reads PreparaStampaBudgetTmp and sums every amount again per project, account and
        ' report fields. Its idValuta is the view's constant IDValuta column, since SQL Server
        ' column names ignore case.
        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & " IDprogetto,"
        sql = sql & vbCrLf & " DataInizio,"
        sql = sql & vbCrLf & " datafine,"

        sql = sql & vbCrLf & " BudgetItem,"
        sql = sql & vbCrLf & " category,"

        sql = sql & vbCrLf & " ContoReport,"
        sql = sql & vbCrLf & " IdTitolo,"
        sql = sql & vbCrLf & " NomeConto,"
        sql = sql & vbCrLf & " PContribution,"
        sql = sql & vbCrLf & " O_Contribution,"
        sql = sql & vbCrLf & " idValuta, "
        sql = sql & vbCrLf & " cast(SUM(BudgetApproved)  AS decimal(18, 2)) AS BudgetApproved,"
        sql = sql & vbCrLf & " cast(SUM(FirstBudgetApproved)  AS decimal(18, 2)) AS FirstBudgetApproved,"
        sql = sql & vbCrLf & " cast(SUM(revision)  AS decimal(18, 2)) AS revision,"
        ' Budget1 to Budget12 always exist in the first view, so this loop has a fixed count of
        ' 12.
        For i = 1 To 12
            sql = sql & vbCrLf & " cast(SUM(Budget" & i & ")  AS decimal(18, 2)) AS Budget" & i & ","
        Next
        ' Uses the same N_Interim as the first view, so these BudgetRealizzato and dataPerido
        ' names match the columns actually created there.
        For i = 0 To N_Interim - 1
            sql = sql & vbCrLf & " cast(SUM(BudgetRealizzato" & i + 1 & ")  AS decimal(18, 2)) AS BudgetRealizzato" & i + 1 & ","
            sql = sql & vbCrLf & " dataPerido" & i + 1 & ","

        Next
        ' The last select item carries no comma before FROM.
        sql = sql & vbCrLf & " cast(SUM(BudgetRealizzato)  AS decimal(18, 2)) AS BudgetRealizzato"

        sql = sql & vbCrLf & " From PreparaStampaBudgetTmp"
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " IDprogetto, "
        sql = sql & vbCrLf & " DataInizio, "
        sql = sql & vbCrLf & " datafine, "
        sql = sql & vbCrLf & " BudgetItem, "
        sql = sql & vbCrLf & " category, "

        sql = sql & vbCrLf & " ContoReport, "
        sql = sql & vbCrLf & " IdTitolo, "
        sql = sql & vbCrLf & " NomeConto, "
        sql = sql & vbCrLf & " PContribution, "
        sql = sql & vbCrLf & "idValuta, "

        ' Each dataPerido column is a constant per view, but it must still be grouped because it
        ' is selected without an aggregate.
        For i = 0 To N_Interim - 1

            sql = sql & vbCrLf & " dataPerido" & i + 1 & ","

        Next
        ' O_Contribution closes the GROUP BY list, so it has no trailing comma.
        sql = sql & vbCrLf & " O_Contribution "


        ' A failure in either view creation jumps to InsertError.
        On Error GoTo InsertError
        ' Runs only after the first view exists, since AAARep selects from it.
        cn.Execute(sql)
        ' A successful run leaves here, so the handler below only runs after an error.
        Exit Sub
        '-------------------Se non si scrive in abse lo script durante questo loop ho un errore di script ?-----------

InsertError:
        ' Err.Description reports the database error raised by cn.Execute.
        MsgBox(Err.Description())
        ' sql is reused for both views, so it holds the text of whichever CREATE VIEW statement
        ' failed.
        SalvaInTxtComando(sql)

        ' Exit Sub leaves without running any later statement.
        Exit Sub

    End Sub
End Module
