''' <summary>
''' Shows the Windows shell folder-picker dialog through ANSI shell32 entry points and returns the
''' chosen file-system path. BrowseFolder fills a BROWSEINFO, gets an item-id list from
''' SHBrowseForFolder, converts it to text with SHGetPathFromIDList, and then frees the list with
''' CoTaskMem. Handles and pointers are declared as Integer throughout the declarations and the
''' structure.
''' </summary>
Module ScegliFolder
    Public Declare Function SHGetPathFromIDList Lib "shell32.dll" Alias _
          "SHGetPathFromIDListA" (ByVal pidl As Integer, ByVal pszPath _
          As String) As Integer

    Public Declare Function SHGetSpecialFolderLocation Lib "shell32.dll" _
        (ByVal hwndOwner As Integer, ByVal nFolder As _
         Integer, ByRef pidl As ITEMIDLIST) As Integer

    Public Declare Function SHBrowseForFolder Lib "shell32.dll" _
        Alias "SHBrowseForFolderA" _
        (ByRef lpBrowseInfo As BROWSEINFO) As Integer

    ''' <summary>
    ''' Flags for BROWSEINFO.ulFlags, meant to be combined with Or. BrowseFolder uses only
    ''' BIF_RETURNONLYFSDIRS, which limits the choice to file-system folders.
    ''' </summary>
    Public Const BIF_RETURNONLYFSDIRS As Integer = 1
    Public Const BIF_DONTGOBELOWDOMAIN As Integer = 2
    Public Const BIF_STATUSTEXT As Integer = 4
    Public Const BIF_RETURNFSANCESTORS As Integer = 8
    Public Const BIF_BROWSEFORCOMPUTER As Integer = &H1000
    Public Const BIF_BROWSEFORPRINTER As Integer = &H2000
    Public Structure SHITEMID
        Dim cb As Integer
        Dim abID As Byte
    End Structure
    Public Structure ITEMIDLIST
        Dim mkid As SHITEMID
    End Structure
    Public Structure BROWSEINFO
        Dim hOwner As Integer
        Dim pidlRoot As Integer
        Dim pszDisplayName As String
        Dim lpszTitle As String
        Dim ulFlags As Integer
        Dim lpfn As Integer
        Dim lParam As Integer
        Dim iImage As Integer
    End Structure
    Public Function BrowseFolder(ByVal hWnd As Integer, ByVal szDialogTitle As String) As String
        Dim pathID As Integer
        Dim res As Integer
        Dim path As String
        Dim bInfo As BROWSEINFO
        bInfo.hOwner = 0
        bInfo.pidlRoot = 0
        ' Buffer of 260 characters that the dialog fills with the display name of the selected
        ' item.
        bInfo.pszDisplayName = Space$(260)
        bInfo.lpszTitle = ""
        bInfo.ulFlags = 0
        bInfo.lpfn = 0
        bInfo.lParam = 0
        bInfo.iImage = 0
        bInfo.hOwner = hWnd
        bInfo.lpszTitle = szDialogTitle
        bInfo.ulFlags = BIF_RETURNONLYFSDIRS
        ' The path comes back null-terminated inside this 1024-character buffer and is cut at the
        ' first Chr(0) below.
        path = Space$(1024)
        pathID = SHBrowseForFolder(bInfo)
        res = SHGetPathFromIDList(pathID, path)
        System.Runtime.InteropServices.Marshal.FreeCoTaskMem(New IntPtr(pathID))
        ' A nonzero result counts as success. A cancelled dialog yields a zero id list, the
        ' conversion then fails, and the function returns "".
        If res Then
            BrowseFolder = Left$(path, InStr(path, Chr(0)) - 1)
        Else
            BrowseFolder = ""
        End If
    End Function
End Module
