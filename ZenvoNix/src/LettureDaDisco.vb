' Reads one-line settings from fixed text files under C:\coge and writes one-line text files.
' Leggi_Server also fills the shared Nome_Server field that IndirizzoDbSql uses to connect. All
' reads go through LetturaTesto and the shared objStreamReader.
Imports System.IO

Module LettureDaDisco
    Function Leggi_ServerLocal() As String
        Dim ServerLocal As String
        Dim percorso As String
        percorso = "C:\coge\IndirizzoServerLocal.txt"
        ServerLocal = LetturaTesto(percorso)
        Return ServerLocal
    End Function
    Function Leggi_Server() As String
        On Error Resume Next
        Dim ServerLocal As String
        Dim percorso As String
        percorso = "C:\coge\IndirizzoServer.txt"
        ServerLocal = LetturaTesto(percorso)
        percorso = "C:\coge\NomeServer.txt"
        ' Because of On Error Resume Next, a failed read here skips this assignment, so
        ' Nome_Server keeps whatever value it already had.
        Nome_Server = LetturaTesto(percorso)
        Return ServerLocal
    End Function
    Sub ScritturaTesto(ByRef Percorso As String, ByRef Riga As String)
        On Error Resume Next
        If Dir(Percorso) <> "" Then
            ' The existing file is deleted first so the new text replaces it; any error in this
            ' sub is ignored silently.
            Kill(Percorso)
        End If
        objStreamWriter = New StreamWriter(Percorso)
        objStreamWriter.WriteLine(Riga)
        objStreamWriter.Close()
    End Sub
    Function LetturaTesto(ByRef Percorso As String) As String
        Dim LettoDaFile As String

        objStreamReader = New StreamReader(Percorso)
        ' Only the first line is returned; an empty file gives Nothing.
        LettoDaFile = objStreamReader.ReadLine()

        objStreamReader.Close()
        Return LettoDaFile

    End Function

End Module
