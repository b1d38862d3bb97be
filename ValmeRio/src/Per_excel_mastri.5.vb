' Builds a detail-of-movements report on the "DettaglioMovimenti" Excel sheet from the records
' returned by the shared query TblInput. It writes the project header from the progetti table and
' a bold column-header row 7, then one row per record grouped by field 2. Each group gets a
' coloured title row, a page break and a SUM subtotal row, and a grand-total row adds all
' subtotals at the end. The shared objects MyXl, xlSheet, cn, rrcd0 and the selected sheet must
' already be set up before the call. Column positions are hard-coded, so the header and data
' layouts only line up for one query shape.
Partial Module Per_excel_mastri
    ''' <summary>
    ''' DateArray is indexed directly at 17, 18, 19 and N_Interim - 1, so it must be at least that
    ''' long. Stringa is ByRef, so the caller's variable ends up holding the last formula written,
    ''' which is the grand-total formula.
    ''' </summary>
    Public Sub Crea_Excel_DettUe(ByRef Stringa As String, ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date, Optional ByRef DataInizio As Date = Nothing, Optional ByRef DataFine As Date = Nothing)
        Dim I As Integer


        Dim App As Double
        NumeroLivelli = 0
        Dim Quanti As Decimal

        Dim CC As Short

        Dim riga As Short

        Dim key As Integer
        Dim Totale(500) As Integer
        CC = 0
        Dim K As Short = 0
        Dim rstSommario_crt As ADODB.Recordset
        Dim RR As Short
        Dim RP As Short
        Dim M2 As Short
        Dim kp As Short
        RP = 0
        M2 = 0
        I = 0
        App = 0
        kp = 0
        RR = 0
        rstSommario_crt = New ADODB.Recordset

        MyXl.Application.Visible = 1
        FocusSheet("DettaglioMovimenti")
        ' Selecting every cell makes the following Selection.Font blocks apply to the whole sheet;
        ' the second block fixes the base size at 8 points.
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
        App = 0
        RP = 0

        Dim Rst As ADODB.Recordset
        Rst = New ADODB.Recordset
        ' From here on, any runtime error shows its description and resumes at the next statement.
        ' A missing project row or field therefore produces message boxes but does not stop the
        ' sheet.
        On Error GoTo ErrGrid


        ' A client-side keyset cursor is used, so the records are read forward once with MoveNext
        ' and EOF.
        With Rst
            .ActiveConnection = cn
            .CursorType = ADODB.CursorTypeEnum.adOpenKeyset
            .LockType = ADODB.LockTypeEnum.adLockPessimistic
            .CursorLocation = ADODB.CursorLocationEnum.adUseClient
            .Open(TblInput)
        End With
        ' The method exits with nothing written below the font setup if the query could not be
        ' opened.
        If Rst.State = ADODB.ObjectStateEnum.adStateClosed Then Exit Sub
        Dim NomeProgetto As String
        Dim ProjectNumber As String
        Dim ProjectLocation As String
        Dim ProjectDuration As String
        ' rrcd0 is a shared recordset; it is opened only for the project header and closed again
        ' before the detail loop.
        tblinput1 = "Select * from progetti where id = " & VariabiliComuni.id_progetto
        rrcd0.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        rrcd0.MoveFirst()
        Dim App1 As String
        Dim kindofproject As String

        NomeProgetto = ""
        ProjectNumber = ""
        ProjectLocation = ""
        ProjectDuration = ""
        kindofproject = ""
        App1 = rrcd0.Fields("number").Value

        If IsNothing.IsNt(rrcd0.Fields("projectlocation").Value) = False Then
            MyXl.Application.Cells(1, 2).Value = "Project Location :"
            MyXl.Application.Cells(1, 3).Value = rrcd0.Fields("projectlocation").Value
        End If
        If IsNothing.IsNt(rrcd0.Fields("kindofproject").Value) = False Then
            MyXl.Application.Cells(2, 2).Value = "Kind of Project"
            MyXl.Application.Cells(2, 3).Value = rrcd0.Fields("kindofproject").Value
        End If
        If IsNothing.IsNt(rrcd0.Fields("number").Value) = False Then
            MyXl.Application.Cells(4, 2).Value = "Project Number:"
            MyXl.Application.Cells(4, 3).Value = rrcd0.Fields("number").Value
        End If
        ' DateArray(17) is the start date and DateArray(18) the end date; DateArray(19) is shown
        ' as an extension only when it differs from DateArray(18).
        MyXl.Application.Cells(5, 2).Value = "Project Duration: From" & DateArray(17) & " to " & DateArray(18)
        If DateArray(18) <> DateArray(19) Then
            MyXl.Application.Cells(5, 6).Value = "Extention to  " & DateArray(19)
        End If
        ' This default period end uses DateArray(N_Interim - 1). The two checks below overwrite
        ' the same cell with the date boxes of whichever budget form IsLD reports; if both apply,
        ' the later one wins.
        MyXl.Application.Cells(5, 8).Value = "Reporting period: From " & DateArray(17) & " to " & DateArray(N_Interim - 1)
        If IsLD("gestione_budgettabun") Then

        End If
        If IsLD("Gestione_BudgetReportAndSAL") Then
            MyXl.Application.Cells(5, 8).Value = "Reporting period: From " & Gestione_BudgetReportAndSAL.DataInizio.Text & " to " & Gestione_BudgetReportAndSAL.DataFine.Text
        End If
        If IsLD("Gestione_BudgetReportAndSALExtra") Then
            MyXl.Application.Cells(5, 8).Value = "Reporting period: From " & Gestione_BudgetReportAndSALExtra.DataInizio.Text & " to " & Gestione_BudgetReportAndSALExtra.DataFine.Text
        End If
        If IsNothing.IsNt(N_revisione) = False Then
            MyXl.Application.Cells(6, 2).Value = "Revision of Budget Nr. " & N_revisione
        End If
        rrcd0.Close()

        Dim w As Short
        K = 0
        Dim J As Short
        J = 0
        w = 0
        riga = 8

        key = 0
        I = 0

        Dim KK As Integer

        CC = 0
        Dim z As Short
        Dim Somma As Short
        z = 0
        Somma = 0
        J = 0

        ' Fields 1 to 5 become header columns 1 to 5. Field 0 gets no column of its own and
        ' appears only in the group title rows.
        K = 1
        Do
            CC = CC + 1

            MyXl.Application.Cells(7, CC).Font.Bold = True

            MyXl.Application.Cells(7, CC).Value = Rst.Fields(K).Name

            K = K + 1
        Loop While K <= 4
        K = 5

        Do
            CC = CC + 1

            MyXl.Application.Cells(7, CC).Font.Bold = True
            MyXl.Application.Cells(7, CC).Value = Rst.Fields(K).Name

            K = K + 1
        Loop While K <= 5

        ' The number of columns written here depends on the field count. With 17 fields, fields 6
        ' to 10 fill columns 6 to 10 and column 10 is renamed "Progr.". The labels that follow
        ' then land on columns 11 to 18, matching the fixed data layout below.
        For K = 6 To Rst.Fields.Count - 7

            CC = CC + 1
            MyXl.Application.Cells(7, CC).Font.Bold = True

            MyXl.Application.Cells(7, CC).Value = Rst.Fields(K).Name
        Next K
        ' This overwrites the header of the last column written by the loop, or column 5 when the
        ' loop does not run.
        MyXl.Application.Cells(7, CC).Font.Bold = True
        MyXl.Application.Cells(7, CC).Value = "Progr."
        K = 9  '' tipoiva
        CC = CC + 1
        MyXl.Application.Cells(7, CC).Font.Bold = True
        MyXl.Application.Cells(7, CC).Value = Rst.Fields(K).Name

        CC = CC + 1
        MyXl.Application.Cells(7, CC).Font.Bold = True
        MyXl.Application.Cells(7, CC).Value = "Progr. in " & CaricaValore("valute", "descrizione", "id", VariabiliComuni.Id_Valuta)
        CC = CC + 1
        MyXl.Application.Cells(7, CC).Font.Bold = True
        MyXl.Application.Cells(7, CC).Value = "Exchange Rate"

        CC = CC + 1
        MyXl.Application.Cells(7, CC).Font.Bold = True
        MyXl.Application.Cells(7, CC).Value = "Sez.Iva"

        CC = CC + 1
        MyXl.Application.Cells(7, CC).Font.Bold = True
        MyXl.Application.Cells(7, CC).Value = "Tipo"

        CC = CC + 1
        MyXl.Application.Cells(7, CC).Font.Bold = True
        MyXl.Application.Cells(7, CC).Value = "Prot."


        CC = CC + 1
        MyXl.Application.Cells(7, CC).Font.Bold = True
        MyXl.Application.Cells(7, CC).Value = "Nr. Fattura"


        CC = CC + 1
        MyXl.Application.Cells(7, CC).Font.Bold = True
        MyXl.Application.Cells(7, CC).Value = "Data Fatt."

        ' Column 11 always holds field 10 in the data rows, so its header is forced to the
        ' currency description whatever the loop above wrote there.
        MyXl.Application.Cells(7, 11).Font.Bold = True
        MyXl.Application.Cells(7, 11).Value = CaricaValore("valute", "descrizione", "id", VariabiliComuni.Id_Valuta)
        MyXl.Application.Cells(5, 7).Font.Bold = True
        MyXl.Application.Cells(5, 7).Value = "Currency : " & CaricaValore("valute", "descrizione", "id", VariabiliComuni.Id_Valuta)
        CC = 0
        riga = 8
        Dim L As Integer
        L = 0

        ' riga is advanced before each record, so a blank row stays between the last data row and
        ' a subtotal. The subtotal range still covers it.
        Do While Not Rst.EOF

            With Rst
                riga = riga + 1



                ' A change in field 2 closes the current group. J is the row above the group's
                ' first row. Example: with J = 8, a title on row 9 and data on rows 10 to 12, the
                ' next record makes riga 13. Then z = 5, the subtotal goes on row 14 and sums rows
                ' 9 to 13.
                If IsNothing.IsNt(NomeProgetto) = False And NomeProgetto <> Rst.Fields(2).Value Then
                    z = riga - J
                    Stringa = "=SUM(R[-" & z & "]C:R[-1]C)"
                    riga = riga + 1
                    ' Subtotal rows are recorded for the grand total. L stops at 500, so any
                    ' further subtotals keep overwriting Totale(500).
                    Totale(L) = riga
                    If L < 500 Then L = L + 1
                    MyXl.Application.Cells(riga, 6).Value = "Total"
                    MyXl.Application.Cells(riga, 6).Font.Bold = True
                    MyXl.Application.Cells(riga, 9).Value = Stringa
                    MyXl.Application.Cells(riga, 9).Font.Bold = True
                    MyXl.Application.Cells(riga, 11).Value = Stringa
                    MyXl.Application.Cells(riga, 11).Font.Bold = True
                    ' The new group starts after this subtotal. The title goes two rows down (row
                    ' 16 in the example) and gets a page break above it.
                    J = riga
                    riga = riga + 2
                    K = 1
                    Do
                        MyXl.Application.Cells(riga, K).Select()
                        MyXl.Application.Cells(riga, K).Font.Bold = True
                        With MyXl.Application.Selection.Font
                            .NAME = "Times New Roman"
                            .Size = 12
                        End With
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 33
                        End With

                        K = K + 1
                    Loop While K <= 11
                    MyXl.Application.Cells(riga, 1).Select()
                    MyXl.Application.ActiveWindow.SelectedSheets.HPageBreaks.Add(MyXl.Application.ActiveCell)
                    NomeProgetto = .Fields(2).Value
                    MyXl.Application.Cells(riga, 1).Value = .Fields(1).Value
                    MyXl.Application.Cells(riga, 1).Font.Bold = True
                    MyXl.Application.Cells(riga, 5).Value = "Budget Item"
                    MyXl.Application.Cells(riga, 5).Font.Bold = True
                    MyXl.Application.Cells(riga, 6).Value = .Fields(1).Value & " " & .Fields(0).Value
                    MyXl.Application.Cells(riga, 6).Font.Bold = True
                    riga = riga + 1
                End If

                ' This runs only for the first record, while NomeProgetto has not been set yet. It
                ' places the first group title on row 9 with J = 8, and does not add a subtotal or
                ' page break.
                If IsNothing.IsNt(NomeProgetto) Then
                    J = 8
                    riga = 9
                    K = 1
                    Do
                        MyXl.Application.Cells(riga, K).Select()
                        MyXl.Application.Cells(riga, K).Font.Bold = True

                        With MyXl.Application.Selection.Font
                            .NAME = "Times New Roman"
                            .Size = 12
                        End With
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 33
                        End With


                        K = K + 1
                    Loop While K <= 11
                    NomeProgetto = .Fields(2).Value
                    MyXl.Application.Cells(riga, 1).Value = .Fields(1).Value
                    MyXl.Application.Cells(riga, 1).Font.Bold = True
                    MyXl.Application.Cells(riga, 5).Value = "Budget Item"
                    MyXl.Application.Cells(riga, 5).Font.Bold = True
                    MyXl.Application.Cells(riga, 6).Value = .Fields(1).Value & " " & .Fields(0).Value
                    MyXl.Application.Cells(riga, 6).Font.Bold = True
                    riga = riga + 1
                End If
                MyXl.Application.Cells(riga, 1).Select()


                ' The data row layout is fixed. Columns 1 to 8 come from fields 1 to 8, column 9
                ' is Amount and column 10 is left empty but coloured. Column 11 is field 10,
                ' column 12 a running total, column 13 an exchange rate, and columns 14 to 18 hold
                ' VAT and invoice data.
                CC = 0
                K = 1
                Do
                    CC = CC + 1
                    MyXl.Application.Cells(riga, CC).Value = .Fields(K).Value
                    If K = 5 Then
                        ' Field 5 is shown followed by the "città" value that CaricaValore returns
                        ' for the record's idsede.
                        MyXl.Application.Cells(riga, CC).Value = .Fields(K).Value & " " & CaricaValore("elencosedi", "città", "Idsede", .Fields("idsede").Value)
                        KK = KK + 1
                    End If
                    K = K + 1
                Loop While K <= 5
                K = 6
                Do
                    CC = CC + 1

                    MyXl.Application.Cells(riga, CC).Value = .Fields(K).Value

                    K = K + 1
                Loop While K <= 8
                CC = CC + 1
                MyXl.Application.Cells(riga, CC).Value = .Fields("Amount").Value
                CC = CC + 1

                MyXl.Application.Cells(riga, CC).Font.Bold = True
                MyXl.Application.Cells(riga, CC).Interior.ColorIndex = 34

                K = 10
                CC = CC + 1
                MyXl.Application.Cells(riga, CC).Value = .Fields(K).Value
                CC = CC + 1
                ' This is the running total: the cell above in the same column plus column 11 of
                ' this row. On a group's first data row, the cell above is the title row's blank
                ' cell.
                Stringa = "=R[-1]C+RC[-1]"
                MyXl.Application.Cells(riga, CC).Value = Stringa
                MyXl.Application.Cells(riga, CC).Font.Bold = True
                MyXl.Application.Cells(riga, CC).Interior.ColorIndex = 34
                CC = CC + 1
                ' CC - 2 is column 11 and CC - 4 is column 9, so the rate is Amount divided by
                ' field 10. It falls back to 1 when field 10 is empty. The check below also sets
                ' it to 1 when Amount is empty, so an empty Amount always wins.
                If IsNothing.IsNt(MyXl.Application.Cells(riga, CC - 2).Value) = False Then

                    Stringa = "=RC[-4]/RC[-2]"
                Else
                    Stringa = "1"

                End If
                If IsNothing.IsNt(MyXl.Application.Cells(riga, CC - 4).Value) Then

                    Stringa = "1"
                End If

                MyXl.Application.Cells(riga, CC).Value = Stringa
                MyXl.Application.Cells(riga, CC).Font.Bold = True
                CC = CC + 1

                ' The last five columns come from fields read by name rather than by position.
                MyXl.Application.Cells(riga, CC).Value = .Fields("SezIva").Value
                CC = CC + 1

                MyXl.Application.Cells(riga, CC).Value = .Fields("tipoiva").Value
                CC = CC + 1
                MyXl.Application.Cells(riga, CC).Value = .Fields("NumeroFattura").Value
                CC = CC + 1
                MyXl.Application.Cells(riga, CC).Value = .Fields("NumerofatturaAcquisto").Value
                CC = CC + 1
                MyXl.Application.Cells(riga, CC).Value = .Fields("Data doc").Value

            End With
            Quanti = 0
            Rst.MoveNext()
        Loop
        ' This closes the last group the same way as a field 2 change, since no further record
        ' will trigger it.
        z = riga - J
        Stringa = "=SUM(R[-" & z & "]C:R[-1]C)"
        riga = riga + 1
        Totale(L) = riga
        If L < 500 Then L = L + 1
        MyXl.Application.Cells(riga, 6).Value = "Total"
        MyXl.Application.Cells(riga, 6).Font.Bold = True
        MyXl.Application.Cells(riga, 9).Value = Stringa
        MyXl.Application.Cells(riga, 9).Font.Bold = True
        MyXl.Application.Cells(riga, 11).Value = Stringa
        MyXl.Application.Cells(riga, 11).Font.Bold = True
        riga = riga + 2
        ' The grand-total formula is built from relative references to each recorded subtotal row.
        ' Example: subtotals on rows 14 and 20 with the total on row 22 give "=(R[-8]C)+(R[-2]C)".
        z = 2
        Stringa = "="
        K = 0

        ' This loop body runs once, for Totale(0). It opens the formula without a leading "+", or
        ' leaves the formula as just "=" when IsNt rejects Totale(0).
        Do
            If IsNothing.IsNt(Totale(K)) Then
                Exit Do
            End If
            z = riga - Totale(K)
            Stringa = Stringa & "(R[-" & z & "]C)"

            K = K + 1
        Loop While K <= 0


        ' Later subtotals are appended with "+". Entries that IsNt rejects are skipped, which
        ' covers the slot at index L that was never filled.
        For K = 1 To L
            If IsNothing.IsNt(Totale(K)) = False Then
                z = riga - Totale(K)
                Stringa = Stringa & "+(R[-" & z & "]C)"
            End If

        Next K
        MyXl.Application.Cells(riga, 6).Value = "Total"
        MyXl.Application.Cells(riga, 6).Font.Bold = True
        MyXl.Application.Cells(riga, 9).Value = Stringa
        MyXl.Application.Cells(riga, 9).Font.Bold = True
        MyXl.Application.Cells(riga, 11).Value = Stringa
        MyXl.Application.Cells(riga, 11).Font.Bold = True


        ' Only columns 1 to 11 of the grand-total row get the coloured background and the larger
        ' white font.
        For B2 As Integer = 1 To 11
            MyXl.Application.Cells(riga, B2).Interior.ColorIndex = 41
            MyXl.Application.Cells(riga, B2).Font.ColorIndex = 2
            MyXl.Application.Cells(riga, B2).Font.Size = 14
        Next
        ' The recordset is closed only if it is still open, which matters because errors above
        ' resume rather than exit.
        If Rst.State = ADODB.ObjectStateEnum.adStateOpen Then Rst.Close()
        Exit Sub
' After the message, Resume Next continues with the statement after the one that failed.
ErrGrid:
        MsgBox(Err.Description)
        Resume Next
    End Sub


End Module
