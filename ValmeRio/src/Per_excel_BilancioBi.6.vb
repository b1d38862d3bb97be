' Builds a balance sheet in the Excel instance held by MyXl. Company details go into the first
' five rows of column A, and one summed row per account is written below row 6.
' Crea_Excel_Bilancio_BIProgetto walks an ordered query. When the nature, group or subgroup value
' changes, it calls heading helpers that share the row counter Riga and the start rows later used
' in SUM formulas. The footer is written only when the query returns records.
Partial Module Per_excel_BilancioBi
    Public Sub Crea_Excel_Bilancio_BIProgetto(ByRef DataInizio As Date, ByRef DataFine As Date)
        MyXl.Application.Visible = True
        TblInput = "select * from datiazienda"
        ' Only the first company record is read; with no record, rows 1 to 5 stay empty.
        rrcd0.Open(TblInput, cn, 1, 2)
        If Not rrcd0.EOF Then
            MyXl.Application.Cells(1, 1).Value = rrcd0.Fields("nome").Value
            MyXl.Application.Cells(2, 1).Value = rrcd0.Fields("Via").Value
            MyXl.Application.Cells(3, 1).Value = rrcd0.Fields("cap").Value & " " & rrcd0.Fields("Città").Value
            ' The tax code and VAT lines are written only when the IsNt test on their field fails.
            If Not IsNt(rrcd0.Fields("Codicefiscale").Value) Then
                MyXl.Application.Cells(4, 1).Value = "Codice Fiscale " & rrcd0.Fields("Codicefiscale").Value
            End If
            If Not IsNt(rrcd0.Fields("PartitaIva").Value) Then
                MyXl.Application.Cells(5, 1).Value = "Partita Iva " & rrcd0.Fields("PartitaIva").Value
            End If
        End If
        rrcd0.Close()

        ' Sums ParzialeEuroConto per account. The LEFT JOINs keep accounts that have no type,
        ' group description or reclassification code. The ORDER BY keeps each nature, group and
        ' subgroup in one contiguous run, with the largest amount first inside it.
        TblInput = " SELECT"
        TblInput += " OrdineBilancio.IDMacro, "
        TblInput += " OrdineBilancio.Natura, "
        TblInput += " conti.idgruppi, "
        TblInput += " GruppiCogeRiclCee.Conto, "
        TblInput += " conti.idchiave as budgetitem, "
        TblInput += " bilanciomastri.descrizione as Gruppi, "
        TblInput += " tipi_di_conto.TipoConto as Sottogruppi, "
        TblInput += " conti.NomeConto as Dettagli, "

        TblInput += " sum(TmpBilancioRiassunto.ParzialeEuroConto) as ParzialeEuroConto "
        TblInput += " FROM "
        TblInput += " TmpBilancioRiassunto "
        TblInput += " INNER JOIN ((OrdineBilancio "
        TblInput += " INNER JOIN conti "
        TblInput += " ON OrdineBilancio.IDMacroContiCoge = conti.IdMastro "
        TblInput += " left JOIN tipi_di_conto "
        TblInput += " ON  tipi_di_conto.IDTipoConto = conti.IDTipoConto) "
        TblInput += " left JOIN bilanciomastri "
        TblInput += " ON  tipi_di_conto.IdMastro = bilanciomastri.IDTipoConto "
        TblInput += " left JOIN GruppiCogeRiclCee "
        TblInput += " ON (conti.idgruppi = GruppiCogeRiclCee.IdCodice) "
        TblInput += " AND (OrdineBilancio.IDMacro = GruppiCogeRiclCee.IDMacro)) "
        TblInput += " ON TmpBilancioRiassunto.IDConto = conti.IdConto"

        TblInput += " group BY "
        TblInput += " OrdineBilancio.IDMacro, "
        TblInput += " OrdineBilancio.Natura, "
        TblInput += " conti.idgruppi, "
        TblInput += " GruppiCogeRiclCee.Conto, "
        TblInput += " conti.idchiave, "
        TblInput += " bilanciomastri.descrizione, "
        TblInput += " tipi_di_conto.TipoConto, "
        TblInput += " conti.NomeConto "

        TblInput += " ORDER BY "
        TblInput += " OrdineBilancio.IDMacro, "
        TblInput += " OrdineBilancio.Natura, "
        TblInput += " bilanciomastri.descrizione, "
        TblInput += " tipi_di_conto.TipoConto, "
        TblInput += " conti.idgruppi, "
        TblInput += " GruppiCogeRiclCee.Conto, "
        TblInput += " ParzialeEuroConto desc "

        ' The loop reads columns by position: Fields(1) is Natura, Fields(7) is Dettagli and
        ' Fields(8) is the summed amount, so the select list order must stay as built.
        rrcd1.Open(TblInput, cn, 1, 2)
        Riga = 6
        If rrcd1.EOF Then
            GoTo ChiudiRecord
        End If
        MemoryConto = " "
        memoryMastro = " "
        memoryQuadro = " "
        Do Until rrcd1.EOF
            With rrcd1
                ' Fields(1) is Natura, so a new section starts whenever it changes. Both memories
                ' are reset so the group and subgroup checks start again in the new section.
                If (memoryQuadro <> rrcd1.Fields(1).Value) Or IsNt(memoryQuadro) Then
                    IntestazioneQuadro(DataInizio, DataFine)
                    memoryQuadro = rrcd1.Fields(1).Value 'IdMastro
                    RigaInizioQuadro = Riga
                    memoryMastro = " "
                    MemoryConto = " "
                    If IsNt(memoryMastro) Then
                        IntestazioneMastro()
                        memoryMastro = rrcd1.Fields("gruppi").Value
                        RigaInizioMastro = Riga
                    End If
                    If IsNt(MemoryConto) Then
                        IntestazioneConto()
                        MemoryConto = rrcd1.Fields("sottogruppi").Value
                        RigaInizioConto = Riga
                    End If
                End If
                ' On a new group, MemoryConto is replaced by " " before IntestazioneConto runs.
                ' That call then compares against the placeholder and not against the previous
                ' subgroup.
                If (memoryMastro <> rrcd1.Fields("gruppi").Value) And Not IsNt(memoryMastro) Then
                    If Not IsNt(MemoryConto) Then
                        IntestazioneMastro()
                        MemoryConto = " "
                        IntestazioneConto()
                        MemoryConto = rrcd1.Fields("sottogruppi").Value
                        RigaInizioConto = Riga

                    End If
                    memoryMastro = rrcd1.Fields("gruppi").Value
                    ' Leaves one blank row and marks where the new group's rows begin.
                    Riga = Riga + 1
                    RigaInizioMastro = Riga

                End If
                ' A subgroup change inside the same group lets IntestazioneConto write the
                ' previous subgroup's total before the new heading.
                If (MemoryConto <> rrcd1.Fields("sottogruppi").Value) And Not IsNt(MemoryConto) Then
                    IntestazioneConto()
                    MemoryConto = rrcd1.Fields("sottogruppi").Value
                    RigaInizioConto = Riga

                End If
                Riga = Riga + 1
                ' With nine selected columns, N runs over 7 and 8, so Dettagli goes to column B
                ' and the amount to column C. For IdMacro 2 or 4 the amount is first written and
                ' then overwritten negated, so 150 becomes -150.
                If rrcd1.Fields("IdMacro").Value = 2 Or rrcd1.Fields("IdMacro").Value = 4 Then
                    For N = 7 To .Fields.Count - 1
                        MyXl.Application.Cells(Riga, N - 5).Value = rrcd1.Fields(N).Value
                        If N = .Fields.Count - 1 Then
                            MyXl.Application.Cells(Riga, N - 5).Value = rrcd1.Fields(N).Value * (-1)
                        End If
                    Next
                Else
                    For N = 7 To .Fields.Count - 1
                        MyXl.Application.Cells(Riga, N - 5).Value = rrcd1.Fields(N).Value
                    Next
                End If
            End With
            rrcd1.MoveNext()
        Loop

        PiedeBilancio(DataInizio, DataFine)
