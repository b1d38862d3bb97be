''' <summary>
''' Shuts down the Excel automation objects MyXl and xlBook, which are held outside this module. It
''' saves and closes the workbook, quits the application and releases both references. Errors go to
''' label L2, which acts on the error number and retries through iTries.
''' </summary>
Module ModuloExcel
    Public Function Chiusura_Excel()
        '**************************************************************************************************************
        '* Procedure: Chiusura_Excel
        '**************************************************************************************************************

        Err.Clear()
        iTries = 0
        On Error Resume Next
        ' Failures while toggling visibility are ignored.
        MyXl.Application.Visible = False
        MyXl.Application.Visible = True
        On Error GoTo L2
        ' Close(True) saves changes; an error here jumps to L2.
        xlBook.Close(True)
        Stringa = Err.Number
        On Error GoTo L2
        xlBook = Nothing
        MyXl.Application.Quit()
        MyXl = Nothing
        Stringa = Err.Number
        On Error GoTo L1
        If Not MyXl Is Nothing Then MyXl.Application.Quit()
        Exit Function
L2:
        Select Case Err.Number
            Case 440
                ' For error 440, it forces a quit, drops the references and repeats the failing
                ' statement, up to four retries; on the fifth error it only quits.
                iTries = iTries + 1
                If iTries < 5 Then
                    On Error Resume Next
                    MyXl.Application.Quit()
                    xlBook = Nothing
                    MyXl = Nothing
                    Resume
                Else
                    On Error Resume Next
                    MyXl.Application.Quit()
                End If
            Case 361
                On Error Resume Next
                MyXl.Application.Quit()
            Case 364
                On Error Resume Next
                MyXl.Application.Quit()
            Case Else
                Stringa = Err.Number
                iTries = iTries + 1
                If iTries < 5 Then
                    ' For other errors, it tries to close without saving, quits and retries; after
                    ' five tries it makes repeated unsaved closes with errors ignored, then clears
                    ' Err.
                    On Error GoTo L0
                    xlBook.Close(False)
L0:
                    MyXl.Application.Quit()
                    Resume
                End If
                On Error Resume Next
                xlBook.Close(False)
                On Error Resume Next
                xlBook.Close(False)
                xlBook.Close(False)
                MyXl = Nothing
                Err.Clear()
        End Select
L1:
    End Function
End Module
