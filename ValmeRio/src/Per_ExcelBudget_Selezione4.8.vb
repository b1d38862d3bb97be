' Writes a bold "Grand Total" row into the Excel sheet one row below the current row counter z,
' using R1C1 formulas built from row numbers that earlier code stored in
' Per_ExcelBudget.arrayRigheB. The same formula is copied into a fixed pattern of columns that
' widens with the number of currencies, and then several columns are overwritten with ratio
' formulas. It also updates the shared counters in VariabiliComuni. It records the new total row
' in arrayRigheA, so later totals can refer back to it.
Partial Module Per_ExcelBudget_Selezione4
    ''' <summary>
    ''' Only N_valute affects the output: each currency adds four columns, and every written column
    ''' or ratio offset past that block shifts by 4 * N_valute.
    ''' </summary>
    Private Sub Totali_B_Eu(ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date, ByRef N_valute As Integer)


        Per_ExcelBudget.VeroC = False
        ' z now points to the new total row, and all relative offsets below are measured from it.
        z = z + 1

        ' When IsNt returns False for slot 0, that row alone starts the formula. For example, z =
        ' 50 and slot 0 = 20 give "=(R[-30]C)". Otherwise the formula sums from Riga_InizioB down
        ' to the row just above. The slot is zeroed once it has been used.
        If IsNt(Per_ExcelBudget.arrayRigheB(0)) = False Then
            ff = z - Per_ExcelBudget.arrayRigheB(0)
            Stringa = "=(R[-" & ff & "]C)"
            Per_ExcelBudget.arrayRigheB(0) = 0
        Else
            ff = z - Per_ExcelBudget.Riga_InizioB
            Stringa = "=sum(R[-" & ff & "]C:R[-1]C)"
        End If

        If VariabiliComuni.rrB > 0 Then
            ' Further recorded rows are appended as "+(R[-ff]C)" terms, and each used slot is
            ' reset to 0. Slot rrB itself is not read.
            For i = 1 To VariabiliComuni.rrB - 1
                If IsNt(z - Per_ExcelBudget.arrayRigheB(i)) = False Then
                    ff = z - Per_ExcelBudget.arrayRigheB(i)
                    Per_ExcelBudget.arrayRigheB(i) = 0
                    Stringa = Stringa & "+(R[-" & ff & "]C)"
                End If
            Next i
        End If
        ' The row is stored so that a higher-level total can refer to it. rrA stops at 100, so
        ' extra totals keep overwriting slot 100.
        Per_ExcelBudget.arrayRigheA(VariabiliComuni.rrA) = z

        If VariabiliComuni.rrA < 100 Then VariabiliComuni.rrA = VariabiliComuni.rrA + 1
        ' The lower-level counters restart, so the next group collects its rows from scratch.
        VariabiliComuni.rrB = 0
        VariabiliComuni.rrc = 0
        VariabiliComuni.rrD = 0

        Col = Colonne1

        ' The label goes in column 3, and the figures start at Colonne1.
        MyXl.Application.Cells(z, 3).Value = "Grand Total  " & memoria_b
        MyXl.Application.Cells(z, 3).Font.Bold = True
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        ' Each double increment leaves one column empty between written columns.
        Col = Col + 1
        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True


        ' For each currency, two columns are skipped and the next two get the total.
        For i = 0 To N_valute - 1
            Col = Col + 1
            Col = Col + 1
            Col = Col + 1
            MyXl.Application.Cells(z, Col).Select
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            Col = Col + 1
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
        Next i

        Col = Col + 1
        MyXl.Application.Cells(z, Col).Select
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        Col = Col + 1
        Col = Col + 1

        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        Col = Col + 1
        Col = Col + 1

        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        Col = Col + 1
        Col = Col + 1

        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        ' Column 10 is overwritten with the ratio of column 8 to column 7. Of the four formats set
        ' in a row, 0.0000% is the one that remains.
        Col = 10

        MyXl.Application.Cells(z, Col).Select
        Stringa = "=(RC[-2]/RC[-3])*1"
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        MyXl.Application.Cells(z, Col).Select
        MyXl.Application.Selection.NumberFormat = "0.0%"
        MyXl.Application.Selection.NumberFormat = "0.00%"
        MyXl.Application.Selection.NumberFormat = "0.000%"
        MyXl.Application.Selection.NumberFormat = "0.0000%"

        MyXl.Application.Cells(z, Col).Select
        ' The column is 14 + 4N and holds column 12 + 4N divided by column 11. With N_valute = 2,
        ' column 22 divides column 20 by column 11.
        Col = 11 + N_valute * 4 + 2 + 1
        MyXl.Application.Cells(z, Col).Select
        Stringa = "=(RC[-2]/RC[-" & N_valute * 4 + 2 + 1 & "])*1"

        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        MyXl.Application.Cells(z, Col).Select
        MyXl.Application.Selection.NumberFormat = "0.0%"
        MyXl.Application.Selection.NumberFormat = "0.00%"
        MyXl.Application.Selection.NumberFormat = "0.000%"
        MyXl.Application.Selection.NumberFormat = "0.0000%"

        ' The column is 17 + 4N and holds the ratio of the two columns just to its left. With N =
        ' 2, column 25 divides column 24 by column 23.
        Col = 11 + (N_valute * 4 + 2 + 1) + 2 + 1
        MyXl.Application.Cells(z, Col).Select
        Stringa = "=(RC[-1]/RC[-2])*1"

        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        MyXl.Application.Cells(z, Col).Select
        MyXl.Application.Selection.NumberFormat = "0.0%"
        MyXl.Application.Selection.NumberFormat = "0.00%"
        MyXl.Application.Selection.NumberFormat = "0.000%"
        MyXl.Application.Selection.NumberFormat = "0.0000%"

        ' The column is 20 + 4N and divides column 16 + 4N by column 6. With N = 2, column 28
        ' divides column 24 by column 6.
        Col = Col + 3

        MyXl.Application.Cells(z, Col).Select
        Stringa = "=(RC[-4]/RC[-" & N_valute * 4 + 14 & "])*1"
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        MyXl.Application.Cells(z, Col).Select
        MyXl.Application.Selection.NumberFormat = "0.0%"
        MyXl.Application.Selection.NumberFormat = "0.00%"
        MyXl.Application.Selection.NumberFormat = "0.000%"
        MyXl.Application.Selection.NumberFormat = "0.0000%"

        ' The whole total row, from column 1 to two columns past the last ratio, gets fill colour
        ' index 40.
        For f = 1 To Col + 2
            MyXl.Application.Cells(z, f).Interior.ColorIndex = 40
        Next f
    End Sub
End Module
