' Builds an Excel report of ledger movements for project Id_Progetto through the shared MyXl
' application, connection cn and module recordsets. A first pass writes the rows of the query
' already held in TblInput to the sheet named by Stringa, grouped by budget item, with a subtotal
' per group and a grand total of all subtotals. If the user answers Yes to S_AskFinanceToo, sheet
' DettaglioMovimentiPatr gets two more passes: movements without a positive contact id, grouped by
' budget item and currency, then movements with one, grouped by company name and closed by a grand
' total. Each group opens a coloured header row on a new printed page.
Imports Microsoft.Office.Interop.Excel

Partial Module Per_excel_mastri
    ''' <summary>
    ''' Stringa is ByRef and is reused: it names the first sheet on entry and is then overwritten
    ''' with formula text, so the caller's variable holds the last formula built when the sub
    ''' returns. DateArray must reach index 19 and index N_Interim - 1; a missing index raises, and
    ''' since the handler is active by then the statement is skipped and that header cell stays
    ''' empty. DataInizio and DataFine are used only by the two queries built after the prompt.
    ''' </summary>
    Public Sub Crea_Excel_SelezioneOrigineOld(ByRef Stringa As String, ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date, Optional ByRef DataInizio As Date = #12:00:00 AM#, Optional ByRef DataFine As Date = #12:00:00 AM#)
        NumeroLivelli = 0
        ' RigaInizio is the row just above the current group's first summed row; every subtotal
        ' sums from the row after it down to the row above the total.
        Dim RigaInizio As Integer
        Dim Somma As Double
        Dim Appoggio As Decimal
        Dim K1, IndiceTot, RigaSuExcel, Distanza As Short
        Dim NumeroProgetto As String
        ' Holds the sheet row of each subtotal so the grand total can reference them. The bounds
        ' are 0 to 500, and NumTotali stops growing at 500, so once 500 subtotals exist every
        ' later one overwrites slot 500 instead of indexing past the end.
        Dim RigheTotali(500) As Integer
        IndiceTot = 0
        ' NumTotali counts the recorded subtotal rows and is also the next free slot in
        ' RigheTotali.
        Dim NumTotali As Integer
        Dim NumCampo As Short = 0
        Dim rs4 As ADODB.Recordset
        Dim ColonnaExcel, Contatore As Integer
        Dim Col As Integer = 0
        RigaSuExcel = 0
        K1 = 0
        Distanza = 0
        Col = 0
        RigaInizio = 0
        Somma = 0.0#
        Contatore = 0
        ColonnaExcel = 0

        rs4 = New ADODB.Recordset

        ' Excel is shown while the sheet is built, hidden again before the prompt, and shown once
        ' more if the user continues.
        MyXl.Application.Visible = True

        FocusSheet(Stringa)
        ' All cells are selected so that the two font blocks below restyle the whole sheet, not
        ' just the written range; A1 is then made the active cell inside that selection.
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()

        Dim BudgetItemPrec, AppoggioI, AppoggioF As String
        ' RigaExcel is the row cursor shared by all three passes; as a Short it tops out at 32767,
        ' and an overflow under the error handler only skips the failing statement.
        Dim RigaExcel As Short
        ' ValutaPrec tracks the currency of the current group on the second sheet only.
        Dim ValutaPrec As String

        ' Both blocks act on the whole-sheet selection; the second repeats the first and adds size
        ' 8, the base size for data rows, while header rows are later raised to 12.
        With MyXl.Application.Selection.Font
            .NAME = ("Times New Roman")

            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = XlUnderlineStyle.xlUnderlineStyleNone
        End With

        With MyXl.Application.Selection.Font
            .NAME = ("Times New Roman")
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = XlUnderlineStyle.xlUnderlineStyleNone
        End With

        Somma = 0.0#
        NumCampo = 0

        rs4 = New ADODB.Recordset
        ' From here on, any runtime error skips only the failing statement and execution
        ' continues. A failed lookup or a missing field leaves gaps in the sheet instead of
        ' raising. Errors before this line still reach the caller.
        On Error GoTo ErrGestione

        ' The caller's query in TblInput defines the layout: fields 0 to 10 are read by position,
        ' and SezIva, tipoiva, NumeroFattura, NumerofatturaAcquisto, DataFattura, N Trans, idsede
        ' and idorigine by name. Field 2 is the grouping key, so the rows must come sorted by it
        ' for each budget item to form one block.
        With rs4
            .ActiveConnection = cn
            .CursorType = ADODB.CursorTypeEnum.adOpenKeyset
            .LockType = ADODB.LockTypeEnum.adLockPessimistic
            .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            .Open(TblInput)
        End With
        ' If the open failed, the handler resumed at the next statement, and this state check is
        ' what ends the sub; the sheet has been restyled but holds no data.
        If rs4.State = ADODB.ObjectStateEnum.adStateClosed Then Exit Sub

        ' BudgetItemPrec holds the key of the group being written; while IsNt flags it, the next
        ' record is treated as the first of the sheet.
        BudgetItemPrec = ""
        AppoggioI = ""
        AppoggioF = ""
        RigaExcel = 0

        ' Anagrafica di riferimento. Serve a ricavarsi le informazioni
        'come il Nome del progetto, la descrizione del progetto
        tblinput1 = "Select * from progetti where id = " & Id_Progetto
        ' rrcd0 is a module-level recordset; it is closed right after the header is written
        ' because ADO refuses to Open a recordset that is already open, and the same object is
        ' opened again for the second sheet.
        rrcd0.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        rrcd0.MoveFirst()
        NumeroProgetto = rrcd0.Fields("number").Value
        ' Each header line is written only when IsNt does not flag the project field, so an absent
        ' location or kind leaves both its label cell and value cell empty.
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
        ' Row 5 shows DateArray(17) to DateArray(18) as the duration, and an extension date from
        ' DateArray(19) in column 6 only when it differs from DateArray(18).
        MyXl.Application.Cells(5, 2).Value = "Project Duration: From" & DateArray(17) & " to " & DateArray(18)
        If DateArray(18) <> DateArray(19) Then
            MyXl.Application.Cells(5, 6).Value = "Extention to  " & DateArray(19)
        End If
        ' The period end comes from DateArray(N_Interim - 1); with N_Interim at 0 the index is -1,
        ' the assignment raises and is skipped, and the cell stays empty unless one of the forms
        ' below fills it.
        MyXl.Application.Cells(5, 8).Value = "Reporting period: From " & DateArray(17) & " to " & DateArray(N_Interim - 1)
        If IsLd("gestione_budgettabun") Then
        End If
        ' When a budget report form is loaded, its DataInizio and DataFine text overwrites the
        ' period in cell (5, 8); if both forms are loaded, the Extra form's text is written last
        ' and stays.
        If IsLd("Gestione_BudgetReportAndSAL") Then
            MyXl.Application.Cells(5, 8).Value = "Reporting period: From " & My.Forms.Gestione_BudgetReportAndSAL.DataInizio.Text & " to " & My.Forms.Gestione_BudgetReportAndSAL.DataFine.Text
        End If
        If IsLd("Gestione_BudgetReportAndSALExtra") Then
            MyXl.Application.Cells(5, 8).Value = "Reporting period: From " & My.Forms.Gestione_BudgetReportAndSALExtra.DataInizio.Text & " to " & My.Forms.Gestione_BudgetReportAndSALExtra.DataFine.Text
        End If
        If Not IsNt(N_revisione) Then
            MyXl.Application.Cells(6, 2).Value = "Revision of Budget Nr. " & N_revisione
        End If
        rrcd0.Close()

        ' Row 7 headings: columns 1 to 9 take the names of fields 1 to 9 and column 10 the name of
        ' field 10, so field 0 never gets a column and only appears in group header rows. Columns
        ' 11 to 18 get fixed labels matching the computed and looked-up values written per record.
        ColonnaExcel = 0
        For NumCampo = 1 To 9
            ColonnaExcel = ColonnaExcel + 1
            MyXl.Application.Cells(7, ColonnaExcel).Font.Bold = True
            MyXl.Application.Cells(7, ColonnaExcel).Value = rs4.Fields(NumCampo).Name
        Next NumCampo
        MyXl.Application.Cells(7, ColonnaExcel).Font.Bold = True
        NumCampo = 10
        ColonnaExcel = ColonnaExcel + 1
        MyXl.Application.Cells(7, ColonnaExcel).Font.Bold = True
        MyXl.Application.Cells(7, ColonnaExcel).Value = rs4.Fields(NumCampo).Name
        ColonnaExcel = ColonnaExcel + 1
        MyXl.Application.Cells(7, ColonnaExcel).Font.Bold = True
        ' The currency description is looked up by Id_Valuta through CaricaValore and reused in
        ' cell (5, 7) below.
        MyXl.Application.Cells(7, ColonnaExcel).Value = "Progr. in " & CaricaValore("valute", "descrizione", "id", Id_Valuta)
        ColonnaExcel = ColonnaExcel + 1
        MyXl.Application.Cells(7, ColonnaExcel).Font.Bold = True
        MyXl.Application.Cells(7, ColonnaExcel).Value = "Exchange Rate"
        ColonnaExcel = ColonnaExcel + 1
        MyXl.Application.Cells(7, ColonnaExcel).Font.Bold = True
        MyXl.Application.Cells(7, ColonnaExcel).Value = "Sez.Iva"
        ColonnaExcel = ColonnaExcel + 1
        MyXl.Application.Cells(7, ColonnaExcel).Font.Bold = True
        MyXl.Application.Cells(7, ColonnaExcel).Value = "Tipo"
        ColonnaExcel = ColonnaExcel + 1
        MyXl.Application.Cells(7, ColonnaExcel).Font.Bold = True
        MyXl.Application.Cells(7, ColonnaExcel).Value = "Prot."
        ColonnaExcel = ColonnaExcel + 1
        MyXl.Application.Cells(7, ColonnaExcel).Font.Bold = True
        MyXl.Application.Cells(7, ColonnaExcel).Value = "Nr. Fattura"
        ColonnaExcel = ColonnaExcel + 1
        MyXl.Application.Cells(7, ColonnaExcel).Font.Bold = True
        MyXl.Application.Cells(7, ColonnaExcel).Value = "Data Fatt."
        ColonnaExcel = ColonnaExcel + 1
        MyXl.Application.Cells(7, ColonnaExcel).Font.Bold = True
        MyXl.Application.Cells(7, ColonnaExcel).Value = "Origine"
        MyXl.Application.Cells(5, 7).Font.Bold = True
        MyXl.Application.Cells(5, 7).Value = "Currency : " & CaricaValore("valute", "descrizione", "id", Id_Valuta)

        ColonnaExcel = 0
        ' Row 8 stays blank; the cursor is advanced before each record is written, so the first
        ' header lands on row 9 and the first data row on row 10.
        RigaExcel = 8
        NumTotali = 0

        ' Per record: advance the row, close the previous group if the budget item changed, open
        ' the first group if none is open yet, then write the data row with its formulas and two
        ' lookups.
        Do While Not rs4.EOF
            With rs4
                RigaExcel = RigaExcel + 1
                ' A new value in field 2 closes the current group. Example: header on row 9, data
                ' on rows 10 and 11, RigaInizio 8; the next record moves the cursor to 12,
                ' Distanza is 4, and the subtotal goes on row 13.
                If Not IsNt(BudgetItemPrec) And BudgetItemPrec <> rs4.Fields(2).Value Then
                    Distanza = RigaExcel - RigaInizio
                    ' R1C1 relative formula; with Distanza 4 and the total on row 13 it reads
                    ' =SUM(R[-4]C:R[-1]C), summing rows 9 to 12. The range starts at the group's
                    ' header row, whose columns 9 and 10 are empty, and ends at the blank row just
                    ' above the total.
                    Stringa = "=SUM(R[-" & Distanza & "]C:R[-1]C)"
                    RigaExcel = RigaExcel + 1
                    ' The slot is written before the count grows; at the cap of 500 the count no
                    ' longer moves, which keeps the index within the array bounds.
                    RigheTotali(NumTotali) = RigaExcel
                    If NumTotali < 500 Then
                        NumTotali = NumTotali + 1
                    End If
                    ' The label goes in column 6 and the sums in columns 9 and 10, the columns
                    ' holding fields 9 and 10.
                    MyXl.Application.Cells(RigaExcel, 6).Value = "Total"
                    MyXl.Application.Cells(RigaExcel, 6).Font.Bold = True
                    MyXl.Application.Cells(RigaExcel, 9).Value = Stringa
                    MyXl.Application.Cells(RigaExcel, 9).Font.Bold = True
                    MyXl.Application.Cells(RigaExcel, 10).Value = Stringa
                    MyXl.Application.Cells(RigaExcel, 10).Font.Bold = True
                    ' The total row becomes RigaInizio, so the next group's sum starts just below
                    ' it and never includes this total. The cursor then skips one blank row and
                    ' lands on the new header row.
                    RigaInizio = RigaExcel
                    RigaExcel = RigaExcel + 2
                    ' Styles the header row across columns 1 to 11 by selecting each cell, since
                    ' font and fill are set through Selection.
                    For NumCampo = 1 To 11
                        MyXl.Application.Cells(RigaExcel, NumCampo).Select()
                        MyXl.Application.Cells(RigaExcel, NumCampo).Font.Bold = True
                        With MyXl.Application.Selection.Font
                            .NAME = "Times New Roman"
                            .Size = 12
                        End With
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 33
                        End With
                    Next NumCampo
                    MyXl.Application.Cells(RigaExcel, 1).Select()
                    ' HPageBreaks.Add puts a manual page break above the active cell, so each new
                    ' budget item starts a printed page.
                    MyXl.Application.ActiveWindow.SelectedSheets.HPageBreaks.Add(MyXl.Application.ActiveCell)
                    ' Header row content: field 1 in column 1, a fixed label in column 5, and
                    ' field 1 joined with field 0 in column 6.
                    BudgetItemPrec = rs4.Fields(2).Value
                    MyXl.Application.Cells(RigaExcel, 1).Value = rs4.Fields(1).Value
                    MyXl.Application.Cells(RigaExcel, 1).Font.Bold = True
                    MyXl.Application.Cells(RigaExcel, 5).Value = "Budget Item"
                    MyXl.Application.Cells(RigaExcel, 5).Font.Bold = True
                    MyXl.Application.Cells(RigaExcel, 6).Value = rs4.Fields(1).Value & " " & rs4.Fields(0).Value
                    MyXl.Application.Cells(RigaExcel, 6).Font.Bold = True
                    RigaExcel = RigaExcel + 1
                End If
                ' Runs for the first record only; it fixes the header at row 9 and RigaInizio at
                ' 8, whatever the cursor held.
                If IsNt(BudgetItemPrec) Then
                    RigaInizio = 8
                    RigaExcel = 9
                    For NumCampo = 1 To 11
                        MyXl.Application.Cells(RigaExcel, NumCampo).Select()
                        MyXl.Application.Cells(RigaExcel, NumCampo).Font.Bold = True
                        With MyXl.Application.Selection.Font
                            .NAME = "Times New Roman"
                            .Size = 12
                        End With
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 33
                        End With
                    Next NumCampo
                    BudgetItemPrec = rs4.Fields(2).Value
                    MyXl.Application.Cells(RigaExcel, 1).Value = rs4.Fields(1).Value
                    MyXl.Application.Cells(RigaExcel, 1).Font.Bold = True
                    MyXl.Application.Cells(RigaExcel, 5).Value = "Budget Item"
                    MyXl.Application.Cells(RigaExcel, 5).Font.Bold = True
                    MyXl.Application.Cells(RigaExcel, 6).Value = rs4.Fields(1).Value & " " & rs4.Fields(0).Value
                    MyXl.Application.Cells(RigaExcel, 6).Font.Bold = True
                    RigaExcel = RigaExcel + 1
                End If
                MyXl.Application.Cells(RigaExcel, 1).Select()
                ColonnaExcel = 0
                ' Fields 1 to 10 fill columns 1 to 10 in order, matching the headings of row 7.
                For NumCampo = 1 To 9
                    ColonnaExcel = ColonnaExcel + 1
                    MyXl.Application.Cells(RigaExcel, ColonnaExcel).Value = rs4.Fields(NumCampo).Value
                Next NumCampo
                NumCampo = 10
                ColonnaExcel = ColonnaExcel + 1
                MyXl.Application.Cells(RigaExcel, ColonnaExcel).Value = rs4.Fields(NumCampo).Value
                ColonnaExcel = ColonnaExcel + 1
                ' Running total in column 11: the cell above plus column 10 of this row. The row
                ' above each group's first data row is its header, whose column 11 is empty, so
                ' the total restarts at every group; values 50 and 30 give 50 then 80.
                Stringa = "=R[-1]C+RC[-1]"
                MyXl.Application.Cells(RigaExcel, ColonnaExcel).Value = Stringa
                MyXl.Application.Cells(RigaExcel, ColonnaExcel).Font.Bold = True
                MyXl.Application.Cells(RigaExcel, ColonnaExcel).Interior.ColorIndex = 34
                ColonnaExcel = ColonnaExcel + 1
                ' Column 12 holds =RC[-4]/RC[-2], column 8 divided by column 10; it becomes the
                ' constant 1 when IsNt flags either the column 10 value just written or the column
                ' 8 value. Example: 220 over 200 gives 1.1.
                If Not IsNt(MyXl.Application.Cells(RigaExcel, ColonnaExcel - 2).Value) Then
                    Stringa = "=RC[-4]/RC[-2]"
                Else
                    Stringa = "1"
                End If
                If IsNt(MyXl.Application.Cells(RigaExcel, ColonnaExcel - 4).Value) Then
                    Stringa = "1"
                End If
                MyXl.Application.Cells(RigaExcel, ColonnaExcel).Value = Stringa
                MyXl.Application.Cells(RigaExcel, ColonnaExcel).Font.Bold = True
                ColonnaExcel = ColonnaExcel + 1
                ' The VAT and invoice fields are read by name, so they do not depend on their
                ' position in the query.
                MyXl.Application.Cells(RigaExcel, ColonnaExcel).Value = rs4.Fields("SezIva").Value
                ColonnaExcel = ColonnaExcel + 1
                MyXl.Application.Cells(RigaExcel, ColonnaExcel).Value = rs4.Fields("tipoiva").Value
                ColonnaExcel = ColonnaExcel + 1
                MyXl.Application.Cells(RigaExcel, ColonnaExcel).Value = rs4.Fields("NumeroFattura").Value
                ColonnaExcel = ColonnaExcel + 1
                MyXl.Application.Cells(RigaExcel, ColonnaExcel).Value = rs4.Fields("NumerofatturaAcquisto").Value
                ColonnaExcel = ColonnaExcel + 1
                MyXl.Application.Cells(RigaExcel, ColonnaExcel).Value = rs4.Fields("DataFattura").Value
                ' ColonnaExcel advances whether or not a row is found, so the account text from
                ' the next lookup always lands in the column after this one.
                rrcd5.Open("select * from partitadoppia where numerotransazione =" & .Fields("N Trans").Value & " and idsede =" & .Fields("idsede").Value, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                ColonnaExcel = ColonnaExcel + 1
                If Not rrcd5.EOF Then
                    MyXl.Application.Cells(RigaExcel, ColonnaExcel).Value = CaricaValore("progetti", "titolobreve", "id", rrcd5.Fields("idprogettorendiconto").Value)
                End If
                ' rrcd5 is closed after each use so it can be reopened for the next query and the
                ' next record; ADO raises on an Open of an already open recordset, and under the
                ' handler that Open would be skipped.
                rrcd5.Close()
                ' The second lookup follows idorigine to the partitadoppia line with that
                ' idtransazione and shows its account; the query text is stored in the shared
                ' VariabiliComuni.sql, replacing its previous value.
                VariabiliComuni.sql = "select * from partitadoppia where idtransazione =" & .Fields("idorigine").Value
                rrcd5.Open(VariabiliComuni.sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If Not rrcd5.EOF Then
                    ColonnaExcel = ColonnaExcel + 1
                    ' CaricaValore gets the column argument as the expression Contoreport + ' ' +
                    ' nomeconto, so the database builds the label; this column advances only when
                    ' a line was found, and since it is the last one nothing after it shifts.
                    MyXl.Application.Cells(RigaExcel, ColonnaExcel).Value = CaricaValore("conti", "Contoreport + ' ' + nomeconto", "idconto", rrcd5.Fields("idconto").Value)
                End If
                rrcd5.Close()
            End With
            Appoggio = 0
            rs4.MoveNext()
        Loop
        ' Closes the last group after the loop, like a group break but without the extra
        ' increment: last data row 17 and RigaInizio 13 give Distanza 4, and the total on row 18
        ' sums rows 14 to 17. With no records, RigaInizio is still 0 and the total on row 9 sums
        ' rows 1 to 8, where columns 9 and 10 hold only heading text.
        Distanza = RigaExcel - RigaInizio
        Stringa = "=SUM(R[-" & Distanza & "]C:R[-1]C)"
        RigaExcel = RigaExcel + 1
        ' The last subtotal is recorded like the others so the grand total includes it.
        RigheTotali(NumTotali) = RigaExcel
        If NumTotali < 500 Then
            NumTotali = NumTotali + 1
        End If
        MyXl.Application.Cells(RigaExcel, 6).Value = "Total"
        MyXl.Application.Cells(RigaExcel, 6).Font.Bold = True
        MyXl.Application.Cells(RigaExcel, 9).Value = Stringa
        MyXl.Application.Cells(RigaExcel, 9).Font.Bold = True
        MyXl.Application.Cells(RigaExcel, 10).Value = Stringa
        MyXl.Application.Cells(RigaExcel, 10).Font.Bold = True
        ' The grand total sits two rows below the last subtotal, leaving one blank row between
        ' them.
        RigaExcel = RigaExcel + 2
        Distanza = 2
        Stringa = "="
        ' Slot 0 is handled apart so its term has no leading plus sign; if IsNt flags it, the loop
        ' stops and the formula is left as a bare equals sign so far.
        For IndiceTot = 0 To 0
            If IsNt(RigheTotali(IndiceTot)) Then
                Exit For
            End If
            Distanza = RigaExcel - RigheTotali(IndiceTot)
            Stringa = Stringa & "(R[-" & Distanza & "]C)"
        Next IndiceTot
        ' Adds each later subtotal as a relative reference, skipping slots IsNt flags. Example:
        ' subtotals on rows 13 and 19 with the grand total on row 21 give =(R[-8]C)+(R[-2]C).
        For IndiceTot = 1 To NumTotali
            If Not IsNt(RigheTotali(IndiceTot)) Then
                Distanza = RigaExcel - RigheTotali(IndiceTot)
                Stringa = Stringa & "+(R[-" & Distanza & "]C)"
            End If
        Next IndiceTot
        MyXl.Application.Cells(RigaExcel, 6).Value = "Total"
        MyXl.Application.Cells(RigaExcel, 6).Font.Bold = True
        MyXl.Application.Cells(RigaExcel, 9).Value = Stringa
        MyXl.Application.Cells(RigaExcel, 9).Font.Bold = True
        MyXl.Application.Cells(RigaExcel, 10).Value = Stringa
        MyXl.Application.Cells(RigaExcel, 10).Font.Bold = True
        ' The grand total row gets its own fill, font colour and size 14 across columns 1 to 11.
        For Col = 1 To 11
            MyXl.Application.Cells(RigaExcel, Col).Interior.ColorIndex = 41
            MyXl.Application.Cells(RigaExcel, Col).Font.ColorIndex = 2
            MyXl.Application.Cells(RigaExcel, Col).Font.Size = 14
        Next Col
        rs4.Close()
        ' Excel is hidden while the message box asks whether to go on; answering No ends the sub
        ' with only the first sheet written and rs4 already closed.
        MyXl.Application.Visible = False
        If MsgBox(S_AskFinanceToo(), MsgBoxStyle.YesNo Or MsgBoxStyle.Question) = MsgBoxResult.No Then
            Exit Sub
        End If
        MyXl.Application.Visible = True
        ' NomeTabella is module state and names the second sheet; it reaches FocusSheet through
        ' Stringa below.
        NomeTabella = "DettaglioMovimentiPatr"
        ' All counters and group keys go back to their start values so the second sheet's grouping
        ' begins from scratch.
        IndiceTot = 0
        NumCampo = 0
        Col = 0
        RigaSuExcel = 0
        K1 = 0
        Distanza = 0
        Col = 0
        RigaInizio = 0
        Somma = 0.0#
        Contatore = 0
        ColonnaExcel = 0
        BudgetItemPrec = ""
        AppoggioI = ""
        AppoggioF = ""
        ValutaPrec = ""
        RigaExcel = 0

        ' The column order is the positional layout the loops read: 0 idprogetto, 1 Conto, 2
        ' Budget Item, 3 Data Mov, 4 Data Report, 5 N Trans, 6 Description, 7 Ref_Nr, 8 Currency,
        ' 9 Amount, 10 Converted. NomeContabilità is spliced in as the table name, and the result
        ' overwrites the module's TblInput.
        TblInput = "Select "
        TblInput = TblInput & " Conti.idprogetto,"
        TblInput = TblInput & " Conti.NomeConto As Conto,"
        TblInput = TblInput & " Conti.ContoReport As [Budget Item],"
        TblInput = TblInput & NomeContabilità & ".DataTransazione as [Data Mov],"
        TblInput = TblInput & NomeContabilità & ".DataReport as [Data Report],"
        TblInput = TblInput & NomeContabilità & ".NumeroTransazione as [N Trans],"
        TblInput = TblInput & NomeContabilità & ".Description,"
        TblInput = TblInput & NomeContabilità & ".Ref_Nr,"
        TblInput = TblInput & " valute.descrizione as Currency,"
        ' Amount is deposits minus withdrawals and Converted is DareRendiconto minus
        ' AvereRendiconto; a deposit of 100 with no withdrawal gives Amount 100.
        TblInput = TblInput & NomeContabilità & ".ImportoDepositi- " & NomeContabilità & ".ImportoPrelievi AS Amount,"
        TblInput = TblInput & NomeContabilità & ".DareRendiconto- " & NomeContabilità & ".AvereRendiconto AS [Converted],"
        TblInput = TblInput & NomeContabilità & ".SezIva,"
        TblInput = TblInput & NomeContabilità & ".TipoIva, "
        TblInput = TblInput & NomeContabilità & ".NumeroFattura,"
        TblInput = TblInput & NomeContabilità & ".NumerofatturaAcquisto, "
        TblInput = TblInput & NomeContabilità & ".DataFattura,"
        TblInput = TblInput & NomeContabilità & ".idsede "
        TblInput = TblInput & " FROM "
        TblInput = TblInput & NomeContabilità
        TblInput = TblInput & " INNER JOIN Conti "
        TblInput = TblInput & " ON Conti.IdConto= " & NomeContabilità & ".IDConto"
        TblInput = TblInput & " INNER JOIN valute "
        TblInput = TblInput & " ON valute.Id= " & NomeContabilità & ".IDValuta"
        ' Rows on accounts whose idmastro is 4 are left out of this part only; the contact query
        ' below has no such filter.
        TblInput = TblInput & " WHERE not conti.idmastro = 4 and "
        TblInput = TblInput & " ( " & NomeContabilità & ".DataReport"
        TblInput = TblInput & " Between "
        ' Dates are written as year-month-day without zero padding and read by CONVERT style 102;
        ' month 3 and day 5 are written as 3 and 5, not 03 and 05.
        TblInput = TblInput & " CONVERT(DATETIME, '" & Year(DataInizio) & "-" & Month(DataInizio) & "-" & Day(DataInizio) & "', 102)"
        TblInput = TblInput & " And"
        TblInput = TblInput & " CONVERT(DATETIME, '" & Year(DataFine) & "-" & Month(DataFine) & "-" & Day(DataFine) & "', 102)"
        TblInput = TblInput & " )"
        TblInput = TblInput & " And"
        TblInput = TblInput & " (("
        TblInput = TblInput & " " & NomeContabilità & ".IdProgettorendiconto)=" & Id_Progetto
        TblInput = TblInput & " )"
        TblInput = TblInput & " And"
        ' Keeps only rows whose Idcontatto is not positive. Under SQL's three-valued logic a NULL
        ' Idcontatto makes both this test and the Idcontatto>0 test of the contact query unknown,
        ' so such rows appear in neither part.
        TblInput = TblInput & " not ("
        TblInput = TblInput & " " & NomeContabilità & ".Idcontatto>0"
        TblInput = TblInput & " )"
        ' A movement is dropped when any line of the same transaction and site sits on the opening
        ' account or either closing account returned by Id_contoApertura, Id_contoChiusuraP and
        ' Id_contoChiusuraE, so whole opening and closing entries stay out.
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
        ' The sort keeps each budget item together and, inside it, each currency together; the
        ' loop below starts a new group on any change of either, so a different order would split
        ' groups and repeat headers.
        TblInput = TblInput & " ORDER BY"
        TblInput = TblInput & " conti.idprogetto desc, Conti.ContoReport,"
        TblInput = TblInput & " valute.descrizione,"
        TblInput = TblInput & NomeContabilità & ".DataReport,"
        TblInput = TblInput & NomeContabilità & ".NumeroTransazione,"
        TblInput = TblInput & NomeContabilità & ".idsede,"
        TblInput = TblInput & NomeContabilità & ".Ref_Nr,"
        TblInput = TblInput & NomeContabilità & ".Description"

        MyXl.Application.Visible = True
        ' FocusSheet receives the name through the ByRef Stringa, which is later overwritten with
        ' formulas again.
        Stringa = NomeTabella
        FocusSheet(Stringa)
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()

        With MyXl.Application.Selection.Font
            .NAME = ("Times New Roman")

            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = XlUnderlineStyle.xlUnderlineStyleNone
        End With

        With MyXl.Application.Selection.Font
            .NAME = ("Times New Roman")
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = XlUnderlineStyle.xlUnderlineStyleNone
        End With

        Somma = 0.0#
        NumCampo = 0

        ' The second sheet gets the same project header as the first, read again from progetti.
        tblinput1 = "Select * from progetti where id = " & Id_Progetto
        rrcd0.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        rrcd0.MoveFirst()
        NumeroProgetto = rrcd0.Fields("number").Value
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
            MyXl.Application.Cells(5, 8).Value = "Reporting period: From " & My.Forms.Gestione_BudgetReportAndSAL.DataInizio.Text & " to " & My.Forms.Gestione_BudgetReportAndSAL.DataFine.Text
        End If
        If IsLd("Gestione_BudgetReportAndSALExtra") Then
            MyXl.Application.Cells(5, 8).Value = "Reporting period: From " & My.Forms.Gestione_BudgetReportAndSALExtra.DataInizio.Text & " to " & My.Forms.Gestione_BudgetReportAndSALExtra.DataFine.Text
        End If
        If Not IsNt(N_revisione) Then
            MyXl.Application.Cells(6, 2).Value = "Revision of Budget Nr. " & N_revisione
        End If
        rrcd0.Close()

        ' A fresh recordset for the second query; setting the handler again keeps the same
        ' resume-next behaviour in force.
        rs4 = New ADODB.Recordset
        On Error GoTo ErrGestione

        With rs4
            .ActiveConnection = cn
            .CursorType = ADODB.CursorTypeEnum.adOpenKeyset
            .LockType = ADODB.LockTypeEnum.adLockPessimistic
            .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            .Open(TblInput)
        End With
        If rs4.State = ADODB.ObjectStateEnum.adStateClosed Then Exit Sub

        ColonnaExcel = 0
        For NumCampo = 1 To 9
            ColonnaExcel = ColonnaExcel + 1
            MyXl.Application.Cells(7, ColonnaExcel).Font.Bold = True
            MyXl.Application.Cells(7, ColonnaExcel).Value = rs4.Fields(NumCampo).Name
        Next NumCampo
        MyXl.Application.Cells(7, ColonnaExcel).Font.Bold = True
        NumCampo = 10
        ColonnaExcel = ColonnaExcel + 1
        MyXl.Application.Cells(7, ColonnaExcel).Font.Bold = True
        MyXl.Application.Cells(7, ColonnaExcel).Value = rs4.Fields(NumCampo).Name
        ColonnaExcel = ColonnaExcel + 1
        MyXl.Application.Cells(7, ColonnaExcel).Font.Bold = True
        MyXl.Application.Cells(7, ColonnaExcel).Value = "Progr. in " & CaricaValore("valute", "descrizione", "id", Id_Valuta)
        ColonnaExcel = ColonnaExcel + 1
        MyXl.Application.Cells(7, ColonnaExcel).Font.Bold = True
        MyXl.Application.Cells(7, ColonnaExcel).Value = "Exchange Rate"
        ColonnaExcel = ColonnaExcel + 1
        MyXl.Application.Cells(7, ColonnaExcel).Font.Bold = True
        MyXl.Application.Cells(7, ColonnaExcel).Value = "Sez.Iva"
        ColonnaExcel = ColonnaExcel + 1
        MyXl.Application.Cells(7, ColonnaExcel).Font.Bold = True
        MyXl.Application.Cells(7, ColonnaExcel).Value = "Tipo"
        ColonnaExcel = ColonnaExcel + 1
        MyXl.Application.Cells(7, ColonnaExcel).Font.Bold = True
        MyXl.Application.Cells(7, ColonnaExcel).Value = "Prot."
        ColonnaExcel = ColonnaExcel + 1
        MyXl.Application.Cells(7, ColonnaExcel).Font.Bold = True
        MyXl.Application.Cells(7, ColonnaExcel).Value = "Nr. Fattura"
        ColonnaExcel = ColonnaExcel + 1
        MyXl.Application.Cells(7, ColonnaExcel).Font.Bold = True
        MyXl.Application.Cells(7, ColonnaExcel).Value = "Data Fatt."
        ColonnaExcel = ColonnaExcel + 1
        MyXl.Application.Cells(7, ColonnaExcel).Font.Bold = True
        MyXl.Application.Cells(7, ColonnaExcel).Value = "Origine"
        ' Column 11's heading is replaced by the bare currency description, dropping the Progr. in
        ' prefix written just above.
        MyXl.Application.Cells(7, 11).Font.Bold = True
        MyXl.Application.Cells(7, 11).Value = CaricaValore("valute", "descrizione", "id", Id_Valuta)
        MyXl.Application.Cells(5, 7).Font.Bold = True
        MyXl.Application.Cells(5, 7).Value = "Currency : " & CaricaValore("valute", "descrizione", "id", Id_Valuta)

        ColonnaExcel = 0
        RigaExcel = 8
        NumTotali = 0
        ' Clears every subtotal slot and the count, so nothing from the first sheet carries into
        ' this one.
        For IndiceTot = 0 To 500
            RigheTotali(IndiceTot) = 0
        Next IndiceTot

        Do While Not rs4.EOF
            With rs4
                RigaExcel = RigaExcel + 1
                ' The budget item break also records the new currency, so the currency test below
                ' can only fire between rows of the same budget item.
                If Not IsNt(BudgetItemPrec) And BudgetItemPrec <> rs4.Fields(2).Value Then
                    Distanza = RigaExcel - RigaInizio
                    Stringa = "=SUM(R[-" & Distanza & "]C:R[-1]C)"
                    RigaExcel = RigaExcel + 1
                    RigheTotali(NumTotali) = RigaExcel
                    If NumTotali < 500 Then
                        NumTotali = NumTotali + 1
                    End If
                    MyXl.Application.Cells(RigaExcel, 6).Value = "Total"
                    MyXl.Application.Cells(RigaExcel, 6).Font.Bold = True
                    MyXl.Application.Cells(RigaExcel, 9).Value = Stringa
                    MyXl.Application.Cells(RigaExcel, 9).Font.Bold = True
                    MyXl.Application.Cells(RigaExcel, 10).Value = Stringa
                    MyXl.Application.Cells(RigaExcel, 10).Font.Bold = True
                    RigaInizio = RigaExcel
                    RigaExcel = RigaExcel + 2
                    For NumCampo = 1 To 11
                        MyXl.Application.Cells(RigaExcel, NumCampo).Select()
                        MyXl.Application.Cells(RigaExcel, NumCampo).Font.Bold = True
                        With MyXl.Application.Selection.Font
                            .NAME = "Times New Roman"
                            .Size = 12
                        End With
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 33
                        End With
                    Next NumCampo
                    MyXl.Application.Cells(RigaExcel, 1).Select()
                    MyXl.Application.ActiveWindow.SelectedSheets.HPageBreaks.Add(MyXl.Application.ActiveCell)
                    BudgetItemPrec = rs4.Fields(2).Value
                    ValutaPrec = rs4.Fields("Currency").Value
                    MyXl.Application.Cells(RigaExcel, 1).Value = rs4.Fields(1).Value
                    MyXl.Application.Cells(RigaExcel, 1).Font.Bold = True
                    MyXl.Application.Cells(RigaExcel, 5).Value = "Budget Item"
                    MyXl.Application.Cells(RigaExcel, 5).Font.Bold = True
                    MyXl.Application.Cells(RigaExcel, 6).Value = rs4.Fields(1).Value & " " & rs4.Fields(0).Value
                    MyXl.Application.Cells(RigaExcel, 6).Font.Bold = True
                    RigaExcel = RigaExcel + 1
                End If
                ' First-record branch as on the first sheet, which also starts the currency
                ' tracking.
                If IsNt(BudgetItemPrec) Then
                    RigaInizio = 8
                    RigaExcel = 9
                    For NumCampo = 1 To 11
                        MyXl.Application.Cells(RigaExcel, NumCampo).Select()
                        MyXl.Application.Cells(RigaExcel, NumCampo).Font.Bold = True
                        With MyXl.Application.Selection.Font
                            .NAME = "Times New Roman"
                            .Size = 12
                        End With
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 33
                        End With
                    Next NumCampo
                    BudgetItemPrec = rs4.Fields(2).Value
                    ValutaPrec = rs4.Fields("Currency").Value
                    MyXl.Application.Cells(RigaExcel, 1).Value = rs4.Fields(1).Value
                    MyXl.Application.Cells(RigaExcel, 1).Font.Bold = True
                    MyXl.Application.Cells(RigaExcel, 5).Value = "Budget Item"
                    MyXl.Application.Cells(RigaExcel, 5).Font.Bold = True
                    MyXl.Application.Cells(RigaExcel, 6).Value = rs4.Fields(1).Value & " " & rs4.Fields(0).Value
                    MyXl.Application.Cells(RigaExcel, 6).Font.Bold = True
                    RigaExcel = RigaExcel + 1
                End If
                ' A currency change inside a budget item closes the group with a subtotal and
                ' opens a new header row with its own page break; the header shows the same budget
                ' item labels as before, and the currency appears only in column 8 of the data
                ' rows.
                If Not IsNt(ValutaPrec) And ValutaPrec <> rs4.Fields("Currency").Value Then
                    Distanza = RigaExcel - RigaInizio
                    ' Same subtotal arithmetic as the budget item break: the sum runs from the row
                    ' after RigaInizio down to the blank row above the total.
                    Stringa = "=SUM(R[-" & Distanza & "]C:R[-1]C)"
                    RigaExcel = RigaExcel + 1
                    RigheTotali(NumTotali) = RigaExcel
                    If NumTotali < 500 Then
                        NumTotali = NumTotali + 1
                    End If
                    MyXl.Application.Cells(RigaExcel, 6).Value = "Total"
                    MyXl.Application.Cells(RigaExcel, 6).Font.Bold = True
                    MyXl.Application.Cells(RigaExcel, 9).Value = Stringa
                    MyXl.Application.Cells(RigaExcel, 9).Font.Bold = True
                    MyXl.Application.Cells(RigaExcel, 10).Value = Stringa
                    MyXl.Application.Cells(RigaExcel, 10).Font.Bold = True
                    RigaInizio = RigaExcel
                    RigaExcel = RigaExcel + 2
                    For NumCampo = 1 To 11
                        MyXl.Application.Cells(RigaExcel, NumCampo).Select()
                        MyXl.Application.Cells(RigaExcel, NumCampo).Font.Bold = True
                        With MyXl.Application.Selection.Font
                            .NAME = "Times New Roman"
                            .Size = 12
                        End With
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 33
                        End With
                    Next NumCampo
                    MyXl.Application.Cells(RigaExcel, 1).Select()
                    MyXl.Application.ActiveWindow.SelectedSheets.HPageBreaks.Add(MyXl.Application.ActiveCell)
                    BudgetItemPrec = rs4.Fields(2).Value
                    ValutaPrec = rs4.Fields("Currency").Value
                    MyXl.Application.Cells(RigaExcel, 1).Value = rs4.Fields(1).Value
                    MyXl.Application.Cells(RigaExcel, 1).Font.Bold = True
                    MyXl.Application.Cells(RigaExcel, 5).Value = "Budget Item"
                    MyXl.Application.Cells(RigaExcel, 5).Font.Bold = True
                    MyXl.Application.Cells(RigaExcel, 6).Value = rs4.Fields(1).Value & " " & rs4.Fields(0).Value
                    MyXl.Application.Cells(RigaExcel, 6).Font.Bold = True
                    RigaExcel = RigaExcel + 1
                End If
                MyXl.Application.Cells(RigaExcel, 1).Select()
                MyXl.Application.Cells(RigaExcel, 1).Select()
                ColonnaExcel = 0
                For NumCampo = 1 To 9
                    ColonnaExcel = ColonnaExcel + 1
                    MyXl.Application.Cells(RigaExcel, ColonnaExcel).Value = rs4.Fields(NumCampo).Value
                Next NumCampo
                NumCampo = 10
                ColonnaExcel = ColonnaExcel + 1
                MyXl.Application.Cells(RigaExcel, ColonnaExcel).Value = rs4.Fields(NumCampo).Value
                ColonnaExcel = ColonnaExcel + 1
                ' Running total of Converted in column 11, restarting at each header row as on the
                ' first sheet.
                Stringa = "=R[-1]C+RC[-1]"
                MyXl.Application.Cells(RigaExcel, ColonnaExcel).Value = Stringa
                MyXl.Application.Cells(RigaExcel, ColonnaExcel).Font.Bold = True
                MyXl.Application.Cells(RigaExcel, ColonnaExcel).Interior.ColorIndex = 34
                ColonnaExcel = ColonnaExcel + 1
                ' Column 12 is Amount in column 9 divided by Converted in column 10, or the
                ' constant 1 when IsNt flags either value. Example: Amount 110 and Converted 100
                ' give 1.1.
                If Not IsNt(MyXl.Application.Cells(RigaExcel, ColonnaExcel - 2).Value) Then
                    Stringa = "=RC[-3]/RC[-2]"
                Else
                    Stringa = "1"
                End If
                If IsNt(MyXl.Application.Cells(RigaExcel, ColonnaExcel - 3).Value) Then
                    Stringa = "1"
                End If
                MyXl.Application.Cells(RigaExcel, ColonnaExcel).Value = Stringa
                MyXl.Application.Cells(RigaExcel, ColonnaExcel).Font.Bold = True
                ColonnaExcel = ColonnaExcel + 1
                MyXl.Application.Cells(RigaExcel, ColonnaExcel).Value = rs4.Fields("SezIva").Value
                ColonnaExcel = ColonnaExcel + 1
                MyXl.Application.Cells(RigaExcel, ColonnaExcel).Value = rs4.Fields("tipoiva").Value
                ColonnaExcel = ColonnaExcel + 1
                MyXl.Application.Cells(RigaExcel, ColonnaExcel).Value = rs4.Fields("NumeroFattura").Value
                ColonnaExcel = ColonnaExcel + 1
                MyXl.Application.Cells(RigaExcel, ColonnaExcel).Value = rs4.Fields("NumerofatturaAcquisto").Value
                ColonnaExcel = ColonnaExcel + 1
                MyXl.Application.Cells(RigaExcel, ColonnaExcel).Value = rs4.Fields("DataFattura").Value
                ' Unlike the first sheet, the column advances only when a line is found, and there
                ' is no idorigine lookup here.
                rrcd5.Open("select * from partitadoppia where numerotransazione =" & .Fields("N Trans").Value & " and idsede =" & .Fields("idsede").Value, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If Not rrcd5.EOF Then
                    ColonnaExcel = ColonnaExcel + 1
                    MyXl.Application.Cells(RigaExcel, ColonnaExcel).Value = CaricaValore("progetti", "titolobreve", "id", rrcd5.Fields("idprogettorendiconto").Value)
                End If
                rrcd5.Close()
            End With
            Appoggio = 0
            rs4.MoveNext()
        Loop
        ' Closes the last group of this part. No grand total follows for it: the subtotal rows
        ' collected here are cleared below before the contact query runs.
        Distanza = RigaExcel - RigaInizio
        Stringa = "=SUM(R[-" & Distanza & "]C:R[-1]C)"
        RigaExcel = RigaExcel + 1
        RigheTotali(NumTotali) = RigaExcel
        If NumTotali < 500 Then
            NumTotali = NumTotali + 1
        End If
        MyXl.Application.Cells(RigaExcel, 6).Value = "Total"
        MyXl.Application.Cells(RigaExcel, 6).Font.Bold = True
        MyXl.Application.Cells(RigaExcel, 9).Value = Stringa
        MyXl.Application.Cells(RigaExcel, 9).Font.Bold = True
        MyXl.Application.Cells(RigaExcel, 10).Value = Stringa
        MyXl.Application.Cells(RigaExcel, 10).Font.Bold = True
        ' rs4 is closed before being reused for the contact query.
        rs4.Close()
        ' The counter and the slots are reset, so the grand total below picks up only the contact
        ' subtotals.
        NumTotali = 0
        For IndiceTot = 0 To 500
            RigheTotali(IndiceTot) = 0
        Next IndiceTot

        ' Same columns as the second query, but field 1 is the company name from contatti instead
        ' of the account name, and only rows with a positive Idcontatto are kept.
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
        ' A left join: a positive Idcontatto with no contatti row still comes through, with a NULL
        ' company name in field 1.
        TblInput = TblInput & " left join contatti on contatti.idcontatto =  " & NomeContabilità & ".idcontatto"
        TblInput = TblInput & " INNER JOIN valute "
        TblInput = TblInput & " ON valute.Id= " & NomeContabilità & ".IDValuta"
        TblInput = TblInput & " WHERE"
        TblInput = TblInput & " ( " & NomeContabilità & ".DataReport"
        TblInput = TblInput & " Between "
        TblInput = TblInput & " CONVERT(DATETIME, '" & Year(DataInizio) & "-" & Month(DataInizio) & "-" & Day(DataInizio) & "', 102)"
        TblInput = TblInput & " And"
        TblInput = TblInput & " CONVERT(DATETIME, '" & Year(DataFine) & "-" & Month(DataFine) & "-" & Day(DataFine) & "', 102)"
        TblInput = TblInput & " )"
        TblInput = TblInput & " And"
        TblInput = TblInput & " (("
        TblInput = TblInput & " " & NomeContabilità & ".IdProgettorendiconto)=" & Id_Progetto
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
        TblInput = TblInput & " b.idconto = " & Id_contoChiusuraE()
        TblInput = TblInput & " or"
        TblInput = TblInput & " b.idconto = " & Id_contoChiusuraP()
        TblInput = TblInput & " )))"
        TblInput = TblInput & " ORDER BY"
        ' Rows are sorted by company name inside each budget item; the loop below starts groups on
        ' field 1, the company name, only.
        TblInput = TblInput & " conti.idprogetto desc, Conti.ContoReport,contatti.nomesocietà,"
        TblInput = TblInput & " " & NomeContabilità & ".DataReport,"
        TblInput = TblInput & " " & NomeContabilità & ".NumeroTransazione,"
        TblInput = TblInput & " " & NomeContabilità & ".idsede,"
        TblInput = TblInput & " " & NomeContabilità & ".Description,"
        TblInput = TblInput & " valute.descrizione"
        ' Emptied so the first-record branch runs for the contact rows.
        BudgetItemPrec = ""
        ' rs4 was closed above and is reopened here with the query, connection and cursor settings
        ' passed to Open.
        rs4.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rs4.State = ADODB.ObjectStateEnum.adStateClosed Then Exit Sub

        Do While Not rs4.EOF
            With rs4
                RigaExcel = RigaExcel + 1
                ' Group break on field 1. Subtotals here go in columns 9 and 11, the Amount and
                ' Converted columns of this layout.
                If Not IsNt(BudgetItemPrec) And BudgetItemPrec <> rs4.Fields(1).Value Then
                    Distanza = RigaExcel - RigaInizio
                    Stringa = "=SUM(R[-" & Distanza & "]C:R[-1]C)"
                    RigaExcel = RigaExcel + 1
                    RigheTotali(NumTotali) = RigaExcel
                    If NumTotali < 500 Then
                        NumTotali = NumTotali + 1
                    End If
                    MyXl.Application.Cells(RigaExcel, 6).Value = "Total"
                    MyXl.Application.Cells(RigaExcel, 6).Font.Bold = True
                    MyXl.Application.Cells(RigaExcel, 9).Value = Stringa
                    MyXl.Application.Cells(RigaExcel, 9).Font.Bold = True
                    MyXl.Application.Cells(RigaExcel, 11).Value = Stringa
                    MyXl.Application.Cells(RigaExcel, 11).Font.Bold = True
                    RigaInizio = RigaExcel
                    RigaExcel = RigaExcel + 2
                    For NumCampo = 1 To 11
                        MyXl.Application.Cells(RigaExcel, NumCampo).Select()
                        MyXl.Application.Cells(RigaExcel, NumCampo).Font.Bold = True
                        With MyXl.Application.Selection.Font
                            .NAME = "Times New Roman"
                            .Size = 12
                        End With
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 33
                        End With
                    Next NumCampo
                    MyXl.Application.Cells(RigaExcel, 1).Select()
                    MyXl.Application.ActiveWindow.SelectedSheets.HPageBreaks.Add(MyXl.Application.ActiveCell)
                    BudgetItemPrec = rs4.Fields(1).Value
                    MyXl.Application.Cells(RigaExcel, 1).Value = rs4.Fields(1).Value
                    MyXl.Application.Cells(RigaExcel, 1).Font.Bold = True
                    MyXl.Application.Cells(RigaExcel, 5).Value = "Budget Item"
                    MyXl.Application.Cells(RigaExcel, 5).Font.Bold = True
                    MyXl.Application.Cells(RigaExcel, 6).Value = rs4.Fields(1).Value & " " & rs4.Fields(0).Value
                    MyXl.Application.Cells(RigaExcel, 6).Font.Bold = True
                    RigaExcel = RigaExcel + 1
                End If
                ' The first contact group starts below the previous part: if its final subtotal is
                ' on row T, the loop moved the cursor to T+1 and this branch puts the header and
                ' RigaInizio on T+2, so the first subtotal sums from T+3.
                If IsNt(BudgetItemPrec) Then
                    RigaInizio = RigaExcel + 1
                    RigaExcel = RigaExcel + 1
                    For NumCampo = 1 To 11
                        MyXl.Application.Cells(RigaExcel, NumCampo).Select()
                        MyXl.Application.Cells(RigaExcel, NumCampo).Font.Bold = True
                        With MyXl.Application.Selection.Font
                            .NAME = "Times New Roman"
                            .Size = 12
                        End With
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 33
                        End With
                    Next NumCampo
                    BudgetItemPrec = rs4.Fields(1).Value
                    MyXl.Application.Cells(RigaExcel, 1).Value = rs4.Fields(1).Value
                    MyXl.Application.Cells(RigaExcel, 1).Font.Bold = True
                    MyXl.Application.Cells(RigaExcel, 5).Value = "Budget Item"
                    MyXl.Application.Cells(RigaExcel, 5).Font.Bold = True
                    MyXl.Application.Cells(RigaExcel, 6).Value = rs4.Fields(1).Value & " " & rs4.Fields(0).Value
                    MyXl.Application.Cells(RigaExcel, 6).Font.Bold = True
                    RigaExcel = RigaExcel + 1
                End If
                MyXl.Application.Cells(RigaExcel, 1).Select()
                ColonnaExcel = 0
                ' This part uses its own layout: fields 1 to 8 in columns 1 to 8, Amount in 9 with
                ' its running total in 10, Converted in 11 with its running total in 12, the ratio
                ' in 13 and the VAT and invoice fields in 14 to 18. The row 7 headings are not
                ' rewritten for it.
                For NumCampo = 1 To 8
                    ColonnaExcel = ColonnaExcel + 1
                    MyXl.Application.Cells(RigaExcel, ColonnaExcel).Value = rs4.Fields(NumCampo).Value
                Next NumCampo
                ColonnaExcel = ColonnaExcel + 1
                MyXl.Application.Cells(RigaExcel, ColonnaExcel).Value = rs4.Fields("Amount").Value
                ColonnaExcel = ColonnaExcel + 1
                MyXl.Application.Cells(RigaExcel, ColonnaExcel).Font.Bold = True
                MyXl.Application.Cells(RigaExcel, ColonnaExcel).Interior.ColorIndex = 34
                Stringa = "=R[-1]C+RC[-1]"
                MyXl.Application.Cells(RigaExcel, ColonnaExcel).Value = Stringa
                NumCampo = 10
                ColonnaExcel = ColonnaExcel + 1
                ' Field 10, Converted, goes in column 11, one column to the right of where the
                ' second sheet puts it.
                MyXl.Application.Cells(RigaExcel, ColonnaExcel).Value = rs4.Fields(NumCampo).Value
                ColonnaExcel = ColonnaExcel + 1
                Stringa = "=R[-1]C+RC[-1]"
                MyXl.Application.Cells(RigaExcel, ColonnaExcel).Value = Stringa
                MyXl.Application.Cells(RigaExcel, ColonnaExcel).Font.Bold = True
                MyXl.Application.Cells(RigaExcel, ColonnaExcel).Interior.ColorIndex = 34
                ColonnaExcel = ColonnaExcel + 1
                ' Column 13 holds =RC[-4]/RC[-2], Amount in column 9 over Converted in column 11,
                ' or 1 when IsNt flags column 11 or column 10, the Amount running total.
                If Not IsNt(MyXl.Application.Cells(RigaExcel, ColonnaExcel - 2).Value) Then
                    Stringa = "=RC[-4]/RC[-2]"
                Else
                    Stringa = "1"
                End If
                If IsNt(MyXl.Application.Cells(RigaExcel, ColonnaExcel - 3).Value) Then
                    Stringa = "1"
                End If
                MyXl.Application.Cells(RigaExcel, ColonnaExcel).Value = Stringa
                MyXl.Application.Cells(RigaExcel, ColonnaExcel).Font.Bold = True
                ColonnaExcel = ColonnaExcel + 1
                MyXl.Application.Cells(RigaExcel, ColonnaExcel).Value = rs4.Fields("SezIva").Value
                ColonnaExcel = ColonnaExcel + 1
                MyXl.Application.Cells(RigaExcel, ColonnaExcel).Value = rs4.Fields("tipoiva").Value
                ColonnaExcel = ColonnaExcel + 1
                MyXl.Application.Cells(RigaExcel, ColonnaExcel).Value = rs4.Fields("NumeroFattura").Value
                ColonnaExcel = ColonnaExcel + 1
                MyXl.Application.Cells(RigaExcel, ColonnaExcel).Value = rs4.Fields("NumerofatturaAcquisto").Value
                ColonnaExcel = ColonnaExcel + 1
                MyXl.Application.Cells(RigaExcel, ColonnaExcel).Value = rs4.Fields("DataFattura").Value
            End With
            Appoggio = 0
            rs4.MoveNext()
        Loop
        ' Final contact subtotal, written in columns 9 and 11 like the others in this part.
        Distanza = RigaExcel - RigaInizio
        Stringa = "=SUM(R[-" & Distanza & "]C:R[-1]C)"
        RigaExcel = RigaExcel + 1
        RigheTotali(NumTotali) = RigaExcel
        If NumTotali < 500 Then
            NumTotali = NumTotali + 1
        End If
        MyXl.Application.Cells(RigaExcel, 6).Value = "Total"
        MyXl.Application.Cells(RigaExcel, 6).Font.Bold = True
        MyXl.Application.Cells(RigaExcel, 9).Value = Stringa
        MyXl.Application.Cells(RigaExcel, 9).Font.Bold = True
        MyXl.Application.Cells(RigaExcel, 11).Value = Stringa
        MyXl.Application.Cells(RigaExcel, 11).Font.Bold = True
        ' Grand total of the contact subtotals only, two rows below the last one, built the same
        ' way as on the first sheet and written in columns 9 and 11.
        RigaExcel = RigaExcel + 2
        Distanza = 2
        Stringa = "="
        For IndiceTot = 0 To 0
            If IsNt(RigheTotali(IndiceTot)) Then
                Exit For
            End If
            Distanza = RigaExcel - RigheTotali(IndiceTot)
            Stringa = Stringa & "(R[-" & Distanza & "]C)"
        Next IndiceTot
        For IndiceTot = 1 To NumTotali
            If Not IsNt(RigheTotali(IndiceTot)) Then
                Distanza = RigaExcel - RigheTotali(IndiceTot)
                Stringa = Stringa & "+(R[-" & Distanza & "]C)"
            End If
        Next IndiceTot
        MyXl.Application.Cells(RigaExcel, 6).Value = "Total"
        MyXl.Application.Cells(RigaExcel, 6).Font.Bold = True
        MyXl.Application.Cells(RigaExcel, 9).Value = Stringa
        MyXl.Application.Cells(RigaExcel, 9).Font.Bold = True
        MyXl.Application.Cells(RigaExcel, 11).Value = Stringa
        MyXl.Application.Cells(RigaExcel, 11).Font.Bold = True
        For Col = 1 To 11
            MyXl.Application.Cells(RigaExcel, Col).Interior.ColorIndex = 41
            MyXl.Application.Cells(RigaExcel, Col).Font.ColorIndex = 2
            MyXl.Application.Cells(RigaExcel, Col).Font.Size = 14
        Next Col
        rs4.Close()
        ' Keeps normal flow from falling into the handler label below.
        Exit Sub
ErrGestione:
        Resume Next
    End Sub
End Module
