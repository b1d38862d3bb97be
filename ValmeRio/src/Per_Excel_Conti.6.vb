' Fills an Excel sheet through MyXl from the recordset rrcd1, which the code reads as rows grouped
' by a three-level account code (liv1, liv2, liv3). In one pass over the records it writes bold
' account and sub-account headings and one detail row per liv3 code, with seventeen amounts in
' columns 3 to 19. After each sub-account it writes a row of =sum formulas over that group's
' detail rows, and it records those subtotal rows in ArrayRigheTotaliMastri so one grand-total row
' can add them. It then rewinds to write a project header in column 3 of rows 2 to 7. Last, it
' queries partitadoppia for income per DataReport and lists it from row 2 in columns 15 and 17.
' The state moves between steps through module-level variables such as Riga, z2 and the memoria_
' markers, so the order of the branches inside the loop matters.
Partial Module Per_Excel_Conti

    ''' <summary>
    ''' Records sharing liv1, and within it liv2, must be contiguous in rrcd1, because a heading and
    ''' a subtotal are written each time either code differs from the group currently open; a code
    ''' that reappears later gets a second heading.
    ''' </summary>
    Sub CaricaMaeOtto()
Dim Colonna As Integer

        ' An empty recordset leaves the sheet untouched: no header, body or income rows are
        ' written.
        If rrcd1.EOF Or rrcd1.BOF Then Exit Sub

        ' z2 starts at -1 because it is incremented before each store into ArrayRigheTotaliMastri,
        ' so the first subtotal row lands at index 0, and z2 > -1 after the loop means at least
        ' one subtotal was recorded.
        z1 = 0
        z2 = -1
        z3 = 0
        N = 0

        i = 0
        Riga = 0
        

        ' The body starts at row 13, below the header rows 2 to 7 that are filled after the loop.
        Riga = 13
        ' Both module-level row arrays are cleared at indices 0 to 500 before a new sheet is
        ' built.
        For i = 0 To 500
            ArrayRigheTotaliConti(i) = 0
        Next i
        For i = 0 To 500
            ArrayRigheTotaliMastri(i) = 0
        Next i

        ' These markers hold the liv1 and liv2 codes of the group currently open on the sheet; the
        ' first branch below runs while IsNt reports memoria_Conto.
        memoria_Conto = ""
        memoria_SConto = ""

        ' Riga1Somma is the heading row of the open group and Riga2Somma its last row. Subtotals
        ' sum rows Riga1Somma+1 through Riga2Somma and go on row Riga2Somma+1, and equal values
        ' mean there is nothing to total.
        Dim Riga1Somma As Integer = 0
        Dim Riga2Somma As Integer = 0
        ' From here on, each runtime error (a failing Excel call, a missing field) is skipped and
        ' execution goes on with the next statement, so a failed cell write leaves that cell as it
        ' was instead of stopping the export.
        On Error Resume Next

        ' Each pass either writes a heading or writes a detail row. Heading passes move to the
        ' next record only when IsNt reports the record's ImportoRiga, so a record that opens a
        ' group is normally read again on the next pass and written as a detail row.
        Do While rrcd1.EOF = False
            With rrcd1

                If .EOF Then Exit Do

                ' Taken for the first record: with Riga at 13, the liv1 heading lands on row 13
                ' and the liv2 heading on row 14.
                If IsNt(memoria_Conto) Then

                    'PROCEDURA PER IL CAMBIO CONTO
                    memoria_Conto = rrcd1.Fields("liv1").Value

                 
                    ' Columns 1 to 19 span the code, the description and the seventeen amount
                    ' columns.
                    For i = 1 To 19
                        MyXl.Application.Cells(Riga, i).Select()
                        MyXl.Application.Cells(Riga, i).Font.Bold = True

                    Next i
                    MyXl.Application.Cells(Riga, 1).Select()
                    MyXl.Application.Cells(Riga, 1).Value = rrcd1.Fields("liv1").Value
                    MyXl.Application.Cells(Riga, 2).Value = rrcd1.Fields("desliv1").Value

                    Riga1Somma = Riga
                    Riga2Somma = Riga

                    memoria_Conto = rrcd1.Fields("liv1").Value
                    memoria_SConto = rrcd1.Fields("liv2").Value

                    MyXl.Application.Cells(Riga, 1).Select()

                    ' Riga is advanced, so the liv2 code and description go on the row below the
                    ' liv1 ones.
                    Riga = Riga + 1
                    MyXl.Application.Cells(Riga, 1).Value = rrcd1.Fields("liv2").Value
                    MyXl.Application.Cells(Riga, 2).Value = rrcd1.Fields("desliv2").Value


                    ' This heading and each account heading set Riga1Somma and Riga2Somma to the
                    ' same row. Sub-account headings set Riga2Somma one row below, so their closing
                    ' subtotal is written even when no detail row followed.
                    Riga1Somma = Riga
                    Riga2Somma = Riga

                    memoria_SConto = rrcd1.Fields("liv2").Value
                    ' When the record is kept, the next pass finds both markers equal to its codes
                    ' and falls through to the detail branch.
                    If IsNt(ImportoRiga(rrcd1)) Then rrcd1.MoveNext()

                ElseIf Not IsNt(memoria_Conto) And memoria_Conto <> rrcd1.Fields("liv1").Value _
                    Or rrcd1.EOF Then
                    'inserisce il totale del mastro
                    For i = 1 To 19
                        ' Account change: this branch first closes the open sub-account by writing
                        ' its subtotal row, then starts the new liv1 heading two rows below.
                        ' memoria_SConto is left unchanged, so the next pass normally takes the
                        ' sub-account branch to write the new liv2 heading.
                        MyXl.Application.Cells(Riga2Somma + 1, i).Select()
                        MyXl.Application.Cells(Riga2Somma + 1, i).Font.Bold = True
                    Next i

                    ' Each repeated block below writes into row Riga2Somma+1 a formula that sums
                    ' its column from Riga1Somma+1 to Riga2Somma, for columns 3 to 19. Example: a
                    ' heading on row 20 and detail rows 21 to 23 give, in column 3 of row 24,
                    ' =sum( then Lettera(3) and 21, a colon, Lettera(3) and 23, then ).
                    If Riga1Somma <> Riga2Somma Then

                        Colonna = 3
                        ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
                        MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

                        Colonna = Colonna + 1
                        ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
                        MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

                        Colonna = Colonna + 1
                        ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
                        MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

                        Colonna = Colonna + 1
                        ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
                        MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

                        Colonna = Colonna + 1
                        ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
                        MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

                        Colonna = Colonna + 1
                        ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
                        MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

                        Colonna = Colonna + 1
                        ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
                        MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

                        Colonna = Colonna + 1
                        ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
                        MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

                        Colonna = Colonna + 1
                        ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
                        MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

                        Colonna = Colonna + 1
                        ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
                        MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

                        Colonna = Colonna + 1
                        ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
                        MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

                        Colonna = Colonna + 1
                        ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
                        MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

                        Colonna = Colonna + 1
                        ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
                        MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

                        Colonna = Colonna + 1
                        ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
                        MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

                        Colonna = Colonna + 1
                        ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
                        MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

                        Colonna = Colonna + 1
                        ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
                        MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

                        Colonna = Colonna + 1
                        ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
                        MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa


                        ' The subtotal row is recorded so the grand-total formula after the loop
                        ' can add it.
                        z2 = z2 + 1
                        ArrayRigheTotaliMastri(z2) = Riga2Somma + 1

                    End If

                    ' Moving two rows down leaves the subtotal row, Riga2Somma+1, between the last
                    ' detail row and the new heading.
                    Riga = Riga + 2

                    For i = 1 To 16
                        MyXl.Application.Cells(Riga, i).Select()
                        MyXl.Application.Cells(Riga, i).Font.Bold = True

                    Next i
                    MyXl.Application.Cells(Riga, 1).Select()

                    MyXl.Application.Cells(Riga, 1).Value = rrcd1.Fields("liv1").Value
                    MyXl.Application.Cells(Riga, 2).Value = rrcd1.Fields("desliv1").Value


                    ' Both are set to the liv1 heading row, so closing this account before any
                    ' sub-account heading writes no formulas and records nothing.
                    Riga1Somma = Riga
                    Riga2Somma = Riga

                    memoria_Conto = rrcd1.Fields("liv1").Value

                    If IsNt(ImportoRiga(rrcd1)) Then rrcd1.MoveNext()

                ElseIf Not IsNt(memoria_SConto) And memoria_SConto <> rrcd1.Fields("liv2").Value _
                     Or rrcd1.EOF Then
                    'PROCEDURA PER IL CAMBIO DEL SOTTOCONTO DI PRIMO LIVELLO

                    For i = 1 To 19
                        ' Sub-account change inside the same account: this branch closes the open
                        ' group the same way as the account-change branch, then writes the new
                        ' liv2 heading.
                        MyXl.Application.Cells(Riga2Somma + 1, i).Select()
                        MyXl.Application.Cells(Riga2Somma + 1, i).Font.Bold = True
                    Next i

                    ' Right after an account heading, Riga1Somma equals Riga2Somma, so the first
                    ' sub-account of each account adds no formula here and nothing to
                    ' ArrayRigheTotaliMastri.
                    If Riga1Somma <> Riga2Somma Then
                        Colonna = 3
                        ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
                        MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

                        Colonna = Colonna + 1
                        ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
                        MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

                        Colonna = Colonna + 1
                        ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
                        MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

                        Colonna = Colonna + 1
                        ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
                        MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

                        Colonna = Colonna + 1
                        ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
                        MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

                        Colonna = Colonna + 1
                        ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
                        MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

                        Colonna = Colonna + 1
                        ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
                        MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

                        Colonna = Colonna + 1
                        ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
                        MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

                        Colonna = Colonna + 1
                        ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
                        MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

                        Colonna = Colonna + 1
                        ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
                        MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

                        Colonna = Colonna + 1
                        ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
                        MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

                        Colonna = Colonna + 1
                        ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
                        MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

                        Colonna = Colonna + 1
                        ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
                        MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

                        Colonna = Colonna + 1
                        ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
                        MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

                        Colonna = Colonna + 1
                        ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
                        MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

                        Colonna = Colonna + 1
                        ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
                        MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

                        Colonna = Colonna + 1
                        ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
                        MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

                        z2 = z2 + 1
                        ArrayRigheTotaliMastri(z2) = Riga2Somma + 1
                    End If

                    ' This uses the same spacing as the account branch: the new liv2 heading comes
                    ' two rows below the last detail row, with the subtotal row between them.
                    Riga = Riga + 2

                    For i = 1 To 16
                        MyXl.Application.Cells(Riga, i).Select()
                        MyXl.Application.Cells(Riga, i).Font.Bold = True

                    Next i
                    MyXl.Application.Cells(Riga, 1).Select()

                    MyXl.Application.Cells(Riga, 1).Value = rrcd1.Fields("liv2").Value
                    MyXl.Application.Cells(Riga, 2).Value = rrcd1.Fields("desliv2").Value


                    ' Example: a heading on row 30 gives Riga1Somma 30 and Riga2Somma 31. Two
                    ' detail rows then move Riga2Somma to 32, so the subtotal sums rows 31 to 32
                    ' and sits on row 33.
                    Riga1Somma = Riga
                    Riga2Somma = Riga + 1
                    memoria_SConto = rrcd1.Fields("liv2").Value
                    If IsNt(ImportoRiga(rrcd1)) Then rrcd1.MoveNext()

                Else
                    'PROCEDURA PER IL CAMBIO DEL SOTTOCONTO DI SECONDO LIVELLO
                    Riga = Riga + 1
                    ' Detail branch: each record goes on the next row, and Riga2Somma follows it,
                    ' so the open subtotal range always ends at the latest detail row.
                    Riga2Somma = Riga

                    Colonna = 1
                    MyXl.Application.Cells(Riga, Colonna).Select()
                    MyXl.Application.Cells(Riga, Colonna).Value = .Fields("liv3").Value

                    Colonna = Colonna + 1
                    MyXl.Application.Cells(Riga, Colonna).Select()
                    MyXl.Application.Cells(Riga, Colonna).Value = .Fields("desliv3").Value
                    ' Codes ending in .0 get only their code and description. Their row still lies
                    ' inside the subtotal range, with empty amount cells.
                    If Right(rrcd1.Fields("liv3").Value, 2) <> ".0" Then


                        ' The seventeen amount fields fill columns 3 to 19 in a fixed order that
                        ' must line up with the 3-to-19 range of the subtotal and grand-total
                        ' formulas.
                        Colonna = Colonna + 1
                        MyXl.Application.Cells(Riga, Colonna).Select()
                        MyXl.Application.Cells(Riga, Colonna).Value = .Fields("BudgetTotale").Value

                        Colonna = Colonna + 1
                        MyXl.Application.Cells(Riga, Colonna).Select()
                        MyXl.Application.Cells(Riga, Colonna).Value = .Fields("Variazioni").Value

                        Colonna = Colonna + 1
                        MyXl.Application.Cells(Riga, Colonna).Select()
                        MyXl.Application.Cells(Riga, Colonna).Value = .Fields("Compensazioni").Value


                        Colonna = Colonna + 1
                        MyXl.Application.Cells(Riga, Colonna).Select()
                        MyXl.Application.Cells(Riga, Colonna).Value = .Fields("CostoTotale").Value

                        Colonna = Colonna + 1
                        MyXl.Application.Cells(Riga, Colonna).Select()
                        MyXl.Application.Cells(Riga, Colonna).Value = .Fields("CostoTotaleCash").Value

                        Colonna = Colonna + 1
                        MyXl.Application.Cells(Riga, Colonna).Select()
                        MyXl.Application.Cells(Riga, Colonna).Value = .Fields("CostoMae").Value

                        Colonna = Colonna + 1
                        MyXl.Application.Cells(Riga, Colonna).Select()
                        MyXl.Application.Cells(Riga, Colonna).Value = .Fields("OngMonetario").Value

                        Colonna = Colonna + 1
                        MyXl.Application.Cells(Riga, Colonna).Select()
                        MyXl.Application.Cells(Riga, Colonna).Value = .Fields("OngValorizzato").Value

                        Colonna = Colonna + 1
                        MyXl.Application.Cells(Riga, Colonna).Select()
                        MyXl.Application.Cells(Riga, Colonna).Value = .Fields("Terzi").Value

                        Colonna = Colonna + 1
                        MyXl.Application.Cells(Riga, Colonna).Select()
                        MyXl.Application.Cells(Riga, Colonna).Value = .Fields("Altri").Value

                        Colonna = Colonna + 1
                        MyXl.Application.Cells(Riga, Colonna).Select()
                        MyXl.Application.Cells(Riga, Colonna).Value = .Fields("ImportoAmmissibile").Value

                        Colonna = Colonna + 1
                        MyXl.Application.Cells(Riga, Colonna).Select()
                        MyXl.Application.Cells(Riga, Colonna).Value = .Fields("ImportoNonAmmissibile").Value

                        Colonna = Colonna + 1
                        MyXl.Application.Cells(Riga, Colonna).Select()
                        MyXl.Application.Cells(Riga, Colonna).Value = .Fields("ResiduoAttivo").Value

                        Colonna = Colonna + 1
                        MyXl.Application.Cells(Riga, Colonna).Select()
                        MyXl.Application.Cells(Riga, Colonna).Value = .Fields("ResiduoImpegnato1").Value

                        Colonna = Colonna + 1
                        MyXl.Application.Cells(Riga, Colonna).Select()
                        MyXl.Application.Cells(Riga, Colonna).Value = .Fields("SpeseAnticipate").Value

                        Colonna = Colonna + 1
                        MyXl.Application.Cells(Riga, Colonna).Select()
                        MyXl.Application.Cells(Riga, Colonna).Value = .Fields("CostoTotaleLoco").Value


                        Colonna = Colonna + 1
                        MyXl.Application.Cells(Riga, Colonna).Select()
                        MyXl.Application.Cells(Riga, Colonna).Value = .Fields("CostoTotaleNonLoco").Value
                    End If
                    ' This is the only unconditional MoveNext in the loop; heading passes leave
                    ' their record for this branch, which is what moves the loop toward EOF.
                    .MoveNext()
                End If

            End With
        Loop
        ' Closes the last group after the records run out, since no further record can trigger a
        ' change branch.
        If Riga1Somma <> Riga2Somma Then

            Colonna = 3
            ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
            MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

            Colonna = Colonna + 1
            ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
            MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

            Colonna = Colonna + 1
            ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
            MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

            Colonna = Colonna + 1
            ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
            MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

            Colonna = Colonna + 1
            ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
            MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

            Colonna = Colonna + 1
            ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
            MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

            Colonna = Colonna + 1
            ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
            MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

            Colonna = Colonna + 1
            ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
            MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

            Colonna = Colonna + 1
            ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
            MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

            Colonna = Colonna + 1
            ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
            MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

            Colonna = Colonna + 1
            ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
            MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

            Colonna = Colonna + 1
            ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
            MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

            Colonna = Colonna + 1
            ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
            MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

            Colonna = Colonna + 1
            ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
            MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

            Colonna = Colonna + 1
            ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
            MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

            Colonna = Colonna + 1
            ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
            MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

            Colonna = Colonna + 1
            ApriDbSede.Stringa = "=sum(" & Lettera(Colonna) & CStr(Riga1Somma + 1) & ":" & Lettera(Colonna) & CStr(Riga2Somma) & ")"
            MyXl.Application.Cells(Riga2Somma + 1, Colonna).Value = ApriDbSede.Stringa

            ' The final subtotal row is recorded as well, so the grand total includes it.
            z2 = z2 + 1
            ArrayRigheTotaliMastri(z2) = Riga2Somma + 1
            For i = 1 To 19
                MyXl.Application.Cells(Riga2Somma + 1, i).Select()
                MyXl.Application.Cells(Riga2Somma + 1, i).Font.Bold = True

            Next i
        End If

        ' This value is replaced below when a grand total is written.
        Riga = Riga + 2

        ' Grand total, two rows below the last subtotal row: a chain of additions over the
        ' recorded subtotal cells. Example: subtotals on rows 24 and 31 give = then Lettera(3) and
        ' 24, +, Lettera(3) and 31 in column 3.
        If z2 > -1 Then
            Colonna = 3
            ApriDbSede.Stringa = "="
            ' z3 walks indices 0 to z2, which are exactly the entries filled during this run.
            For z3 = 0 To z2
                ApriDbSede.Stringa = ApriDbSede.Stringa & Lettera(Colonna) & CStr(ArrayRigheTotaliMastri(z3)) & "+"

            Next z3
            ' Drops the trailing + left by the loop.
            ApriDbSede.Stringa = Left(ApriDbSede.Stringa, Len(ApriDbSede.Stringa) - 1)
            ' Riga2Somma+3 is two rows below the last subtotal row, Riga2Somma+1.
            MyXl.Application.Cells(Riga2Somma + 3, Colonna).Value = ApriDbSede.Stringa
            Colonna = Colonna + 1
            ' Each further column reuses the previous formula, replacing every occurrence of the
            ' previous column's Lettera text with the next one, up to column 19.
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, Lettera(Colonna - 1), Lettera(Colonna))
            MyXl.Application.Cells(Riga2Somma + 3, Colonna).Value = ApriDbSede.Stringa
            Colonna = Colonna + 1
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, Lettera(Colonna - 1), Lettera(Colonna))
            MyXl.Application.Cells(Riga2Somma + 3, Colonna).Value = ApriDbSede.Stringa
            Colonna = Colonna + 1
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, Lettera(Colonna - 1), Lettera(Colonna))
            MyXl.Application.Cells(Riga2Somma + 3, Colonna).Value = ApriDbSede.Stringa
            Colonna = Colonna + 1
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, Lettera(Colonna - 1), Lettera(Colonna))
            MyXl.Application.Cells(Riga2Somma + 3, Colonna).Value = ApriDbSede.Stringa
            Colonna = Colonna + 1
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, Lettera(Colonna - 1), Lettera(Colonna))
            MyXl.Application.Cells(Riga2Somma + 3, Colonna).Value = ApriDbSede.Stringa
            Colonna = Colonna + 1
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, Lettera(Colonna - 1), Lettera(Colonna))
            MyXl.Application.Cells(Riga2Somma + 3, Colonna).Value = ApriDbSede.Stringa
            Colonna = Colonna + 1
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, Lettera(Colonna - 1), Lettera(Colonna))
            MyXl.Application.Cells(Riga2Somma + 3, Colonna).Value = ApriDbSede.Stringa
            Colonna = Colonna + 1
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, Lettera(Colonna - 1), Lettera(Colonna))
            MyXl.Application.Cells(Riga2Somma + 3, Colonna).Value = ApriDbSede.Stringa
            Colonna = Colonna + 1
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, Lettera(Colonna - 1), Lettera(Colonna))
            MyXl.Application.Cells(Riga2Somma + 3, Colonna).Value = ApriDbSede.Stringa
            Colonna = Colonna + 1
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, Lettera(Colonna - 1), Lettera(Colonna))
            MyXl.Application.Cells(Riga2Somma + 3, Colonna).Value = ApriDbSede.Stringa
            Colonna = Colonna + 1
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, Lettera(Colonna - 1), Lettera(Colonna))
            MyXl.Application.Cells(Riga2Somma + 3, Colonna).Value = ApriDbSede.Stringa
            Colonna = Colonna + 1
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, Lettera(Colonna - 1), Lettera(Colonna))
            MyXl.Application.Cells(Riga2Somma + 3, Colonna).Value = ApriDbSede.Stringa
            Colonna = Colonna + 1
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, Lettera(Colonna - 1), Lettera(Colonna))
            MyXl.Application.Cells(Riga2Somma + 3, Colonna).Value = ApriDbSede.Stringa
            Colonna = Colonna + 1
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, Lettera(Colonna - 1), Lettera(Colonna))
            MyXl.Application.Cells(Riga2Somma + 3, Colonna).Value = ApriDbSede.Stringa
            Colonna = Colonna + 1
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, Lettera(Colonna - 1), Lettera(Colonna))
            MyXl.Application.Cells(Riga2Somma + 3, Colonna).Value = ApriDbSede.Stringa
            Colonna = Colonna + 1
            ApriDbSede.Stringa = Replace(ApriDbSede.Stringa, Lettera(Colonna - 1), Lettera(Colonna))
            MyXl.Application.Cells(Riga2Somma + 3, Colonna).Value = ApriDbSede.Stringa

            ' Riga ends on the grand-total row, which is then made bold.
            Riga = Riga2Somma + 3
            For i = 1 To 16
                MyXl.Application.Cells(Riga, i).Select()
                MyXl.Application.Cells(Riga, i).Font.Bold = True

            Next i
        End If
        With rrcd1
            ' Rewinds to the first record; the header takes the project, Interim and period values
            ' from that record alone.
            .MoveFirst()

            Riga = 2
            Colonna = 3

            MyXl.Application.Cells(Riga, Colonna).Select()
            MyXl.Application.Cells(Riga, Colonna).Value = F_NumeroProgetto(rrcd1.Fields("idprogetto").Value)
            Riga = 3
            Colonna = 3

            MyXl.Application.Cells(Riga, Colonna).Select()
            MyXl.Application.Cells(Riga, Colonna).Value = F_TitoloProgetto(rrcd1.Fields("idprogetto").Value)
            Riga = 4
            Colonna = 3

            MyXl.Application.Cells(Riga, Colonna).Select()
            MyXl.Application.Cells(Riga, Colonna).Value = Nome_Azienda
            Riga = 6
            Colonna = 3

            MyXl.Application.Cells(Riga, Colonna).Select()
            MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields("Interim").Value & _
            "° Annualità "

            Riga = 7
            Colonna = 3

            MyXl.Application.Cells(Riga, Colonna).Select()

            ' Only the client language IT gets the Italian period label; every other value gets
            ' the English one.
            Select Case Id_LinguaClient
                Case "IT"
                    MyXl.Application.Cells(Riga, Colonna).Value = "Annualità dal " & rrcd1.Fields("DataInizio").Value & _
                        " al " & rrcd1.Fields("DataFine").Value
                Case Else
                    MyXl.Application.Cells(Riga, Colonna).Value = "Period between " & rrcd1.Fields("DataInizio").Value & _
                        " and " & rrcd1.Fields("DataFine").Value


            End Select

        End With
        ' Second query: per DataReport, the income total of this project's entries in the
        ' Id_GruppoIntroiti group.
        Dim rr As New ADODB.Recordset
        With rr
            sql = " select"
            sql = sql & vbCrLf & " DataReport,"

            ' The income expression depends on Nome_Azienda. When its lowercase form matches the
            ' Like pattern here, only Europrelievi is summed; otherwise eurodepositi is
            ' subtracted. Either result is cast to decimal(18, 2).
            If LCase(Nome_Azienda) Like "*evdarex*" Then
                sql = sql & vbCrLf & _
                  "  cast(sum(Europrelievi)  AS decimal(18, 2)) as Introiti"
            Else
                sql = sql & vbCrLf & _
                  "  cast(sum(Europrelievi  - eurodepositi)  AS decimal(18, 2)) as Introiti"

            End If

            sql = sql & vbCrLf & " from partitadoppia"
            sql = sql & vbCrLf & " where "
            ' The project is matched against the first record's idprogetto, since the cursor was
            ' rewound above.
            sql = sql & vbCrLf & " idprogettorendiconto = " & rrcd1.Fields("idprogetto").Value
            sql = sql & vbCrLf & " and"
            sql = sql & vbCrLf & " idgruppo = " & Funzioni_leggi_conto_fornitori.Id_GruppoIntroiti
            ' For the same Nome_Azienda match, an entry counts only if its transaction also has a
            ' row whose account, joined to conti, meets the condition text in StringaFinCash. A
            ' transaction is identified by numerotransazione and idsede together.
            If LCase(Nome_Azienda) Like "*evdarex*" Then
                sql = sql & vbCrLf & " and ( EXISTS"
                sql = sql & vbCrLf & " (SELECT  B.IdConto FROM  Partitadoppia AS B"
                sql = sql & vbCrLf & "   inner join conti c on c.idconto = b.idconto"
                sql = sql & vbCrLf & "  WHERE"
                sql = sql & vbCrLf & " (B.numerotransazione = partitadoppia.numerotransazione"
                sql = sql & vbCrLf & " and B.idsede = partitadoppia.idsede)"
                sql = sql & vbCrLf & " and "
                sql = sql & Funzioni_leggi_conto_fornitori.StringaFinCash
                sql = sql & vbCrLf & ")) "

            End If
            ' Leaves out every entry whose transaction touches any of the accounts
            ' Id_contoApertura, Id_contoChiusuraE or Id_contoChiusuraP.
            sql = sql & vbCrLf & " and (NOT EXISTS"
            sql = sql & vbCrLf & " (SELECT  IdConto FROM  Partitadoppia AS B"
            sql = sql & vbCrLf & "  WHERE"
            sql = sql & vbCrLf & " (B.numerotransazione = partitadoppia.numerotransazione"
            sql = sql & vbCrLf & " and B.idsede = partitadoppia.idsede)"
            sql = sql & vbCrLf & " and ("
            sql = sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoApertura
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraE
            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " b.idconto = " & Funzioni_leggi_conto_fornitori.Id_contoChiusuraP
            sql = sql & vbCrLf & "))) "
            On Error Resume Next
            sql = sql & vbCrLf & " group by DataReport"
            sql = sql & vbCrLf & " order by DataReport"
            ' From here an error jumps to vediamo, whose Resume Next continues after the failing
            ' statement, so the net effect matches On Error Resume Next.
            On Error GoTo vediamo
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' If Open failed, this state check ends the method with no income rows written.
            If .State <> ADODB.ObjectStateEnum.adStateOpen Then Exit Sub

            ' Income rows start at row 2, one per DataReport in ascending order, with the date in
            ' column 15 and Introiti in column 17.
            Riga = 1

            Do While .EOF = False

                Riga = Riga + 1

                Colonna = 15
                MyXl.Application.Cells(Riga, Colonna).Select()
                MyXl.Application.Cells(Riga, Colonna).Value = .Fields("DataReport").Value

                Colonna = 17
                MyXl.Application.Cells(Riga, Colonna).Select()
                MyXl.Application.Cells(Riga, Colonna).Value = rr.Fields("Introiti").Value

                .MoveNext()
            Loop
            .Close()
        End With

        ' Exit Sub keeps normal flow from falling into the error-handler label below.
        Exit Sub

vediamo:
        Resume Next

    End Sub


End Module
