' Rebuilds the SQL Server view PreparaStampaSommaLoco, which gives one row per account with budget
' totals taken from a caller-named budget table and the net ledger movement of the project in
' Id_Progetto over a date range. The one sub first reads the state of the project's site, because
' that value decides whether contact-based rows join the cash condition. It then drops the old
' view and builds the CREATE VIEW text in stages: period columns, a BudgetApproved sum whose width
' follows N_Interim, revision sums chosen by N_revisione, and the net amount. It relies on shared
' state it does not declare: cn, rrcd0, TblInput, sql, Id_Progetto and C_Stato. Helper functions
' supply the date literals, the cash condition and the excluded account ids.
Imports ADODB
Partial Module StampaRicevutaValuta
    Public Sub StampaValutaSommaSpesoLoco(ByRef Nome_tabella As String, ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date, ByRef DataFine As Date, ByRef DataInizio As Date)
        ' Runs before any SQL is built; its arguments are identifiers not declared in this sub.
        Call IdgruppoLeggiCash(IdCassa, IdBanca, idTransf, idTransf1, IdTerzi, IdTerzi1, IdDonor)
        TblInput = "select progetti.idsede, idstato from progetti"
        TblInput = TblInput & " inner join elencosedi on progetti.idsede = elencosedi.idsede"
        TblInput = TblInput & " where id =" & Id_Progetto
        ' No error handler is active yet, so a failure here, including reading IdStato when no
        ' project row matches and the recordset is at EOF, goes back to the caller before the old
        ' view is touched.
        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' C_Stato is kept for the WHERE clause below, where a value above 1 adds the contact-based
        ' alternative to the cash condition.
        C_Stato = rrcd0("IdStato").Value
        rrcd0.Close()
        ' From here until the CREATE every error is ignored. A missing view on the drop is
        ' expected, while a failing CREATE shows its message.
        On Error Resume Next
        ' The view name is fixed, so each call replaces the view left by the previous call,
        ' whatever parameters that call used.
        sql = "drop view PreparaStampaSommaLoco"
        cn.Execute(sql)
        ' The sub only defines the view; it returns no rows itself, and anything reading
        ' PreparaStampaSommaLoco sees the parameters of the last successful call.
        sql = " CREATE VIEW [PreparaStampaSommaLoco] AS "
        sql = sql & vbCrLf & " SELECT TOP 100 PERCENT "
        sql = sql & vbCrLf & " PartitadoppiaValuta.IDConto, "

        ' The period bounds become constant columns, so every row of the view carries the same
        ' DataInizio and datafine text produced by StringaData.
        sql = sql & StringaData(DataInizio) & " as DataInizio, "


        sql = sql & StringaData(DataFine) & " as datafine, "


        ' The parameter is ByRef, so this default is also written back to the caller's variable.
        If IsNt(N_Interim) Then N_Interim = 1
        ' Each step adds the next budget column in the order expenses_1_1, expenses_2_1,
        ' expenses_1_2, expenses_2_2 and so on, and N_Interim = k sums the first k of them. For
        ' example, 3 gives expenses_1_1 + expenses_2_1 + expenses_1_2. Every branch ends with a
        ' comma, so the revision block can follow directly.
        Select Case N_Interim
            Case Is = 1
                sql = sql & vbCrLf & " sum(" & Nome_tabella & ".expenses_1_1) aS BudgetApproved,  "
            Case Is = 2
                sql = sql & vbCrLf & " sum(" & Nome_tabella & ".expenses_1_1"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_1"
                sql = sql & vbCrLf & ") aS BudgetApproved,  "
            Case Is = 3
                sql = sql & vbCrLf & " sum(" & Nome_tabella & ".expenses_1_1"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_1"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_2"
                sql = sql & vbCrLf & ") aS BudgetApproved , "
            Case Is = 4
                sql = sql & vbCrLf & " sum(" & Nome_tabella & ".expenses_1_1"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_1"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_2"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_2"
                sql = sql & vbCrLf & ") aS BudgetApproved,  "
            Case Is = 5
                sql = sql & vbCrLf & " sum(" & Nome_tabella & ".expenses_1_1"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_1"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_2"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_2"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_3"
                sql = sql & vbCrLf & ") aS BudgetApproved,  "
            Case Is = 6
                sql = sql & vbCrLf & " sum(" & Nome_tabella & ".expenses_1_1"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_1"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_2"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_2"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_3"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_3"
                sql = sql & vbCrLf & ") aS BudgetApproved,  "
            Case Is = 7
                sql = sql & vbCrLf & " sum(" & Nome_tabella & ".expenses_1_1"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_1"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_2"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_2"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_3"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_3"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_4"
                sql = sql & vbCrLf & ") aS BudgetApproved,  "
            Case Is = 8
                sql = sql & vbCrLf & " sum(" & Nome_tabella & ".expenses_1_1"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_1"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_2"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_2"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_3"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_3"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_1_4"
                sql = sql & vbCrLf & " + " & Nome_tabella & ". expenses_2_4"
                sql = sql & vbCrLf & ") aS BudgetApproved,  "
            Case Is = 9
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
            Case Is = 10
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
            Case Is = 11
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
            Case Is = 12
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
            ' Zero, negative values and anything above 12 all fall here and use all twelve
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
        ' As with N_Interim, the default is written back to the caller's variable through ByRef.
        If IsNt(N_revisione) Then N_revisione = 0
        ' For n from 1 to 5, Revision is the sum of Revision1 through Revisionn and BudgetRevised
        ' uses only BudgetRevisedn. For example, 3 gives Revision1 + Revision2 + Revision3 and
        ' BudgetRevised3. FirstBudgetRevised always comes from BudgetProposal.
        Select Case N_revisione
            Case Is = 1
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetProposal) As FirstBudgetRevised"
                sql = sql & vbCrLf & ", sum(" & Nome_tabella & ".Revision1) As Revision,"
                sql = sql & vbCrLf & " sum(" & Nome_tabella & ".BudgetRevised1) aS BudgetRevised  "
            Case Is = 2
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetProposal) As FirstBudgetRevised"
                sql = sql & vbCrLf & ", (sum(" & Nome_tabella & ".Revision1)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision2)) As Revision,"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised2) As BudgetRevised  "
            Case Is = 3
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetProposal) As FirstBudgetRevised"
                sql = sql & vbCrLf & ", (sum(" & Nome_tabella & ".Revision1)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision2)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision3)) As Revision,"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised3) aS BudgetRevised  "
            Case Is = 4
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetProposal) As FirstBudgetRevised"
                sql = sql & vbCrLf & ", (sum(" & Nome_tabella & ".Revision1)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision2)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision3)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision4)) As Revision,"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised4) As BudgetRevised  "
            Case Is = 5
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetProposal) As FirstBudgetRevised"
                sql = sql & vbCrLf & ", (sum(" & Nome_tabella & ".Revision1)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision2)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision3)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision4)  +"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".Revision5)) As Revision,"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised5) As BudgetRevised  "
            ' Zero, negatives and values above 5 produce constant zero Revision and BudgetRevised
            ' columns, so the view keeps the same column set in every case.
            Case Else
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetProposal) As FirstBudgetRevised"
                sql = sql & vbCrLf & ", 0 As Revision,"
                sql = sql & vbCrLf & "0 As BudgetRevised  "

        End Select
        ' The revision branches end without a trailing comma, unlike the interim branches, so the
        ' separator before the amount column is added here.
        sql = sql & vbCrLf & ", "
        ' This is the net movement per account, rounded to two decimals. For example, EuroDepositi
        ' 100 and europrelievi 30 on one row add 70 to the account's total.
        sql = sql & vbCrLf & " cast(sum(PartitadoppiaValuta.EuroDepositi-"
        sql = sql & vbCrLf & " PartitadoppiaValuta.europrelievi)  AS decimal(18, 2)) as eurodepositi    "
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " PartitadoppiaValuta"
        ' The inner join keeps only accounts that also appear in the budget table. The table name
        ' is inserted as bare SQL text, so it must be a valid identifier there.
        sql = sql & vbCrLf & " INNER JOIN " & Nome_tabella
        sql = sql & vbCrLf & " on " & Nome_tabella & ".idconto = PartitadoppiaValuta.idconto"
        ' The self-join pairs each ledger row with every row of the same transaction and site,
        ' including itself. The contact and group filters then test that counterpart row, and a
        ' ledger row contributes to the sums once for each counterpart that passes them.
        sql = sql & vbCrLf & " INNER JOIN PartitadoppiaValuta "
        sql = sql & vbCrLf & " PartitadoppiaValuta_1 ON PartitadoppiaValuta.NumeroTransazione = PartitadoppiaValuta_1.NumeroTransazione "
        sql = sql & vbCrLf & " AND PartitadoppiaValuta.IdSede = PartitadoppiaValuta_1.IdSede "
        ' The left join keeps counterparts that have no contact, with null contact columns. The
        ' inner join to gruppicoge drops counterparts whose idgruppo has no match there.
        sql = sql & vbCrLf & " LEFT OUTER JOIN contatti ON "
        sql = sql & vbCrLf & " PartitadoppiaValuta_1.idcontatto = contatti.idcontatto "
        sql = sql & vbCrLf & " INNER JOIN gruppicoge ON gruppicoge.IDGruppo= PartitadoppiaValuta_1.idgruppo"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " (PartitadoppiaValuta.DataReport"
        sql = sql & vbCrLf & " Between "
        ' The dates are written as year-month-day without zero padding, for example month 3 as
        ' "3". Style 102 converts them to midnight, and BETWEEN includes both bounds.
        sql = sql & vbCrLf & " CONVERT(DATETIME, '" & Year(DataInizio) & "-" & Month(DataInizio) & "-" & Day(DataInizio) & "', 102)"
        sql = sql & vbCrLf & " And"
        sql = sql & vbCrLf & " CONVERT(DATETIME, '" & Year(DataFine) & "-" & Month(DataFine) & "-" & Day(DataFine) & "', 102)"
        sql = sql & vbCrLf & " And("
        ' The condition text from StringaFinCashLoco forms the first alternative, grouped in its
        ' own parentheses so the optional OR below cannot bind to part of it.
        sql = sql & vbCrLf & " ((" & StringaFinCashLoco()
        sql = sql & vbCrLf & ")"
        ' The alternative needs the counterpart's contact id to be above 0, so counterparts with
        ' no contact never match it. A null contatti.IdStato fails it too.
        If C_Stato > 1 Then
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " (PartitadoppiaValuta_1.idcontatto >0 "
            sql = sql & vbCrLf & " And"
            sql = sql & vbCrLf & " contatti.IdStato > 1"
            sql = sql & vbCrLf & ")"
        End If
        ' The project filter applies only to the primary ledger row, not to the counterpart. The
        ' closing brackets that follow end the date and condition groups opened above.
        sql = sql & vbCrLf & ") AND ("
        sql = sql & vbCrLf & " PartitadoppiaValuta.IdProgetto=" & Id_Progetto
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " ))"
        ' Any transaction that has a row at the same site on one of the three accounts returned by
        ' Id_contoApertura, Id_contoChiusuraE and Id_contoChiusuraP is left out entirely, not just
        ' that row.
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
        ' Grouping by account alone matches the only non-aggregated column, apart from the two
        ' constant date columns.
        sql = sql & vbCrLf & " group by  "
        sql = sql & vbCrLf & "PartitadoppiaValuta.IDConto "

        On Error GoTo L0
        cn.Execute(sql)
        ' Exit Sub stops a successful run before it reaches the handler label.
        Exit Sub
L0:
        MsgBox(Err.Description)
    End Sub
End Module
