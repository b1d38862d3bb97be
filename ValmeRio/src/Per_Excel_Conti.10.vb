' Writes a balances report from the ADODB recordset rrcd1 into the Excel sheet behind MyXl, one
' row per record, from the current record to EOF. Rows are grouped by the dettagli field, with SUM
' subtotal rows, and end with a grand-total row that adds those subtotal rows. Position and
' grouping state live in module-level variables (Riga, the memoria_ and RigaInizio values, z2,
' ArrayRigheTotaliConti), so they are reset at the start of each call. The recordset must allow
' MovePrevious, which is used to read the record before a group break. When RaggruppaProgetto,
' RaggruppaSede or RaggruppaValuta is set, company-name subtotals are added, and labels are
' Italian when Id_LinguaClient is "IT" and English otherwise.
Imports ADODB


Partial Module Per_Excel_Conti


    ''' <summary>
    ''' DateStart and DateEnd appear only in the title text; the rows written are whatever rrcd1
    ''' holds, with no date filtering here.
    ''' </summary>
    Public Sub VCrea_Excel_MastriNew_SaldiF(ByRef DateStart As Date, ByRef DateEnd As Date)


        ' An empty recordset has EOF and BOF both set, so in that case the routine returns before
        ' touching Excel and not even the title row is written.
        If rrcd1.EOF Or rrcd1.BOF = True Then
            Exit Sub
        End If

        ' These counters and row markers are shared module state, so they are zeroed here to keep
        ' values from an earlier report out of this one.
        z1 = 0
        z2 = 0
        z3 = 0
        N = 0
        i = 0
        Riga = 0
        Colonna = 1

        RigaInizioMastro = 0
        RigaInizioConto = 0
        RigaInizioSConto = 0

        RigaInizioProgetto = 0
        rigaInizioValuta = 0
        rigaInizioSede = 0


        ' Slots 0 to 500 are cleared; z2 fills them from index 1 upward, one entry per account
        ' subtotal row.
        For i = 0 To 500
            ArrayRigheTotaliConti(i) = 0

        Next i

        ' ArrayRigheTotaliMastri is cleared alongside, though nothing below writes to it.
        For i = 0 To 500
            ArrayRigheTotaliMastri(i) = 0

        Next i

        memoria_Mastro = ""
        memoria_Conto = ""
        memoria_SConto = ""

        MemoriaValutaDes = ""
        MemoriaProgetto = 0
        MemoriaSede = 0

        ' Excel is shown before writing, so the sheet fills on screen cell by cell.
        MyXl.Application.Visible = True

        Riga = 1

        ' Title row styling covers columns A to J only: bold Times New Roman 18 with fill colour
        ' index 46.
        For N = 1 To 10
            MyXl.Application.Cells(Riga, N).Select()
            MyXl.Application.Cells(Riga, N).Font.Bold = True
            With MyXl.Application.Selection.Font
                .NAME = "Times New Roman"
                .Size = 18
            End With

            With MyXl.Application.Selection.Interior
                .ColorIndex = 46
            End With
        Next N

        Select Case Id_LinguaClient
            Case "IT"

                MyXl.Application.Cells(Riga, 1).Value = "Saldi contabili :"
                With rrcd1
                    MyXl.Application.Cells(Riga, 2).Value = "Dal " & DateStart & " al " & DateEnd
                End With

            Case Else

                MyXl.Application.Cells(Riga, 1).Value = "Balances :"
                With rrcd1
                    MyXl.Application.Cells(Riga, 2).Value = "Between " & DateStart & " and " & DateEnd
                End With

        End Select


        ' Riga now points at the title row; every write below first advances it, so data starts
        ' further down.
        Riga = Riga + 1

        RigaInizioSConto = 0
        RigaInizioConto = 0

        ' From here on any runtime error, such as reading a field while the recordset sits before
        ' its first record, is skipped and execution continues on the next statement.
        On Error Resume Next


        Do While rrcd1.EOF = False



            With rrcd1
                ' Repeats the loop test so the With block is left immediately if the cursor has
                ' already run off the end.
                If rrcd1.EOF = True Then Exit Do

                ' Company subtotals are produced only when at least one of the three grouping
                ' flags is on.
                If RaggruppaProgetto = True Or RaggruppaSede = True Or RaggruppaValuta = True Then
                    If IsNt(RigaInizioSConto) = False Then


                        ' A change of nomesocietà from the stored company name closes the previous
                        ' company block with a subtotal row.
                        If (memoria_SConto <> rrcd1.Fields("nomesocietà").Value) Or IsNt(memoria_SConto) Then

                            'scrive subtotale precedente

                            If RigaInizioSConto <= Riga Then

                                Riga = Riga + 1
                                For i = 1 To 16
                                    MyXl.Application.Cells(Riga, i).Select()
                                    MyXl.Application.Cells(Riga, i).Font.Bold = True
                                Next i

                                ' Keeps the summed range non-empty: if the block started on the
                                ' subtotal row itself, it is pulled up one row, e.g. start 9 and
                                ' subtotal row 9 give "=sum(O9:O8)" avoided in favour of
                                ' "=sum(O8:O8)".
                                If RigaInizioSConto = Riga Then
                                    RigaInizioSConto = Riga - 1
                                End If


                                ' Sums column O (the euro debit column) of the company block, e.g.
                                ' start 5 and subtotal row 9 give "=sum(O5:O8)", which is written
                                ' into column J.
                                Stringa4 = "=sum(O" & RigaInizioSConto & ":O" & Riga - 1 & ")"


                                Select Case Id_LinguaClient
                                    Case "IT"

                                        MyXl.Application.Cells(Riga, 3).Value = "Totale " & memoria_SConto


                                    Case Else

                                        MyXl.Application.Cells(Riga, 3).Value = "Total " & memoria_SConto
                                End Select

                                MyXl.Application.Cells(Riga, 10).Value = Stringa4

                            End If

                            MyXl.Application.Cells(Riga, 10).Select()
                            MyXl.Application.Cells(Riga, 10).Font.Bold = True

                            With MyXl.Application.Selection.Font
                                .NAME = "Times New Roman"
                                .Size = 10
                            End With


                            ' The next company's range starts on the row after this subtotal, and
                            ' its name becomes the value to compare against.
                            RigaInizioSConto = Riga + 1
                            memoria_SConto = rrcd1.Fields("nomesocietà").Value


                        End If

                    Else

                        ' Otherwise the company range begins on the row after the current one.
                        RigaInizioSConto = Riga + 1
                        memoria_SConto = rrcd1.Fields("nomesocietà").Value
                    End If

                End If

                ' A new dettagli value starts a new account block: subtotal for the previous
                ' block, then a heading and a column header row.
                If (memoria_Conto <> rrcd1.Fields("dettagli").Value) Or IsNt(memoria_Conto) Then

                    ' The stored value is replaced before the subtotal is written, so the "Total"
                    ' label below is built from the current record's dettagli.
                    memoria_Conto = rrcd1.Fields("dettagli").Value
                    If IsNt(RigaInizioConto) = False Then


                        ' Two rows are advanced, leaving one blank row between the last detail row
                        ' and the subtotal.
                        Riga = Riga + 1
                        Riga = Riga + 1
                        For i = 1 To 16

                            MyXl.Application.Cells(Riga, i).Select()
                            MyXl.Application.Cells(Riga, i).Font.Bold = True
                        Next i

                        ' Steps back one record so the subtotal shows the BudgetItem of the block
                        ' just closed, then steps forward again to the current record.
                        rrcd1.MovePrevious()

                        MyXl.Application.Cells(Riga, 1).Value = rrcd1.Fields("BudgetItem").Value
                        rrcd1.MoveNext()

                        Select Case Id_LinguaClient
                            Case "IT"

                                MyXl.Application.Cells(Riga, 2).Value = "Totale  " & memoria_Conto
                            Case Else

                                MyXl.Application.Cells(Riga, 2).Value = "Total  " & memoria_Conto
                        End Select

                        ' Same adjustment as in the company subtotal, applied to the company range
                        ' start so that later company formula stays non-empty.
                        If RigaInizioSConto = Riga Then
                            RigaInizioSConto = Riga - 1
                        End If


                        ' Each formula sums from the account's first row to the
                        ' row above the subtotal. With RigaInizioConto 4 and the subtotal on row
                        ' 12, Stringa1 is "=sum(L4:L11)".
                        Stringa1 = "=sum(L" & RigaInizioConto & ":L" & Riga - 1 & ")"
                        ' Only L, M, O and P are summed; N and Q hold per-row balance formulas,
                        ' not amounts.
                        Stringa2 = "=sum(M" & RigaInizioConto & ":M" & Riga - 1 & ")"

                        Stringa3 = "=sum(O" & RigaInizioConto & ":O" & Riga - 1 & ")"
                        Stringa4 = "=sum(P" & RigaInizioConto & ":P" & Riga - 1 & ")"

                        MyXl.Application.Cells(Riga, 12).Value = Stringa1
                        MyXl.Application.Cells(Riga, 13).Value = Stringa2

                        MyXl.Application.Cells(Riga, 15).Value = Stringa3
                        MyXl.Application.Cells(Riga, 16).Value = Stringa4

                        ' Each account subtotal row number is kept so the grand total can add
                        ' exactly those rows instead of the detail rows.
                        z2 = z2 + 1

                        ArrayRigheTotaliConti(z2) = Riga

                    End If

                    Call Intestazione_Conto_Saldi()


                    memoria_Conto = rrcd1.Fields("dettagli").Value

                    ' The column header row is styled over columns A to P: bold Times New Roman 8
                    ' with fill colour index 36.
                    Riga = Riga + 1

                    For N = 1 To 16
                        MyXl.Application.Cells(Riga, N).Select()
                        MyXl.Application.Cells(Riga, N).Font.Bold = True
                        With MyXl.Application.Selection.Font
                            .NAME = "Times New Roman"
                            .Size = 8
                        End With

                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 36
                        End With
                    Next N



                    MyXl.Application.Cells(Riga, 1).Select()
                    Select Case Id_LinguaClient
                        Case "IT"


                            ' Headers run from column 2 to column 18 and match the data layout: L
                            ' and M debit/credit, N balance, O and P euro debit/credit, Q euro
                            ' balance, R project. Only columns up to P receive the header styling.
                            i = 2
                            MyXl.Application.Cells(Riga, i).Value = "Descrizione "

                            i = i + 1
                            MyXl.Application.Cells(Riga, i).Value = "Nome"

                            i = i + 1
                            MyXl.Application.Cells(Riga, i).Value = "Indirizzo"

                            i = i + 1
                            MyXl.Application.Cells(Riga, i).Value = "Cap"

                            i = i + 1
                            MyXl.Application.Cells(Riga, i).Value = " Città"

                            i = i + 1
                            MyXl.Application.Cells(Riga, i).Value = "Prov."

                            i = i + 1
                            MyXl.Application.Cells(Riga, i).Value = "Cod.Fisc."

                            i = i + 1
                            MyXl.Application.Cells(Riga, i).Value = "P.Iva"

                            i = i + 1
                            MyXl.Application.Cells(Riga, i).Value = " "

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
                            MyXl.Application.Cells(Riga, i).Value = "Progetto"


                        Case Else


                            i = 2
                            MyXl.Application.Cells(Riga, i).Value = "Description "

                            i = i + 1
                            MyXl.Application.Cells(Riga, i).Value = "Name"

                            i = i + 1
                            MyXl.Application.Cells(Riga, i).Value = "Address"

                            i = i + 1
                            MyXl.Application.Cells(Riga, i).Value = "AC"

                            i = i + 1
                            MyXl.Application.Cells(Riga, i).Value = "Town"

                            i = i + 1
                            MyXl.Application.Cells(Riga, i).Value = "Dist."

                            i = i + 1
                            MyXl.Application.Cells(Riga, i).Value = "Tax Code"

                            i = i + 1
                            MyXl.Application.Cells(Riga, i).Value = "VAT Number"

                            i = i + 1
                            MyXl.Application.Cells(Riga, i).Value = " "

                            i = i + 1
                            MyXl.Application.Cells(Riga, i).Value = "Curr "

                            i = i + 1
                            MyXl.Application.Cells(Riga, i).Value = " Debit"

                            i = i + 1
                            MyXl.Application.Cells(Riga, i).Value = " Credit"

                            i = i + 1
                            MyXl.Application.Cells(Riga, i).Value = " Balance"

                            i = i + 1
                            MyXl.Application.Cells(Riga, i).Value = "Debit €"

                            i = i + 1
                            MyXl.Application.Cells(Riga, i).Value = "Credit € "

                            i = i + 1
                            MyXl.Application.Cells(Riga, i).Value = " Balance €"

                            i = i + 1
                            MyXl.Application.Cells(Riga, i).Value = "Project"


                    End Select

                    ' After the last header i is 18, so the two increments put "Field" in column
                    ' 20, leaving column 19 empty.
                    i = i + 1
                    i = i + 1
                    MyXl.Application.Cells(Riga, i).Value = "Field"


                    ' Together with the per-record advance below, this leaves one blank row
                    ' between the header and the first detail row.
                    Riga = Riga + 1


                End If

                ' Each record gets its own row; Riga always points at the last row written.
                Riga = Riga + 1

                MyXl.Application.Cells(Riga, 1).Select()


                Colonna = 1
                MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields("BudgetItem").Value

                ' Fields(9) is read by ordinal, so this column depends on the column order of the
                ' query behind rrcd1.
                MyXl.Application.Cells(Riga, 2).Value = rrcd1.Fields(9).Value

                MyXl.Application.Cells(Riga, 3).Value = rrcd1.Fields("nomesocietà").Value

                MyXl.Application.Cells(Riga, 4).Value = rrcd1.Fields("Indirizzo").Value
                MyXl.Application.Cells(Riga, 5).Value = rrcd1.Fields("cap").Value
                MyXl.Application.Cells(Riga, 6).Value = rrcd1.Fields("citta").Value
                MyXl.Application.Cells(Riga, 7).Value = rrcd1.Fields("statooprovincia").Value
                MyXl.Application.Cells(Riga, 8).Value = rrcd1.Fields("Codicefiscale").Value
                MyXl.Application.Cells(Riga, 9).Value = rrcd1.Fields("PartitaIva").Value
                Colonna = 10

                Colonna = Colonna + 1
                ' Column K gets Fields(11); ordinals 12 and 13 then go to L and M.
                MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields(11).Value

                For N = 12 To 13


                    Colonna = Colonna + 1

                    MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields(N).Value

                Next N

                Colonna = Colonna + 1
                ' Column N holds a live balance formula for the row, e.g. row 7 gets "=L7-M7".
                MyXl.Application.Cells(Riga, Colonna).Value = "=L" & Riga & "-M" & Riga
                MyXl.Application.Cells(Riga, Colonna).Select()
                MyXl.Application.Cells(Riga, Colonna).Font.Bold = True

                ' Ordinals 14 and 15 go to the euro columns O and P.
                For N = 14 To 15
                    Colonna = Colonna + 1
                    MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields(N).Value
                Next N

                Colonna = Colonna + 1
                MyXl.Application.Cells(Riga, Colonna).Select()
                MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
                ' Column Q is the euro balance of the row, e.g. "=O7-P7".
                MyXl.Application.Cells(Riga, Colonna).Value = "=O" & Riga & "-P" & Riga


                ' The project column is R when present; without it, the following optional columns
                ' shift one to the left.
                If RaggruppaProgetto = True Then

                    Colonna = Colonna + 1
                    MyXl.Application.Cells(Riga, Colonna).Select()
                    MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
                    MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields("titolobreve").Value
                End If


                ' The site city goes in the next free column: S when the project column was
                ' written, R otherwise.
                If RaggruppaSede = True Then

                    Colonna = Colonna + 1

                    MyXl.Application.Cells(Riga, Colonna).Select()
                    MyXl.Application.Cells(Riga, Colonna).Font.Bold = True

                    MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields("Città").Value

                End If


                ' The column after the optional RaggruppaProgetto and RaggruppaSede columns is
                ' written on every row and holds sedeamministrativa.
                Colonna = Colonna + 1
                MyXl.Application.Cells(Riga, Colonna).Select()
                MyXl.Application.Cells(Riga, Colonna).Font.Bold = True

                MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields("sedeamministrativa").Value

                ' Advances to the next record; the loop ends when this reaches EOF.
                .MoveNext()

            End With
        Loop

        ' The loop leaves rrcd1 at EOF, so it is moved back to the last record to read its
        ' BudgetItem for the closing subtotal.
        Riga = Riga + 1
        rrcd1.MovePrevious()


        For i = 1 To 16
            MyXl.Application.Cells(Riga, i).Select()
            MyXl.Application.Cells(Riga, i).Font.Bold = True
        Next i

        'scrive subtotale precedente

        If IsNt(RigaInizioConto) = False Then

            For i = 1 To 16
                MyXl.Application.Cells(Riga, i).Select()
                MyXl.Application.Cells(Riga, i).Font.Bold = True
            Next i

            ' The final account subtotal is written directly on Riga, without the blank row used
            ' for subtotals inside the loop.
            MyXl.Application.Cells(Riga, 1).Value = rrcd1.Fields("BudgetItem").Value
            Select Case Id_LinguaClient
                Case "IT"

                    MyXl.Application.Cells(Riga, 2).Value = "Totale  " & memoria_Conto

                Case Else

                    MyXl.Application.Cells(Riga, 2).Value = "Total  " & memoria_Conto
            End Select


            If RigaInizioSConto = Riga Then
                RigaInizioSConto = Riga - 1
            End If


            ' Same sums as inside the loop, covering the last account block up to the row above
            ' this subtotal.
            Stringa1 = "=sum(L" & RigaInizioConto & ":L" & Riga - 1 & ")"
            Stringa2 = "=sum(M" & RigaInizioConto & ":M" & Riga - 1 & ")"

            Stringa3 = "=sum(O" & RigaInizioConto & ":O" & Riga - 1 & ")"
            Stringa4 = "=sum(P" & RigaInizioConto & ":P" & Riga - 1 & ")"

            MyXl.Application.Cells(Riga, 12).Value = Stringa1
            MyXl.Application.Cells(Riga, 13).Value = Stringa2

            MyXl.Application.Cells(Riga, 15).Value = Stringa3
            MyXl.Application.Cells(Riga, 16).Value = Stringa4
        End If

        ' The last subtotal row is recorded even when the block above was not written, so z2 is at
        ' least 1 here.
        z2 = z2 + 1
        ArrayRigheTotaliConti(z2) = Riga


        If IsNt(z2) = False Then


            ' The grand total sits two rows below the last subtotal.
            Riga = Riga + 2
            For i = 1 To 16
                MyXl.Application.Cells(Riga, i).Select()
                MyXl.Application.Cells(Riga, i).Font.Bold = True
            Next i

            Select Case Id_LinguaClient
                Case "IT"

                    ' memoria_Mastro is reset to an empty string at the start and not assigned in
                    ' this routine, so the label here is the word "Total" with whatever value it
                    ' holds.
                    MyXl.Application.Cells(Riga, 5).Value = "Totale  " & memoria_Mastro

                Case Else

                    MyXl.Application.Cells(Riga, 5).Value = "Total  " & memoria_Mastro

            End Select


            ' Builds a sum of the recorded subtotal rows; with rows 12, 20 and 31 stored, Stringa1
            ' becomes "=L12+L20+L31".
            Stringa1 = "=L" & ArrayRigheTotaliConti(1)
            Stringa2 = "=M" & ArrayRigheTotaliConti(1)
            Stringa3 = "=O" & ArrayRigheTotaliConti(1)
            Stringa4 = "=P" & ArrayRigheTotaliConti(1)


            If z2 > 1 Then

                For N = 2 To z2

                    Stringa1 = Stringa1 & "+L" & ArrayRigheTotaliConti(N)
                    Stringa2 = Stringa2 & "+M" & ArrayRigheTotaliConti(N)
                    Stringa3 = Stringa3 & "+O" & ArrayRigheTotaliConti(N)
                    Stringa4 = Stringa4 & "+P" & ArrayRigheTotaliConti(N)

                Next N
            End If

            ' Removes terms for empty slots: a zero row in first position, as in "=L0+L12",
            ' becomes "=L12". Row numbers never begin with 0, so real terms such as L10 are
            ' untouched.
            Stringa1 = Replace(Stringa1, "L0+", "")
            Stringa2 = Replace(Stringa2, "M0+", "")
            Stringa3 = Replace(Stringa3, "O0+", "")
            Stringa4 = Replace(Stringa4, "P0+", "")

            MyXl.Application.Cells(Riga, 12).Value = Stringa1
            MyXl.Application.Cells(Riga, 13).Value = Stringa2

            MyXl.Application.Cells(Riga, 15).Value = Stringa3
            MyXl.Application.Cells(Riga, 16).Value = Stringa4

            ' Counters and the subtotal-row array are cleared once the grand total is written.
            z1 = 0

            For i = 0 To 500
                ArrayRigheTotaliConti(i) = 0

            Next i


        End If

    End Sub


End Module
