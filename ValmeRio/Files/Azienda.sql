-- A new company database: the tables and views that 007's schema builder (CreaTabelle_14,
-- Sp_CreaTabelle, as CreaArchivio runs it) makes, in that order, with the rows it seeds.
-- run.sh runs it, batch by batch (GO), on a new empty database when the server holds no company
-- yet; the programs add the rest when they open the company (UpdateTables, views, procedures).
CREATE TABLE  ElencoTabelleFormSynchro (
 id   int  IDENTITY(1,1) NOT NULL,
 NomeTabella   nvarchar (250) NULL,
 Descr   nvarchar (250) NULL,
 IT   nvarchar (250) NULL,
 EN   nvarchar (250) NULL,
 PO   nvarchar (250) NULL,
 ES   nvarchar (250) NULL,
 FR   nvarchar (250) NULL
 )
GO
CREATE TABLE  AbilitazioneAccessi(
 idAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,NomeUtente nvarchar (25)  NOT NULL 
 ,PaswUtente nvarchar (12)  NULL
 ,Administrator bit NOT NULL 
 ,A_Inserisci bit NOT NULL 
 ,A_Cancella bit NOT NULL 
 ,A_Iva bit NOT NULL 
 ,A_Bilancio bit NOT NULL 
 ,A_DataBilancio bit NOT NULL 
 ,A_Personale bit NOT NULL 
 ,A_ArchivioStoria bit NOT NULL 
 ,A_PFinanza bit NOT NULL 
 ,A_Synchro bit NOT NULL 
 ,A_EmettiPagamenti bit NOT NULL 
 ,A_Progetta bit NOT NULL 
 ,Disabilita bit NOT NULL 
 ,DataUltimoAccesso6 datetime NULL
 ,DataUltimoAccesso5 datetime NULL
 ,DataUltimoAccesso4 datetime NULL
 ,DataUltimoAccesso3 datetime NULL
 ,DataUltimoAccesso2 datetime NULL
 ,DataUltimoAccesso1 datetime NULL
 ,TempoAccesso6 datetime NULL
 ,TempoAccesso5 datetime NULL
 ,TempoAccesso4 datetime NULL
 ,TempoAccesso3 datetime NULL
 ,TempoAccesso2 datetime NULL
 ,TempoAccesso1 datetime NULL
 ,Idcontatto int NOT NULL  DEFAULT (0)
 )
GO
CREATE TABLE  Acquisti(
 IdAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdAcquisto int NULL
 ,IDContatto int NULL
 ,IDConto int NULL
 ,DataTransazione datetime NULL
 ,DataReport datetime NULL
 ,NumeroTransazione int NULL
 ,IdSede int NULL
 ,IdValuta int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,IdProgetto int NULL
 ,ImportoAcquisto float   NULL
 ,Arrotondamento Decimal (18,2) NULL 
 ,Description nvarchar (60)  NULL
 ,Ref_Nr nvarchar (50)  NULL
 ,IdSedeAmm int NULL
 ,IdProgettoAdmin int NOT NULL  DEFAULT (0)
 ,Vat DECIMAL (18,2)  NULL
 ,IdContoIva int NULL
 ,Iva DECIMAL (18,2)  NULL
 )
GO
CREATE TABLE  AcquistiPagamenti(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdAcquisto int NULL
 ,IDConto int NULL
 ,idValuta int NULL
 ,ImportoPrelievi Decimal (18,2) NULL 
 ,EuroPrelievi Decimal (18,2) NULL 
 ,Description nvarchar (60)  NULL
 ,Ref_Nr nvarchar (50)  NULL
 ,Datapagamento datetime NULL
 ,DataReport datetime NULL
 ,numerotransazione int NULL
 ,idsede int NULL
 ,idprogettorendiconto int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,IdSedeAmm int NULL
 )
GO
CREATE TABLE  AltriDebiti(
 IdDebito int NOT NULL  IDENTITY(1,1) 
 ,IDconto int NULL
 ,DataEmissione smalldatetime NULL
 ,ImportoDebito Decimal (18,2) NULL 
 ,Descrizione nvarchar (50)  NULL
 ,IdPagamento int NULL
 ,IDBanca int NULL
 ,idProgettoRendiconto int NULL
 ,idTransazione int NULL
 ,idsede int NULL
 ,DataRegistrazione smalldatetime NULL
 )
GO
CREATE TABLE  AltriDebitiPagamenti(
 ID int NOT NULL  IDENTITY(1,1) 
 ,IdDebito int NULL
 ,Idconto int NULL
 ,NRrate int NULL
 ,RataNr smallint NULL
 ,IdData smalldatetime NULL
 ,DataPagamento smalldatetime NULL
 ,ImportoPagamento Decimal (18,2) NULL 
 ,Note Nvarchar(Max) NULL
 ,IDPagamento int NULL
 ,IDBanca int NULL
 ,Pagato bit NULL
 ,DataPagato smalldatetime NULL
 ,ImportoPagato Decimal (18,2) NULL 
 ,idprogettoRendiconto int NULL
 ,idTransazione int NULL
 ,idsede int NULL
 )
GO
CREATE TABLE  AltriPagamenti(
 ID int NOT NULL  IDENTITY(1,1) 
 ,IdDebito int NULL
 ,NRrate real NULL
 ,RataNr smallint NULL
 ,IdData smalldatetime NULL
 ,DataPagamento smalldatetime NULL
 ,ImportoPagamento Decimal (18,2) NULL 
 ,Note Nvarchar(Max) NULL
 ,IDPagamento int NULL
 ,IDBanca int NULL
 ,Pagato bit NULL
 ,importopagato Decimal (18,2) NULL 
 )
GO
CREATE TABLE  AreaBilOng(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdConto int NULL
 ,IdAreaBil int NOT NULL  DEFAULT (0)
 ,IdAreaEts   Numeric(3,1) NULL
 )
GO
CREATE TABLE  AreaBilProgetti(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,Idprogetto int NULL
 ,IdAreaBil int NULL
 ,CoFin bit NOT NULL  DEFAULT ('1')
 ,IdAreaEts   Numeric(3,1) NULL
 )
GO
CREATE TABLE  AreeBilanci(
 IdAreaBil int NULL
 ,Descrizione nvarchar (100)  NULL
 )
GO
CREATE TABLE AreeGeografiche(
 IdAutonumber int IDENTITY(1,1) NOT NULL
 , IdAreaGeo int NULL
 , Descrizione char(50) NULL
 , IdSedePrincipale int  NULL
 , IdSede int NULL
 , idstatoCoordinamento int NULL
 , Coordinamento nvarchar(255) NULL
 , idstatoSede int NULL
 , Sede nvarchar(255) NULL
 , idDipendenza int NULL
 , Dipendenza nvarchar(255) NULL
 , idstatoDipendenza int NULL
 , ComodoAutoNumberSede int NULL
 , IdSedelocale int NULL
 )
GO
CREATE TABLE  AreeGeograficheSede(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdAreaGeo int NULL
 ,IdSede int NULL
 ,DataInvio smalldatetime NULL
 )
GO
CREATE TABLE  AreeProgetti(
 IdAutonumber int NOT NULL  IDENTITY(1,1) 
 ,Codice nvarchar (255)  NULL
 ,Descrizione nvarchar (255)  NULL
 )
GO
CREATE TABLE  AreeStati(
 IdAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdStato int NULL
 ,Idsede int NULL
 )
