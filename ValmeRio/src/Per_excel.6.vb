' Builds a project accounting workbook from the database. Crea_Excel reads the project record and
' opens the temp workbook. It fills BudgetItems with per-account budget and spending plus a
' currency list, and writes per-currency transfer totals on the Input sheet. It then formats
' ContabilitaProgetto, calls Crea_Excel2b and saves under a name derived from txtFile. Work passes
' through module-level objects (cn, MyXl, xlSheet, rrcd1, TblInput, NomeTabExc), so GetExcel must
' run before any sheet work, and rs is reused first for the project lookup and then for the
' currency list.
Imports Excel = Microsoft.Office.Interop.Excel

Partial Module Per_excel

    ''' <summary>
    ''' C_Progetto is the project id used in every query. If no progetti row matches, the
    ''' data-filling block is skipped, but the final formatting, Crea_Excel2b and the save still
    ''' run.
    ''' </summary>
    Public Sub Crea_Excel(ByRef txtFile As String, ByRef C_Progetto As Double)

        Dim i As Short, j As Short

        Dim rs As New ADODB.Recordset, sede As Short
        Dim nomefile As String
        Dim titolo As String
        Dim titolobreve As String
        titolo = ""
        titolobreve = ""

        Dim Valoreinsede As Double
        Dim ritorno As String

        ' Reads the project row. Besides the local short title, it sets the shared C_Valuta and
        ' Nome_tabella as a side effect.
        rs.Open("Select * from progetti where id = " & C_Progetto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If Not rs.EOF Then
            With rs
                .MoveFirst()
                sede = rs.Fields("idsede").Value
                titolobreve = rs.Fields("titolobreve").Value
                C_Valuta = .Fields("IdValutaReport").Value
                Nome_tabella = rs.Fields("Description").Value
            End With
            rs.Close()

            nomefile = NomeFolderTemp & "\contabilitaprogetto.xlsx"

            GetExcel(nomefile)
            MyXl.Application.Visible = True
            FocusSheet("BudgetItems")
            ' Selecting every cell and then activating A1 keeps the whole sheet selected, so the
            ' Selection.Font blocks apply to the entire sheet; the same pattern recurs for each
            ' sheet below.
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
            ' Repeats the first block and adds the size, leaving every cell at Times New Roman 8.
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
            NomeTabExc = "BudgetItems"
            MyXl.Application.Cells.Item(4, 6).Value = "Progetto "
            MyXl.Application.Cells.Item(5, 5).Value = titolobreve
            ' Writes the header row A2:D2, whose four labels line up with the four columns the
            ' account query exports starting at A3.
            For i = 2 To 2
                For j = 1 To 4
                    Select Case j
                        Case 1
                            MyXl.Application.Cells.Item(i, j).Value = "Budget Item "
                        Case 2
                            MyXl.Application.Cells.Item(i, j).Value = "Descrizione "

                        Case 3
                            MyXl.Application.Cells.Item(i, j).Value = "Budget - Ultima Rev. "
                        Case 4
                            MyXl.Application.Cells.Item(i, j).Value = " Speso"
                    End Select
                Next

            Next

            ' Scrivo il foglio con i dati delle conversioni

            TblInput = "SELECT  "
            TblInput += " Conti.ContoReport, "
            TblInput += " conti.nomeconto ,"
            ' Budget is the first budget plus revisions. The spent column is a correlated subquery
            ' summing DareRendiconto minus Avererendiconto over the account's partitadoppia rows,
            ' e.g. 500 and 120 give 380; an account with no such rows yields NULL.
            TblInput += " (conti.FirstBudget+Conti.Revisions) as Budget,"
            TblInput += " (SELECT  Sum(DareRendiconto-Avererendiconto) AS BudgetRealizzato"
            TblInput += " FROM partitadoppia "
            TblInput += " where partitadoppia.IDConto = Conti.IDConto  )  "
            TblInput += " FROM Conti "
            ' Accounts of project 10000001 are included alongside the current project's.
            TblInput += " WHERE IdProgetto = 10000001 or idprogetto =" & C_Progetto
            TblInput += " ORDER BY  conti.ContoReport"


            ' Fills missing descrizione from nomeconto before the export; the update covers the
            ' whole conti table, not only this project's accounts.
            EseguiSqlComm("update conti set descrizione = nomeconto where descrizione is null")
            ' ExportRsetInXls gets the query text and anchor cell A3, just below the header row.
            ExportRsetInXls("A3", TblInput)
            i = 0

            'scrivo il foglio delle valute 

            Valoreinsede = F_SedeProgetto(C_Progetto)
            ' The currency query string is built from the seat value F_SedeProgetto returns for
            ' the project.
            TblInput = StringaCaricaValute(Valoreinsede)
            ' From here, any runtime error jumps to L1, whose Resume Next continues after the
            ' failing statement, so a failing currency step does not stop the workbook from being
            ' finished.
            On Error GoTo L1
            MyXl.Application.Cells.Item(6, 6).Value = "Currencies :"
            rs.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            MyXl.Application.Visible = True
            MyXl.Application.Cells.Select()

            xlSheet.Range("F9").Activate()


            ' Dumps the whole currency recordset at F9. The copy leaves the cursor at EOF, which
            ' is why MoveFirst is called before looping over the same rows again.
            xlSheet.Range("F9").CopyFromRecordset(rs)


            j = 6
            'stampo i dati dalla tabella di contabilita

            FocusSheet("Input")

            ' The transfer totals below go to whichever sheet is active after this switch, the
            ' Input sheet.
            NomeTabExc = "Input"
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
            With rs
                .MoveFirst()

                If .RecordCount > 0 Then
                    Dim Numerovalute As Short
                    ' RecordCount from the keyset cursor sets the loop count, and each pass
                    ' advances rs with MoveNext at its end.
                    Numerovalute = .RecordCount
                    'leggo tutte le date

                    For i = 1 To Numerovalute
                        TblInput = "SELECT "
                        TblInput = TblInput & "  ValutaCaricata,idprogetto, "
                        TblInput = TblInput & "  max(IdDate), "
                        TblInput = TblInput & "  sum(GrossBirr) AS Valuta, "
                        TblInput = TblInput & "  sum(NetTransferred) AS Euro "
                        TblInput = TblInput & " FROM  "
                        TblInput = TblInput & " Transfershq"
                        TblInput = TblInput & " GROUP BY  "
                        TblInput = TblInput & "  ValutaCaricata,idprogetto "
                        TblInput = TblInput & " having "
                        ' HAVING limits the grouped Transfershq sums to the current currency id
                        ' and project, so each query returns at most one row.
                        TblInput = TblInput & "(ValutaCaricata = " & .Fields("id").Value & ") "

                        TblInput = TblInput & " and "

                        TblInput = TblInput & " idprogetto = " & C_Progetto

                        rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                        If Not rrcd1.EOF Then
                            j = 6
                            ' The row is i + 15, so the first currency lands on row 16 and the
                            ' third on row 18. Column F holds the GrossBirr total and G the
                            ' NetTransferred total, both as text with two decimals.
                            MyXl.Application.Cells.Item(i + 15, j).Value = FormatNumber(rrcd1.Fields("Valuta").Value, 2)
                            j = 7
                            MyXl.Application.Cells.Item(i + 15, j).Value = FormatNumber(rrcd1.Fields("Euro").Value, 2)
                        End If

                        ' Closed on every pass so rrcd1 can be reopened with the next currency's
                        ' query.
                        rrcd1.Close()
                        .MoveNext()
                    Next
                    .Close()
                End If
            End With

            i = 0
        End If

        ' Runs whether or not the project was found.
        Close_rrcd()
        FocusSheet("Budgetitems")
        NomeTabExc = "ContabilitaProgetto"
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
        ' Setting ColumnWidth through one cell resizes its whole column, so C becomes 30 wide, D
        ' 25, and E and F 12.
        MyXl.Application.Cells.Item(1, 3).ColumnWidth = 30
        MyXl.Application.Cells.Item(1, 4).ColumnWidth = 25
        MyXl.Application.Cells.Item(1, 5).ColumnWidth = 12
        MyXl.Application.Cells.Item(1, 6).ColumnWidth = 12
        MyXl.Application.Cells.Item(1, 1).Value = "Progetto " & titolobreve
        j = 0
        ' From here errors are skipped statement by statement instead of jumping to L1.
        On Error Resume Next
        j = 8
        FocusSheet("ContabilitaProgetto")
        NomeTabExc = "ContabilitaProgetto"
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
        On Error Resume Next
        Close_rrcd()
        ' Crea_Excel2b runs after the sheets above are filled and before the workbook is hidden
        ' and saved.
        Crea_Excel2b()
        MyXl.Application.Visible = False
        ' Appending an empty string turns a Nothing result from Controlla_stringa into an empty
        ' string before SalvaXls uses it as the save name.
        ritorno = Controlla_stringa(txtFile) & ""
        SalvaXls(ritorno)
        ' Exit Sub keeps normal flow from falling into L1, where Resume Next without an active
        ' error would itself raise an error.
        Exit Sub
' Error handler target that resumes at the statement after the one that failed.
L1:
        Resume Next

    End Sub
End Module
