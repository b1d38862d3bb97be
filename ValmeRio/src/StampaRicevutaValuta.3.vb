' Rebuilds two SQL Server views that feed a per-account report comparing budget figures with
' recorded spending for the project in Id_Progetto. StampaValutaBudgetSal first drops both views.
' It then builds the text of PreparaStampaSalTmp from the budget table named by Nome_tabella,
' choosing the approved-budget and revision columns from N_Interim and N_revisione. That view also
' gets two spending totals, each taken by a correlated subquery over the table named by
' NomeContabilità. Finally it creates PreparaStampaSal on top of the first view, merging rows that
' share all descriptive columns and casting every total to two decimals. The text is built in the
' shared sql variable and run with cn.Execute, and the views must be created in this order because
' the second selects from the first.
Imports System.Data.SqlClient
Imports System.Management
Partial Module StampaRicevutaValuta
    ''' <summary>
    ''' Only N_Interim and N_revisione are written to, and because they are ByRef the caller's
    ''' variables also receive the defaults set below. DateArray must hold at least one element,
    ''' since element 0 supplies both the DataInizio column and the start of the BudgetRealizzato
    ''' range.
    ''' </summary>
    Public Sub StampaValutaBudgetSal(ByRef Nome_tabella As String, ByRef N_revisione As Integer, _
                                     ByRef N_Interim As Integer, ByRef DateArray() As Date, ByRef DataFine As Date, _
                                     ByRef DataProroga As Date, ByRef Inizio As Date)

        ' Drop failures are ignored, so the first run, when neither view exists yet, still goes
        ' on. This handler stays active through all of the string building below until it is
        ' turned off just before the first CREATE VIEW, so an error raised while composing the
        ' text is skipped as well.
        On Error Resume Next
        sql = "drop view PreparaStampaSalTmp"
        cn.Execute(sql)

        sql = "drop view PreparaStampaSal"
        cn.Execute(sql)

        ' The first view keeps one row per budget account with its descriptive columns. The
        ' project id and the three report dates are written in as literal values, so the view
        ' reflects the arguments of the last call until it is rebuilt.
        sql = " CREATE VIEW [PreparaStampaSalTmp] AS "
        'La condizione sul conto deve essere uguale mettendo IdconTo=idconto
        sql = sql & vbCrLf & " SELECT TOP 100 PERCENT "
        sql = sql & vbCrLf & " " & Id_Progetto & " as IDprogetto, "
        sql = sql & vbCrLf & StringaData(DateArray(0)) & " as DataInizio, "
        sql = sql & vbCrLf & StringaData(DataProroga) & " as DataEleggibile, "
        sql = sql & vbCrLf & StringaData(DataFine) & " as datafine, "

        sql = sql & vbCrLf & " progettitermine.UltimoReport, "
        sql = sql & vbCrLf & " progettitermine.dataRendiconto as dataRendicontoPresentato,"


        sql = sql & vbCrLf & Nome_tabella & ".idconto, "
        sql = sql & vbCrLf & " tipi_di_conto.Category as BudgetItem,"
        sql = sql & vbCrLf & " conti.category,"
        sql = sql & vbCrLf & " conti.idtipoconto,"

        sql = sql & vbCrLf & Nome_tabella & ".ContoReport, "
        sql = sql & vbCrLf & Nome_tabella & ".NomeConto, "
        sql = sql & vbCrLf & Nome_tabella & ".PContribution,  "
        sql = sql & vbCrLf & Nome_tabella & ".O_Contribution,  "

        ' When IsNt returns True for N_Interim, the count falls back to 1, so BudgetApproved then
        ' sums expenses_1_1 alone.
        If IsNt(N_Interim) Then N_Interim = 1

        ' Each step adds one more expense column in the order expenses_1_1, expenses_2_1,
        ' expenses_1_2, expenses_2_2 and so on, so the second index grows every two steps. For
        ' example, N_Interim = 5 sums expenses_1_1, 2_1, 1_2, 2_2 and 1_3. Within one row the
        ' columns are added before SUM, so a NULL in any of them removes that row's whole
        ' contribution.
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

            ' Any value outside 1 to 12, including 0, negative numbers and anything above 12, sums
            ' all twelve columns, the same as case 12.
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

        ' Unlike N_Interim, the fallback here is 0, which reaches Case Else and reports no
        ' revision.
        If IsNt(N_revisione) Then N_revisione = 0

        ' Each branch emits three columns with no trailing comma. FirstBudgetRevised always sums
        ' BudgetProposal, Revision adds Revision1 through RevisionN, and BudgetRevised takes only
        ' the single column BudgetRevisedN. For N_revisione = 3 that means Revision1 + Revision2 +
        ' Revision3 and BudgetRevised3.
        Select Case N_revisione

            Case 1
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetProposal) As FirstBudgetRevised,"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision1) As Revision,"
                sql = sql & vbCrLf & " sum(" & Nome_tabella & ".BudgetRevised1) aS BudgetRevised  "
            Case 2
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetProposal) As FirstBudgetRevised,"
                sql = sql & vbCrLf & "(sum(" & Nome_tabella & ".Revision1)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision2)) As Revision,"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised2) As BudgetRevised  "

            Case 3
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetProposal) As FirstBudgetRevised,"
                sql = sql & vbCrLf & "(sum(" & Nome_tabella & ".Revision1)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision2)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision3)) As Revision,"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised3) aS BudgetRevised  "
            Case 4
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetProposal) As FirstBudgetRevised,"
                sql = sql & vbCrLf & "(sum(" & Nome_tabella & ".Revision1)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision2)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision3)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision4)) As Revision,"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised4) As BudgetRevised  "

            Case 5
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetProposal) As FirstBudgetRevised,"
                sql = sql & vbCrLf & "(sum(" & Nome_tabella & ".Revision1)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision2)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision3)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision4)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision5)) As Revision,"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised5) As BudgetRevised  "
            ' Zero, negative values and values above 5 all land here, giving zero for Revision and
            ' BudgetRevised while FirstBudgetRevised still sums BudgetProposal.
            Case Else
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetProposal) As FirstBudgetRevised,"
                sql = sql & vbCrLf & "0 As Revision,"
                sql = sql & vbCrLf & "0 aS BudgetRevised  "
        End Select

        ' The separating comma sits here because none of the revision branches ends with one.
        sql = sql & vbCrLf & ", "

        ' For SpeseEleggibili the same correlated subquery appears twice, so that an account with
        ' no qualifying rows, whose SUM is NULL, shows 0 instead. For example, deposits of 100 and
        ' withdrawals of 30 in range give 70.00, and no rows at all give 0.
        sql = sql & vbCrLf & " CASE WHEN "
        sql = sql & vbCrLf & "("
        sql = sql & vbCrLf & " SELECT  cast(Sum(eurodepositi-EuroPrelievi)  AS decimal(18, 2))"
        sql = sql & vbCrLf & " FROM " & NomeContabilità & " "
        ' The subquery is tied to the outer row through the account id, which is valid here
        ' because Nome_tabella.idconto is in the GROUP BY.
        sql = sql & vbCrLf & " where " & NomeContabilità & ".IDConto = " & Nome_tabella & ".IDConto "
        sql = sql & vbCrLf & " and "
        Dim data2 As Date
        ' Rebuilding the date from year, month and day drops any time of day, so the BETWEEN range
        ' starts at midnight of Inizio.
        data2 = DateSerial(Year(Inizio), Month(Inizio), Microsoft.VisualBasic.DateAndTime.Day(Inizio))
        ' DataRep picks which date column the range filters on, datatransazione or DataReport.
        ' Both bounds of BETWEEN are inclusive.
        If DataRep = False Then
            sql = sql & vbCrLf & " datatransazione between " & StringaData(data2)
        Else
            sql = sql & vbCrLf & " DataReport between " & StringaData(data2)
        End If
        sql = sql & vbCrLf & " and " & StringaData(DataProroga)
        ' A row is left out if any row with the same NumeroTransazione and idsede is posted to one
        ' of the three accounts returned by Id_contoApertura, Id_contoChiusuraE and
        ' Id_contoChiusuraP. For example, if transaction 15 at sede 2 has one line on such an
        ' account, every line of transaction 15 at sede 2 is excluded, whatever its account.
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " ))) "
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " IS NULL THEN 0 ELSE"
        sql = sql & vbCrLf & "("
        sql = sql & vbCrLf & " SELECT  cast(Sum(eurodepositi-EuroPrelievi)  AS decimal(18, 2))"
        sql = sql & vbCrLf & " FROM " & NomeContabilità & " "
        sql = sql & vbCrLf & " where " & NomeContabilità & ".IDConto = " & Nome_tabella & ".IDConto "
        sql = sql & vbCrLf & " and "
        ' This second copy must stay identical to the one inside the CASE test. If the two drift
        ' apart, the NULL check and the value it returns no longer describe the same set of rows.
        data2 = DateSerial(Year(Inizio), Month(Inizio), Microsoft.VisualBasic.DateAndTime.Day(Inizio))
        If DataRep = False Then
            sql = sql & vbCrLf & " datatransazione between " & StringaData(data2)
        Else
            sql = sql & vbCrLf & " DataReport between " & StringaData(data2)
        End If
        sql = sql & vbCrLf & " and " & StringaData(DataProroga)
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " ))) "
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " END "
        sql = sql & vbCrLf & " AS SpeseEleggibili, "

        ' BudgetRealizzato repeats the SpeseEleggibili logic over a different window, running from
        ' DateArray(0) to DataFine rather than from Inizio to DataProroga.
        sql = sql & vbCrLf & " CASE WHEN "
        sql = sql & vbCrLf & " (SELECT  cast(Sum(eurodepositi-EuroPrelievi)  AS decimal(18, 2))"
        sql = sql & vbCrLf & " FROM " & NomeContabilità & " "
        sql = sql & vbCrLf & " where " & NomeContabilità & ".IDConto = " & Nome_tabella & ".IDConto "
        sql = sql & vbCrLf & " and "
        data2 = DateSerial(Year(DateArray(0)), Month(DateArray(0)), Microsoft.VisualBasic.DateAndTime.Day(DateArray(0)))
        If DataRep = False Then
            sql = sql & vbCrLf & " datatransazione between " & StringaData(data2)
        Else
            sql = sql & vbCrLf & " DataReport between " & StringaData(data2)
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
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " ))) "
        sql = sql & vbCrLf & " ) "
        sql = sql & vbCrLf & " IS NULL THEN 0 ELSE"
        sql = sql & vbCrLf & " (SELECT  cast(Sum(eurodepositi-EuroPrelievi)  AS decimal(18, 2))"
        sql = sql & vbCrLf & " FROM " & NomeContabilità & " "
        sql = sql & vbCrLf & " where " & NomeContabilità & ".IDConto = " & Nome_tabella & ".IDConto "
        sql = sql & vbCrLf & " and "
        ' As at the start of this column, the start date is rebuilt without its time of day, so
        ' both copies filter on the same range.
        data2 = DateSerial(Year(DateArray(0)), Month(DateArray(0)), Microsoft.VisualBasic.DateAndTime.Day(DateArray(0)))
        If DataRep = False Then
            sql = sql & vbCrLf & " datatransazione between " & StringaData(data2)
        Else
            sql = sql & vbCrLf & " DataReport between " & StringaData(data2)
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
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " ))) "
        sql = sql & vbCrLf & " ) "
        sql = sql & vbCrLf & " END "
        ' No comma follows this last column because the FROM clause comes next.
        sql = sql & vbCrLf & " AS BudgetRealizzato"



        ' Left joins keep every budget row even when the account has no match in conti. Its
        ' category, type and report fields then come back NULL and still form their own group.
        sql = sql & vbCrLf & " FROM " & Nome_tabella & "  "

        sql = sql & vbCrLf & " left JOIN conti ON "
        sql = sql & Nome_tabella & ".idconto = conti.idconto"
        sql = sql & vbCrLf & " left JOIN tipi_di_conto ON "
        sql = sql & vbCrLf & " conti.IDTipoConto = tipi_di_conto.IDTipoConto"

        sql = sql & vbCrLf & " LEFT OUTER JOIN"
        ' Report dates are joined through the account's IdProgetto. Id_Progetto appears only as a
        ' literal column.
        sql = sql & vbCrLf & " progettitermine ON progettitermine.ID = conti.IdProgetto"

        ' Every non-aggregated column of the select must be listed here, and adding a column above
        ' without adding it here makes the CREATE VIEW fail.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " tipi_di_conto.Category,"
        sql = sql & vbCrLf & " conti.category,"
        sql = sql & vbCrLf & " conti.idtipoconto,"
        sql = sql & vbCrLf & Nome_tabella & ".idconto, "
        sql = sql & vbCrLf & Nome_tabella & ".ContoReport, "
        sql = sql & vbCrLf & Nome_tabella & ".NomeConto, "
        sql = sql & vbCrLf & Nome_tabella & ".PContribution,  "
        sql = sql & vbCrLf & Nome_tabella & ".O_Contribution,  "
        sql = sql & vbCrLf & " progettitermine.UltimoReport, "
        sql = sql & vbCrLf & " progettitermine.dataRendiconto"

        ' From here on errors are raised again, so a failing CREATE VIEW reaches the caller
        ' instead of being skipped.
        On Error GoTo 0
        cn.Execute(sql)


        ' The second view selects from the first, so it can only be created once
        ' PreparaStampaSalTmp exists. It groups on the same columns minus idconto, merging
        ' accounts that share every descriptive value. Two such accounts with SpeseEleggibili of
        ' 70 and 30 become one row of 100.00.
        sql = " CREATE VIEW [PreparaStampaSal] AS "
        sql = sql & vbCrLf & " SELECT    "
        sql = sql & vbCrLf & " IDprogetto,"
        sql = sql & vbCrLf & " DataInizio,"
        sql = sql & vbCrLf & " DataEleggibile,"
        sql = sql & vbCrLf & " datafine,"
        sql = sql & vbCrLf & " UltimoReport,"
        sql = sql & vbCrLf & " dataRendicontoPresentato,"
        sql = sql & vbCrLf & " BudgetItem,"
        sql = sql & vbCrLf & " category,"
        sql = sql & vbCrLf & " idtipoconto,"
        sql = sql & vbCrLf & " ContoReport,"
        sql = sql & vbCrLf & " NomeConto,"
        sql = sql & vbCrLf & " PContribution,"
        sql = sql & vbCrLf & " O_Contribution,"

        ' Each total is summed again and cast to decimal(18, 2), so every amount leaves the view
        ' with two decimals.
        sql = sql & vbCrLf & " CAST(SUM(BudgetApproved)  AS decimal(18, 2)) AS BudgetApproved,"
        sql = sql & vbCrLf & " CAST(SUM(FirstBudgetRevised)  AS decimal(18, 2)) AS FirstBudgetRevised,"
        sql = sql & vbCrLf & " CAST(SUM(revision)  AS decimal(18, 2)) AS revision,"
        sql = sql & vbCrLf & " CAST(SUM(BudgetRevised)  AS decimal(18, 2)) AS BudgetRevised,"
        sql = sql & vbCrLf & " CAST(SUM(SpeseEleggibili)  AS decimal(18, 2)) AS SpeseEleggibili,"
        sql = sql & vbCrLf & " CAST(SUM(BudgetRealizzato)  AS decimal(18, 2)) AS BudgetRealizzato"

        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " PreparaStampaSalTmp"


        sql = sql & vbCrLf & " Group By"
        sql = sql & vbCrLf & " IDprogetto,"
        sql = sql & vbCrLf & " DataInizio,"
        sql = sql & vbCrLf & " DataEleggibile,"
        sql = sql & vbCrLf & " datafine,"
        sql = sql & vbCrLf & " UltimoReport,"
        sql = sql & vbCrLf & " dataRendicontoPresentato,"
        sql = sql & vbCrLf & " BudgetItem,"
        sql = sql & vbCrLf & " category,"
        sql = sql & vbCrLf & " idtipoconto,"
        sql = sql & vbCrLf & " ContoReport,"
        sql = sql & vbCrLf & " NomeConto,"
        sql = sql & vbCrLf & " PContribution,"
        sql = sql & vbCrLf & " O_Contribution "

        ' With error handling restored, a failure here also propagates, leaving
        ' PreparaStampaSalTmp created but PreparaStampaSal absent until the next call drops and
        ' rebuilds both.
        cn.Execute(sql)

    End Sub
End Module
