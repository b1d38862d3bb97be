' Creates thirty-three SQL Server tables, one after another, inside a single procedure. For each
' table it builds a CREATE TABLE statement in the shared string ssql and then runs it with
' cn_Synchro.Execute. The order is always build first, then execute, so ssql holds exactly one
' complete statement when Execute is called, and the next assignment replaces it. A failed
' statement does not stop the run: the error handler shows the message, passes the failing text to
' SalvaInTxtComando and carries on with the next table.
Imports Microsoft.VisualBasic
Imports System
Imports System.Data.OleDb
Imports System.Data.SqlClient

Partial Module CreaTabelle_14

    ''' <summary>
    ''' Neither ssql nor cn_Synchro is declared in this procedure, so both are state shared with the
    ''' rest of the program. cn_Synchro must accept Execute before this runs. If it does not, every
    ''' one of the thirty-three Execute calls fails and goes through the handler, which means one
    ''' message box per table.
    ''' </summary>
    Private Sub Blocco3()


        ' From here on, any runtime error jumps to label 1. Because the handler ends with Resume
        ' Next, a failure skips only the statement that raised it. For example, rerunning this on
        ' a database that already has these tables raises an error for each existing table, shows
        ' a message for each, and creates any table that is still absent.
        On Error GoTo 1

        ' Each piece is joined with vbCrLf, so the statement spans several lines. The first two
        ' assignments give "CREATE TABLE  chiamate(", a line break, then " IDChiamata int NOT NULL
        ' IDENTITY(1,1) ". The first column has no comma, each later one starts with ",", and the
        ' closing ")" sits on its own line.
        ssql = "CREATE TABLE  chiamate("
        ' IDENTITY(1,1) numbers rows 1, 2, 3 and so on as they are inserted. No PRIMARY KEY or
        ' UNIQUE constraint is declared, so the identity works only as a generator. Writing an
        ' explicit value into it needs IDENTITY_INSERT switched on for this table.
        ssql = ssql & vbCrLf & " IDChiamata int NOT NULL  IDENTITY(1,1) "
        ssql = ssql & vbCrLf & " ,IDContatto int NULL"
        ssql = ssql & vbCrLf & " ,IDFunzione int NULL"
        ssql = ssql & vbCrLf & " ,DataChiamata datetime NULL"
        ssql = ssql & vbCrLf & " ,Oggetto nvarchar (255)  NULL"
        ssql = ssql & vbCrLf & " ,Richiami datetime NULL"
        ' Nvarchar(Max) holds Unicode text beyond the 4000-character limit of a sized nvarchar.
        ssql = ssql & vbCrLf & " ,Note Nvarchar(Max) NULL"
        ssql = ssql & vbCrLf & " ,IdTipo int NULL"
        ssql = ssql & vbCrLf & " ,Durata int NULL"
        ssql = ssql & vbCrLf & " ,IDRisorsa int NULL"
        ' The ComodoAutoNumber, ComodoAutoNumberSede and idSedeLocale columns recur with the same
        ' names and int type in many tables below (comuni, CondizioniPagamento, contatti and
        ' others). A rename in one place would not carry over to the others.
        ssql = ssql & vbCrLf & " ,ComodoAutoNumber int NULL"
        ssql = ssql & vbCrLf & " ,ComodoAutoNumberSede int NULL"
        ssql = ssql & vbCrLf & " ,idSedeLocale int NULL"
        ssql = ssql & vbCrLf & " )"

        ' If the table already exists, or the text is not valid SQL, the error goes to label 1.
        ' Execution then resumes at the next ssql assignment.
        cn_Synchro.Execute(ssql)


        ssql = "CREATE TABLE  chiusura("
        ssql = ssql & vbCrLf & " IDConto int NULL"
        ssql = ssql & vbCrLf & " ,IdContatto int NULL"
        ssql = ssql & vbCrLf & " ,IdProgetto int NULL"
        ' smalldatetime stores only to the minute and covers a narrower range than the datetime
        ' used in chiamate. Seconds written into DataTransazione are rounded to the nearest
        ' minute.
        ssql = ssql & vbCrLf & " ,DataTransazione smalldatetime NULL"
        ' The string '0' converts to bit 0, so this default behaves the same as the DEFAULT (0)
        ' used in later tables. An insert that leaves out Chiudere stores false, while an explicit
        ' NULL is rejected.
        ssql = ssql & vbCrLf & " ,Chiudere bit NOT NULL  DEFAULT ('0')"
        ssql = ssql & vbCrLf & " ,IDC_Partita int NULL"
        ssql = ssql & vbCrLf & " ,IDC_Partita_Apertura int NULL"
        ssql = ssql & vbCrLf & " ,IdChiave nvarchar (50)  NULL"
        ssql = ssql & vbCrLf & " ,IdTipoConto int NULL"
        ' Decimal (18,2) allows sixteen digits before the point and two after. A value such as
        ' 12.345 is stored as 12.35, and anything of 10^16 or more overflows and is rejected.
        ssql = ssql & vbCrLf & " ,Importo Decimal (18,2) NULL "
        ssql = ssql & vbCrLf & " ,Euro Decimal (18,2) NULL "
        ssql = ssql & vbCrLf & " ,IdValuta int NULL"
        ssql = ssql & vbCrLf & " ,ImportoCash Decimal (18,2) NULL "
        ssql = ssql & vbCrLf & " ,EuroCash Decimal (18,2) NULL "
        ssql = ssql & vbCrLf & " ,idMacro int NULL"
        ssql = ssql & vbCrLf & " ,idMacro1 int NULL"
        ssql = ssql & vbCrLf & " ,IdProgettoRendiconto int NULL"
        ssql = ssql & vbCrLf & " ,BudgetItem nvarchar (20)  NULL"
        ssql = ssql & vbCrLf & " ,TipoConto int NULL"
        ssql = ssql & vbCrLf & " ,idsedecompetenza int NULL"
        ' Here the identity column is last. Its position affects only the column order of SELECT
        ' *, not how values are generated.
        ssql = ssql & vbCrLf & " ,idautonumber int NOT NULL  IDENTITY(1,1) "
        ssql = ssql & vbCrLf & " )"

        cn_Synchro.Execute(ssql)


        ssql = "CREATE TABLE  ClassificazioneBilanciStati("
        ' Posizione1..5 and descrizione1..5 form five numbered pairs of 255-character texts.
        ' IdGruppi is text while IdGruppo is int, so the two are separate columns and not two
        ' spellings of one.
        ssql = ssql & vbCrLf & " IdAutonumber int NOT NULL  IDENTITY(1,1) "
        ssql = ssql & vbCrLf & " ,IdStato int NULL"
        ssql = ssql & vbCrLf & " ,IdTipo int NULL"
        ssql = ssql & vbCrLf & " ,DescrizioneTipo nvarchar (255)  NULL"
        ssql = ssql & vbCrLf & " ,IdMacro int NULL"
        ssql = ssql & vbCrLf & " ,Quadro nvarchar (255)  NULL"
        ssql = ssql & vbCrLf & " ,Posizione1 nvarchar (255)  NULL"
        ssql = ssql & vbCrLf & " ,descrizione1 nvarchar (255)  NULL"
        ssql = ssql & vbCrLf & " ,Posizione2 nvarchar (255)  NULL"
        ssql = ssql & vbCrLf & " ,descrizione2 nvarchar (255)  NULL"
        ssql = ssql & vbCrLf & " ,Posizione3 nvarchar (255)  NULL"
        ssql = ssql & vbCrLf & " ,descrizione3 nvarchar (255)  NULL"
        ssql = ssql & vbCrLf & " ,Posizione4 nvarchar (255)  NULL"
        ssql = ssql & vbCrLf & " ,descrizione4 nvarchar (255)  NULL"
        ssql = ssql & vbCrLf & " ,Posizione5 nvarchar (255)  NULL"
        ssql = ssql & vbCrLf & " ,descrizione5 nvarchar (255)  NULL"
        ssql = ssql & vbCrLf & " ,IdGruppi nvarchar (255)  NULL"
        ssql = ssql & vbCrLf & " ,Descrizione nvarchar (255)  NULL"
        ssql = ssql & vbCrLf & " ,IdGruppo int NULL"
        ssql = ssql & vbCrLf & " )"

        cn_Synchro.Execute(ssql)


        ssql = "CREATE TABLE  ClassificazioneBilanciStatiConti("
        ssql = ssql & vbCrLf & " IdAutonumber int NOT NULL  IDENTITY(1,1) "
        ' Idgruppo is int, the same type as ClassificazioneBilanciStati.IdGruppo, so equality
        ' joins between the two compare without conversion.
        ssql = ssql & vbCrLf & " ,Idgruppo int NULL"
        ssql = ssql & vbCrLf & " ,IdCollega int NULL"
        ssql = ssql & vbCrLf & " )"

        cn_Synchro.Execute(ssql)


        ssql = "CREATE TABLE  ClientiAnticipoFatture("
        ssql = ssql & vbCrLf & " ID int NOT NULL  IDENTITY(1,1) "
        ssql = ssql & vbCrLf & " ,IdScadenziario int NULL"
        ssql = ssql & vbCrLf & " ,IdFornitore int NULL"
        ssql = ssql & vbCrLf & " ,NumeroFattura nvarchar (50)  NULL"
        ssql = ssql & vbCrLf & " ,DataFattura smalldatetime NULL"
        ' NRrate is real, an approximate single-precision number of about seven significant
        ' digits, while RataNr is smallint, a whole number from -32768 to 32767.
        ssql = ssql & vbCrLf & " ,NRrate real NULL"
        ssql = ssql & vbCrLf & " ,RataNr smallint NULL"
        ssql = ssql & vbCrLf & " ,DataEmissione smalldatetime NULL"
        ssql = ssql & vbCrLf & " ,DataPresentazione smalldatetime NULL"
        ssql = ssql & vbCrLf & " ,DataScadenza smalldatetime NULL"
        ssql = ssql & vbCrLf & " ,ImportoPagamento Decimal (18,2) NULL "
        ssql = ssql & vbCrLf & " ,IDBanca int NULL"
        ' ABI is nvarchar(8) and CAB nvarchar(6) here and in ClientiFattureAnticipate,
        ' ClientiRiba, ClientiRibaEmesse and contatti. SQL Server rejects an insert whose text
        ' exceeds the column size, so copying between these tables works only while the sizes stay
        ' equal.
        ssql = ssql & vbCrLf & " ,ABI nvarChar(8) NULL"
        ssql = ssql & vbCrLf & " ,CAB nvarChar (6)  NULL"
        ssql = ssql & vbCrLf & " ,idTransazione int NULL"
        ' Pagato, Presentata and Emetti are NOT NULL with default 0 here. An insert that omits
        ' Pagato stores 0, which differs from the nullable copies in ClientiRiba.
        ssql = ssql & vbCrLf & " ,Pagato bit NOT NULL  DEFAULT (0)"
        ssql = ssql & vbCrLf & " ,Presentata bit NOT NULL  DEFAULT (0)"
        ssql = ssql & vbCrLf & " ,Note Nvarchar(Max) NULL"
        ssql = ssql & vbCrLf & " ,NumeroRiba int NULL"
        ssql = ssql & vbCrLf & " ,Emetti bit NOT NULL  DEFAULT (0)"
        ssql = ssql & vbCrLf & " )"

        cn_Synchro.Execute(ssql)


        ssql = "CREATE TABLE  ClientiCrediti("
        ssql = ssql & vbCrLf & " IdDebito int NOT NULL  IDENTITY(1,1) "
        ssql = ssql & vbCrLf & " ,IDFornitore int NULL"
        ssql = ssql & vbCrLf & " ,DataEmissione smalldatetime NULL"
        ssql = ssql & vbCrLf & " ,ImportoDebito Decimal (18,2) NULL "
        ssql = ssql & vbCrLf & " ,Descrizione nvarchar (50)  NULL"
        ssql = ssql & vbCrLf & " ,IdPagamento int NULL"
        ssql = ssql & vbCrLf & " ,IDBanca int NULL"
        ssql = ssql & vbCrLf & " ,idProgettoRendiconto int NULL"
        ssql = ssql & vbCrLf & " ,idTransazione int NULL"
        ssql = ssql & vbCrLf & " ,idsede int NULL"
        ssql = ssql & vbCrLf & " ,DataRegistrazione smalldatetime NULL"
        ssql = ssql & vbCrLf & " ,numerofattura nvarchar (50)  NULL"
        ssql = ssql & vbCrLf & " ,riba bit NOT NULL  DEFAULT (0)"
        ssql = ssql & vbCrLf & " ,Presentata bit NOT NULL  DEFAULT (0)"
        ssql = ssql & vbCrLf & " ,Bloccata bit NOT NULL  DEFAULT (0)"
        ssql = ssql & vbCrLf & " ,IdValuta int NULL"
        ' ImportoDebitoVal and TassoC sit alongside IdValuta. TassoC keeps four decimals, so
        ' 1.23456 is stored as 1.2346, while the amounts keep two.
        ssql = ssql & vbCrLf & " ,ImportoDebitoVal decimal(18,2) NULL"
        ssql = ssql & vbCrLf & " ,TassoC decimal(18,4) NULL"
        ssql = ssql & vbCrLf & " )"

        cn_Synchro.Execute(ssql)


        ssql = "CREATE TABLE  ClientiFattureAnticipate("
        ssql = ssql & vbCrLf & " IdAutonumber int NOT NULL  IDENTITY(1,1) "
        ssql = ssql & vbCrLf & " ,NumeroDistinta int NULL"
        ssql = ssql & vbCrLf & " ,dataDistinta smalldatetime NULL"
        ssql = ssql & vbCrLf & " ,MioABI nvarChar(8)  NULL"
        ssql = ssql & vbCrLf & " ,MioCAB nvarChar (6)  NULL"
        ssql = ssql & vbCrLf & " ,MioCCORRENTE nvarchar (30)  NULL"
        ' char(1) is fixed length: an empty string is stored as a single space. The same goes for
        ' Cin below, unlike the variable-length nvarchar columns around it.
        ssql = ssql & vbCrLf & " ,Miocin char (1)  NULL"
        ssql = ssql & vbCrLf & " ,CodiceSia nvarchar (5)  NULL"
        ssql = ssql & vbCrLf & " ,NumeroRiba int NULL"
        ssql = ssql & vbCrLf & " ,IdFornitore int NULL"
        ' NumeroFattura is int here but nvarchar(50) in ClientiAnticipoFatture and ClientiRiba.
        ' Copying across converts '123' to 123, but a value such as 'A/12' raises a conversion
        ' error.
        ssql = ssql & vbCrLf & " ,NumeroFattura int NULL"
        ssql = ssql & vbCrLf & " ,DataFattura smalldatetime NULL"
        ssql = ssql & vbCrLf & " ,DataScadenza smalldatetime NULL"
        ssql = ssql & vbCrLf & " ,ImportoRiba Decimal (18,2) NULL "
        ssql = ssql & vbCrLf & " ,ABI nvarChar(8)  NULL"
        ssql = ssql & vbCrLf & " ,CAB nvarChar (6)  NULL"
        ssql = ssql & vbCrLf & " ,CCORRENTE nvarchar (30)  NULL"
        ssql = ssql & vbCrLf & " ,Cin char (1)  NULL"
        ssql = ssql & vbCrLf & " ,Banca nvarchar (100)  NULL"
        ' NFatture is a 500-character text, separate from the int NumeroFattura above it.
        ssql = ssql & vbCrLf & " ,NFatture nvarchar (500)  NULL"
        ssql = ssql & vbCrLf & " ,idBancaSbf int NULL"
        ssql = ssql & vbCrLf & " )"

        cn_Synchro.Execute(ssql)


        ssql = "CREATE TABLE  ClientiImpegniContatore("
        ssql = ssql & vbCrLf & " IDAutonumber int NOT NULL  IDENTITY(1,1) "
        ssql = ssql & vbCrLf & " ,Anno int NULL"
        ' decimal (18,0) keeps only whole numbers up to eighteen digits. A value of 1.5 written
        ' here is stored as 2.
        ssql = ssql & vbCrLf & " ,Contatore decimal (18,0)  NULL"
        ssql = ssql & vbCrLf & " )"

        cn_Synchro.Execute(ssql)


        ssql = "CREATE TABLE  ClientiImpegniProgetti("
        ssql = ssql & vbCrLf & " IDAutonumber int NOT NULL  IDENTITY(1,1) "
        ' IDImpegno is decimal (18,0) in ClientiImpegniProgetti, ClientiImpegniProgettiTesta and
        ' ClientiImpegniSpesi, and so is ClientiImpegniContatore.Contatore. Joins on it need no
        ' type conversion.
        ssql = ssql & vbCrLf & " ,IDImpegno decimal (18,0)  NULL"
        ssql = ssql & vbCrLf & " ,Descrizione nvarchar (255)  NULL"
        ssql = ssql & vbCrLf & " ,IDConto int NULL"
        ssql = ssql & vbCrLf & " ,IDAttivita int NULL"
        ssql = ssql & vbCrLf & " ,IDGeoProvenienza int NULL"
        ' NOT NULL with DEFAULT (0) means an insert that omits Imponibile stores 0.00. An insert
        ' that passes NULL explicitly fails.
        ssql = ssql & vbCrLf & " ,Imponibile DECIMAL (18,2)  NOT NULL  DEFAULT (0)"
        ssql = ssql & vbCrLf & " ,IdTraIva int NULL"
        ssql = ssql & vbCrLf & " ,DataScadenza smalldatetime NULL"
        ssql = ssql & vbCrLf & " ,Numerotransazione int NULL"
        ssql = ssql & vbCrLf & " ,IDSede int NULL"
        ssql = ssql & vbCrLf & " )"

        cn_Synchro.Execute(ssql)


        ssql = "CREATE TABLE  ClientiImpegniProgettiTesta("
        ssql = ssql & vbCrLf & " IDAutonumber int NOT NULL  IDENTITY(1,1) "
        ssql = ssql & vbCrLf & " ,IDContatto int NULL"
        ssql = ssql & vbCrLf & " ,IDImpegno decimal (18,0)  NULL"
        ssql = ssql & vbCrLf & " ,IdTraIva int NULL"
        ssql = ssql & vbCrLf & " ,IdPagamento int NULL"
        ssql = ssql & vbCrLf & " ,Descrizione nvarchar (255)  NULL"
        ssql = ssql & vbCrLf & " ,ImportoTotale DECIMAL (18,2)  NOT NULL  DEFAULT (0)"
        ssql = ssql & vbCrLf & " ,DataContratto smalldatetime NULL"
        ssql = ssql & vbCrLf & " ,NumeroContratto nvarchar (30)  NULL"
        ssql = ssql & vbCrLf & " ,NR_Ref nvarchar (15)  NULL"
        ssql = ssql & vbCrLf & " )"

        cn_Synchro.Execute(ssql)


        ssql = "CREATE TABLE  ClientiImpegniSpesi("
        ssql = ssql & vbCrLf & " IDAutonumber int NOT NULL  IDENTITY(1,1) "
        ssql = ssql & vbCrLf & " ,IDImpegno decimal (18,0)  NULL"
        ssql = ssql & vbCrLf & " ,IDTransazione int NULL"
        ssql = ssql & vbCrLf & " ,Descrizione nvarchar (255)  NULL"
        ssql = ssql & vbCrLf & " ,DataAcquisto smalldatetime NULL"
        ssql = ssql & vbCrLf & " ,IDAttivita int NULL"
        ssql = ssql & vbCrLf & " ,IDGeoProvenienza int NULL"
        ssql = ssql & vbCrLf & " ,IDConto int NULL"
        ssql = ssql & vbCrLf & " ,IdTraIva int NULL"
        ssql = ssql & vbCrLf & " ,Imponibile DECIMAL (18,2)  NOT NULL  DEFAULT (0)"
        ssql = ssql & vbCrLf & " ,NR_Ref nvarchar (15)  NULL"
        ' IDImpegnoDettaglio uses the same decimal (18,0) type as IDImpegno.
        ssql = ssql & vbCrLf & " ,IDImpegnoDettaglio decimal (18,0)  NULL"
        ssql = ssql & vbCrLf & " ,Iva DECIMAL (18,2)  NOT NULL  DEFAULT (0)"
        ssql = ssql & vbCrLf & " ,IdValuta int NULL"
        ' Iva and ImponibileValuta follow the same NOT NULL default-zero rule as Imponibile, so
        ' the three amounts are never NULL in this table.
        ssql = ssql & vbCrLf & " ,ImponibileValuta DECIMAL (18,2)  NOT NULL  DEFAULT (0)"
        ssql = ssql & vbCrLf & " )"

        cn_Synchro.Execute(ssql)


        ssql = "CREATE TABLE  ClientiIncassi("
        ssql = ssql & vbCrLf & " ID int NOT NULL  IDENTITY(1,1) "
        ssql = ssql & vbCrLf & " ,IdDebito int NULL"
        ssql = ssql & vbCrLf & " ,IdFornitore int NULL"
        ssql = ssql & vbCrLf & " ,NRrate real NULL"
        ssql = ssql & vbCrLf & " ,RataNr smallint NULL"
        ssql = ssql & vbCrLf & " ,IdData smalldatetime NULL"
        ssql = ssql & vbCrLf & " ,DataPagamento smalldatetime NULL"
        ssql = ssql & vbCrLf & " ,ImportoPagamento Decimal (18,2) NULL "
        ssql = ssql & vbCrLf & " ,Note Nvarchar(Max) NULL"
        ssql = ssql & vbCrLf & " ,IDPagamento int NULL"
        ssql = ssql & vbCrLf & " ,IDBanca int NULL"
        ' Pagato is a nullable bit without a default, so it can be true, false or NULL. Riba,
        ' Bloccata, Presentata and Seleziona below are NOT NULL with default 0 and are only ever
        ' true or false.
        ssql = ssql & vbCrLf & " ,Pagato bit NULL"
        ssql = ssql & vbCrLf & " ,DataPagato smalldatetime NULL"
        ssql = ssql & vbCrLf & " ,ImportoPagato Decimal (18,2) NULL "
        ssql = ssql & vbCrLf & " ,idprogettoRendiconto int NULL"
        ssql = ssql & vbCrLf & " ,idTransazione int NULL"
        ssql = ssql & vbCrLf & " ,idsede int NULL"
        ssql = ssql & vbCrLf & " ,Riba bit NOT NULL  DEFAULT (0)"
        ssql = ssql & vbCrLf & " ,Bloccata bit NOT NULL  DEFAULT (0)"
        ssql = ssql & vbCrLf & " ,Presentata bit NOT NULL  DEFAULT (0)"
        ssql = ssql & vbCrLf & " ,numerofattura nvarchar (50)  NULL"
        ' DEFAULT ('0') converts the string to bit 0, the same result as DEFAULT (0).
        ssql = ssql & vbCrLf & " ,Seleziona bit NOT NULL  DEFAULT ('0')"
        ssql = ssql & vbCrLf & " ,IdValuta int NULL"
        ssql = ssql & vbCrLf & " ,ImportoPagamentoVal decimal(18,2) NULL"
        ssql = ssql & vbCrLf & " ,ImportoPagatoVal decimal(18,2) NULL"
        ssql = ssql & vbCrLf & " ,TassoC decimal(18,4) NULL"
        ssql = ssql & vbCrLf & " )"

        cn_Synchro.Execute(ssql)


        ssql = "CREATE TABLE  ClientiRateIncassi("
        ssql = ssql & vbCrLf & " ID int NOT NULL  IDENTITY(1,1) "
        ' IdRata and IdDebito are plain int columns without foreign keys, so the database does not
        ' check that they match rows in other tables.
        ssql = ssql & vbCrLf & " ,IdRata int NULL"
        ssql = ssql & vbCrLf & " ,IdDebito int NULL"
        ssql = ssql & vbCrLf & " ,IdTransazione int NULL"
        ssql = ssql & vbCrLf & " ,IdFornitore int NULL"
        ssql = ssql & vbCrLf & " ,DataPagato smalldatetime NULL"
        ssql = ssql & vbCrLf & " ,ImportoPagato Decimal (18,2) NULL "
        ssql = ssql & vbCrLf & " ,IDBanca int NULL"
        ssql = ssql & vbCrLf & " ,IdValuta int NULL"
        ssql = ssql & vbCrLf & " ,ImportoPagatoVal decimal(18,2) NULL"
        ssql = ssql & vbCrLf & " ,TassoC decimal(18,4) NULL"
        ssql = ssql & vbCrLf & " )"

        cn_Synchro.Execute(ssql)


        ssql = "CREATE TABLE  ClientiRiba("
        ' The column list matches ClientiAnticipoFatture, but Pagato, Presentata and Emetti here
        ' are nullable with no default. An insert omitting them stores NULL here where
        ' ClientiAnticipoFatture would store 0.
        ssql = ssql & vbCrLf & " ID int NOT NULL  IDENTITY(1,1) "
        ssql = ssql & vbCrLf & " ,IdScadenziario int NULL"
        ssql = ssql & vbCrLf & " ,IdFornitore int NULL"
        ssql = ssql & vbCrLf & " ,NumeroFattura nvarchar (50)  NULL"
        ssql = ssql & vbCrLf & " ,DataFattura smalldatetime NULL"
        ssql = ssql & vbCrLf & " ,NRrate real NULL"
        ssql = ssql & vbCrLf & " ,RataNr smallint NULL"
        ssql = ssql & vbCrLf & " ,DataEmissione smalldatetime NULL"
        ssql = ssql & vbCrLf & " ,DataPresentazione smalldatetime NULL"
        ssql = ssql & vbCrLf & " ,DataScadenza smalldatetime NULL"
        ssql = ssql & vbCrLf & " ,ImportoPagamento Decimal (18,2) NULL "
        ssql = ssql & vbCrLf & " ,IDBanca int NULL"
        ssql = ssql & vbCrLf & " ,ABI nvarChar(8) NULL"
        ssql = ssql & vbCrLf & " ,CAB nvarChar (6)  NULL"
        ssql = ssql & vbCrLf & " ,idTransazione int NULL"
        ssql = ssql & vbCrLf & " ,Pagato bit NULL"
        ssql = ssql & vbCrLf & " ,Presentata bit NULL"
        ssql = ssql & vbCrLf & " ,Note Nvarchar(Max) NULL"
        ssql = ssql & vbCrLf & " ,NumeroRiba int NULL"
        ssql = ssql & vbCrLf & " ,Emetti bit NULL"
        ssql = ssql & vbCrLf & " )"

        cn_Synchro.Execute(ssql)


        ssql = "CREATE TABLE  ClientiRibaEmesse("
        ssql = ssql & vbCrLf & " IdAutonumber int NOT NULL  IDENTITY(1,1) "
        ' IdRiba cannot be NULL. When omitted it becomes 0, so 0 is what rows inserted without it
        ' will carry.
        ssql = ssql & vbCrLf & " ,IdRiba int NOT NULL  DEFAULT (0)"
        ssql = ssql & vbCrLf & " ,IdContatto int NULL"
        ' Blank, TipoRecord, Causale and Segno are fixed-length char columns. Shorter values are
        ' padded with spaces to 1, 2, 5 and 1 characters.
        ssql = ssql & vbCrLf & " ,Blank char (1)  NULL"
        ssql = ssql & vbCrLf & " ,TipoRecord char (2)  NULL"
        ssql = ssql & vbCrLf & " ,IdprogrDistinta int NULL"
        ssql = ssql & vbCrLf & " ,DataPagamento smalldatetime NULL"
        ssql = ssql & vbCrLf & " ,Causale char (5)  NULL"
        ssql = ssql & vbCrLf & " ,Importo Decimal (18,2) NULL "
        ssql = ssql & vbCrLf & " ,Segno char (1)  NULL"
        ssql = ssql & vbCrLf & " ,ABI nvarChar(8)  NULL"
        ssql = ssql & vbCrLf & " ,CAB nvarChar (6)  NULL"
        ' CCorrente is char(30), so it always comes back padded to 30 characters, whereas the
        ' other tables use nvarchar(30). Equality comparisons in SQL Server ignore trailing
        ' spaces, but string concatenation keeps them.
        ssql = ssql & vbCrLf & " ,CCorrente char (30)  NULL"
        ssql = ssql & vbCrLf & " )"

        cn_Synchro.Execute(ssql)


        ssql = "CREATE TABLE  CodiceRegione("
        ' A smallint identity runs from 1 up to 32767. The insert after that overflows and fails.
        ssql = ssql & vbCrLf & " IdRegione smallint NOT NULL  IDENTITY(1,1) "
        ssql = ssql & vbCrLf & " ,Regione nvarchar (50)  NULL"
        ssql = ssql & vbCrLf & " )"

        cn_Synchro.Execute(ssql)


        ssql = "CREATE TABLE  CodiciTrattPercipienti("
        ssql = ssql & vbCrLf & " idautonumber int NOT NULL  IDENTITY(1,1) "
        ssql = ssql & vbCrLf & " ,Descrizione nvarchar (50)  NULL"
        ssql = ssql & vbCrLf & " ,CodTributo nvarchar (4)  NULL"
        ssql = ssql & vbCrLf & " ,CodQuadro770 nvarchar (4)  NULL"
        ssql = ssql & vbCrLf & " ,TipoCompenso nvarchar (35)  NULL"
        ' PercImponibile, PercentualeRA and the int and bit columns below are all NOT NULL with
        ' default 0. A row inserted with only Descrizione gets zeros in every one of them.
        ssql = ssql & vbCrLf & " ,PercImponibile DECIMAL (18,2)  NOT NULL  DEFAULT (0)"
        ssql = ssql & vbCrLf & " ,PercentualeRA DECIMAL (18,2)  NOT NULL  DEFAULT (0)"
        ssql = ssql & vbCrLf & " ,Causale770 nvarchar (1)  NULL"
        ssql = ssql & vbCrLf & " ,TipoIVA int NOT NULL  DEFAULT (0)"
        ssql = ssql & vbCrLf & " ,ConvenzioniInternApplicabile bit NOT NULL  DEFAULT (0)"
        ssql = ssql & vbCrLf & " ,IdContoNaturaCompenso int NOT NULL  DEFAULT (0)"
        ssql = ssql & vbCrLf & " ,IdContoRitenuta int NOT NULL  DEFAULT (0)"
        ssql = ssql & vbCrLf & " )"

        cn_Synchro.Execute(ssql)


        ssql = "CREATE TABLE  CodiciTrattPrevidenza("
        ssql = ssql & vbCrLf & " idautonumber int NOT NULL  IDENTITY(1,1) "
        ssql = ssql & vbCrLf & " ,Descrizione nvarchar (50)  NULL"
        ssql = ssql & vbCrLf & " ,CodTributo nvarchar (4)  NULL"
        ssql = ssql & vbCrLf & " ,CodQuadro770 nvarchar (4)  NULL"
        ssql = ssql & vbCrLf & " ,TipoCompenso nvarchar (35)  NULL"
        ssql = ssql & vbCrLf & " ,PercImponibile DECIMAL (18,2)  NOT NULL  DEFAULT (0)"
        ' Same layout as CodiciTrattPercipienti but with PercPrev and a single IdContoPrevidenza
        ' in place of PercentualeRA, ConvenzioniInternApplicabile and the two Id accounts.
        ssql = ssql & vbCrLf & " ,PercPrev DECIMAL (18,2)  NOT NULL  DEFAULT (0)"
        ssql = ssql & vbCrLf & " ,Causale770 nvarchar (1)  NULL"
        ssql = ssql & vbCrLf & " ,TipoIVA int NOT NULL  DEFAULT (0)"
        ssql = ssql & vbCrLf & " ,IdContoPrevidenza int NOT NULL  DEFAULT (0)"
        ssql = ssql & vbCrLf & " )"

        cn_Synchro.Execute(ssql)


        ssql = "CREATE TABLE  CodiciTributo("
        ' IdTributo has no IDENTITY, so every insert must supply it. As float it is approximate,
        ' but whole numbers up to 2^53 are stored exactly, so equality lookups on integral codes
        ' still match.
        ssql = ssql & vbCrLf & " IdTributo float NOT NULL"
        ssql = ssql & vbCrLf & " ,Descrizione nvarchar (255)  NULL"
        ssql = ssql & vbCrLf & " )"

        cn_Synchro.Execute(ssql)


        ssql = "CREATE TABLE  comuni("
        ssql = ssql & vbCrLf & " DES_COMUNE nvarchar (50)  NULL"
        ssql = ssql & vbCrLf & " ,DES_PROVIN nvarchar (2)  NULL"
        ' COD_CAP is int, so text with leading zeros such as '00100' is stored and read back as
        ' 100. contatti.CAP is nvarchar(20) and keeps the text as written.
        ssql = ssql & vbCrLf & " ,COD_CAP int NULL"
        ssql = ssql & vbCrLf & " ,IdStato int NULL"
        ' IdAutoNumber is the fifth column here. The identity works the same wherever it sits in
        ' the list.
        ssql = ssql & vbCrLf & " ,IdAutoNumber int NOT NULL  IDENTITY(1,1) "
        ssql = ssql & vbCrLf & " ,ComodoAutoNumberSede int NULL"
        ssql = ssql & vbCrLf & " ,idSedeLocale int NULL"
        ssql = ssql & vbCrLf & " )"

        cn_Synchro.Execute(ssql)


        ssql = "CREATE TABLE  CondizioniPagamento("
        ssql = ssql & vbCrLf & " IDPagamento int NOT NULL  IDENTITY(1,1) "
        ssql = ssql & vbCrLf & " ,Descrizione nvarchar (50)  NULL"
        ' NRrate is nvarchar(50) here but real in the Clienti tables. Arithmetic or joins between
        ' them need an explicit conversion, which fails on non-numeric text.
        ssql = ssql & vbCrLf & " ,NRrate nvarchar (50)  NULL"
        ssql = ssql & vbCrLf & " ,IDDecorrenza int NULL"
        ' Twelve numbered int columns Scadenza1 to Scadenza12 are followed by Oltre12, a smallint.
        ssql = ssql & vbCrLf & " ,Scadenza1 int NULL"
        ssql = ssql & vbCrLf & " ,Scadenza2 int NULL"
        ssql = ssql & vbCrLf & " ,Scadenza3 int NULL"
        ssql = ssql & vbCrLf & " ,Scadenza4 int NULL"
        ssql = ssql & vbCrLf & " ,Scadenza5 int NULL"
        ssql = ssql & vbCrLf & " ,Scadenza6 int NULL"
        ssql = ssql & vbCrLf & " ,Scadenza7 int NULL"
        ssql = ssql & vbCrLf & " ,Scadenza8 int NULL"
        ssql = ssql & vbCrLf & " ,Scadenza9 int NULL"
        ssql = ssql & vbCrLf & " ,Scadenza10 int NULL"
        ssql = ssql & vbCrLf & " ,Scadenza11 int NULL"
        ssql = ssql & vbCrLf & " ,Scadenza12 int NULL"
        ssql = ssql & vbCrLf & " ,Oltre12 smallint NULL"
        ssql = ssql & vbCrLf & " ,IdTipoRimessa int NULL"
        ssql = ssql & vbCrLf & " ,ComodoAutoNumberSede int NULL"
        ssql = ssql & vbCrLf & " ,idsedelocale int NULL"
        ' RataAnticipo defaults to 0.00 and cannot be NULL.
        ssql = ssql & vbCrLf & " ,RataAnticipo DECIMAL (18,2)  NOT NULL  DEFAULT (0)"
        ssql = ssql & vbCrLf & " )"

        cn_Synchro.Execute(ssql)


        ssql = "CREATE TABLE  CondizioniPagamentoDecorrenza("
        ssql = ssql & vbCrLf & " IDDecorrenza int NOT NULL  IDENTITY(1,1) "
        ssql = ssql & vbCrLf & " ,Descrizione nvarchar (50)  NULL"
        ' The four GiornoScadenza columns are real (approximate), while mese1 to mese3 are
        ' whole-number int.
        ssql = ssql & vbCrLf & " ,GiornoScadenza real NULL"
        ssql = ssql & vbCrLf & " ,GiornoScadenza1 real NULL"
        ssql = ssql & vbCrLf & " ,GiornoScadenza2 real NULL"
        ssql = ssql & vbCrLf & " ,GiornoScadenza3 real NULL"
        ssql = ssql & vbCrLf & " ,ComodoAutoNumberSede int NULL"
        ssql = ssql & vbCrLf & " ,idsedelocale int NULL"
        ssql = ssql & vbCrLf & " ,mese1 int NULL"
        ssql = ssql & vbCrLf & " ,mese2 int NULL"
        ssql = ssql & vbCrLf & " ,mese3 int NULL"
        ssql = ssql & vbCrLf & " )"

        cn_Synchro.Execute(ssql)


        ssql = "CREATE TABLE  CondizioniPagamentoTipoIncasso("
        ssql = ssql & vbCrLf & " IdTipoRimessa int NOT NULL  IDENTITY(1,1) "
        ssql = ssql & vbCrLf & " ,Descrizione nvarchar (50)  NULL"
        ssql = ssql & vbCrLf & " ,ComodoAutoNumberSede int NULL"
        ssql = ssql & vbCrLf & " ,idsedelocale int NULL"
        ssql = ssql & vbCrLf & " )"

        cn_Synchro.Execute(ssql)


        ssql = "CREATE TABLE  contatoreND("
        ssql = ssql & vbCrLf & " Id int NOT NULL  IDENTITY(1,1) "
        ' Contatore is int here but Decimal (18,2) in contatorepd, so the two counter tables hold
        ' different kinds of values.
        ssql = ssql & vbCrLf & " ,Contatore int NULL"
        ssql = ssql & vbCrLf & " ,IdDate datetime NULL"
        ssql = ssql & vbCrLf & " ,Descrizione nvarchar (100)  NULL"
        ssql = ssql & vbCrLf & " ,ComodoAutoNumberSede int NULL"
        ssql = ssql & vbCrLf & " ,idSedeLocale int NULL"
        ssql = ssql & vbCrLf & " ,Anno int NULL"
        ssql = ssql & vbCrLf & " )"

        cn_Synchro.Execute(ssql)


        ssql = "CREATE TABLE  contatorepd("
        ssql = ssql & vbCrLf & " Id int NOT NULL  IDENTITY(1,1) "
        ssql = ssql & vbCrLf & " ,Contatore Decimal (18,2) NULL "
        ssql = ssql & vbCrLf & " ,IdDate datetime NULL"
        ssql = ssql & vbCrLf & " ,Descrizione nvarchar (100)  NULL"
        ssql = ssql & vbCrLf & " ,IdDataInvio datetime NULL"
        ssql = ssql & vbCrLf & " ,ComodoAutoNumberSede int NULL"
        ssql = ssql & vbCrLf & " ,idSedeLocale int NULL"
        ssql = ssql & vbCrLf & " ,IdDataRiepilogativo datetime NULL"
        ssql = ssql & vbCrLf & " ,Liquidazione int NULL"
        ssql = ssql & vbCrLf & " ,UltimaPaginaLgg int NULL"
        ssql = ssql & vbCrLf & " ,UltimaDataLgg datetime NULL"
        ssql = ssql & vbCrLf & " ,UltimoProgrLgg int NULL"
        ' TotaleDare and TotaleAvere are int. A decimal such as 10.75 written into them is
        ' truncated to 10.
        ssql = ssql & vbCrLf & " ,TotaleDare int NULL"
        ssql = ssql & vbCrLf & " ,TotaleAvere int NULL"
        ssql = ssql & vbCrLf & " )"

        cn_Synchro.Execute(ssql)


        ssql = "CREATE TABLE  ContattiRaggruppa ("
        ' This statement uses trailing commas and puts IDENTITY before NOT NULL, which SQL Server
        ' accepts the same way. idCancella and IdNuovo are NOT NULL with no default, so every
        ' insert must supply both.
        ssql = ssql & vbCrLf & " ID   int  IDENTITY(1,1) NOT NULL,"
        ssql = ssql & vbCrLf & " idCancella  Int Not Null,"
        ssql = ssql & vbCrLf & " IdNuovo  Int Not Null "
        ssql = ssql & vbCrLf & ")"

        cn_Synchro.Execute(ssql)


        ' The leading space before CREATE is ignored. BadgeNuovo is required while BadgeCancella
        ' may be NULL, and both are nvarchar(20) like contatti.Badge.
        ssql = " CREATE TABLE ContattiRaggruppaBadge ("
        ssql = ssql & vbCrLf & " ID int IDENTITY(1,1) NOT NULL"
        ssql = ssql & vbCrLf & " , BadgeCancella NVarChar(20) NULL"
        ssql = ssql & vbCrLf & " , BadgeNuovo  NVarChar(20) NOT NULL"
        ssql = ssql & vbCrLf & " ) "

        cn_Synchro.Execute(ssql)


        ssql = "CREATE TABLE  contatti("
        ' IdContatto is a separate nullable int next to the IdAutoNumber identity. Nothing here
        ' links the two or makes IdContatto unique.
        ssql = ssql & vbCrLf & " IdAutoNumber int NOT NULL  IDENTITY(1,1) "
        ssql = ssql & vbCrLf & " ,IdContatto int NULL"
        ' NomeSocietà and Città are accented identifiers, which SQL Server accepts. Queries must
        ' use the same spelling with the accent.
        ssql = ssql & vbCrLf & " ,NomeSocietà nvarchar (50)  NULL"
        ssql = ssql & vbCrLf & " ,Indirizzo nvarchar (255)  NULL"
        ssql = ssql & vbCrLf & " ,Città nvarchar (50)  NULL"
        ssql = ssql & vbCrLf & " ,StatoOProvincia nvarchar (20)  NULL"
        ssql = ssql & vbCrLf & " ,CAP nvarchar (20)  NULL"
        ssql = ssql & vbCrLf & " ,IdStato int NULL"
        ssql = ssql & vbCrLf & " ,IdTipoAnagrafica int NULL"
        ssql = ssql & vbCrLf & " ,IdSede int NULL"
        ssql = ssql & vbCrLf & " ,idpagamento int NULL"
        ssql = ssql & vbCrLf & " ,TelefonoUfficio nvarchar (30)  NULL"
        ssql = ssql & vbCrLf & " ,NumeroFax nvarchar (30)  NULL"
        ssql = ssql & vbCrLf & " ,IndirizzoPostaElettronica nvarchar (50)  NULL"
        ssql = ssql & vbCrLf & " ,ChiamatoDa nvarchar (50)  NULL"
        ssql = ssql & vbCrLf & " ,Note Nvarchar(Max) NULL"
        ssql = ssql & vbCrLf & " ,Settore1 nvarchar (50)  NULL"
        ssql = ssql & vbCrLf & " ,Settore2 nvarchar (50)  NULL"
        ssql = ssql & vbCrLf & " ,Settore3 nvarchar (50)  NULL"
        ssql = ssql & vbCrLf & " ,Natoa nvarchar (35)  NULL"
        ssql = ssql & vbCrLf & " ,ProvinciaNascita nvarchar (2)  NULL"
        ssql = ssql & vbCrLf & " ,Il datetime NULL"
        ssql = ssql & vbCrLf & " ,Codicefiscale nvarchar (16)  NULL"
        ssql = ssql & vbCrLf & " ,PartitaIva nvarchar (13)  NULL"
        ' These four are float, an approximate type. Sums of them can differ from the exact
        ' decimal amounts used in the Clienti tables.
        ssql = ssql & vbCrLf & " ,ImpHConsulente float   NULL"
        ssql = ssql & vbCrLf & " ,ImportoMensile float   NULL"
        ssql = ssql & vbCrLf & " ,ProvvigioniPM float   NULL"
        ssql = ssql & vbCrLf & " ,ProvvigioniADV float   NULL"
        ssql = ssql & vbCrLf & " ,DataInContr datetime NULL"
        ssql = ssql & vbCrLf & " ,DataScaContr datetime NULL"
        ssql = ssql & vbCrLf & " ,ComodoAutoNumberSede int NULL"
        ssql = ssql & vbCrLf & " ,idSedeLocale int NULL"
        ssql = ssql & vbCrLf & " ,IdGruppo int NULL"
        ' cin, Iban, Swift, Bic, Banca, Sportello and Intestatario are varchar, not nvarchar.
        ' Characters outside the database code page are stored as '?'.
        ssql = ssql & vbCrLf & " ,cin varchar (5)  NULL"
        ssql = ssql & vbCrLf & " ,Iban varchar (50)  NULL"
        ssql = ssql & vbCrLf & " ,Swift varchar (50)  NULL"
        ssql = ssql & vbCrLf & " ,Bic varchar (12)  NULL"
        ssql = ssql & vbCrLf & " ,ABI nvarChar(8) NULL"
        ssql = ssql & vbCrLf & " ,CAB nvarChar (6) NULL"
        ssql = ssql & vbCrLf & " ,CCORRENTE nvarchar (30)  NULL"
        ssql = ssql & vbCrLf & " ,Banca varchar (100)  NULL"
        ssql = ssql & vbCrLf & " ,Sportello varchar (100)  NULL"
        ssql = ssql & vbCrLf & " ,Intestatario varchar (50)  NULL"
        ssql = ssql & vbCrLf & " ,Mnemo nvarchar (50)  NULL"
        ssql = ssql & vbCrLf & " ,Sesso nvarchar (1)  NULL"
        ssql = ssql & vbCrLf & " ,Badge nvarchar (20)  NULL"
        ssql = ssql & vbCrLf & " ,Sito nvarchar (255)  NULL"
        ' DEFAULT '0' without parentheses is also valid, so Chiuso is false unless set. Sel and
        ' I_Proj below are nullable with no default and start as NULL.
        ssql = ssql & vbCrLf & " ,Chiuso Bit Not  NULL Default '0'"
        ssql = ssql & vbCrLf & " ,ID_Card Nvarchar(20) Null"
        ssql = ssql & vbCrLf & " ,ID_NSSF Nvarchar(20) Null"
        ssql = ssql & vbCrLf & " ,ID_WHI Nvarchar(20) Null"
        ssql = ssql & vbCrLf & " ,Sel Bit Null"
        ssql = ssql & vbCrLf & " ,I_Proj Bit Null"
        ssql = ssql & vbCrLf & " )"

        cn_Synchro.Execute(ssql)


        ssql = "CREATE TABLE  contattidaelenco("
        ssql = ssql & vbCrLf & " IDFunzione int NOT NULL  IDENTITY(1,1) "
        ssql = ssql & vbCrLf & " ,IDContatto int NULL"
        ssql = ssql & vbCrLf & " ,TelefonoUfficio nvarchar (30)  NULL"
        ssql = ssql & vbCrLf & " ,TelefonoCellulare nvarchar (30)  NULL"
        ssql = ssql & vbCrLf & " ,NumeroFax nvarchar (30)  NULL"
        ssql = ssql & vbCrLf & " ,IndirizzoPostaElettronica nvarchar (50)  NULL"
        ssql = ssql & vbCrLf & " ,Nome nvarchar (50)  NULL"
        ssql = ssql & vbCrLf & " ,Cognome nvarchar (50)  NULL"
        ssql = ssql & vbCrLf & " ,Funzione nvarchar (50)  NULL"
        ' ChiamatoDa is int here but nvarchar (50) in contatti, so the two columns are not
        ' interchangeable without conversion.
        ssql = ssql & vbCrLf & " ,ChiamatoDa int NULL"
        ssql = ssql & vbCrLf & " ,Note Nvarchar(Max) NULL"
        ssql = ssql & vbCrLf & " ,ComodoAutoNumberSede int NULL"
        ssql = ssql & vbCrLf & " ,idSedeLocale int NULL"
        ssql = ssql & vbCrLf & " )"

        cn_Synchro.Execute(ssql)


        ssql = "CREATE TABLE  contattiIndAmm("
        ' contattiIndAmm and contattiIndSped below share an identical column list. A change meant
        ' for both must be made in both statements.
        ssql = ssql & vbCrLf & " IdAutoNumber int NOT NULL  IDENTITY(1,1) "
        ssql = ssql & vbCrLf & " ,NomeSocietà nvarchar (50)  NULL"
        ssql = ssql & vbCrLf & " ,Indirizzo nvarchar (255)  NULL"
        ssql = ssql & vbCrLf & " ,Città nvarchar (50)  NULL"
        ssql = ssql & vbCrLf & " ,StatoOProvincia nvarchar (20)  NULL"
        ssql = ssql & vbCrLf & " ,CAP nvarchar (20)  NULL"
        ssql = ssql & vbCrLf & " ,IdStato int NULL"
        ssql = ssql & vbCrLf & " ,TelefonoUfficio nvarchar (30)  NULL"
        ssql = ssql & vbCrLf & " ,NumeroFax nvarchar (30)  NULL"
        ssql = ssql & vbCrLf & " ,IndirizzoPostaElettronica nvarchar (50)  NULL"
        ssql = ssql & vbCrLf & " ,IdContatto int NULL"
        ssql = ssql & vbCrLf & " )"

        cn_Synchro.Execute(ssql)


        ssql = "CREATE TABLE  contattiIndSped("
        ssql = ssql & vbCrLf & " IdAutoNumber int NOT NULL  IDENTITY(1,1) "
        ssql = ssql & vbCrLf & " ,NomeSocietà nvarchar (50)  NULL"
        ssql = ssql & vbCrLf & " ,Indirizzo nvarchar (255)  NULL"
        ssql = ssql & vbCrLf & " ,Città nvarchar (50)  NULL"
        ssql = ssql & vbCrLf & " ,StatoOProvincia nvarchar (20)  NULL"
        ssql = ssql & vbCrLf & " ,CAP nvarchar (20)  NULL"
        ssql = ssql & vbCrLf & " ,IdStato int NULL"
        ssql = ssql & vbCrLf & " ,TelefonoUfficio nvarchar (30)  NULL"
        ssql = ssql & vbCrLf & " ,NumeroFax nvarchar (30)  NULL"
        ssql = ssql & vbCrLf & " ,IndirizzoPostaElettronica nvarchar (50)  NULL"
        ssql = ssql & vbCrLf & " ,IdContatto int NULL"
        ssql = ssql & vbCrLf & " )"

        cn_Synchro.Execute(ssql)


        ssql = "CREATE TABLE  contattiRinnovi("
        ssql = ssql & vbCrLf & " IdAutoNumber int NOT NULL  IDENTITY(1,1) "
        ssql = ssql & vbCrLf & " ,DataContratto datetime NULL"
        ssql = ssql & vbCrLf & " ,IdContatto int NULL"
        ssql = ssql & vbCrLf & " )"

        cn_Synchro.Execute(ssql)


        ssql = "CREATE TABLE  ContattiSedi("
        ssql = ssql & vbCrLf & " idAutonumber int NOT NULL  IDENTITY(1,1) "
        ' idContatto and idSede are both required with no default, so an insert that omits either
        ' is rejected.
        ssql = ssql & vbCrLf & " ,idContatto int NOT NULL "
        ssql = ssql & vbCrLf & " ,idSede int NOT NULL "
        ssql = ssql & vbCrLf & " )"

        cn_Synchro.Execute(ssql)


        ' Leaves before label 1 so that a run without errors never enters the handler.
        Exit Sub
1:
        ' MsgBox is modal, so each failure pauses the run until the user closes the box.
        MsgBox(Err.Description)
        ' ssql still holds the statement that failed, because nothing reassigns it between the
        ' failing Execute and this call.
        SalvaInTxtComando(ssql)
        ' Resume Next continues at the statement after the one that raised the error, normally the
        ' next table's first ssql assignment. This clears the error so later failures are caught
        ' again.
        Resume Next


    End Sub


End Module
