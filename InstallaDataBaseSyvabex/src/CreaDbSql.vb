''' <summary>
''' Builds a SQL Server database and its schema by sending plain SQL text over the shared ADO
''' connection cn. CreaDB drops any database with the requested name along with its leftover files.
''' It then creates the database again with the Latin1_General_CI_AS collation, applies option
''' statements chosen by VerSql, and retries its early steps once if one of them fails. CreaViews
''' adds tables, seeds lookup rows and defines reporting views in whatever database cn is using, and
''' skips every statement that errors, so objects that already exist are left as they are. Each
''' statement is assembled in the module-level sql string before execution, and views that read
''' other views are issued after them.
''' </summary>
Module CreaDbSql
''' <summary>
''' Scratch buffer shared by the routines here. Every statement starts with a plain assignment of
''' its first fragment, then gets pieces appended with &amp; and is passed to cn.Execute. A new
''' statement must therefore begin with = and not &amp;, or it would carry the previous text along.
''' </summary>
Dim sql As String
Dim nome_file As String
 
    ''' <summary>
    ''' Works on whatever database cn is currently in and returns nothing to the caller. Whether a
    ''' given object exists afterwards can only be learned by querying the database. Views are
    ''' issued after the tables and views they read, and a view whose source is missing when its
    ''' statement runs is simply absent.
    ''' </summary>
    Private Sub CreaViews()
       
        ' Errors are skipped from here, so a missing StampaRicevuta does not stop the routine.
        ' Because StampaRicevuta is dropped first, it is the only view recreated with the
        ' definition below on every run. Every other CREATE fails quietly on an object that
        ' already exists and keeps the old definition.
        On Error Resume Next
        sql = "drop view StampaRicevuta"
        cn.Execute(sql)
        On Error Resume Next
        ' ValutaMain holds a single settings row keyed by Id 1. Thanks to the column defaults, a
        ' row inserted with only Id still gets IdValutaMain 1001 and IE 1.
        sql = "Create Table ValutaMain ("
        sql = sql & "     Id [int] NOT NULL Default 1,"
        sql = sql & "     IdValutaMain [int] not NULL Default 1001, IE Int not Null default 1"
        sql = sql & " )"
        cn.Execute(sql)
        ' The recordset comes from rrcd1, the same source every lookup below uses. Each one is
        ' opened, used and closed before the next Open, so only one is open at a time.
        Dim rs As ADODB.Recordset
        rs = rrcd1
        ' A keyset cursor with pessimistic locking gives an updatable recordset, which AddNew and
        ' Update need. Filtering on id 1 makes the recordset empty only when the settings row is
        ' missing.
        rs.Open("select * from valutamain where id = 1", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' Inserting only on EOF makes the seed repeatable: a second run finds the row and leaves
        ' its current IdValutaMain untouched, so an edited value is not reset to 1001. IE is not
        ' assigned and takes its column default of 1.
        If rs.EOF = True Then
            rs.AddNew()
            rs.Fields("id").Value = 1
            rs.Fields("IdValutaMain").Value = 1001
            rs.Update()
        End If
        rs.Close()
        rs = Nothing
        ' ProgetiTipoSpesa has no key or unique constraint, so ids 1 to 7 stay unique only because
        ' of the EOF checks that follow each lookup.
        sql = " CREATE TABLE  ProgetiTipoSpesa("
        sql = sql & " ID int NOT NULL,"
        sql = sql & " Descrizione nvarchar(60)  NULL"
        sql = sql & " )"
        cn.Execute(sql)
        Dim rs1 As ADODB.Recordset
        rs1 = rrcd1
        ' Each of the seven blocks from here repeats one pattern for one id: look the id up, and
        ' insert id and description only when it is absent. Existing rows are never updated, so a
        ' description edited later in the table is kept on every run.
        rs1.Open("Select * from ProgetiTipoSpesa where id = 1", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs1.EOF = True Then
            rs1.AddNew()
            rs1.Fields("id").Value = 1
            rs1.Fields("Descrizione").Value = "Oneri Personale Espatriato"
            rs1.Update()
        End If
        rs1.Close()
        rs1 = Nothing
        Dim rs2 As ADODB.Recordset
        rs2 = rrcd1
        rs2.Open("Select * from ProgetiTipoSpesa where id = 2", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs2.EOF = True Then
            rs2.AddNew()
            rs2.Fields("id").Value = 2
            rs2.Fields("Descrizione").Value = "Oneri Personale Locale"
            rs2.Update()
        End If
        rs2.Close()
        rs2 = Nothing
        Dim rs3 As ADODB.Recordset
        rs3 = rrcd1
        rs3.Open("Select * from ProgetiTipoSpesa where id = 3", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs3.EOF = True Then
            rs3.AddNew()
            rs3.Fields("id").Value = 3
            rs3.Fields("Descrizione").Value = "Oneri Diretti in Loco - Escluso personale"
            rs3.Update()
        End If
        rs3.Close()
        rs3 = Nothing
        Dim rs4 As ADODB.Recordset
        rs4 = rrcd1
        rs4.Open("Select * from ProgetiTipoSpesa where id = 4", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs4.EOF = True Then
            rs4.AddNew()
            rs4.Fields("id").Value = 4
            rs4.Fields("Descrizione").Value = "Oneri Diretti in Sede - Escluso personale"
            rs4.Update()
        End If
        rs4.Close()
        rs4 = Nothing
        Dim rs5 As ADODB.Recordset
        rs5 = rrcd1
        rs5.Open("Select * from ProgetiTipoSpesa where id = 5", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs5.EOF = True Then
            rs5.AddNew()
            rs5.Fields("id").Value = 5
            rs5.Fields("Descrizione").Value = "Affitti in Loco"
            rs5.Update()
        End If
        rs5.Close()
        rs5 = Nothing
        Dim rs6 As ADODB.Recordset
        rs6 = rrcd1
        rs6.Open("Select * from ProgetiTipoSpesa where id = 6", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs6.EOF = True Then
            rs6.AddNew()
            rs6.Fields("id").Value = 6
            rs6.Fields("Descrizione").Value = "Oneri di Struttura Loco"
            rs6.Update()
        End If
        rs6.Close()
        rs6 = Nothing
        ' Id 7 is the last seeded category. Nothing loops over a list, so a new category needs its
        ' own block with the next id, following the same open, check, insert and close steps.
        Dim rs7 As ADODB.Recordset
        rs7 = rrcd1
        rs7.Open("Select * from ProgetiTipoSpesa where id = 7", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs7.EOF = True Then
            rs7.AddNew()
            rs7.Fields("id").Value = 7
            rs7.Fields("Descrizione").Value = "Oneri Valorizzati - Escluso personale"
            rs7.Update()
        End If
        rs7.Close()
        rs7 = Nothing
        'View totaliMensiliOng
        sql = " CREATE VIEW [TotaliMensiliOng] AS "
        ' SQL Server rejects ORDER BY inside a view unless TOP is present, so TOP 100 PERCENT is
        ' what lets this definition keep its ORDER BY. A caller that does not sort may still
        ' receive the rows in any order.
        sql = sql & " SELECT top 100 percent "
        sql = sql & " SUM(EuroDepositi - EuroPrelievi) AS Speso,"
        sql = sql & " partitadoppia.idconto , "
        sql = sql & " partitadoppia.IDsedecompetenza, "
        sql = sql & " Year(DataTransazione) as Anno, "
        sql = sql & " Month(DataTransazione) as Mese, "
        sql = sql & " conti.nomeconto"
        sql = sql & " FROM"
        sql = sql & " partitadoppia "
        sql = sql & " INNER JOIN"
        sql = sql & " conti ON partitadoppia.IDConto = conti.IdConto"
        sql = sql & " INNER JOIN"
        sql = sql & " gruppicoge ON conti.IDgruppocoge = gruppicoge.Idgruppo"
        sql = sql & " where "
        ' Group codes are compared as text. BETWEEN 'B.06' AND 'B.09.e' takes every code that
        ' sorts between those strings, such as 'B.07' or 'B.09.a'. LIKE 'C%' adds every code
        ' starting with C.
        sql = sql & " ((gruppicoge.idgruppi between 'B.06' and 'B.09.e' "
        sql = sql & " or "
        sql = sql & " gruppicoge.idgruppi like 'C%') "
        sql = sql & " and (partitadoppia.idprogetto = 10000001)"
        sql = sql & " And (Year(DataTransazione) = 2005"
        sql = sql & " ) And (conti.IdMastro = 4))"
        sql = sql & " GROUP BY "
        sql = sql & " partitadoppia.IDConto, "
        sql = sql & " partitadoppia.IDsedecompetenza, "
        sql = sql & " MONTH(DataTransazione), "
        sql = sql & " YEAR(DataTransazione),"
        ' conti.IdMastro is grouped on but not selected. The filter fixes it at 4, so it never
        ' splits a group.
        sql = sql & " conti.IdMastro , "
        sql = sql & " conti.nomeconto"
        sql = sql & " ORDER BY "
        sql = sql & " partitadoppia.IDsedecompetenza, "
        sql = sql & " partitadoppia.IDConto"
        cn.Execute(sql)
        ' One row per envelope header and payment pair, so an envelope paid in two payments
        ' appears twice. Payments and project are LEFT JOINs, so a header with no payment still
        ' appears with NULL payment columns. Currency, contact and state are inner joins, so a
        ' header without a matching contact, or whose contact has no matching state, disappears
        ' from the view.
        sql = " CREATE VIEW [StampaRicevutaBusta] AS "
        sql = sql & " SELECT"
        sql = sql & " contatti.NomeSocietà, "
        sql = sql & " contatti.Indirizzo, "
        sql = sql & " contatti.CAP, "
        sql = sql & " contatti.Città, "
        sql = sql & " contatti.StatoOProvincia, "
        sql = sql & " stati.DescStato,"
        sql = sql & " bustetesta.IdBusta, "
        sql = sql & " progetti.TitoloBreve AS Progetto, "
        sql = sql & " bustetesta.DataReport, "
        sql = sql & " bustetesta.NumeroTransazione, "
        sql = sql & " bustetesta.IdSede,"
        ' ImportoAcquisto adds the envelope components and subtracts ArrAttuale. For example,
        ' IrpefNetta 100, NettoInBusta 800, Donazione 0, InailDipendente 10, InpsDipendente 90,
        ' ArrPrecedente 5 and ArrAttuale 3 give 1002. A NULL in any of them makes the whole total
        ' NULL, as SQL arithmetic does.
        sql = sql & " (bustetesta.IrpefNetta+bustetesta.NettoInBusta+bustetesta.Donazione+bustetesta.InailDipendente+bustetesta.InpsDipendente+bustetesta.ArrPrecedente-bustetesta.ArrAttuale) as ImportoAcquisto, "
        sql = sql & " bustetesta.IrpefNetta, "
        sql = sql & " bustetesta.NettoInBusta, "
        sql = sql & " valute.Descrizione AS CurrencyAcq,"
        sql = sql & " valute_1.Descrizione AS CurrencyPaym, "
        sql = sql & " BusteTestaPagamento.ImportoPrelievi, "
        sql = sql & " BusteTestaPagamento.EuroPrelievi,"
        sql = sql & " BusteTestaPagamento.Description AS descrizione, "
        sql = sql & " BusteTestaPagamento.Ref_Nr AS NumeroRif,"
        sql = sql & " BusteTestaPagamento.DataReport AS DataRendiconto, "
        sql = sql & " BusteTestaPagamento.numerotransazione AS NumeroRegPagamento"
        sql = sql & " FROM"
        sql = sql & " bustetesta left JOIN"
        sql = sql & " BusteTestaPagamento ON bustetesta.IdBusta = BusteTestaPagamento.IdBusta"
        sql = sql & " INNER JOIN"
        sql = sql & " valute ON bustetesta.IdValuta = valute.Id "
        ' valute is joined twice under different aliases. The header currency gives CurrencyAcq
        ' and the payment currency gives CurrencyPaym, so the two descriptions can differ on the
        ' same row.
        sql = sql & " left JOIN valute valute_1 ON BusteTestaPagamento.idvaluta = valute_1.Id "
        sql = sql & " left JOIN"
        sql = sql & " progetti ON bustetesta.IdProgetto = progetti.ID "
        sql = sql & " INNER JOIN contatti ON contatti.IdContatto = bustetesta.IDContatto"
        sql = sql & " INNER JOIN"
        sql = sql & " stati ON stati.IdStato = contatti.IdStato"
        cn.Execute(sql)

        ' Donatori takes its key from an identity column starting at 1. The vbCrLf between
        ' fragments only lays out the statement text, and SQL Server reads it like a space.
        sql = "CREATE TABLE [Donatori]("
        sql = sql & vbCrLf & "   [idAutonumber] [int] IDENTITY(1,1) NOT NULL,"
        sql = sql & vbCrLf & "   [idContatto] [int] NULL,"
        sql = sql & vbCrLf & "   [DataInizio] [smalldatetime] NULL,"
        sql = sql & vbCrLf & "   [Titolo] [nvarchar](25) NULL,"
        sql = sql & vbCrLf & "   [Nome] [nvarchar](30) NULL,"
        sql = sql & vbCrLf & "   [Cognome] [nvarchar](30) NULL,"
        sql = sql & vbCrLf & "   [Indirizzo] [nvarchar](70) NULL,"
        sql = sql & vbCrLf & "   [cap] [nvarchar](5) NULL,"
        sql = sql & vbCrLf & "   [Citta] [nvarchar](70) NULL,"
        sql = sql & vbCrLf & "   [StatoOProvincia] [nvarchar](30) NULL,"
        sql = sql & vbCrLf & "   [idSottotipo] [int] NULL,"
        sql = sql & vbCrLf & "   [idorigine] [int] NULL,"
        sql = sql & vbCrLf & "   [idsettore] [int] NULL,"
        sql = sql & vbCrLf & "   [idcampagna] [int] NULL,"
        sql = sql & vbCrLf & "   [idArea] [int] NULL,"
        sql = sql & vbCrLf & "   [idStato] [int] NULL,"
        ' Sospesa defaults to 0, so a donor inserted without it counts as not suspended rather
        ' than NULL.
        sql = sql & vbCrLf & "   [Sospesa] [bit] NULL DEFAULT ('0'),"
        sql = sql & vbCrLf & "   [IndirizzoPostaElettronica] [nvarchar](50) NULL,"
        sql = sql & vbCrLf & "   [DataSospensione] [smalldatetime] NULL,"
        sql = sql & vbCrLf & "   [Sesso] [nvarchar](1) NULL,"
        sql = sql & vbCrLf & "   [CodiceFiscale] [nvarchar](16) NULL,"
        sql = sql & vbCrLf & "   [PartitaIva] [nvarchar](13) NULL,"
        sql = sql & vbCrLf & "   [TelCellulare] [nvarchar](50) NULL,"
        sql = sql & vbCrLf & "   [Language] [nvarchar](2) NULL,"
        sql = sql & vbCrLf & "   [TitoloStudio] [nvarchar](50) NULL,"
        sql = sql & vbCrLf & "   [IndirizzoMailWork] [nvarchar](50) NULL"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        ' Reads TotaliMensiliOng, so it can only be created once that view exists. Per account and
        ' year it averages the monthly net amounts and reports the span of months: months 3, 4 and
        ' 7 with Speso 100, 200 and 300 give Media 200, mesi 3, MinMese 3 and MaxMese 7. The
        ' source rows are also split by competence site, so a month booked on two sites counts
        ' twice in mesi and enters the average twice.
        sql = " CREATE VIEW [RiepilogoMensiliOng] as  "
        sql = sql & " SELECT"
        sql = sql & " TOP 100 PERCENT "
        sql = sql & " AVG(Speso) AS Media, "
        sql = sql & " idconto, "
        sql = sql & " Anno, "
        sql = sql & " COUNT(Mese) AS mesi, "
        sql = sql & " nomeconto, MAX(Mese) AS MaxMese,"
        sql = sql & " MIN(Mese) As MinMese"
        sql = sql & " From "
        sql = sql & " TotaliMensiliOng"
        sql = sql & " GROUP BY "
        sql = sql & " idconto, "
        sql = sql & " Anno, "
        sql = sql & " nomeconto"
        sql = sql & " ORDER BY "
        ' Sorting by the month count, descending, puts first the accounts with spending in the
        ' most months.
        sql = sql & " COUNT(Mese) DESC"
        cn.Execute(sql)

        ' Same shape as StampaRicevutaBusta but built on purchases and their payments. Here the
        ' project join is INNER, so a purchase without a matching project is left out. A purchase
        ' without payments still appears, with NULL in the payment columns.
        sql = " CREATE VIEW [StampaRicevuta] as  "
        sql = sql & " SELECT "
        sql = sql & " contatti.NomeSocietà, "
        sql = sql & " contatti.Indirizzo, "
        sql = sql & " contatti.CAP, "
        sql = sql & " contatti.Città, "
        sql = sql & " contatti.StatoOProvincia, "
        sql = sql & " stati.DescStato,"
        sql = sql & " contatti.TelefonoUfficio,"
        sql = sql & " contatti.NumeroFax, "
        sql = sql & " contatti.IndirizzoPostaElettronica, "
        sql = sql & " progetti.TitoloBreve AS Progetto,"
        sql = sql & " Acquisti.DataReport, "
        sql = sql & " Acquisti.Iva, "
        sql = sql & " Acquisti.NumeroTransazione, "
        sql = sql & " Acquisti.IdSede, "
        sql = sql & " valute.Descrizione AS CurrencyAcq, "
        sql = sql & " Acquisti.ImportoAcquisto,"
        sql = sql & " Acquisti.Description, "
        sql = sql & " Acquisti.Ref_Nr, "
        sql = sql & " valute_1.Descrizione AS CurrencyPaym, "
        sql = sql & " AcquistiPagamenti.ImportoPrelievi,"
        sql = sql & " AcquistiPagamenti.EuroPrelievi, "
        sql = sql & " AcquistiPagamenti.Description AS descrizione, "
        sql = sql & " AcquistiPagamenti.Ref_Nr AS NumeroRif,"
        sql = sql & " AcquistiPagamenti.DataReport AS DataRendiconto, "
        sql = sql & " AcquistiPagamenti.numerotransazione AS NumeroRegPagamento"
        sql = sql & " FROM"
        sql = sql & " Acquisti left JOIN"
        sql = sql & " AcquistiPagamenti ON Acquisti.IdAcquisto = AcquistiPagamenti.IdAcquisto"
        sql = sql & " INNER JOIN"
        sql = sql & " valute ON Acquisti.IdValuta = valute.Id "
        sql = sql & " left JOIN valute valute_1 ON AcquistiPagamenti.idvaluta = valute_1.Id "
        sql = sql & " INNER JOIN"
        sql = sql & " progetti ON Acquisti.IdProgetto = progetti.ID "
        sql = sql & " INNER JOIN contatti ON contatti.IdContatto = Acquisti.IDContatto"
        sql = sql & " INNER JOIN"
        sql = sql & " stati ON stati.IdStato = contatti.IdStato"
        cn.Execute(sql)
        ' Chiudere is NOT NULL with default 0, so rows inserted without it are unflagged.
        ' idautonumber is an identity counter, and the table defines no primary key.
        sql = "CREATE TABLE [chiusura] ("
        sql = sql & "[IDConto] int NULL,"
        sql = sql & "[IdContatto] int NULL,"
        sql = sql & "[IdProgetto] int NULL,"
        sql = sql & "[DataTransazione] smalldatetime NULL,"
        sql = sql & "[Chiudere] bit NOT NULL default '0',"
        sql = sql & "[IDC_Partita] int NULL,"
        sql = sql & "[IDC_Partita_Apertura] int NULL,"
        sql = sql & "[IdChiave] nvarchar (50) NULL,"
        sql = sql & "[IdTipoConto] int NULL,"
        sql = sql & "[Importo] money NULL,"
        sql = sql & "[Euro] money NULL,"
        sql = sql & "[IdValuta] int NULL,"
        sql = sql & "[ImportoCash] money NULL,"
        sql = sql & "[EuroCash] money NULL,"
        sql = sql & "[idMacro] int NULL,"
        sql = sql & "[idMacro1] int NULL,"
        sql = sql & "[IdProgettoRendiconto] int NULL,"
        sql = sql & "[BudgetItem] nvarchar (20) NULL,"
        sql = sql & "[TipoConto] int NULL,"
        sql = sql & "[idsedecompetenza] int NULL,"
        sql = sql & "idautonumber int not null identity(1,1)"
        sql = sql & ")"
        cn.Execute(sql)

        ' Utile carries a subset of chiusura's columns (account, project, date, partita, amounts,
        ' currency, report project and site) with its own identity counter.
        sql = "CREATE TABLE [Utile] ("
        sql = sql & "[IDConto] int NULL,"
        sql = sql & "[IdProgetto] int NULL,"
        sql = sql & "[DataTransazione] smalldatetime NULL,"
        sql = sql & "[IDC_Partita] int NULL,"
        sql = sql & "[Importo] money NULL,"
        sql = sql & "[Euro] money NULL,"
        sql = sql & "[IdValuta] int NULL,"
        sql = sql & "[IdProgettoRendiconto] int NULL,"
        sql = sql & "[idsedecompetenza] int NULL,"
        sql = sql & "idautonumber int not null identity(1,1)"
        sql = sql & ")"
        cn.Execute(sql)
        ' The text columns name Latin1_General_CI_AS explicitly, the same collation CreaDB gives
        ' the whole database. In a database created there the clause therefore matches the
        ' default, and comparisons with other text columns meet no collation conflict.
        sql = "CREATE TABLE CalcoloForfait ("
        sql = sql & " [ID] int identity(1,1) NOT NULL,"
        sql = sql & " [DataTransazione] datetime NULL,"
        sql = sql & " [idProgetto] int NULL,"
        sql = sql & " [idconto] int NULL,"
        sql = sql & " [TitoloBreve] [nvarchar] (30) COLLATE Latin1_General_CI_AS NULL ,"
        sql = sql & " [ImportoRecuperoSpese] money NULL,"
        sql = sql & " [ImportoSpeso] money NULL,"
        sql = sql & " [ImportoForfaitRegistrato] money NULL,"
        sql = sql & " [ImportoForfait] money NULL,"
        sql = sql & " [ImportoNote] money NULL,"
        sql = sql & " [ImportoNoteDaEmmettere] money NULL,"
        sql = sql & " [Nomeconto] [nvarchar] (60) COLLATE Latin1_General_CI_AS NULL "
        sql = sql & " )"
        cn.Execute(sql)
        ' Matches PartitaDoppiaDiffCambi column for column, plus DValuta and AValuta at the end.
        ' Amounts use numeric(19,4), while the exchange rate TassoCambio uses numeric(19,6), two
        ' more decimals than the amounts.
        sql = "CREATE TABLE [PartitaDoppiaCDO] ("
        sql = sql & "  [IDTransazione] [int] IDENTITY (1, 1) NOT NULL ,"
        sql = sql & "  [NumeroTransazioneTemp] [nvarchar] (50) COLLATE Latin1_General_CI_AS NULL ,"
        sql = sql & "  [NumeroTransazione] [int] NULL ,"
        sql = sql & "  [DataTransazione] [datetime] NULL ,"
        sql = sql & "  [IDConto] [int] NULL ,"
        sql = sql & "  [IDContatto] [int] NULL ,"
        sql = sql & "  [IdValuta] [int] NULL ,"
        sql = sql & "  [ImportoDepositi] [numeric](19, 4) NULL ,"
        sql = sql & "  [ImportoPrelievi] [numeric](19, 4) NULL ,"
        sql = sql & "  [Description] [nvarchar] (60) COLLATE Latin1_General_CI_AS NULL ,"
        sql = sql & "  [Ref_Nr] [nvarchar] (50) COLLATE Latin1_General_CI_AS NULL ,"
        sql = sql & "  [EuroDepositi] [numeric](19, 4) NULL ,"
        sql = sql & "  [EuroPrelievi] [numeric](19, 4) NULL ,"
        sql = sql & "  [IdProgetto] [int] NULL ,"
        sql = sql & "  [DataReport] [datetime] NULL ,"
        sql = sql & "  [Spunta] [smallint] NULL ,"
        sql = sql & "  [Correzione] [smallint] NULL ,"
        sql = sql & "  [Definito] [smallint] NULL ,"
        sql = sql & "  [IdSede] [int] NULL ,"
        sql = sql & "  [IdProgettoAdmin] [int] NULL ,"
        sql = sql & "  [ComodoAutoNumberSede] [int] NULL ,"
        sql = sql & "  [idSedeLocale] [int] NULL ,"
        sql = sql & "  [idprogettorendiconto] [int] NULL ,"
        sql = sql & "  [idgruppo] [int] NULL ,"
        sql = sql & "  [SezIva] [int] NULL ,"
        sql = sql & "  [TipoIva] [nvarchar] (2) COLLATE Latin1_General_CI_AS NULL ,"
        sql = sql & "  [NumeroFattura] [int] NULL ,"
        sql = sql & "  [NumeroFatturaAcquisto] [nvarchar] (15) COLLATE Latin1_General_CI_AS NULL ,"
        sql = sql & "  [DataFattura] [datetime] NULL ,"
        sql = sql & "  [TraIva] [int] NULL ,"
        sql = sql & "  [Aliquota] [float] NULL ,"
        sql = sql & "  [QuotaDeduzione] [float] NULL ,"
        sql = sql & "  [TassoCambio] [numeric](19, 6) NULL ,"
        sql = sql & "  [IdSedeCompetenza] [int] NULL"
        ' idSedeAmm is NOT NULL with default 0, so inserts that omit it still succeed and store 0.
        sql = sql & ",  [idSedeAmm] [int] not  NULL default 0"
        sql = sql & " ,  [DValuta] [numeric](19, 4) NULL"
        sql = sql & " ,  [AValuta] [numeric](19, 4) NULL"
        sql = sql & ") "
        cn.Execute(sql)
        sql = "CREATE TABLE [PartitaDoppiaDiffCambi] ("
        sql = sql & "  [IDTransazione] [int] IDENTITY (1, 1) NOT NULL ,"
        sql = sql & "  [NumeroTransazioneTemp] [nvarchar] (50) COLLATE Latin1_General_CI_AS NULL ,"
        sql = sql & "  [NumeroTransazione] [int] NULL ,"
        sql = sql & "  [DataTransazione] [datetime] NULL ,"
        sql = sql & "  [IDConto] [int] NULL ,"
        sql = sql & "  [IDContatto] [int] NULL ,"
        sql = sql & "  [IdValuta] [int] NULL ,"
        sql = sql & "  [ImportoDepositi] [numeric](19, 4) NULL ,"
        sql = sql & "  [ImportoPrelievi] [numeric](19, 4) NULL ,"
        sql = sql & "  [Description] [nvarchar] (60) COLLATE Latin1_General_CI_AS NULL ,"
        sql = sql & "  [Ref_Nr] [nvarchar] (50) COLLATE Latin1_General_CI_AS NULL ,"
        sql = sql & "  [EuroDepositi] [numeric](19, 4) NULL ,"
        sql = sql & "  [EuroPrelievi] [numeric](19, 4) NULL ,"
        sql = sql & "  [IdProgetto] [int] NULL ,"
        sql = sql & "  [DataReport] [datetime] NULL ,"
        sql = sql & "  [Spunta] [smallint] NULL ,"
        sql = sql & "  [Correzione] [smallint] NULL ,"
        sql = sql & "  [Definito] [smallint] NULL ,"
        sql = sql & "  [IdSede] [int] NULL ,"
        sql = sql & "  [IdProgettoAdmin] [int] NULL ,"
        sql = sql & "  [ComodoAutoNumberSede] [int] NULL ,"
        sql = sql & "  [idSedeLocale] [int] NULL ,"
        sql = sql & "  [idprogettorendiconto] [int] NULL ,"
        sql = sql & "  [idgruppo] [int] NULL ,"
        sql = sql & "  [SezIva] [int] NULL ,"
        sql = sql & "  [TipoIva] [nvarchar] (2) COLLATE Latin1_General_CI_AS NULL ,"
        sql = sql & "  [NumeroFattura] [int] NULL ,"
        sql = sql & "  [NumeroFatturaAcquisto] [nvarchar] (15) COLLATE Latin1_General_CI_AS NULL ,"
        sql = sql & "  [DataFattura] [datetime] NULL ,"
        sql = sql & "  [TraIva] [int] NULL ,"
        sql = sql & "  [Aliquota] [float] NULL ,"
        sql = sql & "  [QuotaDeduzione] [float] NULL ,"
        sql = sql & "  [TassoCambio] [numeric](19, 6) NULL ,"
        sql = sql & "  [IdSedeCompetenza] [int] NULL"
        sql = sql & ",  [idSedeAmm] [int] not  NULL default 0"
        sql = sql & ") "
        cn.Execute(sql)
        On Error Resume Next


        ' Budget report view over ONG_1, one row per account line. idprogetto, datainizio and
        ' datafine are fixed text literals returned on every row and filter nothing. The planned
        ' figures are summed from ONG_1, and the realised figures come from correlated subqueries
        ' that the loops below append.
        sql = " CREATE VIEW [PreparaStampaBudget] AS "
        sql = sql & " SELECT TOP 100 PERCENT "
        sql = sql & " '10000001' as idprogetto, "
        sql = sql & " '2000-1-1' as datainizio, "
        sql = sql & " '2025-1-1' as datafine, "
        sql = sql & " ONG_1.idconto, "
        sql = sql & " ONG_1.ContoReport, "
        sql = sql & " ONG_1.NomeConto, "
        sql = sql & " ONG_1.PContribution,  "
        sql = sql & " ONG_1.O_Contribution,  "
        sql = sql & "sum( ONG_1.BudgetApproved) as BudgetApproved"
        sql = sql & ", sum(ONG_1.Revision1)  as revision,"
        sql = sql & " sum( ONG_1.BudgetRevised1)  as budgetrevised  "
        sql = sql & " ,"
        ' The budget columns interleave two series: budget_1_k becomes Budget(2k-1) and budget_2_k
        ' becomes Budget(2k). So budget_1_3 lands in Budget5 and budget_2_3 in Budget6.
        sql = sql & " sum(budget_1_1 "
        sql = sql & " ) as Budget1,"
        sql = sql & "sum(budget_2_1 "
        sql = sql & " ) as Budget2,"
        sql = sql & "sum(budget_1_2 "
        sql = sql & " ) as Budget3,"
        sql = sql & "sum(budget_2_2 "
        sql = sql & " ) as Budget4,"
        sql = sql & "sum(budget_1_3 "
        sql = sql & " ) as Budget5,"
        sql = sql & "sum(budget_2_3 "
        sql = sql & " ) as Budget6,"
        sql = sql & "sum(budget_1_4 "
        sql = sql & " ) as Budget7,"
        sql = sql & "sum(budget_2_4 "
        sql = sql & " ) as Budget8,"
        sql = sql & "sum(budget_1_5 "
        sql = sql & " ) as Budget9,"
        sql = sql & "sum(budget_2_5 "
        sql = sql & " ) as Budget10 ,"
        sql = sql & "sum(budget_1_6"
        sql = sql & " ) as Budget11,"
        ' The trailing comma is needed because the loop below appends further select items
        ' directly after this one.
        sql = sql & " sum(budget_2_6) as Budget12,"

        ' DataV holds the boundaries for the realised columns. Index 0 is the start date, and
        ' every later index is the last day of a year, computed from the entry before it.
        Dim DataV(12) As Date
        DataV(0) = DateSerial(2000, 1, 1)
        For i = 1 To 12
            ' Adding one day through the OLE Automation date form moves a 31 December onto 1
            ' January, so each step advances one year. Starting from 1 January of year Y, DataV(1)
            ' is 31 December of Y, DataV(2) is 31 December of Y+1, and DataV(12) is 31 December of
            ' Y+11.
            DataV(i) = DateSerial(Year(Date.FromOADate(DataV(i - 1).ToOADate + 1)), 12, 31)
        Next i
        Dim datae As Date
        ' Builds twelve correlated subqueries, BudgetRealizzato1 to BudgetRealizzato12. Each one
        ' sums the net partitadoppia amounts of the current ONG_1 account whose datareport falls
        ' in one calendar year. The & operator turns i+1 into the digits of the column name.
        For i = 0 To 11
            sql = sql & "("
            sql = sql & " SELECT  Sum(([EuroDepositi]-[europrelievi])) "
            sql = sql & " FROM partitadoppia "
            sql = sql & " where partitadoppia.IDConto =  ONG_1.IDConto "
            sql = sql & " and "
            ' The window for column i+1 starts the day after DataV(i). DateSerial rolls day 32 of
            ' December over to 1 January of the next year, so no month-end arithmetic is needed.
            datae = DateSerial(Year(DataV(i)), Month(DataV(i)), Day(DataV(i)) + 1)
            ' For the first column the lower bound is DataV(0) itself, because it is a start date
            ' and not a year-end. Adding a day there would drop the first day of the first year.
            If i = 0 Then datae = DateSerial(Year(DataV(i)), Month(DataV(i)), Day(DataV(i)))
            ' The bounds pass through StringaData before being spliced into the text. BETWEEN
            ' includes both ends, so adjacent windows neither overlap nor skip a day: one closes
            ' on 31 December and the next opens on 1 January.
            sql = sql & " datareport between " & StringaData(datae) & " and " & StringaData(DataV(i + 1))
            ' Every yearly column ends with a comma, because the whole-period total is always
            ' appended after the twelfth.
            sql = sql & " ) AS BudgetRealizzato" & (i + 1) & ","
        Next i
        ' The final column, BudgetRealizzato, spans DataV(0) to DataV(12), the same days covered
        ' by the twelve yearly windows together.
        sql = sql & "("
        sql = sql & " SELECT  Sum(([EuroDepositi]-[europrelievi]))"
        sql = sql & " FROM partitadoppia "
        sql = sql & " where partitadoppia.IDConto =  ONG_1.IDConto "
        sql = sql & " and "
        datae = DateSerial(Year(DataV(0)), Month(DataV(0)), Day(DataV(0)))
        sql = sql & " datareport between " & StringaData(datae) & " and " & StringaData(DataV(12))
        sql = sql & " )  AS BudgetRealizzato"
        ' ONG_1 must exist when this statement runs. Otherwise the CREATE fails quietly and
        ' PreparaStampaBudget is absent.
        sql = sql & " FROM  ONG_1  "
        sql = sql & " GROUP BY "
        sql = sql & " ONG_1.idconto, "
        sql = sql & " ONG_1.ContoReport, "
        sql = sql & " ONG_1.NomeConto, "
        sql = sql & " ONG_1.PContribution,  "
        sql = sql & " ONG_1.O_Contribution  "
        cn.Execute(sql)
     
        ' The objects below repeat definitions issued above, except BilancioOng1 and BilancioOng,
        ' which appear only here. Only one copy of each pair can create the object. A change to a
        ' repeated definition therefore belongs in the earlier copy, and this later copy takes
        ' effect only when the earlier statement failed for some other reason.
        sql = " CREATE VIEW [TotaliMensiliOng] as  "
        sql = sql & " SELECT top 100 percent "
        sql = sql & " SUM(EuroDepositi - EuroPrelievi) AS Speso,"
        sql = sql & " partitadoppia.idconto , "
        sql = sql & " partitadoppia.IDsedecompetenza, "
        sql = sql & " Year(DataTransazione) as Anno, "
        sql = sql & " Month(DataTransazione) as Mese, "
        sql = sql & " conti.nomeconto"
        sql = sql & " FROM"
        sql = sql & " partitadoppia "
        sql = sql & " INNER JOIN"
        sql = sql & " conti ON partitadoppia.IDConto = conti.IdConto"
        sql = sql & " INNER JOIN"
        sql = sql & " gruppicoge ON conti.IDgruppocoge = gruppicoge.Idgruppo"
        sql = sql & " where "
        sql = sql & " ((gruppicoge.idgruppi between 'B.06' and 'B.09.e' "
        sql = sql & " or "
        sql = sql & " gruppicoge.idgruppi like 'C%') "
        sql = sql & " and (partitadoppia.idprogetto = 10000001)"
        sql = sql & " And (Year(DataTransazione) = 2005"
        sql = sql & " ) And (conti.IdMastro = 4))"
        sql = sql & " GROUP BY "
        sql = sql & " partitadoppia.IDConto, "
        sql = sql & " partitadoppia.IDsedecompetenza, "
        sql = sql & " MONTH(DataTransazione), "
        sql = sql & " YEAR(DataTransazione),"
        sql = sql & " conti.IdMastro , "
        sql = sql & " conti.nomeconto"
        sql = sql & " ORDER BY "
        sql = sql & " partitadoppia.IDsedecompetenza, "
        sql = sql & " partitadoppia.IDConto"
        cn.Execute(sql)

     
        sql = " CREATE VIEW [StampaRicevutaBusta] as  "
        sql = sql & " SELECT"
        sql = sql & " contatti.NomeSocietà, "
        sql = sql & " contatti.Indirizzo, "
        sql = sql & " contatti.CAP, "
        sql = sql & " contatti.Città, "
        sql = sql & " contatti.StatoOProvincia, "
        sql = sql & " stati.DescStato,"
        sql = sql & " bustetesta.IdBusta, "
        sql = sql & " progetti.TitoloBreve AS Progetto, "
        sql = sql & " bustetesta.DataReport, "
        sql = sql & " bustetesta.NumeroTransazione, "
        sql = sql & " bustetesta.IdSede,"
        sql = sql & " (bustetesta.IrpefNetta+bustetesta.NettoInBusta+bustetesta.Donazione+bustetesta.InailDipendente+bustetesta.InpsDipendente+bustetesta.ArrPrecedente-bustetesta.ArrAttuale) as ImportoAcquisto, "
        sql = sql & " bustetesta.IrpefNetta, "
        sql = sql & " bustetesta.NettoInBusta, "
        sql = sql & " valute.Descrizione AS CurrencyAcq,"
        sql = sql & " valute_1.Descrizione AS CurrencyPaym, "
        sql = sql & " BusteTestaPagamento.ImportoPrelievi, "
        sql = sql & " BusteTestaPagamento.EuroPrelievi,"
        sql = sql & " BusteTestaPagamento.Description AS descrizione, "
        sql = sql & " BusteTestaPagamento.Ref_Nr AS NumeroRif,"
        sql = sql & " BusteTestaPagamento.DataReport AS DataRendiconto, "
        sql = sql & " BusteTestaPagamento.numerotransazione AS NumeroRegPagamento"
        sql = sql & " FROM"
        sql = sql & " bustetesta left JOIN"
        sql = sql & " BusteTestaPagamento ON bustetesta.IdBusta = BusteTestaPagamento.IdBusta"
        sql = sql & " INNER JOIN"
        sql = sql & " valute ON bustetesta.IdValuta = valute.Id "
        sql = sql & " left JOIN valute valute_1 ON BusteTestaPagamento.idvaluta = valute_1.Id "
        sql = sql & " left JOIN"
        sql = sql & " progetti ON bustetesta.IdProgetto = progetti.ID "
        sql = sql & " INNER JOIN contatti ON contatti.IdContatto = bustetesta.IDContatto"
        sql = sql & " INNER JOIN"
        sql = sql & " stati ON stati.IdStato = contatti.IdStato"
        cn.Execute(sql)
        ' RiepilogoMensiliOng again comes after TotaliMensiliOng, so the dependency order also
        ' holds in this second round.
        sql = " CREATE VIEW [RiepilogoMensiliOng] as  "
        sql = sql & " SELECT"
        sql = sql & " TOP 100 PERCENT "
        sql = sql & " AVG(Speso) AS Media, "
        sql = sql & " idconto, "
        sql = sql & " Anno, "
        sql = sql & " COUNT(Mese) AS mesi, "
        sql = sql & " nomeconto, MAX(Mese) AS MaxMese,"
        sql = sql & " MIN(Mese) As MinMese"
        sql = sql & " From "
        sql = sql & " TotaliMensiliOng"
        sql = sql & " GROUP BY "
        sql = sql & " idconto, "
        sql = sql & " Anno, "
        sql = sql & " nomeconto"
        sql = sql & " ORDER BY "
        sql = sql & " COUNT(Mese) DESC"
        cn.Execute(sql)
        sql = " CREATE VIEW [StampaRicevuta] as  "
        sql = sql & " SELECT "
        sql = sql & " contatti.NomeSocietà, "
        sql = sql & " contatti.Indirizzo, "
        sql = sql & " contatti.CAP, "
        sql = sql & " contatti.Città, "
        sql = sql & " contatti.StatoOProvincia, "
        sql = sql & " stati.DescStato,"
        sql = sql & " contatti.TelefonoUfficio,"
        sql = sql & " contatti.NumeroFax, "
        sql = sql & " contatti.IndirizzoPostaElettronica, "
        sql = sql & " progetti.TitoloBreve AS Progetto,"
        sql = sql & " Acquisti.DataReport, "
        sql = sql & " Acquisti.Iva, "
        sql = sql & " Acquisti.NumeroTransazione, "
        sql = sql & " Acquisti.IdSede, "
        sql = sql & " valute.Descrizione AS CurrencyAcq, "
        sql = sql & " Acquisti.ImportoAcquisto,"
        sql = sql & " Acquisti.Description, "
        sql = sql & " Acquisti.Ref_Nr, "
        sql = sql & " valute_1.Descrizione AS CurrencyPaym, "
        sql = sql & " AcquistiPagamenti.ImportoPrelievi,"
        sql = sql & " AcquistiPagamenti.EuroPrelievi, "
        sql = sql & " AcquistiPagamenti.Description AS descrizione, "
        sql = sql & " AcquistiPagamenti.Ref_Nr AS NumeroRif,"
        sql = sql & " AcquistiPagamenti.DataReport AS DataRendiconto, "
        sql = sql & " AcquistiPagamenti.numerotransazione AS NumeroRegPagamento"
        sql = sql & " FROM"
        sql = sql & " Acquisti left JOIN"
        sql = sql & " AcquistiPagamenti ON Acquisti.IdAcquisto = AcquistiPagamenti.IdAcquisto"
        sql = sql & " INNER JOIN"
        sql = sql & " valute ON Acquisti.IdValuta = valute.Id "
        sql = sql & " left JOIN valute valute_1 ON AcquistiPagamenti.idvaluta = valute_1.Id "
        sql = sql & " INNER JOIN"
        sql = sql & " progetti ON Acquisti.IdProgetto = progetti.ID "
        sql = sql & " INNER JOIN contatti ON contatti.IdContatto = Acquisti.IDContatto"
        sql = sql & " INNER JOIN"
        sql = sql & " stati ON stati.IdStato = contatti.IdStato"
        cn.Execute(sql)
        sql = "CREATE TABLE [chiusura] ("
        sql = sql & "[IDConto] int NULL,"
        sql = sql & "[IdContatto] int NULL,"
        sql = sql & "[IdProgetto] int NULL,"
        sql = sql & "[DataTransazione] smalldatetime NULL,"
        sql = sql & "[Chiudere] bit NOT NULL default '0',"
        sql = sql & "[IDC_Partita] int NULL,"
        sql = sql & "[IDC_Partita_Apertura] int NULL,"
        sql = sql & "[IdChiave] nvarchar (50) NULL,"
        sql = sql & "[IdTipoConto] int NULL,"
        sql = sql & "[Importo] money NULL,"
        sql = sql & "[Euro] money NULL,"
        sql = sql & "[IdValuta] int NULL,"
        sql = sql & "[ImportoCash] money NULL,"
        sql = sql & "[EuroCash] money NULL,"
        sql = sql & "[idMacro] int NULL,"
        sql = sql & "[idMacro1] int NULL,"
        sql = sql & "[IdProgettoRendiconto] int NULL,"
        sql = sql & "[BudgetItem] nvarchar (20) NULL,"
        sql = sql & "[TipoConto] int NULL,"
        sql = sql & "[idsedecompetenza] int NULL,"
        sql = sql & "idautonumber int not null identity(1,1)"
        sql = sql & ")"
        cn.Execute(sql)

        ' Keeps every OrdineBilancio and GruppiCogeRiclCee pairing. gruppicoge and TmpBilancio are
        ' outer joined, so a reclassification line with no matching group, or with no amounts,
        ' still appears with NULL in Importo. datainizio and datafine are fixed text labels
        ' returned on every row.
        sql = " CREATE VIEW [BilancioOng1] AS "
        sql = sql & " SELECT "
        sql = sql & " TOP 100 PERCENT "
        sql = sql & " '2005-1-1' as datainizio, "
        sql = sql & " '2005-12-31' as datafine, "
        sql = sql & " OrdineBilancio.IDMacro as idmacro, "
        sql = sql & " OrdineBilancio.Natura as natura, "
        sql = sql & " GruppiCogeRiclCee.IdCodice as IdCodice, "
        sql = sql & " GruppiCogeRiclCee.Conto as conto,"
        sql = sql & " gruppicoge.Gruppi as gruppi, "
        sql = sql & " gruppicoge.Sottogruppi as sottogruppi, "
        sql = sql & " gruppicoge.Dettagli as dettagli, "
        sql = sql & " gruppicoge.BudgetItem as budgetitem, "
        ' ParzialeEuroConto and AnnoPrecedente are summed per group and cast to money. For
        ' example, two TmpBilancio rows for the same group with 150.5 and 49.5 give Importo
        ' 200.00.
        sql = sql & " CAST(SUM(TmpBilancio.ParzialeEuroConto) AS money) AS Importo,"
        sql = sql & " CAST(sum(TmpBilancio.AnnoPrecedente)  AS money) as AnnoPrecedente"
        sql = sql & " FROM"
        sql = sql & " OrdineBilancio "
        sql = sql & " INNER JOIN GruppiCogeRiclCee ON "
        sql = sql & " OrdineBilancio.IDMacro = GruppiCogeRiclCee.IDMacro "
        sql = sql & " left outer  JOIN"
        sql = sql & " gruppicoge ON GruppiCogeRiclCee.IdCodice = gruppicoge.Idgruppi "
        sql = sql & " AND"
        sql = sql & " GruppiCogeRiclCee.IDMacroContiCoge = gruppicoge.IDMacro "
        sql = sql & " LEFT OUTER JOIN"
        ' TmpBilancio is matched on gruppicoge.IDGruppo, so its IDConto has to carry group ids for
        ' its amounts to reach a line.
        sql = sql & " TmpBilancio ON gruppicoge.IDGruppo = TmpBilancio.IDConto"
        sql = sql & " GROUP BY "
        sql = sql & " OrdineBilancio.IDMacro, "
        sql = sql & " OrdineBilancio.Natura, "
        sql = sql & " GruppiCogeRiclCee.IdCodice, "
        sql = sql & " GruppiCogeRiclCee.Conto,"
        sql = sql & " gruppicoge.Gruppi, "
        sql = sql & " gruppicoge.Sottogruppi, "
        sql = sql & " gruppicoge.Dettagli, "
        sql = sql & " gruppicoge.BudgetItem "
        sql = sql & " ORDER BY "
        sql = sql & " OrdineBilancio.IDMacro, "
        sql = sql & " GruppiCogeRiclCee.IdCodice, "
        sql = sql & " GruppiCogeRiclCee.Conto,"
        sql = sql & " gruppicoge.Gruppi, "
        sql = sql & " gruppicoge.Sottogruppi, "
        ' Ordering ends with the amount, descending, so among rows that share every earlier sort
        ' key the largest Importo comes first.
        sql = sql & " CAST(SUM(TmpBilancio.ParzialeEuroConto) AS money) DESC"
        cn.Execute(sql)
        ' Same columns as BilancioOng1 minus the date labels. Here gruppicoge is inner joined and
        ' filtered on Number1 greater than 0, so a line with no matching group, or whose group has
        ' Number1 zero or NULL, is dropped.
        sql = " CREATE VIEW [BilancioOng] AS "
        sql = sql & " SELECT "
        sql = sql & " TOP 100 PERCENT "
        sql = sql & " OrdineBilancio.IDMacro as idmacro, "
        sql = sql & " OrdineBilancio.Natura as natura, "
        sql = sql & " GruppiCogeRiclCee.IdCodice as IdCodice, "
        sql = sql & " GruppiCogeRiclCee.Conto as conto,"
        sql = sql & " gruppicoge.Gruppi as gruppi, "
        sql = sql & " gruppicoge.Sottogruppi as sottogruppi, "
        sql = sql & " gruppicoge.Dettagli as dettagli, "
        sql = sql & " gruppicoge.BudgetItem as budgetitem, "
        sql = sql & " CAST(SUM(TmpBilancio.ParzialeEuroConto) AS money) AS Importo,"
        sql = sql & " CAST(sum(TmpBilancio.AnnoPrecedente)  AS money) as AnnoPrecedente"
        sql = sql & " FROM"
        sql = sql & " OrdineBilancio "
        sql = sql & " INNER JOIN GruppiCogeRiclCee ON "
        sql = sql & " OrdineBilancio.IDMacro = GruppiCogeRiclCee.IDMacro "
        sql = sql & " inner  JOIN"
        sql = sql & " gruppicoge ON GruppiCogeRiclCee.IdCodice = gruppicoge.Idgruppi "
        sql = sql & " AND"
        sql = sql & " GruppiCogeRiclCee.IDMacroContiCoge = gruppicoge.IDMacro "
        sql = sql & " LEFT OUTER JOIN"
        sql = sql & " TmpBilancio ON gruppicoge.IDGruppo = TmpBilancio.IDConto"
        sql = sql & " where  (gruppicoge.Number1 > 0)"
        sql = sql & " GROUP BY "
        sql = sql & " OrdineBilancio.IDMacro, "
        sql = sql & " OrdineBilancio.Natura, "
        sql = sql & " GruppiCogeRiclCee.IdCodice, "
        sql = sql & " GruppiCogeRiclCee.Conto,"
        sql = sql & " gruppicoge.Gruppi, "
        sql = sql & " gruppicoge.Sottogruppi, "
        sql = sql & " gruppicoge.Dettagli, "
        sql = sql & " gruppicoge.BudgetItem "
        sql = sql & " ORDER BY "
        sql = sql & " OrdineBilancio.IDMacro, "
        sql = sql & " GruppiCogeRiclCee.IdCodice, "
        sql = sql & " GruppiCogeRiclCee.Conto,"
        sql = sql & " gruppicoge.Gruppi, "
        sql = sql & " gruppicoge.Sottogruppi, "
        sql = sql & " CAST(SUM(TmpBilancio.ParzialeEuroConto) AS money) DESC"
        cn.Execute(sql)
        sql = "CREATE TABLE [Utile] ("
        sql = sql & "[IDConto] int NULL,"
        sql = sql & "[IdProgetto] int NULL,"
        sql = sql & "[DataTransazione] smalldatetime NULL,"
        sql = sql & "[IDC_Partita] int NULL,"
        sql = sql & "[Importo] money NULL,"
        sql = sql & "[Euro] money NULL,"
        sql = sql & "[IdValuta] int NULL,"
        sql = sql & "[IdProgettoRendiconto] int NULL,"
        sql = sql & "[idsedecompetenza] int NULL,"
        sql = sql & "idautonumber int not null identity(1,1)"
        sql = sql & ")"
        cn.Execute(sql)
        ' This copy of CalcoloForfait, and the copies of the tables after it, leave out the
        ' COLLATE clauses. If one of them is the statement that creates its table, the text
        ' columns take the database default collation.
        sql = "CREATE TABLE CalcoloForfait ("
        sql = sql & " [ID] int identity(1,1) NOT NULL,"
        sql = sql & " [DataTransazione] datetime NULL,"
        sql = sql & " [idProgetto] int NULL,"
        sql = sql & " [idconto] int NULL,"
        sql = sql & " [TitoloBreve] [nvarchar] (30)  NULL ,"
        sql = sql & " [ImportoRecuperoSpese] money NULL,"
        sql = sql & " [ImportoSpeso] money NULL,"
        sql = sql & " [ImportoForfaitRegistrato] money NULL,"
        sql = sql & " [ImportoForfait] money NULL,"
        sql = sql & " [ImportoNote] money NULL,"
        sql = sql & " [ImportoNoteDaEmmettere] money NULL,"
        sql = sql & " [Nomeconto] [nvarchar] (60)  NULL "
        sql = sql & " )"
        cn.Execute(sql)
        ' This copy of PartitaDoppiaCDO has no DValuta or AValuta, so a table created by it lacks
        ' those two columns.
        sql = "CREATE TABLE [PartitaDoppiaCDO] ("
        sql = sql & "  [IDTransazione] [int] IDENTITY (1, 1) NOT NULL ,"
        sql = sql & "  [NumeroTransazioneTemp] [nvarchar] (50)  NULL ,"
        sql = sql & "  [NumeroTransazione] [int] NULL ,"
        sql = sql & "  [DataTransazione] [datetime] NULL ,"
        sql = sql & "  [IDConto] [int] NULL ,"
        sql = sql & "  [IDContatto] [int] NULL ,"
        sql = sql & "  [IdValuta] [int] NULL ,"
        sql = sql & "  [ImportoDepositi] [numeric](19, 4) NULL ,"
        sql = sql & "  [ImportoPrelievi] [numeric](19, 4) NULL ,"
        sql = sql & "  [Description] [nvarchar] (60)  NULL ,"
        sql = sql & "  [Ref_Nr] [nvarchar] (50)  NULL ,"
        sql = sql & "  [EuroDepositi] [numeric](19, 4) NULL ,"
        sql = sql & "  [EuroPrelievi] [numeric](19, 4) NULL ,"
        sql = sql & "  [IdProgetto] [int] NULL ,"
        sql = sql & "  [DataReport] [datetime] NULL ,"
        sql = sql & "  [Spunta] [smallint] NULL ,"
        sql = sql & "  [Correzione] [smallint] NULL ,"
        sql = sql & "  [Definito] [smallint] NULL ,"
        sql = sql & "  [IdSede] [int] NULL ,"
        sql = sql & "  [IdProgettoAdmin] [int] NULL ,"
        sql = sql & "  [ComodoAutoNumberSede] [int] NULL ,"
        sql = sql & "  [idSedeLocale] [int] NULL ,"
        sql = sql & "  [idprogettorendiconto] [int] NULL ,"
        sql = sql & "  [idgruppo] [int] NULL ,"
        sql = sql & "  [SezIva] [int] NULL ,"
        sql = sql & "  [TipoIva] [nvarchar] (2)  NULL ,"
        sql = sql & "  [NumeroFattura] [int] NULL ,"
        sql = sql & "  [NumeroFatturaAcquisto] [nvarchar] (15)  NULL ,"
        sql = sql & "  [DataFattura] [datetime] NULL ,"
        sql = sql & "  [TraIva] [int] NULL ,"
        sql = sql & "  [Aliquota] [float] NULL ,"
        sql = sql & "  [QuotaDeduzione] [float] NULL ,"
        sql = sql & "  [TassoCambio] [numeric](19, 6) NULL ,"
        sql = sql & "  [IdSedeCompetenza] [int] NULL"
        sql = sql & ",  [idSedeAmm] [int] not  NULL default 0"
        sql = sql & ") "
        cn.Execute(sql)
        sql = "CREATE TABLE [PartitaDoppiaDiffCambi] ("
        sql = sql & "  [IDTransazione] [int] IDENTITY (1, 1) NOT NULL ,"
        sql = sql & "  [NumeroTransazioneTemp] [nvarchar] (50)  NULL ,"
        sql = sql & "  [NumeroTransazione] [int] NULL ,"
        sql = sql & "  [DataTransazione] [datetime] NULL ,"
        sql = sql & "  [IDConto] [int] NULL ,"
        sql = sql & "  [IDContatto] [int] NULL ,"
        sql = sql & "  [IdValuta] [int] NULL ,"
        sql = sql & "  [ImportoDepositi] [numeric](19, 4) NULL ,"
        sql = sql & "  [ImportoPrelievi] [numeric](19, 4) NULL ,"
        sql = sql & "  [Description] [nvarchar] (60)  NULL ,"
        sql = sql & "  [Ref_Nr] [nvarchar] (50)  NULL ,"
        sql = sql & "  [EuroDepositi] [numeric](19, 4) NULL ,"
        sql = sql & "  [EuroPrelievi] [numeric](19, 4) NULL ,"
        sql = sql & "  [IdProgetto] [int] NULL ,"
        sql = sql & "  [DataReport] [datetime] NULL ,"
        sql = sql & "  [Spunta] [smallint] NULL ,"
        sql = sql & "  [Correzione] [smallint] NULL ,"
        sql = sql & "  [Definito] [smallint] NULL ,"
        sql = sql & "  [IdSede] [int] NULL ,"
        sql = sql & "  [IdProgettoAdmin] [int] NULL ,"
        sql = sql & "  [ComodoAutoNumberSede] [int] NULL ,"
        sql = sql & "  [idSedeLocale] [int] NULL ,"
        sql = sql & "  [idprogettorendiconto] [int] NULL ,"
        sql = sql & "  [idgruppo] [int] NULL ,"
        sql = sql & "  [SezIva] [int] NULL ,"
        sql = sql & "  [TipoIva] [nvarchar] (2)  NULL ,"
        sql = sql & "  [NumeroFattura] [int] NULL ,"
        sql = sql & "  [NumeroFatturaAcquisto] [nvarchar] (15)  NULL ,"
        sql = sql & "  [DataFattura] [datetime] NULL ,"
        sql = sql & "  [TraIva] [int] NULL ,"
        sql = sql & "  [Aliquota] [float] NULL ,"
        sql = sql & "  [QuotaDeduzione] [float] NULL ,"
        sql = sql & "  [TassoCambio] [numeric](19, 6) NULL ,"
        sql = sql & "  [IdSedeCompetenza] [int] NULL"
        sql = sql & ",  [idSedeAmm] [int] not  NULL default 0"
        sql = sql & ") "
        cn.Execute(sql)
    End Sub
    Public Sub Detach_Db(ByRef Nserver As String, ByRef nRoot As String, ByRef nPassw As String, ByRef DBnameNew As String)


    End Sub
    ''' <summary>
    ''' Recreates DBnameNew from nothing: it connects with Sconnect1, drops any database of that
    ''' name, deletes the leftover files, creates the database again and applies the options chosen
    ''' by VerSql. Everything up to CREATE DATABASE runs under Err_Rtn, which allows a single retry
    ''' of the whole sequence. The options after it are applied without stopping on errors. Any data
    ''' already under that name is lost.
    ''' </summary>
    Public Sub CreaDB(ByRef Nserver As String, ByRef nRoot As String, ByRef nPassw As String, ByRef DBnameNew As String, ByRef Sconnect1 As String)
        ' The name is spliced into N'...' literals and [..] identifiers below, so a quote or
        ' closing bracket would break those statements. Such a name makes the routine return at
        ' once, touching nothing and reporting nothing. For example, Prova'1 is refused and
        ' Prova_1 goes ahead.
        If InStr(DBnameNew, "'") > 0 Or InStr(DBnameNew, "]") > 0 Then Exit Sub
        ' Riprova is local, so it starts False on every call and allows exactly one retry per
        ' call.
        Dim Riprova As Boolean
        On Error Resume Next

        ' Replaces the Resume Next set just before. From here up to CREATE DATABASE, any error
        ' jumps to Err_Rtn.
        On Error GoTo Err_Rtn
