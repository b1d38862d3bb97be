' Fills the database named by Nome_Database in one long procedure driven from the Creadblocale
' form. It first tidies two tables over cn, then calls the Export_ routines in a fixed order,
' moving ProgressBar1 through the module field nr and naming each group on lblStep3. C_Sede goes
' to the site-scoped routines, while ExportPSlip and I_NonExportBuste switch whole groups off. It
' then reopens cn_Synchro on CoGeDatiLoco, walks its progetti rows and copies each project's
' budget table from Nome_Db with an INSERT ... SELECT. One handler, L0, reports every error and
' resumes, so the run never stops early.
Imports ADODB

Module ExpTabelleCalls14
    ''' <summary>
    ''' Running position of the progress bar in bar units, kept as a Double so fractional steps of
    ''' Maximum / 100 add up without being lost; it is converted with CInt only when written to
    ''' ProgressBar1.Value, and it is reset at the start of every call.
    ''' </summary>
    Private nr As Double

    ''' <summary>
    ''' Nome_Database names the destination database: it is passed to every Export_ call and is
    ''' concatenated into the INSERT target of the budget copy. C_Sede is passed only to the
    ''' routines that take a site argument. Both parameters are read but never reassigned here.
    ''' </summary>
    Public Sub EsportaDatabase(ByRef Nome_Database As String, ByRef C_Sede As Double)
        ' From here on, any runtime error jumps to L0, which shows Err.Description and resumes at
        ' the statement after the one that failed. A failing step therefore leaves its table
        ' unexported while every later step still runs, and the caller is never told that anything
        ' failed.
        On Error GoTo L0

        nr = 100
        ' Each step adds one hundredth of Maximum, so the bar can take at most about a hundred
        ' steps before Value would pass Maximum. Setting a WinForms ProgressBar beyond its Maximum
        ' raises an error, which L0 would report as a message box. Adding export steps above the
        ' snap to Maximum further down must keep the step count within that limit.
        nr = Creadblocale.ProgressBar1.Maximum / 100


        ' Replaces NULL EtsLocked values with 0 in PartitaDoppia on cn before Export_partitadoppia
        ' runs further down, so the rows it exports carry 0 instead of NULL in that column.
        sql = "UPDATE PartitaDoppia set EtsLocked=0 where EtsLocked IS NULL "
        cn.Execute(sql)
        ' Builds a DELETE that removes each ContattiSedi row for which contatti already has a row
        ' with the same IdContatto and IdSede. It runs before Export_contatti and
        ' Export_ContattiSedi, so those exports never see such pairs in both tables.
        sql = "delete"
        sql += vbCrLf & "FROM  ContattiSedi"
        sql += vbCrLf & "WHERE EXISTS"
        sql += vbCrLf & "        (SELECT IdContatto"
        sql += vbCrLf & "           FROM contatti"
        sql += vbCrLf & "           WHERE  (IdContatto = ContattiSedi.idContatto) AND (IdSede = ContattiSedi.idSede))"
        cn.Execute(sql)

        ' Worked example of the step pattern repeated below: with Maximum = 250 the step is 2.5,
        ' so nr goes 2.5, 5, 7.5, 10, 12.5. CInt rounds halves to the nearest even number, giving
        ' Values of 5, 8, 10 and 12, so the bar can stand still for a step or jump by one more
        ' than expected.
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        ' Refresh repaints the label at once. The exports run synchronously on the form's thread,
        ' so without it the new text might not be drawn until the whole run gives control back.
        Creadblocale.lblStep3.Text = "Esporta Tabelle.........Elenco Tabelle Form Synchro"
        Creadblocale.lblStep3.Refresh()
        ' Every Export_ call in this first block receives only the destination name, with no site
        ' filter.
        Export_ElencoTabelleFormSynchro(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_AreeGeografiche(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_AreeGeograficheSede(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_AreeStati(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_AreeBilanci(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)

        ' Export_beneficiari and Export_bilanciomastri still run under the previous step label,
        ' because the label is not changed between the groups.
        Export_beneficiari(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_bilanciomastri(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)


        ' The label names the next group before its first export, so a message box from L0 appears
        ' under the group whose step failed.
        Creadblocale.lblStep3.Text = "Esporta Tabelle.........Attività"
        Creadblocale.lblStep3.Refresh()
        Export_BudgetMensili(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_BudgetOng(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_BudgetPagamenti(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_BudgetRiepilogo(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_BudgetsAttività(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_BudgetsMae(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_BudgetsMaeQuote(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)

        Export_BudgetVenditeIncassi(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_BudgetVenditeMensili(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)



        Creadblocale.lblStep3.Text = "Esporta Tabelle.........Buste - Tabella di base"
        Creadblocale.lblStep3.Refresh()
        ' Export_descrizione_buste_paga that follows gets no progress step of its own; the step
        ' after the Cambi label covers it.
        Export_bustetabellacontiutili(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)


        Export_descrizione_buste_paga(Nome_Database)
        Creadblocale.lblStep3.Text = "Esporta Tabelle.........Cambi"
        Creadblocale.lblStep3.Refresh()
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_CambiInfoEuro(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_cambistati(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_CambiUic(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_CambiUn(Nome_Database)
        ' ExportPSlip is tested again further down, and each time it is True it skips whole
        ' groups: here the two base tables for fixed assets, and later purchases, debts, off-books
        ' statements, payroll detail, commitments and payees.
        If Not ExportPSlip Then
            Creadblocale.lblStep3.Text = "Esporta Tabelle.........Cespiti - Tbaelle di base"
            Creadblocale.lblStep3.Refresh()
            nr += Creadblocale.ProgressBar1.Maximum / 100
            Creadblocale.ProgressBar1.Value = CInt(nr)
            Export_CespitiProceduraAcquisti(Nome_Database)
            nr += Creadblocale.ProgressBar1.Maximum / 100
            Creadblocale.ProgressBar1.Value = CInt(nr)
            Export_CespitiTipoBene(Nome_Database)
        End If

        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Creadblocale.lblStep3.Text = "Esporta Tabelle.........Comuni e altre tabelle di base"
        Creadblocale.lblStep3.Refresh()


        ' These base tables go out one per step; each call is followed by one increment of nr.
        Export_comuni(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_CondizioniPagamento(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_CondizioniPagamentoDecorrenza(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_CondizioniPagamentoTipoIncasso(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_ContiIrap(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_countryrapresentative(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_DateBilancio(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_DatiAzienda(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_DatiGenerali(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_descrizione(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_dizionario(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_Dodicesimi(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_Elencocoordinamenti(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_ElencoFiles(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_ElencoFilesScadenze(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_ElencoFondi(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        ' Site tables are exported here, before the accounting and project data that run after the
        ' bar reaches Maximum.
        Creadblocale.lblStep3.Text = "Esporta Tabelle.........Sedi"
        Creadblocale.lblStep3.Refresh()
        Export_elencosedi(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_ElencoSediBilanci(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_ElencoSediDipendenze(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_ElencoTabelle(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_ElencoTabelleInstallazione(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_finanziatore(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Creadblocale.lblStep3.Text = "Esporta Tabelle.........Altre tabelle di base"
        Creadblocale.lblStep3.Refresh()
        Export_funzione(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_GruppiCogeRiclCee(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_GruppiCogeRiclCeeNew(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_indirizzomail(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)


        ' Eight increments in a row with no export between them; they still count toward the
        ' roughly one hundred steps the bar can take before the snap to Maximum.
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)

        Export_macroconticoge(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_MutuiTipi(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_NaturaServizi(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_OrdineBilancio(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_Periodi(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_ProgetiTipoSpesa(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_ProjectManagement(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_ProjectTipiFlussi(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_ruoloong(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_sede(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_sedecentrale(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_settore(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_settori(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_sottosettori(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Creadblocale.lblStep3.Text = "Esporta Tabelle.........Stati"
        Creadblocale.lblStep3.Refresh()
        Export_stati(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Creadblocale.lblStep3.Text = "Esporta Tabelle.........Tabelle collegamento conti"
        Creadblocale.lblStep3.Refresh()
        Export_tabellacontiutili(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_TabellaContiUtiliContributi(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_TabellaContiUtiliFatture(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_TabellaContiUtiliFlag(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_TabellaContiUtiliTransfersHq(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_TabellaUilityConti(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_tabellecontatori(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_tipilistino(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_tipo_infoamministrative(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_tipoanagrafica(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_TipoAnagraficaCPartite(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_tipocontatto(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        ' Export_tipocontributo, Export_contatoreND and Export_contatorepd share the single
        ' increment that follows, so one step stands for three exports.
        Export_tipocontributo(Nome_Database)

        Export_contatoreND(Nome_Database)
        Export_contatorepd(Nome_Database)

        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)

        Creadblocale.lblStep3.Text = "Esporta Tabelle.........Base standard conti"
        Creadblocale.lblStep3.Refresh()

        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)

        ' Export_ValutaMain runs before the Valute label is set, so an error in it appears while
        ' the label still reads Base standard conti.
        Export_ValutaMain(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Creadblocale.lblStep3.Text = "Esporta Tabelle.........Valute"
        Creadblocale.lblStep3.Refresh()

        Export_valute(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Export_valuteLoco(Nome_Database)
        nr += Creadblocale.ProgressBar1.Maximum / 100
        Creadblocale.ProgressBar1.Value = CInt(nr)

        Export_ZoneGeografiche(Nome_Database)
        ' The bar is forced to Maximum here, whatever nr had reached. Every export from here to
        ' the budget phase runs with a full bar and only the label changing, and the budget phase
        ' then moves the bar back to ten twelfths.
        nr = Creadblocale.ProgressBar1.Maximum
        Creadblocale.ProgressBar1.Value = CInt(nr)
        Creadblocale.lblStep3.Text = "Esporta Tabelle.........Acquisti"
        Creadblocale.lblStep3.Refresh()
        ' Purchases, purchase payments and debts are exported with the site code, and only when
        ' ExportPSlip is False.
        If Not ExportPSlip Then
            Export_Acquisti(Nome_Database, C_Sede)
            Export_AcquistiPagamenti(Nome_Database, C_Sede)
            Creadblocale.lblStep3.Text = "Esporta Tabelle.........Debiti"
            Creadblocale.lblStep3.Refresh()
            Export_AltriDebiti(Nome_Database, C_Sede)
            Export_AltriDebitiPagamenti(Nome_Database, C_Sede)
            Export_AltriPagamenti(Nome_Database, C_Sede)
        End If
        Creadblocale.lblStep3.Text = "Esporta Tabelle.........Contabilità"
        Creadblocale.lblStep3.Refresh()
        ' The general ledger goes out with the site code, after the EtsLocked NULLs were set to 0
        ' at the start; the linked and split tables that follow get only the destination name.
        Export_partitadoppia(Nome_Database, C_Sede)
        Creadblocale.lblStep3.Text = "Esporta Tabelle.........Contabilità - Tabelle collegate"
        Creadblocale.lblStep3.Refresh()
        Export_partitadoppiaCollegate(Nome_Database)
        Export_PartitaDoppiaRipartizioni(Nome_Database)

        ' Headquarters transfers, cash balance and debit notes run for both ExportPSlip settings;
        ' only the off-books statements below depend on it.
        Export_Transfershq(Nome_Database, C_Sede)

        Export_cashbalance(Nome_Database, C_Sede)
        Export_NoteDiDebito(Nome_Database, C_Sede)
        If Not ExportPSlip Then
            Creadblocale.lblStep3.Text = "Esporta Tabelle.........Contabilità - Rendiconti Extra Contabili"
            Creadblocale.lblStep3.Refresh()
            Export_partitadoppiaExtra(Nome_Database)
        End If

        Creadblocale.lblStep3.Text = "Esporta Tabelle.........Progetti"
        Creadblocale.lblStep3.Refresh()
        ' The three project routines take the site code, as do the linked project tables after the
        ' next label.
        Export_progetti(Nome_Database, C_Sede)
        Export_progettitermine(Nome_Database, C_Sede)
        Export_ProgettiTermineHq(Nome_Database, C_Sede)
        Creadblocale.lblStep3.Text = "Esporta Tabelle.........Progetti tabelle collegate"
        Creadblocale.lblStep3.Refresh()

        Export_ProgettiDipendenze(Nome_Database, C_Sede)

        Export_ProgettiSedi(Nome_Database, C_Sede)
        Export_ProgettiReports(Nome_Database, C_Sede)
        Export_info_amministrative(Nome_Database, C_Sede)
        Export_datereport(Nome_Database, C_Sede)
        Export_ProgettiTitoli(Nome_Database, C_Sede)
        Export_ProventiForfait(Nome_Database, C_Sede)
        Export_progettiarchivio(Nome_Database, C_Sede)
        Creadblocale.lblStep3.Text = "Esporta Tabelle.........Conti"
        Creadblocale.lblStep3.Refresh()
        ' Accounts and account groups are filtered by site, while the overhead and title account
        ' tables that follow are not.
        Export_conti(Nome_Database, C_Sede)
        Export_gruppicoge(Nome_Database, C_Sede)
        Export_ContiOneriStruttura(Nome_Database)
        Export_ContiTitoli(Nome_Database)

        'BILANCI
        Creadblocale.lblStep3.Text = "Esporta Tabelle.........Bilanci - Tabelle di base"
        Creadblocale.lblStep3.Refresh()
        ' Balance-sheet areas are site-scoped; the ETS routines after the next label take only the
        ' destination name.
        Export_AreaBilOng(Nome_Database, C_Sede)
        Export_AreaBilProgetti(Nome_Database, C_Sede)
        Export_AreeProgetti(Nome_Database, C_Sede)

        Creadblocale.lblStep3.Text = "Esporta Tabelle.........Bilanci ETS"
        Creadblocale.lblStep3.Refresh()

        Export_BilancioRiclETSConnOneriCee(Nome_Database)
        Export_BilRendicontoGestionaleConn(Nome_Database)

        Export_BilancioRiclETSConn(Nome_Database)
        Export_BilancioQuadriETS_CashFlow(Nome_Database)
        Export_BilancioQuadriETS(Nome_Database)
        Export_BilancioAreeAttETS(Nome_Database)
        Export_BilancioRelazioneDiMissione(Nome_Database)

        Export_BilancioRiclETS(Nome_Database)


        'CONTI TABELLE DI CONTROLLO
        Creadblocale.lblStep3.Text = "Esporta Tabelle.........Conti - Tabelle di Controllo"
        Creadblocale.lblStep3.Refresh()
        ' Export_BancheSedi runs between site-scoped calls but receives no site code.
        Export_ContiBadge(Nome_Database, C_Sede)
        Export_BancheSedi(Nome_Database)
        Export_ContiDipendenze(Nome_Database, C_Sede)
        Export_ContiForfait(Nome_Database, C_Sede)
        Export_banche(Nome_Database, C_Sede)

        Creadblocale.lblStep3.Text = "Esporta Tabelle.........Cambi"
        Creadblocale.lblStep3.Refresh()
        ' The second Cambi group takes the site code, unlike the first one exported among the base
        ' tables.
        Export_cambi(Nome_Database, C_Sede)
        Export_CambiDiretti(Nome_Database, C_Sede)
        Export_CambiFissi(Nome_Database, C_Sede)

        Creadblocale.lblStep3.Text = "Esporta Tabelle.........Debitori/Creditori"
        Creadblocale.lblStep3.Refresh()
        ' Contacts and their site links are exported after the ContattiSedi cleanup done at the
        ' start of the run.
        Export_contatti(Nome_Database, C_Sede)
        Export_contattidaelenco(Nome_Database, C_Sede)
        Export_ContattiSedi(Nome_Database, C_Sede)

        ' This call runs whatever value ExportPSlip holds.
        Export_BustePagaStd2024(Nome_Database)

        If Not ExportPSlip Then

            Export_BustePagaStd2024(Nome_Database)
            Export_BustePaga2024(Nome_Database)
            Export_BustePagaLocoLocalCharges(Nome_Database)

            ' Payslip headers, details, IRPEF rows and payments go out only when ExportPSlip is
            ' False and I_NonExportBuste is False; the standard and loco payroll tables above need
            ' only the first condition.
            If I_NonExportBuste = False Then
                Export_bustetesta(Nome_Database, C_Sede)
                Export_bustedettaglio(Nome_Database, C_Sede)
                Export_BustePagaIrpef(Nome_Database, C_Sede)
                Export_BusteTestaPagamento(Nome_Database, C_Sede)
            End If

            Export_NotaIntestazione(Nome_Database, C_Sede)
            Export_NotaDescrizone(Nome_Database, C_Sede)
            Export_NotaDettaglio(Nome_Database, C_Sede)
            Export_FornitoriAcquisti(Nome_Database, C_Sede)
            Export_FornitoriAcquistiPagamenti(Nome_Database, C_Sede)
            Export_Cespiti(Nome_Database, C_Sede)
            Export_CespitiAmmortamenti(Nome_Database, C_Sede)
            Export_CespitiConservazione(Nome_Database, C_Sede)
            Export_CespitiOfferte(Nome_Database, C_Sede)

            ' These last two routines in the block receive only the destination name, unlike the
            ' other fixed-asset calls.
            Export_CespitiGareOfferte(Nome_Database)
            Export_ControlloProceduraAcquisti(Nome_Database)

        End If
        If Not ExportPSlip Then
            Export_ClientiImpegniContatore(Nome_Database, C_Sede)
            Export_ClientiImpegniProgettiTesta(Nome_Database, C_Sede)
            Export_ClientiImpegniProgetti(Nome_Database, C_Sede)
            Export_ClientiImpegniSpesi(Nome_Database, C_Sede)
        End If

        ' Supplier debts, payments and installments run for both ExportPSlip settings.
        Export_FornitoriDebiti(Nome_Database, C_Sede)
        Export_FornitoriPagamenti(Nome_Database, C_Sede)
        Export_FornitoriRatePagamenti(Nome_Database, C_Sede)
        If Not ExportPSlip Then
            Export_PercipientiTesta(Nome_Database, C_Sede)
            Export_PercipientiDettaglio(Nome_Database, C_Sede)
            Export_PercipientiIrpef(Nome_Database, C_Sede)
            Export_PercipientiTestaPagamento(Nome_Database, C_Sede)
        End If

        ' Staff, advances, staff details, forecasts, project transfers, partner income and
        ' services always run. Export_Previsionale and Export_TabellaContiSpesoSede are the only
        ' calls here without the site code.
        Export_Personale(Nome_Database, C_Sede)
        Export_PersonaleAcconti(Nome_Database, C_Sede)
        Export_Personaledettagli(Nome_Database, C_Sede)
        Export_Previsionale(Nome_Database)
        Export_PrevisionaleAnno(Nome_Database, C_Sede)
        Export_PrevisionaleDebiti(Nome_Database, C_Sede)
        Export_ProgettiTransfers(Nome_Database, C_Sede)

        Export_ProventiPartners(Nome_Database, C_Sede)
        Export_progettiServizi(Nome_Database, C_Sede)
        Export_TabellaContiSpesoSede(Nome_Database)
        ' cn_Synchro is closed and reopened on CoGeDatiLoco, so the progetti list read below comes
        ' from that database. ConnServer must already end with a separator that lets database= be
        ' appended as a further keyword.
        cn_Synchro.Close()

        cn_Synchro.Open(ConnServer & "database=CoGeDatiLoco")

Gen:

        '  BUDGET
        On Error GoTo L0
        ' The budget phase starts the bar at ten twelfths of Maximum. For example, Maximum = 1200
        ' gives 1000, which moves the full bar back.
        Creadblocale.ProgressBar1.Value = CInt((Creadblocale.ProgressBar1.Maximum / 12) * 10)
        With rrcd1
            ' A keyset cursor with pessimistic locking on the shared rrcd1 recordset, ordered by
            ' titolobreve, so budgets are copied in title order. rrcd1 must be closed on entry;
            ' opening an already open recordset fails and is reported through L0.
            .Open("select * from progetti order by titolobreve", cn_Synchro, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Do Until .EOF
                ' The label names each project as its budget is processed, so an L0 message box
                ' points to the project in progress.
                Creadblocale.lblStep3.Text = "Esporta Tabelle.........Budget " & .Fields("titolobreve").Value
                Creadblocale.lblStep3.Refresh()
                Nome_tabella = Left(.Fields("Description").Value, 1)
                Dim IdP As Double
                ' The project ID, converted to Double, is the only input F_TabBudget uses to
                ' produce the budget table name.
                IdP = CDbl(.Fields("ID").Value)
                Nome_tabella = F_TabBudget(IdP)
                ' Trim removes surrounding spaces. The name is placed inside square brackets,
                ' which keep spaces literally, so a padded name would refer to a different table.
                Nome_tabella = Trim(Nome_tabella)
                ' Projects whose table fails VerificaTabellaInMainDB skip straight to MoveNext.
                ' Otherwise, when VerificaTabellaInLoco reports the table missing,
                ' CreaBudgetCDLoco is called first so the INSERT below has a target.
                If VerificaTabellaInMainDB(Nome_tabella) Then
                    If Not VerificaTabellaInLoco(Nome_tabella) Then
                        CreaBudgetCDLoco(Nome_tabella)
                    End If
                    ' Err.Clear discards any error left over from the table checks, so Err
                    ' reflects only what happens during the copy.
                    Err.Clear()
                    Dim Tdestination As String = ""

                    ' From here On Error GoTo L0 stays in force for the rest of the procedure,
                    ' including later projects. Any failing UPDATE, the INSERT or a MoveNext is
                    ' shown by the L0 message box and execution resumes with the next statement.
                    ' A budget table that lacks one of the columns below fails only that one
                    ' statement.
                    On Error GoTo L0
                    ' These UPDATEs rewrite the source table in [Nome_Db] itself, and the zeros
                    ' stay there after the export. Each one touches only rows where the column is
                    ' NULL, so running it again changes nothing, and the copied rows carry 0
                    ' rather than NULL in these columns.
                    cn.Execute("UPDATE  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] set QuotaOng = 0 where QuotaOng is  NULL")
                    cn.Execute("UPDATE  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] set QuotaTerzi = 0 where QuotaTerzi is   NULL")
                    cn.Execute("UPDATE  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] set QuotaAltri = 0 where QuotaAltri is    NULL")

                    sql = "UPDATE   [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] set BudgetApproved=0 where  BudgetApproved is NULL"
                    cn.Execute(sql)

                    sql = "UPDATE   [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] set Revision1=0 where  Revision1 is NULL"
                    cn.Execute(sql)
                    sql = "UPDATE   [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] set Revision2=0 where  Revision2 is NULL"
                    cn.Execute(sql)
                    sql = "UPDATE   [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] set Revision3=0 where  Revision3 is NULL"
                    cn.Execute(sql)
                    sql = "UPDATE   [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] set Revision4=0 where  Revision4 is NULL"
                    cn.Execute(sql)
                    sql = "UPDATE   [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] set Revision5=0 where  Revision5 is NULL"
                    cn.Execute(sql)

                    ' Key columns get the same NULL-to-0 treatment. Numeroconto, Nomeconto and
                    ' ContoReport are not touched and are copied as they stand.
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  IDConto=0 where IDConto IS NULL")
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  IDValuta=0 where IDValuta IS NULL")
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  IDTipoConto=0 where IDTipoConto IS NULL")


                    ' Expenses, euroexpenses and Budget each come in two series of six columns,
                    ' _1_n and _2_n for n from 1 to 6. The _6 columns are handled further down,
                    ' and all twelve of each family appear in the INSERT.
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  Expenses_1_1=0 where Expenses_1_1 IS NULL")
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  Expenses_2_1=0 where Expenses_2_1 IS NULL")
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  Expenses_1_2=0 where Expenses_1_2 IS NULL")
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  Expenses_2_2=0 where Expenses_2_2 IS NULL")
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  Expenses_1_3=0 where Expenses_1_3 IS NULL")
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  Expenses_2_3=0 where Expenses_2_3 IS NULL")
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  Expenses_1_4=0 where Expenses_1_4 IS NULL")
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  Expenses_2_4=0 where Expenses_2_4 IS NULL")
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  Expenses_1_5=0 where Expenses_1_5 IS NULL")
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  Expenses_2_5=0 where Expenses_2_5 IS NULL")

                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  euroexpenses_1_1=0 where euroexpenses_1_1 IS NULL")
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  euroexpenses_2_1=0 where euroexpenses_2_1 IS NULL")
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  euroexpenses_1_2=0 where euroexpenses_1_2 IS NULL")
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  euroexpenses_2_2=0 where euroexpenses_2_2 IS NULL")
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  euroexpenses_1_3=0 where euroexpenses_1_3 IS NULL")
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  euroexpenses_2_3=0 where euroexpenses_2_3 IS NULL")
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  euroexpenses_1_4=0 where euroexpenses_1_4 IS NULL")
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  euroexpenses_2_4=0 where euroexpenses_2_4 IS NULL")
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  euroexpenses_1_5=0 where euroexpenses_1_5 IS NULL")
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  euroexpenses_2_5=0 where euroexpenses_2_5 IS NULL")

                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  Budget_1_1=0 where Budget_1_1 IS NULL")
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  Budget_2_1=0 where Budget_2_1 IS NULL")
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  Budget_1_2=0 where Budget_1_2 IS NULL")
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  Budget_2_2=0 where Budget_2_2 IS NULL")
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  Budget_1_3=0 where Budget_1_3 IS NULL")
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  Budget_2_3=0 where Budget_2_3 IS NULL")
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  Budget_1_4=0 where Budget_1_4 IS NULL")
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  Budget_2_4=0 where Budget_2_4 IS NULL")
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  Budget_1_5=0 where Budget_1_5 IS NULL")
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  Budget_2_5=0 where Budget_2_5 IS NULL")

                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  Budgetapproved=0 where Budgetapproved IS NULL")
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  Budgetproposal=0 where Budgetproposal IS NULL")

                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  Revision1=0 where Revision1 IS NULL")
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  Revision2=0 where Revision2 IS NULL")
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  Revision3=0 where Revision3 IS NULL")
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  Revision4=0 where Revision4 IS NULL")
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  Revision5=0 where Revision5 IS NULL")

                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  BudgetRevised1=0 where BudgetRevised1 IS NULL")
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  BudgetRevised2=0 where BudgetRevised2 IS NULL")
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  BudgetRevised3=0 where BudgetRevised3 IS NULL")
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  BudgetRevised4=0 where BudgetRevised4 IS NULL")
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  BudgetRevised5=0 where BudgetRevised5 IS NULL")

                    ' PContribution and, further down, O_Contribution complete the set of numeric
                    ' columns that the INSERT reads.
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  PContribution=0 where PContribution IS NULL")

                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  Expenses_1_6=0 where Expenses_1_6 IS NULL")
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  Expenses_2_6=0 where Expenses_2_6 IS NULL")

                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  euroexpenses_1_6=0 where euroexpenses_1_6 IS NULL")
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  euroexpenses_2_6=0 where euroexpenses_2_6 IS NULL")


                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  Budget_1_6=0 where Budget_1_6 IS NULL")
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  Budget_2_6=0 where Budget_2_6 IS NULL")


                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  O_Contribution=0 where O_Contribution IS NULL")


                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  QuotaTerzi=0 where QuotaTerzi IS NULL")
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  QuotaOng=0 where QuotaOng IS NULL")
                    cn.Execute("Update  [" & Nome_Db & "].[dbo].[" & Nome_tabella & "] Set  QuotaAltri=0 where QuotaAltri IS NULL")

                    ' The INSERT writes into the same table name in the destination database named
                    ' by Nome_Database. INSERT ... SELECT pairs columns by position, so this list
                    ' and the SELECT list (60 columns each) must name the same columns in the same
                    ' order. A new column has to be added to both lists at the same place.
                    Tdestination = "INSERT INTO [" & Nome_Database & "].[dbo].[" & Nome_tabella & "] ("
                    ' ID is copied as it is, so destination rows keep the source row ids.
                    Tdestination += vbCrLf & " [ID]"
                    Tdestination += vbCrLf & ", [IDConto]"
                    Tdestination += vbCrLf & " ,[IDValuta]"
                    Tdestination += vbCrLf & " ,[Numeroconto]"
                    Tdestination += vbCrLf & " ,[Nomeconto]"
                    Tdestination += vbCrLf & " ,[IDTipoConto]"
                    Tdestination += vbCrLf & " ,[ContoReport]"
                    Tdestination += vbCrLf & " ,[Expenses_1_1]"
                    Tdestination += vbCrLf & " ,[Expenses_2_1]"
                    Tdestination += vbCrLf & " ,[Expenses_1_2]"
                    Tdestination += vbCrLf & " ,[Expenses_2_2]"
                    Tdestination += vbCrLf & " ,[Expenses_1_3]"
                    Tdestination += vbCrLf & " ,[Expenses_2_3]"
                    Tdestination += vbCrLf & " ,[Expenses_1_4]"
                    Tdestination += vbCrLf & " ,[Expenses_2_4]"
                    Tdestination += vbCrLf & " ,[Expenses_1_5]"
                    Tdestination += vbCrLf & " ,[Expenses_2_5]"
                    Tdestination += vbCrLf & " ,[Expenses_1_6]"
                    Tdestination += vbCrLf & " ,[Expenses_2_6]"
                    Tdestination += vbCrLf & " ,[euroexpenses_1_1]"
                    Tdestination += vbCrLf & " ,[euroexpenses_2_1]"
                    Tdestination += vbCrLf & " ,[euroexpenses_1_2]"
                    Tdestination += vbCrLf & " ,[euroexpenses_2_2]"
                    Tdestination += vbCrLf & " ,[euroexpenses_1_3]"
                    Tdestination += vbCrLf & " ,[euroexpenses_2_3]"
                    Tdestination += vbCrLf & " ,[euroexpenses_1_4]"
                    Tdestination += vbCrLf & " ,[euroexpenses_2_4]"
                    Tdestination += vbCrLf & " ,[euroexpenses_1_5]"
                    Tdestination += vbCrLf & " ,[euroexpenses_2_5]"
                    Tdestination += vbCrLf & " ,[euroexpenses_1_6]"
                    Tdestination += vbCrLf & " ,[euroexpenses_2_6]"
                    Tdestination += vbCrLf & " ,[Budget_1_1]"
                    Tdestination += vbCrLf & " ,[Budget_2_1]"
                    Tdestination += vbCrLf & " ,[Budget_1_2]"
                    Tdestination += vbCrLf & " ,[Budget_2_2]"
                    Tdestination += vbCrLf & " ,[Budget_1_3]"
                    Tdestination += vbCrLf & " ,[Budget_2_3]"
                    Tdestination += vbCrLf & " ,[Budget_1_4]"
                    Tdestination += vbCrLf & " ,[Budget_2_4]"
                    Tdestination += vbCrLf & " ,[Budget_1_5]"
                    Tdestination += vbCrLf & " ,[Budget_2_5]"
                    Tdestination += vbCrLf & " ,[Budget_1_6]"
                    Tdestination += vbCrLf & " ,[Budget_2_6]"
                    Tdestination += vbCrLf & " ,[Budgetapproved]"
                    Tdestination += vbCrLf & " ,[Budgetproposal]"
                    Tdestination += vbCrLf & " ,[Revision1]"
                    Tdestination += vbCrLf & " ,[Revision2]"
                    Tdestination += vbCrLf & " ,[Revision3]"
                    Tdestination += vbCrLf & " ,[Revision4]"
                    Tdestination += vbCrLf & " ,[Revision5]"

                    Tdestination += vbCrLf & " ,[BudgetRevised1]"
                    Tdestination += vbCrLf & " ,[BudgetRevised2]"
                    Tdestination += vbCrLf & " ,[BudgetRevised3]"
                    Tdestination += vbCrLf & " ,[BudgetRevised4]"
                    Tdestination += vbCrLf & " ,[BudgetRevised5]"

                    Tdestination += vbCrLf & " ,[PContribution]"
                    Tdestination += vbCrLf & " ,[O_Contribution]"
                    Tdestination += vbCrLf & " ,[QuotaTerzi]"
                    Tdestination += vbCrLf & " ,[QuotaOng]"
                    Tdestination += vbCrLf & " ,[QuotaAltri] "


                    Tdestination += vbCrLf & " )"
                    ' The SELECT has no WHERE clause, so every row of the source budget table is
                    ' copied.
                    Tdestination += vbCrLf & " SELECT "
                    Tdestination += vbCrLf & " [ID]"
                    Tdestination += vbCrLf & ", [IDConto]"
                    Tdestination += vbCrLf & " ,[IDValuta]"
                    Tdestination += vbCrLf & " ,[Numeroconto]"
                    Tdestination += vbCrLf & " ,[Nomeconto]"
                    Tdestination += vbCrLf & " ,[IDTipoConto]"
                    Tdestination += vbCrLf & " ,[ContoReport]"
                    Tdestination += vbCrLf & " ,[Expenses_1_1]"
                    Tdestination += vbCrLf & " ,[Expenses_2_1]"
                    Tdestination += vbCrLf & " ,[Expenses_1_2]"
                    Tdestination += vbCrLf & " ,[Expenses_2_2]"
                    Tdestination += vbCrLf & " ,[Expenses_1_3]"
                    Tdestination += vbCrLf & " ,[Expenses_2_3]"
                    Tdestination += vbCrLf & " ,[Expenses_1_4]"
                    Tdestination += vbCrLf & " ,[Expenses_2_4]"
                    Tdestination += vbCrLf & " ,[Expenses_1_5]"
                    Tdestination += vbCrLf & " ,[Expenses_2_5]"
                    Tdestination += vbCrLf & " ,[Expenses_1_6]"
                    Tdestination += vbCrLf & " ,[Expenses_2_6]"
                    Tdestination += vbCrLf & " ,[euroexpenses_1_1]"
                    Tdestination += vbCrLf & " ,[euroexpenses_2_1]"
                    Tdestination += vbCrLf & " ,[euroexpenses_1_2]"
                    Tdestination += vbCrLf & " ,[euroexpenses_2_2]"
                    Tdestination += vbCrLf & " ,[euroexpenses_1_3]"
                    Tdestination += vbCrLf & " ,[euroexpenses_2_3]"
                    Tdestination += vbCrLf & " ,[euroexpenses_1_4]"
                    Tdestination += vbCrLf & " ,[euroexpenses_2_4]"
                    Tdestination += vbCrLf & " ,[euroexpenses_1_5]"
                    Tdestination += vbCrLf & " ,[euroexpenses_2_5]"
                    Tdestination += vbCrLf & " ,[euroexpenses_1_6]"
                    Tdestination += vbCrLf & " ,[euroexpenses_2_6]"
                    Tdestination += vbCrLf & " ,[Budget_1_1]"
                    Tdestination += vbCrLf & " ,[Budget_2_1]"
                    Tdestination += vbCrLf & " ,[Budget_1_2]"
                    Tdestination += vbCrLf & " ,[Budget_2_2]"
                    Tdestination += vbCrLf & " ,[Budget_1_3]"
                    Tdestination += vbCrLf & " ,[Budget_2_3]"
                    Tdestination += vbCrLf & " ,[Budget_1_4]"
                    Tdestination += vbCrLf & " ,[Budget_2_4]"
                    Tdestination += vbCrLf & " ,[Budget_1_5]"
                    Tdestination += vbCrLf & " ,[Budget_2_5]"
                    Tdestination += vbCrLf & " ,[Budget_1_6]"
                    Tdestination += vbCrLf & " ,[Budget_2_6]"
                    Tdestination += vbCrLf & " ,[Budgetapproved]"
                    Tdestination += vbCrLf & " ,[Budgetproposal]"
                    Tdestination += vbCrLf & " ,[Revision1]"
                    Tdestination += vbCrLf & " ,[Revision2]"
                    Tdestination += vbCrLf & " ,[Revision3]"
                    Tdestination += vbCrLf & " ,[Revision4]"
                    Tdestination += vbCrLf & " ,[Revision5]"

                    Tdestination += vbCrLf & " ,[BudgetRevised1]"
                    Tdestination += vbCrLf & " ,[BudgetRevised2]"
                    Tdestination += vbCrLf & " ,[BudgetRevised3]"
                    Tdestination += vbCrLf & " ,[BudgetRevised4]"
                    Tdestination += vbCrLf & " ,[BudgetRevised5]"

                    Tdestination += vbCrLf & " ,[PContribution]"
                    Tdestination += vbCrLf & " ,[O_Contribution]"
                    Tdestination += vbCrLf & " ,[QuotaTerzi]"
                    Tdestination += vbCrLf & " ,[QuotaOng]"
                    Tdestination += vbCrLf & " ,[QuotaAltri] "

                    ' Nome_Db is the source side, the same database the NULL-to-0 updates above
                    ' changed.
                    Tdestination += vbCrLf & " from [" & Nome_Db & "].[dbo].[" & Nome_tabella & "]"

                    ' The finished statement text is handed to CreaEseguiSpExport instead of being
                    ' run through cn directly.
                    CreaEseguiSpExport(Tdestination)

                End If
                ' MoveNext sits outside the If, so projects without a budget table also advance.
                ' If it were moved inside, the first skipped project would be read again forever.
                .MoveNext()

            Loop
            ' Closing rrcd1 frees the shared recordset so the next call can open it again at the
            ' start of the budget phase.
            .Close()
        End With

        ' The bar is set to eleven twelfths of Maximum (1100 for a Maximum of 1200) and then
        ' straight to Maximum on the next line.
        Creadblocale.ProgressBar1.Value = CInt((Creadblocale.ProgressBar1.Maximum / 12) * 11)

        Creadblocale.ProgressBar1.Value = Creadblocale.ProgressBar1.Maximum
        Creadblocale.lblStep3.Text = "Esporta Tabelle.........Budget completati!"
        Creadblocale.lblStep3.Refresh()
        ' Exit Sub stops normal completion from falling through into the L0 handler.
        Exit Sub
' An error raised inside a called Export_ routine that has no handler of its own arrives here.
' Resume Next then continues after that whole call in this procedure, not inside the routine.
L0:
        MsgBox(Err.Description)
        Resume Next

    End Sub

End Module
