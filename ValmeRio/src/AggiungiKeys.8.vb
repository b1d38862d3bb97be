' Reorganizes a long, fixed list of SQL Server indexes over the cn_Synchro connection, one
' index-and-table pair at a time. The public sub walks the list. Before each call it loads the
' pair into its two locals. The private sub then builds a single ALTER INDEX ... REORGANIZE
' statement in sql, a variable declared outside both subs, and executes it. Each sub has its own
' On Error handler, so a pair naming an index or table that does not exist ends only that step.
' cn_Synchro must be open before the public sub runs, and afterwards sql holds the last statement
' built.
Partial Module AggiungiKeys

    ''' <summary>
    ''' Reorganizes a fixed list of indexes, one ALTER INDEX statement per pair of index name and
    ''' table. Each chiave is used as the index name, so a pair only does work when the table has an
    ''' index with exactly that name. The pairs run in the order listed and each one is its own
    ''' statement, so a pair that fails does not stop the ones after it. To add an index, append
    ''' another assignment pair and call in the same shape.
    ''' </summary>
    Public Sub REORGANIZEKeysSynchro()
        ' Any error raised by a statement in this sub sends control to Errore. That handler logs
        ' and then resumes at the next statement, so the list keeps going instead of aborting.
        On Error GoTo Errore
        ' Holds the index name for the current pair. The callee puts it between square brackets,
        ' so it must match the index name exactly, including any spaces inside the quotes.
        Dim chiave As String
        ' Holds the table name for the current pair. The callee writes it into the statement
        ' unbracketed, straight after ON.
        Dim tabella As String

        ' chiave and tabella are set again before every call. Both are passed ByRef, but the
        ' callee only reads them, so reusing the same two variables for every pair is enough.
        chiave = "DataReport"
        ' The partitadoppia block has fourteen pairs, from DataReport through Badge. The index
        ' names mix upper and lower case (idconto, IdGruppo, numerotransazione). Whether that
        ' matters depends on the database collation, since SQL Server matches index names under
        ' it.
        tabella = "partitadoppia"
        ' With the values just assigned, this call sends a line break followed by ALTER INDEX
        ' [DataReport] ON partitadoppia REORGANIZE. Every later call builds the same shape with
        ' its own pair.
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "DataFattura"
        tabella = "partitadoppia"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "dataTransazione"
        tabella = "partitadoppia"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "idContatto"
        tabella = "partitadoppia"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "idconto"
        tabella = "partitadoppia"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdGruppo"
        tabella = "partitadoppia"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "idprogetto"
        tabella = "partitadoppia"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "idprogettorendiconto"
        tabella = "partitadoppia"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "idsede"
        tabella = "partitadoppia"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdSedeAmm"
        tabella = "partitadoppia"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdSedeCompetenza"
        tabella = "partitadoppia"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdValuta"
        tabella = "partitadoppia"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "numerotransazione"
        tabella = "partitadoppia"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "Badge"
        tabella = "partitadoppia"
        ' Badge is reorganized only on partitadoppia. The partitadoppiaextra block further down
        ' has the other thirteen names but not this one.
        Call REORGANIZE_IndexSynchro(chiave, tabella)

        ' This table name has a capital C, and the four pairs after it use all lower case. Under a
        ' case-insensitive collation all five pairs address the same table. NumeroTransazione and
        ' NumeroTransazione1 to 3 are four separate index names, each sent exactly as written.
        chiave = "NumeroTransazione"
        tabella = "partitadoppiaCollegate"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "NumeroTransazione1"
        tabella = "partitadoppiacollegate"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "NumeroTransazione2"
        tabella = "partitadoppiacollegate"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "NumeroTransazione3"
        tabella = "partitadoppiacollegate"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "idsede"
        tabella = "partitadoppiacollegate"
        Call REORGANIZE_IndexSynchro(chiave, tabella)

        ' The partitadoppiaextra block repeats the partitadoppia index names in the same order,
        ' minus Badge. An index added to one of the two tables usually needs a pair in each block.
        chiave = "DataReport"
        tabella = "partitadoppiaextra"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "DataFattura"
        tabella = "partitadoppiaextra"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "dataTransazione"
        tabella = "partitadoppiaextra"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "idContatto"
        tabella = "partitadoppiaextra"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "idconto"
        tabella = "partitadoppiaextra"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdGruppo"
        tabella = "partitadoppiaextra"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "idprogetto"
        tabella = "partitadoppiaextra"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "idprogettorendiconto"
        tabella = "partitadoppiaextra"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "idsede"
        tabella = "partitadoppiaextra"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdSedeAmm"
        tabella = "partitadoppiaextra"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdSedeCompetenza"
        tabella = "partitadoppiaextra"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdValuta"
        tabella = "partitadoppiaextra"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "numerotransazione"
        tabella = "partitadoppiaextra"
        Call REORGANIZE_IndexSynchro(chiave, tabella)

        'AREE BILANCI
        chiave = "IdAreaBil"
        ' IdAreaBil is sent for both AreaBilOng and AreaBilProgetti. An index name only has to be
        ' unique within its table, so the same name can be reorganized on several tables.
        tabella = "AreaBilOng"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdAreaBil"
        tabella = "AreaBilProgetti"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdProgetto"
        tabella = "AreaBilProgetti"
        Call REORGANIZE_IndexSynchro(chiave, tabella)

        chiave = "IdCodice"
        ' Pairs for GruppiCogeRiclCee appear here and again later with IdGruppoC1 to IdGruppoC3.
        ' The list is not fully grouped by table, so search the whole sub for a table before
        ' adding a pair, or an index may be reorganized twice.
        tabella = "GruppiCogeRiclCee"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IDMacroContiCoge"
        tabella = "GruppiCogeRiclCee"
        Call REORGANIZE_IndexSynchro(chiave, tabella)

        chiave = "Idconto"
        ' The banchesedi block covers four indexes. Idconto here and IdConto elsewhere differ only
        ' in case, which matters only under a case-sensitive collation.
        tabella = "banchesedi"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdProgetto"
        tabella = "banchesedi"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdSede"
        tabella = "banchesedi"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdValuta"
        tabella = "banchesedi"
        Call REORGANIZE_IndexSynchro(chiave, tabella)

        chiave = "Id"
        ' Here the index name is just Id. The statement becomes ALTER INDEX [Id] ON progetti
        ' REORGANIZE, so this needs an index literally named Id. A primary key with a different
        ' name is not reached by this pair.
        tabella = "progetti"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdDataBilancio"
        tabella = "progetti"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdDate"
        tabella = "progetti"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdDateEnd"
        tabella = "progetti"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdDateProroga"
        tabella = "progetti"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdDateStart"
        tabella = "progetti"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdValutaReport"
        tabella = "progetti"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdFinanziatore"
        tabella = "progetti"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdSede"
        tabella = "progetti"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdProgetto"
        ' progettitermineHq gets a single pair. The three pairs after it target progettitermine, a
        ' different table name.
        tabella = "progettitermineHq"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdProgettoPrincipale"
        tabella = "progettitermine"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "Id"
        tabella = "progettitermine"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdStato"
        tabella = "progettitermine"
        Call REORGANIZE_IndexSynchro(chiave, tabella)


        chiave = "IdProgetto"
        ' The Personale block has eleven pairs. Two of them, Datastart and DataFine, are
        ' date-named indexes, and they are reorganized the same way as the id-named ones.
        tabella = "Personale"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdFunzione"
        tabella = "Personale"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "DataContratto"
        tabella = "Personale"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdTipoContributo"
        tabella = "Personale"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "idContatto"
        tabella = "Personale"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "Datastart"
        tabella = "Personale"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "DataFine"
        tabella = "Personale"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "idTipoContatto"
        tabella = "Personale"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "idValuta"
        tabella = "Personale"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "idConto"
        tabella = "Personale"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "idsede"
        tabella = "Personale"
        Call REORGANIZE_IndexSynchro(chiave, tabella)

        chiave = "IdProposta"
        ' In the PrevisionaleAnno block, IdProposta is sent three times and IdConto, IdValuta and
        ' IdRisorsa twice each. idsedecompetenza also repeats IdSedeCompetenza apart from case.
        ' Each repeat is a separate Execute of an identical statement for the same index.
        tabella = "PrevisionaleAnno"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "Anno"
        tabella = "PrevisionaleAnno"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdSedeCompetenza"
        tabella = "PrevisionaleAnno"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdConto"
        tabella = "PrevisionaleAnno"
        Call REORGANIZE_IndexSynchro(chiave, tabella)

        ' From here the PrevisionaleAnno pairs repeat names already sent above. Removing or
        ' reordering them changes only how many statements run, not which indexes are covered.
        chiave = "IdValuta"
        tabella = "PrevisionaleAnno"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdRisorsa"
        tabella = "PrevisionaleAnno"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdProposta"
        tabella = "PrevisionaleAnno"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdConto"
        tabella = "PrevisionaleAnno"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdProposta"
        tabella = "PrevisionaleAnno"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdRisorsa"
        tabella = "PrevisionaleAnno"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "idsedecompetenza"
        tabella = "PrevisionaleAnno"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdValuta"
        tabella = "PrevisionaleAnno"
        Call REORGANIZE_IndexSynchro(chiave, tabella)


        chiave = "IdProgetto"
        ' ProventiPartners gets six pairs. idData and idSede are written in mixed case, so the
        ' collation rule from the partitadoppia block applies here too.
        tabella = "ProventiPartners"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdValuta"
        tabella = "ProventiPartners"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "idData"
        tabella = "ProventiPartners"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "idSede"
        tabella = "ProventiPartners"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdConto"
        tabella = "ProventiPartners"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdTipoContributo"
        tabella = "ProventiPartners"
        Call REORGANIZE_IndexSynchro(chiave, tabella)


        chiave = "Idconto"
        ' This block mixes conti, gruppicoge, contatti and tipi_di_conto. More pairs for CONTI,
        ' the same name in capitals, appear further down, so the conti indexes are spread over two
        ' places in the list.
        tabella = "conti"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdProgetto"
        tabella = "conti"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "Idgruppo"
        tabella = "gruppicoge"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "Idcontatto"
        tabella = "contatti"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "Idtipoconto"
        tabella = "conti"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "Idtipoconto"
        tabella = "tipi_di_conto"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        ' Idgruppi is sent for gruppicoge and then for conti. The name does not carry over between
        ' the two pairs; each pair only works if its own table has an index with that exact name.
        chiave = "Idgruppi"
        tabella = "gruppicoge"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "Idgruppi"
        tabella = "conti"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "Idmacro"
        tabella = "gruppicoge"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "Idmastro"
        tabella = "conti"
        Call REORGANIZE_IndexSynchro(chiave, tabella)

        chiave = "Idcontatto"
        ' donatori gets three pairs. Idcontatto was already used for contatti above, and the same
        ' name is sent again here against a different table.
        tabella = "donatori"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "DataInizio"
        tabella = "donatori"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "idTipoContatto"
        tabella = "donatori"
        Call REORGANIZE_IndexSynchro(chiave, tabella)

        chiave = "Idcontatto"
        ' The DonazioniRicevute block has seven pairs. Idcontatto and Iddonazione are lower-case
        ' variants of names that other Donazioni tables use as IdContatto and IdDonazione.
        tabella = "DonazioniRicevute"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "Iddonazione"
        tabella = "DonazioniRicevute"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "DataDonazione"
        tabella = "DonazioniRicevute"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdBeneficiario"
        tabella = "DonazioniRicevute"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdConto"
        tabella = "DonazioniRicevute"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdContoInvii"
        tabella = "DonazioniRicevute"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdControparte"
        tabella = "DonazioniRicevute"
        Call REORGANIZE_IndexSynchro(chiave, tabella)

        chiave = "IdCorrispondente"
        ' The DonazioniAperte block has twelve pairs. A failure on one of them, for example an
        ' index that was dropped, is absorbed inside the callee, and the next assignment runs
        ' normally.
        tabella = "DonazioniAperte"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdBeneficiario"
        tabella = "DonazioniAperte"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "DataInizio"
        tabella = "DonazioniAperte"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdConto"
        tabella = "DonazioniAperte"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdArea"
        tabella = "DonazioniAperte"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdStato"
        tabella = "DonazioniAperte"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdProgetto"
        tabella = "DonazioniAperte"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdSponsor"
        tabella = "DonazioniAperte"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdContoSad"
        tabella = "DonazioniAperte"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdContoPartner"
        tabella = "DonazioniAperte"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdDestinatario"
        tabella = "DonazioniAperte"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdReferente"
        tabella = "DonazioniAperte"
        Call REORGANIZE_IndexSynchro(chiave, tabella)

        chiave = "IdDonazioneRicevuta"
        ' The DonazioniIncassi block is the longest single-table block, with seventeen pairs. It
        ' is split by a blank line after IdSedeamm, but the pairs after the gap still target the
        ' same table.
        tabella = "DonazioniIncassi"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdDonazione"
        tabella = "DonazioniIncassi"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "DataInizio"
        tabella = "DonazioniIncassi"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "DataFine"
        tabella = "DonazioniIncassi"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "DataDonazione"
        tabella = "DonazioniIncassi"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdContatto"
        tabella = "DonazioniIncassi"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdBeneficiario"
        tabella = "DonazioniIncassi"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdSedeamm"
        tabella = "DonazioniIncassi"
        Call REORGANIZE_IndexSynchro(chiave, tabella)

        ' The DonazioniIncassi list continues here with IdConto through IdSedeCompetenza on the
        ' same table.
        chiave = "IdConto"
        tabella = "DonazioniIncassi"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdContocp"
        tabella = "DonazioniIncassi"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdProgetto"
        tabella = "DonazioniIncassi"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdContoOng"
        tabella = "DonazioniIncassi"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdPeriodo"
        tabella = "DonazioniIncassi"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdContoPartner"
        tabella = "DonazioniIncassi"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "idOrigeCompensazione"
        tabella = "DonazioniIncassi"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "DataReport"
        tabella = "DonazioniIncassi"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdSedeCompetenza"
        tabella = "DonazioniIncassi"
        Call REORGANIZE_IndexSynchro(chiave, tabella)

        chiave = "IdDonazione"
        ' The DonazioniInviate block has eleven pairs, including NumeroTransazione. That name is
        ' also used on partitadoppiaCollegate and PartitaDoppiaRipartizioni.
        tabella = "DonazioniInviate"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdContatto"
        tabella = "DonazioniInviate"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdBanca"
        tabella = "DonazioniInviate"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "NumeroTransazione"
        tabella = "DonazioniInviate"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdSede"
        tabella = "DonazioniInviate"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "DataFine"
        tabella = "DonazioniInviate"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "DataTrasferimento"
        tabella = "DonazioniInviate"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdRigaIncasso"
        tabella = "DonazioniInviate"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdConto"
        tabella = "DonazioniInviate"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdDistinta"
        tabella = "DonazioniInviate"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdCorrispondente"
        tabella = "DonazioniInviate"
        Call REORGANIZE_IndexSynchro(chiave, tabella)

        chiave = "IdDonazione"
        ' DonazioniDettagli gets four pairs, among them IdOrigine and IdControparte. IdControparte
        ' is sent for DonazioniRicevute as well.
        tabella = "DonazioniDettagli"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdOrigine"
        tabella = "DonazioniDettagli"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdControparte"
        tabella = "DonazioniDettagli"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "DataCampagna"
        tabella = "DonazioniDettagli"
        Call REORGANIZE_IndexSynchro(chiave, tabella)

        chiave = "IdAreaBil"
        ' AreeBilanci gets a single pair. It is a different table name from AreaBilOng and
        ' AreaBilProgetti, even though all three use IdAreaBil.
        tabella = "AreeBilanci"
        Call REORGANIZE_IndexSynchro(chiave, tabella)

        chiave = "NumeroTransazione"
        ' PartitaDoppiaRipartizioni gets NumeroTransazione and IdSede here. The two pairs are sent
        ' again, unchanged, in the next block.
        tabella = "PartitaDoppiaRipartizioni"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdSede"
        tabella = "PartitaDoppiaRipartizioni"
        Call REORGANIZE_IndexSynchro(chiave, tabella)

        ' These two pairs are identical to the ones just above, so each of the two indexes
        ' receives a second REORGANIZE statement in a row.
        chiave = "NumeroTransazione"
        tabella = "PartitaDoppiaRipartizioni"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdSede"
        tabella = "PartitaDoppiaRipartizioni"
        Call REORGANIZE_IndexSynchro(chiave, tabella)


        chiave = "IdMacroEts"
        ' IdAreaEts is sent for AreaBilOng and AreaBilProgetti. Those tables were already visited
        ' with IdAreaBil near the top, so the list reaches each of them twice under different
        ' index names.
        tabella = "macroconticoge"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdAreaEts"
        tabella = "AreaBilOng"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdAreaEts"
        tabella = "AreaBilProgetti"
        Call REORGANIZE_IndexSynchro(chiave, tabella)

        'CAMPO CONTI E PARTITE DOPPIE UNA MATRICE
        chiave = "IDMacroP "
        ' The space before the closing quote ends up inside the brackets, as [IDMacroP ], so it is
        ' sent as part of the delimited index name. The same holds for the other names in this
        ' block that end in a space. PartitaDoppia differs from partitadoppia only in case.
        tabella = "PartitaDoppia"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IDModuloP "
        tabella = "PartitaDoppia"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IDAreaBilP "
        tabella = "PartitaDoppia"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IDQuadroP "
        tabella = "PartitaDoppia"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IDGruppiP "
        tabella = "PartitaDoppia"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        ' EtsLocked is written without a trailing space. It appears only for PartitaDoppia; the
        ' PartitaDoppiaEXTRA block below stops at IDGruppiP.
        chiave = "EtsLocked"
        tabella = "PartitaDoppia"
        Call REORGANIZE_IndexSynchro(chiave, tabella)

        'CAMPO CONTI E PARTITE DOPPIE UNA MATRICE
        chiave = "IDMacroP "
        ' This block repeats the previous five index names, with the same trailing spaces inside
        ' the brackets, for PartitaDoppiaEXTRA. PartitaDoppiaEXTRA is the upper-case spelling of
        ' partitadoppiaextra used earlier.
        tabella = "PartitaDoppiaEXTRA"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IDModuloP "
        tabella = "PartitaDoppiaEXTRA"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IDAreaBilP "
        tabella = "PartitaDoppiaEXTRA"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IDQuadroP "
        tabella = "PartitaDoppiaEXTRA"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IDGruppiP "
        tabella = "PartitaDoppiaEXTRA"
        Call REORGANIZE_IndexSynchro(chiave, tabella)

        chiave = "IdQuadro"
        ' GruppiCoge gets five pairs here, including IDBilCee and IDBilETS. Its lower-case
        ' spelling, gruppicoge, was used in the conti block above.
        tabella = "GruppiCoge"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdAreaBil"
        tabella = "GruppiCoge"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IDBilCee"
        tabella = "GruppiCoge"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IDBilETS"
        tabella = "GruppiCoge"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IDAreaOng"
        tabella = "GruppiCoge"
        Call REORGANIZE_IndexSynchro(chiave, tabella)

        chiave = "IdAreaBil"
        ' CONTI gets four pairs. Then the list switches back to GruppiCogeRiclCee for IdGruppoC1
        ' to IdGruppoC3, so a single block here covers two tables.
        tabella = "CONTI"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdQuadro"
        tabella = "CONTI"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdAreaEts"
        tabella = "CONTI"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdGruppiEts"
        tabella = "CONTI"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        ' IdGruppoC1, C2 and C3 are three separate index names on GruppiCogeRiclCee. They run
        ' after IdCodice and IDMacroContiCoge were sent for that table much earlier.
        chiave = "IdGruppoC1"
        tabella = "GruppiCogeRiclCee"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdGruppoC2"
        tabella = "GruppiCogeRiclCee"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdGruppoC3"
        tabella = "GruppiCogeRiclCee"
        Call REORGANIZE_IndexSynchro(chiave, tabella)

        chiave = "Id "
        ' The trailing space in "Id " is inside the brackets, unlike the table-name case noted
        ' further down. The statement is therefore ALTER INDEX [Id ] ON BilancioRiclETS
        ' REORGANIZE.
        tabella = "BilancioRiclETS"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdModello"
        tabella = "BilancioRiclETS"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdQuadro"
        tabella = "BilancioRiclETS"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdArea"
        tabella = "BilancioRiclETS"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        ' Par1 to Par5 are five consecutive pairs on BilancioRiclETS, each a separate index name
        ' sent in its own statement.
        chiave = "Par1"
        tabella = "BilancioRiclETS"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "Par2"
        tabella = "BilancioRiclETS"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "Par3"
        tabella = "BilancioRiclETS"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "Par4"
        tabella = "BilancioRiclETS"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "Par5"
        tabella = "BilancioRiclETS"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdGruppi"
        tabella = "BilancioRiclETS"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        ' IdEtsConn also carries a trailing space, which is sent inside the brackets like the Id
        ' pair at the top of this block.
        chiave = "IdEtsConn "
        tabella = "BilancioRiclETS"
        Call REORGANIZE_IndexSynchro(chiave, tabella)

        chiave = "IdTipo"
        ' IdTipo is sent for BilancioRelazioneDiMissione and then for BilancioAreeAttETS. Each
        ' pair is checked independently against its own table.
        tabella = "BilancioRelazioneDiMissione"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdTipo"
        tabella = "BilancioAreeAttETS"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdArea"
        tabella = "BilancioAreeAttETS"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdAreaAdO"
        tabella = "BilancioAreeAttETS"
        Call REORGANIZE_IndexSynchro(chiave, tabella)

        chiave = "Id"
        ' The BilancioQuadriETS block has five pairs. IdQuadro and IdArea repeat names from
        ' BilancioRiclETS, but they point at this table's own indexes.
        tabella = "BilancioQuadriETS"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdModello"
        tabella = "BilancioQuadriETS"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdQuadro"
        tabella = "BilancioQuadriETS"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdQuadroCEE"
        tabella = "BilancioQuadriETS"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdArea"
        tabella = "BilancioQuadriETS"
        Call REORGANIZE_IndexSynchro(chiave, tabella)

        ' The trailing space in this table name does no harm. The table name is not bracketed in
        ' the statement, so the space is just whitespace before REORGANIZE.
        chiave = "Id"
        tabella = "BilancioQuadriETS_CashFlow "
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdTipo"
        tabella = "BilancioQuadriETS_CashFlow "
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdOrdine"
        tabella = "BilancioQuadriETS_CashFlow "
        Call REORGANIZE_IndexSynchro(chiave, tabella)

        chiave = "Id"
        ' The BilancioRiclETSConn block shares Id, IdModello, IdQuadro, IdArea and IdGruppi with
        ' BilancioRiclETS and adds IdEcon.
        tabella = "BilancioRiclETSConn"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdModello"
        tabella = "BilancioRiclETSConn"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdQuadro"
        tabella = "BilancioRiclETSConn"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdArea"
        tabella = "BilancioRiclETSConn"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdGruppi"
        tabella = "BilancioRiclETSConn"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdEcon"
        tabella = "BilancioRiclETSConn"
        Call REORGANIZE_IndexSynchro(chiave, tabella)

        chiave = "IdEcon"
        ' BilRendicontoGestionaleConn gets one pair, IdEcon, the same index name just sent for
        ' BilancioRiclETSConn.
        tabella = "BilRendicontoGestionaleConn"
        Call REORGANIZE_IndexSynchro(chiave, tabella)


        chiave = "IdNum"
        ' The BilancioRiclETSConnOneriCee block has eight pairs and ends the list. A new pair
        ' added after it must still come before the Exit Sub below, or it will never run.
        tabella = "BilancioRiclETSConnOneriCee"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdQuadro"
        tabella = "BilancioRiclETSConnOneriCee"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IDMacroCee"
        tabella = "BilancioRiclETSConnOneriCee"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdCodiceNew"
        tabella = "BilancioRiclETSConnOneriCee"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdCodice"
        tabella = "BilancioRiclETSConnOneriCee"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdGroup"
        tabella = "BilancioRiclETSConnOneriCee"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdNumOrigine"
        tabella = "BilancioRiclETSConnOneriCee"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        chiave = "IdNumOneri"
        tabella = "BilancioRiclETSConnOneriCee"
        Call REORGANIZE_IndexSynchro(chiave, tabella)
        ' Exit Sub keeps the normal path from falling into Errore and logging the last statement
        ' again.
        Exit Sub
' Control reaches this label only by a jump from an error raised in this sub's own statements.
' When it arrives here, sql still holds the text left by the last call to REORGANIZE_IndexSynchro.
Errore:

        ' sql is module-level and was last set by REORGANIZE_IndexSynchro, so the log receives the
        ' most recently built statement text.
        Call SalvaInTxtComando(sql)
        ' Resume Next continues at the statement after the one that raised the error, so one
        ' failure costs at most that single step of the list.
        Resume Next
    End Sub

    ''' <summary>
    ''' Runs ALTER INDEX ... REORGANIZE for one named index on one table over cn_Synchro. In SQL
    ''' Server a reorganize runs online and compacts and reorders the leaf level in place. It does
    ''' not rebuild the index and does not update its statistics.
    ''' </summary>
    Private Sub REORGANIZE_IndexSynchro(ByRef Chiave As String, ByRef Tabella As String)
        ' Any error here jumps to Errore and the sub returns with the error cleared. That includes
        ' a missing index, a missing table or a connection that is not open. The caller then
        ' simply continues with its next pair.
        On Error GoTo Errore

        ' The reset is required because sql is shared. Without it, each call would append to every
        ' earlier statement and send them all again as one batch. For example, the third call
        ' would execute three ALTER INDEX statements.
        sql = ""

        ' Only the index name is bracketed; the table name goes in as given. A table name
        ' containing spaces or a reserved word must therefore be passed already bracketed, and a
        ' "]" inside chiave would close the bracket early. The leading vbCrLf is only whitespace.
        ' Example: chiave "idconto" with tabella "partitadoppia" produces ALTER INDEX [idconto] ON
        ' partitadoppia REORGANIZE.
        sql = sql & vbCrLf & " ALTER INDEX  [" & Chiave & "] ON " & Tabella & "  REORGANIZE "
        ' cn_Synchro must already be open. On a closed or unset connection ADODB raises an error
        ' that the handler below absorbs, so every pair in the list would be skipped.
        cn_Synchro.Execute(sql)
        ' Exit Sub returns once Execute has succeeded. The Errore block below is entered only by
        ' the jump set up at the start of this sub.
        Exit Sub
' Nothing is logged on this path. Falling through to End Sub ends the call and leaves no error for
' the caller to see.
Errore:

    End Sub
End Module
