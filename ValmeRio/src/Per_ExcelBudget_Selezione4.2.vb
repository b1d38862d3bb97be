' Writes the bold, coloured "Grand Total" row of an Excel budget sheet through the shared MyXl
' object, moving the module-level row cursor z forward and recording that row in arrayRighe. With
' a single grouping level, the row sums the detail block directly. Otherwise Totali_D runs first,
' the grand total adds the subtotal rows collected in arrayRigheA, and the per-level counters are
' reset. One relative formula is written into every amount column, followed by percentage
' formulas.
Partial Module Per_ExcelBudget_Selezione4
    Private Sub Totali_A(ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray As Date())

        ' With one level the total is a SUM over the block: for example, Riga_InizioA = 5 and z
        ' becoming 20 gives ff = 15, which sums rows 5 to 19.
        If IsNt(ContaLivelli) Or ContaLivelli = 1 Then
            z = z + 1
            Col = Colonne1
            ff = z - Riga_InizioA
            Stringa = "=SUM(R[-" & ff & "]C:R[-1]C)"
            arrayRighe(rr) = z
            ' rr stops growing at 100, so later totals keep overwriting arrayRighe(100).
            If rr < 100 Then rr = rr + 1
        Else
            ' Two rows are skipped before Totali_D runs, and it runs before arrayRigheA is read
            ' here.
            z = z + 1
            z = z + 1
            Totali_D(N_revisione, N_Interim, DateArray)
            ' Each stored subtotal row becomes a relative term R[-n]C. Entries are zeroed once
            ' used so a later total does not add them again.
            ff = z - arrayRigheA(0)
            arrayRigheA(0) = 0
            Stringa = "=(R[-" & ff & "]C)"
            If rrA > 0 Then
                For i = 1 To rrA - 1
                    If Not IsNt(z - arrayRigheA(i)) Then
                        ff = z - arrayRigheA(i)
                        arrayRigheA(i) = 0
                        Stringa = Stringa & "+(R[-" & ff & "]C)"
                    End If
                Next
            End If
            ' Clears the level counters so the next group collects its subtotal rows from the
            ' start.
            rrA = 0 : rrB = 0 : rrc = 0 : rrD = 0

            arrayRighe(rr) = z
            If rr < 100 Then rr = rr + 1
        End If
        MyXl.Application.Cells(z, 3).Value = "Grand Total  " & memoria_a
        MyXl.Application.Cells(z, 3).Font.Bold = True

        ' Relative references let one string serve every column, and the extra Col steps leave one
        ' column empty after the sixth and after the ninth write.
        Col = Colonne1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        Col = Col + 1

        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        Col = Col + 1

        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        f = Col : Col = Col + 1

        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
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

        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        Col = Col + 1
        Col = Col + 1

        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        Col = Col + 1

        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        Col = 23
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        Col = 24
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        Col = 19

        MyXl.Application.Cells(z, Col + 1).Select()

        ' Column 19 shows column 18 as a percentage of column 17 when column 17 passes the IsNt
        ' check; otherwise the cell is left blank.
        If Not IsNt(MyXl.Application.Cells(z, Col - 2).Value) Then
            Stringa = "=(RC[-1])/(RC[-2])*100"
        Else
            Stringa = ""
        End If
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        Col = 22

        ' Column 22 shows the percentage change from column 17 to column 18, with the same check
        ' on column 17.
        If Not IsNt(MyXl.Application.Cells(z, Col - 5).Value) Then
            Stringa = "=(RC[-4]-RC[-5])/(RC[-5])*100"
        Else
            Stringa = ""
        End If
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        ' Col is 22 here, so columns 1 to 24 are coloured.
        For f = 1 To Col + 2
            MyXl.Application.Cells(z, f).Interior.ColorIndex = 41
            MyXl.Application.Cells(z, f).Font.ColorIndex = 2
        Next
    End Sub

End Module
