' Declares primary keys and then single-column indexes for a set of database tables. It does this
' by passing a table name and a column name to AddKeySynchro or Add_IndexSynchro, one pair per
' statement. All the work happens in AggiungiClusteredSynchro, which runs as a flat script: every
' key call comes first, then the index calls grouped by table. Two local strings carry each pair
' from the assignment to the call on the same line. Some tables get indexes but no key, and a few
' table names appear in two letter-case spellings, so the calls for one table can be spread across
' separate blocks.
Partial Module AggiungiKeys
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    'Assegna Primary Key
    ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Public Sub AggiungiClusteredSynchro()
        ' AggiungiClusteredSynchro makes one AddKeySynchro call per table first, then all the
        ' Add_IndexSynchro calls, in exactly the order written. Nothing in this sub catches
        ' errors, so an exception thrown by any call ends the sub and skips every later line, keys
        ' and indexes alike.
        Dim myTab As String
        ' myTab and myField are shared by every statement below. Each statement sets both before
        ' its call, so a new line must set both too. Leaving one out would pass the value left
        ' over from the line above.
        Dim myField As String

        ' The key column is spelled differently from table to table: idAutoNumber, IdAutonumber,
        ' IDAutonumber, ID, Id, or a named id such as IdDebito. Each literal keeps the spelling
        ' used for its own table, and each table appears once in this key list.
        myTab = "AbilitazioneAccessi" : myField = "idAutoNumber" : AddKeySynchro(myTab, myField)
        ' Acquisti is keyed on IdAutonumber, not IdAcquisto. IdAcquisto is therefore indexed on
        ' its own in the second part, on Acquisti and also on AcquistiPagamenti.
        myTab = "Acquisti" : myField = "IdAutonumber" : AddKeySynchro(myTab, myField)

        ' Tracing one statement: myTab becomes "AcquistiPagamenti", myField becomes
        ' "idAutonumber", and AddKeySynchro receives those two strings with the table first. Every
        ' statement in the key list has this same three-part shape. To add a table, copy a whole
        ' line and change both literals, never just one of them.
        myTab = "AcquistiPagamenti" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        ' AltriDebiti is keyed on IdDebito, not on an autonumber-style column. ClientiCrediti,
        ' FornitoriAcquisti and FornitoriDebiti use the same key name. Several payment tables
        ' index a column called IdDebito in the second part, among them BudgetPagamenti,
        ' ClientiIncassi and FornitoriPagamenti.
        myTab = "AltriDebiti" : myField = "IdDebito" : AddKeySynchro(myTab, myField)
        ' AltriDebitiPagamenti and AltriPagamenti write their key as ID in upper case. contatoreND
        ' and contatorepd write Id, and bustedettaglio writes id. The sub passes each literal
        ' exactly as written and does no case conversion before the call.
        myTab = "AltriDebitiPagamenti" : myField = "ID" : AddKeySynchro(myTab, myField)
        ' AltriPagamenti gets a key here but has no block in the index part, so this is the only
        ' call made for it.
        myTab = "AltriPagamenti" : myField = "ID" : AddKeySynchro(myTab, myField)
        ' AreaBilOng gets indexes in two places below: IdConto among the A tables, and IdAreaEts
        ' near the end of the sub. Its full index list is the union of both blocks.
        myTab = "AreaBilOng" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        ' AreaBilProgetti is keyed on idAutonumber, so its project column Idprogetto and its area
        ' column IdAreaBil are indexed separately later rather than forming part of the key.
        myTab = "AreaBilProgetti" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        ' AreeGeografiche is keyed on IdAutonumber with a capital I, and AreeGeograficheSede on
        ' the next line uses idAutonumber. Both tables later index IdAreaGeo and IdSede.
        myTab = "AreeGeografiche" : myField = "IdAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "AreeGeograficheSede" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        ' AreeProgetti receives a key and no index call anywhere below.
        myTab = "AreeProgetti" : myField = "IdAutonumber" : AddKeySynchro(myTab, myField)
        ' AreeStati keeps IdAutonumber as its key. Its IdStato column, which matches by name the
        ' key of stati, is indexed in the second part, and so is Idsede.
        myTab = "AreeStati" : myField = "IdAutonumber" : AddKeySynchro(myTab, myField)
        ' banche and BancheSedi are both keyed on idBanca. In the index part BancheSedi gets two
        ' more indexed columns than banche: IDSede and IDValuta.
        myTab = "banche" : myField = "idBanca" : AddKeySynchro(myTab, myField)

        myTab = "BancheSedi" : myField = "idBanca" : AddKeySynchro(myTab, myField)
        ' beneficiari is keyed on Idbeneficiari, written with a lower-case b after Id. No index
        ' call names this table.
        myTab = "beneficiari" : myField = "Idbeneficiari" : AddKeySynchro(myTab, myField)
        ' bilanciomastri is keyed on IDTipoConto rather than an autonumber column. The same column
        ' name is indexed further down on BilancioRiassunto, BilancioRiassuntoMcs, conti and
        ' tipi_di_conto.
        myTab = "bilanciomastri" : myField = "IDTipoConto" : AddKeySynchro(myTab, myField)
        ' The four BilancioRiassunto tables on these lines are all keyed on ID. They differ only
        ' in their index blocks further down.
        myTab = "BilancioRiassunto" : myField = "ID" : AddKeySynchro(myTab, myField)
        myTab = "BilancioRiassuntoDettagliato" : myField = "ID" : AddKeySynchro(myTab, myField)
        myTab = "BilancioRiassuntoMcs" : myField = "ID" : AddKeySynchro(myTab, myField)

        myTab = "BilancioRiassuntoMcsDettagliato" : myField = "ID" : AddKeySynchro(myTab, myField)
        ' BilancioSezioniContra gets this key call and nothing else.
        myTab = "BilancioSezioniContra" : myField = "ID" : AddKeySynchro(myTab, myField)
        ' The three Bolle tables are each keyed on idAutonumber. None of them is keyed on the
        ' shared idBolla column, so it is indexed on all three later.
        myTab = "BolleDettaglio" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "BolleIntestazione" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "BollePiede" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        ' BudgetMensili is keyed on IDDebito. BudgetPagamenti indexes the same column name as
        ' IdDebito. BudgetVenditeMensili and BudgetVenditeIncassi below follow the same pairing.
        myTab = "BudgetMensili" : myField = "IDDebito" : AddKeySynchro(myTab, myField)

        ' BudgetOng gets only its ID key and has no index block.
        myTab = "BudgetOng" : myField = "ID" : AddKeySynchro(myTab, myField)
        ' BudgetPagamenti and BudgetVenditeIncassi, a few lines down, share the ID key name and
        ' get near-matching index blocks. Only BudgetVenditeIncassi adds NRrate.
        myTab = "BudgetPagamenti" : myField = "ID" : AddKeySynchro(myTab, myField)
        ' BudgetRiepilogo is keyed on idAutonumber. BudgetOng and BudgetPagamenti just above it
        ' are keyed on ID.
        myTab = "BudgetRiepilogo" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        ' This table name, like ProgettiAttività and StagionalitàMesi, contains an accented
        ' letter. The file has to stay in an encoding that keeps it, or the name passed to the
        ' call changes.
        myTab = "BudgetsAttività" : myField = "IdAutonumber" : AddKeySynchro(myTab, myField)
        ' BudgetsCoFinanziati and BudgetsCoFinanziatori differ only in their last letters. The
        ' same pair of names appears again in the index part, and each literal must stay exact
        ' there too, or the call receives a different table name.
        myTab = "BudgetsCoFinanziati" : myField = "IdAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "BudgetsCoFinanziatori" : myField = "IdAutonumber" : AddKeySynchro(myTab, myField)

        ' BudgetsMae and BudgetsMaeQuote are both keyed on IdAutonumber, but only BudgetsMae gets
        ' indexes below.
        myTab = "BudgetsMae" : myField = "IdAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "BudgetsMaeQuote" : myField = "IdAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "BudgetVenditeIncassi" : myField = "ID" : AddKeySynchro(myTab, myField)
        myTab = "BudgetVenditeMensili" : myField = "IDDebito" : AddKeySynchro(myTab, myField)
        ' bustedettaglio and BustePagaStandard use lower-case id as their key, and so does
        ' BusteTestaPagamento a few lines down. The other payroll tables use IdAutonumber or
        ' IdBustaPaga.
        myTab = "bustedettaglio" : myField = "id" : AddKeySynchro(myTab, myField)
        ' BustePagaIrpef keeps its own IdAutonumber key and points to the payslip through idbusta,
        ' which is indexed later.
        myTab = "BustePagaIrpef" : myField = "IdAutonumber" : AddKeySynchro(myTab, myField)

        ' BustePagaLocoLocalCharges is indexed later on idConto, idSede and idStato, each as a
        ' single column.
        myTab = "BustePagaLocoLocalCharges" : myField = "IdAutonumber" : AddKeySynchro(myTab, myField)

        ' BustePagaStandard gets only this key. No index call follows for it.
        myTab = "BustePagaStandard" : myField = "id" : AddKeySynchro(myTab, myField)
        ' bustetesta is keyed on IdBustaPaga. IdBusta is a different column, indexed separately on
        ' bustetesta and BusteTestaPagamento; bustedettaglio and BustePagaIrpef index idbusta.
        myTab = "bustetesta" : myField = "IdBustaPaga" : AddKeySynchro(myTab, myField)
        myTab = "BusteTestaPagamento" : myField = "id" : AddKeySynchro(myTab, myField)
        ' CalcoloForfait is keyed on ID and later indexes DataTransazione, idProgetto and idconto,
        ' the last written in lower case.
        myTab = "CalcoloForfait" : myField = "ID" : AddKeySynchro(myTab, myField)

        ' The Cambi tables from here to CambiUn are keyed on ID or on an autonumber-style column.
        ' cambistati is indexed later alongside them but does not appear in this key list.
        myTab = "cambi" : myField = "ID" : AddKeySynchro(myTab, myField)
        myTab = "CambiDiretti" : myField = "ID" : AddKeySynchro(myTab, myField)
        myTab = "CambiFissi" : myField = "ID" : AddKeySynchro(myTab, myField)
        ' CambiInfoEuro uses idAutoNumber as its key and CambiUic on the next line uses
        ' IdAutonumber. The two spellings differ only in letter case, and each is passed as
        ' written.
        myTab = "CambiInfoEuro" : myField = "idAutoNumber" : AddKeySynchro(myTab, myField)
        myTab = "CambiUic" : myField = "IdAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "CambiUn" : myField = "ID" : AddKeySynchro(myTab, myField)

        ' cashbalance is keyed here and has no index block below.
        myTab = "cashbalance" : myField = "IdAutoNumber" : AddKeySynchro(myTab, myField)
        ' All four Cespiti tables are keyed on IDAutonumber. For that reason the asset id
        ' IdCespite has no key and gets an index on each of the four.
        myTab = "Cespiti" : myField = "IDAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "CespitiAmmortamenti" : myField = "IDAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "CespitiGareOfferte" : myField = "IDAutonumber" : AddKeySynchro(myTab, myField)

        myTab = "CespitiOfferte" : myField = "IDAutonumber" : AddKeySynchro(myTab, myField)
        ' chiamate is keyed on IDChiamata and gets no index.
        myTab = "chiamate" : myField = "IDChiamata" : AddKeySynchro(myTab, myField)
        ' ClientiAnticipoFatture gets only its ID key. The similarly named
        ' ClientiFattureAnticipate further down is keyed on IdAutonumber and indexed on three
        ' columns.
        myTab = "ClientiAnticipoFatture" : myField = "ID" : AddKeySynchro(myTab, myField)
        ' ClientiCrediti uses the IdDebito key name, like AltriDebiti and the Fornitori debt
        ' tables.
        myTab = "ClientiCrediti" : myField = "IdDebito" : AddKeySynchro(myTab, myField)

        myTab = "ClientiFattureAnticipate" : myField = "IdAutonumber" : AddKeySynchro(myTab, myField)
        ' The ClientiImpegni tables match the FornitoriImpegni tables by name and by their
        ' IDAutonumber key, but their index blocks differ. A change made on one side has no effect
        ' on the other.
        myTab = "ClientiImpegniContatore" : myField = "IDAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "ClientiImpegniProgetti" : myField = "IDAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "ClientiImpegniProgettiTesta" : myField = "IDAutonumber" : AddKeySynchro(myTab, myField)

        myTab = "ClientiImpegniSpesi" : myField = "IDAutonumber" : AddKeySynchro(myTab, myField)
        ' ClientiIncassi, ClientiRateIncassi and ClientiRiba are keyed on ID. They refer to other
        ' rows through columns such as IdDebito or IdScadenziario, which are indexed later.
        myTab = "ClientiIncassi" : myField = "ID" : AddKeySynchro(myTab, myField)
        myTab = "ClientiRateIncassi" : myField = "ID" : AddKeySynchro(myTab, myField)
        myTab = "ClientiRiba" : myField = "ID" : AddKeySynchro(myTab, myField)

        ' ClientiRibaEmesse is keyed on IdAutonumber and later indexes IdRiba and IdContatto, each
        ' as a single column.
        myTab = "ClientiRibaEmesse" : myField = "IdAutonumber" : AddKeySynchro(myTab, myField)
        ' CodiceRegione gets only this key.
        myTab = "CodiceRegione" : myField = "IdRegione" : AddKeySynchro(myTab, myField)
        ' The two CodiciTratt tables use an all-lower-case idautonumber key and have no indexes
        ' below.
        myTab = "CodiciTrattPercipienti" : myField = "idautonumber" : AddKeySynchro(myTab, myField)
        myTab = "CodiciTrattPrevidenza" : myField = "idautonumber" : AddKeySynchro(myTab, myField)

        ' comuni has one index below, on IdStato.
        myTab = "comuni" : myField = "IdAutoNumber" : AddKeySynchro(myTab, myField)
        ' CondizioniPagamento is keyed on IDPagamento. Its IdTipoRimessa column matches by name
        ' the key of CondizioniPagamentoTipoIncasso two lines down, and it is indexed separately
        ' later.
        myTab = "CondizioniPagamento" : myField = "IDPagamento" : AddKeySynchro(myTab, myField)
        ' CondizioniPagamentoDecorrenza and CondizioniPagamentoTipoIncasso get keys and no
        ' indexes.
        myTab = "CondizioniPagamentoDecorrenza" : myField = "IDDecorrenza" : AddKeySynchro(myTab, myField)
        myTab = "CondizioniPagamentoTipoIncasso" : myField = "IdTipoRimessa" : AddKeySynchro(myTab, myField)

        ' contatoreND and contatorepd are keyed on Id and get no index calls.
        myTab = "contatoreND" : myField = "Id" : AddKeySynchro(myTab, myField)
        myTab = "contatorepd" : myField = "Id" : AddKeySynchro(myTab, myField)

        myTab = "Contatti" : myField = "IdAutoNumber" : AddKeySynchro(myTab, myField)
        ' contattidaelenco is keyed on IDFunzione, so its IDContatto column gets a separate index
        ' below.
        myTab = "contattidaelenco" : myField = "IDFunzione" : AddKeySynchro(myTab, myField)
        ' The three contatti satellite tables, contattiIndAmm, contattiIndSped and
        ' contattiRinnovi, are keyed on IdAutoNumber and get no index calls.
        myTab = "contattiIndAmm" : myField = "IdAutoNumber" : AddKeySynchro(myTab, myField)
        myTab = "contattiIndSped" : myField = "IdAutoNumber" : AddKeySynchro(myTab, myField)
        myTab = "contattiRinnovi" : myField = "IdAutoNumber" : AddKeySynchro(myTab, myField)
        ' ContattiSedi links a contact to an office. Both idContatto and idSede are indexed below,
        ' each on its own.
        myTab = "ContattiSedi" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        ' conti is keyed on IdAutoNumber. IdConto is a separate column, indexed below, and many
        ' other tables index a column of the same name.
        myTab = "conti" : myField = "IdAutoNumber" : AddKeySynchro(myTab, myField)
        ' The table is spelled contiTitoli here and ContiTitoli in the index part. The two
        ' literals differ only in letter case and are passed unchanged.
        myTab = "contiTitoli" : myField = "Id" : AddKeySynchro(myTab, myField)

        ' ContiBadge, ContiDipendenze, ContiForfait and ContiIrap are each keyed on an
        ' autonumber-style column. Each of their index blocks below includes a conto or gruppo
        ' column.
        myTab = "ContiBadge" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "ContiDipendenze" : myField = "IDAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "ContiForfait" : myField = "IDAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "ContiIrap" : myField = "IdAutonumber" : AddKeySynchro(myTab, myField)

        ' ContiOneriStruttura is keyed on Id and indexes IdGruppo below.
        myTab = "ContiOneriStruttura" : myField = "Id" : AddKeySynchro(myTab, myField)
        myTab = "contributi" : myField = "idContributo" : AddKeySynchro(myTab, myField)
        ' ControlloProceduraAcquisti is keyed on IdAutonumber. Six of its columns, from DutyDate
        ' to IdValuta, are indexed below.
        myTab = "ControlloProceduraAcquisti" : myField = "IdAutonumber" : AddKeySynchro(myTab, myField)
        ' countryrapresentative gets only its key.
        myTab = "countryrapresentative" : myField = "IdAutoNumber" : AddKeySynchro(myTab, myField)

        ' CoverList, DateBilancio, DatiAzienda and DatiGenerali are keyed on Id or ID and have no
        ' index calls.
        myTab = "CoverList" : myField = "Id" : AddKeySynchro(myTab, myField)
        myTab = "DateBilancio" : myField = "Id" : AddKeySynchro(myTab, myField)
        myTab = "datereport" : myField = "IdAutoNumber" : AddKeySynchro(myTab, myField)
        myTab = "DatiAzienda" : myField = "ID" : AddKeySynchro(myTab, myField)
        myTab = "DatiGenerali" : myField = "ID" : AddKeySynchro(myTab, myField)
        ' The Dip tables from here to DipTipo all use IdAutonumber as their key. None of them
        ' appears in the index part.
        myTab = "DipAnagrafica" : myField = "IdAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "DipBudget" : myField = "IdAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "DipCartellini" : myField = "IdAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "DipCcnl" : myField = "IdAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "DipCenco" : myField = "IdAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "DipContratti" : myField = "IdAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "DipGiornilavoro" : myField = "IdAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "DipOrariLavoro" : myField = "IdAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "DipTipo" : myField = "IdAutonumber" : AddKeySynchro(myTab, myField)
        ' directorysede and dizionario get keys only.
        myTab = "directorysede" : myField = "IdAutoNumber" : AddKeySynchro(myTab, myField)
        myTab = "dizionario" : myField = "IdAutoNumber" : AddKeySynchro(myTab, myField)
        ' DonatoreCategoria, singular, is a different name from DonatoriCategoria below. The
        ' singular table is keyed on idAutonumber and later indexes idDonatore and idCategoria.
        ' The plural table is keyed on idCategoria and gets no index.
        myTab = "DonatoreCategoria" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "Donatori" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        ' DonatoriaAreeTipi is keyed on idSottoTipo, so idTipo is indexed separately below.
        ' DonazioniAreeTipi has the same layout.
        myTab = "DonatoriaAreeTipi" : myField = "idSottoTipo" : AddKeySynchro(myTab, myField)
        ' DonatoriAree and DonazioniAree are both keyed on idArea. Donatori, Donazioni and
        ' DonazioniAperte index a column of that name as an ordinary column.
        myTab = "DonatoriAree" : myField = "idArea" : AddKeySynchro(myTab, myField)
        ' donatoriAreeInteresse, DonatoriTipi and donatoriTipiInterese are all keyed on idTipo.
        ' Each literal keeps its own spelling and case.
        myTab = "donatoriAreeInteresse" : myField = "idTipo" : AddKeySynchro(myTab, myField)
        ' The lookup tables from here to DonatoriSettore are keyed on named ids such as
        ' idCampagna, idOrigine and idSettore instead of an autonumber. Donatori and
        ' DonazioniDettagli index columns with these names, differing at most in letter case.
        myTab = "DonatoriCampagna" : myField = "idCampagna" : AddKeySynchro(myTab, myField)
        myTab = "DonatoriCategoria" : myField = "idCategoria" : AddKeySynchro(myTab, myField)
        myTab = "donatoriClassificazioneInteressi" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "DonatoriDettagliInteresse" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "DonatoriFlags" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "DonatoriMailing" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "DonatoriOrigine" : myField = "idOrigine" : AddKeySynchro(myTab, myField)
        myTab = "DonatoriSettore" : myField = "idSettore" : AddKeySynchro(myTab, myField)
        myTab = "DonatoriTipi" : myField = "idTipo" : AddKeySynchro(myTab, myField)
        myTab = "donatoriTipiInterese" : myField = "idTipo" : AddKeySynchro(myTab, myField)
        ' DonatoriVolontari is keyed on idAutonumber, and its two companion tables on the next
        ' lines are keyed on idAttivita and idRuolo. None of the three has an index block.
        myTab = "DonatoriVolontari" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "DonatoriVolontariAttivita" : myField = "idAttivita" : AddKeySynchro(myTab, myField)
        myTab = "DonatoriVolontariRuolo" : myField = "idRuolo" : AddKeySynchro(myTab, myField)
        ' Donazioni and most of the Donazioni tables after it are keyed on idAutonumber.
        ' DonazioniAree, DonazioniAreeTipi and DonazioniTipi are keyed on named ids instead.
        myTab = "Donazioni" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "DonazioniAperte" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "DonazioniAree" : myField = "idArea" : AddKeySynchro(myTab, myField)
        myTab = "DonazioniAreeTipi" : myField = "idSottoTipo" : AddKeySynchro(myTab, myField)
        myTab = "DonazioniBeneficiari" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "DonazioniDettagli" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "DonazioniFlags" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "DonazioniIncassi" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "DonazioniInviate" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "DonazioniRicevute" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "DonazioniRicevuteBenefattori" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "DonazioniSponsorizzazioni" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "DonazioniTipi" : myField = "idTipo" : AddKeySynchro(myTab, myField)
        ' ElaborazioniBilanci gets only its Id key.
        myTab = "ElaborazioniBilanci" : myField = "Id" : AddKeySynchro(myTab, myField)
        myTab = "Elencocoordinamenti" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        ' ElencoFiles and ElencoFilesScadenze are keyed on IdTabella and have no index block.
        myTab = "ElencoFiles" : myField = "IdTabella" : AddKeySynchro(myTab, myField)
        myTab = "ElencoFilesScadenze" : myField = "IdTabella" : AddKeySynchro(myTab, myField)
        ' ElencoFondi and elencoreports get keys only.
        myTab = "ElencoFondi" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "elencoreports" : myField = "IdAutoNumber" : AddKeySynchro(myTab, myField)
        ' elencosedi is keyed on IdSede. The table sede, indexed further down on IdSede, has no
        ' key call here.
        myTab = "elencosedi" : myField = "IdSede" : AddKeySynchro(myTab, myField)
        myTab = "ElencoSediDipendenze" : myField = "idDipendenze" : AddKeySynchro(myTab, myField)
        ' ElencoTabelle and ElencoTabelleInstallazione are keyed on IDAutonumber and have no index
        ' calls.
        myTab = "ElencoTabelle" : myField = "IDAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "ElencoTabelleInstallazione" : myField = "IDAutonumber" : AddKeySynchro(myTab, myField)
        ' The F24 tables are keyed on ID or on IdGruppoF24, and none of them is indexed below.
        myTab = "F24Debiti" : myField = "ID" : AddKeySynchro(myTab, myField)
        myTab = "F24Gruppi" : myField = "IdGruppoF24" : AddKeySynchro(myTab, myField)
        myTab = "F24Riclassifica" : myField = "ID" : AddKeySynchro(myTab, myField)
        ' The Fattura tables here are keyed on idAutonumber or IdAutoNumber and none has an index
        ' call. IdFattura is indexed on the Bolle and ordineIntestazione tables, which refer to
        ' invoices, not on the invoice tables themselves.
        myTab = "fatturaDescrizone" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "FatturaDettaglio" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "FatturaIntestazione" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "FatturaPiede" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "FattureTipi" : myField = "IdAutoNumber" : AddKeySynchro(myTab, myField)
        ' finanziatore is keyed on IdFinanziatoreComodo, not idFinanziatore. idFinanziatore is
        ' indexed on its own below, as it is on progetti, progettiarchivio and tipi_di_conto.
        myTab = "finanziatore" : myField = "IdFinanziatoreComodo" : AddKeySynchro(myTab, myField)
        ' FlagFatto gets only its ID key.
        myTab = "FlagFatto" : myField = "ID" : AddKeySynchro(myTab, myField)
        myTab = "FornitoriAcquisti" : myField = "IdDebito" : AddKeySynchro(myTab, myField)
        ' FornitoriAcquistiPagamenti is keyed on ID. Later it indexes IdDebito, which is the key
        ' name of FornitoriAcquisti on the line above, and IdFornitore.
        myTab = "FornitoriAcquistiPagamenti" : myField = "ID" : AddKeySynchro(myTab, myField)
        myTab = "FornitoriDebiti" : myField = "IdDebito" : AddKeySynchro(myTab, myField)
        ' FornitoriEmettiPagamenti and FornitoriPreparaPagamenti both use IdAutonumber, but only
        ' the first has an index block below.
        myTab = "FornitoriEmettiPagamenti" : myField = "IdAutonumber" : AddKeySynchro(myTab, myField)
        ' FornitoriImpegniContatore gets no index, while ClientiImpegniContatore indexes Anno.
        myTab = "FornitoriImpegniContatore" : myField = "IDAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "FornitoriImpegniProgetti" : myField = "IDAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "FornitoriImpegniProgettiTesta" : myField = "IDAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "FornitoriImpegniSpesi" : myField = "IDAutonumber" : AddKeySynchro(myTab, myField)
        ' FornitoriPagamenti and FornitoriRatePagamenti are keyed on ID. Only FornitoriPagamenti
        ' is indexed below, on IdDebito and IdFornitore.
        myTab = "FornitoriPagamenti" : myField = "ID" : AddKeySynchro(myTab, myField)
        myTab = "FornitoriPreparaPagamenti" : myField = "IdAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "FornitoriRatePagamenti" : myField = "ID" : AddKeySynchro(myTab, myField)
        ' funzione is keyed on IdFunzione. Personale indexes a column of the same name as an
        ' ordinary column, and contattidaelenco uses IDFunzione as its key.
        myTab = "funzione" : myField = "IdFunzione" : AddKeySynchro(myTab, myField)
        myTab = "gruppicoge" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "GruppiCogeRiclCeeNew" : myField = "IDAutonumber" : AddKeySynchro(myTab, myField)
        ' indirizzomail and info_amministrative get only keys.
        myTab = "indirizzomail" : myField = "IdAutoNumber" : AddKeySynchro(myTab, myField)
        myTab = "info_amministrative" : myField = "idInfoAmministrative" : AddKeySynchro(myTab, myField)
        ' The Iva tables from here to IvaTrattamento use IdAutoNumber or IdAutonumber as their
        ' key, and none is indexed below.
        myTab = "IvaAliquotaStandard" : myField = "IdAutoNumber" : AddKeySynchro(myTab, myField)
        myTab = "IvaSezionale" : myField = "IdAutoNumber" : AddKeySynchro(myTab, myField)
        myTab = "IvaSezionaliSigle" : myField = "IdAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "IvaTabellaContiUtili" : myField = "IdAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "IvaTipoTrattamento" : myField = "IdAutoNumber" : AddKeySynchro(myTab, myField)
        myTab = "IvaTraCorrispettivi" : myField = "IdAutoNumber" : AddKeySynchro(myTab, myField)
        myTab = "IvaTrattamento" : myField = "IdAutoNumber" : AddKeySynchro(myTab, myField)
        ' Lettera and LggProgetto are keyed and not indexed.
        myTab = "Lettera" : myField = "IdAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "LggProgetto" : myField = "IdAutonumber" : AddKeySynchro(myTab, myField)
        ' link_programma is keyed on lower-case id and has no index.
        myTab = "link_programma" : myField = "id" : AddKeySynchro(myTab, myField)
        ' LiquidazioneIva, Lotti and LottiDettaglio get keys only.
        myTab = "LiquidazioneIva" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "Lotti" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "LottiDettaglio" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        ' macroconticoge and OrdineBilancio are both keyed on IDMacro. gruppicoge and
        ' GruppiCogeRiclCee index a column of that name.
        myTab = "macroconticoge" : myField = "IDMacro" : AddKeySynchro(myTab, myField)
        ' Mutui is keyed on Id, while MutuiRate and MutuiTipi use autonumber-style columns. None
        ' of the three is indexed below.
        myTab = "Mutui" : myField = "Id" : AddKeySynchro(myTab, myField)
        myTab = "MutuiRate" : myField = "IdAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "MutuiTipi" : myField = "IdAutoNumber" : AddKeySynchro(myTab, myField)
        ' NaturaServizi is keyed on idAutonumber and gets no index. progettiServizi later indexes
        ' a column named IdNatura.
        myTab = "NaturaServizi" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        ' Of the Nota tables, NotaDettaglio and NotaIntestazione get indexes later. NotaDescrizone
        ' gets only its key.
        myTab = "NotaDescrizone" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "NotaDettaglio" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "NotaIntestazione" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "NoteDiDebito" : myField = "idAutoNumber" : AddKeySynchro(myTab, myField)
        myTab = "OrdineBilancio" : myField = "IDMacro" : AddKeySynchro(myTab, myField)
        ' OrdineDettaglio, ordineIntestazione and OrdinePiede are keyed on idAutonumber. The
        ' literal ordineIntestazione begins with a lower-case o both here and in the index part.
        myTab = "OrdineDettaglio" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "ordineIntestazione" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "OrdinePiede" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        ' ParametriValoriStorici gets only an ID key.
        myTab = "ParametriValoriStorici" : myField = "ID" : AddKeySynchro(myTab, myField)
        ' Partitadoppia and its DiffCambi, DiffCambiEco, Extra, FiFo, Intra and Valuta variants
        ' are keyed on IDTransazione. NumeroTransazione is a different column and is indexed
        ' separately on each. partitadoppiaCollegate, partitadoppiaMae and
        ' PartitaDoppiaRipartizioni are keyed on autonumber-style columns instead.
        myTab = "Partitadoppia" : myField = "IDTransazione" : AddKeySynchro(myTab, myField)
        myTab = "partitadoppiaCollegate" : myField = "IDAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "PartitaDoppiaDiffCambi" : myField = "IDTransazione" : AddKeySynchro(myTab, myField)
        myTab = "PartitaDoppiaDiffCambiEco" : myField = "IDTransazione" : AddKeySynchro(myTab, myField)
        myTab = "partitadoppiaExtra" : myField = "IDTransazione" : AddKeySynchro(myTab, myField)
        myTab = "partitadoppiaFiFo" : myField = "IDTransazione" : AddKeySynchro(myTab, myField)
        myTab = "partitadoppiaIntra" : myField = "IDTransazione" : AddKeySynchro(myTab, myField)
        ' partitadoppiaMae has its key here and no index block.
        myTab = "partitadoppiaMae" : myField = "IdAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "PartitaDoppiaRipartizioni" : myField = "IDAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "PartitaDoppiaValuta" : myField = "IDTransazione" : AddKeySynchro(myTab, myField)
        ' PAut and the three PAut tables after it get a key here but no Add_IndexSynchro call
        ' anywhere in this sub.
        myTab = "PAut" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)

        myTab = "PAutLiquidity" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "PAutPendingPayments" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "PAutRequests" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        ' The Percipienti tables follow the payroll tables. PercipientiDettaglio and
        ' PercipientiTestaPagamento use id as bustedettaglio and BusteTestaPagamento do, and
        ' PercipientiIrpef uses IdAutonumber as BustePagaIrpef does.
        myTab = "PercipientiDettaglio" : myField = "id" : AddKeySynchro(myTab, myField)
        myTab = "PercipientiIrpef" : myField = "IdAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "PercipientiTesta" : myField = "IdPercipientiPaga" : AddKeySynchro(myTab, myField)
        myTab = "PercipientiTestaPagamento" : myField = "id" : AddKeySynchro(myTab, myField)

        ' Personale is keyed on idPersona. PersonaleAcconti and Personaledettagli have their own
        ' idAutoNumber key and index Idpersona below.
        myTab = "Personale" : myField = "idPersona" : AddKeySynchro(myTab, myField)
        myTab = "PersonaleAcconti" : myField = "idAutoNumber" : AddKeySynchro(myTab, myField)
        myTab = "Personaledettagli" : myField = "idAutoNumber" : AddKeySynchro(myTab, myField)
        ' The three Portafoglio tables are keyed on ID and have no index calls.
        myTab = "PortafoglioCrediti" : myField = "ID" : AddKeySynchro(myTab, myField)
        myTab = "PortafoglioDisponibile" : myField = "ID" : AddKeySynchro(myTab, myField)
        myTab = "PortafoglioSbf" : myField = "ID" : AddKeySynchro(myTab, myField)
        ' Previsionale is keyed and not indexed. PrevisionaleAnno and PrevisionaleDebiti get the
        ' same index layout later.
        myTab = "Previsionale" : myField = "IdAutoNumber" : AddKeySynchro(myTab, myField)
        myTab = "PrevisionaleAnno" : myField = "IdAutoNumber" : AddKeySynchro(myTab, myField)
        myTab = "PrevisionaleDebiti" : myField = "IdAutoNumber" : AddKeySynchro(myTab, myField)
        ' progetti is keyed on IdAutoNumber, so its ID column is indexed separately below.
        myTab = "progetti" : myField = "IdAutoNumber" : AddKeySynchro(myTab, myField)
        ' progettiarchivio is keyed on ID, unlike progetti, and indexes IdProgetto below.
        myTab = "progettiarchivio" : myField = "ID" : AddKeySynchro(myTab, myField)
        ' ProgettiAttività and ProgettiDettaglioAttività get keys and no indexes, and both names
        ' contain the accented letter.
        myTab = "ProgettiAttività" : myField = "IdAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "ProgettiDettaglioAttività" : myField = "IdAutoNumber" : AddKeySynchro(myTab, myField)

        ' ProgettiDettaglioImmobilizzi and ProgettiDettaglioImmobilizziPagamenti, keyed on
        ' IdAutoNumber and ID, have no index block.
        myTab = "ProgettiDettaglioImmobilizzi" : myField = "IdAutoNumber" : AddKeySynchro(myTab, myField)
        myTab = "ProgettiDettaglioImmobilizziPagamenti" : myField = "ID" : AddKeySynchro(myTab, myField)
        ' ProgettiDettaglioRecuperi gets only its key, and progettiLotti two lines down is in the
        ' same position.
        myTab = "ProgettiDettaglioRecuperi" : myField = "IDAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "ProgettiDipendenze" : myField = "IDAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "progettiLotti" : myField = "Id" : AddKeySynchro(myTab, myField)
        ' The ProgettiProposte tables from here to Progettiproposte_teamprogetti mix the casings
        ' Progettiproposte and ProgettiProposte. They also mix the keys idAutoNumber, IdAutoNumber
        ' and IdAutonumber, so each line must keep its own literals. None of them is indexed
        ' below.
        myTab = "ProgettiProposta_AttivitàBudget" : myField = "IdAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "Progettiproposte" : myField = "IdAutoNumber" : AddKeySynchro(myTab, myField)
        myTab = "ProgettiProposte_1ObiettivoGenerale" : myField = "IdAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "ProgettiProposte_2ObiettivoSpecifico" : myField = "IdAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "ProgettiProposte_Attività" : myField = "IdAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "ProgettiProposte_AttivitàDettaglio" : myField = "IdAutoNumber" : AddKeySynchro(myTab, myField)
        myTab = "Progettiproposte_beneficiari" : myField = "Idautonumber" : AddKeySynchro(myTab, myField)
        myTab = "ProgettiProposte_CondizioniEsterne" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "ProgettiProposte_Conti" : myField = "IdAutoNumber" : AddKeySynchro(myTab, myField)
        myTab = "Progettiproposte_contributi" : myField = "idAutoNumber" : AddKeySynchro(myTab, myField)
        myTab = "Progettiproposte_datereport" : myField = "idAutoNumber" : AddKeySynchro(myTab, myField)
        myTab = "ProgettiProposte_FontiVerifica" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "ProgettiProposte_Indicatori" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "Progettiproposte_info_amministrative" : myField = "idAutoNumber" : AddKeySynchro(myTab, myField)
        myTab = "Progettiproposte_personale" : myField = "idAutoNumber" : AddKeySynchro(myTab, myField)
        myTab = "ProgettiProposte_RisultatiAttesi" : myField = "IdAutoNumber" : AddKeySynchro(myTab, myField)
        myTab = "Progettiproposte_teamprogetti" : myField = "idAutoNumber" : AddKeySynchro(myTab, myField)
        myTab = "ProgettiReports" : myField = "IDAutonumber" : AddKeySynchro(myTab, myField)
        ' ProgettiSedi is keyed on idAutonumber. Later it indexes idProgetto and idSede, each as a
        ' single column.
        myTab = "ProgettiSedi" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        ' progettiServizi uses Id as its key. Its Idprogetto and IdNatura columns are indexed
        ' later.
        myTab = "progettiServizi" : myField = "Id" : AddKeySynchro(myTab, myField)
        ' progettitermine and ProgettiTermineHq are both keyed on IdAutoNumber. progettitermine
        ' later indexes ID and IdProgettoPrincipale, and ProgettiTermineHq indexes only
        ' IdProgetto.
        myTab = "progettitermine" : myField = "IdAutoNumber" : AddKeySynchro(myTab, myField)
        myTab = "ProgettiTermineHq" : myField = "IdAutoNumber" : AddKeySynchro(myTab, myField)
        myTab = "ProgettiTitoli" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "ProgettiTransfers" : myField = "IDAutonumber" : AddKeySynchro(myTab, myField)
        ' ProjectFlussi and ProjectManagement are keyed on ID, but only ProjectFlussi has an index
        ' block.
        myTab = "ProjectFlussi" : myField = "ID" : AddKeySynchro(myTab, myField)
        myTab = "ProjectManagement" : myField = "ID" : AddKeySynchro(myTab, myField)
        ' The three Proventi tables share IdAutonumber keys, and all three index IdProgetto,
        ' idData and IdConto below. ProventiPartners and ProventiRicavi add further columns.
        myTab = "ProventiForfait" : myField = "IdAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "ProventiPartners" : myField = "IdAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "ProventiRicavi" : myField = "IdAutonumber" : AddKeySynchro(myTab, myField)
        ' RibaDistinte and RibaInsolute are keyed on IdAutonumber and IDautonumber and have no
        ' index calls.
        myTab = "RibaDistinte" : myField = "IdAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "RibaInsolute" : myField = "IDautonumber" : AddKeySynchro(myTab, myField)
        ' risorse is keyed on IDFornitore. ClientiCrediti, FornitoriAcquisti and FornitoriDebiti
        ' index a column of that exact name as an ordinary column.
        myTab = "risorse" : myField = "IDFornitore" : AddKeySynchro(myTab, myField)
        ' ruoloong gets only its key, on IdRuolo.
        myTab = "ruoloong" : myField = "IdRuolo" : AddKeySynchro(myTab, myField)
        ' Scadenze and ScadenziarioChiuso are keyed and not indexed. The IdScadenziario column
        ' indexed on ClientiRiba and FornitoriEmettiPagamenti has a different name from either
        ' key.
        myTab = "Scadenze" : myField = "ID" : AddKeySynchro(myTab, myField)
        myTab = "ScadenziarioChiuso" : myField = "IDAutonumber" : AddKeySynchro(myTab, myField)
        ' settore, keyed on idAutoNumber, and settori, keyed on idSettore, are two separate names,
        ' and neither is indexed.
        myTab = "settore" : myField = "idAutoNumber" : AddKeySynchro(myTab, myField)
        myTab = "settori" : myField = "idSettore" : AddKeySynchro(myTab, myField)
        ' sottosettori is keyed on IdSottoTipo. DonatoriaAreeTipi and DonazioniAreeTipi use the
        ' same column name as their key, written idSottoTipo.
        myTab = "sottosettori" : myField = "IdSottoTipo" : AddKeySynchro(myTab, myField)
        myTab = "StagionalitàMesi" : myField = "ID" : AddKeySynchro(myTab, myField)
        ' StampaIva and StampaLgg get ID keys only.
        myTab = "StampaIva" : myField = "ID" : AddKeySynchro(myTab, myField)
        myTab = "StampaLgg" : myField = "ID" : AddKeySynchro(myTab, myField)
        ' stati is keyed on IdStato. Many tables below index a column of that name as an ordinary
        ' column, among them AreeStati, comuni, contatti and elencosedi.
        myTab = "stati" : myField = "IdStato" : AddKeySynchro(myTab, myField)
        ' StoriaMailing and StoriaSynchro are keyed and have no index block.
        myTab = "StoriaMailing" : myField = "IdAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "StoriaSynchro" : myField = "ID" : AddKeySynchro(myTab, myField)
        ' SubItemUn, UnMastro, UnSettore and UnSubItem are all keyed on idAutonumber and have no
        ' indexes. SubItemUn and UnSubItem are two different names.
        myTab = "SubItemUn" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "TabellaContiUtiliFlag" : myField = "Id" : AddKeySynchro(myTab, myField)
        ' TabellaMae and TabellaUn use an all-lower-case idautonumber key. Their index blocks
        ' below match, except that TabellaUn adds idValuta.
        myTab = "TabellaMae" : myField = "idautonumber" : AddKeySynchro(myTab, myField)
        myTab = "TabellaUn" : myField = "idautonumber" : AddKeySynchro(myTab, myField)

        ' tabellecontatori is keyed on Id and not indexed.
        myTab = "tabellecontatori" : myField = "Id" : AddKeySynchro(myTab, myField)
        ' teamprogetti is keyed on IdTeam and has no index block.
        myTab = "teamprogetti" : myField = "IdTeam" : AddKeySynchro(myTab, myField)
        myTab = "tipi_di_conto" : myField = "idautonumber" : AddKeySynchro(myTab, myField)
        ' tipilistino gets only its key. BolleIntestazione later indexes a column named Idlistino.
        myTab = "tipilistino" : myField = "idautonumber" : AddKeySynchro(myTab, myField)
        ' tipo_infoamministrative is keyed on IdTipoInfoAmm and not indexed.
        myTab = "tipo_infoamministrative" : myField = "IdTipoInfoAmm" : AddKeySynchro(myTab, myField)
        myTab = "Transfershq" : myField = "IdAutoNumber" : AddKeySynchro(myTab, myField)
        myTab = "UnMastro" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "UnSettore" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "UnSubItem" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        myTab = "Utile" : myField = "idautonumber" : AddKeySynchro(myTab, myField)
        myTab = "valute" : myField = "IdAutoNumber" : AddKeySynchro(myTab, myField)
        myTab = "valuteLoco" : myField = "IdAutoNumber" : AddKeySynchro(myTab, myField)
        ' ZoneGeografiche closes the key list. The Indici header follows right after it, so a key
        ' line added here still runs before the first index call.
        myTab = "ZoneGeografiche" : myField = "idAutonumber" : AddKeySynchro(myTab, myField)
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Indici
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        myTab = "Acquisti" : myField = "IdAcquisto" : Add_IndexSynchro(myTab, myField)
        ' From here on each call adds one index on one column, passing the table name first and
        ' the column second. No call names two columns, so this list builds no multi-column index.
        ' The first call for Acquisti sits just above this line, under the Indici header.
        myTab = "Acquisti" : myField = "IDContatto" : Add_IndexSynchro(myTab, myField)
        ' Acquisti has three office columns, IdSede, IdSedeLocale and IdSedeAmm, and two project
        ' columns, IdProgetto and IdProgettoAdmin. Each gets its own index.
        myTab = "Acquisti" : myField = "IDConto" : Add_IndexSynchro(myTab, myField)
        ' DataTransazione and DataReport are two separate date columns, each indexed alone.
        myTab = "Acquisti" : myField = "DataTransazione" : Add_IndexSynchro(myTab, myField)
        myTab = "Acquisti" : myField = "DataReport" : Add_IndexSynchro(myTab, myField)
        myTab = "Acquisti" : myField = "NumeroTransazione" : Add_IndexSynchro(myTab, myField)
        myTab = "Acquisti" : myField = "IdSede" : Add_IndexSynchro(myTab, myField)
        myTab = "Acquisti" : myField = "IdValuta" : Add_IndexSynchro(myTab, myField)
        myTab = "Acquisti" : myField = "IdSedeLocale" : Add_IndexSynchro(myTab, myField)
        myTab = "Acquisti" : myField = "IdProgetto" : Add_IndexSynchro(myTab, myField)
        myTab = "Acquisti" : myField = "IdSedeAmm" : Add_IndexSynchro(myTab, myField)
        myTab = "Acquisti" : myField = "IdProgettoAdmin" : Add_IndexSynchro(myTab, myField)
        ' IdContoIva is indexed apart from IDConto. Both are single-column indexes.
        myTab = "Acquisti" : myField = "IdContoIva" : Add_IndexSynchro(myTab, myField)

        ' AcquistiPagamenti uses lower-case idValuta, idsede and numerotransazione where Acquisti
        ' uses IdValuta, IdSede and NumeroTransazione. The literals are passed as written.
        myTab = "AcquistiPagamenti" : myField = "IdAcquisto" : Add_IndexSynchro(myTab, myField)
        myTab = "AcquistiPagamenti" : myField = "IDConto" : Add_IndexSynchro(myTab, myField)
        myTab = "AcquistiPagamenti" : myField = "idValuta" : Add_IndexSynchro(myTab, myField)
        myTab = "AcquistiPagamenti" : myField = "Datapagamento" : Add_IndexSynchro(myTab, myField)
        myTab = "AcquistiPagamenti" : myField = "DataReport" : Add_IndexSynchro(myTab, myField)
        myTab = "AcquistiPagamenti" : myField = "numerotransazione" : Add_IndexSynchro(myTab, myField)
        myTab = "AcquistiPagamenti" : myField = "idsede" : Add_IndexSynchro(myTab, myField)
        ' The project column indexed here is idprogettorendiconto, not IdProgetto as on Acquisti.
        myTab = "AcquistiPagamenti" : myField = "idprogettorendiconto" : Add_IndexSynchro(myTab, myField)
        myTab = "AcquistiPagamenti" : myField = "IdSedeAmm" : Add_IndexSynchro(myTab, myField)

        ' This IdConto index is the first of the two AreaBilOng indexes. IdAreaEts follows near
        ' the end.
        myTab = "AreaBilOng" : myField = "IdConto" : Add_IndexSynchro(myTab, myField)
        myTab = "AreaBilProgetti" : myField = "Idprogetto" : Add_IndexSynchro(myTab, myField)
        myTab = "AreaBilProgetti" : myField = "IdAreaBil" : Add_IndexSynchro(myTab, myField)
        ' AreeBilanci has no key call above and receives only this index. The same IdAreaBil name
        ' is indexed on AreaBilProgetti.
        myTab = "AreeBilanci" : myField = "IdAreaBil" : Add_IndexSynchro(myTab, myField)
        ' AreeGeografiche indexes IdSede and IdSedePrincipale as two separate columns.
        myTab = "AreeGeografiche" : myField = "IdAreaGeo" : Add_IndexSynchro(myTab, myField)
        myTab = "AreeGeografiche" : myField = "IdSede" : Add_IndexSynchro(myTab, myField)
        myTab = "AreeGeografiche" : myField = "IdSedePrincipale" : Add_IndexSynchro(myTab, myField)
        ' AreeGeograficheSede repeats the IdAreaGeo and IdSede indexes of AreeGeografiche and adds
        ' DataInvio.
        myTab = "AreeGeograficheSede" : myField = "IdAreaGeo" : Add_IndexSynchro(myTab, myField)
        myTab = "AreeGeograficheSede" : myField = "IdSede" : Add_IndexSynchro(myTab, myField)
        myTab = "AreeGeograficheSede" : myField = "DataInvio" : Add_IndexSynchro(myTab, myField)
        ' AreeStati indexes IdStato, the key name of stati, and Idsede, each alone.
        myTab = "AreeStati" : myField = "IdStato" : Add_IndexSynchro(myTab, myField)
        myTab = "AreeStati" : myField = "Idsede" : Add_IndexSynchro(myTab, myField)


        ' banche is keyed on idBanca, so only the project and account columns are indexed here.
        myTab = "banche" : myField = "idProgetto" : Add_IndexSynchro(myTab, myField)
        myTab = "banche" : myField = "IDConto" : Add_IndexSynchro(myTab, myField)
        ' The four BancheSedi indexes are IDConto, IDProgetto, IDSede and IDValuta, all written
        ' with an upper-case ID. banche above writes idProgetto.
        myTab = "BancheSedi" : myField = "IDConto" : Add_IndexSynchro(myTab, myField)
        myTab = "BancheSedi" : myField = "IDProgetto" : Add_IndexSynchro(myTab, myField)
        myTab = "BancheSedi" : myField = "IDSede" : Add_IndexSynchro(myTab, myField)
        myTab = "BancheSedi" : myField = "IDValuta" : Add_IndexSynchro(myTab, myField)
        ' IdMacro here matches by name the IDMacro key column of macroconticoge and
        ' OrdineBilancio.
        myTab = "bilanciomastri" : myField = "IdMacro" : Add_IndexSynchro(myTab, myField)
        ' The four BilancioRiassunto tables get near-identical index sets. The two Dettagliato
        ' tables index IdConto where the others index IDTipoConto. Only
        ' BilancioRiassuntoDettagliato adds idareabil, and BilancioRiassunto is the only one
        ' without an IdValuta index. Compare all four when changing one.
        myTab = "BilancioRiassunto" : myField = "IDTipoConto" : Add_IndexSynchro(myTab, myField)
        ' IDContatto is indexed on all four BilancioRiassunto tables.
        myTab = "BilancioRiassunto" : myField = "IDContatto" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioRiassunto" : myField = "idprogettoRendiconto" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioRiassunto" : myField = "IdGruppoCoge" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioRiassunto" : myField = "idSedeCompetenza" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioRiassunto" : myField = "IdSedeAmm" : Add_IndexSynchro(myTab, myField)

        myTab = "BilancioRiassuntoDettagliato" : myField = "IdConto" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioRiassuntoDettagliato" : myField = "IDContatto" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioRiassuntoDettagliato" : myField = "IdValuta" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioRiassuntoDettagliato" : myField = "idprogettoRendiconto" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioRiassuntoDettagliato" : myField = "IdGruppoCoge" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioRiassuntoDettagliato" : myField = "idSedeCompetenza" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioRiassuntoDettagliato" : myField = "IdSedeAmm" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioRiassuntoDettagliato" : myField = "idareabil" : Add_IndexSynchro(myTab, myField)

        ' Column for column, BilancioRiassuntoMcs repeats BilancioRiassunto and adds an IdValuta
        ' index.
        myTab = "BilancioRiassuntoMcs" : myField = "IDTipoConto" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioRiassuntoMcs" : myField = "IDContatto" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioRiassuntoMcs" : myField = "IdValuta" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioRiassuntoMcs" : myField = "idprogettoRendiconto" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioRiassuntoMcs" : myField = "IdGruppoCoge" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioRiassuntoMcs" : myField = "idSedeCompetenza" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioRiassuntoMcs" : myField = "IdSedeAmm" : Add_IndexSynchro(myTab, myField)

        myTab = "BilancioRiassuntoMcsDettagliato" : myField = "IdConto" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioRiassuntoMcsDettagliato" : myField = "IDContatto" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioRiassuntoMcsDettagliato" : myField = "IdValuta" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioRiassuntoMcsDettagliato" : myField = "idprogettoRendiconto" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioRiassuntoMcsDettagliato" : myField = "IdGruppoCoge" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioRiassuntoMcsDettagliato" : myField = "idSedeCompetenza" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioRiassuntoMcsDettagliato" : myField = "IdSedeAmm" : Add_IndexSynchro(myTab, myField)

        ' Header ids (IdOrdine, IdFattura, idBolla) and line ids (IdOrdineDettaglio,
        ' IdFatturaDettaglio, IdOrdineProgressivo) are each indexed alone. No index covers a
        ' header id together with a line id.
        myTab = "BolleDettaglio" : myField = "IdOrdineDettaglio" : Add_IndexSynchro(myTab, myField)
        myTab = "BolleDettaglio" : myField = "IdFattura" : Add_IndexSynchro(myTab, myField)
        myTab = "BolleDettaglio" : myField = "IdFatturaDettaglio" : Add_IndexSynchro(myTab, myField)
        ' idConto and idGruppo are indexed on BolleDettaglio and again on BollePiede.
        myTab = "BolleDettaglio" : myField = "idConto" : Add_IndexSynchro(myTab, myField)
        myTab = "BolleDettaglio" : myField = "idGruppo" : Add_IndexSynchro(myTab, myField)
        myTab = "BolleDettaglio" : myField = "IdOrdine" : Add_IndexSynchro(myTab, myField)
        myTab = "BolleDettaglio" : myField = "IdOrdineProgressivo" : Add_IndexSynchro(myTab, myField)
        ' In this sub, IdArticolo is indexed only on BolleDettaglio.
        myTab = "BolleDettaglio" : myField = "IdArticolo" : Add_IndexSynchro(myTab, myField)
        myTab = "BolleDettaglio" : myField = "idBolla" : Add_IndexSynchro(myTab, myField)

        ' BolleIntestazione is keyed on idAutonumber, so Idbolla needs its own index.
        ' BolleDettaglio and BollePiede index idBolla too.
        myTab = "BolleIntestazione" : myField = "IdFattura" : Add_IndexSynchro(myTab, myField)
        ' BolleIntestazione indexes IdFattura and IdOrdine, the same header ids indexed on
        ' BolleDettaglio. It also indexes IdContatto, IdTipoOrdine and Idlistino.
        myTab = "BolleIntestazione" : myField = "IdContatto" : Add_IndexSynchro(myTab, myField)
        myTab = "BolleIntestazione" : myField = "IdOrdine" : Add_IndexSynchro(myTab, myField)
        myTab = "BolleIntestazione" : myField = "IdTipoOrdine" : Add_IndexSynchro(myTab, myField)
        myTab = "BolleIntestazione" : myField = "Idlistino" : Add_IndexSynchro(myTab, myField)
        myTab = "BolleIntestazione" : myField = "Idbolla" : Add_IndexSynchro(myTab, myField)

        ' Besides IdOrder, BollePiede indexes idOrdinepiede. The two are separate columns with
        ' separate indexes.
        myTab = "BollePiede" : myField = "IdOrdine" : Add_IndexSynchro(myTab, myField)
        myTab = "BollePiede" : myField = "idConto" : Add_IndexSynchro(myTab, myField)
        myTab = "BollePiede" : myField = "idGruppo" : Add_IndexSynchro(myTab, myField)
        myTab = "BollePiede" : myField = "idOrdinepiede" : Add_IndexSynchro(myTab, myField)
        myTab = "BollePiede" : myField = "idBolla" : Add_IndexSynchro(myTab, myField)

        ' BudgetPagamenti and BudgetVenditeIncassi both index IdData and DataPagamento as two
        ' separate single-column indexes.
        myTab = "BudgetPagamenti" : myField = "IdDebito" : Add_IndexSynchro(myTab, myField)
        ' BudgetPagamenti indexes five columns in all. BudgetVenditeIncassi below has the same
        ' five plus NRrate.
        myTab = "BudgetPagamenti" : myField = "IdConto" : Add_IndexSynchro(myTab, myField)
        myTab = "BudgetPagamenti" : myField = "IdData" : Add_IndexSynchro(myTab, myField)
        myTab = "BudgetPagamenti" : myField = "DataPagamento" : Add_IndexSynchro(myTab, myField)
        myTab = "BudgetPagamenti" : myField = "IDBanca" : Add_IndexSynchro(myTab, myField)

        ' BudgetRiepilogo gets one index, on Idprogetto.
        myTab = "BudgetRiepilogo" : myField = "Idprogetto" : Add_IndexSynchro(myTab, myField)
        ' BudgetsAttività indexes Idtipo with a lower-case t, passed as written.
        myTab = "BudgetsAttività" : myField = "IdConto" : Add_IndexSynchro(myTab, myField)
        myTab = "BudgetsAttività" : myField = "IdContatto" : Add_IndexSynchro(myTab, myField)
        myTab = "BudgetsAttività" : myField = "Idtipo" : Add_IndexSynchro(myTab, myField)

        ' BudgetsCoFinanziati and BudgetsCoFinanziatori both index IdProgetto and IdContatto, and
        ' only BudgetsCoFinanziati adds IdConto.
        myTab = "BudgetsCoFinanziati" : myField = "IdProgetto" : Add_IndexSynchro(myTab, myField)
        myTab = "BudgetsCoFinanziati" : myField = "IdContatto" : Add_IndexSynchro(myTab, myField)
        myTab = "BudgetsCoFinanziati" : myField = "IdConto" : Add_IndexSynchro(myTab, myField)

        myTab = "BudgetsCoFinanziatori" : myField = "IdProgetto" : Add_IndexSynchro(myTab, myField)
        myTab = "BudgetsCoFinanziatori" : myField = "IdContatto" : Add_IndexSynchro(myTab, myField)

        ' BudgetsMae gets six single-column indexes, from IdProgetto to IdValuta. DataInizio and
        ' DataFine are two of them, as on TabellaMae and TabellaUn.
        myTab = "BudgetsMae" : myField = "IdProgetto" : Add_IndexSynchro(myTab, myField)
        myTab = "BudgetsMae" : myField = "DataInizio" : Add_IndexSynchro(myTab, myField)
        myTab = "BudgetsMae" : myField = "DataFine" : Add_IndexSynchro(myTab, myField)
        myTab = "BudgetsMae" : myField = "IdConto" : Add_IndexSynchro(myTab, myField)
        myTab = "BudgetsMae" : myField = "IdContatto" : Add_IndexSynchro(myTab, myField)
        myTab = "BudgetsMae" : myField = "IdValuta" : Add_IndexSynchro(myTab, myField)

        myTab = "BudgetVenditeIncassi" : myField = "IdDebito" : Add_IndexSynchro(myTab, myField)
        myTab = "BudgetVenditeIncassi" : myField = "IdConto" : Add_IndexSynchro(myTab, myField)
        myTab = "BudgetVenditeIncassi" : myField = "NRrate" : Add_IndexSynchro(myTab, myField)
        myTab = "BudgetVenditeIncassi" : myField = "IdData" : Add_IndexSynchro(myTab, myField)
        myTab = "BudgetVenditeIncassi" : myField = "DataPagamento" : Add_IndexSynchro(myTab, myField)
        myTab = "BudgetVenditeIncassi" : myField = "IDBanca" : Add_IndexSynchro(myTab, myField)

        ' BudgetMensili has no index block at all, while BudgetVenditeMensili gets four indexes
        ' here.
        myTab = "BudgetVenditeMensili" : myField = "IdBudget" : Add_IndexSynchro(myTab, myField)
        myTab = "BudgetVenditeMensili" : myField = "IdConto" : Add_IndexSynchro(myTab, myField)
        myTab = "BudgetVenditeMensili" : myField = "IDPagamento" : Add_IndexSynchro(myTab, myField)
        myTab = "BudgetVenditeMensili" : myField = "IDBanca" : Add_IndexSynchro(myTab, myField)

        myTab = "bustedettaglio" : myField = "idbusta" : Add_IndexSynchro(myTab, myField)
        ' The project and account columns of bustedettaglio are indexed alone, in the same pattern
        ' as PercipientiDettaglio.
        myTab = "bustedettaglio" : myField = "IdProgetto" : Add_IndexSynchro(myTab, myField)
        myTab = "bustedettaglio" : myField = "IDConto" : Add_IndexSynchro(myTab, myField)

        ' BustePagaIrpef and PercipientiIrpef both index their parent id and an idConto column.
        ' PercipientiIrpef adds NumeroTransazione and idSede.
        myTab = "BustePagaIrpef" : myField = "idbusta" : Add_IndexSynchro(myTab, myField)
        myTab = "BustePagaIrpef" : myField = "idConto" : Add_IndexSynchro(myTab, myField)

        myTab = "BustePagaLocoLocalCharges" : myField = "idConto" : Add_IndexSynchro(myTab, myField)
        myTab = "BustePagaLocoLocalCharges" : myField = "idSede" : Add_IndexSynchro(myTab, myField)
        myTab = "BustePagaLocoLocalCharges" : myField = "idStato" : Add_IndexSynchro(myTab, myField)

        ' bustetabellacontiutili has no key call above, so its ID column is only indexed, not
        ' keyed. cambistati, CespitiConservazione, CespitiProceduraAcquisti, CespitiTipoBene,
        ' DonatoriTipoAcesso, ElencoSediBilanci, ProgetiTipoSpesa, ProjectTipiFlussi and the
        ' tabellacontiutili tables follow the same pattern.
        myTab = "bustetabellacontiutili" : myField = "ID" : Add_IndexSynchro(myTab, myField)
        myTab = "bustetabellacontiutili" : myField = "IDConto" : Add_IndexSynchro(myTab, myField)
        myTab = "bustetabellacontiutili" : myField = "IdProgetto" : Add_IndexSynchro(myTab, myField)

        ' bustetesta has three office columns, IdSede, IdSedeLocale and IdSedeAmm, each indexed
        ' separately.
        myTab = "bustetesta" : myField = "IDContatto" : Add_IndexSynchro(myTab, myField)
        ' DataBusta, DataPagamento and DataReport are three date columns, each with its own index.
        myTab = "bustetesta" : myField = "DataBusta" : Add_IndexSynchro(myTab, myField)
        myTab = "bustetesta" : myField = "DataPagamento" : Add_IndexSynchro(myTab, myField)
        myTab = "bustetesta" : myField = "IdSede" : Add_IndexSynchro(myTab, myField)
        myTab = "bustetesta" : myField = "IdValuta" : Add_IndexSynchro(myTab, myField)
        myTab = "bustetesta" : myField = "NumeroTransazione" : Add_IndexSynchro(myTab, myField)
        myTab = "bustetesta" : myField = "IdSedeLocale" : Add_IndexSynchro(myTab, myField)
        ' IdBusta is indexed here because bustetesta is keyed on IdBustaPaga, a different column.
        myTab = "bustetesta" : myField = "IdBusta" : Add_IndexSynchro(myTab, myField)
        myTab = "bustetesta" : myField = "IdProgetto" : Add_IndexSynchro(myTab, myField)
        myTab = "bustetesta" : myField = "DataReport" : Add_IndexSynchro(myTab, myField)
        myTab = "bustetesta" : myField = "IdSedeAmm" : Add_IndexSynchro(myTab, myField)

        ' BusteTestaPagamento indexes IdBusta, not IdBustaPaga, which is the key of bustetesta.
        myTab = "BusteTestaPagamento" : myField = "IdBusta" : Add_IndexSynchro(myTab, myField)
        ' Apart from letter case, the remaining BusteTestaPagamento columns match those of
        ' PercipientiTestaPagamento. The exceptions are IdSedeLocale here and IDgruppo and
        ' DataReport there.
        myTab = "BusteTestaPagamento" : myField = "IDConto" : Add_IndexSynchro(myTab, myField)
        myTab = "BusteTestaPagamento" : myField = "IdSedeLocale" : Add_IndexSynchro(myTab, myField)
        myTab = "BusteTestaPagamento" : myField = "numerotransazione" : Add_IndexSynchro(myTab, myField)
        myTab = "BusteTestaPagamento" : myField = "idValuta" : Add_IndexSynchro(myTab, myField)
        myTab = "BusteTestaPagamento" : myField = "idprogettorendiconto" : Add_IndexSynchro(myTab, myField)
        myTab = "BusteTestaPagamento" : myField = "Datapagamento" : Add_IndexSynchro(myTab, myField)
        myTab = "BusteTestaPagamento" : myField = "idsede" : Add_IndexSynchro(myTab, myField)
        myTab = "BusteTestaPagamento" : myField = "IdSedeAmm" : Add_IndexSynchro(myTab, myField)

        myTab = "CalcoloForfait" : myField = "DataTransazione" : Add_IndexSynchro(myTab, myField)
        myTab = "CalcoloForfait" : myField = "idProgetto" : Add_IndexSynchro(myTab, myField)
        myTab = "CalcoloForfait" : myField = "idconto" : Add_IndexSynchro(myTab, myField)

        ' cambi, CambiDiretti, CambiFissi, cambistati, CambiUic and CambiUn share IdValuta,
        ' Inizio, Fine, IdProgetto and IdSede indexes. CambiFissi adds IdValutaReport, and
        ' CambiUic and CambiUn add IsoValuta. CambiInfoEuro indexes only IsoValuta and the two
        ' dates. Inizio and Fine are always two separate indexes.
        myTab = "cambi" : myField = "IdValuta" : Add_IndexSynchro(myTab, myField)
        myTab = "cambi" : myField = "Inizio" : Add_IndexSynchro(myTab, myField)
        myTab = "cambi" : myField = "Fine" : Add_IndexSynchro(myTab, myField)
        ' cambi indexes IdProgetto and IdSede as well as the currency and the two dates.
        myTab = "cambi" : myField = "IdProgetto" : Add_IndexSynchro(myTab, myField)
        myTab = "cambi" : myField = "IdSede" : Add_IndexSynchro(myTab, myField)

        ' The CambiDiretti block lists the same five columns as cambi, in the same order.
        myTab = "CambiDiretti" : myField = "IdValuta" : Add_IndexSynchro(myTab, myField)
        myTab = "CambiDiretti" : myField = "Inizio" : Add_IndexSynchro(myTab, myField)
        myTab = "CambiDiretti" : myField = "Fine" : Add_IndexSynchro(myTab, myField)
        myTab = "CambiDiretti" : myField = "IdProgetto" : Add_IndexSynchro(myTab, myField)
        myTab = "CambiDiretti" : myField = "IdSede" : Add_IndexSynchro(myTab, myField)

        myTab = "CambiFissi" : myField = "IdValuta" : Add_IndexSynchro(myTab, myField)
        myTab = "CambiFissi" : myField = "Inizio" : Add_IndexSynchro(myTab, myField)
        myTab = "CambiFissi" : myField = "Fine" : Add_IndexSynchro(myTab, myField)
        myTab = "CambiFissi" : myField = "IdProgetto" : Add_IndexSynchro(myTab, myField)
        myTab = "CambiFissi" : myField = "IdSede" : Add_IndexSynchro(myTab, myField)
        myTab = "CambiFissi" : myField = "IdValutaReport" : Add_IndexSynchro(myTab, myField)

        myTab = "CambiInfoEuro" : myField = "IsoValuta" : Add_IndexSynchro(myTab, myField)
        myTab = "CambiInfoEuro" : myField = "Inizio" : Add_IndexSynchro(myTab, myField)
        myTab = "CambiInfoEuro" : myField = "Fine" : Add_IndexSynchro(myTab, myField)

        ' cambistati has no key call above. ID is indexed like an ordinary column.
        myTab = "cambistati" : myField = "ID" : Add_IndexSynchro(myTab, myField)
        ' After its ID, cambistati repeats the five-column block of cambi.
        myTab = "cambistati" : myField = "IdValuta" : Add_IndexSynchro(myTab, myField)
        myTab = "cambistati" : myField = "Inizio" : Add_IndexSynchro(myTab, myField)
        myTab = "cambistati" : myField = "Fine" : Add_IndexSynchro(myTab, myField)
        myTab = "cambistati" : myField = "IdProgetto" : Add_IndexSynchro(myTab, myField)
        myTab = "cambistati" : myField = "IdSede" : Add_IndexSynchro(myTab, myField)

        ' CambiUic lists IsoValuta first and IdValuta fourth, while CambiUn below lists IdValuta
        ' second. Within one table, the order of index calls only sets the order in which those
        ' calls run.
        myTab = "CambiUic" : myField = "IsoValuta" : Add_IndexSynchro(myTab, myField)
        myTab = "CambiUic" : myField = "Inizio" : Add_IndexSynchro(myTab, myField)
        myTab = "CambiUic" : myField = "Fine" : Add_IndexSynchro(myTab, myField)
        myTab = "CambiUic" : myField = "IdValuta" : Add_IndexSynchro(myTab, myField)
        myTab = "CambiUic" : myField = "IdProgetto" : Add_IndexSynchro(myTab, myField)
        myTab = "CambiUic" : myField = "IdSede" : Add_IndexSynchro(myTab, myField)

        myTab = "CambiUn" : myField = "IsoValuta" : Add_IndexSynchro(myTab, myField)
        myTab = "CambiUn" : myField = "IdValuta" : Add_IndexSynchro(myTab, myField)
        myTab = "CambiUn" : myField = "Inizio" : Add_IndexSynchro(myTab, myField)
        myTab = "CambiUn" : myField = "Fine" : Add_IndexSynchro(myTab, myField)
        myTab = "CambiUn" : myField = "IdProgetto" : Add_IndexSynchro(myTab, myField)
        myTab = "CambiUn" : myField = "IdSede" : Add_IndexSynchro(myTab, myField)

        ' Cespiti is keyed on IDAutonumber, so IdCespite gets its own index here.
        ' CespitiAmmortamenti, CespitiGareOfferte and CespitiOfferte index IdCespite as well.
        myTab = "Cespiti" : myField = "IdCespite" : Add_IndexSynchro(myTab, myField)
        ' This NumeroTransazione index on Cespiti has a matching one on CespitiAmmortamenti below.
        myTab = "Cespiti" : myField = "NumeroTransazione" : Add_IndexSynchro(myTab, myField)
        myTab = "Cespiti" : myField = "IdSede" : Add_IndexSynchro(myTab, myField)
        myTab = "Cespiti" : myField = "IdOrigine" : Add_IndexSynchro(myTab, myField)
        ' Cespiti indexes IdSede and IdSedeCompetenza separately, and indexes IdOrigine and
        ' IdField as ordinary columns.
        myTab = "Cespiti" : myField = "IdField" : Add_IndexSynchro(myTab, myField)
        myTab = "Cespiti" : myField = "DataAcquisto" : Add_IndexSynchro(myTab, myField)
        myTab = "Cespiti" : myField = "IdProgetto" : Add_IndexSynchro(myTab, myField)
        myTab = "Cespiti" : myField = "IDConto" : Add_IndexSynchro(myTab, myField)
        myTab = "Cespiti" : myField = "IDContatto" : Add_IndexSynchro(myTab, myField)
        myTab = "Cespiti" : myField = "IdSedeCompetenza" : Add_IndexSynchro(myTab, myField)

        ' Four of the five CespitiAmmortamenti indexes are columns also indexed on Cespiti. The
        ' fifth is DataTransazione.
        myTab = "CespitiAmmortamenti" : myField = "IdCespite" : Add_IndexSynchro(myTab, myField)
        myTab = "CespitiAmmortamenti" : myField = "NumeroTransazione" : Add_IndexSynchro(myTab, myField)
        myTab = "CespitiAmmortamenti" : myField = "IdSede" : Add_IndexSynchro(myTab, myField)
        myTab = "CespitiAmmortamenti" : myField = "IdProgetto" : Add_IndexSynchro(myTab, myField)
        myTab = "CespitiAmmortamenti" : myField = "DataTransazione" : Add_IndexSynchro(myTab, myField)

        ' CespitiConservazione has no key call above.
        myTab = "CespitiConservazione" : myField = "ID" : Add_IndexSynchro(myTab, myField)

        ' CespitiGareOfferte and CespitiOfferte both index IdCespite, IdTipoOfferta and IdValuta.
        myTab = "CespitiGareOfferte" : myField = "IdCespite" : Add_IndexSynchro(myTab, myField)
        myTab = "CespitiGareOfferte" : myField = "IdTipoOfferta" : Add_IndexSynchro(myTab, myField)
        myTab = "CespitiGareOfferte" : myField = "DataAvvio" : Add_IndexSynchro(myTab, myField)
        ' Chiusa and Importo are indexed like the id columns, each on its own.
        myTab = "CespitiGareOfferte" : myField = "Chiusa" : Add_IndexSynchro(myTab, myField)
        myTab = "CespitiGareOfferte" : myField = "DataFine" : Add_IndexSynchro(myTab, myField)
        myTab = "CespitiGareOfferte" : myField = "IdValuta" : Add_IndexSynchro(myTab, myField)
        myTab = "CespitiGareOfferte" : myField = "Importo" : Add_IndexSynchro(myTab, myField)

        myTab = "CespitiOfferte" : myField = "IdCespite" : Add_IndexSynchro(myTab, myField)
        myTab = "CespitiOfferte" : myField = "IdTipoOfferta" : Add_IndexSynchro(myTab, myField)
        myTab = "CespitiOfferte" : myField = "IDContatto" : Add_IndexSynchro(myTab, myField)
        myTab = "CespitiOfferte" : myField = "DataOfferta" : Add_IndexSynchro(myTab, myField)
        myTab = "CespitiOfferte" : myField = "DataApprovazione" : Add_IndexSynchro(myTab, myField)
        myTab = "CespitiOfferte" : myField = "IdValuta" : Add_IndexSynchro(myTab, myField)

        ' Neither CespitiProceduraAcquisti nor CespitiTipoBene has a key call above.
        myTab = "CespitiProceduraAcquisti" : myField = "ID" : Add_IndexSynchro(myTab, myField)
        myTab = "CespitiTipoBene" : myField = "ID" : Add_IndexSynchro(myTab, myField)


        ' ClientiCrediti is keyed on IdDebito. ClientiIncassi and ClientiRateIncassi index a
        ' column of that name below.
        myTab = "ClientiCrediti" : myField = "IDFornitore" : Add_IndexSynchro(myTab, myField)
        ' ClientiCrediti indexes DataEmissione and DataRegistrazione as two separate dates.
        myTab = "ClientiCrediti" : myField = "DataEmissione" : Add_IndexSynchro(myTab, myField)
        myTab = "ClientiCrediti" : myField = "IdPagamento" : Add_IndexSynchro(myTab, myField)
        myTab = "ClientiCrediti" : myField = "IDBanca" : Add_IndexSynchro(myTab, myField)
        ' The idTransazione index on ClientiCrediti has counterparts on ClientiIncassi,
        ' ClientiRateIncassi and FornitoriEmettiPagamenti.
        myTab = "ClientiCrediti" : myField = "idProgettoRendiconto" : Add_IndexSynchro(myTab, myField)
        myTab = "ClientiCrediti" : myField = "idTransazione" : Add_IndexSynchro(myTab, myField)
        myTab = "ClientiCrediti" : myField = "idsede" : Add_IndexSynchro(myTab, myField)
        myTab = "ClientiCrediti" : myField = "DataRegistrazione" : Add_IndexSynchro(myTab, myField)


        ' ClientiFattureAnticipate indexes NumeroDistinta and dataDistinta separately, so no index
        ' covers both.
        myTab = "ClientiFattureAnticipate" : myField = "NumeroDistinta" : Add_IndexSynchro(myTab, myField)
        myTab = "ClientiFattureAnticipate" : myField = "dataDistinta" : Add_IndexSynchro(myTab, myField)
        myTab = "ClientiFattureAnticipate" : myField = "IdFornitore" : Add_IndexSynchro(myTab, myField)

        ' ClientiImpegniContatore has a single index, on Anno.
        myTab = "ClientiImpegniContatore" : myField = "Anno" : Add_IndexSynchro(myTab, myField)

        ' Unlike FornitoriImpegniProgetti further down, ClientiImpegniProgetti gets no IDImpegno
        ' index.
        myTab = "ClientiImpegniProgetti" : myField = "IDConto" : Add_IndexSynchro(myTab, myField)
        myTab = "ClientiImpegniProgetti" : myField = "IDAttivita" : Add_IndexSynchro(myTab, myField)
        myTab = "ClientiImpegniProgetti" : myField = "IDGeoProvenienza" : Add_IndexSynchro(myTab, myField)
        myTab = "ClientiImpegniProgetti" : myField = "IdTraIva" : Add_IndexSynchro(myTab, myField)
        myTab = "ClientiImpegniProgetti" : myField = "DataScadenza" : Add_IndexSynchro(myTab, myField)
        myTab = "ClientiImpegniProgetti" : myField = "Numerotransazione" : Add_IndexSynchro(myTab, myField)
        myTab = "ClientiImpegniProgetti" : myField = "IDSede" : Add_IndexSynchro(myTab, myField)

        ' ClientiImpegniProgettiTesta indexes IDContatto plus three more columns.
        ' FornitoriImpegniProgettiTesta indexes only IDContatto and IDImpegno.
        myTab = "ClientiImpegniProgettiTesta" : myField = "IDContatto" : Add_IndexSynchro(myTab, myField)
        myTab = "ClientiImpegniProgettiTesta" : myField = "IdTraIva" : Add_IndexSynchro(myTab, myField)
        myTab = "ClientiImpegniProgettiTesta" : myField = "IdPagamento" : Add_IndexSynchro(myTab, myField)
        myTab = "ClientiImpegniProgettiTesta" : myField = "DataContratto" : Add_IndexSynchro(myTab, myField)


        ' ClientiImpegniSpesi indexes IDTransazione, as FornitoriImpegniSpesi does, plus five
        ' further columns ending with IdValuta.
        myTab = "ClientiImpegniSpesi" : myField = "IDTransazione" : Add_IndexSynchro(myTab, myField)
        myTab = "ClientiImpegniSpesi" : myField = "DataAcquisto" : Add_IndexSynchro(myTab, myField)
        myTab = "ClientiImpegniSpesi" : myField = "IDAttivita" : Add_IndexSynchro(myTab, myField)
        myTab = "ClientiImpegniSpesi" : myField = "IDGeoProvenienza" : Add_IndexSynchro(myTab, myField)
        myTab = "ClientiImpegniSpesi" : myField = "IDConto" : Add_IndexSynchro(myTab, myField)
        myTab = "ClientiImpegniSpesi" : myField = "IdValuta" : Add_IndexSynchro(myTab, myField)


        ' ClientiIncassi gets ten indexes, the most of any Clienti table in this sub.
        myTab = "ClientiIncassi" : myField = "IdDebito" : Add_IndexSynchro(myTab, myField)
        myTab = "ClientiIncassi" : myField = "IdFornitore" : Add_IndexSynchro(myTab, myField)
        ' IdData, DataPagamento and DataPagato are three different date columns, each indexed on
        ' its own.
        myTab = "ClientiIncassi" : myField = "IdData" : Add_IndexSynchro(myTab, myField)
        myTab = "ClientiIncassi" : myField = "DataPagamento" : Add_IndexSynchro(myTab, myField)
        myTab = "ClientiIncassi" : myField = "IDPagamento" : Add_IndexSynchro(myTab, myField)
        myTab = "ClientiIncassi" : myField = "IDBanca" : Add_IndexSynchro(myTab, myField)
        myTab = "ClientiIncassi" : myField = "DataPagato" : Add_IndexSynchro(myTab, myField)
        myTab = "ClientiIncassi" : myField = "idprogettoRendiconto" : Add_IndexSynchro(myTab, myField)
        myTab = "ClientiIncassi" : myField = "idTransazione" : Add_IndexSynchro(myTab, myField)
        myTab = "ClientiIncassi" : myField = "idsede" : Add_IndexSynchro(myTab, myField)

        ' ClientiRateIncassi indexes IdRata and IdDebito separately, so no index covers the pair.
        myTab = "ClientiRateIncassi" : myField = "IdRata" : Add_IndexSynchro(myTab, myField)
        myTab = "ClientiRateIncassi" : myField = "IdDebito" : Add_IndexSynchro(myTab, myField)
        myTab = "ClientiRateIncassi" : myField = "IdTransazione" : Add_IndexSynchro(myTab, myField)
        myTab = "ClientiRateIncassi" : myField = "IdFornitore" : Add_IndexSynchro(myTab, myField)
        myTab = "ClientiRateIncassi" : myField = "DataPagato" : Add_IndexSynchro(myTab, myField)
        myTab = "ClientiRateIncassi" : myField = "IDBanca" : Add_IndexSynchro(myTab, myField)

        ' ClientiRiba indexes IdScadenziario and IdFornitore.
        myTab = "ClientiRiba" : myField = "IdScadenziario" : Add_IndexSynchro(myTab, myField)
        myTab = "ClientiRiba" : myField = "IdFornitore" : Add_IndexSynchro(myTab, myField)

        myTab = "ClientiRibaEmesse" : myField = "IdRiba" : Add_IndexSynchro(myTab, myField)
        myTab = "ClientiRibaEmesse" : myField = "IdContatto" : Add_IndexSynchro(myTab, myField)

        myTab = "comuni" : myField = "IdStato" : Add_IndexSynchro(myTab, myField)

        myTab = "CondizioniPagamento" : myField = "IdTipoRimessa" : Add_IndexSynchro(myTab, myField)

        ' The key list names this table Contatti, a spelling that differs only in letter case. It
        ' is keyed on IdAutoNumber, so IdContatto is indexed separately here.
        myTab = "contatti" : myField = "IdContatto" : Add_IndexSynchro(myTab, myField)
        ' contatti indexes IdStato, IdTipoAnagrafica and IdSede. IdTipoAnagrafica is also indexed
        ' on tipoanagrafica near the end.
        myTab = "contatti" : myField = "IdStato" : Add_IndexSynchro(myTab, myField)
        myTab = "contatti" : myField = "IdTipoAnagrafica" : Add_IndexSynchro(myTab, myField)
        myTab = "contatti" : myField = "IdSede" : Add_IndexSynchro(myTab, myField)


        myTab = "contattidaelenco" : myField = "IDContatto" : Add_IndexSynchro(myTab, myField)

        myTab = "ContattiSedi" : myField = "idContatto" : Add_IndexSynchro(myTab, myField)
        myTab = "ContattiSedi" : myField = "idSede" : Add_IndexSynchro(myTab, myField)

        ' IdConto is not the key of conti. IdAutoNumber is, so IdConto needs this index. More
        ' conti indexes appear near the end under the spelling CONTI.
        myTab = "conti" : myField = "IdConto" : Add_IndexSynchro(myTab, myField)
        ' This block gives conti nine indexes, from IdConto to idgruppi. The CONTI block at the
        ' end adds four more.
        myTab = "conti" : myField = "IDTipoConto" : Add_IndexSynchro(myTab, myField)
        myTab = "conti" : myField = "IDTitolo" : Add_IndexSynchro(myTab, myField)
        myTab = "conti" : myField = "ContoReport" : Add_IndexSynchro(myTab, myField)
        myTab = "conti" : myField = "IdProgetto" : Add_IndexSynchro(myTab, myField)
        myTab = "conti" : myField = "IdGruppoCoge" : Add_IndexSynchro(myTab, myField)
        myTab = "conti" : myField = "IdSede" : Add_IndexSynchro(myTab, myField)
        myTab = "conti" : myField = "IdMastro" : Add_IndexSynchro(myTab, myField)
        myTab = "conti" : myField = "idgruppi" : Add_IndexSynchro(myTab, myField)

        ' ContiTitoli is indexed on idTitolo and idProgetto. conti above indexes IDTitolo.
        myTab = "ContiTitoli" : myField = "idTitolo" : Add_IndexSynchro(myTab, myField)
        myTab = "ContiTitoli" : myField = "idProgetto" : Add_IndexSynchro(myTab, myField)

        myTab = "ContiBadge" : myField = "idConto" : Add_IndexSynchro(myTab, myField)

        ' ContiDipendenze indexes IDDipendenza. ElencoSediDipendenze indexes IdDipendenza and
        ' Elencocoordinamenti indexes idDipendenza, names that differ only in letter case.
        myTab = "ContiDipendenze" : myField = "IdConto" : Add_IndexSynchro(myTab, myField)
        myTab = "ContiDipendenze" : myField = "IDSede" : Add_IndexSynchro(myTab, myField)
        myTab = "ContiDipendenze" : myField = "IDDipendenza" : Add_IndexSynchro(myTab, myField)


        myTab = "ContiForfait" : myField = "IDconto" : Add_IndexSynchro(myTab, myField)

        myTab = "ContiIrap" : myField = "idGruppo" : Add_IndexSynchro(myTab, myField)

        myTab = "ContiOneriStruttura" : myField = "IdGruppo" : Add_IndexSynchro(myTab, myField)


        ' contributi is keyed on idContributo, so its ID column is indexed like any other column.
        myTab = "contributi" : myField = "ID" : Add_IndexSynchro(myTab, myField)
        ' IdTipoContributo is indexed here and also on Personale, ProventiPartners, ProventiRicavi
        ' and tipocontributo.
        myTab = "contributi" : myField = "IdTipoContributo" : Add_IndexSynchro(myTab, myField)

        myTab = "ControlloProceduraAcquisti" : myField = "DutyDate" : Add_IndexSynchro(myTab, myField)
        myTab = "ControlloProceduraAcquisti" : myField = "IdSede" : Add_IndexSynchro(myTab, myField)
        myTab = "ControlloProceduraAcquisti" : myField = "IdConto" : Add_IndexSynchro(myTab, myField)
        myTab = "ControlloProceduraAcquisti" : myField = "IdFornitore" : Add_IndexSynchro(myTab, myField)
        myTab = "ControlloProceduraAcquisti" : myField = "IdProcedura" : Add_IndexSynchro(myTab, myField)
        myTab = "ControlloProceduraAcquisti" : myField = "IdValuta" : Add_IndexSynchro(myTab, myField)

        ' datereport is keyed on IdAutoNumber. ID and IdData are each indexed on their own.
        myTab = "datereport" : myField = "ID" : Add_IndexSynchro(myTab, myField)
        myTab = "datereport" : myField = "IdData" : Add_IndexSynchro(myTab, myField)

        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        'Donatori
        '''''''''''''''''''''''''''''''''''''''''''''''''''''''

        myTab = "DonatoreCategoria" : myField = "idDonatore" : Add_IndexSynchro(myTab, myField)
        ' With the idDonatore index just above, DonatoreCategoria gets one index for each of its
        ' two id columns. None covers both.
        myTab = "DonatoreCategoria" : myField = "idCategoria" : Add_IndexSynchro(myTab, myField)

        ' Donatori is keyed on idAutonumber, so idContatto is indexed separately.
        myTab = "Donatori" : myField = "idContatto" : Add_IndexSynchro(myTab, myField)
        ' The DataInizio index on Donatori is repeated on Donazioni, DonazioniAperte and
        ' DonazioniIncassi.
        myTab = "Donatori" : myField = "DataInizio" : Add_IndexSynchro(myTab, myField)
        ' idSottotipo, idorigine, idsettore and idcampagna match the key names of the Donatori
        ' lookup tables in everything but letter case.
        myTab = "Donatori" : myField = "idSottotipo" : Add_IndexSynchro(myTab, myField)
        myTab = "Donatori" : myField = "idorigine" : Add_IndexSynchro(myTab, myField)
        myTab = "Donatori" : myField = "idsettore" : Add_IndexSynchro(myTab, myField)
        myTab = "Donatori" : myField = "idcampagna" : Add_IndexSynchro(myTab, myField)
        myTab = "Donatori" : myField = "idArea" : Add_IndexSynchro(myTab, myField)
        myTab = "Donatori" : myField = "idStato" : Add_IndexSynchro(myTab, myField)


        myTab = "DonatoriaAreeTipi" : myField = "idTipo" : Add_IndexSynchro(myTab, myField)

        ' donatoriClassificazioneInteressi indexes IdContatto, IdTipoInteresse and IdAreaInteresse
        ' separately.
        myTab = "donatoriClassificazioneInteressi" : myField = "IdContatto" : Add_IndexSynchro(myTab, myField)
        myTab = "donatoriClassificazioneInteressi" : myField = "IdTipoInteresse" : Add_IndexSynchro(myTab, myField)
        myTab = "donatoriClassificazioneInteressi" : myField = "IdAreaInteresse" : Add_IndexSynchro(myTab, myField)


        ' DonatoriDettagliInteresse and DonatoriFlags each index a donor column, idDonatore or
        ' IdDonatore, plus one other column.
        myTab = "DonatoriDettagliInteresse" : myField = "idDonatore" : Add_IndexSynchro(myTab, myField)
        myTab = "DonatoriDettagliInteresse" : myField = "idTipo" : Add_IndexSynchro(myTab, myField)

        myTab = "DonatoriFlags" : myField = "IdDonatore" : Add_IndexSynchro(myTab, myField)
        myTab = "DonatoriFlags" : myField = "IdFlag" : Add_IndexSynchro(myTab, myField)

        ' DonatoriMailing has one index, on idContatto.
        myTab = "DonatoriMailing" : myField = "idContatto" : Add_IndexSynchro(myTab, myField)

        ' DonatoriTipoAcesso has no key call above.
        myTab = "DonatoriTipoAcesso" : myField = "Id" : Add_IndexSynchro(myTab, myField)

        ' All four Donazioni indexes are columns also indexed on Donatori.
        myTab = "Donazioni" : myField = "idContatto" : Add_IndexSynchro(myTab, myField)
        myTab = "Donazioni" : myField = "DataInizio" : Add_IndexSynchro(myTab, myField)
        myTab = "Donazioni" : myField = "idArea" : Add_IndexSynchro(myTab, myField)
        myTab = "Donazioni" : myField = "idStato" : Add_IndexSynchro(myTab, myField)

        ' DonazioniAperte and DonazioniIncassi carry the longest index lists in this section, 16
        ' and 17 columns. Each index is one more structure the database updates whenever a row of
        ' the table is written.
        myTab = "DonazioniAperte" : myField = "idBeneficiario" : Add_IndexSynchro(myTab, myField)
        myTab = "DonazioniAperte" : myField = "DataInizio" : Add_IndexSynchro(myTab, myField)
        myTab = "DonazioniAperte" : myField = "idArea" : Add_IndexSynchro(myTab, myField)
        myTab = "DonazioniAperte" : myField = "idStato" : Add_IndexSynchro(myTab, myField)
        ' DonazioniAperte indexes two more account columns, idContoSad and idContoPartner, besides
        ' idConto.
        myTab = "DonazioniAperte" : myField = "idConto" : Add_IndexSynchro(myTab, myField)
        myTab = "DonazioniAperte" : myField = "idPeriodo" : Add_IndexSynchro(myTab, myField)
        myTab = "DonazioniAperte" : myField = "idSottotipo" : Add_IndexSynchro(myTab, myField)
        myTab = "DonazioniAperte" : myField = "idSettore" : Add_IndexSynchro(myTab, myField)
        myTab = "DonazioniAperte" : myField = "DataSospensione" : Add_IndexSynchro(myTab, myField)
        myTab = "DonazioniAperte" : myField = "idprogetto" : Add_IndexSynchro(myTab, myField)
        ' idCorrispondente is also indexed on DonazioniInviate, and idSponsor on
        ' DonazioniSponsorizzazioni.
        myTab = "DonazioniAperte" : myField = "idCorrispondente" : Add_IndexSynchro(myTab, myField)
        myTab = "DonazioniAperte" : myField = "idSponsor" : Add_IndexSynchro(myTab, myField)
        myTab = "DonazioniAperte" : myField = "idContoSad" : Add_IndexSynchro(myTab, myField)
        myTab = "DonazioniAperte" : myField = "idContoPartner" : Add_IndexSynchro(myTab, myField)
        myTab = "DonazioniAperte" : myField = "idDestinatario" : Add_IndexSynchro(myTab, myField)
        myTab = "DonazioniAperte" : myField = "idReferente" : Add_IndexSynchro(myTab, myField)

        ' Same layout as DonatoriaAreeTipi: the table is keyed on idSottoTipo and idTipo is
        ' indexed.
        myTab = "DonazioniAreeTipi" : myField = "idTipo" : Add_IndexSynchro(myTab, myField)

        myTab = "DonazioniBeneficiari" : myField = "IdContatto" : Add_IndexSynchro(myTab, myField)

        ' DonazioniDettagli, DonazioniIncassi, DonazioniInviate, DonazioniRicevute,
        ' DonazioniRicevuteBenefattori and DonazioniSponsorizzazioni all index idDonazione.
        myTab = "DonazioniDettagli" : myField = "idDonazione" : Add_IndexSynchro(myTab, myField)
        myTab = "DonazioniDettagli" : myField = "idorigine" : Add_IndexSynchro(myTab, myField)
        myTab = "DonazioniDettagli" : myField = "idSettore" : Add_IndexSynchro(myTab, myField)
        myTab = "DonazioniDettagli" : myField = "idcampagna" : Add_IndexSynchro(myTab, myField)
        myTab = "DonazioniDettagli" : myField = "idSottotipo" : Add_IndexSynchro(myTab, myField)
        myTab = "DonazioniDettagli" : myField = "DataCampagna" : Add_IndexSynchro(myTab, myField)
        ' idControparte is indexed here and on DonazioniRicevute.
        myTab = "DonazioniDettagli" : myField = "idControparte" : Add_IndexSynchro(myTab, myField)

        myTab = "DonazioniIncassi" : myField = "idDonazione" : Add_IndexSynchro(myTab, myField)
        ' DonazioniIncassi indexes both idContatto and iddonatore. They are separate columns with
        ' separate indexes.
        myTab = "DonazioniIncassi" : myField = "idContatto" : Add_IndexSynchro(myTab, myField)
        myTab = "DonazioniIncassi" : myField = "iddonatore" : Add_IndexSynchro(myTab, myField)
        myTab = "DonazioniIncassi" : myField = "idConto" : Add_IndexSynchro(myTab, myField)
        ' Four account columns, idConto, idContoCp, idContoOng and idContoPartner, each get their
        ' own index.
        myTab = "DonazioniIncassi" : myField = "idContoCp" : Add_IndexSynchro(myTab, myField)
        myTab = "DonazioniIncassi" : myField = "idProgetto" : Add_IndexSynchro(myTab, myField)
        myTab = "DonazioniIncassi" : myField = "idsedecompetenza" : Add_IndexSynchro(myTab, myField)
        myTab = "DonazioniIncassi" : myField = "idsedeAmm" : Add_IndexSynchro(myTab, myField)
        myTab = "DonazioniIncassi" : myField = "idValuta" : Add_IndexSynchro(myTab, myField)
        myTab = "DonazioniIncassi" : myField = "IdBeneficiario" : Add_IndexSynchro(myTab, myField)
        myTab = "DonazioniIncassi" : myField = "DataInizio" : Add_IndexSynchro(myTab, myField)
        myTab = "DonazioniIncassi" : myField = "idDonazioneRicevuta" : Add_IndexSynchro(myTab, myField)
        myTab = "DonazioniIncassi" : myField = "idperiodo" : Add_IndexSynchro(myTab, myField)
        myTab = "DonazioniIncassi" : myField = "idContoOng" : Add_IndexSynchro(myTab, myField)
        myTab = "DonazioniIncassi" : myField = "idContoPartner" : Add_IndexSynchro(myTab, myField)
        myTab = "DonazioniIncassi" : myField = "idOrigeCompensazione" : Add_IndexSynchro(myTab, myField)
        myTab = "DonazioniIncassi" : myField = "DataReport" : Add_IndexSynchro(myTab, myField)


        myTab = "DonazioniInviate" : myField = "idDonazione" : Add_IndexSynchro(myTab, myField)
        myTab = "DonazioniInviate" : myField = "idContatto" : Add_IndexSynchro(myTab, myField)
        myTab = "DonazioniInviate" : myField = "idBanca" : Add_IndexSynchro(myTab, myField)
        myTab = "DonazioniInviate" : myField = "idCorrispondente" : Add_IndexSynchro(myTab, myField)
        ' In this sub, idDistinta and idrigaincasso are indexed only on DonazioniInviate.
        myTab = "DonazioniInviate" : myField = "idDistinta" : Add_IndexSynchro(myTab, myField)
        myTab = "DonazioniInviate" : myField = "idrigaincasso" : Add_IndexSynchro(myTab, myField)

        ' DonazioniRicevute indexes idContoInvii as well as idConto.
        myTab = "DonazioniRicevute" : myField = "idDonazione" : Add_IndexSynchro(myTab, myField)
        myTab = "DonazioniRicevute" : myField = "idContatto" : Add_IndexSynchro(myTab, myField)
        myTab = "DonazioniRicevute" : myField = "idBeneficiario" : Add_IndexSynchro(myTab, myField)
        myTab = "DonazioniRicevute" : myField = "idConto" : Add_IndexSynchro(myTab, myField)
        myTab = "DonazioniRicevute" : myField = "idControparte" : Add_IndexSynchro(myTab, myField)
        myTab = "DonazioniRicevute" : myField = "idContoInvii" : Add_IndexSynchro(myTab, myField)

        myTab = "DonazioniRicevuteBenefattori" : myField = "idDonazione" : Add_IndexSynchro(myTab, myField)
        myTab = "DonazioniRicevuteBenefattori" : myField = "idContatto" : Add_IndexSynchro(myTab, myField)
        myTab = "DonazioniRicevuteBenefattori" : myField = "DataDonazione" : Add_IndexSynchro(myTab, myField)

        myTab = "DonazioniSponsorizzazioni" : myField = "idDonazione" : Add_IndexSynchro(myTab, myField)
        myTab = "DonazioniSponsorizzazioni" : myField = "idSponsor" : Add_IndexSynchro(myTab, myField)
        myTab = "DonazioniSponsorizzazioni" : myField = "iddonatore" : Add_IndexSynchro(myTab, myField)

        ' The three state columns of Elencocoordinamenti are indexed one by one.
        myTab = "Elencocoordinamenti" : myField = "IdAreaGeo" : Add_IndexSynchro(myTab, myField)
        myTab = "Elencocoordinamenti" : myField = "IdSedePrincipale" : Add_IndexSynchro(myTab, myField)
        myTab = "Elencocoordinamenti" : myField = "idsede" : Add_IndexSynchro(myTab, myField)
        myTab = "Elencocoordinamenti" : myField = "idstatoCoordinamento" : Add_IndexSynchro(myTab, myField)
        myTab = "Elencocoordinamenti" : myField = "idstatoSede" : Add_IndexSynchro(myTab, myField)
        myTab = "Elencocoordinamenti" : myField = "idstatoDipendenza" : Add_IndexSynchro(myTab, myField)
        myTab = "Elencocoordinamenti" : myField = "idDipendenza" : Add_IndexSynchro(myTab, myField)

        ' elencosedi has one index, on IdStato.
        myTab = "elencosedi" : myField = "IdStato" : Add_IndexSynchro(myTab, myField)

        ' ElencoSediBilanci has no key call above.
        myTab = "ElencoSediBilanci" : myField = "Id" : Add_IndexSynchro(myTab, myField)

        ' ElencoSediDipendenze is keyed on idDipendenze. IdDipendenza, indexed here, is a
        ' differently spelled column.
        myTab = "ElencoSediDipendenze" : myField = "IdSede" : Add_IndexSynchro(myTab, myField)
        myTab = "ElencoSediDipendenze" : myField = "IdStato" : Add_IndexSynchro(myTab, myField)
        myTab = "ElencoSediDipendenze" : myField = "idDataInvio" : Add_IndexSynchro(myTab, myField)
        myTab = "ElencoSediDipendenze" : myField = "IdDipendenza" : Add_IndexSynchro(myTab, myField)

        ' idFinanziatore is indexed because finanziatore is keyed on IdFinanziatoreComodo.
        myTab = "finanziatore" : myField = "idFinanziatore" : Add_IndexSynchro(myTab, myField)
        ' idSottoSettore is indexed on finanziatore and on no other table.
        myTab = "finanziatore" : myField = "idSottoSettore" : Add_IndexSynchro(myTab, myField)

        ' FornitoriAcquisti is keyed on IdDebito. FornitoriAcquistiPagamenti indexes a column of
        ' that name just below.
        myTab = "FornitoriAcquisti" : myField = "IDFornitore" : Add_IndexSynchro(myTab, myField)

        myTab = "FornitoriAcquistiPagamenti" : myField = "IdDebito" : Add_IndexSynchro(myTab, myField)
        myTab = "FornitoriAcquistiPagamenti" : myField = "IdFornitore" : Add_IndexSynchro(myTab, myField)

        ' FornitoriDebiti is keyed on IdDebito. FornitoriEmettiPagamenti and FornitoriPagamenti
        ' index a column of that name.
        myTab = "FornitoriDebiti" : myField = "IDFornitore" : Add_IndexSynchro(myTab, myField)

        ' FornitoriEmettiPagamenti writes Iddebito with a lower-case d, while FornitoriPagamenti
        ' below writes IdDebito.
        myTab = "FornitoriEmettiPagamenti" : myField = "IdScadenziario" : Add_IndexSynchro(myTab, myField)
        myTab = "FornitoriEmettiPagamenti" : myField = "Iddebito" : Add_IndexSynchro(myTab, myField)
        myTab = "FornitoriEmettiPagamenti" : myField = "idTransazione" : Add_IndexSynchro(myTab, myField)
        myTab = "FornitoriEmettiPagamenti" : myField = "IdFornitore" : Add_IndexSynchro(myTab, myField)

        ' IDImpegno is indexed on FornitoriImpegniProgetti, FornitoriImpegniProgettiTesta and
        ' FornitoriImpegniSpesi, but none of them is keyed on it.
        myTab = "FornitoriImpegniProgetti" : myField = "IDImpegno" : Add_IndexSynchro(myTab, myField)
        ' FornitoriImpegniProgetti indexes IDConto, IDAttivita and IDGeoProvenienza, which are
        ' three of the seven columns indexed on ClientiImpegniProgetti.
        myTab = "FornitoriImpegniProgetti" : myField = "IDConto" : Add_IndexSynchro(myTab, myField)
        myTab = "FornitoriImpegniProgetti" : myField = "IDAttivita" : Add_IndexSynchro(myTab, myField)
        myTab = "FornitoriImpegniProgetti" : myField = "IDGeoProvenienza" : Add_IndexSynchro(myTab, myField)

        myTab = "FornitoriImpegniProgettiTesta" : myField = "IDContatto" : Add_IndexSynchro(myTab, myField)
        myTab = "FornitoriImpegniProgettiTesta" : myField = "IDImpegno" : Add_IndexSynchro(myTab, myField)

        myTab = "FornitoriImpegniSpesi" : myField = "IDImpegno" : Add_IndexSynchro(myTab, myField)
        myTab = "FornitoriImpegniSpesi" : myField = "IDTransazione" : Add_IndexSynchro(myTab, myField)

        myTab = "FornitoriPagamenti" : myField = "IdDebito" : Add_IndexSynchro(myTab, myField)
        myTab = "FornitoriPagamenti" : myField = "IdFornitore" : Add_IndexSynchro(myTab, myField)

        ' gruppicoge is keyed on idAutonumber. IDGruppo, IdGruppi, IdSottogruppi and IDMacro each
        ' get their own index. More indexes for this table follow near the end under the spelling
        ' GruppiCoge.
        myTab = "gruppicoge" : myField = "IDGruppo" : Add_IndexSynchro(myTab, myField)
        myTab = "gruppicoge" : myField = "IdGruppi" : Add_IndexSynchro(myTab, myField)
        myTab = "gruppicoge" : myField = "IdSottogruppi" : Add_IndexSynchro(myTab, myField)
        myTab = "gruppicoge" : myField = "IDMacro" : Add_IndexSynchro(myTab, myField)


        ' GruppiCogeRiclCee has no key call above, while GruppiCogeRiclCeeNew has one. A second
        ' block for this table adds IdGruppoC1 to IdGruppoC3 near the end.
        myTab = "GruppiCogeRiclCee" : myField = "IDMacro" : Add_IndexSynchro(myTab, myField)
        ' IdCodice and IDMacroContiCoge are indexed on GruppiCogeRiclCee and GruppiCogeRiclCeeNew,
        ' and OrdineBilancio also indexes IDMacroContiCoge.
        myTab = "GruppiCogeRiclCee" : myField = "IdCodice" : Add_IndexSynchro(myTab, myField)
        myTab = "GruppiCogeRiclCee" : myField = "IDMacroContiCoge" : Add_IndexSynchro(myTab, myField)
        myTab = "GruppiCogeRiclCee" : myField = "Ordine" : Add_IndexSynchro(myTab, myField)
        myTab = "GruppiCogeRiclCee" : myField = "IdGroup" : Add_IndexSynchro(myTab, myField)


        ' GruppiCogeRiclCeeNew indexes the same first four columns as GruppiCogeRiclCee. It has no
        ' IdGroup index and no IdGruppoC indexes.
        myTab = "GruppiCogeRiclCeeNew" : myField = "IDMacro" : Add_IndexSynchro(myTab, myField)
        myTab = "GruppiCogeRiclCeeNew" : myField = "IdCodice" : Add_IndexSynchro(myTab, myField)
        myTab = "GruppiCogeRiclCeeNew" : myField = "IDMacroContiCoge" : Add_IndexSynchro(myTab, myField)
        myTab = "GruppiCogeRiclCeeNew" : myField = "Ordine" : Add_IndexSynchro(myTab, myField)

        ' NotaDettaglio indexes idProgetto, IdSede and IdConto, and NotaIntestazione indexes only
        ' IdContatto.
        myTab = "NotaDettaglio" : myField = "idProgetto" : Add_IndexSynchro(myTab, myField)
        myTab = "NotaDettaglio" : myField = "IdSede" : Add_IndexSynchro(myTab, myField)
        myTab = "NotaDettaglio" : myField = "IdConto" : Add_IndexSynchro(myTab, myField)

        myTab = "NotaIntestazione" : myField = "IdContatto" : Add_IndexSynchro(myTab, myField)

        ' NoteDiDebito is keyed on idAutoNumber, so IDNota is indexed separately.
        myTab = "NoteDiDebito" : myField = "IDNota" : Add_IndexSynchro(myTab, myField)
        ' NoteDiDebito indexes two account columns, IDConto and IDContoCp, each alone.
        myTab = "NoteDiDebito" : myField = "IDConto" : Add_IndexSynchro(myTab, myField)
        myTab = "NoteDiDebito" : myField = "IDContoCp" : Add_IndexSynchro(myTab, myField)
        myTab = "NoteDiDebito" : myField = "DataTransazione" : Add_IndexSynchro(myTab, myField)


        ' OrdineBilancio is keyed on IDMacro, so only IDMacroContiCoge and Ordine are indexed.
        myTab = "OrdineBilancio" : myField = "IDMacroContiCoge" : Add_IndexSynchro(myTab, myField)
        myTab = "OrdineBilancio" : myField = "Ordine" : Add_IndexSynchro(myTab, myField)

        ' OrdineDettaglio, ordineIntestazione and OrdinePiede all index IdOrdine. None of the
        ' three is keyed on it.
        myTab = "OrdineDettaglio" : myField = "IdOrdine" : Add_IndexSynchro(myTab, myField)

        ' ordineIntestazione also indexes IdFattura, IdContatto and IdStato, and OrdinePiede adds
        ' IDConto.
        myTab = "ordineIntestazione" : myField = "IdOrdine" : Add_IndexSynchro(myTab, myField)
        myTab = "ordineIntestazione" : myField = "IdFattura" : Add_IndexSynchro(myTab, myField)
        myTab = "ordineIntestazione" : myField = "IdContatto" : Add_IndexSynchro(myTab, myField)
        myTab = "ordineIntestazione" : myField = "IdStato" : Add_IndexSynchro(myTab, myField)

        myTab = "OrdinePiede" : myField = "IdOrdine" : Add_IndexSynchro(myTab, myField)
        myTab = "OrdinePiede" : myField = "IDConto" : Add_IndexSynchro(myTab, myField)

        ' This block and the PartitaDoppia block near the end together make the index list of this
        ' table. The two spellings differ only in letter case.
        myTab = "Partitadoppia" : myField = "NumeroTransazione" : Add_IndexSynchro(myTab, myField)
        ' This block gives Partitadoppia seventeen indexes, from NumeroTransazione to IdSedeAmm.
        ' Six more follow under the spelling PartitaDoppia near the end.
        myTab = "Partitadoppia" : myField = "DataTransazione" : Add_IndexSynchro(myTab, myField)
        myTab = "Partitadoppia" : myField = "IDConto" : Add_IndexSynchro(myTab, myField)
        myTab = "Partitadoppia" : myField = "IDContatto" : Add_IndexSynchro(myTab, myField)
        myTab = "Partitadoppia" : myField = "IdValuta" : Add_IndexSynchro(myTab, myField)
        myTab = "Partitadoppia" : myField = "IdProgetto" : Add_IndexSynchro(myTab, myField)
        myTab = "Partitadoppia" : myField = "DataReport" : Add_IndexSynchro(myTab, myField)
        ' Four office columns are indexed here, IdSede, IdSedeLocale, IdSedeCompetenza and
        ' IdSedeAmm, each on its own.
        myTab = "Partitadoppia" : myField = "IdSede" : Add_IndexSynchro(myTab, myField)
        myTab = "Partitadoppia" : myField = "IdSedeLocale" : Add_IndexSynchro(myTab, myField)
        ' ComodoAutonumberSede is also indexed on partitadoppiaExtra, partitadoppiaFiFo and
        ' PartitaDoppiaValuta.
        myTab = "Partitadoppia" : myField = "ComodoAutonumberSede" : Add_IndexSynchro(myTab, myField)
        myTab = "Partitadoppia" : myField = "IdProgettoAdmin" : Add_IndexSynchro(myTab, myField)
        myTab = "Partitadoppia" : myField = "idprogettorendiconto" : Add_IndexSynchro(myTab, myField)
        myTab = "Partitadoppia" : myField = "idgruppo" : Add_IndexSynchro(myTab, myField)
        myTab = "Partitadoppia" : myField = "DataFattura" : Add_IndexSynchro(myTab, myField)
        myTab = "Partitadoppia" : myField = "IdSedeCompetenza" : Add_IndexSynchro(myTab, myField)
        myTab = "Partitadoppia" : myField = "Badge" : Add_IndexSynchro(myTab, myField)
        myTab = "Partitadoppia" : myField = "IdSedeAmm" : Add_IndexSynchro(myTab, myField)

        ' PartitadoppiaCoFinanziatori has no key call above. IdTransazione is indexed here like an
        ' ordinary column.
        myTab = "PartitadoppiaCoFinanziatori" : myField = "IdTransazione" : Add_IndexSynchro(myTab, myField)
        ' PartitadoppiaCoFinanziatori indexes two contact columns, IdContattoRimborso and
        ' IdContattoRendiconto, separately.
        myTab = "PartitadoppiaCoFinanziatori" : myField = "NumeroTransazione" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitadoppiaCoFinanziatori" : myField = "Idsede" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitadoppiaCoFinanziatori" : myField = "IdContattoRimborso" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitadoppiaCoFinanziatori" : myField = "IdContattoRendiconto" : Add_IndexSynchro(myTab, myField)


        ' The four transaction-number columns are indexed one by one, so no index spans two of
        ' them.
        myTab = "partitadoppiaCollegate" : myField = "NumeroTransazione" : Add_IndexSynchro(myTab, myField)
        myTab = "partitadoppiaCollegate" : myField = "NumeroTransazione1" : Add_IndexSynchro(myTab, myField)
        myTab = "partitadoppiaCollegate" : myField = "NumeroTransazione2" : Add_IndexSynchro(myTab, myField)
        myTab = "partitadoppiaCollegate" : myField = "NumeroTransazione3" : Add_IndexSynchro(myTab, myField)
        myTab = "partitadoppiaCollegate" : myField = "IDSede" : Add_IndexSynchro(myTab, myField)

        ' PartitaDoppiaDiffCambi and PartitaDoppiaDiffCambiEco share most indexes. Only DiffCambi
        ' indexes DataReport, and only DiffCambiEco indexes IdProgettoAdmin.
        myTab = "PartitaDoppiaDiffCambi" : myField = "NumeroTransazione" : Add_IndexSynchro(myTab, myField)
        ' The DiffCambi block has twelve indexes, and DiffCambiEco below also has twelve.
        myTab = "PartitaDoppiaDiffCambi" : myField = "DataTransazione" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaDiffCambi" : myField = "IDConto" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaDiffCambi" : myField = "IDContatto" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaDiffCambi" : myField = "IdValuta" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaDiffCambi" : myField = "IdProgetto" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaDiffCambi" : myField = "DataReport" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaDiffCambi" : myField = "IdSede" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaDiffCambi" : myField = "idprogettorendiconto" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaDiffCambi" : myField = "idgruppo" : Add_IndexSynchro(myTab, myField)

        ' DiffCambi has no IdSedeLocale index, although Partitadoppia has one.
        myTab = "PartitaDoppiaDiffCambi" : myField = "IdSedeCompetenza" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaDiffCambi" : myField = "IdSedeAmm" : Add_IndexSynchro(myTab, myField)

        myTab = "PartitaDoppiaDiffCambiEco" : myField = "NumeroTransazione" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaDiffCambiEco" : myField = "DataTransazione" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaDiffCambiEco" : myField = "IDConto" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaDiffCambiEco" : myField = "IDContatto" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaDiffCambiEco" : myField = "IdValuta" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaDiffCambiEco" : myField = "IdProgetto" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaDiffCambiEco" : myField = "IdSede" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaDiffCambiEco" : myField = "IdProgettoAdmin" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaDiffCambiEco" : myField = "idprogettorendiconto" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaDiffCambiEco" : myField = "idgruppo" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaDiffCambiEco" : myField = "IdSedeCompetenza" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaDiffCambiEco" : myField = "IdSedeAmm" : Add_IndexSynchro(myTab, myField)

        ' This block is in alphabetical column order. Further indexes for the same table follow
        ' near the end under the spelling PartitaDoppiaEXTRA.
        myTab = "partitadoppiaExtra" : myField = "Badge" : Add_IndexSynchro(myTab, myField)
        myTab = "partitadoppiaExtra" : myField = "ComodoAutonumberSede" : Add_IndexSynchro(myTab, myField)
        myTab = "partitadoppiaExtra" : myField = "DataFattura" : Add_IndexSynchro(myTab, myField)
        myTab = "partitadoppiaExtra" : myField = "DataReport" : Add_IndexSynchro(myTab, myField)
        myTab = "partitadoppiaExtra" : myField = "DataTransazione" : Add_IndexSynchro(myTab, myField)
        myTab = "partitadoppiaExtra" : myField = "IDContatto" : Add_IndexSynchro(myTab, myField)
        myTab = "partitadoppiaExtra" : myField = "IDConto" : Add_IndexSynchro(myTab, myField)
        myTab = "partitadoppiaExtra" : myField = "idgruppo" : Add_IndexSynchro(myTab, myField)
        ' partitadoppiaExtra indexes IdOrigine, as partitadoppiaFiFo does.
        myTab = "partitadoppiaExtra" : myField = "IdOrigine" : Add_IndexSynchro(myTab, myField)
        myTab = "partitadoppiaExtra" : myField = "IdProgetto" : Add_IndexSynchro(myTab, myField)
        myTab = "partitadoppiaExtra" : myField = "IdProgettoAdmin" : Add_IndexSynchro(myTab, myField)
        myTab = "partitadoppiaExtra" : myField = "idprogettorendiconto" : Add_IndexSynchro(myTab, myField)
        myTab = "partitadoppiaExtra" : myField = "IdSede" : Add_IndexSynchro(myTab, myField)
        myTab = "partitadoppiaExtra" : myField = "IdSedeAmm" : Add_IndexSynchro(myTab, myField)
        myTab = "partitadoppiaExtra" : myField = "IdSedeCompetenza" : Add_IndexSynchro(myTab, myField)
        myTab = "partitadoppiaExtra" : myField = "IdSedeLocale" : Add_IndexSynchro(myTab, myField)
        myTab = "partitadoppiaExtra" : myField = "IdValuta" : Add_IndexSynchro(myTab, myField)
        myTab = "partitadoppiaExtra" : myField = "NumeroTransazione" : Add_IndexSynchro(myTab, myField)
        ' NumeroTransazioneTemp is indexed only on partitadoppiaExtra.
        myTab = "partitadoppiaExtra" : myField = "NumeroTransazioneTemp" : Add_IndexSynchro(myTab, myField)


        ' partitadoppiaFiFo and PartitaDoppiaValuta both index IdValuta and IsoValuta, IdStato and
        ' IdImpegnoDettaglio. Only FiFo adds IdOrigine and IdSedeCosto, and only Valuta adds
        ' DataFattura.
        myTab = "partitadoppiaFiFo" : myField = "IdSedeLocale" : Add_IndexSynchro(myTab, myField)
        myTab = "partitadoppiaFiFo" : myField = "ComodoAutonumberSede" : Add_IndexSynchro(myTab, myField)
        myTab = "partitadoppiaFiFo" : myField = "NumeroTransazione" : Add_IndexSynchro(myTab, myField)
        myTab = "partitadoppiaFiFo" : myField = "DataTransazione" : Add_IndexSynchro(myTab, myField)
        myTab = "partitadoppiaFiFo" : myField = "IDConto" : Add_IndexSynchro(myTab, myField)
        myTab = "partitadoppiaFiFo" : myField = "IDContatto" : Add_IndexSynchro(myTab, myField)
        myTab = "partitadoppiaFiFo" : myField = "IdValuta" : Add_IndexSynchro(myTab, myField)
        myTab = "partitadoppiaFiFo" : myField = "IdProgetto" : Add_IndexSynchro(myTab, myField)
        myTab = "partitadoppiaFiFo" : myField = "DataReport" : Add_IndexSynchro(myTab, myField)
        myTab = "partitadoppiaFiFo" : myField = "IdSede" : Add_IndexSynchro(myTab, myField)
        myTab = "partitadoppiaFiFo" : myField = "IdProgettoAdmin" : Add_IndexSynchro(myTab, myField)
        myTab = "partitadoppiaFiFo" : myField = "idprogettorendiconto" : Add_IndexSynchro(myTab, myField)
        myTab = "partitadoppiaFiFo" : myField = "idgruppo" : Add_IndexSynchro(myTab, myField)
        ' badge is written in lower case here and on PartitaDoppiaValuta, and as Badge on
        ' Partitadoppia and partitadoppiaExtra.
        myTab = "partitadoppiaFiFo" : myField = "badge" : Add_IndexSynchro(myTab, myField)
        myTab = "partitadoppiaFiFo" : myField = "IdImpegnoDettaglio" : Add_IndexSynchro(myTab, myField)
        myTab = "partitadoppiaFiFo" : myField = "IdOrigine" : Add_IndexSynchro(myTab, myField)
        myTab = "partitadoppiaFiFo" : myField = "IdSedeAmm" : Add_IndexSynchro(myTab, myField)
        myTab = "partitadoppiaFiFo" : myField = "IdSedeCompetenza" : Add_IndexSynchro(myTab, myField)
        myTab = "partitadoppiaFiFo" : myField = "IdSedeCosto" : Add_IndexSynchro(myTab, myField)
        myTab = "partitadoppiaFiFo" : myField = "IdStato" : Add_IndexSynchro(myTab, myField)
        myTab = "partitadoppiaFiFo" : myField = "IsoValuta" : Add_IndexSynchro(myTab, myField)

        ' The transaction number and office of the row and of its origin are four separate
        ' single-column indexes.
        myTab = "PartitaDoppiaRipartizioni" : myField = "NumeroTransazione" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaRipartizioni" : myField = "IdSede" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaRipartizioni" : myField = "NumeroTransazioneOrigine" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaRipartizioni" : myField = "IdSedeOrigine" : Add_IndexSynchro(myTab, myField)

        ' After its first two columns, the PartitaDoppiaValuta block runs in alphabetical order,
        ' as the partitadoppiaExtra block does.
        myTab = "PartitaDoppiaValuta" : myField = "IdSedeLocale" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaValuta" : myField = "ComodoAutonumberSede" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaValuta" : myField = "badge" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaValuta" : myField = "DataFattura" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaValuta" : myField = "DataReport" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaValuta" : myField = "DataTransazione" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaValuta" : myField = "IDContatto" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaValuta" : myField = "IDConto" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaValuta" : myField = "idgruppo" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaValuta" : myField = "IdImpegnoDettaglio" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaValuta" : myField = "IdProgetto" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaValuta" : myField = "IdProgettoAdmin" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaValuta" : myField = "idprogettorendiconto" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaValuta" : myField = "IdSede" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaValuta" : myField = "IdSedeAmm" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaValuta" : myField = "IdSedeCompetenza" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaValuta" : myField = "IdStato" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaValuta" : myField = "IdValuta" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaValuta" : myField = "IsoValuta" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaValuta" : myField = "NumeroTransazione" : Add_IndexSynchro(myTab, myField)

        ' PercipientiTesta is keyed on IdPercipientiPaga. IdPercipienti is a different column,
        ' indexed on PercipientiDettaglio, PercipientiIrpef, PercipientiTesta and
        ' PercipientiTestaPagamento.
        myTab = "PercipientiDettaglio" : myField = "IdPercipienti" : Add_IndexSynchro(myTab, myField)
        myTab = "PercipientiDettaglio" : myField = "IdProgetto" : Add_IndexSynchro(myTab, myField)
        myTab = "PercipientiDettaglio" : myField = "IDConto" : Add_IndexSynchro(myTab, myField)

        myTab = "PercipientiIrpef" : myField = "idPercipienti" : Add_IndexSynchro(myTab, myField)
        myTab = "PercipientiIrpef" : myField = "idConto" : Add_IndexSynchro(myTab, myField)
        myTab = "PercipientiIrpef" : myField = "NumeroTransazione" : Add_IndexSynchro(myTab, myField)
        myTab = "PercipientiIrpef" : myField = "idSede" : Add_IndexSynchro(myTab, myField)

        ' The twelve PercipientiTesta indexes run in alphabetical order, from DataFattura to
        ' NumeroTransazione.
        myTab = "PercipientiTesta" : myField = "DataFattura" : Add_IndexSynchro(myTab, myField)
        myTab = "PercipientiTesta" : myField = "DataPagamento" : Add_IndexSynchro(myTab, myField)
        myTab = "PercipientiTesta" : myField = "DataPercipienti" : Add_IndexSynchro(myTab, myField)
        myTab = "PercipientiTesta" : myField = "DataReport" : Add_IndexSynchro(myTab, myField)
        myTab = "PercipientiTesta" : myField = "IDContatto" : Add_IndexSynchro(myTab, myField)
        myTab = "PercipientiTesta" : myField = "IdPercipienti" : Add_IndexSynchro(myTab, myField)
        myTab = "PercipientiTesta" : myField = "IdProgetto" : Add_IndexSynchro(myTab, myField)
        myTab = "PercipientiTesta" : myField = "IdSede" : Add_IndexSynchro(myTab, myField)
        myTab = "PercipientiTesta" : myField = "IdSedeAmm" : Add_IndexSynchro(myTab, myField)
        myTab = "PercipientiTesta" : myField = "IdValuta" : Add_IndexSynchro(myTab, myField)
        myTab = "PercipientiTesta" : myField = "NumeroFattura" : Add_IndexSynchro(myTab, myField)
        myTab = "PercipientiTesta" : myField = "NumeroTransazione" : Add_IndexSynchro(myTab, myField)

        myTab = "PercipientiTestaPagamento" : myField = "IdPercipienti" : Add_IndexSynchro(myTab, myField)
        myTab = "PercipientiTestaPagamento" : myField = "IDConto" : Add_IndexSynchro(myTab, myField)
        myTab = "PercipientiTestaPagamento" : myField = "IDgruppo" : Add_IndexSynchro(myTab, myField)
        myTab = "PercipientiTestaPagamento" : myField = "DataReport" : Add_IndexSynchro(myTab, myField)
        myTab = "PercipientiTestaPagamento" : myField = "numerotransazione" : Add_IndexSynchro(myTab, myField)
        myTab = "PercipientiTestaPagamento" : myField = "Idsede" : Add_IndexSynchro(myTab, myField)
        myTab = "PercipientiTestaPagamento" : myField = "idValuta" : Add_IndexSynchro(myTab, myField)
        myTab = "PercipientiTestaPagamento" : myField = "idprogettorendiconto" : Add_IndexSynchro(myTab, myField)
        myTab = "PercipientiTestaPagamento" : myField = "Datapagamento" : Add_IndexSynchro(myTab, myField)
        myTab = "PercipientiTestaPagamento" : myField = "IdSedeAmm" : Add_IndexSynchro(myTab, myField)

        ' Personale is keyed on idPersona. Each of its six date columns gets a separate index.
        myTab = "Personale" : myField = "Anno" : Add_IndexSynchro(myTab, myField)
        myTab = "Personale" : myField = "DataContratto" : Add_IndexSynchro(myTab, myField)
        myTab = "Personale" : myField = "DataFine" : Add_IndexSynchro(myTab, myField)
        myTab = "Personale" : myField = "DataFunzione" : Add_IndexSynchro(myTab, myField)
        myTab = "Personale" : myField = "DataProrogata" : Add_IndexSynchro(myTab, myField)
        myTab = "Personale" : myField = "Datastart" : Add_IndexSynchro(myTab, myField)
        ' The rest of the Personale index list, from idContatto to idValuta, is in alphabetical
        ' order like the date part above it.
        myTab = "Personale" : myField = "idContatto" : Add_IndexSynchro(myTab, myField)
        myTab = "Personale" : myField = "idConto" : Add_IndexSynchro(myTab, myField)
        myTab = "Personale" : myField = "IdFunzione" : Add_IndexSynchro(myTab, myField)
        myTab = "Personale" : myField = "idProgetto" : Add_IndexSynchro(myTab, myField)
        myTab = "Personale" : myField = "idsede" : Add_IndexSynchro(myTab, myField)
        myTab = "Personale" : myField = "idTipoContatto" : Add_IndexSynchro(myTab, myField)
        myTab = "Personale" : myField = "IdTipoContributo" : Add_IndexSynchro(myTab, myField)
        myTab = "Personale" : myField = "idValuta" : Add_IndexSynchro(myTab, myField)

        myTab = "PersonaleAcconti" : myField = "Idpersona" : Add_IndexSynchro(myTab, myField)
        myTab = "Personaledettagli" : myField = "Idpersona" : Add_IndexSynchro(myTab, myField)

        ' PrevisionaleAnno and PrevisionaleDebiti get the same six indexes. Keep the two lists
        ' matched when editing either.
        myTab = "PrevisionaleAnno" : myField = "IdProposta" : Add_IndexSynchro(myTab, myField)
        myTab = "PrevisionaleAnno" : myField = "ANNO" : Add_IndexSynchro(myTab, myField)
        myTab = "PrevisionaleAnno" : myField = "IdConto" : Add_IndexSynchro(myTab, myField)
        myTab = "PrevisionaleAnno" : myField = "IdValuta" : Add_IndexSynchro(myTab, myField)
        myTab = "PrevisionaleAnno" : myField = "IdRisorsa" : Add_IndexSynchro(myTab, myField)
        myTab = "PrevisionaleAnno" : myField = "idsedecompetenza" : Add_IndexSynchro(myTab, myField)

        myTab = "PrevisionaleDebiti" : myField = "IdProposta" : Add_IndexSynchro(myTab, myField)
        myTab = "PrevisionaleDebiti" : myField = "ANNO" : Add_IndexSynchro(myTab, myField)
        myTab = "PrevisionaleDebiti" : myField = "IdConto" : Add_IndexSynchro(myTab, myField)
        myTab = "PrevisionaleDebiti" : myField = "IdValuta" : Add_IndexSynchro(myTab, myField)
        myTab = "PrevisionaleDebiti" : myField = "IdRisorsa" : Add_IndexSynchro(myTab, myField)
        myTab = "PrevisionaleDebiti" : myField = "idsedecompetenza" : Add_IndexSynchro(myTab, myField)

        ' ProgetiTipoSpesa has no key call above, and its name is not the same as any progetti
        ' table.
        myTab = "ProgetiTipoSpesa" : myField = "ID" : Add_IndexSynchro(myTab, myField)
        ' progetti is keyed on IdAutoNumber, so ID and the four IdDate columns are indexed
        ' separately.
        myTab = "progetti" : myField = "ID" : Add_IndexSynchro(myTab, myField)
        myTab = "progetti" : myField = "IdDate" : Add_IndexSynchro(myTab, myField)
        myTab = "progetti" : myField = "IdDateEnd" : Add_IndexSynchro(myTab, myField)
        myTab = "progetti" : myField = "IdDateProroga" : Add_IndexSynchro(myTab, myField)
        myTab = "progetti" : myField = "IdDateStart" : Add_IndexSynchro(myTab, myField)
        myTab = "progetti" : myField = "idFinanziatore" : Add_IndexSynchro(myTab, myField)
        myTab = "progetti" : myField = "IdSede" : Add_IndexSynchro(myTab, myField)
        myTab = "progetti" : myField = "IdValutaReport" : Add_IndexSynchro(myTab, myField)

        ' progettiarchivio shares its idFinanziatore and IdSede indexes with progetti.
        myTab = "progettiarchivio" : myField = "idFinanziatore" : Add_IndexSynchro(myTab, myField)
        myTab = "progettiarchivio" : myField = "IdProgetto" : Add_IndexSynchro(myTab, myField)
        myTab = "progettiarchivio" : myField = "IdSede" : Add_IndexSynchro(myTab, myField)

        ' ProgettiDipendenze is keyed on IDAutonumber. Its Id column is indexed here.
        myTab = "ProgettiDipendenze" : myField = "Id" : Add_IndexSynchro(myTab, myField)
        myTab = "ProgettiDipendenze" : myField = "IDSede" : Add_IndexSynchro(myTab, myField)

        ' ProgettiReports is keyed on IDAutonumber, so ID is only indexed.
        myTab = "ProgettiReports" : myField = "ID" : Add_IndexSynchro(myTab, myField)

        myTab = "ProgettiSedi" : myField = "idProgetto" : Add_IndexSynchro(myTab, myField)
        myTab = "ProgettiSedi" : myField = "idSede" : Add_IndexSynchro(myTab, myField)

        myTab = "progettiServizi" : myField = "Idprogetto" : Add_IndexSynchro(myTab, myField)
        myTab = "progettiServizi" : myField = "IdNatura" : Add_IndexSynchro(myTab, myField)

        myTab = "progettitermine" : myField = "ID" : Add_IndexSynchro(myTab, myField)
        myTab = "progettitermine" : myField = "IdProgettoPrincipale" : Add_IndexSynchro(myTab, myField)

        myTab = "ProgettiTermineHq" : myField = "IdProgetto" : Add_IndexSynchro(myTab, myField)

        ' ProgettiTitoli is keyed on idAutonumber. The id column indexed here is a different one.
        myTab = "ProgettiTitoli" : myField = "id" : Add_IndexSynchro(myTab, myField)

        ' ProgettiTransfers indexes two office columns, IdSedeInvio and IdSedeDestino, and also
        ' Anno.
        myTab = "ProgettiTransfers" : myField = "IdValuta" : Add_IndexSynchro(myTab, myField)
        myTab = "ProgettiTransfers" : myField = "IdProgetto" : Add_IndexSynchro(myTab, myField)
        myTab = "ProgettiTransfers" : myField = "IdSedeInvio" : Add_IndexSynchro(myTab, myField)
        myTab = "ProgettiTransfers" : myField = "IdSedeDestino" : Add_IndexSynchro(myTab, myField)
        myTab = "ProgettiTransfers" : myField = "Anno" : Add_IndexSynchro(myTab, myField)


        ' ProjectFlussi indexes IdValutaOrigine and IdValuta as separate currency columns, and it
        ' also indexes a column named just Data.
        myTab = "ProjectFlussi" : myField = "IdProgetto" : Add_IndexSynchro(myTab, myField)
        myTab = "ProjectFlussi" : myField = "IdSede" : Add_IndexSynchro(myTab, myField)
        myTab = "ProjectFlussi" : myField = "IdValutaOrigine" : Add_IndexSynchro(myTab, myField)
        myTab = "ProjectFlussi" : myField = "IdValuta" : Add_IndexSynchro(myTab, myField)
        myTab = "ProjectFlussi" : myField = "IdTipocontributo" : Add_IndexSynchro(myTab, myField)
        myTab = "ProjectFlussi" : myField = "IdConto" : Add_IndexSynchro(myTab, myField)
        myTab = "ProjectFlussi" : myField = "idTipoMov" : Add_IndexSynchro(myTab, myField)
        myTab = "ProjectFlussi" : myField = "Data" : Add_IndexSynchro(myTab, myField)

        ' ProjectTipiFlussi has no key call above.
        myTab = "ProjectTipiFlussi" : myField = "ID" : Add_IndexSynchro(myTab, myField)
        ' ProjectTipiFlussi indexes IdMacro and idGruppi as well as its ID.
        myTab = "ProjectTipiFlussi" : myField = "IdMacro" : Add_IndexSynchro(myTab, myField)
        myTab = "ProjectTipiFlussi" : myField = "idGruppi" : Add_IndexSynchro(myTab, myField)

        myTab = "ProventiForfait" : myField = "IdProgetto" : Add_IndexSynchro(myTab, myField)
        myTab = "ProventiForfait" : myField = "idData" : Add_IndexSynchro(myTab, myField)
        myTab = "ProventiForfait" : myField = "IdConto" : Add_IndexSynchro(myTab, myField)

        ' ProventiPartners adds IdTipoContributo, idSede, idValuta and Anno to the three indexes
        ' it shares with the other Proventi tables.
        myTab = "ProventiPartners" : myField = "IdProgetto" : Add_IndexSynchro(myTab, myField)
        myTab = "ProventiPartners" : myField = "idData" : Add_IndexSynchro(myTab, myField)
        myTab = "ProventiPartners" : myField = "IdConto" : Add_IndexSynchro(myTab, myField)
        myTab = "ProventiPartners" : myField = "IdTipoContributo" : Add_IndexSynchro(myTab, myField)
        myTab = "ProventiPartners" : myField = "idSede" : Add_IndexSynchro(myTab, myField)
        myTab = "ProventiPartners" : myField = "idValuta" : Add_IndexSynchro(myTab, myField)
        myTab = "ProventiPartners" : myField = "Anno" : Add_IndexSynchro(myTab, myField)

        ' ProventiRicavi adds IdTipoContributo, IdRisorsa and IdAutonumberOrigine to the shared
        ' three.
        myTab = "ProventiRicavi" : myField = "IdProgetto" : Add_IndexSynchro(myTab, myField)
        myTab = "ProventiRicavi" : myField = "idData" : Add_IndexSynchro(myTab, myField)
        myTab = "ProventiRicavi" : myField = "IdConto" : Add_IndexSynchro(myTab, myField)
        myTab = "ProventiRicavi" : myField = "IdTipoContributo" : Add_IndexSynchro(myTab, myField)
        myTab = "ProventiRicavi" : myField = "IdRisorsa" : Add_IndexSynchro(myTab, myField)
        myTab = "ProventiRicavi" : myField = "IdAutonumberOrigine" : Add_IndexSynchro(myTab, myField)

        ' sede has no key call above. elencosedi is the table keyed on IdSede.
        myTab = "sede" : myField = "IdSede" : Add_IndexSynchro(myTab, myField)
        myTab = "sede" : myField = "IdStato" : Add_IndexSynchro(myTab, myField)
        myTab = "sede" : myField = "idDataInvio" : Add_IndexSynchro(myTab, myField)

        ' sottosettori indexes IdSettore. Its key is IdSottoTipo.
        myTab = "sottosettori" : myField = "IdSettore" : Add_IndexSynchro(myTab, myField)

        ' Among the tabellacontiutili tables, only TabellaContiUtiliFlag has a key call above, on
        ' Id. The others have their ID or id column indexed instead.
        myTab = "tabellacontiutili" : myField = "ID" : Add_IndexSynchro(myTab, myField)
        ' tabellacontiutili and the three TabellaContiUtili tables after it each index IDConto.
        ' TabellaContiUtiliFlag writes the name as IdConto.
        myTab = "tabellacontiutili" : myField = "IDConto" : Add_IndexSynchro(myTab, myField)
        myTab = "TabellaContiUtiliContributi" : myField = "id" : Add_IndexSynchro(myTab, myField)
        myTab = "TabellaContiUtiliContributi" : myField = "IDConto" : Add_IndexSynchro(myTab, myField)
        myTab = "TabellaContiUtiliFatture" : myField = "ID" : Add_IndexSynchro(myTab, myField)
        myTab = "TabellaContiUtiliFatture" : myField = "IDConto" : Add_IndexSynchro(myTab, myField)
        myTab = "TabellaContiUtiliFlag" : myField = "IdConto" : Add_IndexSynchro(myTab, myField)
        myTab = "TabellaContiUtiliTransfersHq" : myField = "id" : Add_IndexSynchro(myTab, myField)
        myTab = "TabellaContiUtiliTransfersHq" : myField = "IDConto" : Add_IndexSynchro(myTab, myField)

        myTab = "TabellaMae" : myField = "IDprogetto" : Add_IndexSynchro(myTab, myField)
        myTab = "TabellaMae" : myField = "DataInizio" : Add_IndexSynchro(myTab, myField)
        myTab = "TabellaMae" : myField = "datafine" : Add_IndexSynchro(myTab, myField)
        myTab = "TabellaMae" : myField = "idconto" : Add_IndexSynchro(myTab, myField)
        myTab = "TabellaMae" : myField = "idtipoconto" : Add_IndexSynchro(myTab, myField)

        myTab = "TabellaUn" : myField = "IDprogetto" : Add_IndexSynchro(myTab, myField)
        myTab = "TabellaUn" : myField = "DataInizio" : Add_IndexSynchro(myTab, myField)
        myTab = "TabellaUn" : myField = "datafine" : Add_IndexSynchro(myTab, myField)
        myTab = "TabellaUn" : myField = "idconto" : Add_IndexSynchro(myTab, myField)
        myTab = "TabellaUn" : myField = "idValuta" : Add_IndexSynchro(myTab, myField)
        myTab = "TabellaUn" : myField = "idtipoconto" : Add_IndexSynchro(myTab, myField)
        ' tipi_di_conto is keyed on idautonumber, so IDTipoConto is indexed here.
        myTab = "tipi_di_conto" : myField = "IDTipoConto" : Add_IndexSynchro(myTab, myField)
        ' On tipi_di_conto, IdFinanziatore is spelled with a capital I. finanziatore, progetti and
        ' progettiarchivio use idFinanziatore.
        myTab = "tipi_di_conto" : myField = "IdFinanziatore" : Add_IndexSynchro(myTab, myField)
        ' tipoanagrafica, TipoAnagraficaCPartite, tipocontatto and tipocontributo have no key call
        ' above.
        myTab = "tipoanagrafica" : myField = "IdTipoAnagrafica" : Add_IndexSynchro(myTab, myField)
        ' tipoanagrafica indexes IDConto as well as its own IdTipoAnagrafica.
        myTab = "tipoanagrafica" : myField = "IDConto" : Add_IndexSynchro(myTab, myField)
        myTab = "TipoAnagraficaCPartite" : myField = "id" : Add_IndexSynchro(myTab, myField)

        ' tipocontatto and tipocontributo each get one index, on their own id name. Personale
        ' indexes idTipoContatto and IdTipoContributo too.
        myTab = "tipocontatto" : myField = "IDTipoContatto" : Add_IndexSynchro(myTab, myField)
        myTab = "tipocontributo" : myField = "IdTipoContributo" : Add_IndexSynchro(myTab, myField)

        ' Transfershq is keyed on IdAutoNumber. ID and fourteen other columns are indexed one by
        ' one.
        myTab = "Transfershq" : myField = "ID" : Add_IndexSynchro(myTab, myField)
        ' Transfershq indexes three account columns, IDContoBanca, IDContoSpese and IDContoDC, and
        ' two transaction numbers, NumeroTransazione and numerotransazionedc.
        myTab = "Transfershq" : myField = "IdDate" : Add_IndexSynchro(myTab, myField)
        myTab = "Transfershq" : myField = "NumeroTransazione" : Add_IndexSynchro(myTab, myField)
        myTab = "Transfershq" : myField = "IdProgetto" : Add_IndexSynchro(myTab, myField)
        myTab = "Transfershq" : myField = "IDContoBanca" : Add_IndexSynchro(myTab, myField)
        myTab = "Transfershq" : myField = "IDContoSpese" : Add_IndexSynchro(myTab, myField)
        ' IdSede, IdSede1, idsedelocale and IdSedeAmm are four office columns, each indexed alone.
        myTab = "Transfershq" : myField = "IdSede" : Add_IndexSynchro(myTab, myField)
        myTab = "Transfershq" : myField = "IdSede1" : Add_IndexSynchro(myTab, myField)
        myTab = "Transfershq" : myField = "idsedelocale" : Add_IndexSynchro(myTab, myField)
        myTab = "Transfershq" : myField = "IdSedeAmm" : Add_IndexSynchro(myTab, myField)
        myTab = "Transfershq" : myField = "IdProgettoAdmin" : Add_IndexSynchro(myTab, myField)
        myTab = "Transfershq" : myField = "numerotransazionedc" : Add_IndexSynchro(myTab, myField)
        myTab = "Transfershq" : myField = "IDContoDC" : Add_IndexSynchro(myTab, myField)
        ' IdDestinazione and IdOrigine are indexed separately, so no index covers both ends of a
        ' transfer.
        myTab = "Transfershq" : myField = "IdDestinazione" : Add_IndexSynchro(myTab, myField)
        myTab = "Transfershq" : myField = "IdOrigine" : Add_IndexSynchro(myTab, myField)

        ' valute and valuteLoco are keyed on IdAutoNumber, so Id is indexed separately on each.
        ' valuteLoco also indexes IdOld.
        myTab = "valute" : myField = "Id" : Add_IndexSynchro(myTab, myField)
        myTab = "valute" : myField = "IdSede" : Add_IndexSynchro(myTab, myField)

        myTab = "valuteLoco" : myField = "Id" : Add_IndexSynchro(myTab, myField)
        myTab = "valuteLoco" : myField = "IdOld" : Add_IndexSynchro(myTab, myField)
        myTab = "valuteLoco" : myField = "IdSede" : Add_IndexSynchro(myTab, myField)

        ' From here down, the blocks add more indexes to tables already named above:
        ' macroconticoge, AreaBilOng, AreaBilProgetti, PartitaDoppia, PartitaDoppiaEXTRA,
        ' GruppiCoge, CONTI and GruppiCogeRiclCee. Their full index list is the earlier block plus
        ' this one.
        myTab = "macroconticoge" : myField = "IdMacroEts" : Add_IndexSynchro(myTab, myField)

        myTab = "AreaBilOng" : myField = "IdAreaEts" : Add_IndexSynchro(myTab, myField)

        myTab = "AreaBilProgetti" : myField = "IdAreaEts" : Add_IndexSynchro(myTab, myField)

        ' These indexes add to the Partitadoppia block above. The two spellings differ only in
        ' letter case.
        myTab = "PartitaDoppia" : myField = "IDMacroP" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppia" : myField = "IDModuloP" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppia" : myField = "IDAreaBilP" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppia" : myField = "IDQuadroP" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppia" : myField = "IDGruppiP" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppia" : myField = "EtsLocked" : Add_IndexSynchro(myTab, myField)

        ' partitadoppiaExtra gets the same five P columns as Partitadoppia, but not EtsLocked.
        myTab = "PartitaDoppiaEXTRA" : myField = "IDMacroP" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaEXTRA" : myField = "IDModuloP" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaEXTRA" : myField = "IDAreaBilP" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaEXTRA" : myField = "IDQuadroP" : Add_IndexSynchro(myTab, myField)
        myTab = "PartitaDoppiaEXTRA" : myField = "IDGruppiP" : Add_IndexSynchro(myTab, myField)

        ' These indexes add to the gruppicoge block above. The two spellings differ only in letter
        ' case.
        myTab = "GruppiCoge" : myField = "IdQuadro" : Add_IndexSynchro(myTab, myField)
        myTab = "GruppiCoge" : myField = "IdAreaBil" : Add_IndexSynchro(myTab, myField)
        myTab = "GruppiCoge" : myField = "IDBilCee" : Add_IndexSynchro(myTab, myField)
        myTab = "GruppiCoge" : myField = "IDBilETS" : Add_IndexSynchro(myTab, myField)
        myTab = "GruppiCoge" : myField = "IDAreaOng" : Add_IndexSynchro(myTab, myField)

        ' These indexes add to the conti block above. The two spellings differ only in letter
        ' case.
        myTab = "CONTI" : myField = "IdAreaBil" : Add_IndexSynchro(myTab, myField)
        myTab = "CONTI" : myField = "IdQuadro" : Add_IndexSynchro(myTab, myField)
        myTab = "CONTI" : myField = "IdAreaEts" : Add_IndexSynchro(myTab, myField)
        myTab = "CONTI" : myField = "IdGruppiEts" : Add_IndexSynchro(myTab, myField)

        ' The three IdGruppoC columns are indexed one by one. They add to the five
        ' GruppiCogeRiclCee indexes in the earlier block.
        myTab = "GruppiCogeRiclCee" : myField = "IdGruppoC1" : Add_IndexSynchro(myTab, myField)
        myTab = "GruppiCogeRiclCee" : myField = "IdGruppoC2" : Add_IndexSynchro(myTab, myField)
        myTab = "GruppiCogeRiclCee" : myField = "IdGruppoC3" : Add_IndexSynchro(myTab, myField)

        ' None of the Bilancio ETS tables from here to the end has a key call above. They receive
        ' only indexes.
        myTab = "BilancioRiclETS" : myField = "Id " : Add_IndexSynchro(myTab, myField)
        ' BilancioRiclETS, BilancioQuadriETS and BilancioRiclETSConn all index IdModello, IdQuadro
        ' and IdArea.
        myTab = "BilancioRiclETS" : myField = "IdModello" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioRiclETS" : myField = "IdQuadro" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioRiclETS" : myField = "IdArea" : Add_IndexSynchro(myTab, myField)
        ' Par1 to Par5 each get a separate index. None covers two of them.
        myTab = "BilancioRiclETS" : myField = "Par1" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioRiclETS" : myField = "Par2" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioRiclETS" : myField = "Par3" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioRiclETS" : myField = "Par4" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioRiclETS" : myField = "Par5" : Add_IndexSynchro(myTab, myField)
        ' IdGruppi is indexed on BilancioRiclETS, on BilancioRiclETSConn and on gruppicoge.
        myTab = "BilancioRiclETS" : myField = "IdGruppi" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioRiclETS" : myField = "IdEtsConn " : Add_IndexSynchro(myTab, myField)

        ' BilancioRelazioneDiMissione and BilancioAreeAttETS have no key call above.
        myTab = "BilancioRelazioneDiMissione" : myField = "IdTipo" : Add_IndexSynchro(myTab, myField)
        ' BilancioRelazioneDiMissione and BilancioAreeAttETS both index IdTipo. BilancioAreeAttETS
        ' adds IdArea and IdAreaAdO.
        myTab = "BilancioAreeAttETS" : myField = "IdTipo" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioAreeAttETS" : myField = "IdArea" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioAreeAttETS" : myField = "IdAreaAdO" : Add_IndexSynchro(myTab, myField)

        ' BilancioQuadriETS adds IdQuadroCEE to the shared IdModello, IdQuadro and IdArea columns.
        myTab = "BilancioQuadriETS" : myField = "Id" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioQuadriETS" : myField = "IdModello" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioQuadriETS" : myField = "IdQuadro" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioQuadriETS" : myField = "IdQuadroCEE" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioQuadriETS" : myField = "IdArea" : Add_IndexSynchro(myTab, myField)

        myTab = "BilancioQuadriETS_CashFlow " : myField = "Id" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioQuadriETS_CashFlow " : myField = "IdTipo" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioQuadriETS_CashFlow " : myField = "IdOrdine" : Add_IndexSynchro(myTab, myField)

        ' BilancioRiclETSConn repeats the BilancioRiclETS columns IdModello, IdQuadro, IdArea and
        ' IdGruppi, and adds IdEcon.
        myTab = "BilancioRiclETSConn" : myField = "Id" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioRiclETSConn" : myField = "IdModello" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioRiclETSConn" : myField = "IdQuadro" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioRiclETSConn" : myField = "IdArea" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioRiclETSConn" : myField = "IdGruppi" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioRiclETSConn" : myField = "IdEcon" : Add_IndexSynchro(myTab, myField)
        ' BilRendicontoGestionaleConn indexes IdEcon, the same column name indexed on
        ' BilancioRiclETSConn just above.
        myTab = "BilRendicontoGestionaleConn" : myField = "IdEcon" : Add_IndexSynchro(myTab, myField)

        ' BilancioRiclETSConnOneriCee indexes eight columns, each alone. IdCodice and IdGroup
        ' share their names with columns indexed on GruppiCogeRiclCee.
        myTab = "BilancioRiclETSConnOneriCee" : myField = "IdNum" : Add_IndexSynchro(myTab, myField)
        ' IdNum, IdNumOrigine and IdNumOneri are three separate columns, each with its own index.
        myTab = "BilancioRiclETSConnOneriCee" : myField = "IdQuadro" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioRiclETSConnOneriCee" : myField = "IDMacroCee" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioRiclETSConnOneriCee" : myField = "IdCodiceNew" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioRiclETSConnOneriCee" : myField = "IdCodice" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioRiclETSConnOneriCee" : myField = "IdGroup" : Add_IndexSynchro(myTab, myField)
        myTab = "BilancioRiclETSConnOneriCee" : myField = "IdNumOrigine" : Add_IndexSynchro(myTab, myField)
        ' This is the last call in the sub. myTab and myField are locals, so nothing set here
        ' lasts after the sub returns, and the sub returns no value.
        myTab = "BilancioRiclETSConnOneriCee" : myField = "IdNumOneri" : Add_IndexSynchro(myTab, myField)

    End Sub
End Module
