' Builds and runs SQL Server DDL that adds clustered primary keys and single-column nonclustered
' indexes, and reorganizes a fixed list of existing indexes. Every method writes its statement
' into the shared sql variable and runs it with Execute on either cn or cn_Synchro, and the error
' paths pass that same variable on, so they see the text that was being run. Indexes are named
' after the column they cover, which lets REORGANIZE_Index find one from a column and table name
' alone. The Synchro variants also show the current step in Creadblocale.lblStep3. Most errors are
' handled inside each method, so a caller working through many tables keeps going when one fails.
Partial Module AggiungiKeys
    ''' <summary>
    ''' Adds a clustered primary key named PK_ plus the table name, on cn. Chiave is pasted
    ''' unbracketed inside the parentheses, so a comma list such as "a, b" gives a composite key.
    ''' Example: AddKey("conti", "Idconto") yields ALTER TABLE conti ADD CONSTRAINT PK_conti PRIMARY
    ''' KEY CLUSTERED (Idconto). SQL Server rejects the statement if the table already has a primary
    ''' key, or if the key columns are nullable or hold duplicate values.
    ''' </summary>
    Private Sub AddKey(ByRef Tabella As String, ByRef Chiave As String)
        On Error GoTo errori
        sql = " BEGIN TRANSACTION"

        ' These SET options stay in effect for the rest of the connection's session; committing
        ' the transaction does not undo them, so later statements on cn also run with them. They
        ' are the settings SQL Server requires when indexes touch computed columns or indexed
        ' views.
        sql = sql & vbCrLf & " SET QUOTED_IDENTIFIER ON"
        sql = sql & vbCrLf & " SET ARITHABORT ON"
        sql = sql & vbCrLf & " SET NUMERIC_ROUNDABORT OFF"
        sql = sql & vbCrLf & " SET CONCAT_NULL_YIELDS_NULL ON"
        sql = sql & vbCrLf & " SET ANSI_NULLS ON"
        sql = sql & vbCrLf & " SET ANSI_PADDING ON"
        sql = sql & vbCrLf & " SET ANSI_WARNINGS ON"
        sql = sql & vbCrLf & " COMMIT"
        ' The settings are committed first, and the constraint is then added in a transaction of
        ' its own.
        sql = sql & vbCrLf & " BEGIN TRANSACTION"
        sql = sql & vbCrLf & " ALTER TABLE " & Tabella & " ADD CONSTRAINT"
        sql = sql & vbCrLf & " PK_" & Tabella & " PRIMARY KEY CLUSTERED "
        ' ON [PRIMARY] puts the clustered index, and with it the table's data rows, on the PRIMARY
        ' filegroup.
        sql = sql & vbCrLf & " (" & Chiave & ") WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"

        sql = sql & vbCrLf & " COMMIT"

        cn.Execute(sql)

        Exit Sub

errori:
        ' The error is only shown to the user. The sub then ends, and the caller carries on
        ' without being told that the key was not added.
        MsgBox(Err.Description)

    End Sub

    ''' <summary>
    ''' Builds the same DDL as AddKey but runs it on cn_Synchro and reports progress on the form. A
    ''' failure is passed to SalvaInTxtComando with the statement text instead of opening a message
    ''' box, so no dialog stops a run over many tables.
    ''' </summary>
    Private Sub AddKeySynchro(ByRef Tabella As String, ByRef Chiave As String)
        On Error GoTo errori

        Creadblocale.lblStep3.Text = "ADD INDEX " & Tabella & " " & Chiave
        ' Refresh repaints the label at once; the Execute call below is synchronous and holds the
        ' thread until the server answers.
        Creadblocale.lblStep3.Refresh()

        sql = " BEGIN TRANSACTION"

        sql = sql & vbCrLf & " SET QUOTED_IDENTIFIER ON"
        sql = sql & vbCrLf & " SET ARITHABORT ON"
        sql = sql & vbCrLf & " SET NUMERIC_ROUNDABORT OFF"
        sql = sql & vbCrLf & " SET CONCAT_NULL_YIELDS_NULL ON"
        sql = sql & vbCrLf & " SET ANSI_NULLS ON"
        sql = sql & vbCrLf & " SET ANSI_PADDING ON"
        sql = sql & vbCrLf & " SET ANSI_WARNINGS ON"
        sql = sql & vbCrLf & " COMMIT"
        sql = sql & vbCrLf & " BEGIN TRANSACTION"
        sql = sql & vbCrLf & " ALTER TABLE " & Tabella & " ADD CONSTRAINT"
        sql = sql & vbCrLf & " PK_" & Tabella & " PRIMARY KEY CLUSTERED "
        sql = sql & vbCrLf & " ( " & Chiave & ") WITH( STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]"

        sql = sql & vbCrLf & " COMMIT"

        cn_Synchro.Execute(sql)

        Exit Sub

