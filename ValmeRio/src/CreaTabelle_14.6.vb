' Creates the donor and donation tables of a SQL Server database by building one CREATE TABLE
' statement at a time and running it on the cn_Synchro connection. BloccoDonazioni builds each
' statement in Ssql, which is declared outside the procedure, and executes it before starting the
' next one. The tables are therefore created in the order they are written. A failed statement
' does not stop the run: the error handler reports it, passes the text still held in Ssql to
' SalvaInTxtComando, and carries on with the next table. Running it against a database that
' already has these tables reports one failure for each existing table.
Partial Module CreaTabelle_14

    ''' <summary>
    ''' Each block starts Ssql with a plain assignment, not an append, so when Execute fails Ssql
    ''' holds exactly that one statement for the handler. Columns are joined with vbCrLf and a
    ''' leading comma, so the first column has none. For example, the DonatoriTipi block yields
    ''' CREATE TABLE DonatoriTipi(, then idTipo int NOT NULL IDENTITY(1,1), then ,Tipo nvarchar (75)
    ''' NULL, then ). IDENTITY(1,1) numbers rows 1, 2, 3 and so on. No primary or foreign keys are
    ''' declared here. In DonazioniRicevute, OnHold is NOT NULL with no default, so every insert
    ''' there must supply it.
    ''' </summary>
    Private Sub BloccoDonazioni()

100:     On Error GoTo Errore

120:     Ssql = "CREATE TABLE  DonatoreCategoria("

140:     Ssql = Ssql & vbCrLf & " idAutonumber int NOT NULL  IDENTITY(1,1) "

160:     Ssql = Ssql & vbCrLf & " ,idDonatore int NOT NULL "

180:     Ssql = Ssql & vbCrLf & " ,idCategoria int NOT NULL "

200:     Ssql = Ssql & vbCrLf & " )"

220:     cn_Synchro.Execute(Ssql)
        
240:     Ssql = "CREATE TABLE  Donatori("

260:     Ssql = Ssql & vbCrLf & " idAutonumber int NOT NULL  IDENTITY(1,1) "

280:     Ssql = Ssql & vbCrLf & " ,idContatto int NOT NULL "

300:     Ssql = Ssql & vbCrLf & " ,DataInizio smalldatetime NULL"

320:     Ssql = Ssql & vbCrLf & " ,Titolo nvarchar (25)  NULL"

340:     Ssql = Ssql & vbCrLf & " ,Nome nvarchar (30)  NULL"

360:     Ssql = Ssql & vbCrLf & " ,Cognome nvarchar (30)  NULL"

380:     Ssql = Ssql & vbCrLf & " ,Indirizzo nvarchar (70)  NULL"

400:     Ssql = Ssql & vbCrLf & " ,cap nvarchar (5)  NULL"

420:     Ssql = Ssql & vbCrLf & " ,Citta nvarchar (70)  NULL"

440:     Ssql = Ssql & vbCrLf & " ,StatoOProvincia nvarchar (30)  NULL"

460:     Ssql = Ssql & vbCrLf & " ,idSottotipo int NULL"

480:     Ssql = Ssql & vbCrLf & " ,idorigine int NULL"

500:     Ssql = Ssql & vbCrLf & " ,idsettore int NULL"

520:     Ssql = Ssql & vbCrLf & " ,idcampagna int NULL"

540:     Ssql = Ssql & vbCrLf & " ,idArea int NULL"

560:     Ssql = Ssql & vbCrLf & " ,idStato int NULL"

580:     Ssql = Ssql & vbCrLf & " ,Sospesa bit NOT NULL  DEFAULT ('0')"

600:     Ssql = Ssql & vbCrLf & " ,IndirizzoPostaElettronica nvarchar (50)  NULL"

620:     Ssql = Ssql & vbCrLf & " ,DataSospensione smalldatetime NULL"

640:     Ssql = Ssql & vbCrLf & " ,Sesso nvarchar (1)  NULL"

660:     Ssql = Ssql & vbCrLf & " ,CodiceFiscale nvarchar (16)  NULL"

680:     Ssql = Ssql & vbCrLf & " ,PartitaIva nvarchar (13)  NULL"

700:     Ssql = Ssql & vbCrLf & " ,TelCellulare nvarchar (50)  NULL"

720:     Ssql = Ssql & vbCrLf & " ,Language nvarchar (2)  NULL"

740:     Ssql = Ssql & vbCrLf & " ,TitoloStudio nvarchar (50)  NULL"

760:     Ssql = Ssql & vbCrLf & " ,IndirizzoMailWork nvarchar (50)  NULL"

780:     Ssql = Ssql & vbCrLf & " ,idTipoContatto int NOT NULL  DEFAULT ('0')"

800:     Ssql = Ssql & vbCrLf & " )"

820:     cn_Synchro.Execute(Ssql)
        
840:     Ssql = "CREATE TABLE  DonatoriaAreeTipi("

860:     Ssql = Ssql & vbCrLf & " idSottoTipo int NOT NULL  IDENTITY(1,1) "

880:     Ssql = Ssql & vbCrLf & " ,idTipo int NOT NULL "

900:     Ssql = Ssql & vbCrLf & " ,Tipo nvarchar (75)  NULL"

920:     Ssql = Ssql & vbCrLf & " )"

940:     cn_Synchro.Execute(Ssql)
        
960:     Ssql = "CREATE TABLE  DonatoriAree("

980:     Ssql = Ssql & vbCrLf & " idArea int NOT NULL  IDENTITY(1,1) "

1000:     Ssql = Ssql & vbCrLf & " ,Tipo nvarchar (75)  NULL"

1020:     Ssql = Ssql & vbCrLf & " )"

1040:     cn_Synchro.Execute(Ssql)
        
1060:     Ssql = "CREATE TABLE  donatoriAreeInteresse("

1080:     Ssql = Ssql & vbCrLf & " idTipo int NOT NULL  IDENTITY(1,1) "

1100:     Ssql = Ssql & vbCrLf & " ,Tipo nvarchar (255)  NULL"

1120:     Ssql = Ssql & vbCrLf & " )"

1140:     cn_Synchro.Execute(Ssql)
        
1160:     Ssql = "CREATE TABLE  DonatoriCampagna("

1180:     Ssql = Ssql & vbCrLf & " idCampagna int NOT NULL  IDENTITY(1,1) "

1200:     Ssql = Ssql & vbCrLf & " ,Tipo nvarchar (255)  NULL"

1220:     Ssql = Ssql & vbCrLf & " )"

1240:     cn_Synchro.Execute(Ssql)
        
1260:     Ssql = "CREATE TABLE  DonatoriCategoria("

1280:     Ssql = Ssql & vbCrLf & " idCategoria int NOT NULL  IDENTITY(1,1) "

1300:     Ssql = Ssql & vbCrLf & " ,Tipo nvarchar (75)  NULL"

1320:     Ssql = Ssql & vbCrLf & " )"

1340:     cn_Synchro.Execute(Ssql)
        
1360:     Ssql = "CREATE TABLE  donatoriClassificazioneInteressi("

1380:     Ssql = Ssql & vbCrLf & " idAutonumber int NOT NULL  IDENTITY(1,1) "

1400:     Ssql = Ssql & vbCrLf & " ,IdContatto int NULL"

1420:     Ssql = Ssql & vbCrLf & " ,IdTipoInteresse int NULL"

1440:     Ssql = Ssql & vbCrLf & " ,IdAreaInteresse int NULL"

1460:     Ssql = Ssql & vbCrLf & " ,Note nvarchar (255)  NULL"

1480:     Ssql = Ssql & vbCrLf & " )"

1500:     cn_Synchro.Execute(Ssql)
        
1520:     Ssql = "CREATE TABLE  DonatoriDettagliInteresse("

1540:     Ssql = Ssql & vbCrLf & " idAutonumber int NOT NULL  IDENTITY(1,1) "

1560:     Ssql = Ssql & vbCrLf & " ,idDonatore int NOT NULL "

1580:     Ssql = Ssql & vbCrLf & " ,idTipo int NOT NULL "

1600:     Ssql = Ssql & vbCrLf & " )"

1620:     cn_Synchro.Execute(Ssql)
        
1640:     Ssql = "CREATE TABLE  DonatoriFlags("

1660:     Ssql = Ssql & vbCrLf & " idAutonumber int NOT NULL  IDENTITY(1,1) "

1680:     Ssql = Ssql & vbCrLf & " ,IdDonatore int NULL"

1700:     Ssql = Ssql & vbCrLf & " ,IdFlag int NULL"

1720:     Ssql = Ssql & vbCrLf & " ,NrStampe int NOT NULL  DEFAULT ((1))"

1740:     Ssql = Ssql & vbCrLf & " )"

1760:     cn_Synchro.Execute(Ssql)
        
1780:     Ssql = "CREATE TABLE  DonatoriMailing("

1800:     Ssql = Ssql & vbCrLf & " idAutonumber int NOT NULL  IDENTITY(1,1) "

1820:     Ssql = Ssql & vbCrLf & " ,idContatto int NOT NULL "

1840:     Ssql = Ssql & vbCrLf & " ,Domiciliazione bit NOT NULL  DEFAULT (0)"

1860:     Ssql = Ssql & vbCrLf & " ,Inviti bit NOT NULL  DEFAULT (0)"

1880:     Ssql = Ssql & vbCrLf & " ,Rinnovo bit NOT NULL  DEFAULT (0)"

1900:     Ssql = Ssql & vbCrLf & " ,Mailing bit NOT NULL  DEFAULT (0)"

1920:     Ssql = Ssql & vbCrLf & " ,Info bit NOT NULL  DEFAULT (0)"

1940:     Ssql = Ssql & vbCrLf & " ,Bollettino bit NOT NULL  DEFAULT (0)"

1960:     Ssql = Ssql & vbCrLf & " ,Ringraziamento bit NOT NULL  DEFAULT (0)"

1980:     Ssql = Ssql & vbCrLf & " ,Ccp bit NOT NULL  DEFAULT (0)"

2000:     Ssql = Ssql & vbCrLf & " ,RicevutaFiscale bit NOT NULL  DEFAULT (0)"

2020:     Ssql = Ssql & vbCrLf & " ,Seleziona bit NOT NULL  DEFAULT (0)"

2040:     Ssql = Ssql & vbCrLf & " ,Professione nvarchar (50)  NULL"

2060:     Ssql = Ssql & vbCrLf & " ,Auguri bit NOT NULL  DEFAULT (0)"

2080:     Ssql = Ssql & vbCrLf & " ,Organizzazione nvarchar (150)  NULL"

2100:     Ssql = Ssql & vbCrLf & " ,Coniugato bit NOT NULL  DEFAULT (0)"

2120:     Ssql = Ssql & vbCrLf & " ,Figli bit NOT NULL  DEFAULT (0)"

2140:     Ssql = Ssql & vbCrLf & " )"

2160:     cn_Synchro.Execute(Ssql)
        
2180:     Ssql = "CREATE TABLE  DonatoriOrigine("

2200:     Ssql = Ssql & vbCrLf & " idOrigine int NOT NULL  IDENTITY(1,1) "

2220:     Ssql = Ssql & vbCrLf & " ,Tipo nvarchar (75)  NULL"

2240:     Ssql = Ssql & vbCrLf & " )"

2260:     cn_Synchro.Execute(Ssql)
        
2280:     Ssql = "CREATE TABLE  DonatoriSettore("

2300:     Ssql = Ssql & vbCrLf & " idSettore int NOT NULL  IDENTITY(1,1) "

2320:     Ssql = Ssql & vbCrLf & " ,Tipo nvarchar (75)  NULL"

2340:     Ssql = Ssql & vbCrLf & " )"

2360:     cn_Synchro.Execute(Ssql)
        
2380:     Ssql = "CREATE TABLE  DonatoriTipi("

2400:     Ssql = Ssql & vbCrLf & " idTipo int NOT NULL  IDENTITY(1,1) "

2420:     Ssql = Ssql & vbCrLf & " ,Tipo nvarchar (75)  NULL"

2440:     Ssql = Ssql & vbCrLf & " )"

2460:     cn_Synchro.Execute(Ssql)
        
2480:     Ssql = "CREATE TABLE  donatoriTipiInterese("

2500:     Ssql = Ssql & vbCrLf & " idTipo int NOT NULL  IDENTITY(1,1) "

2520:     Ssql = Ssql & vbCrLf & " ,Tipo nvarchar (255)  NULL"

2540:     Ssql = Ssql & vbCrLf & " )"

2560:     cn_Synchro.Execute(Ssql)
        
2580:     Ssql = "CREATE TABLE  DonatoriTipoAcesso("

2600:     Ssql = Ssql & vbCrLf & " Id int NOT NULL "

2620:     Ssql = Ssql & vbCrLf & " ,Tipo nvarchar (75)  NULL"

2640:     Ssql = Ssql & vbCrLf & " )"

2660:     cn_Synchro.Execute(Ssql)
        
2680:     Ssql = "CREATE TABLE  DonatoriVolontari("

2700:     Ssql = Ssql & vbCrLf & " idAutonumber int NOT NULL  IDENTITY(1,1) "

2720:     Ssql = Ssql & vbCrLf & " ,idContatto int NOT NULL "

2740:     Ssql = Ssql & vbCrLf & " ,idRuolo int NULL"

2760:     Ssql = Ssql & vbCrLf & " ,idAttivita int NULL"

2780:     Ssql = Ssql & vbCrLf & " ,DataInizio smalldatetime NULL"

2800:     Ssql = Ssql & vbCrLf & " ,DataFine smalldatetime NULL"

2820:     Ssql = Ssql & vbCrLf & " )"

2840:     cn_Synchro.Execute(Ssql)
        
2860:     Ssql = "CREATE TABLE  DonatoriVolontariAttivita("

2880:     Ssql = Ssql & vbCrLf & " idAttivita int NOT NULL  IDENTITY(1,1) "

2900:     Ssql = Ssql & vbCrLf & " ,Tipo nvarchar (75)  NULL"

2920:     Ssql = Ssql & vbCrLf & " )"

2940:     cn_Synchro.Execute(Ssql)
        
2960:     Ssql = "CREATE TABLE  DonatoriVolontariRuolo("

2980:     Ssql = Ssql & vbCrLf & " idRuolo int NOT NULL  IDENTITY(1,1) "

3000:     Ssql = Ssql & vbCrLf & " ,Tipo nvarchar (75)  NULL"

3020:     Ssql = Ssql & vbCrLf & " )"

3040:     cn_Synchro.Execute(Ssql)
        
3060:     Ssql = "CREATE TABLE  Donazioni("

3080:     Ssql = Ssql & vbCrLf & " idAutonumber int NOT NULL  IDENTITY(1,1) "

3100:     Ssql = Ssql & vbCrLf & " ,idContatto int NOT NULL "

3120:     Ssql = Ssql & vbCrLf & " ,DataInizio smalldatetime NULL"

3140:     Ssql = Ssql & vbCrLf & " ,NumeroBeneficiari int NOT NULL  DEFAULT (0)"

3160:     Ssql = Ssql & vbCrLf & " ,Beneficiari nvarchar (255)  NULL"

3180:     Ssql = Ssql & vbCrLf & " ,idArea int NULL"

3200:     Ssql = Ssql & vbCrLf & " ,idStato int NULL"

3220:     Ssql = Ssql & vbCrLf & " ,Sospesa bit NOT NULL  DEFAULT (0)"

3240:     Ssql = Ssql & vbCrLf & " ,DataSospensione smalldatetime NULL"

3260:     Ssql = Ssql & vbCrLf & " ,idValuta int NOT NULL  DEFAULT ((1001))"

3280:     Ssql = Ssql & vbCrLf & " )"

3300:     cn_Synchro.Execute(Ssql)
        
3320:     Ssql = "CREATE TABLE  DonazioniAperte("

3340:     Ssql = Ssql & vbCrLf & " idAutonumber int NOT NULL  IDENTITY(1,1) "

3360:     Ssql = Ssql & vbCrLf & " ,idBeneficiario int NULL"

3380:     Ssql = Ssql & vbCrLf & " ,DataInizio smalldatetime NULL"

3400:     Ssql = Ssql & vbCrLf & " ,NumeroBeneficiari int NOT NULL  DEFAULT (0)"

3420:     Ssql = Ssql & vbCrLf & " ,Beneficiari nvarchar (255)  NULL"

3440:     Ssql = Ssql & vbCrLf & " ,idArea int NULL"

3460:     Ssql = Ssql & vbCrLf & " ,idStato int NULL"

3480:     Ssql = Ssql & vbCrLf & " ,idConto int NOT NULL  DEFAULT (0)"

3500:     Ssql = Ssql & vbCrLf & " ,idPeriodo int NOT NULL  DEFAULT (0)"

3520:     Ssql = Ssql & vbCrLf & " ,idSottotipo int NULL"

3540:     Ssql = Ssql & vbCrLf & " ,idSettore int NULL"

3560:     Ssql = Ssql & vbCrLf & " ,Sospesa bit NOT NULL  DEFAULT (0)"

3580:     Ssql = Ssql & vbCrLf & " ,DataSospensione smalldatetime NULL"

3600:     Ssql = Ssql & vbCrLf & " ,idprogetto int NOT NULL  DEFAULT (10000001)"

3620:     Ssql = Ssql & vbCrLf & " ,idCorrispondente int NULL"

3640:     Ssql = Ssql & vbCrLf & " ,idSponsor int NULL"

3660:     Ssql = Ssql & vbCrLf & " ,idContoSad int NULL"

3680:     Ssql = Ssql & vbCrLf & " ,idContoPartner int NULL"

3700:     Ssql = Ssql & vbCrLf & " ,idDestinatario int NULL"

3720:     Ssql = Ssql & vbCrLf & " ,idReferente int NULL"

3740:     Ssql = Ssql & vbCrLf & " ,DataBlocco smalldatetime NULL"

3760:     Ssql = Ssql & vbCrLf & " )"

3780:     cn_Synchro.Execute(Ssql)
        
3800:     Ssql = "CREATE TABLE  DonazioniAree("

3820:     Ssql = Ssql & vbCrLf & " idArea int NOT NULL  IDENTITY(1,1) "

3840:     Ssql = Ssql & vbCrLf & " ,Tipo nvarchar (75)  NULL"

3860:     Ssql = Ssql & vbCrLf & " )"

3880:     cn_Synchro.Execute(Ssql)
        
3900:     Ssql = "CREATE TABLE  DonazioniAreeTipi("

3920:     Ssql = Ssql & vbCrLf & " idSottoTipo int NOT NULL  IDENTITY(1,1) "

3940:     Ssql = Ssql & vbCrLf & " ,idTipo int NOT NULL "

3960:     Ssql = Ssql & vbCrLf & " ,Tipo nvarchar (75)  NULL"

3980:     Ssql = Ssql & vbCrLf & " )"

4000:     cn_Synchro.Execute(Ssql)
        
4020:     Ssql = "CREATE TABLE  DonazioniBeneficiari("

4040:     Ssql = Ssql & vbCrLf & " idAutonumber int NOT NULL  IDENTITY(1,1) "

4060:     Ssql = Ssql & vbCrLf & " ,IdContatto int NULL"

4080:     Ssql = Ssql & vbCrLf & " ,Madre nvarchar (75)  NULL"

4100:     Ssql = Ssql & vbCrLf & " ,Padre nvarchar (75)  NULL"

4120:     Ssql = Ssql & vbCrLf & " ,CondPadre nvarchar (75)  NULL"

4140:     Ssql = Ssql & vbCrLf & " ,CondMadre nvarchar (75)  NULL"

4160:     Ssql = Ssql & vbCrLf & " ,AffidatoA nvarchar (75)  NULL"

4180:     Ssql = Ssql & vbCrLf & " ,Fratelli int NOT NULL  DEFAULT (0)"

4200:     Ssql = Ssql & vbCrLf & " ,DataScheda smalldatetime NULL"

4220:     Ssql = Ssql & vbCrLf & " ,DataSospensione smalldatetime NULL"

4240:     Ssql = Ssql & vbCrLf & " ,Chiusa bit NOT NULL  DEFAULT (0)"

4260:     Ssql = Ssql & vbCrLf & " ,Sospesa bit NOT NULL  DEFAULT (0)"

4280:     Ssql = Ssql & vbCrLf & " ,CodiceScheda nvarchar (40)  NULL"

4300:     Ssql = Ssql & vbCrLf & " )"

4320:     cn_Synchro.Execute(Ssql)
        
4340:     Ssql = "CREATE TABLE  DonazioniDettagli("

4360:     Ssql = Ssql & vbCrLf & " idAutonumber int NOT NULL  IDENTITY(1,1) "

4380:     Ssql = Ssql & vbCrLf & " ,idDonazione int NOT NULL "

4400:     Ssql = Ssql & vbCrLf & " ,idorigine int NULL"

4420:     Ssql = Ssql & vbCrLf & " ,idSettore int NULL"

4440:     Ssql = Ssql & vbCrLf & " ,idcampagna int NULL"

4460:     Ssql = Ssql & vbCrLf & " ,idSottotipo int NULL"

4480:     Ssql = Ssql & vbCrLf & " ,DataCampagna smalldatetime NULL"

4500:     Ssql = Ssql & vbCrLf & " ,QuotaOng DECIMAL (18,2)  NOT NULL  DEFAULT (0)"

4520:     Ssql = Ssql & vbCrLf & " ,Importo Decimal (18,2) NOT NULL   DEFAULT (0)"

4540:     Ssql = Ssql & vbCrLf & " ,QuotaControparte DECIMAL (18,2)  NOT NULL  DEFAULT (0)"

4560:     Ssql = Ssql & vbCrLf & " ,idControparte int NULL"

4580:     Ssql = Ssql & vbCrLf & " )"

4600:     cn_Synchro.Execute(Ssql)
        
4620:     Ssql = "CREATE TABLE  DonazioniFlags("

4640:     Ssql = Ssql & vbCrLf & " idAutonumber int NOT NULL  IDENTITY(1,1) "

4660:     Ssql = Ssql & vbCrLf & " ,Descrizione nvarchar (50)  NULL"

4680:     Ssql = Ssql & vbCrLf & " )"

4700:     cn_Synchro.Execute(Ssql)
        
4720:     Ssql = "CREATE TABLE  DonazioniIncassi("

4740:     Ssql = Ssql & vbCrLf & " idAutonumber int NOT NULL  IDENTITY(1,1) "

4760:     Ssql = Ssql & vbCrLf & " ,idDonazione int NOT NULL  DEFAULT (0)"

4780:     Ssql = Ssql & vbCrLf & " ,idContatto int NULL"

4800:     Ssql = Ssql & vbCrLf & " ,iddonatore int NULL"

4820:     Ssql = Ssql & vbCrLf & " ,idConto int NULL"

4840:     Ssql = Ssql & vbCrLf & " ,idContoCp int NULL"

4860:     Ssql = Ssql & vbCrLf & " ,idProgetto int NULL"

4880:     Ssql = Ssql & vbCrLf & " ,Donazione Decimal (18,2) NULL "

4900:     Ssql = Ssql & vbCrLf & " ,DataDonazione smalldatetime NULL"

4920:     Ssql = Ssql & vbCrLf & " ,NumeroTransazione int NULL"

4940:     Ssql = Ssql & vbCrLf & " ,idsedecompetenza int NULL"

4960:     Ssql = Ssql & vbCrLf & " ,idsedeAmm int NULL"

4980:     Ssql = Ssql & vbCrLf & " ,idValuta int NULL"

5000:     Ssql = Ssql & vbCrLf & " ,idsede int NULL"

5020:     Ssql = Ssql & vbCrLf & " ,IdArea int NULL"

5040:     Ssql = Ssql & vbCrLf & " ,IdBeneficiario int NULL"

5060:     Ssql = Ssql & vbCrLf & " ,DataInizio smalldatetime NULL"

5080:     Ssql = Ssql & vbCrLf & " ,idDonazioneRicevuta int NOT NULL  DEFAULT (0)"

5100:     Ssql = Ssql & vbCrLf & " ,Sede DECIMAL (18,2)  NULL"

5120:     Ssql = Ssql & vbCrLf & " ,Controparte decimal (18,2)  NULL"

5140:     Ssql = Ssql & vbCrLf & " ,DataFine smalldatetime NULL"

5160:     Ssql = Ssql & vbCrLf & " ,Description nvarchar (60)  NULL"

5180:     Ssql = Ssql & vbCrLf & " ,idperiodo int NULL"

5200:     Ssql = Ssql & vbCrLf & " ,Dono DECIMAL (18,2)  NULL"

5220:     Ssql = Ssql & vbCrLf & " ,idContoOng int NULL"

5240:     Ssql = Ssql & vbCrLf & " ,idContoPartner int NULL"

5260:     Ssql = Ssql & vbCrLf & " ,idOrigeCompensazione int NULL"

5280:     Ssql = Ssql & vbCrLf & " ,DonazioneV DECIMAL (18,2)  NOT NULL  DEFAULT (0)"

5300:     Ssql = Ssql & vbCrLf & " ,DonoV DECIMAL (18,2)  NOT NULL  DEFAULT (0)"

5320:     Ssql = Ssql & vbCrLf & " ,SedeV DECIMAL (18,2)  NOT NULL  DEFAULT (0)"

5340:     Ssql = Ssql & vbCrLf & " ,ControparteV DECIMAL (18,2)  NOT NULL  DEFAULT (0)"

5360:     Ssql = Ssql & vbCrLf & " ,DataReport smalldatetime NULL"

5380:     Ssql = Ssql & vbCrLf & " ,Ref_Nr nvarchar (50)  NULL"

5400:     Ssql = Ssql & vbCrLf & " ,NrRicevuta decimal (10,0)  NULL"

5420:     Ssql = Ssql & vbCrLf & " )"

5440:     cn_Synchro.Execute(Ssql)
        
5460:     Ssql = "CREATE TABLE  DonazioniInviate("

5480:     Ssql = Ssql & vbCrLf & " idAutonumber int NOT NULL  IDENTITY(1,1) "

5500:     Ssql = Ssql & vbCrLf & " ,idDonazione int NOT NULL "

5520:     Ssql = Ssql & vbCrLf & " ,idContatto int NOT NULL "

5540:     Ssql = Ssql & vbCrLf & " ,idBanca int NOT NULL "

5560:     Ssql = Ssql & vbCrLf & " ,Donazione Decimal (18,2) NOT NULL   DEFAULT (0)"

5580:     Ssql = Ssql & vbCrLf & " ,NumeroTransazione int NULL"

5600:     Ssql = Ssql & vbCrLf & " ,idsede int NULL"

5620:     Ssql = Ssql & vbCrLf & " ,DataTrasferimento smalldatetime NULL"

5640:     Ssql = Ssql & vbCrLf & " ,idConto int NULL"

5660:     Ssql = Ssql & vbCrLf & " ,DataInizio smalldatetime NULL"

5680:     Ssql = Ssql & vbCrLf & " ,Emetti bit NOT NULL  DEFAULT (0)"

5700:     Ssql = Ssql & vbCrLf & " ,DataFine smalldatetime NULL"

5720:     Ssql = Ssql & vbCrLf & " ,idCorrispondente int NULL"

5740:     Ssql = Ssql & vbCrLf & " ,idDistinta int NOT NULL  DEFAULT (0)"

5760:     Ssql = Ssql & vbCrLf & " ,Dono DECIMAL (18,2)  NULL"

5780:     Ssql = Ssql & vbCrLf & " ,idrigaincasso int NOT NULL  DEFAULT (0)"

5800:     Ssql = Ssql & vbCrLf & " )"

5820:     cn_Synchro.Execute(Ssql)
        
5840:     Ssql = "CREATE TABLE  DonazioniRicevute("

5860:     Ssql = Ssql & vbCrLf & " idAutonumber int NOT NULL  IDENTITY(1,1) "

5880:     Ssql = Ssql & vbCrLf & " ,idDonazione int NOT NULL "

5900:     Ssql = Ssql & vbCrLf & " ,idContatto int NOT NULL "

5920:     Ssql = Ssql & vbCrLf & " ,Donazione Decimal (18,2) NOT NULL   DEFAULT (0)"

5940:     Ssql = Ssql & vbCrLf & " ,NumeroTransazione int NULL"

5960:     Ssql = Ssql & vbCrLf & " ,idsede int NULL"

5980:     Ssql = Ssql & vbCrLf & " ,DataDonazione smalldatetime NULL"

6000:     Ssql = Ssql & vbCrLf & " ,Sospesa bit NOT NULL  DEFAULT (0)"

6020:     Ssql = Ssql & vbCrLf & " ,DataSospensione smalldatetime NULL"

6040:     Ssql = Ssql & vbCrLf & " ,idPeriodo int NOT NULL  DEFAULT (0)"

6060:     Ssql = Ssql & vbCrLf & " ,idBeneficiario int NOT NULL  DEFAULT (0)"

6080:     Ssql = Ssql & vbCrLf & " ,idConto int NULL"

6100:     Ssql = Ssql & vbCrLf & " ,QuotaControparte DECIMAL (18,2)  NOT NULL  DEFAULT (0)"

6120:     Ssql = Ssql & vbCrLf & " ,idControparte int NULL"

6140:     Ssql = Ssql & vbCrLf & " ,idContoInvii int NULL"

6160:     Ssql = Ssql & vbCrLf & " ,note nvarchar (4000)  NULL"

6180:     Ssql = Ssql & vbCrLf & " ,idValuta int NOT NULL  DEFAULT ((1001))"

6200: 'attenzione il campo onhold è presente nella donazione ricevuta ma non in quella da dettaglio delle singole donazioni
6201: 'il campo e utilizzato solo in alcune ricerche
6202:     Ssql = Ssql & vbCrLf & " ,OnHold bit Not NULL"
6220:     Ssql = Ssql & vbCrLf & " ,DataBlocco smalldatetime NULL"
6240:     Ssql = Ssql & vbCrLf & " )"

6260:     cn_Synchro.Execute(Ssql)
        
6280:     Ssql = "CREATE TABLE  DonazioniRicevuteBenefattori("

6300:     Ssql = Ssql & vbCrLf & " idAutonumber int NOT NULL  IDENTITY(1,1) "

6320:     Ssql = Ssql & vbCrLf & " ,idDonazione int NULL"

6340:     Ssql = Ssql & vbCrLf & " ,idContatto int NOT NULL "

6360:     Ssql = Ssql & vbCrLf & " ,DataDonazione smalldatetime NULL"

6380:     Ssql = Ssql & vbCrLf & " )"

6400:     cn_Synchro.Execute(Ssql)
        
6420:     Ssql = "CREATE TABLE  DonazioniSponsorizzazioni("

6440:     Ssql = Ssql & vbCrLf & " idAutonumber int NOT NULL  IDENTITY(1,1) "

6460:     Ssql = Ssql & vbCrLf & " ,idDonazione int NOT NULL  DEFAULT (0)"

6480:     Ssql = Ssql & vbCrLf & " ,idSponsor int NULL"

6500:     Ssql = Ssql & vbCrLf & " ,iddonatore int NULL"

6520:     Ssql = Ssql & vbCrLf & " )"

6540:     cn_Synchro.Execute(Ssql)
        
6560:     Ssql = "CREATE TABLE  DonazioniTipi("

6580:     Ssql = Ssql & vbCrLf & " idTipo int NOT NULL  IDENTITY(1,1) "

6600:     Ssql = Ssql & vbCrLf & " ,Tipo nvarchar (75)  NULL"

6620:     Ssql = Ssql & vbCrLf & " )"

6640:     cn_Synchro.Execute(Ssql)
        
6660:     Ssql = " CREATE TABLE [DonazioniBeneficiariInfo]("
        
6680:     Ssql = Ssql & vbCrLf & "[Id] [int] IDENTITY(1,1) NOT NULL,"
6700:     Ssql = Ssql & vbCrLf & "[IdContatto] [int] NOT NULL,"
6720:     Ssql = Ssql & vbCrLf & "[Data] [smalldatetime] NULL,"
6740:     Ssql = Ssql & vbCrLf & "[Tipo] [nvarchar](50) NULL,"
6760:     Ssql = Ssql & vbCrLf & "[Descrizione] [nvarchar](250) NULL,"
6780:     Ssql = Ssql & vbCrLf & "[Flag] [bit] NOT NULL DEFAULT ((0))"
6800:     Ssql = Ssql & vbCrLf & ") ON [PRIMARY]"
6820:     cn_Synchro.Execute(Ssql)


6840:     Ssql = " CREATE TABLE [DonazioniDonatoriInfo]("
        
6860:     Ssql = Ssql & vbCrLf & "[Id] [int] IDENTITY(1,1) NOT NULL,"
6880:     Ssql = Ssql & vbCrLf & "[IdContatto] [int] NOT NULL,"
6900:     Ssql = Ssql & vbCrLf & "[Data] [smalldatetime] NULL,"
6920:     Ssql = Ssql & vbCrLf & "[Tipo] [nvarchar](50) NULL,"
6940:     Ssql = Ssql & vbCrLf & "[Descrizione] [nvarchar](250) NULL,"
6960:     Ssql = Ssql & vbCrLf & "[Flag] [bit] NOT NULL DEFAULT ((0))"
6980:     Ssql = Ssql & vbCrLf & ") ON [PRIMARY]"
7000:     cn_Synchro.Execute(Ssql)

7020:     Ssql = " CREATE TABLE [DonazioniImages]("
        
7040:     Ssql = Ssql & vbCrLf & "[Id] [int] IDENTITY(1,1) NOT NULL,"
7060:     Ssql = Ssql & vbCrLf & "[IdContatto] [int] NOT NULL,"
7080:     Ssql = Ssql & vbCrLf & "[Data] [smalldatetime] NULL,"
7090:     Ssql = Ssql & vbCrLf & "[Immagine] [image] NULL"
7100:     Ssql = Ssql & vbCrLf & ") ON [PRIMARY] TEXTIMAGE_ON [PRIMARY]"
7120:     cn_Synchro.Execute(Ssql)

7140:     Ssql = " CREATE TABLE [DonazioniInfo]("
        
7160:     Ssql = Ssql & vbCrLf & "[Id] [int] IDENTITY(1,1) NOT NULL,"
7180:     Ssql = Ssql & vbCrLf & "[IdContatto] [int] NOT NULL,"
7200:     Ssql = Ssql & vbCrLf & "[Data] [smalldatetime] NULL,"
7220:     Ssql = Ssql & vbCrLf & "[Tipo] [nvarchar](50) NULL,"
7240:     Ssql = Ssql & vbCrLf & "[Descrizione] [nvarchar](250) NULL,"
7260:     Ssql = Ssql & vbCrLf & "[Flag] [bit] NOT NULL DEFAULT ((0))"
7280:     Ssql = Ssql & vbCrLf & ") ON [PRIMARY]"
7300:     cn_Synchro.Execute(Ssql)

7320:     Exit Sub
' This handler is reached only through On Error, because Exit Sub ends a successful run before it.
' It shows Err.Description, then gives SalvaInTxtComando the statement that failed. Resume Next
' continues at the line after the one that raised the error. After a failed Execute, that is the
' next CREATE TABLE assignment; after the last Execute, it is Exit Sub. On Error GoTo Errore stays
' in force after resuming, so any later failure also comes back here.
Errore:
7360:     MsgBox(Err.Description)
7380:     SalvaInTxtComando(Ssql)
7390:     Resume Next
    End Sub

End Module
