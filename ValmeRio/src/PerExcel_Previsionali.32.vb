' Moves project budget data between the database and Excel through two independent routines.
' PreparaExportBudget rebuilds a view, suffixed with NomePc so each machine has its own, that sums
' twelve period columns per account of the project's budget table. Importa_AggPrevisionaleMese
' opens a workbook with GetExcel and FocusSheet, empties the machine's tempPrevImportazione table
' and copies each usable sheet row, from row 8 on, into it with its monthly amounts and a
' recomputed BudgetProposal total. Both share the connection cn and the NomePc suffix. The import
' also drives the shared Excel objects MyXl and xlSheet and the recordset rrcd1.
Imports System.Windows.Forms
Imports System.IO
Imports excel = Microsoft.Office.Interop.Excel
Partial Module PerExcel_Previsionali
    ''' <summary>
    ''' Counts consecutive sheet rows the import skips because column 4 or 5 is blank; zeroed at the
    ''' start of each import and by every kept row.
    ''' </summary>
    Dim Righe_saltate As Integer

    Dim mese1 As Double
    Dim mese2 As Double
    Dim mese3 As Double
    Dim mese4 As Double
    Dim Mese5 As Double
    Dim Mese6 As Double
    Dim Mese7 As Double
    Dim Mese8 As Double
    Dim Mese9 As Double
    Dim Mese10 As Double
    Dim Mese11 As Double
    Dim Mese12 As Double
    ''' <summary>
    ''' Drops and recreates the view for project C_Progetto: account fields plus Budget1 to
    ''' Budget12, each summed over that account's rows in the budget table and cast to two decimals.
    ''' </summary>
    Public Sub PreparaExportBudget(ByRef C_Progetto As Double)

        ' Errors are ignored until the view is created, so a drop that fails because the view does
        ' not exist yet does not stop the rebuild.
        On Error Resume Next
        Dim sSql As String

        sSql = "drop view PreparaExportBudget" & NomePc
        cn.Execute(sSql)

        ' The table name returned by F_TabBudget is spliced directly into the FROM and JOIN
        ' clauses below.
        Nome_tabella = F_TabBudget(C_Progetto)

        sSql = " CREATE VIEW PreparaExportBudget" & NomePc & " AS ("

        ' TOP 100 PERCENT is what lets SQL Server accept the ORDER BY at the end inside a view
        ' definition.
        sSql = sSql & " SELECT TOP 100 PERCENT "
        sSql = sSql & " conti.category"

        sSql = sSql & ", conti.number"
        sSql = sSql & ", conti.ContoReport "
        sSql = sSql & ", conti.NomeConto "
        sSql = sSql & ", conti.UnMisura "
        sSql = sSql & ", conti.Quant "
        sSql = sSql & ", conti.Price"
        sSql = sSql & ", valute.Descrizione "

        ' Budget is an expression, so the GROUP BY repeats the same sum for the query to be valid.
        sSql = sSql & ", conti.FirstBudget + conti.Revisions AS Budget"

        ' When F_ValutaReport returns 1001 the budget_ columns are summed, otherwise the expenses_
        ' columns; both branches give the same output names. The source suffix alternates first
        ' index 1 and 2 while the second index climbs every two outputs: Budget5 reads _1_3,
        ' Budget6 reads _2_3, Budget12 reads _2_6.
        If F_ValutaReport(C_Progetto) = 1001 Then
            sSql = sSql & " ,cast( sum(budget_1_1 "
            sSql = sSql & " )  AS decimal(18, 2))as Budget1"

            sSql = sSql & ",cast(sum(budget_2_1 "
            sSql = sSql & " )  AS decimal(18, 2)) as Budget2"

            sSql = sSql & ",cast(sum(budget_1_2 "
            sSql = sSql & " )  AS decimal(18, 2)) as Budget3"

            sSql = sSql & ",cast(sum(budget_2_2 "
            sSql = sSql & " )  AS decimal(18, 2)) as Budget4"

            sSql = sSql & ",cast(sum(budget_1_3 "
            sSql = sSql & " )  AS decimal(18, 2)) as Budget5"

            sSql = sSql & ",cast(sum(budget_2_3 "
            sSql = sSql & " ) AS decimal(18, 2)) as Budget6"

            sSql = sSql & ",cast(sum(budget_1_4 "
            sSql = sSql & " ) AS decimal(18, 2)) as Budget7"

            sSql = sSql & ",cast(sum(budget_2_4 "
            sSql = sSql & " )  AS decimal(18, 2))as Budget8"

            sSql = sSql & ",cast(sum(budget_1_5 "
            sSql = sSql & " )  AS decimal(18, 2)) as Budget9"

            sSql = sSql & ",cast(sum(budget_2_5 "
            sSql = sSql & " )  AS decimal(18, 2))as Budget10 "

            sSql = sSql & ",cast(sum(budget_1_6"
            sSql = sSql & " )  AS decimal(18, 2)) as Budget11"

            sSql = sSql & ", cast(sum(budget_2_6)  AS decimal(18, 2)) as Budget12"



        Else
            sSql = sSql & " ,cast( sum(expenses_1_1 "
            sSql = sSql & " )  AS decimal(18, 2))as Budget1"

            sSql = sSql & ",cast(sum(expenses_2_1 "
            sSql = sSql & " )  AS decimal(18, 2)) as Budget2"

            sSql = sSql & ",cast(sum(expenses_1_2 "
            sSql = sSql & " )  AS decimal(18, 2)) as Budget3"

            sSql = sSql & ",cast(sum(expenses_2_2 "
            sSql = sSql & " )  AS decimal(18, 2)) as Budget4"

            sSql = sSql & ",cast(sum(expenses_1_3 "
            sSql = sSql & " )  AS decimal(18, 2)) as Budget5"

            sSql = sSql & ",cast(sum(expenses_2_3 "
            sSql = sSql & " ) AS decimal(18, 2)) as Budget6"

            sSql = sSql & ",cast(sum(expenses_1_4 "
            sSql = sSql & " ) AS decimal(18, 2)) as Budget7"

            sSql = sSql & ",cast(sum(expenses_2_4 "
            sSql = sSql & " )  AS decimal(18, 2))as Budget8"

            sSql = sSql & ",cast(sum(expenses_1_5 "
            sSql = sSql & " )  AS decimal(18, 2)) as Budget9"

            sSql = sSql & ",cast(sum(expenses_2_5 "
            sSql = sSql & " )  AS decimal(18, 2))as Budget10 "

            sSql = sSql & ",cast(sum(expenses_1_6"
            sSql = sSql & " )  AS decimal(18, 2)) as Budget11"

            sSql = sSql & ", cast(sum(expenses_2_6)  AS decimal(18, 2)) as Budget12"

        End If

        ' The inner joins drop any budget row whose IDConto or IDValuta has no match in conti or
        ' valute.
        sSql = sSql & " FROM " & Nome_tabella

        sSql = sSql & " INNER JOIN  conti ON " & Nome_tabella & ".IDConto = conti.IdConto "
        sSql = sSql & " INNER JOIN  valute ON " & Nome_tabella & ".IDValuta = valute.Id"


        ' Every non-aggregated select column is listed, giving one output row per distinct
        ' account, currency and budget combination.
        sSql = sSql & " GROUP BY "
        sSql = sSql & " conti.category"
        sSql = sSql & ", conti.number"
        sSql = sSql & ", conti.ContoReport "
        sSql = sSql & ", conti.NomeConto "
        sSql = sSql & ", conti.UnMisura "
        sSql = sSql & ", conti.Quant "
        sSql = sSql & ", conti.Price "
        sSql = sSql & ", valute.Descrizione "
        sSql = sSql & ", conti.FirstBudget + conti.Revisions"


        sSql = sSql & " ORDER BY conti.ContoReport"
        sSql = sSql & ")"


        ' From here a failure to create the view is shown to the user, and Resume Next then
        ' continues at Exit Sub.
        On Error GoTo Errore
        cn.Execute(sSql)
        Exit Sub

