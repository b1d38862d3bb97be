' Module part that switches IDENTITY_INSERT off for the session held by the shared object cn. It
' also uses the shared string sql as a buffer for the text of a stored procedure. The work follows
' a fixed order: build the procedure, run it, run the same catalog query directly, then name each
' table by hand. If cn is not open, every statement fails silently and nothing changes, because
' errors are never raised to the caller.
Partial Module CreaTabelle_14


    ''' <summary>
    ''' Turns IDENTITY_INSERT off for user tables in two passes. The first pass builds its
    ''' statements from the catalog and covers every table that has an identity column. The
    ''' second pass names each table listed below. A failing statement does not stop the rest, so
    ''' the method always runs to the end and reports no error to its caller.
    ''' </summary>
    Public Sub AzzeraII()
        ' From here on, each failing Execute just moves on to the next line. An unknown table, a
        ' table with no identity column, a CREATE of a procedure that already exists, or a closed
        ' connection is therefore skipped and not reported. Err is neither read nor cleared
        ' anywhere below.
        On Error Resume Next


        ' sql is shared state, so it is reset before the procedure text is appended. Otherwise
        ' text left from earlier use would be prefixed to CREATE PROCEDURE and break the batch.
        sql = ""
        ' Every piece is appended after a vbCrLf, so the batch starts with a line break. SQL
        ' Server skips leading whitespace, so CREATE PROCEDURE is still the first statement of the
        ' batch, as that statement requires.
        sql += vbCrLf + "CREATE PROCEDURE SpegniIdInsert"
        sql += vbCrLf + "AS"
        sql += vbCrLf + "BEGIN"
        ' NVARCHAR(MAX) keeps the built script from being cut short when many tables have an
        ' identity column. Each table adds one line of about forty characters plus its quoted
        ' names.
        sql += vbCrLf + "Declare @cmd NVARCHAR(MAX)"
        ' The SELECT yields one line of text per identity column. SQL Server allows at most one
        ' identity column per table, so this gives one SET statement per table. For example, a
        ' table Acquisti in schema dbo yields SET IDENTITY_INSERT [dbo].[Acquisti] OFF followed by
        ' a line feed.
        sql += vbCrLf + "    Set @cmd = CAST((Select 'SET IDENTITY_INSERT ' + "
        ' QUOTENAME wraps the schema and table names in brackets, so names with spaces or reserved
        ' words still parse. The schema is taken from the catalog, so tables outside the default
        ' schema are reached too, unlike in the second pass.
        sql += vbCrLf + "             QUOTENAME(OBJECT_SCHEMA_NAME(t.object_id)) + '.' + "
        sql += vbCrLf + "             QUOTENAME(t.name) + ' OFF' + CHAR(10)"
        sql += vbCrLf + "             FROM sys.columns c "
        sql += vbCrLf + "             JOIN sys.tables t On t.object_id = c.object_id"
        ' Only columns flagged as identity are kept. Joining sys.tables limits the rows to user
        ' tables, so views and system objects with identity columns are left out.
        sql += vbCrLf + "             WHERE c.is_identity = 1 "
        ' FOR XML PATH('') with no element name glues all rows into one string. CAST turns that
        ' XML result back into text that sp_executesql can run. ORDER BY 1 sorts by the built text
        ' itself, so statements run in order of quoted schema and then table name.
        sql += vbCrLf + "             ORDER BY 1 For XML PATH('')) AS NVARCHAR(MAX))"
        ' sp_executesql runs the whole newline-separated script as one batch inside the
        ' procedure's scope.
        sql += vbCrLf + "EXEC sp_executesql @cmd"
        sql += vbCrLf + "End"
        ' This creates a permanent object in the database, not a temporary one. On the first call
        ' the procedure is created. On later calls the CREATE fails because the name is taken, and
        ' under On Error Resume Next the procedure already stored is used unchanged.
        cn.Execute(sql)
        ' A batch that starts with a procedure name runs that procedure without an EXEC keyword,
        ' because SQL Server accepts this form for the first statement of a batch.
        cn.Execute("SpegniIdInsert")
        ' A SET run inside the procedure is undone when the procedure returns, so the statements it
        ' builds are also fetched and run here, where they last for the session of cn.
        cn.Execute(cn.Execute("Select CAST((Select 'SET IDENTITY_INSERT ' + QUOTENAME(OBJECT_SCHEMA_NAME(t.object_id)) + '.' + QUOTENAME(t.name) + ' OFF' + CHAR(10) FROM sys.columns c JOIN sys.tables t On t.object_id = c.object_id WHERE c.is_identity = 1 ORDER BY 1 For XML PATH('')) AS NVARCHAR(MAX))").Fields(0).Value)


        ' Second pass. Each name is unqualified and unquoted, so SQL Server resolves it against
        ' the default schema of the user on cn. A name with no matching table, or a table without
        ' an identity column, makes SQL Server raise an error, which is skipped. Setting OFF on a
        ' table where it is already off is accepted.
        cn.Execute("set identity_insert AbilitazioneAccessi OFF")

        cn.Execute("set identity_insert Acquisti OFF")

        cn.Execute("set identity_insert AcquistiPagamenti OFF")

        cn.Execute("set identity_insert AltriDebiti OFF")

        cn.Execute("set identity_insert AltriDebitiPagamenti OFF")

        cn.Execute("set identity_insert AltriPagamenti OFF")

        cn.Execute("set identity_insert AreaBilOng OFF")

        cn.Execute("set identity_insert AreaBilProgetti OFF")

        cn.Execute("set identity_insert AreeBilanci OFF")

        cn.Execute("set identity_insert AreeGeografiche OFF")

        cn.Execute("set identity_insert AreeProgetti OFF")

        cn.Execute("set identity_insert AreeStati OFF")

        cn.Execute("set identity_insert Avvioprogetto OFF")

        cn.Execute("set identity_insert Banca OFF")

        ' Banca and banche are separate statements for separate names. Whether letter case alone
        ' could make two names distinct depends on the database collation, which this code does
        ' not set.
        cn.Execute("set identity_insert banche OFF")

        cn.Execute("set identity_insert beneficiari OFF")

        cn.Execute("set identity_insert bilanciomastri OFF")

        cn.Execute("set identity_insert BilancioRiassunto OFF")

        cn.Execute("set identity_insert BilancioRiassuntoDettagliato OFF")

        cn.Execute("set identity_insert BilancioRiassuntoMcs OFF")

        cn.Execute("set identity_insert BilancioRiassuntoMcsDettagliato OFF")

        cn.Execute("set identity_insert BolleDettaglio OFF")

        cn.Execute("set identity_insert BolleIntestazione OFF")

        cn.Execute("set identity_insert BollePiede OFF")

        cn.Execute("set identity_insert BudgetMensili OFF")

        cn.Execute("set identity_insert BudgetOng OFF")

        cn.Execute("set identity_insert BudgetPagamenti OFF")

        cn.Execute("set identity_insert BudgetsAttività OFF")

        cn.Execute("set identity_insert BudgetsCoFinanziati OFF")

        cn.Execute("set identity_insert BudgetsCoFinanziatori OFF")

        cn.Execute("set identity_insert BudgetsMae OFF")

        cn.Execute("set identity_insert BudgetsMaeQuote OFF")

        cn.Execute("set identity_insert BudgetVenditeIncassi OFF")

        cn.Execute("set identity_insert BudgetVenditeMensili OFF")

        cn.Execute("set identity_insert bustedettaglio OFF")

        cn.Execute("set identity_insert BustePagaLocoLocalCharges OFF")

        cn.Execute("set identity_insert bustetabellacontiutili OFF")

        ' Calls run strictly one after another on the same session. Each table's setting is
        ' independent, so moving, adding or removing a line affects only that table.
        cn.Execute("set identity_insert bustetesta OFF")

        cn.Execute("set identity_insert BusteTestaPagamento OFF")

        cn.Execute("set identity_insert cambi OFF")

        cn.Execute("set identity_insert CambiDiretti OFF")

        cn.Execute("set identity_insert CambiInfoEuro OFF")

        cn.Execute("set identity_insert CambiUic OFF")

        cn.Execute("set identity_insert cashbalance OFF")

        cn.Execute("set identity_insert chiamate OFF")

        cn.Execute("set identity_insert chiusura OFF")

        cn.Execute("set identity_insert ClientiAnticipoFatture OFF")

        cn.Execute("set identity_insert ClientiCrediti OFF")

        cn.Execute("set identity_insert ClientiIncassi OFF")

        cn.Execute("set identity_insert ClientiRiba OFF")

        cn.Execute("set identity_insert ClientiRibaEmesse OFF")

        cn.Execute("set identity_insert CodiceRegione OFF")

        cn.Execute("set identity_insert CodiciTributo OFF")

        cn.Execute("set identity_insert CollegamentoBanche OFF")

        cn.Execute("set identity_insert CollegamentoContiEvdarex OFF")

        cn.Execute("set identity_insert CollegamentoDescrizioniEvdarex OFF")

        cn.Execute("set identity_insert CollegamentoProgettiEvdarex OFF")

        cn.Execute("set identity_insert comuni OFF")

        cn.Execute("set identity_insert CondizioniPagamento OFF")

        cn.Execute("set identity_insert CondizioniPagamentoDecorrenza OFF")

        cn.Execute("set identity_insert CondizioniPagamentoTipoIncasso OFF")

        cn.Execute("set identity_insert contatoreND OFF")

        cn.Execute("set identity_insert contatorepd OFF")

        cn.Execute("set identity_insert contatti OFF")

        cn.Execute("set identity_insert contattidaelenco OFF")

        cn.Execute("set identity_insert contattiIndAmm OFF")

        cn.Execute("set identity_insert contattiIndSped OFF")

        cn.Execute("set identity_insert contattiRinnovi OFF")

        cn.Execute("set identity_insert conti OFF")

        cn.Execute("set identity_insert contiTitoli OFF")

        cn.Execute("set identity_insert contiapertura OFF")

        cn.Execute("set identity_insert ContiDipendenze OFF")

        cn.Execute("set identity_insert ContiForfait OFF")

        cn.Execute("set identity_insert contributi OFF")

        cn.Execute("set identity_insert countryrapresentative OFF")

        cn.Execute("set identity_insert CubiBItem OFF")

        cn.Execute("set identity_insert datereport OFF")

        cn.Execute("set identity_insert DatiAzienda OFF")

        cn.Execute("set identity_insert DatiGenerali OFF")

        ' Underscores and digits after a leading letter make a regular identifier, so this name
        ' needs no brackets.
        cn.Execute("set identity_insert DERGESCU_2094_Scuola_di_Derge OFF")

        cn.Execute("set identity_insert descrizione OFF")

        cn.Execute("set identity_insert descrizione_buste_paga OFF")

        cn.Execute("set identity_insert DipAnagrafica OFF")

        cn.Execute("set identity_insert DipBudget OFF")

        cn.Execute("set identity_insert DipCartellini OFF")

        cn.Execute("set identity_insert DipCcnl OFF")

        cn.Execute("set identity_insert DipCenco OFF")

        cn.Execute("set identity_insert DipContratti OFF")

        cn.Execute("set identity_insert DipGiornilavoro OFF")

        cn.Execute("set identity_insert DipOrariLavoro OFF")

        cn.Execute("set identity_insert DipTipo OFF")

        cn.Execute("set identity_insert directorybackup OFF")

        cn.Execute("set identity_insert directoryhq OFF")

        cn.Execute("set identity_insert directorysede OFF")

        cn.Execute("set identity_insert dizionario OFF")

        cn.Execute("set identity_insert Dodicesimi OFF")

        cn.Execute("set identity_insert ElaborazioniBilanci OFF")

        cn.Execute("set identity_insert ElencoFiles OFF")

        cn.Execute("set identity_insert ElencoFilesScadenze OFF")

        cn.Execute("set identity_insert elencoreports OFF")

        cn.Execute("set identity_insert elencosedi OFF")

        cn.Execute("set identity_insert ElencoSediDipendenze OFF")

        cn.Execute("set identity_insert ElencoTabelle OFF")

        cn.Execute("set identity_insert ElencoTabelleInstallazione OFF")

        cn.Execute("set identity_insert ErroriBilancio OFF")

        cn.Execute("set identity_insert F24Debiti OFF")

        cn.Execute("set identity_insert F24Gruppi OFF")

        cn.Execute("set identity_insert F24Pagamenti OFF")

        cn.Execute("set identity_insert F24Riclassifica OFF")

        cn.Execute("set identity_insert FatturaDettaglio OFF")

        cn.Execute("set identity_insert FatturaIntestazione OFF")

        cn.Execute("set identity_insert FatturaPiede OFF")

        cn.Execute("set identity_insert FattureTipi OFF")

        cn.Execute("set identity_insert finanziatore OFF")

        cn.Execute("set identity_insert FornitoriAcquisti OFF")

        cn.Execute("set identity_insert FornitoriAcquistiPagamenti OFF")

        cn.Execute("set identity_insert FornitoriDebiti OFF")

        cn.Execute("set identity_insert FornitoriPagamenti OFF")

        cn.Execute("set identity_insert funzione OFF")

        cn.Execute("set identity_insert gruppicoge OFF")

        cn.Execute("set identity_insert GruppiCogeRiclCee OFF")

        cn.Execute("set identity_insert GruppiCogeRiclCeeNew OFF")

        ' Accented letters such as à are letters under SQL Server's identifier rules, so the name
        ' is valid unquoted. It still reaches the server intact only if cn sends the command text
        ' as Unicode.
        cn.Execute("set identity_insert IndiceStagionalità OFF")

        cn.Execute("set identity_insert indirizzomail OFF")

        cn.Execute("set identity_insert info_amministrative OFF")

        cn.Execute("set identity_insert InserimentoProgettoBRIVERIA OFF")

        cn.Execute("set identity_insert IvaAliquotaStandard OFF")

        cn.Execute("set identity_insert IvaMensile OFF")

        cn.Execute("set identity_insert IvaSezionale OFF")

        cn.Execute("set identity_insert IvaTabellaContiUtili OFF")

        cn.Execute("set identity_insert IvaTipoTrattamento OFF")

        cn.Execute("set identity_insert IvaTrattamento OFF")

        cn.Execute("set identity_insert Lettera OFF")

        cn.Execute("set identity_insert link_programma OFF")

        cn.Execute("set identity_insert LiquidazioneIva OFF")

        cn.Execute("set identity_insert Lotti OFF")

        cn.Execute("set identity_insert LottiDettaglio OFF")

        cn.Execute("set identity_insert macroconticoge OFF")

        cn.Execute("set identity_insert Mutui OFF")

        cn.Execute("set identity_insert MutuiRate OFF")

        cn.Execute("set identity_insert MutuiTipi OFF")

        cn.Execute("set identity_insert NaturaServizi OFF")

        cn.Execute("set identity_insert NotaDescrizone OFF")

        cn.Execute("set identity_insert NotaDettaglio OFF")

        cn.Execute("set identity_insert NotaIntestazione OFF")

        cn.Execute("set identity_insert NoteDiDebito OFF")

        cn.Execute("set identity_insert ongconti OFF")

        cn.Execute("set identity_insert openreports OFF")

        cn.Execute("set identity_insert openreportsbank OFF")

        cn.Execute("set identity_insert openreportscash OFF")

        cn.Execute("set identity_insert OrdineBilancio OFF")

        cn.Execute("set identity_insert OrdineDettaglio OFF")

        cn.Execute("set identity_insert ordineIntestazione OFF")

        cn.Execute("set identity_insert OrdinePiede OFF")

        cn.Execute("set identity_insert ParametriValoriStorici OFF")

        cn.Execute("set identity_insert partitadoppia OFF")

        cn.Execute("set identity_insert PartitaDoppiaCDO OFF")

        cn.Execute("set identity_insert PartitadoppiaCoFinanziatori OFF")

        cn.Execute("set identity_insert PartitaDoppiaDiffCambi OFF")

        cn.Execute("set identity_insert partitadoppiaIntra OFF")

        cn.Execute("set identity_insert PartitaDoppiaRipartizioni OFF")

        cn.Execute("set identity_insert PartitaDoppiaValuta OFF")

        cn.Execute("set identity_insert PDoppiaDipendenze OFF")

        ' The extra spaces around OFF are ignored by the SQL parser, so this statement behaves
        ' like the others.
        cn.Execute("set identity_insert Periodi  OFF ")

        cn.Execute("set identity_insert Personale OFF")

        cn.Execute("set identity_insert PersonaleAcconti OFF")

        cn.Execute("set identity_insert Personaledettagli OFF")

        cn.Execute("set identity_insert PortafoglioCrediti OFF")

        cn.Execute("set identity_insert PortafoglioDisponibile OFF")

        cn.Execute("set identity_insert PortafoglioSbf OFF")

        cn.Execute("set identity_insert PreparaPagamentiSad OFF")

        cn.Execute("set identity_insert PreparaPagamentiSadBRIVERIA OFF")

        cn.Execute("set identity_insert Previsionale OFF")

        cn.Execute("set identity_insert progetti OFF")

        cn.Execute("set identity_insert progettiarchivio OFF")

        ' The two passes overlap: any table here with an identity column in the default schema was
        ' already handled by the catalog query above. Repeating OFF leaves it off.
        cn.Execute("set identity_insert ProgettiAttività OFF")

        cn.Execute("set identity_insert ProgettiDettaglioAttività OFF")

        cn.Execute("set identity_insert ProgettiDettaglioImmobilizzi OFF")

        cn.Execute("set identity_insert ProgettiDettaglioImmobilizziPagamenti OFF")

        cn.Execute("set identity_insert progettiLotti OFF")

        cn.Execute("set identity_insert ProgettiProposta_AttivitàBudget OFF")

        cn.Execute("set identity_insert Progettiproposte OFF")

        cn.Execute("set identity_insert ProgettiProposte_1ObiettivoGenerale OFF")

        cn.Execute("set identity_insert ProgettiProposte_2ObiettivoSpecifico OFF")

        cn.Execute("set identity_insert ProgettiProposte_Attività OFF")

        cn.Execute("set identity_insert ProgettiProposte_AttivitàDettaglio OFF")

        cn.Execute("set identity_insert Progettiproposte_beneficiari OFF")

        cn.Execute("set identity_insert ProgettiProposte_CondizioniEsterne OFF")

        cn.Execute("set identity_insert ProgettiProposte_Conti OFF")

        cn.Execute("set identity_insert Progettiproposte_contributi OFF")

        cn.Execute("set identity_insert Progettiproposte_datereport OFF")

        cn.Execute("set identity_insert ProgettiProposte_FontiVerifica OFF")

        cn.Execute("set identity_insert ProgettiProposte_Indicatori OFF")

        cn.Execute("set identity_insert Progettiproposte_info_amministrative OFF")

        cn.Execute("set identity_insert Progettiproposte_personale OFF")

        cn.Execute("set identity_insert ProgettiProposte_RisultatiAttesi OFF")

        cn.Execute("set identity_insert Progettiproposte_teamprogetti OFF")

        cn.Execute("set identity_insert progettiServizi OFF")

        cn.Execute("set identity_insert progettitermine OFF")

        cn.Execute("set identity_insert ProgettiTermineHq OFF")

        ' A name listed here that does not exist in the database fails alone and is skipped. It
        ' does not prevent the tables after it from being processed.
        cn.Execute("set identity_insert provaConti OFF")

        cn.Execute("set identity_insert ProventiForfait OFF")

        cn.Execute("set identity_insert ProventiPartners OFF")

        cn.Execute("set identity_insert ProventiRicavi OFF")

        cn.Execute("set identity_insert RibaDistinte OFF")

        cn.Execute("set identity_insert RibaInsolute OFF")

        cn.Execute("set identity_insert risorse OFF")

        cn.Execute("set identity_insert ruoloong OFF")

        cn.Execute("set identity_insert Scadenze OFF")

        cn.Execute("set identity_insert ScadenzeIncassi OFF")

        cn.Execute("set identity_insert ScadenzeMensili OFF")

        cn.Execute("set identity_insert ScadenzePagamenti OFF")

        cn.Execute("set identity_insert sede OFF")

        cn.Execute("set identity_insert sedecentrale OFF")

        cn.Execute("set identity_insert settore OFF")

        cn.Execute("set identity_insert settori OFF")

        cn.Execute("set identity_insert sottosettori OFF")

        cn.Execute("set identity_insert StagionalitàAnalisiX OFF")

        cn.Execute("set identity_insert StagionalitàMesi OFF")

        cn.Execute("set identity_insert StampaIva OFF")

        cn.Execute("set identity_insert StampaLgg OFF")

        cn.Execute("set identity_insert stati OFF")

        cn.Execute("set identity_insert tabellacontiutili OFF")

        cn.Execute("set identity_insert TabellaContiUtiliContributi OFF")

        cn.Execute("set identity_insert TabellaContiUtiliFatture OFF")

        cn.Execute("set identity_insert TabellaContiUtiliTransfersHq OFF")

        cn.Execute("set identity_insert TabellaMae OFF")

        cn.Execute("set identity_insert TabellaRiba OFF")

        cn.Execute("set identity_insert TabellaContiSpesoSede OFF")

        cn.Execute("set identity_insert TabellaUilityConti OFF")

        cn.Execute("set identity_insert tabellecontatori OFF")

        cn.Execute("set identity_insert teamprogetti OFF")

        cn.Execute("set identity_insert tipi_di_conto OFF")

        cn.Execute("set identity_insert tipilistino OFF")

        cn.Execute("set identity_insert tipo_infoamministrative OFF")

        cn.Execute("set identity_insert tipoanagrafica OFF")

        cn.Execute("set identity_insert TipoAnagraficaCPartite OFF")

        cn.Execute("set identity_insert tipocontatto OFF")

        cn.Execute("set identity_insert tipocontributo OFF")


        cn.Execute("set identity_insert TmpBilancio OFF")

        cn.Execute("set identity_insert TmpBilancioRiassunto OFF")

        cn.Execute("set identity_insert TmpBilancioRiassuntoA3 OFF")

        cn.Execute("set identity_insert TmpBilancioTmp OFF")

        cn.Execute("set identity_insert TmpTotaliBilancio OFF")

        cn.Execute("set identity_insert Transfershq OFF")

        cn.Execute("set identity_insert ValoriStartUp OFF")

        cn.Execute("set identity_insert valoristorici OFF")

        cn.Execute("set identity_insert ValoriStoriciParametri OFF")

        cn.Execute("set identity_insert ValoriStoriciTemp OFF")

        cn.Execute("set identity_insert valute OFF")

        ' Last named table. The sub then ends with every setting applied to cn's session. These
        ' settings stay in force only while that session lasts and are not stored in the database.
        cn.Execute("set identity_insert ZoneGeografiche OFF")


    End Sub
End Module
