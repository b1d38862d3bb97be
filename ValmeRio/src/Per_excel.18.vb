' Copies the "PN" sheet of a workbook into the ContabilitaProgettoXLS staging table, one record
' per sheet row from row 5, and then removes staged records that carry no amount. The workbook is
' opened through the shared MyXl instance, with retries on errors 440 and 361 sharing the iTries
' counter. Rows whose column 2 is blank are counted in the module-wide Righe_saltate instead of
' being staged. A row with any failing cell is cancelled whole, and Excel is closed at the end.
Imports ADODB

Partial Module Per_excel


    Public Sub Importa_ExcelPD(ByRef txtFile As String, ByRef C_Progetto As Double, ByRef verofalso As Boolean)
        Dim castle As Short
        Dim riga As Short
        Dim rigaErrata As Boolean

        ' Counts every blank row seen in this import; more than 500 ends the row loop.
        Righe_saltate = 0
        verofalso = True
        With rrcd1
            ' Only the connection, cursor type and lock type are set here; Open below passes the
            ' table name and the same options again.
            .let_ActiveConnection(cn)
            .CursorType = CursorTypeEnum.adOpenKeyset
            .LockType = LockTypeEnum.adLockPessimistic
        End With

        On Error GoTo Errorgesty
        iTries = 0
TryOpeningFile:
        On Error GoTo ErroreOpen
        GetExcel(txtFile$)

        FocusSheet("PN")

        GoTo 1603
ErroreOpen:
        Stringa = Err.Number
        Select Case Err.Number
            ' Resume retries the failing statement after reopening the file, until iTries reaches
            ' 25; then the user is warned and Excel is released.
            Case 440
                iTries = iTries + 1
                If iTries < 25 Then

                    On Error Resume Next
                    xlBook = MyXl.Workbooks.Open(txtFile$)
                    Resume
                End If
                On Error Resume Next
                MsgBox("File locked ???")
                CloseExcel()
                xlBook = Nothing
                MyXl = Nothing
                Exit Sub
            ' Retries without reopening, using the same iTries count as error 440.
            Case 361
                iTries = iTries + 1
                If iTries < 25 Then
                    Resume
                End If
                MsgBox(Err.Description & " Err " & Str(Err.Number) & " in Import Rif da EXCEL")
                On Error Resume Next
                CloseExcel()
                xlBook = Nothing
                MyXl = Nothing
                Exit Sub
        End Select
        ' Any other error code carries on to the import without a retry.
        Resume 1603

