' Rebuilds a chain of SQL Server reporting views over projects and their ledger entries,
' optionally limited to a report year. CreaVistaSpesoProgetti drops and recreates each view in a
' fixed order. It builds every statement as a string in the shared sql or Ssql variables and runs
' it on the shared connection cn. The ledger table name comes from the shared NomeContabilità, and
' the excluded account ids come from Funzioni_leggi_conto_fornitori. Errors never stop the
' routine: the early steps ignore them, and the later steps log the statement through
' SalvaInTxtComando and move on, so one failed step leaves its view missing while the rest are
' still built.
Partial Module StampeBilanci1_14

    ''' <summary>
    ''' Anno picks the report year. When it passes the IsNt check, each view keeps only projects
    ''' with ledger entries in that year and only amounts dated up to the end of that year. Anno is
    ''' only read here, never assigned, so the ByRef does not change the caller's value.
    ''' </summary>
    Public Sub CreaVistaSpesoProgetti(Optional ByRef Anno As Integer = 0)
        ' Errors in the first steps, including drops of views that do not exist yet, are skipped
        ' silently until the handler is switched further down.
        On Error Resume Next
        ' The chosen name is pasted into the FROM clauses as a table name, so with no value the
        ' ledger falls back to the Partitadoppia table.
        If IsNothing.IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        Sp_Mae()

        ' Holds the year that the last two project views write as a constant Anno column.
        Dim AnnoBis As Integer

        'potrebbe servire per il 2020 per stampare qualcosa  in piu su piu/meno spese o altri problemi 
        EstrazioniParzialiProgetti(0)


        ' Each drop runs before its create because CREATE VIEW fails when the view already exists;
        ' at this point a missing view is ignored by Resume Next.
        sql = "drop view EstrazioneQuoteBudget "
        cn.Execute(sql)


        ' Gives one row per BudgetRiepilogo row whose project exists in both progetti and
        ' AreaBilProgetti, with the quota columns and CoFin/IdAreaBil added. A project with
        ' several AreaBilProgetti rows repeats each budget row once per area. A failure here is
        ' not logged, because Resume Next is still active.
        sql = "create view EstrazioneQuoteBudget as "
        sql = sql & vbCrLf & " (SELECT     "
        sql = sql & vbCrLf & " M.*, "
        sql = sql & vbCrLf & " progetti.IdDateStart, "
        sql = sql & vbCrLf & " progetti.IdDateProroga, "
        sql = sql & vbCrLf & " progetti.QuotaOng, "
        sql = sql & vbCrLf & " progetti.QuotaTerzi, "
        sql = sql & vbCrLf & " progetti.QuotaVal, "
        ' QuotaForfait sums quotaforfait over all accounts of the project. SUM gives NULL when the
        ' project has no ContiForfait rows, and the CASE turns that into 0. Example: two accounts
        ' with 5 and 7.5 give 12.5; no accounts give 0.
        sql = sql & vbCrLf & " CASE WHEN"
        sql = sql & vbCrLf & "                (SELECT     SUM(quotaforfait)"
        sql = sql & vbCrLf & "                FROM          contiforfait INNER JOIN"
        sql = sql & vbCrLf & "                                       conti ON conti.idconto = contiforfait.idconto"
        sql = sql & vbCrLf & "                WHERE      conti.idprogetto = M.idprogetto) IS NULL THEN 0 ELSE"
        sql = sql & vbCrLf & "              (SELECT     SUM(quotaforfait)"
        sql = sql & vbCrLf & "                FROM          contiforfait INNER JOIN"
        sql = sql & vbCrLf & "                                       conti ON conti.idconto = contiforfait.idconto"
        sql = sql & vbCrLf & "                WHERE      conti.idprogetto = M.idprogetto) END AS QuotaForfait, "
        sql = sql & vbCrLf & "                AreaBilProgetti.CoFin, "
        sql = sql & vbCrLf & "                AreaBilProgetti.IdAreaBil"
        sql = sql & vbCrLf & " FROM         BudgetRiepilogo M "
        sql = sql & vbCrLf & "     INNER JOIN  progetti ON M.Idprogetto = progetti.ID"
        sql = sql & vbCrLf & "     INNER JOIN  AreaBilProgetti ON progetti.ID = AreaBilProgetti.Idprogetto)"
        cn.Execute(sql)

        ' Still under Resume Next, so dropping a view that does not exist is skipped without a log
        ' entry.
        sql = "drop view ViewEstrazioneSpesoProgetti"
        cn.Execute(sql)


        ' From here on, any failing statement jumps to errore, which writes the statement text
        ' through SalvaInTxtComando and resumes with the next line.
        On Error GoTo errore
        ' Gives one row per project and ledger year, with the net ledger amount, the yearly
        ' ImponibileForfait and the project's total forfait share.
        sql = " CREATE VIEW [ViewEstrazioneSpesoProgetti] AS "
        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & " progetti.TitoloBreve, "
        sql = sql & vbCrLf & " Year(datatransazione) as Anno, "
        sql = sql & vbCrLf & " progetti.IdDateStart, "
        sql = sql & vbCrLf & " progetti.IdDateProroga, "
        sql = sql & vbCrLf & " progetti.IdDateEnd,"
        sql = sql & vbCrLf & " progetti.quotaong, "
        sql = sql & vbCrLf & " progetti.QuotaTerzi, "
        sql = sql & vbCrLf & " progetti.QuotaVal, "
        sql = sql & vbCrLf & " progetti.id,"
        ' The net amount is deposits minus withdrawals, summed per group. The CASE maps the NULL
        ' that SUM returns for a project without ledger rows to 0, and the CAST fixes two
        ' decimals. Example: deposits of 100.50 and withdrawals of 40 in one year give 60.50.
        sql = sql & vbCrLf & " CASE WHEN"
        sql = sql & vbCrLf & " SUM(M.EuroDepositi-M.EuroPrelievi)  "
        sql = sql & vbCrLf & " IS NULL THEN 0 ELSE "
        sql = sql & vbCrLf & " CAST(SUM(M.EuroDepositi-M.EuroPrelievi)  AS decimal(18, 2))  "
        sql = sql & vbCrLf & " END "
        sql = sql & vbCrLf & " As BudgetRealizzato, "
        ' This is a scalar subquery, so EstrazioneImponibileForfait may hold at most one row per
        ' project and year; otherwise SQL Server raises an error when the view is read. A missing
        ' row yields 0.
        sql = sql & vbCrLf & " CASE WHEN "
        sql = sql & vbCrLf & "  (SELECT     ImponibileForfait"
        sql = sql & vbCrLf & "   FROM EstrazioneImponibileForfait AS E"
        sql = sql & vbCrLf & "  WHERE      (IdProgetto = progetti.ID) AND (Anno = YEAR(M.DataTransazione)))"
        sql = sql & vbCrLf & "  IS NULL THEN 0 ELSE"
        sql = sql & vbCrLf & " CAST( (SELECT     ImponibileForfait"
        sql = sql & vbCrLf & "   FROM EstrazioneImponibileForfait AS E"
        sql = sql & vbCrLf & "  WHERE      (IdProgetto = progetti.ID) AND (Anno = YEAR(M.DataTransazione)))"
        sql = sql & vbCrLf & "  AS decimal(18, 2)) "
        sql = sql & vbCrLf & " END "
        sql = sql & vbCrLf & " As ImponibileForfait,"
        ' This is the same per-project forfait share as in EstrazioneQuoteBudget. It is not
        ' limited by year, so every year row of a project carries the same value.
        sql = sql & vbCrLf & " CASE WHEN "
        sql = sql & vbCrLf & " (SELECT     SUM(D.QuotaForfait) AS Percen"
        sql = sql & vbCrLf & " FROM          ContiForfait D INNER JOIN"
        sql = sql & vbCrLf & " conti ON D.IDconto = conti.IdConto"
        sql = sql & vbCrLf & " WHERE      "
        sql = sql & vbCrLf & " Conti.idprogetto = progetti.id"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & "  IS NULL THEN 0 ELSE"
        sql = sql & vbCrLf & " cast((SELECT     SUM(D.QuotaForfait) AS Percen"
        sql = sql & vbCrLf & " FROM          ContiForfait D INNER JOIN"
        sql = sql & vbCrLf & " conti ON D.IDconto = conti.IdConto"
        sql = sql & vbCrLf & " WHERE      "
        sql = sql & vbCrLf & " Conti.idprogetto = progetti.id"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & "  AS decimal(18, 2)) "
        sql = sql & vbCrLf & " END "
        sql = sql & vbCrLf & " AS percForfait"
        sql = sql & vbCrLf & " FROM "
        ' The LEFT JOIN keeps projects that have no ledger rows. They form a group with a NULL
        ' year and a BudgetRealizzato of 0, unless the year filter below removes them.
        sql = sql & vbCrLf & " progetti  left JOIN"
        sql = sql & vbCrLf & " " & NomeContabilità & " as M ON M.IdProgetto = progetti.ID"

        ' Drops every ledger line whose transaction (same numerotransazione and idsede) has any
        ' line on Id_contoApertura, Id_contoChiusuraP or Id_contoChiusuraE, so the whole
        ' transaction is left out, not only that line. For a project without ledger rows M is
        ' NULL, the subquery finds nothing and the row stays.
        sql = sql & vbCrLf & " where (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  idconto FROM  " & NomeContabilità & " AS Z "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " (Z.numerotransazione = M.numerotransazione"
        sql = sql & vbCrLf & " and Z.idsede = M.idsede)"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " Z.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoApertura
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraP
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraE
        sql = sql & vbCrLf & "))) "
        ' Here only the single id 10000001 is left out; the later views instead keep only ids
        ' above it.
        sql = sql & vbCrLf & " and not progetti.id = 10000001 "
        ' With a year given, a project stays only if it has at least one entry dated in that year.
        ' The match is on M.idprogetto, so the test applies through the joined ledger rows.
        If Not IsNt(Anno) Then
            sql = sql & vbCrLf & " and EXISTS (SELECT N.idprogetto FROM " & NomeContabilità & " as N WHERE YEAR(N.DataTransazione) = " & Anno & " and N.idprogetto =M.idprogetto)"
        End If
        ' Grouping by the ledger year splits each project into one row per year.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " progetti.TitoloBreve, "
        sql = sql & vbCrLf & " Year(datatransazione), "
        sql = sql & vbCrLf & " progetti.IdDateStart, "
        sql = sql & vbCrLf & " progetti.IdDateProroga, "
        sql = sql & vbCrLf & " progetti.IdDateEnd, "
        sql = sql & vbCrLf & " progetti.id,"
        sql = sql & vbCrLf & " progetti.QuotaOng , "
        sql = sql & vbCrLf & " progetti.QuotaTerzi, "
        sql = sql & vbCrLf & " progetti.QuotaVal"
        ' HAVING removes the year groups after Anno. Example: Anno 2023 adds "< 2024", which keeps
        ' 2023 and earlier years. The NULL-year group of a project without entries is also
        ' dropped, because a NULL comparison is unknown.
        If Not IsNt(Anno) Then
            sql = sql & vbCrLf & " HAVING      ( YEAR(M.DataTransazione) < " & Anno + 1 & ")"
        End If
        On Error GoTo errore
        cn.Execute(sql)

        sql = "drop view ViewEstrazioneSpesoEBudget"
        cn.Execute(sql)


        ' Builds the same per-project, per-year rows as ViewEstrazioneSpesoProgetti, adding the
        ' archived state, the total budget as Budget and four per-project money totals.
        sql = " CREATE VIEW [ViewEstrazioneSpesoEBudget] AS "
        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & " progettiarchivio.IdStato, "
        sql = sql & vbCrLf & " progetti.TitoloBreve, "
        sql = sql & vbCrLf & " YEAR(M.DataTransazione) AS Anno,"
        sql = sql & vbCrLf & " progettiarchivio.AmmontareTotale AS Budget, "
        sql = sql & vbCrLf & " progetti.IdDateStart, "
        sql = sql & vbCrLf & " progetti.IdDateEnd, "
        sql = sql & vbCrLf & " progetti.IdDateProroga, "
        sql = sql & vbCrLf & " CASE WHEN"
        sql = sql & vbCrLf & " SUM(M.EuroDepositi-M.EuroPrelievi)  "
        sql = sql & vbCrLf & " IS NULL THEN 0 ELSE "
        sql = sql & vbCrLf & " CAST(SUM(M.EuroDepositi-M.EuroPrelievi)  AS decimal(18, 2))  "
        sql = sql & vbCrLf & " END "
        sql = sql & vbCrLf & " As BudgetRealizzato, "
        sql = sql & vbCrLf & " CASE WHEN "
        sql = sql & vbCrLf & "  (SELECT     ImponibileForfait"
        sql = sql & vbCrLf & "   FROM EstrazioneImponibileForfait AS E"
        sql = sql & vbCrLf & "  WHERE      (IdProgetto = progetti.ID) AND (Anno = YEAR(M.DataTransazione)))"
        sql = sql & vbCrLf & "  IS NULL THEN 0 ELSE"
        sql = sql & vbCrLf & " CAST( (SELECT     ImponibileForfait"
        sql = sql & vbCrLf & "   FROM EstrazioneImponibileForfait AS E"
        sql = sql & vbCrLf & "  WHERE      (IdProgetto = progetti.ID) AND (Anno = YEAR(M.DataTransazione)))"
        sql = sql & vbCrLf & "  AS decimal(18, 2)) "
        sql = sql & vbCrLf & " END "
        sql = sql & vbCrLf & " As ImponibileForfait,"
        sql = sql & vbCrLf & " CASE WHEN"
        sql = sql & vbCrLf & " (SELECT     SUM(D.QuotaForfait) AS Percen"
        sql = sql & vbCrLf & " FROM          ContiForfait D INNER JOIN"
        sql = sql & vbCrLf & "                        conti ON D.IDconto = conti.IdConto"
        sql = sql & vbCrLf & " WHERE      Conti.idprogetto = progetti.id) "
        sql = sql & vbCrLf & " IS NULL THEN 0 ELSE "
        sql = sql & vbCrLf & " cast("
        sql = sql & vbCrLf & " (SELECT     SUM(D.QuotaForfait) AS Percen"
        sql = sql & vbCrLf & "   FROM         ContiForfait D INNER JOIN"
        sql = sql & vbCrLf & "                         conti ON D.IDconto = conti.IdConto"
        sql = sql & vbCrLf & "   WHERE     Conti.idprogetto = progetti.id) "
        sql = sql & vbCrLf & "  AS decimal(18, 2)) "
        sql = sql & vbCrLf & " END "
        sql = sql & vbCrLf & " AS percForfait, "
        sql = sql & vbCrLf & " progetti.quotaong, "
        sql = sql & vbCrLf & " progetti.QuotaTerzi, "
        sql = sql & vbCrLf & " progetti.QuotaVal,"
        sql = sql & vbCrLf & " M.idprogetto,progetti.id, "
        ' Each of these totals comes from a derived table that is already summed per project, so
        ' the join adds at most one row per project and does not multiply ledger rows. MAX only
        ' carries that single value through the GROUP BY. The totals are not split by year, so
        ' every year row of a project shows the project's overall figure.
        sql = sql & vbCrLf & " MAX(EstrazioneFondiInviati.FondiInviati) AS FondiInviati,"
        sql = sql & vbCrLf & " MAX(EstrazioneFondiRicevuti.FondiRicevuti) AS FondiRicevuti,"
        sql = sql & vbCrLf & " MAX(EstrazioneIntroiti.Introiti) AS Introiti,"
        sql = sql & vbCrLf & " MAX(EstrazionePagatoLoco.PagatoLoco) AS PagatoLoco"
        sql = sql & vbCrLf & " FROM  "
        sql = sql & vbCrLf & "    progetti"
        sql = sql & vbCrLf & "    left JOIN " & NomeContabilità & " M ON M.IdProgetto = progetti.ID"
        ' The sums rely on at most one progettiarchivio row per project; each extra row would
        ' repeat every ledger line in BudgetRealizzato.
        sql = sql & vbCrLf & "    left JOIN progettiarchivio ON progettiarchivio.IdProgetto = progetti.ID"
        ' EstrazioneIntroiti, EstrazioneFondiRicevuti, EstrazioneFondiInviati and
        ' EstrazionePagatoLoco must exist with these columns when this view is used. A project
        ' absent from one of them gets NULL, not 0, in that column.
        sql = sql & vbCrLf & " LEFT OUTER JOIN (SELECT IdProgettorendiconto, SUM(Introiti) AS Introiti FROM EstrazioneIntroiti GROUP BY IdProgettorendiconto) AS EstrazioneIntroiti ON EstrazioneIntroiti.IdProgettorendiconto = progetti.ID"
        sql = sql & vbCrLf & " LEFT OUTER JOIN (SELECT IdProgettorendiconto, SUM(FondiRicevuti) AS FondiRicevuti FROM EstrazioneFondiRicevuti GROUP BY IdProgettorendiconto) AS EstrazioneFondiRicevuti ON EstrazioneFondiRicevuti.IdProgettorendiconto = progetti.ID"
        sql = sql & vbCrLf & " LEFT OUTER JOIN (SELECT IdProgettorendiconto, SUM(FondiInviati) AS FondiInviati FROM EstrazioneFondiInviati GROUP BY IdProgettorendiconto) AS EstrazioneFondiInviati ON EstrazioneFondiInviati.IdProgettorendiconto = progetti.ID"
        sql = sql & vbCrLf & " LEFT OUTER JOIN (SELECT IdProgetto, SUM(PagatoLoco) AS PagatoLoco FROM EstrazionePagatoLoco GROUP BY IdProgetto) AS EstrazionePagatoLoco ON EstrazionePagatoLoco.IdProgetto = progetti.ID"
        sql = sql & vbCrLf & " WHERE     "
        sql = sql & vbCrLf & " (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT    Z.idconto"
        sql = sql & vbCrLf & " FROM          " & NomeContabilità & " AS Z"
        sql = sql & vbCrLf & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede) AND ("
        sql = sql & vbCrLf & " Z.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoApertura
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraP
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraE
        sql = sql & vbCrLf & " ))) "
        sql = sql & vbCrLf & " AND "
        ' Keeps only project ids above 10000001.
        sql = sql & vbCrLf & " (progetti.id >10000001)"
        ' Same year rule as the previous view: the project needs an entry in Anno, and HAVING then
        ' removes every year group after Anno.
        If Not IsNt(Anno) Then
            sql = sql & vbCrLf & " and EXISTS (SELECT N.idprogetto FROM " & NomeContabilità & " as N WHERE YEAR(N.DataTransazione) = " & Anno & " and N.idprogetto =M.idprogetto)"
        End If
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " progetti.TitoloBreve, "
        sql = sql & vbCrLf & " YEAR(M.DataTransazione), "
        sql = sql & vbCrLf & " progetti.IdDateStart, "
        sql = sql & vbCrLf & " progetti.IdDateProroga, "
        sql = sql & vbCrLf & " progetti.IdDateEnd, "
        sql = sql & vbCrLf & " M.idprogetto,progetti.id,"
        sql = sql & vbCrLf & " progetti.QuotaOng , "
        sql = sql & vbCrLf & " progetti.QuotaTerzi, "
        sql = sql & vbCrLf & " progetti.QuotaVal, "
        sql = sql & vbCrLf & " progettiarchivio.IdStato, "
        sql = sql & vbCrLf & " progettiarchivio.AmmontareTotale"
        If Not IsNt(Anno) Then
            sql = sql & vbCrLf & " HAVING      (YEAR(M.DataTransazione) < " & Anno + 1 & ")"
        End If
        On Error GoTo errore
        cn.Execute(sql)

        sql = "drop view ViewEstrazioneSpesoEBudgetTotale"
        cn.Execute(sql)


        ' Gives one row per project with no year column. The ledger sum covers every year, or
        ' every year up to Anno when one is given.
        sql = " CREATE VIEW [ViewEstrazioneSpesoEBudgetTotale] AS "
        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & " progettiarchivio.IdStato, "
        sql = sql & vbCrLf & " progetti.TitoloBreve, "
        sql = sql & vbCrLf & " progettiarchivio.AmmontareTotale AS Budget, "
        sql = sql & vbCrLf & " progetti.IdDateStart, "
        sql = sql & vbCrLf & " progetti.IdDateEnd, "
        sql = sql & vbCrLf & " progetti.IdDateProroga, "
        sql = sql & vbCrLf & " CASE WHEN"
        sql = sql & vbCrLf & " SUM(M.EuroDepositi-M.EuroPrelievi)  "
        sql = sql & vbCrLf & " IS NULL THEN 0 ELSE "
        sql = sql & vbCrLf & " CAST(SUM(M.EuroDepositi-M.EuroPrelievi)  AS decimal(18, 2))  "
        sql = sql & vbCrLf & " END "
        sql = sql & vbCrLf & " As BudgetRealizzato, "
        sql = sql & vbCrLf & " CASE WHEN "
        sql = sql & vbCrLf & "  (SELECT     ImponibileForfait"
        sql = sql & vbCrLf & "   FROM EstrazioneImponibileForfait AS E"
        ' There is no year condition here, so EstrazioneImponibileForfait may hold at most one row
        ' per project for this scalar subquery to work.
        sql = sql & vbCrLf & "  WHERE      (IdProgetto = progetti.ID))"
        sql = sql & vbCrLf & "  IS NULL THEN 0 ELSE"
        sql = sql & vbCrLf & " CAST( (SELECT     ImponibileForfait"
        sql = sql & vbCrLf & "   FROM EstrazioneImponibileForfait AS E"
        sql = sql & vbCrLf & "  WHERE      (IdProgetto = progetti.ID))"
        sql = sql & vbCrLf & "  AS decimal(18, 2)) "
        sql = sql & vbCrLf & " END "
        sql = sql & vbCrLf & " As ImponibileForfait,"
        sql = sql & vbCrLf & " CASE WHEN"
        sql = sql & vbCrLf & " (SELECT     SUM(D.QuotaForfait) AS Percen"
        sql = sql & vbCrLf & " FROM          ContiForfait D INNER JOIN"
        sql = sql & vbCrLf & "                        conti ON D.IDconto = conti.IdConto"
        sql = sql & vbCrLf & " WHERE      Conti.idprogetto = progetti.id) "
        sql = sql & vbCrLf & " IS NULL THEN 0 ELSE "
        sql = sql & vbCrLf & " cast("
        sql = sql & vbCrLf & " (SELECT     SUM(D.QuotaForfait) AS Percen"
        sql = sql & vbCrLf & "   FROM         ContiForfait D INNER JOIN"
        sql = sql & vbCrLf & "                         conti ON D.IDconto = conti.IdConto"
        sql = sql & vbCrLf & "   WHERE     Conti.idprogetto = progetti.id) "
        sql = sql & vbCrLf & "  AS decimal(18, 2)) "
        sql = sql & vbCrLf & " END "
        sql = sql & vbCrLf & " AS percForfait, "
        sql = sql & vbCrLf & " progetti.quotaong, "
        sql = sql & vbCrLf & " progetti.QuotaTerzi, "
        sql = sql & vbCrLf & " progetti.QuotaVal,"
        sql = sql & vbCrLf & " M.idprogetto,progetti.id, "
        sql = sql & vbCrLf & " MAX(EstrazioneFondiInviati.FondiInviati) AS FondiInviati,"
        sql = sql & vbCrLf & " MAX(EstrazioneFondiRicevuti.FondiRicevuti) AS FondiRicevuti,"
        sql = sql & vbCrLf & " MAX(EstrazioneIntroiti.Introiti) AS Introiti,"
        sql = sql & vbCrLf & " MAX(EstrazionePagatoLoco.PagatoLoco) AS PagatoLoco"
        sql = sql & vbCrLf & " FROM  "
        sql = sql & vbCrLf & "    progetti"
        sql = sql & vbCrLf & "    left JOIN " & NomeContabilità & " M ON M.IdProgetto = progetti.ID"
        sql = sql & vbCrLf & "    left JOIN progettiarchivio ON progettiarchivio.IdProgetto = progetti.ID"
        sql = sql & vbCrLf & " LEFT OUTER JOIN (SELECT IdProgettorendiconto, SUM(Introiti) AS Introiti FROM EstrazioneIntroiti GROUP BY IdProgettorendiconto) AS EstrazioneIntroiti ON EstrazioneIntroiti.IdProgettorendiconto = progetti.ID"
        sql = sql & vbCrLf & " LEFT OUTER JOIN (SELECT IdProgettorendiconto, SUM(FondiInviati) AS FondiInviati FROM EstrazioneFondiInviati GROUP BY IdProgettorendiconto) AS EstrazioneFondiInviati ON EstrazioneFondiInviati.IdProgettorendiconto = progetti.ID"
        sql = sql & vbCrLf & " LEFT OUTER JOIN (SELECT IdProgettorendiconto, SUM(FondiRicevuti) AS FondiRicevuti FROM EstrazioneFondiRicevuti GROUP BY IdProgettorendiconto) AS EstrazioneFondiRicevuti ON EstrazioneFondiRicevuti.IdProgettorendiconto = progetti.ID"
        sql = sql & vbCrLf & " LEFT OUTER JOIN (SELECT IdProgetto, SUM(PagatoLoco) AS PagatoLoco FROM EstrazionePagatoLoco GROUP BY IdProgetto) AS EstrazionePagatoLoco ON EstrazionePagatoLoco.IdProgetto = progetti.ID"

        sql = sql & vbCrLf & " WHERE     "
        sql = sql & vbCrLf & " (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT    Z.idconto"
        sql = sql & vbCrLf & " FROM          " & NomeContabilità & " AS Z"
        sql = sql & vbCrLf & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede) AND ("
        sql = sql & vbCrLf & " Z.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoApertura
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraP
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraE
        sql = sql & vbCrLf & " ))) "
        sql = sql & vbCrLf & " AND "
        sql = sql & vbCrLf & " (progetti.id >10000001)"
        ' This EXISTS is correlated on progetti.id, so it tests the project itself rather than the
        ' joined ledger row.
        If Not IsNt(Anno) Then
            sql = sql & vbCrLf & " and EXISTS (SELECT N.idprogetto FROM " & NomeContabilità & " as N WHERE YEAR(N.DataTransazione) = " & Anno & " and N.idprogetto =progetti.id)"
        End If
        ' Without year grouping, the cut-off goes in WHERE instead of HAVING. Example: Anno 2023
        ' sums every entry dated up to 2023 into one total. A project with no ledger rows fails
        ' the NULL comparison and drops out.
        If Not IsNt(Anno) Then
            sql = sql & vbCrLf & " and      (YEAR(M.DataTransazione) < " & Anno + 1 & ")"
        End If
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " progetti.TitoloBreve, "
        sql = sql & vbCrLf & " progetti.IdDateStart, "
        sql = sql & vbCrLf & " progetti.IdDateProroga, "
        sql = sql & vbCrLf & " progetti.IdDateEnd, "
        sql = sql & vbCrLf & " M.idprogetto,progetti.id,"
        sql = sql & vbCrLf & " progetti.QuotaOng , "
        sql = sql & vbCrLf & " progetti.QuotaTerzi, "
        sql = sql & vbCrLf & " progetti.QuotaVal, "
        sql = sql & vbCrLf & " progettiarchivio.IdStato, "
        sql = sql & vbCrLf & " progettiarchivio.AmmontareTotale"

        On Error GoTo errore
        cn.Execute(sql)

        sql = "drop view ViewEstrazioneSpesoEBudgetTotaleAnno"
        cn.Execute(sql)


        ' Without a year, AnnoBis becomes the current calendar year at the moment the method runs,
        ' so what the view contains depends on the day it is rebuilt.
        If Not IsNt(Anno) Then
            AnnoBis = Anno
        Else
            AnnoBis = Year(Today)
        End If
        ' Gives the same totals as ViewEstrazioneSpesoEBudgetTotale, but ImponibileForfait is
        ' taken for AnnoBis only, and that year is written as a constant column.
        sql = " CREATE VIEW [ViewEstrazioneSpesoEBudgetTotaleAnno] AS "
        sql = sql & vbCrLf & " SELECT "
        ' Appended straight after "SELECT " with no line break, so the year becomes a literal
        ' first column, as in "SELECT 2023 as Anno,".
        sql = sql & AnnoBis & " as Anno, "
        sql = sql & vbCrLf & " progettiarchivio.IdStato, "
        sql = sql & vbCrLf & " progetti.TitoloBreve, "
        sql = sql & vbCrLf & " progettiarchivio.AmmontareTotale AS Budget, "
        sql = sql & vbCrLf & " progetti.IdDateStart, "
        sql = sql & vbCrLf & " progetti.IdDateEnd, "
        sql = sql & vbCrLf & " progetti.IdDateProroga, "
        sql = sql & vbCrLf & " CASE WHEN"
        sql = sql & vbCrLf & " SUM(M.EuroDepositi-M.EuroPrelievi)  "
        sql = sql & vbCrLf & " IS NULL THEN 0 ELSE "
        sql = sql & vbCrLf & " CAST(SUM(M.EuroDepositi-M.EuroPrelievi)  AS decimal(18, 2))  "
        sql = sql & vbCrLf & " END "
        sql = sql & vbCrLf & " As BudgetRealizzato, "
        sql = sql & vbCrLf & " CASE WHEN "
        sql = sql & vbCrLf & "  (SELECT     ImponibileForfait"
        sql = sql & vbCrLf & "   FROM EstrazioneImponibileForfait AS E"
        ' The year is a fixed number inside the view text, so the view must be rebuilt to follow
        ' another year. At most one row per project for that year is allowed.
        sql = sql & vbCrLf & "  WHERE      (IdProgetto = progetti.ID) AND (Anno = " & AnnoBis & " ))"
        sql = sql & vbCrLf & "  IS NULL THEN 0 ELSE"
        sql = sql & vbCrLf & " CAST( (SELECT     ImponibileForfait"
        sql = sql & vbCrLf & "   FROM EstrazioneImponibileForfait AS E"
        sql = sql & vbCrLf & "  WHERE      (IdProgetto = progetti.ID) AND (Anno = " & AnnoBis & "))"
        sql = sql & vbCrLf & "  AS decimal(18, 2)) "
        sql = sql & vbCrLf & " END "
        sql = sql & vbCrLf & " As ImponibileForfait,"
        sql = sql & vbCrLf & " CASE WHEN"
        sql = sql & vbCrLf & " (SELECT     SUM(D.QuotaForfait) AS Percen"
        sql = sql & vbCrLf & " FROM          ContiForfait D INNER JOIN"
        sql = sql & vbCrLf & "                        conti ON D.IDconto = conti.IdConto"
        sql = sql & vbCrLf & " WHERE      Conti.idprogetto = progetti.id) "
        sql = sql & vbCrLf & " IS NULL THEN 0 ELSE "
        sql = sql & vbCrLf & " cast("
        sql = sql & vbCrLf & " (SELECT     SUM(D.QuotaForfait) AS Percen"
        sql = sql & vbCrLf & "   FROM         ContiForfait D INNER JOIN"
        sql = sql & vbCrLf & "                         conti ON D.IDconto = conti.IdConto"
        sql = sql & vbCrLf & "   WHERE     Conti.idprogetto = progetti.id) "
        sql = sql & vbCrLf & "  AS decimal(18, 2)) "
        sql = sql & vbCrLf & " END "
        sql = sql & vbCrLf & " AS percForfait, "
        sql = sql & vbCrLf & " progetti.quotaong, "
        sql = sql & vbCrLf & " progetti.QuotaTerzi, "
        sql = sql & vbCrLf & " progetti.QuotaVal,"
        sql = sql & vbCrLf & " M.idprogetto,progetti.id,"
        sql = sql & vbCrLf & " MAX(EstrazioneFondiInviati.FondiInviati) AS FondiInviati,"
        sql = sql & vbCrLf & " MAX(EstrazioneFondiRicevuti.FondiRicevuti) AS FondiRicevuti,"
        sql = sql & vbCrLf & " MAX(EstrazioneIntroiti.Introiti) AS Introiti,"
        sql = sql & vbCrLf & " MAX(EstrazionePagatoLoco.PagatoLoco) AS PagatoLoco"
        sql = sql & vbCrLf & " FROM  "
        sql = sql & vbCrLf & "    progetti"
        sql = sql & vbCrLf & "    left JOIN " & NomeContabilità & " M ON M.IdProgetto = progetti.ID"
        sql = sql & vbCrLf & "    left JOIN progettiarchivio ON progettiarchivio.IdProgetto = progetti.ID"
        sql = sql & vbCrLf & " LEFT OUTER JOIN (SELECT IdProgettorendiconto, SUM(Introiti) AS Introiti FROM EstrazioneIntroiti GROUP BY IdProgettorendiconto) AS EstrazioneIntroiti ON EstrazioneIntroiti.IdProgettorendiconto = progetti.ID"
        sql = sql & vbCrLf & " LEFT OUTER JOIN (SELECT IdProgettorendiconto, SUM(FondiInviati) AS FondiInviati FROM EstrazioneFondiInviati GROUP BY IdProgettorendiconto) AS EstrazioneFondiInviati ON EstrazioneFondiInviati.IdProgettorendiconto = progetti.ID"
        sql = sql & vbCrLf & " LEFT OUTER JOIN (SELECT IdProgettorendiconto, SUM(FondiRicevuti) AS FondiRicevuti FROM EstrazioneFondiRicevuti GROUP BY IdProgettorendiconto) AS EstrazioneFondiRicevuti ON EstrazioneFondiRicevuti.IdProgettorendiconto = progetti.ID"
        sql = sql & vbCrLf & " LEFT OUTER JOIN (SELECT IdProgetto, SUM(PagatoLoco) AS PagatoLoco FROM EstrazionePagatoLoco GROUP BY IdProgetto) AS EstrazionePagatoLoco ON EstrazionePagatoLoco.IdProgetto = progetti.ID"

        sql = sql & vbCrLf & " WHERE     "
        sql = sql & vbCrLf & " (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT    Z.idconto"
        sql = sql & vbCrLf & " FROM          " & NomeContabilità & " AS Z"
        sql = sql & vbCrLf & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede) AND ("
        sql = sql & vbCrLf & " Z.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoApertura
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraP
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraE
        sql = sql & vbCrLf & " ))) "
        sql = sql & vbCrLf & " AND "
        sql = sql & vbCrLf & " (progetti.id >10000001)"
        If Not IsNt(Anno) Then
            sql = sql & vbCrLf & " and EXISTS (SELECT N.idprogetto FROM " & NomeContabilità & " as N WHERE YEAR(N.DataTransazione) = " & Anno & " and N.idprogetto =progetti.id)"
        End If
        If Not IsNt(Anno) Then
            ' With Anno given, BudgetRealizzato is cumulative up to that year, while
            ' ImponibileForfait covers that one year only.
            sql = sql & vbCrLf & " and      (YEAR(M.DataTransazione) < " & Anno + 1 & ")"
        End If
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " progetti.TitoloBreve, "
        sql = sql & vbCrLf & " progetti.IdDateStart, "
        sql = sql & vbCrLf & " progetti.IdDateProroga, "
        sql = sql & vbCrLf & " progetti.IdDateEnd, "
        sql = sql & vbCrLf & " M.idprogetto,progetti.id,"
        sql = sql & vbCrLf & " progetti.QuotaOng , "
        sql = sql & vbCrLf & " progetti.QuotaTerzi, "
        sql = sql & vbCrLf & " progetti.QuotaVal, "
        sql = sql & vbCrLf & " progettiarchivio.IdStato, "
        sql = sql & vbCrLf & " progettiarchivio.AmmontareTotale"
        ' Still under the errore handler set above, so a failure is logged and skipped.
        cn.Execute(sql)


        On Error GoTo errore
        sql = "drop view EstrazioneAnalisiProgetti"
        cn.Execute(sql)


        ' Lists the projects with their archived budget and forfait share, without any ledger
        ' sums. The GROUP BY has no aggregates, so it returns each distinct combination of the
        ' grouped columns once.
        sql = " CREATE VIEW [EstrazioneAnalisiProgetti] AS "
        sql = sql & vbCrLf & " SELECT "
        sql = sql & AnnoBis & " as Anno, "
        sql = sql & vbCrLf & " progettiarchivio.IdStato, "
        sql = sql & vbCrLf & " progetti.TitoloBreve, "
        sql = sql & vbCrLf & " progettiarchivio.AmmontareTotale AS Budget, "
        sql = sql & vbCrLf & " progetti.IdDateStart, "
        sql = sql & vbCrLf & " progetti.IdDateEnd, "
        sql = sql & vbCrLf & " progetti.IdDateProroga, "
        sql = sql & vbCrLf & " CASE WHEN"
        sql = sql & vbCrLf & " (SELECT     SUM(D.QuotaForfait) AS Percen"
        sql = sql & vbCrLf & " FROM          ContiForfait D INNER JOIN"
        sql = sql & vbCrLf & "                        conti ON D.IDconto = conti.IdConto"
        sql = sql & vbCrLf & " WHERE      Conti.idprogetto = progetti.id) "
        sql = sql & vbCrLf & " IS NULL THEN 0 ELSE "
        sql = sql & vbCrLf & " cast("
        sql = sql & vbCrLf & " (SELECT     SUM(D.QuotaForfait) AS Percen"
        sql = sql & vbCrLf & "   FROM         ContiForfait D INNER JOIN"
        sql = sql & vbCrLf & "                         conti ON D.IDconto = conti.IdConto"
        sql = sql & vbCrLf & "   WHERE     Conti.idprogetto =progetti.id) "
        sql = sql & vbCrLf & "  AS decimal(18, 2)) "
        sql = sql & vbCrLf & " END "
        sql = sql & vbCrLf & " AS percForfait, "
        sql = sql & vbCrLf & " progetti.quotaong, "
        sql = sql & vbCrLf & " progetti.QuotaTerzi, "
        sql = sql & vbCrLf & " progetti.QuotaVal,"
        sql = sql & vbCrLf & " progetti.id as idprogetto"
        sql = sql & vbCrLf & " FROM  "
        sql = sql & vbCrLf & "    progetti"
        sql = sql & vbCrLf & "    left JOIN progettiarchivio ON progettiarchivio.IdProgetto = progetti.ID"
        sql = sql & vbCrLf & " WHERE     "
        sql = sql & vbCrLf & " (progetti.id >10000001)"
        ' With a year given, a project is kept if it has an entry in that year or its
        ' IdDateProroga falls in that year or later. Example: Anno 2023 tests year(IdDateProroga)
        ' > 2022. A NULL IdDateProroga fails that branch, so such a project needs an entry dated
        ' in 2023.
        If Not IsNt(Anno) Then
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & "  EXISTS (SELECT N.idprogetto FROM " & NomeContabilità & " as N WHERE YEAR(N.DataTransazione) = " & Anno & " and N.idprogetto =progetti.id)"
            sql = sql & vbCrLf & "  Or"
            sql = sql & vbCrLf & "   (year(progetti.IdDateProroga)> " & Anno - 1 & ")"
            sql = sql & vbCrLf & " )"
        End If
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " progetti.TitoloBreve, "
        sql = sql & vbCrLf & " progetti.IdDateStart, "
        sql = sql & vbCrLf & " progetti.IdDateProroga, "
        sql = sql & vbCrLf & " progetti.IdDateEnd, "
        sql = sql & vbCrLf & " progetti.id,"
        sql = sql & vbCrLf & " progetti.QuotaOng , "
        sql = sql & vbCrLf & " progetti.QuotaTerzi, "
        sql = sql & vbCrLf & " progetti.QuotaVal, "
        sql = sql & vbCrLf & " progettiarchivio.IdStato, "
        sql = sql & vbCrLf & " progettiarchivio.AmmontareTotale"
        cn.Execute(sql)

        ' The drop switches back to Resume Next, so a missing view is neither logged nor an error.
        On Error Resume Next
        Ssql = "drop view EstrazioneRipartizioni"
        cn.Execute(Ssql)
        ' The distribution statements use Ssql, and errore1 logs that variable instead of sql.
        On Error GoTo errore1
        ' Gives the net deposits minus withdrawals per year and project, with NULL sums mapped to
        ' 0.
        Ssql = " CREATE VIEW [EstrazioneRipartizioni] AS ("
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & " YEAR(DataTransazione) AS Anno, "
        Ssql = Ssql & vbCrLf & " IdProgetto as idProgetto, "
        Ssql = Ssql & vbCrLf & " CASE WHEN "
        Ssql = Ssql & vbCrLf & "   SUM(EuroDepositi-EuroPrelievi) "
        Ssql = Ssql & vbCrLf & " IS NULL THEN 0 ELSE "
        Ssql = Ssql & vbCrLf & "   CAST(SUM(EuroDepositi-EuroPrelievi)  AS decimal(18, 2)) "
        Ssql = Ssql & vbCrLf & " END AS Ripartito"
        ' StringaRipartizioni supplies the rest of the query after the select list. It is appended
        ' without a line break, so its text must start with a separator. Because the year filter
        ' below starts with AND, its text must also end inside a WHERE clause.
        Ssql = Ssql & StringaRipartizioni()
        If Not IsNt(Anno) Then
            ' Example: Anno 2023 adds "< 2024", so only years up to 2023 are summed.
            Ssql = Ssql & vbCrLf & " AND  Year(datatransazione) < " & Anno + 1
        End If
        Ssql = Ssql & vbCrLf & " GROUP BY YEAR(DataTransazione), IdProgetto"
        Ssql = Ssql & vbCrLf & ")"
        cn.Execute(Ssql)
        ' Pairs each distribution row with the ledger lines of its destination transaction and
        ' sums them per origin, destination, year and idprogettorendiconto. It reads the
        ' partitadoppia table directly rather than NomeContabilità. If this create fails, errore1
        ' logs it and the next view is still attempted.
        Ssql = "Create view EstrazioneRipartizioniPagatoLoco As ("
        Ssql = Ssql & vbCrLf & "  SELECT"
        ' No ORDER BY follows, so TOP 100 PERCENT leaves the returned rows unchanged.
        Ssql = Ssql & vbCrLf & "  TOP 100 PERCENT"
        Ssql = Ssql & vbCrLf & "  PartitaDoppiaRipartizioni.NumeroTransazioneOrigine,"
        Ssql = Ssql & vbCrLf & "  PartitaDoppiaRipartizioni.IdSedeOrigine,"
        Ssql = Ssql & vbCrLf & "  partitadoppia.NumeroTransazione,"
        Ssql = Ssql & vbCrLf & "  partitadoppia.Idsede,"
        Ssql = Ssql & vbCrLf & "  year(partitadoppia.DataTransazione) as anno,"
        Ssql = Ssql & vbCrLf & " CASE WHEN "
        Ssql = Ssql & vbCrLf & "   SUM(EuroDepositi-EuroPrelievi) "
        Ssql = Ssql & vbCrLf & " IS NULL THEN 0 ELSE "
        Ssql = Ssql & vbCrLf & "   CAST(SUM(EuroDepositi-EuroPrelievi)  AS decimal(18, 2)) "
        Ssql = Ssql & vbCrLf & " END AS Ripartito,"
        Ssql = Ssql & vbCrLf & "  partitadoppia.idprogettorendiconto"
        Ssql = Ssql & vbCrLf & "  From"
        Ssql = Ssql & vbCrLf & "  PartitaDoppiaRipartizioni"
        ' Transactions are identified by number and idsede together, as in the NOT EXISTS checks
        ' of the project views.
        Ssql = Ssql & vbCrLf & "  INNER JOIN partitadoppia ON PartitaDoppiaRipartizioni.NumeroTransazione = partitadoppia.NumeroTransazione AND"
        Ssql = Ssql & vbCrLf & "  PartitaDoppiaRipartizioni.idsede = partitadoppia.idsede"
        Ssql = Ssql & vbCrLf & "  Where "
        ' The account left out of the sum is F_IdContoTransitorioE when F_UsaCaEconomico is true,
        ' otherwise F_IdContoTransitorio. Lines on it never count toward Ripartito.
        If F_UsaCaEconomico() Then
            Ssql = Ssql & vbCrLf & "  (Not (partitadoppia.idconto = " & F_IdContoTransitorioE() & "))"
        Else
            Ssql = Ssql & vbCrLf & "  (Not (partitadoppia.idconto = " & F_IdContoTransitorio() & "))"
        End If
        ' A distribution counts only if its origin transaction has a line on an account matching
        ' the filter below. The inner partitadoppia shadows the outer table name, so its columns
        ' refer to the origin lines, while PartitaDoppiaRipartizioni stays correlated to the outer
        ' row.
        Ssql = Ssql & vbCrLf & "  and exists "
        Ssql = Ssql & vbCrLf & "  ("
        Ssql = Ssql & vbCrLf & "   select partitadoppia.idconto from partitadoppia   inner join conti on conti.idconto=partitadoppia.idconto   "
        Ssql = Ssql & vbCrLf & "  where partitadoppia.numerotransazione =PartitaDoppiaRipartizioni.NumeroTransazioneOrigine"
        Ssql = Ssql & vbCrLf & "  and partitadoppia.idsede =PartitaDoppiaRipartizioni.IdSedeOrigine"
        Ssql = Ssql & vbCrLf & " and (     "
        ' LIKE reads % as any run of characters and the dots literally, so for example C.IV.1.2
        ' matches while C.IV.1.3 does not. IDMastro must also equal 3.
        Ssql = Ssql & vbCrLf & " (conti.IdGruppi like N'C.IV.%.2' and conti.IDMastro = 3)"
        Ssql = Ssql & vbCrLf & "   )     "
        Ssql = Ssql & vbCrLf & "  )     "
        ' Each pair of origin and destination transactions gives one row per year and
        ' idprogettorendiconto.
        Ssql = Ssql & vbCrLf & "  GROUP BY"
        Ssql = Ssql & vbCrLf & "  PartitaDoppiaRipartizioni.NumeroTransazioneOrigine,"
        Ssql = Ssql & vbCrLf & "  PartitaDoppiaRipartizioni.IdSedeOrigine,"
        Ssql = Ssql & vbCrLf & "  partitadoppia.NumeroTransazione,"
        Ssql = Ssql & vbCrLf & "  partitadoppia.Idsede,"
        Ssql = Ssql & vbCrLf & "  year(partitadoppia.DataTransazione),"
        Ssql = Ssql & vbCrLf & "  partitadoppia.idprogettorendiconto"
        Ssql = Ssql & vbCrLf & ")"
        cn.Execute(Ssql)
        ' Same shape as EstrazioneRipartizioniPagatoLoco, except that the origin transaction must
        ' have a line whose contact has an Idstato above 1.
        Ssql = "Create view EstrazioneRipartizioniAcquistatoLoco As ("
        Ssql = Ssql & vbCrLf & "  SELECT"
        Ssql = Ssql & vbCrLf & "  TOP 100 PERCENT"
        Ssql = Ssql & vbCrLf & "  PartitaDoppiaRipartizioni.NumeroTransazioneOrigine,"
        Ssql = Ssql & vbCrLf & "  PartitaDoppiaRipartizioni.IdSedeOrigine,"
        Ssql = Ssql & vbCrLf & "  partitadoppia.NumeroTransazione,"
        Ssql = Ssql & vbCrLf & "  partitadoppia.Idsede,"
        Ssql = Ssql & vbCrLf & "  year(partitadoppia.DataTransazione) as anno,"
        Ssql = Ssql & vbCrLf & " CASE WHEN "
        Ssql = Ssql & vbCrLf & "   SUM(EuroDepositi-EuroPrelievi) "
        Ssql = Ssql & vbCrLf & " IS NULL THEN 0 ELSE "
        Ssql = Ssql & vbCrLf & "   CAST(SUM(EuroDepositi-EuroPrelievi)  AS decimal(18, 2)) "
        Ssql = Ssql & vbCrLf & " END AS Ripartito,"
        Ssql = Ssql & vbCrLf & "  partitadoppia.idprogettorendiconto"
        Ssql = Ssql & vbCrLf & "  From"
        Ssql = Ssql & vbCrLf & "  PartitaDoppiaRipartizioni"
        Ssql = Ssql & vbCrLf & "  INNER JOIN partitadoppia ON PartitaDoppiaRipartizioni.NumeroTransazione = partitadoppia.NumeroTransazione AND"
        Ssql = Ssql & vbCrLf & "  PartitaDoppiaRipartizioni.idsede = partitadoppia.idsede"
        Ssql = Ssql & vbCrLf & "  Where "
        If F_UsaCaEconomico() Then
            Ssql = Ssql & vbCrLf & "  (Not (partitadoppia.idconto = " & F_IdContoTransitorioE() & "))"
        Else
            Ssql = Ssql & vbCrLf & "  (Not (partitadoppia.idconto = " & F_IdContoTransitorio() & "))"
        End If
        Ssql = Ssql & vbCrLf & "  and exists "
        Ssql = Ssql & vbCrLf & "  ("
        ' The inner join on contatti means origin lines without a matching contact row are never
        ' considered.
        Ssql = Ssql & vbCrLf & "   select partitadoppia.idcontatto from partitadoppia   inner join contatti on contatti.idcontatto=partitadoppia.idcontatto   "
        Ssql = Ssql & vbCrLf & "  where partitadoppia.numerotransazione =PartitaDoppiaRipartizioni.NumeroTransazioneOrigine"
        Ssql = Ssql & vbCrLf & "  and partitadoppia.idsede =PartitaDoppiaRipartizioni.IdSedeOrigine"
        Ssql = Ssql & vbCrLf & " and (     "
        Ssql = Ssql & vbCrLf & " (contatti.Idstato>1)"
        Ssql = Ssql & vbCrLf & "   )     "
        Ssql = Ssql & vbCrLf & "  )     "
        Ssql = Ssql & vbCrLf & "  GROUP BY"
        Ssql = Ssql & vbCrLf & "  PartitaDoppiaRipartizioni.NumeroTransazioneOrigine,"
        Ssql = Ssql & vbCrLf & "  PartitaDoppiaRipartizioni.IdSedeOrigine,"
        Ssql = Ssql & vbCrLf & "  partitadoppia.NumeroTransazione,"
        Ssql = Ssql & vbCrLf & "  partitadoppia.Idsede,"
        Ssql = Ssql & vbCrLf & "  year(partitadoppia.DataTransazione),"
        Ssql = Ssql & vbCrLf & "  partitadoppia.idprogettorendiconto"
        Ssql = Ssql & vbCrLf & ")"
        cn.Execute(Ssql)

    ' Stops here so that the handlers below do not run after normal completion.
    Exit Sub
' Logs the failing statement and continues after it. A failed create therefore leaves that view
' absent, because its drop has already run.
errore:
    SalvaInTxtComando(sql)
    Resume Next
' Same as errore, but it logs the Ssql statements of the distribution views.
errore1:
    SalvaInTxtComando(Ssql)
    Resume Next
    End Sub

End Module
