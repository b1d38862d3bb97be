' Builds an Excel sheet of account balances for a date range by walking the recordset rrcd1 record
' by record and writing to the worksheet behind MyXl. The sub relies on state kept outside it: the
' cursor Riga and Colonna, the remembered keys memoria_Mastro, memoria_Conto and memoria_SConto,
' the group start rows and the arrays of total rows, all reset on entry. As the recordset
' advances, a change of dettagli closes a subtotal when grouping by project, site or currency is
' on. A change of sottogruppi closes a total and starts a new heading through
' PrIntestazione_Conto_Saldi, and after the last record the pending totals are written. Totals are
' SUM or addition formulas over row ranges, so the sheet recalculates rather than holding fixed
' numbers.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Drawing.Color
Imports System.Drawing


Partial Module Per_Excel_BItems

    ''' <summary>
    ''' DateStart and DateEnd are only used in the title row and are not changed, although they are
    ''' passed ByRef.
    ''' </summary>
    Public Sub PrCrea_Excel_MastriNew_Saldi(ByRef DateStart As Date, ByRef DateEnd As Date)
        Dim f As Object
        Dim m As Object
        ' With no current record the sub returns before resetting any state or touching Excel.
        If rrcd1.EOF Or rrcd1.BOF Then
            Exit Sub
        End If

        z1 = 0          'variabile totali mastri
        z2 = 0          'variabile totali sottoconti
        z3 = 0          'variabile totali sottoconti
        n = 0
        i = 0
        Riga = 0
        Colonna = 1
        MyXl.Application.Visible = True
        Riga = 0
        Colonna = 1
        RigaInizioMastro = 0
        RigaInizioConto = 0
        RigaInizioSConto = 0
        RigaInizioProgetto = 0
        rigaInizioValuta = 0
        rigaInizioSede = 0

        ' Both arrays are cleared over indexes 0 to 500; totals are stored from index 1 upward.
        For i = 0 To 500
            ArrayRigheTotaliConti(i) = 0
        Next i
        For i = 0 To 500
            ArrayRigheTotaliMastri(i) = 0
        Next i

        memoria_Mastro = ""
        memoria_Conto = ""
        memoria_SConto = ""

        MemoriaValuta = 0
        MemoriaProgetto = 0
        MemoriaSede = 0

        Riga = 1
        ' Title row: columns 1 to 10 are styled through the selection, so each cell is selected
        ' before its Font and Interior are read.
        For n = 1 To 10
            MyXl.Application.Cells(Riga, n).Select()
            MyXl.Application.Cells(Riga, n).Font.Bold = True
            f = MyXl.Application.Selection.Font
            f.NAME = "Times New Roman"
            f.Size = 18
            f = Nothing

            m = MyXl.Application.Selection.Interior
            m.ColorIndex = 41
            m = Nothing

        Next n
        MyXl.Application.Cells(Riga, 1).Value = "Saldi contabili :"
        With rrcd1
            ' The dates become text through Visual Basic's default date conversion, so their
            ' format follows the current culture.
            MyXl.Application.Cells(Riga, 2).Value = "Dal " & DateStart & " al " & DateEnd
        End With
        Riga = Riga + 1
        RigaInizioSConto = 0
        RigaInizioConto = 0
        ' From here to the end of the sub, a statement that raises an error is skipped and
        ' execution continues with the next one, so a failed Excel call or field read leaves that
        ' cell unchanged instead of stopping the report.
        On Error Resume Next
        Do While rrcd1.EOF = False
            With rrcd1
                If rrcd1.EOF = True Then Exit Do

                'controllo se è cambiato il sottoconto
                If RaggruppaProgetto Or RaggruppaSede Or RaggruppaValuta Then
                    ' Subtotals by dettagli are kept only when a grouping flag is set; when IsNt
                    ' is true for RigaInizioSConto, the else branch just records the start row and
                    ' the key.
                    If IsNt(RigaInizioSConto) = False Then

                        'verifica se sottoconto o mastro sono cambiati 
                        If memoria_SConto <> rrcd1.Fields("dettagli").Value Or IsNt(memoria_SConto) Then

                            If RigaInizioSConto <= Riga Then
                                Riga = Riga + 1
                                For i = 1 To 16
                                    MyXl.Application.Cells(Riga, i).Select()
                                    MyXl.Application.Cells(Riga, i).Font.Bold = True
                                Next i

                                ' If no row lies between the start and the subtotal row, the start
                                ' moves up one so the range is not reversed; e.g. start 8 with
                                ' Riga 7 becomes Riga 8, start 7, giving =sum(J7:J7).
                                If RigaInizioSConto = Riga Then
                                    RigaInizioSConto = Riga - 1
                                End If

                                ' Column J holds each detail row's euro balance (H minus I), so
                                ' the subtotal sums that column from the group start to the row
                                ' above.
                                Stringa4 = "=sum(J" & RigaInizioSConto & ":J" & Riga - 1 & ")"

                                MyXl.Application.Cells(Riga, 3).Value = "Totale " & memoria_SConto
                                MyXl.Application.Cells(Riga, 10).Value = Stringa4

                            End If
                            MyXl.Application.Cells(Riga, 10).Select()
                            MyXl.Application.Cells(Riga, 10).Font.Bold = True
                            f = MyXl.Application.Selection.Font
                            f.NAME = "Times New Roman"
                            f.Size = 10
                            f = Nothing
                            ' The next subtotal range starts just below this subtotal row.
                            RigaInizioSConto = Riga + 1
                            memoria_SConto = CStr(rrcd1.Fields("dettagli").Value)
                        End If
                    Else
                        RigaInizioSConto = Riga
                        memoria_SConto = CStr(rrcd1.Fields("dettagli").Value)
                    End If
                End If
                ' This check runs after the dettagli check, so when both keys change the subtotal
                ' row is written before the account total.
                If memoria_Conto <> rrcd1.Fields("sottogruppi").Value Or IsNt(memoria_Conto) Then
                    If IsNt(RigaInizioConto) = False Then

                        Riga = Riga + 1
                        'scrive il totale del sottoconto
                        Stringa1 = "=sum(E" & RigaInizioConto & ":E" & Riga - 1 & ")"
                        Stringa2 = "=sum(F" & RigaInizioConto & ":F" & Riga - 1 & ")"
                        Stringa3 = "=sum(H" & RigaInizioConto & ":H" & Riga - 1 & ")"
                        Stringa4 = "=sum(I" & RigaInizioConto & ":I" & Riga - 1 & ")"
                        ' The recordset is already on the first record of the new group, so it
                        ' steps back one to label the total with the previous record's BudgetItem,
                        ' then moves forward again.
                        rrcd1.MovePrevious()
                        MyXl.Application.Cells(Riga, 1).Value = rrcd1.Fields("BudgetItem").Value
                        rrcd1.MoveNext()

                        For i = 1 To 16
                            MyXl.Application.Cells(Riga, i).Select()
                            MyXl.Application.Cells(Riga, i).Font.Bold = True
                        Next i

                        MyXl.Application.Cells(Riga, 2).Value = "Totale  " & memoria_Conto
                        MyXl.Application.Cells(Riga, 5).Value = Stringa1
                        MyXl.Application.Cells(Riga, 6).Value = Stringa2
                        MyXl.Application.Cells(Riga, 8).Value = Stringa3
                        MyXl.Application.Cells(Riga, 9).Value = Stringa4
                    End If
                    ' PrIntestazione_Conto_Saldi is called before memoria_Conto takes the new key
                    ' and before the column heading row is written.
                    PrIntestazione_Conto_Saldi()
                    memoria_Conto = CStr(rrcd1.Fields("sottogruppi").Value)
                    Riga = Riga + 1
                    For n = 1 To 16
                        MyXl.Application.Cells(Riga, n).Select()
                        MyXl.Application.Cells(Riga, n).Font.Bold = True
                        f = MyXl.Application.Selection.Font
                        f.NAME = "Times New Roman"
                        f.Size = 8
                        f = Nothing

                        m = MyXl.Application.Selection.Interior
                        m.ColorIndex = 33
                        m = Nothing

                    Next n
                    ' Headings run from column 2 to 11 and match the detail layout below: amounts
                    ' in E and F, their difference in G, euro amounts in H and I, their difference
                    ' in J, then the project.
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
                    Riga = Riga + 1
                    ' The subtotal range starts on the row after the headings; the first detail
                    ' row goes one row further down, leaving that row empty.
                    RigaInizioSConto = Riga
                End If
                Riga = Riga + 1
                Colonna = 1
                ' Detail row: fields 9 to 13 fill columns B to F by position, so the query's
                ' column order decides what lands under each heading.
                MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields("BudgetItem").Value
                For n = 9 To 13
                    Colonna = Colonna + 1
                    MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields(n).Value
                Next n
                Colonna = Colonna + 1
                ' Column G is a formula, E minus F, on the same row.
                MyXl.Application.Cells(Riga, Colonna).Value = "=E" & Riga & "-F" & Riga
                MyXl.Application.Cells(Riga, Colonna).Select()
                MyXl.Application.Cells(Riga, Colonna).Font.Bold = True

                For n = 14 To 15
                    Colonna = Colonna + 1
                    MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields(n).Value
                Next n
                Colonna = Colonna + 1
                MyXl.Application.Cells(Riga, Colonna).Value = "=H" & Riga & "-I" & Riga

                ' Optional columns are appended after J in order, so the site lands in K when
                ' project grouping is off and in L when it is on.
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


                .MoveNext()
            End With

        Loop


        ' After the loop the recordset is at EOF; MovePrevious returns to the last record so the
        ' closing total carries its BudgetItem.
        Riga = Riga + 1
        rrcd1.MovePrevious()
        MyXl.Application.Cells(Riga, 1).Value = rrcd1.Fields("BudgetItem").Value
        rrcd1.MoveNext()
        For i = 1 To 16
            MyXl.Application.Cells(Riga, i).Select()
            MyXl.Application.Cells(Riga, i).Font.Bold = True
        Next i
        ' The closing total takes RigaInizioSConto as the start of its range and the last account
        ' key as its label; e.g. start 12 and Riga 20 give =sum(E12:E19).
        If IsNt(RigaInizioSConto) = False Then
            For i = 1 To 16
                MyXl.Application.Cells(Riga, i).Select()
                MyXl.Application.Cells(Riga, i).Font.Bold = True
            Next i
            MyXl.Application.Cells(Riga, 2).Value = "Totale  " & memoria_Conto
            If RigaInizioSConto = Riga Then
                RigaInizioSConto = Riga - 1
            End If

            Stringa1 = "=sum(E" & RigaInizioSConto & ":E" & Riga - 1 & ")"
            Stringa2 = "=sum(F" & RigaInizioSConto & ":F" & Riga - 1 & ")"
            Stringa3 = "=sum(H" & RigaInizioSConto & ":H" & Riga - 1 & ")"
            Stringa4 = "=sum(I" & RigaInizioSConto & ":I" & Riga - 1 & ")"

            MyXl.Application.Cells(Riga, 5).Value = Stringa1
            MyXl.Application.Cells(Riga, 6).Value = Stringa2
            MyXl.Application.Cells(Riga, 8).Value = Stringa3
            MyXl.Application.Cells(Riga, 9).Value = Stringa4
        End If


        'memorizzo il numero di totali conto
        z2 = z2 + 1
        ' z2 counts stored total rows, so the first slot used is index 1.
        ArrayRigheTotaliConti(z2) = Riga

        ' The grand total, two rows below, adds the rows stored in ArrayRigheTotaliMastri from 1
        ' to z1; e.g. z1 = 3 with rows 15, 30 and 42 gives =E15+E30+E42.
        If IsNt(z1) = False Then
            Riga = Riga + 2
            For i = 1 To 16
                MyXl.Application.Cells(Riga, i).Select()
                MyXl.Application.Cells(Riga, i).Font.Bold = True
            Next i

            MyXl.Application.Cells(Riga, 2).Value = "Totale  " & memoria_Mastro
            'ciclo per totali Mastro
            Stringa1 = "=E" & ArrayRigheTotaliMastri(1)
            Stringa2 = "=F" & ArrayRigheTotaliMastri(1)
            Stringa3 = "=H" & ArrayRigheTotaliMastri(1)
            Stringa4 = "=I" & ArrayRigheTotaliMastri(1)

            If z1 > 1 Then
                For n = 2 To z1
                    Stringa1 = Stringa1 & "+E" & ArrayRigheTotaliMastri(n)
                    Stringa2 = Stringa2 & "+F" & ArrayRigheTotaliMastri(n)
                    Stringa3 = Stringa3 & "+H" & ArrayRigheTotaliMastri(n)
                    Stringa4 = Stringa4 & "+I" & ArrayRigheTotaliMastri(n)
                Next
            End If
            MyXl.Application.Cells(Riga, 5).Value = Stringa1
            MyXl.Application.Cells(Riga, 6).Value = Stringa2
            MyXl.Application.Cells(Riga, 8).Value = Stringa3
            MyXl.Application.Cells(Riga, 9).Value = Stringa4

            ' Counter and array are cleared so a later run starts with no stored rows.
            z1 = 0
            For i = 0 To 500
                ArrayRigheTotaliMastri(i) = 0
            Next i
        End If

    End Sub
End Module
