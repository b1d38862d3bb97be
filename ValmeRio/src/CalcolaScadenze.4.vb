' Builds SQL Server views over the double-entry table partitadoppia joined to contatti, assembling
' each statement as text in sql and running it through EseguiSqlComm. ElaboraFornitoriNonZero and
' CaricaFornitoriZero both drop and recreate the same view, MastriFornitoriAcces. The first fills
' it with detailed rows plus an optional carry-forward row, and the second with per-contact
' totals, so whichever runs last decides what the view contains. ControllaScadenziari rebuilds two
' further views that set each contact's ledger balance beside the summed due and paid amounts from
' the client and supplier schedule tables. Every routine drops a view before creating it and lets
' errors pass, so a missing view or a rejected statement does not stop the next step.
Partial Module CalcolaScadenze

    Public Sub ElaboraFornitoriNonZero(ByRef DataBilancio As Date, ByRef Datainizio As Date, ByRef DataFine As Date, ByRef MastroInizio As String, ByRef MastroFine As String)
        ' Errors are ignored, so the DROP makes no difference whether the view exists or not, for
        ' example on first run. It also means a CREATE the server rejects leaves the view absent
        ' without any error reaching the caller.
        On Error Resume Next
        'cancello la vista
        sql = "drop view MastriFornitoriAcces"
        ' SQL Server requires CREATE VIEW to be the only statement in its batch, which is why the
        ' DROP is sent on its own first.
        EseguiSqlComm(sql)
        'ricreo la vista di accapo
        sql = " CREATE VIEW [MastriFornitoriAcces] AS "
        ' DateSerial turns day minus one into the previous calendar day, rolling back across month
        ' and year; for a period starting on the first of a month it gives the last day of the
        ' previous month, the last day counted in the carry-forward.
        Dim DataVal As Date = DateSerial(Year(Datainizio), Month(Datainizio), Day(Datainizio) - 1)

        ' The carry-forward row is built only when the balance date lies before the period start;
        ' otherwise the view holds just the in-period rows.
        If DataBilancio < Datainizio Then
            sql = sql & vbCrLf & " SELECT "
            sql = sql & vbCrLf & " contatti.IdTipoAnagrafica,"
            sql = sql & vbCrLf & " contatti.NomeSocietà,"
            sql = sql & StringaData(Datainizio) & " As DataInizio,"
            sql = sql & StringaData(DataFine) & " As Datafine,"
            sql = sql & vbCrLf & " partitadoppia.IDContatto, "
            sql = sql & vbCrLf & " partitadoppia.IdValuta,"
            ' The carry-forward row is stamped with the period start date and sums movements from
            ' DataBilancio to the day before the start, so the two date ranges meet without
            ' overlapping; grouping gives one such row per contact and currency.
            sql = sql & StringaData(Datainizio) & " AS DataTransazione,"
            sql = sql & vbCrLf & " 'Riporto dal periodo precedente' as Description,"
            sql = sql & vbCrLf & " Sum(partitadoppia.ImportoDepositi) AS [Sum Of ImportoDepositi],"
            sql = sql & vbCrLf & " Sum(partitadoppia.ImportoPrelievi) AS [Sum Of ImportoPrelievi],"
            sql = sql & vbCrLf & " Sum(partitadoppia.EuroDepositi) AS [Sum Of EuroDepositi],"
            sql = sql & vbCrLf & " Sum(partitadoppia.EuroPrelievi) AS [Sum Of EuroPrelievi],"
            ' A transaction number of 0 marks the synthetic carry-forward row.
            sql = sql & vbCrLf & " 0 as numerotransazione, 0 as saldo"
            sql = sql & vbCrLf & " From partitadoppia inner join contatti on contatti.idcontatto = partitadoppia.idcontatto"
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " ( "
            sql = sql & vbCrLf & " partitadoppia.DataTransazione between "
            sql = sql & StringaData(DataBilancio)
            sql = sql & vbCrLf & " And "
            sql = sql & StringaData(DataVal)
            sql = sql & vbCrLf & " ) "
            ' The name range is added only when IsNothing.IsNt returns False for both bounds; with
            ' just one bound given, no name filter is applied. Single quotes are doubled so a name
            ' containing an apostrophe stays inside the SQL literal.
            If Not IsNothing.IsNt(MastroInizio) And Not IsNothing.IsNt(MastroFine) Then
                sql = sql & vbCrLf & " And "
                sql = sql & vbCrLf & " contatti.NomeSocietà between '"
                sql = sql + Replace(MastroInizio, "'", "''") & "' And '"
                sql = sql + Replace(MastroFine, "'", "''") & "' "
            End If
            sql = sql & vbCrLf & " GROUP BY "
            sql = sql & vbCrLf & " contatti.IdTipoAnagrafica,"
            sql = sql & vbCrLf & " contatti.NomeSocietà,"
            sql = sql & vbCrLf & " partitadoppia.IDContatto,"
            sql = sql & vbCrLf & " partitadoppia.IdValuta"

            ' UNION requires both SELECTs to line up column by column, and the first branch's
            ' aliases become the view's column names.
            sql = sql & vbCrLf & " UNION "
        End If
        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & " contatti.IdTipoAnagrafica,"
        sql = sql & vbCrLf & " contatti.NomeSocietà,"
        sql = sql & StringaData(Datainizio) & " As DataInizio,"
        sql = sql & StringaData(DataFine) & " As DataFine,"
        sql = sql & vbCrLf & " partitadoppia.IDContatto, "
        sql = sql & vbCrLf & " partitadoppia.IdValuta,"
        sql = sql & vbCrLf & " DataTransazione,"
        sql = sql & vbCrLf & " Description,"
        sql = sql & vbCrLf & " partitadoppia.ImportoDepositi,"
        sql = sql & vbCrLf & " partitadoppia.ImportoPrelievi,"
        sql = sql & vbCrLf & " partitadoppia.EuroDepositi,"
        sql = sql & vbCrLf & " partitadoppia.EuroPrelievi,"
        sql = sql & vbCrLf & " partitadoppia.numerotransazione, 0 as saldo "
        sql = sql & vbCrLf & " "
        sql = sql & vbCrLf & " From partitadoppia inner join contatti on contatti.idcontatto = partitadoppia.idcontatto"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " ( "
        sql = sql & vbCrLf & " partitadoppia.DataTransazione between "
        sql = sql & StringaData(Datainizio)
        sql = sql & vbCrLf & " And "
        sql = sql & StringaData(DataFine)
        sql = sql & vbCrLf & " ) "
        If Not IsNothing.IsNt(MastroInizio) And Not IsNothing.IsNt(MastroFine) Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " contatti.NomeSocietà between '"
            sql = sql + Replace(MastroInizio, "'", "''") & "' And '"
            sql = sql + Replace(MastroFine, "'", "''") & "' "
        End If

        ' This correlated subquery keeps a detail row only if its contact's euro deposits minus
        ' withdrawals over the period is non-zero, summed across all of that contact's currencies.
        ' A contact with 100 deposited and 100 withdrawn is dropped. The subquery belongs to the
        ' in-period branch only, so the carry-forward row survives even when that net is zero.
        sql = sql & vbCrLf & " and  ( SELECT "
        sql = sql & vbCrLf & vbTab & "cast(Sum(b.EuroDepositi-b.EuroPrelievi)  AS decimal(18, 2))"
        sql = sql & vbCrLf & " From partitadoppia as B "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " B.DataTransazione between "
        sql = sql & StringaData(Datainizio)
        sql = sql & vbCrLf & " and "
        sql = sql & StringaData(DataFine)
        sql = sql & vbCrLf & " And "
        sql = sql & vbCrLf & " B.IDContatto = partitadoppia.IDContatto) <>0"

        EseguiSqlComm(sql)
    End Sub

    Public Sub CaricaFornitoriZero(ByRef DataBilancio As Date, ByRef Datainizio As Date, ByRef DataFine As Date, ByRef MastroInizio As String, ByRef MastroFine As String)
        On Error Resume Next
        'cancello la vista
        sql = "drop view MastriFornitoriAcces"
        EseguiSqlComm(sql)
        'ricreo la vista di accapo
        sql = " CREATE VIEW [MastriFornitoriAcces] AS "

        Dim DataVal As Date = DateSerial(Year(DataFine), Month(DataFine), Day(DataFine) + 1)

        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & " contatti.IdTipoAnagrafica,"
        sql = sql & vbCrLf & " contatti.NomeSocietà,"
        sql = sql & StringaData(Datainizio) & " As DataInizio,"
        sql = sql & StringaData(DataFine) & " As Datafine,"
        sql = sql & vbCrLf & " partitadoppia.IDContatto, "
        ' Both amount columns hold net deposits minus withdrawals, despite their Prelievi names,
        ' cast to two decimals; deposits of 100 and withdrawals of 40 give 60.00.
        sql = sql & vbCrLf & " cast(Sum(partitadoppia.ImportoDepositi-partitadoppia.ImportoPrelievi)  AS decimal(18, 2)) As ImportoPrelievi,"
        sql = sql & vbCrLf & " cast(Sum(partitadoppia.EuroDepositi-partitadoppia.EuroPrelievi)  AS decimal(18, 2)) As EuroPrelievi"
        sql = sql & vbCrLf & " From partitadoppia inner join contatti on contatti.idcontatto = partitadoppia.idcontatto"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " partitadoppia.DataTransazione between "
        sql = sql & StringaData(Datainizio)
        sql = sql & vbCrLf & " and "
        sql = sql & StringaData(DataFine)
        If Not IsNothing.IsNt(MastroInizio) And Not IsNothing.IsNt(MastroFine) Then
            sql = sql & vbCrLf & " And "
            sql = sql & vbCrLf & " contatti.NomeSocietà between '"
            sql = sql + Replace(MastroInizio, "'", "''") & "' And '"
            sql = sql + Replace(MastroFine, "'", "''") & "' "
        End If
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " contatti.IdTipoAnagrafica,"
        sql = sql & vbCrLf & " contatti.NomeSocietà,"
        sql = sql & vbCrLf & " partitadoppia.IDContatto"
        ' HAVING filters after grouping, so only contacts whose euro net is non-zero appear; their
        ' local-currency net may be anything, including zero.
        sql = sql & vbCrLf & " having "
        sql = sql & vbCrLf & " Sum(partitadoppia.EuroDepositi-partitadoppia.EuroPrelievi) <>0 "
        EseguiSqlComm(sql)
    End Sub

    Public Sub ControllaScadenziari()
        On Error Resume Next
        '*******************************************************************************
        'estratti conti clienti
        '*******************************************************************************
        On Error GoTo L0
        EseguiSqlComm("drop view EstrazioneEstrattiContiClienti")
        ' SQL Server stores these two settings with a view when it is created, so they are set
        ' before the CREATE.
        EseguiSqlComm("SET QUOTED_IDENTIFIER ON")
        EseguiSqlComm("SET ANSI_NULLS ON")
        sql = "Create view EstrazioneEstrattiContiClienti"
        sql = sql & vbCrLf & " AS"
        sql = sql & vbCrLf & " SELECT    " & vbTab & "TOP 100 PERCENT "
        sql = sql & vbCrLf & " PartitaDoppia.idcontatto, "
        ' Client balance is deposits minus withdrawals, the opposite sign to the supplier view
        ' below.
        sql = sql & vbCrLf & " cast(sum(eurodepositi-europrelievi) AS decimal(18, 2)) as Contabilità, "
        ' SUM over no rows yields NULL, so each CASE maps a contact with no ClientiIncassi rows to
        ' 0; a contact with rows of 50 and 30 gets 80.00. ClientiIncassi is matched to the contact
        ' through its IdFornitore column.
        sql = sql & vbCrLf & " CASE WHEN"
        sql = sql & vbCrLf & " (SELECT     SUM(ClientiIncassi.ImportoPagamento) AS Scadenze"
        sql = sql & vbCrLf & " From ClientiIncassi "
        sql = sql & vbCrLf & " WHERE     (ClientiIncassi.IdFornitore = partitadoppia.idcontatto )"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " IS NULL THEN 0 ELSE "
        sql = sql & vbCrLf & " cast("
        sql = sql & vbCrLf & " (SELECT     SUM(ClientiIncassi.ImportoPagamento) AS Scadenze"
        sql = sql & vbCrLf & " From ClientiIncassi "
        sql = sql & vbCrLf & " WHERE     (ClientiIncassi.IdFornitore = partitadoppia.idcontatto )"
        sql = sql & vbCrLf & " )  AS decimal(18, 2)) "
        sql = sql & vbCrLf & " end AS Scadenziario  "
        sql = sql & vbCrLf & ", "
        sql = sql & vbCrLf & " CASE WHEN"
        sql = sql & vbCrLf & " (SELECT     SUM(ClientiIncassi.ImportoPagato) AS Scadenze"
        sql = sql & vbCrLf & " From ClientiIncassi "
        sql = sql & vbCrLf & " WHERE     (ClientiIncassi.IdFornitore = partitadoppia.idcontatto)) "
        sql = sql & vbCrLf & " IS NULL THEN 0 ELSE "
        sql = sql & vbCrLf & " cast((SELECT     SUM(ClientiIncassi.ImportoPagato) AS Scadenze"
        sql = sql & vbCrLf & " From ClientiIncassi "
        sql = sql & vbCrLf & " WHERE     (ClientiIncassi.IdFornitore = partitadoppia.idcontatto) "
        sql = sql & vbCrLf & " )  AS decimal(18, 2))"
        sql = sql & vbCrLf & " end AS ScadPagato "

        ' Riba is a constant 0 for every row.
        sql = sql & vbCrLf & ", 0"
        sql = sql & vbCrLf & " AS Riba  "

        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " PartitaDoppia "
        sql = sql & vbCrLf & " inner JOIN"
        sql = sql & vbCrLf & " contatti on contatti.idcontatto = PartitaDoppia.idcontatto "

        ' Only contacts of type 1 enter the clients view.
        sql = sql & vbCrLf & " where contatti.idtipoanagrafica = 1"
        sql = sql & vbCrLf & " group by "
        sql = sql & vbCrLf & " PartitaDoppia.idcontatto "

        EseguiSqlComm(sql)

        '*******************************************************************************
        'estratti conti Fornitori
        '*******************************************************************************
        EseguiSqlComm("drop view EstrazioneEstrattiContiFornitori")
        sql = "Create view EstrazioneEstrattiContiFornitori"
        sql = sql & vbCrLf & " AS"
        sql = sql & vbCrLf & " SELECT" & vbTab & "TOP 100 PERCENT "
        sql = sql & vbCrLf & " contatti.idcontatto, "
        sql = sql & vbCrLf & " case when"
        ' Supplier balance is withdrawals minus deposits; the CASE turns a NULL sum, which arises
        ' when every amount in the group is NULL, into 0.
        sql = sql & vbCrLf & " sum(europrelievi-eurodepositi) "
        sql = sql & vbCrLf & " is null then 0 else "
        sql = sql & vbCrLf & " cast(sum(europrelievi-eurodepositi) AS decimal(18, 2)) end As Contabilità, "
        ' Debito sums ImportoPagamento and Credito sums ImportoPagato, both from
        ' FornitoriPagamenti, each 0 when the supplier has no rows there.
        sql = sql & vbCrLf & " case when"
        sql = sql & vbCrLf & "      (SELECT     SUM(ImportoPagamento) AS Scadenze"
        sql = sql & vbCrLf & "      From FornitoriPagamenti"
        sql = sql & vbCrLf & "      WHERE     (FornitoriPagamenti.IdFornitore = contatti.idcontatto))  "
        sql = sql & vbCrLf & " is null then 0 else "
        sql = sql & vbCrLf & "      cast((SELECT     SUM(ImportoPagamento) AS Scadenze"
        sql = sql & vbCrLf & "      From FornitoriPagamenti"
        sql = sql & vbCrLf & "      WHERE     (FornitoriPagamenti.IdFornitore = contatti.idcontatto))  AS decimal(18, 2)) "
        sql = sql & vbCrLf & " end AS Debito,  "
        sql = sql & vbCrLf & " case when"
        sql = sql & vbCrLf & "      (SELECT     SUM(ImportoPagato) AS Scadenze"
        sql = sql & vbCrLf & "      From FornitoriPagamenti"
        sql = sql & vbCrLf & "      WHERE     (FornitoriPagamenti.IdFornitore = contatti.idcontatto))   "
        sql = sql & vbCrLf & " is null then 0 else "
        sql = sql & vbCrLf & "      cast((SELECT     SUM(ImportoPagato) AS Scadenze"
        sql = sql & vbCrLf & "      From FornitoriPagamenti"
        sql = sql & vbCrLf & "      WHERE     (FornitoriPagamenti.IdFornitore = contatti.idcontatto))  AS decimal(18, 2)) "
        sql = sql & vbCrLf & " end AS Credito  "
        sql = sql & vbCrLf & " FROM contatti        "
        ' The inner join limits the view to contacts with at least one ledger row.
        sql = sql & vbCrLf & " inner join PartitaDoppia on contatti.idcontatto = PartitaDoppia.idcontatto "
        sql = sql & vbCrLf & " where  "

        ' A contact qualifies if it has rows in either fornitoripagamenti or fornitoridebiti. One
        ' with only fornitoridebiti rows still appears, with Debito and Credito at 0, because
        ' those two columns read FornitoriPagamenti alone.
        sql = sql & vbCrLf & " EXISTS"
        sql = sql & vbCrLf & "      (SELECT     Idfornitore"
        sql = sql & vbCrLf & "      From fornitoripagamenti"
        sql = sql & vbCrLf & "      WHERE      fornitoripagamenti.idfornitore = partitadoppia.idcontatto) OR"
        sql = sql & vbCrLf & " EXISTS"
        sql = sql & vbCrLf & "      (SELECT     Idfornitore"
        sql = sql & vbCrLf & "      From fornitoridebiti"
        sql = sql & vbCrLf & "      WHERE      fornitoridebiti.idfornitore = partitadoppia.idcontatto)"
        sql = sql & vbCrLf & " group by "
        sql = sql & vbCrLf & " contatti.idcontatto "

        EseguiSqlComm(sql)

        Exit Sub
' Resume Next continues after the failing statement; Exit Sub above keeps the normal path from
' falling into this handler.
L0:
        Resume Next
    End Sub

End Module
