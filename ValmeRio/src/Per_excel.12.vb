' Writes the closing totals of a balance-sheet attachment into the Excel sheet reached through
' MyXl, at three nested levels in a fixed order: account (MemoryConto), mastro and quadro. Each
' level writes SUBTOTAL(9,…) formulas into columns C–F that cover the rows from its stored start
' row down to the row above the total. All of them share the row cursor Riga and the start rows
' RigaInizioConto, RigaInizioMastro and RigaInizioQuadro, so each block picks up where the
' previous one left Riga. For some quadro labels the sub also records the total rows in
' RigaAttivo, RigaPassivo, RigaOneri and RigaProventi.
Imports System.Data.SqlClient

Partial Module Per_excel

    '=== PER_EXCEL2019

    Private Sub PiedeAllegatoBilancio(ByRef DataInizio As Date, ByRef DataFine As Date)

        ' The account block is skipped when IsNothing.IsNt(MemoryConto) is true. The mastro and
        ' quadro blocks are gated the same way on their own labels.
        If Not IsNothing.IsNt(MemoryConto) Then
            ' stampo il totale del periodo di conto 
            Riga += 1
            ' Sums cover the account's rows above the total row. Example: RigaInizioConto = 10 and
            ' Riga now 15 give "=subtotal(9,C10:C14)" written into C15.
            Stringa = "=subtotal(9,C" & RigaInizioConto & ":C" & Riga - 1 & ")"
            MyXl.Application.Cells(Riga, 3).Value = Stringa
            Stringa = "=subtotal(9,D" & RigaInizioConto & ":D" & Riga - 1 & ")"
            MyXl.Application.Cells(Riga, 4).Value = Stringa
            Stringa = "=subtotal(9,E" & RigaInizioConto & ":E" & Riga - 1 & ")"
            MyXl.Application.Cells(Riga, 5).Value = Stringa
            Stringa = "=subtotal(9,F" & RigaInizioConto & ":F" & Riga - 1 & ")"
            MyXl.Application.Cells(Riga, 6).Value = Stringa
            MyXl.Application.Cells(Riga, 2).Value = "Totale  " & MemoryConto

            ' Bolds seven columns, one more than the total cells written above.
            For N = 1 To 7
                MyXl.Application.Cells(Riga, N).Font.Bold = True
            Next

            ' Moves the cursor past the total and starts the next account range there. With the
            ' total in row 15, RigaInizioConto becomes 16.
            Riga += 1
            RigaInizioConto = Riga
        End If

        If Not IsNothing.IsNt(memoryMastro) Then
            ' stampo il totale del periodo di Mastro 
            Riga += 1
            ' Select must come before the With Selection blocks because those blocks format
            ' whatever cell is currently selected.
            For N = 1 To 6
                MyXl.Application.Cells(Riga, N).Select()
                MyXl.Application.Cells(Riga, N).Font.Bold = True
                With MyXl.Application.Selection.Font
                    .NAME = "Times New Roman"
                    .Size = 13.5
                End With
                With MyXl.Application.Selection.Interior
                    .ColorIndex = 36
                End With
            Next

            ' SUBTOTAL skips other SUBTOTAL cells inside its range. This lets the mastro range
            ' include the account totals already written without counting them twice. The same
            ' holds for the quadro level.
            Stringa = "=subtotal(9,C" & RigaInizioMastro & ":C" & Riga - 1 & ")"
            MyXl.Application.Cells(Riga, 3).Value = Stringa
            Stringa = "=subtotal(9,D" & RigaInizioMastro & ":D" & Riga - 1 & ")"
            MyXl.Application.Cells(Riga, 4).Value = Stringa
            Stringa = "=subtotal(9,E" & RigaInizioMastro & ":E" & Riga - 1 & ")"
            MyXl.Application.Cells(Riga, 5).Value = Stringa
            Stringa = "=subtotal(9,F" & RigaInizioMastro & ":F" & Riga - 1 & ")"
            MyXl.Application.Cells(Riga, 6).Value = Stringa
            MyXl.Application.Cells(Riga, 2).Value = "Totale  " & memoryMastro
            Riga += 1
        End If

        If Not IsNothing.IsNt(memoryQuadro) Then
            '1 riga = stampo il totale del periodo di quadro 
            '2 righe + intestazione
            Riga += 1
            ' Together with the increment above, this leaves two blank rows before the quadro
            ' total. Example: with RigaInizioQuadro = 20 and Riga = 30 on entry, the formulas read
            ' C20:C32 and go into row 33.
            Riga += 1
            Riga += 1
            For N = 1 To 6
                MyXl.Application.Cells(Riga, N).Select()
                MyXl.Application.Cells(Riga, N).Font.Bold = True
                With MyXl.Application.Selection.Font
                    .NAME = "Times New Roman"
                    .Size = 18
                End With
                With MyXl.Application.Selection.Interior
                    .ColorIndex = 44
                End With
            Next
            Stringa = "=subtotal(9,C" & RigaInizioQuadro & ":C" & Riga - 1 & ")"
            MyXl.Application.Cells(Riga, 3).Value = Stringa
            Stringa = "=subtotal(9,D" & RigaInizioQuadro & ":D" & Riga - 1 & ")"
            MyXl.Application.Cells(Riga, 4).Value = Stringa
            Stringa = "=subtotal(9,E" & RigaInizioQuadro & ":E" & Riga - 1 & ")"
            MyXl.Application.Cells(Riga, 5).Value = Stringa
            Stringa = "=subtotal(9,F" & RigaInizioQuadro & ":F" & Riga - 1 & ")"
            MyXl.Application.Cells(Riga, 6).Value = Stringa
            MyXl.Application.Cells(Riga, 2).Value = "Totale  " & memoryQuadro

            Riga += 1
            ' RigaAttivo gets the row just after the total. Continuing the example, RigaAttivo is
            ' 34 and Riga moves on to 35.
            If memoryQuadro = "Patrimonio Attivo" Then
                RigaAttivo = Riga
                Riga += 1
            End If

            ' nuova importante modifica per stampare questi totali non a 0
            If memoryQuadro = "Patrimonio Passivo" Then
                ' This formats two rows below the total. RigaPassivo points at the first of them,
                ' and the second gets five columns.
                For N = 1 To 6
                    MyXl.Application.Cells(Riga, N).Select()
                    MyXl.Application.Cells(Riga, N).Font.Bold = True
                    With MyXl.Application.Selection.Font
                        .NAME = "Times New Roman"
                        .Size = 18
                    End With
                    With MyXl.Application.Selection.Interior
                        .ColorIndex = 44
                    End With
                Next
                RigaPassivo = Riga
                Riga += 1

                For N = 1 To 5
                    MyXl.Application.Cells(Riga, N).Select()
                    MyXl.Application.Cells(Riga, N).Font.Bold = True
                    With MyXl.Application.Selection.Font
                        .NAME = "Times New Roman"
                        .Size = 18
                    End With
                    With MyXl.Application.Selection.Interior
                        .ColorIndex = 44
                    End With
                Next
            End If

            If memoryQuadro = "Oneri" Then
                RigaOneri = Riga
            End If

            ' RigaProventi is the row just after the total. That row gets four formatted columns,
            ' and the row below it gets five.
            If memoryQuadro = "Proventi" Then
                RigaProventi = Riga
                For N = 1 To 4
                    MyXl.Application.Cells(Riga, N).Select()
                    MyXl.Application.Cells(Riga, N).Font.Bold = True
                    With MyXl.Application.Selection.Font
                        .NAME = "Times New Roman"
                        .Size = 18
                    End With
                    With MyXl.Application.Selection.Interior
                        .ColorIndex = 44
                    End With
                Next

                Riga += 1

                For N = 1 To 5
                    MyXl.Application.Cells(Riga, N).Select()
                    MyXl.Application.Cells(Riga, N).Font.Bold = True
                    With MyXl.Application.Selection.Font
                        .NAME = "Times New Roman"
                        .Size = 18
                    End With
                    With MyXl.Application.Selection.Interior
                        .ColorIndex = 44
                    End With
                Next
            End If

            ' The next quadro range starts at the current row, and Riga moves one row further.
            RigaInizioQuadro = Riga
            Riga += 1

        End If
        'fine totali quadro

        memoryMastro = " "
        ' Both labels are overwritten with a single space, while memoryQuadro keeps its value for
        ' the next call.
        MemoryConto = " "

    End Sub

End Module
