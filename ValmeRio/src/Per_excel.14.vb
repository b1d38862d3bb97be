' Reads rows from an Excel workbook opened through GetExcel and FocusSheet and appends them, one
' recordset row per sheet row, to tables whose names end with NomePc. Both import routines share
' the module-level recordset rrcd1, the Excel objects MyXl and xlBook, and the counter
' Righe_saltate. Each routine opens the workbook, retrying on error 440, then opens the table and
' walks a fixed row range, copying selected cells into named fields. It then closes the table and
' hides and closes Excel by falling through its labels in that order.
Imports System.Data.SqlClient
Imports ADODB
Imports Microsoft.Office.Interop
Imports Microsoft.VisualBasic.FileIO
Imports System.Data.OleDb
Imports Microsoft.Office.Interop.Excel
Imports Microsoft.Office.Interop.Excel.XlUnderlineStyle

Partial Module Per_excel
    ''' <summary>
    ''' Copies columns A to G of rows 2 to 20000 of the focused sheet into Col1 to col7 of
    ''' TmpCambiUN plus NomePc; verofalso is set True on entry and not changed afterwards.
    ''' </summary>
    Public Sub Importa_UnExcelNew(ByRef txtFile As String, ByRef verofalso As Boolean)
        Righe_saltate = 0
        Dim strStockCode As String = ""
        verofalso = True

        Dim i As Short
        Dim rs As Recordset
        Dim j As Short

        ' rs is only an alias used to set the connection, cursor and lock on rrcd1; dropping rs
        ' leaves rrcd1 configured.
        rs = rrcd1
        rs.let_ActiveConnection(cn)
        rs.CursorType = CursorTypeEnum.adOpenKeyset
        rs.LockType = LockTypeEnum.adLockPessimistic
        rs = Nothing

        On Error GoTo Err_Importa
        iTries = 0
        On Error GoTo ChkErrore
        GetExcel(txtFile)
        ' strStockCode is still empty here, so FocusSheet receives an empty name.
        FocusSheet(strStockCode)
        GoTo aggiungi
ChkErrore:
        Stringa = Err.Number

        ' Error 361 and any other error code resume at aggiungi, and the import goes on.
        Select Case Err.Number
            ' Resume re-runs the failing statement, so with iTries starting at 0 there are at most
            ' 24 reopen attempts before giving up.
            Case 440
                iTries = iTries + 1
                If iTries < 25 Then
                    On Error Resume Next
                    xlBook = MyXl.Workbooks.Open(txtFile)
                    Resume
                End If
                ' Once the retries run out, Excel is closed and its objects released, and the
                ' import ends without touching the table.
                On Error Resume Next
                MsgBox("File locked ???")
                CloseExcel()
                xlBook = Nothing
                MyXl = Nothing
                Exit Sub
            Case 361
        End Select
        Resume aggiungi

