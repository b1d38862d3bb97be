' Rebuilds two views over the partitadoppia table: PN_HQ keeps rows whose Loco is 0, and PN_Loco
' keeps every row whose NumeroTransazione and IdSede pair has no match in PN_HQ. PN_Loco is
' defined in terms of PN_HQ, so the two CREATE statements run in a fixed order after both DROPs.
' Each statement is assembled in the sql string and sent through the cn connection, neither of
' which is declared in the method, so both are shared with other code. When the first CREATE
' fails, both views stay dropped; when only the second fails, PN_HQ exists without PN_Loco.
Partial Module CreaViewes_14

    ''' <summary>
    ''' Drops and recreates PN_HQ and PN_Loco over partitadoppia. Errors from the DROP statements are
    ''' suppressed; an error from either CREATE is raised to the caller.
    ''' </summary>
    Public Sub CreaQueryPn_Loco()

        ' On a database where the views do not exist yet, the DROP statements fail. Resuming past
        ' those errors lets the same method do both first creation and later refresh.
        On Error Resume Next
        ' The view that reads PN_HQ is removed first, the reverse of the order in which they are
        ' created below.
        sql = "DROP VIEW PN_Loco "
        cn.Execute(sql)

        sql = "DROP VIEW PN_HQ "
        cn.Execute(sql)


        ' Must be created before PN_Loco, which queries it. If this CREATE fails, the error is
        ' raised and PN_Loco is not created.
        sql = "create view [PN_HQ] as ( "
        ' The pieces are joined with vbCrLf only for readability. The result is a single CREATE
        ' VIEW statement sent in one Execute call.
        sql = sql & vbCrLf & " Select"
        ' This column is left unqualified. It still resolves to P, because partitadoppia is the
        ' only table in the FROM clause.
        sql = sql & vbCrLf & " IdTransazione AS IdTransazione"
        sql = sql & vbCrLf & "  , P.NumeroTransazione     AS NumeroTransazione "
        sql = sql & vbCrLf & "  , P.DataTransazione     AS DataTransazione "
        sql = sql & vbCrLf & "  , P.IDConto     AS IDConto "
        sql = sql & vbCrLf & "  , P.IDContatto     AS IDContatto "
        sql = sql & vbCrLf & "  , P.IdValuta     AS IdValuta "
        sql = sql & vbCrLf & "  , P.ImportoDepositi     AS ImportoDepositi "
        sql = sql & vbCrLf & "  , P.ImportoPrelievi     AS ImportoPrelievi "
        sql = sql & vbCrLf & "  , P.Description     AS Description "
        sql = sql & vbCrLf & "  , P.Ref_Nr     AS Ref_Nr "
        sql = sql & vbCrLf & "  , P.EuroDepositi     AS EuroDepositi "
        sql = sql & vbCrLf & "  , P.EuroPrelievi     AS EuroPrelievi "
        sql = sql & vbCrLf & "  , P.IdProgetto     AS IdProgetto "
        sql = sql & vbCrLf & "  , P.DataReport     AS DataReport "
        sql = sql & vbCrLf & "  , P.Spunta     AS Spunta "
        sql = sql & vbCrLf & "  , P.Correzione     AS Correzione "
        sql = sql & vbCrLf & "  , P.Definito     AS Definito "
        sql = sql & vbCrLf & "  , P.IdSede     AS IdSede "
        sql = sql & vbCrLf & "  , P.IdProgettoAdmin     AS IdProgettoAdmin "
        sql = sql & vbCrLf & "  , P.idprogettorendiconto     AS idprogettorendiconto "
        sql = sql & vbCrLf & "  , P.idgruppo     AS idgruppo "
        sql = sql & vbCrLf & "  , P.SezIva     AS SezIva "
        sql = sql & vbCrLf & "  , P.TipoIva     AS TipoIva "
        sql = sql & vbCrLf & "  , P.NumeroFattura     AS NumeroFattura "
        sql = sql & vbCrLf & "  , P.NumeroFatturaAcquisto     AS NumeroFatturaAcquisto "
        sql = sql & vbCrLf & "  , P.DataFattura     AS DataFattura "
        sql = sql & vbCrLf & "  , P.TraIva     AS TraIva "
        sql = sql & vbCrLf & "  , P.Aliquota     AS Aliquota "
        sql = sql & vbCrLf & "  , P.QuotaDeduzione     AS QuotaDeduzione "
        sql = sql & vbCrLf & "  , P.IdSedeCompetenza     AS IdSedeCompetenza "
        sql = sql & vbCrLf & "  , P.IdSedeAmm     AS IdSedeAmm "
        sql = sql & vbCrLf & "  , P.IdPrevidenza     AS IdPrevidenza "
        sql = sql & vbCrLf & "  , P.IdImpegnoDettaglio     AS IdImpegnoDettaglio "
        sql = sql & vbCrLf & "  , P.Seleziona     AS Seleziona "
        sql = sql & vbCrLf & "  , P.Badge     AS Badge "
        sql = sql & vbCrLf & "  , P.DareRendiconto     AS DareRendiconto "
        sql = sql & vbCrLf & "  , P.AvereRendiconto     AS AvereRendiconto "
        sql = sql & vbCrLf & "  , P.IsoValuta     AS IsoValuta "
        sql = sql & vbCrLf & "  , P.DareBLoco     AS DareBLoco "
        sql = sql & vbCrLf & "  , P.AvereBLoco     AS AvereBLoco "
        sql = sql & vbCrLf & "  , P.TassoCambio     AS TassoCambio "
        sql = sql & vbCrLf & "  , P.idPagamento     AS idPagamento "
        sql = sql & vbCrLf & "  , P.TassoBil     AS TassoBil "
        sql = sql & vbCrLf & "  , P.Loco     AS Loco "
        sql = sql & vbCrLf & "  , P.NrPr     AS NrPr "
        sql = sql & vbCrLf & " FROM partitadoppia P"
        ' Rows with Loco NULL or any non-zero value are excluded here, because a NULL Loco makes
        ' the comparison unknown rather than true.
        sql = sql & vbCrLf & " WHERE Loco = 0"
        sql = sql & vbCrLf & "  )"



        ' This clears the Resume Next mode after the statement text is built, so the CREATE below
        ' is the first call whose error propagates. By then both views are already dropped.
        On Error GoTo 0
        cn.Execute(sql)

        ' The column list matches PN_HQ item for item, so both views expose the same columns in
        ' the same order.
        sql = "create view [PN_Loco] as ( "
        sql = sql & vbCrLf & " Select"
        sql = sql & vbCrLf & " IdTransazione AS IdTransazione"
        sql = sql & vbCrLf & "  , P.NumeroTransazione     AS NumeroTransazione "
        sql = sql & vbCrLf & "  , P.DataTransazione     AS DataTransazione "
        sql = sql & vbCrLf & "  , P.IDConto     AS IDConto "
        sql = sql & vbCrLf & "  , P.IDContatto     AS IDContatto "
        sql = sql & vbCrLf & "  , P.IdValuta     AS IdValuta "
        sql = sql & vbCrLf & "  , P.ImportoDepositi     AS ImportoDepositi "
        sql = sql & vbCrLf & "  , P.ImportoPrelievi     AS ImportoPrelievi "
        sql = sql & vbCrLf & "  , P.Description     AS Description "
        sql = sql & vbCrLf & "  , P.Ref_Nr     AS Ref_Nr "
        sql = sql & vbCrLf & "  , P.EuroDepositi     AS EuroDepositi "
        sql = sql & vbCrLf & "  , P.EuroPrelievi     AS EuroPrelievi "
        sql = sql & vbCrLf & "  , P.IdProgetto     AS IdProgetto "
        sql = sql & vbCrLf & "  , P.DataReport     AS DataReport "
        sql = sql & vbCrLf & "  , P.Spunta     AS Spunta "
        sql = sql & vbCrLf & "  , P.Correzione     AS Correzione "
        sql = sql & vbCrLf & "  , P.Definito     AS Definito "
        sql = sql & vbCrLf & "  , P.IdSede     AS IdSede "
        sql = sql & vbCrLf & "  , P.IdProgettoAdmin     AS IdProgettoAdmin "
        sql = sql & vbCrLf & "  , P.idprogettorendiconto     AS idprogettorendiconto "
        sql = sql & vbCrLf & "  , P.idgruppo     AS idgruppo "
        sql = sql & vbCrLf & "  , P.SezIva     AS SezIva "
        sql = sql & vbCrLf & "  , P.TipoIva     AS TipoIva "
        sql = sql & vbCrLf & "  , P.NumeroFattura     AS NumeroFattura "
        sql = sql & vbCrLf & "  , P.NumeroFatturaAcquisto     AS NumeroFatturaAcquisto "
        sql = sql & vbCrLf & "  , P.DataFattura     AS DataFattura "
        sql = sql & vbCrLf & "  , P.TraIva     AS TraIva "
        sql = sql & vbCrLf & "  , P.Aliquota     AS Aliquota "
        sql = sql & vbCrLf & "  , P.QuotaDeduzione     AS QuotaDeduzione "
        sql = sql & vbCrLf & "  , P.IdSedeCompetenza     AS IdSedeCompetenza "
        sql = sql & vbCrLf & "  , P.IdSedeAmm     AS IdSedeAmm "
        sql = sql & vbCrLf & "  , P.IdPrevidenza     AS IdPrevidenza "
        sql = sql & vbCrLf & "  , P.IdImpegnoDettaglio     AS IdImpegnoDettaglio "
        sql = sql & vbCrLf & "  , P.Seleziona     AS Seleziona "
        sql = sql & vbCrLf & "  , P.Badge     AS Badge "
        sql = sql & vbCrLf & "  , P.DareRendiconto     AS DareRendiconto "
        sql = sql & vbCrLf & "  , P.AvereRendiconto     AS AvereRendiconto "
        sql = sql & vbCrLf & "  , P.IsoValuta     AS IsoValuta "
        sql = sql & vbCrLf & "  , P.DareBLoco     AS DareBLoco "
        sql = sql & vbCrLf & "  , P.AvereBLoco     AS AvereBLoco "
        sql = sql & vbCrLf & "  , P.TassoCambio     AS TassoCambio "
        sql = sql & vbCrLf & "  , P.idPagamento     AS idPagamento "
        sql = sql & vbCrLf & "  , P.TassoBil     AS TassoBil "
        sql = sql & vbCrLf & "  , P.Loco     AS Loco "
        sql = sql & vbCrLf & "  , P.NrPr     AS NrPr "
        sql = sql & vbCrLf & " FROM partitadoppia P"
        sql = sql & vbCrLf & " WHERE "
        ' The anti-join works per transaction, not per row. For example, suppose transaction 7 at
        ' IdSede 2 has one row with Loco 0 and one with Loco 1. The Loco 0 row puts the pair (7,
        ' 2) in PN_HQ, so neither row appears here. If transaction 7 at IdSede 3 has only Loco 1
        ' rows, all of them appear here.
        sql = sql & vbCrLf & " ( NOT EXISTS "
        sql = sql & vbCrLf & "        (SELECT BB1.NumeroTransazione"
        sql = sql & vbCrLf & "        FROM   PN_HQ AS BB1 "
        ' Equality never matches a NULL, so a row with NULL NumeroTransazione or IdSede always
        ' lands in PN_Loco. That holds even when its Loco is 0, which puts such a row in both
        ' views.
        sql = sql & vbCrLf & "        WHERE (BB1.NumeroTransazione = P.NumeroTransazione) AND (BB1.IdSede = P.IdSede)) "
        sql = sql & vbCrLf & "  )"
        sql = sql & vbCrLf & "  )"
        ' Error handling is still in GoTo 0 mode here, so a failure leaves PN_HQ in place but
        ' PN_Loco absent.
        cn.Execute(sql)

        ' The shared string is emptied only after both CREATE statements succeed. On an error, it
        ' still holds the failing statement's text.
        sql = ""

    End Sub


End Module
