' Reads and writes one-line text files and finds the folder of the SQL Server master data file.
' ScritturaTesto replaces a file with a single line, and LetturaTesto returns only its first line.
' ApriTesto, AggiungiTesto and ChiudiTesto share the module-level objStreamWriter, so ApriTesto
' must run before AggiungiTesto, whose write errors are silently skipped.
Imports System.IO
Module GestioneTxt
    Public Function F_IndirizzoMdfMaster() As String
        Dim Riga As String
        Dim I As Integer
        ' Kept as the result when the query returns no row.
        F_IndirizzoMdfMaster = "C:\"
        Dim miocnnMaster As ADODB.Connection
        miocnnMaster = New ADODB.Connection

        miocnnMaster.Open(ConnServer)
        Dim rsDatabase As ADODB.Recordset
        rsDatabase = New ADODB.Recordset


        sql = "SELECT *   FROM [master].[sys].[database_files] where physical_name like '%.mdf'"

        rsDatabase.Open(sql, miocnnMaster, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


        If Not rsDatabase.EOF Then
            F_IndirizzoMdfMaster = rsDatabase("physical_name").Value
        End If
        rsDatabase.Close()
        rsDatabase = Nothing
        miocnnMaster.Close()
        miocnnMaster = Nothing


        If Not IsNt(InStr(1, F_IndirizzoMdfMaster, "\")) Then

            I = InStr(1, F_IndirizzoMdfMaster, "\")
            Do While Not IsNt(InStr(I + 1, F_IndirizzoMdfMaster, "\"))
                I = InStr(I + 1, F_IndirizzoMdfMaster, "\")

            Loop
        End If

        If Not IsNt(I) Then
            F_IndirizzoMdfMaster = Left(F_IndirizzoMdfMaster, I)

        End If

    End Function
    Public Sub ScriviIndirizzi(ByRef Riga As String, Optional ByRef NomeServerLocale As String = "")
        Dim Percorso As String
        Dim Percorsodue As String

        Percorso = "C:\coge\DirectorySede.txt"
        ScritturaTesto(Percorso, Riga)

        Percorsodue = "C:\Coge\DirectoryBackup.txt"
        ' The backup folder is the given folder plus \Backup.
        Stringa = Riga + "\Backup"

        ScritturaTesto(Percorsodue, Stringa)
        ' NomeServerLocale is ByRef, so an empty name is filled in for the caller.
        If IsNt(NomeServerLocale) Then NomeServerLocale = NomePc & "\SQLEXPRESS"
    End Sub
    Public Sub ScritturaTesto(ByRef Percorso As String, ByRef Riga As String)
        On Error Resume Next

        If Dir$(Percorso) <> "" Then Kill(Percorso)
        On Error GoTo 0
        objStreamWriter = New StreamWriter(Percorso)
        objStreamWriter.WriteLine(Riga)


        objStreamWriter.Close()
    End Sub
    Public Function LetturaTesto(ByRef Percorso As String) As String
        LetturaTesto = ""

        objStreamReader = New StreamReader(Percorso)

        ' Reads only the first line of the file.
        LetturaTesto = objStreamReader.ReadLine()



        objStreamReader.Close()
    End Function
    Public Sub AggiungiTesto(ByRef Riga As String)

        On Error Resume Next


        objStreamWriter.WriteLine(Riga)
    End Sub

    Public Sub ApriTesto(ByRef Percorso As String)
        On Error Resume Next

        If Dir$(Percorso) <> "" Then Kill(Percorso)
        objStreamWriter = New StreamWriter(Percorso)

    End Sub
    Public Sub ChiudiTesto(ByRef Percorso As String)
        On Error Resume Next


        If Dir$(Percorso) <> "" Then Kill(Percorso)
        objStreamWriter.Close()
    End Sub
End Module
