' Builds a budget-versus-expenditure report on the BudgetAndExpenditures worksheet of the running
' Excel instance, reading the project database through ADO. EsportaStTemplateBudget writes the
' sheet header through Intesta and a bold column header on row 4. It then runs one grouped query
' over the budget table named by Nome_tabella and writes one row per account, with a bold subtotal
' row each time the account category changes and a grand total row at the end. For each account
' row it runs two more queries on the ledger table NomeContabilità to fill the two expense-range
' columns; unspent, percentage and total cells are written as relative R1C1 formulas. Row and
' column cursors (Rig, Col, Ico), the SQL text, and the subtotal row list arrayrigheD with its
' counter rrD are shared module state, and the routine resets Rig, Col, Ico and rrD when it
' finishes.
Imports Microsoft.Office.Interop



Imports Microsoft.Office.Interop.Excel

Imports ADODB


Partial Module FunzioniXlsBudget
    ''' <summary>
    ''' C_periodo sets how many period columns appear, labelled by DateArray(1) to
    ''' DateArray(C_periodo). N_revisione picks how many revision columns are summed. Option5 makes
    ''' the column 6 query filter on DataReport instead of datatransazione. DCInterim and DcValuta
    ''' are only passed on to Intesta. The layout is fixed: 1 Item, 2 Description, 3 first budget, 4
    ''' revisions, 5 budget eligible, 6 and 7 the two expense ranges, then the periods, Not
    ''' Eligible, Un-Spent, % Total Spent and % Interim, which makes C_periodo + 11 columns in all.
    ''' </summary>
    Public Sub EsportaStTemplateBudget(ByRef DCInterim As Integer, ByRef DataAvvio As Date, ByRef DataClose As Date, ByRef DataInizio As Date, ByRef DataFine As Date, ByRef C_periodo As Short, ByRef N_revisione As Integer, ByRef DcValuta As String, ByRef Nome_tabella As String, ByRef Option5 As Boolean, ByRef DateArray() As Date)
        ' Category of the rows written since the last subtotal; it is compared with each record's
        ' category to decide where a subtotal row goes.
        Dim i As String
        ' First worksheet row of the current category; subtotal formulas sum from this row down to
        ' the row just above them.
        Dim Ico As Long
        Dim Data1 As Date

        Azzera()
        MyXl.Application.Visible = True
        ' Every later write goes through MyXl.Application.Cells, which addresses the active sheet,
        ' so BudgetAndExpenditures has to be selected before anything is written.
        MyXl.Application.Worksheets("BudgetAndExpenditures").Select()
        FocusSheet("BudgetAndExpenditures")

        Call Intesta(DCInterim, DataAvvio, DataClose, DataInizio, DataFine, C_periodo, N_revisione, DcValuta, DateArray)
        ' Sets the shared NomeTabella; the queries below use the Nome_tabella parameter instead.
        NomeTabella = NomeTabellaBudget
        'scrivo sql
        sql = "SELECT   " & Nome_tabella & ".IDConto"
        sql = sql & vbCrLf & ",  conti.category, "
        sql = sql & Nome_tabella & ".ContoReport, "
        sql = sql & Nome_tabella & ".NomeConto"

        ' Id_Valuta 1001, or any currency other than the project's report currency, reads the
        ' approved budget; only the report currency reads BudgetProposal.
        If Id_Valuta = 1001 Then
            sql = sql & vbCrLf & ", Sum( " & Nome_tabella & ".BudgetApproved) AS BudgetPrevisto "
        ElseIf Id_Valuta = F_ValutaReport(Id_Progetto) Then
            sql = sql & vbCrLf & ", Sum( " & Nome_tabella & ".BudgetProposal) AS BudgetPrevisto "
        Else
            sql = sql & vbCrLf & ", Sum( " & Nome_tabella & ".BudgetApproved) AS BudgetPrevisto "
        End If

        ' Revisions are cumulative. For N_revisione = 3 the revision column is Revision1 +
        ' Revision2 + Revision3 summed over the account, and the eligible budget is BudgetRevised3
        ' alone.
        Select Case N_revisione
            Case 1
                sql = sql & vbCrLf & ", sum(" & Nome_tabella & ".Revision1) As revision,"
                sql = sql & vbCrLf & " sum(" & Nome_tabella & ".BudgetRevised1) As budgetrevised  "
            Case 2
                sql = sql & vbCrLf & ", (sum(" & Nome_tabella & ".Revision1) "
                sql = sql & vbCrLf & "+sum(" & Nome_tabella & ".Revision2)) As revision,"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised2) as budgetrevised  "
            Case 3
                sql = sql & vbCrLf & ", (sum(" & Nome_tabella & ".Revision1) "
                sql = sql & vbCrLf & "+sum(" & Nome_tabella & ".Revision2)"
                sql = sql & vbCrLf & "+sum(" & Nome_tabella & ".Revision3)) As revision,"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised3) As budgetrevised  "
            Case 4
                sql = sql & vbCrLf & ", (sum(" & Nome_tabella & ".Revision1) "
                sql = sql & vbCrLf & "+sum(" & Nome_tabella & ".Revision2)"
                sql = sql & vbCrLf & "+sum(" & Nome_tabella & ".Revision3)"
                sql = sql & vbCrLf & "+ sum(" & Nome_tabella & ".Revision4)) As revision,"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised4) as budgetrevised  "
            Case 5
                sql = sql & vbCrLf & ", (sum(" & Nome_tabella & ".Revision1) "
                sql = sql & vbCrLf & "+sum(" & Nome_tabella & ".Revision2)"
                sql = sql & vbCrLf & "+sum(" & Nome_tabella & ".Revision3)"
                sql = sql & vbCrLf & "+ sum(" & Nome_tabella & ".Revision4)"
                sql = sql & vbCrLf & "+ sum(" & Nome_tabella & ".Revision5)) As revision,"
                sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetRevised5) as budgetrevised  "
            ' Any other N_revisione, 0 included, counts no revision and takes the eligible budget
            ' from the same original budget column as BudgetPrevisto above.
            Case Else
                sql = sql & vbCrLf & ", 0 As revision,"
                If Id_Valuta = 1001 Or IsNt(Id_Valuta) Then
                    sql = sql & vbCrLf & "sum(" & Nome_tabella & ".BudgetApproved) As budgetrevised"
                ElseIf Id_Valuta = F_ValutaReport(Id_Progetto) Then
                    sql = sql & vbCrLf & " Sum( " & Nome_tabella & ".BudgetProposal) AS BudgetRevised "
                Else
                    sql = sql & vbCrLf & " sum(" & Nome_tabella & ".BudgetApproved) as budgetrevised "
                End If
        End Select
        ' The appended expense fragment follows budgetrevised with no comma of its own, so it has
        ' to begin with one. The row loop below reads Spese1 to Spese12 and NonEleggibile from
        ' this result.
        sql = sql & F_EstraiSpesoInterim(C_periodo, DateArray, Option5, Nome_tabella, DataFine)
        'Estraggo non Eleggibile
        sql = sql & vbCrLf & "," & EstraNonEleggibile(Id_Progetto, Nome_tabella, Option5) & " as NonEleggibile"
        'chiudo sql

        sql = sql & vbCrLf & " FROM " & Nome_tabella & "  "

        ' LEFT JOIN keeps budget accounts that have no conti row; their category comes back Null,
        ' which & "" turns into an empty string when read.
        sql = sql & vbCrLf & " left join conti on conti.idconto=" & Nome_tabella & ".idconto "

        ' Report codes ending in .0 or .00 are left out. For example, 5.0 and 5.00 are skipped,
        ' while 5.01 and 5.10 are kept.
        sql = sql & vbCrLf & " where " & Nome_tabella & ".contoreport not like '%.0' "
        sql = sql & vbCrLf & " and " & Nome_tabella & ".contoreport not like '%.00' "

        ' Grouping by account and category merges every budget line of one account into a single
        ' row.
        sql = sql & vbCrLf & " GROUP BY  " & Nome_tabella & ".IDConto, " & Nome_tabella & ".ContoReport, " & Nome_tabella & ".NomeConto,"

        sql = sql & vbCrLf & " conti.category "

        ' Rows come in ContoReport order and subtotals go where the category changes, so a
        ' category gets a single subtotal only if its accounts are contiguous in that order.
        sql = sql & vbCrLf & " ORDER BY  " & Nome_tabella & ".ContoReport"

        Col = 1

        ' Header row 4; data rows start on row 5.
        Rig = 4
        MyXl.Application.Cells(Rig, Col).Value = "Item"
        MyXl.Application.Cells(Rig, Col).Font.Bold = True

        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = "Description"
        MyXl.Application.Cells(Rig, Col).Font.Bold = True

        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = "First Budget Approved"
        MyXl.Application.Cells(Rig, Col).Font.Bold = True

        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = "Revisions"
        MyXl.Application.Cells(Rig, Col).Font.Bold = True

        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = "Budget eligible"
        MyXl.Application.Cells(Rig, Col).Font.Bold = True

        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Select()
        ' Column 6 holds each account's ledger movement between DataInizio and DataFine; % Interim
        ' divides it by the eligible budget.
        MyXl.Application.Cells(Rig, Col).Value = "Expenses between " & CDate(DataInizio) & " and " & CDate(DataFine)
        MyXl.Application.Cells(Rig, Col).Font.Bold = True
        '
        ' totale spese
        '
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Select()
        ' Column 7 holds movement dated by DataReport between DataAvvio and DataClose.
        MyXl.Application.Cells(Rig, Col).Value = "Eligible exp. between " & CDate(DataAvvio) & " and " & CDate(DataClose)
        MyXl.Application.Cells(Rig, Col).Font.Bold = True
        '
        ' spese rendicontate
        '
        For N = 0 To C_periodo - 1
            Col = Col + 1
            ' Period headers start at DateArray(1), so DateArray needs at least C_periodo + 1
            ' elements.
            MyXl.Application.Cells(Rig, Col).Value = CDate(DateArray(N + 1))
            MyXl.Application.Cells(Rig, Col).Font.Bold = True
        Next N

        '
        ' Non Eleggibile
        '
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = "Not Eligible"
        MyXl.Application.Cells(Rig, Col).Font.Bold = True
        '
        ' Unspent
        '
        Col = Col + 1
        ' Un-Spent, % Total Spent and % Interim are filled with formulas on every row, never with
        ' values from the query.
        MyXl.Application.Cells(Rig, Col).Value = "Un-Spent"
        MyXl.Application.Cells(Rig, Col).Font.Bold = True

        '
        ' % Speso Sul Totale
        '
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = "% Total Spent"
        MyXl.Application.Cells(Rig, Col).Font.Bold = True
        '
        'interim
        '
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = "% Interim"
        MyXl.Application.Cells(Rig, Col).Font.Bold = True

        Dim prg As Long
        Dim j As Long
        i = ""
        Ico = 0
        prg = 0
        Dim rg1 As Long

        Stringa = ""
        ' The first category starts on the row right under the header.
        Ico = Rig + 1
        Close_rrcd()

        On Error GoTo L0