1603:

        On Error GoTo Errorgesty
        MyXl.Application.Visible = True
        ' The whole staging table is emptied on every import.
        EseguiSQLComm("Delete  From ContabilitaProgettoXLS")

        castle = 1
        rrcd1.Open("ContabilitaProgettoXls", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        For riga = 5 To 10000
            ' Appending "" turns a null cell into an empty string before the comparison with a
            ' single space.
            If MyXl.Application.Cells(riga, 2).Value & "" = " " Or IsNt(MyXl.Application.Cells(riga, 2).Value) Then
                Righe_saltate = Righe_saltate + 1
                GoTo Salta
            End If
            ' From here on, a failing cell sets rigaErrata and Resume Next goes on with the next
            ' field, so the row is still read to the end.
            On Error GoTo SaltaRigaErr
            rigaErrata = False
            rrcd1.AddNew()
            MyXl.Application.Cells(riga, 1).Select()


            ' Amounts start at 0, so blank amount cells stay 0, and a row where both stay 0 is
            ' deleted after the loop.
            rrcd1!Importodepositi = 0
            rrcd1!Importoprelievi = 0

            For castle = 1 To 17
                Select Case castle
                    ' Columns 1, 7, 8 and 14 are not copied.
                    Case 1
                    Case 2
                        ' DateSerial rebuilds the date from its parts, leaving out any time of
                        ' day; the same date goes into all three date fields.
                        rrcd1!DataTransazione = DateSerial(Year(MyXl.Application.Cells(riga, castle).Value), Month(MyXl.Application.Cells(riga, castle).Value), Day(MyXl.Application.Cells(riga, castle).Value))
                        rrcd1!DataReport = DateSerial(Year(MyXl.Application.Cells(riga, castle).Value), Month(MyXl.Application.Cells(riga, castle).Value), Day(MyXl.Application.Cells(riga, castle).Value))
                        rrcd1!DataFattura = DateSerial(Year(MyXl.Application.Cells(riga, castle).Value), Month(MyXl.Application.Cells(riga, castle).Value), Day(MyXl.Application.Cells(riga, castle).Value))
                    Case 3
                        If Not IsNt(MyXl.Application.Cells(riga, castle).Value) Then
                            rrcd1!ref_nr = MyXl.Application.Cells(riga, castle).Value
                        Else
                            ' A blank reference falls back to the sheet row number, so row 12 gets
                            ' ref_nr 12.
                            rrcd1!ref_nr = riga
                        End If
                    Case 4
                        rrcd1!ProgettoXls = MyXl.Application.Cells(riga, castle).Value
                    Case 5
                        rrcd1!BItemXls = Trim(MyXl.Application.Cells(riga, castle).Value)
                    Case 6
                        rrcd1!Badge = Trim(MyXl.Application.Cells(riga, castle).Value)
                    Case 9
                        rrcd1!CheckS = MyXl.Application.Cells(riga, castle).Value
                    Case 10
                        rrcd1!Voucher = MyXl.Application.Cells(riga, castle).Value
                    Case 11
                        rrcd1!Description = MyXl.Application.Cells(riga, castle).Value
                    Case 12
                        rrcd1!Valutaxls = Trim(MyXl.Application.Cells(riga, castle).Value)
                    Case 13
                        rrcd1!contocpxls = Trim(MyXl.Application.Cells(riga, castle).Value)
                    Case 15
                        If Not IsNt(MyXl.Application.Cells(riga, castle).Value) Then
                            rrcd1!ImportoDepositi = MyXl.Application.Cells(riga, castle).Value
                        End If
                    Case 16
                        If Not IsNt(MyXl.Application.Cells(riga, castle).Value) Then
                            rrcd1!ImportoPrelievi = MyXl.Application.Cells(riga, castle).Value
                        End If
                    Case 17
                        If Not IsNt(MyXl.Application.Cells(riga, castle).Value) Then
                            rrcd1!idsedeAmm = MyXl.Application.Cells(riga, castle).Value
                        End If

                End Select
            Next

            ' A row with any failed field is discarded whole instead of being stored half-filled.
            If rigaErrata Then
                rrcd1.CancelUpdate()
            Else
                Cn_rcd1Update(rrcd1)
            End If
' Skipped rows also reach this check, so the limit is tested after every row.
salta:
            If Righe_saltate > 500 Then
                Exit For
            End If

        Next
        rrcd1.Close()
SaltaRiga:
        On Error GoTo Errorgesty
        ' Staged rows with no deposit and no withdrawal are removed, whether the amounts are zero
        ' or null.
        EseguiSQLComm("delete from contabilitaprogettoxls where importodepositi=0 and importoprelievi=0")
        EseguiSQLComm("delete from contabilitaprogettoxls where  importodepositi is null and importoprelievi is null")


        Close_rrcd()
1806:
        MyXl.Application.Visible = False

        CloseExcel()

        On Error Resume Next


        Exit Sub
SaltaRigaErr:
        rigaErrata = True
        Resume Next
' During cleanup any error is ignored and the next statement runs.
Errorgesty:
        Resume Next
Errorgesty1:
        MsgBox(Err.Description & " Err " & Str(Err.Number) & " in Import Rif da EXCEL")
        Resume Next
    End Sub
    ''' <summary>
    ''' Needs MyXl to hold an open Excel instance with an active sheet.
    ''' </summary>
    Public Sub ShowNameFromInsideXL()
        MsgBox("'" & MyXl.Application.ActiveSheet.NAME & "' is the currently active worksheet.")
    End Sub

End Module
