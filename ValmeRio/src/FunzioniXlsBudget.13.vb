' Builds a budget report on an Excel sheet through COM automation. It sets the sheet font, writes
' a project header and column titles, then exports a recordset below the titles. It then adds
' Excel subtotals over the exported rows. A "sal" variant gets a different set of titles and a
' second, nested level of subtotals. It relies on module-level Excel objects, a connection and
' counters that it resets or reads.
Imports Microsoft.Office.Interop

Partial Module FunzioniXlsBudget

    Public Sub Crea_Excel_BudgetReport_Selezione2(ByRef Stringa As String, ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date)
        Dim i As Object
        Dim m As Object
        Dim Arrayint() As Integer


        ' Module-level values reset to zero at the start of each call.
        rrD = 0
        rrc = 0
        rrB = 0

        MyXl.Application.Visible = True

        FocusSheet(Stringa)

        ' Selecting every cell makes Selection.Font below apply to the whole sheet, not just one
        ' range.
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()

        i = MyXl.Application.Selection.Font
        i.NAME = "Times New Roman"
        i.Strikethrough = False
        i.Superscript = False
        i.Subscript = False
        i.OutlineFont = False
        i.Shadow = False
        i.Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone

        i = Nothing

        ' The second pass also sets the size to 8 for the entire sheet.
        m = MyXl.Application.Selection.Font
        m.NAME = "Times New Roman"
        m.Size = 8
        m.Strikethrough = False
        m.Superscript = False
        m.Subscript = False
        m.OutlineFont = False
        m.Shadow = False
        m.Underline = Excel.XlUnderlineStyle.xlUnderlineStyleNone

        m = Nothing

        ' Errors from here on go to L0; steps above this line have no handler.
        On Error GoTo L0

        ' The recordset is opened before the header is written and is closed again before the
        ' export.
        rrcd30.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        Intesta_Progetto(DateArray, N_Interim)

        ' Starting at zero makes the loop's first increment write column 1.
        Col = 0


        'Scrive valuta da formprez
        MyXl.Application.Cells(5, 7).Font.Bold = True

        'con l'avvento della Nuova Contazione occorre gestire la valuta ( per ora in €)
        MyXl.Application.Cells(5, 7).Value = "Currency : " & CaricaValore("valute", "descrizione", "id", Id_Valuta)

        ' Each pass writes one of the five titles into its own column, from column 1 to 5.
        For N = 0 To 4

            Col = Col + 1

            MyXl.Application.Cells(7, Col).Font.Bold = True
            ' Choose is 1-based, hence N + 1.
            MyXl.Application.Cells(7, Col).Value = Choose(N + 1, "Category", "Budget Item", "Description ", "Currency ", "Last Budget Approved ")
        Next


        ' The "sal" titles continue in column 6, after the five common ones, and end in column 9
        ' (I).
        Colonne1 = 6
        Col = Colonne1

        'passo dalle due funzioni al parametro STRINGA
        If LCase(Stringa) = LCase("sal") Then

            MyXl.Application.Cells(7, Col).Font.Bold = True
            MyXl.Application.Cells(7, Col).Value = " Expenses "

            Col = Col + 1

            MyXl.Application.Cells(7, Col).Value = " Expenses Converted"
            MyXl.Application.Cells(7, Col).Font.Bold = True
            Col = Col + 1

            MyXl.Application.Cells(7, Col).Font.Bold = True
            MyXl.Application.Cells(7, Col).Value = " Local Expenses "

            Col = Col + 1

            MyXl.Application.Cells(7, Col).Value = " Local Expenses Converted"
            MyXl.Application.Cells(7, Col).Font.Bold = True
        Else

            ' The other report rewrites the titles from column 1 and puts Last Budget Approved in
            ' column 4, with DateArray(17) above it in row 6. Its titles run to column 11.
            Col = 0
            Col = Col + 1

            MyXl.Application.Cells(7, Col).Font.Bold = True
            MyXl.Application.Cells(7, Col).Value = "Category"

            Col = Col + 1
            MyXl.Application.Cells(7, Col).Value = "Budget Item"

            Col = Col + 1
            MyXl.Application.Cells(7, Col).Value = "Description "

            Col = Col + 1
            MyXl.Application.Cells(7, Col).Value = "Last Budget Approved "
            MyXl.Application.Cells(6, Col).Value = DateArray(17)

            Col = Col + 1
            MyXl.Application.Cells(7, Col).Value = " Expenses Converted"
            MyXl.Application.Cells(7, Col).Font.Bold = True
            Col = Col + 1

            MyXl.Application.Cells(7, Col).Value = " Local Expenses Converted"
            MyXl.Application.Cells(7, Col).Font.Bold = True
            Col = Col + 1

            MyXl.Application.Cells(7, Col).Value = " Balance in " & CaricaValore("valute", "descrizione", "id", Id_Valuta)
            MyXl.Application.Cells(7, Col).Font.Bold = True

            Col = Col + 1
            MyXl.Application.Cells(7, Col).Value = " % Expenses"
            MyXl.Application.Cells(7, Col).Font.Bold = True

            Col = Col + 1
            MyXl.Application.Cells(7, Col).Value = " % Local Expenses"
            MyXl.Application.Cells(7, Col).Font.Bold = True

            Col = Col + 1
            MyXl.Application.Cells(7, Col).Value = " % Local Expenses On Budget"
            MyXl.Application.Cells(7, Col).Font.Bold = True


        End If

        'CHIUDO IL RECORDSET

        rrcd30.Close()


        'passo dalle due funzioni al parametro STRINGA
        ExportRsetInXls("A8", TblInput)

        ' Subtotals sum columns 5 through 9 on each change in column 1.
        Arrayint = New Integer() {5, 6, 7, 8, 9}

        MyXl.Application.Visible = True
        MyXl.Application.Cells(1, 1).select()

        If IsNt(N_RigheRset) = False Then

            ' For example, N_RigheRset = 20 gives "A7:I28": the title row plus the exported rows
            ' from A8.
            Stringa = "A7:I" & N_RigheRset + 8

            MyXl.Application.Visible = True
            MyXl.Application.Range(Stringa).Select()
            ' Stringa is reused, so because it is ByRef the caller receives the sheet name, and
            ' the "sal" test below checks the sheet name.
            Stringa = xlSheet.Name

            ' Replace:=True discards any subtotals already present in the range before adding new
            ' ones.
            MyXl.Application.Selection.Subtotal(GroupBy:=1, [Function]:=Excel.XlConsolidationFunction.xlSum, TotalList:=Arrayint, Replace:=True, PageBreaks:=False, SummaryBelowData:=True)

            If LCase(Stringa) = LCase("sal") Then

                Dim Arrayint2() As Integer = New Integer() {4, 5, 6, 7}


                ' Replace:=False keeps the column-1 totals and nests a second grouping on column
                ' 2, summing columns 4 to 7.
                MyXl.Application.Selection.Subtotal(GroupBy:=2, [Function]:=Excel.XlConsolidationFunction.xlSum, TotalList:=Arrayint2, Replace:=False, PageBreaks:=False, SummaryBelowData:=True)

            End If

        End If

        'Visibilità 
        MyXl.Application.Visible = True
        ' Leaving here stops the normal path from falling into the handler.
        Exit Sub

L0:

        ' The message is shown to the user before the error is raised again.
        MsgBox(Err.Description)
        ' Any error after the handler is set shows its message and is then passed on to the
        ' caller, so the steps that follow do not run.
        Err.Raise(Err.Number, Err.Source, Err.Description)

    End Sub
End Module
