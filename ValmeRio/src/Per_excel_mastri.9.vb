' Fills the focused Excel sheet with the rows returned by the TblInput query, grouped by their
' first field, which sits under the Valuta heading. A project header built from the progetti table
' and the caller's dates fills rows 1 to 6, and the column headings go on row 7. The loop then
' writes each group as a highlighted title row, its data rows, and a Media row that averages
' columns 4 and 5. The routine relies on module state set elsewhere: the connection cn, the
' TblInput text, Id_Progetto, the shared recordset rrcd0, and the Excel objects MyXl and xlSheet.
Imports Microsoft.Office.Interop.Excel

Partial Module Per_excel_mastri

    ''' <summary>
    ''' Stringa first names the sheet for FocusSheet and is then reused for formula text, so on
    ''' return the caller's variable holds the last AVERAGE formula.
    ''' </summary>
    Public Sub Crea_Excel_Selezione_Cambi(ByRef Stringa As String, ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date)

        NumeroLivelli = 0

        Dim caselle(10) As Integer
        Dim Sin_label As Integer

        Dim m As Double
        Dim Riga, Riga1, n, j As Short
        Dim n_col As Integer
        Dim Pos_Art_Cod As Integer
        Dim Sin_Market_cod As Integer
        Dim MyProgetto As String
        Riga = 0
        Riga1 = 0
        n = 0
        Sin_Market_cod = 0
        Pos_Art_Cod = 0
        Sin_label = 0
        m = 0
        n_col = 0
        j = 0

        Dim RcdArticoli10 As New ADODB.Recordset

        MyXl.Application.Visible = True
        FocusSheet(Stringa)

        'Carica l'intestazione-------------------------------------------
        MyXl.Application.Cells.Select()
        xlSheet.Range("A1").Activate()
        ' Every cell is selected, so this becomes the base font for the whole sheet, size 8 after
        ' the second block; group title cells later raise their size to 12.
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
        m = 0
        n = 0

        RcdArticoli10 = New ADODB.Recordset
        ' Failures before this point, such as in FocusSheet or the font setup, are not handled
        ' here; from here on any error jumps to L1.
        On Error GoTo L1
        With RcdArticoli10
            .let_ActiveConnection(cn)
            .CursorType = ADODB.CursorTypeEnum.adOpenKeyset
            .LockType = ADODB.LockTypeEnum.adLockPessimistic
            .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            .Open(TblInput)
        End With
        Dim Old_Val As String, Old_size As Int16
        Old_Val = ""
        Old_size = 0

        TblInput2 = "Select * from progetti where id = " & Id_Progetto

        rrcd0.Open(TblInput2, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


        ' If no project matches Id_Progetto, reading its fields raises an error, so control goes
        ' to L1 and no header is written.
        rrcd0.MoveFirst()
        MyProgetto = rrcd0.Fields("number").Value

        If IsNt(rrcd0.Fields("projectlocation").Value) = False Then
            MyXl.Application.Cells(1, 2).Value = "Project Location :"
            MyXl.Application.Cells(1, 3).Value = rrcd0.Fields("projectlocation").Value
        End If
        If IsNt(rrcd0.Fields("kindofproject").Value) = False Then
            MyXl.Application.Cells(2, 2).Value = "Kind of Project"
            MyXl.Application.Cells(2, 3).Value = rrcd0.Fields("kindofproject").Value
        End If
        If IsNt(rrcd0.Fields("number").Value) = False Then
            MyXl.Application.Cells(4, 2).Value = "Project Number:"
            MyXl.Application.Cells(4, 3).Value = rrcd0.Fields("number").Value
        End If

        ' The duration takes DateArray elements 17 and 18; the extension text appears only when
        ' element 19 differs from element 18.
        MyXl.Application.Cells(5, 2).Value = "Project Duration: From" & DateArray(17) & " to " & DateArray(18)

        If DateArray(18) <> DateArray(19) Then
            MyXl.Application.Cells(5, 6).Value = "Extention to  " & DateArray(19)
        End If

        ' The period ends at DateArray(N_Interim - 1), so N_Interim must be at least 1; a value of
        ' 0 indexes -1 and sends control to L1.
        MyXl.Application.Cells(5, 8).Value = "Reporting period: From " & DateArray(17) & " to " & DateArray(N_Interim - 1)

        If IsLd("gestione_budgettabun") Then
        End If
        ' When a budget report form is loaded, its own start and end text overwrites the same
        ' cell; if both forms are loaded, the Extra form writes last.
        If IsLd("Gestione_BudgetReportAndSAL") Then
            MyXl.Application.Cells(5, 8).Value = "Reporting period: From " & Gestione_BudgetReportAndSAL.DataInizio.Text & " to " & Gestione_BudgetReportAndSAL.DataFine.Text
        End If
        If IsLd("Gestione_BudgetReportAndSALExtra") Then
            MyXl.Application.Cells(5, 8).Value = "Reporting period: From " & Gestione_BudgetReportAndSALExtra.DataInizio.Text & " to " & Gestione_BudgetReportAndSALExtra.DataFine.Text
        End If


        If IsNt(N_revisione) = False Then
            MyXl.Application.Cells(6, 2).Value = "Revision of Budget Nr. " & N_revisione
        End If

        rrcd0.Close()

        ' The headings fill columns 1 to 5 of row 7, which is the top of the area that gets
        ' borders later.
        n_col = 0
        n_col = n_col + 1
        MyXl.Application.Cells(7, n_col).Font.Bold = True
        MyXl.Application.Cells(7, n_col).Value = "Valuta"
        n_col = n_col + 1
        MyXl.Application.Cells(7, n_col).Font.Bold = True
        MyXl.Application.Cells(7, n_col).Value = "Data Inizio"
        n_col = n_col + 1
        MyXl.Application.Cells(7, n_col).Font.Bold = True
        MyXl.Application.Cells(7, n_col).Value = "Data Fine"
        n_col = n_col + 1
        MyXl.Application.Cells(7, n_col).Font.Bold = True
        MyXl.Application.Cells(7, n_col).Value = "Cambio applicato"
        n_col = n_col + 1
        MyXl.Application.Cells(7, n_col).Font.Bold = True
        MyXl.Application.Cells(7, n_col).Value = "Cambio Calcolato"

        n_col = n_col + 1
        n_col = 0
        ' Riga is incremented before each record is handled, so the first record is processed at
        ' row 9.
        Riga = 8
        Dim NumeroMchina As Integer


        NumeroMchina = 0

        While Not RcdArticoli10.EOF()
            With RcdArticoli10


                Riga = Riga + 1

                ' A change of key in field 0 closes the previous group with a Media row. Example:
                ' title at 9, Sin_label 8, data at rows 10 and 11. A third record with a new key
                ' arrives with Riga 12, so Old_size is 4 and Media at row 13 averages rows 9 to
                ' 12. AVERAGE ignores the blank title and spacer cells.
                If IsNt(Old_Val) = False And Old_Val <> RcdArticoli10.Fields(0).Value Then
                    Old_size = Riga - Sin_label
                    Stringa = "=Average(R[-" & Old_size & "]C:R[-1]C)"
                    Riga = Riga + 1
                    MyXl.Application.Cells(Riga, 2).Value = "Media"
                    MyXl.Application.Cells(Riga, 2).Font.Bold = True

                    MyXl.Application.Cells(Riga, 4).Value = Stringa
                    MyXl.Application.Cells(Riga, 4).Font.Bold = True

                    MyXl.Application.Cells(Riga, 5).Value = Stringa
                    MyXl.Application.Cells(Riga, 5).Font.Bold = True

                    ' Sin_label now marks the Media row, so the next range is measured from it.
                    ' The extra row leaves one blank line, putting the next title at 15 when Media
                    ' is at 13.
                    Sin_label = Riga
                    Riga = Riga + 2
                    ' Title highlighting covers columns 1 to Fields.Count - 1, while data runs to
                    ' column Fields.Count.
                    For n = 1 To (.Fields.Count - 1)
                        MyXl.Application.Cells(Riga, n).Select()
                        MyXl.Application.Cells(Riga, n).Font.Bold = True
                        With MyXl.Application.Selection.Font
                            .NAME = "Times New Roman"
                            .Size = 12
                        End With
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 33
                        End With
                    Next
                    Old_Val = RcdArticoli10.Fields(0).Value
                    MyXl.Application.Cells(Riga, 1).Value = RcdArticoli10.Fields(0).Value
                    MyXl.Application.Cells(Riga, 1).Font.Bold = True

                    Riga = Riga + 1

                End If
                ' This branch runs while IsNt still treats Old_Val as unset, before any group
                ' exists. It pins the first title to row 9 with Sin_label 8.
                If IsNt(Old_Val) Then

                    Sin_label = 8
                    Riga = 9

                    For n = 1 To (.Fields.Count - 1)
                        MyXl.Application.Cells(Riga, n).Select()
                        MyXl.Application.Cells(Riga, n).Font.Bold = True
                        With MyXl.Application.Selection.Font
                            .NAME = "Times New Roman"
                            .Size = 12
                        End With
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 33
                        End With
                    Next
                    Old_Val = RcdArticoli10.Fields(0).Value
                    MyXl.Application.Cells(Riga, 1).Value = RcdArticoli10.Fields(0).Value
                    MyXl.Application.Cells(Riga, 1).Font.Bold = True
                    Riga = Riga + 1

                End If
                ' Field 0 is skipped because it appears only on the group's title row; fields 1
                ' onward shift right by one column.
                n_col = 1
                For n = 1 To (.Fields.Count - 1)
                    n_col = n_col + 1
                    MyXl.Application.Cells(Riga, n_col).Value = .Fields(n).Value
                Next


            End With
            RcdArticoli10.MoveNext()
        End While
        ' After the loop Riga is the last data row rather than the row after it, so the range is
        ' one row shorter. With title 9 and data rows 10 and 11, Old_size = 11 - 8 = 3, and Media
        ' at 12 averages rows 9 to 11. With no records, Sin_label is still 0, so Media lands at
        ' row 9 and spans rows 1 to 8.
        Old_size = Riga - Sin_label

        Stringa = "=Average(R[-" & Old_size & "]C:R[-1]C)"
        Riga = Riga + 1
        caselle(NumeroMchina) = Riga
        If (NumeroMchina < 100) Then NumeroMchina = NumeroMchina + 1
        MyXl.Application.Cells(Riga, 2).Value = "Media"
        MyXl.Application.Cells(Riga, 2).Font.Bold = True

        MyXl.Application.Cells(Riga, 4).Value = Stringa
        MyXl.Application.Cells(Riga, 4).Font.Bold = True

        MyXl.Application.Cells(Riga, 5).Value = Stringa
        MyXl.Application.Cells(Riga, 5).Font.Bold = True

        RcdArticoli10.Close()

        ' Borders span from the row-7 headings to the final Media row, out to the column
        ' Lettera(5) gives. Diagonals are cleared, and the outer edges and inner verticals get
        ' thin automatic-colour lines.
        xlSheet.Range("A7:" & Lettera(5) & Riga).Select()
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlDiagonalDown)
            .LineStyle = Microsoft.Office.Interop.Excel.Constants.xlNone
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlDiagonalUp)
            .LineStyle = Microsoft.Office.Interop.Excel.Constants.xlNone
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlEdgeLeft)
            .LineStyle = XlLineStyle.xlContinuous
            .Weight = XlBorderWeight.xlThin
            .ColorIndex = Microsoft.Office.Interop.Excel.Constants.xlAutomatic
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlEdgeTop)
            .LineStyle = XlLineStyle.xlContinuous
            .Weight = XlBorderWeight.xlThin
            .ColorIndex = Microsoft.Office.Interop.Excel.Constants.xlAutomatic
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlEdgeBottom)
            .LineStyle = XlLineStyle.xlContinuous
            .Weight = XlBorderWeight.xlThin
            .ColorIndex = Microsoft.Office.Interop.Excel.Constants.xlAutomatic
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlEdgeRight)
            .LineStyle = XlLineStyle.xlContinuous
            .Weight = XlBorderWeight.xlThin
            .ColorIndex = Microsoft.Office.Interop.Excel.Constants.xlAutomatic
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlInsideVertical)
            .LineStyle = XlLineStyle.xlContinuous
            .Weight = XlBorderWeight.xlThin
            .ColorIndex = Microsoft.Office.Interop.Excel.Constants.xlAutomatic
        End With
        With MyXl.Application.Selection.Borders(XlBordersIndex.xlInsideHorizontal)
        End With

L0:
        Exit Sub
' L1 checks the adStateOpen bit, so it closes only the recordsets that actually opened before the
' failure. Resume L0 then clears the error and leaves through the single exit.
L1:
        If (RcdArticoli10.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then RcdArticoli10.Close()
        If (rrcd0.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then rrcd0.Close()
        Resume L0

    End Sub

End Module
