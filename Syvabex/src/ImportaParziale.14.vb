' Copies per-project settings and exchange-rate rows from the synchro database into the local one,
' for the projects ticked with Sel = 1 in per-machine temp tables whose names end in NomePc. The
' three ImportaParametri routines copy the same four progetti columns. They differ only in which
' temp table picks the projects: TempNomiBudget, TempCambiFissi or TempCambi. The two rate-loading
' button handlers ask for confirmation, delete the selected projects' rows from Cambi or
' CambiFissi through cn, and call the import routine while cn_Synchro is open on ConnServer.
' cn_Synchro is then reopened on StringaSynchro for the check procedure, and the matching tab is
' resized.
Imports System.Data.SqlClient
Partial Class ImportaParziale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies IdWhat, UseDReport, UseDDoc and FieldPrev from the synchro progetti into the local
    ''' progetti for projects selected in TempNomiBudget&lt;NomePc&gt;, matching rows on id.
    ''' </summary>
    Private Sub ImportaParametriCambi()
        ' Any failing statement is skipped and the next one still runs, so one column can be
        ' copied while another is not.
        On Error Resume Next
        If IsNt(NomeDbSynchro) Then Exit Sub

        ' Each UPDATE overwrites a column only where the synchro row holds a value. For example,
        ' with ID 7 selected, a synchro IdWhat of 3 makes the local IdWhat 3, while a NULL there
        ' leaves the local value as it was.
        sql = "UPDATE " & Nome_Db & ".dbo.progetti SET IdWhat ="
        sql = sql & vbCrLf & " (SELECT IdWhat FROM " & NomeDbSynchro & ".dbo.progetti WHERE id = " & Nome_Db & ".dbo.progetti.ID)"
        ' NOT binds looser than IS NULL, so this reads NOT ((subquery) IS NULL). A project with no
        ' row in the synchro table gives NULL and is skipped. Duplicate synchro ids make the
        ' subquery fail, and that statement is then skipped under Resume Next.
        sql = sql & vbCrLf & " WHERE NOT  (SELECT IdWhat FROM " & NomeDbSynchro & ".dbo.progetti WHERE id = " & Nome_Db & ".dbo.progetti.ID) IS NULL"
        ' The temp table name is built from NomePc, so with NomePc = PC01 the selection is read
        ' from TempNomiBudgetPC01.
        sql = sql & vbCrLf & " AND EXISTS (SELECT Id  from " & Nome_Db & ".dbo.TempNomiBudget" & NomePc & " where  id = " & Nome_Db & ".dbo.progetti.ID and Sel = 1)"
        cn.Execute(sql)

        ' The same guarded pattern is repeated for each column, so a NULL in one synchro column
        ' does not block the copy of the others.
        sql = "UPDATE " & Nome_Db & ".dbo.progetti SET UseDReport ="
        sql = sql & vbCrLf & " (SELECT UseDReport FROM " & NomeDbSynchro & ".dbo.progetti WHERE id = " & Nome_Db & ".dbo.progetti.ID)"
        sql = sql & vbCrLf & " WHERE NOT  (SELECT UseDReport FROM " & NomeDbSynchro & ".dbo.progetti WHERE id = " & Nome_Db & ".dbo.progetti.ID) IS NULL"
        sql = sql & vbCrLf & " AND EXISTS (SELECT Id  from " & Nome_Db & ".dbo.TempNomiBudget" & NomePc & " where  id = " & Nome_Db & ".dbo.progetti.ID and Sel = 1)"
        cn.Execute(sql)

        sql = "UPDATE " & Nome_Db & ".dbo.progetti SET UseDDoc ="
        sql = sql & vbCrLf & " (SELECT UseDDoc FROM " & NomeDbSynchro & ".dbo.progetti WHERE id = " & Nome_Db & ".dbo.progetti.ID)"
        sql = sql & vbCrLf & " WHERE NOT  (SELECT UseDDoc FROM " & NomeDbSynchro & ".dbo.progetti WHERE id = " & Nome_Db & ".dbo.progetti.ID) IS NULL"
        sql = sql & vbCrLf & " AND EXISTS (SELECT Id  from " & Nome_Db & ".dbo.TempNomiBudget" & NomePc & " where  id = " & Nome_Db & ".dbo.progetti.ID and Sel = 1)"
        cn.Execute(sql)

        sql = "UPDATE " & Nome_Db & ".dbo.progetti SET FieldPrev ="
        sql = sql & vbCrLf & " (SELECT FieldPrev FROM " & NomeDbSynchro & ".dbo.progetti WHERE id = " & Nome_Db & ".dbo.progetti.ID)"
        sql = sql & vbCrLf & " WHERE NOT  (SELECT FieldPrev FROM " & NomeDbSynchro & ".dbo.progetti WHERE id = " & Nome_Db & ".dbo.progetti.ID) IS NULL"
        sql = sql & vbCrLf & " AND EXISTS (SELECT Id  from " & Nome_Db & ".dbo.TempNomiBudget" & NomePc & " where  id = " & Nome_Db & ".dbo.progetti.ID and Sel = 1)"
        cn.Execute(sql)


        ' Shown even if some UPDATEs failed, because errors were suppressed above.
        MsgBox("Done !!!!")
    End Sub

    ''' <summary>
    ''' Same four-column copy, but projects are chosen through
    ''' TempCambiFissi&lt;NomePc&gt;.IdProgetto. It then refreshes the fixed-rate check view.
    ''' </summary>
    Private Sub ImportaParametriCambiFissi()
        On Error Resume Next
        If IsNt(NomeDbSynchro) Then Exit Sub

        sql = "UPDATE " & Nome_Db & ".dbo.progetti SET IdWhat ="
        sql = sql & vbCrLf & " (SELECT IdWhat FROM " & NomeDbSynchro & ".dbo.progetti WHERE Id = " & Nome_Db & ".dbo.progetti.ID)"
        sql = sql & vbCrLf & " WHERE NOT  (SELECT IdWhat FROM " & NomeDbSynchro & ".dbo.progetti WHERE Id = " & Nome_Db & ".dbo.progetti.ID) IS NULL"
        ' Here the temp table links on IdProgetto rather than id. The column listed inside EXISTS
        ' has no effect on the result.
        sql = sql & vbCrLf & " AND EXISTS (SELECT Id  from " & Nome_Db & ".dbo.TempCambiFissi" & NomePc & " where  IdProgetto = " & Nome_Db & ".dbo.progetti.ID and Sel = 1)"
        cn.Execute(sql)

        sql = "UPDATE " & Nome_Db & ".dbo.progetti SET UseDReport ="
        sql = sql & vbCrLf & " (SELECT UseDReport FROM " & NomeDbSynchro & ".dbo.progetti WHERE Id = " & Nome_Db & ".dbo.progetti.ID)"
        sql = sql & vbCrLf & " WHERE NOT  (SELECT UseDReport FROM " & NomeDbSynchro & ".dbo.progetti WHERE Id = " & Nome_Db & ".dbo.progetti.ID) IS NULL"
        sql = sql & vbCrLf & " AND EXISTS (SELECT Id  from " & Nome_Db & ".dbo.TempCambiFissi" & NomePc & " where  IdProgetto = " & Nome_Db & ".dbo.progetti.ID and Sel = 1)"
        cn.Execute(sql)

        sql = "UPDATE " & Nome_Db & ".dbo.progetti SET UseDDoc ="
        sql = sql & vbCrLf & " (SELECT UseDDoc FROM " & NomeDbSynchro & ".dbo.progetti WHERE Id = " & Nome_Db & ".dbo.progetti.ID)"
        sql = sql & vbCrLf & " WHERE NOT  (SELECT UseDDoc FROM " & NomeDbSynchro & ".dbo.progetti WHERE Id = " & Nome_Db & ".dbo.progetti.ID) IS NULL"
        sql = sql & vbCrLf & " AND EXISTS (SELECT Id  from " & Nome_Db & ".dbo.TempCambiFissi" & NomePc & " where  IdProgetto = " & Nome_Db & ".dbo.progetti.ID and Sel = 1)"
        cn.Execute(sql)

        sql = "UPDATE " & Nome_Db & ".dbo.progetti SET FieldPrev ="
        sql = sql & vbCrLf & " (SELECT FieldPrev FROM " & NomeDbSynchro & ".dbo.progetti WHERE Id = " & Nome_Db & ".dbo.progetti.ID)"
        sql = sql & vbCrLf & " WHERE NOT  (SELECT FieldPrev FROM " & NomeDbSynchro & ".dbo.progetti WHERE Id = " & Nome_Db & ".dbo.progetti.ID) IS NULL"
        sql = sql & vbCrLf & " AND EXISTS (SELECT IdProgetto  from " & Nome_Db & ".dbo.TempCambiFissi" & NomePc & " where  IdProgetto = " & Nome_Db & ".dbo.progetti.ID and Sel = 1)"
        cn.Execute(sql)

        'una ImportaInHq1.Import_cambiFissi non scriverebbe la modifica a progetti x cui si cicla su cambi anziche in maniera normale.        'Update dei cambi fissi
        'necessario. ma non scriverebbe modificaRecord per pescare da Edit_prog. Quindi ci facciamo!

        On Error Resume Next


        ' Closing first lets the Open below start from a closed connection. Opening an ADODB
        ' connection that is already open raises an error, which Resume Next would hide.
        ModuliUniversali.cn_Synchro.Close()

        ModuliUniversali.cn_Synchro.Open(StringaSynchro)

        'Visualizza solo quelli candidati alla modificaRecord
        'Se si vuole passare la richiesta alla stored
        'Scelto + snello e gestibile cosi.
        ProcControllaCambiFissiLoco()

        ' The connection is closed before the tab is resized, so no open synchro connection
        ' outlives this routine.
        ModuliUniversali.cn_Synchro.Close()
        RidimensionaTab2()

    End Sub

    ''' <summary>
    ''' Reloads the Cambi rows for projects selected in TempCambi&lt;NomePc&gt;, then reruns the
    ''' euro-rate check.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        'aggiorniamo i cambi fissi importati con il trigger su TempCambiFissi

        If IsNt(Id_sede) Then Exit Sub
        If IsNt(NomeDbSynchro) Then Exit Sub

        Dim risp As MsgBoxResult

        risp = MsgBox("Load Exchange Rates ? ", MsgBoxStyle.YesNo)
        If risp = MsgBoxResult.No Then Exit Sub
        ' A failing step shows its message and ends the load, so a synchro connection that does
        ' not open stops it before the delete and no "Done" is shown.
        On Error GoTo errHandler
        Me.Cursor = Cursors.AppStarting
        ProgressBar1.Visible = True


        ' Import_cambi runs while cn_Synchro is open on ConnServer. It is reopened on
        ' StringaSynchro only for the check step.
        cn_Synchro.Open(ConnServer)


        ProgressBar1.Visible = True
        Comunica.Visible = True
        Me.Refresh()


        'aggiorna cambi 
        sql = "DELETE FROM Cambi "
        ' Runs on cn with unqualified names, so it acts on cn's default database. Only rows of
        ' projects with Sel = 1 are removed, before Import_cambi runs.
        sql = sql & vbCrLf & " WHERE EXISTS (SELECT Id  from TempCambi" & NomePc & " where  IdProgetto = Cambi.IDProgetto and Sel = 1)"
        cn.Execute(sql)
        Comunica.Text = "Cambi Fissi in Euro"

        ' Receives both database names, local first and synchro second.
        Import_cambi(Nome_Db, NomeDbSynchro)

        cn_Synchro.Close()

        ' Close then Open switches cn_Synchro to StringaSynchro for ProcControllaCambiEuroLoco.
        cn_Synchro.Open(StringaSynchro)

        ProcControllaCambiEuroLoco()
        cn_Synchro.Close()

        RidimensionaTab3()

        'gestiti dal trigger
        Me.Cursor = Cursors.Default
        MsgBox("Done !!!! ")

        Exit Sub
' The close is guarded by State because the error may arise before cn_Synchro was opened or after
' it was closed. Comunica is left visible.
errHandler:
        MsgBox(Err.Description)
        If cn_Synchro.State <> ADODB.ObjectStateEnum.adStateClosed Then cn_Synchro.Close()
        ProgressBar1.Visible = False
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Same four-column copy, with projects chosen through TempCambi&lt;NomePc&gt;. It ends with
    ''' the euro-rate check and tab 3 resize, and shows no completion message.
    ''' </summary>
    Private Sub ImportaParametriCambiEuro()
        On Error Resume Next
        If IsNt(NomeDbSynchro) Then Exit Sub

        sql = "UPDATE " & Nome_Db & ".dbo.progetti SET IdWhat ="
        sql = sql & vbCrLf & " (SELECT IdWhat FROM " & NomeDbSynchro & ".dbo.progetti WHERE Id = " & Nome_Db & ".dbo.progetti.ID)"
        sql = sql & vbCrLf & " WHERE NOT  (SELECT IdWhat FROM " & NomeDbSynchro & ".dbo.progetti WHERE Id = " & Nome_Db & ".dbo.progetti.ID) IS NULL"
        sql = sql & vbCrLf & " AND EXISTS (SELECT Id  from " & Nome_Db & ".dbo.TempCambi" & NomePc & " where  IdProgetto = " & Nome_Db & ".dbo.progetti.ID and Sel = 1)"
        cn.Execute(sql)

        sql = "UPDATE " & Nome_Db & ".dbo.progetti SET UseDReport ="
        sql = sql & vbCrLf & " (SELECT UseDReport FROM " & NomeDbSynchro & ".dbo.progetti WHERE Id = " & Nome_Db & ".dbo.progetti.ID)"
        sql = sql & vbCrLf & " WHERE NOT  (SELECT UseDReport FROM " & NomeDbSynchro & ".dbo.progetti WHERE Id = " & Nome_Db & ".dbo.progetti.ID) IS NULL"
        sql = sql & vbCrLf & " AND EXISTS (SELECT Id  from " & Nome_Db & ".dbo.TempCambi" & NomePc & " where  IdProgetto = " & Nome_Db & ".dbo.progetti.ID and Sel = 1)"
        cn.Execute(sql)

        sql = "UPDATE " & Nome_Db & ".dbo.progetti SET UseDDoc ="
        sql = sql & vbCrLf & " (SELECT UseDDoc FROM " & NomeDbSynchro & ".dbo.progetti WHERE Id = " & Nome_Db & ".dbo.progetti.ID)"
        sql = sql & vbCrLf & " WHERE NOT  (SELECT UseDDoc FROM " & NomeDbSynchro & ".dbo.progetti WHERE Id = " & Nome_Db & ".dbo.progetti.ID) IS NULL"
        sql = sql & vbCrLf & " AND EXISTS (SELECT Id  from " & Nome_Db & ".dbo.TempCambi" & NomePc & " where  IdProgetto = " & Nome_Db & ".dbo.progetti.ID and Sel = 1)"
        cn.Execute(sql)

        sql = "UPDATE " & Nome_Db & ".dbo.progetti SET FieldPrev ="
        sql = sql & vbCrLf & " (SELECT FieldPrev FROM " & NomeDbSynchro & ".dbo.progetti WHERE Id = " & Nome_Db & ".dbo.progetti.ID)"
        sql = sql & vbCrLf & " WHERE NOT  (SELECT FieldPrev FROM " & NomeDbSynchro & ".dbo.progetti WHERE Id = " & Nome_Db & ".dbo.progetti.ID) IS NULL"
        sql = sql & vbCrLf & " AND EXISTS (SELECT IdProgetto  from " & Nome_Db & ".dbo.TempCambi" & NomePc & " where  IdProgetto = " & Nome_Db & ".dbo.progetti.ID and Sel = 1)"
        cn.Execute(sql)

        'una ImportaInHq1.Import_cambiFissi non scriverebbe la modifica a progetti x cui si cicla su cambi anziche in maniera normale.        'Update dei cambi fissi
        'necessario. ma non scriverebbe modificaRecord per pescare da Edit_prog. Quindi ci facciamo!
        cn_Synchro.Close()

        cn_Synchro.Open(StringaSynchro)

        ProcControllaCambiEuroLoco()
        cn_Synchro.Close()

        RidimensionaTab3()


    End Sub

    ''' <summary>
    ''' Wraps the fixed-rate parameter copy with a wait cursor.
    ''' </summary>
    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        Me.Cursor = Cursors.AppStarting

        ImportaParametriCambiFissi()
        Me.Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' Wraps the euro-rate parameter copy with a wait cursor.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Me.Cursor = Cursors.AppStarting

        ImportaParametriCambiEuro()
        Me.Cursor = Cursors.Default

    End Sub
    ''' <summary>
    ''' Reloads CambiFissi for selected projects, then reruns the fixed-rate check. Errors here are
    ''' not trapped and leave this handler.
    ''' </summary>
    Private Sub ButtonRates_Click(sender As System.Object, e As System.EventArgs) Handles ButtonRates.Click
        Dim risp As MsgBoxResult
        If IsNt(Id_sede) Then Exit Sub
        If IsNt(NomeDbSynchro) Then Exit Sub
        risp = MsgBox("Load Exchange Rates ? ", MsgBoxStyle.YesNo)
        If risp = MsgBoxResult.No Then Exit Sub

        ProgressBar1.Visible = True


        Me.Cursor = Cursors.AppStarting

        ' Opened on StringaSynchro first, then switched to ConnServer before Import_CambiFissi.
        cn_Synchro.Open(StringaSynchro)


        ProgressBar1.Visible = True
        Comunica.Visible = True
        Me.Refresh()


        'aggiorna cambi fissi
        sql = "DELETE FROM CambiFissi "
        ' Rows flagged ErrField = 1 keep their existing CambiFissi. A NULL ErrField also fails NOT
        ' ErrField=1, so those projects are excluded too.
        sql = sql & vbCrLf & " WHERE EXISTS (SELECT IdProgetto  from TempCambiFissi" & NomePc & " where  IdProgetto = CambiFissi.IDProgetto and Sel = 1 and not ErrField=1)"
        cn.Execute(sql)
        Comunica.Text = "Cambi Fissi"

        cn_Synchro.Close()
        ' Import_CambiFissi runs on the ConnServer connection, as Import_cambi does in
        ' Button6_Click.
        cn_Synchro.Open(ConnServer)


        ' Local database name first, synchro second, matching the Import_cambi call.
        Import_CambiFissi(Nome_Db, NomeDbSynchro)

        cn_Synchro.Close()

        'una ImportaInHq1.Import_cambiFissi non scriverebbe la modifica a progetti x cui si cicla su cambi anziche in maniera normale.        'Update dei cambi fissi
        'necessario. ma non scriverebbe modificaRecord per pescare da Edit_prog. Quindi ci facciamo!
        cn_Synchro.Open(StringaSynchro)

        ProcControllaCambiFissiLoco()
        cn_Synchro.Close()

        RidimensionaTab2()
        'gestiti dal trigger
        Me.Cursor = Cursors.Default
        ' Reached only if no step raised an error, since this handler has no error trap.
        MsgBox("Done !!!! ")
    End Sub
End Class