Errore:
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Reads the Excel file txtFile into the temp table for this machine; verofalso is set to True
    ''' on entry.
    ''' </summary>
    Public Sub Importa_AggPrevisionaleMese(ByRef txtFile As String, ByRef C_Progetto As Double, ByRef verofalso As Boolean)
        Righe_saltate = 0

        verofalso = True

        ' Try Controlla se Excel è aperto ********************************************
        On Error GoTo Errore_Apertura

        ' Counts the retries of the workbook open made by the error 440 branch.
        iTries = 0

        ' Until CONTINUE1, errors raised while opening the file and choosing the sheet go to
        ' Excel_error.
        On Error GoTo Excel_error

        ' The prompt tells the user which sheet to pick before FocusSheet runs.
        MsgBox("Se importi da Aggiorna Previsionale il Foglio è StdPrevisionaleConto" & vbCrLf &
        "Altrimenti nel Budget hai PianFin per ogni anno," & vbCrLf &
        " Devi scegliere l'anno che vuoi aggiornare", MsgBoxStyle.Information)


        'ora prendiamo il nome 
        GetExcel(txtFile)
        NomeTabella = ""
        FocusSheet(NomeTabella)
        ' If IsNt judges NomeTabella unset after FocusSheet, the import ends here with the temp
        ' table untouched.
        If IsNt(NomeTabella) = True Then Exit Sub
        ' Jumps past the handler, which is entered only through a raised error.
        GoTo CONTINUE1

