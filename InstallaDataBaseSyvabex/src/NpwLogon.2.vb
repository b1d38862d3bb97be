' Brings a SQL Server database up to the layout the program's due-date and Ri.Ba. features use, by
' running a fixed list of schema and seeding statements through ADODB on the connection cn.
' AggiornaScadenziari builds each statement in the shared sql string and executes it at once. Most
' tables follow a create-then-add pattern: the whole table is created for new databases, then its
' columns are added one by one for databases holding an older layout. Statements that fail because
' a table, column or constraint already exists are skipped, so running it again mostly leaves the
' schema as it is, apart from the ClientiCrediti rebuild, which repeats on each call.
Imports ADODB

Partial Friend Class NpwLogon
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Run order matters: ClientiCrediti gets its new columns first so the rebuild below can select
    ''' them. The rebuild then replaces the table, and the later ADD statements fill in whatever is
    ''' still missing.
    ''' </summary>
    Private Sub AggiornaScadenziari()
        '******************************************************************************************************************
        '*** questa procedura gestisce nuove tabelle più la modifica di alcune tabelle esistenti  
        '******************************************************************************************************************
        On Error Resume Next

        ' Counter table of id/description/value rows. On an existing database this CREATE fails
        ' and is skipped, so its rows are left untouched.
        sql = "CREATE TABLE TabellaRiba"
        sql = sql & " ("
        sql = sql & " Id int NULL,"
        sql = sql & " Descrizione nvarchar(50) NULL,"
        sql = sql & " Valore money NULL"
        sql = sql & " )"
        cn.Execute(sql)

        ' Seeds row 1 only when it is missing: EOF after the filtered select means no row has id
        ' 1, so AddNew and Update insert it with Valore 0. Example: on a new table all four blocks
        ' insert a row, while on a second run each select finds its row and a counter already at
        ' 57 stays 57.
        sql = "select * from TabellaRiba where id = 1"
        With rrcd1
            ' A keyset cursor with pessimistic locking gives an updatable recordset, which AddNew
            ' and Update need. rrcd1 is closed at the end of each block so it can be reopened with
            ' the next query.
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF Then
                .AddNew()
                !id.Value = 1
                !Descrizione.Value = "Ultimo Numero Ri.Ba."
                !valore.Value = 0
                .Update()
            End If
            .Close()
        End With

        ' Same insert-if-missing step for id 2. Ids 1 to 4 are checked independently, so a
        ' database that already has some of them gets only the missing ones.
        sql = "select * from TabellaRiba where id = 2"
        With rrcd1
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF Then
                .AddNew()
                !id.Value = 2
                !Descrizione.Value = "Ultimo Numero Pagamento"
                !valore.Value = 0
                .Update()
            End If
            .Close()
        End With

        sql = "select * from TabellaRiba where id = 3"
        With rrcd1
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF Then
                .AddNew()
                !id.Value = 3
                !Descrizione.Value = "Ultimo Numero Distinta RiBa"
                !valore.Value = 0
                .Update()
            End If
            .Close()
        End With

        sql = "select * from TabellaRiba where id = 4"
        With rrcd1
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF Then
                .AddNew()
                !id.Value = 4
                !Descrizione.Value = "Ultimo Numero Distinta Pagamenti"
                !valore.Value = 0
                .Update()
            End If
            .Close()
        End With


        ' Full definition for databases that lack the table. When the table exists this CREATE
        ' fails and the ALTER statements below add whichever of the same columns are missing.
        sql = "CREATE TABLE [ClientiAnticipoFatture] (" & vbCrLf
        sql = sql & " [ID] int NOT NULL identity (1,1), " & vbCrLf
        sql = sql & " [IdScadenziario] int NULL, " & vbCrLf
        sql = sql & " [IdFornitore] int NULL, " & vbCrLf
        sql = sql & " [NumeroFattura] nvarchar (50) NULL, " & vbCrLf
        sql = sql & " [DataFattura] smalldatetime NULL, " & vbCrLf
        sql = sql & " [NRrate] real NULL, " & vbCrLf
        sql = sql & " [RataNr] smallint NULL, " & vbCrLf
        sql = sql & " [DataEmissione] smalldatetime NULL, " & vbCrLf
        sql = sql & " [DataPresentazione] smalldatetime NULL, " & vbCrLf
        sql = sql & " [DataScadenza] smalldatetime NULL, " & vbCrLf
        sql = sql & " [ImportoPagamento] money NULL, " & vbCrLf
        sql = sql & " [IDBanca] int NULL, " & vbCrLf
        sql = sql & " [Abi] nvarchar (5) NULL, " & vbCrLf
        sql = sql & " [Cab] nvarchar (5) NULL, " & vbCrLf
        sql = sql & " [idTransazione] int NULL, " & vbCrLf
        sql = sql & " [Pagato] bit NOT NULL default 0, " & vbCrLf
        sql = sql & " [Presentata] bit NOT NULL default 0, " & vbCrLf
        sql = sql & " [Note] nvarchar(255) NULL, " & vbCrLf
        sql = sql & " [NumeroRiba] int NULL, " & vbCrLf
        sql = sql & " [Emetti] bit NOT NULL default 0 " & vbCrLf
        sql = sql & ")"
        cn.Execute(sql)

        ' Each column is added in its own statement so that an existing column fails alone. A
        ' single ALTER listing several columns would fail as a whole and add none of them.
        sql = "alter TABLE [ClientiAnticipoFatture] add " & vbCrLf
        sql = sql & " [IdScadenziario] int NULL" & vbCrLf
        cn.Execute(sql)

        sql = "alter TABLE [ClientiAnticipoFatture] add " & vbCrLf
        sql = sql & " [IdFornitore] int NULL" & vbCrLf
        cn.Execute(sql)

        sql = "alter TABLE [ClientiAnticipoFatture] add " & vbCrLf
        sql = sql & " [NumeroFattura] nvarchar (50) NULL" & vbCrLf
        cn.Execute(sql)


        sql = "alter TABLE [ClientiAnticipoFatture] add " & vbCrLf
        sql = sql & " [DataFattura] smalldatetime NULL" & vbCrLf
        cn.Execute(sql)


        sql = "alter TABLE [ClientiAnticipoFatture] add " & vbCrLf
        sql = sql & " [NRrate] real NULL" & vbCrLf
        cn.Execute(sql)


        sql = "alter TABLE [ClientiAnticipoFatture] add " & vbCrLf
        sql = sql & " [RataNr] smallint NULL" & vbCrLf
        cn.Execute(sql)


        sql = "alter TABLE [ClientiAnticipoFatture] add " & vbCrLf
        sql = sql & " [DataEmissione] smalldatetime NULL" & vbCrLf
        cn.Execute(sql)


        sql = "alter TABLE [ClientiAnticipoFatture] add " & vbCrLf
        sql = sql & " [DataPresentazione] smalldatetime NULL" & vbCrLf
        cn.Execute(sql)


        sql = "alter TABLE [ClientiAnticipoFatture] add " & vbCrLf
        sql = sql & " [DataScadenza] smalldatetime NULL" & vbCrLf
        cn.Execute(sql)


        sql = "alter TABLE [ClientiAnticipoFatture] add " & vbCrLf
        sql = sql & " [ImportoPagamento] money NULL" & vbCrLf
        cn.Execute(sql)


        sql = "alter TABLE [ClientiAnticipoFatture] add " & vbCrLf
        sql = sql & " [IDBanca] int NULL" & vbCrLf
        cn.Execute(sql)


        sql = "alter TABLE [ClientiAnticipoFatture] add " & vbCrLf
        sql = sql & " [Abi] nvarchar (5) NULL" & vbCrLf
        cn.Execute(sql)


        sql = "alter TABLE [ClientiAnticipoFatture] add " & vbCrLf
        sql = sql & " [Cab] nvarchar (5) NULL" & vbCrLf
        cn.Execute(sql)


        sql = "alter TABLE [ClientiAnticipoFatture] add " & vbCrLf
        sql = sql & " [idTransazione] int NULL" & vbCrLf
        cn.Execute(sql)


        ' Adding a NOT NULL bit column to a table that already has rows works only because of the
        ' default: SQL Server fills the existing rows with 0.
        sql = "alter TABLE [ClientiAnticipoFatture] add" & vbCrLf
        sql = sql & " [Pagato] bit NOT NULL default 0" & vbCrLf
        cn.Execute(sql)


        sql = "alter TABLE [ClientiAnticipoFatture] add" & vbCrLf
        sql = sql & " [Presentata] bit NOT NULL default 0" & vbCrLf
        cn.Execute(sql)


        sql = "alter TABLE [ClientiAnticipoFatture] add" & vbCrLf
        sql = sql & " [Note] nvarchar(255) NULL" & vbCrLf
        cn.Execute(sql)


        sql = "alter TABLE [ClientiAnticipoFatture] add" & vbCrLf
        sql = sql & " [NumeroRiba] int NULL" & vbCrLf
        cn.Execute(sql)


        sql = "alter TABLE [ClientiAnticipoFatture] add" & vbCrLf
        sql = sql & " [Emetti] bit NOT NULL default 0" & vbCrLf
        cn.Execute(sql)

        ' Riba and Presentata, when present, get a default of 0 here and keep their values; when
        ' missing they are added below.
        sql = "ALTER TABLE ClientiCrediti ADD DEFAULT 0 FOR"
        sql = sql & "      Riba "
        cn.Execute(sql)


        sql = "ALTER TABLE ClientiCrediti ADD DEFAULT 0 FOR"
        sql = sql & "      Presentata "
        cn.Execute(sql)


        ' Adds Riba where ClientiCrediti lacks it, and existing rows get 0. If the column is
        ' already there this fails, and the default added just above applies instead.
        sql = "ALTER TABLE ClientiCrediti ADD"
        sql = sql & "      Riba bit not NULL default 0"
        cn.Execute(sql)


        sql = "ALTER TABLE ClientiCrediti ADD"
        sql = sql & "      Presentata bit not NULL default 0"
        cn.Execute(sql)

        ' Bloccata is added as nullable here. The rebuild below copies it through ISNULL, so
        ' afterwards it is NOT NULL, with 0 wherever it was null.
        sql = "ALTER TABLE ClientiCrediti ADD"
        sql = sql & "      Bloccata bit  NULL "
        cn.Execute(sql)

        sql = "ALTER TABLE ClientiCrediti ADD"
        sql = sql & "      idProgettoRendiconto int NULL"
        cn.Execute(sql)

        sql = "ALTER TABLE ClientiCrediti ADD"
        sql = sql & "      idProgetto int NULL"
        cn.Execute(sql)


        ' FornitoriDebiti gets the same two project-link columns that were just added to
        ' ClientiCrediti.
        sql = "ALTER TABLE FornitoriDebiti ADD"
        sql = sql & "      idProgetto int NULL"
        cn.Execute(sql)

        sql = "ALTER TABLE FornitoriDebiti ADD"
        sql = sql & "      idProgettoRendiconto int NULL"
        cn.Execute(sql)


        ' Starts a rebuild of ClientiCrediti: a table with the target layout is created, filled
        ' from the old table, then the old table is dropped and the new one renamed into its
        ' place. Riba, Presentata and Bloccata end up NOT NULL with default 0. Any old column not
        ' listed here is not carried over.
        sql = "CREATE TABLE Tmp_ClientiCrediti"
        sql = sql & " ("
        sql = sql & " IdDebito int NOT NULL IDENTITY (1, 1),"
        sql = sql & " IDFornitore int NULL,"
        sql = sql & " DataEmissione smalldatetime NULL,"
        sql = sql & " ImportoDebito money NULL,"
        sql = sql & " Descrizione nvarchar(50) NULL,"
        sql = sql & " IdPagamento int NULL,"
        sql = sql & " IDBanca int NULL,"
        sql = sql & " idProgettoRendiconto int NULL,"
        sql = sql & " idTransazione int NULL,"
        sql = sql & " idsede int NULL,"
        sql = sql & " DataRegistrazione smalldatetime NULL,"
        sql = sql & " numerofattura nvarchar(50) NULL,"
        sql = sql & " riba bit not null default 0,"
        sql = sql & " Presentata bit not null default 0,"
        sql = sql & " Bloccata  Bit not null default 0 "
        sql = sql & " )"
        cn.Execute(sql)


        sql = "ALTER TABLE Tmp_ClientiCrediti ADD CONSTRAINT"
        sql = sql & " DF_ClientiCrediti_riba DEFAULT 0 FOR riba"
        cn.Execute(sql)


        sql = "ALTER TABLE Tmp_ClientiCrediti ADD CONSTRAINT"
        sql = sql & " DF_ClientiCrediti_Bloccata DEFAULT 0 FOR Bloccata"
        cn.Execute(sql)


        ' IDENTITY_INSERT lets the copy write the old IdDebito values into the identity column
        ' instead of new numbers, so rows keep their ids. It is switched off afterwards because
        ' only one table per session can have it on.
        sql = "SET IDENTITY_INSERT Tmp_ClientiCrediti ON"
        cn.Execute(sql)


        ' The copy runs only when the old table has rows. Wrapping the INSERT in EXEC defers its
        ' compilation to run time. ISNULL turns nulls into 0 because the three flag columns of the
        ' new table reject null. TABLOCKX with HOLDLOCK keeps an exclusive lock on the old table
        ' while it is read.
        sql = "IF EXISTS(SELECT * FROM ClientiCrediti)"
        sql = sql & "  EXEC('INSERT INTO Tmp_ClientiCrediti (IdDebito, IDFornitore, DataEmissione, ImportoDebito, Descrizione, IdPagamento, IDBanca, idProgettoRendiconto, idTransazione, idsede, DataRegistrazione, numerofattura, riba,Presentata, Bloccata)"
        sql = sql & "  SELECT IdDebito, IDFornitore, DataEmissione, ImportoDebito, Descrizione, IdPagamento, IDBanca, idProgettoRendiconto, idTransazione, idsede, DataRegistrazione, numerofattura, ISNULL(riba, 0), ISNULL(Presentata, 0), ISNULL(Bloccata, 0) FROM ClientiCrediti (HOLDLOCK TABLOCKX)')"
        cn.Execute(sql)

        sql = "SET IDENTITY_INSERT Tmp_ClientiCrediti OFF"
        cn.Execute(sql)

        ' Dropping first frees the name, so the rename can give it to the new table. sp_rename
        ' with 'OBJECT' renames the table itself.
        sql = "DROP TABLE ClientiCrediti"
        cn.Execute(sql)

        sql = "EXECUTE sp_rename N'Tmp_ClientiCrediti', N'ClientiCrediti', 'OBJECT'"
        cn.Execute(sql)

        ' ClientiIncassi gets the three flag columns, and its existing rows get 0 in each.
        sql = "ALTER TABLE ClientiIncassi ADD"
        sql = sql & "      Riba bit not NULL default 0"
        cn.Execute(sql)


        sql = "ALTER TABLE ClientiIncassi ADD"
        sql = sql & "      Presentata bit not NULL default 0"
        cn.Execute(sql)

        sql = "ALTER TABLE ClientiIncassi ADD"
        sql = sql & "      Bloccata bit not NULL default 0"
        cn.Execute(sql)

        ' Table of issued Ri.Ba. records. The named defaults below fill TipoRecord, Causale and
        ' Segno when an insert leaves them out.
        sql = "CREATE TABLE ClientiRibaEmesse"
        sql = sql & " ("
        sql = sql & " IdAutonumber int NOT NULL IDENTITY (1, 1),"
        sql = sql & " IdRiba int NOT NULL default 0,"
        sql = sql & " IdContatto int NULL,"
        sql = sql & " Blank char(1) NULL,"
        sql = sql & " TipoRecord char(2) NULL,"
        sql = sql & " IdprogrDistinta int NULL,"
        sql = sql & " DataPagamento smalldatetime NULL,"
        sql = sql & " Causale char(5) NULL,"
        sql = sql & " Importo money NULL,"
        sql = sql & " Segno char(1) NULL,"
        sql = sql & " Abi char(5) NULL,"
        sql = sql & " Cab char(5) NULL,"
        sql = sql & " CCorrente char(12) NULL"
        sql = sql & " )"
        cn.Execute(sql)

        sql = "ALTER TABLE ClientiRibaEmesse ADD CONSTRAINT"
        sql = sql & " DF_ClientiRibaEmesse_IdRiba DEFAULT 0 FOR IdRiba"
        cn.Execute(sql)


        ' TipoRecord is char(2), so the numeric default 14 is stored as the text '14'. Causale, a
        ' char(5), gets '30000' the same way.
        sql = "ALTER TABLE ClientiRibaEmesse ADD CONSTRAINT"
        sql = sql & " DF_ClientiRibaEmesse_TipoRecord DEFAULT (14) FOR TipoRecord"
        cn.Execute(sql)


        sql = "ALTER TABLE ClientiRibaEmesse ADD CONSTRAINT"
        sql = sql & " DF_ClientiRibaEmesse_Causale DEFAULT (30000) FOR Causale"
        cn.Execute(sql)


        sql = "ALTER TABLE ClientiRibaEmesse ADD CONSTRAINT"
        sql = sql & " DF_ClientiRibaEmesse_Segno DEFAULT ('-') FOR Segno"
        cn.Execute(sql)

        ' No ALTER steps follow this CREATE, so an existing ClientiRiba keeps its current columns.
        sql = "CREATE TABLE ClientiRiba"
        sql = sql & " ("
        sql = sql & " ID int NOT NULL IDENTITY (1, 1),"
        sql = sql & " IdScadenziario int NULL,"
        sql = sql & " IdFornitore int NULL,"
        sql = sql & " NumeroFattura nvarchar(50) NULL,"
        sql = sql & " DataFattura smalldatetime NULL,"
        sql = sql & " NRrate real NULL,"
        sql = sql & " RataNr smallint NULL,"
        sql = sql & " DataEmissione smalldatetime NULL,"
        sql = sql & " DataPresentazione smalldatetime NULL,"
        sql = sql & " DataScadenza smalldatetime NULL,"
        sql = sql & " ImportoPagamento money NULL,"
        sql = sql & " IDBanca int NULL,"
        sql = sql & " Abi nvarchar(5) NULL,"
        sql = sql & " Cab nvarchar(5) NULL,"
        sql = sql & " idTransazione int NULL,"
        sql = sql & " Pagato bit not null default 0,"
        sql = sql & " Presentata bit not null default 0,"
        sql = sql & " Note ntext NULL,"
        sql = sql & " NumeroRiba int NULL,"
        sql = sql & " Emetti bit not NULL default 0"
        sql = sql & " )  "
        cn.Execute(sql)

        ' The primary key is added in a separate step after the CREATE. On a rerun both statements
        ' fail and the existing table and key are left as they are.
        sql = "CREATE TABLE RibaDistinte"
        sql = sql & " ("
        sql = sql & " IdAutonumber int NOT NULL IDENTITY (1, 1),"
        sql = sql & " NumeroDistinta int NULL,"
        sql = sql & " dataDistinta smalldatetime NULL,"
        sql = sql & " MioABI char(5) NULL,"
        sql = sql & " MioCAB char(5) NULL,"
        sql = sql & " MioCCORRENTE nvarchar(12) NULL,"
        sql = sql & " Miocin char(1) NULL,"
        sql = sql & " CodiceSia nvarchar(5) NULL,"
        sql = sql & " NumeroRiba int NULL,"
        sql = sql & " IdFornitore int NULL,"
        sql = sql & " NumeroFattura nvarchar(50) NULL,"
        sql = sql & " DataFattura smalldatetime NULL,"
        sql = sql & " DataScadenza smalldatetime NULL,"
        sql = sql & " ImportoRiba money NULL,"
        sql = sql & " ABI char(5) NULL,"
        sql = sql & " CAB char(5) NULL,"
        sql = sql & " CCORRENTE nvarchar(12) NULL,"
        sql = sql & " Cin char(1) NULL,"
        sql = sql & " Banca nvarchar(100) NULL,"
        sql = sql & " NFatture nvarchar(500) NULL,"
        sql = sql & " idBancaSbf int NULL,"
        sql = sql & " NumeroTransazione int NULL"
        sql = sql & " )"
        cn.Execute(sql)

        ' Rows inserted without NumeroTransazione get 0 instead of null.
        sql = "ALTER TABLE RibaDistinte ADD CONSTRAINT"
        sql = sql & " DF_RibaDistinte_NumeroTransazione DEFAULT (0) FOR NumeroTransazione"
        cn.Execute(sql)

        sql = "ALTER TABLE RibaDistinte ADD CONSTRAINT"
        sql = sql & " PK_RibaDistinte PRIMARY KEY CLUSTERED"
        sql = sql & " ("
        sql = sql & " IdAutonumber"
        sql = sql & " )"
        cn.Execute(sql)


        ' NRrate, RataNr, Spese, Interessi, ImportoPagamento, Pagato and Presentata are NOT NULL
        ' with no inline default. Inserts must supply them unless the named defaults below are in
        ' place.
        sql = "CREATE TABLE RibaInsolute"
        sql = sql & " ("
        sql = sql & " IDautonumber int NOT NULL IDENTITY (1, 1),"
        sql = sql & " IdScadenziario int NULL,"
        sql = sql & " IdContatto int NULL,"
        sql = sql & " NumeroFattura nvarchar(50) NULL,"
        sql = sql & " DataFattura smalldatetime NULL,"
        sql = sql & " NRrate smallint NOT NULL,"
        sql = sql & " RataNr smallint NOT NULL,"
        sql = sql & " DataEmissione smalldatetime NULL,"
        sql = sql & " DataPresentazione smalldatetime NULL,"
        sql = sql & " DataScadenza smalldatetime NULL,"
        sql = sql & " Spese money NOT NULL,"
        sql = sql & " Interessi money NOT NULL,"
        sql = sql & " ImportoPagamento money NOT NULL,"
        sql = sql & " IDBanca int NULL,"
        sql = sql & " Abi nvarchar(5) NULL,"
        sql = sql & " Cab nvarchar(5) NULL,"
        sql = sql & " idTransazione int NOT NULL default 0,"
        sql = sql & " Pagato bit NOT NULL,"
        sql = sql & " Presentata bit NOT NULL,"
        sql = sql & " Note nvarchar(50) NULL,"
        sql = sql & " NumeroRiba int NOT NULL default 0"
        sql = sql & " )  "
        cn.Execute(sql)


        ' With this default and the RataNr one below, an insert that omits both stores NRrate 1
        ' and RataNr 1, that is, rata 1 of 1.
        sql = "ALTER TABLE RibaInsolute ADD CONSTRAINT"
        sql = sql & " DF_RibaInsolute_NRrate DEFAULT (1) FOR NRrate"
        cn.Execute(sql)


        sql = "ALTER TABLE RibaInsolute ADD CONSTRAINT"
        sql = sql & " DF_RibaInsolute_RataNr DEFAULT (1) FOR RataNr"
        cn.Execute(sql)


        sql = "ALTER TABLE RibaInsolute ADD CONSTRAINT"
        sql = sql & " DF_RibaInsolute_Spese DEFAULT (0) FOR Spese"
        cn.Execute(sql)


        sql = "ALTER TABLE RibaInsolute ADD CONSTRAINT"
        sql = sql & " DF_RibaInsolute_Interessi DEFAULT (0) FOR Interessi"
        cn.Execute(sql)


        sql = "ALTER TABLE RibaInsolute ADD CONSTRAINT"
        sql = sql & " DF_RibaInsolute_ImportoPagamento DEFAULT (0) FOR ImportoPagamento"
        cn.Execute(sql)


        sql = "ALTER TABLE RibaInsolute ADD CONSTRAINT"
        sql = sql & " DF_RibaInsolute_idTransazione DEFAULT (0) FOR idTransazione"
        cn.Execute(sql)


        sql = "ALTER TABLE RibaInsolute ADD CONSTRAINT"
        sql = sql & " DF_RibaInsolute_Pagato DEFAULT (0) FOR Pagato"
        cn.Execute(sql)


        sql = "ALTER TABLE RibaInsolute ADD CONSTRAINT"
        sql = sql & " DF_RibaInsolute_Presentata DEFAULT (0) FOR Presentata"
        cn.Execute(sql)


        sql = "ALTER TABLE RibaInsolute ADD CONSTRAINT"
        sql = sql & " DF_RibaInsolute_NumeroRiba DEFAULT (0) FOR NumeroRiba"
        cn.Execute(sql)

        ' Clustered primary key on the identity column, so rows are stored in IDautonumber order.
        sql = "ALTER TABLE RibaInsolute ADD CONSTRAINT"
        sql = sql & " PK_RibaInsolute PRIMARY KEY CLUSTERED"
        sql = sql & " ("
        sql = sql & " IDautonumber"
        sql = sql & " ) "
        cn.Execute(sql)

        ' Adds the invoice number to FornitoriDebiti, and to FornitoriPagamenti below, for
        ' databases that lack it.
        sql = "ALTER TABLE FornitoriDebiti ADD"
        sql = sql & " NumeroFattura nvarchar(50) NULL"
        cn.Execute(sql)

        sql = "ALTER TABLE FornitoriPagamenti ADD"
        sql = sql & "     numerofattura nvarchar(50) null"
        cn.Execute(sql)

        '*** per evitare errori se già esistevano i campi 

        sql = "ALTER TABLE ClientiCrediti ADD"
        sql = sql & "      Riba bit not NULL default 0"
        cn.Execute(sql)


        sql = "ALTER TABLE ClientiCrediti ADD"
        sql = sql & "      Presentata bit not NULL default 0"
        cn.Execute(sql)


        sql = "ALTER TABLE ClientiCrediti ADD"
        sql = sql & "      Bloccata bit not NULL default 0"
        cn.Execute(sql)


        sql = "ALTER TABLE ClientiIncassi ADD"
        sql = sql & "      Riba bit not NULL default 0"
        cn.Execute(sql)


        sql = "ALTER TABLE ClientiIncassi ADD"
        sql = sql & "      Presentata bit not NULL default 0"
        cn.Execute(sql)


        sql = "ALTER TABLE ClientiIncassi ADD"
        sql = sql & "      Bloccata bit not NULL default 0"
        cn.Execute(sql)


        ' The lower-case spelling names the same FornitoriDebiti table when the database collation
        ' is case-insensitive.
        sql = "ALTER TABLE Fornitoridebiti ADD"
        sql = sql & "      Riba bit not NULL default 0"
        cn.Execute(sql)


        sql = "ALTER TABLE Fornitoridebiti ADD"
        sql = sql & "      Presentata bit not NULL default 0"
        cn.Execute(sql)


        sql = "ALTER TABLE Fornitoridebiti ADD"
        sql = sql & "      Bloccata bit not NULL default 0"
        cn.Execute(sql)


        sql = "ALTER TABLE FornitoriPagamenti ADD"
        sql = sql & "     Bloccata bit not NULL default 0"
        cn.Execute(sql)

        ' Repeats the earlier numerofattura add. When the column is already present the statement
        ' fails and is skipped.
        sql = "ALTER TABLE FornitoriPagamenti ADD"
        sql = sql & "     numerofattura nvarchar(50) null"
        cn.Execute(sql)
        sql = "ALTER TABLE FornitoriPagamenti ADD"
        sql = sql & "     riba bit not null default 0"
        cn.Execute(sql)

        sql = "ALTER TABLE FornitoriPagamenti ADD"
        sql = sql & "     Presentata bit not null default 0"
        cn.Execute(sql)

        ' Every existing partitadoppia row gets idpagamento 1 from the default, and new rows that
        ' omit it also get 1. The column cannot hold null.
        sql = "ALTER TABLE partitadoppia ADD "
        sql = sql & " idpagamento int not null default 1"
        cn.Execute(sql)


    End Sub
End Class
