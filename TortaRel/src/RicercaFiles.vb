''' <summary>
''' Helpers that prepare a caller-supplied OpenFileDialog for one file type (.mdf, .doc, .txt, .mdb
''' or .zip), show it, and hand the chosen path back through the ByRef Filename. Each returns False
''' only when a runtime error reaches its errori label, and LoadTxtControl also sends any non-OK
''' dialog result there. The TB control is used only through TypeName, to decide whether a second
''' filter entry is added.
''' </summary>
Module RicercaFiles
    Public Function LoadMdfControl(ByRef CD As System.Windows.Forms.OpenFileDialog, ByRef Filename As String) As Boolean
        ' *** in questo punto associo il controllo a commondialog **************
        Dim File1 As Short
        On Error Resume Next
        On Error GoTo errori
        CD.Filter = "Sql files|*.mdf"
        CD.FilterIndex = 2
        CD.DefaultExt = "mdf"
        CD.FileName = "*.mdf"
        CD.FileName = "*.mdf"
        ' The dialog starts in a fixed SQL Server data folder with "*.mdf" preloaded as the name.
        CD.InitialDirectory = "C:\Programmi\Microsoft SQL Server\MSsql\Data"

        On Error GoTo errori
        ' The result of ShowDialog is not checked here, so Filename is set from FileName however
        ' the dialog closed, and True is returned.
        CD.ShowDialog()
        Filename = CD.FileName
        If File1 <> 0 Then FileClose(File1)
        LoadMdfControl = True
        Exit Function
errori:
        LoadMdfControl = False

    End Function

    Public Function LoaddocControl(ByRef TB As System.Windows.Forms.Control, ByRef CD As System.Windows.Forms.OpenFileDialog, ByRef Filename As String) As Boolean
        ' *** in questo punto associo il controllo a commondialog **************

        On Error Resume Next
        CD.Filter = "doc files|*.doc"
        CD.FilterIndex = 1
        CD.DefaultExt = "doc"
        ' Clearing FileName makes the dialog open with an empty name box.
        CD.FileName = ""
        CD.DefaultExt = "doc"
        On Error GoTo errori
        CD.ShowDialog()
        Filename = CD.FileName
        LoaddocControl = True
        Exit Function
errori:
        LoaddocControl = False

    End Function

    Public Function LoadTxtControl(ByRef TB As System.Windows.Forms.Control, ByRef CD As System.Windows.Forms.OpenFileDialog, ByRef Filename As String) As Boolean
        ' *** in questo punto associo il controllo a commondialog **************

        On Error Resume Next

        On Error GoTo errori
        CD.Filter = "Text files|*.Txt"
        CD.FilterIndex = 2
        CD.DefaultExt = "Txt"
        CD.FileName = "*.Txt"
        ' A second description/pattern pair is appended only when TypeName(TB) is exactly "Text".
        If TypeName(TB) = "Text" Then
            CD.Filter = CD.Filter & "|Text files|*.Txt"
            CD.FilterIndex = 3
            CD.DefaultExt = "Txt"
        End If
        On Error GoTo errori
        ' Any result other than OK jumps to errori, so Filename keeps its previous value and False
        ' is returned.
        If CD.ShowDialog() <> DialogResult.OK Then GoTo errori
        Filename = CD.FileName
        LoadTxtControl = True
        Exit Function
errori:
        LoadTxtControl = False

    End Function

    Public Function LoadMdbControl(ByRef TB As System.Windows.Forms.Control, ByRef CD As System.Windows.Forms.OpenFileDialog, ByRef Filename As String) As Boolean
        ' *** in questo punto associo il controllo a commondialog **************

        On Error Resume Next
        On Error GoTo errori
        CD.Filter = "Acces files|*.mdb"
        CD.FilterIndex = 2
        CD.DefaultExt = "mdb"
        CD.FileName = "*.mdb"
        ' The second pair is appended only when TypeName(TB) is exactly "Acces".
        If TypeName(TB) = "Acces" Then
            CD.Filter = CD.Filter & "|Acces files|*.mdb"
            CD.FilterIndex = 3
            CD.DefaultExt = "mdb"
        End If
        On Error GoTo errori
        CD.ShowDialog()
        Filename = CD.FileName
        LoadMdbControl = True
        Exit Function
errori:
        LoadMdbControl = False

    End Function

    Public Function LoadzipControl(ByRef TB As System.Windows.Forms.Control, ByRef CD As System.Windows.Forms.OpenFileDialog, ByRef Filename As String) As Boolean
        ' *** in questo punto associo il controllo a commondialog **************
        On Error Resume Next
        CD.Filter = "Zip files|*.zip"
        CD.FilterIndex = 2
        CD.DefaultExt = "zip"
        ' The preset name combines a fixed folder with a "*.zip" wildcard.
        CD.FileName = "C:\coge\cogedati\*.zip"
        If TypeName(TB) = "Zip" Then
            CD.Filter = CD.Filter & "|Acces files|*.zip"
            CD.FilterIndex = 2
            CD.DefaultExt = "zip"
        End If
        On Error GoTo errori
        CD.ShowDialog()
        Filename = CD.FileName
        LoadzipControl = True
        Exit Function
errori:
        LoadzipControl = False

    End Function

End Module
