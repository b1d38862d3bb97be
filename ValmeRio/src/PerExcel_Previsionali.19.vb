' Builds a yearly cash-flow sheet in Excel for the office in F_sede and the year in AnnoPrev. A
' new worksheet is added, named after the office's city and given a copy of a template sheet. It
' is then filled with a summary block in rows 1 to 12, a project grid from row 14 and, below that,
' a block of structural cost recoveries. SiNo picks the template, the name prefix and the project
' query, and it is passed on to every per-project spending lookup. Columns come in Prev./Cons.
' pairs: F/G for the opening, H/I through AD/AE for January to December, and AF/AG for the last
' pair. Every runtime error goes to L1, which resumes at the next statement, so a failed step
' leaves its cells unset instead of stopping the export.
Imports Microsoft.Office.Interop.Excel

Partial Module PerExcel_Previsionali

    Public Sub EsportaRiepPrevisionaleProgettiSede(Optional ByRef SiNo As Boolean = False)
        ' With no office there is nothing to look up, so the sub returns before it touches Excel.
        If IsNt(F_sede) Then Exit Sub
        'Su Excel
        On Error Resume Next
        ' This overrides the Resume Next just above. From here on each error jumps to L1, whose
        ' Resume Next continues after the failing statement, so errors are skipped one statement
        ' at a time.
        On Error GoTo L1
        ' In the monthly summary loop NRigaP is a column base, not a row. In the project and
        ' recovery blocks it is the current row.
        Dim NRigaP As Integer
        Dim Rigapp As Integer
        ' Column cursor that walks a project row from column E to the right.
        Dim ColHP As Integer
        ' Holds the idproposta of the previous project row. It starts at 0 and decides whether a
        ' row gets its spent amounts.
        Dim ColHC As Integer
        Dim QuantiSpesi As Integer
        Dim rS As Date
        Dim RE As Double
        Dim RT As Double
        Dim NomeSheet As String
        ' Despite the name, this is a column index in the recovery block.
        Dim RigaAgg As Integer
        Dim Aggiorn As Integer
        Dim N As Integer

        'Export in Excel il Riepilogo Progetti con Previsionale

        If SiNo = True Then
            ' Template for the cash variant. The new sheet takes its formats and content.
            FocusSheet("PrevisionaleRiepProgettiCash")
            MyXl.Application.Cells.Item(1, 1).Select()
            ' The sheet count is read before the Add, so after the insert index N points at the
            ' new sheet.
            N = MyXl.Application.Sheets.Count
            Dim xlBook As Workbook = MyXl.Application.ActiveWorkbook

            wksSheetByIndex = MyXl.Application.Worksheets(N)

            wksSheetByName = MyXl.Application.Worksheets(N)
            NomeSheet = MyXl.Application.Worksheets(MyXl.Application.Sheets.Count).NAME
            xlBook = Nothing
            Stringa = NomeSheet
            FocusSheet(Stringa)
            Dim xlWin As Window = MyXl.Application.ActiveWindow

            N = MyXl.Application.Sheets.Count
            ' Scrolls the tab bar so the last sheet is in view.
            xlWin.ScrollWorkbookTabs(, MyXl.Application.Sheets.Count)


            ' Add with no Before or After inserts one sheet in front of the active sheet. With the
            ' last sheet active, the new sheet takes index N and the old last sheet moves to N+1,
            ' so the next name lookup reads the new sheet.
            wksNewSheet = MyXl.Application.Worksheets.Add(, , 1)

            NomeSheet = MyXl.Application.Worksheets(N).NAME

            xlWin = Nothing
            Stringa = "Cash Flow"
            ' The sheet name is "Cash Flow" plus the office's city, taken from elencosedi by
            ' idsede.
            Stringa = Stringa + " " + CaricaValore("elencosedi", "città", "idsede", F_sede)

            Stringa = Controlla_stringa_spazio(Stringa)
            On Error Resume Next
            FocusSheet(NomeSheet)

            ' Excel sheet names may not be longer than 31 characters, so only the first 31 are
            ' kept before renaming.
            Stringa = Mid(Stringa, 1, 31)
            ' Renames whichever sheet is active, which is the new sheet once FocusSheet has moved
            ' to it.
            MyXl.ActiveSheet.NAME = Stringa
            FocusSheet(Stringa)

            FocusSheet("PrevisionaleRiepProgettiCash")
            MyXl.Application.Cells.Select()
            MyXl.Application.Selection.Copy()
            FocusSheet(Stringa)
            MyXl.Application.Cells.Select()
            ' Formats are pasted first. The plain Paste that follows, from the same clipboard,
            ' brings in the template's values and formulas.
            MyXl.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteFormats, Operation:=Constants.xlNone, SkipBlanks:=False, Transpose:=False)
            MyXl.Application.ActiveSheet.Paste()

            ' Both variants end up at 75% zoom.
            MyXl.Application.ActiveWindow.Zoom = 75
        Else

            FocusSheet("PrevisionaleRiepilogoProgetti")
            MyXl.Application.Cells.Item(1, 1).Select()
            N = MyXl.Application.Sheets.Count
            Dim xlBook As Workbook = MyXl.Application.ActiveWorkbook

            wksSheetByIndex = MyXl.Application.Worksheets(N)

            wksSheetByName = MyXl.Application.Worksheets(N)


            xlBook = Nothing
            Stringa = "PrevisionaleRiepProgetti"
            FocusSheet(Stringa)
            ' In this variant the new sheet is inserted in front of the template and is then
            ' looked up by index 1, so it is expected to be the first sheet in the workbook.
            MyXl.Application.ActiveWindow.ScrollWorkbookTabs(, Constants.xlAbove)


            wksNewSheet = MyXl.Application.Worksheets.Add(, , 1)

            NomeSheet = MyXl.Application.Worksheets(1).NAME

            Stringa = ""
            ' This name has no prefix, only a space and the city, before Controlla_stringa_spazio
            ' processes it.
            Stringa = Stringa + " " + CaricaValore("elencosedi", "città", "idsede", F_sede)

            Stringa = Controlla_stringa_spazio(Stringa)

            On Error Resume Next
            FocusSheet(NomeSheet)

            ' The same 31-character cap on sheet names applies here.
            Stringa = Mid(Stringa, 1, 31)
            MyXl.ActiveSheet.NAME = Stringa
            FocusSheet(Stringa)

            FocusSheet("PrevisionaleRiepProgetti")
            MyXl.Application.Cells.Select()
            MyXl.Application.Selection.Copy()
            FocusSheet(Stringa)
            MyXl.Application.Cells.Select()
            MyXl.Application.Selection.PasteSpecial(Paste:=XlPasteType.xlPasteFormats, Operation:=Constants.xlNone, SkipBlanks:=False, Transpose:=False)
            MyXl.Application.ActiveSheet.Paste()

            MyXl.Application.ActiveWindow.Zoom = 75

        End If


        ' Each insert at row 9 pushes the template's row 9 and everything below it down one row.
        ' Four inserts leave rows 9 to 12 empty for the closing formulas and the two extra summary
        ' rows.
        With MyXl.Application
            .Rows("9:9").Select()
            .Selection.Insert(Shift:=XlDirection.xlDown)
            .Rows("9:9").Select()
            .Selection.Insert(Shift:=XlDirection.xlDown)
            .Rows("9:9").Select()
            .Selection.Insert(Shift:=XlDirection.xlDown)
            .Rows("9:9").Select()
            .Selection.Insert(Shift:=XlDirection.xlDown)
            .Rows("10:12").Select()
            .Selection.Interior.ColorIndex = 44
        End With




        MyXl.Application.Rows("10:12").Select()
        ' These settings apply to rows 10 to 12, the extra summary rows.
        With MyXl.Application.Selection
            .HorizontalAlignment = Constants.xlBoth ' Distribuito al centro
            .VerticalAlignment = Constants.xlBottom ' allineamento inferiore
            .WrapText = True ' testo a capo
            .Orientation = 0 ' verticale angolazione testo
            .AddIndent = False 'rientro
            .IndentLevel = 0 ' livello di rientro
            .ShrinkToFit = False 'riduci per adattare
            .ReadingOrder = Constants.xlContext ' ordine di lettura verifica testo
            .MergeCells = True ' unisci celle


        End With
        ' The cells are merged and then unmerged at once, so they stay separate but keep the
        ' alignment and wrap set above.
        MyXl.Application.Selection.UnMerge()
        ' Thin automatic-colour borders go on every edge and every inner line of rows 10 to 12.
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlEdgeLeft) ' Definizione sinistra
            .LineStyle = XlLineStyle.xlContinuous
            .Weight = XlBorderWeight.xlThin
            .ColorIndex = Constants.xlAutomatic

        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlEdgeTop) 'definizione sopra
            .LineStyle = XlLineStyle.xlContinuous
            .Weight = XlBorderWeight.xlThin
            .ColorIndex = Constants.xlAutomatic

        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlEdgeBottom) ' definizione sotto
            .LineStyle = XlLineStyle.xlContinuous
            .Weight = XlBorderWeight.xlThin
            .ColorIndex = Constants.xlAutomatic

        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlEdgeRight) 'definizione destra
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


        MyXl.Application.Rows("10:12").Select()

        MyXl.Application.Selection.Interior.ColorIndex = 44
        ' Row 1 carries the city and the year. Rows 2 to 7, 11 and 12 get their labels in column
        ' E, row 8 is labelled later, and row 9 holds the closing formulas.
        MyXl.Application.Cells.Item(1, 5).Value = CaricaValore("elencosedi", "città", "idsede", F_sede) & " " & AnnoPrev
        MyXl.Application.Cells.Item(2, 5).Value = "Apertura /Saldo Liquido Iniziale"
        MyXl.Application.Cells.Item(3, 5).Value = "Introiti (+)"
        MyXl.Application.Cells.Item(4, 5).Value = "Fondi Trasferiti in loco (+)"
        MyXl.Application.Cells.Item(5, 5).Value = "Proventi Cash (+)"
        MyXl.Application.Cells.Item(6, 5).Value = "Pagamenti Cash di Debiti  (-)"
        MyXl.Application.Cells.Item(7, 5).Value = "Anticipi Cash di Debiti Italia (-)"
        MyXl.Application.Cells.Item(11, 5).Value = "Introiti dal Donor"
        MyXl.Application.Cells.Item(12, 5).Value = "Debiti v/Fornitori"
        ' Start of the year, used for the opening pair F/G. CInt fails on a non-numeric AnnoPrev,
        ' and that error is skipped like any other.
        rS = DateSerial(CInt(AnnoPrev), 1, 1)
        MyXl.Application.Cells.Item(2, 5).Font.Bold = True
        MyXl.Application.Cells.Item(2, 5).Select()
        ' The opening-balance row is bold with fill 37 in columns E to G.
        MyXl.Application.Selection.Interior.ColorIndex = 37
        MyXl.Application.Cells.Item(2, 6).Font.Bold = True
        MyXl.Application.Cells.Item(2, 6).Select()
        MyXl.Application.Selection.Interior.ColorIndex = 37
        MyXl.Application.Cells.Item(2, 7).Font.Bold = True
        MyXl.Application.Cells.Item(2, 7).Select()
        MyXl.Application.Selection.Interior.ColorIndex = 37

        ' The opening balance goes into both Prev and Cons, so the two columns start from the same
        ' figure.
        MyXl.Application.Cells.Item(2, 6).Value = F_RiportoCash(rS, F_sede, True, False)
        MyXl.Application.Cells.Item(2, 7).Value = F_RiportoCash(rS, F_sede, True, False)
        MyXl.Application.Cells.Item(3, 6).Value = F_PrevisioneIntroitiSede(0, AnnoPrev, F_sede, True, False)
        MyXl.Application.Cells.Item(3, 7).Value = 0
        MyXl.Application.Cells.Item(4, 6).Value = F_PrevisioneTrasferimentiSede(0, AnnoPrev, F_sede, True, False)
        ' Consumptive transfers in the opening pair are the saldo at 1 January. January's own
        ' transfers later subtract this same figure.
        MyXl.Application.Cells.Item(4, 7).Value = F_FondiRicevutiSaldoSede(rS, F_sede, True, False, 0)
        MyXl.Application.Cells.Item(11, 6).Value = F_PrevisioneIntroitiSede(0, AnnoPrev, F_sede, True, False)
        MyXl.Application.Cells.Item(11, 7).Value = 0
        MyXl.Application.Cells.Item(5, 6).Value = 0
        MyXl.Application.Cells.Item(5, 7).Value = 0
        ' Payables have only a Cons figure in the opening pair.
        MyXl.Application.Cells.Item(12, 7).Value = F_DebitiCrediti(rS, F_sede, True, False, 0)

        MyXl.Application.Cells.Item(9, 6).Select()
        ' From row 9, R[-7]C:R[-2]C covers rows 2 to 7 of the same column and R[-1]C is row 8. So
        ' F9 = SUM(F2:F7) - F8: the opening plus the movements, less project costs. Rows 6 and 7
        ' are added with whatever sign their lookups return.
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[-7]C:R[-2]C)-R[-1]C"
        MyXl.Application.Cells.Item(9, 7).Select()
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[-7]C:R[-2]C)-R[-1]C"

        ' Column base for the months. The first pair is 6+2 = 8 and 6+3 = 9 (H/I), it advances two
        ' columns per month, and after December it stands at 30.
        NRigaP = 6
        For QuantiSpesi = 1 To 12
            ' Day 0 of a month gives the last day of the month before. For month 1,
            ' DateSerial(y,2,0) is 31 January; for month 12, DateSerial(y,13,0) is 31 December. rS
            ' is therefore the month end.
            rS = DateSerial(CInt(AnnoPrev), QuantiSpesi + 1, 0)
            Stringa = Lettera(NRigaP + 2) & "2"
            MyXl.Application.Range(Stringa).Select()
            ' R[7]C[-2] seen from row 2 is row 9 two columns to the left, the closing cell of the
            ' same role in the previous pair. For January, H2 = F9 and I2 = G9, so each month
            ' opens with the closing of the month before.
            MyXl.Application.ActiveCell.FormulaR1C1 = "=R[7]C[-2]"
            Stringa = Lettera(NRigaP + 3) & "2"
            MyXl.Application.Range(Stringa).Select()
            MyXl.Application.ActiveCell.FormulaR1C1 = "=R[7]C[-2]"
            RT = QuantiSpesi
            ' Forecast income is asked for by month number. The opening pair passes 0 in that
            ' place instead.
            MyXl.Application.Cells.Item(3, NRigaP + 2).Value = F_PrevisioneIntroitiSede(RT, AnnoPrev, F_sede, False, False)
            MyXl.Application.Cells.Item(11, NRigaP + 2).Value = F_PrevisioneIntroitiSede(RT, AnnoPrev, F_sede, False, False)
            ' Consumptive income comes from the real in-country income for the year and month of
            ' the month end.
            MyXl.Application.Cells.Item(3, NRigaP + 3).Value = F_IntroitiRealiLocoSede(F_sede, Year(rS), Month(rS), 0)
            MyXl.Application.Cells.Item(11, NRigaP + 3).Value = F_IntroitiRealiLocoSede(F_sede, Year(rS), Month(rS), 0)
            RE = 0
            If QuantiSpesi = 1 Then
                ' January's received funds are taken net of the saldo at 1 January, which the
                ' opening pair already shows in G4, so that amount is not counted twice.
                RE = F_FondiRicevutiSede(rS, F_sede, False, False) - F_FondiRicevutiSaldoSede(DateSerial(Year(rS), 1, 1), F_sede, True, False, 0)
            Else
                ' From February on, RE is simply the funds received up to that month end.
                If F_FondiRicevutiSede(rS, F_sede, False, False) > F_IntroitiRealiLocoSede(F_sede, Year(rS), Month(rS), 0) Then
                    RE = F_FondiRicevutiSede(rS, F_sede, False, False)
                Else
                    RE = F_FondiRicevutiSede(rS, F_sede, False, False)
                End If


            End If
            MyXl.Application.Cells.Item(4, NRigaP + 3).Value = RE
            MyXl.Application.Cells.Item(4, NRigaP + 2).Value = F_PrevisioneTrasferimentiSede(RT, AnnoPrev, F_sede, False, False)
            MyXl.Application.Cells.Item(5, NRigaP + 2).Value = 0
            ' Cash proceeds have a Cons figure only; their Prev cell is kept at 0.
            MyXl.Application.Cells.Item(5, NRigaP + 3).Value = F_ProventiCashReali(rS, F_sede, False, False, 0)
            MyXl.Application.Cells.Item(5, NRigaP + 2).Value = 0
            MyXl.Application.Cells.Item(6, NRigaP + 3).Value = F_PagamentiCashDebiti(rS, F_sede, False, False, 0)
            ' Payments and advances have no Prev figure in the monthly pairs.
            MyXl.Application.Cells.Item(7, NRigaP + 3).Value = F_AnticipiExpSede(rS, F_sede, False, False, 0)
            MyXl.Application.Cells.Item(12, NRigaP + 2).Value = 0
            MyXl.Application.Cells.Item(12, NRigaP + 3).Value = F_DebitiCrediti(rS, F_sede, False, False, 0)
            MyXl.Application.Cells.Item(9, NRigaP + 2).Select()
            ' The same closing formula as the opening pair, now in this month's Prev and Cons
            ' columns.
            MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[-7]C:R[-2]C)-R[-1]C"
            MyXl.Application.Cells.Item(9, NRigaP + 3).Select()
            MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[-7]C:R[-2]C)-R[-1]C"
            ' Moves the base to the next month's pair.
            NRigaP = NRigaP + 2
        Next
        ' The AF/AG pair opens with December's closing in row 9, as the months do.
        Stringa = Lettera(NRigaP + 2) & "2"
        MyXl.Application.Range(Stringa).Select()
        MyXl.Application.ActiveCell.FormulaR1C1 = "=R[7]C[-2]"
        Stringa = Lettera(NRigaP + 3) & "2"
        MyXl.Application.Range(Stringa).Select()
        MyXl.Application.ActiveCell.FormulaR1C1 = "=R[7]C[-2]"
        ' The last pair, AF/AG, calls the lookups with their last flag set and month 0. rS is
        ' still 31 December from the last loop pass.
        MyXl.Application.Cells.Item(3, NRigaP + 2).Value = F_PrevisioneIntroitiSede(0, AnnoPrev, F_sede, False, True)
        MyXl.Application.Cells.Item(3, NRigaP + 3).Value = 0
        MyXl.Application.Cells.Item(4, NRigaP + 2).Value = F_PrevisioneTrasferimentiSede(0, AnnoPrev, F_sede, False, True)
        MyXl.Application.Cells.Item(4, NRigaP + 3).Value = F_FondiRicevutiSede(rS, F_sede, False, True)
        MyXl.Application.Cells.Item(11, NRigaP + 2).Value = F_PrevisioneIntroitiSede(0, AnnoPrev, F_sede, False, True)
        MyXl.Application.Cells.Item(11, NRigaP + 3).Value = 0
        MyXl.Application.Cells.Item(5, NRigaP + 2).Value = 0
        MyXl.Application.Cells.Item(5, NRigaP + 3).Value = 0
        ' In this pair, Cons payments are net of the advances, which also appear in row 7 on their
        ' own.
        MyXl.Application.Cells.Item(6, NRigaP + 3).Value = F_PagamentiCashDebiti(rS, F_sede, False, True, 0) - F_AnticipiExpSede(rS, F_sede, False, True, 0)
        MyXl.Application.Cells.Item(7, NRigaP + 3).Value = F_AnticipiExpSede(rS, F_sede, False, True, 0)
        MyXl.Application.Cells.Item(12, NRigaP + 2).Value = 0
        MyXl.Application.Cells.Item(12, NRigaP + 3).Value = F_DebitiCrediti(rS, F_sede, False, True, 0)
        MyXl.Application.Cells.Item(9, NRigaP + 2).Select()
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[-7]C:R[-2]C)-R[-1]C"
        MyXl.Application.Cells.Item(9, NRigaP + 3).Select()
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[-7]C:R[-2]C)-R[-1]C"

