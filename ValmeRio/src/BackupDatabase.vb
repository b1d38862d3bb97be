' Writes full SQL Server backups of a database through the shared connection cn, building each
' BACKUP DATABASE statement in the shared sql string. BackupDb and the BackupDBLoco that takes
' parameters first set CONTI.idsedelocale to Id_SedeGlobale where it is null or 0, so that update
' is inside the backup. With INIT each target file keeps only the newest backup. BackupDb names
' its file by weekday, so each file is overwritten a week later.
Imports ADODB
Imports Microsoft.Win32
Module BackupDatabase

    Public Sub BackupDBLoco(ByRef Nome_DBOr As String, ByRef NomeDbDest As String)
        On Error GoTo Errore
        Dim verofalso As Boolean
        Dim nfile As String
        Dim NomeFileBck As String
        'Identificazione sede
        Dim NomeComputer As String
        NomeComputer = NomePc
        sql = " UPDATE CONTI set idsedelocale = " & Id_SedeGlobale

        sql = sql & vbNewLine & " where  idsedelocale is null OR idsedelocale =0"
        cn.Execute(sql)
        nfile = NomeDbDest & ".bak"
        ' The SQL Server machine resolves this path and writes the file.
        nfile = "C:\coge\CogeDati\" & NomeDbDest & ".bak"
        ' Doubling ] inside brackets and ' inside quotes keeps odd names intact: database Coge]A
        ' becomes [Coge]]A].
        sql = "BACKUP DATABASE [" & Replace(Nome_DBOr, "]", "]]") & "] "
        sql = sql & vbNewLine & " TO  DISK = N'" & Replace(nfile, "'", "''") & "' "
        sql = sql & vbNewLine & " WITH NOFORMAT, INIT,  NAME = N'" & Replace(NomeDbDest, "'", "''") & "-Completo Database Backup', SKIP, NOREWIND, NOUNLOAD"

        cn.Execute(sql)
        Exit Sub
' Any failure in the update or the backup shows a message box, and the sub then ends normally.
Errore:
        MsgBox(Err.Description, vbCritical, "Errore")
    End Sub

    Public Function BackupDb() As Boolean
        Dim verofalso As Boolean
        Dim nfile As String
        Dim NomeFileBck As String
        Dim indbk As String

        'Identificazione sede
        sql = " UPDATE CONTI set idsedelocale = " & Id_SedeGlobale
        sql = sql & vbNewLine & " where  idsedelocale is null OR idsedelocale =0"


        cn.Execute(sql)
        ' Controlla_stringa runs before the folder is prefixed, so it affects only the file name.
        nfile = "Bck" & Nome_Db & "_" & GiornoSettimana(Today)
        nfile = Controlla_stringa(nfile)
        indbk = F_IndirizzoBackup()
        nfile = indbk & "\" & nfile & ".bak"
        verofalso = False
        sql = "BACKUP DATABASE [" & Replace(Nome_Db, "]", "]]") & "] "
        sql = sql & vbNewLine & " TO  DISK = N'" & Replace(nfile, "'", "''") & "' "
        sql = sql & vbNewLine & " WITH NOFORMAT, INIT,  NAME = N'" & Replace(Nome_Db, "'", "''") & "-Completo Database Backup', SKIP, NOREWIND, NOUNLOAD,  STATS = 10"

        ' There is no handler here, so the function either returns True or lets the error reach
        ' the caller.
        cn.Execute(sql)
        verofalso = True

        BackupDb = verofalso

    End Function
    ''' <summary>
    ''' Same backup without the CONTI update, written to a fixed Bck&lt;Nome_Db&gt;Loco.bak in the
    ''' backup folder, so each run replaces the last.
    ''' </summary>
    Public Function BackupDBLoco() As Boolean
        Dim verofalso As Boolean
        Dim nfile As String
        Dim NomeFileBck As String
        Dim indbk As String


        indbk = F_IndirizzoBackup()
        nfile = indbk & "\" & "Bck" & Nome_Db & "Loco" & ".bak"
        verofalso = False
        sql = "BACKUP DATABASE [" & Replace(Nome_Db, "]", "]]") & "] "
        sql = sql & vbNewLine & " TO  DISK = N'" & Replace(nfile, "'", "''") & "' "
        sql = sql & vbNewLine & " WITH NOFORMAT, INIT,  NAME = N'" & Replace(Nome_Db, "'", "''") & "-Completo Database Backup', SKIP, NOREWIND, NOUNLOAD,  STATS = 10"

        cn.Execute(sql)
        verofalso = True

        BackupDBLoco = verofalso

    End Function


    Public Function F_IndirizzoBackup() As String


        F_IndirizzoBackup = "C:\Coge\Backup"

    End Function

    Private Sub objBackup_Complete(message As String)
        ' Keeps the text after the last ]: "[Srv] done" gives " done". With no ], InStrRev gives 0
        ' and the whole message is kept.
        Dim n As Integer
        n = InStrRev(message, "]")
        MsgBox(Mid(message, n + 1), MsgBoxStyle.Information, "Backup")
    End Sub


End Module
