' Writes group and section heading rows, and their total rows, into an Excel sheet through MyXl
' while the records of rrcd1 are read. The two routines share module-level state. Riga is the row
' cursor. RigaInizioConto, RigaInizioMastro and RigaInizioQuadro hold the first row of the current
' account, group and section. MemoryConto, memoryMastro and memoryQuadro hold the previous names.
' Each routine first closes the previous block with total formulas over the remembered start rows,
' then writes a new heading from the current record and resets the lower-level name memories.
Imports System.Data.OleDb
Imports System.IO 'k serve per il file di testo
Partial Module Per_excel


    ''' <summary>
    ''' When both IsNothing.IsNt checks take their else branch and Riga starts at 2, the cursor goes
    ''' to 3, RigaInizioConto and RigaInizioMastro become 3, Riga moves to 6 for the heading, and
    ''' both start rows end at 7.
    ''' </summary>
    Private Sub IntestazioneMastro()
        Riga = Riga + 1
        ' The sheet name is read only by the test below, which skips group totals on the
        ' BilancioAllegati sheet.
        If IsNothing.IsNt(NomeTabExc) Then NomeTabExc = "Sheet1"
        If Not (IsNothing.IsNt(MemoryConto)) Then
            Riga = Riga + 1

            ' Account subtotal over the rows from RigaInizioConto to the row just above the total.
            ' With RigaInizioConto = 10 and Riga = 15, row 15 gets =subtotal(9,C10:C14), which the
            ' group and section subtotals leave out.
            Stringa = "=subtotal(9,C" & RigaInizioConto & ":C" & Riga - 1 & ")"
            MyXl.Application.Cells(Riga, 3).Value = Stringa

            Stringa = "=subtotal(9,D" & RigaInizioConto & ":D" & Riga - 1 & ")"
            MyXl.Application.Cells(Riga, 4).Value = Stringa

            Stringa = "=subtotal(9,E" & RigaInizioConto & ":E" & Riga - 1 & ")"
            MyXl.Application.Cells(Riga, 5).Value = Stringa

            Stringa = "=subtotal(9,F" & RigaInizioConto & ":F" & Riga - 1 & ")"
            MyXl.Application.Cells(Riga, 6).Value = Stringa

            MyXl.Application.Cells(Riga, 2).Value = "Totale  " & MemoryConto

            ' Bolds one column fewer than the record has fields, so the bolded width follows the
            ' shape of rrcd1.
            For N = 1 To rrcd1.Fields.Count - 1
                MyXl.Application.Cells(Riga, N).Font.Bold = True
            Next


            ' The next account's range starts on the row right after this total.
            RigaInizioConto = Riga + 1
            Riga = Riga + 1
        Else
            ' No previous account, so the account range begins at row 3.
            RigaInizioConto = 3
        End If


        For N = 1 To rrcd1.Fields.Count - 1
            MyXl.Application.Cells(Riga, N).Font.Bold = True
        Next
        Riga = Riga + 1


        ' The group total is written only when a previous group name is remembered and the sheet
        ' is not BilancioAllegati. It then reuses the current row, which is styled yellow like a
        ' heading.
        If Not (IsNothing.IsNt(memoryMastro)) Then

            If NomeTabExc <> "BilancioAllegati" Then

                For N = 1 To 6
                    MyXl.Application.Cells(Riga, N).Select()
                    MyXl.Application.Cells(Riga, N).Font.Bold = True
                    With MyXl.Application.Selection.Font
                        .NAME = "Times New Roman"
                        .Size = 13.5
                    End With
                    With MyXl.Application.Selection.Interior
                        .ColorIndex = 36 'colore giallo
                    End With
                Next


                ' The range runs from the group start to the row above, so it also spans the
                ' account totals in between.
                Stringa = "=subtotal(9,C" & RigaInizioMastro & ":C" & Riga - 1 & ")"
                MyXl.Application.Cells(Riga, 3).Value = Stringa

                Stringa = "=subtotal(9,D" & RigaInizioMastro & ":D" & Riga - 1 & ")"
                MyXl.Application.Cells(Riga, 4).Value = Stringa

                Stringa = "=subtotal(9,E" & RigaInizioMastro & ":E" & Riga - 1 & ")"
                MyXl.Application.Cells(Riga, 5).Value = Stringa

                Stringa = "=subtotal(9,F" & RigaInizioMastro & ":F" & Riga - 1 & ")"
                MyXl.Application.Cells(Riga, 6).Value = Stringa

                MyXl.Application.Cells(Riga, 2).Value = "Totale  " & memoryMastro

                RigaInizioMastro = Riga + 2
                RigaInizioConto = Riga + 1

                Riga = Riga + 1
            End If
        Else
            RigaInizioMastro = 3

        End If
        ' The current record's group is kept so that the next call can label its total.
        memoryMastro = rrcd1.Fields("gruppi").Value


        For N = 1 To rrcd1.Fields.Count - 1
            MyXl.Application.Cells(Riga, N).Font.Bold = True
        Next
        Riga = Riga + 1


        Riga = Riga + 1

        For N = 1 To 6
            MyXl.Application.Cells(Riga, N).Select()
            MyXl.Application.Cells(Riga, N).Font.Bold = True
            With MyXl.Application.Selection.Font
                .NAME = "Times New Roman"
                .Size = 13.5
            End With
            With MyXl.Application.Selection.Interior
                .ColorIndex = 36 'colore giallo
            End With
        Next

        ' Column 1 gets only the first character of field 2, and column 2 gets the group name.
        MyXl.Application.Cells(Riga, 1).Value = Left(rrcd1.Fields(2).Value, 1)
        MyXl.Application.Cells(Riga, 1).Font.Bold = True

        MyXl.Application.Cells(Riga, 2).Value = rrcd1.Fields("gruppi").Value
        MyXl.Application.Cells(Riga, 2).Font.Bold = True

        Riga = Riga + 1

        ' The account memory is reset to a single space at each new group.
        MemoryConto = " "

        ' Both ranges restart below the heading, so the next account and group subtotals cover
        ' only the new group's rows.
        RigaInizioMastro = Riga
        RigaInizioConto = Riga
    End Sub

    ''' <summary>
    ''' Closes the previous account and marks off the previous section, then writes a section
    ''' heading from rrcd1.Fields(1) with the period DataInizio to DataFine.
    ''' </summary>
    Private Sub IntestazioneQuadro(ByRef DataInizio As Date, ByRef DataFine As Date)
        If IsNothing.IsNt(NomeTabExc) Then NomeTabExc = "Sheet1"
        ' The account total is skipped while Riga is 6 or less. Adding 2 leaves a blank row above
        ' the total.
        If Not (IsNothing.IsNt(MemoryConto)) And Riga > 6 Then
            Riga = Riga + 2


            ' Unlike SUBTOTAL, SUM also counts any total formulas that fall inside its range.
            Stringa = "=sum(C" & RigaInizioConto & ":C" & Riga - 1 & ")"
            MyXl.Application.Cells(Riga, 3).Value = Stringa

            Stringa = "=sum(D" & RigaInizioConto & ":D" & Riga - 1 & ")"
            MyXl.Application.Cells(Riga, 4).Value = Stringa

            Stringa = "=sum(E" & RigaInizioConto & ":E" & Riga - 1 & ")"
            MyXl.Application.Cells(Riga, 5).Value = Stringa

            Stringa = "=sum(F" & RigaInizioConto & ":F" & Riga - 1 & ")"
            MyXl.Application.Cells(Riga, 6).Value = Stringa

            MyXl.Application.Cells(Riga, 2).Value = "Totale  " & MemoryConto

            For N = 1 To 6
                MyXl.Application.Cells(Riga, N).Font.Bold = True
            Next

            Riga = Riga + 1
            RigaInizioConto = Riga
        End If


        ' When a group was open, the row after the account total gets the yellow group style, with
        ' no values written.
        If Not (IsNothing.IsNt(memoryMastro)) Then


            Riga = Riga + 1

            For N = 1 To 6
                MyXl.Application.Cells(Riga, N).Select()
                MyXl.Application.Cells(Riga, N).Font.Bold = True
                With MyXl.Application.Selection.Font
                    .NAME = "Times New Roman"
                    .Size = 13.5
                End With
                With MyXl.Application.Selection.Interior
                    .ColorIndex = 36 'colore giallo
                End With

            Next
        End If


        ' memoryQuadro still holds the previous section's name here. The band below is styled in
        ' colour 44, size 18, three rows further down, and its row is stored in RigaOneri when the
        ' section just closed was Oneri.
        If Not (IsNothing.IsNt(memoryQuadro)) Then

            Riga = Riga + 1

            Riga = Riga + 1
            Riga = Riga + 1

            For N = 1 To 6
                MyXl.Application.Cells(Riga, N).Select()
                MyXl.Application.Cells(Riga, N).Font.Bold = True
                With MyXl.Application.Selection.Font
                    .NAME = "Times New Roman"
                    .Size = 18
                End With
                With MyXl.Application.Selection.Interior
                    .ColorIndex = 44 'colore giallo2
                End With
            Next

            If RigaInizioQuadro > 0 Then

            End If

            If memoryQuadro = "Patrimonio Passivo" Then
                With MyXl.Application.Selection.Font
                End With
                With MyXl.Application.Selection.Interior
                End With
                With MyXl.Application.Selection.Font
                End With
                With MyXl.Application.Selection.Interior
                End With
            End If


            If memoryQuadro = "Oneri" Then RigaOneri = Riga

            ' After a Proventi section, its band row is recorded and the cursor advances one extra
            ' row.
            If memoryQuadro = "Proventi" Then
                RigaProventi = Riga
                With MyXl.Application.Selection.Font
                End With
                With MyXl.Application.Selection.Interior
                End With
                Riga = Riga + 1
                With MyXl.Application.Selection.Font
                End With
                With MyXl.Application.Selection.Interior
                End With

            End If
            RigaInizioQuadro = Riga
            Riga = Riga + 1

        End If


        ' The section name is taken from the current record only after the previous one has been
        ' handled above.
        memoryQuadro = rrcd1.Fields(1).Value


        Riga = Riga + 1
        Riga = Riga + 1

        For N = 1 To 6
            MyXl.Application.Cells(Riga, N).Select()
            MyXl.Application.Cells(Riga, N).Font.Bold = True
            With MyXl.Application.Selection.Font
                .NAME = "Times New Roman"
                .Size = 18
            End With
            With MyXl.Application.Selection.Interior
                .ColorIndex = 44 'colore giallo2
            End With
        Next

        ' The heading concatenates the dates with VB's default Date-to-string conversion.
        MyXl.Application.Cells(Riga, 1).Value = rrcd1.Fields(1).Value & " dal " & DataInizio & " al " & DataFine
        MyXl.Application.Cells(Riga, 1).Font.Bold = True

        Riga = Riga + 1
        ' Group and account memories are reset so the next group heading starts fresh in this
        ' section.
        memoryMastro = " "
        MemoryConto = " "
        Exit Sub

    End Sub

End Module
