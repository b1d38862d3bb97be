' Writes the open recordset rrcd1 into the Excel sheet reached through MyXl as a grouped report: a
' bold header row when liv1 changes, another when liv2 changes, and a detail row per record with
' liv3, its description and up to seventeen amounts in columns 3 to 19. One loop drives
' everything, jumping back to the Ricomincia label after each header so the same record can then
' be written as a detail line. Riga, Rg1 and Rg2 track the current row and the first and last rows
' of the open group. Each closed group gets a row of SUM formulas, and the rows of those formulas
' are collected in ArrayRigheTotaliMastri for a closing grand total. The cursor then goes back to
' the first record to fill the heading cells in column 3, and a separate query writes income per
' report date into columns 15 and 17, with errors skipped rather than raised.
Partial Module Per_Excel_Conti

    ''' <summary>
    ''' Needs rrcd1 open and positioned on its first record, and MyXl holding the target sheet.
    ''' Grouping works by comparing each record with the previous one, so records sharing a liv1 or
    ''' liv2 must be contiguous, or the same header is written again further down.
    ''' </summary>
    Public Sub CaricaMaeSei()

        ' An empty recordset leaves the sheet untouched, including the heading cells filled at the
        ' end.
        If rrcd1.EOF Or rrcd1.BOF Then Exit Sub

        z1 = 0
        ' z2 is the index of the last stored subtotal row; starting at -1 means none yet, so the
        ' first store goes to index 0 and the grand total test later checks z2 > -1.
        z2 = -1
        z3 = 0
        N = 0
        i = 0

        Riga = 0
        ' The report body starts at row 13, below the heading block written after the loop.
        Riga = 13

        ' Both arrays are zeroed for indices 0 to 500.
        For i = 0 To 500
            ArrayRigheTotaliConti(i) = 0
        Next
        For i = 0 To 500
            ArrayRigheTotaliMastri(i) = 0
        Next

        ' Clearing both memories puts the loop in its starting state for the first record.
        memoria_Conto = ""
        memoria_SConto = ""


        ' Rg1 is the header row of the open group and Rg2 its last written row; while they are
        ' equal the group has no detail rows and gets no subtotal.
        Dim Rg1 As Integer = 0
        Dim Rg2 As Integer = 0

        ' From here on, any failing cell write or field read is skipped and execution continues
        ' with the next statement.
        On Error Resume Next

' Header branches jump back here without always advancing the cursor, so the same record is tested
' again and, now matching both memories, falls through to the detail code.
Ricomincia:
        Do While Not rrcd1.EOF

            With rrcd1
                If .EOF Then Exit Do

                ' Branch for the starting state: writes the liv1 header and, on the next row, the
                ' liv2 header of the first record.
                If IsNt(memoria_Conto) Then
                    'conto
                    memoria_Conto = !liv1
                    memoria_SConto = ""

                    ' Columns 1 to 19 of the header row are made bold, the full width of the
                    ' amount columns.
                    For i = 1 To 19

                        MyXl.Application.Cells(Riga, i).Select()
                        MyXl.Application.Cells(Riga, i).Font.Bold = True
                    Next
                    MyXl.Application.Cells(Riga, 1).Select()
                    MyXl.Application.Cells(Riga, 1).Value = !liv1
                    MyXl.Application.Cells(Riga, 2).Value = !desliv1

                    ' Rg1 and Rg2 are set here but reset below to the liv2 row, which becomes the
                    ' group header.
                    Rg1 = Riga
                    Rg2 = Riga

                    ' Storing both liv1 and liv2 is what lets the re-tested record skip the next
                    ' two branches and be written as a detail line.
                    memoria_Conto = !liv1
                    memoria_SConto = !liv2

                    Riga = Riga + 1
                    MyXl.Application.Cells(Riga, 1).Select()
                    MyXl.Application.Cells(Riga, 1).Value = !liv2
                    MyXl.Application.Cells(Riga, 2).Value = !desliv2

                    ' With Rg1 equal to Rg2 on the liv2 header row, the first detail line will
                    ' make Rg2 greater and enable the subtotal.
                    Rg1 = Riga
                    Rg2 = Riga
                    memoria_SConto = !liv2

                    ' The cursor only advances when IsNt holds for ImportoRiga of the record;
                    ' otherwise the same record comes back through the loop as a detail line.
                    If IsNt(ImportoRiga(rrcd1)) Then
                        .MoveNext()
                    End If

                    GoTo Ricomincia

                ElseIf (Not IsNt(memoria_Conto) And memoria_Conto <> !liv1) Or .EOF Then

                    ' liv1 changed: the row just below the last written row is the subtotal row of
                    ' the group being closed, so it is made bold before any formula goes in.
                    For i = 1 To 19

                        MyXl.Application.Cells(Rg2 + 1, i).Select()
                        MyXl.Application.Cells(Rg2 + 1, i).Font.Bold = True
                    Next

                    ' No subtotal is written when the group closed had no detail rows.
                    If Rg1 <> Rg2 Then

                        Dim Colonna As Integer = 3

                        ' Subtotals fill columns 3 to 19 of row Rg2 + 1 and sum rows Rg1 + 1 to
                        ' Rg2, the detail lines under the last header. With Rg1 = 20 and Rg2 = 24,
                        ' each formula sits in row 25 and covers rows 21 to 24.
                        Stringa = "=sum(" & Lettera(Colonna) & (Rg1 + 1) & ":" & Lettera(Colonna) & Rg2 & ")"
                        MyXl.Application.Cells(Rg2 + 1, Colonna).Value = Stringa
                        Colonna = Colonna + 1

                        Stringa = "=sum(" & Lettera(Colonna) & (Rg1 + 1) & ":" & Lettera(Colonna) & Rg2 & ")"
                        MyXl.Application.Cells(Rg2 + 1, Colonna).Value = Stringa
                        Colonna = Colonna + 1

                        Stringa = "=sum(" & Lettera(Colonna) & (Rg1 + 1) & ":" & Lettera(Colonna) & Rg2 & ")"
                        MyXl.Application.Cells(Rg2 + 1, Colonna).Value = Stringa
                        Colonna = Colonna + 1

                        Stringa = "=sum(" & Lettera(Colonna) & (Rg1 + 1) & ":" & Lettera(Colonna) & Rg2 & ")"
                        MyXl.Application.Cells(Rg2 + 1, Colonna).Value = Stringa
                        Colonna = Colonna + 1

                        Stringa = "=sum(" & Lettera(Colonna) & (Rg1 + 1) & ":" & Lettera(Colonna) & Rg2 & ")"
                        MyXl.Application.Cells(Rg2 + 1, Colonna).Value = Stringa
                        Colonna = Colonna + 1

                        Stringa = "=sum(" & Lettera(Colonna) & (Rg1 + 1) & ":" & Lettera(Colonna) & Rg2 & ")"
                        MyXl.Application.Cells(Rg2 + 1, Colonna).Value = Stringa
                        Colonna = Colonna + 1

                        Stringa = "=sum(" & Lettera(Colonna) & (Rg1 + 1) & ":" & Lettera(Colonna) & Rg2 & ")"
                        MyXl.Application.Cells(Rg2 + 1, Colonna).Value = Stringa
                        Colonna = Colonna + 1

                        Stringa = "=sum(" & Lettera(Colonna) & (Rg1 + 1) & ":" & Lettera(Colonna) & Rg2 & ")"
                        MyXl.Application.Cells(Rg2 + 1, Colonna).Value = Stringa
                        Colonna = Colonna + 1

                        Stringa = "=sum(" & Lettera(Colonna) & (Rg1 + 1) & ":" & Lettera(Colonna) & Rg2 & ")"
                        MyXl.Application.Cells(Rg2 + 1, Colonna).Value = Stringa
                        Colonna = Colonna + 1

                        Stringa = "=sum(" & Lettera(Colonna) & (Rg1 + 1) & ":" & Lettera(Colonna) & Rg2 & ")"
                        MyXl.Application.Cells(Rg2 + 1, Colonna).Value = Stringa
                        Colonna = Colonna + 1

                        Stringa = "=sum(" & Lettera(Colonna) & (Rg1 + 1) & ":" & Lettera(Colonna) & Rg2 & ")"
                        MyXl.Application.Cells(Rg2 + 1, Colonna).Value = Stringa
                        Colonna = Colonna + 1

                        Stringa = "=sum(" & Lettera(Colonna) & (Rg1 + 1) & ":" & Lettera(Colonna) & Rg2 & ")"
                        MyXl.Application.Cells(Rg2 + 1, Colonna).Value = Stringa
                        Colonna = Colonna + 1

                        Stringa = "=sum(" & Lettera(Colonna) & (Rg1 + 1) & ":" & Lettera(Colonna) & Rg2 & ")"
                        MyXl.Application.Cells(Rg2 + 1, Colonna).Value = Stringa
                        Colonna = Colonna + 1

                        Stringa = "=sum(" & Lettera(Colonna) & (Rg1 + 1) & ":" & Lettera(Colonna) & Rg2 & ")"
                        MyXl.Application.Cells(Rg2 + 1, Colonna).Value = Stringa
                        Colonna = Colonna + 1

                        Stringa = "=sum(" & Lettera(Colonna) & (Rg1 + 1) & ":" & Lettera(Colonna) & Rg2 & ")"
                        MyXl.Application.Cells(Rg2 + 1, Colonna).Value = Stringa
                        Colonna = Colonna + 1

                        Stringa = "=sum(" & Lettera(Colonna) & (Rg1 + 1) & ":" & Lettera(Colonna) & Rg2 & ")"
                        MyXl.Application.Cells(Rg2 + 1, Colonna).Value = Stringa
                        Colonna = Colonna + 1

                        Stringa = "=sum(" & Lettera(Colonna) & (Rg1 + 1) & ":" & Lettera(Colonna) & Rg2 & ")"
                        MyXl.Application.Cells(Rg2 + 1, Colonna).Value = Stringa


                        ' The subtotal row is recorded so the grand total can add it; each group
                        ' adds one entry.
                        z2 = z2 + 1
                        ArrayRigheTotaliMastri(z2) = Rg2 + 1
                    End If

                    ' Riga is the last detail row, so +1 is the subtotal row and +2 puts the new
                    ' liv1 header directly below it.
                    Riga = Riga + 2
                    For i = 1 To 16

                        MyXl.Application.Cells(Riga, i).Select()
                        MyXl.Application.Cells(Riga, i).Font.Bold = True
                    Next

                    MyXl.Application.Cells(Riga, 1).Select()
                    MyXl.Application.Cells(Riga, 1).Value = rrcd1.Fields("liv1").Value
                    MyXl.Application.Cells(Riga, 2).Value = rrcd1.Fields("desliv1").Value

                    ' Rg2 = Rg1 + 1 makes the next liv2 test see Rg2 <> Riga and skip a subtotal.
                    ' Only a liv2 header is written next, because memoria_SConto still holds the
                    ' old liv2.
                    Rg1 = Riga
                    Rg2 = Rg1 + 1


                    ' Only the liv1 memory is updated, so the same record goes on to the liv2
                    ' branch and gets its own header.
                    memoria_Conto = !liv1

                    If IsNt(ImportoRiga(rrcd1)) Then
                        .MoveNext()
                    End If

                    GoTo Ricomincia

                ElseIf (Not IsNt(memoria_SConto) And memoria_SConto <> !liv2) Or .EOF Then

                    ' Subtotal only when the open group has detail rows and Rg2 sits on the
                    ' current row. After a liv1 header Rg2 is Riga + 1, so none is written there.
                    If Rg1 <> Rg2 And Rg2 = Riga Then
                        For i = 3 To 19
                            Stringa = "=sum(" & Lettera(i) & (Rg1 + 1) & ":" & Lettera(i) & Rg2 & ")"
                            MyXl.Application.Cells(Rg2 + 1, i).Value = Stringa
                        Next
                        z2 = z2 + 1
                        ArrayRigheTotaliMastri(z2) = Rg2 + 1
                    End If

                    ' Skipping two rows leaves the subtotal row, or a blank row, between groups.
                    Riga = Riga + 2


                    For i = 1 To 16

                        MyXl.Application.Cells(Riga, i).Select()
                        MyXl.Application.Cells(Riga, i).Font.Bold = True
                    Next

                    MyXl.Application.Cells(Riga, 1).Select()
                    MyXl.Application.Cells(Riga, 1).Value = !liv2
                    MyXl.Application.Cells(Riga, 2).Value = !desliv2
                    ' Same pairing as after the liv1 header: Rg2 = Rg1 + 1 until the first detail
                    ' line moves it to Riga.
                    Rg1 = Riga
                    Rg2 = Rg1 + 1


                    memoria_SConto = !liv2

                    ' As in the other header branches, the record is reused as a detail line
                    ' unless IsNt holds for ImportoRiga.
                    If IsNt(ImportoRiga(rrcd1)) Then
                        .MoveNext()
                    End If

                    GoTo Ricomincia

                End If

                ' Detail line: each one advances Riga and extends the open group by moving Rg2
                ' onto it.
                Riga = Riga + 1
                Rg2 = Riga

                Dim xColonna As Integer = 1

                MyXl.Application.Cells(Riga, xColonna).Select()
                MyXl.Application.Cells(Riga, xColonna).Value = !liv3

                xColonna = xColonna + 1
                MyXl.Application.Cells(Riga, xColonna).Select()
                MyXl.Application.Cells(Riga, xColonna).Value = !desliv3

                ' Amounts are written only for records whose liv2 does not end in ".0": liv2 "4.1"
                ' gets columns 3 to 19 filled, while "4.0" gets only the code and description.
                If Right(!liv2, 2) <> ".0" Then

                    ' The seventeen fields fill columns 3 to 19 in order, the same columns the SUM
                    ' formulas cover.
                    xColonna = xColonna + 1
                    MyXl.Application.Cells(Riga, xColonna).Select()
                    MyXl.Application.Cells(Riga, xColonna).Value = !BudgetTotale

                    xColonna = xColonna + 1
                    MyXl.Application.Cells(Riga, xColonna).Select()
                    MyXl.Application.Cells(Riga, xColonna).Value = !Variazioni

                    xColonna = xColonna + 1
                    MyXl.Application.Cells(Riga, xColonna).Select()
                    MyXl.Application.Cells(Riga, xColonna).Value = !Compensazioni

                    xColonna = xColonna + 1
                    MyXl.Application.Cells(Riga, xColonna).Select()
                    MyXl.Application.Cells(Riga, xColonna).Value = !CostoTotale

                    xColonna = xColonna + 1
                    MyXl.Application.Cells(Riga, xColonna).Select()
                    MyXl.Application.Cells(Riga, xColonna).Value = !CostoTotaleCash

                    xColonna = xColonna + 1
                    MyXl.Application.Cells(Riga, xColonna).Select()
                    MyXl.Application.Cells(Riga, xColonna).Value = !CostoMae

                    xColonna = xColonna + 1
                    MyXl.Application.Cells(Riga, xColonna).Select()
                    MyXl.Application.Cells(Riga, xColonna).Value = !OngMonetario

                    xColonna = xColonna + 1
                    MyXl.Application.Cells(Riga, xColonna).Select()
                    MyXl.Application.Cells(Riga, xColonna).Value = !OngValorizzato

                    xColonna = xColonna + 1
                    MyXl.Application.Cells(Riga, xColonna).Select()
                    MyXl.Application.Cells(Riga, xColonna).Value = !Terzi

                    xColonna = xColonna + 1
                    MyXl.Application.Cells(Riga, xColonna).Select()
                    MyXl.Application.Cells(Riga, xColonna).Value = !Altri

                    xColonna = xColonna + 1
                    MyXl.Application.Cells(Riga, xColonna).Select()
                    MyXl.Application.Cells(Riga, xColonna).Value = !ImportoAmmissibile

                    xColonna = xColonna + 1
                    MyXl.Application.Cells(Riga, xColonna).Select()
                    MyXl.Application.Cells(Riga, xColonna).Value = !ImportoNonAmmissibile

                    xColonna = xColonna + 1
                    MyXl.Application.Cells(Riga, xColonna).Select()
                    MyXl.Application.Cells(Riga, xColonna).Value = !ResiduoAttivo

                    xColonna = xColonna + 1
                    MyXl.Application.Cells(Riga, xColonna).Select()
                    MyXl.Application.Cells(Riga, xColonna).Value = !ResiduoImpegnato1

                    xColonna = xColonna + 1
                    MyXl.Application.Cells(Riga, xColonna).Select()
                    MyXl.Application.Cells(Riga, xColonna).Value = !SpeseAnticipate

                    xColonna = xColonna + 1
                    MyXl.Application.Cells(Riga, xColonna).Select()
                    MyXl.Application.Cells(Riga, xColonna).Value = !CostoTotaleLoco

                    xColonna = xColonna + 1
                    MyXl.Application.Cells(Riga, xColonna).Select()
                    MyXl.Application.Cells(Riga, xColonna).Value = !CostoTotaleNonLoco

                End If
                ' Detail rows are the only path that always advances the cursor.
                .MoveNext()

            End With
        Loop

        ' Closes the last group, which no later liv1 or liv2 change could close inside the loop.
        If Rg1 <> Rg2 Then

            Dim Colonna As Integer = 3

            Stringa = "=sum(" & Lettera(Colonna) & (Rg1 + 1) & ":" & Lettera(Colonna) & Rg2 & ")"
            MyXl.Application.Cells(Rg2 + 1, Colonna).Value = Stringa
            Colonna = Colonna + 1

            Stringa = "=sum(" & Lettera(Colonna) & (Rg1 + 1) & ":" & Lettera(Colonna) & Rg2 & ")"
            MyXl.Application.Cells(Rg2 + 1, Colonna).Value = Stringa
            Colonna = Colonna + 1

            Stringa = "=sum(" & Lettera(Colonna) & (Rg1 + 1) & ":" & Lettera(Colonna) & Rg2 & ")"
            MyXl.Application.Cells(Rg2 + 1, Colonna).Value = Stringa
            Colonna = Colonna + 1

            Stringa = "=sum(" & Lettera(Colonna) & (Rg1 + 1) & ":" & Lettera(Colonna) & Rg2 & ")"
            MyXl.Application.Cells(Rg2 + 1, Colonna).Value = Stringa
            Colonna = Colonna + 1

            Stringa = "=sum(" & Lettera(Colonna) & (Rg1 + 1) & ":" & Lettera(Colonna) & Rg2 & ")"
            MyXl.Application.Cells(Rg2 + 1, Colonna).Value = Stringa
            Colonna = Colonna + 1

            Stringa = "=sum(" & Lettera(Colonna) & (Rg1 + 1) & ":" & Lettera(Colonna) & Rg2 & ")"
            MyXl.Application.Cells(Rg2 + 1, Colonna).Value = Stringa
            Colonna = Colonna + 1

            Stringa = "=sum(" & Lettera(Colonna) & (Rg1 + 1) & ":" & Lettera(Colonna) & Rg2 & ")"
            MyXl.Application.Cells(Rg2 + 1, Colonna).Value = Stringa
            Colonna = Colonna + 1

            Stringa = "=sum(" & Lettera(Colonna) & (Rg1 + 1) & ":" & Lettera(Colonna) & Rg2 & ")"
            MyXl.Application.Cells(Rg2 + 1, Colonna).Value = Stringa
            Colonna = Colonna + 1

            Stringa = "=sum(" & Lettera(Colonna) & (Rg1 + 1) & ":" & Lettera(Colonna) & Rg2 & ")"
            MyXl.Application.Cells(Rg2 + 1, Colonna).Value = Stringa
            Colonna = Colonna + 1

            Stringa = "=sum(" & Lettera(Colonna) & (Rg1 + 1) & ":" & Lettera(Colonna) & Rg2 & ")"
            MyXl.Application.Cells(Rg2 + 1, Colonna).Value = Stringa
            Colonna = Colonna + 1

            Stringa = "=sum(" & Lettera(Colonna) & (Rg1 + 1) & ":" & Lettera(Colonna) & Rg2 & ")"
            MyXl.Application.Cells(Rg2 + 1, Colonna).Value = Stringa
            Colonna = Colonna + 1

            Stringa = "=sum(" & Lettera(Colonna) & (Rg1 + 1) & ":" & Lettera(Colonna) & Rg2 & ")"
            MyXl.Application.Cells(Rg2 + 1, Colonna).Value = Stringa
            Colonna = Colonna + 1

            Stringa = "=sum(" & Lettera(Colonna) & (Rg1 + 1) & ":" & Lettera(Colonna) & Rg2 & ")"
            MyXl.Application.Cells(Rg2 + 1, Colonna).Value = Stringa
            Colonna = Colonna + 1

            Stringa = "=sum(" & Lettera(Colonna) & (Rg1 + 1) & ":" & Lettera(Colonna) & Rg2 & ")"
            MyXl.Application.Cells(Rg2 + 1, Colonna).Value = Stringa
            Colonna = Colonna + 1

            Stringa = "=sum(" & Lettera(Colonna) & (Rg1 + 1) & ":" & Lettera(Colonna) & Rg2 & ")"
            MyXl.Application.Cells(Rg2 + 1, Colonna).Value = Stringa
            Colonna = Colonna + 1

            Stringa = "=sum(" & Lettera(Colonna) & (Rg1 + 1) & ":" & Lettera(Colonna) & Rg2 & ")"
            MyXl.Application.Cells(Rg2 + 1, Colonna).Value = Stringa
            Colonna = Colonna + 1

            Stringa = "=sum(" & Lettera(Colonna) & (Rg1 + 1) & ":" & Lettera(Colonna) & Rg2 & ")"
            MyXl.Application.Cells(Rg2 + 1, Colonna).Value = Stringa


            ' Stored like the in-loop subtotals so the grand total includes the last group.
            z2 = z2 + 1
            ArrayRigheTotaliMastri(z2) = Rg2 + 1

            For i = 1 To 16

                MyXl.Application.Cells(Rg2 + 1, i).Select()
                MyXl.Application.Cells(Rg2 + 1, i).Font.Bold = True
            Next
        End If

        ' Riga is overwritten below when a grand total is written.
        Riga = Riga + 2

        ' The grand total is written only when at least one subtotal row was recorded.
        If z2 > -1 Then

            Dim Colonna As Integer = 3

            ' Builds one reference per subtotal row in column 3; subtotal rows 25 and 40 give "="
            ' followed by the column-3 text and 25, a "+", the same text and 40, and a trailing
            ' "+".
            Stringa = "="
            For z3 = 0 To z2
                Stringa = Stringa & Lettera(Colonna) & ArrayRigheTotaliMastri(z3) & "+"
            Next

            ' Drops the trailing "+" left by the loop.
            Stringa = Left(Stringa, Len(Stringa) - 1)
            MyXl.Application.Cells(Rg2 + 3, Colonna).Value = Stringa
            Colonna = Colonna + 1

            ' Replace swaps every occurrence of the previous column text for the next one, so the
            ' same list of subtotal rows is reused for each of columns 4 to 19.
            Stringa = Replace(Stringa, Lettera(Colonna - 1), Lettera(Colonna), 1)
            MyXl.Application.Cells(Rg2 + 3, Colonna).Value = Stringa
            Colonna = Colonna + 1

            Stringa = Replace(Stringa, Lettera(Colonna - 1), Lettera(Colonna), 1)
            MyXl.Application.Cells(Rg2 + 3, Colonna).Value = Stringa
            Colonna = Colonna + 1

            Stringa = Replace(Stringa, Lettera(Colonna - 1), Lettera(Colonna), 1)
            MyXl.Application.Cells(Rg2 + 3, Colonna).Value = Stringa
            Colonna = Colonna + 1

            Stringa = Replace(Stringa, Lettera(Colonna - 1), Lettera(Colonna), 1)
            MyXl.Application.Cells(Rg2 + 3, Colonna).Value = Stringa
            Colonna = Colonna + 1

            Stringa = Replace(Stringa, Lettera(Colonna - 1), Lettera(Colonna), 1)
            MyXl.Application.Cells(Rg2 + 3, Colonna).Value = Stringa
            Colonna = Colonna + 1

            Stringa = Replace(Stringa, Lettera(Colonna - 1), Lettera(Colonna), 1)
            MyXl.Application.Cells(Rg2 + 3, Colonna).Value = Stringa
            Colonna = Colonna + 1

            Stringa = Replace(Stringa, Lettera(Colonna - 1), Lettera(Colonna), 1)
            MyXl.Application.Cells(Rg2 + 3, Colonna).Value = Stringa
            Colonna = Colonna + 1

            Stringa = Replace(Stringa, Lettera(Colonna - 1), Lettera(Colonna), 1)
            MyXl.Application.Cells(Rg2 + 3, Colonna).Value = Stringa
            Colonna = Colonna + 1

            Stringa = Replace(Stringa, Lettera(Colonna - 1), Lettera(Colonna), 1)
            MyXl.Application.Cells(Rg2 + 3, Colonna).Value = Stringa
            Colonna = Colonna + 1

            Stringa = Replace(Stringa, Lettera(Colonna - 1), Lettera(Colonna), 1)
            MyXl.Application.Cells(Rg2 + 3, Colonna).Value = Stringa
            Colonna = Colonna + 1

            Stringa = Replace(Stringa, Lettera(Colonna - 1), Lettera(Colonna), 1)
            MyXl.Application.Cells(Rg2 + 3, Colonna).Value = Stringa
            Colonna = Colonna + 1

            Stringa = Replace(Stringa, Lettera(Colonna - 1), Lettera(Colonna), 1)
            MyXl.Application.Cells(Rg2 + 3, Colonna).Value = Stringa
            Colonna = Colonna + 1

            Stringa = Replace(Stringa, Lettera(Colonna - 1), Lettera(Colonna), 1)
            MyXl.Application.Cells(Rg2 + 3, Colonna).Value = Stringa
            Colonna = Colonna + 1

            Stringa = Replace(Stringa, Lettera(Colonna - 1), Lettera(Colonna), 1)
            MyXl.Application.Cells(Rg2 + 3, Colonna).Value = Stringa
            Colonna = Colonna + 1

            Stringa = Replace(Stringa, Lettera(Colonna - 1), Lettera(Colonna), 1)
            MyXl.Application.Cells(Rg2 + 3, Colonna).Value = Stringa
            Colonna = Colonna + 1

            Stringa = Replace(Stringa, Lettera(Colonna - 1), Lettera(Colonna), 1)
            MyXl.Application.Cells(Rg2 + 3, Colonna).Value = Stringa

            ' The grand total sits at Rg2 + 3, one blank row below the last subtotal at Rg2 + 1.
            Riga = Rg2 + 3

            For i = 1 To 16

                MyXl.Application.Cells(Riga, i).Select()
                MyXl.Application.Cells(Riga, i).Font.Bold = True
            Next
        End If

        ' The loop left the cursor at EOF; the heading cells read the first record.
        With rrcd1
            .MoveFirst() 'sposto primo record
        End With

        Riga = 2
        Dim Colonna1 As Integer = 3

        MyXl.Application.Cells(Riga, Colonna1).Select()
        ' The project number and title both come from idprogetto of the first record, so all
        ' records are taken to belong to one project.
        MyXl.Application.Cells(Riga, Colonna1).Value = F_NumeroProgetto(rrcd1.Fields("idprogetto").Value)

        Riga = 3
        Colonna1 = 3

        MyXl.Application.Cells(Riga, Colonna1).Select()
        MyXl.Application.Cells(Riga, Colonna1).Value = F_TitoloProgetto(rrcd1.Fields("idprogetto").Value)

        Riga = 4
        Colonna1 = 3

        MyXl.Application.Cells(Riga, Colonna1).Select()
        MyXl.Application.Cells(Riga, Colonna1).Value = Nome_Azienda

        Riga = 6
        Colonna1 = 3

        MyXl.Application.Cells(Riga, Colonna1).Select()
        ' The reporting year goes in row 6, followed by the date range in row 7.
        MyXl.Application.Cells(Riga, Colonna1).Value = rrcd1.Fields("Interim").Value & "° Annualità "

        Riga = 7
        Colonna1 = 3

        MyXl.Application.Cells(Riga, Colonna1).Select()
        ' Only "IT" gets the Italian wording; any other language code gets English.
        Select Case Id_LinguaClient
            Case "IT"
                MyXl.Application.Cells(Riga, Colonna1).Value = "Annualità dal " & rrcd1.Fields("DataInizio").Value & " al " & rrcd1.Fields("DataFine").Value
            Case Else
                MyXl.Application.Cells(Riga, Colonna1).Value = "Period between " & rrcd1.Fields("DataInizio").Value & " and " & rrcd1.Fields("DataFine").Value
        End Select

        'somma introiti
        Dim rs As New ADODB.Recordset
        With rs
            ' Income per DataReport for the project of the first record, limited to accounts in
            ' the income group.
            sql = " select"
            sql = sql & vbCrLf & " DataReport,"
            ' The test is case-insensitive because the name is lowercased before the Like pattern.
            ' On a match only Europrelievi is summed; otherwise eurodepositi is subtracted.
            If LCase(Nome_Azienda) Like "*evdarex*" Then
                sql = sql & vbCrLf & "  cast(sum(Europrelievi)  AS decimal(18, 2)) as Introiti"
            Else
                sql = sql & vbCrLf & "  cast(sum(Europrelievi  - eurodepositi)  AS decimal(18, 2)) as Introiti"
            End If
            sql = sql & vbCrLf & " from partitadoppia"
            sql = sql & vbCrLf & "   inner join conti c on c.idconto = partitadoppia.idconto"
            sql = sql & vbCrLf & " where "
            ' CLng forces the project id to a whole number before it goes into the SQL text.
            sql = sql & vbCrLf & " idprogettorendiconto = " & CLng(rrcd1.Fields("idprogetto").Value)
            sql = sql & vbCrLf & " and"
            sql = sql & vbCrLf & " idgruppo = " & Id_GruppoIntroiti()
            ' On a match, a row counts only if another leg of the same transaction, matched on
            ' numerotransazione and idsede, meets the condition from StringaFinCash.
            If LCase(Nome_Azienda) Like "*evdarex*" Then
                sql = sql & vbCrLf & " and ( EXISTS"
                sql = sql & vbCrLf & " (SELECT  B.IdConto FROM  Partitadoppia AS B"
                sql = sql & vbCrLf & "   inner join conti c on c.idconto = B.idconto"
                sql = sql & vbCrLf & "  WHERE"
                sql = sql & vbCrLf & " (B.numerotransazione = partitadoppia.numerotransazione"
                sql = sql & vbCrLf & " and B.idsede = partitadoppia.idsede)"
                sql = sql & vbCrLf & " and "
                sql = sql & StringaFinCash()
                sql = sql & vbCrLf & ")) "
            End If
            ' Rows are left out when any leg of the same transaction, matched on numerotransazione
            ' and idsede, uses one of the opening or closing accounts.
            sql = sql & vbCrLf & " and (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " (B.numerotransazione = partitadoppia.numerotransazione"
            sql = sql & vbCrLf & " and B.idsede = partitadoppia.idsede)"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
            sql = sql & vbCrLf & "))) "
            On Error Resume Next
            sql = sql & vbCrLf & " group by DataReport"
            sql = sql & vbCrLf & " order by DataReport"

            ' From here any error resumes at the next statement through the handler below.
            On Error GoTo Errore_Procedura2

            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' Riga is raised before each write, so the first date lands in row 2.
            Riga = 1

            ' If the Open call failed and was skipped, State is not open and no rows are written.
            Do While .State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not .EOF
                Riga = Riga + 1
                MyXl.Application.Cells(Riga, 15).Select()
                MyXl.Application.Cells(Riga, 15).Value = .Fields("DataReport").Value
                MyXl.Application.Cells(Riga, 17).Select()
                MyXl.Application.Cells(Riga, 17).Value = .Fields("Introiti").Value

                .MoveNext()
            Loop
            .Close()

        End With
        ' Exits before the handler label, so Resume Next runs only after an error.
        Exit Sub

' Every error in the query part continues with the statement after the failing one.
Errore_Procedura2:
        Resume Next

    End Sub
End Module
