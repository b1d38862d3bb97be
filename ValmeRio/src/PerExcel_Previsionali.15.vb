' Fills an Excel worksheet with a yearly summary for AnnoPrev and F_sede, laid out as column
' pairs: F/G for the opening of the year, one pair per month from H/I to AD/AE, and a closing pair
' AF/AG. The left column of each pair takes F_PrevisioneIntroitiSede values or zeros, and the
' right one takes the per-date Reali, Cash and Debiti calls. Header rows 2 to 10 come from
' FunzioniBudget, and row 8 formulas take rows 2 to 6 minus row 7, while row 2 of each later pair
' reads row 8 two columns left, so each opening is the previous closing. Project rows from the
' StringaRiepOngProgetti query start at row 13, recovery rows from ProgettiDettaglioRecuperi
' follow, and only then is row 7 set to sum all those rows, because its range depends on the last
' row written. SiNo selects the sheet, the project query and an argument of
' F_SpesoMensileProgetto, and it also decides whether tipocontributo is written.
Imports Microsoft.Office.Interop

Partial Module PerExcel_Previsionali


    ''' <summary>
    ''' Nothing is returned; the result is the filled sheet. SiNo picks one of two sheet names, is
    ''' passed to StringaRiepOngProgetti and to every F_SpesoMensileProgetto call, and adds column
    ''' 34 when False. AnnoPrev, F_sede, dAtt, cn, Stringa and ssq are used here without being
    ''' declared in the method.
    ''' </summary>
    Public Sub EsportaRiepPrevisionaleProgetti(Optional ByRef SiNo As Boolean = False)
        ' Up to the LeggiQ label a failing statement is skipped without any message, so a failed
        ' Excel call or budget function leaves its cell as it was and the export goes on.
        On Error Resume Next

        Dim i As Integer
        ' Riga is first a column offset for the monthly pairs, running from 6 to 30, and is later
        ' reused as the sheet row of the current project or recovery record.
        Dim Riga As Integer
        ' RigaQuidep is the column being written in a data row; it is advanced before and after
        ' each cell, so every step changes which pair a value lands in.
        Dim RigaQuidep As Integer
        ' DataMese is January 1 of AnnoPrev for the opening pair, then the last day of each month
        ' inside the loop, and it stays at the last day of December for the closing pair.
        Dim DataMese As Date
        ' TotAperturaMese only carries the month number i into F_PrevisioneIntroitiSede.
        Dim TotAperturaMese As Double
        Dim TotaleIntroiti As Double
        Dim Capitoli As String
        ' IdProgetto holds the idproposta of the previous project record, starting at 0, and
        ' decides whether the spend columns of the current row are computed.
        Dim IdProgetto As Integer
        ' MeseInizio and MeseFine bound the months a recovery row covers.
        Dim MeseInizio As Integer
        Dim MeseFine As Integer
        Dim counterMese As Integer


        ' SiNo chooses which of two sheet names FocusSheet is given; every later write goes
        ' through GestisciExcel.MyXl.Application or GestisciExcel.xlSheet.
        If SiNo = True Then
            GestisciExcel.FocusSheet("PrevisionaleRiepProgettiCash")
        Else
            GestisciExcel.FocusSheet("PrevisionaleRiepilogoProgetti")
        End If


        ' Selecting every cell makes the Selection.Font blocks below apply to the whole sheet; A1
        ' is then made the active cell inside that selection.
        GestisciExcel.MyXl.Application.Cells.Select()
        GestisciExcel.xlSheet.Range("A1").Activate()

        With GestisciExcel.MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With

        ' The second block repeats the first and adds the size, so the whole sheet starts as Times
        ' New Roman 8 point; rows 2 to 10 are raised to bold 9 point at the end.
        With GestisciExcel.MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With

        With GestisciExcel.MyXl.Application

            ' Each insert at row 9 shifts the rows below it down by one, so after two inserts rows
            ' 9 and 10 are new and the former row 9 becomes row 11; the labels and values for rows
            ' 9 and 10 written below land in these fresh rows.
            .Rows("9:9").Select()
            .Selection.Insert(Shift:=Excel.XlDirection.xlDown)

            'Impostazioni riga dui riepilogo
            .Rows("9:9").Select()
            .Selection.Insert(Shift:=Excel.XlDirection.xlDown)

            .Rows("9:10").Select()
            .Selection.Interior.ColorIndex = 44
        End With

        With GestisciExcel.MyXl.Application.Rows("9:10")
            .Select()
        End With

        With GestisciExcel.MyXl.Application.Selection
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

        ' The merge set just above is undone here, so rows 9 and 10 end up unmerged but keep the
        ' alignment, wrap and indent settings of that block.
        GestisciExcel.MyXl.Application.Selection.UnMerge()

        ' Thin continuous borders go on the four outer edges and on every inner vertical and
        ' horizontal line, so each cell of rows 9 and 10 is boxed.
        With GestisciExcel.MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeLeft)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .Weight = Excel.XlBorderWeight.xlThin
            .ColorIndex = Excel.Constants.xlAutomatic
        End With

        With GestisciExcel.MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeTop)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .Weight = Excel.XlBorderWeight.xlThin
            .ColorIndex = Excel.Constants.xlAutomatic
        End With

        With GestisciExcel.MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeBottom)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .Weight = Excel.XlBorderWeight.xlThin
            .ColorIndex = Excel.Constants.xlAutomatic
        End With

        With GestisciExcel.MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeRight)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .Weight = Excel.XlBorderWeight.xlThin
            .ColorIndex = Excel.Constants.xlAutomatic
        End With

        With GestisciExcel.MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlInsideVertical)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .Weight = Excel.XlBorderWeight.xlThin
            .ColorIndex = Excel.Constants.xlAutomatic
        End With

        With GestisciExcel.MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlInsideHorizontal)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .Weight = Excel.XlBorderWeight.xlThin
            .ColorIndex = Excel.Constants.xlAutomatic
        End With


        With GestisciExcel.MyXl.Application
            .Rows("9:10").Select()
            .Selection.Interior.ColorIndex = 44

            ' Column 5 (E) holds the labels of the header block; rows 6 and 7 get no label here,
            ' and row 7 is labelled only after the data rows.
            .Cells(2, 5).Value = "Apertura"
            .Cells(3, 5).Value = "Introiti"
            .Cells(4, 5).Value = "Proventi Cash"

            .Cells(5, 5).Value = "Pagamenti Cash di Debiti "
            .Cells(10, 5).Value = "Debiti v/Fornitori"

            .Cells(9, 5).Value = "Introiti dal Donor"
        End With
        ' January 1 of AnnoPrev is the date for every call of the opening pair in columns F and G.
        DataMese = DateSerial(AnnoPrev, 1, 1)

        GestisciExcel.MyXl.Application.Cells(2, 5).Font.Bold = True
        GestisciExcel.MyXl.Application.Cells(2, 5).Select()
        GestisciExcel.MyXl.Application.Selection.Interior.ColorIndex = 37

        GestisciExcel.MyXl.Application.Cells(2, 6).Font.Bold = True
        GestisciExcel.MyXl.Application.Cells(2, 6).Select()
        GestisciExcel.MyXl.Application.Selection.Interior.ColorIndex = 37
        GestisciExcel.MyXl.Application.Cells(2, 7).Font.Bold = True
        GestisciExcel.MyXl.Application.Cells(2, 7).Select()
        GestisciExcel.MyXl.Application.Selection.Interior.ColorIndex = 37

        ' Both columns of the opening pair start from the same F_RiportoCash value, so the left
        ' and right chains begin from one balance.
        GestisciExcel.MyXl.Application.Cells(2, 6).Value = FunzioniBudget.F_RiportoCash(DataMese, F_sede, True, False)
        GestisciExcel.MyXl.Application.Cells(2, 7).Value = FunzioniBudget.F_RiportoCash(DataMese, F_sede, True, False)

        ' Row 3 takes F_PrevisioneIntroitiSede with month argument 0 in F and a literal 0 in G,
        ' while row 9 repeats the F value and puts F_IntroitiRealiSede in G; row 8 does not sum
        ' row 9, so only row 3 moves the balance.
        GestisciExcel.MyXl.Application.Cells(3, 6).Value = FunzioniBudget.F_PrevisioneIntroitiSede(0, AnnoPrev, F_sede, True, False)
        GestisciExcel.MyXl.Application.Cells(3, 7).Value = 0

        GestisciExcel.MyXl.Application.Cells(9, 6).Value = FunzioniBudget.F_PrevisioneIntroitiSede(0, AnnoPrev, F_sede, True, False)
        GestisciExcel.MyXl.Application.Cells(9, 7).Value = FunzioniBudget.F_IntroitiRealiSede(DataMese, F_sede, True, False)

        ' Row 4 is 0 in both columns; row 5 of the opening pair is not written by this method.
        GestisciExcel.MyXl.Application.Cells(4, 6).Value = 0
        GestisciExcel.MyXl.Application.Cells(4, 7).Value = 0

        ' Only G gets a row 10 value in the opening pair; like row 9, row 10 lies outside the row
        ' 8 formula.
        GestisciExcel.MyXl.Application.Cells(10, 7).Value = FunzioniBudget.F_DebitiCrediti(DataMese, F_sede, True, False, 0)

        GestisciExcel.MyXl.Application.Cells(8, 6).Select()
        ' Seen from row 8, R[-6]C to R[-2]C covers rows 2 to 6 and R[-1]C is row 7, so F8 works
        ' out to SUM(F2:F6) minus F7. Row 7 gets its own SUM formulas only after all data rows
        ' exist.
        GestisciExcel.MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[-6]C:R[-2]C)-R[-1]C"
        GestisciExcel.MyXl.Application.Cells(8, 7).Select()
        GestisciExcel.MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[-6]C:R[-2]C)-R[-1]C"
        ' Month i writes its left column at Riga + 2 and its right at Riga + 3, and Riga grows by
        ' 2 per month. Month 1 therefore fills columns 8 and 9, month 12 fills 30 and 31, and
        ' after the loop Riga is 30, so the closing pair falls in columns 32 and 33.
        Riga = 6

        For i = 1 To 12

            ' Day 0 of month i + 1 is the last day of month i; for example, i = 12 gives
            ' DateSerial(AnnoPrev, 13, 0), the last day of December. The Reali, Cash and Debiti
            ' calls below all use this month-end.
            DataMese = DateSerial(AnnoPrev, i + 1, 0)
            ' The formula R[6]C[-2] in row 2 reads row 8 two columns to the left, which is the
            ' closing of the same side of the previous pair; in H2 it reads F8 and in I2 it reads
            ' G8.
            Stringa = "" & Lettera(Riga + 2) & "2"
            GestisciExcel.MyXl.Application.Range(Stringa).Select()
            GestisciExcel.MyXl.Application.ActiveCell.FormulaR1C1 = "=R[6]C[-2]"

            Stringa = "" & Lettera(Riga + 3) & "2"
            GestisciExcel.MyXl.Application.Range(Stringa).Select()
            GestisciExcel.MyXl.Application.ActiveCell.FormulaR1C1 = "=R[6]C[-2]"

            'Introiti in Apertura del Mese
            TotAperturaMese = i
            ' F_PrevisioneIntroitiSede gets the month number 1 to 12 through TotAperturaMese, and
            ' the same result goes into rows 3 and 9 of the left column; the right column gets
            ' F_IntroitiRealiSede at the month-end in both rows.
            GestisciExcel.MyXl.Application.Cells(3, Riga + 2).Value = (FunzioniBudget.F_PrevisioneIntroitiSede(TotAperturaMese, AnnoPrev, F_sede, False, False))


            'Introiti in Chiusura del Mese
            GestisciExcel.MyXl.Application.Cells(9, Riga + 2).Value = (FunzioniBudget.F_PrevisioneIntroitiSede(TotAperturaMese, AnnoPrev, F_sede, False, False))
            GestisciExcel.MyXl.Application.Cells(3, Riga + 3).Value = (FunzioniBudget.F_IntroitiRealiSede(DataMese, F_sede, False, False))
            GestisciExcel.MyXl.Application.Cells(9, Riga + 3).Value = (FunzioniBudget.F_IntroitiRealiSede(DataMese, F_sede, False, False))

            'Proventi Cash
            GestisciExcel.MyXl.Application.Cells(4, Riga + 2).Value = 0
            ' Row 4 is 0 on the left and F_ProventiCashReali on the right, and rows 5 and 10
            ' follow the same pattern with F_PagamentiCashDebiti and F_DebitiCrediti; of these,
            ' only rows 4 and 5 enter the row 8 total.
            GestisciExcel.MyXl.Application.Cells(4, Riga + 3).Value = FunzioniBudget.F_ProventiCashReali(DataMese, F_sede, False, False, 0)

            'Pagamento Cash di Debiti
            GestisciExcel.MyXl.Application.Cells(5, Riga + 2).Value = 0
            GestisciExcel.MyXl.Application.Cells(5, Riga + 3).Value = FunzioniBudget.F_PagamentiCashDebiti(DataMese, F_sede, False, False, 0)
            GestisciExcel.MyXl.Application.Cells(10, Riga + 2).Value = (0)
            GestisciExcel.MyXl.Application.Cells(10, Riga + 3).Value = (FunzioniBudget.F_DebitiCrediti(DataMese, F_sede, False, False, 0))

            ' The row 8 formula goes into both columns of every monthly pair, so each month's
            ' closing feeds row 2 of the next pair.
            GestisciExcel.MyXl.Application.Cells(8, (Riga + 2)).Select()
            GestisciExcel.MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[-6]C:R[-2]C)-R[-1]C"
            GestisciExcel.MyXl.Application.Cells(8, (Riga + 3)).Select()
            GestisciExcel.MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[-6]C:R[-2]C)-R[-1]C"
            Riga = Riga + 2
        Next

        ' The same layout is written once more for the closing pair in columns 32 and 33, with
        ' DataMese still at the end of December. Row 2 chains from the December pair, and rows 3
        ' and 9 use the calls with their last flag True and month argument 0. Row 4 is 0, and rows
        ' 5 and 10 are not written.
        Stringa = "" & Lettera(Riga + 2) & "2"
        GestisciExcel.MyXl.Application.Range(Stringa).Select()
        GestisciExcel.MyXl.Application.ActiveCell.FormulaR1C1 = "=R[6]C[-2]"

        Stringa = "" & Lettera(Riga + 3) & "2"
        GestisciExcel.MyXl.Application.Range(Stringa).Select()
        GestisciExcel.MyXl.Application.ActiveCell.FormulaR1C1 = "=R[6]C[-2]"

        'Introiti in Apertura del Mese
        GestisciExcel.MyXl.Application.Cells(3, Riga + 2).Value = (FunzioniBudget.F_PrevisioneIntroitiSede(0, AnnoPrev, F_sede, False, True))

        'Introiti in Chiusura del Mese
        GestisciExcel.MyXl.Application.Cells(3, Riga + 3).Value = (FunzioniBudget.F_IntroitiRealiSede(DataMese, F_sede, False, True))

        GestisciExcel.MyXl.Application.Cells(9, Riga + 2).Value = (FunzioniBudget.F_PrevisioneIntroitiSede(0, AnnoPrev, F_sede, False, True))
        GestisciExcel.MyXl.Application.Cells(9, Riga + 3).Value = (FunzioniBudget.F_IntroitiRealiSede(DataMese, F_sede, False, True))

        'Proventi Cash
        GestisciExcel.MyXl.Application.Cells(4, Riga + 2).Value = 0
        GestisciExcel.MyXl.Application.Cells(4, Riga + 3).Value = 0

        ' The two row 8 formulas here end the chain; they subtract row 7 of AF and AG, which the
        ' SUM formulas further down fill.
        GestisciExcel.MyXl.Application.Cells(8, (Riga + 2)).Select()
        GestisciExcel.MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[-6]C:R[-2]C)-R[-1]C"
        GestisciExcel.MyXl.Application.Cells(8, (Riga + 3)).Select()
        GestisciExcel.MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[-6]C:R[-2]C)-R[-1]C"



