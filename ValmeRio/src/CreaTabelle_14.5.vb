' Creates a fixed batch of SQL Server tables, one after another, on the connection held in
' cn_Synchro. Blocco4 builds each CREATE TABLE statement in the shared Ssql string and hands it to
' cn_Synchro.Execute before starting the next one, so Ssql always holds the statement most
' recently attempted. A single On Error handler catches any failure, shows its description, passes
' the failing text to SalvaInTxtComando and resumes with the following line, so one rejected table
' does not stop the rest. None of the statements declares a key or a REFERENCES clause, so the
' order of the blocks does not matter to the database.
Partial Module CreaTabelle_14
    ''' <summary>
    ''' Takes no parameters and returns nothing; its only results are the tables created and, for
    ''' statements that fail, a message box and the saved command text. Every statement is a bare
    ''' CREATE TABLE, so on a database that already has one of these tables that statement fails and
    ''' goes through the handler, while the tables not yet present are still created.
    ''' </summary>
    Private Sub Blocco4()

        ' Covers the whole Sub, including errors raised by the database through Execute; control
        ' jumps to errgest and later returns to the line after the one that failed.
        On Error GoTo errgest

        ' Each block starts with a plain assignment rather than += so the previous statement is
        ' discarded. The vbCrLf before each fragment only splits the SQL into readable lines in
        ' the saved text, because SQL Server ignores line breaks between tokens.
        Ssql = "CREATE TABLE  conti ("
        Ssql += vbCrLf & "  IdConto   int  NULL,"
        Ssql += vbCrLf & "  NumeroConto   nvarchar (80) NULL,"
        Ssql += vbCrLf & "  NomeConto   nvarchar (100) NULL,"
        Ssql += vbCrLf & "  IDTipoConto   int  NULL,"
        Ssql += vbCrLf & "  ContoReport   nvarchar (50) NULL,"
        Ssql += vbCrLf & "  IdProgetto   int  NULL,"
        Ssql += vbCrLf & "  IdGruppoCoge   int  NULL,"
        Ssql += vbCrLf & "  IdChiave   nvarchar (50) NULL,"
        Ssql += vbCrLf & "  category   nvarchar (30) NULL,"
        Ssql += vbCrLf & "  Number   nvarchar (20) NULL,"
        Ssql += vbCrLf & "  Descrizione   nvarchar (100) NULL,"
        Ssql += vbCrLf & "  IdSede   int  NULL,"
        ' IDENTITY(1,1) makes the server fill this column, starting at 1 and adding 1 per inserted
        ' row, so inserts must leave it out of their column list unless IDENTITY_INSERT is
        ' switched on; its position mid-list only affects the column order of SELECT * results.
        Ssql += vbCrLf & "  IdAutoNumber   int  IDENTITY(1,1) NOT NULL,"
        Ssql += vbCrLf & "  IdMastro   int  NULL,"
        Ssql += vbCrLf & "  ComodoAutoNumberSede   int  NULL,"
        Ssql += vbCrLf & "  idSedeLocale   int  NULL,"
        Ssql += vbCrLf & "  idgruppi   nvarchar (25) NULL,"
        Ssql += vbCrLf & "  Seleziona   bit  NULL,"
        Ssql += vbCrLf & "  FirstBudget   numeric (19, 2) NULL,"
        Ssql += vbCrLf & "  Revisions   numeric (19, 2) NULL,"
        Ssql += vbCrLf & "  BudgetEuro   numeric (19, 2) NULL,"
        Ssql += vbCrLf & "  SpesoEuro   numeric (19, 2) NULL,"
        Ssql += vbCrLf & "  IdTitolo   int  NULL,"
        Ssql += vbCrLf & "  UnMisura   nvarchar (20) NULL,"
        Ssql += vbCrLf & "  Quant   decimal (18, 2) NULL,"
        ' The comma convention changes here: this column has no trailing comma and each following
        ' column starts with one, so a column inserted on either side must keep exactly one comma
        ' between neighbours or the whole statement is rejected.
        Ssql += vbCrLf & "  Price   decimal (18, 2) NULL "
        Ssql += vbCrLf & " , IdAreaBil   INT NULL"
        Ssql += vbCrLf & " , IdQuadro   INT NULL"
        ' Numeric(3,1) keeps three digits with one after the point, so values run from -99.9 to
        ' 99.9; 12.5 fits, while 100 raises an arithmetic overflow on insert.
        Ssql += vbCrLf & " , IdAreaEts   Numeric(3,1) NULL"
        Ssql += vbCrLf & " , IdGruppiEts   nvarchar(25) NULL"
        Ssql += vbCrLf & " , IdBilETS   INT NULL"
        Ssql += vbCrLf & " , IdEcon   INT NULL"
        Ssql += vbCrLf & " )"
        ' If the table already exists or the SQL is rejected, Execute raises the error here and
        ' control passes to errgest while Ssql still holds this statement.
        cn_Synchro.Execute(Ssql)


        ' Five code and description pairs, T1 with DT1 through T5 with DT5, each code up to 10
        ' characters and each description up to 100; Id is the only column the server fills.
        Ssql = "CREATE TABLE  contiTitoli ("
        Ssql += vbCrLf & "    IdProgetto   int  NULL,"
        Ssql += vbCrLf & "    IdTitolo   int  NULL,"
        Ssql += vbCrLf & "    T1   nvarchar (10) NULL,"
        Ssql += vbCrLf & "    DT1   nvarchar (100) NULL,"
        Ssql += vbCrLf & "    T2   nvarchar (10) NULL,"
        Ssql += vbCrLf & "    DT2   nvarchar (100) NULL,"
        Ssql += vbCrLf & "    T3   nvarchar (10) NULL,"
        Ssql += vbCrLf & "    DT3   nvarchar (100) NULL,"
        Ssql += vbCrLf & "    T4   nvarchar (10) NULL,"
        Ssql += vbCrLf & "    DT4   nvarchar (100) NULL,"
        Ssql += vbCrLf & "    T5   nvarchar (10) NULL,"
        Ssql += vbCrLf & "    DT5   nvarchar (100) NULL,"
        Ssql += vbCrLf & "    BudgetItem   nvarchar (40) NULL,"
        Ssql += vbCrLf & "    Titolo   nvarchar (100) NULL,"
        Ssql += vbCrLf & "    Id   int  IDENTITY(1,1) NOT NULL"
        Ssql += vbCrLf & "   ) "
        cn_Synchro.Execute(Ssql)

        ' Partly generated: the fixed columns come first, then twenty numbered columns from the
        ' loop, then OtherRes, all written in leading-comma style so each appended fragment
        ' carries its own separator.
        Ssql = "CREATE TABLE ContiRes ("
        Ssql += vbCrLf & " ID int  IDENTITY(1,1) NOT NULL"
        Ssql += vbCrLf & ", IDConto int  NULL"
        ' CDiretto cannot be NULL; a row inserted without it receives 1 from the default.
        Ssql += vbCrLf & ", CDiretto Bit NOT NULL Default 1"
        Ssql += vbCrLf & ", Partner nvarchar(30) NULL"
        Ssql += vbCrLf & ", NrAtt Int NULL"
        ' The counter only supplies the column suffix: the first pass appends ", Res1
        ' Decimal(18,2) NULL" and the last appends Res20, so changing the upper bound changes how
        ' many Res columns the table gets.
        For i = 1 To 20
            Ssql += vbCrLf & ", Res" & i & " Decimal(18,2) NULL"
        Next i
        Ssql += vbCrLf & ", OtherRes  Decimal(18,2) NULL"
        Ssql += vbCrLf & ")"
        cn_Synchro.Execute(Ssql)


        ' Importo and Euro are float rather than decimal, so code reading them receives
        ' approximate double-precision values; the table has no identity column, so rows are told
        ' apart only by their data.
        Ssql = "CREATE TABLE  contiapertura("
        Ssql += vbCrLf & " IDConto int NULL"
        Ssql += vbCrLf & " ,IdProgetto int NULL"
        Ssql += vbCrLf & " ,Importo float   NULL"
        Ssql += vbCrLf & " ,Euro float   NULL"
        Ssql += vbCrLf & " ,DataTransazione datetime NULL"
        Ssql += vbCrLf & " ,Chiudere smallint NULL"
        Ssql += vbCrLf & " ,IDC_Partita int NULL"
        Ssql += vbCrLf & " ,IDContatto int NULL"
        Ssql += vbCrLf & " ,ComodoAutoNumberSede int NULL"
        Ssql += vbCrLf & " ,idSedeLocale int NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' Each row pairs a required idConto with achi, which is also NOT NULL and receives 1 when
        ' an insert omits it.
        Ssql = "CREATE TABLE  ContiBadge("
        Ssql += vbCrLf & " idAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,achi int NOT NULL  DEFAULT ((1))"
        Ssql += vbCrLf & " ,idConto int NOT NULL "
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' A server-filled counter plus three nullable int columns; nothing in the schema stops the
        ' same IdConto, IDSede and IDDipendenza combination from appearing twice.
        Ssql = "CREATE TABLE  ContiDipendenze("
        Ssql += vbCrLf & " IDAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,IdConto int NULL"
        Ssql += vbCrLf & " ,IDSede int NULL"
        Ssql += vbCrLf & " ,IDDipendenza int NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' Three decimal(18,2) amount columns, a dated description and a nullable QuotaFissa bit;
        ' as a nullable bit, QuotaFissa can read as NULL, 0 or 1, so readers must handle all
        ' three.
        Ssql = "CREATE TABLE  ContiForfait("
        Ssql += vbCrLf & " IDAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,IDconto int NULL"
        Ssql += vbCrLf & " ,Forfait Decimal (18,2) NULL "
        Ssql += vbCrLf & " ,QuotaForfait Decimal (18,2) NULL "
        Ssql += vbCrLf & " ,EuroDefinitivo Decimal (18,2) NULL "
        Ssql += vbCrLf & " ,Descrizione nvarchar (100)  NULL"
        Ssql += vbCrLf & " ,DataReportDefinitivo datetime NULL"
        Ssql += vbCrLf & " ,ComodoAutoNumberSede int NULL"
        Ssql += vbCrLf & " ,idSedeLocale int NULL"
        Ssql += vbCrLf & " ,QuotaFissa bit NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' idGruppo is NOT NULL with default 0, so a row inserted without a value stores 0 rather
        ' than NULL and will not match an IS NULL filter.
        Ssql = "CREATE TABLE  ContiIrap("
        Ssql += vbCrLf & " IdAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,idGruppo int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' Same shape as ContiIrap, but here IdGruppo is nullable and has no default, so an omitted
        ' value stays NULL.
        Ssql = "CREATE TABLE  ContiOneriStruttura("
        Ssql += vbCrLf & " Id int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,IdGruppo int NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' Valore1, Cash, ValoreRendicontato and CashRendicontato are int, so a fractional value
        ' such as 10.75 is stored as 10 when SQL Server converts it.
        Ssql = "CREATE TABLE  contributi("
        Ssql += vbCrLf & " idContributo int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,ID int NULL"
        Ssql += vbCrLf & " ,Contribuente nvarchar (50)  NULL"
        Ssql += vbCrLf & " ,Valore1 int NULL"
        Ssql += vbCrLf & " ,Cash int NULL"
        Ssql += vbCrLf & " ,ValoreRendicontato int NULL"
        Ssql += vbCrLf & " ,CashRendicontato int NULL"
        Ssql += vbCrLf & " ,IdTipoContributo int NULL"
        Ssql += vbCrLf & " ,ContributoOng smallint NULL"
        Ssql += vbCrLf & " ,ComodoAutoNumberSede int NULL"
        Ssql += vbCrLf & " ,idSedeLocale int NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' The numeric(19,2) columns hold up to 17 digits before the point and two after; DutyDate
        ' is smalldatetime, which rounds times to the minute and accepts dates only from 1900
        ' through 2079.
        Ssql = "CREATE TABLE  ControlloProceduraAcquisti("
        Ssql += vbCrLf & " IdAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,DutyDate smalldatetime NULL"
        Ssql += vbCrLf & " ,IdSede int NULL"
        Ssql += vbCrLf & " ,IdConto int NULL"
        Ssql += vbCrLf & " ,IdFornitore int NULL"
        Ssql += vbCrLf & " ,IdProcedura int NULL"
        Ssql += vbCrLf & " ,Descrizione nvarchar (250)  NULL"
        Ssql += vbCrLf & " ,IdValuta int NULL"
        Ssql += vbCrLf & " ,Quantita numeric (19,2)  NULL"
        Ssql += vbCrLf & " ,Prezzo numeric (19,2)  NULL"
        Ssql += vbCrLf & " ,Amount numeric (19,2)  NULL"
        Ssql += vbCrLf & " ,AmountEuro numeric (19,2)  NULL"
        Ssql += vbCrLf & " ,ComodoAutoNumberSede int NULL"
        Ssql += vbCrLf & " ,idSedeLocale int NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' Carries both a start and an end datetime per IdSede row; the schema does not require
        ' IdDateEnd to be later than IdDateStart.
        Ssql = "CREATE TABLE  countryrapresentative("
        Ssql += vbCrLf & " IdSede int NULL"
        Ssql += vbCrLf & " ,CountryRappresentative int NULL"
        Ssql += vbCrLf & " ,IdDateStart datetime NULL"
        Ssql += vbCrLf & " ,IdDateEnd datetime NULL"
        Ssql += vbCrLf & " ,IdAutoNumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,ComodoAutoNumberSede int NULL"
        Ssql += vbCrLf & " ,idSedeLocale int NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' Only the Id counter is filled by the server; idProgetto, idSede and NumeroTransazione
        ' are all nullable.
        Ssql = "CREATE TABLE  CoverList("
        Ssql += vbCrLf & " Id int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,idProgetto int NULL"
        Ssql += vbCrLf & " ,idSede int NULL"
        Ssql += vbCrLf & " ,NumeroTransazione int NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        Ssql = "CREATE TABLE  DateBilancio("
        ' The identity here is decimal(18,0) rather than int; SQL Server accepts IDENTITY on
        ' decimal only with scale 0, and the values come back to VB as Decimal rather than
        ' Integer.
        Ssql += vbCrLf & " Id decimal (18,0)  NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,DataInizio smalldatetime NULL"
        Ssql += vbCrLf & " ,DataIntermedia smalldatetime NULL"
        Ssql += vbCrLf & " ,DataFine smalldatetime NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' Has a nullable ID as well as the generated IdAutoNumber; only IdAutoNumber is filled by
        ' the server, so ID must be set by whatever inserts the row.
        Ssql = "CREATE TABLE  datereport("
        Ssql += vbCrLf & " ID int NULL"
        Ssql += vbCrLf & " ,IdData datetime NULL"
        Ssql += vbCrLf & " ,KindOfReport nvarchar (75)  NULL"
        Ssql += vbCrLf & " ,Periodo smallint NULL"
        Ssql += vbCrLf & " ,IdAutoNumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,ComodoAutoNumberSede int NULL"
        Ssql += vbCrLf & " ,idSedeLocale int NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' Mixes nvarchar with varchar columns; cin, Iban, Bic, Banca and Intestatario store text
        ' in the database code page rather than as Unicode.
        Ssql = "CREATE TABLE  DatiAzienda("
        Ssql += vbCrLf & " ID int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,Nome nvarchar (255)  NULL"
        Ssql += vbCrLf & " ,Via nvarchar (255)  NULL"
        ' Città, like Anzianità further down, contains an accented letter; SQL Server accepts it
        ' as an unquoted identifier, and every query must spell the name the same way.
        Ssql += vbCrLf & " ,Città nvarchar (255)  NULL"
        Ssql += vbCrLf & " ,CAP nvarchar (5)  NULL"
        Ssql += vbCrLf & " ,Provincia nvarchar (2) NULL"
        Ssql += vbCrLf & " ,DataCons smalldatetime NULL"
        Ssql += vbCrLf & " ,IdStato int NULL"
        Ssql += vbCrLf & " ,IdPagamento int NULL"
        Ssql += vbCrLf & " ,IdIncasso int NULL"
        Ssql += vbCrLf & " ,Codicefiscale nvarchar (16)  NULL"
        Ssql += vbCrLf & " ,PartitaIva nvarchar (13)  NULL"
        ' CodiceSia and IdPaese are fixed-length char, so a shorter value is padded with spaces to
        ' 5 or 2 characters when stored.
        Ssql += vbCrLf & " ,CodiceSia Char (5) NULL"
        Ssql += vbCrLf & ", EnteCBI nvarchar(25) NULL"
        Ssql += vbCrLf & " ,IdentificativoCBI nvarchar (50) NULL"
        Ssql += vbCrLf & " ,ABI nvarChar(8) NULL"
        Ssql += vbCrLf & " ,CAB nvarChar (6) NULL"
        Ssql += vbCrLf & " ,CCORRENTE nvarchar (30)  NULL"
        Ssql += vbCrLf & " ,cin varchar (5)  NULL"
        Ssql += vbCrLf & " ,Iban varchar (50)  NULL"
        Ssql += vbCrLf & " ,Bic varchar (12)  NULL"
        Ssql += vbCrLf & " ,Banca varchar (100)  NULL"
        Ssql += vbCrLf & " ,Intestatario varchar (50)  NULL"
        Ssql += vbCrLf & " ,IdTipoAzienda int NULL"
        Ssql += vbCrLf & " ,ModuloFattura bit NULL"
        Ssql += vbCrLf & " ,TelefonoUfficio nvarchar (30)  NULL"
        Ssql += vbCrLf & " ,NumeroFax nvarchar (30)  NULL"
        Ssql += vbCrLf & " ,IndirizzoPostaElettronica nvarchar (255)  NULL"
        Ssql += vbCrLf & " ,SITO nvarchar (255)  NULL"
        Ssql += vbCrLf & " ,NumeroREA nvarchar (20)  NULL"
        Ssql += vbCrLf & " ,Codice_FattEl nvarchar (7)  NULL"
        Ssql += vbCrLf & " ,CodiceINPS nvarchar (20)  NULL"
        Ssql += vbCrLf & " ,CodiceINAIL nvarchar (20)  NULL"
        Ssql += vbCrLf & " ,CapitaleSociale Decimal(18,2)  NULL"
        ' The default is written as the string '0', which SQL Server converts to bit 0; with NOT
        ' NULL, a row inserted without SocioUnico stores 0.
        Ssql += vbCrLf & " ,SocioUnico Bit not null default'0'"
        Ssql += vbCrLf & " ,IdPaese Char(2) NULL"
        Ssql += vbCrLf & " ,PEC nvarchar (255)  NULL"
        Ssql += vbCrLf & " ,RegimeFiscale nvarchar (4)  NULL"
        Ssql += vbCrLf & " ,RegimeFisco nvarchar (100) NULL"
        ' StatoLiquidazione, and OrganoGoverno below, are NOT NULL with the same default text
        ' 'LN', so inserts that omit either column store 'LN' there.
        Ssql += vbCrLf & " ,StatoLiquidazione nvarchar (2) NOT NULL Default 'LN'"
        ' Nvarchar(Max) columns have no fixed length limit, so these four can hold far longer text
        ' than the other columns of this table.
        Ssql += vbCrLf & " ,AttivitaIG Nvarchar(Max) NULL "
        Ssql += vbCrLf & " ,SezioneRU Nvarchar(Max) NULL"
        Ssql += vbCrLf & " ,Sedi Nvarchar(Max) NULL"
        Ssql += vbCrLf & " ,Attivita Nvarchar(Max) NULL"
        Ssql += vbCrLf & " ,OrganoGoverno nvarchar (100) NOT NULL Default 'LN'"
        Ssql += vbCrLf & " ,RappresentanteLegale nvarchar (100) NULL "
        Ssql += vbCrLf & " ,CFRappresentanteLegale nvarchar(16) NULL "
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)


        ' Small table with an IdPagamento and a Contatore beside the counter; every column except
        ' ID is nullable.
        Ssql = "CREATE TABLE  DatiGenerali("
        Ssql += vbCrLf & " ID int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,Descrizione nvarchar (50)  NULL"
        Ssql += vbCrLf & " ,DataCons smalldatetime NULL"
        Ssql += vbCrLf & " ,IdPagamento int NULL"
        Ssql += vbCrLf & " ,Contatore int NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' No identity or key at all, so identical rows are kept as separate rows and can only be
        ' told apart by their values.
        Ssql = "CREATE TABLE  descrizione("
        Ssql += vbCrLf & " Description nvarchar (70)  NULL"
        Ssql += vbCrLf & " ,ComodoAutoNumberSede int NULL"
        Ssql += vbCrLf & " ,idSedeLocale int NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' A single nullable text column up to 255 characters, with no counter.
        Ssql = "CREATE TABLE  descrizione_buste_paga("
        Ssql += vbCrLf & " description nvarchar (255)  NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' Most id columns are NOT NULL with default 0, so an unassigned reference reads as 0, not
        ' NULL. PercStraordinari is decimal(18,0), which rounds to a whole number, so 12.5 is
        ' stored as 13.
        Ssql = "CREATE TABLE  DipAnagrafica("
        Ssql += vbCrLf & " IdAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,IdContatto int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,IdTipo int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,IdCentroCosto int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,idCogeco int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,IdContratto int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,NomeCognome nvarchar (50)  NULL"
        Ssql += vbCrLf & " ,DataAssunzione smalldatetime NULL"
        Ssql += vbCrLf & " ,PercStraordinari decimal (18,0)  NULL"
        Ssql += vbCrLf & " ,OreGiorno DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,OreSettimana DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,OreAssenza DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,Assenteismo DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,SettimaneLavoro DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,GiorniFerie DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,GiorniPermessi int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,RiduzioneOrario DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,IdTipoOrario int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,TfrAccantonato DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        Ssql = "CREATE TABLE  DipBudget("
        Ssql += vbCrLf & " IdAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,Descrizione nvarchar (50)  NULL"
        ' Anno is the only NOT NULL column in this table without a default, so every insert must
        ' supply it or fail; NumDip and IdTipoOrario default to 1, the other id columns to 0.
        Ssql += vbCrLf & " ,Anno int NOT NULL "
        Ssql += vbCrLf & " ,NumDip int NOT NULL  DEFAULT (1)"
        Ssql += vbCrLf & " ,Decorrenza smalldatetime NULL"
        Ssql += vbCrLf & " ,IdContatto int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,IdTipo int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,IdCentroCosto int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,idCogeco int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,IdContratto int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,IdContoCosto int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,IdContoOneriSociali int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,IdContoInail int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,IdContoTfr int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,IdTipoOrario int NOT NULL  DEFAULT (1)"
        Ssql += vbCrLf & " ,OreGiorno DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,OreSettimana DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,SettimaneLavoro DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,GiorniFerie DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,GiorniPermessi DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,RiduzioneOrario DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,Minimo DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,Contingenza DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,Edr DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,Anzianità DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,IndFunzione DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,SuperMinimo DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,RimborsiSpese DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,AlInps DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,AlInail DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,AlInpsDip DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,AlInailDip DECIMAL (18,2)  NULL"
        ' The four hourly columns keep three decimal places, one more than the other amounts, so
        ' 15.1234 is stored as 15.123.
        Ssql += vbCrLf & " ,CostoOrario decimal (18,3)  NULL"
        Ssql += vbCrLf & " ,InpsOrario decimal (18,3)  NULL"
        Ssql += vbCrLf & " ,InailOrario decimal (18,3)  NULL"
        Ssql += vbCrLf & " ,TotaleCostoOrario decimal (18,3)  NULL"
        Ssql += vbCrLf & " ,TotaleOre DECIMAL (18,2)  NULL"
        ' Imponibile is NOT NULL with default 0 here, whereas the column of the same name in
        ' DipCcnl is nullable.
        Ssql += vbCrLf & " ,Imponibile DECIMAL (18,2)  NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' Three pairs of datetime columns per IdContatto row, one pair each for Mattina, Pom and
        ' Extra; the schema does not require the U value to follow the E value.
        Ssql = "CREATE TABLE  DipCartellini("
        Ssql += vbCrLf & " IdAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,IdContatto int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,DataEMattina datetime NULL"
        Ssql += vbCrLf & " ,DataUMattina datetime NULL"
        Ssql += vbCrLf & " ,DataEPom datetime NULL"
        Ssql += vbCrLf & " ,DataUPom datetime NULL"
        Ssql += vbCrLf & " ,DataEExtra datetime NULL"
        Ssql += vbCrLf & " ,DataUExtra datetime NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        Ssql = "CREATE TABLE  DipCcnl("
        Ssql += vbCrLf & " IdAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,Descrizione nvarchar (50)  NULL"
        Ssql += vbCrLf & " ,IdTipoOrario int NOT NULL  DEFAULT (1)"
        Ssql += vbCrLf & " ,OreGiorno DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,OreSettimana DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,SettimaneLavoro DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,GiorniFerie DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,GiorniPermessi DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,RiduzioneOrario DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,Minimo DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,Contingenza DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,Edr DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,IndFunzione DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,Imponibile DECIMAL (18,2)  NULL"
        ' Defaults are computed from constants when a row omits the column: (2884 + 919) / 100.0 =
        ' 3803 / 100.0 = 38.03. The .0 makes the division decimal; integer division 3803 / 100
        ' would give 38.
        Ssql += vbCrLf & " ,AlInps DECIMAL (18,2)  NOT NULL  DEFAULT ((2884 + 919) / 100.0)"
        ' 220 / 100.0 gives 2.20 as the default.
        Ssql += vbCrLf & " ,AlInail DECIMAL (18,2)  NOT NULL  DEFAULT (220 / 100.0)"
        ' 919 / 100.0 gives 9.19, the same 919 that is part of the AlInps default, so the two
        ' defaults differ by 28.84.
        Ssql += vbCrLf & " ,AlInpsDip DECIMAL (18,2)  NOT NULL  DEFAULT (919 / 100.0)"
        Ssql += vbCrLf & " ,AlInailDip DECIMAL (18,2)  NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,CostoOrario decimal (18,3)  NULL"
        Ssql += vbCrLf & " ,InpsOrario decimal (18,3)  NULL"
        Ssql += vbCrLf & " ,InailOrario decimal (18,3)  NULL"
        Ssql += vbCrLf & " ,TotaleCostoOrario decimal (18,3)  NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' The decimal(5,2) columns hold at most 999.99, so larger values for OreFunzionamento or
        ' SettimaneLavoro raise an overflow on insert.
        Ssql = "CREATE TABLE  DipCenco("
        Ssql += vbCrLf & " IdAutonumber int NOT NULL  IDENTITY(1,1) "
        ' The column is text but its default is the number 0, which is stored as the string '0'.
        Ssql += vbCrLf & " ,Descrizione nvarchar (50)  NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,OreFunzionamento decimal (5,2)  NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,SettimaneLavoro decimal (5,2)  NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,Produzione bit NOT NULL  DEFAULT (1)"
        Ssql += vbCrLf & " ,IdContoCosto int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,IdContoOneriSociali int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,IdContoInail int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,IdContoTfr int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,IdExtra1 int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' Carries the same id, hour, pay and hourly-cost columns as DipBudget, plus Decorrenza,
        ' but without Descrizione, Anno, NumDip, TotaleOre or Imponibile; the four Al columns here
        ' are nullable with no default, unlike DipCcnl.
        Ssql = "CREATE TABLE  DipContratti("
        Ssql += vbCrLf & " IdAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,Decorrenza smalldatetime NULL"
        Ssql += vbCrLf & " ,IdContatto int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,IdTipo int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,IdCentroCosto int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,idCogeco int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,IdContratto int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,IdContoCosto int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,IdContoOneriSociali int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,IdContoInail int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,IdContoTfr int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,IdTipoOrario int NOT NULL  DEFAULT (1)"
        Ssql += vbCrLf & " ,OreGiorno DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,OreSettimana DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,SettimaneLavoro DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,GiorniFerie DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,GiorniPermessi DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,RiduzioneOrario DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,Minimo DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,Contingenza DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,Edr DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,Anzianità DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,IndFunzione DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,SuperMinimo DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,RimborsiSpese DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,AlInps DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,AlInail DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,AlInpsDip DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,AlInailDip DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,CostoOrario decimal (18,3)  NULL"
        Ssql += vbCrLf & " ,InpsOrario decimal (18,3)  NULL"
        Ssql += vbCrLf & " ,InailOrario decimal (18,3)  NULL"
        Ssql += vbCrLf & " ,TotaleCostoOrario decimal (18,3)  NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' Every hour column is NOT NULL with default 0 and Giornoferie defaults to 0, so a row
        ' inserted with only Data has zero hours and Giornoferie false.
        Ssql = "CREATE TABLE  DipGiornilavoro("
        Ssql += vbCrLf & " IdAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,Data smalldatetime NULL"
        Ssql += vbCrLf & " ,OreMattina DECIMAL (18,2)  NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,OrePom DECIMAL (18,2)  NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,OreExtra DECIMAL (18,2)  NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,OreAssenzaMal DECIMAL (18,2)  NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,Giornoferie bit NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        Ssql = "CREATE TABLE  DipOrariLavoro("
        Ssql += vbCrLf & " IdAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,Descrizione nvarchar (50)  NULL"
        Ssql += vbCrLf & " ,OreSettimana decimal (5,2)  NULL"
        Ssql += vbCrLf & " ,SettimaneLavoro decimal (5,2)  NULL"
        Ssql += vbCrLf & " ,GiorniFerie int NULL"
        Ssql += vbCrLf & " ,GiorniPermessi int NULL"
        Ssql += vbCrLf & " ,RiduzioneOrario DECIMAL (18,2)  NULL"
        Ssql += vbCrLf & " ,OreGiorno decimal (5,2)  NULL"
        ' Eight NOT NULL decimal(5,2) columns with defaults 50, 50, 35, 75, 55, 50, 30 and 40 in
        ' this order, each applied only when an insert omits the column.
        Ssql += vbCrLf & " ,LavOrdPercFestNotturno decimal (5,2)  NOT NULL  DEFAULT (50)"
        Ssql += vbCrLf & " ,LavOrdPercNotturno decimal (5,2)  NOT NULL  DEFAULT (50)"
        Ssql += vbCrLf & " ,LavOrdPercFestivi decimal (5,2)  NOT NULL  DEFAULT (35)"
        Ssql += vbCrLf & " ,LavStrPercFestNotturno decimal (5,2)  NOT NULL  DEFAULT (75)"
        Ssql += vbCrLf & " ,LavStrPercFestivi decimal (5,2)  NOT NULL  DEFAULT (55)"
        Ssql += vbCrLf & " ,LavStrPercNotturno decimal (5,2)  NOT NULL  DEFAULT (50)"
        Ssql += vbCrLf & " ,LavStrPercSino8 decimal (5,2)  NOT NULL  DEFAULT (30)"
        Ssql += vbCrLf & " ,LavStrPercOltre8 decimal (5,2)  NOT NULL  DEFAULT (40)"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        Ssql = "CREATE TABLE  DipTipo("
        Ssql += vbCrLf & " IdAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,Descrizione nvarchar (50)  NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' directorybackup, directoryhq and directorysede are built with identical column lists, so
        ' a change meant for all three has to be made in each block.
        Ssql = "CREATE TABLE  directorybackup("
        Ssql += vbCrLf & " NumeroSede int NULL"
        Ssql += vbCrLf & " ,NomeFile nvarchar (200)  NULL"
        Ssql += vbCrLf & " ,DirectoryFile nvarchar (200)  NULL"
        Ssql += vbCrLf & " ,IdAutoNumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,ComodoAutoNumberSede int NULL"
        Ssql += vbCrLf & " ,idSedeLocale int NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        Ssql = "CREATE TABLE  directoryhq("
        Ssql += vbCrLf & " NumeroSede int NULL"
        Ssql += vbCrLf & " ,NomeFile nvarchar (200)  NULL"
        Ssql += vbCrLf & " ,DirectoryFile nvarchar (200)  NULL"
        Ssql += vbCrLf & " ,IdAutoNumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,ComodoAutoNumberSede int NULL"
        Ssql += vbCrLf & " ,idSedeLocale int NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        Ssql = "CREATE TABLE  directorysede("
        Ssql += vbCrLf & " NumeroSede int NULL"
        Ssql += vbCrLf & " ,NomeFile nvarchar (200)  NULL"
        Ssql += vbCrLf & " ,DirectoryFile nvarchar (200)  NULL"
        Ssql += vbCrLf & " ,IdAutoNumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,ComodoAutoNumberSede int NULL"
        Ssql += vbCrLf & " ,idSedeLocale int NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' Five text columns of 255 characters, one per language name, beside a nullable Id and the
        ' generated IdAutoNumber; budgetitem has the same width of 40 as BudgetItem in
        ' contiTitoli.
        Ssql = "CREATE TABLE  dizionario("
        Ssql += vbCrLf & " Id int NULL"
        Ssql += vbCrLf & " ,Italiano nvarchar (255)  NULL"
        Ssql += vbCrLf & " ,Inglese nvarchar (255)  NULL"
        Ssql += vbCrLf & " ,Francese nvarchar (255)  NULL"
        Ssql += vbCrLf & " ,Spagnolo nvarchar (255)  NULL"
        Ssql += vbCrLf & " ,Portoghese nvarchar (255)  NULL"
        Ssql += vbCrLf & " ,ComodoAutoNumberSede int NULL"
        Ssql += vbCrLf & " ,idSedeLocale int NULL"
        Ssql += vbCrLf & " ,NomeTabella nvarchar (255)  NULL"
        Ssql += vbCrLf & " ,IdAutoNumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,budgetitem nvarchar (40)  NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)

        ' Here the generated column is IdPeriodo, and Dodicesimi is float, so its values are read
        ' back as approximate doubles.
        Ssql = "CREATE TABLE  Dodicesimi("
        Ssql += vbCrLf & " IdPeriodo int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,Descrizione nvarchar (255)  NULL"
        Ssql += vbCrLf & " ,Dodicesimi float   NULL"
        Ssql += vbCrLf & " ,ComodoAutoNumberSede int NULL"
        Ssql += vbCrLf & " ,idsedelocale int NULL"
        Ssql += vbCrLf & " )"
        cn_Synchro.Execute(Ssql)



        ' Stops the success path from falling into errgest; reaching Resume Next there with no
        ' active error would itself raise an error.
        Exit Sub
' MsgBox blocks until dismissed, so a run against a database where many of these tables already
' exist shows one dialog per failing statement.
errgest:        MsgBox(Err.Description)
        ' Ssql still holds the complete statement that failed, since the error comes from Execute
        ' after the text is built, so SalvaInTxtComando receives exactly that SQL.
        SalvaInTxtComando(Ssql)
        ' Resume Next continues with the line after the one that raised the error, normally the
        ' next block's Ssql assignment, so the remaining tables are still attempted and the
        ' handler stays active for them.
        Resume Next
    End Sub

End Module
