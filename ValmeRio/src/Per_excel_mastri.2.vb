' Fills an Excel sheet with a project report: a header built from the project record, one row per
' template record laid out in a fixed column pattern, then input records placed to the right, with
' thin borders drawn around the filled block. The code depends on module-level state being set
' before the call: the Excel objects MyXl and xlSheet, the connection cn, the query sources
' TblInput and TblInput2, the shared recordset rrcd0, and the ids Id_Progetto and Id_Valuta. Both
' recordsets are opened, read and closed one after another. Any runtime error is sent to a single
' handler at the end of the routine.
Imports Microsoft.Office.Interop.Excel
Partial Module Per_excel_mastri

    ''' <summary>
    ''' Stringa is passed to FocusSheet, N_revisione goes into the header text, and DateArray is
    ''' read at indices 17, 18, 19 and N_Interim - 1. All four parameters are ByRef, but none is
    ''' reassigned here.
    ''' </summary>
    Public Sub Crea_Excel_Selezione_SF(ByRef Stringa As String, ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date)
        Dim inizio1 As Short
        Dim Inizio3 As Integer
        Dim fine1 As Short
        Dim Passo3 As Short = 0
        Dim fine2, fine3 As Short
        Dim passo1 As Short = 0
        Dim rst_templates As ADODB.Recordset
        Dim j2, j3 As Integer
        Dim Zebra1 As Integer = 0
        fine2 = 0
        fine1 = 0
        fine3 = 0
        Zebra1 = 0
        Inizio3 = 0
        j3 = 0
        j2 = 0
        rst_templates = New ADODB.Recordset
        MyXl.Application.Visible = True
   
        Call FocusSheet(Stringa)

        ' Selecting every cell and then activating A1 keeps the whole-sheet selection, so the font
        ' settings below apply to every cell of the sheet.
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
        ' Repeats the previous font block and adds size 8, so the sheet ends up in Times New Roman
        ' 8.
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
        passo1 = 0
        rst_templates = New ADODB.Recordset
        ' From here any runtime error jumps to errori, which closes the open recordsets and
        ' raises the error to the caller, so the remaining cells and borders are not written.
        On Error GoTo errori
        ' Errors raised above this point, such as in FocusSheet or in the font settings, propagate
        ' without going through the handler.
        rst_templates.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
        tblinput1 = "Select * from progetti where id = " & Id_Progetto
        rrcd0.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' MoveFirst on an empty keyset recordset raises an ADO error, so an Id_Progetto with no
        ' project row goes straight to the handler.
        rrcd0.MoveFirst()
        If Not IsNt(rrcd0.Fields("projectlocation").Value) Then
            MyXl.Application.Cells(1, 2).Value = "Project Location :"
            MyXl.Application.Cells(1, 3).Value = rrcd0.Fields("projectlocation").Value
        End If
        If Not IsNt(rrcd0.Fields("kindofproject").Value) Then
            MyXl.Application.Cells(2, 2).Value = "Kind of Project"
            MyXl.Application.Cells(2, 3).Value = rrcd0.Fields("kindofproject").Value
        End If
        If Not IsNt(rrcd0.Fields("number").Value) Then
            MyXl.Application.Cells(4, 2).Value = "Project Number:"
            MyXl.Application.Cells(4, 3).Value = rrcd0.Fields("number").Value
        End If
        ' DateArray(17) and DateArray(18) give the project start and end. Cell F5 shows
        ' DateArray(19) only when it differs from DateArray(18).
        MyXl.Application.Cells(5, 2).Value = "Project Duration: From " & DateArray(17) & " to " & DateArray(18)
        If DateArray(18) <> DateArray(19) Then MyXl.Application.Cells(5, 6).Value = "Extention to  " & DateArray(19)
        ' The reporting period ends at DateArray(N_Interim - 1). For example, N_Interim = 3 reads
        ' DateArray(2), while N_Interim = 0 gives index -1, which raises an error and goes to the
        ' handler.
        MyXl.Application.Cells(7, 2).Value = "Reporting period: From " & DateArray(17) & " to " & DateArray(N_Interim - 1)
        If Not IsNt(N_revisione) Then MyXl.Application.Cells(6, 2).Value = "Revision of Budget Nr. " & N_revisione
        ' rrcd0 is closed here, so if a later error occurs, the handler's open-state check skips
        ' it.
        rrcd0.Close()
        MyXl.Application.Cells(1, 17).Font.Bold = True
        ' The currency description from CaricaValore is written in bold twice, at Q1 and at U2.
        MyXl.Application.Cells(1, 17).Value = CaricaValore("valute", "descrizione", "id", Id_Valuta)
        MyXl.Application.Cells(2, 21).Font.Bold = True
        MyXl.Application.Cells(2, 21).Value = CaricaValore("valute", "descrizione", "id", Id_Valuta)

        j2 = 0
        j2 = 0
        ' Starting j3 at 14 puts the first template row on row 15. With no template rows, j3 stays
        ' 14 and j2 stays 0.
        j3 = 14
        While Not rst_templates.EOF

            With rst_templates
                j3 = j3 + 1
                j2 = 0
                passo1 = 0
                ' This loop runs only once, because passo1 becomes 1 and the Until test is already
                ' true. Field 0 goes to column 1, and field 1 is never written.
                Do
                    j2 = j2 + 1
                    ' Traced for one record, fields 2-5 fill columns 2-5 and fields 6-9 fill
                    ' columns 7-10. Fields 10-17 fill 13-20, 18-21 fill 23-26, 22-25 fill 28-31,
                    ' 26-29 fill 33-36 and 30-33 fill 39-42.
                    MyXl.Application.Cells(j3, j2).Value = rst_templates.Fields(passo1).Value
                    passo1 = passo1 + 1
                Loop Until passo1 > 0
                passo1 = 2
                Do
                    j2 = j2 + 1
                    MyXl.Application.Cells(j3, j2).Value = rst_templates.Fields(passo1).Value
                    passo1 = passo1 + 1
                Loop Until passo1 > 5
                j2 = j2 + 1
                ' Field 0 is repeated at the start of each block, landing in columns 6, 12, 22,
                ' 27, 32 and 38.
                MyXl.Application.Cells(j3, j2).Value = rst_templates.Fields(0).Value
                passo1 = 6
                Do
                    j2 = j2 + 1
                    MyXl.Application.Cells(j3, j2).Value = rst_templates.Fields(passo1).Value
                    passo1 = passo1 + 1
                Loop Until passo1 > 9
                ' The double increment leaves column 11 empty. The same pattern leaves columns 21
                ' and 37 empty.
                j2 = j2 + 1
                j2 = j2 + 1
                MyXl.Application.Cells(j3, j2).Value = rst_templates.Fields(0).Value
                passo1 = 10
                Do
                    j2 = j2 + 1
                    MyXl.Application.Cells(j3, j2).Value = rst_templates.Fields(passo1).Value
                    passo1 = passo1 + 1
                Loop Until passo1 > 17
                j2 = j2 + 1
                j2 = j2 + 1
                MyXl.Application.Cells(j3, j2).Value = rst_templates.Fields(0).Value
                passo1 = 18
                Do
                    j2 = j2 + 1
                    MyXl.Application.Cells(j3, j2).Value = rst_templates.Fields(passo1).Value
                    passo1 = passo1 + 1
                Loop Until passo1 > 21
                j2 = j2 + 1
                MyXl.Application.Cells(j3, j2).Value = rst_templates.Fields(0).Value
                passo1 = 22
                Do
                    j2 = j2 + 1
                    MyXl.Application.Cells(j3, j2).Value = rst_templates.Fields(passo1).Value
                    passo1 = passo1 + 1
                Loop Until passo1 > 25
                j2 = j2 + 1
                MyXl.Application.Cells(j3, j2).Value = rst_templates.Fields(0).Value
                passo1 = 26
                Do
                    j2 = j2 + 1
                    MyXl.Application.Cells(j3, j2).Value = rst_templates.Fields(passo1).Value
                    passo1 = passo1 + 1
                Loop Until passo1 > 29
                j2 = j2 + 1
                j2 = j2 + 1
                MyXl.Application.Cells(j3, j2).Value = rst_templates.Fields(0).Value
                passo1 = 30
                Do
                    j2 = j2 + 1
                    MyXl.Application.Cells(j3, j2).Value = rst_templates.Fields(passo1).Value
                    passo1 = passo1 + 1
                Loop Until passo1 > 33
                ' Field 34 is skipped and field 35 lands in column 43. So after any template row,
                ' j2 ends at 43.
                passo1 = 35
                Do
                    j2 = j2 + 1
                    MyXl.Application.Cells(j3, j2).Value = rst_templates.Fields(passo1).Value
                    passo1 = passo1 + 1
                Loop Until passo1 > 35

            End With
            rst_templates.MoveNext()

        End While
        rst_templates.Close()
        ' CShort raises an overflow once j3 passes 32767, which sends control to the handler.
        inizio1 = CShort(j3)
        ' The bordered block runs from A7 down to the last template row (inizio1). Its right edge
        ' is the column Lettera gives for j2, which is 43 after any template row.
        xlSheet.Range("A7:" & Lettera(j2) & inizio1).Select()
        ' Diagonal borders are removed, while the four outer edges and the inner verticals get
        ' thin continuous lines in automatic colour.
        MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlDiagonalDown).LineStyle = Microsoft.Office.Interop.Excel.Constants.xlNone
        MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlDiagonalUp).LineStyle = Microsoft.Office.Interop.Excel.Constants.xlNone
        With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft)
            .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
            .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
            .ColorIndex = Microsoft.Office.Interop.Excel.Constants.xlAutomatic
        End With

        With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop)
            .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
            .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
            .ColorIndex = Microsoft.Office.Interop.Excel.Constants.xlAutomatic
        End With
        With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom)
            .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
            .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
            .ColorIndex = Microsoft.Office.Interop.Excel.Constants.xlAutomatic
        End With
        With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight)
            .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
            .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
            .ColorIndex = Microsoft.Office.Interop.Excel.Constants.xlAutomatic
        End With

        With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideVertical)
            .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
            .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
            .ColorIndex = Microsoft.Office.Interop.Excel.Constants.xlAutomatic
        End With
        With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideHorizontal)
        End With
        'INSERIAMO GLI INPUT
        With rst_templates
            ' The same recordset object is reopened with the properties set first. Open is then
            ' given only the source, so it uses the connection, cursor and lock settings above.
            .let_ActiveConnection(cn)
            .CursorType = ADODB.CursorTypeEnum.adOpenKeyset
            .LockType = ADODB.LockTypeEnum.adLockPessimistic
            .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            .Open(TblInput2)

        End With
        ' Input rows start on row 3, and their fields fill columns 18 onward in field order. For
        ' example, with 20 fields a row fills columns 18-37 and leaves j2 at 37.
        j3 = 2
        While Not rst_templates.EOF

            With rst_templates
                j3 = j3 + 1
                j2 = 17
                ' Fields.Count sets the width, so the column span follows whatever columns
                ' TblInput2 returns.
                For passo1 = 0 To rst_templates.Fields.Count - 1
                    j2 = j2 + 1
                    MyXl.Application.Cells(j3, j2).Value = rst_templates.Fields(passo1).Value
                Next
            End With
            rst_templates.MoveNext()

        End While
        rst_templates.Close()
        ' This range reuses inizio1, so its bottom is still the last template row. The right edge
        ' comes from j2 as the input loop left it. If TblInput2 returns no rows, j2 stays 43 and
        ' the same block is bordered again.
        xlSheet.Range("A7:" & Lettera(j2) & inizio1).Select()
        MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlDiagonalDown).LineStyle = Microsoft.Office.Interop.Excel.Constants.xlNone
        MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlDiagonalUp).LineStyle = Microsoft.Office.Interop.Excel.Constants.xlNone
        With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeLeft)
            .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
            .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
            .ColorIndex = Microsoft.Office.Interop.Excel.Constants.xlAutomatic
        End With

        With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeTop)
            .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
            .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
            .ColorIndex = Microsoft.Office.Interop.Excel.Constants.xlAutomatic
        End With
        With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeBottom)
            .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
            .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
            .ColorIndex = Microsoft.Office.Interop.Excel.Constants.xlAutomatic
        End With
        With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlEdgeRight)
            .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
            .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
            .ColorIndex = Microsoft.Office.Interop.Excel.Constants.xlAutomatic
        End With

        With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideVertical)
            .LineStyle = Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous
            .Weight = Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin
            .ColorIndex = Microsoft.Office.Interop.Excel.Constants.xlAutomatic
        End With
        With MyXl.Application.Selection.Borders(Microsoft.Office.Interop.Excel.XlBordersIndex.xlInsideHorizontal)
        End With
uscita:
        Exit Sub
errori:
        ' Testing the adStateOpen bit avoids calling Close on a recordset that is already closed.
        ' Such a call would raise a new error inside the handler and replace the original one.
        If (rst_templates.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then rst_templates.Close()
        If (rrcd0.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then rrcd0.Close()
        ' The original error number, source and description are passed on unchanged to the caller.
        Err.Raise(Err.Number, Err.Source, Err.Description)
        Resume uscita
    End Sub
End Module
