' Code-behind for a form whose three buttons copy data from a synchronization database into the
' working database by calling import routines on ImportaInHq1, each with Nome_Db and
' NomeDbSynchro. Each button first requires Id_sede and NomeDbSynchro to pass IsNothing.IsNt and
' the user to answer Yes, then calls CmdPlay_Click before the work and CmdStop_Click after it. The
' shared connection cn_Synchro is opened for the run and closed at the end, while Comunica shows
' the name of the current step. Command1 imports one year, reading distinct keys from synchro
' tables and making one import call per key; Command11 and Command2 run fixed lists of table
' imports. Command1 abandons the run on the first error, whereas Command11 and Command2 report
' each error and carry on.
Option Strict Off
Option Explicit On

Imports ADODB
Partial Friend Class ImportaParziale
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Year chosen in Command1_Click, written directly by Short.TryParse and concatenated as digits
	''' into the filters of the yearly queries; it is held at form level, not per click.
	''' </summary>
	Dim Anno As Short
	
	''' <summary>
	''' Imports one year's data: ProgettiReports over ConnServer, then, over StringaSynchro, one
	''' import call for each distinct key returned by a series of grouped queries.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        
        If IsNothing.IsNt(Id_sede) = True Then Exit Sub

        If IsNothing.IsNt(NomeDbSynchro) = True Then Exit Sub

        If MsgBox("Importo i Previsionali dal Loco? ", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        ' Errors are ignored while the year is read. An answer that cannot become a Short ends the
        ' action.
        On Error Resume Next
        ' The current year is offered as the default. Cancel returns an empty string, which
        ' TryParse rejects, so cancelling ends the action, as does a number outside the Short
        ' range such as 40000.
        Dim AnnoDigitato As String = InputBox("Progetti movimentati nell'Anno ", "Anno", Year(Today))
        If Not Short.TryParse(AnnoDigitato, Anno) Then Exit Sub
        If IsNothing.IsNt(Anno) = True Then Exit Sub

        ' Called while Resume Next is still in effect, so an error raised inside it does not reach
        ' errHandler.
        CmdPlay_Click(Me)
        ' errHandler shows the message, closes the connection and ends the import, so a failing
        ' step stops the later ones.
        On Error GoTo errHandler
        ' cn_Synchro is opened with ConnServer only around the ProgettiReports import, then closed
        ' and reopened with StringaSynchro because the recordsets below are opened on it.
        cn_Synchro.Open(ConnServer)
        Comunica.Visible = True
        Comunica.Text = ""

        Comunica.Text = "ProgettiReports"
        Me.Refresh()
        Call ImportaInHq1.Import_ProgettiReports(Nome_Db, NomeDbSynchro)

        cn_Synchro.Close()

        cn_Synchro.Open(StringaSynchro)

        ' A single Recordset object is reused for every query, so each one must be closed before
        ' the next Open on the same object.
        Dim rsSenzaCan As New ADODB.Recordset
        With rsSenzaCan

            ' Grouping on every selected column returns each key pair once, so a proposal with
            ' many rows in a year gets a single import call. This filter is anno >= Anno, so
            ' entering 2023 also picks up 2024 and later, while the other queries match the year
            ' exactly. Proposals above 10000001 are passed with 0 as the sede argument.
            sql = "SELECT IdProposta ,  anno "
            sql = sql & vbCrLf & " from PrevisionaleAnno"
            sql = sql & vbCrLf & " where idproposta > 10000001 "
            sql = sql & vbCrLf & " and anno >= " & Anno
            sql = sql & vbCrLf & " group by  "
            sql = sql & vbCrLf & " IdProposta"
            sql = sql & vbCrLf & " , anno "
            .Open(sql, cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            Dim IdProposta As Double
            Dim AnnoProposta As Short
            Do Until .EOF
                Comunica.Text = "PrevisionaleAnno"
                IdProposta = .Fields("idproposta").Value
                AnnoProposta = .Fields("Anno").Value
                Call ImportaInHq1.Import_PrevisionaleAnno(Nome_Db, NomeDbSynchro, IdProposta, 0, AnnoProposta)
                .MoveNext()
            Loop
            .Close()
            ' Proposal 10000001 is read separately and also grouped by idsedecompetenza, so it
            ' gets one call per sede: rows for sedi 3 and 5 in 2023 give two calls, with 3 and
            ' with 5.
            sql = "SELECT IdProposta, idsedecompetenza, anno from PrevisionaleAnno "
            sql = sql & vbCrLf & " where  idproposta = 10000001 "
            sql = sql & vbCrLf & " and anno = " & Anno & " "
            sql = sql & vbCrLf & " group by  "
            sql = sql & vbCrLf & " IdProposta, idsedecompetenza,anno "
            .Open(sql, cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            Dim IdPropostaSede As Double
            Dim IdSedeCompetenza As Double
            Dim AnnoSede As Double
            Do Until .EOF
                Comunica.Text = "PrevisionaleAnno"
                IdPropostaSede = .Fields("idproposta").Value
                IdSedeCompetenza = .Fields("IdSedeCompetenza").Value
                AnnoSede = .Fields("Anno").Value
                Call ImportaInHq1.Import_PrevisionaleAnno(Nome_Db, NomeDbSynchro, IdPropostaSede, IdSedeCompetenza, AnnoSede)
                .MoveNext()
            Loop
            .Close()
            ' Same split for PrevisionaleDebiti: proposals above 10000001 with sede 0, then
            ' 10000001 once per sede. Field values go straight into the call, and Option Strict
            ' Off lets them convert to the parameter types at run time.
            sql = "SELECT IdProposta,  anno from PrevisionaleDebiti "
            sql = sql & vbCrLf & " where anno = " & Anno & " and idproposta > 10000001"
            sql = sql & vbCrLf & " group by  "
            sql = sql & vbCrLf & " IdProposta,  anno "
            .Open(sql, cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            Do Until .EOF
                Comunica.Text = "PrevisionaleDebiti"
                Call ImportaInHq1.Import_PrevisionaleDebiti(Nome_Db, NomeDbSynchro, .Fields("idproposta").Value, 0, .Fields("Anno").Value)
                .MoveNext()
            Loop
            .Close()
            sql = "SELECT IdProposta, idsedecompetenza,  anno from PrevisionaleDebiti "
            sql = sql & vbCrLf & " where anno = " & Anno & " and idproposta = 10000001"
            sql = sql & vbCrLf & " group by  "
            sql = sql & vbCrLf & " IdProposta, idsedecompetenza, anno "
            .Open(sql, cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            Do Until .EOF
                Comunica.Text = "PrevisionaleDebiti"
                Call ImportaInHq1.Import_PrevisionaleDebiti(Nome_Db, NomeDbSynchro, .Fields("idproposta").Value, .Fields("IdSedeCompetenza").Value, .Fields("Anno").Value)
                .MoveNext()
            Loop
            .Close()


            ' Personale is keyed by contact rather than proposal and has no id threshold, so every
            ' contact with rows in the year gets one call.
            sql = "SELECT IdContatto,  anno from Personale "
            sql = sql & vbCrLf & " where anno = " & Anno
            sql = sql & vbCrLf & " group by  "
            sql = sql & vbCrLf & " IdContatto,  anno "
            .Open(sql, cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            Do Until .EOF
                Comunica.Text = "PrevisionaleDebiti"
                Call ImportaInHq1.Import_Personale(Nome_Db, NomeDbSynchro, .Fields("idContatto").Value, .Fields("Anno").Value)
                .MoveNext()
            Loop
            .Close()

            ' ProventiPartners has only the branch above 10000001, always with sede 0; project
            ' 10000001 itself is not selected by this query.
            sql = "SELECT IdProgetto,  anno from ProventiPartners "
            sql = sql & vbCrLf & " where anno = " & Anno & " and idprogetto > 10000001"
            sql = sql & vbCrLf & " group by  "
            sql = sql & vbCrLf & " IdProgetto,  anno "
            .Open(sql, cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            Do Until .EOF
                Comunica.Text = "ProventiPartners"
                Call ImportaInHq1.Import_ProventiPartners(Nome_Db, NomeDbSynchro, .Fields("idprogetto").Value, 0, .Fields("Anno").Value)
                .MoveNext()
            Loop
            .Close()


            ' Recovery rows are grouped by account and sede, and the sede read from each group is
            ' passed on instead of 0.
            sql = "SELECT IdContoOng, idsede,  anno from ProgettiDettaglioRecuperi "
            sql = sql & vbCrLf & " where anno = " & Anno
            sql = sql & vbCrLf & " group by  "
            sql = sql & vbCrLf & " IdContoOng, idsede, anno "
            .Open(sql, cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            Do Until .EOF
                Comunica.Text = "Recupero Oneri ONG"
                Call ImportaInHq1.Import_ProgettiDettaglioRecuperi(Nome_Db, NomeDbSynchro, .Fields("IdContoOng").Value, .Fields("idsede").Value, .Fields("Anno").Value)
                .MoveNext()
            Loop
            .Close()

        End With
        rsSenzaCan = Nothing

        ' Closed only after the last recordset has been closed.
        cn_Synchro.Close()

        Me.Cursor = System.Windows.Forms.Cursors.Default
        CmdStop_Click(Me)

        Comunica.Text = "Done!!!"
        ProgressBar1.Visible = False


        Exit Sub
errHandler:
        MsgBox(Err.Description)
        If cn_Synchro.State <> ADODB.ObjectStateEnum.adStateClosed Then cn_Synchro.Close()
        CmdStop_Click(Me)
        ProgressBar1.Visible = False
	End Sub

    ''' <summary>
    ''' Imports the base links over ConnServer: sedi, the four Update_ routines each called with 0
    ''' as the third argument, then the standard payslips.
    ''' </summary>
    Private Sub Command11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command11.Click
        If IsNothing.IsNt(Id_sede) = True Then Exit Sub
        If IsNothing.IsNt(NomeDbSynchro) = True Then Exit Sub
        If MsgBox("Importo i collegamenti di base? ", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub

        ' Refused when Id_SedeGlobale is 1, and checked before CmdPlay_Click, so no run is started
        ' in that case.
        If Id_SedeGlobale = 1 Then
            MsgBox("Non è consentito importare in sede centrale questi dati!!!")
            Exit Sub
        End If

        CmdPlay_Click(Me)
        ' cn_Synchro may still be open from an earlier run or already closed; with Resume Next the
        ' Close raises nothing in either case, so the Open below starts from a closed connection.
        On Error Resume Next
        cn_Synchro.Close()

        On Error GoTo errHandler

        cn_Synchro.Open(ConnServer)
        Comunica.Visible = True
        Comunica.Text = ""

        Comunica.Text = "Sedi"
        Call ImportaInHq1.Import_elencosedi(Nome_Db, NomeDbSynchro)

        Call ImportaInHq1.Update_tabellacontiutili(Nome_Db, NomeDbSynchro, 0)
        Call ImportaInHq1.Update_TabellaContiUtiliContributi(Nome_Db, NomeDbSynchro, 0)
        Call ImportaInHq1.Update_TabellaContiUtiliTransfersHq(Nome_Db, NomeDbSynchro, 0)
        Call ImportaInHq1.Update_TabellaUilityConti(Nome_Db, NomeDbSynchro, 0)

        Call ImportaInHq1.Import_BustePagaStd2024(Nome_Db, NomeDbSynchro)


        cn_Synchro.Close()

        Me.Cursor = System.Windows.Forms.Cursors.Default
        CmdStop_Click(Me)


        Comunica.Text = "Done!!!"
        ProgressBar1.Visible = False


        Exit Sub
errHandler:
        MsgBox(Err.Description)
        ' Resume Next continues with the statement after the failing one, so a failed import is
        ' reported and the remaining ones still run, and the run still ends with CmdStop_Click and
        ' Done.
        Resume Next
    End Sub
	
	
    ''' <summary>
    ''' Full import of reference tables, accounts, projects and contacts over ConnServer, in the
    ''' order written.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click

        If IsNothing.IsNt(Id_sede) = True Then Exit Sub
        If IsNothing.IsNt(NomeDbSynchro) = True Then Exit Sub
        If MsgBox("Importo  dal Loco? ", MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub


        CmdPlay_Click(Me)
        On Error GoTo errHandler

        Comunica.Visible = True
        cn_Synchro.Open(ConnServer)

        ' The status text marks currencies as required first, so this call must stay ahead of the
        ' other imports when steps are reordered.
        Comunica.Text = "Valute Obbligatoriamente per prime!!!"
        Call ImportaInHq1.Import_valute(Nome_Db, NomeDbSynchro)

        Comunica.Text = "Valute Loco"
        Call ImportaInHq1.Import_valuteLoco(Nome_Db, NomeDbSynchro)

        Comunica.Text = "Sedi"
        Call ImportaInHq1.Import_elencosedi(Nome_Db, NomeDbSynchro)

        Comunica.Text = "tipo_infoamministrative"
        Call ImportaInHq1.Import_tipo_infoamministrative(Nome_Db, NomeDbSynchro)

        Comunica.Text = "finanziatore"
        Call ImportaInHq1.Import_finanziatore(Nome_Db, NomeDbSynchro)

        Comunica.Text = "gruppicoge"
        Call ImportaInHq1.Import_gruppicoge(Nome_Db, NomeDbSynchro)

        Comunica.Text = "Titoli Budget Lines"
        Me.Refresh()
        Call ImportaInHq1.Import_ContiTitoli(Nome_Db, NomeDbSynchro)

        Comunica.Text = "conti"
        Call ImportaInHq1.Import_conti(Nome_Db, NomeDbSynchro)

        Comunica.Text = "ContiBadge"
        Call ImportaInHq1.Import_ContiBadge(Nome_Db, NomeDbSynchro)

        Comunica.Text = "ContiForfait"
        Call ImportaInHq1.Import_ContiForfait(Nome_Db, NomeDbSynchro)

        Comunica.Text = "ContiOneriStruttura"
        Call ImportaInHq1.Import_ContiOneriStruttura(Nome_Db, NomeDbSynchro)

        Comunica.Text = "progetti"
        ' CheckBox1 chooses the project import variant and, through besuogiro, the mode passed to
        ' Import_datereport, so one tick changes both steps.
        If CheckBox1.Checked = True Then
            Call ImportaInHq1.Import_progettiPrevLoco(Nome_Db, NomeDbSynchro)
        Else
            Call ImportaInHq1.Import_progetti(Nome_Db, NomeDbSynchro)
        End If


        Comunica.Text = "datereport"
        Dim besuogiro As Boolean = False
        If CheckBox1.CheckState = CheckState.Checked Then
            besuogiro = True
        End If
        Call ImportaInHq1.Import_datereport(Nome_Db, NomeDbSynchro, besuogiro)

        Comunica.Text = "info_amministrative"
        Call ImportaInHq1.Import_info_amministrative(Nome_Db, NomeDbSynchro)

        Comunica.Text = "ProgettiDipendenze"
        Call ImportaInHq1.Import_ProgettiDipendenze(Nome_Db, NomeDbSynchro)

        Comunica.Text = "ProgettiReports"
        Call ImportaInHq1.Import_ProgettiReports(Nome_Db, NomeDbSynchro)

        Comunica.Text = "ProgettiSedi"
        Call ImportaInHq1.Import_ProgettiSedi(Nome_Db, NomeDbSynchro)

        Comunica.Text = "contatti"
        ' These deletes run on cn, not cn_Synchro, removing contattiRaggruppa rows whose
        ' idCancella or IdNuovo is 0 or whose two ids are equal, before contacts and their
        ' groupings are imported.
        cn.Execute(" DELETE  from  contattiRaggruppa  where idCancella=0")
        cn.Execute(" DELETE  from  contattiRaggruppa  where IdNuovo=0")
        cn.Execute(" DELETE  from  contattiRaggruppa  where idCancella=IdNuovo")
        Call ImportaInHq1.Import_contatti(Nome_Db, NomeDbSynchro)
        Call ImportaInHq1.Import_ContattiRaggruppa(Nome_Db, NomeDbSynchro)


        Comunica.Text = "contattidaelenco"
        Call ImportaInHq1.Import_contattidaelenco(Nome_Db, NomeDbSynchro)

        Comunica.Text = "ContattiSedi"
        Call ImportaInHq1.Import_ContattiSedi(Nome_Db, NomeDbSynchro)

        Comunica.Text = "comuni"
        Call ImportaInHq1.Import_comuni(Nome_Db, NomeDbSynchro)

        Comunica.Text = "CondizioniPagamento"
        Call ImportaInHq1.Import_CondizioniPagamento(Nome_Db, NomeDbSynchro)

        Comunica.Text = "CondizioniPagamentoDecorrenza"
        Call ImportaInHq1.Import_CondizioniPagamentoDecorrenza(Nome_Db, NomeDbSynchro)

        Comunica.Text = "Elencocoordinamenti"
        Call ImportaInHq1.Import_Elencocoordinamenti(Nome_Db, NomeDbSynchro)

        Comunica.Text = "tipocontributo"
        Call ImportaInHq1.Import_tipocontributo(Nome_Db, NomeDbSynchro)

        Comunica.Text = "AreeGeografiche"

        Comunica.Text = "AreeGeograficheSede"

        Comunica.Text = "AreeStati"
        Call ImportaInHq1.Import_AreeStati(Nome_Db, NomeDbSynchro)


        Comunica.Text = "AreaBilOng"
        Call ImportaInHq1.Import_AreaBilOng(Nome_Db, NomeDbSynchro)

        Comunica.Text = "AreaBilProgetti"
        Call ImportaInHq1.Import_AreaBilProgetti(Nome_Db, NomeDbSynchro)

        Comunica.Text = "AreeBilanci"
        Call ImportaInHq1.Import_AreeBilanci(Nome_Db, NomeDbSynchro)

        Comunica.Text = "AreeProgetti"
        Call ImportaInHq1.Import_AreeProgetti(Nome_Db, NomeDbSynchro)

        cn_Synchro.Close()

        ' PuliziaContatti runs only after cn_Synchro is closed, as the last step before the run is
        ' stopped.
        PuliziaContatti()

        Me.Cursor = System.Windows.Forms.Cursors.Default
        CmdStop_Click(Me)


        Comunica.Text = "Done!!!"
        ProgressBar1.Visible = False


        Exit Sub
errHandler:
        MsgBox(Err.Description)
        ' As in Command11, the import keeps going after an error, so one failed table leaves the
        ' others imported and Done is still shown.
        Resume Next
    End Sub
	
End Class