aggiungi:
        ' Until the recordset is open, an unhandled error jumps to Dichiarazionee_conformita, which
        ' skips closing the recordset.
        On Error GoTo Dichiarazionee_conformita
        MyXl.Application.Visible = True

        j = 1
        ' This routine does not clear the table before appending to it.
        rrcd1.Open("TmpCambiUN" & NomePc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        On Error GoTo Chiudi_tabella
        For i = 2 To 20000
            ' A row counts as skipped when column A holds a single space or IsNt returns True for
            ' it; the count is a running total, not a run of consecutive blanks.
            If MyXl.Application.Cells(i, 1).Value = " " Or
                    IsNt(MyXl.Application.Cells(i, 1).Value) Then
                Righe_saltate = Righe_saltate + 1
            Else
                ' From the first imported row on, the handler stays Err_Importa for the rest of
                ' the loop, so a failing statement is skipped by Resume Next and the row is still
                ' saved.
                On Error GoTo Err_Importa
                rrcd1.AddNew()
                MyXl.Application.Cells(i, 1).Select()

                ' Values are cut to field sizes: column B to 20 characters, D to 12, the rest to
                ' 255; a 300-character cell in A keeps its first 255.
                For j = 1 To 7
                    On Error GoTo Err_Importa
                    Select Case j
                        Case 1
                            rrcd1.Fields("Col1").Value = Left(MyXl.Application.Cells(i, j).Value, 255)
                        Case 2
                            Stringa = Left(MyXl.Application.Cells(i, j).Value, 20)
                            rrcd1.Fields("col2").Value = Stringa
                        Case 3
                            rrcd1.Fields("col3").Value = Left(MyXl.Application.Cells(i, j).Value, 255)
                        Case 4
                            Stringa = Left(MyXl.Application.Cells(i, j).Value, 12)
                            rrcd1.Fields("col4").Value = Stringa
                        Case 5
                            rrcd1.Fields("col5").Value = Left(MyXl.Application.Cells(i, j).Value, 255)
                        Case 6
                            rrcd1.Fields("col6").Value = Left(MyXl.Application.Cells(i, j).Value, 255)
                        Case 7
                            rrcd1.Fields("col7").Value = Left(MyXl.Application.Cells(i, j).Value, 255)
                        Case 8
                            rrcd1.Fields("col8").Value = Left(MyXl.Application.Cells(i, j).Value, 255)
                    End Select
                Next j
                Cn_rcd1Update(rrcd1)
            End If
            ' The loop stops after the 31st skipped row in total, so 31 blank rows scattered among
            ' data also end the import.
            If Righe_saltate > 30 Then
                GoTo Chiudi_tabella
            End If

        Next i

' A normal exit falls through Chiudi_tabella, Esci and Dichiarazionee_conformita in order, closing
' the table, running Close_rrcd, then hiding and closing Excel.
Chiudi_tabella:
        rrcd1.Close()

        On Error GoTo Esci
Esci:
        Close_rrcd()

Dichiarazionee_conformita:
        MyXl.Application.Visible = False
        CloseExcel()
ChiudiFile:
        On Error Resume Next
        Exit Sub

' Resume Next continues with the statement after the one that failed.
Err_Importa:
        Resume Next
        Resume Next
    End Sub

    ''' <summary>
    ''' Clears TempPpTt plus NomePc and fills it from rows 3 to 1000 of the sheet named by
    ''' NomeTabExc; verofalso turns False only when IsNt returns True for NomeTabExc.
    ''' </summary>
    Public Sub Importa_excel_pt(ByRef txtFile As String, ByRef C_Progetto As Double, ByRef verofalso As Boolean)
        Righe_saltate = 0
        verofalso = True

        Dim i As Short
        Dim j As Short
        Dim rs As Recordset

        rs = rrcd1
        rs.let_ActiveConnection(cn)
        rs.CursorType = CursorTypeEnum.adOpenKeyset
        rs.LockType = LockTypeEnum.adLockPessimistic
        rs = Nothing

        On Error GoTo Err_Importa
        iTries = 0
        On Error GoTo ChkErrore
        GetExcel(txtFile)
        FocusSheet("Contabilitaprogetto")
        GoTo aggiungi
ChkErrore:
        Stringa = Err.Number

        Select Case Err.Number
            Case 440
                iTries = iTries + 1
                If iTries < 25 Then
                    On Error Resume Next
                    xlBook = MyXl.Workbooks.Open(txtFile)
                    Resume
                End If
                On Error Resume Next
                MsgBox("File locked ???")
                CloseExcel()
                xlBook = Nothing
                MyXl = Nothing
                Exit Sub
            Case 361
        End Select
        Resume aggiungi

aggiungi:
        On Error GoTo Dichiarazionee_conformita


        ' The sheet is focused before NomeTabExc is checked; when the check fails, the routine
        ' reports it through verofalso and closes Excel without opening the table.
        FocusSheet(NomeTabExc)
        If IsNt(NomeTabExc) Then
            verofalso = False
            CloseExcel()
            Exit Sub
        End If



        FocusSheet(NomeTabExc)
        ' Every cell of the sheet is set to 8-point Times New Roman with no underline, shadow or
        ' script effects; the second With block repeats the first and adds the size.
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


        MyXl.Application.Visible = True

        ' Emptying the table first means each call leaves only the rows read from this workbook.
        EseguiSqlComm("Delete  From TempPpTt" & NomePc)
        j = 1
        rrcd1.Open("TempPpTt" & NomePc, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        On Error GoTo Chiudi_tabella
        For i = 3 To 1000
            ' A row is imported only when both column H and column K are non-blank; otherwise it
            ' adds to Righe_saltate and jumps to the limit check.
            If MyXl.Application.Cells(i, 8).Value = " " Or
                    IsNt(MyXl.Application.Cells(i, 8).Value) Then
                Righe_saltate = Righe_saltate + 1
                GoTo ProssimoImp1
            End If

            If MyXl.Application.Cells(i, 11).Value = " " Or
              IsNt(MyXl.Application.Cells(i, 11).Value) Then
                Righe_saltate = Righe_saltate + 1
                GoTo ProssimoImp1
            Else

                On Error GoTo Err_Importa
                rrcd1.AddNew()
                MyXl.Application.Cells(i, 1).Select()

                ' Columns C, E to G, I, L to R and U are passed over without storing anything.
                For j = 1 To 22

                    Select Case j
                        Case 1
                            rrcd1.Fields("IdNumeroCC").Value = MyXl.Application.Cells(i, j).Value
                        Case 2
                            rrcd1.Fields("Location").Value = Trim(MyXl.Application.Cells(i, j).Value)
                        Case 3
                        Case 4
                            ' Rebuilds a YYYYMMDD cell as DD/MM/YYYY from characters 7-8, then
                            ' 5-6, then the first four.
                            Stringa = Mid(MyXl.Application.Cells(i, j).Value, 7, 2) & "/" & Mid(MyXl.Application.Cells(i, j).Value, 5, 2) & "/" & Left(MyXl.Application.Cells(i, j).Value, 4)
                            rrcd1.Fields("DataOperazione").Value = Stringa
                        Case 5
                        Case 6
                        Case 7
                        Case 8
                            ' The amount is stored in hundredths: a cell value of 12345 becomes
                            ' 123.45.
                            rrcd1.Fields("importo").Value = MyXl.Application.Cells(i, j).Value
                            rrcd1.Fields("importo").Value = rrcd1.Fields("importo").Value / 100
                        Case 9
                        Case 10
                            Stringa = Mid(MyXl.Application.Cells(i, j).Value, 7, 2) & "/" & Mid(MyXl.Application.Cells(i, j).Value, 5, 2) & "/" & Left(MyXl.Application.Cells(i, j).Value, 4)
                            rrcd1.Fields("DataValuta").Value = Stringa
                        Case 11
                            rrcd1.Fields("CodiceIdentificativo").Value = MyXl.Application.Cells(i, j).Value
                        Case 19
                            rrcd1.Fields("CodiceImmagine").Value = MyXl.Application.Cells(i, j).Value
                        Case 20
                            rrcd1.Fields("offerente").Value = MyXl.Application.Cells(i, j).Value
                        Case 21
                        Case 22
                            rrcd1.Fields("Beneficiario").Value = MyXl.Application.Cells(i, j).Value

                    End Select
                Next j
                Cn_rcd1Update(rrcd1)
            End If

ProssimoImp1:
            ' The skip limit here is 500 rows in total, against 30 in Importa_UnExcelNew.
            If Righe_saltate > 500 Then
                GoTo Chiudi_tabella
            End If
        Next i

Chiudi_tabella:
        rrcd1.Close()

        On Error GoTo Esci
Esci:
        Close_rrcd()

Dichiarazionee_conformita:
        MyXl.Application.Visible = False

        CloseExcel()
ChiudiFile:
        On Error Resume Next
        Exit Sub

' Statements that fail while a row is built are skipped, so the row can be saved with some fields
' unset.
Err_Importa:
        Resume Next
        Resume Next
    End Sub
End Module
