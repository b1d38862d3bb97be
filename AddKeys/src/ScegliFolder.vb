''' <summary>
''' Shows the Windows shell folder picker and turns the chosen item into a file system path.
''' BrowseFolder fills a BROWSEINFO record and passes it to SHBrowseForFolder. SHGetPathFromIDList
''' then converts the returned item list pointer into a 1024-character buffer, and the pointer is
''' freed with the COM task allocator. Of the BIF flags, only BIF_RETURNONLYFSDIRS is used here.
''' </summary>
Module ScegliFolder

    Declare Function SHGetPathFromIDList Lib "shell32.dll" Alias "SHGetPathFromIDListA" (ByVal pidl As Integer, ByVal pszPath As String) As Integer
    Declare Function SHGetSpecialFolderLocation Lib "shell32.dll" (ByVal hwndOwner As Integer, ByVal nFolder As Integer, ByRef pidl As ITEMIDLIST) As Integer
    Declare Function SHBrowseForFolder Lib "shell32.dll" Alias "SHBrowseForFolderA" (ByRef lpBrowseInfo As BROWSEINFO) As Integer

    Structure ITEMIDLIST
        Dim mkid As SHITEMID
    End Structure

    Structure SHITEMID
        Dim cb As Integer
        Dim abID As Byte
    End Structure

    Structure BROWSEINFO
        Dim hOwner As Integer
        Dim pidlRoot As Integer
        Dim pszDisplayName As String
        Dim lpszTitle As String
        Dim ulFlags As Integer
        Dim lpfn As Integer
        Dim lParam As Integer
        Dim iImage As Integer
    End Structure

    Public Const BIF_RETURNONLYFSDIRS = 1
    Public Const BIF_DONTGOBELOWDOMAIN = 2
    Public Const BIF_STATUSTEXT = 4
    Public Const BIF_RETURNFSANCESTORS = 8
    Public Const BIF_BROWSEFORCOMPUTER = &H1000
    Public Const BIF_BROWSEFORPRINTER = &H2000

    Public Function BrowseFolder(ByVal hWnd As Integer, ByVal szDialogTitle As String) As String

        Dim x As Integer
        Dim BI As BROWSEINFO
        Dim dwIList As Integer
        Dim szPath As String

        With BI
            .hOwner = 0
            .pidlRoot = 0
            .pszDisplayName = ""
            .lpszTitle = ""
            .ulFlags = 0
            .lpfn = 0
            .lParam = 0
            .iImage = 0

            .hOwner = hWnd
            .lpszTitle = szDialogTitle
            ' Restricts the choice to file system folders, which SHGetPathFromIDList can turn into
            ' a path.
            .ulFlags = ScegliFolder.BIF_RETURNONLYFSDIRS
        End With

        Dim dwIL As Integer
        ' The shell writes the ANSI path into this preallocated buffer, followed by a null
        ' character.
        szPath = Space(1024)

        dwIL = SHBrowseForFolder(BI)

        x = SHGetPathFromIDList(dwIL, szPath)
        System.Runtime.InteropServices.Marshal.FreeCoTaskMem(New IntPtr(dwIL))

        ' A zero result, as after a cancelled dialog, means no path was written, so the result is
        ' empty; otherwise the text is cut at the first null character.
        If x Then
            BrowseFolder = Left(szPath, InStr(szPath, vbNullChar) - 1)
        Else
            BrowseFolder = ""
        End If

    End Function

End Module
