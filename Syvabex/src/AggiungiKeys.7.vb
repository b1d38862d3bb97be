' Runs a fixed series of SQL Server ALTER INDEX ... REORGANIZE statements over the cn_Synchro
' connection, one for each pair of index name and table. The public routine supplies the pairs in
' order. For each pair, the private routine shows progress on the Creadblocale form, builds the
' statement into the shared sql variable and executes it. Each failure is caught inside the
' private routine, which passes the statement text to SalvaInTxtComando, so a missing or failing
' index does not stop the ones after it. Both routines use the same sql variable, so the statement
' built last is the one any handler logs.
Partial Module AggiungiKeys

    ''' <summary>
    ''' Reorganizes the indexes table by table in the order written; no call depends on a value
    ''' produced by an earlier one.
    ''' </summary>
    Public Sub REORGANIZEKeysSynchro()

        ' This handler only receives errors raised outside the helper, because the helper traps
        ' its own errors and returns normally.
        On Error GoTo errHandler
        ' The first argument becomes the bracketed index name and the second the table name, so
        ' this call runs ALTER INDEX [DataReport] ON partitadoppia REORGANIZE.
        REORGANIZE_IndexSynchro("DataReport", "partitadoppia")
        REORGANIZE_IndexSynchro("DataFattura", "partitadoppia")
        REORGANIZE_IndexSynchro("dataTransazione", "partitadoppia")
        REORGANIZE_IndexSynchro("idContatto", "partitadoppia")
        REORGANIZE_IndexSynchro("idconto", "partitadoppia")
        REORGANIZE_IndexSynchro("IdGruppo", "partitadoppia")
        REORGANIZE_IndexSynchro("idprogetto", "partitadoppia")
        REORGANIZE_IndexSynchro("idprogettorendiconto", "partitadoppia")
        REORGANIZE_IndexSynchro("idsede", "partitadoppia")
        REORGANIZE_IndexSynchro("IdSedeAmm", "partitadoppia")
        REORGANIZE_IndexSynchro("IdSedeCompetenza", "partitadoppia")
        REORGANIZE_IndexSynchro("IdValuta", "partitadoppia")
        REORGANIZE_IndexSynchro("numerotransazione", "partitadoppia")
        REORGANIZE_IndexSynchro("Badge", "partitadoppia")
        REORGANIZE_IndexSynchro("Loco", "partitadoppia")

        ' Table names are written in mixed case, such as partitadoppiaCollegate and
        ' partitadoppiacollegate; whether they name the same table depends on the database
        ' collation.
        REORGANIZE_IndexSynchro("NumeroTransazione", "partitadoppiaCollegate")
        REORGANIZE_IndexSynchro("NumeroTransazione1", "partitadoppiacollegate")
        REORGANIZE_IndexSynchro("NumeroTransazione2", "partitadoppiacollegate")
        REORGANIZE_IndexSynchro("NumeroTransazione3", "partitadoppiacollegate")
        REORGANIZE_IndexSynchro("idsede", "partitadoppiacollegate")

        ' Same index names as for partitadoppia, without Badge and Loco.
        REORGANIZE_IndexSynchro("DataReport", "partitadoppiaextra")
        REORGANIZE_IndexSynchro("DataFattura", "partitadoppiaextra")
        REORGANIZE_IndexSynchro("dataTransazione", "partitadoppiaextra")
        REORGANIZE_IndexSynchro("idContatto", "partitadoppiaextra")
        REORGANIZE_IndexSynchro("idconto", "partitadoppiaextra")
        REORGANIZE_IndexSynchro("IdGruppo", "partitadoppiaextra")
        REORGANIZE_IndexSynchro("idprogetto", "partitadoppiaextra")
        REORGANIZE_IndexSynchro("idprogettorendiconto", "partitadoppiaextra")
        REORGANIZE_IndexSynchro("idsede", "partitadoppiaextra")
        REORGANIZE_IndexSynchro("IdSedeAmm", "partitadoppiaextra")
        REORGANIZE_IndexSynchro("IdSedeCompetenza", "partitadoppiaextra")
        REORGANIZE_IndexSynchro("IdValuta", "partitadoppiaextra")
        REORGANIZE_IndexSynchro("numerotransazione", "partitadoppiaextra")

        ' From here on, each group targets the indexes of one lookup, project or budget table, and
        ' each call issues its own statement.
        REORGANIZE_IndexSynchro("IdAreaBil", "AreaBilOng")
        REORGANIZE_IndexSynchro("IdAreaBil", "AreaBilProgetti")
        REORGANIZE_IndexSynchro("IdProgetto", "AreaBilProgetti")

        REORGANIZE_IndexSynchro("IdCodice", "GruppiCogeRiclCee")
        REORGANIZE_IndexSynchro("IDMacroContiCoge", "GruppiCogeRiclCee")

        REORGANIZE_IndexSynchro("Idconto", "banchesedi")
        REORGANIZE_IndexSynchro("IdProgetto", "banchesedi")
        REORGANIZE_IndexSynchro("IdSede", "banchesedi")
        REORGANIZE_IndexSynchro("IdValuta", "banchesedi")

        REORGANIZE_IndexSynchro("Id", "progetti")
        REORGANIZE_IndexSynchro("IdDataBilancio", "progetti")
        REORGANIZE_IndexSynchro("IdDate", "progetti")
        REORGANIZE_IndexSynchro("IdDateEnd", "progetti")
        REORGANIZE_IndexSynchro("IdDateProroga", "progetti")
        REORGANIZE_IndexSynchro("IdDateStart", "progetti")
        REORGANIZE_IndexSynchro("IdValutaReport", "progetti")
        REORGANIZE_IndexSynchro("IdFinanziatore", "progetti")
        REORGANIZE_IndexSynchro("IdSede", "progetti")

        REORGANIZE_IndexSynchro("IdProgetto", "progettitermineHq")

        REORGANIZE_IndexSynchro("IdProgettoPrincipale", "progettitermine")
        REORGANIZE_IndexSynchro("Id", "progettitermine")
        REORGANIZE_IndexSynchro("IdStato", "progettitermine")

        REORGANIZE_IndexSynchro("IdProgetto", "Personale")
        REORGANIZE_IndexSynchro("IdFunzione", "Personale")
        REORGANIZE_IndexSynchro("DataContratto", "Personale")
        REORGANIZE_IndexSynchro("IdTipoContributo", "Personale")
        REORGANIZE_IndexSynchro("idContatto", "Personale")
        REORGANIZE_IndexSynchro("Datastart", "Personale")
        REORGANIZE_IndexSynchro("DataFine", "Personale")
        REORGANIZE_IndexSynchro("idTipoContatto", "Personale")
        REORGANIZE_IndexSynchro("idValuta", "Personale")
        REORGANIZE_IndexSynchro("idConto", "Personale")
        REORGANIZE_IndexSynchro("idsede", "Personale")

        ' Some PrevisionaleAnno pairs appear again below; every call is executed as written, with
        ' nothing checking for duplicates.
        REORGANIZE_IndexSynchro("IdProposta", "PrevisionaleAnno")
        REORGANIZE_IndexSynchro("Anno", "PrevisionaleAnno")
        REORGANIZE_IndexSynchro("IdSedeCompetenza", "PrevisionaleAnno")
        REORGANIZE_IndexSynchro("IdConto", "PrevisionaleAnno")
        REORGANIZE_IndexSynchro("IdValuta", "PrevisionaleAnno")
        REORGANIZE_IndexSynchro("IdRisorsa", "PrevisionaleAnno")

        REORGANIZE_IndexSynchro("IdProposta", "PrevisionaleAnno")
        REORGANIZE_IndexSynchro("IdConto", "PrevisionaleAnno")
        REORGANIZE_IndexSynchro("IdProposta", "PrevisionaleAnno")
        REORGANIZE_IndexSynchro("IdRisorsa", "PrevisionaleAnno")

        REORGANIZE_IndexSynchro("idsedecompetenza", "PrevisionaleAnno")
        REORGANIZE_IndexSynchro("IdValuta", "PrevisionaleAnno")

        REORGANIZE_IndexSynchro("IdProgetto", "ProventiPartners")
        REORGANIZE_IndexSynchro("IdValuta", "ProventiPartners")
        REORGANIZE_IndexSynchro("idData", "ProventiPartners")
        REORGANIZE_IndexSynchro("idSede", "ProventiPartners")
        REORGANIZE_IndexSynchro("IdConto", "ProventiPartners")
        REORGANIZE_IndexSynchro("IdTipoContributo", "ProventiPartners")

        REORGANIZE_IndexSynchro("Idconto", "conti")
        REORGANIZE_IndexSynchro("IdProgetto", "conti")

        REORGANIZE_IndexSynchro("Idgruppo", "gruppicoge")
        REORGANIZE_IndexSynchro("Idcontatto", "contatti")
        REORGANIZE_IndexSynchro("Idtipoconto", "conti")
        REORGANIZE_IndexSynchro("Idtipoconto", "tipi_di_conto")
        REORGANIZE_IndexSynchro("Idgruppi", "gruppicoge")
        REORGANIZE_IndexSynchro("Idgruppi", "conti")
        REORGANIZE_IndexSynchro("Idmacro", "gruppicoge")
        REORGANIZE_IndexSynchro("Idmastro", "conti")
        REORGANIZE_IndexSynchro("IdAreaBil", "AreeBilanci")


        REORGANIZE_IndexSynchro("NumeroTransazione", "PartitaDoppiaRipartizioni")
        REORGANIZE_IndexSynchro("IdSede", "PartitaDoppiaRipartizioni")


        REORGANIZE_IndexSynchro("NumeroTransazione", "PartitaDoppiaRipartizioni")
        REORGANIZE_IndexSynchro("IdSede", "PartitaDoppiaRipartizioni")

        REORGANIZE_IndexSynchro("IdMacroEts", "macroconticoge")
        REORGANIZE_IndexSynchro("IdAreaEts", "AreaBilOng")
        REORGANIZE_IndexSynchro("IdAreaEts", "AreaBilProgetti")

        ' These index names end in a space, and the space stays inside the brackets of the
        ' generated statement, for example [IDMacroP ].
        REORGANIZE_IndexSynchro("IDMacroP ", "PartitaDoppia")
        REORGANIZE_IndexSynchro("IDModuloP ", "PartitaDoppia")
        REORGANIZE_IndexSynchro("IDAreaBilP ", "PartitaDoppia")
        REORGANIZE_IndexSynchro("IDQuadroP ", "PartitaDoppia")
        REORGANIZE_IndexSynchro("IDGruppiP ", "PartitaDoppia")
        REORGANIZE_IndexSynchro("EtsLocked", "PartitaDoppia")

        REORGANIZE_IndexSynchro("IDMacroP ", "PartitaDoppiaEXTRA")
        REORGANIZE_IndexSynchro("IDModuloP ", "PartitaDoppiaEXTRA")
        REORGANIZE_IndexSynchro("IDAreaBilP ", "PartitaDoppiaEXTRA")
        REORGANIZE_IndexSynchro("IDQuadroP ", "PartitaDoppiaEXTRA")
        REORGANIZE_IndexSynchro("IDGruppiP ", "PartitaDoppiaEXTRA")

        REORGANIZE_IndexSynchro("IdQuadro", "GruppiCoge")
        REORGANIZE_IndexSynchro("IdAreaBil", "GruppiCoge")
        REORGANIZE_IndexSynchro("IDBilCee", "GruppiCoge")
        REORGANIZE_IndexSynchro("IdBilETS", "GruppiCoge")
        REORGANIZE_IndexSynchro("IDAreaOng", "GruppiCoge")

        REORGANIZE_IndexSynchro("IdAreaBil", "CONTI")
        REORGANIZE_IndexSynchro("IdQuadro", "CONTI")
        REORGANIZE_IndexSynchro("IdAreaEts", "CONTI")
        REORGANIZE_IndexSynchro("IdGruppiEts", "CONTI")

        REORGANIZE_IndexSynchro("IdGruppoC1", "GruppiCogeRiclCee")
        REORGANIZE_IndexSynchro("IdGruppoC2", "GruppiCogeRiclCee")
        REORGANIZE_IndexSynchro("IdGruppoC3", "GruppiCogeRiclCee")

        ' Names with a trailing space, such as "Id " here and "BilancioQuadriETS_CashFlow " below,
        ' are sent exactly as given.
        REORGANIZE_IndexSynchro("Id ", "BilancioRiclETS")
        REORGANIZE_IndexSynchro("IdModello", "BilancioRiclETS")
        REORGANIZE_IndexSynchro("IdQuadro", "BilancioRiclETS")
        REORGANIZE_IndexSynchro("IdArea", "BilancioRiclETS")
        REORGANIZE_IndexSynchro("Par1", "BilancioRiclETS")
        REORGANIZE_IndexSynchro("Par2", "BilancioRiclETS")
        REORGANIZE_IndexSynchro("Par3", "BilancioRiclETS")
        REORGANIZE_IndexSynchro("Par4", "BilancioRiclETS")
        REORGANIZE_IndexSynchro("Par5", "BilancioRiclETS")
        REORGANIZE_IndexSynchro("IdGruppi", "BilancioRiclETS")
        REORGANIZE_IndexSynchro("IdEtsConn ", "BilancioRiclETS")

        REORGANIZE_IndexSynchro("IdTipo", "BilancioRelazioneDiMissione")

        REORGANIZE_IndexSynchro("IdTipo", "BilancioAreeAttETS")
        REORGANIZE_IndexSynchro("IdArea", "BilancioAreeAttETS")
        REORGANIZE_IndexSynchro("IdAreaAdO", "BilancioAreeAttETS")

        REORGANIZE_IndexSynchro("Id", "BilancioQuadriETS")
        REORGANIZE_IndexSynchro("IdModello", "BilancioQuadriETS")
        REORGANIZE_IndexSynchro("IdQuadro", "BilancioQuadriETS")
        REORGANIZE_IndexSynchro("IdQuadroCEE", "BilancioQuadriETS")
        REORGANIZE_IndexSynchro("IdArea", "BilancioQuadriETS")

        REORGANIZE_IndexSynchro("Id", "BilancioQuadriETS_CashFlow ")
        REORGANIZE_IndexSynchro("IdTipo", "BilancioQuadriETS_CashFlow ")
        REORGANIZE_IndexSynchro("IdOrdine", "BilancioQuadriETS_CashFlow ")

        REORGANIZE_IndexSynchro("Id", "BilancioRiclETSConn")
        REORGANIZE_IndexSynchro("IdModello", "BilancioRiclETSConn")
        REORGANIZE_IndexSynchro("IdQuadro", "BilancioRiclETSConn")
        REORGANIZE_IndexSynchro("IdArea", "BilancioRiclETSConn")
        REORGANIZE_IndexSynchro("IdGruppi", "BilancioRiclETSConn")
        REORGANIZE_IndexSynchro("IdEcon", "BilancioRiclETSConn")
        REORGANIZE_IndexSynchro("IdEcon", "BilRendicontoGestionaleConn")

        REORGANIZE_IndexSynchro("IdNum", "BilancioRiclETSConnOneriCee")
        REORGANIZE_IndexSynchro("IdQuadro", "BilancioRiclETSConnOneriCee")
        REORGANIZE_IndexSynchro("IDMacroCee", "BilancioRiclETSConnOneriCee")
        REORGANIZE_IndexSynchro("IdCodiceNew", "BilancioRiclETSConnOneriCee")
        REORGANIZE_IndexSynchro("IdCodice", "BilancioRiclETSConnOneriCee")
        REORGANIZE_IndexSynchro("IdGroup", "BilancioRiclETSConnOneriCee")
        REORGANIZE_IndexSynchro("IdNumOrigine", "BilancioRiclETSConnOneriCee")
        REORGANIZE_IndexSynchro("IdNumOneri", "BilancioRiclETSConnOneriCee")


        ' Keeps normal completion from falling into the handler.
        Exit Sub
