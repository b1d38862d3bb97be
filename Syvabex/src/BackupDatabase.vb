' Builds SQL Server BACKUP DATABASE statements and runs each one by wrapping it in a stored
' procedure created in the master database and then executing that procedure. BackupDBLoco and
' BackupDb compose the statement, and CreaEseguiSpBackup drops, recreates and runs the procedure
' on cn_master. On failure, CreaEseguiSpBackup saves the command through SalvaInTxtComando and
' raises the module flag BackupSpFallito, which BackupDb reads right after the call.
' CreaEseguiSpBackupSynchro repeats the same steps under its own procedure name and never touches
' the flag.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Module BackupDatabase
	''' <summary>
	''' Reset to False at the start of each CreaEseguiSpBackup and set True only in its error
	''' handler, so it reflects only the most recent call.
	''' </summary>
	Private BackupSpFallito As Boolean

	
	''' <summary>
	''' For example, NomeDbDest "Ditta1" gives the file C:\coge\CogeDati\Ditta1.bak, whatever
	''' database Nome_DBOr names.
	''' </summary>
	Public Sub BackupDBLoco(ByRef Nome_DBOr As String, ByRef NomeDbDest As String)
		
		On Error Resume Next
		Dim bkdata As String
		Dim bkora As String
		Dim NomeBk As String
		
		NomeBk = NomeDbDest & ".bak"
		NomeBk = "C:\coge\CogeDati\" & NomeDbDest & ".bak"
		
		' Closing brackets are doubled so the name stays inside the [..] identifier, and single
		' quotes are doubled inside the N'..' literals, so O'Neil becomes O''Neil; INIT overwrites
		' any backup sets already in the file.
		sql = "BACKUP DATABASE [" & Replace(Nome_DBOr, "]", "]]") & "] "
		sql = sql & vbNewLine & " TO  DISK = N'" & Replace(NomeBk, "'", "''") & "' "
		sql = sql & vbNewLine & " WITH NOFORMAT, INIT,  NAME = N'" & Replace(NomeDbDest, "'", "''") & "-Completo Database Backup', SKIP, NOREWIND, NOUNLOAD"
		CreaEseguiSpBackup(sql)
		
	End Sub
	Public Sub CreaEseguiSpBackup(ByRef Comando As String)
		Dim strCreaSp As String
		BackupSpFallito = False
		
		' Appending DATABase=Master points the connection at master, so the procedure is created
		' there whichever database is being backed up.
		Stringa = Leggi_Server & "DATABase=Master"
		cn_master.Open(Stringa)

		Dim rs As ADODB.Recordset
        rs = New ADODB.Recordset
		' The drop fails when the procedure does not exist yet, and Resume Next lets that pass;
		' the handler is switched back afterwards so create or run errors reach errore_modulo.
		On Error Resume Next
        strCreaSp = vbNewLine & " DROP PROCEDURE [Sp_BackupCogeDati]"
		cn_master.Execute(strCreaSp)
		On Error GoTo errore_modulo
		strCreaSp = vbNewLine
		' The procedure body is Comando verbatim between BEGIN and End, so Comando must be valid
		' inside a procedure body.
		strCreaSp = strCreaSp & "CREATE" & " PROCEDURE [Sp_BackupCogeDati]" & vbNewLine
		strCreaSp = strCreaSp & "AS " & vbNewLine
		strCreaSp = strCreaSp & "BEGIN " & vbNewLine
		strCreaSp = strCreaSp & Comando & vbNewLine
		
		strCreaSp = strCreaSp & "End " & vbNewLine

		cn_master.Execute(strCreaSp)
		
		cn_master.Execute("[Sp_BackupCogeDati]")
		
		cn_master.Close()
		Exit Sub
' Keeps the failed command through SalvaInTxtComando and flags the failure before closing the
' connection.
errore_modulo: 
		SalvaInTxtComando(Comando)
		BackupSpFallito = True
		cn_master.Close()
	End Sub
	''' <summary>
	''' Uses a separate procedure name so it cannot replace Sp_BackupCogeDati, and adds
	''' CommandTimeout=0 to the connection string; callers get no failure flag.
	''' </summary>
	Public Sub CreaEseguiSpBackupSynchro(ByRef Comando As String)
		Dim strCreaSp As String
		
		Stringa = Leggi_Server & "CommandTimeout=0;DATABase=Master"
		cn_master.Open(Stringa)

		Dim rs As ADODB.Recordset
		rs = New ADODB.Recordset
		On Error Resume Next
		strCreaSp = vbNewLine & " DROP PROCEDURE [Sp_BackupCogeDatiSynchro]"
		cn_master.Execute(strCreaSp)
		On Error GoTo errore_modulo
		strCreaSp = vbNewLine
		strCreaSp = strCreaSp & "CREATE" & " PROCEDURE [Sp_BackupCogeDatiSynchro]" & vbNewLine
		strCreaSp = strCreaSp & "AS " & vbNewLine
		strCreaSp = strCreaSp & "BEGIN " & vbNewLine
		strCreaSp = strCreaSp & Comando & vbNewLine
		
		strCreaSp = strCreaSp & "End " & vbNewLine
		
		cn_master.Execute(strCreaSp)
		
		cn_master.Execute("[Sp_BackupCogeDatiSynchro]")
		
		cn_master.Close()
		Exit Sub
errore_modulo: 
		SalvaInTxtComando(Comando)
		cn_master.Close()
	End Sub
	''' <summary>
	''' Returns True only when CreaEseguiSpBackup ran without reaching its handler; with Nome_Db
	''' "Coge" the file is C:\Coge\Backup\BckCoge.bak.
	''' </summary>
	Public Function BackupDb() As Boolean
		
		Dim bkdata As String
		Dim bkora As String
		Dim Dir As String
		Dim DirectoryExport As String
		Dim NomeExport As String
		Dim NomeBk As String
		
		Dir = F_IndirizzoBackup
		
		NomeBk = Dir & "\" & "Bck" & Nome_Db & ".bak"
		
		BackupDb = False
		
		sql = "BACKUP DATABASE [" & Replace(Nome_Db, "]", "]]") & "] "
		sql = sql & vbNewLine & " TO  DISK = N'" & Replace(NomeBk, "'", "''") & "' "
		sql = sql & vbNewLine & " WITH NOFORMAT, INIT,  NAME = N'" & Replace(Nome_Db, "'", "''") & "-Completo Database Backup', SKIP, NOREWIND, NOUNLOAD"
		cn.Execute(sql)
		CreaEseguiSpBackup(sql)
		If Not BackupSpFallito Then BackupDb = True
		
    End Function
    ''' <summary>
    ''' The fixed folder has no trailing backslash, which is why BackupDb inserts "\" before the
    ''' file name.
    ''' </summary>
    Public Function F_IndirizzoBackup() As String
        F_IndirizzoBackup = "C:\Coge\Backup"
    End Function
    ''' <summary>
    ''' Shows only the text after the last "]", so "[Server] Done" shows " Done"; with no "]"
    ''' InStrRev returns 0 and the whole message is shown.
    ''' </summary>
    Private Sub objBackup_Complete(ByVal message As String)
		Dim pos As Integer
		
		pos = InStrRev(message, "]")
		MsgBox(Mid(message, pos + 1), MsgBoxStyle.Information, "Backup")
		
	End Sub
End Module
