' Stand-in for the Windows Scripting Runtime's FileSystemObject, which can't be had here: the
' members the parts call, over System.IO. A Windows path (C:\coge\X) is taken as this machine
' spells it (C:/coge/X under the working folder).
Imports System.Runtime.InteropServices

<ProgId("Scripting.FileSystemObject")>
Public Class FileSystemObject

    Private Shared Function LocalPath(p As String) As String
        If IO.Path.DirectorySeparatorChar = "/"c Then Return p.Replace("\"c, "/"c)
        Return p
    End Function

    ' Like the Scripting Runtime, fails when the folder already exists.
    Public Function CreateFolder(Path As String) As Object
        Dim folder = LocalPath(Path).TrimEnd("/"c, "\"c)
        If IO.Directory.Exists(folder) OrElse IO.File.Exists(folder) Then Throw New IO.IOException("File already exists: " & Path)
        Return IO.Directory.CreateDirectory(folder)
    End Function

End Class
