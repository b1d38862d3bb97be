' Writes a bold, shaded Grand Total row into the Excel sheet through MyXl, one row below the
' current row counter z. Its R1C1 formula either points at subtotal rows stored in arrayRigheB or
' sums the block that starts at Riga_InizioB. That formula is then copied across the numeric
' columns, while fixed columns 19, 22 and 24 get percentage and difference formulas. The new row
' number is pushed onto arrayRigheA, and the B, C and D counters are reset for the next group.
Imports VB = Microsoft.VisualBasic
Partial Module Per_ExcelBudget_Selezione4
    Private Sub Totali_B(ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date)
        VeroC = False
        ' Moves to a fresh row; every relative offset below is measured from this row.
        z = z + 1
        '118 somma 
        If Not IsNt(arrayRigheB(0)) Then
            ff = z - arrayRigheB(0)
            Stringa = "=(R[-" & ff & "]C)"
            arrayRigheB(0) = 0
        Else

            ' Example: with Riga_InizioB 10 and z 50, ff is 40 and the sum covers rows 10 to 49.
            ff = z - Riga_InizioB
            Stringa = "=sum(R[-" & ff & "]C:R[-1]C)"
        End If
        If rrB > 0 Then
            ' Appends each further recorded row of the group as another term, clearing its slot
            ' afterwards.
            For i = 1 To rrB - 1
                If Not IsNt(z - arrayRigheB(i)) Then
                    '118 somma 
                    ff = z - arrayRigheB(i)
                    arrayRigheB(i) = 0
                    Stringa = Stringa & "+(R[-" & ff & "]C)"
                End If

            Next
        End If

        arrayRigheA(rrA) = z
        ' The index stops at 100, so any later totals overwrite that last slot.
        If rrA < 100 Then
            rrA = rrA + 1
        End If
        rrB = 0
        rrc = 0
        rrD = 0
        Col = Colonne1



        MyXl.Application.Cells(z, 3).Value = "Grand Total  " & memoria_b
        MyXl.Application.Cells(z, 3).Font.Bold = True


        ' The same formula goes to columns Colonne1 to +5, +7 to +9, +11 and +12, then 23; the
        ' skipped columns stay empty.
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        f = Col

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
        ' Column 24 is column 21 minus column 23.
        Stringa = "=(RC[-3])-(RC[-1])"

        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        Col = 19
        MyXl.Application.Cells(z, Col + 1).Select()
        ' Column 19 shows column 18 as a percentage of column 17, and stays blank when IsNt flags
        ' column 17.
        If Not IsNt(MyXl.Application.Cells(z, Col - 2).Value) Then
            Stringa = "=(RC[-1])/(RC[-2])*100"
        Else
            Stringa = ""
        End If

        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        Col = 22
        If Not IsNt(MyXl.Application.Cells(z, Col - 5).Value) Then
            ' Column 22 shows the percentage change from column 17 to column 18.
            Stringa = "=(RC[-4]-RC[-5])/(RC[-5])*100"
        Else
            Stringa = ""
        End If

        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        ' Shades columns 1 to 24 of the total row.
        For f = 1 To Col + 2
            MyXl.Application.Cells(z, f).Interior.ColorIndex = 40
        Next f

    End Sub

End Module