' An error raised by the Open below sends control back to this label, which sets the same handler
' again and repeats the Open with the same arguments.
LeggiQ:
        On Error GoTo LeggiQ

        'Apro la tabella con i progetti e me li percorro
        dAtt.Open(StringaRiepOngProgetti(SiNo), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' From here on, each error shows its description in a message box and execution resumes at
        ' the statement after the one that failed.
        On Error GoTo Errori
        'Caselle che servono per ricalcolare i totali dei progetti
        rrD = 0

        ' With no project rows the method returns here, before the recovery rows, the row 7 label
        ' and sums, and the final formatting of rows 2 to 10 are written.
        If dAtt.EOF = True Then
            dAtt.Close()
            Exit Sub
        End If

        dAtt.MoveFirst()
        arrayRigheD(0) = 0

        ' Riga turns from a column offset into a sheet row; starting at 12 and incremented at the
        ' top of the loop, it puts the first project on row 13 and each later record one row
        ' below.
        RigaQuidep = 1
        Riga = 1
        Riga = 12

        TotaleIntroiti = 0
        Capitoli = ""

        IdProgetto = 0
        MeseInizio = 0
        MeseFine = Riga


        ' Each record fills one row: column E gets Progetto. The even columns 6 to 32 get
        ' MesiPrec, mese1 to Mese12 and Mesifuturi, each bold and filled. The odd columns 7 to 33
        ' get F_SpesoMensileProgetto results.
        Do While dAtt.EOF = False

            counterMese = 0
            RigaQuidep = 4
            Riga = Riga + 1

            ' RigaQuidep ends at 5, so the project name goes into column E.
            RigaQuidep = 4
            RigaQuidep = RigaQuidep + 1



            GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Select()

            GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Value = dAtt.Fields("Progetto").Value

            RigaQuidep = RigaQuidep + 1
            'SPESO MENSILE Apertura del mese 

            If Not dAtt.Fields("idproposta").Value = 10000001 Then
                ' For idproposta 10000001 the MesiPrec and Mesifuturi cells stay empty, and the G
                ' and AG spend calls run only if IsNt(IdProgetto) holds; the twelve monthly field
                ' and spend cells have no such exception.
                GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Value = dAtt.Fields("MesiPrec").Value
            End If

            GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Font.Bold = True
            GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Select()
            GestisciExcel.MyXl.Application.Selection.Interior.ColorIndex = 37
            RigaQuidep = RigaQuidep + 1

            ' And binds tighter than Or in Visual Basic, so this reads IsNt(IdProgetto) Or
            ' (IdProgetto differs And idproposta is not 10000001); the bracketed test before
            ' column AG has the same meaning.
            If IsNt(IdProgetto) Or IdProgetto <> dAtt.Fields("idproposta").Value And dAtt.Fields("idproposta").Value <> 10000001 Then
                ' Column G passes January 1 of AnnoPrev with the first flag True, while every
                ' monthly column passes False for both flags.
                GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Value = F_SpesoMensileProgetto(dAtt.Fields("idproposta").Value, DateSerial(AnnoPrev, 1, 1), True, False, SiNo, 0)
            End If

            RigaQuidep = RigaQuidep + 1
            GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Value = dAtt.Fields("mese1").Value

            GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Font.Bold = True
            GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Select()
            GestisciExcel.MyXl.Application.Selection.Interior.ColorIndex = 37
            RigaQuidep = RigaQuidep + 1

            ' A month's spend is computed only when IsNt(IdProgetto) holds or this record's
            ' idproposta differs from the previous one. When several adjacent records share an
            ' idproposta, only the first of them gets the odd-column values; without this test,
            ' each repeat would make the same call and add to the row 7 sums.
            If IsNt(IdProgetto) Or IdProgetto <> dAtt.Fields("idproposta").Value Then
                ' Each month is passed as the first day of that month, here January, while the
                ' header rows use month-ends.
                GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Value = F_SpesoMensileProgetto(dAtt.Fields("idproposta").Value, DateSerial(AnnoPrev, 1, 1), False, False, SiNo, 0)
            End If

            RigaQuidep = RigaQuidep + 1
            GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Value = dAtt.Fields("mese2").Value

            GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Font.Bold = True
            GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Select()
            GestisciExcel.MyXl.Application.Selection.Interior.ColorIndex = 37
            RigaQuidep = RigaQuidep + 1

            If IsNt(IdProgetto) Or IdProgetto <> dAtt.Fields("idproposta").Value Then
                GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Value = F_SpesoMensileProgetto(dAtt.Fields("idproposta").Value, DateSerial(AnnoPrev, 2, 1), False, False, SiNo, 0)
            End If

            RigaQuidep = RigaQuidep + 1
            GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Value = dAtt.Fields("mese3").Value

            GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Font.Bold = True
            GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Select()
            GestisciExcel.MyXl.Application.Selection.Interior.ColorIndex = 37
            RigaQuidep = RigaQuidep + 1

            If IsNt(IdProgetto) Or IdProgetto <> dAtt.Fields("idproposta").Value Then
                GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Value = F_SpesoMensileProgetto(dAtt.Fields("idproposta").Value, DateSerial(AnnoPrev, 3, 1), False, False, SiNo, 0)
            End If


            RigaQuidep = RigaQuidep + 1
            GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Value = dAtt.Fields("mese4").Value

            GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Font.Bold = True
            GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Select()
            GestisciExcel.MyXl.Application.Selection.Interior.ColorIndex = 37
            RigaQuidep = RigaQuidep + 1

            If IsNt(IdProgetto) Or IdProgetto <> dAtt.Fields("idproposta").Value Then
                GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Value = F_SpesoMensileProgetto(dAtt.Fields("idproposta").Value, DateSerial(AnnoPrev, 4, 1), False, False, SiNo, 0)
            End If

            RigaQuidep = RigaQuidep + 1
            GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Value = dAtt.Fields("Mese5").Value

            GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Font.Bold = True
            GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Select()
            GestisciExcel.MyXl.Application.Selection.Interior.ColorIndex = 37
            RigaQuidep = RigaQuidep + 1

            If IsNt(IdProgetto) Or IdProgetto <> dAtt.Fields("idproposta").Value Then
                GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Value = F_SpesoMensileProgetto(dAtt.Fields("idproposta").Value, DateSerial(AnnoPrev, 5, 1), False, False, SiNo, 0)
            End If

            RigaQuidep = RigaQuidep + 1
            GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Value = dAtt.Fields("Mese6").Value

            GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Font.Bold = True
            GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Select()
            GestisciExcel.MyXl.Application.Selection.Interior.ColorIndex = 37
            RigaQuidep = RigaQuidep + 1

            If IsNt(IdProgetto) Or IdProgetto <> dAtt.Fields("idproposta").Value Then
                GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Value = F_SpesoMensileProgetto(dAtt.Fields("idproposta").Value, DateSerial(AnnoPrev, 6, 1), False, False, SiNo, 0)
            End If


            RigaQuidep = RigaQuidep + 1
            GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Value = dAtt.Fields("Mese7").Value

            GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Font.Bold = True
            GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Select()
            GestisciExcel.MyXl.Application.Selection.Interior.ColorIndex = 37
            RigaQuidep = RigaQuidep + 1

            If IsNt(IdProgetto) Or IdProgetto <> dAtt.Fields("idproposta").Value Then
                GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Value = F_SpesoMensileProgetto(dAtt.Fields("idproposta").Value, DateSerial(AnnoPrev, 7, 1), False, False, SiNo, 0)
            End If

            RigaQuidep = RigaQuidep + 1
            GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Value = dAtt.Fields("Mese8").Value

            GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Font.Bold = True
            GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Select()
            GestisciExcel.MyXl.Application.Selection.Interior.ColorIndex = 37
            RigaQuidep = RigaQuidep + 1

            If IsNt(IdProgetto) Or IdProgetto <> dAtt.Fields("idproposta").Value Then
                GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Value = F_SpesoMensileProgetto(dAtt.Fields("idproposta").Value, DateSerial(AnnoPrev, 8, 1), False, False, SiNo, 0)
            End If

            RigaQuidep = RigaQuidep + 1
            GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Value = dAtt.Fields("Mese9").Value

            GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Font.Bold = True
            GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Select()
            GestisciExcel.MyXl.Application.Selection.Interior.ColorIndex = 37
            RigaQuidep = RigaQuidep + 1

            If IsNt(IdProgetto) Or IdProgetto <> dAtt.Fields("idproposta").Value Then
                GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Value = F_SpesoMensileProgetto(dAtt.Fields("idproposta").Value, DateSerial(AnnoPrev, 9, 1), False, False, SiNo, 0)
            End If


            RigaQuidep = RigaQuidep + 1
            GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Value = dAtt.Fields("Mese10").Value

            GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Font.Bold = True
            GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Select()
            GestisciExcel.MyXl.Application.Selection.Interior.ColorIndex = 37
            RigaQuidep = RigaQuidep + 1

            If IsNt(IdProgetto) Or IdProgetto <> dAtt.Fields("idproposta").Value Then
                GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Value = F_SpesoMensileProgetto(dAtt.Fields("idproposta").Value, DateSerial(AnnoPrev, 10, 1), False, False, SiNo, 0)
            End If

            RigaQuidep = RigaQuidep + 1
            GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Value = dAtt.Fields("Mese11").Value

            GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Font.Bold = True
            GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Select()
            GestisciExcel.MyXl.Application.Selection.Interior.ColorIndex = 37
            RigaQuidep = RigaQuidep + 1

            If IsNt(IdProgetto) Or IdProgetto <> dAtt.Fields("idproposta").Value Then
                GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Value = F_SpesoMensileProgetto(dAtt.Fields("idproposta").Value, DateSerial(AnnoPrev, 11, 1), False, False, SiNo, 0)
            End If

            RigaQuidep = RigaQuidep + 1
            GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Value = dAtt.Fields("Mese12").Value

            GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Font.Bold = True
            GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Select()
            GestisciExcel.MyXl.Application.Selection.Interior.ColorIndex = 37
            RigaQuidep = RigaQuidep + 1

            If IsNt(IdProgetto) Or IdProgetto <> dAtt.Fields("idproposta").Value Then
                GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Value = F_SpesoMensileProgetto(dAtt.Fields("idproposta").Value, DateSerial(AnnoPrev, 12, 1), False, False, SiNo, 0)
            End If

            RigaQuidep = RigaQuidep + 1

            If Not dAtt.Fields("idproposta").Value = 10000001 Then
                GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Value = dAtt.Fields("Mesifuturi").Value
            End If

            GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Font.Bold = True
            GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Select()
            GestisciExcel.MyXl.Application.Selection.Interior.ColorIndex = 37

            RigaQuidep = RigaQuidep + 1
            ' Column AG gets F_SpesoMensileProgetto with January 1 and its fourth argument True,
            ' under the same test as column G.
            If IsNt(IdProgetto) Or (IdProgetto <> dAtt.Fields("idproposta").Value And dAtt.Fields("idproposta").Value <> 10000001) Then
                GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Value = F_SpesoMensileProgetto(dAtt.Fields("idproposta").Value, DateSerial(AnnoPrev, 1, 1), False, True, SiNo, 0)
            End If
            ' Column 34 gets tipocontributo only when SiNo is False, and it is neither bold nor
            ' filled.
            If SiNo = False Then
                RigaQuidep = RigaQuidep + 1
                GestisciExcel.MyXl.Application.Cells(Riga, RigaQuidep).Value = dAtt.Fields("tipocontributo").Value
            End If
            ' IdProgetto is updated only after the row is written, so the comparisons above see
            ' the previous record's idproposta.
            IdProgetto = dAtt.Fields("idproposta").Value
            dAtt.MoveNext()
        Loop

        rrD = 0

        ' dAtt must be closed here because the same recordset object is opened again with the
        ' recovery query.
        dAtt.Close()

        ' The recovery query takes the ProgettiDettaglioRecuperi rows whose DataInizio falls in
        ' AnnoPrev, ordered by project, project account and start date; periods that start in an
        ' earlier year are not selected even if they run into AnnoPrev.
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

        dAtt.Open(ssq, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' Excel is made visible before the recovery rows are written.
        GestisciExcel.MyXl.Application.Visible = True

        ' Only when recoveries exist is a label written in column E, three rows below the last
        ' project, so the first recovery row sits four rows below it.
        If Not dAtt.EOF Then


            dAtt.MoveFirst()

            Riga = Riga + 3
            GestisciExcel.MyXl.Application.Cells(Riga, 5).Value = "Recupero Oneri di struttura"
        End If


        Do While dAtt.EOF = False

            counterMese = 0
            RigaQuidep = 0
            Riga = Riga + 1

            With GestisciExcel.MyXl.Application


                .Cells(Riga, 5).Select()
                ' Column E shows the titolobreve that CaricaValore looks up in progetti by the
                ' record's idprogetto.
                .Cells(Riga, 5).Value = CaricaValore("progetti", "titolobreve", "id", dAtt.Fields("idprogetto").Value)


                Stringa = DateDiff(DateInterval.Month, dAtt.Fields("DataInizio").Value, dAtt.Fields("DataFine").Value) + 1
                MeseInizio = Month(dAtt.Fields("DataInizio").Value)
                ' MeseFine is 12 when DataFine lies in a year after AnnoPrev and is its month
                ' otherwise. A period starting in March and ending in a later year gives
                ' MeseInizio 3 and MeseFine 12, so ten cells are written in columns 12, 14 and so
                ' on up to 30. An end month before the start month writes nothing.
                MeseFine = If(Year(dAtt.Fields("DataFine").Value) > AnnoPrev, 12, Month(dAtt.Fields("DataFine").Value))

                ' Starting one column short lets the first increment in the loop land on column 6
                ' + 2 × MeseInizio, the left column of that month's pair; for March that is 12.
                RigaQuidep = 5 + 2 * MeseInizio

                ' One cell is written per month from MeseInizio to MeseFine, two columns apart,
                ' each in the forecast column of its own month (January in column 8, H). A period
                ' ending after AnnoPrev runs to December.
                For counterMese = MeseInizio To MeseFine
                    RigaQuidep = RigaQuidep + 1

                    ' When IdValuta is above 1001, ValMensile is divided by TassoInforEuro at the
                    ' last day of month counterMese in DataInizio's year; otherwise ValMensile is
                    ' taken as it is. Either way the sign is flipped, so recoveries lower the row
                    ' 7 sums and raise row 8.
                    If dAtt.Fields("IdValuta").Value > 1001 Then
                        .Cells(Riga, RigaQuidep).Value = dAtt.Fields("ValMensile").Value / TassoInforEuro(dAtt.Fields("IdValuta").Value, DateSerial(Year(dAtt.Fields("DataInizio").Value), counterMese + 1, 0)) * -1
                    Else
                        .Cells(Riga, RigaQuidep).Value = dAtt.Fields("ValMensile").Value * -1
                    End If
                    .Cells(Riga, RigaQuidep).Font.Bold = True
                    RigaQuidep = RigaQuidep + 1
                Next

                ' The fill always covers F to AF of the row, whichever months were written.
                ssq = "F" & Riga & ":" & "AF" & Riga
                .Range(ssq).Select()
                .Selection.Interior.ColorIndex = 37

            End With
            dAtt.MoveNext()
        Loop


        dAtt.Close()

        ' Row 7 is labelled only now, when Riga holds the last row written, projects or
        ' recoveries.
        GestisciExcel.MyXl.Application.Cells(7, 5).Value = "Oneri progetto"

        GestisciExcel.MyXl.Application.Cells(7, 5).Font.Bold = True

        GestisciExcel.xlSheet.Range("F7").Select()
        GestisciExcel.MyXl.Application.Selection.FormulaR1C1 = "="
        ' From row 7, R[5] is row 12 and R[Riga - 7] is row Riga, so each total sums row 12
        ' through the last written row, projects and recoveries together. For example, with Riga =
        ' 40 the formula is =SUM(R[5]C:R[33]C), which covers rows 12 to 40.
        GestisciExcel.MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & Riga - 7 & "]C)"

        GestisciExcel.xlSheet.Range("G7").Select()
        GestisciExcel.MyXl.Application.Selection.FormulaR1C1 = "="
        GestisciExcel.MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & Riga - 7 & "]C)"

        GestisciExcel.xlSheet.Range("H7").Select()
        GestisciExcel.MyXl.Application.Selection.FormulaR1C1 = "="
        GestisciExcel.MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & Riga - 7 & "]C)"

        GestisciExcel.xlSheet.Range("I7").Select()
        GestisciExcel.MyXl.Application.Selection.FormulaR1C1 = "="
        GestisciExcel.MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & Riga - 7 & "]C)"

        GestisciExcel.xlSheet.Range("J7").Select()
        GestisciExcel.MyXl.Application.Selection.FormulaR1C1 = "="
        GestisciExcel.MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & Riga - 7 & "]C)"


        GestisciExcel.xlSheet.Range("K7").Select()
        GestisciExcel.MyXl.Application.Selection.FormulaR1C1 = "="
        GestisciExcel.MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & Riga - 7 & "]C)"

        GestisciExcel.xlSheet.Range("L7").Select()
        GestisciExcel.MyXl.Application.Selection.FormulaR1C1 = "="
        GestisciExcel.MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & Riga - 7 & "]C)"

        GestisciExcel.xlSheet.Range("M7").Select()
        GestisciExcel.MyXl.Application.Selection.FormulaR1C1 = "="
        GestisciExcel.MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & Riga - 7 & "]C)"

        GestisciExcel.xlSheet.Range("N7").Select()
        GestisciExcel.MyXl.Application.Selection.FormulaR1C1 = "="
        GestisciExcel.MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & Riga - 7 & "]C)"


        GestisciExcel.xlSheet.Range("O7").Select()
        GestisciExcel.MyXl.Application.Selection.FormulaR1C1 = "="
        GestisciExcel.MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & Riga - 7 & "]C)"


        GestisciExcel.xlSheet.Range("P7").Select()
        GestisciExcel.MyXl.Application.Selection.FormulaR1C1 = "="
        GestisciExcel.MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & Riga - 7 & "]C)"

        GestisciExcel.xlSheet.Range("Q7").Select()
        GestisciExcel.MyXl.Application.Selection.FormulaR1C1 = "="
        GestisciExcel.MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & Riga - 7 & "]C)"

        GestisciExcel.xlSheet.Range("R7").Select()
        GestisciExcel.MyXl.Application.Selection.FormulaR1C1 = "="
        GestisciExcel.MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & Riga - 7 & "]C)"

        GestisciExcel.xlSheet.Range("S7").Select()
        GestisciExcel.MyXl.Application.Selection.FormulaR1C1 = "="
        GestisciExcel.MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & Riga - 7 & "]C)"

        GestisciExcel.xlSheet.Range("T7").Select()
        GestisciExcel.MyXl.Application.Selection.FormulaR1C1 = "="
        GestisciExcel.MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & Riga - 7 & "]C)"

        GestisciExcel.xlSheet.Range("U7").Select()
        GestisciExcel.MyXl.Application.Selection.FormulaR1C1 = "="
        GestisciExcel.MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & Riga - 7 & "]C)"

        GestisciExcel.xlSheet.Range("V7").Select()
        GestisciExcel.MyXl.Application.Selection.FormulaR1C1 = "="
        GestisciExcel.MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & Riga - 7 & "]C)"


        GestisciExcel.xlSheet.Range("W7").Select()
        GestisciExcel.MyXl.Application.Selection.FormulaR1C1 = "="
        GestisciExcel.MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & Riga - 7 & "]C)"

        GestisciExcel.xlSheet.Range("X7").Select()
        GestisciExcel.MyXl.Application.Selection.FormulaR1C1 = "="
        GestisciExcel.MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & Riga - 7 & "]C)"

        GestisciExcel.xlSheet.Range("Y7").Select()
        GestisciExcel.MyXl.Application.Selection.FormulaR1C1 = "="
        GestisciExcel.MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & Riga - 7 & "]C)"

        GestisciExcel.xlSheet.Range("Z7").Select()
        GestisciExcel.MyXl.Application.Selection.FormulaR1C1 = "="
        GestisciExcel.MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & Riga - 7 & "]C)"


        GestisciExcel.xlSheet.Range("AA7").Select()
        GestisciExcel.MyXl.Application.Selection.FormulaR1C1 = "="
        GestisciExcel.MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & Riga - 7 & "]C)"


        GestisciExcel.xlSheet.Range("AB7").Select()
        GestisciExcel.MyXl.Application.Selection.FormulaR1C1 = "="
        GestisciExcel.MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & Riga - 7 & "]C)"

        GestisciExcel.xlSheet.Range("AC7").Select()
        GestisciExcel.MyXl.Application.Selection.FormulaR1C1 = "="
        GestisciExcel.MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & Riga - 7 & "]C)"


        GestisciExcel.xlSheet.Range("AD7").Select()
        GestisciExcel.MyXl.Application.Selection.FormulaR1C1 = "="
        GestisciExcel.MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & Riga - 7 & "]C)"

        GestisciExcel.xlSheet.Range("AE7").Select()
        GestisciExcel.MyXl.Application.Selection.FormulaR1C1 = "="
        GestisciExcel.MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & Riga - 7 & "]C)"


        GestisciExcel.xlSheet.Range("AF7").Select()
        GestisciExcel.MyXl.Application.Selection.FormulaR1C1 = "="
        GestisciExcel.MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & Riga - 7 & "]C)"

        GestisciExcel.xlSheet.Range("AG7").Select()
        GestisciExcel.MyXl.Application.Selection.FormulaR1C1 = "="
        GestisciExcel.MyXl.Application.ActiveCell.FormulaR1C1 = "=SUM(R[5]C:R[" & Riga - 7 & "]C)"

        ' Rows 2 to 10 end bold at 9 point with automatic font colour, overriding the 8 point set
        ' for the whole sheet at the start.
        GestisciExcel.MyXl.Application.Rows("2:10").Select()
        With GestisciExcel.MyXl.Application.Selection.Font

            .Bold = True
        End With
        With GestisciExcel.MyXl.Application.Selection.Font
            .Size = 9
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone
            .ColorIndex = Excel.Constants.xlAutomatic
        End With

        ' Row 8 is set bold and filled with colour index 43.
        GestisciExcel.MyXl.Application.Rows("8:8").Select()
        With GestisciExcel.MyXl.Application.Selection.Font
            .Bold = True
        End With
        With GestisciExcel.MyXl.Application.Selection.Interior
            .ColorIndex = 43
        End With

        ' Exit Sub keeps a normal run from falling into the Errori handler.
        Exit Sub
Errori:
        ' Resume Next continues after the failing statement, so one run may show several messages
        ' and still reach the end of the sheet.
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Module
