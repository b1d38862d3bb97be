' Writes the sub-account blocks of a detail report into an Excel sheet, using the current record
' of rrcd1 and the cursor row Riga. Each call first closes the previous block, when
' RigaInizioSConto marks one, with a totals row of SUM formulas. It then writes the new block's
' heading rows and column captions. Riga, RigaInizioSConto, memoria_SConto, memoria_Conto, z2 and
' ArrayRigheTotaliConti carry state between calls, so calls must follow record order. A change in
' the sottogruppi value also calls PrIntestazione_Conto.
Partial Module Per_Excel_BItems

    ''' <summary>
    ''' Expects rrcd1 to sit on the first record of the new sub-account, because the closing total
    ''' takes its label from the record just before it.
    ''' </summary>
    Public Sub PrIntestazione_SConto_Dettagli()

        If IsNt(RigaInizioSConto) = False Then

            Riga = Riga + 1
            For i = 1 To 16
                MyXl.Application.Cells(Riga, i).Select()
                MyXl.Application.Cells(Riga, i).Font.Bold = True
            Next

            ' From here on, any runtime error skips the failing statement and execution carries
            ' on, so a failed field or cell access does not stop the header from being written.
            On Error GoTo errori

            ' Steps back one record to read the BudgetItem of the block being closed, then steps
            ' forward again so the record position the caller expects is restored.
            rrcd1.MovePrevious()

            MyXl.Application.Cells(Riga, 1).Value = rrcd1.Fields("BudgetItem").Value
            rrcd1.MoveNext()

            MyXl.Application.Cells(Riga, 5).Value = "Totale  " & memoria_SConto

            ' When the block has no detail rows, the start row equals Riga, and the range
            ' Riga:Riga-1 would cover the total cell itself. Moving the start up one row keeps the
            ' range on a single earlier row. Example: with Riga 10, a start of 10 becomes 9,
            ' giving =sum(H9:H9).
            If RigaInizioSConto = Riga Then
                RigaInizioSConto = Riga - 1
            End If

            ' Totals cover Dare, Avere, Dare € and Avere € (columns H, I, K, L). The
            ' running-balance columns J and M get no formula.
            Stringa1 = "=sum(H" & RigaInizioSConto & ":H" & Riga - 1 & ")"
            Stringa2 = "=sum(I" & RigaInizioSConto & ":I" & Riga - 1 & ")"
            Stringa3 = "=sum(K" & RigaInizioSConto & ":K" & Riga - 1 & ")"
            Stringa4 = "=sum(L" & RigaInizioSConto & ":L" & Riga - 1 & ")"

            MyXl.Application.Cells(Riga, 8).Value = Stringa1
            MyXl.Application.Cells(Riga, 9).Value = Stringa2
            MyXl.Application.Cells(Riga, 11).Value = Stringa3
            MyXl.Application.Cells(Riga, 12).Value = Stringa4

            ' z2 is increased before it is used, so the first recorded total row goes to index 1
            ' of ArrayRigheTotaliConti.
            z2 = z2 + 1
            ArrayRigheTotaliConti(z2) = Riga

        Else

            ' First block: opens the account heading when sottogruppi differs from memoria_Conto
            ' or IsNt reports memoria_Conto, then shades the current row.
            If memoria_Conto <> rrcd1.Fields("sottogruppi").Value Or IsNt(memoria_Conto) = True Then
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
            Next

        End If



        ' Leaves a gap of one row between the previous block and the new heading.
        Riga = Riga + 2

        ' The same account-change test runs here for both branches.
        If memoria_Conto <> rrcd1.Fields("sottogruppi").Value Or IsNt(memoria_Conto) = True Then
            PrIntestazione_Conto()
        End If
        ' memoria_SConto keeps this block's dettagli for the Totale label written when the block
        ' is closed.
        memoria_SConto = rrcd1.Fields("dettagli").Value
        For N = 1 To 16
            MyXl.Application.Cells(Riga, N).Select()
            On Error GoTo errori

            MyXl.Application.Cells(Riga, N).Font.Bold = True
            With MyXl.Application.Selection.Font
                .NAME = "Times New Roman"
                .Size = 10
            End With

            With MyXl.Application.Selection.Interior
                .ColorIndex = 33
            End With
        Next
        MyXl.Application.Cells(Riga, 1).Value = "S/Conto :"
        With rrcd1
            MyXl.Application.Cells(Riga, 2).Value = rrcd1.Fields("BudgetItem").Value & "  " & rrcd1.Fields("dettagli").Value
        End With
        ' One extra shaded row is added for each active filter or grouping: project (field at
        ' ordinal 18), site (Città) and currency (descrizione). Each one moves Riga down by one.
        If IsNt(Id_Progetto) = False Or IsNt(RaggruppaProgetto) = False Then
            Riga = Riga + 1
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
            Next
            MyXl.Application.Cells(Riga, 1).Value = "Progetto :"
            With rrcd1
                MyXl.Application.Cells(Riga, 2).Value = .Fields(18).Value
            End With
        End If
        If IsNt(Id_sede) = False Or IsNt(RaggruppaSede) = False Then
            Riga = Riga + 1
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
            Next
            MyXl.Application.Cells(Riga, 1).Value = "Sede :"
            With rrcd1
                MyXl.Application.Cells(Riga, 2).Value = .Fields("Città").Value
            End With
        End If
        If IsNt(RaggruppaValuta) = False Then
            Riga = Riga + 1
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
            Next
            MyXl.Application.Cells(Riga, 1).Value = "Valuta :"
            With rrcd1
                MyXl.Application.Cells(Riga, 2).Value = .Fields("descrizione").Value
            End With
        End If

        ' The caption row uses size 8. Captions run from column 2 to column 22, while the shading
        ' loop covers only columns 1 to 16.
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
        Next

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
        i = i + 1
        MyXl.Application.Cells(Riga, i).Value = "Tasso Cambio"

        ' Riga ends on the row after the captions, and RigaInizioSConto is set one row past it,
        ' which is where the next call's SUM range starts. Example: captions on row 20 give Riga
        ' 21 and a start row of 22.
        Riga = Riga + 1

        RigaInizioSConto = Riga + 1

Exit_Sub:

        Exit Sub

' Resume Next goes back to the statement after the one that raised the error.
errori:
        Resume Next

    End Sub

End Module
