' Runs imports between the databases named by Nome_Db and NomeDbSynchro from three buttons. Each
' button first checks Id_sede and NomeDbSynchro and asks the user to confirm. It then opens the
' shared connection cn_Synchro and runs a fixed sequence of Import_ and Update_ calls, updating
' the Comunica label and the progress bar as it goes. Cleanup at the Uscita label hides the
' indicators. Command1 also reads a year into the Anno field and queries cn_Synchro for the keys
' it imports one at a time. In Command1 an error ends the run, but in Command11 and Command2 the
' handler resumes at the next statement, so later imports still run.
Partial Friend Class ImportaParziale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the year typed in Command1, and every query there filters on it. Loop-local variables
    ''' named Anno hide this field only inside their While blocks.
    ''' </summary>
    Dim Anno As Short

    Private Sub Command1_Click(sender As Object, e As EventArgs) Handles Command1.Click
        ' If either check fails, the action stops before any prompt or connection is opened.
        If IsNothing.IsNt(Id_sede) Then Exit Sub
        If IsNothing.IsNt(NomeDbSynchro) Then Exit Sub
        If MsgBox("Importo i Previsionali ? ", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
        ' While the prompt is read, conversion errors are ignored. An answer that cannot become a
        ' Short ends the action.
        On Error Resume Next
        Dim AnnoDigitato As String = InputBox("Progetti movimentati dall'Anno ", "Anno", Year(Today))
        ' A non-numeric or out-of-range answer (above 32767, the Short limit) fails TryParse and
        ' ends the action. For example, typing "2021" sets Anno to 2021.
        If Not Short.TryParse(AnnoDigitato, Anno) Then Exit Sub
        If IsNothing.IsNt(Anno) Then Exit Sub
        ProgressBar1.Visible = True
        ' ErrorHandler shows the error, closes the connection and ends the import. A failed query
        ' or import stops the later steps.
        On Error GoTo ErrorHandler
        ' ProgettiReports is imported while cn_Synchro is open with ConnServer. The connection is
        ' then closed and reopened with StringaSynchro, which all the queries below read from.
        cn_Synchro.Open(ConnServer)
        ProgressBar1.Visible = True
        Comunica.Visible = True
        Comunica.Text = "ProgettiReports"
        Me.Refresh()
        Import_ProgettiReports(Nome_Db, NomeDbSynchro)
        cn_Synchro.Close()
        cn_Synchro.Open(StringaSynchro)
        Dim rs As New ADODB.Recordset
        On Error GoTo ErrorHandler
        ' Proposals above 10000001 come back one row per proposal and year and are imported with
        ' sede 0. The next query takes only IdProposta 10000001 and splits it by idsedecompetenza,
        ' so ids below 10000001 match neither query. The filter here is >=: typing 2021 picks 2021
        ' and every later year, while the Debiti, Personale, ProventiPartners and recovery queries
        ' use = and take 2021 only.
        sql = "select IdProposta ,  anno "
        sql = sql & vbCrLf & " from PrevisionaleAnno"
        sql = sql & vbCrLf & " where idproposta > 10000001 "
        sql = sql & vbCrLf & " and anno >= " & Anno
        sql = sql & vbCrLf & " group by  "
        sql = sql & vbCrLf & " IdProposta"
        sql = sql & vbCrLf & " , anno "
        rs.Open(sql, cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        While rs.EOF = False
            Dim IdProposta As Double
            ' These locals hide the Anno field only within the loop. Each import therefore
            ' receives the row's year, while the query after End While still filters on the typed
            ' year.
            Dim Anno As Short
            IdProposta = rs!idproposta
            Anno = rs!Anno
            Comunica.Text = "PrevisionaleAnno " & IdProposta
            Import_PrevisionaleAnno(Nome_Db, NomeDbSynchro, IdProposta, 0, Anno)
            rs.MoveNext()
        End While
        rs.Close()
        ' This query reads the same table but keeps only proposal 10000001. Grouping by
        ' idsedecompetenza gives one import call per sede and year for that proposal.
        sql = "SELECT IdProposta, idsedecompetenza, anno from PrevisionaleAnno "
        sql = sql & vbCrLf & " where idproposta = 10000001 "
        sql = sql & vbCrLf & " and anno >= " & Anno
        sql = sql & vbCrLf & " group by  "
        sql = sql & vbCrLf & " IdProposta, idsedecompetenza,anno "
        rs.Open(sql, cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        While rs.EOF = False
            Comunica.Text = "PrevisionaleAnno"
            Dim IdProposta As Double
            Dim IdSedeCompetenza As Double
            Dim Anno As Double
            IdProposta = rs!idproposta
            IdSedeCompetenza = rs!IdSedeCompetenza
            Anno = rs!Anno
            Import_PrevisionaleAnno(Nome_Db, NomeDbSynchro, IdProposta, IdSedeCompetenza, Anno)
            rs.MoveNext()
        End While
        rs.Close()

        ' Debiti uses the same split at 10000001 as PrevisionaleAnno but keeps only the typed year
        ' itself.
        sql = "SELECT IdProposta,  anno from PrevisionaleDebiti "
        sql = sql & vbCrLf & " where anno = " & Anno & " and idproposta > 10000001"
        sql = sql & vbCrLf & " group by  "
        sql = sql & vbCrLf & " IdProposta,  anno "
        rs.Open(sql, cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        While rs.EOF = False
            Comunica.Text = "PrevisionaleDebiti"
            Import_PrevisionaleDebiti(Nome_Db, NomeDbSynchro, rs!idproposta, 0, rs!Anno)
            rs.MoveNext()
        End While
        rs.Close()
        sql = "SELECT IdProposta, idsedecompetenza,  anno from PrevisionaleDebiti "
        sql = sql & vbCrLf & " where anno = " & Anno & " and idproposta = 10000001"
        sql = sql & vbCrLf & " group by  "
        sql = sql & vbCrLf & " IdProposta, idsedecompetenza, anno "
        rs.Open(sql, cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        While rs.EOF = False
            Comunica.Text = "PrevisionaleDebiti"
            Import_PrevisionaleDebiti(Nome_Db, NomeDbSynchro, rs!idproposta, rs!IdSedeCompetenza, rs!Anno)
            rs.MoveNext()
        End While
        rs.Close()

        ' Personale has no proposal split. Each contact with rows in the typed year is imported
        ' exactly once, thanks to the grouping.
        sql = "SELECT IdContatto,  anno from Personale "
        sql = sql & vbCrLf & " where anno = " & Anno
        sql = sql & vbCrLf & " group by  "
        sql = sql & vbCrLf & " IdContatto,  anno "
        rs.Open(sql, cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        While rs.EOF = False
            Comunica.Text = "PrevisionaleDebiti"
            Import_Personale(Nome_Db, NomeDbSynchro, rs!idContatto, rs!Anno)
            rs.MoveNext()
        End While
        rs.Close()

        '26/05/2021  
        sql = "SELECT IdProgetto,  anno from ProventiPartners "
        ' Only projects above 10000001 are imported here, always with sede 0, and there is no
        ' companion query for 10000001.
        sql = sql & vbCrLf & " where anno = " & Anno & " and idprogetto > 10000001"
        sql = sql & vbCrLf & " group by  "
        sql = sql & vbCrLf & " IdProgetto,  anno "
        rs.Open(sql, cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        While rs.EOF = False
            Comunica.Text = "ProventiPartners"
            Import_ProventiPartners(Nome_Db, NomeDbSynchro, rs!idprogetto, 0, rs!Anno)
            rs.MoveNext()
        End While
        rs.Close()
        ' Recoveries are grouped per IdContoOng and idsede, and both keys are passed to the
        ' import.
        sql = "SELECT IdContoOng, idsede,  anno from ProgettiDettaglioRecuperi "
        sql = sql & vbCrLf & " where anno = " & Anno
        sql = sql & vbCrLf & " group by  "
        sql = sql & vbCrLf & " IdContoOng, idsede, anno "
        rs.Open(sql, cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        While rs.EOF = False
            Comunica.Text = "Recupero Oneri ONG"

            Import_ProgettiDettaglioRecuperi(Nome_Db, NomeDbSynchro, rs!IdContoOng, rs!idsede, rs!Anno)
            rs.MoveNext()
        End While
        rs.Close()


        rs = Nothing

        ' This line is reached only when every step succeeded. On an error, the handler closes the
        ' connection instead.
        cn_Synchro.Close()

Uscita:
        ' This is the shared exit for normal completion and for the handler's Resume.
        Me.Cursor = Cursors.Default
        ProgressBar1.Visible = False
        Comunica.Visible = False
        Exit Sub

ErrorHandler:
        MsgBox(Err.Description)
        ' The connection may already be closed, for example when the reopen with StringaSynchro
        ' failed. It is therefore closed only when its state is not closed.
        If cn_Synchro.State <> ADODB.ObjectStateEnum.adStateClosed Then cn_Synchro.Close()
        ' Resume clears the error state before jumping to the cleanup, so no later step of the
        ' import runs.
        Resume Uscita
    End Sub

    ''' <summary>
    ''' Imports contacts and a fixed list of reference tables. It is refused when Id_SedeGlobale is
    ''' 1.
    ''' </summary>
    Private Sub Command11_Click(sender As Object, e As EventArgs) Handles Command11.Click
        If IsNothing.IsNt(Id_sede) Then Exit Sub
        If IsNothing.IsNt(NomeDbSynchro) Then Exit Sub
        If MsgBox("Importo i collegamenti di base? ", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
        If Id_SedeGlobale = 1 Then
            MsgBox("Non è consentito importare in sede centrale questi dati!!!")
            Exit Sub
        End If

        ProgressBar1.Visible = True
        ' Any connection left open is closed first so that the Open below does not fail on an
        ' already open connection. The error raised when it is already closed is ignored.
        On Error Resume Next
        cn_Synchro.Close()
        On Error GoTo ErrorHandler
        cn_Synchro.Open(ConnServer)
        ' Contacts and their groupings are imported before PuliziaContatti is called. Command2
        ' repeats the same three steps in the same order.
        Import_contatti(Nome_Db, NomeDbSynchro)
        Import_ContattiRaggruppa(Nome_Db, NomeDbSynchro)
        GestisciAnagrafiche_14.PuliziaContatti()
        ProgressBar1.Visible = True
        Comunica.Visible = True

        Comunica.Text = "Sedi"
        Me.Refresh()
        Import_elencosedi(Nome_Db, NomeDbSynchro)
        Import_AreeBilanci(Nome_Db, NomeDbSynchro)
        Comunica.Text = "Class CEE"
        Me.Refresh()
        Import_GruppiCogeRiclCee(Nome_Db, NomeDbSynchro)
        Import_TipoAnagrafica(Nome_Db, NomeDbSynchro)
        ' The four Update_ calls each pass 0 as their third argument.
        Update_tabellacontiutili(Nome_Db, NomeDbSynchro, 0)
        Update_TabellaContiUtiliContributi(Nome_Db, NomeDbSynchro, 0)
        Update_TabellaContiUtiliTransfersHq(Nome_Db, NomeDbSynchro, 0)
        Update_TabellaUilityConti(Nome_Db, NomeDbSynchro, 0)
        Import_dizionario(Nome_Db, NomeDbSynchro)
        Import_BilancioRiclETSConnOneriCee(Nome_Db, NomeDbSynchro)
        Import_BilRendicontoGestionaleConn(Nome_Db, NomeDbSynchro)
        Import_BilancioRiclETSConn(Nome_Db, NomeDbSynchro)
        Import_BilancioQuadriETS_CashFlow(Nome_Db, NomeDbSynchro)
        Import_BilancioQuadriETS(Nome_Db, NomeDbSynchro)
        Import_BilancioAreeAttETS(Nome_Db, NomeDbSynchro)
        Import_BilancioRelazioneDiMissione(Nome_Db, NomeDbSynchro)
        Import_BilancioRiclETS(Nome_Db, NomeDbSynchro)


        Comunica.Text = "Elencocoordinamenti"
        Me.Refresh()
        Import_Elencocoordinamenti(Nome_Db, NomeDbSynchro)

Uscita:
        ' The connection is closed here on both paths, because the handler resumes execution
        ' instead of jumping past this label.
        cn_Synchro.Close()
        Me.Cursor = Cursors.Default
        ProgressBar1.Visible = False
        Comunica.Visible = False
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
        ' Resume Next shows each failure and continues with the following statement, so one failed
        ' import does not stop the ones after it.
        Resume Next
    End Sub

    ''' <summary>
    ''' Imports currencies, sedi, accounts, projects with their reports and sedi, contacts, payment
    ''' terms and area tables over cn_Synchro in a fixed order.
    ''' </summary>
    Private Sub Command2_Click(sender As Object, e As EventArgs) Handles Command2.Click
        If IsNothing.IsNt(Id_sede) Then Exit Sub
        If IsNothing.IsNt(NomeDbSynchro) Then Exit Sub
        If MsgBox("Importo i Progetti ? ", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        ProgressBar1.Visible = True
        On Error GoTo ErrorHandler
        cn_Synchro.Open(ConnServer)
        ProgressBar1.Visible = True
        Comunica.Visible = True


        ' Currencies are imported before everything else, as the status text demands. New steps
        ' belong after these two imports.
        Comunica.Text = "Valute Obbligatoriamente per prime!!!"
        Me.Refresh()
        Import_valute(Nome_Db, NomeDbSynchro)

        Comunica.Text = "Valute Loco"
        Me.Refresh()
        Import_valuteLoco(Nome_Db, NomeDbSynchro)

        Comunica.Text = "Sedi"
        Me.Refresh()
        Import_elencosedi(Nome_Db, NomeDbSynchro)


        Comunica.Text = "tipo_infoamministrative"
        Me.Refresh()
        Import_tipo_infoamministrative(Nome_Db, NomeDbSynchro)
        Comunica.Text = "finanziatore"
        Me.Refresh()
        Import_finanziatore(Nome_Db, NomeDbSynchro)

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
        Comunica.Text = "progetti"
        Me.Refresh()
        ' Flag mirrors CheckBox1 and affects only Import_progetti and Import_datereport. A checked
        ' box gives True, while an unchecked or indeterminate box gives False.
        Dim Flag As Boolean
        Flag = False
        If CheckBox1.CheckState = CheckState.Checked Then
            Flag = True
        End If
        Import_progetti(Nome_Db, NomeDbSynchro, Flag)
        Comunica.Text = "datereport"
        Me.Refresh()
        Import_datereport(Nome_Db, NomeDbSynchro, Flag)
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
        Comunica.Text = "contatti"
        Me.Refresh()
        ' This is the same contact sequence as in Command11, so PuliziaContatti again runs after
        ' both contact imports.
        Import_contatti(Nome_Db, NomeDbSynchro)
        Import_ContattiRaggruppa(Nome_Db, NomeDbSynchro)
        GestisciAnagrafiche_14.PuliziaContatti()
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

        Comunica.Text = "Elencocoordinamenti"
        Me.Refresh()
        Import_Elencocoordinamenti(Nome_Db, NomeDbSynchro)
        Comunica.Text = "tipocontributo"
        Me.Refresh()
        Import_tipocontributo(Nome_Db, NomeDbSynchro)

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

        ' On the error path, Resume Next carries execution through the remaining imports to this
        ' close as well.
        cn_Synchro.Close()

Uscita:
        Me.Cursor = Cursors.Default
        ProgressBar1.Visible = False
        ProgressBar1.Visible = False
        Comunica.Visible = False
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
        ' Each error is reported and then skipped, so the list of imports keeps running to its
        ' end.
        Resume Next
    End Sub


End Class
