' Copies the rows of the shared recordset rrcd1 into the active Excel sheet through MyXl, one row
' per record, and then appends bold total rows. While it walks the records, it compares each
' record's currency, project, site and detail values with the last ones seen. When the matching
' grouping option is set, or when the detail changes, it calls PrIntestazione_SConto_Dettagli to
' write a heading. The module-level counters z1 and z2 and the arrays ArrayRigheTotaliConti and
' ArrayRigheTotaliMastri carry the rows of each total level, so every higher total is a formula
' adding the total rows below it.
Partial Module Per_Excel_BItems

    Public Sub PrCrea_Excel_BINewDettagli()
        Dim FrmRs As ADODB.Recordset

        ' An empty recordset, or one positioned outside its rows, writes nothing and leaves the
        ' sheet and the shared counters untouched.
        If rrcd1.EOF Or rrcd1.BOF Then Exit Sub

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

        ' Row lists left from an earlier run would otherwise be summed into this run's total
        ' formulas.
        For i = 0 To 500
            ArrayRigheTotaliConti(i) = 0
        Next i
        For i = 0 To 500
            ArrayRigheTotaliMastri(i) = 0
        Next i

        ' Cleared so the group comparisons below do not match values left from an earlier run.
        memoria_Mastro = ""
        memoria_Conto = ""
        memoria_SConto = ""
        MemoriaValuta = 0
        MemoriaProgetto = 0
        MemoriaSede = 0

        ' From here on, a failing field read or cell write is skipped and the next statement runs,
        ' so a bad record produces a partial row instead of stopping the export.
        On Error Resume Next

        Do While rrcd1.EOF = False

            ' FrmRs is only another reference to rrcd1, so the MoveNext at the end of the loop
            ' advances rrcd1 as well, and that is what ends the loop.
            FrmRs = rrcd1

            If rrcd1.EOF Then Exit Do

            If IsNt(RaggruppaValuta) = False Then
                If MemoriaValuta <> rrcd1.Fields("IdValuta").Value Or IsNt(MemoriaValuta) = True Then
                    ' scrive la riga sconto
                    PrIntestazione_SConto_Dettagli()
                    memoria_SConto = rrcd1.Fields("dettagli").Value
                    MemoriaValuta = rrcd1.Fields("IdValuta").Value
                    ' A currency change also resets project and site, so their checks do not add
                    ' headings for this record. A project change resets the site too.
                    MemoriaProgetto = rrcd1.Fields("idprogettorendiconto").Value
                    MemoriaSede = rrcd1.Fields("IdSedeCompetenza").Value
                End If
            End If

            ' A project change resets all the remembered values, so the site check below does not
            ' add a second heading for the same record.
            If IsNt(RaggruppaProgetto) = False Then
                If MemoriaProgetto <> rrcd1.Fields("idprogettorendiconto").Value Or IsNt(MemoriaProgetto) = True Then
                    ' scrive la riga sconto
                    PrIntestazione_SConto_Dettagli()
                    memoria_SConto = rrcd1.Fields("dettagli").Value
                    MemoriaValuta = rrcd1.Fields("IdValuta").Value
                    MemoriaProgetto = rrcd1.Fields("idprogettorendiconto").Value
                    MemoriaSede = rrcd1.Fields("IdSedeCompetenza").Value
                End If
            End If

            ' A site change updates only the detail and the site, leaving the currency and the
            ' project as they were.
            If IsNt(RaggruppaSede) = False Then
                If MemoriaSede <> rrcd1.Fields("IdSedeCompetenza").Value Or IsNt(MemoriaSede) = True Then
                    ' scrive la riga sconto
                    PrIntestazione_SConto_Dettagli()
                    memoria_SConto = rrcd1.Fields("dettagli").Value
                    MemoriaSede = rrcd1.Fields("IdSedeCompetenza").Value
                End If
            End If

            ' A new detail always gets a heading. When any grouping is active, the remembered
            ' currency, project and site are also synced, so the next record does not trigger a
            ' heading again.
            If memoria_SConto <> rrcd1.Fields("dettagli").Value Or IsNt(memoria_SConto) = True Then
                If IsNt(RaggruppaSede) = False Or IsNt(RaggruppaProgetto) = False Or IsNt(RaggruppaValuta) = False Then
                    PrIntestazione_SConto_Dettagli()
                    MemoriaValuta = rrcd1.Fields("IdValuta").Value
                    MemoriaProgetto = rrcd1.Fields("idprogettorendiconto").Value
                    MemoriaSede = rrcd1.Fields("IdSedeCompetenza").Value
                Else
                    PrIntestazione_SConto_Dettagli()
                End If
                memoria_SConto = rrcd1.Fields("dettagli").Value
                ' The start row of the current detail group is the lower bound of the subtotal
                ' sums after the loop.
                RigaInizioSConto = Riga
            End If

            Riga = Riga + 1
            Colonna = 1

            ' Column A holds BudgetItem. Fields 4 to 11 fill columns B to I, so field 10 lands in
            ' H and field 11 in I, the two columns used by the running balance.
            MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields("BudgetItem").Value
            For N = 4 To 11
                Colonna = Colonna + 1
                MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields(N).Value
            Next

            Colonna = Colonna + 1
            MyXl.Application.Cells(Riga, Colonna).Select()
            MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
            ' The raw field value is overwritten at once by a running-balance formula. On row 7,
            ' for example, J7 becomes "=J6 + H7-I7", the previous balance plus H minus I.
            MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields(N).Value
            MyXl.Application.Cells(Riga, Colonna).Value = "=J" & Riga - 1 & " + H" & Riga & "-I" & Riga

            For N = 12 To 13
                Colonna = Colonna + 1
                MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields(N).Value
            Next

            Colonna = Colonna + 1
            MyXl.Application.Cells(Riga, Colonna).Select()
            MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
            ' Second running balance in column M: on row 7 it is "=M6 + K7-L7", using fields 12
            ' and 13 written to K and L.
            MyXl.Application.Cells(Riga, Colonna).Value = "=M" & Riga - 1 & " + K" & Riga & "-L" & Riga

            ' Fields 14 to 19 are not copied one by one. Only Spunta appears, as "No" when IsNt
            ' reports it, otherwise as a bold "Yes" in column N.
            If IsNt(rrcd1.Fields("Spunta").Value) = True Then
                Colonna = Colonna + 1
                MyXl.Application.Cells(Riga, Colonna).Value = "No"
            Else
                Colonna = Colonna + 1
                MyXl.Application.Cells(Riga, Colonna).Select()
                MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
                MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields(N).Value
                MyXl.Application.Cells(Riga, Colonna).Value = "Yes"
            End If

            ' Fields 20 to 23 go to columns O to R, and every remaining field continues from
            ' column S onward.
            For N = 20 To 23
                Colonna = Colonna + 1
                MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields(N).Value
            Next

            For N = 24 To rrcd1.Fields.Count - 1
                Colonna = Colonna + 1
                MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields(N).Value
            Next

            FrmRs.MoveNext()

            ' Only the local reference is released; rrcd1 stays open and positioned.
            FrmRs = Nothing

        Loop

        ' scrive riga sconto prima di passare  a nuova valuta
        Riga = Riga + 1

        ' At this point rrcd1 is at EOF, so it steps back to read the last record's BudgetItem and
        ' then returns to EOF. This needs a cursor that can move backward.
        rrcd1.MovePrevious()
        MyXl.Application.Cells(Riga, 1).Value = rrcd1.Fields("BudgetItem").Value
        rrcd1.MoveNext()

        For i = 1 To 16
            MyXl.Application.Cells(Riga, i).Select()
            MyXl.Application.Cells(Riga, i).Font.Bold = True
        Next

        MyXl.Application.Cells(Riga, 5).Value = "Totale  " & memoria_SConto

        ' Keeps the sum range from starting on the total row itself. If both equal 10, the range
        ' becomes row 9 to row 9.
        If RigaInizioSConto = Riga Then
            RigaInizioSConto = Riga - 1
        End If

        ' Sums only the last detail group, from its start row to the row above. With a start of 3
        ' and a total on row 10, this gives "=sum(H3:H9)". Columns H, I, K and L are the movement
        ' columns.
        Stringa1 = "=sum(H" & RigaInizioSConto & ":H" & Riga - 1 & ")"
        Stringa2 = "=sum(I" & RigaInizioSConto & ":I" & Riga - 1 & ")"
        Stringa3 = "=sum(K" & RigaInizioSConto & ":K" & Riga - 1 & ")"
        Stringa4 = "=sum(L" & RigaInizioSConto & ":L" & Riga - 1 & ")"

        MyXl.Application.Cells(Riga, 8).Value = Stringa1
        MyXl.Application.Cells(Riga, 9).Value = Stringa2
        MyXl.Application.Cells(Riga, 11).Value = Stringa3
        MyXl.Application.Cells(Riga, 12).Value = Stringa4

        ' qui gestisce le righe totali
        z2 = z2 + 1
        ' z2 counts the subtotal rows stored in ArrayRigheTotaliConti starting at index 1; index 0
        ' is never filled.
        ArrayRigheTotaliConti(z2) = Riga

        If IsNt(z2) = False Then
            On Error Resume Next

            ' Leaves one blank row between the subtotal and the next total.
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

            ' The account total adds the subtotal rows cell by cell. For subtotals on rows 10 and
            ' 25, column H gets "=H10+H25".
            If IsNt(ArrayRigheTotaliConti(1)) = False Then
                Stringa1 = Stringa1 & "H" & ArrayRigheTotaliConti(1)
                Stringa2 = Stringa2 & "I" & ArrayRigheTotaliConti(1)
                Stringa3 = Stringa3 & "K" & ArrayRigheTotaliConti(1)
                Stringa4 = Stringa4 & "L" & ArrayRigheTotaliConti(1)
            End If

            If z2 > 1 Then
                For N = 2 To z2
                    If IsNt(ArrayRigheTotaliConti(N)) = False Then
                        Stringa1 = Stringa1 & "+H" & ArrayRigheTotaliConti(N)
                        Stringa2 = Stringa2 & "+I" & ArrayRigheTotaliConti(N)
                        Stringa3 = Stringa3 & "+K" & ArrayRigheTotaliConti(N)
                        Stringa4 = Stringa4 & "+L" & ArrayRigheTotaliConti(N)
                    End If
                Next N
            End If

            MyXl.Application.Cells(Riga, 8).Value = Stringa1
            MyXl.Application.Cells(Riga, 9).Value = Stringa2
            MyXl.Application.Cells(Riga, 11).Value = Stringa3
            MyXl.Application.Cells(Riga, 12).Value = Stringa4

            ' The account total row is recorded as one entry of the upper total level, and the
            ' subtotal list is emptied for a later group.
            z1 = z1 + 1
            ArrayRigheTotaliMastri(z1) = Riga

            z2 = 0
            ' cancella le righe totali del conto
            For i = 0 To 500
                ArrayRigheTotaliConti(i) = 0
            Next i
        End If

        If IsNt(z1) = False Then

            ' The top total, two rows lower, adds the account total rows the same way, for example
            ' "=H12" when there is only one.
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
            ' cancella le righe totali
            z1 = 0
            For i = 0 To 500
                ArrayRigheTotaliMastri(i) = 0
            Next i
        End If

    End Sub


End Module
