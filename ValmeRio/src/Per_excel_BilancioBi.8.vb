' Writes the closing totals and the opening header rows of an Excel balance report as its sections
' change. IntestazioneQuadro works on module-level state: Riga is the current sheet row, the
' RigaInizio* fields mark where each conto, mastro and quadro began, and the memory* fields hold
' the names of the open sections. It closes the open conto, then the mastro, then the quadro with
' SUM formulas. After the Passivo and Oneri quadri it adds profit-or-loss rows. It then starts the
' new quadro named by rrcd1.Fields(1) with a header that shows the period.
Partial Module Per_excel_BilancioBi


    ''' <summary>
    ''' Each branch moves Riga down before it writes, so the totals land below the detail rows
    ''' already on the sheet. The order conto, mastro, quadro nests the subtotals from innermost to
    ''' outermost.
    ''' </summary>
    Private Sub IntestazioneQuadro(ByRef DataInizio As Date, ByRef DataFine As Date)

        If Not IsNt(MemoryConto) Then

            Riga = Riga + 1
            ' The conto total sums column C from the conto's first row down to the new row and
            ' goes in column D. For example, RigaInizioConto 10 and Riga 15 give "=sum(C10:C15)"
            ' in D15.
            Stringa = "=sum(C" & RigaInizioConto & ":" & "C" & Riga & ")"
            MyXl.Application.Cells(Riga, 4).Value = Stringa
            MyXl.Application.Cells(Riga, 2).Value = "Totale  " & MemoryConto
            For N = 1 To 4
                MyXl.Application.Cells(Riga, N).Font.Bold = True
            Next

            Riga = Riga + 1

            ' The next conto's range starts one row below this total.
            RigaInizioConto = Riga

        End If

        If Not IsNt(memoryMastro) Then

            Riga = Riga + 1

            For N = 1 To 4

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
            ' The mastro total also sums column C, starting at RigaInizioMastro, and is written in
            ' column D on the highlighted row.
            Stringa = "=sum(C" & RigaInizioMastro & ":" & "C" & Riga & ")"
            MyXl.Application.Cells(Riga, 4).Value = Stringa
            MyXl.Application.Cells(Riga, 2).Value = "Totale  " & memoryMastro

        End If


        If Not IsNt(memoryQuadro) Then

            ' Three rows down leave a gap before the quadro total. That total goes in column E,
            ' apart from the conto and mastro totals in D.
            Riga = Riga + 1
            Riga = Riga + 1
            Riga = Riga + 1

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
            If Not IsNt(RigaInizioQuadro) Then
                Stringa = "=sum(C" & RigaInizioQuadro & ":" & "C" & Riga & ")"
                MyXl.Application.Cells(Riga, 5).Value = Stringa
                MyXl.Application.Cells(Riga, 2).Value = "Totale  " & memoryQuadro
            End If


            ' The Attivo total row is kept so the Passivo branch can subtract it, so the Attivo
            ' quadro has to be closed before the Passivo one.
            If memoryQuadro = "Patrimonio Attivo" Then
                RigaAttivo = Riga
                Riga = Riga + 1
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
                RigaPassivo = Riga
                Riga = Riga + 1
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

                ' With RigaAttivo 40 and RigaPassivo 80, this writes "=E40-E80" in column E of the
                ' row below the Passivo total.
                Stringa = "=E" & RigaAttivo & "-" & "E" & RigaPassivo
                MyXl.Application.Cells(Riga, 5).Value = Stringa
                MyXl.Application.Cells(Riga, 2).Value = "Utile (Perdita) Esercizio  "


            End If

            If memoryQuadro = "Proventi" Then
                RigaProventi = Riga

            End If
            ' RigaOneri is the Oneri total row. The result row below it subtracts the Proventi
            ' total recorded earlier, for example "=E90-E70" with Oneri at 90 and Proventi at 70,
            ' so Proventi has to be closed first.
            If memoryQuadro = "Oneri" Then
                RigaOneri = Riga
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
                Riga = Riga + 1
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
                Stringa = "=E" & RigaOneri & "-" & "E" & RigaProventi
                MyXl.Application.Cells(Riga, 5).Value = Stringa
                MyXl.Application.Cells(Riga, 2).Value = "Utile (Perdita) Esercizio  "


            End If

            ' The next quadro's sum range starts from this row, the last row written for the
            ' quadro being closed.
            RigaInizioQuadro = Riga

            Riga = Riga + 1
        End If

        ' The new quadro name is stored before its header is written, so the next call labels its
        ' total with that name.
        memoryQuadro = rrcd1.Fields(1).Value


        Riga = Riga + 1
        Riga = Riga + 1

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

        ' The header in column A joins the quadro name with the two dates, each converted in its
        ' default string form.
        MyXl.Application.Cells(Riga, 1).Value = rrcd1.Fields(1).Value & " dal " & DataInizio & " al " & DataFine

        MyXl.Application.Cells(Riga, 1).Font.Bold = True
        Riga = Riga + 1

        ' The mastro and conto names become a single space, so the names from the previous quadro
        ' are not reused for the next totals.
        memoryMastro = " "
        MemoryConto = " "


    End Sub

End Module
