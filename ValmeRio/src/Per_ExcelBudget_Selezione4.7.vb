' Writes the bold "Grand Total" row for grouping A of the budget worksheet, using module-level
' state shared with the other totals routines: the row cursor z, the column base Colonne1, and the
' row-tracking arrays and counters. On a single-level report the row sums the detail block
' starting at Riga_InizioA; otherwise Totali_D runs first and the row then adds up the subtotal
' rows recorded in arrayRigheA. The same relative formula is copied into every amount column.
' Percentage columns are then placed at positions computed from N_valute, and the row is colored
' across its full width.
Partial Module Per_ExcelBudget_Selezione4

    '--------------------------- Raggruppamento A
    'totali in euro
    Private Sub Totali_A_Eu(ByRef N_revisione As Integer, ByRef N_Interim As Integer, ByRef DateArray() As Date, ByRef N_valute As Integer)
        ' Single-level case: the total spans every row from Riga_InizioA down to the row just
        ' above. Example: Riga_InizioA = 5 and z becoming 12 gives ff = 7, so R[-7]C:R[-1]C covers
        ' rows 5 to 11.
        If IsNt(ContaLivelli) = True Or ContaLivelli = 1 Then
            z += 1
            Col = Colonne1
            ff = z - Riga_InizioA
            stringa = "=SUM(R[-" & ff & "]C:R[-1]C)"
            arrayRighe(rr) = z
            ' The index stops growing at 100, so once that slot is reached each further total
            ' overwrites it.
            If (rr < 100) Then rr += 1
        Else
            ' Two rows are skipped before Totali_D runs, and ff below is computed from z as it
            ' stands after that call.
            z += 1
            z += 1
            Totali_D(N_revisione, N_Interim, DateArray)

            'qui
            ff = z - arrayRigheA(0)
            ' Each recorded row is cleared as soon as its reference is added, so the next grouping
            ' starts from an empty list.
            arrayRigheA(0) = Nothing
            stringa = "=(R[-" & ff & "]C)"
            ' Slot 0 always opens the formula; slots 1 to rrA - 1 are appended as "+(R[-n]C)"
            ' terms, each offset measured from the current row.
            If (rrA > 0) Then 'provo
                Dim maxRRRef As Int16 = rrA - 1
                For i = 1 To maxRRRef
                    If IsNt(z - arrayRigheA(i)) Then
                    Else
                        ff = z - arrayRigheA(i)
                        arrayRigheA(i) = Nothing
                        stringa = stringa & "+(R[-" & ff & "]C)"
                    End If
                Next
            End If

            ' Resets the group counters so the next grouping starts recording from scratch.
            rrA = Nothing
            rrB = Nothing
            rrC = Nothing
            rrD = Nothing
            arrayRighe(rr) = z
            If (rr < 100) Then rr += 1
        End If

        ' Amount columns are six starting at Colonne1, then one more after a one-column gap.
        Col = Colonne1

        MyXl.Application.Cells(z, 3).Value = "Grand Total  " & memoria_a
        MyXl.Application.Cells(z, 3).Font.Bold = True

        ' The formula uses relative row offsets with C for the current column, so the same string
        ' totals whichever column it is written into.
        MyXl.Application.Cells(z, Col).Value = stringa
        MyXl.Application.Cells(z, Col).Value = stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        Col += 1
        MyXl.Application.Cells(z, Col).Value = stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        Col += 1
        MyXl.Application.Cells(z, Col).Value = stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        Col += 1
        MyXl.Application.Cells(z, Col).Value = stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        Col += 1
        MyXl.Application.Cells(z, Col).Value = stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        Col += 1
        MyXl.Application.Cells(z, Col).Value = stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        Col += 1
        Col += 1
        MyXl.Application.Cells(z, Col).Value = stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        ' Each currency occupies four columns and only its last two receive the total; after the
        ' loop Col equals Colonne1 + 7 + 4 * N_valute.
        For i = 0 To N_valute - 1
            Col += 1
            Col += 1
            Col += 1
            MyXl.Application.Cells(z, Col).Select()
            MyXl.Application.Cells(z, Col).Value = stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
            Col += 1
            MyXl.Application.Cells(z, Col).Value = stringa
            MyXl.Application.Cells(z, Col).Font.Bold = True
        Next

        Col += 1
        MyXl.Application.Cells(z, Col).Select()
        MyXl.Application.Cells(z, Col).Value = stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        Col += 1
        MyXl.Application.Cells(z, Col).Value = stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        Col += 1
        Col += 1
        MyXl.Application.Cells(z, Col).Value = stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        Col += 1
        MyXl.Application.Cells(z, Col).Value = stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        Col += 1
        Col += 1
        MyXl.Application.Cells(z, Col).Value = stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        Col += 1
        MyXl.Application.Cells(z, Col).Value = stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        Col += 1
        Col += 1
        MyXl.Application.Cells(z, Col).Value = stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        Col += 1
        MyXl.Application.Cells(z, Col).Value = stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        'formule sopra
        Col = 10
        MyXl.Application.Cells(z, Col).Select()
        ' Column 10 shows column 8 divided by column 7; only the last of the four NumberFormat
        ' assignments remains in effect.
        stringa = "=(RC[-2]/RC[-3])*1"
        MyXl.Application.Cells(z, Col).Value = stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        MyXl.Application.Cells(z, Col).Select()
        MyXl.Application.Selection.NumberFormat = "0.0%"
        MyXl.Application.Selection.NumberFormat = "0.00%"
        MyXl.Application.Selection.NumberFormat = "0.000%"
        MyXl.Application.Selection.NumberFormat = "0.0000%"

        MyXl.Application.Cells(z, Col).Select()

        ' With N_valute = 2 this is column 22, dividing column 20 by column 11; the following
        ' ratios land in columns 25 and 28.
        Col = 11 + N_valute * 4 + 2 + 1 'tolgo colonna di valuta
        MyXl.Application.Cells(z, Col).Select()
        stringa = "=(RC[-2]/RC[-" & N_valute * 4 + 2 + 1 & "])*1"
        MyXl.Application.Cells(z, Col).Value = stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True

        MyXl.Application.Cells(z, Col).Select()
        MyXl.Application.Selection.NumberFormat = "0.0%"
        MyXl.Application.Selection.NumberFormat = "0.00%"
        MyXl.Application.Selection.NumberFormat = "0.000%"
        MyXl.Application.Selection.NumberFormat = "0.0000%"
        Col = 11 + N_valute * 4 + 2 + 1 + 2 + 1 'tolgo colonna valuta
        'qui
        'formule sopra
        MyXl.Application.Cells(z, Col).Select()
        ' Divides the column just to the left by the one two places left.
        stringa = "=(RC[-1]/RC[-2])*1"
        MyXl.Application.Cells(z, Col).Value = stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        MyXl.Application.Cells(z, Col).Select()
        MyXl.Application.Selection.NumberFormat = "0.0%"
        MyXl.Application.Selection.NumberFormat = "0.00%"
        MyXl.Application.Selection.NumberFormat = "0.000%"
        MyXl.Application.Selection.NumberFormat = "0.0000%"
        'qui

        Col = Col + 3
        MyXl.Application.Cells(z, Col).Select()
        ' For any N_valute the divisor is column 6, since (20 + 4 * N_valute) - (4 * N_valute +
        ' 14) = 6, and the dividend is four columns to the left.
        stringa = "=(RC[-4]/RC[-" & N_valute * 4 + 14 & "])*1"
        MyXl.Application.Cells(z, Col).Value = stringa
        MyXl.Application.Cells(z, Col).Font.Bold = True
        MyXl.Application.Cells(z, Col).Select()
        MyXl.Application.Selection.NumberFormat = "0.0%"
        MyXl.Application.Selection.NumberFormat = "0.00%"
        MyXl.Application.Selection.NumberFormat = "0.000%"
        MyXl.Application.Selection.NumberFormat = "0.0000%"

        'qui
        'finale
        For f = 1 To Col + 2
            ' Colors columns 1 through Col + 2, which is 22 + 4 * N_valute, with fill index 41 and
            ' font index 2.
            MyXl.Application.Cells(z, f).Interior.ColorIndex = 41
            MyXl.Application.Cells(z, f).Font.ColorIndex = 2
        Next
    End Sub

End Module
