' Writes subtotal rows into an Excel sheet through MyXl, placing one relative R1C1 formula in
' every value column of the current row z. Totali_B closes a lower level: it writes a total row,
' records that row in arrayRigheA and clears the rrB, rrc and rrD counters. Totali_A closes the
' upper level. It either sums a plain range starting at Riga_InizioA, or it adds up the rows that
' Totali_B recorded in arrayRigheA and then records its own row in arrayRighe. The Totali_B calls
' for a group therefore have to run before the Totali_A call that reads their rows.
Partial Module Per_ExcelBudget_Selezione1
    Private Sub Totali_A(ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date)


        ' A single level has no child totals, so the formula sums every row from Riga_InizioA down
        ' to the row above. For example, with z = 20 and Riga_InizioA = 12, ff = 8 and the formula
        ' sums rows 12 to 19.
        If IsNt(ContaLivelli) = True Or ContaLivelli = 1 Then

            z = z + 1
            Col = Colonne1

            ff = CShort(z - Riga_InizioA)
            Stringa = "=SUM(R[-" & CStr(ff) & "]C:R[-1]C)"

            arrayRighe(rr) = z
            ' The counter stops at 100, so any later rows overwrite the last slot.
            If rr < 100 Then rr = rr + 1

        Else
            'Totali liv padri 
            z = z + 1
            z = z + 1
            ' Totali_D runs after z has moved down two rows and before ff is computed, so ff uses
            ' z as it stands after that call.
            Totali_D(N_revisione, N_Interim, DateArray)
            ff = CShort(z - arrayRigheA(0))
            arrayRigheA(0) = 0
            ' Each row offset is measured from z. With z = 30, arrayRigheA(0) = 22, arrayRigheA(1)
            ' = 27 and rrA = 2, the result is "=(R[-8]C)+(R[-3]C)".
            Stringa = "=(R[-" & CStr(ff) & "]C)"
            If rrA > 0 Then
                For i = 1 To rrA - 1
                    If IsNt(z - arrayRigheA(i)) = False Then
                        ff = CShort(z - arrayRigheA(i))
                        ' Used slots are zeroed, so the next group does not pick up these rows
                        ' again.
                        arrayRigheA(i) = 0
                        Stringa = Stringa & "+(R[-" & CStr(ff) & "]C)"
                    End If
                Next
            End If
            rrA = 0
            rrB = 0
            rrc = 0
            rrD = 0

            arrayRighe(rr) = z
            If rr < 100 Then rr = rr + 1

        End If

        Col = Colonne1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        ' The two revision columns are written only when IsNt reports False for N_revisione.
        If Not IsNt(N_revisione) = True Then
            Col = Col + 1
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            MyXl.Application.Cells(z, Col).Font.Bold = True
            MyXl.Application.Cells(z, Col).Interior.ColorIndex = 34


            Col = Col + 1
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            MyXl.Application.Cells(z, Col).Font.Bold = True
            MyXl.Application.Cells(z, Col).Interior.ColorIndex = 34

        End If

        f = Col
        ' Each interim takes two formula columns. The third Col increment leaves one column blank
        ' after each pair.
        For N = 0 To N_Interim - 1
            f = f + 1
            Col = Col + 1
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            MyXl.Application.Cells(z, Col).Font.Bold = True
            MyXl.Application.Cells(z, Col).Interior.ColorIndex = 34
            f = f + 1

            Col = Col + 1
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            MyXl.Application.Cells(z, Col).Font.Bold = True
            MyXl.Application.Cells(z, Col).Interior.ColorIndex = 34
            Col = Col + 1
        Next
        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True


        ' The fill and font colour are applied to every column from 1 through the last one
        ' written, and they replace the interior colour set above.
        For f = 1 To Col
            MyXl.Application.Cells(z, f).Interior.ColorIndex = 41
            MyXl.Application.Cells(z, f).Font.ColorIndex = 2
        Next

    End Sub
    Private Sub Totali_B(ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date)

        'Totali liv livello

        VeroC = False

        z = z + 1

        ' If a child total row was recorded, the formula starts from that row. Otherwise it sums
        ' from Riga_InizioB. For example, z = 15 and Riga_InizioB = 10 give "=sum(R[-5]C:R[-1]C)".
        If IsNt(arrayRigheB(0)) = False Then

            ff = CShort(z - arrayRigheB(0))
            Stringa = "=(R[-" & CStr(ff) & "]C)"
            arrayRigheB(0) = 0

        Else


            ff = CShort(z - Riga_InizioB)
            Stringa = "=sum(R[-" & CStr(ff) & "]C:R[-1]C)"

        End If
        If rrB > 0 Then

            For i = 1 To rrB - 1
                If IsNt(z - arrayRigheB(i)) = False Then

                    ff = CShort(z - arrayRigheB(i))
                    arrayRigheB(i) = 0
                    Stringa = Stringa & "+(R[-" & CStr(ff) & "]C)"
                End If

            Next
        End If


        ' This row is recorded in arrayRigheA so that the next parent total in Totali_A adds it
        ' in.
        arrayRigheA(rrA) = z
        If rrA < 100 Then rrA = rrA + 1
        rrB = 0
        rrc = 0
        rrD = 0

        ' The column layout matches Totali_A, but without the colour-34 highlight.
        Col = Colonne1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        If Not IsNt(N_revisione) = True Then
            Col = Col + 1
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True

            Col = Col + 1
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
        End If
        f = Col
        For N = 0 To N_Interim - 1
            f = f + 1
            Col = Col + 1
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            f = f + 1
            Col = Col + 1
            MyXl.Application.Cells(z, Col).Value = Stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            Col = Col + 1
        Next
        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        Col = Col + 1
        MyXl.Application.Cells(z, Col).Value = Stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True


        For f = 1 To Col
            MyXl.Application.Cells(z, f).Interior.ColorIndex = 40
        Next

    End Sub

End Module
