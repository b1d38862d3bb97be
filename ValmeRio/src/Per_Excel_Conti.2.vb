' Fills an Excel workbook, through COM automation, with a project's budget-against-cost report
' built from the budgetsUn table and the ledger table named by NomeContabilità. CaricaUn runs
' three queries in a fixed order. Budget lines without a positive idcontatto become a
' level-grouped list from row 21, with SUM subtotals, level totals and a grand total. Per-contact
' supplier movements go from row 11 on DebitsCredits, and ledger income goes from row 11 on
' Advances. Between these steps it copies the project header fields onto each sheet and resets
' fonts, using module-level state shared with other code: rrcd1, MyXl, xlSheet, the Riga cursor,
' the z1/z2/f counters and three row-tracking arrays. From the first recordset Open onward, the On
' Error handlers make a failing statement resume at the next one instead of stopping the report.
Imports ExcelLib = Microsoft.Office.Interop.Excel

Partial Module Per_Excel_Conti

''' <summary>
''' Builds the whole report in one call. The first block writes through MyXl.Application.Cells, that
''' is, to whatever sheet is active on entry, before any FocusSheet call.
''' </summary>
Public Sub CaricaUn()
' m receives Interim. o and r mark the header row and the last detail row of the open liv2 group,
' so rows o+1 to r are what each subtotal SUM covers. s is the column number being written.
Dim m As Integer
Dim o As Integer
Dim r As Integer
Dim f As Integer
Dim s As Integer
' x and y hold the liv1 and liv2 codes of the group currently open; each record is compared
' against them to detect a group change.
Dim x As String
Dim y As String
Dim rc As ADODB.Recordset
Dim rs As ADODB.Recordset
Dim Fn As Object
' Falls back to the default ledger table name when IsNt rejects NomeContabilità; the name is
' concatenated straight into the SQL text below.
If IsNt(NomeContabilità) Then
    NomeContabilità = "Partitadoppia"
End If
' Copies idsedecompetenza into null idsedeamm values of the ledger table before the income query
' at the end groups by idsedeamm and looks up its city. No error handler is active yet in this
' procedure, so a failure here reaches the caller.
EseguiSqlComm("update " & NomeContabilità & " set idsedeamm = idsedecompetenza where idsedeamm is null")
' Sums the budget figures per level triple and budget item, rounded to two decimals. The ordering
' by liv1, then liv2, then liv3 is what the loop relies on, since it closes a group whenever liv2
' or liv1 differs from the previous record.
sql = "Select "
sql = sql & vbCrLf & " idprogetto,"
sql = sql & vbCrLf & " DataInizio,"
sql = sql & vbCrLf & " DataFine,"
sql = sql & vbCrLf & " Interim,"
sql = sql & vbCrLf & " liv1,"
sql = sql & vbCrLf & " liv2,"
sql = sql & vbCrLf & " liv3,"
sql = sql & vbCrLf & " desliv1,"
sql = sql & vbCrLf & " desliv2,"
sql = sql & vbCrLf & " Desliv3, "
sql = sql & vbCrLf & " budgetitem, "
sql = sql & vbCrLf & " idValutaReport,"
sql = sql & vbCrLf & " cast(sum(BudgetTotale) AS decimal(18, 2)) as BudgetTotale,"
sql = sql & vbCrLf & " cast(sum(Variazioni) AS decimal(18, 2)) as Variazioni,"
sql = sql & vbCrLf & " cast(sum(BudgetDisponibile)  AS decimal(18, 2)) as BudgetDisponibile,"
sql = sql & vbCrLf & " cast(sum(CostoTotale)  AS decimal(18, 2)) as CostoTotale,"
sql = sql & vbCrLf & " cast(sum(CostoTotaleCash)  AS decimal(18, 2)) as CostoTotaleCash,"
sql = sql & vbCrLf & " cast(sum(CostoTotaleRipartito)  AS decimal(18, 2)) as CostoTotaleRipartito,"
sql = sql & vbCrLf & " cast(sum(CostoTotaleADebito)  AS decimal(18, 2)) as CostoTotaleADebito,"
sql = sql & vbCrLf & " cast(sum(CostoMae)  AS decimal(18, 2)) as CostoMae,"
sql = sql & vbCrLf & " cast(sum(OngMonetario)  AS decimal(18, 2)) as OngMonetario,"
sql = sql & vbCrLf & " cast(sum(OngValorizzato)  AS decimal(18, 2)) as OngValorizzato,"
sql = sql & vbCrLf & " cast(sum(Terzi)  AS decimal(18, 2)) as Terzi,"
sql = sql & vbCrLf & " cast(sum(Altri)  AS decimal(18, 2)) as Altri,"
sql = sql & vbCrLf & " cast(sum(ImportoAmmissibile)  AS decimal(18, 2)) as ImportoAmmissibile,"
sql = sql & vbCrLf & " cast(sum(ImportoNonAmmissibile)  AS decimal(18, 2)) as ImportoNonAmmissibile,"
sql = sql & vbCrLf & " cast(sum(ResiduoAttivo)  AS decimal(18, 2)) as ResiduoAttivo,"
sql = sql & vbCrLf & " cast(sum(ResiduoImpegnato1)  AS decimal(18, 2)) as ResiduoImpegnato1,"
sql = sql & vbCrLf & " cast(sum(SpeseAnticipate)  AS decimal(18, 2)) as SpeseAnticipate,"
sql = sql & vbCrLf & " cast(sum(CostoTotaleLoco)  AS decimal(18, 2)) as CostoTotaleLoco,"
sql = sql & vbCrLf & " cast(sum(CostoTotaleNonLoco)  AS decimal(18, 2)) as CostoTotaleNonLoco,"
sql = sql & vbCrLf & " cast(sum(CostoFornitori)  AS decimal(18, 2)) as CostoFornitori,"
sql = sql & vbCrLf & " cast(sum(FornitoriPrecedente)  AS decimal(18, 2)) as FornitoriPrecedente,"
sql = sql & vbCrLf & " cast(sum(FornitoriIncrementi)  AS decimal(18, 2)) as FornitoriIncrementi,"
sql = sql & vbCrLf & " cast(sum(FornitoriDecrementi)  AS decimal(18, 2)) as FornitoriDecrementi,"
sql = sql & vbCrLf & " cast(sum(FornitoriSaldo)  AS decimal(18, 2)) as FornitoriSaldo"
sql = sql & vbCrLf & " from budgetsUn"
' Rows with a null idcontatto are excluded as well as positive ones, because NOT applied to an
' unknown comparison stays unknown; only zero or negative ids pass.
sql = sql & vbCrLf & " where not idcontatto > 0"
sql = sql & vbCrLf & " group by"
sql = sql & vbCrLf & " idprogetto,"
sql = sql & vbCrLf & " DataInizio,"
sql = sql & vbCrLf & " DataFine,"
sql = sql & vbCrLf & " Interim,"
sql = sql & vbCrLf & " liv1,"
sql = sql & vbCrLf & " liv2,"
sql = sql & vbCrLf & " liv3,"
sql = sql & vbCrLf & " desliv1,"
sql = sql & vbCrLf & " desliv2,"
sql = sql & vbCrLf & " Desliv3, "
sql = sql & vbCrLf & " budgetitem, "
sql = sql & vbCrLf & " idValutaReport"
sql = sql & vbCrLf & " order by"
sql = sql & vbCrLf & " liv1,"
sql = sql & vbCrLf & " liv2,"
sql = sql & vbCrLf & " liv3,"
sql = sql & vbCrLf & " desliv1,"
sql = sql & vbCrLf & " desliv2,  "
sql = sql & vbCrLf & "Desliv3"

