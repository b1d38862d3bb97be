' Restores a site database backup into a sync database named per computer on the SQL Server,
' checks it, and then hands over to the partial import. When the form is shown, it asks for a
' backup file and verifies it through the temporary tools connection. It then reads the highest
' backup set position and the logical data and log names, drops any existing sync database and
' restores the file under the name built from NomePc. The import button reopens that database,
' checks that its site may be imported by the local site, ensures a ProgettiPrevalenza row for the
' source site and opens ImportaParziale. The shared connections cn_Synchro and cn_temp and the
' shared recordsets rrcd0 and rrcd1 are each opened and closed within a single step.
Option Strict Off
Option Explicit On
Imports ADODB
Imports System.Data.sqlClient
Imports VB = Microsoft.VisualBasic
Imports System.IO



Friend Class Avvio_importa

    ''' <summary>
    ''' Copy of the chosen path moved onto drive C: a UNC path loses its server name and any other
    ''' drive letter becomes C. Only Verify_Backup receives it.
    ''' </summary>
    Dim NomeFileBak As String
    ''' <summary>
    ''' Path exactly as picked in the dialog. The RESTORE statement uses this one, with single
    ''' quotes doubled for the SQL literal.
    ''' </summary>
    Dim NomeFile As String
    ''' <summary>
    ''' Server-level connection string with no database in it. The Shown handler uses it for the
    ''' connection test and for the drop and restore.
    ''' </summary>
    Dim sConnect As String

    ''' <summary>
    ''' Discards the restored sync database by dropping it by name on the server, then brings back
    ''' Avvio_Synchro.
    ''' </summary>
    Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click


        'apro connessione al db sede

10:
        ' An error in the open or drop shows its message and label 70 closes the form without
        ' retrying.
        On Error Resume Next
        ' Closed first so that Open on the shared connection does not fail because it is already
        ' open. The error raised when it was already closed is ignored.
        cn_Synchro.Close()
20:
        On Error GoTo 60
        cn_Synchro.Open(ConnServer)
        ' NomeDbSynchro must still hold the name used by the restore. The IF EXISTS guard makes
        ' the drop do nothing when no such database exists.
        cn_Synchro.Execute("IF EXISTS (SELECT name FROM master.dbo.sysdatabases WHERE name = N'" & NomeDbSynchro & "') DROP DATABASE [" & NomeDbSynchro & "]")
70:
        On Error Resume Next
        cn_Synchro.Close()
        Avvio_Synchro.Visible = True
        Me.Close()
        Exit Sub
60:
        VB.MsgBox(Err.Description)
        Resume 70
    End Sub
    ''' <summary>
    ''' Runs checks on the restored sync database and starts the partial import only when all of
    ''' them pass. Each failed check closes the connection and the form.
    ''' </summary>
    Private Sub Command9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command9.Click
        Dim adoRS As New ADODB.Recordset
        Dim dataContabilità As Date, dataContabilitàHQ As Date
        On Error Resume Next
        cn_Synchro.Close()


        ' Rebuilds the same name and connection string that the Shown handler restored into,
        ' adding the database to the server-level string.
        NomeDbSynchro = "CogeDatiSynchro" & NomePc
        StringaSynchro = ConnServer & "Database=" & NomeDbSynchro & ";"
        cn_Synchro.Open(StringaSynchro)


        ' Both run with errors ignored, before any check reads the Sede table.
        AggiornaTabelle_Synchro()
        AlterTable4Ets()

