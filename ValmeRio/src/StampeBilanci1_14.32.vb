' Rebuilds a set of SQL views that sum euro amounts from the ledger table named by
' NomeContabilità, each view name suffixed with NomePc so that different NomePc values keep
' separate copies. It first drops all ten views it is about to create, ignoring errors, and then
' creates two apporto fund views and eight per-project PagatoLocoEuro views. All but one view
' group by IdProgettorendiconto. Several views leave out whole transactions that touch the
' accounts from Id_contoApertura, Id_contoChiusuraE or Id_contoChiusuraP. Six views take their
' FROM and WHERE text from Stringa... helper functions, and a failure raised by cn.Execute is
' shown, logged and skipped so the remaining views are still attempted.
Partial Module StampeBilanci1_14
    ''' <summary>
    ''' Dropping every view before creating it lets this routine run repeatedly, because a CREATE
    ''' VIEW on a name that already exists would fail.
    ''' </summary>
    Public Sub VediValoriEuro()

        ' When IsNt returns True for the current name, the routine falls back to the Partitadoppia
        ' table, so every FROM clause below receives a table name.
        If IsNt(NomeContabilità) Then
            NomeContabilità = "Partitadoppia"
        End If

        ' Errors are ignored during the drops because a view may not exist yet, for example on the
        ' first run for a given NomePc.
        On Error Resume Next
        sql = "drop view VediLocoEuro" & NomePc
        cn.Execute(sql)
        sql = "drop view VediCashLocoEuro" & NomePc
        cn.Execute(sql)
        sql = "drop view VediFornitoriLocoEuro" & NomePc
        cn.Execute(sql)
        sql = "drop view VediAltriLocoEuro" & NomePc
        cn.Execute(sql)
        sql = "drop view VediLocoSalEuro" & NomePc
        cn.Execute(sql)
        ' This is the same drop as the others, written inline with a bracketed view name.
        cn.Execute("Drop VIEW [VediLocoAltriEuro" & NomePc & "]    ")
        sql = "drop view VediFornitoriPagatiLocoEuro" & NomePc
        cn.Execute(sql)

        sql = "drop view VediExpLocoEuro" & NomePc
        cn.Execute(sql)

        sql = " DROP VIEW EstrazioneFondoApportoOngEuro" & NomePc
        cn.Execute(sql)
        sql = " DROP VIEW EstrazioneFondoApportoTerziEuro" & NomePc
        cn.Execute(sql)

        ' From here on, a failure jumps to hell, which reports and logs the statement and then
        ' resumes, so one bad view does not block the rest.
        On Error GoTo hell

        'FONDOAPPORTO
        sql = " CREATE VIEW [EstrazioneFondoApportoOngEuro" & NomePc & "] AS ("
        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & " IdProgettorendiconto AS ID, "
        ' The sign is prelievi minus depositi: a row with EuroPrelievi 100 and EuroDepositi 30
        ' adds 70 to FondoApportoONG, and the total is cast to decimal(18, 2).
        sql = sql & vbCrLf & "   CAST(SUM( M.EuroPrelievi - M.EuroDepositi )  AS decimal(18, 2)) "
        sql = sql & vbCrLf & " As FondoApportoONG"
        sql = sql & vbCrLf & " FROM         " & NomeContabilità & " M"
        sql = sql & vbCrLf & " WHERE  "
        ' Both account ids feed the single FondoApportoONG total, and they are concatenated
        ' straight into the SQL text.
        sql = sql & vbCrLf & " (idconto= " & Id_PatrApportoPrivati() & " or idconto = " & Id_PatrApportoONG() & ")"
        sql = sql & vbCrLf & " and     "
        ' A row is excluded when its transaction, matched on numerotransazione and idsede, has any
        ' line on one of the three listed accounts, so the whole transaction drops out rather than
        ' just that line.
        sql = sql & vbCrLf & " (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT    Z.idconto"

        sql = sql & vbCrLf & " FROM          " & NomeContabilità & " AS Z"
        sql = sql & vbCrLf & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede) AND ("
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " ))) "
        sql = sql & vbCrLf & " GROUP BY IdProgettorendiconto"
        ' A group whose every row gives a NULL difference sums to NULL and yields no row.
        sql = sql & vbCrLf & " having not SUM(M.EuroPrelievi - M.EuroDepositi) is null "
        sql = sql & vbCrLf & ")"
        ' Only this view is created through EseguiSqlComm; the others call cn.Execute directly.
        EseguiSqlComm(sql)
        sql = " CREATE VIEW [EstrazioneFondoApportoTerziEuro" & NomePc & "] AS ("
        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & " IdProgettorendiconto as ID, "
        sql = sql & vbCrLf & " CAST(SUM( M.EuroPrelievi - M.EuroDepositi )  AS decimal(18, 2)) "
        sql = sql & vbCrLf & " As FondoApportoTerzi"
        sql = sql & vbCrLf & " FROM         " & NomeContabilità & " M"
        sql = sql & vbCrLf & " WHERE  "
        ' The query has the same shape as the ONG view but sums only the account from
        ' Id_PatrApportoTerzi().
        sql = sql & vbCrLf & " (idconto= " & Id_PatrApportoTerzi() & ")"
        sql = sql & vbCrLf & " and     "
        sql = sql & vbCrLf & " (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT    Z.idconto"

        sql = sql & vbCrLf & " FROM          " & NomeContabilità & " AS Z"
        sql = sql & vbCrLf & " WHERE      (Z.numerotransazione = M.numerotransazione AND Z.idsede = M.idsede) AND ("
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " Z.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " ))) "
        sql = sql & vbCrLf & " GROUP BY  IdProgettorendiconto"
        sql = sql & vbCrLf & " having not SUM(M.EuroPrelievi - M.EuroDepositi) is null "
        sql = sql & vbCrLf & ")"

        cn.Execute(sql)


        'CREAZIONE QUERY 
        sql = " CREATE VIEW [VediLocoEuro" & NomePc & "] AS  ("
        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & " P.IdProgetto as ID "
        ' Here the sign is depositi minus prelievi, the reverse of the fund views: deposits of 50
        ' and withdrawals of 20 give 30.
        sql = sql & vbCrLf & ", sum(Eurodepositi-Europrelievi)  as PagatoLocoEuro"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & "" & NomeContabilità & " as P"
        sql = sql & vbCrLf & " INNER JOIN Conti on conti.idconto=p.idconto"
        sql = sql & vbCrLf & " where "
        ' Only IdProgetto values above 10000001 are kept, and this is the one view grouped by
        ' IdProgetto instead of IdProgettorendiconto.
        sql = sql & vbCrLf & "(P.idProgetto > 10000001) "
        sql = sql & vbCrLf & "  AND (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " (B.numerotransazione = P.numerotransazione"
        sql = sql & vbCrLf & " and B.idsede = P.idsede)"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.Idconto=" & Id_contoApertura()
        sql = sql & vbCrLf & " or b.Idconto=" & Id_contoChiusuraE()
        sql = sql & vbCrLf & " or b.Idconto=" & Id_contoChiusuraP()
        sql = sql & vbCrLf & "))) "
        sql = sql & vbCrLf & "and (Loco = 1)"
        sql = sql & vbCrLf & " GROUP BY  P.IdProgetto )"
        On Error GoTo hell
        cn.Execute(sql)

        'CREAZIONE QUERY 
        sql = " CREATE VIEW [VediCashLocoEuro" & NomePc & "] AS "
        sql = sql & vbCrLf & " (SELECT IdProgettorendiconto as ID "
        sql = sql & vbCrLf & ", sum(Eurodepositi-Europrelievi)  as PagatoLocoEuro"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & "  " & NomeContabilità & " AS P"
        sql = sql & vbCrLf & "  WHERE "
        sql = sql & vbCrLf & "  ( "
        ' A row counts when its transaction has any line whose account has idmastro 3 and an
        ' IdGruppi matching C.IV.%.2, so C.IV.1.2 matches but C.IV.1.1 does not; every line of
        ' that transaction is summed, and this view applies no opening or closing exclusion.
        sql = sql & vbCrLf & " EXISTS"
        sql = sql & vbCrLf & "  ("
        sql = sql & vbCrLf & "  SELECT  c.NumeroTransazione FROM  " & NomeContabilità & " AS C "
        sql = sql & vbCrLf & "  INNER JOIN conti ON c.IDConto = conti.IdConto"
        sql = sql & vbCrLf & "  left JOIN contatti "
        sql = sql & vbCrLf & "  ON C.IDcontatto = contatti.IDcontatto"
        sql = sql & vbCrLf & "  where "
        sql = sql & vbCrLf & "  ((IdGruppi like N'C.IV.%.2') AND (idmastro = 3)) "
        sql = sql & vbCrLf & "  and  "
        sql = sql & vbCrLf & "  ("
        sql = sql & vbCrLf & "   P.NumeroTransazione = c.NumeroTransazione"
        sql = sql & vbCrLf & "  AND  P.IdSede = c.IdSede "
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & "  )"
        sql = sql & vbCrLf & "  )"
        sql = sql & vbCrLf & " GROUP BY  IdProgettorendiconto"
        sql = sql & vbCrLf & ")"
        On Error GoTo hell
        cn.Execute(sql)

        sql = " CREATE VIEW [VediFornitoriLocoEuro" & NomePc & "] AS "
        sql = sql & vbCrLf & " SELECT IdProgettorendiconto as ID "
        sql = sql & vbCrLf & ", sum(Eurodepositi-Europrelievi)  as PagatoLocoEuro"
        ' StringaFornitoriLocoEuro() must return the FROM and WHERE text, because GROUP BY is
        ' appended right after it; the same holds for the other Stringa helpers below.
        sql = sql & StringaFornitoriLocoEuro()
        sql = sql & vbCrLf & " GROUP BY  IdProgettorendiconto"
        cn.Execute(sql)

        sql = " CREATE VIEW [VediAltriLocoEuro" & NomePc & "] AS "
        sql = sql & vbCrLf & " SELECT IdProgettorendiconto as ID "
        sql = sql & vbCrLf & ", sum(Eurodepositi-Europrelievi)  as PagatoLocoEuro"
        sql = sql & StringaAltriLocoEuro()
        sql = sql & vbCrLf & " GROUP BY  IdProgettorendiconto"
        cn.Execute(sql)

        On Error GoTo hell
        sql = " CREATE VIEW [VediLocoSalEuro" & NomePc & "] AS "
        sql = sql & vbCrLf & " SELECT IdProgettorendiconto as ID "
        sql = sql & vbCrLf & ", sum(Eurodepositi-Europrelievi)  as PagatoLocoEuro"
        sql = sql & StringaPagatoLocoSalEuro()
        sql = sql & vbCrLf & " GROUP BY  IdProgettorendiconto"
        cn.Execute(sql)
        'SPOSTAMENTI

        On Error GoTo hell
        sql = " CREATE VIEW [VediLocoAltriEuro" & NomePc & "] AS "
        sql = sql & vbCrLf & " SELECT IdProgettorendiconto as ID "
        ' The sign is reversed here to prelievi minus depositi, so withdrawals of 80 against
        ' deposits of 20 give 60.
        sql = sql & vbCrLf & ", sum(Europrelievi-Eurodepositi)  as PagatoLocoEuro"
        sql = sql & StringaLocoAltriEuro()
        'aggiungo anche : apporto non imputato a patrimonio con idcocazione:
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione =  P.NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede =  P.idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " )))  "
        sql = sql & vbCrLf & " GROUP BY  IdProgettorendiconto"
        cn.Execute(sql)

        sql = " CREATE VIEW [VediFornitoriPagatiLocoEuro" & NomePc & "] AS "
        sql = sql & vbCrLf & " SELECT IdProgettorendiconto as ID "
        sql = sql & vbCrLf & ", sum(Eurodepositi-Europrelievi)  as PagatoLocoEuro"
        sql = sql & StringaPagatiLocoFornitoriEuro()
        sql = sql & vbCrLf & " GROUP BY  IdProgettorendiconto"
        On Error GoTo hell
        cn.Execute(sql)

        sql = " CREATE VIEW [VediExpLocoEuro" & NomePc & "] AS "
        sql = sql & vbCrLf & " SELECT IdProgettorendiconto as ID "
        sql = sql & vbCrLf & ", sum(Eurodepositi-Europrelievi)  as PagatoLocoEuro"
        sql = sql & StringaLocoExpSalEuro()
        sql = sql & vbCrLf & " GROUP BY  IdProgettorendiconto"
        On Error GoTo hell
        cn.Execute(sql)


        ' Exit Sub keeps the normal path from falling into the error handler.
        Exit Sub
hell:
        ' The handler shows the error, saves the failing SQL through SalvaInTxtComando, and Resume
        ' Next continues at the statement after the one that failed.
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next

    End Sub
End Module
