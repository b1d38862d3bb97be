' Builds a budget-against-expenses report on an Excel sheet from a project record and an ADO
' recordset of budget lines. Crea_Excel_ReportUe first writes a label block and two heading rows,
' whose width grows by four columns per currency. It then walks rrcd30 line by line, writing
' values and formulas into row z, and calls the Intestazione_*Eu and Totali_*_Eu helpers whenever
' the ContoReport code changes at one of up to three prefix levels. The routine and those helpers
' share module state: the current row z, the open group prefixes memoria_a/b/c, the group start
' rows Riga_Inizio*, and arrayRighe with its count rr, which the closing grand-total formula reads
' and then clears. Any error after the handler is armed shows a message and closes both
' recordsets.
Imports ADODB
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Reflection
Partial Module Per_ExcelBudget_Selezione4
    ''' <summary>
    ''' Stringa names the sheet given to FocusSheet, but it is ByRef and reused below as the formula
    ''' buffer, so the caller's variable ends up holding the last formula text. DateArray is read at
    ''' 17, 18, 19, 11 + N_revisione, N_Interim - 2 and N_Interim - 1. ArrValuta holds N_valute
    ''' currency ids.
    ''' </summary>
    Public Sub Crea_Excel_ReportUe(ByRef Stringa As String, ByRef N_revisione As Integer,
                               ByRef N_Interim As Integer, ByRef DateArray() As Date,
                               ByRef N_valute As Integer, ByRef ArrValuta() As Double)

        Dim Inizio As Integer


        Azzera()
        Inizio = 6
        Per_ExcelBudget.Colonne1 = 4

        MyXl.Application.Visible = True

        FocusSheet(Stringa)

        ' Every cell is selected so that the font settings below reach the whole sheet rather than
        ' one cell.
        MyXl.Application.Cells.Select()


        xlSheet.Range("A1").Activate()
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = XlUnderlineStyle.xlUnderlineStyleNone
        End With
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = XlUnderlineStyle.xlUnderlineStyleNone
        End With
        'Filling table

        On Error GoTo lblerrori

        ' Errors from here on jump to lblerrori. The client-side keyset cursor on rrcd30 allows
        ' the rewind with MoveFirst after the level scan further down.
        rrcd30.let_ActiveConnection(cn)
        rrcd30.CursorType = ADODB.CursorTypeEnum.adOpenKeyset
        rrcd30.LockType = ADODB.LockTypeEnum.adLockPessimistic
        rrcd30.CursorLocation = ADODB.CursorLocationEnum.adUseClient

        ' Field order matters: per-currency values are later read by ordinal, three per currency
        ' starting at ordinal 9, so the source in TblInput has to lay its fields out that way.
        rrcd30.Open(TblInput)

        ' Only the project row is read here, to fill the labels in rows 1 to 6. MoveFirst on an
        ' empty result raises an ADO error, which the handler catches.
        tblinput1 = "Select * from progetti where id = " & Id_Progetto
        rrcd0.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        rrcd0.MoveFirst()
        numero = CStr(rrcd0.Fields("Number").Value)
        ' Each label and its value are written only when the field is not null, so a missing value
        ' leaves both cells empty. Underscores in the project number are shown as spaces.
        If IsNt(rrcd0.Fields("projectlocation").Value) = False Then
            MyXl.Application.Cells(1, 2).Value = "Project Location :"
            MyXl.Application.Cells(1, 3).Value = rrcd0.Fields("projectlocation").Value
        End If
        If IsNt(rrcd0.Fields("kindofproject").Value) = False Then
            MyXl.Application.Cells(2, 2).Value = "Kind of Project"
            MyXl.Application.Cells(2, 3).Value = rrcd0.Fields("kindofproject").Value
        End If
        If IsNt(rrcd0.Fields("Number").Value) = False Then
            MyXl.Application.Cells(4, 2).Value = "Project Number:"
            MyXl.Application.Cells(4, 3).Value = Replace(rrcd0.Fields("Number").Value, "_", " ")
        End If

        MyXl.Application.Cells(5, 2).Value = "Project Duration: From " & DateArray(17) & " to " & DateArray(18)
        ' The extension note appears only when DateArray(19) differs from the end date
        ' DateArray(18).
        If DateArray(18) <> DateArray(19) Then
            MyXl.Application.Cells(5, 6).Value = "Extention to  " & DateArray(19)
        End If
        ' The default reporting period ends at DateArray(N_Interim - 1). N_Interim must be at
        ' least 2 for the previous-period date read further down; otherwise that index leaves the
        ' array and the error handler takes over.
        MyXl.Application.Cells(5, 9).Value = "Reporting period: From " & DateArray(17) & " to " & DateArray(N_Interim - 1)
        If IsLd("gestione_budgettabun") = True Then
        End If
        ' When either named form is loaded, its date fields replace this label. The checks run in
        ' order, so if both forms are loaded the second one's dates remain.
        If IsLd("Gestione_BudgetReportAndSAL") = True Then
            MyXl.Application.Cells(5, 9).Value = "Reporting period: From " & Gestione_BudgetReportAndSAL.DataInizio.Text & " to " & Gestione_BudgetReportAndSAL.DataFine.Text
        End If
        If IsLd("Gestione_BudgetReportAndSALExtra") = True Then
            MyXl.Application.Cells(5, 9).Value = "Reporting period: From " & Gestione_BudgetReportAndSALExtra.DataInizio.Text & " to " & Gestione_BudgetReportAndSALExtra.DataFine.Text
        End If
        If IsNt(N_revisione) = False Then
            MyXl.Application.Cells(6, 2).Value = "Revision of Budget Nr. " & N_revisione
        End If

        rrcd0.Close()

        MyXl.Application.Cells(5, 7).Font.Bold = True
        ' The report currency label is looked up through CaricaValore in the valute table by
        ' Id_Valuta.
        MyXl.Application.Cells(5, 7).Value = "Currency : " & CaricaValore("valute", "descrizione", "id", Id_Valuta)
        ' Heading layout by column: 1 Category, 2 Budget Item, 3 Description, 4 First Budget
        ' Approved, 5 Revision, 6 Budget, 7 Budget Previous Periods, 8 Expenses Previous Periods,
        ' 9 Balance, 10 %, 11 Budget Current Period. Four columns per currency follow, then ten
        ' summary columns ending at 21 + 4 × N_valute.
        Col = 0
        Col = Col + 1
        MyXl.Application.Cells(7, Col).Font.Bold = True
        MyXl.Application.Cells(7, Col).Value = "Category"
        Col = Col + 1
        MyXl.Application.Cells(7, Col).Value = "Budget Item"
        Col = Col + 1
        MyXl.Application.Cells(7, Col).Value = "Description "
        Col = Col + 1
        MyXl.Application.Cells(7, Col).Value = "First Budget Approved "
        ' Row 6 holds dates above some heading cells; the start date goes over First Budget
        ' Approved, whose column is kept in arrayColonne(0).
        MyXl.Application.Cells(6, Col).Value = DateArray(17)
        arrayColonne(0) = Col
        Col = Col + 1
        MyXl.Application.Cells(7, Col).Font.Bold = True
        MyXl.Application.Cells(6, Col).Font.Bold = True
        MyXl.Application.Cells(7, Col).Value = " Revision "
        If IsNt(N_revisione) = False Then
            ' With a revision number the date comes from DateArray(11 + N_revisione), so revision
            ' 2 reads index 13. Otherwise the start date is repeated.
            MyXl.Application.Cells(6, Col).Value = DateArray(11 + N_revisione)
        Else
            MyXl.Application.Cells(6, Col).Value = DateArray(17)
        End If
        Col = Col + 1
        MyXl.Application.Cells(7, Col).Font.Bold = True
        MyXl.Application.Cells(6, Col).Font.Bold = True
        MyXl.Application.Cells(7, Col).Value = "Budget  "
        f = Col
        ii = 0
        Col = Col + 1
        MyXl.Application.Cells(7, Col).Font.Bold = True
        MyXl.Application.Cells(7, Col).Value = " Budget Previous Periods"
        MyXl.Application.Cells(6, Col).Font.Bold = True
        Col = Col + 1
        MyXl.Application.Cells(7, Col).Font.Bold = True
        MyXl.Application.Cells(7, Col).Value = " Expenses Converted Previous Periods"
        ' The previous-period date sits at N_Interim - 2 and the current one at N_Interim - 1. For
        ' example, N_Interim = 5 reads indexes 3 and 4.
        MyXl.Application.Cells(6, Col).Value = DateArray(N_Interim - 2)
        MyXl.Application.Cells(6, Col).Font.Bold = True
        Col = Col + 1
        MyXl.Application.Cells(7, Col).Value = " Balance "
        MyXl.Application.Cells(7, Col).Font.Bold = True
        Col = Col + 1
        MyXl.Application.Cells(7, Col).Value = " % "
        MyXl.Application.Cells(7, Col).Font.Bold = True
        Col = Col + 1
        MyXl.Application.Cells(7, Col).Font.Bold = True
        MyXl.Application.Cells(7, Col).Value = " Budget Current Period"
        MyXl.Application.Cells(6, Col).Value = DateArray(N_Interim - 1)
        MyXl.Application.Cells(6, Col).Font.Bold = True

        ' Each currency gets a block of four columns: Count, Amount per Unit, Expenses Current
        ' Period and Current Period in Eur. The currency name goes in a merged cell across them on
        ' row 8. With N_valute = 2 the blocks are columns 12–15 (L:O) and 16–19 (P:S).
        For i = 0 To N_valute - 1
            Col = Col + 1
            ' Lettera turns a column number into its letter so the A1 range for the merge can be
            ' built. Alignment is set on the four cells before they are merged.
            MyXl.Application.Range(Lettera(Col) & "8:" & Lettera(Col + 3) & "8").Select()
            With MyXl.Application.Selection
                .HorizontalAlignment = Excel.Constants.xlCenter
                .VerticalAlignment = Excel.Constants.xlBottom
                .WrapText = False
                .Orientation = 0
                .AddIndent = False
                .IndentLevel = 0
                .ShrinkToFit = False
                .ReadingOrder = Excel.Constants.xlContext
                .MergeCells = False
            End With
            MyXl.Application.Selection.Merge()
            MyXl.Application.Selection.Font.Bold = True
            MyXl.Application.Cells(8, Col).Value = CaricaValore("valute", "Descrizione", "id", ArrValuta(i))
            MyXl.Application.Cells(7, Col).Font.Bold = True
            MyXl.Application.Cells(7, Col).Value = " Count"
            Col = Col + 1
            MyXl.Application.Cells(7, Col).Value = "Amount per Unit"
            Col = Col + 1
            MyXl.Application.Cells(7, Col).Value = "Expenses Current Period"
            Col = Col + 1
            MyXl.Application.Cells(7, Col).Value = "Current Period in Eur"
        Next
        ' The summary columns start right after the last currency block, at 12 + 4 × N_valute.
        ' Their positions shift with the currency count, which is why the formulas further down
        ' compute their offsets from N_valute.
        Col = Col + 1
        MyXl.Application.Cells(7, Col).Value = "Total Expenditure"
        MyXl.Application.Cells(7, Col).Font.Bold = True
        Col = Col + 1
        MyXl.Application.Cells(7, Col).Value = "Balance"
        MyXl.Application.Cells(7, Col).Font.Bold = True
        Col = Col + 1
        MyXl.Application.Cells(7, Col).Value = " % "
        MyXl.Application.Cells(7, Col).Font.Bold = True
        Col = Col + 1
        MyXl.Application.Cells(7, Col).Font.Bold = True
        MyXl.Application.Cells(7, Col).Value = "Total Budget until Current period"
        MyXl.Application.Cells(6, Col).Font.Bold = True
        Col = Col + 1
        MyXl.Application.Cells(7, Col).Font.Bold = True
        MyXl.Application.Cells(7, Col).Value = "Total Expenses until Current period"
        MyXl.Application.Cells(6, Col).Font.Bold = True
        Col = Col + 1
        MyXl.Application.Cells(7, Col).Value = " % "
        MyXl.Application.Cells(7, Col).Font.Bold = True

        Col = Col + 1
        MyXl.Application.Cells(7, Col).Font.Bold = True
        MyXl.Application.Cells(7, Col).Value = "Balance (Budget - expenses)"
        MyXl.Application.Cells(6, Col).Font.Bold = True
        Col = Col + 1
        MyXl.Application.Cells(7, Col).Font.Bold = True
        MyXl.Application.Cells(7, Col).Value = "Balance (Total Budget - expenses)"
        MyXl.Application.Cells(6, Col).Font.Bold = True
        Col = Col + 1
        MyXl.Application.Cells(7, Col).Value = " % "
        MyXl.Application.Cells(7, Col).Font.Bold = True
        MyXl.Application.Cells(5, 7).Font.Bold = True
        MyXl.Application.Cells(5, 7).Value = "Currency : " & CaricaValore("valute", "descrizione", "id", Id_Valuta)
        Col = Col + 1
        MyXl.Application.Cells(7, Col).Font.Bold = True
        MyXl.Application.Cells(7, Col).Value = "Not Eligible"
        MyXl.Application.Cells(6, Col).Font.Bold = True
        ' Borders frame the two heading rows, 7 and 8, from column A to the Not Eligible column.
        xlSheet.Range("A7:" & Lettera(Col) & "8").Select()
        MyXl.Application.Selection.Borders(XlBordersIndex.xlDiagonalDown).LineStyle = Excel.Constants.xlNone
        MyXl.Application.Selection.Borders(XlBordersIndex.xlDiagonalUp).LineStyle = Excel.Constants.xlNone
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlEdgeLeft)
            .LineStyle = XlLineStyle.xlContinuous
            .Weight = XlBorderWeight.xlThin
            .ColorIndex = Excel.Constants.xlAutomatic
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlEdgeTop)
            .LineStyle = XlLineStyle.xlContinuous
            .Weight = XlBorderWeight.xlThin
            .ColorIndex = Excel.Constants.xlAutomatic
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlEdgeBottom)
            .LineStyle = XlLineStyle.xlContinuous
            .Weight = XlBorderWeight.xlThin
            .ColorIndex = Excel.Constants.xlAutomatic
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlEdgeRight)
            .LineStyle = XlLineStyle.xlContinuous
            .Weight = XlBorderWeight.xlThin
            .ColorIndex = Excel.Constants.xlAutomatic
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlInsideVertical)
            .LineStyle = XlLineStyle.xlContinuous
            .Weight = XlBorderWeight.xlThin
            .ColorIndex = Excel.Constants.xlAutomatic
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlInsideHorizontal)
        End With
        ' Row and group state is reset before grouping. z = 8 is the last heading row, so data
        ' starts on row 9, and rr with arrayRighe will feed the grand total.
        rrD = 0
        Col = 0
        z = 8
        rr = 0
        LivelloN = 0
        ContaLivelli = 0
        ' ContaLivelli and arrayLivelli are read after this call. The loop uses arrayLivelli(1),
        ' (2) and (3) as prefix lengths of ContoReport, and the character after the level-3 prefix
        ' as a depth marker.
        Controlla_Livelli_BI()

        Intestazione_AEu(N_revisione, N_Interim, DateArray, N_valute)

        ' Only three grouping levels (A, B, C) are handled below, so a larger count is capped at
        ' 3.
        If ContaLivelli > 3 Then ContaLivelli = 3
        ' Rewinds so the loop starts at the first budget line, wherever the earlier calls left the
        ' cursor. An empty rrcd30 fails here and goes to the handler.
        rrcd30.MoveFirst()

        VeroC = False
        veroD = False
        VeroC = False
        veroD = False
        ' Each pass first closes and opens groups for the current line, then writes the line
        ' itself one row below the last row written.
        Do While rrcd30.EOF = False
            If rrcd30.EOF = True Then Exit Do
            With rrcd30
                ' This is a level-1 change: the prefix of length arrayLivelli(1) differs from the
                ' open group memoria_a. Open groups are closed innermost first (D and C, then B,
                ' then A) so that each subtotal covers only its own rows. New headings are then
                ' written, and all start rows move to the row after them.
                If IsNt(memoria_a) = False And memoria_a <> Mid(rrcd30.Fields("ContoReport").Value, 1, arrayLivelli(1)) Then
                    If IsNt(memoria_c) = False Then
                        Totali_D_Eu(N_revisione, N_Interim, DateArray, N_valute)
                        Totali_C_Eu(N_revisione, N_Interim, DateArray, N_valute)
                    End If
                    If IsNt(memoria_b) = False Then
                        Totali_B_Eu(N_revisione, N_Interim, DateArray, N_valute)
                    End If
                    Totali_A_Eu(N_revisione, N_Interim, DateArray, N_valute)
                    Intestazione_AEu(N_revisione, N_Interim, DateArray, N_valute)
                    memoria_c = ""
                    memoria_b = ""
                    VeroC = False
                    If ContaLivelli > 1 Then
                        Intestazione_BEu(N_revisione, N_Interim, DateArray, N_valute)
                        If ContaLivelli = 3 And Mid(rrcd30.Fields("ContoReport").Value, (arrayLivelli(3) + 1), 1) = "." Then
                            Intestazione_CEu(N_revisione, N_Interim, DateArray, N_valute)
                        End If
                    End If
                    Riga_InizioD = z + 1
                    Riga_InizioC = z + 1
                    Riga_InizioB = z + 1
                    Riga_InizioA = z + 1
                ElseIf IsNt(memoria_a) = True Then
                    Intestazione_AEu(N_revisione, N_Interim, DateArray, N_valute)
                    Riga_InizioA = z
                    Riga_InizioB = z + 1
                    Riga_InizioC = z + 1
                    Riga_InizioD = z + 1
                    If ContaLivelli > 1 Then
                        Intestazione_BEu(N_revisione, N_Interim, DateArray, N_valute)
                        If ContaLivelli = 3 And Mid(rrcd30.Fields("ContoReport").Value, (arrayLivelli(3) + 1), 1) = "." Then
                            Intestazione_CEu(N_revisione, N_Interim, DateArray, N_valute)
                        End If
                    End If
                End If
                ' With three levels, the branches are tried in order. A level-2 change whose code
                ' goes deeper opens B and C. A level-2 change whose code does not go deeper opens
                ' B only. A level-2 change while C is open also clears memoria_c. With level 2
                ' unchanged, a level-3 change opens a new C, or, when C was open, closes it and
                ' writes a B heading. VeroC records whether a C group is open.
                If ContaLivelli > 2 Then
                    If memoria_b <> Mid(rrcd30.Fields("ContoReport").Value, 1, arrayLivelli(2)) And Mid(rrcd30.Fields("ContoReport").Value, (arrayLivelli(3) + 1), 1) = "." Then
                        If IsNt(memoria_c) = False Then
                            Totali_D_Eu(N_revisione, N_Interim, DateArray, N_valute)
                        End If
                        If IsNt(memoria_b) = False Then
                            If IsNt(memoria_c) = False Then
                                Totali_C_Eu(N_revisione, N_Interim, DateArray, N_valute)
                            End If
                            Totali_B_Eu(N_revisione, N_Interim, DateArray, N_valute)
                        End If
                        Intestazione_BEu(N_revisione, N_Interim, DateArray, N_valute)
                        If Mid(rrcd30.Fields("ContoReport").Value, (arrayLivelli(3) + 1), 1) = "." Then
                            Intestazione_CEu(N_revisione, N_Interim, DateArray, N_valute)
                            VeroC = True
                        End If
                        ' The start rows move to the row after the new headings, so the next
                        ' subtotals count only rows written from here on.
                        Riga_InizioB = z + 1
                        Riga_InizioC = z + 1
                        Riga_InizioD = z + 1
                    ElseIf memoria_b <> Mid(rrcd30.Fields("ContoReport").Value, 1, arrayLivelli(2)) And Mid(rrcd30.Fields("ContoReport").Value, (arrayLivelli(3) + 1), 1) <> "." Then
                        If IsNt(memoria_c) = False Then
                            Totali_D_Eu(N_revisione, N_Interim, DateArray, N_valute)
                        End If
                        If IsNt(memoria_b) = False Then
                            If IsNt(memoria_c) = False Then
                                Totali_C_Eu(N_revisione, N_Interim, DateArray, N_valute)
                            End If
                            Totali_B_Eu(N_revisione, N_Interim, DateArray, N_valute)
                        End If
                        Intestazione_BEu(N_revisione, N_Interim, DateArray, N_valute)
                        VeroC = False
                        Riga_InizioB = z + 1
                        Riga_InizioC = z + 1
                        Riga_InizioD = z + 1
                    ElseIf memoria_b <> Mid(rrcd30.Fields("ContoReport").Value, 1, arrayLivelli(2)) And VeroC = True Then
                        If IsNt(memoria_c) = False Then
                            Totali_D_Eu(N_revisione, N_Interim, DateArray, N_valute)
                        End If
                        If IsNt(memoria_b) = False Then
                            If IsNt(memoria_c) = False Then
                                Totali_C_Eu(N_revisione, N_Interim, DateArray, N_valute)
                            End If
                            Totali_B_Eu(N_revisione, N_Interim, DateArray, N_valute)
                        End If
                        Intestazione_BEu(N_revisione, N_Interim, DateArray, N_valute)
                        memoria_c = ""
                        VeroC = False
                        Riga_InizioB = z + 1
                        Riga_InizioC = z + 1
                        Riga_InizioD = z + 1
                    ElseIf memoria_c <> Mid(rrcd30.Fields("ContoReport").Value, 1, arrayLivelli(3)) And Mid(rrcd30.Fields("ContoReport").Value, (arrayLivelli(3) + 1), 1) = "." Then
                        If IsNt(memoria_c) = False Then
                            Totali_D_Eu(N_revisione, N_Interim, DateArray, N_valute)
                        End If
                        Intestazione_CEu(N_revisione, N_Interim, DateArray, N_valute)
                        Riga_InizioC = z + 1
                        Riga_InizioD = z + 1
                        VeroC = True
                    ElseIf memoria_c <> Mid(rrcd30.Fields("ContoReport").Value, 1, arrayLivelli(3)) And VeroC = True Then
                        If IsNt(memoria_c) = False Then
                            Totali_D_Eu(N_revisione, N_Interim, DateArray, N_valute)
                        End If
                        If IsNt(memoria_c) = False Then
                            Totali_C_Eu(N_revisione, N_Interim, DateArray, N_valute)
                        End If
                        Intestazione_BEu(N_revisione, N_Interim, DateArray, N_valute)
                        Riga_InizioC = z + 1
                        Riga_InizioD = z + 1
                        VeroC = False
                    End If
                ElseIf ContaLivelli = 2 Then
                    ' With two levels, a level-2 change marked by the dot closes the D group and
                    ' writes a B heading. Riga_InizioB is set to Riga_InizioD while Totali_D_Eu
                    ' runs, then moved to the heading row z.
                    If IsNt(memoria_b) = False And memoria_b <> Mid(rrcd30.Fields("ContoReport").Value, 1, arrayLivelli(2)) And Mid(rrcd30.Fields("ContoReport").Value, (arrayLivelli(3) + 1), 1) = "." Then
                        Riga_InizioB = Riga_InizioD
                        Totali_D_Eu(N_revisione, N_Interim, DateArray, N_valute)
                        Intestazione_BEu(N_revisione, N_Interim, DateArray, N_valute)
                        Riga_InizioB = z
                    End If
                End If
                ' Columns 1–4 of the data row copy category, ContoReport, nomeconto and
                ' BudgetApproved.
                z = z + 1
                Col = 0
                Col = Col + 1
                MyXl.Application.Cells(z, Col).Value = rrcd30.Fields("category").Value
                Col = Col + 1
                MyXl.Application.Cells(z, Col).Value = rrcd30.Fields("ContoReport").Value
                Col = Col + 1
                MyXl.Application.Cells(z, Col).Value = rrcd30.Fields("nomeconto").Value
                Col = Col + 1
                MyXl.Application.Cells(z, Col).Value = rrcd30.Fields("BudgetApproved").Value
                MyXl.Application.Cells(z, 1).Select()
                MyXl.Application.Cells(z, Col).Font.Bold = True
                ' Without a revision number, the Revision column gets 0. In both cases, column 6
                ' takes budgetrevised and is shaded.
                If IsNt(N_revisione) = True Then
                    Col = Col + 1
                    MyXl.Application.Cells(z, Col).Value = 0
                    N = N + 1
                    Col = Col + 1
                    MyXl.Application.Cells(z, Col).Interior.ColorIndex = 34
                    MyXl.Application.Cells(z, Col).Value = rrcd30.Fields("budgetrevised").Value
                Else
                    Col = Col + 1
                    MyXl.Application.Cells(z, Col).Value = rrcd30.Fields("Revision").Value
                    N = N + 1
                    Col = Col + 1
                    MyXl.Application.Cells(z, Col).Interior.ColorIndex = 34
                    MyXl.Application.Cells(z, Col).Value = rrcd30.Fields("budgetrevised").Value
                    MyXl.Application.Cells(z, Col).Font.Bold = True
                    N = N + 1
                End If
                ColBudget = Col + 1
                MyXl.Application.Cells(z, Col + 1).Font.Bold = True
                f = f + 1
                Col = Col + 1
                ' Columns 7 and 8 take BudgetP and SpesoPrima. RC[-n] means the cell n columns to
                ' the left on the same row, so column 9 is column 7 minus column 8. Column 10 is
                ' SpesoPrima divided by BudgetP, written only when BudgetP is not null.
                MyXl.Application.Cells(z, Col).Value = rrcd30.Fields("BudgetP").Value
                f = f + 1
                Col = Col + 1
                MyXl.Application.Cells(z, Col).Value = rrcd30.Fields("SpesoPrima").Value
                Col = Col + 1
                Stringa = "=(RC[-2])-(RC[-1])"
                MyXl.Application.Cells(z, Col).Font.Bold = True
                MyXl.Application.Cells(z, Col).Value = Stringa
                MyXl.Application.Cells(z, Col).Font.Bold = True
                MyXl.Application.Cells(z, Col).Interior.ColorIndex = 34
                Col = Col + 1
                If IsNt(rrcd30.Fields("BudgetP").Value) = False Then
                    Stringa = "=(RC[-2]/RC[-3])*1"
                    MyXl.Application.Cells(z, Col).Value = Stringa
                    MyXl.Application.Cells(z, Col).Font.Bold = True
                    MyXl.Application.Cells(z, Col).Select()
                    ' The last of these formats is the one that remains, a percentage with four
                    ' decimals.
                    MyXl.Application.Selection.NumberFormat = "0.0%"
                    MyXl.Application.Selection.NumberFormat = "0.00%"
                    MyXl.Application.Selection.NumberFormat = "0.000%"
                    MyXl.Application.Selection.NumberFormat = "0.0000%"
                End If
                f = f + 1
                Col = Col + 1
                ' Column 11 takes Budget for the current period. ColBudget ends as 11, and Col
                ' continues from there into the currency blocks.
                MyXl.Application.Cells(z, Col).Value = rrcd30.Fields("Budget").Value
                MyXl.Application.Cells(z, Col).Font.Bold = True
                MyXl.Application.Cells(z, Col).Interior.ColorIndex = 34
                ColBudget = Col
                Col = ColBudget
                MyXl.Application.Cells(z, Col).Select()
                MyXl.Application.Cells(z, Col).Font.Bold = True
                MyXl.Application.Cells(z, Col).Interior.ColorIndex = 34
                ' For each currency, three consecutive fields are read by ordinal 8 + 3 × ii + 1
                ' to 3 into the block's first, third and fourth columns; Amount per Unit is left
                ' empty. For ii = 0, fields 9, 10 and 11 go to columns 12, 14 and 15. For ii = 1,
                ' fields 12, 13 and 14 go to columns 16, 18 and 19.
                For ii = 0 To N_valute - 1
                    f = f + 1
                    Col = Col + 1
                    Valore = 8 + (ii * 3) + 1
                    MyXl.Application.Cells(z, Col).Value = rrcd30.Fields(Valore).Value
                    f = f + 1
                    Col = Col + 1
                    f = f + 1
                    Col = Col + 1
                    Valore = 8 + (ii * 3) + 2
                    MyXl.Application.Cells(z, Col).Value = rrcd30.Fields(Valore).Value
                    f = f + 1
                    Col = Col + 1
                    Valore = 8 + (ii * 3) + 3
                    MyXl.Application.Cells(z, Col).Value = rrcd30.Fields(Valore).Value
                Next
                ' Removes bold from the Expenses Current Period cell of the last currency block.
                MyXl.Application.Cells(z, Col - 1).Font.Bold = False
                Col = Col + 1
                MyXl.Application.Cells(z, Col + 1).Select()
                ' Total Expenditure adds the Current Period in Eur column of every block, stepping
                ' back four columns for each extra currency. With N_valute = 2 it lands in column
                ' 20 and reads =(RC[-1]+RC[-5]), i.e. columns 19 and 15. With one currency only
                ' RC[-1] remains.
                Stringa = "=(RC[-1]"
                Valore = 1
                For ii = 0 To N_valute - 2
                    Valore = Valore + 4
                    Stringa = Stringa & "+RC[-"
                    Stringa = Stringa & Valore & "]"
                Next
                Stringa = Stringa & ")"
                MyXl.Application.Cells(z, Col).Value = Stringa
                MyXl.Application.Cells(z, Col).Interior.ColorIndex = 34
                Col = Col + 1
                ' The balance is Budget Current Period minus Total Expenditure. The offset 4 ×
                ' N_valute + 2 reaches back from column 13 + 4 × N_valute to column 11; with two
                ' currencies that is RC[-10] from column 21.
                Valore = N_valute * 4 + 2
                Stringa = "=(RC[-" & Valore & "]-RC[-1])"

                MyXl.Application.Cells(z, Col).Value = Stringa
                MyXl.Application.Cells(z, Col).Select()
                MyXl.Application.Cells(z, Col).Value = Stringa
                MyXl.Application.Cells(z, Col).Font.Bold = True
                MyXl.Application.Cells(z, Col).Interior.ColorIndex = 34
                Col = Col + 1
                MyXl.Application.Cells(z, Col).Font.Bold = True
                ' This percentage divides Total Expenditure by Budget Current Period, reaching
                ' back 4 × N_valute + 3 columns to column 11. It is written only when Budget is
                ' not null.
                If IsNt(rrcd30.Fields("Budget").Value) = False Then
                    Valore = N_valute * 4 + 3
                    Stringa = "=(RC[-2]/RC[-" & Valore & "])*1"
                    MyXl.Application.Cells(z, Col).Value = Stringa
                    MyXl.Application.Cells(z, Col).Select()
                    MyXl.Application.Selection.NumberFormat = "0.0%"
                    MyXl.Application.Selection.NumberFormat = "0.00%"
                    MyXl.Application.Selection.NumberFormat = "0.000%"
                    MyXl.Application.Selection.NumberFormat = "0.0000%"
                End If
                Col = Col + 1
                ' Columns G (7) and K (11) lie before the currency blocks and never move, so fixed
                ' letters can be used here. The total budget until the current period is the
                ' previous-period budget plus the current budget.
                Stringa = "=G" & z & "+K" & z
                MyXl.Application.Cells(z, Col).Value = Stringa
                Col = Col + 1
                ' Total expenses until the current period adds previous expenses in H (column 8)
                ' to Total Expenditure at column 12 + 4 × N_valute, whose letter depends on the
                ' currency count.
                Valore = 11 + N_valute * 4 + 1
                Stringa = "=H" & z & "+" & Lettera(Valore) & z
                MyXl.Application.Cells(z, Col + 1).Select()
                MyXl.Application.Cells(z, Col).Value = Stringa
                Col = Col + 1
                MyXl.Application.Cells(z, Col + 1).Select()
                ' The ratio of total expenses to total budget until the current period is set only
                ' when the budget cell two columns to the left has a value.
                If IsNt(MyXl.Application.Cells(z, Col - 2).Value) = False Then
                    Stringa = "=(RC[-1])/(RC[-2])*1"
                Else
                    Stringa = ""
                End If
                MyXl.Application.Cells(z, Col + 1).Select()
                MyXl.Application.Cells(z, Col).Value = Stringa
                MyXl.Application.Cells(z, Col).Font.Bold = True
                MyXl.Application.Cells(z, Col).Select()
                MyXl.Application.Selection.NumberFormat = "0.0%"
                MyXl.Application.Selection.NumberFormat = "0.00%"
                MyXl.Application.Selection.NumberFormat = "0.000%"
                MyXl.Application.Selection.NumberFormat = "0.0000%"
                MyXl.Application.Cells(z, Col).Interior.ColorIndex = 34
                Col = Col + 1
                ' This column is the total budget minus the total expenses until the current
                ' period, from the two cells three and two columns to the left.
                Stringa = "=(RC[-3])-(RC[-2])"
                MyXl.Application.Cells(z, Col + 1).Select()
                MyXl.Application.Cells(z, Col).Value = Stringa
                MyXl.Application.Cells(z, Col).Font.Bold = True
                Col = Col + 1
                ' Column F (budgetrevised) minus the total expenses until the current period.
                Stringa = "=F" & z & "-" & Lettera(Col - 3) & z
                MyXl.Application.Cells(z, Col).Value = Stringa
                MyXl.Application.Cells(z, Col).Font.Bold = True
                MyXl.Application.Cells(z, Col).Interior.ColorIndex = 34
                Col = Col + 1
                ' The share of total expenses in column F is written only when F is not empty.
                If IsNt(MyXl.Application.Cells(z, 6).Value) = False Then
                    Stringa = "=" & Lettera(Col - 4) & z & "/F" & z & "*1"
                Else
                    Stringa = ""
                End If
                MyXl.Application.Cells(z, Col).Value = Stringa
                MyXl.Application.Cells(z, Col).Font.Bold = True
                MyXl.Application.Cells(z, Col).Select()
                MyXl.Application.Selection.NumberFormat = "0.0%"
                MyXl.Application.Selection.NumberFormat = "0.00%"
                MyXl.Application.Selection.NumberFormat = "0.000%"
                MyXl.Application.Selection.NumberFormat = "0.0000%"
                Col = Col + 1
                ' Not Eligible goes in column 21 + 4 × N_valute. The last column, 22 + 4 ×
                ' N_valute, subtracts it from the F-based balance three columns to the left.
                MyXl.Application.Cells(z, Col).Value = rrcd30.Fields("NonEleggibile").Value
                Col = Col + 1
                Stringa = "=(RC[-3])-(RC[-1])"
                MyXl.Application.Cells(z, Col).Value = Stringa
                MyXl.Application.Cells(z, Col).Font.Bold = True
                MyXl.Application.Cells(z, Col).Interior.ColorIndex = 40
                Inizio = Col
                Residuo = 0
                ' Advances to the next line; the loop stops at EOF.
                rrcd30.MoveNext()
            End With
        Loop


        ' After the last line, the groups still open are closed innermost first. D and C totals
        ' are always written; B and A totals are written only when their prefixes were set.
        Totali_D_Eu(N_revisione, N_Interim, DateArray, N_valute)
        Totali_C_Eu(N_revisione, N_Interim, DateArray, N_valute)
        If IsNt(memoria_b) = False Then Totali_B_Eu(N_revisione, N_Interim, DateArray, N_valute)
        If IsNt(memoria_a) = False Then Totali_A_Eu(N_revisione, N_Interim, DateArray, N_valute)

        ' The grand total sits two rows below the last subtotal. Its formula adds one relative
        ' reference R[-ff]C for each row recorded in arrayRighe(0..rr), where ff is the distance
        ' up from row z. For example, at z = 40 with rows 20 and 35 recorded, it reads
        ' =(R[-20]C)+(R[-5]C). Each entry is cleared once used, so the next report starts empty.
        z = z + 2
        ff = z - arrayRighe(0)
        arrayRighe(0) = Nothing
        If IsNt(ff) = True Then ff = 1
        Stringa = "=(R[-" & ff & "]C)"
        For i = 1 To rr
            If IsNt(arrayRighe(i)) = False Then
                ff = z - arrayRighe(i)
                arrayRighe(i) = Nothing
                Stringa = Stringa & "+(R[-" & ff & "]C)"
            End If
        Next
        rr = Nothing
        ' The references are relative to the column, so the same formula text sums whichever
        ' column it is written into, starting at Colonne1.
        Col = Colonne1
        MyXl.Application.Cells(z, 3).Value = "Grand Total  " & memoria_a
        MyXl.Application.Cells(z, 3).Font.Bold = True
        'Formule di totale generale

        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        Col = Col + 1
        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        ' Inside each currency block, only Expenses Current Period and Current Period in Eur are
        ' totalled; Count and Amount per Unit stay blank. With Colonne1 at 4, the first block's
        ' totals land in columns 14 and 15.
        For i = 0 To N_valute - 1
            Col = Col + 1
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(z, Col).Select()
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            Col = Col + 1
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
        Next
        ' Past the blocks, the percentage columns 14, 17 and 20 (each + 4 × N_valute) are skipped
        ' here and filled below.
        Col = Col + 1
        MyXl.Application.Cells(z, Col).Select()
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        Col = Col + 1
        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        Col = Col + 1
        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        Col = Col + 1
        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        ' Summed percentages would mean nothing, so each grand-total percentage divides the summed
        ' amounts instead. Column 10 is column 8 over column 7.
        Col = 10
        MyXl.Application.Cells(z, Col).Select()
        Stringa = "=(RC[-2]/RC[-3])*1"
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        MyXl.Application.Cells(z, Col).Select()
        MyXl.Application.Selection.NumberFormat = "0.0%"
        MyXl.Application.Selection.NumberFormat = "0.00%"
        MyXl.Application.Selection.NumberFormat = "0.000%"
        MyXl.Application.Selection.NumberFormat = "0.0000%"
        MyXl.Application.Cells(z, Col).Select()
        ' Column 14 + 4 × N_valute holds Total Expenditure over Budget Current Period, reaching
        ' back to column 11.
        Col = 11 + N_valute * 4 + 2 + 1
        MyXl.Application.Cells(z, Col).Select()
        Stringa = "=(RC[-2]/RC[-" & N_valute * 4 + 2 + 1 & "])*1"
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        MyXl.Application.Cells(z, Col).Select()
        MyXl.Application.Selection.NumberFormat = "0.0%"
        MyXl.Application.Selection.NumberFormat = "0.00%"
        MyXl.Application.Selection.NumberFormat = "0.000%"
        MyXl.Application.Selection.NumberFormat = "0.0000%"
        ' Column 17 + 4 × N_valute holds total expenses over total budget until the current
        ' period, from the two cells to its left.
        Col = 11 + ((N_valute * 4 + 2) + 1) + 2 + 1
        MyXl.Application.Cells(z, Col).Select()
        Stringa = "=(RC[-1]/RC[-2])*1"
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        MyXl.Application.Cells(z, Col).Select()
        MyXl.Application.Selection.NumberFormat = "0.0%"
        MyXl.Application.Selection.NumberFormat = "0.00%"
        MyXl.Application.Selection.NumberFormat = "0.000%"
        MyXl.Application.Selection.NumberFormat = "0.0000%"
        ' Column 20 + 4 × N_valute reaches back 4 × N_valute + 14 columns to F (column 6), giving
        ' total expenses over budgetrevised.
        Col = Col + 3
        MyXl.Application.Cells(z, Col).Select()
        Stringa = "=(RC[-4]/RC[-" & N_valute * 4 + 14 & "])*1"
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        MyXl.Application.Cells(z, Col).Select()
        MyXl.Application.Selection.NumberFormat = "0.0%"
        MyXl.Application.Selection.NumberFormat = "0.00%"
        MyXl.Application.Selection.NumberFormat = "0.000%"
        MyXl.Application.Selection.NumberFormat = "0.0000%"

        ' The grand-total row is coloured and set in a larger font across every report column,
        ' from 1 to 22 + 4 × N_valute.
        For f = 1 To 22 + N_valute * 4
            MyXl.Application.Cells(z, f).Interior.ColorIndex = 11
            MyXl.Application.Cells(z, f).Font.ColorIndex = 2
            MyXl.Application.Cells(z, f).Font.Size = 10
        Next
        ' rrcd30 is closed once all rows are written; what follows only formats cells.
        rrcd30.Close()

        ' Thin borders frame the whole table, from heading row 7 to the grand-total row.
        xlSheet.Range("A7:" & Lettera(22 + N_valute * 4) & z).Select()
        MyXl.Application.Selection.Borders(XlBordersIndex.xlDiagonalDown).LineStyle = Excel.Constants.xlNone
        MyXl.Application.Selection.Borders(XlBordersIndex.xlDiagonalUp).LineStyle = Excel.Constants.xlNone
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlEdgeLeft)
            .LineStyle = XlLineStyle.xlContinuous
            .Weight = XlBorderWeight.xlThin
            .ColorIndex = Excel.Constants.xlAutomatic
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlEdgeTop)
            .LineStyle = XlLineStyle.xlContinuous
            .Weight = XlBorderWeight.xlThin
            .ColorIndex = Excel.Constants.xlAutomatic
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlEdgeBottom)
            .LineStyle = XlLineStyle.xlContinuous
            .Weight = XlBorderWeight.xlThin
            .ColorIndex = Excel.Constants.xlAutomatic
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlEdgeRight)
            .LineStyle = XlLineStyle.xlContinuous
            .Weight = XlBorderWeight.xlThin
            .ColorIndex = Excel.Constants.xlAutomatic
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlInsideVertical)
            .LineStyle = XlLineStyle.xlContinuous
            .Weight = XlBorderWeight.xlThin
            .ColorIndex = Excel.Constants.xlAutomatic
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlInsideHorizontal)
        End With
        Exit Sub
' Any runtime error after the handler is set is reported, and the report stops at the step
' that failed.
lblerrori:
        ' Shows the error text, then closes whichever of the two shared recordsets is still open,
        ' so that a later call can open them again.
        MsgBox(Err.Description)
        If rrcd0.State <> ADODB.ObjectStateEnum.adStateClosed Then rrcd0.Close()
        If rrcd30.State <> ADODB.ObjectStateEnum.adStateClosed Then rrcd30.Close()
    End Sub
End Module
