' Rebuilds a per-machine SQL table, ContabilitaProgetto followed by NomePc, and fills it from the
' ContabilitaProgetto sheet of an Excel workbook. The table is dropped and recreated, and then the
' workbook is opened through GetExcel, with the open retried on automation error 440. The whole
' sheet is then reformatted, and rows are copied into the table through the shared recordset
' rrcd1, with each added row saved by Cn_rcd1Update. Excel is hidden and closed through CloseExcel
' at the end.
Partial Module Per_excel
    Public Sub Importa_Excel(ByRef txtFile As String, ByRef C_Progetto As Double, ByRef verofalso As Boolean)
        Righe_saltate = 0
        verofalso = True
        ' Resume Next lets the drop fail quietly when the table does not exist yet, so the CREATE
        ' still runs.
        On Error Resume Next

        sql = "drop TABLE ContabilitaProgetto" & NomePc
        EseguiSqlComm(sql)
        sql = "CREATE TABLE ContabilitaProgetto" & NomePc & " ("
        sql = sql & vbCrLf & " ID Int NULL,"
        sql = sql & vbCrLf & " Date smalldatetime NULL,"
        sql = sql & vbCrLf & " Description nvarchar (255) NULL,"
        sql = sql & vbCrLf & " BudgetItem nvarchar (255) NULL,"
        sql = sql & vbCrLf & " Expenses decimal(18,2) NULL,"
        sql = sql & vbCrLf & " Cash nvarchar (255) NULL,"
        sql = sql & vbCrLf & " Currency nvarchar (255) NULL,"
        sql = sql & vbCrLf & " [List of currency] nvarchar (255) NULL,"
        sql = sql & vbCrLf & " [List for Cash] nvarchar (255) NULL,"
        sql = sql & vbCrLf & " EuroExpenses decimal(18,2) NULL,"

        sql = sql & vbCrLf & " IdFornitore int NULL,"
        sql = sql & vbCrLf & " IdConto int NULL,"
        sql = sql & vbCrLf & " tipocontatto nvarchar (5) NULL,"
        ' The identity column is filled by the database, and the import loop never writes it.
        sql = sql & vbCrLf & " idautonumber int NOT NULL identity(1,1)"

        sql = sql & vbCrLf & " )"
        EseguiSqlComm(sql)
        Dim ik As Short
        Dim nome As Short
        Dim rT As ADODB.Recordset
        rT = rrcd1
        rT = Nothing

        On Error GoTo L4
        iTries = 0
        ' Errors raised while opening the workbook or focusing the sheet jump to L6, which decides
        ' whether to retry or give up.
        On Error GoTo L6
        GetExcel(txtFile)


        FocusSheet("Contabilitaprogetto")
        GoTo L1

L6:
        Stringa = CStr(Err.Number)
        Select Case Err.Number
            Case 440
                'OLE Automation Error
                iTries = iTries + 1
                ' Each 440 error increments iTries, and while it stays below 25 the file is
                ' reopened and Resume repeats the failing statement. On the 25th error the user is
                ' told the file is locked and Excel is released.
                If iTries < 25 Then
                    On Error Resume Next
                    xlBook = MyXl.Workbooks.Open(txtFile)
                    On Error GoTo L6
                    Resume
                End If
                On Error Resume Next

                MsgBox("File locked ???")
                CloseExcel()
                xlBook = Nothing
                MyXl = Nothing
                Exit Sub

            ' Error 361 and any other error number fall through to Resume L1, so processing
            ' continues at the sheet anyway.
            Case 361
        End Select
        Resume L1

