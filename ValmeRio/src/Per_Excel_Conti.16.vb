' Writes the heading block for one sub-account into the worksheet driven through GestisciExcel,
' reading the current record of the ADODB recordset rrcd1 and moving the shared row cursor Riga
' forward. When a previous sub-account block is still open, it first writes that block's total row
' with SUM formulas and logs the row in ArrayRigheTotaliConti. On an account-group change it calls
' Intestazione_BI. Labels are Italian when Id_LinguaClient is "IT" and English otherwise. It
' leaves RigaInizioSConto at the first row the next total will sum, so calls must follow record
' order with rrcd1 on the record that starts the new sub-account.
Imports ADODB
Imports System.Data.SqlClient

Partial Module Per_Excel_Conti
    Public Sub Intestazione_BI_Dettagli()
        ' A non-null RigaInizioSConto means a previous sub-account block is open, so this branch
        ' closes it with a total row before the new heading is written.
        If IsNt(RigaInizioSConto) = False Then
            ' The total row goes directly below the last row of the previous block.
            Riga = Riga + 1
            ' Only columns 1 to 16 are bolded here and in every band below, so heading text
            ' written past column 16 keeps the sheet's default formatting.
            For i = 1 To 16
                GestisciExcel.MyXl.Application.Cells(Riga, i).Select()
                GestisciExcel.MyXl.Application.Cells(Riga, i).Font.Bold = True
            Next
            ' From here on, any error jumps to errexel and resumes at the next statement, so a
            ' failing cell write or field read is skipped and the export carries on.
            On Error GoTo errexel
            ' The current record already belongs to the new sub-account, so the cursor steps back
            ' one record to label the total with the previous budget item, then steps forward
            ' again to restore the position.
            rrcd1.MovePrevious()
            GestisciExcel.MyXl.Application.Cells(Riga, 1).Value = rrcd1!BudgetItem
            rrcd1.MoveNext()
            Select Case Id_LinguaClient
                Case Is = "IT"
                    ' memoria_SConto still holds the previous sub-account's name at this point,
                    ' because it is only updated further down.
                    GestisciExcel.MyXl.Application.Cells(Riga, 5).Value = "Totale  " & memoria_SConto
                Case Else
                    GestisciExcel.MyXl.Application.Cells(Riga, 5).Value = "Total " & memoria_SConto
            End Select
            ' When no rows were written since the block start, the range would run backwards; for
            ' example start 20 and Riga 20 become start 19, giving =sum(H19:H19).
            If RigaInizioSConto = Riga Then
                RigaInizioSConto = Riga - 1
            End If
            ' The sums cover columns H, I, K and L, which the heading row below labels as debit,
            ' credit and their euro amounts; the running balance columns J and M get no total.
            ' Example: start 12 and Riga 30 give =sum(H12:H29).
            Stringa1 = "=sum(H" & RigaInizioSConto & ":H" & Riga - 1 & ")"
            Stringa2 = "=sum(I" & RigaInizioSConto & ":I" & Riga - 1 & ")"
            Stringa3 = "=sum(K" & RigaInizioSConto & ":K" & Riga - 1 & ")"
            Stringa4 = "=sum(L" & RigaInizioSConto & ":L" & Riga - 1 & ")"
            GestisciExcel.MyXl.Application.Cells(Riga, 8).Value = Stringa1
            GestisciExcel.MyXl.Application.Cells(Riga, 9).Value = Stringa2
            GestisciExcel.MyXl.Application.Cells(Riga, 11).Value = Stringa3
            GestisciExcel.MyXl.Application.Cells(Riga, 12).Value = Stringa4
            ' z2 is raised before storing, so the first recorded total row lands at index 1 of
            ' ArrayRigheTotaliConti.
            z2 = z2 + 1
            ArrayRigheTotaliConti(z2) = Riga
        Else
            ' No block is open on this path. Intestazione_BI runs when the account group differs
            ' from the remembered one or none is remembered yet, and Riga falls back to 1 if it
            ' has never been set.
            If memoria_Conto <> rrcd1!sottogruppi Or IsNt(memoria_Conto) Then
                If IsNt(Riga) Then
                    Riga = 1
                End If
                Intestazione_BI()
            End If
            ' Remembering the group and the sub-account lets the next call detect a change and
            ' label the total.
            memoria_Conto = rrcd1!sottogruppi
            memoria_SConto = rrcd1!dettagli
            ' No on-error handler has been set on this path yet, so errors up to the loop below
            ' reach the caller.
            For N = 1 To 16
                GestisciExcel.MyXl.Application.Cells(Riga, N).Select()
                GestisciExcel.MyXl.Application.Cells(Riga, N).Font.Bold = True
                With GestisciExcel.MyXl.Application.Selection.Font
                    .NAME = "Times New Roman"
                    .Size = 10
                End With
                With GestisciExcel.MyXl.Application.Selection.Interior
                    .ColorIndex = 36 'COLORE SELECT'
                End With
            Next
        End If
        ' Two rows are skipped between the previous block, or the band just formatted, and the new
        ' sub-account label.
        Riga = Riga + 2
        ' After a block has been closed, this is where a group change triggers Intestazione_BI; on
        ' the other path memoria_Conto was just set from the same field.
        If memoria_Conto <> rrcd1!sottogruppi Or IsNt(memoria_Conto) Then
            Intestazione_BI()
        End If
        memoria_Conto = rrcd1!sottogruppi
        memoria_SConto = rrcd1!dettagli
        For N = 1 To 16

            ' Each cell is selected one by one because the font and fill are applied through
            ' Selection rather than the cell object.
            GestisciExcel.MyXl.Application.Cells(Riga, N).Select()
            On Error GoTo errexel
            GestisciExcel.MyXl.Application.Cells(Riga, N).Font.Bold = True
            With GestisciExcel.MyXl.Application.Selection.Font
                .NAME = "Times New Roman"
                .Size = 10
            End With

            With GestisciExcel.MyXl.Application.Selection.Interior
                .ColorIndex = 36 'COLORE SELECT'
            End With
        Next

        Select Case Id_LinguaClient
            Case Is = "IT"
                GestisciExcel.MyXl.Application.Cells(Riga, 1).Value = "S/Conto :"
            Case Else
                GestisciExcel.MyXl.Application.Cells(Riga, 1).Value = "S/Account:"
        End Select
        ' Column 2 carries the budget item and the sub-account description, separated by two
        ' spaces.
        GestisciExcel.MyXl.Application.Cells(Riga, 2).Value = rrcd1!BudgetItem & "  " & rrcd1!dettagli
        ' The project row appears when either a project filter or project grouping is set, and its
        ' value is read by position from field index 18.
        If IsNt(Id_Progetto) = False Or IsNt(RaggruppaProgetto) = False Then
            Riga = Riga + 1
            For N = 1 To 16

                GestisciExcel.MyXl.Application.Cells(Riga, N).Select()
                GestisciExcel.MyXl.Application.Cells(Riga, N).Font.Bold = True
                With GestisciExcel.MyXl.Application.Selection.Font
                    .NAME = "Times New Roman"
                    .Size = 10
                End With
                With GestisciExcel.MyXl.Application.Selection.Interior
                    .ColorIndex = 36 'COLORE SELECT'
                End With
            Next
            Select Case Id_LinguaClient
                Case Is = "IT"
                    GestisciExcel.MyXl.Application.Cells(Riga, 1).Value = "Progetto :"
                Case Else
                    GestisciExcel.MyXl.Application.Cells(Riga, 1).Value = "Project  :"
            End Select
            GestisciExcel.MyXl.Application.Cells(Riga, 2).Value = rrcd1.Fields(18).Value
        End If
        ' The branch row follows the same pattern and shows the Città field.
        If IsNt(Id_sede) = False Or IsNt(RaggruppaSede) = False Then
            Riga = Riga + 1
            For N = 1 To 16

                GestisciExcel.MyXl.Application.Cells(Riga, N).Select()
                GestisciExcel.MyXl.Application.Cells(Riga, N).Font.Bold = True
                With GestisciExcel.MyXl.Application.Selection.Font
                    .NAME = "Times New Roman"
                    .Size = 10
                End With
                With GestisciExcel.MyXl.Application.Selection.Interior
                    .ColorIndex = 36 'COLORE SELECT'
                End With
            Next
            Select Case Id_LinguaClient
                Case Is = "IT"
                    GestisciExcel.MyXl.Application.Cells(Riga, 1).Value = "Sede :"
                Case Else
                    GestisciExcel.MyXl.Application.Cells(Riga, 1).Value = "Branch:"
            End Select
            GestisciExcel.MyXl.Application.Cells(Riga, 2).Value = rrcd1!Città
        End If

        ' The currency row depends only on grouping by currency.
        If IsNt(RaggruppaValuta) = False Then
            Riga = Riga + 1
            For N = 1 To 16

                GestisciExcel.MyXl.Application.Cells(Riga, N).Select()
                GestisciExcel.MyXl.Application.Cells(Riga, N).Font.Bold = True
                With GestisciExcel.MyXl.Application.Selection.Font
                    .NAME = "Times New Roman"
                    .Size = 10
                End With
                With GestisciExcel.MyXl.Application.Selection.Interior
                    .ColorIndex = 36 'COLORE SELECT'
                End With
            Next
            Select Case Id_LinguaClient
                Case Is = "IT"
                    GestisciExcel.MyXl.Application.Cells(Riga, 1).Value = "Valuta :"
                Case Else
                    GestisciExcel.MyXl.Application.Cells(Riga, 1).Value = "Curr :"
            End Select
            GestisciExcel.MyXl.Application.Cells(Riga, 2).Value = rrcd1!descrizione
        End If

        ' The column heading row uses an 8-point font, smaller than the 10-point bands above it.
        Riga = Riga + 1
        For N = 1 To 16
            GestisciExcel.MyXl.Application.Cells(Riga, N).Select()
            GestisciExcel.MyXl.Application.Cells(Riga, N).Font.Bold = True
            With GestisciExcel.MyXl.Application.Selection.Font
                .NAME = "Times New Roman"
                .Size = 8
            End With
            With GestisciExcel.MyXl.Application.Selection.Interior
                .ColorIndex = 36 'COLORE SELECT'
            End With
        Next
        Select Case Id_LinguaClient
            Case Is = "IT"
                ' Headings start at column 2 and i rises by one per label, so Dare lands in column
                ' 8 and Avere € in 12, matching the SUM columns above. The double step before the
                ' last label leaves column 21 blank and puts that label in column 22.
                i = 2
                GestisciExcel.MyXl.Application.Cells(Riga, i).Value = "Data reg."
                i = i + 1
                GestisciExcel.MyXl.Application.Cells(Riga, i).Value = "Report Date"
                i = i + 1
                GestisciExcel.MyXl.Application.Cells(Riga, i).Value = "Record Nr. "
                i = i + 1
                GestisciExcel.MyXl.Application.Cells(Riga, i).Value = "Description "
                i = i + 1
                GestisciExcel.MyXl.Application.Cells(Riga, i).Value = "Ref. "
                i = i + 1
                GestisciExcel.MyXl.Application.Cells(Riga, i).Value = "Valuta "
                i = i + 1
                GestisciExcel.MyXl.Application.Cells(Riga, i).Value = " Dare"
                i = i + 1
                GestisciExcel.MyXl.Application.Cells(Riga, i).Value = " Avere"
                i = i + 1
                GestisciExcel.MyXl.Application.Cells(Riga, i).Value = " Saldo progr."
                i = i + 1
                GestisciExcel.MyXl.Application.Cells(Riga, i).Value = "Dare €"
                i = i + 1
                GestisciExcel.MyXl.Application.Cells(Riga, i).Value = "Avere € "
                i = i + 1
                GestisciExcel.MyXl.Application.Cells(Riga, i).Value = " Saldo progr. €"
                i = i + 1
                GestisciExcel.MyXl.Application.Cells(Riga, i).Value = "Spunta"
                i = i + 1
                GestisciExcel.MyXl.Application.Cells(Riga, i).Value = "Sede Competenza"
                i = i + 1
                GestisciExcel.MyXl.Application.Cells(Riga, i).Value = "Sez. Iva"
                i = i + 1
                GestisciExcel.MyXl.Application.Cells(Riga, i).Value = "Tipo Iva "
                i = i + 1
                GestisciExcel.MyXl.Application.Cells(Riga, i).Value = "Numero Rep."
                i = i + 1
                GestisciExcel.MyXl.Application.Cells(Riga, i).Value = "Numero Fattura"
                i = i + 1
                GestisciExcel.MyXl.Application.Cells(Riga, i).Value = "Data Fattura"
                i = i + 1
                i = i + 1
                GestisciExcel.MyXl.Application.Cells(Riga, i).Value = "Sede Amm."
            ' The English headings fill the same columns as the Italian ones, so the totals line
            ' up in either language.
            Case Else
                i = 2
                GestisciExcel.MyXl.Application.Cells(Riga, i).Value = "Date"
                i = i + 1
                GestisciExcel.MyXl.Application.Cells(Riga, i).Value = "Report Date"
                i = i + 1
                GestisciExcel.MyXl.Application.Cells(Riga, i).Value = "Record Nr. "
                i = i + 1
                GestisciExcel.MyXl.Application.Cells(Riga, i).Value = "Description "
                i = i + 1
                GestisciExcel.MyXl.Application.Cells(Riga, i).Value = "Ref. "
                i = i + 1
                GestisciExcel.MyXl.Application.Cells(Riga, i).Value = "Curr "
                i = i + 1
                GestisciExcel.MyXl.Application.Cells(Riga, i).Value = " Debit"
                i = i + 1
                GestisciExcel.MyXl.Application.Cells(Riga, i).Value = " Credit"
                i = i + 1
                GestisciExcel.MyXl.Application.Cells(Riga, i).Value = " Balance"
                i = i + 1
                GestisciExcel.MyXl.Application.Cells(Riga, i).Value = "Debit €"
                i = i + 1
                GestisciExcel.MyXl.Application.Cells(Riga, i).Value = "Credit € "
                i = i + 1
                GestisciExcel.MyXl.Application.Cells(Riga, i).Value = " Balance €"
                i = i + 1
                GestisciExcel.MyXl.Application.Cells(Riga, i).Value = "Checked "
                i = i + 1
                GestisciExcel.MyXl.Application.Cells(Riga, i).Value = "Field"
                i = i + 1
                GestisciExcel.MyXl.Application.Cells(Riga, i).Value = "VAT Journal"
                i = i + 1
                GestisciExcel.MyXl.Application.Cells(Riga, i).Value = "Kind "
                i = i + 1
                GestisciExcel.MyXl.Application.Cells(Riga, i).Value = "VAT Nr."
                i = i + 1
                GestisciExcel.MyXl.Application.Cells(Riga, i).Value = "Invoice Nr"
                i = i + 1
                GestisciExcel.MyXl.Application.Cells(Riga, i).Value = "Invoice Date"
                i = i + 1
                i = i + 1
                GestisciExcel.MyXl.Application.Cells(Riga, i).Value = "Field"
        End Select

        ' With the heading at row R, Riga becomes R+1 and RigaInizioSConto R+2, the first row the
        ' next total will include.
        Riga = Riga + 1
        RigaInizioSConto = Riga + 1
        Exit Sub
' Resume Next continues with the statement after the one that failed.
errexel:
        Resume Next
    End Sub
End Module
