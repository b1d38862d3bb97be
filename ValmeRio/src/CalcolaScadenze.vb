' Sets up the scheduling tables behind customer receivables and supplier payables by dropping each
' table and creating it again empty. InizializzaScadenziariCienti rebuilds three customer tables:
' credits, collections per due date, and collected installments. InizializzaScadenziariFornitori
' rebuilds five supplier tables, from debts through payment lines to the issued payment batch.
' Both build each statement in the shared sql string and run it on the connection cn. A failing
' statement is written out through SalvaInTxtComando, and the routine then goes on with the next
' step. Any data already in these tables is lost on every call.
Imports ADODB
Partial Module CalcolaScadenze


    ''' <summary>
    ''' Day and month values held at module level for other procedures of this partial module; the
    ''' two setup routines below neither read nor write them.
    ''' </summary>
    Private Giorno As Double
    Private Giorno1 As Double
    Private Giorno2 As Double
    Private Giorno3 As Double
    Private mese1 As Double
    Private mese2 As Double
    Private mese3 As Double
    Private C_Contatto As Double

    ''' <summary>
    ''' Public amount in the foreign-currency column pair; it is Decimal, unlike the Double counters
    ''' around it.
    ''' </summary>
    Public ImportoDebitoVal As Decimal
    Private Id_Pagamento As Double

    ''' <summary>
    ''' Installment count and running paid totals, kept apart from ImportoRata and ImportoRataVal,
    ''' which are Decimal like the table amounts.
    ''' </summary>
    Private NumeroRate As Double
    Private ProgressivoPagato As Double
    Private ProgressivoPagatoVal As Double
    Private ImportoRata As Decimal
    Private ImportoRataVal As Decimal



    ''' <summary>
    ''' Created with New when the module is first used, so callers can open it without creating it
    ''' first.
    ''' </summary>
    Public rcTemp As New ADODB.Recordset
    ''' <summary>
    ''' Private recordset for this module's own use; neither setup routine touches it.
    ''' </summary>
    Private rrcdScadenza As New ADODB.Recordset

    ''' <summary>
    ''' Drops and recreates ClientiCrediti, ClientiIncassi and ClientiRateIncassi in that order,
    ''' with every drop before its create. The identity columns start again at 1, so keys saved
    ''' elsewhere no longer match any row afterwards.
    ''' </summary>
    Public Sub InizializzaScadenziariCienti()
        ' With this handler in place a missing table does not stop the rebuild. On a first run,
        ' DROP TABLE ClientiCrediti fails, its text is logged, and execution resumes at the CREATE
        ' that follows.
        On Error GoTo Errore

        ' DROP TABLE has no existence check here, so the error handler is what absorbs the failure
        ' when the table is absent.
        sql = "DROP TABLE  ClientiCrediti  "
        cn.Execute(sql)

        ' The statement is built line by line with vbCrLf so that a logged failing command stays
        ' readable; SQL Server ignores the line breaks.
        sql = "CREATE TABLE  ClientiCrediti  ("
        ' IdDebito is the identity key, and the collection tables point back to it through their
        ' own IdDebito columns.
        sql = sql & vbCrLf & " IdDebito  int   IDENTITY(1,1) NOT NULL "
        sql = sql & vbCrLf & " , IDBanca  int   NULL"
        sql = sql & vbCrLf & " , IDFornitore  int   NULL"
        sql = sql & vbCrLf & " , IdPagamento  int   NULL"
        sql = sql & vbCrLf & " , idProgettoRendiconto  int   NULL"
        sql = sql & vbCrLf & " , idsede  int   NULL"
        sql = sql & vbCrLf & " , idTransazione  int   NULL"
        sql = sql & vbCrLf & " , IdValuta  int   NULL"
        sql = sql & vbCrLf & " , Descrizione  nvarchar  (50) NULL"
        sql = sql & vbCrLf & " , numerofattura  nvarchar  (50) NULL"
        sql = sql & vbCrLf & " , DataEmissione  smalldatetime   NULL"
        sql = sql & vbCrLf & " , DataRegistrazione  smalldatetime   NULL"
        ' Amounts keep two decimals in both ImportoDebito and its Val twin, while TassoC keeps
        ' four. For example, a rate of 1.2345 is stored in full, but an amount of 10.005 is cut to
        ' two places.
        sql = sql & vbCrLf & " , ImportoDebito  decimal  (18, 2) NULL"
        sql = sql & vbCrLf & " , ImportoDebitoVal  decimal  (18, 2) NULL"
        sql = sql & vbCrLf & " , TassoC  decimal  (18, 4) NULL"
        ' These three flags have defaults, so an INSERT that leaves them out stores 0 rather than
        ' failing on NOT NULL.
        sql = sql & vbCrLf & " , Presentata  bit   NOT NULL Default 0"
        sql = sql & vbCrLf & " , riba  bit   NOT NULL Default 0"
        sql = sql & vbCrLf & " , Bloccata  bit   NOT NULL Default 0"
        sql = sql & vbCrLf & ")  "
        ' If the CREATE fails, for example because the DROP failed for a reason other than a
        ' missing table, the error is only logged and the routine goes on to the collection
        ' tables.
        cn.Execute(sql)

        '__________________________________________________________________________________

        sql = "DROP TABLE  ClientiIncassi"
        cn.Execute(sql)

        ' One row per scheduled collection of a credit, linked to ClientiCrediti through IdDebito.
        sql = "CREATE TABLE  ClientiIncassi("
        sql = sql & vbCrLf & "ID int IDENTITY(1,1) NOT NULL "
        sql = sql & vbCrLf & " , IDBanca int NULL"
        sql = sql & vbCrLf & " , IdData smalldatetime NULL"
        sql = sql & vbCrLf & " , IdDebito int NULL"
        sql = sql & vbCrLf & " , IdFornitore int NULL"
        sql = sql & vbCrLf & " , IDPagamento int NULL"
        sql = sql & vbCrLf & " , idprogettoRendiconto int NULL"
        sql = sql & vbCrLf & " , idsede int NULL"
        sql = sql & vbCrLf & " , idTransazione int NULL"
        ' Seleziona, Presentata, Riba and Bloccata are NOT NULL with no default in this table, so
        ' every INSERT must give them a value, unlike the same flags in ClientiCrediti.
        sql = sql & vbCrLf & " , Seleziona bit NOT NULL"
        sql = sql & vbCrLf & " , IdValuta int NULL"
        sql = sql & vbCrLf & " , numerofattura nvarchar(50) NULL"
        ' NRrate is a floating real, while RataNr is a smallint and holds at most 32767.
        sql = sql & vbCrLf & " , NRrate real NULL"
        sql = sql & vbCrLf & " , RataNr smallint NULL"
        ' The due date and amount are paired with the actual date and amount paid, and Pagato is
        ' nullable.
        sql = sql & vbCrLf & " , DataPagamento smalldatetime NULL"
        sql = sql & vbCrLf & " , ImportoPagamento decimal(18, 2) NULL"
        sql = sql & vbCrLf & " , ImportoPagamentoVal decimal(18, 2) NULL"
        sql = sql & vbCrLf & " , DataPagato smalldatetime NULL"
        sql = sql & vbCrLf & " , ImportoPagato decimal(18, 2) NULL"
        sql = sql & vbCrLf & " , ImportoPagatoVal decimal(18, 2) NULL"
        sql = sql & vbCrLf & " , TassoC decimal(18, 4) NULL"
        sql = sql & vbCrLf & " , Note nVarChar(Max) NULL"
        sql = sql & vbCrLf & " , Pagato bit NULL"
        sql = sql & vbCrLf & " , Presentata bit NOT NULL"
        sql = sql & vbCrLf & " , Riba bit NOT NULL"
        sql = sql & vbCrLf & " , Bloccata bit NOT NULL"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        '__________________________________________________________________________________

        sql = "DROP TABLE ClientiRateIncassi "
        cn.Execute(sql)

        ' Records single payments against a scheduled collection, referenced through IdRata, and
        ' keeps the parent credit's IdDebito as well.
        sql = "CREATE TABLE ClientiRateIncassi ("
        sql = sql & vbCrLf & " ID int  IDENTITY(1,1) NOT NULL"
        sql = sql & vbCrLf & ", IdDebito int  NULL"
        sql = sql & vbCrLf & ", IdRata int  NULL"
        sql = sql & vbCrLf & ", IDBanca int  NULL"
        sql = sql & vbCrLf & ", IdFornitore int  NULL"
        sql = sql & vbCrLf & ", IdTransazione int  NULL"
        sql = sql & vbCrLf & ", IdValuta int  NULL"
        sql = sql & vbCrLf & ", DataPagato smalldatetime  NULL"
        sql = sql & vbCrLf & ", ImportoPagato decimal (18, 2) NULL"
        sql = sql & vbCrLf & ", ImportoPagatoVal decimal (18, 2) NULL"
        ' TassoC is kept on each payment row as well as on the credit, so each payment carries its
        ' own rate.
        sql = sql & vbCrLf & ", TassoC decimal (18, 4) NULL"
        sql = sql & vbCrLf & ")"
        cn.Execute(sql)

        ' Stops a successful run from falling into the handler. That would log the last CREATE and
        ' reach Resume Next with no pending error, which itself raises a runtime error.
        Exit Sub
