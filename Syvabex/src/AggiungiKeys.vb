' Walks a fixed, hard-coded list of table and column names and hands each pair, as two string
' literals, to Add_Index, one call per pair, from the single Sub AggiungiIndex. The Sub takes no
' arguments, reads and keeps no state, and ignores anything Add_Index might return. The list
' itself is therefore the whole of its logic and the only place to change which pairs are sent.
' Calls run strictly top to bottom. Table groups follow case-insensitive alphabetical order, and
' within each group the column names do too, which fixes where a new pair belongs. Nothing here
' catches exceptions, so a failure inside Add_Index ends the Sub and skips every later pair.
Partial Module AggiungiKeys


    ''' <summary>
    ''' Each call passes the table name first and the column name second. The strings go through
    ''' unchanged, with no trimming, case folding or existence check in this Sub. No call feeds its
    ''' result into another, so the sequence has no data dependency visible here. It still decides
    ''' which pairs are reached before an exception stops the run. Calling AggiungiIndex again
    ''' repeats every call with the same arguments, so whether a second run is harmless rests
    ''' entirely on how Add_Index treats a pair it has already received.
    ''' </summary>
    Public Sub AggiungiIndex()


        ' Acquisti gets thirteen calls: two Data-prefixed dates, NumeroTransazione and ten
        ' Id-prefixed fields. The bustetesta and PercipientiTesta groups further down repeat much
        ' of this set, so a column added to one of these groups is worth comparing against the
        ' others.
        Add_Index("Acquisti", "DataReport")
        Add_Index("Acquisti", "DataTransazione")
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

        ' AcquistiPagamenti shares Datapagamento, IDConto, idprogettorendiconto, idsede,
        ' IdSedeAmm, idValuta and numerotransazione with BusteTestaPagamento and
        ' PercipientiTestaPagamento. Its IdAcquisto is the column it has in common with Acquisti.
        ' Casing is passed exactly as typed, so numerotransazione here and NumeroTransazione in
        ' Acquisti reach Add_Index as different strings.
        Add_Index("AcquistiPagamenti", "Datapagamento")
        Add_Index("AcquistiPagamenti", "DataReport")
        Add_Index("AcquistiPagamenti", "IdAcquisto")
        Add_Index("AcquistiPagamenti", "IDConto")
        Add_Index("AcquistiPagamenti", "idprogettorendiconto")
        Add_Index("AcquistiPagamenti", "idsede")
        Add_Index("AcquistiPagamenti", "IdSedeAmm")
        Add_Index("AcquistiPagamenti", "idValuta")
        Add_Index("AcquistiPagamenti", "numerotransazione")

        ' AreaBilOng and AreaBilProgetti both send IdAreaBil and IdAreaEts and then one further
        ' field each, IdConto and Idprogetto respectively. AreeBilanci follows with IdAreaBil
        ' alone.
        Add_Index("AreaBilOng", "IdAreaBil")
        Add_Index("AreaBilOng", "IdAreaEts")
        Add_Index("AreaBilOng", "IdConto")

        Add_Index("AreaBilProgetti", "IdAreaBil")
        Add_Index("AreaBilProgetti", "IdAreaEts")
        Add_Index("AreaBilProgetti", "Idprogetto")

        Add_Index("AreeBilanci", "IdAreaBil")

        ' AreeGeografiche is one of only two groups that send IdSedePrincipale; the other is
        ' Elencocoordinamenti. AreeGeograficheSede pairs IdAreaGeo and IdSede with the date
        ' DataInvio.
        Add_Index("AreeGeografiche", "IdAreaGeo")
        Add_Index("AreeGeografiche", "IdSede")
        Add_Index("AreeGeografiche", "IdSedePrincipale")

        Add_Index("AreeGeograficheSede", "DataInvio")
        Add_Index("AreeGeograficheSede", "IdAreaGeo")
        Add_Index("AreeGeograficheSede", "IdSede")

        Add_Index("AreeStati", "Idsede")
        Add_Index("AreeStati", "IdStato")

        ' banche and BancheSedi differ in the capitalisation of their own names, yet they sort as
        ' one alphabet, with beneficiari after both. BancheSedi extends the banche pair of IDConto
        ' and idProgetto with IDSede and IDValuta.
        Add_Index("banche", "IDConto")
        Add_Index("banche", "idProgetto")

        Add_Index("BancheSedi", "IDConto")
        Add_Index("BancheSedi", "IDProgetto")
        Add_Index("BancheSedi", "IDSede")
        Add_Index("BancheSedi", "IDValuta")

        Add_Index("beneficiari", "idProgetto")

        ' From here the Bilancio groups run in sequence. Several send a bare Id next to IdArea,
        ' IdModello and IdQuadro, while bilanciomastri sends only IdMacro.
        Add_Index("BilancioAreeAttETS", "IdArea")
        Add_Index("BilancioAreeAttETS", "IdAreaAdO")
        Add_Index("BilancioAreeAttETS", "IdTipo")

        Add_Index("bilanciomastri", "IdMacro")

        Add_Index("BilancioQuadriETS", "Id")
        Add_Index("BilancioQuadriETS", "IdArea")
        Add_Index("BilancioQuadriETS", "IdModello")
        Add_Index("BilancioQuadriETS", "IdQuadro")
        Add_Index("BilancioQuadriETS", "IdQuadroCEE")

        Add_Index("BilancioQuadriETS_CashFlow", "Id")
        Add_Index("BilancioQuadriETS_CashFlow", "IdOrdine")
        Add_Index("BilancioQuadriETS_CashFlow", "IdTipo")

        Add_Index("BilancioRelazioneDiMissione", "IdTipo")

        ' This group adds Anno and IdNum to the IdTipo sent for BilancioRelazioneDiMissione just
        ' above, so both tables receive IdTipo.
        Add_Index("BilancioRelazioneDiMissioneAnni", "Anno")
        Add_Index("BilancioRelazioneDiMissioneAnni", "IdNum")
        Add_Index("BilancioRelazioneDiMissioneAnni", "IdTipo")

        ' The four BilancioRiassunto groups share IDContatto, IdGruppoCoge, idprogettoRendiconto,
        ' IdSedeAmm and idSedeCompetenza. The Mcs variant adds IdValuta to this group's list. Both
        ' Dettagliato variants drop IDTipoConto and add IdConto and IdValuta, and only
        ' BilancioRiassuntoDettagliato also sends idareabil.
        Add_Index("BilancioRiassunto", "IDContatto")
        Add_Index("BilancioRiassunto", "IdGruppoCoge")
        Add_Index("BilancioRiassunto", "idprogettoRendiconto")
        Add_Index("BilancioRiassunto", "IdSedeAmm")
        Add_Index("BilancioRiassunto", "idSedeCompetenza")
        Add_Index("BilancioRiassunto", "IDTipoConto")

        Add_Index("BilancioRiassuntoDettagliato", "idareabil")
        Add_Index("BilancioRiassuntoDettagliato", "IDContatto")
        Add_Index("BilancioRiassuntoDettagliato", "IdConto")
        Add_Index("BilancioRiassuntoDettagliato", "IdGruppoCoge")
        Add_Index("BilancioRiassuntoDettagliato", "idprogettoRendiconto")
        Add_Index("BilancioRiassuntoDettagliato", "IdSedeAmm")
        Add_Index("BilancioRiassuntoDettagliato", "idSedeCompetenza")
        Add_Index("BilancioRiassuntoDettagliato", "IdValuta")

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

        ' BilancioRiclETS sends IdArea, IdGruppi, IdModello and IdQuadro plus the five numbered
        ' parameters Par1 to Par5. Each parameter is its own call, so a sixth parameter would need
        ' a sixth line.
        Add_Index("BilancioRiclETS", "Id ")
        Add_Index("BilancioRiclETS", "IdArea")
        Add_Index("BilancioRiclETS", "IdEtsConn ")
        Add_Index("BilancioRiclETS", "IdGruppi")
        Add_Index("BilancioRiclETS", "IdModello")
        Add_Index("BilancioRiclETS", "IdQuadro")
        Add_Index("BilancioRiclETS", "Par1")
        Add_Index("BilancioRiclETS", "Par2")
        Add_Index("BilancioRiclETS", "Par3")
        Add_Index("BilancioRiclETS", "Par4")
        Add_Index("BilancioRiclETS", "Par5")

        ' The Conn table repeats IdArea, IdGruppi, IdModello and IdQuadro from BilancioRiclETS and
        ' replaces the Par fields with IdEcon. BilRendicontoGestionaleConn further down shares
        ' only IdEcon with it.
        Add_Index("BilancioRiclETSConn", "Id")
        Add_Index("BilancioRiclETSConn", "IdArea")
        Add_Index("BilancioRiclETSConn", "IdEcon")
        Add_Index("BilancioRiclETSConn", "IdGruppi")
        Add_Index("BilancioRiclETSConn", "IdModello")
        Add_Index("BilancioRiclETSConn", "IdQuadro")

        ' BilancioRiclETSConnOneriCee sends three IdNum variants, and IdCodice and IdCodiceNew as
        ' separate calls. Because the ordering ignores case, IDMacroCee sits between IdGroup and
        ' IdNum.
        Add_Index("BilancioRiclETSConnOneriCee", "IdCodice")
        Add_Index("BilancioRiclETSConnOneriCee", "IdCodiceNew")
        Add_Index("BilancioRiclETSConnOneriCee", "IdGroup")
        Add_Index("BilancioRiclETSConnOneriCee", "IDMacroCee")
        Add_Index("BilancioRiclETSConnOneriCee", "IdNum")
        Add_Index("BilancioRiclETSConnOneriCee", "IdNumOneri")
        Add_Index("BilancioRiclETSConnOneriCee", "IdNumOrigine")
        Add_Index("BilancioRiclETSConnOneriCee", "IdQuadro")

        Add_Index("BilRendicontoGestionaleConn", "IdEcon")

        ' All three Bolle groups send IdOrdine and a bolla key, spelled idBolla or Idbolla. Only
        ' the detail and header groups also send IdFattura.
        Add_Index("BolleDettaglio", "IdArticolo")
        Add_Index("BolleDettaglio", "idBolla")
        Add_Index("BolleDettaglio", "idConto")
        Add_Index("BolleDettaglio", "IdFattura")
        Add_Index("BolleDettaglio", "IdFatturaDettaglio")
        Add_Index("BolleDettaglio", "idGruppo")
        Add_Index("BolleDettaglio", "IdOrdine")
        Add_Index("BolleDettaglio", "IdOrdineDettaglio")
        Add_Index("BolleDettaglio", "IdOrdineProgressivo")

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

        ' BudgetPagamenti and BudgetVenditeIncassi send the same five columns: DataPagamento,
        ' IDBanca, IdConto, IdData and IdDebito. BudgetVenditeIncassi adds NRrate as a sixth.
        Add_Index("BudgetPagamenti", "DataPagamento")
        Add_Index("BudgetPagamenti", "IDBanca")
        Add_Index("BudgetPagamenti", "IdConto")
        Add_Index("BudgetPagamenti", "IdData")
        Add_Index("BudgetPagamenti", "IdDebito")

        Add_Index("BudgetRiepilogo", "Idprogetto")

        ' The table name BudgetsAttività holds an accented letter. It travels as an ordinary VB
        ' Unicode string with that character intact, and in the ordering it sits among the Budgets
        ' groups.
        Add_Index("BudgetsAttività", "IdContatto")
        Add_Index("BudgetsAttività", "IdConto")
        Add_Index("BudgetsAttività", "Idtipo")

        Add_Index("BudgetsCoFinanziati", "IdContatto")
        Add_Index("BudgetsCoFinanziati", "IdConto")
        Add_Index("BudgetsCoFinanziati", "IdProgetto")

        ' BudgetsCoFinanziatori sends IdContatto and IdProgetto. These are a subset of
        ' BudgetsCoFinanziati above, which also sends IdConto.
        Add_Index("BudgetsCoFinanziatori", "IdContatto")
        Add_Index("BudgetsCoFinanziatori", "IdProgetto")

        ' BudgetsMae is the only Budgets group that sends the date bounds DataInizio and DataFine.
        ' TabellaMae much later sends the same two dates, with datafine in lower case.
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

        ' BudgetVenditeMensili is the only group in the list that sends IdBudget. It also sends
        ' IDPagamento in the same casing as ClientiIncassi.
        Add_Index("BudgetVenditeMensili", "IDBanca")
        Add_Index("BudgetVenditeMensili", "IdBudget")
        Add_Index("BudgetVenditeMensili", "IdConto")
        Add_Index("BudgetVenditeMensili", "IDPagamento")

        ' bustedettaglio and BustePagaIrpef send the key as idbusta, while bustetesta and
        ' BusteTestaPagamento send IdBusta. Each line passes its own spelling literally.
        Add_Index("bustedettaglio", "idbusta")
        Add_Index("bustedettaglio", "IDConto")
        Add_Index("bustedettaglio", "IdProgetto")

        Add_Index("BustePagaIrpef", "idbusta")
        Add_Index("BustePagaIrpef", "idConto")

        ' BustePagaLocoLocalCharges sends no busta key at all, only idConto, idSede and idStato.
        Add_Index("BustePagaLocoLocalCharges", "idConto")
        Add_Index("BustePagaLocoLocalCharges", "idSede")
        Add_Index("BustePagaLocoLocalCharges", "idStato")

        Add_Index("bustetabellacontiutili", "ID")
        Add_Index("bustetabellacontiutili", "IDConto")
        Add_Index("bustetabellacontiutili", "IdProgetto")

        ' bustetesta sends eleven columns, three of them Data-prefixed. Compared with Acquisti it
        ' swaps IdAcquisto for IdBusta and adds DataBusta and DataPagamento. It also lacks
        ' DataTransazione, IDConto, IdContoIva and IdProgettoAdmin, so the count is thirteen minus
        ' five plus three.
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

        ' Unlike AcquistiPagamenti, this group sends IdSedeLocale and no DataReport. It shares
        ' IdBusta with bustetesta.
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

        ' All seven Cambi groups send the bounds Fine and Inizio. All but CambiInfoEuro also send
        ' IdProgetto, IdSede and IdValuta. cambi and CambiDiretti stop there, CambiFissi adds
        ' IdValutaReport, cambistati adds ID, and CambiUic and CambiUn add IsoValuta.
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
        Add_Index("CambiFissi", "IdValutaReport")
        Add_Index("CambiFissi", "Inizio")

        ' CambiInfoEuro sends no Id-prefixed column; Fine, Inizio and IsoValuta are all it passes.
        Add_Index("CambiInfoEuro", "Fine")
        Add_Index("CambiInfoEuro", "Inizio")
        Add_Index("CambiInfoEuro", "IsoValuta")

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

        ' Cespiti sends ten columns, and DataAcquisto is its only date. IdCespite also appears in
        ' CespitiAmmortamenti, CespitiGareOfferte and CespitiOfferte.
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

        ' CespitiConservazione, CespitiProceduraAcquisti and CespitiTipoBene each send only ID,
        ' one call per table.
        Add_Index("CespitiConservazione", "ID")

        ' Chiusa and Importo are the only columns in the Cespiti groups whose names start with
        ' none of Id, Data or Numero.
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

        ' Five Clienti groups send a Fornitore column spelled IDFornitore or IdFornitore. Only
        ' ClientiImpegniProgettiTesta and ClientiRibaEmesse send a Contatto column.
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

        ' ClientiImpegniContatore sends only Anno, in a single call.
        Add_Index("ClientiImpegniContatore", "Anno")

        ' ClientiImpegniProgetti shares IDAttivita, IDConto and IDGeoProvenienza with
        ' ClientiImpegniSpesi. It shares IdTraIva with ClientiImpegniProgettiTesta.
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

        ' ClientiIncassi is the widest Clienti group, with ten columns including the two dates
        ' DataPagamento and DataPagato. ClientiRateIncassi repeats DataPagato, IDBanca, IdDebito,
        ' IdFornitore and the transaction field, and adds IdRata.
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

        Add_Index("ClientiRateIncassi", "DataPagato")
        Add_Index("ClientiRateIncassi", "IDBanca")
        Add_Index("ClientiRateIncassi", "IdDebito")
        Add_Index("ClientiRateIncassi", "IdFornitore")
        Add_Index("ClientiRateIncassi", "IdRata")
        Add_Index("ClientiRateIncassi", "IdTransazione")

        ' IdScadenziario is sent only here and for FornitoriEmettiPagamenti further down.
        Add_Index("ClientiRiba", "IdFornitore")
        Add_Index("ClientiRiba", "IdScadenziario")

        Add_Index("ClientiRibaEmesse", "IdContatto")
        Add_Index("ClientiRibaEmesse", "IdRiba")

        Add_Index("comuni", "IdStato")

        Add_Index("CondizioniPagamento", "IdTipoRimessa")

        ' contatti, contattidaelenco and ContattiSedi sort as one alphabet despite their casing.
        ' They spell the contact column three ways: IdContatto, IDContatto and idContatto.
        Add_Index("contatti", "IdContatto")
        Add_Index("contatti", "IdSede")
        Add_Index("contatti", "IdStato")
        Add_Index("contatti", "IdTipoAnagrafica")

        Add_Index("contattidaelenco", "IDContatto")

        Add_Index("ContattiSedi", "idContatto")
        Add_Index("ContattiSedi", "idSede")

        ' The same table is written as both conti and CONTI across these calls, with the
        ' capitalised form used for IdAreaBil, IdAreaEts, IdGruppiEts and IdQuadro. The strings
        ' reach Add_Index unchanged, so whether both spellings land on one table depends on how
        ' Add_Index and the database compare names. The columns still run in one alphabetical
        ' sequence.
        Add_Index("conti", "ContoReport")
        Add_Index("CONTI", "IdAreaBil")
        Add_Index("CONTI", "IdAreaEts")
        Add_Index("conti", "IdConto")
        Add_Index("conti", "idgruppi")
        Add_Index("CONTI", "IdGruppiEts")
        Add_Index("conti", "IdGruppoCoge")
        Add_Index("conti", "IdMastro")
        Add_Index("conti", "IdProgetto")
        Add_Index("CONTI", "IdQuadro")
        Add_Index("conti", "IdSede")
        Add_Index("conti", "IDTipoConto")
        Add_Index("conti", "IDTitolo")

        ' The small Conti groups send one to three columns each. ContiIrap and ContiOneriStruttura
        ' send only a group field, and ContiDipendenze sends IdConto, IDDipendenza and IDSede.
        Add_Index("ContiBadge", "idConto")

        Add_Index("ContiDipendenze", "IdConto")
        Add_Index("ContiDipendenze", "IDDipendenza")
        Add_Index("ContiDipendenze", "IDSede")

        Add_Index("ContiForfait", "IDconto")

        Add_Index("ContiIrap", "idGruppo")

        Add_Index("ContiOneriStruttura", "IdGruppo")

        Add_Index("ContiTitoli", "idProgetto")
        Add_Index("ContiTitoli", "idTitolo")

        ' IdTipoContributo is also sent for Personale, ProventiPartners, ProventiRicavi and
        ' tipocontributo, and ProjectFlussi sends it as IdTipocontributo.
        Add_Index("contributi", "ID")
        Add_Index("contributi", "IdTipoContributo")

        ' DutyDate is this group's only date column; the other five are Id-prefixed.
        Add_Index("ControlloProceduraAcquisti", "DutyDate")
        Add_Index("ControlloProceduraAcquisti", "IdConto")
        Add_Index("ControlloProceduraAcquisti", "IdFornitore")
        Add_Index("ControlloProceduraAcquisti", "IdProcedura")
        Add_Index("ControlloProceduraAcquisti", "IdSede")
        Add_Index("ControlloProceduraAcquisti", "IdValuta")

        ' IdData is also sent for BudgetPagamenti, BudgetVenditeIncassi and ClientiIncassi, and
        ' idData for the three Proventi groups.
        Add_Index("datereport", "ID")
        Add_Index("datereport", "IdData")

        ' Elencocoordinamenti sends seven columns, three of them idstato-prefixed. The rest are
        ' IdAreaGeo, idDipendenza, idsede and IdSedePrincipale.
        Add_Index("Elencocoordinamenti", "IdAreaGeo")
        Add_Index("Elencocoordinamenti", "idDipendenza")
        Add_Index("Elencocoordinamenti", "idsede")
        Add_Index("Elencocoordinamenti", "IdSedePrincipale")
        Add_Index("Elencocoordinamenti", "idstatoCoordinamento")
        Add_Index("Elencocoordinamenti", "idstatoDipendenza")
        Add_Index("Elencocoordinamenti", "idstatoSede")

        Add_Index("elencosedi", "IdStato")

        Add_Index("ElencoSediBilanci", "Id")

        Add_Index("ElencoSediDipendenze", "idDataInvio")
        Add_Index("ElencoSediDipendenze", "IdDipendenza")
        Add_Index("ElencoSediDipendenze", "IdSede")
        Add_Index("ElencoSediDipendenze", "IdStato")


        ' idFinanziatore is also sent for progetti and progettiarchivio, and IdFinanziatore for
        ' tipi_di_conto.
        Add_Index("finanziatore", "idFinanziatore")
        Add_Index("finanziatore", "idSottoSettore")


        ' Every Fornitori group sends a Fornitore column, and three of the five also send IdDebito
        ' in some casing. FornitoriPagamenti sends exactly the same two columns as
        ' FornitoriAcquistiPagamenti.
        Add_Index("FornitoriAcquisti", "IDFornitore")

        Add_Index("FornitoriAcquistiPagamenti", "IdDebito")
        Add_Index("FornitoriAcquistiPagamenti", "IdFornitore")

        Add_Index("FornitoriDebiti", "IDFornitore")

        Add_Index("FornitoriEmettiPagamenti", "Iddebito")
        Add_Index("FornitoriEmettiPagamenti", "IdFornitore")
        Add_Index("FornitoriEmettiPagamenti", "IdScadenziario")
        Add_Index("FornitoriEmettiPagamenti", "idTransazione")

        Add_Index("FornitoriPagamenti", "IdDebito")
        Add_Index("FornitoriPagamenti", "IdFornitore")

        ' The table name alternates between GruppiCoge and gruppicoge, with the capitalised form
        ' used for IdAreaBil, IDAreaOng, IDBilCee, IDBilETS and IdQuadro. As with conti, the names
        ' are passed as written and the columns stay in one alphabetical run.
        Add_Index("GruppiCoge", "IdAreaBil")
        Add_Index("GruppiCoge", "IDAreaOng")
        Add_Index("GruppiCoge", "IDBilCee")
        Add_Index("GruppiCoge", "IDBilETS")
        Add_Index("gruppicoge", "IdGruppi")
        Add_Index("gruppicoge", "IDGruppo")
        Add_Index("gruppicoge", "IDMacro")
        Add_Index("GruppiCoge", "IdQuadro")
        Add_Index("gruppicoge", "IdSottogruppi")

        ' GruppiCogeRiclCee sends eight columns. GruppiCogeRiclCeeNew keeps four of them,
        ' IdCodice, IDMacro, IDMacroContiCoge and Ordine, and drops IdGroup and the three
        ' IdGruppoC fields. OrdineBilancio sends IDMacroContiCoge and Ordine again.
        Add_Index("GruppiCogeRiclCee", "IdCodice")
        Add_Index("GruppiCogeRiclCee", "IdGroup")
        Add_Index("GruppiCogeRiclCee", "IdGruppoC1")
        Add_Index("GruppiCogeRiclCee", "IdGruppoC2")
        Add_Index("GruppiCogeRiclCee", "IdGruppoC3")
        Add_Index("GruppiCogeRiclCee", "IDMacro")
        Add_Index("GruppiCogeRiclCee", "IDMacroContiCoge")
        Add_Index("GruppiCogeRiclCee", "Ordine")

        Add_Index("GruppiCogeRiclCeeNew", "IdCodice")
        Add_Index("GruppiCogeRiclCeeNew", "IDMacro")
        Add_Index("GruppiCogeRiclCeeNew", "IDMacroContiCoge")
        Add_Index("GruppiCogeRiclCeeNew", "Ordine")

        Add_Index("macroconticoge", "IdMacroEts")

        ' NotaDettaglio and NotaIntestazione share no column. NoteDiDebito sorts after both
        ' because Note follows Nota.
        Add_Index("NotaDettaglio", "IdConto")
        Add_Index("NotaDettaglio", "idProgetto")
        Add_Index("NotaDettaglio", "IdSede")

        Add_Index("NotaIntestazione", "IdContatto")

        Add_Index("NoteDiDebito", "DataTransazione")
        Add_Index("NoteDiDebito", "IDConto")
        Add_Index("NoteDiDebito", "IDContoCp")
        Add_Index("NoteDiDebito", "IDNota")

        Add_Index("OrdineBilancio", "IDMacroContiCoge")
        Add_Index("OrdineBilancio", "Ordine")

        ' OrdineDettaglio, ordineIntestazione and OrdinePiede all send IdOrdine, the same column
        ' name that all three Bolle groups send.
        Add_Index("OrdineDettaglio", "IdOrdine")

        Add_Index("ordineIntestazione", "IdContatto")
        Add_Index("ordineIntestazione", "IdFattura")
        Add_Index("ordineIntestazione", "IdOrdine")
        Add_Index("ordineIntestazione", "IdStato")

        Add_Index("OrdinePiede", "IDConto")
        Add_Index("OrdinePiede", "IdOrdine")

        ' Partitadoppia sends twenty-three columns under two spellings of its name. The
        ' PartitaDoppia spelling carries EtsLocked and the five P-suffixed fields IDAreaBilP,
        ' IDGruppiP, IDMacroP, IDModuloP and IDQuadroP, and partitadoppiaExtra uses the same five
        ' P fields under PartitaDoppiaEXTRA.
        Add_Index("Partitadoppia", "Badge")
        Add_Index("Partitadoppia", "ComodoAutonumberSede")
        Add_Index("Partitadoppia", "DataFattura")
        Add_Index("Partitadoppia", "DataReport")
        Add_Index("Partitadoppia", "DataTransazione")
        Add_Index("PartitaDoppia", "EtsLocked")
        Add_Index("PartitaDoppia", "IDAreaBilP")
        Add_Index("Partitadoppia", "IDContatto")
        Add_Index("Partitadoppia", "IDConto")
        Add_Index("PartitaDoppia", "IDGruppiP")
        Add_Index("Partitadoppia", "idgruppo")
        Add_Index("PartitaDoppia", "IDMacroP")
        Add_Index("PartitaDoppia", "IDModuloP")
        Add_Index("Partitadoppia", "IdProgetto")
        Add_Index("Partitadoppia", "idprogettorendiconto")
        Add_Index("PartitaDoppia", "IDQuadroP")
        Add_Index("Partitadoppia", "IdSede")
        Add_Index("Partitadoppia", "IdSedeAmm")
        Add_Index("Partitadoppia", "IdSedeCompetenza")
        Add_Index("Partitadoppia", "IdSedeLocale")
        Add_Index("Partitadoppia", "IdValuta")
        Add_Index("Partitadoppia", "Loco")
        Add_Index("Partitadoppia", "NumeroTransazione")

        ' PartitadoppiaCoFinanziatori sends two contact fields, IdContattoRendiconto and
        ' IdContattoRimborso. Like partitadoppiaCollegate and PartitaDoppiaRipartizioni, it also
        ' sends NumeroTransazione together with a site column.
        Add_Index("PartitadoppiaCoFinanziatori", "IdContattoRendiconto")
        Add_Index("PartitadoppiaCoFinanziatori", "IdContattoRimborso")
        Add_Index("PartitadoppiaCoFinanziatori", "Idsede")
        Add_Index("PartitadoppiaCoFinanziatori", "IdTransazione")
        Add_Index("PartitadoppiaCoFinanziatori", "NumeroTransazione")

        ' NumeroTransazione and its numbered forms 1 to 3 are sent as four separate calls.
        Add_Index("partitadoppiaCollegate", "IDSede")
        Add_Index("partitadoppiaCollegate", "NumeroTransazione")
        Add_Index("partitadoppiaCollegate", "NumeroTransazione1")
        Add_Index("partitadoppiaCollegate", "NumeroTransazione2")
        Add_Index("partitadoppiaCollegate", "NumeroTransazione3")


        ' PartitaDoppiaDiffCambi and its Eco variant send twelve columns each. The Eco list drops
        ' DataReport and adds IdProgettoAdmin; otherwise the names are the same and in the same
        ' order.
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

        ' partitadoppiaExtra is the longest group, at twenty-four calls. Against Partitadoppia it
        ' lacks EtsLocked and Loco and adds IdOrigine, IdProgettoAdmin and NumeroTransazioneTemp,
        ' so twenty-three minus two plus three gives twenty-four.
        Add_Index("partitadoppiaExtra", "Badge")
        Add_Index("partitadoppiaExtra", "ComodoAutonumberSede")
        Add_Index("partitadoppiaExtra", "DataFattura")
        Add_Index("partitadoppiaExtra", "DataReport")
        Add_Index("partitadoppiaExtra", "DataTransazione")
        Add_Index("PartitaDoppiaEXTRA", "IDAreaBilP")
        Add_Index("partitadoppiaExtra", "IDContatto")
        Add_Index("partitadoppiaExtra", "IDConto")
        Add_Index("PartitaDoppiaEXTRA", "IDGruppiP")
        Add_Index("partitadoppiaExtra", "idgruppo")
        Add_Index("PartitaDoppiaEXTRA", "IDMacroP")
        Add_Index("PartitaDoppiaEXTRA", "IDModuloP")
        Add_Index("partitadoppiaExtra", "IdOrigine")
        Add_Index("partitadoppiaExtra", "IdProgetto")
        Add_Index("partitadoppiaExtra", "IdProgettoAdmin")
        Add_Index("partitadoppiaExtra", "idprogettorendiconto")
        Add_Index("PartitaDoppiaEXTRA", "IDQuadroP")
        Add_Index("partitadoppiaExtra", "IdSede")
        Add_Index("partitadoppiaExtra", "IdSedeAmm")
        Add_Index("partitadoppiaExtra", "IdSedeCompetenza")
        Add_Index("partitadoppiaExtra", "IdSedeLocale")
        Add_Index("partitadoppiaExtra", "IdValuta")
        Add_Index("partitadoppiaExtra", "NumeroTransazione")
        Add_Index("partitadoppiaExtra", "NumeroTransazioneTemp")

        ' partitadoppiaFiFo sends twenty-one columns and no P-suffixed fields. It is the only
        ' group to send IdImpegnoDettaglio and IdSedeCosto. Its IsoValuta is otherwise sent only
        ' for CambiInfoEuro, CambiUic and CambiUn.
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


        ' Four calls pair IdSede and NumeroTransazione each with an Origine counterpart.
        Add_Index("PartitaDoppiaRipartizioni", "IdSede")
        Add_Index("PartitaDoppiaRipartizioni", "IdSedeOrigine")
        Add_Index("PartitaDoppiaRipartizioni", "NumeroTransazione")
        Add_Index("PartitaDoppiaRipartizioni", "NumeroTransazioneOrigine")


        ' PercipientiDettaglio follows the shape of bustedettaglio: its own key plus IDConto and
        ' IdProgetto.
        Add_Index("PercipientiDettaglio", "IDConto")
        Add_Index("PercipientiDettaglio", "IdPercipienti")
        Add_Index("PercipientiDettaglio", "IdProgetto")

        ' Like BustePagaIrpef, this group sends idConto and its own key, and it adds idSede and
        ' NumeroTransazione.
        Add_Index("PercipientiIrpef", "idConto")
        Add_Index("PercipientiIrpef", "idPercipienti")
        Add_Index("PercipientiIrpef", "idSede")
        Add_Index("PercipientiIrpef", "NumeroTransazione")

        ' PercipientiTesta sends twelve columns, four of them Data-prefixed. It also sends
        ' NumeroFattura, which no other group sends.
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

        ' Of the three payment groups sharing the Datapagamento set, this is the only one that
        ' sends IDgruppo. With DataReport and IdPercipienti it reaches ten columns.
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

        ' Personale sends fourteen columns: Anno, five Data-prefixed dates and eight Id-prefixed
        ' keys. PersonaleAcconti and Personaledettagli send only Idpersona, a column no other
        ' group sends.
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

        ' PrevisionaleAnno and PrevisionaleDebiti send the same six columns in the same casing,
        ' including ANNO in capitals.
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

        Add_Index("ProgetiTipoSpesa", "ID")

        ' progetti sends nine columns, five of them starting with IdDat. IdValutaReport is
        ' otherwise sent only for CambiFissi.
        Add_Index("progetti", "ID")
        Add_Index("progetti", "IdDataBilancio")
        Add_Index("progetti", "IdDate")
        Add_Index("progetti", "IdDateEnd")
        Add_Index("progetti", "IdDateProroga")
        Add_Index("progetti", "IdDateStart")
        Add_Index("progetti", "idFinanziatore")
        Add_Index("progetti", "IdSede")
        Add_Index("progetti", "IdValutaReport")

        ' progettiarchivio sends IdProgetto and shares idFinanziatore and IdSede with progetti.
        Add_Index("progettiarchivio", "idFinanziatore")
        Add_Index("progettiarchivio", "IdProgetto")
        Add_Index("progettiarchivio", "IdSede")

        Add_Index("ProgettiDipendenze", "Id")
        Add_Index("ProgettiDipendenze", "IDSede")

        Add_Index("ProgettiReports", "ID")

        Add_Index("ProgettiSedi", "idProgetto")
        Add_Index("ProgettiSedi", "idSede")

        Add_Index("progettiServizi", "IdNatura")
        Add_Index("progettiServizi", "Idprogetto")

        Add_Index("progettitermine", "ID")
        Add_Index("progettitermine", "IdProgettoPrincipale")
        Add_Index("progettitermine", "IDStato")

        Add_Index("ProgettiTermineHq", "IdProgetto")

        Add_Index("ProgettiTitoli", "id")

        ' ProgettiTransfers names its two site columns IdSedeDestino and IdSedeInvio. Transfershq
        ' instead sends IdDestinazione, IdOrigine, IdSede and IdSede1.
        Add_Index("ProgettiTransfers", "Anno")
        Add_Index("ProgettiTransfers", "IdProgetto")
        Add_Index("ProgettiTransfers", "IdSedeDestino")
        Add_Index("ProgettiTransfers", "IdSedeInvio")
        Add_Index("ProgettiTransfers", "IdValuta")


        ' ProjectFlussi sends eight columns, including the bare date Data and IdValuta and
        ' IdValutaOrigine as separate calls.
        Add_Index("ProjectFlussi", "Data")
        Add_Index("ProjectFlussi", "IdConto")
        Add_Index("ProjectFlussi", "IdProgetto")
        Add_Index("ProjectFlussi", "IdSede")
        Add_Index("ProjectFlussi", "IdTipocontributo")
        Add_Index("ProjectFlussi", "idTipoMov")
        Add_Index("ProjectFlussi", "IdValuta")
        Add_Index("ProjectFlussi", "IdValutaOrigine")

        Add_Index("ProjectTipiFlussi", "ID")
        Add_Index("ProjectTipiFlussi", "idGruppi")
        Add_Index("ProjectTipiFlussi", "IdMacro")

        ' All three Proventi groups send IdConto, idData and IdProgetto. ProventiPartners adds
        ' Anno, idSede, IdTipoContributo and idValuta, and ProventiRicavi adds
        ' IdAutonumberOrigine, IdRisorsa and IdTipoContributo.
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

        ' ElencoSediDipendenze above sends these same three columns plus IdDipendenza.
        Add_Index("sede", "idDataInvio")
        Add_Index("sede", "IdSede")
        Add_Index("sede", "IdStato")

        Add_Index("sottosettori", "IdSettore")

        ' Each of the five tabellacontiutili-prefixed groups sends IDConto or IdConto, and all but
        ' TabellaContiUtiliFlag also send ID or id. bustetabellacontiutili earlier adds IdProgetto
        ' to that same pair.
        Add_Index("tabellacontiutili", "ID")
        Add_Index("tabellacontiutili", "IDConto")

        Add_Index("TabellaContiUtiliContributi", "id")
        Add_Index("TabellaContiUtiliContributi", "IDConto")

        Add_Index("TabellaContiUtiliFatture", "ID")
        Add_Index("TabellaContiUtiliFatture", "IDConto")

        Add_Index("TabellaContiUtiliFlag", "IdConto")

        Add_Index("TabellaContiUtiliTransfersHq", "id")
        Add_Index("TabellaContiUtiliTransfersHq", "IDConto")

        ' TabellaMae and TabellaUn send the same five columns: datafine, DataInizio, idconto,
        ' IDprogetto and idtipoconto. TabellaUn adds idValuta as a sixth.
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

        ' Each tipo group sends its own type column. tipi_di_conto also sends IdFinanziatore, and
        ' tipoanagrafica also sends IDConto. tipocontatto and tipocontributo follow with one call
        ' each and no blank line between them.
        Add_Index("tipi_di_conto", "IdFinanziatore")
        Add_Index("tipi_di_conto", "IDTipoConto")

        Add_Index("tipoanagrafica", "IDConto")
        Add_Index("tipoanagrafica", "IdTipoAnagrafica")

        Add_Index("TipoAnagraficaCPartite", "id")

        Add_Index("tipocontatto", "IDTipoContatto")
        Add_Index("tipocontributo", "IdTipoContributo")

        ' Transfershq sends fifteen columns, including IDContoBanca, IDContoDC and IDContoSpese
        ' and the two transaction numbers NumeroTransazione and numerotransazionedc. IdSede1 sorts
        ' between IdSede and IdSedeAmm because the digit 1 sorts ahead of letters.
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

        ' valute and valuteLoco both send Id and IdSede, and valuteLoco adds IdOld. These are the
        ' last pairs Add_Index receives on a run that completes.
        Add_Index("valute", "Id")
        Add_Index("valute", "IdSede")

        Add_Index("valuteLoco", "Id")
        Add_Index("valuteLoco", "IdOld")
        Add_Index("valuteLoco", "IdSede")

    End Sub

End Module
