' Builds the BudgetFip worksheet of the budget report. It assembles one SQL aggregate query over
' the table named in NomeTabellaBudget joined to conti, writes the title and date rows, exports
' the query result from A8 and adds per-category subtotals. The query's column order must stay
' aligned with the titles written in row 7 and with the column numbers passed to Subtotal:
' category, account, description, base budget, cumulative revision, revised budget, interim
' budget/expense pairs, not-eligible amount. Most of the state is module-level (TblInput, Col,
' rrcd30, MyXl, xlSheet, N_RigheRset), so the connection cn and the Excel instance must exist
' before the call.
Imports ADODB
Imports System.Data.SqlClient
Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices

Partial Module FunzioniXlsBudget
    ''' <summary>
    ''' Stringa receives the address of the subtotalled range. N_revisione picks how many revisions
    ''' are summed. N_Interim is the number of interim periods with data; the slots above it, up to
    ''' 12, are padded. DateArray supplies the dates written in row 6. Any runtime error jumps to
    ''' L0.
    ''' </summary>
    Public Sub Crea_Excel_BudgetReportFip(ByRef Stringa As String, ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date)

        'DateArray contiene: 0-12 i 12 interim period  -  13 rev1  -  14 rev2  -  15 rev3  -  16 rev4  -  17 rev5  18 rev6
        On Error GoTo L0
        ' Shared counters are reset so that a previous report run does not leave row or column
        ' positions behind.
        Riga_InizioA = 0
        ContaLivelli = 0
        Rig = 0
        Col = 0

        TblInput = "SELECT "
        TblInput = TblInput & "conti.Category, "
        TblInput = TblInput & NomeTabellaBudget & ".ContoReport, " & NomeTabellaBudget & ".NomeConto, "
        ' The base budget comes from BudgetApproved when Id_Valuta is 1001 or IsNt reports it
        ' unset, otherwise from BudgetProposal. Either way it is aliased BudgetApproved, so its
        ' column position does not change.
        If Id_Valuta = 1001 Or IsNt(Id_Valuta) Then
            TblInput = TblInput & "sum(" & NomeTabellaBudget & ".BudgetApproved) As BudgetApproved "
        Else
            'Passo alla valuta del progetto
            TblInput = TblInput & "sum(" & NomeTabellaBudget & ".BudgetProposal) as BudgetApproved "
        End If
        ' When the selected currency matches the project's report currency, figures are taken as
        ' stored. Revision is the running sum of Revision1 up to RevisionN, and budgetrevised is
        ' BudgetRevisedN; for example, N_revisione = 3 gives Revision1+Revision2+Revision3 and
        ' BudgetRevised3.
        If Id_Valuta = F_ValutaReport(Id_Progetto) Then
            Select Case N_revisione
                Case 1
                    TblInput = TblInput & ", sum(" & NomeTabellaBudget & ".Revision1) As revision,"
                    TblInput = TblInput & " sum(" & NomeTabellaBudget & ".BudgetRevised1) As budgetrevised  "
                Case 2
                    TblInput = TblInput & ", (sum(" & NomeTabellaBudget & ".Revision1) "
                    TblInput = TblInput & "+sum(" & NomeTabellaBudget & ".Revision2)) As revision,"
                    TblInput = TblInput & "sum(" & NomeTabellaBudget & ".BudgetRevised2) as budgetrevised  "
                Case 3
                    TblInput = TblInput & ", (sum(" & NomeTabellaBudget & ".Revision1) "
                    TblInput = TblInput & "+sum(" & NomeTabellaBudget & ".Revision2)"
                    TblInput = TblInput & "+sum(" & NomeTabellaBudget & ".Revision3)) As revision,"
                    TblInput = TblInput & "sum(" & NomeTabellaBudget & ".BudgetRevised3) As budgetrevised  "
                Case 4
                    TblInput = TblInput & ", (sum(" & NomeTabellaBudget & ".Revision1) "
                    TblInput = TblInput & "+sum(" & NomeTabellaBudget & ".Revision2)"
                    TblInput = TblInput & "+sum(" & NomeTabellaBudget & ".Revision3)"
                    TblInput = TblInput & "+ sum(" & NomeTabellaBudget & ".Revision4)) As revision,"
                    TblInput = TblInput & "sum(" & NomeTabellaBudget & ".BudgetRevised4) as budgetrevised  "
                Case 5
                    TblInput = TblInput & ", (sum(" & NomeTabellaBudget & ".Revision1) "
                    TblInput = TblInput & "+sum(" & NomeTabellaBudget & ".Revision2)"
                    TblInput = TblInput & "+sum(" & NomeTabellaBudget & ".Revision3)"
                    TblInput = TblInput & "+ sum(" & NomeTabellaBudget & ".Revision4)"
                    TblInput = TblInput & "+ sum(" & NomeTabellaBudget & ".Revision5)) As revision,"
                    TblInput = TblInput & "sum(" & NomeTabellaBudget & ".BudgetRevised5) as budgetrevised  "
                ' Any N_revisione outside 1 to 5, including 0, yields a zero revision and repeats
                ' the base budget as the revised budget, keeping the column count unchanged.
                Case Else
                    TblInput = TblInput & ", 0 As revision,"
                    If Id_Valuta = 1001 Or IsNt(Id_Valuta) Then
                        TblInput = TblInput & "sum(" & NomeTabellaBudget & ".BudgetApproved) "
                    Else
                        TblInput = TblInput & "sum(" & NomeTabellaBudget & ".BudgetProposal)  "
                    End If
                    TblInput = TblInput & " as budgetrevised  "
            End Select
        Else
            'Dati espressi in tasso di combio diverso
            If Id_Valuta = 1001 Or IsNt(Id_Valuta) Then
                ' Here the stored figures are converted with the project's budget rate. The rate
                ' is truncated to six decimals as an integer literal, and the SQL divides by it
                ' and multiplies back by 1000000. With a rate of 1.2345678 the literal is 1234567,
                ' so 500 becomes 500 / 1234567 * 1000000, about 405.
                Select Case N_revisione
                    Case 1
                        TblInput = TblInput & ", sum(" & NomeTabellaBudget & ".Revision1 / " & Int(F_TassoBudget(Id_Progetto) * 1000000) & "*1000000) As revision,"
                        TblInput = TblInput & " sum(" & NomeTabellaBudget & ".BudgetRevised1 / " & Int(F_TassoBudget(Id_Progetto) * 1000000) & "*1000000 ) As budgetrevised  "
                    Case 2
                        TblInput = TblInput & ", (sum(" & NomeTabellaBudget & ".Revision1) "
                        TblInput = TblInput & "+sum(" & NomeTabellaBudget & ".Revision2)) / " & Int(F_TassoBudget(Id_Progetto) * 1000000) & "*1000000 As revision,"
                        TblInput = TblInput & "sum(" & NomeTabellaBudget & ".BudgetRevised2 / " & Int(F_TassoBudget(Id_Progetto) * 1000000) & "*1000000) as budgetrevised  "
                    Case 3
                        TblInput = TblInput & ", (sum(" & NomeTabellaBudget & ".Revision1) "
                        TblInput = TblInput & "+sum(" & NomeTabellaBudget & ".Revision2)"
                        TblInput = TblInput & "+sum(" & NomeTabellaBudget & ".Revision3))  / " & Int(F_TassoBudget(Id_Progetto) * 1000000) & "*1000000 as revision,"
                        TblInput = TblInput & "sum(" & NomeTabellaBudget & ".BudgetRevised3 / " & Int(F_TassoBudget(Id_Progetto) * 1000000) & "*1000000) As budgetrevised  "
                    Case 4
                        TblInput = TblInput & ", (sum(" & NomeTabellaBudget & ".Revision1) "
                        TblInput = TblInput & "+sum(" & NomeTabellaBudget & ".Revision2)"
                        TblInput = TblInput & "+sum(" & NomeTabellaBudget & ".Revision3)"
                        TblInput = TblInput & "+ sum(" & NomeTabellaBudget & ".Revision4)) / " & Int(F_TassoBudget(Id_Progetto) * 1000000) & "*1000000 As revision,"
                        TblInput = TblInput & "sum(" & NomeTabellaBudget & ".BudgetRevised4 / " & Int(F_TassoBudget(Id_Progetto) * 1000000) & "*1000000) as budgetrevised  "
                    Case 5
                        TblInput = TblInput & ", (sum(" & NomeTabellaBudget & ".Revision1) "
                        TblInput = TblInput & "+sum(" & NomeTabellaBudget & ".Revision2)"
                        TblInput = TblInput & "+sum(" & NomeTabellaBudget & ".Revision3)"
                        TblInput = TblInput & "+ sum(" & NomeTabellaBudget & ".Revision4)"
                        TblInput = TblInput & "+ sum(" & NomeTabellaBudget & ".Revision5)) / " & Int(F_TassoBudget(Id_Progetto) * 1000000) & "*1000000 As revision,"
                        TblInput = TblInput & "sum(" & NomeTabellaBudget & ".BudgetRevised5 / " & Int(F_TassoBudget(Id_Progetto) * 1000000) & "*1000000) as budgetrevised  "
                    Case Else
                        TblInput = TblInput & ", 0 As revision,"
                        If Id_Valuta = 1001 Or IsNt(Id_Valuta) Then
                            TblInput = TblInput & "sum(" & NomeTabellaBudget & ".BudgetApproved) "
                        Else
                            TblInput = TblInput & "sum(" & NomeTabellaBudget & ".BudgetProposal)  "
                        End If
                        TblInput = TblInput & " as budgetrevised  "
                End Select
            Else
                ' For any other currency no conversion is done, and revisions are reported as zero
                ' next to the base budget.
                TblInput = TblInput & ", 0 As revision,"
                If Id_Valuta = 1001 Or IsNt(Id_Valuta) Then
                    TblInput = TblInput & "sum(" & NomeTabellaBudget & ".BudgetApproved) "
                Else
                    TblInput = TblInput & "sum(" & NomeTabellaBudget & ".BudgetProposal)  "
                End If
                TblInput = TblInput & " as budgetrevised  "
            End If
        End If



        ' F_EstraiInterim appends the interim columns for the periods in use, built from DateArray
        ' and the report date DataRep.
        TblInput = TblInput & F_EstraiInterim(N_Interim, DateArray, NomeTabellaBudget, DataRep)

        'NB devo sempre avere i 13 interim - Metto zero per gli altri
        For i = N_Interim + 1 To 12
            ' Each period from N_Interim + 1 to 12 adds a zero budget and a zero expense column,
            ' matching the twelve budget/expense title pairs written below. For example, N_Interim
            ' = 5 adds seven pairs of zeros.
            TblInput = TblInput & ",0,0"
        Next
        ' The not-eligible amount is the last selected column, so it lands after the interim
        ' pairs.
        TblInput = TblInput & "," & EstraNonEleggibile(Id_Progetto, NomeTabellaBudget, DataRep) & " as NonEleggibile"
        TblInput = TblInput & " FROM "
        TblInput = TblInput & NomeTabellaBudget
        TblInput = TblInput & " INNER JOIN conti ON "
        TblInput = TblInput & NomeTabellaBudget & ".idconto = conti.idconto"
        TblInput = TblInput & " where "
        TblInput = TblInput & " not right(conti.idchiave,2)  = '.0'  "
        'Escludo le key con il .0 codice Generico
        TblInput = TblInput & " GROUP BY "
        ' Grouping on idConto as well as the displayed columns keeps one row per account, even
        ' when two accounts share the same ContoReport and NomeConto.
        TblInput = TblInput & NomeTabellaBudget & ".idConto, "
        TblInput = TblInput & "conti.Category, "
        TblInput = TblInput & NomeTabellaBudget & ".ContoReport, "
        TblInput = TblInput & NomeTabellaBudget & ".NomeConto "
        TblInput = TblInput & " ORDER BY "
        ' Rows are sorted by Category, then by ContoReport. Subtotal starts a new group at every
        ' change in column A, so a category is only totalled once if its accounts are adjacent in
        ' this order.
        TblInput = TblInput & "conti.Category, " & NomeTabellaBudget & ".ContoReport "


        rrcd30 = New ADODB.Recordset
        MyXl.Application.Visible = True

        FocusSheet("BudgetFip")

        ' Selecting all cells applies the Times New Roman, size 8 formatting to the whole sheet
        ' before any data is written.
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
        ContaLivelli = 0
        N = 0


        On Error GoTo L0
        ' The recordset is opened on the shared connection cn with a client-side keyset cursor. A
        ' malformed query raises here and is handled at L0.
        With rrcd30
            .ActiveConnection = cn
            .CursorType = CursorTypeEnum.adOpenKeyset
            .LockType = LockTypeEnum.adLockPessimistic
            .CursorLocation = CursorLocationEnum.adUseClient
            .Open(TblInput)
        End With

        Intesta_Progetto(DateArray, 0)

        'Intesta *****************************************
        Col = 0
        ' Titles go in row 7 and dates in row 6, in exactly the order of the SELECT list, because
        ' the data is pasted from A8 by position, not by column name.
        Col = Col + 1

        MyXl.Application.Cells(7, Col).Font.Bold = True
        MyXl.Application.Cells(7, Col).Value = "Group"
        Col = Col + 1

        MyXl.Application.Cells(7, Col).Font.Bold = True
        MyXl.Application.Cells(7, Col).Value = "Budget Item"

        Col = Col + 1
        MyXl.Application.Cells(7, Col).Value = "Description "

        Col = Col + 1
        MyXl.Application.Cells(7, Col).Value = "First Budget Approved "
        ' DateArray(17) is shown above the first approved budget.
        MyXl.Application.Cells(6, Col).Value = DateArray(17)

        ' Colonne1 and arrayColonne(0) are kept in module-level variables; arrayColonne(0) ends up
        ' as 6, the Last Budget Revised column.
        Colonne1 = 3
        'Revisione
        Col = Col + 1
        MyXl.Application.Cells(7, Col).Value = " Revision "

        Col = Col + 1
        MyXl.Application.Cells(7, Col).Value = "Last Budget Revised "

        ' With N_revisione = 2 the date shown is DateArray(13).
        MyXl.Application.Cells(6, Col).Value = DateArray(11 + N_revisione) '11 perchè la prima data è a 12
        'estraggo la revised fino alla revision
        arrayColonne(0) = Col

        'N_interim varia
        For N = 0 To N_Interim - 1
            ' Each interim period takes two adjacent columns, Budget then Expenses, both dated
            ' DateArray(N). The first pair starts at column 7 (G).
            Col = Col + 1
            MyXl.Application.Cells(7, Col).Font.Bold = True
            MyXl.Application.Cells(7, Col).Value = " Budget "
            MyXl.Application.Cells(6, Col).Value = DateArray(N)
            MyXl.Application.Cells(6, Col).Font.Bold = True



            Col = Col + 1
            MyXl.Application.Cells(7, Col).Value = " Expenses "
            MyXl.Application.Cells(7, Col).Font.Bold = True
            MyXl.Application.Cells(6, Col).Value = DateArray(N)
            MyXl.Application.Cells(6, Col).Font.Bold = True

        Next

        'gli altri li scrivo vuoti per N/E
        For N = N_Interim + 1 To 12
            ' Periods beyond N_Interim get the same two titles, with NE instead of a date. The
            ' first loop covers N_Interim periods and this one covers 12 - N_Interim, so for
            ' N_Interim from 0 to 12 there are 12 pairs, in columns G to AD.
            Col = Col + 1
            MyXl.Application.Cells(7, Col).Font.Bold = True
            MyXl.Application.Cells(7, Col).Value = " Budget "
            MyXl.Application.Cells(6, Col).Value = "NE"
            MyXl.Application.Cells(6, Col).Font.Bold = True



            Col = Col + 1
            MyXl.Application.Cells(7, Col).Value = " Expenses "
            MyXl.Application.Cells(7, Col).Font.Bold = True
            MyXl.Application.Cells(6, Col).Value = "NE"
            MyXl.Application.Cells(6, Col).Font.Bold = True


        Next

        ' Column 31 (AE) holds the not-eligible amount.
        Col = Col + 1
        MyXl.Application.Cells(7, Col).Value = "Not Eligible"
        MyXl.Application.Cells(7, Col).Font.Bold = True


        ' The recordset is closed before ExportRsetInXls, which receives the query text and the
        ' start cell A8 rather than the open recordset.
        rrcd30.Close()
        ExportRsetInXls("A8", TblInput)
        MyXl.Application.Visible = True
        MyXl.Application.Cells(1, 1).select()

        ' When IsNt reports N_RigheRset as unset, the sheet keeps the exported data without
        ' subtotals.
        If IsNt(N_RigheRset) Then
        Else
            ' The range starts at title row 7 so that Subtotal treats those titles as headers.
            ' With 40 rows, Stringa becomes A7:AG48, and the caller receives this value through
            ' ByRef.
            Stringa = "A7:AG" & (N_RigheRset + 8)
            MyXl.Application.Range(Stringa).Select()

            ' TotalList holds columns 5 to 31, that is E (Revision) through AE (Not Eligible);
            ' these are summed at each change of category.
            Dim Array(26) As Integer
            Array(0) = 5
            Array(1) = 6
            Array(2) = 7
            Array(3) = 8
            Array(4) = 9
            Array(5) = 10
            Array(6) = 11
            Array(7) = 12
            Array(8) = 13
            Array(9) = 14
            Array(10) = 15
            Array(11) = 16
            Array(12) = 17
            Array(13) = 18
            Array(14) = 19
            Array(15) = 20
            Array(16) = 21
            Array(17) = 22
            Array(18) = 23
            Array(19) = 24
            Array(20) = 25
            Array(21) = 26
            Array(22) = 27
            Array(23) = 28
            Array(24) = 29
            Array(25) = 30
            Array(26) = 31

            ' GroupBy:=1 groups on column A (Category). Replace:=True drops any earlier subtotals
            ' on the range, and SummaryBelowData places each total under its group.
            MyXl.Application.Selection.Subtotal(GroupBy:=1, Function:=XlConsolidationFunction.xlSum, TotalList:=Array, Replace:=True, PageBreaks:=False, SummaryBelowData:=True)

        End If

        MyXl.Application.Visible = True

        Exit Sub
L0:
        MsgBox(Err.Description)
        ' The state is tested as a bit mask, so Close runs only if the recordset is still open. An
        ' error raised before Open, or after the normal close, skips it.
        If (rrcd30.State And ObjectStateEnum.adStateOpen) <> 0 Then rrcd30.Close()
        Exit Sub


    End Sub

End Module
