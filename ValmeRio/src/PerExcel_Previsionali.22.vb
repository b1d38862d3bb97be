' Fills a cash forecast sheet in Excel for the project in Id_Progetto and the year AnnoPrev,
' working on the sheet picked by SiNo. First it inserts and formats a header block with an opening
' pair of columns (F, G), one pair per month (H-I through AD-AE) and a closing pair (AF, AG). It
' fills rows 2 to 12 from the F_ functions and links each pair's opening balance to row 9 of the
' previous pair. Next it lists one row per record of the StringaRiepOngProgetto query from row 14,
' then appends the year's ProgettiDettaglioRecuperi rows. Row 8 finally sums each column from row
' 14 down to the last written row, so the row 9 balance of every column subtracts that total. The
' procedure relies on state it does not declare: MyXl, xlSheet, the ADODB connection cn, the
' recordset dAtt, Id_Progetto and AnnoPrev.
Imports Microsoft.Office.Interop
Imports System.Reflection
Imports ADODB
Imports VB = Microsoft.VisualBasic


Partial Module PerExcel_Previsionali

    ''' <summary>
    ''' SiNo chooses the target sheet and is passed on to StringaRiepOngProgetto and
    ''' F_SpesoMensileConto; when it is True the tipocontributo column is left out. The procedure
    ''' never assigns it, even though it is ByRef.
    ''' </summary>
    Public Sub EsportaDetCashProgetto(Optional ByRef SiNo As Boolean = False)

        ' Without a project id the procedure returns before any sheet is focused or any cell is
        ' written.
        If IsNt(Id_Progetto) Then
            Exit Sub
        End If

        On Error Resume Next


        ' This replaces the Resume Next above. Any error jumps to L1, which resumes at the
        ' statement after the failing one, so a failed cell write does not stop the export.
        On Error GoTo L1

        Dim Differenza As Double
        Dim DataIniziale As Date
        Dim Mese As Integer

        If SiNo Then
            FocusSheet("PrevisionaleRiepProgettiCash")
        Else
            FocusSheet("PrevisionaleRiepilogoProgetti")
        End If

        ' Selecting every cell makes the two font blocks below apply to the whole sheet; rows 2 to
        ' 12 are reset to size 9 at the end.
        MyXl.Application.Cells.Select()

        xlSheet.Range("A1").Activate()

        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With

        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        With MyXl.Application
            ' Four inserts at row 9 push the sheet's existing content from row 9 down by four.
            ' This leaves blank rows 9 to 12 for the balance line and the two memo rows, and rows
            ' 10 to 12 get the colour 44 band.
            .Rows("9:9").Select()
            .Selection.Insert(Shift:=Excel.XlDirection.xlDown)
            .Rows("9:9").Select()
            .Selection.Insert(Shift:=Excel.XlDirection.xlDown)
            .Rows("9:9").Select()
            .Selection.Insert(Shift:=Excel.XlDirection.xlDown)
            .Rows("9:9").Select()
            .Selection.Insert(Shift:=Excel.XlDirection.xlDown)
            .Rows("10:12").Select()
            .Selection.Interior.ColorIndex = 44
        End With
        MyXl.Application.Rows("10:12").Select()
        With MyXl.Application.Selection
            .HorizontalAlignment = Excel.Constants.xlBoth
            .VerticalAlignment = Excel.Constants.xlBottom
            .WrapText = True
            .Orientation = 0
            .AddIndent = False
            .IndentLevel = 0
            .ShrinkToFit = False
            .ReadingOrder = Excel.Constants.xlContext
            .MergeCells = True
        End With
        ' UnMerge undoes the MergeCells set just above, so rows 10 to 12 keep the alignment and
        ' wrapping but stay separate cells for the values written later.
        MyXl.Application.Selection.UnMerge()
        With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeLeft)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .Weight = Excel.XlBorderWeight.xlThin
            .ColorIndex = Excel.Constants.xlAutomatic
        End With
        With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeTop)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .Weight = Excel.XlBorderWeight.xlThin
            .ColorIndex = Excel.Constants.xlAutomatic
        End With
        With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeBottom)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .Weight = Excel.XlBorderWeight.xlThin
            .ColorIndex = Excel.Constants.xlAutomatic
        End With
        With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeRight)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .Weight = Excel.XlBorderWeight.xlThin
            .ColorIndex = Excel.Constants.xlAutomatic
        End With
        With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlInsideVertical)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .Weight = Excel.XlBorderWeight.xlThin
            .ColorIndex = Excel.Constants.xlAutomatic
        End With
        With MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlInsideHorizontal)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .Weight = Excel.XlBorderWeight.xlThin
            .ColorIndex = Excel.Constants.xlAutomatic
        End With
        MyXl.Application.Rows("10:12").Select()
        MyXl.Application.Selection.Interior.ColorIndex = 44

        MyXl.Application.Cells(1, 5).Value = F_TitoloProgetto(Id_Progetto)
        ' Rows 2 to 7 hold the parts of the running balance, row 8 holds the totals added at the
        ' end and row 9 holds the balance. Rows 11 and 12 are memo lines that the row 9 formula
        ' does not reach.
        MyXl.Application.Cells(2, 5).Value = "Apertura /Saldo Liquido Iniziale"
        MyXl.Application.Cells(3, 5).Value = "Introiti (+)"
        MyXl.Application.Cells(4, 5).Value = "Fondi Trasferiti in loco (+)"
        MyXl.Application.Cells(5, 5).Value = "Proventi Cash (+)"
        MyXl.Application.Cells(6, 5).Value = "Pagamenti Cash di Debiti  (-)"
        MyXl.Application.Cells(7, 5).Value = "Anticipi Cash di Debiti Italia (-)"
        MyXl.Application.Cells(11, 5).Value = "Introiti dal Donor"
        MyXl.Application.Cells(12, 5).Value = "Debiti v/Fornitori"

        ' DataIniziale starts at the first day of AnnoPrev for the opening pair; the month loop
        ' then reuses it as each month's last day.
        DataIniziale = DateSerial(AnnoPrev, 1, 1)
        '----------------
        MyXl.Application.Cells(2, 5).Font.Bold = True
        ' Only the opening pair's row 2 gets colour 37 here; the monthly row 2 cells get their
        ' value by formula and no fill.
        MyXl.Application.Cells(2, 5).Select()
        MyXl.Application.Selection.Interior.ColorIndex = 37
        MyXl.Application.Cells(2, 6).Font.Bold = True
        MyXl.Application.Cells(2, 6).Select()
        MyXl.Application.Selection.Interior.ColorIndex = 37

        MyXl.Application.Cells(2, 7).Font.Bold = True
        MyXl.Application.Cells(2, 7).Select()
        MyXl.Application.Selection.Interior.ColorIndex = 37

        'SEDE
        MyXl.Application.Cells(2, 6).Value = F_RiportoCashProgetto(DataIniziale, Id_Progetto, True, False)
        'Loco
        MyXl.Application.Cells(2, 7).Value = F_RiportoCashProgetto(DataIniziale, Id_Progetto, True, False)

        'Introiti in valuta
        MyXl.Application.Cells(3, 6).Value = F_PrevIntroitiLoco(0, AnnoPrev, Id_Progetto, True, False)
        'Introiti euro
        MyXl.Application.Cells(3, 7).Value = 0

        MyXl.Application.Cells(4, 6).Value = F_PrevisioneTrasferimentiProgettoLoco(0, AnnoPrev, Id_Progetto, True, False)
        ' January's transfer below subtracts this same F_FondiRicevutiSaldoSede call on the first
        ' day of the year, which keeps the two figures tied together.
        MyXl.Application.Cells(4, 7).Value = F_FondiRicevutiSaldoSede(DataIniziale, 0, True, False, Id_Progetto)

        MyXl.Application.Cells(11, 6).Value = F_PrevIntroitiLoco(0, AnnoPrev, Id_Progetto, True, False)
        MyXl.Application.Cells(11, 7).Value = 0

        MyXl.Application.Cells(5, 6).Value = 0
        MyXl.Application.Cells(5, 7).Value = 0

        ' Only G12 is filled in the opening pair; F12 stays empty.
        MyXl.Application.Cells(12, 7).Value = F_DebitiCrediti(DataIniziale, 0, True, False, Id_Progetto)

        MyXl.Application.Cells(9, 6).Select()
        ' Seen from row 9, R[-7]C:R[-2]C covers rows 2 to 7 and R[-1]C is row 8. The balance is
        ' therefore the opening plus rows 3 to 7, minus the row 8 total. Rows 6 and 7 are added
        ' with the sign their functions return.
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[-7]C:R[-2]C)-R[-1]C"
        MyXl.Application.Cells(9, 7).Select()
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[-7]C:R[-2]C)-R[-1]C"

        Dim colonna As Integer
        colonna = 6
        ' Each month fills a pair two columns to the right of the previous one. colonna is 6 on
        ' entry and grows by 2, so month 1 writes columns 8 and 9 (H, I), month 3 writes 12 and 13
        ' (L, M) and month 12 writes 30 and 31 (AD, AE).
        For Mese = 1 To 12

            ' Day 0 of the next month is the last day of this month. Mese = 2 gives the end of
            ' February, and Mese = 12 gives DateSerial(AnnoPrev, 13, 0), the end of December,
            ' which the closing pair after the loop keeps using.
            DataIniziale = DateSerial(AnnoPrev, Mese + 1, 0)

            ' Differenza passes the month number to the two forecast functions; the opening and
            ' closing pairs pass 0 instead.
            Differenza = Mese

            'RIPORTO
            ApriDbSede.Stringa = Lettera(colonna + 2) & "2"
            ' Row 2 of both pair columns points seven rows down and two columns left, at row 9 of
            ' the previous pair. For month 1, H2 reads F9 and I2 reads G9, which chains each
            ' month's opening to the prior balance.
            MyXl.Application.Range(ApriDbSede.Stringa).Select()
            MyXl.Application.ActiveCell.FormulaR1C1 = "=R[7]C[-2]"
            ApriDbSede.Stringa = Lettera(colonna + 3) & "2"
            MyXl.Application.Range(ApriDbSede.Stringa).Select()
            MyXl.Application.ActiveCell.FormulaR1C1 = "=R[7]C[-2]"

            ' The first column of the pair gets the F_PrevIntroitiLoco value twice: in row 3,
            ' where it enters the balance, and in memo row 11, where it does not.
            MyXl.Application.Cells(3, colonna + 2).Value = F_PrevIntroitiLoco(Differenza, AnnoPrev, Id_Progetto, False, False)

            MyXl.Application.Cells(11, colonna + 2).Value = F_PrevIntroitiLoco(Differenza, AnnoPrev, Id_Progetto, False, False)

            ' The second column takes F_IntroitiRealiLocoSede for the year and month of the
            ' month-end date, again in both row 3 and row 11.
            MyXl.Application.Cells(3, colonna + 3).Value = F_IntroitiRealiLocoSede(F_sede, Year(DataIniziale), Month(DataIniziale), Id_Progetto)
            MyXl.Application.Cells(11, colonna + 3).Value = F_IntroitiRealiLocoSede(F_sede, Year(DataIniziale), Month(DataIniziale), Id_Progetto)
            'trasferimento
            Dim Importo As Double
            Importo = 0

            ' In January the transfer is taken net of the F_FondiRicevutiSaldoSede amount already
            ' shown in G4. In any later month the cell gets the F_FondiRicevutiProgetto value at
            ' that month's end.
            If Mese = 1 Then
                Importo = F_FondiRicevutiProgetto(DataIniziale, Id_Progetto, False, False) - F_FondiRicevutiSaldoSede(DateSerial(Year(DataIniziale), 1, 1), 0, True, False, Id_Progetto)

            Else
                If F_FondiRicevutiProgetto(DataIniziale, Id_Progetto, False, False) > F_IntroitiRealiLocoSede(F_sede, Year(DataIniziale), Month(DataIniziale), Id_Progetto) Then
                    Importo = F_FondiRicevutiProgetto(DataIniziale, Id_Progetto, False, False)
                Else
                    Importo = F_FondiRicevutiProgetto(DataIniziale, Id_Progetto, False, False)
                End If

            End If
            MyXl.Application.Cells(4, colonna + 3).Value = Importo

            'trasferimento  -0 non considera il fondo
            MyXl.Application.Cells(4, colonna + 2).Value = F_PrevisioneTrasferimentiProgettoLoco(Differenza, AnnoPrev, Id_Progetto, False, False)

            'Potrebbe essere incasso

            MyXl.Application.Cells(5, colonna + 2).Value = 0
            ' Row 5 gets a computed value only in the second column; the first column stays 0.
            MyXl.Application.Cells(5, colonna + 3).Value = F_ProventiCashReali(DataIniziale, 0, False, False, Id_Progetto)

            MyXl.Application.Cells(5, colonna + 2).Value = 0

            ' Rows 6 and 7 are filled only in the second column of each monthly pair; the first
            ' column stays empty and adds nothing to its row 9.
            MyXl.Application.Cells(6, colonna + 3).Value = F_PagamentiCashDebiti(DataIniziale, 0, False, False, Id_Progetto)

            MyXl.Application.Cells(7, colonna + 3).Value = F_AnticipiExpSede(DataIniziale, 0, False, False, Id_Progetto)
            'per impersistere
            MyXl.Application.Cells(12, colonna + 2).Value = 0
            ' Memo row 12 takes F_DebitiCrediti at the month end in the second column and 0 in the
            ' first; neither value enters row 9.
            MyXl.Application.Cells(12, colonna + 3).Value = F_DebitiCrediti(DataIniziale, 0, False, False, Id_Progetto)

            ' This is the same relative formula as in the opening pair, so each column sums its
            ' own rows 2 to 7 and subtracts its own row 8.
            MyXl.Application.Cells(9, colonna + 2).Select()
            MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[-7]C:R[-2]C)-R[-1]C"
            MyXl.Application.Cells(9, colonna + 3).Select()
            MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[-7]C:R[-2]C)-R[-1]C"
            ' Advancing by 2 leaves colonna at 30 after month 12, so the closing pair below writes
            ' columns 32 and 33 (AF, AG).
            colonna = colonna + 2
        Next Mese

        ' Seen from row 2, R[7]C[-2] addresses row 9 of the month-12 pair, as in the monthly
        ' openings.
        ApriDbSede.Stringa = Lettera(colonna + 2) & "2"
        MyXl.Application.Range(ApriDbSede.Stringa).Select()
        MyXl.Application.ActiveCell.FormulaR1C1 = "=R[7]C[-2]"
        ApriDbSede.Stringa = Lettera(colonna + 3) & "2"
        MyXl.Application.Range(ApriDbSede.Stringa).Select()
        MyXl.Application.ActiveCell.FormulaR1C1 = "=R[7]C[-2]"


        ' The closing pair calls the same functions with month 0 and the last flag True.
        ' DataIniziale still holds the end of December from the final loop pass.
        MyXl.Application.Cells(3, colonna + 2).Value = F_PrevIntroitiLoco(0, AnnoPrev, Id_Progetto, False, True)
        MyXl.Application.Cells(3, colonna + 3).Value = 0

        MyXl.Application.Cells(4, colonna + 2).Value = F_PrevisioneTrasferimentiProgettoLoco(0, AnnoPrev, Id_Progetto, False, True)
        MyXl.Application.Cells(4, colonna + 3).Value = F_FondiRicevutiProgetto(DataIniziale, Id_Progetto, False, True)

        MyXl.Application.Cells(11, colonna + 2).Value = F_PrevIntroitiLoco(0, AnnoPrev, Id_Progetto, False, True)
        MyXl.Application.Cells(11, colonna + 3).Value = 0

        MyXl.Application.Cells(5, colonna + 2).Value = 0
        MyXl.Application.Cells(5, colonna + 3).Value = 0

        ' Row 6 gets F_PagamentiCashDebiti minus F_AnticipiExpSede and row 7 gets
        ' F_AnticipiExpSede alone. Together the two rows add exactly the F_PagamentiCashDebiti
        ' value to this column's row 9 sum.
        MyXl.Application.Cells(6, colonna + 3).Value = F_PagamentiCashDebiti(DataIniziale, 0, False, True, Id_Progetto) - F_AnticipiExpSede(DataIniziale, 0, False, True, Id_Progetto)
        MyXl.Application.Cells(7, colonna + 3).Value = F_AnticipiExpSede(DataIniziale, 0, False, True, Id_Progetto)

        'PER IMPERSTENTE
        MyXl.Application.Cells(12, colonna + 2).Value = 0
        MyXl.Application.Cells(12, colonna + 3).Value = F_DebitiCrediti(DataIniziale, 0, False, True, Id_Progetto)


        MyXl.Application.Cells(9, colonna + 2).Select()
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[-7]C:R[-2]C)-R[-1]C"
        MyXl.Application.Cells(9, colonna + 3).Select()
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[-7]C:R[-2]C)-R[-1]C"

L0:
        ' The title in F1 is written before the detail query runs, so it stays on the sheet even
        ' when that query returns nothing.
        MyXl.Application.Cells(1, 6).Value = "Previsionale loco "

        MyXl.Application.Cells(1, 6).Font.Size = 20
        On Error GoTo L1

        ' An empty result ends the procedure here. There are then no detail rows, no recoveries,
        ' no row 8 totals and no final formatting, so row 9 subtracts an empty row 8.
        dAtt.Open(StringaRiepOngProgetto(SiNo), cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        rrD = 0
        If dAtt.EOF Then
            dAtt.Close()
            Exit Sub
        Else
            dAtt.MoveFirst()
        End If

        arrayRigheD(0) = 0
        ''------------------------------------------------
        Dim RigaInizio As Integer

        Dim Riga As Integer

        '------------
        Riga = 1
        ' Colonna and the colonna used in the header are the same variable, because Visual Basic
        ' names ignore case; the header is finished, so the variable can be reused here.
        Colonna = 1

        ' Riga starts at 13 and is raised before each record is written, so the first record lands
        ' on row 14, which is where the row 8 sums begin.
        Riga = 13
        Dim MesePrec As Double = ""
        Dim StringaApp As String = ""
        Dim IdProp As Integer
        IdProp = 0

        Dim ColonnaMese As Integer
        ColonnaMese = 0
        RigaInizio = Riga
        While Not dAtt.EOF

            Mese = 0

            ' Each record restarts at column 4 and moves one column right per value: E holds the
            ' project, F the MesiPrec field, G the F_SpesoMensileConto value with the first flag
            ' True, and the monthly pairs begin at H.
            Colonna = 4
            Riga = Riga + 1
            Colonna = 4
            ' writing the Project column

            Colonna = Colonna + 1

            MyXl.Application.Cells(Riga, Colonna).Select()
            MyXl.Application.Cells(Riga, Colonna).Value = dAtt.Fields("Progetto").Value

            '-----
            Colonna = Colonna + 1
            ' Records whose idproposta is 10000001 leave MesiPrec out, and Mesifuturi too further
            ' right; the cell is still made bold and coloured.
            If Not dAtt.Fields("idproposta").Value = 10000001 Then
                MyXl.Application.Cells(Riga, Colonna).Value = dAtt.Fields("MesiPrec").Value

            End If
            MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
            MyXl.Application.Cells(Riga, Colonna).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37

            Colonna = Colonna + 1
            MyXl.Application.Cells(Riga, Colonna).Value = F_SpesoMensileConto(dAtt.Fields("idconto").Value, DateSerial(AnnoPrev, 1, 1), True, False, SiNo)

            '--
            Colonna = Colonna + 1
            ' From here on, month m writes its mese field to column 6 + 2m and F_SpesoMensileConto
            ' for the first day of month m to column 7 + 2m, matching the header pairs. So mese1
            ' goes to H and January's value to I, while Mese12 goes to AD and December's value to
            ' AE.
            MyXl.Application.Cells(Riga, Colonna).Value = dAtt.Fields("mese1").Value
            MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
            MyXl.Application.Cells(Riga, Colonna).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37

            Colonna = Colonna + 1
            MyXl.Application.Cells(Riga, Colonna).Value = F_SpesoMensileConto(dAtt.Fields("idconto").Value, DateSerial(AnnoPrev, 1, 1), False, False, SiNo)

            '++
            Colonna = Colonna + 1
            MyXl.Application.Cells(Riga, Colonna).Value = dAtt.Fields("mese2").Value
            MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
            MyXl.Application.Cells(Riga, Colonna).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37

            Colonna = Colonna + 1
            MyXl.Application.Cells(Riga, Colonna).Value = F_SpesoMensileConto(dAtt.Fields("idconto").Value, DateSerial(AnnoPrev, 2, 1), False, False, SiNo)


            '--
            Colonna = Colonna + 1
            MyXl.Application.Cells(Riga, Colonna).Value = dAtt.Fields("mese3").Value
            MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
            MyXl.Application.Cells(Riga, Colonna).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37

            Colonna = Colonna + 1
            MyXl.Application.Cells(Riga, Colonna).Value = F_SpesoMensileConto(dAtt.Fields("idconto").Value, DateSerial(AnnoPrev, 3, 1), False, False, SiNo)

            '-
            Colonna = Colonna + 1
            MyXl.Application.Cells(Riga, Colonna).Value = dAtt.Fields("mese4").Value
            MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
            MyXl.Application.Cells(Riga, Colonna).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37

            Colonna = Colonna + 1
            MyXl.Application.Cells(Riga, Colonna).Value = F_SpesoMensileConto(dAtt.Fields("idconto").Value, DateSerial(AnnoPrev, 4, 1), False, False, SiNo)

            '-
            Colonna = Colonna + 1
            MyXl.Application.Cells(Riga, Colonna).Value = dAtt.Fields("Mese5").Value
            MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
            MyXl.Application.Cells(Riga, Colonna).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37

            Colonna = Colonna + 1
            MyXl.Application.Cells(Riga, Colonna).Value = F_SpesoMensileConto(dAtt.Fields("idconto").Value, DateSerial(AnnoPrev, 5, 1), False, False, SiNo)

            '-
            Colonna = Colonna + 1
            MyXl.Application.Cells(Riga, Colonna).Value = dAtt.Fields("Mese6").Value
            MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
            MyXl.Application.Cells(Riga, Colonna).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37

            Colonna = Colonna + 1
            MyXl.Application.Cells(Riga, Colonna).Value = F_SpesoMensileConto(dAtt.Fields("idconto").Value, DateSerial(AnnoPrev, 6, 1), False, False, SiNo)

            '-
            Colonna = Colonna + 1
            MyXl.Application.Cells(Riga, Colonna).Value = dAtt.Fields("Mese7").Value
            MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
            MyXl.Application.Cells(Riga, Colonna).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37

            Colonna = Colonna + 1
            MyXl.Application.Cells(Riga, Colonna).Value = F_SpesoMensileConto(dAtt.Fields("idconto").Value, DateSerial(AnnoPrev, 7, 1), False, False, SiNo)

            '-
            Colonna = Colonna + 1
            MyXl.Application.Cells(Riga, Colonna).Value = dAtt.Fields("Mese8").Value
            MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
            MyXl.Application.Cells(Riga, Colonna).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37

            Colonna = Colonna + 1
            MyXl.Application.Cells(Riga, Colonna).Value = F_SpesoMensileConto(dAtt.Fields("idconto").Value, DateSerial(AnnoPrev, 8, 1), False, False, SiNo)

            '-
            Colonna = Colonna + 1
            MyXl.Application.Cells(Riga, Colonna).Value = dAtt.Fields("Mese9").Value
            MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
            MyXl.Application.Cells(Riga, Colonna).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37

            Colonna = Colonna + 1
            MyXl.Application.Cells(Riga, Colonna).Value = F_SpesoMensileConto(dAtt.Fields("idconto").Value, DateSerial(AnnoPrev, 9, 1), False, False, SiNo)

            '-
            Colonna = Colonna + 1
            MyXl.Application.Cells(Riga, Colonna).Value = dAtt.Fields("Mese10").Value
            MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
            MyXl.Application.Cells(Riga, Colonna).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37

            Colonna = Colonna + 1
            MyXl.Application.Cells(Riga, Colonna).Value = F_SpesoMensileConto(dAtt.Fields("idconto").Value, DateSerial(AnnoPrev, 10, 1), False, False, SiNo)

            '-
            Colonna = Colonna + 1
            MyXl.Application.Cells(Riga, Colonna).Value = dAtt.Fields("Mese11").Value
            MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
            MyXl.Application.Cells(Riga, Colonna).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37

            Colonna = Colonna + 1
            MyXl.Application.Cells(Riga, Colonna).Value = F_SpesoMensileConto(dAtt.Fields("idconto").Value, DateSerial(AnnoPrev, 11, 1), False, False, SiNo)
            '-
            Colonna = Colonna + 1
            MyXl.Application.Cells(Riga, Colonna).Value = dAtt.Fields("Mese12").Value
            MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
            MyXl.Application.Cells(Riga, Colonna).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37

            Colonna = Colonna + 1
            MyXl.Application.Cells(Riga, Colonna).Value = F_SpesoMensileConto(dAtt.Fields("idconto").Value, DateSerial(AnnoPrev, 12, 1), False, False, SiNo)
            Colonna = Colonna + 1
            ' Mesifuturi lands in column 32 (AF), the first column of the closing pair.
            If Not dAtt.Fields("idproposta").Value = 10000001 Then
                MyXl.Application.Cells(Riga, Colonna).Value = dAtt.Fields("Mesifuturi").Value
            End If
            MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
            MyXl.Application.Cells(Riga, Colonna).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37
            Colonna = Colonna + 1
            ' Column AG is written when IsNt(IdProp) holds, or when this record's idproposta
            ' differs from the previous record's and is not 10000001. With idproposta values 5, 5,
            ' 7 in that order, the second row's AG stays empty unless IsNt(5) holds.
            If IsNt(IdProp) Or ((Not IdProp = dAtt.Fields("idproposta").Value) And Not dAtt.Fields("idproposta").Value = 10000001) Then
                MyXl.Application.Cells(Riga, Colonna).Value = F_SpesoMensileConto(dAtt.Fields("idconto").Value, DateSerial(AnnoPrev, 1, 1), False, True, SiNo)
            End If
            ' With SiNo False the record's tipocontributo goes one column further, to AH, which
            ' lies outside the H to AG range summed in row 8.
            If Not SiNo Then
                Colonna = Colonna + 1
                MyXl.Application.Cells(Riga, Colonna).Value = dAtt.Fields("tipocontributo").Value
            End If

            ' IdProp is updated only after the test above, so when the next record is compared it
            ' still holds the previous record's idproposta.
            IdProp = dAtt.Fields("idproposta").Value
            '--
            dAtt.MoveNext()
        End While
        rrD = 0
        dAtt.Close()

        ' Selects this project's ProgettiDettaglioRecuperi rows whose DataInizio falls in
        ' AnnoPrev, ordered by project, project account and start date. AnnoPrev and Id_Progetto
        ' are concatenated straight into the text.
        sSQ = "SELECT "
        sSQ = sSQ & " ProgettiDettaglioRecuperi.IdValutaOrigine,"
        sSQ = sSQ & " ProgettiDettaglioRecuperi.IdValuta , "
        sSQ = sSQ & " ProgettiDettaglioRecuperi.IdContoOng, "
        sSQ = sSQ & " ProgettiDettaglioRecuperi.IdProgetto,"
        sSQ = sSQ & " ProgettiDettaglioRecuperi.IdContoProgetto, "
        sSQ = sSQ & " ProgettiDettaglioRecuperi.IdSede,"
        sSQ = sSQ & " ProgettiDettaglioRecuperi.Descrizione as DesRecupero, "
        sSQ = sSQ & " ProgettiDettaglioRecuperi.dataInizio, "
        sSQ = sSQ & " ProgettiDettaglioRecuperi.dataFine,"
        sSQ = sSQ & " ProgettiDettaglioRecuperi.ValMensile,"
        sSQ = sSQ & " ProgettiDettaglioRecuperi.EuroMensile, "
        sSQ = sSQ & " ProgettiDettaglioRecuperi.Valore,"
        sSQ = sSQ & " ProgettiDettaglioRecuperi.Euro"
        sSQ = sSQ & " FROM  "
        sSQ = sSQ & " ProgettiDettaglioRecuperi  "
        sSQ = sSQ & " where year(DataInizio) = " & AnnoPrev & " and IdProgetto = " & Id_Progetto
        sSQ = sSQ & " order by"
        sSQ = sSQ & " ProgettiDettaglioRecuperi.IdProgetto,"
        sSQ = sSQ & " idcontoprogetto, "
        sSQ = sSQ & " ProgettiDettaglioRecuperi.dataInizio "
        dAtt.Open(sSQ, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        MyXl.Application.Visible = True

        ' When recoveries exist, adding 3 to Riga leaves two empty rows under the last record and
        ' places the heading on the third. Without recoveries Riga stays at the last record row.
        If Not dAtt.EOF Then
            dAtt.MoveFirst()
            Riga = Riga + 3
            MyXl.Application.Cells(Riga, 5).Value = "Recupero Oneri di struttura"
        End If

        ' Each recovery gets its own row below the heading, and Riga keeps growing, so the row 8
        ' sums reach these rows too.
        While Not dAtt.EOF
            Mese = 0
            Colonna = 0
            Riga = Riga + 1
            With MyXl.Application
                .Cells(Riga, 5).Select()


                .Cells(Riga, 5).Value = CaricaValore("progetti", "titolobreve", "id", dAtt.Fields("idprogetto").Value)

                'mese totali
                ApriDbSede.Stringa = DateDiff(DateInterval.Month, CDate(dAtt.Fields("DataInizio").Value), CDate(dAtt.Fields("DataFine").Value)) + 1

                ' Both values are month numbers; a DataFine in a later year runs to December.
                Dim MeseIni, MeseFine As Integer
                MeseIni = Month(CDate(dAtt.Fields("DataInizio").Value))
                MeseFine = If(Year(CDate(dAtt.Fields("DataFine").Value)) > AnnoPrev, 12, Month(CDate(dAtt.Fields("DataFine").Value)))
                ' Colonna starts one column left of the first month's forecast column. If
                ' DataInizio is in March, Colonna = 11 and the first value goes to column 12 (L).
                ' With MeseFine 12 the last value goes to column 30 (AD), ten values in all. If
                ' MeseFine is below MeseIni, nothing is written.
                Colonna = 5 + 2 * MeseIni
                ' Stepping by two keeps the values in the forecast columns of the monthly pairs,
                ' each in its own month's pair (January in column 8, H).
                For Mese = MeseIni To MeseFine
                    Colonna = Colonna + 1
                    ' ValMensile is written as it is when IdValuta is above 1001 and with its sign
                    ' flipped otherwise; the row 8 sums take it with that sign.
                    If dAtt.Fields("IdValuta").Value > 1001 Then
                        .Cells(Riga, Colonna).Value = dAtt.Fields("ValMensile").Value
                    Else
                        .Cells(Riga, Colonna).Value = dAtt.Fields("ValMensile").Value * (-1)
                    End If

                    MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
                    Colonna = Colonna + 1
                Next
                ' The colour band always spans F to AF, whichever months were filled.
                sSQ = "F" & Riga & ":AF" & Riga
                .Range(sSQ).Select()
                .Selection.Interior.ColorIndex = 37
            End With
            '--
            dAtt.MoveNext()

        End While
        dAtt.Close()
        '... totali oneri
        MyXl.Application.Cells(8, 5).Value = "Oneri progetto"
        MyXl.Application.Cells(8, 5).Font.Bold = True

        ' Every column from H to AG gets the same formula, covering both columns of each monthly
        ' pair and the closing pair. Columns F and G get none, so their row 8 stays empty.
        xlSheet.Range("H8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        ' Seen from row 8, R[6] is row 14 and R[Riga - 8] is row Riga, the last row written. For
        ' example, 10 records end at row 23; with 2 recoveries Riga becomes 28, and each column
        ' sums rows 14 to 28, blank and heading rows included.
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & Riga - 8 & "]C)"

        xlSheet.Range("I8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & Riga - 8 & "]C)"
        xlSheet.Range("J8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & Riga - 8 & "]C)"
        xlSheet.Range("K8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & Riga - 8 & "]C)"

        xlSheet.Range("L8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & Riga - 8 & "]C)"
        xlSheet.Range("M8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & Riga - 8 & "]C)"
        xlSheet.Range("N8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & Riga - 8 & "]C)"
        xlSheet.Range("O8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & Riga - 8 & "]C)"
        xlSheet.Range("P8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & Riga - 8 & "]C)"
        xlSheet.Range("Q8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & Riga - 8 & "]C)"
        xlSheet.Range("R8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & Riga - 8 & "]C)"
        xlSheet.Range("S8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & Riga - 8 & "]C)"
        xlSheet.Range("T8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & Riga - 8 & "]C)"
        xlSheet.Range("U8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & Riga - 8 & "]C)"
        xlSheet.Range("V8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & Riga - 8 & "]C)"
        xlSheet.Range("W8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & Riga - 8 & "]C)"
        xlSheet.Range("X8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & Riga - 8 & "]C)"
        xlSheet.Range("Y8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & Riga - 8 & "]C)"
        xlSheet.Range("Z8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & Riga - 8 & "]C)"


        xlSheet.Range("AA8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & Riga - 8 & "]C)"

        xlSheet.Range("AB8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & Riga - 8 & "]C)"

        xlSheet.Range("AC8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & Riga - 8 & "]C)"

        xlSheet.Range("AD8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & Riga - 8 & "]C)"

        xlSheet.Range("AE8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & Riga - 8 & "]C)"

        xlSheet.Range("AF8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & Riga - 8 & "]C)"

        xlSheet.Range("AG8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & Riga - 8 & "]C)"

        ' finisce con le macro di formattazione
        With MyXl.Application
            ' Formatting is applied only after all values and formulas are in place: rows 2 to 12
            ' become bold at size 9, and the balance row 9 gets fill colour 43.
            .Rows("2:12").Select()

            .Selection.Font.Bold = True
            With .Selection.Font
                .Size = 9
                .Strikethrough = False
                .Superscript = False
                .Subscript = False
                .OutlineFont = False
                .Shadow = False
                .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
                .ColorIndex = Excel.Constants.xlAutomatic
            End With
            .Rows("9:9").Select()
            .Selection.Font.Bold = True

            .Selection.Interior.ColorIndex = 43

        End With

        ' Exit Sub keeps the normal path from falling into L1, whose Resume Next is only valid
        ' while an error is being handled.
        Exit Sub
L1:
        Resume Next
    End Sub



End Module