Excel_error:
        Stringa = Err.Number
        Select Case Err.Number

            ' Resume re-runs the statement that failed. iTries reaches 25 on the 25th error, so
            ' there are 24 retries before the file is reported as locked and the Excel references
            ' are released.
            Case 440
                iTries = iTries + 1
                If iTries < 25 Then
                    On Error Resume Next

                    xlBook = MyXl.Workbooks.Open(txtFile)

                    Resume
                End If

                On Error Resume Next
                MsgBox("File locked ???")
                xlBook = Nothing
                MyXl = Nothing
                Exit Sub
            ' This error number resumes at CONTINUE1, so the import goes on. Any other error
            ' is shown and ends the import.
            Case 361
                ' deve entrare nel file
                Resume CONTINUE1
            Case Else
                MsgBox(Err.Description)
                Exit Sub
        End Select

CONTINUE1:

        ' During sheet processing an error jumps to Chiudi_pezzo, which closes the recordset and
        ' Excel without reading further rows.
        On Error GoTo Chiudi_pezzo


        ' Excel stays visible while the import runs and is hidden again at Chiudi_pezzo.
        MyXl.Application.Visible = True

        MyXl.Application.Cells.Select()

        xlSheet.Range("A1").Activate()
        xlSheet.Cells.Select()
        ' Every row of the active sheet gets a height of 14.4 points before reading.
        xlSheet.Cells.RowHeight = 14.4
        xlSheet.Columns("A:AW").Select()

        Dim rs As Short
        ' The machine's temp table is emptied first, so each import replaces the previous one
        ' rather than adding to it.
        EseguiSqlComm("Delete  From tempPrevImportazione" & NomePc)

        Dim col As Short
        col = 1

        '1) apro 2 tabelle
        rrcd1.Open("tempPrevImportazione" & NomePc, cn, Adodb.CursorTypeEnum.adOpenKeyset, Adodb.LockTypeEnum.adLockPessimistic)

        ' Rows 1 to 7 are not read. Up to 10000 rows are scanned, fewer when the skipped-row limit
        ' ends the loop.
        For rs = 8 To 10000
            ' A row is kept only when both column 4 and column 5 hold something other than a
            ' single space and are not flagged by IsNt.
            If MyXl.Application.Cells(rs, 4).Value = " " Or IsNt(MyXl.Application.Cells(rs, 4).Value) = True Then
                Righe_saltate = Righe_saltate + 1
            ElseIf MyXl.Application.Cells(rs, 5).Value = " " Or IsNt(MyXl.Application.Cells(rs, 5).Value) = True Then '
                Righe_saltate = Righe_saltate + 1
            Else

                ' From the first kept row on, errors show a message and resume at the next
                ' statement, so a bad cell leaves that field as it was and the row still goes on.
                ' This handler stays active for all later rows too.
                On Error GoTo Errore_Apertura

                rrcd1.AddNew()
                ' Every amount field starts at 0, so a column that is absent or not numeric leaves
                ' 0 rather than null.
                rrcd1.Fields("BudgetProposal").Value = 0

                rrcd1.Fields("Precedente").Value = 0
                rrcd1.Fields("mese1").Value = 0
                rrcd1.Fields("mese2").Value = 0
                rrcd1.Fields("mese3").Value = 0
                rrcd1.Fields("mese4").Value = 0
                rrcd1.Fields("Mese5").Value = 0
                rrcd1.Fields("Mese6").Value = 0
                rrcd1.Fields("Mese7").Value = 0
                rrcd1.Fields("Mese8").Value = 0
                rrcd1.Fields("Mese9").Value = 0
                rrcd1.Fields("Mese10").Value = 0
                rrcd1.Fields("Mese11").Value = 0
                rrcd1.Fields("Mese12").Value = 0
                rrcd1.Fields("Successivo").Value = 0

                Dim iRiga As Short

                ' Columns 4 to 13 are copied as they are. Columns 14 to 42 go through ValseNum,
                ' which stays 0 unless the cell is numeric. Odd columns from 17 to 41, and column
                ' 43, match no Case and are ignored.
                For iRiga = 4 To 43
                    Dim ValseNum As Double
                    ValseNum = 0
                    If iRiga > 13 And iRiga < 43 And Not IsDBNull(MyXl.Application.Cells(rs, iRiga).Value) Then
                        If IsNumeric(MyXl.Application.Cells(rs, iRiga).Value) Then
                            ValseNum = MyXl.Application.Cells(rs, iRiga).Value
                        End If
                    End If

                    Select Case iRiga
                        Case 4 '"ContoReport")'GContoReport,
                            rrcd1.Fields("ContoReport").Value = MyXl.Application.Cells(rs, iRiga).Value
                        Case 5 '"NomeConto")'G(Descrizione),
                            rrcd1.Fields("nomeconto").Value = MyXl.Application.Cells(rs, iRiga).Value
                        Case 6 '"DescrizioneConto")',(VietatoScrivere),(VietatoScrivere)
                            rrcd1.Fields("DescrizioneAttività").Value = MyXl.Application.Cells(rs, iRiga).Value
                        Case 7 '"Sede")'J(Sigla),
                            rrcd1.Fields("sede").Value = MyXl.Application.Cells(rs, iRiga).Value
                        Case 8 '"PaydBy")',(VietatoScrivere),
                            MyXl.Application.Cells(rs, iRiga).Select()
                            rrcd1.Fields("PaydBy").Value = MyXl.Application.Cells(rs, iRiga).Value
                        Case 9 '"IsoValuta")'(Calcolato),
                            rrcd1.Fields("IsoValuta").Value = MyXl.Application.Cells(rs, iRiga).Value
                        Case 10 '"Tasso")',(Calcolato),
                            rrcd1.Fields("Tasso").Value = MyXl.Application.Cells(rs, iRiga).Value
                        Case 11 '"Unit")'G(Unit),
                            rrcd1.Fields("Unit").Value = MyXl.Application.Cells(rs, iRiga).Value
                        Case 12 '"Quantity")'G(Quantity),
                            rrcd1.Fields("Quantity").Value = MyXl.Application.Cells(rs, iRiga).Value
                        Case 13 '"Price")'G,
                            rrcd1.Fields("Price").Value = MyXl.Application.Cells(rs, iRiga).Value
                        Case 14
                            rrcd1.Fields("ContoReportONG").Value = ValseNum
                        Case 15
                            rrcd1.Fields("BudgetProposal").Value = ValseNum
                        Case 16
                            rrcd1.Fields("Precedente").Value = ValseNum
                        ' Month n comes from column 16 + 2n: mese1 from column 18, Mese5 from
                        ' column 26, Mese12 from column 40.
                        Case 18
                            rrcd1.Fields("mese1").Value = ValseNum
                        Case 20
                            rrcd1.Fields("mese2").Value = ValseNum
                        Case 22
                            rrcd1.Fields("mese3").Value = ValseNum
                        Case 24
                            rrcd1.Fields("mese4").Value = ValseNum
                        Case 26
                            rrcd1.Fields("Mese5").Value = ValseNum
                        Case 28
                            rrcd1.Fields("Mese6").Value = ValseNum
                        Case 30
                            rrcd1.Fields("Mese7").Value = ValseNum
                        Case 32
                            rrcd1.Fields("Mese8").Value = ValseNum
                        Case 34
                            rrcd1.Fields("Mese9").Value = ValseNum
                        Case 36
                            rrcd1.Fields("Mese10").Value = ValseNum
                        Case 38
                            rrcd1.Fields("Mese11").Value = ValseNum
                        Case 40
                            rrcd1.Fields("Mese12").Value = ValseNum
                        Case 42
                            rrcd1.Fields("Successivo").Value = ValseNum
                    End Select

                Next iRiga
                ' 'Criteria'/'Task'
                rrcd1.Fields(2).Value = MyXl.Application.Cells(rs, 4).Value

                ' After Update stores the row as read, BudgetProposal is overwritten with
                ' Precedente plus the twelve months plus Successivo, replacing the column 15
                ' value. Example: Precedente 100, each month 10 and Successivo 50 give 100 + 120 +
                ' 50 = 270.
                rrcd1.Update()
                rrcd1.Fields("BudgetProposal").Value = rrcd1.Fields("Precedente").Value

                rrcd1.Fields("BudgetProposal").Value = rrcd1.Fields("BudgetProposal").Value + rrcd1.Fields("mese1").Value
                rrcd1.Fields("BudgetProposal").Value = rrcd1.Fields("BudgetProposal").Value + rrcd1.Fields("mese2").Value
                rrcd1.Fields("BudgetProposal").Value = rrcd1.Fields("BudgetProposal").Value + rrcd1.Fields("mese3").Value
                rrcd1.Fields("BudgetProposal").Value = rrcd1.Fields("BudgetProposal").Value + rrcd1.Fields("mese4").Value
                rrcd1.Fields("BudgetProposal").Value = rrcd1.Fields("BudgetProposal").Value + rrcd1.Fields("Mese5").Value
                rrcd1.Fields("BudgetProposal").Value = rrcd1.Fields("BudgetProposal").Value + rrcd1.Fields("Mese6").Value
                rrcd1.Fields("BudgetProposal").Value = rrcd1.Fields("BudgetProposal").Value + rrcd1.Fields("Mese7").Value
                rrcd1.Fields("BudgetProposal").Value = rrcd1.Fields("BudgetProposal").Value + rrcd1.Fields("Mese8").Value
                rrcd1.Fields("BudgetProposal").Value = rrcd1.Fields("BudgetProposal").Value + rrcd1.Fields("Mese9").Value
                rrcd1.Fields("BudgetProposal").Value = rrcd1.Fields("BudgetProposal").Value + rrcd1.Fields("Mese10").Value
                rrcd1.Fields("BudgetProposal").Value = rrcd1.Fields("BudgetProposal").Value + rrcd1.Fields("Mese11").Value
                rrcd1.Fields("BudgetProposal").Value = rrcd1.Fields("BudgetProposal").Value + rrcd1.Fields("Mese12").Value
                rrcd1.Fields("BudgetProposal").Value = rrcd1.Fields("BudgetProposal").Value + rrcd1.Fields("Successivo").Value

                Stringa = rrcd1.Fields("sede").Value
                MyXl.Application.Cells(rs, 1).Select()


                ' Cn_rcd1Update receives the recordset with the recomputed total pending on the
                ' current record.
                Cn_rcd1Update(rrcd1)
                Righe_saltate = 0
            End If
            ' Righe_saltate is reset by each good row. The import therefore stops after 51
            ' consecutive skipped rows.
            If Righe_saltate > 50 Then Exit For
        Next
        ' The close is attempted with errors ignored. Close_rrcd then runs on the normal path, and
        ' control falls through into Chiudi_pezzo.
        On Error Resume Next
        rrcd1.Close()
        On Error GoTo Errore_Elaborazione
Errore_Elaborazione:
        Close_rrcd()


Chiudi_pezzo:
        ' The state check prevents a second close when the normal path has already closed rrcd1.
        If rrcd1 IsNot Nothing AndAlso rrcd1.State = Adodb.ObjectStateEnum.adStateOpen Then rrcd1.Close()
        MyXl.Application.Visible = False
        ' CloseExcel runs on both the normal and the error path, so the workbook is released
        ' either way.
        CloseExcel()

        On Error Resume Next

        Exit Sub

' Reached from inside the row loop: the message is shown and execution continues at the statement
' after the one that failed.
Errore_Apertura:
        MsgBox(Err.Description)
        Resume Next
        Resume Next
    End Sub

End Module
