' Builds primary keys and single-column lookup indexes across the application's database tables
' through one routine, AggiungiClustered, which first calls AddKey once per table with a table
' name and a column name, then calls Add_Index once per table and column. Neither helper's result
' is read here, so the routine's only output is whatever those calls leave in the database. Under
' the routine's error rule the entries form a flat list in which each one succeeds or fails on its
' own. The one order the code fixes is that every key call runs before any index call. As members
' of a Module, the routine and the helpers it calls are reached without qualification.
Partial Module AggiungiKeys
    ''' <summary>
    ''' Puts a primary key on each listed table, then adds lookup indexes. Every call stands alone,
    ''' so a table or column missing from this database does not stop the calls after it. The same
    ''' holds for a key or index that cannot be created. Whatever AddKey or Add_Index does when the
    ''' key or index already exists, an error from that call does not end the run.
    ''' </summary>
    Public Sub AggiungiClustered()


        ' From here on every error is non-fatal. If AddKey or Add_Index raises one, execution
        ' resumes at the next statement. This includes an exception thrown inside the called
        ' routine and not handled there. Nothing reads Err afterwards, so a failed call leaves no
        ' trace here and the method still returns normally. Any statement added to this method
        ' later is covered by the same rule, and its errors will be passed over silently too.
        On Error Resume Next
        ' Primary keys come first, one call per table, each naming that table's own key column.
        ' The spelling differs from table to table (idAutoNumber, IdDebito, IDTransazione,
        ' IdBustaPaga and so on). A table can hold only one primary key, so each table appears
        ' once in this list. A second call for the same table with another column could not
        ' succeed. If the named column holds duplicate or null values, the key cannot be built,
        ' and that table is simply left without one.
        AddKey("AbilitazioneAccessi", "idAutoNumber")
        ' Column names go through exactly as written, and the same kind of column is spelled with
        ' different letter case from table to table: idAutoNumber above, IdAutonumber here,
        ' idAutonumber next. Whether those spellings reach the same column depends on how the
        ' database matches column names, the same question the later comments raise for table
        ' names.
        AddKey("Acquisti", "IdAutonumber")
        AddKey("AcquistiPagamenti", "idAutonumber")
        ' AltriDebiti is keyed on IdDebito, while AltriDebitiPagamenti and AltriPagamenti are
        ' keyed on a plain ID. The tables in this group do not share a key column name, and no
        ' index call below adds IdDebito to either payments table.
        AddKey("AltriDebiti", "IdDebito")
        AddKey("AltriDebitiPagamenti", "ID")
        AddKey("AltriPagamenti", "ID")
        AddKey("AreaBilOng", "idAutonumber")
        AddKey("AreaBilProgetti", "idAutonumber")
        AddKey("AreeGeografiche", "IdAutonumber")
        AddKey("AreeGeograficheSede", "idAutonumber")
        AddKey("AreeProgetti", "IdAutonumber")
        AddKey("AreeStati", "IdAutonumber")
        ' Banca, banche and BancheSedi are each keyed on a column spelled IDBanca or idBanca.
        ' Banca and banche differ in letters and not only in case, so they stay two separate
        ' tables even where names match without regard to case, and both calls run.
        AddKey("Banca", "IDBanca")
        AddKey("banche", "idBanca")
        AddKey("BancheSedi", "idBanca")
        AddKey("baseconti", "ID")
        AddKey("beneficiari", "Idbeneficiari")
        ' bilanciomastri is keyed on IDTipoConto, so the key can be built only where no two of its
        ' rows share an IDTipoConto value. The same column name is indexed, not keyed, on
        ' BilancioRiassunto, BilancioRiassuntoMcs, conti and tipi_di_conto further down.
        AddKey("bilanciomastri", "IDTipoConto")
        AddKey("BilancioRiassunto", "ID")
        AddKey("BilancioRiassuntoDettagliato", "ID")
        AddKey("BilancioRiassuntoMcs", "ID")
        AddKey("BilancioRiassuntoMcsDettagliato", "ID")
        AddKey("BilancioSezioniContra", "ID")
        AddKey("BolleDettaglio", "idAutonumber")
        AddKey("BolleIntestazione", "idAutonumber")
        AddKey("BollePiede", "idAutonumber")
        ' BudgetMensili is keyed on IDDebito, and BudgetPagamenti gets an index on IdDebito below,
        ' so a match between the two on that column name has the key on one side and an index on
        ' the other. BudgetVenditeMensili and BudgetVenditeIncassi further on are paired the same
        ' way.
        AddKey("BudgetMensili", "IDDebito")
        AddKey("BudgetOng", "ID")
        AddKey("BudgetPagamenti", "ID")
        AddKey("BudgetRiepilogo", "idAutonumber")
        AddKey("BudgetsAttività", "IdAutonumber")
        AddKey("BudgetsCoFinanziati", "IdAutonumber")
        AddKey("BudgetsCoFinanziatori", "IdAutonumber")
        AddKey("BudgetsMae", "IdAutonumber")
        AddKey("BudgetsMaeQuote", "IdAutonumber")
        AddKey("BudgetVenditeIncassi", "ID")
        AddKey("BudgetVenditeMensili", "IDDebito")
        AddKey("bustedettaglio", "id")
        AddKey("BustePagaIrpef", "IdAutonumber")
        AddKey("BustePagaLocoLocalCharges", "IdAutonumber")
        AddKey("BustePagaStandard", "id")
        ' bustetesta is keyed on IdBustaPaga, not on IdBusta. IdBusta gets its own index further
        ' down, and bustedettaglio, BustePagaIrpef and BusteTestaPagamento each index a column of
        ' that name, so matches among these tables run through indexes rather than through this
        ' key.
        AddKey("bustetesta", "IdBustaPaga")
        AddKey("BusteTestaPagamento", "id")
        AddKey("CalcoloForfait", "ID")
        AddKey("cambi", "ID")
        AddKey("CambiDiretti", "ID")
        AddKey("CambiFissi", "ID")
        AddKey("CambiInfoEuro", "idAutoNumber")
        AddKey("CambiUic", "IdAutonumber")
        AddKey("CambiUn", "ID")
        AddKey("cashbalance", "IdAutoNumber")
        AddKey("Cespiti", "IDAutonumber")
        AddKey("CespitiAmmortamenti", "IDAutonumber")
        AddKey("CespitiGareOfferte", "IDAutonumber")
        AddKey("CespitiOfferte", "IDAutonumber")
        AddKey("chiamate", "IDChiamata")
        AddKey("ClientiAnticipoFatture", "ID")
        ' ClientiCrediti is keyed on IdDebito. ClientiIncassi and ClientiRateIncassi both index
        ' IdDebito further down, so a row in either can be matched to ClientiCrediti with an index
        ' on one side and the key on the other.
        AddKey("ClientiCrediti", "IdDebito")
        AddKey("ClientiFattureAnticipate", "IdAutonumber")
        AddKey("ClientiImpegniContatore", "IDAutonumber")
        AddKey("ClientiImpegniProgetti", "IDAutonumber")
        AddKey("ClientiImpegniProgettiTesta", "IDAutonumber")
        AddKey("ClientiImpegniSpesi", "IDAutonumber")
        AddKey("ClientiIncassi", "ID")
        AddKey("ClientiRateIncassi", "ID")
        AddKey("ClientiRiba", "ID")
        AddKey("ClientiRibaEmesse", "IdAutonumber")
        AddKey("CodiceRegione", "IdRegione")
        AddKey("CodiciTrattPercipienti", "idautonumber")
        AddKey("CodiciTrattPrevidenza", "idautonumber")
        AddKey("comuni", "IdAutoNumber")
        AddKey("CondizioniPagamento", "IDPagamento")
        AddKey("CondizioniPagamentoDecorrenza", "IDDecorrenza")
        AddKey("CondizioniPagamentoTipoIncasso", "IdTipoRimessa")
        AddKey("contatoreND", "Id")
        AddKey("contatorepd", "Id")
        AddKey("Contatti", "IdAutoNumber")
        ' contattidaelenco is keyed on IDFunzione, not on IDContatto, so once its key exists each
        ' IDFunzione value can sit in at most one of its rows. IDContatto on that table only gets
        ' an index below, and funzione is also keyed on IdFunzione.
        AddKey("contattidaelenco", "IDFunzione")
        AddKey("contattiIndAmm", "IdAutoNumber")
        AddKey("contattiIndSped", "IdAutoNumber")
        AddKey("contattiRinnovi", "IdAutoNumber")
        AddKey("ContattiSedi", "idAutonumber")
        AddKey("conti", "IdAutoNumber")
        AddKey("ContiTitoli", "ID")
        AddKey("ContiBadge", "idAutonumber")
        AddKey("ContiDipendenze", "IDAutonumber")
        AddKey("ContiForfait", "IDAutonumber")
        AddKey("ContiIrap", "IdAutonumber")
        AddKey("ContiOneriStruttura", "Id")
        AddKey("contributi", "idContributo")
        AddKey("ControlloProceduraAcquisti", "IdAutonumber")
        AddKey("countryrapresentative", "IdAutoNumber")
        AddKey("CoverList", "Id")
        AddKey("DateBilancio", "Id")
        AddKey("datereport", "IdAutoNumber")
        AddKey("DatiAzienda", "ID")
        AddKey("DatiGenerali", "ID")
        AddKey("DipAnagrafica", "IdAutonumber")
        AddKey("DipBudget", "IdAutonumber")
        AddKey("DipCartellini", "IdAutonumber")
        AddKey("DipCcnl", "IdAutonumber")
        AddKey("DipCenco", "IdAutonumber")
        AddKey("DipContratti", "IdAutonumber")
        AddKey("DipGiornilavoro", "IdAutonumber")
        AddKey("DipOrariLavoro", "IdAutonumber")
        AddKey("DipTipo", "IdAutonumber")
        AddKey("directorysede", "IdAutoNumber")
        AddKey("dizionario", "IdAutoNumber")
        AddKey("ElaborazioniBilanci", "Id")
        AddKey("Elencocoordinamenti", "idAutonumber")
        ' ElencoFiles and ElencoFilesScadenze are both keyed on IdTabella. The two calls do not
        ' depend on each other, so one of them can succeed where the other fails.
        AddKey("ElencoFiles", "IdTabella")
        AddKey("ElencoFilesScadenze", "IdTabella")
        AddKey("ElencoFondi", "idAutonumber")
        AddKey("elencoreports", "IdAutoNumber")
        AddKey("elencosedi", "IdSede")
        AddKey("ElencoSediDipendenze", "idDipendenze")
        AddKey("ElencoTabelle", "IDAutonumber")
        AddKey("ElencoTabelleInstallazione", "IDAutonumber")
        AddKey("F24Debiti", "ID")
        AddKey("F24Gruppi", "IdGruppoF24")
        AddKey("F24Riclassifica", "ID")
        AddKey("fatturaDescrizone", "idAutonumber")
        AddKey("FatturaDettaglio", "idAutonumber")
        AddKey("FatturaIntestazione", "idAutonumber")
        AddKey("FatturaPiede", "idAutonumber")
        AddKey("FattureTipi", "IdAutoNumber")
        ' finanziatore is keyed on IdFinanziatoreComodo, while idFinanziatore on the same table
        ' only gets an index further down. progetti, progettiarchivio and tipi_di_conto index a
        ' column of that same name.
        AddKey("finanziatore", "IdFinanziatoreComodo")
        AddKey("FlagFatto", "ID")
        AddKey("FornitoriAcquisti", "IdDebito")
        AddKey("FornitoriAcquistiPagamenti", "ID")
        AddKey("FornitoriDebiti", "IdDebito")
        AddKey("FornitoriEmettiPagamenti", "IdAutonumber")
        AddKey("FornitoriPagamenti", "ID")
        AddKey("FornitoriPreparaPagamenti", "IdAutonumber")
        AddKey("FornitoriRatePagamenti", "ID")
        AddKey("funzione", "IdFunzione")
        AddKey("gruppicoge", "idAutonumber")
        AddKey("GruppiCogeRiclCee", "IDAutonumber")
        AddKey("GruppiCogeRiclCeeNew", "IDAutonumber")
        AddKey("indirizzomail", "IdAutoNumber")
        AddKey("info_amministrative", "idInfoAmministrative")
        AddKey("IvaAliquotaStandard", "IdAutoNumber")
        AddKey("IvaSezionale", "IdAutoNumber")
        AddKey("IvaSezionaliSigle", "IdAutonumber")
        AddKey("IvaTabellaContiUtili", "IdAutonumber")
        AddKey("IvaTipoTrattamento", "IdAutoNumber")
        AddKey("IvaTraCorrispettivi", "IdAutoNumber")
        AddKey("IvaTrattamento", "IdAutoNumber")
        AddKey("Lettera", "IdAutonumber")
        AddKey("LggProgetto", "IdAutonumber")
        AddKey("link_programma", "id")
        AddKey("LiquidazioneIva", "idAutonumber")
        AddKey("Lotti", "idAutonumber")
        AddKey("LottiDettaglio", "idAutonumber")
        ' macroconticoge and, further on, OrdineBilancio are both keyed on IDMacro. That column
        ' name is indexed on gruppicoge, GruppiCogeRiclCee and GruppiCogeRiclCeeNew, and
        ' macroconticoge later also gains an index on IdMacroEts.
        AddKey("macroconticoge", "IDMacro")
        AddKey("Mutui", "Id")
        AddKey("MutuiRate", "IdAutonumber")
        AddKey("MutuiTipi", "IdAutoNumber")
        AddKey("NaturaServizi", "idAutonumber")
        AddKey("NotaDescrizone", "idAutonumber")
        AddKey("NotaDettaglio", "idAutonumber")
        AddKey("NotaIntestazione", "idAutonumber")
        AddKey("NoteDiDebito", "idAutoNumber")
        AddKey("OrdineBilancio", "IDMacro")
        AddKey("OrdineDettaglio", "idAutonumber")
        AddKey("ordineIntestazione", "idAutonumber")
        AddKey("OrdinePiede", "idAutonumber")
        AddKey("ParametriValoriStorici", "ID")
        ' Partitadoppia and several of its variants below are keyed on IDTransazione.
        ' PartitaDoppiaRipartizioni and partitadoppiaCollegate use IDAutonumber, and
        ' partitadoppiaMae uses IdAutonumber.
        AddKey("Partitadoppia", "IDTransazione")
        AddKey("partitadoppiaCollegate", "IDAutonumber")
        AddKey("PartitaDoppiaDiffCambi", "IDTransazione")
        AddKey("PartitaDoppiaDiffCambiEco", "IDTransazione")
        AddKey("partitadoppiaExtra", "IDTransazione")
        AddKey("partitadoppiaFiFo", "IDTransazione")
        AddKey("partitadoppiaIntra", "IDTransazione")
        AddKey("partitadoppiaMae", "IdAutonumber")
        AddKey("PartitaDoppiaRipartizioni", "IDAutonumber")
        AddKey("PartitaDoppiaValuta", "IDTransazione")
        AddKey("PAut", "idAutonumber")
        AddKey("PAutLiquidity", "idAutonumber")
        AddKey("PAutPendingPayments", "idAutonumber")
        AddKey("PAutRequests", "idAutonumber")
        AddKey("PercipientiDettaglio", "id")
        AddKey("PercipientiIrpef", "IdAutonumber")
        ' PercipientiTesta is keyed on IdPercipientiPaga, whereas IdPercipienti on the same table
        ' is only indexed. PercipientiDettaglio, PercipientiIrpef and PercipientiTestaPagamento
        ' index IdPercipienti too.
        AddKey("PercipientiTesta", "IdPercipientiPaga")
        AddKey("PercipientiTestaPagamento", "id")
        ' Personale is keyed on idPersona. PersonaleAcconti and Personaledettagli each index a
        ' column named Idpersona below, while their own keys are on idAutoNumber.
        AddKey("Personale", "idPersona")
        AddKey("PersonaleAcconti", "idAutoNumber")
        AddKey("Personaledettagli", "idAutoNumber")
        AddKey("PortafoglioCrediti", "ID")
        AddKey("PortafoglioDisponibile", "ID")
        AddKey("PortafoglioSbf", "ID")
        AddKey("Previsionale", "IdAutoNumber")
        AddKey("PrevisionaleAnno", "IdAutoNumber")
        AddKey("PrevisionaleDebiti", "IdAutoNumber")
        AddKey("progetti", "IdAutoNumber")
        AddKey("progettiarchivio", "ID")
        AddKey("ProgettiAttività", "IdAutonumber")
        AddKey("ProgettiDettaglioAttività", "IdAutoNumber")
        AddKey("ProgettiDettaglioImmobilizzi", "IdAutoNumber")
        AddKey("ProgettiDettaglioImmobilizziPagamenti", "ID")
        AddKey("ProgettiDettaglioRecuperi", "IDAutonumber")
        AddKey("ProgettiDipendenze", "IDAutonumber")
        AddKey("progettiLotti", "Id")
        AddKey("ProgettiProposta_AttivitàBudget", "IdAutonumber")
        AddKey("Progettiproposte", "IdAutoNumber")
        AddKey("ProgettiProposte_1ObiettivoGenerale", "IdAutonumber")
        AddKey("ProgettiProposte_2ObiettivoSpecifico", "IdAutonumber")
        AddKey("ProgettiProposte_Attività", "IdAutonumber")
        AddKey("ProgettiProposte_AttivitàDettaglio", "IdAutoNumber")
        AddKey("Progettiproposte_beneficiari", "Idautonumber")
        AddKey("ProgettiProposte_CondizioniEsterne", "idAutonumber")
        AddKey("ProgettiProposte_Conti", "IdAutoNumber")
        AddKey("Progettiproposte_contributi", "idAutoNumber")
        AddKey("Progettiproposte_datereport", "idAutoNumber")
        AddKey("ProgettiProposte_FontiVerifica", "idAutonumber")
        AddKey("ProgettiProposte_Indicatori", "idAutonumber")
        AddKey("Progettiproposte_info_amministrative", "idAutoNumber")
        AddKey("Progettiproposte_personale", "idAutoNumber")
        AddKey("ProgettiProposte_RisultatiAttesi", "IdAutoNumber")
        AddKey("Progettiproposte_teamprogetti", "idAutoNumber")
        AddKey("ProgettiReports", "IDAutonumber")
        AddKey("ProgettiSedi", "idAutonumber")
        AddKey("progettiServizi", "Id")
        AddKey("progettitermine", "IdAutoNumber")
        AddKey("ProgettiTermineHq", "IdAutoNumber")
        AddKey("ProgettiTitoli", "idAutonumber")
        AddKey("ProgettiTransfers", "IDAutonumber")
        AddKey("ProjectFlussi", "ID")
        AddKey("ProjectManagement", "ID")
        AddKey("ProventiForfait", "IdAutonumber")
        AddKey("ProventiPartners", "IdAutonumber")
        AddKey("ProventiRicavi", "IdAutonumber")
        AddKey("RibaDistinte", "IdAutonumber")
        AddKey("RibaInsolute", "IDautonumber")
        ' risorse is keyed on IDFornitore. That column name is indexed on the Fornitori tables
        ' and, spelled IdFornitore, on several Clienti tables and on ControlloProceduraAcquisti.
        AddKey("risorse", "IDFornitore")
        AddKey("ruoloong", "IdRuolo")
        AddKey("Scadenze", "ID")
        AddKey("ScadenziarioChiuso", "IDAutonumber")
        AddKey("settore", "idAutoNumber")
        ' settore and settori differ in letters, so they are separate tables. settore is keyed on
        ' idAutoNumber and settori on idSettore, and sottosettori later indexes IdSettore.
        AddKey("settori", "idSettore")
        AddKey("sottosettori", "IdSottoTipo")
        AddKey("StagionalitàMesi", "ID")
        AddKey("StampaIva", "ID")
        AddKey("StampaLgg", "ID")
        AddKey("stati", "IdStato")
        AddKey("StoriaMailing", "IdAutonumber")
        AddKey("StoriaSynchro", "ID")
        AddKey("SubItemUn", "idAutonumber")
        AddKey("TabellaContiUtiliFlag", "Id")
        AddKey("TabellaMae", "idautonumber")
        AddKey("TabellaUn", "idautonumber")
        AddKey("tabellecontatori", "Id")
        AddKey("teamprogetti", "IdTeam")
        AddKey("tipi_di_conto", "idautonumber")
        AddKey("tipilistino", "idautonumber")
        AddKey("tipo_infoamministrative", "IdTipoInfoAmm")
        AddKey("Transfershq", "IdAutoNumber")
        AddKey("UnMastro", "idAutonumber")
        AddKey("UnSettore", "idAutonumber")
        AddKey("UnSubItem", "idAutonumber")
        AddKey("Utile", "idautonumber")
        AddKey("valute", "IdAutoNumber")
        AddKey("valuteLoco", "IdAutoNumber")
        ' ZoneGeografiche is the last table keyed here, and no index call below names it.
        AddKey("ZoneGeografiche", "idAutonumber")

        ' Add_Index
        Add_Index("Acquisti", "DataReport")

        ' Acquisti receives thirteen index calls in a row, DataReport above and this one among
        ' them. Each call passes a single column, so no call builds an index over a pair such as
        ' IdSede with DataTransazione.
        Add_Index("Acquisti", "DataTransazione")

        ' Acquisti is keyed on IdAutonumber, so IdAcquisto gets an ordinary index here and is not
        ' the table's key column.
        Add_Index("Acquisti", "IdAcquisto")

        Add_Index("Acquisti", "IDContatto")

        Add_Index("Acquisti", "IDConto")

        Add_Index("Acquisti", "IdContoIva")

        Add_Index("Acquisti", "IdProgetto")

        Add_Index("Acquisti", "IdProgettoAdmin")

        Add_Index("Acquisti", "IdSede")

        Add_Index("Acquisti", "IdSedeAmm")

        Add_Index("Acquisti", "IdSedeLocale")

        Add_Index("Acquisti", "IdValuta")

        Add_Index("Acquisti", "NumeroTransazione")

        Add_Index("AcquistiPagamenti", "Datapagamento")

        Add_Index("AcquistiPagamenti", "DataReport")

        ' IdAcquisto is indexed both here and on Acquisti. A lookup that matches rows of the two
        ' tables on that column has an index on either side.
        Add_Index("AcquistiPagamenti", "IdAcquisto")

        Add_Index("AcquistiPagamenti", "IDConto")

        Add_Index("AcquistiPagamenti", "idprogettorendiconto")

        Add_Index("AcquistiPagamenti", "idsede")

        Add_Index("AcquistiPagamenti", "IdSedeAmm")

        Add_Index("AcquistiPagamenti", "idValuta")

        Add_Index("AcquistiPagamenti", "numerotransazione")

        ' AreaBilOng and AreaBilProgetti both index IdAreaBil here, and each gets a second index
        ' on IdAreaEts near the end of the method, so the two tables receive matching indexes in
        ' two separate places.
        Add_Index("AreaBilOng", "IdConto")

        Add_Index("AreaBilOng", "IdAreaBil")

        Add_Index("AreaBilProgetti", "IdAreaBil")

        Add_Index("AreaBilProgetti", "Idprogetto")

        ' No AddKey call names AreeBilanci, so an index on IdAreaBil is all this method asks of
        ' that table.
        Add_Index("AreeBilanci", "IdAreaBil")

        Add_Index("AreeGeografiche", "IdAreaGeo")

        Add_Index("AreeGeografiche", "IdSede")

        Add_Index("AreeGeografiche", "IdSedePrincipale")

        Add_Index("AreeGeograficheSede", "DataInvio")

        Add_Index("AreeGeograficheSede", "IdAreaGeo")

        Add_Index("AreeGeograficheSede", "IdSede")

        Add_Index("AreeStati", "Idsede")

        Add_Index("AreeStati", "IdStato")

        ' banche indexes IDConto and idProgetto. BancheSedi indexes the same two columns and adds
        ' IDSede and IDValuta.
        Add_Index("banche", "IDConto")

        Add_Index("banche", "idProgetto")

        Add_Index("BancheSedi", "IDConto")

        Add_Index("BancheSedi", "IDProgetto")

        Add_Index("BancheSedi", "IDSede")

        Add_Index("BancheSedi", "IDValuta")

        Add_Index("beneficiari", "idProgetto")

        ' bilanciomastri is keyed on IDTipoConto above, and IdMacro is its only index call.
        Add_Index("bilanciomastri", "IdMacro")

        Add_Index("BilancioRiassunto", "IDContatto")

        Add_Index("BilancioRiassunto", "IdGruppoCoge")

        Add_Index("BilancioRiassunto", "idprogettoRendiconto")

        Add_Index("BilancioRiassunto", "IdSedeAmm")

        Add_Index("BilancioRiassunto", "idSedeCompetenza")

        Add_Index("BilancioRiassunto", "IDTipoConto")

        ' BilancioRiassuntoDettagliato shares five indexed columns with BilancioRiassunto:
        ' IDContatto, IdGruppoCoge, idprogettoRendiconto, IdSedeAmm and idSedeCompetenza. It adds
        ' idareabil, IdConto and IdValuta, but it has no IDTipoConto index.
        Add_Index("BilancioRiassuntoDettagliato", "idareabil")

        Add_Index("BilancioRiassuntoDettagliato", "IDContatto")

        Add_Index("BilancioRiassuntoDettagliato", "IdConto")

        Add_Index("BilancioRiassuntoDettagliato", "IdGruppoCoge")

        Add_Index("BilancioRiassuntoDettagliato", "idprogettoRendiconto")

        Add_Index("BilancioRiassuntoDettagliato", "IdSedeAmm")

        Add_Index("BilancioRiassuntoDettagliato", "idSedeCompetenza")

        Add_Index("BilancioRiassuntoDettagliato", "IdValuta")

        ' The Mcs pair mirrors the two tables above with small differences. BilancioRiassuntoMcs
        ' also indexes IdValuta, and BilancioRiassuntoMcsDettagliato has no idareabil index.
        Add_Index("BilancioRiassuntoMcs", "IDContatto")

        Add_Index("BilancioRiassuntoMcs", "IdGruppoCoge")

        Add_Index("BilancioRiassuntoMcs", "idprogettoRendiconto")

        Add_Index("BilancioRiassuntoMcs", "IdSedeAmm")

        Add_Index("BilancioRiassuntoMcs", "idSedeCompetenza")

        Add_Index("BilancioRiassuntoMcs", "IDTipoConto")

        Add_Index("BilancioRiassuntoMcs", "IdValuta")

        Add_Index("BilancioRiassuntoMcsDettagliato", "IDContatto")

        Add_Index("BilancioRiassuntoMcsDettagliato", "IdConto")

        Add_Index("BilancioRiassuntoMcsDettagliato", "IdGruppoCoge")

        Add_Index("BilancioRiassuntoMcsDettagliato", "idprogettoRendiconto")

        Add_Index("BilancioRiassuntoMcsDettagliato", "IdSedeAmm")

        Add_Index("BilancioRiassuntoMcsDettagliato", "idSedeCompetenza")

        Add_Index("BilancioRiassuntoMcsDettagliato", "IdValuta")

        ' BolleDettaglio is given nine separate indexes. Among them are IdFattura with
        ' IdFatturaDettaglio and IdOrdine with IdOrdineDettaglio, and each column of those pairs
        ' is indexed on its own, not as a combination.
        Add_Index("BolleDettaglio", "IdArticolo")

        Add_Index("BolleDettaglio", "idBolla")

        Add_Index("BolleDettaglio", "idConto")

        Add_Index("BolleDettaglio", "IdFattura")

        Add_Index("BolleDettaglio", "IdFatturaDettaglio")

        Add_Index("BolleDettaglio", "idGruppo")

        Add_Index("BolleDettaglio", "IdOrdine")

        Add_Index("BolleDettaglio", "IdOrdineDettaglio")

        Add_Index("BolleDettaglio", "IdOrdineProgressivo")

        ' BolleIntestazione is keyed on idAutonumber above, and Idbolla here is an ordinary index.
        ' BolleDettaglio and BollePiede index idBolla too, so all three tables carry an index on
        ' that column name.
        Add_Index("BolleIntestazione", "Idbolla")

        Add_Index("BolleIntestazione", "IdContatto")

        Add_Index("BolleIntestazione", "IdFattura")

        Add_Index("BolleIntestazione", "Idlistino")

        Add_Index("BolleIntestazione", "IdOrdine")

        Add_Index("BolleIntestazione", "IdTipoOrdine")

        Add_Index("BollePiede", "idBolla")

        Add_Index("BollePiede", "idConto")

        Add_Index("BollePiede", "idGruppo")

        Add_Index("BollePiede", "IdOrdine")

        Add_Index("BollePiede", "idOrdinepiede")

        ' BudgetPagamenti and BudgetVenditeIncassi receive the same five indexes: DataPagamento,
        ' IDBanca, IdConto, IdData and IdDebito. BudgetVenditeIncassi adds NRrate.
        Add_Index("BudgetPagamenti", "DataPagamento")

        Add_Index("BudgetPagamenti", "IDBanca")

        Add_Index("BudgetPagamenti", "IdConto")

        Add_Index("BudgetPagamenti", "IdData")

        Add_Index("BudgetPagamenti", "IdDebito")

        Add_Index("BudgetRiepilogo", "Idprogetto")

        Add_Index("BudgetsAttività", "IdContatto")

        Add_Index("BudgetsAttività", "IdConto")

        Add_Index("BudgetsAttività", "Idtipo")

        Add_Index("BudgetsCoFinanziati", "IdContatto")

        Add_Index("BudgetsCoFinanziati", "IdConto")

        Add_Index("BudgetsCoFinanziati", "IdProgetto")

        Add_Index("BudgetsCoFinanziatori", "IdContatto")

        Add_Index("BudgetsCoFinanziatori", "IdProgetto")

        Add_Index("BudgetsMae", "DataFine")

        Add_Index("BudgetsMae", "DataInizio")

        Add_Index("BudgetsMae", "IdContatto")

        Add_Index("BudgetsMae", "IdConto")

        Add_Index("BudgetsMae", "IdProgetto")

        Add_Index("BudgetsMae", "IdValuta")

        Add_Index("BudgetVenditeIncassi", "DataPagamento")

        Add_Index("BudgetVenditeIncassi", "IDBanca")

        Add_Index("BudgetVenditeIncassi", "IdConto")

        Add_Index("BudgetVenditeIncassi", "IdData")

        Add_Index("BudgetVenditeIncassi", "IdDebito")

        Add_Index("BudgetVenditeIncassi", "NRrate")

        Add_Index("BudgetVenditeMensili", "IDBanca")

        Add_Index("BudgetVenditeMensili", "IdBudget")

        Add_Index("BudgetVenditeMensili", "IdConto")

        Add_Index("BudgetVenditeMensili", "IDPagamento")

        Add_Index("bustedettaglio", "idbusta")

        Add_Index("bustedettaglio", "IDConto")

        Add_Index("bustedettaglio", "IdProgetto")

        Add_Index("BustePagaIrpef", "idbusta")

        Add_Index("BustePagaIrpef", "idConto")

        Add_Index("BustePagaLocoLocalCharges", "idConto")

        Add_Index("BustePagaLocoLocalCharges", "idSede")

        Add_Index("BustePagaLocoLocalCharges", "idStato")

        ' bustetabellacontiutili gets indexes on ID, IDConto and IdProgetto but no AddKey call, so
        ' ID here is indexed as an ordinary column.
        Add_Index("bustetabellacontiutili", "ID")

        Add_Index("bustetabellacontiutili", "IDConto")

        Add_Index("bustetabellacontiutili", "IdProgetto")

        ' bustetesta receives eleven indexes, covering three date columns, the three IdSede
        ' columns and NumeroTransazione. Each of them is separate from the IdBustaPaga key set
        ' above.
        Add_Index("bustetesta", "DataBusta")

        Add_Index("bustetesta", "DataPagamento")

        Add_Index("bustetesta", "DataReport")

        Add_Index("bustetesta", "IdBusta")

        Add_Index("bustetesta", "IDContatto")

        Add_Index("bustetesta", "IdProgetto")

        Add_Index("bustetesta", "IdSede")

        Add_Index("bustetesta", "IdSedeAmm")

        Add_Index("bustetesta", "IdSedeLocale")

        Add_Index("bustetesta", "IdValuta")

        Add_Index("bustetesta", "NumeroTransazione")

        Add_Index("BusteTestaPagamento", "Datapagamento")

        Add_Index("BusteTestaPagamento", "IdBusta")

        Add_Index("BusteTestaPagamento", "IDConto")

        Add_Index("BusteTestaPagamento", "idprogettorendiconto")

        Add_Index("BusteTestaPagamento", "idsede")

        Add_Index("BusteTestaPagamento", "IdSedeAmm")

        Add_Index("BusteTestaPagamento", "IdSedeLocale")

        Add_Index("BusteTestaPagamento", "idValuta")

        Add_Index("BusteTestaPagamento", "numerotransazione")

        Add_Index("CalcoloForfait", "DataTransazione")

        Add_Index("CalcoloForfait", "idconto")

        Add_Index("CalcoloForfait", "idProgetto")

        ' cambi, CambiDiretti, CambiFissi, CambiInfoEuro, cambistati, CambiUic and CambiUn all
        ' index Fine and Inizio as two single-column indexes. A query bounded on both columns
        ' finds an index for each column, but none spanning the pair.
        Add_Index("cambi", "Fine")

        Add_Index("cambi", "IdProgetto")

        Add_Index("cambi", "IdSede")

        Add_Index("cambi", "IdValuta")

        Add_Index("cambi", "Inizio")

        Add_Index("CambiDiretti", "Fine")

        Add_Index("CambiDiretti", "IdProgetto")

        Add_Index("CambiDiretti", "IdSede")

        Add_Index("CambiDiretti", "IdValuta")

        Add_Index("CambiDiretti", "Inizio")

        Add_Index("CambiFissi", "Fine")

        Add_Index("CambiFissi", "IdProgetto")

        Add_Index("CambiFissi", "IdSede")

        Add_Index("CambiFissi", "IdValuta")

        ' CambiFissi is the only exchange table here that indexes IdValutaReport.
        Add_Index("CambiFissi", "IdValutaReport")

        Add_Index("CambiFissi", "Inizio")

        Add_Index("CambiInfoEuro", "Fine")

        Add_Index("CambiInfoEuro", "Inizio")

        ' IsoValuta is indexed on CambiInfoEuro, CambiUic and CambiUn. CambiInfoEuro is the one
        ' among them without an IdValuta, IdProgetto or IdSede index.
        Add_Index("CambiInfoEuro", "IsoValuta")

        ' cambistati is not in the key list, unlike cambi and the other exchange tables keyed on
        ' ID or idAutoNumber, so ID here receives an ordinary index.
        Add_Index("cambistati", "Fine")

        Add_Index("cambistati", "ID")

        Add_Index("cambistati", "IdProgetto")

        Add_Index("cambistati", "IdSede")

        Add_Index("cambistati", "IdValuta")

        Add_Index("cambistati", "Inizio")

        Add_Index("CambiUic", "Fine")

        Add_Index("CambiUic", "IdProgetto")

        Add_Index("CambiUic", "IdSede")

        Add_Index("CambiUic", "IdValuta")

        Add_Index("CambiUic", "Inizio")

        Add_Index("CambiUic", "IsoValuta")

        Add_Index("CambiUn", "Fine")

        Add_Index("CambiUn", "IdProgetto")

        Add_Index("CambiUn", "IdSede")

        Add_Index("CambiUn", "IdValuta")

        Add_Index("CambiUn", "Inizio")

        Add_Index("CambiUn", "IsoValuta")

        ' Cespiti is keyed on IDAutonumber, and IdCespite gets an index here. CespitiAmmortamenti,
        ' CespitiGareOfferte and CespitiOfferte index IdCespite below, so each of those tables has
        ' an index on that column name.
        Add_Index("Cespiti", "DataAcquisto")

        Add_Index("Cespiti", "IdCespite")

        Add_Index("Cespiti", "IDContatto")

        Add_Index("Cespiti", "IDConto")

        Add_Index("Cespiti", "IdField")

        Add_Index("Cespiti", "IdOrigine")

        Add_Index("Cespiti", "IdProgetto")

        Add_Index("Cespiti", "IdSede")

        Add_Index("Cespiti", "IdSedeCompetenza")

        Add_Index("Cespiti", "NumeroTransazione")

        Add_Index("CespitiAmmortamenti", "DataTransazione")

        Add_Index("CespitiAmmortamenti", "IdCespite")

        Add_Index("CespitiAmmortamenti", "IdProgetto")

        Add_Index("CespitiAmmortamenti", "IdSede")

        Add_Index("CespitiAmmortamenti", "NumeroTransazione")

        ' CespitiConservazione, CespitiProceduraAcquisti and CespitiTipoBene each receive a single
        ' index on ID and no AddKey call.
        Add_Index("CespitiConservazione", "ID")

        Add_Index("CespitiGareOfferte", "Chiusa")

        Add_Index("CespitiGareOfferte", "DataAvvio")

        Add_Index("CespitiGareOfferte", "DataFine")

        Add_Index("CespitiGareOfferte", "IdCespite")

        Add_Index("CespitiGareOfferte", "IdTipoOfferta")

        Add_Index("CespitiGareOfferte", "IdValuta")

        Add_Index("CespitiGareOfferte", "Importo")

        Add_Index("CespitiOfferte", "DataApprovazione")

        Add_Index("CespitiOfferte", "DataOfferta")

        Add_Index("CespitiOfferte", "IdCespite")

        Add_Index("CespitiOfferte", "IDContatto")

        Add_Index("CespitiOfferte", "IdTipoOfferta")

        Add_Index("CespitiOfferte", "IdValuta")

        Add_Index("CespitiProceduraAcquisti", "ID")

        Add_Index("CespitiTipoBene", "ID")

        ' ClientiCrediti indexes IDBanca, IDFornitore, IdPagamento and idTransazione among its
        ' eight indexes, while its key stays on IdDebito.
        Add_Index("ClientiCrediti", "DataEmissione")

        Add_Index("ClientiCrediti", "DataRegistrazione")

        Add_Index("ClientiCrediti", "IDBanca")

        Add_Index("ClientiCrediti", "IDFornitore")

        Add_Index("ClientiCrediti", "IdPagamento")

        Add_Index("ClientiCrediti", "idProgettoRendiconto")

        Add_Index("ClientiCrediti", "idsede")

        Add_Index("ClientiCrediti", "idTransazione")

        Add_Index("ClientiFattureAnticipate", "dataDistinta")

        Add_Index("ClientiFattureAnticipate", "IdFornitore")

        Add_Index("ClientiFattureAnticipate", "NumeroDistinta")

        Add_Index("ClientiImpegniContatore", "Anno")

        Add_Index("ClientiImpegniProgetti", "DataScadenza")

        Add_Index("ClientiImpegniProgetti", "IDAttivita")

        Add_Index("ClientiImpegniProgetti", "IDConto")

        Add_Index("ClientiImpegniProgetti", "IDGeoProvenienza")

        Add_Index("ClientiImpegniProgetti", "IDSede")

        Add_Index("ClientiImpegniProgetti", "IdTraIva")

        Add_Index("ClientiImpegniProgetti", "Numerotransazione")

        Add_Index("ClientiImpegniProgettiTesta", "DataContratto")

        Add_Index("ClientiImpegniProgettiTesta", "IDContatto")

        Add_Index("ClientiImpegniProgettiTesta", "IdPagamento")

        Add_Index("ClientiImpegniProgettiTesta", "IdTraIva")

        Add_Index("ClientiImpegniSpesi", "DataAcquisto")

        Add_Index("ClientiImpegniSpesi", "IDAttivita")

        Add_Index("ClientiImpegniSpesi", "IDConto")

        Add_Index("ClientiImpegniSpesi", "IDGeoProvenienza")

        Add_Index("ClientiImpegniSpesi", "IDTransazione")

        Add_Index("ClientiImpegniSpesi", "IdValuta")

        ' The ClientiIncassi calls are written without blank lines between them. The grouping
        ' changes nothing about how they run.
        Add_Index("ClientiIncassi", "DataPagamento")
        Add_Index("ClientiIncassi", "DataPagato")
        Add_Index("ClientiIncassi", "IDBanca")
        Add_Index("ClientiIncassi", "IdData")
        Add_Index("ClientiIncassi", "IdDebito")
        Add_Index("ClientiIncassi", "IdFornitore")
        Add_Index("ClientiIncassi", "IDPagamento")
        Add_Index("ClientiIncassi", "idprogettoRendiconto")
        Add_Index("ClientiIncassi", "idsede")
        Add_Index("ClientiIncassi", "idTransazione")

        ' ClientiRateIncassi is keyed on ID, while IdRata and IdDebito are indexed here, next to
        ' IDBanca, IdFornitore and IdTransazione.
        Add_Index("ClientiRateIncassi", "DataPagato")

        Add_Index("ClientiRateIncassi", "IDBanca")

        Add_Index("ClientiRateIncassi", "IdDebito")

        Add_Index("ClientiRateIncassi", "IdFornitore")

        Add_Index("ClientiRateIncassi", "IdRata")

        Add_Index("ClientiRateIncassi", "IdTransazione")

        Add_Index("ClientiRiba", "IdFornitore")

        Add_Index("ClientiRiba", "IdScadenziario")

        Add_Index("ClientiRibaEmesse", "IdContatto")

        Add_Index("ClientiRibaEmesse", "IdRiba")

        ' comuni is keyed on IdAutoNumber and indexed only on IdStato. contatti, elencosedi, sede
        ' and other tables index that column name too, and stati is keyed on IdStato.
        Add_Index("comuni", "IdStato")

        Add_Index("CondizioniPagamento", "IdTipoRimessa")

        ' The key list spells this table "Contatti", while the index calls use "contatti". The two
        ' reach the same table only where the database matches table names without regard to case.
        ' The same applies to other mixed spellings further down: conti and CONTI, gruppicoge and
        ' GruppiCoge, Partitadoppia and PartitaDoppia, partitadoppiaExtra and PartitaDoppiaEXTRA.
        Add_Index("contatti", "IdContatto")

        Add_Index("contatti", "IdSede")

        Add_Index("contatti", "IdStato")

        Add_Index("contatti", "IdTipoAnagrafica")

        Add_Index("contattidaelenco", "IDContatto")

        Add_Index("ContattiSedi", "idContatto")

        Add_Index("ContattiSedi", "idSede")

        ' conti gets ContoReport and IdConto as separate indexes here, and four more later through
        ' the CONTI calls. IdConto is only indexed, because the key of conti is IdAutoNumber.
        Add_Index("conti", "ContoReport")

        Add_Index("conti", "IdConto")

        Add_Index("conti", "idgruppi")

        Add_Index("conti", "IdGruppoCoge")

        Add_Index("conti", "IdMastro")

        Add_Index("conti", "IdProgetto")

        Add_Index("conti", "IdSede")

        Add_Index("conti", "IDTipoConto")

        Add_Index("conti", "IDTitolo")

        Add_Index("ContiBadge", "idConto")

        Add_Index("ContiDipendenze", "IdConto")

        Add_Index("ContiDipendenze", "IDDipendenza")

        Add_Index("ContiDipendenze", "IDSede")

        Add_Index("ContiForfait", "IDconto")

        Add_Index("ContiIrap", "idGruppo")

        Add_Index("ContiOneriStruttura", "IdGruppo")

        Add_Index("ContiTitoli", "idProgetto")

        Add_Index("ContiTitoli", "idTitolo")

        ' The key of contributi is on idContributo (set above). This call only adds an index on
        ' ID.
        Add_Index("contributi", "ID")

        Add_Index("contributi", "IdTipoContributo")

        Add_Index("ControlloProceduraAcquisti", "DutyDate")

        Add_Index("ControlloProceduraAcquisti", "IdConto")

        Add_Index("ControlloProceduraAcquisti", "IdFornitore")

        Add_Index("ControlloProceduraAcquisti", "IdProcedura")

        Add_Index("ControlloProceduraAcquisti", "IdSede")

        Add_Index("ControlloProceduraAcquisti", "IdValuta")

        ' datereport is keyed on IdAutoNumber, while ID and IdData get indexes here. IdData is
        ' also indexed on BudgetPagamenti, BudgetVenditeIncassi and ClientiIncassi.
        Add_Index("datereport", "ID")

        Add_Index("datereport", "IdData")

        ' Elencocoordinamenti receives seven indexes, three of them on columns that begin with
        ' idstato, each built on its own.
        Add_Index("Elencocoordinamenti", "IdAreaGeo")

        Add_Index("Elencocoordinamenti", "idDipendenza")

        Add_Index("Elencocoordinamenti", "idsede")

        Add_Index("Elencocoordinamenti", "IdSedePrincipale")

        Add_Index("Elencocoordinamenti", "idstatoCoordinamento")

        Add_Index("Elencocoordinamenti", "idstatoDipendenza")

        Add_Index("Elencocoordinamenti", "idstatoSede")

        ' elencosedi is keyed on IdSede above and indexed here on IdStato.
        Add_Index("elencosedi", "IdStato")

        Add_Index("ElencoSediBilanci", "Id")

        Add_Index("ElencoSediDipendenze", "idDataInvio")

        Add_Index("ElencoSediDipendenze", "IdDipendenza")

        Add_Index("ElencoSediDipendenze", "IdSede")

        Add_Index("ElencoSediDipendenze", "IdStato")

        Add_Index("finanziatore", "idFinanziatore")

        Add_Index("finanziatore", "idSottoSettore")

        Add_Index("FornitoriAcquisti", "IDFornitore")

        ' FornitoriAcquisti and FornitoriDebiti are keyed on IdDebito. FornitoriAcquistiPagamenti,
        ' FornitoriEmettiPagamenti and FornitoriPagamenti each index a column named IdDebito or
        ' Iddebito, the name of those two keys.
        Add_Index("FornitoriAcquistiPagamenti", "IdDebito")

        Add_Index("FornitoriAcquistiPagamenti", "IdFornitore")

        Add_Index("FornitoriDebiti", "IDFornitore")

        Add_Index("FornitoriEmettiPagamenti", "Iddebito")

        Add_Index("FornitoriEmettiPagamenti", "IdFornitore")

        Add_Index("FornitoriEmettiPagamenti", "IdScadenziario")

        Add_Index("FornitoriEmettiPagamenti", "idTransazione")

        Add_Index("FornitoriPagamenti", "IdDebito")

        Add_Index("FornitoriPagamenti", "IdFornitore")

        ' gruppicoge is keyed on idAutonumber and gets four indexes here. Five more follow near
        ' the end under the spelling GruppiCoge.
        Add_Index("gruppicoge", "IdGruppi")

        Add_Index("gruppicoge", "IDGruppo")

        Add_Index("gruppicoge", "IDMacro")

        Add_Index("gruppicoge", "IdSottogruppi")

        ' GruppiCogeRiclCee and GruppiCogeRiclCeeNew share IdCodice, IDMacro, IDMacroContiCoge and
        ' Ordine. IdGroup is indexed on GruppiCogeRiclCee but not on GruppiCogeRiclCeeNew.
        Add_Index("GruppiCogeRiclCee", "IdCodice")

        Add_Index("GruppiCogeRiclCee", "IdGroup")

        Add_Index("GruppiCogeRiclCee", "IDMacro")

        Add_Index("GruppiCogeRiclCee", "IDMacroContiCoge")

        Add_Index("GruppiCogeRiclCee", "Ordine")

        Add_Index("GruppiCogeRiclCeeNew", "IdCodice")

        Add_Index("GruppiCogeRiclCeeNew", "IDMacro")

        Add_Index("GruppiCogeRiclCeeNew", "IDMacroContiCoge")

        Add_Index("GruppiCogeRiclCeeNew", "Ordine")

        Add_Index("NotaDettaglio", "IdConto")

        Add_Index("NotaDettaglio", "idProgetto")

        Add_Index("NotaDettaglio", "IdSede")

        Add_Index("NotaIntestazione", "IdContatto")

        ' NoteDiDebito indexes IDConto and IDContoCp separately, next to DataTransazione and
        ' IDNota.
        Add_Index("NoteDiDebito", "DataTransazione")

        Add_Index("NoteDiDebito", "IDConto")

        Add_Index("NoteDiDebito", "IDContoCp")

        Add_Index("NoteDiDebito", "IDNota")

        ' OrdineBilancio is keyed on IDMacro and indexes IDMacroContiCoge and Ordine, the same two
        ' columns indexed on both GruppiCogeRiclCee tables.
        Add_Index("OrdineBilancio", "IDMacroContiCoge")

        Add_Index("OrdineBilancio", "Ordine")

        ' OrdineDettaglio, ordineIntestazione and OrdinePiede each index IdOrdine, and so do
        ' BolleDettaglio, BolleIntestazione and BollePiede above.
        Add_Index("OrdineDettaglio", "IdOrdine")

        Add_Index("ordineIntestazione", "IdContatto")

        Add_Index("ordineIntestazione", "IdFattura")

        Add_Index("ordineIntestazione", "IdOrdine")

        Add_Index("ordineIntestazione", "IdStato")

        Add_Index("OrdinePiede", "IDConto")

        Add_Index("OrdinePiede", "IdOrdine")

        ' Partitadoppia gets the longest run of single-column indexes in this method, and more are
        ' added further down. Every index is also kept up to date on each insert and update to the
        ' table. Each entry added to this run therefore adds work to writes, not just speed to
        ' reads.
        Add_Index("Partitadoppia", "Badge")

        Add_Index("Partitadoppia", "ComodoAutonumberSede")

        Add_Index("Partitadoppia", "DataFattura")

        Add_Index("Partitadoppia", "DataReport")

        Add_Index("Partitadoppia", "DataTransazione")

        Add_Index("Partitadoppia", "IDContatto")

        Add_Index("Partitadoppia", "IDConto")

        Add_Index("Partitadoppia", "idgruppo")

        Add_Index("Partitadoppia", "IdProgetto")

        Add_Index("Partitadoppia", "idprogettorendiconto")

        Add_Index("Partitadoppia", "IdSede")

        Add_Index("Partitadoppia", "IdSedeAmm")

        Add_Index("Partitadoppia", "IdSedeCompetenza")

        Add_Index("Partitadoppia", "IdSedeLocale")

        Add_Index("Partitadoppia", "IdValuta")

        Add_Index("Partitadoppia", "NumeroTransazione")

        Add_Index("Partitadoppia", "Loco")

        ' PartitadoppiaCoFinanziatori has no AddKey call. Its IdTransazione gets an ordinary index
        ' here, while Partitadoppia is keyed on a column with the same name.
        Add_Index("PartitadoppiaCoFinanziatori", "IdContattoRendiconto")

        Add_Index("PartitadoppiaCoFinanziatori", "IdContattoRimborso")

        Add_Index("PartitadoppiaCoFinanziatori", "Idsede")

        Add_Index("PartitadoppiaCoFinanziatori", "IdTransazione")

        Add_Index("PartitadoppiaCoFinanziatori", "NumeroTransazione")

        ' partitadoppiaCollegate indexes NumeroTransazione and NumeroTransazione1 to
        ' NumeroTransazione3 as four separate indexes, so each of the four columns can be searched
        ' through its own index.
        Add_Index("partitadoppiaCollegate", "IDSede")

        Add_Index("partitadoppiaCollegate", "NumeroTransazione")

        Add_Index("partitadoppiaCollegate", "NumeroTransazione1")

        Add_Index("partitadoppiaCollegate", "NumeroTransazione2")

        Add_Index("partitadoppiaCollegate", "NumeroTransazione3")

        ' PartitaDoppiaDiffCambi and PartitaDoppiaDiffCambiEco each receive twelve indexes that
        ' are nearly the same. The Eco table has no DataReport index and adds IdProgettoAdmin.
        Add_Index("PartitaDoppiaDiffCambi", "DataReport")

        Add_Index("PartitaDoppiaDiffCambi", "DataTransazione")

        Add_Index("PartitaDoppiaDiffCambi", "IDContatto")

        Add_Index("PartitaDoppiaDiffCambi", "IDConto")

        Add_Index("PartitaDoppiaDiffCambi", "idgruppo")

        Add_Index("PartitaDoppiaDiffCambi", "IdProgetto")

        Add_Index("PartitaDoppiaDiffCambi", "idprogettorendiconto")

        Add_Index("PartitaDoppiaDiffCambi", "IdSede")

        Add_Index("PartitaDoppiaDiffCambi", "IdSedeAmm")

        Add_Index("PartitaDoppiaDiffCambi", "IdSedeCompetenza")

        Add_Index("PartitaDoppiaDiffCambi", "IdValuta")

        Add_Index("PartitaDoppiaDiffCambi", "NumeroTransazione")

        Add_Index("PartitaDoppiaDiffCambiEco", "DataTransazione")

        Add_Index("PartitaDoppiaDiffCambiEco", "IDContatto")

        Add_Index("PartitaDoppiaDiffCambiEco", "IDConto")

        Add_Index("PartitaDoppiaDiffCambiEco", "idgruppo")

        Add_Index("PartitaDoppiaDiffCambiEco", "IdProgetto")

        Add_Index("PartitaDoppiaDiffCambiEco", "IdProgettoAdmin")

        Add_Index("PartitaDoppiaDiffCambiEco", "idprogettorendiconto")

        Add_Index("PartitaDoppiaDiffCambiEco", "IdSede")

        Add_Index("PartitaDoppiaDiffCambiEco", "IdSedeAmm")

        Add_Index("PartitaDoppiaDiffCambiEco", "IdSedeCompetenza")

        Add_Index("PartitaDoppiaDiffCambiEco", "IdValuta")

        Add_Index("PartitaDoppiaDiffCambiEco", "NumeroTransazione")

        ' partitadoppiaExtra repeats most of the Partitadoppia indexes and adds IdOrigine,
        ' IdProgettoAdmin and NumeroTransazioneTemp, but it has no Loco index. Five more indexes
        ' arrive near the end under the spelling PartitaDoppiaEXTRA.
        Add_Index("partitadoppiaExtra", "Badge")

        Add_Index("partitadoppiaExtra", "ComodoAutonumberSede")

        Add_Index("partitadoppiaExtra", "DataFattura")

        Add_Index("partitadoppiaExtra", "DataReport")

        Add_Index("partitadoppiaExtra", "DataTransazione")

        Add_Index("partitadoppiaExtra", "IDContatto")

        Add_Index("partitadoppiaExtra", "IDConto")

        Add_Index("partitadoppiaExtra", "idgruppo")

        Add_Index("partitadoppiaExtra", "IdOrigine")

        Add_Index("partitadoppiaExtra", "IdProgetto")

        Add_Index("partitadoppiaExtra", "IdProgettoAdmin")

        Add_Index("partitadoppiaExtra", "idprogettorendiconto")

        Add_Index("partitadoppiaExtra", "IdSede")

        Add_Index("partitadoppiaExtra", "IdSedeAmm")

        Add_Index("partitadoppiaExtra", "IdSedeCompetenza")

        Add_Index("partitadoppiaExtra", "IdSedeLocale")

        Add_Index("partitadoppiaExtra", "IdValuta")

        Add_Index("partitadoppiaExtra", "NumeroTransazione")

        Add_Index("partitadoppiaExtra", "NumeroTransazioneTemp")

        ' partitadoppiaFiFo has no DataFattura or Loco index. It adds IdImpegnoDettaglio,
        ' IdOrigine, IdProgettoAdmin, IdSedeCosto, IdStato and IsoValuta, and it gets none of the
        ' IDMacroP group of indexes added to Partitadoppia later.
        Add_Index("partitadoppiaFiFo", "badge")

        Add_Index("partitadoppiaFiFo", "ComodoAutonumberSede")

        Add_Index("partitadoppiaFiFo", "DataReport")

        Add_Index("partitadoppiaFiFo", "DataTransazione")

        Add_Index("partitadoppiaFiFo", "IDContatto")

        Add_Index("partitadoppiaFiFo", "IDConto")

        Add_Index("partitadoppiaFiFo", "idgruppo")

        Add_Index("partitadoppiaFiFo", "IdImpegnoDettaglio")

        Add_Index("partitadoppiaFiFo", "IdOrigine")

        Add_Index("partitadoppiaFiFo", "IdProgetto")

        Add_Index("partitadoppiaFiFo", "IdProgettoAdmin")

        Add_Index("partitadoppiaFiFo", "idprogettorendiconto")

        Add_Index("partitadoppiaFiFo", "IdSede")

        Add_Index("partitadoppiaFiFo", "IdSedeAmm")

        Add_Index("partitadoppiaFiFo", "IdSedeCompetenza")

        Add_Index("partitadoppiaFiFo", "IdSedeCosto")

        Add_Index("partitadoppiaFiFo", "IdSedeLocale")

        Add_Index("partitadoppiaFiFo", "IdStato")

        Add_Index("partitadoppiaFiFo", "IdValuta")

        Add_Index("partitadoppiaFiFo", "IsoValuta")

        Add_Index("partitadoppiaFiFo", "NumeroTransazione")

        ' PartitaDoppiaRipartizioni indexes IdSede and NumeroTransazione next to IdSedeOrigine and
        ' NumeroTransazioneOrigine, four separate single-column indexes.
        Add_Index("PartitaDoppiaRipartizioni", "IdSede")

        Add_Index("PartitaDoppiaRipartizioni", "IdSedeOrigine")

        Add_Index("PartitaDoppiaRipartizioni", "NumeroTransazione")

        Add_Index("PartitaDoppiaRipartizioni", "NumeroTransazioneOrigine")


        ' The Percipienti tables largely follow the index layout of the Buste tables above.
        ' PercipientiDettaglio indexes IDConto and IdProgetto as bustedettaglio does, with
        ' IdPercipienti where that table has idbusta.
        Add_Index("PercipientiDettaglio", "IDConto")

        Add_Index("PercipientiDettaglio", "IdPercipienti")

        Add_Index("PercipientiDettaglio", "IdProgetto")

        ' PercipientiIrpef indexes idSede and NumeroTransazione on top of the idConto and owner
        ' column that BustePagaIrpef has.
        Add_Index("PercipientiIrpef", "idConto")

        Add_Index("PercipientiIrpef", "idPercipienti")

        Add_Index("PercipientiIrpef", "idSede")

        Add_Index("PercipientiIrpef", "NumeroTransazione")


        ' PercipientiTesta indexes DataFattura and NumeroFattura, two columns that bustetesta does
        ' not index.
        Add_Index("PercipientiTesta", "DataFattura")

        Add_Index("PercipientiTesta", "DataPagamento")

        Add_Index("PercipientiTesta", "DataPercipienti")

        Add_Index("PercipientiTesta", "DataReport")

        Add_Index("PercipientiTesta", "IDContatto")

        Add_Index("PercipientiTesta", "IdPercipienti")

        Add_Index("PercipientiTesta", "IdProgetto")

        Add_Index("PercipientiTesta", "IdSede")

        Add_Index("PercipientiTesta", "IdSedeAmm")

        Add_Index("PercipientiTesta", "IdValuta")

        Add_Index("PercipientiTesta", "NumeroFattura")

        Add_Index("PercipientiTesta", "NumeroTransazione")

        Add_Index("PercipientiTestaPagamento", "Datapagamento")

        Add_Index("PercipientiTestaPagamento", "DataReport")

        Add_Index("PercipientiTestaPagamento", "IDConto")

        Add_Index("PercipientiTestaPagamento", "IDgruppo")

        Add_Index("PercipientiTestaPagamento", "IdPercipienti")

        Add_Index("PercipientiTestaPagamento", "idprogettorendiconto")

        Add_Index("PercipientiTestaPagamento", "Idsede")

        Add_Index("PercipientiTestaPagamento", "IdSedeAmm")

        Add_Index("PercipientiTestaPagamento", "idValuta")

        Add_Index("PercipientiTestaPagamento", "numerotransazione")

        ' Personale receives fourteen indexes: Anno, five date columns, and eight id columns that
        ' include IdFunzione and IdTipoContributo.
        Add_Index("Personale", "Anno")

        Add_Index("Personale", "DataContratto")

        Add_Index("Personale", "DataFine")

        Add_Index("Personale", "DataFunzione")

        Add_Index("Personale", "DataProrogata")

        Add_Index("Personale", "Datastart")

        Add_Index("Personale", "idContatto")

        Add_Index("Personale", "idConto")

        Add_Index("Personale", "IdFunzione")

        Add_Index("Personale", "idProgetto")

        Add_Index("Personale", "idsede")

        Add_Index("Personale", "idTipoContatto")

        Add_Index("Personale", "IdTipoContributo")

        Add_Index("Personale", "idValuta")

        Add_Index("PersonaleAcconti", "Idpersona")

        Add_Index("Personaledettagli", "Idpersona")

        ' PrevisionaleAnno and PrevisionaleDebiti get the same six indexes. Previsionale, keyed
        ' along with them, gets no index call.
        Add_Index("PrevisionaleAnno", "ANNO")

        Add_Index("PrevisionaleAnno", "IdConto")

        Add_Index("PrevisionaleAnno", "IdProposta")

        Add_Index("PrevisionaleAnno", "IdRisorsa")

        Add_Index("PrevisionaleAnno", "idsedecompetenza")

        Add_Index("PrevisionaleAnno", "IdValuta")

        Add_Index("PrevisionaleDebiti", "ANNO")

        Add_Index("PrevisionaleDebiti", "IdConto")

        Add_Index("PrevisionaleDebiti", "IdProposta")

        Add_Index("PrevisionaleDebiti", "IdRisorsa")

        Add_Index("PrevisionaleDebiti", "idsedecompetenza")

        Add_Index("PrevisionaleDebiti", "IdValuta")

        ' ProgetiTipoSpesa has no AddKey call, and its single index is on ID.
        Add_Index("ProgetiTipoSpesa", "ID")

        ' The key of progetti is on IdAutoNumber. ID is indexed separately here.
        Add_Index("progetti", "ID")

        ' progetti indexes IdDataBilancio, IdDate, IdDateEnd, IdDateProroga and IdDateStart as
        ' five separate indexes.
        Add_Index("progetti", "IdDataBilancio")

        Add_Index("progetti", "IdDate")

        Add_Index("progetti", "IdDateEnd")

        Add_Index("progetti", "IdDateProroga")

        Add_Index("progetti", "IdDateStart")

        Add_Index("progetti", "idFinanziatore")

        Add_Index("progetti", "IdSede")

        Add_Index("progetti", "IdValutaReport")

        ' progettiarchivio is keyed on ID above, while IdProgetto, idFinanziatore and IdSede get
        ' ordinary indexes here.
        Add_Index("progettiarchivio", "idFinanziatore")

        Add_Index("progettiarchivio", "IdProgetto")

        Add_Index("progettiarchivio", "IdSede")

        ' ProgettiDipendenze is keyed on IDAutonumber and indexes Id separately. ProgettiReports,
        ' progettitermine and ProgettiTitoli do the same with an ID or id column next to their
        ' autonumber keys.
        Add_Index("ProgettiDipendenze", "Id")

        Add_Index("ProgettiDipendenze", "IDSede")

        Add_Index("ProgettiReports", "ID")

        Add_Index("ProgettiSedi", "idProgetto")

        Add_Index("ProgettiSedi", "idSede")

        Add_Index("progettiServizi", "IdNatura")

        Add_Index("progettiServizi", "Idprogetto")

        Add_Index("progettitermine", "ID")

        Add_Index("progettitermine", "IDStato")

        Add_Index("progettitermine", "IdProgettoPrincipale")

        Add_Index("ProgettiTermineHq", "IdProgetto")

        Add_Index("ProgettiTitoli", "id")

        ' ProgettiTransfers indexes IdSedeDestino and IdSedeInvio separately, next to Anno,
        ' IdProgetto and IdValuta.
        Add_Index("ProgettiTransfers", "Anno")

        Add_Index("ProgettiTransfers", "IdProgetto")

        Add_Index("ProgettiTransfers", "IdSedeDestino")

        Add_Index("ProgettiTransfers", "IdSedeInvio")

        Add_Index("ProgettiTransfers", "IdValuta")

        ' ProjectFlussi is keyed on ID and gets eight indexes here, among them both IdValuta and
        ' IdValutaOrigine.
        Add_Index("ProjectFlussi", "Data")

        Add_Index("ProjectFlussi", "IdConto")

        Add_Index("ProjectFlussi", "IdProgetto")

        Add_Index("ProjectFlussi", "IdSede")

        Add_Index("ProjectFlussi", "IdTipocontributo")

        Add_Index("ProjectFlussi", "idTipoMov")

        Add_Index("ProjectFlussi", "IdValuta")

        Add_Index("ProjectFlussi", "IdValutaOrigine")

        ' ProjectTipiFlussi has no key call, so ID, idGruppi and IdMacro are all ordinary indexes.
        Add_Index("ProjectTipiFlussi", "ID")

        Add_Index("ProjectTipiFlussi", "idGruppi")

        Add_Index("ProjectTipiFlussi", "IdMacro")

        ' ProventiForfait, ProventiPartners and ProventiRicavi share IdConto, idData and
        ' IdProgetto indexes. ProventiRicavi adds IdAutonumberOrigine, IdRisorsa and
        ' IdTipoContributo.
        Add_Index("ProventiForfait", "IdConto")

        Add_Index("ProventiForfait", "idData")

        Add_Index("ProventiForfait", "IdProgetto")

        Add_Index("ProventiPartners", "Anno")

        Add_Index("ProventiPartners", "IdConto")

        Add_Index("ProventiPartners", "idData")

        Add_Index("ProventiPartners", "IdProgetto")

        Add_Index("ProventiPartners", "idSede")

        Add_Index("ProventiPartners", "IdTipoContributo")

        Add_Index("ProventiPartners", "idValuta")

        Add_Index("ProventiRicavi", "IdAutonumberOrigine")

        Add_Index("ProventiRicavi", "IdConto")

        Add_Index("ProventiRicavi", "idData")

        Add_Index("ProventiRicavi", "IdProgetto")

        Add_Index("ProventiRicavi", "IdRisorsa")

        Add_Index("ProventiRicavi", "IdTipoContributo")

        ' sede gets no AddKey call. It indexes IdSede, the column elencosedi is keyed on, and like
        ' elencosedi it also indexes IdStato.
        Add_Index("sede", "idDataInvio")

        Add_Index("sede", "IdSede")

        Add_Index("sede", "IdStato")

        Add_Index("sottosettori", "IdSettore")


        ' tabellacontiutili and TabellaContiUtiliContributi, TabellaContiUtiliFatture and
        ' TabellaContiUtiliTransfersHq have no key calls, so their ID or id indexes are ordinary.
        ' TabellaContiUtiliFlag is keyed on Id and indexed only on IdConto.
        Add_Index("tabellacontiutili", "ID")

        Add_Index("tabellacontiutili", "IDConto")

        Add_Index("TabellaContiUtiliContributi", "id")

        Add_Index("TabellaContiUtiliContributi", "IDConto")

        Add_Index("TabellaContiUtiliFatture", "ID")

        Add_Index("TabellaContiUtiliFatture", "IDConto")

        Add_Index("TabellaContiUtiliFlag", "IdConto")

        Add_Index("TabellaContiUtiliTransfersHq", "id")

        Add_Index("TabellaContiUtiliTransfersHq", "IDConto")

        ' TabellaMae and TabellaUn share five indexes: datafine, DataInizio, idconto, IDprogetto
        ' and idtipoconto. TabellaUn adds idValuta.
        Add_Index("TabellaMae", "datafine")

        Add_Index("TabellaMae", "DataInizio")

        Add_Index("TabellaMae", "idconto")

        Add_Index("TabellaMae", "IDprogetto")

        Add_Index("TabellaMae", "idtipoconto")

        Add_Index("TabellaUn", "datafine")

        Add_Index("TabellaUn", "DataInizio")

        Add_Index("TabellaUn", "idconto")

        Add_Index("TabellaUn", "IDprogetto")

        Add_Index("TabellaUn", "idtipoconto")

        Add_Index("TabellaUn", "idValuta")

        Add_Index("tipi_di_conto", "IdFinanziatore")

        Add_Index("tipi_di_conto", "IDTipoConto")

        ' tipoanagrafica, TipoAnagraficaCPartite, tipocontatto and tipocontributo receive indexes
        ' but no key. The column tipoanagrafica indexes, IdTipoAnagrafica, is also indexed on
        ' contatti, and IdTipoContributo on several tables above.
        Add_Index("tipoanagrafica", "IDConto")

        Add_Index("tipoanagrafica", "IdTipoAnagrafica")

        Add_Index("TipoAnagraficaCPartite", "id")

        Add_Index("tipocontatto", "IDTipoContatto")

        Add_Index("tipocontributo", "IdTipoContributo")

        ' Transfershq is keyed on IdAutoNumber and gets fifteen indexes. Among them are four sede
        ' columns (IdSede, IdSede1, IdSedeAmm, idsedelocale) and two transaction numbers,
        ' NumeroTransazione and numerotransazionedc.
        Add_Index("Transfershq", "ID")

        Add_Index("Transfershq", "IDContoBanca")

        Add_Index("Transfershq", "IDContoDC")

        Add_Index("Transfershq", "IDContoSpese")

        Add_Index("Transfershq", "IdDate")

        Add_Index("Transfershq", "IdDestinazione")

        Add_Index("Transfershq", "IdOrigine")

        Add_Index("Transfershq", "IdProgetto")

        Add_Index("Transfershq", "IdProgettoAdmin")

        Add_Index("Transfershq", "IdSede")

        Add_Index("Transfershq", "IdSede1")

        Add_Index("Transfershq", "IdSedeAmm")

        Add_Index("Transfershq", "idsedelocale")

        Add_Index("Transfershq", "NumeroTransazione")

        Add_Index("Transfershq", "numerotransazionedc")

        ' valute and valuteLoco are both keyed on IdAutoNumber and both index Id and IdSede.
        ' valuteLoco adds IdOld.
        Add_Index("valute", "Id")

        Add_Index("valute", "IdSede")

        Add_Index("valuteLoco", "Id")

        Add_Index("valuteLoco", "IdOld")

        Add_Index("valuteLoco", "IdSede")

        ' These later entries are grouped without blank lines. They extend tables already indexed
        ' above, often under a different spelling of the table name. They still rely on the same
        ' case-insensitive matching of names, and any of them that fails is skipped like the rest.
        Add_Index("macroconticoge", "IdMacroEts")
        ' AreaBilOng and AreaBilProgetti gain IdAreaEts here, next to the IdAreaBil indexes they
        ' received earlier, and CONTI gets an IdAreaEts index further down.
        Add_Index("AreaBilOng", "IdAreaEts")
        Add_Index("AreaBilProgetti", "IdAreaEts")
        ' Same table as the "Partitadoppia" entries above. Only the spelling of the name differs.
        Add_Index("PartitaDoppia", "IDMacroP")
        ' Five of these six columns, IDMacroP through IDGruppiP, are also indexed on
        ' PartitaDoppiaEXTRA next. EtsLocked is indexed on this table alone.
        Add_Index("PartitaDoppia", "IDModuloP")
        Add_Index("PartitaDoppia", "IDAreaBilP")
        Add_Index("PartitaDoppia", "IDQuadroP")
        Add_Index("PartitaDoppia", "IDGruppiP")
        Add_Index("PartitaDoppia", "EtsLocked")


        ' Same table as the "partitadoppiaExtra" entries above. Only the spelling of the name
        ' differs.
        Add_Index("PartitaDoppiaEXTRA", "IDMacroP")
        Add_Index("PartitaDoppiaEXTRA", "IDModuloP")
        Add_Index("PartitaDoppiaEXTRA", "IDAreaBilP")
        Add_Index("PartitaDoppiaEXTRA", "IDQuadroP")
        Add_Index("PartitaDoppiaEXTRA", "IDGruppiP")


        ' Same table as the "gruppicoge" entries above. Only the spelling of the name differs.
        Add_Index("GruppiCoge", "IdQuadro")
        ' GruppiCoge, like CONTI below, receives IdAreaBil and IdQuadro. IdQuadro is also indexed
        ' on several Bilancio tables, and the PartitaDoppia tables index IDQuadroP.
        Add_Index("GruppiCoge", "IdAreaBil")
        Add_Index("GruppiCoge", "IDBilCee")
        Add_Index("GruppiCoge", "IdBilETS")
        Add_Index("GruppiCoge", "IDAreaOng")

        ' Same table as the "conti" entries above. Only the spelling of the name differs.
        Add_Index("CONTI", "IdAreaBil")
        ' With these four, conti has thirteen index calls in this method: nine earlier and four
        ' here, each on a single column.
        Add_Index("CONTI", "IdQuadro")
        Add_Index("CONTI", "IdAreaEts")
        Add_Index("CONTI", "IdGruppiEts")

        ' These add three more single-column indexes to GruppiCogeRiclCee, alongside the IdCodice,
        ' IdGroup, IDMacro, IDMacroContiCoge and Ordine indexes above.
        Add_Index("GruppiCogeRiclCee", "IdGruppoC1")
        Add_Index("GruppiCogeRiclCee", "IdGruppoC2")
        Add_Index("GruppiCogeRiclCee", "IdGruppoC3")


        ' BilancioRiclETS also has no AddKey call, so it receives eleven indexes and no key. Par1
        ' to Par5 become five separate indexes rather than one across the five columns.
        Add_Index("BilancioRiclETS", "Id ")
        ' IdModello, IdQuadro and IdArea are indexed again on BilancioQuadriETS and
        ' BilancioRiclETSConn below, so all three tables carry indexes on those column names.
        Add_Index("BilancioRiclETS", "IdModello")
        Add_Index("BilancioRiclETS", "IdQuadro")
        Add_Index("BilancioRiclETS", "IdArea")
        Add_Index("BilancioRiclETS", "Par1")
        Add_Index("BilancioRiclETS", "Par2")
        Add_Index("BilancioRiclETS", "Par3")
        Add_Index("BilancioRiclETS", "Par4")
        Add_Index("BilancioRiclETS", "Par5")
        Add_Index("BilancioRiclETS", "IdGruppi")
        Add_Index("BilancioRiclETS", "IdEtsConn ")

        ' BilancioRelazioneDiMissione and BilancioAreeAttETS both index IdTipo, and
        ' BilancioAreeAttETS adds IdArea and IdAreaAdO. Neither table has a key call.
        Add_Index("BilancioRelazioneDiMissione", "IdTipo")
        Add_Index("BilancioAreeAttETS", "IdTipo")
        Add_Index("BilancioAreeAttETS", "IdArea")
        Add_Index("BilancioAreeAttETS", "IdAreaAdO")


        ' BilancioQuadriETS gets no key in the list above, so Id here is indexed like any other
        ' column.
        Add_Index("BilancioQuadriETS", "Id")
        Add_Index("BilancioQuadriETS", "IdModello")
        Add_Index("BilancioQuadriETS", "IdQuadro")
        Add_Index("BilancioQuadriETS", "IdQuadroCEE")
        Add_Index("BilancioQuadriETS", "IdArea")

        ' BilancioQuadriETS_CashFlow gets Id, IdTipo and IdOrdine indexes and no key call.
        Add_Index("BilancioQuadriETS_CashFlow ", "Id")
        Add_Index("BilancioQuadriETS_CashFlow ", "IdTipo")
        Add_Index("BilancioQuadriETS_CashFlow ", "IdOrdine")

        ' BilancioRiclETSConn also gets no key above. Its Id is handled the same way.
        Add_Index("BilancioRiclETSConn", "Id")
        Add_Index("BilancioRiclETSConn", "IdModello")
        Add_Index("BilancioRiclETSConn", "IdQuadro")
        Add_Index("BilancioRiclETSConn", "IdArea")
        Add_Index("BilancioRiclETSConn", "IdGruppi")
        Add_Index("BilancioRiclETSConn", "IdEcon")

        ' BilRendicontoGestionaleConn gets a single index, on IdEcon, the same column name indexed
        ' on BilancioRiclETSConn just above.
        Add_Index("BilRendicontoGestionaleConn", "IdEcon")

        ' The last block indexes BilancioRiclETSConnOneriCee. Like the blocks before it, one
        ' failed column does not prevent the others from being indexed.
        Add_Index("BilancioRiclETSConnOneriCee", "IdNum")
        Add_Index("BilancioRiclETSConnOneriCee", "IdQuadro")
        Add_Index("BilancioRiclETSConnOneriCee", "IDMacroCee")
        Add_Index("BilancioRiclETSConnOneriCee", "IdCodiceNew")
        Add_Index("BilancioRiclETSConnOneriCee", "IdCodice")
        Add_Index("BilancioRiclETSConnOneriCee", "IdGroup")
        ' IdNumOrigine and IdNumOneri are indexed next to IdNum, and IdCodice next to IdCodiceNew.
        ' Each becomes its own single-column index.
        Add_Index("BilancioRiclETSConnOneriCee", "IdNumOrigine")
        Add_Index("BilancioRiclETSConnOneriCee", "IdNumOneri")

    End Sub

End Module
