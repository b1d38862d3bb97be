' Stand-in for Word (Microsoft.Office.Interop.Word), which can't run here: a document is its text
' and a cursor. Typing, moves, breaks, tables and mail-merge fields change the text; SaveAs2
' writes it to the file named (a .docx through the Open XML SDK, any other name as plain text).
' No layout and no rendering.
Imports System.Runtime.InteropServices
Imports DocumentFormat.OpenXml.Packaging
Imports W = DocumentFormat.OpenXml.Wordprocessing

Namespace Global.Microsoft.Office.Interop.Word

    Public Enum WdUnderline
        wdUnderlineNone = 0
        wdUnderlineSingle = 1
    End Enum

    Public Enum WdConstants
        wdToggle = 9999998
    End Enum

    Public Enum WdWindowState
        wdWindowStateNormal = 0
    End Enum

    Public Enum WdUnits
        wdCharacter = 1
        wdLine = 5
        wdStory = 6
    End Enum

    Public Enum WdBreakType
        wdPageBreak = 7
    End Enum

    Public Enum WdOpenFormat
        wdOpenFormatAuto = 0
    End Enum

    Public Enum WdMailMergeMainDocType
        wdFormLetters = 0
    End Enum

    Public Enum WdMergeSubType
        wdMergeSubTypeOther = 0
    End Enum

    Public Enum WdGoToItem
        wdGoToBookmark = -1
    End Enum

    Public Enum WdDefaultTableBehavior
        wdWord9TableBehavior = 1
    End Enum

    Public Enum WdAutoFitBehavior
        wdAutoFitFixed = 0
    End Enum

    ' Word's Global object: a module-level instance is made by 002's UpgradeSupport.
    Public Class [Global]
    End Class

    <ProgId("Word.Application")>
    Public Class Application
        Friend ActiveDoc As Document

        Public Property Visible As Boolean
        Public Property WindowState As WdWindowState

        Public ReadOnly Property Application As Application
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property Parent As Object
            Get
                Return New Parent()
            End Get
        End Property

        Public ReadOnly Property Documents As New Documents(Me)

        Public ReadOnly Property ActiveDocument As Document
            Get
                If ActiveDoc Is Nothing Then Throw New COMException("This command is not available because no document is open.")
                Return ActiveDoc
            End Get
        End Property

        Public ReadOnly Property Selection As Selection
            Get
                Return ActiveDocument.Cursor
            End Get
        End Property

        Public Sub Quit(Optional SaveChanges As Object = Nothing)
            ' SaveChanges is ignored and nothing is saved. The object also stays usable
            ' afterwards, whereas Word's Quit closes the documents and ends the application.
            ActiveDoc = Nothing
        End Sub
    End Class

    ' What Application.Parent gives: the windows of the host, which keep only their state.
    Public Class Parent
        Public Function Windows(index As Object) As Window
            Return New Window()
        End Function
    End Class

    Public Class Window
        Public Property Visible As Boolean
    End Class

    Public Class Documents
        Private ReadOnly App As Application

        Friend Sub New(app As Application)
            Me.App = app
        End Sub

        ' A new document, holding the text of the template when one is named.
        Public Function Add(Optional Template As Object = Nothing) As Document
            Dim doc As New Document(App)
            If TypeOf Template Is String Then doc.Text.Append(Document.ReadText(CStr(Template)))
            App.ActiveDoc = doc
            Return doc
        End Function
    End Class

    Public Class Document
        Friend ReadOnly Text As New Text.StringBuilder()
        Friend ReadOnly Cursor As Selection
        Private ReadOnly App As Application

        Friend Sub New(app As Application)
            Me.App = app
            Cursor = New Selection(Me)
        End Sub

        Friend Shared Function LocalPath(p As String) As String
            If IO.Path.DirectorySeparatorChar = "/"c Then Return p.Replace("\"c, "/"c)
            Return p
        End Function

        Friend Shared Function ReadText(file As String) As String
            Dim path = LocalPath(file)
            If Not path.EndsWith("x", StringComparison.OrdinalIgnoreCase) Then Return IO.File.ReadAllText(path)
            Using doc = WordprocessingDocument.Open(path, False)
                Return String.Join(vbCr, doc.MainDocumentPart.Document.Body.Descendants(Of W.Paragraph)().Select(Function(p) p.InnerText))
            End Using
        End Function

        Public ReadOnly Property Application As Application
            Get
                Return App
            End Get
        End Property

        Public ReadOnly Property Content As Range
            Get
                Return New Range(Me, 0, Text.Length)
            End Get
        End Property

        Public ReadOnly Property MailMerge As New MailMerge(Me)
        Public ReadOnly Property Tables As New Tables(Me)

        Public Sub Activate()
            App.ActiveDoc = Me
        End Sub

        ' A .docx holds one paragraph for each line of the text; another name gets the text itself.
        Public Sub SaveAs2(Optional FileName As Object = Nothing)
            Dim path = LocalPath(CStr(FileName))
            If Not path.EndsWith(".docx", StringComparison.OrdinalIgnoreCase) Then
                IO.File.WriteAllText(path, Text.ToString().Replace(vbCr, vbCrLf))
                Return
            End If
            Using doc = WordprocessingDocument.Create(path, DocumentFormat.OpenXml.WordprocessingDocumentType.Document)
                doc.AddMainDocumentPart().Document = New W.Document(New W.Body(
                    Text.ToString().Split(CChar(vbCr)).Select(Function(line) New W.Paragraph(New W.Run(New W.Text(line) With {.Space = DocumentFormat.OpenXml.SpaceProcessingModeValues.Preserve})))))
            End Using
        End Sub
    End Class

    ' A stretch of the document's text, from Start up to End.
    Public Class Range
        Friend ReadOnly Doc As Document
        Friend Start, [End] As Integer

        Friend Sub New(doc As Document, start As Integer, [end] As Integer)
            Me.Doc = doc
            Me.Start = start
            Me.End = [end]
        End Sub

        Public Property Text As String
            Get
                Return Doc.Text.ToString(Start, [End] - Start)
            End Get
            Set(value As String)
                Doc.Text.Remove(Start, [End] - Start).Insert(Start, value)
                [End] = Start + value.Length
            End Set
        End Property

        ''' <summary>
        ''' Each Range object gets its own Font, not tied to the text. Formatting set through one
        ''' range is not seen through another range over the same text, unlike Word.
        ''' </summary>
        Public ReadOnly Property Font As New Font()

        Public ReadOnly Property Paragraphs As New Paragraphs(Me)

        Public ReadOnly Property Find As New Find(Me)

        Public Sub InsertParagraphAfter()
            Doc.Text.Insert([End], vbCr)
            [End] += 1
        End Sub

        Public Sub InsertParagraphBefore()
            Doc.Text.Insert(Start, vbCr)
            [End] += 1
        End Sub

        Public Sub [Select]()
            Doc.Cursor.Start = Start
            Doc.Cursor.End = [End]
        End Sub

        Public Function Delete() As Integer
            Dim n = [End] - Start
            Doc.Text.Remove(Start, n)
            [End] = Start
            Return n
        End Function
    End Class

    ' Bold and Underline as the code toggles and sets them; the saved text carries no formats.
    Public Class Font
        Private BoldValue As Integer

        Public Property Bold As Integer
            Get
                Return BoldValue
            End Get
            Set(value As Integer)
                BoldValue = If(value = WdConstants.wdToggle, If(BoldValue = 0, -1, 0), value)
            End Set
        End Property

        Public Property Underline As WdUnderline
    End Class

    Public Class Paragraph
        Public ReadOnly Property Range As Range

        Friend Sub New(range As Range)
            Me.Range = range
        End Sub
    End Class

    Public Class Paragraphs
        Private ReadOnly Owner As Range

        Friend Sub New(owner As Range)
            Me.Owner = owner
        End Sub

        ' A new empty paragraph at the end of the range.
        Public Function Add(Optional Range As Object = Nothing) As Paragraph
            ' The Range argument and the owning range are both ignored, so the paragraph always
            ' goes at the end of the document, whereas Word adds it before the range given.
            Dim doc = Owner.Doc
            If doc.Text.Length > 0 AndAlso doc.Text(doc.Text.Length - 1) <> vbCr Then doc.Text.Append(vbCr)
            Return New Paragraph(New Range(doc, doc.Text.Length, doc.Text.Length))
        End Function
    End Class

    Public Class Find
        Private ReadOnly Owner As Range

        Friend Sub New(owner As Range)
            Me.Owner = owner
        End Sub

        ' On a match the range narrows to the text found.
        Public Function Execute(Optional FindText As Object = Nothing) As Boolean
            ' The match is ordinal and so case-sensitive, whereas Word's Find ignores case unless
            ' MatchCase is set.
            Dim at = Owner.Text.IndexOf(CStr(FindText), StringComparison.Ordinal)
            If at < 0 Then Return False
            Owner.Start += at
            Owner.End = Owner.Start + CStr(FindText).Length
            Return True
        End Function
    End Class

    ' The cursor: typing replaces the selected text and leaves the cursor after what was typed.
    Public Class Selection
        Inherits Range

        Friend Sub New(doc As Document)
            MyBase.New(doc, 0, 0)
        End Sub

        Public ReadOnly Property Range As Range
            Get
                Return New Range(Doc, Start, [End])
            End Get
        End Property

        Public ReadOnly Property InlineShapes As New InlineShapes(Me)

        ''' <summary>
        ''' index is ignored. This gives the table most recently added to the document, or Nothing
        ''' if none was, not the index-th table in the selection as Word does.
        ''' </summary>
        Public Function Tables(index As Integer) As Table
            Return Doc.Tables.Last
        End Function

        Public Sub TypeText(Text As String)
            Me.Text = Text
            Start = [End]
        End Sub

        Public Sub TypeParagraph()
            TypeText(vbCr)
        End Sub

        ''' <summary>
        ''' Type is ignored, so every break is typed as character 12, the page-break mark.
        ''' </summary>
        Public Sub InsertBreak(Optional Type As Object = Nothing)
            TypeText(ChrW(12))
        End Sub

        Private Function LineStart(at As Integer) As Integer
            While at > 0 AndAlso Doc.Text(at - 1) <> vbCr
                at -= 1
            End While
            Return at
        End Function

        Private Function LineEnd(at As Integer) As Integer
            While at < Doc.Text.Length AndAlso Doc.Text(at) <> vbCr
                at += 1
            End While
            Return at
        End Function

        Private Sub MoveTo(at As Integer)
            Start = Math.Max(0, Math.Min(Doc.Text.Length, at))
            [End] = Start
        End Sub

        ''' <summary>
        ''' Returns 0 in every case, whereas Word returns how many characters the selection moved.
        ''' </summary>
        Public Function HomeKey(Optional Unit As Object = Nothing) As Integer
            MoveTo(If(Not IsNothing(Unit) AndAlso CInt(Unit) = WdUnits.wdStory, 0, LineStart(Start)))
            Return 0
        End Function

        Public Function EndKey(Optional Unit As Object = Nothing) As Integer
            MoveTo(If(Not IsNothing(Unit) AndAlso CInt(Unit) = WdUnits.wdStory, Doc.Text.Length, LineEnd([End])))
            Return 0
        End Function

        ''' <summary>
        ''' Unit is ignored. End always grows by one character, not by the unit asked for as in
        ''' Word.
        ''' </summary>
        Public Function MoveEnd(Optional Unit As Object = Nothing) As Integer
            [End] = Math.Min(Doc.Text.Length, [End] + 1)
            Return 1
        End Function

        Public Function Move(Optional Unit As Object = Nothing) As Integer
            MoveTo([End] + 1)
            Return 1
        End Function

        ''' <summary>
        ''' Lines here are the stretches between vbCr marks, not the lines Word lays out on the
        ''' page, so a long paragraph counts as a single line.
        ''' </summary>
        Public Function MoveDown() As Integer
            Dim column = Start - LineStart(Start)
            Dim next_ = LineEnd(Start)
            If next_ >= Doc.Text.Length Then Return 0
            MoveTo(Math.Min(next_ + 1 + column, LineEnd(next_ + 1)))
            Return 1
        End Function

        Public Function MoveUp() As Integer
            Dim first = LineStart(Start)
            If first = 0 Then Return 0
            Dim column = Start - first
            Dim previous = LineStart(first - 1)
            MoveTo(Math.Min(previous + column, first - 1))
            Return 1
        End Function

        ' Bookmarks are not kept in the text, so the cursor stays where it is.
        Public Function [GoTo](Optional What As Object = Nothing, Optional Name As Object = Nothing) As Range
            Return Range
        End Function
    End Class

    Public Class InlineShape
    End Class

    Public Class InlineShapes
        Private ReadOnly Owner As Selection

        Friend Sub New(owner As Selection)
            Me.Owner = owner
        End Sub

        ' The picture stands in the text as its file name.
        Public Function AddPicture(FileName As String, Optional LinkToFile As Object = Nothing, Optional SaveWithDocument As Object = Nothing) As InlineShape
            Owner.TypeText("[" & FileName & "]")
            Return New InlineShape()
        End Function
    End Class

    Public Class Table
        Public Property ApplyStyleHeadingRows As Boolean
        Public Property ApplyStyleLastRow As Boolean
        Public Property ApplyStyleFirstColumn As Boolean
        Public Property ApplyStyleLastColumn As Boolean
        Public Property ApplyStyleRowBands As Boolean
        Public Property ApplyStyleColumnBands As Boolean
    End Class

    Public Class Tables
        Private ReadOnly Doc As Document
        Friend Last As Table

        Friend Sub New(doc As Document)
            Me.Doc = doc
        End Sub

        ' The table's rows as lines of tab-separated empty cells at the range.
        Public Function Add(Range As Range, NumRows As Integer, NumColumns As Integer, Optional DefaultTableBehavior As Object = Nothing, Optional AutoFitBehavior As Object = Nothing) As Table
            Dim row = New String(ControlChars.Tab, Math.Max(0, NumColumns - 1)) & vbCr
            Doc.Text.Insert(Range.Start, String.Concat(Enumerable.Repeat(row, NumRows)))
            Doc.Cursor.Start = Range.Start
            Doc.Cursor.End = Range.Start
            Last = New Table()
            Return Last
        End Function
    End Class

    Public Class MailMerge
        Private ReadOnly Doc As Document

        Friend Sub New(doc As Document)
            Me.Doc = doc
        End Sub

        Public Property MainDocumentType As WdMailMergeMainDocType
        Public ReadOnly Property Fields As New MailMergeFields()

        ' The data source is only remembered: merging is Word's, and no merge is run here.
        Public Property DataSourceName As String

        Public Sub OpenDataSource(Name As String, Optional Format As Object = Nothing, Optional ConfirmConversions As Object = Nothing, Optional [ReadOnly] As Object = Nothing,
                                  Optional LinkToSource As Object = Nothing, Optional AddToRecentFiles As Object = Nothing, Optional PasswordDocument As Object = Nothing,
                                  Optional PasswordTemplate As Object = Nothing, Optional Revert As Object = Nothing, Optional WritePasswordDocument As Object = Nothing,
                                  Optional WritePasswordTemplate As Object = Nothing, Optional Connection As Object = Nothing, Optional SQLStatement As Object = Nothing,
                                  Optional SQLStatement1 As Object = Nothing, Optional OpenExclusive As Object = Nothing, Optional SubType As Object = Nothing)
            DataSourceName = Name
        End Sub
    End Class

    Public Class MailMergeFields
        ' A merge field shows in the text as «Name».
        Public Function Add(Range As Range, Name As String) As Object
            Dim sel = Range.Doc.Cursor
            sel.Start = Range.Start
            sel.End = Range.End
            sel.TypeText(ChrW(171) & Name & ChrW(187))
            ' Word returns the new MailMergeField; this stub returns Nothing.
            Return Nothing
        End Function
    End Class

End Namespace
