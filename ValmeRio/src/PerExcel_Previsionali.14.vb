' Builds the yearly cash-forecast sheet for the site F_sede in an Excel workbook that is already
' open. The sheet has three parts: a summary block in rows 2 to 10, one row per project from row
' 13, and a block of overhead-recovery rows after that. Column E holds labels, and columns F/G,
' the twelve month pairs H/I to AD/AE, and AF/AG each take one value from a forecast-style source
' and one from an actual-style source. Figures come from the F_ helper functions and from two ADO
' queries read in turn through the shared recordset dAtt on connection cn. Each pair's opening is
' a formula that points at the previous pair's row-8 closing. Row 7 is written last because it
' sums every detail row, so both detail loops must finish before it.
Imports Microsoft.Office.Interop.Excel
Imports Constants = Microsoft.Office.Interop.Excel.Constants

Partial Module PerExcel_Previsionali


    ''' <summary>
    ''' SiNo True writes to PrevisionaleRiepProgettiCash and False to PrevisionaleRiepilogoProgetti.
    ''' SiNo is also passed to StringaRiepOngProgetto and F_SpesoMensileProgetto, and when False it
    ''' adds the tipocontributo column. AnnoPrev, F_sede, MyXl, xlSheet, cn and dAtt are
    ''' module-level state that must be set before the call.
    ''' </summary>
    Public Sub EsportaDettPrevisionaleProgettiSede(Optional ByRef SiNo As Boolean = False)
        ' Until the project query is opened, any failing Excel or helper call is skipped silently
        ' and the next statement runs, so a value that cannot be computed leaves its cell as it
        ' was instead of stopping the export.
        On Error Resume Next
        Dim i As Integer
        Dim j As Integer
        Dim Mdatat As Date
        Dim qt As Integer
        Dim r As Double
        Dim s As Double
        Dim TIdProgetto As Integer
        Dim mmpr As Integer
        Dim Mme As Integer
        Dim ddddD As String
        Dim MeseInizio As Integer
        Dim MeseFine As Integer


        If SiNo = True Then
            FocusSheet("PrevisionaleRiepProgettiCash")
        Else
            FocusSheet("PrevisionaleRiepilogoProgetti")
        End If

        ' Selecting every cell makes both font blocks below apply to the whole sheet; the second
        ' one repeats the first and adds size 8.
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

        ' Two inserts at row 9 push the rows that were at 9 and below down by two; the new rows 9
        ' and 10 become the Introiti dal Donor and Debiti v/Fornitori lines.
        With MyXl.Application
            .Rows("9:9").Select()
            .Selection.Insert(shift:=XlDirection.xlDown)


            .Rows("9:9").Select()
            .Selection.Insert(shift:=XlDirection.xlDown)


            .Rows("9:10").Select()
            .Selection.Interior.ColorIndex = 44

        End With

        MyXl.Application.Rows("9:10").Select()
        With MyXl.Application.Selection
            .HorizontalAlignment = Constants.xlBoth
            .VerticalAlignment = Constants.xlBottom
            .WrapText = True
            .Orientation = 0
            .AddIndent = False
            .IndentLevel = 0
            .ShrinkToFit = False
            .ReadingOrder = Constants.xlContext
            .MergeCells = True
        End With

        ' The MergeCells set just above is undone here, so rows 9:10 end up unmerged but keep the
        ' alignment and wrap settings; the borders then draw a grid around every cell of the two
        ' rows.
        MyXl.Application.Selection.UnMerge()
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlEdgeLeft)
            .LineStyle = XlLineStyle.xlContinuous
            .Weight = XlBorderWeight.xlThin
            .ColorIndex = Constants.xlAutomatic
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlEdgeTop)
            .LineStyle = XlLineStyle.xlContinuous
            .Weight = XlBorderWeight.xlThin
            .ColorIndex = Constants.xlAutomatic
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlEdgeBottom)
            .LineStyle = XlLineStyle.xlContinuous
            .Weight = XlBorderWeight.xlThin
            .ColorIndex = Constants.xlAutomatic
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlEdgeRight)
            .LineStyle = XlLineStyle.xlContinuous
            .Weight = XlBorderWeight.xlThin
            .ColorIndex = Constants.xlAutomatic
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlInsideVertical)
            .LineStyle = XlLineStyle.xlContinuous
            .Weight = XlBorderWeight.xlThin
            .ColorIndex = Constants.xlAutomatic
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlInsideHorizontal)
            .LineStyle = XlLineStyle.xlContinuous
            .Weight = XlBorderWeight.xlThin
            .ColorIndex = Constants.xlAutomatic
        End With
        MyXl.Application.Rows("9:10").Select()
        MyXl.Application.Selection.Interior.ColorIndex = 44

        ' Column E holds the summary labels; the row-7 label is written only at the end, together
        ' with its formulas, which depend on the last detail row.
        MyXl.Application.Cells(2, 5).Value = "Apertura"
        MyXl.Application.Cells(3, 5).Value = "Introiti"
        MyXl.Application.Cells(4, 5).Value = "Proventi Cash"
        MyXl.Application.Cells(5, 5).Value = "Pagamenti Cash di Debiti "
        MyXl.Application.Cells(10, 5).Value = "Debiti v/Fornitori"

        MyXl.Application.Cells(9, 5).Value = "Introiti dal Donor"

        'apertura 
        Mdatat = DateSerial(AnnoPrev, 1, 1)
        MyXl.Application.Cells(2, 5).Font.Bold = True
        MyXl.Application.Cells(2, 5).Select()
        MyXl.Application.Selection.Interior.ColorIndex = 37
        MyXl.Application.Cells(2, 6).Font.Bold = True
        MyXl.Application.Cells(2, 6).Select()
        MyXl.Application.Selection.Interior.ColorIndex = 37
        MyXl.Application.Cells(2, 7).Font.Bold = True
        MyXl.Application.Cells(2, 7).Select()
        MyXl.Application.Selection.Interior.ColorIndex = 37


        ' F_RiportoCash gets the same 1 January date with its two flags swapped: (True, False) for
        ' F2 and (False, True) for G2. Both cells are bold with fill 37, like E2.
        MyXl.Application.Cells(2, 6).Value = F_RiportoCash(Mdatat, F_sede, True, False)
        MyXl.Application.Cells(2, 7).Value = F_RiportoCash(Mdatat, F_sede, False, True)


        'introiti

        MyXl.Application.Cells(3, 6).Value = F_PrevisioneIntroitiSede(0, AnnoPrev, F_sede, True, False)
        MyXl.Application.Cells(3, 7).Value = 0
        ' Rows 3 and 9 carry the same income figures, but only row 3 falls inside the row-8
        ' formula (rows 2 to 6); row 9 is outside that sum. In this opening pair G3 is 0 while G9
        ' comes from F_IntroitiRealiSede.
        MyXl.Application.Cells(9, 6).Value = F_PrevisioneIntroitiSede(0, AnnoPrev, F_sede, True, False)
        MyXl.Application.Cells(9, 7).Value = F_IntroitiRealiSede(Mdatat, F_sede, True, False)
        'proventi cash
        MyXl.Application.Cells(4, 6).Value = 0
        MyXl.Application.Cells(4, 7).Value = 0
        ' Row 10 gets a computed value only in the second column of each pair, from
        ' F_DebitiCrediti; like row 9 it does not enter the row-8 closing.
        MyXl.Application.Cells(10, 7).Value = F_DebitiCrediti(Mdatat, F_sede, True, False, 0.0#)

        MyXl.Application.Cells(8, 6).Select()
        ' R1C1 closing formula: from row 8, R[-6] to R[-2] covers rows 2 to 6 and R[-1] is row 7,
        ' so row 8 = rows 2+3+4+5+6 minus row 7 (Oneri progetto). Example: opening 1000, income
        ' 300, proceeds 50, payments 0, row 6 empty and Oneri 400 give 950.
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[-6]C:R[-2]C)-R[-1]C"
        MyXl.Application.Cells(8, 7).Select()
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[-6]C:R[-2]C)-R[-1]C"
        ' i is the column just before a pair, and month qt writes to i+2 and i+3. With i starting
        ' at 6 and stepping by 2, that is columns 6+2·qt and 7+2·qt, so January lands in H/I (8/9)
        ' and December in AD/AE (30/31).
        i = 6
        For qt = 1 To 12

            ' Day 0 of month qt+1 is the last day of month qt. For qt = 12, DateSerial rolls month
            ' 13 over to 31 December of AnnoPrev, and Mdatat still holds that date after the loop.
            Mdatat = DateSerial(AnnoPrev, qt + 1, 0)

            ' Row 2 of each pair is a formula pointing two columns left at row 8, so each month
            ' opens with the closing of the preceding pair. H2 reads F8 and I2 reads G8, and the
            ' chain recalculates whenever an earlier cell changes.
            Stringa = Lettera(i + 2) & "2"         ' evidenzio le celle

            MyXl.Application().Range(Stringa).Select()
            MyXl.Application().ActiveCell.FormulaR1C1 = "=R[6]C[-2]"
            Stringa = Lettera(i + 3) & "2"         ' evidenzio le celle

            MyXl.Application().Range(Stringa).Select()
            MyXl.Application().ActiveCell.FormulaR1C1 = "=R[6]C[-2]"
            ' r passes the month number to F_PrevisioneIntroitiSede, which takes a month index;
            ' the other helpers in the loop take the month-end date Mdatat instead.
            r = qt
            MyXl.Application.Cells(3, i + 2).Value = F_PrevisioneIntroitiSede(r, AnnoPrev, F_sede, False, False)
            MyXl.Application.Cells(9, i + 2).Value = F_PrevisioneIntroitiSede(r, AnnoPrev, F_sede, False, False)
            MyXl.Application.Cells(3, i + 3).Value = F_IntroitiRealiSede(Mdatat, F_sede, False, False)
            MyXl.Application.Cells(9, i + 3).Value = F_IntroitiRealiSede(Mdatat, F_sede, False, False)
            ' The first column of rows 4, 5 and 10 is always 0. Only the second column gets
            ' computed values, from F_ProventiCashReali, F_PagamentiCashDebiti and F_DebitiCrediti
            ' at the month-end date, each with the same trailing 0.0# argument.
            MyXl.Application.Cells(4, i + 2).Value = 0
            MyXl.Application.Cells(4, i + 3).Value = F_ProventiCashReali(Mdatat, F_sede, False, False, 0.0#)
            MyXl.Application.Cells(5, i + 2).Value = 0
            MyXl.Application.Cells(5, i + 3).Value = F_PagamentiCashDebiti(Mdatat, F_sede, False, False, 0.0#)
            MyXl.Application.Cells(10, i + 2).Value = 0
            MyXl.Application.Cells(10, i + 3).Value = F_DebitiCrediti(Mdatat, F_sede, False, False, 0.0#)

            MyXl.Application.Cells(8, i + 2).Select()
            MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[-6]C:R[-2]C)-R[-1]C"
            MyXl.Application.Cells(8, i + 3).Select()
            MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[-6]C:R[-2]C)-R[-1]C"
            i = i + 2
        Next

        ' After the loop i is 30, so the closing pair is columns 32 and 33 (AF/AG). It opens from
        ' the December pair's row 8 (AD8/AE8), and rows 3 and 9 are filled with the last flag set
        ' to True.
        Stringa = Lettera(i + 2) & "2"         ' evidenzio le celle

        MyXl.Application().Range(Stringa).Select()
        MyXl.Application().ActiveCell.FormulaR1C1 = "=R[6]C[-2]"
        Stringa = Lettera(i + 3) & "2"         ' evidenzio le celle

        MyXl.Application().Range(Stringa).Select()
        MyXl.Application().ActiveCell.FormulaR1C1 = "=R[6]C[-2]"
        MyXl.Application.Cells(3, i + 2).Value = F_PrevisioneIntroitiSede(0, AnnoPrev, F_sede, False, True)
        MyXl.Application.Cells(3, i + 3).Value = F_IntroitiRealiSede(Mdatat, F_sede, False, True)
        MyXl.Application.Cells(9, i + 2).Value = F_PrevisioneIntroitiSede(0, AnnoPrev, F_sede, False, True)
        MyXl.Application.Cells(9, i + 3).Value = F_IntroitiRealiSede(Mdatat, F_sede, False, True)

        MyXl.Application.Cells(4, i + 2).Value = 0
        MyXl.Application.Cells(4, i + 3).Value = 0

        MyXl.Application.Cells(8, i + 2).Select()
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[-6]C:R[-2]C)-R[-1]C"
        MyXl.Application.Cells(8, i + 3).Select()
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[-6]C:R[-2]C)-R[-1]C"

        ' Error handling is switched off before the query opens, so a failure to open the
        ' StringaRiepOngProgetto recordset is raised to the caller instead of being skipped. From
        ' the next statement on, errors go to MALE.
        On Error GoTo 0
        dAtt.Open(StringaRiepOngProgetto(SiNo), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)

        On Error GoTo MALE
        rrD = 0


        ' With no project rows the sub returns here: the summary block stays written, but the
        ' Oneri progetto label, the row-7 formulas and the final formatting of rows 2 to 10 are
        ' never applied.
        If dAtt.EOF = True Then
            dAtt.Close()
            Exit Sub
        End If
        dAtt.MoveFirst()
        arrayRigheD(0) = 0
        i = 1
        j = 1
        ' j is the last row written. Starting it at 12 puts the first project on row 13, below the
        ' summary block that ends at row 10.
        j = 12
        s = 0
        ddddD = ""
        ' TIdProgetto holds the previous record's idproposta; starting it at 0 makes the first
        ' record count as a new project.
        TIdProgetto = 0
        mmpr = 0
        Mme = j
        ' One sheet row per project record, written across columns E to AG, and to AH on the
        ' non-cash sheet.
        Do Until dAtt.EOF = True

            qt = 0

            ' Each record restarts at column E (i = 5) and walks the same column pairs as the
            ' summary block: MesiPrec and its actual in F/G, mese1 to Mese12 with their actuals in
            ' H to AE, then Mesifuturi and its actual in AF/AG.
            i = 4
            j = j + 1
            i = 4
            i = i + 1



            MyXl.Application.Cells(j, i).Select()
            MyXl.Application.Cells(j, i).Value = dAtt.Fields("Progetto").Value
            i = i + 1

            ' Records whose idproposta equals 10000001 leave the MesiPrec and Mesifuturi cells
            ' empty, but they are still bolded and coloured, and they keep their monthly
            ' forecasts.
            If Not dAtt.Fields("idproposta").Value = 10000001 Then
                MyXl.Application.Cells(j, i).Value = dAtt.Fields("MesiPrec").Value
            End If
            MyXl.Application.Cells(j, i).Font.Bold = True
            MyXl.Application.Cells(j, i).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37
            i = i + 1

            ' By VB precedence this reads IsNt(TIdProgetto) Or ((Not TIdProgetto = id) And (Not id
            ' = 10000001)), so when IsNt is True the cell is written even for 10000001.
            ' Actual-spend cells are written only on the first of consecutive rows with the same
            ' idproposta, which keeps the row-7 sums from counting one project's spending twice.
            If IsNt(TIdProgetto) Or Not TIdProgetto = dAtt.Fields("idproposta").Value And Not dAtt.Fields("idproposta").Value = 10000001 Then
                MyXl.Application.Cells(j, i).Value = (F_SpesoMensileProgetto(dAtt.Fields("idproposta").Value, DateSerial(AnnoPrev, 1, 1), True, False, SiNo, 0.0#))
            End If
            i = i + 1


            ' The forecast for month m comes from field mese m and goes to column 6+2·m. The cell
            ' right after it gets F_SpesoMensileProgetto for the first day of month m, with both
            ' flags False and SiNo passed through.
            MyXl.Application.Cells(j, i).Value = dAtt.Fields("mese1").Value
            MyXl.Application.Cells(j, i).Font.Bold = True
            MyXl.Application.Cells(j, i).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37
            i = i + 1
            ' The monthly tests leave out the 10000001 check, so those records still get monthly
            ' actuals whenever idproposta changes from the previous row.
            If IsNt(TIdProgetto) Or Not TIdProgetto = dAtt.Fields("idproposta").Value Then
                MyXl.Application.Cells(j, i).Value = (F_SpesoMensileProgetto(dAtt.Fields("idproposta").Value, DateSerial(AnnoPrev, 1, 1), False, False, SiNo, 0.0#))
            End If
            i = i + 1


            MyXl.Application.Cells(j, i).Value = dAtt.Fields("mese2").Value
            MyXl.Application.Cells(j, i).Font.Bold = True
            MyXl.Application.Cells(j, i).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37
            i = i + 1
            If IsNt(TIdProgetto) Or Not TIdProgetto = dAtt.Fields("idproposta").Value Then
                MyXl.Application.Cells(j, i).Value = (F_SpesoMensileProgetto(dAtt.Fields("idproposta").Value, DateSerial(AnnoPrev, 2, 1), False, False, SiNo, 0.0#))
            End If
            i = i + 1


            MyXl.Application.Cells(j, i).Value = dAtt.Fields("mese3").Value
            MyXl.Application.Cells(j, i).Font.Bold = True
            MyXl.Application.Cells(j, i).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37
            i = i + 1
            If IsNt(TIdProgetto) Or Not TIdProgetto = dAtt.Fields("idproposta").Value Then
                MyXl.Application.Cells(j, i).Value = F_SpesoMensileProgetto(dAtt.Fields("idproposta").Value, DateSerial(AnnoPrev, 3, 1), False, False, SiNo, 0.0#)
            End If
            i = i + 1


            MyXl.Application.Cells(j, i).Value = dAtt.Fields("mese4").Value
            MyXl.Application.Cells(j, i).Font.Bold = True
            MyXl.Application.Cells(j, i).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37
            i = i + 1
            If IsNt(TIdProgetto) Or Not TIdProgetto = dAtt.Fields("idproposta").Value Then
                MyXl.Application.Cells(j, i).Value = (F_SpesoMensileProgetto(dAtt.Fields("idproposta").Value, DateSerial(AnnoPrev, 4, 1), False, False, SiNo, 0.0#))
            End If

            i = i + 1


            MyXl.Application.Cells(j, i).Value = dAtt.Fields("Mese5").Value
            MyXl.Application.Cells(j, i).Font.Bold = True
            MyXl.Application.Cells(j, i).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37

            i = i + 1
            If IsNt(TIdProgetto) Or Not TIdProgetto = dAtt.Fields("idproposta").Value Then
                MyXl.Application.Cells(j, i).Value = (F_SpesoMensileProgetto(dAtt.Fields("idproposta").Value, DateSerial(AnnoPrev, 5, 1), False, False, SiNo, 0.0#))
            End If
            i = i + 1


            MyXl.Application.Cells(j, i).Value = dAtt.Fields("Mese6").Value
            MyXl.Application.Cells(j, i).Font.Bold = True
            MyXl.Application.Cells(j, i).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37

            i = i + 1
            If IsNt(TIdProgetto) Or Not TIdProgetto = dAtt.Fields("idproposta").Value Then
                MyXl.Application.Cells(j, i).Value = (F_SpesoMensileProgetto(dAtt.Fields("idproposta").Value, DateSerial(AnnoPrev, 6, 1), False, False, SiNo, 0.0#))
            End If

            i = i + 1


            MyXl.Application.Cells(j, i).Value = dAtt.Fields("Mese7").Value
            MyXl.Application.Cells(j, i).Font.Bold = True
            MyXl.Application.Cells(j, i).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37

            i = i + 1
            If IsNt(TIdProgetto) Or Not TIdProgetto = dAtt.Fields("idproposta").Value Then
                MyXl.Application.Cells(j, i).Value = (F_SpesoMensileProgetto(dAtt.Fields("idproposta").Value, DateSerial(AnnoPrev, 7, 1), False, False, SiNo, 0.0#))
            End If

            i = i + 1


            MyXl.Application.Cells(j, i).Value = dAtt.Fields("Mese8").Value
            MyXl.Application.Cells(j, i).Font.Bold = True
            MyXl.Application.Cells(j, i).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37

            i = i + 1
            If IsNt(TIdProgetto) Or Not TIdProgetto = dAtt.Fields("idproposta").Value Then
                MyXl.Application.Cells(j, i).Value = (F_SpesoMensileProgetto(dAtt.Fields("idproposta").Value, DateSerial(AnnoPrev, 8, 1), False, False, SiNo, 0.0#))
            End If

            i = i + 1


            MyXl.Application.Cells(j, i).Value = dAtt.Fields("Mese9").Value
            MyXl.Application.Cells(j, i).Font.Bold = True
            MyXl.Application.Cells(j, i).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37

            i = i + 1
            If IsNt(TIdProgetto) Or Not TIdProgetto = dAtt.Fields("idproposta").Value Then
                MyXl.Application.Cells(j, i).Value = (F_SpesoMensileProgetto(dAtt.Fields("idproposta").Value, DateSerial(AnnoPrev, 9, 1), False, False, SiNo, 0.0#))
            End If
            i = i + 1


            MyXl.Application.Cells(j, i).Value = dAtt.Fields("Mese10").Value
            MyXl.Application.Cells(j, i).Font.Bold = True
            MyXl.Application.Cells(j, i).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37

            i = i + 1
            If IsNt(TIdProgetto) Or Not TIdProgetto = dAtt.Fields("idproposta").Value Then
                MyXl.Application.Cells(j, i).Value = (F_SpesoMensileProgetto(dAtt.Fields("idproposta").Value, DateSerial(AnnoPrev, 10, 1), False, False, SiNo, 0.0#))
            End If

            i = i + 1


            MyXl.Application.Cells(j, i).Value = dAtt.Fields("Mese11").Value
            MyXl.Application.Cells(j, i).Font.Bold = True
            MyXl.Application.Cells(j, i).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37

            i = i + 1
            If IsNt(TIdProgetto) Or Not TIdProgetto = dAtt.Fields("idproposta").Value Then
                MyXl.Application.Cells(j, i).Value = (F_SpesoMensileProgetto(dAtt.Fields("idproposta").Value, DateSerial(AnnoPrev, 11, 1), False, False, SiNo, 0.0#))
            End If

            i = i + 1


            MyXl.Application.Cells(j, i).Value = dAtt.Fields("Mese12").Value
            MyXl.Application.Cells(j, i).Font.Bold = True
            MyXl.Application.Cells(j, i).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37

            i = i + 1
            If IsNt(TIdProgetto) Or Not TIdProgetto = dAtt.Fields("idproposta").Value Then
                MyXl.Application.Cells(j, i).Value = (F_SpesoMensileProgetto(dAtt.Fields("idproposta").Value, DateSerial(AnnoPrev, 12, 1), False, False, SiNo, 0.0#))
            End If


            ' Column 32 (AF) takes Mesifuturi, the same column the summary block uses for its
            ' closing pair.
            i = i + 1

            If Not dAtt.Fields("idproposta").Value = 10000001 Then
                MyXl.Application.Cells(j, i).Value = dAtt.Fields("Mesifuturi").Value
            End If

            MyXl.Application.Cells(j, i).Font.Bold = True
            MyXl.Application.Cells(j, i).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37



            i = i + 1

            ' Same grouping as the column-7 test. With the last flag True, the call fills column
            ' 33 (AG), still dated 1 January of AnnoPrev.
            If IsNt(TIdProgetto) Or Not TIdProgetto = dAtt.Fields("idproposta").Value And Not dAtt.Fields("idproposta").Value = 10000001 Then
                MyXl.Application.Cells(j, i).Value = (F_SpesoMensileProgetto(dAtt.Fields("idproposta").Value, DateSerial(AnnoPrev, 1, 1), False, True, SiNo, 0.0#))
            End If
            ' Only the non-cash sheet gets tipocontributo, in column 34 (AH), which lies outside
            ' the F:AG columns summed in row 7.
            If SiNo = False Then
                i = i + 1
                MyXl.Application.Cells(j, i).Value = dAtt.Fields("tipocontributo").Value
            End If

            ' Updated after the row is written, so the next record is compared with this one. The
            ' single-write rule works only if records of the same project arrive next to each
            ' other.
            TIdProgetto = dAtt.Fields("idproposta").Value
            dAtt.MoveNext()
        Loop

        rrD = 0

        dAtt.Close()

        ' Second query: overhead-recovery entries whose DataInizio falls in AnnoPrev, ordered by
        ' project, project account and start date, read through the same dAtt object that was
        ' closed above.
        ssq = "SELECT "

        ssq = ssq & " ProgettiDettaglioRecuperi.IdValutaOrigine,"
        ssq = ssq & " ProgettiDettaglioRecuperi.IdValuta , "

        ssq = ssq & " ProgettiDettaglioRecuperi.IdContoOng, "
        ssq = ssq & " ProgettiDettaglioRecuperi.IdProgetto,"
        ssq = ssq & " ProgettiDettaglioRecuperi.IdContoProgetto, "
        ssq = ssq & " ProgettiDettaglioRecuperi.IdSede,"
        ssq = ssq & " ProgettiDettaglioRecuperi.Descrizione as DesRecupero, "
        ssq = ssq & " ProgettiDettaglioRecuperi.dataInizio, "
        ssq = ssq & " ProgettiDettaglioRecuperi.dataFine,"
        ssq = ssq & " ProgettiDettaglioRecuperi.ValMensile,"
        ssq = ssq & " ProgettiDettaglioRecuperi.EuroMensile, "
        ssq = ssq & " ProgettiDettaglioRecuperi.Valore,"
        ssq = ssq & " ProgettiDettaglioRecuperi.Euro"
        ssq = ssq & " FROM  "
        ssq = ssq & " ProgettiDettaglioRecuperi  "
        ssq = ssq & " where year(DataInizio) = " & AnnoPrev
        ssq = ssq & " order by"
        ssq = ssq & " ProgettiDettaglioRecuperi.IdProgetto,"
        ssq = ssq & " idcontoprogetto, "
        ssq = ssq & " ProgettiDettaglioRecuperi.dataInizio "


        dAtt.Open(ssq, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)


        MyXl.Application.Visible = True
        ' When recovery entries exist, j advances by 3: two blank rows separate them from the last
        ' project row, and the third row holds the section label. Each entry then takes the next
        ' row.
        If Not dAtt.EOF Then

            dAtt.MoveFirst()
            j = j + 3
            MyXl.Application.Cells(j, 5).Value = "Recupero Oneri di struttura"
        End If
        ' Every recovery entry gets its own row, even when several belong to the same project;
        ' values land only in the first column of each month pair.
        Do Until dAtt.EOF = True
            qt = 0

            i = 0
            j = j + 1
            With MyXl.Application
                .Cells(j, 5).Select()
                ' Column E shows the project's titolobreve, looked up by idprogetto through
                ' CaricaValore.
                .Cells(j, 5).Value = CaricaValore("progetti", "titolobreve", "id", dAtt.Fields("idprogetto").Value)
                Stringa = DateDiff(DateInterval.Month, dAtt.Fields("DataInizio").Value, dAtt.Fields("DataFine").Value) + 1

                ' Example: DataInizio in March and DataFine in June of the following year give
                ' MeseInizio 3 and MeseFine 12. i then starts at 11, and values go to columns 12
                ' (L) through 30 (AD), the first column of the March to December pairs.
                MeseInizio = Month(dAtt.Fields("DataInizio").Value)
                MeseFine = If(Year(dAtt.Fields("DataFine").Value) > AnnoPrev, 12, Month(dAtt.Fields("DataFine").Value))
                i = 5 + 2 * MeseInizio
                ' One value per month from MeseInizio to MeseFine; a DataFine after AnnoPrev runs
                ' to December.
                For qt = MeseInizio To MeseFine

                    ' i starts two columns per month before MeseInizio's pair and advances twice per
                    ' month, so values land in the even (forecast) column of their own month.
                    i = i + 1
                    '                    evidenzio le celle
                    If dAtt.Fields("IdValuta").Value > 1001 Then
                        ' Entries with IdValuta above 1001 are divided by TassoInforEuro for that
                        ' currency at the end of month qt of the start year. Both branches negate
                        ' the amount, so these rows lower the row-7 totals. Example: ValMensile
                        ' 600 at a rate of 1.5 writes −400, while with IdValuta 1001 or less, 600
                        ' writes −600.
                        .Cells(j, i).Value = (dAtt.Fields("ValMensile").Value / TassoInforEuro(dAtt.Fields("IdValuta").Value, DateSerial(Year(dAtt.Fields("DataInizio").Value), qt + 1, 0))) * -1


                    Else
                        .Cells(j, i).Value = dAtt.Fields("ValMensile").Value * -1
                    End If
                    MyXl.Application.Cells(j, i).Font.Bold = True


                    ' This second increment steps over the pair's second column, so consecutive
                    ' months stay two columns apart.
                    i = i + 1
                Next

                ' Fill 37 is applied to F:AF of the row whatever months actually received values.
                ssq = "F" & j & ":AF" & j
                .Range(ssq).Select()
                .Selection.Interior.ColorIndex = 37
            End With
            dAtt.MoveNext()
        Loop
        dAtt.Close()


        ' Row 7 is written last because its SUM range ends at j, the last row used by the project
        ' or recovery section.
        MyXl.Application.Cells(7, 5).Value = "Oneri progetto"
        MyXl.Application.Cells(7, 5).Font.Bold = True

        xlSheet.Range("F7").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        ' From row 7, R[5] is row 12 and R[j−7] is row j, so each column from F to AG sums rows 12
        ' through j. Example: with the last recovery row at j = 25 the formula is
        ' =SUM(R[5]C:R[18]C), covering rows 12 to 25, project and recovery rows alike.
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & j - 7 & "]C)"
        xlSheet.Range("G7").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & j - 7 & "]C)"

        xlSheet.Range("H7").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & j - 7 & "]C)"

        xlSheet.Range("I7").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & j - 7 & "]C)"

        xlSheet.Range("J7").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & j - 7 & "]C)"


        xlSheet.Range("K7").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & j - 7 & "]C)"
        xlSheet.Range("L7").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & j - 7 & "]C)"
        xlSheet.Range("M7").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & j - 7 & "]C)"

        xlSheet.Range("N7").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & j - 7 & "]C)"

        xlSheet.Range("O7").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & j - 7 & "]C)"
        xlSheet.Range("P7").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & j - 7 & "]C)"
        xlSheet.Range("Q7").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & j - 7 & "]C)"

        xlSheet.Range("R7").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & j - 7 & "]C)"
        xlSheet.Range("S7").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & j - 7 & "]C)"
        xlSheet.Range("T7").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & j - 7 & "]C)"
        xlSheet.Range("U7").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & j - 7 & "]C)"
        xlSheet.Range("V7").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & j - 7 & "]C)"
        xlSheet.Range("W7").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & j - 7 & "]C)"
        xlSheet.Range("X7").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & j - 7 & "]C)"
        xlSheet.Range("Y7").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & j - 7 & "]C)"
        xlSheet.Range("Z7").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & j - 7 & "]C)"

        xlSheet.Range("AA7").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & j - 7 & "]C)"


        xlSheet.Range("AB7").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & j - 7 & "]C)"
        xlSheet.Range("AC7").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & j - 7 & "]C)"
        xlSheet.Range("AD7").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & j - 7 & "]C)"
        xlSheet.Range("AE7").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & j - 7 & "]C)"
        xlSheet.Range("AF7").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & j - 7 & "]C)"
        xlSheet.Range("AG7").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & j - 7 & "]C)"
        ' Rows 2 to 10, the summary block, are bolded and set to size 9, over the sheet-wide size
        ' 8 applied at the start. Row 8, the closing row, then gets its own fill.
        MyXl.Application.Rows("2:10").Select()
        MyXl.Application.Selection.Font.Bold = True

        With MyXl.Application.Selection.Font
            .Size = 9

            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = XlUnderlineStyle.xlUnderlineStyleNone
            .ColorIndex = Constants.xlAutomatic
        End With
        MyXl.Application.Rows("8:8").Select()
        MyXl.Application.Selection.Font.Bold = True

        MyXl.Application.Selection.Interior.ColorIndex = 43

        Exit Sub


' Handles errors raised after the project query opened. The message is shown, and Resume Next
' continues with the statement after the failing one, so a bad record or lookup skips only that
' step and the export carries on.
MALE:
        MsgBox(Err.Description)
        Resume Next

    End Sub

End Module
