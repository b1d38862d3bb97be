' Collects Win32 list-view, header, font and window-positioning message numbers and flags, the
' user32, gdi32 and comctl32 declarations that send them, and the structures those calls marshal,
' plus one routine that gives a grid a fixed look. A caller fills a structure, sets its mask field
' to say which members are valid, and sends one of the LVM_ or HDM_ constants through the
' SendMessage declaration whose lParam type matches that structure. The window style constants
' work with GetWindowLong, SetWindowLong and SetWindowPos. The font constants go with
' CreateFontIndirect, WM_SETFONT and DeleteObject. InitializeDataGridView stands apart: it
' resolves every member of its argument at run time and sets behaviour and cell styles in one
' pass.
Imports System.Runtime.InteropServices

Module Globali

#Region "VARIABILI GLOBALI"
#End Region

#Region "TIPI DI VARIABILE"
#End Region

#Region "COSTANTI"
    ''' <summary>
    ''' Each LVM_ message number below is this base plus an offset; for example LVM_GETHEADER is
    ''' &amp;H1000 + 31 = &amp;H101F (4127). The @ type character makes those constants Decimal, so
    ''' they are converted when passed to the Integer wMsg parameter of the SendMessage
    ''' declarations.
    ''' </summary>
    Public Const LVM_FIRST = &H1000
    Public Const LVM_GETHEADER@ = (LVM_FIRST + 31)
    Public Const LVM_GETITEM@ = (LVM_FIRST + 5)
    Public Const LVM_SETITEM@ = (LVM_FIRST + 6)
    Public Const LVM_INSERTITEM@ = (LVM_FIRST + 7)
    Public Const LVM_FINDITEM@ = (LVM_FIRST + 13)
    ''' <summary>
    ''' Sent with one or more LVNI_ flags in lParam; wParam gives the item index to search from, and
    ''' -1 starts before the first item.
    ''' </summary>
    Public Const LVM_GETNEXTITEM@ = (LVM_FIRST + 12)
    ''' <summary>
    ''' wParam is a mask of the extended bits to change and lParam their new values; for example
    ''' FULLROWSELECT Or GRIDLINES gives &amp;H20 Or &amp;H1 = &amp;H21.
    ''' </summary>
    Public Const LVM_SETEXTENDEDLISTVIEWSTYLE@ = (LVM_FIRST + 54)
    Public Const LVM_GETEXTENDEDLISTVIEWSTYLE@ = (LVM_FIRST + 55)
    Public Const LVM_GETITEMSTATE@ = (LVM_FIRST + 44)
    Public Const LVM_GETITEMTEXT@ = (LVM_FIRST + 45)
    ''' <summary>
    ''' With GWL_STYLE, a header's style word read by GetWindowLong can have HDS_BUTTONS (&amp;H2)
    ''' or HDS_HOTTRACK (&amp;H4) OR-ed in and be written back with SetWindowLong.
    ''' </summary>
    Public Const HDS_BUTTONS As Integer = &H2
    ' // Values for GWL_STYLE for TreeView controls
    ' // Modified for HeaderControl
    Public Const GWL_STYLE As Short = -16
    ''' <summary>
    ''' lParam of this message is the new width in pixels, or LVSCW_AUTOSIZE (-1) to fit the
    ''' contents, or LVSCW_AUTOSIZE_USEHEADER (-2) to also fit the header text.
    ''' </summary>
    Public Const LVM_SETCOLUMNWIDTH@ = (LVM_FIRST + 30)

    Public Const LVIF_INDENT = &H10
    Public Const LVNI_ALL = &H0
    Public Const LVNI_FOCUSED = &H1
    Public Const LVNI_SELECTED = &H2
    Public Const LVNI_CUT = &H4
    Public Const LVNI_DROPHILITED = &H8

    Public Const LVNI_ABOVE = &H100
    Public Const LVNI_BELOW = &H200
    Public Const LVNI_TOLEFT = &H400
    Public Const LVNI_TORIGHT = &H800

    Public Const LVS_EX_FULLROWSELECT = &H20
    Public Const LVS_EX_GRIDLINES = &H1
    Public Const LVS_EX_TRACKSELECT = &H8
    Public Const LVS_EX_HEADERDRAGDROP = &H10
    Public Const LVS_EX_CHECKBOXES = &H4
    Public Const LVS_EX_SUBITEMIMAGES = &H2
    ''' <summary>
    ''' Checkbox state sits in bits 12 to 15 of LVITEM.state, so stateMask uses this value; the
    ''' state image index is shifted left 12, e.g. index 2 gives &amp;H2000.
    ''' </summary>
    Public Const LVIS_STATEIMAGEMASK = &HF000
    Public Const LVSCW_AUTOSIZE As Short = -1
    Public Const LVSCW_AUTOSIZE_USEHEADER As Short = -2

    Public Const ICC_LISTVIEW_CLASSES = &H1 ' listview, header
    ''' <summary>
    ''' Passed as the colour to LVM_SETTEXTBKCOLOR, -1 draws item text with no background fill.
    ''' </summary>
    Public Const CLR_NONE = -1
    ''' <summary>
    ''' The A and W forms differ in whether the LVBKIMAGE string is ANSI or Unicode; the
    ''' declarations here call SendMessageA, so the A value (also LVM_SETBKIMAGE, &amp;H1044) is the
    ''' one that pairs with them.
    ''' </summary>
    Public Const LVM_SETBKIMAGEA As Decimal = LVM_FIRST + 68
    Public Const LVM_SETBKIMAGEW As Decimal = LVM_FIRST + 138
    Public Const LVM_GETBKIMAGEA As Decimal = LVM_FIRST + 69
    Public Const LVM_GETBKIMAGEW As Decimal = LVM_FIRST + 139
    ''' <summary>
    ''' LVBKIMAGE.uFlags combines one source value with one style value, each isolated by its mask;
    ''' for example a tiled image from a path is &amp;H2 Or &amp;H10 = &amp;H12.
    ''' </summary>
    Public Const LVBKIF_SOURCE_NONE = &H0
    Public Const LVBKIF_SOURCE_HBITMAP = &H1
    Public Const LVBKIF_SOURCE_URL = &H2
    Public Const LVBKIF_SOURCE_MASK = &H3
    Public Const LVBKIF_STYLE_NORMAL = &H0
    Public Const LVBKIF_STYLE_TILE = &H10
    Public Const LVBKIF_STYLE_MASK = &H10
    Public Const LVM_SETBKIMAGE = (LVM_FIRST + 68)
    Public Const LVM_GETBKIMAGE = (LVM_FIRST + 69)
    Public Const LVM_GETCOLUMN@ = (LVM_FIRST + 25)
    Public Const LVM_GETCOLUMNORDERARRAY@ = (LVM_FIRST + 59)
    Public Const LVM_GETTEXTCOLOR@ = (LVM_FIRST + 35)
    Public Const LVM_SETTEXTCOLOR@ = (LVM_FIRST + 36)
    Public Const LVM_GETTEXTBKCOLOR@ = (LVM_FIRST + 37)
    Public Const LVM_SETTEXTBKCOLOR@ = (LVM_FIRST + 38)
    Public Const LVM_REDRAWITEMS@ = (LVM_FIRST + 21)
    Public Const LVCF_TEXT = &H4
    Public Const FW_NORMAL As Short = 400
    Public Const FW_BOLD As Short = 700
    Public Const WM_SETFONT = &H30
    Public Const WM_GETFONT = &H31
    Public Const LF_FACESIZE As Short = 32
    Public Const HDS_HOTTRACK As Integer = &H4
    Public Const HDI_BITMAP As Integer = &H10
    Public Const HDI_IMAGE As Integer = &H20
    Public Const HDI_ORDER As Integer = &H80
    Public Const HDI_FORMAT As Integer = &H4
    Public Const HDI_TEXT As Integer = &H2
    Public Const HDI_WIDTH As Integer = &H1
    ''' <summary>
    ''' Shares the value 1 with HDI_WIDTH, so either name sets the same mask bit that makes
    ''' HD_ITEM.cxy meaningful.
    ''' </summary>
    Public Const HDI_HEIGHT As Integer = HDI_WIDTH
    Public Const HDF_LEFT As Short = &H0
    Public Const HDF_RIGHT As Short = &H1
    Public Const HDF_IMAGE As Integer = &H800
    Public Const HDF_BITMAP_ON_RIGHT As Integer = &H1000
    Public Const HDF_BITMAP As Integer = &H2000
    Public Const HDF_STRING As Integer = &H4000
    Public Const HDM_FIRST As Integer = &H1200
    ''' <summary>
    ''' Equals &amp;H1204 and is sent with SendMessageHD, where HD_ITEM.mask, built from the HDI_
    ''' flags, names the fields read and Fmt combines HDF_ alignment and content flags.
    ''' </summary>
    Public Const HDM_SETITEM As Decimal = HDM_FIRST + 4
    ''' <summary>
    ''' After a style change, SetWindowPos with SWP_NOMOVE Or SWP_NOSIZE Or SWP_NOZORDER Or
    ''' SWP_DRAWFRAME = 2 + 1 + 4 + 32 = 39 keeps position, size and z-order and only redraws the
    ''' frame, so the new style shows.
    ''' </summary>
    Public Const SWP_DRAWFRAME As Integer = 32
    Public Const SWP_NOMOVE As Integer = 2
    Public Const SWP_NOSIZE As Integer = 1
    Public Const SWP_NOZORDER As Integer = 4
    Public Const SWP_FLAGS As Boolean = True

#End Region

#Region "ForceInitCommonControls"
    'The following are the two function calls needed in order to
    'set visual styles when running an application on the XP desktop
    Declare Sub InitCommonControls Lib "comctl32.dll" ()
    Declare Function InitCommonControlsEx Lib "comctl32.dll" (ByRef lpInitCtrls As tagINITCOMMONCONTROLSEX) As Boolean

    'Next sections are the functions necessary for
    'Listview and GridBox Background image (wallpaper)
    Declare Function SendMessageLVBKIMAGE Lib "user32" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByRef lParam As LVBKIMAGE) As Integer
    ''' <summary>
    ''' These four declarations share the SendMessageA entry point and differ in how lParam is
    ''' typed: ByRef marshals a structure and sends its address so the control can fill it, while
    ''' SendMessageLong passes a plain number. Declare uses ANSI strings by default, matching the A
    ''' entry point.
    ''' </summary>
    Declare Function SendMessageAny Lib "user32" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByRef lParam As LVITEM) As Integer
    Declare Function SendMessageHD Lib "user32" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByRef lParam As HD_ITEM) As Integer
    Declare Function SendMessageLong Lib "user32" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

    Declare Function GetWindowLong Lib "user32" Alias "GetWindowLongA" (ByVal hWnd As Integer, ByVal nIndex As Integer) As Integer
    ''' <summary>
    ''' Returns the previous value, which a caller can keep to restore the old style.
    ''' </summary>
    Declare Function SetWindowLong Lib "user32" Alias "SetWindowLongA" (ByVal hWnd As Integer, ByVal nIndex As Integer, ByVal dwNewLong As Integer) As Integer

    Declare Function SetWindowPos Lib "user32" (ByVal hWnd As Integer, ByVal hWndInsertAfter As Integer, ByVal X As Integer, ByVal Y As Integer, ByVal cx As Integer, ByVal cy As Integer, ByVal wFlags As Integer) As Integer
    ''' <summary>
    ''' CreateFontIndirect returns a font handle built from a LOGFONT; once given to a control with
    ''' WM_SETFONT the caller still owns it and must DeleteObject it when no control uses it.
    ''' SelectObject returns the object it replaced in a device context.
    ''' </summary>
    Declare Function SelectObject Lib "gdi32" (ByVal hdc As Integer, ByVal hObject As Integer) As Integer
    Declare Function DeleteObject Lib "gdi32" (ByVal hObject As Integer) As Integer
    Declare Function CreateFontIndirect Lib "gdi32" Alias "CreateFontIndirectA" (ByRef lpLogFont As LOGFONT) As Integer

    ''' <summary>
    ''' dwSize must hold this structure's size, 8 bytes, and dwICC a class flag such as
    ''' ICC_LISTVIEW_CLASSES before InitCommonControlsEx is called.
    ''' </summary>
    Public Structure tagINITCOMMONCONTROLSEX
        Dim dwSize As Integer ' size of this structure
        Dim dwICC As Integer '// flags indicating which classes to be initialized
    End Structure

    ''' <summary>
    ''' Field order is the memory layout sent to the control, since these structures use sequential
    ''' layout; cchImageMax is the buffer length of pszImage when reading the image back.
    ''' </summary>
    Public Structure LVBKIMAGE
        Dim uFlags As Integer
        Dim hBmp As Integer
        Dim pszImage As String
        Dim cchImageMax As Integer
        Dim xOffsetPercent As Integer
        Dim yOffsetPercent As Integer
    End Structure
    ''' <summary>
    ''' Five Integers (20 bytes), eight Bytes and a fixed 32-character inline face name make 60
    ''' bytes with ANSI marshalling; longer face names are cut to fit SizeConst. lfWeight takes
    ''' FW_NORMAL (400) or FW_BOLD (700).
    ''' </summary>
    Public Structure LOGFONT
        Dim lfHeight As Integer
        Dim lfWidth As Integer
        Dim lfEscapement As Integer
        Dim lfOrientation As Integer
        Dim lfWeight As Integer
        Dim lfItalic As Byte
        Dim lfUnderline As Byte
        Dim lfStrikeOut As Byte
        Dim lfCharSet As Byte
        Dim lfOutPrecision As Byte
        Dim lfClipPrecision As Byte
        Dim lfQuality As Byte
        Dim lfPitchAndFamily As Byte
        <MarshalAs(UnmanagedType.ByValTStr, SizeConst:=LF_FACESIZE)> Dim lfFaceName As String
    End Structure

    ''' <summary>
    ''' A mask containing LVCF_TEXT (&amp;H4) marks pszText and cchTextMax as the fields in use.
    ''' </summary>
    Public Structure LVCOLUMN
        Dim mask As Integer
        Dim Fmt As Integer
        Dim cx As Integer
        Dim pszText As String
        Dim cchTextMax As Integer
        Dim iSubItem As Integer
        Dim iImage As Integer
        Dim iOrder As Integer
    End Structure

    Public Structure HD_ITEM
        Dim mask As Integer
        Dim cxy As Integer
        Dim pszText As String
        Dim hbm As Integer
        Dim cchTextMax As Integer
        Dim Fmt As Integer
        Dim lParam As Integer
        Dim iImage As Integer
        Dim iOrder As Integer
    End Structure


    ''' <summary>
    ''' Fields are in Win32 order left, top, right, bottom; only their order and types matter to
    ''' native code.
    ''' </summary>
    Public Structure RECT
        Dim Left_Renamed As Integer
        Dim Top As Integer
        Dim Right_Renamed As Integer
        Dim Bottom As Integer
    End Structure

    ''' <summary>
    ''' mask says which fields the control reads or fills, e.g. LVIF_INDENT (&amp;H10) for iIndent;
    ''' iSubItem 0 addresses the item itself and higher values its columns.
    ''' </summary>
    Public Structure LVITEM
        Dim mask As Integer
        Dim iItem As Integer
        Dim iSubItem As Integer
        Dim state As Integer
        Dim stateMask As Integer
        Dim pszText As String
        Dim cchTextMax As Integer
        Dim iImage As Integer
        Dim lParam As Integer
        Dim iIndent As Integer
    End Structure
#End Region


#Region "LAYOUT GLOBALI"
    ''' <summary>
    ''' The argument is typed Object, so every member below is resolved at run time; an object
    ''' lacking one of them raises an exception at that line, after the earlier settings have
    ''' already been applied.
    ''' </summary>
    Public Sub InitializeDataGridView(dataGridView1 As Object)
        dataGridView1.BackgroundColor = Color.LightYellow
        dataGridView1.BorderStyle = BorderStyle.Fixed3D
        ' Copying selected cells puts the column header texts on the first line of the clipboard
        ' text.
        dataGridView1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        ' Cells stay editable because ReadOnly is False, yet the grid shows no new-row line and
        ' allows no row deletion; MultiSelect with FullRowSelect lets several whole rows be
        ' selected.
        dataGridView1.AllowUserToAddRows = False
        dataGridView1.AllowUserToDeleteRows = False
        dataGridView1.AllowUserToOrderColumns = True
        dataGridView1.ReadOnly = False
        dataGridView1.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        dataGridView1.MultiSelect = True
        dataGridView1.AutoSizeRowsMode = DataGridViewAutoSizeRowsMode.None
        dataGridView1.AllowUserToResizeColumns = True
        dataGridView1.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.EnableResizing
        dataGridView1.AllowUserToResizeRows = False
        dataGridView1.RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing

        ' Impostazione stili e colori righe e colonne
        Dim columnHeaderStyle As New DataGridViewCellStyle()
        Dim standardCellStyle As New DataGridViewCellStyle()
        Dim rowHeaderStyle As New DataGridViewCellStyle()

        columnHeaderStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        columnHeaderStyle.BackColor = SystemColors.ControlLight
        columnHeaderStyle.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        columnHeaderStyle.ForeColor = SystemColors.WindowText
        columnHeaderStyle.SelectionBackColor = SystemColors.ControlLight
        columnHeaderStyle.SelectionForeColor = SystemColors.ControlText
        ' Header and row-header text wraps while body cells stay on one line, and with
        ' AutoSizeRowsMode None row heights do not grow to fit.
        columnHeaderStyle.WrapMode = DataGridViewTriState.True
        dataGridView1.ColumnHeadersDefaultCellStyle = columnHeaderStyle

        standardCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        standardCellStyle.BackColor = SystemColors.Window
        standardCellStyle.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        standardCellStyle.ForeColor = Color.Black
        standardCellStyle.SelectionBackColor = SystemColors.ControlLight
        standardCellStyle.SelectionForeColor = SystemColors.ControlText
        standardCellStyle.WrapMode = DataGridViewTriState.False
        dataGridView1.DefaultCellStyle = standardCellStyle

        rowHeaderStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        rowHeaderStyle.BackColor = SystemColors.ControlLight
        rowHeaderStyle.Font = New Font("Microsoft Sans Serif", 8.25F, FontStyle.Regular, GraphicsUnit.Point, CType(0, Byte))
        rowHeaderStyle.ForeColor = SystemColors.WindowText
        rowHeaderStyle.SelectionBackColor = SystemColors.ControlLight
        rowHeaderStyle.SelectionForeColor = SystemColors.ControlText
        rowHeaderStyle.WrapMode = DataGridViewTriState.True
        dataGridView1.RowHeadersDefaultCellStyle = rowHeaderStyle


        ' New rows are cloned from this template, and a row's style takes precedence over a
        ' column's DefaultCellStyle, so such rows show this colour instead of the LightYellow set
        ' on the columns below.
        dataGridView1.RowTemplate.DefaultCellStyle.BackColor = Color.FromArgb(255, 255, 192)
        dataGridView1.RowTemplate.DefaultCellStyle.ForeColor = Color.Black
        dataGridView1.RowTemplate.DefaultCellStyle.SelectionBackColor = Color.LightGray
        dataGridView1.RowTemplate.DefaultCellStyle.SelectionForeColor = Color.Black


        ' Only columns present at call time get this colour, and with no columns the loop body
        ' never runs. The counter is the program's shared module counter i rather than a local, so
        ' it is left equal to ColumnCount afterwards.
        For i = 0 To dataGridView1.ColumnCount - 1
            dataGridView1.Columns(i).DefaultCellStyle.BackColor = Color.LightYellow
        Next
    End Sub


#End Region
End Module