L0:

        ' Keyset cursor over the whole grouped query; each record's fields are read by name.
        rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic) 'Adopenkeyset lenta però pu?vedere recordset
        On Error GoTo L1
        ' Each pass writes one account row, preceded by a category subtotal row when the category
        ' changes. Rig moves down one row per record and one more per subtotal.
        While rrcd1.EOF = False
            On Error GoTo L1
            Dim IdConto1 As Double
            ' Account id that filters the two ledger queries for this row.
            IdConto1 = rrcd1!idconto
            VariabiliComuni.i = 0
            Col = 0
            Rig = Rig + 1
            ' Formats the row across all C_periodo + 11 report columns before it is filled.
            FormattaRiga(Rig, C_periodo + 11)
            '            mettiamo il giallo sul rigo che mi introduce il total category
            If (IsNt(i) = False) And (i <> rrcd1!category & "") Then
                ' A subtotal row is inserted only when i already holds a category, per IsNt, and
                ' this record's category differs from it.
                prg = Rig - 1
                rg1 = Rig - Ico
                ' rg1 counts the detail rows of the finished category. With Ico = 5 and the
                ' subtotal on row 8, rg1 = 3 and the formula sums rows 5 to 7 of the same column.
                Stringa = "=Somma(R[-" & rg1 & "]C:R[-1]C)"

                ' Records the subtotal row so the grand total can add subtotals instead of detail
                ' rows. Once rrD reaches 100 it stops advancing, and later subtotal rows are
                ' stored in that same slot.
                arrayrigheD(rrD) = Rig

                If rrD < 100 Then
                    rrD = rrD + 1
                End If

                Col = 2
                MyXl.Application.Cells(Rig, Col).Value = "Total " & i
                MyXl.Application.Cells(Rig, Col).Font.Bold = True
                Col = Col + 1
                MyXl.Application.Cells(Rig, Col).Value = Stringa
                MyXl.Application.Cells(Rig, Col).Font.Bold = True
                Col = Col + 1
                MyXl.Application.Cells(Rig, Col).Value = Stringa
                MyXl.Application.Cells(Rig, Col).Font.Bold = True
                Col = Col + 1
                MyXl.Application.Cells(Rig, Col).Value = Stringa
                MyXl.Application.Cells(Rig, Col).Font.Bold = True
                Col = Col + 1
                MyXl.Application.Cells(Rig, Col).Value = Stringa
                MyXl.Application.Cells(Rig, Col).Font.Bold = True
                Col = Col + 1
                MyXl.Application.Cells(Rig, Col).Value = Stringa
                MyXl.Application.Cells(Rig, Col).Font.Bold = True
                ' Period columns and Not Eligible on the subtotal row get the same column sum as
                ' columns 3 to 7.
                For N = 0 To C_periodo - 1

                    Col = Col + 1
                    MyXl.Application.Cells(Rig, Col).Value = Stringa
                    MyXl.Application.Cells(Rig, Col).Font.Bold = True
                Next N
                'non elegibile
                Col = Col + 1
                MyXl.Application.Cells(Rig, Col).Value = Stringa
                MyXl.Application.Cells(Rig, Col).Font.Bold = True
                'unspent

                Stringa = "=RC[-" & (C_periodo + 4) & "]-SUM(RC[-" & (C_periodo + 1) & "]:RC[-2])"
                ' Unspent is the eligible budget minus the period columns. With C_periodo = 3 the
                ' cell is column 12, RC[-7] is column 5, and RC[-4]:RC[-2] are columns 8 to 10.
                Col = Col + 1
                MyXl.Application.Cells(Rig, Col).Select()
                MyXl.Application.Cells(Rig, Col).Font.Bold = True
                MyXl.Application.Cells(Rig, Col).Value = Stringa
                '%speso sul totale
                Stringa = "=Somma(RC[-" & (C_periodo + 2) & "]:RC[-3])/RC[-" & (C_periodo + 5) & "]"
                ' % Total Spent divides the sum of the period columns by the eligible budget. With
                ' C_periodo = 3, column 13 takes columns 8 to 10 over column 5.
                Col = Col + 1
                MyXl.Application.Cells(Rig, Col).Select()
                MyXl.Application.Cells(Rig, Col).Font.Bold = True
                MyXl.Application.Cells(Rig, Col).Value = Stringa
                'interim
                Stringa = "=RC[-" & (C_periodo + 5) & "]/RC[-" & (C_periodo + 6) & "]"
                ' % Interim divides column 6 by column 5. With C_periodo = 3, column 14 uses
                ' RC[-8] and RC[-9].
                Col = Col + 1
                MyXl.Application.Cells(Rig, Col).Select()
                MyXl.Application.Cells(Rig, Col).Font.Bold = True
                MyXl.Application.Cells(Rig, Col).Value = Stringa
                ' The next category begins under the subtotal, so Ico and Rig both move past it
                ' and i takes the new category.
                Ico = Rig + 1
                Rig = Rig + 1
                FormattaRiga(Rig, C_periodo + 11)
                Col = 0
                i = rrcd1!category & ""
            End If
            'descrizione
            If IsNt(i) Then
                ' When i holds no category yet, per IsNt, it takes this record's category as the
                ' one later records are compared with.
                i = rrcd1!category & ""
            End If
            Col = Col + 1
            ' Columns 1 to 5 come straight from the grouped query.
            MyXl.Application.Cells(Rig, Col).Value = rrcd1!ContoReport
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value = rrcd1!nomeconto
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value = rrcd1!BudgetPrevisto
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value = rrcd1!Revision
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value = rrcd1!budgetrevised
            'budget eligible
            MyXl.Application.Cells(Rig, Col).Select()
            ' Value for column 6 is the net Dare minus Avere movement on this account. The date
            ' filter is added only when neither DataInizio nor DataFine is empty per IsNt.
            sql = " SELECT  Sum(DareRendiconto-AvereRendiconto) AS BudgetR"
            sql = sql & vbCrLf & " FROM " & NomeContabilità & " "
            sql = sql & vbCrLf & " where " & NomeContabilità & ".idconto = " & IdConto1

            If Not IsNt(DataFine) And Not IsNt(DataInizio) Then
                ' DateSerial rebuilds the date from year, month and day, dropping any time of day
                ' before StringaData formats it.
                Data1 = DateSerial(Year(DataInizio), Month(DataInizio), Day(DataInizio))

                sql = sql & vbCrLf & " and "
                ' Option5 switches the compared date column from datatransazione to DataReport.
                If Option5 Then
                    sql = sql & NomeContabilità & ".DataReport between "
                Else
                    sql = sql & NomeContabilità & ".datatransazione between  "
                End If
                sql = sql & StringaData(Data1)

                sql = sql & vbCrLf & " and "
                Data1 = DateSerial(Year(DataFine), Month(DataFine), Day(DataFine))
                sql = sql & StringaData(Data1)
            End If
            ' Leaves out every transaction (same NumeroTransazione and idsede) that has any line
            ' on the opening account or either closing account, so those entries never count as
            ' expense.
            sql = sql & vbCrLf & " and  (NOT EXISTS"

            sql = sql & vbCrLf & " (SELECT  NumeroTransazione FROM  " & NomeContabilità & " AS B "

            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " (B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede)"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " B.Idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & " or B.Idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " or B.Idconto = " & Id_contoChiusuraP()

            sql = sql & vbCrLf & ")))  "
            rrcd10.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic) 'Adopenkeyset lenta però pu?vedere recordset
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Select()
            ' A Null sum, when the account has no matching movement, leaves the cell empty.
            If Not IsNt(rrcd10!BudgetR) Then
                MyXl.Application.Cells(Rig, Col).Value = rrcd10!BudgetR
            End If
            rrcd10.Close()

            'spesa eligibile
            sql = " SELECT  Sum(DareRendiconto-AvereRendiconto) AS BudgetEle"
            ' Value for column 7 uses the same sum and the same opening/closing exclusion, but
            ' always filters on DataReport between DataAvvio and DataClose.
            sql = sql & vbCrLf & " FROM " & NomeContabilità & " "
            sql = sql & vbCrLf & " where " & NomeContabilità & ".idconto = " & IdConto1

            If Not IsNt(DataClose) And Not IsNt(DataAvvio) Then
                Data1 = DateSerial(Year(DataAvvio), Month(DataAvvio), Day(DataAvvio))

                sql = sql & vbCrLf & " and "
                sql = sql & vbCrLf & " DataReport between "
                sql = sql & StringaData(Data1)

                sql = sql & vbCrLf & " and "
                Data1 = DateSerial(Year(DataClose), Month(DataClose), Day(DataClose))
                sql = sql & StringaData(Data1)
            End If

            sql = sql & vbCrLf & " and  (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  NumeroTransazione FROM  " & NomeContabilità & " AS B "

            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " (B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
            sql = sql & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede)"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " B.Idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & " or B.Idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " or B.Idconto = " & Id_contoChiusuraP()

            sql = sql & vbCrLf & ")))  "
            rrcd10.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic) 'Adopenkeyset lenta però pu?vedere recordset
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Select()
            ' Unlike column 6, this value is written even when the sum is Null.
            MyXl.Application.Cells(Rig, Col).Value = rrcd10!BudgetEle
            rrcd10.Close()

            ' Period N + 1 is read from field Spese(N + 1). Only 12 fields are mapped, so with
            ' C_periodo above 12 the extra columns get 0.
            For N = 0 To C_periodo - 1
                Dim rs As Double
                rs = 0
                ' Resume Next here means a missing SpeseN field, or a Null that cannot go into a
                ' Double, leaves rs at 0 instead of reaching the L1 message.
                On Error Resume Next
                Select Case N
                    Case 0
                        rs = rrcd1!Spese1  'Spese1
                    Case 1
                        rs = rrcd1!Spese2  'Spese2
                    Case 2
                        rs = rrcd1!Spese3  'Spese3
                    Case 3
                        rs = rrcd1!Spese4  'Spese4
                    Case 4
                        rs = rrcd1!Spese5  'Spese5
                    Case 5
                        rs = rrcd1!Spese6  'Spese6
                    Case 6
                        rs = rrcd1!Spese7  'Spese7
                    Case 7
                        rs = rrcd1!Spese8  'Spese8
                    Case 8
                        rs = rrcd1!Spese9  'Spese9
                    Case 9
                        rs = rrcd1!Spese10  'Spese10
                    Case 10
                        rs = rrcd1!Spese11  'Spese11
                    Case 11
                        rs = rrcd1!Spese12  'Spese12
                End Select
                Col = Col + 1
                MyXl.Application.Cells(Rig, Col).Select()
                MyXl.Application.Cells(Rig, Col).Value = rs
            Next N
            ' Restores the message handler for the rest of the row.
            On Error GoTo L1
            'non elegibile
            Col = Col + 1

            MyXl.Application.Cells(Rig, Col).Select()
            ' Not Eligible sits in column C_periodo + 8, right after the last period.
            MyXl.Application.Cells(Rig, Col).Value = rrcd1!NonEleggibile

            'unspent
            Stringa = "=RC[-" & (C_periodo + 4) & "]-SUM(RC[-" & (C_periodo + 1) & "]:RC[-2])"
            ' Same three formulas as on the subtotal rows, here applied to the account's own
            ' cells.
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Select()
            MyXl.Application.Cells(Rig, Col).Value = Stringa

            'spesa sul totale
            Stringa = "=Somma(RC[-" & (C_periodo + 2) & "]:RC[-3])/RC[-" & (C_periodo + 5) & "]"
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Select()
            MyXl.Application.Cells(Rig, Col).Value = Stringa

            Col = Col + 1
            'interim
            Stringa = "=RC[-" & (C_periodo + 5) & "]/RC[-" & (C_periodo + 6) & "]"
            MyXl.Application.Cells(Rig, Col).Select()
            MyXl.Application.Cells(Rig, Col).Value = Stringa