' Retry target. After a first failure, execution resumes here and repeats every step from opening
' the connection onward.
Inizio:
        ' Every statement below runs on cn, so the login in Sconnect1 needs rights to drop and
        ' create databases and to change server configuration.
        cn.Open(Sconnect1)
       
        ' Checking sysdatabases first means a missing database is not an error, while an existing
        ' one is dropped with all its data. DROP DATABASE fails while other sessions are using the
        ' database, and that failure sends control to Err_Rtn.
        cn.Execute("IF EXISTS (SELECT name FROM master.dbo.sysdatabases WHERE name = N'" & DBnameNew & "') DROP DATABASE [" & DBnameNew & "]")

        ' Deletes files left under either naming scheme (name_dat.mdf and name_log.ldf, or
        ' name.mdf and name.ldf), because CREATE DATABASE refuses to create a file that already
        ' exists. IndirizzoDbSql() is joined directly to the name, so its result must end with a
        ' separator for Prova to map to …\Prova.mdf. Dir and Kill act on this machine's file
        ' system, so they reach the files only when that folder is the one the server writes to.
        If Dir(IndirizzoDbSql() & DBnameNew & "_dat.mdf") <> "" Then Kill(IndirizzoDbSql() & DBnameNew & "_dat.mdf")
        If Dir(IndirizzoDbSql() & DBnameNew & "_log.ldf") <> "" Then Kill(IndirizzoDbSql() & DBnameNew & "_log.ldf")
        If Dir(IndirizzoDbSql() & DBnameNew & ".mdf") <> "" Then Kill(IndirizzoDbSql() & DBnameNew & ".mdf")
        If Dir(IndirizzoDbSql() & DBnameNew & ".ldf") <> "" Then Kill(IndirizzoDbSql() & DBnameNew & ".ldf")
        ' The Err_Rtn handler is still active, so a failure of this server-wide setting also
        ' triggers the retry.
        cn.Execute("sp_configure 'query timeout',0 RECONFIGURE ")
        ' The logical names carry the _dat and _log suffixes, while the physical files are
        ' name.mdf and name.ldf. The log starts at 2 MB, both files grow by 10%, and the collation
        ' matches the Latin1_General_CI_AS clauses used in CreaViews.
        cn.Execute("CREATE DATABASE [" & DBnameNew & "]  ON (NAME = N'" & DBnameNew & "_dat', FILENAME = N'" & IndirizzoDbSql() & DBnameNew & ".mdf' ,  FILEGROWTH = 10%) LOG ON (NAME = N'" & DBnameNew & "_log', FILENAME = N'" & IndirizzoDbSql() & DBnameNew & ".ldf' , SIZE = 2, FILEGROWTH = 10%)  COLLATE Latin1_General_CI_AS")
        ' From here on the database already exists. Any option statement that fails is skipped
        ' without triggering a retry.
        On Error Resume Next

        ' VerSql selects one option set. Only the values 2008, 2016, 2019 and 2022 are handled,
        ' and any other value leaves the new database with the server's defaults.
        If VerSql = "2008" Then
            ' sp_dboption is available only up to SQL Server 2008 R2. This branch turns autoclose,
            ' autoshrink and trunc. log on, whereas the newer branches set AUTO_CLOSE and
            ' AUTO_SHRINK off.
            cn.Execute(" sp_dboption N'" & DBnameNew & "', N'autoclose', N'true'")

            cn.Execute(" sp_dboption N'" & DBnameNew & "', N'bulkcopy', N'true'")

            cn.Execute(" sp_dboption N'" & DBnameNew & "', N'trunc. log', N'true'")

            cn.Execute(" sp_dboption N'" & DBnameNew & "', N'torn page detection', N'true'")

            cn.Execute(" sp_dboption N'" & DBnameNew & "', N'read only', N'false'")

            cn.Execute(" sp_dboption N'" & DBnameNew & "', N'dbo use', N'false'")

            cn.Execute(" sp_dboption N'" & DBnameNew & "', N'single', N'false'")

            cn.Execute(" sp_dboption N'" & DBnameNew & "', N'autoshrink', N'true'")

            cn.Execute(" sp_dboption N'" & DBnameNew & "', N'ANSI null default', N'false'")

            cn.Execute(" sp_dboption N'" & DBnameNew & "', N'recursive triggers', N'false'")

            cn.Execute(" sp_dboption N'" & DBnameNew & "', N'ANSI nulls', N'false'")

            cn.Execute(" sp_dboption N'" & DBnameNew & "', N'concat null yields null', N'false'")

            cn.Execute(" sp_dboption N'" & DBnameNew & "', N'cursor close on commit', N'false'")

            cn.Execute(" sp_dboption N'" & DBnameNew & "', N'default to local cursor', N'false'")

            ' With quoted identifier off, double-quoted text is read as a string literal. The
            ' statements in this module quote names with brackets, which work either way.
            cn.Execute(" sp_dboption N'" & DBnameNew & "', N'quoted identifier', N'false'")

            cn.Execute(" sp_dboption N'" & DBnameNew & "', N'ANSI warnings', N'false'")

            cn.Execute(" sp_dboption N'" & DBnameNew & "', N'auto create statistics', N'true'")

            cn.Execute(" sp_dboption N'" & DBnameNew & "', N'auto update statistics', N'true'")
            ' Unlike the option statements above, which are passed as literals, this one goes
            ' through the shared sql buffer.
            sql = vbCrLf & "ALTER DATABASE [" & DBnameNew & "] SET MULTI_USER"
            cn.Execute(sql)

        Else

            ' Differs from the 2019 and 2022 branch in compatibility level, 130 here against 150,
            ' and in setting RECOVERY FULL, which that branch does not do. The other options
            ' match.
            If VerSql = "2016" Then
                cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET COMPATIBILITY_LEVEL = 130")
                cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET ANSI_NULL_DEFAULT OFF ")
                cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET ANSI_NULLS OFF ")
                cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET ANSI_PADDING OFF ")
                cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET ANSI_WARNINGS OFF ")
                cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET ARITHABORT OFF ")
                cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET AUTO_CLOSE OFF ")
                cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET AUTO_SHRINK OFF ")
                cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET AUTO_CREATE_STATISTICS ON(INCREMENTAL = OFF)")
                cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET AUTO_UPDATE_STATISTICS ON ")
                cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET CURSOR_CLOSE_ON_COMMIT OFF ")
                cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET CURSOR_DEFAULT  GLOBAL ")
                cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET CONCAT_NULL_YIELDS_NULL OFF ")
                cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET NUMERIC_ROUNDABORT OFF ")
                cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET QUOTED_IDENTIFIER OFF ")
                cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET RECURSIVE_TRIGGERS OFF ")
                cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET  DISABLE_BROKER ")
                cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET AUTO_UPDATE_STATISTICS_ASYNC OFF ")
                cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET DATE_CORRELATION_OPTIMIZATION OFF ")
                cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET PARAMETERIZATION SIMPLE ")
                cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET READ_COMMITTED_SNAPSHOT OFF ")
                cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET  READ_WRITE ")
                ' Under full recovery, log records are kept until a log backup, so the log file
                ' keeps growing without one.
                cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET RECOVERY FULL ")
                cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET  MULTI_USER ")
                cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET PAGE_VERIFY CHECKSUM  ")
                cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET TARGET_RECOVERY_TIME = 60 SECONDS ")
                cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET DELAYED_DURABILITY = DISABLED ")
                ' ALTER DATABASE SCOPED CONFIGURATION acts on the current database, so the session
                ' switches to the new one first. cn stays in that database afterwards, which
                ' decides where later statements on cn run.
                cn.Execute("USE [" & DBnameNew & "]")
                cn.Execute("ALTER DATABASE SCOPED CONFIGURATION SET LEGACY_CARDINALITY_ESTIMATION = Off;")
                cn.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET LEGACY_CARDINALITY_ESTIMATION = Primary;")
                cn.Execute("ALTER DATABASE SCOPED CONFIGURATION SET MAXDOP = 0;")
                cn.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET MAXDOP = PRIMARY;")
                cn.Execute("ALTER DATABASE SCOPED CONFIGURATION SET PARAMETER_SNIFFING = On;")
                cn.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET PARAMETER_SNIFFING = Primary;")
                cn.Execute("ALTER DATABASE SCOPED CONFIGURATION SET QUERY_OPTIMIZER_HOTFIXES = Off;")
                cn.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET QUERY_OPTIMIZER_HOTFIXES = Primary;")
                cn.Execute("USE [" & DBnameNew & "]")
                ' Makes PRIMARY the default filegroup only when it is not already. On a freshly
                ' created database, where PRIMARY is already the default, the ALTER is not run.
                cn.Execute("IF NOT EXISTS (SELECT name FROM sys.filegroups WHERE is_default=1 AND name = N'PRIMARY') ALTER DATABASE [" & DBnameNew & "] MODIFY FILEGROUP [PRIMARY] DEFAULT")
            Else
                ' 2019 and 2022 share this branch, and both get compatibility level 150.
                If VerSql = "2019" Or VerSql = "2022" Then
                    cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET COMPATIBILITY_LEVEL = 150")
                    cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET ANSI_NULL_DEFAULT OFF ")
                    cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET ANSI_NULLS OFF ")
                    cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET ANSI_PADDING OFF ")
                    cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET ANSI_WARNINGS OFF ")
                    cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET ARITHABORT OFF ")
                    cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET AUTO_CLOSE OFF ")
                    cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET AUTO_SHRINK OFF ")
                    cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET AUTO_CREATE_STATISTICS ON(INCREMENTAL = OFF)")
                    cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET AUTO_UPDATE_STATISTICS ON ")
                    cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET CURSOR_CLOSE_ON_COMMIT OFF ")
                    cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET CURSOR_DEFAULT  GLOBAL ")
                    cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET CONCAT_NULL_YIELDS_NULL OFF ")
                    cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET NUMERIC_ROUNDABORT OFF ")
                    cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET QUOTED_IDENTIFIER OFF ")
                    cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET RECURSIVE_TRIGGERS OFF ")
                    cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET  DISABLE_BROKER ")
                    cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET AUTO_UPDATE_STATISTICS_ASYNC OFF ")
                    cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET DATE_CORRELATION_OPTIMIZATION OFF ")
                    cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET PARAMETERIZATION SIMPLE ")
                    cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET READ_COMMITTED_SNAPSHOT OFF ")
                    cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET  READ_WRITE ")
                    cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET PARAMETERIZATION SIMPLE ")
                    cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET  MULTI_USER ")
                    cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET PAGE_VERIFY CHECKSUM  ")
                    cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET TARGET_RECOVERY_TIME = 60 SECONDS ")
                    cn.Execute("ALTER DATABASE [" & DBnameNew & "] SET DELAYED_DURABILITY = DISABLED ")
                    cn.Execute("USE [" & DBnameNew & "]")
                    cn.Execute("ALTER DATABASE SCOPED CONFIGURATION SET LEGACY_CARDINALITY_ESTIMATION = Off;")
                    cn.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET LEGACY_CARDINALITY_ESTIMATION = Primary;")
                    cn.Execute("ALTER DATABASE SCOPED CONFIGURATION SET MAXDOP = 0;")
                    cn.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET MAXDOP = PRIMARY;")
                    cn.Execute("ALTER DATABASE SCOPED CONFIGURATION SET PARAMETER_SNIFFING = On;")
                    cn.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET PARAMETER_SNIFFING = Primary;")
                    cn.Execute("ALTER DATABASE SCOPED CONFIGURATION SET QUERY_OPTIMIZER_HOTFIXES = Off;")
                    cn.Execute("ALTER DATABASE SCOPED CONFIGURATION FOR SECONDARY SET QUERY_OPTIMIZER_HOTFIXES = Primary;")
                    cn.Execute("USE [" & DBnameNew & "]")
                    cn.Execute("IF NOT EXISTS (SELECT name FROM sys.filegroups WHERE is_default=1 AND name = N'PRIMARY') ALTER DATABASE [" & DBnameNew & "] MODIFY FILEGROUP [PRIMARY] DEFAULT")
                End If
            End If
        End If
        ' Repeated at the end under Resume Next, so a failure here is ignored rather than retried.
        cn.Execute("sp_configure 'query timeout',0 RECONFIGURE")

        ' Keeps the normal path from falling through into the error handler.
        Exit Sub

Err_Rtn:
        ' A second failure goes to the caller with the original number, source and description.
        ' Nothing done before it is undone.
        If Riprova Then Err.Raise(Err.Number, Err.Source, Err.Description)
        Riprova = True
        ' The connection is closed first because opening an ADO connection that is already open
        ' raises an error, which would make the retry fail at once.
        cn.Close()
        ' Resume clears the error and restarts at Inizio, so a database or files left half-made by
        ' the first attempt are dropped and deleted again before the new CREATE.
        Resume Inizio

    End Sub
    Public Sub Alter_tabelle()
        On Error Resume Next
    End Sub

End Module
