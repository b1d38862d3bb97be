' Drives index creation from data written into the code itself. AggiungiIndex makes 751 Add_Index
' calls, each fed a table name and a column name through two local strings, with no loop, lookup
' table or parameter involved. The first 725 calls cover 164 table names in case-blind
' alphabetical order, and the last 26 follow that run. Nothing is returned and no state outlives
' the method, so its whole effect is what Add_Index does with each pair, in the order listed.
Partial Module AggiungiKeys

    ''' <summary>
    ''' Requests one index per table and column pair listed below, calling Add_Index once per pair
    ''' with the table name first and the column name second. Each call names a single column, so no
    ''' index here spans more than one column, and no call marks an index as unique or primary. The
    ''' calls run in the order written and this method catches nothing, so an exception thrown by
    ''' Add_Index ends the method and skips every pair after the one that failed.
    ''' </summary>
    Public Sub AggiungiIndex()
        ' t and t1 swap roles from one block to the next. In one block t holds the table and t1
        ' the column; in the next, t1 holds the table and t the column. Each call passes whichever
        ' variable holds the table as its first argument, so a new or edited block must keep the
        ' call's argument order matched to its two assignments, or a column name is passed as the
        ' table name.
        Dim t As String
        ' Both strings start as Nothing and are first assigned in the Acquisti block, before the
        ' first call, so no call ever receives an unassigned value.
        Dim t1 As String

        ' Every block assigns both variables before its call, so no block relies on a value left
        ' by the previous one, and a block can be moved or removed on its own. From here down to
        ' the valuteLoco entries, tables come in alphabetical order ignoring letter case, and each
        ' table's columns sit together; Acquisti gets 13 indexes.
        t = "Acquisti"
        t1 = "DataReport"
        Add_Index(t, t1)

        ' The roles flip here: t1 holds the table and t the column, which is why this call is
        ' Add_Index(t1, t).
        t1 = "Acquisti"
        t = "DataTransazione"
        Add_Index(t1, t)

        ' Acquisti and bustetesta share eight of their requested columns with identical casing:
        ' DataReport, IDContatto, IdProgetto, IdSede, IdSedeAmm, IdSedeLocale, IdValuta and
        ' NumeroTransazione. The method keeps no link between the two lists, so editing one leaves
        ' the other as it is.
        t = "Acquisti"
        t1 = "IdAcquisto"
        Add_Index(t, t1)

        t1 = "Acquisti"
        t = "IDContatto"
        Add_Index(t1, t)

        t = "Acquisti"
        t1 = "IDConto"
        Add_Index(t, t1)

        t1 = "Acquisti"
        t = "IdContoIva"
        Add_Index(t1, t)

        ' IdProgetto and IdProgettoAdmin are two different column names, so each gets its own
        ' index. An index on one is not requested as covering the other.
        t = "Acquisti"
        t1 = "IdProgetto"
        Add_Index(t, t1)

        t1 = "Acquisti"
        t = "IdProgettoAdmin"
        Add_Index(t1, t)

        t = "Acquisti"
        t1 = "IdSede"
        Add_Index(t, t1)

        t1 = "Acquisti"
        t = "IdSedeAmm"
        Add_Index(t1, t)

        t = "Acquisti"
        t1 = "IdSedeLocale"
        Add_Index(t, t1)

        t1 = "Acquisti"
        t = "IdValuta"
        Add_Index(t1, t)

        t = "Acquisti"
        t1 = "NumeroTransazione"
        Add_Index(t, t1)

        ' AcquistiPagamenti gets nine indexes. Its Datapagamento, idprogettorendiconto and
        ' numerotransazione, spelled with exactly this casing, also appear in BusteTestaPagamento
        ' and PercipientiTestaPagamento.
        t1 = "AcquistiPagamenti"
        t = "Datapagamento"
        Add_Index(t1, t)

        t = "AcquistiPagamenti"
        t1 = "DataReport"
        Add_Index(t, t1)

        ' IdAcquisto is requested on both Acquisti and AcquistiPagamenti, so the same column name
        ' produces two separate indexes, one per table.
        t1 = "AcquistiPagamenti"
        t = "IdAcquisto"
        Add_Index(t1, t)

        t = "AcquistiPagamenti"
        t1 = "IDConto"
        Add_Index(t, t1)

        t1 = "AcquistiPagamenti"
        t = "idprogettorendiconto"
        Add_Index(t1, t)

        ' Column names are passed with their letter case exactly as written, and the same column
        ' name appears in different cases across tables (IdSede, idsede, Idsede). This method does
        ' not normalise case.
        t = "AcquistiPagamenti"
        t1 = "idsede"
        Add_Index(t, t1)

        t1 = "AcquistiPagamenti"
        t = "IdSedeAmm"
        Add_Index(t1, t)

        t = "AcquistiPagamenti"
        t1 = "idValuta"
        Add_Index(t, t1)

        t1 = "AcquistiPagamenti"
        t = "numerotransazione"
        Add_Index(t1, t)

        ' AreaBilOng gets two indexes here; a third, on IdAreaEts, is requested near the end of
        ' this method.
        t = "AreaBilOng"
        t1 = "IdConto"
        Add_Index(t, t1)

        ' Within AreaBilOng the columns are not in alphabetical order, since IdConto comes before
        ' IdAreaBil. The call passes only the two names and no position, so the order within a
        ' table is not handed to Add_Index.
        t1 = "AreaBilOng"
        t = "IdAreaBil"
        Add_Index(t1, t)

        ' AreaBilProgetti gets two indexes here; a third, on IdAreaEts, is requested near the end
        ' of this method.
        t = "AreaBilProgetti"
        t1 = "IdAreaBil"
        Add_Index(t, t1)

        t1 = "AreaBilProgetti"
        t = "Idprogetto"
        Add_Index(t1, t)

        ' IdAreaBil is requested on AreaBilOng, AreaBilProgetti and AreeBilanci in a row, again on
        ' GruppiCoge and CONTI near the end, and as idareabil in lower case on
        ' BilancioRiassuntoDettagliato. Each request is a separate index on its own table.
        t = "AreeBilanci"
        t1 = "IdAreaBil"
        Add_Index(t, t1)

        ' IdAreaGeo, IdSede and IdSedePrincipale are the same three column names
        ' Elencocoordinamenti later requests among its seven, where IdSede is spelled idsede.
        t1 = "AreeGeografiche"
        t = "IdAreaGeo"
        Add_Index(t1, t)

        t = "AreeGeografiche"
        t1 = "IdSede"
        Add_Index(t, t1)

        t1 = "AreeGeografiche"
        t = "IdSedePrincipale"
        Add_Index(t1, t)

        ' DataInvio is the only date-named column in the AreeGeografiche group.
        ' ElencoSediDipendenze and sede request idDataInvio instead, which is a different string.
        t = "AreeGeograficheSede"
        t1 = "DataInvio"
        Add_Index(t, t1)

        t1 = "AreeGeograficheSede"
        t = "IdAreaGeo"
        Add_Index(t1, t)

        t = "AreeGeograficheSede"
        t1 = "IdSede"
        Add_Index(t, t1)

        t1 = "AreeStati"
        t = "Idsede"
        Add_Index(t1, t)

        t = "AreeStati"
        t1 = "IdStato"
        Add_Index(t, t1)

        ' banche and BancheSedi are separate names, not case variants. banche gets IDConto and
        ' idProgetto, and BancheSedi gets IDConto, IDProgetto, IDSede and IDValuta, all four with
        ' the upper-case ID prefix.
        t1 = "banche"
        t = "IDConto"
        Add_Index(t1, t)

        t = "banche"
        t1 = "idProgetto"
        Add_Index(t, t1)

        t1 = "BancheSedi"
        t = "IDConto"
        Add_Index(t1, t)

        t = "BancheSedi"
        t1 = "IDProgetto"
        Add_Index(t, t1)

        t1 = "BancheSedi"
        t = "IDSede"
        Add_Index(t1, t)

        t = "BancheSedi"
        t1 = "IDValuta"
        Add_Index(t, t1)

        t1 = "beneficiari"
        t = "idProgetto"
        Add_Index(t1, t)

        ' bilanciomastri requests IdMacro, as ProjectTipiFlussi does later. gruppicoge,
        ' GruppiCogeRiclCee and GruppiCogeRiclCeeNew pass IDMacro with a capital D instead.
        t = "bilanciomastri"
        t1 = "IdMacro"
        Add_Index(t, t1)

        ' The four BilancioRiassunto tables share IDContatto, IdGruppoCoge, idprogettoRendiconto,
        ' IdSedeAmm and idSedeCompetenza. BilancioRiassunto adds IDTipoConto for 6 indexes, the
        ' Dettagliato variant adds idareabil, IdConto and IdValuta for 8, the Mcs variant adds
        ' IDTipoConto and IdValuta for 7, and the McsDettagliato variant adds IdConto and IdValuta
        ' for 7.
        t1 = "BilancioRiassunto"
        t = "IDContatto"
        Add_Index(t1, t)

        t = "BilancioRiassunto"
        t1 = "IdGruppoCoge"
        Add_Index(t, t1)

        t1 = "BilancioRiassunto"
        t = "idprogettoRendiconto"
        Add_Index(t1, t)

        t = "BilancioRiassunto"
        t1 = "IdSedeAmm"
        Add_Index(t, t1)

        t1 = "BilancioRiassunto"
        t = "idSedeCompetenza"
        Add_Index(t1, t)

        t = "BilancioRiassunto"
        t1 = "IDTipoConto"
        Add_Index(t, t1)

        ' These eight columns run alphabetically ignoring case, from idareabil through IdValuta,
        ' with idSedeCompetenza after IdSedeAmm because a comes before c.
        t1 = "BilancioRiassuntoDettagliato"
        t = "idareabil"
        Add_Index(t1, t)

        t = "BilancioRiassuntoDettagliato"
        t1 = "IDContatto"
        Add_Index(t, t1)

        t1 = "BilancioRiassuntoDettagliato"
        t = "IdConto"
        Add_Index(t1, t)

        t = "BilancioRiassuntoDettagliato"
        t1 = "IdGruppoCoge"
        Add_Index(t, t1)

        t1 = "BilancioRiassuntoDettagliato"
        t = "idprogettoRendiconto"
        Add_Index(t1, t)

        t = "BilancioRiassuntoDettagliato"
        t1 = "IdSedeAmm"
        Add_Index(t, t1)

        t1 = "BilancioRiassuntoDettagliato"
        t = "idSedeCompetenza"
        Add_Index(t1, t)

        t = "BilancioRiassuntoDettagliato"
        t1 = "IdValuta"
        Add_Index(t, t1)

        t1 = "BilancioRiassuntoMcs"
        t = "IDContatto"
        Add_Index(t1, t)

        t = "BilancioRiassuntoMcs"
        t1 = "IdGruppoCoge"
        Add_Index(t, t1)

        t1 = "BilancioRiassuntoMcs"
        t = "idprogettoRendiconto"
        Add_Index(t1, t)

        t = "BilancioRiassuntoMcs"
        t1 = "IdSedeAmm"
        Add_Index(t, t1)

        t1 = "BilancioRiassuntoMcs"
        t = "idSedeCompetenza"
        Add_Index(t1, t)

        t = "BilancioRiassuntoMcs"
        t1 = "IDTipoConto"
        Add_Index(t, t1)

        t1 = "BilancioRiassuntoMcs"
        t = "IdValuta"
        Add_Index(t1, t)

        t = "BilancioRiassuntoMcsDettagliato"
        t1 = "IDContatto"
        Add_Index(t, t1)

        t1 = "BilancioRiassuntoMcsDettagliato"
        t = "IdConto"
        Add_Index(t1, t)

        t = "BilancioRiassuntoMcsDettagliato"
        t1 = "IdGruppoCoge"
        Add_Index(t, t1)

        t1 = "BilancioRiassuntoMcsDettagliato"
        t = "idprogettoRendiconto"
        Add_Index(t1, t)

        t = "BilancioRiassuntoMcsDettagliato"
        t1 = "IdSedeAmm"
        Add_Index(t, t1)

        t1 = "BilancioRiassuntoMcsDettagliato"
        t = "idSedeCompetenza"
        Add_Index(t1, t)

        t = "BilancioRiassuntoMcsDettagliato"
        t1 = "IdValuta"
        Add_Index(t, t1)

        ' BolleDettaglio gets nine indexes, BolleIntestazione six and BollePiede five. IdOrdine is
        ' requested on all three, IdFattura on the first two, and the bolla column on all three as
        ' idBolla or Idbolla.
        t1 = "BolleDettaglio"
        t = "IdArticolo"
        Add_Index(t1, t)

        t = "BolleDettaglio"
        t1 = "idBolla"
        Add_Index(t, t1)

        t1 = "BolleDettaglio"
        t = "idConto"
        Add_Index(t1, t)

        t = "BolleDettaglio"
        t1 = "IdFattura"
        Add_Index(t, t1)

        t1 = "BolleDettaglio"
        t = "IdFatturaDettaglio"
        Add_Index(t1, t)

        t = "BolleDettaglio"
        t1 = "idGruppo"
        Add_Index(t, t1)

        t1 = "BolleDettaglio"
        t = "IdOrdine"
        Add_Index(t1, t)

        ' IdOrdine, IdOrdineDettaglio and IdOrdineProgressivo are three distinct columns on
        ' BolleDettaglio, each with its own single-column index, so nothing here requests one
        ' index over any two of them together.
        t = "BolleDettaglio"
        t1 = "IdOrdineDettaglio"
        Add_Index(t, t1)

        t1 = "BolleDettaglio"
        t = "IdOrdineProgressivo"
        Add_Index(t1, t)

        t = "BolleIntestazione"
        t1 = "Idbolla"
        Add_Index(t, t1)

        t1 = "BolleIntestazione"
        t = "IdContatto"
        Add_Index(t1, t)

        t = "BolleIntestazione"
        t1 = "IdFattura"
        Add_Index(t, t1)

        t1 = "BolleIntestazione"
        t = "Idlistino"
        Add_Index(t1, t)

        t = "BolleIntestazione"
        t1 = "IdOrdine"
        Add_Index(t, t1)

        t1 = "BolleIntestazione"
        t = "IdTipoOrdine"
        Add_Index(t1, t)

        t = "BollePiede"
        t1 = "idBolla"
        Add_Index(t, t1)

        t1 = "BollePiede"
        t = "idConto"
        Add_Index(t1, t)

        t = "BollePiede"
        t1 = "idGruppo"
        Add_Index(t, t1)

        t1 = "BollePiede"
        t = "IdOrdine"
        Add_Index(t1, t)

        t = "BollePiede"
        t1 = "idOrdinepiede"
        Add_Index(t, t1)

        ' BudgetPagamenti and BudgetVenditeIncassi request the same five columns with identical
        ' casing: DataPagamento, IDBanca, IdConto, IdData and IdDebito. BudgetVenditeIncassi adds
        ' NRrate as a sixth.
        t1 = "BudgetPagamenti"
        t = "DataPagamento"
        Add_Index(t1, t)

        t = "BudgetPagamenti"
        t1 = "IDBanca"
        Add_Index(t, t1)

        t1 = "BudgetPagamenti"
        t = "IdConto"
        Add_Index(t1, t)

        t = "BudgetPagamenti"
        t1 = "IdData"
        Add_Index(t, t1)

        t1 = "BudgetPagamenti"
        t = "IdDebito"
        Add_Index(t1, t)

        t = "BudgetRiepilogo"
        t1 = "Idprogetto"
        Add_Index(t, t1)

        ' This table name contains a non-ASCII letter. The source file's encoding must keep it
        ' intact, or the string passed to Add_Index changes.
        t1 = "BudgetsAttività"
        t = "IdContatto"
        Add_Index(t1, t)

        t = "BudgetsAttività"
        t1 = "IdConto"
        Add_Index(t, t1)

        t1 = "BudgetsAttività"
        t = "Idtipo"
        Add_Index(t1, t)

        ' BudgetsCoFinanziati and BudgetsCoFinanziatori differ by two letters and are separate
        ' tables. The first gets IdContatto, IdConto and IdProgetto, and the second only
        ' IdContatto and IdProgetto, so a new block must name the intended table exactly.
        t = "BudgetsCoFinanziati"
        t1 = "IdContatto"
        Add_Index(t, t1)

        t1 = "BudgetsCoFinanziati"
        t = "IdConto"
        Add_Index(t1, t)

        t = "BudgetsCoFinanziati"
        t1 = "IdProgetto"
        Add_Index(t, t1)

        t1 = "BudgetsCoFinanziatori"
        t = "IdContatto"
        Add_Index(t1, t)

        t = "BudgetsCoFinanziatori"
        t1 = "IdProgetto"
        Add_Index(t, t1)

        ' BudgetsMae indexes DataFine and DataInizio separately, the same split used for Fine and
        ' Inizio on the Cambi tables and for datafine and DataInizio on TabellaMae and TabellaUn.
        t1 = "BudgetsMae"
        t = "DataFine"
        Add_Index(t1, t)

        t = "BudgetsMae"
        t1 = "DataInizio"
        Add_Index(t, t1)

        t1 = "BudgetsMae"
        t = "IdContatto"
        Add_Index(t1, t)

        t = "BudgetsMae"
        t1 = "IdConto"
        Add_Index(t, t1)

        t1 = "BudgetsMae"
        t = "IdProgetto"
        Add_Index(t1, t)

        t = "BudgetsMae"
        t1 = "IdValuta"
        Add_Index(t, t1)

        t1 = "BudgetVenditeIncassi"
        t = "DataPagamento"
        Add_Index(t1, t)

        t = "BudgetVenditeIncassi"
        t1 = "IDBanca"
        Add_Index(t, t1)

        t1 = "BudgetVenditeIncassi"
        t = "IdConto"
        Add_Index(t1, t)

        t = "BudgetVenditeIncassi"
        t1 = "IdData"
        Add_Index(t, t1)

        t1 = "BudgetVenditeIncassi"
        t = "IdDebito"
        Add_Index(t1, t)

        t = "BudgetVenditeIncassi"
        t1 = "NRrate"
        Add_Index(t, t1)

        ' BudgetVenditeMensili shares IDBanca and IdConto with BudgetVenditeIncassi but adds
        ' IdBudget and IDPagamento. ClientiIncassi later passes IDPagamento with the same casing.
        t1 = "BudgetVenditeMensili"
        t = "IDBanca"
        Add_Index(t1, t)

        t = "BudgetVenditeMensili"
        t1 = "IdBudget"
        Add_Index(t, t1)

        t1 = "BudgetVenditeMensili"
        t = "IdConto"
        Add_Index(t1, t)

        t = "BudgetVenditeMensili"
        t1 = "IDPagamento"
        Add_Index(t, t1)

        ' The busta column has two spellings here: idbusta on bustedettaglio and BustePagaIrpef,
        ' and IdBusta on bustetesta and BusteTestaPagamento.
        t1 = "bustedettaglio"
        t = "idbusta"
        Add_Index(t1, t)

        t = "bustedettaglio"
        t1 = "IDConto"
        Add_Index(t, t1)

        t1 = "bustedettaglio"
        t = "IdProgetto"
        Add_Index(t1, t)

        t = "BustePagaIrpef"
        t1 = "idbusta"
        Add_Index(t, t1)

        t1 = "BustePagaIrpef"
        t = "idConto"
        Add_Index(t1, t)

        ' All three columns of BustePagaLocoLocalCharges use the lower-case id prefix. Its
        ' neighbour BustePagaIrpef shares only idConto with it.
        t = "BustePagaLocoLocalCharges"
        t1 = "idConto"
        Add_Index(t, t1)

        t1 = "BustePagaLocoLocalCharges"
        t = "idSede"
        Add_Index(t1, t)

        t = "BustePagaLocoLocalCharges"
        t1 = "idStato"
        Add_Index(t, t1)

        ' An index on the ID column is requested the same way as for any other column. The call
        ' carries only the two names, so nothing here distinguishes it from an ordinary index.
        t1 = "bustetabellacontiutili"
        t = "ID"
        Add_Index(t1, t)

        t = "bustetabellacontiutili"
        t1 = "IDConto"
        Add_Index(t, t1)

        t1 = "bustetabellacontiutili"
        t = "IdProgetto"
        Add_Index(t1, t)

        ' bustetesta gets 11 indexes, three of them on columns whose names begin with Data:
        ' DataBusta, DataPagamento and DataReport.
        t = "bustetesta"
        t1 = "DataBusta"
        Add_Index(t, t1)

        t1 = "bustetesta"
        t = "DataPagamento"
        Add_Index(t1, t)

        t = "bustetesta"
        t1 = "DataReport"
        Add_Index(t, t1)

        t1 = "bustetesta"
        t = "IdBusta"
        Add_Index(t1, t)

        t = "bustetesta"
        t1 = "IDContatto"
        Add_Index(t, t1)

        t1 = "bustetesta"
        t = "IdProgetto"
        Add_Index(t1, t)

        t = "bustetesta"
        t1 = "IdSede"
        Add_Index(t, t1)

        t1 = "bustetesta"
        t = "IdSedeAmm"
        Add_Index(t1, t)

        t = "bustetesta"
        t1 = "IdSedeLocale"
        Add_Index(t, t1)

        t1 = "bustetesta"
        t = "IdValuta"
        Add_Index(t1, t)

        t = "bustetesta"
        t1 = "NumeroTransazione"
        Add_Index(t, t1)

        ' BusteTestaPagamento gets nine indexes, like AcquistiPagamenti. Unlike that table it has
        ' IdBusta and IdSedeLocale, and it lacks DataReport and IdAcquisto.
        t1 = "BusteTestaPagamento"
        t = "Datapagamento"
        Add_Index(t1, t)

        t = "BusteTestaPagamento"
        t1 = "IdBusta"
        Add_Index(t, t1)

        t1 = "BusteTestaPagamento"
        t = "IDConto"
        Add_Index(t1, t)

        t = "BusteTestaPagamento"
        t1 = "idprogettorendiconto"
        Add_Index(t, t1)

        t1 = "BusteTestaPagamento"
        t = "idsede"
        Add_Index(t1, t)

        t = "BusteTestaPagamento"
        t1 = "IdSedeAmm"
        Add_Index(t, t1)

        t1 = "BusteTestaPagamento"
        t = "IdSedeLocale"
        Add_Index(t1, t)

        t = "BusteTestaPagamento"
        t1 = "idValuta"
        Add_Index(t, t1)

        t1 = "BusteTestaPagamento"
        t = "numerotransazione"
        Add_Index(t1, t)

        ' CalcoloForfait writes its idconto column in all lower case, as TabellaMae and TabellaUn
        ' do later. Elsewhere the same name appears as IdConto, IDConto, idConto or IDconto.
        t = "CalcoloForfait"
        t1 = "DataTransazione"
        Add_Index(t, t1)

        t1 = "CalcoloForfait"
        t = "idconto"
        Add_Index(t1, t)

        t = "CalcoloForfait"
        t1 = "idProgetto"
        Add_Index(t, t1)

        ' cambi and the Cambi tables that follow each get separate single-column indexes on Inizio
        ' and on Fine, not one index covering both. For example, cambi gets five indexes, two of
        ' them for these two columns.
        t1 = "cambi"
        t = "Fine"
        Add_Index(t1, t)

        t = "cambi"
        t1 = "IdProgetto"
        Add_Index(t, t1)

        t1 = "cambi"
        t = "IdSede"
        Add_Index(t1, t)

        t = "cambi"
        t1 = "IdValuta"
        Add_Index(t, t1)

        t1 = "cambi"
        t = "Inizio"
        Add_Index(t1, t)

        ' CambiDiretti repeats cambi's five columns. CambiFissi adds IdValutaReport, cambistati
        ' adds ID, and CambiUic and CambiUn each add IsoValuta, giving six indexes apiece.
        ' CambiInfoEuro has only Fine, Inizio and IsoValuta.
        t = "CambiDiretti"
        t1 = "Fine"
        Add_Index(t, t1)

        t1 = "CambiDiretti"
        t = "IdProgetto"
        Add_Index(t1, t)

        t = "CambiDiretti"
        t1 = "IdSede"
        Add_Index(t, t1)

        t1 = "CambiDiretti"
        t = "IdValuta"
        Add_Index(t1, t)

        t = "CambiDiretti"
        t1 = "Inizio"
        Add_Index(t, t1)

        t1 = "CambiFissi"
        t = "Fine"
        Add_Index(t1, t)

        t = "CambiFissi"
        t1 = "IdProgetto"
        Add_Index(t, t1)

        t1 = "CambiFissi"
        t = "IdSede"
        Add_Index(t1, t)

        t = "CambiFissi"
        t1 = "IdValuta"
        Add_Index(t, t1)

        t1 = "CambiFissi"
        t = "IdValutaReport"
        Add_Index(t1, t)

        t = "CambiFissi"
        t1 = "Inizio"
        Add_Index(t, t1)

        t1 = "CambiInfoEuro"
        t = "Fine"
        Add_Index(t1, t)

        t = "CambiInfoEuro"
        t1 = "Inizio"
        Add_Index(t, t1)

        t1 = "CambiInfoEuro"
        t = "IsoValuta"
        Add_Index(t1, t)

        t = "cambistati"
        t1 = "Fine"
        Add_Index(t, t1)

        t1 = "cambistati"
        t = "ID"
        Add_Index(t1, t)

        t = "cambistati"
        t1 = "IdProgetto"
        Add_Index(t, t1)

        t1 = "cambistati"
        t = "IdSede"
        Add_Index(t1, t)

        t = "cambistati"
        t1 = "IdValuta"
        Add_Index(t, t1)

        t1 = "cambistati"
        t = "Inizio"
        Add_Index(t1, t)

        t = "CambiUic"
        t1 = "Fine"
        Add_Index(t, t1)

        t1 = "CambiUic"
        t = "IdProgetto"
        Add_Index(t1, t)

        t = "CambiUic"
        t1 = "IdSede"
        Add_Index(t, t1)

        t1 = "CambiUic"
        t = "IdValuta"
        Add_Index(t1, t)

        t = "CambiUic"
        t1 = "Inizio"
        Add_Index(t, t1)

        t1 = "CambiUic"
        t = "IsoValuta"
        Add_Index(t1, t)

        t = "CambiUn"
        t1 = "Fine"
        Add_Index(t, t1)

        t1 = "CambiUn"
        t = "IdProgetto"
        Add_Index(t1, t)

        t = "CambiUn"
        t1 = "IdSede"
        Add_Index(t, t1)

        t1 = "CambiUn"
        t = "IdValuta"
        Add_Index(t1, t)

        t = "CambiUn"
        t1 = "Inizio"
        Add_Index(t, t1)

        t1 = "CambiUn"
        t = "IsoValuta"
        Add_Index(t1, t)

        ' Cespiti gets ten indexes and CespitiAmmortamenti five. Every CespitiAmmortamenti column
        ' except DataTransazione is also requested on Cespiti, which uses DataAcquisto as its only
        ' date-named column.
        t = "Cespiti"
        t1 = "DataAcquisto"
        Add_Index(t, t1)

        t1 = "Cespiti"
        t = "IdCespite"
        Add_Index(t1, t)

        t = "Cespiti"
        t1 = "IDContatto"
        Add_Index(t, t1)

        t1 = "Cespiti"
        t = "IDConto"
        Add_Index(t1, t)

        t = "Cespiti"
        t1 = "IdField"
        Add_Index(t, t1)

        t1 = "Cespiti"
        t = "IdOrigine"
        Add_Index(t1, t)

        t = "Cespiti"
        t1 = "IdProgetto"
        Add_Index(t, t1)

        t1 = "Cespiti"
        t = "IdSede"
        Add_Index(t1, t)

        t = "Cespiti"
        t1 = "IdSedeCompetenza"
        Add_Index(t, t1)

        t1 = "Cespiti"
        t = "NumeroTransazione"
        Add_Index(t1, t)

        t = "CespitiAmmortamenti"
        t1 = "DataTransazione"
        Add_Index(t, t1)

        t1 = "CespitiAmmortamenti"
        t = "IdCespite"
        Add_Index(t1, t)

        t = "CespitiAmmortamenti"
        t1 = "IdProgetto"
        Add_Index(t, t1)

        t1 = "CespitiAmmortamenti"
        t = "IdSede"
        Add_Index(t1, t)

        t = "CespitiAmmortamenti"
        t1 = "NumeroTransazione"
        Add_Index(t, t1)

        ' CespitiConservazione, CespitiProceduraAcquisti and CespitiTipoBene each get a single
        ' index, on ID.
        t1 = "CespitiConservazione"
        t = "ID"
        Add_Index(t1, t)

        ' CespitiGareOfferte includes Chiusa and Importo, which are neither id nor date columns,
        ' and each is requested exactly like the others. It shares IdCespite, IdTipoOfferta and
        ' IdValuta with CespitiOfferte.
        t = "CespitiGareOfferte"
        t1 = "Chiusa"
        Add_Index(t, t1)

        t1 = "CespitiGareOfferte"
        t = "DataAvvio"
        Add_Index(t1, t)

        t = "CespitiGareOfferte"
        t1 = "DataFine"
        Add_Index(t, t1)

        t1 = "CespitiGareOfferte"
        t = "IdCespite"
        Add_Index(t1, t)

        t = "CespitiGareOfferte"
        t1 = "IdTipoOfferta"
        Add_Index(t, t1)

        t1 = "CespitiGareOfferte"
        t = "IdValuta"
        Add_Index(t1, t)

        t = "CespitiGareOfferte"
        t1 = "Importo"
        Add_Index(t, t1)

        t1 = "CespitiOfferte"
        t = "DataApprovazione"
        Add_Index(t1, t)

        t = "CespitiOfferte"
        t1 = "DataOfferta"
        Add_Index(t, t1)

        t1 = "CespitiOfferte"
        t = "IdCespite"
        Add_Index(t1, t)

        t = "CespitiOfferte"
        t1 = "IDContatto"
        Add_Index(t, t1)

        t1 = "CespitiOfferte"
        t = "IdTipoOfferta"
        Add_Index(t1, t)

        t = "CespitiOfferte"
        t1 = "IdValuta"
        Add_Index(t, t1)

        t1 = "CespitiProceduraAcquisti"
        t = "ID"
        Add_Index(t1, t)

        t = "CespitiTipoBene"
        t1 = "ID"
        Add_Index(t, t1)

        ' ClientiCrediti passes IDFornitore, while ClientiFattureAnticipate, ClientiIncassi,
        ' ClientiRateIncassi and ClientiRiba pass IdFornitore. The two spellings reach Add_Index
        ' as different strings.
        t1 = "ClientiCrediti"
        t = "DataEmissione"
        Add_Index(t1, t)

        t = "ClientiCrediti"
        t1 = "DataRegistrazione"
        Add_Index(t, t1)

        t1 = "ClientiCrediti"
        t = "IDBanca"
        Add_Index(t1, t)

        t = "ClientiCrediti"
        t1 = "IDFornitore"
        Add_Index(t, t1)

        t1 = "ClientiCrediti"
        t = "IdPagamento"
        Add_Index(t1, t)

        t = "ClientiCrediti"
        t1 = "idProgettoRendiconto"
        Add_Index(t, t1)

        t1 = "ClientiCrediti"
        t = "idsede"
        Add_Index(t1, t)

        t = "ClientiCrediti"
        t1 = "idTransazione"
        Add_Index(t, t1)

        t1 = "ClientiFattureAnticipate"
        t = "dataDistinta"
        Add_Index(t1, t)

        t = "ClientiFattureAnticipate"
        t1 = "IdFornitore"
        Add_Index(t, t1)

        t1 = "ClientiFattureAnticipate"
        t = "NumeroDistinta"
        Add_Index(t1, t)

        t = "ClientiImpegniContatore"
        t1 = "Anno"
        Add_Index(t, t1)

        ' ClientiImpegniProgetti and ClientiImpegniSpesi share IDAttivita, IDConto and
        ' IDGeoProvenienza. FornitoriImpegniProgetti later requests the same three, together with
        ' IDImpegno.
        t1 = "ClientiImpegniProgetti"
        t = "DataScadenza"
        Add_Index(t1, t)

        t = "ClientiImpegniProgetti"
        t1 = "IDAttivita"
        Add_Index(t, t1)

        t1 = "ClientiImpegniProgetti"
        t = "IDConto"
        Add_Index(t1, t)

        t = "ClientiImpegniProgetti"
        t1 = "IDGeoProvenienza"
        Add_Index(t, t1)

        t1 = "ClientiImpegniProgetti"
        t = "IDSede"
        Add_Index(t1, t)

        t = "ClientiImpegniProgetti"
        t1 = "IdTraIva"
        Add_Index(t, t1)

        t1 = "ClientiImpegniProgetti"
        t = "Numerotransazione"
        Add_Index(t1, t)

        ' ClientiImpegniProgettiTesta shares IdTraIva with ClientiImpegniProgetti, and
        ' IdPagamento, in the same casing, with ClientiCrediti.
        t = "ClientiImpegniProgettiTesta"
        t1 = "DataContratto"
        Add_Index(t, t1)

        t1 = "ClientiImpegniProgettiTesta"
        t = "IDContatto"
        Add_Index(t1, t)

        t = "ClientiImpegniProgettiTesta"
        t1 = "IdPagamento"
        Add_Index(t, t1)

        t1 = "ClientiImpegniProgettiTesta"
        t = "IdTraIva"
        Add_Index(t1, t)

        t = "ClientiImpegniSpesi"
        t1 = "DataAcquisto"
        Add_Index(t, t1)

        t1 = "ClientiImpegniSpesi"
        t = "IDAttivita"
        Add_Index(t1, t)

        t = "ClientiImpegniSpesi"
        t1 = "IDConto"
        Add_Index(t, t1)

        t1 = "ClientiImpegniSpesi"
        t = "IDGeoProvenienza"
        Add_Index(t1, t)

        t = "ClientiImpegniSpesi"
        t1 = "IDTransazione"
        Add_Index(t, t1)

        t1 = "ClientiImpegniSpesi"
        t = "IdValuta"
        Add_Index(t1, t)

        ' ClientiIncassi gets ten indexes, two of them on DataPagamento and DataPagato, which are
        ' separate names. ClientiRateIncassi requests DataPagato only.
        t = "ClientiIncassi"
        t1 = "DataPagamento"
        Add_Index(t, t1)

        t1 = "ClientiIncassi"
        t = "DataPagato"
        Add_Index(t1, t)

        t = "ClientiIncassi"
        t1 = "IDBanca"
        Add_Index(t, t1)

        t1 = "ClientiIncassi"
        t = "IdData"
        Add_Index(t1, t)

        t = "ClientiIncassi"
        t1 = "IdDebito"
        Add_Index(t, t1)

        t1 = "ClientiIncassi"
        t = "IdFornitore"
        Add_Index(t1, t)

        t = "ClientiIncassi"
        t1 = "IDPagamento"
        Add_Index(t, t1)

        t1 = "ClientiIncassi"
        t = "idprogettoRendiconto"
        Add_Index(t1, t)

        t = "ClientiIncassi"
        t1 = "idsede"
        Add_Index(t, t1)

        t1 = "ClientiIncassi"
        t = "idTransazione"
        Add_Index(t1, t)

        t = "ClientiRateIncassi"
        t1 = "DataPagato"
        Add_Index(t, t1)

        t1 = "ClientiRateIncassi"
        t = "IDBanca"
        Add_Index(t1, t)

        t = "ClientiRateIncassi"
        t1 = "IdDebito"
        Add_Index(t, t1)

        t1 = "ClientiRateIncassi"
        t = "IdFornitore"
        Add_Index(t1, t)

        t = "ClientiRateIncassi"
        t1 = "IdRata"
        Add_Index(t, t1)

        t1 = "ClientiRateIncassi"
        t = "IdTransazione"
        Add_Index(t1, t)

        ' ClientiRiba and FornitoriEmettiPagamenti both request IdScadenziario with identical
        ' casing, each as its own index.
        t = "ClientiRiba"
        t1 = "IdFornitore"
        Add_Index(t, t1)

        t1 = "ClientiRiba"
        t = "IdScadenziario"
        Add_Index(t1, t)

        t = "ClientiRibaEmesse"
        t1 = "IdContatto"
        Add_Index(t, t1)

        t1 = "ClientiRibaEmesse"
        t = "IdRiba"
        Add_Index(t1, t)

        ' comuni, CondizioniPagamento and contattidaelenco each get one index. comuni and contatti
        ' both request IdStato.
        t = "comuni"
        t1 = "IdStato"
        Add_Index(t, t1)

        t1 = "CondizioniPagamento"
        t = "IdTipoRimessa"
        Add_Index(t1, t)

        ' contatti requests IdContatto, contattidaelenco requests IDContatto, and ContattiSedi
        ' requests idContatto: three casings of one name on three neighbouring tables.
        t = "contatti"
        t1 = "IdContatto"
        Add_Index(t, t1)

        t1 = "contatti"
        t = "IdSede"
        Add_Index(t1, t)

        t = "contatti"
        t1 = "IdStato"
        Add_Index(t, t1)

        t1 = "contatti"
        t = "IdTipoAnagrafica"
        Add_Index(t1, t)

        t = "contattidaelenco"
        t1 = "IDContatto"
        Add_Index(t, t1)

        t1 = "ContattiSedi"
        t = "idContatto"
        Add_Index(t1, t)

        t = "ContattiSedi"
        t1 = "idSede"
        Add_Index(t, t1)

        ' conti gets nine indexes in this block. Four more are requested near the end of this
        ' method under the name CONTI, which differs only in letter case.
        t1 = "conti"
        t = "ContoReport"
        Add_Index(t1, t)

        t = "conti"
        t1 = "IdConto"
        Add_Index(t, t1)

        t1 = "conti"
        t = "idgruppi"
        Add_Index(t1, t)

        t = "conti"
        t1 = "IdGruppoCoge"
        Add_Index(t, t1)

        t1 = "conti"
        t = "IdMastro"
        Add_Index(t1, t)

        t = "conti"
        t1 = "IdProgetto"
        Add_Index(t, t1)

        t1 = "conti"
        t = "IdSede"
        Add_Index(t1, t)

        t = "conti"
        t1 = "IDTipoConto"
        Add_Index(t, t1)

        t1 = "conti"
        t = "IDTitolo"
        Add_Index(t1, t)

        ' ContiBadge, ContiForfait, ContiIrap and ContiOneriStruttura each get one index.
        ' ContiIrap's idGruppo and ContiOneriStruttura's IdGruppo differ only in case.
        t = "ContiBadge"
        t1 = "idConto"
        Add_Index(t, t1)

        t1 = "ContiDipendenze"
        t = "IdConto"
        Add_Index(t1, t)

        t = "ContiDipendenze"
        t1 = "IDDipendenza"
        Add_Index(t, t1)

        t1 = "ContiDipendenze"
        t = "IDSede"
        Add_Index(t1, t)

        t = "ContiForfait"
        t1 = "IDconto"
        Add_Index(t, t1)

        t1 = "ContiIrap"
        t = "idGruppo"
        Add_Index(t1, t)

        t = "ContiOneriStruttura"
        t1 = "IdGruppo"
        Add_Index(t, t1)

        t1 = "ContiTitoli"
        t = "idProgetto"
        Add_Index(t1, t)

        t = "ContiTitoli"
        t1 = "idTitolo"
        Add_Index(t, t1)

        ' contributi passes IdTipoContributo, the same string tipocontributo, Personale,
        ' ProventiPartners and ProventiRicavi pass. ProjectFlussi passes IdTipocontributo with a
        ' lower-case c.
        t1 = "contributi"
        t = "ID"
        Add_Index(t1, t)

        t = "contributi"
        t1 = "IdTipoContributo"
        Add_Index(t, t1)

        ' ControlloProceduraAcquisti gets six indexes, and its IdProcedura column is requested on
        ' no other table in this method.
        t1 = "ControlloProceduraAcquisti"
        t = "DutyDate"
        Add_Index(t1, t)

        t = "ControlloProceduraAcquisti"
        t1 = "IdConto"
        Add_Index(t, t1)

        t1 = "ControlloProceduraAcquisti"
        t = "IdFornitore"
        Add_Index(t1, t)

        t = "ControlloProceduraAcquisti"
        t1 = "IdProcedura"
        Add_Index(t, t1)

        t1 = "ControlloProceduraAcquisti"
        t = "IdSede"
        Add_Index(t1, t)

        t = "ControlloProceduraAcquisti"
        t1 = "IdValuta"
        Add_Index(t, t1)

        ' datereport requests ID and IdData. IdData also appears on BudgetPagamenti,
        ' BudgetVenditeIncassi and ClientiIncassi, and idData on the three Proventi tables.
        t1 = "datereport"
        t = "ID"
        Add_Index(t1, t)

        t = "datereport"
        t1 = "IdData"
        Add_Index(t, t1)

        t1 = "DonatoreCategoria"
        t = "idCategoria"
        Add_Index(t1, t)

        t = "DonatoreCategoria"
        t1 = "idDonatore"
        Add_Index(t, t1)

        ' Donatori gets nine indexes, and its columns are not strictly alphabetical:
        ' idTipoContatto comes before idorigine, idsettore, idSottotipo and idStato.
        t1 = "Donatori"
        t = "DataInizio"
        Add_Index(t1, t)

        t = "Donatori"
        t1 = "idArea"
        Add_Index(t, t1)

        t1 = "Donatori"
        t = "idcampagna"
        Add_Index(t1, t)

        t = "Donatori"
        t1 = "idContatto"
        Add_Index(t, t1)

        t1 = "Donatori"
        t = "idTipoContatto"
        Add_Index(t1, t)

        t = "Donatori"
        t1 = "idorigine"
        Add_Index(t, t1)

        t1 = "Donatori"
        t = "idsettore"
        Add_Index(t1, t)

        t = "Donatori"
        t1 = "idSottotipo"
        Add_Index(t, t1)

        t1 = "Donatori"
        t = "idStato"
        Add_Index(t1, t)

        ' DonatoriaAreeTipi and DonazioniAreeTipi each request idTipo only. The two table names
        ' differ and each gets its own block.
        t = "DonatoriaAreeTipi"
        t1 = "idTipo"
        Add_Index(t, t1)

        t1 = "donatoriClassificazioneInteressi"
        t = "IdAreaInteresse"
        Add_Index(t1, t)

        t = "donatoriClassificazioneInteressi"
        t1 = "IdContatto"
        Add_Index(t, t1)

        t1 = "donatoriClassificazioneInteressi"
        t = "IdTipoInteresse"
        Add_Index(t1, t)

        t = "DonatoriDettagliInteresse"
        t1 = "idDonatore"
        Add_Index(t, t1)

        t1 = "DonatoriDettagliInteresse"
        t = "idTipo"
        Add_Index(t1, t)

        t = "DonatoriFlags"
        t1 = "IdDonatore"
        Add_Index(t, t1)

        t1 = "DonatoriFlags"
        t = "IdFlag"
        Add_Index(t1, t)

        t = "DonatoriMailing"
        t1 = "idContatto"
        Add_Index(t, t1)

        ' Id is written with a lower-case d here and on ElencoSediBilanci, ProgettiDipendenze,
        ' valute and valuteLoco. The other single id columns in this method are passed as ID or
        ' id.
        t1 = "DonatoriTipoAcesso"
        t = "Id"
        Add_Index(t1, t)

        ' Donazioni gets four indexes. Three of them, DataInizio, idArea and idStato, are also
        ' requested on DonazioniAperte, which does not request idContatto.
        t = "Donazioni"
        t1 = "DataInizio"
        Add_Index(t, t1)

        t1 = "Donazioni"
        t = "idArea"
        Add_Index(t1, t)

        t = "Donazioni"
        t1 = "idContatto"
        Add_Index(t, t1)

        t1 = "Donazioni"
        t = "idStato"
        Add_Index(t1, t)

        ' DonazioniAperte gets 16 indexes, three of them on names beginning idConto: idConto,
        ' idContoPartner and idContoSad. idContoPartner is also requested on DonazioniIncassi.
        t = "DonazioniAperte"
        t1 = "DataInizio"
        Add_Index(t, t1)

        t1 = "DonazioniAperte"
        t = "DataSospensione"
        Add_Index(t1, t)

        t = "DonazioniAperte"
        t1 = "idArea"
        Add_Index(t, t1)

        t1 = "DonazioniAperte"
        t = "idBeneficiario"
        Add_Index(t1, t)

        t = "DonazioniAperte"
        t1 = "idConto"
        Add_Index(t, t1)

        t1 = "DonazioniAperte"
        t = "idContoPartner"
        Add_Index(t1, t)

        t = "DonazioniAperte"
        t1 = "idContoSad"
        Add_Index(t, t1)

        t1 = "DonazioniAperte"
        t = "idCorrispondente"
        Add_Index(t1, t)

        t = "DonazioniAperte"
        t1 = "idDestinatario"
        Add_Index(t, t1)

        t1 = "DonazioniAperte"
        t = "idPeriodo"
        Add_Index(t1, t)

        t = "DonazioniAperte"
        t1 = "idprogetto"
        Add_Index(t, t1)

        t1 = "DonazioniAperte"
        t = "idReferente"
        Add_Index(t1, t)

        t = "DonazioniAperte"
        t1 = "idSettore"
        Add_Index(t, t1)

        t1 = "DonazioniAperte"
        t = "idSottotipo"
        Add_Index(t1, t)

        t = "DonazioniAperte"
        t1 = "idSponsor"
        Add_Index(t, t1)

        t1 = "DonazioniAperte"
        t = "idStato"
        Add_Index(t1, t)

        t = "DonazioniAreeTipi"
        t1 = "idTipo"
        Add_Index(t, t1)

        t1 = "DonazioniBeneficiari"
        t = "IdContatto"
        Add_Index(t1, t)

        ' DonazioniDettagli gets seven indexes. idcampagna and idorigine are all lower case here
        ' and on Donatori, while this table's idSettore differs in case from idsettore on
        ' Donatori.
        t = "DonazioniDettagli"
        t1 = "DataCampagna"
        Add_Index(t, t1)

        t1 = "DonazioniDettagli"
        t = "idcampagna"
        Add_Index(t1, t)

        t = "DonazioniDettagli"
        t1 = "idControparte"
        Add_Index(t, t1)

        t1 = "DonazioniDettagli"
        t = "idDonazione"
        Add_Index(t1, t)

        t = "DonazioniDettagli"
        t1 = "idorigine"
        Add_Index(t, t1)

        t1 = "DonazioniDettagli"
        t = "idSettore"
        Add_Index(t1, t)

        t = "DonazioniDettagli"
        t1 = "idSottotipo"
        Add_Index(t, t1)

        ' DonazioniIncassi gets 19 indexes in total. DataFine and DataDonazione come after the
        ' alphabetical run of its other columns.
        t1 = "DonazioniIncassi"
        t = "DataInizio"
        Add_Index(t1, t)

        t = "DonazioniIncassi"
        t1 = "DataReport"
        Add_Index(t, t1)

        t1 = "DonazioniIncassi"
        t = "IdBeneficiario"
        Add_Index(t1, t)

        t = "DonazioniIncassi"
        t1 = "idContatto"
        Add_Index(t, t1)

        t1 = "DonazioniIncassi"
        t = "idConto"
        Add_Index(t1, t)

        t = "DonazioniIncassi"
        t1 = "idContoCp"
        Add_Index(t, t1)

        t1 = "DonazioniIncassi"
        t = "idContoOng"
        Add_Index(t1, t)

        t = "DonazioniIncassi"
        t1 = "idContoPartner"
        Add_Index(t, t1)

        ' iddonatore is lower case here and on DonazioniSponsorizzazioni. DonatoreCategoria and
        ' DonatoriDettagliInteresse pass idDonatore, and DonatoriFlags passes IdDonatore.
        t1 = "DonazioniIncassi"
        t = "iddonatore"
        Add_Index(t1, t)

        t = "DonazioniIncassi"
        t1 = "idDonazione"
        Add_Index(t, t1)

        t1 = "DonazioniIncassi"
        t = "idDonazioneRicevuta"
        Add_Index(t1, t)

        t = "DonazioniIncassi"
        t1 = "idOrigeCompensazione"
        Add_Index(t, t1)

        t1 = "DonazioniIncassi"
        t = "idperiodo"
        Add_Index(t1, t)

        t = "DonazioniIncassi"
        t1 = "idProgetto"
        Add_Index(t, t1)

        t1 = "DonazioniIncassi"
        t = "idsedeAmm"
        Add_Index(t1, t)

        t = "DonazioniIncassi"
        t1 = "idsedecompetenza"
        Add_Index(t, t1)

        t1 = "DonazioniIncassi"
        t = "idValuta"
        Add_Index(t1, t)

        t = "DonazioniIncassi"
        t1 = "DataFine"
        Add_Index(t, t1)

        t1 = "DonazioniIncassi"
        t = "DataDonazione"
        Add_Index(t1, t)

        ' IdSede, DataFine, DataTransferimento and IdConto come after the alphabetical run of this
        ' table's other columns.
        t = "DonazioniInviate"
        t1 = "idBanca"
        Add_Index(t, t1)

        t1 = "DonazioniInviate"
        t = "idContatto"
        Add_Index(t1, t)

        t = "DonazioniInviate"
        t1 = "idCorrispondente"
        Add_Index(t, t1)

        t1 = "DonazioniInviate"
        t = "idDistinta"
        Add_Index(t1, t)

        t = "DonazioniInviate"
        t1 = "idDonazione"
        Add_Index(t, t1)

        t1 = "DonazioniInviate"
        t = "idrigaincasso"
        Add_Index(t1, t)

        t = "DonazioniInviate"
        t1 = "NumeroTransazione"
        Add_Index(t, t1)

        t1 = "DonazioniInviate"
        t = "IdSede"
        Add_Index(t1, t)

        t = "DonazioniInviate"
        t1 = "DataFine"
        Add_Index(t, t1)

        t1 = "DonazioniInviate"
        t = "DataTrasferimento"
        Add_Index(t1, t)

        t = "DonazioniInviate"
        t1 = "IdConto"
        Add_Index(t, t1)

        ' DonazioniRicevute gets seven indexes, with DataDonazione placed after its id columns.
        ' DonazioniRicevuteBenefattori requests DataDonazione first.
        t1 = "DonazioniRicevute"
        t = "idBeneficiario"
        Add_Index(t1, t)

        t = "DonazioniRicevute"
        t1 = "idContatto"
        Add_Index(t, t1)

        t1 = "DonazioniRicevute"
        t = "idConto"
        Add_Index(t1, t)

        t = "DonazioniRicevute"
        t1 = "idContoInvii"
        Add_Index(t, t1)

        t1 = "DonazioniRicevute"
        t = "idControparte"
        Add_Index(t1, t)

        t = "DonazioniRicevute"
        t1 = "idDonazione"
        Add_Index(t, t1)

        t1 = "DonazioniRicevute"
        t = "DataDonazione"
        Add_Index(t1, t)

        t = "DonazioniRicevuteBenefattori"
        t1 = "DataDonazione"
        Add_Index(t, t1)

        t1 = "DonazioniRicevuteBenefattori"
        t = "idContatto"
        Add_Index(t1, t)

        t = "DonazioniRicevuteBenefattori"
        t1 = "idDonazione"
        Add_Index(t, t1)

        ' DonazioniSponsorizzazioni shares idSponsor with DonazioniAperte and iddonatore with
        ' DonazioniIncassi.
        t1 = "DonazioniSponsorizzazioni"
        t = "iddonatore"
        Add_Index(t1, t)

        t = "DonazioniSponsorizzazioni"
        t1 = "idDonazione"
        Add_Index(t, t1)

        t1 = "DonazioniSponsorizzazioni"
        t = "idSponsor"
        Add_Index(t1, t)

        ' Elencocoordinamenti gets seven indexes, three of them on names beginning idstato:
        ' idstatoCoordinamento, idstatoDipendenza and idstatoSede, each a separate column.
        t = "Elencocoordinamenti"
        t1 = "IdAreaGeo"
        Add_Index(t, t1)

        t1 = "Elencocoordinamenti"
        t = "idDipendenza"
        Add_Index(t1, t)

        t = "Elencocoordinamenti"
        t1 = "idsede"
        Add_Index(t, t1)

        t1 = "Elencocoordinamenti"
        t = "IdSedePrincipale"
        Add_Index(t1, t)

        t = "Elencocoordinamenti"
        t1 = "idstatoCoordinamento"
        Add_Index(t, t1)

        t1 = "Elencocoordinamenti"
        t = "idstatoDipendenza"
        Add_Index(t1, t)

        t = "Elencocoordinamenti"
        t1 = "idstatoSede"
        Add_Index(t, t1)

        ' elencosedi, ElencoSediBilanci and ElencoSediDipendenze sort together because case is
        ' ignored. elencosedi gets only IdStato, and ElencoSediBilanci only Id.
        t1 = "elencosedi"
        t = "IdStato"
        Add_Index(t1, t)

        t = "ElencoSediBilanci"
        t1 = "Id"
        Add_Index(t, t1)

        t1 = "ElencoSediDipendenze"
        t = "idDataInvio"
        Add_Index(t1, t)

        t = "ElencoSediDipendenze"
        t1 = "IdDipendenza"
        Add_Index(t, t1)

        t1 = "ElencoSediDipendenze"
        t = "IdSede"
        Add_Index(t1, t)

        t = "ElencoSediDipendenze"
        t1 = "IdStato"
        Add_Index(t, t1)

        ' finanziatore requests idFinanziatore, as progetti and progettiarchivio do later.
        ' tipi_di_conto passes IdFinanziatore instead.
        t1 = "finanziatore"
        t = "idFinanziatore"
        Add_Index(t1, t)

        t = "finanziatore"
        t1 = "idSottoSettore"
        Add_Index(t, t1)

        ' The eight Fornitori tables together get 18 indexes. IDFornitore appears on
        ' FornitoriAcquisti and FornitoriDebiti, and IdFornitore on FornitoriAcquistiPagamenti,
        ' FornitoriEmettiPagamenti and FornitoriPagamenti.
        t1 = "FornitoriAcquisti"
        t = "IDFornitore"
        Add_Index(t1, t)

        t = "FornitoriAcquistiPagamenti"
        t1 = "IdDebito"
        Add_Index(t, t1)

        t1 = "FornitoriAcquistiPagamenti"
        t = "IdFornitore"
        Add_Index(t1, t)

        t = "FornitoriDebiti"
        t1 = "IDFornitore"
        Add_Index(t, t1)

        t1 = "FornitoriEmettiPagamenti"
        t = "Iddebito"
        Add_Index(t1, t)

        t = "FornitoriEmettiPagamenti"
        t1 = "IdFornitore"
        Add_Index(t, t1)

        t1 = "FornitoriEmettiPagamenti"
        t = "IdScadenziario"
        Add_Index(t1, t)

        t = "FornitoriEmettiPagamenti"
        t1 = "idTransazione"
        Add_Index(t, t1)

        ' IDImpegno is requested on FornitoriImpegniProgetti, FornitoriImpegniProgettiTesta and
        ' FornitoriImpegniSpesi, which makes three separate single-column indexes.
        t1 = "FornitoriImpegniProgetti"
        t = "IDAttivita"
        Add_Index(t1, t)

        t = "FornitoriImpegniProgetti"
        t1 = "IDConto"
        Add_Index(t, t1)

        t1 = "FornitoriImpegniProgetti"
        t = "IDGeoProvenienza"
        Add_Index(t1, t)

        t = "FornitoriImpegniProgetti"
        t1 = "IDImpegno"
        Add_Index(t, t1)

        t1 = "FornitoriImpegniProgettiTesta"
        t = "IDContatto"
        Add_Index(t1, t)

        t = "FornitoriImpegniProgettiTesta"
        t1 = "IDImpegno"
        Add_Index(t, t1)

        t1 = "FornitoriImpegniSpesi"
        t = "IDImpegno"
        Add_Index(t1, t)

        t = "FornitoriImpegniSpesi"
        t1 = "IDTransazione"
        Add_Index(t, t1)

        ' FornitoriPagamenti requests the same two columns as FornitoriAcquistiPagamenti, IdDebito
        ' and IdFornitore, with identical casing.
        t1 = "FornitoriPagamenti"
        t = "IdDebito"
        Add_Index(t1, t)

        t = "FornitoriPagamenti"
        t1 = "IdFornitore"
        Add_Index(t, t1)

        ' gruppicoge gets four indexes here. Five more are requested near the end under
        ' GruppiCoge, which differs only in letter case.
        t1 = "gruppicoge"
        t = "IdGruppi"
        Add_Index(t1, t)

        t = "gruppicoge"
        t1 = "IDGruppo"
        Add_Index(t, t1)

        t1 = "gruppicoge"
        t = "IDMacro"
        Add_Index(t1, t)

        t = "gruppicoge"
        t1 = "IdSottogruppi"
        Add_Index(t, t1)

        ' GruppiCogeRiclCee gets five indexes here. Three more, IdGruppoC1 to IdGruppoC3, close
        ' this method.
        t1 = "GruppiCogeRiclCee"
        t = "IdCodice"
        Add_Index(t1, t)

        t = "GruppiCogeRiclCee"
        t1 = "IdGroup"
        Add_Index(t, t1)

        t1 = "GruppiCogeRiclCee"
        t = "IDMacro"
        Add_Index(t1, t)

        t = "GruppiCogeRiclCee"
        t1 = "IDMacroContiCoge"
        Add_Index(t, t1)

        t1 = "GruppiCogeRiclCee"
        t = "Ordine"
        Add_Index(t1, t)

        ' GruppiCogeRiclCeeNew gets four of GruppiCogeRiclCee's five columns here, all but
        ' IdGroup. It gets none of the three IdGruppoC columns added to GruppiCogeRiclCee at the
        ' end.
        t = "GruppiCogeRiclCeeNew"
        t1 = "IdCodice"
        Add_Index(t, t1)

        t1 = "GruppiCogeRiclCeeNew"
        t = "IDMacro"
        Add_Index(t1, t)

        t = "GruppiCogeRiclCeeNew"
        t1 = "IDMacroContiCoge"
        Add_Index(t, t1)

        t1 = "GruppiCogeRiclCeeNew"
        t = "Ordine"
        Add_Index(t1, t)

        ' NotaDettaglio, NotaIntestazione and NoteDiDebito are three distinct names. Further down,
        ' NoteDiDebito indexes IDConto and IDContoCp separately.
        t = "NotaDettaglio"
        t1 = "IdConto"
        Add_Index(t, t1)

        t1 = "NotaDettaglio"
        t = "idProgetto"
        Add_Index(t1, t)

        t = "NotaDettaglio"
        t1 = "IdSede"
        Add_Index(t, t1)

        t1 = "NotaIntestazione"
        t = "IdContatto"
        Add_Index(t1, t)

        t = "NoteDiDebito"
        t1 = "DataTransazione"
        Add_Index(t, t1)

        t1 = "NoteDiDebito"
        t = "IDConto"
        Add_Index(t1, t)

        t = "NoteDiDebito"
        t1 = "IDContoCp"
        Add_Index(t, t1)

        t1 = "NoteDiDebito"
        t = "IDNota"
        Add_Index(t1, t)

        ' OrdineBilancio requests IDMacroContiCoge and Ordine, the same two strings requested on
        ' both GruppiCogeRiclCee tables.
        t = "OrdineBilancio"
        t1 = "IDMacroContiCoge"
        Add_Index(t, t1)

        t1 = "OrdineBilancio"
        t = "Ordine"
        Add_Index(t1, t)

        ' OrdineDettaglio, ordineIntestazione and OrdinePiede all index IdOrdine.
        ' ordineIntestazione begins with a lower-case o, and because the ordering ignores case it
        ' still falls between the other two.
        t = "OrdineDettaglio"
        t1 = "IdOrdine"
        Add_Index(t, t1)

        t1 = "ordineIntestazione"
        t = "IdContatto"
        Add_Index(t1, t)

        t = "ordineIntestazione"
        t1 = "IdFattura"
        Add_Index(t, t1)

        t1 = "ordineIntestazione"
        t = "IdOrdine"
        Add_Index(t1, t)

        t = "ordineIntestazione"
        t1 = "IdStato"
        Add_Index(t, t1)

        t1 = "OrdinePiede"
        t = "IDConto"
        Add_Index(t1, t)

        t = "OrdinePiede"
        t1 = "IdOrdine"
        Add_Index(t, t1)

        ' Partitadoppia gets 17 indexes in this block, with Loco placed last, out of alphabetical
        ' order. Six more are requested near the end under PartitaDoppia, which differs only in
        ' letter case, for 23 in all.
        t1 = "Partitadoppia"
        t = "Badge"
        Add_Index(t1, t)

        t = "Partitadoppia"
        t1 = "ComodoAutonumberSede"
        Add_Index(t, t1)

        t1 = "Partitadoppia"
        t = "DataFattura"
        Add_Index(t1, t)

        t = "Partitadoppia"
        t1 = "DataReport"
        Add_Index(t, t1)

        t1 = "Partitadoppia"
        t = "DataTransazione"
        Add_Index(t1, t)

        t = "Partitadoppia"
        t1 = "IDContatto"
        Add_Index(t, t1)

        t1 = "Partitadoppia"
        t = "IDConto"
        Add_Index(t1, t)

        t = "Partitadoppia"
        t1 = "idgruppo"
        Add_Index(t, t1)

        t1 = "Partitadoppia"
        t = "IdProgetto"
        Add_Index(t1, t)

        t = "Partitadoppia"
        t1 = "idprogettorendiconto"
        Add_Index(t, t1)

        t1 = "Partitadoppia"
        t = "IdSede"
        Add_Index(t1, t)

        t = "Partitadoppia"
        t1 = "IdSedeAmm"
        Add_Index(t, t1)

        t1 = "Partitadoppia"
        t = "IdSedeCompetenza"
        Add_Index(t1, t)

        t = "Partitadoppia"
        t1 = "IdSedeLocale"
        Add_Index(t, t1)

        t1 = "Partitadoppia"
        t = "IdValuta"
        Add_Index(t1, t)

        t = "Partitadoppia"
        t1 = "NumeroTransazione"
        Add_Index(t, t1)

        t1 = "Partitadoppia"
        t = "Loco"
        Add_Index(t1, t)

        ' PartitadoppiaCoFinanziatori gets five indexes, including IdContattoRendiconto and
        ' IdContattoRimborso, which are separate from the IDContatto column requested on other
        ' tables.
        t = "PartitadoppiaCoFinanziatori"
        t1 = "IdContattoRendiconto"
        Add_Index(t, t1)

        t1 = "PartitadoppiaCoFinanziatori"
        t = "IdContattoRimborso"
        Add_Index(t1, t)

        t = "PartitadoppiaCoFinanziatori"
        t1 = "Idsede"
        Add_Index(t, t1)

        t1 = "PartitadoppiaCoFinanziatori"
        t = "IdTransazione"
        Add_Index(t1, t)

        t = "PartitadoppiaCoFinanziatori"
        t1 = "NumeroTransazione"
        Add_Index(t, t1)

        ' NumeroTransazione and its numbered forms 1, 2 and 3 are four separate columns, so each
        ' one gets its own single-column index.
        t1 = "partitadoppiaCollegate"
        t = "IDSede"
        Add_Index(t1, t)

        t = "partitadoppiaCollegate"
        t1 = "NumeroTransazione"
        Add_Index(t, t1)

        t1 = "partitadoppiaCollegate"
        t = "NumeroTransazione1"
        Add_Index(t1, t)

        t = "partitadoppiaCollegate"
        t1 = "NumeroTransazione2"
        Add_Index(t, t1)

        t1 = "partitadoppiaCollegate"
        t = "NumeroTransazione3"
        Add_Index(t1, t)

        ' PartitaDoppiaDiffCambi and PartitaDoppiaDiffCambiEco each get 12 indexes and share 11
        ' column names; the first has DataReport, the second IdProgettoAdmin. The DiffCambi list
        ' is Partitadoppia's 17 minus Badge, ComodoAutonumberSede, DataFattura, IdSedeLocale and
        ' Loco.
        t = "PartitaDoppiaDiffCambi"
        t1 = "DataReport"
        Add_Index(t, t1)

        t1 = "PartitaDoppiaDiffCambi"
        t = "DataTransazione"
        Add_Index(t1, t)

        t = "PartitaDoppiaDiffCambi"
        t1 = "IDContatto"
        Add_Index(t, t1)

        t1 = "PartitaDoppiaDiffCambi"
        t = "IDConto"
        Add_Index(t1, t)

        t = "PartitaDoppiaDiffCambi"
        t1 = "idgruppo"
        Add_Index(t, t1)

        t1 = "PartitaDoppiaDiffCambi"
        t = "IdProgetto"
        Add_Index(t1, t)

        t = "PartitaDoppiaDiffCambi"
        t1 = "idprogettorendiconto"
        Add_Index(t, t1)

        t1 = "PartitaDoppiaDiffCambi"
        t = "IdSede"
        Add_Index(t1, t)

        t = "PartitaDoppiaDiffCambi"
        t1 = "IdSedeAmm"
        Add_Index(t, t1)

        t1 = "PartitaDoppiaDiffCambi"
        t = "IdSedeCompetenza"
        Add_Index(t1, t)

        t = "PartitaDoppiaDiffCambi"
        t1 = "IdValuta"
        Add_Index(t, t1)

        t1 = "PartitaDoppiaDiffCambi"
        t = "NumeroTransazione"
        Add_Index(t1, t)

        t = "PartitaDoppiaDiffCambiEco"
        t1 = "DataTransazione"
        Add_Index(t, t1)

        t1 = "PartitaDoppiaDiffCambiEco"
        t = "IDContatto"
        Add_Index(t1, t)

        t = "PartitaDoppiaDiffCambiEco"
        t1 = "IDConto"
        Add_Index(t, t1)

        t1 = "PartitaDoppiaDiffCambiEco"
        t = "idgruppo"
        Add_Index(t1, t)

        t = "PartitaDoppiaDiffCambiEco"
        t1 = "IdProgetto"
        Add_Index(t, t1)

        t1 = "PartitaDoppiaDiffCambiEco"
        t = "IdProgettoAdmin"
        Add_Index(t1, t)

        t = "PartitaDoppiaDiffCambiEco"
        t1 = "idprogettorendiconto"
        Add_Index(t, t1)

        t1 = "PartitaDoppiaDiffCambiEco"
        t = "IdSede"
        Add_Index(t1, t)

        t = "PartitaDoppiaDiffCambiEco"
        t1 = "IdSedeAmm"
        Add_Index(t, t1)

        t1 = "PartitaDoppiaDiffCambiEco"
        t = "IdSedeCompetenza"
        Add_Index(t1, t)

        t = "PartitaDoppiaDiffCambiEco"
        t1 = "IdValuta"
        Add_Index(t, t1)

        t1 = "PartitaDoppiaDiffCambiEco"
        t = "NumeroTransazione"
        Add_Index(t1, t)

        ' partitadoppiaExtra gets 19 indexes in this block. Five more are requested near the end
        ' under PartitaDoppiaEXTRA, which differs only in letter case.
        t = "partitadoppiaExtra"
        t1 = "Badge"
        Add_Index(t, t1)

        ' The 19 columns here are Partitadoppia's 17 without Loco, plus IdOrigine, IdProgettoAdmin
        ' and NumeroTransazioneTemp. The 16 shared columns keep the same casing as in the
        ' Partitadoppia block.
        t1 = "partitadoppiaExtra"
        t = "ComodoAutonumberSede"
        Add_Index(t1, t)

        t = "partitadoppiaExtra"
        t1 = "DataFattura"
        Add_Index(t, t1)

        t1 = "partitadoppiaExtra"
        t = "DataReport"
        Add_Index(t1, t)

        t = "partitadoppiaExtra"
        t1 = "DataTransazione"
        Add_Index(t, t1)

        t1 = "partitadoppiaExtra"
        t = "IDContatto"
        Add_Index(t1, t)

        t = "partitadoppiaExtra"
        t1 = "IDConto"
        Add_Index(t, t1)

        t1 = "partitadoppiaExtra"
        t = "idgruppo"
        Add_Index(t1, t)

        t = "partitadoppiaExtra"
        t1 = "IdOrigine"
        Add_Index(t, t1)

        t1 = "partitadoppiaExtra"
        t = "IdProgetto"
        Add_Index(t1, t)

        t = "partitadoppiaExtra"
        t1 = "IdProgettoAdmin"
        Add_Index(t, t1)

        t1 = "partitadoppiaExtra"
        t = "idprogettorendiconto"
        Add_Index(t1, t)

        t = "partitadoppiaExtra"
        t1 = "IdSede"
        Add_Index(t, t1)

        t1 = "partitadoppiaExtra"
        t = "IdSedeAmm"
        Add_Index(t1, t)

        t = "partitadoppiaExtra"
        t1 = "IdSedeCompetenza"
        Add_Index(t, t1)

        t1 = "partitadoppiaExtra"
        t = "IdSedeLocale"
        Add_Index(t1, t)

        t = "partitadoppiaExtra"
        t1 = "IdValuta"
        Add_Index(t, t1)

        t1 = "partitadoppiaExtra"
        t = "NumeroTransazione"
        Add_Index(t1, t)

        t = "partitadoppiaExtra"
        t1 = "NumeroTransazioneTemp"
        Add_Index(t, t1)

        ' partitadoppiaFiFo gets 21 indexes: partitadoppiaExtra's list without DataFattura and
        ' NumeroTransazioneTemp, plus IdImpegnoDettaglio, IdSedeCosto, IdStato and IsoValuta. Its
        ' badge column is lower case, unlike Badge on Partitadoppia and partitadoppiaExtra.
        t1 = "partitadoppiaFiFo"
        t = "badge"
        Add_Index(t1, t)

        t = "partitadoppiaFiFo"
        t1 = "ComodoAutonumberSede"
        Add_Index(t, t1)

        t1 = "partitadoppiaFiFo"
        t = "DataReport"
        Add_Index(t1, t)

        t = "partitadoppiaFiFo"
        t1 = "DataTransazione"
        Add_Index(t, t1)

        t1 = "partitadoppiaFiFo"
        t = "IDContatto"
        Add_Index(t1, t)

        t = "partitadoppiaFiFo"
        t1 = "IDConto"
        Add_Index(t, t1)

        t1 = "partitadoppiaFiFo"
        t = "idgruppo"
        Add_Index(t1, t)

        t = "partitadoppiaFiFo"
        t1 = "IdImpegnoDettaglio"
        Add_Index(t, t1)

        t1 = "partitadoppiaFiFo"
        t = "IdOrigine"
        Add_Index(t1, t)

        t = "partitadoppiaFiFo"
        t1 = "IdProgetto"
        Add_Index(t, t1)

        t1 = "partitadoppiaFiFo"
        t = "IdProgettoAdmin"
        Add_Index(t1, t)

        t = "partitadoppiaFiFo"
        t1 = "idprogettorendiconto"
        Add_Index(t, t1)

        t1 = "partitadoppiaFiFo"
        t = "IdSede"
        Add_Index(t1, t)

        t = "partitadoppiaFiFo"
        t1 = "IdSedeAmm"
        Add_Index(t, t1)

        t1 = "partitadoppiaFiFo"
        t = "IdSedeCompetenza"
        Add_Index(t1, t)

        t = "partitadoppiaFiFo"
        t1 = "IdSedeCosto"
        Add_Index(t, t1)

        t1 = "partitadoppiaFiFo"
        t = "IdSedeLocale"
        Add_Index(t1, t)

        t = "partitadoppiaFiFo"
        t1 = "IdStato"
        Add_Index(t, t1)

        t1 = "partitadoppiaFiFo"
        t = "IdValuta"
        Add_Index(t1, t)

        t = "partitadoppiaFiFo"
        t1 = "IsoValuta"
        Add_Index(t, t1)

        t1 = "partitadoppiaFiFo"
        t = "NumeroTransazione"
        Add_Index(t1, t)

        ' PartitaDoppiaRipartizioni pairs two columns with names ending in Origine: IdSede with
        ' IdSedeOrigine, and NumeroTransazione with NumeroTransazioneOrigine. Each of the four
        ' gets its own index.
        t = "PartitaDoppiaRipartizioni"
        t1 = "IdSede"
        Add_Index(t, t1)

        t1 = "PartitaDoppiaRipartizioni"
        t = "IdSedeOrigine"
        Add_Index(t1, t)

        t = "PartitaDoppiaRipartizioni"
        t1 = "NumeroTransazione"
        Add_Index(t, t1)

        t1 = "PartitaDoppiaRipartizioni"
        t = "NumeroTransazioneOrigine"
        Add_Index(t1, t)

        ' All four Percipienti tables request IdPercipienti, written idPercipienti on
        ' PercipientiIrpef.
        t = "PercipientiDettaglio"
        t1 = "IDConto"
        Add_Index(t, t1)

        t1 = "PercipientiDettaglio"
        t = "IdPercipienti"
        Add_Index(t1, t)

        t = "PercipientiDettaglio"
        t1 = "IdProgetto"
        Add_Index(t, t1)

        t1 = "PercipientiIrpef"
        t = "idConto"
        Add_Index(t1, t)

        t = "PercipientiIrpef"
        t1 = "idPercipienti"
        Add_Index(t, t1)

        t1 = "PercipientiIrpef"
        t = "idSede"
        Add_Index(t1, t)

        t = "PercipientiIrpef"
        t1 = "NumeroTransazione"
        Add_Index(t, t1)

        ' PercipientiTesta gets 12 indexes, four on names beginning Data (DataFattura,
        ' DataPagamento, DataPercipienti, DataReport) and two on NumeroFattura and
        ' NumeroTransazione.
        t1 = "PercipientiTesta"
        t = "DataFattura"
        Add_Index(t1, t)

        t = "PercipientiTesta"
        t1 = "DataPagamento"
        Add_Index(t, t1)

        t1 = "PercipientiTesta"
        t = "DataPercipienti"
        Add_Index(t1, t)

        t = "PercipientiTesta"
        t1 = "DataReport"
        Add_Index(t, t1)

        t1 = "PercipientiTesta"
        t = "IDContatto"
        Add_Index(t1, t)

        t = "PercipientiTesta"
        t1 = "IdPercipienti"
        Add_Index(t, t1)

        t1 = "PercipientiTesta"
        t = "IdProgetto"
        Add_Index(t1, t)

        t = "PercipientiTesta"
        t1 = "IdSede"
        Add_Index(t, t1)

        t1 = "PercipientiTesta"
        t = "IdSedeAmm"
        Add_Index(t1, t)

        t = "PercipientiTesta"
        t1 = "IdValuta"
        Add_Index(t, t1)

        t1 = "PercipientiTesta"
        t = "NumeroFattura"
        Add_Index(t1, t)

        t = "PercipientiTesta"
        t1 = "NumeroTransazione"
        Add_Index(t, t1)

        ' PercipientiTestaPagamento passes IDgruppo, with an upper-case ID and a lower-case g. No
        ' other table in this method uses that casing; the others write idgruppo, idGruppo,
        ' IdGruppo or IDGruppo.
        t1 = "PercipientiTestaPagamento"
        t = "Datapagamento"
        Add_Index(t1, t)

        t = "PercipientiTestaPagamento"
        t1 = "DataReport"
        Add_Index(t, t1)

        t1 = "PercipientiTestaPagamento"
        t = "IDConto"
        Add_Index(t1, t)

        t = "PercipientiTestaPagamento"
        t1 = "IDgruppo"
        Add_Index(t, t1)

        t1 = "PercipientiTestaPagamento"
        t = "IdPercipienti"
        Add_Index(t1, t)

        t = "PercipientiTestaPagamento"
        t1 = "idprogettorendiconto"
        Add_Index(t, t1)

        t1 = "PercipientiTestaPagamento"
        t = "Idsede"
        Add_Index(t1, t)

        t = "PercipientiTestaPagamento"
        t1 = "IdSedeAmm"
        Add_Index(t, t1)

        t1 = "PercipientiTestaPagamento"
        t = "idValuta"
        Add_Index(t1, t)

        t = "PercipientiTestaPagamento"
        t1 = "numerotransazione"
        Add_Index(t, t1)

        ' Personale gets 14 single-column indexes, six of them on date or year columns.
        t1 = "Personale"
        t = "Anno"
        Add_Index(t1, t)

        t = "Personale"
        t1 = "DataContratto"
        Add_Index(t, t1)

        t1 = "Personale"
        t = "DataFine"
        Add_Index(t1, t)

        t = "Personale"
        t1 = "DataFunzione"
        Add_Index(t, t1)

        t1 = "Personale"
        t = "DataProrogata"
        Add_Index(t1, t)

        t = "Personale"
        t1 = "Datastart"
        Add_Index(t, t1)

        t1 = "Personale"
        t = "idContatto"
        Add_Index(t1, t)

        t = "Personale"
        t1 = "idConto"
        Add_Index(t, t1)

        t1 = "Personale"
        t = "IdFunzione"
        Add_Index(t1, t)

        t = "Personale"
        t1 = "idProgetto"
        Add_Index(t, t1)

        t1 = "Personale"
        t = "idsede"
        Add_Index(t1, t)

        t = "Personale"
        t1 = "idTipoContatto"
        Add_Index(t, t1)

        t1 = "Personale"
        t = "IdTipoContributo"
        Add_Index(t1, t)

        t = "Personale"
        t1 = "idValuta"
        Add_Index(t, t1)

        ' PersonaleAcconti and Personaledettagli each request Idpersona alone, a column not
        ' requested on Personale.
        t1 = "PersonaleAcconti"
        t = "Idpersona"
        Add_Index(t1, t)

        t = "Personaledettagli"
        t1 = "Idpersona"
        Add_Index(t, t1)

        ' PrevisionaleAnno and PrevisionaleDebiti request the same six columns with identical
        ' casing, including ANNO in capitals where other tables pass Anno.
        t1 = "PrevisionaleAnno"
        t = "ANNO"
        Add_Index(t1, t)

        t = "PrevisionaleAnno"
        t1 = "IdConto"
        Add_Index(t, t1)

        t1 = "PrevisionaleAnno"
        t = "IdProposta"
        Add_Index(t1, t)

        t = "PrevisionaleAnno"
        t1 = "IdRisorsa"
        Add_Index(t, t1)

        t1 = "PrevisionaleAnno"
        t = "idsedecompetenza"
        Add_Index(t1, t)

        t = "PrevisionaleAnno"
        t1 = "IdValuta"
        Add_Index(t, t1)

        t1 = "PrevisionaleDebiti"
        t = "ANNO"
        Add_Index(t1, t)

        t = "PrevisionaleDebiti"
        t1 = "IdConto"
        Add_Index(t, t1)

        t1 = "PrevisionaleDebiti"
        t = "IdProposta"
        Add_Index(t1, t)

        t = "PrevisionaleDebiti"
        t1 = "IdRisorsa"
        Add_Index(t, t1)

        t1 = "PrevisionaleDebiti"
        t = "idsedecompetenza"
        Add_Index(t1, t)

        t = "PrevisionaleDebiti"
        t1 = "IdValuta"
        Add_Index(t, t1)

        ' ProgetiTipoSpesa has one t and is a different name from progetti. The case-blind
        ' ordering places it first because its i comes before the t in progetti.
        t1 = "ProgetiTipoSpesa"
        t = "ID"
        Add_Index(t1, t)

        ' progetti gets nine indexes, five of them on names beginning IdDat: IdDataBilancio,
        ' IdDate, IdDateEnd, IdDateProroga and IdDateStart, each its own index.
        t = "progetti"
        t1 = "ID"
        Add_Index(t, t1)

        t1 = "progetti"
        t = "IdDataBilancio"
        Add_Index(t1, t)

        t = "progetti"
        t1 = "IdDate"
        Add_Index(t, t1)

        t1 = "progetti"
        t = "IdDateEnd"
        Add_Index(t1, t)

        t = "progetti"
        t1 = "IdDateProroga"
        Add_Index(t, t1)

        t1 = "progetti"
        t = "IdDateStart"
        Add_Index(t1, t)

        t = "progetti"
        t1 = "idFinanziatore"
        Add_Index(t, t1)

        t1 = "progetti"
        t = "IdSede"
        Add_Index(t1, t)

        t = "progetti"
        t1 = "IdValutaReport"
        Add_Index(t, t1)

        ' progettiarchivio requests IdProgetto, while the progetti list above has ID and no
        ' IdProgetto.
        t1 = "progettiarchivio"
        t = "idFinanziatore"
        Add_Index(t1, t)

        t = "progettiarchivio"
        t1 = "IdProgetto"
        Add_Index(t, t1)

        t1 = "progettiarchivio"
        t = "IdSede"
        Add_Index(t1, t)

        t = "ProgettiDipendenze"
        t1 = "Id"
        Add_Index(t, t1)

        t1 = "ProgettiDipendenze"
        t = "IDSede"
        Add_Index(t1, t)

        t = "ProgettiReports"
        t1 = "ID"
        Add_Index(t, t1)

        t1 = "ProgettiSedi"
        t = "idProgetto"
        Add_Index(t1, t)

        t = "ProgettiSedi"
        t1 = "idSede"
        Add_Index(t, t1)

        t1 = "progettiServizi"
        t = "IdNatura"
        Add_Index(t1, t)

        t = "progettiServizi"
        t1 = "Idprogetto"
        Add_Index(t, t1)

        ' progettitermine and ProgettiTermineHq sort together. The first gets ID, IDStato and
        ' IdProgettoPrincipale, and the second only IdProgetto.
        t1 = "progettitermine"
        t = "ID"
        Add_Index(t1, t)

        t = "progettitermine"
        t1 = "IDStato"
        Add_Index(t, t1)

        t1 = "progettitermine"
        t = "IdProgettoPrincipale"
        Add_Index(t1, t)

        t = "ProgettiTermineHq"
        t1 = "IdProgetto"
        Add_Index(t, t1)

        t1 = "ProgettiTitoli"
        t = "id"
        Add_Index(t1, t)

        t = "ProgettiTransfers"
        t1 = "Anno"
        Add_Index(t, t1)

        t1 = "ProgettiTransfers"
        t = "IdProgetto"
        Add_Index(t1, t)

        t = "ProgettiTransfers"
        t1 = "IdSedeDestino"
        Add_Index(t, t1)

        t1 = "ProgettiTransfers"
        t = "IdSedeInvio"
        Add_Index(t1, t)

        t = "ProgettiTransfers"
        t1 = "IdValuta"
        Add_Index(t, t1)

        ' ProjectFlussi gets eight indexes. IdValuta and IdValutaOrigine are separate columns, as
        ' are IdTipocontributo and idTipoMov.
        t1 = "ProjectFlussi"
        t = "Data"
        Add_Index(t1, t)

        t = "ProjectFlussi"
        t1 = "IdConto"
        Add_Index(t, t1)

        t1 = "ProjectFlussi"
        t = "IdProgetto"
        Add_Index(t1, t)

        t = "ProjectFlussi"
        t1 = "IdSede"
        Add_Index(t, t1)

        t1 = "ProjectFlussi"
        t = "IdTipocontributo"
        Add_Index(t1, t)

        t = "ProjectFlussi"
        t1 = "idTipoMov"
        Add_Index(t, t1)

        t1 = "ProjectFlussi"
        t = "IdValuta"
        Add_Index(t1, t)

        t = "ProjectFlussi"
        t1 = "IdValutaOrigine"
        Add_Index(t, t1)

        t1 = "ProjectTipiFlussi"
        t = "ID"
        Add_Index(t1, t)

        t = "ProjectTipiFlussi"
        t1 = "idGruppi"
        Add_Index(t, t1)

        t1 = "ProjectTipiFlussi"
        t = "IdMacro"
        Add_Index(t1, t)

        ' All three Proventi tables request IdConto, idData and IdProgetto. ProventiPartners adds
        ' Anno, idSede, IdTipoContributo and idValuta, and ProventiRicavi adds
        ' IdAutonumberOrigine, IdRisorsa and IdTipoContributo.
        t = "ProventiForfait"
        t1 = "IdConto"
        Add_Index(t, t1)

        t1 = "ProventiForfait"
        t = "idData"
        Add_Index(t1, t)

        t = "ProventiForfait"
        t1 = "IdProgetto"
        Add_Index(t, t1)

        t1 = "ProventiPartners"
        t = "Anno"
        Add_Index(t1, t)

        t = "ProventiPartners"
        t1 = "IdConto"
        Add_Index(t, t1)

        t1 = "ProventiPartners"
        t = "idData"
        Add_Index(t1, t)

        t = "ProventiPartners"
        t1 = "IdProgetto"
        Add_Index(t, t1)

        t1 = "ProventiPartners"
        t = "idSede"
        Add_Index(t1, t)

        t = "ProventiPartners"
        t1 = "IdTipoContributo"
        Add_Index(t, t1)

        t1 = "ProventiPartners"
        t = "idValuta"
        Add_Index(t1, t)

        t = "ProventiRicavi"
        t1 = "IdAutonumberOrigine"
        Add_Index(t, t1)

        t1 = "ProventiRicavi"
        t = "IdConto"
        Add_Index(t1, t)

        t = "ProventiRicavi"
        t1 = "idData"
        Add_Index(t, t1)

        t1 = "ProventiRicavi"
        t = "IdProgetto"
        Add_Index(t1, t)

        t = "ProventiRicavi"
        t1 = "IdRisorsa"
        Add_Index(t, t1)

        t1 = "ProventiRicavi"
        t = "IdTipoContributo"
        Add_Index(t1, t)

        ' sede is passed in lower case with idDataInvio, IdSede and IdStato. sottosettori then
        ' gets a single index on IdSettore.
        t = "sede"
        t1 = "idDataInvio"
        Add_Index(t, t1)

        t1 = "sede"
        t = "IdSede"
        Add_Index(t1, t)

        t = "sede"
        t1 = "IdStato"
        Add_Index(t, t1)

        t1 = "sottosettori"
        t = "IdSettore"
        Add_Index(t1, t)

        ' tabellacontiutili and the four TabellaContiUtili tables after it all request IDConto,
        ' except TabellaContiUtiliFlag, which passes IdConto. All but that one also request an ID
        ' or id column.
        t = "tabellacontiutili"
        t1 = "ID"
        Add_Index(t, t1)

        t1 = "tabellacontiutili"
        t = "IDConto"
        Add_Index(t1, t)

        t = "TabellaContiUtiliContributi"
        t1 = "id"
        Add_Index(t, t1)

        t1 = "TabellaContiUtiliContributi"
        t = "IDConto"
        Add_Index(t1, t)

        t = "TabellaContiUtiliFatture"
        t1 = "ID"
        Add_Index(t, t1)

        t1 = "TabellaContiUtiliFatture"
        t = "IDConto"
        Add_Index(t1, t)

        t = "TabellaContiUtiliFlag"
        t1 = "IdConto"
        Add_Index(t, t1)

        t1 = "TabellaContiUtiliTransfersHq"
        t = "id"
        Add_Index(t1, t)

        t = "TabellaContiUtiliTransfersHq"
        t1 = "IDConto"
        Add_Index(t, t1)

        ' TabellaMae and TabellaUn share five columns with identical casing: datafine, DataInizio,
        ' idconto, IDprogetto and idtipoconto. TabellaUn adds idValuta as a sixth.
        t1 = "TabellaMae"
        t = "datafine"
        Add_Index(t1, t)

        t = "TabellaMae"
        t1 = "DataInizio"
        Add_Index(t, t1)

        t1 = "TabellaMae"
        t = "idconto"
        Add_Index(t1, t)

        t = "TabellaMae"
        t1 = "IDprogetto"
        Add_Index(t, t1)

        t1 = "TabellaMae"
        t = "idtipoconto"
        Add_Index(t1, t)

        t = "TabellaUn"
        t1 = "datafine"
        Add_Index(t, t1)

        t1 = "TabellaUn"
        t = "DataInizio"
        Add_Index(t1, t)

        t = "TabellaUn"
        t1 = "idconto"
        Add_Index(t, t1)

        t1 = "TabellaUn"
        t = "IDprogetto"
        Add_Index(t1, t)

        t = "TabellaUn"
        t1 = "idtipoconto"
        Add_Index(t, t1)

        t1 = "TabellaUn"
        t = "idValuta"
        Add_Index(t1, t)

        ' tipi_di_conto is the only table name in this method with underscores. It sorts before
        ' tipoanagrafica because its i comes before o.
        t = "tipi_di_conto"
        t1 = "IdFinanziatore"
        Add_Index(t, t1)

        t1 = "tipi_di_conto"
        t = "IDTipoConto"
        Add_Index(t1, t)

        t = "tipoanagrafica"
        t1 = "IDConto"
        Add_Index(t, t1)

        t1 = "tipoanagrafica"
        t = "IdTipoAnagrafica"
        Add_Index(t1, t)

        t = "TipoAnagraficaCPartite"
        t1 = "id"
        Add_Index(t, t1)

        ' tipocontatto and tipocontributo each get one index. Donatori and Personale pass
        ' idTipoContatto in lower case, unlike IDTipoContatto here.
        t1 = "tipocontatto"
        t = "IDTipoContatto"
        Add_Index(t1, t)

        t = "tipocontributo"
        t1 = "IdTipoContributo"
        Add_Index(t, t1)

        ' Transfershq gets 15 indexes, three of them on names beginning IDConto (IDContoBanca,
        ' IDContoDC, IDContoSpese). It also has near-pairs such as IdSede and IdSede1, and
        ' NumeroTransazione and numerotransazionedc, which are separate columns.
        t1 = "Transfershq"
        t = "ID"
        Add_Index(t1, t)

        t = "Transfershq"
        t1 = "IDContoBanca"
        Add_Index(t, t1)

        t1 = "Transfershq"
        t = "IDContoDC"
        Add_Index(t1, t)

        t = "Transfershq"
        t1 = "IDContoSpese"
        Add_Index(t, t1)

        t1 = "Transfershq"
        t = "IdDate"
        Add_Index(t1, t)

        t = "Transfershq"
        t1 = "IdDestinazione"
        Add_Index(t, t1)

        t1 = "Transfershq"
        t = "IdOrigine"
        Add_Index(t1, t)

        t = "Transfershq"
        t1 = "IdProgetto"
        Add_Index(t, t1)

        t1 = "Transfershq"
        t = "IdProgettoAdmin"
        Add_Index(t1, t)

        t = "Transfershq"
        t1 = "IdSede"
        Add_Index(t, t1)

        t1 = "Transfershq"
        t = "IdSede1"
        Add_Index(t1, t)

        t = "Transfershq"
        t1 = "IdSedeAmm"
        Add_Index(t, t1)

        t1 = "Transfershq"
        t = "idsedelocale"
        Add_Index(t1, t)

        t = "Transfershq"
        t1 = "NumeroTransazione"
        Add_Index(t, t1)

        t1 = "Transfershq"
        t = "numerotransazionedc"
        Add_Index(t1, t)

        ' valute and valuteLoco close the alphabetical run. valuteLoco adds IdOld to the Id and
        ' IdSede columns both tables request.
        t = "valute"
        t1 = "Id"
        Add_Index(t, t1)

        t1 = "valute"
        t = "IdSede"
        Add_Index(t1, t)

        t = "valuteLoco"
        t1 = "Id"
        Add_Index(t, t1)

        t1 = "valuteLoco"
        t = "IdOld"
        Add_Index(t1, t)

        t = "valuteLoco"
        t1 = "IdSede"
        Add_Index(t, t1)

        ' From here on the entries fall outside the alphabetical run above. Apart from
        ' macroconticoge, each adds columns to a table that already got indexes earlier, sometimes
        ' under a name that differs only in letter case: PartitaDoppia, PartitaDoppiaEXTRA,
        ' GruppiCoge and CONTI.
        t1 = "macroconticoge"
        t = "IdMacroEts"
        Add_Index(t1, t)

        ' IdAreaEts is requested on AreaBilOng, AreaBilProgetti and, further down, CONTI, each as
        ' a separate single-column index.
        t = "AreaBilOng"
        t1 = "IdAreaEts"
        Add_Index(t, t1)

        t1 = "AreaBilProgetti"
        t = "IdAreaEts"
        Add_Index(t1, t)

        ' PartitaDoppia has the same letters as Partitadoppia earlier, where 17 other columns are
        ' listed. This name is passed with its own casing.
        t = "PartitaDoppia"
        t1 = "IDMacroP"
        Add_Index(t, t1)

        t1 = "PartitaDoppia"
        t = "IDModuloP"
        Add_Index(t1, t)

        ' The five columns ending in P, IDMacroP, IDModuloP, IDAreaBilP, IDQuadroP and IDGruppiP,
        ' are requested in this same order for PartitaDoppia and for PartitaDoppiaEXTRA, so the
        ' two lists line up block for block.
        t = "PartitaDoppia"
        t1 = "IDAreaBilP"
        Add_Index(t, t1)

        t1 = "PartitaDoppia"
        t = "IDQuadroP"
        Add_Index(t1, t)

        t = "PartitaDoppia"
        t1 = "IDGruppiP"
        Add_Index(t, t1)

        ' EtsLocked is requested for this table only. The PartitaDoppiaEXTRA group below covers
        ' the other five columns listed here.
        t1 = "PartitaDoppia"
        t = "EtsLocked"
        Add_Index(t1, t)

        ' PartitaDoppiaEXTRA and partitadoppiaExtra together name 24 columns, and no column
        ' appears in both lists.
        t = "PartitaDoppiaEXTRA"
        t1 = "IDMacroP"
        Add_Index(t, t1)

        t1 = "PartitaDoppiaEXTRA"
        t = "IDModuloP"
        Add_Index(t1, t)

        t = "PartitaDoppiaEXTRA"
        t1 = "IDAreaBilP"
        Add_Index(t, t1)

        t1 = "PartitaDoppiaEXTRA"
        t = "IDQuadroP"
        Add_Index(t1, t)

        t = "PartitaDoppiaEXTRA"
        t1 = "IDGruppiP"
        Add_Index(t, t1)

        ' GruppiCoge differs only in letter case from gruppicoge earlier. The five columns
        ' requested here do not repeat any of the four listed there.
        t1 = "GruppiCoge"
        t = "IdQuadro"
        Add_Index(t1, t)

        ' GruppiCoge and CONTI both request IdQuadro and IdAreaBil with identical casing.
        ' GruppiCoge also adds IDBilCee, IDBilETS and IDAreaOng, which appear on no other table
        ' here.
        t = "GruppiCoge"
        t1 = "IdAreaBil"
        Add_Index(t, t1)

        t1 = "GruppiCoge"
        t = "IDBilCee"
        Add_Index(t1, t)

        t = "GruppiCoge"
        t1 = "IDBilETS"
        Add_Index(t, t1)

        t1 = "GruppiCoge"
        t = "IDAreaOng"
        Add_Index(t1, t)

        ' CONTI differs only in letter case from conti earlier. The four columns requested here do
        ' not repeat any of the nine listed there.
        t = "CONTI"
        t1 = "IdAreaBil"
        Add_Index(t, t1)

        t1 = "CONTI"
        t = "IdQuadro"
        Add_Index(t1, t)

        t = "CONTI"
        t1 = "IdAreaEts"
        Add_Index(t, t1)

        t1 = "CONTI"
        t = "IdGruppiEts"
        Add_Index(t1, t)

        ' These last three calls give GruppiCogeRiclCee eight indexes in total. The method ends
        ' right after IdGruppoC3 and has no cleanup step, so if it stops early there is nothing of
        ' its own to undo.
        t = "GruppiCogeRiclCee"
        t1 = "IdGruppoC1"
        Add_Index(t, t1)

        t1 = "GruppiCogeRiclCee"
        t = "IdGruppoC2"
        Add_Index(t1, t)

        t = "GruppiCogeRiclCee"
        t1 = "IdGruppoC3"
        Add_Index(t, t1)
    End Sub

End Module
