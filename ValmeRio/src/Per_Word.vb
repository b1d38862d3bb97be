' Writes a fixed skeleton of headings for sections 5 to 9 of a project document into an already
' open Word instance, working through its Selection object over COM interop. Inserisci_testo
' repeats the same recipe for every heading in document order. It moves the cursor down, forces a
' single underline, sometimes starts a new page, toggles bold on, types the title, ends the
' paragraph, then toggles bold off and clears the underline. The heading work shares module-level
' fields: objWord, which must already reference a live Word application with an open document, and
' strText and rngRange, which are overwritten for each heading. The headings are literal strings;
' nothing in the shown routine reads from a database.
Imports ADODB
Imports Microsoft.Office.Interop
Imports System.Data.SqlClient
Imports System.Windows.Forms.Application
Imports Microsoft.VisualBasic.ApplicationServices
''' <summary>
''' Because this is a VB.NET Module, each field below has a single copy shared by every caller.
''' Inserisci_testo has no access modifier, so it is Public: any code in the project can call it,
''' and it acts on whatever objWord currently holds.
''' </summary>
Module Per_word

    ''' <summary>
    ''' In VB.NET one As clause applies to every name in the list, so all four names here are
    ''' Double, not just ii. The same rule gives every name on the later string and date declaration
    ''' lines that line's type.
    ''' </summary>
    Private C_finanziatore, C_sottosettore, C_Stato, ii As Double
    Private A_Ente, txtFile As String
    Private C_Progetto As Integer
    ''' <summary>
    ''' Word automation object whose Selection drives every step of Inserisci_testo. It must
    ''' reference a running Word instance with an active document before that routine is called, or
    ''' the first Selection access fails with a null reference.
    ''' </summary>
    Private objWord As Word.Application
    Private objText As Word.Paragraph
    Private numero As Double, NomeFileDoc As String, N As Double
    Private Anno As Short
    Private rsconti As ADODB.Recordset
    Private C_progetto_sede As Double
    Private C_periodo As Short
    Private titolobreve As String
    Private Passi As Double
    Private Passo_attuale As Decimal
    ''' <summary>
    ''' Receives Selection.Range after every heading, so it reflects only the most recent insertion
    ''' point; each assignment replaces the previous range.
    ''' </summary>
    Private rngRange As Microsoft.Office.Interop.Word.Range
    ''' <summary>
    ''' strText is the scratch buffer for the heading being typed. It is rebuilt for each heading,
    ''' so after Inserisci_testo returns it holds the last title written.
    ''' </summary>
    Private strOriginalText, strText, strText1, memoria_a, memoria_b, memoria_c As String
    Private z As Double
    Private iParagrafo As Short
    Private DataFine, Datainizio, DataStart As Date
    Private datacontratto As Date

    ''' <summary>
    ''' Emits the headings entirely through the live Selection, so output lands wherever the cursor
    ''' is at the call, and each block starts where the previous one left the cursor. Bold uses
    ''' wdToggle, which flips the current state instead of setting it. The on/off pair per heading
    ''' gives bold titles and plain text after them only if the cursor is not bold on entry; if it
    ''' is, titles come out plain and what follows stays bold. Underline is set and cleared
    ''' explicitly in every block, so it cannot drift in the same way.
    ''' </summary>
    Sub Inserisci_testo()
        ' Each title gets one line break in front and two after. For this first heading strText
        ' becomes CRLF + "5.  Fattori esterni" + CRLF + CRLF before TypeText writes it, and
        ' TypeParagraph then adds one more paragraph mark.
        strText = vbCrLf + "5.  Fattori esterni" + vbCrLf
        ' The second trailing break is appended here instead of being written into the literal;
        ' the resulting string is the same either way.
        strText = strText & vbCrLf
        ' MoveDown with no arguments moves the cursor one line down and collapses the selection.
        ' When there is no line below, Word leaves the cursor where it is and the heading is
        ' simply appended.
        objWord.Selection.MoveDown()
        ' Underline is forced to single only when the current font has none. Any other underline
        ' style already at the cursor, such as double, is kept as it is for this heading.
        If objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone Then
            objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineSingle
        End If
        ' A page break comes before each top-level numbered heading (5, 6, 7, 8 and 9), so those
        ' sections start on a fresh page. The numbered sub-headings and unnumbered labels follow
        ' on from the text before them.
        objWord.Selection.InsertBreak(Word.WdBreakType.wdPageBreak)
        ' Restores the Word window to normal size before typing. This affects only the window, not
        ' the document, and every block repeats it.
        objWord.Application.WindowState = Word.WdWindowState.wdWindowStateNormal
        ' wdToggle flips bold at the insertion point, so the text typed next takes bold along with
        ' the single underline set above.
        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle '' Imposta 'grassetto' capolettera
        objWord.Selection.TypeText(strText)
        ' Ends the heading with a paragraph mark. The cursor now sits, collapsed, in the next
        ' paragraph, so the formatting changes below affect only what is typed after it.
        objWord.Selection.TypeParagraph() 'A capo

        ' This second toggle undoes the one above, and the two must stay paired. Removing either
        ' one inverts bold for this heading and every later one.
        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle  '' Elimina 'grassetto'
        objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone

        ' Storing the range is the last step of the recipe. The same block then repeats for each
        ' following title, differing only in the literal text and in whether a page break is
        ' inserted.
        rngRange = objWord.Selection.Range

        ' Numbered sub-headings carry their number and spacing inside the literal, for example
        ' "5.1." followed by four spaces. Numbering and indentation therefore come from the
        ' string, not from any Word list formatting.
        strText = vbCrLf + "5.1.    Condizioni esterne" + vbCrLf
        strText = strText & vbCrLf
        objWord.Selection.MoveDown()
        If objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone Then
            objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineSingle
        End If
        objWord.Application.WindowState = Word.WdWindowState.wdWindowStateNormal
        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle '' Imposta 'grassetto' capolettera
        objWord.Selection.TypeText(strText)
        objWord.Selection.TypeParagraph() 'A capo

        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle  '' Elimina 'grassetto'
        objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone

        rngRange = objWord.Selection.Range

        strText = vbCrLf + "5.2.    Rischi e adattabilità" + vbCrLf
        strText = strText & vbCrLf
        objWord.Selection.MoveDown()
        If objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone Then
            objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineSingle
        End If
        objWord.Application.WindowState = Word.WdWindowState.wdWindowStateNormal
        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle '' Imposta 'grassetto' capolettera
        objWord.Selection.TypeText(strText)
        objWord.Selection.TypeParagraph() 'A capo

        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle  '' Elimina 'grassetto'
        objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone

        rngRange = objWord.Selection.Range


        ' Section 6 uses the page-break variant like section 5. Inside it the titles are emitted
        ' in the order 6, 6.1, 6.2, then the unnumbered labels placed under 6.2.
        strText = vbCrLf + "6.  REALIZZAZIONE DELL'INTERVENTO" + vbCrLf
        strText = strText & vbCrLf
        objWord.Selection.MoveDown()
        If objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone Then
            objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineSingle
        End If
        ' The break is inserted after the underline is set but before bold is toggled and the
        ' title typed. The heading is therefore the first thing on the new page, preceded only by
        ' the leading line break in strText.
        objWord.Selection.InsertBreak(Word.WdBreakType.wdPageBreak)
        objWord.Application.WindowState = Word.WdWindowState.wdWindowStateNormal
        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle '' Imposta 'grassetto' capolettera
        objWord.Selection.TypeText(strText)
        objWord.Selection.TypeParagraph() 'A capo

        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle  '' Elimina 'grassetto'
        objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone

        rngRange = objWord.Selection.Range


        strText = vbCrLf + "6.1.    Metodologie specifiche d'intervento" + vbCrLf
        strText = strText & vbCrLf
        objWord.Selection.MoveDown()
        If objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone Then
            objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineSingle
        End If
        objWord.Application.WindowState = Word.WdWindowState.wdWindowStateNormal
        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle '' Imposta 'grassetto' capolettera
        objWord.Selection.TypeText(strText)
        objWord.Selection.TypeParagraph() 'A capo

        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle  '' Elimina 'grassetto'
        objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone

        rngRange = objWord.Selection.Range

        strText = vbCrLf + "6.2.    Organizzazione e modalità di esecuzione" + vbCrLf
        strText = strText & vbCrLf
        objWord.Selection.MoveDown()
        If objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone Then
            objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineSingle
        End If
        objWord.Application.WindowState = Word.WdWindowState.wdWindowStateNormal
        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle '' Imposta 'grassetto' capolettera
        objWord.Selection.TypeText(strText)
        objWord.Selection.TypeParagraph() 'A capo

        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle  '' Elimina 'grassetto'
        objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone

        rngRange = objWord.Selection.Range

        ' From here up to the label about transferring assets, the titles carry no number. They
        ' get exactly the same bold and underline treatment as the numbered ones.
        strText = vbCrLf + "Coordinamento dell'Ente in Italia" + vbCrLf
        strText = strText & vbCrLf
        objWord.Selection.MoveDown()
        If objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone Then
            objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineSingle
        End If
        objWord.Application.WindowState = Word.WdWindowState.wdWindowStateNormal
        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle '' Imposta 'grassetto' capolettera
        objWord.Selection.TypeText(strText)
        objWord.Selection.TypeParagraph() 'A capo

        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle  '' Elimina 'grassetto'
        objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone

        rngRange = objWord.Selection.Range

        strText = vbCrLf + "Direzione locale del Progetto" + vbCrLf
        strText = strText & vbCrLf
        objWord.Selection.MoveDown()
        If objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone Then
            objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineSingle
        End If
        objWord.Application.WindowState = Word.WdWindowState.wdWindowStateNormal
        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle '' Imposta 'grassetto' capolettera
        objWord.Selection.TypeText(strText)
        objWord.Selection.TypeParagraph() 'A capo

        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle  '' Elimina 'grassetto'
        objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone

        rngRange = objWord.Selection.Range


        strText = vbCrLf + "Trasferimento delle proprietà acquisite con fondi della Cooperazione Italiana" + vbCrLf
        strText = strText & vbCrLf
        objWord.Selection.MoveDown()
        If objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone Then
            objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineSingle
        End If
        objWord.Application.WindowState = Word.WdWindowState.wdWindowStateNormal
        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle '' Imposta 'grassetto' capolettera
        objWord.Selection.TypeText(strText)
        objWord.Selection.TypeParagraph() 'A capo

        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle  '' Elimina 'grassetto'
        objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone

        rngRange = objWord.Selection.Range

        ' Numbering resumes with 6.3. Its own unnumbered labels (human, material and financial
        ' resources and the rest) follow without page breaks.
        strText = vbCrLf + "6.3.    Risorse umane, fisiche e finanziarie" + vbCrLf
        strText = strText & vbCrLf
        objWord.Selection.MoveDown()
        If objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone Then
            objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineSingle
        End If
        objWord.Application.WindowState = Word.WdWindowState.wdWindowStateNormal
        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle '' Imposta 'grassetto' capolettera
        objWord.Selection.TypeText(strText)
        objWord.Selection.TypeParagraph() 'A capo

        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle  '' Elimina 'grassetto'
        objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone

        rngRange = objWord.Selection.Range

        strText = vbCrLf + "Risorse UMANE" + vbCrLf
        strText = strText & vbCrLf
        objWord.Selection.MoveDown()
        If objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone Then
            objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineSingle
        End If
        objWord.Application.WindowState = Word.WdWindowState.wdWindowStateNormal
        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle '' Imposta 'grassetto' capolettera
        objWord.Selection.TypeText(strText)
        objWord.Selection.TypeParagraph() 'A capo

        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle  '' Elimina 'grassetto'
        objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone

        rngRange = objWord.Selection.Range

        strText = vbCrLf + "Personale Espatriato" + vbCrLf
        strText = strText & vbCrLf
        objWord.Selection.MoveDown()
        If objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone Then
            objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineSingle
        End If
        objWord.Application.WindowState = Word.WdWindowState.wdWindowStateNormal
        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle '' Imposta 'grassetto' capolettera
        objWord.Selection.TypeText(strText)
        objWord.Selection.TypeParagraph() 'A capo

        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle  '' Elimina 'grassetto'
        objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone

        rngRange = objWord.Selection.Range

        strText = vbCrLf + "Consulenti in Italia" + vbCrLf
        strText = strText & vbCrLf
        objWord.Selection.MoveDown()
        If objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone Then
            objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineSingle
        End If
        objWord.Application.WindowState = Word.WdWindowState.wdWindowStateNormal
        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle '' Imposta 'grassetto' capolettera
        objWord.Selection.TypeText(strText)
        objWord.Selection.TypeParagraph() 'A capo

        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle  '' Elimina 'grassetto'
        objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone

        rngRange = objWord.Selection.Range

        strText = vbCrLf + "Consulenti espatriati" + vbCrLf
        strText = strText & vbCrLf
        objWord.Selection.MoveDown()
        If objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone Then
            objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineSingle
        End If
        objWord.Application.WindowState = Word.WdWindowState.wdWindowStateNormal
        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle '' Imposta 'grassetto' capolettera
        objWord.Selection.TypeText(strText)
        objWord.Selection.TypeParagraph() 'A capo

        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle  '' Elimina 'grassetto'
        objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone

        rngRange = objWord.Selection.Range

        ' The trailing colon is part of the literal and is typed into the heading as written.
        strText = vbCrLf + "Personale locale a carico del progetto:" + vbCrLf
        strText = strText & vbCrLf
        objWord.Selection.MoveDown()
        If objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone Then
            objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineSingle
        End If
        objWord.Application.WindowState = Word.WdWindowState.wdWindowStateNormal
        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle '' Imposta 'grassetto' capolettera
        objWord.Selection.TypeText(strText)
        objWord.Selection.TypeParagraph() 'A capo

        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle  '' Elimina 'grassetto'
        objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone

        rngRange = objWord.Selection.Range

        strText = vbCrLf + "Risorse Materiali" + vbCrLf
        strText = strText & vbCrLf
        objWord.Selection.MoveDown()
        If objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone Then
            objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineSingle
        End If
        objWord.Application.WindowState = Word.WdWindowState.wdWindowStateNormal
        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle '' Imposta 'grassetto' capolettera
        objWord.Selection.TypeText(strText)
        objWord.Selection.TypeParagraph() 'A capo

        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle  '' Elimina 'grassetto'
        objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone

        rngRange = objWord.Selection.Range

        strText = vbCrLf + "Formazione quadri" + vbCrLf
        strText = strText & vbCrLf
        objWord.Selection.MoveDown()
        If objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone Then
            objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineSingle
        End If
        objWord.Application.WindowState = Word.WdWindowState.wdWindowStateNormal
        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle '' Imposta 'grassetto' capolettera
        objWord.Selection.TypeText(strText)
        objWord.Selection.TypeParagraph() 'A capo

        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle  '' Elimina 'grassetto'
        objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone

        rngRange = objWord.Selection.Range

        strText = vbCrLf + "Equipaggiamento (acquisti)" + vbCrLf
        strText = strText & vbCrLf
        objWord.Selection.MoveDown()
        If objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone Then
            objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineSingle
        End If
        objWord.Application.WindowState = Word.WdWindowState.wdWindowStateNormal
        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle '' Imposta 'grassetto' capolettera
        objWord.Selection.TypeText(strText)
        objWord.Selection.TypeParagraph() 'A capo

        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle  '' Elimina 'grassetto'
        objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone

        rngRange = objWord.Selection.Range

        strText = vbCrLf + "Costruzioni" + vbCrLf
        strText = strText & vbCrLf
        objWord.Selection.MoveDown()
        If objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone Then
            objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineSingle
        End If
        objWord.Application.WindowState = Word.WdWindowState.wdWindowStateNormal
        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle '' Imposta 'grassetto' capolettera
        objWord.Selection.TypeText(strText)
        objWord.Selection.TypeParagraph() 'A capo

        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle  '' Elimina 'grassetto'
        objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone

        rngRange = objWord.Selection.Range

        strText = vbCrLf + "Risorse finanziarie" + vbCrLf
        strText = strText & vbCrLf
        objWord.Selection.MoveDown()
        If objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone Then
            objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineSingle
        End If
        objWord.Application.WindowState = Word.WdWindowState.wdWindowStateNormal
        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle '' Imposta 'grassetto' capolettera
        objWord.Selection.TypeText(strText)
        objWord.Selection.TypeParagraph() 'A capo

        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle  '' Elimina 'grassetto'
        objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone

        rngRange = objWord.Selection.Range

        strText = vbCrLf + "Funzionamento progetto" + vbCrLf
        strText = strText & vbCrLf
        objWord.Selection.MoveDown()
        If objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone Then
            objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineSingle
        End If
        objWord.Application.WindowState = Word.WdWindowState.wdWindowStateNormal
        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle '' Imposta 'grassetto' capolettera
        objWord.Selection.TypeText(strText)
        objWord.Selection.TypeParagraph() 'A capo

        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle  '' Elimina 'grassetto'
        objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone

        rngRange = objWord.Selection.Range


        ' This monitoring-mission label closes the list under 6.3. It is the only heading followed
        ' by body text that this routine writes.
        strText = vbCrLf + "Missioni di Verifica e Valutazione" + vbCrLf
        strText = strText & vbCrLf
        objWord.Selection.MoveDown()
        If objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone Then
            objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineSingle
        End If
        objWord.Application.WindowState = Word.WdWindowState.wdWindowStateNormal
        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle '' Imposta 'grassetto' capolettera
        objWord.Selection.TypeText(strText)
        objWord.Selection.TypeParagraph() 'A capo

        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle  '' Elimina 'grassetto'
        objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone

        rngRange = objWord.Selection.Range


        ' This line skips every heading step: no MoveDown, no underline or bold change and no
        ' TypeParagraph. It therefore takes the plain formatting left by the previous block and
        ' lands right after that heading's paragraph mark.
        strText = vbCrLf + "·   Due missioni di monitoraggio all'anno." + vbCrLf
        strText = strText & vbCrLf
        objWord.Selection.TypeText(strText)
        ' This block has no TypeParagraph, so the next heading's MoveDown starts from the end of
        ' the typed bullet text, not from a fresh empty paragraph.
        rngRange = objWord.Selection.Range


        ' The note about quarterly columns is only heading text; this routine creates no table
        ' under it.
        strText = vbCrLf + "6.4.     Cronogramma  (N.B. Ogni colonna numerata corrisponde a un trimestre)" + vbCrLf
        strText = strText & vbCrLf
        objWord.Selection.MoveDown()
        If objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone Then
            objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineSingle
        End If
        objWord.Application.WindowState = Word.WdWindowState.wdWindowStateNormal
        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle '' Imposta 'grassetto' capolettera
        objWord.Selection.TypeText(strText)
        objWord.Selection.TypeParagraph() 'A capo

        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle  '' Elimina 'grassetto'
        objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone

        rngRange = objWord.Selection.Range

        ' Same recipe as 6.4. The two timetable headings are consecutive, so this routine types
        ' nothing between them.
        strText = vbCrLf + "6.5.    Cronogramma RISORSE UMANE (N.B. Ogni colonna numerata corrisponde a un trimestre)" + vbCrLf
        strText = strText & vbCrLf
        objWord.Selection.MoveDown()
        If objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone Then
            objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineSingle
        End If
        objWord.Application.WindowState = Word.WdWindowState.wdWindowStateNormal
        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle '' Imposta 'grassetto' capolettera
        objWord.Selection.TypeText(strText)
        objWord.Selection.TypeParagraph() 'A capo

        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle  '' Elimina 'grassetto'
        objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone

        rngRange = objWord.Selection.Range

        strText = vbCrLf + "6.6.    Impegni del Governo beneficiario" + vbCrLf
        strText = strText & vbCrLf
        objWord.Selection.MoveDown()
        If objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone Then
            objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineSingle
        End If
        objWord.Application.WindowState = Word.WdWindowState.wdWindowStateNormal
        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle '' Imposta 'grassetto' capolettera
        objWord.Selection.TypeText(strText)
        objWord.Selection.TypeParagraph() 'A capo

        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle  '' Elimina 'grassetto'
        objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone

        rngRange = objWord.Selection.Range

        ' Section 7 opens another page. Its six numbered sub-headings, 7.1 to 7.6, follow without
        ' further breaks.
        strText = vbCrLf + "7.  FATTORI CHE ASSICURANO LA SOSTENIBILITÀ" + vbCrLf
        strText = strText & vbCrLf
        objWord.Selection.MoveDown()
        If objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone Then
            objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineSingle
        End If
        objWord.Selection.InsertBreak(Word.WdBreakType.wdPageBreak)
        objWord.Application.WindowState = Word.WdWindowState.wdWindowStateNormal
        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle '' Imposta 'grassetto' capolettera
        objWord.Selection.TypeText(strText)
        objWord.Selection.TypeParagraph() 'A capo

        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle  '' Elimina 'grassetto'
        objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone

        rngRange = objWord.Selection.Range

        strText = vbCrLf + "7.1.    Misure politiche di sostegno" + vbCrLf
        strText = strText & vbCrLf
        objWord.Selection.MoveDown()
        If objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone Then
            objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineSingle
        End If
        objWord.Application.WindowState = Word.WdWindowState.wdWindowStateNormal
        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle '' Imposta 'grassetto' capolettera
        objWord.Selection.TypeText(strText)
        objWord.Selection.TypeParagraph() 'A capo

        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle  '' Elimina 'grassetto'
        objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone

        rngRange = objWord.Selection.Range

        strText = vbCrLf + "7.2.    Aspetti socio-culturali" + vbCrLf
        strText = strText & vbCrLf
        objWord.Selection.MoveDown()
        If objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone Then
            objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineSingle
        End If
        objWord.Application.WindowState = Word.WdWindowState.wdWindowStateNormal
        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle '' Imposta 'grassetto' capolettera
        objWord.Selection.TypeText(strText)
        objWord.Selection.TypeParagraph() 'A capo

        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle  '' Elimina 'grassetto'
        objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone

        rngRange = objWord.Selection.Range

        strText = vbCrLf + "7.3.    Quadro istituzionale" + vbCrLf
        strText = strText & vbCrLf
        objWord.Selection.MoveDown()
        If objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone Then
            objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineSingle
        End If
        objWord.Application.WindowState = Word.WdWindowState.wdWindowStateNormal
        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle '' Imposta 'grassetto' capolettera
        objWord.Selection.TypeText(strText)
        objWord.Selection.TypeParagraph() 'A capo

        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle  '' Elimina 'grassetto'
        objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone

        rngRange = objWord.Selection.Range

        strText = vbCrLf + "7.4.    Tecnologie appropriate" + vbCrLf
        strText = strText & vbCrLf
        objWord.Selection.MoveDown()
        If objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone Then
            objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineSingle
        End If
        objWord.Application.WindowState = Word.WdWindowState.wdWindowStateNormal
        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle '' Imposta 'grassetto' capolettera
        objWord.Selection.TypeText(strText)
        objWord.Selection.TypeParagraph() 'A capo

        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle  '' Elimina 'grassetto'
        objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone

        rngRange = objWord.Selection.Range

        strText = vbCrLf + "7.5.    Aspetti ambientali" + vbCrLf
        strText = strText & vbCrLf
        objWord.Selection.MoveDown()
        If objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone Then
            objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineSingle
        End If
        objWord.Application.WindowState = Word.WdWindowState.wdWindowStateNormal
        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle '' Imposta 'grassetto' capolettera
        objWord.Selection.TypeText(strText)
        objWord.Selection.TypeParagraph() 'A capo

        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle  '' Elimina 'grassetto'
        objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone

        rngRange = objWord.Selection.Range

        strText = vbCrLf + "7.6.    Sostenibilità economica e finanziaria" + vbCrLf
        strText = strText & vbCrLf
        objWord.Selection.MoveDown()
        If objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone Then
            objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineSingle
        End If
        objWord.Application.WindowState = Word.WdWindowState.wdWindowStateNormal
        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle '' Imposta 'grassetto' capolettera
        objWord.Selection.TypeText(strText)
        objWord.Selection.TypeParagraph() 'A capo

        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle  '' Elimina 'grassetto'
        objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone

        rngRange = objWord.Selection.Range

        ' Section 8 also starts a new page and is followed only by 8.1 and 8.2.
        strText = vbCrLf + "8.  MONITORAGGIO E ValutaZIONE" + vbCrLf
        strText = strText & vbCrLf
        objWord.Selection.MoveDown()
        If objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone Then
            objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineSingle
        End If
        objWord.Selection.InsertBreak(Word.WdBreakType.wdPageBreak)
        objWord.Application.WindowState = Word.WdWindowState.wdWindowStateNormal
        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle '' Imposta 'grassetto' capolettera
        objWord.Selection.TypeText(strText)
        objWord.Selection.TypeParagraph() 'A capo

        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle  '' Elimina 'grassetto'
        objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone

        rngRange = objWord.Selection.Range

        strText = vbCrLf + "8.1.    Definizione degli indicatori" + vbCrLf
        strText = strText & vbCrLf
        objWord.Selection.MoveDown()
        If objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone Then
            objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineSingle
        End If
        objWord.Application.WindowState = Word.WdWindowState.wdWindowStateNormal
        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle '' Imposta 'grassetto' capolettera
        objWord.Selection.TypeText(strText)
        objWord.Selection.TypeParagraph() 'A capo

        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle  '' Elimina 'grassetto'
        objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone

        rngRange = objWord.Selection.Range

        strText = vbCrLf + "8.2.    Modalità di esecuzione" + vbCrLf
        strText = strText & vbCrLf
        objWord.Selection.MoveDown()
        If objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone Then
            objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineSingle
        End If
        objWord.Application.WindowState = Word.WdWindowState.wdWindowStateNormal
        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle '' Imposta 'grassetto' capolettera
        objWord.Selection.TypeText(strText)
        objWord.Selection.TypeParagraph() 'A capo

        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle  '' Elimina 'grassetto'
        objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone

        rngRange = objWord.Selection.Range


        ' The last heading, section 9, also gets a page break. After it the routine ends with the
        ' cursor below the heading, where any caller that continues typing will write.
        strText = vbCrLf + "9. STIMA DEI COSTI E PIANO FINANZIARIO" + vbCrLf
        strText = strText & vbCrLf
        objWord.Selection.MoveDown()
        If objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone Then
            objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineSingle
        End If
        objWord.Selection.InsertBreak(Word.WdBreakType.wdPageBreak)
        objWord.Application.WindowState = Word.WdWindowState.wdWindowStateNormal
        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle '' Imposta 'grassetto' capolettera
        objWord.Selection.TypeText(strText)
        objWord.Selection.TypeParagraph() 'A capo

        objWord.Selection.Font.Bold = Word.WdConstants.wdToggle  '' Elimina 'grassetto'
        objWord.Selection.Font.Underline = Word.WdUnderline.wdUnderlineNone

        ' This last assignment leaves rngRange at the position just after the section 9 heading;
        ' it is the only range value still held once the routine returns.
        rngRange = objWord.Selection.Range

    End Sub


    Private Sub Presentazione_Ong_UE()

    End Sub

End Module
