' Writes a bold group-total row into the Excel sheet held by MyXl, using R1C1 formulas built from
' row numbers kept in module-level arrays. Totali_C advances the shared row counter z and builds
' one formula from arrayRigheD or Riga_InizioC. It writes that formula across the amount columns,
' then adds difference and percentage formulas. It clears rrD and rrc and records the new row in
' arrayRigheB for a later total, so the row lists must be filled before it runs.
Partial Module Per_ExcelBudget_Selezione4


    Private Sub Totali_C(ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date)
        ' The total takes the next row, and every offset below counts back from this new z.
        z = z + 1
        ' When IsNt gives False for the first saved row, that single row is referenced instead of
        ' a range and its slot is reset to 0. Example: z 20 and arrayRigheD(0) 15 give
        ' "=(R[-5]C)".
        If IsNt(arrayRigheD(0)) = False Then
            ff = z - arrayRigheD(0)
            Stringa = "=(R[-" & ff & "]C)"
            arrayRigheD(0) = 0
        Else
            ' Example: z 20 and Riga_InizioC 10 give ff 10, so the formula sums rows 10 to 19.
            ff = z - Riga_InizioC
            Stringa = "=SUM(R[-" & ff & "]C:R[-1]C)"
        End If
        If rrD > 0 Then
            ' Appends each further saved row as another relative term, zeroing each slot it uses.
            For i = 1 To rrD - 1
                If IsNt(z - arrayRigheD(i)) = False Then
                    ff = z - arrayRigheD(i)
                    arrayRigheD(i) = 0
                    Stringa = Stringa & "+(R[-" & ff & "]C)"
                End If
            Next
        End If
        ' Resetting the counters starts a fresh group for the next total.
        rrD = 0
        rrc = 0

        'array salvataggio riga incremento per somma successiva
        arrayRigheB(rrB) = CInt(z)
        ' The index stops growing at 100, so later totals overwrite that last slot.
        If rrB < 100 Then rrB = rrB + 1

        ' The same relative formula is copied into each amount column, and the double increments
        ' leave a column blank.
        Col = Colonne1
        MyXl.Application.Cells(z, 3).Value = "Total " & memoria_c
        MyXl.Application.Cells(z, 3).Font.Bold = True
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        For_Colonne_Formula = Col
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
        ' Column 24 holds column 21 minus column 23.
        Stringa = "=(RC[-3])-(RC[-1])"
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        Col = 19

        MyXl.Application.Cells(z, Col + 1).Select()

        ' Column 19 gets column 18 divided by column 17, times 100, only when IsNt gives False for
        ' column 17; otherwise it is left empty.
        If IsNt(MyXl.Application.Cells(z, Col - 2).Value) = False Then
            Stringa = "=(RC[-1])/(RC[-2])*100"
        Else
            Stringa = ""
        End If
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        Col = 22
        ' Column 22 holds the percentage change from column 17 to column 18, under the same check
        ' on column 17.
        If IsNt(MyXl.Application.Cells(z, Col - 5).Value) = False Then
            Stringa = "=(RC[-4]-RC[-5])/(RC[-5])*100"
        Else
            Stringa = ""
        End If

        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        ' Sets the font and fill colour of columns 1 to 24 on the total row.
        For f = 1 To Col + 2
            MyXl.Application.Cells(z, f).Font.ColorIndex = 2
            MyXl.Application.Cells(z, f).Interior.ColorIndex = 44
        Next

    End Sub


End Module
