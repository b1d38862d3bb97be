' Builds a one-project cash forecast for the year AnnoPrev and project Id_Progetto on an Excel
' sheet, reading data over the ADODB connection cn through the shared recordset dAtt. A single
' routine first lays out a header block in rows 1 to 12. It then fills twelve month column pairs
' from H to AE and a closing pair AF/AG; in each pair the forecast column comes first and the
' actual column second. Row 9 of every column holds a balance formula, and row 2 of each later
' pair reads the row 9 two columns to its left, so the balances carry forward from month to month.
' Detail rows start at row 14, first from the account query and then from the structure-cost
' recoveries, and row 8 totals them per column so that they reduce each balance.
Imports Microsoft.Office.Interop.Excel
Imports ADODB

Partial Module PerExcel_Previsionali


    ''' <summary>
    ''' SiNo picks the target sheet (True gives the cash sheet). It is also passed to
    ''' StringaRiepOngProgetto and F_SpesoMensileConto. When it is False, each detail row gets one
    ''' more column, AH, holding tipocontributo.
    ''' </summary>
    Public Sub EsportaRiepPrevisionaleProgetto(Optional ByRef SiNo As Boolean = False)
        Dim righe, i, m As Integer
        ' Holds 1 January of AnnoPrev for the opening pair, then the last day of each month inside
        ' the loop. It is left at 31 December for the closing pair.
        Dim PrimoGennaio As Date
        Dim tato, TrSede, Id_PropostaApp As Double
        Dim IdCapItemApp As String
        Dim Idpropostaapp, IdVoceApp, righeInizioCapItemApp, MeseDal, MeseAl As Integer

        ' Without a project the sheet is not touched at all.
        If IsNt(Id_Progetto) = True Then Exit Sub
        On Error Resume Next
        ' The handler at errEsp does Resume Next, so a statement that fails is skipped and the
        ' export goes on with the next one, leaving that cell unwritten.
        On Error GoTo errEsp

        If SiNo = True Then
            FocusSheet("PrevisionaleRiepProgettiCash")
        Else
            FocusSheet("PrevisionaleRiepilogoProgetti")
        End If


        ' Selecting every cell makes the following Selection.Font settings apply to the whole
        ' sheet. The second block below repeats them and adds size 8.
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


        'Primo Mese
        With MyXl.Application
            ' Four inserts at row 9 push the template's rows from 9 downward by four places, which
            ' frees rows 9 to 12 for the header block. This has to run before any header cell is
            ' written, because every later write uses fixed row numbers.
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
        With MyXl.Application.Selection
            .HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlBoth
            .VerticalAlignment = Microsoft.Office.Interop.Excel.Constants.xlBottom
            .WrapText = True
            .Orientation = 0
            .AddIndent = False
            .IndentLevel = 0
            .ShrinkToFit = False
            .ReadingOrder = Microsoft.Office.Interop.Excel.Constants.xlContext
            .MergeCells = True
        End With

        MyXl.Application.Selection.UnMerge()
        ' Thin borders go on the outer edges of rows 10 to 12 and between their cells.
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlEdgeLeft)
            .LineStyle = XlLineStyle.xlContinuous
            .Weight = XlBorderWeight.xlThin
            .ColorIndex = Microsoft.Office.Interop.Excel.Constants.xlAutomatic
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlEdgeTop)
            .LineStyle = XlLineStyle.xlContinuous
            .Weight = XlBorderWeight.xlThin
            .ColorIndex = Microsoft.Office.Interop.Excel.Constants.xlAutomatic
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlEdgeBottom)
            .LineStyle = XlLineStyle.xlContinuous
            .Weight = XlBorderWeight.xlThin
            .ColorIndex = Microsoft.Office.Interop.Excel.Constants.xlAutomatic
        End With

        With MyXl.Application.Selection.Borders(XlBordersIndex.xlEdgeRight)
            .LineStyle = XlLineStyle.xlContinuous
            .Weight = XlBorderWeight.xlThin
            .ColorIndex = Microsoft.Office.Interop.Excel.Constants.xlAutomatic
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlInsideVertical)
            .LineStyle = XlLineStyle.xlContinuous
            .Weight = XlBorderWeight.xlThin
            .ColorIndex = Microsoft.Office.Interop.Excel.Constants.xlAutomatic
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlInsideHorizontal)
            .LineStyle = XlLineStyle.xlContinuous
            .Weight = XlBorderWeight.xlThin
            .ColorIndex = Microsoft.Office.Interop.Excel.Constants.xlAutomatic
        End With
        'Coloro titolo Apertura /Saldo Liquido Iniziale
        MyXl.Application.Rows("10:12").Select()
        MyXl.Application.Selection.Interior.ColorIndex = 44

        ' Column E holds the row captions for the header block: row 1 is the project title, rows 2
        ' to 7 are the cash movements, and rows 11 and 12 are donor income and supplier debts.
        MyXl.Application.Cells(1, 5).Value = F_TitoloProgetto(Id_Progetto)
        MyXl.Application.Cells(2, 5).Value = "Apertura /Saldo Liquido Iniziale"
        MyXl.Application.Cells(3, 5).Value = "Introiti (+)"
        MyXl.Application.Cells(4, 5).Value = "Fondi Trasferiti in loco (+)"
        MyXl.Application.Cells(5, 5).Value = "Proventi Cash (+)"
        MyXl.Application.Cells(6, 5).Value = "Pagamenti Cash di Debiti  (-)"
        MyXl.Application.Cells(7, 5).Value = "Anticipi Cash di Debiti Italia (-)"
        MyXl.Application.Cells(11, 5).Value = "Introiti dal Donor"
        MyXl.Application.Cells(12, 5).Value = "Debiti v/Fornitori"


        'stimo apertura come smnn. cassa sede e progetto al 31/12 anno precedente 
        PrimoGennaio = DateSerial(AnnoPrev, 1, 1)

        MyXl.Application.Cells(2, 5).Font.Bold = True
        MyXl.Application.Cells(2, 5).Select()
        MyXl.Application.Selection.Interior.ColorIndex = 37
        'Saldo cassa Progetti
        MyXl.Application.Cells(2, 6).Font.Bold = True
        MyXl.Application.Cells(2, 6).Select()
        MyXl.Application.Selection.Interior.ColorIndex = 37
        'Saldo cassa sede
        MyXl.Application.Cells(2, 7).Font.Bold = True
        MyXl.Application.Cells(2, 7).Select()
        MyXl.Application.Selection.Interior.ColorIndex = 37

        ' The opening pair is F (forecast) and G (actual). Both opening balances in row 2 come
        ' from the same F_RiportoCashProgetto call at 1 January.
        MyXl.Application.Cells(2, 6).Value = F_RiportoCashProgetto(PrimoGennaio, Id_Progetto, True, False)
        MyXl.Application.Cells(2, 7).Value = F_RiportoCashProgetto(PrimoGennaio, Id_Progetto, True, False)

        ' Across the routine the two Boolean flags of these F_ calls follow a fixed pattern. They
        ' are (True, False) for the opening pair, (False, False) with a month number for the
        ' monthly pairs, and (False, True) for the closing pair AF/AG.
        MyXl.Application.Cells(3, 6).Value = F_PrevIntroitiLoco(0, AnnoPrev, Id_Progetto, True, False)
        MyXl.Application.Cells(3, 7).Value = 0
        MyXl.Application.Cells(4, 6).Value = F_PrevisioneTrasferimentiProgettoLoco(0, AnnoPrev, Id_Progetto, True, False)
        MyXl.Application.Cells(4, 7).Value = F_FondiRicevutiSaldoSede(PrimoGennaio, 0, True, False, Id_Progetto)

        ' Row 11 repeats the forecast income from row 3 for the same column.
        MyXl.Application.Cells(11, 6).Value = F_PrevIntroitiLoco(0, AnnoPrev, Id_Progetto, True, False)
        MyXl.Application.Cells(11, 7).Value = 0
        MyXl.Application.Cells(5, 6).Value = 0
        MyXl.Application.Cells(5, 7).Value = 0

        MyXl.Application.Cells(12, 7).Value = F_DebitiCrediti(PrimoGennaio, 0, True, False, Id_Progetto)

        MyXl.Application.Cells(9, 6).Select()
        ' Read from row 9, R[-7]C:R[-2]C covers rows 2 to 7 and R[-1]C is row 8. The closing
        ' balance is therefore the opening balance plus rows 3 to 7, minus the detail total in row
        ' 8.
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[-7]C:R[-2]C)-R[-1]C"
        MyXl.Application.Cells(9, 7).Select()
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[-7]C:R[-2]C)-R[-1]C"


        'stimo prima parte tabella
        i = 6
        ' Month m writes columns i+2 (forecast) and i+3 (actual), with i starting at 6 and
        ' stepping by 2. So m=1 uses H/I (8, 9) and m=12 uses AD/AE (30, 31).
        For m = 1 To 12
            ' Day 0 of month m+1 is the last day of month m. For example, m=2 gives the last day
            ' of February, and m=12 gives DateSerial(AnnoPrev, 13, 0), which is 31 December.
            PrimoGennaio = DateSerial(AnnoPrev, m + 1, 0)


            tato = m
            Stringa = Lettera(i + 2) & "2"
            MyXl.Application.Range(Stringa).Select()
            ' From row 2, R[7]C[-2] is row 9 two columns to the left, which is the previous pair's
            ' closing balance of the same kind. H2 reads F9, I2 reads G9, and the chain runs this
            ' way up to AG.
            MyXl.Application.ActiveCell.FormulaR1C1 = "=R[7]C[-2]"

            Stringa = Lettera(i + 3) & "2"
            MyXl.Application.Range(Stringa).Select()
            MyXl.Application.ActiveCell.FormulaR1C1 = "=R[7]C[-2]"

            ' The forecast is asked for by month number (tato). The actual is asked for by the
            ' year and month of the month-end date, so both refer to the same calendar month.
            MyXl.Application.Cells(3, i + 2).Value = F_PrevIntroitiLoco(tato, AnnoPrev, Id_Progetto, False, False)
            MyXl.Application.Cells(11, i + 2).Value = F_PrevIntroitiLoco(tato, AnnoPrev, Id_Progetto, False, False)
            MyXl.Application.Cells(3, i + 3).Value = F_IntroitiRealiLocoSede(F_sede, Year(PrimoGennaio), Month(PrimoGennaio), Id_Progetto)
            MyXl.Application.Cells(11, i + 3).Value = F_IntroitiRealiLocoSede(F_sede, Year(PrimoGennaio), Month(PrimoGennaio), Id_Progetto)

            'Readempimento servizi
            TrSede = 0.0#
            ' In January, the actual transfer in row 4 is the funds received by the end of January
            ' minus the head-office balance at 1 January. From February on, row 4 actual holds
            ' F_FondiRicevutiProgetto at the month end.
            If m = 1 Then
                'Confronto tra servizi previsti e confermati a sede
                TrSede = F_FondiRicevutiProgetto(PrimoGennaio, Id_Progetto, False, False) - F_FondiRicevutiSaldoSede(DateSerial(Year(PrimoGennaio), 1, 1), 0, True, False, Id_Progetto)
            Else
                'Confronto tra servizi previsti e confermati a sede
                If F_FondiRicevutiProgetto(PrimoGennaio, Id_Progetto, False, False) > F_IntroitiRealiLocoSede(F_sede, Year(PrimoGennaio), Month(PrimoGennaio), Id_Progetto) Then
                    TrSede = F_FondiRicevutiProgetto(PrimoGennaio, Id_Progetto, False, False)
                Else
                    TrSede = F_FondiRicevutiProgetto(PrimoGennaio, Id_Progetto, False, False)

                End If
            End If

            MyXl.Application.Cells(4, i + 3).Value = TrSede
            MyXl.Application.Cells(4, i + 2).Value = F_PrevisioneTrasferimentiProgettoLoco(tato, AnnoPrev, Id_Progetto, False, False)
            MyXl.Application.Cells(5, i + 2).Value = 0
            ' Row 5 has no forecast side: the forecast cell is always 0, and only the actual cell
            ' reads F_ProventiCashReali.
            MyXl.Application.Cells(5, i + 3).Value = F_ProventiCashReali(PrimoGennaio, 0, False, False, Id_Progetto)
            MyXl.Application.Cells(5, i + 2).Value = 0

            'debiti

            MyXl.Application.Cells(6, i + 3).Value = F_PagamentiCashDebiti(PrimoGennaio, 0, False, False, Id_Progetto)
            ' Rows 6 and 7 are filled only on the actual side. Row 12 forecast is 0, and row 12
            ' actual reads F_DebitiCrediti at the month end.
            MyXl.Application.Cells(7, i + 3).Value = F_AnticipiExpSede(PrimoGennaio, 0, False, False, Id_Progetto)
            MyXl.Application.Cells(12, i + 2).Value = 0
            MyXl.Application.Cells(12, i + 3).Value = F_DebitiCrediti(PrimoGennaio, 0, False, False, Id_Progetto)

            ' Each month's two columns get the same balance formula, which feeds row 2 of the next
            ' pair.
            MyXl.Application.Cells(9, i + 2).Select()
            MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[-7]C:R[-2]C)-R[-1]C"
            MyXl.Application.Cells(9, i + 3).Select()
            MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[-7]C:R[-2]C)-R[-1]C"
            i = i + 2
        Next

        'stimo seconda parte tabella
        Stringa = Lettera(i + 2) & "2"
        ' After the loop i is 30, so the closing pair lands in AF (32) and AG (33), right after
        ' AD/AE. PrimoGennaio still holds 31 December of AnnoPrev.
        MyXl.Application.Range(Stringa).Select()
        MyXl.Application.ActiveCell.FormulaR1C1 = "=R[7]C[-2]"

        Stringa = Lettera(i + 3) & "2"
        MyXl.Application.Range(Stringa).Select()
        MyXl.Application.ActiveCell.FormulaR1C1 = "=R[7]C[-2]"

        ' The closing-pair figures use month 0 and the last flag set to True, unlike the monthly
        ' calls.
        MyXl.Application.Cells(3, i + 2).Value = F_PrevIntroitiLoco(0, AnnoPrev, Id_Progetto, False, True)
        MyXl.Application.Cells(3, i + 3).Value = 0


        MyXl.Application.Cells(4, i + 2).Value = F_PrevisioneTrasferimentiProgettoLoco(0, AnnoPrev, Id_Progetto, False, True)
        ' The actual closing transfer is F_FondiRicevutiProgetto at 31 December, called with the
        ' closing flag.
        MyXl.Application.Cells(4, i + 3).Value = F_FondiRicevutiProgetto(PrimoGennaio, Id_Progetto, False, True)
        MyXl.Application.Cells(11, i + 2).Value = F_PrevIntroitiLoco(0, AnnoPrev, Id_Progetto, False, True)
        MyXl.Application.Cells(11, i + 3).Value = 0
        MyXl.Application.Cells(5, i + 2).Value = 0
        MyXl.Application.Cells(5, i + 3).Value = 0

        'Debiti /crediti pagati al  31 dic Meno anticipi Exp
        MyXl.Application.Cells(6, i + 3).Value = F_PagamentiCashDebiti(PrimoGennaio, 0, False, True, Id_Progetto) - F_AnticipiExpSede(PrimoGennaio, 0, False, True, Id_Progetto)
        ' Row 7 repeats the same advance amount that was already subtracted from the row 6 value
        ' just above.
        MyXl.Application.Cells(7, i + 3).Value = F_AnticipiExpSede(PrimoGennaio, 0, False, True, Id_Progetto)
        MyXl.Application.Cells(12, i + 2).Value = 0
        MyXl.Application.Cells(12, i + 3).Value = F_DebitiCrediti(PrimoGennaio, 0, False, True, Id_Progetto)

        MyXl.Application.Cells(9, i + 2).Select()
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[-7]C:R[-2]C)-R[-1]C"
        MyXl.Application.Cells(9, i + 3).Select()
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[-7]C:R[-2]C)-R[-1]C"
prolog:
        ' F1 gets the large sheet title. The project title stays in E1.
        MyXl.Application.Cells(1, 6).Value = "Previsionale loco "
        MyXl.Application.Cells(1, 6).Font.Size = 20


        'RIEMPIMENTO

        On Error GoTo errEsp


        'Attivo il recordset server
        dAtt.Open(StringaRiepOngProgetto(SiNo), cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' rrD and arrayRigheD(0) are reset here, but the rest of this routine does not read them.
        rrD = 0
        ' If the account query returns no rows, the routine ends here. The recovery rows, the row
        ' 8 caption and totals, and the final header formatting are then never written.
        If dAtt.EOF = True Then
            dAtt.Close()
            Exit Sub
        End If
        dAtt.MoveFirst()
        arrayRigheD(0) = 0
        i = 1
        righe = 1

        ' righe is increased before each write, so the first detail row is 14. That matches the
        ' R[6] start of the row 8 totals.
        righe = 13

        Id_PropostaApp = ""
        IdCapItemApp = ""
        ' Idpropostaapp keeps the previous record's idproposta. The actual-side cells compare
        ' against it to tell a new run of records from a repeat.
        Idpropostaapp = 0
        IdVoceApp = 0
        righeInizioCapItemApp = righe

        ' Each record becomes one row. E holds the project, F holds MesiPrec, G the historic cost,
        ' H..AD the forecast months mese1..mese12, I..AE the matching actual months, AF Mesifuturi
        ' and AG the future actuals.
        While dAtt.EOF = False
            m = 0
            i = 4
            righe = righe + 1
            i = 4

            i = i + 1

            MyXl.Application.Cells(righe, i).Select()
            MyXl.Application.Cells(righe, i).Value = dAtt.Fields("Progetto").Value

            i = i + 1
            ' For records whose idproposta is 10000001, the MesiPrec and Mesifuturi cells are left
            ' blank, but they still get the bold blue style.
            If Not dAtt.Fields("idproposta").Value = 10000001 Then
                MyXl.Application.Cells(righe, i).Value = dAtt.Fields("MesiPrec").Value
            End If
            MyXl.Application.Cells(righe, i).Font.Bold = True
            MyXl.Application.Cells(righe, i).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37
            i = i + 1

            'Costo storico
            If IsNt(Idpropostaapp) = True Or (Not Idpropostaapp = dAtt.Fields("idproposta").Value And Not dAtt.Fields("idproposta").Value = 10000001) Then
                ' The historic cost goes only on the first record of each run of consecutive equal
                ' idproposta values, and never on 10000001. For example, ids 5, 5, 7 fill G on
                ' rows 14 and 16 and leave row 15 blank.
                MyXl.Application.Cells(righe, i).Value = F_SpesoMensileConto(dAtt.Fields("idconto").Value, DateSerial(AnnoPrev, 1, 1), True, False, SiNo)
            End If


            i = i + 1


            'mese1
            MyXl.Application.Cells(righe, i).Value = dAtt.Fields("mese1").Value
            ' Forecast cells are bold with blue fill (colour index 37). This sets them apart from
            ' the plain actual cells beside them.
            MyXl.Application.Cells(righe, i).Font.Bold = True
            MyXl.Application.Cells(righe, i).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37
            i = i + 1
            ' Monthly actuals use the same first-of-run rule but without the 10000001 exclusion.
            ' The date passed is the 1st of month k, and the value lands in the column just right
            ' of that month's forecast.
            If IsNt(Idpropostaapp) = True Or Not Idpropostaapp = dAtt.Fields("idproposta").Value Then
                MyXl.Application.Cells(righe, i).Value = F_SpesoMensileConto(dAtt.Fields("idconto").Value, DateSerial(AnnoPrev, 1, 1), False, False, SiNo)
            End If
            i = i + 1

            'mese2
            MyXl.Application.Cells(righe, i).Value = dAtt.Fields("mese2").Value
            MyXl.Application.Cells(righe, i).Font.Bold = True
            MyXl.Application.Cells(righe, i).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37
            i = i + 1
            If IsNt(Idpropostaapp) = True Or Not Idpropostaapp = dAtt.Fields("idproposta").Value Then
                MyXl.Application.Cells(righe, i).Value = F_SpesoMensileConto(dAtt.Fields("idconto").Value, DateSerial(AnnoPrev, 2, 1), False, False, SiNo)
            End If
            i = i + 1

            'mese3
            MyXl.Application.Cells(righe, i).Value = dAtt.Fields("mese3").Value
            MyXl.Application.Cells(righe, i).Font.Bold = True
            MyXl.Application.Cells(righe, i).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37
            i = i + 1
            If IsNt(Idpropostaapp) = True Or Not Idpropostaapp = dAtt.Fields("idproposta").Value Then
                MyXl.Application.Cells(righe, i).Value = F_SpesoMensileConto(dAtt.Fields("idconto").Value, DateSerial(AnnoPrev, 3, 1), False, False, SiNo)
            End If
            i = i + 1

            'mese4
            MyXl.Application.Cells(righe, i).Value = dAtt.Fields("mese4").Value
            MyXl.Application.Cells(righe, i).Font.Bold = True
            MyXl.Application.Cells(righe, i).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37
            i = i + 1
            If IsNt(Idpropostaapp) = True Or Not Idpropostaapp = dAtt.Fields("idproposta").Value Then
                MyXl.Application.Cells(righe, i).Value = F_SpesoMensileConto(dAtt.Fields("idconto").Value, DateSerial(AnnoPrev, 4, 1), False, False, SiNo)
            End If
            i = i + 1

            'mese5
            MyXl.Application.Cells(righe, i).Value = dAtt.Fields("Mese5").Value
            MyXl.Application.Cells(righe, i).Font.Bold = True
            MyXl.Application.Cells(righe, i).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37
            i = i + 1
            If IsNt(Idpropostaapp) = True Or Not Idpropostaapp = dAtt.Fields("idproposta").Value Then
                MyXl.Application.Cells(righe, i).Value = F_SpesoMensileConto(dAtt.Fields("idconto").Value, DateSerial(AnnoPrev, 5, 1), False, False, SiNo)
            End If
            i = i + 1

            'mese6
            MyXl.Application.Cells(righe, i).Value = dAtt.Fields("Mese6").Value
            MyXl.Application.Cells(righe, i).Font.Bold = True
            MyXl.Application.Cells(righe, i).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37
            i = i + 1
            If IsNt(Idpropostaapp) = True Or Not Idpropostaapp = dAtt.Fields("idproposta").Value Then
                MyXl.Application.Cells(righe, i).Value = F_SpesoMensileConto(dAtt.Fields("idconto").Value, DateSerial(AnnoPrev, 6, 1), False, False, SiNo)
            End If
            i = i + 1

            'mese7
            MyXl.Application.Cells(righe, i).Value = dAtt.Fields("Mese7").Value
            MyXl.Application.Cells(righe, i).Font.Bold = True
            MyXl.Application.Cells(righe, i).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37
            i = i + 1
            If IsNt(Idpropostaapp) = True Or Not Idpropostaapp = dAtt.Fields("idproposta").Value Then
                MyXl.Application.Cells(righe, i).Value = F_SpesoMensileConto(dAtt.Fields("idconto").Value, DateSerial(AnnoPrev, 7, 1), False, False, SiNo)
            End If
            i = i + 1

            'mese8
            MyXl.Application.Cells(righe, i).Value = dAtt.Fields("Mese8").Value
            MyXl.Application.Cells(righe, i).Font.Bold = True
            MyXl.Application.Cells(righe, i).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37
            i = i + 1
            If IsNt(Idpropostaapp) = True Or Not Idpropostaapp = dAtt.Fields("idproposta").Value Then
                MyXl.Application.Cells(righe, i).Value = F_SpesoMensileConto(dAtt.Fields("idconto").Value, DateSerial(AnnoPrev, 8, 1), False, False, SiNo)
            End If
            i = i + 1

            'mese9
            MyXl.Application.Cells(righe, i).Value = dAtt.Fields("Mese9").Value
            MyXl.Application.Cells(righe, i).Font.Bold = True
            MyXl.Application.Cells(righe, i).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37
            i = i + 1
            If IsNt(Idpropostaapp) = True Or Not Idpropostaapp = dAtt.Fields("idproposta").Value Then
                MyXl.Application.Cells(righe, i).Value = F_SpesoMensileConto(dAtt.Fields("idconto").Value, DateSerial(AnnoPrev, 9, 1), False, False, SiNo)
            End If
            i = i + 1

            'mese10
            MyXl.Application.Cells(righe, i).Value = dAtt.Fields("Mese10").Value
            MyXl.Application.Cells(righe, i).Font.Bold = True
            MyXl.Application.Cells(righe, i).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37
            i = i + 1
            If IsNt(Idpropostaapp) = True Or Not Idpropostaapp = dAtt.Fields("idproposta").Value Then
                MyXl.Application.Cells(righe, i).Value = F_SpesoMensileConto(dAtt.Fields("idconto").Value, DateSerial(AnnoPrev, 10, 1), False, False, SiNo)
            End If
            i = i + 1

            'mese11
            MyXl.Application.Cells(righe, i).Value = dAtt.Fields("Mese11").Value
            MyXl.Application.Cells(righe, i).Font.Bold = True
            MyXl.Application.Cells(righe, i).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37
            i = i + 1
            If IsNt(Idpropostaapp) = True Or Not Idpropostaapp = dAtt.Fields("idproposta").Value Then
                MyXl.Application.Cells(righe, i).Value = F_SpesoMensileConto(dAtt.Fields("idconto").Value, DateSerial(AnnoPrev, 11, 1), False, False, SiNo)
            End If
            i = i + 1

            'mese12
            MyXl.Application.Cells(righe, i).Value = dAtt.Fields("Mese12").Value
            MyXl.Application.Cells(righe, i).Font.Bold = True
            MyXl.Application.Cells(righe, i).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37
            i = i + 1
            If IsNt(Idpropostaapp) = True Or Not Idpropostaapp = dAtt.Fields("idproposta").Value Then
                MyXl.Application.Cells(righe, i).Value = F_SpesoMensileConto(dAtt.Fields("idconto").Value, DateSerial(AnnoPrev, 12, 1), False, False, SiNo)
            End If
            i = i + 1

            ' AF is the forecast side of the closing pair, filled from Mesifuturi.
            If Not dAtt.Fields("idproposta").Value = 10000001 Then
                MyXl.Application.Cells(righe, i).Value = dAtt.Fields("Mesifuturi").Value
            End If
            MyXl.Application.Cells(righe, i).Font.Bold = True
            MyXl.Application.Cells(righe, i).Select()
            MyXl.Application.Selection.Interior.ColorIndex = 37
            i = i + 1

            ' AG uses the same rule as G, with the last flag set to True and the date at 1
            ' January.
            If IsNt(Idpropostaapp) = True Or (Not Idpropostaapp = dAtt.Fields("idproposta").Value And Not dAtt.Fields("idproposta").Value = 10000001) Then
                MyXl.Application.Cells(righe, i).Value = F_SpesoMensileConto(dAtt.Fields("idconto").Value, DateSerial(AnnoPrev, 1, 1), False, True, SiNo)
            End If

            ' The AH column written only when SiNo is False lies outside the F:AF styling and the
            ' H..AG totals in row 8.
            If SiNo = False Then
                i = i + 1
                MyXl.Application.Cells(righe, i).Value = dAtt.Fields("tipocontributo").Value
            End If
            ' The value is stored only after all cells of the row are written, so every test on
            ' this row compared against the record before it.
            Idpropostaapp = dAtt.Fields("idproposta").Value
            dAtt.MoveNext()


        End While 'fine file conti


        rrD = 0

        ' dAtt has to be closed before it is reopened below for the recovery query.
        dAtt.Close()

        'RECORD OPERATIVI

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

        ' Rows are chosen by the year of DataInizio and the project, and are ordered by project
        ' account and start date. The project title is looked up for each row further down.
        ssq = ssq & " where year(DataInizio) = " & AnnoPrev & " and IdProgetto = " & Id_Progetto

        ssq = ssq & " order by"
        ssq = ssq & " ProgettiDettaglioRecuperi.IdProgetto,"
        ssq = ssq & " idcontoprogetto, "

        ssq = ssq & " ProgettiDettaglioRecuperi.dataInizio "
        dAtt.Open(ssq, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' Excel is made visible before the recovery rows are written, so the remaining writes
        ' happen on screen.
        MyXl.Application.Visible = True

        ' When recoveries exist, two rows are left blank before the caption row. For example, a
        ' last account row of 20 puts the caption on 23 and the first recovery on 24.
        If dAtt.EOF = False Then
            dAtt.MoveFirst()

            'Inserimento riga oneri progetto
            righe = righe + 3
            MyXl.Application.Cells(righe, 5).Value = "Recupero Oneri di struttura"
        End If


        Do While dAtt.EOF = False
            m = 0
            i = 0
            righe = righe + 1
            With MyXl.Application
                'Descrizione conto
                .Cells(righe, 5).Select()
                ' Column E gets the project's titolobreve looked up by idprogetto, not the
                ' recovery's own description.
                .Cells(righe, 5).Value = CaricaValore("progetti", "titolobreve", "id", dAtt.Fields("idprogetto").Value)

                ' The month count includes both ends. For example, DataInizio in March and
                ' DataFine in June of the same year give DateDiff 3 + 1 = 4.
                ApriDbSede.Stringa = DateDiff(DateInterval.Month, CDate(dAtt.Fields("DataInizio").Value), CDate(dAtt.Fields("DataFine").Value)) + 1
                MeseDal = Month(dAtt.Fields("DataInizio").Value)
                ' Periods that run past AnnoPrev are cut at December. If MeseAl is less than
                ' MeseDal, the loop below writes nothing.
                MeseAl = If(Year(dAtt.Fields("DataFine").Value) > AnnoPrev, 12, Month(dAtt.Fields("DataFine").Value))

                ' The start value is one less than the first column to write. For example,
                ' MeseDal=3 gives i=11, so the first value goes to column 12 (L), the March
                ' forecast.
                i = 5 + 2 * MeseDal

                ' One value is written per month from MeseDal to MeseAl, each on the forecast side
                ' of its own month's pair (January in column H); i steps by 2.
                For m = MeseDal To MeseAl

                    i = i + 1

                    ' When IdValuta is above 1001 the monthly value is kept as it is; otherwise
                    ' its sign is flipped.
                    If dAtt.Fields("IdValuta").Value > 1001 Then
                        .Cells(righe, i).Value = dAtt.Fields("ValMensile").Value
                    Else
                        .Cells(righe, i).Value = dAtt.Fields("ValMensile").Value * -1
                    End If
                    MyXl.Application.Cells(righe, i).Font.Bold = True
                    i = i + 1

                Next
                ' The whole F:AF span of the recovery row gets the blue fill, whether or not a
                ' month received a value.
                ssq = "F" & righe & ":AF" & righe
                .Range(ssq).Select()

                .Selection.Interior.ColorIndex = 37

            End With
            dAtt.MoveNext()
        Loop 'del file CONTI mesi

        dAtt.Close()
        ' Row 8 sits just above the balance row 9, whose formula subtracts it.
        MyXl.Application.Cells(8, 5).Value = "Oneri progetto"
        MyXl.Application.Cells(8, 5).Font.Bold = True
        xlSheet.Range("H8").Select()
        ' Seen from row 8, R[6] is row 14 and R[righe-8] is the last row written. For example,
        ' righe=26 gives SUM over rows 14 to 26. The same formula is set in every column from H to
        ' AG.
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & righe - 8 & "]C)"

        xlSheet.Range("I8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & righe - 8 & "]C)"

        xlSheet.Range("J8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & righe - 8 & "]C)"
        xlSheet.Range("K8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & righe - 8 & "]C)"
        xlSheet.Range("L8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & righe - 8 & "]C)"
        xlSheet.Range("M8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & righe - 8 & "]C)"
        xlSheet.Range("N8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & righe - 8 & "]C)"
        xlSheet.Range("O8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & righe - 8 & "]C)"
        xlSheet.Range("P8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & righe - 8 & "]C)"
        xlSheet.Range("Q8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & righe - 8 & "]C)"
        xlSheet.Range("R8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & righe - 8 & "]C)"
        xlSheet.Range("S8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & righe - 8 & "]C)"
        xlSheet.Range("T8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & righe - 8 & "]C)"
        xlSheet.Range("U8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & righe - 8 & "]C)"
        xlSheet.Range("V8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & righe - 8 & "]C)"
        xlSheet.Range("W8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & righe - 8 & "]C)"
        xlSheet.Range("X8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & righe - 8 & "]C)"
        xlSheet.Range("Y8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & righe - 8 & "]C)"
        xlSheet.Range("Z8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & righe - 8 & "]C)"

        xlSheet.Range("AA8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="

        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & righe - 8 & "]C)"

        xlSheet.Range("AB8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & righe - 8 & "]C)"
        xlSheet.Range("AC8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & righe - 8 & "]C)"
        xlSheet.Range("AD8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & righe - 8 & "]C)"
        xlSheet.Range("AE8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & righe - 8 & "]C)"
        xlSheet.Range("AF8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & righe - 8 & "]C)"
        xlSheet.Range("AG8").Select()
        MyXl.Application.Selection.FormulaR1C1 = "="
        MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[6]C:R[" & righe - 8 & "]C)"
        ' Once the data is in, rows 2 to 12 are set bold at size 9 with automatic font colour.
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

            .ColorIndex = Microsoft.Office.Interop.Excel.Constants.xlAutomatic

        End With
        ' The balance row 9 gets its own fill (colour index 43) so it stands out from rows 10 to
        ' 12.
        MyXl.Application.Rows("9:9").Select()
        MyXl.Application.Selection.Font.Bold = True
        MyXl.Application.Selection.Interior.ColorIndex = 43


        ' Leaves before errEsp, so that normal completion does not fall into the error handler.
        Exit Sub
errEsp:
        ' Each error resumes at the statement after the one that failed, so a single failure does
        ' not stop the export.
        Resume Next

    End Sub

End Module
