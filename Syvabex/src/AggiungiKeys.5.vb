' Runs SQL Server index maintenance over a fixed list of tables through the module-level
' connection cn. RiorganizzaClusterd sets a table name and a key column for each table in two
' locals and hands them to ReorganizeClustered. ReorganizeClustered builds an ALTER INDEX ...
' REORGANIZE statement for the primary-key index named PK_<table>, adds a LOB compaction clause
' for tables whose names match its patterns, and executes it. Both helpers write their statement
' into the shared module-level sql string before running it, so after a run sql holds the last
' statement built. Database errors are discarded inside each helper, so one failing table does not
' stop the tables after it. RestoreIndex builds a full offline REBUILD with fixed options for an
' index named directly by its Chiave argument.
Partial Module AggiungiKeys

    Public Sub RiorganizzaClusterd()
        ' Resume Next keeps the sequence running to the last table even if something raises here;
        ' ReorganizeClustered already traps errors from its own ALTER INDEX, so a table or PK_
        ' index that does not exist in the connected database is passed over silently and the next
        ' block still runs.
        On Error Resume Next

        ' Tab and Chiave are reused by every block. Each block overwrites both before its call,
        ' and ReorganizeClustered takes them ByRef but never assigns them, so after a call they
        ' still hold the values just set.
        Dim Tab As String
        Dim Chiave As String


        ' Each block builds and executes its own statement, so blocks can be added, removed or
        ' reordered without changing what the others do. For this table the text sent is ALTER
        ' INDEX [PK_AbilitazioneAccessi] ON [AbilitazioneAccessi] REORGANIZE, with no LOB clause
        ' because the name matches neither pattern.
        Tab = "AbilitazioneAccessi"
        Chiave = "idAutoNumber"
        ReorganizeClustered(Tab, Chiave)

        ' Acquisti
        Tab = "Acquisti"
        Chiave = "IdAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' AcquistiPagamenti
        Tab = "AcquistiPagamenti"
        Chiave = "idAutonumber"
        ReorganizeClustered(Tab, Chiave)


        ' AltriDebiti
        Tab = "AltriDebiti"
        Chiave = "IdDebito"
        ' The index name is built from the table name, giving [PK_AltriDebiti] here. The index
        ' must carry exactly that name in the database, or the statement fails and the error is
        ' discarded.
        ReorganizeClustered(Tab, Chiave)

        ' AltriDebitiPagamenti
        Tab = "AltriDebitiPagamenti"
        Chiave = "ID"
        ReorganizeClustered(Tab, Chiave)

        ' AltriPagamenti
        Tab = "AltriPagamenti"
        Chiave = "ID"
        ReorganizeClustered(Tab, Chiave)

        ' AreaBilOng
        Tab = "AreaBilOng"
        Chiave = "idAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' AreaBilProgetti
        Tab = "AreaBilProgetti"
        Chiave = "idAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' AreeGeografiche
        Tab = "AreeGeografiche"
        Chiave = "IdAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' AreeGeograficheSede
        Tab = "AreeGeograficheSede"
        Chiave = "idAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' AreeProgetti
        Tab = "AreeProgetti"
        Chiave = "IdAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' AreeStati
        Tab = "AreeStati"
        Chiave = "IdAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' banche
        Tab = "banche"
        Chiave = "idBanca"
        ReorganizeClustered(Tab, Chiave)

        ' beneficiari
        Tab = "beneficiari"
        Chiave = "Idbeneficiari"
        ReorganizeClustered(Tab, Chiave)

        ' bilanciomastri
        Tab = "bilanciomastri"
        Chiave = "IDTipoConto"
        ' The statement for this table is ALTER INDEX [PK_bilanciomastri] ON [bilanciomastri]
        ' REORGANIZE. The lowercase name goes into the brackets exactly as written.
        ReorganizeClustered(Tab, Chiave)

        ' BilancioRiassunto
        Tab = "BilancioRiassunto"
        Chiave = "ID"
        ReorganizeClustered(Tab, Chiave)

        ' BilancioRiassuntoDettagliato
        Tab = "BilancioRiassuntoDettagliato"
        Chiave = "ID"
        ReorganizeClustered(Tab, Chiave)

        ' BilancioRiassuntoMcs
        Tab = "BilancioRiassuntoMcs"
        Chiave = "ID"
        ReorganizeClustered(Tab, Chiave)

        ' BilancioRiassuntoMcsDettagliato
        Tab = "BilancioRiassuntoMcsDettagliato"
        Chiave = "ID"
        ReorganizeClustered(Tab, Chiave)

        ' BolleDettaglio
        Tab = "BolleDettaglio"
        Chiave = "idAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' BolleIntestazione
        Tab = "BolleIntestazione"
        Chiave = "idAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' BollePiede
        Tab = "BollePiede"
        Chiave = "idAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' BudgetMensili
        Tab = "BudgetMensili"
        Chiave = "IDDebito"
        ReorganizeClustered(Tab, Chiave)

        ' BudgetOng
        Tab = "BudgetOng"
        Chiave = "ID"
        ReorganizeClustered(Tab, Chiave)

        ' BudgetPagamenti
        Tab = "BudgetPagamenti"
        Chiave = "ID"
        ReorganizeClustered(Tab, Chiave)

        ' BudgetRiepilogo
        Tab = "BudgetRiepilogo"
        Chiave = "idAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' BudgetsAttività
        Tab = "BudgetsAttività"
        ' Square-bracket quoting in ReorganizeClustered keeps the accented letter valid in the
        ' identifier, which gives [PK_BudgetsAttività] ON [BudgetsAttività].
        Chiave = "IdAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' BudgetsCoFinanziati
        Tab = "BudgetsCoFinanziati"
        Chiave = "IdAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' BudgetsCoFinanziatori
        Tab = "BudgetsCoFinanziatori"
        Chiave = "IdAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' BudgetsMae
        Tab = "BudgetsMae"
        Chiave = "IdAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' BudgetsMaeQuote
        Tab = "BudgetsMaeQuote"
        Chiave = "IdAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' BudgetVenditeIncassi
        Tab = "BudgetVenditeIncassi"
        Chiave = "ID"
        ReorganizeClustered(Tab, Chiave)

        ' BudgetVenditeMensili
        Tab = "BudgetVenditeMensili"
        Chiave = "IDDebito"
        ReorganizeClustered(Tab, Chiave)

        ' bustedettaglio
        Tab = "bustedettaglio"
        Chiave = "id"
        ReorganizeClustered(Tab, Chiave)

        ' BustePagaIrpef
        Tab = "BustePagaIrpef"
        Chiave = "IdAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' BustePagaLocoLocalCharges
        Tab = "BustePagaLocoLocalCharges"
        Chiave = "IdAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' bustetesta
        Tab = "bustetesta"
        Chiave = "IdBustaPaga"
        ReorganizeClustered(Tab, Chiave)

        ' BusteTestaPagamento
        Tab = "BusteTestaPagamento"
        Chiave = "id"
        ReorganizeClustered(Tab, Chiave)

        ' CalcoloForfait
        Tab = "CalcoloForfait"
        Chiave = "ID"
        ReorganizeClustered(Tab, Chiave)

        ' cambi
        Tab = "cambi"
        Chiave = "ID"
        ReorganizeClustered(Tab, Chiave)

        ' CambiDiretti
        Tab = "CambiDiretti"
        Chiave = "ID"
        ReorganizeClustered(Tab, Chiave)

        ' CambiFissi
        Tab = "CambiFissi"
        Chiave = "ID"
        ReorganizeClustered(Tab, Chiave)

        ' CambiInfoEuro
        Tab = "CambiInfoEuro"
        Chiave = "idAutoNumber"
        ReorganizeClustered(Tab, Chiave)

        ' CambiUic
        Tab = "CambiUic"
        Chiave = "IdAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' CambiUn
        Tab = "CambiUn"
        Chiave = "ID"
        ReorganizeClustered(Tab, Chiave)

        ' cashbalance
        Tab = "cashbalance"
        Chiave = "IdAutoNumber"
        ReorganizeClustered(Tab, Chiave)

        ' Cespiti
        Tab = "Cespiti"
        Chiave = "IDAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' CespitiAmmortamenti
        Tab = "CespitiAmmortamenti"
        Chiave = "IDAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' CespitiGareOfferte
        Tab = "CespitiGareOfferte"
        Chiave = "IDAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' CespitiOfferte
        Tab = "CespitiOfferte"
        Chiave = "IDAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' chiamate
        Tab = "chiamate"
        Chiave = "IDChiamata"
        ReorganizeClustered(Tab, Chiave)

        ' ClientiAnticipoFatture
        Tab = "ClientiAnticipoFatture"
        Chiave = "ID"
        ReorganizeClustered(Tab, Chiave)

        ' ClientiCrediti
        Tab = "ClientiCrediti"
        Chiave = "IdDebito"
        ReorganizeClustered(Tab, Chiave)

        ' ClientiFattureAnticipate
        Tab = "ClientiFattureAnticipate"
        Chiave = "IdAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' ClientiImpegniContatore
        Tab = "ClientiImpegniContatore"
        Chiave = "IDAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' ClientiImpegniProgetti
        Tab = "ClientiImpegniProgetti"
        Chiave = "IDAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' ClientiImpegniProgettiTesta
        Tab = "ClientiImpegniProgettiTesta"
        Chiave = "IDAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' ClientiImpegniSpesi
        Tab = "ClientiImpegniSpesi"
        Chiave = "IDAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' ClientiIncassi
        Tab = "ClientiIncassi"
        Chiave = "ID"
        ReorganizeClustered(Tab, Chiave)

        ' ClientiRateIncassi
        Tab = "ClientiRateIncassi"
        Chiave = "ID"
        ReorganizeClustered(Tab, Chiave)

        ' ClientiRiba
        Tab = "ClientiRiba"
        Chiave = "ID"
        ReorganizeClustered(Tab, Chiave)

        ' ClientiRibaEmesse
        Tab = "ClientiRibaEmesse"
        Chiave = "IdAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' CodiceRegione
        Tab = "CodiceRegione"
        Chiave = "IdRegione"
        ReorganizeClustered(Tab, Chiave)

        ' comuni
        Tab = "comuni"
        Chiave = "IdAutoNumber"
        ReorganizeClustered(Tab, Chiave)

        ' CondizioniPagamento
        Tab = "CondizioniPagamento"
        Chiave = "IDPagamento"
        ReorganizeClustered(Tab, Chiave)

        ' CondizioniPagamentoDecorrenza
        Tab = "CondizioniPagamentoDecorrenza"
        Chiave = "IDDecorrenza"
        ReorganizeClustered(Tab, Chiave)

        ' CondizioniPagamentoTipoIncasso
        Tab = "CondizioniPagamentoTipoIncasso"
        Chiave = "IdTipoRimessa"
        ReorganizeClustered(Tab, Chiave)

        ' contatoreND
        Tab = "contatoreND"
        Chiave = "Id"
        ' contatoreND and contatorepd, like contattidaelenco and the other contatti tables below,
        ' begin with "conta" and not "conti". They never match the "conti*" pattern whatever the
        ' comparison mode, so they get a plain REORGANIZE.
        ReorganizeClustered(Tab, Chiave)

        ' contatorepd
        Tab = "contatorepd"
        Chiave = "Id"
        ReorganizeClustered(Tab, Chiave)

        ' Contatti
        Tab = "Contatti"
        Chiave = "IdAutoNumber"
        ReorganizeClustered(Tab, Chiave)

        ' contattidaelenco
        Tab = "contattidaelenco"
        Chiave = "IDFunzione"
        ReorganizeClustered(Tab, Chiave)

        ' contattiIndAmm
        Tab = "contattiIndAmm"
        Chiave = "IdAutoNumber"
        ReorganizeClustered(Tab, Chiave)

        ' contattiIndSped
        Tab = "contattiIndSped"
        Chiave = "IdAutoNumber"
        ReorganizeClustered(Tab, Chiave)

        ' contattiRinnovi
        Tab = "contattiRinnovi"
        Chiave = "IdAutoNumber"
        ReorganizeClustered(Tab, Chiave)

        ' ContattiSedi
        Tab = "ContattiSedi"
        Chiave = "idAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' conti
        Tab = "conti"
        Chiave = "IdAutoNumber"
        ' conti matches the "conti*" pattern in ReorganizeClustered, so its statement ends with
        ' WITH ( LOB_COMPACTION = ON ). contiTitoli in the next block matches in the same way
        ' because of its lowercase prefix.
        ReorganizeClustered(Tab, Chiave)

        ' contiTitoli
        Tab = "contiTitoli"
        Chiave = "Id"
        ReorganizeClustered(Tab, Chiave)

        ' ContiBadge
        Tab = "ContiBadge"
        Chiave = "idAutonumber"
        ' ContiBadge, ContiDipendenze, ContiForfait, ContiIrap and ContiOneriStruttura start with
        ' an uppercase C. Under VB's default Option Compare Binary they do not match "conti*" and
        ' get a plain REORGANIZE. Under Option Compare Text they would match and get the LOB
        ' clause.
        ReorganizeClustered(Tab, Chiave)

        ' ContiDipendenze
        Tab = "ContiDipendenze"
        Chiave = "IDAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' ContiForfait
        Tab = "ContiForfait"
        Chiave = "IDAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' ContiIrap
        Tab = "ContiIrap"
        Chiave = "IdAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' ContiOneriStruttura
        Tab = "ContiOneriStruttura"
        Chiave = "Id"
        ReorganizeClustered(Tab, Chiave)

        ' contributi
        Tab = "contributi"
        Chiave = "idContributo"
        ' The fifth letter of contributi is "r", not "i", so the name does not fit "conti*" and no
        ' LOB clause is added.
        ReorganizeClustered(Tab, Chiave)

        ' ControlloProceduraAcquisti
        Tab = "ControlloProceduraAcquisti"
        Chiave = "IdAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' countryrapresentative
        Tab = "countryrapresentative"
        Chiave = "IdAutoNumber"
        ReorganizeClustered(Tab, Chiave)

        ' CoverList
        Tab = "CoverList"
        Chiave = "Id"
        ReorganizeClustered(Tab, Chiave)

        ' DateBilancio
        Tab = "DateBilancio"
        Chiave = "Id"
        ReorganizeClustered(Tab, Chiave)

        ' datereport
        Tab = "datereport"
        Chiave = "IdAutoNumber"
        ReorganizeClustered(Tab, Chiave)

        ' DatiAzienda
        Tab = "DatiAzienda"
        Chiave = "ID"
        ReorganizeClustered(Tab, Chiave)

        ' DatiGenerali
        Tab = "DatiGenerali"
        Chiave = "ID"
        ReorganizeClustered(Tab, Chiave)

        ' DipAnagrafica
        Tab = "DipAnagrafica"
        Chiave = "IdAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' DipBudget
        Tab = "DipBudget"
        Chiave = "IdAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' DipCartellini
        Tab = "DipCartellini"
        Chiave = "IdAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' DipCcnl
        Tab = "DipCcnl"
        Chiave = "IdAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' DipCenco
        Tab = "DipCenco"
        Chiave = "IdAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' DipContratti
        Tab = "DipContratti"
        Chiave = "IdAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' DipGiornilavoro
        Tab = "DipGiornilavoro"
        Chiave = "IdAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' DipOrariLavoro
        Tab = "DipOrariLavoro"
        Chiave = "IdAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' DipTipo
        Tab = "DipTipo"
        Chiave = "IdAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' directorysede
        Tab = "directorysede"
        Chiave = "IdAutoNumber"
        ReorganizeClustered(Tab, Chiave)

        ' dizionario
        Tab = "dizionario"
        Chiave = "IdAutoNumber"
        ReorganizeClustered(Tab, Chiave)

        ' ElaborazioniBilanci
        Tab = "ElaborazioniBilanci"
        Chiave = "Id"
        ReorganizeClustered(Tab, Chiave)

        ' Elencocoordinamenti
        Tab = "Elencocoordinamenti"
        Chiave = "idAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' ElencoFiles
        Tab = "ElencoFiles"
        Chiave = "IdTabella"
        ReorganizeClustered(Tab, Chiave)

        ' ElencoFilesScadenze
        Tab = "ElencoFilesScadenze"
        Chiave = "IdTabella"
        ReorganizeClustered(Tab, Chiave)

        ' ElencoFondi
        Tab = "ElencoFondi"
        Chiave = "idAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' elencoreports
        Tab = "elencoreports"
        Chiave = "IdAutoNumber"
        ReorganizeClustered(Tab, Chiave)

        ' elencosedi
        Tab = "elencosedi"
        Chiave = "IdSede"
        ReorganizeClustered(Tab, Chiave)

        ' ElencoSediDipendenze
        Tab = "ElencoSediDipendenze"
        Chiave = "idDipendenze"
        ReorganizeClustered(Tab, Chiave)

        ' ElencoTabelle
        Tab = "ElencoTabelle"
        Chiave = "IDAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' ElencoTabelleInstallazione
        Tab = "ElencoTabelleInstallazione"
        Chiave = "IDAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' F24Debiti
        Tab = "F24Debiti"
        Chiave = "ID"
        ReorganizeClustered(Tab, Chiave)

        ' F24Gruppi
        Tab = "F24Gruppi"
        Chiave = "IdGruppoF24"
        ReorganizeClustered(Tab, Chiave)

        ' F24Riclassifica
        Tab = "F24Riclassifica"
        Chiave = "ID"
        ReorganizeClustered(Tab, Chiave)

        ' finanziatore
        Tab = "finanziatore"
        Chiave = "IdFinanziatoreComodo"
        ReorganizeClustered(Tab, Chiave)

        ' FlagFatto
        Tab = "FlagFatto"
        Chiave = "ID"
        ReorganizeClustered(Tab, Chiave)

        ' FornitoriAcquisti
        Tab = "FornitoriAcquisti"
        Chiave = "IdDebito"
        ReorganizeClustered(Tab, Chiave)

        ' FornitoriAcquistiPagamenti
        Tab = "FornitoriAcquistiPagamenti"
        Chiave = "ID"
        ReorganizeClustered(Tab, Chiave)

        ' FornitoriDebiti
        Tab = "FornitoriDebiti"
        Chiave = "IdDebito"
        ReorganizeClustered(Tab, Chiave)

        ' FornitoriEmettiPagamenti
        Tab = "FornitoriEmettiPagamenti"
        Chiave = "IdAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' FornitoriPagamenti
        Tab = "FornitoriPagamenti"
        Chiave = "ID"
        ReorganizeClustered(Tab, Chiave)

        ' FornitoriPreparaPagamenti
        Tab = "FornitoriPreparaPagamenti"
        Chiave = "IdAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' FornitoriRatePagamenti
        Tab = "FornitoriRatePagamenti"
        Chiave = "ID"
        ReorganizeClustered(Tab, Chiave)

        ' funzione
        Tab = "funzione"
        Chiave = "IdFunzione"
        ReorganizeClustered(Tab, Chiave)

        ' gruppicoge
        Tab = "gruppicoge"
        Chiave = "idAutonumber"
        ' gruppicoge is not equal to the exact pattern "GruppiCogeRiclCee", so its index is the
        ' ordinary [PK_gruppicoge].
        ReorganizeClustered(Tab, Chiave)

        ' GruppiCogeRiclCee
        Tab = "GruppiCogeRiclCee"
        Chiave = "IDAutonumber"
        ' GruppiCogeRiclCee is the one table in the list that satisfies the exact Like test in
        ' ReorganizeClustered. Its statement therefore targets [PK_GruppiCogeRiclCee_1] rather
        ' than [PK_GruppiCogeRiclCee].
        ReorganizeClustered(Tab, Chiave)

        ' indirizzomail
        Tab = "indirizzomail"
        Chiave = "IdAutoNumber"
        ReorganizeClustered(Tab, Chiave)

        ' info_amministrative
        Tab = "info_amministrative"
        Chiave = "idInfoAmministrative"
        ReorganizeClustered(Tab, Chiave)

        ' IvaAliquotaStandard
        Tab = "IvaAliquotaStandard"
        Chiave = "IdAutoNumber"
        ReorganizeClustered(Tab, Chiave)

        ' IvaSezionale
        Tab = "IvaSezionale"
        Chiave = "IdAutoNumber"
        ReorganizeClustered(Tab, Chiave)

        ' IvaSezionaliSigle
        Tab = "IvaSezionaliSigle"
        Chiave = "IdAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' IvaTabellaContiUtili
        Tab = "IvaTabellaContiUtili"
        Chiave = "IdAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' IvaTipoTrattamento
        Tab = "IvaTipoTrattamento"
        Chiave = "IdAutoNumber"
        ReorganizeClustered(Tab, Chiave)

        ' IvaTraCorrispettivi
        Tab = "IvaTraCorrispettivi"
        Chiave = "IdAutoNumber"
        ReorganizeClustered(Tab, Chiave)

        ' IvaTrattamento
        Tab = "IvaTrattamento"
        Chiave = "IdAutoNumber"
        ReorganizeClustered(Tab, Chiave)

        ' Lettera
        Tab = "Lettera"
        Chiave = "IdAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' LggProgetto
        Tab = "LggProgetto"
        Chiave = "IdAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' link_programma
        Tab = "link_programma"
        Chiave = "id"
        ReorganizeClustered(Tab, Chiave)

        ' LiquidazioneIva
        Tab = "LiquidazioneIva"
        Chiave = "idAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' Lotti
        Tab = "Lotti"
        Chiave = "idAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' LottiDettaglio
        Tab = "LottiDettaglio"
        Chiave = "idAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' macroconticoge
        Tab = "macroconticoge"
        Chiave = "IDMacro"
        ReorganizeClustered(Tab, Chiave)

        ' Mutui
        Tab = "Mutui"
        Chiave = "Id"
        ReorganizeClustered(Tab, Chiave)

        ' MutuiRate
        Tab = "MutuiRate"
        Chiave = "IdAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' MutuiTipi
        Tab = "MutuiTipi"
        Chiave = "IdAutoNumber"
        ReorganizeClustered(Tab, Chiave)

        ' NaturaServizi
        Tab = "NaturaServizi"
        Chiave = "idAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' NotaDescrizone
        Tab = "NotaDescrizone"
        Chiave = "idAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' NotaDettaglio
        Tab = "NotaDettaglio"
        Chiave = "idAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' NotaIntestazione
        Tab = "NotaIntestazione"
        Chiave = "idAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' NoteDiDebito
        Tab = "NoteDiDebito"
        Chiave = "idAutoNumber"
        ReorganizeClustered(Tab, Chiave)

        ' OrdineBilancio
        Tab = "OrdineBilancio"
        Chiave = "IDMacro"
        ReorganizeClustered(Tab, Chiave)

        ' OrdineDettaglio
        Tab = "OrdineDettaglio"
        Chiave = "idAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' ordineIntestazione
        Tab = "ordineIntestazione"
        Chiave = "idAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' OrdinePiede
        Tab = "OrdinePiede"
        Chiave = "idAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' ParametriValoriStorici
        Tab = "ParametriValoriStorici"
        Chiave = "ID"
        ReorganizeClustered(Tab, Chiave)

        ' Partitadoppia
        Tab = "Partitadoppia"
        Chiave = "IDTransazione"
        ' Partitadoppia begins with an uppercase P, so the lowercase pattern "*partitadoppia*"
        ' decides the LOB clause according to the module's comparison mode. Binary comparison
        ' gives no match and a plain REORGANIZE, and text comparison gives a match and adds
        ' LOB_COMPACTION = ON.
        ReorganizeClustered(Tab, Chiave)

        ' partitadoppiaCollegate
        Tab = "partitadoppiaCollegate"
        Chiave = "IDAutonumber"
        ' partitadoppiaCollegate contains the lowercase text "partitadoppia", so it matches under
        ' either comparison mode and gets WITH ( LOB_COMPACTION = ON ). partitadoppiaExtra,
        ' partitadoppiaFiFo, partitadoppiaIntra and partitadoppiaMae behave the same way.
        ReorganizeClustered(Tab, Chiave)


        ' PartitaDoppiaDiffCambi
        Tab = "PartitaDoppiaDiffCambi"
        Chiave = "IDTransazione"
        ' PartitaDoppiaDiffCambi, PartitaDoppiaDiffCambiEco, PartitaDoppiaRipartizioni and
        ' PartitaDoppiaValuta contain "PartitaDoppia" in mixed case. As with Partitadoppia, they
        ' match the pattern only when text comparison is in effect.
        ReorganizeClustered(Tab, Chiave)

        ' PartitaDoppiaDiffCambiEco
        Tab = "PartitaDoppiaDiffCambiEco"
        Chiave = "IDTransazione"
        ReorganizeClustered(Tab, Chiave)

        ' partitadoppiaExtra
        Tab = "partitadoppiaExtra"
        Chiave = "IDTransazione"
        ReorganizeClustered(Tab, Chiave)

        ' partitadoppiaFiFo
        Tab = "partitadoppiaFiFo"
        Chiave = "IDTransazione"
        ReorganizeClustered(Tab, Chiave)

        ' partitadoppiaIntra
        Tab = "partitadoppiaIntra"
        Chiave = "IDTransazione"
        ReorganizeClustered(Tab, Chiave)

        ' partitadoppiaMae
        Tab = "partitadoppiaMae"
        Chiave = "IdAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' PartitaDoppiaRipartizioni
        Tab = "PartitaDoppiaRipartizioni"
        Chiave = "IDAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' PartitaDoppiaValuta
        Tab = "PartitaDoppiaValuta"
        Chiave = "IDTransazione"
        ReorganizeClustered(Tab, Chiave)

        ' PAut
        Tab = "PAut"
        Chiave = "idAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' PAutLiquidity
        Tab = "PAutLiquidity"
        Chiave = "idAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' PAutPendingPayments
        Tab = "PAutPendingPayments"
        Chiave = "idAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' PAutRequests
        Tab = "PAutRequests"
        Chiave = "idAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' PercipientiDettaglio
        Tab = "PercipientiDettaglio"
        Chiave = "id"
        ReorganizeClustered(Tab, Chiave)

        ' PercipientiIrpef
        Tab = "PercipientiIrpef"
        Chiave = "IdAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' PercipientiTesta
        Tab = "PercipientiTesta"
        Chiave = "IdPercipientiPaga"
        ReorganizeClustered(Tab, Chiave)

        ' PercipientiTestaPagamento
        Tab = "PercipientiTestaPagamento"
        Chiave = "id"
        ReorganizeClustered(Tab, Chiave)

        ' Personale
        Tab = "Personale"
        Chiave = "idPersona"
        ReorganizeClustered(Tab, Chiave)

        ' PersonaleAcconti
        Tab = "PersonaleAcconti"
        Chiave = "idAutoNumber"
        ReorganizeClustered(Tab, Chiave)

        ' Personaledettagli
        Tab = "Personaledettagli"
        Chiave = "idAutoNumber"
        ReorganizeClustered(Tab, Chiave)

        ' PortafoglioCrediti
        Tab = "PortafoglioCrediti"
        Chiave = "ID"
        ReorganizeClustered(Tab, Chiave)

        ' PortafoglioDisponibile
        Tab = "PortafoglioDisponibile"
        Chiave = "ID"
        ReorganizeClustered(Tab, Chiave)

        ' PortafoglioSbf
        Tab = "PortafoglioSbf"
        Chiave = "ID"
        ReorganizeClustered(Tab, Chiave)

        ' Previsionale
        Tab = "Previsionale"
        Chiave = "IdAutoNumber"
        ReorganizeClustered(Tab, Chiave)

        ' PrevisionaleAnno
        Tab = "PrevisionaleAnno"
        Chiave = "IdAutoNumber"
        ReorganizeClustered(Tab, Chiave)

        ' PrevisionaleDebiti
        Tab = "PrevisionaleDebiti"
        Chiave = "IdAutoNumber"
        ReorganizeClustered(Tab, Chiave)

        ' progetti
        Tab = "progetti"
        Chiave = "IdAutoNumber"
        ReorganizeClustered(Tab, Chiave)

        ' progettiarchivio
        Tab = "progettiarchivio"
        Chiave = "ID"
        ReorganizeClustered(Tab, Chiave)

        ' ProgettiAttività
        Tab = "ProgettiAttività"
        Chiave = "IdAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' ProgettiDettaglioAttività
        Tab = "ProgettiDettaglioAttività"
        Chiave = "IdAutoNumber"
        ReorganizeClustered(Tab, Chiave)

        ' ProgettiDettaglioImmobilizzi
        Tab = "ProgettiDettaglioImmobilizzi"
        Chiave = "IdAutoNumber"
        ReorganizeClustered(Tab, Chiave)

        ' ProgettiDettaglioImmobilizziPagamenti
        Tab = "ProgettiDettaglioImmobilizziPagamenti"
        Chiave = "ID"
        ReorganizeClustered(Tab, Chiave)

        ' ProgettiDettaglioRecuperi
        Tab = "ProgettiDettaglioRecuperi"
        Chiave = "IDAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' ProgettiDipendenze
        Tab = "ProgettiDipendenze"
        Chiave = "IDAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' progettiLotti
        Tab = "progettiLotti"
        Chiave = "Id"
        ReorganizeClustered(Tab, Chiave)

        ' ProgettiProposta_AttivitàBudget
        Tab = "ProgettiProposta_AttivitàBudget"
        Chiave = "IdAutonumber"
        ' Underscores and accented letters are kept as written inside the brackets, which gives
        ' [PK_ProgettiProposta_AttivitàBudget].
        ReorganizeClustered(Tab, Chiave)

        ' Progettiproposte
        Tab = "Progettiproposte"
        Chiave = "IdAutoNumber"
        ReorganizeClustered(Tab, Chiave)

        ' ProgettiProposte_1ObiettivoGenerale
        Tab = "ProgettiProposte_1ObiettivoGenerale"
        Chiave = "IdAutonumber"
        ' A digit after the underscore is also fine inside a bracketed identifier, so the
        ' statement reads ALTER INDEX [PK_ProgettiProposte_1ObiettivoGenerale] ON
        ' [ProgettiProposte_1ObiettivoGenerale] REORGANIZE.
        ReorganizeClustered(Tab, Chiave)

        ' ProgettiProposte_2ObiettivoSpecifico
        Tab = "ProgettiProposte_2ObiettivoSpecifico"
        Chiave = "IdAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' ProgettiProposte_Attività
        Tab = "ProgettiProposte_Attività"
        Chiave = "IdAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' ProgettiProposte_AttivitàDettaglio
        Tab = "ProgettiProposte_AttivitàDettaglio"
        Chiave = "IdAutoNumber"
        ReorganizeClustered(Tab, Chiave)

        ' Progettiproposte_beneficiari
        Tab = "Progettiproposte_beneficiari"
        Chiave = "Idautonumber"
        ReorganizeClustered(Tab, Chiave)

        ' ProgettiProposte_CondizioniEsterne
        Tab = "ProgettiProposte_CondizioniEsterne"
        Chiave = "idAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' ProgettiProposte_Conti
        Tab = "ProgettiProposte_Conti"
        Chiave = "IdAutoNumber"
        ReorganizeClustered(Tab, Chiave)

        ' Progettiproposte_contributi
        Tab = "Progettiproposte_contributi"
        Chiave = "idAutoNumber"
        ReorganizeClustered(Tab, Chiave)

        ' Progettiproposte_datereport
        Tab = "Progettiproposte_datereport"
        Chiave = "idAutoNumber"
        ReorganizeClustered(Tab, Chiave)

        ' ProgettiProposte_FontiVerifica
        Tab = "ProgettiProposte_FontiVerifica"
        Chiave = "idAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' ProgettiProposte_Indicatori
        Tab = "ProgettiProposte_Indicatori"
        Chiave = "idAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' Progettiproposte_info_amministrative
        Tab = "Progettiproposte_info_amministrative"
        Chiave = "idAutoNumber"
        ReorganizeClustered(Tab, Chiave)

        ' Progettiproposte_personale
        Tab = "Progettiproposte_personale"
        Chiave = "idAutoNumber"
        ReorganizeClustered(Tab, Chiave)

        ' ProgettiProposte_RisultatiAttesi
        Tab = "ProgettiProposte_RisultatiAttesi"
        Chiave = "IdAutoNumber"
        ReorganizeClustered(Tab, Chiave)

        ' Progettiproposte_teamprogetti
        Tab = "Progettiproposte_teamprogetti"
        Chiave = "idAutoNumber"
        ReorganizeClustered(Tab, Chiave)

        ' ProgettiReports
        Tab = "ProgettiReports"
        Chiave = "IDAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' ProgettiSedi
        Tab = "ProgettiSedi"
        Chiave = "idAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' progettiServizi
        Tab = "progettiServizi"
        Chiave = "Id"
        ReorganizeClustered(Tab, Chiave)

        ' progettitermine
        Tab = "progettitermine"
        Chiave = "IdAutoNumber"
        ReorganizeClustered(Tab, Chiave)

        ' ProgettiTermineHq
        Tab = "ProgettiTermineHq"
        Chiave = "IdAutoNumber"
        ReorganizeClustered(Tab, Chiave)

        ' ProgettiTitoli
        Tab = "ProgettiTitoli"
        Chiave = "idAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' ProgettiTransfers
        Tab = "ProgettiTransfers"
        Chiave = "IDAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' ProjectFlussi
        Tab = "ProjectFlussi"
        Chiave = "ID"
        ReorganizeClustered(Tab, Chiave)

        ' ProjectManagement
        Tab = "ProjectManagement"
        Chiave = "ID"
        ReorganizeClustered(Tab, Chiave)

        ' ProventiForfait
        Tab = "ProventiForfait"
        Chiave = "IdAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' ProventiPartners
        Tab = "ProventiPartners"
        Chiave = "IdAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' ProventiRicavi
        Tab = "ProventiRicavi"
        Chiave = "IdAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' RibaDistinte
        Tab = "RibaDistinte"
        Chiave = "IdAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' RibaInsolute
        Tab = "RibaInsolute"
        Chiave = "IDautonumber"
        ReorganizeClustered(Tab, Chiave)

        ' risorse
        Tab = "risorse"
        Chiave = "IDFornitore"
        ' The name risorse matches neither pattern nor the exact GruppiCogeRiclCee test, so it
        ' takes the default path: [PK_risorse] with a plain REORGANIZE.
        ReorganizeClustered(Tab, Chiave)

        ' ruoloong
        Tab = "ruoloong"
        Chiave = "IdRuolo"
        ReorganizeClustered(Tab, Chiave)

        ' Scadenze
        Tab = "Scadenze"
        Chiave = "ID"
        ReorganizeClustered(Tab, Chiave)

        ' ScadenziarioChiuso
        Tab = "ScadenziarioChiuso"
        Chiave = "IDAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' settore
        Tab = "settore"
        Chiave = "idAutoNumber"
        ReorganizeClustered(Tab, Chiave)

        ' settori
        Tab = "settori"
        Chiave = "idSettore"
        ReorganizeClustered(Tab, Chiave)

        ' sottosettori
        Tab = "sottosettori"
        Chiave = "IdSottoTipo"
        ReorganizeClustered(Tab, Chiave)

        ' StagionalitàMesi
        Tab = "StagionalitàMesi"
        Chiave = "ID"
        ReorganizeClustered(Tab, Chiave)

        ' StampaIva
        Tab = "StampaIva"
        Chiave = "ID"
        ReorganizeClustered(Tab, Chiave)

        ' StampaLgg
        Tab = "StampaLgg"
        Chiave = "ID"
        ReorganizeClustered(Tab, Chiave)

        ' stati
        Tab = "stati"
        Chiave = "IdStato"
        ReorganizeClustered(Tab, Chiave)

        ' StoriaMailing
        Tab = "StoriaMailing"
        Chiave = "IdAutonumber"
        ReorganizeClustered(Tab, Chiave)

        ' StoriaSynchro
        Tab = "StoriaSynchro"
        Chiave = "ID"
        ReorganizeClustered(Tab, Chiave)

        ' TabellaContiUtiliFlag
        Tab = "TabellaContiUtiliFlag"
        Chiave = "Id"
        ReorganizeClustered(Tab, Chiave)

        ' TabellaMae
        Tab = "TabellaMae"
        Chiave = "idautonumber"
        ReorganizeClustered(Tab, Chiave)

        ' TabellaUn
        Tab = "TabellaUn"
        Chiave = "idautonumber"
        ReorganizeClustered(Tab, Chiave)

        ' tabellecontatori
        Tab = "tabellecontatori"
        Chiave = "Id"
        ReorganizeClustered(Tab, Chiave)

        ' teamprogetti
        Tab = "teamprogetti"
        Chiave = "IdTeam"
        ReorganizeClustered(Tab, Chiave)

        ' tipi_di_conto
        Tab = "tipi_di_conto"
        Chiave = "idautonumber"
        ReorganizeClustered(Tab, Chiave)

        ' tipilistino
        Tab = "tipilistino"
        Chiave = "idautonumber"
        ReorganizeClustered(Tab, Chiave)

        ' tipo_infoamministrative
        Tab = "tipo_infoamministrative"
        Chiave = "IdTipoInfoAmm"
        ReorganizeClustered(Tab, Chiave)

        ' Transfershq
        Tab = "Transfershq"
        Chiave = "IdAutoNumber"
        ReorganizeClustered(Tab, Chiave)

        ' Utile
        Tab = "Utile"
        Chiave = "idautonumber"
        ReorganizeClustered(Tab, Chiave)

        ' valute
        Tab = "valute"
        Chiave = "IdAutoNumber"
        ReorganizeClustered(Tab, Chiave)

        ' valuteLoco
        Tab = "valuteLoco"
        Chiave = "IdAutoNumber"
        ReorganizeClustered(Tab, Chiave)

        ' ZoneGeografiche
        Tab = "ZoneGeografiche"
        Chiave = "idAutonumber"
        ' ZoneGeografiche is the last table in the list. Once this call returns, the module-level
        ' sql holds the statement for [PK_ZoneGeografiche], unless that statement raised an error
        ' before sql was assigned.
        ReorganizeClustered(Tab, Chiave)
    End Sub
    ''' <summary>
    ''' Reorganizes the primary-key index of one table. The index name comes from the table name as
    ''' PK_&lt;Tabella&gt;, with a _1 suffix for GruppiCogeRiclCee, and LOB compaction is requested
    ''' for names matching "*partitadoppia*" or "conti*". The statement is assembled in the
    ''' module-level sql and executed on cn. Any error is swallowed, so the caller gets no signal
    ''' that a table failed. Neither parameter is assigned, so passing them ByRef leaves the
    ''' caller's variables unchanged.
    ''' </summary>
    Private Sub ReorganizeClustered(ByRef Tabella As String, ByRef Chiave As String)
        ' Any failure while building or executing the statement jumps to errReorganize, which sits
        ' directly before End Sub, so the routine returns normally.
        On Error GoTo errReorganize
        sql = ""
        ' The identifier opens with a square bracket here and is closed only after the optional
        ' suffix below, so the suffix ends up inside the index name. For example, "Acquisti"
        ' becomes [PK_Acquisti].
        sql = "ALTER INDEX [PK_" & Tabella
        ' The pattern has no wildcards, so Like works as an equality test that follows the
        ' module's Option Compare setting. Under binary comparison the case must agree exactly.
        If Tabella Like "GruppiCogeRiclCee" Then
            sql = sql & "_1"
        End If
        sql = sql & "]"
        ' The CRLF line breaks and indentation only make the text readable; SQL Server treats them
        ' as whitespace. The bracketed table name is the object the index belongs to.
        sql = sql & vbCrLf & "  ON [" & Tabella & "]"
        ' REORGANIZE defragments the leaf level of the existing index in place and runs online.
        ' Unlike a rebuild, it does not update the index statistics.
        sql = sql & vbCrLf & "  REORGANIZE "
        ' The two patterns are tested with Or, so one match adds the clause. Worked case: "conti"
        ' fails "*partitadoppia*" but fits "conti*", and the final text is ALTER INDEX [PK_conti]
        ' ON [conti] REORGANIZE WITH ( LOB_COMPACTION = ON ), spread over four lines. Case rules
        ' follow Option Compare, as in the earlier test.
        If Tabella Like "*partitadoppia*" Or Tabella Like "conti*" Then
            ' LOB_COMPACTION compacts pages that hold large-object column data. SQL Server already
            ' uses ON when the option is left out of REORGANIZE, so the clause states the setting
            ' explicitly for the matching tables.
            sql = sql & vbCrLf & "  WITH ( LOB_COMPACTION = ON )"
        End If
        ' The statement returns no rows and runs on the shared connection, so it is subject to
        ' that connection's command timeout and any transaction open on cn.
        cn.Execute(sql)
        ' Exit Sub stops the success path from falling into the handler label.
        Exit Sub
