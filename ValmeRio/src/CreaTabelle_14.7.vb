' Builds and runs a batch of CREATE TABLE statements, one table at a time, against the database
' reached through cn_Synchro. Each statement is assembled in the string Ssql, one column per
' appended piece, and passed to cn_Synchro.Execute before the next table's text overwrites it. A
' single error handler shows the failure, hands the failed statement text to SalvaInTxtComando and
' resumes with the statement that follows, so one table that cannot be created does not stop the
' tables after it. The tables declare identity columns, defaults and nullability but no keys or
' foreign keys, so links implied by shared column names such as IdDebito, IdFornitore or IDBanca
' are kept only by the code that writes the rows.
Partial Module CreaTabelle_14

    ''' <summary>
    ''' Runs only DDL and never alters an existing table. On a database where some of these tables
    ''' already exist, each of those CREATE TABLE statements fails, shows a message and is skipped,
    ''' while the missing tables are still created. Calling it a second time therefore raises one
    ''' message per existing table and changes nothing in their structure.
    ''' </summary>
    Private Sub Blocco6()
        ' Every runtime error in the procedure jumps to errorHandler. Because the handler ends
        ' with Resume Next, control returns to the statement after the one that failed; when that
        ' statement is an Execute, this is the assignment that starts the next table's text, so
        ' each table is attempted independently.
        On Error GoTo errorHandler

        ' Nome and NomeUtente are char(50), which is fixed width: a three-character value is
        ' stored and read back padded with 47 spaces, so client code must trim before comparing,
        ' although SQL Server's own = comparison ignores trailing spaces. Id is IDENTITY(1,1): the
        ' first row gets 1, the next 2, and inserts must leave the column out unless
        ' IDENTITY_INSERT is switched on.
        Ssql = "CREATE TABLE  ElaborazioniBilanci("
        ' Each appended piece begins with vbCrLf, so the statement ends up one column per line.
        ' SQL Server treats the line breaks as plain whitespace, and the text handed to
        ' SalvaInTxtComando on failure stays readable column by column.
        Ssql += vbCrLf & " Id int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,Nome char (50)  NULL"
        Ssql += vbCrLf & " ,IdData datetime NULL"
        Ssql += vbCrLf & " ,NomeUtente char (50)  NULL"
        ' InCorso is a nullable bit, so it has three states, 1, 0 and NULL; a filter such as
        ' InCorso = 0 does not match rows where it was never set.
        Ssql += vbCrLf & " ,InCorso bit NULL"
        Ssql += vbCrLf & " )"

        ' Executed at once, before Ssql is reused, so if this call raises an error the handler
        ' still finds exactly this table's statement in Ssql.
        cn_Synchro.Execute(Ssql)


        ' Only idAutonumber, declared last, is filled by the server; every other id column is a
        ' plain nullable int that can hold numbers generated in other tables. An INSERT without a
        ' column list must give values for the first eleven columns in the declared order and skip
        ' the identity.
        Ssql = "CREATE TABLE  Elencocoordinamenti("
        Ssql += vbCrLf & " IdAreaGeo int NULL"
        Ssql += vbCrLf & " ,Descrizione nvarchar (255)  NULL"
        Ssql += vbCrLf & " ,IdSedePrincipale int NULL"
        Ssql += vbCrLf & " ,idsede int NULL"
        Ssql += vbCrLf & " ,idstatoCoordinamento int NULL"
        Ssql += vbCrLf & " ,Coordinamento nvarchar (255)  NULL"
        Ssql += vbCrLf & " ,idstatoSede int NULL"
        Ssql += vbCrLf & " ,Sede nvarchar (255)  NULL"
        Ssql += vbCrLf & " ,idstatoDipendenza int NULL"
        Ssql += vbCrLf & " ,idDipendenza int NULL"
        Ssql += vbCrLf & " ,Dipendenza nvarchar (255)  NULL"
        Ssql += vbCrLf & " ,idAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " )"

        cn_Synchro.Execute(Ssql)


        ' Tipo and Fatto are nullable bits, and Numero is smallint, so it accepts whole numbers
        ' from -32768 to 32767 only; a value of 40000 makes the insert fail.
        Ssql = "CREATE TABLE  ElencoFiles("
        Ssql += vbCrLf & " IdTabella int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,Descrizione nvarchar (50)  NULL"
        Ssql += vbCrLf & " ,Tipo bit NULL"
        Ssql += vbCrLf & " ,Fatto bit NULL"
        Ssql += vbCrLf & " ,Numero smallint NULL"
        Ssql += vbCrLf & " )"

        cn_Synchro.Execute(Ssql)


        ' Same columns as ElencoFiles plus Cosa. Rows copied from ElencoFiles into this table get
        ' Cosa as NULL unless it is supplied, and the two IdTabella identities count
        ' independently, each starting at 1.
        Ssql = "CREATE TABLE  ElencoFilesScadenze("
        Ssql += vbCrLf & " IdTabella int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,Descrizione nvarchar (50)  NULL"
        Ssql += vbCrLf & " ,Tipo bit NULL"
        Ssql += vbCrLf & " ,Fatto bit NULL"
        Ssql += vbCrLf & " ,Numero smallint NULL"
        Ssql += vbCrLf & " ,Cosa nvarchar (50)  NULL"
        Ssql += vbCrLf & " )"

        cn_Synchro.Execute(Ssql)


        ' Apart from the identity, every column is NOT NULL with no default, so each insert must
        ' supply id, idMacro and idconto; leaving any of them out makes the insert fail rather
        ' than store a zero.
        Ssql = "CREATE TABLE  ElencoFondi("
        Ssql += vbCrLf & " idAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,id int NOT NULL "
        Ssql += vbCrLf & " ,idMacro int NOT NULL "
        Ssql += vbCrLf & " ,idconto int NOT NULL "
        Ssql += vbCrLf & " )"

        cn_Synchro.Execute(Ssql)


        ' A single nullable text column and no identity, so the table holds no ordering of its own
        ' and rows come back in an undefined order unless a query sorts them. nvarchar(1798)
        ' accepts up to 1798 characters; longer values are rejected on insert under the default
        ' SQL Server settings.
        Ssql = "CREATE TABLE  ElencoIva("
        Ssql += vbCrLf & " testo nvarchar (1798)  NULL"
        Ssql += vbCrLf & " )"

        cn_Synchro.Execute(Ssql)


        ' Visibile is a nullable bit, so a row inserted without it is neither visible nor hidden
        ' by a test on 1 or 0. Modulo is capped at 25 characters and NomeForm at 100.
        Ssql = "CREATE TABLE  elencoreports("
        Ssql += vbCrLf & " IdAutoNumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,Modulo nvarchar (25)  NULL"
        Ssql += vbCrLf & " ,Tipo nvarchar (50)  NULL"
        Ssql += vbCrLf & " ,Nome nvarchar (255)  NULL"
        Ssql += vbCrLf & " ,Descrizione nvarchar (255)  NULL"
        Ssql += vbCrLf & " ,NomeForm nvarchar (100)  NULL"
        Ssql += vbCrLf & " ,Visibile bit NULL"
        Ssql += vbCrLf & " )"

        cn_Synchro.Execute(Ssql)


        ' IdSede is the identity here, so new rows are numbered by the server. ComodoAutoNumber,
        ' ComodoAutoNumberSede and idSedeLocale are plain nullable ints that can hold numbers
        ' copied from other rows or tables without clashing with that numbering.
        Ssql = "CREATE TABLE  elencosedi("
        Ssql += vbCrLf & " IdSede int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,Città nvarchar (50)  NULL"
        Ssql += vbCrLf & " ,Indirizzo nvarchar (60)  NULL"
        Ssql += vbCrLf & " ,StatoOProvincia nvarchar (20)  NULL"
        Ssql += vbCrLf & " ,CAP nvarchar (20)  NULL"
        Ssql += vbCrLf & " ,IdStato int NULL"
        Ssql += vbCrLf & " ,TelefonoUfficio nvarchar (30)  NULL"
        Ssql += vbCrLf & " ,NumeroFax nvarchar (30)  NULL"
        Ssql += vbCrLf & " ,IndirizzoPostaElettronica nvarchar (50)  NULL"
        Ssql += vbCrLf & " ,Note nvarchar (255)  NULL"
        Ssql += vbCrLf & " ,ComodoAutoNumber int NULL"
        Ssql += vbCrLf & " ,ComodoAutoNumberSede int NULL"
        Ssql += vbCrLf & " ,idSedeLocale int NULL"
        Ssql += vbCrLf & " ,idDataInvio datetime NULL"
        ' smalldatetime keeps minutes only: a time of 10:15:29 is stored as 10:15 and 10:15:30 as
        ' 10:16. idDataInvio, declared as datetime, keeps seconds and fractions, so comparing the
        ' two columns directly can differ by up to a minute.
        Ssql += vbCrLf & " ,DataDefPSlip smalldatetime NULL"
        Ssql += vbCrLf & " )"

        cn_Synchro.Execute(Ssql)


        ' Id is NOT NULL but not an identity, so callers must supply it, and nothing prevents the
        ' same Id from being inserted twice. Flag defaults to 0, so inserting only an Id gives an
        ' unflagged row.
        Ssql = "CREATE TABLE  ElencoSediBilanci("
        Ssql += vbCrLf & " Id int NOT NULL "
        Ssql += vbCrLf & " ,Flag bit NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " )"

        cn_Synchro.Execute(Ssql)


        ' Carries the address columns of elencosedi, but here IdSede is a plain nullable int and
        ' the identity moves to idDipendenze, so site numbers copied in from elencosedi keep their
        ' values. ComodoAutoNumber and DataDefPSlip are not present, so a copy from elencosedi
        ' must list its columns explicitly.
        Ssql = "CREATE TABLE  ElencoSediDipendenze("
        Ssql += vbCrLf & " IdSede int NULL"
        Ssql += vbCrLf & " ,Città nvarchar (50)  NULL"
        Ssql += vbCrLf & " ,Indirizzo nvarchar (60)  NULL"
        Ssql += vbCrLf & " ,StatoOProvincia nvarchar (20)  NULL"
        Ssql += vbCrLf & " ,CAP nvarchar (20)  NULL"
        Ssql += vbCrLf & " ,IdStato int NULL"
        Ssql += vbCrLf & " ,TelefonoUfficio nvarchar (30)  NULL"
        Ssql += vbCrLf & " ,NumeroFax nvarchar (30)  NULL"
        Ssql += vbCrLf & " ,IndirizzoPostaElettronica nvarchar (50)  NULL"
        Ssql += vbCrLf & " ,Note nvarchar (255)  NULL"
        Ssql += vbCrLf & " ,ComodoAutoNumberSede int NULL"
        Ssql += vbCrLf & " ,idSedeLocale int NULL"
        Ssql += vbCrLf & " ,idDataInvio datetime NULL"
        Ssql += vbCrLf & " ,idDipendenze int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,IdDipendenza int NULL"
        Ssql += vbCrLf & " )"

        cn_Synchro.Execute(Ssql)


        ' Identity plus one name column; NomeTabella is nullable and not unique, so the same name
        ' can appear in more than one row.
        Ssql = "CREATE TABLE  ElencoTabelle("
        Ssql += vbCrLf & " IDAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,NomeTabella nvarchar (255)  NULL"
        Ssql += vbCrLf & " )"

        cn_Synchro.Execute(Ssql)


        ' Same two columns as ElencoTabelle, created as a separate table, so its IDAutonumber
        ' count starts again at 1 and is unrelated to the other table's numbers.
        Ssql = "CREATE TABLE  ElencoTabelleInstallazione("
        Ssql += vbCrLf & " IDAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,NomeTabella nvarchar (255)  NULL"
        Ssql += vbCrLf & " )"

        cn_Synchro.Execute(Ssql)


        ' ID is NOT NULL without an identity, so each row takes its number from the caller.
        ' DataTransazione is smalldatetime, so any seconds in the source value are rounded to the
        ' nearest minute.
        Ssql = "CREATE TABLE  ErroriBilancio("
        Ssql += vbCrLf & " ID int NOT NULL "
        Ssql += vbCrLf & " ,NumeroTransazione int NULL"
        Ssql += vbCrLf & " ,DataTransazione smalldatetime NULL"
        Ssql += vbCrLf & " ,IDConto int NULL"
        Ssql += vbCrLf & " ,IDContatto int NULL"
        Ssql += vbCrLf & " ,IdValuta int NULL"
        Ssql += vbCrLf & " ,idprogettoRendiconto int NULL"
        Ssql += vbCrLf & " ,IdSede int NULL"
        Ssql += vbCrLf & " )"

        cn_Synchro.Execute(Ssql)


        ' Each row carries three amounts, Aperture, Incrementi and Decrementi, which are NOT NULL
        ' with a default of 0. An insert that omits them stores 0, so sums over these columns
        ' never meet NULL; an insert that passes an explicit NULL fails instead.
        Ssql = "CREATE TABLE  EstrazioneAllegatiBilancioPC("
        Ssql += vbCrLf & " IdAutoNumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,Ordine int NULL"
        Ssql += vbCrLf & " ,Idmacro int NULL"
        Ssql += vbCrLf & " ,IDgruppo int NULL"
        Ssql += vbCrLf & " ,anno int NULL"
        Ssql += vbCrLf & " ,Natura nvarchar (255)  NULL"
        Ssql += vbCrLf & " ,Dettagli nvarchar (255)  NULL"
        ' DECIMAL(18,2) keeps two decimals and up to sixteen integer digits; a value such as
        ' 10.005 is rounded to 10.01 on insert.
        Ssql += vbCrLf & " ,Aperture DECIMAL (18,2)  NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,Incrementi DECIMAL (18,2)  NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,Decrementi DECIMAL (18,2)  NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " )"

        cn_Synchro.Execute(Ssql)


        ' Same layout as EstrazioneAllegatiBilancioPC with one extra column, Idprogettorendiconto,
        ' so each amount row can also be tied to that id; the amount columns follow the same NOT
        ' NULL DEFAULT 0 rule.
        Ssql = "CREATE TABLE  EstrazioneAllegatiBilancioProgPC("
        Ssql += vbCrLf & " IdAutoNumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,Ordine int NULL"
        Ssql += vbCrLf & " ,Idmacro int NULL"
        Ssql += vbCrLf & " ,IDgruppo int NULL"
        Ssql += vbCrLf & " ,Idprogettorendiconto int NULL"
        Ssql += vbCrLf & " ,anno int NULL"
        Ssql += vbCrLf & " ,Natura nvarchar (255)  NULL"
        Ssql += vbCrLf & " ,Dettagli nvarchar (255)  NULL"
        Ssql += vbCrLf & " ,Aperture DECIMAL (18,2)  NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,Incrementi DECIMAL (18,2)  NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,Decrementi DECIMAL (18,2)  NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " )"

        cn_Synchro.Execute(Ssql)


        ' Each row describes one instalment of a debt: IdDebito and IdConto are plain nullable
        ' ints, while ID is the server-generated identity.
        Ssql = "CREATE TABLE  F24Debiti("
        Ssql += vbCrLf & " ID int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,IdDebito int NULL"
        Ssql += vbCrLf & " ,IdConto int NULL"
        ' NRrate is real, a single-precision float of about seven significant digits, while RataNr
        ' is a smallint; comparing them, for instance RataNr = NRrate with 3 and 3.0, works
        ' through conversion of the smallint to real.
        Ssql += vbCrLf & " ,NRrate real NULL"
        Ssql += vbCrLf & " ,RataNr smallint NULL"
        Ssql += vbCrLf & " ,IdData smalldatetime NULL"
        Ssql += vbCrLf & " ,DataPagamento smalldatetime NULL"
        ' ImportoPagamento is decimal(18,2), so amounts are exact to the cent, unlike AliquotaIva
        ' further down, which is float and can hold binary approximations such as 0.22 stored as a
        ' value slightly off from it.
        Ssql += vbCrLf & " ,ImportoPagamento Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,Note Nvarchar(Max) NULL" '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,IDPagamento int NULL"
        Ssql += vbCrLf & " ,IDBanca int NULL"
        Ssql += vbCrLf & " ,AliquotaIva float   NULL"
        Ssql += vbCrLf & " )"

        cn_Synchro.Execute(Ssql)


        ' A two-column lookup; IdGruppoF24 is an int identity, so its numbers can in principle
        ' grow beyond the smallint range used for the same column in F24Riclassifica.
        Ssql = "CREATE TABLE  F24Gruppi("
        Ssql += vbCrLf & " IdGruppoF24 int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,Descrizione nvarchar (50)  NULL"
        Ssql += vbCrLf & " )"

        cn_Synchro.Execute(Ssql)


        ' Holds 83 columns: a date, a total, 26 repeated triples of a smallint code plus two
        ' decimal(18,2) amounts, and the payment state at the end. Adding one more code slot means
        ' adding three columns in the same code, amount, Cr-amount pattern.
        Ssql = "CREATE TABLE  F24Pagamenti("
        Ssql += vbCrLf & " IdData smalldatetime NULL"
        Ssql += vbCrLf & " ,ImportoPagamento Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        ' Coderario1 to Coderario9 each pair a smallint code with ErImpo and CrErImpo amounts; the
        ' same triple layout is then reused with other prefixes for the later groups.
        Ssql += vbCrLf & " ,Coderario1 smallint NULL"
        Ssql += vbCrLf & " ,ErImpo1 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,CrErImpo1 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,Coderario2 smallint NULL"
        Ssql += vbCrLf & " ,ErImpo2 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,CrErImpo2 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,Coderario3 smallint NULL"
        Ssql += vbCrLf & " ,ErImpo3 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,CrErImpo3 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,Coderario4 smallint NULL"
        Ssql += vbCrLf & " ,ErImpo4 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,CrErImpo4 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,Coderario5 smallint NULL"
        Ssql += vbCrLf & " ,ErImpo5 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,CrErImpo5 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,Coderario6 smallint NULL"
        Ssql += vbCrLf & " ,ErImpo6 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,CrErImpo6 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,Coderario7 smallint NULL"
        Ssql += vbCrLf & " ,ErImpo7 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,CrErImpo7 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,Coderario8 smallint NULL"
        Ssql += vbCrLf & " ,ErImpo8 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,CrErImpo8 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,Coderario9 smallint NULL"
        Ssql += vbCrLf & " ,ErImpo9 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,CrErImpo9 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        ' Four slots, CodInps1 to CodInps4, each with InpsImpo and CrInpsImpo amounts.
        Ssql += vbCrLf & " ,CodInps1 smallint NULL"
        Ssql += vbCrLf & " ,InpsImpo1 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,CrInpsImpo1 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,CodInps2 smallint NULL"
        Ssql += vbCrLf & " ,InpsImpo2 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,CrInpsImpo2 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,CodInps3 smallint NULL"
        Ssql += vbCrLf & " ,InpsImpo3 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,CrInpsImpo3 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,CodInps4 smallint NULL"
        Ssql += vbCrLf & " ,InpsImpo4 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,CrInpsImpo4 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        ' Seven slots, Reg1 to Reg7, each with RegImpo and CrRegImpo amounts.
        Ssql += vbCrLf & " ,Reg1 smallint NULL"
        Ssql += vbCrLf & " ,RegImpo1 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,CrRegImpo1 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,Reg2 smallint NULL"
        Ssql += vbCrLf & " ,RegImpo2 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,CrRegImpo2 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,Reg3 smallint NULL"
        Ssql += vbCrLf & " ,RegImpo3 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,CrRegImpo3 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,Reg4 smallint NULL"
        Ssql += vbCrLf & " ,RegImpo4 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,CrRegImpo4 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,Reg5 smallint NULL"
        Ssql += vbCrLf & " ,RegImpo5 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,CrRegImpo5 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,Reg6 smallint NULL"
        Ssql += vbCrLf & " ,RegImpo6 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,CrRegImpo6 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,Reg7 smallint NULL"
        Ssql += vbCrLf & " ,RegImpo7 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,CrRegImpo7 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        ' Three slots, Inail1 to Inail3, then three more, Altri1 to Altri3, each with its pair of
        ' amounts.
        Ssql += vbCrLf & " ,Inail1 smallint NULL"
        Ssql += vbCrLf & " ,InailImpo1 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,CrInailImpo1 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,Inail2 smallint NULL"
        Ssql += vbCrLf & " ,InailImpo2 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,CrInailImpo2 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,Inail3 smallint NULL"
        Ssql += vbCrLf & " ,InailImpo3 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,CrInailImpo3 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,Altri1 smallint NULL"
        Ssql += vbCrLf & " ,AltriImpo1 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,CrAltriImpo1 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,Altri2 smallint NULL"
        Ssql += vbCrLf & " ,AltriImpo2 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,CrAltriImpo2 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,Altri3 smallint NULL"
        Ssql += vbCrLf & " ,AltriImpo3 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " ,CrAltriImpo3 Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        ' DataPagamento, Pagato and importopagato are all nullable, so an unpaid row can leave
        ' every one of them NULL rather than 0.
        Ssql += vbCrLf & " ,DataPagamento smalldatetime NULL"
        Ssql += vbCrLf & " ,Pagato bit NULL"
        Ssql += vbCrLf & " ,importopagato Decimal (18,2) NULL " '2023-03-17 EmettiPagamenti
        Ssql += vbCrLf & " )"

        cn_Synchro.Execute(Ssql)


        ' IdGruppoF24 is smallint here, while F24Gruppi declares it as an int identity; a group
        ' number above 32767 generated there would not fit in this column and the insert would
        ' fail.
        Ssql = "CREATE TABLE  F24Riclassifica("
        Ssql += vbCrLf & " ID int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,IdConto int NULL"
        Ssql += vbCrLf & " ,IdGruppoF24 smallint NULL"
        Ssql += vbCrLf & " )"

        cn_Synchro.Execute(Ssql)


        ' IdFattura is decimal(18,0) and NOT NULL, so whole numbers of up to eighteen digits are
        ' accepted and a value with decimals is rounded, for example 12.5 becomes 13.
        Ssql = "CREATE TABLE  fatturaDescrizone("
        Ssql += vbCrLf & " idAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,IdFattura decimal (18,0)  NOT NULL "
        Ssql += vbCrLf & " ,descrizione nvarchar (4000)  NULL"
        Ssql += vbCrLf & " )"

        cn_Synchro.Execute(Ssql)


        ' Detail rows for the same IdFattura values used in FatturaIntestazione and FatturaPiede,
        ' here nullable; descrizione allows 4000 characters, the largest fixed length nvarchar
        ' accepts without MAX.
        Ssql = "CREATE TABLE  FatturaDettaglio("
        Ssql += vbCrLf & " idAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,IdFattura decimal (18,0)  NULL"
        Ssql += vbCrLf & " ,descrizione nvarchar (4000)  NULL"
        Ssql += vbCrLf & " ,Quantità Decimal (18,2) NULL " '13-10-2020
        Ssql += vbCrLf & " ,Prezzo Decimal (18,2) NULL " '13-10-2020
        Ssql += vbCrLf & " ,ImportoValuta Decimal (18,2) NULL " '13-10-2020
        Ssql += vbCrLf & " ,ImportoEuro Decimal (18,2) NULL " '13-10-2020
        ' AliquotaIva is decimal(18,0) and keeps no decimals, so a rate of 22.5 is stored as 23;
        ' the same column in F24Debiti is float and keeps the fraction.
        Ssql += vbCrLf & " ,AliquotaIva decimal (18,0)  NULL"
        Ssql += vbCrLf & " ,TraIva int NULL"
        ' QuotaDeduzione and TassoCambio are float, so results computed with them are approximate,
        ' while the amounts beside them are decimal(18,2) and exact to the cent.
        Ssql += vbCrLf & " ,QuotaDeduzione float   NULL"
        Ssql += vbCrLf & " ,TassoCambio float   NULL"
        Ssql += vbCrLf & " ,idConto int NULL"
        Ssql += vbCrLf & " ,idGruppo int NULL"
        ' idOrdineDettaglio is Decimal(18,2) though it holds an id, so a value of 7 is stored and
        ' read back as 7.00.
        Ssql += vbCrLf & " ,idOrdineDettaglio Decimal (18,2) NULL " '13-10-2020
        Ssql += vbCrLf & " ,TrattamentoIva nvarchar(5) NULL"
        Ssql += vbCrLf & " )"

        cn_Synchro.Execute(Ssql)


        ' Each row repeats the company address three times: a base set, a Spedizione set and an
        ' Amministrazione set, each with its own name, street, city, province, postal code and
        ' IdStato.
        Ssql = "CREATE TABLE  FatturaIntestazione("
        Ssql += vbCrLf & " idAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,IdFattura decimal (18,0)  NULL"
        Ssql += vbCrLf & " ,IdContatto int NULL"
        Ssql += vbCrLf & " ,NomeSocietà nvarchar (50)  NULL"
        Ssql += vbCrLf & " ,Indirizzo nvarchar (255)  NULL"
        Ssql += vbCrLf & " ,Città nvarchar (50)  NULL"
        Ssql += vbCrLf & " ,StatoOProvincia nvarchar (20)  NULL"
        Ssql += vbCrLf & " ,CAP nvarchar (20)  NULL"
        Ssql += vbCrLf & " ,IdStato int NULL"
        Ssql += vbCrLf & " ,NomeSocietàSpedizione nvarchar (50)  NULL"
        Ssql += vbCrLf & " ,IndirizzoSpedizione nvarchar (255)  NULL"
        Ssql += vbCrLf & " ,CittàSpedizione nvarchar (50)  NULL"
        Ssql += vbCrLf & " ,StatoOProvinciaSpedizione nvarchar (20)  NULL"
        Ssql += vbCrLf & " ,CAPSpedizione nvarchar (20)  NULL"
        Ssql += vbCrLf & " ,IdStatoSpedizione int NULL"
        Ssql += vbCrLf & " ,NomeSocietàAmministrazione nvarchar (50)  NULL"
        Ssql += vbCrLf & " ,IndirizzoAmministrazione nvarchar (255)  NULL"
        Ssql += vbCrLf & " ,CittàAmministrazione nvarchar (50)  NULL"
        Ssql += vbCrLf & " ,StatoOProvinciaAmministrazione nvarchar (20)  NULL"
        Ssql += vbCrLf & " ,CAPAmministrazione nvarchar (20)  NULL"
        Ssql += vbCrLf & " ,IdStatoAmministrazione int NULL"
        Ssql += vbCrLf & " ,Ref_Nr nvarchar (50)  NULL"
        Ssql += vbCrLf & " ,NumeroTransazione int NULL"
        Ssql += vbCrLf & " ,DataTransazione datetime NULL"
        Ssql += vbCrLf & " ,IDConto int NULL"
        Ssql += vbCrLf & " ,IdValuta int NULL"
        ' Importofattura is decimal(18,4), keeping four decimals, so 100.12345 is stored as
        ' 100.1235; the detail amounts are kept at two decimals, so sums of detail rows and this
        ' total can differ in the third and fourth decimal.
        Ssql += vbCrLf & " ,Importofattura decimal (18,4)  NULL"
        Ssql += vbCrLf & " ,IdSede int NULL"
        Ssql += vbCrLf & " ,idprogettorendiconto int NULL"
        Ssql += vbCrLf & " ,idgruppo int NULL"
        Ssql += vbCrLf & " ,SezIva int NULL"
        Ssql += vbCrLf & " ,TipoIva nvarchar (2)  NULL"
        Ssql += vbCrLf & " ,NumeroFattura int NULL"
        Ssql += vbCrLf & " ,DataFattura datetime NULL"
        Ssql += vbCrLf & " ,TraIva int NULL"
        Ssql += vbCrLf & " ,TassoCambio float   NULL"
        ' IDPagamento is float here but int in the tables that follow, so matching the two needs a
        ' conversion, and a value such as 3 compares equal to 3.0.
        Ssql += vbCrLf & " ,IDPagamento float   NULL"
        Ssql += vbCrLf & " ,IdSedeCompetenza int NULL"
        Ssql += vbCrLf & " ,IdOrdine Decimal (18,2) NULL " '13-10-2020
        ' IdTipoOrdine, Idlistino and the other NOT NULL DEFAULT (0) columns below take 0 when an
        ' insert leaves them out, so 0 stands for no value in these columns, whereas Idbolla,
        ' IdAttivita and IdBanca stay NULL.
        Ssql += vbCrLf & " ,IdTipoOrdine int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,Idlistino int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,Idbolla int NULL"
        Ssql += vbCrLf & " ,ScontoCliente Decimal (18,2) NOT NULL   DEFAULT (0)" '13-10-2020
        Ssql += vbCrLf & " ,PercRivalsaInps Decimal (18,2) NOT NULL   DEFAULT (0)" '13-10-2020
        Ssql += vbCrLf & " ,RivalsaInps Decimal (18,2) NOT NULL   DEFAULT (0)" '13-10-2020
        Ssql += vbCrLf & " ,RitenutaFiscale Decimal (18,2) NOT NULL   DEFAULT (0)" '13-10-2020
        Ssql += vbCrLf & " ,IdTrasportatore int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,DataConsegna smalldatetime NULL"
        Ssql += vbCrLf & " ,IdPorto int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,IdAgente int NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,IdAttivita int NULL"
        Ssql += vbCrLf & " ,IdBanca int NULL"
        ' The default is the string '0', which SQL Server converts to bit 0, so a row inserted
        ' without Autofattura is not marked.
        Ssql += vbCrLf & " ,Autofattura bit NOT NULL  DEFAULT ('0')"
        Ssql += vbCrLf & " )"

        cn_Synchro.Execute(Ssql)


        ' Footer rows per IdFattura; descrizione is capped at 50 characters here against 4000 in
        ' FatturaDettaglio, so a long detail text copied in is rejected on insert by default.
        Ssql = "CREATE TABLE  FatturaPiede("
        Ssql += vbCrLf & " idAutonumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,IdFattura decimal (18,0)  NULL"
        Ssql += vbCrLf & " ,descrizione nvarchar (50)  NULL"
        Ssql += vbCrLf & " ,Prezzo Decimal (18,2) NULL " '13-10-2020
        Ssql += vbCrLf & " ,ImportoValuta Decimal (18,2) NULL " '13-10-2020
        Ssql += vbCrLf & " ,ImportoEuro Decimal (18,2) NULL " '13-10-2020
        Ssql += vbCrLf & " ,AliquotaIva decimal (18,0)  NULL"
        Ssql += vbCrLf & " ,TraIva int NULL"
        Ssql += vbCrLf & " ,QuotaDeduzione float   NULL"
        Ssql += vbCrLf & " ,TassoCambio float   NULL"
        Ssql += vbCrLf & " ,idConto int NULL"
        Ssql += vbCrLf & " ,idGruppo int NULL"
        Ssql += vbCrLf & " ,idOrdinepiede Decimal (18,2) NULL " '13-10-2020
        ' SezIva is NOT NULL with default 1, so a footer row inserted without it lands in section
        ' 1; in FatturaIntestazione the same column is nullable with no default.
        Ssql += vbCrLf & " ,SezIva int NOT NULL  DEFAULT ((1))"
        Ssql += vbCrLf & " )"

        cn_Synchro.Execute(Ssql)


        ' RitFiscale and RivalsaInps are bits with default 0 and the two percentages default to 0,
        ' so a new type row with only a description has no deductions switched on.
        Ssql = "CREATE TABLE  FattureTipi("
        Ssql += vbCrLf & " IdAutoNumber int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,Descrizione nvarchar (255)  NULL"
        Ssql += vbCrLf & " ,IdConto int NULL"
        Ssql += vbCrLf & " ,RitFiscale bit NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " ,AlIrpef Decimal (18,2) NOT NULL   DEFAULT (0)" '13-10-2020
        Ssql += vbCrLf & " ,PercRivalsaInps Decimal (18,2) NOT NULL   DEFAULT (0)" '13-10-2020
        ' RivalsaInps is a bit here but a Decimal(18,2) amount in FatturaIntestazione, so the same
        ' name carries a yes-or-no flag in one table and a value in the other.
        Ssql += vbCrLf & " ,RivalsaInps bit NOT NULL  DEFAULT ('0')"
        Ssql += vbCrLf & " )"

        cn_Synchro.Execute(Ssql)


        ' idFinanziatore is a plain nullable int, while the identity is IdFinanziatoreComodo,
        ' declared last; Finanziatore and Type allow only 20 characters each.
        Ssql = "CREATE TABLE  finanziatore("
        Ssql += vbCrLf & " idFinanziatore int NULL"
        Ssql += vbCrLf & " ,Finanziatore nvarchar (20)  NULL"
        Ssql += vbCrLf & " ,Type nvarchar (20)  NULL"
        Ssql += vbCrLf & " ,LineaFinanziaria nvarchar (75)  NULL"
        Ssql += vbCrLf & " ,NumeroLineaFinanziaria nvarchar (50)  NULL"
        Ssql += vbCrLf & " ,idSottoSettore int NULL"
        Ssql += vbCrLf & " ,ComodoAutoNumber int NULL"
        Ssql += vbCrLf & " ,ComodoAutoNumberSede int NULL"
        Ssql += vbCrLf & " ,idSedeLocale int NULL"
        Ssql += vbCrLf & " ,IdFinanziatoreComodo int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " )"

        cn_Synchro.Execute(Ssql)


        ' SiNo is NOT NULL with default 0, so a row inserted with only Descrizione starts as not
        ' set.
        Ssql = "CREATE TABLE  FlagFatto("
        Ssql += vbCrLf & " ID int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,Descrizione nvarchar (255)  NULL"
        Ssql += vbCrLf & " ,SiNo bit NOT NULL  DEFAULT (0)"
        Ssql += vbCrLf & " )"

        cn_Synchro.Execute(Ssql)


        ' IdDebito is the identity here; FornitoriAcquistiPagamenti stores IdDebito as a plain
        ' nullable int, so it can hold numbers generated by this table, with nothing enforcing
        ' that they match.
        Ssql = "CREATE TABLE  FornitoriAcquisti("
        Ssql += vbCrLf & " IdDebito int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,IDFornitore int NULL"
        Ssql += vbCrLf & " ,DataEmissione smalldatetime NULL"
        Ssql += vbCrLf & " ,ImportoDebito Decimal (18,2) NULL " '13-10-2020
        Ssql += vbCrLf & " ,Descrizione nvarchar (50)  NULL"
        Ssql += vbCrLf & " ,IdPagamento int NULL"
        Ssql += vbCrLf & " ,IDBanca int NULL"
        Ssql += vbCrLf & " )"

        cn_Synchro.Execute(Ssql)


        ' One row per instalment: NRrate is real and RataNr smallint, as in F24Debiti, and Pagato
        ' is a nullable bit, so unset rows are neither paid nor unpaid in a test on 1 or 0.
        Ssql = "CREATE TABLE  FornitoriAcquistiPagamenti("
        Ssql += vbCrLf & " ID int NOT NULL  IDENTITY(1,1) "
        Ssql += vbCrLf & " ,IdDebito int NULL"
        Ssql += vbCrLf & " ,IdFornitore int NULL"
        Ssql += vbCrLf & " ,NRrate real NULL"
        Ssql += vbCrLf & " ,RataNr smallint NULL"
        Ssql += vbCrLf & " ,IdData smalldatetime NULL"
        Ssql += vbCrLf & " ,DataPagamento smalldatetime NULL"
        Ssql += vbCrLf & " ,ImportoPagamento Decimal (18,2) NULL " '13-10-2020
        Ssql += vbCrLf & " ,Note Nvarchar(Max) NULL" '13-10-2020
        Ssql += vbCrLf & " ,IDPagamento int NULL"
        Ssql += vbCrLf & " ,IDBanca int NULL"
        Ssql += vbCrLf & " ,Pagato bit NULL"
        Ssql += vbCrLf & " ,importopagato Decimal (18,2) NULL " '13-10-2020
        Ssql += vbCrLf & " )"

        cn_Synchro.Execute(Ssql)


        ' A wide staging row that carries the supplier's bank details (ABI, CAB, Cin, CCorrente,
        ' Iban, SWIFT) alongside a second set prefixed Mio, plus the CVS and customs fields, all
        ' nullable unless stated otherwise below.
        Ssql = "CREATE TABLE FornitoriPreparaPagamenti ("
        Ssql += vbCrLf & " IdAutonumber int  IDENTITY(1,1) NOT NULL"
        Ssql += vbCrLf & " , Iban nvarchar (50) NULL"
        Ssql += vbCrLf & " , IDBanca int  NULL"
        Ssql += vbCrLf & " , IdContoD int  NULL" '25/10/2022 emessi
        Ssql += vbCrLf & " , IdContoF int  NULL" '25/10/2022 emessi
        Ssql += vbCrLf & " , IdContoRF int  NULL"
        Ssql += vbCrLf & " , Iddebito int  NULL"
        Ssql += vbCrLf & " , IdFornitore int  NULL"
        Ssql += vbCrLf & " , idprogettoRendiconto int  NULL"
        Ssql += vbCrLf & " , IdScadenziario int  NULL"
        Ssql += vbCrLf & " , IdSede int  NULL"
        Ssql += vbCrLf & " , IdSedeCompetenza int  NULL"
        Ssql += vbCrLf & " , IdStato int  NULL"
        Ssql += vbCrLf & " , idTransazione int  NULL"
        Ssql += vbCrLf & " , IdValuta int  NULL"
        Ssql += vbCrLf & " , IdValutaOr int  NULL"
        Ssql += vbCrLf & " , ABI nvarChar(8) NULL"
        Ssql += vbCrLf & " , Banca nvarchar (100) NULL"
        Ssql += vbCrLf & " , BancaCVS  char(5) NULL" '25/10/2022 emessi
        Ssql += vbCrLf & " , CAB nvarChar (6) NULL"
        Ssql += vbCrLf & " , CAP nvarchar (20) NULL"
        Ssql += vbCrLf & " , CausCVS  char(5) NULL" '25/10/2022 emessi
        Ssql += vbCrLf & " , CCorrente nvarchar (30) NULL"
        Ssql += vbCrLf & " , Cin nvarchar (3) NULL"
        Ssql += vbCrLf & " , Città nvarchar (50) NULL"
        Ssql += vbCrLf & " , Codicefiscale nvarchar (16) NULL"
        Ssql += vbCrLf & " , CodiceSia char (5) NULL" '25/10/2022 emessi
        ' ContoAnticipi, Emetti, Estero, Pagato, Sepa and Presentata are NOT NULL bits with
        ' default 0, so every row starts with all of them off and none can be NULL.
        Ssql += vbCrLf & " , ContoAnticipi Bit NOT NULL Default 0 "
        Ssql += vbCrLf & " , DataDocCVS smalldatetime NULL " '25/10/2022 emessi
        Ssql += vbCrLf & " , DataDogana smalldatetime  NULL " '25/10/2022 emessi
        Ssql += vbCrLf & " , DataEmissione smalldatetime  NULL"
        Ssql += vbCrLf & " , DataPresentazione smalldatetime  NULL"
        Ssql += vbCrLf & " , DataScadenza smalldatetime  NULL"
        Ssql += vbCrLf & " , DataValuta smalldatetime  NULL"
        Ssql += vbCrLf & " , Description nvarchar (60) NULL"
        Ssql += vbCrLf & " , Emetti bit  NOT NULL  Default 0"
        Ssql += vbCrLf & " , Estero bit  NOT NULL  Default 0"
        Ssql += vbCrLf & " , ImportoPagamento decimal (18, 2) NULL"
        Ssql += vbCrLf & " , ImportoPagamentoVal decimal (18, 2) NULL"
        Ssql += vbCrLf & " , ImportoPagatoVal decimal (18, 2) NULL"
        Ssql += vbCrLf & " , ImportoRitenuta decimal (18, 2) NULL"
        Ssql += vbCrLf & " , ImportoRitenutaVal decimal (18, 2) NULL"
        Ssql += vbCrLf & " , ImpScaricoCVS  Decimal(17,2) NULL" '25/10/2022 emessi
        Ssql += vbCrLf & " , IndDechiarazione  char(1) NULL" '25/10/2022 emessi
        Ssql += vbCrLf & " , Indirizzo nvarchar (255) NULL"
        Ssql += vbCrLf & " , Intestatario nvarchar (60) NULL"
        ' Manuale defaults to 1 here; in FornitoriEmettiPagamenti and PagamentiDistintaDefinitiva
        ' it defaults to 0 and in FornitoriPreparaPagamentiManServer it has no default, so the
        ' same omitted value gives 1, 0 or NULL depending on the table.
        Ssql += vbCrLf & " , Manuale smallint Not Null default 1"
        Ssql += vbCrLf & " , DataFattura smalldatetime  NULL"
        Ssql += vbCrLf & " , NumeroFattura nvarchar (30) NULL"
        Ssql += vbCrLf & " , MioABI nvarChar(8) NULL"
        Ssql += vbCrLf & " , MioCAB nvarChar (6) NULL"
        Ssql += vbCrLf & " , MioCin nvarchar (3) NULL"
        Ssql += vbCrLf & " , MioCCorrente nvarchar (30) NULL"
        Ssql += vbCrLf & " , MioIBAN nvarchar (50) NULL"
        Ssql += vbCrLf & " , MIOSwift  char(11) NULL" '25/10/2022 emessi
        Ssql += vbCrLf & " , NomeSocietà nvarchar (50) NULL"
        Ssql += vbCrLf & " , NumCVS  char(5) NULL" '25/10/2022 emessi
        Ssql += vbCrLf & " , NumeroDistinta int  NULL"
        Ssql += vbCrLf & " , NumeroPagamento int  NULL"
        Ssql += vbCrLf & " , NumeroTransazione int  NULL"
        Ssql += vbCrLf & " , PaeseBen  char(3) NULL" '25/10/2022 emessi
        Ssql += vbCrLf & " , Pagato bit NOT NULL Default 0"
        Ssql += vbCrLf & " , Sepa bit NOT NULL Default 0"
        Ssql += vbCrLf & " , PartitaIva nvarchar (13) NULL"
        Ssql += vbCrLf & " , Presentata bit NOT NULL Default 0"
        Ssql += vbCrLf & " , SpeseCif  Decimal(17,2) NULL" '25/10/2022 emessi
        Ssql += vbCrLf & " , Sportello nvarchar(100) NULL"
        Ssql += vbCrLf & " , StatoOProvincia nvarchar (20) NULL"
        Ssql += vbCrLf & " , SWIFT nvarchar (50) NULL"
        Ssql += vbCrLf & " , TariffaDog  char(7) NULL " '25/10/2022 emessi
        Ssql += vbCrLf & " , TipoDocS char(3) NULL"
        Ssql += vbCrLf & " , TipoResa  char(1) NULL" '25/10/2022 emessi
        Ssql += vbCrLf & " , Note nvarchar (MAX) NULL"
        Ssql += vbCrLf & ")"

        cn_Synchro.Execute(Ssql)


        ' IdDebito is the identity; the amounts come in pairs, ImportoDebito and ImportoDebitoVal,
        ' with the rate TassoC between them.
        Ssql = "CREATE TABLE FornitoriDebiti  ("
        Ssql += vbCrLf & "IdDebito  int   IDENTITY(1,1) NOT NULL"
        Ssql += vbCrLf & " , IDFornitore  int   NULL"
        Ssql += vbCrLf & " , IDBanca  int   NULL"
        Ssql += vbCrLf & " , idProgettoRendiconto  int   NULL"
        Ssql += vbCrLf & " , idsede  int   NULL"
        Ssql += vbCrLf & " , idProgetto  int   NULL"
        Ssql += vbCrLf & " , IdValuta  int   NULL"
        Ssql += vbCrLf & " , idTransazione  int   NULL"
        Ssql += vbCrLf & " , Descrizione  nvarchar  (60) NULL"
        Ssql += vbCrLf & " , DataEmissione  smalldatetime   NULL"
        Ssql += vbCrLf & " , DataRegistrazione  smalldatetime   NULL"
        Ssql += vbCrLf & " , numerofattura  nvarchar  (50) NULL"
        Ssql += vbCrLf & " , ImportoDebito  decimal  (18, 2) NULL"
        Ssql += vbCrLf & " , ImportoDebitoVal  decimal  (18, 2) NULL"
        ' TassoC is decimal(18,4), so a rate of 1.08765 is stored as 1.0877.
        Ssql += vbCrLf & " , TassoC  decimal  (18, 4) NULL"
        Ssql += vbCrLf & " , IdPagamento  int   NULL"
        ' Riba, Presentata and Bloccata are NOT NULL with default 0 here, so a new debt starts
        ' unblocked and not presented.
        Ssql += vbCrLf & " , Riba  bit   NOT NULL Default 0"
        Ssql += vbCrLf & " , Presentata  bit   NOT NULL Default 0"
        Ssql += vbCrLf & " , Bloccata  bit   NOT NULL Default 0"
        Ssql += vbCrLf & ") "

        cn_Synchro.Execute(Ssql)


        ' One row per scheduled payment, linked to a debt through IdDebito; Seleziona is NOT NULL
        ' with default 0, so every new row starts unselected.
        Ssql = "CREATE TABLE FornitoriPagamenti  ("
        Ssql += vbCrLf & "ID  int   IDENTITY(1,1) NOT NULL "
        Ssql += vbCrLf & " , IdDebito  int   NULL"
        Ssql += vbCrLf & " , IdFornitore  int   NULL"
        Ssql += vbCrLf & " , IdValuta  int   NULL"
        Ssql += vbCrLf & " , IDBanca  int   NULL"
        Ssql += vbCrLf & " , idTransazione  int   NULL"
        Ssql += vbCrLf & " , idprogettoRendiconto  int   NULL"
        Ssql += vbCrLf & " , IDPagamento  int   NULL"
        Ssql += vbCrLf & " , Seleziona  bit   NOT NULL Default 0"
        Ssql += vbCrLf & " , NRrate  real   NULL"
        Ssql += vbCrLf & " , RataNr  smallint   NULL"
        Ssql += vbCrLf & " , numerofattura  nvarchar  (50) NULL"
        Ssql += vbCrLf & " , IdData  smalldatetime   NULL"
        Ssql += vbCrLf & " , DataPagamento  smalldatetime   NULL"
        Ssql += vbCrLf & " , ImportoPagamento  decimal  (18, 2) NULL"
        Ssql += vbCrLf & " , ImportoPagamentoVal  decimal  (18, 2) NULL"
        Ssql += vbCrLf & " , Pagato  bit   NULL"
        Ssql += vbCrLf & " , NumeroDistinta  int   NULL"
        Ssql += vbCrLf & " , DataPagato  smalldatetime   NULL"
        Ssql += vbCrLf & " , ImportoPagato  decimal  (18, 2) NULL"
        Ssql += vbCrLf & " , ImportoPagatoVal  decimal  (18, 2) NULL"
        Ssql += vbCrLf & " , TassoC  decimal  (18, 4) NULL"
        Ssql += vbCrLf & " , idsede  int   NULL"
        Ssql += vbCrLf & " , Note   nvarchar(MAX) NULL"
        ' Bloccata, riba and Presentata are nullable here, unlike FornitoriDebiti; copying a NULL
        ' from this table into FornitoriDebiti makes that insert fail.
        Ssql += vbCrLf & " , Bloccata  bit   NULL"
        Ssql += vbCrLf & " , riba  bit   NULL"
        Ssql += vbCrLf & " , Presentata  bit   NULL"
        Ssql += vbCrLf & ") "

        cn_Synchro.Execute(Ssql)


        ' Same bank, CVS and customs columns as FornitoriPreparaPagamenti plus IdValutaB,
        ' PagInEuro and TasscCBanca; several flag columns, such as Pagato and Presentata, are
        ' nullable here rather than defaulting to 0.
        Ssql = "CREATE TABLE FornitoriEmettiPagamenti  ("
        Ssql += vbCrLf & "IdAutonumber  int   IDENTITY(1,1) NOT NULL "
        Ssql += vbCrLf & " , IdScadenziario  int   NULL"
        Ssql += vbCrLf & " , Iddebito  int   NULL"
        Ssql += vbCrLf & " , idTransazione  int   NULL"
        Ssql += vbCrLf & " , IdFornitore  int   NULL"
        Ssql += vbCrLf & " , idprogettoRendiconto  int   NULL"
        Ssql += vbCrLf & " , IDBanca  int   NULL"
        Ssql += vbCrLf & " , IdValuta  int   NULL"
        Ssql += vbCrLf & " , IdValutaB Int NULL" '16/03/2023 EmettiPagamenti 09/02/2023
        Ssql += vbCrLf & " , IdValutaOr  int   NULL"
        Ssql += vbCrLf & " , CodiceSia  char  (5) NULL"
        Ssql += vbCrLf & " , MioIBAN  nvarchar  (50) NULL"
        Ssql += vbCrLf & " , MIOSwift  char  (11) NULL"
        Ssql += vbCrLf & " , MioABI nvarChar (8) NULL"
        Ssql += vbCrLf & " , MioCAB nvarChar  (6) NULL"
        Ssql += vbCrLf & " , MioCin  nvarchar  (3) NULL"
        Ssql += vbCrLf & " , MioCCorrente  nvarchar  (30) NULL"
        ' PagInEuro defaults to 1 here but to 0 in FornitoriPreparaPagamentiManServer, so omitting
        ' it marks a row as paid in euro in this table only.
        Ssql += vbCrLf & " , PagInEuro  bit   NOT NULL Default 1"
        Ssql += vbCrLf & " , ContoAnticipi  bit   NOT NULL Default 0"
        Ssql += vbCrLf & " , NumeroFattura  nvarchar  (50) NULL"
        Ssql += vbCrLf & " , DataFattura  smalldatetime   NULL"
        Ssql += vbCrLf & " , DataScadenza  smalldatetime   NULL"
        Ssql += vbCrLf & " , DataEmissione  smalldatetime   NULL"
        Ssql += vbCrLf & " , DataPresentazione  smalldatetime   NULL"
        Ssql += vbCrLf & " , DataValuta  smalldatetime   NULL"
        Ssql += vbCrLf & " , ImportoPagamento  decimal  (18, 2) NULL"
        Ssql += vbCrLf & " , ImportoPagamentoVal  decimal  (18, 2) NULL"
        Ssql += vbCrLf & " , ImportoRitenuta  decimal  (18, 2) NULL"
        Ssql += vbCrLf & " , ImportoRitenutaVal  decimal  (18, 2) NULL"
        Ssql += vbCrLf & " , NumeroDistinta  int   NULL"
        Ssql += vbCrLf & " , Description  nvarchar  (60) NULL"
        ' Manuale defaults to 0 here, unlike FornitoriPreparaPagamenti, where the default is 1.
        Ssql += vbCrLf & " , Manuale smallint Not Null default 0"
        Ssql += vbCrLf & " , Pagato  bit   NULL"
        Ssql += vbCrLf & " , Presentata  bit   NULL"
        Ssql += vbCrLf & " , Note   nvarchar(MAX) NULL"
        Ssql += vbCrLf & " , NumeroPagamento  int   NULL"
        Ssql += vbCrLf & " , ABI nvarChar(8) NULL"
        Ssql += vbCrLf & " , CAB nvarChar (6) NULL"
        Ssql += vbCrLf & " , CCorrente  nvarchar  (30) NULL"
        Ssql += vbCrLf & " , Cin  nvarchar  (3) NULL"
        Ssql += vbCrLf & " , Iban  nvarchar  (50) NULL"
        Ssql += vbCrLf & " , SWIFT  nvarchar  (50) NULL"
        Ssql += vbCrLf & " , Banca  nvarchar  (100) NULL"
        Ssql += vbCrLf & " , Sportello nvarchar (100) NULL"
        Ssql += vbCrLf & " , Intestatario  nvarchar  (60) NULL"
        Ssql += vbCrLf & " , PaeseBen  char  (3) NULL"
        Ssql += vbCrLf & " , Sepa  bit   NOT NULL Default 0"
        Ssql += vbCrLf & " , Emetti  bit   NOT NULL Default 0"
        Ssql += vbCrLf & " , Estero  bit   NOT NULL Default 0"
        Ssql += vbCrLf & " , NumeroTransazione  int   NULL"
        Ssql += vbCrLf & " , IdSede  int   NULL"
        Ssql += vbCrLf & " , TassoC  decimal  (18, 4) NULL"
        ' TasscCBanca is a second decimal(18,4) rate kept next to TassoC; both keep four decimals.
        Ssql += vbCrLf & " , TasscCBanca Decimal(18, 4) NULL" '07-04-2023 EmettiPagamenti
        Ssql += vbCrLf & " , IdSedeCompetenza  int    NULL"
        Ssql += vbCrLf & " , IdContoRF  int   NULL"
        Ssql += vbCrLf & " , NomeSocietà  nvarchar  (50) NULL"
        Ssql += vbCrLf & " , Indirizzo  nvarchar  (255) NULL"
        Ssql += vbCrLf & " , Città  nvarchar  (50) NULL"
        Ssql += vbCrLf & " , StatoOProvincia  nvarchar  (20) NULL"
        Ssql += vbCrLf & " , CAP  nvarchar  (20) NULL"
        Ssql += vbCrLf & " , IdStato  int   NULL"
        Ssql += vbCrLf & " , Codicefiscale  nvarchar  (16) NULL"
        Ssql += vbCrLf & " , PartitaIva  nvarchar  (13) NULL"
        Ssql += vbCrLf & " , IdContoD  int   NULL"
        Ssql += vbCrLf & " , IdContoF  int   NULL"
        Ssql += vbCrLf & " , TipoDocS  char  (3) NULL"
        Ssql += vbCrLf & " , DataDocCVS  smalldatetime   NULL"
        Ssql += vbCrLf & " , DataDogana  smalldatetime   NULL"
        Ssql += vbCrLf & " , TariffaDog  char  (7) NULL"
        Ssql += vbCrLf & " , NumCVS  char  (5) NULL"
        Ssql += vbCrLf & " , BancaCVS  char(5) NULL"
        Ssql += vbCrLf & " , CausCVS  char  (5) NULL"
        Ssql += vbCrLf & " , ImpScaricoCVS  decimal  (17, 2) NULL"
        Ssql += vbCrLf & " , IndDechiarazione  char  (1) NULL"
        Ssql += vbCrLf & " , TipoResa  char  (1) NULL"
        Ssql += vbCrLf & " , SpeseCif  decimal  (17, 2) NULL"
        Ssql += vbCrLf & " , ImportoPagato  decimal  (18, 2) NULL"
        Ssql += vbCrLf & " , ImportoPagatoVal  decimal  (18, 2) NULL"
        Ssql += vbCrLf & ") "

        cn_Synchro.Execute(Ssql)


        ' Records each amount actually paid against a debt, with both the amount and its Val
        ' counterpart and the rate TassoC used.
        Ssql = "CREATE TABLE FornitoriRatePagamenti  ("
        Ssql += vbCrLf & "ID  int   IDENTITY(1,1) NOT NULL"
        Ssql += vbCrLf & " , IdRata  int   NULL"
        Ssql += vbCrLf & " , IdDebito  int   NULL"
        Ssql += vbCrLf & " , IdTransazione  int   NULL"
        Ssql += vbCrLf & " , IdFornitore  int   NULL"
        Ssql += vbCrLf & " , IDBanca  int   NULL"
        Ssql += vbCrLf & " , IdValuta  int   NULL"
        Ssql += vbCrLf & " , DataPagato  smalldatetime   NULL"
        Ssql += vbCrLf & " , ImportoPagato  decimal  (18, 2) NULL"
        Ssql += vbCrLf & " , ImportoPagatoVal  decimal  (18, 2) NULL"
        Ssql += vbCrLf & " , TassoC  decimal  (18, 4) NULL"
        Ssql += vbCrLf & ") "

        cn_Synchro.Execute(Ssql)


        ' Close to FornitoriEmettiPagamenti in columns, but several widths and defaults differ, so
        ' copying rows between the two with INSERT ... SELECT depends on those limits.
        Ssql = " CREATE TABLE FornitoriPreparaPagamentiManServer ("
        Ssql += vbCrLf & "  IdNum int IDENTITY(1,1) NOT NULL"
        Ssql += vbCrLf & "  , IDBanca int NULL"
        Ssql += vbCrLf & "  , IdContoD int NULL" '25/10/2022 emessi
        Ssql += vbCrLf & "  , IdContoF int NULL" '25/10/2022 emessi
        Ssql += vbCrLf & "  , IdContoRF int NULL"
        Ssql += vbCrLf & "  , Iddebito int NULL"
        Ssql += vbCrLf & "  , IdFornitore int NULL"
        Ssql += vbCrLf & "  , idprogettoRendiconto int NULL"
        Ssql += vbCrLf & "  , IdScadenziario int NULL"
        Ssql += vbCrLf & "  , IdSede int NULL"
        ' IdSedeCompetenza is NOT NULL with default 1, so an insert that leaves it out assigns 1;
        ' PagamentiDistintaDefinitiva defaults the same column to 0.
        Ssql += vbCrLf & "  , IdSedeCompetenza int NOT NULL DEfault 1"
        Ssql += vbCrLf & "  , IdStato int NULL"
        Ssql += vbCrLf & "  , idTransazione int NULL"
        Ssql += vbCrLf & "  , IdValuta int NULL"
        Ssql += vbCrLf & "  , IdValutaB Int NULL" '16/03/2023 EmettiPagamenti 09/02/2023
        Ssql += vbCrLf & "  , IdValutaOR int NULL"
        Ssql += vbCrLf & "  , CodiceSia char(5) NULL" '25/10/2022 emessi
        ' MioAbi and MioCab allow 5 characters and MioCCorrente 12, against 8, 6 and 30 in the
        ' other tables; an 8-character MioABI value copied here is rejected by default.
        Ssql += vbCrLf & "  , MioAbi nvarchar(5) NULL"
        Ssql += vbCrLf & "  , MioCab nvarchar(5) NULL"
        Ssql += vbCrLf & "  , MioCCorrente nvarchar(12) NULL"
        Ssql += vbCrLf & "  , MIOCin nvarchar(3) NULL"
        Ssql += vbCrLf & "  , MioIBAN nvarchar(50) NULL" '25/10/2022 emessi
        Ssql += vbCrLf & "  , MIOSwift char(11) NULL" '25/10/2022 emessi
        Ssql += vbCrLf & "  , ContoAnticipi bit NOT NULL DEfault 0"
        Ssql += vbCrLf & "  , DataEmissione smalldatetime NULL"
        Ssql += vbCrLf & "  , DataPresentazione smalldatetime NULL"
        Ssql += vbCrLf & "  , DataValuta smalldatetime NULL"
        Ssql += vbCrLf & "  , DataFattura smalldatetime NULL"
        Ssql += vbCrLf & "  , DataScadenza smalldatetime NULL"
        Ssql += vbCrLf & "  , NumeroFattura nvarchar(50) NULL"
        Ssql += vbCrLf & "  , NumeroDistinta int NULL"
        Ssql += vbCrLf & "  , NumeroPagamento int NULL"
        ' PagInEuro defaults to 0 here and Emetti, Estero and Sepa to 0 as well, so a row without
        ' them starts as a non-euro, non-emitted payment.
        Ssql += vbCrLf & "  , PagInEuro bit NOT NULL DEfault 0"
        Ssql += vbCrLf & "  , Emetti bit NOT NULL DEfault 0"
        Ssql += vbCrLf & "  , Estero bit NOT NULL DEfault 0"
        Ssql += vbCrLf & "  , Sepa bit NOT NULL DEfault 0"
        ' Manuale is nullable with no default, so a row that omits it stores NULL rather than a
        ' number.
        Ssql += vbCrLf & "  , Manuale smallint NULL"
        Ssql += vbCrLf & "  , Presentata bit NULL"
        Ssql += vbCrLf & "  , Pagato bit NULL"
        Ssql += vbCrLf & "  , Banca nvarchar(100) NULL"
        Ssql += vbCrLf & "  , Sportello nvarchar(100) NULL"
        Ssql += vbCrLf & "  , SWIFT nvarchar(50) NULL"
        Ssql += vbCrLf & "  , Iban nvarchar(50) NULL"
        ' ABI and Cab are char(5), fixed width, so shorter values come back padded with spaces;
        ' CCorrente allows only 20 characters here.
        Ssql += vbCrLf & "  , ABI char(5) NULL"
        Ssql += vbCrLf & "  , Cab char(5) NULL"
        Ssql += vbCrLf & "  , CCorrente nvarchar(20) NULL"
        Ssql += vbCrLf & "  , Cin nvarchar(3) NULL"
        Ssql += vbCrLf & "  , Indirizzo nvarchar(255) NULL"
        Ssql += vbCrLf & "  , Intestatario nvarchar(60) NULL"
        Ssql += vbCrLf & "  , NomeSocietà nvarchar(50) NULL"
        Ssql += vbCrLf & "  , Città nvarchar(50) NULL"
        Ssql += vbCrLf & "  , StatoOProvincia nvarchar(20) NULL"
        Ssql += vbCrLf & "  , CAP nvarchar(20) NULL"
        Ssql += vbCrLf & "  , Ctry nvarchar(2) NULL"
        Ssql += vbCrLf & "  , Codicefiscale nvarchar(16) NULL"
        Ssql += vbCrLf & "  , PartitaIva nvarchar(13) NULL"
        Ssql += vbCrLf & "  , Description nvarchar(60) NULL"
        Ssql += vbCrLf & "  , ImportoPagamento decimal(18,2) NULL"
        Ssql += vbCrLf & "  , ImportoPagamentoVal decimal(18,2) NULL"
        Ssql += vbCrLf & "  , ImportoPagatoVal decimal(18,2) NULL"
        Ssql += vbCrLf & "  , ImportoRitenuta decimal(18,2) NULL"
        Ssql += vbCrLf & "  , ImportoRitenutaVal decimal(18,2) NULL"
        Ssql += vbCrLf & "  , NumeroTransazione int NULL"
        Ssql += vbCrLf & "  , BancaCvs char(5) NULL" '25/10/2022 emessi
        Ssql += vbCrLf & "  , CausCVS char(5) NULL" '25/10/2022 emessi
        Ssql += vbCrLf & "  , DataDocCVS smalldatetime NULL" '25/10/2022 emessi
        Ssql += vbCrLf & "  , DataDogana smalldatetime NULL" '25/10/2022 emessi
        Ssql += vbCrLf & "  , NumCVS char(5) NULL" '25/10/2022 emessi
        Ssql += vbCrLf & "  , ImpScaricoCVS decimal(18,2) NULL" '25/10/2022 emessi
        Ssql += vbCrLf & "  , IndDechiarazione char(1) NULL" '25/10/2022 emessi
        Ssql += vbCrLf & "  , PaeseBen char(3) NULL" '25/10/2022 emessi
        Ssql += vbCrLf & "  , SpeseCif decimal(18,2) NULL" '25/10/2022 emessi
        Ssql += vbCrLf & "  , TariffaDog char(7) NULL" '25/10/2022 emessi
        Ssql += vbCrLf & "  , TassoC decimal(18,4) NULL"
        Ssql += vbCrLf & "  , TasscCBanca Decimal(18, 4) NULL" '07-04-2023 EmettiPagamenti
        Ssql += vbCrLf & "  , TipoDocS char(3) NULL"
        Ssql += vbCrLf & "  , TipoResa char(1) NULL"
        Ssql += vbCrLf & "  , Note nvarchar(max) NULL"
        Ssql += vbCrLf & " ) "

        cn_Synchro.Execute(Ssql)


        ' NumeroDistintaOr and NumeroPagamentoOr sit beside NumeroDistinta and NumeroPagamento, so
        ' each row can keep two numbers for the same item. Several ids, IdConto, IdContoRF,
        ' IdFornitore, IdProgettoRendiconto and IdSedeCompetenza, are NOT NULL with default 0.
        Ssql = "CREATE TABLE PagamentiDistintaDefinitiva  ("
        Ssql += vbCrLf & "IdAutonumber  int   IDENTITY(1,1) NOT NULL"
        Ssql += vbCrLf & " , IDBanca  int   NULL"
        Ssql += vbCrLf & " , IdConto  int   NOT NULL Default 0"
        Ssql += vbCrLf & " , IdContoD  int   NULL"
        Ssql += vbCrLf & " , ContoAnticipi  bit   NOT NULL Default 0"
        Ssql += vbCrLf & " , IdContoF  int   NULL"
        Ssql += vbCrLf & " , IdContoRF  int   NOT NULL Default 0"
        Ssql += vbCrLf & " , IdFornitore  int   NOT NULL Default 0"
        Ssql += vbCrLf & " , IdProgettoRendiconto  int   NOT NULL Default 0"
        Ssql += vbCrLf & " , IdSedeCompetenza  int   NOT NULL Default 0"
        Ssql += vbCrLf & " , IdStato  int   NULL"
        Ssql += vbCrLf & " , IdValuta  int   NULL"
        Ssql += vbCrLf & " , IdValutaB Int NULL"
        Ssql += vbCrLf & " , IdValutaOr  int   NULL"
        ' PagInEuro is NOT NULL with no default, so every insert into this table must supply it or
        ' fail.
        Ssql += vbCrLf & " , PagInEuro  bit   NOT NULL"
        Ssql += vbCrLf & " , CodiceSia  char  (5) NULL"
        Ssql += vbCrLf & " , MioABI nvarChar(8) NULL"
        Ssql += vbCrLf & " , MioCAB nvarChar (6) NULL"
        Ssql += vbCrLf & " , MioCin  nvarchar  (3) NULL"
        Ssql += vbCrLf & " , MioCCorrente  nvarchar  (30) NULL"
        Ssql += vbCrLf & " , MioIBAN  nvarchar  (50) NULL"
        Ssql += vbCrLf & " , MIOSwift  char  (11) NULL"
        Ssql += vbCrLf & " , DataPresentazione  smalldatetime   NULL"
        Ssql += vbCrLf & " , DataValuta  smalldatetime   NULL"
        Ssql += vbCrLf & " , MaxDataFatt  smalldatetime   NULL"
        Ssql += vbCrLf & " , MaxNumFatt  nvarchar  (15) NULL"
        Ssql += vbCrLf & " , DataFattura smalldatetime NULL"
        Ssql += vbCrLf & " , DataScadenza smalldatetime NULL"
        Ssql += vbCrLf & " , NumeroFattura nvarchar(50) NULL"
        Ssql += vbCrLf & " , Description  nvarchar  (60) NULL"
        Ssql += vbCrLf & " , ImportoPagamento  decimal  (18, 2) NULL"
        Ssql += vbCrLf & " , ImportoPagamentoVal  decimal  (18, 2) NULL"
        ' ImportoRitenuta is NOT NULL with default 0, while ImportoRitenutaVal stays nullable, so
        ' a row without withholding has 0 in one column and NULL in the other.
        Ssql += vbCrLf & " , ImportoRitenuta  decimal  (18, 2) NOT NULL Default 0"
        Ssql += vbCrLf & " , ImportoRitenutaVal  decimal  (18, 2) NULL"
        Ssql += vbCrLf & " , TasscCBanca Decimal(18, 4) NULL" '07-04-2023 EmettiPagamenti
        Ssql += vbCrLf & " , TassoC  decimal  (18, 4) NULL"
        Ssql += vbCrLf & " , NumeroDistinta  int   NULL"
        Ssql += vbCrLf & " , NumeroDistintaOr  int   NULL"
        Ssql += vbCrLf & " , NumeroPagamento  int   NULL"
        Ssql += vbCrLf & " , NumeroPagamentoOr  int   NULL"
        Ssql += vbCrLf & " , Sepa  bit   NOT NULL Default 0"
        Ssql += vbCrLf & " , Emetti  bit   NOT NULL Default 0"
        Ssql += vbCrLf & " , Estero  bit   NOT NULL Default 0"
        Ssql += vbCrLf & " , Manuale smallint Not Null default 0"
        Ssql += vbCrLf & " , Presentata  bit   NOT NULL Default 0"
        Ssql += vbCrLf & " , NumeroTransazione  int   NULL"
        Ssql += vbCrLf & " , IDSede  int   NULL"
        Ssql += vbCrLf & " , ABI nvarChar(8) NULL"
        Ssql += vbCrLf & " , CAB nvarChar (6) NULL"
        Ssql += vbCrLf & " , CCorrente  nvarchar  (30) NULL"
        Ssql += vbCrLf & " , Cin  nvarchar  (5) NULL"
        ' Iban, SWIFT and Banca are char here, fixed width, so an Iban of 27 characters is read
        ' back with 23 trailing spaces; the same columns are nvarchar in the other tables.
        Ssql += vbCrLf & " , Iban  char  (50) NULL"
        Ssql += vbCrLf & " , SWIFT  char  (50) NULL"
        Ssql += vbCrLf & " , Banca  char  (100) NULL"
        Ssql += vbCrLf & " , Sportello nvarchar(100) NULL"
        Ssql += vbCrLf & " , Intestatario  nvarchar  (50) NULL"
        Ssql += vbCrLf & " , NomeSocietà  nvarchar  (50) NULL"
        Ssql += vbCrLf & " , Indirizzo  nvarchar  (255) NULL"
        Ssql += vbCrLf & " , Città  nvarchar  (50) NULL"
        Ssql += vbCrLf & " , StatoOProvincia  nvarchar  (20) NULL"
        Ssql += vbCrLf & " , CAP  nvarchar  (20) NULL"
        Ssql += vbCrLf & " , Codicefiscale  nvarchar  (16) NULL"
        Ssql += vbCrLf & " , PartitaIva  nvarchar  (13) NULL"
        Ssql += vbCrLf & " , Note   nvarchar(MAX) NULL"
        Ssql += vbCrLf & " , BancaCVS  char(5) NULL" '16/03/2023
        Ssql += vbCrLf & " , CausCVS  char  (5) NULL"
        Ssql += vbCrLf & " , DataDocCVS  smalldatetime   NULL"
        Ssql += vbCrLf & " , DataDogana  smalldatetime   NULL"
        Ssql += vbCrLf & " , ImpScaricoCVS  decimal  (17, 2) NULL"
        Ssql += vbCrLf & " , IndDechiarazione  char  (1) NULL"
        Ssql += vbCrLf & " , NumCVS  char  (5) NULL"
        Ssql += vbCrLf & " , PaeseBen  char  (3) NULL"
        Ssql += vbCrLf & " , SpeseCif  decimal  (17, 2) NULL"
        Ssql += vbCrLf & " , TariffaDog  char  (7) NULL"
        Ssql += vbCrLf & " , TipoDocS  char  (3) NULL"
        Ssql += vbCrLf & " , TipoResa  char  (1) NULL"
        ' UUIC is a nullable uniqueidentifier with no default, so it stays NULL unless the insert
        ' supplies a value.
        Ssql += vbCrLf & " , UUIC uniqueidentifier NULL"
        Ssql += vbCrLf & ") "

        cn_Synchro.Execute(Ssql)


        ' Leaves before the handler when every statement has been attempted; without it the
        ' handler would run once more after the last table.
        Exit Sub


' Reached on any runtime error; at this point Ssql still holds the complete statement that failed.
errorHandler:

        ' Shows the error description in a message box, so the procedure waits for the user once
        ' per failed table.
        MsgBox(Err.Description)

        ' Passes the failed statement text to SalvaInTxtComando, so the exact SQL that failed is
        ' handed on along with the message.
        SalvaInTxtComando(Ssql)

        ' Resumes at the statement after the failing one; after a failed Execute this starts the
        ' next table, and after the last table it reaches Exit Sub.
        Resume Next

    End Sub

End Module
