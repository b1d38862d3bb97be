' Loads exchange rates for selected projects into the local database from a synchro database.
' There are three load flows: Button3 loads fixed and euro rates together, Button6 loads euro
' rates only and ButtonRates loads fixed rates only. Each flow asks for confirmation, opens
' cn_Synchro and deletes the local Cambi or CambiFissi rows whose project is flagged Sel = 1 in a
' temp table named with NomePc, then hands the copy to ImportaInHq1. The ImportaParametri routines
' copy four project settings from the synchro progetti into the local one for the same selected
' projects. Every routine shares the form-level sql string and the cn and cn_Synchro connections.
Imports ADODB
Imports System.Data.SqlClient
Partial Friend Class ImportaParziale
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Replaces both fixed and euro rates for the projects selected in TempNomiBudget, then resizes
    ''' the form without running any check procedure.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click

        ' If either check fails, the click ends before the prompt and nothing is changed.
        If IsNt(Id_sede) Then Exit Sub
        If IsNt(NomeDbSynchro) Then Exit Sub
        If MsgBox("Load Exchange Rates ? ", vbYesNo + vbDefaultButton1) = vbNo Then Exit Sub


        ' From here on, errHandler shows the message, closes the connection, resets the cursor and
        ' ends the load, so a synchro connection that does not open stops it before the deletes and
        ' no "Done" is shown.
        On Error GoTo errHandler

        Me.Cursor = Cursors.AppStarting


        ProgressBar1.Visible = True
        ' cn_Synchro is opened with ConnServer and stays open across both import calls; it is
        ' closed only after them or by errHandler.
        cn_Synchro.Open(ConnServer)
        ProgressBar1.Visible = True

        Comunica.Visible = True
        Me.Refresh()

        ' The deletes run on cn, the local connection, against the temp table suffixed with
        ' NomePc, so each machine reads its own selection; projects whose Sel is not 1 keep their
        ' rows.
        sql = "DELETE FROM CambiFissi "
        sql = sql & vbCrLf & " WHERE EXISTS (SELECT Id  from TempNomiBudget" & NomePc & " where  id = CambiFissi.IDProgetto and Sel = 1)"
        cn.Execute(sql)

        ' Cambi is cleared by the same selection before any import starts, so an import that then
        ' fails leaves the selected projects with neither kind of rate.
        sql = "DELETE FROM Cambi "
        sql = sql & vbCrLf & " WHERE EXISTS (SELECT Id  from TempNomiBudget" & NomePc & " where  id = Cambi.IDProgetto and Sel = 1)"
        cn.Execute(sql)

        Comunica.Text = "Cambi Fissi"

        ' Fixed rates are imported before euro rates; both calls receive the local and synchro
        ' database names rather than a connection.
        ImportaInHq1.Import_CambiFissi(Nome_Db, NomeDbSynchro)


        Comunica.Text = "Cambi Fissi a  Euro"
        ImportaInHq1.Import_cambi(Nome_Db, NomeDbSynchro)


        cn_Synchro.Close()
        MsgBox("Done!!!!!")

        Ridimensiona()

        Me.Cursor = Cursors.Default



        Exit Sub
' Reached from any failing step after On Error GoTo; cn_Synchro is closed only when not already
' closed, because closing a closed ADO connection raises its own error.
errHandler:
        MsgBox(Err.Description)
        If cn_Synchro.State <> ADODB.ObjectStateEnum.adStateClosed Then cn_Synchro.Close()
        ProgressBar1.Visible = False
        Me.Cursor = Cursors.Default
    End Sub
    ''' <summary>
    ''' Copies IdWhat, UseDReport, UseDDoc and FieldPrev from the synchro progetti into the local
    ''' progetti for projects selected in TempNomiBudget; both databases are named with three-part
    ''' names through cn, so one connection must reach both.
    ''' </summary>
    Private Sub ImportaParametriCambi()

        ' Under Resume Next a failing UPDATE is skipped, the remaining ones still run and Done is
        ' shown regardless.
        On Error Resume Next

        If IsNt(NomeDbSynchro) Then Exit Sub

        sql = "UPDATE " & Nome_Db & ".dbo.progetti SET IdWhat ="
        sql = sql & vbCrLf & " (SELECT IdWhat FROM " & NomeDbSynchro & ".dbo.progetti WHERE id = " & Nome_Db & ".dbo.progetti.ID)"
        ' The WHERE repeats the subquery so a NULL or absent synchro value leaves the local column
        ' alone: for selected project 12, synchro IdWhat 5 sets local IdWhat to 5, while NULL or
        ' no synchro row 12 keeps the old value. Id must be unique in the synchro progetti, since
        ' SQL Server rejects a scalar subquery returning several rows and the statement would then
        ' be skipped.
        sql = sql & vbCrLf & " WHERE NOT  (SELECT IdWhat FROM " & NomeDbSynchro & ".dbo.progetti WHERE id = " & Nome_Db & ".dbo.progetti.ID) IS NULL"
        sql = sql & vbCrLf & " AND EXISTS (SELECT Id  from " & Nome_Db & ".dbo.TempNomiBudget" & NomePc & " where  id = " & Nome_Db & ".dbo.progetti.ID and Sel = 1)"
        cn.Execute(sql)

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

        MsgBox("Done !!!!")

    End Sub
    ''' <summary>
    ''' Same four-column copy as ImportaParametriCambi, but selection comes from TempCambiFissi
    ''' matched on IdProgetto; afterwards the fixed-rate check runs and the second tab is resized.
    ''' </summary>
    Private Sub ImportaParametriCambiFissi()
        On Error Resume Next

        If IsNt(NomeDbSynchro) Then Exit Sub

        sql = "UPDATE " & Nome_Db & ".dbo.progetti SET IdWhat ="
        sql = sql & vbCrLf & " (SELECT IdWhat FROM " & NomeDbSynchro & ".dbo.progetti WHERE Id = " & Nome_Db & ".dbo.progetti.ID)"
        sql = sql & vbCrLf & " WHERE NOT  (SELECT IdWhat FROM " & NomeDbSynchro & ".dbo.progetti WHERE Id = " & Nome_Db & ".dbo.progetti.ID) IS NULL"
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

        On Error Resume Next
        ' Closing first lets Open succeed if cn_Synchro was left open; when it was already closed
        ' the Close error is ignored. The check runs on a connection opened with StringaSynchro,
        ' not ConnServer.
        cn_Synchro.Close()
        cn_Synchro.Open(StringaSynchro)

        ProcControllaCambiFissiLoco()

        cn_Synchro.Close()
        RidimensionaTab2()
    End Sub
    ''' <summary>
    ''' Replaces only euro rates (Cambi) for projects selected in TempCambi by IdProgetto, then runs
    ''' the euro check and resizes the third tab.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click

        If IsNt(Id_sede) Then Exit Sub
        If IsNt(NomeDbSynchro) Then Exit Sub
        If MsgBox("Load Exchange Rates ? ", vbYesNo + vbDefaultButton1) = vbNo Then Exit Sub

        ' A failing step shows its message and ends the load, so a synchro connection that does
        ' not open stops it before the delete and no "Done" is shown.
        On Error GoTo errHandler

        ProgressBar1.Visible = True

        Me.Cursor = Cursors.AppStarting

        cn_Synchro.Open(ConnServer)

        ProgressBar1.Visible = True

        Comunica.Visible = True
        Me.Refresh()

        sql = "DELETE FROM Cambi "
        sql = sql & vbCrLf & " WHERE EXISTS (SELECT Id  from TempCambi" & NomePc & " where  IdProgetto = Cambi.IDProgetto and Sel = 1)"
        cn.Execute(sql)

        Comunica.Text = "Cambi Fissi in Euro"

        ImportaInHq1.Import_cambi(Nome_Db, NomeDbSynchro)


        ' The import connection is swapped for one on StringaSynchro before the check; these steps
        ' are still under errHandler, so a failure here skips Done.
        cn_Synchro.Close()

        cn_Synchro.Open(StringaSynchro)

        ProcControllaCambiEuroLoco()

        cn_Synchro.Close()

        RidimensionaTab3()


        Me.Cursor = Cursors.Default
        MsgBox("Done !!!! ")

        Exit Sub
errHandler:
        MsgBox(Err.Description)
        If cn_Synchro.State <> ADODB.ObjectStateEnum.adStateClosed Then cn_Synchro.Close()
        ProgressBar1.Visible = False
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Euro-rate counterpart of ImportaParametriCambiFissi, filtering on TempCambi, then running
    ''' the euro check and resizing the third tab; unlike the other two copies it shows no Done
    ''' message.
    ''' </summary>
    Private Sub ImportaParametriCambiEuro()


        On Error Resume Next

        If IsNt(NomeDbSynchro) Then Exit Sub

        sql = "UPDATE " & Nome_Db & ".dbo.progetti SET IdWhat ="
        sql = sql & vbCrLf & " (SELECT IdWhat FROM " & NomeDbSynchro & ".dbo.progetti WHERE Id = " & Nome_Db & ".dbo.progetti.ID)"
        sql = sql & vbCrLf & " WHERE NOT  (SELECT IdWhat FROM " & NomeDbSynchro & ".dbo.progetti WHERE Id = " & Nome_Db & ".dbo.progetti.ID) IS NULL"
        sql = sql & vbCrLf & " AND EXISTS (SELECT IdProgetto  from " & Nome_Db & ".dbo.TempCambi" & NomePc & " where  IdProgetto = " & Nome_Db & ".dbo.progetti.ID and Sel = 1)"
        cn.Execute(sql)

        ' Only the first UPDATE's text reaches SalvaInTxtComando, and because it follows Execute
        ' under Resume Next it is called even when that statement failed.
        SalvaInTxtComando(sql)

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


        ' The Close-then-Open pair works whether or not cn_Synchro was open, as an error from
        ' closing a closed connection is skipped here.
        cn_Synchro.Close()

        cn_Synchro.Open(StringaSynchro)

        ProcControllaCambiEuroLoco()

        cn_Synchro.Close()

        RidimensionaTab3()

    End Sub
    ''' <summary>
    ''' Runs the euro parameter copy directly, without the Id_sede check or a confirmation prompt.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click

        ImportaParametriCambiEuro()

    End Sub

    ''' <summary>
    ''' Replaces only fixed rates for projects selected in TempCambiFissi, then runs the fixed-rate
    ''' check and resizes the second tab.
    ''' </summary>
    Private Sub ButtonRates_Click(sender As Object, e As EventArgs) Handles ButtonRates.Click

        If IsNt(Id_sede) Then Exit Sub
        If IsNt(NomeDbSynchro) Then Exit Sub

        If MsgBox("Load Exchange Rates ? ", vbYesNo + vbDefaultButton1) = vbNo Then Exit Sub

        ' A failing step shows its message and ends the load, so a synchro connection that does
        ' not open stops it before the delete and no "Done" is shown.
        On Error GoTo errHandler

        ProgressBar1.Visible = True

        Me.Cursor = Cursors.AppStarting

        cn_Synchro.Open(ConnServer)

        ProgressBar1.Visible = True

        Comunica.Visible = True
        Me.Refresh()

        sql = "DELETE FROM CambiFissi "
        ' Rows are selected by Sel in TempCambiFissi, which starts as the office's FieldPrev.
        sql = sql & vbCrLf & " WHERE EXISTS (SELECT IdProgetto  from TempCambiFissi" & NomePc & " where  IdProgetto = CambiFissi.IDProgetto and Sel = 1)"
        cn.Execute(sql)
        Comunica.Text = "Cambi Fissi"

        ImportaInHq1.Import_CambiFissi(Nome_Db, NomeDbSynchro)


        ' From here errors no longer reach errHandler: a failing reopen, check or resize is
        ' skipped and Done is still shown, whereas Button6 keeps the same steps under errHandler.
        On Error Resume Next
        cn_Synchro.Close()
        cn_Synchro.Open(StringaSynchro)

        ProcControllaCambiFissiLoco()

        cn_Synchro.Close()
        RidimensionaTab2()

        Me.Cursor = Cursors.Default
        MsgBox("Done !!!! ")

        Exit Sub
errHandler:
        MsgBox(Err.Description)
        If cn_Synchro.State <> ADODB.ObjectStateEnum.adStateClosed Then cn_Synchro.Close()
        ProgressBar1.Visible = False
        Me.Cursor = Cursors.Default
    End Sub
End Class
