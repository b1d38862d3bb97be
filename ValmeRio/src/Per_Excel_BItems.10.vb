' Writes each record of rrcd1 as one row of the Excel sheet reached through MyXl, then adds bold
' total rows for the last sub-account, its account and its master group. Row and column cursors,
' remembered group keys and the arrays of total-row numbers are module-level state shared with the
' rest of the partial module, and they are reset at the start. PrIntestazione_SConto is called
' whenever the "dettagli" value changes. Balances and totals are written as formulas, so the sheet
' recalculates if amounts are edited.
Partial Module Per_Excel_BItems

    Public Sub PrCrea_Excel_MastriNew()

        ' An empty record set writes nothing.
        If rrcd1.EOF = True Or rrcd1.BOF = True Then Exit Sub

        ' These counters live at module level, so they are reset here to keep an earlier run from
        ' shifting rows or totals. z2 counts the recorded sub-account totals and z1 counts the
        ' recorded account totals.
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

        ' The total formulas read slots 1 up to the counter, so row numbers left over from an
        ' earlier run would add the wrong rows.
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

        ' From here any runtime error, such as in a cell write or a field lookup, is skipped and
        ' execution goes on with the next statement.
        On Error Resume Next

        Do While Not rrcd1.EOF

            With rrcd1

                If rrcd1.EOF Then

                    Exit Do

                End If

                ' A new "dettagli" value starts a sub-account group, and its header is produced
                ' before the record's row is written.
                If memoria_SConto <> rrcd1.Fields("dettagli").Value Or IsNothing.IsNt(memoria_SConto) Then

                    PrIntestazione_SConto()

                    memoria_SConto = rrcd1.Fields("dettagli").Value

                End If

                Riga = Riga + 1
                Colonna = 1

                ' Column A gets the budget item, and fields 7 to 14 fill columns B to I, so fields
                ' 13 and 14 land in H and I.
                MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields("BudgetItem").Value

                For N = 7 To 14
                    Colonna = Colonna + 1
                    MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields(N).Value
                Next

                Colonna = Colonna + 1
                ' Column J is a running balance: on row 12 it becomes "=J11 + H12-I12".
                MyXl.Application.Cells(Riga, Colonna).Value = "=J" & Riga - 1 & " + H" & Riga & "-I" & Riga


                ' Fields 15 and 16 go to K and L, and column M keeps their running balance, e.g.
                ' "=M11 + K12-L12".
                For N = 15 To 16
                    Colonna = Colonna + 1
                    MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields(N).Value
                Next

                Colonna = Colonna + 1
                MyXl.Application.Cells(Riga, Colonna).Value = "=M" & Riga - 1 & " + K" & Riga & "-L" & Riga

                If IsNothing.IsNt(rrcd1.Fields("Spunta").Value) Then
                    Colonna = Colonna + 1
                    MyXl.Application.Cells(Riga, Colonna).Value = "No"
                Else
                    Colonna = Colonna + 1
                    MyXl.Application.Cells(Riga, Colonna).Value = "Yes"
                End If


                ' Fields 18 and 19 fill O and P. Fields 20 to 22 are not written, and each field
                ' from 23 on takes the next column from Q.
                For N = 18 To 19
                    Colonna = Colonna + 1
                    MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields(N).Value
                Next

                For N = 23 To rrcd1.Fields.Count - 1
                    Colonna = Colonna + 1
                    MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields(N).Value
                Next
                .MoveNext()

            End With

        Loop

        ' The loop leaves the cursor past the last record, so it steps back to read that record's
        ' budget item and then forward again.
        Riga = Riga + 1
        rrcd1.MovePrevious()
        MyXl.Application.Cells(Riga, 1).Value = rrcd1.Fields("BudgetItem").Value 'Totale sottoconto
        rrcd1.MoveNext()

        For i = 1 To 16
            MyXl.Application.Cells(Riga, i).Select()
            MyXl.Application.Cells(Riga, i).Font.Bold = True
        Next

        MyXl.Application.Cells(Riga, 5).Value = "Totale  " & memoria_SConto

        ' Start row 4 and total row 10 give "=sum(H4:H9)". If the two rows are equal, the start
        ' moves up one so the range does not cover the total row itself.
        If RigaInizioSConto = Riga Then RigaInizioSConto = Riga - 1
        Stringa1 = "=sum(H" & RigaInizioSConto & ":H" & Riga - 1 & ")"
        Stringa2 = "=sum(I" & RigaInizioSConto & ":I" & Riga - 1 & ")"
        Stringa3 = "=sum(K" & RigaInizioSConto & ":K" & Riga - 1 & ")"
        Stringa4 = "=sum(L" & RigaInizioSConto & ":L" & Riga - 1 & ")"

        MyXl.Application.Cells(Riga, 8).Value = Stringa1
        MyXl.Application.Cells(Riga, 9).Value = Stringa2
        MyXl.Application.Cells(Riga, 11).Value = Stringa3
        MyXl.Application.Cells(Riga, 12).Value = Stringa4

        ' The row is recorded so the account total can refer to it.
        z2 = z2 + 1
        ArrayRigheTotaliConti(z2) = Riga

        If IsNothing.IsNt(z2) = False Then

            On Error Resume Next
            Riga = Riga + 2
            For i = 1 To 16
                MyXl.Application.Cells(Riga, i).Select()
                MyXl.Application.Cells(Riga, i).Font.Bold = True
            Next

            MyXl.Application.Cells(Riga, 5).Value = "Totale  " & memoria_Conto


            ' The recorded rows are added one by one: rows 10 and 25 give "=H10+H25". The row is
            ' then recorded for the master total, and the sub-account list is cleared.
            Stringa1 = "=H" & ArrayRigheTotaliConti(1)
            Stringa2 = "=I" & ArrayRigheTotaliConti(1)
            Stringa3 = "=K" & ArrayRigheTotaliConti(1)
            Stringa4 = "=L" & ArrayRigheTotaliConti(1)

            If z2 > 1 Then

                For N = 2 To z2
                    Stringa1 = Stringa1 & "+H" & ArrayRigheTotaliConti(N)
                    Stringa2 = Stringa2 & "+I" & ArrayRigheTotaliConti(N)
                    Stringa3 = Stringa3 & "+K" & ArrayRigheTotaliConti(N)
                    Stringa4 = Stringa4 & "+L" & ArrayRigheTotaliConti(N)
                Next

            End If

            MyXl.Application.Cells(Riga, 8).Value = Stringa1
            MyXl.Application.Cells(Riga, 9).Value = Stringa2
            MyXl.Application.Cells(Riga, 11).Value = Stringa3
            MyXl.Application.Cells(Riga, 12).Value = Stringa4

            z2 = 0
            z1 = z1 + 1
            ArrayRigheTotaliMastri(z1) = Riga


            For i = 0 To 500
                ArrayRigheTotaliConti(i) = 0
            Next

        End If

        If IsNothing.IsNt(z1) = False Then

            Riga = Riga + 2
            For i = 1 To 16
                MyXl.Application.Cells(Riga, i).Select()
                MyXl.Application.Cells(Riga, i).Font.Bold = True
            Next

            MyXl.Application.Cells(Riga, 5).Value = "Totale  " & memoria_Mastro


            ' The master total is built the same way from the account-total rows, and its list is
            ' then cleared.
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