' The handler is empty: the error is neither logged nor rethrown, and control returns to
' RiorganizzaClusterd, which moves on to the next table.
errReorganize:
    End Sub


    ''' <summary>
    ''' Builds a full offline rebuild of a single index and executes it on cn, sharing the
    ''' module-level sql string with ReorganizeClustered. Here Chiave is the literal index name, not
    ''' a column name, so the caller must pass the index's actual name. A wrong name makes the
    ''' statement fail, and that error is discarded in the same way.
    ''' </summary>
    Private Sub RestoreIndex(ByRef Tabella As String, ByRef Chiave As String)
        ' Errors go to errRestoreIndex, which also falls straight to End Sub, so a failed rebuild
        ' returns silently.
        On Error GoTo errRestoreIndex
        ' Both names are bracketed exactly as passed. With Chiave = "PK_valute" and Tabella =
        ' "valute", the statement starts ALTER INDEX [PK_valute] ON [valute].
        sql = "ALTER INDEX [" & Chiave & "] ON [" & Tabella & "]"
        ' REBUILD recreates the index from scratch. Unlike REORGANIZE, it refreshes the index
        ' statistics. PARTITION = ALL covers every partition and reduces to the single partition
        ' of a non-partitioned index.
        sql = sql & vbCrLf & " REBUILD PARTITION = ALL "
        sql = sql & vbCrLf & " WITH ( "
        ' With PAD_INDEX OFF, intermediate-level pages are filled without extra free space,
        ' whatever fill factor the index has.
        sql = sql & vbCrLf & " PAD_INDEX  = OFF, "
        ' With STATISTICS_NORECOMPUTE OFF, automatic statistics updates stay enabled for this
        ' index after the rebuild.
        sql = sql & vbCrLf & " STATISTICS_NORECOMPUTE  = OFF, "
        ' Row and page locks both remain allowed, so normal queries can keep using fine-grained
        ' locking on the rebuilt index.
        sql = sql & vbCrLf & " ALLOW_ROW_LOCKS  = ON, "
        sql = sql & vbCrLf & " ALLOW_PAGE_LOCKS  = ON, "
        ' With ONLINE = OFF, the rebuild holds locks that block other access to the table until it
        ' finishes. Callers should run it when the table is not in use.
        sql = sql & vbCrLf & " ONLINE = OFF, "
        ' With SORT_IN_TEMPDB OFF, the intermediate sort runs in the index's own filegroup, so
        ' that filegroup needs free space for the sort.
        sql = sql & vbCrLf & " SORT_IN_TEMPDB = OFF "
        sql = sql & vbCrLf & " )"

        ' This is executed on the same shared connection as the reorganize statements, so the
        ' connection's timeout also limits how long the rebuild may run.
        cn.Execute(sql)
        Exit Sub
' This empty handler discards the error, as errReorganize does, and returns to the caller without
' any indication of failure.
errRestoreIndex:
    End Sub


End Module
