' Windows Forms handlers that copy data from a synchronization database into the local database
' and then tidy up the local tables. Command3 runs the full import as a fixed sequence of Import_
' calls over the shared cn_Synchro connection, starting with currencies and rates and ending with
' geographic areas. After that import it rebuilds the per-PC marker rows in TempDatePD<NomePc> and
' reopens contacts with recent activity. Command5 runs only the currency, site and rate steps of
' that sequence. Command4 fills in missing account-site and bank-site links, reopens contacts,
' drops per-PC temporary tables and closes the form; all handlers build their statements in the
' shared sql string and run them on cn.
Partial Friend Class ImportaParziale
	Inherits System.Windows.Forms.Form

    Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
        ' Stops silently, before any prompt or connection, when either Id_sede or NomeDbSynchro
        ' fails the IsNothing.IsNt check.
        If IsNothing.IsNt(Id_sede) Then Exit Sub
        If IsNothing.IsNt(NomeDbSynchro) Then Exit Sub
        If MsgBox("Importo la contabilità? ", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
        ' Reset on every run so that a Yes from an earlier click never carries over; the replace
        ' question is offered only when Id_SedeGlobale is 1 or Is_Coordinamento is set.
        Sostituisci = False
        If Id_SedeGlobale = 1 Or Is_Coordinamento Then
            If MsgBox("Vuoi sostituire le registrazioni già importate e non definitive?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Sostituisci = True
            End If
        End If
        ProgressBar1.Visible = True
        ' With this handler, a failing statement shows its message and execution resumes at the
        ' next statement, so one failed table (or a failed Open) does not stop the later imports.
        On Error GoTo Errore_Import1
        ' Opened once for the whole sequence and closed only after the last Import_ call, before
        ' the local-only post-processing starts.
        cn_Synchro.Open(ConnServer)
        Comunica.Visible = True
        ' The import order matters: currencies come first, then sites and the rate tables, and the
        ' dependent tables follow in the order below.
        Comunica.Text = "Valute Obbligatoriamente per prime!!!"
        ' Each Refresh repaints the form so the label shows the current step while the import runs
        ' on the UI thread.
        Me.Refresh()
        Import_valute(Nome_Db, NomeDbSynchro)

        Comunica.Text = "Valute Loco"
        Me.Refresh()
        Import_valuteLoco(Nome_Db, NomeDbSynchro)

        Comunica.Text = "Sedi"
        Me.Refresh()
        Import_elencosedi(Nome_Db, NomeDbSynchro)

        Comunica.Text = "cambi"
        Me.Refresh()
        Import_cambi(Nome_Db, NomeDbSynchro)

        Comunica.Text = "Cambi Diretti"
        Me.Refresh()
        Import_CambiDiretti(Nome_Db, NomeDbSynchro)

        Comunica.Text = "Cambi Fissi"
        Me.Refresh()
        Import_CambiFissi(Nome_Db, NomeDbSynchro)

        Comunica.Text = "Cambi InforEuro"
        Me.Refresh()
        Import_CambiInfoEuro(Nome_Db, NomeDbSynchro)

        Comunica.Text = "cambistati"
        Me.Refresh()
        Import_cambistati(Nome_Db, NomeDbSynchro)

        Comunica.Text = "Cambi OER"
        Me.Refresh()
        Import_CambiUic(Nome_Db, NomeDbSynchro)

        Comunica.Text = "Cambi UN"
        Me.Refresh()
        Import_CambiUn(Nome_Db, NomeDbSynchro)

        Comunica.Text = "Dizionario"
        Me.Refresh()
        Import_dizionario(Nome_Db, NomeDbSynchro)

        Comunica.Text = "finanziatore"
        Me.Refresh()
        Import_finanziatore(Nome_Db, NomeDbSynchro)

        Comunica.Text = "progetti"
        Me.Refresh()
        ' IM is read once from CheckBox1 and passed to both Import_progetti and Import_datereport,
        ' so the two calls always get the same flag.
        Dim IM As Boolean = False
        If CheckBox1.CheckState = CheckState.Checked Then IM = True
        Import_progetti(Nome_Db, NomeDbSynchro, IM)

        Comunica.Text = "datereport"
        Me.Refresh()
        Import_datereport(Nome_Db, NomeDbSynchro, IM)

        Comunica.Text = "info_amministrative"
        Me.Refresh()
        Import_info_amministrative(Nome_Db, NomeDbSynchro)

        Comunica.Text = "ProgettiDipendenze"
        Me.Refresh()
        Import_ProgettiDipendenze(Nome_Db, NomeDbSynchro)

        Comunica.Text = "ProgettiReports"
        Me.Refresh()
        Import_ProgettiReports(Nome_Db, NomeDbSynchro)

        Comunica.Text = "ProgettiSedi"
        Me.Refresh()
        Import_ProgettiSedi(Nome_Db, NomeDbSynchro)

        Comunica.Text = "tipo_infoamministrative"
        Me.Refresh()
        Import_tipo_infoamministrative(Nome_Db, NomeDbSynchro)

        Comunica.Text = "cashbalance"
        Me.Refresh()
        Import_cashbalance(Nome_Db, NomeDbSynchro)

        Comunica.Text = "stati"
        Me.Refresh()
        Import_stati(Nome_Db, NomeDbSynchro)

        Comunica.Text = "Tipo Anagrafica"
        Me.Refresh()
        Import_TipoAnagrafica(Nome_Db, NomeDbSynchro)

        Comunica.Text = "contatti"
        Me.Refresh()
        Import_contatti(Nome_Db, NomeDbSynchro)


        Comunica.Text = "contattidaelenco"
        Me.Refresh()
        Import_contattidaelenco(Nome_Db, NomeDbSynchro)

        Comunica.Text = "ContattiSedi"
        Me.Refresh()
        Import_ContattiSedi(Nome_Db, NomeDbSynchro)

        Comunica.Text = "comuni"
        Me.Refresh()
        Import_comuni(Nome_Db, NomeDbSynchro)

        Comunica.Text = "CondizioniPagamento"
        Me.Refresh()
        Import_CondizioniPagamento(Nome_Db, NomeDbSynchro)

        Comunica.Text = "CondizioniPagamentoDecorrenza"
        Me.Refresh()
        Import_CondizioniPagamentoDecorrenza(Nome_Db, NomeDbSynchro)
        Comunica.Text = "Class CEE"
        Me.Refresh()
        Import_GruppiCogeRiclCee(Nome_Db, NomeDbSynchro)

        Comunica.Text = "gruppicoge"
        Me.Refresh()
        Import_gruppicoge(Nome_Db, NomeDbSynchro)

        Comunica.Text = "tipi_di_conto"
        Me.Refresh()

        Comunica.Text = "Titoli Budget Lines"
        Me.Refresh()
        Import_ContiTitoli(Nome_Db, NomeDbSynchro)

        Comunica.Text = "conti"
        Me.Refresh()
        Import_conti(Nome_Db, NomeDbSynchro)

        Comunica.Text = "ContiBadge"
        Me.Refresh()
        Import_ContiBadge(Nome_Db, NomeDbSynchro)

        Comunica.Text = "ContiDipendenze"
        Me.Refresh()
        Import_ContiDipendenze(Nome_Db, NomeDbSynchro)
        Comunica.Text = "ContiForfait"
        Me.Refresh()
        Import_ContiForfait(Nome_Db, NomeDbSynchro)

        Comunica.Text = "ContiOneriStruttura"
        Me.Refresh()
        Import_ContiOneriStruttura(Nome_Db, NomeDbSynchro)

        Comunica.Text = "partitadoppia"
        Me.Refresh()
        Import_partitadoppia(Nome_Db, NomeDbSynchro)
        Comunica.Text = "partitadoppiaCollegate"
        Me.Refresh()
        Import_partitadoppiaCollegate(Nome_Db, NomeDbSynchro)
        Comunica.Text = "PartitaDoppiaRipartizioni"
        Me.Refresh()
        Import_PartitaDoppiaRipartizioni(Nome_Db, NomeDbSynchro)
        Comunica.Text = "CespitiConservazione"
        Me.Refresh()
        Import_CespitiConservazione(Nome_Db, NomeDbSynchro)
        Comunica.Text = "CespitiProceduraAcquisti"
        Me.Refresh()
        Import_CespitiProceduraAcquisti(Nome_Db, NomeDbSynchro)
        Comunica.Text = "CespitiTipoBene"
        Me.Refresh()
        Import_CespitiTipoBene(Nome_Db, NomeDbSynchro)
        Comunica.Text = "Cespiti"
        Me.Refresh()

        Comunica.Text = "transfershq"
        Me.Refresh()
        Import_transfershq(Nome_Db, NomeDbSynchro)

        Comunica.Text = "Acquisti"
        Me.Refresh()

        Comunica.Text = "bustetesta"
        Me.Refresh()
        Import_bustetesta(Nome_Db, NomeDbSynchro)
        Comunica.Text = "BustePagaLocoLocalCharges"
        Me.Refresh()
        Import_BustePagaLocoLocalCharges(Nome_Db, NomeDbSynchro)
        Comunica.Text = "NoteDiDebito"
        Me.Refresh()
        Import_NoteDiDebito(Nome_Db, NomeDbSynchro)

        Comunica.Text = "banche"
        Me.Refresh()
        Import_banche(Nome_Db, NomeDbSynchro)
        Comunica.Text = "BancheSedi"
        Me.Refresh()
        Import_BancheSedi(Nome_Db, NomeDbSynchro)
        Comunica.Text = "AreeGeografiche"
        Me.Refresh()
        Import_AreeGeografiche(Nome_Db, NomeDbSynchro)
        Comunica.Text = "AreeGeograficheSede"
        Me.Refresh()
        Comunica.Text = "AreeStati"
        Me.Refresh()
        Import_AreeStati(Nome_Db, NomeDbSynchro)
        Comunica.Text = "AreaBilOng"
        Me.Refresh()
        Import_AreaBilOng(Nome_Db, NomeDbSynchro)
        Comunica.Text = "AreaBilProgetti"
        Me.Refresh()
        Import_AreaBilProgetti(Nome_Db, NomeDbSynchro)
        Comunica.Text = "AreeBilanci"
        Me.Refresh()
        Import_AreeBilanci(Nome_Db, NomeDbSynchro)

        Comunica.Text = "AreeProgetti"
        Me.Refresh()
        Import_AreeProgetti(Nome_Db, NomeDbSynchro)
        cn_Synchro.Close()
        ' Clears the previous 'Output' rows before rebuilding them, so repeated runs do not pile
        ' up duplicates for the same site.
        sql = "DELETE FROM TempDatePD" & NomePc
        sql = sql & vbCrLf & " WHERE Source = 'Output'"
        cn.Execute(sql)
        ' One row per idSede, where number and date are separate MAX values and may come from
        ' different rows: transactions (10, Jan 3) and (12, Jan 1) for one site give 12 and Jan 3.
        sql = "INSERT INTO TempDatePD" & NomePc & " ("
        sql = sql & vbCrLf & "  Source "
        sql = sql & vbCrLf & " , idSede  "
        sql = sql & vbCrLf & " , NumeroTransazione  "
        sql = sql & vbCrLf & " , Data "
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " SELECT"
        sql = sql & vbCrLf & " 'Output' as Source "
        sql = sql & vbCrLf & " , idSede  "
        sql = sql & vbCrLf & " , MAX(NumeroTransazione)  "
        sql = sql & vbCrLf & " , MAX(DataTransazione) as data "
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " partitadoppia"
        sql = sql & vbCrLf & " GROUP BY"
        sql = sql & vbCrLf & " idSede  "
        cn.Execute(sql)
        ' Keeps only the 'Output' rows whose site also has a 'Source' row. Inside the subquery the
        ' unqualified IdSede binds to alias T, while the full table name refers to the outer row
        ' being deleted.
        sql = "DELETE FROM TempDatePD" & NomePc
        sql = sql & vbCrLf & " WHERE Source = 'Output'"
        sql = sql & vbCrLf & "AND NOT Exists (Select IdSede From TempDatePD" & NomePc & " T"
        sql = sql & vbCrLf & " WHERE Source = 'Source'"
        sql = sql & vbCrLf & " AND IdSede = TempDatePD" & NomePc & ".idsede)"
        cn.Execute(sql)
        ' Both calls run only after the marker rows are rebuilt and the synchro connection is
        ' closed.
        RidimensionaDT()
        AggornaDataSynchro()
        ' Reopens a contact only if it has a transaction dated after Id_DataBilancio, no contact
        ' with the same NomeSocietà is already open, and it is not listed as removed in
        ' ContattiRaggruppa (idCancella) or ContattiRaggruppaBadge (BadgeCancella). An already
        ' open contact matches its own name check, so only closed contacts are changed.
        sql = "UPDATE Contatti  SET CHIUSO = 0"
        sql = sql & vbCrLf & "WHERE EXISTS (SELECT IdContatto From PartitaDoppia Where IdContatto=Contatti.IdContatto AND DataTransazione >  "
        sql = sql & StringaData(Id_DataBilancio) & ")"
        sql = sql & vbCrLf & "AND NOT EXISTS (SELECT IdContatto From Contatti C Where NomeSocietà=Contatti.NomeSocietà and Chiuso=0)"


        sql = sql & vbCrLf & "And Not EXISTS (SELECT IdContatto From ContattiRaggruppa C1 Where idCancella=Contatti.IdContatto) "
        sql = sql & vbCrLf & "And Not EXISTS (SELECT Badge From ContattiRaggruppaBadge C2 Where BadgeCancella=Contatti.Badge) "

        cn.Execute(sql)
        ' Because errors resume at the next statement, this cleanup is reached even when import
        ' steps failed.
        Me.Cursor = System.Windows.Forms.Cursors.Default
        ProgressBar1.Visible = False
        ProgressBar1.Visible = False
        Comunica.Visible = False
        Exit Sub
Errore_Import1:
        ' Only the description is shown; which step failed is visible only from the label text
        ' left by the last Refresh.
        MsgBox(Err.Description)
        Resume Next
    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        ' Any error in this handler is skipped silently by the Resume Next below, so later
        ' statements and Me.Close still run.
        On Error GoTo ERR_Command4_Click
        ' Links every account that has a site, except accounts whose contoreport ends in '.0'. The
        ' NOT EXISTS makes the insert idempotent, so running it again adds nothing.
        sql = " INSERT INTO ContiDipendenze"
        sql = sql & "        ([idConto]"
        sql = sql & "        ,[idSede])"
        sql = sql & "  select"
        sql = sql & "        idConto,"
        sql = sql & "        idSede from conti C where not (idsede is null) and not c.contoreport like '%.0' and not exists"
        sql = sql & "         (select idconto from ContiDipendenze Cs where idconto = c.idconto and idsede=c.idsede)"
        cn.Execute(sql)
        ' Adds a ContiDipendenze row for each bank-site pair that is not yet linked.
        sql = " INSERT INTO ContiDipendenze"
        sql = sql & "        ([idConto]"
        sql = sql & "        ,[idSede])"
        sql = sql & "  select"
        sql = sql & "        idConto,"
        sql = sql & "        idSede from BancheSedi C where  "
        sql = sql & "        not exists"
        sql = sql & "       (select idconto from ContiDipendenze Cs where idconto = c.idconto and idsede=c.idsede)"
        cn.Execute(sql)

        ' Creates BancheSedi rows for accounts with idgruppi starting 'C.IV.1.' and idmastro 3,
        ' one per site found in ContiDipendenze, again skipping '.0' accounts and pairs already
        ' present.
        sql = "insert into banchesedi (idconto,idsede) "
        sql = sql & " select conti.idconto,D.idsede from conti inner join contidipendenze D on d.idconto=conti.idconto"
        sql = sql & " where conti.idgruppi like 'C.IV.1.%' and idmastro = 3 and not conti.contoreport like '%.0' and not D.idsede is null"
        sql = sql & " and not exists (select idconto from banchesedi where conti.idconto =banchesedi.idconto and D.idsede=banchesedi.idsede)"

        cn.Execute(sql)

        ' Repeats the BancheSedi-to-ContiDipendenze step after the insert above; the NOT EXISTS
        ' guard keeps the repeat harmless.
        sql = " INSERT INTO ContiDipendenze"
        sql = sql & "        ([idConto]"
        sql = sql & "        ,[idSede])"
        sql = sql & "  select"
        sql = sql & "        idConto,"
        sql = sql & "        idSede from BancheSedi C where  "
        sql = sql & "        not exists"
        sql = sql & "       (select idconto from ContiDipendenze Cs where idconto = c.idconto and idsede=c.idsede)"
        cn.Execute(sql)

        ' Same reopen rule as in Command3: a transaction after Id_DataBilancio, no open contact
        ' with the same NomeSocietà, and not removed through either grouping table.
        sql = "UPDATE Contatti  SET CHIUSO = 0"
        sql = sql & vbCrLf & "WHERE EXISTS (SELECT IdContatto From PartitaDoppia Where IdContatto=Contatti.IdContatto AND DataTransazione >  "
        sql = sql & StringaData(Id_DataBilancio) & ")"
        sql = sql & vbCrLf & "AND NOT EXISTS (SELECT NomeSocietà From Contatti C Where NomeSocietà=Contatti.NomeSocietà and Chiuso=0)"
        sql = sql & vbCrLf & "And Not EXISTS (SELECT IdContatto From ContattiRaggruppa C1 Where idCancella=Contatti.IdContatto) "
        sql = sql & vbCrLf & "And Not EXISTS (SELECT Badge From ContattiRaggruppaBadge C2 Where BadgeCancella=Contatti.Badge) "
        cn.Execute(sql)

        ' If this table does not exist, the drop error is swallowed by the handler's Resume Next.
        sql = "drop table TempNomiBudget" & NomePc
        cn.Execute(sql)

        ' Errors are ignored outright for the two drops below, and the regular handler is restored
        ' afterwards.
        On Error Resume Next
        sql = "drop table TempCambiFissi" & NomePc
        cn.Execute(sql)

        sql = "drop table TempCambi" & NomePc
        cn.Execute(sql)

        On Error GoTo ERR_Command4_Click

        ' The form closes after cleanup even if some statements above failed.
        Me.Close()

        Exit Sub
ERR_Command4_Click:
        Resume Next
    End Sub

    Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command5.Click
        ' Same guards as Command3, but there is no replace question and no post-processing; only
        ' currencies, sites and rate tables are imported.
        If IsNothing.IsNt(Id_sede) Then Exit Sub
        If IsNothing.IsNt(NomeDbSynchro) Then Exit Sub
        If MsgBox("Importo le valute ed i cambi ? ", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
        ProgressBar1.Visible = True
        On Error GoTo Errore_Import1
        ' Opened again on each click and closed after the last rate import, as in Command3.
        cn_Synchro.Open(ConnServer)
        ProgressBar1.Visible = True
        Comunica.Visible = True
        Comunica.Text = "Valute Obbligatoriamente per prime!!!"
        Me.Refresh()
        ' Same call order as the first steps of Command3, with currencies first.
        Import_valute(Nome_Db, NomeDbSynchro)

        Comunica.Text = "Valute Loco"
        Me.Refresh()
        Import_valuteLoco(Nome_Db, NomeDbSynchro)

        Comunica.Text = "Sedi"
        Me.Refresh()
        Import_elencosedi(Nome_Db, NomeDbSynchro)

        Comunica.Text = "cambi"
        Me.Refresh()
        Import_cambi(Nome_Db, NomeDbSynchro)

        Comunica.Text = "Cambi Diretti"
        Me.Refresh()
        Import_CambiDiretti(Nome_Db, NomeDbSynchro)

        Comunica.Text = "Cambi Fissi"
        Me.Refresh()
        Import_CambiFissi(Nome_Db, NomeDbSynchro)

        Comunica.Text = "Cambi InforEuro"
        Me.Refresh()
        Import_CambiInfoEuro(Nome_Db, NomeDbSynchro)

        Comunica.Text = "cambistati"
        Me.Refresh()
        Import_cambistati(Nome_Db, NomeDbSynchro)

        Comunica.Text = "Cambi OER"
        Me.Refresh()
        Import_CambiUic(Nome_Db, NomeDbSynchro)

        Comunica.Text = "Cambi UN"
        Me.Refresh()
        Import_CambiUn(Nome_Db, NomeDbSynchro)

        cn_Synchro.Close()
        Me.Cursor = System.Windows.Forms.Cursors.Default
        ProgressBar1.Visible = False
        ProgressBar1.Visible = False
        Comunica.Visible = False
        Exit Sub
Errore_Import1:
        ' As in Command3, the message is shown and execution continues with the next step, so the
        ' connection close and UI reset below still run.
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Class
