' Each procedure rebuilds the database view EstraiAperture: it drops the view, assembles a CREATE
' VIEW statement in the shared variable sql and runs it through EseguiSqlComm. The ledger table
' comes from NomeContabilità, which is set to "Partitadoppia" when IsNt is true for it. Each
' variant selects the counter-entries of opening transactions: rows that share a NumeroTransazione
' and IdSede with a row on the opening account or group, but are not that row themselves. All
' three write the same view name, so the view always reflects whichever procedure ran last, and
' readers must call one of them first.
Imports Microsoft.VisualBasic.DateAndTime
Partial Module StampeBilanci1_14

    ''' <summary>
    ''' Sums each account, contact, currency, project and site key into a net importo and euro,
    ''' where net means deposits minus withdrawals. For example, rows of 100/30 and 0/20 give 50.
    ''' Only entries dated exactly DataInizio are included; DataFine does not appear in the SQL.
    ''' </summary>
    Public Sub EstraiAperture(ByRef DataFine As Date, ByRef DataInizio As Date)
        ' The drop fails when the view does not exist yet, and Resume Next lets creation go on.
        ' Errors from the CREATE are swallowed as well.
        On Error Resume Next

        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        ' CREATE VIEW fails if the name already exists, so the old definition is removed first.
        sql = "drop view EstraiAperture"
        EseguiSqlComm(sql)
        sql = " CREATE VIEW [EstraiAperture] AS ("
        sql = sql & vbCrLf & " SELECT "
        sql = sql & vbCrLf & " TOP 100 PERCENT "
        sql = sql & vbCrLf & "  P.IDConto, "
        sql = sql & vbCrLf & "  P.idgruppo, "
        sql = sql & vbCrLf & "  P.IDContatto, "
        sql = sql & vbCrLf & "  P.IdValuta, "
        sql = sql & vbCrLf & "  P.idprogettorendiconto, "
        sql = sql & vbCrLf & "  P.IdSedeCompetenza,"
        ' The sum is cast to decimal(18, 2), so totals come out at two decimal places.
        sql = sql & vbCrLf & "CAST(sum( P.ImportoDepositi -  P.ImportoPrelievi)  AS decimal(18, 2)) AS importo,"
        sql = sql & vbCrLf & "CAST(sum( P.EuroDepositi -  P.EuroPrelievi)  AS decimal(18, 2)) AS euro, "
        sql = sql & vbCrLf & "  P.IdSede, "
        sql = sql & vbCrLf & "gruppicoge.IdGruppi,"
        sql = sql & vbCrLf & "gruppicoge.Gruppi, "
        sql = sql & vbCrLf & "gruppicoge.Sottogruppi, "
        sql = sql & vbCrLf & "gruppicoge.Dettagli, "
        sql = sql & vbCrLf & "OrdineBilancio.Natura, "
        sql = sql & vbCrLf & "OrdineBilancio.Ordine,"
        sql = sql & vbCrLf & "gruppicoge.IDMacro AS IdMastro, "
        sql = sql & vbCrLf & "OrdineBilancio.IDMacro, "
        sql = sql & vbCrLf & "gruppicoge.BudgetItem"
        sql = sql & vbCrLf & "FROM         "
        sql = sql & vbCrLf & " " & NomeContabilità & " AS P"
        sql = sql & vbCrLf & "INNER JOIN gruppicoge ON "
        sql = sql & vbCrLf & "  P.Idgruppo = GruppiCoge.Idgruppo"
        sql = sql & vbCrLf & "INNER JOIN conti ON"
        sql = sql & vbCrLf & "  P.Idconto = conti.Idconto"
        ' The left join keeps groups that have no OrdineBilancio row; their Natura, Ordine and
        ' IDMacro come out null.
        sql = sql & vbCrLf & "left JOIN OrdineBilancio ON OrdineBilancio.IDMacroContiCoge = gruppicoge.IDMacro"
        sql = sql & vbCrLf & "  "
        sql = sql & vbCrLf & ""
        sql = sql & vbCrLf & "where "

        sql = sql & vbCrLf & " (  P.datatransazione=" & StringaData(DataInizio)
        ' The opening account's own rows are excluded here, while the EXISTS below keeps only rows
        ' whose transaction also has an opening-account row.
        sql = sql & vbCrLf & ") AND (NOT ( P.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoApertura
        sql = sql & vbCrLf & ")) AND EXISTS"
        sql = sql & vbCrLf & "(SELECT idgruppo"
        sql = sql & vbCrLf & " FROM " & NomeContabilità & " P"
        sql = sql & vbCrLf & "  WHERE (p.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoApertura & ") AND (NumeroTransazione = partitadoppia.NumeroTransazione) AND (IdSede = partitadoppia.IdSede))"
        ' BETWEEN is inclusive, so only macro groups 2 and 3 pass.
        sql = sql & vbCrLf & " AND (gruppicoge.IDMacro BETWEEN 2 AND 3)"
        ' Every non-aggregated column in the select list must appear here, so a column added above
        ' has to be added here too.
        sql = sql & vbCrLf & "group by    "
        sql = sql & vbCrLf & "  P.IDConto, "
        sql = sql & vbCrLf & "  P.idgruppo, "
        sql = sql & vbCrLf & "  P.IDContatto, "
        sql = sql & vbCrLf & "  P.IdValuta, "
        sql = sql & vbCrLf & "  P.idprogettorendiconto, "
        sql = sql & vbCrLf & "  P.IdSedeCompetenza,"
        sql = sql & vbCrLf & "  P.IdSede, "
        sql = sql & vbCrLf & "gruppicoge.IdGruppi,"
        sql = sql & vbCrLf & "gruppicoge.Gruppi, "
        sql = sql & vbCrLf & "gruppicoge.Sottogruppi, "
        sql = sql & vbCrLf & "gruppicoge.Dettagli, "
        sql = sql & vbCrLf & "OrdineBilancio.Natura, "
        sql = sql & vbCrLf & "OrdineBilancio.Ordine,"
        sql = sql & vbCrLf & "gruppicoge.IDMacro, "
        sql = sql & vbCrLf & "OrdineBilancio.IDMacro, "
        sql = sql & vbCrLf & "gruppicoge.BudgetItem"
        sql = sql & vbCrLf & ")"
        EseguiSqlComm(sql)
    End Sub
    ''' <summary>
    ''' Unlike EstraiAperture, this version does not sum: it returns one row per entry, keeps
    ''' NumeroTransazione, and covers the range from DataInizio to DataFine. The ledger is joined to
    ''' itself by transaction and site, and the _1 side must be the opening-account entry. The
    ''' contatti join adds no output columns.
    ''' </summary>
    Public Sub EstraiApertureBItems(ByRef DataFine As Date, ByRef DataInizio As Date)
        On Error Resume Next

        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        sql = "drop view EstraiAperture"
        EseguiSqlComm(sql)
        sql = " CREATE VIEW [EstraiAperture] AS "
        ' TOP 100 PERCENT does not limit the rows; every matching row is returned.
        sql = sql & vbCrLf & " SELECT TOP 100 PERCENT "
        sql = sql & vbCrLf & "  P.idconto, "
        sql = sql & vbCrLf & "  P.idcontatto, "
        sql = sql & vbCrLf & "  P.idValuta, "
        sql = sql & vbCrLf & "  P.idprogettorendiconto, "
        sql = sql & vbCrLf & "  P.idsedecompetenza, "
        ' The net is per row here rather than summed, so two entries of one transaction stay
        ' separate.
        sql = sql & vbCrLf & "cast(( P.importoDepositi-"
        sql = sql & vbCrLf & "  P.importoprelievi)  AS decimal(18, 2)) as importo,"
        sql = sql & vbCrLf & "cast(( P.EuroDepositi-"
        sql = sql & vbCrLf & "  P.europrelievi)  AS decimal(18, 2)) as euro,"
        sql = sql & vbCrLf & "  P.NumeroTransazione, "
        sql = sql & vbCrLf & "  P.idsede "
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " " & NomeContabilità & ""
        sql = sql & vbCrLf & "INNER JOIN " & NomeContabilità & "AS P "
        sql = sql & vbCrLf & " " & NomeContabilità & "_1 ON "
        sql = sql & vbCrLf & "  P.NumeroTransazione =  " & NomeContabilità & "_1.NumeroTransazione "
        sql = sql & vbCrLf & "  AND  P.IdSede =  " & NomeContabilità & "_1.IdSede "
        sql = sql & vbCrLf & "LEFT OUTER JOIN contatti ON"
        sql = sql & vbCrLf & "   " & NomeContabilità & "_1.idcontatto = contatti.idcontatto "
        sql = sql & vbCrLf & "where "
        sql = sql & vbCrLf & " (  P.datatransazione"
        ' Both bounds of BETWEEN are inclusive, so entries on DataInizio and on DataFine are
        ' included.
        sql = sql & vbCrLf & "Between " & StringaData(DataInizio)
        sql = sql & vbCrLf & "and " & StringaData(DataFine)
        sql = sql & vbCrLf & "And"
        sql = sql & vbCrLf & " (" & NomeContabilità & "_1.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoApertura
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & "And "
        sql = sql & vbCrLf & "(not  P.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoApertura
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " )"
        EseguiSqlComm(sql)

    End Sub
    ''' <summary>
    ''' Runs the same self-join as EstraiApertureBItems on the "&lt;NomeContabilità&gt;Valuta"
    ''' table, which NomeContabilità plus "Valuta" names. It matches on group Id_GruppoApertura
    ''' instead of the opening account, and on the single day DataInizio. Its view has idgruppo,
    ''' which EstraiApertureBItems lacks.
    ''' </summary>
    Public Sub EstraiApertureValuta(ByRef DataFine As Date, ByRef DataInizio As Date)
        On Error Resume Next
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        sql = "drop view EstraiAperture"
        EseguiSqlComm(sql)
        sql = " CREATE VIEW [EstraiAperture] AS "
        sql = sql & vbCrLf & " SELECT TOP 100 PERCENT "
        sql = sql & vbCrLf & " " & NomeContabilità & "Valuta.idConto, "
        sql = sql & vbCrLf & " " & NomeContabilità & "Valuta.idgruppo, "
        sql = sql & vbCrLf & " " & NomeContabilità & "Valuta.idcontatto, "
        sql = sql & vbCrLf & " " & NomeContabilità & "Valuta.idValuta, "
        sql = sql & vbCrLf & " " & NomeContabilità & "Valuta.idprogettorendiconto, "
        sql = sql & vbCrLf & " " & NomeContabilità & "Valuta.idsedecompetenza, "
        sql = sql & vbCrLf & "cast((" & NomeContabilità & "Valuta.importoDepositi-"
        sql = sql & vbCrLf & " " & NomeContabilità & "Valuta.importoprelievi)  AS decimal(18, 2)) as importo,"
        sql = sql & vbCrLf & "cast((" & NomeContabilità & "Valuta.EuroDepositi-"
        sql = sql & vbCrLf & " " & NomeContabilità & "Valuta.europrelievi)  AS decimal(18, 2)) as euro,"
        sql = sql & vbCrLf & " " & NomeContabilità & "Valuta.NumeroTransazione, "
        sql = sql & vbCrLf & " " & NomeContabilità & "Valuta.idsede "
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " " & NomeContabilità & "Valuta"
        sql = sql & vbCrLf & "INNER JOIN " & NomeContabilità & "Valuta "
        sql = sql & vbCrLf & " " & NomeContabilità & "Valuta_1 ON " & NomeContabilità & "Valuta.NumeroTransazione =  " & NomeContabilità & "Valuta_1.NumeroTransazione "
        sql = sql & vbCrLf & " AND " & NomeContabilità & "Valuta.IdSede =  " & NomeContabilità & "Valuta_1.IdSede "
        sql = sql & vbCrLf & "LEFT OUTER JOIN contatti ON"
        sql = sql & vbCrLf & "   " & NomeContabilità & "Valuta_1.idcontatto = contatti.idcontatto "
        sql = sql & vbCrLf & "where "
        sql = sql & vbCrLf & " ( " & NomeContabilità & "Valuta.datatransazione"
        sql = sql & vbCrLf & " = "
        ' The literal is year-month-day without zero padding, converted with style 102. It carries
        ' no time, so it equals midnight of that day.
        sql = sql & vbCrLf & " CONVERT(DATETIME, '" & Year(DataInizio) & "-" & Month(DataInizio) & "-" & Microsoft.VisualBasic.DateAndTime.Day(DataInizio) & "', 102)"
        sql = sql & vbCrLf & "And"
        ' The partner row is identified by its group, so any account in the opening group
        ' qualifies.
        sql = sql & vbCrLf & " (" & NomeContabilità & "Valuta_1.idgruppo = " & Funzioni_leggi_conto_fornitori.Id_GruppoApertura
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & "And "
        ' Rows in the opening group are dropped, which leaves only the other side of each opening
        ' transaction.
        sql = sql & vbCrLf & "(not " & NomeContabilità & "Valuta.idgruppo = " & Funzioni_leggi_conto_fornitori.Id_GruppoApertura
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " )"
        EseguiSqlComm(sql)

    End Sub
End Module
