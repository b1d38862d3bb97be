' Builds a project balance report in an Excel workbook. It opens the Bilancio.xlsx file in the
' temp folder and queries the project's double-entry movements for a date range. It then writes
' those movements as nested Natura, group and subgroup blocks, each closed by a SUM formula row.
' Rows come from a control-break walk over a recordset sorted on the same keys it breaks on, so a
' key change closes the open block with a total row before a new header starts. The routine relies
' on state not declared in it: the Excel objects MyXl and xlSheet, the connection cn, the
' recordset rrcd1, the row counter i and the remembered group and subgroup names.
Imports System.Data
Imports ADODB
Imports System.Math
Imports System.Text.RegularExpressions
Imports Microsoft.Office.Interop
Partial Module Per_excel
    Public Sub Crea_Excel_Bilancio_Progetto(ByRef DataInizio As Date, ByRef DataFine As Date)
        ' MemoryRowMacro keeps the row of the "Patrimonio Attivo" total and MemoryRowMastro that
        ' of "Patrimonio Passivo"; together they feed the profit or loss formula.
        Dim MemoryRowMacro As Double
        Dim MemoryRowMastro As Double
        Dim ValueStringa As String = ""
        ' Clearing the remembered subgroup and group names makes the first record count as a
        ' change, so the first blocks open with a header instead of a total.
        MemoryConto = ""
        memoryMastro = ""
        ' Memorynewrowconto, Memorynewrowmastro and memorynewrowMacro hold the first rows of the
        ' current subgroup, Natura and group blocks; each SUM range runs from one of them to its
        ' total row.
        Dim Memorynewrowconto As Integer
        Dim Memorynewrowmastro As Integer
        Dim memorynewrowMacro As Integer
        Dim memoryNatura1 As String = ""
        ' MemoryRowNatura keeps the row of the "Oneri" total and MemoryNaturaProventi that of
        ' "Proventi".
        Dim MemoryRowNatura As Double
        Dim MemoryNaturaProventi As Double
        Dim NameFileex As String
        NameFileex = NomeFolderTemp & "\Bilancio.xlsx"
        'apertura 
        GetExcel(NameFileex)
        ' Excel stays hidden while the sheet is formatted and is shown again before the data is
        ' written.
        MyXl.Application.Visible = False
        FocusSheet("Bilancio")
        NomeTabExc = "Bilancio"
        ' Selecting every cell lets the two font blocks apply to the whole sheet; only the second
        ' one also sets size 8.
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
        GoTo 1
        MyXl.Application.Cells(1, 3).ColumnWidth = 30
        MyXl.Application.Cells(1, 4).ColumnWidth = 25
        MyXl.Application.Cells(1, 5).ColumnWidth = 12
        MyXl.Application.Cells(1, 6).ColumnWidth = 12
        MyXl.Application.Cells(1, 1).Value = "Progetto "
        MyXl.Application.Cells(1, 2).Value = "Prova"
        N = 0
        rsconti = New ADODB.Recordset
        With rsconti
            .let_ActiveConnection(cn)
            .CursorType = CursorTypeEnum.adOpenKeyset
            .LockType = LockTypeEnum.adLockPessimistic
            .CursorLocation = CursorLocationEnum.adUseClient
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
            .Open(TblInput) ' Passaggio1
        End With
        On Error Resume Next
        With rsconti
            If Not rsconti.RecordCount > 0 Then GoTo 2
            Passi = 1 / .RecordCount
            Passo_attuale = 0

            For i = 1 To .EOF
                For N = 1 To rrcd1.Fields.Count - 1
                    MyXl.Application.Cells(i + 1, N).Value = rrcd1.Fields(N).Value
                Next
                .MoveNext()
            Next
        End With
        rrcd1.Close()

        'tutto progetto
