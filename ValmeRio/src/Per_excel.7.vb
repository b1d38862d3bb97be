' Writes a balance export into the saldiMastri worksheet of the shared Excel instance. Company
' details from datiazienda fill rows 1 to 5. Below them comes one row per account group, read from
' a grouped query over gruppicoge, OrdineBilancio and TmpBilancio. A four-level control break on
' the first character of IdGruppi, on IdGruppi, on Category and on Number inserts subtotal rows.
' Each subtotal row carries SUM formulas over the rows since that level last changed. Module-level
' state links the steps: MyXl, xlSheet, rrcd0, rrcd1, cn, the row counter i and the column
' variable N.
Imports Microsoft.Office.Interop.Excel
Imports ADODB

Partial Module Per_excel

    Public Sub Crea_Excel_EsportaSaldi(ByRef DataInizio As Date, ByRef DataFine As Date)
        Dim SommaconteggioFiglio As Double
        Dim Sommaconteggio As Double
        Dim SommaIdgruppi As String
        Dim Sommacodice As String
        ' The tracking values for the four break levels start empty or zero here and are reloaded
        ' from the first record before the loop begins.
        MemoryConto = ""
        Sommaconteggio = 0
        memoryQuadro = ""
        ' Excel stays hidden while saldiMastri is brought into focus and is shown again
        ' afterwards; NomeTabExc keeps the tab name in module state.
        MyXl.Application.Visible = False
        FocusSheet("saldiMastri")
        NomeTabExc = "saldiMastri"
        MyXl.Application.Visible = True
        ' Because every cell is selected, both font blocks apply to the whole sheet; the second
        ' one also sets Size 8, so the sheet ends up in Times New Roman at 8 points.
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
        Close_rrcd()
        TblInput = "select * from datiazienda"
        ' Only the first datiazienda record is used; rows 1 to 3 are filled whenever it exists,
        ' and rows 4 and 5 only when IsNt returns False for the tax code or the VAT number.
        rrcd0.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            MyXl.Application.Cells(1, 1).Value = rrcd0.Fields("nome").Value
            MyXl.Application.Cells(2, 1).Value = rrcd0.Fields("Via").Value
            MyXl.Application.Cells(3, 1).Value = rrcd0.Fields("cap").Value & " " & rrcd0.Fields("Città").Value
            If IsNt(rrcd0.Fields("Codicefiscale").Value) = False Then
                MyXl.Application.Cells(4, 1).Value = "Codice Fiscale " & rrcd0.Fields("Codicefiscale").Value
            End If
            If IsNt(rrcd0.Fields("PartitaIva").Value) = False Then
                MyXl.Application.Cells(5, 1).Value = "Partita Iva " & rrcd0.Fields("PartitaIva").Value
            End If
        End If
        rrcd0.Close()

        ' Returns one row per gruppicoge entry whose IdGruppi is not null. The left join keeps
        ' groups that have no TmpBilancio rows, and their Saldo sum comes back null. Ordering by
        ' IDMacro and then BudgetItem fixes the sequence in which the breaks below fire.
        TblInput = " SELECT "
        TblInput = TblInput & " OrdineBilancio.IDMacro, "
        TblInput = TblInput & " OrdineBilancio.Natura, "
        TblInput = TblInput & " gruppicoge.IdGruppi, "
        TblInput = TblInput & " gruppicoge.Gruppi, "
        TblInput = TblInput & " gruppicoge.Sottogruppi, "
        TblInput = TblInput & " gruppicoge.Dettagli, "
        TblInput = TblInput & " gruppicoge.Category, "
        TblInput = TblInput & " gruppicoge.Number, "
        TblInput = TblInput & " gruppicoge.Number1, "
        TblInput = TblInput & " gruppicoge.BudgetItem, "
        TblInput = TblInput & " sum(TmpBilancio.ParzialeEuroConto) as Saldo "
        TblInput = TblInput & " FROM "
        TblInput = TblInput & " ("
        TblInput = TblInput & " gruppicoge INNER JOIN OrdineBilancio "
        TblInput = TblInput & " ON gruppicoge.IDMacro = OrdineBilancio.IDMacroContiCoge"
        TblInput = TblInput & " )"
        TblInput = TblInput & " left JOIN TmpBilancio ON gruppicoge.IDGruppo = TmpBilancio.idconto"
        TblInput = TblInput & " where not gruppicoge.IdGruppi is null"
        TblInput = TblInput & " GROUP BY "
        TblInput = TblInput & " OrdineBilancio.IDMacro,"
        TblInput = TblInput & " OrdineBilancio.Natura,"
        TblInput = TblInput & " gruppicoge.IdGruppi, "
        TblInput = TblInput & " gruppicoge.Gruppi, "
        TblInput = TblInput & " gruppicoge.Sottogruppi, "
        TblInput = TblInput & " gruppicoge.Dettagli, "
        TblInput = TblInput & " gruppicoge.Category,"
        TblInput = TblInput & " gruppicoge.Number,"
        TblInput = TblInput & " gruppicoge.Number1, "
        TblInput = TblInput & " gruppicoge.BudgetItem"
        TblInput = TblInput & " ORDER BY "
        TblInput = TblInput & " OrdineBilancio.IDMacro,"
        TblInput = TblInput & " gruppicoge.BudgetItem"
        rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' When the query returns no rows, no data or total rows are written; only the autofit and
        ' Close_rrcd run.
        If rrcd1.EOF Then
        Else
            ' i always holds the last row written, and every data or total row increments it
            ' first, so the first data row lands on row 7. t2, t3, t22 and t4 hold the first row
            ' of the open range for the four levels, from outermost to innermost.
            i = 6
            Dim t2, t3, t4 As Double
            t2 = i
            t3 = i
            Dim t22 As Short = i
            t4 = i
            ' Seeding from the first record means no break can fire on the first pass, so the
            ' earlier value of N is not used before the first data row sets it. CDbl needs the
            ' first character of IdGruppi to be numeric.
            SommaconteggioFiglio = CDbl(Left(rrcd1.Fields("IdGruppi").Value, 1))
            SommaIdgruppi = rrcd1.Fields("IdGruppi").Value
            Sommaconteggio = CDbl(rrcd1.Fields("category").Value)
            MemoryConto = rrcd1.Fields("Number").Value
            Do While Not rrcd1.EOF
                With rrcd1
                    MyXl.Application.Cells(i, 1).Select()

                    If SommaconteggioFiglio <> CDbl(Left(rrcd1.Fields("IdGruppi").Value, 1)) Then
                        i = i + 1
                        ' Example: with t4 = 7 and data on rows 7 to 9, i becomes 10 and row 10
                        ' receives =sum(K7:K9).
                        Stringa = "=sum(K" & t4 & ":K" & i - 1 & ")"
                        ' After the first data row, N equals Fields.Count + 1, which is 12 for the
                        ' eleven selected columns. Totals therefore go into columns 13 to 16 and
                        ' labels into column 11.
                        MyXl.Application.Cells(i, N + 1).Value = Stringa
                        MyXl.Application.Cells(i, N - 1).Value = "Totale  " & MemoryConto
                        Stringa = "=sum(L" & t22 & ":L" & i - 1 & ")"
                        MyXl.Application.Cells(i, N + 1 + 1).Value = Stringa
                        MyXl.Application.Cells(i, N - 1).Value = "Totale  " & Sommaconteggio

                        Stringa = "=sum(M" & t3 & ":M" & i - 1 & ")"
                        MyXl.Application.Cells(i, N + 1 + 1 + 1).Value = Stringa
                        MyXl.Application.Cells(i, N - 1).Value = "Totale  " & SommaIdgruppi
                        Stringa = "=sum(N" & t2 & ":N" & i - 1 & ")"
                        MyXl.Application.Cells(i, N + 1 + 1 + 1 + 1).Value = Stringa
                        MyXl.Application.Cells(i, N - 1).Value = "Totale  " & SommaconteggioFiglio & "." & SommaIdgruppi & "." & Sommaconteggio & "." & MemoryConto
                        SommaconteggioFiglio = CDbl(Left(rrcd1.Fields("IdGruppi").Value, 1))
                        SommaIdgruppi = rrcd1.Fields("IdGruppi").Value
                        Sommaconteggio = CDbl(rrcd1.Fields("category").Value)
                        MemoryConto = rrcd1.Fields("Number").Value
                        t2 = i + 1
                        t3 = i + 1
                        t22 = i + 1
                        t4 = i + 1
                    End If
                    ' IdGruppi break: it writes three totals and resets the three inner levels. t2
                    ' is left unchanged, so the outermost range keeps growing across IdGruppi
                    ' changes.
                    If Not SommaIdgruppi = rrcd1.Fields("IdGruppi").Value Then
                        i = i + 1
                        Stringa = "=sum(K" & t4 & ":K" & i - 1 & ")"
                        MyXl.Application.Cells(i, N + 1).Value = Stringa
                        MyXl.Application.Cells(i, N - 1).Value = "Totale  " & MemoryConto
                        Stringa = "=sum(L" & t22 & ":L" & i - 1 & ")"
                        MyXl.Application.Cells(i, N + 1 + 1).Value = Stringa
                        MyXl.Application.Cells(i, N - 1).Value = "Totale  " & Sommaconteggio

                        Stringa = "=sum(M" & t3 & ":M" & i - 1 & ")"
                        MyXl.Application.Cells(i, N + 1 + 1 + 1).Value = Stringa
                        MyXl.Application.Cells(i, N - 1).Value = "Totale  " & SommaIdgruppi & "." & Sommaconteggio & "." & MemoryConto
                        SommaIdgruppi = rrcd1.Fields("IdGruppi").Value
                        Sommaconteggio = CDbl(rrcd1.Fields("category").Value)
                        MemoryConto = rrcd1.Fields("Number").Value
                        t3 = i + 1
                        t22 = i + 1
                        t4 = i + 1
                    End If
                    ' Category break: it writes two totals and reloads Category and Number, so the
                    ' Number check below sees no change for this record.
                    If Not Sommaconteggio = rrcd1.Fields("category").Value Then
                        i = i + 1
                        Stringa = "=sum(K" & t4 & ":K" & i - 1 & ")"
                        MyXl.Application.Cells(i, N + 1).Value = Stringa
                        MyXl.Application.Cells(i, N - 1).Value = "Totale  " & MemoryConto
                        Stringa = "=sum(L" & t22 & ":L" & i - 1 & ")"
                        MyXl.Application.Cells(i, N + 1 + 1).Value = Stringa

                        MyXl.Application.Cells(i, N - 1).Value = "Totale  " & Sommaconteggio & "." & MemoryConto
                        Sommaconteggio = CDbl(rrcd1.Fields("category").Value)
                        MemoryConto = rrcd1.Fields("Number").Value
                        t22 = i + 1
                        t4 = i + 1
                    End If

                    ' Innermost break: a change of Number alone closes only the column K range.
                    If Not MemoryConto = rrcd1.Fields("Number").Value Then
                        i = i + 1
                        Stringa = "=sum(K" & t4 & ":K" & i - 1 & ")"
                        MyXl.Application.Cells(i, N + 1).Value = Stringa
                        MyXl.Application.Cells(i, N - 1).Value = "Totale  " & MemoryConto
                        MemoryConto = rrcd1.Fields("Number").Value
                        t4 = i + 1
                    End If
                    i = i + 1
                    MyXl.Application.Cells(i, 1).Select()
                    ' The three loops write overlapping cells. Because the last loop rewrites
                    ' every field, field k ends up in column k + 1, with Saldo in the final
                    ' column.
                    For N = 0 To .Fields.Count - 2
                        MyXl.Application.Cells(i, N + 1).Value = .Fields(N).Value
                    Next N
                    For N = .Fields.Count - 2 To .Fields.Count - 1
                        MyXl.Application.Cells(i, N + 1).Value = .Fields(N).Value
                    Next N
                    For N = 0 To .Fields.Count - 1
                        MyXl.Application.Cells(i, N + 1).Value = .Fields(N).Value
                    Next N
                    ' When the For loop ends, N equals Fields.Count; the increment makes it
                    ' Fields.Count + 1, the base for the total columns on later rows.
                    N = N + 1
                End With
                ' Each following record is compared against the values stored while processing
                ' this one.
                rrcd1.MoveNext()
            Loop
        End If
        ' Autofit runs over every column, including the header rows, and Close_rrcd runs again
        ' once writing has finished.
        MyXl.Application.Cells.Select()
        MyXl.Application.Cells.EntireColumn.AutoFit()
        Close_rrcd()
    End Sub

End Module
