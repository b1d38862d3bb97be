' Builds the totals block at the end of a printed VAT register page. Amounts already gathered per
' VAT treatment, in shared arrays indexed by IdAutonumber, become caption/amount pairs that are
' written as rows into the rrcd1 recordset. Stampa_totaliMdb reads the ivatrattamento rows one
' group at a time: tipo 2, then 7, then 6, then the summed tipo 3, 4 and 5. It fills two parallel
' arrays, imponibile with captions and note with amounts formatted to two decimals, in blocks of
' four slots. Each block then becomes two output rows, captions above amounts. rrcd1 must already
' be open for adding, with Pagina, nome, PIva and Riga set by the caller.
Imports ADODB

Partial Friend Class I_Iva_stamparegistri
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Col is the position inside the current four-slot block and equals 4 when the block is empty.
    ''' Each entry adds 1 per slot it uses. F is the last filled array index and MaxArray the last
    ''' allocated one, so the arrays always hold MaxArray+1 slots, a multiple of four.
    ''' </summary>
    Private Sub Stampa_totaliMdb()
        NonImp = 0
        Esen = 0
        Escl = 0
        Col = 4
        MaxArray = 0
        TblInput = "select * from ivatrattamento where tipo = 2 order by tipo"
        rrcd20.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        MaxArray = 3
        Dim imponibile() As String
        Dim note() As String
        ReDim imponibile(MaxArray)
        ReDim note(MaxArray)
        ' F starts at -1 so the first F += 1 writes slot 0.
        Dim F As Double = -1
        Dim i, Z, p As Double
        Do While rrcd20.EOF = False
            If IsNt(TImpArray(rrcd20.Fields("IdAutonumber").Value)) = False Then
                If Col > 6 Then
                    ' Rounds F up to the last index of its block so the next F += 1 opens a new
                    ' block. From F=5: Int(9/4)*4-1 = 7, next slot 8. From F=-1: Int(3/4)*4-1 =
                    ' -1, next slot 0.
                    F = Int((F + 4) / 4) * 4 - 1
                    MaxArray += 4
                    ReDim Preserve note(MaxArray)
                    ReDim Preserve imponibile(MaxArray)
                    Col = 4
                    ' Riga also moves forward by two for every extra block, on top of the
                    ' one-per-row increments when the rows are written.
                    Riga += 2
                End If
                ' Each tipo 2 entry takes two slots, a description with its taxable amount and an
                ' "Iva" caption with its VAT. Two entries fill a block (Col reaches 8), so a third
                ' starts a new one.
                Col += 1
                F += 1
                imponibile(F) = DescrizioneArray(rrcd20.Fields("IdAutonumber").Value)
                note(F) = FormatNumber(TImpArray(rrcd20.Fields("IdAutonumber").Value), 2)

                Col += 1
                F += 1
                imponibile(F) = "Iva  " & AliqArray(rrcd20.Fields("IdAutonumber").Value) & "%"
                note(F) = FormatNumber(TIvDArray(rrcd20.Fields("IdAutonumber").Value), 2)
            End If
            rrcd20.MoveNext()
        Loop
        rrcd20.Close()


        TblInput = "select * from ivatrattamento where tipo = 7 order by tipo"
        rrcd20.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        TblInput = "select * from ivatipotrattamento where tipo = 6 order by tipo"
        rrcd21.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Do While rrcd20.EOF = False
            If IsNt(TImpArray(rrcd20.Fields("IdAutonumber").Value)) = False Then
                ' A tipo 7 entry needs three slots, so it starts a new block unless the current
                ' one is empty (Col 4). MaxArray < 4 means only the first block exists, and the
                ' entry is then sent to a second block.
                If Col > 5 Or MaxArray < 4 Then
                    F = Int((F + 4) / 4) * 4 - 1
                    MaxArray += 4
                    ReDim Preserve note(MaxArray)
                    ReDim Preserve imponibile(MaxArray)
                    Col = 4
                    Riga += 2
                End If
                Col += 1
                F += 1
                ' rrcd21 is never moved, so every entry in this group takes the descrizione of the
                ' recordset's current record.
                imponibile(F) = rrcd21.Fields("descrizione").Value
                note(F) = FormatNumber(TImpArray(rrcd20.Fields("IdAutonumber").Value), 2)

                Col += 1
                F += 1
                ' DetrArray supplies the percentage in the deductible caption and AliqArray the
                ' rate in the non-deductible one.
                imponibile(F) = "Iva Ded." & DetrArray(rrcd20.Fields("IdAutonumber").Value) & "%"
                note(F) = FormatNumber(TIvDArray(rrcd20.Fields("IdAutonumber").Value), 2)

                Col += 1
                F += 1
                imponibile(F) = "Iva N.D." & AliqArray(rrcd20.Fields("IdAutonumber").Value) & "%"
                note(F) = FormatNumber(TIvNDArray(rrcd20.Fields("IdAutonumber").Value), 2)
            End If
            rrcd20.MoveNext()
        Loop
        rrcd20.Close()
        rrcd21.Close()


        TblInput = "select * from ivatrattamento where tipo = 6 order by tipo"
        rrcd20.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        TblInput = "select * from ivatipotrattamento where tipo = 6 order by tipo"
        rrcd21.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Do While rrcd20.EOF = False
            If IsNt(TImpArray(rrcd20.Fields("IdAutonumber").Value)) = False Then
                ' Tipo 6 entries take two slots. After a three-slot tipo 7 entry Col is 7, which
                ' forces a new block.
                If Col > 6 Or MaxArray < 4 Then
                    F = Int((F + 4) / 4) * 4 - 1
                    MaxArray += 4
                    ReDim Preserve note(MaxArray)
                    ReDim Preserve imponibile(MaxArray)
                    Col = 4
                    Riga += 2
                End If
                Col += 1
                F += 1
                imponibile(F) = rrcd21.Fields("descrizione").Value
                note(F) = FormatNumber(TImpArray(rrcd20.Fields("IdAutonumber").Value), 2)

                Col += 1
                F += 1
                imponibile(F) = "Iva  " & AliqArray(rrcd20.Fields("IdAutonumber").Value) & "%"
                ' The amount here comes from TIvNDArray, the non-deductible VAT array, even though
                ' the caption is a plain "Iva".
                note(F) = FormatNumber(TIvNDArray(rrcd20.Fields("IdAutonumber").Value), 2)
            End If
            rrcd20.MoveNext()
        Loop
        rrcd20.Close()
        rrcd21.Close()


        TblInput = "select * from ivatrattamento where tipo = 3 order by tipo"
        rrcd20.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Do While rrcd20.EOF = False
            If IsNt(TImpArray(rrcd20.Fields("IdAutonumber").Value)) = False Then
                ' Tipo 3, 4 and 5 are not listed one by one. Their amounts are summed into a
                ' single slot each.
                NonImp = NonImp + CDbl(TImpArray(rrcd20.Fields("IdAutonumber").Value))
            End If
            rrcd20.MoveNext()
        Loop
        ' A single slot fits while Col is at most 7. For example, after a three-slot entry (Col 7)
        ' it goes into the block's fourth slot.
        If Col > 7 And IsNt(NonImp) = False Then
            F = Int((F + 4) / 4) * 4 - 1
            MaxArray += 4
            ReDim Preserve note(MaxArray)
            ReDim Preserve imponibile(MaxArray)
            Col = 4
            Riga += 2
        End If
        If IsNt(NonImp) = False Then
            Col += 1
            F += 1
            imponibile(F) = "Non Imp."
            note(F) = FormatNumber(NonImp, 2)
        End If
        rrcd20.Close()

        TblInput = "select * from ivatrattamento where tipo = 4 order by tipo"
        rrcd20.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Do While rrcd20.EOF = False
            If IsNt(TImpArray(rrcd20.Fields("IdAutonumber").Value)) = False Then
                Esen = Esen + CDbl(TImpArray(rrcd20.Fields("IdAutonumber").Value))
            End If
            rrcd20.MoveNext()
        Loop
        If Col > 7 And IsNt(Esen) = False Then
            F = Int((F + 4) / 4) * 4 - 1
            MaxArray += 4
            ReDim Preserve note(MaxArray)
            ReDim Preserve imponibile(MaxArray)
            Col = 4
            Riga += 2
        End If
        If IsNt(Esen) = False Then
            Col += 1
            F += 1
            imponibile(F) = "Esenti Iva"
            note(F) = FormatNumber(Esen, 2)
        End If
        rrcd20.Close()

        TblInput = "select * from ivatrattamento where tipo = 5 order by tipo"
        rrcd20.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Do While rrcd20.EOF = False
            If IsNt(TImpArray(rrcd20.Fields("IdAutonumber").Value)) = False Then
                ' Unlike the two sums above, this one adds the array value without CDbl.
                Escl = Escl + TImpArray(rrcd20.Fields("IdAutonumber").Value)
            End If
            rrcd20.MoveNext()
        Loop
        If Col > 7 And IsNt(Escl) = False Then
            F = Int((F + 4) / 4) * 4 - 1
            MaxArray += 4
            ReDim Preserve note(MaxArray)
            ReDim Preserve imponibile(MaxArray)
            Col = 4
            Riga += 2
        End If
        If IsNt(Escl) = False Then
            Col += 1
            F += 1
            imponibile(F) = "F.C. Iva"
            note(F) = FormatNumber(Escl, 2)
        End If
        rrcd20.Close()

        If F > -1 Then
            i = 0
            ' Z is the number of four-slot blocks. MaxArray 11 gives Z = 3, covering indices 0–3,
            ' 4–7 and 8–11.
            Z = (MaxArray + 1) / 4
            For p = 1 To Z
                Riga += 1
                ' The first row of each block holds the four captions in the Aliquota,
                ' ImponibileEuro, ivadeducibile and ivanondeducibile columns.
                rrcd1.AddNew()
                rrcd1.Fields("Pagina").Value = Pagina
                rrcd1.Fields("descrizione").Value = "Totali "
                rrcd1.Fields("Riga").Value = Riga
                rrcd1.Fields("NumeroFattura").Value = ""
                ' nome is cut to 255 characters and PIva to 250.
                rrcd1.Fields("nome").Value = Mid(nome, 1, 255)
                rrcd1.Fields("PIva").Value = Strings.Left(PIva, 250)
                rrcd1.Fields("descrizione").Value = "Totali "
                If 0 + i <= MaxArray Then
                    rrcd1.Fields("Aliquota").Value = imponibile(0 + i)
                End If
                If 1 + i <= MaxArray Then
                    rrcd1.Fields("ImponibileEuro").Value = imponibile(1 + i)
                End If
                If 2 + i <= MaxArray Then
                    rrcd1.Fields("ivadeducibile").Value = imponibile(2 + i)
                End If
                If 3 + i <= MaxArray Then
                    rrcd1.Fields("ivanondeducibile").Value = imponibile(3 + i)
                End If
                ' Only the last block's caption row gets the "Totale Fatture" label in
                ' QuotaDeduzione.
                If p = Z Then
                    rrcd1.Fields("QuotaDeduzione").Value = "Totale Fatture"
                End If
                rrcd1.Update()

                Riga += 1
                rrcd1.AddNew()
                rrcd1.Fields("Pagina").Value = Pagina
                rrcd1.Fields("NumeroFattura").Value = ""
                rrcd1.Fields("descrizione").Value = ""
                rrcd1.Fields("nome").Value = Mid(nome, 1, 255)
                rrcd1.Fields("PIva").Value = Strings.Left(PIva, 250)
                ' The second row holds the matching amounts. Slots that were never filled stay
                ' Nothing.
                rrcd1.Fields("Aliquota").Value = note(0 + i)
                rrcd1.Fields("ImponibileEuro").Value = note(1 + i)
                rrcd1.Fields("ivadeducibile").Value = note(2 + i)
                rrcd1.Fields("ivanondeducibile").Value = note(3 + i)
                If p = Z Then
                    ' The grand total shown next to "Totale Fatture" is read from TImpArray index
                    ' 1.
                    rrcd1.Fields("QuotaDeduzione").Value = FormatNumber(TImpArray(1), 2)
                End If
                rrcd1.Update()

                i += 4
            Next
        End If
        ' Riga goes back to 0 after the totals, so the next page's rows start numbering again.
        Riga = 0
    End Sub
End Class
