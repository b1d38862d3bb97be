' Writes a balances report from the open recordset rrcd1 into the Excel instance MyXl, one detail
' row per record. Every total is written as a SUM or addition formula, not as a computed value. A
' change in "dettagli" from one record to the next closes the previous account with a total row,
' then writes a new heading. When any grouping flag is on, a change in "nomesocietà" does the same
' for a company subtotal. Row positions and last-seen values are held in variables declared
' outside the Sub, and stored account-total rows feed a final grand total. Labels are Italian when
' Id_LinguaClient is "IT" and English otherwise.
Partial Module Per_Excel_Conti

    ''' <summary>
    ''' DateStart and DateEnd are only read, to build the title text; the recordset must already be
    ''' open and positioned before the call, and an empty one (EOF or BOF) writes nothing at all.
    ''' </summary>
    Public Sub Crea_Excel_MastriNew_SaldiF(ByRef DateStart As Date, ByRef DateEnd As Date)
        ' funziona per mastri e sottoconti

        If rrcd1.EOF Or rrcd1.BOF Then Exit Sub

        ' None of these counters, row markers or remembered values are declared here, so they keep
        ' whatever an earlier report left in them; each one is reset before any row is written.
        z1 = 0
        z2 = 0
        z3 = 0
        N = 0
        i = 0
        Riga = 0 'VARIABILI DI RIGA
        Colonna = 1 'VARIABILI DI RIGA

        RigaInizioMastro = 0 'VARIABILI DI RIGA
        RigaInizioConto = 0 'VARIABILI DI RIGA
        RigaInizioSConto = 0 'VARIABILI DI RIGA
        RigaInizioProgetto = 0 'VARIABILI DI RIGA
        rigaInizioValuta = 0
        rigaInizioSede = 0

        ' Slots 0 to 500 are cleared; account-total rows are stored from slot 1 upward, so slot 0
        ' stays zero.
        For i = 0 To 500
            ArrayRigheTotaliConti(i) = 0

        Next

        For i = 0 To 500
            ArrayRigheTotaliMastri(i) = 0

        Next
        memoria_Mastro = ""
        memoria_Conto = ""
        memoria_SConto = ""
        MemoriaValutaDes = ""
        MemoriaProgetto = 0
        MemoriaSede = 0


        ' Excel is shown first, so the sheet fills in on screen while the rows are written.
        MyXl.Application.Visible = True

        Riga = 1 'VARIABILI DI RIGA

        ' Title row styling for columns 1 to 10: bold, 18 pt Times New Roman, interior colour
        ' index 46. Font and Interior are changed through Selection, so each cell must be selected
        ' before its With block.
        For N = 1 To 10
            MyXl.Application.Cells(Riga, N).Select() 'seleziono x ogni colonna
            MyXl.Application.Cells(Riga, N).Font.Bold = True 'grassetto
            With MyXl.Application.Selection.Font 'x il selezionato fai....
                .NAME = "Times New Roman" ' sitema il tipo
                .Size = 18

            End With
            With MyXl.Application.Selection.Interior
                .ColorIndex = 46
            End With
        Next

        ' CStr on a Date uses the current culture's date format, so the period text follows the
        ' machine settings, not the report language.
        Select Case Id_LinguaClient

            Case "IT"

                MyXl.Application.Cells(Riga, 1).Value = "Saldi contabili :"

                With rrcd1
                    MyXl.Application.Cells(Riga, 2).Value = "Dal " + CStr(DateStart) + " al " + CStr(DateEnd)
                End With

            Case Else
                MyXl.Application.Cells(Riga, 1).Value = "Balances :"

                With rrcd1
                    MyXl.Application.Cells(Riga, 2).Value = "Between " + CStr(DateStart) + " and " + CStr(DateEnd)
                End With

        End Select


        ' Data rows start at row 2; every later position is derived by incrementing Riga.
        Riga = Riga + 1

        RigaInizioSConto = 0
        RigaInizioConto = 0
        ' From here on any runtime error, such as a failing field lookup or a move past the ends
        ' of the recordset, is skipped and execution continues with the next statement.
        On Error Resume Next

        While Not rrcd1.EOF
            With rrcd1

                If rrcd1.EOF Then Exit While

                ' Company subtotals are only tracked when project, site or currency grouping is
                ' on; otherwise records are broken by account alone.
                If RaggruppaProgetto Or RaggruppaSede Or RaggruppaValuta Then

                    If Not IsNt(RigaInizioSConto) Then

                        ' A company break happens when "nomesocietà" differs from the remembered
                        ' company, so records of one company must be adjacent to get a single
                        ' subtotal.
                        If memoria_SConto <> rrcd1.Fields("nomesocietà").Value Or IsNt(memoria_SConto) Then

                            ' FACCIO LA STAMPA DEL TOTALE SOTTO CONTO
                            '*************************************

                            If RigaInizioSConto <= Riga Then
                                ' The subtotal goes on the row after the last detail written.
                                Riga = Riga + 1 '*****se ho stampato almeno un dettaglio del conto va a capo ...
                                For i = 1 To 16
                                    MyXl.Application.Cells(Riga, i).Select() 'seleziono x ogni colonna
                                    MyXl.Application.Cells(Riga, i).Font.Bold = True 'grassetto

                                Next
                                ' If no detail row lies between the start marker and the subtotal
                                ' row, the start is pulled back one row so the range is still
                                ' valid; e.g. start 12 and Riga 12 give "=sum(Q11:Q11)".
                                If RigaInizioSConto = Riga Then RigaInizioSConto = Riga - 1

                                ' Column Q holds each detail row's O minus P balance, so the
                                ' subtotal adds those balances; e.g. start 8 with the subtotal on
                                ' row 12 gives "=sum(Q8:Q11)". SUM skips text, so a heading cell
                                ' inside the range adds nothing.
                                Stringa4 = "=sum(Q" + CStr(RigaInizioSConto) + ":Q" + CStr(Riga - 1) + ")"
                                Select Case Id_LinguaClient
                                    Case "IT"
                                        MyXl.Application.Cells(Riga, 5).Value = "Totale " + memoria_SConto

                                    Case Else
                                        MyXl.Application.Cells(Riga, 5).Value = "Total " + memoria_SConto
                                End Select

                                ' A string beginning with "=" assigned to Value is entered by
                                ' Excel as a formula.
                                MyXl.Application.Cells(Riga, 17).Value = Stringa4

                            End If

                            MyXl.Application.Cells(Riga, 10).Select() 'seleziono x ogni colonna
                            MyXl.Application.Cells(Riga, 10).Font.Bold = True 'grassetto
                            With MyXl.Application.Selection.Font 'x il selezionato fai....
                                .NAME = "Times New Roman" ' sitema il tipo
                                .Size = 10                ' idem

                            End With
                            ' The next company's range begins on the row after this subtotal.
                            RigaInizioSConto = Riga + 1
                            memoria_SConto = rrcd1.Fields("nomesocietà").Value


                        End If


                    Else
                        memoria_SConto = rrcd1.Fields("nomesocietà").Value
                        ' First company seen; its subtotal range starts on the next row.
                        RigaInizioSConto = Riga + 1
                    End If
                End If

                '************ ROTTURA CONTO EVENTUALE

                If memoria_Conto <> rrcd1.Fields("dettagli").Value Or IsNt(memoria_Conto) Then


                    ' Two row advances leave one blank row between the last detail and the account
                    ' total.
                    If Not IsNt(RigaInizioConto) Then
                        Riga = Riga + 1 '*****se ho stampato almeno un dettaglio del conto va a capo ...
                        Riga = Riga + 1
                        'FACCIO IL TOTALE CONTO
                        '**********

                        For i = 1 To 16
                            MyXl.Application.Cells(Riga, i).Select() 'seleziono x ogni colonna
                            MyXl.Application.Cells(Riga, i).Font.Bold = True 'grassetto

                        Next
                        ' The total is labelled with BudgetItem of the previous record, the last
                        ' one of the account just closed; MoveNext then restores the cursor so the
                        ' current record is still the one written below.
                        rrcd1.MovePrevious()
                        MyXl.Application.Cells(Riga, 1).Value = rrcd1.Fields("BudgetItem").Value
                        rrcd1.MoveNext()


                        Select Case Id_LinguaClient
                            Case "IT"
                                MyXl.Application.Cells(Riga, 2).Value = "Totale  " + memoria_Conto

                            Case Else
                                MyXl.Application.Cells(Riga, 2).Value = "Total  " + memoria_Conto
                        End Select

                        If RigaInizioSConto = Riga Then RigaInizioSConto = Riga - 1

                        ' Debit and credit columns L, M, O and P are summed from the account's
                        ' start row to the row above the total; e.g. start 5 and total on row 20
                        ' give "=sum(L5:L19)".
                        Stringa1 = "=sum(L" + CStr(RigaInizioConto) + ":L" + CStr(Riga - 1) + ")"
                        Stringa2 = "=sum(M" + CStr(RigaInizioConto) + ":M" + CStr(Riga - 1) + ")"

                        Stringa3 = "=sum(O" + CStr(RigaInizioConto) + ":O" + CStr(Riga - 1) + ")"
                        Stringa4 = "=sum(P" + CStr(RigaInizioConto) + ":P" + CStr(Riga - 1) + ")"

                        MyXl.Application.Cells(Riga, 12).Value = Stringa1
                        MyXl.Application.Cells(Riga, 13).Value = Stringa2
                        MyXl.Application.Cells(Riga, 15).Value = Stringa3
                        MyXl.Application.Cells(Riga, 16).Value = Stringa4

                        'creazione array dove si supporta il totale conto
                        z2 = z2 + 1
                        ' z2 is incremented before storing, so account-total rows fill slots 1, 2,
                        ' 3 and on; the grand total reads them back in that order.
                        ArrayRigheTotaliConti(z2) = Riga

                    End If
                    'INTESTAZIONE CONTO SALDI !!!!!!
                    Intestazione_Conto_Saldi()

                    '*******************
                    memoria_Conto = rrcd1.Fields("dettagli").Value
                    ' The column-title row of the new account comes after the heading.
                    Riga = Riga + 1
                    ' sottolineatura titolo campi
                    For N = 1 To 16
                        ' Title row styling for columns 1 to 16: bold, 8 pt Times New Roman,
                        ' interior colour index 36.
                        MyXl.Application.Cells(Riga, N).Select() 'seleziono x ogni colonna
                        MyXl.Application.Cells(Riga, N).Font.Bold = True
                        With MyXl.Application.Selection.Font 'x il selezionato fai....
                            .NAME = "Times New Roman" ' sitema il tipo
                            .Size = 8
                        End With
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 36
                        End With
                    Next


                    ' scrittura titoli campi
                    MyXl.Application.Cells(Riga, 1).Select() 'seleziono x ogni colonna
                    ' Titles run from column 2 to column 18: text fields in 2 to 9, a blank title
                    ' in 10, currency in 11, debit, credit and balance in 12 to 14, the euro
                    ' debit, credit and balance in 15 to 17, and project in 18.
                    Select Case Id_LinguaClient
                        Case "IT"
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
                            MyXl.Application.Cells(Riga, i).Value = "Distr."
                            i = i + 1
                            MyXl.Application.Cells(Riga, i).Value = "Tax Code"
                            i = i + 1
                            MyXl.Application.Cells(Riga, i).Value = "VAT Nr"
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
                            MyXl.Application.Cells(Riga, i).Value = " Balance. €"

                            i = i + 1
                            MyXl.Application.Cells(Riga, i).Value = "Project"


                    End Select

                    ' i goes from 18 to 20 here, so column 19 gets no title and "Field" goes in
                    ' column 20 in both languages.
                    i = i + 1

                    i = i + 1
                    MyXl.Application.Cells(Riga, i).Value = "Field"


                    ' This advance plus the one below leaves a blank row between the titles and an
                    ' account's first detail; later details of the same account then follow on
                    ' consecutive rows.
                    Riga = Riga + 1

                    'fine scrittura titoli campi
                End If
                Riga = Riga + 1 '*****se ho stampato almeno un dettaglio del conto va a capo ...

                MyXl.Application.Cells(Riga, 1).Select()

                Colonna = 1
                MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields("BudgetItem").Value

                ' Fields(9) is read by position, under the "Descrizione" / "Description" title.
                MyXl.Application.Cells(Riga, 2).Value = rrcd1.Fields(9).Value

                MyXl.Application.Cells(Riga, 3).Value = rrcd1.Fields("nomesocietà").Value

                MyXl.Application.Cells(Riga, 4).Value = rrcd1.Fields("Indirizzo").Value

                MyXl.Application.Cells(Riga, 5).Value = rrcd1.Fields("cap").Value

                MyXl.Application.Cells(Riga, 6).Value = rrcd1.Fields("citta").Value

                MyXl.Application.Cells(Riga, 7).Value = rrcd1.Fields("statooprovincia").Value

                MyXl.Application.Cells(Riga, 8).Value = rrcd1.Fields("Codicefiscale").Value
                MyXl.Application.Cells(Riga, 9).Value = rrcd1.Fields("PartitaIva").Value
                ' Column 10 is left empty, and Fields(10) is not written; Fields(11) to Fields(13)
                ' fill columns 11 to 13.
                Colonna = 10
                Colonna = Colonna + 1
                MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields(11).Value

                For N = 12 To 13
                    Colonna = Colonna + 1
                    MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields(N).Value

                Next
                Colonna = Colonna + 1

                ' Column N gets this row's debit minus credit, e.g. on row 25 "=L25-M25", in bold.
                MyXl.Application.Cells(Riga, Colonna).Value = "=L" + CStr(Riga) + "-M" + CStr(Riga)


                MyXl.Application.Cells(Riga, Colonna).Select()
                MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
                '*************************

                For N = 14 To 15
                    Colonna = Colonna + 1
                    MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields(N).Value

                Next
                Colonna = Colonna + 1

                MyXl.Application.Cells(Riga, Colonna).Select()

                MyXl.Application.Cells(Riga, Colonna).Font.Bold = True

                ' Column Q gets the euro balance, O minus P for this row; these cells are what the
                ' company subtotal adds up.
                MyXl.Application.Cells(Riga, Colonna).Value = "=O" + CStr(Riga) + "-P" + CStr(Riga)

                ' The trailing columns shift with the flags: with project and site grouping on,
                ' titolobreve goes to 18, "Città" to 19 and sedeamministrativa to 20; with both
                ' off, sedeamministrativa lands in 18.
                If RaggruppaProgetto Then
                    Colonna = Colonna + 1
                    MyXl.Application.Cells(Riga, Colonna).Select()

                    MyXl.Application.Cells(Riga, Colonna).Font.Bold = True

                    MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields("titolobreve").Value


                End If

                If RaggruppaSede Then
                    Colonna = Colonna + 1
                    MyXl.Application.Cells(Riga, Colonna).Select()

                    MyXl.Application.Cells(Riga, Colonna).Font.Bold = True

                    MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields("Città").Value


                End If

                Colonna = Colonna + 1

                MyXl.Application.Cells(Riga, Colonna).Select()

                MyXl.Application.Cells(Riga, Colonna).Font.Bold = True

                MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields("sedeamministrativa").Value

                ' Advancing here is what ends the loop once the last record has been written.
                .MoveNext()

            End With
        End While


        ' The last account never meets a break inside the loop, so its total is written here, one
        ' row below the last detail.
        Riga = Riga + 1
        'qui faccio il totale conto dell'ultimo conto
        'FACCIO IL TOTALE CONTO
        '**********
        rrcd1.MovePrevious()

        For i = 1 To 16
            MyXl.Application.Cells(Riga, i).Select() 'seleziono x ogni colonna
            MyXl.Application.Cells(Riga, i).Font.Bold = True 'grassetto

        Next
        ' Same SUM formulas as the in-loop account total, without the extra blank row before it.
        If Not IsNt(RigaInizioConto) Then

            For i = 1 To 16
                MyXl.Application.Cells(Riga, i).Select() 'seleziono x ogni colonna
                MyXl.Application.Cells(Riga, i).Font.Bold = True 'grassetto

            Next

            MyXl.Application.Cells(Riga, 1).Value = rrcd1.Fields("BudgetItem").Value

            Select Case Id_LinguaClient

                Case "IT"
                    MyXl.Application.Cells(Riga, 2).Value = "Totale  " + memoria_Conto

                Case Else
                    MyXl.Application.Cells(Riga, 2).Value = "Total  " + memoria_Conto

            End Select


            If RigaInizioSConto = Riga Then RigaInizioSConto = Riga - 1

            Stringa1 = "=sum(L" + CStr(RigaInizioConto) + ":L" + CStr(Riga - 1) + ")"
            Stringa2 = "=sum(M" + CStr(RigaInizioConto) + ":M" + CStr(Riga - 1) + ")"

            Stringa3 = "=sum(O" + CStr(RigaInizioConto) + ":O" + CStr(Riga - 1) + ")"
            Stringa4 = "=sum(P" + CStr(RigaInizioConto) + ":P" + CStr(Riga - 1) + ")"

            MyXl.Application.Cells(Riga, 12).Value = Stringa1
            MyXl.Application.Cells(Riga, 13).Value = Stringa2

            MyXl.Application.Cells(Riga, 15).Value = Stringa3
            MyXl.Application.Cells(Riga, 16).Value = Stringa4

        End If

        'creazione array dove si supporta il totale conto
        z2 = z2 + 1
        ' This row is stored even when the guard above skipped writing the total.
        ArrayRigheTotaliConti(z2) = Riga
        '
        '            '/////////////////////////////////////////////////
        'scrivi mastro
        If Not IsNt(z2) Then

            ' The grand total goes two rows below the last account total; its label uses
            ' memoria_Mastro, which is cleared at the start and not set anywhere in this Sub.
            Riga = Riga + 2
            For i = 1 To 16
                MyXl.Application.Cells(Riga, i).Select() 'seleziono x ogni colonna
                MyXl.Application.Cells(Riga, i).Font.Bold = True 'grassetto

            Next
            Select Case Id_LinguaClient

                Case "IT"
                    MyXl.Application.Cells(Riga, 5).Value = "Totale  " + memoria_Mastro
                Case Else
                    MyXl.Application.Cells(Riga, 5).Value = "Total  " + memoria_Mastro
            End Select


            ' The grand total adds the stored account-total cells; e.g. totals on rows 20, 35 and
            ' 50 give "=L20+L35+L50".
            Stringa1 = "=L" + CStr(ArrayRigheTotaliConti(1))
            Stringa2 = "=M" + CStr(ArrayRigheTotaliConti(1))

            Stringa3 = "=O" + CStr(ArrayRigheTotaliConti(1))
            Stringa4 = "=P" + CStr(ArrayRigheTotaliConti(1))

            If z2 > 1 Then
                For N = 2 To z2
                    Stringa1 = Stringa1 + "+L" + CStr(ArrayRigheTotaliConti(N))
                    Stringa2 = Stringa2 + "+M" + CStr(ArrayRigheTotaliConti(N))

                    Stringa3 = Stringa3 + "+O" + CStr(ArrayRigheTotaliConti(N))
                    Stringa4 = Stringa4 + "+P" + CStr(ArrayRigheTotaliConti(N))
                Next
            End If
            ' Removes a reference to row 0 when more terms follow it, e.g. "=L0+L14" becomes
            ' "=L14"; a trailing "L0" with nothing after it is left in place.
            Stringa1 = Replace(Stringa1, "L0+", "")
            Stringa2 = Replace(Stringa2, "M0+", "")

            Stringa3 = Replace(Stringa3, "O0+", "")
            Stringa4 = Replace(Stringa4, "P0+", "")

            MyXl.Application.Cells(Riga, 12).Value = Stringa1
            MyXl.Application.Cells(Riga, 13).Value = Stringa2

            MyXl.Application.Cells(Riga, 15).Value = Stringa3
            MyXl.Application.Cells(Riga, 16).Value = Stringa4



            ' Stored account-total rows are cleared once the grand total has used them.
            z1 = 0
            For i = 0 To 500
                ArrayRigheTotaliConti(i) = 0

            Next

        End If


    End Sub


End Module
