' Fills two worksheets of the open Excel workbook for the project in VariabiliComuni.Id_Progetto.
' It drives Excel through the shared MyXl object and reads data with ADO over the shared
' connection cn. The first sheet, named by the caller, lists the rows of the caller's TblInput
' query grouped on that query's seventh column, with per-group subtotals, EUR conversions and a
' payee text built by a second query per row. The second sheet, DettaglioMovimentiPatr, lists
' ledger lines from the table named in NomeContabilità grouped by contact name, together with
' summed rows for earlier movements and running balances. Both sheets use the same six-row project
' header, the Save_Totale list of subtotal rows and the Indice counter. The caller must set
' TblInput, NomeContabilità and the Excel objects before calling.
Imports Microsoft.Office.Interop

Partial Module Per_excel_mastri
    ''' <summary>
    ''' Writes both sheets one after the other and returns nothing. Stringa is ByRef and serves as a
    ''' formula buffer, then takes the second sheet's name, so the caller's variable is changed on
    ''' return; the shared TblInput is also overwritten. DateArray needs at least 20 entries and
    ''' N_Interim must be 1 or more, because indices 17 to 19 and N_Interim - 1 are read. DataInizio
    ''' and DataFine affect only the second sheet's query.
    ''' </summary>
    Public Sub Crea_Excel_EEP(ByRef Stringa As String, ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date, Optional ByRef DataInizio As Date = Nothing, Optional ByRef DataFine As Date = Nothing)

        Dim Primariga As Short
        Dim Quanterighe As Integer
        Dim NomeFoglio As String
        Dim Sommatoria As Decimal
        Dim Spazio As String
        Dim riga As Integer
        Dim Cronologica As Short
        Dim Salvariga As Short
        Dim colonna As Integer
        Dim Colori As Short
        Dim sottolivello As Short
        Dim rsRendiconto As ADODB.Recordset
        Dim p As Integer
        Dim totale As Double

        Dim DescriptionPn As String
        Dim DescriptionPn1 As String
        Dim Nprogetto As String


        ' Rows of the subtotal lines written so far, from which the grand-total formulas are
        ' built; 501 slots, indices 0 to 500.
        Dim Save_Totale(500) As Integer
        Dim Lung As Short
        Dim cst As Short

        Dim Progetto As String

        'livelli di successione 
        NumeroLivelli = 0
        ' Every counter starts at zero; riga stays 0 until the first group header sets it, and
        ' this matters when the input is empty (see the closing subtotal after the loop).
        Lung = 0 : Cronologica = 0 : colonna = 0
        Colori = 0 : sottolivello = 0 : Salvariga = 0 : colonna = 0 : riga = 0 : totale = 0 : p = 0 : Quanterighe = 0


        rsRendiconto = New ADODB.Recordset
        MyXl.Application.Visible = 1


        ' Cells and Selection below go through MyXl.Application, so they act on whichever sheet
        ' FocusSheet leaves active.
        FocusSheet(Stringa)

        ' Selecting every cell lets the two font blocks restyle the whole sheet; the second block
        ' repeats the first and adds size 8 as the base size.
        MyXl.Application.Cells.Select()

        xlSheet.Range("A1").Activate()

        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With

        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With


        totale = 0
        Cronologica = 0


        rsRendiconto = New ADODB.Recordset
        ' From here on, any error shows its message and Resume Next carries on with the following
        ' statement, so a failure leaves a partly filled sheet; a recordset that fails to open
        ' ends the export. Errors from the steps above reach the caller.
        On Error GoTo Fine

        With rsRendiconto
            ' Client-side keyset cursor over the caller's TblInput; the loop below reads its
            ' fields by name and by position 6.
            .let_ActiveConnection(cn)
            .CursorType = ADODB.CursorTypeEnum.adOpenKeyset
            .LockType = ADODB.LockTypeEnum.adLockPessimistic
            .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            .Open(TblInput)
        End With
        If rsRendiconto.State = ADODB.ObjectStateEnum.adStateClosed Then Exit Sub
        Nprogetto = ""
        DescriptionPn = ""
        DescriptionPn1 = ""
        Primariga = 0
        ' Project row used only for the header rows 1 to 6; rrcd0 is closed again once they are
        ' written.
        tblinput1 = "Select * from progetti where id = " & VariabiliComuni.Id_Progetto
        rrcd0.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rrcd0.MoveFirst()
        NomeFoglio = rrcd0.Fields("number").Value

        If Not IsNt(rrcd0.Fields("projectlocation").Value) Then
            MyXl.Application.Cells(1, 2).Value = "Project Location :"
            MyXl.Application.Cells(1, 3).Value = rrcd0.Fields("projectlocation").Value
        End If
        If Not IsNt(rrcd0.Fields("kindofproject").Value) Then
            MyXl.Application.Cells(2, 2).Value = "Kind of Project"
            MyXl.Application.Cells(2, 3).Value = rrcd0.Fields("kindofproject").Value
        End If


        If Not IsNt(rrcd0.Fields("number").Value) Then
            MyXl.Application.Cells(4, 2).Value = "Project Number:"
            MyXl.Application.Cells(4, 3).Value = rrcd0.Fields("number").Value
        End If

        ' Row 5 shows DateArray(17) to DateArray(18) as the duration and DateArray(19) as an
        ' extension only when it differs from entry 18.
        MyXl.Application.Cells(5, 2).Value = "Project Duration: From" & DateArray(17) & " to " & DateArray(18)
        If DateArray(18) <> DateArray(19) Then
            MyXl.Application.Cells(5, 6).Value = "Extention to  " & DateArray(19)
        End If
        ' The default reporting period ends at DateArray(N_Interim - 1); each loaded form checked
        ' after this replaces the cell text, so when both report forms are loaded the Extra form's
        ' dates win.
        MyXl.Application.Cells(5, 8).Value = "Reporting period: From " & DateArray(17) & " to " & DateArray(N_Interim - 1)
        If IsLd("gestione_budgettabun") Then
        End If
        If IsLd("Gestione_BudgetReportAndSAL") Then
            MyXl.Application.Cells(5, 8).Value = "Reporting period: From " & Gestione_BudgetReportAndSAL.DataInizio.Text & " to " & Gestione_BudgetReportAndSAL.DataFine.Text
        End If
        If IsLd("Gestione_BudgetReportAndSALExtra") Then
            MyXl.Application.Cells(5, 8).Value = "Reporting period: From " & Gestione_BudgetReportAndSALExtra.DataInizio.Text & " to " & Gestione_BudgetReportAndSALExtra.DataFine.Text
        End If

        If Not IsNt(N_revisione) Then
            MyXl.Application.Cells(6, 2).Value = "Revision of Budget Nr. " & N_revisione
        End If

        rrcd0.Close()
        ' Row 7 headings fix the column layout that every data row repeats: 1 document ref, 4
        ' date, 5 reference, 6 budget line, 7 description, 8 cost, 11 rate, 12 gross EUR, 13 VAT
        ' EUR, 14 payee, 15 comments, 16 currency.
        Dim numerocolonna As Integer = 0


        numerocolonna = numerocolonna + 1

        MyXl.Application.Cells(7, numerocolonna).Font.Bold = True
        MyXl.Application.Cells(7, numerocolonna).Value = "Document Ref (See attached)"
        numerocolonna = numerocolonna + 3

        MyXl.Application.Cells(7, numerocolonna).Font.Bold = True
        MyXl.Application.Cells(7, numerocolonna).Value = "Date of Transaction"
        numerocolonna = numerocolonna + 1

        MyXl.Application.Cells(7, numerocolonna).Font.Bold = True
        MyXl.Application.Cells(7, numerocolonna).Value = "TRANSACTION REFERENCE (invoice no., etc.)"
        numerocolonna = numerocolonna + 1

        MyXl.Application.Cells(7, numerocolonna).Font.Bold = True
        MyXl.Application.Cells(7, numerocolonna).Value = "Budget Line"
        numerocolonna = numerocolonna + 1

        MyXl.Application.Cells(7, numerocolonna).Font.Bold = True
        MyXl.Application.Cells(7, numerocolonna).Value = "Description"
        numerocolonna = numerocolonna + 1

        MyXl.Application.Cells(7, numerocolonna).Font.Bold = True
        MyXl.Application.Cells(7, numerocolonna).Value = "COST excl. VAT / (TZS)"
        numerocolonna = numerocolonna + 3

        MyXl.Application.Cells(7, numerocolonna).Font.Bold = True
        MyXl.Application.Cells(7, numerocolonna).Value = "CURRENCY FX RATE (InforEuro)"
        numerocolonna = numerocolonna + 1

        MyXl.Application.Cells(7, numerocolonna).Font.Bold = True
        MyXl.Application.Cells(7, numerocolonna).Value = "GROSS COST (EUR)"
        numerocolonna = numerocolonna + 1

        MyXl.Application.Cells(7, numerocolonna).Font.Bold = True
        MyXl.Application.Cells(7, numerocolonna).Value = "VAT (EUR)"
        numerocolonna = numerocolonna + 1

        MyXl.Application.Cells(7, numerocolonna).Font.Bold = True
        MyXl.Application.Cells(7, numerocolonna).Value = "PAYEE"
        numerocolonna = numerocolonna + 1

        MyXl.Application.Cells(7, numerocolonna).Font.Bold = True
        MyXl.Application.Cells(7, numerocolonna).Value = "COMMENTS"
        numerocolonna = numerocolonna + 1

        MyXl.Application.Cells(7, numerocolonna).Font.Bold = True
        MyXl.Application.Cells(7, numerocolonna).Value = "Currency"
        numerocolonna = 0

        ' Primariga is raised at the top of each pass, so the first record works from row 9, just
        ' below the headings.
        Primariga = 8
        ' Next free slot in Save_Totale; it also counts the subtotal rows written.
        Dim Indice As Integer = 0
        Do Until rsRendiconto.EOF

            With rsRendiconto
                Primariga = Primariga + 1

                ' A change in the group column closes the previous group. Example: riga=8 and the
                ' last data row is 11, so Primariga is 12 here; Salvariga=4, the subtotal goes on
                ' row 13 and SUM(R[-4]C:R[-1]C) covers rows 9 to 12. The text in the header row
                ' and the blank row 12 add nothing to the SUM.
                If Not IsNt(Nprogetto) And (Nprogetto <> rsRendiconto.Fields(6).Value) Then
                    Salvariga = Primariga - riga
                    Stringa = "=SUM(R[-" & Salvariga & "]C:R[-1]C)"
                    Primariga = Primariga + 1
                    Save_Totale(Indice) = Primariga
                    ' Indice stops at 500, the last index of Save_Totale, so groups beyond that
                    ' keep writing slot 500 instead of overflowing the array.
                    If Indice < 500 Then
                        Indice = Indice + 1
                    End If

                    MyXl.Application.Cells(Primariga, 6).Value = "Total Amount"
                    MyXl.Application.Cells(Primariga, 6).Font.Bold = True
                    MyXl.Application.Cells(Primariga, 8).Value = Stringa
                    MyXl.Application.Cells(Primariga, 8).Font.Bold = True
                    MyXl.Application.Cells(Primariga, 9).Value = Stringa
                    MyXl.Application.Cells(Primariga, 9).Font.Bold = True
                    MyXl.Application.Cells(Primariga, 10).Value = Stringa
                    MyXl.Application.Cells(Primariga, 10).Font.Bold = True
                    MyXl.Application.Cells(Primariga, 12).Value = Stringa
                    MyXl.Application.Cells(Primariga, 12).Font.Bold = True
                    MyXl.Application.Cells(Primariga, 13).Value = Stringa
                    MyXl.Application.Cells(Primariga, 13).Font.Bold = True

                    ' The subtotal row becomes the lower bound of the next group's SUM range; the
                    ' next header band sits two rows further down.
                    riga = Primariga
                    Primariga = Primariga + 2
                    ' Colours and enlarges columns 1 to 16 of the group header row one cell at a
                    ' time, through the selection.
                    cst = 1
                    Do

                        'il giallo
                        MyXl.Application.Cells(Primariga, cst).Select()

                        MyXl.Application.Cells(Primariga, cst).Font.Bold = True

                        'make a selection
                        With MyXl.Application.Selection.Font
                            .NAME = "Times New Roman"
                            .Size = 12
                        End With
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 33
                        End With

                        cst = cst + 1
                    Loop Until cst > 16
                    'inserting the pagebreak
                    MyXl.Application.Cells(Primariga, 1).Select()
                    ' The page break goes before the header band, so each later group starts on a
                    ' new printed page.
                    MyXl.Application.ActiveWindow.SelectedSheets.HPageBreaks.Add(Before:=MyXl.Application.ActiveCell)

                    Nprogetto = rsRendiconto.Fields(6).Value

                    MyXl.Application.Cells(Primariga, 5).Value = "Budget Item"
                    MyXl.Application.Cells(Primariga, 5).Font.Bold = True
                    ' Header text is the group value followed by the account name that
                    ' CaricaValore returns for the row's idconto from conti.
                    MyXl.Application.Cells(Primariga, 6).Value = rsRendiconto.Fields(6).Value & " " & CaricaValore("conti", "NomeConto", "Idconto", .Fields("idconto").Value)
                    MyXl.Application.Cells(Primariga, 6).Font.Bold = True
                    Primariga = Primariga + 1
                End If
                ' Runs only while Nprogetto is still unset according to IsNt, which on the first
                ' record is the empty string set before the loop. It fixes riga=8 and the band at
                ' row 9, so the first data row is 10.
                If IsNt(Nprogetto) Then
                    riga = 8
                    Primariga = 9
                    cst = 1
                    Do

                        'il giallo
                        MyXl.Application.Cells(Primariga, cst).Select()
                        MyXl.Application.Cells(Primariga, cst).Font.Bold = True

                        'make a selection
                        With MyXl.Application.Selection.Font
                            .NAME = "Times New Roman"
                            .Size = 12
                        End With
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 33
                        End With

                        cst = cst + 1
                    Loop Until cst > 16
                    Nprogetto = rsRendiconto.Fields(6).Value
                    MyXl.Application.Cells(Primariga, 5).Value = "Budget Item"
                    MyXl.Application.Cells(Primariga, 5).Font.Bold = True
                    MyXl.Application.Cells(Primariga, 6).Value = rsRendiconto.Fields(6).Value & " " & CaricaValore("conti", "NomeConto", "Idconto", .Fields("idconto").Value)
                    MyXl.Application.Cells(Primariga, 6).Font.Bold = True
                    Primariga = Primariga + 1
                End If
                MyXl.Application.Cells(Primariga, 1).Select()

                numerocolonna = 0
                numerocolonna = numerocolonna + 1
                ' Column 1 joins the transaction number with the city that CaricaValore returns
                ' for the row's idsede from elencosedi.
                MyXl.Application.Cells(Primariga, numerocolonna).Value = .Fields("NrPn").Value & " " & CaricaValore("elencosedi", "città", "Idsede", .Fields("idsede").Value)

                numerocolonna = numerocolonna + 3
                MyXl.Application.Cells(Primariga, numerocolonna).Value = .Fields("DataRep").Value
                numerocolonna = numerocolonna + 1
                MyXl.Application.Cells(Primariga, numerocolonna).Value = .Fields("Ref_Nr").Value
                ' Invoice number and document date are added to the reference text only when
                ' present, each behind its own label.
                If Not IsNt(.Fields("NumerofatturaAcquisto").Value) Then
                    MyXl.Application.Cells(Primariga, numerocolonna).Value = MyXl.Application.Cells(Primariga, numerocolonna).Value & " Inv. Nr. " & .Fields("NumerofatturaAcquisto").Value
                End If
                If Not IsNt(.Fields("DataDoc").Value) Then
                    MyXl.Application.Cells(Primariga, numerocolonna).Value = MyXl.Application.Cells(Primariga, numerocolonna).Value & " Doc Date " & .Fields("DataDoc").Value
                End If


                numerocolonna = numerocolonna + 1
                MyXl.Application.Cells(Primariga, numerocolonna).Value = .Fields("BudgetItem").Value
                numerocolonna = numerocolonna + 1
                MyXl.Application.Cells(Primariga, numerocolonna).Value = .Fields("Description").Value
                numerocolonna = numerocolonna + 1
                MyXl.Application.Cells(Primariga, numerocolonna).Value = .Fields("Amount").Value
                'caricacontrollo per la valuta
                numerocolonna = numerocolonna + 3
                ' Rate for the row's currency, chosen by the month and year of DataRep.
                MyXl.Application.Cells(Primariga, numerocolonna).Value = F_TassoInforEuroP(.Fields("IdValuta").Value, Month(.Fields("DataRep").Value), Year(.Fields("DataRep").Value))
                numerocolonna = numerocolonna + 1
                ' EUR amount is column H divided by the rate in K. For example, 230000 in H with
                ' 2500 in K gives 92.
                Stringa = "=H" & Primariga & "/K" & Primariga

                MyXl.Application.Cells(Primariga, numerocolonna).Value = Stringa

                numerocolonna = numerocolonna + 1
                ' Same division applied to column I.
                Stringa = "=I" & Primariga & "/K" & Primariga

                MyXl.Application.Cells(Primariga, numerocolonna).Value = Stringa
                numerocolonna = numerocolonna + 1
                ' Collects the lines of the same transaction number and site whose account has
                ' IdMastro 2 or 3; these feed the payee column.
                TblInput = "SELECT     "
                TblInput = TblInput & " conti.NomeConto, "
                TblInput = TblInput & " contatti.NomeSocietà"
                TblInput = TblInput & " FROM         "
                TblInput = TblInput & NomeContabilità
                TblInput = TblInput & " INNER JOIN conti ON " & NomeContabilità & ".IDConto = conti.IdConto "
                TblInput = TblInput & " LEFT OUTER JOIN contatti ON  " & NomeContabilità & ".IDContatto =  contatti.IdContatto"
                TblInput = TblInput & " WHERE     "
                TblInput = TblInput & " (" & NomeContabilità & ".NumeroTransazione = " & .Fields("NrPn").Value & ") "
                TblInput = TblInput & " AND (" & NomeContabilità & ".IdSede = " & .Fields("idsede").Value & ") "
                TblInput = TblInput & " AND (conti.IdMastro BETWEEN 2 AND 3)"
                Stringa = ""

                With rrcd2
                    .Open(TblInput, ModuliUniversali.cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                    Do Until .EOF
                        ' Each line adds its company name, or the account name when the line has
                        ' no contact. Every part starts with a space, so two lines give " A B".
                        If Not IsNt(.Fields("nomesocietà").Value) Then
                            Stringa = Stringa & " " & .Fields("nomesocietà").Value
                        Else
                            Stringa = Stringa & " " & .Fields("nomeconto").Value
                        End If
                        .MoveNext()
                    Loop
                    .Close()
                End With
                MyXl.Application.Cells(Primariga, numerocolonna).Value = Stringa
                numerocolonna = numerocolonna + 1

                ' The second step skips column 15 (COMMENTS), which stays blank; the currency name
                ' goes in column 16.
                numerocolonna = numerocolonna + 1
                MyXl.Application.Cells(Primariga, numerocolonna).Font.Bold = True
                MyXl.Application.Cells(Primariga, numerocolonna).Value = CaricaValore("valute", "descrizione", "id", .Fields("IdValuta").Value)
            End With
            Sommatoria = 0
            rsRendiconto.MoveNext()

        Loop
        ' Subtotal for the last group, which the loop never closes. With an empty recordset riga
        ' is still 0 and Primariga 8, so the total lands on row 9 and sums rows 1 to 8.
        Salvariga = Primariga - riga
        Stringa = "=SUM(R[-" & Salvariga & "]C:R[-1]C)"
        Primariga = Primariga + 1
        Save_Totale(Indice) = Primariga
        If Indice < 500 Then
            Indice = Indice + 1
        End If

        MyXl.Application.Cells(Primariga, 6).Value = "Total Amount"
        MyXl.Application.Cells(Primariga, 6).Font.Bold = True
        MyXl.Application.Cells(Primariga, 8).Value = Stringa
        MyXl.Application.Cells(Primariga, 8).Font.Bold = True
        MyXl.Application.Cells(Primariga, 9).Value = Stringa
        MyXl.Application.Cells(Primariga, 9).Font.Bold = True
        MyXl.Application.Cells(Primariga, 10).Value = Stringa
        MyXl.Application.Cells(Primariga, 10).Font.Bold = True
        MyXl.Application.Cells(Primariga, 12).Value = Stringa
        MyXl.Application.Cells(Primariga, 12).Font.Bold = True
        MyXl.Application.Cells(Primariga, 13).Value = Stringa
        MyXl.Application.Cells(Primariga, 13).Font.Bold = True
        Primariga = Primariga + 2

        'fare il riconto
        Salvariga = 2
        ' Grand total in A1 style. The first slot is added without a plus, then slots 1 to Indice
        ' with one; subtotals on rows 13 and 25 give "=H13+H25".
        Stringa = "="

        For Lung = 0 To 0
            If IsNt(Save_Totale(Lung)) Then
                Exit For
            End If
            Salvariga = Primariga - Save_Totale(Lung)
            Stringa = Stringa & "H" & Save_Totale(Lung)
        Next
        For Lung = 1 To Indice
            If Not IsNt(Save_Totale(Lung)) Then
                Salvariga = Primariga - Save_Totale(Lung)

                Stringa = Stringa & "+H" & Save_Totale(Lung)

            End If
        Next


        MyXl.Application.Cells(Primariga, 6).Value = "Total Amount"
        MyXl.Application.Cells(Primariga, 6).Font.Bold = True
        MyXl.Application.Cells(Primariga, 8).Value = Stringa
        MyXl.Application.Cells(Primariga, 8).Font.Bold = True
        Salvariga = 2
        Stringa = Replace(Stringa, "H", "I")
        MyXl.Application.Cells(Primariga, 9).Value = Stringa
        MyXl.Application.Cells(Primariga, 9).Font.Bold = True
        Stringa = Replace(Stringa, "I", "J")
        MyXl.Application.Cells(Primariga, 10).Value = Stringa
        MyXl.Application.Cells(Primariga, 10).Font.Bold = True
        Stringa = Replace(Stringa, "J", "L")
        MyXl.Application.Cells(Primariga, 12).Value = Stringa
        MyXl.Application.Cells(Primariga, 12).Font.Bold = True
        Stringa = Replace(Stringa, "L", "M")
        MyXl.Application.Cells(Primariga, 13).Value = Stringa
        MyXl.Application.Cells(Primariga, 13).Font.Bold = True

        ' The grand-total row is styled across columns 1 to 16 with palette colour indexes and
        ' size 14 font.
        colonna = 1
        Do
            MyXl.Application.Cells(Primariga, colonna).Interior.ColorIndex = 41
            MyXl.Application.Cells(Primariga, colonna).Font.ColorIndex = 2
            MyXl.Application.Cells(Primariga, colonna).Font.Size = 14

            colonna = colonna + 1
        Loop Until colonna > 16

        ' rsRendiconto is closed so the same object can be reopened on the second sheet's query.
        rsRendiconto.Close()


        MyXl.Application.Visible = 1

        'CODICE PER PAGINA ANNUALE DEI MOVIMENTI PATRIMONIALI

        NomeTabella = "DettaglioMovimentiPatr"

        ' Resets the working variables for the second sheet. Save_Totale is cleared further down,
        ' and Indice keeps its value.
        Lung = 0 : Cronologica = 0 : colonna = 0
        Colori = 0 : sottolivello = 0 : Salvariga = 0 : colonna = 0 : riga = 0 : totale = 0 : p = 0 : Quanterighe = 0
        Nprogetto = ""
        DescriptionPn = ""
        DescriptionPn1 = ""
        Spazio = ""
        Primariga = 0

        ' Stringa now carries the second sheet name into FocusSheet; this is the value the
        ' caller's variable holds on return.
        Stringa = NomeTabella
        FocusSheet(Stringa)

        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With

        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With


        totale = 0
        Cronologica = 0


        ' Writes the same project header rows 1 to 6 as on the first sheet, this time using sql1.
        sql1 = "Select * from progetti where id = " & VariabiliComuni.Id_Progetto
        rrcd0.Open(sql1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rrcd0.MoveFirst()
        NomeFoglio = rrcd0.Fields("number").Value

        If Not IsNt(rrcd0.Fields("projectlocation").Value) Then
            MyXl.Application.Cells(1, 2).Value = "Project Location :"
            MyXl.Application.Cells(1, 3).Value = rrcd0.Fields("projectlocation").Value
        End If
        If Not IsNt(rrcd0.Fields("kindofproject").Value) Then
            MyXl.Application.Cells(2, 2).Value = "Kind of Project"
            MyXl.Application.Cells(2, 3).Value = rrcd0.Fields("kindofproject").Value
        End If


        If Not IsNt(rrcd0.Fields("number").Value) Then
            MyXl.Application.Cells(4, 2).Value = "Project Number:"
            MyXl.Application.Cells(4, 3).Value = rrcd0.Fields("number").Value
        End If

        MyXl.Application.Cells(5, 2).Value = "Project Duration: From" & DateArray(17) & " to " & DateArray(18)
        If DateArray(18) <> DateArray(19) Then
            MyXl.Application.Cells(5, 6).Value = "Extention to  " & DateArray(19)
        End If
        MyXl.Application.Cells(5, 8).Value = "Reporting period: From " & DateArray(17) & " to " & DateArray(N_Interim - 1)
        If IsLd("gestione_budgettabun") Then
        End If
        If IsLd("Gestione_BudgetReportAndSAL") Then
            MyXl.Application.Cells(5, 8).Value = "Reporting period: From " & Gestione_BudgetReportAndSAL.DataInizio.Text & " to " & Gestione_BudgetReportAndSAL.DataFine.Text
        End If
        If IsLd("Gestione_BudgetReportAndSALExtra") Then
            MyXl.Application.Cells(5, 8).Value = "Reporting period: From " & Gestione_BudgetReportAndSALExtra.DataInizio.Text & " to " & Gestione_BudgetReportAndSALExtra.DataFine.Text
        End If

        If Not IsNt(N_revisione) Then
            MyXl.Application.Cells(6, 2).Value = "Revision of Budget Nr. " & N_revisione
        End If

        rrcd0.Close()

        ' Sets every slot of Save_Totale to zero before the second sheet records its subtotal
        ' rows.
        For Lung = 0 To 500
            Save_Totale(Lung) = Nothing
        Next
        ' The loop reads this query by position: 0 idprogetto, 1 contact name, 2 ContoReport, 3
        ' and 4 dates, 5 transaction number, 6 description, 7 Ref_Nr, 8 currency, 9 Amount, 10
        ' Converted, then the VAT and invoice fields and idsede.
        TblInput = "Select "
        TblInput = TblInput & " Conti.idprogetto,"
        TblInput = TblInput & " Contatti.Nomesocietà As Conto,"
        TblInput = TblInput & " Conti.ContoReport As [Budget Item],"
        TblInput = TblInput & " " & NomeContabilità & ".DataTransazione as [Data Mov],"
        TblInput = TblInput & " " & NomeContabilità & ".DataReport as [Data Report],"
        TblInput = TblInput & " " & NomeContabilità & ".NumeroTransazione As [N Trans],"
        TblInput = TblInput & " " & NomeContabilità & ".Description,"
        TblInput = TblInput & " " & NomeContabilità & ".Ref_Nr,"
        TblInput = TblInput & " valute.descrizione as Currency,"
        ' Amount is deposits minus withdrawals in the line's currency; Converted is the difference
        ' of the two report-side columns.
        TblInput = TblInput & " " & NomeContabilità & ".ImportoDepositi- " & NomeContabilità & ".ImportoPrelievi AS Amount,"
        TblInput = TblInput & " " & NomeContabilità & ".DareRendiconto- " & NomeContabilità & ".AvereRendiconto AS [Converted],"
        TblInput = TblInput & " " & NomeContabilità & ".SezIva,"
        TblInput = TblInput & " " & NomeContabilità & ".TipoIva, "
        TblInput = TblInput & " " & NomeContabilità & ".NumeroFattura,"
        TblInput = TblInput & " " & NomeContabilità & ".NumerofatturaAcquisto, "
        TblInput = TblInput & " " & NomeContabilità & ".DataFattura,"
        TblInput = TblInput & " " & NomeContabilità & ".idsede"
        TblInput = TblInput & " FROM "
        TblInput = TblInput & " " & NomeContabilità
        TblInput = TblInput & " INNER JOIN Conti "
        TblInput = TblInput & " ON Conti.IdConto= " & NomeContabilità & ".IDConto"
        TblInput = TblInput & " left join contatti on contatti.idcontatto =  " & NomeContabilità & ".idcontatto"
        TblInput = TblInput & " INNER JOIN valute "
        TblInput = TblInput & " ON valute.Id= " & NomeContabilità & ".IDValuta"
        TblInput = TblInput & " WHERE 1=1 "
        ' The period filter is added only when both dates pass IsNt; it keeps a line when either
        ' its transaction date or its report date falls within the range.
        If Not IsNt(DataInizio) And Not IsNt(DataFine) Then
            TblInput = TblInput & " And  ("
            TblInput = TblInput & " ("
            TblInput = TblInput & " " & NomeContabilità & ".datatransazione between "
            ' Each date passes through the shared DataComodo before StringaData turns it into SQL
            ' text.
            DataComodo = DataInizio
            TblInput = TblInput & StringaData(DataComodo)
            DataComodo = DataFine
            TblInput = TblInput & " and"
            TblInput = TblInput & StringaData(DataComodo)
            TblInput = TblInput & " )"
            TblInput = TblInput & " Or "
            TblInput = TblInput & " ("
            TblInput = TblInput & " " & NomeContabilità & ".DataReport between "
            DataComodo = DataInizio
            TblInput = TblInput & StringaData(DataComodo)
            DataComodo = DataFine
            TblInput = TblInput & " and"
            TblInput = TblInput & StringaData(DataComodo)
            TblInput = TblInput & " )"
            TblInput = TblInput & " )"
        End If
        TblInput = TblInput & " And"
        TblInput = TblInput & " (("
        TblInput = TblInput & " " & NomeContabilità & ".IdProgettorendiconto)=" & VariabiliComuni.Id_Progetto
        TblInput = TblInput & " )"
        TblInput = TblInput & " And"
        TblInput = TblInput & "  ("
        ' Only lines with a contact are kept, which matches grouping the sheet by contact name.
        TblInput = TblInput & " " & NomeContabilità & ".Idcontatto>0"
        TblInput = TblInput & " )"
        ' A whole transaction (same number and site) is left out when any of its lines uses one of
        ' the three accounts returned by Id_contoApertura, Id_contoChiusuraE and
        ' Id_contoChiusuraP.
        TblInput = TblInput & " and (NOT EXISTS"
        TblInput = TblInput & " (SELECT  * FROM   " & NomeContabilità & " AS B "
        TblInput = TblInput & "  WHERE"
        TblInput = TblInput & " B.NumeroTransazione =  " & NomeContabilità & ".NumeroTransazione"
        TblInput = TblInput & " and B.idsede =  " & NomeContabilità & ".idsede"
        TblInput = TblInput & " and ("
        TblInput = TblInput & " b.idconto = " & Id_contoApertura()
        TblInput = TblInput & " or"
        TblInput = TblInput & " b.idconto = " & Id_contoChiusuraE()
        TblInput = TblInput & " or"
        TblInput = TblInput & " b.idconto = " & Id_contoChiusuraP()
        TblInput = TblInput & " )))"

        'riporto da anno prima
        TblInput = TblInput & " UNION Select "
        TblInput = TblInput & " Conti.idprogetto,"
        TblInput = TblInput & " Contatti.Nomesocietà As Conto,"
        TblInput = TblInput & " Conti.ContoReport As [Budget Item],"
        TblInput = TblInput & " " & StringaData(DataInizio) & " as [Data Mov],"
        TblInput = TblInput & " " & StringaData(DataInizio) & " as [Data Report],"
        TblInput = TblInput & " 0 as [N Trans],"
        ' A UNION takes its column names from the first SELECT, so these aliases only need to
        ' match by position. UNION without ALL also drops rows that are identical in every column.
        TblInput = TblInput & "  'From previous period' as Desription,"
        TblInput = TblInput & "' ' as Ref_Nr,"
        TblInput = TblInput & " valute.descrizione as Currency,"
        TblInput = TblInput & " Sum(" & NomeContabilità & ".ImportoDepositi- " & NomeContabilità & ".ImportoPrelievi) AS Amount,"
        TblInput = TblInput & " Sum(" & NomeContabilità & ".DareRendiconto- " & NomeContabilità & ".AvereRendiconto) AS [Converted],"
        TblInput = TblInput & "0 as seziva,"
        TblInput = TblInput & "' ' as TipoIva, "
        TblInput = TblInput & "' ' as NumeroFattura,"
        TblInput = TblInput & "' ' as NumerofatturaAcquisto, "
        TblInput = TblInput & "' ' as DataFattura,"
        TblInput = TblInput & NomeContabilità & ".idsede"
        TblInput = TblInput & " FROM "
        TblInput = TblInput & " " & NomeContabilità
        TblInput = TblInput & " INNER JOIN Conti "
        TblInput = TblInput & " ON Conti.IdConto= " & NomeContabilità & ".IDConto"
        TblInput = TblInput & " left join contatti on contatti.idcontatto =  " & NomeContabilità & ".idcontatto"
        TblInput = TblInput & " INNER JOIN valute "
        TblInput = TblInput & " ON valute.Id= " & NomeContabilità & ".IDValuta"

        'filtraggio  
        TblInput = TblInput & " WHERE 1=1 "
        If Not IsNt(DataInizio) And Not IsNt(DataFine) Then
            TblInput = TblInput & " And  ("
            TblInput = TblInput & " ("
            TblInput = TblInput & " " & NomeContabilità & ".datatransazione < "
            TblInput = TblInput & StringaData(DataInizio)
            TblInput = TblInput & " )"
            TblInput = TblInput & " Or "
            TblInput = TblInput & " ("
            TblInput = TblInput & " " & NomeContabilità & ".DataReport < "
            TblInput = TblInput & StringaData(DataInizio)
            TblInput = TblInput & " )"
            TblInput = TblInput & " )"
            ' Requiring an earlier date and excluding any line with either date inside the period
            ' keeps the two parts disjoint, so no line is counted both in detail and in the summed
            ' row.
            TblInput = TblInput & " And Not ( " & NomeContabilità & ".datatransazione between " & StringaData(DataInizio) & " and " & StringaData(DataFine)
            TblInput = TblInput & " Or " & NomeContabilità & ".DataReport between " & StringaData(DataInizio) & " and " & StringaData(DataFine) & " )"
        End If
        TblInput = TblInput & " And"
        TblInput = TblInput & " (("
        TblInput = TblInput & " " & NomeContabilità & ".IdProgettorendiconto)=" & VariabiliComuni.Id_Progetto
        TblInput = TblInput & " )"
        TblInput = TblInput & " And"
        TblInput = TblInput & "  ("
        TblInput = TblInput & " " & NomeContabilità & ".Idcontatto>0"
        TblInput = TblInput & " )"

        TblInput = TblInput & " and (NOT EXISTS"
        TblInput = TblInput & " (SELECT  * FROM   " & NomeContabilità & " AS B "
        TblInput = TblInput & "  WHERE"
        TblInput = TblInput & " B.NumeroTransazione =  " & NomeContabilità & ".NumeroTransazione"
        TblInput = TblInput & " and B.idsede =  " & NomeContabilità & ".idsede"
        TblInput = TblInput & " and ("
        TblInput = TblInput & " b.idconto = " & Id_contoApertura()
        TblInput = TblInput & " or"
        TblInput = TblInput & " b.idconto = " & Id_contoChiusuraP()
        TblInput = TblInput & " or"
        TblInput = TblInput & " b.idconto = " & Id_contoChiusuraE()
        TblInput = TblInput & " )))"

        ' The summed columns need every other selected expression in GROUP BY; the literal columns
        ' need no entry.
        TblInput = TblInput & " GROUP BY "
        TblInput = TblInput & " Conti.idprogetto,"
        TblInput = TblInput & " Contatti.Nomesocietà,"
        TblInput = TblInput & " Conti.ContoReport ,"
        TblInput = TblInput & " valute.descrizione,"
        TblInput = TblInput & NomeContabilità & ".idsede"
        ' Order is project descending, then report account, then contact. Because the loop starts
        ' a new band whenever the contact changes between consecutive rows, a contact that appears
        ' under several report accounts gets several bands.
        TblInput = TblInput & " ORDER BY"
        TblInput = TblInput & " conti.idprogetto desc, Conti.ContoReport,contatti.nomesocietà,"
        TblInput = TblInput & " " & NomeContabilità & ".DataReport,"
        TblInput = TblInput & " " & NomeContabilità & ".NumeroTransazione,"
        TblInput = TblInput & " " & NomeContabilità & ".idsede,"
        TblInput = TblInput & " " & NomeContabilità & ".Description,"
        TblInput = TblInput & " valute.descrizione"

        Progetto = ""
        ' Primariga is raised at the top of each pass, so the first record works from row 9.
        Primariga = 8


        rsRendiconto.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rsRendiconto.State = ADODB.ObjectStateEnum.adStateClosed Then Exit Sub


        Do Until rsRendiconto.EOF

            With rsRendiconto
                Primariga = Primariga + 1

                ' Contact change closes the group with subtotals in columns 9 (Amount) and 11
                ' (Converted), using the same riga-relative SUM arithmetic as the first sheet.
                If Not IsNt(Progetto) And (Progetto <> rsRendiconto.Fields(1).Value) Then
                    Salvariga = Primariga - riga
                    Stringa = "=SUM(R[-" & Salvariga & "]C:R[-1]C)"
                    Primariga = Primariga + 1
                    Save_Totale(Indice) = Primariga
                    If Indice < 500 Then
                        Indice = Indice + 1
                    End If

                    MyXl.Application.Cells(Primariga, 6).Value = "Total"
                    MyXl.Application.Cells(Primariga, 6).Font.Bold = True
                    MyXl.Application.Cells(Primariga, 9).Value = Stringa
                    MyXl.Application.Cells(Primariga, 9).Font.Bold = True
                    MyXl.Application.Cells(Primariga, 11).Value = Stringa
                    MyXl.Application.Cells(Primariga, 11).Font.Bold = True

                    riga = Primariga
                    Primariga = Primariga + 2
                    cst = 1
                    Do

                        'il giallo
                        MyXl.Application.Cells(Primariga, cst).Select()

                        MyXl.Application.Cells(Primariga, cst).Font.Bold = True

                        'make a selection
                        With MyXl.Application.Selection.Font
                            .NAME = "Times New Roman"
                            .Size = 12
                        End With
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 33
                        End With

                        cst = cst + 1
                    Loop Until cst > 16
                    'inserting the pagebreak
                    MyXl.Application.Cells(Primariga, 1).Select()
                    MyXl.Application.ActiveWindow.SelectedSheets.HPageBreaks.Add(Before:=MyXl.Application.ActiveCell)

                    Progetto = rsRendiconto.Fields(1).Value

                    MyXl.Application.Cells(Primariga, 1).Value = rsRendiconto.Fields(1).Value
                    MyXl.Application.Cells(Primariga, 1).Font.Bold = True
                    MyXl.Application.Cells(Primariga, 5).Value = "Budget Item"
                    MyXl.Application.Cells(Primariga, 5).Font.Bold = True
                    ' Header shows the contact name followed by the project id from position 0.
                    MyXl.Application.Cells(Primariga, 6).Value = rsRendiconto.Fields(1).Value & " " & rsRendiconto.Fields(0).Value
                    MyXl.Application.Cells(Primariga, 6).Font.Bold = True
                    Primariga = Primariga + 1


                End If
                ' First record: the band goes on row 10 and riga points at it, so the first SUM
                ' range starts at the band.
                If IsNt(Progetto) Then
                    riga = Primariga + 1
                    Primariga = Primariga + 1
                    cst = 1
                    Do

                        'il giallo
                        MyXl.Application.Cells(Primariga, cst).Select()
                        MyXl.Application.Cells(Primariga, cst).Font.Bold = True

                        'make a selection
                        With MyXl.Application.Selection.Font
                            .NAME = "Times New Roman"
                            .Size = 12
                        End With
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 33
                        End With

                        cst = cst + 1
                    Loop Until cst > 16
                    Progetto = rsRendiconto.Fields(1).Value
                    MyXl.Application.Cells(Primariga, 1).Value = rsRendiconto.Fields(1).Value
                    MyXl.Application.Cells(Primariga, 1).Font.Bold = True
                    MyXl.Application.Cells(Primariga, 5).Value = "Budget Item"
                    MyXl.Application.Cells(Primariga, 5).Font.Bold = True
                    MyXl.Application.Cells(Primariga, 6).Value = rsRendiconto.Fields(1).Value & " " & rsRendiconto.Fields(0).Value
                    MyXl.Application.Cells(Primariga, 6).Font.Bold = True
                    Primariga = Primariga + 1
                End If
                MyXl.Application.Cells(Primariga, 1).Select()

                numerocolonna = 0
                ' Positions 1 to 8 go straight into columns 1 to 8 in query order; changing the
                ' SELECT list reorders these columns.
                For cst = 1 To 8

                    numerocolonna = numerocolonna + 1
                    MyXl.Application.Cells(Primariga, numerocolonna).Value = rsRendiconto.Fields(cst).Value
                Next cst

                numerocolonna = numerocolonna + 1
                MyXl.Application.Cells(Primariga, numerocolonna).Value = rsRendiconto.Fields("Amount").Value
                numerocolonna = numerocolonna + 1
                MyXl.Application.Cells(Primariga, numerocolonna).Font.Bold = True
                MyXl.Application.Cells(Primariga, numerocolonna).Interior.ColorIndex = 34
                ' Running balance: the previous row's balance plus this row's Amount. The band row
                ' above a group's first line is blank in column 10, so each group restarts from
                ' zero; amounts 100 and -30 give balances 100 and 70.
                Stringa = "=R[-1]C+RC[-1]"
                MyXl.Application.Cells(Primariga, numerocolonna).Value = Stringa
                ' Position 10 is Converted, written to column 11; column 12 then keeps its running
                ' balance the same way.
                cst = 10
                numerocolonna = numerocolonna + 1
                MyXl.Application.Cells(Primariga, numerocolonna).Value = rsRendiconto.Fields(cst).Value

                numerocolonna = numerocolonna + 1
                Stringa = "=R[-1]C+RC[-1]"
                MyXl.Application.Cells(Primariga, numerocolonna).Value = Stringa
                MyXl.Application.Cells(Primariga, numerocolonna).Font.Bold = True
                MyXl.Application.Cells(Primariga, numerocolonna).Interior.ColorIndex = 34
                'TipoIva, NumeroFattura,
                numerocolonna = numerocolonna + 1
                Stringa = "=I" & Primariga & "/K" & Primariga

                MyXl.Application.Cells(Primariga, numerocolonna).Value = Stringa
                MyXl.Application.Cells(Primariga, numerocolonna).Font.Bold = True

                numerocolonna = numerocolonna + 1
                ' The VAT and invoice fields fill columns 14 to 18, read by name.
                MyXl.Application.Cells(Primariga, numerocolonna).Value = rsRendiconto.Fields("SezIva").Value
                numerocolonna = numerocolonna + 1
                MyXl.Application.Cells(Primariga, numerocolonna).Value = rsRendiconto.Fields("tipoiva").Value
                numerocolonna = numerocolonna + 1
                MyXl.Application.Cells(Primariga, numerocolonna).Value = rsRendiconto.Fields("NumeroFattura").Value
                numerocolonna = numerocolonna + 1
                MyXl.Application.Cells(Primariga, numerocolonna).Value = rsRendiconto.Fields("NumerofatturaAcquisto").Value
                numerocolonna = numerocolonna + 1
                MyXl.Application.Cells(Primariga, numerocolonna).Value = rsRendiconto.Fields("DataFattura").Value


            End With
            Sommatoria = 0
            rsRendiconto.MoveNext()

        Loop
        ' Closes the last group, which the loop never reaches itself.
        Salvariga = Primariga - riga
        Stringa = "=SUM(R[-" & Salvariga & "]C:R[-1]C)"
        Primariga = Primariga + 1
        Save_Totale(Indice) = Primariga
        If Indice < 500 Then
            Indice = Indice + 1
        End If
        MyXl.Application.Cells(Primariga, 6).Value = "Total"
        MyXl.Application.Cells(Primariga, 6).Font.Bold = True
        MyXl.Application.Cells(Primariga, 9).Value = Stringa
        MyXl.Application.Cells(Primariga, 9).Font.Bold = True
        MyXl.Application.Cells(Primariga, 11).Value = Stringa
        MyXl.Application.Cells(Primariga, 11).Font.Bold = True
        Primariga = Primariga + 2

        'fare il riconto
        Salvariga = 2
        ' This grand total uses relative R1C1 references instead of column letters, so the same
        ' string works in columns 9 and 11. On row 40 with subtotals on rows 20 and 35 it reads
        ' "=(R[-20]C)+(R[-5]C)".
        Stringa = "="

        For Lung = 0 To 0
            If IsNt(Save_Totale(Lung)) Then
                Exit For
            End If
            Salvariga = Primariga - Save_Totale(Lung)
            Stringa = Stringa & "(R[-" & Salvariga & "]C)"
        Next
        For Lung = 1 To Indice
            If Not IsNt(Save_Totale(Lung)) Then
                Salvariga = Primariga - Save_Totale(Lung)

                Stringa = Stringa & "+(R[-" & Salvariga & "]C)"

            End If
        Next


        MyXl.Application.Cells(Primariga, 6).Value = "Total"
        MyXl.Application.Cells(Primariga, 6).Font.Bold = True
        MyXl.Application.Cells(Primariga, 9).Value = Stringa
        MyXl.Application.Cells(Primariga, 9).Font.Bold = True
        MyXl.Application.Cells(Primariga, 11).Value = Stringa
        MyXl.Application.Cells(Primariga, 11).Font.Bold = True


        ' Only columns 1 to 11 are styled here, against 16 on the first sheet.
        colonna = 1
        Do
            MyXl.Application.Cells(Primariga, colonna).Interior.ColorIndex = 41
            MyXl.Application.Cells(Primariga, colonna).Font.ColorIndex = 2
            MyXl.Application.Cells(Primariga, colonna).Font.Size = 14

            colonna = colonna + 1
        Loop Until colonna > 11

        rsRendiconto.Close()


        ' Exit Sub keeps a normal run from falling into the error handler.
        Exit Sub
Fine:
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Module
