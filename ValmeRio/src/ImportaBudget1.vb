''' <summary>
''' Copies Excel worksheet rows into temporary tables whose names end with NomePc. Both subs open
''' the workbook with GetExcel, focus one sheet and add one record for each row from row 3 whose
''' first cell IsNt does not flag. They close the workbook with CloseExcel. Flagged rows count
''' toward a limit that ends the scan early, and row 10000 is always the last. ImportaBudget maps
''' columns to named fields and resumes past errors. ImportaAics copies 28 columns by position, sets
''' CDiretto, and passes errors on after closing Excel. Saltati and Rig are module state reset by
''' each call.
''' </summary>
Module ImportaBudget1
    Dim Saltati As Short
    Dim Rig As Short
    Dim Col As Short
    Public Sub ImportaBudget(ByRef NomeFileXls As String)
        On Error GoTo Errore_

        GetExcel(NomeFileXls)


        FocusSheet("Budget")
        Dim rs1 As ADODB.Recordset


        Saltati = 0
        rs1 = New ADODB.Recordset


        With rs1
            .Open("tempContiImportazione" & NomePc, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            Rig = 1

            ' Reading starts at row 3, so rows 1 and 2 are never imported.
            Rig = 3
            Do
                ' Col is raised before each read, so Titolo comes from column 1, dettaglio from
                ' column 2, and so on up to Budget12 from column 27.
                Col = 0
                If IsNt(MyXl.Application.Cells(Rig, 1).Value) Then

                    Saltati = Saltati + 1
                    ' Saltati counts every flagged row, not only consecutive ones, so the 201st
                    ' flagged row anywhere in the sheet ends the import.
                    If Saltati > 200 Then Exit Do
                Else
                    .AddNew()

                    Col = Col + 1
                    MyXl.Application.Cells(Rig, Col).select
                    Dim Cell As String = Trim(MyXl.Application.Cells(Rig, Col).Value)
                    .Fields("Titolo").Value = Cell

                    Col = Col + 1
                    Cell = Trim(MyXl.Application.Cells(Rig, Col).Value)
                    .Fields("dettaglio").Value = Cell

                    Col = Col + 1
                    Cell = Trim(MyXl.Application.Cells(Rig, Col).Value)
                    .Fields("bitem").Value = Cell

                    Col = Col + 1
                    ' The cell is cut to 100 characters before trimming, so the stored name can be
                    ' shorter than 100.
                    .Fields("nomeconto").Value = Trim(Left(MyXl.Application.Cells(Rig, Col).Value, 100))  '04/11/2013

                    Col = Col + 1
                    .Fields("PdC").Value = Trim(MyXl.Application.Cells(Rig, Col).Value)


                    Col = Col + 1
                    .Fields("UnMisura").Value = MyXl.Application.Cells(Rig, Col).Value

                    Col = Col + 1
                    .Fields("Quant").Value = MyXl.Application.Cells(Rig, Col).Value

                    Col = Col + 1
                    .Fields("Price").Value = MyXl.Application.Cells(Rig, Col).Value

                    Col = Col + 1
                    .Fields("IsoValuta").Value = Trim(MyXl.Application.Cells(Rig, Col).Value)

                    Col = Col + 1
                    ' Column 10 fills both BudgetProposal and BudgetApproved with the same value.
                    .Fields("BudgetProposal").Value = MyXl.Application.Cells(Rig, Col).Value  'Modifica del 13/10/2007
                    .Fields("BudgetApproved").Value = MyXl.Application.Cells(Rig, Col).Value

                    Col = Col + 1
                    .Fields("Revision1").Value = MyXl.Application.Cells(Rig, Col).Value
                    Col = Col + 1
                    .Fields("Revision2").Value = MyXl.Application.Cells(Rig, Col).Value
                    Col = Col + 1
                    .Fields("Revision3").Value = MyXl.Application.Cells(Rig, Col).Value
                    Col = Col + 1
                    .Fields("Revision4").Value = MyXl.Application.Cells(Rig, Col).Value
                    Col = Col + 1
                    .Fields("Revision5").Value = MyXl.Application.Cells(Rig, Col).Value

                    Col = Col + 1
                    .Fields("Budget1").Value = MyXl.Application.Cells(Rig, Col).Value

                    Col = Col + 1
                    .Fields("Budget2").Value = MyXl.Application.Cells(Rig, Col).Value

                    Col = Col + 1
                    .Fields("Budget3").Value = MyXl.Application.Cells(Rig, Col).Value

                    Col = Col + 1
                    .Fields("Budget4").Value = MyXl.Application.Cells(Rig, Col).Value

                    Col = Col + 1
                    .Fields("Budget5").Value = MyXl.Application.Cells(Rig, Col).Value

                    Col = Col + 1
                    .Fields("Budget6").Value = MyXl.Application.Cells(Rig, Col).Value

                    Col = Col + 1
                    .Fields("Budget7").Value = MyXl.Application.Cells(Rig, Col).Value
                    Col = Col + 1
                    .Fields("Budget8").Value = MyXl.Application.Cells(Rig, Col).Value
                    Col = Col + 1
                    .Fields("Budget9").Value = MyXl.Application.Cells(Rig, Col).Value
                    Col = Col + 1
                    .Fields("Budget10").Value = MyXl.Application.Cells(Rig, Col).Value

                    Col = Col + 1
                    .Fields("Budget11").Value = MyXl.Application.Cells(Rig, Col).Value
                    Col = Col + 1
                    .Fields("Budget12").Value = MyXl.Application.Cells(Rig, Col).Value
                    ' Each imported row is committed here, so rows written before an error stay in
                    ' the table.
                    .Update()
                End If
                Rig = Rig + 1
            Loop Until Rig > 10000
            .Close()
        End With
        CloseExcel()

        Exit Sub

Errore_:
        ' Resume Next continues after the failing statement, so a bad cell leaves that field unset
        ' and the scan goes on.
        Resume Next

    End Sub

    Public Sub ImportaAics(ByRef NomeFileXls As String)
        On Error GoTo Errore_

        GetExcel(NomeFileXls)


        FocusSheet("BudgetAICS")
        Dim rs1 As ADODB.Recordset


        Saltati = 0
        rs1 = New ADODB.Recordset


        With rs1
            .Open("tempAics" & NomePc, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            Rig = 1

            Rig = 3
            Do
                ' Here i is the column offset and Col is unused.
                i = 0
                If IsNt(MyXl.Application.Cells(Rig, 1).Value) Then

                    Saltati = Saltati + 1
                    ' The limit here is 20 flagged rows, compared with 200 in ImportaBudget.
                    If Saltati > 20 Then Exit Do
                Else
                    .AddNew()
                    i = 0
                    Do
                        ' Field i takes column i+1, so field 0 gets column 1 and field 27 gets
                        ' column 28. The table's field order must match the sheet's column order.
                        .Fields(i).Value = MyXl.Application.Cells(Rig, i + 1).Value
                        i = i + 1
                    Loop Until i > 27
                    .Update()
                End If
                Rig = Rig + 1
            Loop Until Rig > 10000
            .Close()
        End With
        CloseExcel()

        ' Only rows whose CDirettoA text sorts after a single space get CDiretto = 1.
        sql = "UPDATE tempAics" & NomePc & "  Set CDiretto = 1 where CDirettoA >' '"


        ' This runs only after the recordset and the workbook are closed.
        cn.Execute(sql)
        Exit Sub

Errore_:
        ' The error details are copied before CloseExcel, which may change Err.
        Dim NumErr As Integer = Err.Number
        Dim SrcErr As String = Err.Source
        Dim DescErr As String = Err.Description
        CloseExcel()
        ' The original error reaches the caller, and the workbook is already closed.
        Err.Raise(NumErr, SrcErr, DescErr)

    End Sub
End Module
