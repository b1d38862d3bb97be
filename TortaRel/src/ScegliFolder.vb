' Lets the user pick a folder: BrowseFolder and BrowseFolderNew behave alike, showing a dialog
' supplied by the caller and returning the chosen path, or an empty string when the dialog is not
' confirmed. The module also declares the shell32 folder-browsing functions, structures and flag
' values.
Imports System
Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Module ScegliFolder

    ''' <summary>
    ''' Field order must match what SHBrowseForFolder expects, because the structure is passed to it
    ''' by reference; handles and pointers are held as 32-bit Integers.
    ''' </summary>
    Public Structure BROWSEINFO
        Public hOwner As Integer
        Public pidlRoot As Integer
        Public pszDisplayName As String
        Public lpszTitle As String
        Public ulFlags As Integer
        Public lpfn As Integer
        Public lParam As Integer
        Public iImage As Integer
    End Structure

    Public Structure ITEMIDLIST
        Public mkid As SHITEMID
    End Structure
    Public Structure SHITEMID
        Public cb As Integer
        Public abID As Byte
    End Structure


    Public Declare Function SHGetPathFromIDList Lib "shell32.dll" Alias "SHGetPathFromIDListA" (ByVal pidl As Integer, ByVal pszPath As String) As Integer
    Public Declare Function SHGetSpecialFolderLocation Lib "shell32.dll" (ByVal hwndOwner As Integer, ByVal nFolder As Integer, ByRef pidl As ITEMIDLIST) As Integer

    ''' <summary>
    ''' Bit flags for the ulFlags field of BROWSEINFO; they can be combined with Or.
    ''' </summary>
    Public Const BIF_RETURNONLYFSDIRS = &H1
    Public Const BIF_DONTGOBELOWDOMAIN = 2
    Public Const BIF_STATUSTEXT = 4
    Public Const BIF_RETURNFSANCESTORS = 8
    Public Const BIF_BROWSEFORCOMPUTER = &H1000
    Public Const BIF_BROWSEFORPRINTER = &H2000

    Public Declare Function SHBrowseForFolder Lib "shell32.dll" Alias "SHBrowseForFolderA" (ByRef lpBrowseInfo As BROWSEINFO) As Integer
    ''' <summary>
    ''' The parameter has no declared type, so ShowDialog and SelectedPath are resolved by late
    ''' binding at run time; any result other than OK leaves the empty string.
    ''' </summary>
    Public Function BrowseFolderNew(ByVal FolderBrowserDialog1) As String
        BrowseFolderNew = ""
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
            BrowseFolderNew = FolderBrowserDialog1.SelectedPath
        End If
    End Function

    Public Function BrowseFolder(ByVal FolderBrowserDialog1) As String
        BrowseFolder = ""
        If FolderBrowserDialog1.ShowDialog() = DialogResult.OK Then
            BrowseFolder = FolderBrowserDialog1.SelectedPath
        End If
    End Function
End Module
