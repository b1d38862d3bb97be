' Backs up one database to C:\Coge\Backup\<NomeDbDest>.bak through Cn_Aziende, using the same
' quoting and options as Avvio_Azienda; a failing statement goes to SalvaInTxtComando.
Option Strict Off
Option Explicit On
Module BackupDatabase

    Public Sub BackupDb(ByRef Nome_DBOr As String, ByRef NomeDbDest As String)

        Dim Sql As String
        Dim Rs As ADODB.Recordset

L0:
        Sql = "BACKUP DATABASE ["
        Sql = Sql & Replace(Nome_DBOr, "]", "]]")
        Sql = Sql & "] TO  DISK = N'C:\Coge\Backup\" & Replace(NomeDbDest, "'", "''") & ".bak' "
        Sql = Sql & vbCrLf & "WITH NOFORMAT, " & " INIT, " & " NAME = N'" & Replace(Nome_DBOr, "'", "''") & "-Completo Database Backup', " & "SKIP, NOREWIND, NOUNLOAD, " & " STATS = 10"
        On Error GoTo L1
        Cn_Aziende.Execute(Sql)
        Exit Sub
L1:
        ' The failed statement is saved; Resume Next then leaves the sub.
        SalvaInTxtComando(Sql)
        Resume Next
    End Sub
    Private Sub ObjBackup_Complete(ByVal message As String)

        Dim InizioMsg As Integer
        InizioMsg = InStrRev(message, "]")

    End Sub
End Module
