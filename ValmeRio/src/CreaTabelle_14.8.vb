' Creates thirty SQL Server tables on the cn_Synchro connection, one CREATE TABLE statement at a
' time, in the order of their names with case ignored. Each statement is built in the shared Ssql
' string with one column per line joined by vbCrLf. It is passed to cn_Synchro.Execute before the
' next table is started. One error handler shows each failed statement's error, hands its text to
' SalvaInTxtComando and carries on with the following table, so one failure never stops the rest.
' No statement declares a foreign key, so the tables can be created in any order.
Imports ValmeRio.ModuliUniversali

Partial Module CreaTabelle_14
    ''' <summary>
    ''' Takes no arguments and returns nothing. Its only effect is on the database reached through
    ''' cn_Synchro. It overwrites the shared Ssql buffer and leaves it holding the last statement it
    ''' built.
    ''' </summary>
    Private Sub Blocco7()
        ' Every runtime error up to Exit Sub jumps to the label below instead of leaving the
        ' procedure. This includes a CREATE TABLE rejected because the table already exists. A
        ' rerun on a database that already holds some of these tables still completes, at the cost
        ' of one message box per existing table.
        On Error GoTo ErrorHandlerNoMessageEND
        ' Each block starts with a plain assignment, not an append, which throws away whatever the
        ' previous block left in Ssql. After a failed Execute and Resume Next, this keeps the
        ' rejected text from being prefixed to the next statement.
        Ssql = "CREATE TABLE  funzione("
        ' Every column but the first is appended with vbCrLf and a leading comma, so a column can
        ' be added or removed by editing only its own line. IDENTITY(1,1) makes the server number
        ' the column from 1 upward by 1, so inserts must leave it out. SQL Server allows only one
        ' identity column per table.
        Ssql = Ssql & vbCrLf & " IdFunzione int NOT NULL  IDENTITY(1,1) "
        Ssql = Ssql & vbCrLf & " ,DescrizioneFunzione nvarchar (50)  NULL"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumber int NULL"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede int NULL"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale int NULL"
        ' After this line Ssql holds seven lines joined by six vbCrLf breaks: the CREATE header,
        ' five column lines and the closing parenthesis. A stray comma on any column line would
        ' make the whole statement fail, and the table would not be created.
        Ssql = Ssql & vbCrLf & " )"
        ' Execute runs the statement at once. On failure, control goes to the handler, and Resume
        ' Next continues at the assignment that opens the next table, so the failed table is
        ' simply absent afterwards.
        cn_Synchro.Execute(Ssql)

        ' Here IDGruppo is an ordinary nullable int, and the IDENTITY goes on idAutonumber further
        ' down, because a table may have only one identity column. IDGruppo values therefore have
        ' to be supplied by whatever code inserts rows.
        Ssql = "CREATE TABLE  gruppicoge("
        Ssql = Ssql & vbCrLf & " IDGruppo int NULL"
        Ssql = Ssql & vbCrLf & " ,IdGruppi nvarchar (25)  NULL"
        Ssql = Ssql & vbCrLf & " ,IdSottogruppi nvarchar (25)  NULL"
        Ssql = Ssql & vbCrLf & " ,Gruppi nvarchar (50)  NULL"
        Ssql = Ssql & vbCrLf & " ,Sottogruppi nvarchar (50)  NULL"
        Ssql = Ssql & vbCrLf & " ,Dettagli nvarchar (50)  NULL"
        Ssql = Ssql & vbCrLf & " ,IDMacro int NULL"
        ' category is NOT NULL with no default, so every insert into gruppicoge must give it
        ' explicitly or the insert fails.
        Ssql = Ssql & vbCrLf & " ,category nvarchar (5)  NOT NULL "
        Ssql = Ssql & vbCrLf & " ,Number int NULL"
        Ssql = Ssql & vbCrLf & " ,Number1 int NULL"
        Ssql = Ssql & vbCrLf & " ,BudgetItem nvarchar (20)  NULL"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumber int NULL"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede int NULL"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale int NULL"
        ' Identity values are not reused after deletes or failed inserts, so idAutonumber can have
        ' gaps.
        Ssql = Ssql & vbCrLf & " ,idAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql = Ssql & vbCrLf & " ,BExcl bit NULL"
        ' CDir and CFix store 0 when an insert leaves them out. An insert that passes NULL
        ' explicitly is rejected rather than defaulted.
        Ssql = Ssql & vbCrLf & " ,CDir Bit Not Null Default 0 "
        Ssql = Ssql & vbCrLf & " ,CFix Bit Not Null Default 0 "
        Ssql = Ssql & vbCrLf & " , IdQuadro int NULL"
        Ssql = Ssql & vbCrLf & " , IdAreaBil int NULL"
        Ssql = Ssql & vbCrLf & " , IDBilCee  int NULL"
        Ssql = Ssql & vbCrLf & " , IdBilETS   int NULL"
        Ssql = Ssql & vbCrLf & " , IdEcon   int NULL"
        ' Numeric(3,1) holds three digits, one of them after the point, so values run from -99.9
        ' to 99.9. For example, 12.34 is stored rounded to 12.3, and 100 overflows and fails.
        Ssql = Ssql & vbCrLf & " , IDAreaOng  Numeric(3,1) NULL"
        Ssql = Ssql & vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' This table and GruppiCogeRiclCeeNew below share their first six columns, with the same
        ' names and types, so a query selecting only those six reads both tables alike. This one
        ' adds the group and text columns after Ordine.
        Ssql = "CREATE TABLE  GruppiCogeRiclCee("
        Ssql = Ssql & vbCrLf & " IDAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql = Ssql & vbCrLf & " ,IDMacro int NULL"
        Ssql = Ssql & vbCrLf & " ,IdCodice nvarchar (25)  NULL"
        Ssql = Ssql & vbCrLf & " ,Conto nvarchar (255)  NULL"
        Ssql = Ssql & vbCrLf & " ,IDMacroContiCoge int NULL"
        Ssql = Ssql & vbCrLf & " ,Ordine int NULL"
        Ssql = Ssql & vbCrLf & " ,IdGroup nvarchar (20)  NULL"
        Ssql = Ssql & vbCrLf & " ,IdGruppoC nvarchar(8) NULL"
        Ssql = Ssql & vbCrLf & " ,Ledger nvarchar (255)  NULL"
        Ssql = Ssql & vbCrLf & " ,Master nvarchar (255)  NULL"
        Ssql = Ssql & vbCrLf & " ,IdGruppoC1 nvarchar(25) NULL"
        Ssql = Ssql & vbCrLf & " ,IdGruppoC2 nvarchar(25) NULL"
        Ssql = Ssql & vbCrLf & " ,IdGruppoC3 nvarchar(25) NULL"
        Ssql = Ssql & vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        Ssql = "CREATE TABLE  GruppiCogeRiclCeeNew("
        Ssql = Ssql & vbCrLf & " IDAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql = Ssql & vbCrLf & " ,IDMacro int NULL"
        Ssql = Ssql & vbCrLf & " ,IdCodice nvarchar (25)  NULL"
        Ssql = Ssql & vbCrLf & " ,Conto nvarchar (255)  NULL"
        Ssql = Ssql & vbCrLf & " ,IDMacroContiCoge int NULL"
        Ssql = Ssql & vbCrLf & " ,Ordine int NULL"
        Ssql = Ssql & vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' The table name and IDStagionalità contain an accented letter, which SQL Server accepts
        ' in unquoted identifiers. Queries must use the same character. Mese1 to Mese12 are float,
        ' an approximate type, so their sums can differ slightly from exact decimal results.
        Ssql = "CREATE TABLE  IndiceStagionalità("
        Ssql = Ssql & vbCrLf & " IDStagionalità int NULL"
        Ssql = Ssql & vbCrLf & " ,Mese1 float   NULL"
        Ssql = Ssql & vbCrLf & " ,Mese2 float   NULL"
        Ssql = Ssql & vbCrLf & " ,Mese3 float   NULL"
        Ssql = Ssql & vbCrLf & " ,Mese4 float   NULL"
        Ssql = Ssql & vbCrLf & " ,Mese5 float   NULL"
        Ssql = Ssql & vbCrLf & " ,Mese6 float   NULL"
        Ssql = Ssql & vbCrLf & " ,Mese7 float   NULL"
        Ssql = Ssql & vbCrLf & " ,Mese8 float   NULL"
        Ssql = Ssql & vbCrLf & " ,Mese9 float   NULL"
        Ssql = Ssql & vbCrLf & " ,Mese10 float   NULL"
        Ssql = Ssql & vbCrLf & " ,Mese11 float   NULL"
        Ssql = Ssql & vbCrLf & " ,Mese12 float   NULL"
        ' smallint limits NrRate to the range -32768 to 32767.
        Ssql = Ssql & vbCrLf & " ,NrRate smallint NULL"
        Ssql = Ssql & vbCrLf & " ,Descrizione nvarchar (100)  NULL"
        Ssql = Ssql & vbCrLf & " ,Fisso bit NULL"
        Ssql = Ssql & vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' Apart from the identity, every column here is nullable, so an insert may supply any
        ' subset of them.
        Ssql = "CREATE TABLE  indirizzomail("
        Ssql = Ssql & vbCrLf & " IndirizzoMail nvarchar (50)  NULL"
        Ssql = Ssql & vbCrLf & " ,IdAutoNumber int NOT NULL  IDENTITY(1,1) "
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede int NULL"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale int NULL"
        Ssql = Ssql & vbCrLf & " ,NomeCognome nvarchar (50)  NULL"
        Ssql = Ssql & vbCrLf & " ,Area nvarchar (2)  NULL"
        Ssql = Ssql & vbCrLf & " ,Includi bit NULL"
        Ssql = Ssql & vbCrLf & " ,idsede int NULL"
        Ssql = Ssql & vbCrLf & " ,idprogetto int NULL"
        Ssql = Ssql & vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' nvarchar(4000) is the largest fixed length an nvarchar column can declare, so Note
        ' cannot hold more than 4000 characters. IvaMensile below uses Nvarchar(Max) instead.
        Ssql = "CREATE TABLE  info_amministrative("
        Ssql = Ssql & vbCrLf & " idInfoAmministrative int NOT NULL  IDENTITY(1,1) "
        Ssql = Ssql & vbCrLf & " ,IdInfo int NULL"
        Ssql = Ssql & vbCrLf & " ,IdProgetto int NULL"
        Ssql = Ssql & vbCrLf & " ,Data datetime NULL"
        Ssql = Ssql & vbCrLf & " ,Note nvarchar (4000)  NULL"
        Ssql = Ssql & vbCrLf & " ,Montante float   NULL"
        Ssql = Ssql & vbCrLf & " ,Progressivo int NULL"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede int NULL"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale int NULL"
        Ssql = Ssql & vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' idtipo, aliquota and detrazione are NOT NULL without defaults, so every insert must
        ' supply all three. Only Sigla may be left out.
        Ssql = "CREATE TABLE  IvaAliquotaStandard("
        Ssql = Ssql & vbCrLf & " IdAutoNumber int NOT NULL  IDENTITY(1,1) "
        Ssql = Ssql & vbCrLf & " ,idtipo int NOT NULL "
        ' DECIMAL(18,2) keeps exactly two decimals and up to sixteen digits before the point. For
        ' example, 22.5 is stored as 22.50, and 22.456 is rounded to 22.46.
        Ssql = Ssql & vbCrLf & " ,aliquota DECIMAL (18,2)  NOT NULL "
        Ssql = Ssql & vbCrLf & " ,Sigla nvarchar (5)  NULL"
        Ssql = Ssql & vbCrLf & " ,detrazione DECIMAL (18,2)  NOT NULL "
        Ssql = Ssql & vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        Ssql = "CREATE TABLE  IvaMensile("
        ' IdData is NOT NULL and not an identity, so each insert must supply it. smalldatetime
        ' keeps only minutes, so seconds in the supplied value are rounded to the nearest minute.
        Ssql = Ssql & vbCrLf & " IdData smalldatetime NOT NULL "
        Ssql = Ssql & vbCrLf & " ,Descrizione nvarchar (50)  NULL"
        Ssql = Ssql & vbCrLf & " ,Debito Decimal (18,2) NULL "
        Ssql = Ssql & vbCrLf & " ,Credito Decimal (18,2) NULL "
        Ssql = Ssql & vbCrLf & " ,SaldoCredito Decimal (18,2) NULL "
        Ssql = Ssql & vbCrLf & " ,Versamento Decimal (18,2) NULL "
        Ssql = Ssql & vbCrLf & " ,DataPagamento smalldatetime NULL"
        Ssql = Ssql & vbCrLf & " ,IDPagamento int NULL"
        Ssql = Ssql & vbCrLf & " ,IDBanca int NULL"
        Ssql = Ssql & vbCrLf & " ,IdDebito smallint NULL"
        Ssql = Ssql & vbCrLf & " ,IdCredito smallint NULL"
        ' Nvarchar(Max) removes the 4000-character limit that the other note columns in this
        ' procedure have.
        Ssql = Ssql & vbCrLf & " ,Note Nvarchar(Max) NULL"
        Ssql = Ssql & vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' id and idSede are Decimal(18,2) here rather than int, so a value of 5 reads back as
        ' 5.00. Joins against int keys go through an implicit conversion.
        Ssql = "CREATE TABLE  IvaSezionale("
        Ssql = Ssql & vbCrLf & " IdAutoNumber int NOT NULL  IDENTITY(1,1) "
        Ssql = Ssql & vbCrLf & " ,id Decimal (18,2) NULL "
        Ssql = Ssql & vbCrLf & " ,idSede Decimal (18,2) NULL "
        Ssql = Ssql & vbCrLf & " ,UltimaDataAcquisti smalldatetime NULL"
        Ssql = Ssql & vbCrLf & " ,UltimaDataVendite smalldatetime NULL"
        Ssql = Ssql & vbCrLf & " ,UltimaFatturaAcquisti int NULL"
        Ssql = Ssql & vbCrLf & " ,UltimaResoAcquisti int NULL"
        Ssql = Ssql & vbCrLf & " ,UltimaFatturavendite int NULL"
        Ssql = Ssql & vbCrLf & " ,UltimaResiVendite int NULL"
        Ssql = Ssql & vbCrLf & " ,UltimoProgressivoAcquisti int NULL"
        Ssql = Ssql & vbCrLf & " ,UltimoProgressivoVendite int NULL"
        Ssql = Ssql & vbCrLf & " ,UltimaDataAcquistiR smalldatetime NULL"
        Ssql = Ssql & vbCrLf & " ,UltimaDataVenditeR smalldatetime NULL"
        Ssql = Ssql & vbCrLf & " ,ImportoDefinitivo1 int NULL"
        Ssql = Ssql & vbCrLf & " ,ImportoDefinitivo2 int NULL"
        Ssql = Ssql & vbCrLf & " ,ImportoDefinitivo3 int NULL"
        Ssql = Ssql & vbCrLf & " ,ImportoDefinitivo4 int NULL"
        Ssql = Ssql & vbCrLf & " ,ImportoDefinitivo5 int NULL"
        Ssql = Ssql & vbCrLf & " ,ImportoDefinitivo6 int NULL"
        Ssql = Ssql & vbCrLf & " ,ImportoDefinitivo7 int NULL"
        Ssql = Ssql & vbCrLf & " ,ImportoDefinitivo8 int NULL"
        Ssql = Ssql & vbCrLf & " ,ImportoDefinitivo9 int NULL"
        Ssql = Ssql & vbCrLf & " ,ImportoDefinitivo10 int NULL"
        Ssql = Ssql & vbCrLf & " ,ImportoDefinitivo11 int NULL"
        Ssql = Ssql & vbCrLf & " ,ImportoDefinitivo12 int NULL"
        Ssql = Ssql & vbCrLf & " ,Liquidazione int NULL"
        Ssql = Ssql & vbCrLf & " ,ImportoDefinitivoAnno int NULL"
        Ssql = Ssql & vbCrLf & " ,UltimaPaginaAcquisti int NULL"
        Ssql = Ssql & vbCrLf & " ,UltimaPaginaVendite int NULL"
        ' Intra and descrizione have defaults, so an insert naming neither gets Intra = 0 and
        ' descrizione = 'Sezionale Iva'.
        Ssql = Ssql & vbCrLf & " ,Intra bit NOT NULL  DEFAULT (0)"
        Ssql = Ssql & vbCrLf & " ,descrizione nvarchar (255)  NOT NULL  DEFAULT ('Sezionale Iva')"
        Ssql = Ssql & vbCrLf & " ,UltimaDataCorrispettiviV smalldatetime NULL"
        Ssql = Ssql & vbCrLf & " ,UltimaDataCorrispettiviR smalldatetime NULL"
        Ssql = Ssql & vbCrLf & " ,UltimoCorrispVendite int NULL"
        Ssql = Ssql & vbCrLf & " ,AreaAttivita nvarchar (255)  NULL"
        Ssql = Ssql & vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        Ssql = "CREATE TABLE  IvaSezionaliSigle("
        Ssql = Ssql & vbCrLf & " IdAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql = Ssql & vbCrLf & " ,IdSezionale int NULL"
        Ssql = Ssql & vbCrLf & " ,Sigla nvarchar (10)  NULL"
        Ssql = Ssql & vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' ID is NOT NULL but not an identity, so the inserting code chooses it. IdAutonumber at
        ' the end is numbered by the server independently of ID.
        Ssql = "CREATE TABLE  IvaTabellaContiUtili("
        Ssql = Ssql & vbCrLf & " ID int NOT NULL "
        Ssql = Ssql & vbCrLf & " ,Description nvarchar (50)  NULL"
        Ssql = Ssql & vbCrLf & " ,IDConto int NULL"
        Ssql = Ssql & vbCrLf & " ,IdProgetto int NULL"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede int NULL"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale int NULL"
        Ssql = Ssql & vbCrLf & " ,idconto1 int NULL"
        Ssql = Ssql & vbCrLf & " ,Tasso Decimal (18,2) NULL "
        Ssql = Ssql & vbCrLf & " ,idpagamento int NULL"
        Ssql = Ssql & vbCrLf & " ,IdAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql = Ssql & vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        Ssql = "CREATE TABLE  IvaTipoTrattamento("
        Ssql = Ssql & vbCrLf & " IdAutoNumber int NOT NULL  IDENTITY(1,1) "
        Ssql = Ssql & vbCrLf & " ,Sigla nvarchar (5)  NULL"
        Ssql = Ssql & vbCrLf & " ,Tipo int NULL"
        Ssql = Ssql & vbCrLf & " ,Descrizione nvarchar (25)  NULL"
        Ssql = Ssql & vbCrLf & " ,DetrazioneIva bit NULL"
        Ssql = Ssql & vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' The only column an insert can set here is idtipo; the identity fills the rest.
        Ssql = "CREATE TABLE  IvaTraCorrispettivi("
        Ssql = Ssql & vbCrLf & " IdAutoNumber int NOT NULL  IDENTITY(1,1) "
        Ssql = Ssql & vbCrLf & " ,idtipo int NULL"
        Ssql = Ssql & vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' IvaTrattamento repeats the four non-key columns of IvaTipoTrattamento with the same
        ' types and lengths. It adds Articolo, Aliquota and QuotaDetrazione.
        Ssql = "CREATE TABLE  IvaTrattamento("
        Ssql = Ssql & vbCrLf & " IdAutoNumber int NOT NULL  IDENTITY(1,1) "
        Ssql = Ssql & vbCrLf & " ,Sigla nvarchar (5)  NULL"
        Ssql = Ssql & vbCrLf & " ,Tipo int NULL"
        Ssql = Ssql & vbCrLf & " ,Articolo nvarchar (10)  NULL"
        Ssql = Ssql & vbCrLf & " ,Aliquota Decimal (18,2) NULL "
        Ssql = Ssql & vbCrLf & " ,Descrizione nvarchar (25)  NULL"
        Ssql = Ssql & vbCrLf & " ,DetrazioneIva bit NULL"
        Ssql = Ssql & vbCrLf & " ,QuotaDetrazione Decimal (18,2) NULL "
        Ssql = Ssql & vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        Ssql = "CREATE TABLE  Lettera("
        Ssql = Ssql & vbCrLf & " IdAutonumber int NOT NULL  IDENTITY(1,1) "
        ' Data is nvarchar(50), not a date type, so it is stored as written. Sorting or comparing
        ' it works character by character, not by calendar order.
        Ssql = Ssql & vbCrLf & " ,Data nvarchar (50)  NULL"
        Ssql = Ssql & vbCrLf & " ,Oggetto nvarchar (50)  NULL"
        Ssql = Ssql & vbCrLf & " ,Testo nvarchar (4000)  NULL"
        Ssql = Ssql & vbCrLf & " ,Firma nvarchar (50)  NULL"
        Ssql = Ssql & vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' idTransazione, idgruppo, idprogetto and idConto are NOT NULL without defaults, so every
        ' insert must give them. The other NOT NULL columns fall back to their defaults when left
        ' out.
        Ssql = "CREATE TABLE  LggProgetto("
        Ssql = Ssql & vbCrLf & " IdAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql = Ssql & vbCrLf & " ,idTransazione int NOT NULL "
        Ssql = Ssql & vbCrLf & " ,ProgrLgg int NOT NULL  DEFAULT (0)"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione int NOT NULL  DEFAULT (0)"
        Ssql = Ssql & vbCrLf & " ,IdSede int NOT NULL  DEFAULT (0)"
        Ssql = Ssql & vbCrLf & " ,idgruppo int NOT NULL "
        Ssql = Ssql & vbCrLf & " ,idprogetto int NOT NULL "
        Ssql = Ssql & vbCrLf & " ,idConto int NOT NULL "
        Ssql = Ssql & vbCrLf & " ,IdContatto int NOT NULL  DEFAULT (0)"
        Ssql = Ssql & vbCrLf & " ,Category nvarchar (5)  NULL"
        Ssql = Ssql & vbCrLf & " ,Number int NOT NULL  DEFAULT (0)"
        Ssql = Ssql & vbCrLf & " ,Number1 int NOT NULL  DEFAULT (0)"
        Ssql = Ssql & vbCrLf & " ,dataLgg smalldatetime NULL"
        Ssql = Ssql & vbCrLf & " ,dataTransazione smalldatetime NULL"
        Ssql = Ssql & vbCrLf & " ,Procedura nvarchar (255)  NULL"
        Ssql = Ssql & vbCrLf & " ,Description nvarchar (255)  NULL"
        Ssql = Ssql & vbCrLf & " ,Ref_Nr nvarchar (255)  NULL"
        Ssql = Ssql & vbCrLf & " ,dataFattura smalldatetime NULL"
        Ssql = Ssql & vbCrLf & " ,NumeroFattura nvarchar (50)  NULL"
        ' An insert that omits idValuta stores 1001, and one that omits TassoCambio stores 1, so
        ' rows written without these columns all carry those values.
        Ssql = Ssql & vbCrLf & " ,idValuta int NOT NULL  DEFAULT (1001)"
        Ssql = Ssql & vbCrLf & " ,Costo DECIMAL (18,2)  NOT NULL  DEFAULT (0)"
        Ssql = Ssql & vbCrLf & " ,CassaDare DECIMAL (18,2)  NOT NULL  DEFAULT (0)"
        Ssql = Ssql & vbCrLf & " ,CassaAvere DECIMAL (18,2)  NOT NULL  DEFAULT (0)"
        Ssql = Ssql & vbCrLf & " ,BancaDare DECIMAL (18,2)  NOT NULL  DEFAULT (0)"
        Ssql = Ssql & vbCrLf & " ,BancaAvere DECIMAL (18,2)  NOT NULL  DEFAULT (0)"
        Ssql = Ssql & vbCrLf & " ,ImportoCredito DECIMAL (18,2)  NOT NULL  DEFAULT (0)"
        ' decimal(18,6) keeps six decimals and up to twelve integer digits, finer than the (18,2)
        ' amounts beside it. For example, 1.2345678 is stored as 1.234568.
        Ssql = Ssql & vbCrLf & " ,TassoCambio decimal (18,6)  NOT NULL  DEFAULT (1)"
        Ssql = Ssql & vbCrLf & " ,CostoProgetto DECIMAL (18,2)  NOT NULL  DEFAULT (0)"
        ' Unlike the amount columns above, FornDare through RicaviAvere are nullable and have no
        ' default, so omitted values stay NULL. For example, Costo + FornDare is NULL for such a
        ' row, while SUM(FornDare) ignores it.
        Ssql = Ssql & vbCrLf & " ,FornDare DECIMAL (18,2)  NULL"
        Ssql = Ssql & vbCrLf & " ,FornAvere DECIMAL (18,2)  NULL"
        Ssql = Ssql & vbCrLf & " ,RicaviDare DECIMAL (18,2)  NULL"
        Ssql = Ssql & vbCrLf & " ,RicaviAvere DECIMAL (18,2)  NULL"
        Ssql = Ssql & vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' NomeAzienda is the only varchar column in this procedure; every other text column is
        ' nvarchar. Its text is kept only as far as the column's code page can represent it.
        Ssql = "CREATE TABLE  link_programma("
        Ssql = Ssql & vbCrLf & " id int NOT NULL  IDENTITY(1,1) "
        Ssql = Ssql & vbCrLf & " ,NomeAzienda varchar (255)  NULL"
        Ssql = Ssql & vbCrLf & " ,Stringa_connessione_sql nvarchar (255)  NULL"
        Ssql = Ssql & vbCrLf & " ,npw_access nvarchar (255)  NULL"
        Ssql = Ssql & vbCrLf & " ,npw_sql nvarchar (255)  NULL"
        Ssql = Ssql & vbCrLf & " ,wzzip nvarchar (255)  NULL"
        Ssql = Ssql & vbCrLf & " ,wzunzip nvarchar (50)  NULL"
        Ssql = Ssql & vbCrLf & " ,Nserver nvarchar (50)  NULL"
        Ssql = Ssql & vbCrLf & " ,dbname nvarchar (50)  NULL"
        Ssql = Ssql & vbCrLf & " ,nRoot nvarchar (50)  NULL"
        Ssql = Ssql & vbCrLf & " ,Npassw nvarchar (50)  NULL"
        Ssql = Ssql & vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' The identity column sits last. No other column is NOT NULL, and Aliquota and
        ' QuotaDeduzione are float while the amounts are DECIMAL(18,2).
        Ssql = "CREATE TABLE  LiquidazioneIva("
        Ssql = Ssql & vbCrLf & " Sigla nvarchar (5)  NULL"
        Ssql = Ssql & vbCrLf & " ,Descrizione nvarchar (50)  NULL"
        Ssql = Ssql & vbCrLf & " ,SezIva int NULL"
        Ssql = Ssql & vbCrLf & " ,TraIva int NULL"
        Ssql = Ssql & vbCrLf & " ,Aliquota float   NULL"
        Ssql = Ssql & vbCrLf & " ,QuotaDeduzione float   NULL"
        Ssql = Ssql & vbCrLf & " ,IdValuta int NULL"
        Ssql = Ssql & vbCrLf & " ,AImponibileValuta DECIMAL (18,2)  NULL"
        Ssql = Ssql & vbCrLf & " ,AImponibileEuro DECIMAL (18,2)  NULL"
        Ssql = Ssql & vbCrLf & " ,AIvaDeducibile DECIMAL (18,2)  NULL"
        Ssql = Ssql & vbCrLf & " ,AIvaNonDeducibile DECIMAL (18,2)  NULL"
        Ssql = Ssql & vbCrLf & " ,VImponibileValuta DECIMAL (18,2)  NULL"
        Ssql = Ssql & vbCrLf & " ,VImponibileEuro DECIMAL (18,2)  NULL"
        Ssql = Ssql & vbCrLf & " ,VIvaDebito DECIMAL (18,2)  NULL"
        Ssql = Ssql & vbCrLf & " ,VCorrispettivoValuta DECIMAL (18,2)  NULL"
        Ssql = Ssql & vbCrLf & " ,VCorrispettivoEuro DECIMAL (18,2)  NULL"
        Ssql = Ssql & vbCrLf & " ,VIvaCorrispettivo DECIMAL (18,2)  NULL"
        Ssql = Ssql & vbCrLf & " ,Periodo smalldatetime NULL"
        Ssql = Ssql & vbCrLf & " ,idAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql = Ssql & vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        Ssql = "CREATE TABLE  Lotti("
        Ssql = Ssql & vbCrLf & " idAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql = Ssql & vbCrLf & " ,Descrizione nvarchar (255)  NULL"
        Ssql = Ssql & vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' idLotto must be given on every insert. No constraint links it to another table, so the
        ' database accepts any integer there.
        Ssql = "CREATE TABLE  LottiDettaglio("
        Ssql = Ssql & vbCrLf & " idAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql = Ssql & vbCrLf & " ,idLotto int NOT NULL "
        Ssql = Ssql & vbCrLf & " ,Descrizione nvarchar (255)  NULL"
        Ssql = Ssql & vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' The three Comodo/Sede columns are numeric here, while the same names elsewhere in this
        ' procedure are int. numeric(11,0) accepts up to 99999999999, beyond the int limit of
        ' 2147483647.
        Ssql = "CREATE TABLE  macroconticoge("
        Ssql = Ssql & vbCrLf & " IDMacro int NOT NULL  IDENTITY(1,1) "
        Ssql = Ssql & vbCrLf & " ,TipoConto int NULL"
        Ssql = Ssql & vbCrLf & " ,Natura nvarchar (50)  NULL"
        Ssql = Ssql & vbCrLf & " ,IdMacroEts int NULL "
        Ssql = Ssql & vbCrLf & " ,MacroRaggruppamento nvarchar (50)  NULL"
        Ssql = Ssql & vbCrLf & " ,ComodoAutonumberSede numeric (9, 0) NULL"
        Ssql = Ssql & vbCrLf & " ,IdSedeLocale numeric(9, 0) NULL"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumber numeric (11, 0) NULL"
        Ssql = Ssql & vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        Ssql = "CREATE TABLE  Mutui("
        Ssql = Ssql & vbCrLf & " Id int NOT NULL  IDENTITY(1,1) "
        Ssql = Ssql & vbCrLf & " ,Descrizione nvarchar (50)  NULL"
        Ssql = Ssql & vbCrLf & " ,DataDecorrenza smalldatetime NULL"
        Ssql = Ssql & vbCrLf & " ,NrRate smallint NULL"
        Ssql = Ssql & vbCrLf & " ,PeriodoPagamento smallint NULL"
        Ssql = Ssql & vbCrLf & " ,DataAdeguamento smalldatetime NULL"
        Ssql = Ssql & vbCrLf & " ,Idbanca int NULL"
        ' Aliva, RiscattoNetto, AnticipoNetto and Fisso default to 0 and reject explicit NULL, so
        ' reading them needs no NULL check.
        Ssql = Ssql & vbCrLf & " ,Aliva Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql = Ssql & vbCrLf & " ,RiscattoNetto Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql = Ssql & vbCrLf & " ,AnticipoNetto Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql = Ssql & vbCrLf & " ,CapitaleNetto Decimal (18,2) NULL "
        Ssql = Ssql & vbCrLf & " ,ImportoPagamentoNetto Decimal (18,2) NULL "
        Ssql = Ssql & vbCrLf & " ,Fisso bit NOT NULL  DEFAULT (0)"
        Ssql = Ssql & vbCrLf & " ,IDTipoDebito int NULL"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione int NULL"
        Ssql = Ssql & vbCrLf & " ,DataTransazione datetime NULL"
        Ssql = Ssql & vbCrLf & " ,PrimaScadenza datetime NULL"
        Ssql = Ssql & vbCrLf & " ,IDContoCespite int NULL"
        Ssql = Ssql & vbCrLf & " ,IdContoDebito int NULL"
        Ssql = Ssql & vbCrLf & " ,IdFornitore int NULL"
        Ssql = Ssql & vbCrLf & " ,ImportoAnticipo Decimal (18,2) NULL "
        Ssql = Ssql & vbCrLf & " ,DataScadenzaAnticipo datetime NULL"
        Ssql = Ssql & vbCrLf & " ,DataAnticipo datetime NULL"
        ' NumeroTransazioneAnticipo is Decimal(18,2) with default 0, while NumeroTransazione above
        ' is int. A transaction number of 42 is therefore stored here as 42.00.
        Ssql = Ssql & vbCrLf & " ,NumeroTransazioneAnticipo Decimal (18,2) NOT NULL   DEFAULT (0)"
        Ssql = Ssql & vbCrLf & " ,capitale Decimal (18,2) NULL "
        Ssql = Ssql & vbCrLf & " ,tassopassivo Decimal (18,2) NULL "
        Ssql = Ssql & vbCrLf & " ,interessi Decimal (18,2) NULL "
        Ssql = Ssql & vbCrLf & " ,importopagamento Decimal (18,2) NULL "
        Ssql = Ssql & vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' MutuiRate stores Capitale, Interessi and ImportoPagamento as int, while Mutui keeps them
        ' as Decimal(18,2). Converting 1234.56 from Mutui into one of these columns keeps 1234 and
        ' drops the fraction.
        Ssql = "CREATE TABLE  MutuiRate("
        Ssql = Ssql & vbCrLf & " IdAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql = Ssql & vbCrLf & " ,Descrizione nvarchar (50)  NULL"
        Ssql = Ssql & vbCrLf & " ,DataDecorrenza smalldatetime NULL"
        Ssql = Ssql & vbCrLf & " ,DataPagamento smalldatetime NULL"
        Ssql = Ssql & vbCrLf & " ,Capitale int NULL"
        Ssql = Ssql & vbCrLf & " ,TassoPassivo Decimal (18,2) NULL "
        Ssql = Ssql & vbCrLf & " ,RataNr smallint NULL"
        Ssql = Ssql & vbCrLf & " ,NrRate smallint NULL"
        Ssql = Ssql & vbCrLf & " ,Interessi int NULL"
        Ssql = Ssql & vbCrLf & " ,ImportoPagamento int NULL"
        Ssql = Ssql & vbCrLf & " ,PeriodoPagamento smallint NULL"
        Ssql = Ssql & vbCrLf & " ,Giorno smallint NULL"
        Ssql = Ssql & vbCrLf & " ,DataAdeguamento smalldatetime NULL"
        Ssql = Ssql & vbCrLf & " ,Idbanca int NULL"
        Ssql = Ssql & vbCrLf & " ,Pagato bit NULL"
        Ssql = Ssql & vbCrLf & " ,idpagato int NULL"
        Ssql = Ssql & vbCrLf & " ,ImportoPagamentoNetto Decimal (18,2) NULL "
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione int NULL"
        Ssql = Ssql & vbCrLf & " ,DataTransazione datetime NULL"
        Ssql = Ssql & vbCrLf & " ,Spese Decimal (18,2) NULL "
        Ssql = Ssql & vbCrLf & " ,Scegli bit NULL"
        Ssql = Ssql & vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        Ssql = "CREATE TABLE  MutuiTipi("
        Ssql = Ssql & vbCrLf & " IdAutoNumber int NOT NULL  IDENTITY(1,1) "
        Ssql = Ssql & vbCrLf & " ,Descrizione nvarchar (525)  NULL"
        Ssql = Ssql & vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        Ssql = "CREATE TABLE  NaturaServizi("
        Ssql = Ssql & vbCrLf & " idAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql = Ssql & vbCrLf & " ,Descrizione nvarchar (255)  NULL"
        Ssql = Ssql & vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' IdNota is decimal(18,0) with default 0, a whole number of up to eighteen digits.
        ' NotaDettaglio and NotaIntestazione declare it the same way, so the three tables can be
        ' matched on IdNota without conversion.
        Ssql = "CREATE TABLE  NotaDescrizone("
        Ssql = Ssql & vbCrLf & " idAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql = Ssql & vbCrLf & " ,IdNota decimal (18,0)  NOT NULL  DEFAULT (0)"
        Ssql = Ssql & vbCrLf & " ,descrizione nvarchar (4000)  NULL"
        Ssql = Ssql & vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        Ssql = "CREATE TABLE  NotaDettaglio("
        Ssql = Ssql & vbCrLf & " idAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql = Ssql & vbCrLf & " ,IdNota decimal (18,0)  NOT NULL  DEFAULT (0)"
        Ssql = Ssql & vbCrLf & " ,PrezzoUnitario Decimal (18,2) NULL "
        Ssql = Ssql & vbCrLf & " ,AliquotaIva DECIMAL (18,2)  NULL"
        Ssql = Ssql & vbCrLf & " ,TraIva int NOT NULL  DEFAULT (0)"
        Ssql = Ssql & vbCrLf & " ,idProgetto int NOT NULL  DEFAULT (0)"
        Ssql = Ssql & vbCrLf & " ,IdSede int NOT NULL  DEFAULT (0)"
        Ssql = Ssql & vbCrLf & " ,IdConto int NOT NULL  DEFAULT (0)"
        ' An insert that omits these columns gets QuotaDeduzione 100 and TassoCambio 1, both
        ' float. IdNotaDettaglio likewise defaults to 0.
        Ssql = Ssql & vbCrLf & " ,QuotaDeduzione float NOT NULL  DEFAULT (100)"
        Ssql = Ssql & vbCrLf & " ,TassoCambio float NOT NULL  DEFAULT (1)"
        Ssql = Ssql & vbCrLf & " ,IdNotaDettaglio decimal (18,0)  NOT NULL  DEFAULT (0)"
        Ssql = Ssql & vbCrLf & " ,TrattamentoIva nvarchar(5) NULL"
        Ssql = Ssql & vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        Ssql = "CREATE TABLE  NotaIntestazione("
        Ssql = Ssql & vbCrLf & " idAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql = Ssql & vbCrLf & " ,IdNota decimal (18,0)  NOT NULL  DEFAULT (0)"
        Ssql = Ssql & vbCrLf & " ,IdContatto int NULL"
        ' The name, address, city, province, postcode and state columns appear three times: plain,
        ' Spedizione and Amministrazione. Lengths match within each set: 50, 255, 50, 20 and 20,
        ' then an int state id.
        Ssql = Ssql & vbCrLf & " ,NomeSocietà nvarchar (50)  NULL"
        Ssql = Ssql & vbCrLf & " ,Indirizzo nvarchar (255)  NULL"
        Ssql = Ssql & vbCrLf & " ,Città nvarchar (50)  NULL"
        Ssql = Ssql & vbCrLf & " ,StatoOProvincia nvarchar (20)  NULL"
        Ssql = Ssql & vbCrLf & " ,CAP nvarchar (20)  NULL"
        Ssql = Ssql & vbCrLf & " ,IdStato int NULL"
        Ssql = Ssql & vbCrLf & " ,NomeSocietàSpedizione nvarchar (50)  NULL"
        Ssql = Ssql & vbCrLf & " ,IndirizzoSpedizione nvarchar (255)  NULL"
        Ssql = Ssql & vbCrLf & " ,CittàSpedizione nvarchar (50)  NULL"
        Ssql = Ssql & vbCrLf & " ,StatoOProvinciaSpedizione nvarchar (20)  NULL"
        Ssql = Ssql & vbCrLf & " ,CAPSpedizione nvarchar (20)  NULL"
        Ssql = Ssql & vbCrLf & " ,IdStatoSpedizione int NULL"
        Ssql = Ssql & vbCrLf & " ,NomeSocietàAmministrazione nvarchar (50)  NULL"
        Ssql = Ssql & vbCrLf & " ,IndirizzoAmministrazione nvarchar (255)  NULL"
        Ssql = Ssql & vbCrLf & " ,CittàAmministrazione nvarchar (50)  NULL"
        Ssql = Ssql & vbCrLf & " ,StatoOProvinciaAmministrazione nvarchar (20)  NULL"
        Ssql = Ssql & vbCrLf & " ,CAPAmministrazione nvarchar (20)  NULL"
        Ssql = Ssql & vbCrLf & " ,IdStatoAmministrazione int NULL"
        Ssql = Ssql & vbCrLf & " ,Ref_Nr nvarchar (50)  NULL"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione int NULL"
        Ssql = Ssql & vbCrLf & " ,DataTransazione datetime NULL"
        Ssql = Ssql & vbCrLf & " ,IDConto int NULL"
        Ssql = Ssql & vbCrLf & " ,IdValuta int NULL"
        Ssql = Ssql & vbCrLf & " ,ImportoNota DECIMAL (18,2)  NULL"
        Ssql = Ssql & vbCrLf & " ,IdSede int NULL"
        Ssql = Ssql & vbCrLf & " ,idprogettorendiconto int NULL"
        Ssql = Ssql & vbCrLf & " ,idgruppo int NULL"
        Ssql = Ssql & vbCrLf & " ,SezIva int NULL"
        Ssql = Ssql & vbCrLf & " ,TipoIva nvarchar (2)  NULL"
        Ssql = Ssql & vbCrLf & " ,NumeroNota int NULL"
        Ssql = Ssql & vbCrLf & " ,DataNota datetime NULL"
        Ssql = Ssql & vbCrLf & " ,TraIva int NULL"
        Ssql = Ssql & vbCrLf & " ,TassoCambio float   NULL"
        ' IDPagamento is float here, unlike the int payment ids in other tables. Whole numbers
        ' within int range still store exactly in a float.
        Ssql = Ssql & vbCrLf & " ,IDPagamento float   NULL"
        Ssql = Ssql & vbCrLf & " ,IdSedeCompetenza int NULL"
        Ssql = Ssql & vbCrLf & " ,IdBanca int NULL"
        Ssql = Ssql & vbCrLf & " ,IdAttivita int NULL"
        Ssql = Ssql & vbCrLf & " ,IdOrdine Decimal (18,2) NULL "
        Ssql = Ssql & vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' IDNota is a nullable int with no identity. The server-numbered key of this table is
        ' idAutoNumber, further down.
        Ssql = "CREATE TABLE  NoteDiDebito("
        Ssql = Ssql & vbCrLf & " IDNota int NULL"
        Ssql = Ssql & vbCrLf & " ,IDConto int NULL"
        Ssql = Ssql & vbCrLf & " ,IDContoCp int NULL"
        Ssql = Ssql & vbCrLf & " ,DataTransazione datetime NULL"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione int NULL"
        Ssql = Ssql & vbCrLf & " ,IDSede int NULL"
        Ssql = Ssql & vbCrLf & " ,DataNotaDebito datetime NULL"
        Ssql = Ssql & vbCrLf & " ,QuotaForfait Decimal (18,2) NULL "
        Ssql = Ssql & vbCrLf & " ,EuroImponibile Decimal (18,2) NULL "
        Ssql = Ssql & vbCrLf & " ,EuroDepositi Decimal (18,2) NULL "
        Ssql = Ssql & vbCrLf & " ,Descrizione nvarchar (100)  NULL"
        Ssql = Ssql & vbCrLf & " ,Seleziona bit NULL"
        Ssql = Ssql & vbCrLf & " ,idAutoNumber int NOT NULL  IDENTITY(1,1) "
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede int NULL"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale int NULL"
        Ssql = Ssql & vbCrLf & " ,IdNumeroTransazioneRegistrato int NULL"
        Ssql = Ssql & vbCrLf & " ,IdSedeRegistrato int NULL"
        Ssql = Ssql & vbCrLf & " ,idValuta int NULL"
        Ssql = Ssql & vbCrLf & " ,IdSedeAmm int NULL"
        Ssql = Ssql & vbCrLf & " ,idgruppo int NULL"
        ' Apart from the identity, IdProgettoAdmin is the only NOT NULL column in NoteDiDebito,
        ' and it defaults to 0.
        Ssql = Ssql & vbCrLf & " ,IdProgettoAdmin int NOT NULL  DEFAULT (0)"
        Ssql = Ssql & vbCrLf & " ,idgruppoCp Int  NULL"
        Ssql = Ssql & vbCrLf & " ,idProgetto Int NULL"
        Ssql = Ssql & vbCrLf & " ,idProgettoCp Int NULL"
        Ssql = Ssql & vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

' This ends the success path. Without it, execution would fall through into the handler after
' every run, even with no error raised.
Exit Sub
' The handler runs once for each failing statement, so several rejected tables mean several passes
' through it.
ErrorHandlerNoMessageEND:
        ' MsgBox is modal, so the run pauses until the user dismisses each message before the next
        ' table is attempted.
        MsgBox(Err.Description)
        ' Ssql still holds the statement that failed, because the failure happened in Execute
        ' before the next block reassigned it. SalvaInTxtComando therefore receives exactly the
        ' rejected text.
        SalvaInTxtComando(Ssql)
        ' Resume Next continues with the statement after the one that raised the error, normally
        ' the opening assignment of the next table. The remaining tables are still built and
        ' executed.
        Resume Next
    End Sub

End Module