' Reached directly when the query is empty, skipping the loop and the footer.
ChiudiRecord:
        Close_rrcd()
        MyXl.Application.Visible = False
    End Sub
    ''' <summary>
    ''' Closes the current subgroup with a bold total row when the subgroup name differs. It then
    ''' writes a highlighted heading for the record rrcd1 is on, so it must be called before
    ''' MoveNext.
    ''' </summary>
    Private Sub IntestazioneConto()
        Riga = Riga + 1
        If Not IsNt(MemoryConto) And Not MemoryConto = rrcd1.Fields("sottogruppi").Value Then
            Riga = Riga + 1
            ' With RigaInizioConto 10 and Riga 15, column D of row 15 gets =sum(C10:C15). The
            ' range starts at the heading row, whose column C stays empty.
            Stringa = "=sum(C" & RigaInizioConto & ":C" & Riga & ")"
            MyXl.Application.Cells(Riga, 4).Value = Stringa
            MyXl.Application.Cells(Riga, 2).Value = "Totale  " & MemoryConto
            ' Bolds columns A through H, one per selected field except the last.
            For N = 1 To rrcd1.Fields.Count - 1
                MyXl.Application.Cells(Riga, N).Font.Bold = True
            Next
        Else
            RigaInizioConto = Riga
        End If
        MemoryConto = rrcd1.Fields("sottogruppi").Value
        ' The two increments leave a blank row between the total and the next heading.
        ' RigaInizioConto then points at that heading row.
        Riga = Riga + 1
        Riga = Riga + 1
        RigaInizioConto = Riga
        For N = 1 To 2
            MyXl.Application.Cells(Riga, N).Select()
            MyXl.Application.Cells(Riga, N).Font.Bold = True

            ' The font and fill settings act on Selection, so the Select call above is what ties
            ' them to cells A and B of the heading row.
            With MyXl.Application.Selection.Font
                .NAME = "Times New Roman"
                .Size = 13.5
            End With
            With MyXl.Application.Selection.Interior
                .ColorIndex = 36
            End With
        Next
        MyXl.Application.Cells(Riga, 1).Value = rrcd1.Fields("IdGruppi").Value
        MyXl.Application.Cells(Riga, 2).Value = rrcd1.Fields("sottogruppi").Value
        MyXl.Application.Cells(Riga, 1).Font.Bold = True
        MyXl.Application.Cells(Riga, 2).Font.Bold = True
        Riga = Riga + 1
    End Sub
End Module
