' Walks one fixed sequence of table and column name pairs and hands each pair, in the order
' written, to AddKeySynchro or to Add_IndexSynchro. Two local strings carry every pair: a block
' overwrites the table name, then the column name, then makes the call, so the order of blocks on
' the page is exactly the order of calls. The first stretch calls only AddKeySynchro and the
' second only Add_IndexSynchro, so every key request comes before every index request. There is no
' loop, array or lookup, and the routine reads no return value from either helper.
Partial Module AggiungiKeys
    ''' <summary>
    ''' Builds keys and then indexes from two fixed lists of table and column names, always in the
    ''' order written. Each name is a literal passed exactly as spelled and cased here. This routine
    ''' never checks whether a table or column exists and never skips a pair already handled; both
    ''' cases are left to AddKeySynchro and Add_IndexSynchro.
    ''' </summary>
    Public Sub AggiungiClusteredSynchro()
        ' Tabella and IdCampo are overwritten before every call. Despite its name, IdCampo holds
        ' the key column only in the first pass; in the index pass it holds the column to index.
        Dim Tabella As String
        ' Both locals start as Nothing, and each block shown assigns both of them before its call,
        ' so no helper ever receives Nothing. Keep that pattern when adding blocks, because a
        ' block that assigns only IdCampo silently sends the table name left over from the block
        ' above.
        Dim IdCampo As String

        ' Key pass: 262 entries, one per table, in roughly alphabetical order of table name. All
        ' of them run before the first index entry, so a failure anywhere in this pass means no
        ' index is requested at all.
        Tabella = "AbilitazioneAccessi"
        ' The key column is chosen per table and is not always an autonumber column. ID, Id,
        ' IdDebito, IDTransazione and other columns appear below, each in the casing its table
        ' uses.
        IdCampo = "idAutoNumber"
        ' The first call receives the pair ("AbilitazioneAccessi", "idAutoNumber"). Each call
        ' returns before the next assignment runs, so a helper never sees a pair that is only half
        ' updated.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "Acquisti"
        IdCampo = "IdAutonumber"
        ' Acquisti is keyed here on IdAutonumber. Near the top of the index list it also gets 13
        ' index entries, from DataReport through NumeroTransazione, which makes it one of the most
        ' heavily indexed tables.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "AcquistiPagamenti"
        IdCampo = "idAutonumber"
        ' AcquistiPagamenti spells its key column idAutonumber, with a lowercase i, while Acquisti
        ' above uses IdAutonumber. Each spelling reaches AddKeySynchro exactly as typed, so
        ' copying a block to a new table also copies its casing.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "AltriDebiti"
        ' AltriDebiti, ClientiCrediti, FornitoriAcquisti and FornitoriDebiti are keyed on
        ' IdDebito, and BudgetMensili and BudgetVenditeMensili on IDDebito, rather than on an
        ' autonumber column.
        IdCampo = "IdDebito"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "AltriDebitiPagamenti"
        IdCampo = "ID"
        ' AltriDebiti, AltriDebitiPagamenti and AltriPagamenti are keyed in this pass but have no
        ' entry in the index list, so this key is the only thing the routine requests for them.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "AltriPagamenti"
        IdCampo = "ID"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "AreaBilOng"
        IdCampo = "idAutonumber"
        ' AreaBilOng is keyed on idAutonumber. Its index entries are split between two places:
        ' IdAreaBil and IdConto in the alphabetical list, and IdAreaEts in the block at the end.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "AreaBilProgetti"
        IdCampo = "idAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "AreeGeografiche"
        IdCampo = "IdAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "AreeGeograficheSede"
        IdCampo = "idAutonumber"
        ' AreeGeograficheSede gets idAutonumber here. In the index pass it gets DataInvio,
        ' IdAreaGeo and IdSede, the last two also being columns of AreeGeografiche.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "AreeProgetti"
        IdCampo = "IdAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "AreeStati"
        IdCampo = "IdAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "banche"
        IdCampo = "idBanca"
        ' The column name here is idBanca. The budget and client tables later index a column
        ' spelled IDBanca, and each spelling is sent as written.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "BancheSedi"
        ' BancheSedi is keyed on the same column name as banche, idBanca.
        IdCampo = "idBanca"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "beneficiari"
        IdCampo = "Idbeneficiari"
        ' beneficiari uses Idbeneficiari, with the table name repeated inside the column name in
        ' lowercase. It has no index entries.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "bilanciomastri"
        ' bilanciomastri is keyed on IDTipoConto. BilancioRiassunto and BilancioRiassuntoMcs index
        ' a column of that name in the second pass.
        IdCampo = "IDTipoConto"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "BilancioRiassunto"
        IdCampo = "ID"
        ' All four BilancioRiassunto tables are keyed on ID in this pass, while their index
        ' columns, listed later, differ from table to table.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "BilancioRiassuntoDettagliato"
        IdCampo = "ID"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "BilancioRiassuntoMcs"
        IdCampo = "ID"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "BilancioRiassuntoMcsDettagliato"
        IdCampo = "ID"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "BilancioSezioniContra"
        IdCampo = "ID"
        ' BilancioSezioniContra is keyed on ID and has no index entries.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "BolleDettaglio"
        ' Every Bolle, Fattura, Nota and Ordine header, detail and footer table is keyed on
        ' idAutonumber. The document ids idBolla and IdOrdine are only indexed in the second pass,
        ' and the Fattura tables get no index entries at all.
        IdCampo = "idAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "BolleIntestazione"
        IdCampo = "idAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "BollePiede"
        IdCampo = "idAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "BudgetMensili"
        IdCampo = "IDDebito"
        ' BudgetMensili gets only this key. BudgetVenditeMensili, keyed on the same column name a
        ' few entries below, also gets four index entries.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "BudgetOng"
        IdCampo = "ID"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "BudgetPagamenti"
        IdCampo = "ID"
        ' BudgetPagamenti is keyed on ID. Its IdDebito column is indexed in the second pass and is
        ' a separate column from this key.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "BudgetRiepilogo"
        IdCampo = "idAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "BudgetsAttività"
        IdCampo = "IdAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "BudgetsCoFinanziati"
        IdCampo = "IdAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "BudgetsCoFinanziatori"
        IdCampo = "IdAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "BudgetsMae"
        IdCampo = "IdAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "BudgetsMaeQuote"
        IdCampo = "IdAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "BudgetVenditeIncassi"
        IdCampo = "ID"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "BudgetVenditeMensili"
        IdCampo = "IDDebito"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "bustedettaglio"
        IdCampo = "id"
        ' bustedettaglio is keyed on a lowercase id. Its link to bustetesta is the idbusta column,
        ' which is indexed in the second pass.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "BustePagaIrpef"
        IdCampo = "IdAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "BustePagaLocoLocalCharges"
        IdCampo = "IdAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "BustePagaStandard"
        IdCampo = "id"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "bustetesta"
        IdCampo = "IdBustaPaga"
        ' bustetesta breaks the pattern of autonumber keys used by the other Buste tables and is
        ' keyed on IdBustaPaga.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "BusteTestaPagamento"
        IdCampo = "id"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "CalcoloForfait"
        IdCampo = "ID"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "cambi"
        IdCampo = "ID"
        ' cambi is keyed on ID, like CambiDiretti, CambiFissi and CambiUn below. cambistati, which
        ' the index pass treats as one of the same group, has no key entry here.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "CambiDiretti"
        IdCampo = "ID"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "CambiFissi"
        IdCampo = "ID"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "CambiInfoEuro"
        IdCampo = "idAutoNumber"
        ' CambiInfoEuro uses idAutoNumber, and CambiUic uses IdAutonumber. Both differ from the ID
        ' key of the other Cambi tables.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "CambiUic"
        IdCampo = "IdAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "CambiUn"
        IdCampo = "ID"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "cashbalance"
        IdCampo = "IdAutoNumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "Cespiti"
        IdCampo = "IDAutonumber"
        ' All four Cespiti tables keyed here use IDAutonumber with an uppercase ID.
        ' CespitiConservazione, CespitiProceduraAcquisti and CespitiTipoBene, which appear only in
        ' the index pass, are not keyed.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "CespitiAmmortamenti"
        IdCampo = "IDAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "CespitiGareOfferte"
        IdCampo = "IDAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "CespitiOfferte"
        IdCampo = "IDAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "chiamate"
        IdCampo = "IDChiamata"
        ' chiamate is keyed on IDChiamata and has no index entries.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ClientiAnticipoFatture"
        IdCampo = "ID"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ClientiCrediti"
        IdCampo = "IdDebito"
        ' ClientiCrediti is keyed on IdDebito. In the index pass it gets eight other columns,
        ' among them IDFornitore and idTransazione.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ClientiFattureAnticipate"
        IdCampo = "IdAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ClientiImpegniContatore"
        IdCampo = "IDAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ClientiImpegniProgetti"
        IdCampo = "IDAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ClientiImpegniProgettiTesta"
        IdCampo = "IDAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ClientiImpegniSpesi"
        IdCampo = "IDAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ClientiIncassi"
        IdCampo = "ID"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ClientiRateIncassi"
        IdCampo = "ID"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ClientiRiba"
        IdCampo = "ID"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ClientiRibaEmesse"
        IdCampo = "IdAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "CodiceRegione"
        IdCampo = "IdRegione"
        ' CodiceRegione is keyed on IdRegione. CodiciTrattPercipienti and CodiciTrattPrevidenza
        ' below use an all-lowercase idautonumber instead.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "CodiciTrattPercipienti"
        IdCampo = "idautonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "CodiciTrattPrevidenza"
        IdCampo = "idautonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "comuni"
        IdCampo = "IdAutoNumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "CondizioniPagamento"
        IdCampo = "IDPagamento"
        ' CondizioniPagamento is keyed on IDPagamento. Several client tables index a column named
        ' IdPagamento or IDPagamento in the second pass.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "CondizioniPagamentoDecorrenza"
        IdCampo = "IDDecorrenza"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "CondizioniPagamentoTipoIncasso"
        IdCampo = "IdTipoRimessa"
        ' CondizioniPagamentoTipoIncasso is keyed on IdTipoRimessa, the same column name
        ' CondizioniPagamento indexes in the second pass.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "contatoreND"
        IdCampo = "Id"
        ' contatoreND and contatorepd are both keyed on Id and have no index entries.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "contatorepd"
        IdCampo = "Id"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "Contatti"
        IdCampo = "IdAutoNumber"
        ' This pass writes the table as Contatti with a capital C, and the index pass writes it as
        ' contatti. Each form is passed unchanged to its own helper.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "contattidaelenco"
        IdCampo = "IDFunzione"
        ' contattidaelenco is keyed on IDFunzione, the same column name that funzione uses as its
        ' key below. Its IDContatto column is indexed in the second pass.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "contattiIndAmm"
        IdCampo = "IdAutoNumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "contattiIndSped"
        IdCampo = "IdAutoNumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "contattiRinnovi"
        IdCampo = "IdAutoNumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ContattiSedi"
        IdCampo = "idAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "conti"
        IdCampo = "IdAutoNumber"
        ' conti is keyed on IdAutoNumber. It gets nine index entries in the alphabetical list and
        ' four more in the end block, where the table is written as CONTI.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "contiTitoli"
        IdCampo = "Id"
        ' The key pass writes contiTitoli and the index pass writes ContiTitoli. Apart from that
        ' casing, the table name is the same.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ContiBadge"
        IdCampo = "idAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ContiDipendenze"
        IdCampo = "IDAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ContiForfait"
        IdCampo = "IDAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ContiIrap"
        IdCampo = "IdAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ContiOneriStruttura"
        IdCampo = "Id"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "contributi"
        ' contributi is keyed on idContributo. Its ID column is a separate entry in the index
        ' pass.
        IdCampo = "idContributo"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ControlloProceduraAcquisti"
        IdCampo = "IdAutonumber"
        ' ControlloProceduraAcquisti is keyed on IdAutonumber. It gets six index entries later,
        ' including DutyDate.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "countryrapresentative"
        IdCampo = "IdAutoNumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "CoverList"
        IdCampo = "Id"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "DateBilancio"
        IdCampo = "Id"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "datereport"
        IdCampo = "IdAutoNumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "DatiAzienda"
        IdCampo = "ID"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "DatiGenerali"
        IdCampo = "ID"
        ' DatiAzienda and DatiGenerali are both keyed on ID and have no index entries.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "DipAnagrafica"
        IdCampo = "IdAutonumber"
        ' Every Dip table keyed from here through DipTipo uses IdAutonumber, and none of them
        ' appears in the index list.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "DipBudget"
        IdCampo = "IdAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "DipCartellini"
        IdCampo = "IdAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "DipCcnl"
        IdCampo = "IdAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "DipCenco"
        IdCampo = "IdAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "DipContratti"
        IdCampo = "IdAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "DipGiornilavoro"
        IdCampo = "IdAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "DipOrariLavoro"
        IdCampo = "IdAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "DipTipo"
        IdCampo = "IdAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "directorysede"
        IdCampo = "IdAutoNumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "dizionario"
        IdCampo = "IdAutoNumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ElaborazioniBilanci"
        IdCampo = "Id"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "Elencocoordinamenti"
        IdCampo = "idAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ElencoFiles"
        IdCampo = "IdTabella"
        ' ElencoFiles and ElencoFilesScadenze share the key column name IdTabella. Neither gets an
        ' index.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ElencoFilesScadenze"
        IdCampo = "IdTabella"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ElencoFondi"
        IdCampo = "idAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "elencoreports"
        IdCampo = "IdAutoNumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "elencosedi"
        IdCampo = "IdSede"
        ' elencosedi is keyed on IdSede. It gets IdStato as its only index.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ElencoSediDipendenze"
        IdCampo = "idDipendenze"
        ' The key column here is idDipendenze, plural. The index pass adds IdDipendenza, singular,
        ' on the same table, and these are two distinct names.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ElencoTabelle"
        IdCampo = "IDAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ElencoTabelleInstallazione"
        IdCampo = "IDAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "F24Debiti"
        IdCampo = "ID"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "F24Gruppi"
        IdCampo = "IdGruppoF24"
        ' F24Gruppi is keyed on IdGruppoF24, while F24Debiti and F24Riclassifica use ID. None of
        ' the F24 tables has an index entry.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "F24Riclassifica"
        IdCampo = "ID"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "fatturaDescrizone"
        IdCampo = "idAutonumber"
        ' fatturaDescrizone is passed exactly as spelled here. A name that does not match the real
        ' table is handed to AddKeySynchro all the same.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "FatturaDettaglio"
        IdCampo = "idAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "FatturaIntestazione"
        IdCampo = "idAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "FatturaPiede"
        IdCampo = "idAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "FattureTipi"
        IdCampo = "IdAutoNumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "finanziatore"
        ' finanziatore is keyed on IdFinanziatoreComodo. idFinanziatore is only indexed in the
        ' second pass, as are the idFinanziatore columns of progetti and progettiarchivio.
        IdCampo = "IdFinanziatoreComodo"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "FlagFatto"
        IdCampo = "ID"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "FornitoriAcquisti"
        IdCampo = "IdDebito"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "FornitoriAcquistiPagamenti"
        IdCampo = "ID"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "FornitoriDebiti"
        IdCampo = "IdDebito"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "FornitoriEmettiPagamenti"
        IdCampo = "IdAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "FornitoriPagamenti"
        IdCampo = "ID"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "FornitoriPreparaPagamenti"
        IdCampo = "IdAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "FornitoriRatePagamenti"
        IdCampo = "ID"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "funzione"
        IdCampo = "IdFunzione"
        ' funzione is keyed on IdFunzione. Personale indexes a column of that name in the second
        ' pass.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "gruppicoge"
        IdCampo = "idAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "GruppiCogeRiclCeeNew"
        IdCampo = "IDAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "indirizzomail"
        IdCampo = "IdAutoNumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "info_amministrative"
        IdCampo = "idInfoAmministrative"
        ' info_amministrative is keyed on idInfoAmministrative. tipo_infoamministrative further
        ' down uses IdTipoInfoAmm.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "IvaAliquotaStandard"
        IdCampo = "IdAutoNumber"
        ' The seven Iva tables from IvaAliquotaStandard to IvaTrattamento get keys only. None
        ' appears in the index list.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "IvaSezionale"
        IdCampo = "IdAutoNumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "IvaSezionaliSigle"
        IdCampo = "IdAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "IvaTabellaContiUtili"
        IdCampo = "IdAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "IvaTipoTrattamento"
        IdCampo = "IdAutoNumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "IvaTraCorrispettivi"
        IdCampo = "IdAutoNumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "IvaTrattamento"
        IdCampo = "IdAutoNumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "Lettera"
        IdCampo = "IdAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "LggProgetto"
        IdCampo = "IdAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "link_programma"
        IdCampo = "id"
        ' link_programma is keyed on a lowercase id.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "LiquidazioneIva"
        IdCampo = "idAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "Lotti"
        IdCampo = "idAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "LottiDettaglio"
        IdCampo = "idAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "macroconticoge"
        ' macroconticoge and OrdineBilancio are both keyed on IDMacro.
        IdCampo = "IDMacro"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "Mutui"
        IdCampo = "Id"
        ' Mutui is keyed on Id, while MutuiRate and MutuiTipi use autonumber columns. None of the
        ' three is indexed.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "MutuiRate"
        IdCampo = "IdAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "MutuiTipi"
        IdCampo = "IdAutoNumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "NaturaServizi"
        IdCampo = "idAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "NotaDescrizone"
        IdCampo = "idAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "NotaDettaglio"
        IdCampo = "idAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "NotaIntestazione"
        IdCampo = "idAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "NoteDiDebito"
        IdCampo = "idAutoNumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "OrdineBilancio"
        IdCampo = "IDMacro"
        ' OrdineBilancio is keyed on IDMacro. It also indexes IDMacroContiCoge and Ordine, which
        ' are column names that GruppiCogeRiclCee and GruppiCogeRiclCeeNew index as well.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "OrdineDettaglio"
        IdCampo = "idAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ordineIntestazione"
        IdCampo = "idAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "OrdinePiede"
        IdCampo = "idAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ParametriValoriStorici"
        IdCampo = "ID"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "Partitadoppia"
        ' Most Partitadoppia variants are keyed on IDTransazione. partitadoppiaCollegate,
        ' partitadoppiaMae and PartitaDoppiaRipartizioni use an autonumber column instead.
        IdCampo = "IDTransazione"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaCollegate"
        IdCampo = "IDAutonumber"
        ' partitadoppiaCollegate is keyed on IDAutonumber. Its index entries are NumeroTransazione
        ' and the numbered NumeroTransazione1 to NumeroTransazione3, plus IDSede.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "PartitaDoppiaDiffCambi"
        IdCampo = "IDTransazione"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "PartitaDoppiaDiffCambiEco"
        IdCampo = "IDTransazione"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaExtra"
        IdCampo = "IDTransazione"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaFiFo"
        IdCampo = "IDTransazione"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaIntra"
        IdCampo = "IDTransazione"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaMae"
        IdCampo = "IdAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "PartitaDoppiaRipartizioni"
        IdCampo = "IDAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "PartitaDoppiaValuta"
        IdCampo = "IDTransazione"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "PAut"
        IdCampo = "idAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "PAutLiquidity"
        IdCampo = "idAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "PAutPendingPayments"
        IdCampo = "idAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "PAutRequests"
        IdCampo = "idAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "PercipientiDettaglio"
        IdCampo = "id"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "PercipientiIrpef"
        IdCampo = "IdAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "PercipientiTesta"
        IdCampo = "IdPercipientiPaga"
        ' PercipientiTesta is keyed on IdPercipientiPaga. This mirrors bustetesta, which is keyed
        ' on IdBustaPaga rather than on its detail link column.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "PercipientiTestaPagamento"
        IdCampo = "id"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "Personale"
        IdCampo = "idPersona"
        ' Personale is keyed on idPersona. PersonaleAcconti and Personaledettagli are keyed on
        ' autonumber columns and index Idpersona, with a lowercase p.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "PersonaleAcconti"
        IdCampo = "idAutoNumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "Personaledettagli"
        IdCampo = "idAutoNumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "PortafoglioCrediti"
        IdCampo = "ID"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "PortafoglioDisponibile"
        IdCampo = "ID"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "PortafoglioSbf"
        IdCampo = "ID"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "Previsionale"
        IdCampo = "IdAutoNumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "PrevisionaleAnno"
        IdCampo = "IdAutoNumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "PrevisionaleDebiti"
        IdCampo = "IdAutoNumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "progetti"
        IdCampo = "IdAutoNumber"
        ' progetti is keyed on IdAutoNumber. Its ID column is indexed separately in the second
        ' pass, together with several date id columns.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "progettiarchivio"
        IdCampo = "ID"
        ' progettiarchivio is keyed on ID instead of on an autonumber column. It indexes
        ' idFinanziatore, IdProgetto and IdSede in the second pass.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ProgettiAttività"
        IdCampo = "IdAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ProgettiDettaglioAttività"
        IdCampo = "IdAutoNumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ProgettiDettaglioImmobilizzi"
        IdCampo = "IdAutoNumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ProgettiDettaglioImmobilizziPagamenti"
        IdCampo = "ID"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ProgettiDettaglioRecuperi"
        IdCampo = "IDAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ProgettiDipendenze"
        IdCampo = "IDAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "progettiLotti"
        IdCampo = "Id"
        ' progettiLotti is keyed on Id and has no index entries.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ProgettiProposta_AttivitàBudget"
        IdCampo = "IdAutonumber"
        ' Table names with accented letters, such as this one, are sent to AddKeySynchro
        ' unchanged.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "Progettiproposte"
        IdCampo = "IdAutoNumber"
        ' The Progettiproposte family, from here through Progettiproposte_teamprogetti, is keyed
        ' on autonumber columns in several casings. None of these tables has an index entry.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ProgettiProposte_1ObiettivoGenerale"
        IdCampo = "IdAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ProgettiProposte_2ObiettivoSpecifico"
        IdCampo = "IdAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ProgettiProposte_Attività"
        IdCampo = "IdAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ProgettiProposte_AttivitàDettaglio"
        IdCampo = "IdAutoNumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "Progettiproposte_beneficiari"
        IdCampo = "Idautonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ProgettiProposte_CondizioniEsterne"
        IdCampo = "idAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ProgettiProposte_Conti"
        IdCampo = "IdAutoNumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "Progettiproposte_contributi"
        IdCampo = "idAutoNumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "Progettiproposte_datereport"
        IdCampo = "idAutoNumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ProgettiProposte_FontiVerifica"
        IdCampo = "idAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ProgettiProposte_Indicatori"
        IdCampo = "idAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "Progettiproposte_info_amministrative"
        IdCampo = "idAutoNumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "Progettiproposte_personale"
        IdCampo = "idAutoNumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ProgettiProposte_RisultatiAttesi"
        IdCampo = "IdAutoNumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "Progettiproposte_teamprogetti"
        IdCampo = "idAutoNumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ProgettiReports"
        IdCampo = "IDAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ProgettiSedi"
        IdCampo = "idAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "progettiServizi"
        IdCampo = "Id"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "progettitermine"
        IdCampo = "IdAutoNumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ProgettiTermineHq"
        IdCampo = "IdAutoNumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ProgettiTitoli"
        IdCampo = "idAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ProgettiTransfers"
        IdCampo = "IDAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ProjectFlussi"
        IdCampo = "ID"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ProjectManagement"
        IdCampo = "ID"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ProventiForfait"
        IdCampo = "IdAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ProventiPartners"
        IdCampo = "IdAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ProventiRicavi"
        IdCampo = "IdAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "RibaDistinte"
        IdCampo = "IdAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "RibaInsolute"
        IdCampo = "IDautonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "risorse"
        ' risorse is keyed on IDFornitore. The Clienti and Fornitori tables only index a column of
        ' that name in the second pass.
        IdCampo = "IDFornitore"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ruoloong"
        IdCampo = "IdRuolo"
        ' ruoloong is keyed on IdRuolo and teamprogetti on IdTeam. Neither is indexed.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "Scadenze"
        IdCampo = "ID"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ScadenziarioChiuso"
        IdCampo = "IDAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "settore"
        IdCampo = "idAutoNumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "settori"
        IdCampo = "idSettore"
        ' settori is keyed on idSettore. sottosettori indexes a column spelled IdSettore in the
        ' second pass.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "sottosettori"
        IdCampo = "IdSottoTipo"
        ' sottosettori is keyed on IdSottoTipo. finanziatore indexes idSottoSettore in the second
        ' pass.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "StagionalitàMesi"
        IdCampo = "ID"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "StampaIva"
        IdCampo = "ID"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "StampaLgg"
        IdCampo = "ID"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "stati"
        IdCampo = "IdStato"
        ' stati is keyed on IdStato. Many tables index a column of that name in the second pass,
        ' among them comuni, contatti, elencosedi and sede.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "StoriaMailing"
        IdCampo = "IdAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "StoriaSynchro"
        IdCampo = "ID"
        ' StoriaSynchro is keyed on ID and has no index entries.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "SubItemUn"
        IdCampo = "idAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "TabellaContiUtiliFlag"
        IdCampo = "Id"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "TabellaMae"
        IdCampo = "idautonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "TabellaUn"
        IdCampo = "idautonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "tabellecontatori"
        IdCampo = "Id"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "teamprogetti"
        IdCampo = "IdTeam"
        ' teamprogetti is keyed on IdTeam.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "tipi_di_conto"
        IdCampo = "idautonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "tipilistino"
        IdCampo = "idautonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "tipo_infoamministrative"
        IdCampo = "IdTipoInfoAmm"
        ' tipo_infoamministrative is keyed on IdTipoInfoAmm and has no index entries.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "Transfershq"
        IdCampo = "IdAutoNumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "UnMastro"
        IdCampo = "idAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "UnSettore"
        IdCampo = "idAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "UnSubItem"
        IdCampo = "idAutonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "Utile"
        IdCampo = "idautonumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "valute"
        IdCampo = "IdAutoNumber"
        ' valute and valuteLoco are keyed on IdAutoNumber. Each gets a separate Id index in the
        ' second pass, and valuteLoco also gets IdOld.
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "valuteLoco"
        IdCampo = "IdAutoNumber"
        AddKeySynchro(Tabella, IdCampo)

        Tabella = "ZoneGeografiche"
        IdCampo = "idAutonumber"
        ' This is the last key entry. New key entries belong above the index list so that every
        ' key is still requested before any index.
        AddKeySynchro(Tabella, IdCampo)

        'INDICI
        Tabella = "Acquisti"
        ' Index pass: 688 table and column pairs, sorted by table and then column up to the
        ' macroconticoge block near the end. This pass also covers tables that get no key above,
        ' such as AreeBilanci, cambistati, sede, tipoanagrafica and the Bilancio ETS tables, so
        ' the two lists are kept separately. Nothing here removes repeated pairs, so search for an
        ' existing pair before adding one.
        IdCampo = "DataReport"
        ' The first index call receives ("Acquisti", "DataReport"). Index columns are not only id
        ' columns: dates, transaction numbers and flags appear throughout this pass.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Acquisti"
        IdCampo = "DataTransazione"
        ' Within a run on one table, reassigning Tabella to the value it already holds changes
        ' nothing. It keeps each block complete on its own, so a block can be moved or deleted
        ' without changing what its neighbours send.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Acquisti"
        ' Acquisti is keyed on IdAutonumber. IdAcquisto, which AcquistiPagamenti also indexes, is
        ' a different column.
        IdCampo = "IdAcquisto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Acquisti"
        IdCampo = "IDContatto"
        ' Acquisti indexes IDContatto and IDConto with an uppercase ID, but IdContoIva with a
        ' mixed-case Id. Each name is sent as written.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Acquisti"
        IdCampo = "IDConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Acquisti"
        IdCampo = "IdContoIva"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Acquisti"
        IdCampo = "IdProgetto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Acquisti"
        IdCampo = "IdProgettoAdmin"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Acquisti"
        IdCampo = "IdSede"
        ' Acquisti indexes three separate sede columns: IdSede, IdSedeAmm and IdSedeLocale.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Acquisti"
        IdCampo = "IdSedeAmm"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Acquisti"
        IdCampo = "IdSedeLocale"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Acquisti"
        IdCampo = "IdValuta"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Acquisti"
        IdCampo = "NumeroTransazione"
        Add_IndexSynchro(Tabella, IdCampo)

        ' AcquistiPagamenti, BusteTestaPagamento and PercipientiTestaPagamento all share one
        ' payment column set: Datapagamento, IDConto, idprogettorendiconto, idsede, IdSedeAmm,
        ' idValuta and numerotransazione. Each table then adds its own document column and a few
        ' extras.
        Tabella = "AcquistiPagamenti"
        ' Removing the Tabella line above would make this call send ("Acquisti", "Datapagamento"),
        ' because Tabella would still hold the last value set in the Acquisti run.
        IdCampo = "Datapagamento"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "AcquistiPagamenti"
        IdCampo = "DataReport"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "AcquistiPagamenti"
        IdCampo = "IdAcquisto"
        ' AcquistiPagamenti indexes IdAcquisto, the same column name that Acquisti indexes.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "AcquistiPagamenti"
        IdCampo = "IDConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "AcquistiPagamenti"
        IdCampo = "idprogettorendiconto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "AcquistiPagamenti"
        IdCampo = "idsede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "AcquistiPagamenti"
        IdCampo = "IdSedeAmm"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "AcquistiPagamenti"
        IdCampo = "idValuta"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "AcquistiPagamenti"
        IdCampo = "numerotransazione"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "AreaBilOng"
        IdCampo = "IdAreaBil"
        ' AreaBilOng and AreaBilProgetti both index IdAreaBil. AreeBilanci below indexes the same
        ' name but has no key entry.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "AreaBilOng"
        IdCampo = "IdConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "AreaBilProgetti"
        IdCampo = "IdAreaBil"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "AreaBilProgetti"
        IdCampo = "Idprogetto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "AreeBilanci"
        IdCampo = "IdAreaBil"
        ' AreeBilanci has no key entry in the first pass, and this is its only index.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "AreeGeografiche"
        IdCampo = "IdAreaGeo"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "AreeGeografiche"
        IdCampo = "IdSede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "AreeGeografiche"
        IdCampo = "IdSedePrincipale"
        ' AreeGeografiche indexes both IdSede and IdSedePrincipale. Elencocoordinamenti also
        ' indexes a column named IdSedePrincipale.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "AreeGeograficheSede"
        IdCampo = "DataInvio"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "AreeGeograficheSede"
        IdCampo = "IdAreaGeo"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "AreeGeograficheSede"
        IdCampo = "IdSede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "AreeStati"
        IdCampo = "Idsede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "AreeStati"
        IdCampo = "IdStato"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "banche"
        IdCampo = "IDConto"
        ' banche indexes IDConto and idProgetto. BancheSedi indexes the same two names in
        ' uppercase and adds IDSede and IDValuta.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "banche"
        IdCampo = "idProgetto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BancheSedi"
        IdCampo = "IDConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BancheSedi"
        IdCampo = "IDProgetto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BancheSedi"
        IdCampo = "IDSede"
        ' BancheSedi gets four index entries, two more than banche.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BancheSedi"
        IdCampo = "IDValuta"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "bilanciomastri"
        IdCampo = "IdMacro"
        ' bilanciomastri indexes IdMacro. macroconticoge and OrdineBilancio use IDMacro as their
        ' key.
        Add_IndexSynchro(Tabella, IdCampo)

        ' The four BilancioRiassunto tables differ. IdConto appears only on the Dettagliato
        ' variants and IDTipoConto only on the other two. IdValuta appears on all but the plain
        ' BilancioRiassunto, and idareabil only on BilancioRiassuntoDettagliato.
        Tabella = "BilancioRiassunto"
        IdCampo = "IDContatto"
        ' BilancioRiassunto gets six index entries, from IDContatto through IDTipoConto.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiassunto"
        IdCampo = "IdGruppoCoge"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiassunto"
        IdCampo = "idprogettoRendiconto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiassunto"
        IdCampo = "IdSedeAmm"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiassunto"
        IdCampo = "idSedeCompetenza"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiassunto"
        IdCampo = "IDTipoConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiassuntoDettagliato"
        IdCampo = "idareabil"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiassuntoDettagliato"
        IdCampo = "IDContatto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiassuntoDettagliato"
        IdCampo = "IdConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiassuntoDettagliato"
        IdCampo = "IdGruppoCoge"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiassuntoDettagliato"
        IdCampo = "idprogettoRendiconto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiassuntoDettagliato"
        IdCampo = "IdSedeAmm"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiassuntoDettagliato"
        IdCampo = "idSedeCompetenza"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiassuntoDettagliato"
        IdCampo = "IdValuta"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiassuntoMcs"
        IdCampo = "IDContatto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiassuntoMcs"
        IdCampo = "IdGruppoCoge"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiassuntoMcs"
        IdCampo = "idprogettoRendiconto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiassuntoMcs"
        IdCampo = "IdSedeAmm"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiassuntoMcs"
        IdCampo = "idSedeCompetenza"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiassuntoMcs"
        IdCampo = "IDTipoConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiassuntoMcs"
        IdCampo = "IdValuta"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiassuntoMcsDettagliato"
        IdCampo = "IDContatto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiassuntoMcsDettagliato"
        IdCampo = "IdConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiassuntoMcsDettagliato"
        IdCampo = "IdGruppoCoge"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiassuntoMcsDettagliato"
        IdCampo = "idprogettoRendiconto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiassuntoMcsDettagliato"
        IdCampo = "IdSedeAmm"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiassuntoMcsDettagliato"
        IdCampo = "idSedeCompetenza"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiassuntoMcsDettagliato"
        IdCampo = "IdValuta"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BolleDettaglio"
        IdCampo = "IdArticolo"
        ' BolleDettaglio indexes nine columns. Besides idBolla, it carries ids for fatture, ordini
        ' and their detail rows, and for IdOrdineProgressivo.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BolleDettaglio"
        IdCampo = "idBolla"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BolleDettaglio"
        IdCampo = "idConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BolleDettaglio"
        IdCampo = "IdFattura"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BolleDettaglio"
        IdCampo = "IdFatturaDettaglio"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BolleDettaglio"
        IdCampo = "idGruppo"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BolleDettaglio"
        IdCampo = "IdOrdine"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BolleDettaglio"
        IdCampo = "IdOrdineDettaglio"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BolleDettaglio"
        IdCampo = "IdOrdineProgressivo"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BolleIntestazione"
        IdCampo = "Idbolla"
        ' BolleIntestazione writes this column as Idbolla, while BolleDettaglio and BollePiede
        ' write idBolla. The differing casings are passed as they stand.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BolleIntestazione"
        IdCampo = "IdContatto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BolleIntestazione"
        IdCampo = "IdFattura"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BolleIntestazione"
        IdCampo = "Idlistino"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BolleIntestazione"
        IdCampo = "IdOrdine"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BolleIntestazione"
        IdCampo = "IdTipoOrdine"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BollePiede"
        IdCampo = "idBolla"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BollePiede"
        IdCampo = "idConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BollePiede"
        IdCampo = "idGruppo"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BollePiede"
        IdCampo = "IdOrdine"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BollePiede"
        IdCampo = "idOrdinepiede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BudgetPagamenti"
        IdCampo = "DataPagamento"
        ' BudgetPagamenti gets five index entries: DataPagamento, IDBanca, IdConto, IdData and
        ' IdDebito.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BudgetPagamenti"
        IdCampo = "IDBanca"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BudgetPagamenti"
        IdCampo = "IdConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BudgetPagamenti"
        IdCampo = "IdData"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BudgetPagamenti"
        IdCampo = "IdDebito"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BudgetRiepilogo"
        IdCampo = "Idprogetto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BudgetsAttività"
        IdCampo = "IdContatto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BudgetsAttività"
        IdCampo = "IdConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BudgetsAttività"
        IdCampo = "Idtipo"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BudgetsCoFinanziati"
        IdCampo = "IdContatto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BudgetsCoFinanziati"
        IdCampo = "IdConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BudgetsCoFinanziati"
        IdCampo = "IdProgetto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BudgetsCoFinanziatori"
        IdCampo = "IdContatto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BudgetsCoFinanziatori"
        IdCampo = "IdProgetto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BudgetsMae"
        IdCampo = "DataFine"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BudgetsMae"
        IdCampo = "DataInizio"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BudgetsMae"
        IdCampo = "IdContatto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BudgetsMae"
        IdCampo = "IdConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BudgetsMae"
        IdCampo = "IdProgetto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BudgetsMae"
        IdCampo = "IdValuta"
        Add_IndexSynchro(Tabella, IdCampo)

        ' BudgetVenditeIncassi takes the same five columns as BudgetPagamenti, plus NRrate.
        Tabella = "BudgetVenditeIncassi"
        IdCampo = "DataPagamento"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BudgetVenditeIncassi"
        IdCampo = "IDBanca"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BudgetVenditeIncassi"
        IdCampo = "IdConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BudgetVenditeIncassi"
        IdCampo = "IdData"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BudgetVenditeIncassi"
        IdCampo = "IdDebito"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BudgetVenditeIncassi"
        IdCampo = "NRrate"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BudgetVenditeMensili"
        IdCampo = "IDBanca"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BudgetVenditeMensili"
        IdCampo = "IdBudget"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BudgetVenditeMensili"
        IdCampo = "IdConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BudgetVenditeMensili"
        IdCampo = "IDPagamento"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "bustedettaglio"
        IdCampo = "idbusta"
        ' bustedettaglio links to its header through idbusta, which is indexed here. The key is on
        ' id above.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "bustedettaglio"
        IdCampo = "IDConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "bustedettaglio"
        IdCampo = "IdProgetto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BustePagaIrpef"
        IdCampo = "idbusta"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BustePagaIrpef"
        IdCampo = "idConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BustePagaLocoLocalCharges"
        IdCampo = "idConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BustePagaLocoLocalCharges"
        IdCampo = "idSede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BustePagaLocoLocalCharges"
        IdCampo = "idStato"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "bustetabellacontiutili"
        IdCampo = "ID"
        ' bustetabellacontiutili has no key entry, so ID reaches only Add_IndexSynchro, as an
        ' ordinary index.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "bustetabellacontiutili"
        IdCampo = "IDConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "bustetabellacontiutili"
        IdCampo = "IdProgetto"
        Add_IndexSynchro(Tabella, IdCampo)

        ' bustetesta is keyed on IdBustaPaga. IdBusta, the column that bustedettaglio,
        ' BustePagaIrpef and BusteTestaPagamento index, is a separate entry here.
        Tabella = "bustetesta"
        IdCampo = "DataBusta"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "bustetesta"
        IdCampo = "DataPagamento"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "bustetesta"
        IdCampo = "DataReport"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "bustetesta"
        IdCampo = "IdBusta"
        ' bustetesta indexes IdBusta, which is different from the IdBustaPaga column it is keyed
        ' on.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "bustetesta"
        IdCampo = "IDContatto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "bustetesta"
        IdCampo = "IdProgetto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "bustetesta"
        IdCampo = "IdSede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "bustetesta"
        IdCampo = "IdSedeAmm"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "bustetesta"
        IdCampo = "IdSedeLocale"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "bustetesta"
        IdCampo = "IdValuta"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "bustetesta"
        IdCampo = "NumeroTransazione"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BusteTestaPagamento"
        IdCampo = "Datapagamento"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BusteTestaPagamento"
        IdCampo = "IdBusta"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BusteTestaPagamento"
        IdCampo = "IDConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BusteTestaPagamento"
        IdCampo = "idprogettorendiconto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BusteTestaPagamento"
        IdCampo = "idsede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BusteTestaPagamento"
        IdCampo = "IdSedeAmm"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BusteTestaPagamento"
        IdCampo = "IdSedeLocale"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BusteTestaPagamento"
        IdCampo = "idValuta"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BusteTestaPagamento"
        IdCampo = "numerotransazione"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CalcoloForfait"
        IdCampo = "DataTransazione"
        ' CalcoloForfait is keyed on ID and gets three index entries, DataTransazione, idconto and
        ' idProgetto.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CalcoloForfait"
        IdCampo = "idconto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CalcoloForfait"
        IdCampo = "idProgetto"
        Add_IndexSynchro(Tabella, IdCampo)

        ' Each of cambi, CambiDiretti, CambiFissi, cambistati, CambiUic and CambiUn is indexed on
        ' both Inizio and Fine. CambiInfoEuro, CambiUic and CambiUn also get IsoValuta,
        ' CambiInfoEuro gets no IdValuta, and CambiFissi alone gets IdValutaReport.
        Tabella = "cambi"
        IdCampo = "Fine"
        ' Inside each Cambi table, Fine comes before Inizio only because of the alphabetical sort.
        ' The order of index calls within a table follows the list and nothing else.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "cambi"
        IdCampo = "IdProgetto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "cambi"
        IdCampo = "IdSede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "cambi"
        IdCampo = "IdValuta"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "cambi"
        IdCampo = "Inizio"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CambiDiretti"
        IdCampo = "Fine"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CambiDiretti"
        IdCampo = "IdProgetto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CambiDiretti"
        IdCampo = "IdSede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CambiDiretti"
        IdCampo = "IdValuta"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CambiDiretti"
        IdCampo = "Inizio"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CambiFissi"
        IdCampo = "Fine"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CambiFissi"
        IdCampo = "IdProgetto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CambiFissi"
        IdCampo = "IdSede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CambiFissi"
        IdCampo = "IdValuta"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CambiFissi"
        IdCampo = "IdValutaReport"
        ' CambiFissi is the only Cambi table that indexes IdValutaReport. progetti indexes a
        ' column of the same name further down.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CambiFissi"
        IdCampo = "Inizio"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CambiInfoEuro"
        IdCampo = "Fine"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CambiInfoEuro"
        IdCampo = "Inizio"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CambiInfoEuro"
        IdCampo = "IsoValuta"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "cambistati"
        IdCampo = "Fine"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "cambistati"
        IdCampo = "ID"
        ' cambistati has no key entry, so its ID column is indexed here like any other column.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "cambistati"
        IdCampo = "IdProgetto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "cambistati"
        IdCampo = "IdSede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "cambistati"
        IdCampo = "IdValuta"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "cambistati"
        IdCampo = "Inizio"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CambiUic"
        IdCampo = "Fine"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CambiUic"
        IdCampo = "IdProgetto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CambiUic"
        IdCampo = "IdSede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CambiUic"
        IdCampo = "IdValuta"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CambiUic"
        IdCampo = "Inizio"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CambiUic"
        IdCampo = "IsoValuta"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CambiUn"
        IdCampo = "Fine"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CambiUn"
        IdCampo = "IdProgetto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CambiUn"
        IdCampo = "IdSede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CambiUn"
        IdCampo = "IdValuta"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CambiUn"
        IdCampo = "Inizio"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CambiUn"
        IdCampo = "IsoValuta"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Cespiti"
        IdCampo = "DataAcquisto"
        ' Cespiti gets ten index entries. IdCespite is shared with CespitiAmmortamenti,
        ' CespitiGareOfferte and CespitiOfferte, each of which indexes it too.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Cespiti"
        IdCampo = "IdCespite"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Cespiti"
        IdCampo = "IDContatto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Cespiti"
        IdCampo = "IDConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Cespiti"
        IdCampo = "IdField"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Cespiti"
        IdCampo = "IdOrigine"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Cespiti"
        IdCampo = "IdProgetto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Cespiti"
        IdCampo = "IdSede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Cespiti"
        IdCampo = "IdSedeCompetenza"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Cespiti"
        IdCampo = "NumeroTransazione"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CespitiAmmortamenti"
        IdCampo = "DataTransazione"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CespitiAmmortamenti"
        IdCampo = "IdCespite"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CespitiAmmortamenti"
        IdCampo = "IdProgetto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CespitiAmmortamenti"
        IdCampo = "IdSede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CespitiAmmortamenti"
        IdCampo = "NumeroTransazione"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CespitiConservazione"
        IdCampo = "ID"
        ' CespitiConservazione, CespitiProceduraAcquisti and CespitiTipoBene each get only an ID
        ' index and no key.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CespitiGareOfferte"
        IdCampo = "Chiusa"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CespitiGareOfferte"
        IdCampo = "DataAvvio"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CespitiGareOfferte"
        IdCampo = "DataFine"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CespitiGareOfferte"
        IdCampo = "IdCespite"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CespitiGareOfferte"
        IdCampo = "IdTipoOfferta"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CespitiGareOfferte"
        IdCampo = "IdValuta"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CespitiGareOfferte"
        IdCampo = "Importo"
        ' CespitiGareOfferte indexes Importo and Chiusa as well as its date and id columns.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CespitiOfferte"
        IdCampo = "DataApprovazione"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CespitiOfferte"
        IdCampo = "DataOfferta"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CespitiOfferte"
        IdCampo = "IdCespite"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CespitiOfferte"
        IdCampo = "IDContatto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CespitiOfferte"
        IdCampo = "IdTipoOfferta"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CespitiOfferte"
        IdCampo = "IdValuta"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CespitiProceduraAcquisti"
        IdCampo = "ID"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CespitiTipoBene"
        IdCampo = "ID"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiCrediti"
        IdCampo = "DataEmissione"
        ' ClientiCrediti indexes DataEmissione and DataRegistrazione. Most other tables in this
        ' pass index at most one date column.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiCrediti"
        IdCampo = "DataRegistrazione"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiCrediti"
        IdCampo = "IDBanca"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiCrediti"
        IdCampo = "IDFornitore"
        ' The client tables index a column named IDFornitore or IdFornitore. risorse is keyed on a
        ' column of that name in the first pass.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiCrediti"
        IdCampo = "IdPagamento"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiCrediti"
        IdCampo = "idProgettoRendiconto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiCrediti"
        IdCampo = "idsede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiCrediti"
        IdCampo = "idTransazione"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiFattureAnticipate"
        IdCampo = "dataDistinta"
        ' ClientiFattureAnticipate indexes dataDistinta, IdFornitore and NumeroDistinta.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiFattureAnticipate"
        IdCampo = "IdFornitore"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiFattureAnticipate"
        IdCampo = "NumeroDistinta"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiImpegniContatore"
        IdCampo = "Anno"
        ' ClientiImpegniContatore has only Anno as an index.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiImpegniProgetti"
        IdCampo = "DataScadenza"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiImpegniProgetti"
        IdCampo = "IDAttivita"
        ' ClientiImpegniProgetti and ClientiImpegniSpesi both index IDAttivita, IDConto and
        ' IDGeoProvenienza.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiImpegniProgetti"
        IdCampo = "IDConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiImpegniProgetti"
        IdCampo = "IDGeoProvenienza"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiImpegniProgetti"
        IdCampo = "IDSede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiImpegniProgetti"
        IdCampo = "IdTraIva"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiImpegniProgetti"
        IdCampo = "Numerotransazione"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiImpegniProgettiTesta"
        IdCampo = "DataContratto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiImpegniProgettiTesta"
        IdCampo = "IDContatto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiImpegniProgettiTesta"
        IdCampo = "IdPagamento"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiImpegniProgettiTesta"
        IdCampo = "IdTraIva"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiImpegniSpesi"
        IdCampo = "DataAcquisto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiImpegniSpesi"
        IdCampo = "IDAttivita"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiImpegniSpesi"
        IdCampo = "IDConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiImpegniSpesi"
        IdCampo = "IDGeoProvenienza"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiImpegniSpesi"
        IdCampo = "IDTransazione"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiImpegniSpesi"
        IdCampo = "IdValuta"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiIncassi"
        IdCampo = "DataPagamento"
        ' ClientiIncassi gets ten index entries, from DataPagamento through idTransazione.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiIncassi"
        IdCampo = "DataPagato"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiIncassi"
        IdCampo = "IDBanca"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiIncassi"
        IdCampo = "IdData"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiIncassi"
        IdCampo = "IdDebito"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiIncassi"
        IdCampo = "IdFornitore"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiIncassi"
        IdCampo = "IDPagamento"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiIncassi"
        IdCampo = "idprogettoRendiconto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiIncassi"
        IdCampo = "idsede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiIncassi"
        IdCampo = "idTransazione"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiRateIncassi"
        IdCampo = "DataPagato"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiRateIncassi"
        IdCampo = "IDBanca"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiRateIncassi"
        IdCampo = "IdDebito"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiRateIncassi"
        IdCampo = "IdFornitore"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiRateIncassi"
        IdCampo = "IdRata"
        ' ClientiRateIncassi is the only table in this pass that indexes IdRata.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiRateIncassi"
        IdCampo = "IdTransazione"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiRiba"
        IdCampo = "IdFornitore"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiRiba"
        IdCampo = "IdScadenziario"
        ' ClientiRiba and FornitoriEmettiPagamenti both index IdScadenziario.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiRibaEmesse"
        IdCampo = "IdContatto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ClientiRibaEmesse"
        IdCampo = "IdRiba"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "comuni"
        IdCampo = "IdStato"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CondizioniPagamento"
        IdCampo = "IdTipoRimessa"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "contatti"
        IdCampo = "IdContatto"
        ' contatti indexes IdContatto, IdSede, IdStato and IdTipoAnagrafica. tipoanagrafica, which
        ' also indexes IdTipoAnagrafica, has no key entry.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "contatti"
        IdCampo = "IdSede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "contatti"
        IdCampo = "IdStato"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "contatti"
        IdCampo = "IdTipoAnagrafica"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "contattidaelenco"
        IdCampo = "IDContatto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ContattiSedi"
        IdCampo = "idContatto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ContattiSedi"
        IdCampo = "idSede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "conti"
        IdCampo = "ContoReport"
        ' conti gets nine index entries here, starting with ContoReport.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "conti"
        IdCampo = "IdConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "conti"
        IdCampo = "idgruppi"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "conti"
        IdCampo = "IdGruppoCoge"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "conti"
        IdCampo = "IdMastro"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "conti"
        IdCampo = "IdProgetto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "conti"
        IdCampo = "IdSede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "conti"
        IdCampo = "IDTipoConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "conti"
        IdCampo = "IDTitolo"
        ' conti indexes IDTitolo, and ContiTitoli indexes idTitolo. The two spellings differ only
        ' in case.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ContiBadge"
        IdCampo = "idConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ContiDipendenze"
        IdCampo = "IdConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ContiDipendenze"
        IdCampo = "IDDipendenza"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ContiDipendenze"
        IdCampo = "IDSede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ContiForfait"
        IdCampo = "IDconto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ContiIrap"
        IdCampo = "idGruppo"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ContiOneriStruttura"
        IdCampo = "IdGruppo"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ContiTitoli"
        IdCampo = "idProgetto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ContiTitoli"
        IdCampo = "idTitolo"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "contributi"
        IdCampo = "ID"
        ' contributi indexes its ID column and IdTipoContributo. It is keyed on idContributo.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "contributi"
        IdCampo = "IdTipoContributo"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ControlloProceduraAcquisti"
        IdCampo = "DutyDate"
        ' DutyDate is the only English-named date column indexed in this pass.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ControlloProceduraAcquisti"
        IdCampo = "IdConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ControlloProceduraAcquisti"
        IdCampo = "IdFornitore"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ControlloProceduraAcquisti"
        IdCampo = "IdProcedura"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ControlloProceduraAcquisti"
        IdCampo = "IdSede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ControlloProceduraAcquisti"
        IdCampo = "IdValuta"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "datereport"
        IdCampo = "ID"
        ' datereport is keyed on IdAutoNumber and indexes both ID and IdData.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "datereport"
        IdCampo = "IdData"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Elencocoordinamenti"
        IdCampo = "IdAreaGeo"
        ' Elencocoordinamenti gets seven index entries, including three separate idstato columns:
        ' for the coordinamento, the dipendenza and the sede.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Elencocoordinamenti"
        IdCampo = "idDipendenza"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Elencocoordinamenti"
        IdCampo = "idsede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Elencocoordinamenti"
        IdCampo = "IdSedePrincipale"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Elencocoordinamenti"
        IdCampo = "idstatoCoordinamento"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Elencocoordinamenti"
        IdCampo = "idstatoDipendenza"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Elencocoordinamenti"
        IdCampo = "idstatoSede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "elencosedi"
        IdCampo = "IdStato"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ElencoSediBilanci"
        IdCampo = "Id"
        ' ElencoSediBilanci has no key entry and gets only this Id index.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ElencoSediDipendenze"
        IdCampo = "idDataInvio"
        ' ElencoSediDipendenze and sede both index idDataInvio.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ElencoSediDipendenze"
        IdCampo = "IdDipendenza"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ElencoSediDipendenze"
        IdCampo = "IdSede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ElencoSediDipendenze"
        IdCampo = "IdStato"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "finanziatore"
        IdCampo = "idFinanziatore"
        ' finanziatore indexes idFinanziatore and idSottoSettore.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "finanziatore"
        IdCampo = "idSottoSettore"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "FornitoriAcquisti"
        IdCampo = "IDFornitore"
        ' FornitoriAcquisti and FornitoriDebiti index IDFornitore in uppercase, and the payment
        ' tables use IdFornitore.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "FornitoriAcquistiPagamenti"
        IdCampo = "IdDebito"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "FornitoriAcquistiPagamenti"
        IdCampo = "IdFornitore"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "FornitoriDebiti"
        IdCampo = "IDFornitore"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "FornitoriEmettiPagamenti"
        IdCampo = "Iddebito"
        ' FornitoriEmettiPagamenti writes Iddebito, with a lowercase d, unlike IdDebito elsewhere.
        ' It is passed as written.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "FornitoriEmettiPagamenti"
        IdCampo = "IdFornitore"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "FornitoriEmettiPagamenti"
        IdCampo = "IdScadenziario"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "FornitoriEmettiPagamenti"
        IdCampo = "idTransazione"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "FornitoriPagamenti"
        IdCampo = "IdDebito"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "FornitoriPagamenti"
        IdCampo = "IdFornitore"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "gruppicoge"
        IdCampo = "IdGruppi"
        ' gruppicoge gets four index entries here and five more in the end block, where the table
        ' is written GruppiCoge.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "gruppicoge"
        IdCampo = "IDGruppo"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "gruppicoge"
        IdCampo = "IDMacro"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "gruppicoge"
        IdCampo = "IdSottogruppi"
        Add_IndexSynchro(Tabella, IdCampo)

        ' GruppiCogeRiclCeeNew repeats the GruppiCogeRiclCee columns except IdGroup. Only
        ' GruppiCogeRiclCee gets the IdGruppoC1 to IdGruppoC3 entries, in the block at the end.
        Tabella = "GruppiCogeRiclCee"
        IdCampo = "IdCodice"
        ' GruppiCogeRiclCee has no key entry, yet it gets five index entries here and three more
        ' in the end block.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "GruppiCogeRiclCee"
        IdCampo = "IdGroup"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "GruppiCogeRiclCee"
        IdCampo = "IDMacro"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "GruppiCogeRiclCee"
        IdCampo = "IDMacroContiCoge"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "GruppiCogeRiclCee"
        IdCampo = "Ordine"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "GruppiCogeRiclCeeNew"
        IdCampo = "IdCodice"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "GruppiCogeRiclCeeNew"
        IdCampo = "IDMacro"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "GruppiCogeRiclCeeNew"
        IdCampo = "IDMacroContiCoge"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "GruppiCogeRiclCeeNew"
        IdCampo = "Ordine"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "NotaDettaglio"
        IdCampo = "IdConto"
        ' NotaDettaglio indexes IdConto, idProgetto and IdSede. NotaIntestazione indexes only
        ' IdContatto.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "NotaDettaglio"
        IdCampo = "idProgetto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "NotaDettaglio"
        IdCampo = "IdSede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "NotaIntestazione"
        IdCampo = "IdContatto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "NoteDiDebito"
        IdCampo = "DataTransazione"
        ' NoteDiDebito indexes DataTransazione, IDConto, IDContoCp and IDNota.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "NoteDiDebito"
        IdCampo = "IDConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "NoteDiDebito"
        IdCampo = "IDContoCp"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "NoteDiDebito"
        IdCampo = "IDNota"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "OrdineBilancio"
        IdCampo = "IDMacroContiCoge"
        ' OrdineBilancio has two index entries, IDMacroContiCoge and Ordine.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "OrdineBilancio"
        IdCampo = "Ordine"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "OrdineDettaglio"
        IdCampo = "IdOrdine"
        ' OrdineDettaglio indexes only IdOrdine. ordineIntestazione and OrdinePiede index it as
        ' well.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ordineIntestazione"
        IdCampo = "IdContatto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ordineIntestazione"
        IdCampo = "IdFattura"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ordineIntestazione"
        IdCampo = "IdOrdine"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ordineIntestazione"
        IdCampo = "IdStato"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "OrdinePiede"
        IdCampo = "IDConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "OrdinePiede"
        IdCampo = "IdOrdine"
        Add_IndexSynchro(Tabella, IdCampo)

        ' The Partitadoppia variants share most columns, but not all. Only Partitadoppia has Loco.
        ' partitadoppiaExtra and partitadoppiaFiFo add IdOrigine, and partitadoppiaExtra also adds
        ' NumeroTransazioneTemp. partitadoppiaFiFo adds IdImpegnoDettaglio, IdSedeCosto, IdStato
        ' and IsoValuta and has no DataFattura. Neither DiffCambi table has Badge,
        ' ComodoAutonumberSede, DataFattura or IdSedeLocale. PartitaDoppiaDiffCambi also lacks
        ' IdProgettoAdmin, and PartitaDoppiaDiffCambiEco lacks DataReport. partitadoppiaIntra,
        ' partitadoppiaMae and PartitaDoppiaValuta get no index entries.
        Tabella = "Partitadoppia"
        IdCampo = "Badge"
        ' Partitadoppia gets 18 index entries in this block, and six more in the end block, where
        ' the table is written PartitaDoppia.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Partitadoppia"
        IdCampo = "ComodoAutonumberSede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Partitadoppia"
        IdCampo = "DataFattura"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Partitadoppia"
        IdCampo = "DataReport"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Partitadoppia"
        IdCampo = "DataTransazione"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Partitadoppia"
        IdCampo = "IDContatto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Partitadoppia"
        IdCampo = "IDConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Partitadoppia"
        IdCampo = "idgruppo"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Partitadoppia"
        IdCampo = "IdProgetto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Partitadoppia"
        IdCampo = "IdProgettoAdmin"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Partitadoppia"
        IdCampo = "idprogettorendiconto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Partitadoppia"
        IdCampo = "IdSede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Partitadoppia"
        IdCampo = "IdSedeAmm"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Partitadoppia"
        IdCampo = "IdSedeCompetenza"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Partitadoppia"
        IdCampo = "IdSedeLocale"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Partitadoppia"
        IdCampo = "IdValuta"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Partitadoppia"
        IdCampo = "Loco"
        ' Loco appears only on Partitadoppia.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Partitadoppia"
        IdCampo = "NumeroTransazione"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PartitadoppiaCoFinanziatori"
        IdCampo = "IdContattoRendiconto"
        ' PartitadoppiaCoFinanziatori has no key entry. It gets two separate contatto columns, one
        ' for rendiconto and one for rimborso.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PartitadoppiaCoFinanziatori"
        IdCampo = "IdContattoRimborso"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PartitadoppiaCoFinanziatori"
        IdCampo = "Idsede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PartitadoppiaCoFinanziatori"
        IdCampo = "IdTransazione"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PartitadoppiaCoFinanziatori"
        IdCampo = "NumeroTransazione"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaCollegate"
        IdCampo = "IDSede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaCollegate"
        IdCampo = "NumeroTransazione"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaCollegate"
        IdCampo = "NumeroTransazione1"
        ' partitadoppiaCollegate indexes NumeroTransazione and the three numbered variants, each
        ' as a separate single-column entry.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaCollegate"
        IdCampo = "NumeroTransazione2"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaCollegate"
        IdCampo = "NumeroTransazione3"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PartitaDoppiaDiffCambi"
        IdCampo = "DataReport"
        ' PartitaDoppiaDiffCambi gets twelve index entries. It differs from
        ' PartitaDoppiaDiffCambiEco only as described in the note above the Partitadoppia block.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PartitaDoppiaDiffCambi"
        IdCampo = "DataTransazione"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PartitaDoppiaDiffCambi"
        IdCampo = "IDContatto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PartitaDoppiaDiffCambi"
        IdCampo = "IDConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PartitaDoppiaDiffCambi"
        IdCampo = "idgruppo"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PartitaDoppiaDiffCambi"
        IdCampo = "IdProgetto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PartitaDoppiaDiffCambi"
        IdCampo = "idprogettorendiconto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PartitaDoppiaDiffCambi"
        IdCampo = "IdSede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PartitaDoppiaDiffCambi"
        IdCampo = "IdSedeAmm"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PartitaDoppiaDiffCambi"
        IdCampo = "IdSedeCompetenza"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PartitaDoppiaDiffCambi"
        IdCampo = "IdValuta"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PartitaDoppiaDiffCambi"
        IdCampo = "NumeroTransazione"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PartitaDoppiaDiffCambiEco"
        IdCampo = "DataTransazione"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PartitaDoppiaDiffCambiEco"
        IdCampo = "IDContatto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PartitaDoppiaDiffCambiEco"
        IdCampo = "IDConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PartitaDoppiaDiffCambiEco"
        IdCampo = "idgruppo"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PartitaDoppiaDiffCambiEco"
        IdCampo = "IdProgetto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PartitaDoppiaDiffCambiEco"
        IdCampo = "IdProgettoAdmin"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PartitaDoppiaDiffCambiEco"
        IdCampo = "idprogettorendiconto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PartitaDoppiaDiffCambiEco"
        IdCampo = "IdSede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PartitaDoppiaDiffCambiEco"
        IdCampo = "IdSedeAmm"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PartitaDoppiaDiffCambiEco"
        IdCampo = "IdSedeCompetenza"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PartitaDoppiaDiffCambiEco"
        IdCampo = "IdValuta"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PartitaDoppiaDiffCambiEco"
        IdCampo = "NumeroTransazione"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaExtra"
        IdCampo = "Badge"
        ' partitadoppiaExtra gets 19 index entries here. It gets five more in the end block, where
        ' the table is written PartitaDoppiaEXTRA.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaExtra"
        IdCampo = "ComodoAutonumberSede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaExtra"
        IdCampo = "DataFattura"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaExtra"
        IdCampo = "DataReport"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaExtra"
        IdCampo = "DataTransazione"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaExtra"
        IdCampo = "IDContatto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaExtra"
        IdCampo = "IDConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaExtra"
        IdCampo = "idgruppo"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaExtra"
        IdCampo = "IdOrigine"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaExtra"
        IdCampo = "IdProgetto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaExtra"
        IdCampo = "IdProgettoAdmin"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaExtra"
        IdCampo = "idprogettorendiconto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaExtra"
        IdCampo = "IdSede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaExtra"
        IdCampo = "IdSedeAmm"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaExtra"
        IdCampo = "IdSedeCompetenza"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaExtra"
        IdCampo = "IdSedeLocale"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaExtra"
        IdCampo = "IdValuta"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaExtra"
        IdCampo = "NumeroTransazione"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaExtra"
        IdCampo = "NumeroTransazioneTemp"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaFiFo"
        IdCampo = "badge"
        ' partitadoppiaFiFo writes badge in lowercase, while the other variants use Badge.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaFiFo"
        IdCampo = "ComodoAutonumberSede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaFiFo"
        IdCampo = "DataReport"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaFiFo"
        IdCampo = "DataTransazione"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaFiFo"
        IdCampo = "IDContatto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaFiFo"
        IdCampo = "IDConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaFiFo"
        IdCampo = "idgruppo"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaFiFo"
        IdCampo = "IdImpegnoDettaglio"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaFiFo"
        IdCampo = "IdOrigine"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaFiFo"
        IdCampo = "IdProgetto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaFiFo"
        IdCampo = "IdProgettoAdmin"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaFiFo"
        IdCampo = "idprogettorendiconto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaFiFo"
        IdCampo = "IdSede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaFiFo"
        IdCampo = "IdSedeAmm"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaFiFo"
        IdCampo = "IdSedeCompetenza"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaFiFo"
        IdCampo = "IdSedeCosto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaFiFo"
        IdCampo = "IdSedeLocale"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaFiFo"
        IdCampo = "IdStato"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaFiFo"
        IdCampo = "IdValuta"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaFiFo"
        IdCampo = "IsoValuta"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "partitadoppiaFiFo"
        IdCampo = "NumeroTransazione"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PartitaDoppiaRipartizioni"
        IdCampo = "IdSede"
        ' PartitaDoppiaRipartizioni indexes its own IdSede and NumeroTransazione, and the matching
        ' IdSedeOrigine and NumeroTransazioneOrigine.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PartitaDoppiaRipartizioni"
        IdCampo = "IdSedeOrigine"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PartitaDoppiaRipartizioni"
        IdCampo = "NumeroTransazione"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PartitaDoppiaRipartizioni"
        IdCampo = "NumeroTransazioneOrigine"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PercipientiDettaglio"
        IdCampo = "IDConto"
        ' PercipientiDettaglio and PercipientiIrpef both index IdPercipienti and an IDConto or
        ' idConto column.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PercipientiDettaglio"
        IdCampo = "IdPercipienti"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PercipientiDettaglio"
        IdCampo = "IdProgetto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PercipientiIrpef"
        IdCampo = "idConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PercipientiIrpef"
        IdCampo = "idPercipienti"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PercipientiIrpef"
        IdCampo = "idSede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PercipientiIrpef"
        IdCampo = "NumeroTransazione"
        Add_IndexSynchro(Tabella, IdCampo)

        ' PercipientiTesta is keyed on IdPercipientiPaga. IdPercipienti, the column that
        ' PercipientiDettaglio, PercipientiIrpef and PercipientiTestaPagamento index, is a
        ' separate entry.
        Tabella = "PercipientiTesta"
        IdCampo = "DataFattura"
        ' PercipientiTesta gets twelve index entries, including DataFattura, DataPercipienti and
        ' NumeroFattura.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PercipientiTesta"
        IdCampo = "DataPagamento"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PercipientiTesta"
        IdCampo = "DataPercipienti"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PercipientiTesta"
        IdCampo = "DataReport"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PercipientiTesta"
        IdCampo = "IDContatto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PercipientiTesta"
        IdCampo = "IdPercipienti"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PercipientiTesta"
        IdCampo = "IdProgetto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PercipientiTesta"
        IdCampo = "IdSede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PercipientiTesta"
        IdCampo = "IdSedeAmm"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PercipientiTesta"
        IdCampo = "IdValuta"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PercipientiTesta"
        IdCampo = "NumeroFattura"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PercipientiTesta"
        IdCampo = "NumeroTransazione"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PercipientiTestaPagamento"
        IdCampo = "Datapagamento"
        ' PercipientiTestaPagamento adds DataReport and IDgruppo to the payment columns it shares
        ' with AcquistiPagamenti and BusteTestaPagamento.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PercipientiTestaPagamento"
        IdCampo = "DataReport"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PercipientiTestaPagamento"
        IdCampo = "IDConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PercipientiTestaPagamento"
        IdCampo = "IDgruppo"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PercipientiTestaPagamento"
        IdCampo = "IdPercipienti"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PercipientiTestaPagamento"
        IdCampo = "idprogettorendiconto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PercipientiTestaPagamento"
        IdCampo = "Idsede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PercipientiTestaPagamento"
        IdCampo = "IdSedeAmm"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PercipientiTestaPagamento"
        IdCampo = "idValuta"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PercipientiTestaPagamento"
        IdCampo = "numerotransazione"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Personale"
        IdCampo = "Anno"
        ' Personale gets 14 index entries. Six of them are date columns, from Anno through
        ' Datastart.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Personale"
        IdCampo = "DataContratto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Personale"
        IdCampo = "DataFine"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Personale"
        IdCampo = "DataFunzione"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Personale"
        IdCampo = "DataProrogata"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Personale"
        IdCampo = "Datastart"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Personale"
        IdCampo = "idContatto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Personale"
        IdCampo = "idConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Personale"
        IdCampo = "IdFunzione"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Personale"
        IdCampo = "idProgetto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Personale"
        IdCampo = "idsede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Personale"
        IdCampo = "idTipoContatto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Personale"
        IdCampo = "IdTipoContributo"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Personale"
        IdCampo = "idValuta"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PersonaleAcconti"
        IdCampo = "Idpersona"
        ' PersonaleAcconti and Personaledettagli each get only Idpersona.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Personaledettagli"
        IdCampo = "Idpersona"
        Add_IndexSynchro(Tabella, IdCampo)

        ' PrevisionaleAnno and PrevisionaleDebiti get the same six columns. A column added to one
        ' is not added to the other unless listed for both.
        Tabella = "PrevisionaleAnno"
        IdCampo = "ANNO"
        ' ANNO is written in capitals here, while the other tables write Anno. Each form is passed
        ' as written.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PrevisionaleAnno"
        IdCampo = "IdConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PrevisionaleAnno"
        IdCampo = "IdProposta"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PrevisionaleAnno"
        IdCampo = "IdRisorsa"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PrevisionaleAnno"
        IdCampo = "idsedecompetenza"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PrevisionaleAnno"
        IdCampo = "IdValuta"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PrevisionaleDebiti"
        IdCampo = "ANNO"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PrevisionaleDebiti"
        IdCampo = "IdConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PrevisionaleDebiti"
        IdCampo = "IdProposta"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PrevisionaleDebiti"
        IdCampo = "IdRisorsa"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PrevisionaleDebiti"
        IdCampo = "idsedecompetenza"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PrevisionaleDebiti"
        IdCampo = "IdValuta"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ProgetiTipoSpesa"
        IdCampo = "ID"
        ' ProgetiTipoSpesa has no key entry and gets only this ID index. The name is passed
        ' exactly as spelled.
        Add_IndexSynchro(Tabella, IdCampo)

        ' Several tables keyed on an autonumber column also get an index on a separate ID or Id
        ' column: progetti, progettitermine, ProgettiReports, ProgettiDipendenze, ProgettiTitoli,
        ' datereport, Transfershq, valute and valuteLoco.
        Tabella = "progetti"
        IdCampo = "ID"
        ' progetti indexes ID and six Id-date columns, IdDataBilancio through IdDateStart.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "progetti"
        IdCampo = "IdDataBilancio"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "progetti"
        IdCampo = "IdDate"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "progetti"
        IdCampo = "IdDateEnd"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "progetti"
        IdCampo = "IdDateProroga"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "progetti"
        IdCampo = "IdDateStart"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "progetti"
        IdCampo = "idFinanziatore"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "progetti"
        IdCampo = "IdSede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "progetti"
        IdCampo = "IdValutaReport"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "progettiarchivio"
        IdCampo = "idFinanziatore"
        ' progettiarchivio indexes idFinanziatore, as progetti does, plus IdProgetto and IdSede.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "progettiarchivio"
        IdCampo = "IdProgetto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "progettiarchivio"
        IdCampo = "IdSede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ProgettiDipendenze"
        IdCampo = "Id"
        ' ProgettiDipendenze writes this column Id, and progetti and ProgettiReports write ID.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ProgettiDipendenze"
        IdCampo = "IDSede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ProgettiReports"
        IdCampo = "ID"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ProgettiSedi"
        IdCampo = "idProgetto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ProgettiSedi"
        IdCampo = "idSede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "progettiServizi"
        IdCampo = "IdNatura"
        ' progettiServizi indexes IdNatura and Idprogetto.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "progettiServizi"
        IdCampo = "Idprogetto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "progettitermine"
        IdCampo = "ID"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "progettitermine"
        IdCampo = "IdProgettoPrincipale"
        ' progettitermine indexes ID, IdProgettoPrincipale and IDStato. ProgettiTermineHq indexes
        ' only IdProgetto.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "progettitermine"
        IdCampo = "IDStato"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ProgettiTermineHq"
        IdCampo = "IdProgetto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ProgettiTitoli"
        IdCampo = "id"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ProgettiTransfers"
        IdCampo = "Anno"
        ' ProgettiTransfers indexes Anno, IdProgetto, IdValuta, and separate send and destination
        ' sede columns.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ProgettiTransfers"
        IdCampo = "IdProgetto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ProgettiTransfers"
        IdCampo = "IdSedeDestino"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ProgettiTransfers"
        IdCampo = "IdSedeInvio"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ProgettiTransfers"
        IdCampo = "IdValuta"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ProjectFlussi"
        IdCampo = "Data"
        ' ProjectFlussi indexes eight columns, including both IdValuta and IdValutaOrigine.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ProjectFlussi"
        IdCampo = "IdConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ProjectFlussi"
        IdCampo = "IdProgetto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ProjectFlussi"
        IdCampo = "IdSede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ProjectFlussi"
        IdCampo = "IdTipocontributo"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ProjectFlussi"
        IdCampo = "idTipoMov"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ProjectFlussi"
        IdCampo = "IdValuta"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ProjectFlussi"
        IdCampo = "IdValutaOrigine"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ProjectTipiFlussi"
        IdCampo = "ID"
        ' ProjectTipiFlussi has no key entry. It indexes ID, idGruppi and IdMacro.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ProjectTipiFlussi"
        IdCampo = "idGruppi"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ProjectTipiFlussi"
        IdCampo = "IdMacro"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ProventiForfait"
        IdCampo = "IdConto"
        ' ProventiForfait, ProventiPartners and ProventiRicavi each index IdConto, idData and
        ' IdProgetto, then add their own columns.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ProventiForfait"
        IdCampo = "idData"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ProventiForfait"
        IdCampo = "IdProgetto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ProventiPartners"
        IdCampo = "Anno"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ProventiPartners"
        IdCampo = "IdConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ProventiPartners"
        IdCampo = "idData"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ProventiPartners"
        IdCampo = "IdProgetto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ProventiPartners"
        IdCampo = "idSede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ProventiPartners"
        IdCampo = "IdTipoContributo"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ProventiPartners"
        IdCampo = "idValuta"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ProventiRicavi"
        IdCampo = "IdAutonumberOrigine"
        ' ProventiRicavi indexes IdAutonumberOrigine, which is a different column from its
        ' IdAutonumber key.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ProventiRicavi"
        IdCampo = "IdConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ProventiRicavi"
        IdCampo = "idData"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ProventiRicavi"
        IdCampo = "IdProgetto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ProventiRicavi"
        IdCampo = "IdRisorsa"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "ProventiRicavi"
        IdCampo = "IdTipoContributo"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "sede"
        IdCampo = "idDataInvio"
        ' sede has no key entry and gets idDataInvio, IdSede and IdStato as indexes.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "sede"
        IdCampo = "IdSede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "sede"
        IdCampo = "IdStato"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "sottosettori"
        IdCampo = "IdSettore"
        ' sottosettori is keyed on IdSottoTipo and indexes IdSettore here.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "tabellacontiutili"
        IdCampo = "ID"
        ' tabellacontiutili, TabellaContiUtiliContributi, TabellaContiUtiliFatture and
        ' TabellaContiUtiliTransfersHq have no key entries. Each gets an ID index, in varying
        ' case, and an IDConto index.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "tabellacontiutili"
        IdCampo = "IDConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "TabellaContiUtiliContributi"
        IdCampo = "id"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "TabellaContiUtiliContributi"
        IdCampo = "IDConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "TabellaContiUtiliFatture"
        IdCampo = "ID"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "TabellaContiUtiliFatture"
        IdCampo = "IDConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "TabellaContiUtiliFlag"
        IdCampo = "IdConto"
        ' TabellaContiUtiliFlag is the only TabellaContiUtili table with a key entry, on Id. It
        ' indexes only IdConto.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "TabellaContiUtiliTransfersHq"
        IdCampo = "id"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "TabellaContiUtiliTransfersHq"
        IdCampo = "IDConto"
        Add_IndexSynchro(Tabella, IdCampo)

        ' TabellaMae and TabellaUn share five columns. Only TabellaUn also gets idValuta.
        Tabella = "TabellaMae"
        IdCampo = "datafine"
        ' TabellaMae writes datafine in lowercase and DataInizio in mixed case. TabellaUn repeats
        ' the same spellings.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "TabellaMae"
        IdCampo = "DataInizio"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "TabellaMae"
        IdCampo = "idconto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "TabellaMae"
        IdCampo = "IDprogetto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "TabellaMae"
        IdCampo = "idtipoconto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "TabellaUn"
        IdCampo = "datafine"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "TabellaUn"
        IdCampo = "DataInizio"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "TabellaUn"
        IdCampo = "idconto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "TabellaUn"
        IdCampo = "IDprogetto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "TabellaUn"
        IdCampo = "idtipoconto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "TabellaUn"
        IdCampo = "idValuta"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "tipi_di_conto"
        IdCampo = "IdFinanziatore"
        ' tipi_di_conto indexes IdFinanziatore and IDTipoConto.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "tipi_di_conto"
        IdCampo = "IDTipoConto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "tipoanagrafica"
        IdCampo = "IDConto"
        ' tipoanagrafica has no key entry and indexes IDConto and IdTipoAnagrafica.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "tipoanagrafica"
        IdCampo = "IdTipoAnagrafica"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "TipoAnagraficaCPartite"
        IdCampo = "id"
        ' TipoAnagraficaCPartite, tipocontatto and tipocontributo have no key entries. Each gets
        ' one index.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "tipocontatto"
        IdCampo = "IDTipoContatto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "tipocontributo"
        IdCampo = "IdTipoContributo"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Transfershq"
        IdCampo = "ID"
        ' Transfershq gets 15 index entries, the most of any table after Partitadoppia,
        ' partitadoppiaExtra and partitadoppiaFiFo.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Transfershq"
        IdCampo = "IDContoBanca"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Transfershq"
        IdCampo = "IDContoDC"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Transfershq"
        IdCampo = "IDContoSpese"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Transfershq"
        IdCampo = "IdDate"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Transfershq"
        IdCampo = "IdDestinazione"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Transfershq"
        IdCampo = "IdOrigine"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Transfershq"
        IdCampo = "IdProgetto"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Transfershq"
        IdCampo = "IdProgettoAdmin"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Transfershq"
        IdCampo = "IdSede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Transfershq"
        IdCampo = "IdSede1"
        ' Transfershq indexes IdSede, IdSede1, IdSedeAmm and idsedelocale as four separate
        ' columns.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Transfershq"
        IdCampo = "IdSedeAmm"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Transfershq"
        IdCampo = "idsedelocale"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Transfershq"
        IdCampo = "NumeroTransazione"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "Transfershq"
        IdCampo = "numerotransazionedc"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "valute"
        IdCampo = "Id"
        ' valute indexes Id and IdSede.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "valute"
        IdCampo = "IdSede"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "valuteLoco"
        IdCampo = "Id"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "valuteLoco"
        IdCampo = "IdOld"
        ' valuteLoco adds IdOld to the Id and IdSede indexes it shares with valute.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "valuteLoco"
        IdCampo = "IdSede"
        Add_IndexSynchro(Tabella, IdCampo)

        ' Entries from here on fall outside the alphabetical order above. They return to tables
        ' already listed there, such as AreaBilOng, Partitadoppia, partitadoppiaExtra, gruppicoge,
        ' conti and GruppiCogeRiclCee, each in its own casing. Check both places before adding a
        ' column to one of these tables.
        Tabella = "macroconticoge"
        IdCampo = "IdMacroEts"
        ' macroconticoge appears in the index pass only here, with IdMacroEts.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "AreaBilOng"
        IdCampo = "IdAreaEts"
        ' AreaBilOng and AreaBilProgetti both get IdAreaEts here, in addition to their entries in
        ' the alphabetical list.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "AreaBilProgetti"
        IdCampo = "IdAreaEts"
        Add_IndexSynchro(Tabella, IdCampo)

        ' PartitaDoppia and PartitaDoppiaEXTRA get the same five columns ending in P. EtsLocked is
        ' indexed on PartitaDoppia only.
        Tabella = "PartitaDoppia"
        IdCampo = "IDMacroP"
        ' The five P columns follow the same order on both tables: IDMacroP, IDModuloP,
        ' IDAreaBilP, IDQuadroP, IDGruppiP.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PartitaDoppia"
        IdCampo = "IDModuloP"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PartitaDoppia"
        IdCampo = "IDAreaBilP"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PartitaDoppia"
        IdCampo = "IDQuadroP"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PartitaDoppia"
        IdCampo = "IDGruppiP"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PartitaDoppia"
        IdCampo = "EtsLocked"
        ' EtsLocked is indexed here, on PartitaDoppia only.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PartitaDoppiaEXTRA"
        IdCampo = "IDMacroP"
        ' PartitaDoppiaEXTRA is written in this casing here and as partitadoppiaExtra in the
        ' alphabetical list. Each form is passed as written.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PartitaDoppiaEXTRA"
        IdCampo = "IDModuloP"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PartitaDoppiaEXTRA"
        IdCampo = "IDAreaBilP"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PartitaDoppiaEXTRA"
        IdCampo = "IDQuadroP"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "PartitaDoppiaEXTRA"
        IdCampo = "IDGruppiP"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "GruppiCoge"
        IdCampo = "IdQuadro"
        ' GruppiCoge gets IdQuadro, IdAreaBil, IDBilCee, IdBilETS and IDAreaOng here. These are
        ' separate from the four gruppicoge entries in the alphabetical list.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "GruppiCoge"
        IdCampo = "IdAreaBil"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "GruppiCoge"
        IdCampo = "IDBilCee"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "GruppiCoge"
        IdCampo = "IdBilETS"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "GruppiCoge"
        IdCampo = "IDAreaOng"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CONTI"
        IdCampo = "IdAreaBil"
        ' CONTI gets IdAreaBil, IdQuadro, IdAreaEts and IdGruppiEts here, on top of the nine conti
        ' entries in the alphabetical list.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CONTI"
        IdCampo = "IdQuadro"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CONTI"
        IdCampo = "IdAreaEts"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "CONTI"
        IdCampo = "IdGruppiEts"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "GruppiCogeRiclCee"
        IdCampo = "IdGruppoC1"
        ' IdGruppoC1 to IdGruppoC3 are indexed on GruppiCogeRiclCee only, and GruppiCogeRiclCeeNew
        ' does not get them.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "GruppiCogeRiclCee"
        IdCampo = "IdGruppoC2"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "GruppiCogeRiclCee"
        IdCampo = "IdGruppoC3"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiclETS"
        IdCampo = "Id "
        ' BilancioRiclETS has no key entry. It gets eleven index entries here, including the five
        ' Par columns.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiclETS"
        IdCampo = "IdModello"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiclETS"
        IdCampo = "IdQuadro"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiclETS"
        IdCampo = "IdArea"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiclETS"
        IdCampo = "Par1"
        ' Par1 to Par5 are indexed one column per call, just like every other entry.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiclETS"
        IdCampo = "Par2"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiclETS"
        IdCampo = "Par3"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiclETS"
        IdCampo = "Par4"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiclETS"
        IdCampo = "Par5"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiclETS"
        IdCampo = "IdGruppi"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiclETS"
        IdCampo = "IdEtsConn "
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRelazioneDiMissione"
        IdCampo = "IdTipo"
        ' BilancioRelazioneDiMissione gets only IdTipo.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioAreeAttETS"
        IdCampo = "IdTipo"
        ' BilancioAreeAttETS indexes IdTipo, IdArea and IdAreaAdO.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioAreeAttETS"
        IdCampo = "IdArea"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioAreeAttETS"
        IdCampo = "IdAreaAdO"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioQuadriETS"
        IdCampo = "Id"
        ' BilancioQuadriETS indexes Id, IdModello, IdQuadro, IdQuadroCEE and IdArea.
        ' BilancioRiclETSConn shares four of those names.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioQuadriETS"
        IdCampo = "IdModello"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioQuadriETS"
        IdCampo = "IdQuadro"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioQuadriETS"
        IdCampo = "IdQuadroCEE"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioQuadriETS"
        IdCampo = "IdArea"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioQuadriETS_CashFlow "
        IdCampo = "Id"
        ' The CashFlow table gets Id, IdTipo and IdOrdine, with its name written identically in
        ' all three blocks.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioQuadriETS_CashFlow "
        IdCampo = "IdTipo"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioQuadriETS_CashFlow "
        IdCampo = "IdOrdine"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiclETSConn"
        IdCampo = "Id"
        ' BilancioRiclETSConn gets six index entries, ending with IdEcon.
        ' BilRendicontoGestionaleConn indexes the same name.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiclETSConn"
        IdCampo = "IdModello"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiclETSConn"
        IdCampo = "IdQuadro"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiclETSConn"
        IdCampo = "IdArea"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiclETSConn"
        IdCampo = "IdGruppi"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiclETSConn"
        IdCampo = "IdEcon"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilRendicontoGestionaleConn"
        IdCampo = "IdEcon"
        ' BilRendicontoGestionaleConn gets only IdEcon.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiclETSConnOneriCee"
        IdCampo = "IdNum"
        ' BilancioRiclETSConnOneriCee gets eight index entries. IdCodice and IdGroup are also
        ' index columns of GruppiCogeRiclCee.
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiclETSConnOneriCee"
        IdCampo = "IdQuadro"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiclETSConnOneriCee"
        IdCampo = "IDMacroCee"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiclETSConnOneriCee"
        IdCampo = "IdCodiceNew"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiclETSConnOneriCee"
        IdCampo = "IdCodice"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiclETSConnOneriCee"
        IdCampo = "IdGroup"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiclETSConnOneriCee"
        IdCampo = "IdNumOrigine"
        Add_IndexSynchro(Tabella, IdCampo)

        Tabella = "BilancioRiclETSConnOneriCee"
        IdCampo = "IdNumOneri"
        ' This is the last entry. When it returns the routine ends, and nothing reports how many
        ' of the requests took effect.
        Add_IndexSynchro(Tabella, IdCampo)

    End Sub
End Module
