' Rebuilds four reporting views that total each project's ledger movements per currency. The first
' two give one row per project, currency and year; the third gives one row per project and
' currency over all years; the fourth gives one row per project and currency up to and including a
' year. Each view is built as text in the shared variable sql and passed to EseguiSqlComm right
' after a drop of the same name, so sql always holds only the statement about to run. Every
' aggregate column repeats its subquery for the null test and the value, with the same opening and
' closing exclusion. The optional Anno narrows rows by year, and the fourth view needs a year,
' which it fills in when none was given.
Partial Module StampeBilanci1_14


    ''' <summary>
    ''' Drops and recreates four views in order: VEstrazioneSpesoProgetti, VEstrazioneSpesoEBudget,
    ''' VEstrazioneSpesoEBudgetTotale and VEstrazioneSpesoEBudgetTotaleAnno. The table name, account
    ''' ids, group id and Anno are joined into the SQL as literal text, so each view keeps the
    ''' values current when it was built. When any of them changes, the views must be rebuilt by
    ''' calling this again.
    ''' </summary>
    Public Sub CreaVistaSpesoProgettiValuta(Optional ByRef Anno As Integer = Nothing)
        ''''' incluso il rendiconto valuta perchè per spese finanziate da +enti si possa 
        ''''' trovare il vero importo accantonato lorivato dai conti in valuta 
        On Error Resume Next
        ' Defaults the movements table name, which is joined in as the table of every FROM on
        ' movements.
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        ' Sp_Mae runs once, before any view is dropped, and its result is not used here.
        Sp_Mae()
        ' Under On Error Resume Next, any statement that raises is skipped as a whole and the next
        ' one runs. When the view does not exist yet, an error from this drop is passed over and
        ' the create still runs. A failing lookup inside a later concatenation leaves that whole
        ' statement out, so sql keeps its earlier text.
        sql = "drop view VEstrazioneSpesoProgetti"
        EseguiSqlComm(sql)
        ' The brackets quote the view name, and the leading space does no harm. Each later piece
        ' starts with vbCrLf, so the keywords of two pieces are never joined into one word.
        sql = " CREATE VIEW [VEstrazioneSpesoProgetti] AS "
        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & " progetti.TitoloBreve, "
        ' For a project with no movements, the left join gives a null transaction date, so Anno is
        ' null on that project's single row, and the GROUP BY puts all such null years into one
        ' group.
        sql = sql & vbCrLf & " Year(datatransazione) as Anno, "
        sql = sql & vbCrLf & " progetti.IdDateStart, "
        sql = sql & vbCrLf & " progetti.IdDateProroga, "
        sql = sql & vbCrLf & " progetti.IdDateEnd,"
        sql = sql & vbCrLf & " progetti.quotaong, "
        sql = sql & vbCrLf & " progetti.QuotaTerzi, "
        sql = sql & vbCrLf & " progetti.QuotaVal, "
        sql = sql & vbCrLf & " progetti.id,"
        ' Currency text comes from the second left join, so it is null whenever the row has no
        ' movement or its currency id has no valute row.
        sql = sql & vbCrLf & " valute.descrizione,"
        ' M.IDPROGETTO is null on the row of a project without movements, while progetti.id is set
        ' on every row, so only progetti.id identifies the project on every row of the view.
        sql = sql & vbCrLf & " M.IDPROGETTO,"
        sql = sql & vbCrLf & " M.IDValuta,"
        ' The CASE turns a missing sum into 0; the sum is null when the left join finds no
        ' movements for the project. For example, deposits of 1000.00 and a withdrawal of 250.00
        ' in one year give 750.00 on that year's row.
        sql = sql & vbCrLf & " CASE WHEN"
        ' The sum runs over every movement row in the group, that is, one project, one currency
        ' and one year, after the WHERE has removed opening and closing transactions.
        sql = sql & vbCrLf & " SUM(M.ImportoDepositi - M.ImportoPrelievi)  "
        sql = sql & vbCrLf & " IS NULL THEN 0 ELSE "
        ' The cast to decimal(18, 2) rounds to two places, so 12.345 becomes 12.35.
        sql = sql & vbCrLf & " CAST(SUM(M.ImportoDepositi - M.ImportoPrelievi)  AS decimal(18, 2))  "
        sql = sql & vbCrLf & " END "
        sql = sql & vbCrLf & " As BudgetRealizzato, "
        ' The subquery is written twice, once for the null test and once for the cast. Any change
        ' to its filters must go into both copies, or the zero test and the value will disagree;
        ' the same holds for every CASE below. It sums this project, currency and year, without
        ' opening or closing transactions and without rows on accounts listed in ContiForfait.
        sql = sql & vbCrLf & "CASE WHEN"
        ' The subquery is tied to the outer row only through M's currency, project and year, which
        ' are all grouped columns, so it can be used next to the aggregates without being grouped
        ' itself.
        sql = sql & vbCrLf & " (SELECT     SUM(ImportoDepositi - ImportoPrelievi) AS Expr1"
        sql = sql & vbCrLf & " FROM          " & NomeContabilità & " B"
        ' Only the year of the outer row counts here, so ImponibileForfait is a per-year figure,
        ' like BudgetRealizzato in this view.
        sql = sql & vbCrLf & " WHERE   b.idValuta = M.IDValuta  and b.idprogetto = M.IDPROGETTO and Year(b.datatransazione) = Year(M.datatransazione)"
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  * FROM  " & NomeContabilità & " AS Y "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " (Y.numerotransazione  = B.numerotransazione "
        sql = sql & vbCrLf & " and Y.idsede = B.idsede)"
        sql = sql & vbCrLf & " and ("
        ' Id_contoApertura, Id_contoChiusuraP and Id_contoChiusuraE are called again for every
        ' copy of this test, and their results are written in as literal account ids.
        sql = sql & vbCrLf & " Y.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Y.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Y.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & "))) "
        sql = sql & vbCrLf & " AND (NOT EXISTS"
        ' This test leaves out rows posted to any account listed in ContiForfait.
        ' ImponibileForfait is therefore BudgetRealizzato without those accounts: with 1000.00 net
        ' in a year, of which 100.00 is on a listed account, it is 900.00.
        sql = sql & vbCrLf & " (SELECT    C.idconto"
        sql = sql & vbCrLf & " FROM          ContiForfait AS C"
        sql = sql & vbCrLf & " WHERE      c.idconto = b.idconto))"
        ' With the equality on idprogetto there is at most one group, so the subquery stays
        ' scalar. When no row matches it returns no row, which reads as null, and the CASE turns
        ' that into 0.
        sql = sql & vbCrLf & " GROUP BY idprogetto)"
        sql = sql & vbCrLf & "  IS NULL THEN 0 ELSE"
        sql = sql & vbCrLf & " cast((SELECT     SUM(ImportoDepositi - ImportoPrelievi) AS Expr1"
        sql = sql & vbCrLf & " FROM          " & NomeContabilità & " B"
        sql = sql & vbCrLf & " WHERE   b.idValuta = M.IDValuta  and    b.idprogetto = M.IDPROGETTO  and Year(b.datatransazione) = Year(M.datatransazione)"
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  * FROM  " & NomeContabilità & " AS Y "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " (Y.numerotransazione  = B.numerotransazione "
        sql = sql & vbCrLf & " and Y.idsede = B.idsede)"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " Y.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Y.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Y.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & "))) "
        sql = sql & vbCrLf & " AND (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT    C.idconto"
        sql = sql & vbCrLf & " FROM          ContiForfait AS C"
        sql = sql & vbCrLf & " WHERE      c.idconto = b.idconto))"
        sql = sql & vbCrLf & " GROUP BY idprogetto) "
        sql = sql & vbCrLf & "  AS decimal(18, 2))"
        sql = sql & vbCrLf & " END "
        sql = sql & vbCrLf & " AS ImponibileForfait,"
        ' Sum of QuotaForfait over all ContiForfait accounts whose conti row belongs to the
        ' project. It is not limited by currency or year, so every row of a project repeats the
        ' same value. For example, two such accounts with 5 and 2 give 7.00.
        sql = sql & vbCrLf & " CASE WHEN "
        sql = sql & vbCrLf & " (SELECT     SUM(D.QuotaForfait) AS Percen"
        sql = sql & vbCrLf & " FROM          ContiForfait D INNER JOIN"
        sql = sql & vbCrLf & " conti ON D.IDconto = conti.IdConto"
        sql = sql & vbCrLf & " WHERE      "
        ' The link is to progetti.id, not to M, so a project with no movements still gets its
        ' percentage, and every currency and year row of one project shows the same number.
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
        ' The left join keeps every project, including ones with no movements; the WHERE and, when
        ' Anno is given, the EXISTS test then decide which of them stay.
        sql = sql & vbCrLf & " progetti  left JOIN"
        sql = sql & vbCrLf & " " & NomeContabilità & " as M ON M.IdProgetto = progetti.ID"
        ' A second left join, so rows whose currency id has no match in valute are kept with a
        ' null description rather than dropped.
        sql = sql & vbCrLf & " left JOIN valute ON valute.id = M.IDValuta"
        ' A transaction is identified by the pair numerotransazione and idsede. If any of its rows
        ' is posted to the opening account or to either closing account, every row of that
        ' transaction is left out, not only the row on that account. The same test guards every
        ' subquery below. For a project with no movements, M is null and the correlated test
        ' matches nothing, so NOT EXISTS holds and the project keeps a row with zeros.
        sql = sql & vbCrLf & " where (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT  * FROM  " & NomeContabilità & " AS Z "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " (Z.numerotransazione = M.numerotransazione"
        sql = sql & vbCrLf & " and Z.idsede = M.idsede)"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & "))) "
        ' Project 10000001 is left out of all four views; the same test appears in each of them.
        sql = sql & vbCrLf & " and not progetti.id = 10000001 "
        ' The year filter is joined as a literal, so a view built with Anno 2020 keeps that bound
        ' until it is rebuilt. It checks the pair of the current row through M.idprogetto and
        ' m.idValuta.
        If IsNt(Anno) = False Then
            ' Keeps only project and currency pairs with at least one movement in Anno. A project
            ' without movements has a null M.idprogetto, so this test is false for it, and it
            ' drops out whenever Anno is given.
            sql = sql & vbCrLf & " and EXISTS (SELECT N.idprogetto FROM " & NomeContabilità & " as N WHERE YEAR(N.DataTransazione) = " & Anno & " and N.idprogetto =M.idprogetto and n.idValuta = m.idValuta)"
        End If
        ' The GROUP BY must list every non-aggregated column of the SELECT, so a column added
        ' above must be added here too. Grouping by Year(datatransazione) gives one row per
        ' project, currency and year.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " progetti.TitoloBreve, "
        ' The expression must match the SELECT's Year(datatransazione) exactly, because SQL
        ' matches a non-aggregated expression against the GROUP BY by its text.
        sql = sql & vbCrLf & " Year(datatransazione), "
        sql = sql & vbCrLf & " progetti.IdDateStart, "
        sql = sql & vbCrLf & " progetti.IdDateProroga, "
        sql = sql & vbCrLf & " progetti.IdDateEnd, "
        sql = sql & vbCrLf & " progetti.id,"
        sql = sql & vbCrLf & " valute.descrizione,"
        sql = sql & vbCrLf & " M.idValuta,"
        sql = sql & vbCrLf & " M.IDPROGETTO,"
        ' The three quota columns come from progetti and have one value per project, so grouping
        ' by them does not split a project's rows; they are here only so the SELECT may show them.
        sql = sql & vbCrLf & " progetti.QuotaOng , "
        sql = sql & vbCrLf & " progetti.QuotaTerzi, "
        sql = sql & vbCrLf & " progetti.QuotaVal"
        If IsNt(Anno) = False Then
            ' Together with the EXISTS test, this gives one row per year up to and including Anno;
            ' later years are removed. For example, a pair with movements in Anno and in the two
            ' years before it yields three rows. HAVING may use YEAR(M.DataTransazione) because
            ' that expression is in the GROUP BY.
            sql = sql & vbCrLf & " HAVING      (YEAR(M.DataTransazione) < " & Anno & " OR YEAR(M.DataTransazione) = " & Anno & ")"
        End If
        ' If this create fails, the drop above has already removed the view, so
        ' VEstrazioneSpesoProgetti stays absent until a later call succeeds, and the code goes on
        ' to the next view.
        EseguiSqlComm(sql)
        ' The second view is dropped and rebuilt the same way, still under On Error Resume Next.
        sql = "drop view VEstrazioneSpesoEBudget"
        EseguiSqlComm(sql)
        ' Second view: one row per project, currency and year like the first, plus IdStato,
        ' budget, funds sent and received, income and local payments.
        sql = " CREATE VIEW [VEstrazioneSpesoEBudget] AS "
        ' Column order differs from the first view: IdStato comes first and the quotas follow the
        ' forfait columns, so a reader that picks columns by position must follow each view's own
        ' order.
        sql = sql & vbCrLf & " SELECT "
        ' progettiarchivio is left-joined before grouping. More than one archive row for a project
        ' would repeat each movement of M and multiply BudgetRealizzato by that count, so the sums
        ' are right only with one archive row per project.
        sql = sql & vbCrLf & " progettiarchivio.IdStato, "
        sql = sql & vbCrLf & " progetti.TitoloBreve, "
        ' The year is written here as YEAR(M.DataTransazione), and the GROUP BY below uses the
        ' same text.
        sql = sql & vbCrLf & " YEAR(M.DataTransazione) AS Anno,"
        sql = sql & vbCrLf & " progetti.IdDateStart, "
        sql = sql & vbCrLf & " progetti.IdDateEnd, "
        sql = sql & vbCrLf & " progetti.IdDateProroga, "
        sql = sql & vbCrLf & " valute.descrizione,"
        sql = sql & vbCrLf & " M.idValuta,"
        ' Computed as in the first view: 0 for a project with no movements, otherwise the net of
        ' deposits and withdrawals in that year, rounded to two places.
        sql = sql & vbCrLf & " CASE WHEN"
        sql = sql & vbCrLf & " SUM(M.ImportoDepositi - M.ImportoPrelievi)  "
        sql = sql & vbCrLf & " IS NULL THEN 0 ELSE "
        sql = sql & vbCrLf & " CAST(SUM(M.ImportoDepositi - M.ImportoPrelievi)  AS decimal(18, 2))  "
        sql = sql & vbCrLf & " END "
        sql = sql & vbCrLf & " As BudgetRealizzato, "
        ' This copy is bounded to the row's year, like the first view, and leaves out ContiForfait
        ' accounts and opening and closing transactions.
        sql = sql & vbCrLf & " CASE WHEN"
        sql = sql & vbCrLf & " (SELECT  SUM(ImportoDepositi - ImportoPrelievi) AS Expr1"
        sql = sql & vbCrLf & " FROM          " & NomeContabilità & " B"
        sql = sql & vbCrLf & "  WHERE  b.idValuta = M.idValuta and    b.idprogetto = M.idprogetto AND Year(b.datatransazione) = Year(M.datatransazione) "
        sql = sql & vbCrLf & " AND (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT     *"
        sql = sql & vbCrLf & " FROM          " & NomeContabilità & " AS Y"
        sql = sql & vbCrLf & " WHERE      (Y.numerotransazione = B.numerotransazione AND Y.idsede = B.idsede) "
        sql = sql & vbCrLf & " AND ("
        sql = sql & vbCrLf & " y.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " y.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " y.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " ))) AND (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT    C.idconto"
        sql = sql & vbCrLf & " FROM          ContiForfait AS C"
        sql = sql & vbCrLf & " WHERE      c.idconto = b.idconto))"
        sql = sql & vbCrLf & " GROUP BY idprogetto) "
        sql = sql & vbCrLf & " IS NULL THEN 0 ELSE "
        sql = sql & vbCrLf & " cast("
        sql = sql & vbCrLf & " (SELECT     SUM(ImportoDepositi - ImportoPrelievi) AS Expr1"
        sql = sql & vbCrLf & " FROM         " & NomeContabilità & " B"
        sql = sql & vbCrLf & " WHERE     b.idValuta = M.idValuta and    b.idprogetto = M.idprogetto  AND Year(b.datatransazione) = Year(M.datatransazione) AND (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT     *"
        sql = sql & vbCrLf & "   FROM          " & NomeContabilità & " AS Y"
        sql = sql & vbCrLf & "   WHERE      (Y.numerotransazione = B.numerotransazione AND Y.idsede = B.idsede) AND ("
        sql = sql & vbCrLf & " y.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " y.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " y.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " ))) AND (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT    C.idconto"
        sql = sql & vbCrLf & "   FROM          ContiForfait AS C"
        sql = sql & vbCrLf & "   WHERE      c.idconto = b.idconto))"
        sql = sql & vbCrLf & " GROUP BY idprogetto) "
        sql = sql & vbCrLf & "  AS decimal(18, 2)) "
        sql = sql & vbCrLf & " END "
        sql = sql & vbCrLf & " AS ImponibileForfait, "
        ' Same per-project percentage as in the first view, not limited by currency or year.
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
        ' Both the movement's project id and the project id are selected; they are equal on every
        ' row that has movements, and only progetti.id is set on rows without them.
        sql = sql & vbCrLf & " M.idprogetto,progetti.id,"
        sql = sql & vbCrLf & " CASE WHEN"
        ' Inside this subquery, progetti names the inner table, not the outer one, so it is tied
        ' to the current row only through M. Budget is filled only on the row whose currency
        ' equals the project's idValutareport; rows in other currencies get 0. The subquery is not
        ' aggregated, so budgetriepilogo must hold at most one row per project, or reading the
        ' view raises an error.
        sql = sql & vbCrLf & " (SELECT     BudgetEuro as Expr1"
        sql = sql & vbCrLf & " FROM         budgetriepilogo inner join progetti on progetti.id = budgetriepilogo.idprogetto"
        sql = sql & vbCrLf & " WHERE    progetti.idValutareport = M.idValuta and progetti.id = M.idprogetto )"
        sql = sql & vbCrLf & " IS NULL THEN 0 ELSE "
        sql = sql & vbCrLf & " cast("
        sql = sql & vbCrLf & " (SELECT     BudgetEuro as Expr1"
        sql = sql & vbCrLf & " FROM         budgetriepilogo inner join progetti on progetti.id = budgetriepilogo.idprogetto"
        sql = sql & vbCrLf & " WHERE    progetti.idValutareport = M.idValuta and progetti.id = M.idprogetto )"
        sql = sql & vbCrLf & "  AS decimal(18, 2)) "
        sql = sql & vbCrLf & " END "
        sql = sql & vbCrLf & " AS Budget, "
        ' BudgetValuta follows the rule of Budget: it is filled only on the row in the report
        ' currency and reads the BudgetValuta column of the same budgetriepilogo row.
        sql = sql & vbCrLf & " CASE WHEN"
        sql = sql & vbCrLf & " (SELECT     BudgetValuta AS Expr1"
        sql = sql & vbCrLf & " FROM         budgetriepilogo inner join progetti on progetti.id = budgetriepilogo.idprogetto"
        sql = sql & vbCrLf & " WHERE    progetti.idValutareport = M.idValuta and progetti.id = M.idprogetto )"
        sql = sql & vbCrLf & " IS NULL THEN 0 ELSE "
        sql = sql & vbCrLf & " cast("
        sql = sql & vbCrLf & " (SELECT     BudgetValuta AS Expr1"
        sql = sql & vbCrLf & " FROM         budgetriepilogo inner join progetti on progetti.id = budgetriepilogo.idprogetto"
        sql = sql & vbCrLf & " WHERE    progetti.idValutareport = M.idValuta and progetti.id = M.idprogetto )"
        sql = sql & vbCrLf & "  AS decimal(18, 2)) "
        sql = sql & vbCrLf & " END "
        sql = sql & vbCrLf & " AS BudgetValuta "
        ' Funds sent are deposits minus withdrawals on the F_ContoInvii account for the project,
        ' over this row's year and all earlier ones. This is a running total, while
        ' BudgetRealizzato covers only the row's own year.
        sql = sql & vbCrLf & ", CASE WHEN"
        ' Funds sent correlate through progetti.id and M's currency. For example, deposits of
        ' 100.00 in one year and 50.00 in the next on that account give 100.00 on the first year's
        ' row and 150.00 on the second.
        sql = sql & vbCrLf & " (SELECT     SUM(ImportoDepositi - ImportoPrelievi) AS Expr1"
        sql = sql & vbCrLf & "   FROM          " & NomeContabilità & " XX"
        sql = sql & vbCrLf & "       WHERE      xx.idprogetto =progetti.id and xx.idValuta = M.idValuta  "
        sql = sql & vbCrLf & "   AND (XX.idconto = " & F_ContoInvii() & ") "
        ' The two tests together mean "this year or any earlier year". Later years never count, so
        ' each year's row shows the total up to its own year.
        sql = sql & vbCrLf & " AND (Year(xx.datatransazione) = Year(M.datatransazione) or Year(xx.datatransazione) < Year(M.datatransazione))"
        sql = sql & vbCrLf & " and  (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT     *"
        sql = sql & vbCrLf & " FROM          " & NomeContabilità & " AS Z"
        sql = sql & vbCrLf & " WHERE      (Z.numerotransazione = XX.numerotransazione AND Z.idsede = XX.idsede) AND ("
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " ))) "
        sql = sql & vbCrLf & "   ) IS NULL THEN 0 ELSE"
        sql = sql & vbCrLf & "  cast((SELECT     SUM(ImportoDepositi - ImportoPrelievi) AS Expr1"
        sql = sql & vbCrLf & "   FROM          " & NomeContabilità & " XX"
        sql = sql & vbCrLf & "       WHERE      xx.idprogetto =progetti.id and xx.idValuta = M.idValuta  "
        sql = sql & vbCrLf & "   AND (XX.idconto =  " & F_ContoInvii() & ") "
        sql = sql & vbCrLf & " AND (Year(xx.datatransazione) = Year(M.datatransazione) or Year(xx.datatransazione) < Year(M.datatransazione))"
        sql = sql & vbCrLf & " and  (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT     *"
        sql = sql & vbCrLf & " FROM          " & NomeContabilità & " AS Z"
        sql = sql & vbCrLf & " WHERE      (Z.numerotransazione = XX.numerotransazione AND Z.idsede = XX.idsede) AND ("
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " ))) "
        sql = sql & vbCrLf & "   )  AS decimal(18, 2)) END AS FondiInviati    "
        ' Funds received use the opposite sign and match the project through idprogettorendiconto,
        ' not idprogetto. For example, a row on the F_ContoTransfers account with a withdrawal of
        ' 300.00 counts as +300.00.
        sql = sql & vbCrLf & ", CASE WHEN"
        sql = sql & vbCrLf & " (SELECT     SUM(ImportoPrelievi - ImportoDepositi) AS Expr1"
        sql = sql & vbCrLf & "   FROM          " & NomeContabilità & " NN"
        ' A row counts for the project named in idprogettorendiconto, whatever its idprogetto, so
        ' funds received can come from movements booked under another project.
        sql = sql & vbCrLf & "       WHERE      NN.idprogettorendiconto = progetti.id and nn.idValuta = M.idValuta  "
        sql = sql & vbCrLf & "   AND (NN.idconto = " & F_ContoTransfers() & ") "
        sql = sql & vbCrLf & " AND (Year(NN.datatransazione) = Year(M.datatransazione) or Year(NN.datatransazione) < Year(M.datatransazione))"
        sql = sql & vbCrLf & " and  (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT     *"
        sql = sql & vbCrLf & " FROM          " & NomeContabilità & " AS Z"
        sql = sql & vbCrLf & " WHERE      (Z.numerotransazione = nn.numerotransazione AND Z.idsede = nn.idsede) AND ("
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " ))) "
        sql = sql & vbCrLf & "   ) IS NULL THEN 0 ELSE"
        sql = sql & vbCrLf & "  cast((SELECT     SUM(ImportoPrelievi - ImportoDepositi) AS Expr1"
        sql = sql & vbCrLf & "   FROM          " & NomeContabilità & " NN"
        sql = sql & vbCrLf & "       WHERE      NN.idprogettorendiconto = progetti.id and nn.idValuta = M.idValuta  "
        sql = sql & vbCrLf & "   AND (NN.idconto =  " & F_ContoTransfers() & ") "
        sql = sql & vbCrLf & " AND (Year(NN.datatransazione) = Year(M.datatransazione) or Year(NN.datatransazione) < Year(M.datatransazione))"
        sql = sql & vbCrLf & " and  (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT     *"
        sql = sql & vbCrLf & " FROM          " & NomeContabilità & " AS Z"
        sql = sql & vbCrLf & " WHERE      (Z.numerotransazione = nn.numerotransazione AND Z.idsede = nn.idsede) AND ("
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " ))) "
        sql = sql & vbCrLf & "   )  AS decimal(18, 2)) END AS FondiRicevuti    "

        ' The comma before CASE separates this column from FondiRicevuti; the following branch
        ' chooses only the sum expression, and the rest of the subquery is shared.
        sql = sql & vbCrLf & ", CASE WHEN"
        ' When the lower-cased company name matches this pattern, income sums withdrawals only and
        ' deposits are ignored. A row with a deposit of 50.00 and a withdrawal of 200.00 then adds
        ' 200.00 instead of 150.00. LCase makes the match independent of the case of the stored
        ' name. The same test is repeated for the second copy below and in the later views, and
        ' all copies must stay alike.
        If LCase(ApriDbSede.Nome_Azienda) Like "*evdarex*" Then
            sql = sql & vbCrLf & " (SELECT     SUM(ImportoPrelievi) AS Expr1"
        Else
            sql = sql & vbCrLf & " (SELECT     SUM(ImportoPrelievi - ImportoDepositi) AS Expr1"
        End If
        sql = sql & vbCrLf & "   FROM          " & NomeContabilità & " NN"
        sql = sql & vbCrLf & "       WHERE      NN.idprogettorendiconto = progetti.id and nn.idValuta = M.idValuta  "
        ' Income selects rows by group through idgruppo, not by a single account. Like funds
        ' received, it is tied to the project through idprogettorendiconto.
        sql = sql & vbCrLf & "   AND (NN.idgruppo = " & Id_GruppoIntroiti() & ") "
        ' Income uses the same running bound as funds sent and received, so it is cumulative up to
        ' the row's year.
        sql = sql & vbCrLf & " AND (Year(NN.datatransazione) = Year(M.datatransazione) or Year(NN.datatransazione) < Year(M.datatransazione))"
        sql = sql & vbCrLf & " and  (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT     *"
        sql = sql & vbCrLf & " FROM          " & NomeContabilità & " AS Z"
        sql = sql & vbCrLf & " WHERE      (Z.numerotransazione = nn.numerotransazione AND Z.idsede = nn.idsede) AND ("
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " ))) "
        sql = sql & vbCrLf & "   ) IS NULL THEN 0 ELSE "
        If LCase(ApriDbSede.Nome_Azienda) Like "*evdarex*" Then
            sql = sql & vbCrLf & "  cast((SELECT     SUM(ImportoPrelievi) AS Expr1"
        Else
            sql = sql & vbCrLf & "  cast((SELECT     SUM(ImportoPrelievi - ImportoDepositi) AS Expr1"
        End If
        sql = sql & vbCrLf & "   FROM          " & NomeContabilità & " NN"
        sql = sql & vbCrLf & "       WHERE      NN.idprogettorendiconto = progetti.id and nn.idValuta = M.idValuta  "
        sql = sql & vbCrLf & "   AND (NN.idgruppo = " & Id_GruppoIntroiti() & ") "
        sql = sql & vbCrLf & " AND (Year(NN.datatransazione) = Year(M.datatransazione) or Year(NN.datatransazione) < Year(M.datatransazione))"
        sql = sql & vbCrLf & " and  (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT     *"
        sql = sql & vbCrLf & " FROM          " & NomeContabilità & " AS Z"
        sql = sql & vbCrLf & " WHERE      (Z.numerotransazione = nn.numerotransazione AND Z.idsede = nn.idsede) AND ("
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " ))) "
        sql = sql & vbCrLf & "   )  AS decimal(18, 2)) END AS Introiti    "
        ' There is no CASE here, so PagatoLoco is null rather than 0 when nothing matches. The
        ' FROM and WHERE come from StringaLocoTuttiValuta and must use the alias vv. That text is
        ' appended without a line break, right after the trailing space of the previous piece.
        sql = sql & vbCrLf & ", cast ((select sum(vv.ImportoDepositi-"
        sql = sql & vbCrLf & " VV.Importoprelievi) as expr2 "
        ' No argument is passed, so the text returned cannot depend on Anno or on the row except
        ' through columns it names itself. It is joined after expr2 with no line break.
        sql = sql & StringaLocoTuttiValuta()
        sql = sql & vbCrLf & ")  AS decimal(18, 2)) as PagatoLoco"
        ' The FROM list has one more left join than the first view, to progettiarchivio, which
        ' supplies IdStato.
        sql = sql & vbCrLf & " FROM  "
        sql = sql & vbCrLf & "    progetti"
        sql = sql & vbCrLf & "    left JOIN"
        sql = sql & vbCrLf & "    " & NomeContabilità & " M ON M.IdProgetto = progetti.ID"
        sql = sql & vbCrLf & "    left JOIN"
        ' With no archive row, IdStato is null on that project's rows; with several, the rows are
        ' repeated, as the comment on IdStato explains.
        sql = sql & vbCrLf & "    progettiarchivio ON progettiarchivio.IdProgetto = progetti.ID"
        sql = sql & vbCrLf & "    left JOIN"
        sql = sql & vbCrLf & "    valute ON valute.id = M.IDValuta"
        sql = sql & vbCrLf & " WHERE     "
        ' The same test on the transaction pair as in the first view removes opening and closing
        ' transactions from M before grouping.
        sql = sql & vbCrLf & " (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT     *"
        sql = sql & vbCrLf & " FROM          " & NomeContabilità & " AS Z"
        sql = sql & vbCrLf & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede) AND ("
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " ))) "
        sql = sql & vbCrLf & " AND "
        ' This is the same project exclusion as in the first view, written as NOT (...) in
        ' parentheses. It has the same meaning.
        sql = sql & vbCrLf & " (NOT (progetti.id = 10000001))"
        If IsNt(Anno) = False Then
            ' Same check as in the first view: it keeps a pair only when at least one movement of
            ' that project and currency falls in Anno.
            sql = sql & vbCrLf & " and EXISTS (SELECT N.idprogetto FROM " & NomeContabilità & " as N WHERE YEAR(N.DataTransazione) = " & Anno & " and N.idprogetto =M.idprogetto and n.idValuta = m.idValuta)"
        End If
        ' The GROUP BY must also list progettiarchivio.IdStato, because the SELECT shows it
        ' without an aggregate.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " progetti.TitoloBreve, "
        sql = sql & vbCrLf & " YEAR(M.DataTransazione), "
        sql = sql & vbCrLf & " progetti.IdDateStart, "
        sql = sql & vbCrLf & " progetti.IdDateProroga, "
        sql = sql & vbCrLf & " progetti.IdDateEnd, "
        sql = sql & vbCrLf & " M.idprogetto,progetti.id,"
        sql = sql & vbCrLf & " valute.descrizione,"
        sql = sql & vbCrLf & " M.idValuta,"
        sql = sql & vbCrLf & " progetti.QuotaOng , "
        sql = sql & vbCrLf & " progetti.QuotaTerzi, "
        sql = sql & vbCrLf & " progetti.QuotaVal, "
        sql = sql & vbCrLf & " progettiarchivio.IdStato"
        If IsNt(Anno) = False Then
            ' When Anno is 2020 the clause reads YEAR(...) < 2020 OR YEAR(...) = 2020, keeping
            ' 2020 and every earlier year's row of a pair that has a 2020 movement.
            sql = sql & vbCrLf & " HAVING      (YEAR(M.DataTransazione) < " & Anno & " OR YEAR(M.DataTransazione) = " & Anno & ")"
        End If
        ' From here on, errors jump to errore, whose Resume Next continues at the statement after
        ' the one that failed. The remaining drops and creates therefore still run, and no error
        ' leaves this method.
        On Error GoTo errore
        ' This create is the first statement covered by the errore handler; a failure here resumes
        ' at the drop that follows.
        EseguiSqlComm(sql)
        ' The third view's drop is covered by the handler, so a missing view only sends control
        ' through errore and back.
        sql = "drop view VEstrazioneSpesoEBudgetTotale"
        EseguiSqlComm(sql)
        ' Third view: totals per project and currency over all years, without a year column.
        sql = " CREATE VIEW [VEstrazioneSpesoEBudgetTotale] AS "
        ' No year column is selected, and the GROUP BY below has none, so each project and
        ' currency pair gives one row that holds all of its years.
        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & " progettiarchivio.IdStato, "
        sql = sql & vbCrLf & " progetti.TitoloBreve, "
        sql = sql & vbCrLf & " progetti.IdDateStart, "
        sql = sql & vbCrLf & " progetti.IdDateEnd, "
        sql = sql & vbCrLf & " progetti.IdDateProroga, "
        ' The sum is not split by year, so it totals every kept movement of the pair; with Anno
        ' given, the WHERE first drops movements after Anno.
        sql = sql & vbCrLf & " CASE WHEN"
        sql = sql & vbCrLf & " SUM(M.ImportoDepositi - M.ImportoPrelievi)  "
        sql = sql & vbCrLf & " IS NULL THEN 0 ELSE "
        sql = sql & vbCrLf & " CAST(SUM(M.ImportoDepositi - M.ImportoPrelievi)  AS decimal(18, 2))  "
        sql = sql & vbCrLf & " END "
        sql = sql & vbCrLf & " As BudgetRealizzato, "
        sql = sql & vbCrLf & " CASE WHEN"
        sql = sql & vbCrLf & " (SELECT  SUM(ImportoDepositi - ImportoPrelievi) AS Expr1"
        sql = sql & vbCrLf & " FROM          " & NomeContabilità & " B"
        ' Unlike the first two views, the subqueries in this view have no year bound.
        ' ImponibileForfait, FondiInviati, FondiRicevuti and Introiti cover every year even when
        ' Anno is given, while BudgetRealizzato is limited by the year filter in the WHERE below.
        sql = sql & vbCrLf & "  WHERE      b.idprogetto =progetti.id and b.idValuta = M.idValuta   "
        sql = sql & vbCrLf & " AND (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT     *"
        sql = sql & vbCrLf & " FROM          " & NomeContabilità & " AS Y"
        sql = sql & vbCrLf & " WHERE      (Y.numerotransazione = B.numerotransazione AND Y.idsede = B.idsede) "
        sql = sql & vbCrLf & " AND ("
        sql = sql & vbCrLf & " y.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " y.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " y.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " ))) AND (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT    C.idconto"
        sql = sql & vbCrLf & " FROM          ContiForfait AS C"
        sql = sql & vbCrLf & " WHERE      c.idconto = b.idconto))"
        sql = sql & vbCrLf & " GROUP BY idprogetto) "
        sql = sql & vbCrLf & " IS NULL THEN 0 ELSE "
        sql = sql & vbCrLf & " cast("
        ' This second copy also drops the year test, so it matches the first copy, which the CASE
        ' needs.
        sql = sql & vbCrLf & " (SELECT     SUM(ImportoDepositi - ImportoPrelievi) AS Expr1"
        sql = sql & vbCrLf & " FROM         " & NomeContabilità & " B"
        sql = sql & vbCrLf & " WHERE     b.idprogetto =progetti.id and b.idValuta = M.idValuta  AND (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT     *"
        sql = sql & vbCrLf & "   FROM          " & NomeContabilità & " AS Y"
        sql = sql & vbCrLf & "   WHERE      (Y.numerotransazione = B.numerotransazione AND Y.idsede = B.idsede) AND ("
        sql = sql & vbCrLf & " y.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " y.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " y.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " ))) AND (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT    C.idconto"
        sql = sql & vbCrLf & "   FROM          ContiForfait AS C"
        sql = sql & vbCrLf & "   WHERE      c.idconto = b.idconto))"
        sql = sql & vbCrLf & " GROUP BY idprogetto) "
        sql = sql & vbCrLf & "  AS decimal(18, 2)) "
        sql = sql & vbCrLf & " END "
        sql = sql & vbCrLf & " AS ImponibileForfait, "
        ' The percentage has no year or currency bound in any of the four views, so it reads the
        ' same in all of them.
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
        ' The budget rule is the same as in the second view: it is filled only for the project's
        ' report currency.
        sql = sql & vbCrLf & " CASE WHEN"
        sql = sql & vbCrLf & " (SELECT     BudgetEuro as Expr1"
        sql = sql & vbCrLf & " FROM         budgetriepilogo inner join progetti on progetti.id = budgetriepilogo.idprogetto"
        sql = sql & vbCrLf & " WHERE    progetti.idValutareport = M.idValuta and progetti.id = M.idprogetto )"
        sql = sql & vbCrLf & " IS NULL THEN 0 ELSE "
        sql = sql & vbCrLf & " cast("
        sql = sql & vbCrLf & " (SELECT     BudgetEuro as Expr1"
        sql = sql & vbCrLf & " FROM         budgetriepilogo inner join progetti on progetti.id = budgetriepilogo.idprogetto"
        sql = sql & vbCrLf & " WHERE    progetti.idValutareport = M.idValuta and progetti.id = M.idprogetto )"
        sql = sql & vbCrLf & "  AS decimal(18, 2)) "
        sql = sql & vbCrLf & " END "
        sql = sql & vbCrLf & " AS Budget, "
        sql = sql & vbCrLf & " CASE WHEN"
        sql = sql & vbCrLf & " (SELECT     BudgetValuta AS Expr1"
        sql = sql & vbCrLf & " FROM         budgetriepilogo inner join progetti on progetti.id = budgetriepilogo.idprogetto"
        sql = sql & vbCrLf & " WHERE    progetti.idValutareport = M.idValuta and progetti.id = M.idprogetto )"
        sql = sql & vbCrLf & " IS NULL THEN 0 ELSE "
        sql = sql & vbCrLf & " cast("
        sql = sql & vbCrLf & " (SELECT     BudgetValuta AS Expr1"
        sql = sql & vbCrLf & " FROM         budgetriepilogo inner join progetti on progetti.id = budgetriepilogo.idprogetto"
        sql = sql & vbCrLf & " WHERE    progetti.idValutareport = M.idValuta and progetti.id = M.idprogetto )"
        sql = sql & vbCrLf & "  AS decimal(18, 2)) "
        sql = sql & vbCrLf & " END "
        sql = sql & vbCrLf & " AS BudgetValuta "
        ' The year test is missing here, so funds sent cover every year even when Anno is given
        ' and BudgetRealizzato is bounded.
        sql = sql & vbCrLf & ", CASE WHEN"
        sql = sql & vbCrLf & " (SELECT     SUM(ImportoDepositi - ImportoPrelievi) AS Expr1"
        sql = sql & vbCrLf & "   FROM          " & NomeContabilità & " XX"
        sql = sql & vbCrLf & "       WHERE      xx.idprogetto =progetti.id and xx.idValuta = M.idValuta  "
        sql = sql & vbCrLf & "   AND (XX.idconto = " & F_ContoInvii() & ") "
        sql = sql & vbCrLf & " and  (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT     *"
        sql = sql & vbCrLf & " FROM          " & NomeContabilità & " AS Z"
        sql = sql & vbCrLf & " WHERE      (Z.numerotransazione = XX.numerotransazione AND Z.idsede = XX.idsede) AND ("
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " ))) "
        sql = sql & vbCrLf & "   ) IS NULL THEN 0 ELSE cast"
        sql = sql & vbCrLf & " ((SELECT     SUM(ImportoDepositi - ImportoPrelievi) AS Expr1"
        sql = sql & vbCrLf & "   FROM          " & NomeContabilità & " XX"
        sql = sql & vbCrLf & "       WHERE      xx.idprogetto =progetti.id and xx.idValuta = M.idValuta  "
        sql = sql & vbCrLf & "   AND (XX.idconto =  " & F_ContoInvii() & ") "
        sql = sql & vbCrLf & " and  (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT     *"
        sql = sql & vbCrLf & " FROM          " & NomeContabilità & " AS Z"
        sql = sql & vbCrLf & " WHERE      (Z.numerotransazione = XX.numerotransazione AND Z.idsede = XX.idsede) AND ("
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " ))) "
        sql = sql & vbCrLf & "   )  AS decimal(18, 2)) END AS FondiInviati    "
        ' Funds received, like funds sent, have no year bound in this view.
        sql = sql & vbCrLf & ", CASE WHEN"
        sql = sql & vbCrLf & " (SELECT     SUM(ImportoPrelievi - ImportoDepositi) AS Expr1"
        sql = sql & vbCrLf & "   FROM          " & NomeContabilità & " NN"
        sql = sql & vbCrLf & "       WHERE      NN.idprogettorendiconto = progetti.id and nn.idValuta = M.idValuta  "
        sql = sql & vbCrLf & "   AND (NN.idconto = " & F_ContoTransfers() & ") "
        sql = sql & vbCrLf & " and  (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT     *"
        sql = sql & vbCrLf & " FROM          " & NomeContabilità & " AS Z"
        sql = sql & vbCrLf & " WHERE      (Z.numerotransazione = nn.numerotransazione AND Z.idsede = nn.idsede) AND ("
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " ))) "
        sql = sql & vbCrLf & "   ) IS NULL THEN 0 ELSE"
        sql = sql & vbCrLf & "  cast((SELECT     SUM(ImportoPrelievi - ImportoDepositi) AS Expr1"
        sql = sql & vbCrLf & "   FROM          " & NomeContabilità & " NN"
        sql = sql & vbCrLf & "       WHERE      NN.idprogettorendiconto = progetti.id and nn.idValuta = M.idValuta  "
        sql = sql & vbCrLf & "   AND (NN.idconto =  " & F_ContoTransfers() & ") "
        sql = sql & vbCrLf & " and  (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT     *"
        sql = sql & vbCrLf & " FROM          " & NomeContabilità & " AS Z"
        sql = sql & vbCrLf & " WHERE      (Z.numerotransazione = nn.numerotransazione AND Z.idsede = nn.idsede) AND ("
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " ))) "
        sql = sql & vbCrLf & "   )  AS decimal(18, 2)) END AS FondiRicevuti    "
        ' The company-name test chooses the income sum as in the second view; both copies below
        ' must follow it.
        sql = sql & vbCrLf & ", CASE WHEN"
        If LCase(ApriDbSede.Nome_Azienda) Like "*evdarex*" Then
            sql = sql & vbCrLf & " (SELECT     SUM(ImportoPrelievi) AS Expr1"
        Else
            sql = sql & vbCrLf & " (SELECT     SUM(ImportoPrelievi - ImportoDepositi) AS Expr1"
        End If
        sql = sql & vbCrLf & "   FROM          " & NomeContabilità & " NN"
        sql = sql & vbCrLf & "       WHERE      NN.idprogettorendiconto = progetti.id and nn.idValuta = M.idValuta  "
        sql = sql & vbCrLf & "   AND (NN.idgruppo = " & Id_GruppoIntroiti() & ") "
        sql = sql & vbCrLf & " and  (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT     *"
        sql = sql & vbCrLf & " FROM          " & NomeContabilità & " AS Z"
        sql = sql & vbCrLf & " WHERE      (Z.numerotransazione = nn.numerotransazione AND Z.idsede = nn.idsede) AND ("
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " ))) "
        sql = sql & vbCrLf & "   ) IS NULL THEN 0 ELSE"
        If LCase(ApriDbSede.Nome_Azienda) Like "*evdarex*" Then
            sql = sql & vbCrLf & "  cast((SELECT     SUM(ImportoPrelievi) AS Expr1"
        Else
            sql = sql & vbCrLf & "  cast((SELECT     SUM(ImportoPrelievi - ImportoDepositi) AS Expr1"
        End If
        sql = sql & vbCrLf & "   FROM          " & NomeContabilità & " NN"
        sql = sql & vbCrLf & "       WHERE      NN.idprogettorendiconto = progetti.id and nn.idValuta = M.idValuta  "
        sql = sql & vbCrLf & "   AND (NN.idgruppo = " & Id_GruppoIntroiti() & ") "
        sql = sql & vbCrLf & " and  (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT     *"
        sql = sql & vbCrLf & " FROM          " & NomeContabilità & " AS Z"
        sql = sql & vbCrLf & " WHERE      (Z.numerotransazione = nn.numerotransazione AND Z.idsede = nn.idsede) AND ("
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " ))) "
        sql = sql & vbCrLf & "   )  AS decimal(18, 2)) END AS Introiti    "
        ' PagatoLoco here is built from StringaLocoTuttiTotaleValuta, not StringaLocoTuttiValuta,
        ' so the two views get their FROM and WHERE text from different functions.
        sql = sql & vbCrLf & ", cast ((select sum(vv.ImportoDepositi-"
        sql = sql & vbCrLf & " VV.Importoprelievi) as expr2 "
        ' StringaLocoTuttiTotaleValuta supplies the FROM and WHERE here, under the same rule that
        ' it must use the alias vv.
        sql = sql & StringaLocoTuttiTotaleValuta()
        sql = sql & vbCrLf & ")  AS decimal(18, 2)) as PagatoLoco"
        ' The FROM is the second view's, with the valute and progettiarchivio joins swapped; left
        ' joins on separate keys give the same rows in either order.
        sql = sql & vbCrLf & " FROM  "
        sql = sql & vbCrLf & "    progetti"
        sql = sql & vbCrLf & "    left JOIN"
        sql = sql & vbCrLf & "    " & NomeContabilità & " M ON M.IdProgetto = progetti.ID"
        sql = sql & vbCrLf & "    left JOIN"
        ' The ON condition is written the other way round, M.IdValuta = valute.ID, which is the
        ' same test.
        sql = sql & vbCrLf & "    valute ON M.IdValuta = valute.ID"
        sql = sql & vbCrLf & "    left JOIN"
        sql = sql & vbCrLf & "    progettiarchivio ON progettiarchivio.IdProgetto = progetti.ID"
        sql = sql & vbCrLf & " WHERE     "
        ' The opening and closing exclusion on M is the same as in the earlier views.
        sql = sql & vbCrLf & " (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT     *"
        sql = sql & vbCrLf & " FROM          " & NomeContabilità & " AS Z"
        sql = sql & vbCrLf & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede) AND ("
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " ))) "
        sql = sql & vbCrLf & " AND "
        sql = sql & vbCrLf & " (NOT (progetti.id = 10000001))"
        If IsNt(Anno) = False Then
            ' This check names progetti.id where the earlier views use M.idprogetto. On rows with
            ' movements the two are equal; on a project without movements, M.idValuta is null, so
            ' the check fails and the project drops out.
            sql = sql & vbCrLf & " and EXISTS (SELECT N.idprogetto FROM " & NomeContabilità & " as N WHERE YEAR(N.DataTransazione) = " & Anno & " and N.idprogetto =progetti.id and n.idValuta = M.idValuta )"
        End If
        ' The Anno filter goes in the WHERE here because the year is not grouped in this view. It
        ' removes movements after Anno before BudgetRealizzato is summed.
        If IsNt(Anno) = False Then sql = sql & vbCrLf & " and      (YEAR(M.DataTransazione) < " & Anno & " OR YEAR(M.DataTransazione) = " & Anno & ")"

        ' With year gone from the GROUP BY, one pair's movements in many years collapse into one
        ' row.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " progetti.TitoloBreve, "
        sql = sql & vbCrLf & " progetti.IdDateStart, "
        sql = sql & vbCrLf & " progetti.IdDateProroga, "
        sql = sql & vbCrLf & " progetti.IdDateEnd, "
        sql = sql & vbCrLf & " valute.descrizione,"
        sql = sql & vbCrLf & " M.idValuta,"
        sql = sql & vbCrLf & " M.idprogetto,progetti.id,"
        sql = sql & vbCrLf & " progetti.QuotaOng , "
        sql = sql & vbCrLf & " progetti.QuotaTerzi, "
        sql = sql & vbCrLf & " progetti.QuotaVal, "
        sql = sql & vbCrLf & " progettiarchivio.IdStato"
        ' A failed create goes to errore and resumes at the fourth drop, so the fourth view is
        ' still attempted.
        EseguiSqlComm(sql)
        ' The fourth view's drop is made before Anno may be replaced, so it runs whether or not a
        ' year was given.
        sql = "drop view VEstrazioneSpesoEBudgetTotaleAnno"
        EseguiSqlComm(sql)
        ' Anno is ByRef, so when it is replaced here the caller's variable holds the current year
        ' after the call returns. From here on Anno always holds a year. The Anno tests at the end
        ' of this view see the replaced value, not the one passed in.
        If IsNt(Anno) Then Anno = Year(Today)
        ' Fourth view: per project and currency, cumulative through Anno, with Anno stored as a
        ' constant column.
        sql = " CREATE VIEW [VEstrazioneSpesoEBudgetTotaleAnno] AS "
        ' No vbCrLf follows, so the next piece, the Anno literal, goes onto this same line of the
        ' SQL.
        sql = sql & vbCrLf & " SELECT "
        ' Anno is written as a number literal directly after " SELECT ", which already ends in a
        ' space.
        sql = sql & Anno & " as Anno, "
        sql = sql & vbCrLf & " progettiarchivio.IdStato, "
        sql = sql & vbCrLf & " progetti.TitoloBreve, "
        sql = sql & vbCrLf & " progetti.IdDateStart, "
        sql = sql & vbCrLf & " progetti.IdDateEnd, "
        sql = sql & vbCrLf & " progetti.IdDateProroga, "
        sql = sql & vbCrLf & " valute.descrizione, "
        sql = sql & vbCrLf & " M.idValuta, "
        ' This sum is bounded by the Anno test in the WHERE below, which runs after Anno may have
        ' been replaced.
        sql = sql & vbCrLf & " CASE WHEN"
        sql = sql & vbCrLf & " SUM(M.ImportoDepositi - M.ImportoPrelievi)  "
        sql = sql & vbCrLf & " IS NULL THEN 0 ELSE "
        sql = sql & vbCrLf & " CAST(SUM(M.ImportoDepositi - M.ImportoPrelievi)  AS decimal(18, 2))  "
        sql = sql & vbCrLf & " END "
        sql = sql & vbCrLf & " As BudgetRealizzato, "
        sql = sql & vbCrLf & " CASE WHEN"
        sql = sql & vbCrLf & " (SELECT  SUM(ImportoDepositi - ImportoPrelievi) AS Expr1"
        sql = sql & vbCrLf & " FROM          " & NomeContabilità & " B"
        sql = sql & vbCrLf & "  WHERE      b.idprogetto =progetti.id and b.idValuta = M.idValuta   "
        ' In VB, + binds tighter than &, so Anno + 1 is computed as a number before it is joined
        ' into the text. "year < Anno + 1" keeps every year up to and including Anno, and each
        ' subquery in this view carries the same bound.
        sql = sql & vbCrLf & " AND (year(b.datatransazione) <" & Anno + 1 & ")"
        sql = sql & vbCrLf & " AND (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT     *"
        sql = sql & vbCrLf & " FROM          " & NomeContabilità & " AS Y"
        sql = sql & vbCrLf & " WHERE      (Y.numerotransazione = B.numerotransazione AND Y.idsede = B.idsede) "
        sql = sql & vbCrLf & " AND ("
        sql = sql & vbCrLf & " y.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " y.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " y.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " ))) AND (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT    C.idconto"
        sql = sql & vbCrLf & " FROM          ContiForfait AS C"
        sql = sql & vbCrLf & " WHERE      c.idconto = b.idconto))"
        sql = sql & vbCrLf & " GROUP BY idprogetto) "
        sql = sql & vbCrLf & " IS NULL THEN 0 ELSE "
        sql = sql & vbCrLf & " cast("
        sql = sql & vbCrLf & " (SELECT     SUM(ImportoDepositi - ImportoPrelievi) AS Expr1"
        sql = sql & vbCrLf & " FROM         " & NomeContabilità & " B"
        sql = sql & vbCrLf & " WHERE     b.idprogetto =progetti.id and b.idValuta = M.idValuta  "
        ' The second copy repeats the same bound, so the null test and the cast see the same rows.
        sql = sql & vbCrLf & " AND (year(b.datatransazione) <" & Anno + 1 & ")"
        sql = sql & vbCrLf & " AND (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT     *"
        sql = sql & vbCrLf & "   FROM          " & NomeContabilità & " AS Y"
        sql = sql & vbCrLf & "   WHERE      (Y.numerotransazione = B.numerotransazione AND Y.idsede = B.idsede) "
        sql = sql & vbCrLf & " AND ("
        sql = sql & vbCrLf & " y.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " y.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " y.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " ))) AND (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT    C.idconto"
        sql = sql & vbCrLf & "   FROM          ContiForfait AS C"
        sql = sql & vbCrLf & "   WHERE      c.idconto = b.idconto))"
        sql = sql & vbCrLf & " GROUP BY idprogetto) "
        sql = sql & vbCrLf & "  AS decimal(18, 2)) "
        sql = sql & vbCrLf & " END "
        sql = sql & vbCrLf & " AS ImponibileForfait, "
        ' The percentage has no Anno bound here either, unlike every other subquery in this view.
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
        ' The budget values carry no year bound, so they are the same whatever Anno is.
        sql = sql & vbCrLf & " CASE WHEN"
        sql = sql & vbCrLf & " (SELECT     BudgetEuro as Expr1"
        sql = sql & vbCrLf & " FROM         budgetriepilogo inner join progetti on progetti.id = budgetriepilogo.idprogetto"
        sql = sql & vbCrLf & " WHERE    progetti.idValutareport = M.idValuta and progetti.id = M.idprogetto )"
        sql = sql & vbCrLf & " IS NULL THEN 0 ELSE "
        sql = sql & vbCrLf & " cast("
        sql = sql & vbCrLf & " (SELECT     BudgetEuro as Expr1"
        sql = sql & vbCrLf & " FROM         budgetriepilogo inner join progetti on progetti.id = budgetriepilogo.idprogetto"
        sql = sql & vbCrLf & " WHERE    progetti.idValutareport = M.idValuta and progetti.id = M.idprogetto )"
        sql = sql & vbCrLf & "  AS decimal(18, 2)) "
        sql = sql & vbCrLf & " END "
        sql = sql & vbCrLf & " AS Budget, "
        sql = sql & vbCrLf & " CASE WHEN"
        sql = sql & vbCrLf & " (SELECT     BudgetValuta AS Expr1"
        sql = sql & vbCrLf & " FROM         budgetriepilogo inner join progetti on progetti.id = budgetriepilogo.idprogetto"
        sql = sql & vbCrLf & " WHERE    progetti.idValutareport = M.idValuta and progetti.id = M.idprogetto )"
        sql = sql & vbCrLf & " IS NULL THEN 0 ELSE "
        sql = sql & vbCrLf & " cast("
        sql = sql & vbCrLf & " (SELECT     BudgetValuta AS Expr1"
        sql = sql & vbCrLf & " FROM         budgetriepilogo inner join progetti on progetti.id = budgetriepilogo.idprogetto"
        sql = sql & vbCrLf & " WHERE    progetti.idValutareport = M.idValuta and progetti.id = M.idprogetto)"
        sql = sql & vbCrLf & "  AS decimal(18, 2)) "
        sql = sql & vbCrLf & " END "
        sql = sql & vbCrLf & " AS BudgetValuta "
        ' With Anno 2020 the bound reads year(...) <2021, so funds sent total every year up to and
        ' including 2020.
        sql = sql & vbCrLf & ", CASE WHEN"
        sql = sql & vbCrLf & " (SELECT     SUM(ImportoDepositi - ImportoPrelievi) AS Expr1"
        sql = sql & vbCrLf & "   FROM          " & NomeContabilità & " XX"
        sql = sql & vbCrLf & "       WHERE      xx.idprogetto =progetti.id and xx.idValuta = M.idValuta  "
        ' The year bound comes before the account test here but after it in FondiRicevuti; the
        ' order inside an AND list does not change the result.
        sql = sql & vbCrLf & " AND (year(xx.datatransazione) <" & Anno + 1 & ")"
        sql = sql & vbCrLf & " AND (XX.idconto = " & F_ContoInvii() & ") "
        sql = sql & vbCrLf & " and  (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT     *"
        sql = sql & vbCrLf & " FROM          " & NomeContabilità & " AS Z"
        sql = sql & vbCrLf & " WHERE      (Z.numerotransazione = XX.numerotransazione AND Z.idsede = XX.idsede) AND ("
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " ))) "
        sql = sql & vbCrLf & "   ) IS NULL THEN 0 ELSE cast"
        sql = sql & vbCrLf & " ((SELECT     SUM(ImportoDepositi - ImportoPrelievi) AS Expr1"
        sql = sql & vbCrLf & "   FROM          " & NomeContabilità & " XX"
        sql = sql & vbCrLf & "       WHERE      xx.idprogetto =progetti.id and xx.idValuta = M.idValuta  "
        sql = sql & vbCrLf & " AND (year(xx.datatransazione) <" & Anno + 1 & ")"
        sql = sql & vbCrLf & " AND (XX.idconto =  " & F_ContoInvii() & ") "
        sql = sql & vbCrLf & " and  (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT     *"
        sql = sql & vbCrLf & " FROM          " & NomeContabilità & " AS Z"
        sql = sql & vbCrLf & " WHERE      (Z.numerotransazione = XX.numerotransazione AND Z.idsede = XX.idsede) AND ("
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " ))) "
        sql = sql & vbCrLf & "   )  AS decimal(18, 2)) END AS FondiInviati    "
        ' Funds received use the same bound; with Anno 2020 they count 2020 and earlier.
        sql = sql & vbCrLf & ", CASE WHEN"
        sql = sql & vbCrLf & " (SELECT     SUM(ImportoPrelievi - ImportoDepositi) AS Expr1"
        sql = sql & vbCrLf & "   FROM          " & NomeContabilità & " NN"
        sql = sql & vbCrLf & "       WHERE      NN.idprogettorendiconto = progetti.id and nn.idValuta = M.idValuta  "
        sql = sql & vbCrLf & "   AND (NN.idconto = " & F_ContoTransfers() & ") "
        sql = sql & vbCrLf & " AND (year(NN.datatransazione) <" & Anno + 1 & ")"
        sql = sql & vbCrLf & " and  (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT     *"
        sql = sql & vbCrLf & " FROM          " & NomeContabilità & " AS Z"
        sql = sql & vbCrLf & " WHERE      (Z.numerotransazione = nn.numerotransazione AND Z.idsede = nn.idsede) AND ("
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " ))) "
        sql = sql & vbCrLf & "   ) IS NULL THEN 0 ELSE"
        sql = sql & vbCrLf & "  cast((SELECT     SUM(ImportoPrelievi - ImportoDepositi) AS Expr1"
        sql = sql & vbCrLf & "   FROM          " & NomeContabilità & " NN"
        sql = sql & vbCrLf & "       WHERE      NN.idprogettorendiconto = progetti.id and nn.idValuta = M.idValuta  "
        sql = sql & vbCrLf & " AND (year(NN.datatransazione) <" & Anno + 1 & ")"
        sql = sql & vbCrLf & "   AND (NN.idconto =  " & F_ContoTransfers() & ") "
        sql = sql & vbCrLf & " and  (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT     *"
        sql = sql & vbCrLf & " FROM          " & NomeContabilità & " AS Z"
        sql = sql & vbCrLf & " WHERE      (Z.numerotransazione = nn.numerotransazione AND Z.idsede = nn.idsede) AND ("
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " ))) "
        sql = sql & vbCrLf & "   )  AS decimal(18, 2)) END AS FondiRicevuti    "
        ' The income CASE repeats the company-name choice and the Anno bound in both copies.
        sql = sql & vbCrLf & ", CASE WHEN"
        If LCase(ApriDbSede.Nome_Azienda) Like "*evdarex*" Then
            sql = sql & vbCrLf & " (SELECT     SUM(ImportoPrelievi) AS Expr1"
        Else
            sql = sql & vbCrLf & " (SELECT     SUM(ImportoPrelievi - ImportoDepositi) AS Expr1"
        End If
        sql = sql & vbCrLf & "   FROM          " & NomeContabilità & " NN"
        sql = sql & vbCrLf & "       WHERE      NN.idprogettorendiconto = progetti.id and nn.idValuta = M.idValuta  "
        sql = sql & vbCrLf & " AND (year(NN.datatransazione) <" & Anno + 1 & ")"
        sql = sql & vbCrLf & "   AND (NN.idgruppo = " & Id_GruppoIntroiti() & ") "
        sql = sql & vbCrLf & " and  (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT     *"
        sql = sql & vbCrLf & " FROM          " & NomeContabilità & " AS Z"
        sql = sql & vbCrLf & " WHERE      (Z.numerotransazione = nn.numerotransazione AND Z.idsede = nn.idsede) AND ("
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " ))) "
        sql = sql & vbCrLf & "   ) IS NULL THEN 0 ELSE"
        If LCase(ApriDbSede.Nome_Azienda) Like "*evdarex*" Then
            sql = sql & vbCrLf & "  cast((SELECT     SUM(ImportoPrelievi) AS Expr1"
        Else
            sql = sql & vbCrLf & "  cast((SELECT     SUM(ImportoPrelievi - ImportoDepositi) AS Expr1"
        End If
        sql = sql & vbCrLf & "   FROM          " & NomeContabilità & " NN"
        sql = sql & vbCrLf & "       WHERE      NN.idprogettorendiconto = progetti.id and nn.idValuta = M.idValuta  "
        sql = sql & vbCrLf & " AND (year(NN.datatransazione) <" & Anno + 1 & ")"
        sql = sql & vbCrLf & "   AND (NN.idgruppo = " & Id_GruppoIntroiti() & ") "
        sql = sql & vbCrLf & " and  (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT     *"
        sql = sql & vbCrLf & " FROM          " & NomeContabilità & " AS Z"
        sql = sql & vbCrLf & " WHERE      (Z.numerotransazione = nn.numerotransazione AND Z.idsede = nn.idsede) AND ("
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " ))) "
        sql = sql & vbCrLf & "   )  AS decimal(18, 2)) END AS Introiti    "
        ' PagatoLoco is the only column in this view whose text is not bounded by Anno here; the
        ' FROM and WHERE come wholly from StringaLocoTuttiTotaleValuta.
        sql = sql & vbCrLf & ", cast ((select sum(vv.ImportoDepositi-"
        sql = sql & vbCrLf & " VV.Importoprelievi) as expr2 "
        ' The same function as in the third view, called with no Anno, so it returns text with no
        ' year from this method.
        sql = sql & StringaLocoTuttiTotaleValuta()
        sql = sql & vbCrLf & ")  AS decimal(18, 2)) as PagatoLoco"
        ' The FROM is the same as in the second view, with progettiarchivio before valute.
        sql = sql & vbCrLf & " FROM  "
        sql = sql & vbCrLf & "    progetti"
        sql = sql & vbCrLf & "    left JOIN"
        sql = sql & vbCrLf & "    " & NomeContabilità & " M ON M.IdProgetto = progetti.ID"
        sql = sql & vbCrLf & "    left JOIN"
        sql = sql & vbCrLf & "    progettiarchivio ON progettiarchivio.IdProgetto = progetti.ID"
        sql = sql & vbCrLf & "    left JOIN"
        sql = sql & vbCrLf & "    valute ON valute.id = M.IDValuta"
        sql = sql & vbCrLf & " WHERE     "
        ' The opening and closing exclusion on M is again the same, so all four views drop the
        ' same transactions.
        sql = sql & vbCrLf & " (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT     *"
        sql = sql & vbCrLf & " FROM          " & NomeContabilità & " AS Z"
        sql = sql & vbCrLf & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede) AND ("
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " ))) "
        sql = sql & vbCrLf & " AND "
        sql = sql & vbCrLf & " (NOT (progetti.id = 10000001))"
        ' Here the check uses the replaced Anno, so it keeps only pairs with a movement in that
        ' year.
        If IsNt(Anno) = False Then
            sql = sql & vbCrLf & " and EXISTS (SELECT N.idprogetto FROM " & NomeContabilità & " as N WHERE YEAR(N.DataTransazione) = " & Anno & " and N.idprogetto =progetti.id and n.idValuta = M.idValuta )"
        End If
        ' This applies the same inclusive bound to the movements summed into BudgetRealizzato.
        ' Both Anno tests here run after Anno may have been replaced above.
        If IsNt(Anno) = False Then sql = sql & vbCrLf & " and      (YEAR(M.DataTransazione) < " & Anno + 1 & ")"
        ' No year is grouped, like the third view; the constant Anno column needs no grouping
        ' because it is a literal.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " progetti.TitoloBreve, "
        sql = sql & vbCrLf & " progetti.IdDateStart, "
        sql = sql & vbCrLf & " progetti.IdDateProroga, "
        sql = sql & vbCrLf & " progetti.IdDateEnd, "
        sql = sql & vbCrLf & " M.idprogetto,progetti.id,"
        sql = sql & vbCrLf & " progetti.QuotaOng , "
        sql = sql & vbCrLf & " progetti.QuotaTerzi, "
        sql = sql & vbCrLf & " valute.descrizione,"
        sql = sql & vbCrLf & " M.idValuta,"
        sql = sql & vbCrLf & " progetti.QuotaVal, "
        sql = sql & vbCrLf & " progettiarchivio.IdStato"
        ' This is the last create; a failure goes to errore, whose Resume Next continues at Exit
        ' Sub.
        EseguiSqlComm(sql)

        ' This keeps normal flow out of the handler, because Resume Next is only valid while an
        ' error is being handled.
        Exit Sub
' Any error raised from the third drop onward lands here, including those from the id lookups and
' from StringaLocoTuttiTotaleValuta.
errore:
        Resume Next
    End Sub

End Module
