' Finds the folder of SQL Server's master .mdf file through ADO, and writes or reads one line of
' text at a given path. The text helpers use the module-level reader and writer fields, not local
' ones.
Imports System.IO
Module GestioneTxt
    Public objStreamReader As StreamReader
    Public objStreamWriter As StreamWriter
    Public PerT As Object

    Public Function F_IndirizzoMdfMaster() As String
        ' This is the result if the query finds no .mdf row, and the trimming below leaves "C:\"
        ' unchanged.
        F_IndirizzoMdfMaster = "C:\"

        Dim conta_d As Integer

        Dim db_master As New ADODB.Connection
        db_master.Open(ApriDbSede.Leggi_Server)
        Dim rs_master As New ADODB.Recordset
        sql = "SELECT *   FROM [master].[sys].[database_files] where physical_name like '%.mdf'"
        rs_master.Open(sql, db_master, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rs_master.EOF Then
            F_IndirizzoMdfMaster = rs_master.Fields("physical_name").Value
        End If
        rs_master.Close()
        rs_master = Nothing
        db_master.Close()
        db_master = Nothing

        ' Walks forward to the last backslash and keeps the text up to and including it. For
        ' example, "D:\SQL\DATA\master.mdf" stops at position 12 and yields "D:\SQL\DATA\".
        If IsNt(InStr(1, F_IndirizzoMdfMaster, "\")) = False Then
            conta_d = InStr(1, F_IndirizzoMdfMaster, "\")
Trova_Ultima:   conta_d = InStr(conta_d + 1, F_IndirizzoMdfMaster, "\")
            If IsNt(InStr(conta_d + 1, F_IndirizzoMdfMaster, "\")) = False Then GoTo Trova_Ultima
        End If
        If IsNt(conta_d) = False Then
            F_IndirizzoMdfMaster = Left(F_IndirizzoMdfMaster, conta_d)
        End If

    End Function

    Public Sub ScritturaTesto(ByRef Percorso As String, ByRef Riga As String)
        On Error Resume Next
        ' An existing file is deleted first, so the file ends up holding only Riga. Errors in
        ' these steps do not raise.
        If Dir(Percorso) <> "" Then Kill(Percorso)

        objStreamWriter = New StreamWriter(Percorso)
        objStreamWriter.WriteLine(Riga)
        objStreamWriter.Close()

    End Sub


    Public Function LetturaTesto(ByRef Percorso As String) As String
        LetturaTesto = ""
        On Error Resume Next
        objStreamReader = New StreamReader(Percorso)
        If objStreamReader Is Nothing Then
        Else
            ' Only the first line is returned, and if the read fails the result stays the empty
            ' default.
            LetturaTesto = objStreamReader.ReadLine()
            objStreamReader.Close()
        End If
    End Function



End Module