60:
        ' From here an error shows its message and resumes at the next statement, so a failed
        ' check query does not end the procedure.
        On Error GoTo 140

        With rrcd1
            rrcd1.Open("select * from sede", cn_Synchro, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            ' Only the first Sede row is read. When the importing site has id 1, the restored
            ' database must carry an idsede greater than 1.
            If Id_SedeGlobale = 1 And Not rrcd1("idsede").Value > 1 Then
                rrcd1.Close()
                cn_Synchro.Close()
                VB.MsgBox("Non è possibile importare da questo DataBase!!!!" & vbCrLf & "Sede origine Errata")
                Me.Close()
                Avvio_Synchro.Visible = True
                Exit Sub
            End If
            If Id_SedeGlobale <> 1 Then
                Dim sql As String
                ' A non-coordination site may import another site's database only if
                ' AreeGeografiche in the main database lists the source as the principal site with
                ' this site as member. For example, source 5 and local 8 need a row with
                ' IdSedePrincipale=5 and IdSede=8.
                If Not Is_Coordinamento And Not rrcd1("idsede").Value = Id_SedeGlobale Then
                    sql = "select * from AreeGeografiche"
                    sql = sql + " where IdSedePrincipale=" & rrcd1("idsede").Value

                    sql = sql + " and   IdSede =" & Id_SedeGlobale
                    adoRS.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If adoRS.EOF Then
                        adoRS.Close()
                        rrcd1.Close()
                        cn_Synchro.Close()
                        VB.MsgBox("Non è possibile importare da questo DataBase!!!!" & vbCrLf & "Sede del DB Errata")
                        Me.Close()
                        Avvio_Synchro.Visible = True
                        Exit Sub
                    End If
                    adoRS.Close()
                End If
                ' A coordination site instead finds its own area through CaricaValore and requires
                ' the source site to be listed in that area.
                If Is_Coordinamento And Not rrcd1("idsede").Value = Id_SedeGlobale Then
                    sql = "select * from AreeGeografiche"
                    sql = sql + " where IdAreaGeo=" & CaricaValore("areeGeograficheSede", "IdAreaGeo", "IdSede", Id_SedeGlobale)

                    sql = sql + " and   IdSede =" & rrcd1("idsede").Value
                    adoRS.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                    If adoRS.EOF Then
                        adoRS.Close()
                        rrcd1.Close()
                        cn_Synchro.Close()
                        VB.MsgBox("Non è possibile importare da questo DataBase!!!!")
                        Me.Close()
                        Avvio_Synchro.Visible = True
                        Exit Sub
                    End If
                    adoRS.Close()
                End If

            End If
            ' Id_sede keeps the source site id for the rest of the import. A database whose idsede
            ' equals the local id skips both area checks.
            Id_sede = rrcd1("idsede").Value
            .Close()
        End With


        On Error Resume Next
        Cursor = System.Windows.Forms.Cursors.WaitCursor


100:     On Error Resume Next
        ' Errors are ignored here, so a failed read leaves the date at its default value. The
        ' import stops when the HQ date is earlier than the site date.
        dataContabilità = LaDataDefSede(Id_SedeGlobale)
        dataContabilitàHQ = LaDataDefSedeHQ(Id_SedeGlobale)
        If dataContabilitàHQ < dataContabilità Then
            VB.MsgBox("An update of data in HQ is Missing!!!!" & vbCrLf & "Data can go lost!!!")
            cn_Synchro.Close()
            Me.Close()
            Exit Sub
        End If

        ' Defaults to the local id, so an empty Sede table is refused by the check below, just
        ' like a database generated by this site.
        IdSource = Id_SedeGlobale
        With rrcd0
            rrcd0.Open("Select * from Sede", cn_Synchro, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not .EOF Then IdSource = .Fields("id_source").Value
            .Close()
        End With
        If IdSource = Id_SedeGlobale Then
            cn_Synchro.Close()
            VB.MsgBox("Non è possibile importare da questo DataBase!!!!" & vbCrLf & "Il Db è stato generato dalla sede che importa")
            Me.Close()
            Avvio_Synchro.Visible = True
            Exit Sub
        End If



        ' With errors ignored, CREATE TABLE on an existing table simply fails and the code goes
        ' on. The same table and row are ensured in the main database first, then in the sync
        ' database.
        On Error Resume Next
        sql = "CREATE TABLE [ProgettiPrevalenza] ("
        sql = sql & vbCrLf & "  [id] int NOT NULL identity(1,1)"
        sql = sql & vbCrLf & " , [idSede] int  NULL "
        sql = sql & vbCrLf & " , [PrevaleLoco] Bit Not NULL DEfault '0' "
        sql = sql & vbCrLf & " )"
        cn.Execute(sql)
        With rrcd1


            sql = "select * from ProgettiPrevalenza where idsede=" & IdSource
            .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' A row for the source site is added with PrevaleLoco 0 only when missing. An existing
            ' row is written back unchanged, keeping its PrevaleLoco.
            If .EOF Then
                .AddNew()

                .Fields("idSede").Value = IdSource
                .Fields("PrevaleLoco").Value = 0
            End If
            .Update()
            .Close()
        End With

        sql = "CREATE TABLE [ProgettiPrevalenza] ("
        sql = sql & vbCrLf & "  [id] int NOT NULL identity(1,1)"
        sql = sql & vbCrLf & " , [idSede] int  NULL "
        sql = sql & vbCrLf & " , [PrevaleLoco] Bit Not NULL DEfault '0' "
        sql = sql & vbCrLf & " )"
        cn_Synchro.Execute(sql)
        With rrcd1
            sql = "select * from ProgettiPrevalenza where idsede=" & IdSource
            .Open(sql, cn_Synchro, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If .EOF Then
                .AddNew()

                .Fields("idSede").Value = IdSource
                .Fields("PrevaleLoco").Value = 0
            End If
            .Update()
            .Close()
        End With

        ' Called while cn_Synchro is still open, before it is closed and ImportaParziale is
        ' loaded.
        F_MemorizzaIndici()
        cn_Synchro.Close()
        TreatForms.LoadForm("ImportaParziale", True)

        Cursor = System.Windows.Forms.Cursors.Default
        Me.Close()
        Exit Sub
140:    VB.MsgBox(Err.Description)
        Resume Next

    End Sub


    ''' <summary>
    ''' Fills the captions and reads the site id and the SQL Server version. VerSql later chooses
    ''' the restore folder in the Shown handler.
    ''' </summary>
    Private Sub Avvio_importa_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Cursor = System.Windows.Forms.Cursors.Default
        Combo3.Text = Nome_Azienda
        TraduciFormAvvio_importa()
        IdSedeGlobal()

        VerSql = F_SqlVersion()
        VerSqlTmp = F_SqlVersionTmp()

        Label1.Text = "SQL Ver.:   " & VerSql

    End Sub



    Private Sub Avvio_importa_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
    End Sub

    ''' <summary>
    ''' Runs the whole restore as soon as the form appears: file choice, backup verification, drop
    ''' of the old sync database and RESTORE.
    ''' </summary>
    Private Sub Avvio_importa_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Shown
10:
        Dim i As Integer

        ' The view is the union of areas joined to their member sites and to their principal
        ' sites. It is created in the main database with errors ignored, so an existing view is
        ' left as it is.
        On Error Resume Next
        'creo la vista relativa a tutti gli stati sede della sede azienda 
        sql = " Create view ElencoStatiSede as ("

        sql = sql & vbCrLf & " SELECT     AreeGeografiche.IdAreaGeo, AreeGeografiche.IdSede, elencosedi.IdStato"
        sql = sql & vbCrLf & " FROM       AreeGeografiche INNER JOIN"
        sql = sql & vbCrLf & "            elencosedi ON AreeGeografiche.IdSede = elencosedi.IdSede"
        sql = sql & vbCrLf & " Union"
        sql = sql & vbCrLf & " SELECT       AreeGeografiche.IdAreaGeo, AreeGeografiche.IdSede, elencosedi.IdStato"
        sql = sql & vbCrLf & " FROM         AreeGeografiche INNER JOIN"
        sql = sql & vbCrLf & "              elencosedi ON AreeGeografiche.IdSedePrincipale = elencosedi.IdSede"
        sql = sql & vbCrLf & " )"

        cn.Execute(sql)

20:
        ' True when a file was chosen, with its path left in NomeFile.
        If LoadBakControl(CommonDialog1, NomeFile) Then
            NomeFileBak = NomeFile

            ' For a path containing \\, everything after the server name is kept under C:\. For
            ' example, \\srv\bak\a.bak has 15 characters and its next backslash at 6, so the last
            ' 9 characters give C:\bak\a.bak.
            i = InStr(1, NomeFileBak, "\\")
            If Not IsNt(i) Then

                i = InStr(3, NomeFileBak, "\")
                i = Len(NomeFileBak) - i
                NomeFileBak = VB.Right(NomeFileBak, i)
                NomeFileBak = "C:\" & NomeFileBak
            End If

            ' The drive letter is then replaced with C. For example, D:\bak\a.bak has 12
            ' characters, keeps its last 11 and becomes C:\bak\a.bak.
            i = InStr(1, NomeFileBak, ":\")
            If Not IsNt(i) Then
                i = Len(NomeFileBak) - 1
                NomeFileBak = VB.Right(NomeFileBak, i)
                NomeFileBak = "C" & NomeFileBak
            End If

        Else
            ' Answering No goes on with whatever NomeFile holds.
            If VB.MsgBox("Se decidi di uscire dal programma di installazione i dati non" & vbCrLf & "sono presenti nel DB. Sei sicuro di voler uscire ?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Me.Close()
                Avvio_Synchro.Visible = True
                Exit Sub
            End If
        End If


        Me.Refresh()

        sConnect = ConnServer

120:
        On Error GoTo 190
        ' Opened and closed only to test the server connection; a failure goes to label 190.
        cn_Synchro.Open(sConnect)
130:    cn_Synchro.Close()


        CmdPlay_Click(Me)

        sConnect = ConnServer

        Me.Refresh()

        'Apro il database tools in sql per fare il backup

        NomeDbSynchro = "CogeDatiSynchro" & NomePc


        ' Verify_Backup and the lookups of the logical file names work through cn_temp, which is
        ' closed on each exit path below and before the restore.
        Call Apri_SCTemp()

        Verify_Backup(NomeDbSynchro, NomeFileBak)

        If Errore Then
            cn_temp.Close()  'chiudo database tools
            VB.MsgBox("Backup Error")

            ' Errore is shared state, so it is reset before leaving; otherwise the next attempt
            ' would still see this failure.
            Errore = False
            Exit Sub
        End If

        'ora synchro e' di nuovo chiuso
        If IsNt(F_OrigineMdf()) Then
            cn_temp.Close()
            VB.MsgBox("Errore nel Backup")
            Exit Sub
        End If
        If IsNt(F_OrigineLdf()) Then
            cn_temp.Close()
            CmdStop_Click(Me)
            VB.MsgBox("Errore nel Backup")
            Exit Sub
        End If

        With rrcd1
            ' The highest Position is the last backup set in the file and becomes FILE = in the
            ' RESTORE. With no rows, i stays 0.
            .Open("select * from HeaderListOnly order by position desc", cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            i = 0
            If Not .EOF Then
                i = .Fields("Position").Value
            End If
            .Close()
        End With

        If IsNt(i) Then
            cn_temp.Close()
            VB.MsgBox("Errore nel Backup")
            Exit Sub
        End If


        cn_temp.Close()

        sConnect = ConnServer
140:
        On Error GoTo 190
        ' The existing sync database is dropped before restoring under the same name.
        cn_Synchro.Open(sConnect)
150:    cn_Synchro.Execute("IF EXISTS (SELECT name FROM master.dbo.sysdatabases WHERE name = N'" & NomeDbSynchro & "') DROP DATABASE [" & NomeDbSynchro & "]")

        Dim pathBck As String
        On Error Resume Next
        ' Default restore folder, switched to a per-version folder when VerSql matches a year or
        ' its numeric counterpart. It is used only when F_IndirizzoMdf gives no path.
        pathBck = "C:\Coge\Sedi\"
        If VerSql = "2016" Or VerSql = "130" Then pathBck = "C:\Coge\Sedi2016\"
        If VerSql = "2019" Or VerSql = "150" Then pathBck = "C:\Coge\Sedi2019\"
        If VerSql = "2022" Or VerSql = "160" Then pathBck = "C:\Coge\Sedi2022\"

        ' The logical data and log names read from the backup are moved to files named after the
        ' sync database, inside the folder F_IndirizzoMdf returns.
        If Not IsNt(F_IndirizzoMdf()) Then
            sql = "RESTORE DATABASE [" & NomeDbSynchro & "]"
            sql = sql & vbCrLf & " From DISK = N'" & Replace(NomeFile, "'", "''") & "' "
            sql = sql & vbCrLf & " WITH  "
            sql = sql & vbCrLf & " FILE = " & i & ",  " & vbCrLf
            sql = sql & vbCrLf & " MOVE N'" & F_OrigineMdf & "' "
            sql = sql & vbCrLf & " TO N'" & F_IndirizzoMdf & NomeDbSynchro & ".mdf'  ," & vbCrLf
            sql = sql & vbCrLf & " MOVE N'" & F_OrigineLdf & "' "
            sql = sql & vbCrLf & " TO N'" & F_IndirizzoMdf & NomeDbSynchro & ".LDF',   "
            sql = sql & vbCrLf & " NOUNLOAD,  STATS = 10"
160:
            On Error GoTo 190
            cn_Synchro.Execute(sql)
        Else

            sql = "RESTORE DATABASE [" & NomeDbSynchro & "]"
            sql = sql & vbCrLf & " From DISK = N'" & Replace(NomeFile, "'", "''") & "' "
            sql = sql & vbCrLf & " WITH  "
            sql = sql & vbCrLf & " FILE = " & i & ",  " & vbCrLf
            sql = sql & vbCrLf & " MOVE N'" & F_OrigineMdf & "' "
            sql = sql & vbCrLf & " TO N'" & pathBck & NomeDbSynchro & ".mdf'  ," & vbCrLf
            sql = sql & vbCrLf & " MOVE N'" & F_OrigineLdf & "' "
            sql = sql & vbCrLf & " TO N'" & pathBck & NomeDbSynchro & ".LDF',   "
            sql = sql & vbCrLf & " NOUNLOAD,  STATS = 10"
            On Error GoTo 190
            cn_Synchro.Execute(sql)

        End If

        cn_Synchro.Close()

        Cursor = System.Windows.Forms.Cursors.Default
        Exit Sub

190:

        VB.MsgBox(Err.Description)
        ' Every error after label 120 shows its message and resumes at label 200, which closes
        ' the sync connection and ends the procedure.
        Resume 200
200:
        On Error Resume Next
        cn_Synchro.Close()
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub


    ''' <summary>
    ''' Sets three captions from Id_LinguaClient with errors ignored. Any code not listed falls back
    ''' to the Italian captions.
    ''' </summary>
    Private Sub TraduciFormAvvio_importa()

        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"
                Command9.Text = "Import"
                Label21.Text = "Utilities Import"
                Label3.Text = "Branch"
            Case "ES"
                Command9.Text = "Importar"
                Label21.Text = "Importación"
                Label3.Text = "Rama"
            Case "PO"
                Command9.Text = "Importar"
                Label21.Text = "Importação"
                Label3.Text = "Filial"
            Case "FR"
                Command9.Text = "Importer"
                Label21.Text = "Importation d'utilitaires"
                Label3.Text = "Branche"
            Case Else
                Command9.Text = "Importazione"
                Label21.Text = "Utilities Importazione"
                Label3.Text = "Sede"

        End Select


    End Sub

End Class