Salta1:
            ' Errors handled at L1 resume in place, so a failed cell leaves the row partly filled
            ' and the loop still moves to the next record.
            rrcd1.MoveNext()
        End While

        ' Closing subtotal for the last category, written after the loop because no category
        ' change follows it.
        Rig = Rig + 1
        FormattaRiga(Rig, C_periodo + 11)

        prg = Rig - 1
        rg1 = Rig - Ico
        Stringa = "=Somma(R[-" & rg1 & "]C:R[-1]C)"
        ' With no records, Rig = 5 and Ico = 5, so rg1 = 0 and the cells get 0 instead of a
        ' formula over an empty range.
        If rg1 = 0 Then Stringa = "0"

        arrayrigheD(rrD) = Rig

        If rrD < 100 Then
            rrD = rrD + 1
        End If

        Col = 2
        MyXl.Application.Cells(Rig, Col).Value = "Total " & i
        MyXl.Application.Cells(Rig, Col).Font.Bold = True
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = Stringa
        MyXl.Application.Cells(Rig, Col).Font.Bold = True
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = Stringa
        MyXl.Application.Cells(Rig, Col).Font.Bold = True
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = Stringa
        MyXl.Application.Cells(Rig, Col).Font.Bold = True
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = Stringa
        MyXl.Application.Cells(Rig, Col).Font.Bold = True
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Value = Stringa
        MyXl.Application.Cells(Rig, Col).Font.Bold = True

        For N = 0 To C_periodo - 1
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value = Stringa
            MyXl.Application.Cells(Rig, Col).Font.Bold = True
        Next N
        Col = Col + 1
        'NON ELEGIBILE
        MyXl.Application.Cells(Rig, Col).Value = Stringa
        MyXl.Application.Cells(Rig, Col).Font.Bold = True

        'unspent
        Stringa = "=RC[-" & (C_periodo + 4) & "]-SUM(RC[-" & (C_periodo + 1) & "]:RC[-2])"
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Select()
        MyXl.Application.Cells(Rig, Col).Font.Bold = True
        MyXl.Application.Cells(Rig, Col).Value = Stringa

        '%speso sul totale
        Stringa = "=Somma(RC[-" & (C_periodo + 2) & "]:RC[-3])/RC[-" & (C_periodo + 5) & "]"
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Select()
        MyXl.Application.Cells(Rig, Col).Font.Bold = True
        MyXl.Application.Cells(Rig, Col).Value = Stringa

        'interim
        Stringa = "=RC[-" & (C_periodo + 5) & "]/RC[-" & (C_periodo + 6) & "]"
        Col = Col + 1
        MyXl.Application.Cells(Rig, Col).Select()
        MyXl.Application.Cells(Rig, Col).Font.Bold = True
        MyXl.Application.Cells(Rig, Col).Value = Stringa

        ' The grand total goes on the row right under the last subtotal.
        Ico = Rig + 1
        Rig = Rig + 1
        FormattaRiga(Rig, C_periodo + 11)

        'riga di sotto per non far casino quando ho voce singola o rigo
        'o le due cose insieme nell'ultima riga finiva le somme
        Col = 0
        ' The grand total adds only the recorded subtotal rows. Subtotals on rows 8 and 12 with
        ' the grand total on row 13 give =(R[-5]C)+(R[-1]C).
        rg1 = Rig - arrayrigheD(0)
        Stringa = "=(R[-" & rg1 & "]C)"
        If rrD > 0 Then
            For VariabiliComuni.i = 1 To rrD - 1
                If IsNt(Rig - arrayrigheD(VariabiliComuni.i)) = False Then
                    rg1 = Rig - arrayrigheD(VariabiliComuni.i)
                    ' Slots from 1 upward are zeroed and rrD is reset below, so the next run
                    ' writes subtotal rows from slot 0 again.
                    arrayrigheD(VariabiliComuni.i) = 0
                    Stringa = Stringa & "+(R[-" & rg1 & "]C)"
                End If
            Next
        End If
        rrD = 0
        ' The grand total is written only when i holds a category per IsNt.
        If Not IsNt(i) Then
            Col = 2
            MyXl.Application.Cells(Rig, Col).Value = "Grand Total "
            MyXl.Application.Cells(Rig, Col).Font.Bold = True

            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value = Stringa
            MyXl.Application.Cells(Rig, Col).Font.Bold = True

            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value = Stringa
            MyXl.Application.Cells(Rig, Col).Font.Bold = True

            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value = Stringa
            MyXl.Application.Cells(Rig, Col).Font.Bold = True

            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value = Stringa
            MyXl.Application.Cells(Rig, Col).Font.Bold = True

            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value = Stringa
            MyXl.Application.Cells(Rig, Col).Font.Bold = True

            ' Same C_periodo period columns as the loops above, counted from 1.
            For j = 1 To C_periodo
                Col = Col + 1
                MyXl.Application.Cells(Rig, Col).Value = Stringa
                MyXl.Application.Cells(Rig, Col).Font.Bold = True
            Next j

            'NON ELEGIBILE
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Value = Stringa
            MyXl.Application.Cells(Rig, Col).Font.Bold = True

            'unspent
            Stringa = "=RC[-" & (C_periodo + 4) & "]-SUM(RC[-" & (C_periodo + 1) & "]:RC[-2])"
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Select()
            MyXl.Application.Cells(Rig, Col).Font.Bold = True
            MyXl.Application.Cells(Rig, Col).Value = Stringa

            '%speso sul totale
            Stringa = "=Somma(RC[-" & (C_periodo + 2) & "]:RC[-3])/RC[-" & (C_periodo + 5) & "]"
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Select()
            MyXl.Application.Cells(Rig, Col).Font.Bold = True
            MyXl.Application.Cells(Rig, Col).Value = Stringa

            'interim
            Stringa = "=RC[-" & (C_periodo + 5) & "]/RC[-" & (C_periodo + 6) & "]"
            Col = Col + 1
            MyXl.Application.Cells(Rig, Col).Select()
            MyXl.Application.Cells(Rig, Col).Font.Bold = True
            MyXl.Application.Cells(Rig, Col).Value = Stringa
        End If

        ' Clears the shared row and column cursors and hides Excel once the sheet is filled.
        Close_rrcd()
        Col = 0
        Rig = 0
        Ico = 0
        prg = 0
        MyXl.Application.Visible = False
        Close_rrcd()
        ' Exit Sub keeps normal completion from falling into the L1 handler.
        Exit Sub
L1:
        ' Shows the error. Resume Next then continues with the statement after the failing one, so
        ' the export runs to the end despite a failed field read or cell write.
        MsgBox(Err.Description, vbOKOnly)
        Resume Next
    End Sub

End Module