errori:
        ' If the error came from the label lines above, sql still holds whatever statement the
        ' previous method left in it.
        Call SalvaInTxtComando(sql)

    End Sub

    ''' <summary>
    ''' Creates a nonclustered index on cn_Synchro, named after the column it covers. Any error, for
    ''' example when an index of that name already exists, ends the sub with no report.
    ''' </summary>
    Private Sub Add_IndexSynchro(ByRef Tabella As String, ByRef Chiave As String)

        On Error GoTo errori

        Creadblocale.lblStep3.Text = "ADD NON CLUSTERED INDEX " & Tabella & " " & Chiave
        Creadblocale.lblStep3.Refresh()

        sql = ""

        ' Chiave is bracketed both as the index name and as the column, so it must be a single
        ' column name. Example: ("Personale", "idsede") gives CREATE NONCLUSTERED INDEX [idsede]
        ' ON [Personale] ([idsede] Asc). Index names only have to be unique within a table, so the
        ' same column name can be used on many tables.
        sql = sql & vbCrLf & " CREATE NONCLUSTERED INDEX [" & Chiave & "] ON [" & Tabella & "]"
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "     [" & Chiave & "] Asc"
        sql = sql & vbCrLf & " ) "
        sql = sql & vbCrLf & " WITH (PAD_INDEX  = OFF, "
        sql = sql & vbCrLf & " STATISTICS_NORECOMPUTE  = OFF, "
        sql = sql & vbCrLf & " SORT_IN_TEMPDB = OFF, "
        sql = sql & vbCrLf & " IGNORE_DUP_KEY = OFF, "
        ' With DROP_EXISTING = OFF, the statement fails when the table already has an index with
        ' this name.
        sql = sql & vbCrLf & " DROP_EXISTING = OFF, "
        sql = sql & vbCrLf & " ONLINE = OFF, "
        sql = sql & vbCrLf & " ALLOW_ROW_LOCKS  = ON, "
        sql = sql & vbCrLf & " ALLOW_PAGE_LOCKS  = ON) ON [PRIMARY]"

        cn_Synchro.Execute(sql)

        Exit Sub
errori:

    End Sub

    ''' <summary>
    ''' Builds the same index as Add_IndexSynchro, but on cn and without a progress label. When the
    ''' first attempt fails, it retries once with DROP_EXISTING = ON.
    ''' </summary>
    Sub Add_Index(ByRef Tabella As String, ByRef Chiave As String)

        On Error GoTo errori

        sql = ""

        sql = sql & vbCrLf & " CREATE NONCLUSTERED INDEX [" & Chiave & "] ON [" & Tabella & "]"
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "     [" & Chiave & "] Asc"
        sql = sql & vbCrLf & " ) "
        sql = sql & vbCrLf & " WITH (PAD_INDEX  = OFF, "
        sql = sql & vbCrLf & " STATISTICS_NORECOMPUTE  = OFF, "
        sql = sql & vbCrLf & " SORT_IN_TEMPDB = OFF, "
        sql = sql & vbCrLf & " IGNORE_DUP_KEY = OFF, "
        sql = sql & vbCrLf & " DROP_EXISTING = OFF, "
        sql = sql & vbCrLf & " ONLINE = OFF, "
        sql = sql & vbCrLf & " ALLOW_ROW_LOCKS  = ON, "
        sql = sql & vbCrLf & " ALLOW_PAGE_LOCKS  = ON) ON [PRIMARY]"

        cn.Execute(sql)

        Exit Sub
