' Builds a one-project cash forecast on an Excel sheet for the year in AnnoPrev. It reads the
' shared Id_Progetto, AnnoPrev and F_sede values and writes through MyXl, xlSheet and the dAtt
' recordset on cn. The routine formats the sheet, inserts four rows at row 9, then fills a cash
' summary in rows 2 to 12. That summary has an opening pair F/G, one column pair per month from
' H/I to AD/AE and a final pair AF/AG; row 9 of each column holds a balance formula and row 2
' links to the previous pair's balance. It then writes one row per record of the
' StringaRiepOngProgetto query from row 14 down, adds the project's structural-cost recoveries for
' the year, and finishes with row-8 sums over all those rows.
Imports xlConstants = Microsoft.Office.Interop.Excel.Constants

Partial Module PerExcel_Previsionali

    ''' <summary>
    ''' Tabella names the sheet given to FocusSheet. SiNo is passed on to StringaRiepOngProgetto and
    ''' F_SpesoMensileConto, and when it is False each detail row also gets a tipocontributo value
    ''' in column AH. Both parameters are ByRef, but the routine only reads them.
    ''' </summary>
    Public Sub EsportaPrevisionaleProgettoGM(ByRef Tabella As String, Optional ByRef SiNo As Boolean = False)

        ' Every query and lookup below is keyed on Id_Progetto, so when IsNt holds for it the
        ' sheet is left untouched.
        If IsNt(Id_Progetto) Then
            Exit Sub
        End If

        On Error Resume Next

        ' Only this handler stays active. L1 resumes at the next statement, so any Excel or lookup
        ' call that fails just leaves its cell unwritten and the export carries on.
        On Error GoTo L1

        If SiNo = True Then
            FocusSheet(Tabella)
        Else
            FocusSheet(Tabella)
        End If

        ' Selecting every cell makes the font settings below apply to the whole sheet, not only to
        ' the active cell.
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

        With MyXl.Application
            ' Each insert at row 9 pushes the existing row 9 and everything below it down by one.
            ' After four inserts the sheet's previous content from row 9 starts at row 13, and
            ' rows 9 to 12 are new blank rows for the balance and the extra lines.
            .Rows("9:9").Select()
            .Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlDown)

            .Rows("9:9").Select()
            .Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlDown)

            .Rows("9:9").Select()
            .Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlDown)

            .Rows("9:9").Select()
            .Selection.Insert(Shift:=Microsoft.Office.Interop.Excel.XlDirection.xlDown)

            .Rows("10:12").Select()
            .Selection.Interior.ColorIndex = 44
        End With

        MyXl.Application.Rows("10:12").Select()
        MyXl.Application.Selection.HorizontalAlignment = xlConstants.xlBoth
        MyXl.Application.Selection.VerticalAlignment = xlConstants.xlBottom
        MyXl.Application.Selection.WrapText = True
        MyXl.Application.Selection.Orientation = 0
        MyXl.Application.Selection.AddIndent = False
        MyXl.Application.Selection.IndentLevel = 0
        MyXl.Application.Selection.ShrinkToFit = False
        MyXl.Application.Selection.ReadingOrder = xlConstants.xlContext
        ' Setting MergeCells and then calling UnMerge leaves rows 10 to 12 as separate cells, so
        ' each column of the summary can take its own value.
        MyXl.Application.Selection.MergeCells = True

        MyXl.Application.Selection.UnMerge()

        With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft)
            .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
            .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
            .ColorIndex = xlConstants.xlAutomatic
        End With

        With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop)
            .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
            .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
            .ColorIndex = xlConstants.xlAutomatic
        End With

        With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom)
            .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
            .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
            .ColorIndex = xlConstants.xlAutomatic
        End With

        With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight)
            .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
            .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
            .ColorIndex = xlConstants.xlAutomatic
        End With

        With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideVertical)
            .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
            .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
            .ColorIndex = xlConstants.xlAutomatic
        End With

        With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideHorizontal)
            .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
            .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
            .ColorIndex = xlConstants.xlAutomatic
        End With

        MyXl.Application.Rows("10:12").Select()
        MyXl.Application.Selection.Interior.ColorIndex = 44
        ' E1 gets the project title, and F1 gets the report caption near the end of the summary
        ' block.
        MyXl.Application.Cells(1, 5).Value = NomeTabellaBdg.F_TitoloProgetto(Id_Progetto)

        ' Column E holds the row labels. Rows 2 to 7 are the lines that the row-9 balance adds up,
        ' and rows 11 and 12 sit below that balance, so they are shown but not counted.
        MyXl.Application.Cells(2, 5).Value = "Apertura /Saldo Liquido Iniziale"
        MyXl.Application.Cells(3, 5).Value = "Introiti (+)"
        MyXl.Application.Cells(4, 5).Value = "Fondi Trasferiti in loco (+)"
        MyXl.Application.Cells(5, 5).Value = "Proventi Cash (+)"
        MyXl.Application.Cells(6, 5).Value = "Pagamenti Cash di Debiti  (-)"
        MyXl.Application.Cells(7, 5).Value = "Anticipi Cash di Debiti Italia (-)"
        MyXl.Application.Cells(11, 5).Value = "Introiti dal Donor"
        MyXl.Application.Cells(12, 5).Value = "Debiti v/Fornitori"

        Dim ddd As Date

        ' The first day of AnnoPrev is the reference date for the opening pair F/G.
        ddd = DateSerial(AnnoPrev, 1, 1)

        MyXl.Application.Cells(2, 5).Font.Bold = True
        MyXl.Application.Cells(2, 5).Select()
        MyXl.Application.Selection.Interior.ColorIndex = 37

        MyXl.Application.Cells(2, 6).Font.Bold = True
        MyXl.Application.Cells(2, 6).Select()
        MyXl.Application.Selection.Interior.ColorIndex = 37

        MyXl.Application.Cells(2, 7).Font.Bold = True
        MyXl.Application.Cells(2, 7).Select()
        MyXl.Application.Selection.Interior.ColorIndex = 37

        ' Both opening cells get the same carried-over cash figure, so the first and second column
        ' of the summary start from one balance.
        MyXl.Application.Cells(2, 6).Value = F_RiportoCashProgetto(ddd, Id_Progetto, True, False)
        MyXl.Application.Cells(2, 7).Value = F_RiportoCashProgetto(ddd, Id_Progetto, True, False)
        ' The opening column calls the F_Prev functions with 0 as the month argument and flags
        ' True, False. The monthly columns pass the month number with False, False, and the final
        ' pair passes 0 with False, True.
        MyXl.Application.Cells(3, 6).Value = F_PrevIntroitiLoco(0, AnnoPrev, Id_Progetto, True, False)
        MyXl.Application.Cells(3, 7).Value = 0
        MyXl.Application.Cells(4, 6).Value = F_PrevisioneTrasferimentiProgettoLoco(0, AnnoPrev, Id_Progetto, True, False)
        ' G4 is the opening-day amount from F_FondiRicevutiSaldoSede. January's I4 subtracts
        ' exactly this amount further down.
        MyXl.Application.Cells(4, 7).Value = F_FondiRicevutiSaldoSede(ddd, 0, True, False, Id_Progetto)
        MyXl.Application.Cells(11, 6).Value = F_PrevIntroitiLoco(0, AnnoPrev, Id_Progetto, True, False)
        MyXl.Application.Cells(11, 7).Value = 0
        MyXl.Application.Cells(5, 6).Value = 0
        MyXl.Application.Cells(5, 7).Value = 0
        ' F12 is never written, so only the second opening column shows the year-start debts.
        MyXl.Application.Cells(12, 7).Value = F_DebitiCrediti(ddd, 0, True, False, Id_Progetto)

        MyXl.Application.Cells(9, 6).Select()
        ' F9 is the opening balance: the sum of F2 through F7 minus F8. F8 never receives a sum
        ' (the row-8 formulas start at H), so here nothing is subtracted.
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[-7]C:R[-2]C)-R[-1]C"

        MyXl.Application.Cells(9, 7).Select()
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[-7]C:R[-2]C)-R[-1]C"

        Dim T As Integer
        Dim t1 As Integer
        Dim bbB As Date
        Dim sldSede As Double
        Dim sldSede1 As Double

        ' T + 2 and T + 3 are the two columns of the current month. T starts at 6, so January
        ' writes H (8) and I (9), and month m writes columns 6 + 2m and 7 + 2m.
        T = 6

        t1 = 1

        Do Until t1 > 12

            ' Day 0 of the following month is the last day of month t1. For t1 = 2 this is the end
            ' of February. For t1 = 12, month 13 rolls into the next year and day 0 steps back to
            ' 31 December of AnnoPrev.
            bbB = DateSerial(AnnoPrev, t1 + 1, 0)

            ' sldSede carries the month number (1 to 12) as the first argument of the F_Prev
            ' functions.
            sldSede = t1

            ' Row 2 of each month column gets "=R[7]C[-2]", which is row 9 two columns to the
            ' left. So H2 shows F9 and I2 shows G9, and each month opens with the previous pair's
            ' closing balance of the same kind.
            Stringa = Lettera(T + 2) & "2"
            MyXl.Application.Range(Stringa).Select()

            MyXl.Application.ActiveCell.FormulaR1C1 = "=R[7]C[-2]"

            Stringa = Lettera(T + 3) & "2"
            MyXl.Application.Range(Stringa).Select()

            MyXl.Application.ActiveCell.FormulaR1C1 = "=R[7]C[-2]"

            ' Row 11 repeats row 3's planned income. Because it sits below row 9, it is not part
            ' of the balance.
            MyXl.Application.Cells(3, T + 2).Value = F_PrevIntroitiLoco(sldSede, AnnoPrev, Id_Progetto, False, False)

            MyXl.Application.Cells(11, T + 2).Value = F_PrevIntroitiLoco(sldSede, AnnoPrev, Id_Progetto, False, False)

            ' The second column of each pair takes the actual income for the month, found from
            ' F_sede and the year and month of bbB.
            MyXl.Application.Cells(3, T + 3).Value = F_IntroitiRealiLocoSede(F_sede, Year(bbB), Month(bbB), Id_Progetto)

            MyXl.Application.Cells(11, T + 3).Value = F_IntroitiRealiLocoSede(F_sede, Year(bbB), Month(bbB), Id_Progetto)

            sldSede1 = 0

            ' In January the amount already shown in G4 is subtracted; the date
            ' DateSerial(Year(bbB), 1, 1) equals ddd, so the call matches G4's exactly. From
            ' February onwards the cell takes F_FondiRicevutiProgetto for the month end as it is.
            If t1 = 1 Then
                sldSede1 = F_FondiRicevutiProgetto(bbB, Id_Progetto, False, False) - F_FondiRicevutiSaldoSede(DateSerial(Year(bbB), 1, 1), 0, True, False, Id_Progetto)
            Else
                If F_FondiRicevutiProgetto(bbB, Id_Progetto, False, False) > F_IntroitiRealiLocoSede(F_sede, Year(bbB), Month(bbB), Id_Progetto) Then
                    sldSede1 = F_FondiRicevutiProgetto(bbB, Id_Progetto, False, False)
                Else
                    sldSede1 = F_FondiRicevutiProgetto(bbB, Id_Progetto, False, False)
                End If

            End If

            MyXl.Application.Cells(4, T + 3).Value = sldSede1

            MyXl.Application.Cells(4, T + 2).Value = F_PrevisioneTrasferimentiProgettoLoco(sldSede, AnnoPrev, Id_Progetto, False, False)

            MyXl.Application.Cells(5, T + 2).Value = 0

            ' Rows 5 to 7 get real figures only in the second column of each pair. The first
            ' column's rows 6 and 7 stay empty, and its row 5 is set to 0.
            MyXl.Application.Cells(5, T + 3).Value = F_ProventiCashReali(bbB, 0, False, False, Id_Progetto)

            MyXl.Application.Cells(5, T + 2).Value = 0

            MyXl.Application.Cells(6, T + 3).Value = F_PagamentiCashDebiti(bbB, 0, False, False, Id_Progetto)

            MyXl.Application.Cells(7, T + 3).Value = F_AnticipiExpSede(bbB, 0, False, False, Id_Progetto)

            MyXl.Application.Cells(12, T + 2).Value = 0

            ' Row 12 of the first column is 0, and the second column gets the debts at the month's
            ' last day from F_DebitiCrediti.
            MyXl.Application.Cells(12, T + 3).Value = F_DebitiCrediti(bbB, 0, False, False, Id_Progetto)

            ' The same row-9 balance formula is used in every column: rows 2 to 7 added as they
            ' are, minus row 8 (the recovery and detail sums written at the end).
            MyXl.Application.Cells(9, T + 2).Select()
            MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[-7]C:R[-2]C)-R[-1]C"

            MyXl.Application.Cells(9, T + 3).Select()
            MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[-7]C:R[-2]C)-R[-1]C"

            ' Moving T by 2 reaches the next month's pair. After the twelfth pass T is 30, so the
            ' block below writes the final pair AF (32) and AG (33).
            T = T + 2

            t1 = t1 + 1

        Loop

        ' The final pair also opens with row 9 of the pair before it, which is AD9 and AE9 for
        ' December.
        Stringa = Lettera(T + 2) & "2"
        MyXl.Application.Range(Stringa).Select()

        MyXl.Application.ActiveCell.FormulaR1C1 = "=R[7]C[-2]"

        Stringa = Lettera(T + 3) & "2"
        MyXl.Application.Range(Stringa).Select()

        MyXl.Application.ActiveCell.FormulaR1C1 = "=R[7]C[-2]"

        MyXl.Application.Cells(3, T + 2).Value = F_PrevIntroitiLoco(0, AnnoPrev, Id_Progetto, False, True)

        MyXl.Application.Cells(3, T + 3).Value = 0

        MyXl.Application.Cells(4, T + 2).Value = F_PrevisioneTrasferimentiProgettoLoco(0, AnnoPrev, Id_Progetto, False, True)

        ' bbB still holds the last day of December from the final loop pass, so every AG figure is
        ' computed at year end with the last flag True.
        MyXl.Application.Cells(4, T + 3).Value = F_FondiRicevutiProgetto(bbB, Id_Progetto, False, True)

        MyXl.Application.Cells(11, T + 2).Value = F_PrevIntroitiLoco(0, AnnoPrev, Id_Progetto, False, True)

        MyXl.Application.Cells(11, T + 3).Value = 0

        MyXl.Application.Cells(5, T + 2).Value = 0

        MyXl.Application.Cells(5, T + 3).Value = 0

        ' AG6 shows payments net of the advances listed separately in AG7, while the monthly row-6
        ' cells show F_PagamentiCashDebiti alone.
        MyXl.Application.Cells(6, T + 3).Value = F_PagamentiCashDebiti(bbB, 0, False, True, Id_Progetto) - F_AnticipiExpSede(bbB, 0, False, True, Id_Progetto)

        MyXl.Application.Cells(7, T + 3).Value = F_AnticipiExpSede(bbB, 0, False, True, Id_Progetto)

        MyXl.Application.Cells(12, T + 2).Value = 0

        MyXl.Application.Cells(12, T + 3).Value = F_DebitiCrediti(bbB, 0, False, True, Id_Progetto)

        MyXl.Application.Cells(9, T + 2).Select()

        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[-7]C:R[-2]C)-R[-1]C"

        MyXl.Application.Cells(9, T + 3).Select()

        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[-7]C:R[-2]C)-R[-1]C"

L0:
        MyXl.Application.Cells(1, 6).Value = "Previsionale loco "
        MyXl.Application.Cells(1, 6).Font.Size = 20

        ' From here an error also resumes at the next statement through L1.
        On Error GoTo L1

        ' The detail rows come from the query built by StringaRiepOngProgetto(SiNo), opened with a
        ' keyset cursor and pessimistic locking on the shared dAtt and cn.
        dAtt.Open(StringaRiepOngProgetto(SiNo), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        rrD = 0

        ' With no detail records the routine closes the recordset and stops here. In that case the
        ' recovery section, the row-8 sums and the final row formatting are never written.
        If dAtt.EOF = True Then
            dAtt.Close()
            Exit Sub
        End If
        dAtt.MoveFirst()

        Dim k As Integer
        Dim i As Integer

        arrayRigheD(0) = 0
        i = 1

        k = 1

        ' k is raised before each row is written, so the first detail row is 14. The row-8 sums
        ' further down start at that same row.
        k = 13
        Dim impp As Double
        Dim imppS As String
        Dim scd As Integer
        Dim sce As Integer

        impp = 0
        imppS = ""
        scd = 0
        sce = 0

        Dim gg As Integer

        gg = k

        ' Each record fills one row from column E, using the same column pairs as the summary
        ' above. Planned month m goes in 6 + 2m and the spent figure in 7 + 2m, so mese1 lands in
        ' H and its spending in I. MesiPrec goes in F, Mesifuturi in AF, and their spent totals in
        ' G and AG.
        While dAtt.EOF = False

            t1 = 0

            i = 4
            k = k + 1
            i = 4
            i = i + 1

            MyXl.Application.Cells(k, i).Select()
            MyXl.Application.Cells(k, i).Value = dAtt.Fields("Progetto").Value

            i = i + 1

            ' Records whose idproposta is 10000001 leave the MesiPrec cell empty; the cell is
            ' still made bold and shaded.
            If Not dAtt.Fields("idproposta").Value = 10000001 Then
                MyXl.Application.Cells(k, i).Value = dAtt.Fields("MesiPrec").Value
            End If

            MyXl.Application.Cells(k, i).Font.Bold = True

            MyXl.Application.Cells(k, i).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37

            i = i + 1

            ' The spent figures come from F_SpesoMensileConto for the record's idconto. They are
            ' written only on the first row of each run of consecutive records with the same
            ' idproposta, which is tracked in scd. For example, three adjacent records sharing one
            ' idproposta give spending only on the first row. Here in G, and again in AG, records
            ' with idproposta 10000001 are skipped as well.
            If IsNt(scd) Or (Not scd = dAtt.Fields("idproposta").Value And Not dAtt.Fields("idproposta").Value = 10000001) Then
                MyXl.Application.Cells(k, i).Value = F_SpesoMensileConto(dAtt.Fields("idconto").Value, DateSerial(AnnoPrev, 1, 1), True, False, SiNo)
            End If

            i = i + 1

            MyXl.Application.Cells(k, i).Value = dAtt.Fields("mese1").Value

            MyXl.Application.Cells(k, i).Font.Bold = True

            MyXl.Application.Cells(k, i).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37

            i = i + 1

            ' The monthly spent cells use only the change-of-idproposta test. Unlike G and AG,
            ' they are also filled for records with idproposta 10000001.
            If IsNt(scd) Or Not scd = dAtt.Fields("idproposta").Value Then
                MyXl.Application.Cells(k, i).Value = F_SpesoMensileConto(dAtt.Fields("idconto").Value, DateSerial(AnnoPrev, 1, 1), False, False, SiNo)
            End If

            i = i + 1

            MyXl.Application.Cells(k, i).Value = dAtt.Fields("mese2").Value

            MyXl.Application.Cells(k, i).Font.Bold = True

            MyXl.Application.Cells(k, i).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37

            i = i + 1

            If IsNt(scd) Or Not scd = dAtt.Fields("idproposta").Value Then
                MyXl.Application.Cells(k, i).Value = F_SpesoMensileConto(dAtt.Fields("idconto").Value, DateSerial(AnnoPrev, 2, 1), False, False, SiNo)
            End If

            i = i + 1

            MyXl.Application.Cells(k, i).Value = dAtt.Fields("mese3").Value

            MyXl.Application.Cells(k, i).Font.Bold = True

            MyXl.Application.Cells(k, i).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37

            i = i + 1

            If IsNt(scd) Or Not scd = dAtt.Fields("idproposta").Value Then
                MyXl.Application.Cells(k, i).Value = F_SpesoMensileConto(dAtt.Fields("idconto").Value, DateSerial(AnnoPrev, 3, 1), False, False, SiNo)
            End If

            i = i + 1

            MyXl.Application.Cells(k, i).Value = dAtt.Fields("mese4").Value

            MyXl.Application.Cells(k, i).Font.Bold = True

            MyXl.Application.Cells(k, i).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37

            i = i + 1

            If IsNt(scd) Or Not scd = dAtt.Fields("idproposta").Value Then
                MyXl.Application.Cells(k, i).Value = F_SpesoMensileConto(dAtt.Fields("idconto").Value, DateSerial(AnnoPrev, 4, 1), False, False, SiNo)
            End If

            i = i + 1

            MyXl.Application.Cells(k, i).Value = dAtt.Fields("Mese5").Value

            MyXl.Application.Cells(k, i).Font.Bold = True

            MyXl.Application.Cells(k, i).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37

            i = i + 1

            If IsNt(scd) Or Not scd = dAtt.Fields("idproposta").Value Then
                MyXl.Application.Cells(k, i).Value = F_SpesoMensileConto(dAtt.Fields("idconto").Value, DateSerial(AnnoPrev, 5, 1), False, False, SiNo)
            End If

            i = i + 1

            MyXl.Application.Cells(k, i).Value = dAtt.Fields("Mese6").Value

            MyXl.Application.Cells(k, i).Font.Bold = True

            MyXl.Application.Cells(k, i).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37

            i = i + 1

            If IsNt(scd) Or Not scd = dAtt.Fields("idproposta").Value Then
                MyXl.Application.Cells(k, i).Value = F_SpesoMensileConto(dAtt.Fields("idconto").Value, DateSerial(AnnoPrev, 6, 1), False, False, SiNo)
            End If

            i = i + 1

            MyXl.Application.Cells(k, i).Value = dAtt.Fields("Mese7").Value

            MyXl.Application.Cells(k, i).Font.Bold = True

            MyXl.Application.Cells(k, i).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37

            i = i + 1

            If IsNt(scd) Or Not scd = dAtt.Fields("idproposta").Value Then
                MyXl.Application.Cells(k, i).Value = F_SpesoMensileConto(dAtt.Fields("idconto").Value, DateSerial(AnnoPrev, 7, 1), False, False, SiNo)
            End If

            i = i + 1

            MyXl.Application.Cells(k, i).Value = dAtt.Fields("Mese8").Value

            MyXl.Application.Cells(k, i).Font.Bold = True

            MyXl.Application.Cells(k, i).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37

            i = i + 1

            If IsNt(scd) Or Not scd = dAtt.Fields("idproposta").Value Then
                MyXl.Application.Cells(k, i).Value = F_SpesoMensileConto(dAtt.Fields("idconto").Value, DateSerial(AnnoPrev, 8, 1), False, False, SiNo)
            End If

            i = i + 1

            MyXl.Application.Cells(k, i).Value = dAtt.Fields("Mese9").Value

            MyXl.Application.Cells(k, i).Font.Bold = True

            MyXl.Application.Cells(k, i).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37

            i = i + 1

            If IsNt(scd) Or Not scd = dAtt.Fields("idproposta").Value Then
                MyXl.Application.Cells(k, i).Value = F_SpesoMensileConto(dAtt.Fields("idconto").Value, DateSerial(AnnoPrev, 9, 1), False, False, SiNo)
            End If

            i = i + 1

            MyXl.Application.Cells(k, i).Value = dAtt.Fields("Mese10").Value

            MyXl.Application.Cells(k, i).Font.Bold = True

            MyXl.Application.Cells(k, i).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37

            i = i + 1

            If IsNt(scd) Or Not scd = dAtt.Fields("idproposta").Value Then
                MyXl.Application.Cells(k, i).Value = F_SpesoMensileConto(dAtt.Fields("idconto").Value, DateSerial(AnnoPrev, 10, 1), False, False, SiNo)
            End If

            i = i + 1

            MyXl.Application.Cells(k, i).Value = dAtt.Fields("Mese11").Value

            MyXl.Application.Cells(k, i).Font.Bold = True

            MyXl.Application.Cells(k, i).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37

            i = i + 1

            If IsNt(scd) Or Not scd = dAtt.Fields("idproposta").Value Then
                MyXl.Application.Cells(k, i).Value = F_SpesoMensileConto(dAtt.Fields("idconto").Value, DateSerial(AnnoPrev, 11, 1), False, False, SiNo)
            End If

            i = i + 1

            MyXl.Application.Cells(k, i).Value = dAtt.Fields("Mese12").Value

            MyXl.Application.Cells(k, i).Font.Bold = True

            MyXl.Application.Cells(k, i).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37

            i = i + 1

            If IsNt(scd) Or Not scd = dAtt.Fields("idproposta").Value Then
                MyXl.Application.Cells(k, i).Value = F_SpesoMensileConto(dAtt.Fields("idconto").Value, DateSerial(AnnoPrev, 12, 1), False, False, SiNo)
            End If

            i = i + 1

            If Not dAtt.Fields("idproposta").Value = 10000001 Then
                MyXl.Application.Cells(k, i).Value = dAtt.Fields("Mesifuturi").Value
            End If

            MyXl.Application.Cells(k, i).Font.Bold = True

            MyXl.Application.Cells(k, i).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37

            i = i + 1

            If IsNt(scd) Or (Not scd = dAtt.Fields("idproposta").Value And Not dAtt.Fields("idproposta").Value = 10000001) Then
                MyXl.Application.Cells(k, i).Value = F_SpesoMensileConto(dAtt.Fields("idconto").Value, DateSerial(AnnoPrev, 1, 1), False, True, SiNo)
            End If

            ' With SiNo False one more column is used, so tipocontributo appears in AH (34).
            If SiNo = False Then
                i = i + 1

                MyXl.Application.Cells(k, i).Value = dAtt.Fields("tipocontributo").Value

            End If

            ' scd holds the previous record's idproposta. The grouping therefore depends on the
            ' query's order: equal idproposta values that are not adjacent each count as a new
            ' group.
            scd = dAtt.Fields("idproposta").Value

            dAtt.MoveNext()
        End While

        rrD = 0
        dAtt.Close()

        ' The recovery rows use the same k counter, so they continue below the detail rows and are
        ' included in the row-8 sums.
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
        ' Filtered by start year and Id_Progetto, so only this project's recoveries starting
        ' in AnnoPrev are listed, under its short title.
        ssq = ssq & " where year(DataInizio) = " & AnnoPrev & " and IdProgetto = " & Id_Progetto

        ssq = ssq & " order by"

        ssq = ssq & " ProgettiDettaglioRecuperi.IdProgetto,"
        ssq = ssq & " idcontoprogetto, "
        ssq = ssq & " ProgettiDettaglioRecuperi.dataInizio "

        dAtt.Open(ssq, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' Excel becomes visible before the recovery rows are written.
        MyXl.Application.Visible = True

        If dAtt.EOF = False Then
            dAtt.MoveFirst()

            ' Adding 3 leaves two blank rows after the detail rows and puts the section label on
            ' the third.
            k = k + 3

            MyXl.Application.Cells(k, 5).Value = "Recupero Oneri di struttura"

        End If


        Do Until dAtt.EOF = True

            t1 = 0
            i = 0
            k = k + 1

            With MyXl.Application

                .Cells(k, 5).Select()
                ' Each recovery gets its own row, labelled in column E with the project's
                ' titolobreve looked up by idprogetto.
                .Cells(k, 5).Value = CaricaValore("progetti", "titolobreve", "id", dAtt.Fields("idprogetto").Value)

                Stringa = DateDiff(DateInterval.Month, CDate(dAtt.Fields("DataInizio").Value), CDate(dAtt.Fields("DataFine").Value)) + 1

                Dim mse As Integer
                Dim fine As Integer

                ' mse and fine are the first and last month the recovery covers. If the end month
                ' is earlier than the start month in the same year, the For loop writes nothing.
                mse = Month(CDate(dAtt.Fields("DataInizio").Value))

                fine = Month(CDate(dAtt.Fields("DataFine").Value))

                ' Each month from the start month to the end month takes its own planned column
                ' (January in H), skipping the actual columns. A March–May entry fills L, N and P.
                i = 5 + 2 * mse

                ' An entry crossing into the next year is written through December.
                If Year(CDate(dAtt.Fields("DataFine").Value)) > AnnoPrev Then fine = 12
                For t1 = mse To fine

                    ' Each pass writes one month's column and then steps i once more, so only the
                    ' first column of each pair is filled.
                    i = i + 1

                    ' ValMensile is written as stored when IdValuta is above 1001, and negated
                    ' otherwise. For example, a ValMensile of 500 with IdValuta 1001 is written as
                    ' -500.
                    If dAtt.Fields("IdValuta").Value > 1001 Then
                        .Cells(k, i).Value = dAtt.Fields("ValMensile").Value
                    Else
                        .Cells(k, i).Value = dAtt.Fields("ValMensile").Value * (-1)
                    End If

                    MyXl.Application.Cells(k, i).Font.Bold = True

                    i = i + 1

                Next

                ' The whole row from F to AF is shaded, including months the recovery does not
                ' cover.
                ssq = "F" & k & ":AF" & k
                .Range(ssq).Select()
                .Selection.Interior.ColorIndex = 37

            End With

            dAtt.MoveNext()

        Loop

        dAtt.Close()
        ' Row 8 is the line that every row-9 balance subtracts.
        MyXl.Application.Cells(8, 5).Value = "Oneri progetto"
        MyXl.Application.Cells(8, 5).Font.Bold = True

        xlSheet.Range("H8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="

        ' Seen from row 8, R[6] is row 14 (the first detail row) and R[k-8] is row k (the last row
        ' written). For example, with detail rows 14 to 20 and no recoveries, k is 20 and the sum
        ' runs from row 14 to row 20. The text label row and blank rows in between add nothing to
        ' SUM.
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & k - 8 & "]C)"

        xlSheet.Range("I8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="

        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & k - 8 & "]C)"

        xlSheet.Range("J8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="

        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & k - 8 & "]C)"

        xlSheet.Range("K8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="

        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & k - 8 & "]C)"

        xlSheet.Range("L8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & k - 8 & "]C)"

        xlSheet.Range("M8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="

        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & k - 8 & "]C)"

        xlSheet.Range("N8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="

        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & k - 8 & "]C)"

        xlSheet.Range("O8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="

        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & k - 8 & "]C)"

        xlSheet.Range("P8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="

        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & k - 8 & "]C)"

        xlSheet.Range("Q8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="

        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & k - 8 & "]C)"

        xlSheet.Range("R8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="

        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & k - 8 & "]C)"

        xlSheet.Range("S8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="

        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & k - 8 & "]C)"

        xlSheet.Range("T8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="

        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & k - 8 & "]C)"

        xlSheet.Range("U8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="

        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & k - 8 & "]C)"

        xlSheet.Range("V8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="

        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & k - 8 & "]C)"

        xlSheet.Range("W8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & k - 8 & "]C)"

        xlSheet.Range("X8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="

        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & k - 8 & "]C)"

        xlSheet.Range("Y8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="

        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & k - 8 & "]C)"

        xlSheet.Range("Z8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="

        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & k - 8 & "]C)"

        xlSheet.Range("AA8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="

        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & k - 8 & "]C)"

        xlSheet.Range("AB8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="

        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & k - 8 & "]C)"

        xlSheet.Range("AC8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="

        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & k - 8 & "]C)"

        xlSheet.Range("AD8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="

        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & k - 8 & "]C)"

        xlSheet.Range("AE8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="

        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & k - 8 & "]C)"

        xlSheet.Range("AF8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="

        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & k - 8 & "]C)"

        xlSheet.Range("AG8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="

        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & k - 8 & "]C)"

        ' Rows 2 to 12 are set in bold 9-point over the earlier 8-point base font.
        MyXl.Application.Rows("2:12").Select()

        With MyXl.Application.Selection.Font
            .Bold = True
            .Size = 9
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
            .ColorIndex = xlConstants.xlAutomatic
        End With

        MyXl.Application.Rows("9:9").Select()

        MyXl.Application.Selection.Font.Bold = True

        MyXl.Application.Selection.Interior.ColorIndex = 43

        ' Leaving here keeps normal execution from running into the L1 handler below.
        Exit Sub
L1:
        ' Any runtime error jumps here and resumes at the statement after the failing one, so a
        ' failed Excel or lookup call only leaves its cell unwritten.
        Resume Next

    End Sub

End Module