L1:
        On Error GoTo L3

        FocusSheet("ContabilitaProgetto")
        NomeTabExc = "ContabilitaProgetto"
        MyXl.Application.Visible = True
        ' Selecting every cell makes the following font settings, Times New Roman size 8, apply to
        ' the whole sheet.
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With
        With MyXl.Application.Selection.Font
            .NAME = "Times New Roman"
            .Size = 8
            .Strikethrough = False
            .Superscript = False
            .Subscript = False
            .OutlineFont = False
            .Shadow = False
            .Underline = Microsoft.Office.Interop.Excel.XlUnderlineStyle.xlUnderlineStyleNone
        End With

        ' Emptying the table guarantees the recordset starts with no rows, even if the drop or
        ' create above failed silently.
        EseguiSqlComm("Delete From ContabilitaProgetto" & NomePc)
        nome = 1 'Colonna nome
        rrcd1.Open("ContabilitaProgetto" & NomePc, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)

        ' Scanning starts at row 5, so rows 1 to 4 are never read.
        For ik = 5 To 10000
            ' A row is skipped when column 3 or column 5 is a single space or IsNt is true for it,
            ' and each skip adds one to Righe_saltate. Appending "" turns Nothing into an empty
            ' string before the comparison.
            If MyXl.Application.Cells(ik, 3).Value & "" = " " Or IsNt(MyXl.Application.Cells(ik, 3).Value) Then
                Righe_saltate = Righe_saltate + 1
                GoTo Prossimoik
            End If
            If MyXl.Application.Cells(ik, 5).Value & "" = " " Or IsNt(MyXl.Application.Cells(ik, 5).Value) Then
                Righe_saltate = Righe_saltate + 1
                GoTo Prossimoik
            End If


            ' From here any error goes to L4, which resumes at the next statement, so a bad cell
            ' leaves that field unset but the row is still saved.
            On Error GoTo L4

            rrcd1.AddNew()

            MyXl.Application.Cells(ik, 1).Select()

            For nome = 1 To 8
                Select Case nome
                    Case 1
                        rrcd1.Fields("id").Value = MyXl.Application.Cells(ik, nome).Value
                    Case 2
                        rrcd1.Fields("Date").Value = MyXl.Application.Cells(ik, nome).Value
                    Case 3
                        rrcd1.Fields("Description").Value = MyXl.Application.Cells(ik, nome).Value
                    Case 4
                        rrcd1.Fields("BudgetItem").Value = MyXl.Application.Cells(ik, nome).Value
                    Case 5
                        If Not IsNt(MyXl.Application.Cells(ik, nome).Value) Then
                            rrcd1.Fields("Expenses").Value = MyXl.Application.Cells(ik, nome).Value
                        Else
                            rrcd1.Fields("Expenses").Value = 0
                        End If

                    Case 6
                        rrcd1.Fields("Cash").Value = MyXl.Application.Cells(ik, nome).Value

                    Case 7
                        rrcd1.Fields("Currency").Value = MyXl.Application.Cells(ik, nome).Value

                    Case 8
                        'l'8 e' normalmente vuoto
                        If Not IsNt(MyXl.Application.Cells(ik, nome).Value) Then
                            ' A filled column 8 is appended to Description after a space, so
                            ' "Taxi" and "airport" become "Taxi airport".
                            rrcd1.Fields("Description").Value = rrcd1.Fields("Description").Value & " " & MyXl.Application.Cells(ik, nome).Value
                        End If

                End Select
            Next nome

            Cn_rcd1Update(rrcd1)

Prossimoik:
            ' Righe_saltate counts all skips, not only consecutive ones. If rows 5 to 505 are
            ' blank, that gives 501 skips and the loop stops at row 505.
            If Righe_saltate > 500 Then Exit For
        Next ik
        rrcd1.Close()
        On Error GoTo L2
L2:
        Close_rrcd()
' After L1, errors land here. The recordset is closed only when it is open, and Excel is hidden
' and closed on both the normal and the error path.
L3:
        If rrcd1.State = ADODB.ObjectStateEnum.adStateOpen Then rrcd1.Close()
        MyXl.Application.Visible = False
        CloseExcel()
        On Error Resume Next

        Exit Sub

' Execution resumes at the statement after the one that failed.
L4:
        Resume Next
L5:
        Resume Next


    End Sub

End Module
