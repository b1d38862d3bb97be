' Stand-in for Excel (Microsoft.Office.Interop.Excel), which can't run here: the application,
' workbooks and sheets that the parts drive. A workbook is a real .xlsx held by ClosedXML: a
' template opens from its file, SaveCopyAs writes the file. No formula engine of its own and no
' rendering: Visible, windows and tab scrolling only keep their state.
Imports System.Runtime.InteropServices
Imports ClosedXML.Excel

Namespace Global.Microsoft.Office.Interop.Excel

    <ProgId("Excel.Application")>
    Public Class Application
        Friend ReadOnly Books As New List(Of Workbook)
        Friend ActiveBook As Workbook
        Friend Clipboard As Range

        Public Property Visible As Boolean
        ''' <summary>
        ''' Nothing here reads this flag, so no prompt is ever shown or suppressed, unlike Excel.
        ''' </summary>
        Public Property DisplayAlerts As Boolean = True
        Public Property SheetsInNewWorkbook As Integer = 1

        Public ReadOnly Property Application As Application
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property Parent As Application
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property Workbooks As New Workbooks(Me)

        Public ReadOnly Property ActiveWorkbook As Workbook
            Get
                Return ActiveBook
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As Object
            Get
                Return ActiveBook?.ActiveSheet
            End Get
        End Property

        Friend ReadOnly Property Sheet As Worksheet
            Get
                If ActiveBook Is Nothing Then Throw New COMException("No workbook is open.")
                Return ActiveBook.ActiveWs
            End Get
        End Property

        Public ReadOnly Property Sheets As Sheets
            Get
                Return ActiveBook.Sheets
            End Get
        End Property

        Public ReadOnly Property Worksheets As Sheets
            Get
                Return ActiveBook.Sheets
            End Get
        End Property

        Public ReadOnly Property ActiveWindow As Window
            Get
                Return ActiveBook?.Windows(1)
            End Get
        End Property

        Public ReadOnly Property Windows As Windows
            Get
                Return ActiveBook?.Windows
            End Get
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return Sheet.Cells
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return Sheet.Columns
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return Sheet.Rows
            End Get
        End Property

        Public ReadOnly Property Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
            Get
                Return Sheet.Range(Cell1, Cell2)
            End Get
        End Property

        ' The code also reaches a range as MyXl.Application(address).
        Default Public ReadOnly Property Item(Cell1 As Object) As Range
            Get
                Return Sheet.Range(Cell1)
            End Get
        End Property

        Public ReadOnly Property Selection As Object
            Get
                Return Sheet.Sel
            End Get
        End Property

        Public ReadOnly Property ActiveCell As Range
            Get
                Return Sheet.Active
            End Get
        End Property

        ' Formulas are evaluated by ClosedXML when a cell is read, so there is nothing to redo.
        Public Sub Calculate()
        End Sub

        ''' <summary>
        ''' Closes every workbook unsaved and without asking, whatever DisplayAlerts holds; Excel
        ''' prompts for unsaved changes while alerts are on.
        ''' </summary>
        Public Sub Quit()
            For Each b In Books.ToArray()
                b.Close(False)
            Next
        End Sub

        ' A Windows path given by the code (C:\Coge\Files\X.xlsx) as this machine spells it.
        Friend Shared Function LocalPath(p As String) As String
            If IO.Path.DirectorySeparatorChar = "/"c Then Return p.Replace("\"c, "/"c)
            Return p
        End Function
    End Class

    ' Excel's Global object: a module-level instance is made by 002's UpgradeSupport.
    Public Class [Global]
    End Class

    Public Class Workbooks
        Implements IEnumerable
        Private ReadOnly App As Application

        Friend Sub New(app As Application)
            Me.App = app
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return App.Books.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object) As Workbook
            Get
                ' A name that isn't open throws InvalidOperationException, and an index out of
                ' range throws ArgumentOutOfRangeException; Excel raises a COM error ("subscript
                ' out of range") for both.
                If TypeOf Index Is String Then Return App.Books.First(Function(b) String.Equals(b.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                Return App.Books(CInt(Index) - 1)
            End Get
        End Property

        ' A new workbook: from the template file when one is named (the file is left untouched),
        ' else with SheetsInNewWorkbook empty sheets.
        Public Function Add(Optional Template As Object = Nothing) As Workbook
            ' A numeric Template, such as xlWBATWorksheet, is ignored here and gives
            ' SheetsInNewWorkbook sheets; in Excel it makes a workbook with one sheet of that
            ' type.
            Dim xl As XLWorkbook
            Dim name As String
            If TypeOf Template Is String Then
                xl = New XLWorkbook(Application.LocalPath(CStr(Template)))
                name = IO.Path.GetFileNameWithoutExtension(Application.LocalPath(CStr(Template))) & (App.Books.Count + 1)
            Else
                xl = New XLWorkbook()
                For i = 1 To Math.Max(1, App.SheetsInNewWorkbook)
                    xl.Worksheets.Add("Foglio" & i)
                Next
                name = "Cartel" & (App.Books.Count + 1)
            End If
            Return New Workbook(App, xl, name, "")
        End Function

        Public Function Open(Filename As String) As Workbook
            Dim path = Application.LocalPath(Filename)
            Return New Workbook(App, New XLWorkbook(path), IO.Path.GetFileName(path), path)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return App.Books.ToList().GetEnumerator()
        End Function
    End Class

    <ProgId("Excel.Sheet")>
    Public Class Workbook
        Friend ReadOnly XL As XLWorkbook
        Friend ReadOnly App As Application
        Friend ActiveWs As Worksheet
        Private ReadOnly Wrappers As New Dictionary(Of IXLWorksheet, Worksheet)
        Private ReadOnly MyWindows As Windows

        Public ReadOnly Property Name As String
        Public ReadOnly Property FullName As String

        ' CreateObject("Excel.Sheet"): a workbook with one sheet in an Excel of its own.
        Public Sub New()
            Me.New(New Application(), CreateBlank(), "Foglio1", "")
        End Sub

        Private Shared Function CreateBlank() As XLWorkbook
            Dim xl As New XLWorkbook()
            xl.Worksheets.Add("Foglio1")
            Return xl
        End Function

        Friend Sub New(app As Application, xl As XLWorkbook, name As String, fullName As String)
            Me.App = app
            Me.XL = xl
            Me.Name = name
            Me.FullName = fullName
            MyWindows = New Windows(New Window(Me))
            Dim first = xl.Worksheets.FirstOrDefault(Function(s) s.TabActive)
            ActiveWs = Wrap(If(first, xl.Worksheets.First()))
            app.Books.Add(Me)
            app.ActiveBook = Me
        End Sub

        Friend Function Wrap(ws As IXLWorksheet) As Worksheet
            Dim w As Worksheet = Nothing
            If Not Wrappers.TryGetValue(ws, w) Then
                w = New Worksheet(Me, ws)
                Wrappers(ws) = w
            End If
            Return w
        End Function

        Public ReadOnly Property Application As Application
            Get
                Return App
            End Get
        End Property

        Public ReadOnly Property Worksheets As Sheets
            Get
                Return New Sheets(Me)
            End Get
        End Property

        Public ReadOnly Property Sheets As Sheets
            Get
                Return New Sheets(Me)
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As Object
            Get
                Return ActiveWs
            End Get
        End Property

        ' The code reaches the application's workbook as xlBook.ActiveWorkbook.
        Public ReadOnly Property ActiveWorkbook As Workbook
            Get
                Return App.ActiveWorkbook
            End Get
        End Property

        ' ... and the active sheet's cells as xlBook.Cells.
        Public ReadOnly Property Cells As Range
            Get
                Return ActiveWs.Cells
            End Get
        End Property

        Public ReadOnly Property Names As New Names(Me)

        Public ReadOnly Property Windows As Windows
            Get
                Return MyWindows
            End Get
        End Property

        Public Sub Activate()
            App.ActiveBook = Me
        End Sub

        Public Sub SaveCopyAs(Filename As String)
            XL.SaveAs(Application.LocalPath(Filename))
        End Sub

        Public Sub Close(Optional SaveChanges As Object = Nothing, Optional Filename As Object = Nothing)
            ' With SaveChanges omitted, changes are discarded silently, where Excel prompts while
            ' alerts are on. A never-saved workbook with no Filename is closed unsaved, where
            ' Excel would ask for a name.
            If TypeOf SaveChanges Is Boolean AndAlso CBool(SaveChanges) Then
                Dim target = If(TypeOf Filename Is String, Application.LocalPath(CStr(Filename)), FullName)
                If target <> "" Then XL.SaveAs(target)
            End If
            App.Books.Remove(Me)
            If App.ActiveBook Is Me Then App.ActiveBook = App.Books.LastOrDefault()
        End Sub
    End Class

    Public Class Sheets
        Implements IEnumerable
        Private ReadOnly Book As Workbook
        Private ReadOnly Only As Worksheet

        Friend Sub New(book As Workbook, Optional only As Worksheet = Nothing)
            Me.Book = book
            Me.Only = only
        End Sub

        Private ReadOnly Property List As List(Of Worksheet)
            Get
                If Only IsNot Nothing Then Return New List(Of Worksheet) From {Only}
                Return Book.XL.Worksheets.OrderBy(Function(s) s.Position).Select(Function(s) Book.Wrap(s)).ToList()
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(Index As Object) As Object
            Get
                If TypeOf Index Is String Then
                    Dim found = List.FirstOrDefault(Function(s) String.Equals(s.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                    If found Is Nothing Then Throw New COMException("Sheet '" & CStr(Index) & "' not found.", &H8002000B)
                    Return found
                End If
                Return List(CInt(Index) - 1)
            End Get
        End Property

        ' New sheets go before the active sheet unless Before or After names another; the last one
        ' added becomes active and is returned.
        Public Function Add(Optional Before As Object = Nothing, Optional After As Object = Nothing, Optional Count As Object = Nothing, Optional Type As Object = Nothing) As Object
            Dim position As Integer
            If TypeOf After Is Worksheet Then
                position = DirectCast(After, Worksheet).XL.Position + 1
            ElseIf TypeOf Before Is Worksheet Then
                position = DirectCast(Before, Worksheet).XL.Position
            Else
                position = Book.ActiveWs.XL.Position
            End If
            Dim added As Worksheet = Nothing
            ' A Count of any other numeric type, such as Double or Decimal, adds one sheet here;
            ' Excel converts it to a number.
            For i = 1 To If(TypeOf Count Is Integer OrElse TypeOf Count Is Short, CInt(Count), 1)
                added = Book.Wrap(Book.XL.Worksheets.Add(Worksheet.NewName(Book), position))
            Next
            added.Activate()
            Return added
        End Function

        Public ReadOnly Property HPageBreaks As HPageBreaks
            Get
                Return New HPageBreaks(If(Only, Book.ActiveWs))
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator()
        End Function
    End Class

    Public Class Worksheet
        Friend ReadOnly XL As IXLWorksheet
        Friend ReadOnly Book As Workbook
        Friend Sel As Range
        Friend Active As Range

        Friend Sub New(book As Workbook, xl As IXLWorksheet)
            Me.Book = book
            Me.XL = xl
            Sel = New Range(Me, 1, 1, 1, 1)
            Active = Sel
        End Sub

        Friend Shared Function NewName(book As Workbook) As String
            Dim n = book.XL.Worksheets.Count + 1
            While book.XL.Worksheets.Contains("Foglio" & n)
                n += 1
            End While
            Return "Foglio" & n
        End Function

        Public Property Name As String
            Get
                Return XL.Name
            End Get
            Set(value As String)
                XL.Name = value
            End Set
        End Property

        Public ReadOnly Property Application As Application
            Get
                Return Book.App
            End Get
        End Property

        Public ReadOnly Property Range(Cell1 As Object, Optional Cell2 As Object = Nothing) As Range
            Get
                Dim r = ExcelAddress.Resolve(Me, Cell1)
                If Cell2 Is Nothing OrElse TypeOf Cell2 Is System.Reflection.Missing Then Return r
                Dim r2 = ExcelAddress.Resolve(Me, Cell2)
                Return New Range(Me, Math.Min(r.R1, r2.R1), Math.Min(r.C1, r2.C1), Math.Max(r.R2, r2.R2), Math.Max(r.C2, r2.C2))
            End Get
        End Property

        ' The code also reaches a range as xlSheet(address).
        Default Public ReadOnly Property Item(Cell1 As Object) As Range
            Get
                Return Range(Cell1)
            End Get
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, 1, 1, ExcelAddress.MaxRow, ExcelAddress.MaxCol)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Me, 1, 1, ExcelAddress.MaxRow, ExcelAddress.MaxCol, RangeKind.Columns)
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Me, 1, 1, ExcelAddress.MaxRow, ExcelAddress.MaxCol, RangeKind.Rows)
            End Get
        End Property

        Public ReadOnly Property UsedRange As Range
            Get
                Dim used = XL.RangeUsed()
                If used Is Nothing Then Return New Range(Me, 1, 1, 1, 1)
                Return New Range(Me, used.RangeAddress.FirstAddress.RowNumber, used.RangeAddress.FirstAddress.ColumnNumber,
                                 used.RangeAddress.LastAddress.RowNumber, used.RangeAddress.LastAddress.ColumnNumber)
            End Get
        End Property

        ' The code also asks a sheet for the application's selection.
        Public ReadOnly Property Selection As Object
            Get
                Return Book.App.Selection
            End Get
        End Property

        Public ReadOnly Property PageSetup As New PageSetup(Me)

        Public Sub Activate()
            Book.ActiveWs = Me
            Book.Activate()
            For Each s In Book.XL.Worksheets
                s.TabActive = s Is XL
                s.TabSelected = s Is XL
            Next
        End Sub

        ''' <summary>
        ''' Replace is ignored: the sheet always becomes the only selected one, whereas Excel with
        ''' Replace False adds it to the selected group.
        ''' </summary>
        Public Sub [Select](Optional Replace As Object = Nothing)
            Activate()
        End Sub

        Public Sub Delete()
            ' Deletes without confirmation whatever DisplayAlerts holds; Excel asks first while
            ' alerts are on.
            Dim position = XL.Position
            XL.Delete()
            If Book.ActiveWs Is Me AndAlso Book.XL.Worksheets.Count > 0 Then
                Book.Wrap(Book.XL.Worksheets.OrderBy(Function(s) s.Position).ElementAt(Math.Min(position, Book.XL.Worksheets.Count) - 1)).Activate()
            End If
        End Sub

        ' A copy of the sheet before or after another; with neither, in a new workbook.
        Public Sub Copy(Optional Before As Object = Nothing, Optional After As Object = Nothing)
            Dim target As Worksheet = If(TryCast(After, Worksheet), TryCast(Before, Worksheet))
            If target Is Nothing Then
                Dim book As New Workbook(Application, New XLWorkbook(), "Cartel" & (Application.Books.Count + 1), "")
                book.Wrap(XL.CopyTo(book.XL, Name)).Activate()
                Return
            End If
            Dim position = target.XL.Position + If(TypeOf After Is Worksheet, 1, 0)
            Dim n = 2
            While target.Book.XL.Worksheets.Contains(Name & " (" & n & ")")
                n += 1
            End While
            target.Book.Wrap(XL.CopyTo(target.Book.XL, Name & " (" & n & ")", position)).Activate()
        End Sub

        Public Sub Move(Optional Before As Object = Nothing, Optional After As Object = Nothing)
            ' With neither argument nothing moves; in Excel the sheet moves into a new workbook.
            If TypeOf After Is Worksheet Then
                XL.Position = DirectCast(After, Worksheet).XL.Position + If(DirectCast(After, Worksheet).XL.Position < XL.Position, 1, 0)
            ElseIf TypeOf Before Is Worksheet Then
                XL.Position = DirectCast(Before, Worksheet).XL.Position
            End If
        End Sub

        ' Pastes what Copy put on the clipboard at Destination, or at the active cell.
        Public Sub Paste(Optional Destination As Object = Nothing, Optional Link As Object = Nothing)
            ' Link is ignored, where Excel with Link True pastes a link to the source. With no
            ' Destination the paste goes to the active cell, not to the current selection as in
            ' Excel.
            Dim source = Book.App.Clipboard
            Dim target = If(TryCast(Destination, Range), Active)
            If source IsNot Nothing Then source.CopyTo(target, True) : Return
            ' Otherwise what the program put on the system clipboard (a grid's GetClipboardContent):
            ' rows of tab-separated text, from the target cell on, numbers and dates typed as Excel
            ' types them.
            Dim testo = System.Windows.Forms.Clipboard.GetText()
            If String.IsNullOrEmpty(testo) Then Throw New COMException("Paste method of Worksheet class failed")
            Dim righe = testo.Replace(vbCrLf, vbLf).TrimEnd(ChrW(10)).Split(ChrW(10))
            For r = 0 To righe.Length - 1
                Dim celle = righe(r).Split(ChrW(9))
                For c = 0 To celle.Length - 1
                    Dim numero As Double, data As Date, v As Object = celle(c)
                    If Double.TryParse(celle(c), numero) Then
                        v = numero
                    ElseIf Date.TryParse(celle(c), data) Then
                        v = data
                    End If
                    Excel.Range.SetCell(XL.Cell(target.R1 + r, target.C1 + c), If(celle(c) = "", Nothing, v))
                Next
            Next
        End Sub
    End Class

    Public Class Window
        Private ReadOnly Book As Workbook

        Friend Sub New(book As Workbook)
            Me.Book = book
        End Sub

        Public Property Visible As Boolean = True

        Public ReadOnly Property SelectedSheets As Sheets
            Get
                Return New Sheets(Book, Book.ActiveWs)
            End Get
        End Property

        Public Property Zoom As Object
            Get
                Return Book.ActiveWs.XL.SheetView.ZoomScale
            End Get
            Set(value As Object)
                Book.ActiveWs.XL.SheetView.ZoomScale = CInt(value)
            End Set
        End Property

        ' Freezes the rows above and the columns left of the active cell.
        Public Property FreezePanes As Boolean
            Get
                Return Book.ActiveWs.XL.SheetView.SplitRow > 0 OrElse Book.ActiveWs.XL.SheetView.SplitColumn > 0
            End Get
            Set(value As Boolean)
                Dim ws = Book.ActiveWs
                If value Then
                    ws.XL.SheetView.Freeze(ws.Active.R1 - 1, ws.Active.C1 - 1)
                Else
                    ws.XL.SheetView.Freeze(0, 0)
                End If
            End Set
        End Property

        ' Only scrolls the tab bar on screen.
        Public Sub ScrollWorkbookTabs(Optional Sheets As Object = Nothing, Optional Position As Object = Nothing)
        End Sub
    End Class

    Public Class Windows
        Private ReadOnly Only As Window

        Friend Sub New(only As Window)
            Me.Only = only
        End Sub

        Default Public ReadOnly Property Item(Index As Object) As Window
            Get
                ' Only index 1 is accepted, and a window name throws on CInt; Excel also finds
                ' windows by caption.
                If CInt(Index) <> 1 Then Throw New COMException("Window " & CStr(Index) & " doesn't exist.")
                Return Only
            End Get
        End Property
    End Class

    Public Class Names
        Implements IEnumerable
        Private ReadOnly Book As Workbook

        Friend Sub New(book As Workbook)
            Me.Book = book
        End Sub

        Default Public ReadOnly Property Item(Index As Object) As Name
            Get
                ' A number is taken as a name through CStr, where Excel returns the name at that
                ' position.
                Return New Name(Book, Book.XL.NamedRange(CStr(Index)))
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Book.XL.NamedRanges.Select(Function(n) New Name(Book, n)).ToList().GetEnumerator()
        End Function
    End Class

    Public Class Name
        Private ReadOnly Book As Workbook
        Private ReadOnly XLName As IXLNamedRange

        Friend Sub New(book As Workbook, xlName As IXLNamedRange)
            Me.Book = book
            Me.XLName = xlName
        End Sub

        Public ReadOnly Property Name As String
            Get
                Return XLName.Name
            End Get
        End Property

        Public ReadOnly Property NameLocal As String
            Get
                Return XLName.Name
            End Get
        End Property

        Public ReadOnly Property RefersTo As String
            Get
                Return "=" & XLName.RefersTo
            End Get
        End Property

        Public ReadOnly Property RefersToRange As Range
            Get
                Dim r = XLName.Ranges.First()
                Dim ws = Book.Wrap(r.Worksheet)
                Return New Range(ws, r.RangeAddress.FirstAddress.RowNumber, r.RangeAddress.FirstAddress.ColumnNumber,
                                 r.RangeAddress.LastAddress.RowNumber, r.RangeAddress.LastAddress.ColumnNumber)
            End Get
        End Property

        Public Sub Delete()
            Book.XL.NamedRanges.Delete(XLName.Name)
        End Sub
    End Class

    Public Class PageSetup
        Private ReadOnly Sheet As Worksheet

        Friend Sub New(sheet As Worksheet)
            Me.Sheet = sheet
        End Sub

        Public Property PrintArea As String
            Get
                ' Gives relative addresses such as A1:D20, while Excel returns absolute ones such
                ' as $A$1:$D$20.
                Return String.Join(",", Sheet.XL.PageSetup.PrintAreas.Select(Function(a) a.RangeAddress.ToStringRelative()))
            End Get
            Set(value As String)
                Sheet.XL.PageSetup.PrintAreas.Clear()
                If Not String.IsNullOrEmpty(value) Then Sheet.XL.PageSetup.PrintAreas.Add(value.Replace("$", ""))
            End Set
        End Property
    End Class

    Public Class HPageBreaks
        Private ReadOnly Sheet As Worksheet

        Friend Sub New(sheet As Worksheet)
            Me.Sheet = sheet
        End Sub

        ' A page break above the row of Before.
        Public Function Add(Before As Object) As Object
            Sheet.XL.PageSetup.AddHorizontalPageBreak(DirectCast(Before, Range).R1 - 1)
            ' Returns Nothing, where Excel returns the new HPageBreak object.
            Return Nothing
        End Function
    End Class

End Namespace
