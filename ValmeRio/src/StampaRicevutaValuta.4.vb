' Rebuilds the SQL Server view PreparaStampaSpeseYear, which gives one row per account group of
' the budget table named by Nome_tabella. Each row holds approved and revised budget figures and
' realised amounts: one amount per yearly period ending in month Mese, plus one total from the
' start date to DataFine. The method drops the view, assembles one CREATE VIEW statement in sql,
' and runs it through cn. N_Interim picks the approved columns and N_revisione picks the revision
' columns. Both are ByRef and are written back, so callers see their defaults and, for N_Interim,
' the final count of extra periods.
Partial Module StampaRicevutaValuta
    ''' <summary>
    ''' DateArray(0) is the start date of the report. DateArray needs one more entry than the
    ''' periods the loop creates, because the dataPeridoN labels are read from DateArray(i + 1).
    ''' Mese is the month number each yearly period ends in.
    ''' </summary>
    Public Sub StampaValutaBudgetSpeseYear(ByRef Nome_tabella As String, ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date, ByRef DataFine As Date, ByRef Mese As Integer)

        ' Lets the drop fail when the view does not exist yet. Error handling is reset right after
        ' the drop, so later errors, a failed CREATE VIEW included, reach the caller.
        On Error Resume Next

        sql = "drop view PreparaStampaSpeseYear"
        cn.Execute(sql)
        On Error GoTo 0
        ' The statement is only accumulated in sql from here on, and the database is touched again
        ' only by the final Execute. If that Execute fails, no view exists, because the drop has
        ' already run.
        sql = " CREATE VIEW [PreparaStampaSpeseYear] AS "

        sql = sql & vbCrLf & " SELECT TOP 100 PERCENT "
        ' Id_Progetto and the date values produced by StringaData are the same in every row. That
        ' is why they need no entry in the GROUP BY at the end.
        sql = sql & Id_Progetto & " as IDprogetto, "
        sql = sql & "" & StringaData(DateArray(0)) & " as DataInizio, "
        sql = sql & "" & StringaData(DataFine) & " as datafine, "
        ' Every Nome_tabella column selected here outside an aggregate is repeated in the GROUP BY
        ' below. A plain column added here must be added there too, or the CREATE VIEW fails.
        sql = sql & "" & Nome_tabella & ".idconto, "
        sql = sql & vbCrLf & " tipi_di_conto.Category as BudgetItem,"
        sql = sql & vbCrLf & " conti.category,"
        sql = sql & vbCrLf & " conti.idtipoconto,"
        sql = sql & "" & Nome_tabella & ".ContoReport, "
        sql = sql & "" & Nome_tabella & ".NomeConto, "
        sql = sql & "" & Nome_tabella & ".PContribution,  "
        sql = sql & "" & Nome_tabella & ".O_Contribution,  "

        ' An unset interim count falls back to 1, which sums only expenses_1_1. The new value
        ' reaches the caller through ByRef.
        If IsNt(N_Interim) Then
            N_Interim = 1
        End If
        ' Case k adds the first k expense columns in the fixed order expenses_1_1, expenses_2_1,
        ' expenses_1_2, expenses_2_2 and so on. The first index alternates and the second rises
        ' every two steps. For example, N_Interim = 5 sums expenses_1_1 + expenses_2_1 +
        ' expenses_1_2 + expenses_2_2 + expenses_1_3. The addition sits inside one sum, so a NULL
        ' in any added column makes that row's term NULL, and SUM skips it.
        Select Case N_Interim
            Case 1
                sql = sql & vbCrLf & " sum(" & Nome_tabella & ".expenses_1_1) aS BudgetApproved,  "
            Case 2
                sql = sql & vbCrLf & " sum(" & Nome_tabella & ".expenses_1_1"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_1"
                sql = sql & vbCrLf & ") aS BudgetApproved,  "
            Case 3
                sql = sql & vbCrLf & " sum(" & Nome_tabella & ".expenses_1_1"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_1"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_2"
                sql = sql & vbCrLf & ") aS BudgetApproved , "
            Case 4
                sql = sql & vbCrLf & " sum(" & Nome_tabella & ".expenses_1_1"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_1"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_2"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_2"
                sql = sql & vbCrLf & ") aS BudgetApproved,  "
            Case 5
                sql = sql & vbCrLf & " sum(" & Nome_tabella & ".expenses_1_1"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_1"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_2"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_2"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_3"
                sql = sql & vbCrLf & ") aS BudgetApproved,  "
            Case 6
                sql = sql & vbCrLf & " sum(" & Nome_tabella & ".expenses_1_1"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_1"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_2"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_2"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_3"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_3"
                sql = sql & vbCrLf & ") aS BudgetApproved,  "
            Case 7
                sql = sql & vbCrLf & " sum(" & Nome_tabella & ".expenses_1_1"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_1"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_2"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_2"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_3"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_3"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_4"
                sql = sql & vbCrLf & ") aS BudgetApproved,  "
            Case 8
                sql = sql & vbCrLf & " sum(" & Nome_tabella & ".expenses_1_1"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_1"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_2"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_2"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_3"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_3"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_4"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_4"
                sql = sql & vbCrLf & ") aS BudgetApproved,  "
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
                sql = sql & vbCrLf & ") aS BudgetApproved,  "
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
                sql = sql & vbCrLf & ") aS BudgetApproved,  "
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
                sql = sql & vbCrLf & ") aS BudgetApproved,  "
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
                sql = sql & vbCrLf & ") aS BudgetApproved,  "
            ' Any other value, such as 0, a negative count or more than 12, sums all twelve
            ' columns, the same as case 12.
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
                sql = sql & vbCrLf & ") aS BudgetApproved,  "
        End Select

        ' An unset revision count becomes 0. That lands in Case Else below and is also written
        ' back to the caller.
        If IsNt(N_revisione) Then
            N_revisione = 0
        End If
        ' For k from 1 to 5, FirstBudgetRevised is the summed BudgetProposal, Revision adds the
        ' separate sums of Revision1 through Revisionk, and BudgetRevised takes only
        ' BudgetRevisedk. For example, N_revisione = 3 gives sum(Revision1) + sum(Revision2) +
        ' sum(Revision3) and sum(BudgetRevised3).
        Select Case N_revisione
            Case 1
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetProposal) As FirstBudgetRevised"
                sql = sql & vbCrLf & ", sum(" & Nome_tabella & ".Revision1) As Revision,"
                sql = sql & vbCrLf & " sum(" & Nome_tabella & ".BudgetRevised1) aS BudgetRevised  "
            Case 2
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetProposal) As FirstBudgetRevised"
                sql = sql & vbCrLf & ", (sum(" & Nome_tabella & ".Revision1)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision2)) As Revision,"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised2) As BudgetRevised  "
            Case 3
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetProposal) As FirstBudgetRevised"
                sql = sql & vbCrLf & ", (sum(" & Nome_tabella & ".Revision1)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision2)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision3)) As Revision,"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised3) aS BudgetRevised  "
            Case 4
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetProposal) As FirstBudgetRevised"
                sql = sql & vbCrLf & ", (sum(" & Nome_tabella & ".Revision1)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision2)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision3)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision4)) As Revision,"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised4) As BudgetRevised  "
            Case 5
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetProposal) As FirstBudgetRevised"
                sql = sql & vbCrLf & ", (sum(" & Nome_tabella & ".Revision1)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision2)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision3)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision4)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision5)) As Revision,"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised5) As BudgetRevised  "
            ' Zero, or any count outside 1 to 5, still emits all three columns so the view keeps
            ' the same shape, but reports Revision and BudgetRevised as 0.
            Case Else
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetProposal) As FirstBudgetRevised"
                sql = sql & vbCrLf & ", 0 As Revision,"
                sql = sql & vbCrLf & "0 As BudgetRevised  "
        End Select


        ' Every revision branch ends without a comma, so the separator before the realised columns
        ' is added once here.
        sql = sql & vbCrLf & ", "

        ' Each realised column repeats one correlated subquery twice, once in the WHEN test and
        ' once in the ELSE. An account with no matching movements therefore shows 0 instead of
        ' NULL. Both copies must change together, date bounds included.
        sql = sql & vbCrLf & " CASE WHEN "
        sql = sql & vbCrLf & "("
        ' The subquery nets deposits minus withdrawals for the current row's account. It is
        ' matched through Nome_tabella.IDConto, a GROUP BY column, which is why the subquery may
        ' refer to it.
        sql = sql & vbCrLf & " SELECT  cast(Sum(eurodepositi-EuroPrelievi)  AS decimal(18, 2)) "
        sql = sql & vbCrLf & " FROM PartitadoppiaValuta "
        sql = sql & vbCrLf & " where PartitadoppiaValuta.IDConto = " & Nome_tabella & ".IDConto "

        sql = sql & vbCrLf & " and "
        ' Rebuilding the start date from its year, month and day leaves out any time portion
        ' before it becomes the lower BETWEEN bound.
        Dim DataI As Date = DateSerial(Year(DateArray(0)), Month(DateArray(0)), Day(DateArray(0)))
        ' DataRep is read here, not passed in. It decides whether movements are filtered on
        ' datatransazione or on DataReport, and the same choice is repeated in every subquery of
        ' the view.
        If Not DataRep Then
            sql = sql & vbCrLf & " datatransazione between " & StringaData(DataI)
        Else
            sql = sql & vbCrLf & " DataReport between " & StringaData(DataI)
        End If


        ' The first period ends on the last day of month Mese, because day 0 of month Mese + 1 is
        ' the last day of Mese. DateSerial rolls month 13 into January of the next year, so Mese =
        ' 12 gives the last day of December. With a start in month 3 and Mese = 6, the end is
        ' month 6 of the same year. A start in month 6 or later ends in month 6 of the following
        ' year, so a start exactly in month Mese gives a period longer than a year.
        If Month(DateArray(0)) < Mese Or Month(DateArray(0)) = 0 Then
            DataI = DateSerial(Year(DateArray(0)), Mese + 1, 0)
        Else
            DataI = DateSerial(Year(DateArray(0)) + 1, Mese + 1, 0)
        End If
        sql = sql & vbCrLf & " and " & StringaData(DataI)

        ' NOT EXISTS removes every movement whose transaction has any line on the accounts
        ' returned by Id_contoApertura, Id_contoChiusuraE or Id_contoChiusuraP. A transaction is
        ' identified by NumeroTransazione together with idsede. The whole transaction is left out,
        ' not only the matching line.
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  * FROM  PartitadoppiaValuta AS B "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione = PartitadoppiaValuta.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = PartitadoppiaValuta.idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " )))  "
        ' This parenthesis closes the subquery opened before SELECT. The three closing parentheses
        ' just above end the NOT EXISTS group, so any change to the filter must keep that count
        ' balanced.
        sql = sql & vbCrLf & " )  "
        sql = sql & vbCrLf & " IS NULL THEN 0 ELSE"
        sql = sql & vbCrLf & "("
        sql = sql & vbCrLf & " SELECT  cast(Sum(eurodepositi-EuroPrelievi)  AS decimal(18, 2)) "
        sql = sql & vbCrLf & " FROM PartitadoppiaValuta "
        sql = sql & vbCrLf & " where PartitadoppiaValuta.IDConto = " & Nome_tabella & ".IDConto "
        sql = sql & vbCrLf & " and "
        ' DataI is reset, and the end is recomputed below exactly as above. The ELSE copy
        ' therefore covers the same interval, and DataI again holds the end of period 1 when
        ' dataPerido1 is written.
        DataI = DateSerial(Year(DateArray(0)), Month(DateArray(0)), Day(DateArray(0)))
        If Not DataRep Then
            sql = sql & vbCrLf & " datatransazione between " & StringaData(DataI)
        Else
            sql = sql & vbCrLf & " DataReport between " & StringaData(DataI)
        End If

        If Month(DateArray(0)) < Mese Or Month(DateArray(0)) = 0 Then
            DataI = DateSerial(Year(DateArray(0)), Mese + 1, 0)
        Else
            DataI = DateSerial(Year(DateArray(0)) + 1, Mese + 1, 0)
        End If
        sql = sql & vbCrLf & " and " & StringaData(DataI)

        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  * FROM  PartitadoppiaValuta AS B "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione = PartitadoppiaValuta.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = PartitadoppiaValuta.idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " )))  "
        sql = sql & vbCrLf & " )  "
        sql = sql & vbCrLf & " END "
        sql = sql & vbCrLf & " AS "
        sql = sql & vbCrLf & " BudgetRealizzato1, "
        ' dataPerido1 is the computed end of the first period, while the labels inside the loop
        ' come from DateArray instead.
        sql = sql & "" & StringaData(DataI) & " as dataPerido1,"

        ' i counts loop passes. BudgetRealizzato1 is already emitted, so pass i emits column
        ' number i + 1.
        i = 0
        ' The test runs before each pass, on the end of the last period emitted. Periods are added
        ' until one ends after DataFine, so the last one emitted ends after DataFine. If the first
        ' period already ends after DataFine, the loop never runs, and only BudgetRealizzato1 and
        ' the overall total appear.
        Do Until DataI > DataFine

            i = i + 1
            sql = sql & vbCrLf & " CASE WHEN "
            sql = sql & vbCrLf & "("
            sql = sql & vbCrLf & " SELECT  cast(Sum(eurodepositi-EuroPrelievi)  AS decimal(18, 2)) "
            sql = sql & vbCrLf & " FROM PartitadoppiaValuta "
            sql = sql & vbCrLf & " where PartitadoppiaValuta.IDConto = " & Nome_tabella & ".IDConto "
            sql = sql & vbCrLf & " and "
            ' The next period starts the day after the previous end. DateSerial rolls Day + 1 over
            ' into the next month or year.
            DataI = DateSerial(Year(DataI), Month(DataI), Day(DataI) + 1)
            If Not DataRep Then
                sql = sql & vbCrLf & " datatransazione between " & StringaData(DataI)
            Else
                sql = sql & vbCrLf & " DataReport between " & StringaData(DataI)
            End If

            ' The new end is the last day of month Mese, one year on. With Mese = 6 and a start on
            ' the first of month 7 of year Y, 7 > 6 adds a year, giving the last day of month 6 of
            ' year Y + 1. With Mese = 12 the start falls in January, so no year is added, and
            ' DateSerial(Y, 13, 0) gives the last day of December of year Y.
            DataI = DateSerial(Year(DataI) + If(Month(DataI) > Mese, 1, 0), Mese + 1, 0)
            sql = sql & vbCrLf & " and " & StringaData(DataI)

            sql = sql & vbCrLf & " and (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  * FROM  PartitadoppiaValuta AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = PartitadoppiaValuta.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = PartitadoppiaValuta.idsede"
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
            sql = sql & vbCrLf & " SELECT  cast(Sum(eurodepositi-EuroPrelievi)  AS decimal(18, 2)) "
            sql = sql & vbCrLf & " FROM PartitadoppiaValuta "
            sql = sql & vbCrLf & " where PartitadoppiaValuta.IDConto = " & Nome_tabella & ".IDConto "
            sql = sql & vbCrLf & " and "
            ' DataI now holds the end, so the start for the ELSE copy is recovered by going back
            ' one year to the first of month Mese + 1. With Mese = 6 and an end in month 6 of year
            ' Y + 1, this gives the first of month 7 of year Y. With Mese = 12, month 13 rolls to
            ' January of the end's own year.
            DataI = DateSerial(Year(DataI) - 1, Mese + 1, 1)
            If Not DataRep Then
                sql = sql & vbCrLf & " datatransazione between " & StringaData(DataI)
            Else
                sql = sql & vbCrLf & " DataReport between " & StringaData(DataI)
            End If

            ' This recomputes the same end as the WHEN copy, so DataI holds that end when the loop
            ' test runs next.
            DataI = DateSerial(Year(DataI) + If(Month(DataI) > Mese, 1, 0), Mese + 1, 0)
            sql = sql & vbCrLf & " and " & StringaData(DataI)

            sql = sql & vbCrLf & " and (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  * FROM  PartitadoppiaValuta AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = PartitadoppiaValuta.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = PartitadoppiaValuta.idsede"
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
            ' Alias numbers continue from BudgetRealizzato1. After the write-back below, the
            ' view's last yearly column is numbered N_Interim + 1.
            sql = sql & vbCrLf & " BudgetRealizzato" & i + 1 & ", "
            ' These labels come from DateArray(i + 1), not from the computed DataI. DateArray
            ' needs at least i + 2 entries, or the indexing throws here.
            sql = sql & "" & StringaData(DateArray(i + 1)) & " as dataPerido" & i + 1 & ","
        Loop
        ' The caller's N_Interim is replaced by the number of extra periods. For example, a view
        ' with three yearly realised columns sets it to 2.
        N_Interim = i






        ' ************************************
        sql = sql & vbCrLf & " CASE WHEN "
        sql = sql & vbCrLf & "("
        sql = sql & vbCrLf & " SELECT  cast(Sum(eurodepositi-EuroPrelievi)  AS decimal(18, 2))"
        sql = sql & vbCrLf & " FROM PartitadoppiaValuta "
        sql = sql & vbCrLf & " where PartitadoppiaValuta.IDConto = " & Nome_tabella & ".IDConto "
        sql = sql & vbCrLf & " and "
        ' The closing BudgetRealizzato column sums the whole span from the start date to DataFine
        ' with the same filters. Unlike the last yearly column, it never reaches past DataFine.
        DataI = DateSerial(Year(DateArray(0)), Month(DateArray(0)), Day(DateArray(0)))
        If Not DataRep Then
            sql = sql & vbCrLf & " datatransazione between " & StringaData(DataI)
        Else
            sql = sql & vbCrLf & " DataReport between " & StringaData(DataI)
        End If

        sql = sql & vbCrLf & " and " & StringaData(DataFine)

        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  * FROM  PartitadoppiaValuta AS B "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione = PartitadoppiaValuta.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = PartitadoppiaValuta.idsede"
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
        sql = sql & vbCrLf & " SELECT  cast(Sum(eurodepositi-EuroPrelievi)  AS decimal(18, 2))"
        sql = sql & vbCrLf & " FROM PartitadoppiaValuta "
        sql = sql & vbCrLf & " where PartitadoppiaValuta.IDConto = " & Nome_tabella & ".IDConto "
        sql = sql & vbCrLf & " and "
        DataI = DateSerial(Year(DateArray(0)), Month(DateArray(0)), Day(DateArray(0)))
        If Not DataRep Then
            sql = sql & vbCrLf & " datatransazione between " & StringaData(DataI)
        Else
            sql = sql & vbCrLf & " DataReport between " & StringaData(DataI)
        End If

        sql = sql & vbCrLf & " and " & StringaData(DataFine)

        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  * FROM  PartitadoppiaValuta AS B "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione = PartitadoppiaValuta.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = PartitadoppiaValuta.idsede"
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
        sql = sql & vbCrLf & "  BudgetRealizzato"
        ' The LEFT JOINs keep budget rows whose idconto has no match in conti, leaving the conti
        ' and tipi_di_conto columns NULL for them.
        sql = sql & vbCrLf & " FROM " & Nome_tabella & "  "
        sql = sql & vbCrLf & " left JOIN conti ON "
        sql = sql & Nome_tabella & ".idconto = conti.idconto"

        'query invariabile
        sql = sql & vbCrLf & " left JOIN tipi_di_conto ON "
        sql = sql & vbCrLf & " conti.IDTipoConto = tipi_di_conto.IDTipoConto"
        ' The GROUP BY lists exactly the plain columns of the SELECT, giving one row per distinct
        ' combination. Every summed or correlated column is computed within that group.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " tipi_di_conto.Category,"
        sql = sql & vbCrLf & " conti.category,"
        sql = sql & vbCrLf & " conti.idtipoconto,"
        sql = sql & "" & Nome_tabella & ".idconto, "
        sql = sql & "" & Nome_tabella & ".ContoReport, "
        sql = sql & "" & Nome_tabella & ".NomeConto, "
        sql = sql & "" & Nome_tabella & ".PContribution,  "
        sql = sql & "" & Nome_tabella & ".O_Contribution  "

        ' This runs the CREATE VIEW. Error handling was reset after the drop, so a failure here is
        ' raised to the caller, and the view stays absent.
        cn.Execute(sql)

    End Sub

End Module
