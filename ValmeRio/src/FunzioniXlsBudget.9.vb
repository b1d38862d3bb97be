' Builds an Excel report of one project's ledger postings, grouped and subtotalled by budget item.
' EsportaStTemplatePatr resets shared state, calls Intesta to write a three-row title block on the
' ListFinancialAcc sheet, then builds a SQL query over the ledger table named in NomeContabilità,
' exports its rows from A6 and adds Excel subtotals. Intesta and FormattaRiga act on the current
' selection of the shared MyXl application, so each first selects cells or focuses a sheet.
' Module-level Col, Rig, RigaInizio, RigaFine, Stringa, sql and N_RigheRset are shared with the
' rest of the partial module.
Partial Module FunzioniXlsBudget

    ''' <summary>
    ''' DataInizio and DataFine bound the date filter, Option5 picks the report date over the
    ''' transaction date, and a NomeContabilità of partitadoppiaextra (any case) adds two origin
    ''' columns.
    ''' </summary>
    Public Sub EsportaStTemplatePatr(ByRef DCInterim As Integer, ByRef DataAvvio As Date, ByRef DataClose As Date, ByRef DataInizio As Date, ByRef DataFine As Date, ByRef C_periodo As Short, ByRef N_revisione As Integer, ByRef DcValuta As String, ByRef Nome_tabella As String, ByRef Option5 As Boolean, ByRef DateArray() As Date)
        Azzera()
        MyXl.Application.Visible = True
        Col = 0
        Rig = 0
        RigaInizio = 0
        RigaFine = 0
        MyXl.Application.Visible = False
        MyXl.Application.Visible = True
        FocusSheet("ListFinancialAcc")
        ' Rows 1 to 3 get the title block; row 5 holds the column headers and the data starts at
        ' row 6.
        Intesta(DCInterim, DataAvvio, DataClose, DataInizio, DataFine, C_periodo, N_revisione, DcValuta, DateArray)
        Rig = 5

        RigaInizio = 0
        RigaFine = 0
        Stringa = ""
        ' Amount and Converted must stay the 10th and 11th columns, because the subtotal step sums
        ' those column positions.
        sql = "Select "
        sql &= vbCrLf & " Conti.ContoReport As [Budget Item]"
        sql &= vbCrLf & ", Conti.NomeConto As [Budget Line]"
        sql &= vbCrLf & ", " & NomeContabilità & ".DataTransazione as [Rec Date]"
        sql &= vbCrLf & ", " & NomeContabilità & ".DataReport as [Rep Date]"
        sql &= vbCrLf & ", " & NomeContabilità & ".DataFattura as [Doc Date]"
        ' Char(8) pads the number, so transaction 123 becomes "123" plus five spaces, then a space
        ' and the city.
        sql &= vbCrLf & ", Cast(" & NomeContabilità & ".NumeroTransazione AS Char(8)) +' ' + Città as [Rec Nr]"
        sql &= vbCrLf & ", " & NomeContabilità & ".Description"
        sql &= vbCrLf & ", " & NomeContabilità & ".Ref_Nr"
        sql &= vbCrLf & ", valute.descrizione as Currency"
        ' Signed amount: a 50 withdrawal with no deposit gives -50.
        sql &= vbCrLf & ", " & NomeContabilità & ".ImportoDepositi-" & NomeContabilità & ".ImportoPrelievi AS Amount"
        sql &= vbCrLf & ", " & NomeContabilità & ".DareRendiconto-" & NomeContabilità & ".AvereRendiconto AS [Converted]"
        sql &= vbCrLf & ", " & NomeContabilità & ".TassoCambio"
        If LCase(NomeContabilità) = "partitadoppiaextra" Then
            sql &= vbCrLf & ", CO.Contoreport"
            sql &= vbCrLf & ", progetti.Titolobreve "
        End If
        sql &= vbCrLf & " FROM " & NomeContabilità & ""
        sql &= vbCrLf & " left join conti on " & NomeContabilità & ".idconto = conti.idconto"
        sql &= vbCrLf & " left join valute on " & NomeContabilità & ".idValuta = valute.id"
        sql &= vbCrLf & " left join elencosedi on " & NomeContabilità & ".idsede = elencosedi.idsede"
        If LCase(NomeContabilità) = "partitadoppiaextra" Then
            ' These inner joins drop any extra-ledger row whose idorigine has no matching
            ' partitadoppia row, project or account.
            sql &= vbCrLf & " INNER JOIN partitadoppia AS PE ON PE.IDTransazione = " & NomeContabilità & ".idorigine "
            sql &= vbCrLf & " INNER JOIN progetti ON PE.idprogettorendiconto = progetti.ID"
            sql &= vbCrLf & " INNER JOIN conti CO on PE.idconto = CO.idconto"
        End If
        sql &= vbCrLf & " WHERE "
        ' Because this tests a left-joined column, rows with no matching account give NULL here
        ' and are dropped too.
        sql &= vbCrLf & " not conti.idmastro = 4 "
        sql &= vbCrLf & " and "
        sql &= vbCrLf & " (" & NomeContabilità & "."
        ' This must match the column chosen for ORDER BY below, so the filter and the sort use the
        ' same date.
        If Option5 = True Then
            sql &= vbCrLf & "DataReport "
        Else
            sql &= vbCrLf & "datatransazione "
        End If
        sql &= vbCrLf & " Between "
        ' Between includes both end dates.
        sql &= StringaData(DataInizio)
        sql &= vbCrLf & " And"
        sql &= StringaData(DataFine)

        sql &= vbCrLf & " )"
        sql &= vbCrLf & " And"
        sql &= vbCrLf & " ("
        ' Stringa_Unione is appended straight after the project id inside the same parentheses, so
        ' it has to start with its own connector such as OR.
        sql &= vbCrLf & " " & NomeContabilità & ".IdProgettoRendiconto=" & Id_Progetto
        If S_Unione Then
            sql &= Stringa_Unione
        End If
        sql &= vbCrLf & " )"
        ' Removes every line of any transaction, matched by number and sede, that has at least one
        ' line on either closing account, so closing entries vanish whole rather than only their
        ' closing lines.
        sql &= vbCrLf & " and (NOT EXISTS"
        sql &= vbCrLf & " (SELECT NumeroTransazione FROM  " & NomeContabilità & " AS B  "
        sql &= vbCrLf & "  WHERE"
        sql &= vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
        sql &= vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
        sql &= vbCrLf & " and ("
        sql &= vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql &= vbCrLf & " or"
        sql &= vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql &= vbCrLf & " )))"
        ' Sorting by budget item first matters because Subtotal starts a new group whenever column
        ' 1 changes; unsorted rows would split one item into several subtotals.
        sql &= vbCrLf & " ORDER BY"
        sql &= vbCrLf & " Conti.ContoReport"
        sql &= vbCrLf & ", Conti.NomeConto"
        sql &= vbCrLf & ", " & NomeContabilità & "."
        If Option5 = True Then
            sql &= vbCrLf & "DataReport "
        Else
            sql &= vbCrLf & "datatransazione "
        End If
        sql &= vbCrLf & ", " & NomeContabilità & ".NumeroTransazione"
        sql &= vbCrLf & ", " & NomeContabilità & ".Ref_Nr"
        sql &= vbCrLf & ", " & NomeContabilità & ".Description"
        sql &= vbCrLf & ", valute.descrizione "

        ExportRsetInXls("A6", sql)
        If LCase(NomeContabilità) = "partitadoppiaextra" Then
            ' Columns 13 and 14 (M and N) hold CO.Contoreport and progetti.Titolobreve in this
            ' variant.
            MyXl.Application.Cells(5, 13).Value = "B Line Origin"
            MyXl.Application.Cells(5, 14).Value = "Project Origin"

        End If
        ' Positions within the selected range, which starts at column A, so 10 and 11 are Amount
        ' and Converted.
        Dim MyArray As Integer() = New Integer() {10, 11}
        MyXl.Application.Visible = True
        MyXl.Application.Cells(1, 1).select
        If IsNt(N_RigheRset) = False Then
            If LCase(NomeContabilità) = "partitadoppiaextra" Then
                ' With 20 rows, Stringa is "A5:M25": header row 5 plus data rows 6 to 25.
                Stringa = "A5:O" & (N_RigheRset + 5)
            Else
                Stringa = "A5:M" & (N_RigheRset + 5)
            End If
            MyXl.Application.Range(Stringa).Select()
            ' Replace:=True overwrites earlier subtotals, and SummaryBelowData puts each total
            ' under its group with a grand total at the bottom.
            MyXl.Application.Selection.Subtotal(GroupBy:=1, [Function]:=Microsoft.Office.Interop.Excel.XlConsolidationFunction.xlSum, TotalList:=MyArray, Replace:=True, PageBreaks:=False, SummaryBelowData:=True)
            MyXl.Application.Visible = True
        End If
        MyXl.Application.Visible = False
        ' Keeps normal flow out of the errori block.
        Exit Sub

errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Writes the report title block: project short title in A1, budget and report periods in A2,
    ''' currency in A3, after setting the whole sheet's font.
    ''' </summary>
    Private Sub Intesta(ByRef DCInterim As Integer, ByRef DataAvvio As Date, ByRef DataClose As Date, ByRef DataInizio As Date, ByRef DataFine As Date, ByRef C_periodo As Short, ByRef N_revisione As Integer, ByRef DcValuta As String, ByRef DateArray() As Date)

        On Error Resume Next
        ' Selecting all cells makes the font settings below apply to the whole sheet; the second
        ' block also sets size 8. On Error Resume Next silently skips any failing step.
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        With MyXl.Application.Selection.Font
            .Name = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        Dim Colore As Integer = 1
        ' Riga and Colore serve as the row and column index of each header cell.
        Dim Riga As Double = 1
        ' Looks up the project's Titolobreve in progetti by Id_Progetto.
        MyXl.Application.Cells(Riga, Colore).Value = CaricaValore("progetti", "Titolobreve", "id", Id_Progetto)
        Colore = 1
        Riga = 2
        ' The dates are turned into text by implicit conversion, so their format follows the
        ' current culture.
        MyXl.Application.Cells(Riga, Colore).Value = "Budget from  " & DataAvvio & " to " & DataClose & " Report from  " & DataInizio & " to " & DataFine
        Colore = 1
        Riga = 3
        MyXl.Application.Cells(Riga, Colore).Value = "Currency " & DcValuta
    End Sub
    ''' <summary>
    ''' Puts thin continuous borders around and inside the current selection on the
    ''' BudgetAndExpenditures sheet and clears both diagonals, so a multi-cell selection gets a full
    ''' grid.
    ''' </summary>
    Private Sub FormattaRiga(ByRef r As Double, ByRef Colonne As Integer)

        On Error GoTo errori
        Dim MySheet As String = "BudgetAndExpenditures"
        FocusSheet(MySheet)
        If F_Pari(r) = True Then
        End If
        With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlDiagonalDown)
            .LineStyle = Microsoft.Office.Interop.Excel.Constants.xlNone
        End With
        With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlDiagonalUp)
            .LineStyle = Microsoft.Office.Interop.Excel.Constants.xlNone
        End With
        With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft)
            .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
            .ColorIndex = 0
            .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
        End With
        With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop)
            .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
            .ColorIndex = 0
            .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
        End With
        With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom)
            .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
            .ColorIndex = 0
            .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
        End With
        With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight)
            .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
            .ColorIndex = 0
            .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
        End With
        With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideVertical)
            .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
            .ColorIndex = 0
            .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
        End With
        With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideHorizontal)
            .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
            .ColorIndex = 0
            .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
        End With

        Exit Sub
' Shows the error and carries on with the next statement, so one failed border setting does not
' stop the rest.
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Module
