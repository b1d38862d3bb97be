' Fills an open Excel sheet from the rows of the shared recordset rrcd1, then adds heading cells
' and per-date income read from partitadoppia. CaricaMae walks rrcd1 once. It writes a bold header
' line whenever liv1 changes and one line per record beneath it. After each group it puts =sum
' formulas in columns 3 to 19 and stores the subtotal row in ArrayRigheTotaliMastri. After the
' walk it writes a grand total that adds those subtotal rows, rewinds rrcd1 to fill rows 2 to 7 of
' column 3, and lists income by DataReport in columns 15 and 17 from row 2 down. It reads and
' changes shared variables not declared here, such as MyXl, rrcd1, memoria_Conto, cn, Riga and
' Stringa.
Imports ValmeRio.GestioneFinestra
Imports ValmeRio.ModuleTraduzioni
Imports ValmeRio.VariabiliGlobali
Imports ValmeRio.Moduli_globali
Imports ValmeRio.ImpostaParamGlobali
Imports ValmeRio.ModuliUniversali
Imports ValmeRio.ApriDbSede
Imports ValmeRio.GestisciExcel
Imports DataLayer

Partial Module Per_Excel_Conti


    ''' <summary>
    ''' Precondition: rrcd1 must be open and on a record. memoria_Conto is not reset here, so the
    ''' first group takes the opening-header branch only when IsNt holds for it on entry. If it
    ''' holds another liv1 value instead, row 1 is bolded and the first header lands at row 15. If
    ''' it already equals the first liv1, that record is written as a line at row 14 with no header
    ''' above it.
    ''' </summary>
    Public Sub CaricaMae()


        Dim rs As ADODB.Recordset

        ' An empty recordset has both EOF and BOF set, and a recordset left at EOF by an earlier
        ' pass also stops here, because the walk needs a current record.
        If rrcd1.EOF = True Or rrcd1.BOF = True Then Exit Sub

        z1 = 0
        ' z2 is the index of the last subtotal row stored; starting at -1 puts the first one in
        ' slot 0 and also marks "no subtotal yet" for the grand-total test after the walk.
        z2 = -1
        z3 = 0
        N = 0
        i = 0
        Riga = 0

        ' Row 13 is the first row of account data; every header, line, subtotal and grand total
        ' row is placed relative to it.
        Riga = 13
        ' Both arrays have slots 0 to 500 and are zeroed on each call; only ArrayRigheTotaliMastri
        ' is filled below.
        For i = 0 To 500
            ArrayRigheTotaliConti(i) = 0
        Next i
        For i = 0 To 500
            ArrayRigheTotaliMastri(i) = 0
        Next i


        ' rgCapo holds the current group's header row and rgMastro the last row written in the
        ' group; rgCapo + 1 to rgMastro is the range each subtotal sums, and equal values mean the
        ' group has no lines yet.
        Dim rgCapo As Integer
        Dim rgMastro As Integer
        Dim Colonna As Integer

        rgCapo = 0
        rgMastro = 0

        ' From here on, a failing statement in the walk is skipped and the next one runs, so a
        ' missing field or a failed Excel call leaves a blank cell instead of ending the export.
        On Error Resume Next
1:

        ' GoTo 1 jumps back above this loop, so after each header the EOF test runs again before
        ' the next record is read.
        Do While rrcd1.EOF = False
            With rrcd1

                If .EOF = True Then Exit Do

                ' Opening header: it sets rgCapo and rgMastro on the header row, so no subtotal is
                ' written for the empty group before it.
                If IsNt(memoria_Conto) And Not IsNt(.Fields("liv1").Value) Then


                    memoria_Conto = .Fields("liv1").Value



                    ' metto in grassetto il capo
                    For i = 1 To 19
                        MyXl.Application.Cells(Riga, i).Select()
                        MyXl.Application.Cells(Riga, i).Font.Bold = True
                    Next i
                    MyXl.Application.Cells(Riga, 1).Select()

                    MyXl.Application.Cells(Riga, 1).Value = .Fields("liv1").Value


                    MyXl.Application.Cells(Riga, 2).Value = .Fields("desliv1").Value


                    rgCapo = Riga
                    rgMastro = Riga


                    memoria_Conto = .Fields("liv1").Value

                    ' When IsNt does not hold for ImportoRiga of this record, the cursor stays put
                    ' and the same record is read again after GoTo 1. Since memoria_Conto now
                    ' equals its liv1, neither branch fires, and the record becomes the first line
                    ' under the header just written.
                    If IsNt(ImportoRiga(rrcd1)) Then
                        .MoveNext()
                    End If

                    GoTo 1
                ElseIf (Not IsNt(memoria_Conto) And Not memoria_Conto = .Fields("liv1").Value) Or .EOF = True Then

                    'metto in grassetto il Mastro
                    For i = 1 To 19
                        MyXl.Application.Cells(rgMastro + 1, i).Select()
                        MyXl.Application.Cells(rgMastro + 1, i).Font.Bold = True
                    Next i

                    'aggiungo il totale del Mastro
                    If rgCapo <> rgMastro Then
                        ' One formula per amount column, 3 to 19. Example: header at row 13 and
                        ' lines at rows 14 to 16 give rgCapo 13 and rgMastro 16, so column 3 of
                        ' row 17 gets "=sum(" & Lettera(3) & "14:" & Lettera(3) & "16)".
                        Colonna = 3
                        Stringa = "=sum(" & Lettera(Colonna) & CStr(rgCapo + 1) & ":" & Lettera(Colonna) & rgMastro & ")"
                        MyXl.Application.Cells(rgMastro + 1, Colonna).Value = Stringa
                        Colonna = Colonna + 1
                        Stringa = "=sum(" & Lettera(Colonna) & CStr(rgCapo + 1) & ":" & Lettera(Colonna) & rgMastro & ")"
                        MyXl.Application.Cells(rgMastro + 1, Colonna).Value = Stringa
                        Colonna = Colonna + 1
                        Stringa = "=sum(" & Lettera(Colonna) & CStr(rgCapo + 1) & ":" & Lettera(Colonna) & rgMastro & ")"
                        MyXl.Application.Cells(rgMastro + 1, Colonna).Value = Stringa
                        Colonna = Colonna + 1
                        Stringa = "=sum(" & Lettera(Colonna) & CStr(rgCapo + 1) & ":" & Lettera(Colonna) & rgMastro & ")"
                        MyXl.Application.Cells(rgMastro + 1, Colonna).Value = Stringa
                        Colonna = Colonna + 1
                        Stringa = "=sum(" & Lettera(Colonna) & CStr(rgCapo + 1) & ":" & Lettera(Colonna) & rgMastro & ")"
                        MyXl.Application.Cells(rgMastro + 1, Colonna).Value = Stringa
                        Colonna = Colonna + 1
                        Stringa = "=sum(" & Lettera(Colonna) & CStr(rgCapo + 1) & ":" & Lettera(Colonna) & rgMastro & ")"
                        MyXl.Application.Cells(rgMastro + 1, Colonna).Value = Stringa
                        Colonna = Colonna + 1
                        Stringa = "=sum(" & Lettera(Colonna) & CStr(rgCapo + 1) & ":" & Lettera(Colonna) & rgMastro & ")"
                        MyXl.Application.Cells(rgMastro + 1, Colonna).Value = Stringa
                        Colonna = Colonna + 1
                        Stringa = "=sum(" & Lettera(Colonna) & CStr(rgCapo + 1) & ":" & Lettera(Colonna) & rgMastro & ")"
                        MyXl.Application.Cells(rgMastro + 1, Colonna).Value = Stringa
                        Colonna = Colonna + 1
                        Stringa = "=sum(" & Lettera(Colonna) & CStr(rgCapo + 1) & ":" & Lettera(Colonna) & rgMastro & ")"
                        MyXl.Application.Cells(rgMastro + 1, Colonna).Value = Stringa
                        Colonna = Colonna + 1
                        Stringa = "=sum(" & Lettera(Colonna) & CStr(rgCapo + 1) & ":" & Lettera(Colonna) & rgMastro & ")"
                        MyXl.Application.Cells(rgMastro + 1, Colonna).Value = Stringa
                        Colonna = Colonna + 1
                        Stringa = "=sum(" & Lettera(Colonna) & CStr(rgCapo + 1) & ":" & Lettera(Colonna) & rgMastro & ")"
                        MyXl.Application.Cells(rgMastro + 1, Colonna).Value = Stringa
                        Colonna = Colonna + 1
                        Stringa = "=sum(" & Lettera(Colonna) & CStr(rgCapo + 1) & ":" & Lettera(Colonna) & rgMastro & ")"
                        MyXl.Application.Cells(rgMastro + 1, Colonna).Value = Stringa
                        Colonna = Colonna + 1
                        Stringa = "=sum(" & Lettera(Colonna) & CStr(rgCapo + 1) & ":" & Lettera(Colonna) & rgMastro & ")"
                        MyXl.Application.Cells(rgMastro + 1, Colonna).Value = Stringa
                        Colonna = Colonna + 1
                        Stringa = "=sum(" & Lettera(Colonna) & CStr(rgCapo + 1) & ":" & Lettera(Colonna) & rgMastro & ")"
                        MyXl.Application.Cells(rgMastro + 1, Colonna).Value = Stringa
                        Colonna = Colonna + 1
                        Stringa = "=sum(" & Lettera(Colonna) & CStr(rgCapo + 1) & ":" & Lettera(Colonna) & rgMastro & ")"
                        MyXl.Application.Cells(rgMastro + 1, Colonna).Value = Stringa
                        Colonna = Colonna + 1
                        Stringa = "=sum(" & Lettera(Colonna) & CStr(rgCapo + 1) & ":" & Lettera(Colonna) & rgMastro & ")"
                        MyXl.Application.Cells(rgMastro + 1, Colonna).Value = Stringa
                        Colonna = Colonna + 1
                        Stringa = "=sum(" & Lettera(Colonna) & CStr(rgCapo + 1) & ":" & Lettera(Colonna) & rgMastro & ")"
                        MyXl.Application.Cells(rgMastro + 1, Colonna).Value = Stringa
                        ' Only groups that have at least one line get a subtotal row stored, so a
                        ' group with no lines adds nothing to the grand total.
                        z2 = z2 + 1


                        ArrayRigheTotaliMastri(z2) = rgMastro + 1
                    End If

                    ' When lines were written, Riga equals rgMastro here, so the subtotal takes
                    ' the next row and the new header the row after it, with no blank row between
                    ' them.
                    Riga = Riga + 2

                    'metto in grassetto il MastroB
                    For i = 1 To 16
                        ' Headers written in this branch are bolded over columns 1 to 16; the
                        ' opening header and the subtotal rows are bolded over columns 1 to 19.
                        MyXl.Application.Cells(Riga, i).Select()
                        MyXl.Application.Cells(Riga, i).Font.Bold = True
                    Next i

                    MyXl.Application.Cells(Riga, 1).Select()

                    MyXl.Application.Cells(Riga, 1).Value = .Fields("liv1").Value
                    MyXl.Application.Cells(Riga, 2).Value = .Fields("desliv1").Value

                    rgCapo = Riga
                    ' rgMastro starts on the header, so the range test above finds no rows until
                    ' an account is written.
                    rgMastro = Riga

                    memoria_Conto = .Fields("liv1").Value

                    ' Same rule as for the opening header: the record is reused as the group's
                    ' first line unless IsNt holds for ImportoRiga.
                    If IsNt(ImportoRiga(rrcd1)) Then
                        .MoveNext()
                    End If

                    GoTo 1

                End If

                ' Every record that reaches here takes one row and extends the group's sum range,
                ' including records that get no amounts below.
                Riga = Riga + 1
                rgMastro = Riga

                Colonna = 1

                ' Columns 1 and 2 of each line always get the liv2 code and description.
                MyXl.Application.Cells(Riga, Colonna).Select()
                MyXl.Application.Cells(Riga, Colonna).Value = .Fields("liv2").Value
                Colonna = Colonna + 1
                MyXl.Application.Cells(Riga, Colonna).Select()
                MyXl.Application.Cells(Riga, Colonna).Value = .Fields("desliv2").Value

                ' liv2 codes ending in ".0" get only code and description, so their amount cells
                ' stay empty and add nothing to the subtotal. Other codes fill columns 3 to 19
                ' with the 17 amount fields in fixed order, which are the same columns the sum
                ' formulas cover.
                If Right(.Fields("liv2").Value, 2) <> ".0" Then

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

                ' Apart from the two ImportoRiga checks in the header branches, this is the only
                ' place the cursor advances, so a header record that was kept is consumed here.
                .MoveNext()
            End With

        Loop

        'aggiungo il totale
        If rgCapo <> rgMastro Then
            Colonna = 3
            Stringa = "=sum(" & Lettera(Colonna) & CStr(rgCapo + 1) & ":" & Lettera(Colonna) & rgMastro & ")"
            MyXl.Application.Cells(rgMastro + 1, Colonna).Value = Stringa
            Colonna = Colonna + 1
            Stringa = "=sum(" & Lettera(Colonna) & CStr(rgCapo + 1) & ":" & Lettera(Colonna) & rgMastro & ")"
            MyXl.Application.Cells(rgMastro + 1, Colonna).Value = Stringa
            Colonna = Colonna + 1
            Stringa = "=sum(" & Lettera(Colonna) & CStr(rgCapo + 1) & ":" & Lettera(Colonna) & rgMastro & ")"
            MyXl.Application.Cells(rgMastro + 1, Colonna).Value = Stringa
            Colonna = Colonna + 1
            Stringa = "=sum(" & Lettera(Colonna) & CStr(rgCapo + 1) & ":" & Lettera(Colonna) & rgMastro & ")"
            MyXl.Application.Cells(rgMastro + 1, Colonna).Value = Stringa
            Colonna = Colonna + 1
            Stringa = "=sum(" & Lettera(Colonna) & CStr(rgCapo + 1) & ":" & Lettera(Colonna) & rgMastro & ")"
            MyXl.Application.Cells(rgMastro + 1, Colonna).Value = Stringa
            Colonna = Colonna + 1
            Stringa = "=sum(" & Lettera(Colonna) & CStr(rgCapo + 1) & ":" & Lettera(Colonna) & rgMastro & ")"
            MyXl.Application.Cells(rgMastro + 1, Colonna).Value = Stringa
            Colonna = Colonna + 1
            Stringa = "=sum(" & Lettera(Colonna) & CStr(rgCapo + 1) & ":" & Lettera(Colonna) & rgMastro & ")"
            MyXl.Application.Cells(rgMastro + 1, Colonna).Value = Stringa
            Colonna = Colonna + 1
            Stringa = "=sum(" & Lettera(Colonna) & CStr(rgCapo + 1) & ":" & Lettera(Colonna) & rgMastro & ")"
            MyXl.Application.Cells(rgMastro + 1, Colonna).Value = Stringa
            Colonna = Colonna + 1
            Stringa = "=sum(" & Lettera(Colonna) & CStr(rgCapo + 1) & ":" & Lettera(Colonna) & rgMastro & ")"
            MyXl.Application.Cells(rgMastro + 1, Colonna).Value = Stringa
            Colonna = Colonna + 1
            Stringa = "=sum(" & Lettera(Colonna) & CStr(rgCapo + 1) & ":" & Lettera(Colonna) & rgMastro & ")"
            MyXl.Application.Cells(rgMastro + 1, Colonna).Value = Stringa
            Colonna = Colonna + 1
            Stringa = "=sum(" & Lettera(Colonna) & CStr(rgCapo + 1) & ":" & Lettera(Colonna) & rgMastro & ")"
            MyXl.Application.Cells(rgMastro + 1, Colonna).Value = Stringa
            Colonna = Colonna + 1
            Stringa = "=sum(" & Lettera(Colonna) & CStr(rgCapo + 1) & ":" & Lettera(Colonna) & rgMastro & ")"
            MyXl.Application.Cells(rgMastro + 1, Colonna).Value = Stringa
            Colonna = Colonna + 1
            Stringa = "=sum(" & Lettera(Colonna) & CStr(rgCapo + 1) & ":" & Lettera(Colonna) & rgMastro & ")"
            MyXl.Application.Cells(rgMastro + 1, Colonna).Value = Stringa
            Colonna = Colonna + 1
            Stringa = "=sum(" & Lettera(Colonna) & CStr(rgCapo + 1) & ":" & Lettera(Colonna) & rgMastro & ")"
            MyXl.Application.Cells(rgMastro + 1, Colonna).Value = Stringa
            Colonna = Colonna + 1
            Stringa = "=sum(" & Lettera(Colonna) & CStr(rgCapo + 1) & ":" & Lettera(Colonna) & rgMastro & ")"
            MyXl.Application.Cells(rgMastro + 1, Colonna).Value = Stringa
            Colonna = Colonna + 1
            Stringa = "=sum(" & Lettera(Colonna) & CStr(rgCapo + 1) & ":" & Lettera(Colonna) & rgMastro & ")"
            MyXl.Application.Cells(rgMastro + 1, Colonna).Value = Stringa
            Colonna = Colonna + 1
            Stringa = "=sum(" & Lettera(Colonna) & CStr(rgCapo + 1) & ":" & Lettera(Colonna) & rgMastro & ")"
            MyXl.Application.Cells(rgMastro + 1, Colonna).Value = Stringa
            z2 = z2 + 1
            ArrayRigheTotaliMastri(z2) = rgMastro + 1

            'metto in grassetto il Mastro
            For i = 1 To 19
                MyXl.Application.Cells(rgMastro + 1, i).Select()
                MyXl.Application.Cells(rgMastro + 1, i).Font.Bold = True
            Next i
        End If


        Riga = Riga + 2

        ' The grand total is written only when at least one subtotal row was stored.
        If z2 > -1 Then

            Colonna = 3
            Stringa = "="

            ' All stored subtotal rows are joined into one addition. Example: subtotals at rows 17
            ' and 22 build "=" & Lettera(3) & "17+" & Lettera(3) & "22+", and the trailing plus is
            ' cut on the next step.
            For z3 = 0 To z2
                'aggiungo il totale  del capo
                Stringa = Stringa & Lettera(Colonna) & ArrayRigheTotaliMastri(z3) & "+"
            Next z3


            Stringa = Left(Stringa, Len(Stringa) - 1)

            ' Row rgMastro + 3 leaves the last subtotal row and one empty row above the grand
            ' total.
            MyXl.Application.Cells(rgMastro + 3, Colonna).Value = Stringa

            Colonna = Colonna + 1

            ' Each following column's formula is made by swapping the previous column's reference
            ' text for the next one. This relies on that text appearing in the formula only as the
            ' column reference. The 16 swaps cover columns 4 to 19.
            Stringa = Replace(Stringa, Lettera(Colonna - 1), Lettera(Colonna))

            MyXl.Application.Cells(rgMastro + 3, Colonna).Value = Stringa


            Colonna = Colonna + 1

            Stringa = Replace(Stringa, Lettera(Colonna - 1), Lettera(Colonna))

            MyXl.Application.Cells(rgMastro + 3, Colonna).Value = Stringa


            Colonna = Colonna + 1

            Stringa = Replace(Stringa, Lettera(Colonna - 1), Lettera(Colonna))

            MyXl.Application.Cells(rgMastro + 3, Colonna).Value = Stringa


            Colonna = Colonna + 1

            Stringa = Replace(Stringa, Lettera(Colonna - 1), Lettera(Colonna))

            MyXl.Application.Cells(rgMastro + 3, Colonna).Value = Stringa

            Colonna = Colonna + 1

            Stringa = Replace(Stringa, Lettera(Colonna - 1), Lettera(Colonna))

            MyXl.Application.Cells(rgMastro + 3, Colonna).Value = Stringa

            Colonna = Colonna + 1

            Stringa = Replace(Stringa, Lettera(Colonna - 1), Lettera(Colonna))

            MyXl.Application.Cells(rgMastro + 3, Colonna).Value = Stringa

            Colonna = Colonna + 1

            Stringa = Replace(Stringa, Lettera(Colonna - 1), Lettera(Colonna))

            MyXl.Application.Cells(rgMastro + 3, Colonna).Value = Stringa

            Colonna = Colonna + 1

            Stringa = Replace(Stringa, Lettera(Colonna - 1), Lettera(Colonna))

            MyXl.Application.Cells(rgMastro + 3, Colonna).Value = Stringa

            Colonna = Colonna + 1

            Stringa = Replace(Stringa, Lettera(Colonna - 1), Lettera(Colonna))

            MyXl.Application.Cells(rgMastro + 3, Colonna).Value = Stringa

            Colonna = Colonna + 1

            Stringa = Replace(Stringa, Lettera(Colonna - 1), Lettera(Colonna))

            MyXl.Application.Cells(rgMastro + 3, Colonna).Value = Stringa

            Colonna = Colonna + 1

            Stringa = Replace(Stringa, Lettera(Colonna - 1), Lettera(Colonna))

            MyXl.Application.Cells(rgMastro + 3, Colonna).Value = Stringa

            Colonna = Colonna + 1

            Stringa = Replace(Stringa, Lettera(Colonna - 1), Lettera(Colonna))

            MyXl.Application.Cells(rgMastro + 3, Colonna).Value = Stringa

            Colonna = Colonna + 1

            Stringa = Replace(Stringa, Lettera(Colonna - 1), Lettera(Colonna))

            MyXl.Application.Cells(rgMastro + 3, Colonna).Value = Stringa

            Colonna = Colonna + 1

            Stringa = Replace(Stringa, Lettera(Colonna - 1), Lettera(Colonna))

            MyXl.Application.Cells(rgMastro + 3, Colonna).Value = Stringa

            Colonna = Colonna + 1

            Stringa = Replace(Stringa, Lettera(Colonna - 1), Lettera(Colonna))

            MyXl.Application.Cells(rgMastro + 3, Colonna).Value = Stringa

            Colonna = Colonna + 1

            Stringa = Replace(Stringa, Lettera(Colonna - 1), Lettera(Colonna))

            MyXl.Application.Cells(rgMastro + 3, Colonna).Value = Stringa

            'metto in grassetto il Mastro
            Riga = rgMastro + 3

            ' The grand total row is bolded across the same 19 columns as the data.
            For i = 1 To 19
                MyXl.Application.Cells(Riga, i).Select()
                MyXl.Application.Cells(Riga, i).Font.Bold = True
            Next i

        End If

        Dim rs1 As ADODB.Recordset
        ' rs1 is the same recordset object as rrcd1, so MoveFirst rewinds rrcd1 itself. The walk
        ' left it at EOF, and both the heading fields and the query below read its first record.
        rs1 = rrcd1
        rs1.MoveFirst()
        Riga = 2
        Colonna = 3

        MyXl.Application.Cells(Riga, Colonna).Select()
        ' Column 3 of rows 2 to 7 holds the heading: project number and title from NomeTabellaBdg
        ' looked up by idprogetto, then the company name, the year, and the period, all taken from
        ' the first record.
        MyXl.Application.Cells(Riga, Colonna).Value = NomeTabellaBdg.F_NumeroProgetto(rs1.Fields("idprogetto").Value)

        Riga = 3
        Colonna = 3

        MyXl.Application.Cells(Riga, Colonna).Select()
        MyXl.Application.Cells(Riga, Colonna).Value = NomeTabellaBdg.F_TitoloProgetto(rs1.Fields("idprogetto").Value)


        Riga = 4
        Colonna = 3

        MyXl.Application.Cells(Riga, Colonna).Select()
        MyXl.Application.Cells(Riga, Colonna).Value = Nome_Azienda

        Riga = 6

        Colonna = 3

        MyXl.Application.Cells(Riga, Colonna).Select()
        MyXl.Application.Cells(Riga, Colonna).Value = rs1.Fields("Interim").Value & "° Annualit" & "à "

        Riga = 7
        Colonna = 3

        MyXl.Application.Cells(Riga, Colonna).Select()
        ' Only "IT" gets the Italian period text; every other language code gets the English one.
        Select Case Id_LinguaClient

            Case "IT"

                MyXl.Application.Cells(Riga, Colonna).Value = "Annualit" & "à" & " dal " & rs1.Fields("DataInizio").Value & " al " & rs1.Fields("DataFine").Value

            Case Else

                MyXl.Application.Cells(Riga, Colonna).Value = "Period between " & rs1.Fields("DataInizio").Value & " and " & rs1.Fields("DataFine").Value

        End Select

        ' Clearing rs1 drops only this reference. rrcd1 still points to the recordset, which stays
        ' on its first record for the query below.
        rs1 = Nothing

        rs = New ADODB.Recordset

        With rs

            ' The query sums income per DataReport for the first record's project and for the
            ' group returned by Id_GruppoIntroiti.
            sql = " select"

            sql = sql & vbCrLf & " DataReport,"

            ' When the company name contains "evdarex" in any letter case, only Europrelievi is
            ' summed; otherwise eurodepositi is subtracted from it.
            If LCase(Nome_Azienda) Like "*evdarex*" Then

                sql = sql & vbCrLf & "  cast(sum(Europrelievi)  AS decimal(18, 2)) as Introiti"
            Else
                sql = sql & vbCrLf & "  cast(sum(Europrelievi  - eurodepositi)  AS decimal(18, 2)) as Introiti"
            End If

            sql = sql & vbCrLf & " from partitadoppia"

            sql = sql & vbCrLf & "   inner join conti c on c.idconto =partitadoppia.idconto"
            sql = sql & vbCrLf & " where "
            ' Appending "" turns a Null idprogetto into an empty string, which Val reads as 0
            ' instead of raising an error.
            sql = sql & vbCrLf & " idprogettorendiconto = " & Val(rrcd1.Fields("idprogetto").Value & "")

            sql = sql & vbCrLf & " and"
            sql = sql & vbCrLf & " idgruppo = " & Id_GruppoIntroiti()


            ' For that same company, an entry is kept only if some line of its transaction,
            ' matched on numerotransazione and idsede, meets the condition text from
            ' StringaFinCash. That text is appended as is after " and ".
            If LCase(Nome_Azienda) Like "*evdarex*" Then


                sql = sql & vbCrLf & " and ( EXISTS"

                sql = sql & vbCrLf & " (SELECT  idconto FROM  partitadoppia AS B "
                sql = sql & vbCrLf & "   inner join conti COn on con.idconto = B.idconto"

                sql = sql & vbCrLf & "  WHERE"
                sql = sql & vbCrLf & " (B.numerotransazione = partitadoppia.numerotransazione"
                sql = sql & vbCrLf & " and B.idsede = partitadoppia.idsede)"
                sql = sql & vbCrLf & " and "
                sql = sql & StringaFinCash()
                sql = sql & vbCrLf & "))" & " "

            End If

            ' For every company, transactions with any line on the accounts returned by
            ' Id_contoApertura, Id_contoChiusuraE or Id_contoChiusuraP are left out of the sums.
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
            sql = sql & vbCrLf & ")))" & " "

            On Error Resume Next
            sql = sql & vbCrLf & " group by DataReport"
            sql = sql & vbCrLf & " order by DataReport"
            ' From Open on, any error jumps to label 2, which resumes at the next statement. A
            ' failed Open leaves the recordset closed, and the State test then ends the sub.
            On Error GoTo 2
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If .State = ADODB.ObjectStateEnum.adStateClosed Then Exit Sub

            ' Income rows start at row 2, one per DataReport in ascending order, with the date in
            ' column 15 and the amount in column 17.
            Riga = 1
            Do While .EOF = False

                Riga = Riga + 1

                Colonna = 15
                MyXl.Application.Cells(Riga, Colonna).Select()
                MyXl.Application.Cells(Riga, Colonna).Value = .Fields("DataReport").Value


                Colonna = 17
                MyXl.Application.Cells(Riga, Colonna).Select()
                MyXl.Application.Cells(Riga, Colonna).Value = .Fields("Introiti").Value


                .MoveNext()
            Loop

            ' Only the income query is closed here; rrcd1 is not closed in this sub.
            .Close()
        End With

        ' This keeps the normal path from running into the error handler below.
        Exit Sub
2:
        ' Each error raised after On Error GoTo 2 lands here, and execution continues at the
        ' statement after the one that failed.
        Resume Next

    End Sub

End Module
