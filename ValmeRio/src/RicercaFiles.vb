' Each routine sets up an OpenFileDialog's filter, default extension and starting name for one
' file type, shows it, and copies the chosen path into the caller's ByRef Filename. The TB control
' is only read through TypeName, which decides whether a second filter pair is added. Errors are
' routed to a handler that returns False.
Option Explicit On
Imports System.Windows.Forms

Module RicercaFiles

    ''' <summary>
    ''' Each Load routine sets up CD, shows it, then copies CD.FileName into the caller's Filename.
    ''' The result is False when an error is raised after the NOCancel handler is set, or when
    ''' the dialog is cancelled in LoadMdfControl or LoadTxtControl.
    ''' </summary>
    Public Function LoadMdfControl(ByRef CD As OpenFileDialog, ByRef Filename As String) As Boolean
        Dim nf As Short

        ' The next statement replaces this handler, so errors jump to NOCancel.
        On Error Resume Next
        On Error GoTo NOCancel
        CD.Filter = "Sql files|*.mdf"
        CD.FilterIndex = 2
        CD.DefaultExt = "mdf"
        CD.FileName = "*.mdf"
        CD.FileName = "*.mdf"
        ' Only this last FileName assignment is still in place when the dialog opens.
        CD.FileName = "C:\Programmi\Microsoft SQL Server\MSsql\Data\*.mdf"
        On Error GoTo NOCancel
        ' On cancel, Filename keeps its previous value.
        If CD.ShowDialog() <> DialogResult.OK Then
            LoadMdfControl = False
            Exit Function
        End If
        Filename = CD.FileName
        FileClose(nf)
        LoadMdfControl = True
        Exit Function
NOCancel:
        LoadMdfControl = False

    End Function
    ''' <summary>
    ''' TB is not read here. The dialog result is not checked, so Filename receives CD.FileName
    ''' whichever button closes the dialog, and True is returned unless an error is raised.
    ''' </summary>
    Public Function LoaddocControl(ByRef TB As System.Windows.Forms.Control, ByRef CD As OpenFileDialog, ByRef Filename As String) As Boolean
        '------------------------------------------------------
        ' PermetteCercare i pathfile
        '------------------------------------------------------

        On Error Resume Next

        CD.Filter = "doc files|*.doc"
        CD.FilterIndex = 1
        CD.DefaultExt = "doc"
        ' Clearing the name makes the dialog open with an empty file box.
        CD.FileName = ""
        CD.DefaultExt = "doc"
        On Error GoTo NOCancel
        CD.ShowDialog()
        Filename = CD.FileName
        LoaddocControl = True
        Exit Function
NOCancel:
        LoaddocControl = False
    End Function
    Public Function LoadTxtControl(ByRef TB As System.Windows.Forms.Control, ByRef CD As OpenFileDialog, ByRef Filename As String) As Boolean
        '------------------------------------------------------
        ' PermetteCercare i pathfile
        '------------------------------------------------------

        On Error Resume Next
        On Error GoTo NOCancel
        CD.Filter = "Text files|*.Txt"
        CD.FilterIndex = 2
        CD.DefaultExt = "Txt"
        CD.FileName = "*.Txt"
        ' TypeName gives the control's class name, so this branch runs only when that name is
        ' exactly "Text". The filter then holds two description|pattern pairs.
        If (TypeName(TB) = "Text") Then
            CD.Filter &= "|Text files|*.Txt"
            CD.FilterIndex = 3
            CD.DefaultExt = "Txt"
        End If
        On Error GoTo NOCancel
        If CD.ShowDialog() <> DialogResult.OK Then
            LoadTxtControl = False
            Exit Function
        End If
        Filename = CD.FileName
        LoadTxtControl = True
        Exit Function
NOCancel:
        LoadTxtControl = False
    End Function
    ''' <summary>
    ''' As in LoaddocControl, the dialog result is not checked before Filename is set.
    ''' </summary>
    Public Function LoadMdbControl(ByRef TB As System.Windows.Forms.Control, ByRef CD As OpenFileDialog, ByRef Filename As String) As Boolean
        '------------------------------------------------------
        ' PermetteCercare i pathfile
        '------------------------------------------------------

        On Error Resume Next
        On Error GoTo NOCancel
        CD.Filter = "Acces files|*.mdb"
        CD.FilterIndex = 2
        CD.DefaultExt = "mdb"
        CD.FileName = "*.mdb"

        If (TypeName(TB) = "Acces") Then
            CD.Filter &= "|Acces files|*.mdb"
            CD.FilterIndex = 3
            CD.DefaultExt = "mdb"
        End If
        On Error GoTo NOCancel
        CD.ShowDialog()
        Filename = CD.FileName
        LoadMdbControl = True
        Exit Function
NOCancel:
        LoadMdbControl = False
    End Function
    ''' <summary>
    ''' Until NOCancel is installed further down, Resume Next skips any error raised while setting
    ''' up the dialog.
    ''' </summary>
    Public Function LoadzipControl(ByRef TB As System.Windows.Forms.Control, ByRef CD As OpenFileDialog, ByRef Filename As String) As Boolean
        '------------------------------------------------------
        ' PermetteCercare i pathfile
        '------------------------------------------------------

        On Error Resume Next

        CD.Filter = "Zip files|*.zip"
        CD.FilterIndex = 2
        CD.DefaultExt = "zip"
        CD.FileName = "C:\coge\cogedati\*.zip"


        ' When this matches, a second pair is appended and DefaultExt becomes "ZIP Code".
        If (TypeName(TB) = "ZIP Code") Then
            CD.Filter &= "|Acces files|*.zip"
            CD.FilterIndex = 2
            CD.DefaultExt = "ZIP Code"
        End If
        ' Only errors raised from here onward return False.
        On Error GoTo NOCancel
        CD.ShowDialog()
        Filename = CD.FileName
        LoadzipControl = True
        Exit Function
NOCancel:
        LoadzipControl = False
    End Function

End Module
