' Builds two SQL Server views on the shared connection cn that compare, per account, the budget
' held in a caller-named table with the amounts booked in PartitadoppiaValuta over a series of
' reporting periods. The first view, PreparaStampaSpeseTmp, sums the budget and revision columns
' and adds one realized-amount column per period plus a whole-range total. The second,
' PreparaStampaSpese, reads the first, merges its rows across accounts and casts the totals to
' decimal(18, 2), so it is created only after the first. Both views are dropped and recreated on
' every call, and the SQL text is accumulated in the shared variable sql.
Partial Module StampaRicevutaValuta

    ''' <summary>
    ''' Nome_tabella is pasted into the SQL as a table name. DateArray must hold at least N_Interim
    ''' + 1 dates: element 0 opens the range and elements 1 to N_Interim close each period.
    ''' N_Interim and N_revisione are ByRef, so the defaults set below when IsNt holds are seen by
    ''' the caller. DataFine is only written out as a constant column and limits no sum.
    ''' </summary>
    Sub StampaValutaBudgetSpese(ByRef Nome_tabella As String, ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date, ByRef DataFine As Date)

        ' Errors are ignored only while dropping, so the drops succeed when the views are missing,
        ' and a failed CREATE VIEW shows its message.
        On Error Resume Next

        sql = "drop view PreparaStampaSpeseTmp"

        cn.Execute(sql)

        sql = "drop view PreparaStampaSpese"
        cn.Execute(sql)
        On Error GoTo L0

        ' Project id and both dates are written as literals by StringaData, so every row repeats
        ' them, and the second view can group on them without splitting any rows.
        sql = " CREATE VIEW [PreparaStampaSpeseTmp] AS "
        sql = sql & vbNewLine & " SELECT TOP 100 PERCENT "

        sql = sql & Id_Progetto & " as IDprogetto, "
        sql = sql & StringaData(DateArray(0)) & " as DataInizio, "
        sql = sql & StringaData(DataFine) & " as datafine, "

        ' Each column taken from Nome_tabella here is listed again in the GROUP BY near the end;
        ' adding one here without adding it there makes CREATE VIEW fail, and the message box
        ' shows the error.
        sql = sql & Nome_tabella & ".idconto, "
        sql = sql & vbNewLine & " tipi_di_conto.Category as BudgetItem,"
        sql = sql & vbNewLine & " conti.category,"
        sql = sql & vbNewLine & " conti.idtipoconto,"
        sql = sql & Nome_tabella & ".ContoReport, "
        sql = sql & Nome_tabella & ".NomeConto, "
        sql = sql & Nome_tabella & ".PContribution,  "
        sql = sql & Nome_tabella & ".O_Contribution,  "

        ' N_Interim picks how many budget columns make up BudgetApproved, in the order
        ' expenses_1_1, expenses_2_1, expenses_1_2, expenses_2_2 and so on: the first suffix
        ' alternates and the second advances every two. For N_Interim = 3 the sum is expenses_1_1
        ' + expenses_2_1 + expenses_1_2. Because the columns are added inside a single sum(), a
        ' row with NULL in any of them adds nothing to the group.
        If IsNt(N_Interim) Then N_Interim = 1
        Select Case N_Interim


            Case 1
                sql = sql & vbNewLine & " sum(" & Nome_tabella & ".expenses_1_1) aS BudgetApproved,  "
            Case 2
                sql = sql & vbNewLine & " sum(" & Nome_tabella & ".expenses_1_1"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_2_1"
                sql = sql & vbNewLine & ") aS BudgetApproved,  "
            Case 3
                sql = sql & vbNewLine & " sum(" & Nome_tabella & ".expenses_1_1"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_2_1"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_1_2"
                sql = sql & vbNewLine & ") aS BudgetApproved , "


            Case 4
                sql = sql & vbNewLine & " sum(" & Nome_tabella & ".expenses_1_1"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_2_1"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_1_2"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_2_2"
                sql = sql & vbNewLine & ") aS BudgetApproved,  "

            Case 5
                sql = sql & vbNewLine & " sum(" & Nome_tabella & ".expenses_1_1"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_2_1"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_1_2"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_2_2"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_1_3"
                sql = sql & vbNewLine & ") aS BudgetApproved,  "

            Case 6
                sql = sql & vbNewLine & " sum(" & Nome_tabella & ".expenses_1_1"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_2_1"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_1_2"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_2_2"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_1_3"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_2_3"
                sql = sql & vbNewLine & ") aS BudgetApproved,  "

            Case 7
                sql = sql & vbNewLine & " sum(" & Nome_tabella & ".expenses_1_1"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_2_1"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_1_2"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_2_2"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_1_3"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_2_3"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_1_4"
                sql = sql & vbNewLine & ") aS BudgetApproved,  "
            Case 8
                sql = sql & vbNewLine & " sum(" & Nome_tabella & ".expenses_1_1"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_2_1"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_1_2"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_2_2"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_1_3"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_2_3"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_1_4"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_2_4"
                sql = sql & vbNewLine & ") aS BudgetApproved,  "
            Case 9
                sql = sql & vbNewLine & " sum(" & Nome_tabella & ".expenses_1_1"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_2_1"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_1_2"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_2_2"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_1_3"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_2_3"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_1_4"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_2_4"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_1_5"
                sql = sql & vbNewLine & ") aS BudgetApproved,  "
            Case 10
                sql = sql & vbNewLine & " sum(" & Nome_tabella & ".expenses_1_1"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_2_1"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_1_2"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_2_2"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_1_3"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_2_3"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_1_4"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_2_4"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_1_5"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_2_5"
                sql = sql & vbNewLine & ") aS BudgetApproved,  "
            Case 11
                sql = sql & vbNewLine & " sum(" & Nome_tabella & ".expenses_1_1"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_2_1"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_1_2"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_2_2"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_1_3"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_2_3"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_1_4"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_2_4"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_1_5"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_2_5"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_1_6"
                sql = sql & vbNewLine & ") aS BudgetApproved,  "
            Case 12
                sql = sql & vbNewLine & " sum(" & Nome_tabella & ".expenses_1_1"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_2_1"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_1_2"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_2_2"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_1_3"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_2_3"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_1_4"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_2_4"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_1_5"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_2_5"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_1_6"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_2_6"
                sql = sql & vbNewLine & ") aS BudgetApproved,  "
            ' Reached for N_Interim above 12 or below 1; it sums the same twelve columns as Case
            ' 12, while the loops below still emit N_Interim period columns.
            Case Else
                sql = sql & vbNewLine & " sum(" & Nome_tabella & ".expenses_1_1"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_2_1"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_1_2"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_2_2"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_1_3"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_2_3"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_1_4"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_2_4"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_1_5"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_2_5"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_1_6"
                sql = sql & vbNewLine & " + " & Nome_tabella & ". expenses_2_6"
                sql = sql & vbNewLine & ") aS BudgetApproved,  "
        End Select
        ' N_revisione selects the revision stage: FirstBudgetRevised is the summed BudgetProposal
        ' in every branch, Revision adds the sums of Revision1 through RevisionN, and
        ' BudgetRevised takes only BudgetRevisedN. For N_revisione = 2, Revision = sum(Revision1)
        ' + sum(Revision2) and BudgetRevised = sum(BudgetRevised2). Zero, or any value outside 1
        ' to 5, gives the constant 0 for both.
        If IsNt(N_revisione) Then N_revisione = 0


        Select Case N_revisione


            Case 1
                sql = sql & vbNewLine & "sum(" & Nome_tabella & ".BudgetProposal) As FirstBudgetRevised"
                sql = sql & vbNewLine & ", sum(" & Nome_tabella & ".Revision1) As Revision,"
                sql = sql & vbNewLine & " sum(" & Nome_tabella & ".BudgetRevised1) aS BudgetRevised  "

            Case 2
                sql = sql & vbNewLine & "sum(" & Nome_tabella & ".BudgetProposal) As FirstBudgetRevised"
                sql = sql & vbNewLine & ", (sum(" & Nome_tabella & ".Revision1)  +"
                sql = sql & vbNewLine & "sum(" & Nome_tabella & ".Revision2)) As Revision,"
                sql = sql & vbNewLine & "sum(" & Nome_tabella & ".BudgetRevised2) As BudgetRevised  "



            Case 3
                sql = sql & vbNewLine & "sum(" & Nome_tabella & ".BudgetProposal) As FirstBudgetRevised"
                sql = sql & vbNewLine & ", (sum(" & Nome_tabella & ".Revision1)  +"
                sql = sql & vbNewLine & "sum(" & Nome_tabella & ".Revision2)  +"
                sql = sql & vbNewLine & "sum(" & Nome_tabella & ".Revision3)) As Revision,"
                sql = sql & vbNewLine & "sum(" & Nome_tabella & ".BudgetRevised3) aS BudgetRevised  "

            Case 4
                sql = sql & vbNewLine & "sum(" & Nome_tabella & ".BudgetProposal) As FirstBudgetRevised"
                sql = sql & vbNewLine & ", (sum(" & Nome_tabella & ".Revision1)  +"
                sql = sql & vbNewLine & "sum(" & Nome_tabella & ".Revision2)  +"
                sql = sql & vbNewLine & "sum(" & Nome_tabella & ".Revision3)  +"
                sql = sql & vbNewLine & "sum(" & Nome_tabella & ".Revision4)) As Revision,"
                sql = sql & vbNewLine & "sum(" & Nome_tabella & ".BudgetRevised4) As BudgetRevised  "
            Case 5
                sql = sql & vbNewLine & "sum(" & Nome_tabella & ".BudgetProposal) As FirstBudgetRevised"
                sql = sql & vbNewLine & ", (sum(" & Nome_tabella & ".Revision1)  +"
                sql = sql & vbNewLine & "sum(" & Nome_tabella & ".Revision2)  +"
                sql = sql & vbNewLine & "sum(" & Nome_tabella & ".Revision3)  +"
                sql = sql & vbNewLine & "sum(" & Nome_tabella & ".Revision4)  +"
                sql = sql & vbNewLine & "sum(" & Nome_tabella & ".Revision5)) As Revision,"
                sql = sql & vbNewLine & "sum(" & Nome_tabella & ".BudgetRevised5) As BudgetRevised  "
            Case Else
                sql = sql & vbNewLine & "sum(" & Nome_tabella & ".BudgetProposal) As FirstBudgetRevised"
                sql = sql & vbNewLine & ", 0 As Revision,"
                sql = sql & vbNewLine & "0 As BudgetRevised  "
        End Select
        ' The revision branches end without a trailing comma, so this supplies the separator
        ' before the period columns.
        sql = sql & vbNewLine & ", "
        ' Each pass adds a pair of columns: BudgetRealizzatoN, the account's deposits minus
        ' withdrawals within period N, and dataPeridoN, that period's closing date.
        For i = 0 To N_Interim - 1

            ' A sum over no matching rows yields NULL, so the same subquery is written twice, once
            ' to test for NULL and once as the value, turning an empty period into 0. Both copies
            ' must be kept identical when editing.
            sql = sql & vbNewLine & " CASE WHEN "
            sql = sql & vbNewLine & "("
            sql = sql & vbNewLine & " SELECT  cast(Sum(eurodepositi-EuroPrelievi)  AS decimal(18, 2)) "
            sql = sql & vbNewLine & " FROM PartitadoppiaValuta "
            sql = sql & vbNewLine & " where PartitadoppiaValuta.IDConto = " & Nome_tabella & ".IDConto "

            sql = sql & vbNewLine & " and "
            ' Period i runs from the day after DateArray(i) to DateArray(i + 1), and BETWEEN
            ' includes both ends, so consecutive periods share no day; only the first period
            ' starts on DateArray(0) itself. With DateArray = {1 Jan, 31 Mar, 30 Jun}, period 1 is
            ' 1 Jan to 31 Mar and period 2 is 1 Apr to 30 Jun, DateSerial rolling day 32 of March
            ' over to 1 April.
            Dim DataAppo As Date = DateSerial(Year(DateArray(i)), Month(DateArray(i)), Day(DateArray(i)) + 1)
            If i = 0 Then DataAppo = DateSerial(Year(DateArray(i)), Month(DateArray(i)), Day(DateArray(i)))
            ' DataRep decides whether periods are matched on datatransazione or on DataReport; the
            ' same choice is made for both copies of the subquery and for the whole-range total.
            If DataRep = False Then
                sql = sql & vbNewLine & " datatransazione between " & StringaData(DataAppo)
            Else
                sql = sql & vbNewLine & " DataReport between " & StringaData(DataAppo)
            End If
            sql = sql & vbNewLine & " and " & StringaData(DateArray(i + 1))

            ' Leaves out every line of a transaction, identified by NumeroTransazione together
            ' with idsede, when any line of that same transaction posts to one of the accounts
            ' returned by Id_contoApertura, Id_contoChiusuraE or Id_contoChiusuraP, so such
            ' transactions enter no period total.
            sql = sql & vbNewLine & " and (NOT EXISTS"
            sql = sql & vbNewLine & " (SELECT  * FROM  PartitadoppiaValuta AS B "
            sql = sql & vbNewLine & "  WHERE"
            sql = sql & vbNewLine & " B.NumeroTransazione = PartitadoppiaValuta.NumeroTransazione"
            sql = sql & vbNewLine & " and B.idsede = PartitadoppiaValuta.idsede"
            sql = sql & vbNewLine & " and ("
            sql = sql & vbNewLine & " b.idconto = " & Id_contoApertura()
            sql = sql & vbNewLine & " or"
            sql = sql & vbNewLine & " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbNewLine & " or"
            sql = sql & vbNewLine & " b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbNewLine & " )))  "
            sql = sql & vbNewLine & " ) "
            sql = sql & vbNewLine & " IS NULL THEN 0 ELSE"
            sql = sql & vbNewLine & "("
            sql = sql & vbNewLine & " SELECT  cast(Sum(eurodepositi-EuroPrelievi)  AS decimal(18, 2)) "
            sql = sql & vbNewLine & " FROM PartitadoppiaValuta "
            sql = sql & vbNewLine & " where PartitadoppiaValuta.IDConto = " & Nome_tabella & ".IDConto "
            sql = sql & vbNewLine & " and "
            ' Recomputes the same start date so the ELSE copy filters exactly the range tested
            ' above.
            DataAppo = DateSerial(Year(DateArray(i)), Month(DateArray(i)), Day(DateArray(i)) + 1)
            If i = 0 Then DataAppo = DateSerial(Year(DateArray(i)), Month(DateArray(i)), Day(DateArray(i)))
            If DataRep = False Then
                sql = sql & vbNewLine & " datatransazione between " & StringaData(DataAppo)
            Else
                sql = sql & vbNewLine & " DataReport between " & StringaData(DataAppo)
            End If
            sql = sql & vbNewLine & " and " & StringaData(DateArray(i + 1))

            sql = sql & vbNewLine & " and (NOT EXISTS"
            sql = sql & vbNewLine & " (SELECT  * FROM  PartitadoppiaValuta AS B "
            sql = sql & vbNewLine & "  WHERE"
            sql = sql & vbNewLine & " B.NumeroTransazione = PartitadoppiaValuta.NumeroTransazione"
            sql = sql & vbNewLine & " and B.idsede = PartitadoppiaValuta.idsede"
            sql = sql & vbNewLine & " and ("
            sql = sql & vbNewLine & " b.idconto = " & Id_contoApertura()
            sql = sql & vbNewLine & " or"
            sql = sql & vbNewLine & " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbNewLine & " or"
            sql = sql & vbNewLine & " b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbNewLine & " )))  "
            sql = sql & vbNewLine & " ) "
            sql = sql & vbNewLine & " END "
            sql = sql & vbNewLine & " AS "
            ' The period number becomes part of the column name; the second view rebuilds the same
            ' names from N_Interim, so both loops must keep the same range.
            sql = sql & vbNewLine & " BudgetRealizzato" & i + 1 & ", "

            ' The trailing comma keeps the select list open for the next period or for the
            ' whole-range total.
            sql = sql & StringaData(DateArray(i + 1)) & " as dataPerido" & i + 1 & ","

        Next
        ' The whole-range BudgetRealizzato covers DateArray(0) through DateArray(N_Interim) in one
        ' range, with the same exclusions and NULL-to-0 handling; for ascending dates it spans the
        ' same days as all the periods together.
        sql = sql & vbNewLine & " CASE WHEN "
        sql = sql & vbNewLine & "("
        sql = sql & vbNewLine & " SELECT  cast(Sum(eurodepositi-EuroPrelievi)  AS decimal(18, 2))"
        sql = sql & vbNewLine & " FROM PartitadoppiaValuta "
        sql = sql & vbNewLine & " where PartitadoppiaValuta.IDConto = " & Nome_tabella & ".IDConto "
        sql = sql & vbNewLine & " and "
        Dim Data As Date
        ' DateSerial rebuilds DateArray(0) from its year, month and day, dropping any time of day
        ' before StringaData formats it.
        Data = DateSerial(Year(DateArray(0)), Month(DateArray(0)), Day(DateArray(0)))
        If DataRep = False Then
            sql = sql & vbNewLine & " datatransazione between " & StringaData(Data)
        Else
            sql = sql & vbNewLine & " DataReport between " & StringaData(Data)
        End If
        sql = sql & vbNewLine & " and " & StringaData(DateArray(N_Interim))

        sql = sql & vbNewLine & " and (NOT EXISTS"
        sql = sql & vbNewLine & " (SELECT  * FROM  PartitadoppiaValuta AS B "
        sql = sql & vbNewLine & "  WHERE"
        sql = sql & vbNewLine & " B.NumeroTransazione = PartitadoppiaValuta.NumeroTransazione"
        sql = sql & vbNewLine & " and B.idsede = PartitadoppiaValuta.idsede"
        sql = sql & vbNewLine & " and ("
        sql = sql & vbNewLine & " b.idconto = " & Id_contoApertura()
        sql = sql & vbNewLine & " or"
        sql = sql & vbNewLine & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbNewLine & " or"
        sql = sql & vbNewLine & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbNewLine & " )))  "
        sql = sql & vbNewLine & " )  "
        sql = sql & vbNewLine & " IS NULL THEN 0 ELSE"
        sql = sql & vbNewLine & "("
        sql = sql & vbNewLine & " SELECT  cast(Sum(eurodepositi-EuroPrelievi)  AS decimal(18, 2))"
        sql = sql & vbNewLine & " FROM PartitadoppiaValuta "
        sql = sql & vbNewLine & " where PartitadoppiaValuta.IDConto = " & Nome_tabella & ".IDConto "
        sql = sql & vbNewLine & " and "
        If DataRep = False Then
            sql = sql & vbNewLine & " datatransazione between " & StringaData(Data)
        Else
            sql = sql & vbNewLine & " DataReport between " & StringaData(Data)
        End If
        sql = sql & vbNewLine & " and " & StringaData(DateArray(N_Interim))

        sql = sql & vbNewLine & " and (NOT EXISTS"
        sql = sql & vbNewLine & " (SELECT  * FROM  PartitadoppiaValuta AS B "
        sql = sql & vbNewLine & "  WHERE"
        sql = sql & vbNewLine & " B.NumeroTransazione = PartitadoppiaValuta.NumeroTransazione"
        sql = sql & vbNewLine & " and B.idsede = PartitadoppiaValuta.idsede"
        sql = sql & vbNewLine & " and ("
        sql = sql & vbNewLine & " b.idconto = " & Id_contoApertura()
        sql = sql & vbNewLine & " or"
        sql = sql & vbNewLine & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbNewLine & " or"
        sql = sql & vbNewLine & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbNewLine & " )))  "
        sql = sql & vbNewLine & " ) "
        sql = sql & vbNewLine & " END "
        sql = sql & vbNewLine & " AS "
        sql = sql & vbNewLine & " BudgetRealizzato"

        ' The left joins keep budget rows whose idconto has no match in conti or whose account
        ' type is missing from tipi_di_conto; those rows carry NULL in the category columns.
        sql = sql & vbNewLine & " FROM " & Nome_tabella & "  "
        sql = sql & vbNewLine & " left JOIN conti ON "
        sql = sql & vbNewLine & Nome_tabella & ".idconto = conti.idconto"

        sql = sql & vbNewLine & " left JOIN tipi_di_conto ON "

        sql = sql & vbNewLine & " conti.IDTipoConto = tipi_di_conto.IDTipoConto"
        ' This list must match the non-aggregated columns selected above; the per-period
        ' subqueries may refer to Nome_tabella.IDConto because idconto is one of the grouping
        ' columns.
        sql = sql & vbNewLine & " GROUP BY "
        sql = sql & vbNewLine & " tipi_di_conto.Category,"
        sql = sql & vbNewLine & " conti.category,"
        sql = sql & vbNewLine & " conti.idtipoconto,"
        sql = sql & Nome_tabella & ".idconto, "
        sql = sql & Nome_tabella & ".ContoReport, "
        sql = sql & Nome_tabella & ".NomeConto, "
        sql = sql & Nome_tabella & ".PContribution,  "
        sql = sql & Nome_tabella & ".O_Contribution  "

        ' Runs under On Error GoTo L0, so if this view fails the second one is never attempted and
        ' the error text is shown.
        cn.Execute(sql)
        ' The second view leaves idconto out of its columns and grouping, so accounts sharing
        ' BudgetItem, category, ContoReport, idtipoconto, NomeConto and both contribution values
        ' are merged into one row with their amounts added.
        sql = " CREATE VIEW [PreparaStampaSpese] AS "
        sql = sql & vbNewLine & " SELECT "
        sql = sql & vbNewLine & " IDprogetto,"
        sql = sql & vbNewLine & " DataInizio,"
        sql = sql & vbNewLine & " datafine,"
        sql = sql & vbNewLine & " BudgetItem,"
        sql = sql & vbNewLine & " category,"
        sql = sql & vbNewLine & " ContoReport,"
        sql = sql & vbNewLine & " idtipoconto,"
        sql = sql & vbNewLine & " NomeConto,"
        sql = sql & vbNewLine & " PContribution,"
        sql = sql & vbNewLine & " O_Contribution,"
        sql = sql & vbNewLine & " cast(SUM(BudgetApproved)  AS decimal(18, 2)) AS BudgetApproved,"
        sql = sql & vbNewLine & " cast(SUM(FirstBudgetRevised)  AS decimal(18, 2)) AS FirstBudgetRevised,"
        sql = sql & vbNewLine & " cast(SUM(revision)  AS decimal(18, 2)) AS revision,"
        sql = sql & vbNewLine & " cast(SUM(BudgetRevised)  AS decimal(18, 2)) AS BudgetRevised,"
        ' Emits the same numbered names as the first loop; each dataPerido column passes through
        ' unaggregated and therefore also appears in the GROUP BY loop below.
        For i = 0 To N_Interim - 1
            sql = sql & vbNewLine & " cast(SUM(BudgetRealizzato" & i + 1 & ")  AS decimal(18, 2)) AS BudgetRealizzato" & i + 1 & ","
            sql = sql & vbNewLine & " dataPerido" & i + 1 & ","
        Next
        sql = sql & vbNewLine & " cast(SUM(BudgetRealizzato)  AS decimal(18, 2)) AS BudgetRealizzato"

        sql = sql & vbNewLine & " From PreparaStampaSpeseTmp"
        sql = sql & vbNewLine & " GROUP BY "
        sql = sql & vbNewLine & " IDprogetto, "
        sql = sql & vbNewLine & " DataInizio, "
        sql = sql & vbNewLine & " datafine, "
        sql = sql & vbNewLine & " BudgetItem, "
        sql = sql & vbNewLine & " category, "
        sql = sql & vbNewLine & " ContoReport, "
        sql = sql & vbNewLine & " idtipoconto, "
        sql = sql & vbNewLine & " NomeConto, "
        sql = sql & vbNewLine & " PContribution, "
        ' The dataPerido columns hold constant dates, so grouping on them does not split rows.
        For i = 0 To N_Interim - 1
            sql = sql & vbNewLine & " dataPerido" & i + 1 & ","
        Next

        ' O_Contribution is the last grouping column and carries no comma, closing the list after
        ' the loop's trailing commas.
        sql = sql & vbNewLine & " O_Contribution "

        cn.Execute(sql)
        ' Keeps the success path from falling through into the error handler.
        Exit Sub
L0:
        ' Any error after the drops ends here: the message text is shown and the routine returns,
        ' leaving in place whatever view was already created.
        MsgBox(Err.Description)
    End Sub

End Module
