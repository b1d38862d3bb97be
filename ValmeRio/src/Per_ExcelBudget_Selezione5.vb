' Builds a budget expense detail worksheet in Excel through COM automation, reading rows from the
' shared recordset rrcd1 and writing them through GestisciExcel. Xls_dettaglioSpese groups
' consecutive records by field 2, gives each group a coloured heading row, and adds a per-group
' SUM total. It closes with a grand total that adds the recorded total rows. FormattaRiga shades
' and borders every row it writes, and Intesta fills the three title lines. F_SpesoReportMese
' separately sums one account's converted amounts over one calendar month.
Imports Microsoft.Office.Interop

Module Per_ExcelBudget_Selezione5
    Dim Col As Integer
    Dim N As Integer
    Dim Rig As Double

    ''' <summary>
    ''' Formats one sheet row from column A to column Lettera(Colonne), applying a fill pattern only
    ''' when F_Pari(r) is true. It works through Select and Application.Selection, so it changes the
    ''' user's selection and acts on whatever sheet is active at that moment.
    ''' </summary>
    Private Sub FormattaRiga(ByRef r As Double, ByRef Colonne As Integer)
        If F_Pari(r) Then
            GestisciExcel.xlSheet.Range("A" & r & ":" & Lettera(Colonne) & r).Select()
            GestisciExcel.MyXl.Application.Selection.Interior.Pattern = Excel.Constants.xlBoth
        End If
        ' The range is selected again even when it was selected above, so the border settings
        ' below always target this row. Diagonals are cleared, and every edge and inner divider
        ' gets a thin continuous line.
        GestisciExcel.xlSheet.Range("A" & r & ":" & Lettera(Colonne) & r).Select()
        GestisciExcel.MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlDiagonalDown).LineStyle = Excel.Constants.xlNone
        GestisciExcel.MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlDiagonalUp).LineStyle = Excel.Constants.xlNone
        With GestisciExcel.MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeLeft)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .ColorIndex = 0
            .Weight = Excel.XlBorderWeight.xlThin
        End With
        With GestisciExcel.MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeTop)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .ColorIndex = 0
            .Weight = Excel.XlBorderWeight.xlThin
        End With
        With GestisciExcel.MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeBottom)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .ColorIndex = 0
            .Weight = Excel.XlBorderWeight.xlThin
        End With
        With GestisciExcel.MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeRight)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .ColorIndex = 0
            .Weight = Excel.XlBorderWeight.xlThin
        End With
        With GestisciExcel.MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlInsideVertical)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .ColorIndex = 0
            .Weight = Excel.XlBorderWeight.xlThin
        End With
        With GestisciExcel.MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlInsideHorizontal)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .ColorIndex = 0
            .Weight = Excel.XlBorderWeight.xlThin
        End With

    End Sub
    ''' <summary>
    ''' Writes the report title block: the project short title in A1, the budget and report periods
    ''' in A2, and the currency in A3. Of its parameters, only the four dates and DcValuta are read
    ''' here.
    ''' </summary>
    Private Sub Intesta(ByRef DCInterim As Integer, ByRef DataAvvio As Date, ByRef DataClose As Date, ByRef DataInizio As Date, ByRef DataFine As Date, ByRef C_periodo As Short, ByRef N_revisione As Integer, ByRef DcValuta As String, ByRef DateArray() As Date)
        Dim Colonne As Integer
        Dim Rigaexcel As Double

        ' All cells are selected first, so the font settings apply to the whole sheet rather than
        ' only to A1.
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
        ' Repeats the font setup and adds size 8, which becomes the base size that later heading
        ' and total rows enlarge.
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
        Colonne = 1
        Rigaexcel = 1
        GestisciExcel.MyXl.Application.Cells(Rigaexcel, Colonne).Value = CaricaValore("progetti", "Titolobreve", "id", Id_Progetto)
        Colonne = 1
        Rigaexcel = 2
        ' The dates are joined into the text by implicit conversion, so their format follows the
        ' machine's current culture settings.
        GestisciExcel.MyXl.Application.Cells(Rigaexcel, Colonne).Value = "Budget from  " & DataAvvio & " to " & DataClose & " " & "Report from  " & DataInizio & " to " & DataFine
        Colonne = 1
        Rigaexcel = 3
        GestisciExcel.MyXl.Application.Cells(Rigaexcel, Colonne).Value = "Currency " & DcValuta
    End Sub
    ''' <summary>
    ''' Row formatter like FormattaRiga, but it sets colours. Rows where F_Pari(r) is true get
    ''' ColorIndex 15 across the whole row. On other rows, from column 7 up to Colonne, only the
    ''' columns for which F_Pari returns false get ColorIndex 24.
    ''' </summary>
    Private Sub FormattaRigaMep(ByRef r As Double, ByRef Colonne As Integer)
        Dim c1 As Integer
        Dim C As Double
        If F_Pari(r) Then
            GestisciExcel.xlSheet.Range("A" & r & ":" & Lettera(Colonne) & r).Select()
            With GestisciExcel.MyXl.Application.Selection.Interior
                .ColorIndex = 15
                .Pattern = Excel.Constants.xlBoth
            End With
        Else
            For C = 7 To Colonne
                If Not F_Pari(C) Then
                    c1 = C
                    ' ApriDbSede.Stringa serves as a shared scratch string for the address here,
                    ' so any value a caller left in it is overwritten.
                    ApriDbSede.Stringa = Lettera(c1) & r & ":" & Lettera(c1) & r
                    GestisciExcel.MyXl.Application.Range(ApriDbSede.Stringa).Select()
                    With GestisciExcel.MyXl.Application.Selection.Interior
                        .ColorIndex = 24
                        .Pattern = Excel.Constants.xlBoth
                    End With
                End If
            Next
        End If
        ' Borders are applied after the fills, with the same pattern FormattaRiga uses.
        GestisciExcel.xlSheet.Range("A" & r & ":" & Lettera(Colonne) & r).Select()
        GestisciExcel.MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlDiagonalDown).LineStyle = Excel.Constants.xlNone
        GestisciExcel.MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlDiagonalUp).LineStyle = Excel.Constants.xlNone
        With GestisciExcel.MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeLeft)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .ColorIndex = 0
            .Weight = Excel.XlBorderWeight.xlThin
        End With
        With GestisciExcel.MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeTop)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .ColorIndex = 0
            .Weight = Excel.XlBorderWeight.xlThin
        End With
        With GestisciExcel.MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeBottom)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .ColorIndex = 0
            .Weight = Excel.XlBorderWeight.xlThin
        End With
        With GestisciExcel.MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlEdgeRight)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .ColorIndex = 0
            .Weight = Excel.XlBorderWeight.xlThin
        End With
        With GestisciExcel.MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlInsideVertical)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .ColorIndex = 0
            .Weight = Excel.XlBorderWeight.xlThin
        End With
        With GestisciExcel.MyXl.Application.Selection.Borders(Excel.XlBordersIndex.xlInsideHorizontal)
            .LineStyle = Excel.XlLineStyle.xlContinuous
            .ColorIndex = 0
            .Weight = Excel.XlBorderWeight.xlThin
        End With

    End Sub

    ''' <summary>
    ''' Writes the detail sheet from the already open rrcd1, starting with a header row at row 5. A
    ''' new group starts whenever field 2 changes. When a group starts, the previous one gets a
    ''' total row, then a page break and a heading row are added. Every record becomes one detail
    ''' row with a running total. RigaDB is the current sheet row, ColDB is the row the current
    ''' group's sum counts back to, and c is the formatted column width.
    ''' </summary>
    Sub Xls_dettaglioSpese()
        ' Any runtime error shows its description and then resumes at the next statement, so one
        ' failing cell or lookup does not stop the rest of the sheet.
        On Error GoTo gesticoutput
        Dim DataAux, DataIniziale, datafinale As String
        Dim C As Integer
        Dim r As Short
        Dim Pag As Short
        Dim NPag As Short
        Dim RigaDB As Double
        Dim ColDB As Integer
        Dim TB1 As Integer
        Dim C1 As Integer
        Dim KS As Short
        Dim Rig_capitolo As Integer
        ' Holds the sheet row of each group total row so the grand total can reference them;
        ' indexes 0 to 500 give 501 slots.
        Dim ImpList(500) As Integer
        Dim i As Short
        Dim ContaVoci As Integer
        Dim DcVocePrec As Double
        Dim N_sede As Double
        Dim IdPartita As Double
        Dim TotB As Decimal
        Pag = 0
        NPag = 0
        KS = 0
        C1 = 0
        ColDB = 0
        DcVocePrec = 0
        Rig_capitolo = 0
        TB1 = 0
        DcVocePrec = 0
        i = 0

        For i = 0 To 500
            ImpList(i) = 0
        Next
        i = 0
        DataAux = ""
        DataIniziale = ""
        datafinale = ""
        RigaDB = 0
        TB1 = 0
        ' The column list is appended to the shared sql string. rrcd1 is read by position below,
        ' so its column order decides which value lands in which sheet column.
        sql = sql & vbCrLf & " Conti.idprogetto,"
        sql = sql & vbCrLf & " Conti.NomeConto As [Budget Line],"
        sql = sql & vbCrLf & " Conti.ContoReport As [Budget Item],"
        sql = sql & vbCrLf & " " & NomeContabilità & ".DataTransazione as [Rec Date],"
        sql = sql & vbCrLf & " " & NomeContabilità & ".DataReport as [Rep Date],"
        sql = sql & vbCrLf & " " & NomeContabilità & ".DataFattura as [Doc Date]"
        sql = sql & vbCrLf & " " & NomeContabilità & ".NumeroTransazione as [Rec Nr] ,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".Description,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".Ref_Nr,"
        sql = sql & vbCrLf & " valute.descrizione as Currency,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".ImportoDepositi-" & NomeContabilità & ".ImportoPrelievi AS Amount,"
        sql = sql & vbCrLf & " " & NomeContabilità & ".EuroDepositi-" & NomeContabilità & ".EuroPrelievi AS [Converted]"
        sql = sql & vbCrLf & ", " & NomeContabilità & Chr(46) & "TassoCambio"
        sql = sql & vbCrLf & ", " & NomeContabilità & ".idsede"

        ' Row 5 is the column header row; data starts below it.
        RigaDB = 5

        ' Columns 1 to 11 get the names of recordset fields 1 to 11. Field 0 is skipped, matching
        ' the detail loop.
        For i = 1 To 11
            TB1 = TB1 + 1

            GestisciExcel.MyXl.Application.Cells(RigaDB, TB1).Font.Bold = True
            GestisciExcel.MyXl.Application.Cells(RigaDB, TB1).Value = rrcd1.Fields(i).Name
        Next

        i = 9
        TB1 = TB1 + 1
        GestisciExcel.MyXl.Application.Cells(RigaDB, TB1).Font.Bold = True
        ' Column 12 heads the running total and column 13 the exchange rate, so the normal width
        ' is 13 columns. In the partitadoppiaextra mode, three more headers bring it to 16, which
        ' is the c used for formatting below.
        GestisciExcel.MyXl.Application.Cells(RigaDB, TB1).Value = "Progr. in " & CaricaValore("valute", "descrizione", "id", Id_Valuta)
        TB1 = TB1 + 1

        GestisciExcel.MyXl.Application.Cells(RigaDB, TB1).Font.Bold = True
        GestisciExcel.MyXl.Application.Cells(RigaDB, TB1).Value = "Exchange Rate"

        If LCase(NomeContabilità) = "partitadoppiaextra" Then

            TB1 = TB1 + 1

            GestisciExcel.MyXl.Application.Cells(RigaDB, TB1).Font.Bold = True
            GestisciExcel.MyXl.Application.Cells(RigaDB, TB1).Value = "Cofin.Progetto"


            TB1 = TB1 + 1

            GestisciExcel.MyXl.Application.Cells(RigaDB, TB1).Font.Bold = True
            GestisciExcel.MyXl.Application.Cells(RigaDB, TB1).Value = "Cofin. Conto"

            TB1 = TB1 + 1

            GestisciExcel.MyXl.Application.Cells(RigaDB, TB1).Font.Bold = True
            GestisciExcel.MyXl.Application.Cells(RigaDB, TB1).Value = "Importo Origine"

        End If

        TB1 = 0
        ContaVoci = 0
        ' DataAux holds the field 2 value of the current group. It starts empty, so the first
        ' record takes the IsNt branch, and later records either open a new group or are appended
        ' to the current one.
        While Not rrcd1.EOF
            With rrcd1
                If Not IsNt(DataAux) And DataAux <> rrcd1.Fields(2).Value Then
                    ' KS is the distance back to the group's start row. For example, with ColDB 6,
                    ' details in rows 7 to 9 and RigaDB 9, KS is 3. The total lands in row 10, and
                    ' R[-3]C:R[-1]C there covers rows 7 to 9.
                    KS = RigaDB - ColDB
                    ApriDbSede.Stringa = "=SUM(R[-" & KS & "]C:R[-1]C)"

                    RigaDB = RigaDB + 1
                    If LCase(NomeContabilità) = "partitadoppiaextra" Then
                        c = 16
                    Else

                        c = 13
                    End If
                    FormattaRiga(RigaDB, c)
                    ' Records the total row. The counter stops at 500, so any further totals keep
                    ' overwriting slot 500 and only the last of them reaches the grand total.
                    ImpList(ContaVoci) = RigaDB
                    If ContaVoci < 500 Then
                        ContaVoci = ContaVoci + 1
                    End If
                    GestisciExcel.MyXl.Application.Cells(RigaDB, 7).Value = "Total"
                    GestisciExcel.MyXl.Application.Cells(RigaDB, 7).Font.Bold = True
                    GestisciExcel.MyXl.Application.Cells(RigaDB, 11).Value = ApriDbSede.Stringa
                    GestisciExcel.MyXl.Application.Cells(RigaDB, 11).Font.Bold = True
                    RigaDB = RigaDB + 1
                    FormattaRiga(RigaDB, c)

                    ' The new heading row is bold, 12 point and ColorIndex 33 across all c
                    ' columns.
                    For i = 1 To c
                        GestisciExcel.MyXl.Application.Cells(RigaDB, i).Select()
                        GestisciExcel.MyXl.Application.Cells(RigaDB, i).Font.Bold = True
                        With GestisciExcel.MyXl.Application.Selection.Font
                            .NAME = "Times New Roman"
                            .Size = 12
                        End With
                        With GestisciExcel.MyXl.Application.Selection.Interior
                            .ColorIndex = 33
                        End With
                    Next

                    GestisciExcel.MyXl.Application.Cells(RigaDB, 1).Select()
                    ' A horizontal page break is added above the heading row, so each group after
                    ' the first starts on a new printed page.
                    GestisciExcel.MyXl.Application.ActiveWindow.SelectedSheets.HPageBreaks.Add(GestisciExcel.MyXl.Application.ActiveCell)

                    DataAux = rrcd1.Fields(2).Value

                    ' Column 1 is written with field 1 and then replaced by the label "Budget
                    ' Item"; field 1 remains visible in column 7.
                    GestisciExcel.MyXl.Application.Cells(RigaDB, 1).Value = rrcd1.Fields(1).Value
                    GestisciExcel.MyXl.Application.Cells(RigaDB, 1).Font.Bold = True
                    GestisciExcel.MyXl.Application.Cells(RigaDB, 1).Value = "Budget Item"
                    GestisciExcel.MyXl.Application.Cells(RigaDB, 1).Font.Bold = True
                    GestisciExcel.MyXl.Application.Cells(RigaDB, 7).Value = rrcd1.Fields(1).Value
                    GestisciExcel.MyXl.Application.Cells(RigaDB, 7).Font.Bold = True
                    ' From here the next total counts back to this heading row, whose column 11 is
                    ' left blank, so only detail rows add to the sum.
                    ColDB = RigaDB
                    RigaDB = RigaDB + 1
                    FormattaRiga(RigaDB, c)

                ElseIf IsNt(DataAux) Then
                    If LCase(NomeContabilità) = "partitadoppiaextra" Then
                        c = 16
                    Else
                        c = 13
                    End If
                    ' For the first group, ColDB is the header row 5, so its first total also
                    ' spans the heading row at 6. That heading has nothing in column 11, so the
                    ' sum is unchanged.
                    ColDB = RigaDB
                    RigaDB = RigaDB + 1
                    FormattaRiga(RigaDB, c)

                    For i = 1 To c
                        GestisciExcel.MyXl.Application.Cells(RigaDB, i).Select()
                        GestisciExcel.MyXl.Application.Cells(RigaDB, i).Font.Bold = True
                        With GestisciExcel.MyXl.Application.Selection.Font
                            .NAME = "Times New Roman"
                            .Size = 12
                        End With
                        With GestisciExcel.MyXl.Application.Selection.Interior
                            .ColorIndex = 33
                        End With
                    Next

                    DataAux = rrcd1.Fields(2).Value

                    GestisciExcel.MyXl.Application.Cells(RigaDB, 1).Value = rrcd1.Fields(1).Value
                    GestisciExcel.MyXl.Application.Cells(RigaDB, 1).Font.Bold = True
                    GestisciExcel.MyXl.Application.Cells(RigaDB, 1).Value = "Budget Item"
                    GestisciExcel.MyXl.Application.Cells(RigaDB, 1).Font.Bold = True
                    GestisciExcel.MyXl.Application.Cells(RigaDB, 7).Value = rrcd1.Fields(1).Value
                    GestisciExcel.MyXl.Application.Cells(RigaDB, 7).Font.Bold = True
                    RigaDB = RigaDB + 1
                    FormattaRiga(RigaDB, c)

                Else ' linea vuota

                    ' The record continues the current group, and c keeps the width set when the
                    ' group opened.
                    RigaDB = RigaDB + 1
                    FormattaRiga(RigaDB, c)

                End If

                GestisciExcel.MyXl.Application.Cells(RigaDB, 1).Select()
                TB1 = 0
                ' Fields 1 to 11 are copied into columns 1 to 11 of the detail row. The selects
                ' for fields 3 to 5 change only the selection, not the values.
                For i = 1 To 11
                    TB1 = TB1 + 1
                    GestisciExcel.MyXl.Application.Cells(RigaDB, TB1).Value = rrcd1.Fields(i).Value
                    If i = 3 Then
                        GestisciExcel.MyXl.Application.Cells(RigaDB, TB1).Select()
                    End If
                    If i = 4 Then
                        GestisciExcel.MyXl.Application.Cells(RigaDB, TB1).Select()
                    End If
                    If i = 5 Then
                        GestisciExcel.MyXl.Application.Cells(RigaDB, TB1).Select()
                    End If

                    ' Column 6 is rewritten as field 6 followed by the city that CaricaValore
                    ' returns for the record's idsede in elencosedi.
                    If i = 6 Then
                        'pagato/incassato id nome dela sede    elencosedi->Città
                        N_sede = rrcd1.Fields("idsede").Value

                        GestisciExcel.MyXl.Application.Cells(RigaDB, TB1).Value = rrcd1.Fields(i).Value & " " & CaricaValore("elencosedi", "città", "Idsede", N_sede)
                        r = r + 1
                    End If
                Next

                TB1 = TB1 + 1

                GestisciExcel.MyXl.Application.Cells(RigaDB, TB1).Font.Bold = True
                GestisciExcel.MyXl.Application.Cells(RigaDB, TB1).Interior.ColorIndex = 15

                ' Running total in column 12: the cell above plus column 11 of this row. With 100
                ' and 50 in column 11 of two consecutive details, column 12 shows 100 and then
                ' 150. Heading rows leave column 12 blank, so the running total restarts in each
                ' group.
                ApriDbSede.Stringa = "=R[-1]C+RC[-1]"
                GestisciExcel.MyXl.Application.Cells(RigaDB, TB1).Value = ApriDbSede.Stringa

                TB1 = TB1 + 1
                GestisciExcel.MyXl.Application.Cells(RigaDB, TB1).Value = .Fields("TassoCambio").Value

                ' In the partitadoppiaextra mode, each record opens rrcd5 on the partitadoppia row
                ' whose idtransazione equals the record's idorigine. Columns 14 to 16 are filled
                ' only if that row exists, and the recordset is closed again before the next
                ' record.
                If LCase(NomeContabilità) = "partitadoppiaextra" Then
                    rrcd5.Open("select * from partitadoppia where idtransazione =" & CLng(.Fields("idorigine").Value), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
                    If Not rrcd5.EOF Then
                        TB1 = TB1 + 1
                        GestisciExcel.MyXl.Application.Cells(RigaDB, TB1).Value = CaricaValore("progetti", "titolobreve", "id", rrcd5.Fields("idprogettorendiconto").Value)
                        TB1 = TB1 + 1
                        GestisciExcel.MyXl.Application.Cells(RigaDB, TB1).Value = CaricaValore("conti", "Contoreport + ' ' + nomeconto", "idconto", rrcd5.Fields("idconto").Value)

                        TB1 = TB1 + 1
                        GestisciExcel.MyXl.Application.Cells(RigaDB, TB1).Value = rrcd5.Fields("eurodepositi").Value - rrcd5.Fields("europrelievi").Value
                    End If
                    rrcd5.Close()
                End If

                ' With S_Unione set, one more column holds a project title. It is found through
                ' the idprogettorendiconto that CaricaValore returns for the partitadoppia row
                ' matching this record's idsede and transaction number. That column lies beyond c,
                ' so FormattaRiga does not border it.
                If S_Unione Then
                    TB1 = TB1 + 1

                    IdPartita = CaricaValore("Partitadoppia", "idprogettorendiconto", " idsede=" & rrcd1.Fields("idsede").Value & " and numerotransazione ", rrcd1.Fields(6).Value)
                    GestisciExcel.MyXl.Application.Cells(RigaDB, TB1).Value = CaricaValore("progetti", "titolobreve", "ID", IdPartita)

                End If
            End With


            TotB = 0

            rrcd1.MoveNext()

        End While

        ' After the loop, the last group is closed the same way as at a group change, because no
        ' further record triggers that branch.
        KS = RigaDB - ColDB
        ApriDbSede.Stringa = "=SUM(R[-" & KS & "]C:R[-1]C)"

        If LCase(NomeContabilità) = "partitadoppiaextra" Then
            c = 16
        Else
            c = 13
        End If
        RigaDB = RigaDB + 1
        FormattaRiga(RigaDB, c)
        ImpList(ContaVoci) = RigaDB
        If ContaVoci < 500 Then
            ContaVoci = ContaVoci + 1
        End If

        GestisciExcel.MyXl.Application.Cells(RigaDB, 7).Select()
        GestisciExcel.MyXl.Application.Cells(RigaDB, 7).Value = "Total"
        GestisciExcel.MyXl.Application.Cells(RigaDB, 7).Font.Bold = True

        GestisciExcel.MyXl.Application.Cells(RigaDB, 11).Select()
        GestisciExcel.MyXl.Application.Cells(RigaDB, 11).Value = ApriDbSede.Stringa
        GestisciExcel.MyXl.Application.Cells(RigaDB, 11).Font.Bold = True
        RigaDB = RigaDB + 1
        FormattaRiga(RigaDB, c)
        KS = 2
        ApriDbSede.Stringa = "="

        ' The grand total formula joins relative references to every recorded total row. For
        ' example, with totals at rows 10 and 15 and the grand row at 16, it becomes
        ' =(R[-6]C)+(R[-1]C).
        For r = 0 To 0
            If IsNt(ImpList(r)) Then Exit For ' è vuoto
            KS = RigaDB - ImpList(r)
            ApriDbSede.Stringa = ApriDbSede.Stringa & "(R[-" & KS & "]C)"
        Next
        ' The loop runs up to ContaVoci inclusive, which reaches one slot past the last recorded
        ' total; that slot still holds 0 from the initial clearing, and the IsNt check decides
        ' whether it is added.
        For r = 1 To ContaVoci
            If IsNt(ImpList(r)) = False Then ' non è vuoto
                KS = RigaDB - ImpList(r)
                ApriDbSede.Stringa = ApriDbSede.Stringa & "+(R[-" & KS & "]C)"

            End If
        Next

        GestisciExcel.MyXl.Application.Cells(RigaDB, 7).Select()
        GestisciExcel.MyXl.Application.Cells(RigaDB, 7).Value = "Total"
        GestisciExcel.MyXl.Application.Cells(RigaDB, 7).Font.Bold = True


        GestisciExcel.MyXl.Application.Cells(RigaDB, 11).Select()
        GestisciExcel.MyXl.Application.Cells(RigaDB, 11).Value = ApriDbSede.Stringa
        GestisciExcel.MyXl.Application.Cells(RigaDB, 11).Font.Bold = True


        ' Only the first c columns of the grand total row are shaded and enlarged to 14 point.
        For C1 = 1 To c
            GestisciExcel.MyXl.Application.Cells(RigaDB, C1).Interior.ColorIndex = 15
            GestisciExcel.MyXl.Application.Cells(RigaDB, C1).Font.Size = 14
        Next


        Exit Sub
' Shows the error text, then Resume Next continues right after the statement that failed.
gesticoutput:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Returns the sum of eurodepositi minus europrelievi for one account over the calendar month
    ''' containing data, filtered on DataReport. It returns 0 when the inputs are rejected by the
    ''' IsNt checks or when nothing matches.
    ''' </summary>
    Public Function F_SpesoReportMese(ByRef C_Conto As Double, ByRef data As Date) As Double
        Dim rs1 As ADODB.Recordset
        Dim sql As String

        F_SpesoReportMese = 0
        If IsNt(C_Conto) Then Exit Function
        If IsNt(data) Then Exit Function
        If Not IsDate(data) Then Exit Function
        rs1 = New ADODB.Recordset
        Dim da As Date
        Dim A As Date
        ' The range runs from day 1 to day 0 of the following month, which DateSerial rolls back
        ' to the last day of this month. For month 12, month 13 carries into January of the next
        ' year, and day 0 then steps back to the 31st of December.
        da = DateSerial(Year(data), Month(data), 1)
        A = DateSerial(Year(data), Month(data) + 1, 0)
        sql = "select "
        sql = sql & " sum (eurodepositi-europrelievi) As speso"

        sql = sql & " from " & NomeContabilità
        sql = sql & " where idconto = " & C_Conto
        sql = sql & " and DataReport  between  " & StringaData(da)
        sql = sql & " and  " & StringaData(A)

        ' Leaves out whole transactions: if any row sharing the same NumeroTransazione and idsede
        ' is posted to either account returned by Id_contoChiusuraE or Id_contoChiusuraP, none of
        ' that transaction's rows are counted.
        sql = sql & " and (NOT EXISTS"
        sql = sql & " (SELECT  numerotransazione FROM  " & NomeContabilità & " AS B "
        sql = sql & "  WHERE"
        sql = sql & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
        sql = sql & " and B.idsede = " & NomeContabilità & ".idsede"
        sql = sql & " and ("
        sql = sql & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & " or"
        sql = sql & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & " )))  "


        With rs1
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If .EOF = False Then

                ' A SUM over no matching rows still returns one row with a NULL value, so EOF is
                ' false and this check is what keeps the result at 0.
                If Not IsNt(.Fields("Speso").Value) Then
                    F_SpesoReportMese = .Fields("Speso").Value
                End If

            End If
            .Close()
        End With

    End Function

End Module
