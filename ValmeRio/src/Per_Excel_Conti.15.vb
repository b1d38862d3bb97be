' Writes the heading block for one sub-account into the Excel sheet held in MyXl, reading the
' current record of rrcd1 and moving the shared row counter Riga down as it goes.
' Intestazione_SConto writes a sub-account line, then optional project, branch,
' administrative-site and currency lines, each chosen by its filter or grouping value. Every
' heading line is styled bold Times New Roman size 8 with fill colour index 36 across columns 1 to
' 26. The method then saves key fields of the record in the Memoria variables and writes a caption
' row in Italian or English. It leaves Riga on the row just under the captions and copies it into
' RigaInizioSConto, so rrcd1 must be on the wanted record before the call.
Partial Module Per_Excel_Conti


    Public Sub Intestazione_SConto()

        ' With errors ignored, a missing field or failed cell write skips only that statement, and
        ' the target cell keeps whatever it already held.
        On Error Resume Next

        ' Excel rows start at 1, so a counter still at 0 would address an invalid row.
        If Riga = 0 Then Riga = 1

        MyXl.Application.Cells(Riga, 1).Select()
        ' Every heading line written below repeats BudgetItem in column 1, so each of those rows
        ' carries the sub-account key.
        MyXl.Application.Cells(Riga, 1).Value = rrcd1.Fields("BudgetItem").Value

        ' Only the exact value "IT" gives Italian captions; any other value, empty included, gives
        ' English.
        Select Case Id_LinguaClient
            Case "IT"
                MyXl.Application.Cells(Riga, 2).Value = "S/Conto :"
            Case Else
                MyXl.Application.Cells(Riga, 2).Value = "S/Account:"
        End Select
        With rrcd1
            MyXl.Application.Cells(Riga, 3).Value = rrcd1.Fields("BudgetItem").Value & "  " & rrcd1.Fields("dettagli").Value
        End With
        ' Each cell is selected before the Selection is formatted; without the Select, the font
        ' and fill would land on whichever cell was selected before.
        For N = 1 To 26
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

        ' The project line is added when IsNt returns False for either value; Riga moves down
        ' first so the line sits right under the sub-account line.
        If IsNt(Id_Progetto) = False Or IsNt(RaggruppaProgetto) = False Then
            Riga = Riga + 1

            For N = 1 To 26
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
            MyXl.Application.Cells(Riga, 1).Value = rrcd1.Fields("BudgetItem").Value
            Select Case Id_LinguaClient
                Case "IT"
                    MyXl.Application.Cells(Riga, 2).Value = "Progetto :"
                Case Else
                    MyXl.Application.Cells(Riga, 2).Value = "Project  :"
            End Select
            With rrcd1
                ' The project value is read by ordinal position 18, so it depends on the column
                ' order of the query behind rrcd1 rather than on a field name.
                MyXl.Application.Cells(Riga, 3).Value = .Fields(18).Value
            End With
        End If

        If IsNt(Id_sede) = False Or IsNt(RaggruppaSede) = False Then
            Riga = Riga + 1

            For N = 1 To 26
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
            MyXl.Application.Cells(Riga, 1).Value = rrcd1.Fields("BudgetItem").Value
            Select Case Id_LinguaClient
                Case "IT"
                    MyXl.Application.Cells(Riga, 2).Value = "Sede :"
                Case Else
                    MyXl.Application.Cells(Riga, 2).Value = "Branch:"
            End Select
            With rrcd1
                MyXl.Application.Cells(Riga, 3).Value = .Fields("Città").Value
            End With
        End If
        ' This caption is written without a language switch, so both languages get the same text.
        If IsNt(Id_SedeAmm) = False Or IsNt(RaggruppaSedeAmm) = False Then
            Riga = Riga + 1

            MyXl.Application.Cells(Riga, 1).Select()
            MyXl.Application.Cells(Riga, 1).Value = rrcd1.Fields("BudgetItem").Value
            MyXl.Application.Cells(Riga, 2).Value = "Field  :"
            With rrcd1
                MyXl.Application.Cells(Riga, 3).Value = .Fields("sedeamministrativa").Value
            End With

            ' Here the styling loop runs after the values are written, but the result matches the
            ' other blocks because formatting does not touch cell content.
            For N = 1 To 26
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


        End If

        ' The currency line depends only on RaggruppaValuta, unlike the earlier blocks which also
        ' check a selected identifier.
        If IsNt(RaggruppaValuta) = False Then
            Riga = Riga + 1

            For N = 1 To 26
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
            MyXl.Application.Cells(Riga, 1).Value = rrcd1.Fields("BudgetItem").Value
            Select Case Id_LinguaClient
                Case "IT"
                    MyXl.Application.Cells(Riga, 2).Value = "Valuta :"
                Case Else
                    MyXl.Application.Cells(Riga, 2).Value = "Curr. :"
            End Select
            With rrcd1
                MyXl.Application.Cells(Riga, 3).Value = .Fields("descrizione").Value
            End With
        End If

        ' These saved values hold the sub-account, currency, project, branch and administrative
        ' site of the record that produced this heading; if a read fails, the variable keeps its
        ' earlier value.
        memoria_SConto = rrcd1.Fields("dettagli").Value
        MemoriaValutaDes = rrcd1.Fields("descrizione").Value
        MemoriaProgetto = rrcd1.Fields("idprogettorendiconto").Value
        MemoriaSede = rrcd1.Fields("IdSedeCompetenza").Value
        MemoriaSedeAmm = rrcd1.Fields("IdSedeAmm").Value
        ' The caption row goes one row below the last heading line, however many optional lines
        ' were written. Example: Riga 10 with only the project and currency lines gives
        ' sub-account at 10, project at 11, currency at 12 and captions at 13.
        Riga = Riga + 1
        Select Case Id_LinguaClient
            Case "IT"
                ' Captions start in column 2, leaving column 1 blank, and i moves one column per
                ' label, so the 20 Italian labels fill columns 2 through 21. The caption row gets
                ' no font or fill styling here.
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
            Case Else
                ' The English labels follow the same sequence, so each one lands in the same
                ' column as its Italian counterpart, columns 2 through 21.
                i = 2
                MyXl.Application.Cells(Riga, i).Value = "Date"

                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "Report Date"

                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "Record Nr. "

                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "Description "

                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "Ref. "

                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "Curr "

                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = " Debit"

                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = " Credit"

                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "Balance"


                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "Debit Eur"

                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "Credit Eur "


                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = " Saldo progr. €Balance Eur"


                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "Checked "

                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "Project"

                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "Branch"


                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "VAT Journal"

                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "VAT Kind "

                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "VAT Nr."

                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "Invoice Nr"

                i = i + 1
                MyXl.Application.Cells(Riga, i).Value = "Invoice Date"
        End Select
        ' Following the example above, Riga becomes 14, the first row under the captions, and
        ' RigaInizioSConto stores that row for the detail lines that follow.
        Riga = Riga + 1
        RigaInizioSConto = Riga


    End Sub

End Module