GO
CREATE TABLE  Avvioprogetto(
 id int NOT NULL 
 ,Oneri int NULL
 ,Proventi int NULL
 ,CasellaCombinata11 int NULL
 ,CasellaCombinata13 int NULL
 ,CasellaCombinata15 int NULL
 ,CasellaCombinata45 int NULL
 ,Combo47 int NULL
 ,Combo49 int NULL
 ,CasellaCombinata17 int NULL
 ,OneriChiuso int NULL
 ,ProventiChiuso int NULL
 ,Chiuso smallint NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE Banche(
 idBanca int IDENTITY(1,1) NOT NULL,
 IDConto int NULL,
 IDSede int NULL,
 IdValuta int NULL,
 idProgetto int NULL,
 IdStato int NULL,
 Banca nvarchar(100) NULL,
 Luogo nvarchar(50) NULL,
 CIN nvarchar(3) NULL,
 ABI nvarChar(8) NULL,
 CAB nvarChar (6) NULL,
 CC nvarchar(20) NULL,
 IBAN char(34) NULL,
 SWIFT nvarchar(23) NULL,
 ComodoAutoNumberSede int NULL,
 idSedeLocale int NULL
 )
GO
CREATE TABLE  BancheSedi(
 [idBanca] [int] IDENTITY(1,1) NOT NULL,
 [nomeconto] [nvarchar](100) NULL,
 [Intestatario] [nvarchar](100) NULL,
 [Citta] [nvarchar](50) NULL,
 [Stato] [char](2) NULL,
 [IBAN] [char](50) NULL,
 [Swift] [nvarchar](50) NULL,
 [ABI] [nvarchar](8) NULL,
 [CAB] [nvarchar](6) NULL,
 [ccorrente] [nvarchar](30) NULL,
 [cin] [nvarchar](5) NULL,
 [IDConto] [int] NULL,
 [IDProgetto] [int] NOT NULL,
 [IDSede] [int] NOT NULL,
 [IDValuta] [int] NOT NULL,
 [IDStato] [int] NULL,
 [ContoAnticipi] [Bit] NOT NULL Default 0,
 [ComodoAutoNumberSede] [int] NULL,
 [idSedeLocale] [int] NULL
 )
GO
CREATE TABLE  beneficiari(
 Idbeneficiari int NOT NULL  IDENTITY(1,1) 
 ,idProgetto int NULL
 ,Beneficiari nvarchar (50)  NULL
 ,TipoBeneficio Nvarchar(Max) NULL
 ,Popolazione int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  bilanciomastri(
 IDTipoConto int NOT NULL  IDENTITY(1,1) 
 ,TipoConto nvarchar (5)  NULL
 ,Descrizione nvarchar (40)  NULL
 ,IdMacro int NULL
 ,ComodoAutoNumber int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  BilancioRiassunto(
 ID int NOT NULL  IDENTITY(1,1) 
 ,IDTipoConto int NULL
 ,NomeConto nvarchar (75)  NULL
 ,IdChiave nvarchar (50)  NULL
 ,IDContatto int NULL
 ,IdValuta int NULL
 ,idprogettoRendiconto int NULL
 ,IdGruppoCoge int NULL
 ,ParzialeConto Decimal (18,2) NULL 
 ,ProgressivoConto Decimal (18,2) NULL 
 ,ParzialeEuroConto Decimal (18,2) NULL 
 ,ProgressivoEuroConto Decimal (18,2) NULL 
 ,ProgressivoEuroMastro Decimal (18,2) NULL 
 ,ProgressivoConto1 Decimal (18,2) NULL 
 ,ParzialeEuroConto1 Decimal (18,2) NULL 
 ,ProgressivoEuroConto1 Decimal (18,2) NULL 
 ,ProgressivoEuroMastro1 Decimal (18,2) NULL 
 ,ProgressivoConto2 Decimal (18,2) NULL 
 ,ParzialeEuroConto2 Decimal (18,2) NULL 
 ,ProgressivoEuroConto2 Decimal (18,2) NULL 
 ,ProgressivoEuroMastro2 Decimal (18,2) NULL 
 ,ProgressivoConto3 Decimal (18,2) NULL 
 ,ParzialeEuroConto3 Decimal (18,2) NULL 
 ,ProgressivoEuroConto3 Decimal (18,2) NULL 
 ,ProgressivoEuroMastro3 Decimal (18,2) NULL 
 ,ParzialeConto1 Decimal (18,2) NULL 
 ,ParzialeConto2 Decimal (18,2) NULL 
 ,ParzialeConto3 Decimal (18,2) NULL 
 ,idSedeCompetenza int NULL
 ,IdSedeAmm int NULL
 )
GO
CREATE TABLE  BilancioRiassuntoDettagliato(
 ID int NOT NULL  IDENTITY(1,1) 
 ,NomeConto nvarchar (75)  NULL
 ,IdConto int NULL
 ,IDContatto int NULL
 ,IdValuta int NULL
 ,idprogettoRendiconto int NULL
 ,IdGruppoCoge int NULL
 ,ParzialeConto Decimal (18,2) NULL 
 ,ParzialeEuroConto Decimal (18,2) NULL 
 ,ParzialeConto1 Decimal (18,2) NULL 
 ,ParzialeEuroConto1 Decimal (18,2) NULL 
 ,parzialeConto2 Decimal (18,2) NULL 
 ,ParzialeEuroConto2 Decimal (18,2) NULL 
 ,ParzialeConto3 Decimal (18,2) NULL 
 ,ParzialeEuroConto3 Decimal (18,2) NULL 
 ,idSedeCompetenza int NULL
 ,IdSedeAmm int NULL
 ,idareabil int NULL
 )
GO
CREATE TABLE  BilancioRiassuntoMcs(
 ID int NOT NULL  IDENTITY(1,1) 
 ,IDTipoConto int NULL
 ,NomeConto nvarchar (75)  NULL
 ,IdChiave nvarchar (50)  NULL
 ,IDContatto int NULL
 ,IdValuta int NULL
 ,idprogettoRendiconto int NULL
 ,IdGruppoCoge int NULL
 ,ParzialeConto Decimal (18,2) NULL 
 ,ProgressivoConto Decimal (18,2) NULL 
 ,ParzialeEuroConto Decimal (18,2) NULL 
 ,ProgressivoEuroConto Decimal (18,2) NULL 
 ,ProgressivoEuroMastro Decimal (18,2) NULL 
 ,ProgressivoConto1 Decimal (18,2) NULL 
 ,ParzialeEuroConto1 Decimal (18,2) NULL 
 ,ProgressivoEuroConto1 Decimal (18,2) NULL 
 ,ProgressivoEuroMastro1 Decimal (18,2) NULL 
 ,ProgressivoConto2 Decimal (18,2) NULL 
 ,ParzialeEuroConto2 Decimal (18,2) NULL 
 ,ProgressivoEuroConto2 Decimal (18,2) NULL 
 ,ProgressivoEuroMastro2 Decimal (18,2) NULL 
 ,ProgressivoConto3 Decimal (18,2) NULL 
 ,ParzialeEuroConto3 Decimal (18,2) NULL 
 ,ProgressivoEuroConto3 Decimal (18,2) NULL 
 ,ProgressivoEuroMastro3 Decimal (18,2) NULL 
 ,ParzialeConto1 Decimal (18,2) NULL 
 ,ParzialeConto2 Decimal (18,2) NULL 
 ,ParzialeConto3 Decimal (18,2) NULL 
 ,idSedeCompetenza int NULL
 ,IdSedeAmm int NULL
 )
GO
CREATE TABLE  BilancioRiassuntoMcsDettagliato(
 ID int NOT NULL  IDENTITY(1,1) 
 ,NomeConto nvarchar (75)  NULL
 ,IdConto int NULL
 ,IDContatto int NULL
 ,IdValuta int NULL
 ,idprogettoRendiconto int NULL
 ,IdGruppoCoge int NULL
 ,ParzialeConto Decimal (18,2) NULL 
 ,ParzialeEuroConto Decimal (18,2) NULL 
 ,ParzialeConto1 Decimal (18,2) NULL 
 ,ParzialeEuroConto1 Decimal (18,2) NULL 
 ,parzialeConto2 Decimal (18,2) NULL 
 ,ParzialeEuroConto2 Decimal (18,2) NULL 
 ,ParzialeConto3 Decimal (18,2) NULL 
 ,ParzialeEuroConto3 Decimal (18,2) NULL 
 ,idSedeCompetenza int NULL
 ,IdSedeAmm int NULL
 )
GO
CREATE TABLE  BilancioSezioniContra(
 ID int NOT NULL  IDENTITY(1,1) 
 ,IsoValuta nvarchar (5)  NULL
 ,DataInizio datetime NULL
 ,DataFine datetime NULL
 ,Ordine int NULL
 ,IDMacro int NULL
 ,IDMacroContiCogeD int NULL
 ,IdAreaBil int NULL
 ,IdProgettoRendiconto int NULL
 ,IdGroup nvarchar (20)  NULL
 ,IdGruppiD nvarchar (20)  NULL
 ,NaturaD nvarchar (250)  NULL
 ,ContoReportD nvarchar (20)  NULL
 ,MastroD nvarchar (250)  NULL
 ,ContoD nvarchar (250)  NULL
 ,SottocontoD nvarchar (250)  NULL
 ,ImportoD numeric (19,2)  NULL
 ,ImportoSottocontoD numeric (19,2)  NULL
 ,ImportoContoD numeric (19,2)  NULL
 ,IDMacroContiCogeA int NULL
 ,IdGruppiA nvarchar (20)  NULL
 ,NaturaA nvarchar (250)  NULL
 ,ContoReportA nvarchar (20)  NULL
 ,MastroA nvarchar (250)  NULL
 ,ContoA nvarchar (250)  NULL
 ,SottocontoA nvarchar (250)  NULL
 ,ImportoA numeric (19,2)  NULL
 ,ImportoSottocontoA numeric (19,2)  NULL
 ,ImportoContoA numeric (19,2)  NULL
 )
GO
CREATE TABLE  BolleDettaglio(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdOrdineDettaglio Decimal (18,2) NULL 
 ,IdFattura int NULL
 ,descrizione nvarchar (50)  NULL
 ,UnMisura nvarchar (20)  NULL
 ,Quantità Decimal (18,2) NULL 
 ,Prezzo Decimal (18,2) NULL 
 ,ScontoArt Decimal (18,2) NOT NULL  
 ,ImportoValuta Decimal (18,2) NULL 
 ,ImportoEuro Decimal (18,2) NULL 
 ,AliquotaIva decimal (18,0)  NULL
 ,TraIva int NULL
 ,QuotaDeduzione float   NULL
 ,TassoCambio float   NULL
 ,IdFatturaDettaglio int NULL
 ,idConto int NULL
 ,idGruppo int NULL
 ,QuantitàOrdinata Decimal (18,2) NULL 
 ,IdOrdine Decimal (18,2) NULL 
 ,IdOrdineProgressivo int NULL
 ,QuantitàConsegnata Decimal (18,2) NULL 
 ,IdArticolo int NULL
 ,idBolla int NOT NULL  DEFAULT (0)
 ,TrattamentoIva nvarchar(5) NULL
 )
GO
CREATE TABLE  BolleIntestazione(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdFattura int NULL
 ,IdContatto int NULL
 ,IdOrdine Decimal (18,2) NULL 
 ,ScontoCliente Decimal (18,2) NOT NULL   DEFAULT (0)
 ,NomeSocietà nvarchar (50)  NULL
 ,Indirizzo nvarchar (255)  NULL
 ,Città nvarchar (50)  NULL
 ,StatoOProvincia nvarchar (20)  NULL
 ,CAP nvarchar (20)  NULL
 ,IdStato int NULL
 ,NomeSocietàSpedizione nvarchar (50)  NULL
 ,IndirizzoSpedizione nvarchar (255)  NULL
 ,CittàSpedizione nvarchar (50)  NULL
 ,StatoOProvinciaSpedizione nvarchar (20)  NULL
 ,CAPSpedizione nvarchar (20)  NULL
 ,IdStatoSpedizione int NULL
 ,NomeSocietàAmministrazione nvarchar (50)  NULL
 ,IndirizzoAmministrazione nvarchar (255)  NULL
 ,CittàAmministrazione nvarchar (50)  NULL
 ,StatoOProvinciaAmministrazione nvarchar (20)  NULL
 ,CAPAmministrazione nvarchar (20)  NULL
 ,IdStatoAmministrazione int NULL
 ,Ref_Nr nvarchar (50)  NULL
 ,NumeroTransazione int NULL
 ,DataTransazione datetime NULL
 ,IDConto int NULL
 ,Importofattura decimal (18,4)  NULL
 ,idgruppo int NULL
 ,SezIva int NULL
 ,TipoIva nvarchar (2)  NULL
 ,NumeroFattura int NULL
 ,DataFattura datetime NULL
 ,TraIva int NULL
 ,TassoCambio float   NULL
 ,IDPagamento float   NULL
 ,IdTipoOrdine int NULL
 ,Idlistino int NULL
 ,Idbolla int NULL
 ,DataBolla datetime NULL
 ,NumeroBolla int NULL
 ,PercRivalsaInps Decimal (18,2) NOT NULL   DEFAULT (0)
 ,RivalsaInps Decimal (18,2) NOT NULL   DEFAULT (0)
 ,RitenutaFiscale Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Stampa bit NULL
 )
GO
CREATE TABLE  BollePiede(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdOrdine Decimal (18,2) NULL 
 ,descrizione nvarchar (50)  NULL
 ,Prezzo Decimal (18,2) NULL 
 ,ImportoValuta Decimal (18,2) NULL 
 ,ImportoEuro Decimal (18,2) NULL 
 ,AliquotaIva decimal (18,0)  NULL
 ,TraIva int NULL
 ,QuotaDeduzione float   NULL
 ,TassoCambio float   NULL
 ,idConto int NULL
 ,idGruppo int NULL
 ,idOrdinepiede Decimal (18,2) NULL 
 ,idBolla int NOT NULL  DEFAULT (0)
 ,Aliquota Decimal (18,2) NULL 
 ,Imponibile Decimal (18,2) NULL 
 ,Sigla nvarchar (5)  NULL
 ,TipoTrattamento nvarchar (5)  NULL
 )
GO
CREATE TABLE  BudgetMensili(
 IDDebito int NOT NULL  IDENTITY(1,1) 
 ,IdBudget int NULL
 ,IdConto int NULL
 ,NRrate real NULL
 ,RataNr smallint NULL
 ,DataPagamento smalldatetime NULL
 ,ImportoPagamento Decimal (18,2) NULL 
 ,Note Nvarchar(Max) NULL
 ,IDPagamento int NULL
 ,IDBanca int NULL
 ,AliquotaIva float   NULL
 )
GO
CREATE TABLE  BudgetOng(
 ID int NOT NULL  IDENTITY(1,1) 
 ,IDConto int NULL
 ,IDValuta int NULL
 ,NumeroConto nvarchar (255)  NULL
 ,NomeConto nvarchar (255)  NULL
 ,IdTipoConto int NULL
 ,ContoReport nvarchar (255)  NULL
 ,Expenses_1_1 float   NULL
 ,Expenses_2_1 float   NULL
 ,Expenses_1_2 float   NULL
 ,Expenses_2_2 float   NULL
 ,Expenses_1_3 float   NULL
 ,Expenses_2_3 float   NULL
 ,Expenses_1_4 float   NULL
 ,Expenses_2_4 float   NULL
 ,Expenses_1_5 float   NULL
 ,Expenses_2_5 float   NULL
 ,euroexpenses_1_1 float   NULL
 ,euroexpenses_2_1 float   NULL
 ,euroexpenses_1_2 float   NULL
 ,euroexpenses_2_2 float   NULL
 ,euroexpenses_1_3 float   NULL
 ,euroexpenses_2_3 float   NULL
 ,euroexpenses_1_4 float   NULL
 ,euroexpenses_2_4 float   NULL
 ,euroexpenses_1_5 float   NULL
 ,euroexpenses_2_5 float   NULL
 ,Budget_1_1 float   NULL
 ,Budget_2_1 float   NULL
 ,Budget_1_2 float   NULL
 ,Budget_2_2 float   NULL
 ,Budget_1_3 float   NULL
 ,Budget_2_3 float   NULL
 ,Budget_1_4 float   NULL
 ,Budget_2_4 float   NULL
 ,Budget_1_5 float   NULL
 ,Budget_2_5 float   NULL
 ,BudgetApproved float   NULL
 ,BudgetProposal float   NULL
 ,Revision1 float   NULL
 ,Revision2 float   NULL
 ,Revision3 float   NULL
 ,Revision4 float   NULL
 ,Revision5 float   NULL
 ,BudgetRevised1 float   NULL
 ,BudgetRevised2 float   NULL
 ,BudgetRevised3 float   NULL
 ,BudgetRevised4 float   NULL
 ,BudgetRevised5 float   NULL
 ,Pcontribution smallint NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,expenses_1_6 float   NULL
 ,expenses_2_6 float   NULL
 ,euroexpenses_2_6 float   NULL
 ,euroexpenses_1_6 float   NULL
 ,Budget_1_6 float   NULL
 ,Budget_2_6 float   NULL
 ,O_contribution smallint NULL
 )
GO
CREATE TABLE  BudgetPagamenti(
 ID int NOT NULL  IDENTITY(1,1) 
 ,IdDebito int NULL
 ,IdConto int NULL
 ,NRrate real NULL
 ,RataNr smallint NULL
 ,IdData smalldatetime NULL
 ,DataPagamento smalldatetime NULL
 ,ImportoPagamento Decimal (18,2) NULL 
 ,Note Nvarchar(Max) NULL
 ,IDPagamento int NULL
 ,IDBanca int NULL
 ,AliquotaIva float   NULL
 ,Pagato bit NULL
 ,importopagato Decimal (18,2) NULL 
 )
GO
CREATE TABLE  BudgetRiepilogo(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,Idprogetto int NULL
 ,BudgetValuta DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,BudgetEuro DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,TassoCambio decimal (18,6)  NOT NULL  DEFAULT (1)
 )
GO
CREATE TABLE  BudgetsAttività(
 IdAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdConto int NULL
 ,IdContatto int NOT NULL  DEFAULT (0)
 ,Descrizione nvarchar (250)  NULL
 ,UnitaMisura nvarchar (20)  NULL
 ,Unita1 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Prezzo1 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Budget1 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,PercLoco1 Decimal (18,2) NOT NULL   DEFAULT (100)
 ,Unita2 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Prezzo2 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Budget2 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,PercLoco2 Decimal (18,2) NOT NULL   DEFAULT (100)
 ,Unita3 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Prezzo3 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Budget3 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,PercLoco3 Decimal (18,2) NOT NULL   DEFAULT (100)
 ,Unita4 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Prezzo4 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Budget4 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,PercLoco4 Decimal (18,2) NOT NULL   DEFAULT (100)
 ,Unita5 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Prezzo5 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Budget5 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,PercLoco5 Decimal (18,2) NOT NULL   DEFAULT (100)
 ,Unita6 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Prezzo6 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Budget6 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,PercLoco6 Decimal (18,2) NOT NULL   DEFAULT (100)
 ,Unita7 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Prezzo7 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Budget7 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,PercLoco7 Decimal (18,2) NOT NULL   DEFAULT (100)
 ,Unita8 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Prezzo8 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Budget8 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,PercLoco8 Decimal (18,2) NOT NULL   DEFAULT (100)
 ,Unita9 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Prezzo9 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Budget9 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,PercLoco9 Decimal (18,2) NOT NULL   DEFAULT (100)
 ,Unita10 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Prezzo10 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Budget10 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,PercLoco10 Decimal (18,2) NOT NULL   DEFAULT (100)
 ,Unita11 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Prezzo11 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Budget11 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,PercLoco11 Decimal (18,2) NOT NULL   DEFAULT (100)
 ,Unita12 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Prezzo12 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Budget12 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,PercLoco12 Decimal (18,2) NOT NULL   DEFAULT (100)
 ,Idtipo int NULL
 )
GO
CREATE TABLE  BudgetsCoFinanziati(
 IdAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdProgetto int NULL
 ,IdContatto int NOT NULL  DEFAULT (0)
 ,IdConto int NOT NULL  DEFAULT (0)
 ,ContoReport nvarchar (40)  NULL
 ,BudgetTotale Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Perc Decimal (18,2) NOT NULL   DEFAULT (0)
 ,BudgetDonor Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Budget1 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Budget2 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Budget3 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Budget4 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Budget5 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Budget6 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Budget7 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Budget8 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Budget9 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Budget10 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Budget11 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Budget12 Decimal (18,2) NOT NULL   DEFAULT (0)
 )
GO
CREATE TABLE  BudgetsCoFinanziatori(
 IdAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdProgetto int NULL
 ,IdContatto int NOT NULL  DEFAULT (0)
 ,Perc Decimal (18,2) NOT NULL   DEFAULT (0)
 )
GO
CREATE TABLE  BudgetsMae(
 IdAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdProgetto int NULL
 ,DataInizio smalldatetime NULL
 ,DataFine smalldatetime NULL
 ,Interim int NULL
 ,ResiduoImpegnato bit NOT NULL  DEFAULT (0)
 ,IdConto int NULL
 ,BudgetItem nvarchar (40)  NULL
 ,NomeConto nvarchar (100)  NULL
 ,BudgetTotale Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Variazioni Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Compensazioni Decimal (18,2) NOT NULL   DEFAULT (0)
 ,CostoTotale Decimal (18,2) NOT NULL   DEFAULT (0)
 ,CostoMae Decimal (18,2) NOT NULL   DEFAULT (0)
 ,OngMonetario Decimal (18,2) NOT NULL   DEFAULT (0)
 ,OngValorizzato Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Terzi Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Altri Decimal (18,2) NOT NULL   DEFAULT (0)
 ,CostoTotaleLoco Decimal (18,2) NOT NULL   DEFAULT (0)
 ,CostoTotaleNonLoco Decimal (18,2) NOT NULL   DEFAULT (0)
 ,ImportoAmmissibile Decimal (18,2) NOT NULL   DEFAULT (0)
 ,ImportoNonAmmissibile Decimal (18,2) NOT NULL   DEFAULT (0)
 ,ResiduoAttivo Decimal (18,2) NOT NULL   DEFAULT (0)
 ,ResiduoImpegnato1 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,SpeseAnticipate Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaTerzi decimal (5,2)  NULL
 ,QuotaOng decimal (5,2)  NULL
 ,QuotaAltri decimal (5,2)  NULL
 ,QuotaOngV Decimal (18,2) NOT NULL   DEFAULT (0)
 ,CostoTotaleCash Decimal (18,2) NULL 
 ,CostoTotaleRipartito DECIMAL (18,2)  NULL
 ,CostoTotaleADebito DECIMAL (18,2)  NULL
 ,IdContatto int NULL
 ,CostoFornitori DECIMAL (18,2)  NULL
 ,FornitoriPrecedente DECIMAL (18,2)  NULL
 ,FornitoriIncrementi DECIMAL (18,2)  NULL
 ,FornitoriDecrementi DECIMAL (18,2)  NULL
 ,FornitoriSaldo DECIMAL (18,2)  NULL
 ,IdValuta int NULL
 ,BudgetDisponibile Decimal (18,2) NOT NULL   DEFAULT (0)
 )
GO
CREATE TABLE  BudgetsMaeQuote(
 IdAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdProgetto int NULL
 ,DataInizio smalldatetime NULL
 ,DataFine smalldatetime NULL
 ,Interim int NULL
 ,ResiduoImpegnato bit NOT NULL  DEFAULT (0)
 ,IdConto int NULL
 ,BudgetItem nvarchar (40)  NULL
 ,NomeConto nvarchar (100)  NULL
 ,BudgetTotale Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Variazioni Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Budget1 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Variazioni1 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaPL1 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaOng1 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaOngV1 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaAltri1 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Budget2 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Variazioni2 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaPL2 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaOng2 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaOngV2 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaAltri2 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Budget3 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Variazioni3 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaPL3 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaOng3 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaOngV3 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaAltri3 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Budget4 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Variazioni4 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaPL4 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaOng4 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaOngV4 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaAltri4 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Budget5 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Variazioni5 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaPL5 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaOng5 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaOngV5 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaAltri5 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Budget6 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Variazioni6 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaPL6 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaOng6 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaOngV6 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaAltri6 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Budget7 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Variazioni7 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaPL7 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaOng7 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaOngV7 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaAltri7 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Budget8 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Variazioni8 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaPL8 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaOng8 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaOngV8 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaAltri8 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Budget9 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Variazioni9 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaPL9 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaOng9 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaOngV9 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaAltri9 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Budget10 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Variazioni10 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaPL10 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaOng10 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaOngV10 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaAltri10 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Budget11 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Variazioni11 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaPL11 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaOng11 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaOngV11 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaAltri11 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Budget12 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Variazioni12 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaPL12 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaOng12 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaOngV12 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaAltri12 Decimal (18,2) NOT NULL   DEFAULT (0)
 )
GO
CREATE TABLE  BudgetVenditeIncassi(
 ID int NOT NULL  IDENTITY(1,1) 
 ,IdDebito int NULL
 ,IdConto int NULL
 ,NRrate real NULL
 ,RataNr smallint NULL
 ,IdData smalldatetime NULL
 ,DataPagamento smalldatetime NULL
 ,ImportoPagamento Decimal (18,2) NULL 
 ,Note Nvarchar(Max) NULL
 ,IDPagamento int NULL
 ,IDBanca int NULL
 ,AliquotaIva float   NULL
 ,Pagato bit NULL
 ,importopagato Decimal (18,2) NULL 
 )
GO
CREATE TABLE  BudgetVenditeMensili(
 IDDebito int NOT NULL  IDENTITY(1,1) 
 ,IdBudget int NULL
 ,IdConto int NULL
 ,NRrate real NULL
 ,RataNr smallint NULL
 ,DataPagamento smalldatetime NULL
 ,ImportoPagamento Decimal (18,2) NULL 
 ,Note Nvarchar(Max) NULL
 ,AliquotaIva float   NULL
 ,IDPagamento int NULL
 ,IDBanca int NULL
 )
GO
CREATE TABLE  bustedettaglio (
 IdBusta int NULL
 ,IdProgetto int NULL
 ,IDConto int NULL
 ,PercentualeProgetto Decimal (18,2) NULL 
 ,ImportoDepositi Decimal (18,2) NULL 
 ,ImportoPrelievi Decimal (18,2) NULL 
 ,EuroDepositi Decimal (18,2) NULL 
 ,EuroPrelievi Decimal (18,2) NULL 
 ,Description nvarchar (60)  NULL
 ,Ref_Nr nvarchar (50)  NULL
 ,DataReport datetime NULL
 ,id int NOT NULL  IDENTITY(1,1) 
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,IDConto1 int NULL
 ,IdProgettoAdmin int NOT NULL  DEFAULT (0)
 )
GO
CREATE TABLE  BustePagaIrpef(
 IdAutonumber int NOT NULL  IDENTITY(1,1) 
 ,idbusta int NULL
 ,idConto int NOT NULL  DEFAULT (0)
 ,ImportoDare DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ImportoAvere DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Comodoautonumbersede int NULL
 ,idsedelocale int NULL
 )
GO
CREATE TABLE  BustePagaLocoLocalCharges(
 IdAutonumber int NOT NULL  IDENTITY(1,1) 
 ,Descrizione nvarchar (50)  NULL
 ,idConto int NOT NULL  DEFAULT (0)
 ,idSede int NOT NULL  DEFAULT (0)
 ,idStato int NOT NULL  DEFAULT (0)
 ,idSedeLocale int NOT NULL  DEFAULT (0)
 ,Comodoautonumbersede int NOT NULL  DEFAULT (0)
 )
GO
CREATE TABLE BustePaga2024 (
 IDTransazione int  IDENTITY(1,1) NOT NULL
, NumeroTransazione int NULL
, IdSede int NULL
, IdProg int NULL
, IdTipoR int NULL
, IdStato Int Null
, Ordine int NULL
, DataTransazione smalldatetime NULL
, DataReport smalldatetime NULL
, DataFattura smalldatetime NULL
, IDConto int NULL
, IDContoCp int NULL
, IdProgetto int NULL
, IDContatto int NULL
, IdProgettoRendiconto int NULL
, Badge nvarchar(20) NULL
, IdValuta int NULL
, idGruppo int NULL
, IdSedeCompetenza int NULL
, idSedeAmm int NULL
, idPagamento int NULL
, Description nvarchar(255) NULL
, Ref_Nr nvarchar(255) NULL
, ImportoDepositi decimal(18, 2) NOT NULL Default 0
, ImportoPrelievi decimal(18, 2) NOT NULL Default 0
, EuroDepositi decimal(18, 2) NOT NULL Default 0
, EuroPrelievi decimal(18, 2) NOT NULL Default 0
, PercOneri decimal(18, 10) NOT NULL Default 0
, Dare decimal(18, 2) NULL
, Avere decimal(18, 2) NULL
, Differenza decimal(18, 2) NULL
, TassoCambio decimal(18, 2) NULL
, Spunta smallint NULL
, Correzione smallint NULL
, Definito smallint NULL
, QuotaOng Bit Not Null Default 0
, NrRes INT NULL
, Quantita Decimal(12, 2) NULL
, Prezzo Decimal(18, 2) NULL
, NrPr nvarchar(20) NULL
, Seleziona Bit Not Null Default 0
, Acconti Decimal(18,2)  Null 
, Pagamento Decimal(18,2)  Null 
 )
GO
CREATE TABLE BustePagaStd2024 (
 Id int  IDENTITY(1, 1) NOT NULL
 ,  IdHq Int Null
 ,  IdTipoAnagrafica Int Null
 ,  IdContoD Int Null
 ,  IdGruppoD Int Null
 ,  IdContoA Int Null
 ,  Description Nvarchar(60) Null
 ,  QuotaOng Bit Not Null Default 0
 ,  IdStato Int Null
 )
GO
CREATE TABLE  BustePagaStandard(
 id int NOT NULL  IDENTITY(1,1) 
 ,TipoConto nvarchar (255)  NULL
 ,descrizione nvarchar (255)  NULL
 ,ComboBox nvarchar (255)  NULL
 ,IdConto int NULL
 ,conto nvarchar (40)  NULL
 ,descrizioneconto nvarchar (255)  NULL
 ,dare DECIMAL (18,2)  NULL
 ,avere DECIMAL (18,2)  NULL
 ,CampoStampa nvarchar (50)  NULL
 ,IdOrdineStampa int NULL
 )
GO
CREATE TABLE  TabellaContiSpesoSede (
	 id   int  IDENTITY(1,1) NOT NULL
,	 idConto   int  NULL
,	 Sel   bit  NULL
)
GO
CREATE TABLE  bustetabellacontiutili(
 ID int NULL
 ,Description nvarchar (250)  NULL
 ,IDConto int NULL
 ,IdProgetto int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,IDConto1 int NULL
 ,Tasso Decimal (18,2) NULL 
 ,IdPagamento int NULL
 )
GO
CREATE TABLE  bustetesta(
 IdBustaPaga int NOT NULL  IDENTITY(1,1) 
 ,IDContatto int NULL
 ,Debito_Credito nvarchar (7)  NULL
 ,DataBusta datetime NULL
 ,DataPagamento datetime NULL
 ,IdSede int NULL
 ,IdValuta int NULL
 ,NumeroTransazione int NULL
 ,InpsDipendente float   NULL
 ,InailDipendente float   NULL
 ,InpsDatore float   NULL
 ,InailDatore float   NULL
 ,DetrazioneIrpef float   NULL
 ,ConguaglioIrpef float   NULL
 ,Debito_CreditoConguaglio nvarchar (7)  NULL
 ,IrpefLorda float   NULL
 ,AltreTrattenute float   NULL
 ,Acconti float   NULL
 ,IdBusta int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,IdProgetto int NULL
 ,DataReport datetime NULL
 ,AccontiPagamenti float   NULL
 ,Donazione float   NULL
 ,NettoInBusta float   NULL
 ,IrpefNetta float   NULL
 ,AddRegionale float   NULL
 ,AddComunale float   NULL
 ,ArrPrecedente Decimal (18,2) NULL 
 ,ArrAttuale Decimal (18,2) NULL 
 ,IdSedeAmm int NULL
 ,Oneri0 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Oneri1 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Oneri2 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Oneri3 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Oneri4 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,OneriOng0 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,OneriOng1 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,OneriOng2 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,OneriOng3 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,OneriOng4 Decimal (18,2) NOT NULL   DEFAULT (0)
 ,ImponibileInps DECIMAL (18,2)  NULL
 ,ImponibileInail DECIMAL (18,2)  NULL
 ,AlInps DECIMAL (18,2)  NULL
 ,AlInail DECIMAL (18,2)  NULL
 )
GO
CREATE TABLE  BusteTestaPagamento(
 IdBusta int NULL
 ,IDConto int NULL
 ,IDgruppo int NULL
 ,ImportoPrelievi Decimal (18,2) NULL 
 ,EuroPrelievi Decimal (18,2) NULL 
 ,Description nvarchar (60)  NULL
 ,Ref_Nr nvarchar (50)  NULL
 ,DataReport datetime NULL
 ,id int NOT NULL  IDENTITY(1,1) 
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,numerotransazione int NULL
 ,idValuta int NULL
 ,idprogettorendiconto int NULL
 ,Datapagamento datetime NULL
 ,idsede int NULL
 ,IdSedeAmm int NULL
 )
GO
CREATE TABLE  CalcoloForfait(
 ID int NOT NULL  IDENTITY(1,1) 
 ,DataTransazione datetime NULL
 ,idProgetto int NULL
 ,idconto int NULL
 ,TitoloBreve nvarchar (30)  NULL
 ,ImportoRecuperoSpese Decimal (18,2) NULL 
 ,ImportoSpeso Decimal (18,2) NULL 
 ,ImportoForfaitRegistrato Decimal (18,2) NULL 
 ,ImportoForfait Decimal (18,2) NULL 
 ,ImportoNote Decimal (18,2) NULL 
 ,ImportoNoteDaEmmettere Decimal (18,2) NULL 
 ,Nomeconto nvarchar (60)  NULL
 )
GO
CREATE TABLE  cambi(
 ID int NOT NULL  IDENTITY(1,1) 
 ,IdValuta int NULL
 ,Inizio datetime NULL
 ,Fine datetime NULL
 ,Tasso float   NULL
 ,IdProgetto int NULL
 ,IdSede int NULL
 ,TassoCalcolato float   NULL
 ,ComodoAutoNumber int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
Create Table CambiWhat (
 IDNum int IDENTITY(1,1) NOT NULL
 , IDEuro Int Null 
 , ID Int Null 
 , IT Nvarchar(50) NULL
 , EN Nvarchar(50) NULL
 , ES Nvarchar(50) NULL
 , PO Nvarchar(50) NULL
 , FR Nvarchar(50) NULL
 )
GO
CREATE TABLE  CambiDiretti(
 ID int NOT NULL  IDENTITY(1,1) 
 ,IdValuta int NULL
 ,Inizio datetime NULL
 ,Fine datetime NULL
 ,Tasso float   NULL
 ,IdProgetto int NULL
 ,IdSede int NULL
 ,TassoCalcolato float   NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  CambiFissi(
 ID int NOT NULL  IDENTITY(1,1) 
 ,IdValuta int NULL
 ,Inizio smalldatetime NULL
 ,Fine smalldatetime NULL
 ,Tasso decimal (18,6)  NULL
 ,IdProgetto int NOT NULL  DEFAULT (0)
 ,IdSede int NULL
 ,TassoCalcolato decimal (18,6)  NOT NULL  DEFAULT (0)
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,IdValutaReport int NULL
 ,Dividi bit NULL
 )
GO
CREATE TABLE  CambiInfoEuro(
 idAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,IsoValuta nvarchar (10)  NULL
 ,Inizio datetime NULL
 ,Fine datetime NULL
 ,Tasso float   NULL
 ,ComodoAutoNumberSede Decimal (18,2) NULL 
 ,idsedelocale Decimal (18,2) NULL 
 )
GO
CREATE TABLE  cambistati(
 ID int NOT NULL 
 ,IdValuta int NULL
 ,Inizio smalldatetime NULL
 ,Fine smalldatetime NULL
 ,Tasso float   NULL
 ,IdProgetto int NULL
 ,IdSede int NULL
 ,TassoCalcolato float   NULL
 ,ComodoAutonumberSede int NULL
 ,IdSedeLocale int NULL
 )
GO
CREATE TABLE  CambiUic(
 IdAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IsoValuta nvarchar (10)  NULL
 ,Inizio datetime NULL
 ,Fine datetime NULL
 ,Tasso Decimal (18,4) NOT NULL   DEFAULT (1)
 ,IdValuta nvarchar (5)  NULL
 ,IdProgetto int NULL
 ,IdSede int NULL
 ,TassoCalcolato float NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  CambiUn(
 ID int NOT NULL  IDENTITY(1,1) 
 ,IsoValuta nvarchar (5)  NULL
 ,IdValuta int NULL
 ,Inizio smalldatetime NULL
 ,Fine smalldatetime NULL
 ,Tasso decimal (18,6)  NULL
 ,IdProgetto int NOT NULL  DEFAULT (0)
 ,IdSede int NULL
 ,TassoCalcolato decimal (18,6)  NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  CambiaDiretto(
 ID int NOT NULL  IDENTITY(1,1) 
 ,IdProgetto int NOT NULL  DEFAULT (0)
 ,Inizio smalldatetime NULL
 ,Fine smalldatetime NULL
 ,IsoValuta nvarchar (10)  NULL
 ,IsoValutaR nvarchar (10)  NULL
 ,IdValuta int NULL
 ,IdValutaR int NULL
 ,Tasso decimal (18,6)  NULL
 ,TassoBase decimal (18,6)  NOT NULL  DEFAULT (0)
 ,Dividi bit Not NULL  DEFAULT (1)
 )
GO
CREATE TABLE  cashbalance(
 Date datetime NULL
 ,Description nvarchar (25)  NULL
 ,Bank int NULL
 ,Cash int NULL
 ,CashOnField int NULL
 ,Suspenses int NULL
 ,IdSede int NULL
 ,IdAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,IdValuta int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,Idprogetto int NULL
 )
GO
CREATE TABLE  Cespiti (
 IDAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdCespite int NULL
 ,NumeroTransazione int NULL
 ,IdSede int NULL
 ,IdOrigine int NULL
 ,IdField int NULL
 ,DataInizioProcedura smalldatetime NULL
 ,DataAcquisto smalldatetime NULL
 ,DataInstallazione smalldatetime NULL
 ,IdProgetto int NULL
 ,IDConto int NULL
 ,IDContatto int NULL
 ,Marca nvarchar (60)  NULL
 ,Descrizione nvarchar (255)  NULL
 ,IdValuta int NULL
 ,PrezzoUnitario numeric (19,2)  NULL
 ,Quantità numeric (19,2)  NULL
 ,QuotaAmm numeric (19,2)  NULL
 ,QuotaAmmAcc numeric (19,2)  NULL
 ,Importo numeric (19,2)  NULL
 ,Euro numeric (19,2)  NULL
 ,IDFondo int NULL
 ,DataTransazione smalldatetime NULL
 ,NumeroFattura nvarchar (15)  NULL
 ,Titolo nvarchar (60)  NULL
 ,IDCondizioni int NULL
 ,IDCQuota int NULL
 ,IdSedeCompetenza int NULL
 ,IdSedeLocale int NULL
 )
GO
CREATE TABLE  CespitiAmmortamenti(
 IDAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdCespite int NULL
 ,NumeroTransazione int NULL
 ,IdSede int NULL
 ,DataInizio smalldatetime NULL
 ,DataFine smalldatetime NULL
 ,IdProgetto int NULL
 ,IDConto int NULL
 ,IDCondizioni int NULL
 ,Descrizione nvarchar (255)  NULL
 ,IdValuta int NULL
 ,Importo numeric (19,2)  NULL
 ,Euro numeric (19,2)  NULL
 ,IDCQuota int NULL
 ,DataTransazione smalldatetime NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  CespitiConservazione(
 ID int NOT NULL 
 ,Descrizione nvarchar (60)  NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  CespitiGareOfferte(
 IDAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdCespite int NULL
 ,IdTipoOfferta int NULL
 ,DataAvvio smalldatetime NULL
 ,Chiusa bit NOT NULL  DEFAULT (0)
 ,DataFine smalldatetime NULL
 ,Description nvarchar (255)  NULL
 ,IdValuta int NULL
 ,Importo numeric (19,2)  NULL
 ,Euro numeric (19,2)  NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  CespitiOfferte(
 IDAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdCespite int NULL
 ,IdTipoOfferta int NULL
 ,IDContatto int NULL
 ,DataOfferta smalldatetime NULL
 ,Approvata bit NOT NULL  DEFAULT (0)
 ,DataApprovazione smalldatetime NULL
 ,Description nvarchar (255)  NULL
 ,IdValuta int NULL
 ,Importo numeric (19,2)  NULL
 ,Euro numeric (19,2)  NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  CespitiProceduraAcquisti(
 ID int NOT NULL 
 ,Descrizione nvarchar (60)  NULL
 ,Minimo numeric (19,2)  NULL
 ,Massimo numeric (19,2)  NULL
 ,Finanziatore nvarchar (20)  NULL
 ,IdTipo int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  CespitiTipoBene(
 ID int NOT NULL 
 ,Descrizione nvarchar (60)  NULL
 )
GO
CREATE TABLE  chiamate(
 IDChiamata int NOT NULL  IDENTITY(1,1) 
 ,IDContatto int NULL
 ,IDFunzione int NULL
 ,DataChiamata datetime NULL
 ,Oggetto nvarchar (255)  NULL
 ,Richiami datetime NULL
 ,Note Nvarchar(Max) NULL
 ,IdTipo int NULL
 ,Durata int NULL
 ,IDRisorsa int NULL
 ,ComodoAutoNumber int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  chiusura(
 IDConto int NULL
 ,IdContatto int NULL
 ,IdProgetto int NULL
 ,DataTransazione smalldatetime NULL
 ,Chiudere bit NOT NULL  DEFAULT ('0')
 ,IDC_Partita int NULL
 ,IDC_Partita_Apertura int NULL
 ,IdChiave nvarchar (50)  NULL
 ,IdTipoConto int NULL
 ,Importo Decimal (18,2) NULL 
 ,Euro Decimal (18,2) NULL 
 ,IdValuta int NULL
 ,ImportoCash Decimal (18,2) NULL 
 ,EuroCash Decimal (18,2) NULL 
 ,idMacro int NULL
 ,idMacro1 int NULL
 ,IdProgettoRendiconto int NULL
 ,BudgetItem nvarchar (20)  NULL
 ,TipoConto int NULL
 ,idsedecompetenza int NULL
 ,idautonumber int NOT NULL  IDENTITY(1,1) 
 )
GO
CREATE TABLE  ClassificazioneBilanciStati(
 IdAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdStato int NULL
 ,IdTipo int NULL
 ,DescrizioneTipo nvarchar (255)  NULL
 ,IdMacro int NULL
 ,Quadro nvarchar (255)  NULL
 ,Posizione1 nvarchar (255)  NULL
 ,descrizione1 nvarchar (255)  NULL
 ,Posizione2 nvarchar (255)  NULL
 ,descrizione2 nvarchar (255)  NULL
 ,Posizione3 nvarchar (255)  NULL
 ,descrizione3 nvarchar (255)  NULL
 ,Posizione4 nvarchar (255)  NULL
 ,descrizione4 nvarchar (255)  NULL
 ,Posizione5 nvarchar (255)  NULL
 ,descrizione5 nvarchar (255)  NULL
 ,IdGruppi nvarchar (255)  NULL
 ,Descrizione nvarchar (255)  NULL
 ,IdGruppo int NULL
 )
GO
CREATE TABLE  ClassificazioneBilanciStatiConti(
 IdAutonumber int NOT NULL  IDENTITY(1,1) 
 ,Idgruppo int NULL
 ,IdCollega int NULL
 )
GO
CREATE TABLE  ClientiAnticipoFatture(
 ID int NOT NULL  IDENTITY(1,1) 
 ,IdScadenziario int NULL
 ,IdFornitore int NULL
 ,NumeroFattura nvarchar (50)  NULL
 ,DataFattura smalldatetime NULL
 ,NRrate real NULL
 ,RataNr smallint NULL
 ,DataEmissione smalldatetime NULL
 ,DataPresentazione smalldatetime NULL
 ,DataScadenza smalldatetime NULL
 ,ImportoPagamento Decimal (18,2) NULL 
 ,IDBanca int NULL
 ,ABI nvarChar(8) NULL
 ,CAB nvarChar (6)  NULL
 ,idTransazione int NULL
 ,Pagato bit NOT NULL  DEFAULT (0)
 ,Presentata bit NOT NULL  DEFAULT (0)
 ,Note Nvarchar(Max) NULL
 ,NumeroRiba int NULL
 ,Emetti bit NOT NULL  DEFAULT (0)
 )
GO
CREATE TABLE  ClientiCrediti(
 IdDebito int NOT NULL  IDENTITY(1,1) 
 ,IDFornitore int NULL
 ,DataEmissione smalldatetime NULL
 ,ImportoDebito Decimal (18,2) NULL 
 ,Descrizione nvarchar (50)  NULL
 ,IdPagamento int NULL
 ,IDBanca int NULL
 ,idProgettoRendiconto int NULL
 ,idTransazione int NULL
 ,idsede int NULL
 ,DataRegistrazione smalldatetime NULL
 ,numerofattura nvarchar (50)  NULL
 ,riba bit NOT NULL  DEFAULT (0)
 ,Presentata bit NOT NULL  DEFAULT (0)
 ,Bloccata bit NOT NULL  DEFAULT (0)
 ,IdValuta int NULL
 ,ImportoDebitoVal decimal(18,2) NULL
 ,TassoC decimal(18,4) NULL
 )
GO
CREATE TABLE  ClientiFattureAnticipate(
 IdAutonumber int NOT NULL  IDENTITY(1,1) 
 ,NumeroDistinta int NULL
 ,dataDistinta smalldatetime NULL
 ,MioABI nvarChar(8)  NULL
 ,MioCAB nvarChar (6)  NULL
 ,MioCCORRENTE nvarchar (30)  NULL
 ,Miocin char (1)  NULL
 ,CodiceSia nvarchar (5)  NULL
 ,NumeroRiba int NULL
 ,IdFornitore int NULL
 ,NumeroFattura int NULL
 ,DataFattura smalldatetime NULL
 ,DataScadenza smalldatetime NULL
 ,ImportoRiba Decimal (18,2) NULL 
 ,ABI nvarChar(8)  NULL
 ,CAB nvarChar (6)  NULL
 ,CCORRENTE nvarchar (30)  NULL
 ,Cin char (1)  NULL
 ,Banca nvarchar (100)  NULL
 ,NFatture nvarchar (500)  NULL
 ,idBancaSbf int NULL
 )
GO
CREATE TABLE  ClientiImpegniContatore(
 IDAutonumber int NOT NULL  IDENTITY(1,1) 
 ,Anno int NULL
 ,Contatore decimal (18,0)  NULL
 )
GO
CREATE TABLE  ClientiImpegniProgetti(
 IDAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IDImpegno decimal (18,0)  NULL
 ,Descrizione nvarchar (255)  NULL
 ,IDConto int NULL
 ,IDAttivita int NULL
 ,IDGeoProvenienza int NULL
 ,Imponibile DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,IdTraIva int NULL
 ,DataScadenza smalldatetime NULL
 ,Numerotransazione int NULL
 ,IDSede int NULL
 )
GO
CREATE TABLE  ClientiImpegniProgettiTesta(
 IDAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IDContatto int NULL
 ,IDImpegno decimal (18,0)  NULL
 ,IdTraIva int NULL
 ,IdPagamento int NULL
 ,Descrizione nvarchar (255)  NULL
 ,ImportoTotale DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,DataContratto smalldatetime NULL
 ,NumeroContratto nvarchar (30)  NULL
 ,NR_Ref nvarchar (15)  NULL
 )
GO
CREATE TABLE  ClientiImpegniSpesi(
 IDAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IDImpegno decimal (18,0)  NULL
 ,IDTransazione int NULL
 ,Descrizione nvarchar (255)  NULL
 ,DataAcquisto smalldatetime NULL
 ,IDAttivita int NULL
 ,IDGeoProvenienza int NULL
 ,IDConto int NULL
 ,IdTraIva int NULL
 ,Imponibile DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,NR_Ref nvarchar (15)  NULL
 ,IDImpegnoDettaglio decimal (18,0)  NULL
 ,Iva DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,IdValuta int NULL
 ,ImponibileValuta DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 )
GO
CREATE TABLE  ClientiIncassi(
 ID int NOT NULL  IDENTITY(1,1) 
 ,IdDebito int NULL
 ,IdFornitore int NULL
 ,NRrate real NULL
 ,RataNr smallint NULL
 ,IdData smalldatetime NULL
 ,DataPagamento smalldatetime NULL
 ,ImportoPagamento Decimal (18,2) NULL 
 ,Note Nvarchar(Max) NULL
 ,IDPagamento int NULL
 ,IDBanca int NULL
 ,Pagato bit NULL
 ,DataPagato smalldatetime NULL
 ,ImportoPagato Decimal (18,2) NULL 
 ,idprogettoRendiconto int NULL
 ,idTransazione int NULL
 ,idsede int NULL
 ,Riba bit NOT NULL  DEFAULT (0)
 ,Bloccata bit NOT NULL  DEFAULT (0)
 ,Presentata bit NOT NULL  DEFAULT (0)
 ,numerofattura nvarchar (50)  NULL
 ,Seleziona bit NOT NULL  DEFAULT ('0')
 ,IdValuta int NULL
 ,ImportoPagamentoVal decimal(18,2) NULL
 ,ImportoPagatoVal decimal(18,2) NULL
 ,TassoC decimal(18,4) NULL
 )
GO
CREATE TABLE  ClientiRateIncassi(
 ID int NOT NULL  IDENTITY(1,1) 
 ,IdRata int NULL
 ,IdDebito int NULL
 ,IdTransazione int NULL
 ,IdFornitore int NULL
 ,DataPagato smalldatetime NULL
 ,ImportoPagato Decimal (18,2) NULL 
 ,IDBanca int NULL
 ,IdValuta int NULL
 ,ImportoPagatoVal decimal(18,2) NULL
 ,TassoC decimal(18,4) NULL
 )
GO
CREATE TABLE  ClientiRiba(
 ID int NOT NULL  IDENTITY(1,1) 
 ,IdScadenziario int NULL
 ,IdFornitore int NULL
 ,NumeroFattura nvarchar (50)  NULL
 ,DataFattura smalldatetime NULL
 ,NRrate real NULL
 ,RataNr smallint NULL
 ,DataEmissione smalldatetime NULL
 ,DataPresentazione smalldatetime NULL
 ,DataScadenza smalldatetime NULL
 ,ImportoPagamento Decimal (18,2) NULL 
 ,IDBanca int NULL
 ,ABI nvarChar(8) NULL
 ,CAB nvarChar (6)  NULL
 ,idTransazione int NULL
 ,Pagato bit NULL
 ,Presentata bit NULL
 ,Note Nvarchar(Max) NULL
 ,NumeroRiba int NULL
 ,Emetti bit NULL
 )
GO
CREATE TABLE  ClientiRibaEmesse(
 IdAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdRiba int NOT NULL  DEFAULT (0)
 ,IdContatto int NULL
 ,Blank char (1)  NULL
 ,TipoRecord char (2)  NULL
 ,IdprogrDistinta int NULL
 ,DataPagamento smalldatetime NULL
 ,Causale char (5)  NULL
 ,Importo Decimal (18,2) NULL 
 ,Segno char (1)  NULL
 ,ABI nvarChar(8)  NULL
 ,CAB nvarChar (6)  NULL
 ,CCorrente char (30)  NULL
 )
GO
CREATE TABLE  CodiceRegione(
 IdRegione smallint NOT NULL  IDENTITY(1,1) 
 ,Regione nvarchar (50)  NULL
 )
GO
CREATE TABLE  CodiciTrattPercipienti(
 idautonumber int NOT NULL  IDENTITY(1,1) 
 ,Descrizione nvarchar (50)  NULL
 ,CodTributo nvarchar (4)  NULL
 ,CodQuadro770 nvarchar (4)  NULL
 ,TipoCompenso nvarchar (35)  NULL
 ,PercImponibile DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,PercentualeRA DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Causale770 nvarchar (1)  NULL
 ,TipoIVA int NOT NULL  DEFAULT (0)
 ,ConvenzioniInternApplicabile bit NOT NULL  DEFAULT (0)
 ,IdContoNaturaCompenso int NOT NULL  DEFAULT (0)
 ,IdContoRitenuta int NOT NULL  DEFAULT (0)
 )
GO
CREATE TABLE  CodiciTrattPrevidenza(
 idautonumber int NOT NULL  IDENTITY(1,1) 
 ,Descrizione nvarchar (50)  NULL
 ,CodTributo nvarchar (4)  NULL
 ,CodQuadro770 nvarchar (4)  NULL
 ,TipoCompenso nvarchar (35)  NULL
 ,PercImponibile DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,PercPrev DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Causale770 nvarchar (1)  NULL
 ,TipoIVA int NOT NULL  DEFAULT (0)
 ,IdContoPrevidenza int NOT NULL  DEFAULT (0)
 )
GO
CREATE TABLE  CodiciTributo(
 IdTributo float NOT NULL
 ,Descrizione nvarchar (255)  NULL
 )
GO
CREATE TABLE  comuni(
 DES_COMUNE nvarchar (50)  NULL
 ,DES_PROVIN nvarchar (2)  NULL
 ,COD_CAP int NULL
 ,IdStato int NULL
 ,IdAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  CondizioniPagamento(
 IDPagamento int NOT NULL  IDENTITY(1,1) 
 ,Descrizione nvarchar (50)  NULL
 ,NRrate nvarchar (50)  NULL
 ,IDDecorrenza int NULL
 ,Scadenza1 int NULL
 ,Scadenza2 int NULL
 ,Scadenza3 int NULL
 ,Scadenza4 int NULL
 ,Scadenza5 int NULL
 ,Scadenza6 int NULL
 ,Scadenza7 int NULL
 ,Scadenza8 int NULL
 ,Scadenza9 int NULL
 ,Scadenza10 int NULL
 ,Scadenza11 int NULL
 ,Scadenza12 int NULL
 ,Oltre12 smallint NULL
 ,IdTipoRimessa int NULL
 ,ComodoAutoNumberSede int NULL
 ,idsedelocale int NULL
 ,RataAnticipo DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 )
GO
CREATE TABLE  CondizioniPagamentoDecorrenza(
 IDDecorrenza int NOT NULL  IDENTITY(1,1) 
 ,Descrizione nvarchar (50)  NULL
 ,GiornoScadenza real NULL
 ,GiornoScadenza1 real NULL
 ,GiornoScadenza2 real NULL
 ,GiornoScadenza3 real NULL
 ,ComodoAutoNumberSede int NULL
 ,idsedelocale int NULL
 ,mese1 int NULL
 ,mese2 int NULL
 ,mese3 int NULL
 )
GO
CREATE TABLE  CondizioniPagamentoTipoIncasso(
 IdTipoRimessa int NOT NULL  IDENTITY(1,1) 
 ,Descrizione nvarchar (50)  NULL
 ,ComodoAutoNumberSede int NULL
 ,idsedelocale int NULL
 )
GO
CREATE TABLE  contatoreND(
 Id int NOT NULL  IDENTITY(1,1) 
 ,Contatore int NULL
 ,IdDate datetime NULL
 ,Descrizione nvarchar (100)  NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,Anno int NULL
 )
GO
CREATE TABLE  contatorepd(
 Id int NOT NULL  IDENTITY(1,1) 
 ,Contatore Decimal (18,2) NULL 
 ,IdDate datetime NULL
 ,Descrizione nvarchar (100)  NULL
 ,IdDataInvio datetime NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,IdDataRiepilogativo datetime NULL
 ,Liquidazione int NULL
 ,UltimaPaginaLgg int NULL
 ,UltimaDataLgg datetime NULL
 ,UltimoProgrLgg int NULL
 ,TotaleDare int NULL
 ,TotaleAvere int NULL
 )
GO
CREATE TABLE  ContattiRaggruppa (
 ID   int  IDENTITY(1,1) NOT NULL,
 idCancella  Int Not Null,
 IdNuovo  Int Not Null 
)
GO
CREATE TABLE ContattiRaggruppaBadge (
 ID int IDENTITY(1,1) NOT NULL
 , BadgeCancella NVarChar(20) NULL
 , BadgeNuovo  NVarChar(20) NOT NULL
 )
GO
CREATE TABLE  contatti(
 IdAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,IdContatto int NULL
 ,NomeSocietà nvarchar (50)  NULL
 ,Indirizzo nvarchar (255)  NULL
 ,Città nvarchar (50)  NULL
 ,StatoOProvincia nvarchar (20)  NULL
 ,CAP nvarchar (20)  NULL
 ,IdStato int NULL
 ,IdTipoAnagrafica int NULL
 ,IdSede int NULL
 ,idpagamento int NULL
 ,TelefonoUfficio nvarchar (30)  NULL
 ,NumeroFax nvarchar (30)  NULL
 ,IndirizzoPostaElettronica nvarchar (50)  NULL
 ,ChiamatoDa nvarchar (50)  NULL
 ,Note Nvarchar(Max) NULL
 ,Settore1 nvarchar (50)  NULL
 ,Settore2 nvarchar (50)  NULL
 ,Settore3 nvarchar (50)  NULL
 ,Natoa nvarchar (35)  NULL
 ,ProvinciaNascita nvarchar (2)  NULL
 ,Il datetime NULL
 ,Codicefiscale nvarchar (16)  NULL
 ,PartitaIva nvarchar (13)  NULL
 ,ImpHConsulente float   NULL
 ,ImportoMensile float   NULL
 ,ProvvigioniPM float   NULL
 ,ProvvigioniADV float   NULL
 ,DataInContr datetime NULL
 ,DataScaContr datetime NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,IdGruppo int NULL
 ,cin varchar (5)  NULL
 ,Iban varchar (50)  NULL
 ,Swift varchar (50)  NULL
 ,Bic varchar (12)  NULL
 ,ABI nvarChar(8) NULL
 ,CAB nvarChar (6) NULL
 ,CCORRENTE nvarchar (30)  NULL
 ,Banca varchar (100)  NULL
 ,Sportello varchar (100)  NULL
 ,Intestatario varchar (50)  NULL
 ,Mnemo nvarchar (50)  NULL
 ,Sesso nvarchar (1)  NULL
 ,Badge nvarchar (20)  NULL
 ,Sito nvarchar (255)  NULL
 ,Chiuso Bit Not  NULL Default '0'
 ,ID_Card Nvarchar(20) Null
 ,ID_NSSF Nvarchar(20) Null
 ,ID_WHI Nvarchar(20) Null
 ,Sel Bit Null
 ,I_Proj Bit Null
 )
GO
CREATE TABLE  contattidaelenco(
 IDFunzione int NOT NULL  IDENTITY(1,1) 
 ,IDContatto int NULL
 ,TelefonoUfficio nvarchar (30)  NULL
 ,TelefonoCellulare nvarchar (30)  NULL
 ,NumeroFax nvarchar (30)  NULL
 ,IndirizzoPostaElettronica nvarchar (50)  NULL
 ,Nome nvarchar (50)  NULL
 ,Cognome nvarchar (50)  NULL
 ,Funzione nvarchar (50)  NULL
 ,ChiamatoDa int NULL
 ,Note Nvarchar(Max) NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  contattiIndAmm(
 IdAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,NomeSocietà nvarchar (50)  NULL
 ,Indirizzo nvarchar (255)  NULL
 ,Città nvarchar (50)  NULL
 ,StatoOProvincia nvarchar (20)  NULL
 ,CAP nvarchar (20)  NULL
 ,IdStato int NULL
 ,TelefonoUfficio nvarchar (30)  NULL
 ,NumeroFax nvarchar (30)  NULL
 ,IndirizzoPostaElettronica nvarchar (50)  NULL
 ,IdContatto int NULL
 )
GO
CREATE TABLE  contattiIndSped(
 IdAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,NomeSocietà nvarchar (50)  NULL
 ,Indirizzo nvarchar (255)  NULL
 ,Città nvarchar (50)  NULL
 ,StatoOProvincia nvarchar (20)  NULL
 ,CAP nvarchar (20)  NULL
 ,IdStato int NULL
 ,TelefonoUfficio nvarchar (30)  NULL
 ,NumeroFax nvarchar (30)  NULL
 ,IndirizzoPostaElettronica nvarchar (50)  NULL
 ,IdContatto int NULL
 )
GO
CREATE TABLE  contattiRinnovi(
 IdAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,DataContratto datetime NULL
 ,IdContatto int NULL
 )
GO
CREATE TABLE  ContattiSedi(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,idContatto int NOT NULL 
 ,idSede int NOT NULL 
 )
GO
CREATE TABLE  conti (
  IdConto   int  NULL,
  NumeroConto   nvarchar (80) NULL,
  NomeConto   nvarchar (100) NULL,
  IDTipoConto   int  NULL,
  ContoReport   nvarchar (50) NULL,
  IdProgetto   int  NULL,
  IdGruppoCoge   int  NULL,
  IdChiave   nvarchar (50) NULL,
  category   nvarchar (30) NULL,
  Number   nvarchar (20) NULL,
  Descrizione   nvarchar (100) NULL,
  IdSede   int  NULL,
  IdAutoNumber   int  IDENTITY(1,1) NOT NULL,
  IdMastro   int  NULL,
  ComodoAutoNumberSede   int  NULL,
  idSedeLocale   int  NULL,
  idgruppi   nvarchar (25) NULL,
  Seleziona   bit  NULL,
  FirstBudget   numeric (19, 2) NULL,
  Revisions   numeric (19, 2) NULL,
  BudgetEuro   numeric (19, 2) NULL,
  SpesoEuro   numeric (19, 2) NULL,
  IdTitolo   int  NULL,
  UnMisura   nvarchar (20) NULL,
  Quant   decimal (18, 2) NULL,
  Price   decimal (18, 2) NULL 
 , IdAreaBil   INT NULL
 , IdQuadro   INT NULL
 , IdAreaEts   Numeric(3,1) NULL
 , IdGruppiEts   nvarchar(25) NULL
 , IdBilETS   INT NULL
 , IdEcon   INT NULL
 )
GO
CREATE TABLE  contiTitoli (
    IdProgetto   int  NULL,
    IdTitolo   int  NULL,
    T1   nvarchar (10) NULL,
    DT1   nvarchar (100) NULL,
    T2   nvarchar (10) NULL,
    DT2   nvarchar (100) NULL,
    T3   nvarchar (10) NULL,
    DT3   nvarchar (100) NULL,
    T4   nvarchar (10) NULL,
    DT4   nvarchar (100) NULL,
    T5   nvarchar (10) NULL,
    DT5   nvarchar (100) NULL,
    BudgetItem   nvarchar (40) NULL,
    Titolo   nvarchar (100) NULL,
    Id   int  IDENTITY(1,1) NOT NULL
   )
GO
CREATE TABLE ContiRes (
 ID int  IDENTITY(1,1) NOT NULL
, IDConto int  NULL
, CDiretto Bit NOT NULL Default 1
, Partner nvarchar(30) NULL
, NrAtt Int NULL
, Res1 Decimal(18,2) NULL
, Res2 Decimal(18,2) NULL
, Res3 Decimal(18,2) NULL
, Res4 Decimal(18,2) NULL
, Res5 Decimal(18,2) NULL
, Res6 Decimal(18,2) NULL
, Res7 Decimal(18,2) NULL
, Res8 Decimal(18,2) NULL
, Res9 Decimal(18,2) NULL
, Res10 Decimal(18,2) NULL
, Res11 Decimal(18,2) NULL
, Res12 Decimal(18,2) NULL
, Res13 Decimal(18,2) NULL
, Res14 Decimal(18,2) NULL
, Res15 Decimal(18,2) NULL
, Res16 Decimal(18,2) NULL
, Res17 Decimal(18,2) NULL
, Res18 Decimal(18,2) NULL
, Res19 Decimal(18,2) NULL
, Res20 Decimal(18,2) NULL
, OtherRes  Decimal(18,2) NULL
)
GO
CREATE TABLE  contiapertura(
 IDConto int NULL
 ,IdProgetto int NULL
 ,Importo float   NULL
 ,Euro float   NULL
 ,DataTransazione datetime NULL
 ,Chiudere smallint NULL
 ,IDC_Partita int NULL
 ,IDContatto int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  ContiBadge(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,achi int NOT NULL  DEFAULT ((1))
 ,idConto int NOT NULL 
 )
GO
CREATE TABLE  ContiDipendenze(
 IDAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdConto int NULL
 ,IDSede int NULL
 ,IDDipendenza int NULL
 )
GO
CREATE TABLE  ContiForfait(
 IDAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IDconto int NULL
 ,Forfait Decimal (18,2) NULL 
 ,QuotaForfait Decimal (18,2) NULL 
 ,EuroDefinitivo Decimal (18,2) NULL 
 ,Descrizione nvarchar (100)  NULL
 ,DataReportDefinitivo datetime NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,QuotaFissa bit NULL
 )
GO
CREATE TABLE  ContiIrap(
 IdAutonumber int NOT NULL  IDENTITY(1,1) 
 ,idGruppo int NOT NULL  DEFAULT (0)
 )
GO
CREATE TABLE  ContiOneriStruttura(
 Id int NOT NULL  IDENTITY(1,1) 
 ,IdGruppo int NULL
 )
GO
CREATE TABLE  contributi(
 idContributo int NOT NULL  IDENTITY(1,1) 
 ,ID int NULL
 ,Contribuente nvarchar (50)  NULL
 ,Valore1 int NULL
 ,Cash int NULL
 ,ValoreRendicontato int NULL
 ,CashRendicontato int NULL
 ,IdTipoContributo int NULL
 ,ContributoOng smallint NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  ControlloProceduraAcquisti(
 IdAutonumber int NOT NULL  IDENTITY(1,1) 
 ,DutyDate smalldatetime NULL
 ,IdSede int NULL
 ,IdConto int NULL
 ,IdFornitore int NULL
 ,IdProcedura int NULL
 ,Descrizione nvarchar (250)  NULL
 ,IdValuta int NULL
 ,Quantita numeric (19,2)  NULL
 ,Prezzo numeric (19,2)  NULL
 ,Amount numeric (19,2)  NULL
 ,AmountEuro numeric (19,2)  NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  countryrapresentative(
 IdSede int NULL
 ,CountryRappresentative int NULL
 ,IdDateStart datetime NULL
 ,IdDateEnd datetime NULL
 ,IdAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  CoverList(
 Id int NOT NULL  IDENTITY(1,1) 
 ,idProgetto int NULL
 ,idSede int NULL
 ,NumeroTransazione int NULL
 )
GO
CREATE TABLE  DateBilancio(
 Id decimal (18,0)  NOT NULL  IDENTITY(1,1) 
 ,DataInizio smalldatetime NULL
 ,DataIntermedia smalldatetime NULL
 ,DataFine smalldatetime NULL
 )
GO
CREATE TABLE  datereport(
 ID int NULL
 ,IdData datetime NULL
 ,KindOfReport nvarchar (75)  NULL
 ,Periodo smallint NULL
 ,IdAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  DatiAzienda(
 ID int NOT NULL  IDENTITY(1,1) 
 ,Nome nvarchar (255)  NULL
 ,Via nvarchar (255)  NULL
 ,Città nvarchar (255)  NULL
 ,CAP nvarchar (5)  NULL
 ,Provincia nvarchar (2) NULL
 ,DataCons smalldatetime NULL
 ,IdStato int NULL
 ,IdPagamento int NULL
 ,IdIncasso int NULL
 ,Codicefiscale nvarchar (16)  NULL
 ,PartitaIva nvarchar (13)  NULL
 ,CodiceSia Char (5) NULL
, EnteCBI nvarchar(25) NULL
 ,IdentificativoCBI nvarchar (50) NULL
 ,ABI nvarChar(8) NULL
 ,CAB nvarChar (6) NULL
 ,CCORRENTE nvarchar (30)  NULL
 ,cin varchar (5)  NULL
 ,Iban varchar (50)  NULL
 ,Bic varchar (12)  NULL
 ,Banca varchar (100)  NULL
 ,Intestatario varchar (50)  NULL
 ,IdTipoAzienda int NULL
 ,ModuloFattura bit NULL
 ,TelefonoUfficio nvarchar (30)  NULL
 ,NumeroFax nvarchar (30)  NULL
 ,IndirizzoPostaElettronica nvarchar (255)  NULL
 ,SITO nvarchar (255)  NULL
 ,NumeroREA nvarchar (20)  NULL
 ,Codice_FattEl nvarchar (7)  NULL
 ,CodiceINPS nvarchar (20)  NULL
 ,CodiceINAIL nvarchar (20)  NULL
 ,CapitaleSociale Decimal(18,2)  NULL
 ,SocioUnico Bit not null default'0'
 ,IdPaese Char(2) NULL
 ,PEC nvarchar (255)  NULL
 ,RegimeFiscale nvarchar (4)  NULL
 ,RegimeFisco nvarchar (100) NULL
 ,StatoLiquidazione nvarchar (2) NOT NULL Default 'LN'
 ,AttivitaIG Nvarchar(Max) NULL 
 ,SezioneRU Nvarchar(Max) NULL
 ,Sedi Nvarchar(Max) NULL
 ,Attivita Nvarchar(Max) NULL
 ,OrganoGoverno nvarchar (100) NOT NULL Default 'LN'
 ,RappresentanteLegale nvarchar (100) NULL 
 ,CFRappresentanteLegale nvarchar(16) NULL 
 )
GO
CREATE TABLE  DatiGenerali(
 ID int NOT NULL  IDENTITY(1,1) 
 ,Descrizione nvarchar (50)  NULL
 ,DataCons smalldatetime NULL
 ,IdPagamento int NULL
 ,Contatore int NULL
 )
GO
CREATE TABLE  descrizione(
 Description nvarchar (70)  NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  descrizione_buste_paga(
 description nvarchar (255)  NULL
 )
GO
CREATE TABLE  DipAnagrafica(
 IdAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdContatto int NOT NULL  DEFAULT (0)
 ,IdTipo int NOT NULL  DEFAULT (0)
 ,IdCentroCosto int NOT NULL  DEFAULT (0)
 ,idCogeco int NOT NULL  DEFAULT (0)
 ,IdContratto int NOT NULL  DEFAULT (0)
 ,NomeCognome nvarchar (50)  NULL
 ,DataAssunzione smalldatetime NULL
 ,PercStraordinari decimal (18,0)  NULL
 ,OreGiorno DECIMAL (18,2)  NULL
 ,OreSettimana DECIMAL (18,2)  NULL
 ,OreAssenza DECIMAL (18,2)  NULL
 ,Assenteismo DECIMAL (18,2)  NULL
 ,SettimaneLavoro DECIMAL (18,2)  NULL
 ,GiorniFerie DECIMAL (18,2)  NULL
 ,GiorniPermessi int NOT NULL  DEFAULT (0)
 ,RiduzioneOrario DECIMAL (18,2)  NULL
 ,IdTipoOrario int NOT NULL  DEFAULT (0)
 ,TfrAccantonato DECIMAL (18,2)  NULL
 )
GO
CREATE TABLE  DipBudget(
 IdAutonumber int NOT NULL  IDENTITY(1,1) 
 ,Descrizione nvarchar (50)  NULL
 ,Anno int NOT NULL 
 ,NumDip int NOT NULL  DEFAULT (1)
 ,Decorrenza smalldatetime NULL
 ,IdContatto int NOT NULL  DEFAULT (0)
 ,IdTipo int NOT NULL  DEFAULT (0)
 ,IdCentroCosto int NOT NULL  DEFAULT (0)
 ,idCogeco int NOT NULL  DEFAULT (0)
 ,IdContratto int NOT NULL  DEFAULT (0)
 ,IdContoCosto int NOT NULL  DEFAULT (0)
 ,IdContoOneriSociali int NOT NULL  DEFAULT (0)
 ,IdContoInail int NOT NULL  DEFAULT (0)
 ,IdContoTfr int NOT NULL  DEFAULT (0)
 ,IdTipoOrario int NOT NULL  DEFAULT (1)
 ,OreGiorno DECIMAL (18,2)  NULL
 ,OreSettimana DECIMAL (18,2)  NULL
 ,SettimaneLavoro DECIMAL (18,2)  NULL
 ,GiorniFerie DECIMAL (18,2)  NULL
 ,GiorniPermessi DECIMAL (18,2)  NULL
 ,RiduzioneOrario DECIMAL (18,2)  NULL
 ,Minimo DECIMAL (18,2)  NULL
 ,Contingenza DECIMAL (18,2)  NULL
 ,Edr DECIMAL (18,2)  NULL
 ,Anzianità DECIMAL (18,2)  NULL
 ,IndFunzione DECIMAL (18,2)  NULL
 ,SuperMinimo DECIMAL (18,2)  NULL
 ,RimborsiSpese DECIMAL (18,2)  NULL
 ,AlInps DECIMAL (18,2)  NULL
 ,AlInail DECIMAL (18,2)  NULL
 ,AlInpsDip DECIMAL (18,2)  NULL
 ,AlInailDip DECIMAL (18,2)  NULL
 ,CostoOrario decimal (18,3)  NULL
 ,InpsOrario decimal (18,3)  NULL
 ,InailOrario decimal (18,3)  NULL
 ,TotaleCostoOrario decimal (18,3)  NULL
 ,TotaleOre DECIMAL (18,2)  NULL
 ,Imponibile DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 )
GO
CREATE TABLE  DipCartellini(
 IdAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdContatto int NOT NULL  DEFAULT (0)
 ,DataEMattina datetime NULL
 ,DataUMattina datetime NULL
 ,DataEPom datetime NULL
 ,DataUPom datetime NULL
 ,DataEExtra datetime NULL
 ,DataUExtra datetime NULL
 )
GO
CREATE TABLE  DipCcnl(
 IdAutonumber int NOT NULL  IDENTITY(1,1) 
 ,Descrizione nvarchar (50)  NULL
 ,IdTipoOrario int NOT NULL  DEFAULT (1)
 ,OreGiorno DECIMAL (18,2)  NULL
 ,OreSettimana DECIMAL (18,2)  NULL
 ,SettimaneLavoro DECIMAL (18,2)  NULL
 ,GiorniFerie DECIMAL (18,2)  NULL
 ,GiorniPermessi DECIMAL (18,2)  NULL
 ,RiduzioneOrario DECIMAL (18,2)  NULL
 ,Minimo DECIMAL (18,2)  NULL
 ,Contingenza DECIMAL (18,2)  NULL
 ,Edr DECIMAL (18,2)  NULL
 ,IndFunzione DECIMAL (18,2)  NULL
 ,Imponibile DECIMAL (18,2)  NULL
 ,AlInps DECIMAL (18,2)  NOT NULL  DEFAULT ((2884 + 919) / 100)
 ,AlInail DECIMAL (18,2)  NOT NULL  DEFAULT (220 / 100)
 ,AlInpsDip DECIMAL (18,2)  NOT NULL  DEFAULT (919 / 100)
 ,AlInailDip DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,CostoOrario decimal (18,3)  NULL
 ,InpsOrario decimal (18,3)  NULL
 ,InailOrario decimal (18,3)  NULL
 ,TotaleCostoOrario decimal (18,3)  NULL
 )
GO
CREATE TABLE  DipCenco(
 IdAutonumber int NOT NULL  IDENTITY(1,1) 
 ,Descrizione nvarchar (50)  NOT NULL  DEFAULT (0)
 ,OreFunzionamento decimal (5,2)  NOT NULL  DEFAULT (0)
 ,SettimaneLavoro decimal (5,2)  NOT NULL  DEFAULT (0)
 ,Produzione bit NOT NULL  DEFAULT (1)
 ,IdContoCosto int NOT NULL  DEFAULT (0)
 ,IdContoOneriSociali int NOT NULL  DEFAULT (0)
 ,IdContoInail int NOT NULL  DEFAULT (0)
 ,IdContoTfr int NOT NULL  DEFAULT (0)
 ,IdExtra1 int NOT NULL  DEFAULT (0)
 )
GO
CREATE TABLE  DipContratti(
 IdAutonumber int NOT NULL  IDENTITY(1,1) 
 ,Decorrenza smalldatetime NULL
 ,IdContatto int NOT NULL  DEFAULT (0)
 ,IdTipo int NOT NULL  DEFAULT (0)
 ,IdCentroCosto int NOT NULL  DEFAULT (0)
 ,idCogeco int NOT NULL  DEFAULT (0)
 ,IdContratto int NOT NULL  DEFAULT (0)
 ,IdContoCosto int NOT NULL  DEFAULT (0)
 ,IdContoOneriSociali int NOT NULL  DEFAULT (0)
 ,IdContoInail int NOT NULL  DEFAULT (0)
 ,IdContoTfr int NOT NULL  DEFAULT (0)
 ,IdTipoOrario int NOT NULL  DEFAULT (1)
 ,OreGiorno DECIMAL (18,2)  NULL
 ,OreSettimana DECIMAL (18,2)  NULL
 ,SettimaneLavoro DECIMAL (18,2)  NULL
 ,GiorniFerie DECIMAL (18,2)  NULL
 ,GiorniPermessi DECIMAL (18,2)  NULL
 ,RiduzioneOrario DECIMAL (18,2)  NULL
 ,Minimo DECIMAL (18,2)  NULL
 ,Contingenza DECIMAL (18,2)  NULL
 ,Edr DECIMAL (18,2)  NULL
 ,Anzianità DECIMAL (18,2)  NULL
 ,IndFunzione DECIMAL (18,2)  NULL
 ,SuperMinimo DECIMAL (18,2)  NULL
 ,RimborsiSpese DECIMAL (18,2)  NULL
 ,AlInps DECIMAL (18,2)  NULL
 ,AlInail DECIMAL (18,2)  NULL
 ,AlInpsDip DECIMAL (18,2)  NULL
 ,AlInailDip DECIMAL (18,2)  NULL
 ,CostoOrario decimal (18,3)  NULL
 ,InpsOrario decimal (18,3)  NULL
 ,InailOrario decimal (18,3)  NULL
 ,TotaleCostoOrario decimal (18,3)  NULL
 )
GO
CREATE TABLE  DipGiornilavoro(
 IdAutonumber int NOT NULL  IDENTITY(1,1) 
 ,Data smalldatetime NULL
 ,OreMattina DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,OrePom DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,OreExtra DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,OreAssenzaMal DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Giornoferie bit NOT NULL  DEFAULT (0)
 )
GO
CREATE TABLE  DipOrariLavoro(
 IdAutonumber int NOT NULL  IDENTITY(1,1) 
 ,Descrizione nvarchar (50)  NULL
 ,OreSettimana decimal (5,2)  NULL
 ,SettimaneLavoro decimal (5,2)  NULL
 ,GiorniFerie int NULL
 ,GiorniPermessi int NULL
 ,RiduzioneOrario DECIMAL (18,2)  NULL
 ,OreGiorno decimal (5,2)  NULL
 ,LavOrdPercFestNotturno decimal (5,2)  NOT NULL  DEFAULT (50)
 ,LavOrdPercNotturno decimal (5,2)  NOT NULL  DEFAULT (50)
 ,LavOrdPercFestivi decimal (5,2)  NOT NULL  DEFAULT (35)
 ,LavStrPercFestNotturno decimal (5,2)  NOT NULL  DEFAULT (75)
 ,LavStrPercFestivi decimal (5,2)  NOT NULL  DEFAULT (55)
 ,LavStrPercNotturno decimal (5,2)  NOT NULL  DEFAULT (50)
 ,LavStrPercSino8 decimal (5,2)  NOT NULL  DEFAULT (30)
 ,LavStrPercOltre8 decimal (5,2)  NOT NULL  DEFAULT (40)
 )
GO
CREATE TABLE  DipTipo(
 IdAutonumber int NOT NULL  IDENTITY(1,1) 
 ,Descrizione nvarchar (50)  NULL
 )
GO
CREATE TABLE  directorybackup(
 NumeroSede int NULL
 ,NomeFile nvarchar (200)  NULL
 ,DirectoryFile nvarchar (200)  NULL
 ,IdAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  directoryhq(
 NumeroSede int NULL
 ,NomeFile nvarchar (200)  NULL
 ,DirectoryFile nvarchar (200)  NULL
 ,IdAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  directorysede(
 NumeroSede int NULL
 ,NomeFile nvarchar (200)  NULL
 ,DirectoryFile nvarchar (200)  NULL
 ,IdAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  dizionario(
 Id int NULL
 ,Italiano nvarchar (255)  NULL
 ,Inglese nvarchar (255)  NULL
 ,Francese nvarchar (255)  NULL
 ,Spagnolo nvarchar (255)  NULL
 ,Portoghese nvarchar (255)  NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,NomeTabella nvarchar (255)  NULL
 ,IdAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,budgetitem nvarchar (40)  NULL
 )
GO
CREATE TABLE  Dodicesimi(
 IdPeriodo int NOT NULL  IDENTITY(1,1) 
 ,Descrizione nvarchar (255)  NULL
 ,Dodicesimi float   NULL
 ,ComodoAutoNumberSede int NULL
 ,idsedelocale int NULL
 )
GO
Create table PrevisionaleCF (
  Id   int  NOT NULL IDENTITY(1,1) 
,  IdOrdine   int  NOT NULL
,  IT   nvarchar (50)  NULL
,  EN   nvarchar (50)  NULL
)
GO
CREATE TABLE  DonatoreCategoria(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,idDonatore int NOT NULL 
 ,idCategoria int NOT NULL 
 )
GO
CREATE TABLE  Donatori(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,idContatto int NOT NULL 
 ,DataInizio smalldatetime NULL
 ,Titolo nvarchar (25)  NULL
 ,Nome nvarchar (30)  NULL
 ,Cognome nvarchar (30)  NULL
 ,Indirizzo nvarchar (70)  NULL
 ,cap nvarchar (5)  NULL
 ,Citta nvarchar (70)  NULL
 ,StatoOProvincia nvarchar (30)  NULL
 ,idSottotipo int NULL
 ,idorigine int NULL
 ,idsettore int NULL
 ,idcampagna int NULL
 ,idArea int NULL
 ,idStato int NULL
 ,Sospesa bit NOT NULL  DEFAULT ('0')
 ,IndirizzoPostaElettronica nvarchar (50)  NULL
 ,DataSospensione smalldatetime NULL
 ,Sesso nvarchar (1)  NULL
 ,CodiceFiscale nvarchar (16)  NULL
 ,PartitaIva nvarchar (13)  NULL
 ,TelCellulare nvarchar (50)  NULL
 ,Language nvarchar (2)  NULL
 ,TitoloStudio nvarchar (50)  NULL
 ,IndirizzoMailWork nvarchar (50)  NULL
 ,idTipoContatto int NOT NULL  DEFAULT ('0')
 )
GO
CREATE TABLE  DonatoriaAreeTipi(
 idSottoTipo int NOT NULL  IDENTITY(1,1) 
 ,idTipo int NOT NULL 
 ,Tipo nvarchar (75)  NULL
 )
GO
CREATE TABLE  DonatoriAree(
 idArea int NOT NULL  IDENTITY(1,1) 
 ,Tipo nvarchar (75)  NULL
 )
GO
CREATE TABLE  donatoriAreeInteresse(
 idTipo int NOT NULL  IDENTITY(1,1) 
 ,Tipo nvarchar (255)  NULL
 )
GO
CREATE TABLE  DonatoriCampagna(
 idCampagna int NOT NULL  IDENTITY(1,1) 
 ,Tipo nvarchar (255)  NULL
 )
GO
CREATE TABLE  DonatoriCategoria(
 idCategoria int NOT NULL  IDENTITY(1,1) 
 ,Tipo nvarchar (75)  NULL
 )
GO
CREATE TABLE  donatoriClassificazioneInteressi(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdContatto int NULL
 ,IdTipoInteresse int NULL
 ,IdAreaInteresse int NULL
 ,Note nvarchar (255)  NULL
 )
GO
CREATE TABLE  DonatoriDettagliInteresse(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,idDonatore int NOT NULL 
 ,idTipo int NOT NULL 
 )
GO
CREATE TABLE  DonatoriFlags(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdDonatore int NULL
 ,IdFlag int NULL
 ,NrStampe int NOT NULL  DEFAULT ((1))
 )
GO
CREATE TABLE  DonatoriMailing(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,idContatto int NOT NULL 
 ,Domiciliazione bit NOT NULL  DEFAULT (0)
 ,Inviti bit NOT NULL  DEFAULT (0)
 ,Rinnovo bit NOT NULL  DEFAULT (0)
 ,Mailing bit NOT NULL  DEFAULT (0)
 ,Info bit NOT NULL  DEFAULT (0)
 ,Bollettino bit NOT NULL  DEFAULT (0)
 ,Ringraziamento bit NOT NULL  DEFAULT (0)
 ,Ccp bit NOT NULL  DEFAULT (0)
 ,RicevutaFiscale bit NOT NULL  DEFAULT (0)
 ,Seleziona bit NOT NULL  DEFAULT (0)
 ,Professione nvarchar (50)  NULL
 ,Auguri bit NOT NULL  DEFAULT (0)
 ,Organizzazione nvarchar (150)  NULL
 ,Coniugato bit NOT NULL  DEFAULT (0)
 ,Figli bit NOT NULL  DEFAULT (0)
 )
GO
CREATE TABLE  DonatoriOrigine(
 idOrigine int NOT NULL  IDENTITY(1,1) 
 ,Tipo nvarchar (75)  NULL
 )
GO
CREATE TABLE  DonatoriSettore(
 idSettore int NOT NULL  IDENTITY(1,1) 
 ,Tipo nvarchar (75)  NULL
 )
GO
CREATE TABLE  DonatoriTipi(
 idTipo int NOT NULL  IDENTITY(1,1) 
 ,Tipo nvarchar (75)  NULL
 )
GO
CREATE TABLE  donatoriTipiInterese(
 idTipo int NOT NULL  IDENTITY(1,1) 
 ,Tipo nvarchar (255)  NULL
 )
GO
CREATE TABLE  DonatoriTipoAcesso(
 Id int NOT NULL 
 ,Tipo nvarchar (75)  NULL
 )
GO
CREATE TABLE  DonatoriVolontari(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,idContatto int NOT NULL 
 ,idRuolo int NULL
 ,idAttivita int NULL
 ,DataInizio smalldatetime NULL
 ,DataFine smalldatetime NULL
 )
GO
CREATE TABLE  DonatoriVolontariAttivita(
 idAttivita int NOT NULL  IDENTITY(1,1) 
 ,Tipo nvarchar (75)  NULL
 )
GO
CREATE TABLE  DonatoriVolontariRuolo(
 idRuolo int NOT NULL  IDENTITY(1,1) 
 ,Tipo nvarchar (75)  NULL
 )
GO
CREATE TABLE  Donazioni(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,idContatto int NOT NULL 
 ,DataInizio smalldatetime NULL
 ,NumeroBeneficiari int NOT NULL  DEFAULT (0)
 ,Beneficiari nvarchar (255)  NULL
 ,idArea int NULL
 ,idStato int NULL
 ,Sospesa bit NOT NULL  DEFAULT (0)
 ,DataSospensione smalldatetime NULL
 ,idValuta int NOT NULL  DEFAULT ((1001))
 )
GO
CREATE TABLE  DonazioniAperte(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,idBeneficiario int NULL
 ,DataInizio smalldatetime NULL
 ,NumeroBeneficiari int NOT NULL  DEFAULT (0)
 ,Beneficiari nvarchar (255)  NULL
 ,idArea int NULL
 ,idStato int NULL
 ,idConto int NOT NULL  DEFAULT (0)
 ,idPeriodo int NOT NULL  DEFAULT (0)
 ,idSottotipo int NULL
 ,idSettore int NULL
 ,Sospesa bit NOT NULL  DEFAULT (0)
 ,DataSospensione smalldatetime NULL
 ,idprogetto int NOT NULL  DEFAULT (10000001)
 ,idCorrispondente int NULL
 ,idSponsor int NULL
 ,idContoSad int NULL
 ,idContoPartner int NULL
 ,idDestinatario int NULL
 ,idReferente int NULL
 ,DataBlocco smalldatetime NULL
 )
GO
CREATE TABLE  DonazioniAree(
 idArea int NOT NULL  IDENTITY(1,1) 
 ,Tipo nvarchar (75)  NULL
 )
GO
CREATE TABLE  DonazioniAreeTipi(
 idSottoTipo int NOT NULL  IDENTITY(1,1) 
 ,idTipo int NOT NULL 
 ,Tipo nvarchar (75)  NULL
 )
GO
CREATE TABLE  DonazioniBeneficiari(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdContatto int NULL
 ,Madre nvarchar (75)  NULL
 ,Padre nvarchar (75)  NULL
 ,CondPadre nvarchar (75)  NULL
 ,CondMadre nvarchar (75)  NULL
 ,AffidatoA nvarchar (75)  NULL
 ,Fratelli int NOT NULL  DEFAULT (0)
 ,DataScheda smalldatetime NULL
 ,DataSospensione smalldatetime NULL
 ,Chiusa bit NOT NULL  DEFAULT (0)
 ,Sospesa bit NOT NULL  DEFAULT (0)
 ,CodiceScheda nvarchar (40)  NULL
 )
GO
CREATE TABLE  DonazioniDettagli(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,idDonazione int NOT NULL 
 ,idorigine int NULL
 ,idSettore int NULL
 ,idcampagna int NULL
 ,idSottotipo int NULL
 ,DataCampagna smalldatetime NULL
 ,QuotaOng DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Importo Decimal (18,2) NOT NULL   DEFAULT (0)
 ,QuotaControparte DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,idControparte int NULL
 )
GO
CREATE TABLE  DonazioniFlags(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,Descrizione nvarchar (50)  NULL
 )
GO
CREATE TABLE  DonazioniIncassi(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,idDonazione int NOT NULL  DEFAULT (0)
 ,idContatto int NULL
 ,iddonatore int NULL
 ,idConto int NULL
 ,idContoCp int NULL
 ,idProgetto int NULL
 ,Donazione Decimal (18,2) NULL 
 ,DataDonazione smalldatetime NULL
 ,NumeroTransazione int NULL
 ,idsedecompetenza int NULL
 ,idsedeAmm int NULL
 ,idValuta int NULL
 ,idsede int NULL
 ,IdArea int NULL
 ,IdBeneficiario int NULL
 ,DataInizio smalldatetime NULL
 ,idDonazioneRicevuta int NOT NULL  DEFAULT (0)
 ,Sede DECIMAL (18,2)  NULL
 ,Controparte decimal (18,2)  NULL
 ,DataFine smalldatetime NULL
 ,Description nvarchar (60)  NULL
 ,idperiodo int NULL
 ,Dono DECIMAL (18,2)  NULL
 ,idContoOng int NULL
 ,idContoPartner int NULL
 ,idOrigeCompensazione int NULL
 ,DonazioneV DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,DonoV DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,SedeV DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ControparteV DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,DataReport smalldatetime NULL
 ,Ref_Nr nvarchar (50)  NULL
 ,NrRicevuta decimal (10,0)  NULL
 )
GO
CREATE TABLE  DonazioniInviate(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,idDonazione int NOT NULL 
 ,idContatto int NOT NULL 
 ,idBanca int NOT NULL 
 ,Donazione Decimal (18,2) NOT NULL   DEFAULT (0)
 ,NumeroTransazione int NULL
 ,idsede int NULL
 ,DataTrasferimento smalldatetime NULL
 ,idConto int NULL
 ,DataInizio smalldatetime NULL
 ,Emetti bit NOT NULL  DEFAULT (0)
 ,DataFine smalldatetime NULL
 ,idCorrispondente int NULL
 ,idDistinta int NOT NULL  DEFAULT (0)
 ,Dono DECIMAL (18,2)  NULL
 ,idrigaincasso int NOT NULL  DEFAULT (0)
 )
GO
CREATE TABLE  DonazioniRicevute(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,idDonazione int NOT NULL 
 ,idContatto int NOT NULL 
 ,Donazione Decimal (18,2) NOT NULL   DEFAULT (0)
 ,NumeroTransazione int NULL
 ,idsede int NULL
 ,DataDonazione smalldatetime NULL
 ,Sospesa bit NOT NULL  DEFAULT (0)
 ,DataSospensione smalldatetime NULL
 ,idPeriodo int NOT NULL  DEFAULT (0)
 ,idBeneficiario int NOT NULL  DEFAULT (0)
 ,idConto int NULL
 ,QuotaControparte DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,idControparte int NULL
 ,idContoInvii int NULL
 ,note nvarchar (4000)  NULL
 ,idValuta int NOT NULL  DEFAULT ((1001))
 ,OnHold bit Not NULL
 ,DataBlocco smalldatetime NULL
 )
GO
CREATE TABLE  DonazioniRicevuteBenefattori(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,idDonazione int NULL
 ,idContatto int NOT NULL 
 ,DataDonazione smalldatetime NULL
 )
GO
CREATE TABLE  DonazioniSponsorizzazioni(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,idDonazione int NOT NULL  DEFAULT (0)
 ,idSponsor int NULL
 ,iddonatore int NULL
 )
GO
CREATE TABLE  DonazioniTipi(
 idTipo int NOT NULL  IDENTITY(1,1) 
 ,Tipo nvarchar (75)  NULL
 )
GO
CREATE TABLE [DonazioniBeneficiariInfo](
[Id] [int] IDENTITY(1,1) NOT NULL,
[IdContatto] [int] NOT NULL,
[Data] [smalldatetime] NULL,
[Tipo] [nvarchar](50) NULL,
[Descrizione] [nvarchar](250) NULL,
[Flag] [bit] NOT NULL DEFAULT ((0))
) ON [PRIMARY]
GO
CREATE TABLE [DonazioniDonatoriInfo](
[Id] [int] IDENTITY(1,1) NOT NULL,
[IdContatto] [int] NOT NULL,
[Data] [smalldatetime] NULL,
[Tipo] [nvarchar](50) NULL,
[Descrizione] [nvarchar](250) NULL,
[Flag] [bit] NOT NULL DEFAULT ((0))
) ON [PRIMARY]
GO
CREATE TABLE [DonazioniImages](
[Id] [int] IDENTITY(1,1) NOT NULL,
[IdContatto] [int] NOT NULL,
[Data] [smalldatetime] NULL,
[Immagine] [image] NULL
) ON [PRIMARY] TEXTIMAGE_ON [PRIMARY]
GO
CREATE TABLE [DonazioniInfo](
[Id] [int] IDENTITY(1,1) NOT NULL,
[IdContatto] [int] NOT NULL,
[Data] [smalldatetime] NULL,
[Tipo] [nvarchar](50) NULL,
[Descrizione] [nvarchar](250) NULL,
[Flag] [bit] NOT NULL DEFAULT ((0))
) ON [PRIMARY]
GO
CREATE TABLE  ElaborazioniBilanci(
 Id int NOT NULL  IDENTITY(1,1) 
 ,Nome char (50)  NULL
 ,IdData datetime NULL
 ,NomeUtente char (50)  NULL
 ,InCorso bit NULL
 )
GO
CREATE TABLE  Elencocoordinamenti(
 IdAreaGeo int NULL
 ,Descrizione nvarchar (255)  NULL
 ,IdSedePrincipale int NULL
 ,idsede int NULL
 ,idstatoCoordinamento int NULL
 ,Coordinamento nvarchar (255)  NULL
 ,idstatoSede int NULL
 ,Sede nvarchar (255)  NULL
 ,idstatoDipendenza int NULL
 ,idDipendenza int NULL
 ,Dipendenza nvarchar (255)  NULL
 ,idAutonumber int NOT NULL  IDENTITY(1,1) 
 )
GO
CREATE TABLE  ElencoFiles(
 IdTabella int NOT NULL  IDENTITY(1,1) 
 ,Descrizione nvarchar (50)  NULL
 ,Tipo bit NULL
 ,Fatto bit NULL
 ,Numero smallint NULL
 )
GO
CREATE TABLE  ElencoFilesScadenze(
 IdTabella int NOT NULL  IDENTITY(1,1) 
 ,Descrizione nvarchar (50)  NULL
 ,Tipo bit NULL
 ,Fatto bit NULL
 ,Numero smallint NULL
 ,Cosa nvarchar (50)  NULL
 )
GO
CREATE TABLE  ElencoFondi(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,id int NOT NULL 
 ,idMacro int NOT NULL 
 ,idconto int NOT NULL 
 )
GO
CREATE TABLE  ElencoIva(
 testo nvarchar (1798)  NULL
 )
GO
CREATE TABLE  elencoreports(
 IdAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,Modulo nvarchar (25)  NULL
 ,Tipo nvarchar (50)  NULL
 ,Nome nvarchar (255)  NULL
 ,Descrizione nvarchar (255)  NULL
 ,NomeForm nvarchar (100)  NULL
 ,Visibile bit NULL
 )
GO
CREATE TABLE  elencosedi(
 IdSede int NOT NULL  IDENTITY(1,1) 
 ,Città nvarchar (50)  NULL
 ,Indirizzo nvarchar (60)  NULL
 ,StatoOProvincia nvarchar (20)  NULL
 ,CAP nvarchar (20)  NULL
 ,IdStato int NULL
 ,TelefonoUfficio nvarchar (30)  NULL
 ,NumeroFax nvarchar (30)  NULL
 ,IndirizzoPostaElettronica nvarchar (50)  NULL
 ,Note nvarchar (255)  NULL
 ,ComodoAutoNumber int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,idDataInvio datetime NULL
 ,DataDefPSlip smalldatetime NULL
 )
GO
CREATE TABLE  ElencoSediBilanci(
 Id int NOT NULL 
 ,Flag bit NOT NULL  DEFAULT (0)
 )
GO
CREATE TABLE  ElencoSediDipendenze(
 IdSede int NULL
 ,Città nvarchar (50)  NULL
 ,Indirizzo nvarchar (60)  NULL
 ,StatoOProvincia nvarchar (20)  NULL
 ,CAP nvarchar (20)  NULL
 ,IdStato int NULL
 ,TelefonoUfficio nvarchar (30)  NULL
 ,NumeroFax nvarchar (30)  NULL
 ,IndirizzoPostaElettronica nvarchar (50)  NULL
 ,Note nvarchar (255)  NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,idDataInvio datetime NULL
 ,idDipendenze int NOT NULL  IDENTITY(1,1) 
 ,IdDipendenza int NULL
 )
GO
CREATE TABLE  ElencoTabelle(
 IDAutonumber int NOT NULL  IDENTITY(1,1) 
 ,NomeTabella nvarchar (255)  NULL
 )
GO
CREATE TABLE  ElencoTabelleInstallazione(
 IDAutonumber int NOT NULL  IDENTITY(1,1) 
 ,NomeTabella nvarchar (255)  NULL
 )
GO
CREATE TABLE  ErroriBilancio(
 ID int NOT NULL 
 ,NumeroTransazione int NULL
 ,DataTransazione smalldatetime NULL
 ,IDConto int NULL
 ,IDContatto int NULL
 ,IdValuta int NULL
 ,idprogettoRendiconto int NULL
 ,IdSede int NULL
 )
GO
CREATE TABLE  EstrazioneAllegatiBilancioPC(
 IdAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,Ordine int NULL
 ,Idmacro int NULL
 ,IDgruppo int NULL
 ,anno int NULL
 ,Natura nvarchar (255)  NULL
 ,Dettagli nvarchar (255)  NULL
 ,Aperture DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Incrementi DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Decrementi DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 )
GO
CREATE TABLE  EstrazioneAllegatiBilancioProgPC(
 IdAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,Ordine int NULL
 ,Idmacro int NULL
 ,IDgruppo int NULL
 ,Idprogettorendiconto int NULL
 ,anno int NULL
 ,Natura nvarchar (255)  NULL
 ,Dettagli nvarchar (255)  NULL
 ,Aperture DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Incrementi DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Decrementi DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 )
GO
CREATE TABLE  F24Debiti(
 ID int NOT NULL  IDENTITY(1,1) 
 ,IdDebito int NULL
 ,IdConto int NULL
 ,NRrate real NULL
 ,RataNr smallint NULL
 ,IdData smalldatetime NULL
 ,DataPagamento smalldatetime NULL
 ,ImportoPagamento Decimal (18,2) NULL 
 ,Note Nvarchar(Max) NULL
 ,IDPagamento int NULL
 ,IDBanca int NULL
 ,AliquotaIva float   NULL
 )
GO
CREATE TABLE  F24Gruppi(
 IdGruppoF24 int NOT NULL  IDENTITY(1,1) 
 ,Descrizione nvarchar (50)  NULL
 )
GO
CREATE TABLE  F24Pagamenti(
 IdData smalldatetime NULL
 ,ImportoPagamento Decimal (18,2) NULL 
 ,Coderario1 smallint NULL
 ,ErImpo1 Decimal (18,2) NULL 
 ,CrErImpo1 Decimal (18,2) NULL 
 ,Coderario2 smallint NULL
 ,ErImpo2 Decimal (18,2) NULL 
 ,CrErImpo2 Decimal (18,2) NULL 
 ,Coderario3 smallint NULL
 ,ErImpo3 Decimal (18,2) NULL 
 ,CrErImpo3 Decimal (18,2) NULL 
 ,Coderario4 smallint NULL
 ,ErImpo4 Decimal (18,2) NULL 
 ,CrErImpo4 Decimal (18,2) NULL 
 ,Coderario5 smallint NULL
 ,ErImpo5 Decimal (18,2) NULL 
 ,CrErImpo5 Decimal (18,2) NULL 
 ,Coderario6 smallint NULL
 ,ErImpo6 Decimal (18,2) NULL 
 ,CrErImpo6 Decimal (18,2) NULL 
 ,Coderario7 smallint NULL
 ,ErImpo7 Decimal (18,2) NULL 
 ,CrErImpo7 Decimal (18,2) NULL 
 ,Coderario8 smallint NULL
 ,ErImpo8 Decimal (18,2) NULL 
 ,CrErImpo8 Decimal (18,2) NULL 
 ,Coderario9 smallint NULL
 ,ErImpo9 Decimal (18,2) NULL 
 ,CrErImpo9 Decimal (18,2) NULL 
 ,CodInps1 smallint NULL
 ,InpsImpo1 Decimal (18,2) NULL 
 ,CrInpsImpo1 Decimal (18,2) NULL 
 ,CodInps2 smallint NULL
 ,InpsImpo2 Decimal (18,2) NULL 
 ,CrInpsImpo2 Decimal (18,2) NULL 
 ,CodInps3 smallint NULL
 ,InpsImpo3 Decimal (18,2) NULL 
 ,CrInpsImpo3 Decimal (18,2) NULL 
 ,CodInps4 smallint NULL
 ,InpsImpo4 Decimal (18,2) NULL 
 ,CrInpsImpo4 Decimal (18,2) NULL 
 ,Reg1 smallint NULL
 ,RegImpo1 Decimal (18,2) NULL 
 ,CrRegImpo1 Decimal (18,2) NULL 
 ,Reg2 smallint NULL
 ,RegImpo2 Decimal (18,2) NULL 
 ,CrRegImpo2 Decimal (18,2) NULL 
 ,Reg3 smallint NULL
 ,RegImpo3 Decimal (18,2) NULL 
 ,CrRegImpo3 Decimal (18,2) NULL 
 ,Reg4 smallint NULL
 ,RegImpo4 Decimal (18,2) NULL 
 ,CrRegImpo4 Decimal (18,2) NULL 
 ,Reg5 smallint NULL
 ,RegImpo5 Decimal (18,2) NULL 
 ,CrRegImpo5 Decimal (18,2) NULL 
 ,Reg6 smallint NULL
 ,RegImpo6 Decimal (18,2) NULL 
 ,CrRegImpo6 Decimal (18,2) NULL 
 ,Reg7 smallint NULL
 ,RegImpo7 Decimal (18,2) NULL 
 ,CrRegImpo7 Decimal (18,2) NULL 
 ,Inail1 smallint NULL
 ,InailImpo1 Decimal (18,2) NULL 
 ,CrInailImpo1 Decimal (18,2) NULL 
 ,Inail2 smallint NULL
 ,InailImpo2 Decimal (18,2) NULL 
 ,CrInailImpo2 Decimal (18,2) NULL 
 ,Inail3 smallint NULL
 ,InailImpo3 Decimal (18,2) NULL 
 ,CrInailImpo3 Decimal (18,2) NULL 
 ,Altri1 smallint NULL
 ,AltriImpo1 Decimal (18,2) NULL 
 ,CrAltriImpo1 Decimal (18,2) NULL 
 ,Altri2 smallint NULL
 ,AltriImpo2 Decimal (18,2) NULL 
 ,CrAltriImpo2 Decimal (18,2) NULL 
 ,Altri3 smallint NULL
 ,AltriImpo3 Decimal (18,2) NULL 
 ,CrAltriImpo3 Decimal (18,2) NULL 
 ,DataPagamento smalldatetime NULL
 ,Pagato bit NULL
 ,importopagato Decimal (18,2) NULL 
 )
GO
CREATE TABLE  F24Riclassifica(
 ID int NOT NULL  IDENTITY(1,1) 
 ,IdConto int NULL
 ,IdGruppoF24 smallint NULL
 )
GO
CREATE TABLE  fatturaDescrizone(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdFattura decimal (18,0)  NOT NULL 
 ,descrizione nvarchar (4000)  NULL
 )
GO
CREATE TABLE  FatturaDettaglio(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdFattura decimal (18,0)  NULL
 ,descrizione nvarchar (4000)  NULL
 ,Quantità Decimal (18,2) NULL 
 ,Prezzo Decimal (18,2) NULL 
 ,ImportoValuta Decimal (18,2) NULL 
 ,ImportoEuro Decimal (18,2) NULL 
 ,AliquotaIva decimal (18,0)  NULL
 ,TraIva int NULL
 ,QuotaDeduzione float   NULL
 ,TassoCambio float   NULL
 ,idConto int NULL
 ,idGruppo int NULL
 ,idOrdineDettaglio Decimal (18,2) NULL 
 ,TrattamentoIva nvarchar(5) NULL
 )
GO
CREATE TABLE  FatturaIntestazione(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdFattura decimal (18,0)  NULL
 ,IdContatto int NULL
 ,NomeSocietà nvarchar (50)  NULL
 ,Indirizzo nvarchar (255)  NULL
 ,Città nvarchar (50)  NULL
 ,StatoOProvincia nvarchar (20)  NULL
 ,CAP nvarchar (20)  NULL
 ,IdStato int NULL
 ,NomeSocietàSpedizione nvarchar (50)  NULL
 ,IndirizzoSpedizione nvarchar (255)  NULL
 ,CittàSpedizione nvarchar (50)  NULL
 ,StatoOProvinciaSpedizione nvarchar (20)  NULL
 ,CAPSpedizione nvarchar (20)  NULL
 ,IdStatoSpedizione int NULL
 ,NomeSocietàAmministrazione nvarchar (50)  NULL
 ,IndirizzoAmministrazione nvarchar (255)  NULL
 ,CittàAmministrazione nvarchar (50)  NULL
 ,StatoOProvinciaAmministrazione nvarchar (20)  NULL
 ,CAPAmministrazione nvarchar (20)  NULL
 ,IdStatoAmministrazione int NULL
 ,Ref_Nr nvarchar (50)  NULL
 ,NumeroTransazione int NULL
 ,DataTransazione datetime NULL
 ,IDConto int NULL
 ,IdValuta int NULL
 ,Importofattura decimal (18,4)  NULL
 ,IdSede int NULL
 ,idprogettorendiconto int NULL
 ,idgruppo int NULL
 ,SezIva int NULL
 ,TipoIva nvarchar (2)  NULL
 ,NumeroFattura int NULL
 ,DataFattura datetime NULL
 ,TraIva int NULL
 ,TassoCambio float   NULL
 ,IDPagamento float   NULL
 ,IdSedeCompetenza int NULL
 ,IdOrdine Decimal (18,2) NULL 
 ,IdTipoOrdine int NOT NULL  DEFAULT (0)
 ,Idlistino int NOT NULL  DEFAULT (0)
 ,Idbolla int NULL
 ,ScontoCliente Decimal (18,2) NOT NULL   DEFAULT (0)
 ,PercRivalsaInps Decimal (18,2) NOT NULL   DEFAULT (0)
 ,RivalsaInps Decimal (18,2) NOT NULL   DEFAULT (0)
 ,RitenutaFiscale Decimal (18,2) NOT NULL   DEFAULT (0)
 ,IdTrasportatore int NOT NULL  DEFAULT (0)
 ,DataConsegna smalldatetime NULL
 ,IdPorto int NOT NULL  DEFAULT (0)
 ,IdAgente int NOT NULL  DEFAULT (0)
 ,IdAttivita int NULL
 ,IdBanca int NULL
 ,Autofattura bit NOT NULL  DEFAULT ('0')
 )
GO
CREATE TABLE  FatturaPiede(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdFattura decimal (18,0)  NULL
 ,descrizione nvarchar (50)  NULL
 ,Prezzo Decimal (18,2) NULL 
 ,ImportoValuta Decimal (18,2) NULL 
 ,ImportoEuro Decimal (18,2) NULL 
 ,AliquotaIva decimal (18,0)  NULL
 ,TraIva int NULL
 ,QuotaDeduzione float   NULL
 ,TassoCambio float   NULL
 ,idConto int NULL
 ,idGruppo int NULL
 ,idOrdinepiede Decimal (18,2) NULL 
 ,SezIva int NOT NULL  DEFAULT ((1))
 )
GO
CREATE TABLE  FattureTipi(
 IdAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,Descrizione nvarchar (255)  NULL
 ,IdConto int NULL
 ,RitFiscale bit NOT NULL  DEFAULT (0)
 ,AlIrpef Decimal (18,2) NOT NULL   DEFAULT (0)
 ,PercRivalsaInps Decimal (18,2) NOT NULL   DEFAULT (0)
 ,RivalsaInps bit NOT NULL  DEFAULT ('0')
 )
GO
CREATE TABLE  finanziatore(
 idFinanziatore int NULL
 ,Finanziatore nvarchar (20)  NULL
 ,Type nvarchar (20)  NULL
 ,LineaFinanziaria nvarchar (75)  NULL
 ,NumeroLineaFinanziaria nvarchar (50)  NULL
 ,idSottoSettore int NULL
 ,ComodoAutoNumber int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,IdFinanziatoreComodo int NOT NULL  IDENTITY(1,1) 
 )
GO
CREATE TABLE  FlagFatto(
 ID int NOT NULL  IDENTITY(1,1) 
 ,Descrizione nvarchar (255)  NULL
 ,SiNo bit NOT NULL  DEFAULT (0)
 )
GO
CREATE TABLE  FornitoriAcquisti(
 IdDebito int NOT NULL  IDENTITY(1,1) 
 ,IDFornitore int NULL
 ,DataEmissione smalldatetime NULL
 ,ImportoDebito Decimal (18,2) NULL 
 ,Descrizione nvarchar (50)  NULL
 ,IdPagamento int NULL
 ,IDBanca int NULL
 )
GO
CREATE TABLE  FornitoriAcquistiPagamenti(
 ID int NOT NULL  IDENTITY(1,1) 
 ,IdDebito int NULL
 ,IdFornitore int NULL
 ,NRrate real NULL
 ,RataNr smallint NULL
 ,IdData smalldatetime NULL
 ,DataPagamento smalldatetime NULL
 ,ImportoPagamento Decimal (18,2) NULL 
 ,Note Nvarchar(Max) NULL
 ,IDPagamento int NULL
 ,IDBanca int NULL
 ,Pagato bit NULL
 ,importopagato Decimal (18,2) NULL 
 )
GO
CREATE TABLE FornitoriPreparaPagamenti (
 IdAutonumber int  IDENTITY(1,1) NOT NULL
 , Iban nvarchar (50) NULL
 , IDBanca int  NULL
 , IdContoD int  NULL
 , IdContoF int  NULL
 , IdContoRF int  NULL
 , Iddebito int  NULL
 , IdFornitore int  NULL
 , idprogettoRendiconto int  NULL
 , IdScadenziario int  NULL
 , IdSede int  NULL
 , IdSedeCompetenza int  NULL
 , IdStato int  NULL
 , idTransazione int  NULL
 , IdValuta int  NULL
 , IdValutaOr int  NULL
 , ABI nvarChar(8) NULL
 , Banca nvarchar (100) NULL
 , BancaCVS  char(5) NULL
 , CAB nvarChar (6) NULL
 , CAP nvarchar (20) NULL
 , CausCVS  char(5) NULL
 , CCorrente nvarchar (30) NULL
 , Cin nvarchar (3) NULL
 , Città nvarchar (50) NULL
 , Codicefiscale nvarchar (16) NULL
 , CodiceSia char (5) NULL
 , ContoAnticipi Bit NOT NULL Default 0 
 , DataDocCVS smalldatetime NULL 
 , DataDogana smalldatetime  NULL 
 , DataEmissione smalldatetime  NULL
 , DataPresentazione smalldatetime  NULL
 , DataScadenza smalldatetime  NULL
 , DataValuta smalldatetime  NULL
 , Description nvarchar (60) NULL
 , Emetti bit  NOT NULL  Default 0
 , Estero bit  NOT NULL  Default 0
 , ImportoPagamento decimal (18, 2) NULL
 , ImportoPagamentoVal decimal (18, 2) NULL
 , ImportoPagatoVal decimal (18, 2) NULL
 , ImportoRitenuta decimal (18, 2) NULL
 , ImportoRitenutaVal decimal (18, 2) NULL
 , ImpScaricoCVS  Decimal(17,2) NULL
 , IndDechiarazione  char(1) NULL
 , Indirizzo nvarchar (255) NULL
 , Intestatario nvarchar (60) NULL
 , Manuale smallint Not Null default 1
 , DataFattura smalldatetime  NULL
 , NumeroFattura nvarchar (30) NULL
 , MioABI nvarChar(8) NULL
 , MioCAB nvarChar (6) NULL
 , MioCin nvarchar (3) NULL
 , MioCCorrente nvarchar (30) NULL
 , MioIBAN nvarchar (50) NULL
 , MIOSwift  char(11) NULL
 , NomeSocietà nvarchar (50) NULL
 , NumCVS  char(5) NULL
 , NumeroDistinta int  NULL
 , NumeroPagamento int  NULL
 , NumeroTransazione int  NULL
 , PaeseBen  char(3) NULL
 , Pagato bit NOT NULL Default 0
 , Sepa bit NOT NULL Default 0
 , PartitaIva nvarchar (13) NULL
 , Presentata bit NOT NULL Default 0
 , SpeseCif  Decimal(17,2) NULL
 , Sportello nvarchar(100) NULL
 , StatoOProvincia nvarchar (20) NULL
 , SWIFT nvarchar (50) NULL
 , TariffaDog  char(7) NULL 
 , TipoDocS char(3) NULL
 , TipoResa  char(1) NULL
 , Note nvarchar (MAX) NULL
)
GO
CREATE TABLE FornitoriDebiti  (
IdDebito  int   IDENTITY(1,1) NOT NULL
 , IDFornitore  int   NULL
 , IDBanca  int   NULL
 , idProgettoRendiconto  int   NULL
 , idsede  int   NULL
 , idProgetto  int   NULL
 , IdValuta  int   NULL
 , idTransazione  int   NULL
 , Descrizione  nvarchar  (60) NULL
 , DataEmissione  smalldatetime   NULL
 , DataRegistrazione  smalldatetime   NULL
 , numerofattura  nvarchar  (50) NULL
 , ImportoDebito  decimal  (18, 2) NULL
 , ImportoDebitoVal  decimal  (18, 2) NULL
 , TassoC  decimal  (18, 4) NULL
 , IdPagamento  int   NULL
 , Riba  bit   NOT NULL Default 0
 , Presentata  bit   NOT NULL Default 0
 , Bloccata  bit   NOT NULL Default 0
)
GO
CREATE TABLE FornitoriPagamenti  (
ID  int   IDENTITY(1,1) NOT NULL 
 , IdDebito  int   NULL
 , IdFornitore  int   NULL
 , IdValuta  int   NULL
 , IDBanca  int   NULL
 , idTransazione  int   NULL
 , idprogettoRendiconto  int   NULL
 , IDPagamento  int   NULL
 , Seleziona  bit   NOT NULL Default 0
 , NRrate  real   NULL
 , RataNr  smallint   NULL
 , numerofattura  nvarchar  (50) NULL
 , IdData  smalldatetime   NULL
 , DataPagamento  smalldatetime   NULL
 , ImportoPagamento  decimal  (18, 2) NULL
 , ImportoPagamentoVal  decimal  (18, 2) NULL
 , Pagato  bit   NULL
 , NumeroDistinta  int   NULL
 , DataPagato  smalldatetime   NULL
 , ImportoPagato  decimal  (18, 2) NULL
 , ImportoPagatoVal  decimal  (18, 2) NULL
 , TassoC  decimal  (18, 4) NULL
 , idsede  int   NULL
 , Note   nvarchar(MAX) NULL
 , Bloccata  bit   NULL
 , riba  bit   NULL
 , Presentata  bit   NULL
)
GO
CREATE TABLE FornitoriEmettiPagamenti  (
IdAutonumber  int   IDENTITY(1,1) NOT NULL 
 , IdScadenziario  int   NULL
 , Iddebito  int   NULL
 , idTransazione  int   NULL
 , IdFornitore  int   NULL
 , idprogettoRendiconto  int   NULL
 , IDBanca  int   NULL
 , IdValuta  int   NULL
 , IdValutaB Int NULL
 , IdValutaOr  int   NULL
 , CodiceSia  char  (5) NULL
 , MioIBAN  nvarchar  (50) NULL
 , MIOSwift  char  (11) NULL
 , MioABI nvarChar (8) NULL
 , MioCAB nvarChar  (6) NULL
 , MioCin  nvarchar  (3) NULL
 , MioCCorrente  nvarchar  (30) NULL
 , PagInEuro  bit   NOT NULL Default 1
 , ContoAnticipi  bit   NOT NULL Default 0
 , NumeroFattura  nvarchar  (50) NULL
 , DataFattura  smalldatetime   NULL
 , DataScadenza  smalldatetime   NULL
 , DataEmissione  smalldatetime   NULL
 , DataPresentazione  smalldatetime   NULL
 , DataValuta  smalldatetime   NULL
 , ImportoPagamento  decimal  (18, 2) NULL
 , ImportoPagamentoVal  decimal  (18, 2) NULL
 , ImportoRitenuta  decimal  (18, 2) NULL
 , ImportoRitenutaVal  decimal  (18, 2) NULL
 , NumeroDistinta  int   NULL
 , Description  nvarchar  (60) NULL
 , Manuale smallint Not Null default 0
 , Pagato  bit   NULL
 , Presentata  bit   NULL
 , Note   nvarchar(MAX) NULL
 , NumeroPagamento  int   NULL
 , ABI nvarChar(8) NULL
 , CAB nvarChar (6) NULL
 , CCorrente  nvarchar  (30) NULL
 , Cin  nvarchar  (3) NULL
 , Iban  nvarchar  (50) NULL
 , SWIFT  nvarchar  (50) NULL
 , Banca  nvarchar  (100) NULL
 , Sportello nvarchar (100) NULL
 , Intestatario  nvarchar  (60) NULL
 , PaeseBen  char  (3) NULL
 , Sepa  bit   NOT NULL Default 0
 , Emetti  bit   NOT NULL Default 0
 , Estero  bit   NOT NULL Default 0
 , NumeroTransazione  int   NULL
 , IdSede  int   NULL
 , TassoC  decimal  (18, 4) NULL
 , TasscCBanca Decimal(18, 4) NULL
 , IdSedeCompetenza  int    NULL
 , IdContoRF  int   NULL
 , NomeSocietà  nvarchar  (50) NULL
 , Indirizzo  nvarchar  (255) NULL
 , Città  nvarchar  (50) NULL
 , StatoOProvincia  nvarchar  (20) NULL
 , CAP  nvarchar  (20) NULL
 , IdStato  int   NULL
 , Codicefiscale  nvarchar  (16) NULL
 , PartitaIva  nvarchar  (13) NULL
 , IdContoD  int   NULL
 , IdContoF  int   NULL
 , TipoDocS  char  (3) NULL
 , DataDocCVS  smalldatetime   NULL
 , DataDogana  smalldatetime   NULL
 , TariffaDog  char  (7) NULL
 , NumCVS  char  (5) NULL
 , BancaCVS  char(5) NULL
 , CausCVS  char  (5) NULL
 , ImpScaricoCVS  decimal  (17, 2) NULL
 , IndDechiarazione  char  (1) NULL
 , TipoResa  char  (1) NULL
 , SpeseCif  decimal  (17, 2) NULL
 , ImportoPagato  decimal  (18, 2) NULL
 , ImportoPagatoVal  decimal  (18, 2) NULL
)
GO
CREATE TABLE FornitoriRatePagamenti  (
ID  int   IDENTITY(1,1) NOT NULL
 , IdRata  int   NULL
 , IdDebito  int   NULL
 , IdTransazione  int   NULL
 , IdFornitore  int   NULL
 , IDBanca  int   NULL
 , IdValuta  int   NULL
 , DataPagato  smalldatetime   NULL
 , ImportoPagato  decimal  (18, 2) NULL
 , ImportoPagatoVal  decimal  (18, 2) NULL
 , TassoC  decimal  (18, 4) NULL
)
GO
CREATE TABLE FornitoriPreparaPagamentiManServer (
  IdNum int IDENTITY(1,1) NOT NULL
  , IDBanca int NULL
  , IdContoD int NULL
  , IdContoF int NULL
  , IdContoRF int NULL
  , Iddebito int NULL
  , IdFornitore int NULL
  , idprogettoRendiconto int NULL
  , IdScadenziario int NULL
  , IdSede int NULL
  , IdSedeCompetenza int NOT NULL DEfault 1
  , IdStato int NULL
  , idTransazione int NULL
  , IdValuta int NULL
  , IdValutaB Int NULL
  , IdValutaOR int NULL
  , CodiceSia char(5) NULL
  , MioAbi nvarchar(5) NULL
  , MioCab nvarchar(5) NULL
  , MioCCorrente nvarchar(12) NULL
  , MIOCin nvarchar(3) NULL
  , MioIBAN nvarchar(50) NULL
  , MIOSwift char(11) NULL
  , ContoAnticipi bit NOT NULL DEfault 0
  , DataEmissione smalldatetime NULL
  , DataPresentazione smalldatetime NULL
  , DataValuta smalldatetime NULL
  , DataFattura smalldatetime NULL
  , DataScadenza smalldatetime NULL
  , NumeroFattura nvarchar(50) NULL
  , NumeroDistinta int NULL
  , NumeroPagamento int NULL
  , PagInEuro bit NOT NULL DEfault 0
  , Emetti bit NOT NULL DEfault 0
  , Estero bit NOT NULL DEfault 0
  , Sepa bit NOT NULL DEfault 0
  , Manuale smallint NULL
  , Presentata bit NULL
  , Pagato bit NULL
  , Banca nvarchar(100) NULL
  , Sportello nvarchar(100) NULL
  , SWIFT nvarchar(50) NULL
  , Iban nvarchar(50) NULL
  , ABI char(5) NULL
  , Cab char(5) NULL
  , CCorrente nvarchar(20) NULL
  , Cin nvarchar(3) NULL
  , Indirizzo nvarchar(255) NULL
  , Intestatario nvarchar(60) NULL
  , NomeSocietà nvarchar(50) NULL
  , Città nvarchar(50) NULL
  , StatoOProvincia nvarchar(20) NULL
  , CAP nvarchar(20) NULL
  , Ctry nvarchar(2) NULL
  , Codicefiscale nvarchar(16) NULL
  , PartitaIva nvarchar(13) NULL
  , Description nvarchar(60) NULL
  , ImportoPagamento decimal(18,2) NULL
  , ImportoPagamentoVal decimal(18,2) NULL
  , ImportoPagatoVal decimal(18,2) NULL
  , ImportoRitenuta decimal(18,2) NULL
  , ImportoRitenutaVal decimal(18,2) NULL
  , NumeroTransazione int NULL
  , BancaCvs char(5) NULL
  , CausCVS char(5) NULL
  , DataDocCVS smalldatetime NULL
  , DataDogana smalldatetime NULL
  , NumCVS char(5) NULL
  , ImpScaricoCVS decimal(18,2) NULL
  , IndDechiarazione char(1) NULL
  , PaeseBen char(3) NULL
  , SpeseCif decimal(18,2) NULL
  , TariffaDog char(7) NULL
  , TassoC decimal(18,4) NULL
  , TasscCBanca Decimal(18, 4) NULL
  , TipoDocS char(3) NULL
  , TipoResa char(1) NULL
  , Note nvarchar(max) NULL
 )
GO
CREATE TABLE PagamentiDistintaDefinitiva  (
IdAutonumber  int   IDENTITY(1,1) NOT NULL
 , IDBanca  int   NULL
 , IdConto  int   NOT NULL Default 0
 , IdContoD  int   NULL
 , ContoAnticipi  bit   NOT NULL Default 0
 , IdContoF  int   NULL
 , IdContoRF  int   NOT NULL Default 0
 , IdFornitore  int   NOT NULL Default 0
 , IdProgettoRendiconto  int   NOT NULL Default 0
 , IdSedeCompetenza  int   NOT NULL Default 0
 , IdStato  int   NULL
 , IdValuta  int   NULL
 , IdValutaB Int NULL
 , IdValutaOr  int   NULL
 , PagInEuro  bit   NOT NULL
 , CodiceSia  char  (5) NULL
 , MioABI nvarChar(8) NULL
 , MioCAB nvarChar (6) NULL
 , MioCin  nvarchar  (3) NULL
 , MioCCorrente  nvarchar  (30) NULL
 , MioIBAN  nvarchar  (50) NULL
 , MIOSwift  char  (11) NULL
 , DataPresentazione  smalldatetime   NULL
 , DataValuta  smalldatetime   NULL
 , MaxDataFatt  smalldatetime   NULL
 , MaxNumFatt  nvarchar  (15) NULL
 , DataFattura smalldatetime NULL
 , DataScadenza smalldatetime NULL
 , NumeroFattura nvarchar(50) NULL
 , Description  nvarchar  (60) NULL
 , ImportoPagamento  decimal  (18, 2) NULL
 , ImportoPagamentoVal  decimal  (18, 2) NULL
 , ImportoRitenuta  decimal  (18, 2) NOT NULL Default 0
 , ImportoRitenutaVal  decimal  (18, 2) NULL
 , TasscCBanca Decimal(18, 4) NULL
 , TassoC  decimal  (18, 4) NULL
 , NumeroDistinta  int   NULL
 , NumeroDistintaOr  int   NULL
 , NumeroPagamento  int   NULL
 , NumeroPagamentoOr  int   NULL
 , Sepa  bit   NOT NULL Default 0
 , Emetti  bit   NOT NULL Default 0
 , Estero  bit   NOT NULL Default 0
 , Manuale smallint Not Null default 0
 , Presentata  bit   NOT NULL Default 0
 , NumeroTransazione  int   NULL
 , IDSede  int   NULL
 , ABI nvarChar(8) NULL
 , CAB nvarChar (6) NULL
 , CCorrente  nvarchar  (30) NULL
 , Cin  nvarchar  (5) NULL
 , Iban  char  (50) NULL
 , SWIFT  char  (50) NULL
 , Banca  char  (100) NULL
 , Sportello nvarchar(100) NULL
 , Intestatario  nvarchar  (50) NULL
 , NomeSocietà  nvarchar  (50) NULL
 , Indirizzo  nvarchar  (255) NULL
 , Città  nvarchar  (50) NULL
 , StatoOProvincia  nvarchar  (20) NULL
 , CAP  nvarchar  (20) NULL
 , Codicefiscale  nvarchar  (16) NULL
 , PartitaIva  nvarchar  (13) NULL
 , Note   nvarchar(MAX) NULL
 , BancaCVS  char(5) NULL
 , CausCVS  char  (5) NULL
 , DataDocCVS  smalldatetime   NULL
 , DataDogana  smalldatetime   NULL
 , ImpScaricoCVS  decimal  (17, 2) NULL
 , IndDechiarazione  char  (1) NULL
 , NumCVS  char  (5) NULL
 , PaeseBen  char  (3) NULL
 , SpeseCif  decimal  (17, 2) NULL
 , TariffaDog  char  (7) NULL
 , TipoDocS  char  (3) NULL
 , TipoResa  char  (1) NULL
 , UUIC uniqueidentifier NULL
)
GO
CREATE TABLE  funzione(
 IdFunzione int NOT NULL  IDENTITY(1,1) 
 ,DescrizioneFunzione nvarchar (50)  NULL
 ,ComodoAutoNumber int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  gruppicoge(
 IDGruppo int NULL
 ,IdGruppi nvarchar (25)  NULL
 ,IdSottogruppi nvarchar (25)  NULL
 ,Gruppi nvarchar (50)  NULL
 ,Sottogruppi nvarchar (50)  NULL
 ,Dettagli nvarchar (50)  NULL
 ,IDMacro int NULL
 ,category nvarchar (5)  NOT NULL 
 ,Number int NULL
 ,Number1 int NULL
 ,BudgetItem nvarchar (20)  NULL
 ,ComodoAutoNumber int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,BExcl bit NULL
 ,CDir Bit Not Null Default 0 
 ,CFix Bit Not Null Default 0 
 , IdQuadro int NULL
 , IdAreaBil int NULL
 , IDBilCee  int NULL
 , IdBilETS   int NULL
 , IdEcon   int NULL
 , IDAreaOng  Numeric(3,1) NULL
 )
GO
CREATE TABLE  GruppiCogeRiclCee(
 IDAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IDMacro int NULL
 ,IdCodice nvarchar (25)  NULL
 ,Conto nvarchar (255)  NULL
 ,IDMacroContiCoge int NULL
 ,Ordine int NULL
 ,IdGroup nvarchar (20)  NULL
 ,IdGruppoC nvarchar(8) NULL
 ,Ledger nvarchar (255)  NULL
 ,Master nvarchar (255)  NULL
 ,IdGruppoC1 nvarchar(25) NULL
 ,IdGruppoC2 nvarchar(25) NULL
 ,IdGruppoC3 nvarchar(25) NULL
 )
GO
CREATE TABLE  GruppiCogeRiclCeeNew(
 IDAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IDMacro int NULL
 ,IdCodice nvarchar (25)  NULL
 ,Conto nvarchar (255)  NULL
 ,IDMacroContiCoge int NULL
 ,Ordine int NULL
 )
GO
CREATE TABLE  IndiceStagionalità(
 IDStagionalità int NULL
 ,Mese1 float   NULL
 ,Mese2 float   NULL
 ,Mese3 float   NULL
 ,Mese4 float   NULL
 ,Mese5 float   NULL
 ,Mese6 float   NULL
 ,Mese7 float   NULL
 ,Mese8 float   NULL
 ,Mese9 float   NULL
 ,Mese10 float   NULL
 ,Mese11 float   NULL
 ,Mese12 float   NULL
 ,NrRate smallint NULL
 ,Descrizione nvarchar (100)  NULL
 ,Fisso bit NULL
 )
GO
CREATE TABLE  indirizzomail(
 IndirizzoMail nvarchar (50)  NULL
 ,IdAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,NomeCognome nvarchar (50)  NULL
 ,Area nvarchar (2)  NULL
 ,Includi bit NULL
 ,idsede int NULL
 ,idprogetto int NULL
 )
GO
CREATE TABLE  info_amministrative(
 idInfoAmministrative int NOT NULL  IDENTITY(1,1) 
 ,IdInfo int NULL
 ,IdProgetto int NULL
 ,Data datetime NULL
 ,Note nvarchar (4000)  NULL
 ,Montante float   NULL
 ,Progressivo int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  IvaAliquotaStandard(
 IdAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,idtipo int NOT NULL 
 ,aliquota DECIMAL (18,2)  NOT NULL 
 ,Sigla nvarchar (5)  NULL
 ,detrazione DECIMAL (18,2)  NOT NULL 
 )
GO
CREATE TABLE  IvaMensile(
 IdData smalldatetime NOT NULL 
 ,Descrizione nvarchar (50)  NULL
 ,Debito Decimal (18,2) NULL 
 ,Credito Decimal (18,2) NULL 
 ,SaldoCredito Decimal (18,2) NULL 
 ,Versamento Decimal (18,2) NULL 
 ,DataPagamento smalldatetime NULL
 ,IDPagamento int NULL
 ,IDBanca int NULL
 ,IdDebito smallint NULL
 ,IdCredito smallint NULL
 ,Note Nvarchar(Max) NULL
 )
GO
CREATE TABLE  IvaSezionale(
 IdAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,id Decimal (18,2) NULL 
 ,idSede Decimal (18,2) NULL 
 ,UltimaDataAcquisti smalldatetime NULL
 ,UltimaDataVendite smalldatetime NULL
 ,UltimaFatturaAcquisti int NULL
 ,UltimaResoAcquisti int NULL
 ,UltimaFatturavendite int NULL
 ,UltimaResiVendite int NULL
 ,UltimoProgressivoAcquisti int NULL
 ,UltimoProgressivoVendite int NULL
 ,UltimaDataAcquistiR smalldatetime NULL
 ,UltimaDataVenditeR smalldatetime NULL
 ,ImportoDefinitivo1 int NULL
 ,ImportoDefinitivo2 int NULL
 ,ImportoDefinitivo3 int NULL
 ,ImportoDefinitivo4 int NULL
 ,ImportoDefinitivo5 int NULL
 ,ImportoDefinitivo6 int NULL
 ,ImportoDefinitivo7 int NULL
 ,ImportoDefinitivo8 int NULL
 ,ImportoDefinitivo9 int NULL
 ,ImportoDefinitivo10 int NULL
 ,ImportoDefinitivo11 int NULL
 ,ImportoDefinitivo12 int NULL
 ,Liquidazione int NULL
 ,ImportoDefinitivoAnno int NULL
 ,UltimaPaginaAcquisti int NULL
 ,UltimaPaginaVendite int NULL
 ,Intra bit NOT NULL  DEFAULT (0)
 ,descrizione nvarchar (255)  NOT NULL  DEFAULT ('Sezionale Iva')
 ,UltimaDataCorrispettiviV smalldatetime NULL
 ,UltimaDataCorrispettiviR smalldatetime NULL
 ,UltimoCorrispVendite int NULL
 ,AreaAttivita nvarchar (255)  NULL
 )
GO
CREATE TABLE  IvaSezionaliSigle(
 IdAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdSezionale int NULL
 ,Sigla nvarchar (10)  NULL
 )
GO
CREATE TABLE  IvaTabellaContiUtili(
 ID int NOT NULL 
 ,Description nvarchar (50)  NULL
 ,IDConto int NULL
 ,IdProgetto int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,idconto1 int NULL
 ,Tasso Decimal (18,2) NULL 
 ,idpagamento int NULL
 ,IdAutonumber int NOT NULL  IDENTITY(1,1) 
 )
GO
CREATE TABLE  IvaTipoTrattamento(
 IdAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,Sigla nvarchar (5)  NULL
 ,Tipo int NULL
 ,Descrizione nvarchar (25)  NULL
 ,DetrazioneIva bit NULL
 )
GO
CREATE TABLE  IvaTraCorrispettivi(
 IdAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,idtipo int NULL
 )
GO
CREATE TABLE  IvaTrattamento(
 IdAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,Sigla nvarchar (5)  NULL
 ,Tipo int NULL
 ,Articolo nvarchar (10)  NULL
 ,Aliquota Decimal (18,2) NULL 
 ,Descrizione nvarchar (25)  NULL
 ,DetrazioneIva bit NULL
 ,QuotaDetrazione Decimal (18,2) NULL 
 )
GO
CREATE TABLE  Lettera(
 IdAutonumber int NOT NULL  IDENTITY(1,1) 
 ,Data nvarchar (50)  NULL
 ,Oggetto nvarchar (50)  NULL
 ,Testo nvarchar (4000)  NULL
 ,Firma nvarchar (50)  NULL
 )
GO
CREATE TABLE  LggProgetto(
 IdAutonumber int NOT NULL  IDENTITY(1,1) 
 ,idTransazione int NOT NULL 
 ,ProgrLgg int NOT NULL  DEFAULT (0)
 ,NumeroTransazione int NOT NULL  DEFAULT (0)
 ,IdSede int NOT NULL  DEFAULT (0)
 ,idgruppo int NOT NULL 
 ,idprogetto int NOT NULL 
 ,idConto int NOT NULL 
 ,IdContatto int NOT NULL  DEFAULT (0)
 ,Category nvarchar (5)  NULL
 ,Number int NOT NULL  DEFAULT (0)
 ,Number1 int NOT NULL  DEFAULT (0)
 ,dataLgg smalldatetime NULL
 ,dataTransazione smalldatetime NULL
 ,Procedura nvarchar (255)  NULL
 ,Description nvarchar (255)  NULL
 ,Ref_Nr nvarchar (255)  NULL
 ,dataFattura smalldatetime NULL
 ,NumeroFattura nvarchar (50)  NULL
 ,idValuta int NOT NULL  DEFAULT (1001)
 ,Costo DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,CassaDare DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,CassaAvere DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,BancaDare DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,BancaAvere DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ImportoCredito DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,TassoCambio decimal (18,6)  NOT NULL  DEFAULT (1)
 ,CostoProgetto DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,FornDare DECIMAL (18,2)  NULL
 ,FornAvere DECIMAL (18,2)  NULL
 ,RicaviDare DECIMAL (18,2)  NULL
 ,RicaviAvere DECIMAL (18,2)  NULL
 )
GO
CREATE TABLE  link_programma(
 id int NOT NULL  IDENTITY(1,1) 
 ,NomeAzienda varchar (255)  NULL
 ,Stringa_connessione_sql nvarchar (255)  NULL
 ,npw_access nvarchar (255)  NULL
 ,npw_sql nvarchar (255)  NULL
 ,wzzip nvarchar (255)  NULL
 ,wzunzip nvarchar (50)  NULL
 ,Nserver nvarchar (50)  NULL
 ,dbname nvarchar (50)  NULL
 ,nRoot nvarchar (50)  NULL
 ,Npassw nvarchar (50)  NULL
 )
GO
CREATE TABLE  LiquidazioneIva(
 Sigla nvarchar (5)  NULL
 ,Descrizione nvarchar (50)  NULL
 ,SezIva int NULL
 ,TraIva int NULL
 ,Aliquota float   NULL
 ,QuotaDeduzione float   NULL
 ,IdValuta int NULL
 ,AImponibileValuta DECIMAL (18,2)  NULL
 ,AImponibileEuro DECIMAL (18,2)  NULL
 ,AIvaDeducibile DECIMAL (18,2)  NULL
 ,AIvaNonDeducibile DECIMAL (18,2)  NULL
 ,VImponibileValuta DECIMAL (18,2)  NULL
 ,VImponibileEuro DECIMAL (18,2)  NULL
 ,VIvaDebito DECIMAL (18,2)  NULL
 ,VCorrispettivoValuta DECIMAL (18,2)  NULL
 ,VCorrispettivoEuro DECIMAL (18,2)  NULL
 ,VIvaCorrispettivo DECIMAL (18,2)  NULL
 ,Periodo smalldatetime NULL
 ,idAutonumber int NOT NULL  IDENTITY(1,1) 
 )
GO
CREATE TABLE  Lotti(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,Descrizione nvarchar (255)  NULL
 )
GO
CREATE TABLE  LottiDettaglio(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,idLotto int NOT NULL 
 ,Descrizione nvarchar (255)  NULL
 )
GO
CREATE TABLE  macroconticoge(
 IDMacro int NOT NULL  IDENTITY(1,1) 
 ,TipoConto int NULL
 ,Natura nvarchar (50)  NULL
 ,IdMacroEts int NULL 
 ,MacroRaggruppamento nvarchar (50)  NULL
 ,ComodoAutonumberSede numeric (9, 0) NULL
 ,IdSedeLocale numeric(9, 0) NULL
 ,ComodoAutoNumber numeric (11, 0) NULL
 )
GO
CREATE TABLE  Mutui(
 Id int NOT NULL  IDENTITY(1,1) 
 ,Descrizione nvarchar (50)  NULL
 ,DataDecorrenza smalldatetime NULL
 ,NrRate smallint NULL
 ,PeriodoPagamento smallint NULL
 ,DataAdeguamento smalldatetime NULL
 ,Idbanca int NULL
 ,Aliva Decimal (18,2) NOT NULL   DEFAULT (0)
 ,RiscattoNetto Decimal (18,2) NOT NULL   DEFAULT (0)
 ,AnticipoNetto Decimal (18,2) NOT NULL   DEFAULT (0)
 ,CapitaleNetto Decimal (18,2) NULL 
 ,ImportoPagamentoNetto Decimal (18,2) NULL 
 ,Fisso bit NOT NULL  DEFAULT (0)
 ,IDTipoDebito int NULL
 ,NumeroTransazione int NULL
 ,DataTransazione datetime NULL
 ,PrimaScadenza datetime NULL
 ,IDContoCespite int NULL
 ,IdContoDebito int NULL
 ,IdFornitore int NULL
 ,ImportoAnticipo Decimal (18,2) NULL 
 ,DataScadenzaAnticipo datetime NULL
 ,DataAnticipo datetime NULL
 ,NumeroTransazioneAnticipo Decimal (18,2) NOT NULL   DEFAULT (0)
 ,capitale Decimal (18,2) NULL 
 ,tassopassivo Decimal (18,2) NULL 
 ,interessi Decimal (18,2) NULL 
 ,importopagamento Decimal (18,2) NULL 
 )
GO
CREATE TABLE  MutuiRate(
 IdAutonumber int NOT NULL  IDENTITY(1,1) 
 ,Descrizione nvarchar (50)  NULL
 ,DataDecorrenza smalldatetime NULL
 ,DataPagamento smalldatetime NULL
 ,Capitale int NULL
 ,TassoPassivo numeric (9,0)  NULL
 ,RataNr smallint NULL
 ,NrRate smallint NULL
 ,Interessi int NULL
 ,ImportoPagamento int NULL
 ,PeriodoPagamento smallint NULL
 ,Giorno smallint NULL
 ,DataAdeguamento smalldatetime NULL
 ,Idbanca int NULL
 ,Pagato bit NULL
 ,idpagato int NULL
 ,ImportoPagamentoNetto Decimal (18,2) NULL 
 ,NumeroTransazione int NULL
 ,DataTransazione datetime NULL
 ,Spese Decimal (18,2) NULL 
 ,Scegli bit NULL
 )
GO
CREATE TABLE  MutuiTipi(
 IdAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,Descrizione nvarchar (525)  NULL
 )
GO
CREATE TABLE  NaturaServizi(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,Descrizione nvarchar (255)  NULL
 )
GO
CREATE TABLE  NotaDescrizone(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdNota decimal (18,0)  NOT NULL  DEFAULT (0)
 ,descrizione nvarchar (4000)  NULL
 )
GO
CREATE TABLE  NotaDettaglio(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdNota decimal (18,0)  NOT NULL  DEFAULT (0)
 ,PrezzoUnitario Decimal (18,2) NULL 
 ,AliquotaIva DECIMAL (18,2)  NULL
 ,TraIva int NOT NULL  DEFAULT (0)
 ,idProgetto int NOT NULL  DEFAULT (0)
 ,IdSede int NOT NULL  DEFAULT (0)
 ,IdConto int NOT NULL  DEFAULT (0)
 ,QuotaDeduzione float NOT NULL  DEFAULT (100)
 ,TassoCambio float NOT NULL  DEFAULT (1)
 ,IdNotaDettaglio decimal (18,0)  NOT NULL  DEFAULT (0)
 ,TrattamentoIva nvarchar(5) NULL
 )
GO
CREATE TABLE  NotaIntestazione(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdNota decimal (18,0)  NOT NULL  DEFAULT (0)
 ,IdContatto int NULL
 ,NomeSocietà nvarchar (50)  NULL
 ,Indirizzo nvarchar (255)  NULL
 ,Città nvarchar (50)  NULL
 ,StatoOProvincia nvarchar (20)  NULL
 ,CAP nvarchar (20)  NULL
 ,IdStato int NULL
 ,NomeSocietàSpedizione nvarchar (50)  NULL
 ,IndirizzoSpedizione nvarchar (255)  NULL
 ,CittàSpedizione nvarchar (50)  NULL
 ,StatoOProvinciaSpedizione nvarchar (20)  NULL
 ,CAPSpedizione nvarchar (20)  NULL
 ,IdStatoSpedizione int NULL
 ,NomeSocietàAmministrazione nvarchar (50)  NULL
 ,IndirizzoAmministrazione nvarchar (255)  NULL
 ,CittàAmministrazione nvarchar (50)  NULL
 ,StatoOProvinciaAmministrazione nvarchar (20)  NULL
 ,CAPAmministrazione nvarchar (20)  NULL
 ,IdStatoAmministrazione int NULL
 ,Ref_Nr nvarchar (50)  NULL
 ,NumeroTransazione int NULL
 ,DataTransazione datetime NULL
 ,IDConto int NULL
 ,IdValuta int NULL
 ,ImportoNota DECIMAL (18,2)  NULL
 ,IdSede int NULL
 ,idprogettorendiconto int NULL
 ,idgruppo int NULL
 ,SezIva int NULL
 ,TipoIva nvarchar (2)  NULL
 ,NumeroNota int NULL
 ,DataNota datetime NULL
 ,TraIva int NULL
 ,TassoCambio float   NULL
 ,IDPagamento float   NULL
 ,IdSedeCompetenza int NULL
 ,IdBanca int NULL
 ,IdAttivita int NULL
 ,IdOrdine Decimal (18,2) NULL 
 )
GO
CREATE TABLE  NoteDiDebito(
 IDNota int NULL
 ,IDConto int NULL
 ,IDContoCp int NULL
 ,DataTransazione datetime NULL
 ,NumeroTransazione int NULL
 ,IDSede int NULL
 ,DataNotaDebito datetime NULL
 ,QuotaForfait Decimal (18,2) NULL 
 ,EuroImponibile Decimal (18,2) NULL 
 ,EuroDepositi Decimal (18,2) NULL 
 ,Descrizione nvarchar (100)  NULL
 ,Seleziona bit NULL
 ,idAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,IdNumeroTransazioneRegistrato int NULL
 ,IdSedeRegistrato int NULL
 ,idValuta int NULL
 ,IdSedeAmm int NULL
 ,idgruppo int NULL
 ,IdProgettoAdmin int NOT NULL  DEFAULT (0)
 ,idgruppoCp Int  NULL
 ,idProgetto Int NULL
 ,idProgettoCp Int NULL
 )
GO
CREATE TABLE  ongconti(
 ID int NOT NULL  IDENTITY(1,1) 
 ,category nvarchar (20)  NULL
 ,Number nvarchar (20)  NULL
 ,BudgetItem nvarchar (40)  NULL
 ,DESSOT nvarchar (50)  NULL
 ,Description nvarchar (100)  NULL
 ,IdTipoConto int NULL
 ,IdGruppoCoge int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,Seleziona bit NULL
 )
GO
CREATE TABLE  openreports(
 IDTransazione int NOT NULL 
 ,NumeroTransazione int NULL
 ,DataTransazione datetime NULL
 ,DescrizioneTransazione nvarchar (255)  NULL
 ,IDConto int NULL
 ,ImportoDepositi float   NULL
 ,ImportoPrelievi float   NULL
 ,Description nvarchar (255)  NULL
 ,Ref_Nr nvarchar (255)  NULL
 ,EuroDepositi float   NULL
 ,EuroPrelievi float   NULL
 ,Progetto nvarchar (20)  NULL
 ,ID_CPartita int NULL
 ,DataReport datetime NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  openreportsbank(
 IDConto int NULL
 ,ID_CPartita int NULL
 ,ImportoDepositi float   NULL
 ,ImportoPrelievi float   NULL
 ,NumeroTransazione int NULL
 ,DataTransazione datetime NULL
 ,DescrizioneTransazione nvarchar (255)  NULL
 ,Description nvarchar (255)  NULL
 ,Ref_Nr nvarchar (255)  NULL
 ,EuroDepositi float   NULL
 ,EuroPrelievi float   NULL
 ,Progetto nvarchar (20)  NULL
 ,DataReport datetime NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  openreportscash(
 Ref_Nr nvarchar (255)  NULL
 ,IDConto int NULL
 ,ID_CPartita int NULL
 ,ImportoDepositi float   NULL
 ,ImportoPrelievi float   NULL
 ,NumeroTransazione int NULL
 ,DataTransazione datetime NULL
 ,DescrizioneTransazione nvarchar (255)  NULL
 ,Description nvarchar (255)  NULL
 ,EuroDepositi float   NULL
 ,EuroPrelievi float   NULL
 ,Progetto nvarchar (20)  NULL
 ,DataReport datetime NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  OrdineBilancio(
 IDMacro int NOT NULL  IDENTITY(1,1) 
 ,Natura nvarchar (50)  NULL
 ,IDMacroContiCoge int NULL
 ,Ordine int NULL
 )
GO
CREATE TABLE  OrdineDettaglio(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdOrdine Decimal (18,2) NULL 
 ,descrizione nvarchar (50)  NULL
 ,Quantitàordinata Decimal (18,2) NULL 
 ,Quantità Decimal (18,2) NULL 
 ,QuantitàConsegnata Decimal (18,2) NULL 
 ,Prezzo Decimal (18,2) NULL 
 ,AliquotaIva decimal (18,0)  NULL
 ,TraIva int NULL
 ,QuotaDeduzione float   NULL
 ,IdAcquisizione int NULL
 ,ScontoArt Decimal (18,2) NOT NULL   DEFAULT (0)
 ,idarticolo int NULL
 ,unmisura nvarchar (20)  NULL
 ,TrattamentoIva nvarchar(5) NULL
 )
GO
CREATE TABLE  ordineIntestazione(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdOrdine Decimal (18,2) NULL 
 ,IdFattura int NULL
 ,IdContatto int NULL
 ,NomeSocietà nvarchar (50)  NULL
 ,Indirizzo nvarchar (255)  NULL
 ,Città nvarchar (50)  NULL
 ,StatoOProvincia nvarchar (20)  NULL
 ,CAP nvarchar (20)  NULL
 ,IdStato int NULL
 ,NomeSocietàSpedizione nvarchar (50)  NULL
 ,IndirizzoSpedizione nvarchar (255)  NULL
 ,CittàSpedizione nvarchar (50)  NULL
 ,StatoOProvinciaSpedizione nvarchar (20)  NULL
 ,CAPSpedizione nvarchar (20)  NULL
 ,IdStatoSpedizione int NULL
 ,NomeSocietàAmministrazione nvarchar (50)  NULL
 ,IndirizzoAmministrazione nvarchar (255)  NULL
 ,CittàAmministrazione nvarchar (50)  NULL
 ,StatoOProvinciaAmministrazione nvarchar (20)  NULL
 ,CAPAmministrazione nvarchar (20)  NULL
 ,IdStatoAmministrazione int NULL
 ,Ref_Nr nvarchar (50)  NULL
 ,DataOrdine datetime NULL
 ,IdValuta int NULL
 ,idprogettorendiconto int NULL
 ,IDPagamento float   NULL
 ,TraIva int NULL
 ,TassoCambio float   NULL
 ,IdAcquisizione int NULL
 ,ScontoCliente Decimal (18,2) NOT NULL   DEFAULT (0)
 )
GO
CREATE TABLE  OrdinePiede(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdOrdine Decimal (18,2) NULL 
 ,IDConto int NULL
 ,descrizione nvarchar (50)  NULL
 ,Prezzo Decimal (18,2) NULL 
 ,ImportoValuta Decimal (18,2) NULL 
 ,ImportoEuro Decimal (18,2) NULL 
 ,AliquotaIva decimal (18,0)  NULL
 ,TraIva int NULL
 ,TassoCambio float   NULL
 ,idGruppo int NULL
 )
GO
CREATE TABLE  ParametriValoriStorici(
 ID int NOT NULL  IDENTITY(1,1) 
 ,ScartoMedia float   NULL
 ,ScartoQMediaMese float   NULL
 )
GO
CREATE TABLE  partitadoppia(
 IDTransazione int NOT NULL  IDENTITY(1,1) 
 ,NumeroTransazione int NULL
 ,DataTransazione datetime NULL
 ,DataReport datetime NULL
 ,idgruppo int NULL
 ,IDConto int NULL
 ,IDContatto int NULL
 ,Badge nvarchar (20)  NULL
 ,IdProgetto int NULL
 ,idprogettorendiconto int NULL
 ,IdSedeCompetenza int NULL
 ,IdSedeAmm int NULL
 ,Description nvarchar (60)  NULL
 ,Ref_Nr nvarchar (50)  NULL
 ,IdValuta int NULL
 ,ImportoDepositi Decimal (18,2) NULL 
 ,ImportoPrelievi Decimal (18,2) NULL 
 ,EuroDepositi Decimal (18,2) NULL 
 ,EuroPrelievi Decimal (18,2) NULL 
 ,IsoValuta nvarchar (5)  NULL
 ,TassoReport numeric (19, 6)  NULL
 ,TassoCambio Decimal(18,6)  NULL
 ,DareRendiconto DECIMAL (18,2)  NULL
 ,AvereRendiconto DECIMAL (18,2)  NULL
 ,Dividi bit Not NULL  DEFAULT (1)
 ,Loco bit NULL
 ,ReportLocked bit NULL
 ,SezIva int NULL
 ,TipoIva nvarchar (2)  NULL
 ,NumeroFattura int NULL
 ,NumeroFatturaAcquisto nvarchar (15)  NULL
 ,DataFattura datetime NULL
 ,TraIva int NULL
 ,Aliquota float   NULL
 ,QuotaDeduzione float   NULL
 ,Spunta smallint NULL
 ,Correzione smallint NULL
 ,Definito smallint NULL
 ,IdSede int NULL
 ,NumeroTransazioneTemp nvarchar (50)  NULL
 ,IdProgettoAdmin int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,IdPrevidenza int NULL
 ,IdImpegnoDettaglio int NULL
 ,Seleziona bit not  NULL Default (0)
 ,EuroDepositiInforEuro DECIMAL (18,4) NULL
 ,EuroPrelieviInforEuro DECIMAL (18,4) NULL
 ,EuroDepositiUic DECIMAL (18,4) NULL
 ,EuroPrelieviUic DECIMAL (18,4) NULL
 ,EuroCont DECIMAL (18,4) NULL
 ,eurobilancio DECIMAL (18,4) NULL
 ,EuroReport DECIMAL (18,4) NULL
 ,DiffCambioInforEuro DECIMAL (18,2)  NULL
 ,DiffCambioUic DECIMAL (18,2)  NULL
 ,DValuta numeric (19, 4)  NULL
 ,AValuta numeric (19, 4)  NULL
 ,DareBLoco numeric (19,2)  NULL
 ,AvereBLoco numeric (19,2)  NULL
 ,idPagamento int NULL
 ,TassoBil    Decimal (18,4)  null
 , NrRes Int NULL
, Quantita  Decimal(12,2) NULL
, Prezzo  Decimal(18,2) NULL
, NrPr nvarchar(20) NULL
, IDMacroP int NULL 
 , IDModuloP int NULL 
 , IDAreaBilP Numeric(3,1) NULL 
 , IDQuadroP int NULL 
 , IDGruppiP nvarchar(25) NULL 
 , IdBilETSP int NULL 
 , IdEconP int NULL 
 , EtsLocked Bit Not NULL Default (0)
 , IdDistintaPag INT NULL
 )
GO
CREATE TABLE PartitaDoppiaUsers(
 ID int IDENTITY(1,1) NOT NULL,
 AccessName nvarchar(255) NULL,
 IdSede int NOT NULL,
 NumeroTransazione int NULL,
 DataCorr smalldatetime NULL,
 Upd bit NOT NULL
 )
GO
CREATE TABLE  PartitadoppiaCoFinanziatori(
 IdAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdTransazione int NULL
 ,NumeroTransazione int NULL
 ,Idsede int NULL
 ,IdContattoRimborso int NOT NULL  DEFAULT (0)
 ,IdContattoRendiconto int NOT NULL  DEFAULT (0)
 ,ImportoRendiconto Decimal (18,2) NOT NULL   DEFAULT (0)
 ,ImportoRimborso Decimal (18,2) NOT NULL   DEFAULT (0)
 ,EuroRendiconto Decimal (18,2) NOT NULL   DEFAULT (0)
 ,EuroRimborso Decimal (18,2) NOT NULL   DEFAULT (0)
 ,NumeroRiga int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,Seleziona bit NOT NULL  DEFAULT (0)
 )
GO
CREATE TABLE  partitadoppiaCollegate(
 IDAutonumber int NOT NULL  IDENTITY(1,1) 
 ,NumeroTransazione int NULL
 ,NumeroTransazione1 int NULL
 ,NumeroTransazione2 int NULL
 ,NumeroTransazione3 int NULL
 ,IDSede int NULL
 ,Form nvarchar (100)  NULL
 )
GO
CREATE TABLE  PartitaDoppiaDiffCambi(
 IDTransazione int NOT NULL  IDENTITY(1,1) 
 ,NumeroTransazioneTemp nvarchar (50)  NULL
 ,NumeroTransazione int NULL
 ,DataTransazione datetime NULL
 ,IDConto int NULL
 ,IDContatto int NULL
 ,IdValuta int NULL
 ,ImportoDepositi numeric (19, 4)  NULL
 ,ImportoPrelievi numeric (19, 4)  NULL
 ,Description nvarchar (60)  NULL
 ,Ref_Nr nvarchar (50)  NULL
 ,DareRendiconto numeric (19, 4)  NULL
 ,AvereRendiconto numeric (19, 4)  NULL
 ,EuroDepositi numeric (19, 4)  NULL
 ,EuroPrelievi numeric (19, 4)  NULL
 ,IdProgetto int NULL
 ,DataReport datetime NULL
 ,Spunta smallint NULL
 ,Correzione smallint NULL
 ,Definito smallint NULL
 ,IdSede int NULL
 ,IdProgettoAdmin int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,idprogettorendiconto int NULL
 ,idgruppo int NULL
 ,SezIva int NULL
 ,TipoIva nvarchar (2)  NULL
 ,NumeroFattura int NULL
 ,NumeroFatturaAcquisto nvarchar (15)  NULL
 ,DataFattura datetime NULL
 ,TraIva int NULL
 ,Aliquota float   NULL
 ,QuotaDeduzione float   NULL
 ,TassoCambio float   NULL
 ,IdSedeCompetenza int NULL
 ,IdSedeAmm int NULL
 ,EuroDepositiInforEuro Decimal (18,2) NULL 
 ,EuroPrelieviInforEuro Decimal (18,2) NULL 
 ,EuroDepositiUic Decimal (18,2) NULL 
 ,EuroPrelieviUic Decimal (18,2) NULL 
 ,EuroCont Decimal (18,2) NULL 
 ,eurobilancio Decimal (18,2) NULL 
 ,EuroReport Decimal (18,2) NULL 
 ,Seleziona bit NOT NULL  DEFAULT (0)
 ,DiffCambioInforEuro DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,DiffCambioUic DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Badge nchar (20)  NULL
 ,IsoValuta nvarchar (5)  NULL
 )
GO
CREATE TABLE  PartitaDoppiaDiffCambiEco(
 IDTransazione int NOT NULL  IDENTITY(1,1) 
 ,NumeroTransazioneTemp nvarchar (50)  NULL
 ,NumeroTransazione int NULL
 ,DataTransazione datetime NULL
 ,IDConto int NULL
 ,IDContatto int NULL
 ,IdValuta int NULL
 ,ImportoDepositi numeric (19, 4)  NULL
 ,ImportoPrelievi numeric (19, 4)  NULL
 ,Description nvarchar (60)  NULL
 ,Ref_Nr nvarchar (50)  NULL
 ,EuroDepositi numeric (19, 4)  NULL
 ,EuroPrelievi numeric (19, 4)  NULL
 ,IdProgetto int NULL
 ,DataReport datetime NULL
 ,Spunta smallint NULL
 ,Correzione smallint NULL
 ,Definito smallint NULL
 ,IdSede int NULL
 ,IdProgettoAdmin int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,idprogettorendiconto int NULL
 ,idgruppo int NULL
 ,SezIva int NULL
 ,TipoIva nvarchar (2)  NULL
 ,NumeroFattura int NULL
 ,NumeroFatturaAcquisto nvarchar (15)  NULL
 ,DataFattura datetime NULL
 ,TraIva int NULL
 ,Aliquota float   NULL
 ,QuotaDeduzione float   NULL
 ,TassoCambio float   NULL
 ,IdSedeCompetenza int NULL
 ,IdSedeAmm int NULL
 ,EuroDepositiInforEuro Decimal (18,2) NULL 
 ,EuroPrelieviInforEuro Decimal (18,2) NULL 
 ,EuroDepositiUic Decimal (18,2) NULL 
 ,EuroPrelieviUic Decimal (18,2) NULL 
 ,EuroCont Decimal (18,2) NULL 
 ,eurobilancio Decimal (18,2) NULL 
 ,EuroReport Decimal (18,2) NULL 
 ,Seleziona bit NOT NULL  DEFAULT (0)
 ,DiffCambioInforEuro DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,DiffCambioUic DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,badge nvarchar (20)  NULL
 ,IsoValuta nvarchar (5)  NULL
 ,DareRendiconto numeric (19, 4)  NULL
 ,AvereRendiconto numeric (19, 4)  NULL
 ,EuroDepositiCmp numeric (19, 4)  NULL
 ,EuroPrelieviCmp numeric (19, 4)  NULL
 ,DiffCambioCmp DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 )
GO
CREATE TABLE  partitadoppiaExtra(
 IDTransazione int NOT NULL  IDENTITY(1,1) 
 ,NumeroTransazioneTemp nvarchar (50)  NULL
 ,NumeroTransazione int NULL
 ,DataTransazione datetime NULL
 ,IDConto int NULL
 ,IDContatto int NULL
 ,IdValuta int NULL
 ,ImportoDepositi Decimal (18,2) NULL 
 ,ImportoPrelievi Decimal (18,2) NULL 
 ,Description nvarchar (60)  NULL
 ,Ref_Nr nvarchar (50)  NULL
 ,EuroDepositi Decimal (18,2) NULL 
 ,EuroPrelievi Decimal (18,2) NULL 
 ,IdProgetto int NULL
 ,DataReport datetime NULL
 ,Spunta smallint NULL
 ,Correzione smallint NULL
 ,Definito smallint NULL
 ,IdSede int NULL
 ,IdProgettoAdmin int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,idprogettorendiconto int NULL
 ,idgruppo int NULL
 ,SezIva int NULL
 ,TipoIva nvarchar (2)  NULL
 ,NumeroFattura int NULL
 ,NumeroFatturaAcquisto nvarchar (15)  NULL
 ,DataFattura datetime NULL
 ,TraIva int NULL
 ,Aliquota float   NULL
 ,QuotaDeduzione float   NULL
 ,IdSedeCompetenza int NULL
 ,IdSedeAmm int NULL
 ,idpagamento int NULL  DEFAULT ((1))
 ,IdPrevidenza int NULL
 ,IdImpegnoDettaglio int NULL
 ,Seleziona bit NOT NULL  DEFAULT (0)
 ,Badge nvarchar (20)  NULL
 ,IdOrigine int NULL
 ,DValuta DECIMAL (18,2)  NULL
 ,AValuta DECIMAL (18,2)  NULL
 ,DContab numeric (19, 4)  NULL
 ,AContab numeric (19, 4)  NULL
 ,TassoCambio numeric (18, 6)  NULL
 ,DareRendiconto numeric (19, 4)  NULL
 ,AvereRendiconto numeric (19, 4)  NULL
 ,Dividi bit Not NULL  DEFAULT (1)
 ,IsoValuta nvarchar (5)  NULL
 ,Loco bit NULL
 ,ReportLocked bit NULL
 ,NrRes Int NULL
, Quantita  Decimal(12,2) NULL
, Prezzo Decimal(18,2) NULL
, NrPr nvarchar(20) NULL
 , IDMacroP int NULL 
 , IDModuloP int NULL 
 , IDAreaBilP Numeric(3,1) NULL 
 , IDQuadroP int NULL 
 , IdBilETSP int NULL 
 , IdEconP int NULL 
 , IDGruppiP nvarchar(25) NULL 
 )
GO
CREATE TABLE  partitadoppiaFiFo(
 IDTransazione int NOT NULL  IDENTITY(1,1) 
 ,NumeroTransazioneTemp nvarchar (50)  NULL
 ,NumeroTransazione int NULL
 ,DataTransazione datetime NULL
 ,IDConto int NULL
 ,IDContatto int NULL
 ,IdValuta int NULL
 ,ImportoDepositi numeric (19, 4)  NULL
 ,ImportoPrelievi numeric (19, 4)  NULL
 ,Description nvarchar (60)  NULL
 ,Ref_Nr nvarchar (50)  NULL
 ,EuroDepositi numeric (19, 4)  NULL
 ,EuroPrelievi numeric (19, 4)  NULL
 ,IdProgetto int NULL
 ,DataReport datetime NULL
 ,Spunta smallint NULL
 ,Correzione smallint NULL
 ,Definito smallint NULL
 ,IdSede int NULL
 ,IdProgettoAdmin int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,idprogettorendiconto int NULL
 ,idgruppo int NULL
 ,SezIva int NULL
 ,TipoIva nvarchar (2)  NULL
 ,NumeroFattura int NULL
 ,NumeroFatturaAcquisto nvarchar (15)  NULL
 ,DataFattura datetime NULL
 ,TraIva int NULL
 ,Aliquota float   NULL
 ,QuotaDeduzione float   NULL
 ,IdSedeCompetenza int NULL
 ,IdSedeAmm int NULL
 ,IsoValuta nvarchar (5)  NULL
 ,IdStato int NOT NULL  DEFAULT (0)
 ,badge nvarchar (20)  NULL
 ,IdImpegnoDettaglio int NULL
 ,IdOrigine int NULL
 ,DContab numeric (19, 4)  NULL
 ,AContab numeric (19, 4)  NULL
 ,TassoReport numeric (19, 6)  NULL
 ,DValuta DECIMAL (18,2)  NULL
 ,AValuta DECIMAL (18,2)  NULL
 ,TassoCambio numeric (19, 6)  NULL
 ,DareRendiconto numeric (19, 4)  NULL
 ,AvereRendiconto numeric (19, 4)  NULL
 ,NumeroTransazioneCosto int NULL
 ,IdSedeCosto int NULL
 )
GO
CREATE TABLE  partitadoppiaIntra(
 IDTransazione int NOT NULL  IDENTITY(1,1) 
 ,NumeroTransazioneTemp nvarchar (50)  NULL
 ,NumeroTransazione int NULL
 ,DataTransazione datetime NULL
 ,IDConto int NULL
 ,IDContatto int NULL
 ,IdValuta int NULL
 ,ImportoDepositi numeric (19,2)  NULL
 ,ImportoPrelievi numeric (19,2)  NULL
 ,Description nvarchar (60)  NULL
 ,Ref_Nr nvarchar (50)  NULL
 ,EuroDepositi numeric (19,2)  NULL
 ,EuroPrelievi numeric (19,2)  NULL
 ,IdProgetto int NULL
 ,DataReport datetime NULL
 ,Spunta smallint NULL
 ,Correzione smallint NULL
 ,Definito smallint NULL
 ,IdSede int NULL
 ,IdProgettoAdmin int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,idprogettorendiconto int NULL
 ,idgruppo int NULL
 ,SezIva int NULL
 ,TipoIva char (2)  NULL
 ,NumeroFattura int NULL
 ,NumeroFatturaAcquisto nvarchar (15)  NULL
 ,DataFattura datetime NULL
 ,TraIva int NULL
 ,Aliquota float   NULL
 ,QuotaDeduzione float   NULL
 ,TassoCambio Decimal(18,6)   NULL
 ,IdSedeCompetenza int NULL
 ,IdSedeAmm int NULL
 ,DValuta DECIMAL (18,2)  NULL
 ,AValuta DECIMAL (18,2)  NULL
 )
GO
CREATE TABLE  partitadoppiaMae(
 IdAutonumber int NOT NULL  IDENTITY(1,1) 
 ,idTransazione int NOT NULL 
 ,residuoimpegnato bit NOT NULL  DEFAULT (0)
 ,ComodoautonumberSede int NULL
 ,IdSedeLocale int NULL
 )
GO
CREATE TABLE  PartitaDoppiaRipartizioni(
 IDAutonumber int NOT NULL  IDENTITY(1,1) 
 ,NumeroTransazione int NULL
 ,IdSede int NULL
 ,NumeroTransazioneOrigine int NULL
 ,IdSedeOrigine int NULL
 )
GO
CREATE TABLE  PartitaDoppiaValuta(
 IDTransazione int NOT NULL  IDENTITY(1,1) 
 ,NumeroTransazioneTemp nvarchar (50)  NULL
 ,NumeroTransazione int NULL
 ,DataTransazione datetime NULL
 ,IDConto int NULL
 ,IDContatto int NULL
 ,IdValuta int NULL
 ,ImportoDepositi numeric (19,2)  NULL
 ,ImportoPrelievi numeric (19,2)  NULL
 ,Description nvarchar (60)  NULL
 ,Ref_Nr nvarchar (50)  NULL
 ,EuroDepositi numeric (19,2)  NULL
 ,EuroPrelievi numeric (19,2)  NULL
 ,IdProgetto int NULL
 ,DataReport datetime NULL
 ,Spunta smallint NULL
 ,Correzione smallint NULL
 ,Definito smallint NULL
 ,IdSede int NULL
 ,IdProgettoAdmin int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,idprogettorendiconto int NULL
 ,idgruppo int NULL
 ,SezIva int NULL
 ,TipoIva nvarchar (2)  NULL
 ,NumeroFattura int NULL
 ,NumeroFatturaAcquisto nvarchar (15)  NULL
 ,DataFattura datetime NULL
 ,TraIva int NULL
 ,Aliquota float   NULL
 ,QuotaDeduzione float   NULL
 ,TassoCambio numeric (19, 6)  NULL
 ,TassoReport numeric (19, 6)  NULL
 ,IdSedeCompetenza int NULL
 ,IdSedeAmm int NULL
 ,IsoValuta nvarchar (5)  NULL
 ,IdStato int NOT NULL  DEFAULT (0)
 ,badge nvarchar (20)  NULL
 ,IdImpegnoDettaglio int NULL
 ,DContab numeric (19,2)  NULL
 ,AContab numeric (19,2)  NULL
 ,DValuta DECIMAL (18,2)  NULL
 ,AValuta DECIMAL (18,2)  NULL
 ,DareRendiconto numeric (19,2)  NULL
 ,AvereRendiconto numeric (19,2)  NULL
 )
GO
CREATE TABLE  PAut(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,PA_nr nvarchar (25)  NULL
 ,DataInizio smalldatetime NULL
 ,PAChangeRate decimal (18,4)  NULL
 ,Ref nvarchar (30)  NULL
 ,Kind nvarchar (255)  NULL
 ,Activity nvarchar (25)  NULL
 ,idValuta int NULL
 ,Budget DECIMAL (18,2)  NULL
 ,RichiestaEuro DECIMAL (18,2)  NULL
 ,RichiestaLocCurr DECIMAL (18,2)  NULL
 ,Comments nvarchar (255)  NULL
 ,idConto int NULL
 ,idProgetto int NULL
 )
GO
CREATE TABLE  PAutLiquidity(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,PA_nr nvarchar (25)  NULL
 ,DataInizio smalldatetime NULL
 ,PAChangeRate decimal (18,4)  NULL
 ,Ref nvarchar (30)  NULL
 ,Kind nvarchar (255)  NULL
 ,Activity nvarchar (25)  NULL
 ,Valuta nvarchar (5)  NULL
 ,idValuta int NULL
 ,SaldoEuro DECIMAL (18,2)  NULL
 ,SaldoCurr DECIMAL (18,2)  NULL
 ,PendingPaimEuro DECIMAL (18,2)  NULL
 ,PendingPaimCurr DECIMAL (18,2)  NULL
 ,SaldoContabEuro DECIMAL (18,2)  NULL
 ,SaldoContabCurr DECIMAL (18,2)  NULL
 ,idConto int NULL
 ,idProgetto int NULL
 )
GO
CREATE TABLE  PAutPendingPayments(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,PA_nr nvarchar (25)  NULL
 ,PA_nrOrigine nvarchar (25)  NULL
 ,PAChangeRate decimal (18,4)  NULL
 ,Name nvarchar (50)  NULL
 ,Activity nvarchar (25)  NULL
 ,Ref nvarchar (30)  NULL
 ,Kind nvarchar (255)  NULL
 ,idValuta int NULL
 ,RichiestaCurr DECIMAL (18,2)  NULL
 ,RichiestaLocCurr DECIMAL (18,2)  NULL
 ,CAccount nvarchar (25)  NULL
 ,idConto int NULL
 ,idProgetto int NULL
 )
GO
CREATE TABLE  PAutRequests(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,PA_nr nvarchar (25)  NULL
 ,PAChangeRate decimal (18,4)  NULL
 ,Name nvarchar (50)  NULL
 ,Activity nvarchar (25)  NULL
 ,Ref nvarchar (30)  NULL
 ,Kind nvarchar (255)  NULL
 ,idValuta int NULL
 ,RichiestaCurr DECIMAL (18,2)  NULL
 ,RichiestaLocCurr DECIMAL (18,2)  NULL
 ,Annexes nvarchar (255)  NULL
 ,CAccount nvarchar (25)  NULL
 ,idConto int NULL
 ,idProgetto int NULL
 ,Scegli bit NOT NULL  DEFAULT (0)
 )
GO
CREATE TABLE  PDoppiaDipendenze(
 IDAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IDTransazione int NULL
 ,ComodoAutoNumberSede int NULL
 ,iddipendenza int NULL
 )
GO
CREATE TABLE  PercipientiDettaglio(
 IdPercipienti int NULL
 ,IdProgetto int NULL
 ,IDConto int NULL
 ,PercentualeProgetto DECIMAL (18,2)  NULL
 ,ImportoDepositi DECIMAL (18,2)  NULL
 ,ImportoPrelievi DECIMAL (18,2)  NULL
 ,EuroDepositi DECIMAL (18,2)  NULL
 ,EuroPrelievi DECIMAL (18,2)  NULL
 ,AliquotaIrpef DECIMAL (18,2)  NULL
 ,ImpIva bit NOT NULL  DEFAULT (0)
 ,Description nvarchar (60)  NULL
 ,Ref_Nr nvarchar (50)  NULL
 ,DataReport smalldatetime NULL
 ,id int NOT NULL  IDENTITY(1,1) 
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,IDConto1 int NULL
 ,IdProgettoAdmin int NULL
 )
GO
CREATE TABLE  PercipientiIrpef(
 IdAutonumber int NOT NULL  IDENTITY(1,1) 
 ,idPercipienti int NULL
 ,idConto int NOT NULL  DEFAULT (0)
 ,ImportoDare DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ImportoAvere DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,NumeroTransazione int NULL
 ,idSede int NULL
 ,ComodoautonumberSede int NULL
 ,IdSedeLocale int NULL
 )
GO
CREATE TABLE  PercipientiTesta(
 IdPercipientiPaga int NOT NULL  IDENTITY(1,1) 
 ,IDContatto int NULL
 ,Debito_Credito nvarchar (7)  NULL
 ,DataPercipienti smalldatetime NULL
 ,DataFattura smalldatetime NULL
 ,NumeroFattura nvarchar (15)  NULL
 ,DataPagamento smalldatetime NULL
 ,IdSede int NULL
 ,IdValuta int NULL
 ,NumeroTransazione int NULL
 ,InpsDipendente DECIMAL (18,2)  NULL
 ,InailDipendente DECIMAL (18,2)  NULL
 ,InpsDatore DECIMAL (18,2)  NULL
 ,InailDatore DECIMAL (18,2)  NULL
 ,DetrazioneIrpef DECIMAL (18,2)  NULL
 ,ConguaglioIrpef DECIMAL (18,2)  NULL
 ,Debito_CreditoConguaglio nvarchar (7)  NULL
 ,IrpefLorda DECIMAL (18,2)  NULL
 ,AltreTrattenute DECIMAL (18,2)  NULL
 ,Acconti DECIMAL (18,2)  NULL
 ,IdPercipienti int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,IdProgetto int NULL
 ,DataReport smalldatetime NULL
 ,AccontiPagamenti DECIMAL (18,2)  NULL
 ,Donazione DECIMAL (18,2)  NULL
 ,NettoInPercipienti DECIMAL (18,2)  NULL
 ,IrpefNetta DECIMAL (18,2)  NULL
 ,AddRegionale DECIMAL (18,2)  NULL
 ,AddComunale DECIMAL (18,2)  NULL
 ,ArrPrecedente DECIMAL (18,2)  NULL
 ,ArrAttuale DECIMAL (18,2)  NULL
 ,ImportoIva DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,IdSedeAmm int NOT NULL  DEFAULT (0)
 ,Oneri0 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Oneri1 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Oneri2 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Oneri3 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Oneri4 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,OneriOng0 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,OneriOng1 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,OneriOng2 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,OneriOng3 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,OneriOng4 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 )
GO
CREATE TABLE  PercipientiTestaPagamento(
 IdPercipienti int NULL
 ,IDConto int NULL
 ,IDgruppo int NULL
 ,ImportoPrelievi DECIMAL (18,2)  NULL
 ,EuroPrelievi DECIMAL (18,2)  NULL
 ,Description nvarchar (60)  NULL
 ,Ref_Nr nvarchar (50)  NULL
 ,DataReport smalldatetime NULL
 ,id int NOT NULL  IDENTITY(1,1) 
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,numerotransazione int NULL
 ,Idsede int NULL
 ,idValuta int NULL
 ,idprogettorendiconto int NULL
 ,Datapagamento smalldatetime NULL
 ,IdSedeAmm int NOT NULL 
 )
GO
CREATE TABLE  Periodi(
 IdAutonumber int NOT NULL  IDENTITY(1,1) 
 ,id int NULL
 ,Descrizione nvarchar (50)  NULL
 ,Multipli int NULL
 )
GO
CREATE TABLE  Personale(
 idPersona int NOT NULL  IDENTITY(1,1) 
 ,idProgetto int NULL
 ,Tipo1 nvarchar (50)  NULL
 ,Cognome nvarchar (50)  NULL
 ,Nome nvarchar (50)  NULL
 ,IdFunzione int NULL
 ,Salario int NULL
 ,DataContratto smalldatetime NULL
 ,DurataContratto nvarchar (50)  NULL
 ,DataFunzione smalldatetime NULL
 ,IdTipoContributo int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,idContatto int NULL
 ,Datastart smalldatetime NULL
 ,DataFine smalldatetime NULL
 ,Anno int NULL
 ,SalarioPagato int NULL
 ,Diaria int NULL
 ,Giorni int NULL
 ,DiariaMax float   NULL
 ,ImportoNetto float   NULL
 ,DataProrogata smalldatetime NULL
 ,CessateFunzioni smalldatetime NULL
 ,Donazione bit NULL
 ,ContrMae bit NULL
 ,Annullamento bit NULL
 ,idTipoContatto int NULL
 ,idValuta int NULL
 ,idConto int NULL
 ,Assicurazione bit NULL
 ,tasso decimal (18,6)  NOT NULL  DEFAULT ((1))
 ,idsede int NOT NULL  DEFAULT ((1))
 ,Importo DECIMAL (18,2)  NULL
 ,Precedente DECIMAL (18,2)  NULL
 ,Mese1 DECIMAL (18,2)  NULL
 ,Mese2 DECIMAL (18,2)  NULL
 ,Mese3 DECIMAL (18,2)  NULL
 ,Mese4 DECIMAL (18,2)  NULL
 ,Mese5 DECIMAL (18,2)  NULL
 ,Mese6 DECIMAL (18,2)  NULL
 ,Mese7 DECIMAL (18,2)  NULL
 ,Mese8 DECIMAL (18,2)  NULL
 ,Mese9 DECIMAL (18,2)  NULL
 ,Mese10 DECIMAL (18,2)  NULL
 ,Mese11 DECIMAL (18,2)  NULL
 ,Mese12 DECIMAL (18,2)  NULL
 ,Successivo DECIMAL (18,2)  NULL
 , Spese1  Decimal (18,2)  null
 , Spese2  Decimal (18,2)  null
 , Spese3  Decimal (18,2)  null
 , Spese4  Decimal (18,2)  null
 , Spese5  Decimal (18,2)  null
 , Spese6  Decimal (18,2)  null
 , Spese7  Decimal (18,2)  null
 , Spese8  Decimal (18,2)  null
 , Spese9  Decimal (18,2)  null
 , Spese10  Decimal (18,2)  null
 , Spese11  Decimal (18,2)  null
 , Spese12  Decimal (18,2)  null
 , SpeseP  Decimal (18,2)  null
 , SpeseD  Decimal (18,2)  null
 )
GO
CREATE TABLE  PersonaleAcconti(
 Idpersona int NULL
 ,Anticipi Decimal (18,2) NULL 
 ,SpesePersonali Decimal (18,2) NULL 
 ,Description nvarchar (60)  NULL
 ,Dataregistrazione datetime NULL
 ,idAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  Personaledettagli(
 Idpersona int NULL
 ,Description nvarchar (60)  NULL
 ,DataRientro datetime NULL
 ,DataRipartenza datetime NULL
 ,Giorni int NULL
 ,Donazione bit NULL
 ,idAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,Biglietto bit NULL
 )
GO
CREATE TABLE  PortafoglioCrediti(
 ID int NOT NULL  IDENTITY(1,1) 
 ,IdData smalldatetime NULL
 ,DataPagamento smalldatetime NULL
 ,ImportoPagamento Decimal (18,2) NULL 
 ,Note Nvarchar(Max) NULL
 ,IDPagamento int NULL
 ,IDBanca int NULL
 ,Pagato bit NULL
 ,importopagato Decimal (18,2) NULL 
 )
GO
CREATE TABLE  PortafoglioDisponibile(
 ID int NOT NULL  IDENTITY(1,1) 
 ,IdData smalldatetime NULL
 ,DataPagamento smalldatetime NULL
 ,ImportoPagamento Decimal (18,2) NULL 
 ,Note Nvarchar(Max) NULL
 ,IDPagamento int NULL
 ,IDBanca int NULL
 )
GO
CREATE TABLE  PortafoglioSbf(
 ID int NOT NULL  IDENTITY(1,1) 
 ,IdData smalldatetime NULL
 ,DataPagamento smalldatetime NULL
 ,ImportoPagamento Decimal (18,2) NULL 
 ,Note Nvarchar(Max) NULL
 ,IDPagamento int NULL
 ,IDBanca int NULL
 ,StimaBudget bit NULL
 ,Pagato bit NULL
 ,importopagato Decimal (18,2) NULL 
 )
GO
CREATE TABLE  PreparaPagamentiSad(
 IdAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IDBanca int NULL
 ,NumeroPagamento int NULL
 ,Beneficiari nvarchar (255)  NULL
 ,QuotaOng DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,DataCampagna smalldatetime NULL
 ,Importo DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Dono DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,idBeneficiario int NULL
 ,NumeroBeneficiari int NULL
 ,idPeriodo int NULL
 ,idSettore int NULL
 ,idSottotipo int NULL
 ,Sospesa bit NOT NULL  DEFAULT (0)
 ,DataSospensione smalldatetime NULL
 ,idprogetto int NULL
 ,idCorrispondente int NULL
 ,Multipli DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Descrizione nvarchar (50)  NULL
 ,idContoSad int NULL
 ,idSponsor int NULL
 ,ABI nvarChar(8) NULL
 ,CAB nvarChar (6)  NULL
 ,CCorrente nvarchar (30)  NULL
 ,Cin nvarchar (1)  NULL
 ,Iban char (27)  NULL
 ,Intestatario nvarchar (50)  NULL
 ,Emetti bit NOT NULL  DEFAULT (1)
 )
GO
CREATE TABLE  Previsionale(
 IdAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,IdProgetto int NULL
 ,StartDate smalldatetime NULL
 ,EndDate smalldatetime NULL
 ,IdPagamento int NULL
 ,IdValuta int NULL
 ,Tasso numeric (19, 4)  NULL
 ,Budget numeric (19, 4)  NULL
 ,BudgetEuro numeric (19, 4)  NULL
 ,DataScadenza smalldatetime NULL
 ,ComodoAutoNumberSede int NULL
 ,idsedelocale int NULL
 ,idrisorsa int NULL
 ,idsede int NULL
 ,idsedecompetenza int NULL
 )
GO
CREATE TABLE  PrevisionaleAnno (
 IdAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,IdProposta int NULL
 ,DescrizioneAttività nvarchar (255)  NULL
 ,ANNO int NULL
 ,IdConto int NULL
 ,IdValuta int NULL
 ,Tasso decimal (18,6)  NOT NULL  DEFAULT (0)
 ,Precedente DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Mese1 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Mese2 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Mese3 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Mese4 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Mese5 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Mese6 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Mese7 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Mese8 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Mese9 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Mese10 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Mese11 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Mese12 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Successivo DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,IdRisorsa int NULL
 ,idsedecompetenza int NULL
 ,IdContoRec int NULL
 ,Spese1  Decimal (18,2)  null
 ,Spese2  Decimal (18,2)  null
 ,Spese3  Decimal (18,2)  null
 ,Spese4  Decimal (18,2)  null
 ,Spese5  Decimal (18,2)  null
 ,Spese6  Decimal (18,2)  null
 ,Spese7  Decimal (18,2)  null
 ,Spese8  Decimal (18,2)  null
 ,Spese9  Decimal (18,2)  null
 ,Spese10  Decimal (18,2)  null
 ,Spese11  Decimal (18,2)  null
 ,Spese12  Decimal (18,2)  null
 ,SpeseP  Decimal (18,2)  null
 ,SpeseD  Decimal (18,2)  null
 ,Budget Decimal (18,2)  null
 , DataIni  smalldatetime NULL
 , DataFin  smalldatetime NULL
 , Mesi  int NULL
 , DataIniP  smalldatetime NULL
 , SiNo  bit NULL
 , PMese  numeric(19, 2) NULL
 , BudgetTot  numeric(19, 2) NULL
 , BudgetOr  numeric(19, 2) NULL
 , BudgetDif  numeric(19, 2) NULL
 , OverSpent  decimal(18, 2) NULL
 )
GO
CREATE TABLE  PrevisionaleDebiti(
 IdAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,IdProposta int NULL
 ,DescrizioneAttività nvarchar (255)  NULL
 ,ANNO int NULL
 ,IdConto int NULL
 ,IdValuta int NULL
 ,Tasso decimal (18,6)  NOT NULL  DEFAULT (0)
 ,Precedente DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Mese1 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Mese2 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Mese3 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Mese4 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Mese5 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Mese6 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Mese7 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Mese8 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Mese9 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Mese10 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Mese11 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Mese12 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Successivo DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,IdRisorsa int NULL
 ,idsedecompetenza int NULL
 ,Spese1  Decimal (18,2)  null
 ,Spese2  Decimal (18,2)  null
 ,Spese3  Decimal (18,2)  null
 ,Spese4  Decimal (18,2)  null
 ,Spese5  Decimal (18,2)  null
 ,Spese6  Decimal (18,2)  null
 ,Spese7  Decimal (18,2)  null
 ,Spese8  Decimal (18,2)  null
 ,Spese9  Decimal (18,2)  null
 ,Spese10  Decimal (18,2)  null
 ,Spese11  Decimal (18,2)  null
 ,Spese12  Decimal (18,2)  null
 )
GO
CREATE TABLE  ProgetiTipoSpesa (
 ID int NOT NULL 
 ,Descrizione nvarchar (60)  NULL
 )
GO
CREATE TABLE  progetti (
[ID] [int] NULL,
[idFinanziatore] [int] NULL,
[Type] [nvarchar](10) NULL,
[Number] [nvarchar](30) NULL,
[Description] [nvarchar](50) NULL,
[TitoloBreve] [nvarchar](30) NULL,
[IdDateStart] [datetime] NULL,
[IdDateProroga] [datetime] NULL,
[IdDateEnd] [datetime] NULL,
-- The project's closing date, which the year-end closing form (ChiusurPerFineEs) shows and edits;
-- no schema builder of the parts adds it.
[IdDataChiusuraBil] [datetime] NULL,
[Report] [smallint] NULL,
[ProjectLocation] [nvarchar](255) NULL,
[KindOfProject] [nvarchar](255) NULL,
[Mese1] [smallint] NULL,
[Mese2] [smallint] NULL,
[Mese3] [smallint] NULL,
[Mese4] [smallint] NULL,
[PrimoReport] [smallint] NULL,
[Revision] [smallint] NULL,
[IDConto] [int] NULL,
[IdDate] [datetime] NULL,
[IDConto1] [int] NULL,
[IDConto2] [int] NULL,
[IDConto3] [int] NULL,
[IDConto4] [int] NULL,
[IDConto5] [int] NULL,
[IDConto6] [int] NULL,
[IDConto7] [int] NULL,
[IDConto8] [int] NULL,
[IDConto9] [int] NULL,
[IdSede] [int] NULL,
[IdAutoNumber] [int] IDENTITY(1,1) NOT NULL,
[Chiuso] [smallint] NULL,
[IdValutaReport] [int] NULL,
[IDConto10] [int] NULL,
[ComodoAutoNumberSede] [int] NULL,
[idSedeLocale] [int] NULL,
[IdDataBilancio] [smalldatetime] NULL,
[Infoeuro] [bit] NULL,
[QuotaOng] [float] NULL,
[QuotaTerzi] [float] NULL,
[QuotaVal] [float] NULL,
[MesiExtra] [int] NULL,
[IncLoco] [bit] NULL,
[DateReportLocked] [smalldatetime] NULL,
[NomeOld] [nvarchar](50) NULL,
[TypeOld] [nvarchar](10) NULL,
[IdAreaBilEts] [numeric](3, 1) NULL,
[NumberOld] [nvarchar](30) NULL ,
[IdWhat] [Int] NULL ,
[UseDReport] Bit Not NULL Default 1,
[UseDDoc] Bit Not NULL Default 1,
[FieldPrev] Bit Not NULL Default 0
) ON [PRIMARY]
GO
CREATE TABLE  progettiarchivio(
 ID int NOT NULL  IDENTITY(1,1) 
 ,idFinanziatore int NULL
 ,Type nvarchar (20)  NULL
 ,Number nvarchar (40)  NULL
 ,LineaFinanziaria nvarchar (75)  NULL
 ,AmmontareTotale int NULL
 ,ContributoEF int NULL
 ,IdDatePresentazione datetime NULL
 ,IdDateContratto datetime NULL
 ,IdDateStart datetime NULL
 ,IdDateEnd datetime NULL
 ,ProjectLocation nvarchar (255)  NULL
 ,idSottoSettore int NULL
 ,TipoProgetto nvarchar (255)  NULL
 ,Obiettivi Nvarchar(Max) NULL
 ,Risultati Nvarchar(Max) NULL
 ,IdSede int NULL
 ,IdStato int NULL
 ,NumeroTransazione int NULL
 ,IdProgetto int NULL
 ,IdSede1 int NULL
 ,Description nvarchar (50)  NULL
 ,ComodoAutoNumber int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,titoloprogetto nvarchar (255)  NULL
 ,PartnersContribution Decimal (18,2) NULL 
 ,PercOng Decimal (18,2) NULL 
 ,ContributoONG Decimal (18,2) NULL 
 ,QuotaDonor decimal(18, 2) NULL
 ,QuotaOng decimal(18, 2) NULL
 , BudgetV  Decimal (18,2)  null
 , TassoB  Decimal (18,2)  null
 )
GO
CREATE TABLE  ProgettiAttività(
 IdAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdProposta int NULL
 ,DescrizioneAttività nvarchar (255)  NULL
 ,StartDate smalldatetime NULL
 ,EndDate smalldatetime NULL
 ,Notes nvarchar (255)  NULL
 ,ComodoAutoNumberSede int NULL
 ,idsedelocale int NULL
 )
GO
CREATE TABLE  ProgettiDettaglioAttività(
 IdAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,IdProposta int NULL
 ,IdPropostaAutoNumber int NULL
 ,DescrizioneAttività nvarchar (255)  NULL
 ,StartDate smalldatetime NULL
 ,EndDate smalldatetime NULL
 ,Inizio float   NULL
 ,Durata Decimal (18,2) NULL 
 ,IdConto int NULL
 ,UMisura nvarchar (25)  NULL
 ,IdPagamento int NULL
 ,IdValuta int NULL
 ,Tasso numeric (19, 4)  NULL
 ,QuantitaBudget numeric (19, 4)  NULL
 ,PrezzoBudget numeric (19, 4)  NULL
 ,DataReport smalldatetime NULL
 ,QuantitaALavoro Decimal (18,2) NULL 
 ,PrezzoALavoro Decimal (18,2) NULL 
 ,Notes nvarchar (255)  NULL
 ,IdRisorsa int NULL
 ,ComodoAutoNumberSede int NULL
 ,idsedelocale int NULL
 ,Indicatori nvarchar (255)  NULL
 ,FontiVerifica nvarchar (255)  NULL
 ,CondizioniEsterne nvarchar (255)  NULL
 ,idsedecompetenza int NULL
 ,IdDonor int NULL
 ,idContatto int NULL
 )
GO
CREATE TABLE  ProgettiDettaglioImmobilizzi(
 IdAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,IdProposta int NULL
 ,DescrizioneAttività nvarchar (255)  NULL
 ,StartDate smalldatetime NULL
 ,IdConto int NULL
 ,IdPagamento int NULL
 ,IdValuta int NULL
 ,Tasso float   NULL
 ,QuantitaBudget numeric (19,2)  NULL
 ,PrezzoBudget Decimal (18,2) NULL 
 ,DataReport smalldatetime NULL
 ,PrezzoALavoro Decimal (18,2) NULL 
 ,Notes nvarchar (255)  NULL
 ,IdRisorsa int NULL
 ,ComodoAutoNumberSede int NULL
 ,idsedelocale int NULL
 ,idSede int NULL
 )
GO
CREATE TABLE  ProgettiDettaglioImmobilizziPagamenti(
 ID int NOT NULL  IDENTITY(1,1) 
 ,IdDebito int NULL
 ,Idconto int NULL
 ,NRrate real NULL
 ,RataNr smallint NULL
 ,IdData smalldatetime NULL
 ,DataPagamento smalldatetime NULL
 ,ImportoPagamento Decimal (18,2) NULL 
 ,Note Nvarchar(Max) NULL
 ,IDPagamento int NULL
 ,IDBanca int NULL
 ,Pagato bit NULL
 ,DataPagato smalldatetime NULL
 ,ImportoPagato Decimal (18,2) NULL 
 ,idprogettoRendiconto int NULL
 ,idTransazione int NULL
 ,idsede int NULL
 )
GO
CREATE TABLE  ProgettiDettaglioRecuperi(
 IDAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdValutaOrigine int NOT NULL  DEFAULT ((1001))
 ,IdValuta int NOT NULL  DEFAULT ((1001))
 ,IdContoOng int NOT NULL  DEFAULT (0)
 ,IdProgetto int NOT NULL  DEFAULT (0)
 ,IdContoProgetto int NOT NULL  DEFAULT (0)
 ,idContatto int NULL
 ,IdSede int NOT NULL  DEFAULT ((1))
 ,Descrizione nvarchar (200)  NULL
 ,dataInizio smalldatetime NULL
 ,dataFine smalldatetime NULL
 ,ValMensile DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,EuroMensile DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Valore DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Euro DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Anno int NULL
 ,Precedente DECIMAL (18,2)  NULL
 ,Mese1 DECIMAL (18,2)  NULL
 ,Mese2 DECIMAL (18,2)  NULL
 ,Mese3 DECIMAL (18,2)  NULL
 ,Mese4 DECIMAL (18,2)  NULL
 ,Mese5 DECIMAL (18,2)  NULL
 ,Mese6 DECIMAL (18,2)  NULL
 ,Mese7 DECIMAL (18,2)  NULL
 ,Mese8 DECIMAL (18,2)  NULL
 ,Mese9 DECIMAL (18,2)  NULL
 ,Mese10 DECIMAL (18,2)  NULL
 ,Mese11 DECIMAL (18,2)  NULL
 ,Mese12 DECIMAL (18,2)  NULL
 ,Successivo DECIMAL (18,2)  NULL
 ,TotaleOng DECIMAL (18,2)  NULL
 ,Tasso decimal (18,6)  NULL
 )
GO
CREATE TABLE  ProgettiDipendenze(
 IDAutonumber int NOT NULL  IDENTITY(1,1) 
 ,Id int NULL
 ,IDSede int NULL
 )
GO
CREATE TABLE  progettiLotti(
 Id int NOT NULL  IDENTITY(1,1) 
 ,Idprogetto int NULL
 ,IdLotto int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  ProgettiProposta_AttivitàBudget(
 IdAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdProposta int NULL
 ,DescrizioneAttività nvarchar (255)  NULL
 ,StartDate smalldatetime NULL
 ,EndDate smalldatetime NULL
 ,Notes nvarchar (255)  NULL
 ,ComodoAutoNumberSede int NULL
 ,idsedelocale int NULL
 ,dettagliAttività nvarchar (255)  NULL
 ,Indicatori nvarchar (255)  NULL
 ,FontiVerifica nvarchar (255)  NULL
 ,CondizioniEsterne nvarchar (255)  NULL
 ,IdPropostaAutoNumber int NULL
 )
GO
CREATE TABLE  Progettiproposte(
 IdAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,IdProposta int NULL
 ,IdSede int NULL
 ,idFinanziatore int NULL
 ,Type nvarchar (10)  NULL
 ,Number nvarchar (30)  NULL
 ,Description nvarchar (50)  NULL
 ,TitoloBreve nvarchar (30)  NULL
 ,IdDatePresentazione smalldatetime NULL
 ,IdDateContratto smalldatetime NULL
 ,IdDateStart smalldatetime NULL
 ,IdDateEnd smalldatetime NULL
 ,ProjectLocation nvarchar (255)  NULL
 ,KindOfProject nvarchar (255)  NULL
 ,Mese1 smallint NULL
 ,Mese2 smallint NULL
 ,Mese3 smallint NULL
 ,Mese4 smallint NULL
 ,Report smallint NULL
 ,PrimoReport smallint NULL
 ,IdValutaReport int NULL
 ,idSottoSettore int NULL
 ,TipoProgetto nvarchar (255)  NULL
 ,Obiettivi Nvarchar(Max) NULL
 ,Risultati Nvarchar(Max) NULL
 ,IdStato int NULL
 ,IdProgetto int NULL
 ,ComodoAutoNumber int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  ProgettiProposte_1ObiettivoGenerale(
 IdAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdProposta int NULL
 ,Descrizione nvarchar (255)  NULL
 ,Indicatori nvarchar (255)  NULL
 ,FontiVerifica nvarchar (255)  NULL
 ,CondizioniEsterne nvarchar (255)  NULL
 ,ComodoAutoNumberSede int NULL
 ,idsedelocale int NULL
 )
GO
CREATE TABLE  ProgettiProposte_2ObiettivoSpecifico(
 IdAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdProposta int NULL
 ,Descrizione nvarchar (255)  NULL
 ,Indicatori nvarchar (255)  NULL
 ,FontiVerifica nvarchar (255)  NULL
 ,CondizioniEsterne nvarchar (255)  NULL
 ,ComodoAutoNumberSede int NULL
 ,idsedelocale int NULL
 )
GO
CREATE TABLE  ProgettiProposte_Attività(
 IdAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdProposta int NULL
 ,DescrizioneAttività nvarchar (255)  NULL
 ,StartDate smalldatetime NULL
 ,EndDate smalldatetime NULL
 ,Notes nvarchar (255)  NULL
 ,ComodoAutoNumberSede int NULL
 ,idsedelocale int NULL
 ,dettagliAttività nvarchar (255)  NULL
 ,Indicatori nvarchar (255)  NULL
 ,FontiVerifica nvarchar (255)  NULL
 ,CondizioniEsterne nvarchar (255)  NULL
 )
GO
CREATE TABLE  ProgettiProposte_AttivitàDettaglio(
 IdAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,IdProposta int NULL
 ,IdPropostaAutoNumber int NULL
 ,DescrizioneAttività nvarchar (255)  NULL
 ,StartDate smalldatetime NULL
 ,EndDate smalldatetime NULL
 ,Inizio float   NULL
 ,Durata float   NULL
 ,IdConto int NULL
 ,UMisura nvarchar (25)  NULL
 ,IdPagamento int NULL
 ,IdValuta int NULL
 ,Tasso float   NULL
 ,QuantitaBudget numeric (19,2)  NULL
 ,PrezzoBudget Decimal (18,2) NULL 
 ,DataReport smalldatetime NULL
 ,QuantitaALavoro int NULL
 ,PrezzoALavoro Decimal (18,2) NULL 
 ,Notes nvarchar (255)  NULL
 ,IdRisorsa int NULL
 ,ComodoAutoNumberSede int NULL
 ,idsedelocale int NULL
 ,Indicatori nvarchar (255)  NULL
 ,FontiVerifica nvarchar (255)  NULL
 ,CondizioniEsterne nvarchar (255)  NULL
 ,idsedecompetenza int NULL
 )
GO
CREATE TABLE  Progettiproposte_beneficiari(
 Idautonumber int NOT NULL  IDENTITY(1,1) 
 ,idProposta int NULL
 ,Beneficiari nvarchar (50)  NULL
 ,TipoBeneficio Nvarchar(Max) NULL
 ,Popolazione int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  ProgettiProposte_CondizioniEsterne(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,descrizione nvarchar (50)  NULL
 ,comodoautonumbersede int NULL
 ,idsedelocale int NULL
 )
GO
CREATE TABLE  ProgettiProposte_Conti(
 IdConto int NULL
 ,NumeroConto nvarchar (80)  NULL
 ,NomeConto nvarchar (100)  NULL
 ,IDTipoConto int NULL
 ,ContoReport nvarchar (40)  NULL
 ,IdProgetto int NULL
 ,IdGruppoCoge int NULL
 ,IdChiave nvarchar (50)  NULL
 ,category nvarchar (20)  NULL
 ,Number nvarchar (20)  NULL
 ,Descrizione nvarchar (100)  NULL
 ,IdSede int NULL
 ,IdAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,IdMastro int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  Progettiproposte_contributi(
 idAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,idProposta int NULL
 ,Contribuente nvarchar (50)  NULL
 ,Valore int NULL
 ,IdTipoContributo int NULL
 ,ContributoOng smallint NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  Progettiproposte_datereport(
 idAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,idProposta int NULL
 ,IdData smalldatetime NULL
 ,KindOfReport nvarchar (75)  NULL
 ,Periodo smallint NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  ProgettiProposte_FontiVerifica(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,descrizione nvarchar (50)  NULL
 ,comodoautonumbersede int NULL
 ,idsedelocale int NULL
 )
GO
CREATE TABLE  ProgettiProposte_Indicatori(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,descrizione nvarchar (50)  NULL
 ,comodoautonumbersede int NULL
 ,idsedelocale int NULL
 )
GO
CREATE TABLE  Progettiproposte_info_amministrative(
 idAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,idProposta int NULL
 ,Data smalldatetime NULL
 ,Note Nvarchar(Max) NULL
 ,Montante float   NULL
 ,Progressivo int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  Progettiproposte_personale(
 idAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,idProposta int NULL
 ,Tipo nvarchar (50)  NULL
 ,Qualifica nvarchar (50)  NULL
 ,IdFunzione int NULL
 ,Salario int NULL
 ,DataContratto smalldatetime NULL
 ,DurataContratto nvarchar (50)  NULL
 ,DataFunzione smalldatetime NULL
 ,IdTipoContributo int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,idContatto int NULL
 ,Datastart smalldatetime NULL
 ,DataFine smalldatetime NULL
 ,Anno int NULL
 )
GO
CREATE TABLE  ProgettiProposte_RisultatiAttesi(
 IdAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,IdProposta int NULL
 ,IdPropostaAutoNumber int NULL
 ,DescrizioneAttività nvarchar (255)  NULL
 ,StartDate smalldatetime NULL
 ,EndDate smalldatetime NULL
 ,Durata float   NULL
 ,IdConto int NULL
 ,UMisura nvarchar (25)  NULL
 ,IdRecursivo int NULL
 ,Dodicesimi real NULL
 ,IdPagamento int NULL
 ,IdValuta int NULL
 ,Tasso float   NULL
 ,QuantitaBudget numeric (19,2)  NULL
 ,PrezzoBudget Decimal (18,2) NULL 
 ,APrecedente int NULL
 ,ASuccessiva int NULL
 ,VincPrecedente bit NULL
 ,VincSuccessiva bit NULL
 ,DataReport smalldatetime NULL
 ,QuantitaALavoro int NULL
 ,PrezzoALavoro Decimal (18,2) NULL 
 ,Notes nvarchar (255)  NULL
 ,IdRisorsa int NULL
 ,ComodoAutoNumberSede int NULL
 ,idsedelocale int NULL
 ,Indicatori nvarchar (255)  NULL
 ,FontiVerifica nvarchar (255)  NULL
 ,CondizioniEsterne nvarchar (255)  NULL
 )
GO
CREATE TABLE  Progettiproposte_teamprogetti(
 idAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,idProposta int NULL
 ,Quota int NULL
 ,NomeConsorziato nvarchar (50)  NULL
 ,IdRuolo int NULL
 ,IdCapofila nvarchar (50)  NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  ProgettiReports(
 IDAutonumber int NOT NULL  IDENTITY(1,1) 
 ,ID int NOT NULL 
 ,StartDate smalldatetime NULL
 ,EndDate smalldatetime NULL
 ,ReportDate smalldatetime NULL
 ,CashDate smalldatetime NULL
 ,IdValuta int NULL
 ,Spent DECIMAL (18,2)  NULL
 ,SpentEuro DECIMAL (18,2)  NULL
 ,FundsRequest DECIMAL (18,2)  NULL
 ,CashRequest DECIMAL (18,2)  NULL
 )
GO
CREATE TABLE  ProgettiResponsabili(
 idAutoNumber int NOT NULL 
 ,ID int NULL
 ,IDGeoProvenienza int NOT NULL  DEFAULT (0)
 ,IDRespGruppo int NOT NULL  DEFAULT (0)
 ,IdRespProgetto int NOT NULL  DEFAULT (0)
 ,Anno int NOT NULL  DEFAULT (0)
 )
GO
CREATE TABLE  ProgettiSedi(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,idProgetto int NOT NULL 
 ,idSede int NOT NULL 
 )
GO
CREATE TABLE  progettiServizi(
 Id int NOT NULL  IDENTITY(1,1) 
 ,Idprogetto int NULL
 ,IdNatura int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  progettitermine(
 ID int NULL
 ,IdAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,Giorni int NULL
 ,Audit bit NULL
 ,dataAudit datetime NULL
 ,UltimoReport Decimal (18,2) NULL 
 ,dataRendiconto datetime NULL
 ,IDstato int NOT NULL  DEFAULT ('1')
 ,TassoBudget Decimal (18,4) NULL 
 ,Rendiconto Decimal (18,2) NULL 
 ,IdProgettoPrincipale int NOT NULL  DEFAULT (0)
 )
GO
CREATE TABLE  ProgettiTermineHq(
 IdAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,IdProgetto int NULL
 ,GiorniValutazione int NOT NULL  DEFAULT (0)
 ,GiorniMonitoraggio int NOT NULL  DEFAULT (0)
 ,DataAudit smalldatetime NULL
 ,GiorniFinalReport int NOT NULL  DEFAULT (90)
 )
GO
CREATE TABLE  ProgettiTitoli(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,id int NULL
 ,idfinanziatore int NULL
 ,Type nvarchar (10)  NULL
 ,Number nvarchar (30)  NULL
 ,Description nvarchar (50)  NULL
 ,NomePc nvarchar (200)  NULL
 )
GO
CREATE TABLE  ProgettiTransfers(
 IDAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdProgetto int NOT NULL  DEFAULT (0)
 ,Anno int NULL
 , IdConto  int  null
 ,IdValuta int NOT NULL  DEFAULT (1001)
 ,IdSedeInvio int NOT NULL  DEFAULT (1)
 ,IdSedeDestino int NOT NULL  DEFAULT (1)
 ,dataInizio smalldatetime NULL
 ,Descrizione nvarchar (200)  NULL
 ,Importo DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ImportoEuro DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Tasso decimal (18,6)  NOT NULL  DEFAULT (0)
 ,Precedente DECIMAL (18,2)  NULL
 ,Mese1 DECIMAL (18,2)  NULL
 ,Mese2 DECIMAL (18,2)  NULL
 ,Mese3 DECIMAL (18,2)  NULL
 ,Mese4 DECIMAL (18,2)  NULL
 ,Mese5 DECIMAL (18,2)  NULL
 ,Mese6 DECIMAL (18,2)  NULL
 ,Mese7 DECIMAL (18,2)  NULL
 ,Mese8 DECIMAL (18,2)  NULL
 ,Mese9 DECIMAL (18,2)  NULL
 ,Mese10 DECIMAL (18,2)  NULL
 ,Mese11 DECIMAL (18,2)  NULL
 ,Mese12 DECIMAL (18,2)  NULL
 ,Successivo DECIMAL (18,2)  NULL
 , Spese1  Decimal (18,2)  null
 , Spese2  Decimal (18,2)  null
 , Spese3  Decimal (18,2)  null
 , Spese4  Decimal (18,2)  null
 , Spese5  Decimal (18,2)  null
 , Spese6  Decimal (18,2)  null
 , Spese7  Decimal (18,2)  null
 , Spese8  Decimal (18,2)  null
 , Spese9  Decimal (18,2)  null
 , Spese10  Decimal (18,2)  null
 , Spese11  Decimal (18,2)  null
 , Spese12  Decimal (18,2)  null
 , SpeseP  Decimal (18,2)  null
 , SpeseD  Decimal (18,2)  null
 )
GO
CREATE TABLE  ProjectFlussi(
 ID int NOT NULL  IDENTITY(1,1) 
 ,IdProgetto int NOT NULL  DEFAULT (0)
 ,IdSede int NOT NULL  DEFAULT (0)
 ,IdValutaOrigine int NOT NULL  DEFAULT (0)
 ,IdValuta int NOT NULL  DEFAULT (0)
 ,IdTipocontributo int NOT NULL  DEFAULT (0)
 ,IdConto int NOT NULL  DEFAULT (0)
 ,idTipoMov int NOT NULL  DEFAULT (0)
 ,Data smalldatetime NULL
 ,category nvarchar (20)  NULL
 ,ContoReport nvarchar (40)  NULL
 ,NomeConto nvarchar (100)  NULL
 ,TipoContributo nvarchar (35)  NULL
 ,Città nvarchar (50)  NULL
 ,ValBudgetEntrate DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValBudgetUscite DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValEntrate DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValUscite DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,BudgetEntrate DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,BudgetUscite DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,BudgetEntrateValorizzati DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,BudgetUsciteValorizzati DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Entrate DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Uscite DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,EntrateValorizzati DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,UsciteValorizzati DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 )
GO
CREATE TABLE  ProjectManagement(
 ID int NOT NULL  IDENTITY(1,1) 
 ,IdProgetto int NOT NULL  DEFAULT (0)
 ,IdSede int NOT NULL  DEFAULT ((1))
 ,IdValutaOrigine int NOT NULL  DEFAULT ((1001))
 ,IdValuta int NOT NULL  DEFAULT ((1001))
 ,IdTipocontributo int NOT NULL  DEFAULT ((1))
 ,IdConto int NOT NULL  DEFAULT (0)
 ,idContatto int NULL
 ,idTipoMov int NOT NULL  DEFAULT (0)
 ,category nvarchar (20)  NULL
 ,ContoReport nvarchar (40)  NULL
 ,NomeConto nvarchar (100)  NULL
 ,TipoContributo nvarchar (35)  NULL
 ,Città nvarchar (50)  NULL
 ,IdDonor int NOT NULL  DEFAULT (0)
 ,ValBudgetPrecedente DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValSpesoPrecedente DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValBudgetDonorPrecedente DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValBudgetOngPrecedente DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValBudgetOngValPrecedente DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValBudgetPartnersPrecedente DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValBudgetAltriPrecedente DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValBudget1 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValSpeso1 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValBudget2 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValSpeso2 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValBudget3 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValSpeso3 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValBudget4 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValSpeso4 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValBudget5 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValSpeso5 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValBudget6 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValSpeso6 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValBudget7 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValSpeso7 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValBudget8 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValSpeso8 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValBudget9 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValSpeso9 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValBudget10 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValSpeso10 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValBudget11 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValSpeso11 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValBudget12 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValSpeso12 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValBudgetAnno DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValBudgetAnnoDonor DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValBudgetAnnoOng DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValBudgetAnnoOngVal DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValBudgetAnnoPartners DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValBudgetAnnoAltri DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValSpesoAnno DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValSpesoResiduo DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValBudgetFuturo DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValSpesoFuturo DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValBudgetFuturoDonor DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValBudgetFuturoONG DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValBudgetFuturoONGVal DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValBudgetFuturoPartners DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,ValBudgetFuturoAltri DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,BudgetPrecedente DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,SpesoPrecedente DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,BudgetDonorPrecedente DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,BudgetOngPrecedente DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,BudgetOngValPrecedente DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,BudgetPartnersPrecedente DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,BudgetAltriPrecedente DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Budget1 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Speso1 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Budget2 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Speso2 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Budget3 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Speso3 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Budget4 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Speso4 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Budget5 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Speso5 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Budget6 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Speso6 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Budget7 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Speso7 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Budget8 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Speso8 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Budget9 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Speso9 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Budget10 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Speso10 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Budget11 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Speso11 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Budget12 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,Speso12 DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,BudgetAnno DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,BudgetAnnoDonor DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,BudgetAnnoOng DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,BudgetAnnoOngVal DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,BudgetAnnoPartners DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,BudgetAnnoAltri DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,SpesoAnno DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,SpesoResiduo DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,BudgetFuturo DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,SpesoFuturo DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,BudgetFuturoDonor DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,BudgetFuturoONG DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,BudgetFuturoONGVal DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,BudgetFuturoPartners DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,BudgetFuturoAltri DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,FondiDaRicevere DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,SaldoFin DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 )
GO
CREATE TABLE  ProjectTipiFlussi(
 ID int NOT NULL 
 ,IdMacro int NULL
 ,idGruppi nvarchar (25)  NULL
 ,Sigla nvarchar (3)  NULL
 ,Description nvarchar (100)  NULL
 )
GO
CREATE TABLE  ProventiForfait(
 IdAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdProgetto int NULL
 ,idData smalldatetime NULL
 ,IdConto int NULL
 ,percentuale int NULL
 ,Descrizione nvarchar (50)  NULL
 ,Importo Decimal (18,2) NULL 
 ,ComodoAutoNumberSede int NULL
 ,idsedelocale int NULL
 )
GO
CREATE TABLE  ProventiPartners(
 IdAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdProgetto int NULL
 ,idData smalldatetime NULL
 ,IdConto int NULL
 ,Descrizione nvarchar (50)  NULL
 ,Importo Decimal (18,2) NULL 
 ,IdTipoContributo int NULL
 ,ComodoAutoNumberSede int NULL
 ,idsedelocale int NULL
 ,idSede int NULL
 ,idValuta int NULL
 ,Tasso decimal (18,6)  NOT NULL  DEFAULT ((1))
 ,Anno int NULL
 ,Precedente DECIMAL (18,2)  NULL
 ,Mese1 DECIMAL (18,2)  NULL
 ,Mese2 DECIMAL (18,2)  NULL
 ,Mese3 DECIMAL (18,2)  NULL
 ,Mese4 DECIMAL (18,2)  NULL
 ,Mese5 DECIMAL (18,2)  NULL
 ,Mese6 DECIMAL (18,2)  NULL
 ,Mese7 DECIMAL (18,2)  NULL
 ,Mese8 DECIMAL (18,2)  NULL
 ,Mese9 DECIMAL (18,2)  NULL
 ,Mese10 DECIMAL (18,2)  NULL
 ,Mese11 DECIMAL (18,2)  NULL
 ,Mese12 DECIMAL (18,2)  NULL
 ,Successivo DECIMAL (18,2)  NULL
 , Spese1  Decimal (18,2)  null
 , Spese2  Decimal (18,2)  null
 , Spese3  Decimal (18,2)  null
 , Spese4  Decimal (18,2)  null
 , Spese5  Decimal (18,2)  null
 , Spese6  Decimal (18,2)  null
 , Spese7  Decimal (18,2)  null
 , Spese8  Decimal (18,2)  null
 , Spese9  Decimal (18,2)  null
 , Spese10  Decimal (18,2)  null
 , Spese11  Decimal (18,2)  null
 , Spese12  Decimal (18,2)  null
 , SpeseP  Decimal (18,2)  null
 , SpeseD  Decimal (18,2)  null
 )
GO
CREATE TABLE  ProventiRicavi(
 IdAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdProgetto int NULL
 ,idData smalldatetime NULL
 ,IdConto int NULL
 ,Descrizione nvarchar (50)  NULL
 ,Importo Decimal (18,2) NULL 
 ,IdTipoContributo int NULL
 ,ComodoAutoNumberSede int NULL
 ,idsedelocale int NULL
 ,IdRisorsa int NULL
 ,IdAutonumberOrigine int NULL
 ,tabellaorigine nvarchar (50)  NULL
 )
GO
CREATE TABLE  RibaDistinte(
 IdAutonumber int NOT NULL  IDENTITY(1,1) 
 ,NumeroDistinta int NULL
 ,dataDistinta smalldatetime NULL
 ,MioABI nvarChar(8)  NULL
 ,MioCAB nvarChar (6)  NULL
 ,MioCCORRENTE nvarchar (30)  NULL
 ,Miocin char (1)  NULL
 ,CodiceSia nvarchar (5)  NULL
 ,NumeroRiba int NULL
 ,IdFornitore int NULL
 ,NumeroFattura int NULL
 ,DataFattura smalldatetime NULL
 ,DataScadenza smalldatetime NULL
 ,ImportoRiba Decimal (18,2) NULL 
 ,ABI nvarChar(8)  NULL
 ,CAB nvarChar (6)  NULL
 ,CCORRENTE nvarchar (30)  NULL
 ,Cin char (1)  NULL
 ,Banca nvarchar (100)  NULL
 ,NFatture nvarchar (500)  NULL
 ,idBancaSbf int NULL
 ,NumeroTransazione int NULL
 )
GO
CREATE TABLE  RibaInsolute(
 IDautonumber int NOT NULL  IDENTITY(1,1) 
 ,IdScadenziario int NULL
 ,IdContatto int NULL
 ,NumeroFattura int NULL
 ,DataFattura smalldatetime NULL
 ,NRrate smallint NOT NULL  DEFAULT (1)
 ,RataNr smallint NOT NULL  DEFAULT (1)
 ,DataEmissione smalldatetime NULL
 ,DataPresentazione smalldatetime NULL
 ,DataScadenza smalldatetime NULL
 ,Spese Decimal (18,2) NOT NULL   DEFAULT (0)
 ,Interessi Decimal (18,2) NOT NULL   DEFAULT (0)
 ,ImportoPagamento Decimal (18,2) NOT NULL   DEFAULT (0)
 ,IDBanca int NULL
 ,ABI nvarChar(8) NULL
 ,CAB nvarChar (6)  NULL
 ,idTransazione int NOT NULL  DEFAULT (0)
 ,Pagato bit NOT NULL  DEFAULT (0)
 ,Presentata bit NOT NULL  DEFAULT (0)
 ,Note nvarchar (50)  NULL
 ,NumeroRiba int NOT NULL  DEFAULT (0)
 )
GO
CREATE TABLE  Risorse(
 IDFornitore int NOT NULL  IDENTITY(1,1) 
 ,NomeFornitore nvarchar (30)  NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  ruoloong(
 IdRuolo int NOT NULL  IDENTITY(1,1) 
 ,Ruolo nvarchar (50)  NULL
 ,ComodoAutoNumber int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  Scadenze(
 ID int NOT NULL  IDENTITY(1,1) 
 ,Settimana smallint NULL
 ,Anno smallint NULL
 ,DispIniziale Decimal (18,2) NULL 
 ,PortafoglioSbf Decimal (18,2) NULL 
 ,PortafoglioCrediti Decimal (18,2) NULL 
 ,ClientiIncassi Decimal (18,2) NULL 
 ,FornitoriPagamenti Decimal (18,2) NULL 
 ,FornitoriAcquistiPagamenti Decimal (18,2) NULL 
 ,F24Pagamenti Decimal (18,2) NULL 
 ,MutuiRate Decimal (18,2) NULL 
 ,AltriPagamenti Decimal (18,2) NULL 
 ,BudgetPagamenti Decimal (18,2) NULL 
 ,DispFinale Decimal (18,2) NULL 
 )
GO
CREATE TABLE  ScadenzeIncassi(
 ID int NOT NULL  IDENTITY(1,1) 
 ,IdData smalldatetime NULL
 ,DataPagamento smalldatetime NULL
 ,ImportoPagamento Decimal (18,2) NULL 
 ,Note Nvarchar(Max) NULL
 ,IDBanca int NULL
 ,IdTipo smallint NULL
 ,Pagato bit NULL
 )
GO
CREATE TABLE  ScadenzeMensili(
 ID int NOT NULL  IDENTITY(1,1) 
 ,Mese smallint NULL
 ,Anno smallint NULL
 ,DispIniziale Decimal (18,2) NULL 
 ,PortafoglioSbf Decimal (18,2) NULL 
 ,PortafoglioCrediti Decimal (18,2) NULL 
 ,ClientiIncassi Decimal (18,2) NULL 
 ,FornitoriPagamenti Decimal (18,2) NULL 
 ,FornitoriAcquistiPagamenti Decimal (18,2) NULL 
 ,F24Pagamenti Decimal (18,2) NULL 
 ,MutuiRate Decimal (18,2) NULL 
 ,AltriPagamenti Decimal (18,2) NULL 
 ,BudgetPagamenti Decimal (18,2) NULL 
 ,DispFinale Decimal (18,2) NULL 
 )
GO
CREATE TABLE  ScadenzePagamenti(
 ID int NOT NULL  IDENTITY(1,1) 
 ,Settimana smallint NULL
 ,Anno smallint NULL
 ,DispIniziale Decimal (18,2) NULL 
 ,PortafoglioSbf Decimal (18,2) NULL 
 ,PortafoglioCrediti Decimal (18,2) NULL 
 ,ClientiIncassi Decimal (18,2) NULL 
 ,FornitoriPagamenti Decimal (18,2) NULL 
 ,FornitoriAcquistiPagamenti Decimal (18,2) NULL 
 ,F24Pagamenti Decimal (18,2) NULL 
 ,MutuiRate Decimal (18,2) NULL 
 ,AltriPagamenti Decimal (18,2) NULL 
 ,BudgetPagamenti Decimal (18,2) NULL 
 ,DispFinale Decimal (18,2) NULL 
 )
GO
CREATE TABLE  ScadenziarioChiuso(
 IDAutonumber int NOT NULL  IDENTITY(1,1) 
 ,NumeroTransazione int NULL
 ,IdSede int NULL
 ,IdContatto int NULL
 )
GO
CREATE TABLE [ProgettiPrevalenza] (
  [id] int NOT NULL identity(1,1)
 , [idSede] int  NULL 
 , [PrevaleLoco] Bit Not NULL DEfault '0' 
 )
GO
CREATE TABLE  sede(
 IdSede int NULL
 ,Città nvarchar (50)  NULL
 ,Indirizzo nvarchar (60)  NULL
 ,StatoOProvincia nvarchar (20)  NULL
 ,CAP nvarchar (20)  NULL
 ,IdStato int NULL
 ,TelefonoUfficio nvarchar (30)  NULL
 ,NumeroFax nvarchar (30)  NULL
 ,IndirizzoPostaElettronica nvarchar (50)  NULL
 ,Note Nvarchar(Max) NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,idDataInvio datetime NULL
 ,Id_Source INT NULL
 )
GO
CREATE TABLE  sedecentrale(
 IdSede int NULL
 ,Città nvarchar (50)  NULL
 ,Indirizzo nvarchar (60)  NULL
 ,StatoOProvincia nvarchar (20)  NULL
 ,CAP nvarchar (20)  NULL
 ,IdStato int NULL
 ,TelefonoUfficio nvarchar (30)  NULL
 ,NumeroFax nvarchar (30)  NULL
 ,IndirizzoPostaElettronica nvarchar (50)  NULL
 ,Note Nvarchar(Max) NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  settore(
 Settore nvarchar (50)  NULL
 ,ComodoAutoNumber int NULL
 ,idAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  settori(
 idSettore int NOT NULL  IDENTITY(1,1) 
 ,Tipo nvarchar (75)  NULL
 ,ComodoAutoNumber int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  sottosettori(
 IdSottoTipo int NOT NULL  IDENTITY(1,1) 
 ,IdSettore int NULL
 ,SottoTipo nvarchar (70)  NULL
 ,ComodoAutoNumber int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  StagionalitàAnalisiX(
 IDmese int NULL
 ,ScartoMedia float   NULL
 ,ScartoQMediaMese float   NULL
 )
GO
CREATE TABLE  StagionalitàMesi(
 ID int NOT NULL  IDENTITY(1,1) 
 ,ScartoMedia float   NULL
 ,ScartoQMediaMese float   NULL
 )
GO
CREATE TABLE  StampaIva(
 ID int NOT NULL  IDENTITY(1,1) 
 ,Pagina int NULL
 ,Riga int NULL
 ,Nome nvarchar (255)  NULL
 ,PIva nvarchar (255)  NULL
 ,Progressivo int NULL
 ,DataReg smalldatetime NULL
 ,NumeroFattura nvarchar (15)  NULL
 ,Descrizione nvarchar (60)  NULL
 ,Aliquota nvarchar (18)  NULL
 ,ImponibileEuro nvarchar (18)  NULL
 ,IvaDeducibile nvarchar (18)  NULL
 ,IvaNonDeducibile nvarchar (18)  NULL
 ,QuotaDeduzione nvarchar (18)  NULL
 )
GO
CREATE TABLE  StampaLgg(
 ID int NOT NULL  IDENTITY(1,1) 
 ,Pagina int NULL
 ,Riga int NULL
 ,Progressivo int NULL
 ,DataReg smalldatetime NULL
 ,Descrizione nvarchar (50)  NULL
 ,Dare numeric (19, 4)  NULL
 ,Avere numeric (19, 4)  NULL
 )
GO
CREATE TABLE  stati(
 IdStato int NOT NULL  IDENTITY(1,1) 
 ,DescStato nvarchar (56)  NULL
 ,IdNazionaleStato nvarchar (4)  NULL
 ,DataIstituzioneStato smalldatetime NULL
 ,DataSoppressioneStato smalldatetime NULL
 ,ComodoAutoNumber int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,IsoValuta char (10)  NULL
 ,Area nvarchar (50)  NULL
 ,SEPA Bit NOT NULL Default 0
 ,USEIban Bit NOT NULL Default 0
 ,ISOIban Char(2) NULL
 ,L_Iban Int Not NULL default 0
 ,Code char(2) NULL 
 )
GO
CREATE TABLE  StoriaMailing(
 IdAutonumber int NOT NULL  IDENTITY(1,1) 
 ,IdDonazione int NOT NULL  DEFAULT (0)
 ,IdDonazioneRicevuta int NOT NULL  DEFAULT (0)
 ,IdDonatore int NOT NULL  DEFAULT (0)
 ,IdCorrispondente int NOT NULL  DEFAULT (0)
 ,IdCampagna int NOT NULL  DEFAULT (0)
 ,IdTipoInteresse int NOT NULL  DEFAULT (0)
 ,IdBeneficiario int NOT NULL  DEFAULT (0)
 ,IndirizzoMail nvarchar (150)  NULL
 ,IdMessaggio int NOT NULL  DEFAULT (0)
 ,Attachement nvarchar (1000)  NULL
 ,DataInizio smalldatetime NULL
 ,Data nvarchar (50)  NULL
 ,Oggetto nvarchar (50)  NULL
 ,Testo nvarchar (4000)  NULL
 ,Firma nvarchar (50)  NULL
 )
GO
CREATE TABLE  StoriaSynchro(
 ID int NOT NULL  IDENTITY(1,1) 
 ,Descrizione nvarchar (255)  NULL
 ,Data smalldatetime NULL
 ,DataFine smalldatetime NULL
 ,IdOrigine int NULL
 ,IdSede int NULL
 )
GO
CREATE TABLE  SubItemUn(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,SubItem int NOT NULL 
 ,idGruppo int NOT NULL  DEFAULT (0)
 ,Descrizione nvarchar (255)  NULL
 )
GO
CREATE TABLE  tabellacontiutili(
 ID int NOT NULL 
 ,Description nvarchar (50)  NULL
 ,IDConto int NULL
 ,IdProgetto int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,IDConto1 int NULL
 )
GO
CREATE TABLE  TabellaContiUtiliContributi(
 id int NOT NULL 
 ,IDConto int NULL
 ,IdProgetto int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,Description nvarchar (50)  NULL
 ,IDConto1 int NULL
 )
GO
CREATE TABLE  TabellaContiUtiliFatture(
 ID int NOT NULL 
 ,Description nvarchar (50)  NULL
 ,IDConto int NULL
 ,IdProgetto int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,idconto1 int NULL
 )
GO
CREATE TABLE  TabellaContiUtiliFlag(
 Id int NOT NULL  IDENTITY(1,1) 
 ,IdConto int NOT NULL 
 )
GO
CREATE TABLE  TabellaContiUtiliTransfersHq(
 id int NOT NULL 
 ,IDConto int NULL
 ,IdProgetto int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,Description nvarchar (50)  NULL
 ,IDConto1 int NULL
 )
GO
CREATE TABLE  TabellaMae(
 idautonumber int NOT NULL  IDENTITY(1,1) 
 ,IDprogetto int NULL
 ,DataInizio smalldatetime NULL
 ,datafine smalldatetime NULL
 ,idconto int NULL
 ,BudgetItem nvarchar (255)  NULL
 ,category nvarchar (255)  NULL
 ,idtipoconto int NULL
 ,ContoReport nvarchar (255)  NULL
 ,NomeConto nvarchar (255)  NULL
 ,PContribution bit NOT NULL  DEFAULT ('0')
 ,O_Contribution bit NOT NULL  DEFAULT ('0')
 ,QuotaOng numeric (5,2)  NOT NULL  DEFAULT ('0')
 ,QuotaTerzi numeric (5,2)  NOT NULL  DEFAULT ('0')
 ,QuotaAltri numeric (5,2)  NOT NULL  DEFAULT ('0')
 ,FirstBudgetApproved numeric (19,2)  NULL
 ,revision numeric (19,2)  NULL
 ,BudgetApproved numeric (19,2)  NULL
 ,Budget1 numeric (19,2)  NULL
 ,Budget2 numeric (19,2)  NULL
 ,Budget3 numeric (19,2)  NULL
 ,Budget4 numeric (19,2)  NULL
 ,Budget5 numeric (19,2)  NULL
 ,Budget6 numeric (19,2)  NULL
 ,Budget7 numeric (19,2)  NULL
 ,Budget8 numeric (19,2)  NULL
 ,Budget9 numeric (19,2)  NULL
 ,Budget10 numeric (19,2)  NULL
 ,Budget11 numeric (19,2)  NULL
 ,Budget12 numeric (19,2)  NULL
 ,BudgetRealizzato1 numeric (19,2)  NULL
 ,BudgetRealizzato2 numeric (19,2)  NULL
 ,BudgetRealizzato3 numeric (19,2)  NULL
 ,BudgetRealizzato4 numeric (19,2)  NULL
 ,BudgetRealizzato5 numeric (19,2)  NULL
 ,BudgetRealizzato6 numeric (19,2)  NULL
 ,BudgetRealizzato7 numeric (19,2)  NULL
 ,BudgetRealizzato8 numeric (19,2)  NULL
 ,BudgetRealizzato9 numeric (19,2)  NULL
 ,BudgetRealizzato10 numeric (19,2)  NULL
 ,BudgetRealizzato11 numeric (19,2)  NULL
 ,BudgetRealizzato12 numeric (19,2)  NULL
 ,BudgetImpegnato1 numeric (19,2)  NULL
 ,BudgetImpegnato2 numeric (19,2)  NULL
 ,BudgetImpegnato3 numeric (19,2)  NULL
 ,BudgetImpegnato4 numeric (19,2)  NULL
 ,BudgetImpegnato5 numeric (19,2)  NULL
 ,BudgetImpegnato6 numeric (19,2)  NULL
 ,BudgetImpegnato7 numeric (19,2)  NULL
 ,BudgetImpegnato8 numeric (19,2)  NULL
 ,BudgetImpegnato9 numeric (19,2)  NULL
 ,BudgetImpegnato10 numeric (19,2)  NULL
 ,BudgetImpegnato11 numeric (19,2)  NULL
 ,BudgetImpegnato12 numeric (19,2)  NULL
 ,dataPerido1 smalldatetime NULL
 ,dataPerido2 smalldatetime NULL
 ,dataPerido3 smalldatetime NULL
 ,dataPerido4 smalldatetime NULL
 ,dataPerido5 smalldatetime NULL
 ,dataPerido6 smalldatetime NULL
 ,dataPerido7 smalldatetime NULL
 ,dataPerido8 smalldatetime NULL
 ,dataPerido9 smalldatetime NULL
 ,dataPerido10 smalldatetime NULL
 ,dataPerido11 smalldatetime NULL
 ,dataPerido12 smalldatetime NULL
 ,BudgetRealizzato numeric (19,2)  NULL
 )
GO
CREATE TABLE  TabellaRiba(
 Id int NULL
 ,Descrizione nvarchar (50)  NULL
 ,Valore Decimal (18,2) NULL 
 )
GO
CREATE  TABLE [TabellaUilityConti](
[id] [int] NULL,
[Lunghezza] [int] NULL,
[Descrizione] [varchar](50) NULL
) ON [PRIMARY]
GO
CREATE TABLE  TabellaUn(
 idautonumber int NOT NULL  IDENTITY(1,1) 
 ,IDprogetto int NULL
 ,DataInizio smalldatetime NULL
 ,datafine smalldatetime NULL
 ,idconto int NULL
 ,idValuta int NULL
 ,BudgetItem nvarchar (255)  NULL
 ,category nvarchar (255)  NULL
 ,idtipoconto int NULL
 ,ContoReport nvarchar (255)  NULL
 ,NomeConto nvarchar (255)  NULL
 ,PContribution bit NOT NULL  DEFAULT ('0')
 ,O_Contribution bit NOT NULL  DEFAULT ('0')
 ,QuotaOng numeric (5,2)  NOT NULL  DEFAULT ('0')
 ,QuotaTerzi numeric (5,2)  NOT NULL  DEFAULT ('0')
 ,QuotaAltri numeric (5,2)  NOT NULL  DEFAULT ('0')
 ,FirstBudgetApproved numeric (19,2)  NULL
 ,revision numeric (19,2)  NULL
 ,BudgetApproved numeric (19,2)  NULL
 ,Budget1 numeric (19,2)  NULL
 ,Budget2 numeric (19,2)  NULL
 ,Budget3 numeric (19,2)  NULL
 ,Budget4 numeric (19,2)  NULL
 ,Budget5 numeric (19,2)  NULL
 ,Budget6 numeric (19,2)  NULL
 ,Budget7 numeric (19,2)  NULL
 ,Budget8 numeric (19,2)  NULL
 ,Budget9 numeric (19,2)  NULL
 ,Budget10 numeric (19,2)  NULL
 ,Budget11 numeric (19,2)  NULL
 ,Budget12 numeric (19,2)  NULL
 ,BudgetRealizzato1 numeric (19,2)  NULL
 ,BudgetRealizzato2 numeric (19,2)  NULL
 ,BudgetRealizzato3 numeric (19,2)  NULL
 ,BudgetRealizzato4 numeric (19,2)  NULL
 ,BudgetRealizzato5 numeric (19,2)  NULL
 ,BudgetRealizzato6 numeric (19,2)  NULL
 ,BudgetRealizzato7 numeric (19,2)  NULL
 ,BudgetRealizzato8 numeric (19,2)  NULL
 ,BudgetRealizzato9 numeric (19,2)  NULL
 ,BudgetRealizzato10 numeric (19,2)  NULL
 ,BudgetRealizzato11 numeric (19,2)  NULL
 ,BudgetRealizzato12 numeric (19,2)  NULL
 ,BudgetImpegnato1 numeric (19,2)  NULL
 ,BudgetImpegnato2 numeric (19,2)  NULL
 ,BudgetImpegnato3 numeric (19,2)  NULL
 ,BudgetImpegnato4 numeric (19,2)  NULL
 ,BudgetImpegnato5 numeric (19,2)  NULL
 ,BudgetImpegnato6 numeric (19,2)  NULL
 ,BudgetImpegnato7 numeric (19,2)  NULL
 ,BudgetImpegnato8 numeric (19,2)  NULL
 ,BudgetImpegnato9 numeric (19,2)  NULL
 ,BudgetImpegnato10 numeric (19,2)  NULL
 ,BudgetImpegnato11 numeric (19,2)  NULL
 ,BudgetImpegnato12 numeric (19,2)  NULL
 ,IdContatto int NOT NULL  DEFAULT (0)
 ,CostoFornitori DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,FornitoriPrecedente DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,FornitoriIncrementi DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,FornitoriDecrementi DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,FornitoriSaldo DECIMAL (18,2)  NOT NULL  DEFAULT (0)
 ,dataPerido1 smalldatetime NULL
 ,dataPerido2 smalldatetime NULL
 ,dataPerido3 smalldatetime NULL
 ,dataPerido4 smalldatetime NULL
 ,dataPerido5 smalldatetime NULL
 ,dataPerido6 smalldatetime NULL
 ,dataPerido7 smalldatetime NULL
 ,dataPerido8 smalldatetime NULL
 ,dataPerido9 smalldatetime NULL
 ,dataPerido10 smalldatetime NULL
 ,dataPerido11 smalldatetime NULL
 ,dataPerido12 smalldatetime NULL
 ,BudgetRealizzato numeric (19,2)  NULL
 )
GO
CREATE TABLE  tabellecontatori(
 Id int NOT NULL  IDENTITY(1,1) 
 ,Nomi nvarchar (255)  NULL
 ,NomeAutonumber nvarchar (50)  NULL
 ,NumeroContatore int NULL
 ,Pkey nvarchar (50)  NULL
 ,NomeSedeLocale nvarchar (50)  NULL
 )
GO
CREATE TABLE  teamprogetti(
 IdTeam int NOT NULL  IDENTITY(1,1) 
 ,Idprogetto int NULL
 ,Quota int NULL
 ,NomeConsorziato nvarchar (50)  NULL
 ,IdRuolo int NULL
 ,IdCapofila nvarchar (50)  NULL
 ,Firmatario nvarchar (50)  NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,idContatto int NULL
 )
GO
CREATE TABLE  tipi_di_conto(
 IDTipoConto int NULL
 ,TipoConto nvarchar (100)  NULL
 ,BudgetItem nvarchar (50)  NULL
 ,IdFinanziatore int NULL
 ,Category nvarchar (30)  NULL
 ,Number nvarchar (20)  NULL
 ,IdMastro int NULL
 ,idautonumber int NOT NULL  IDENTITY(1,1) 
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  tipilistino(
 idautonumber int NOT NULL  IDENTITY(1,1) 
 ,idTipo int NULL
 ,descrizione Decimal (18,2) NULL 
 )
GO
CREATE TABLE  tipo_infoamministrative(
 IdTipoInfoAmm int NOT NULL  IDENTITY(1,1) 
 ,Descrizione nvarchar (75)  NULL
 ,ComodoAutoNumber int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  tipoanagrafica(
 IdTipoAnagrafica int NOT NULL 
 ,TipoAnagrafe nvarchar (50)  NULL
 ,IDConto int NULL
 ,ComodoAutoNumber int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,idconto1 int NULL
 )
GO
CREATE TABLE  TipoAnagraficaCPartite(
 id int NOT NULL 
 ,IdIrpef int NULL
 ,IdIrpefReg int NULL
 ,IdIrpefCom int NULL
 ,IdInpsP int NULL
 ,IdInailP int NULL
 ,IdCInpsE int NULL
 ,IdCInailE int NULL
 ,IdGInpsE int NULL
 ,IdGInailE int NULL
 ,IdCIrapE int NULL
 ,IdGIrapE int NULL
 ,IdIrapP int NULL
 ,IdCAltriFondiE int NULL
 ,IdGAltriFondiE int NULL
 ,IdAltriFondiP int NULL
 )
GO
CREATE TABLE  tipocontatto(
 IDTipoContatto int NOT NULL 
 ,TipoContatto nvarchar (25)  NULL
 ,ComodoAutoNumber int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  tipocontributo(
 IdTipoContributo int NULL
 ,TipoContributo nvarchar (35)  NULL
 ,ComodoAutoNumber int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  Transfershq(
 ID int NULL
 ,IdDate datetime NULL
 ,GrossTransferred float   NULL
 ,TransferCharges float   NULL
 ,NetTransferred float   NULL
 ,GrossBirr float   NULL
 ,BankCharges float   NULL
 ,Received float   NULL
 ,ExchangeRate float   NULL
 ,NumeroTransazione int NULL
 ,IdProgetto int NULL
 ,IDContoBanca int NULL
 ,IDContoSpese int NULL
 ,Valuta int NULL
 ,ExchangeRateAltraValuta float   NULL
 ,AmountInCurrency float   NULL
 ,TransferChargesAV float   NULL
 ,ValutaCaricata int NULL
 ,IdSede int NULL
 ,IdAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,IdSede1 int NULL
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 ,idgruppo1 int NULL
 ,idgruppo2 int NULL
 ,idgruppo3 int NULL
 ,IdSedeAmm int NULL
 ,IdProgettoAdmin int NOT NULL  DEFAULT (0)
 ,numerotransazionedc int NULL
 ,DCambio DECIMAL (18,2)  NULL
 ,IDContoDC int NULL
 ,IdDestinazione int NULL
 ,IdOrigine int NULL
 )
GO
CREATE TABLE  UnMastro(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,Mastro nvarchar (2)  NULL
 ,Descrizione nvarchar (255)  NULL
 )
GO
CREATE TABLE  UnSettore(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,Mastro nvarchar (2)  NULL
 ,Conto nvarchar (10)  NULL
 ,Settore nvarchar (15)  NULL
 ,Descrizione nvarchar (255)  NULL
 ,idGruppo int NOT NULL  DEFAULT (0)
 )
GO
CREATE TABLE  UnSubItem(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,SubItem int NULL
 ,idGruppo int NOT NULL  DEFAULT (0)
 ,Descrizione nvarchar (255)  NULL
 )
GO
CREATE TABLE  Utile(
 IDConto int NULL
 ,IdProgetto int NULL
 ,DataTransazione smalldatetime NULL
 ,IDC_Partita int NULL
 ,Importo Decimal (18,2) NULL 
 ,Euro Decimal (18,2) NULL 
 ,IdValuta int NULL
 ,IdProgettoRendiconto int NULL
 ,idsedecompetenza int NULL
 ,idautonumber int NOT NULL  IDENTITY(1,1) 
 )
GO
CREATE TABLE  ValoriStartUp(
 Data smalldatetime NULL
 ,IDmese int NULL
 ,ImportoMensile Decimal (18,2) NULL 
 ,ScartoMedia Decimal (18,2) NULL 
 ,ScartoQMediaMese Decimal (18,2) NULL 
 )
GO
CREATE TABLE  valoristorici(
 Data smalldatetime NULL
 ,IDmese int NULL
 ,ImportoMensile Decimal (18,2) NULL 
 ,ScartoMedia Decimal (18,2) NULL 
 ,ScartoQMediaMese Decimal (18,2) NULL 
 )
GO
CREATE TABLE  ValoriStoriciParametri(
 IDData int NULL
 ,ParM Decimal (18,2) NULL 
 ,ParQ Decimal (18,2) NULL 
 ,ParE Decimal (18,2) NULL 
 ,IT Decimal (18,2) NULL 
 ,IE Decimal (18,2) NULL 
 ,MA Decimal (18,2) NULL 
 ,IStagionalità float   NULL
 ,IDStagionalità float   NULL
 )
GO
CREATE TABLE  ValoriStoriciTemp(
 IDmese smallint NULL
 ,ImportoMensile Decimal (18,2) NULL 
 ,ScartoMedia Decimal (18,2) NULL 
 ,ScartoQMediaMese Decimal (18,2) NULL 
 )
GO
CREATE TABLE  ValutaMain(
 Id int NOT NULL  DEFAULT ((1))
 ,IdValutaMain int NOT NULL  DEFAULT ((1001))
 ,IE int NOT NULL  DEFAULT ((1))
 )
GO
CREATE TABLE  valute(
 Id int NULL
 ,Descrizione nvarchar (5)  NULL
 ,IdSede int NULL
 ,IdAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  valuteLoco(
 Id int NULL
 ,IdOld int NULL
 ,Descrizione nvarchar (5)  NULL
 ,IdSede int NULL
 ,IdAutoNumber int NOT NULL  IDENTITY(1,1) 
 ,ComodoAutoNumberSede int NULL
 ,idSedeLocale int NULL
 )
GO
CREATE TABLE  ZoneGeografiche(
 idAutonumber int NOT NULL  IDENTITY(1,1) 
 ,Descrizione nvarchar (25)  NULL
 )
GO
CREATE VIEW BilancioLoco as(
 SELECT IDMacroContiCoge As Id, IdCodice as IdGruppi  FROM  GruppiCogeRiclCee
 WHERE 
 (( IDMacroContiCoge= 2) AND (
 IdCodice = 'D.IV.I.2'
 OR IDCodice ='A.VII.2'
 OR IDCodice ='C.I.2'
 OR IDCodice ='D.XI.I.2'
 OR IDCodice ='D.IV.II.2'
 OR IDCodice ='D.V.I.2'
 OR IDCodice ='D.V.II.2'
 OR IDCodice ='D.VI.I.2'
 OR IDCodice ='D.VI.II.2'
 OR IDCodice ='D.XI.II.2'
 OR IDCodice ='D.XII.I.2'
 OR IDCodice ='D.XII.II.2'
 OR IDCodice ='D.XIII.I.2'
 OR IDCodice ='D.XIII.II.2'))
 OR
 (( IDMacroContiCoge= 3) AND (
 IdCodice = 'B.III.2.d.I.2'
 OR IDCodice ='B.III.2.d.II.2'
 OR IDCodice ='B.III.2'
 OR IDCodice ='C.I.2'
 OR IDCodice ='C.II.2'
 OR IDCodice ='C.III.2'
 OR IDCodice ='C.II.5.I.2'
 OR IDCodice ='C.II.5.II.2'
 OR IDCodice ='C.IV.1.2'
 OR IDCodice ='C.IV.2.2'
 OR IDCodice ='C.IV.3.2'))
  )
GO
CREATE VIEW BilancioHQ as(
 SELECT IDMacroContiCoge As Id, IdCodice as IdGruppi  FROM  GruppiCogeRiclCee
 WHERE 
 (( IDMacroContiCoge= 2) AND (
 IdCodice = 'D.IV.I.1'
 OR IDCodice ='A.VII.1'
 OR IDCodice ='C.I.1'
 OR IDCodice ='D.XI.I.1'
 OR IDCodice ='D.IV.II.1'
 OR IDCodice ='D.V.I.1'
 OR IDCodice ='D.V.II.1'
 OR IDCodice ='D.VI.I.1'
 OR IDCodice ='D.VI.II.1'
 OR IDCodice ='D.XI.II.1'
 OR IDCodice ='D.XII.I.1'
 OR IDCodice ='D.XII.II.1'
 OR IDCodice ='D.XIII.I.1'
 OR IDCodice ='D.XIII.II.1'))
 OR
 (( IDMacroContiCoge= 3) AND (
 IdCodice = 'B.III.2.d.I.1'
 OR IDCodice ='B.III.2.d.II.1'
 OR IDCodice ='B.III.1'
 OR IDCodice ='C.I.1'
 OR IDCodice ='C.II.1'
 OR IDCodice ='C.III.1'
 OR IDCodice ='C.II.5.I.1'
 OR IDCodice ='C.II.5.II.1'
 OR IDCodice ='C.IV.1.1'
 OR IDCodice ='C.IV.2.1'
 OR IDCodice ='C.IV.3.1'))
  )
GO
CREATE VIEW BilancioMix AS (
 SELECT IDMacroContiCoge As Id, IdCodice as IdGruppi  FROM  GruppiCogeRiclCee
 WHERE
 (( IDMacroContiCoge= 2) AND (
 IdCodice = 'D.IV.I.3'
 OR IDCodice ='C.I.3'
 OR IDCodice ='A.VII.3'
 OR IDCodice ='D.XI.II.3'
 OR IDCodice ='D.XI.I.3'
 OR IDCodice ='D.IV.II.3'
 OR IDCodice ='D.V.I.3'
 OR IDCodice ='D.V.II.3'
 OR IDCodice ='D.VI.I.3'
 OR IDCodice ='D.VI.II.3'
 OR IDCodice ='D.XII.I.3'
 OR IDCodice ='D.XII.II.3'
 OR IDCodice ='D.XIII.I.3'
 OR IDCodice like 'B.I%'
 OR IDCodice like 'E.I%'
 OR IDCodice ='D.XIII.II.3'))
 OR
 (( IDMacroContiCoge= 3) AND (
 IdCodice = 'B.III.3'
 OR IdCodice = 'B.III.2.d.I.3'
 OR IDCodice like 'E.I%'
 OR IDCodice ='B.III.2.d.II.3'
 OR IDCodice ='C.I.3'
 OR IDCodice ='C.II.3'
 OR IDCodice ='C.II.5.01.3'
 OR IDCodice ='C.III.3'
 OR IDCodice ='C.II.5.1.3'
 OR IDCodice ='C.II.5.2.3'
 OR IDCodice ='C.II.5.02.3'
 OR IDCodice ='C.II.5.I.3'
 OR IDCodice ='C.II.5.II.3'))
 OR NOT Exists (select idcodice from BilancioHq where (idmacroconticoge between 2 and 3) and idcodice = GruppiCogeRiclCee.idcodice  AND (IDMacroContiCoge  between 2 and 3) )
 OR NOT Exists (select idcodice from BilancioLoco where (idmacroconticoge between 2 and 3) and idcodice = GruppiCogeRiclCee.idcodice  AND (IDMacroContiCoge  between 2 and 3) )
  )
GO
create view [PN_HQ] as ( 
 Select
 IdTransazione AS IdTransazione
  , P.NumeroTransazione     AS NumeroTransazione 
  , P.DataTransazione     AS DataTransazione 
  , P.IDConto     AS IDConto 
  , P.IDContatto     AS IDContatto 
  , P.IdValuta     AS IdValuta 
  , P.ImportoDepositi     AS ImportoDepositi 
  , P.ImportoPrelievi     AS ImportoPrelievi 
  , P.Description     AS Description 
  , P.Ref_Nr     AS Ref_Nr 
  , P.EuroDepositi     AS EuroDepositi 
  , P.EuroPrelievi     AS EuroPrelievi 
  , P.IdProgetto     AS IdProgetto 
  , P.DataReport     AS DataReport 
  , P.Spunta     AS Spunta 
  , P.Correzione     AS Correzione 
  , P.Definito     AS Definito 
  , P.IdSede     AS IdSede 
  , P.IdProgettoAdmin     AS IdProgettoAdmin 
  , P.idprogettorendiconto     AS idprogettorendiconto 
  , P.idgruppo     AS idgruppo 
  , P.SezIva     AS SezIva 
  , P.TipoIva     AS TipoIva 
  , P.NumeroFattura     AS NumeroFattura 
  , P.NumeroFatturaAcquisto     AS NumeroFatturaAcquisto 
  , P.DataFattura     AS DataFattura 
  , P.TraIva     AS TraIva 
  , P.Aliquota     AS Aliquota 
  , P.QuotaDeduzione     AS QuotaDeduzione 
  , P.IdSedeCompetenza     AS IdSedeCompetenza 
  , P.IdSedeAmm     AS IdSedeAmm 
  , P.IdPrevidenza     AS IdPrevidenza 
  , P.IdImpegnoDettaglio     AS IdImpegnoDettaglio 
  , P.Seleziona     AS Seleziona 
  , P.Badge     AS Badge 
  , P.DareRendiconto     AS DareRendiconto 
  , P.AvereRendiconto     AS AvereRendiconto 
  , P.IsoValuta     AS IsoValuta 
  , P.DareBLoco     AS DareBLoco 
  , P.AvereBLoco     AS AvereBLoco 
  , P.TassoCambio     AS TassoCambio 
  , P.idPagamento     AS idPagamento 
  , P.TassoBil     AS TassoBil 
  , P.Loco     AS Loco 
  , P.NrPr     AS NrPr 
 FROM partitadoppia P
 WHERE Loco = 0
  )
GO
create view [PN_Loco] as ( 
 Select
 IdTransazione AS IdTransazione
  , P.NumeroTransazione     AS NumeroTransazione 
  , P.DataTransazione     AS DataTransazione 
  , P.IDConto     AS IDConto 
  , P.IDContatto     AS IDContatto 
  , P.IdValuta     AS IdValuta 
  , P.ImportoDepositi     AS ImportoDepositi 
  , P.ImportoPrelievi     AS ImportoPrelievi 
  , P.Description     AS Description 
  , P.Ref_Nr     AS Ref_Nr 
  , P.EuroDepositi     AS EuroDepositi 
  , P.EuroPrelievi     AS EuroPrelievi 
  , P.IdProgetto     AS IdProgetto 
  , P.DataReport     AS DataReport 
  , P.Spunta     AS Spunta 
  , P.Correzione     AS Correzione 
  , P.Definito     AS Definito 
  , P.IdSede     AS IdSede 
  , P.IdProgettoAdmin     AS IdProgettoAdmin 
  , P.idprogettorendiconto     AS idprogettorendiconto 
  , P.idgruppo     AS idgruppo 
  , P.SezIva     AS SezIva 
  , P.TipoIva     AS TipoIva 
  , P.NumeroFattura     AS NumeroFattura 
  , P.NumeroFatturaAcquisto     AS NumeroFatturaAcquisto 
  , P.DataFattura     AS DataFattura 
  , P.TraIva     AS TraIva 
  , P.Aliquota     AS Aliquota 
  , P.QuotaDeduzione     AS QuotaDeduzione 
  , P.IdSedeCompetenza     AS IdSedeCompetenza 
  , P.IdSedeAmm     AS IdSedeAmm 
  , P.IdPrevidenza     AS IdPrevidenza 
  , P.IdImpegnoDettaglio     AS IdImpegnoDettaglio 
  , P.Seleziona     AS Seleziona 
  , P.Badge     AS Badge 
  , P.DareRendiconto     AS DareRendiconto 
  , P.AvereRendiconto     AS AvereRendiconto 
  , P.IsoValuta     AS IsoValuta 
  , P.DareBLoco     AS DareBLoco 
  , P.AvereBLoco     AS AvereBLoco 
  , P.TassoCambio     AS TassoCambio 
  , P.idPagamento     AS idPagamento 
  , P.TassoBil     AS TassoBil 
  , P.Loco     AS Loco 
  , P.NrPr     AS NrPr 
 FROM partitadoppia P
 WHERE 
 ( NOT EXISTS 
        (SELECT BB1.NumeroTransazione
        FROM   PN_HQ AS BB1 
        WHERE (BB1.NumeroTransazione = P.NumeroTransazione) AND (BB1.IdSede = P.IdSede)) 
  )
  )
GO
CREATE  TABLE [BustePagaVellalorCodiciPersonale](
[ID] [int] IDENTITY(1,1) NOT NULL,
[Codicedipendente] [int] NULL,
[Cognomeenome] [nvarchar](255) NULL,
[IdContatto] [int] NOT NULL DEFAULT ((0))
) ON [PRIMARY]
GO
CREATE  TABLE [BustePagaVellalorCodiciPersonale2016](
[ID] [int] IDENTITY(1,1) NOT NULL,
[Codicedipendente] [nvarchar](15) NULL,
[Cognomeenome] [nvarchar](255) NULL,
[IdContatto] [int] NOT NULL DEFAULT ((0))
) ON [PRIMARY]
GO
CREATE  TABLE [BustePagaVellalorCodiciPersonaleLoco](
[ID] [int] IDENTITY(1,1) NOT NULL,
[Codicedipendente] [nvarchar](20) NULL,
[Cognomeenome] [nvarchar](255) NULL,
[IdContatto] [int] NULL,
[Seleziona] [bit] NOT NULL DEFAULT 0
) ON [PRIMARY]
GO
CREATE  TABLE [BustePagaVellalorCodiciProgetto](
[ID] [int] IDENTITY(1,1) NOT NULL,
[Codice] [nvarchar](20) NULL,
[TitoloBreve] [nvarchar](255) NULL,
[IdProgetto] [int] NOT NULL DEFAULT ((0))
) ON [PRIMARY]
GO
CREATE  TABLE [BustePagaVellalorCollegaCampiConti2016](
[id] [int] NOT NULL DEFAULT ((0)) ,
[Descrizione] [nvarchar](255) NULL
) ON [PRIMARY]
GO
CREATE  TABLE [BustePagaVellalorDebito](
[idBusta] [int] IDENTITY(1,1) NOT NULL,
[NumeroTransazione] [int] NULL,
[DataBusta] [smalldatetime] NULL,
[Debito] [decimal](18, 2) NOT NULL DEFAULT 0,
[Credito] [decimal](18, 2) NOT NULL  DEFAULT 0,
[IdContatto] [int] NULL,
[IdSede] [int] NULL,
[IdValuta] [int] NULL
) ON [PRIMARY]
GO
CREATE  TABLE [BustePagaVellalorPagamenti](
[id] [int] IDENTITY(1,1) NOT NULL,
[idBusta] [int] NOT NULL,
[DataPagamento] [smalldatetime] NULL,
[Debito] [decimal](18, 2) NOT NULL DEFAULT ((0)),
[Credito] [decimal](18, 2) NOT NULL DEFAULT ((0)),
[NumeroTransazione] [int] NULL,
[IdConto] [int] NULL,
[IdSede] [int] NULL,
[IdValuta] [int] NULL,
[Flag] [bit] NOT NULL DEFAULT ((0))
) ON [PRIMARY]
GO
CREATE  TABLE [BustePagaVellalorSedi](
[ID] [int] IDENTITY(1,1) NOT NULL,
[Codicesededilavoro] [int] NULL,
[Descrsededilavoro] [nvarchar](255) NULL,
[IdSede] [int] NULL
) ON [PRIMARY]
GO
CREATE  TABLE [BustePagaVellalorSedi2016](
[ID] [int] IDENTITY(1,1) NOT NULL,
[Codicesededilavoro] [int] NULL,
[Descrsededilavoro] [nvarchar](255) NULL,
[IdSede] [int] NULL
) ON [PRIMARY]
GO
CREATE  TABLE [BustePagaVellalorTabellaBase](
[idAutonumber] [int] IDENTITY(1,1) NOT NULL,
[CodiceClassificazioneEconomica] [int] NULL,
[DescrizioneCodiceClassificazione] [nvarchar](255) NULL,
[CampoNpw] [nvarchar](50) NULL,
[IdContoNpw] [int] NULL
) ON [PRIMARY]
GO
CREATE  TABLE [BustePagaVellalorTabellaBase2016](
[id] [int] IDENTITY(1,1) NOT NULL,
[CAUSALE] [nvarchar](255) NULL,
[DescrizioneCAUSALE] [nvarchar](255) NULL,
[CodConto] [int] NULL,
[DescrConto] [nvarchar](255) NULL,
[IdCampoNpw] [int] NOT NULL DEFAULT ((0)),
[NonLeggere] [bit] NOT NULL DEFAULT ((0))
) ON [PRIMARY]
GO
CREATE  TABLE [BustePagaVellalorTabellaOneriTipoAnagr2016](
[IdTipoContatto] [int] NULL,
[IdConto] [int] NULL,
[IdContoL66] [int] NOT NULL DEFAULT ((0)) ,
[IdContoFondoGaranzia] [int] NOT NULL DEFAULT ((0)) ,
[IdContoAnticipi] [int] NOT NULL DEFAULT ((0)) ,
[IdContoNoteSpese] [int] NOT NULL DEFAULT ((0)) ,
[IdContoAnticipiItalia] [int] NOT NULL DEFAULT ((0)) ,
[IdContoFdo13ma] [int] NOT NULL DEFAULT ((0)) ,
[IdContoFdo14ma] [int] NOT NULL DEFAULT ((0)) ,
[IdContoFdoRol] [int] NOT NULL DEFAULT ((0)) ,
[IdContoFdoFerie] [int] NOT NULL DEFAULT ((0)) ,
[IdContoFdoOP13ma] [int] NOT NULL DEFAULT ((0)) ,
[IdContoFdoOP14ma] [int] NOT NULL DEFAULT ((0)) ,
[IdContoFdoOPRol] [int] NOT NULL DEFAULT ((0)) ,
[IdContoFdoOPFerie] [int] NOT NULL DEFAULT ((0)) 
) ON [PRIMARY]
GO
CREATE  TABLE [CollegamentoBancheLoco](
[Id] [int] IDENTITY(1,1) NOT NULL,
[BancaLoco] [nvarchar](25) NULL,
[IdConto] [int] NULL,
[IdSede] [int] NULL,
[Idprogetto] [int] NULL
) ON [PRIMARY]
GO
CREATE  TABLE [CollegamentoBancheLocoBase](
[Id] [int] IDENTITY(1,1) NOT NULL,
[BancaLoco] [nvarchar](25) NULL,
[IdConto] [int] NULL
) ON [PRIMARY]
GO
CREATE  TABLE [CollegamentoProgettiXls](
[ID1] [int] IDENTITY(1,1) NOT NULL,
[ID] [int] NULL,
[TitoloBreve] [nvarchar](255) NULL,
[titoloBreveXls] [nvarchar](255) NULL
) ON [PRIMARY]
GO
CREATE  TABLE [JLocoListaCampi](
[id] [int] NOT NULL,
[Etichetta] [nvarchar](255) NULL
) ON [PRIMARY]
GO
CREATE  TABLE [PnLocoCollegamento](
[idAutonumber] [int] IDENTITY(1,1) NOT NULL,
[NomeCampo] [nvarchar](25) NULL,
[Etichetta] [nvarchar](255) NULL,
[Collegamento] [nvarchar](255) NULL,
[LabelStd] [nvarchar](100) NULL
) ON [PRIMARY]
GO
CREATE  TABLE [PnLocoCollegamentoCombo](
[id] [int] NOT NULL,
[Collegamento] [nvarchar](255) NULL
) ON [PRIMARY]
GO
CREATE  TABLE [PRLocoCollegamento](
[id] [int] IDENTITY(1,1) NOT NULL,
[NomeCampo] [nvarchar](25) NULL,
[Etichetta] [nvarchar](255) NULL,
[Collegamento] [nvarchar](255) NULL,
[IdConto] [int] NULL,
[Pay] [bit] NOT NULL DEFAULT ((0)),
[Exp] [bit] NOT NULL DEFAULT ((0)),
[LabelStd] [nvarchar](100) NULL
) ON [PRIMARY]
GO
CREATE TABLE BilancioRiclETS (Id Int Not NULL,
        IdModello Int Not NULL,IdQuadro Int Not NULL,IdArea Int Not NULL,Par1 Nvarchar(2) NULL,Par2 Nvarchar(3) NULL, 
        Par3 Nvarchar(3) NULL, Par4 Nvarchar(3) NULL, Par5 Nvarchar(3) NULL, IdGruppi Nvarchar(20) NULL,Mastro Nvarchar(200) NULL, 
        Conto Nvarchar(200) NULL,Sottoconto Nvarchar(200) NULL,NomeConto Nvarchar(200) NULL, IdEtsConn Int NULL)
GO
CREATE TABLE BilancioRelazioneDiMissione (IdTipo Int NOT NULL, Descrizione NVarChar(800) Not Null)
GO
CREATE TABLE BilancioRelazioneDiMissioneAnni (IdNum int NOT NULL  IDENTITY(1,1),IdTipo Int NOT NULL, Anno INT NULL, Descrizione NVarChar(800) Not Null, Fatto Bit Not NULL default 0)
GO
CREATE TABLE BilancioAreeAttETS (IdTipo Int NOT NULL, DescrArea Nvarchar(40) Not Null, IdArea Int Not NULL, Capitolo Nvarchar(1) NOT NULL, IdAreaAdO Int  NULL)
GO
CREATE TABLE BilancioQuadriETS (Id Int NOT NULL, IdModello Int NOT NULL, DescrModello Nvarchar(25) NULL, 
        IdQuadro Int NOT NULL, Quadro Nvarchar(40) NULL, Modello Nvarchar(100) NULL, IdQuadroCEE Int NULL, 
        IdArea Int NULL)
GO
CREATE TABLE BilancioQuadriETS_CashFlow (Id Int NOT NULL,IdTipo Int NOT NULL, DescrModello Nvarchar(25) Not Null, 
        IdOrdine Int NOT NULL, Quadro Nvarchar(80) NOT NULL, Modello Nvarchar(10) NOT NULL)
GO
CREATE TABLE BilancioRiclETSConn (Id Int Not NULL,
        IdModello Int Not NULL,IdQuadro Int Not NULL,IdArea Int NULL,Par1 Nvarchar(2) NULL,Par2 Nvarchar(3) NULL, 
        Par3 Nvarchar(3) NULL, Par4 Nvarchar(3) NULL, Par5 Nvarchar(3) NULL, IdGruppi Nvarchar(20) NULL,Mastro Nvarchar(200) NULL,
        Conto Nvarchar(200) NULL,Sottoconto Nvarchar(200) NULL,NomeConto Nvarchar(200) NULL, IdEcon int NULL)
GO
CREATE TABLE BilRendicontoGestionaleConn (
 IdEcon Int Not NULL Default (0)
 , NomeConto Nvarchar(100) NULL
 , Par1_1 Nvarchar(2) NULL, Par2_1 Nvarchar(3) NULL, Par3_1 Nvarchar(3) NULL, Par4_1 Nvarchar(3) NULL, Par5_1 Nvarchar(3) NULL, IdGruppi_1 Nvarchar(20) NULL, NomeConto_1 Nvarchar(100) NULL
 , Par1_2 Nvarchar(2) NULL, Par2_2 Nvarchar(3) NULL, Par3_2 Nvarchar(3) NULL, Par4_2 Nvarchar(3) NULL, Par5_2 Nvarchar(3) NULL, IdGruppi_2 Nvarchar(20) NULL, NomeConto_2 Nvarchar(100) NULL
 , Par1_3 Nvarchar(2) NULL, Par2_3 Nvarchar(3) NULL, Par3_3 Nvarchar(3) NULL, Par4_3 Nvarchar(3) NULL, Par5_3 Nvarchar(3) NULL, IdGruppi_3 Nvarchar(20) NULL, NomeConto_3 Nvarchar(100) NULL
 , Par1_4 Nvarchar(2) NULL, Par2_4 Nvarchar(3) NULL, Par3_4 Nvarchar(3) NULL, Par4_4 Nvarchar(3) NULL, Par5_4 Nvarchar(3) NULL, IdGruppi_4 Nvarchar(20) NULL, NomeConto_4 Nvarchar(100) NULL
 , Par1_5 Nvarchar(2) NULL, Par2_5 Nvarchar(3) NULL, Par3_5 Nvarchar(3) NULL, Par4_5 Nvarchar(3) NULL, Par5_5 Nvarchar(3) NULL, IdGruppi_5 Nvarchar(20) NULL, NomeConto_5 Nvarchar(100) NULL
)
GO
CREATE TABLE  BilancioRiclETSConnOneriCee (
 IdNum int NOT NULL  
 ,IdQuadro int NULL
 ,IDMacroCee int NULL
 ,IdCodiceNew nvarchar (25)  NULL
 ,IdCodice nvarchar (25)  NULL
 ,Ledger nvarchar (255)  NULL
 ,Master nvarchar (255)  NULL
 ,Conto nvarchar (255)  NULL
 ,IdGroup nvarchar (20)  NULL
 ,IdGruppoC nvarchar(25) NULL
 ,IdGruppoC1 nvarchar(25) NULL
 ,IdGruppoC2 nvarchar(25) NULL
 ,IdGruppoC3 nvarchar(25) NULL
 ,IdNumOrigine int NULL
 ,BilancioRiclETSConn nvarchar (255)  NULL
 ,IdNumOneri int NULL
 ,BilRendicontoGestionaleConn nvarchar (255)  NULL
 )
GO
INSERT INTO PrevisionaleCF (IdOrdine, IT, EN) VALUES (1, N'Saldo Iniziale', N'Starting Balance')
GO
INSERT INTO PrevisionaleCF (IdOrdine, IT, EN) VALUES (2, N'Installments', N'Installments')
GO
INSERT INTO PrevisionaleCF (IdOrdine, IT, EN) VALUES (3, N'Trasferimenti', N'Transfers')
GO
INSERT INTO PrevisionaleCF (IdOrdine, IT, EN) VALUES (4, N'Oneri cash', N'Expenditures Cash')
GO
INSERT INTO PrevisionaleCF (IdOrdine, IT, EN) VALUES (5, N'Altri Pagamenti cash', N'Payables Cash')
GO
-- A new company's settings rows: the forms only edit these rows, and the jobs read them by these
-- ids. Descriptions as the code gives them (Dialog's Italian texts; DatiGenerali 9 and 15 as
-- F_UsaPrevisionali and F_UsaCaEconomico make them, the others as 008's AggiornaDatiGenerali
-- does; the VAT rows' as F_ContoIva reads them, the payroll rows' as LeggiTabellaBustePaga's
-- accessors name them), accounts not set: IDConto and IDConto1 0, which the readers take as "no
-- account" as they took a missing row (NULL would go into their Doubles and fail). Sp_CreaTabelle
-- doesn't make them: the archives and branch databases it builds copy them from the open company.
INSERT INTO TabellaContiUtiliTransfersHq (id, Description, IDConto, IDConto1) VALUES
 (1, N'F.di assegnati ai progetti', 0, 0),
 (2, N'F.di ai progetti - Fondi ricevuti', 0, 0),
 (3, N'Crediti per rendiconti presentati Quote Donor', 0, 0),
 (4, N'Proventi Contributo Donor', 0, 0),
 (5, N'Progetti - Crediti Ong per oneri anticipati', 0, 0),
 (6, N'Progetti - Debiti V/Ong per oneri anticipati', 0, 0),
 (7, N'F.di ai progetti - prestito a progetti', 0, 0),
 (8, N'Crediti per rendiconti presentati Quote ONG', 0, 0),
 (9, N'Crediti per rendiconti presentati Quote di Terzi', 0, 0),
 (10, N'Chiusura C/Transitorio (Economico)', 0, 0),
 (11, N'Compensazione Fondi Tra Progetti', 0, 0),
 (12, N'Proventi per apporto ONG', 0, 0),
 (13, N'Proventi per apporto Altri Partners', 0, 0),
 (14, N'Anticipi al Personale Italia', 0, 0),
 (15, N'Proventi per apporto ONG - Valorizzati', 0, 0),
 (16, N'Fondi per Progetti - Apporto C/Parte', 0, 0),
 (17, N'Proventi Apporto C/Parte', 0, 0),
 (18, N'Proventi per progetti realizzati', 0, 0),
 (19, N'Proventi per progetti realizzati e chiusi', 0, 0),
 (20, N'Recupero spese dai progetti', 0, 0),
 (21, N'Debiti V/ Donor - Tranche ricevute', 0, 0),
 (22, N'Anticipazioni ai progetti', 0, 0),
 (23, N'Fondi per Progetti - Apporto Donor', 0, 0),
 (24, N'Fondi per Progetti - Apporto ONG', 0, 0),
 (25, N'Fondi per Progetti - Apporto Altri Partners', 0, 0),
 (26, N'Fondi per Progetti - Apporto da Privati', 0, 0),
 (27, N'Anticipi agli espatriati', 0, 0),
 (28, N'F.di ai progetti - Invio da loco a sede', 0, 0),
 (29, N'F.di ai progetti - Ricezione in sede da loco', 0, 0),
 (30, N'Fondi Progetti Propri- Debiti v/Beneficiari', 0, 0),
 (31, N'Fondi Progetti Propri- Crediti per perdite Sad', 0, 0),
 (32, N'F.di ai progetti - Invio da loco a loco', 0, 0),
 (33, N'Debiti V/ Donor - C/app.Incassi Donor Italia (A)', 0, 0),
 (34, N'Debiti V/ Donor - C/app.Incassi Donor        (D)', 0, 0),
 (35, N'Debiti V/ Donor - C/app.Incassi Donor Loco   (A)', 0, 0),
 (36, NULL, 0, 0)
GO
INSERT INTO TabellaContiUtili (ID, Description, IDConto, IDConto1) VALUES
 (1, N'Apertura Conti patriminiali', 0, 0),
 (2, N'Chiusura Conti Economici', 0, 0),
 (3, N'Utile Esercizio (Conto Economico)', 0, 0),
 (4, N'Utile Esercizio (Conto Patrimoniale)', 0, 0),
 (5, N'Chiusura Conti Patrimoniali', 0, 0),
 (6, N'Apertura Magazzino (Conto Economico)', 0, 0),
 (7, N'Crediti per progetti realizzati (Patrimoniale)', 0, 0),
 (8, N'Conto Libero', 0, 0),
 (9, N'Conto Libero', 0, 0),
 (10, N'Conto Libero', 0, 0),
 (11, N'Conto Libero', 0, 0),
 (12, N'Conto Libero', 0, 0),
 (13, N'Conto Libero', 0, 0),
 (14, N'Conto Libero', 0, 0),
 (15, N'Conto Libero', 0, 0),
 (16, N'Conto transitorio', 0, 0),
 (17, N'Arrotondamento', 0, 0),
 (18, N'Differenza Cambio Attiva Italia', 0, 0),
 (19, N'Differenza Cambio Passiva Italia', 0, 0),
 (20, N'Oneri non rendicontabili', 0, 0),
 (21, N'Interessi Passivi Mutui ', 0, 0),
 (22, N'Conto Libero', 0, 0),
 (23, N'Conto Libero', 0, 0),
 (24, N'Conto Libero', 0, 0),
 (25, N'Interessi Passivi C/C', 0, 0),
 (26, N'Fondo Rischi perdite su Cambi', 0, 0),
 (27, N'Differenze Cambi Non Realizzate ', 0, 0),
 (28, N'Differenza Cambio Passiva Loco', 0, 0),
 (29, N'Differenza Cambio Attiva Loco', 0, 0),
 (30, N'Debiti V/erario Ritenute Fiscali', 0, 0),
 (31, N'Donazioni Ricevute C/Economico', 0, 0),
 (32, N'Quote Ong Donazioni SAD', 0, 0),
 (33, N'I.R.A.P. C/Economico', 0, 0),
 (34, N'I.R.A.P. C/Patrimoniale', 0, 0),
 (35, N'Ritenute Fiscali in loco', 0, 0)
GO
INSERT INTO TabellaContiUtiliContributi (id, Description, IDConto, IDConto1) VALUES
 (1, N'CdO Attivo: progetto da realizzare', 0, 0),
 (2, N'CdO Passivo: Contributo Donor', 0, 0),
 (3, N'CdO Passivo: Contributo Ong', 0, 0),
 (4, N'CdO Passivo: Contributo Partners', 0, 0)
GO
INSERT INTO tipoanagrafica (IdTipoAnagrafica, TipoAnagrafe, IDConto, idconto1) VALUES
 (1, N'CL-Debitori', 0, 0),
 (2, N'SL-Fornitore Loco', 0, 0),
 (3, N'SC-Consulente', 0, 0),
 (4, N'SD-Dipendente', 0, 0),
 (5, N'PS-Collaboratore', 0, 0),
 (6, N'DI-Donor Italia', 0, 0),
 (7, N'LS-Local Staff', 0, 0),
 (8, N'DP-Donatore Privato', 0, 0),
 (9, N'CI-Debitori Italia', 0, 0),
 (10, N'SI-Fornitori Italia', 0, 0),
 (11, N'SO-Soci', 0, 0),
 (12, N'VO-Volontario', 0, 0),
 (13, N'BE-xxxxx', 0, 0),
 (17, N'ST-Sostenitori', 0, 0),
 (18, N'SP-Sponsor', 0, 0),
 (19, N'ES-Personale Espatriato', 0, 0),
 (20, N'DL-Donor In Loco', 0, 0),
 (21, N'CH-Clienti', 0, 0)
GO
INSERT INTO IvaTabellaContiUtili (ID, Description, IDConto, idconto1) VALUES
 (1, N'Conto Iva Acquisti', 0, 0),
 (2, N'Conto Iva Vendite', 0, 0),
 (4, N'Conto Iva Corrispettivi', 0, 0)
GO
INSERT INTO bustetabellacontiutili (ID, Description, IDConto, IDConto1) VALUES
 (1, N'Conto Dipendenti', 0, 0),
 (2, N'Conto CoCoCo', 0, 0),
 (3, N'Conto Inps Debito Personale', 0, 0),
 (4, N'Conto Irpef Debito Personale', 0, 0),
 (5, N'Conto Inail Debito Personale', 0, 0),
 (6, N'Conto Pagamenti Modello Unico', 0, 0),
 (7, N'Conto Inps Personale Economico', 0, 0),
 (8, N'Conto Inail Personale Economico', 0, 0),
 (9, N'Conto Donazione - Fdo Garanzia', 0, 0),
 (10, N'Conto Irpef Addizionale Comunale', 0, 0),
 (11, N'Conto Irpef Addizionale Regionale', 0, 0),
 (12, N'Conto Irpef Debito CoCoCo', 0, 0),
 (13, N'Conto Inps Debito CoCoCo', 0, 0),
 (14, N'Conto Inail Debito CoCoCo', 0, 0),
 (15, N'Conto Irpef Debito Apprendisti', 0, 0),
 (16, N'Conto Inps Economico Personale Espatriato', 0, 0),
 (17, N'Conto Inail Economico Personale Espatriato', 0, 0),
 (18, N'Conto Oneri Locali', 0, 0),
 (19, N'Conto Inps Debito Personale Espatriato', 0, 0),
 (20, N'Conto Irpef Debito Personale Espatriato', 0, 0),
 (21, N'Conto Inail Debito Personale Espatriato', 0, 0),
 (22, N'Conto Inps Debito Apprendisti', 0, 0),
 (23, N'Conto Inail Debito Apprendisti', 0, 0),
 (24, N'Conto Inps Apprendisti Economico', 0, 0),
 (25, N'Conto Inail Apprendisti Economico', 0, 0),
 (26, N'Conto Operai', 0, 0),
 (27, N'Conto Inps Debito Operai', 0, 0),
 (28, N'Conto Irpef Debito Operai', 0, 0),
 (29, N'Conto Inail Debito Operai', 0, 0),
 (30, N'Conto Inps Operai Economico', 0, 0),
 (31, N'Conto Inail Operai Economico', 0, 0),
 (32, N'Conto Inps CoCoCo', 0, 0),
 (33, N'Conto Inail CoCoCo', 0, 0),
 (34, N'Conto Appoggio - Note Spese', 0, 0),
 (35, N'Conto Appoggio Espatriati e Local Staff', 0, 0),
 (36, N'Conto Note Spese Espatriati e Local Staff', 0, 0)
GO
SET IDENTITY_INSERT DatiGenerali ON;
INSERT INTO DatiGenerali (ID, Descrizione, Contatore) VALUES
 (6, N'Mastro Conto Sottoconto', 0),
 (7, N'Inserimento Automatico Scadenziari', -1),
 (8, N'Gestione Note di Debito', 0),
 (9, N'Usa Previsionali', 0),
 (10, N'Riapertura Oneri progetto', 0),
 (15, N'Usa C/Transitorio Economico', 0);
SET IDENTITY_INSERT DatiGenerali OFF
GO
-- The account classes (conti.IdMastro, gruppicoge.IDMacro) and the balance order that joins them by
-- IDMacroContiCoge (ControllaSedi, the CEE balances, StampeBilanci1_14.4's TmpBilancio); no form adds
-- them. Classes as the code reads them: 3 assets (the C.IV cash and bank groups) and 2 liabilities,
-- named as ModUpdateDB renames them; 1 incomes and 4 costs (F_Economico, F_EconomicoCosto), 5 and 6
-- memory accounts (GruppiCogeRiclCee's Z.99 and Z), named as Dialog.6 (Aggiorna_EN) names these kinds.
-- OrdineBilancio 1-6 as Dialog.6 and ModUpdateDB number them, Ordine as StampeBilanci1_14.4 gives it:
-- 1 balance sheet, 2 profit and loss, 3 memory accounts.
SET IDENTITY_INSERT macroconticoge ON;
INSERT INTO macroconticoge (IDMacro, Natura) VALUES
 (1, N'Incomes'),
 (2, N'Patrimonio Passivo'),
 (3, N'Patrimonio Attivo'),
 (4, N'Expenditures'),
 (5, N'Memory Accounts'),
 (6, N'Memeory Account For Closing/Opening Bal');
SET IDENTITY_INSERT macroconticoge OFF
GO
SET IDENTITY_INSERT OrdineBilancio ON;
INSERT INTO OrdineBilancio (IDMacro, Natura, IDMacroContiCoge, Ordine) VALUES
 (1, N'Patrimonio Attivo', 3, 1),
 (2, N'Patrimonio Passivo', 2, 1),
 (3, N'Incomes', 1, 2),
 (4, N'Expenditures', 4, 2),
 (5, N'Memory Accounts', 5, 3),
 (6, N'Memeory Account For Closing/Opening Bal', 6, 3);
SET IDENTITY_INSERT OrdineBilancio OFF
GO
-- End of the new company's settings rows.
-- The contact names that ChiusuraProgettiUltima reads back for its donor, partner and third-party
-- boxes (CaricaValore("contatt1", "nomeesocietà", ...)); no schema builder of the parts makes it.
CREATE VIEW contatt1 AS SELECT IdContatto, NomeSocietà AS NomeESocietà FROM contatti
GO
-- The e-invoices that 005's imports (ImportaFE, ImportaFEIVA_ACQ, ImportaFEIVA_VEN) and 007's bank
-- imports (ImportaBancheRH, ImportaBancheEsito) store, and the lists of Avvio_Iva and
-- Avvio_contabilita read: 009's CreaFattureElettroniche's table with its later columns, the badge
-- ones of its ALTERs and those of the imports' withholding and pension fund (their work table
-- FE_Temp's types). No schema builder a new company runs makes it.
CREATE TABLE  FattureElettroniche(
 IDNum int NOT NULL  IDENTITY(1,1) 
 ,Id int NULL
 ,IdPaese nvarchar (2)  NULL
 ,IdCodice nvarchar (20)  NULL
 ,FormatoTrasmissione nvarchar (10)  NULL
 ,CodiceDestinatario nvarchar (50)  NULL
 ,PartitaIva nvarchar (13)  NULL
 ,CodiceFiscale nvarchar (16)  NULL
 ,NomeSocietà nvarchar (50)  NULL
 ,Indirizzo nvarchar (255)  NULL
 ,CAP nvarchar (20)  NULL
 ,Città nvarchar (50)  NULL
 ,StatoOProvincia nvarchar (20)  NULL
 ,Nazione nvarchar (2)  NULL
 ,IdPaesePIVA nvarchar (2)  NULL
 ,IdParIvaC nvarchar (20)  NULL
 ,TipoDocumento nvarchar (4)  NULL
 ,ISOVal nvarchar (4)  NULL
 ,Data smalldatetime NULL
 ,Numero nvarchar (50)  NULL
 ,ImportoTotaleDocumento Decimal (18,2) NULL 
 ,Causale nvarchar (250)  NULL
 ,NumeroLinea int NULL
 ,Descrizione nvarchar (MAX)  NULL
 ,Quantita Decimal (18,2) NULL 
 ,PrezzoUnitario Decimal (18,2) NULL 
 ,PrezzoTotale Decimal (18,2) NULL 
 ,AliquotaIVA Decimal (4,2) NULL 
 ,QuotaIVA Decimal (18,2) NULL 
 ,AliquotaIVAT Decimal (4,2) NULL 
 ,ImponibileImporto Decimal (18,2) NULL 
 ,Imposta Decimal (18,2) NULL 
 ,EsigibilitaIVA nvarchar (5)  NULL
 ,RiferimentoNormativo nvarchar (100)  NULL
 ,CondizioniPagamento nvarchar (4)  NULL
 ,ModalitaPagamento nvarchar (4)  NULL
 ,DataScadenzaPagamento smalldatetime NULL
 ,ImportoPagamento Decimal (18,2) NULL 
 ,IBAN nvarchar (50)  NULL
 ,DataTransazione smalldatetime NULL
 ,DataReport smalldatetime NULL
 ,NumeroFatturaIva int NULL
 ,SezIva int NULL
 ,NumeroTransazione int NULL
 ,IdSede int NULL
 ,IdContatto int NULL
 ,IdValuta int NULL
 ,IdProgettoRendiconto int NULL
 ,IdProgetto int NULL
 ,IdConto int NULL
 ,IdGruppo int NULL
 ,IdContoIva int NULL
 ,IdTraiva int NULL
 ,IdSedeComp int NULL
 ,IdSedeAmm int NULL
 ,IdPagamento int NULL
 ,TipoIva nvarchar (2)  NULL
 ,QuotaDeduzione float NULL
 ,Deducibile bit NOT NULL  DEFAULT (1)
 ,QuotaIvaDed Decimal (18,2) NULL 
 ,ImpRF nvarchar (10)  NULL
 ,RitFisc Decimal (18,2) NULL 
 ,AlRitFisc Decimal (6,2) NULL 
 ,CausaleRF nvarchar (10)  NULL
 ,TipoCassa nvarchar (10)  NULL
 ,AlCassa Decimal (6,2) NULL 
 ,ImportoCassa Decimal (18,2) NULL 
 ,ImponibileCassa Decimal (18,2) NULL 
 ,AliquotaIVACassa Decimal (6,2) NULL 
 ,RitCassa nvarchar (10)  NULL
 ,IdContoCassa int NULL
 ,IdContoRF int NULL
 ,IdContattoBadge int NULL
 ,Badge nvarchar (20)  NULL
 )
GO
