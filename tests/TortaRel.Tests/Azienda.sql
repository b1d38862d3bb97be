-- Tables of a company database that the start chain and 002's master-data forms use, as the
-- suite's schema builder (007 CreaTabelle_14) creates them. Run on a new, empty database.
CREATE TABLE AbilitazioneAccessi (idAutoNumber int NOT NULL IDENTITY(1,1), NomeUtente nvarchar(25) NOT NULL, PaswUtente nvarchar(12) NULL,
 Administrator bit NOT NULL, A_Inserisci bit NOT NULL, A_Cancella bit NOT NULL, A_Iva bit NOT NULL, A_Bilancio bit NOT NULL,
 A_DataBilancio bit NOT NULL, A_Personale bit NOT NULL, A_ArchivioStoria bit NOT NULL, A_PFinanza bit NOT NULL, A_Synchro bit NOT NULL,
 A_EmettiPagamenti bit NOT NULL, A_Progetta bit NOT NULL, Disabilita bit NOT NULL, Idcontatto int NOT NULL DEFAULT (0));
CREATE TABLE stati (IdStato int NOT NULL IDENTITY(1,1), DescStato nvarchar(56) NULL, IdNazionaleStato nvarchar(4) NULL,
 DataIstituzioneStato smalldatetime NULL, DataSoppressioneStato smalldatetime NULL, ComodoAutoNumber int NULL, ComodoAutoNumberSede int NULL,
 idSedeLocale int NULL, IsoValuta char(10) NULL, Area nvarchar(50) NULL, SEPA bit NOT NULL DEFAULT 0, USEIban bit NOT NULL DEFAULT 0,
 ISOIban char(2) NULL, L_Iban int NOT NULL DEFAULT 0, Code char(2) NULL);
CREATE TABLE ZoneGeografiche (idAutonumber int NOT NULL IDENTITY(1,1), Descrizione nvarchar(25) NULL);
CREATE TABLE valute (Id int NULL, Descrizione nvarchar(5) NULL, IdSede int NULL, IdAutoNumber int NOT NULL IDENTITY(1,1), ComodoAutoNumberSede int NULL, idSedeLocale int NULL);
CREATE TABLE valuteLoco (Id int NULL, IdOld int NULL, Descrizione nvarchar(5) NULL, IdSede int NULL, IdAutoNumber int NOT NULL IDENTITY(1,1), ComodoAutoNumberSede int NULL, idSedeLocale int NULL);
CREATE TABLE elencosedi (IdSede int NOT NULL IDENTITY(1,1), Città nvarchar(50) NULL, Indirizzo nvarchar(60) NULL, StatoOProvincia nvarchar(20) NULL,
 CAP nvarchar(20) NULL, IdStato int NULL, TelefonoUfficio nvarchar(30) NULL, NumeroFax nvarchar(30) NULL, IndirizzoPostaElettronica nvarchar(50) NULL,
 Note nvarchar(255) NULL, ComodoAutoNumber int NULL, ComodoAutoNumberSede int NULL, idSedeLocale int NULL, idDataInvio datetime NULL, DataDefPSlip smalldatetime NULL);
CREATE TABLE comuni (DES_COMUNE nvarchar(50) NULL, DES_PROVIN nvarchar(2) NULL, COD_CAP int NULL, IdStato int NULL, IdAutoNumber int NOT NULL IDENTITY(1,1),
 ComodoAutoNumberSede int NULL, idSedeLocale int NULL);
CREATE TABLE CondizioniPagamento (IDPagamento int NOT NULL IDENTITY(1,1), Descrizione nvarchar(50) NULL, NRrate nvarchar(50) NULL, IDDecorrenza int NULL,
 Scadenza1 int NULL, Scadenza2 int NULL, Scadenza3 int NULL, Scadenza4 int NULL, Scadenza5 int NULL, Scadenza6 int NULL, Scadenza7 int NULL,
 Scadenza8 int NULL, Scadenza9 int NULL, Scadenza10 int NULL, Scadenza11 int NULL, Scadenza12 int NULL, Oltre12 smallint NULL, IdTipoRimessa int NULL,
 ComodoAutoNumberSede int NULL, idsedelocale int NULL, RataAnticipo decimal(18,2) NOT NULL DEFAULT (0));
CREATE TABLE CondizioniPagamentoDecorrenza (IDDecorrenza int NOT NULL IDENTITY(1,1), Descrizione nvarchar(50) NULL, GiornoScadenza real NULL,
 GiornoScadenza1 real NULL, GiornoScadenza2 real NULL, GiornoScadenza3 real NULL, ComodoAutoNumberSede int NULL, idsedelocale int NULL,
 mese1 int NULL, mese2 int NULL, mese3 int NULL);
CREATE TABLE CondizioniPagamentoTipoIncasso (IdTipoRimessa int NOT NULL IDENTITY(1,1), Descrizione nvarchar(50) NULL, ComodoAutoNumberSede int NULL, idsedelocale int NULL);
CREATE TABLE sede (IdSede int NULL, Città nvarchar(50) NULL, Indirizzo nvarchar(60) NULL, StatoOProvincia nvarchar(20) NULL, CAP nvarchar(20) NULL,
 IdStato int NULL, TelefonoUfficio nvarchar(30) NULL, NumeroFax nvarchar(30) NULL, IndirizzoPostaElettronica nvarchar(50) NULL, Note nvarchar(max) NULL,
 ComodoAutoNumberSede int NULL, idSedeLocale int NULL, idDataInvio datetime NULL, Id_Source int NULL);
-- The company's own branch, as the installation registers it.
INSERT INTO sede (IdSede, Città) VALUES (1, 'Sede');
