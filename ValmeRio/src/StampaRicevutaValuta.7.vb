' Rebuilds two SQL Server views over a budget table and its currency ledger so that a
' budget-versus-actual report can read from them. StampaValutaBudgetPeriodi drops both views,
' builds a CREATE VIEW statement for PreparaStampaBudgetTmp with one row per account, then builds
' AAARep on top of it, which re-aggregates those rows by their descriptive columns. Each step runs
' through the shared connection cn and the shared sql string. The module-level values Id_Progetto
' and DataRep also shape the text. AAARep reads column names that the first view produces, so the
' two must be built in this order and from the same N_Interim.
Partial Module StampaRicevutaValuta
    ''' <summary>
    ''' Nome_tabella is spliced into the SQL as a table name. DateArray must hold at least N_Interim
    ''' + 1 dates, because period k uses DateArray(k-1) and DateArray(k). N_revisione is ByRef, so
    ''' when it is reset to 0 below the caller sees the change.
    ''' </summary>
    Public Sub StampaValutaBudgetPeriodi(ByRef Nome_tabella As String _
    , ByRef N_revisione As Integer _
     , ByRef N_Interim As Integer, ByRef DateArray() As Date, ByRef DataFine As Date)

        ' Errors are ignored up to the first CREATE VIEW. A DROP that fails because a view does
        ' not exist yet does not stop the rebuild.
        On Error Resume Next

        Dim DataInizio As Date

        ' Both views are dropped before they are recreated, because CREATE VIEW fails when a view
        ' with that name already exists.
        sql = "drop view PreparaStampaBudgetTmp"

        cn.Execute(sql)

        sql = "drop view  AAARep"

        cn.Execute(sql)

        ' The first view returns one row per grouped account from Nome_tabella, carrying the
        ' budget columns and the actual amounts for each period.
        sql = " CREATE VIEW [PreparaStampaBudgetTmp] AS "

        sql = sql & vbCrLf & " SELECT TOP 100 PERCENT "

        ' The project id and both report dates are put into the text as constants, so every row of
        ' the view carries the same values.
        sql = sql & Id_Progetto & " as IDprogetto, "

        ' StringaData turns each date into text that is concatenated straight into the SQL
        ' statement.
        sql = sql & StringaData(DateArray(0)) & " as DataInizio," _
        & vbCrLf & StringaData(DataFine) & " as datafine," _
         & vbCrLf & Nome_tabella & ".idconto," _
        & vbCrLf & vbCrLf & " tipi_di_conto.Category as BudgetItem," _
        & vbCrLf & " conti.category," _
        & vbCrLf & " conti.idtipoconto," _
        & Nome_tabella & ".ContoReport," _
         & vbCrLf & Nome_tabella & ".NomeConto," _
         & vbCrLf & Nome_tabella & ".PContribution," _
         & vbCrLf & Nome_tabella & ".O_Contribution," _
         & vbCrLf


        ' When IsNt returns true for the revision number, it is reset to 0, which sends it to the
        ' Case Else branch.
        If IsNt(N_revisione) Then
            N_revisione = 0
        End If

        ' For revision n, Revision is the sum of Revision1 through Revisionn and BudgetApproved is
        ' BudgetRevisedn. For example, n = 3 gives sum(Revision1)+sum(Revision2)+sum(Revision3)
        ' and sum(BudgetRevised3). In every case FirstBudgetApproved is the summed BudgetProposal.
        Select Case N_revisione
            Case 1
                sql = sql & vbCrLf _
                              & "sum(" & Nome_tabella & ".BudgetProposal) As FirstBudgetApproved" _
                               & vbCrLf _
                               & "," & vbCrLf & "sum(" & Nome_tabella & ".Revision1) aS Revision," _
                               & vbCrLf & " sum(" & Nome_tabella & ".BudgetRevised1) aS BudgetApproved  "

            Case 2
                sql = sql & vbCrLf _
                              & "sum(" & Nome_tabella & ".BudgetProposal) As FirstBudgetApproved" _
                               & vbCrLf _
                               & "," & vbCrLf & "(sum(" & Nome_tabella & ".Revision1)  +" _
                               & vbCrLf & " sum(" & Nome_tabella & ".Revision2)) aS Revision," _
                               & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised2) as BudgetApproved  "


            Case 3
                sql = sql & vbCrLf _
                              & "sum(" & Nome_tabella & ".BudgetProposal) As FirstBudgetApproved" _
                               & vbCrLf _
                               & "," & vbCrLf & "(sum(" & Nome_tabella & ".Revision1)  +" _
                               & vbCrLf & "sum(" & Nome_tabella & ".Revision2)  +" _
                               & vbCrLf & "sum(" & Nome_tabella & ".Revision3)) aS Revision," _
                               & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised3) aS BudgetApproved  "

            Case 4
                sql = sql & vbCrLf _
                                   & "sum(" & Nome_tabella & ".BudgetProposal) As FirstBudgetApproved" _
                                    & vbCrLf _
                                       & "," & vbCrLf & "(sum(" & Nome_tabella & ".Revision1)  +" _
                               & vbCrLf & "sum(" & Nome_tabella & ".Revision2)  +" _
                               & vbCrLf & "sum(" & Nome_tabella & ".Revision3)  +" _
                               & vbCrLf & "sum(" & Nome_tabella & ".Revision4)) aS Revision," _
                               & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised4) aS BudgetApproved  "

            Case 5
                sql = sql & vbCrLf _
                              & "sum(" & Nome_tabella & ".BudgetProposal) As FirstBudgetApproved" _
                               & vbCrLf _
                               & "," & vbCrLf & "(sum(" & Nome_tabella & ".Revision1)  +" _
                               & vbCrLf & "sum(" & Nome_tabella & ".Revision2)  +" _
                               & vbCrLf & "sum(" & Nome_tabella & ".Revision3)  +" _
                               & vbCrLf & "sum(" & Nome_tabella & ".Revision4)  +" _
                              & vbCrLf & "sum(" & Nome_tabella & ".Revision5)) aS Revision," _
                               & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised5) aS BudgetApproved  "
            ' Any value outside 1 to 5 (including 0) means no revision: Revision is the constant 0
            ' and BudgetApproved equals the original proposal.
            Case Else
                sql = sql & vbCrLf _
                              & "sum(" & Nome_tabella & ".Budgetproposal) As FirstBudgetApproved" _
                               & vbCrLf _
                                 & ", 0 As Revision," _
                                & vbCrLf & " sum(" & Nome_tabella & ".Budgetproposal) As BudgetApproved  "
        End Select

        ' The comma closes the revision columns so the fixed expense sums can follow.
        sql = sql & vbCrLf & " ," _
        & vbCrLf

        ' The expense columns map alternately onto Budget1 to Budget12: Budget(2k-1) sums
        ' expenses_1_k and Budget(2k) sums expenses_2_k, for k = 1 to 6.
        sql = sql & vbCrLf _
                & " sum(expenses_1_1 "

        sql = sql & vbCrLf & " ) As Budget1,"
        sql = sql & vbCrLf
        sql = sql & vbCrLf & "sum(expenses_2_1 "
        sql = sql & vbCrLf & " ) As Budget2,"
        sql = sql & vbCrLf
        sql = sql & vbCrLf & "sum(expenses_1_2 "
        sql = sql & vbCrLf & " ) As Budget3,"
        sql = sql & vbCrLf
        sql = sql & vbCrLf & "sum(expenses_2_2 "
        sql = sql & vbCrLf & " ) As Budget4,"
        sql = sql & vbCrLf
        sql = sql & vbCrLf & "sum(expenses_1_3 "
        sql = sql & vbCrLf & " ) As Budget5,"
        sql = sql & vbCrLf
        sql = sql & vbCrLf & "sum(expenses_2_3 "
        sql = sql & vbCrLf & " ) As Budget6,"
        sql = sql & vbCrLf
        sql = sql & vbCrLf & "sum(expenses_1_4 "
        sql = sql & vbCrLf & " ) As Budget7,"
        sql = sql & vbCrLf
        sql = sql & vbCrLf & "sum(expenses_2_4 "
        sql = sql & vbCrLf & " ) As Budget8,"
        sql = sql & vbCrLf
        sql = sql & vbCrLf & "sum(expenses_1_5 "
        sql = sql & vbCrLf & " ) As Budget9,"
        sql = sql & vbCrLf
        sql = sql & vbCrLf & "sum(expenses_2_5 "
        sql = sql & vbCrLf & " ) As Budget10 ,"
        sql = sql & vbCrLf
        sql = sql & vbCrLf & "sum(expenses_1_6"
        sql = sql & vbCrLf & " ) As Budget11," _
         & vbCrLf & vbCrLf & " sum(expenses_2_6) As Budget12," _
        & vbCrLf
        ' Each pass adds two columns for interim period i+1: the ledger total as
        ' BudgetRealizzato(i+1) and the period's end date as dataPerido(i+1). With N_Interim = 0
        ' no period columns are produced.
        For i = 0 To N_Interim - 1


            ' The same correlated subquery is written twice, once inside the IS NULL test and once
            ' as the ELSE value. Because of this, a period with no matching ledger rows yields 0
            ' instead of NULL.
            sql = sql & vbCrLf & " CASE WHEN "
            sql = sql & vbCrLf & "("
            sql = sql & vbCrLf & " SELECT  cast(Sum(eurodepositi-EuroPrelievi)  AS decimal(18, 2)) "
            sql = sql & vbCrLf & " FROM PartitaDoppiaValuta "
            sql = sql & vbCrLf & " where PartitaDoppiaValuta.IDConto = " _
              & Nome_tabella & ".IDConto "
            sql = sql & vbCrLf & " and "

            ' BETWEEN includes both ends, so each period after the first starts the day after the
            ' previous end date. DateSerial rolls day overflow into the next month. For example,
            ' {1 Jan, 31 Mar, 30 Jun} gives 1 Jan–31 Mar, then 1 Apr–30 Jun.
            DataInizio = DateSerial(Year(DateArray(i)), Month(DateArray(i)), Day(DateArray(i)) + 1)

            ' The first period starts on DateArray(0) itself, because no earlier period already
            ' covers that day.
            If i = 0 Then
                DataInizio = DateSerial(Year(DateArray(i)), Month(DateArray(i)), Day(DateArray(i)))
            End If

            ' DataRep chooses which ledger date the periods filter on: datatransazione when it is
            ' False, DataReport otherwise.
            If DataRep = False Then
                sql = sql & vbCrLf & " datatransazione between " _
                & StringaData(DataInizio)
            Else
                sql = sql & vbCrLf & " DataReport between " _
                & StringaData(DataInizio)
            End If


            sql = sql & vbCrLf & " and " _
             & StringaData(DateArray(i + 1))

            ' A ledger row is left out when any row with the same NumeroTransazione and idsede
            ' posts to one of the three accounts returned by Id_contoApertura, Id_contoChiusuraE
            ' or Id_contoChiusuraP. The whole transaction is dropped, not only that leg.
            sql = sql & vbCrLf & " and (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  * FROM  PartitaDoppiaValuta AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = PartitaDoppiaValuta.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = PartitaDoppiaValuta.idsede"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & " )))  "
            sql = sql & vbCrLf & " )"
            sql = sql & vbCrLf & " IS NULL THEN 0 ELSE"

            ' This ELSE value must match the condition above line for line. Otherwise the zero
            ' test and the returned amount would cover different rows.
            sql = sql & vbCrLf & "("
            sql = sql & vbCrLf & " SELECT  cast(Sum(eurodepositi-EuroPrelievi)  AS decimal(18, 2)) "
            sql = sql & vbCrLf & " FROM PartitaDoppiaValuta "
            sql = sql & vbCrLf & " where PartitaDoppiaValuta.IDConto = " _
              & Nome_tabella & ".IDConto "
            sql = sql & vbCrLf & " and "

            DataInizio = DateSerial(Year(DateArray(i)), Month(DateArray(i)), Day(DateArray(i)) + 1)

            If i = 0 Then
                DataInizio = DateSerial(Year(DateArray(i)), Month(DateArray(i)), Day(DateArray(i)))
            End If

            If DataRep = False Then
                sql = sql & vbCrLf & " datatransazione between " _
                & StringaData(DataInizio)
            Else
                sql = sql & vbCrLf & " DataReport between " _
                & StringaData(DataInizio)
            End If
            sql = sql & vbCrLf & " and " _
             & StringaData(DateArray(i + 1))

            sql = sql & vbCrLf & " and (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  * FROM  PartitaDoppiaValuta AS B "
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " B.NumeroTransazione = PartitaDoppiaValuta.NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = PartitaDoppiaValuta.idsede"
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
            ' The numbered name BudgetRealizzato(i+1) is the name that the loops building AAARep
            ' refer to later.
            sql = sql & vbCrLf & " BudgetRealizzato" & i + 1 & ", "

            ' This comma is followed by the overall total column built below, so the select list
            ' stays valid for any N_Interim.
            sql = sql & StringaData(DateArray(i + 1)) & " as dataPerido" & i + 1 & ","

        Next

        ' The overall actual amount covers DateArray(0) through DateArray(N_Interim), which is the
        ' union of all the periods above. It uses the same date column and the same exclusion of
        ' opening and closing transactions.
        sql = sql & vbCrLf & " CASE WHEN " _
  & vbCrLf & vbCrLf & "(" _
  & vbCrLf & vbCrLf & " SELECT  cast(Sum(eurodepositi-EuroPrelievi)  AS decimal(18, 2))" _
  & vbCrLf & vbCrLf & " FROM PartitadoppiaValuta " _
  & vbCrLf & vbCrLf & " where PartitadoppiaValuta.IDConto = " _
  & Nome_tabella & ".IDConto " _
  & vbCrLf & vbCrLf & " and " _
  & vbCrLf

        ' The whole range starts on DateArray(0) with no added day, the same as the first period.
        DataInizio = DateSerial(Year(DateArray(0)), Month(DateArray(0)), Day(DateArray(0)))

        If DataRep = False Then
            sql = sql & vbCrLf & " datatransazione between " _
            & StringaData(DataInizio)
        Else
            sql = sql & vbCrLf & " DataReport between " _
          & StringaData(DataInizio)
        End If

        ' The range ends at the last period date, DateArray(N_Interim), and not at the DataFine
        ' value shown as datafine.
        sql = sql & vbCrLf & " and " _
      & StringaData(DateArray(N_Interim))

        sql = sql & vbCrLf

        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  * FROM  PartitadoppiaValuta AS B "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione = PartitadoppiaValuta.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = PartitadoppiaValuta.idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf
        sql = sql & vbCrLf & " )))  "
        sql = sql & vbCrLf
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf
        sql = sql & vbCrLf & " IS NULL THEN 0 ELSE"
        sql = sql & vbCrLf
        sql = sql & vbCrLf & "("
        sql = sql & vbCrLf
        sql = sql & vbCrLf & " SELECT  cast(Sum(eurodepositi-EuroPrelievi)  AS decimal(18, 2))"
        sql = sql & vbCrLf
        sql = sql & vbCrLf & " FROM PartitadoppiaValuta "
        sql = sql & vbCrLf
        sql = sql & vbCrLf & " where PartitadoppiaValuta.IDConto = " _
        & Nome_tabella & ".IDConto "
        sql = sql & vbCrLf
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf


        DataInizio = DateSerial(Year(DateArray(0)), Month(DateArray(0)), Day(DateArray(0)))

        If DataRep = False Then
            sql = sql & vbCrLf & " datatransazione between " _
            & StringaData(DataInizio)
        Else
            sql = sql & vbCrLf & " DataReport between " _
           & StringaData(DataInizio)
        End If

        sql = sql & vbCrLf & " and " _
        & StringaData(DateArray(N_Interim))

        sql = sql & vbCrLf
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  * FROM  PartitadoppiaValuta AS B "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf
        sql = sql & vbCrLf & " B.NumeroTransazione = PartitadoppiaValuta.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = PartitadoppiaValuta.idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf
        sql = sql & vbCrLf & " )))  "
        sql = sql & vbCrLf
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " END "
        sql = sql & vbCrLf & " AS "
        sql = sql & vbCrLf & " BudgetRealizzato"
        sql = sql & vbCrLf
        ' Left joins keep budget rows whose account has no match in conti or tipi_di_conto; those
        ' rows get NULL categories.
        sql = sql & vbCrLf & " FROM " & Nome_tabella & "  "
        sql = sql & vbCrLf & " left JOIN conti ON "
        sql = sql & Nome_tabella & ".idconto = conti.idconto"
        sql = sql & vbCrLf & " left JOIN tipi_di_conto ON "
        sql = sql & vbCrLf & " conti.IDTipoConto = tipi_di_conto.IDTipoConto"
        ' IDConto is in the GROUP BY, so the correlated subqueries can refer to
        ' Nome_tabella.IDConto for each group.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " tipi_di_conto.Category," & vbCrLf
        sql = sql & vbCrLf & " conti.category," & vbCrLf
        sql = sql & vbCrLf & " conti.idtipoconto,"
        sql = sql & vbCrLf & Nome_tabella & ".idconto,"
        sql = sql & vbCrLf & Nome_tabella & ".ContoReport,"
        sql = sql & vbCrLf & Nome_tabella & ".NomeConto,"
        sql = sql & vbCrLf & Nome_tabella & ".PContribution,"
        sql = sql & vbCrLf & Nome_tabella & ".O_Contribution  "
        ' From here on, an error shows its message and execution goes on with the next statement
        ' instead of being ignored silently.
        On Error GoTo L0
        ' PreparaStampaBudgetTmp must exist before AAARep is created, because AAARep selects from
        ' it by name.
        cn.Execute(sql)

        ' AAARep regroups the first view without idconto. Accounts that share the same project,
        ' dates, item, category, report label, name and contribution fields are merged into one
        ' row, with their amounts added.
        sql = " CREATE VIEW [AAARep] AS ("
        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & " IDprogetto,"
        sql = sql & vbCrLf & " DataInizio,"
        sql = sql & vbCrLf & " datafine,"
        sql = sql & vbCrLf & " BudgetItem,"
        sql = sql & vbCrLf & " category,"
        sql = sql & vbCrLf & " ContoReport,"
        sql = sql & vbCrLf & " idtipoconto,"
        sql = sql & vbCrLf & " NomeConto,"
        sql = sql & vbCrLf & " PContribution,"
        sql = sql & vbCrLf & " O_Contribution,"
        ' Each sum is cast to decimal(18,2), so every amount column in the report has two decimal
        ' places.
        sql = sql & vbCrLf & " cast(SUM(BudgetApproved)  AS decimal(18, 2)) AS BudgetApproved,"
        sql = sql & vbCrLf & " cast(SUM(FirstBudgetApproved)  AS decimal(18, 2)) AS FirstBudgetApproved,"
        sql = sql & vbCrLf & " cast(SUM(revision)  AS decimal(18, 2)) AS revision,"

        ' The fixed 1 to 12 here must match Budget1 to Budget12 produced by the first view.
        For i = 1 To 12
            sql = sql & vbCrLf & " cast(SUM(Budget" & i & ")  AS decimal(18, 2)) AS Budget" & i & ","
        Next
        ' This uses the same N_Interim as the first view, so every BudgetRealizzato and dataPerido
        ' name requested here exists there.
        For i = 0 To N_Interim - 1
            sql = sql & vbCrLf & " cast(SUM(BudgetRealizzato" & i + 1 & ")  AS decimal(18, 2)) AS BudgetRealizzato" & i + 1 & ","
            sql = sql & vbCrLf & " dataPerido" & i + 1 & ","

        Next

        sql = sql & vbCrLf & " cast(SUM(BudgetRealizzato)  AS decimal(18, 2)) AS BudgetRealizzato"
        sql = sql & vbCrLf & " From PreparaStampaBudgetTmp"
        ' The period dates are not summed, so they must appear in the GROUP BY. Since they are
        ' constants, they do not split any groups.
        sql = sql & vbCrLf & " GROUP BY "

        sql = sql & vbCrLf & " IDprogetto," & vbCrLf
        sql = sql & vbCrLf & " DataInizio," & vbCrLf
        sql = sql & vbCrLf & " datafine," & vbCrLf
        sql = sql & vbCrLf & " BudgetItem," & vbCrLf
        sql = sql & vbCrLf & " category," & vbCrLf
        sql = sql & vbCrLf & " ContoReport," & vbCrLf
        sql = sql & vbCrLf & " idtipoconto," & vbCrLf
        sql = sql & vbCrLf & " NomeConto," & vbCrLf
        sql = sql & vbCrLf & " PContribution," & vbCrLf

        ' The list adds one dataPerido column per period, matching the select list above.
        For i = 0 To N_Interim - 1
            sql = sql & vbCrLf & " dataPerido" & i + 1 & ","
        Next

        sql = sql & vbCrLf & " O_Contribution )"


        sql = sql & vbCrLf & " "

        cn.Execute(sql)


        ' Exit Sub stops the normal path before it reaches the error handler.
        Exit Sub
' The handler shows the error text and then resumes at the statement after the one that failed. A
' failure in the first CREATE therefore still lets the second run.
L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Module
