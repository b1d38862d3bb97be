' Reads the first line of one of several fixed text files under C:\coge and hands it back, either
' as the return value or through a ByRef argument. Every reader shares the module field lineoftext
' and runs under On Error Resume Next, so a missing or unreadable file is swallowed instead of
' raised.
Imports System.IO

Module NomeFileSorgenti

    Private lineoftext As String

    Public Function Leggi_Backup() As String
        Leggi_Backup = ""

        lineoftext = ""
        On Error Resume Next
        ' The True argument lets the reader detect the encoding from a byte order mark.
        objStreamReader = New StreamReader("C:\coge\DirectoryBackup.txt", True)

        lineoftext = objStreamReader.ReadLine
        Leggi_Backup = lineoftext

        On Error Resume Next
        objStreamReader.Close()

        Exit Function
    End Function

    Public Sub NomeDirectoryDati(ByRef NAME As String)

        lineoftext = ""
        On Error Resume Next
        objStreamReader = New StreamReader("C:\coge\IndirizzoServerCoge.txt", True)

        lineoftext = objStreamReader.ReadLine
        NAME = lineoftext
        objStreamReader.Close()

    End Sub
    Public Sub LeggiDirectoryHq(ByRef NAME As String)

        On Error Resume Next
        objStreamReader = New StreamReader("C:\coge\DirectoryHq.txt", True)

        lineoftext = objStreamReader.ReadLine
        NAME = lineoftext
        objStreamReader.Close()

    End Sub

    Public Sub LeggiDirectory(ByRef NAME As String)


        On Error Resume Next
        objStreamReader = New StreamReader("C:\coge\Indirizzocogedati.txt", True)

        lineoftext = objStreamReader.ReadLine
        NAME = lineoftext

        objStreamReader.Close()


    End Sub

End Module
