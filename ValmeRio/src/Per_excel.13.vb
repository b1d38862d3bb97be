' Builds the balance-sheet workbook for one office (Id_sede) over a date range. It opens the
' Bilancio.xlsx workbook in the temp folder, sets the whole sheet to Times New Roman size 8, and
' reads amounts from PartitaDoppia grouped by category (Natura), group and subgroup. It then
' writes headings, detail rows and SUM formulas in one pass over the ordered rows, closing each
' block when the value that identifies it changes. The module variables MemoryConto and
' memoryMastro and the local gruppi hold the previous row's subgroup, group and category. Finally
' the recordset is closed and the workbook is saved.
Imports Microsoft.Office.Interop

Partial Module Per_excel
    ''' <summary>
    ''' The dates are only read, both for the SQL filter and for each category title. The method
    ''' depends on module state: cn for the query, rrcd1 as the recordset, MyXl and xlSheet for
    ''' Excel, Id_sede, and i as the running row. rrcd1 must be closed on entry, because ADO's Open
    ''' fails on a recordset that is already open.
    ''' </summary>
    Public Sub Crea_Excel_Bilancio_Sede(ByRef DataInizio As Date, ByRef DataFine As Date)

        ' Row of the "Patrimonio Attivo" category total, used later in the Passivo profit formula.
        Dim PosCellausc As Double
        ' Row of the "Oneri" category total, used later in the Proventi profit formula.
        Dim PosCellaInizio As Double
        ' First row of the current group's SUM range over column C.
        Dim IndiceRaggruppo As Integer
        ' First row of the current category's SUM range over column C.
        Dim IndiceRaggruppoC As Integer
        ' First row (the heading row) of the current subgroup's SUM range.
        Dim IndiceRaggruppoS As Integer
        Dim PatrimonioAttivo As Double
        Dim PatrimonioPassivo As Double
        Dim Utile_perdita As Double
        Dim Oneri As Double
        Dim Proventi As Double

        Dim INDIRIZZO As String = ""
        Dim nomesalva As String
        ' These hold the subgroup and group of the previous row; the loop compares each new row
        ' with them to find where a block ends.
        MemoryConto = ""
        memoryMastro = ""
        Dim gruppi As String = ""
        Dim NomeSheet As String
        NomeSheet = "Bilancio"
        GetExcel(VariabiliComuni.NomeFolderTemp & "\" & "Bilancio.xlsx")
        ' Excel stays hidden while the workbook is being prepared.
        MyXl.Application.Visible = False


        FocusSheet(NomeSheet)
        NomeTabExc = "Bilancio"

        ' Selecting every cell makes both Font blocks below apply to the whole sheet.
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

        ' Execution continues at chiudo, where the sheet is focused again and Excel is shown
        ' before the report query runs.
        GoTo chiudo

        MyXl.Application.Cells(1, 3).ColumnWidth = 30
        MyXl.Application.Cells(1, 4).ColumnWidth = 25
        MyXl.Application.Cells(1, 5).ColumnWidth = 12
        MyXl.Application.Cells(1, 6).ColumnWidth = 12

        MyXl.Application.Cells(1, 1).Value = "Progetto "

        MyXl.Application.Cells(1, 2).Value = "Prova"

        N = 0


        rsconti = New ADODB.Recordset
        With rsconti
            .ActiveConnection = cn
            .CursorType = ADODB.CursorTypeEnum.adOpenKeyset
            .LockType = ADODB.LockTypeEnum.adLockPessimistic
            .CursorLocation = ADODB.CursorLocationEnum.adUseClient

            TblInput = "SELECT "
            TblInput = TblInput & " tmpbilancio.IdChiave, "
            TblInput = TblInput & " tmpbilancio.NomeConto, "

            TblInput = TblInput & " tmpbilancio.IDContatto,"
            TblInput = TblInput & " tmpbilancio.IdValuta, "
            TblInput = TblInput & " valute.Descrizione, "
            TblInput = TblInput & " tmpbilancio.idprogettoRendiconto,"
            TblInput = TblInput & " tmpbilancio.ParzialeEuroConto,"
            TblInput = TblInput & " tmpbilancio.ProgressivoEuroConto, "
            TblInput = TblInput & " tmpbilancio.ProgressivoEuroMastro, "
            TblInput = TblInput & " tmpbilancio.Apertura,tmpbilancio.MovDare , "
            TblInput = TblInput & " tmpbilancio.MovAvere, "
            TblInput = TblInput & " tmpbilancio.saldo, "
            TblInput = TblInput & " elencosedi.città"
            TblInput = TblInput & "  FROM "
            TblInput = TblInput & " (tmpbilancio "
            TblInput = TblInput & " INNER JOIN valute "
            TblInput = TblInput & " ON tmpbilancio.IdValuta = valute.Id) "
            TblInput = TblInput & " INNER JOIN elencosedi "
            TblInput = TblInput & " ON tmpbilancio.idsedecompetenza = elencosedi.IdSede"
            TblInput = TblInput & " ORDER BY tmpbilancio.IdChiave"
            .Open(TblInput)
        End With
        On Error Resume Next
        With rsconti
            If rsconti.RecordCount > 0 Then

                Passi = 1 / rsconti.RecordCount

                Passo_attuale = 0


                For i = 1 To CShort(.EOF)

                    For N = 1 To rrcd1.Fields.Count() - 1

                        MyXl.Application.Cells(i + 1, N).Value = rrcd1.Fields(N).Value

                    Next
                    .MoveNext()

                Next
            End If
        End With
        rrcd1.Close()
chiudo:
        NomeSheet = "Bilancio"
        FocusSheet(NomeSheet)
        NomeTabExc = "Bilancio"
        ' Excel is visible while the rows are written and is hidden again before saving.
        MyXl.Application.Visible = True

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

        TblInput = "SELECT "
        TblInput = TblInput & " OrdineBilancio.IDMacro, "
        TblInput = TblInput & " OrdineBilancio.Natura, "
        TblInput = TblInput & " GruppiCoGe.idgruppi,"
        TblInput = TblInput & " GruppiCoGe.BudgetItem, "
        TblInput = TblInput & " GruppiCoGe.Gruppi, "
        TblInput = TblInput & " GruppiCoGe.Sottogruppi, "
        TblInput = TblInput & " GruppiCoGe.Dettagli, "
        ' Importo is deposits minus withdrawals in euro, summed for each grouping.
        TblInput = TblInput & " Sum((PartitaDoppia.Eurodepositi)-(PartitaDoppia.Europrelievi)) AS Importo "
        TblInput = TblInput & " from  "
        TblInput = TblInput & " GruppiCoGe "
        TblInput = TblInput & " INNER JOIN PartitaDoppia "
        TblInput = TblInput & " ON GruppiCoGe.IDGruppo = PartitaDoppia.idgruppo"
        TblInput = TblInput & " INNER JOIN OrdineBilancio "
        TblInput = TblInput & " ON GruppiCoGe.IDMacro = OrdineBilancio.IDMacroContiCoge"
        TblInput = TblInput & " where "
        ' The office id is joined straight into the SQL text.
        TblInput = TblInput & " idsedecompetenza = " & Id_sede
        TblInput = TblInput & " and "
        TblInput = TblInput & "(DataTransazione BETWEEN"
        ' The date literal is built from its year, month and day parts, so it does not depend on
        ' the machine's date format.
        TblInput = TblInput & " CONVERT(DATETIME,'" & Year(DataInizio) & "-" & Month(DataInizio) & "-" & Microsoft.VisualBasic.Day(DataInizio) & "',102) "
        TblInput = TblInput & " and "
        TblInput = TblInput & " CONVERT(DATETIME,  '" & Year(DataFine) & "-" & Month(DataFine) & "-" & Microsoft.VisualBasic.Day(DataFine) & "',102))"
        TblInput = TblInput & " GROUP BY "
        TblInput = TblInput & " OrdineBilancio.IDMacro,"
        TblInput = TblInput & " OrdineBilancio.Natura, "
        TblInput = TblInput & " GruppiCoGe.idgruppi,"
        TblInput = TblInput & " GruppiCoGe.BudgetItem, "
        TblInput = TblInput & " GruppiCoGe.Gruppi, "
        TblInput = TblInput & " GruppiCoGe.Sottogruppi, "
        TblInput = TblInput & " GruppiCoGe.Dettagli, "
        TblInput = TblInput & " GruppiCoge.idmacro"
        ' The break logic assumes rows of one category, group and subgroup come out next to each
        ' other. A name that comes back after a different value opens a second block with its own
        ' heading and total.
        TblInput = TblInput & " ORDER BY "
        TblInput = TblInput & " OrdineBilancio.IDMacro, "
        TblInput = TblInput & " OrdineBilancio.Natura, "
        TblInput = TblInput & " GruppiCoGe.idgruppi,"
        TblInput = TblInput & " GruppiCoGe.BudgetItem, "
        TblInput = TblInput & " GruppiCoGe.Gruppi, "
        TblInput = TblInput & " GruppiCoGe.Sottogruppi, "
        TblInput = TblInput & " GruppiCoGe.Dettagli "
        ' By position the fields are IDMacro(0), Natura(1), idgruppi(2), BudgetItem(3), Gruppi(4),
        ' Sottogruppi(5), Dettagli(6) and Importo(7). The code below uses these positions.
        rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        With rrcd1
            ' If there are no rows, only the formatting is applied, and the workbook is still
            ' saved.
            If rrcd1.EOF Then
            Else

                'ricopiaintestazione
                For N = 7 To rrcd1.Fields.Count() - 1

                    ' With eight fields this loop runs once and writes the field name "Importo"
                    ' into row 1, column G.
                    MyXl.Application.Cells(1, N).Value = rrcd1.Fields(N).Name

                Next

                Do While Not rrcd1.EOF
                    i = CInt(i + 1)

                    ' A subgroup that ends here is closed first, so its total stays above the
                    ' headings of a new category or group. The total goes in column D.
                    If Not (MemoryConto = rrcd1.Fields("sottogruppi").Value) And Not (IsNothing.IsNt(MemoryConto)) Then
                        i = CInt(i + 1)
                        ' For example, with the heading on row 12 and data on rows 13 and 14, i
                        ' becomes 15 and D15 gets "=sum(C12:C15)". Keeping subtotals in column D
                        ' keeps them out of the group and category sums, which read only column C.
                        Stringa = "=sum(C" & IndiceRaggruppoS & ":C" & i & ")"
                        MyXl.Application.Cells(i, 4).Value = Stringa
                        MyXl.Application.Cells(i, 2).Value = "Totale  " & MemoryConto
                        MemoryConto = ""
                    End If

                    ' A change of category reserves three rows. The old group total goes on row
                    ' i-2 and the category total on row i.
                    If Not gruppi = rrcd1.Fields(1).Value Then

                        i = CInt(i + 1)
                        i = CInt(i + 1)
                        i = CInt(i + 1)
                        If Not (IsNothing.IsNt(gruppi)) Then

                            ' A group that ends together with the category is closed above the
                            ' category total.
                            If Not (memoryMastro = rrcd1.Fields("gruppi").Value) Then
                                For N = 1 To rrcd1.Fields.Count() - 1

                                    MyXl.Application.Cells(i - 2, N).Font.Bold = True
                                Next
                                Stringa = "=sum(C" & IndiceRaggruppo & ":C" & (i - 2) & ")"
                                MyXl.Application.Cells(i - 2, 4).Value = Stringa
                                MyXl.Application.Cells(i - 2, 2).Value = "Totale  " & memoryMastro
                                memoryMastro = ""
                                IndiceRaggruppo = i + 1
                            End If

                            For N = 1 To rrcd1.Fields.Count() - 1

                                MyXl.Application.Cells(i, N).Font.Bold = True
                            Next
                            ' The category total goes in column E and sums column C from the
                            ' category's first row. Every amount is counted once because no
                            ' subtotal is in column C.
                            Stringa = "=sum(C" & IndiceRaggruppoC & ":C" & i & ")"

                            MyXl.Application.Cells(i, 5).Value = Stringa

                            MyXl.Application.Cells(i, 2).Value = "Totale  " & gruppi


                            ' The profit formulas are only correct if Patrimonio Attivo's total is
                            ' written before Patrimonio Passivo's, and Oneri's before Proventi's.
                            ' Both follow from the query's sort order.
                            If gruppi = "Patrimonio Attivo" Then
                                PosCellausc = i

                            End If
                            If gruppi = "Patrimonio Passivo" Then
                                For N = 1 To rrcd1.Fields.Count() - 1

                                    MyXl.Application.Cells(i + 1, N).Font.Bold = True
                                Next

                                PatrimonioPassivo = i
                                ' For example, with Attivo's total on row 40 and Passivo's on row
                                ' 75, E76 gets "=E40-E75".
                                Stringa = "=E" & PosCellausc & "-E" & PatrimonioPassivo
                                MyXl.Application.Cells(i + 1, 5).Value = Stringa

                                MyXl.Application.Cells(i + 1, 2).Value = "Utile (Perdita) Esercizio  "

                            End If
                            If gruppi = "Oneri" Then
                                PosCellaInizio = i
                            End If
                            If gruppi = "Proventi" Then
                                Proventi = i
                                For N = 1 To rrcd1.Fields.Count() - 1

                                    MyXl.Application.Cells(i + 1, N).Font.Bold = True

                                Next

                                ' Oneri's total minus Proventi's total, written one row below the
                                ' Proventi total.
                                Stringa = "=E" & PosCellaInizio & "-E" & Proventi
                                MyXl.Application.Cells(i + 1, 5).Value = Stringa

                                MyXl.Application.Cells(i + 1, 2).Value = "Utile (Perdita) Esercizio  "
                            End If
                            IndiceRaggruppoC = i + 1
                        Else
                            ' The first category's sum range starts on row 3.
                            IndiceRaggruppoC = 3
                        End If
                        gruppi = rrcd1.Fields(1).Value

                        For N = 7 To rrcd1.Fields.Count() - 2

                            MyXl.Application.Cells(i, N - 6).Font.Bold = True
                        Next
                        i = CInt(i + 1)
                        i = CInt(i + 1)
                        ' The category title joins Natura and both dates, in Visual Basic's
                        ' default text form for Date.
                        MyXl.Application.Cells(i, 1).Value = rrcd1.Fields(1).Value & " dal " & DataInizio & " al " & DataFine
                        MyXl.Application.Cells(i, 1).Font.Bold = True
                        i = CInt(i + 1)

                    End If

                    If Not (memoryMastro = rrcd1.Fields("gruppi").Value) Then

                        i = CInt(i + 1)
                        ' Closes the previous group with a column-D total on row i, unless the
                        ' category-change branch already cleared memoryMastro after writing it.
                        If Not (IsNothing.IsNt(memoryMastro)) Then

                            For N = 1 To rrcd1.Fields.Count() - 1

                                MyXl.Application.Cells(i, N).Font.Bold = True
                            Next

                            Stringa = "=sum(C" & IndiceRaggruppo & ":C" & i & ")"

                            MyXl.Application.Cells(i, 4).Value = Stringa

                            MyXl.Application.Cells(i, 2).Value = "Totale  " & memoryMastro

                            IndiceRaggruppo = i + 1
                        ElseIf IndiceRaggruppo = 0 Then
                            IndiceRaggruppo = 3
                        End If
                        memoryMastro = rrcd1.Fields("gruppi").Value
                        For N = 1 To rrcd1.Fields.Count() - 1

                            MyXl.Application.Cells(i, N).Font.Bold = True
                        Next
                        i = CInt(i + 1)


                        i = CInt(i + 1)

                        ' The group heading shows the idgruppi of the group's first row in column
                        ' A and the group name in column B.
                        MyXl.Application.Cells(i, 1).Value = rrcd1.Fields(2).Value

                        MyXl.Application.Cells(i, 1).Font.Bold = True
                        MyXl.Application.Cells(i, 2).Value = rrcd1.Fields("gruppi").Value
                        MyXl.Application.Cells(i, 2).Font.Bold = True

                    End If

                    ' A new subgroup gets its heading; its sum range starts there.
                    If Not (MemoryConto = rrcd1.Fields("sottogruppi").Value) Then

                        i = CInt(i + 1)
                        MemoryConto = rrcd1.Fields("sottogruppi").Value
                        For N = 1 To rrcd1.Fields.Count() - 1

                            MyXl.Application.Cells(i, N).Font.Bold = True
                        Next
                        i = CInt(i + 1)

                        MyXl.Application.Cells(i, 1).Value = rrcd1.Fields("IdGruppi").Value
                        MyXl.Application.Cells(i, 2).Value = rrcd1.Fields("sottogruppi").Value
                        MyXl.Application.Cells(i, 1).Font.Bold = True
                        MyXl.Application.Cells(i, 2).Font.Bold = True
                        ' The subgroup's SUM range starts at its own heading row; column C there
                        ' is empty, so the heading adds nothing.
                        IndiceRaggruppoS = i

                    End If
                    ' For IdMacro 2 or 4, Dettagli goes to column B and Importo to column C.
                    ' Importo is first written as is, then overwritten with its negation, so -150
                    ' appears as 150.
                    If rrcd1.Fields("IdMacro").Value = 2 Or rrcd1.Fields("IdMacro").Value = 4 Then
                        For N = 6 To rrcd1.Fields.Count() - 1
                            Dim inixxx As Integer
                            inixxx = i + 1
                            Dim finexxx As Integer
                            finexxx = N - 4
                            MyXl.Application.Cells(inixxx, finexxx).Value = rrcd1.Fields(N).Value
                            If N = rrcd1.Fields.Count() - 1 Then
                                MyXl.Application.Cells(inixxx, finexxx).Value = rrcd1.Fields(N).Value * -1
                            End If
                        Next
                    Else
                        ' Other categories keep Importo's sign: field N goes to column N-4, which
                        ' puts Dettagli in B and Importo in C.
                        For N = 6 To rrcd1.Fields.Count() - 1

                            MyXl.Application.Cells(i + 1, N - 4).Value = rrcd1.Fields(N).Value

                        Next
                    End If

                    .MoveNext()
                Loop
                ' After the last row the open subgroup, group and category are closed.
                i = CInt(i + 2)
                If Not (IsNothing.IsNt(MemoryConto)) Then
                    For N = 1 To rrcd1.Fields.Count() - 1
                        MyXl.Application.Cells(i, N).Font.Bold = True
                    Next
                    Stringa = "=sum(C" & IndiceRaggruppoS & ":C" & i & ")"
                    MyXl.Application.Cells(i, 4).Value = Stringa
                    MyXl.Application.Cells(i, 2).Value = "Totale  " & MemoryConto
                    i = CInt(i + 1)
                End If
                For N = 1 To rrcd1.Fields.Count() - 1
                    MyXl.Application.Cells(i, N).Font.Bold = True
                    MyXl.Application.Cells(i + 2, N).Font.Bold = True
                Next
                Stringa = "=sum(C" & IndiceRaggruppo & ":C" & i & ")"
                MyXl.Application.Cells(i, 4).Value = Stringa
                MyXl.Application.Cells(i, 2).Value = "Totale  " & memoryMastro
                i = CInt(i + 2)
                Stringa = "=sum(C" & IndiceRaggruppoC & ":C" & i & ")"
                MyXl.Application.Cells(i, 5).Value = Stringa
                MyXl.Application.Cells(i, 2).Value = "Totale  " & gruppi
                ' The last category never reaches the change branch inside the loop, so its profit
                ' line is written here.
                If gruppi = "Patrimonio Passivo" Or gruppi = "Proventi" Then
                    For N = 1 To rrcd1.Fields.Count() - 1
                        MyXl.Application.Cells(i + 1, N).Font.Bold = True
                    Next
                    If gruppi = "Proventi" Then
                        ' Uses the current row i as the Proventi total, paired with the stored
                        ' Oneri row.
                        Stringa = "=E" & PosCellaInizio & "-E" & i
                    Else
                        Stringa = "=E" & PosCellausc & "-E" & i
                    End If
                    MyXl.Application.Cells(i + 1, 5).Value = Stringa
                    MyXl.Application.Cells(i + 1, 2).Value = "Utile (Perdita) Esercizio  "
                End If
            End If
        End With
L3:
        ' Runs after the loop, whether or not any rows were returned.
        Close_rrcd()


        MyXl.Application.Visible = False
        ' The first character of INDIRIZZO is replaced by "C", and the workbook file name is
        ' appended to form the save name.
        INDIRIZZO = "C" & Mid(INDIRIZZO, 2)
        nomesalva = INDIRIZZO & "Bilancio.xlsx"
        ' SalvaXls receives the name built above while Excel is hidden.
        SalvaXls(nomesalva)
        Exit Sub
        Resume L3
    End Sub
End Module