L0:
        On Error GoTo L1
        ' The project query comes from StringaRiepOngProgettiSede for this variant. dAtt is a
        ' shared recordset, so it must be closed when the sub is entered.
        dAtt.Open(StringaRiepOngProgettiSede(SiNo), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rrD = 0
        ' With no projects the sub ends here. The summary block stays as filled, without the row 8
        ' sums, the recoveries or the final font settings.
        If dAtt.EOF = True Then
            dAtt.Close()


            Exit Sub
        End If

        dAtt.MoveFirst()
        arrayRigheD(0) = 0
        Rigapp = 1
        NRigaP = 1
        ' Row 14 is the header row of the project grid.
        NRigaP = 14
        ColHP = 5
        ' Fourteen Prev./Cons. pairs starting at column F: opening, twelve months and the last
        ' pair. They end at AG, the same columns as the summary block.
        For QuantiSpesi = 1 To 14
            ColHP = ColHP + 1
            MyXl.Application.Cells.Item(NRigaP, ColHP).Select()
            MyXl.Application.Cells.Item(NRigaP, ColHP).Value = "Prev."
            MyXl.Application.Selection.Interior.ColorIndex = 37
            ColHP = ColHP + 1
            MyXl.Application.Cells.Item(NRigaP, ColHP).Select()
            MyXl.Application.Cells.Item(NRigaP, ColHP).Value = "Cons."
            MyXl.Application.Selection.Interior.ColorIndex = 37
        Next

        NRigaP = 14
        RE = 0
        Stringa = ""
        Aggiorn = 0
        ColHC = 0
        Rigapp = NRigaP
        ' Each project record takes one row, starting at row 15.
        Do While dAtt.EOF = False

            QuantiSpesi = 0
            ColHP = 4
            NRigaP = NRigaP + 1
            ColHP = 4
            ColHP = ColHP + 1
            MyXl.Application.Cells.Item(NRigaP, ColHP).Select()
            'Progetto
            MyXl.Application.Cells.Item(NRigaP, ColHP).Value = dAtt.Fields("Progetto").Value
            ColHP = ColHP + 1

            ' For the proposal id 10000001 the MesiPrec cell is left empty. The Mesifuturi cell
            ' and the first and last spent lookups are skipped for it too.
            If Not (dAtt.Fields("idproposta").Value = 10000001) Then
                MyXl.Application.Cells.Item(NRigaP, ColHP).Value = dAtt.Fields("MesiPrec").Value
            End If

            MyXl.Application.Cells.Item(NRigaP, ColHP).Font.Bold = True
            MyXl.Application.Cells.Item(NRigaP, ColHP).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37
            ColHP = ColHP + 1

            ' Spent amounts are written only when the idproposta differs from the previous row's.
            ' With ids 7, 7, 9 the first and third rows get them and the second shows only its
            ' Prev figures, so the row 8 sums count each proposal's spending once.
            If IsNt(ColHC) Or (Not (ColHC = dAtt.Fields("idproposta").Value) And Not (dAtt.Fields("idproposta").Value = 10000001)) Then MyXl.Application.Cells.Item(NRigaP, ColHP).Value = F_SpesoMensileProgettoLoco(dAtt.Fields("idproposta").Value, DateSerial(CInt(AnnoPrev), 1, 1), True, False, SiNo)
            ColHP = ColHP + 1
            ' Month K takes its Prev value from field meseK in column 6+2K and its Cons value in
            ' column 7+2K. January is H/I and December is AD/AE.
            MyXl.Application.Cells.Item(NRigaP, ColHP).Value = dAtt.Fields("mese1").Value
            MyXl.Application.Cells.Item(NRigaP, ColHP).Font.Bold = True
            MyXl.Application.Cells.Item(NRigaP, ColHP).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37
            ColHP = ColHP + 1

            ' Each monthly Cons cell passes the first day of its month with both flags False.
            ' Column G, by contrast, passes 1 January with the first flag True.
            If IsNt(ColHC) Or Not (ColHC = dAtt.Fields("idproposta").Value) Then MyXl.Application.Cells.Item(NRigaP, ColHP).Value = F_SpesoMensileProgettoLoco(dAtt.Fields("idproposta").Value, DateSerial(CInt(AnnoPrev), 1, 1), False, False, SiNo)
            ColHP = ColHP + 1
            MyXl.Application.Cells.Item(NRigaP, ColHP).Value = dAtt.Fields("mese2").Value
            MyXl.Application.Cells.Item(NRigaP, ColHP).Font.Bold = True
            MyXl.Application.Cells.Item(NRigaP, ColHP).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37
            ColHP = ColHP + 1

            If IsNt(ColHC) Or Not (ColHC = dAtt.Fields("idproposta").Value) Then MyXl.Application.Cells.Item(NRigaP, ColHP).Value = F_SpesoMensileProgettoLoco(dAtt.Fields("idproposta").Value, DateSerial(CInt(AnnoPrev), 2, 1), False, False, SiNo)
            ColHP = ColHP + 1
            MyXl.Application.Cells.Item(NRigaP, ColHP).Value = dAtt.Fields("mese3").Value
            MyXl.Application.Cells.Item(NRigaP, ColHP).Font.Bold = True
            MyXl.Application.Cells.Item(NRigaP, ColHP).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37
            ColHP = ColHP + 1

            If IsNt(ColHC) Or Not (ColHC = dAtt.Fields("idproposta").Value) Then MyXl.Application.Cells.Item(NRigaP, ColHP).Value = F_SpesoMensileProgettoLoco(dAtt.Fields("idproposta").Value, DateSerial(CInt(AnnoPrev), 3, 1), False, False, SiNo)
            ColHP = ColHP + 1
            MyXl.Application.Cells.Item(NRigaP, ColHP).Value = dAtt.Fields("mese4").Value
            MyXl.Application.Cells.Item(NRigaP, ColHP).Font.Bold = True
            MyXl.Application.Cells.Item(NRigaP, ColHP).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37
            ColHP = ColHP + 1

            If IsNt(ColHC) Or Not (ColHC = dAtt.Fields("idproposta").Value) Then MyXl.Application.Cells.Item(NRigaP, ColHP).Value = F_SpesoMensileProgettoLoco(dAtt.Fields("idproposta").Value, DateSerial(CInt(AnnoPrev), 4, 1), False, False, SiNo)
            ColHP = ColHP + 1
            MyXl.Application.Cells.Item(NRigaP, ColHP).Value = dAtt.Fields("Mese5").Value
            MyXl.Application.Cells.Item(NRigaP, ColHP).Font.Bold = True
            MyXl.Application.Cells.Item(NRigaP, ColHP).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37
            ColHP = ColHP + 1

            If IsNt(ColHC) Or Not (ColHC = dAtt.Fields("idproposta").Value) Then MyXl.Application.Cells.Item(NRigaP, ColHP).Value = F_SpesoMensileProgettoLoco(dAtt.Fields("idproposta").Value, DateSerial(CInt(AnnoPrev), 5, 1), False, False, SiNo)
            ColHP = ColHP + 1
            MyXl.Application.Cells.Item(NRigaP, ColHP).Value = dAtt.Fields("Mese6").Value
            MyXl.Application.Cells.Item(NRigaP, ColHP).Font.Bold = True
            MyXl.Application.Cells.Item(NRigaP, ColHP).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37
            ColHP = ColHP + 1

            If IsNt(ColHC) Or Not (ColHC = dAtt.Fields("idproposta").Value) Then MyXl.Application.Cells.Item(NRigaP, ColHP).Value = F_SpesoMensileProgettoLoco(dAtt.Fields("idproposta").Value, DateSerial(CInt(AnnoPrev), 6, 1), False, False, SiNo)
            ColHP = ColHP + 1
            MyXl.Application.Cells.Item(NRigaP, ColHP).Value = dAtt.Fields("Mese7").Value
            MyXl.Application.Cells.Item(NRigaP, ColHP).Font.Bold = True
            MyXl.Application.Cells.Item(NRigaP, ColHP).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37
            ColHP = ColHP + 1

            If IsNt(ColHC) Or Not (ColHC = dAtt.Fields("idproposta").Value) Then MyXl.Application.Cells.Item(NRigaP, ColHP).Value = F_SpesoMensileProgettoLoco(dAtt.Fields("idproposta").Value, DateSerial(CInt(AnnoPrev), 7, 1), False, False, SiNo)
            ColHP = ColHP + 1
            MyXl.Application.Cells.Item(NRigaP, ColHP).Value = dAtt.Fields("Mese8").Value
            MyXl.Application.Cells.Item(NRigaP, ColHP).Font.Bold = True
            MyXl.Application.Cells.Item(NRigaP, ColHP).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37
            ColHP = ColHP + 1

            If IsNt(ColHC) Or Not (ColHC = dAtt.Fields("idproposta").Value) Then MyXl.Application.Cells.Item(NRigaP, ColHP).Value = F_SpesoMensileProgettoLoco(dAtt.Fields("idproposta").Value, DateSerial(CInt(AnnoPrev), 8, 1), False, False, SiNo)
            ColHP = ColHP + 1
            MyXl.Application.Cells.Item(NRigaP, ColHP).Value = dAtt.Fields("Mese9").Value
            MyXl.Application.Cells.Item(NRigaP, ColHP).Font.Bold = True
            MyXl.Application.Cells.Item(NRigaP, ColHP).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37
            ColHP = ColHP + 1

            If IsNt(ColHC) Or Not (ColHC = dAtt.Fields("idproposta").Value) Then MyXl.Application.Cells.Item(NRigaP, ColHP).Value = F_SpesoMensileProgettoLoco(dAtt.Fields("idproposta").Value, DateSerial(CInt(AnnoPrev), 9, 1), False, False, SiNo)
            ColHP = ColHP + 1
            MyXl.Application.Cells.Item(NRigaP, ColHP).Value = dAtt.Fields("Mese10").Value
            MyXl.Application.Cells.Item(NRigaP, ColHP).Font.Bold = True
            MyXl.Application.Cells.Item(NRigaP, ColHP).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37
            ColHP = ColHP + 1

            If IsNt(ColHC) Or Not (ColHC = dAtt.Fields("idproposta").Value) Then MyXl.Application.Cells.Item(NRigaP, ColHP).Value = F_SpesoMensileProgettoLoco(dAtt.Fields("idproposta").Value, DateSerial(CInt(AnnoPrev), 10, 1), False, False, SiNo)
            ColHP = ColHP + 1
            MyXl.Application.Cells.Item(NRigaP, ColHP).Value = dAtt.Fields("Mese11").Value
            MyXl.Application.Cells.Item(NRigaP, ColHP).Font.Bold = True
            MyXl.Application.Cells.Item(NRigaP, ColHP).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37
            ColHP = ColHP + 1

            If IsNt(ColHC) Or Not (ColHC = dAtt.Fields("idproposta").Value) Then MyXl.Application.Cells.Item(NRigaP, ColHP).Value = F_SpesoMensileProgettoLoco(dAtt.Fields("idproposta").Value, DateSerial(CInt(AnnoPrev), 11, 1), False, False, SiNo)
            ColHP = ColHP + 1
            MyXl.Application.Cells.Item(NRigaP, ColHP).Value = dAtt.Fields("Mese12").Value
            MyXl.Application.Cells.Item(NRigaP, ColHP).Font.Bold = True
            MyXl.Application.Cells.Item(NRigaP, ColHP).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37
            ColHP = ColHP + 1

            If IsNt(ColHC) Or Not (ColHC = dAtt.Fields("idproposta").Value) Then MyXl.Application.Cells.Item(NRigaP, ColHP).Value = F_SpesoMensileProgettoLoco(dAtt.Fields("idproposta").Value, DateSerial(CInt(AnnoPrev), 12, 1), False, False, SiNo)
            ColHP = ColHP + 1

            ' Column AF gets Mesifuturi and column AG gets the spent lookup with its last flag
            ' True.
            If Not (dAtt.Fields("idproposta").Value = 10000001) Then MyXl.Application.Cells.Item(NRigaP, ColHP).Value = dAtt.Fields("Mesifuturi").Value
            MyXl.Application.Cells.Item(NRigaP, ColHP).Font.Bold = True
            MyXl.Application.Cells.Item(NRigaP, ColHP).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37
            ColHP = ColHP + 1

            If IsNt(ColHC) Or (Not (ColHC = dAtt.Fields("idproposta").Value) And Not (dAtt.Fields("idproposta").Value = 10000001)) Then MyXl.Application.Cells.Item(NRigaP, ColHP).Value = F_SpesoMensileProgettoLoco(dAtt.Fields("idproposta").Value, DateSerial(CInt(AnnoPrev), 1, 1), False, True, SiNo)
            ' Only the non-cash variant adds tipocontributo, in column AH.
            If SiNo = False Then
                ColHP = ColHP + 1
                MyXl.Application.Cells.Item(NRigaP, ColHP).Value = dAtt.Fields("tipocontributo").Value
            End If

            ' The current id is stored before MoveNext so the next row can compare against it.
            ColHC = dAtt.Fields("idproposta").Value
            dAtt.MoveNext()
        Loop
        rrD = 0
        dAtt.Close()
        ' Builds the recovery query. AnnoPrev and F_sede are concatenated straight into the SQL
        ' text.
        ssq = "SELECT "
        ssq = ssq + " ProgettiDettaglioRecuperi.IdValutaOrigine,"
        ssq = ssq + " ProgettiDettaglioRecuperi.IdValuta , "
        ssq = ssq + " ProgettiDettaglioRecuperi.IdContoOng, "
        ssq = ssq + " ProgettiDettaglioRecuperi.IdProgetto,"
        ssq = ssq + " ProgettiDettaglioRecuperi.IdContoProgetto, "
        ssq = ssq + " ProgettiDettaglioRecuperi.IdSede,"
        ssq = ssq + " ProgettiDettaglioRecuperi.Descrizione as DesRecupero, "
        ssq = ssq + " ProgettiDettaglioRecuperi.dataInizio, "
        ssq = ssq + " ProgettiDettaglioRecuperi.dataFine,"
        ssq = ssq + " ProgettiDettaglioRecuperi.ValMensile,"
        ssq = ssq + " ProgettiDettaglioRecuperi.EuroMensile, "
        ssq = ssq + " ProgettiDettaglioRecuperi.Valore,"
        ssq = ssq + " ProgettiDettaglioRecuperi.Euro"
        ssq = ssq + " FROM  "
        ssq = ssq + " ProgettiDettaglioRecuperi  "
        ' Recoveries are picked by office and by the year of their start date.
        ssq = ssq + " where year(DataInizio) = " & AnnoPrev & " and ProgettiDettaglioRecuperi.IdSede = " & F_sede
        ssq = ssq + " order by"
        ssq = ssq + " ProgettiDettaglioRecuperi.IdProgetto,"
        ssq = ssq + " idcontoprogetto, "
        ssq = ssq + " ProgettiDettaglioRecuperi.dataInizio "


        dAtt.Open(ssq, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' Excel becomes visible while the recovery rows are written.
        MyXl.Application.Visible = True
        If dAtt.EOF = False Then
            dAtt.MoveFirst()
            ' If there are recoveries, two blank rows separate them from the projects and a title
            ' goes on the third. With none, NRigaP stays at the last project row.
            NRigaP = NRigaP + 3
            MyXl.Application.Cells.Item(NRigaP, 5).Value = "Recupero Oneri di struttura"

        End If
        Dim rsD1 As Date
        Dim rsD2 As Date
        Dim M1 As Integer
        Dim M2 As Integer

        Do While dAtt.EOF = False
            ' Both dates pass through CDate, so a missing date raises an error that is skipped.
            rsD1 = CDate(dAtt.Fields("DataInizio").Value)
            rsD2 = CDate(dAtt.Fields("DataFine").Value)
            RT = 0
            RigaAgg = 0
            NRigaP = NRigaP + 1

            With MyXl.Application
                .Cells.Item(NRigaP, 5).Select()
                .Cells.Item(NRigaP, 5).Value = CaricaValore("progetti", "titolobreve", "id", dAtt.Fields("idprogetto").Value)


                Stringa = DateDiff(DateInterval.Month, rsD1, rsD2) + 1
                ' Only the month parts of the start and end dates place the amounts. The query has
                ' already fixed the start year to AnnoPrev.
                M1 = Month(rsD1)
                M2 = Month(rsD2)
                If Year(rsD2) > Year(rsD1) Then M2 = 12
                ' RigaAgg is a column index. It starts two columns before M1's pair and moves by two
                ' each month, so the amounts land in the Prev column of their own month.
                RigaAgg = 5 + 2 * M1
                ' A recovery that ends in a later year is shown up to December on this sheet.
                For QuantiSpesi = M1 To M2
                    ' Worked example: a recovery starting in March gives M1 = 3, so RigaAgg = 11
                    ' and the first write goes to column 12 (L), March's Prev column (6+2*3). The
                    ' next pass moves from 13 to 14 (N), April's Prev.
                    RigaAgg = RigaAgg + 1
                    ' Amounts with IdValuta above 1001 are divided by TassoInforEuro; all others
                    ' are written as they are.
                    If dAtt.Fields("IdValuta").Value > 1001 Then
                        ' The rate is taken at the last day of month K in the start year, using
                        ' the same day-0 rule as the summary loop. The amount is negated so that
                        ' the recovery lowers the row 8 total for that month.
                        .Cells.Item(NRigaP, RigaAgg).Value = (dAtt.Fields("ValMensile").Value / TassoInforEuro(dAtt.Fields("IdValuta").Value, DateSerial(Year(rsD1), QuantiSpesi + 1, 0))) * -1
                    Else
                        .Cells.Item(NRigaP, RigaAgg).Value = dAtt.Fields("ValMensile").Value * -1
                    End If
                    .Cells.Item(NRigaP, RigaAgg).Font.Bold = True
                    RigaAgg = RigaAgg + 1
                Next
                ' Columns F to AF of the recovery row get fill 37, whichever months carry amounts.
                ssq = "F" & NRigaP & ":AF" & NRigaP
                .Range(ssq).Select()
                .Selection.Interior.ColorIndex = 37
            End With
            dAtt.MoveNext()
        Loop
        dAtt.Close()


        MyXl.Application.Cells.Item(8, 5).Value = "Oneri progetto"
        MyXl.Application.Cells.Item(8, 5).Font.Bold = True
        ' These cells are addressed through xlSheet, while the rest of the sub works through
        ' MyXl.Application.
        xlSheet.Range("H8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        ' From row 8, R[7]C is row 15, the first project row, and R[NRigaP-8]C is row NRigaP. With
        ' NRigaP = 22, for example, R[14] is row 22, so H15:H22 is summed and includes the
        ' recovery rows; the blank gap rows add nothing. Columns H through AG get this sum. F8 and
        ' G8 stay empty, so the opening pair's row 9 subtracts nothing.
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[7]C:R[" + CStr(NRigaP - 8) + "]C)"
        xlSheet.Range("I8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[7]C:R[" + CStr(NRigaP - 8) + "]C)"
        xlSheet.Range("J8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[7]C:R[" + CStr(NRigaP - 8) + "]C)"
        xlSheet.Range("K8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[7]C:R[" + CStr(NRigaP - 8) + "]C)"
        xlSheet.Range("L8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[7]C:R[" + CStr(NRigaP - 8) + "]C)"
        xlSheet.Range("M8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[7]C:R[" + CStr(NRigaP - 8) + "]C)"
        xlSheet.Range("N8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[7]C:R[" + CStr(NRigaP - 8) + "]C)"
        xlSheet.Range("O8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[7]C:R[" + CStr(NRigaP - 8) + "]C)"
        xlSheet.Range("P8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[7]C:R[" + CStr(NRigaP - 8) + "]C)"
        xlSheet.Range("Q8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[7]C:R[" + CStr(NRigaP - 8) + "]C)"
        xlSheet.Range("R8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[7]C:R[" + CStr(NRigaP - 8) + "]C)"
        xlSheet.Range("S8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[7]C:R[" + CStr(NRigaP - 8) + "]C)"
        xlSheet.Range("T8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[7]C:R[" + CStr(NRigaP - 8) + "]C)"
        xlSheet.Range("U8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[7]C:R[" + CStr(NRigaP - 8) + "]C)"
        xlSheet.Range("V8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[7]C:R[" + CStr(NRigaP - 8) + "]C)"
        xlSheet.Range("W8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[7]C:R[" + CStr(NRigaP - 8) + "]C)"
        xlSheet.Range("X8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[7]C:R[" + CStr(NRigaP - 8) + "]C)"
        xlSheet.Range("Y8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[7]C:R[" + CStr(NRigaP - 8) + "]C)"
        xlSheet.Range("Z8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[7]C:R[" + CStr(NRigaP - 8) + "]C)"
        xlSheet.Range("AA8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[7]C:R[" + CStr(NRigaP - 8) + "]C)"
        xlSheet.Range("AB8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[7]C:R[" + CStr(NRigaP - 8) + "]C)"
        xlSheet.Range("AC8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[7]C:R[" + CStr(NRigaP - 8) + "]C)"
        xlSheet.Range("AD8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[7]C:R[" + CStr(NRigaP - 8) + "]C)"
        xlSheet.Range("AE8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[7]C:R[" + CStr(NRigaP - 8) + "]C)"
        xlSheet.Range("AF8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[7]C:R[" + CStr(NRigaP - 8) + "]C)"
        xlSheet.Range("AG8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[7]C:R[" + CStr(NRigaP - 8) + "]C)"

        ' Rows 2 to 12 are set in bold, size 9.
        MyXl.Application.Rows("2:12").Select()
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
        ' Row 9, the closing row, gets bold text and fill 43.
        MyXl.Application.Rows("9:9").Select()
        MyXl.Application.Selection.Font.Bold = True
        MyXl.Application.Selection.Interior.ColorIndex = 43
        ' Forces a recalculation so every formula written above shows its value.
        MyXl.Application.Calculate()
        Exit Sub
L1:
        ' Resumes at the statement after the one that failed, so the export continues with that
        ' piece missing.
        Resume Next

    End Sub

End Module
