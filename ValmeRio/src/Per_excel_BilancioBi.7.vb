' Writes a group header into the Excel report built from the recordset rrcd1, after first closing
' the previous account and the previous group with SUM total rows. It shares row state with the
' rest of the module. ScritturaRiba.Riga is the row being written, and RigaInizioConto and
' RigaInizioMastro mark where the account and group sums start. memoryMastro and MemoryConto hold
' the previous group and account labels. This routine takes memoryMastro from the current record
' and resets both start rows under the new header.
Imports System.Data.OleDb
Imports Microsoft.Office.Interop.Excel

Partial Module Per_excel_BilancioBi

    Private Sub IntestazioneMastro()
        ScritturaRiba.Riga = ScritturaRiba.Riga + 1

        If Not IsNt(MemoryConto) Then
            ScritturaRiba.Riga = ScritturaRiba.Riga + 1
            ' The total goes in column D and sums column C from the account's start row to this
            ' row; for example, start row 5 and row 12 give =sum(C5:C12) in D12.
            ApriDbSede.Stringa = "=sum(C" + RigaInizioConto.ToString + ":C" + ScritturaRiba.Riga + ")"
            GestisciExcel.MyXl.Application.Cells(ScritturaRiba.Riga, 4).Value = ApriDbSede.Stringa
            GestisciExcel.MyXl.Application.Cells(ScritturaRiba.Riga, 2).Value = "Totale  " + MemoryConto
            ' Bolds columns 1 through one less than the recordset's field count.
            For N = 1 To rrcd1.Fields.Count - 1
                GestisciExcel.MyXl.Application.Cells(ScritturaRiba.Riga, N).Font.Bold = True
            Next
            ' The next account's sum starts just below this total row.
            RigaInizioConto = ScritturaRiba.Riga + 1
            ScritturaRiba.Riga = ScritturaRiba.Riga + 1
        Else
            ' With no earlier account, summing starts at row 3.
            RigaInizioConto = 3
        End If

        For N = 1 To rrcd1.Fields.Count - 1
            GestisciExcel.MyXl.Application.Cells(ScritturaRiba.Riga, N).Font.Bold = True
        Next
        ScritturaRiba.Riga = ScritturaRiba.Riga + 1
        If Not IsNt(memoryMastro) Then
            For N = 1 To 4
                GestisciExcel.MyXl.Application.Cells(ScritturaRiba.Riga, N).Select()
                GestisciExcel.MyXl.Application.Cells(ScritturaRiba.Riga, N).Font.Bold = True
                With GestisciExcel.MyXl.Application.Selection.Font
                    .NAME = "Times New Roman"
                    .Size = 13.5
                End With

                With GestisciExcel.MyXl.Application.Selection.Interior
                    .ColorIndex = 36
                End With
            Next
            ' The group total follows the same pattern as the account total, summing from
            ' RigaInizioMastro to the current row.
            ApriDbSede.Stringa = "=sum(C" + RigaInizioMastro.ToString + ":C" + ScritturaRiba.Riga + ")"
            GestisciExcel.MyXl.Application.Cells(ScritturaRiba.Riga, 4).Value = ApriDbSede.Stringa
            GestisciExcel.MyXl.Application.Cells(ScritturaRiba.Riga, 2).Value = "Totale  " + memoryMastro

            RigaInizioMastro = ScritturaRiba.Riga + 2
            RigaInizioConto = ScritturaRiba.Riga + 1
            ScritturaRiba.Riga = ScritturaRiba.Riga + 1
        Else
            RigaInizioMastro = 3
        End If
        ' Stores the current record's group so the next call can label its total.
        memoryMastro = rrcd1.Fields("gruppi").Value
        For N = 1 To rrcd1.Fields.Count - 1
            GestisciExcel.MyXl.Application.Cells(ScritturaRiba.Riga, N).Font.Bold = True
        Next
        ScritturaRiba.Riga = ScritturaRiba.Riga + 1
        ScritturaRiba.Riga = ScritturaRiba.Riga + 1
        For N = 1 To 2
            GestisciExcel.MyXl.Application.Cells(ScritturaRiba.Riga, N).Select()
            GestisciExcel.MyXl.Application.Cells(ScritturaRiba.Riga, N).Font.Bold = True
            With GestisciExcel.MyXl.Application.Selection.Font
                .NAME = "Times New Roman"
                .Size = 13.5
            End With

            With GestisciExcel.MyXl.Application.Selection.Interior
                .ColorIndex = 36
            End With
        Next
        ' Column 1 gets the first character of the record's third field, and column 2 gets the
        ' group name.
        GestisciExcel.MyXl.Application.Cells(ScritturaRiba.Riga, 1).Value = Left(rrcd1.Fields(2).Value, 1)
        GestisciExcel.MyXl.Application.Cells(ScritturaRiba.Riga, 1).Font.Bold = True
        GestisciExcel.MyXl.Application.Cells(ScritturaRiba.Riga, 2).Value = rrcd1.Fields("gruppi").Value
        GestisciExcel.MyXl.Application.Cells(ScritturaRiba.Riga, 2).Font.Bold = True
        ScritturaRiba.Riga = ScritturaRiba.Riga + 1
        MemoryConto = " "
        ' Overrides the start rows set above, so both sums begin at the first row under the new
        ' header.
        RigaInizioMastro = ScritturaRiba.Riga
        RigaInizioConto = ScritturaRiba.Riga
    End Sub

End Module