Errore:
        ' Writes the text of the statement that failed, taken from the shared sql variable, which
        ' still holds the command that raised the error.
        SalvaInTxtComando(sql)
        ' Continues with the statement after the one that failed, so a failing DROP leads straight
        ' into building its CREATE.
        Resume Next
    End Sub
    ''' <summary>
    ''' Same drop-then-create pattern for the supplier side, with five tables: FornitoriDebiti,
    ''' FornitoriPagamenti, FornitoriEmettiPagamenti, FornitoriRatePagamenti and
    ''' PagamentiDistintaDefinitiva. All rows and identity counters are reset.
    ''' </summary>
    Public Sub InizializzaScadenziariFornitori()


        ' Same handling as the customer routine: each failure is logged and skipped, so one bad
        ' statement does not stop the tables after it from being rebuilt.
        On Error GoTo Errore

        sql = "DROP TABLE FornitoriDebiti  "
        cn.Execute(sql)

        ' Supplier debt header with an identity IdDebito. It adds idProgetto, which the customer
        ' credit table does not have.
        sql = "CREATE TABLE FornitoriDebiti  ("
        sql = sql & vbCrLf & "IdDebito  int   IDENTITY(1,1) NOT NULL"
        sql = sql & vbCrLf & " , IDFornitore  int   NULL"
        sql = sql & vbCrLf & " , IDBanca  int   NULL"
        sql = sql & vbCrLf & " , idProgettoRendiconto  int   NULL"
        sql = sql & vbCrLf & " , idsede  int   NULL"
        sql = sql & vbCrLf & " , idProgetto  int   NULL"
        sql = sql & vbCrLf & " , IdValuta  int   NULL"
        sql = sql & vbCrLf & " , idTransazione  int   NULL"
        sql = sql & vbCrLf & " , Descrizione  nvarchar  (60) NULL"
        sql = sql & vbCrLf & " , DataEmissione  smalldatetime   NULL"
        sql = sql & vbCrLf & " , DataRegistrazione  smalldatetime   NULL"
        sql = sql & vbCrLf & " , numerofattura  nvarchar  (50) NULL"
        sql = sql & vbCrLf & " , ImportoDebito  decimal  (18, 2) NULL"
        sql = sql & vbCrLf & " , ImportoDebitoVal  decimal  (18, 2) NULL"
        sql = sql & vbCrLf & " , TassoC  decimal  (18, 4) NULL"
        sql = sql & vbCrLf & " , IdPagamento  int   NULL"
        ' The Riba, Presentata and Bloccata flags default to 0 here, so an INSERT may leave them
        ' out.
        sql = sql & vbCrLf & " , Riba  bit   NOT NULL Default 0"
        sql = sql & vbCrLf & " , Presentata  bit   NOT NULL Default 0"
        sql = sql & vbCrLf & " , Bloccata  bit   NOT NULL Default 0"
        sql = sql & vbCrLf & ") "
        cn.Execute(sql)

        '__________________________________________________________________________________

        sql = "DROP TABLE FornitoriPagamenti  "
        cn.Execute(sql)

        ' Scheduled payment lines per supplier debt, joined to FornitoriDebiti through IdDebito.
        sql = "CREATE TABLE FornitoriPagamenti  ("
        sql = sql & vbCrLf & "ID  int   IDENTITY(1,1) NOT NULL "
        sql = sql & vbCrLf & " , IdDebito  int   NULL"
        sql = sql & vbCrLf & " , IdFornitore  int   NULL"
        sql = sql & vbCrLf & " , IdValuta  int   NULL"
        sql = sql & vbCrLf & " , IDBanca  int   NULL"
        sql = sql & vbCrLf & " , idTransazione  int   NULL"
        sql = sql & vbCrLf & " , idprogettoRendiconto  int   NULL"
        sql = sql & vbCrLf & " , IDPagamento  int   NULL"
        ' Only Seleziona is NOT NULL with a default. Bloccata, riba and Presentata further down
        ' are nullable and may read back as NULL rather than 0.
        sql = sql & vbCrLf & " , Seleziona  bit   NOT NULL Default 0"
        sql = sql & vbCrLf & " , NRrate  real   NULL"
        sql = sql & vbCrLf & " , RataNr  smallint   NULL"
        sql = sql & vbCrLf & " , numerofattura  nvarchar  (50) NULL"
        sql = sql & vbCrLf & " , IdData  smalldatetime   NULL"
        sql = sql & vbCrLf & " , DataPagamento  smalldatetime   NULL"
        sql = sql & vbCrLf & " , ImportoPagamento  decimal  (18, 2) NULL"
        sql = sql & vbCrLf & " , ImportoPagamentoVal  decimal  (18, 2) NULL"
        sql = sql & vbCrLf & " , Pagato  bit   NULL"
        ' NumeroDistinta ties a payment line to a payment batch by number, the same column that
        ' FornitoriEmettiPagamenti and PagamentiDistintaDefinitiva carry.
        sql = sql & vbCrLf & " , NumeroDistinta  int   NULL"
        sql = sql & vbCrLf & " , DataPagato  smalldatetime   NULL"
        sql = sql & vbCrLf & " , ImportoPagato  decimal  (18, 2) NULL"
        sql = sql & vbCrLf & " , ImportoPagatoVal  decimal  (18, 2) NULL"
        sql = sql & vbCrLf & " , TassoC  decimal  (18, 4) NULL"
        sql = sql & vbCrLf & " , idsede  int   NULL"
        sql = sql & vbCrLf & " , Note   nvarchar(MAX) NULL"
        sql = sql & vbCrLf & " , Bloccata  bit   NULL"
        sql = sql & vbCrLf & " , riba  bit   NULL"
        sql = sql & vbCrLf & " , Presentata  bit   NULL"
        sql = sql & vbCrLf & ") "
        cn.Execute(sql)

        '__________________________________________________________________________________

        sql = "DROP TABLE FornitoriEmettiPagamenti  "
        cn.Execute(sql)

        ' Working table for payments to be issued. Each row carries both the payer's own bank
        ' details (the Mio columns) and the beneficiary's, together with address and tax fields,
        ' so a payment can be produced from this one row.
        sql = "CREATE TABLE FornitoriEmettiPagamenti  ("
        sql = sql & vbCrLf & "IdAutonumber  int   IDENTITY(1,1) NOT NULL "
        ' IdScadenziario and Iddebito are plain nullable ints with no foreign keys declared, so
        ' nothing in the database keeps them in line with the parent tables.
        sql = sql & vbCrLf & " , IdScadenziario  int   NULL"
        sql = sql & vbCrLf & " , Iddebito  int   NULL"
        sql = sql & vbCrLf & " , idTransazione  int   NULL"
        sql = sql & vbCrLf & " , IdFornitore  int   NULL"
        sql = sql & vbCrLf & " , idprogettoRendiconto  int   NULL"
        sql = sql & vbCrLf & " , IDBanca  int   NULL"
        sql = sql & vbCrLf & " , IdValuta  int   NULL"
        sql = sql & vbCrLf & " , IdValutaOr  int   NULL"
        sql = sql & vbCrLf & " , CodiceSia  char  (5) NULL"
        sql = sql & vbCrLf & " , MioIBAN  nvarchar  (50) NULL"
        sql = sql & vbCrLf & " , MIOSwift  char  (11) NULL"
        sql = sql & vbCrLf & " , MioAbi  nvarchar  (5) NULL"
        sql = sql & vbCrLf & " , MioCab  nvarchar  (5) NULL"
        sql = sql & vbCrLf & " , Miocin  nvarchar  (3) NULL"
        sql = sql & vbCrLf & " , MioCCorrente  nvarchar  (12) NULL"
        ' PagInEuro defaults to 1, so a row inserted without it is treated as payable in euro.
        ' ContoAnticipi defaults to 0.
        sql = sql & vbCrLf & " , PagInEuro  bit   NOT NULL Default 1"
        sql = sql & vbCrLf & " , ContoAnticipi  bit   NOT NULL Default 0"
        sql = sql & vbCrLf & " , NumeroFattura  nvarchar  (50) NULL"
        sql = sql & vbCrLf & " , DataFattura  smalldatetime   NULL"
        sql = sql & vbCrLf & " , DataScadenza  smalldatetime   NULL"
        sql = sql & vbCrLf & " , DataEmissione  smalldatetime   NULL"
        sql = sql & vbCrLf & " , DataPresentazione  smalldatetime   NULL"
        sql = sql & vbCrLf & " , DataValuta  smalldatetime   NULL"
        sql = sql & vbCrLf & " , ImportoPagamento  decimal  (18, 2) NULL"
        sql = sql & vbCrLf & " , ImportoPagamentoVal  decimal  (18, 2) NULL"
        ' The withholding amount has its own currency pair next to the payment amount, and both
        ' are kept to two decimals.
        sql = sql & vbCrLf & " , ImportoRitenuta  decimal  (18, 2) NULL"
        sql = sql & vbCrLf & " , ImportoRitenutaVal  decimal  (18, 2) NULL"
        sql = sql & vbCrLf & " , NumeroDistinta  int   NULL"
        sql = sql & vbCrLf & " , Description  nvarchar  (60) NULL"
        ' Manuale is a smallint, not a bit, so it can hold values other than 0 and 1.
        sql = sql & vbCrLf & " , Manuale smallint Not Null default 0"
        sql = sql & vbCrLf & " , Pagato  bit   NULL"
        sql = sql & vbCrLf & " , Presentata  bit   NULL"
        sql = sql & vbCrLf & " , Note   nvarchar(MAX) NULL"
        sql = sql & vbCrLf & " , NumeroPagamento  int   NULL"
        sql = sql & vbCrLf & " , ABI  char  (5) NULL"
        sql = sql & vbCrLf & " , Cab  char  (5) NULL"
        sql = sql & vbCrLf & " , CCorrente  nvarchar  (20) NULL"
        sql = sql & vbCrLf & " , Cin  nvarchar  (3) NULL"
        sql = sql & vbCrLf & " , Iban  nvarchar  (50) NULL"
        sql = sql & vbCrLf & " , SWIFT  nvarchar  (50) NULL"
        sql = sql & vbCrLf & " , Banca  nvarchar  (100) NULL"
        sql = sql & vbCrLf & " , Intestatario  nvarchar  (60) NULL"
        sql = sql & vbCrLf & " , PaeseBen  char  (3) NULL"
        ' Emetti and Estero both default to 0, so a new row is neither marked for issuing nor
        ' treated as foreign unless the INSERT says so.
        sql = sql & vbCrLf & " , Emetti  bit   NOT NULL Default 0"
        sql = sql & vbCrLf & " , Estero  bit   NOT NULL Default 0"
        sql = sql & vbCrLf & " , NumeroTransazione  int   NULL"
        sql = sql & vbCrLf & " , IdSede  int   NULL"
        sql = sql & vbCrLf & " , TassoC  decimal  (18, 4) NULL"
        sql = sql & vbCrLf & " , IdSedeCompetenza  int    NULL"
        sql = sql & vbCrLf & " , IdContoRF  int   NULL"
        sql = sql & vbCrLf & " , NomeSocietà  nvarchar  (50) NULL"
        sql = sql & vbCrLf & " , Indirizzo  nvarchar  (255) NULL"
        sql = sql & vbCrLf & " , Città  nvarchar  (50) NULL"
        sql = sql & vbCrLf & " , StatoOProvincia  nvarchar  (20) NULL"
        sql = sql & vbCrLf & " , CAP  nvarchar  (20) NULL"
        sql = sql & vbCrLf & " , IdStato  int   NULL"
        sql = sql & vbCrLf & " , Codicefiscale  nvarchar  (16) NULL"
        sql = sql & vbCrLf & " , PartitaIva  nvarchar  (13) NULL"
        sql = sql & vbCrLf & " , IdContoD  int   NULL"
        sql = sql & vbCrLf & " , IdContoF  int   NULL"
        sql = sql & vbCrLf & " , TipoDocS  char  (3) NULL"
        ' These columns from TipoDocS to SpeseCif are fixed-width char fields, and char pads
        ' shorter values with spaces when read back.
        sql = sql & vbCrLf & " , DataDocCVS  smalldatetime   NULL"
        sql = sql & vbCrLf & " , DataDogana  smalldatetime   NULL"
        sql = sql & vbCrLf & " , TariffaDog  char  (7) NULL"
        sql = sql & vbCrLf & " , NumCVS  char  (5) NULL"
        sql = sql & vbCrLf & " , BancaCVS  char(5) NULL"
        sql = sql & vbCrLf & " , CausCVS  char  (5) NULL"
        sql = sql & vbCrLf & " , ImpScaricoCVS  decimal  (17, 2) NULL"
        sql = sql & vbCrLf & " , IndDechiarazione  char  (1) NULL"
        sql = sql & vbCrLf & " , TipoResa  char  (1) NULL"
        sql = sql & vbCrLf & " , SpeseCif  decimal  (17, 2) NULL"
        sql = sql & vbCrLf & " , ImportoPagatoVal  decimal  (18, 2) NULL"
        sql = sql & vbCrLf & ") "
        cn.Execute(sql)

        '__________________________________________________________________________________

        sql = "DROP TABLE FornitoriRatePagamenti  "
        cn.Execute(sql)

        ' Single payments against a supplier payment line, referenced through IdRata, mirroring
        ' ClientiRateIncassi column for column.
        sql = "CREATE TABLE FornitoriRatePagamenti  ("
        sql = sql & vbCrLf & "ID  int   IDENTITY(1,1) NOT NULL"
        sql = sql & vbCrLf & " , IdRata  int   NULL"
        sql = sql & vbCrLf & " , IdDebito  int   NULL"
        sql = sql & vbCrLf & " , IdTransazione  int   NULL"
        sql = sql & vbCrLf & " , IdFornitore  int   NULL"
        sql = sql & vbCrLf & " , IDBanca  int   NULL"
        sql = sql & vbCrLf & " , IdValuta  int   NULL"
        sql = sql & vbCrLf & " , DataPagato  smalldatetime   NULL"
        sql = sql & vbCrLf & " , ImportoPagato  decimal  (18, 2) NULL"
        sql = sql & vbCrLf & " , ImportoPagatoVal  decimal  (18, 2) NULL"
        sql = sql & vbCrLf & " , TassoC  decimal  (18, 4) NULL"
        sql = sql & vbCrLf & ") "
        cn.Execute(sql)

        '__________________________________________________________________________________

        sql = "DROP TABLE PagamentiDistintaDefinitiva  "
        cn.Execute(sql)

        ' Final form of a payment batch. Most columns match FornitoriEmettiPagamenti, plus
        ' MaxDataFatt, MaxNumFatt and the Or copies of the batch and payment numbers.
        sql = "CREATE TABLE PagamentiDistintaDefinitiva  ("
        sql = sql & vbCrLf & "IdAutonumber  int   IDENTITY(1,1) NOT NULL"
        sql = sql & vbCrLf & " , IDBanca  int   NULL"
        ' IdConto, IdContoRF, IdFornitore, IdProgettoRendiconto and IdSedeCompetenza are NOT NULL
        ' with default 0, so a missing value is stored as 0 rather than NULL.
        sql = sql & vbCrLf & " , IdConto  int   NOT NULL Default 0"
        sql = sql & vbCrLf & " , IdContoD  int   NULL"
        sql = sql & vbCrLf & " , ContoAnticipi  bit   NOT NULL Default 0"
        ' PagInEuro is NOT NULL with no default here, unlike the working table, so every INSERT
        ' must set it.
        sql = sql & vbCrLf & " , PagInEuro  bit   NOT NULL"
        sql = sql & vbCrLf & " , IdContoF  int   NULL"
        sql = sql & vbCrLf & " , IdContoRF  int   NOT NULL Default 0"
        sql = sql & vbCrLf & " , IdFornitore  int   NOT NULL Default 0"
        sql = sql & vbCrLf & " , IdProgettoRendiconto  int   NOT NULL Default 0"
        sql = sql & vbCrLf & " , IdSedeCompetenza  int   NOT NULL Default 0"
        sql = sql & vbCrLf & " , IdStato  int   NULL"
        sql = sql & vbCrLf & " , IdValuta  int   NULL"
        sql = sql & vbCrLf & " , IdValutaOr  int   NULL"
        sql = sql & vbCrLf & " , CodiceSia  char  (5) NULL"
        sql = sql & vbCrLf & " , MioAbi  nvarchar  (5) NULL"
        sql = sql & vbCrLf & " , MioCab  nvarchar  (5) NULL"
        sql = sql & vbCrLf & " , Miocin  nvarchar  (3) NULL"
        sql = sql & vbCrLf & " , MioCCorrente  nvarchar  (12) NULL"
        sql = sql & vbCrLf & " , MioIBAN  nvarchar  (50) NULL"
        sql = sql & vbCrLf & " , MIOSwift  char  (11) NULL"
        sql = sql & vbCrLf & " , DataPresentazione  smalldatetime   NULL"
        sql = sql & vbCrLf & " , DataValuta  smalldatetime   NULL"
        sql = sql & vbCrLf & " , MaxDataFatt  smalldatetime   NULL"
        sql = sql & vbCrLf & " , MaxNumFatt  nvarchar  (15) NULL"
        sql = sql & vbCrLf & " , Description  nvarchar  (60) NULL"
        sql = sql & vbCrLf & " , ImportoPagamento  decimal  (18, 2) NULL"
        sql = sql & vbCrLf & " , ImportoPagamentoVal  decimal  (18, 2) NULL"
        ' ImportoRitenuta defaults to 0 and cannot be NULL, while its Val twin stays nullable.
        sql = sql & vbCrLf & " , ImportoRitenuta  decimal  (18, 2) NOT NULL Default 0"
        sql = sql & vbCrLf & " , ImportoRitenutaVal  decimal  (18, 2) NULL"
        sql = sql & vbCrLf & " , TassoC  decimal  (18, 4) NULL"
        sql = sql & vbCrLf & " , NumeroDistinta  int   NULL"
        ' The Or columns sit next to NumeroDistinta and NumeroPagamento, so a row keeps a second
        ' distribution number and payment number beside the current ones.
        sql = sql & vbCrLf & " , NumeroDistintaOr  int   NULL"
        sql = sql & vbCrLf & " , NumeroPagamento  int   NULL"
        sql = sql & vbCrLf & " , NumeroPagamentoOr  int   NULL"
        sql = sql & vbCrLf & " , Emetti  bit   NOT NULL Default 0"
        sql = sql & vbCrLf & " , Estero  bit   NOT NULL Default 0"
        sql = sql & vbCrLf & " , Manuale smallint Not Null default 0"
        sql = sql & vbCrLf & " , Presentata  bit   NOT NULL Default 0"
        sql = sql & vbCrLf & " , NumeroTransazione  int   NULL"
        sql = sql & vbCrLf & " , IDSede  int   NULL"
        sql = sql & vbCrLf & " , Abi  nvarchar  (5) NULL"
        sql = sql & vbCrLf & " , Cab  nvarchar  (5) NULL"
        sql = sql & vbCrLf & " , CCorrente  nvarchar  (12) NULL"
        sql = sql & vbCrLf & " , Cin  nvarchar  (5) NULL"
        ' Iban, SWIFT and Banca are fixed-width char here but nvarchar in
        ' FornitoriEmettiPagamenti, so values copied across come back padded with trailing spaces.
        sql = sql & vbCrLf & " , Iban  char  (50) NULL"
        sql = sql & vbCrLf & " , SWIFT  char  (50) NULL"
        sql = sql & vbCrLf & " , Banca  char  (100) NULL"
        sql = sql & vbCrLf & " , Intestatario  nvarchar  (50) NULL"
        sql = sql & vbCrLf & " , NomeSocietà  nvarchar  (50) NULL"
        sql = sql & vbCrLf & " , Indirizzo  nvarchar  (255) NULL"
        sql = sql & vbCrLf & " , Città  nvarchar  (50) NULL"
        sql = sql & vbCrLf & " , StatoOProvincia  nvarchar  (20) NULL"
        sql = sql & vbCrLf & " , CAP  nvarchar  (20) NULL"
        sql = sql & vbCrLf & " , Codicefiscale  nvarchar  (16) NULL"
        sql = sql & vbCrLf & " , PartitaIva  nvarchar  (13) NULL"
        sql = sql & vbCrLf & " , Note   nvarchar(MAX) NULL"
        sql = sql & vbCrLf & " , BancaCVS  char(5) NULL"
        sql = sql & vbCrLf & " , CausCVS  char  (5) NULL"
        sql = sql & vbCrLf & " , DataDocCVS  smalldatetime   NULL"
        sql = sql & vbCrLf & " , DataDogana  smalldatetime   NULL"
        sql = sql & vbCrLf & " , ImpScaricoCVS  decimal  (17, 2) NULL"
        sql = sql & vbCrLf & " , IndDechiarazione  char  (1) NULL"
        sql = sql & vbCrLf & " , NumCVS  char  (5) NULL"
        sql = sql & vbCrLf & " , PaeseBen  char  (3) NULL"
        sql = sql & vbCrLf & " , SpeseCif  decimal  (17, 2) NULL"
        sql = sql & vbCrLf & " , TariffaDog  char  (7) NULL"
        sql = sql & vbCrLf & " , TipoDocS  char  (3) NULL"
        sql = sql & vbCrLf & " , TipoResa  char  (1) NULL"
        sql = sql & vbCrLf & ") "
        cn.Execute(sql)

        ' Keeps a normal finish out of the handler below, as in the customer routine.
        Exit Sub
Errore:
        ' Logs the failing command, which is either a DROP of a missing table or a CREATE that
        ' could not run.
        SalvaInTxtComando(sql)
        ' Resumes after the failing statement, so the rebuild still reaches the last table even
        ' when earlier statements fail.
        Resume Next

    End Sub

End Module
