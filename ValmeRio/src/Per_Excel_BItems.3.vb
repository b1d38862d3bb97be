' Writes the heading block for a new sub-account into the Excel sheet, driven by the current
' record of rrcd1, and first closes the previous sub-account with a totals row when one is open.
' It relies on module-level state: Riga is the current output row, RigaInizioSConto is the first
' detail row of the open sub-account, and memoria_Conto and memoria_SConto are the account and
' sub-account last printed. When the account changes, it calls PrIntestazione_Conto before the
' sub-account heading. It leaves RigaInizioSConto set so the next totals row knows where its sums
' start.
Partial Module Per_Excel_BItems

    Public Sub PrIntestazione_SConto()
        ' A remembered account means a sub-account was already printed, so its section may need
        ' closing before the new heading.
        If Not IsNt(memoria_Conto) Then
            ' Without a start row for the open sub-account there are no detail rows to total.
            If Not IsNt(RigaInizioSConto) Then
                Riga = Riga + 1
                For i = 1 To 16
                    MyXl.Application.Cells(Riga, i).Select()
                    MyXl.Application.Cells(Riga, i).Font.Bold = True
                Next i
                ' From here on, any runtime error skips to the next statement, so a failed
                ' recordset move or cell write does not stop the report.
                On Error GoTo Errore
                ' The cursor is already on the first record of the new sub-account, so it steps
                ' back one record to label the total with the previous record's BudgetItem;
                ' MoveNext then restores the position.
                rrcd1.MovePrevious()

                MyXl.Application.Cells(Riga, 1).Value = rrcd1.Fields("BudgetItem").Value
                rrcd1.MoveNext()
                ' memoria_SConto still holds the previous sub-account's details here; it is only
                ' replaced further down.
                MyXl.Application.Cells(Riga, 5).Value = "Totale  " & memoria_SConto

                ' With no detail rows, the start equals the total row and would give a reversed
                ' range; e.g. Riga 12 and start 12 become =sum(H11:H11).
                If RigaInizioSConto = Riga Then
                    RigaInizioSConto = Riga - 1
                End If
                ' Totals go in columns H, I, K and L, which the header row labels Dare, Avere,
                ' Dare € and Avere €; e.g. start 12 and Riga 20 give =sum(H12:H19).
                Stringa1 = "=sum(H" & RigaInizioSConto & ":H" & Riga - 1 & ")"
                Stringa2 = "=sum(I" & RigaInizioSConto & ":I" & Riga - 1 & ")"
                Stringa3 = "=sum(K" & RigaInizioSConto & ":K" & Riga - 1 & ")"
                Stringa4 = "=sum(L" & RigaInizioSConto & ":L" & Riga - 1 & ")"
                MyXl.Application.Cells(Riga, 8).Value = Stringa1
                MyXl.Application.Cells(Riga, 9).Value = Stringa2
                MyXl.Application.Cells(Riga, 11).Value = Stringa3
                MyXl.Application.Cells(Riga, 12).Value = Stringa4
                ' The counter is advanced before storing, so each totals row goes into the next
                ' slot of ArrayRigheTotaliConti.
                z2 = z2 + 1
                ArrayRigheTotaliConti(z2) = Riga
            End If
            ' Leaves a blank row between the totals row and the next heading.
            Riga = Riga + 2
            ' A change in the sottogruppi field means a new account, whose heading is printed
            ' before the sub-account heading.
            If memoria_Conto <> rrcd1.Fields("sottogruppi").Value Or IsNt(memoria_Conto) Then
                PrIntestazione_Conto()
            End If
            memoria_SConto = rrcd1.Fields("dettagli").Value
            ' Each cell is selected so that the Selection-based font and palette settings apply to
            ' it; the same pattern recurs below.
            For N = 1 To 16
                MyXl.Application.Cells(Riga, N).Select()
                On Error GoTo Errore
                MyXl.Application.Cells(Riga, N).Font.Bold = True
                With MyXl.Application.Selection.Font
                    .NAME = "Times New Roman"
                    .Size = 10
                End With
                With MyXl.Application.Selection.Interior
                    .ColorIndex = 33
                End With
            Next N
        Else
            ' No section was open, so there is nothing to total; the account heading is printed
            ' when no account is remembered or the account differs.
            If memoria_Conto <> rrcd1.Fields("sottogruppi").Value Or IsNt(memoria_Conto) Then
                PrIntestazione_Conto()
            End If
            memoria_SConto = rrcd1.Fields("dettagli").Value
            For N = 1 To 16
                MyXl.Application.Cells(Riga, N).Select()
                MyXl.Application.Cells(Riga, N).Font.Bold = True
                With MyXl.Application.Selection.Font
                    .NAME = "Times New Roman"
                    .Size = 10
                End With
                With MyXl.Application.Selection.Interior
                    .ColorIndex = 33
                End With
            Next N

        End If

        '      Intestazione pagina

        If Not IsNt(Id_Progetto) Then
            ' A project filter adds a large project title row taken from titolobreve; the site
            ' filter below does the same with Città.
            Riga = Riga + 1
            For N = 1 To 16
                MyXl.Application.Cells(Riga, N).Select()
                MyXl.Application.Cells(Riga, N).Font.Bold = True
                With MyXl.Application.Selection.Font
                    .NAME = "Times New Roman"
                    .Size = 18
                End With
                With MyXl.Application.Selection.Interior
                    .ColorIndex = 41
                End With
            Next N

            MyXl.Application.Cells(Riga, 1).Value = "Progetto :"
            With rrcd1
                MyXl.Application.Cells(Riga, 2).Value = .Fields("titolobreve").Value
            End With
            Riga = Riga + 1
        End If

        If Not IsNt(Id_sede) Then
            Riga = Riga + 1
            For N = 1 To 16
                MyXl.Application.Cells(Riga, N).Select()
                MyXl.Application.Cells(Riga, N).Font.Bold = True
                With MyXl.Application.Selection.Font
                    .NAME = "Times New Roman"
                    .Size = 18
                End With
                With MyXl.Application.Selection.Interior
                    .ColorIndex = 41
                End With
            Next N

            MyXl.Application.Cells(Riga, 1).Value = "Sede :"
            With rrcd1
                MyXl.Application.Cells(Riga, 2).Value = .Fields("Città").Value
            End With
            Riga = Riga + 1
        End If

        ' The sub-account label joins BudgetItem and dettagli of the current record.
        MyXl.Application.Cells(Riga, 1).Value = "S/Conto :"
        With rrcd1
            MyXl.Application.Cells(Riga, 2).Value = .Fields("BudgetItem").Value & "  " & rrcd1.Fields("dettagli").Value
        End With
        Riga = Riga + 1

        For N = 1 To 16
            MyXl.Application.Cells(Riga, N).Select()
            MyXl.Application.Cells(Riga, N).Font.Bold = True
            With MyXl.Application.Selection.Font
                .NAME = "Times New Roman"
                .Size = 8
            End With
            With MyXl.Application.Selection.Interior
                .ColorIndex = 33
            End With
        Next N
        ' Column labels run from column 2 to column 21, one per increment of i; columns 8, 9, 11
        ' and 12 are the ones totalled above.
        i = 2
        MyXl.Application.Cells(Riga, i).Value = "Data reg."
        i = i + 1
        MyXl.Application.Cells(Riga, i).Value = "Report Date"
        i = i + 1
        MyXl.Application.Cells(Riga, i).Value = "Record Nr. "
        i = i + 1
        MyXl.Application.Cells(Riga, i).Value = "Description "
        i = i + 1
        MyXl.Application.Cells(Riga, i).Value = "Ref. "
        i = i + 1
        MyXl.Application.Cells(Riga, i).Value = "Valuta "
        i = i + 1
        MyXl.Application.Cells(Riga, i).Value = " Dare"
        i = i + 1
        MyXl.Application.Cells(Riga, i).Value = " Avere"
        i = i + 1
        MyXl.Application.Cells(Riga, i).Value = " Saldo progr."
        i = i + 1
        MyXl.Application.Cells(Riga, i).Value = "Dare €"
        i = i + 1
        MyXl.Application.Cells(Riga, i).Value = "Avere € "
        i = i + 1
        MyXl.Application.Cells(Riga, i).Value = " Saldo progr. €"
        i = i + 1
        MyXl.Application.Cells(Riga, i).Value = "Spunta, "
        i = i + 1
        MyXl.Application.Cells(Riga, i).Value = "Progetto"
        i = i + 1
        MyXl.Application.Cells(Riga, i).Value = "Sede Competenza"
        i = i + 1
        MyXl.Application.Cells(Riga, i).Value = "Sez. Iva"
        i = i + 1
        MyXl.Application.Cells(Riga, i).Value = "Tipo Iva "
        i = i + 1
        MyXl.Application.Cells(Riga, i).Value = "Numero Rep."
        i = i + 1
        MyXl.Application.Cells(Riga, i).Value = "Numero Fattura"
        i = i + 1
        MyXl.Application.Cells(Riga, i).Value = "Data Fattura"
        Riga = Riga + 1
        ' Detail rows are expected from one row past the current Riga; e.g. labels on row 10 leave
        ' Riga 11 and a sum start of 12.
        RigaInizioSConto = Riga + 1
        Exit Sub
' Resume Next returns to the statement after the one that failed.
Errore:
        Resume Next
    End Sub
End Module
