' Drives Microsoft Word through COM interop to build letters: it starts or attaches to Word, moves
' the selection, types text, inserts tables, pictures and page breaks, and sets up a form-letter
' mail merge over a table chosen per workstation. All methods share module-level state. MyWord and
' WordDoc must first be set by WDApriNeWD or GetWord, and most editing goes through
' MyWord.Selection, so it acts on whichever document is active. The mail-merge methods find
' placeholder text such as <Indirizzo> with WDFindText, then type labels and merge fields at the
' resulting selection. SalvaDoc saves through a dialog and then calls CloseWord, which quits Word
' and, when DetectWord found no Word window beforehand, also ends a WINWORD process.
Imports System.Runtime.InteropServices
Imports Microsoft.Office.Interop
Module GestisciWord

    Public TestDoc As String
    ''' <summary>
    ''' Word instance that every method drives. Only WDApriNeWD or GetWord assign it, and nothing
    ''' here checks it for Nothing, so one of them must run first.
    ''' </summary>
    Public MyWord As Word.Application
    ''' <summary>
    ''' Document created by WDApriNeWD or GetWord. The Find-based methods search its Content, while
    ''' Selection-based methods act on the active document, which is why several methods activate a
    ''' document first.
    ''' </summary>
    Public WordDoc As Word.Document
    Public WdLine As Word.Range
    Dim rng, myRange, myRange1, Ik As Word.Range
    Dim start As Integer
    Dim finish As Integer
    ''' <summary>
    ''' Set by DetectWord and read by CloseWord and WordProcessKill to decide whether a WINWORD
    ''' process is ended on close.
    ''' </summary>
    Public WordWasNotRunning As Boolean
    ''' <summary>
    ''' ANSI user32 lookup of a top-level window. The window name is declared as Integer, so passing
    ''' 0 sends a null pointer and the match is by class name alone.
    ''' </summary>
    Declare Function FindWindow Lib "user32" Alias "FindWindowA" (ByVal lpClassName As String, ByVal lpWindowName As Integer) As Integer
    ''' <summary>
    ''' SendMessage is synchronous: it returns only after the target window has handled the message.
    ''' </summary>
    Declare Function SendMessage Lib "user32" Alias "SendMessageA" (ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

    Dim hWnd As Integer
    Dim MyWordProcessesId As Integer
    ''' <summary>
    ''' &amp;H400 is the standard WM_USER base. Messages sent here are offsets from it.
    ''' </summary>
    Const WM_USER As Short = &H400S
    Public oTable As Word.Table
    ''' <summary>
    ''' Last paragraph appended by WdAddParagraf. WdAddParagrafBeginning reads it later, so it
    ''' carries state between those two calls.
    ''' </summary>
    Public oPara1 As Word.Paragraph
    Public oRng As Word.Range
    Public oShape As Word.InlineShape
    Public oChart As Object
    ''' <summary>
    ''' Save dialog used only by SalvaDoc, which resets its name, filter and extension on each call.
    ''' </summary>
    Dim CommonDialog1 As New SaveFileDialog
    ''' <summary>
    ''' Open dialog shared by ApriFileJpg and ApriFileDoc. Each of them resets the properties it
    ''' relies on, so the previous caller's filter does not carry over.
    ''' </summary>
    Dim CD As New OpenFileDialog

    ''' <summary>
    ''' Shows the open dialog preset to Filename. It returns True and writes the chosen path back
    ''' into the ByRef Filename only on OK. On Cancel or error, Filename is left untouched and the
    ''' result is False.
    ''' </summary>
    Public Function ApriFileJpg(ByRef Filename As String) As Boolean

        On Error Resume Next

        CD.Filter = "Immagine (*.Jpg)|*.jpg|ICO files(*.ico)|*.ico|tutti i files(*.*)|*.*"
        ' FilterIndex counts from 1, so 2 preselects the second pair of the filter string, the ICO
        ' entry.
        CD.FilterIndex = 2
        CD.FileName = Filename
        CD.DefaultExt = "docx"
        ' This replaces the Resume Next above. From here on, an exception such as one thrown by
        ' ShowDialog jumps to L0 and returns False instead of propagating.
        On Error GoTo L0
        If CD.ShowDialog() = DialogResult.OK Then
            Filename = CD.FileName
            Return True
        End If
L0:
        Return False
    End Function

    ''' <summary>
    ''' Same contract as ApriFileJpg, for Word documents: True with the path in Filename on OK,
    ''' False otherwise.
    ''' </summary>
    Public Function ApriFileDoc(ByRef Filename As String) As Boolean

        On Error Resume Next

        CD.Filter = "doc files(*.doc)|*.doc|doc files(*.docx)|*.docx|tutti i files(*.*)|*.*"
        ' Index 2 preselects the *.docx entry, the second pair in the filter string.
        CD.FilterIndex = 2
        CD.FileName = Filename
        CD.DefaultExt = "docx"
        On Error GoTo L0
        If CD.ShowDialog() = DialogResult.OK Then
            Filename = CD.FileName
            Return True
        End If
L0:
        Return False
    End Function
    ''' <summary>
    ''' Starts Word through late-bound CreateObject, shows it and stores a new blank document in
    ''' WordDoc. It does not touch WordWasNotRunning, so whether CloseWord ends a process depends on
    ''' an earlier DetectWord.
    ''' </summary>
    Public Sub WDApriNeWD()
        'Start a new instance of Word.
        MyWord = CreateObject("Word.Application")
        MyWord.Visible = True

        'Open a new document.
        WordDoc = MyWord.Documents.Add()

    End Sub
    ''' <summary>
    ''' Appends Testo as a bold paragraph at the end of WordDoc, wherever the selection is, and
    ''' keeps that paragraph in oPara1 for WdAddParagrafBeginning.
    ''' </summary>
    Public Sub WdAddParagraf(ByVal Testo As String)


        With MyWord

            'Create a new paragraph and insert an ordinary paragraph 
            'of type "Normal".
            oPara1 = WordDoc.Content.Paragraphs.Add

            oPara1.Range.Text = Testo

            'Make the character format bold.
            oPara1.Range.Font.Bold = True


            ' Adds a paragraph mark after the bold text, so whatever is appended next starts in a
            ' paragraph of its own.
            oPara1.Range.InsertParagraphAfter()

        End With
    End Sub
    ''' <summary>
    ''' Moves the selection of the active document to bookmark Testo. An unknown bookmark name
    ''' raises an error that On Error Resume Next swallows, leaving the selection where it was.
    ''' </summary>
    Public Sub WdMoveToBookmark(ByVal Testo As String)

        With MyWord
            'Skip error handling regarding locating of a string 
            'of text.
            On Error Resume Next

            'Move the selection to the bookmark named Testo.

            .Selection.GoTo(What:=Word.WdGoToItem.wdGoToBookmark, Name:=Testo)

        End With
    End Sub
    ''' <summary>
    ''' Inserts a page break at the selection of the active document. Callers position the selection
    ''' first, for instance with WDVaiAllaFine.
    ''' </summary>
    Public Sub WdInsertPage()

        With MyWord
            ' Add a page break at the end of the selection.
            .ActiveDocument.Activate()
            .Selection.MoveEnd()
            .Selection.InsertBreak(Type:=Word.WdBreakType.wdPageBreak)
        End With
    End Sub
    ''' <summary>
    ''' Searches all of WordDoc for the first occurrence of Testo and selects it, so later Selection
    ''' calls in the mail-merge methods work at that spot. myRange is rebuilt from Content on every
    ''' call, so each search starts at the top of the document regardless of earlier matches.
    ''' </summary>
    Public Sub WDFindText(ByVal Testo As String)

        'Assign focus to range object.
        myRange = WordDoc.Content

        'If the Find object finds the text, select all the 
        'found text.
        With myRange.Find
            'Search for text.

            ' Execute on a Range narrows the range to the first match. When nothing is found the
            ' selection is left where it was.
            If .Execute(FindText:=Testo) Then
                ' Select moves Word's selection onto the found text. The callers then type there
                ' with TypeText.
                myRange.Select()
            End If
        End With
    End Sub
    ''' <summary>
    ''' Replaces the first occurrence of Testo. Because the search restarts at the top on each call,
    ''' repeated calls replace successive occurrences: turning "X X" into "Y Y" takes two calls with
    ''' Testo "X" and NewTesto "Y". If NewTesto contains Testo, the next call finds the replaced
    ''' text again.
    ''' </summary>
    Public Sub WDFindReplaceText(ByVal Testo As String, ByVal NewTesto As String)

        'Assign focus to range object.
        myRange = WordDoc.Content

        'If the Find object finds the text, select all the 
        'found text.
        With myRange.Find
            'Search for text.

            If .Execute(FindText:=Testo) Then
                myRange.Select()
                ' Only the first occurrence is replaced. Nothing changes when the text is not found.
                myRange.Text = NewTesto
            End If

        End With
    End Sub
    ''' <summary>
    ''' Deletes the first occurrence of Testo from WordDoc. The match is selected first, so
    ''' afterwards the selection sits where the deleted text was.
    ''' </summary>
    Public Sub WDFindDeleteText(ByVal Testo As String)

        'Assign focus to range object.
        myRange = WordDoc.Content

        'If the Find object finds the text, select all the 
        'found text.
        With myRange.Find
            'Search for text.

            ' Only a found match is deleted. A failed search deletes nothing.
            If .Execute(FindText:=Testo) Then
                myRange.Select()

                'Delete range contents.
                myRange.Delete()
            End If
        End With
    End Sub
    ''' <summary>
    ''' Puts the insertion point at the end of the active document's main text, the usual place
    ''' before appending with WdAddSpazio or WdInsertPage.
    ''' </summary>
    Public Sub WDVaiAllaFine()

        With MyWord

            .ActiveDocument.Activate()
            .Selection.MoveEnd()
            ' EndKey with wdStory collapses the selection to the end of the document, whatever
            ' MoveEnd extended it to.
            .Selection.EndKey(Unit:=Word.WdUnits.wdStory)
        End With
    End Sub
    ''' <summary>
    ''' Moves the insertion point to the very start of the active document's main text.
    ''' </summary>
    Public Sub WDVaiAllInizio()

        With MyWord
            .ActiveDocument.Activate()
            .Selection.HomeKey(Unit:=Word.WdUnits.wdStory)
            .Selection.HomeKey(Unit:=Word.WdUnits.wdLine)
        End With
    End Sub
    ''' <summary>
    ''' Inserts an R-by-C table at the start of the line below the one holding the selection, then
    ''' applies style options. R and C go to Tables.Add unchanged.
    ''' </summary>
    Public Sub WDInsertTable(R As Integer, C As Integer)

        With MyWord

            .Selection.HomeKey(Unit:=Word.WdUnits.wdLine)
            ' WDScendi steps past the end of the current line, so the table goes at the start of
            ' the following line instead of the current one.
            WDScendi()
            ' wdWord9TableBehavior gives the table Word's default table style, which the
            ' ApplyStyle flags below adjust. wdAutoFitFixed keeps column widths fixed instead of
            ' sizing them to their content.
            .ActiveDocument.Tables.Add(.Selection.Range, R, C, DefaultTableBehavior:=Word.WdDefaultTableBehavior.wdWord9TableBehavior, AutoFitBehavior:=Word.WdAutoFitBehavior.wdAutoFitFixed)
            ' Selection.Tables(1) is the first table within the selection, and it is the table the
            ' flags are set on.
            With .Selection.Tables(1)

                ' The style's special formatting goes to the header row, the first column and
                ' alternate rows. The last row, last column and column bands stay plain.
                .ApplyStyleHeadingRows = True

                .ApplyStyleLastRow = False
                .ApplyStyleFirstColumn = True
                .ApplyStyleLastColumn = False
                .ApplyStyleRowBands = True
                .ApplyStyleColumnBands = False
            End With

        End With

    End Sub
    ''' <summary>
    ''' Embeds the picture at path Indirizzo at the start of the current line. The False and True
    ''' arguments mean the picture is not linked to the file but saved with the document, so the
    ''' document keeps the image even if the file later moves.
    ''' </summary>
    Public Sub WDInsertImage(Indirizzo As String)

        With MyWord
            ' Position the cursor.
            .Selection.HomeKey(Unit:=Word.WdUnits.wdLine)
            ' Insert the picture.
            .Selection.InlineShapes.AddPicture(Indirizzo, False, True)

        End With

    End Sub
    ''' <summary>
    ''' Puts the insertion point at the start of the next line: EndKey goes to the end of the
    ''' current line, then Move by one character steps past it. WDInsertTable and WdAddText rely on
    ''' this.
    ''' </summary>
    Public Sub WDScendi()

        With MyWord
            .ActiveDocument.Activate()
            .Selection.EndKey(Unit:=Word.WdUnits.wdLine)
            .Selection.Move(Unit:=Word.WdUnits.wdCharacter)
        End With
    End Sub
    ''' <summary>
    ''' Moves to the start of the line above. Going home first puts the cursor at column 0 before
    ''' MoveUp.
    ''' </summary>
    Public Sub WDSali()

        With MyWord
            .ActiveDocument.Activate()
            .Selection.HomeKey(Unit:=Word.WdUnits.wdLine)
            .Selection.MoveUp()
        End With
    End Sub
    ''' <summary>
    ''' Activating WordDoc makes MyWord.Selection refer to it. WDScendi then moves to the next line
    ''' and Testo is typed there, with no paragraph mark after it.
    ''' </summary>
    Public Sub WdAddText(ByVal Testo As String)

        WordDoc.Activate()
        WDScendi()
        With MyWord
            .Selection.TypeText(Testo)
        End With
    End Sub
    ''' <summary>
    ''' Types Testo as a new first paragraph of WordDoc, then adds an empty paragraph before oPara1.
    ''' oPara1 is set only by WdAddParagraf, so that method must have run first. With oPara1 still
    ''' Nothing, the last step throws, because no error handler is active here.
    ''' </summary>
    Public Sub WdAddParagrafBeginning(ByVal Testo As String)

        With MyWord


            WordDoc.Activate()
            WDVaiAllInizio()
            .Selection.HomeKey(Unit:=Word.WdUnits.wdStory)
            .Selection.TypeText(Testo)
            .Selection.TypeParagraph()

            ' Inserts a blank paragraph in front of the last bold paragraph added by
            ' WdAddParagraf, separating it from the text before it.
            oPara1.Range.InsertParagraphBefore()

        End With
    End Sub
    ''' <summary>
    ''' Types a paragraph mark at the selection of the active document. At the end of the text this
    ''' adds an empty line; inside a line it splits the line in two.
    ''' </summary>
    Public Sub WdAddSpazio()


        With MyWord
            .ActiveDocument.Activate()

            .Selection.TypeParagraph()

        End With

    End Sub
    ''' <summary>
    ''' Makes the active document a form-letter mail merge over table "Indirizzi" followed by
    ''' NomePc, and writes the recipient address block at the &lt;Indirizzo&gt; placeholder. With
    ''' NomePc "PC01", for example, the query is SELECT * FROM "IndirizziPC01".
    ''' </summary>
    Public Sub WdInserisciIndirizzi()


        On Error Resume Next
        ' This handler replaces the Resume Next just above. Any failing statement, such as
        ' OpenDataSource or a field name the table lacks, goes to L0, shows its message and
        ' continues with the next statement, so one bad field costs one message box rather than
        ' the whole letter.
        On Error GoTo L0
        With MyWord
            sql = " Select Titolo ,Nome,Cognome,Indirizzo,cap,Citta, Provincia, Descstato from Indirizzi" & NomePc & ""

            'Specify the document type here, i.e. letter, for the document to be merged.
            .ActiveDocument.MailMerge.MainDocumentType = Microsoft.Office.Interop.Word.WdMailMergeMainDocType.wdFormLetters


            'Insert the data source you want to use for the mail merge.

            Dim DataUrl As String
            ' Builds an OLE DB connection string with the MSDASQL provider, which bridges to ODBC.
            ' The ODBC settings sit in Extended Properties between the Chr(34) quotes, with the
            ' workstation and database taken from Nome_Server and Nome_Db and Windows
            ' authentication through Trusted_Connection.
            DataUrl = "Provider=MSDASQL.1;Persist Security Info=True;Extended Properties="
            DataUrl = DataUrl & Chr(34)
            DataUrl += "DSN=Prireno_Server;Description=Dati;UID=;Trusted_Connection=Yes;APP=Microsoft Office;WSID=" & Nome_Server & ";DATABASE=" & Nome_Db & Chr(34) & ";Initial Catalog=" & Nome_Db & Chr(34)


            Dim Tabella As String
            Tabella = "Indirizzi"
            ' The table name is the fixed prefix followed by NomePc. It is placed in SQLStatement
            ' in double quotes, as a quoted identifier.
            Tabella += NomePc

            With .ActiveDocument.MailMerge
                ' LinkToSource set to True makes Word rerun the connection and query each time the
                ' main document is opened, instead of keeping a static copy of the data.
                .OpenDataSource(Name:="C:\Coge\Files\Indirizzi.odc",
                 ConfirmConversions:=False,
                ReadOnly:=False,
                LinkToSource:=True,
                AddToRecentFiles:=False,
                PasswordDocument:="",
                PasswordTemplate:="",
                WritePasswordDocument:="",
                WritePasswordTemplate:="",
                Revert:=False,
                Format:=Microsoft.Office.Interop.Word.WdOpenFormat.wdOpenFormatAuto,
                 Connection:=DataUrl,
                SQLStatement:="SELECT * FROM """ & Tabella & """",
                 SQLStatement1:="",
                 SubType:=Microsoft.Office.Interop.Word.WdMergeSubType.wdMergeSubTypeOther)


            End With
            ' The template must contain the <Indirizzo> placeholder. If it is missing, the
            ' selection is left where it was and the following typing starts there.
            WDFindText("<Indirizzo>")
            ' Each address line starts with the same run of spaces, which pushes the block to the
            ' right. The calls below produce, in order: Titolo / Cognome Nome / Indirizzo / cap
            ' Citta (Provincia) - Descstato / an empty line / E-Mail: followed by the address. A
            ' merged fourth line reads, for example, 20100 Milano (MI) - Italia.
            .Selection.TypeText("                                                                    ")
            ' Fields.Add inserts a MERGEFIELD for the named column at the selection. A name the
            ' data source does not have raises an error, which is handled at L0.
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "Titolo")
            .Selection.TypeParagraph()
            .Selection.TypeText("                                                                    ")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "Cognome")
            .Selection.TypeText(" ")

            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "Nome")

            .Selection.TypeParagraph()
            .Selection.TypeText("                                                                    ")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "Indirizzo")
            .Selection.TypeParagraph()
            .Selection.TypeText("                                                                    ")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "cap")
            .Selection.TypeText(" ")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "Citta")
            .Selection.TypeText(" (")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "Provincia")
            .Selection.TypeText(") - ")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "Descstato")
            .Selection.TypeParagraph()
            .Selection.TypeParagraph()
            .Selection.TypeText("E-Mail: ")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "IndirizzoPostaElettronica")
            .Selection.TypeParagraph()

        End With
        Exit Sub
' Reached only through an error. Resume Next continues after the failing statement, so the rest of
' the block is still written.
L0:
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Uses the same merge setup and address block as WdInserisciIndirizzi, over table
    ''' "IndirizziReminder" followed by NomePc. It then fills the &lt;Reminder&gt; placeholder with
    ''' the due date, the date paid up to, and the months and amount due.
    ''' </summary>
    Public Sub WdInserisciIndirizziReminder()


        On Error Resume Next
        On Error GoTo L0
        With MyWord

            sql = " Select Titolo ,Nome,Cognome,Indirizzo,cap,Citta, Provincia, Descstato from IndirizziReminder" & NomePc & ""

            'Specify the document type here, i.e. letter, for the document to be merged.
            .ActiveDocument.MailMerge.MainDocumentType = Microsoft.Office.Interop.Word.WdMailMergeMainDocType.wdFormLetters


            'Insert the data source you want to use for the mail merge.

            Dim DataUrl As String
            DataUrl = "Provider=MSDASQL.1;Persist Security Info=True;Extended Properties="
            DataUrl = DataUrl & Chr(34)
            DataUrl += "DSN=Prireno_Server;Description=Dati;UID=;Trusted_Connection=Yes;APP=Microsoft Office;WSID=" & Nome_Server & ";DATABASE=" & Nome_Db & Chr(34) & ";Initial Catalog=" & Nome_Db & Chr(34)


            Dim Tabella As String
            Tabella = "IndirizziReminder"
            Tabella += NomePc

            With .ActiveDocument.MailMerge
                .OpenDataSource(Name:="C:\Coge\Files\IndirizziReminder.odc",
                 ConfirmConversions:=False,
                ReadOnly:=False,
                LinkToSource:=True,
                AddToRecentFiles:=False,
                PasswordDocument:="",
                PasswordTemplate:="",
                WritePasswordDocument:="",
                WritePasswordTemplate:="",
                Revert:=False,
                Format:=Microsoft.Office.Interop.Word.WdOpenFormat.wdOpenFormatAuto,
                 Connection:=DataUrl,
                SQLStatement:="SELECT * FROM """ & Tabella & """",
                 SQLStatement1:="",
                 SubType:=Microsoft.Office.Interop.Word.WdMergeSubType.wdMergeSubTypeOther)

            End With
            WDFindText("<Indirizzo>")
            .Selection.TypeText("                                                                    ")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "Titolo")
            .Selection.TypeParagraph()
            .Selection.TypeText("                                                                    ")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "Cognome")
            .Selection.TypeText(" ")

            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "Nome")

            .Selection.TypeParagraph()
            .Selection.TypeText("                                                                    ")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "Indirizzo")
            .Selection.TypeParagraph()
            .Selection.TypeText("                                                                    ")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "cap")
            .Selection.TypeText(" ")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "Citta")
            .Selection.TypeText(" (")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "Provincia")
            .Selection.TypeText(") - ")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "Descstato")
            .Selection.TypeParagraph()
            .Selection.TypeParagraph()
            .Selection.TypeText("E-Mail: ")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "IndirizzoPostaElettronica")
            .Selection.TypeParagraph()
            ' Second placeholder search. If <Reminder> is not found, the reminder lines are typed
            ' wherever the address block left the selection.
            WDFindText("<Reminder>")
            .Selection.TypeText("Scadenza del ")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "DataFine")
            .Selection.TypeParagraph()
            .Selection.TypeText("Ultimo versamento sino al ")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "DataUltima")
            .Selection.TypeParagraph()
            ' Gives a line such as "Importo in scadenza Mesi 3 € 45,00", with Mesi and Importo
            ' filled from each record.
            .Selection.TypeText("Importo in scadenza Mesi ")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "Mesi")
            .Selection.TypeText(" € ")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "Importo")

        End With
        Exit Sub
L0:
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Receipt variant: the same address block, over table "IndirizziRicevuta" followed by NomePc.
    ''' At &lt;Incasso&gt; it writes the payment line, and the project comes first only when SiProg
    ''' is True.
    ''' </summary>
    Public Sub WdInserisciIndirizziRicevuta(SiProg As Boolean)


        On Error Resume Next
        On Error GoTo L0
        With MyWord

            sql = " Select Titolo ,Nome,Cognome,Indirizzo,cap,Citta, Provincia, Descstato "
            sql += vbNewLine & ", Donazione "
            sql += vbNewLine & ", DataReport "
            sql += vbNewLine & ", NumeroTransazione "
            sql += vbNewLine & ", Sede "
            sql += vbNewLine & ", Description "
            sql += vbNewLine & ", Progetto "
            sql += vbNewLine & " from IndirizziRicevuta" & NomePc & ""

            'Specify the document type here, i.e. letter, for the document to be merged.
            .ActiveDocument.MailMerge.MainDocumentType = Microsoft.Office.Interop.Word.WdMailMergeMainDocType.wdFormLetters


            'Insert the data source you want to use for the mail merge.

            Dim DataUrl As String
            DataUrl = "Provider=MSDASQL.1;Persist Security Info=True;Extended Properties="
            DataUrl = DataUrl & Chr(34)
            DataUrl += "DSN=Prireno_Server;Description=Dati;UID=;Trusted_Connection=Yes;APP=Microsoft Office;WSID=" & Nome_Server & ";DATABASE=" & Nome_Db & Chr(34) & ";Initial Catalog=" & Nome_Db & Chr(34)


            Dim Tabella As String
            Tabella = "IndirizziRicevuta"
            Tabella += NomePc

            With .ActiveDocument.MailMerge
                .OpenDataSource(Name:="C:\Coge\Files\IndirizziRicevuta.odc",
                 ConfirmConversions:=False,
                ReadOnly:=False,
                LinkToSource:=True,
                AddToRecentFiles:=False,
                PasswordDocument:="",
                PasswordTemplate:="",
                WritePasswordDocument:="",
                WritePasswordTemplate:="",
                Revert:=False,
                Format:=Microsoft.Office.Interop.Word.WdOpenFormat.wdOpenFormatAuto,
                 Connection:=DataUrl,
                SQLStatement:="SELECT * FROM """ & Tabella & """",
                 SQLStatement1:="",
                 SubType:=Microsoft.Office.Interop.Word.WdMergeSubType.wdMergeSubTypeOther)

            End With
            WDFindText("<Indirizzo>")
            .Selection.TypeText("                                                                    ")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "Titolo")
            .Selection.TypeParagraph()
            .Selection.TypeText("                                                                    ")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "Cognome")
            .Selection.TypeText(" ")

            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "Nome")

            .Selection.TypeParagraph()
            .Selection.TypeText("                                                                    ")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "Indirizzo")
            .Selection.TypeParagraph()
            .Selection.TypeText("                                                                    ")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "cap")
            .Selection.TypeText(" ")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "Citta")
            .Selection.TypeText(" (")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "Provincia")
            .Selection.TypeText(") - ")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "Descstato")
            .Selection.TypeParagraph()
            .Selection.TypeParagraph()
            .Selection.TypeText("E-Mail: ")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "IndirizzoPostaElettronica")
            .Selection.TypeParagraph()
            WDFindText("<Incasso>")
            sql += vbNewLine & ", Donazione "
            sql += vbNewLine & ", DataReport "
            sql += vbNewLine & ", NumeroTransazione "
            sql += vbNewLine & ", Sede "
            sql += vbNewLine & ", Description "
            sql += vbNewLine & ", Progetto "
            .Selection.TypeParagraph()
            ' With SiProg False the line begins straight with the description: two spaces,
            ' Description, " il ", DataReport, " € ", Donazione, each field filled per record.
            If SiProg = True Then
                .Selection.TypeText("Progetto ")
                .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "Progetto")
            End If
            .Selection.TypeText("  ")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "Description")
            .Selection.TypeText(" il ")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "DataReport")
            .Selection.TypeText(" € ")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "Donazione")


        End With
        Exit Sub
L0:
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Same pattern, over table "IndirizziTanksSad" followed by NomePc. At &lt;Incasso&gt; it
    ''' writes the optional project, then the beneficiary, the donation date and the amount.
    ''' </summary>
    Public Sub WdInserisciIndirizziTanksSad(SiProg As Boolean)


        On Error Resume Next
        On Error GoTo L0
        With MyWord

            'Specify the document type here, i.e. letter, for the document to be merged.
            .ActiveDocument.MailMerge.MainDocumentType = Microsoft.Office.Interop.Word.WdMailMergeMainDocType.wdFormLetters


            'Insert the data source you want to use for the mail merge.

            Dim DataUrl As String
            DataUrl = "Provider=MSDASQL.1;Persist Security Info=True;Extended Properties="
            DataUrl = DataUrl & Chr(34)
            DataUrl += "DSN=Prireno_Server;Description=Dati;UID=;Trusted_Connection=Yes;APP=Microsoft Office;WSID=" & Nome_Server & ";DATABASE=" & Nome_Db & Chr(34) & ";Initial Catalog=" & Nome_Db & Chr(34)


            Dim Tabella As String
            Tabella = "IndirizziTanksSad"
            Tabella += NomePc

            With .ActiveDocument.MailMerge
                .OpenDataSource(Name:="C:\Coge\Files\IndirizziRicevuta.odc",
                 ConfirmConversions:=False,
                ReadOnly:=False,
                LinkToSource:=True,
                AddToRecentFiles:=False,
                PasswordDocument:="",
                PasswordTemplate:="",
                WritePasswordDocument:="",
                WritePasswordTemplate:="",
                Revert:=False,
                Format:=Microsoft.Office.Interop.Word.WdOpenFormat.wdOpenFormatAuto,
                 Connection:=DataUrl,
                SQLStatement:="SELECT * FROM """ & Tabella & """",
                 SQLStatement1:="",
                 SubType:=Microsoft.Office.Interop.Word.WdMergeSubType.wdMergeSubTypeOther)

            End With
            WDFindText("<Indirizzo>")
            .Selection.TypeText("                                                                    ")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "Titolo")
            .Selection.TypeParagraph()
            .Selection.TypeText("                                                                    ")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "Cognome")
            .Selection.TypeText(" ")

            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "Nome")

            .Selection.TypeParagraph()
            .Selection.TypeText("                                                                    ")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "Indirizzo")
            .Selection.TypeParagraph()
            .Selection.TypeText("                                                                    ")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "cap")
            .Selection.TypeText(" ")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "Citta")
            .Selection.TypeText(" (")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "Provincia")
            .Selection.TypeText(") - ")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "Descstato")
            .Selection.TypeParagraph()
            .Selection.TypeParagraph()
            .Selection.TypeText("E-Mail: ")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "IndirizzoPostaElettronica")
            .Selection.TypeParagraph()
            WDFindText("<Incasso>")
            .Selection.TypeParagraph()
            ' The project label and field are typed only when SiProg is True. Otherwise the line
            ' starts with the beneficiary label.
            If SiProg = True Then
                .Selection.TypeText("Progetto ")
                .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "Progetto")
            End If

            .Selection.TypeText("  Beneficiario")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "Beneficiari")

            .Selection.TypeText("  Il")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "DataDonazione")

            .Selection.TypeText(" € ")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "Donazione")

        End With
        Exit Sub
L0:
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Certification variant, over table "IndirizziCertificazione" followed by NomePc. After the
    ''' address block, the &lt;Incasso&gt; line holds only the optional project and the donation
    ''' amount.
    ''' </summary>
    Public Sub WdInserisciIndirizziCertificazione(SiProg As Boolean)


        On Error Resume Next
        On Error GoTo L0
        With MyWord
            sql = " Select Titolo ,Nome,Cognome,Indirizzo,cap,Citta, Provincia, Descstato from IndirizziCertificazione" & NomePc

            'Specify the document type here, i.e. letter, for the document to be merged.
            .ActiveDocument.MailMerge.MainDocumentType = Microsoft.Office.Interop.Word.WdMailMergeMainDocType.wdFormLetters


            'Insert the data source you want to use for the mail merge.

            Dim DataUrl As String
            DataUrl = "Provider=MSDASQL.1;Persist Security Info=True;Extended Properties="
            DataUrl = DataUrl & Chr(34)
            DataUrl += "DSN=Prireno_Server;Description=Dati;UID=;Trusted_Connection=Yes;APP=Microsoft Office;WSID=" & Nome_Server & ";DATABASE=" & Nome_Db & Chr(34) & ";Initial Catalog=" & Nome_Db & Chr(34)

            Dim Tabella As String
            Tabella = "IndirizziCertificazione"
            Tabella += NomePc

            With .ActiveDocument.MailMerge
                .OpenDataSource(Name:="C:\Coge\Files\IndirizziCertificazione.odc",
                 ConfirmConversions:=False,
                ReadOnly:=False,
                LinkToSource:=True,
                AddToRecentFiles:=False,
                PasswordDocument:="",
                PasswordTemplate:="",
                WritePasswordDocument:="",
                WritePasswordTemplate:="",
                Revert:=False,
                Format:=Microsoft.Office.Interop.Word.WdOpenFormat.wdOpenFormatAuto,
                 Connection:=DataUrl,
                SQLStatement:="SELECT * FROM """ & Tabella & """",
                 SQLStatement1:="",
                 SubType:=Microsoft.Office.Interop.Word.WdMergeSubType.wdMergeSubTypeOther)
            End With
            WDFindText("<Indirizzo>")
            .Selection.TypeText("                                                                    ")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "Titolo")
            .Selection.TypeParagraph()
            .Selection.TypeText("                                                                    ")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "Cognome")
            .Selection.TypeText(" ")

            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "Nome")

            .Selection.TypeParagraph()
            .Selection.TypeText("                                                                    ")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "Indirizzo")
            .Selection.TypeParagraph()
            .Selection.TypeText("                                                                    ")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "cap")
            .Selection.TypeText(" ")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "Citta")
            .Selection.TypeText(" (")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "Provincia")
            .Selection.TypeText(") - ")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "Descstato")
            .Selection.TypeParagraph()
            .Selection.TypeParagraph()
            .Selection.TypeText("E-Mail: ")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "IndirizzoPostaElettronica")
            .Selection.TypeParagraph()

            WDFindText("<Incasso>")
            sql += vbNewLine & ", Donazione "
            sql += vbNewLine & ", Description "
            sql += vbNewLine & ", Progetto "
            .Selection.TypeParagraph()
            ' With SiProg False the line holds only " € " followed by the Donazione field.
            If SiProg = True Then
                .Selection.TypeText("Progetto ")
                .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "Progetto")
            End If

            .Selection.TypeText(" € ")
            .ActiveDocument.MailMerge.Fields.Add(.Selection.Range, "Donazione")


        End With
        Exit Sub
L0:
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Asks for a file name, proposing NomeFile with a single .Docx extension, saves WordDoc there
    ''' and closes Word. Word is hidden before the dialog opens, and only OK saves and closes, so
    ''' after Cancel the document is still open in a hidden Word.
    ''' </summary>
    Public Sub SalvaDoc(ByVal NomeFile As String)

        WordDoc.Application.Visible = False

        On Error Resume Next

        ' Replace ignores case here: "Lettera.Docx" and "Lettera.docx" both become "Lettera"
        ' and get ".Docx" back.
        NomeFile = Replace(NomeFile, ".Docx", "", Compare:=CompareMethod.Text)
        CommonDialog1.FileName = NomeFile & ".Docx"

        CommonDialog1.Filter = "Doc files(*.Docx)|*.Docx|Doc files(*.Doc)|*.Doc|tutti i files(*.*)|*.*"
        CommonDialog1.FilterIndex = 0
        CommonDialog1.DefaultExt = "Docx"
        ' From here on, errors show their message and resume at the next statement, so a failed
        ' SaveAs2 still leads to CloseWord.
        On Error GoTo L0
        If CommonDialog1.ShowDialog() = DialogResult.OK Then

            WordDoc.SaveAs2(FileName:=CommonDialog1.FileName)

            CloseWord()
        End If


        Exit Sub

L0:

        MsgBox(Err.Description)


        Resume Next


    End Sub

    ''' <summary>
    ''' Hides the window, closes without saving and quits Word, then ends a WINWORD process when
    ''' DetectWord found no Word running. Every step runs under L0's Resume Next, so a step that
    ''' fails, such as a second Quit on an instance already gone, is skipped silently.
    ''' </summary>
    Public Sub CloseWord()

        On Error Resume Next

        MyWord.Application.Parent.Windows(1).Visible = False

        On Error GoTo L0
        ' The False argument asks Word not to save changes, so callers save first, as SalvaDoc
        ' does.
        CObj(MyWord).Close(False)

        Stringa = Err.Number

        MyWord.Application.Quit()

        MyWord.Quit()

        ' The process is ended only when Word was not running before this module started it, which
        ' leaves a pre-existing Word session alone.
        If WordWasNotRunning Then
            WordProcessKill()
        End If

        Exit Sub

L0:
        Resume Next

    End Sub
    ''' <summary>
    ''' Ends a WINWORD process. When WordWasNotRunning is set, it kills the first process in the
    ''' list returned by GetProcessesByName. Otherwise it kills the entry whose position in that
    ''' list equals MyWordProcessesId, and any exception there is dropped by the empty Catch.
    ''' </summary>
    Private Sub WordProcessKill()
        ' Takes care of instances where the Word doc has been opened from Windows Explorer.
        Dim processes As Process() ' For identifying WINWORD process for "Kill"

        If WordWasNotRunning Then
            processes = Process.GetProcessesByName("WINWORD")
            ' This branch has no Try, so an empty process list makes processes(0) throw back to
            ' the caller. Called from CloseWord, the exception lands in its L0 handler and
            ' execution resumes past the call.
            processes(0).Kill()
            Exit Sub
        End If

        Try
            processes = Process.GetProcessesByName("WINWORD")
            Dim I As Integer
            For I = 0 To processes.Length - 1
                If I = MyWordProcessesId Then
                    processes(I).Kill()
                End If
            Next I

            Exit Sub
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Records, before an instance is started, whether a Word window already exists, so CloseWord
    ''' knows whether to end the process. It looks up a top-level window by class name. If one is
    ''' found, WordWasNotRunning becomes False and that window is sent WM_USER + 18.
    ''' </summary>
    Public Sub DetectWord()

        'Remember whether or not Microsoft Word was running
        WordWasNotRunning = True
        'Look for a window called "WINWORD.EXE".
        Dim Result As Integer
        Dim ClassName As String
        ClassName = "WINWORD.EXE"
        Result = FindWindow(ClassName, 0)
        'If the window is found, set WordWasNotRunning to False
        'and post a message to the window.
        If Result <> 0 Then
            WordWasNotRunning = False
            ' Result is the handle returned by FindWindow, so the message goes to the window just
            ' found.
            SendMessage(Result, WM_USER + 18, 0, 0)
        End If

    End Sub
    ''' <summary>
    ''' Calls DetectWord and ends with MyWord as a new Word instance and WordDoc as a new document
    ''' based on NomeFile as its template. The file on disk is therefore not edited, and SalvaDoc
    ''' must save the result under a name. On Error Resume Next lets each attempt fail quietly.
    ''' </summary>
    Public Sub GetWord(ByRef NomeFile As String)
        On Error Resume Next

        ' Detect Microsoft Word.
        DetectWord()

        ' The two GetObject calls try a running instance and then the file itself. Whatever they
        ' return is overwritten by the New Word.Application that follows.
        MyWord = CType(GetObject(, "WORD.Application"), Word.Application)
        MyWord = CType(GetObject(NomeFile), Word.Application)

        ' A fresh instance is created in every case, whatever the GetObject calls found.
        MyWord = New Word.Application

        ' Documents.Add with NomeFile uses the file as the template for a new, unsaved document.
        ' If NomeFile can't be opened, the error is ignored and WordDoc keeps its previous value.
        WordDoc = MyWord.Application.Documents.Add(NomeFile)


        If WordWasNotRunning = True Then
            SendMessage(hWnd, WM_USER + 18, 0, 0)
        End If

        ' An instance created through automation starts hidden, so the application and its first
        ' window are made visible to show the document.
        MyWord.Application.Visible = True

        MyWord.Application.Visible = True
        With MyWord.Parent
            'Display it.
            .Windows(1).Visible = True
        End With


    End Sub

End Module
