' Exports expenditure rows from the ledger table named by NomeContabilità into two Excel sheets,
' then adds a sum for each Budget Item. For each sheet the code calls FocusSheet, writes the
' heading with Intesta, and builds a SQL query whose field list depends on V_vellalor and on
' whether the table is partitadoppiaextra. It then exports the result at A6 with ExportRsetInXls
' and runs Excel's Subtotal over the N_RigheRset rows. ListOfExpenditures takes rows whose
' IdProgetto is Id_Progetto within DataInizio to DataFine. ListOfExpendituresNE takes rows
' reported to the project but charged to an account of another project, or dated outside DataAvvio
' to DataClose. Query field positions, the hand-written header cells and the TotalList arrays must
' stay in step, and sql, Stringa, Rig and N_RigheRset are module state shared with the other
' routines.
Imports Microsoft.Office.Interop

Partial Module FunzioniXlsBudget

    ''' <summary>
    ''' Option5 picks DataReport instead of datatransazione for both filtering and sorting; the
    ''' remaining heading values are passed unchanged to Intesta for each sheet.
    ''' </summary>
    Public Sub EsportaStTemplateExp(ByRef DCInterim As Integer,
                                    ByRef DataAvvio As Date,
                                    ByRef DataClose As Date,
                                    ByRef DataInizio As Date,
                                    ByRef DataFine As Date,
                                    ByRef C_periodo As Short,
                                    ByRef N_revisione As Integer,
                                    ByRef DcValuta As String,
                                    ByRef Nome_tabella As String,
                                    ByRef Option5 As Boolean,
                                    ByRef DateArray() As Date)
        Azzera()

        MyXl.Application.Visible = True
        ' The shared row and column counters are cleared here and set again per sheet before each
        ' query is built.
        Col = 0
        Rig = 0
        RigaInizio = 0
        RigaFine = 0
        MyXl.Application.Visible = False
        MyXl.Application.Visible = True

        ' The Cells, Columns and Range calls below go through MyXl.Application, so they act on
        ' whichever sheet is active after this call.
        FocusSheet("ListOfExpenditures")
        Intesta(DCInterim, DataAvvio, DataClose, DataInizio, DataFine, C_periodo, N_revisione, DcValuta, DateArray)
        Rig = 5
        RigaInizio = 0
        RigaFine = 0
        Stringa = ""

        sql = "Select "
        sql = sql & vbCrLf & " PR.Titolobreve "
        sql = sql & vbCrLf & ", Conti.ContoReport As [Budget Item]"
        sql = sql & vbCrLf & ", Conti.NomeConto As [Budget Line]"
        ' NomeContabilità is spliced in as the table name for every column prefix, the FROM clause
        ' and the correlated subquery, so all of them read the same ledger table.
        sql = sql & vbCrLf & ", " & NomeContabilità & ".DataTransazione as [Rec Date]"
        sql = sql & vbCrLf & ", " & NomeContabilità & ".DataReport as [Rep Date]"
        sql = sql & vbCrLf & ", " & NomeContabilità & ".DataFattura as [Doc Date]"
        ' Char(8) pads the number to eight characters before the space and the site text are
        ' appended, so transaction 123 becomes "123" plus five spaces, a space, then the Città
        ' value.
        sql = sql & vbCrLf & ", Cast(" & NomeContabilità & ".NumeroTransazione AS Char(8)) +' ' + Città as [Rec Nr]"

        ' NrRes and the columns after it depend on V_vellalor. Changing them shifts Amount and
        ' Converted and breaks the TotalList numbers and the subtotal ranges below.
        If V_vellalor = False Then
            sql = sql & vbCrLf & ", " & NomeContabilità & ".NrRes"
        Else
        End If
        sql = sql & vbCrLf & ", " & NomeContabilità & ".Description"
        sql = sql & vbCrLf & ", " & NomeContabilità & ".Ref_Nr"
        If V_vellalor = False Then
            sql = sql & vbCrLf & ", " & NomeContabilità & ".NrPr"
            sql = sql & vbCrLf & ", " & NomeContabilità & ".Quantita"
            sql = sql & vbCrLf & ", " & NomeContabilità & ".Prezzo"
        Else
            sql = sql & vbCrLf & ", " & NomeContabilità & ".NrPr"
        End If
        sql = sql & vbCrLf & ", valute.descrizione as Currency"
        ' Amount is deposits minus withdrawals, so a row with 0 deposited and 100 withdrawn shows
        ' -100; Converted follows the same sign rule using the report debit and credit.
        sql = sql & vbCrLf & ", " & NomeContabilità & ".ImportoDepositi-" & NomeContabilità & ".ImportoPrelievi AS Amount"
        sql = sql & vbCrLf & ", " & NomeContabilità & ".DareRendiconto-" & NomeContabilità & ".AvereRendiconto AS [Converted]"
        sql = sql & vbCrLf & ", " & NomeContabilità & ".TassoCambio"

        ' For the extra table, the origin account and origin project come before Definito, so
        ' Definito is always the last field.
        If LCase(NomeContabilità) = "partitadoppiaextra" Then
            sql = sql & vbCrLf & ", CO.Contoreport"
            sql = sql & vbCrLf & ", progetti.Titolobreve "
        End If

        ' Both 1 and -1 count as set and give bit 1; any other value, such as 0 or 2, gives 0.
        sql = sql & vbCrLf & ", CAST(CASE WHEN " & NomeContabilità & ".Definito=1 or " & NomeContabilità & ".Definito=-1 THEN 1 ELSE 0 END AS BIT) as Definito "

        sql = sql & vbCrLf & " FROM " & NomeContabilità & ""
        ' The inner join on PR and the idmastro test in WHERE both drop rows with no matching
        ' account, so this left join behaves like an inner join.
        sql = sql & vbCrLf & " left join conti on " & NomeContabilità & ".idconto = conti.idconto"
        sql = sql & vbCrLf & " left join valute on " & NomeContabilità & ".idValuta = valute.id"
        sql = sql & vbCrLf & " left join elencosedi on " & NomeContabilità & ".idsede = elencosedi.idsede"

        If LCase(NomeContabilità) = "partitadoppiaextra" Then
            ' These are inner joins, so an extra-table row whose idorigine has no partitadoppia
            ' row, project or account is left out.
            sql = sql & vbCrLf & " INNER JOIN partitadoppia AS PE ON PE.IDTransazione = " & NomeContabilità & ".idorigine "
            sql = sql & vbCrLf & " INNER JOIN progetti ON PE.idprogettorendiconto = progetti.ID"
            sql = sql & vbCrLf & " INNER JOIN conti CO on PE.idconto = CO.idconto"
        End If
        sql = sql & vbCrLf & " INNER JOIN progetti PR ON Conti.idprogetto = PR.ID"

        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " conti.idmastro = 4 "
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " (" & NomeContabilità & "."
        ' The same Option5 choice is repeated in ORDER BY, so the date used for filtering is also
        ' the second sort key.
        If Option5 = True Then
            sql = sql & vbCrLf & "DataReport "
        Else
            sql = sql & vbCrLf & "datatransazione "
        End If
        sql = sql & vbCrLf & " Between "
        ' BETWEEN is inclusive, so rows dated exactly DataInizio or DataFine are exported;
        ' StringaData supplies the literal text.
        sql = sql & StringaData(DataInizio)
        sql = sql & vbCrLf & " And"
        sql = sql & StringaData(DataFine)
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " And"
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " " & NomeContabilità & ".IdProgetto=" & Id_Progetto
        ' The fragment is appended inside the same parentheses as the IdProgetto test, so whatever
        ' it adds is grouped with that test.
        If S_Unione = True Then
            sql = sql & Stringa_UnioneP
        End If
        sql = sql & vbCrLf & " )"
        ' The subquery matches only on transaction number and site. If any line of transaction 57
        ' at site 2 posts to either closing account, every line of that transaction is dropped,
        ' including its idmastro 4 lines.
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT NumeroTransazione FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " )))"
        ' Sorting by Budget Item first keeps each item's rows together. Subtotal starts a new
        ' group each time column B changes, so unsorted rows would split one item into several
        ' subtotals.
        sql = sql & vbCrLf & " ORDER BY"
        sql = sql & vbCrLf & " Conti.ContoReport"
        sql = sql & vbCrLf & ", " & NomeContabilità & "."
        If Option5 = True Then
            sql = sql & vbCrLf & "DataReport "
        Else
            sql = sql & vbCrLf & "datatransazione "
        End If
        sql = sql & vbCrLf & ", " & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & ", " & NomeContabilità & ".Description"
        sql = sql & vbCrLf & ", " & NomeContabilità & ".Ref_Nr"
        If V_vellalor = False Then
            sql = sql & vbCrLf & ", " & NomeContabilità & ".NrRes"
        End If
        sql = sql & vbCrLf & ", valute.descrizione "

        ' Columns are inserted before the data is written at A6, so the template columns to the
        ' right move clear of the two origin fields.
        If LCase(NomeContabilità) = "partitadoppiaextra" Then
            If V_vellalor = False Then
                MyXl.Application.Columns("S:S").Select()
                MyXl.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight)
                MyXl.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight)
                ' In row 5, columns 18-20 (R-T) match the 18th-20th fields: CO.Contoreport,
                ' progetti.Titolobreve and Definito, because NrRes, Quantita and Prezzo are
                ' present.
                MyXl.Application.Cells(5, 18).Value = "B Line Origin"
                MyXl.Application.Cells(5, 19).Value = "Project Origin"
                MyXl.Application.Cells(5, 20).Value = "Def"
            Else
                MyXl.Application.Columns("O:O").Select()
                MyXl.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight)
                MyXl.Application.Selection.Insert(Shift:=Excel.XlDirection.xlToRight)
                ' Without the three extra fields the same three headers fall on columns 15-17
                ' (O-Q).
                MyXl.Application.Cells(5, 15).Value = "B Line Origin"
                MyXl.Application.Cells(5, 16).Value = "Project Origin"
                MyXl.Application.Cells(5, 17).Value = "Def"
            End If
        End If
        ' N_RigheRset is read right after this export to size the subtotal range.
        ExportRsetInXls("A6", sql)

        ' TotalList values are 1-based column numbers of Amount and Converted. Without V_vellalor
        ' there are three more fields (NrRes, Quantita, Prezzo): Amount is column 15 (O),
        ' Converted 16 (P); with V_vellalor they are 12 (L) and 13 (M). The two origin columns
        ' come after them, so the numbers stay the same.
        Dim FunzArray1() As Integer = {12, 13}
        ' FunzArray1 and FunzArray hold the same pair, as do FunzArray2 and FunzArray3; only
        ' V_vellalor decides which pair is used.
        Dim FunzArray() As Integer = {12, 13}
        Dim FunzArray2() As Integer = {15, 16}
        Dim FunzArray3() As Integer = {15, 16}
        MyXl.Application.Visible = True
        MyXl.Application.Cells(1, 1).select
        ' When IsNt(N_RigheRset) is True, the sheet is left without subtotals.
        If IsNt(N_RigheRset) = False Then
            If LCase(NomeContabilità) = "partitadoppiaextra" Then
                If V_vellalor = False Then
                    ' Row 5 holds the headers and data starts at row 6. With 10 rows the data ends
                    ' at row 15, and this range reaches row 15.
                    Stringa = "A5:U" & (N_RigheRset + 5)
                    MyXl.Application.Range(Stringa).Select()
                    ' GroupBy 2 groups on Budget Item. Replace:=True drops any earlier subtotals
                    ' in the range, and a sum row goes below each group for the listed columns.
                    MyXl.Application.Selection.Subtotal(GroupBy:=2, [Function]:=Excel.XlConsolidationFunction.xlSum _
                                   , TotalList:=FunzArray2, Replace:=True, PageBreaks:=False _
                                   , SummaryBelowData:=True)
                Else
                    Stringa = "A5:R" & (N_RigheRset + 5)
                    MyXl.Application.Range(Stringa).Select()
                    MyXl.Application.Selection.Subtotal(GroupBy:=2, [Function]:=Excel.XlConsolidationFunction.xlSum, TotalList:=FunzArray1, Replace:=True, PageBreaks:=False, SummaryBelowData:=True)
                End If
            Else
                If V_vellalor = False Then
                    ' This variant has 18 fields (A-R), so the range spans every exported column
                    ' plus the header row.
                    Stringa = "A5:R" & (N_RigheRset + 5)
                    MyXl.Application.Range(Stringa).Select()
                    MyXl.Application.Selection.Subtotal(GroupBy:=2, [Function]:=Excel.XlConsolidationFunction.xlSum, TotalList:=FunzArray3, Replace:=True, PageBreaks:=False, SummaryBelowData:=True)
                Else
                    ' This variant has 15 fields (A-O); with 3 rows the range is A5:O8.
                    Stringa = "A5:O" & (N_RigheRset + 5)
                    MyXl.Application.Range(Stringa).Select()
                    MyXl.Application.Selection.Subtotal(GroupBy:=2, [Function]:=Excel.XlConsolidationFunction.xlSum, TotalList:=FunzArray, Replace:=True, PageBreaks:=False, SummaryBelowData:=True)
                End If
            End If
        End If
        MyXl.Application.Visible = True

        ' The same heading is written on the second sheet; its query never includes NrRes,
        ' Quantita or Prezzo, so its field positions do not depend on V_vellalor.
        FocusSheet("ListOfExpendituresNE")
        Intesta(DCInterim, DataAvvio, DataClose, DataInizio, DataFine, C_periodo, N_revisione, DcValuta, DateArray)
        Rig = 5
        RigaInizio = 0
        RigaFine = 0
        Stringa = ""
        sql = "Select "
        sql = sql & vbCrLf & " PR.Titolobreve "
        sql = sql & vbCrLf & ", Conti.ContoReport As [Budget Item]"
        sql = sql & vbCrLf & ", Conti.NomeConto As [Budget Line]"
        sql = sql & vbCrLf & ", " & NomeContabilità & ".DataTransazione as [Rec Date]"
        sql = sql & vbCrLf & ", " & NomeContabilità & ".DataReport as [Rep Date]"
        sql = sql & vbCrLf & ", " & NomeContabilità & ".DataFattura as [Doc Date]"
        sql = sql & vbCrLf & ", Cast(" & NomeContabilità & ".NumeroTransazione AS Char(8))+' ' + Città as [Rec Nr]"
        sql = sql & vbCrLf & ", " & NomeContabilità & ".Description"
        sql = sql & vbCrLf & ", " & NomeContabilità & ".Ref_Nr"
        sql = sql & vbCrLf & ", valute.descrizione as Currency"
        sql = sql & vbCrLf & ", " & NomeContabilità & ".ImportoDepositi-" & NomeContabilità & ".ImportoPrelievi AS Amount"
        sql = sql & vbCrLf & ", " & NomeContabilità & ".DareRendiconto-" & NomeContabilità & ".AvereRendiconto AS [Converted]"
        sql = sql & vbCrLf & ", " & NomeContabilità & ".TassoCambio"

        If LCase(NomeContabilità) = "partitadoppiaextra" Then
            sql = sql & vbCrLf & ", CO.Contoreport"
            sql = sql & vbCrLf & ", progetti.Titolobreve "
        End If

        sql = sql & vbCrLf & ", CAST(CASE WHEN " & NomeContabilità & ".Definito=1 or " & NomeContabilità & ".Definito=-1 THEN 1 ELSE 0 END AS BIT) as Definito "

        sql = sql & vbCrLf & " FROM " & NomeContabilità & ""
        sql = sql & vbCrLf & " left join conti on " & NomeContabilità & ".idconto = conti.idconto"
        sql = sql & vbCrLf & " left join valute on " & NomeContabilità & ".idValuta = valute.id"
        sql = sql & vbCrLf & " left join elencosedi on " & NomeContabilità & ".idsede = elencosedi.idsede"

        ' All these joins are inner joins, so placing the PR join before the extra joins does not
        ' change which rows are returned.
        sql = sql & vbCrLf & " INNER JOIN progetti PR ON Conti.idprogetto = PR.ID"

        If LCase(NomeContabilità) = "partitadoppiaextra" Then
            sql = sql & vbCrLf & " INNER JOIN partitadoppia AS PE ON PE.IDTransazione = " & NomeContabilità & ".idorigine "
            sql = sql & vbCrLf & " INNER JOIN progetti ON PE.idprogettorendiconto = progetti.ID"
            sql = sql & vbCrLf & " INNER JOIN conti CO on PE.idconto = CO.idconto"
        End If


        sql = sql & vbCrLf & " WHERE "
        ' The WHERE clause is (first branch OR second branch) AND NOT EXISTS, and the parentheses
        ' opened here close only at the end of the second branch.
        sql = sql & vbCrLf & " (((conti.idmastro = 4 )"
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " (" & NomeContabilità & "."
        If Option5 = True Then
            sql = sql & vbCrLf & "DataReport "
        Else
            sql = sql & vbCrLf & "datatransazione "
        End If
        sql = sql & vbCrLf & " Between "
        sql = sql & StringaData(DataInizio)
        sql = sql & vbCrLf & " And"
        sql = sql & StringaData(DataFine)
        sql = sql & vbCrLf & " )"
        ' NOT keeps rows whose account belongs to a project other than Id_Progetto and its union.
        sql = sql & vbCrLf & " And ( not"
        ' Each " id" in the union fragment becomes " conti.id", so the negated test reads the
        ' account's project instead of the ledger row's.
        Dim StringaUnioneConti As String = Replace(Stringa_UnioneP, " id", " conti.id")
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " conti.IdProgetto=" & Id_Progetto
        If S_Unione = True Then
            sql = sql & StringaUnioneConti
        End If
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & ")"

        sql = sql & vbCrLf & " And "
        sql = sql & vbCrLf & " ("
        ' Here the unqualified Stringa_Unione fragment is used, because this test is on
        ' IdProgettorendiconto.
        sql = sql & vbCrLf & " " & NomeContabilità & ".IdProgettorendiconto=" & Id_Progetto
        If S_Unione = True Then
            sql = sql & Stringa_Unione
        End If
        sql = sql & vbCrLf & " ))"

        ' The second branch ignores DataInizio and DataFine. A row dated one day before DataAvvio
        ' or one day after DataClose is included, while a row dated exactly on either bound is
        ' not.
        sql = sql & vbCrLf & " OR "
        sql = sql & vbCrLf & " ((conti.idmastro = 4 )"
        sql = sql & vbCrLf & " AND "
        sql = sql & vbCrLf & " ((" & NomeContabilità & "."
        If Option5 = True Then
            sql = sql & "DataReport "
        Else
            sql = sql & "datatransazione "
        End If
        sql = sql & " < " & StringaData(DataAvvio)
        sql = sql & vbCrLf & ") OR ("
        sql = sql & " " & NomeContabilità & "."
        If Option5 = True Then
            sql = sql & "DataReport "
        Else
            sql = sql & "datatransazione "
        End If
        sql = sql & " > " & StringaData(DataClose)
        sql = sql & " ))"
        sql = sql & vbCrLf & " And"
        sql = sql & vbCrLf & " ("
        sql = sql & vbCrLf & " " & NomeContabilità & ".IdProgettoRendiconto=" & Id_Progetto
        If S_Unione = True Then
            sql = sql & Stringa_Unione
        End If
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " And "
        ' Both the project and the reporting project must match here, unlike the first branch,
        ' which requires the account's project to differ.
        sql = sql & vbCrLf & " (" & NomeContabilità & ".IdProgetto=" & Id_Progetto
        If S_Unione = True Then
            sql = sql & Stringa_UnioneP
        End If
        sql = sql & " )))"
        ' This exclusion sits outside the OR, so the closing-account rule applies to both
        ' branches.
        sql = sql & vbCrLf & " and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT NumeroTransazione FROM  " & NomeContabilità & " AS B  "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " )))"
        ' Budget Item again leads the sort, so the Subtotal grouping on column B below finds each
        ' item in one block.
        sql = sql & vbCrLf & " ORDER BY"
        sql = sql & vbCrLf & "  Conti.ContoReport"
        sql = sql & vbCrLf & ", " & NomeContabilità & "."
        If Option5 = True Then
            sql = sql & vbCrLf & "DataReport "
        Else
            sql = sql & vbCrLf & "datatransazione "
        End If
        sql = sql & vbCrLf & ", " & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & ", " & NomeContabilità & ".Ref_Nr"
        sql = sql & vbCrLf & ", " & NomeContabilità & ".Description"
        sql = sql & vbCrLf & ", valute.descrizione "

        ' With V_vellalor set, this sheet gets only the heading written by Intesta and no rows.
        If V_vellalor = False Then
            ExportRsetInXls("A6", sql)
            If LCase(NomeContabilità) = "partitadoppiaextra" Then
                ' No columns are inserted on this sheet; columns 14 and 15 (N, O) are where
                ' CO.Contoreport and progetti.Titolobreve land, after TassoCambio at 13.
                MyXl.Application.Cells(5, 14).Value = "B Line Origin"
                MyXl.Application.Cells(5, 15).Value = "Project Origin"
            End If

            ' On this sheet Amount is the 11th field (K) and Converted the 12th (L): nine fields
            ' up to Ref_Nr, then Currency.
            Dim FunzArray4() As Integer = {11, 12}

            MyXl.Application.Visible = True
            MyXl.Application.Cells(1, 1).select
            If IsNt(N_RigheRset) = False Then
                If LCase(NomeContabilità) = "partitadoppiaextra" Then
                    ' Both branches build the same range; with 4 rows it is A5:O9.
                    Stringa = "A5:O" & N_RigheRset + 5
                Else
                    Stringa = "A5:O" & N_RigheRset + 5
                End If
                MyXl.Application.Visible = True
                MyXl.Application.Range(Stringa).Select()
                MyXl.Application.Selection.Subtotal(GroupBy:=2, [Function]:=Excel.XlConsolidationFunction.xlSum, TotalList:=FunzArray4, Replace:=True, PageBreaks:=False, SummaryBelowData:=True)
            End If

            MyXl.Application.Visible = True
        End If

        ' Excel is hidden again once both sheets are filled.
        MyXl.Application.Visible = False
        ' Exit Sub keeps normal flow from running into the Errore block below.
        Exit Sub
Errore:
        ' The error text is shown, then Resume Next continues with the statement after the one
        ' that failed.
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Module
