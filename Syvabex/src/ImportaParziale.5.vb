' Runs a partial accounting import between the local database on cn and a per-PC synchronisation
' database. When the form is shown, it rebuilds a per-PC table that holds, for each idSede on both
' sides, the latest transaction number and date, and it loads the CheckBox1 preference from
' ProgettiPrevalenza. Button2 imports partitadoppia, Button1 applies debtor/creditor grouping, and
' clicking CheckBox1 writes the preference back. All handlers share the module-level sql string
' and recordsets, and the Shown handler and both buttons open and close cn_Synchro around their
' own work.
Partial Friend Class ImportaParziale
    Inherits System.Windows.Forms.Form

    Private Sub ImportaParziale_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Errors are ignored until the handler is switched below, so dropping the table fails
        ' silently when it does not exist yet.
        On Error Resume Next

        Call TraduciForm()

        ' The same name is used as a three-part database name in the 'Source' insert below, so
        ' that database must be reachable through cn.
        NomeDbSynchro = "CogeDatiSynchro" & NomePc


        sql = "drop table [TempDatePD" & NomePc & "]"
        cn.Execute(sql)

        ' The identity id numbers the rows, and Source marks which side each row came from.
        sql = "CREATE TABLE [TempDatePD" & NomePc & "] ("
        sql = sql & vbCrLf & "  [id] int Not NULL identity(1,1)"
        sql = sql & vbCrLf & " , [Source] Nvarchar(10)  NULL "
        sql = sql & vbCrLf & " , [idSede] int  NULL "
        sql = sql & vbCrLf & " , [NumeroTransazione] int  NULL "
        sql = sql & vbCrLf & " , [Data] DateTime Null "
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)


        ' Closing first lets the open succeed when the connection is already open. Closing a
        ' closed ADO connection raises an error, which Resume Next swallows.
        cn_Synchro.Close()
        cn_Synchro.Open(StringaSynchro)

        'apro il db di synchro
        On Error Resume Next

        sql = "Select * from sede"
        ' Only the first sede row's idSede is kept. With no rows, F_sede keeps its previous value.
        rrcd2.Open(sql, cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rrcd2.EOF Then
            F_sede = rrcd2.Fields("idSede").Value
        End If
        rrcd2.Close()


        Call CaricaBudgetSynchro()

        'quindi riapro entro
        CheckBox1.CheckState = System.Windows.Forms.CheckState.Unchecked
        ' The box starts unchecked and ends checked if PrevaleLoco is true either on the synchro
        ' side or locally. The second read can only check the box, never clear it.
        With rrcd1
            sql = "Select * from ProgettiPrevalenza where idsede=" & IdSource
            .Open(sql, cn_Synchro, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If .Fields("PrevaleLoco").Value = True Then CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked
            End If
            .Close()
        End With

        ' From here a failure shows its message and execution resumes at the next statement, so
        ' later SQL steps still run.
        On Error GoTo Vbe6Handler
        With rrcd1
            sql = "Select * from ProgettiPrevalenza where idsede=" & IdSource
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then
                If .Fields("PrevaleLoco").Value = True Then CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked
            End If
            .Close()
        End With

        ' Adds one 'Source' row per idSede from the synchro copy of partitadoppia. The two MAX
        ' values are taken independently, so the date need not belong to the highest-numbered
        ' transaction.
        sql = "INSERT INTO [TempDatePD" & NomePc & "] ("
        sql = sql & vbCrLf & "  Source "
        sql = sql & vbCrLf & " , idSede  "
        sql = sql & vbCrLf & " , NumeroTransazione  "
        sql = sql & vbCrLf & " , Data "
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " Select"
        sql = sql & vbCrLf & " 'Source' as Source "
        sql = sql & vbCrLf & " , idSede  "
        sql = sql & vbCrLf & " , MAX(NumeroTransazione)  "
        sql = sql & vbCrLf & " , MAX(DataTransazione) as data "
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " [CogeDatiSynchro" & NomePc & "].[dbo].[partitadoppia]"
        sql = sql & vbCrLf & " GROUP BY"
        sql = sql & vbCrLf & " idSede  "
        cn.Execute(sql)

        ' Adds the same per-idSede maxima from the local partitadoppia, tagged 'Output'.
        sql = "INSERT INTO [TempDatePD" & NomePc & "] ("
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

        ' Keeps local rows only for sedi that also exist on the synchro side. Example: Source has
        ' idSede 3 and 5, and Output has 3, 5 and 7, so the Output row for 7 is deleted.
        sql = "DELETE FROM TempDatePD" & NomePc
        sql = sql & vbCrLf & " WHERE Source = 'Output'"
        sql = sql & vbCrLf & " AND NOT Exists (Select IdSede From TempDatePD" & NomePc & " T"
        sql = sql & vbCrLf & " WHERE Source = 'Source'"
        sql = sql & vbCrLf & " AND IdSede = TempDatePD" & NomePc & ".idsede)"

        cn.Execute(sql)

        ' Cleanup failures are ignored.
        On Error Resume Next
        cn_Synchro.Close()
        cn_temp.Close()

        Call Close_rrcd()

        Call Ridimensiona()
        Call RidimensionaDT()

        Cursor = System.Windows.Forms.Cursors.Default

        ' Stops a successful run from falling into the handler.
        Exit Sub


Vbe6Handler:
        MsgBox(Err.Description)
        ' Resume Next continues after the failing statement instead of aborting the sub.
        Resume Next
    End Sub

    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click

        ' The import proceeds only when IsNt is False for both Id_sede and NomeDbSynchro and the
        ' user confirms.
        If IsNt(Id_sede) = True Then Exit Sub

        If IsNt(NomeDbSynchro) = True Then Exit Sub
        If MsgBox("Importo la contabilità? ", MsgBoxStyle.YesNo) = vbNo Then Exit Sub


        ' The flag is reset on every click. Replacing is offered only for sede 1 or when
        ' F_Coordinamento is true for the global sede.
        Sostituisci = False
        If Id_SedeGlobale = 1 Or F_Coordinamento(Id_SedeGlobale) Then
            If MsgBox("Vuoi sostituire le registrazioni già importate e non definitive?", MsgBoxStyle.YesNo) = vbYes Then Sostituisci = True

        End If

        Call CaricaValoriControlli.CmdPlay_Click(Me)

        On Error GoTo Vbe6Handler

        Comunica.Visible = True
        Comunica.Text = ""

        ' This click opens cn_Synchro with ConnServer, unlike the Shown handler, which uses
        ' StringaSynchro.
        cn_Synchro.Open(ConnServer)
        Comunica.Text = "Partitadoppia"
        Call Import_partitadoppia(Nome_Db, NomeDbSynchro)
        cn_Synchro.Close()

        ' Because of Resume Next, this runs even if the import raised an error.
        Call AggornaDataSynchro()

        Me.Cursor = System.Windows.Forms.Cursors.Default

        Comunica.Text = "Done!!!"
        ProgressBar1.Visible = False
        Call CaricaValoriControlli.CmdStop_Click(Me)
        Exit Sub

Vbe6Handler:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Click fires on user action, so the state set programmatically in Shown is not written back.
    ''' The code inserts a ProgettiPrevalenza row for IdSource if none exists, otherwise it updates
    ''' the existing one.
    ''' </summary>
    Private Sub CheckBox1_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CheckBox1.Click
        On Error Resume Next
        With rrcd1
            sql = "select * from ProgettiPrevalenza where idsede=" & IdSource
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF = True Then
                .AddNew()
                .Fields("idSede").Value = IdSource
            End If
            ' Writing 0 first means an unchecked box stores 0 for both new and existing rows.
            .Fields("PrevaleLoco").Value = 0
            If CheckBox1.Checked = True Then .Fields("PrevaleLoco").Value = 1

            .Update()
            .Close()
        End With

    End Sub

    Private Sub Button1_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim raggruppa As Boolean

        If IsNt(Id_sede) = True Then Exit Sub

        If IsNt(NomeDbSynchro) = True Then Exit Sub
        If MsgBox("Applico il raggruppamento di Debitori/creditori? ", MsgBoxStyle.YesNo) = vbNo Then Exit Sub


        Call CaricaValoriControlli.CmdPlay_Click(Me)

        On Error GoTo Vbe6Handler

        Comunica.Visible = True
        Comunica.Text = "Raggruppamento di Debitori/creditori"

        cn_Synchro.Open(ConnServer)
        Me.Cursor = Cursors.AppStarting

        Call Import_ContattiRaggruppa(Nome_Db, NomeDbSynchro)
        raggruppa = False

        ' Finds grouping rows whose new contact is missing locally while the contact to be removed
        ' is still used in PartitaDoppia.
        sql = "SELECT IdNuovo, IdCancella from Contattiraggruppa"
        sql = sql & vbCrLf & " Where Not Exists (Select IdContatto from Contatti where IdContatto = Contattiraggruppa.IdNuovo)"
        sql = sql & vbCrLf & " AND  Exists (Select IdContatto from PartitaDoppia where IdContatto = Contattiraggruppa.IdCancella)"
        With rrcd1
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF = False Then
                raggruppa = True
            End If
            .Close()
        End With

        ' Applies the same test keyed on badges instead of contact ids.
        sql = "SELECT BadgeNuovo, BadgeCancella from ContattiraggruppaBadge"
        sql = sql & vbCrLf & " Where Not Exists (Select Badge from Contatti where Badge = ContattiraggruppaBadge.BadgeNuovo)"
        sql = sql & vbCrLf & " AND  Exists (Select Badge from PartitaDoppia where Badge = ContattiraggruppaBadge.BadgeCancella)"
        With rrcd1
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .EOF = False Then
                raggruppa = True
            End If
            .Close()
        End With

        ' Contacts are imported only if either test found a row.
        If raggruppa = True Then
            Comunica.Text = "IMPORT NOW Badges"
            Me.Refresh()
            Call Import_contatti(Nome_Db, NomeDbSynchro)
        End If

        Call PuliziaContatti()

        cn_Synchro.Close()

        ' Removes grouping rows whose target contact is still missing after the import and
        ' PuliziaContatti.
        sql = "Delete from ContattiRaggruppa"
        sql = sql & vbCrLf & " Where Not Exists (Select IdContatto from Contatti where IdContatto = Contattiraggruppa.IdNuovo)"
        cn.Execute(sql)

        sql = "Delete from ContattiRaggruppaBadge"
        sql = sql & vbCrLf & " Where Not Exists (Select Badge from Contatti where Badge = ContattiraggruppaBadge.BadgeNuovo)"
        cn.Execute(sql)

        Comunica.Text = ""
        Cursor = System.Windows.Forms.Cursors.Default
        Exit Sub

Vbe6Handler:
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Class
