' Writes the records of the shared recordset rrcd1 into the Excel sheet reached through MyXl as a
' ledger, one row per record, then adds bold total rows. The row and column cursors (Riga,
' Colonna), the group memories and the total-row arrays are module-level state shared with
' PrIntestazione_SConto_Dettagli, which is called whenever a new group starts. Each row carries
' running-balance formulas that refer to the row above, and groups are detected only by a change
' from the previous record, so a group stays in one block only if the records arrive ordered by
' those fields. After the last record the totals are built bottom-up: a sub-account SUM, an
' account total over the registered sub-account totals, then a master total over the account
' totals.
Partial Module Per_Excel_BItems
    Public Sub PrCrea_Excel_MastriRendiconto()

        ' Nothing is written when the recordset is at either end, which includes an empty
        ' recordset; the export starts from the current record.
        If rrcd1.EOF Or rrcd1.BOF Then Exit Sub

        ' z2 and z1 count the registered sub-account and account total rows; N is reused below
        ' both as a field index and as a loop counter.
        z1 = 0
        z2 = 0
        z3 = 0
        N = 0
        i = 0
        Riga = 0
        Colonna = 1

        Riga = 0
        Colonna = 1
        RigaInizioMastro = 0
        RigaInizioConto = 0
        RigaInizioSConto = 0
        RigaInizioProgetto = 0
        rigaInizioValuta = 0
        rigaInizioSede = 0


        ' Clears the lists of total-row numbers so entries from an earlier export are not added
        ' into this export's formulas.
        For i = 0 To 500
            ArrayRigheTotaliConti(i) = 0
        Next
        For i = 0 To 500
            ArrayRigheTotaliMastri(i) = 0
        Next

        memoria_Mastro = ""
        memoria_Conto = ""
        memoria_SConto = ""

        MemoriaValuta = 0
        MemoriaProgetto = 0
        MemoriaSede = 0

        ' From here to the end any runtime error is skipped and execution resumes at the next
        ' statement, so a missing field or a failed Excel call leaves a cell unwritten instead of
        ' stopping the export.
        On Error Resume Next

        Do While Not rrcd1.EOF

            With rrcd1

                If rrcd1.EOF Then Exit Do

                ' With currency grouping on, a change of IdValuta starts a new block: the header
                ' routine runs and all memories are reloaded from the current record, so the
                ' checks below compare against this row's values.
                If Not IsNothing.IsNt(RaggruppaValuta) Then
                    If MemoriaValuta <> rrcd1.Fields("IdValuta").Value Or IsNothing.IsNt(MemoriaValuta) Then
                        PrIntestazione_SConto_Dettagli()
                        memoria_SConto = rrcd1.Fields("dettagli").Value
                        MemoriaValuta = rrcd1.Fields("IdValuta").Value
                        MemoriaProgetto = rrcd1.Fields("idprogetto").Value
                        MemoriaSede = rrcd1.Fields("IdSedeCompetenza").Value
                    End If
                End If


                ' Same test for the project, while the site test below reloads only the
                ' sub-account and site memories.
                If Not IsNothing.IsNt(RaggruppaProgetto) Then
                    If MemoriaProgetto <> rrcd1.Fields("idprogetto").Value Or IsNothing.IsNt(MemoriaProgetto) Then
                        PrIntestazione_SConto_Dettagli()
                        memoria_SConto = rrcd1.Fields("dettagli").Value
                        MemoriaValuta = rrcd1.Fields("IdValuta").Value
                        MemoriaProgetto = rrcd1.Fields("idprogetto").Value
                        MemoriaSede = rrcd1.Fields("IdSedeCompetenza").Value
                    End If
                End If


                If Not IsNothing.IsNt(RaggruppaSede) Then
                    If MemoriaSede <> rrcd1.Fields("IdSedeCompetenza").Value Or IsNothing.IsNt(MemoriaSede) Then
                        PrIntestazione_SConto_Dettagli()
                        memoria_SConto = rrcd1.Fields("dettagli").Value
                        MemoriaSede = rrcd1.Fields("IdSedeCompetenza").Value
                    End If
                End If



                ' A change in dettagli starts a new sub-account block, refreshing the other
                ' memories as well when any grouping option is on. RigaInizioSConto takes the row
                ' the header routine leaves in Riga and becomes the first row of the final SUM
                ' range.
                If memoria_SConto <> rrcd1.Fields("dettagli").Value Or IsNothing.IsNt(memoria_SConto) Then
                    If Not IsNothing.IsNt(RaggruppaSede) Or Not IsNothing.IsNt(RaggruppaProgetto) Or Not IsNothing.IsNt(RaggruppaValuta) Then
                        PrIntestazione_SConto_Dettagli()
                        MemoriaValuta = rrcd1.Fields("IdValuta").Value
                        MemoriaProgetto = rrcd1.Fields("idprogetto").Value
                        MemoriaSede = rrcd1.Fields("IdSedeCompetenza").Value
                    Else
                        PrIntestazione_SConto_Dettagli()
                    End If
                    memoria_SConto = rrcd1.Fields("dettagli").Value
                    RigaInizioSConto = Riga
                End If


                ' Each record gets a new row, with the column cursor back at A.
                Riga = Riga + 1
                Colonna = 1


                MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields("BudgetItem").Value


                For N = 7 To 14
                    Colonna = Colonna + 1
                    MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields(N).Value
                Next

                Colonna = Colonna + 1
                MyXl.Application.Cells(Riga, Colonna).Select()
                MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
                MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields(N).Value
                ' Column J is a running balance: the previous row's J plus this row's H minus I,
                ' so for Riga = 5 the formula is =J4 + H5-I5.
                MyXl.Application.Cells(Riga, Colonna).Value = "=J" & Riga - 1 & " + H" & Riga & "-I" & Riga
                ' Fields 15 and 16 fill columns K and L.
                For N = 15 To 16
                    Colonna = Colonna + 1
                    MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields(N).Value
                Next

                Colonna = Colonna + 1
                MyXl.Application.Cells(Riga, Colonna).Select()
                MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
                ' Column M is a second running balance over K and L, built the same way as J.
                MyXl.Application.Cells(Riga, Colonna).Value = "=M" & Riga - 1 & " + K" & Riga & "-L" & Riga

                ' Column N shows No or Yes according to Spunta, and both branches advance one
                ' column so the later columns stay aligned.
                If IsNothing.IsNt(rrcd1.Fields("Spunta").Value) Then
                    Colonna = Colonna + 1
                    MyXl.Application.Cells(Riga, Colonna).Value = "No"
                Else
                    Colonna = Colonna + 1
                    MyXl.Application.Cells(Riga, Colonna).Select()
                    MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
                    MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields(N).Value
                    MyXl.Application.Cells(Riga, Colonna).Value = "Yes"
                End If


                ' Fields 18 and 19 go to columns O and P; the fields at indexes 20 to 22 are never
                ' written.
                For N = 18 To 19
                    Colonna = Colonna + 1
                    MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields(N).Value
                Next


                ' Every field from index 23 onward is appended from column Q, so extra recordset
                ' columns widen the sheet.
                For N = 23 To rrcd1.Fields.Count - 1
                    Colonna = Colonna + 1
                    MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields(N).Value
                Next

                ' MoveNext is the loop's only advance, and the loop ends once it reaches EOF.
                .MoveNext()

            End With

        Loop
        ' After the loop Riga moves to a new row that holds the total of the last sub-account
        ' block.
        Riga = Riga + 1

        ' Steps back to the last record to copy its BudgetItem into column A, then forward again
        ' to EOF.
        rrcd1.MovePrevious()
        MyXl.Application.Cells(Riga, 1).Value = rrcd1.Fields("BudgetItem").Value
        rrcd1.MoveNext()
        For i = 1 To 16
            MyXl.Application.Cells(Riga, i).Select()
            MyXl.Application.Cells(Riga, i).Font.Bold = True
        Next
        MyXl.Application.Cells(Riga, 5).Value = "Totale  " & memoria_SConto

        ' If the block starts on the total row itself, the start moves up one row, otherwise the
        ' SUM range would include the total cell and refer to itself.
        If RigaInizioSConto = Riga Then
            RigaInizioSConto = Riga - 1
        End If


        ' Sums H, I, K and L from the block's start row to the row above the total; with the start
        ' at 3 and the total on row 8 the first formula is =sum(H3:H7).
        Stringa1 = "=sum(H" & RigaInizioSConto & ":H" & Riga - 1 & ")"
        Stringa2 = "=sum(I" & RigaInizioSConto & ":I" & Riga - 1 & ")"
        Stringa3 = "=sum(K" & RigaInizioSConto & ":K" & Riga - 1 & ")"
        Stringa4 = "=sum(L" & RigaInizioSConto & ":L" & Riga - 1 & ")"

        MyXl.Application.Cells(Riga, 8).Value = Stringa1
        MyXl.Application.Cells(Riga, 9).Value = Stringa2
        MyXl.Application.Cells(Riga, 11).Value = Stringa3
        MyXl.Application.Cells(Riga, 12).Value = Stringa4

        ' Registers this total row so that the account total can add it.
        z2 = z2 + 1
        ArrayRigheTotaliConti(z2) = Riga

        ' The account total goes two rows below and adds the cell of each registered sub-account
        ' total, so rows 8 and 15 give =H8+H15 in column H.
        If Not (IsNothing.IsNt(z2)) Then
            On Error Resume Next
            Riga = Riga + 2
            For i = 1 To 16
                MyXl.Application.Cells(Riga, i).Select()
                MyXl.Application.Cells(Riga, i).Font.Bold = True
            Next
            Stringa1 = ""
            Stringa2 = ""
            Stringa3 = ""
            Stringa4 = ""
            MyXl.Application.Cells(Riga, 5).Value = "Totale  " & memoria_Conto
            Stringa1 = "="
            Stringa2 = "="
            Stringa3 = "="
            Stringa4 = "="
            If Not IsNothing.IsNt(ArrayRigheTotaliConti(1)) Then
                Stringa1 = Stringa1 & "H" & ArrayRigheTotaliConti(1)
                Stringa2 = Stringa2 & "I" & ArrayRigheTotaliConti(1)
                Stringa3 = Stringa3 & "K" & ArrayRigheTotaliConti(1)
                Stringa4 = Stringa4 & "L" & ArrayRigheTotaliConti(1)
            End If

            If z2 > 1 Then
                For N = 2 To z2
                    If Not IsNothing.IsNt(ArrayRigheTotaliConti(N)) Then
                        Stringa1 = Stringa1 & "+H" & ArrayRigheTotaliConti(N)
                        Stringa2 = Stringa2 & "+I" & ArrayRigheTotaliConti(N)
                        Stringa3 = Stringa3 & "+K" & ArrayRigheTotaliConti(N)
                        Stringa4 = Stringa4 & "+L" & ArrayRigheTotaliConti(N)
                    End If
                Next
            End If

            MyXl.Application.Cells(Riga, 8).Value = Stringa1
            MyXl.Application.Cells(Riga, 9).Value = Stringa2
            MyXl.Application.Cells(Riga, 11).Value = Stringa3
            MyXl.Application.Cells(Riga, 12).Value = Stringa4

            ' Registers the account total for the master total, then empties the sub-account list
            ' so no entry is counted twice.
            z1 = z1 + 1
            ArrayRigheTotaliMastri(z1) = Riga
            z2 = 0
            For i = 0 To 500
                ArrayRigheTotaliConti(i) = 0
            Next
        End If


        ' The master total goes two more rows down and adds every registered account total in the
        ' same way, after which its counter and list are cleared.
        If Not IsNothing.IsNt(z1) Then
            Riga = Riga + 2

            For i = 1 To 16
                MyXl.Application.Cells(Riga, i).Select()
                MyXl.Application.Cells(Riga, i).Font.Bold = True
            Next
            MyXl.Application.Cells(Riga, 5).Value = "Totale  " & memoria_Mastro
            Stringa1 = "=H" & ArrayRigheTotaliMastri(1)

            Stringa2 = "=I" & ArrayRigheTotaliMastri(1)
            Stringa3 = "=K" & ArrayRigheTotaliMastri(1)

            Stringa4 = "=L" & ArrayRigheTotaliMastri(1)

            If z1 > 1 Then
                For N = 2 To z1
                    Stringa1 = Stringa1 & "+H" & ArrayRigheTotaliMastri(N)
                    Stringa2 = Stringa2 & "+I" & ArrayRigheTotaliMastri(N)
                    Stringa3 = Stringa3 & "+K" & ArrayRigheTotaliMastri(N)
                    Stringa4 = Stringa4 & "+L" & ArrayRigheTotaliMastri(N)
                Next
            End If

            MyXl.Application.Cells(Riga, 8).Value = Stringa1
            MyXl.Application.Cells(Riga, 9).Value = Stringa2
            MyXl.Application.Cells(Riga, 11).Value = Stringa3
            MyXl.Application.Cells(Riga, 12).Value = Stringa4

            z1 = 0

            For i = 0 To 500
                ArrayRigheTotaliMastri(i) = 0
            Next

        End If


    End Sub
End Module
