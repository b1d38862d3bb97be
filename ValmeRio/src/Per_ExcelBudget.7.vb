' Builds a budget report in an Excel workbook from the TmpReport table joined to valute, then
' hands the workbook to SalvaXls under a name built from the report number.
' Crea_Excel_BudgetReport first calls GetExcel on a workbook path in the temp folder and sets the
' sheet font. It then fills a header block and a row of per-column values from the first
' DateStampaBudget record, writes column headings in row 6, copies each report record into the
' rows from 9 down, and draws borders around the block. It works through variables declared
' outside the method: the recordsets rrcd30 and rrcd0, the connection cnn, the Excel objects MyXl
' and xlSheet, and the counters N, z and numero. Errors raised between opening the query and the
' data loop jump to the exit block, so hiding Excel, saving and closing still run when a query
' fails.
Partial Module Per_ExcelBudget

    ''' <summary>
    ''' The order of steps matters: header cells and row 7 are filled from rrcd0 before the data
    ''' loop, and the exit block at Uscita must come last because it hides Excel, saves the file and
    ''' closes the recordsets.
    ''' </summary>
    Public Sub Crea_Excel_BudgetReport()
        Azzera()
        Dim L As String
        ' These are ADO constants: cursor type 1 is a keyset cursor, lock type 2 is pessimistic
        ' locking and cursor location 3 is a client-side cursor. The client-side cursor gives
        ' RecordCount the real row count, and the data loop below depends on that count.
        With rrcd30
            .let_ActiveConnection(cnn)
            .CursorType = 1
            .LockType = 2
            .CursorLocation = 3
        End With
        L = ""

        Dim y As String
        ' This is the workbook path that GetExcel receives; the report is written into the sheet
        ' that FocusSheet selects next.
        y = NomeFolderTemp & "\" & "ReportBudget.xlsx"

        GetExcel(y)
        ' Excel stays visible while the sheet is filled and is hidden again only just before
        ' saving.
        MyXl.Application.Visible = True
        FocusSheet(ApriDbSede.Stringa)
        ' Selecting every cell makes the two font blocks below apply to the whole sheet.
        ' Activating A1 puts the active cell in the top-left corner.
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

        ' This second pass repeats the font settings and adds a size of 8, so every cell ends up
        ' in 8-point Times New Roman.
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

        ' N is shared by the heading loop and the data loop below; after each loop it is left one
        ' past that loop's last index.
        N = 0


        ' Until the data loop, any runtime error (a failed query, or an empty DateStampaBudget
        ' table at MoveFirst) jumps to Uscita2. That label resumes at Uscita, so the workbook is
        ' still hidden, saved and closed.
        On Error GoTo Uscita2
        With rrcd30
            .let_ActiveConnection(cnn)
            .CursorType = 1
            .LockType = 2
            .CursorLocation = 3

            ' The query returns 54 columns in a fixed order that the Select Case below relies on,
            ' from index 0 ContoReport to index 53 O_Contribution. The
            ' Budget/Expenses/euroexpenses triples come in the order _1_1, _2_1, _1_2, _2_2
            ' through _2_6, and the headings number them 1 to 12. Rows are sorted by account and
            ' then by currency id, so an account's currency rows sit together. The inner join
            ' drops TmpReport rows whose IDValuta has no match in valute.
            .Open("SELECT " & _
               "ContoReport, " & _
               " NomeConto, " & _
               " valute.Descrizione, " & _
               " PContribution,  " & _
               " BudgetProposal , " & _
               " BudgetApproved, " & _
               " Revision1," &
                "BudgetRevised1,  " & _
               " Revision2, " & _
               "BudgetRevised2, " & _
               " Revision3, " & _
               "BudgetRevised3, " & _
               " Revision4, " & _
               "BudgetRevised4, " &
                "Revision5, " & _
               "BudgetRevised5," &
                "XRate, " &
                "Budget_1_1, " &
                "Expenses_1_1, euroexpenses_1_1, " &
                "Budget_2_1, " &
                "Expenses_2_1, euroexpenses_2_1, " &
                " Budget_1_2, " &
                "Expenses_1_2, euroexpenses_1_2, " &
                "Budget_2_2, " &
                "Expenses_2_2, euroexpenses_2_2, " &
                "Budget_1_3, " &
                "Expenses_1_3, euroexpenses_1_3, " &
                " Budget_2_3, " &
                "Expenses_2_3, euroexpenses_2_3, " &
                "Budget_1_4, " &
                "Expenses_1_4, euroexpenses_1_4, " &
                "Budget_2_4, " &
                "Expenses_2_4, euroexpenses_2_4, " &
                "Budget_1_5, " &
                "Expenses_1_5, euroexpenses_1_5, " &
                "Budget_2_5 , " &
                "Expenses_2_5, euroexpenses_2_5, " &
                 "Budget_1_6, " &
                 "Expenses_1_6, euroexpenses_1_6, " &
                " Budget_2_6, " &
                 "Expenses_2_6, euroexpenses_2_6, " &
                 " O_Contribution  " &
               " FROM TmpReport INNER JOIN valute ON TmpReport.IDValuta = valute.Id " & _
                    "ORDER BY TmpReport.ContoReport, TmpReport.IDValuta;")

        End With


        ' The table is opened by name with a keyset cursor (1) and pessimistic locking (2), and
        ' only its first record is read.
        TblInput = "DateStampaBudget"

        rrcd0.Open(TblInput, cnn, 1, 2)
        ' If DateStampaBudget has no rows, MoveFirst raises an error and the handler sends control
        ' to the exit with no headings or data written.
        rrcd0.MoveFirst()

        ' numero is read before the IsNt checks below and later becomes part of the saved file
        ' name.
        numero = rrcd0!Number

        ' The header block layout is B1 Location, B2 Kind, D2 Revision, B4 Sedici, D4 Diciassette,
        ' F4 Number, B5 IdDateStart, D5 IdDateEnd and F5 Rate. When IsNt is true for a field, its
        ' cell keeps whatever the workbook already holds.
        If Not IsNt(rrcd0!Location) Then MyXl.Application.Cells(1, 2).Value = rrcd0!Location
        If Not IsNt(rrcd0!Kind) Then MyXl.Application.Cells(2, 2).Value = rrcd0!Kind
        If Not IsNt(rrcd0!Number) Then MyXl.Application.Cells(4, 6).Value = rrcd0!Number
        If Not IsNt(rrcd0!Sedici) Then MyXl.Application.Cells(4, 2).Value = rrcd0!Sedici
        If Not IsNt(rrcd0!Diciassette) Then MyXl.Application.Cells(4, 4).Value = rrcd0!Diciassette
        If Not IsNt(rrcd0!IdDateStart) Then MyXl.Application.Cells(5, 2).Value = rrcd0!IdDateStart
        If Not IsNt(rrcd0!IdDateEnd) Then MyXl.Application.Cells(5, 4).Value = rrcd0!IdDateEnd
        If Not IsNt(rrcd0!Revision) Then MyXl.Application.Cells(2, 4).Value = rrcd0!Revision
        If Not IsNt(rrcd0!Rate) Then MyXl.Application.Cells(5, 6).Value = rrcd0!Rate


        ' For each query column index N, the loop writes a heading in row 6, column N+1. For most
        ' columns it also writes a value from the DateStampaBudget record into row 7 of the same
        ' column. Cases 0 to 53 cover all 54 columns; an index without a case would get no
        ' heading.
        For N = 0 To rrcd30.Fields.Count - 1 Step 1
            Select Case N
                Case 0
                    MyXl.Application.Cells(6, N + 1).Value = "ContoReport"

                Case 1
                    MyXl.Application.Cells(6, N + 1).Value = "Descrizione"
                Case 2
                    MyXl.Application.Cells(6, N + 1).Value = " Valuta report"
                    If Not IsNt(rrcd0!Currency) Then MyXl.Application.Cells(7, N + 1).Value = rrcd0!Currency
                Case 3
                    MyXl.Application.Cells(6, N + 1).Value = " PContribution"
                    If Not IsNt(rrcd0!PContribution) Then MyXl.Application.Cells(7, N + 1).Value = rrcd0!PContribution
                Case 4
                    MyXl.Application.Cells(6, N + 1).Value = " Budget Proposal"
                Case 5
                    MyXl.Application.Cells(6, N + 1).Value = " Last Budget Approved "
                    If Not IsNt(rrcd0!zero) Then MyXl.Application.Cells(7, N + 1).Value = rrcd0!zero
                Case 6
                    ' Each Revision n column and the Budget Revised n column beside it read the
                    ' same DateStampaBudget field, so each pair shows the same value in row 7.
                    MyXl.Application.Cells(6, N + 1).Value = " Revision 1"
                    If Not IsNt(rrcd0!Undici) Then MyXl.Application.Cells(7, N + 1).Value = rrcd0!Undici

                Case 7
                    MyXl.Application.Cells(6, N + 1).Value = " Budget Revised 1"
                    If Not IsNt(rrcd0!Undici) Then MyXl.Application.Cells(7, N + 1).Value = rrcd0!Undici
                Case 8
                    MyXl.Application.Cells(6, N + 1).Value = " Revision 2"
                    If Not IsNt(rrcd0!dodici) Then MyXl.Application.Cells(7, N + 1).Value = rrcd0!dodici
                Case 9
                    MyXl.Application.Cells(6, N + 1).Value = " Budget Revised 2"
                    If Not IsNt(rrcd0!dodici) Then MyXl.Application.Cells(7, N + 1).Value = rrcd0!dodici

                Case 10
                    MyXl.Application.Cells(6, N + 1).Value = " Revision 3"
                    If Not IsNt(rrcd0!tredici) Then MyXl.Application.Cells(7, N + 1).Value = rrcd0!tredici
                Case 11
                    MyXl.Application.Cells(6, N + 1).Value = " Budget Revised 3"
                    If Not IsNt(rrcd0!tredici) Then MyXl.Application.Cells(7, N + 1).Value = rrcd0!tredici
                Case 12
                    MyXl.Application.Cells(6, N + 1).Value = " Revision 4"
                    If Not IsNt(rrcd0!quattordici) Then MyXl.Application.Cells(7, N + 1).Value = rrcd0!quattordici

                Case 13
                    MyXl.Application.Cells(6, N + 1).Value = " Budget Revised 4"
                    If Not IsNt(rrcd0!quattordici) Then MyXl.Application.Cells(7, N + 1).Value = rrcd0!quattordici

                Case 14
                    MyXl.Application.Cells(6, N + 1).Value = " Revision 5"
                    If Not IsNt(rrcd0!quindici) Then MyXl.Application.Cells(7, N + 1).Value = rrcd0!quindici
                Case 15
                    MyXl.Application.Cells(6, N + 1).Value = " Budget Revised 5"
                    If Not IsNt(rrcd0!quindici) Then MyXl.Application.Cells(7, N + 1).Value = rrcd0!quindici

                Case 16
                    MyXl.Application.Cells(6, N + 1).Value = " XRate"
                Case 17
                    ' Heading number k sits over field Budget_a_b, where b = (k+1)\2 and a is 1
                    ' for odd k and 2 for even k. For example, " Budget 3" at index 23 is
                    ' Budget_1_2 and " Budget 12" at index 50 is Budget_2_6. All three columns of
                    ' a group share one row-7 value.
                    MyXl.Application.Cells(6, N + 1).Value = " Budget 1"
                    If Not IsNt(rrcd0!Uno) Then MyXl.Application.Cells(7, N + 1).Value = rrcd0!Uno
                Case 18
                    MyXl.Application.Cells(6, N + 1).Value = " Expenses 1"
                    If Not IsNt(rrcd0!Uno) Then MyXl.Application.Cells(7, N + 1).Value = rrcd0!Uno
                Case 19
                    MyXl.Application.Cells(6, N + 1).Value = " euroexpenses 1"
                    If Not IsNt(rrcd0!Uno) Then MyXl.Application.Cells(7, N + 1).Value = rrcd0!Uno
                Case 20
                    MyXl.Application.Cells(6, N + 1).Value = " Budget 2"
                    If Not IsNt(rrcd0!Due) Then MyXl.Application.Cells(7, N + 1).Value = rrcd0!Due
                Case 21
                    MyXl.Application.Cells(6, N + 1).Value = " Expenses 2"
                    If Not IsNt(rrcd0!Due) Then MyXl.Application.Cells(7, N + 1).Value = rrcd0!Due
                Case 22
                    MyXl.Application.Cells(6, N + 1).Value = " euroexpenses 2"
                    If Not IsNt(rrcd0!Due) Then MyXl.Application.Cells(7, N + 1).Value = rrcd0!Due

                Case 23
                    MyXl.Application.Cells(6, N + 1).Value = " Budget 3"
                    If Not IsNt(rrcd0!Tre) Then MyXl.Application.Cells(7, N + 1).Value = rrcd0!Tre
                Case 24
                    MyXl.Application.Cells(6, N + 1).Value = " Expenses 3"
                    If Not IsNt(rrcd0!Tre) Then MyXl.Application.Cells(7, N + 1).Value = rrcd0!Tre
                Case 25
                    MyXl.Application.Cells(6, N + 1).Value = " euroexpenses 3"
                    If Not IsNt(rrcd0!Tre) Then MyXl.Application.Cells(7, N + 1).Value = rrcd0!Tre
                Case 26
                    MyXl.Application.Cells(6, N + 1).Value = " Budget 4"
                    If Not IsNt(rrcd0!Quattro) Then MyXl.Application.Cells(7, N + 1).Value = rrcd0!Quattro

                Case 27
                    MyXl.Application.Cells(6, N + 1).Value = " Expenses 4"
                    If Not IsNt(rrcd0!Quattro) Then MyXl.Application.Cells(7, N + 1).Value = rrcd0!Quattro

                Case 28
                    MyXl.Application.Cells(6, N + 1).Value = " euroexpenses 4"
                    If Not IsNt(rrcd0!Quattro) Then MyXl.Application.Cells(7, N + 1).Value = rrcd0!Quattro

                Case 29
                    MyXl.Application.Cells(6, N + 1).Value = " Budget 5"
                    If Not IsNt(rrcd0!Cinque) Then MyXl.Application.Cells(7, N + 1).Value = rrcd0!Cinque
                Case 30
                    MyXl.Application.Cells(6, N + 1).Value = " Expenses 5"
                    If Not IsNt(rrcd0!Cinque) Then MyXl.Application.Cells(7, N + 1).Value = rrcd0!Cinque
                Case 31
                    MyXl.Application.Cells(6, N + 1).Value = " euroexpenses 5"
                    If Not IsNt(rrcd0!Cinque) Then MyXl.Application.Cells(7, N + 1).Value = rrcd0!Cinque
                Case 32
                    MyXl.Application.Cells(6, N + 1).Value = " Budget 6"
                    If Not IsNt(rrcd0!Sei) Then MyXl.Application.Cells(7, N + 1).Value = rrcd0!Sei
                Case 33
                    MyXl.Application.Cells(6, N + 1).Value = " Expenses 6"
                    If Not IsNt(rrcd0!Sei) Then MyXl.Application.Cells(7, N + 1).Value = rrcd0!Sei
                Case 34
                    MyXl.Application.Cells(6, N + 1).Value = " euroexpenses 6 "
                    If Not IsNt(rrcd0!Sei) Then MyXl.Application.Cells(7, N + 1).Value = rrcd0!Sei

                Case 35
                    MyXl.Application.Cells(6, N + 1).Value = " Budget 7"
                    If Not IsNt(rrcd0!Sette) Then MyXl.Application.Cells(7, N + 1).Value = rrcd0!Sette
                Case 36
                    MyXl.Application.Cells(6, N + 1).Value = " Expenses 7"
                    If Not IsNt(rrcd0!Sette) Then MyXl.Application.Cells(7, N + 1).Value = rrcd0!Sette
                Case 37
                    MyXl.Application.Cells(6, N + 1).Value = " euroexpenses 7"
                    If Not IsNt(rrcd0!Sette) Then MyXl.Application.Cells(7, N + 1).Value = rrcd0!Sette

                Case 38
                    MyXl.Application.Cells(6, N + 1).Value = " Budget 8"
                    If Not IsNt(rrcd0!Otto) Then MyXl.Application.Cells(7, N + 1).Value = rrcd0!Otto
                Case 39
                    MyXl.Application.Cells(6, N + 1).Value = " Expenses 8"
                    If Not IsNt(rrcd0!Otto) Then MyXl.Application.Cells(7, N + 1).Value = rrcd0!Otto
                Case 40
                    MyXl.Application.Cells(6, N + 1).Value = " euroexpenses 8"
                    If Not IsNt(rrcd0!Otto) Then MyXl.Application.Cells(7, N + 1).Value = rrcd0!Otto

                Case 41
                    MyXl.Application.Cells(6, N + 1).Value = " Budget 9"
                    If Not IsNt(rrcd0!Nove) Then MyXl.Application.Cells(7, N + 1).Value = rrcd0!Nove
                Case 42
                    MyXl.Application.Cells(6, N + 1).Value = " Expenses 9"
                    If Not IsNt(rrcd0!Nove) Then MyXl.Application.Cells(7, N + 1).Value = rrcd0!Nove
                Case 43
                    MyXl.Application.Cells(6, N + 1).Value = " euroexpenses 9"
                    If Not IsNt(rrcd0!Nove) Then MyXl.Application.Cells(7, N + 1).Value = rrcd0!Nove

                Case 44
                    MyXl.Application.Cells(6, N + 1).Value = " Budget 10"
                    If Not IsNt(rrcd0!Dieci) Then MyXl.Application.Cells(7, N + 1).Value = rrcd0!Dieci
                Case 45
                    MyXl.Application.Cells(6, N + 1).Value = " Expenses 10"
                    If Not IsNt(rrcd0!Dieci) Then MyXl.Application.Cells(7, N + 1).Value = rrcd0!Dieci
                Case 46
                    MyXl.Application.Cells(6, N + 1).Value = " euroexpenses 10"
                    If Not IsNt(rrcd0!Dieci) Then MyXl.Application.Cells(7, N + 1).Value = rrcd0!Dieci

                Case 47
                    ' Groups 11 and 12 and the final contribution column get only headings; their
                    ' row-7 cells keep the workbook's contents.
                    MyXl.Application.Cells(6, N + 1).Value = " Budget 11"
                Case 48
                    MyXl.Application.Cells(6, N + 1).Value = " Expenses 11"
                Case 49
                    MyXl.Application.Cells(6, N + 1).Value = " euroexpenses 11"
                Case 50
                    MyXl.Application.Cells(6, N + 1).Value = " Budget 12"
                Case 51
                    MyXl.Application.Cells(6, N + 1).Value = " Expenses 12"
                Case 52
                    MyXl.Application.Cells(6, N + 1).Value = " euroexpenses 12 "
                Case 53
                    MyXl.Application.Cells(6, N + 1).Value = " Contributo ONG "

            End Select


        Next

        ' From here on, errors are skipped one statement at a time instead of jumping to the exit,
        ' so a cell that fails to take a value does not stop the rest of the report.
        On Error Resume Next
        ' When the query returns no records, the data, border and close steps are all skipped and
        ' control falls through to the exit.
        If rrcd30.RecordCount > 0 Then
            With rrcd30
                ' Passi is the share of the total that one record represents; for example, 4
                ' records give 0.25. Passo_attuale starts at 0.
                Passi = CDec(1 / .RecordCount)
                Passo_attuale = CDec(0)
                ' z is incremented before each record is written, so the first record lands in row
                ' 9 and row 8 stays empty between the row-7 values and the data.
                z = 8
                For i = 1 To .RecordCount Step 1

                    z = z + 1
                    For N = 0 To rrcd30.Fields.Count - 1
                        ' Query field N goes to column N+1, which keeps each data column under the
                        ' matching row-6 heading.
                        MyXl.Application.Cells(z, N + 1).Value = rrcd30.Fields(N).Value
                    Next
                    ' The loop is counted by RecordCount rather than checking EOF, so it depends
                    ' on the client-side cursor's count.
                    .MoveNext()
                Next
            End With
            rrcd30.Close()

            ' When the For loop ends, N equals Fields.Count (54) and z is the last row written.
            ' With 3 records the range runs from A7 to Lettera(54) & "11", covering the row-7
            ' values, the empty row 8 and all the data.
            xlSheet.Range("A7:" & Lettera(N) & z).Select()

            ' Diagonal lines are removed first. The following blocks then draw thin continuous
            ' borders on the outer edges and between the columns of the selected block.
            With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlDiagonalDown)
                .LineStyle = Microsoft.Office.Interop.Excel.Constants.xlNone
            End With


            With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlDiagonalUp)
                .LineStyle = Microsoft.Office.Interop.Excel.Constants.xlNone
            End With

            With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft)
                .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                .ColorIndex = Microsoft.Office.Interop.Excel.Constants.xlAutomatic
            End With

            With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop)
                .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                .ColorIndex = Microsoft.Office.Interop.Excel.Constants.xlAutomatic
            End With
            With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom)
                .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                .ColorIndex = Microsoft.Office.Interop.Excel.Constants.xlAutomatic
            End With

            With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight)
                .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                .ColorIndex = Microsoft.Office.Interop.Excel.Constants.xlAutomatic
            End With

            With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideVertical)
                .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
                .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
                .ColorIndex = Microsoft.Office.Interop.Excel.Constants.xlAutomatic

            End With
            With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideHorizontal)
            End With
        End If
' Control reaches this point by falling through after a normal run, or from Uscita2 after an
' error. Resume Next here keeps a failure in hiding, naming or saving from stopping the steps
' after it.
Uscita:
        On Error Resume Next
        Mid(L, 1, 1) = "C"

        MyXl.Application.Visible = False

        Dim f As String
        ' The file name is L, then the report number taken from DateStampaBudget, then
        ' ReportBudget.xlsx; it goes through Controlla_stringa before SalvaXls uses it.
        f = L & numero & "ReportBudget.xlsx"

        f = Controlla_stringa(f)

        SalvaXls(f)
        Close_rrcd()
        ' Exit Sub stops the normal path from running into Uscita2, where Resume with no active
        ' error would raise an error of its own.
        Exit Sub
Uscita2:
        ' Resume ends error handling and continues at Uscita, where the exit block's own On Error
        ' Resume Next then applies.
        Resume Uscita
    End Sub

End Module
