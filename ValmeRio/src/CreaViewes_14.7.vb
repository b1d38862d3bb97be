' Rebuilds a set of SQL Server views and work tables over the accounting data. Each statement is
' assembled in the shared sql string and sent through the shared connection cn. Two cleanup
' deletes run first, then views and tables are created in a fixed sequence, and the first and last
' day of the current calendar year are written into several view texts. Once error trapping is on,
' a failing statement is skipped and the next one runs, so an existing object stays as it is
' unless a DROP comes before its CREATE. ContaPatrimonialiOng reads VerificaPatrimonialiOng, so
' the latter must be created first.
Partial Module CreaViewes_14
    Public Sub CreaTutte()
        ' Deletes every ContiBadge row whose idconto also appears in tipoanagrafica. The EXISTS
        ' subquery is correlated on contibadge.idconto, so one match is enough to delete a row,
        ' and several matches delete it only once. No error trap is active yet, so a failure here
        ' stops the sub and reaches the caller.
        sql = "delete  FROM  ContiBadge where exists(Select idconto from tipoanagrafica where idconto= contibadge.idconto)"
        cn.Execute(sql)

        ' This call also runs before error trapping starts, so an exception raised by it leaves
        ' every view and table below unbuilt.
        Call CalcolaScadenze.StringaStatoDaBadge()
        Dim Id_datadaDefinitiva As Date
        ' DateSerial with month 1 and day 1 of Year(Today) gives the first day of the current
        ' calendar year, and the end date is day 31 of month 12 of that same year. For a run in
        ' year Y the range is therefore 1 January Y to 31 December Y. Both values are later
        ' concatenated into the text of BilancioOng1 and BilancioEsporta.
        Id_datadaDefinitiva = DateSerial((Year(Today)), 1, 1)
        Dim Id_DataFineDef As Date
        Id_DataFineDef = DateSerial(Year(Id_datadaDefinitiva), 12, 31)
        ' From here on, a statement that fails is skipped and execution continues with the next
        ' one. This lets a DROP of a view that does not exist yet, or a CREATE of an object that
        ' already exists, pass without stopping the run.
        On Error Resume Next
        ' The call receives the current calendar year's bounds. If it fails, the trap above still
        ' lets the rest of the sub run.
        CreaViewLiquidazioneIva(Id_datadaDefinitiva, Id_DataFineDef, False)


        ' No DROP comes before this CREATE, so when TassoPbBloccato already exists the statement
        ' fails, is skipped, and the stored definition stays. Edits to this text therefore reach
        ' only databases where the view is absent. The view groups partitadoppia lines by project,
        ' currency, lock flag, report period and invoice period. It then sets the rate implied by
        ' those lines beside the average InfoEuro rate for the invoice month.
        sql = " create view [TassoPbBloccato] as ("
        sql &= vbCrLf & " SELECT "
        sql &= vbCrLf & " P.TitoloBreve AS Project"
        sql &= vbCrLf & " , V.Descrizione AS Curr"
        sql &= vbCrLf & " , PD.ReportLocked"
        ' CONVERT style 103 renders the date as dd/mm/yyyy in ten characters, and RIGHT(..., 7)
        ' keeps mm/yyyy. A DataReport on day 05 of month 03 becomes '05/03/yyyy' and then
        ' '03/yyyy', so every line of that month and year lands in the same group.
        sql &= vbCrLf & " , RIGHT(CONVERT(VARCHAR(10), PD.DataReport, 103), 7) AS Periodo"
        sql &= vbCrLf & " ,RIGHT(CONVERT(VARCHAR(10), PD.DataFattura, 103), 7) As DataDoc"
        ' Dividing the summed local amounts by the summed euro amounts gives the group's rate,
        ' weighted by amount. For example, lines with ImportoDepositi 1100 and 550 and
        ' EuroDepositi 1000 and 500 give 1650 / 1500 = 1.1. If a group's euro columns sum to zero,
        ' SQL Server raises a divide-by-zero error when the view is read.
        sql &= vbCrLf & " ,SUM(PD.ImportoDepositi + PD.ImportoPrelievi) / SUM(PD.EuroDepositi + PD.EuroPrelievi) AS TassoPD"
        ' This correlated subquery averages every CambiInfoEuro rate whose Inizio falls in the
        ' group's invoice month and year and whose IsoValuta equals the currency description.
        ' LEFT(..., 2) of 'mm/yyyy' gives the month text and RIGHT(..., 4) gives the year text.
        ' SQL Server converts both implicitly to compare them with MONTH() and YEAR(). With no
        ' matching rate row, InforEuro is NULL.
        sql &= vbCrLf & " ,(SELECT AVG(Tasso) AS Expr1 FROM CambiInfoEuro"
        sql &= vbCrLf & "           WHERE (MONTH(Inizio) = LEFT(RIGHT(CONVERT(VARCHAR(10), PD.DataFattura, 103), 7), 2)) "
        sql &= vbCrLf & "           AND (YEAR(Inizio) = RIGHT(RIGHT(CONVERT(VARCHAR(10), PD.DataFattura, 103), 7), 4)) "
        sql &= vbCrLf & "           AND (IsoValuta = V.Descrizione))  AS InforEuro"
        sql &= vbCrLf & " , PD.Definito "
        sql &= vbCrLf & " , PD.IdValuta"
        sql &= vbCrLf & " , PD.IdProgettoRendiconto"
        sql &= vbCrLf & " FROM "
        sql &= vbCrLf & " progetti P"
        sql &= vbCrLf & " INNER JOIN partitadoppia PD ON P.ID = PD.idprogettorendiconto "
        sql &= vbCrLf & " INNER JOIN valute V ON PD.IdValuta = V.Id"
        ' The GROUP BY uses the same computed 'mm/yyyy' strings as the SELECT list, so the raw
        ' dates cannot split a month into several groups. It must repeat the expressions exactly
        ' for the SELECT columns to be valid.
        sql &= vbCrLf & " GROUP BY "
        sql &= vbCrLf & " P.TitoloBreve"
        sql &= vbCrLf & " , PD.ReportLocked"
        sql &= vbCrLf & " , RIGHT(CONVERT(VARCHAR(10),  PD.DataReport, 103), 7)"
        sql &= vbCrLf & " , RIGHT(CONVERT(VARCHAR(10), PD.DataFattura, 103), 7) "
        sql &= vbCrLf & " , V.Descrizione"
        sql &= vbCrLf & " , PD.IdValuta"
        sql &= vbCrLf & " , PD.Definito "
        sql &= vbCrLf & " , PD.IdProgettoRendiconto"
        ' All three conditions test grouping columns, so this HAVING drops the same rows a WHERE
        ' would. Only groups with IdValuta above 1001, ReportLocked 1 and Definito 0 remain.
        sql &= vbCrLf & " HAVING        "
        sql &= vbCrLf & " (PD.IdValuta > 1001) "
        sql &= vbCrLf & " AND (PD.ReportLocked = 1)"
        sql &= vbCrLf & " AND (PD.Definito = 0)"
        sql &= vbCrLf & " )"
        cn.Execute(sql)

        ' Dropping first means each run installs the current definition of EmettiPagamenti. On a
        ' database where the view does not exist yet, the DROP fails and is skipped.
        sql = " DROP view [EmettiPagamenti]"
        cn.Execute(sql)

        ' The view returns one row per FornitoriEmettiPagamenti record, with the paying bank's
        ' details and the supplier's address added. The LEFT join keeps a payment whose IDBanca
        ' matches no BancheSedi row, with its Mio columns NULL. The two INNER joins drop a payment
        ' whose IdFornitore has no contatti row, or whose contact's IdStato has no stati row.
        sql = " create view [EmettiPagamenti] as ("
        sql &= vbCrLf & " SELECT"
        sql &= vbCrLf & " B.nomeconto"
        ' A view cannot hold two columns with the same name. The BancheSedi codes are therefore
        ' aliased with a Mio prefix, while PE.ABI, PE.Cab, PE.CCorrente, PE.Iban and PE.SWIFT from
        ' the payment record keep their own names.
        sql &= vbCrLf & " , B.ABI AS MioAbi"
        sql &= vbCrLf & " , B.CAB AS MioCab"
        sql &= vbCrLf & " , B.ccorrente AS MioCC"
        sql &= vbCrLf & " , B.IBAN AS MioIban"
        sql &= vbCrLf & " , B.Swift AS MioSwift"
        sql &= vbCrLf & " , PE.IdAutonumber"
        sql &= vbCrLf & " , PE.IdScadenziario"
        sql &= vbCrLf & " , PE.Iddebito"
        sql &= vbCrLf & " , PE.idTransazione"
        sql &= vbCrLf & " , PE.IdFornitore"
        sql &= vbCrLf & " , PE.idprogettoRendiconto"
        sql &= vbCrLf & " , PE.NumeroFattura"
        sql &= vbCrLf & " , PE.DataFattura"
        sql &= vbCrLf & " , PE.DataEmissione"
        sql &= vbCrLf & " , PE.DataPresentazione"
        sql &= vbCrLf & " , PE.DataScadenza"
        sql &= vbCrLf & " , PE.ImportoPagamento"
        sql &= vbCrLf & " , PE.ImportoRitenuta"
        sql &= vbCrLf & " , PE.ImportoPagamentoVal"
        sql &= vbCrLf & " , PE.ImportoRitenutaVal"
        sql &= vbCrLf & " , PE.IDBanca"
        sql &= vbCrLf & " , PE.Pagato"
        sql &= vbCrLf & " , PE.Presentata"
        sql &= vbCrLf & " , PE.NumeroDistinta"
        sql &= vbCrLf & " , PE.DataValuta"
        sql &= vbCrLf & " , PE.Note"
        sql &= vbCrLf & " , PE.NumeroPagamento"
        sql &= vbCrLf & " , PE.ABI"
        sql &= vbCrLf & " , PE.Cab"
        sql &= vbCrLf & " , PE.CCorrente"
        sql &= vbCrLf & " , PE.Cin"
        sql &= vbCrLf & " , PE.Iban"
        sql &= vbCrLf & " , PE.SWIFT"
        sql &= vbCrLf & " , PE.Banca"
        sql &= vbCrLf & " , PE.Intestatario"
        sql &= vbCrLf & " , PE.Description"
        sql &= vbCrLf & " , PE.Emetti"
        sql &= vbCrLf & " , PE.Estero"
        sql &= vbCrLf & " , PE.Sepa"
        ' ChrW(224) is the character à, so the column read is NomeSocietà, the same spelling used
        ' literally in the alias. The Città column is built the same way.
        sql &= vbCrLf & " , C.NomeSociet" & ChrW(224) & " AS NomeSocietà"
        sql &= vbCrLf & " , C.Indirizzo AS Indirizzo"
        sql &= vbCrLf & " , C.Citt" & ChrW(224) & " AS Città"
        sql &= vbCrLf & " , C.StatoOProvincia AS StatoOProvincia"
        sql &= vbCrLf & " , C.CAP AS CAP"
        sql &= vbCrLf & " , S.DescStato AS DescStato"
        sql &= vbCrLf & " FROM   FornitoriEmettiPagamenti AS PE "
        sql &= vbCrLf & " LEFT OUTER JOIN BancheSedi AS B ON B.idConto = PE.IDBanca "
        sql &= vbCrLf & " INNER JOIN contatti AS C ON PE.IdFornitore = C.IdContatto "
        sql &= vbCrLf & " INNER JOIN stati AS S ON C.IdStato = S.IdStato"
        sql &= vbCrLf & " )"
        cn.Execute(sql)

        ' BudgetMissing follows the same drop-then-create pattern, so it is rebuilt on every run
        ' and the exercise date written into it is refreshed each time.
        sql = "DROP view [BudgetMissing]  "
        cn.Execute(sql)

        ' The view has two branches. The first returns projects with id above 10000001 whose
        ' Description names no table in INFORMATION_SCHEMA.TABLES and whose IdDateProroga is on or
        ' after the exercise date, with Conta 0. The second returns projects with id above
        ' 10000001 whose Number and Type pair occurs on more than one progetti row, with Conta set
        ' to that count. UNION removes rows that are identical in all five columns.
        sql = "create view [BudgetMissing] as ( "
        sql &= vbCrLf & "SELECT     TOP (100) PERCENT TitoloBreve, Type, Number, Description, 0 As Conta"
        sql &= vbCrLf & "FROM         progetti"
        sql &= vbCrLf & "WHERE   (NOT EXISTS  "
        sql &= vbCrLf & "                          (SELECT     TABLE_NAME"
        sql &= vbCrLf & "                            FROM          INFORMATION_SCHEMA.TABLES AS TABLES_1"
        ' The match is on table name only, across every schema the connection can see. A project
        ' whose Description equals any existing table name is left out of the first branch.
        sql &= vbCrLf & "                            WHERE      (TABLE_NAME = progetti.Description)))"
        sql &= vbCrLf & ("AND id > 10000001")
        ' StringaData writes the value Id_DataEsercizio has at creation time into the view text.
        ' The filter therefore stays fixed until the next rebuild.
        sql &= vbCrLf & ("AND IdDateProroga >=") & StringaData(Id_DataEsercizio)
        sql &= vbCrLf & "UNION "
        ' The inner table has the alias P, so progetti.number and progetti.Type refer to the outer
        ' row, while the bare number and Type refer to the inner one. For example, three progetti
        ' rows sharing Number 5 and the same Type each come out with Conta 3. A Number 5 row with
        ' a different Type is counted on its own.
        sql &= vbCrLf & "SELECT     TOP (100) PERCENT TitoloBreve, Type, Number, Description, (Select Count(Number) from progetti P WHERE number = Progetti.number AND Type=progetti.Type)  As Conta"
        sql &= vbCrLf & "FROM         progetti"
        sql &= vbCrLf & "WHERE id > 10000001 AND (Select Count(Number) from progetti P WHERE number = Progetti.number AND Type=progetti.Type) > 1"
        sql &= vbCrLf & ")"
        cn.Execute(sql)


        ' No DROP comes first, so an existing PartitaDoppiaDiffCambi makes this CREATE fail and be
        ' skipped. Its rows survive the run, and column changes here do not reach existing
        ' databases. The columns follow the partitadoppia line layout, with euro amounts added for
        ' the InforEuro and Uic sources and the two difference columns.
        sql = " CREATE TABLE  PartitaDoppiaDiffCambi("
        sql &= vbCrLf & " [IDTransazione] [int] IDENTITY(1,1) NOT NULL,"
        sql &= vbCrLf & " [NumeroTransazioneTemp] [nvarchar](50)  NULL,"
        sql &= vbCrLf & " [NumeroTransazione] [int] NULL,"
        sql &= vbCrLf & " [DataTransazione] [datetime] NULL,"
        sql &= vbCrLf & " [IDConto] [int] NULL,"
        sql &= vbCrLf & " [IDContatto] [int] NULL,"
        sql &= vbCrLf & " [IdValuta] [int] NULL,"
        sql &= vbCrLf & " [ImportoDepositi] [numeric](19, 4) NULL,"
        sql &= vbCrLf & " [ImportoPrelievi] [numeric](19, 4) NULL,"
        sql &= vbCrLf & " [Description] [nvarchar](60)  NULL,"
        sql &= vbCrLf & " [Ref_Nr] [nvarchar](50)  NULL,"
        sql &= vbCrLf & " [DareRendiconto] [numeric](19, 4) NULL,"
        sql &= vbCrLf & " [AvereRendiconto] [numeric](19, 4) NULL,"
        sql &= vbCrLf & " [EuroDepositi] [numeric](19, 4) NULL,"
        sql &= vbCrLf & " [EuroPrelievi] [numeric](19, 4) NULL,"
        sql &= vbCrLf & " [IdProgetto] [int] NULL,"
        sql &= vbCrLf & " [DataReport] [datetime] NULL,"
        sql &= vbCrLf & " [Spunta] [smallint] NULL,"
        sql &= vbCrLf & " [Correzione] [smallint] NULL,"
        sql &= vbCrLf & " [Definito] [smallint] NULL,"
        sql &= vbCrLf & " [IdSede] [int] NULL,"
        sql &= vbCrLf & " [IdProgettoAdmin] [int] NULL,"
        sql &= vbCrLf & " [ComodoAutoNumberSede] [int] NULL,"
        sql &= vbCrLf & " [idSedeLocale] [int] NULL,"
        sql &= vbCrLf & " [idprogettorendiconto] [int] NULL,"
        sql &= vbCrLf & " [idgruppo] [int] NULL,"
        sql &= vbCrLf & " [SezIva] [int] NULL,"
        sql &= vbCrLf & " [TipoIva] [nvarchar](2)  NULL,"
        sql &= vbCrLf & " [NumeroFattura] [int] NULL,"
        sql &= vbCrLf & " [NumeroFatturaAcquisto] [nvarchar](15)   NULL,"
        sql &= vbCrLf & " [DataFattura] [datetime] NULL,"
        sql &= vbCrLf & " [TraIva] [int] NULL,"
        sql &= vbCrLf & " [Aliquota] [float] NULL,"
        sql &= vbCrLf & " [QuotaDeduzione] [float] NULL,"
        sql &= vbCrLf & " [TassoCambio] [float] NULL,"
        sql &= vbCrLf & " [IdSedeCompetenza] [int] NULL,"
        sql &= vbCrLf & " [IdSedeAmm] [int] NULL,"
        sql &= vbCrLf & " [EuroDepositiInforEuro] [Decimal] (18,2)  NULL,"
        sql &= vbCrLf & " [EuroPrelieviInforEuro] [Decimal] (18,2)  NULL,"
        sql &= vbCrLf & " [EuroDepositiUic] [Decimal] (18,2)  NULL,"
        sql &= vbCrLf & " [EuroPrelieviUic] [Decimal] (18,2)  NULL,"
        sql &= vbCrLf & " [EuroCont] [Decimal] (18,2)  NULL,"
        sql &= vbCrLf & " [eurobilancio] [Decimal] (18,2)  NULL,"
        sql &= vbCrLf & " [EuroReport] [Decimal] (18,2)  NULL,"
        ' Seleziona, DiffCambioInforEuro and DiffCambioUic are NOT NULL with default 0. An INSERT
        ' that leaves them out stores 0 instead of failing.
        sql &= vbCrLf & " [Seleziona] [bit] NOT NULL DEFAULT (0),"
        sql &= vbCrLf & " [DiffCambioInforEuro] [decimal](18, 2) NOT NULL DEFAULT (0),"
        sql &= vbCrLf & " [DiffCambioUic] [decimal](18, 2) NOT NULL DEFAULT (0),"
        sql &= vbCrLf & " [Badge] [nchar](20)  NULL)"
        cn.Execute(sql)


        ' On a database where BilancioOng1 does not exist yet, this DROP fails and the error trap
        ' skips it.
        sql = " DROP view [BilancioOng1]"
        cn.Execute(sql)

        ' TmpBilancio rows are linked by IDgruppocoge to gruppicoge. Each gruppicoge row must
        ' match GruppiCogeRiclCee on both IdCodice/Idgruppi and IDMacroContiCoge/IDMacro, and then
        ' OrdineBilancio on IDMacro. gruppicoge is joined with LEFT OUTER JOIN, but the INNER JOIN
        ' on gruppicoge.IDGruppo then discards the rows where it found no match. Only fully mapped
        ' TmpBilancio rows are summed.
        sql = " CREATE VIEW [BilancioOng1] AS "
        sql &= vbCrLf & " SELECT "
        ' SQL Server accepts ORDER BY inside a view definition only together with TOP. That is the
        ' role of TOP 100 PERCENT here and in the other ordered views.
        sql &= vbCrLf & " TOP 100 PERCENT "
        ' Concatenating a Date converts it to text in the current culture's date format.
        ' DataInizio and DataFine are therefore string columns, fixed when the view is created.
        ' Because this view is dropped first, they take the year of the latest run.
        sql &= vbCrLf & "'" & Id_datadaDefinitiva & "' as DataInizio, "
        sql &= vbCrLf & "'" & Id_DataFineDef & "' as DataFine, "
        sql &= vbCrLf & " OrdineBilancio.ordine, "
        sql &= vbCrLf & " OrdineBilancio.IDMacro as idmacro, "
        sql &= vbCrLf & " OrdineBilancio.Natura as natura, "
        sql &= vbCrLf & " GruppiCogeRiclCee.IdCodice as IdCodice, "
        sql &= vbCrLf & " GruppiCogeRiclCee.Conto as conto,"
        sql &= vbCrLf & " gruppicoge.Gruppi as gruppi, "
        sql &= vbCrLf & " gruppicoge.Sottogruppi as sottogruppi, "
        sql &= vbCrLf & " gruppicoge.Dettagli as dettagli, "
        sql &= vbCrLf & " gruppicoge.BudgetItem as budgetitem, "
        ' Importo sums ParzialeEuroConto and AnnoPrecedente sums the prior-year column over every
        ' TmpBilancio row of the group. One output row therefore carries both years for the same
        ' ordine, macro, code, account and group levels.
        sql &= vbCrLf & " SUM(TmpBilancio.ParzialeEuroConto) As Importo,"
        sql &= vbCrLf & " sum(TmpBilancio.AnnoPrecedente) as AnnoPrecedente"
        sql &= vbCrLf & " FROM "
        sql &= vbCrLf & " OrdineBilancio "
        sql &= vbCrLf & " INNER JOIN GruppiCogeRiclCee ON OrdineBilancio.IDMacro = GruppiCogeRiclCee.IDMacro "
        sql &= vbCrLf & " left outer  JOIN gruppicoge ON GruppiCogeRiclCee.IdCodice = gruppicoge.Idgruppi "
        sql &= vbCrLf & "                               and "
        sql &= vbCrLf & "                                GruppiCogeRiclCee.IDMacroContiCoge = gruppicoge.IDMacro "
        sql &= vbCrLf & " INNER JOIN TmpBilancio ON gruppicoge.IDGruppo = TmpBilancio.IDgruppocoge"
        sql &= vbCrLf & " GROUP BY "
        sql &= vbCrLf & " OrdineBilancio.ordine, "
        sql &= vbCrLf & " OrdineBilancio.IDMacro, "
        sql &= vbCrLf & " OrdineBilancio.Natura, "
        sql &= vbCrLf & " GruppiCogeRiclCee.IdCodice, "
        sql &= vbCrLf & " GruppiCogeRiclCee.Conto,"
        sql &= vbCrLf & " gruppicoge.Gruppi, "
        sql &= vbCrLf & " gruppicoge.Sottogruppi, "
        sql &= vbCrLf & " gruppicoge.Dettagli, "
        sql &= vbCrLf & " gruppicoge.BudgetItem "
        ' A group is kept when either the current total or the prior-year total is non-zero.
        ' For example, Importo 500 with AnnoPrecedente 0 is kept. BilancioOng and
        ' BilancioEsporta have no such filter.
        sql &= vbCrLf & " HAVING      (NOT (SUM(TmpBilancio.ParzialeEuroConto) = 0)) OR (NOT (SUM(TmpBilancio.AnnoPrecedente) = 0))"
        ' Rows are ordered by macro, then code, account, group and subgroup, all ascending. Within
        ' one subgroup, rows that differ only in Dettagli or BudgetItem come with the largest
        ' summed amount first, because DESC applies only to that last key.
        sql &= vbCrLf & " ORDER BY "
        sql &= vbCrLf & " OrdineBilancio.IDMacro, "
        sql &= vbCrLf & " GruppiCogeRiclCee.IdCodice, "
        sql &= vbCrLf & " GruppiCogeRiclCee.Conto,"
        sql &= vbCrLf & " gruppicoge.Gruppi, "
        sql &= vbCrLf & " gruppicoge.Sottogruppi, "
        sql &= vbCrLf & " SUM(TmpBilancio.ParzialeEuroConto)  DESC"
        cn.Execute(sql)


        ' No DROP comes before BilancioOng, so an existing definition is kept and this CREATE is
        ' skipped. It groups TmpBilancio on its own classification columns without joining the
        ' reclassification tables. A TmpBilancio row is therefore counted even when it has no
        ' gruppicoge mapping, and rows sharing all nine grouping values merge into one.
        sql = " CREATE VIEW [BilancioOng] AS "
        sql &= vbCrLf & " SELECT "
        sql &= vbCrLf & " TOP 100 PERCENT "
        sql &= vbCrLf & " tmpbilancio.IDMastro, "
        sql &= vbCrLf & " tmpbilancio.IDMacro as idmacro, "
        sql &= vbCrLf & " tmpbilancio.Natura as natura, "
        sql &= vbCrLf & " tmpbilancio.IdCodice, "
        sql &= vbCrLf & " tmpbilancio.Conto,"
        sql &= vbCrLf & " tmpbilancio.Gruppi, "
        sql &= vbCrLf & " tmpbilancio.Sottogruppi, "
        sql &= vbCrLf & " tmpbilancio.dettagli, "
        sql &= vbCrLf & " tmpbilancio.BudgetItem, "
        sql &= vbCrLf & " SUM(TmpBilancio.ParzialeEuroConto) As Importo,"
        sql &= vbCrLf & " sum(TmpBilancio.AnnoPrecedente) as AnnoPrecedente"
        sql &= vbCrLf & " FROM "
        sql &= vbCrLf & " TmpBilancio "
        sql &= vbCrLf & " GROUP BY "
        sql &= vbCrLf & " tmpbilancio.IDMastro, "
        sql &= vbCrLf & " tmpbilancio.IDMacro, "
        sql &= vbCrLf & " tmpbilancio.Natura, "
        sql &= vbCrLf & " tmpbilancio.IdCodice, "
        sql &= vbCrLf & " tmpbilancio.Conto,"
        sql &= vbCrLf & " tmpbilancio.Gruppi, "
        sql &= vbCrLf & " tmpbilancio.Sottogruppi, "
        sql &= vbCrLf & " tmpbilancio.dettagli, "
        sql &= vbCrLf & " tmpbilancio.BudgetItem"
        sql &= vbCrLf & " ORDER BY "
        sql &= vbCrLf & " tmpbilancio.IDMastro, "
        sql &= vbCrLf & " tmpbilancio.IDMacro, "
        sql &= vbCrLf & " tmpbilancio.IdCodice, "
        sql &= vbCrLf & " tmpbilancio.Conto,"
        sql &= vbCrLf & " tmpbilancio.Gruppi, "
        sql &= vbCrLf & " tmpbilancio.Sottogruppi, "
        sql &= vbCrLf & " SUM(TmpBilancio.ParzialeEuroConto)  desc"
        cn.Execute(sql)


        ' The work table name is TempLgg followed by NomePc as it stands, so each workstation gets
        ' its own table. Here NomePc is not passed through Controlla_stringa, unlike the
        ' InserimentoProgetto and CorrezioneContabilita names below. Dropping first gives an empty
        ' table with the current layout on every run. When the table does not exist, the DROP
        ' fails and is skipped.
        sql = "DROP TABLE [TempLgg" & NomePc & "] "
        cn.Execute(sql)

        ' The square brackets keep the concatenated name a single identifier, even when NomePc
        ' contains spaces or hyphens.
        sql = "CREATE TABLE [TempLgg" & NomePc & "] ("
        sql &= vbCrLf & "[IDTransazione] [int] IDENTITY(1,1) NOT NULL"
        sql &= vbCrLf & ",[NumeroTransazioneTemp] [nvarchar](50) NULL"
        sql &= vbCrLf & ",[NumeroTransazione] [int] NULL"
        sql &= vbCrLf & ",[DataTransazione] [smalldatetime] NULL"
        sql &= vbCrLf & ",[IDConto] [int] NULL"
        sql &= vbCrLf & ",[IDContatto] [int] NULL"
        sql &= vbCrLf & ",[IdValuta] [int] NULL"
        ' The four amount columns are NOT NULL with default 0, so rows inserted without them hold
        ' 0 and sums over them never meet NULL. Amounts here are decimal(18, 2) and dates are
        ' smalldatetime, whereas PartitaDoppiaDiffCambi uses numeric(19, 4) and datetime. A value
        ' copied in is rounded to two decimals and to the minute.
        sql &= vbCrLf & ",[ImportoDepositi] [decimal](18, 2) NOT NULL Default 0"
        sql &= vbCrLf & ",[ImportoPrelievi] [decimal](18, 2) NOT NULL Default 0"
        sql &= vbCrLf & ",[Description] [nvarchar](255) NULL"
        sql &= vbCrLf & ",[Ref_Nr] [nvarchar](255) NULL"
        sql &= vbCrLf & ",[EuroDepositi] [decimal](18, 2) NOT NULL Default 0"
        sql &= vbCrLf & ",[EuroPrelievi] [decimal](18, 2) NOT NULL Default 0"
        sql &= vbCrLf & ",[IdProgetto] [int] NULL"
        sql &= vbCrLf & ",[DataReport] [smalldatetime] NULL"
        sql &= vbCrLf & ",[ID_CPartita] [int] NULL"
        sql &= vbCrLf & ",[IDContatto1] [int] NULL"
        sql &= vbCrLf & ",[IdAutoNumber] [int] NULL"
        sql &= vbCrLf & ",[IdSede] [int] NULL"
        sql &= vbCrLf & ",[IdProgettoAdmin] [int] NULL"
        sql &= vbCrLf & ",[ProgressivoEuro] [decimal](18, 2) NULL"
        sql &= vbCrLf & ",[ProgressivoLocal] [decimal](18, 2) NULL"
        sql &= vbCrLf & ",[IdProgettoRendiconto] [int] NULL"
        sql &= vbCrLf & ",[idGruppo] [int] NULL"
        sql &= vbCrLf & ",[SezIva] [int] NULL"
        sql &= vbCrLf & ",[TipoIva] [nvarchar](2) NULL"
        sql &= vbCrLf & ",[NumeroFattura] [int] NULL"
        sql &= vbCrLf & ",[NumeroFatturaAcquisto] [nvarchar](15) NULL"
        sql &= vbCrLf & ",[DataFattura] [smalldatetime] NULL"
        sql &= vbCrLf & ",[TraIva] [int] NULL"
        sql &= vbCrLf & ",[Aliquota] [float] NULL"
        sql &= vbCrLf & ",[QuotaDeduzione] [float] NULL"
        sql &= vbCrLf & ",[TassoCambio] [decimal](18, 2) NULL"
        sql &= vbCrLf & ",[IdSedeCompetenza] [int] NULL"
        sql &= vbCrLf & ",[Spunta] [smallint] NULL"
        sql &= vbCrLf & ",[Correzione] [smallint] NULL"
        sql &= vbCrLf & ",[Definito] [smallint] NULL"
        sql &= vbCrLf & ",[idSedeAmm] [int] NULL"
        sql &= vbCrLf & ",[idPagamento] [int] NULL"
        sql &= vbCrLf & ",[badge] [nvarchar](20) NULL"
        sql &= vbCrLf & ",[NrRes] INT NULL"
        sql &= vbCrLf & ",[Quantita] Decimal(12,2) NULL"
        sql &= vbCrLf & ",[Prezzo] Decimal(18,2) NULL"
        sql &= vbCrLf & ",[NrPr] nvarchar(20) NULL"
        sql &= vbCrLf & " )"
        cn.Execute(sql)


        ' BilancioEsporta uses the same joins and date columns as BilancioOng1 but groups only
        ' down to Conto. The gruppi, sottogruppi, dettagli and budgetitem levels are therefore
        ' summed together. No DROP comes first, so once the view exists its DataInizio and
        ' DataFine keep the text from the run that created it.
        sql = " CREATE VIEW [BilancioEsporta] AS "
        sql &= vbCrLf & " SELECT "
        sql &= vbCrLf & " TOP 100 PERCENT "
        sql &= vbCrLf & "'" & Id_datadaDefinitiva & "' as DataInizio, "
        sql &= vbCrLf & "'" & Id_DataFineDef & "' as DataFine, "
        sql &= vbCrLf & " OrdineBilancio.ordine, "
        sql &= vbCrLf & " OrdineBilancio.IDMacro as idmacro, "
        sql &= vbCrLf & " OrdineBilancio.Natura as natura, "
        sql &= vbCrLf & " GruppiCogeRiclCee.IdCodice as IdCodice, "
        sql &= vbCrLf & " GruppiCogeRiclCee.Conto as conto,"
        sql &= vbCrLf & " SUM(TmpBilancio.ParzialeEuroConto) As Importo,"
        sql &= vbCrLf & " sum(TmpBilancio.AnnoPrecedente) as AnnoPrecedente"
        sql &= vbCrLf & " FROM "
        sql &= vbCrLf & " OrdineBilancio "
        sql &= vbCrLf & " INNER JOIN GruppiCogeRiclCee ON OrdineBilancio.IDMacro = GruppiCogeRiclCee.IDMacro "
        sql &= vbCrLf & " left outer  JOIN gruppicoge ON GruppiCogeRiclCee.IdCodice = gruppicoge.Idgruppi "
        sql &= vbCrLf & "                               AND"
        sql &= vbCrLf & "                                GruppiCogeRiclCee.IDMacroContiCoge = gruppicoge.IDMacro "
        sql &= vbCrLf & " INNER JOIN TmpBilancio ON gruppicoge.IDGruppo = TmpBilancio.IDgruppocoge"
        sql &= vbCrLf & " GROUP BY "
        sql &= vbCrLf & " OrdineBilancio.ordine, "
        sql &= vbCrLf & " OrdineBilancio.IDMacro, "
        sql &= vbCrLf & " OrdineBilancio.Natura, "
        sql &= vbCrLf & " GruppiCogeRiclCee.IdCodice, "
        sql &= vbCrLf & " GruppiCogeRiclCee.Conto"
        sql &= vbCrLf & " ORDER BY "
        sql &= vbCrLf & " OrdineBilancio.IDMacro, "
        sql &= vbCrLf & " GruppiCogeRiclCee.IdCodice, "
        sql &= vbCrLf & " GruppiCogeRiclCee.Conto,"

        sql &= vbCrLf & " SUM(TmpBilancio.ParzialeEuroConto)  DESC"
        cn.Execute(sql)


        ' The table is created only when missing. Without a DROP, an existing
        ' tmpStampaBusteProgetti keeps its rows and layout. idAutonumber is the identity column,
        ' numbered from 1 in steps of 1.
        sql = " CREATE TABLE [tmpStampaBusteProgetti]("
        sql &= vbCrLf & " [BusteDettaglio_IdBusta] [int] NULL,"
        sql &= vbCrLf & " [IDContatto] [int] NULL,"
        sql &= vbCrLf & " [Debito_Credito] [nvarchar](7) NULL,"
        sql &= vbCrLf & " [DataBusta] [datetime] NULL,"
        sql &= vbCrLf & " [DataPagamento] [datetime] NULL,"
        sql &= vbCrLf & " [IdSede] [int] NULL,"
        sql &= vbCrLf & " [IdValuta] [int] NULL,"
        sql &= vbCrLf & " [NumeroTransazione] [int] NULL,"
        sql &= vbCrLf & " [InpsDipendente] [Decimal] (18,2)  NULL,"
        sql &= vbCrLf & " [NettoInBusta] [Decimal] (18,2)  NULL,"
        sql &= vbCrLf & " [OneriProgetto] [Decimal] (18,2)  NULL,"
        sql &= vbCrLf & " [CostoValProgetto] [Decimal] (18,2)  NULL,"
        sql &= vbCrLf & " [CostoEuroProgetto] [Decimal] (18,2)  NULL,"
        sql &= vbCrLf & " [BusteTesta_IdBusta] [int] NULL,"
        sql &= vbCrLf & " [IdProgetto] [int] NULL,"
        sql &= vbCrLf & " [IDConto] [int] NULL,"
        sql &= vbCrLf & " [Description] [nvarchar](60) NULL,"
        sql &= vbCrLf & " [PercentualeProgetto] [int] NULL,"
        sql &= vbCrLf & " [DataReport] [datetime] NULL,"
        sql &= vbCrLf & " [Debito_CreditoConguaglio] [nvarchar](7) NULL,"
        sql &= vbCrLf & " [idAutonumber] [int] NOT NULL identity (1,1),"
        sql &= vbCrLf & " [IdSedelocale] [int] NULL,"
        sql &= vbCrLf & " [IdSedeAmm] [int] NULL,"
        ' decimal(18, 0) holds no fractional digits, so a Tasso of 1.25 is stored as 1.
        sql &= vbCrLf & " [Tasso] [decimal](18, 0) NULL"
        sql &= vbCrLf & " )"
        cn.Execute(sql)


        ' tmpStampaBuste follows the same created-when-missing pattern, with an identity
        ' idAutonumber starting at 1. PagamentoSiNo is a NOT NULL bit with default 0, so an insert
        ' that omits it records 0.
        sql = "CREATE TABLE [tmpStampaBuste]("
        sql &= vbCrLf & " [IDContatto] [int] NULL,"
        sql &= vbCrLf & " [Debito_Credito] [nvarchar](7) NULL,"
        sql &= vbCrLf & " [DataBusta] [datetime] NULL,"
        sql &= vbCrLf & " [Datareport] [datetime] NULL,"
        sql &= vbCrLf & " [DataPagamento] [datetime] NULL,"
        sql &= vbCrLf & " [IdValuta] [int] NULL,"
        sql &= vbCrLf & " [NumeroTransazione] [int] NULL,"
        sql &= vbCrLf & " [SaldoBusta] [Decimal] (18,2)  NULL,"
        sql &= vbCrLf & " [BusteTesta_IdBusta] [int] NULL,"
        sql &= vbCrLf & " [IdBusta] [int] NULL,"
        sql &= vbCrLf & " [ImportoLordo] [Decimal] (18,2)  NULL,"
        sql &= vbCrLf & " [PagamentoSiNo] [bit] NOT NULL default 0,"
        sql &= vbCrLf & " [IdProgetto] [int] NULL,"
        sql &= vbCrLf & " [Debito_CreditoConguaglio] [nvarchar](7) NULL,"
        sql &= vbCrLf & " [idAutonumber] [int] NOT NULL identity (1,1),"
        sql &= vbCrLf & " [IdSedelocale] [int] NULL,"
        sql &= vbCrLf & " [IdSedeAmm] [int] NULL,"
        ' As in tmpStampaBusteProgetti, Tasso has scale 0 and is stored without decimals.
        sql &= vbCrLf & " [Tasso] [decimal](18, 0) NULL"
        sql &= vbCrLf & " )"
        cn.Execute(sql)


        ' Controlla_stringa(NomePc) gives the per-workstation suffix. VerificaEsisteTabella is
        ' checked first, so the CREATE runs only when the table is missing and existing rows are
        ' never touched.
        NomeTabella = "InserimentoProgetto" & Controlla_stringa(NomePc)
        If VerificaEsisteTabella(NomeTabella) = False Then
            sql = "CREATE TABLE [" & NomeTabella & "] ("
            sql &= vbCrLf & "  [IDTransazione] [int] IDENTITY (1, 1) NOT NULL ,"
            sql &= vbCrLf & "  [NumeroTransazioneTemp] [nvarchar] (50)  NULL ,"
            sql &= vbCrLf & "  [NumeroTransazione] [int] NULL ,"
            sql &= vbCrLf & "  [DataTransazione] [datetime] NULL ,"
            sql &= vbCrLf & "  [IDConto] [int] NULL ,"
            sql &= vbCrLf & "  [IDContatto] [int] NULL ,"
            sql &= vbCrLf & "  [IdValuta] [int] NULL ,"
            sql &= vbCrLf & "  [ImportoDepositi] [Decimal] (18,2)  NULL ,"
            sql &= vbCrLf & "  [ImportoPrelievi] [Decimal] (18,2)  NULL ,"
            sql &= vbCrLf & "  [Description] [nvarchar] (60)  NULL ,"
            sql &= vbCrLf & "  [Ref_Nr] [nvarchar] (50)  NULL ,"
            sql &= vbCrLf & "  [EuroDepositi] [Decimal] (18,2)  NULL ,"
            sql &= vbCrLf & "  [EuroPrelievi] [Decimal] (18,2)  NULL ,"
            sql &= vbCrLf & "  [IdProgetto] [int] NULL ,"
            sql &= vbCrLf & "  [DataReport] [datetime] NULL ,"
            ' Spunta is a NOT NULL bit whose default '0' SQL Server converts to 0, so every new
            ' row starts at 0.
            sql &= vbCrLf & "  [Spunta] [Bit] not NULL default '0' ,"
            sql &= vbCrLf & "  [Correzione] [smallint] NULL ,"
            sql &= vbCrLf & "  [Definito] [smallint] NULL ,"
            sql &= vbCrLf & "  [IdSede] [int] NULL ,"
            sql &= vbCrLf & "  [IdProgettoAdmin] [int] NULL ,"
            sql &= vbCrLf & "  [idprogettorendiconto] [int] NULL ,"
            sql &= vbCrLf & "  [idgruppo] [int] NULL ,"
            sql &= vbCrLf & "  [IDContoCp] [int] NULL ,"
            sql &= vbCrLf & "  [IDContattoCp] [int] NULL ,"
            sql &= vbCrLf & "  [NumeroFattura] [int] NULL ,"
            sql &= vbCrLf & "  [NumeroFatturaAcquisto] [nvarchar] (15)  NULL ,"
            sql &= vbCrLf & "  [DataFattura] [datetime] NULL ,"
            sql &= vbCrLf & "  [IdSedeCompetenza] [int] NULL,"
            sql &= vbCrLf & "  [IdSedeLocale] [int] null,"
            ' Id_SedeGlobale is concatenated as text, so the default is the value it holds when
            ' the table is created. A later change to Id_SedeGlobale does not alter the default of
            ' an existing table. If the concatenation does not form a valid literal, the CREATE
            ' fails and is skipped.
            sql &= vbCrLf & "  [IdSedeAmm] [int] not NULL default " & Id_SedeGlobale
            sql &= vbCrLf & ", [Badge] nvarchar(20) NULL"
            sql &= vbCrLf & ") "
            cn.Execute(sql)
        End If


        ' CorrezioneContabilita uses the same existence check and per-workstation suffix as
        ' InserimentoProgetto. It has the same columns plus ComodoAutoNumberSedeCp and
        ' ComodoAutoNumberSede, and the same fixed IdSedeAmm default.
        NomeTabella = "CorrezioneContabilita" & Controlla_stringa(NomePc)
        If VerificaEsisteTabella(NomeTabella) = False Then
            On Error Resume Next
            sql = "CREATE TABLE [" & NomeTabella & "] ("
            sql &= vbCrLf & "  [IDTransazione] [int] IDENTITY (1, 1) NOT NULL ,"
            sql &= vbCrLf & "  [NumeroTransazioneTemp] [nvarchar] (50)  NULL ,"
            sql &= vbCrLf & "  [NumeroTransazione] [int] NULL ,"
            sql &= vbCrLf & "  [DataTransazione] [datetime] NULL ,"
            sql &= vbCrLf & "  [IDConto] [int] NULL ,"
            sql &= vbCrLf & "  [IDContatto] [int] NULL ,"
            sql &= vbCrLf & "  [IdValuta] [int] NULL ,"
            sql &= vbCrLf & "  [ImportoDepositi] [Decimal] (18,2)  NULL ,"
            sql &= vbCrLf & "  [ImportoPrelievi] [Decimal] (18,2)  NULL ,"
            sql &= vbCrLf & "  [Description] [nvarchar] (60)  NULL ,"
            sql &= vbCrLf & "  [Ref_Nr] [nvarchar] (50)  NULL ,"
            sql &= vbCrLf & "  [EuroDepositi] [Decimal] (18,2)  NULL ,"
            sql &= vbCrLf & "  [EuroPrelievi] [Decimal] (18,2)  NULL ,"
            sql &= vbCrLf & "  [IdProgetto] [int] NULL ,"
            sql &= vbCrLf & "  [DataReport] [datetime] NULL ,"
            sql &= vbCrLf & "  [Spunta] [Bit] not NULL default '0' ,"
            sql &= vbCrLf & "  [Correzione] [smallint] NULL ,"
            sql &= vbCrLf & "  [Definito] [smallint] NULL ,"
            sql &= vbCrLf & "  [IdSede] [int] NULL ,"
            sql &= vbCrLf & "  [IdProgettoAdmin] [int] NULL ,"
            sql &= vbCrLf & "  [idprogettorendiconto] [int] NULL ,"
            sql &= vbCrLf & "  [idgruppo] [int] NULL ,"
            sql &= vbCrLf & "  [IDContoCp] [int] NULL ,"
            sql &= vbCrLf & "  [IDContattoCp] [int] NULL ,"
            sql &= vbCrLf & "  [NumeroFattura] [int] NULL ,"
            sql &= vbCrLf & "  [NumeroFatturaAcquisto] [nvarchar] (15)  NULL ,"
            sql &= vbCrLf & "  [DataFattura] [datetime] NULL ,"
            sql &= vbCrLf & "  [ComodoAutoNumberSedeCp] [int] NULL,"
            sql &= vbCrLf & "  [ComodoAutoNumberSede] [int] NULL,"
            sql &= vbCrLf & "  [IdSedeCompetenza] [int] NULL,"
            sql &= vbCrLf & "  [idsedelocale] [int] NULL,"
            sql &= vbCrLf & "  [IdSedeAmm] [int] not NULL default " & Id_SedeGlobale & ","
            sql &= vbCrLf & "  [Badge] nvarchar(20) NULL"
            sql &= vbCrLf & ") "
            cn.Execute(sql)
        End If

        NomeTabella = "InserimentoProgetto" & Controlla_stringa(NomePc)
        On Error Resume Next
        ' TabellaUn has one name shared by every workstation and no DROP before it. An existing
        ' table keeps its rows, and this CREATE is skipped. Budget, BudgetRealizzato,
        ' BudgetImpegnato and dataPerido each come as twelve numbered columns, 1 to 12. Quoted
        ' defaults such as '0' are converted by SQL Server to the bit or numeric column type.
        sql = "CREATE TABLE [TabellaUn]("
        sql &= vbCrLf & " [idautonumber] [int] IDENTITY(1,1) NOT NULL,"
        sql &= vbCrLf & " [IDprogetto] [int] NULL,"
        sql &= vbCrLf & " [DataInizio] [smalldatetime] NULL,"
        sql &= vbCrLf & " [datafine] [smalldatetime] NULL,"
        sql &= vbCrLf & " [idconto] [int] NULL,"
        sql &= vbCrLf & " [idValuta] [int] NULL,"
        sql &= vbCrLf & " [BudgetItem] [nvarchar](255) NULL,"
        sql &= vbCrLf & " [category] [nvarchar](255) NULL,"
        sql &= vbCrLf & " [idtipoconto] [int] NULL,"
        sql &= vbCrLf & " [ContoReport] [nvarchar](255) NULL,"
        sql &= vbCrLf & " [NomeConto] [nvarchar](255) NULL,"
        sql &= vbCrLf & " [PContribution] [bit] NOT NULL DEFAULT ('0'),"
        sql &= vbCrLf & " [O_Contribution] [bit] NOT NULL DEFAULT ('0'),"
        ' numeric(9, 2) allows seven integer digits and two decimals, so each quota column holds
        ' values up to 9999999.99.
        sql &= vbCrLf & " [QuotaOng] [numeric](9, 2) NOT NULL DEFAULT ('0'),"
        sql &= vbCrLf & " [QuotaTerzi] [numeric](9, 2) NOT NULL DEFAULT ('0'),"
        sql &= vbCrLf & " [QuotaAltri] [numeric](9, 2) NOT NULL DEFAULT ('0'),"
        sql &= vbCrLf & " [FirstBudgetApproved] [numeric](18, 2) NULL,"
        sql &= vbCrLf & " [revision] [numeric](18, 2) NULL,"
        sql &= vbCrLf & " [BudgetApproved] [numeric](18, 2) NULL,"
        sql &= vbCrLf & " [Budget1] [numeric](18, 2) NULL,"
        sql &= vbCrLf & " [Budget2] [numeric](18, 2) NULL,"
        sql &= vbCrLf & " [Budget3] [numeric](18, 2) NULL,"
        sql &= vbCrLf & " [Budget4] [numeric](18, 2) NULL,"
        sql &= vbCrLf & " [Budget5] [numeric](18, 2) NULL,"
        sql &= vbCrLf & " [Budget6] [numeric](18, 2) NULL,"
        sql &= vbCrLf & " [Budget7] [numeric](18, 2) NULL,"
        sql &= vbCrLf & " [Budget8] [numeric](18, 2) NULL,"
        sql &= vbCrLf & " [Budget9] [numeric](18, 2) NULL,"
        sql &= vbCrLf & " [Budget10] [numeric](18, 2) NULL,"
        sql &= vbCrLf & " [Budget11] [numeric](18, 2) NULL,"
        sql &= vbCrLf & " [Budget12] [numeric](18, 2) NULL,"
        sql &= vbCrLf & " [BudgetRealizzato1] [numeric](18, 2) NULL,"
        sql &= vbCrLf & " [BudgetRealizzato2] [numeric](18, 2) NULL,"
        sql &= vbCrLf & " [BudgetRealizzato3] [numeric](18, 2) NULL,"
        sql &= vbCrLf & " [BudgetRealizzato4] [numeric](18, 2) NULL,"
        sql &= vbCrLf & " [BudgetRealizzato5] [numeric](18, 2) NULL,"
        sql &= vbCrLf & " [BudgetRealizzato6] [numeric](18, 2) NULL,"
        sql &= vbCrLf & " [BudgetRealizzato7] [numeric](18, 2) NULL,"
        sql &= vbCrLf & " [BudgetRealizzato8] [numeric](18, 2) NULL,"
        sql &= vbCrLf & " [BudgetRealizzato9] [numeric](18, 2) NULL,"
        sql &= vbCrLf & " [BudgetRealizzato10] [numeric](18, 2) NULL,"
        sql &= vbCrLf & " [BudgetRealizzato11] [numeric](18, 2) NULL,"
        sql &= vbCrLf & " [BudgetRealizzato12] [numeric](18, 2) NULL,"
        sql &= vbCrLf & " [BudgetImpegnato1] [numeric](18, 2) NULL,"
        sql &= vbCrLf & " [BudgetImpegnato2] [numeric](18, 2) NULL,"
        sql &= vbCrLf & " [BudgetImpegnato3] [numeric](18, 2) NULL,"
        sql &= vbCrLf & " [BudgetImpegnato4] [numeric](18, 2) NULL,"
        sql &= vbCrLf & " [BudgetImpegnato5] [numeric](18, 2) NULL,"
        sql &= vbCrLf & " [BudgetImpegnato6] [numeric](18, 2) NULL,"
        sql &= vbCrLf & " [BudgetImpegnato7] [numeric](18, 2) NULL,"
        sql &= vbCrLf & " [BudgetImpegnato8] [numeric](18, 2) NULL,"
        sql &= vbCrLf & " [BudgetImpegnato9] [numeric](18, 2) NULL,"
        sql &= vbCrLf & " [BudgetImpegnato10] [numeric](18, 2) NULL,"
        sql &= vbCrLf & " [BudgetImpegnato11] [numeric](18, 2) NULL,"
        sql &= vbCrLf & " [BudgetImpegnato12] [numeric](18, 2) NULL,"
        ' IdContatto and the five Fornitori columns are NOT NULL with default 0. A row inserted
        ' without them carries 0 there.
        sql &= vbCrLf & " [IdContatto] [int] NOT NULL DEFAULT (0),"
        sql &= vbCrLf & " [CostoFornitori] [decimal](18, 2) NOT NULL DEFAULT (0),"
        sql &= vbCrLf & " [FornitoriPrecedente] [decimal](18, 2) NOT NULL DEFAULT (0),"
        sql &= vbCrLf & " [FornitoriIncrementi] [decimal](18, 2) NOT NULL DEFAULT (0),"
        sql &= vbCrLf & " [FornitoriDecrementi] [decimal](18, 2) NOT NULL DEFAULT (0),"
        sql &= vbCrLf & " [FornitoriSaldo] [decimal](18, 2) NOT NULL DEFAULT (0),"
        sql &= vbCrLf & " [dataPerido1] [smalldatetime] NULL,"
        sql &= vbCrLf & " [dataPerido2] [smalldatetime] NULL,"
        sql &= vbCrLf & " [dataPerido3] [smalldatetime] NULL,"
        sql &= vbCrLf & " [dataPerido4] [smalldatetime] NULL,"
        sql &= vbCrLf & " [dataPerido5] [smalldatetime] NULL,"
        sql &= vbCrLf & " [dataPerido6] [smalldatetime] NULL,"
        sql &= vbCrLf & " [dataPerido7] [smalldatetime] NULL,"
        sql &= vbCrLf & " [dataPerido8] [smalldatetime] NULL,"
        sql &= vbCrLf & " [dataPerido9] [smalldatetime] NULL,"
        sql &= vbCrLf & " [dataPerido10] [smalldatetime] NULL,"
        sql &= vbCrLf & " [dataPerido11] [smalldatetime] NULL,"
        sql &= vbCrLf & " [dataPerido12] [smalldatetime] NULL,"
        sql &= vbCrLf & " [BudgetRealizzato] [numeric](18, 2) NULL"
        sql &= vbCrLf & " )"
        cn.Execute(sql)


        ' TmpRevision takes NomePc unmodified as its suffix, like TempLgg, but is not dropped, so
        ' an existing table keeps its rows and layout. The Expenses, euroexpenses and Budget
        ' families each pair _1_n with _2_n for n from 1 to 6, twelve columns per family. Revision
        ' and BudgetRevised run from 1 to 5.
        sql = "CREATE TABLE [TmpRevision" & NomePc & "] ("
        sql &= vbCrLf & " [ID] int NOT NULL identity(1,1),"
        sql &= vbCrLf & " [IDConto] int NULL,"
        sql &= vbCrLf & " [IDValuta] int NULL,"
        sql &= vbCrLf & " [NumeroConto] nvarchar (80) NULL,"
        sql &= vbCrLf & " [NomeConto] nvarchar (100) NULL,"
        sql &= vbCrLf & " [TipoConto] nvarchar (40) NULL,"
        sql &= vbCrLf & " [IdTipoConto] int NULL,"
        sql &= vbCrLf & " [ContoReport] nvarchar (40) NULL,"
        ' Every amount column is money NOT NULL with default 0 except XRate, which defaults to 1.
        ' A row inserted without a rate therefore gets an XRate of 1.
        sql &= vbCrLf & " [XRate] money NOT NULL default 1,"
        sql &= vbCrLf & " [Expenses_1_1] money NOT NULL default 0,"
        sql &= vbCrLf & " [Expenses_2_1] money NOT NULL default 0,"
        sql &= vbCrLf & " [Expenses_1_2] money NOT NULL default 0,"
        sql &= vbCrLf & " [Expenses_2_2] money NOT NULL default 0,"
        sql &= vbCrLf & " [Expenses_1_3] money NOT NULL default 0,"
        sql &= vbCrLf & " [Expenses_2_3] money NOT NULL default 0,"
        sql &= vbCrLf & " [Expenses_1_4] money NOT NULL default 0,"
        sql &= vbCrLf & " [Expenses_2_4] money NOT NULL default 0,"
        sql &= vbCrLf & " [Expenses_1_5] money NOT NULL default 0,"
        sql &= vbCrLf & " [Expenses_2_5] money NOT NULL default 0,"
        sql &= vbCrLf & " [Expenses_1_6] money NOT NULL default 0,"
        sql &= vbCrLf & " [Expenses_2_6] money NOT NULL default 0,"
        sql &= vbCrLf & " [euroexpenses_1_1] money NOT NULL default 0,"
        sql &= vbCrLf & " [euroexpenses_2_1] money NOT NULL default 0,"
        sql &= vbCrLf & " [euroexpenses_1_2] money NOT NULL default 0,"
        sql &= vbCrLf & " [euroexpenses_2_2] money NOT NULL default 0,"
        sql &= vbCrLf & " [euroexpenses_1_3] money NOT NULL default 0,"
        sql &= vbCrLf & " [euroexpenses_2_3] money NOT NULL default 0,"
        sql &= vbCrLf & " [euroexpenses_1_4] money NOT NULL default 0,"
        sql &= vbCrLf & " [euroexpenses_2_4] money NOT NULL default 0,"
        sql &= vbCrLf & " [euroexpenses_1_5] money NOT NULL default 0,"
        sql &= vbCrLf & " [euroexpenses_2_5] money NOT NULL default 0,"
        sql &= vbCrLf & " [euroexpenses_1_6] money NOT NULL default 0,"
        sql &= vbCrLf & " [euroexpenses_2_6] money NOT NULL default 0,"
        sql &= vbCrLf & " [Budget_1_1] money NOT NULL default 0,"
        sql &= vbCrLf & " [Budget_2_1] money NOT NULL default 0,"
        sql &= vbCrLf & " [Budget_1_2] money NOT NULL default 0,"
        sql &= vbCrLf & " [Budget_2_2] money NOT NULL default 0,"
        sql &= vbCrLf & " [Budget_1_3] money NOT NULL default 0,"
        sql &= vbCrLf & " [Budget_2_3] money NOT NULL default 0,"
        sql &= vbCrLf & " [Budget_1_4] money NOT NULL default 0,"
        sql &= vbCrLf & " [Budget_2_4] money NOT NULL default 0,"
        sql &= vbCrLf & " [Budget_1_5] money NOT NULL default 0,"
        sql &= vbCrLf & " [Budget_2_5] money NOT NULL default 0,"
        sql &= vbCrLf & " [Budget_1_6] money NOT NULL default 0,"
        sql &= vbCrLf & " [Budget_2_6] money NOT NULL default 0,"
        sql &= vbCrLf & " [BudgetApproved] money NOT NULL default 0,"
        sql &= vbCrLf & " [BudgetProposal] money NOT NULL default 0,"
        sql &= vbCrLf & " [Revision1] money NOT NULL default 0,"
        sql &= vbCrLf & " [Revision2] money NOT NULL default 0,"
        sql &= vbCrLf & " [Revision3] money NOT NULL default 0,"
        sql &= vbCrLf & " [Revision4] money NOT NULL default 0,"
        sql &= vbCrLf & " [Revision5] money NOT NULL default 0,"
        sql &= vbCrLf & " [BudgetRevised1] money NOT NULL default 0,"
        sql &= vbCrLf & " [BudgetRevised2] money NOT NULL default 0,"
        sql &= vbCrLf & " [BudgetRevised3] money NOT NULL default 0,"
        sql &= vbCrLf & " [BudgetRevised4] money NOT NULL default 0,"
        sql &= vbCrLf & " [BudgetRevised5] money NOT NULL default 0,"

        sql &= vbCrLf & " [PContribution] bit Not Null default 0,"
        sql &= vbCrLf & " [O_Contribution] bit Not Null default 0,"
        sql &= vbCrLf & " [QuotaTerzi] decimal(9, 2) not NULL default 0,"
        sql &= vbCrLf & " [QuotaOng] decimal(9, 2) not NULL default 0,"
        sql &= vbCrLf & " [QuotaAltri] decimal(9, 2) not NULL default 0"
        sql &= vbCrLf & " )"
        cn.Execute(sql)

        ' No DROP comes before ViewSpesoLStaff. For each partitadoppia line P whose contact has
        ' IdTipoAnagrafica 7, the view joins every line PPC of the same transaction. Each PPC
        ' line, including P itself, is summed under its own account's ContoReport and project. For
        ' example, two expense lines with ImportoDepositi 300 and 200 on accounts sharing one
        ' ContoReport and project give Speso 500 for that contact.
        sql = " CREATE VIEW [ViewSpesoLStaff] AS ("
        sql &= vbCrLf & " SELECT     "
        sql &= vbCrLf & " P.IDContatto"
        sql &= vbCrLf & " , P.NumeroTransazione"
        sql &= vbCrLf & " , P.IdSede"
        ' Anno is the year of P's transaction date, so spending is split by calendar year.
        sql &= vbCrLf & " , Year(P.DataTransazione) as Anno"
        sql &= vbCrLf & " , CC.ContoReport"
        sql &= vbCrLf & " , CC.IdProgetto"
        sql &= vbCrLf & " , P.IDValuta"
        ' Each total is deposits minus withdrawals. Speso uses the Importo columns, SpesoEuro the
        ' Euro columns, and SpesoReport uses DareRendiconto minus AvereRendiconto.
        sql &= vbCrLf & " , Sum(PPC.ImportoDepositi - PPC.ImportoPrelievi) AS Speso"
        sql &= vbCrLf & " , SUM(PPC.EuroDepositi - PPC.EuroPrelievi) AS SpesoEuro"
        sql &= vbCrLf & " , SUM(PPC.DareRendiconto - PPC.AvereRendiconto) AS SpesoReport"
        sql &= vbCrLf & " FROM         "
        sql &= vbCrLf & " partitadoppia AS P "
        sql &= vbCrLf & " INNER JOIN contatti ON P.IDContatto = contatti.IdContatto "
        ' Both NumeroTransazione and IdSede are matched, so transactions that share a number at
        ' different sedi stay apart.
        sql &= vbCrLf & " INNER JOIN partitadoppia AS PPC ON PPC.NumeroTransazione = P.NumeroTransazione AND PPC.IdSede = P.IdSede"
        sql &= vbCrLf & " INNER JOIN conti AS CC ON PPC.IDConto = CC.IdConto "
        sql &= vbCrLf & " WHERE     (contatti.IdTipoAnagrafica = 7)"
        sql &= vbCrLf & " GROUP BY "
        sql &= vbCrLf & " P.IDContatto"
        sql &= vbCrLf & " , P.NumeroTransazione"
        sql &= vbCrLf & " , P.IdSede"
        sql &= vbCrLf & " , Year(P.DataTransazione)"
        sql &= vbCrLf & " , CC.ContoReport"
        sql &= vbCrLf & " , CC.IdProgetto"
        sql &= vbCrLf & " , P.IDValuta"
        ' CC.IdProgetto is a grouping column, so this HAVING works as a row filter. Only lines on
        ' accounts with IdProgetto above 10000001 are summed, the same id threshold BudgetMissing
        ' uses for progetti.
        sql &= vbCrLf & " HAVING      (CC.IdProgetto > 10000001)"
        sql &= vbCrLf & " )"
        cn.Execute(sql)


        ' EstraiCostiBadge is rebuilt each run. The DROP is skipped when the view does not exist
        ' yet.
        sql = "DROP view EstraiCostiBadge "
        cn.Execute(sql)

        ' The view lists euro amounts per transaction and badge for accounts with IdMastro 4, in
        ' two UNION branches. The first covers lines that carry their own Badge. It sums
        ' EuroDepositi minus EuroPrelievi per project, sede, transaction, badge, date and account,
        ' so deposits of 150 and withdrawals of 50 on one account give costo 100. Result column
        ' names come from this branch.
        sql = "CREATE view EstraiCostiBadge as ("
        sql &= vbCrLf & " SELECT "
        sql &= vbCrLf & " Cast(Sum(P.EuroDepositi - P.EuroPrelievi ) as Decimal(18,2)) AS costo,"
        sql &= vbCrLf & " P.idprogettorendiconto,"
        sql &= vbCrLf & " P.IdSedeCompetenza,"
        sql &= vbCrLf & " P.IdSedeAmm,"
        sql &= vbCrLf & " P.NumeroTransazione,"
        sql &= vbCrLf & " P.IdSede,"
        sql &= vbCrLf & " P.Badge,"
        sql &= vbCrLf & " P.dataTransazione, p.idconto"
        sql &= vbCrLf & " From"
        sql &= vbCrLf & " partitadoppia AS P"
        sql &= vbCrLf & " INNER JOIN conti ON P.IDConto = conti.IdConto"
        sql &= vbCrLf & " WHERE     "
        sql &= vbCrLf & "           (conti.IdMastro = 4)"
        sql &= vbCrLf & " Group By"
        sql &= vbCrLf & " P.idprogettorendiconto,"
        sql &= vbCrLf & " P.IdSedeCompetenza,"
        sql &= vbCrLf & " P.IdSedeAmm,"
        sql &= vbCrLf & " P.NumeroTransazione,"
        sql &= vbCrLf & " P.IdSede,"
        sql &= vbCrLf & " P.Badge,"
        sql &= vbCrLf & " P.dataTransazione, p.idconto"
        sql &= vbCrLf & " HAVING      "
        sql &= vbCrLf & " (NOT (P.Badge IS NULL))"
        sql &= vbCrLf & " Union"
        ' The second branch covers transactions where no line carries a badge, and takes the badge
        ' from each line's contact instead. Costo is the euro total of all IdMastro 4 lines of the
        ' transaction, and idConto is the highest such account id. One row appears per distinct
        ' project, sede, date and contact badge, each repeating that total. IdMastro 4 lines of
        ' 200 and 80, with contacts badged B1 and B2, give two rows with Costo 280.
        sql &= vbCrLf & " SELECT"
        sql &= vbCrLf & " CAST((SELECT"
        sql &= vbCrLf & "     SUM(PP.eurodepositi - PP.europrelievi) As expr1"
        sql &= vbCrLf & "        FROM partitadoppia AS pp"
        sql &= vbCrLf & "             INNER JOIN conti AS Cc ON Cc.IdConto = pp.IDConto"
        sql &= vbCrLf & "        Where"
        sql &= vbCrLf & "             (Cc.IdMastro = 4 )"
        sql &= vbCrLf & "        AND (pp.NumeroTransazione = P.NumeroTransazione)"
        sql &= vbCrLf & "        AND (pp.IdSede = P.IdSede)"
        sql &= vbCrLf & " )  as Decimal(18,2)) AS Costo,"
        sql &= vbCrLf & " P.idprogettorendiconto,"
        sql &= vbCrLf & " P.IdSedeCompetenza,"
        sql &= vbCrLf & " P.IdSedeAmm,"
        sql &= vbCrLf & " P.NumeroTransazione,"
        sql &= vbCrLf & " P.IdSede,"
        sql &= vbCrLf & " contatti.Badge,"
        sql &= vbCrLf & " P.dataTransazione,"
        sql &= vbCrLf & " (SELECT"
        sql &= vbCrLf & "     max(pp.idconto) As expr2"
        sql &= vbCrLf & "        FROM partitadoppia AS pp"
        sql &= vbCrLf & "             INNER JOIN conti AS Cc ON Cc.IdConto = pp.IDConto"
        sql &= vbCrLf & "        Where"
        sql &= vbCrLf & "             ( Cc.IdMastro = 4)"
        sql &= vbCrLf & "        AND (pp.NumeroTransazione = P.NumeroTransazione)"
        sql &= vbCrLf & "        AND (pp.IdSede = P.IdSede)"
        sql &= vbCrLf & " ) AS idConto"
        sql &= vbCrLf & " FROM  partitadoppia AS P "
        sql &= vbCrLf & "       INNER JOIN        conti ON P.IDConto = conti.IdConto "
        sql &= vbCrLf & "       INNER JOIN        contatti ON P.IDContatto = contatti.IdContatto"
        ' A transaction is excluded here as soon as any of its lines, on any account, has a
        ' non-null badge. Such a transaction appears only through the first branch, and only for
        ' its badged IdMastro 4 lines.
        sql &= vbCrLf & " where not exists"
        sql &= vbCrLf & " (select badge from Partitadoppia pp where pp.numerotransazione = p.numerotransazione and pp.idsede= p.idsede "
        sql &= vbCrLf & " and not pp.badge  is null)"
        sql &= vbCrLf & " GROUP BY "
        sql &= vbCrLf & " P.idprogettorendiconto, "
        sql &= vbCrLf & " P.IdSedeCompetenza, "
        sql &= vbCrLf & " P.IdSedeAmm, "
        sql &= vbCrLf & " P.DataTransazione, "
        sql &= vbCrLf & " contatti.Badge, "
        sql &= vbCrLf & " P.NumeroTransazione, "
        sql &= vbCrLf & " P.IdSede"
        ' The HAVING repeats the Costo subquery. A transaction whose IdMastro 4 lines net to zero
        ' drops out. So does one with no such lines, because the subquery then gives NULL and NULL
        ' <> 0 is not true. Contacts without a badge are also dropped.
        sql &= vbCrLf & " HAVING      "
        sql &= vbCrLf & " ("
        sql &= vbCrLf & " (SELECT"
        sql &= vbCrLf & "     SUM(PP.eurodepositi - PP.europrelievi) As expr1"
        sql &= vbCrLf & "        FROM partitadoppia AS pp"
        sql &= vbCrLf & "             INNER JOIN conti AS Cc ON Cc.IdConto = pp.IDConto"
        sql &= vbCrLf & "        Where"
        sql &= vbCrLf & "             (Cc.IdMastro = 4 )"
        sql &= vbCrLf & "        AND (pp.NumeroTransazione = P.NumeroTransazione)"
        sql &= vbCrLf & "        AND (pp.IdSede = P.IdSede)"
        sql &= vbCrLf & " ) <> 0) "
        sql &= vbCrLf & " AND (NOT (contatti.Badge IS NULL))"
        sql &= vbCrLf & " )"
        cn.Execute(sql)


        ' EstraiRicaviBadge follows the same drop-and-rebuild pattern as EstraiCostiBadge.
        sql = "DROP view EstraiRicaviBadge "
        cn.Execute(sql)

        ' This view mirrors EstraiCostiBadge, with IdMastro 1 in place of 4 in the filter and in
        ' every correlated subquery. Grouping, zero filter and badge filter are unchanged, so both
        ' views return the same columns in the same order.
        sql = "CREATE view EstraiRicaviBadge as ("
        sql &= vbCrLf & " SELECT "
        sql &= vbCrLf & " Cast(Sum(P.EuroDepositi - P.EuroPrelievi ) as Decimal(18,2)) AS costo,"
        sql &= vbCrLf & " P.idprogettorendiconto,"
        sql &= vbCrLf & " P.IdSedeCompetenza,"
        sql &= vbCrLf & " P.IdSedeAmm,"
        sql &= vbCrLf & " P.NumeroTransazione,"
        sql &= vbCrLf & " P.IdSede,"
        sql &= vbCrLf & " P.Badge,"
        sql &= vbCrLf & " P.dataTransazione, p.idconto"
        sql &= vbCrLf & " From"
        sql &= vbCrLf & " partitadoppia AS P"
        sql &= vbCrLf & " INNER JOIN conti ON P.IDConto = conti.IdConto"
        sql &= vbCrLf & " WHERE     "
        sql &= vbCrLf & "           (conti.IdMastro = 1) "
        sql &= vbCrLf & " Group By"
        sql &= vbCrLf & " P.idprogettorendiconto,"
        sql &= vbCrLf & " P.IdSedeCompetenza,"
        sql &= vbCrLf & " P.IdSedeAmm,"
        sql &= vbCrLf & " P.NumeroTransazione,"
        sql &= vbCrLf & " P.IdSede,"
        sql &= vbCrLf & " P.Badge,"
        sql &= vbCrLf & " P.dataTransazione, p.idconto"
        sql &= vbCrLf & " HAVING      "
        sql &= vbCrLf & " (NOT (P.Badge IS NULL))"
        sql &= vbCrLf & " Union"
        sql &= vbCrLf & " SELECT"
        sql &= vbCrLf & " Cast((SELECT"
        sql &= vbCrLf & "     SUM(PP.eurodepositi - PP.europrelievi) As expr1"
        sql &= vbCrLf & "        FROM partitadoppia AS pp"
        sql &= vbCrLf & "             INNER JOIN conti AS Cc ON Cc.IdConto = pp.IDConto"
        sql &= vbCrLf & "        Where"
        sql &= vbCrLf & "             ( Cc.IdMastro = 1)"
        sql &= vbCrLf & "        AND (pp.NumeroTransazione = P.NumeroTransazione)"
        sql &= vbCrLf & "        AND (pp.IdSede = P.IdSede)"
        sql &= vbCrLf & " )  as Decimal(18,2)) AS Costo,"
        sql &= vbCrLf & " P.idprogettorendiconto,"
        sql &= vbCrLf & " P.IdSedeCompetenza,"
        sql &= vbCrLf & " P.IdSedeAmm,"
        sql &= vbCrLf & " P.NumeroTransazione,"
        sql &= vbCrLf & " P.IdSede,"
        sql &= vbCrLf & " contatti.Badge,"
        sql &= vbCrLf & " P.dataTransazione,"
        sql &= vbCrLf & " (SELECT"
        sql &= vbCrLf & "     max(pp.idconto) As expr2"
        sql &= vbCrLf & "        FROM partitadoppia AS pp"
        sql &= vbCrLf & "             INNER JOIN conti AS Cc ON Cc.IdConto = pp.IDConto"
        sql &= vbCrLf & "        Where"
        sql &= vbCrLf & "             ( Cc.IdMastro = 1)"
        sql &= vbCrLf & "        AND (pp.NumeroTransazione = P.NumeroTransazione)"
        sql &= vbCrLf & "        AND (pp.IdSede = P.IdSede)"
        sql &= vbCrLf & " ) AS idConto"
        sql &= vbCrLf & " FROM  partitadoppia AS P "
        sql &= vbCrLf & "       INNER JOIN        conti ON P.IDConto = conti.IdConto "
        sql &= vbCrLf & "       INNER JOIN        contatti ON P.IDContatto = contatti.IdContatto"
        ' This branch has the same NOT EXISTS on line badges as EstraiCostiBadge. A transaction
        ' whose lines already carry a badge therefore appears only in the first branch. The amount
        ' column is still called costo or Costo, even though it sums IdMastro 1 accounts.
        sql &= vbCrLf & " where not exists"
        sql &= vbCrLf & " (select badge from Partitadoppia pp where pp.numerotransazione = p.numerotransazione and pp.idsede= p.idsede "
        sql &= vbCrLf & " and not pp.badge  is null)"
        sql &= vbCrLf & " GROUP BY "
        sql &= vbCrLf & " P.idprogettorendiconto, "
        sql &= vbCrLf & " P.IdSedeCompetenza, "
        sql &= vbCrLf & " P.IdSedeAmm, "
        sql &= vbCrLf & " P.DataTransazione, "
        sql &= vbCrLf & " contatti.Badge, "
        sql &= vbCrLf & " P.NumeroTransazione, "
        sql &= vbCrLf & " P.IdSede"
        sql &= vbCrLf & " HAVING      "
        sql &= vbCrLf & " ("
        sql &= vbCrLf & " (SELECT"
        sql &= vbCrLf & "     SUM(PP.eurodepositi - PP.europrelievi) As expr1"
        sql &= vbCrLf & "        FROM partitadoppia AS pp"
        sql &= vbCrLf & "             INNER JOIN conti AS Cc ON Cc.IdConto = pp.IDConto"
        sql &= vbCrLf & "        Where"
        sql &= vbCrLf & "             ( Cc.IdMastro = 1)"
        sql &= vbCrLf & "        AND (pp.NumeroTransazione = P.NumeroTransazione)"
        sql &= vbCrLf & "        AND (pp.IdSede = P.IdSede)"
        sql &= vbCrLf & " ) <> 0) "
        sql &= vbCrLf & " AND (NOT (contatti.Badge IS NULL))"
        sql &= vbCrLf & " )"
        cn.Execute(sql)

        On Error Resume Next
        ' VerificaPatrimonialiOng has no DROP before it. It lists each account, contact and
        ' project combination on IdMastro 2 or 3 accounts (BETWEEN includes both ends) whose later
        ' lines leave a non-zero balance in either currency. Deposits of 100 and withdrawals of
        ' 100 in both columns cancel, so that combination is left out. A euro balance of 100 with
        ' a local balance of 0 keeps it.
        sql = " Create view VerificaPatrimonialiOng as ("
        sql &= vbCrLf & " SELECT    partitadoppia.idconto,partitadoppia.idcontatto"
        sql &= vbCrLf & ", idprogettorendiconto "
        sql &= vbCrLf & " From partitadoppia inner join conti on conti.idconto = partitadoppia.idconto"
        sql &= vbCrLf & " where  "
        sql &= vbCrLf & " conti.idmastro between 2 and 3 "
        ' StringaData formats the date from LaDataDef() and writes it into the view text at
        ' creation. Because the view is not dropped, it keeps the date of the run that created it.
        ' The comparison is strict, so lines dated exactly at that value are not counted.
        sql &= vbCrLf & (" and datatransazione > ") & StringaData(LaDataDef())
        sql &= vbCrLf & " group by   partitadoppia.idconto, partitadoppia.idcontatto"
        sql &= vbCrLf & ", idprogettorendiconto "
        sql &= vbCrLf & " HAVING      (NOT (SUM(partitadoppia.EuroDepositi - partitadoppia.EuroPrelievi) = 0))"
        sql &= vbCrLf & " or       (NOT (SUM(partitadoppia.importoDepositi - partitadoppia.importoPrelievi) = 0))"
        sql &= vbCrLf & " )  "
        cn.Execute(sql)

        ' From here, an error jumps to L0, whose Resume Next continues with the statement after
        ' the failing one, so failures are still skipped. Because a handler label is now in use,
        ' the routine must end with Exit Sub before reaching L0.
        On Error GoTo L0
        ' ContaPatrimonialiOng counts the rows of VerificaPatrimonialiOng per account and contact
        ' and keeps pairs seen more than once. These are pairs with an open balance under more
        ' than one project. Account 50 with contact 7 open under two projects gives Conta 2; under
        ' one project it is left out. VerificaPatrimonialiOng must already exist when this CREATE
        ' runs.
        sql = " Create view ContaPatrimonialiOng as ("
        sql &= vbCrLf & " SELECT     COUNT(idconto) AS Conta, idconto, idcontatto"
        sql &= vbCrLf & " From VerificaPatrimonialiOng"
        sql &= vbCrLf & " GROUP BY idconto, idcontatto"
        sql &= vbCrLf & " HAVING      (COUNT(idconto) > 1)"
        sql &= vbCrLf & " )  "
        cn.Execute(sql)


        ' Deletes partitadoppiaCollegate rows whose IdSede and NumeroTransazione pair no longer
        ' has any partitadoppia line. Only the main transaction number is checked;
        ' NumeroTransazione1 to 3 are not examined.
        sql = " DELETE FROM partitadoppiaCollegate "
        sql &= vbCrLf & " WHERE NOT EXISTS (Select NumeroTransazione from partitadoppia "
        sql &= vbCrLf & "                      Where idSede = partitadoppiaCollegate.IdSede"
        sql &= vbCrLf & "                      AND NumeroTransazione = partitadoppiaCollegate.NumeroTransazione"
        sql &= vbCrLf & "                  )"
        cn.Execute(sql)


        ' BKCollIdProg has no DROP before it. For each selected partitadoppiaCollegate row it
        ' returns one row for NumeroTransazione, plus one for each of NumeroTransazione1, 2 and 3
        ' that is above zero. Every row carries IdPrSc1 to IdPrSc4, the idprogettorendiconto of
        ' the four linked transactions at the same sede. UNION merges identical rows, and the
        ' output column is named NumeroTransazione after the first branch.
        sql = " CREATE VIEW BKCollIdProg AS ("
        sql &= vbCrLf & " SELECT        Form, IDSede, NumeroTransazione,"
        ' Each scalar subquery groups the transaction's lines by idprogettorendiconto, so it
        ' returns that transaction's project id, or NULL when there are no lines. It relies on
        ' every line of a transaction sharing one project. With two different values the subquery
        ' returns two rows, and SQL Server raises an error when the view is read.
        sql &= vbCrLf & "                              (SELECT        idprogettorendiconto AS Expr1"
        sql &= vbCrLf & "                                FROM            partitadoppia"
        sql &= vbCrLf & "                                WHERE        (IdSede = PDC.IDSede) AND (NumeroTransazione = PDC.NumeroTransazione)"
        sql &= vbCrLf & "                                GROUP BY idprogettorendiconto) AS IdPrSc1,"
        sql &= vbCrLf & "                              (SELECT        idprogettorendiconto AS Expr1"
        sql &= vbCrLf & "                                FROM            partitadoppia AS partitadoppia_3"
        sql &= vbCrLf & "                                WHERE        (IdSede = PDC.IDSede) AND (NumeroTransazione = PDC.NumeroTransazione1)"
        sql &= vbCrLf & "                                GROUP BY idprogettorendiconto) AS IdPrSc2,"
        sql &= vbCrLf & "                              (SELECT        idprogettorendiconto AS Expr1"
        sql &= vbCrLf & "                                FROM            partitadoppia AS partitadoppia_2"
        sql &= vbCrLf & "                                WHERE        (IdSede = PDC.IDSede) AND (NumeroTransazione = PDC.NumeroTransazione2)"
        sql &= vbCrLf & "                                GROUP BY idprogettorendiconto) AS IdPrSc3,"
        sql &= vbCrLf & "                              (SELECT        idprogettorendiconto AS Expr1"
        sql &= vbCrLf & "                                FROM            partitadoppia AS partitadoppia_1"
        sql &= vbCrLf & "                                WHERE        (IdSede = PDC.IDSede) AND (NumeroTransazione = PDC.NumeroTransazione3)"
        sql &= vbCrLf & "                                GROUP BY idprogettorendiconto) AS IdPrSc4"
        sql &= vbCrLf & " FROM            partitadoppiaCollegate AS PDC"
        ' Form > N'I_GiroConto' is a string comparison under the column's collation. It keeps
        ' forms that sort after that name, such as ones starting with I_P. It excludes I_GiroConto
        ' itself and names that sort before it, such as ones starting with I_A.
        sql &= vbCrLf & " WHERE (Form > N'I_GiroConto')"
        sql &= vbCrLf & " UNION "
        sql &= vbCrLf & " SELECT        Form, IDSede, NumeroTransazione1,"
        sql &= vbCrLf & "                              (SELECT        idprogettorendiconto AS Expr1"
        sql &= vbCrLf & "                                FROM            partitadoppia"
        sql &= vbCrLf & "                                WHERE        (IdSede = PDC.IDSede) AND (NumeroTransazione = PDC.NumeroTransazione)"
        sql &= vbCrLf & "                                GROUP BY idprogettorendiconto) AS IdPrSc1,"
        sql &= vbCrLf & "                              (SELECT        idprogettorendiconto AS Expr1"
        sql &= vbCrLf & "                                FROM            partitadoppia AS partitadoppia_3"
        sql &= vbCrLf & "                                WHERE        (IdSede = PDC.IDSede) AND (NumeroTransazione = PDC.NumeroTransazione1)"
        sql &= vbCrLf & "                                GROUP BY idprogettorendiconto) AS IdPrSc2,"
        sql &= vbCrLf & "                              (SELECT        idprogettorendiconto AS Expr1"
        sql &= vbCrLf & "                                FROM            partitadoppia AS partitadoppia_2"
        sql &= vbCrLf & "                                WHERE        (IdSede = PDC.IDSede) AND (NumeroTransazione = PDC.NumeroTransazione2)"
        sql &= vbCrLf & "                                GROUP BY idprogettorendiconto) AS IdPrSc3,"
        sql &= vbCrLf & "                              (SELECT        idprogettorendiconto AS Expr1"
        sql &= vbCrLf & "                                FROM            partitadoppia AS partitadoppia_1"
        sql &= vbCrLf & "                                WHERE        (IdSede = PDC.IDSede) AND (NumeroTransazione = PDC.NumeroTransazione3)"
        sql &= vbCrLf & "                                GROUP BY idprogettorendiconto) AS IdPrSc4"
        sql &= vbCrLf & " FROM            partitadoppiaCollegate AS PDC"
        ' The first branch lists the main transaction unconditionally. This branch and the next
        ' add a slot only when its number is above zero, so slots holding 0 or NULL produce no
        ' extra row.
        sql &= vbCrLf & " WHERE (Form > N'I_GiroConto') AND NumeroTransazione1 > 0"
        sql &= vbCrLf & " UNION "
        sql &= vbCrLf & " SELECT        Form, IDSede, NumeroTransazione2,"
        sql &= vbCrLf & "                              (SELECT        idprogettorendiconto AS Expr1"
        sql &= vbCrLf & "                                FROM            partitadoppia"
        sql &= vbCrLf & "                                WHERE        (IdSede = PDC.IDSede) AND (NumeroTransazione = PDC.NumeroTransazione)"
        sql &= vbCrLf & "                                GROUP BY idprogettorendiconto) AS IdPrSc1,"
        sql &= vbCrLf & "                              (SELECT        idprogettorendiconto AS Expr1"
        sql &= vbCrLf & "                                FROM            partitadoppia AS partitadoppia_3"
        sql &= vbCrLf & "                                WHERE        (IdSede = PDC.IDSede) AND (NumeroTransazione = PDC.NumeroTransazione1)"
        sql &= vbCrLf & "                                GROUP BY idprogettorendiconto) AS IdPrSc2,"
        sql &= vbCrLf & "                              (SELECT        idprogettorendiconto AS Expr1"
        sql &= vbCrLf & "                                FROM            partitadoppia AS partitadoppia_2"
        sql &= vbCrLf & "                                WHERE        (IdSede = PDC.IDSede) AND (NumeroTransazione = PDC.NumeroTransazione2)"
        sql &= vbCrLf & "                                GROUP BY idprogettorendiconto) AS IdPrSc3,"
        sql &= vbCrLf & "                              (SELECT        idprogettorendiconto AS Expr1"
        sql &= vbCrLf & "                                FROM            partitadoppia AS partitadoppia_1"
        sql &= vbCrLf & "                                WHERE        (IdSede = PDC.IDSede) AND (NumeroTransazione = PDC.NumeroTransazione3)"
        sql &= vbCrLf & "                                GROUP BY idprogettorendiconto) AS IdPrSc4"
        sql &= vbCrLf & " FROM            partitadoppiaCollegate AS PDC"
        sql &= vbCrLf & " WHERE (Form > N'I_GiroConto') AND NumeroTransazione2 > 0"
        sql &= vbCrLf & " UNION "
        sql &= vbCrLf & " SELECT        Form, IDSede, NumeroTransazione3,"
        sql &= vbCrLf & "                              (SELECT        idprogettorendiconto AS Expr1"
        sql &= vbCrLf & "                                FROM            partitadoppia"
        sql &= vbCrLf & "                                WHERE        (IdSede = PDC.IDSede) AND (NumeroTransazione = PDC.NumeroTransazione)"
        sql &= vbCrLf & "                                GROUP BY idprogettorendiconto) AS IdPrSc1,"
        sql &= vbCrLf & "                              (SELECT        idprogettorendiconto AS Expr1"
        sql &= vbCrLf & "                                FROM            partitadoppia AS partitadoppia_3"
        sql &= vbCrLf & "                                WHERE        (IdSede = PDC.IDSede) AND (NumeroTransazione = PDC.NumeroTransazione1)"
        sql &= vbCrLf & "                                GROUP BY idprogettorendiconto) AS IdPrSc2,"
        sql &= vbCrLf & "                              (SELECT        idprogettorendiconto AS Expr1"
        sql &= vbCrLf & "                                FROM            partitadoppia AS partitadoppia_2"
        sql &= vbCrLf & "                                WHERE        (IdSede = PDC.IDSede) AND (NumeroTransazione = PDC.NumeroTransazione2)"
        sql &= vbCrLf & "                                GROUP BY idprogettorendiconto) AS IdPrSc3,"
        sql &= vbCrLf & "                              (SELECT        idprogettorendiconto AS Expr1"
        sql &= vbCrLf & "                                FROM            partitadoppia AS partitadoppia_1"
        sql &= vbCrLf & "                                WHERE        (IdSede = PDC.IDSede) AND (NumeroTransazione = PDC.NumeroTransazione3)"
        sql &= vbCrLf & "                                GROUP BY idprogettorendiconto) AS IdPrSc4"
        sql &= vbCrLf & " FROM            partitadoppiaCollegate AS PDC"
        sql &= vbCrLf & " WHERE (Form > N'I_GiroConto') AND NumeroTransazione3 > 0"
        sql &= vbCrLf & " )"
        cn.Execute(sql)


        ' The call receives the exercise start date, today and 0 while the L0 handler is active.
        ' If it raises an error, execution resumes at the next statement here.
        Call CreaRigheLggFatture(Id_DataEsercizio, Today, 0)

        ' Errors are again skipped inline for the last CREATE. With no DROP before it,
        ' GridTrasferimentoFondi is created only when absent, and its Spunta and Chiuso flags
        ' default to 0.
        On Error Resume Next
        sql = "CREATE TABLE GridTrasferimentoFondi ("
        sql = sql & vbCrLf & "  ID int IDENTITY (1, 1) NOT NULL "
        sql = sql & vbCrLf & ",  Progetto Nvarchar(30) NULL "
        sql = sql & vbCrLf & ",  Inviato Decimal (18,2)  NULL "
        sql = sql & vbCrLf & ",  Ricevuto Decimal (18,2)  NULL "
        sql = sql & vbCrLf & ",  Spunta Bit not NULL default '0' "
        sql = sql & vbCrLf & ",  Chiuso Bit not NULL default '0' "
        sql = sql & vbCrLf & ") "
        cn.Execute(sql)
        ' Exit Sub keeps the normal path from running into L0. Executing Resume Next when no error
        ' is being handled raises a runtime error of its own.
        Exit Sub
L0:
        ' Resume Next continues with the statement after the one that raised the error. Under this
        ' handler, a failing CREATE or call is skipped just as under On Error Resume Next.
        Resume Next
    End Sub
End Module
