' Rebuilds the scratch tables that other routines fill, one set for each workstation: each table
' name ends with NomePc, so one workstation's working data stays apart from another's in the
' shared database. Inizializza runs every step under On Error Resume Next, so an exception from
' any step is passed over and execution moves on. Five of the six tables are dropped and recreated
' empty. tmpStampaBuste is only created when absent and is otherwise emptied with DELETE. The
' detail-table names are stored in VariabiliComuni so later code can address the same tables.
Partial Module I_PD_Adj
    Public Sub Inizializza()

        ' Errors are ignored for the rest of the routine. On a first run the DROP below fails
        ' because the table does not exist, and the routine still goes on to create it. A failed
        ' CREATE is passed over just as quietly.
        On Error Resume Next
        ' With NomePc set to PC01, for example, this targets [TempLggPC01]. The brackets let the
        ' name hold characters that a plain identifier would not accept.
        sql = "DROP TABLE [TempLgg" & NomePc & "] "
        cn.Execute(sql)


        ' The table is recreated after the drop, so the IDTransazione identity starts again at 1:
        ' the first row inserted after each call gets 1, the next gets 2, and so on.
        sql = "CREATE TABLE [TempLgg" & NomePc & "] ("
        sql = sql & vbCrLf & "[IDTransazione] [int] IDENTITY(1,1) NOT NULL"
        sql = sql & vbCrLf & ",[NumeroTransazioneTemp] [nvarchar](50) NULL"
        sql = sql & vbCrLf & ",[NumeroTransazione] [int] NULL"
        sql = sql & vbCrLf & ",[DataTransazione] [smalldatetime] NULL"
        sql = sql & vbCrLf & ",[IDConto] [int] NULL"
        sql = sql & vbCrLf & ",[IDContatto] [int] NULL"
        sql = sql & vbCrLf & ",[IdValuta] [int] NULL"
        ' Amount columns are NOT NULL with a default of 0, so an INSERT that leaves out deposits
        ' or withdrawals stores 0 instead of failing. The two-decimal scale stores 12.345 as
        ' 12.35.
        sql = sql & vbCrLf & ",[ImportoDepositi] [decimal](18, 2) NOT NULL Default 0"
        sql = sql & vbCrLf & ",[ImportoPrelievi] [decimal](18, 2) NOT NULL Default 0"
        sql = sql & vbCrLf & ",[Description] [nvarchar](255) NULL"
        sql = sql & vbCrLf & ",[Ref_Nr] [nvarchar](255) NULL"
        sql = sql & vbCrLf & ",[EuroDepositi] [decimal](18, 2) NOT NULL Default 0"
        sql = sql & vbCrLf & ",[EuroPrelievi] [decimal](18, 2) NOT NULL Default 0"
        sql = sql & vbCrLf & ",[IdProgetto] [int] NULL"
        sql = sql & vbCrLf & ",[DataReport] [smalldatetime] NULL"
        sql = sql & vbCrLf & ",[ID_CPartita] [int] NULL"
        sql = sql & vbCrLf & ",[IDContatto1] [int] NULL"
        sql = sql & vbCrLf & ",[IdAutoNumber] [int] NULL"
        sql = sql & vbCrLf & ",[IdSede] [int] NULL"
        sql = sql & vbCrLf & ",[IdProgettoAdmin] [int] NULL"
        sql = sql & vbCrLf & ",[ProgressivoEuro] [decimal](18, 2) NULL"
        sql = sql & vbCrLf & ",[ProgressivoLocal] [decimal](18, 2) NULL"
        sql = sql & vbCrLf & ",[IdProgettoRendiconto] [int] NULL"
        sql = sql & vbCrLf & ",[idGruppo] [int] NULL"
        sql = sql & vbCrLf & ",[SezIva] [int] NULL"
        sql = sql & vbCrLf & ",[TipoIva] [nvarchar](2) NULL"
        sql = sql & vbCrLf & ",[NumeroFattura] [int] NULL"
        sql = sql & vbCrLf & ",[NumeroFatturaAcquisto] [nvarchar](15) NULL"
        sql = sql & vbCrLf & ",[DataFattura] [smalldatetime] NULL"
        sql = sql & vbCrLf & ",[TraIva] [int] NULL"
        sql = sql & vbCrLf & ",[Aliquota] [float] NULL"
        sql = sql & vbCrLf & ",[QuotaDeduzione] [float] NULL"
        ' TassoCambio keeps only two decimals, so a rate of 1.0875 is stored as 1.09. The Tasso
        ' column of tmpStampaBuste below keeps six.
        sql = sql & vbCrLf & ",[TassoCambio] [decimal](18, 2) NULL"
        sql = sql & vbCrLf & ",[IdSedeCompetenza] [int] NULL"
        sql = sql & vbCrLf & ",[Spunta] [smallint] NULL"
        sql = sql & vbCrLf & ",[Correzione] [smallint] NULL"
        sql = sql & vbCrLf & ",[Definito] [smallint] NULL"
        sql = sql & vbCrLf & ",[idSedeAmm] [int] NULL"
        sql = sql & vbCrLf & ",[idPagamento] [int] NULL"
        sql = sql & vbCrLf & ",[badge] [nvarchar](20) NULL"
        sql = sql & vbCrLf & ",[NrRes] INT NULL"
        sql = sql & vbCrLf & ",[Quantita] Decimal(12,2) NULL"
        sql = sql & vbCrLf & ",[Prezzo] Decimal(18,2) NULL"
        sql = sql & vbCrLf & ",[NrPr] nvarchar(20) NULL"
        sql = sql & vbCrLf & " )"

        ' This statement runs on cn directly, while the later tables are created through
        ' EseguiSqlComm.
        cn.Execute(sql)
        ' No DROP comes before this CREATE. When the table already exists the statement errors,
        ' the error is skipped, and the existing table keeps its columns. Unlike the other names,
        ' this one has no brackets, so NomePc must form a valid plain identifier here.
        sql = "CREATE TABLE tmpStampaBuste" & NomePc & " ("
        sql = sql & vbCrLf & "[IDContatto] int NULL,"
        sql = sql & vbCrLf & "[Debito_Credito] nvarchar (7) NULL,"
        sql = sql & vbCrLf & "[DataBusta] smalldatetime NULL,"
        sql = sql & vbCrLf & "[Datareport] smalldatetime NULL,"
        sql = sql & vbCrLf & "[DataPagamento] smalldatetime NULL,"
        sql = sql & vbCrLf & "[IdValuta] int NULL,"
        sql = sql & vbCrLf & "[NumeroTransazione] int NULL,"
        sql = sql & vbCrLf & "[SaldoBusta] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[BusteTesta_IdBusta] int NULL,"
        sql = sql & vbCrLf & "[IdBusta] int NULL,"
        sql = sql & vbCrLf & "[ImportoLordo] Decimal (18,2) NULL ,"
        ' PagamentoSiNo is NOT NULL with no default, so every INSERT into this table has to supply
        ' a value for it.
        sql = sql & vbCrLf & "[PagamentoSiNo] bit NOT NULL,"
        sql = sql & vbCrLf & "[IdProgetto] int NULL,"
        sql = sql & vbCrLf & "[Debito_CreditoConguaglio] nvarchar (7) NULL,"
        ' idAutonumber numbers rows 1, 2, 3. This table is emptied with DELETE rather than
        ' dropped, so SQL Server keeps counting from the last value used: after a run that
        ' inserted 5 rows, the next run starts at 6.
        sql = sql & vbCrLf & "[idAutonumber] int NOT NULL identity(1,1),"
        sql = sql & vbCrLf & "[IdSedelocale] int NULL,"
        sql = sql & vbCrLf & "[IdSedeAmm] int NULL,"
        sql = sql & vbCrLf & "[Tasso] decimal(18,6) NULL"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        ' Clears rows left from an earlier call, for the case where the CREATE above found the
        ' table already present.
        cn.Execute("delete FROM tmpStampaBuste" & NomePc)

        ' TempLgg was just recreated, so this DELETE normally finds no rows. It only has an effect
        ' when both the DROP and the CREATE failed and the old table stayed in place.
        sql = "delete  FROM templgg" & NomePc
        cn.Execute(sql)

        On Error Resume Next
        ' This is the same statement as the one above. Since the table exists by now, it errors
        ' and is skipped, and the DELETE after it empties the table again.
        sql = "CREATE TABLE tmpStampaBuste" & NomePc & " ("
        sql = sql & vbCrLf & "[IDContatto] int NULL,"
        sql = sql & vbCrLf & "[Debito_Credito] nvarchar (7) NULL,"
        sql = sql & vbCrLf & "[DataBusta] smalldatetime NULL,"
        sql = sql & vbCrLf & "[Datareport] smalldatetime NULL,"
        sql = sql & vbCrLf & "[DataPagamento] smalldatetime NULL,"
        sql = sql & vbCrLf & "[IdValuta] int NULL,"
        sql = sql & vbCrLf & "[NumeroTransazione] int NULL,"
        sql = sql & vbCrLf & "[SaldoBusta] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[BusteTesta_IdBusta] int NULL,"
        sql = sql & vbCrLf & "[IdBusta] int NULL,"
        sql = sql & vbCrLf & "[ImportoLordo] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & "[PagamentoSiNo] bit NOT NULL,"
        sql = sql & vbCrLf & "[IdProgetto] int NULL,"
        sql = sql & vbCrLf & "[Debito_CreditoConguaglio] nvarchar (7) NULL,"
        sql = sql & vbCrLf & "[idAutonumber] int NOT NULL identity(1,1),"
        sql = sql & vbCrLf & "[IdSedelocale] int NULL,"
        sql = sql & vbCrLf & "[IdSedeAmm] int NULL,"
        sql = sql & vbCrLf & "[Tasso] decimal(18,6) NULL"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        cn.Execute("delete FROM tmpStampaBuste" & NomePc)

        ' Stores the detail table name in VariabiliComuni so later code builds its SQL on the same
        ' name. It has to be set before the DROP and CREATE below, which read it.
        VariabiliComuni.Tabella_Buste = "bustedettaglio" & NomePc
        sql = "drop TABLE [" & Tabella_Buste & "] "
        ' The drop and create go through EseguiSqlComm instead of cn.Execute. Any exception it
        ' raises is passed over by the On Error Resume Next set at the top.
        ValmeRio.ModuliUniversali.EseguiSqlComm(sql)

        sql = "CREATE TABLE [" & Tabella_Buste & "] ("

        sql = sql & vbCrLf & " [IdBustaPaga] int NULL,"
        sql = sql & vbCrLf & " [IdProgetto] int NULL,"
        sql = sql & vbCrLf & " [IDConto] int NULL,"
        sql = sql & vbCrLf & " [PercentualeProgetto] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [ImportoDepositi] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [ImportoPrelievi] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [Eurodepositi] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [EuroPrelievi] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [Description] nvarchar (60) NULL,"
        sql = sql & vbCrLf & " [Ref_Nr] Nvarchar(Max) NULL,"
        sql = sql & vbCrLf & " [NrRes] int NULL,"
        sql = sql & vbCrLf & " [DataReport] smalldatetime NULL,"
        ' IdAutonumber restarts at 1 each time, because the table is dropped before it is created.
        sql = sql & vbCrLf & " [IdAutonumber] int NOT NULL identity(1,1),"
        sql = sql & vbCrLf & " [ComodoAutoNumberSede] int NULL,"
        sql = sql & vbCrLf & " [idSedeLocale] int NULL,"
        sql = sql & vbCrLf & " [IDConto1] int NULL,"
        sql = sql & vbCrLf & " [IdProgettoAdmin] int NULL"
        sql = sql & vbCrLf & " )"

        ValmeRio.ModuliUniversali.EseguiSqlComm(sql)

        ' Unlike the detail table, the header table's name is built inline here and is not stored
        ' in VariabiliComuni.
        sql = "drop TABLE [BusteTesta" & NomePc & "] "
        ValmeRio.ModuliUniversali.EseguiSqlComm(sql)

        sql = " CREATE TABLE [BusteTesta" & NomePc & "] ("

        sql = sql & vbCrLf & " [IdBustaPaga] int NULL,"
        sql = sql & vbCrLf & " [IDContatto] int NULL,"
        sql = sql & vbCrLf & " [Debito_Credito] nvarchar (7) NULL,"
        sql = sql & vbCrLf & " [Databusta] smalldatetime NULL,"
        sql = sql & vbCrLf & " [DataPagamento] smalldatetime NULL,"
        sql = sql & vbCrLf & " [IdSede] int NULL,"
        sql = sql & vbCrLf & " [IdValuta] int NULL,"
        sql = sql & vbCrLf & " [NumeroTransazione] int NULL,"
        sql = sql & vbCrLf & " [InpsDipendente] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [InailDipendente] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [InpsDatore] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [InailDatore] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [DetrazioneIrpef] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [ConguaglioIrpef] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [Debito_CreditoConguaglio] nvarchar (7) NULL,"
        sql = sql & vbCrLf & " [IrpefLorda] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [AltreTrattenute] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [Acconti] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [IdBusta] int NULL,"
        sql = sql & vbCrLf & " [ComodoAutoNumberSede] int NULL,"
        sql = sql & vbCrLf & " [idSedeLocale] int NULL,"
        sql = sql & vbCrLf & " [IdProgetto] int NULL,"
        sql = sql & vbCrLf & " [DataReport] smalldatetime NULL,"
        sql = sql & vbCrLf & " [Donazione] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [NettoInBusta] Decimal (18,2) NULL ,"
        sql = sql & vbCrLf & " [IrpefNetta] Decimal (18,2) NULL "
        sql = sql & vbCrLf & " )"

        ValmeRio.ModuliUniversali.EseguiSqlComm(sql)

        ' Both percipienti tables are dropped before either one is created, so neither CREATE
        ' meets a leftover table of the same name.
        VariabiliComuni.Tabella_Percipienti = "Percipientidettaglio" & NomePc
        sql = "drop TABLE [" & Tabella_Percipienti & "] "
        ValmeRio.ModuliUniversali.EseguiSqlComm(sql)

        sql = "drop TABLE [PercipientiTesta" & NomePc & "] "
        ValmeRio.ModuliUniversali.EseguiSqlComm(sql)

        sql = "CREATE TABLE [" & Tabella_Percipienti & "] ("

        sql = sql & vbCrLf & " [IdPercipientiPaga] int NULL,"
        sql = sql & vbCrLf & " [IdProgetto] int NULL,"
        sql = sql & vbCrLf & " [IDConto] int NULL,"
        sql = sql & vbCrLf & " [PercentualeProgetto] decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [ImportoDepositi] decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [ImportoPrelievi] decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [EuroDepositi] decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [EuroPrelievi] decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [AliquotaIrpef] decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [Description] nvarchar (60) NULL,"
        sql = sql & vbCrLf & " [Ref_Nr] Nvarchar(Max) NULL,"
        sql = sql & vbCrLf & " [DataReport] smalldatetime NULL,"
        sql = sql & vbCrLf & " [IdAutonumber] int NOT NULL identity(1,1),"
        sql = sql & vbCrLf & " [ComodoAutoNumberSede] int NULL,"
        sql = sql & vbCrLf & " [idSedeLocale] int NULL,"
        sql = sql & vbCrLf & " [IDConto1] int NULL,"
        sql = sql & vbCrLf & " [IdProgettoAdmin] int NULL,"
        ' ImpIva is NOT NULL with a default of 0, so rows inserted without it read as false.
        sql = sql & vbCrLf & " [ImpIva] bit not NULL default 0"
        sql = sql & vbCrLf & " )"

        ValmeRio.ModuliUniversali.EseguiSqlComm(sql)

        ' The header table shares the IdPercipientiPaga column with the detail table above, just
        ' as BusteTesta shares IdBustaPaga with bustedettaglio.
        sql = " CREATE TABLE [PercipientiTesta" & NomePc & "] ("

        sql = sql & vbCrLf & " [IdPercipientiPaga] int NULL,"
        sql = sql & vbCrLf & " [IDContatto] int NULL,"
        sql = sql & vbCrLf & " [Debito_Credito] nvarchar (7) NULL,"
        sql = sql & vbCrLf & " [RADataPercipienti] smalldatetime NULL,"
        sql = sql & vbCrLf & " [DataPagamento] smalldatetime NULL,"
        sql = sql & vbCrLf & " [IdSede] int NULL,"
        sql = sql & vbCrLf & " [IdValuta] int NULL,"
        sql = sql & vbCrLf & " [NumeroTransazione] int NULL,"
        sql = sql & vbCrLf & " [InpsDipendente] decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [InailDipendente] decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [InpsDatore] decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [InailDatore] decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [DetrazioneIrpef] decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [ConguaglioIrpef] decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [Debito_CreditoConguaglio] nvarchar (7) NULL,"
        sql = sql & vbCrLf & " [IrpefLorda] decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [AltreTrattenute] decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [Acconti] decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [IdPercipienti] int NULL,"
        sql = sql & vbCrLf & " [ComodoAutoNumberSede] int NULL,"
        sql = sql & vbCrLf & " [idSedeLocale] int NULL,"
        sql = sql & vbCrLf & " [IdProgetto] int NULL,"
        sql = sql & vbCrLf & " [DataReport] smalldatetime NULL,"
        sql = sql & vbCrLf & " [Donazione] decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [NettoInPercipienti] decimal(18,2) NULL,"
        sql = sql & vbCrLf & " [IrpefNetta] decimal(18,2) NULL"
        sql = sql & vbCrLf & " )"

        ValmeRio.ModuliUniversali.EseguiSqlComm(sql)

    End Sub

End Module
