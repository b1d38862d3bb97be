' Stand-in for Excel's Range and its Font, Interior and Borders: a rectangle of one sheet whose
' values, formulas and formats live in the ClosedXML workbook behind it.
Imports System.Runtime.InteropServices
Imports ClosedXML.Excel

Namespace Global.Microsoft.Office.Interop.Excel

    Friend Enum RangeKind
        Cells
        Rows
        Columns
    End Enum

    Friend Module ExcelAddress
        Public Const MaxRow As Integer = 1048576
        Public Const MaxCol As Integer = 16384

        Public Function ColName(c As Integer) As String
            Dim s = ""
            While c > 0
                s = Chr(65 + (c - 1) Mod 26) & s
                c = (c - 1) \ 26
            End While
            Return s
        End Function

        Private Function ColNumber(letters As String) As Integer
            Dim n = 0
            For Each ch In letters.ToUpperInvariant()
                n = n * 26 + (AscW(ch) - 64)
            Next
            Return n
        End Function

        ' One end of an A1 reference: "B7", "B" (a whole column) or "7" (a whole row).
        Private Function ParseEnd(part As String, ByRef r As Integer, ByRef c As Integer) As Boolean
            Dim m = Text.RegularExpressions.Regex.Match(part.Replace("$", "").Trim(), "^([A-Za-z]{0,3})(\d{0,7})$")
            If Not m.Success OrElse part.Trim() = "" Then Return False
            c = If(m.Groups(1).Value = "", 0, ColNumber(m.Groups(1).Value))
            r = If(m.Groups(2).Value = "", 0, CInt(m.Groups(2).Value))
            Return True
        End Function

        Public Function Resolve(ws As Worksheet, cell As Object) As Range
            If TypeOf cell Is Range Then Return DirectCast(cell, Range)
            Dim address = CStr(cell)
            Dim parts = address.Split(":"c)
            Dim r1, c1, r2, c2 As Integer
            If parts.Length <= 2 AndAlso ParseEnd(parts(0), r1, c1) AndAlso ParseEnd(parts(parts.Length - 1), r2, c2) Then
                If r1 = 0 AndAlso r2 = 0 Then Return New Range(ws, 1, c1, MaxRow, c2)
                If c1 = 0 AndAlso c2 = 0 Then Return New Range(ws, r1, 1, r2, MaxCol)
                If r1 > 0 AndAlso c1 > 0 AndAlso r2 > 0 AndAlso c2 > 0 Then
                    Return New Range(ws, Math.Min(r1, r2), Math.Min(c1, c2), Math.Max(r1, r2), Math.Max(c1, c2))
                End If
            End If
            Dim named = ws.Book.XL.NamedRanges.FirstOrDefault(Function(n) String.Equals(n.Name, address, StringComparison.OrdinalIgnoreCase))
            If named IsNot Nothing Then Return New Name(ws.Book, named).RefersToRange
            Throw New COMException("Method 'Range' of object '_Worksheet' failed (" & address & ")")
        End Function

        Public Function IsMissing(o As Object) As Boolean
            Return o Is Nothing OrElse TypeOf o Is System.Reflection.Missing
        End Function

        ' Excel's ColorIndex n is entry n + 7 of the workbook's indexed palette.
        Public Function PaletteColor(index As Object) As XLColor
            Return XLColor.FromIndex(CInt(index) + 7)
        End Function

        ''' <summary>
        ''' A colour that was not taken from the palette reads back as xlAutomatic here, where Excel
        ''' reports the nearest palette index.
        ''' </summary>
        Public Function PaletteIndex(color As XLColor) As Object
            If color.ColorType = XLColorType.Indexed Then Return color.Indexed - 7
            Return Constants.xlAutomatic
        End Function

        ' A colour lightened (tint above 0) or darkened (below 0) as Excel's TintAndShade does.
        Public Function Tinted(color As XLColor, tint As Double) As XLColor
            If tint = 0 Then Return color
            Dim c = color.Color
            Dim f = Function(v As Integer) CInt(If(tint > 0, v + (255 - v) * tint, v * (1 + tint)))
            Return XLColor.FromArgb(f(c.R), f(c.G), f(c.B))
        End Function
    End Module

    Public Class Range
        Implements IEnumerable

        Friend Const MaxRow As Integer = ExcelAddress.MaxRow
        Friend Const MaxCol As Integer = ExcelAddress.MaxCol
        Friend ReadOnly Sheet As Worksheet
        Friend ReadOnly R1, C1, R2, C2 As Integer
        Private ReadOnly Kind As RangeKind

        Friend Sub New(sheet As Worksheet, r1 As Integer, c1 As Integer, r2 As Integer, c2 As Integer, Optional kind As RangeKind = RangeKind.Cells)
            Me.Sheet = sheet
            Me.R1 = r1 : Me.C1 = c1 : Me.R2 = r2 : Me.C2 = c2
            Me.Kind = kind
        End Sub

        Private ReadOnly Property WholeRows As Boolean
            Get
                Return C1 = 1 AndAlso C2 = MaxCol
            End Get
        End Property

        Private ReadOnly Property WholeColumns As Boolean
            Get
                Return R1 = 1 AndAlso R2 = MaxRow
            End Get
        End Property

        Friend Function XL() As IXLRange
            Return Sheet.XL.Range(R1, C1, R2, C2)
        End Function

        ' The cells that hold anything: a range of whole rows or columns stops at the used area.
        Friend Iterator Function EachCell() As IEnumerable(Of IXLCell)
            Dim lastRow = R2, lastCol = C2
            If WholeRows OrElse WholeColumns Then
                Dim used = Sheet.XL.RangeUsed(XLCellsUsedOptions.All)
                If used Is Nothing Then Return
                lastRow = Math.Min(R2, used.RangeAddress.LastAddress.RowNumber)
                lastCol = Math.Min(C2, used.RangeAddress.LastAddress.ColumnNumber)
            End If
            For r = R1 To lastRow
                For c = C1 To lastCol
                    Yield Sheet.XL.Cell(r, c)
                Next
            Next
        End Function

        ' Where a format set on this range is kept.
        Friend Function Style() As IXLStyle
            Return StyleOf(R1, C1, R2, C2)
        End Function

        Friend Function StyleOf(top As Integer, left As Integer, bottom As Integer, right As Integer) As IXLStyle
            Dim full = top = 1 AndAlso bottom = MaxRow
            If full AndAlso left = 1 AndAlso right = MaxCol Then Return Sheet.XL.Style
            If full Then Return Sheet.XL.Columns(left, right).Style
            If left = 1 AndAlso right = MaxCol Then Return Sheet.XL.Rows(top, bottom).Style
            Return Sheet.XL.Range(top, left, bottom, right).Style
        End Function

        ''' <summary>
        ''' The format getters read only the top left cell, so a range whose cells differ reports
        ''' that one cell's setting, where Excel returns Null.
        ''' </summary>
        Friend ReadOnly Property FirstStyle As IXLStyle
            Get
                Return Sheet.XL.Cell(R1, C1).Style
            End Get
        End Property

        Public ReadOnly Property Application As Application
            Get
                Return Sheet.Book.App
            End Get
        End Property

        Public ReadOnly Property Worksheet As Worksheet
            Get
                Return Sheet
            End Get
        End Property

        Public ReadOnly Property Row As Integer
            Get
                Return R1
            End Get
        End Property

        Public ReadOnly Property Column As Integer
            Get
                Return C1
            End Get
        End Property

        ' Cells(r, c) counts from this range's top left corner; one index counts rows of a Rows
        ' range, columns of a Columns range, else cells left to right, top to bottom; an address
        ' ("B:AJ", "3:5", "A1") is read relative to the range.
        Default Public Property Item(RowIndex As Object, Optional ColumnIndex As Object = Nothing) As Object
            Get
                Return CellAt(RowIndex, ColumnIndex)
            End Get
            Set(value As Object)
                CellAt(RowIndex, ColumnIndex).Value = value
            End Set
        End Property

        Private Function CellAt(rowIndex As Object, columnIndex As Object) As Range
            If TypeOf rowIndex Is String AndAlso IsMissing(columnIndex) Then
                Dim rel = ExcelAddress.Resolve(Sheet, rowIndex)
                Return New Range(Sheet, R1 + rel.R1 - 1, C1 + rel.C1 - 1, Math.Min(MaxRow, R1 + rel.R2 - 1), Math.Min(MaxCol, C1 + rel.C2 - 1))
            End If
            Dim i = CInt(rowIndex)
            If IsMissing(columnIndex) Then
                Select Case Kind
                    Case RangeKind.Rows
                        Return New Range(Sheet, R1 + i - 1, C1, R1 + i - 1, C2)
                    Case RangeKind.Columns
                        Return New Range(Sheet, R1, C1 + i - 1, R2, C1 + i - 1)
                    Case Else
                        Dim width = C2 - C1 + 1
                        Return New Range(Sheet, R1 + (i - 1) \ width, C1 + (i - 1) Mod width, R1 + (i - 1) \ width, C1 + (i - 1) Mod width)
                End Select
            End If
            Dim c = If(TypeOf columnIndex Is String, Resolve(Sheet, CStr(columnIndex) & "1").C1, CInt(columnIndex))
            Return New Range(Sheet, R1 + i - 1, C1 + c - 1, R1 + i - 1, C1 + c - 1)
        End Function

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Sheet, R1, C1, R2, C2)
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Sheet, R1, C1, R2, C2, RangeKind.Rows)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Sheet, R1, C1, R2, C2, RangeKind.Columns)
            End Get
        End Property

        Public ReadOnly Property EntireRow As Range
            Get
                Return New Range(Sheet, R1, 1, R2, MaxCol, RangeKind.Rows)
            End Get
        End Property

        Public ReadOnly Property EntireColumn As Range
            Get
                Return New Range(Sheet, 1, C1, MaxRow, C2, RangeKind.Columns)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Select Case Kind
                    Case RangeKind.Rows : Return R2 - R1 + 1
                    Case RangeKind.Columns : Return C2 - C1 + 1
                    ' A range of more than Integer.MaxValue cells, such as a whole sheet, gives
                    ' Integer.MaxValue here, where Excel raises an overflow error and expects
                    ' CountLarge.
                    Case Else : Return CInt(Math.Min(Integer.MaxValue, CLng(R2 - R1 + 1) * (C2 - C1 + 1)))
                End Select
            End Get
        End Property

        ' The block of filled cells around the top left cell, bounded by empty rows and columns.
        Public ReadOnly Property CurrentRegion As Range
            Get
                Dim top = R1, left = C1, bottom = R1, right = C1
                Dim grew = True
                While grew
                    grew = False
                    If top > 1 AndAlso Not Sheet.XL.Range(top - 1, Math.Max(1, left - 1), top - 1, Math.Min(MaxCol, right + 1)).IsEmpty() Then top -= 1 : grew = True
                    If bottom < MaxRow AndAlso Not Sheet.XL.Range(bottom + 1, Math.Max(1, left - 1), bottom + 1, Math.Min(MaxCol, right + 1)).IsEmpty() Then bottom += 1 : grew = True
                    If left > 1 AndAlso Not Sheet.XL.Range(Math.Max(1, top - 1), left - 1, Math.Min(MaxRow, bottom + 1), left - 1).IsEmpty() Then left -= 1 : grew = True
                    If right < MaxCol AndAlso Not Sheet.XL.Range(Math.Max(1, top - 1), right + 1, Math.Min(MaxRow, bottom + 1), right + 1).IsEmpty() Then right += 1 : grew = True
                End While
                Return New Range(Sheet, top, left, bottom, right)
            End Get
        End Property

        Public ReadOnly Property Address(Optional RowAbsolute As Object = Nothing, Optional ColumnAbsolute As Object = Nothing) As String
            Get
                Dim rowMark = If(IsMissing(RowAbsolute) OrElse CBool(RowAbsolute), "$", "")
                Dim colMark = If(IsMissing(ColumnAbsolute) OrElse CBool(ColumnAbsolute), "$", "")
                If WholeColumns Then Return colMark & ColName(C1) & ":" & colMark & ColName(C2)
                If WholeRows Then Return rowMark & R1 & ":" & rowMark & R2
                Dim first = colMark & ColName(C1) & rowMark & R1
                If R1 = R2 AndAlso C1 = C2 Then Return first
                Return first & ":" & colMark & ColName(C2) & rowMark & R2
            End Get
        End Property

        ' One cell gives its value; a block gives a 1-based two-dimensional array. Setting a block
        ' to a single value fills every cell; to an array, spreads it.
        Public Property Value As Object
            Get
                If R1 = R2 AndAlso C1 = C2 Then Return CellValue(Sheet.XL.Cell(R1, C1))
                ' A range of whole columns or whole rows is cut at the sheet's last used row or
                ' column, so an empty sheet gives a 0-row array; Excel returns every row or column
                ' of the range.
                Dim rows = If(WholeColumns, Math.Max(0, LastUsedRow() - R1 + 1), R2 - R1 + 1)
                Dim cols = If(WholeRows, Math.Max(0, LastUsedColumn() - C1 + 1), C2 - C1 + 1)
                Dim result = Array.CreateInstance(GetType(Object), {rows, cols}, {1, 1})
                For r = 1 To rows
                    For c = 1 To cols
                        result.SetValue(CellValue(Sheet.XL.Cell(R1 + r - 1, C1 + c - 1)), r, c)
                    Next
                Next
                Return result
            End Get
            Set(value As Object)
                Dim block = TryCast(value, Array)
                If block IsNot Nothing AndAlso block.Rank = 2 Then
                    For r = 0 To block.GetLength(0) - 1
                        For c = 0 To block.GetLength(1) - 1
                            SetCell(Sheet.XL.Cell(R1 + r, C1 + c), block.GetValue(r + block.GetLowerBound(0), c + block.GetLowerBound(1)))
                        Next
                    Next
                    Return
                End If
                ' A block of whole rows or columns only fills cells inside the used area (see
                ' EachCell), while Excel writes the value into every cell of the range.
                For Each cell In If(R1 = R2 AndAlso C1 = C2, {Sheet.XL.Cell(R1, C1)}, EachCell())
                    SetCell(cell, value)
                Next
            End Set
        End Property

        Private Function LastUsedRow() As Integer
            Dim used = Sheet.XL.RangeUsed()
            Return If(used Is Nothing, 0, used.RangeAddress.LastAddress.RowNumber)
        End Function

        Private Function LastUsedColumn() As Integer
            Dim used = Sheet.XL.RangeUsed()
            Return If(used Is Nothing, 0, used.RangeAddress.LastAddress.ColumnNumber)
        End Function

        Friend Shared Function CellValue(cell As IXLCell) As Object
            Dim v As Object
            Try
                v = cell.Value
            Catch ex As Exception
                v = cell.CachedValue
            End Try
            ' A cell holding empty text reads back as Nothing, the same as a blank cell, where
            ' Excel returns an empty string for it.
            If TypeOf v Is String AndAlso CStr(v) = "" Then Return Nothing
            Return v
        End Function

        ' As Excel takes a typed entry: text that reads as a number or date becomes one, text
        ' beginning with "=" is a formula.
        Friend Shared Sub SetCell(cell As IXLCell, value As Object)
            If value Is Nothing OrElse TypeOf value Is DBNull Then
                cell.Clear(XLClearOptions.Contents)
            ElseIf TypeOf value Is String AndAlso CStr(value).StartsWith("=") AndAlso CStr(value).Length > 1 Then
                cell.FormulaA1 = CStr(value).Substring(1)
            ElseIf TypeOf value Is Decimal OrElse TypeOf value Is Single Then
                cell.Value = CDbl(value)
            Else
                cell.Value = value
            End If
        End Sub

        Public Property Formula As Object
            Get
                Dim cell = Sheet.XL.Cell(R1, C1)
                Return If(cell.HasFormula, "=" & cell.FormulaA1, If(CellValue(cell), "").ToString())
            End Get
            Set(value As Object)
                Me.Value = value
            End Set
        End Property

        Public Property FormulaR1C1 As Object
            Get
                Dim cell = Sheet.XL.Cell(R1, C1)
                Return If(cell.HasFormula, "=" & cell.FormulaR1C1, If(CellValue(cell), "").ToString())
            End Get
            Set(value As Object)
                Dim text = If(value, "").ToString()
                For Each cell In If(R1 = R2 AndAlso C1 = C2, {Sheet.XL.Cell(R1, C1)}, EachCell())
                    If text.StartsWith("=") AndAlso text.Length > 1 Then cell.FormulaR1C1 = text.Substring(1) Else SetCell(cell, value)
                Next
            End Set
        End Property

        Public Property NumberFormat As Object
            Get
                Return If(FirstStyle.NumberFormat.Format, "General")
            End Get
            Set(value As Object)
                Style().NumberFormat.Format = CStr(value)
            End Set
        End Property

        Public ReadOnly Property Font As New Font(Me)
        Public ReadOnly Property Interior As New Interior(Me)
        Public ReadOnly Property Borders As New Borders(Me)

        Public Property HorizontalAlignment As Object
            Get
                ' Justified, filled and distributed alignments read back as 1 (general), and the
                ' setter stores them as general, where Excel keeps and reports each one.
                Select Case FirstStyle.Alignment.Horizontal
                    Case XLAlignmentHorizontalValues.Center : Return Constants.xlCenter
                    Case XLAlignmentHorizontalValues.Left : Return -4131
                    Case XLAlignmentHorizontalValues.Right : Return -4152
                    Case Else : Return 1
                End Select
            End Get
            Set(value As Object)
                Select Case CInt(value)
                    Case Constants.xlCenter : Style().Alignment.Horizontal = XLAlignmentHorizontalValues.Center
                    Case -4131 : Style().Alignment.Horizontal = XLAlignmentHorizontalValues.Left
                    Case -4152 : Style().Alignment.Horizontal = XLAlignmentHorizontalValues.Right
                    Case Else : Style().Alignment.Horizontal = XLAlignmentHorizontalValues.General
                End Select
            End Set
        End Property

        Public Property VerticalAlignment As Object
            Get
                Select Case FirstStyle.Alignment.Vertical
                    Case XLAlignmentVerticalValues.Center : Return Constants.xlCenter
                    Case XLAlignmentVerticalValues.Top : Return -4160
                    Case Else : Return Constants.xlBottom
                End Select
            End Get
            Set(value As Object)
                Select Case CInt(value)
                    Case Constants.xlCenter : Style().Alignment.Vertical = XLAlignmentVerticalValues.Center
                    Case -4160 : Style().Alignment.Vertical = XLAlignmentVerticalValues.Top
                    Case Else : Style().Alignment.Vertical = XLAlignmentVerticalValues.Bottom
                End Select
            End Set
        End Property

        Public Property WrapText As Object
            Get
                Return FirstStyle.Alignment.WrapText
            End Get
            Set(value As Object)
                Style().Alignment.WrapText = CBool(value)
            End Set
        End Property

        ' Degrees, -90 to 90, as Excel gives them (xlHorizontal and xlUpward/xlDownward too).
        Public Property Orientation As Object
            Get
                Dim rotation = FirstStyle.Alignment.TextRotation
                Return If(rotation > 90, 90 - rotation, rotation)
            End Get
            Set(value As Object)
                Dim degrees = CInt(value)
                Select Case degrees
                    Case -4128 : degrees = 0
                    Case -4171 : degrees = 90
                    Case -4170 : degrees = -90
                End Select
                Style().Alignment.TextRotation = If(degrees < 0, 90 - degrees, degrees)
            End Set
        End Property

        ' Excel adds an indent of its own to aligned text when AddIndent is set; nothing to keep.
        Public Property AddIndent As Object = False

        Public Property IndentLevel As Object
            Get
                Return FirstStyle.Alignment.Indent
            End Get
            Set(value As Object)
                Style().Alignment.Indent = CInt(value)
            End Set
        End Property

        Public Property ShrinkToFit As Object
            Get
                Return FirstStyle.Alignment.ShrinkToFit
            End Get
            Set(value As Object)
                Style().Alignment.ShrinkToFit = CBool(value)
            End Set
        End Property

        Public Property ReadingOrder As Object
            Get
                ' This getter always gives xlContext whatever the setter stored, unlike Excel,
                ' which returns the reading order that was set.
                Return Constants.xlContext
            End Get
            Set(value As Object)
                Style().Alignment.ReadingOrder = If(CInt(value) = Constants.xlContext, XLAlignmentReadingOrderValues.ContextDependent,
                                                   If(CInt(value) = -5004, XLAlignmentReadingOrderValues.RightToLeft, XLAlignmentReadingOrderValues.LeftToRight))
            End Set
        End Property

        Public Property MergeCells As Object
            Get
                Return Sheet.XL.Cell(R1, C1).IsMerged()
            End Get
            Set(value As Object)
                If CBool(value) Then Merge() Else UnMerge()
            End Set
        End Property

        Public Sub Merge(Optional Across As Object = Nothing)
            If R1 = R2 AndAlso C1 = C2 Then Return
            ' Across is ignored, so the whole block always becomes one merged cell, where Excel
            ' with Across:=True merges each row separately.
            XL().Merge()
        End Sub

        Public Sub UnMerge()
            For Each merged In Sheet.XL.MergedRanges.Where(Function(m) m.RangeAddress.FirstAddress.RowNumber <= R2 AndAlso m.RangeAddress.LastAddress.RowNumber >= R1 AndAlso
                                                             m.RangeAddress.FirstAddress.ColumnNumber <= C2 AndAlso m.RangeAddress.LastAddress.ColumnNumber >= C1).ToList()
                merged.Unmerge()
            Next
        End Sub

        Public Property RowHeight As Object
            Get
                Return Sheet.XL.Row(R1).Height
            End Get
            Set(value As Object)
                ' For whole columns, only the rows up to the last used one get the new height,
                ' where Excel sets every row of the range; ColumnWidth below stops at the last
                ' used column in the same way.
                Sheet.XL.Rows(R1, Math.Min(R2, Math.Max(R1, LastUsedRow()))).Height = CDbl(value)
            End Set
        End Property

        Public Property ColumnWidth As Object
            Get
                Return Sheet.XL.Column(C1).Width
            End Get
            Set(value As Object)
                Sheet.XL.Columns(C1, Math.Min(C2, Math.Max(C1, LastUsedColumn()))).Width = CDbl(value)
            End Set
        End Property

        ' Fits the widths of a range of columns, or the heights of a range of rows, to the text.
        Public Function AutoFit() As Object
            If Kind = RangeKind.Rows OrElse (WholeRows AndAlso Not WholeColumns) Then
                Sheet.XL.Rows(R1, Math.Min(R2, Math.Max(R1, LastUsedRow()))).AdjustToContents()
            Else
                Dim lastCol = Math.Min(C2, Math.Max(C1, LastUsedColumn()))
                If WholeColumns Then
                    Sheet.XL.Columns(C1, lastCol).AdjustToContents()
                Else
                    Sheet.XL.Columns(C1, lastCol).AdjustToContents(R1, R2)
                End If
            End If
            Return True
        End Function

        Public Function [Select]() As Object
            Sheet.Activate()
            Sheet.Sel = Me
            Sheet.Active = New Range(Sheet, R1, C1, R1, C1)
            Return True
        End Function

        ' Inside the selection only the active cell moves; elsewhere the range is selected.
        Public Function Activate() As Object
            Dim sel = Sheet.Sel
            If Sheet.Book.ActiveWs IsNot Sheet OrElse R1 < sel.R1 OrElse R2 > sel.R2 OrElse C1 < sel.C1 OrElse C2 > sel.C2 Then Return [Select]()
            Sheet.Active = New Range(Sheet, R1, C1, R1, C1)
            Return True
        End Function

        Public Function Insert(Optional Shift As Object = Nothing, Optional CopyOrigin As Object = Nothing) As Object
            If WholeRows OrElse Kind = RangeKind.Rows AndAlso WholeRows Then
                Sheet.XL.Row(R1).InsertRowsAbove(R2 - R1 + 1)
            ElseIf WholeColumns Then
                Sheet.XL.Column(C1).InsertColumnsBefore(C2 - C1 + 1)
            ElseIf Not IsMissing(Shift) AndAlso CInt(Shift) = XlDirection.xlToRight Then
                XL().InsertColumnsBefore(C2 - C1 + 1)
            Else
                ' With Shift omitted, cells always move down here, where Excel chooses the
                ' direction from the shape of the range; CopyOrigin is ignored.
                XL().InsertRowsAbove(R2 - R1 + 1)
            End If
            Return True
        End Function

        ' Without Shift, a range wider than it is tall moves the cells below up, else the cells
        ' to the right move left.
        Public Function Delete(Optional Shift As Object = Nothing) As Object
            If WholeRows Then
                Sheet.XL.Rows(R1, R2).Delete()
            ElseIf WholeColumns Then
                Sheet.XL.Columns(C1, C2).Delete()
            Else
                Dim left = If(IsMissing(Shift), R2 - R1 >= C2 - C1, CInt(Shift) = XlDirection.xlToLeft)
                XL().Delete(If(left, XLShiftDeletedCells.ShiftCellsLeft, XLShiftDeletedCells.ShiftCellsUp))
            End If
            Return True
        End Function

        Public Function Copy(Optional Destination As Object = Nothing) As Object
            If IsMissing(Destination) Then
                ' Only a reference to the range is kept for PasteSpecial; nothing goes to the
                ' system clipboard, as it would in Excel.
                Sheet.Book.App.Clipboard = Me
            Else
                CopyTo(DirectCast(Destination, Range), True)
            End If
            Return True
        End Function

        Public Function PasteSpecial(Optional Paste As Object = Nothing, Optional Operation As Object = Nothing, Optional SkipBlanks As Object = Nothing, Optional Transpose As Object = Nothing) As Object
            Dim source = Sheet.Book.App.Clipboard
            If source Is Nothing Then Throw New COMException("PasteSpecial method of Range class failed")
            ' Operation, SkipBlanks and Transpose are ignored, and any Paste value other than
            ' xlPasteFormats pastes everything, where Excel honours each argument.
            source.CopyTo(Me, IsMissing(Paste) OrElse CInt(Paste) <> XlPasteType.xlPasteFormats)
            Return True
        End Function

        ' Copies formats, and values with formulas when asked, to the cells from target's top left.
        Friend Sub CopyTo(target As Range, withValues As Boolean)
            If withValues Then
                Dim source = If(WholeRows OrElse WholeColumns, Sheet.XL.RangeUsed(), XL())
                If source IsNot Nothing Then source.CopyTo(target.Sheet.XL.Cell(target.R1 + source.RangeAddress.FirstAddress.RowNumber - R1, target.C1 + source.RangeAddress.FirstAddress.ColumnNumber - C1))
                Return
            End If
            For Each cell In EachCell()
                Dim r = target.R1 + cell.Address.RowNumber - R1, c = target.C1 + cell.Address.ColumnNumber - C1
                If r <= MaxRow AndAlso c <= MaxCol Then target.Sheet.XL.Cell(r, c).Style = cell.Style
            Next
        End Sub

        ' Writes the rows of an ADODB recordset from the top left cell on, values only, and returns
        ' how many rows it wrote.
        Public Function CopyFromRecordset(Data As Object, Optional MaxRows As Object = Nothing, Optional MaxColumns As Object = Nothing) As Integer
            Dim rows = DirectCast(Data, ADODB.Recordset).ReadRows()
            Dim n = 0
            For Each values In rows
                If Not IsMissing(MaxRows) AndAlso n >= CInt(MaxRows) Then Exit For
                For j = 0 To values.Length - 1
                    If Not IsMissing(MaxColumns) AndAlso j >= CInt(MaxColumns) Then Exit For
                    Dim cell = Sheet.XL.Cell(R1 + n, C1 + j)
                    Dim v = values(j)
                    If v Is Nothing OrElse TypeOf v Is DBNull Then
                        Continue For
                    ElseIf TypeOf v Is String Then
                        cell.SetValue(CStr(v))
                    ElseIf TypeOf v Is Date Then
                        cell.SetValue(CDate(v))
                    ElseIf TypeOf v Is Boolean Then
                        cell.SetValue(CBool(v))
                    ElseIf TypeOf v Is Guid OrElse TypeOf v Is Byte() Then
                        cell.SetValue(v.ToString())
                    Else
                        cell.SetValue(Convert.ToDouble(v))
                    End If
                Next
                n += 1
            Next
            Return n
        End Function

        ' Excel's Data > Subtotals with SUM: under each run of equal values in column GroupBy a row
        ' labelled "<value> Total" with SUBTOTAL(9, ...) over the run in each TotalList column, and a
        ' "Grand Total" row at the end. The first row of the range is the header. Rows that already
        ' hold subtotals (from an earlier call with Replace:=False) close a run and are kept;
        ' Replace:=True removes them first.
        Public Function Subtotal(GroupBy As Integer, [Function] As XlConsolidationFunction, TotalList As Object, Optional Replace As Object = Nothing, Optional PageBreaks As Object = Nothing, Optional SummaryBelowData As Object = Nothing) As Object
            Dim area = If(R1 = R2 AndAlso C1 = C2, CurrentRegion, Me)
            Dim top = area.R1, left = area.C1, right = area.C2
            Dim bottom = Math.Min(area.R2, Math.Max(top, LastUsedRow()))
            Dim columns = If(TypeOf TotalList Is IEnumerable, DirectCast(TotalList, IEnumerable).Cast(Of Object)().Select(Function(x) CInt(x)).ToList(), New List(Of Integer) From {CInt(TotalList)})
            Dim isTotalRow = Function(r As Integer) columns.Any(Function(c) Sheet.XL.Cell(r, left + c - 1).HasFormula AndAlso
                                                                          Sheet.XL.Cell(r, left + c - 1).FormulaA1.StartsWith("SUBTOTAL(", StringComparison.OrdinalIgnoreCase))
            If IsMissing(Replace) OrElse CBool(Replace) Then
                For r = bottom To top + 1 Step -1
                    If isTotalRow(r) Then Sheet.XL.Row(r).Delete() : bottom -= 1
                Next
            End If
            Dim hadTotals = Enumerable.Range(top + 1, Math.Max(0, bottom - top)).Any(Function(r) isTotalRow(r))
            Dim groupCol = left + GroupBy - 1
            ' Runs are found top-down, then their rows inserted bottom-up so no index moves.
            Dim runs As New List(Of Tuple(Of Integer, Integer, Object))
            Dim start = 0
            For r = top + 1 To bottom + 1
                Dim closes = r > bottom OrElse isTotalRow(r) OrElse (start > 0 AndAlso Not Equals(CellValue(Sheet.XL.Cell(r, groupCol)), CellValue(Sheet.XL.Cell(start, groupCol))))
                If closes AndAlso start > 0 Then runs.Add(Tuple.Create(start, r - 1, CellValue(Sheet.XL.Cell(start, groupCol)))) : start = 0
                If start = 0 AndAlso r <= bottom AndAlso Not isTotalRow(r) Then start = r
            Next
            ' Function is ignored, so every total is SUBTOTAL 9 (sum); PageBreaks and
            ' SummaryBelowData are ignored and no outline grouping is built, unlike Excel.
            Const fn = 9
            For i = runs.Count - 1 To 0 Step -1
                Dim run = runs(i)
                Dim at = run.Item2 + 1
                Sheet.XL.Row(run.Item2).InsertRowsBelow(1)
                Sheet.XL.Cell(at, groupCol).SetValue(If(run.Item3, "").ToString() & " Total")
                For Each c In columns
                    Sheet.XL.Cell(at, left + c - 1).FormulaA1 = "SUBTOTAL(" & fn & "," & ColName(left + c - 1) & run.Item1 & ":" & ColName(left + c - 1) & run.Item2 & ")"
                Next
            Next
            bottom += runs.Count
            If Not hadTotals AndAlso runs.Count > 0 Then
                Sheet.XL.Cell(bottom + 1, groupCol).SetValue("Grand Total")
                For Each c In columns
                    Sheet.XL.Cell(bottom + 1, left + c - 1).FormulaA1 = "SUBTOTAL(" & fn & "," & ColName(left + c - 1) & (top + 1) & ":" & ColName(left + c - 1) & bottom & ")"
                Next
            End If
            Return True
        End Function

        Public Property Name As Object
            Get
                Dim address = XL().RangeAddress.ToStringFixed()
                Dim found = Sheet.Book.XL.NamedRanges.FirstOrDefault(Function(n) n.Ranges.Any(Function(x) x.Worksheet Is Sheet.XL AndAlso x.RangeAddress.ToStringFixed() = address))
                Return If(found Is Nothing, Nothing, New Name(Sheet.Book, found))
            End Get
            Set(value As Object)
                Sheet.Book.XL.NamedRanges.Add(CStr(value), XL())
            End Set
        End Property

        ' The cells of the range that hold a formula, as one block from the first to the last.
        Public Function SpecialCells(Type As XlCellType, Optional Value As Object = Nothing) As Range
            ' Type and Value are ignored, and the result is the bounding block, which can include
            ' cells without formulas, where Excel returns a multi-area range of only the matching
            ' cells.
            Dim formulas = EachCell().Where(Function(c) c.HasFormula).ToList()
            If formulas.Count = 0 Then Throw New COMException("No cells were found.")
            Return New Range(Sheet, formulas.Min(Function(c) c.Address.RowNumber), formulas.Min(Function(c) c.Address.ColumnNumber),
                             formulas.Max(Function(c) c.Address.RowNumber), formulas.Max(Function(c) c.Address.ColumnNumber))
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Dim list As New List(Of Range)
            ' For a block of cells, the loop stops after the last used row, so cells of an empty
            ' sheet are never visited; Excel enumerates every cell of the range.
            For i = 1 To If(Kind = RangeKind.Cells, Math.Min(Count, (Math.Min(R2, Math.Max(R1, LastUsedRow())) - R1 + 1) * (C2 - C1 + 1)), Count)
                list.Add(CellAt(i, Nothing))
            Next
            Return list.GetEnumerator()
        End Function
    End Class

    Public Class Font
        Private ReadOnly Owner As Range

        Friend Sub New(owner As Range)
            Me.Owner = owner
        End Sub

        Public Property Bold As Object
            Get
                Return Owner.FirstStyle.Font.Bold
            End Get
            Set(value As Object)
                Owner.Style().Font.Bold = CBool(value)
            End Set
        End Property

        Public Property Italic As Object
            Get
                Return Owner.FirstStyle.Font.Italic
            End Get
            Set(value As Object)
                Owner.Style().Font.Italic = CBool(value)
            End Set
        End Property

        Public Property Name As Object
            Get
                Return Owner.FirstStyle.Font.FontName
            End Get
            Set(value As Object)
                Owner.Style().Font.FontName = CStr(value)
            End Set
        End Property

        Public Property Size As Object
            Get
                Return Owner.FirstStyle.Font.FontSize
            End Get
            Set(value As Object)
                Owner.Style().Font.FontSize = CDbl(value)
            End Set
        End Property

        Public Property Strikethrough As Object
            Get
                Return Owner.FirstStyle.Font.Strikethrough
            End Get
            Set(value As Object)
                Owner.Style().Font.Strikethrough = CBool(value)
            End Set
        End Property

        Public Property Superscript As Object
            Get
                Return Owner.FirstStyle.Font.VerticalAlignment = XLFontVerticalTextAlignmentValues.Superscript
            End Get
            Set(value As Object)
                If CBool(value) Then
                    Owner.Style().Font.VerticalAlignment = XLFontVerticalTextAlignmentValues.Superscript
                ElseIf CBool(Superscript) Then
                    Owner.Style().Font.VerticalAlignment = XLFontVerticalTextAlignmentValues.Baseline
                End If
            End Set
        End Property

        Public Property Subscript As Object
            Get
                Return Owner.FirstStyle.Font.VerticalAlignment = XLFontVerticalTextAlignmentValues.Subscript
            End Get
            Set(value As Object)
                If CBool(value) Then
                    Owner.Style().Font.VerticalAlignment = XLFontVerticalTextAlignmentValues.Subscript
                ElseIf CBool(Subscript) Then
                    Owner.Style().Font.VerticalAlignment = XLFontVerticalTextAlignmentValues.Baseline
                End If
            End Set
        End Property

        ' Outline fonts are a Macintosh effect that Excel for Windows neither shows nor saves.
        Public Property OutlineFont As Object = False

        Public Property Shadow As Object
            Get
                Return Owner.FirstStyle.Font.Shadow
            End Get
            Set(value As Object)
                Owner.Style().Font.Shadow = CBool(value)
            End Set
        End Property

        Public Property Underline As Object
            Get
                Return If(Owner.FirstStyle.Font.Underline = XLFontUnderlineValues.None, XlUnderlineStyle.xlUnderlineStyleNone, XlUnderlineStyle.xlUnderlineStyleSingle)
            End Get
            Set(value As Object)
                Dim style = If(TypeOf value Is Boolean, If(CBool(value), XlUnderlineStyle.xlUnderlineStyleSingle, XlUnderlineStyle.xlUnderlineStyleNone), CInt(value))
                Owner.Style().Font.Underline = If(style = XlUnderlineStyle.xlUnderlineStyleNone, XLFontUnderlineValues.None, XLFontUnderlineValues.Single)
            End Set
        End Property

        Public Property ColorIndex As Object
            Get
                Return PaletteIndex(Owner.FirstStyle.Font.FontColor)
            End Get
            Set(value As Object)
                Dim i = CInt(value)
                Owner.Style().Font.FontColor = If(i = Constants.xlAutomatic OrElse i <= 0, XLColor.FromIndex(64), PaletteColor(i))
            End Set
        End Property

        ' A BGR number, as Excel's Color.
        Public Property Color As Object
            Get
                Dim c = Owner.FirstStyle.Font.FontColor.Color
                Return CInt(c.R) + CInt(c.G) * 256 + CInt(c.B) * 65536
            End Get
            Set(value As Object)
                Dim v = CInt(value)
                Owner.Style().Font.FontColor = XLColor.FromArgb(v And &HFF, (v >> 8) And &HFF, (v >> 16) And &HFF)
            End Set
        End Property
    End Class

    Public Class Interior
        Private ReadOnly Owner As Range

        Friend Sub New(owner As Range)
            Me.Owner = owner
        End Sub

        ' xlNone (or 0) clears the fill; another index fills the cells with that palette colour.
        Public Property ColorIndex As Object
            Get
                If Owner.FirstStyle.Fill.PatternType = XLFillPatternValues.None Then Return Constants.xlNone
                Return PaletteIndex(Owner.FirstStyle.Fill.BackgroundColor)
            End Get
            Set(value As Object)
                Dim i = CInt(value)
                If i = Constants.xlNone OrElse i <= 0 Then
                    Owner.Style().Fill.PatternType = XLFillPatternValues.None
                Else
                    Owner.Style().Fill.BackgroundColor = PaletteColor(i)
                End If
            End Set
        End Property

        Public Property Color As Object
            Get
                Dim c = Owner.FirstStyle.Fill.BackgroundColor.Color
                Return CInt(c.R) + CInt(c.G) * 256 + CInt(c.B) * 65536
            End Get
            Set(value As Object)
                Dim v = CInt(value)
                Owner.Style().Fill.BackgroundColor = XLColor.FromArgb(v And &HFF, (v >> 8) And &HFF, (v >> 16) And &HFF)
            End Set
        End Property

        Public Property Pattern As Object
            Get
                Select Case Owner.FirstStyle.Fill.PatternType
                    Case XLFillPatternValues.None : Return Constants.xlNone
                    Case XLFillPatternValues.Gray125 : Return Constants.xlGray16
                    ' Patterns other than none and gray-16 read back as xlSolid here, and the
                    ' setter stores any other pattern as solid, where Excel keeps each pattern.
                    Case Else : Return Constants.xlSolid
                End Select
            End Get
            Set(value As Object)
                Select Case CInt(value)
                    Case Constants.xlNone : Owner.Style().Fill.PatternType = XLFillPatternValues.None
                    Case Constants.xlGray16 : Owner.Style().Fill.PatternType = XLFillPatternValues.Gray125
                    Case Else : Owner.Style().Fill.PatternType = XLFillPatternValues.Solid
                End Select
            End Set
        End Property

        Public Property PatternColorIndex As Object
            Get
                Return PaletteIndex(Owner.FirstStyle.Fill.PatternColor)
            End Get
            Set(value As Object)
                Dim i = CInt(value)
                ' Zero, negative values and xlAutomatic leave the pattern colour unchanged, where
                ' Excel resets it to automatic.
                If i > 0 Then Owner.Style().Fill.PatternColor = PaletteColor(i)
            End Set
        End Property

        Public Property TintAndShade As Object
            Get
                ' This getter always gives 0, unlike Excel, which returns the last tint set; the
                ' setter bakes the tint into the stored colour instead, so setting 0.5 twice
                ' lightens the colour twice.
                Return 0
            End Get
            Set(value As Object)
                If CDbl(value) <> 0 Then Owner.Style().Fill.BackgroundColor = Tinted(Owner.FirstStyle.Fill.BackgroundColor, CDbl(value))
            End Set
        End Property

        Public Property PatternTintAndShade As Object
            Get
                Return 0
            End Get
            Set(value As Object)
                If CDbl(value) <> 0 Then Owner.Style().Fill.PatternColor = Tinted(Owner.FirstStyle.Fill.PatternColor, CDbl(value))
            End Set
        End Property
    End Class

    Public Class Borders
        Private ReadOnly Owner As Range

        Friend Sub New(owner As Range)
            Me.Owner = owner
        End Sub

        Default Public ReadOnly Property Item(Index As XlBordersIndex) As Border
            Get
                Return New Border(Owner, Index)
            End Get
        End Property

        Private Iterator Function All() As IEnumerable(Of Border)
            For Each i In {XlBordersIndex.xlEdgeLeft, XlBordersIndex.xlEdgeTop, XlBordersIndex.xlEdgeBottom, XlBordersIndex.xlEdgeRight,
                           XlBordersIndex.xlInsideVertical, XlBordersIndex.xlInsideHorizontal}
                Yield New Border(Owner, i)
            Next
        End Function

        Public Property LineStyle As Object
            Get
                Return Item(XlBordersIndex.xlEdgeLeft).LineStyle
            End Get
            Set(value As Object)
                For Each b In All()
                    b.LineStyle = value
                Next
            End Set
        End Property

        Public Property Weight As Object
            Get
                Return Item(XlBordersIndex.xlEdgeLeft).Weight
            End Get
            Set(value As Object)
                For Each b In All()
                    b.Weight = value
                Next
            End Set
        End Property

        Public Property ColorIndex As Object
            Get
                Return Item(XlBordersIndex.xlEdgeLeft).ColorIndex
            End Get
            Set(value As Object)
                For Each b In All()
                    b.ColorIndex = value
                Next
            End Set
        End Property
    End Class

    ' One border of a range: an outer edge, the lines inside it, or a diagonal. Excel keeps line
    ' style and weight apart; the workbook keeps one border style made of both.
    Public Class Border
        Private ReadOnly Owner As Range
        Private ReadOnly Index As XlBordersIndex

        Friend Sub New(owner As Range, index As XlBordersIndex)
            Me.Owner = owner
            Me.Index = index
        End Sub

        ' The cells whose border of one side (left, top, bottom, right, diagonal) draws this one.
        Private Function Target(ByRef side As Integer) As IXLStyle
            Dim o = Owner
            Select Case Index
                Case XlBordersIndex.xlEdgeLeft : side = 0 : Return o.StyleOf(o.R1, o.C1, o.R2, o.C1)
                Case XlBordersIndex.xlEdgeTop : side = 1 : Return o.StyleOf(o.R1, o.C1, o.R1, o.C2)
                Case XlBordersIndex.xlEdgeBottom : side = 2 : Return o.StyleOf(o.R2, o.C1, o.R2, o.C2)
                Case XlBordersIndex.xlEdgeRight : side = 3 : Return o.StyleOf(o.R1, o.C2, o.R2, o.C2)
                Case XlBordersIndex.xlInsideVertical : side = 0 : Return If(o.C2 > o.C1, o.StyleOf(o.R1, o.C1 + 1, o.R2, o.C2), Nothing)
                Case XlBordersIndex.xlInsideHorizontal : side = 1 : Return If(o.R2 > o.R1, o.StyleOf(o.R1 + 1, o.C1, o.R2, o.C2), Nothing)
                Case Else : side = 4 : Return o.Style()
            End Select
        End Function

        Private Function Current() As XLBorderStyleValues
            Dim b = Owner.FirstStyle.Border
            Select Case Index
                Case XlBordersIndex.xlEdgeLeft, XlBordersIndex.xlInsideVertical : Return b.LeftBorder
                Case XlBordersIndex.xlEdgeTop, XlBordersIndex.xlInsideHorizontal : Return b.TopBorder
                Case XlBordersIndex.xlEdgeBottom : Return b.BottomBorder
                Case XlBordersIndex.xlEdgeRight : Return b.RightBorder
                Case XlBordersIndex.xlDiagonalDown : Return If(b.DiagonalDown, b.DiagonalBorder, XLBorderStyleValues.None)
                Case Else : Return If(b.DiagonalUp, b.DiagonalBorder, XLBorderStyleValues.None)
            End Select
        End Function

        Private Sub Apply(style As XLBorderStyleValues, color As XLColor)
            Dim side As Integer
            Dim t = Target(side)
            If t Is Nothing Then Return
            Dim b = t.Border
            Select Case side
                Case 0 : If color Is Nothing Then b.LeftBorder = style Else b.LeftBorderColor = color
                Case 1 : If color Is Nothing Then b.TopBorder = style Else b.TopBorderColor = color
                Case 2 : If color Is Nothing Then b.BottomBorder = style Else b.BottomBorderColor = color
                Case 3 : If color Is Nothing Then b.RightBorder = style Else b.RightBorderColor = color
                Case Else
                    If color IsNot Nothing Then b.DiagonalBorderColor = color : Return
                    If Index = XlBordersIndex.xlDiagonalDown Then b.DiagonalDown = style <> XLBorderStyleValues.None Else b.DiagonalUp = style <> XLBorderStyleValues.None
                    If style <> XLBorderStyleValues.None OrElse Not (b.DiagonalUp OrElse b.DiagonalDown) Then b.DiagonalBorder = style
            End Select
        End Sub

        Private Shared Function Combine(lineStyle As Integer, weight As Integer) As XLBorderStyleValues
            Select Case lineStyle
                Case XlLineStyle.xlLineStyleNone : Return XLBorderStyleValues.None
                Case -4115 : Return If(weight = XlBorderWeight.xlThin OrElse weight = XlBorderWeight.xlHairline, XLBorderStyleValues.Dashed, XLBorderStyleValues.MediumDashed)
                Case -4118 : Return XLBorderStyleValues.Dotted
                Case -4119 : Return XLBorderStyleValues.Double
            End Select
            Select Case weight
                Case XlBorderWeight.xlHairline : Return XLBorderStyleValues.Hair
                Case XlBorderWeight.xlMedium : Return XLBorderStyleValues.Medium
                Case XlBorderWeight.xlThick : Return XLBorderStyleValues.Thick
                Case Else : Return XLBorderStyleValues.Thin
            End Select
        End Function

        Public Property LineStyle As Object
            Get
                Select Case Current()
                    Case XLBorderStyleValues.None : Return XlLineStyle.xlLineStyleNone
                    Case XLBorderStyleValues.Dashed, XLBorderStyleValues.MediumDashed : Return -4115
                    Case XLBorderStyleValues.Dotted : Return -4118
                    Case XLBorderStyleValues.Double : Return -4119
                    Case Else : Return XlLineStyle.xlContinuous
                End Select
            End Get
            Set(value As Object)
                Apply(Combine(CInt(value), CInt(Weight)), Nothing)
            End Set
        End Property

        Public Property Weight As Object
            Get
                Select Case Current()
                    Case XLBorderStyleValues.Hair : Return XlBorderWeight.xlHairline
                    Case XLBorderStyleValues.Medium, XLBorderStyleValues.MediumDashed : Return XlBorderWeight.xlMedium
                    Case XLBorderStyleValues.Thick : Return XlBorderWeight.xlThick
                    Case Else : Return XlBorderWeight.xlThin
                End Select
            End Get
            Set(value As Object)
                Dim line = CInt(LineStyle)
                Apply(Combine(If(line = XlLineStyle.xlLineStyleNone, XlLineStyle.xlContinuous, line), CInt(value)), Nothing)
            End Set
        End Property

        Public Property ColorIndex As Object
            Get
                ' This getter always gives xlAutomatic, even after the setter stores a palette
                ' colour, where Excel reports the border's colour index.
                Return Constants.xlAutomatic
            End Get
            Set(value As Object)
                Dim i = CInt(value)
                Apply(XLBorderStyleValues.None, If(i = Constants.xlAutomatic OrElse i <= 0, XLColor.FromIndex(64), PaletteColor(i)))
            End Set
        End Property

        ' Tints apply to theme colours, which the palette colours used here are not.
        Public Property TintAndShade As Object = 0
    End Class

End Namespace