' Apri_SCTemp is called before each query on cn_temp. The keyset cursor allows the MoveFirst calls
' made after the loop.
Apri_SCTemp()
    ' From here any error jumps to L3, which resumes at the statement after the one that failed.
    On Error GoTo L3
rrcd1.Open(sql, cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
' With no rows, all sheet writing for the budget list and headers is skipped and only the
' recordset is closed; the supplier and income queries still run.
If rrcd1.EOF Or rrcd1.BOF Then
Else
    ' z1 counts liv1 totals, z2 counts liv2 subtotals inside the open liv1 group, and f counts
    ' entries in ArrayRigheTotaloni. Starting at -1 means the first increment stores at index 0.
    z1 = -1
    f = -1
    z2 = -1
    z3 = 0
    N = 0
    I = 0
    Riga = 0
    Dim rr As ADODB.Recordset
    ' Budget rows start at row 21, below the header cells written later in rows 2 to 13.
    Riga = 21
    ' Only ArrayRigheTotaloni is resized here to 501 slots (0 to 500). The other two arrays are
    ' cleared in place, so their size comes from their declaration. A write past the last index
    ' fails and is skipped by the active handler, leaving that row unrecorded.
    ReDim ArrayRigheTotaloni(500)
    For I = 0 To 500
        ArrayRigheTotaloni(I) = 0
    Next
    For I = 0 To 500
        ArrayRigheTotaliConti(I) = 0
    Next
    For I = 0 To 500
        ArrayRigheTotaliMastri(I) = 0
    Next
    o = 0
    r = 0
    x = ""
    y = ""
    ' Inside the loop a failing cell write or field read is skipped, so a bad value leaves its
    ' cell empty rather than stopping the report.
    On Error Resume Next
' Re-entry point after a header is written: jumping here re-tests EOF and re-reads the current
' record, which may not have been advanced.
L1:
    Do While rrcd1.EOF = False
        ' rr and rrcd1 refer to the same recordset object, so MoveNext through rr advances rrcd1
        ' too.
        rr = rrcd1
        With rr
            If .EOF Then Exit Do
            ' Runs only for the first record: writes the first liv1 header in bold across columns
            ' 1 to 19 and moves Riga down one row.
            If IsNt(x) And Not IsNt(.Fields("liv1").Value) Then
                x = .Fields("liv1").Value
                For I = 1 To 19
                    MyXl.Application.Cells(Riga, I).Select()
                    MyXl.Application.Cells(Riga, I).Font.Bold = True
                Next
                MyXl.Application.Cells(Riga, 1).Select()
                MyXl.Application.Cells(Riga, 1).Value = "" & .Fields("liv1").Value & " " & .Fields("desliv1").Value
                Riga = Riga + 1
                ' The record is advanced only when IsNt accepts the result of ImportoRigaUn.
                ' Otherwise the same record returns through L1 with x now set and falls to the
                ' later branches, which write its liv2 header or detail row.
                If IsNt(ImportoRigaUn(rrcd1)) Then
                    .MoveNext()
                End If
                GoTo L1
            End If
            ' Writes the first liv2 header on the current Riga without advancing it, and sets o
            ' and r to that row so the group's SUM range starts on the row after the header.
            If IsNt(y) Then
                y = .Fields("liv2").Value
                x = .Fields("liv1").Value
                For I = 1 To 19
                    MyXl.Application.Cells(Riga, I).Select()
                    MyXl.Application.Cells(Riga, I).Font.Bold = True
                Next
                MyXl.Application.Cells(Riga, 1).Select()
                MyXl.Application.Cells(Riga, 1).Value = "" & .Fields("liv2").Value & " " & .Fields("desliv2").Value
                o = Riga
                r = Riga
                If IsNt(ImportoRigaUn(rrcd1)) Then
                    .MoveNext()
                End If
                GoTo L1
            End If
            ' liv2 changed, so the previous liv2 group is closed. Example: header at row 22 (o)
            ' with details in rows 23 and 24 (r) gives SUM formulas over rows 23 to 24 written at
            ' row 26, with row 25 (r+1) bolded between them.
            If Not y = .Fields("liv2").Value Or .EOF Then
                For I = 1 To 19
                    MyXl.Application.Cells(r + 1, I).Select()
                    MyXl.Application.Cells(r + 1, I).Font.Bold = True
                Next
                ' Seven SUM formulas, for columns 3 to 9, each built from the column reference
                ' text that Lettera returns for s.
                s = 3
                Stringa = "=sum(" & Lettera(s) & CStr(o + 1) & ":" & Lettera(s) & CStr(r) & ")"
                MyXl.Application.Cells(r + 2, s).Value = Stringa
                s = s + 1
                Stringa = "=sum(" & Lettera(s) & CStr(o + 1) & ":" & Lettera(s) & CStr(r) & ")"
                MyXl.Application.Cells(r + 2, s).Value = Stringa
                s = s + 1
                Stringa = "=sum(" & Lettera(s) & CStr(o + 1) & ":" & Lettera(s) & CStr(r) & ")"
                MyXl.Application.Cells(r + 2, s).Value = Stringa
                s = s + 1
                Stringa = "=sum(" & Lettera(s) & CStr(o + 1) & ":" & Lettera(s) & CStr(r) & ")"
                MyXl.Application.Cells(r + 2, s).Value = Stringa
                s = s + 1
                Stringa = "=sum(" & Lettera(s) & CStr(o + 1) & ":" & Lettera(s) & CStr(r) & ")"
                MyXl.Application.Cells(r + 2, s).Value = Stringa
                s = s + 1
                Stringa = "=sum(" & Lettera(s) & CStr(o + 1) & ":" & Lettera(s) & CStr(r) & ")"
                MyXl.Application.Cells(r + 2, s).Value = Stringa
                s = s + 1
                Stringa = "=sum(" & Lettera(s) & CStr(o + 1) & ":" & Lettera(s) & CStr(r) & ")"
                MyXl.Application.Cells(r + 2, s).Value = Stringa
                ' Records the subtotal row so the liv1 total can add all of its liv2 subtotals.
                z2 = z2 + 1
                ArrayRigheTotaliConti(z2) = r + 2
                Riga = r + 2
                For I = 1 To 16
                    MyXl.Application.Cells(Riga, I).Select()
                    MyXl.Application.Cells(Riga, I).Font.Bold = True
                Next
                MyXl.Application.Cells(Riga, 1).Select()
                ' The subtotal label is the liv2 code of the group just closed, read before y is
                ' replaced below.
                MyXl.Application.Cells(Riga, 1).Value = "" & y & ""
                ' o and r move to the row after the subtotal, which becomes the new liv2 header
                ' row. In the example, a subtotal at 26 gives a new header at 27 with details from
                ' 28.
                o = Riga + 1
                r = Riga + 1
                y = .Fields("liv2").Value
                If IsNt(.Fields("liv2").Value) Then
                    y = .Fields("liv1").Value
                End If
                y = .Fields("liv2").Value
                Riga = Riga + 1
                For I = 1 To 19
                    MyXl.Application.Cells(Riga, I).Select()
                    MyXl.Application.Cells(Riga, I).Font.Bold = True
                Next
                ' The new liv2 header is written here only when liv1 is unchanged; when liv1 also
                ' changed, the block below writes both headers further down.
                If x = .Fields("liv1").Value Then
                    MyXl.Application.Cells(Riga, 1).Select()
                    MyXl.Application.Cells(Riga, 1).Value = "" & .Fields("liv2").Value & " " & .Fields("desliv2").Value
                End If
            End If
            ' liv1 changed, so the liv1 group is closed with a row adding its recorded liv2
            ' subtotals, then the new liv1 and liv2 headers are opened. The liv2 block above has
            ' already run, so r sits on the row after the last subtotal.
            If Not x = .Fields("liv1").Value Or .EOF Then
                If z2 > -1 Then
                    s = 3
                    Stringa = "="
                    ' Builds an equals sign followed by one column-and-row term per recorded
                    ' subtotal joined by plus signs, then drops the trailing plus. Subtotal rows
                    ' 26 and 40 give a formula adding the column-3 cells of those two rows.
                    For z3 = 0 To z2
                        Stringa = Stringa & Lettera(s) & ArrayRigheTotaliConti(z3) & "+"
                    Next
                    Stringa = Left(Stringa, Len(Stringa) - 1)
                    MyXl.Application.Cells(r + 3, s).Value = Stringa
                    s = s + 1
                    ' Each next column reuses the formula by replacing the previous column's
                    ' reference text with the next one, keeping the row numbers. This relies on
                    ' that reference text appearing nowhere else in the formula.
                    Stringa = Replace(Stringa, Lettera(s - 1), Lettera(s))
                    MyXl.Application.Cells(r + 3, s).Value = Stringa
                    s = s + 1
                    Stringa = Replace(Stringa, Lettera(s - 1), Lettera(s))
                    MyXl.Application.Cells(r + 3, s).Value = Stringa
                    s = s + 1
                    Stringa = Replace(Stringa, Lettera(s - 1), Lettera(s))
                    MyXl.Application.Cells(r + 3, s).Value = Stringa
                    s = s + 1
                    Stringa = Replace(Stringa, Lettera(s - 1), Lettera(s))
                    MyXl.Application.Cells(r + 3, s).Value = Stringa
                    s = s + 1
                    Stringa = Replace(Stringa, Lettera(s - 1), Lettera(s))
                    MyXl.Application.Cells(r + 3, s).Value = Stringa
                    s = s + 1
                    Stringa = Replace(Stringa, Lettera(s - 1), Lettera(s))
                    MyXl.Application.Cells(r + 3, s).Value = Stringa
                    MyXl.Application.Cells(r + 3, 1).Select()
                    MyXl.Application.Cells(r + 3, 1).Value = "" & x & ""
                    ' In the running example the liv2 subtotal lands at 26 and r becomes 27, so
                    ' this liv1 total sits at row 30. The next liv1 header then goes at 32 and its
                    ' liv2 header at 33.
                    Riga = r + 3
                    x = .Fields("liv1").Value
                    For I = 1 To 16
                        MyXl.Application.Cells(Riga, I).Select()
                        MyXl.Application.Cells(Riga, I).Font.Bold = True
                    Next
                    ' The liv1 total row is appended both to ArrayRigheTotaliMastri, which feeds
                    ' the grand total, and to ArrayRigheTotaloni.
                    z2 = -1
                    z1 = z1 + 1
                    f = f + 1
                    ArrayRigheTotaliMastri(z1) = Riga
                    ArrayRigheTotaloni(f) = Riga
                End If
                ' The subtotal list is emptied even when no liv1 total was written, so the next
                ' liv1 total adds only its own group's subtotals.
                z2 = -1
                For I = 0 To 500
                    ArrayRigheTotaliConti(I) = 0
                Next
                For I = 1 To 19
                    MyXl.Application.Cells(Riga, I).Select()
                    MyXl.Application.Cells(Riga, I).Font.Bold = True
                Next
                ' Two rows below the last written row comes the new liv1 header, then the liv2
                ' header on the next row. o and r both point at that liv2 header.
                Riga = Riga + 2
                o = Riga
                MyXl.Application.Cells(Riga, 1).Select()
                MyXl.Application.Cells(Riga, 1).Value = "" & .Fields("liv1").Value & " " & .Fields("desliv1").Value
                Riga = Riga + 1
                MyXl.Application.Cells(Riga, 1).Select()
                MyXl.Application.Cells(Riga, 1).Value = "" & .Fields("liv2").Value & " " & .Fields("desliv2").Value
                o = Riga
                r = Riga
                If IsNt(ImportoRigaUn(rrcd1)) Then
                    .MoveNext()
                End If
                GoTo L1
            Else
                ' Same liv1 and liv2: a detail row on the next row, which also becomes r, the last
                ' row the group's SUM covers.
                Riga = Riga + 1
                r = Riga
                s = 1
                MyXl.Application.Cells(Riga, s).Select()
                MyXl.Application.Cells(Riga, s).Value = .Fields("desliv3").Value
                s = s + 1
                MyXl.Application.Cells(Riga, s).Select()
                MyXl.Application.Cells(Riga, s).Value = .Fields("BudgetItem").Value
                ' Amount columns are filled only when the liv2 code does not end in ".0". Such
                ' groups still show description and budget item, and their SUM cells add empty
                ' cells.
                If Not Right(.Fields("liv2").Value, 2) = ".0" Then
                    s = s + 1
                    MyXl.Application.Cells(Riga, s).Select()
                    MyXl.Application.Cells(Riga, s).Value = .Fields("BudgetDisponibile").Value
                    s = s + 1
                    MyXl.Application.Cells(Riga, s).Select()
                    MyXl.Application.Cells(Riga, s).Value = .Fields("CostoTotale").Value
                    s = s + 1
                    MyXl.Application.Cells(Riga, s).Select()
                    ' Column 5 is cost as a percentage of available budget; for example, 50 spent
                    ' of 200 gives 25. A null budget leaves the cell empty. A zero budget raises a
                    ' division error that the active handler skips.
                    If Not IsNt(.Fields("BudgetDisponibile").Value) Then
                        MyXl.Application.Cells(Riga, s).Value = (.Fields("CostoTotale").Value * 100) / .Fields("BudgetDisponibile").Value
                    End If
                    s = s + 1
                    MyXl.Application.Cells(Riga, s).Select()
                    ' Column 6 is the budget still available: 200 minus 50 gives 150 in the same
                    ' example.
                    MyXl.Application.Cells(Riga, s).Value = .Fields("BudgetDisponibile").Value - .Fields("CostoTotale").Value
                End If
            End If
            ' Every path that does not jump back to L1 advances the cursor here.
            .MoveNext()
        End With
        ' Only the local reference is dropped; rrcd1 stays open for the header blocks below.
        rr = Nothing
    Loop
    ' After the last record there is no change to close the open liv2 group. If it has detail rows
    ' (o differs from r), its subtotal goes directly below them at r+1, one row higher than
    ' subtotals written inside the loop.
    If Not o = r Then
        s = 3
        Stringa = "=sum(" & Lettera(s) & CStr(o + 1) & ":" & Lettera(s) & CStr(r) & ")"
        MyXl.Application.Cells(r + 1, s).Value = Stringa
        s = s + 1
        Stringa = "=sum(" & Lettera(s) & CStr(o + 1) & ":" & Lettera(s) & CStr(r) & ")"
        MyXl.Application.Cells(r + 1, s).Value = Stringa
        s = s + 1
        Stringa = "=sum(" & Lettera(s) & CStr(o + 1) & ":" & Lettera(s) & CStr(r) & ")"
        MyXl.Application.Cells(r + 1, s).Value = Stringa
        s = s + 1
        Stringa = "=sum(" & Lettera(s) & CStr(o + 1) & ":" & Lettera(s) & CStr(r) & ")"
        MyXl.Application.Cells(r + 1, s).Value = Stringa
        s = s + 1
        Stringa = "=sum(" & Lettera(s) & CStr(o + 1) & ":" & Lettera(s) & CStr(r) & ")"
        MyXl.Application.Cells(r + 1, s).Value = Stringa
        s = s + 1
        Stringa = "=sum(" & Lettera(s) & CStr(o + 1) & ":" & Lettera(s) & CStr(r) & ")"
        MyXl.Application.Cells(r + 1, s).Value = Stringa
        s = s + 1
        Stringa = "=sum(" & Lettera(s) & CStr(o + 1) & ":" & Lettera(s) & CStr(r) & ")"
        MyXl.Application.Cells(r + 1, s).Value = Stringa
        MyXl.Application.Cells(r + 1, s).Value = Stringa
        z2 = z2 + 1
        ArrayRigheTotaliConti(z2) = r + 1
        For I = 1 To 16
            MyXl.Application.Cells(r + 1, I).Select()
            MyXl.Application.Cells(r + 1, I).Font.Bold = True
        Next
    End If
    ' This offset only matters when no liv1 total follows, because the block below resets Riga to
    ' r+3.
    Riga = Riga + 2
    ' Closes the last liv1 group the same way as inside the loop, at r+3 with x as its label, and
    ' records that row for the grand total.
    If z2 > -1 Then
        s = 3
        Stringa = "="
        For z3 = 0 To z2
            Stringa = Stringa & Lettera(s) & ArrayRigheTotaliConti(z3) & "+"
        Next
        Stringa = Left(Stringa, Len(Stringa) - 1)
        MyXl.Application.Cells(r + 3, s).Value = Stringa
        s = s + 1
        Stringa = Replace(Stringa, Lettera(s - 1), Lettera(s))
        MyXl.Application.Cells(r + 3, s).Value = Stringa
        s = s + 1
        Stringa = Replace(Stringa, Lettera(s - 1), Lettera(s))
        MyXl.Application.Cells(r + 3, s).Value = Stringa
        s = s + 1
        Stringa = Replace(Stringa, Lettera(s - 1), Lettera(s))
        MyXl.Application.Cells(r + 3, s).Value = Stringa
        s = s + 1
        Stringa = Replace(Stringa, Lettera(s - 1), Lettera(s))
        MyXl.Application.Cells(r + 3, s).Value = Stringa
        s = s + 1
        Stringa = Replace(Stringa, Lettera(s - 1), Lettera(s))
        MyXl.Application.Cells(r + 3, s).Value = Stringa
        s = s + 1
        Stringa = Replace(Stringa, Lettera(s - 1), Lettera(s))
        MyXl.Application.Cells(r + 3, s).Value = Stringa
        Riga = r + 3
        For I = 1 To 16
            MyXl.Application.Cells(Riga, I).Select()
            MyXl.Application.Cells(Riga, I).Font.Bold = True
        Next
        MyXl.Application.Cells(r + 3, 1).Select()
        MyXl.Application.Cells(r + 3, 1).Value = "" & x & ""
        z1 = z1 + 1
        ArrayRigheTotaliMastri(z1) = r + 3
        Riga = r + 3
    End If
    ' Grand total, two rows below the last liv1 total, adding every recorded liv1 total row. The
    ' label depends on Id_LinguaClient: "IT" gets the Italian label and any other value gets the
    ' second one.
    If z1 > -1 Then
        s = 3
        Riga = Riga + 2
        MyXl.Application.Cells(Riga, 1).Select()
        Select Case Id_LinguaClient
            Case "IT"
                MyXl.Application.Cells(Riga, 1).Value = "Totale  Generale"
            Case Else
                MyXl.Application.Cells(Riga, 1).Value = "Gran Total"
        End Select
        Stringa = "="
        For z3 = 0 To z1
            Stringa = Stringa & Lettera(s) & ArrayRigheTotaliMastri(z3) & "+"
        Next
        Stringa = Left(Stringa, Len(Stringa) - 1)
        MyXl.Application.Cells(Riga, s).Value = Stringa
        s = s + 1
        Stringa = Replace(Stringa, Lettera(s - 1), Lettera(s))
        MyXl.Application.Cells(Riga, s).Value = Stringa
        s = s + 1
        Stringa = Replace(Stringa, Lettera(s - 1), Lettera(s))
        MyXl.Application.Cells(Riga, s).Value = Stringa
        s = s + 1
        Stringa = Replace(Stringa, Lettera(s - 1), Lettera(s))
        MyXl.Application.Cells(Riga, s).Value = Stringa
        s = s + 1
        Stringa = Replace(Stringa, Lettera(s - 1), Lettera(s))
        MyXl.Application.Cells(Riga, s).Value = Stringa
        s = s + 1
        Stringa = Replace(Stringa, Lettera(s - 1), Lettera(s))
        MyXl.Application.Cells(Riga, s).Value = Stringa
        s = s + 1
        Stringa = Replace(Stringa, Lettera(s - 1), Lettera(s))
        MyXl.Application.Cells(Riga, s).Value = Stringa
        For I = 1 To 16
            MyXl.Application.Cells(Riga, I).Select()
            MyXl.Application.Cells(Riga, I).Font.Bold = True
        Next
        z1 = z1 + 1
        f = f + 1
        ArrayRigheTotaliMastri(z1) = Riga
        ArrayRigheTotaloni(f) = Riga
    End If
    ' Rewinds to the first record and copies its project fields into fixed header cells. Interim
    ' goes to (2,7), the project number to (3,5), the title to (8,4) and the company name to
    ' (4,3). The year, start and end dates go on row 6, the end date again at (13,4) and (12,5),
    ' and the report currency text at (8,8).
    rc = rrcd1
    With rc
        .MoveFirst()
        m = .Fields("Interim").Value
        MyXl.Application.Cells(2, 7).Select()
        MyXl.Application.Cells(2, 7).Value = .Fields("Interim").Value
        Riga = 2
        s = 3
        MyXl.Application.Cells(3, 5).Select()
        MyXl.Application.Cells(3, 5).Value = F_NumeroProgetto(.Fields("idprogetto").Value)
        Riga = 3
        s = 3
        MyXl.Application.Cells(8, 4).Select()
        MyXl.Application.Cells(8, 4).Value = F_TitoloProgetto(.Fields("idprogetto").Value)
        Riga = 4
        s = 3
        MyXl.Application.Cells(Riga, s).Select()
        MyXl.Application.Cells(Riga, s).Value = Nome_Azienda
        Riga = 6
        s = 3
        MyXl.Application.Cells(Riga, s).Select()
        MyXl.Application.Cells(Riga, s).Value = Year(.Fields("DataFine").Value)
        Riga = 6
        s = 5
        MyXl.Application.Cells(Riga, s).Select()
        MyXl.Application.Cells(Riga, s).Value = .Fields("DataInizio").Value
        Riga = 6
        s = 7
        MyXl.Application.Cells(Riga, s).Select()
        MyXl.Application.Cells(Riga, s).Value = .Fields("DataFine").Value
        Riga = 13
        s = 4
        MyXl.Application.Cells(Riga, s).Select()
        MyXl.Application.Cells(Riga, s).Value = .Fields("DataFine").Value
        Riga = 12
        s = 5
        MyXl.Application.Cells(Riga, s).Select()
        MyXl.Application.Cells(Riga, s).Value = .Fields("DataFine").Value
        Riga = 8
        s = 8
        MyXl.Application.Cells(Riga, s).Select()
        MyXl.Application.Cells(Riga, s).Value = ValutaIdeale.StringaValuta(.Fields("IdValutaReport").Value)
    End With
    rc = Nothing
    ' Switches to Advances, selects all its cells and sets their font to Times New Roman with no
    ' effects. The second pass over Selection.Font also sets size 8.
    FocusSheet("Advances")
    MyXl.Application.Cells.Select()
    xlSheet.Range("A1").Activate()
    Fn = MyXl.Application.Selection.Font
    Fn.NAME = "Times New Roman"
    Fn.Strikethrough = False
    Fn.Superscript = False
    Fn.Subscript = False
    Fn.OutlineFont = False
    Fn.Shadow = False
    Fn.Underline = ExcelLib.XlUnderlineStyle.xlUnderlineStyleNone
    Fn = Nothing
    Fn = MyXl.Application.Selection.Font
    Fn.NAME = "Times New Roman"
    Fn.Size = 8
    Fn.Strikethrough = False
    Fn.Superscript = False
    Fn.Subscript = False
    Fn.OutlineFont = False
    Fn.Shadow = False
    Fn.Underline = ExcelLib.XlUnderlineStyle.xlUnderlineStyleNone
    Fn = Nothing
    ' Same header cells as above, now written on the Advances sheet.
    rc = rrcd1
    With rc
        .MoveFirst()
        MyXl.Application.Cells(2, 7).Select()
        MyXl.Application.Cells(2, 7).Value = .Fields("Interim").Value
        Riga = 2
        s = 3
        MyXl.Application.Cells(3, 5).Select()
        MyXl.Application.Cells(3, 5).Value = F_NumeroProgetto(.Fields("idprogetto").Value)
        Riga = 3
        s = 3
        MyXl.Application.Cells(8, 4).Select()
        MyXl.Application.Cells(8, 4).Value = F_TitoloProgetto(.Fields("idprogetto").Value)
        Riga = 4
        s = 3
        MyXl.Application.Cells(Riga, s).Select()
        MyXl.Application.Cells(Riga, s).Value = Nome_Azienda
        Riga = 6
        s = 3
        MyXl.Application.Cells(Riga, s).Select()
        MyXl.Application.Cells(Riga, s).Value = Year(.Fields("DataFine").Value)
        Riga = 6
        s = 5
        MyXl.Application.Cells(Riga, s).Select()
        MyXl.Application.Cells(Riga, s).Value = .Fields("DataInizio").Value
        Riga = 6
        s = 7
        MyXl.Application.Cells(Riga, s).Select()
        MyXl.Application.Cells(Riga, s).Value = .Fields("DataFine").Value
        Riga = 13
        s = 4
        MyXl.Application.Cells(Riga, s).Select()
        MyXl.Application.Cells(Riga, s).Value = .Fields("DataFine").Value
        Riga = 12
        s = 5
        MyXl.Application.Cells(Riga, s).Select()
        MyXl.Application.Cells(Riga, s).Value = .Fields("DataFine").Value
        Riga = 8
        s = 8
        MyXl.Application.Cells(Riga, s).Select()
        MyXl.Application.Cells(Riga, s).Value = ValutaIdeale.StringaValuta(.Fields("IdValutaReport").Value)
    End With
    rc = Nothing
    ' Same font reset and header cells for DebitsCredits, which stays the target sheet for the
    ' supplier rows written next.
    FocusSheet("DebitsCredits")
    MyXl.Application.Cells.Select()
    xlSheet.Range("A1").Activate()
    Fn = MyXl.Application.Selection.Font
    Fn.NAME = "Times New Roman"
    Fn.Strikethrough = False
    Fn.Superscript = False
    Fn.Subscript = False
    Fn.OutlineFont = False
    Fn.Shadow = False
    Fn.Underline = ExcelLib.XlUnderlineStyle.xlUnderlineStyleNone
    Fn = Nothing
    Fn = MyXl.Application.Selection.Font
    Fn.NAME = "Times New Roman"
    Fn.Size = 8
    Fn.Strikethrough = False
    Fn.Superscript = False
    Fn.Subscript = False
    Fn.OutlineFont = False
    Fn.Shadow = False
    Fn.Underline = ExcelLib.XlUnderlineStyle.xlUnderlineStyleNone
    Fn = Nothing
    rc = rrcd1
    With rc
        .MoveFirst()
        MyXl.Application.Cells(2, 7).Select()
        MyXl.Application.Cells(2, 7).Value = .Fields("Interim").Value
        Riga = 2
        s = 3
        MyXl.Application.Cells(3, 5).Select()
        MyXl.Application.Cells(3, 5).Value = F_NumeroProgetto(.Fields("idprogetto").Value)
        Riga = 3
        s = 3
        MyXl.Application.Cells(8, 4).Select()
        MyXl.Application.Cells(8, 4).Value = F_TitoloProgetto(.Fields("idprogetto").Value)
        Riga = 4
        s = 3
        MyXl.Application.Cells(Riga, s).Select()
        MyXl.Application.Cells(Riga, s).Value = Nome_Azienda
        Riga = 6
        s = 3
        MyXl.Application.Cells(Riga, s).Select()
        MyXl.Application.Cells(Riga, s).Value = Year(.Fields("DataFine").Value)
        Riga = 6
        s = 5
        MyXl.Application.Cells(Riga, s).Select()
        MyXl.Application.Cells(Riga, s).Value = .Fields("DataInizio").Value
        Riga = 6
        s = 7
        MyXl.Application.Cells(Riga, s).Select()
        MyXl.Application.Cells(Riga, s).Value = .Fields("DataFine").Value
        Riga = 13
        s = 4
        MyXl.Application.Cells(Riga, s).Select()
        MyXl.Application.Cells(Riga, s).Value = .Fields("DataFine").Value
        Riga = 12
        s = 5
        MyXl.Application.Cells(Riga, s).Select()
        MyXl.Application.Cells(Riga, s).Value = .Fields("DataFine").Value
        Riga = 8
        s = 8
        MyXl.Application.Cells(Riga, s).Select()
        MyXl.Application.Cells(Riga, s).Value = ValutaIdeale.StringaValuta(.Fields("IdValutaReport").Value)
    End With
    rc = Nothing
End If
' Closed whether or not rows came back, because rrcd1 is reopened for the next query.
rrcd1.Close()
' Same budget table, now only rows with a positive idcontatto, summed per contact. This query has
' no order by, so contacts appear in whatever order the database returns.
sql = "Select "
sql = sql & vbCrLf & " idprogetto,"
sql = sql & vbCrLf & " DataInizio,"
sql = sql & vbCrLf & " DataFine,"
sql = sql & vbCrLf & " Interim,"
sql = sql & vbCrLf & " idcontatto,"
sql = sql & vbCrLf & " idValutaReport,"
sql = sql & vbCrLf & " cast(sum(BudgetTotale) AS decimal(18, 2)) as BudgetTotale,"
sql = sql & vbCrLf & " cast(sum(Variazioni) AS decimal(18, 2)) as Variazioni,"
sql = sql & vbCrLf & " cast(sum(BudgetDisponibile)  AS decimal(18, 2)) as BudgetDisponibile,"
sql = sql & vbCrLf & " cast(sum(CostoTotale)  AS decimal(18, 2)) as CostoTotale,"
sql = sql & vbCrLf & " cast(sum(CostoTotaleCash)  AS decimal(18, 2)) as CostoTotaleCash,"
sql = sql & vbCrLf & " cast(sum(CostoTotaleRipartito)  AS decimal(18, 2)) as CostoTotaleRipartito,"
sql = sql & vbCrLf & " cast(sum(CostoTotaleADebito)  AS decimal(18, 2)) as CostoTotaleADebito,"
sql = sql & vbCrLf & " cast(sum(CostoMae)  AS decimal(18, 2)) as CostoMae,"
sql = sql & vbCrLf & " cast(sum(OngMonetario)  AS decimal(18, 2)) as OngMonetario,"
sql = sql & vbCrLf & " cast(sum(OngValorizzato)  AS decimal(18, 2)) as OngValorizzato,"
sql = sql & vbCrLf & " cast(sum(Terzi)  AS decimal(18, 2)) as Terzi,"
sql = sql & vbCrLf & " cast(sum(Altri)  AS decimal(18, 2)) as Altri,"
sql = sql & vbCrLf & " cast(sum(ImportoAmmissibile)  AS decimal(18, 2)) as ImportoAmmissibile,"
sql = sql & vbCrLf & " cast(sum(ImportoNonAmmissibile)  AS decimal(18, 2)) as ImportoNonAmmissibile,"
sql = sql & vbCrLf & " cast(sum(ResiduoAttivo)  AS decimal(18, 2)) as ResiduoAttivo,"
sql = sql & vbCrLf & " cast(sum(ResiduoImpegnato1)  AS decimal(18, 2)) as ResiduoImpegnato1,"
sql = sql & vbCrLf & " cast(sum(SpeseAnticipate)  AS decimal(18, 2)) as SpeseAnticipate,"
sql = sql & vbCrLf & " cast(sum(CostoTotaleLoco)  AS decimal(18, 2)) as CostoTotaleLoco,"
sql = sql & vbCrLf & " cast(sum(CostoTotaleNonLoco)  AS decimal(18, 2)) as CostoTotaleNonLoco,"
sql = sql & vbCrLf & " cast(sum(CostoFornitori)  AS decimal(18, 2)) as CostoFornitori,"
sql = sql & vbCrLf & " cast(sum(FornitoriPrecedente)  AS decimal(18, 2)) as FornitoriPrecedente,"
sql = sql & vbCrLf & " cast(sum(FornitoriIncrementi)  AS decimal(18, 2)) as FornitoriIncrementi,"
sql = sql & vbCrLf & " cast(sum(FornitoriDecrementi)  AS decimal(18, 2)) as FornitoriDecrementi,"
sql = sql & vbCrLf & " cast(sum(FornitoriSaldo)  AS decimal(18, 2)) as FornitoriSaldo"
sql = sql & vbCrLf & " from budgetsun"
sql = sql & vbCrLf & " where "
sql = sql & vbCrLf & " idcontatto > 0"
sql = sql & vbCrLf & " group by"
sql = sql & vbCrLf & " idprogetto,"
sql = sql & vbCrLf & " DataInizio,"
sql = sql & vbCrLf & " DataFine,"
sql = sql & vbCrLf & " Interim,"
sql = sql & vbCrLf & " idcontatto,"
sql = sql & vbCrLf & " idValutaReport"

Apri_SCTemp()
    On Error GoTo L3
rrcd1.Open(sql, cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
' rp is another reference to rrcd1, so closing rp later closes rrcd1 as well.
Dim rp As ADODB.Recordset
rp = rrcd1
With rp
    ' Contact rows start at row 11. Riga ends on the last written row, or stays 10 when there are
    ' none.
    Riga = 10
    Do While Not rp.EOF
        Riga = Riga + 1
        s = 1
        MyXl.Application.Cells(Riga, s).Select()
        MyXl.Application.Cells(Riga, s).Value = F_RagioneSociale(rp.Fields("idContatto").Value)
        s = s + 1
        MyXl.Application.Cells(Riga, s).Select()
        MyXl.Application.Cells(Riga, s).Value = rp.Fields("FornitoriPrecedente").Value
        s = s + 1
        MyXl.Application.Cells(Riga, s).Select()
        MyXl.Application.Cells(Riga, s).Value = rp.Fields("FornitoriIncrementi").Value
        s = s + 1
        MyXl.Application.Cells(Riga, s).Select()
        MyXl.Application.Cells(Riga, s).Value = rp.Fields("FornitoriDecrementi").Value
        s = s + 1
        MyXl.Application.Cells(Riga, s).Select()
        ' Column 5 is previous plus increments minus decrements (100 + 30 - 50 = 80). Column 6 is
        ' previous minus that balance (100 - 80 = 20), which equals decrements minus increments. A
        ' null operand makes the statement fail and its cell stay empty.
        MyXl.Application.Cells(Riga, s).Value = (rp.Fields("FornitoriPrecedente").Value + rp.Fields("FornitoriIncrementi").Value) - rp.Fields("FornitoriDecrementi").Value
        s = s + 1
        MyXl.Application.Cells(Riga, s).Select()
        MyXl.Application.Cells(Riga, s).Value = rp.Fields("FornitoriPrecedente").Value - ((rp.Fields("FornitoriPrecedente").Value + rp.Fields("FornitoriIncrementi").Value) - rp.Fields("FornitoriDecrementi").Value)
        rp.MoveNext()
    Loop
End With
s = 2
' Totals for columns 2 to 6 over rows 11 to Riga, two rows below the last contact: contacts in
' rows 11 to 13 put them on row 15. With no contacts no formulas are written, but row 12 is still
' bolded.
If Riga > 10 Then
    Stringa = "=sum(" & Lettera(s) & "11:" & Lettera(s) & CStr(Riga) & ")"
    MyXl.Application.Cells(Riga + 2, s).Value = Stringa
    s = 3
    Stringa = "=sum(" & Lettera(s) & "11:" & Lettera(s) & CStr(Riga) & ")"
    MyXl.Application.Cells(Riga + 2, s).Value = Stringa
    s = 4
    Stringa = "=sum(" & Lettera(s) & "11:" & Lettera(s) & CStr(Riga) & ")"
    MyXl.Application.Cells(Riga + 2, s).Value = Stringa
    s = 5
    Stringa = "=sum(" & Lettera(s) & "11:" & Lettera(s) & CStr(Riga) & ")"
    MyXl.Application.Cells(Riga + 2, s).Value = Stringa
    s = 6
    Stringa = "=sum(" & Lettera(s) & "11:" & Lettera(s) & CStr(Riga) & ")"
    MyXl.Application.Cells(Riga + 2, s).Value = Stringa
End If
For I = 1 To 6
    MyXl.Application.Cells(Riga + 2, I).Select()
    MyXl.Application.Cells(Riga + 2, I).Font.Bold = True
Next
rp.Close()
rp = Nothing
' The income list goes on the Advances sheet, after the same font reset.
FocusSheet("Advances")
MyXl.Application.Cells.Select()
xlSheet.Range("A1").Activate()
Fn = MyXl.Application.Selection.Font
Fn.NAME = "Times New Roman"
Fn.Strikethrough = False
Fn.Superscript = False
Fn.Subscript = False
Fn.OutlineFont = False
Fn.Shadow = False
Fn.Underline = ExcelLib.XlUnderlineStyle.xlUnderlineStyleNone
Fn = Nothing
Fn = MyXl.Application.Selection.Font
Fn.NAME = "Times New Roman"
Fn.Size = 8
Fn.Strikethrough = False
Fn.Superscript = False
Fn.Subscript = False
Fn.OutlineFont = False
Fn.Shadow = False
Fn.Underline = ExcelLib.XlUnderlineStyle.xlUnderlineStyleNone
Fn = Nothing
' This query runs on the main connection cn rather than cn_temp and reads the ledger table
' directly.
rs = New ADODB.Recordset
rp = rs
With rp
    sql = " select"
    sql = sql & vbCrLf & " DataReport,"
    sql = sql & vbCrLf & " idValuta,"
    sql = sql & vbCrLf & " idconto,"
    sql = sql & vbCrLf & " idsedeamm,"
    ' When Nome_Azienda, lowercased, matches the Like pattern, income counts withdrawals only.
    ' Otherwise it is withdrawals minus deposits, in both the original and the converted amounts.
    If LCase(Nome_Azienda) Like "*evdarex*" Then
        sql = sql & vbCrLf & "  cast(sum(Importoprelievi)  AS decimal(18, 2)) as Introiti,"
        sql = sql & vbCrLf & "  cast(sum(Europrelievi)  AS decimal(18, 2)) as IntroitiConverted"
    Else
        sql = sql & vbCrLf & "  cast(sum(Importoprelievi  - importodepositi)  AS decimal(18, 2)) as Introiti,"
        sql = sql & vbCrLf & "  cast(sum(Europrelievi  - eurodepositi)  AS decimal(18, 2)) as IntroitiConverted"
    End If
    sql = sql & vbCrLf & " from " & NomeContabilità
    sql = sql & vbCrLf & "   inner join conti c on c.idconto = " & NomeContabilità & ".idconto"
    sql = sql & vbCrLf & " where "
    ' Keeps entries reported on project Id_Progetto whose account belongs to the group
    ' Id_GruppoIntroiti returns; both values are concatenated into the SQL text.
    sql = sql & vbCrLf & " idprogettorendiconto = " & Id_Progetto
    sql = sql & vbCrLf & " and"
    sql = sql & vbCrLf & " idgruppo = " & Id_GruppoIntroiti()
    ' For the same company match, an entry is kept only if its transaction (same numerotransazione
    ' and idsede) has a row meeting the StringaFinCash condition, which is appended as raw SQL
    ' inside the subquery's where clause.
    If LCase(Nome_Azienda) Like "*evdarex*" Then
        sql = sql & vbCrLf & " and ( EXISTS"
        sql = sql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "   inner join conti COn on con.idconto = b.idconto"
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " (B.numerotransazione = " & NomeContabilità & ".numerotransazione"
        sql = sql & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede)"
        sql = sql & vbCrLf & " and "
        sql = sql & StringaFinCash
        sql = sql & vbCrLf & ")) "
    End If
    ' Drops every transaction that has any row on the account returned by Id_contoApertura,
    ' Id_contoChiusuraE or Id_contoChiusuraP, so those entries never count as income.
    sql = sql & vbCrLf & " and (NOT EXISTS"
    sql = sql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
    sql = sql & vbCrLf & "  WHERE"
    sql = sql & vbCrLf & " (B.numerotransazione = " & NomeContabilità & ".numerotransazione"
    sql = sql & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede)"
    sql = sql & vbCrLf & " and ("
    sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
    sql = sql & vbCrLf & " or"
    sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
    sql = sql & vbCrLf & " or"
    sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
    sql = sql & vbCrLf & "))) "
    On Error Resume Next
    ' Grouping by report date, currency, account and administrative site gives one sheet row per
    ' combination, in date order.
    sql = sql & vbCrLf & " group by "
    sql = sql & vbCrLf & " DataReport,"
    sql = sql & vbCrLf & " idValuta,"
    sql = sql & vbCrLf & " idconto,"
    sql = sql & vbCrLf & " idsedeamm"
    sql = sql & vbCrLf & " order by DataReport"
    On Error GoTo L3
    .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
    ' Rows start at row 11 of Advances; no total row is written for this list.
    Riga = 10
    Do While Not rp.EOF
        Riga = Riga + 1
        s = 1
        MyXl.Application.Cells(Riga, s).Select()
        MyXl.Application.Cells(Riga, s).Value = rp.Fields("DataReport").Value
        s = 2
        MyXl.Application.Cells(Riga, s).Select()
        ' Currency, account and site appear as descriptions looked up through CaricaValore, not as
        ' ids.
        MyXl.Application.Cells(Riga, s).Value = CaricaValore("valute", "descrizione", "id", rp.Fields("IdValuta").Value)
        s = 3
        MyXl.Application.Cells(Riga, s).Select()
        MyXl.Application.Cells(Riga, s).Value = rp.Fields("Introiti").Value
        s = 4
        MyXl.Application.Cells(Riga, s).Select()
        MyXl.Application.Cells(Riga, s).Value = rp.Fields("IntroitiConverted").Value
        s = 5
        MyXl.Application.Cells(Riga, s).Select()
        MyXl.Application.Cells(Riga, s).Value = CaricaValore("Conti", "nomeconto", "idconto", rp.Fields("idconto").Value)
        s = 6
        MyXl.Application.Cells(Riga, s).Select()
        MyXl.Application.Cells(Riga, s).Value = CaricaValore("elencosedi", "città", "idsede", rp.Fields("IdSedeAmm").Value)
        rp.MoveNext()
    Loop
End With
rp.Close()
rp = Nothing
' Ends normal flow here so it never falls into the handler below.
Exit Sub
' Reached only through On Error GoTo L3; Resume Next continues with the statement after the one
' that failed.
L3:
Resume Next
End Sub

End Module