' An error raised by the retry occurs while this handler is active, so it is not caught here; it
' goes up to the caller.
errori:

        sql = ""

        sql = sql & vbCrLf & " CREATE NONCLUSTERED INDEX [" & Chiave & "] ON [" & Tabella & "]"
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & "     [" & Chiave & "] Asc"
        sql = sql & vbCrLf & " ) "
        sql = sql & vbCrLf & " WITH (PAD_INDEX  = OFF, "
        sql = sql & vbCrLf & " STATISTICS_NORECOMPUTE  = OFF, "
        sql = sql & vbCrLf & " SORT_IN_TEMPDB = OFF, "
        sql = sql & vbCrLf & " IGNORE_DUP_KEY = OFF, "
        ' DROP_EXISTING = ON drops the existing index of this name and rebuilds it with this
        ' definition. It fails if no such index exists, so a failure with another cause, such as a
        ' missing column, will fail again here.
        sql = sql & vbCrLf & " DROP_EXISTING = ON, "
        sql = sql & vbCrLf & " ONLINE = OFF, "
        sql = sql & vbCrLf & " ALLOW_ROW_LOCKS  = ON, "
        sql = sql & vbCrLf & " ALLOW_PAGE_LOCKS  = ON) ON [PRIMARY]"

        cn.Execute(sql)
    End Sub

    ''' <summary>
    ''' Reorganizes a fixed list of indexes on cn, one column/table pair at a time, in the order
    ''' listed. REORGANIZE_Index handles its own errors, so a missing index or table skips only that
    ''' pair. The handler below logs sql, and Resume Next continues with the statement after the one
    ''' that failed.
    ''' </summary>
    Sub REORGANIZEKeys()
        On Error GoTo errori

        ' Arguments are column first, then table, which is the reverse of the order used by
        ' Add_Index.
        Call REORGANIZE_Index("DataReport", "partitadoppia")
        Call REORGANIZE_Index("DataFattura", "partitadoppia")
        Call REORGANIZE_Index("dataTransazione", "partitadoppia")
        Call REORGANIZE_Index("idContatto", "partitadoppia")
        Call REORGANIZE_Index("idconto", "partitadoppia")
        Call REORGANIZE_Index("IdGruppo", "partitadoppia")
        Call REORGANIZE_Index("idprogetto", "partitadoppia")
        Call REORGANIZE_Index("idprogettorendiconto", "partitadoppia")
        Call REORGANIZE_Index("idsede", "partitadoppia")
        Call REORGANIZE_Index("IdSedeAmm", "partitadoppia")
        Call REORGANIZE_Index("IdSedeCompetenza", "partitadoppia")
        Call REORGANIZE_Index("IdValuta", "partitadoppia")
        Call REORGANIZE_Index("numerotransazione", "partitadoppia")
        Call REORGANIZE_Index("Badge", "partitadoppia")
        Call REORGANIZE_Index("Loco", "partitadoppia")


        Call REORGANIZE_Index("NumeroTransazione", "partitadoppiaCollegate")
        Call REORGANIZE_Index("NumeroTransazione1", "partitadoppiacollegate")
        Call REORGANIZE_Index("NumeroTransazione2", "partitadoppiacollegate")
        Call REORGANIZE_Index("NumeroTransazione3", "partitadoppiacollegate")
        Call REORGANIZE_Index("idsede", "partitadoppiacollegate")


        Call REORGANIZE_Index("DataReport", "partitadoppiaextra")
        Call REORGANIZE_Index("DataFattura", "partitadoppiaextra")
        Call REORGANIZE_Index("dataTransazione", "partitadoppiaextra")
        Call REORGANIZE_Index("idContatto", "partitadoppiaextra")
        Call REORGANIZE_Index("idconto", "partitadoppiaextra")
        Call REORGANIZE_Index("IdGruppo", "partitadoppiaextra")
        Call REORGANIZE_Index("idprogetto", "partitadoppiaextra")
        Call REORGANIZE_Index("idprogettorendiconto", "partitadoppiaextra")
        Call REORGANIZE_Index("idsede", "partitadoppiaextra")
        Call REORGANIZE_Index("IdSedeAmm", "partitadoppiaextra")
        Call REORGANIZE_Index("IdSedeCompetenza", "partitadoppiaextra")
        Call REORGANIZE_Index("IdValuta", "partitadoppiaextra")
        Call REORGANIZE_Index("numerotransazione", "partitadoppiaextra")


        Call REORGANIZE_Index("IdAreaBil", "AreaBilOng")
        Call REORGANIZE_Index("IdAreaBil", "AreaBilProgetti")
        Call REORGANIZE_Index("IdProgetto", "AreaBilProgetti")

        Call REORGANIZE_Index("IdCodice", "GruppiCogeRiclCee")
        Call REORGANIZE_Index("IDMacroContiCoge", "GruppiCogeRiclCee")

        Call REORGANIZE_Index("Idconto", "banchesedi")
        Call REORGANIZE_Index("IdProgetto", "banchesedi")
        Call REORGANIZE_Index("IdSede", "banchesedi")
        Call REORGANIZE_Index("IdValuta", "banchesedi")

        Call REORGANIZE_Index("Id", "progetti")
        Call REORGANIZE_Index("IdDataBilancio", "progetti")
        Call REORGANIZE_Index("IdDate", "progetti")
        Call REORGANIZE_Index("IdDateEnd", "progetti")
        Call REORGANIZE_Index("IdDateProroga", "progetti")
        Call REORGANIZE_Index("IdDateStart", "progetti")
        Call REORGANIZE_Index("IdValutaReport", "progetti")
        Call REORGANIZE_Index("IdFinanziatore", "progetti")
        Call REORGANIZE_Index("IdSede", "progetti")

        Call REORGANIZE_Index("IdProgetto", "progettitermineHq")
        Call REORGANIZE_Index("IdProgettoPrincipale", "progettitermine")
        Call REORGANIZE_Index("Id", "progettitermine")
        Call REORGANIZE_Index("IdStato", "progettitermine")

        Call REORGANIZE_Index("IdProgetto", "Personale")
        Call REORGANIZE_Index("IdFunzione", "Personale")
        Call REORGANIZE_Index("DataContratto", "Personale")
        Call REORGANIZE_Index("IdTipoContributo", "Personale")
        Call REORGANIZE_Index("idContatto", "Personale")
        Call REORGANIZE_Index("Datastart", "Personale")
        Call REORGANIZE_Index("DataFine", "Personale")
        Call REORGANIZE_Index("idTipoContatto", "Personale")
        Call REORGANIZE_Index("idValuta", "Personale")
        Call REORGANIZE_Index("idConto", "Personale")
        Call REORGANIZE_Index("idsede", "Personale")

        Call REORGANIZE_Index("IdProposta", "PrevisionaleAnno")
        Call REORGANIZE_Index("Anno", "PrevisionaleAnno")
        Call REORGANIZE_Index("IdSedeCompetenza", "PrevisionaleAnno")
        Call REORGANIZE_Index("IdConto", "PrevisionaleAnno")
        Call REORGANIZE_Index("IdValuta", "PrevisionaleAnno")
        Call REORGANIZE_Index("IdRisorsa", "PrevisionaleAnno")
        Call REORGANIZE_Index("IdProposta", "PrevisionaleAnno")
        Call REORGANIZE_Index("IdConto", "PrevisionaleAnno")
        Call REORGANIZE_Index("IdProposta", "PrevisionaleAnno")
        Call REORGANIZE_Index("IdRisorsa", "PrevisionaleAnno")
        Call REORGANIZE_Index("idsedecompetenza", "PrevisionaleAnno")
        Call REORGANIZE_Index("IdValuta", "PrevisionaleAnno")

        Call REORGANIZE_Index("IdProgetto", "ProventiPartners")
        Call REORGANIZE_Index("IdValuta", "ProventiPartners")
        Call REORGANIZE_Index("idData", "ProventiPartners")
        Call REORGANIZE_Index("idSede", "ProventiPartners")
        Call REORGANIZE_Index("IdConto", "ProventiPartners")
        Call REORGANIZE_Index("IdTipoContributo", "ProventiPartners")

        Call REORGANIZE_Index("Idconto", "conti")
        Call REORGANIZE_Index("IdProgetto", "conti")
        Call REORGANIZE_Index("Idgruppo", "gruppicoge")
        Call REORGANIZE_Index("Idcontatto", "contatti")
        Call REORGANIZE_Index("Idtipoconto", "conti")
        Call REORGANIZE_Index("Idtipoconto", "tipi_di_conto")
        Call REORGANIZE_Index("Idgruppi", "gruppicoge")
        Call REORGANIZE_Index("Idgruppi", "conti")
        Call REORGANIZE_Index("Idmacro", "gruppicoge")
        Call REORGANIZE_Index("Idmastro", "conti")

        Call REORGANIZE_Index("IdAreaBil", "AreeBilanci")
        Call REORGANIZE_Index("NumeroTransazione", "PartitaDoppiaRipartizioni")
        Call REORGANIZE_Index("IdSede", "PartitaDoppiaRipartizioni")
        Call REORGANIZE_Index("NumeroTransazione", "PartitaDoppiaRipartizioni")
        Call REORGANIZE_Index("IdSede", "PartitaDoppiaRipartizioni")
        Call REORGANIZE_Index("IdMacroEts", "macroconticoge")
        Call REORGANIZE_Index("IdAreaEts", "AreaBilOng")
        Call REORGANIZE_Index("IdAreaEts", "AreaBilProgetti")

        Call REORGANIZE_Index("IDMacroP ", "PartitaDoppia")
        Call REORGANIZE_Index("IDModuloP ", "PartitaDoppia")
        Call REORGANIZE_Index("IDAreaBilP ", "PartitaDoppia")
        Call REORGANIZE_Index("IDQuadroP ", "PartitaDoppia")
        Call REORGANIZE_Index("IDGruppiP ", "PartitaDoppia")
        Call REORGANIZE_Index("EtsLocked", "PartitaDoppia")


        Call REORGANIZE_Index("IDMacroP ", "PartitaDoppiaEXTRA")
        Call REORGANIZE_Index("IDModuloP ", "PartitaDoppiaEXTRA")
        Call REORGANIZE_Index("IDAreaBilP ", "PartitaDoppiaEXTRA")
        Call REORGANIZE_Index("IDQuadroP ", "PartitaDoppiaEXTRA")
        Call REORGANIZE_Index("IDGruppiP ", "PartitaDoppiaEXTRA")

        Call REORGANIZE_Index("IdQuadro", "GruppiCoge")
        Call REORGANIZE_Index("IdAreaBil", "GruppiCoge")
        Call REORGANIZE_Index("IDBilCee", "GruppiCoge")
        Call REORGANIZE_Index("IdBilETS", "GruppiCoge")
        Call REORGANIZE_Index("IDAreaOng", "GruppiCoge")

        Call REORGANIZE_Index("IdAreaBil", "CONTI")
        Call REORGANIZE_Index("IdQuadro", "CONTI")
        Call REORGANIZE_Index("IdAreaEts", "CONTI")
        Call REORGANIZE_Index("IdGruppiEts", "CONTI")

        Call REORGANIZE_Index("IdGruppoC1", "GruppiCogeRiclCee")
        Call REORGANIZE_Index("IdGruppoC2", "GruppiCogeRiclCee")
        Call REORGANIZE_Index("IdGruppoC3", "GruppiCogeRiclCee")

        Call REORGANIZE_Index("Id ", "BilancioRiclETS")
        Call REORGANIZE_Index("IdModello", "BilancioRiclETS")
        Call REORGANIZE_Index("IdQuadro", "BilancioRiclETS")
        Call REORGANIZE_Index("IdArea", "BilancioRiclETS")
        Call REORGANIZE_Index("Par1", "BilancioRiclETS")
        Call REORGANIZE_Index("Par2", "BilancioRiclETS")
        Call REORGANIZE_Index("Par3", "BilancioRiclETS")
        Call REORGANIZE_Index("Par4", "BilancioRiclETS")
        Call REORGANIZE_Index("Par5", "BilancioRiclETS")
        Call REORGANIZE_Index("IdGruppi", "BilancioRiclETS")
        Call REORGANIZE_Index("IdEtsConn ", "BilancioRiclETS")

        Call REORGANIZE_Index("IdTipo", "BilancioRelazioneDiMissione")

        Call REORGANIZE_Index("IdTipo", "BilancioAreeAttETS")
        Call REORGANIZE_Index("IdArea", "BilancioAreeAttETS")
        Call REORGANIZE_Index("IdAreaAdO", "BilancioAreeAttETS")

        Call REORGANIZE_Index("Id", "BilancioQuadriETS")
        Call REORGANIZE_Index("IdModello", "BilancioQuadriETS")
        Call REORGANIZE_Index("IdQuadro", "BilancioQuadriETS")
        Call REORGANIZE_Index("IdQuadroCEE", "BilancioQuadriETS")
        Call REORGANIZE_Index("IdArea", "BilancioQuadriETS")

        ' The table name is not bracketed, so its trailing space is just whitespace in the SQL
        ' text.
        Call REORGANIZE_Index("Id", "BilancioQuadriETS_CashFlow ")
        Call REORGANIZE_Index("IdTipo", "BilancioQuadriETS_CashFlow ")
        Call REORGANIZE_Index("IdOrdine", "BilancioQuadriETS_CashFlow ")

        Call REORGANIZE_Index("Id", "BilancioRiclETSConn")
        Call REORGANIZE_Index("IdModello", "BilancioRiclETSConn")
        Call REORGANIZE_Index("IdQuadro", "BilancioRiclETSConn")
        Call REORGANIZE_Index("IdArea", "BilancioRiclETSConn")
        Call REORGANIZE_Index("IdGruppi", "BilancioRiclETSConn")
        Call REORGANIZE_Index("IdEcon", "BilancioRiclETSConn")
        Call REORGANIZE_Index("IdEcon", "BilRendicontoGestionaleConn")
        Call REORGANIZE_Index("IdNum", "BilancioRiclETSConnOneriCee")
        Call REORGANIZE_Index("IdQuadro", "BilancioRiclETSConnOneriCee")
        Call REORGANIZE_Index("IDMacroCee", "BilancioRiclETSConnOneriCee")
        Call REORGANIZE_Index("IdCodiceNew", "BilancioRiclETSConnOneriCee")
        Call REORGANIZE_Index("IdCodice", "BilancioRiclETSConnOneriCee")
        Call REORGANIZE_Index("IdGroup", "BilancioRiclETSConnOneriCee")
        Call REORGANIZE_Index("IdNumOrigine", "BilancioRiclETSConnOneriCee")
        Call REORGANIZE_Index("IdNumOneri", "BilancioRiclETSConnOneriCee")

        Exit Sub
errori:
        Call SalvaInTxtComando(sql)
        Resume Next
    End Sub

    ''' <summary>
    ''' ALTER INDEX ... REORGANIZE compacts and reorders the leaf pages of an existing index in
    ''' place, and the table stays available while it runs. The index is found by column name, so
    ''' this only reaches indexes named the way Add_Index and Add_IndexSynchro name them. Any error
    ''' ends the sub silently.
    ''' </summary>
    Private Sub REORGANIZE_Index(ByRef Chiave As String, ByRef Tabella As String)
        On Error GoTo errori
        sql = ""

        ' Tabella is not bracketed, unlike the index name, so a table name containing spaces or
        ' special characters would not parse.
        sql = sql & vbCrLf & " ALTER INDEX  [" & Chiave & "] ON " & Tabella & "  REORGANIZE "

        ' Runs on cn only; nothing here reorganizes the indexes on cn_Synchro.
        cn.Execute(sql)

        Exit Sub
errori:

    End Sub

End Module
