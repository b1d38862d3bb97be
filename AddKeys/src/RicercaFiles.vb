' Prepares a caller-supplied OpenFileDialog with a filter, default extension and starting name for
' one file type (mdf, doc, txt, mdb or zip), shows it, and passes the chosen path back through the
' ByRef Filename argument. Each function returns True when it reaches the end and False when an
' error reaches err_Open. The txt, mdb and zip variants first call
' NomeFileSorgenti.LeggiDirectory. Only LoadTxtControl also treats a dialog result other than OK
' as failure; the others return True once the dialog closes.
Imports System.Windows.Forms

Module RicercaFiles
    Public Function LoadMdfControl(ByRef CD As OpenFileDialog, ByRef Filename As String) As Boolean
        Dim Freefile1 As Short
        On Error Resume Next
Open_File:
        On Error GoTo err_Open

        CD.Filter = "Sql files|*.mdf"
        CD.FilterIndex = 2
        CD.DefaultExt = "mdf"
        CD.FileName = "*.mdf"
        CD.FileName = "*.mdf"

        ' The starting folder is a fixed path that does not depend on any argument.
        CD.InitialDirectory = "C:\Programmi\Microsoft SQL Server\MSsql\Data\"

        On Error GoTo err_Open


        CD.ShowDialog()
        Filename = CD.FileName

        FileClose(Freefile1)
        LoadMdfControl = True
        Exit Function
err_Open:
        LoadMdfControl = False
    End Function
    Public Function LoaddocControl(ByRef TB As Control, ByRef CD As OpenFileDialog, ByRef Filename As String) As Boolean
        On Error Resume Next
Open_File:
        CD.Filter = "doc files|*.doc"
        CD.FilterIndex = 1
        CD.DefaultExt = "doc"
        ' FileName is cleared, so the dialog opens with an empty name box instead of a wildcard
        ' pattern.
        CD.FileName = ""
        CD.DefaultExt = "doc"
        On Error GoTo err_Open

        CD.ShowDialog()
        Filename = CD.FileName

        LoaddocControl = True
        Exit Function

err_Open:
        LoaddocControl = False
    End Function
    Public Function LoadTxtControl(ByRef TB As Control, ByRef CD As OpenFileDialog, ByRef Filename As String) As Boolean
        NomeFileSorgenti.LeggiDirectory(Filename)
        On Error Resume Next
        On Error GoTo err_Open

Open_File:
        CD.Filter = "Text files|*.Txt"
        CD.FilterIndex = 2
        CD.DefaultExt = "Txt"
        CD.FileName = "*.Txt"
        With CD
            ' A second filter entry is appended only when the runtime type name of TB is exactly
            ' "Text"; other controls keep the single filter.
            If TypeName(TB) = "Text" Then
                .Filter &= "|Text files|*.Txt"
                .FilterIndex = 3
                .DefaultExt = "Txt"
            End If
        End With
        On Error GoTo err_Open
        ' A cancelled or otherwise non-OK close jumps to err_Open, so Filename is not overwritten
        ' by the dialog and the function returns False.
        If CD.ShowDialog() <> DialogResult.OK Then GoTo err_Open

        Filename = CD.FileName
        LoadTxtControl = True
        Exit Function
err_Open:
        LoadTxtControl = False
    End Function

    Public Function LoadMdbControl(ByRef TB As Control, ByRef CD As OpenFileDialog, ByRef Filename As String) As Boolean
        'Recupero il nome della direct
        NomeFileSorgenti.LeggiDirectory(Filename)
        'filename diventa la directory dove si trova
        On Error Resume Next
        On Error GoTo err_Open
Open_File:
        CD.Filter = "Acces files|*.mdb"
        CD.FilterIndex = 2
        CD.DefaultExt = "mdb"
        CD.FileName = "*.mdb"
        With CD
            If TypeName(TB) = "Acces" Then
                .Filter &= "|Acces files|*.mdb"
                .FilterIndex = 3
                .DefaultExt = "mdb"
            End If
        End With
        On Error GoTo err_Open
        CD.ShowDialog()

        ' Filename is overwritten with the dialog's FileName whichever button closed it.
        Filename = CD.FileName
        LoadMdbControl = True
        Exit Function
err_Open:
        LoadMdbControl = False
    End Function
    Public Function LoadzipControl(ByRef TB As Control, ByRef CD As OpenFileDialog, ByRef Filename As String) As Boolean
        'Recupero il nome della direct
        NomeFileSorgenti.LeggiDirectory(NomeFileOrigine)
        On Error Resume Next
Open_File:
        CD.Filter = "Zip files|*.zip"
        CD.FilterIndex = 2
        CD.DefaultExt = "zip"
        ' The first character of NomeFileOrigine is used as the drive letter: "E:\src\a.zip" gives
        ' "E:\coge\cogedati\*.zip".
        CD.FileName = Mid(NomeFileOrigine, 1, 1) & ":\coge\cogedati\*.zip"
        With CD
            If TypeName(TB) = "Zip" Then
                .Filter &= "|Acces files|*.zip"
                .FilterIndex = 2
                .DefaultExt = "zip"
            End If
        End With
        On Error GoTo err_Open
        CD.ShowDialog()

        Filename = CD.FileName
        LoadzipControl = True
        Exit Function
err_Open:
        LoadzipControl = False
    End Function
End Module
