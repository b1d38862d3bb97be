' Writes the closing total rows of a balance report into an Excel sheet through MyXl, working from
' the innermost group outward: first a conto total, then a mastro total, then a quadro total.
' Module-level state carries the work between calls: Riga is the write cursor, the RigaInizio
' fields mark where each group's rows began, and the memory fields hold the group names. Quadro
' totals go in column E and their rows are remembered, so a later Patrimonio Passivo or Oneri
' footer can subtract an earlier Attivo or Proventi total to give the year's result.
Partial Module Per_excel_BilancioBi

    Private Sub PiedeBilancio(ByRef DataInizio As Date, ByRef DataFine As Date)
        If Not IsNt(MemoryConto) Then
            ' The conto total goes on the row after the last detail row. Its SUM covers column C
            ' from the group's first row through this total row and is written to column D. For
            ' example, RigaInizioConto 5 and Riga 9 give =sum(C5:C10) in D10.
            Riga = CDbl(Riga) + 1
            Stringa = "=sum(C" & RigaInizioConto & ":C" & Riga & ")"
            MyXl.Application.Cells(Riga, 4).Value = Stringa

            MyXl.Application.Cells(Riga, 2).Value = "Totale  " & MemoryConto

            For N = 1 To 4
                MyXl.Application.Cells(Riga, N).Font.Bold = True
            Next

            ' Leaves a blank row and starts the next conto there, so the next conto's SUM begins
            ' below this total.
            Riga = CDbl(Riga) + 1
            RigaInizioConto = CInt(Riga)
        End If

        If Not IsNt(memoryMastro) Then
            Riga = CDbl(Riga) + 1
            For N = 1 To 4
                ' Each cell is selected first because the font and fill below are set through
                ' Selection, which must point at that cell.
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

            ' RigaInizioMastro is not moved in this method, so it keeps whatever start row it
            ' already held.
            Stringa = "=sum(C" & RigaInizioMastro & ":C" & Riga & ")"
            MyXl.Application.Cells(Riga, 4).Value = Stringa

            MyXl.Application.Cells(Riga, 2).Value = "Totale  " & memoryMastro


        End If
        If Not IsNt(memoryQuadro) Then
            ' Three advances leave two blank rows above the quadro total. Its SUM of column C goes
            ' in column E, one column to the right of the conto and mastro totals.
            Riga = CDbl(Riga) + 1
            Riga = CDbl(Riga) + 1
            Riga = CDbl(Riga) + 1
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

            Stringa = "=sum(C" & RigaInizioQuadro & ":C" & Riga & ")"
            MyXl.Application.Cells(Riga, 5).Value = Stringa

            MyXl.Application.Cells(Riga, 2).Value = "Totale  " & memoryQuadro

            If memoryQuadro = "Patrimonio Attivo" Then
                ' The Attivo total row is kept so the Passivo footer can refer to it. Passivo must
                ' come after Attivo, or the formula uses an older row.
                RigaAttivo = CDbl(Riga)
                Riga = CDbl(Riga) + 1
            End If

            If memoryQuadro = "Patrimonio Passivo" Then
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
                RigaPassivo = CDbl(Riga)
                Riga = CDbl(Riga) + 1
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


                ' The result is Attivo minus Passivo. For example, RigaAttivo 40 and RigaPassivo
                ' 80 give =E40-E80 on row 81.
                Stringa = "=E" & RigaAttivo & "-E" & RigaPassivo
                MyXl.Application.Cells(Riga, 5).Value = Stringa

                MyXl.Application.Cells(Riga, 2).Value = "Utile (Perdita) Esercizio  "
            End If

            If memoryQuadro = "Proventi" Then
                RigaProventi = CDbl(Riga)
            End If

            If memoryQuadro = "Oneri" Then

                RigaOneri = CDbl(Riga)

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


                Riga = CDbl(Riga) + 1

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


                ' Here the result is Oneri minus Proventi. For example, RigaOneri 120 and
                ' RigaProventi 90 give =E120-E90.
                Stringa = "=E" & RigaOneri & "-E" & RigaProventi
                MyXl.Application.Cells(Riga, 5).Value = Stringa

                MyXl.Application.Cells(Riga, 2).Value = "Utile (Perdita) Esercizio  "
            End If

            ' The next quadro's SUM starts at this footer row, whose column C this method leaves
            ' empty, and writing resumes one row lower.
            RigaInizioQuadro = CInt(Riga)
            Riga = CDbl(Riga) + 1

        End If

        ' Sets the conto and mastro names to a single space but keeps memoryQuadro, so the next
        ' call checks the inner levels against " " until new names are set.
        memoryMastro = " "
        MemoryConto = " "
    End Sub

End Module
