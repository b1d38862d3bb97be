' Writes a balance report into an Excel sheet from the records of rrcd1, using module-level state
' that the caller must prepare: the open recordset, the MyXl application and the grouping flags in
' VariabiliComuni. The routine walks the recordset once. It writes a title row, then for each
' account value a header row, one detail row per record and a total row. When any grouping flag is
' on, it also adds company subtotals. The row numbers of the account totals are kept in
' ArrayRigheTotaliConti, so a grand-total row can add them with one formula per money column, and
' every sum is written as an Excel formula rather than a computed value.
Partial Module Per_Excel_BItems


    ''' <summary>
    ''' DateStart and DateEnd are only printed in the title, so filtering and ordering are up to the
    ''' caller; totals are cut each time "dettagli" or "nomesocietà" differs from the previous
    ''' record, so unsorted records give repeated, fragmented groups.
    ''' </summary>
    Public Sub PrCrea_Excel_MastriNew_SaldiF(ByRef DateStart As Date, ByRef DateEnd As Date)

        ' An empty recordset leaves the sheet untouched.
        If rrcd1.EOF Or rrcd1.BOF Then

            Exit Sub
        End If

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
        'INIZIALIZZO A ZERO L'ARRAY delle righe Totali

        For i = 0 To 500
            ' Slots 0 to 500 of both arrays are cleared; z2 starts at 1, so slot 0 stays zero.
            ArrayRigheTotaliConti(i) = 0
        Next
        For i = 0 To 500
            ArrayRigheTotaliMastri(i) = 0
        Next

        memoria_Mastro = ""
        memoria_Conto = ""
        memoria_SConto = ""
        MemoriaValuta = 0
        MemoriaProgetto = 0
        MemoriaSede = 0


        ' Row 1 is the title band: columns A to J in bold 18-point Times New Roman with fill
        ' colour index 41, then the label in A1 and the date range in B1.
        Riga = 1
        N = 1
        Do While N <= 10

            MyXl.Application.Cells(Riga, N).Select()

            MyXl.Application.Cells(Riga, N).Font.Bold = True


            With MyXl.Application.Selection.Font
                .NAME = "Times New Roman"
                .Size = 18

            End With

            With MyXl.Application.Selection.Interior
                .ColorIndex = 41
            End With

            N = N + 1
        Loop

        MyXl.Application.Cells(Riga, 1).Value = "Saldi contabili :"

        With rrcd1
            MyXl.Application.Cells(Riga, 2).Value = "Dal " & DateStart & " al " & DateEnd
        End With



        ' Detail rows start from row 2; the two start markers are reset so the IsNothing.IsNt
        ' checks below can tell whether a company or account block is already open.
        Riga = Riga + 1
        RigaInizioSConto = Nothing
        RigaInizioConto = Nothing


        ' From here on, any runtime error, whether from Excel or from a missing field, is skipped
        ' and execution goes on with the next statement, so a failed write leaves a blank cell
        ' instead of stopping the report.
        On Error Resume Next

        Do While rrcd1.EOF = False

            With rrcd1
                If .EOF = True Then Exit Do

                ' Company subtotals are produced only when grouping by project, site or currency
                ' is on; otherwise the rows run straight from one account to the next.
                If VariabiliComuni.RaggruppaProgetto = True Or VariabiliComuni.RaggruppaSede = True Or VariabiliComuni.RaggruppaValuta = True Then

                    If IsNothing.IsNt(RigaInizioSConto) = False Then

                        ' A change of "nomesocietà" closes the current company block with a bold
                        ' row whose column J sums the euro balances of the detail rows since
                        ' RigaInizioSConto.
                        If memoria_SConto <> .Fields("nomesocietà").Value Or IsNothing.IsNt(memoria_SConto) = True Then

                            If RigaInizioSConto <= Riga Then

                                Riga = Riga + 1
                                For i = 1 To 16
                                    MyXl.Application.Cells(Riga, i).Select()
                                    MyXl.Application.Cells(Riga, i).Font.Bold = True
                                Next


                                'verifico che l'array non sia in posizione uguale alla riga di totale

                                If RigaInizioSConto = Riga Then
                                    RigaInizioSConto = Riga - 1
                                End If

                                ' Example: a company that started at row 12 with its subtotal on
                                ' row 20 gets "=sum(J12:J19)" in J20, with "Totale" and the
                                ' company name in C20.
                                Stringa4 = "=sum(J" & RigaInizioSConto & ":J" & Riga - 1 & ")"
                                MyXl.Application.Cells(Riga, 3).Value = "Totale " & memoria_SConto

                                MyXl.Application.Cells(Riga, 10).Value = Stringa4

                                'SUBTOTALE SOTTO CONTO


                            End If
                            MyXl.Application.Cells(Riga, 10).Select()
                            MyXl.Application.Cells(Riga, 10).Font.Bold = True
                            With MyXl.Application.Selection.Font
                                .NAME = "Times New Roman"
                                .Size = 10
                            End With
                            ' The next company starts right after the row just written, and its
                            ' name is kept for the next comparison.
                            RigaInizioSConto = Riga + 1
                            memoria_SConto = .Fields("nomesocietà").Value

                        End If
                    Else
                        ' For the first company seen, only its start row and name are recorded,
                        ' and no subtotal is written.
                        RigaInizioSConto = Riga + 1
                        memoria_SConto = .Fields("nomesocietà").Value
                    End If

                End If

                'MASTRI
                If memoria_Conto <> .Fields("dettagli").Value Or IsNothing.IsNt(memoria_Conto) = True Then
                    ' When an account block is open, it is closed before the new header: two rows
                    ' are skipped and a bold total row is written.
                    If IsNothing.IsNt(RigaInizioConto) = False Then
                        Riga = Riga + 1
                        Riga = Riga + 1
                        For i = 1 To 16
                            MyXl.Application.Cells(Riga, i).Select()
                            MyXl.Application.Cells(Riga, i).Font.Bold = True
                        Next

                        ' The cursor steps back one record to read the BudgetItem of the last
                        ' detail of the closing account, then forward again so the current record
                        ' is neither lost nor read twice.
                        rrcd1.MovePrevious()
                        MyXl.Application.Cells(Riga, 1).Value = rrcd1.Fields("BudgetItem").Value
                        rrcd1.MoveNext()
                        MyXl.Application.Cells(Riga, 2).Value = "Totale  " & memoria_Conto


                        ' A company block that would start on this total row is moved to start one
                        ' row earlier.
                        If RigaInizioSConto = Riga Then
                            RigaInizioSConto = Riga - 1
                        End If

                        ' The totals cover Dare and Avere in currency (E, F) and in euro (H, I);
                        ' for example, an account whose rows began at 6, with its total on row 15,
                        ' gets "=sum(E6:E14)" in E15, and likewise for F, H and I.
                        Stringa1 = "=sum(E" & RigaInizioConto & ":E" & Riga - 1 & ")"
                        Stringa2 = "=sum(F" & RigaInizioConto & ":F" & Riga - 1 & ")"
                        Stringa3 = "=sum(H" & RigaInizioConto & ":H" & Riga - 1 & ")"
                        Stringa4 = "=sum(I" & RigaInizioConto & ":I" & Riga - 1 & ")"
                        MyXl.Application.Cells(Riga, 5).Value = Stringa1
                        MyXl.Application.Cells(Riga, 6).Value = Stringa2
                        MyXl.Application.Cells(Riga, 8).Value = Stringa3
                        MyXl.Application.Cells(Riga, 9).Value = Stringa4

                        'SUBTOTALE MASTRO
                        z2 = z2 + 1

                        ' z2 counts the account totals written so far, and the row is stored so
                        ' the grand total can refer to it.
                        ArrayRigheTotaliConti(z2) = Riga

                    End If

                    ' The header routine is called before memoria_Conto takes the new value, so
                    ' while it runs the previous account is still the remembered one.
                    Call PrIntestazione_Conto_Saldi()

                    memoria_Conto = .Fields("dettagli").Value
                    ' The column header row uses 8-point bold with fill colour index 33 across
                    ' columns A to P.
                    Riga = Riga + 1
                    For N = 1 To 16

                        MyXl.Application.Cells(Riga, N).Select
                        MyXl.Application.Cells(Riga, N).Font.Bold = True

                        With MyXl.Application.Selection.Font
                            .NAME = "Times New Roman"
                            .Size = 8
                        End With
                        With MyXl.Application.Selection.Interior
                            .ColorIndex = 33

                        End With
                    Next
                    ' The labels go in columns B to K: B description, D currency, E and F
                    ' Dare/Avere, G balance, H and I Dare/Avere in euro, J euro balance, K
                    ' project.
                    i = 2
                    MyXl.Application.Cells(Riga, i).Value = "Description "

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


                    ' Because the detail step below advances Riga again, one blank row separates
                    ' this header from the first detail row.
                    Riga = Riga + 1

                End If

                'SCRIVO LE CELLE DI DETTAGLIO
                Riga = Riga + 1
                Colonna = 1

                ' Column A gets BudgetItem, then fields 9 to 13, taken by position, fill B to F,
                ' so the recordset's field order must match the header labels.
                MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields("BudgetItem").Value

                For N = 9 To 13

                    Colonna = Colonna + 1
                    MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields(N).Value

                Next

                Colonna = Colonna + 1
                ' G holds the currency balance of the same row as a formula, e.g. "=E7-F7" on row
                ' 7.
                MyXl.Application.Cells(Riga, Colonna).Value = "=E" & Riga & "-F" & Riga


                MyXl.Application.Cells(Riga, Colonna).Select
                MyXl.Application.Cells(Riga, Colonna).Font.Bold = True

                ' Fields 14 and 15 fill H and I, and J then gets the euro balance, e.g. "=H7-I7";
                ' this J column is the one the company subtotal adds.
                For N = 14 To 15
                    Colonna = Colonna + 1
                    MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields(N).Value

                Next
                Colonna = Colonna + 1

                MyXl.Application.Cells(Riga, Colonna).Select
                MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
                MyXl.Application.Cells(Riga, Colonna).Value = "=H" & Riga & "-I" & Riga

                ' The project title and the city are added after J only when their grouping flag
                ' is set: with both flags on, the project is in K and the city in L, and with only
                ' site grouping the city lands in K.
                If VariabiliComuni.RaggruppaProgetto = True Then

                    Colonna = Colonna + 1
                    MyXl.Application.Cells(Riga, Colonna).Select
                    MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
                    MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields("titolobreve").Value

                End If

                If VariabiliComuni.RaggruppaSede = True Then

                    Colonna = Colonna + 1
                    MyXl.Application.Cells(Riga, Colonna).Select
                    MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
                    MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields("Città").Value

                End If

                ' MoveNext is what moves the loop forward; the EOF test at the top ends it after
                ' the last record.
                .MoveNext
            End With

        Loop

        ' The last company's subtotal is written here, because the loop writes one only when the
        ' next company starts.
        If VariabiliComuni.RaggruppaProgetto = True Or VariabiliComuni.RaggruppaSede = True Or VariabiliComuni.RaggruppaValuta = True Then
            ' A subtotal is written only when a company block is open and starts at or above the
            ' current row.
            If IsNothing.IsNt(RigaInizioSConto) = False And RigaInizioSConto <= Riga Then
                Riga = Riga + 1
                For i = 1 To 16
                    MyXl.Application.Cells(Riga, i).Select()
                    MyXl.Application.Cells(Riga, i).Font.Bold = True
                Next
                Stringa4 = "=sum(J" & RigaInizioSConto & ":J" & Riga - 1 & ")"
                MyXl.Application.Cells(Riga, 3).Value = "Totale " & memoria_SConto
                MyXl.Application.Cells(Riga, 10).Value = Stringa4
            End If
        End If

        ' After the loop the cursor is past the last record; MovePrevious brings it back so the
        ' final account total can show that record's BudgetItem.
        Riga = Riga + 1
        rrcd1.MovePrevious()

        For i = 1 To 16
            MyXl.Application.Cells(Riga, i).Select()
            MyXl.Application.Cells(Riga, i).Font.Bold = True
        Next

        ' The last account gets the same total as inside the loop, but on the very next row,
        ' without the extra blank row.
        If IsNothing.IsNt(RigaInizioConto) = False Then
            For i = 1 To 16
                MyXl.Application.Cells(Riga, i).Select()
                MyXl.Application.Cells(Riga, i).Font.Bold = True
            Next


            MyXl.Application.Cells(Riga, 1).Value = rrcd1.Fields("BudgetItem").Value
            MyXl.Application.Cells(Riga, 2).Value = "Totale  " & memoria_Conto


            If RigaInizioSConto = Riga Then
                RigaInizioSConto = Riga - 1
            End If

            Stringa1 = "=sum(E" & RigaInizioConto & ":E" & Riga - 1 & ")"
            Stringa2 = "=sum(F" & RigaInizioConto & ":F" & Riga - 1 & ")"
            Stringa3 = "=sum(H" & RigaInizioConto & ":H" & Riga - 1 & ")"
            Stringa4 = "=sum(I" & RigaInizioConto & ":I" & Riga - 1 & ")"
            MyXl.Application.Cells(Riga, 5).Value = Stringa1
            MyXl.Application.Cells(Riga, 6).Value = Stringa2
            MyXl.Application.Cells(Riga, 8).Value = Stringa3
            MyXl.Application.Cells(Riga, 9).Value = Stringa4


        End If

        'SUBTOTALE MASTRO
        z2 = z2 + 1

        ' The last account's total row is added to the list that the grand total reads.
        ArrayRigheTotaliConti(z2) = Riga

        'faccio il totale generale

        If IsNothing.IsNt(z2) = False Then

            ' The grand total sits two rows lower and adds each stored account total by its row
            ' reference.
            Riga = Riga + 2

            For i = 1 To 16 'traccio 
                MyXl.Application.Cells(Riga, i).Select()
                MyXl.Application.Cells(Riga, i).Font.Bold = True
            Next
            'SUBTOTALE MASTRO

            MyXl.Application.Cells(Riga, 2).Value = "Totale  " & memoria_Mastro
            'faccio il totale

            Stringa1 = "=E" & ArrayRigheTotaliConti(1)
            ' Example: account totals on rows 9, 21 and 30 give "=E9+E21+E30" in E, and the same
            ' pattern in F, H and I.
            Stringa2 = "=F" & ArrayRigheTotaliConti(1)
            Stringa3 = "=H" & ArrayRigheTotaliConti(1)
            Stringa4 = "=I" & ArrayRigheTotaliConti(1)

            If z2 > 1 Then
                For N = 2 To z2
                    Stringa1 = Stringa1 & "+E" & ArrayRigheTotaliConti(N)
                    Stringa2 = Stringa2 & "+F" & ArrayRigheTotaliConti(N)
                    Stringa3 = Stringa3 & "+H" & ArrayRigheTotaliConti(N)
                    Stringa4 = Stringa4 & "+I" & ArrayRigheTotaliConti(N)
                Next

            End If


            ' A slot still holding zero would give a reference to row 0; removing "E0+" and its
            ' sibling patterns drops such a term when another term follows, e.g. "=E0+E21" becomes
            ' "=E21".
            Stringa1 = Replace(Stringa1, "E0+", "")
            Stringa2 = Replace(Stringa2, "F0+", "")
            Stringa3 = Replace(Stringa3, "H0+", "")
            Stringa4 = Replace(Stringa4, "I0+", "")
            MyXl.Application.Cells(Riga, 5).Value = Stringa1
            MyXl.Application.Cells(Riga, 6).Value = Stringa2
            MyXl.Application.Cells(Riga, 8).Value = Stringa3
            MyXl.Application.Cells(Riga, 9).Value = Stringa4
            ' z1 and the row list are cleared after use; z2 is reset at the start of the routine.
            z1 = 0

            For i = 0 To 500
                ArrayRigheTotaliConti(i) = 0
            Next
        End If

        Return

    End Sub


End Module