1:
        FocusSheet("Bilancio")
        NomeTabExc = "Bilancio"
        ' The same whole-sheet font setup runs again here, this time with Excel visible.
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
        ' The query nets deposits minus withdrawals in euro per macro, Natura, group, subgroup and
        ' detail line. The field positions are used below: index 1 is Natura, 2 idgruppi, 6
        ' Dettagli and 7 the Importo total.
        TblInput = "SELECT "
        TblInput = TblInput & " OrdineBilancio.IDMacro, "
        TblInput = TblInput & " OrdineBilancio.Natura, "
        TblInput = TblInput & " GruppiCoGe.idgruppi,"
        TblInput = TblInput & " GruppiCoGe.BudgetItem, "
        TblInput = TblInput & " GruppiCoGe.Gruppi, "
        TblInput = TblInput & " GruppiCoGe.Sottogruppi, "
        TblInput = TblInput & " GruppiCoGe.Dettagli, "
        TblInput = TblInput & " Sum((PartitaDoppia.Eurodepositi)-(PartitaDoppia.Europrelievi)) AS Importo "
        TblInput = TblInput & " from  "
        TblInput = TblInput & " GruppiCoGe "
        TblInput = TblInput & " INNER JOIN PartitaDoppia "
        TblInput = TblInput & " ON GruppiCoGe.IDGruppo = PartitaDoppia.idgruppo"
        TblInput = TblInput & " INNER JOIN OrdineBilancio "
        TblInput = TblInput & " ON GruppiCoGe.IDMacro = OrdineBilancio.IDMacroContiCoge"
        TblInput = TblInput & " where "
        TblInput = TblInput & " idprogettorendiconto = " & Id_Progetto
        TblInput = TblInput & " and "
        TblInput = TblInput & "(DataTransazione BETWEEN"

        ' Dates are sent as year-month-day text and converted with style 102, so the server's date
        ' order setting doesn't matter. Day 5 of month 3 of year Y becomes 'Y-3-5', and BETWEEN
        ' keeps both ends.
        TblInput = TblInput & " CONVERT(DATETIME,'" & Year(DataInizio) & "-" & Month(DataInizio) & "-" & Day(DataInizio) & "',102) "
        TblInput = TblInput & " and "
        TblInput = TblInput & " CONVERT(DATETIME,  '" & Year(DataFine) & "-" & Month(DataFine) & "-" & Day(DataFine) & "',102))"
        TblInput = TblInput & " GROUP BY "
        TblInput = TblInput & " OrdineBilancio.IDMacro,"
        TblInput = TblInput & " OrdineBilancio.Natura, "
        TblInput = TblInput & " GruppiCoGe.idgruppi,"
        TblInput = TblInput & " GruppiCoGe.BudgetItem, "
        TblInput = TblInput & " GruppiCoGe.Gruppi, "
        TblInput = TblInput & " GruppiCoGe.Sottogruppi, "
        TblInput = TblInput & " GruppiCoGe.Dettagli, "
        TblInput = TblInput & " GruppiCoge.idmacro"
        ' Ordering by the break keys keeps each Natura, group and subgroup together; otherwise a
        ' block would be split and get more than one total row.
        TblInput = TblInput & " ORDER BY "
        TblInput = TblInput & " OrdineBilancio.IDMacro, "
        TblInput = TblInput & " OrdineBilancio.Natura, "
        TblInput = TblInput & " GruppiCoGe.idgruppi,"
        TblInput = TblInput & " GruppiCoGe.BudgetItem, "
        TblInput = TblInput & " GruppiCoGe.Gruppi, "
        TblInput = TblInput & " GruppiCoGe.Sottogruppi, "
        TblInput = TblInput & " GruppiCoGe.Dettagli "
        rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' With no rows the routine goes straight to saving, so the workbook is stored without data
        ' rows.
        If rrcd1.EOF Then
            GoTo 2
        End If
        ' The query returns eight fields, so only index 7 passes and "Importo" lands in C1, the
        ' column the SUM formulas read.
        For N = 7 To rrcd1.Fields.Count - 1
            MyXl.Application.Cells(1, N - 4).Value = rrcd1.Fields(N).Name
        Next
        Do Until rrcd1.EOF = True
            With rrcd1
                ' Each record advances one row, and its detail is written at i+1. The next
                ' increment makes that row the new i, so consecutive details stack without gaps.
                i = i + 1
                ' A Natura change leaves blank rows before the previous Natura's total and the new
                ' header.
                If Not ValueStringa = rrcd1.Fields(1).Value Then
                    i = i + 1
                    i = i + 1
                    i = i + 1
                    If Not IsNt(ValueStringa) Then

                        For N = 1 To rrcd1.Fields.Count - 1
                            MyXl.Application.Cells(i, N).Font.Bold = True
                        Next
                        ' The Natura total goes in column E but sums column C, where only detail
                        ' amounts sit; group and subgroup totals go to column D, so nothing is
                        ' counted twice. For a block starting at row 3 and a total at row 40 this
                        ' gives =sum(C3:C40).
                        Stringa = "=sum(C" & Memorynewrowmastro & ":C" & i & ")"
                        MyXl.Application.Cells(i, 5).Value = Stringa
                        MyXl.Application.Cells(i, 2).Value = "Totale  " & ValueStringa
                        If ValueStringa = "Patrimonio Attivo" Then MemoryRowMacro = i

                        ' Closing Patrimonio Passivo writes, one row below, Attivo total minus
                        ' Passivo total. This relies on Attivo having been closed earlier in the
                        ' sort order, so that MemoryRowMacro points at its total.
                        If ValueStringa = "Patrimonio Passivo" Then
                            For N = 1 To rrcd1.Fields.Count - 1
                                MyXl.Application.Cells(i + 1, N).Font.Bold = True
                            Next
                            MemoryRowMastro = i
                            Stringa = "=E" & MemoryRowMacro & "-E" & MemoryRowMastro
                            MyXl.Application.Cells(i + 1, 5).Value = Stringa
                            MyXl.Application.Cells(i + 1, 2).Value = "Utile (Perdita) Esercizio  "
                        End If
                        If ValueStringa = "Oneri" Then MemoryRowNatura = i
                        If ValueStringa = "Proventi" Then
                            MemoryNaturaProventi = i
                            For N = 1 To rrcd1.Fields.Count - 1
                                MyXl.Application.Cells(i + 1, N).Font.Bold = True
                            Next
                            ' Oneri total minus Proventi total gives the result: with Oneri at E50
                            ' and Proventi closed at row 80, row 81 gets =E50-E80.
                            Stringa = "=E" & MemoryRowNatura & "-E" & MemoryNaturaProventi
                            MyXl.Application.Cells(i + 1, 5).Value = Stringa
                            MyXl.Application.Cells(i + 1, 2).Value = "Utile (Perdita) Esercizio  "
                        End If

                        ' The next Natura block starts below this total row; the first block
                        ' starts at row 3, under the C1 header.
                        Memorynewrowmastro = i + 1
                    Else
                        Memorynewrowmastro = 3
                    End If
                    ValueStringa = rrcd1.Fields(1).Value
                    For N = 7 To rrcd1.Fields.Count - 2
                        MyXl.Application.Cells(i, N - 6).Font.Bold = True
                    Next
                    i = i + 1
                    i = i + 1
                    ' The Natura header, two rows further down, states the reporting period.
                    MyXl.Application.Cells(i, 1).Value = rrcd1.Fields(1).Value & " dal " & DataInizio & " al " & DataFine
                    MyXl.Application.Cells(i, 1).Font.Bold = True
                    i = i + 1
                End If
                ' A group change closes the previous group with a column D total over column C
                ' from the group's start row, then writes a header with idgruppi in A and the
                ' group name in B.
                If Not memoryMastro = rrcd1.Fields("gruppi").Value Then
                    i = i + 1
                    If Not IsNt(memoryMastro) Then

                        For N = 1 To rrcd1.Fields.Count - 1
                            MyXl.Application.Cells(i, N).Font.Bold = True
                        Next
                        Stringa = "=sum(C" & memorynewrowMacro & ":C" & i & ")"
                        MyXl.Application.Cells(i, 4).Value = Stringa
                        MyXl.Application.Cells(i, 2).Value = "Totale  " & memoryMastro
                        memorynewrowMacro = i + 1
                    Else
                        ' The first group starts counting at row 3, like the first Natura and
                        ' subgroup blocks.
                        memorynewrowMacro = 3
                    End If
                    memoryMastro = rrcd1.Fields("gruppi").Value
                    For N = 1 To rrcd1.Fields.Count - 1
                        MyXl.Application.Cells(i, N).Font.Bold = True
                    Next

                    i = i + 1
                    i = i + 1
                    MyXl.Application.Cells(i, 1).Value = rrcd1.Fields(2).Value
                    MyXl.Application.Cells(i, 1).Font.Bold = True
                    MyXl.Application.Cells(i, 2).Value = rrcd1.Fields("gruppi").Value
                    MyXl.Application.Cells(i, 2).Font.Bold = True

                End If
                ' A subgroup change works the same way one level down, also totalling into column
                ' D.
                If Not MemoryConto = rrcd1.Fields("sottogruppi").Value Then
                    i = i + 1
                    If Not IsNt(MemoryConto) Then
                        Stringa = "=sum(C" & Memorynewrowconto & ":C" & i & ")"
                        MyXl.Application.Cells(i, 4).Value = Stringa
                        MyXl.Application.Cells(i, 2).Value = "Totale  " & MemoryConto
                        Memorynewrowconto = i + 1
                    Else
                        Memorynewrowconto = 3
                    End If
                    MemoryConto = rrcd1.Fields("sottogruppi").Value
                    For N = 1 To rrcd1.Fields.Count - 1
                        MyXl.Application.Cells(i, N).Font.Bold = True
                    Next
                    i = i + 1
                    ' The subgroup header repeats the group id in column A beside the subgroup
                    ' name.
                    MyXl.Application.Cells(i, 1).Value = rrcd1.Fields("IdGruppi").Value
                    MyXl.Application.Cells(i, 2).Value = rrcd1.Fields("sottogruppi").Value
                    MyXl.Application.Cells(i, 1).Font.Bold = True
                    MyXl.Application.Cells(i, 2).Font.Bold = True

                End If
                ' The loop writes Dettagli to column B and Importo to column C. For macros 2 and 4
                ' the amount is then overwritten with its sign flipped: deposits 100 and
                ' withdrawals 250 give -150, shown as 150.
                If rrcd1.Fields("IdMacro").Value = 2 Or rrcd1.Fields("IdMacro").Value = 4 Then
                    For N = 6 To rrcd1.Fields.Count - 1
                        MyXl.Application.Cells(i + 1, N - 4).Value = rrcd1.Fields(N).Value
                        If N = rrcd1.Fields.Count - 1 Then MyXl.Application.Cells(i + 1, N - 4).Value = rrcd1.Fields(N).Value * -1
                    Next
                Else
                    For N = 6 To rrcd1.Fields.Count - 1
                        MyXl.Application.Cells(i + 1, N - 4).Value = rrcd1.Fields(N).Value
                    Next
                End If

            End With
            rrcd1.MoveNext()
        Loop
        ' After the final record the open subgroup, group and Natura blocks are closed in turn.
        i = i + 1
        ' Each closing total goes one row below the previous one (subgroup, then group, then
        ' Natura), and each still ranges from its own start row to its own total row.
        If Not IsNt(MemoryConto) Then
            i = i + 1
            Stringa = "=sum(C" & Memorynewrowconto & ":C" & i & ")"
            MyXl.Application.Cells(i, 4).Value = Stringa
            MyXl.Application.Cells(i, 2).Value = "Totale  " & MemoryConto
            MyXl.Application.Cells(i, 2).Font.Bold = True
        End If
        If Not IsNt(memoryMastro) Then
            i = i + 1
            Stringa = "=sum(C" & memorynewrowMacro & ":C" & i & ")"
            MyXl.Application.Cells(i, 4).Value = Stringa
            MyXl.Application.Cells(i, 2).Value = "Totale  " & memoryMastro
            MyXl.Application.Cells(i, 2).Font.Bold = True
        End If
        If Not IsNt(ValueStringa) Then
            i = i + 1
            Stringa = "=sum(C" & Memorynewrowmastro & ":C" & i & ")"
            MyXl.Application.Cells(i, 5).Value = Stringa
            MyXl.Application.Cells(i, 2).Value = "Totale  " & ValueStringa
            MyXl.Application.Cells(i, 2).Font.Bold = True
            MyXl.Application.Cells(i, 5).Font.Bold = True
            ' For the last Natura the current row i is itself the Passivo or Proventi total, so
            ' the formula uses i rather than a stored row.
            If ValueStringa = "Patrimonio Passivo" Then
                Stringa = "=E" & MemoryRowMacro & "-E" & i
                MyXl.Application.Cells(i + 1, 5).Value = Stringa
                MyXl.Application.Cells(i + 1, 2).Value = "Utile (Perdita) Esercizio  "
            End If
            If ValueStringa = "Proventi" Then
                Stringa = "=E" & MemoryRowNatura & "-E" & i
                MyXl.Application.Cells(i + 1, 5).Value = Stringa
                MyXl.Application.Cells(i + 1, 2).Value = "Utile (Perdita) Esercizio  "
            End If
        End If
2:
        ' Both the empty-result path and the normal end arrive here to release the recordset, hide
        ' Excel and save.
        Close_rrcd()
        MyXl.Application.Visible = False
        memoryNatura1 = "C" & Mid(memoryNatura1, 2)
        NameFileex = memoryNatura1 & "Bilancio.xlsx"
        ' SalvaXls stores the workbook under the name built on the line above.
        SalvaXls(NameFileex)
        Exit Sub
        Resume 2
    End Sub
End Module
