' Writes the ADODB recordset rrcd1 into the Excel sheet reached through MyXl as one detail row per
' record, inserting a header whenever the "dettagli" value changes. The header also starts again
' on a change of currency, project or site when the matching Raggruppa flag is active. Each row
' gets running-balance formulas, and after the last record three nested total rows are added:
' detail, conto, then mastro. Position and grouping state live in module-level variables (Riga,
' Colonna, the Memoria values and the total-row arrays), which PrIntestazione_SConto_Dettagli
' shares. The caller must have rrcd1 open with at least one record and a sheet ready.
Imports ADODB
Imports ClsComandi.ComandiDb
Imports ClsComandi.ComandiSuExcel.GestisciExcel.MyXl

Partial Module Per_Excel_BItems

    ''' <summary>
    ''' Leaves rrcd1 positioned at EOF and leaves Riga on the last total row written.
    ''' </summary>
    Public Sub PrCrea_Excel_MastriNewDettagli()
        ' An empty recordset or a cursor sitting outside a record produces no output at all.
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
        ' Only slots 0 to 500 are cleared, so any more total rows than that would fall outside the
        ' array.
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
        ' From here on, a failing field read or cell write is skipped silently and execution
        ' continues with the next statement.
        On Error Resume Next

        While Not rrcd1.EOF
            With rrcd1
                If rrcd1.EOF Then Exit While
                ' IsNt is applied to each Raggruppa flag to decide whether that grouping is
                ' active. A change in the grouped key writes a new header and resynchronises the
                ' remembered keys, so the later checks do not fire again for the same record.
                If Not IsNt(RaggruppaValuta) Then

                    If MemoriaValuta <> rrcd1.Fields("IdValuta").Value Or IsNt(MemoriaValuta) Then

                        PrIntestazione_SConto_Dettagli()

                        memoria_SConto = rrcd1.Fields("dettagli").Value

                        MemoriaValuta = rrcd1.Fields("IdValuta").Value
                        MemoriaProgetto = rrcd1.Fields("idprogettorendiconto").Value
                        MemoriaSede = rrcd1.Fields("IdSedeCompetenza").Value
                    End If

                End If

                If Not IsNt(RaggruppaProgetto) Then
                    If MemoriaProgetto <> rrcd1.Fields("idprogettorendiconto").Value Or IsNt(MemoriaProgetto) Then

                        PrIntestazione_SConto_Dettagli()

                        memoria_SConto = rrcd1.Fields("dettagli").Value

                        MemoriaValuta = rrcd1.Fields("IdValuta").Value
                        MemoriaProgetto = rrcd1.Fields("idprogettorendiconto").Value
                        MemoriaSede = rrcd1.Fields("IdSedeCompetenza").Value
                    End If
                End If

                ' Unlike the currency and project blocks, only the site key is refreshed here.
                If Not IsNt(RaggruppaSede) Then
                    If MemoriaSede <> rrcd1.Fields("IdSedeCompetenza").Value Or IsNt(MemoriaSede) Then

                        PrIntestazione_SConto_Dettagli()

                        memoria_SConto = rrcd1.Fields("dettagli").Value

                        MemoriaSede = rrcd1.Fields("IdSedeCompetenza").Value

                    End If
                End If

                ' A change in "dettagli" always opens a new section. When any grouping is active,
                ' the remembered currency, project and site are also refreshed to the current
                ' record.
                If memoria_SConto <> rrcd1.Fields("dettagli").Value Or IsNt(memoria_SConto) Then

                    If Not IsNt(RaggruppaSede) Or Not IsNt(RaggruppaProgetto) Or Not IsNt(RaggruppaValuta) Then

                        PrIntestazione_SConto_Dettagli()

                        MemoriaValuta = rrcd1.Fields("IdValuta").Value
                        MemoriaProgetto = rrcd1.Fields("idprogettorendiconto").Value
                        MemoriaSede = rrcd1.Fields("IdSedeCompetenza").Value

                    Else

                        PrIntestazione_SConto_Dettagli()

                    End If
                    memoria_SConto = rrcd1.Fields("dettagli").Value

                    ' The section start is recorded after the header call, so the detail total
                    ' below sums from this row onward.
                    RigaInizioSConto = Riga

                End If


                ' Each record takes the next row. Column 1 holds BudgetItem, and fields 7 to 14
                ' fill columns B to I, so field 13 lands in H and field 14 in I.
                Riga += 1

                Colonna = 1
                'Popola Excel con la chiave (senza Totali della Chiave)
                'SOLO i campi visibili cioè esposti fino al 15 escluso IDDettaglio
                MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields("BudgetItem").Value

                For N = 7 To 14

                    Colonna += 1

                    MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields(N).Value
                Next

                ' After the loop N is 15, so the field value written next is immediately replaced
                ' by the formula.
                Colonna += 1
                MyXl.Application.Cells(Riga, Colonna).Select()

                MyXl.Application.Cells(Riga, Colonna).Font.Bold = True

                MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields(N).Value
                ' Running balance in column J: previous row's J plus H minus I. For example, on
                ' row 5 this writes "=J4 + H5-I5".
                MyXl.Application.Cells(Riga, Colonna).Value = "=J" & Riga - 1 & " + H" & Riga & "-I" & Riga

                ' Fields 15 and 16 fill columns K and L, the inputs of the second running balance.
                For N = 15 To 16
                    Colonna += 1

                    MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields(N).Value
                Next

                Colonna += 1
                MyXl.Application.Cells(Riga, Colonna).Select()

                MyXl.Application.Cells(Riga, Colonna).Font.Bold = True

                ' Second running balance in column M, built the same way from K and L. For
                ' example, on row 5 this writes "=M4 + K5-L5".
                MyXl.Application.Cells(Riga, Colonna).Value = "=M" & Riga - 1 & " + K" & Riga & "-L" & Riga


                ' Column N shows "No" or "Yes" depending on IsNt of Spunta. In the "Yes" branch,
                ' the Fields(17) value is overwritten straight away.
                If IsNt(rrcd1.Fields("Spunta").Value) Then
                    Colonna += 1
                    MyXl.Application.Cells(Riga, Colonna).Value = "No"

                Else
                    Colonna += 1

                    MyXl.Application.Cells(Riga, Colonna).Select()

                    MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
                    MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields(N).Value
                    MyXl.Application.Cells(Riga, Colonna).Value = "Yes"
                End If

                ' Fields 18 and 19 go to columns O and P. Fields 20 to 22 are skipped, and every
                ' field from 23 onward fills the following columns in order.
                For N = 18 To 19

                    Colonna += 1
                    MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields(N).Value

                Next

                For N = 23 To rrcd1.Fields.Count - 1

                    Colonna += 1
                    MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields(N).Value

                Next
                Colonna += 1
                MyXl.Application.Cells(Riga, Colonna).Value = "=(H" & Riga & "-I" & Riga & ")/(K" & Riga & "-L" & Riga & ")"

                .MoveNext()
            End With
        End While

        Riga += 1
        ' The cursor is at EOF after the loop, so it steps back one record to read the last
        ' BudgetItem and then returns to EOF.
        rrcd1.MovePrevious()
        MyXl.Application.Cells(Riga, 1).Value = rrcd1.Fields("BudgetItem").Value
        rrcd1.MoveNext()
        'colora
        For i = 1 To 16

            MyXl.Application.Cells(Riga, i).Select()
            MyXl.Application.Cells(Riga, i).Font.Bold = True
        Next

        MyXl.Application.Cells(Riga, 5).Value = "Totale  " & memoria_SConto

        ' If no detail row follows the section start, the range is pulled back one row so it does
        ' not include the total row itself.
        If RigaInizioSConto = Riga Then RigaInizioSConto = Riga - 1
        ' For example, with RigaInizioSConto = 3 and Riga = 8, this gives "=sum(H3:H7)"; I, K and
        ' L follow the same pattern.
        Stringa1 = "=sum(H" & RigaInizioSConto & ":H" & Riga - 1 & ")"
        Stringa2 = "=sum(I" & RigaInizioSConto & ":I" & Riga - 1 & ")"
        Stringa3 = "=sum(K" & RigaInizioSConto & ":K" & Riga - 1 & ")"
        Stringa4 = "=sum(L" & RigaInizioSConto & ":L" & Riga - 1 & ")"
        MyXl.Application.Cells(Riga, 8).Value = Stringa1
        MyXl.Application.Cells(Riga, 9).Value = Stringa2
        MyXl.Application.Cells(Riga, 11).Value = Stringa3
        MyXl.Application.Cells(Riga, 12).Value = Stringa4

        ' The detail total's row is stored so the conto total below can reference it.
        z2 += 1

        ArrayRigheTotaliConti(z2) = Riga


        If Not IsNt(z2) Then
            On Error Resume Next ' non ci sono totali di SpeseVeiocolo[1] se ra

            Riga += 2
            For i = 1 To 16
                MyXl.Application.Cells(Riga, i).Select()
                MyXl.Application.Cells(Riga, i).Font.Bold = True
            Next

            Stringa1 = ""
            Stringa2 = ""
            Stringa3 = ""
            Stringa4 = ""

            ' The conto total adds up the stored detail-total rows cell by cell. For example, rows
            ' 8 and 15 give "=H8+H15".
            MyXl.Application.Cells(Riga, 5).Value = "Totale  " & memoria_Conto
            Stringa1 = "="
            Stringa2 = "="
            Stringa3 = "="
            Stringa4 = "="
            If Not IsNt(ArrayRigheTotaliConti(1)) Then

                Stringa1 = Stringa1 & "H" & ArrayRigheTotaliConti(1)
                Stringa2 = Stringa2 & "I" & ArrayRigheTotaliConti(1)
                Stringa3 = Stringa3 & "K" & ArrayRigheTotaliConti(1)
                Stringa4 = Stringa4 & "L" & ArrayRigheTotaliConti(1)
            End If
            If z2 > 1 Then
                For N = 2 To z2
                    If Not IsNt(ArrayRigheTotaliConti(N)) Then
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

            ' The conto total's row is handed up to the mastro level, and the detail-level list is
            ' emptied.
            z1 += 1
            ArrayRigheTotaliMastri(z1) = Riga
            z2 = 0
            For i = 0 To 500
                ArrayRigheTotaliConti(i) = 0
            Next

        End If


        If Not IsNt(z1) Then


            Riga += 2
            For i = 1 To 16

                MyXl.Application.Cells(Riga, i).Select()
                MyXl.Application.Cells(Riga, i).Font.Bold = True
            Next
            MyXl.Application.Cells(Riga, 5).Value = "Totale  " & memoria_Mastro
            ' The mastro total chains the stored conto-total rows the same way, starting from slot
            ' 1.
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

            ' The counter and array are cleared so a later run starts with no mastro rows.
            z1 = 0
            For i = 0 To 500
                ArrayRigheTotaliMastri(i) = 0
            Next
        End If
    End Sub

End Module
