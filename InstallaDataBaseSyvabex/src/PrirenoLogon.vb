' Installs a company database from a SQL Server backup file chosen by the user. The OK button
' handler checks the form and server settings, then tests whether the target database already
' exists and refuses to replace the central office one. It reads the backup's logical files and
' last backup set and restores them through a temporary stored procedure into a folder picked by
' SQL Server version. It then registers the database in link_programma of cogedatiazienda, records
' the last server used in the temp database, and ends the application. Control flow relies on On
' Error labels: most errors resume at the next statement, while named handlers abort or jump
' ahead, and ChiudiTutte closes the shared connections between steps.
Option Strict Off
Option Explicit On

Imports ADODB
Imports InstallaDataBaseSyvabex.ModuliUniversali


Partial Friend Class NpwLogon
    Inherits System.Windows.Forms.Form


	' Server. Questo parametro indica il server "LOCALE" o "REMOTO".

	Private Sub CmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim Id_sedeglobale As Integer
        Dim Inizio_file As Integer
        Dim lunghezza_Appoggio As Integer

        ' A connection error flagged earlier blocks the whole installation.
        If ErroreConnsessione = True Then
            MsgBox("Errore Connessione al DataBase")
            Exit Sub
        End If
        ' The server, database name and company name must all be filled in; otherwise the click
        ' does nothing.
        If IsNothing.IsNt(TXTServer.Text) = True Or IsNothing.IsNt(newDatabase.Text) = True Or IsNothing.IsNt(Nome.Text) = True Then
            Exit Sub
        End If
        ' MENSAJE only resumes at the next statement, so from here any error not caught by a later
        ' handler is skipped silently.
        On Error GoTo MENSAJE

        VerSql = F_SqlVersion()

        DcServer.Text = Str_server
        Stringa = Leggi_Server()
        Stringa = Leggi_ServerLocal()
        ' ConnClean and ConnCleanRemote both take the network connection string, which later
        ' becomes the target of the drop and restore.
        ConnClean = ConnServer
        ConnCleanRemote = ConnServer
        If IsNothing.IsNt(ConnServer) = True Then
            MsgBox("Indirizzo Server in rete  non impostato")
            Exit Sub
        End If

        If IsNothing.IsNt(ConnServerLocale) = True Then
            MsgBox("Indirizzo Server Locale non impostato")
            Exit Sub
        End If

        ' Like with no wildcard is an exact match, case-sensitive under the default binary
        ' comparison, so only "CogeDati" itself is refused, while any name containing "archivio"
        ' is refused.
        If newDatabase.Text Like "CogeDati" Or newDatabase.Text Like "*archivio*" Then
            MsgBox("Wrong database name !!!!!")
            newDatabase.Text = ""
            newDatabase.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(TXTServer.Text) = True Then
            TXTServer.Focus()
            Exit Sub
        End If

        Dim Risposta As Boolean

        Dim IndirizzoBackup As String = ""

        CreaDBAziendaTemp()
        CreaDBTempServer()
        ' A second round of temp-database creation runs only when the local and network connection
        ' strings differ.
        If ConnServerLocale <> ConnServer Then
            CreaDBAziendaTemp()
            CreaDBTemp()
        End If

        If IsNothing.IsNt(newDatabase.Text) = True Then
            newDatabase.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(Nome.Text) = True Then
            Nome.Focus()
            Exit Sub
        End If
        If MsgBox("Installo i dati ?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            Exit Sub
        End If


        cursor = Cursors.AppStarting
        DcServer.Text = Str_server
        DcServer.Refresh()

        DcServer.Text = Str_server
        DcServer.Refresh()

        Risposta = False
        ' LoadBakControl fills IndirizzoBackup, which the RESTORE statement uses as is;
        ' NomeFileBak, rewritten below, is only shown and passed to Verify_Backup.
        If LoadBakControl(CommonDialog1, IndirizzoBackup) Then
            NomeFileBak = IndirizzoBackup
            Inizio_file = InStr(1, NomeFileBak, "\\")
            If Not IsNothing.IsNt(Inizio_file) Then

                ' For a UNC path the server part is dropped and the rest is put under C:, e.g.
                ' \\srv\share\x.bak: the next backslash is at 6, 17 - 6 = 11 characters remain,
                ' giving C:\share\x.bak.
                Inizio_file = InStr(3, NomeFileBak, "\")
                lunghezza_Appoggio = Len(NomeFileBak) - Inizio_file
                NomeFileBak = Strings.Right(NomeFileBak, lunghezza_Appoggio)
                NomeFileBak = "C:\" & NomeFileBak

            End If

            ' Any drive letter is swapped for C by keeping all but the first character, e.g.
            ' D:\b\x.bak becomes C:\b\x.bak.
            Inizio_file = InStr(1, NomeFileBak, ":\")
            If Not IsNothing.IsNt(Inizio_file) Then
                lunghezza_Appoggio = Len(NomeFileBak) - 1
                NomeFileBak = Strings.Right(NomeFileBak, lunghezza_Appoggio)
                NomeFileBak = "C" & NomeFileBak
            End If

        Else
            ' If the user chooses not to quit, the code goes on with the current NomeFileBak.
            If MsgBox("Se decidi di uscire dal programma di installazione i dati non" & vbCrLf & "sono presenti nel DB. Sei sicuro di voler uscire ?", vbYesNo) = vbYes Then
                Me.Close()
                Exit Sub
            End If


        End If

        NomeFileBak = Replace(NomeFileBak, "Z:\", "C:\")

        Label3.Text = NomeFileBak
        Label3.Refresh()
        Refresh()


        Apri_DbTempRemoto()


        Sconnect = ConnTempServerRemoto
        ' ApriDbSede gets the server name and empty credentials, so it works only through the
        ' connection string in Sconnect.
        ApriDbSede.Nome_Server = TXTServer.Text
        ApriDbSede.Nome_UID = ""
        ApriDbSede.Nome_PWD = ""
        ApriDbSede.S_C_sql = Sconnect

        ' Opening the server without a database tests connectivity; a failure reopens the server
        ' box for editing and ends the click.
        On Error GoTo connessione_fallita

        cn.Open(Sconnect)
        cn.Close()

        ' Opening the named database is the existence test: if it fails, the handler resumes at Ricrea,
        ' skipping the central-office check and the replace prompt and going straight to restoring.
        On Error GoTo DbNonTrovato

        Sconnect = Sconnect & "database=" & newDatabase.Text

        cn.Open(Sconnect)

        On Error GoTo MENSAJE

        Id_sedeglobale = variabili.Id_sedeglobale

        ' The first row of sede tells which office the existing database belongs to, replacing the
        ' global default id.
        rrcd1.Open("select * from sede", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF = False Then

            Id_sedeglobale = rrcd1.Fields("idsede").Value

        End If
        rrcd1.Close()
        cn.Close()

        Sconnect = ConnClean
        ConnCleanRemote = ConnServer

        ' Id 1 marks the central office database, which this form never replaces; errors while
        ' closing are ignored.
        If Id_sedeglobale = 1 Then
            On Error Resume Next
            MsgBox("Non puoi sostituire il db della sede centrale!!!!!", vbCritical)
            MsgBox("Aborted!!!")
            cn_temp.Close()
            cn.Close()
            Exit Sub

        End If

        If MsgBox("Il Db Esiste già, vuoi sostituirlo?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            MsgBox("Aborted!!!")
            cn_temp.Close()
            cn.Close()
            Exit Sub
        End If

        cn_temp.Close()

Ricrea:
        On Error GoTo MENSAJE

        Sconnect = ConnTempServerRemoto

        Refresh()

        Apri_DbTempRemoto()


        NomeDataBase = newDatabase.Text
        ' After Verify_Backup, its Errore flag and the two logical file names it exposes decide
        ' whether the restore can go on; the flag is reset so a later run starts clear.
        ApriDbSede.Verify_Backup(NomeDataBase, NomeFileBak)


        On Error Resume Next

        If ApriDbSede.Errore = True Then
            ApriDbSede.Errore = False
            cn_temp.Close()
            Exit Sub

        End If

        If IsNothing.IsNt(ApriDbSede.F_OrigineServerMdf()) = True Then
            MsgBox("Errore nel Backup")
            cn_temp.Close()
            cn.Close()
            Exit Sub

        End If
        If IsNothing.IsNt(ApriDbSede.F_OrigineServerLdf()) = True Then
            MsgBox("Errore nel Backup")
            cn_temp.Close()
            cn.Close()
            Exit Sub

        End If
        cn_temp.Close()


        Apri_DbTempRemoto()


        On Error GoTo MENSAJE

        Dim RC0 As ADODB.Recordset
        RC0 = rrcd0

        ' Rows are read by descending position, so the first gives the highest backup set number,
        ' used as FILE in the restore; with no rows ditesta stays 0 and the installation stops.
        RC0.Open("select * from HeaderListOnly order by position desc", cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


        Dim ditesta As Integer

        ditesta = 0

        If RC0.EOF = False Then
            ditesta = RC0.Fields("Position").Value
        End If
        RC0.Close()

        RC0 = Nothing

        If IsNothing.IsNt(ditesta) = True Then
            MsgBox("Errore nel Backup")
            cn_temp.Close()

            Exit Sub

        End If

        cn_temp.Close()
        Sconnect = ConnTempServerRemoto
        ' The connection opened next on the temp server is closed again by the second ChiudiTutte
        ' before cn is reopened on the network server.
        ChiudiTutte()

        On Error GoTo MENSAJE
        cn.Open(Sconnect)

        ChiudiTutte()
        NomeDataBase = newDatabase.Text
        ' ConnCleanRemote holds ConnServer, so the drop and restore run on the network server.
        Sconnect = ConnCleanRemote
        On Error GoTo MENSAJE
        cn.Open(Sconnect)
        NomeDataBase = newDatabase.Text
        On Error Resume Next
        ' An error in the drop below is reported and stops the installation.
        On Error GoTo SndCreation

        Dim DirOrigine As String
        DirOrigine = "C:\Coge\Sedi\"

        ' Data and log files go to a folder per SQL Server version, e.g. VerSql 2019 gives
        ' C:\Coge\Sedi2019\; any other value keeps C:\Coge\Sedi\.
        If VerSql = "2016" Then DirOrigine = "C:\Coge\Sedi2016\"
        If VerSql = "2019" Then DirOrigine = "C:\Coge\Sedi2019\"
        If VerSql = "2022" Then DirOrigine = "C:\Coge\Sedi2022\"

FirstCreation:

        ' The name is escaped both for the quoted string and the bracketed identifier, so names
        ' such as a'b or a]b still target the right database.
        cn.Execute("IF EXISTS (SELECT name FROM master.dbo.sysdatabases WHERE name = N'" & Replace(NomeDataBase, "'", "''") & "') DROP DATABASE [" & Replace(NomeDataBase, "]", "]]") & "]")

        On Error Resume Next
        Sql = "CREATE PROCEDURE LoadDbBackupAsDatabase"
        Sql = Sql & vbCrLf & "AS"
        Sql = Sql & vbCrLf & "BEGIN"
        Sql = Sql & vbCrLf & " RESTORE DATABASE [" & Replace(NomeDataBase, "]", "]]") & "]"
        Sql = Sql & vbCrLf & " From DISK = N'" & Replace(IndirizzoBackup, "'", "''") & "' "
        Sql = Sql & vbCrLf & " WITH  "
        Sql = Sql & " FILE = " & ditesta & ",  " & vbCrLf
        Sql = Sql & " MOVE N'" & Replace(F_OrigineServerMdf(), "'", "''") & "' "
        Sql = Sql & " TO N'" & DirOrigine & Replace(NomeDataBase, "'", "''") & ".mdf'  ," & vbCrLf
        Sql = Sql & " MOVE N'" & Replace(F_OrigineServerLdf(), "'", "''") & "' "
        Sql = Sql & " TO N'" & DirOrigine & Replace(NomeDataBase, "'", "''") & ".LDF',   "
        Sql = Sql & " NOUNLOAD,  STATS = 10"
        Sql = Sql & vbCrLf & "END"


        ' Sql is rebuilt from scratch, so only this text runs: FILE picks the backup set found
        ' above and each MOVE sends a logical file to DirOrigine plus the database name with .mdf
        ' or .LDF.
        Sql = "CREATE PROCEDURE LoadDbBackupAsDatabase"
        Sql = Sql & vbCrLf & "AS"
        Sql = Sql & vbCrLf & "BEGIN"
        Sql = Sql & vbCrLf & " RESTORE DATABASE [" & Replace(NomeDataBase, "]", "]]") & "]"
        Sql = Sql & vbCrLf & " From DISK = N'" & Replace(IndirizzoBackup, "'", "''") & "' "
        Sql = Sql & vbCrLf & " WITH  "
        Sql = Sql & " FILE = " & ditesta & ",  " & vbCrLf
        Sql = Sql & " MOVE N'" & Replace(F_OrigineServerMdf(), "'", "''") & "' "
        Sql = Sql & " TO N'" & DirOrigine & Replace(NomeDataBase, "'", "''") & ".mdf'  ," & vbCrLf
        Sql = Sql & " MOVE N'" & Replace(F_OrigineServerLdf(), "'", "''") & "' "
        Sql = Sql & " TO N'" & DirOrigine & Replace(NomeDataBase, "'", "''") & ".LDF',   "
        Sql = Sql & " NOUNLOAD,  STATS = 10"
        Sql = Sql & vbCrLf & "END"

        ' A failed CREATE, for example when a procedure with this name already exists, is skipped
        ' by MENSAJE and the existing procedure is then executed.
        On Error GoTo MENSAJE
        cn.Execute(Sql)

        Sql = "EXEC LoadDbBackupAsDatabase"

        ' A failed restore is shown and jumps to FineRestoreFallito, which drops the procedure so
        ' a later attempt can create it again.
        On Error GoTo RestoreFallito
        cn.Execute(Sql)
        On Error GoTo MENSAJE

        Sql = "drop procedure LoadDbBackupAsDatabase"
        cn.Execute(Sql)

        cn_temp.Close()


        cn.Close()

        cursor = Cursors.Default

        Label3.Text = "Db Caricato"
        Refresh()
        On Error GoTo MENSAJE


        DcServer.Text = Str_server
        DcServer.Refresh()
        Sconnect = ConnServer & "database=" & "cogedatiazienda"
        Label3.Text = "Apro DB Aziende " & Sconnect
        Refresh()
        cn.Open(Sconnect)

        ' The shared cogedatiazienda and cogedatitemp databases skip this registration; LCase
        ' makes the test ignore case.
        If LCase(NomeDataBase) = "cogedatiazienda" Then
            GoTo PortaTmp
        ElseIf LCase(NomeDataBase) = "cogedatitemp" Then
            GoTo PortaTmp
        End If

        Label3.Text = "Apro  Elenco DB"
        Refresh()

        On Error GoTo Manca_Coge_Mdb

        DirOrigine = "C:\Coge\Sedi\"

        If VerSql = "2016" Then DirOrigine = "C:\Coge\Sedi2016\"
        If VerSql = "2019" Then DirOrigine = "C:\Coge\Sedi2019\"
        If VerSql = "2022" Then DirOrigine = "C:\Coge\Sedi2022\"

        ' Errors in this registration are shown, the SQL text is saved with SalvaInTxtComando, and
        ' execution goes on.
        Sql = "select * from link_programma "
        Sql = Sql & " where "
        Sql = Sql & " dbname = '" & Replace(NomeDataBase, "'", "''") & "' "

        Label3.Text = Sql
        Refresh()
        rrcd1.Open(Sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)

        ' One row per dbname: a new one gets the default npw_access and npw_sql file names, an
        ' existing one is updated in place.
        If rrcd1.EOF = True Then
            rrcd1.AddNew()
            rrcd1.Fields("npw_access").Value = "prireno_locale_sql.mdb"
            rrcd1.Fields("npw_sql").Value = "prireno_locale_sql.mdb"
        Else
            rrcd1.MoveFirst()

        End If

        With rrcd1
            .Fields("Stringa_connessione_sql").Value = NomeDataBase
            .Fields("Nserver").Value = Nome_Server
            .Fields("DBname").Value = NomeDataBase
            .Fields("nometerminale").Value = NomePc
            .Fields("IndirizzoMdf").Value = DirOrigine & NomeDataBase & ".mdf"
            .Fields("IndirizzoLdf").Value = DirOrigine & NomeDataBase & ".ldf"
            ' Company name and credentials are written only when non-empty, so existing values are
            ' not blanked.
            If Not IsNothing.IsNt(Nome.Text) Then .Fields("NomeAzienda").Value = Nome.Text
            If Not IsNothing.IsNt(Nome_UID) Then .Fields("nRoot").Value = Nome_UID
            If Not IsNothing.IsNt(Nome_PWD) Then .Fields("nPassw").Value = Nome_PWD
            .Update()
        End With

        rrcd1.Close()
        Refresh()

        cn.Close()

        Label3.Text = "Apro Server Remoto"
        Refresh()

        Sconnect = ConnTempServerRemoto
        Sconnect = Sconnect & "database=" & NomeDataBase & ";"

        Label3.Text = "Apro DB Temp"
        Refresh()

        ApriDbSede.Apri_SCTemp()

        ' UltimoServerAperto keeps one row per C_server id; C_server 1 stores the network server
        ' name and relabels DcServer, any other value stores the local server name.
        rrcd1.Open("select * from UltimoServerAperto where ID = " & C_server, cn_temp, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        If rrcd1.EOF = True Then
            rrcd1.AddNew()
        End If

        With rrcd1


            .Fields("id").Value = C_server


            .Fields("Indirizzo").Value = "Ultimo accesso al Server"
            If C_server = 1 Then
                DcServer.Text = "Server Condiviso in Rete"

                .Fields("nomeserver").Value = Nome_Server
            Else
                .Fields("nomeserver").Value = Nome_ServerLocal

            End If

            ' DcServer was set from Str_server earlier, so Str_server changes only when C_server
            ' is 1.
            Str_server = DcServer.Text
            .Fields("NomeDb").Value = NomeDataBase

            .Update()

        End With

        rrcd1.Close()
        cn_temp.Close()

PortaTmp:

        On Error GoTo MENSAJE


        ' This local cnsede is separate from the cnsede that ChiudiTutte closes.
        Dim cnsede As ADODB.Connection
        cnsede = New ADODB.Connection

        If Not IsNothing.IsNt(newDatabase.Text) Then



            Label3.Text = "Apro DB Aziende"
            Refresh()

            ' This second registration also runs for cogedatiazienda and cogedatitemp, and goes
            ' through the temp server connection string.
            Stringa = ConnTempServerRemoto & "database=" & "cogedatiazienda"
            cnsede.Open(Stringa)
            ' An exact match selects only the row of this database.
            Sql = " select * from link_programma where dbname = '" & Replace(newDatabase.Text, "'", "''") & "'"
            rrcd1.Open(Sql, cnsede, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            On Error GoTo MENSAJE


            With rrcd1

                If .EOF = True Then

                    .AddNew()
                    rrcd1.Fields("npw_access").Value = "Prireno_locale_sql.mdb"
                    rrcd1.Fields("npw_sql").Value = "Prireno_locale_sql.mdb"

                End If

                .Fields("DBname").Value = newDatabase.Text
                ' Name and connection string are cut to 255 characters, while nRoot and nPassw are
                ' set to empty strings and Ultimo to 0.
                .Fields("NomeAzienda").Value = Strings.Left(Nome.Text, 255)
                .Fields("Stringa_connessione_sql").Value = Strings.Left(newDatabase.Text, 255)
                .Fields("Nserver").Value = TXTServer.Text
                .Fields("nRoot").Value = ""
                .Fields("nPassw").Value = ""
                .Fields("Ultimo").Value = 0

                .Update()

            End With


            rrcd1.Close()

            cnsede.Close()
        End If

        Close_rrcd()


        On Error Resume Next
        Dim DaAperturaCoge As Integer = 0

        ' From here errors are ignored; Apri_Sede receives 0 through DaAperturaCoge.
        ApriDbSede.Apri_Sede(DaAperturaCoge)
        AccessProcessKill()

        MsgBox("Done")

        ' After the form closes, End terminates the whole application, not just this form.
        Me.Close()
        End

MENSAJE:

        ' Catch-all handler for most of the routine: the failing statement is simply skipped.
        Resume Next

Connessione_fallita:

        ' Only the connectivity test lands here.
        MsgBox("La connessione non è valida")
        TXTServer.Enabled = True
        TXTServer.ReadOnly = False
        TXTServer.Focus()


        Exit Sub

SndCreation:
        ' Reached when dropping the existing database fails, so nothing is restored.
        MsgBox(Err.Description)
        cn.Close()
        Exit Sub

DbNonTrovato:
        ' Resume also clears the pending error before the restore steps start.
        Resume Ricrea

RestoreFallito:
        MsgBox(Err.Description)
        Resume FineRestoreFallito

Manca_Coge_Mdb:
        MsgBox(Err.Description)
        ' Resume Next lets the remaining fields and steps still run after the message.
        SalvaInTxtComando(Sql)
        Resume Next

FineRestoreFallito:
        On Error Resume Next
        ' Errors, such as the procedure never having been created, are ignored.
        cn.Execute("drop procedure LoadDbBackupAsDatabase")
        cn.Close()
        Exit Sub


    End Sub
    ''' <summary>
    ''' Closes each shared connection that exists; On Error Resume Next swallows errors such as
    ''' closing one that is not open, so it can be called at any point.
    ''' </summary>
    Private Sub ChiudiTutte()

        On Error Resume Next


        If Not cn Is Nothing Then cn.Close()

        If Not cn_temp Is Nothing Then cn_temp.Close()

        If Not cn_master Is Nothing Then cn_master.Close()

        If Not cn_Aziende Is Nothing Then cn_Aziende.Close()

        If Not cnsede Is Nothing Then cnsede.Close()

        If Not cnn Is Nothing Then cnn.Close()

        If Not cn_Synchro Is Nothing Then cn_Synchro.Close()


    End Sub

End Class