errHandler:
        ' Logs the module-level sql text, which holds the statement the helper built most
        ' recently.
        SalvaInTxtComando(sql)
        ' Continues with the statement after the one that raised, so the remaining reorganize
        ' calls still run.
        Resume Next


    End Sub
    ''' <summary>
    ''' Chiave is used as the index name and Tabella as the table name; neither parameter is
    ''' assigned here, so the ByRef strings of the callers stay unchanged.
    ''' </summary>
    Private Sub REORGANIZE_IndexSynchro(ByRef Chiave As String, ByRef Tabella As String)

        ' Any error, from updating the label or from Execute, jumps to errHandler below, where it
        ' is logged and the sub ends normally, so the caller never sees it.
        On Error GoTo errHandler

        ' Shows the table first and then the index, e.g. "Reorganize INDEX progetti IdSede".
        Creadblocale.lblStep3.Text = "Reorganize INDEX " & Tabella & " " & Chiave
        ' Refresh repaints the label at once; the calls run one after another on the calling
        ' thread, so without it the text may not change until the whole sequence returns.
        Creadblocale.lblStep3.Refresh()

        ' Clearing the shared sql first makes sure only this statement is sent and logged, with no
        ' text left over from the previous call.
        sql = ""

        ' The text starts with the line break from vbCrLf. Only the index name is bracketed; the
        ' table name is inserted as given. REORGANIZE defragments the existing index in place
        ' rather than rebuilding it.
        sql = sql & vbCrLf & " ALTER INDEX  [" & Chiave & "] ON " & Tabella & "  REORGANIZE "


        ' Depends on cn_Synchro being ready to execute; if the call fails, the handler below logs
        ' the statement and the sequence moves on.
        cn_Synchro.Execute(sql)

        ' On success, returns before the handler.
        Exit Sub
' Reached on any error in this sub, with sql holding the statement for this pair if the error came
' from Execute, or only an empty string if it came from the label update.
errHandler:
        ' The error is not raised again; after logging, End Sub returns to REORGANIZEKeysSynchro
        ' as if the statement had succeeded.
        SalvaInTxtComando(sql)


    End Sub
End Module
