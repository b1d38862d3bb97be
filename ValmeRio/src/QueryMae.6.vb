' Builds a SQL Server view that lays out, for each account row of a chosen budget table, the
' approved and revised budget, twelve budget columns, the share averages, and for each interim
' period the amounts spent and committed in the ledger table named by NomeContabilità. The whole
' query is assembled as one string in the shared sql variable and run on the shared connection cn.
' The view is dropped first so it can be recreated with a column set that depends on N_revisione
' and N_Interim. Once the view statement has been executed, CreaTabellaStampaMae and then
' InserisciInTabellaMae run. Errors are swallowed throughout, so the routine always reaches those
' two calls.
Partial Module QueryMae



    ''' <summary>
    ''' DateArray holds the period boundaries: element 0 is the start and element k is the end of
    ''' interim period k, so it needs at least N_Interim + 1 elements. DataFine closes the overall
    ''' range, and Nome_tabella is spliced into the SQL as a table name. N_revisione is ByRef, so
    ''' the reset to 0 below is seen by the caller.
    ''' </summary>
    Sub StampaBudgetPeriodiMAE(ByRef Nome_tabella As String, ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date, ByRef DataFine As Date)
        ' Any failing statement from here to the On Error GoTo is silently skipped, including an
        ' out-of-range DateArray index, which leaves that piece of SQL out of the string.
        On Error Resume Next
        ' Falls back to the Partitadoppia ledger table when IsNt reports true for NomeContabilità;
        ' every ledger subquery below reads from this name.
        If IsNt(NomeContabilità) = True Then NomeContabilità = "Partitadoppia"

        Dim Data1 As Date
        '------------------------------------------------------
        sql = "drop view PreparaStampaBudgetMae"
        ' Dropping the view before the CREATE is required because CREATE VIEW fails if the view
        ' already exists; when there is nothing to drop, the error is ignored under Resume Next.
        cn.Execute(sql)

        Dim F_MesiExtraF As Integer

        ' The number of extra months after each period end that count as committed spending, taken
        ' for the current project; it decides whether the BudgetImpegnato columns are computed or
        ' fixed at 0.
        F_MesiExtraF = StampaRicevuta.F_MesiExtra(Id_Progetto)

        ' TOP 100 PERCENT lets SQL Server accept the view definition with an ORDER BY if one is
        ' ever added; the project id and dates are baked into the view as literal values.
        sql = " CREATE VIEW [PreparaStampaBudgetMae] AS "
        sql = sql & vbCrLf & " SELECT TOP 100 PERCENT "
        sql = sql & Id_Progetto & " as IDprogetto, "

        ' DataInizio is always the first boundary and datafine the separate DataFine argument, not
        ' the last DateArray element.
        sql = sql & StringaData(DateArray(0)) & " as DataInizio, "
        sql = sql & StringaData(DataFine) & " as datafine, "
        sql = sql & Nome_tabella & ".idconto as idConto, "

        sql = sql & vbCrLf & " ContiTitoli.BudgetItem as BudgetItem,"
        sql = sql & vbCrLf & " conti.category,"
        sql = sql & vbCrLf & " Conti.IdTitolo,"
        sql = sql & Nome_tabella & ".ContoReport, "
        sql = sql & Nome_tabella & ".NomeConto, "
        sql = sql & Nome_tabella & ".PContribution,  "
        sql = sql & Nome_tabella & ".O_Contribution,  "

        ' Revision numbers outside 1 to 5, and a value IsNt flags, fall to Case Else, which
        ' reports no revision.
        If IsNt(N_revisione) = True Then N_revisione = 0
        ' The revision column is the running total of revisions up to N_revisione, and
        ' BudgetApproved becomes that revision's revised total. For example, with N_revisione = 2,
        ' Revision1 summing to 100 and Revision2 to 50, revision is 150 and BudgetApproved is
        ' sum(BudgetRevised2); FirstBudgetApproved always keeps the original BudgetApproved sum.
        Select Case N_revisione
            Case 1
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetApproved) as FirstBudgetApproved"
                sql = sql & vbCrLf & ", sum(" & Nome_tabella & ".Revision1) As revision,"
                sql = sql & vbCrLf & " sum(" & Nome_tabella & ".BudgetRevised1) As BudgetApproved  "
            Case 2
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetApproved) as FirstBudgetApproved"
                sql = sql & vbCrLf & ", (sum(" & Nome_tabella & ".Revision1)  +"
                sql = sql & vbCrLf & " sum(" & Nome_tabella & ".Revision2)) As revision,"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised2) as BudgetApproved  "
            Case 3
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetApproved) as FirstBudgetApproved"
                sql = sql & vbCrLf & ", (sum(" & Nome_tabella & ".Revision1)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision2)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision3)) As revision,"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised3) As BudgetApproved  "
            Case 4
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetApproved) as FirstBudgetApproved"
                sql = sql & vbCrLf & ", (sum(" & Nome_tabella & ".Revision1)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision2)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision3)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision4)) As revision,"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised4) as BudgetApproved  "
            Case 5
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetApproved) as FirstBudgetApproved"
                sql = sql & vbCrLf & ", (sum(" & Nome_tabella & ".Revision1)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision2)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision3)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision4)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision5)) As revision,"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised5) as BudgetApproved  "
            ' Without a revision, BudgetApproved and FirstBudgetApproved carry the same sum and
            ' revision is the constant 0.
            Case Else
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetApproved) as FirstBudgetApproved"
                sql = sql & vbCrLf & ", 0 As revision,"
                sql = sql & vbCrLf & " sum(" & Nome_tabella & ".BudgetApproved) as BudgetApproved  "
        End Select
        ' Each Case branch ends without a trailing comma, so this separator joins it to the Budget
        ' columns.
        sql = sql & vbCrLf & " ,"

        ' The twelve output columns alternate between the two budget_ column families: odd BudgetN
        ' takes budget_1_k and even BudgetN takes budget_2_k, where k = (N + 1) \ 2, so Budget5 is
        ' budget_1_3 and Budget6 is budget_2_3.
        sql = sql & vbCrLf & " sum(budget_1_1 "

        sql = sql & vbCrLf & " ) as Budget1,"
        sql = sql & vbCrLf & "sum(budget_2_1 "

        sql = sql & vbCrLf & " ) as Budget2,"
        sql = sql & vbCrLf & "sum(budget_1_2 "

        sql = sql & vbCrLf & " ) as Budget3,"
        sql = sql & vbCrLf & "sum(budget_2_2 "

        sql = sql & vbCrLf & " ) as Budget4,"
        sql = sql & vbCrLf & "sum(budget_1_3 "

        sql = sql & vbCrLf & " ) as Budget5,"
        sql = sql & vbCrLf & "sum(budget_2_3 "

        sql = sql & vbCrLf & " ) as Budget6,"
        sql = sql & vbCrLf & "sum(budget_1_4 "

        sql = sql & vbCrLf & " ) as Budget7,"
        sql = sql & vbCrLf & "sum(budget_2_4 "

        sql = sql & vbCrLf & " ) as Budget8,"
        sql = sql & vbCrLf & "sum(budget_1_5 "

        sql = sql & vbCrLf & " ) as Budget9,"
        sql = sql & vbCrLf & "sum(budget_2_5 "

        sql = sql & vbCrLf & " ) as Budget10 ,"
        sql = sql & vbCrLf & "sum(budget_1_6"

        sql = sql & vbCrLf & " ) as Budget11,"
        sql = sql & vbCrLf & " sum(budget_2_6) as Budget12,"
        ' The shares are averaged rather than summed because several budget rows can fall in one
        ' group, and a share should not grow with the row count.
        sql = sql & vbCrLf & " Avg(QuotaOng) as QuotaOng,"
        sql = sql & vbCrLf & " Avg(QuotaTerzi) as QuotaTerzi,"
        sql = sql & vbCrLf & " Avg(QuotaAltri) as QuotaAltri,"


        ' Adds one group of columns per interim period; with N_Interim = 0 no period columns are
        ' produced and only the totals follow. Period i runs from DateArray(i) to DateArray(i +
        ' 1).
        For i = 0 To N_Interim - 1
            ' The sum subquery is written twice, once inside IS NULL and once after ELSE, so an
            ' account with no matching ledger rows shows 0 instead of NULL.
            sql = sql & vbCrLf & " CASE WHEN "
            sql = sql & vbCrLf & "("
            sql = sql & vbCrLf & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
            sql = sql & vbCrLf & " FROM " & NomeContabilità & " "
            sql = sql & vbCrLf & " where " & NomeContabilità & ".IDConto = " & Nome_tabella & ".IDConto "
            sql = sql & vbCrLf & " and "
            ' sono quelli inseriti nel budget 0
            Data1 = DateSerial(Year((DateArray(i))), Month(DateArray(i)), Day(DateArray(i)) + 1)
            ' Only the first period includes its start day; later periods begin the day after the
            ' previous boundary, so a boundary day is counted once. With boundaries 1 January, 30
            ' June and 31 December, the periods are 1 January to 30 June and 1 July to 31
            ' December.
            If i = 0 Then Data1 = DateSerial(Year((DateArray(i))), Month(DateArray(i)), Day(DateArray(i)))

            ' In the spent column, both the transaction date and the report date must fall inside
            ' the period, whatever DataRep is set to.
            sql = sql & vbCrLf & " datatransazione between " & StringaData(Data1)
            sql = sql & vbCrLf & " and " & StringaData(DateArray(i + 1))
            sql = sql & vbCrLf & " and DataReport between " & StringaData(Data1)
            sql = sql & vbCrLf & " and " & StringaData(DateArray(i + 1))

            ' Leaves out every ledger row whose transaction number and site also appear on an
            ' opening or closing account, so year-opening and year-closing entries do not count as
            ' spending.
            sql = sql & vbCrLf & " and (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & " )))  "
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " IS NULL THEN 0 ELSE"
            sql = sql & vbCrLf & "("
            sql = sql & vbCrLf & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
            sql = sql & vbCrLf & " FROM " & NomeContabilità & " "
            sql = sql & vbCrLf & " where " & NomeContabilità & ".IDConto = " & Nome_tabella & ".IDConto "
            sql = sql & vbCrLf & " and "
            ' sono quelli inseriti nel budget 0
            Data1 = DateSerial(Year((DateArray(i))), Month(DateArray(i)), Day(DateArray(i)) + 1)
            If i = 0 Then Data1 = DateSerial(Year((DateArray(i))), Month(DateArray(i)), Day(DateArray(i)))

            sql = sql & vbCrLf & " datatransazione between " & StringaData(Data1)
            sql = sql & vbCrLf & " and " & StringaData(DateArray(i + 1))
            sql = sql & vbCrLf & " and DataReport between " & StringaData(Data1)
            sql = sql & vbCrLf & " and " & StringaData(DateArray(i + 1))

            sql = sql & vbCrLf & " and (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & " )))  "
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " END "
            sql = sql & vbCrLf & " AS "
            ' Columns are numbered from 1 (BudgetRealizzato1 for i = 0), matching the periods in
            ' DateArray(1) onward.
            sql = sql & vbCrLf & " BudgetRealizzato" & i + 1 & ", "
            ' When IsNt reports true for the extra-month count, the committed column still exists
            ' but is the constant 0, so the view has the same columns either way.
            If IsNt(F_MesiExtraF) = True Then
                sql = sql & vbCrLf & " 0 AS "
                sql = sql & vbCrLf & " BudgetImpegnato" & i + 1 & ", "
            Else
                ' conteggio impegnato
                sql = sql & vbCrLf & " CASE WHEN "
                sql = sql & vbCrLf & "("
                sql = sql & vbCrLf & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                sql = sql & vbCrLf & " FROM " & NomeContabilità & " "
                sql = sql & vbCrLf & " where " & NomeContabilità & ".IDConto = " & Nome_tabella & ".IDConto "

                sql = sql & vbCrLf & " and (("
                sql = sql & vbCrLf & " ("

                ' DateSerial rolls day overflow into the next month, so a period ending on 31
                ' December starts its commitment window on 1 January of the following year.
                Data1 = DateSerial(Year((DateArray(i + 1))), Month(DateArray(i + 1)), Day(DateArray(i + 1)) + 1)
                sql = sql & vbCrLf & " datatransazione between " & StringaData(Data1)
                ' The window ends F_MesiExtraF months after the period end, and DateSerial
                ' normalises the month. With a period ending 30 June and F_MesiExtraF = 2, the
                ' window is 1 July to 30 August; a day past the target month's length rolls into
                ' the next month.
                Data1 = DateSerial(Year((DateArray(i + 1))), Month(DateArray(i + 1)) + F_MesiExtraF, Day(DateArray(i + 1)))
                sql = sql & vbCrLf & " and " & StringaData(Data1)
                sql = sql & vbCrLf & ") "

                ' Both OR branches require the transaction date to fall in the window after the
                ' period end; the second branch adds a condition on the period itself, checked on
                ' the date field that DataRep selects.
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " ("
                sql = sql & vbCrLf & " ("
                Data1 = DateSerial(Year((DateArray(i + 1))), Month(DateArray(i + 1)), Day(DateArray(i + 1)) + 1)
                sql = sql & vbCrLf & " datatransazione between " & StringaData(Data1)
                Data1 = DateSerial(Year((DateArray(i + 1))), Month(DateArray(i + 1)) + F_MesiExtraF, Day(DateArray(i + 1)))
                sql = sql & vbCrLf & " and " & StringaData(Data1)
                sql = sql & vbCrLf & ") "
                Data1 = DateSerial(Year((DateArray(i))), Month(DateArray(i)), Day(DateArray(i)))
                If i = 0 Then Data1 = DateSerial(Year((DateArray(i))), Month(DateArray(i)), Day(DateArray(i)))
                sql = sql & vbCrLf & " and "
                ' DataRep, shared state set elsewhere, decides whether the period test uses the
                ' transaction date or the report date.
                If DataRep = False Then
                    sql = sql & vbCrLf & " datatransazione between " & StringaData(Data1)
                Else
                    sql = sql & vbCrLf & " DataReport between " & StringaData(Data1)
                End If
                Data1 = DateSerial(Year((DateArray(i + 1))), Month(DateArray(i + 1)), Day(DateArray(i + 1)))
                sql = sql & vbCrLf & " and " & StringaData(Data1)
                sql = sql & vbCrLf & " )"
                sql = sql & vbCrLf & " ))"

                sql = sql & vbCrLf & " and (NOT EXISTS"
                sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
                sql = sql & vbCrLf & "  WHERE"
                sql = sql & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                sql = sql & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
                sql = sql & vbCrLf & " or"
                sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
                sql = sql & vbCrLf & " or"
                sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
                sql = sql & vbCrLf & " )))  "
                sql = sql & vbCrLf & " )"
                ' The ELSE repeats the commitment subquery exactly, so any change to its filters
                ' must be made in both copies.
                sql = sql & vbCrLf & " IS NULL THEN 0 ELSE"
                sql = sql & vbCrLf & "("
                sql = sql & vbCrLf & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2)) "
                sql = sql & vbCrLf & " FROM " & NomeContabilità & " "
                sql = sql & vbCrLf & " where "

                sql = sql & vbCrLf & " " & NomeContabilità & ".IDConto = " & Nome_tabella & ".IDConto "
                sql = sql & vbCrLf & " and (("
                sql = sql & vbCrLf & " ("
                Data1 = DateSerial(Year((DateArray(i + 1))), Month(DateArray(i + 1)), Day(DateArray(i + 1)) + 1)
                sql = sql & vbCrLf & " datatransazione between " & StringaData(Data1)
                Data1 = DateSerial(Year((DateArray(i + 1))), Month(DateArray(i + 1)) + F_MesiExtraF, Day(DateArray(i + 1)))
                sql = sql & vbCrLf & " and " & StringaData(Data1)
                sql = sql & vbCrLf & ") "

                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " ("
                sql = sql & vbCrLf & " ("
                Data1 = DateSerial(Year((DateArray(i + 1))), Month(DateArray(i + 1)), Day(DateArray(i + 1)) + 1)
                sql = sql & vbCrLf & " datatransazione between " & StringaData(Data1)
                Data1 = DateSerial(Year((DateArray(i + 1))), Month(DateArray(i + 1)) + F_MesiExtraF, Day(DateArray(i + 1)))
                sql = sql & vbCrLf & " and " & StringaData(Data1)
                sql = sql & vbCrLf & ") "
                sql = sql & vbCrLf & " and "
                Data1 = DateSerial(Year((DateArray(i))), Month(DateArray(i)), Day(DateArray(i)))
                If i = 0 Then Data1 = DateSerial(Year((DateArray(i))), Month(DateArray(i)), Day(DateArray(i)))
                If DataRep = False Then
                    sql = sql & vbCrLf & " datatransazione between " & StringaData(Data1)
                Else
                    sql = sql & vbCrLf & " DataReport between " & StringaData(Data1)
                End If
                Data1 = DateSerial(Year((DateArray(i + 1))), Month(DateArray(i + 1)), Day(DateArray(i + 1)))
                sql = sql & vbCrLf & " and " & StringaData(Data1)
                sql = sql & vbCrLf & " )"
                sql = sql & vbCrLf & " ))"

                sql = sql & vbCrLf & " and (NOT EXISTS"
                sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
                sql = sql & vbCrLf & "  WHERE"
                sql = sql & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
                sql = sql & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
                sql = sql & vbCrLf & " and ("
                sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
                sql = sql & vbCrLf & " or"
                sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
                sql = sql & vbCrLf & " or"
                sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
                sql = sql & vbCrLf & " )))  "
                sql = sql & vbCrLf & " )"
                sql = sql & vbCrLf & " END "
                sql = sql & vbCrLf & " AS "
                sql = sql & vbCrLf & " BudgetImpegnato" & i + 1 & ", "
            End If

            ' Exposes each period's end date as its own column, dataPerido1, dataPerido2 and so
            ' on, spelled this way; the trailing comma is needed because the overall
            ' BudgetRealizzato column always follows.
            sql = sql & StringaData(DateArray(i + 1)) & " as dataPerido" & i + 1 & ","
        Next i
        ' colonna budget Realizzato
        sql = sql & vbCrLf & " CASE WHEN "
        ' The total spent column covers the whole range, from the first boundary to DataFine,
        ' rather than adding up the period columns.
        sql = sql & vbCrLf & "("
        sql = sql & vbCrLf & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2))"
        sql = sql & vbCrLf & " FROM " & NomeContabilità & " "
        sql = sql & vbCrLf & " where " & NomeContabilità & ".IDConto = " & Nome_tabella & ".IDConto "
        sql = sql & vbCrLf & " and "
        Data1 = DateSerial(Year((DateArray(0))), Month(DateArray(0)), Day(DateArray(0)))
        sql = sql & vbCrLf & " datatransazione between " & StringaData(Data1)
        sql = sql & vbCrLf & " and " & StringaData(DataFine)
        sql = sql & vbCrLf & " and "
        Data1 = DateSerial(Year((DateArray(0))), Month(DateArray(0)), Day(DateArray(0)))
        ' Unlike the per-period columns, the total filters on the transaction date and then on
        ' either the transaction date again or the report date, depending on DataRep.
        If DataRep = False Then
            sql = sql & vbCrLf & " datatransazione between " & StringaData(Data1)
        Else
            sql = sql & vbCrLf & " DataReport between " & StringaData(Data1)
        End If
        sql = sql & vbCrLf & " and " & StringaData(DataFine)

        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " )))  "
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " IS NULL THEN 0 ELSE"
        sql = sql & vbCrLf & "("
        sql = sql & vbCrLf & " SELECT  cast(Sum(DareRendiconto-AvereRendiconto)  AS decimal(18, 2))"
        sql = sql & vbCrLf & " FROM " & NomeContabilità & " "
        sql = sql & vbCrLf & " where " & NomeContabilità & ".IDConto = " & Nome_tabella & ".IDConto "
        sql = sql & vbCrLf & " and "
        Data1 = DateSerial(Year((DateArray(0))), Month(DateArray(0)), Day(DateArray(0)))
        sql = sql & vbCrLf & " datatransazione between " & StringaData(Data1)
        sql = sql & vbCrLf & " and " & StringaData(DataFine)
        sql = sql & vbCrLf & " and "
        Data1 = DateSerial(Year((DateArray(0))), Month(DateArray(0)), Day(DateArray(0)))
        If DataRep = False Then
            sql = sql & vbCrLf & " datatransazione between " & StringaData(Data1)
        Else
            sql = sql & vbCrLf & " DataReport between " & StringaData(Data1)
        End If
        sql = sql & vbCrLf & " and " & StringaData(DataFine)

        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " )))  "
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " END "
        sql = sql & vbCrLf & " AS "
        sql = sql & vbCrLf & " BudgetRealizzato"
        ' Left joins keep every budget row even when its account or title is missing; those rows
        ' then show NULL for BudgetItem, category and IdTitolo.
        sql = sql & vbCrLf & " FROM " & Nome_tabella & "  "
        sql = sql & vbCrLf & " left JOIN conti ON " & Nome_tabella & ".idconto = conti.idconto"
        sql = sql & vbCrLf & " left JOIN ContiTitoli ON  Conti.IdTitolo = ContiTitoli.IdTitolo"
        ' The GROUP BY must list every non-aggregated column selected above. A column added to the
        ' select list without being added here makes CREATE VIEW fail, and the error is then
        ' swallowed.
        sql = sql & vbCrLf & " GROUP BY "

        sql = sql & vbCrLf & " ContiTitoli.BudgetItem,"
        sql = sql & vbCrLf & " conti.category,"
        sql = sql & vbCrLf & " Conti.IdTitolo,"

        sql = sql & Nome_tabella & ".idconto, "
        sql = sql & Nome_tabella & ".ContoReport, "
        sql = sql & Nome_tabella & ".NomeConto, "
        sql = sql & Nome_tabella & ".PContribution,  "
        sql = sql & Nome_tabella & ".O_Contribution  "
        ' From here on, errors jump to ERRORI, which resumes at the next statement, so a failed
        ' CREATE VIEW still lets the two follow-up calls run.
        On Error GoTo ERRORI
        cn.Execute(sql)

        ' Runs only after the view statement has been executed, so it sees this call's column
        ' layout.
        CreaTabellaStampaMae()

        ' Receives the same period count that shaped the numbered columns of the view.
        InserisciInTabellaMae(N_Interim)
        Exit Sub
ERRORI:
        ' Returns to the statement after the one that failed, so an error in the view creation or
        ' the follow-up calls does not stop the routine.
        Resume Next
    End Sub

End Module
