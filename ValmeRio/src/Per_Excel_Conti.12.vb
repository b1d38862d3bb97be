' Writes the records of rrcd1, from its current position to the end, into the Excel sheet behind
' MyXl as a ledger. Each record gets one row, and each row is followed by rows naming the other
' accounts of the same transaction. While reading, it keeps the current currency description,
' project, site and "dettagli" value in shared module variables. It calls Intestazione_BI_Dettagli
' whenever a grouping enabled through VariabiliComuni changes. Running balances in columns J and M
' are Excel formulas chained to the previous entry row, not computed values. After the last record
' it appends a subtotal row, an account total row and a ledger total row, built from row numbers
' kept in ArrayRigheTotaliConti and ArrayRigheTotaliMastri.
Partial Module Per_Excel_Conti

    Public Sub Crea_Excel_MastriRendiconto_Cp()

        ' Because = binds tighter than Or, this exits when rrcd1 is at EOF or at BOF, so an
        ' exhausted or empty recordset writes nothing.
        If rrcd1.EOF Or rrcd1.BOF = True Then Exit Sub

        z1 = 0
        z2 = 0
        z3 = 0
        N = 0
        i = 0
        Riga = 0
        Colonna = 1

        Riga = 0
        Colonna = 1
        RigaInizioMastro = 0
        RigaInizioConto = 0
        RigaInizioSConto = 0
        RigaInizioProgetto = 0
        rigaInizioValuta = 0
        rigaInizioSede = 0

        ' Indices 0 to 500 are cleared; the totals code later reads these arrays from index 1 up
        ' to z2 or z1.
        For i = 0 To 500
            ArrayRigheTotaliConti(i) = 0
        Next i

        For i = 0 To 500
            ArrayRigheTotaliMastri(i) = 0
        Next i

        ' With empty and zero memories, the first record normally counts as a change in each
        ' enabled grouping check below.
        memoria_Mastro = ""
        memoria_Conto = ""
        memoria_SConto = ""
        MemoriaValutaDes = ""
        MemoriaProgetto = 0
        MemoriaSede = 0

        'Excel ***************************************************************
        'Excel ***************************************************************

        On Error Resume Next

        ' From here on, a failing Excel or field access does not stop the sub; execution moves to
        ' the next statement. rs4 is reused for every counter-account query and is closed after
        ' each one.
        Dim rs4 As New ADODB.Recordset
        ' RigaMovimento holds the row of the last written entry. RigaUltima holds the last row
        ' used by the previous record, including its counter-account lines. Together they choose
        ' RigaSaldo.
        Dim RigaMovimento As Long = 0
        Dim RigaUltima As Long = 0
        Dim RigaSaldo As Long = 0
        While Not rrcd1.EOF
            With rrcd1

                If rrcd1.EOF Then Exit While

                ' When grouping by currency, a change of descrizione also updates the project,
                ' site and dettagli memories from this record, so the later checks compare against
                ' this record's own values.
                If IsNothing.IsNt(VariabiliComuni.RaggruppaValuta) = False Then
                    If MemoriaValutaDes <> rrcd1.Fields("descrizione").Value Or IsNothing.IsNt(MemoriaValutaDes) Then
                        Intestazione_BI_Dettagli()
                        memoria_SConto = rrcd1.Fields("dettagli").Value
                        RigaInizioSConto = Riga
                        MemoriaValutaDes = rrcd1.Fields("descrizione").Value
                        MemoriaProgetto = rrcd1.Fields("idprogetto").Value
                        MemoriaSede = rrcd1.Fields("IdSedeCompetenza").Value
                    End If
                End If

                ' Project grouping refreshes the currency and project memories but leaves the site
                ' memory as it was.
                If IsNothing.IsNt(VariabiliComuni.RaggruppaProgetto) = False Then
                    If MemoriaProgetto <> rrcd1.Fields("idprogetto").Value Or IsNothing.IsNt(MemoriaProgetto) Then
                        Intestazione_BI_Dettagli()
                        memoria_SConto = rrcd1.Fields("dettagli").Value
                        RigaInizioSConto = Riga
                        MemoriaValutaDes = rrcd1.Fields("descrizione").Value
                        MemoriaProgetto = rrcd1.Fields("idprogetto").Value
                    End If
                End If

                ' Site grouping refreshes only the site and dettagli memories.
                If IsNothing.IsNt(VariabiliComuni.RaggruppaSede) = False Then
                    If MemoriaSede <> rrcd1.Fields("IdSedeCompetenza").Value Or IsNothing.IsNt(MemoriaSede) Then
                        Intestazione_BI_Dettagli()
                        memoria_SConto = rrcd1.Fields("dettagli").Value
                        RigaInizioSConto = Riga
                        MemoriaSede = rrcd1.Fields("IdSedeCompetenza").Value
                    End If
                End If

                ' A change of dettagli always calls Intestazione_BI_Dettagli. When any grouping is
                ' on, it also refreshes the currency, project and site memories. Both branches
                ' then record the current Riga as the start of the block that the final subtotal
                ' sums.
                If memoria_SConto <> rrcd1.Fields("dettagli").Value Or IsNothing.IsNt(memoria_SConto) Then
                    If IsNothing.IsNt(VariabiliComuni.RaggruppaSede) = False Or IsNothing.IsNt(VariabiliComuni.RaggruppaProgetto) = False Or IsNothing.IsNt(VariabiliComuni.RaggruppaValuta) = False Then
                        Intestazione_BI_Dettagli()
                        MemoriaValutaDes = rrcd1.Fields("descrizione").Value
                        MemoriaProgetto = rrcd1.Fields("idprogetto").Value
                        MemoriaSede = rrcd1.Fields("IdSedeCompetenza").Value
                    Else
                        Intestazione_BI_Dettagli()
                    End If
                    memoria_SConto = rrcd1.Fields("dettagli").Value
                    RigaInizioSConto = Riga
                End If

                Riga = Riga + 1
                Colonna = 1

                RigaSaldo = Riga - 1
                If RigaUltima = Riga - 1 Then RigaSaldo = RigaMovimento
                RigaMovimento = Riga

                MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields("BudgetItem").Value

                For N = 7 To 14
                    Colonna = Colonna + 1
                    MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields(N).Value
                Next N

                ' After the loop N is 15, so field 15 lands in column J first and is then replaced
                ' by the formula.
                Colonna = Colonna + 1
                MyXl.Application.Cells(Riga, Colonna).Select()
                MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
                MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields(N).Value

                ' Column J is the previous entry row's J plus debit minus credit. For Riga 10 the
                ' formula is "=J9 + H10-I10".
                MyXl.Application.Cells(Riga, Colonna).Value = "=J" & RigaSaldo & " + H" & Riga & "-I" & Riga

                ' Fields 15 and 16 go to columns K and L, the pair of amounts behind the balance
                ' in column M.
                For N = 15 To 16
                    Colonna = Colonna + 1
                    MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields(N).Value
                Next N

                Colonna = Colonna + 1
                MyXl.Application.Cells(Riga, Colonna).Select()
                MyXl.Application.Cells(Riga, Colonna).Font.Bold = True

                ' The same chaining applies to K minus L: for Riga 13 and RigaSaldo 10 it gives
                ' "=M10 + K13-L13".
                MyXl.Application.Cells(Riga, Colonna).Value = "=M" & RigaSaldo & " + K" & Riga & "-L" & Riga

                ' Column N shows "No" when IsNothing.IsNt reports Spunta as empty and "Yes"
                ' otherwise; in the Yes branch the field value written first is overwritten.
                If IsNothing.IsNt(rrcd1.Fields("Spunta").Value) Then
                    Colonna = Colonna + 1
                    MyXl.Application.Cells(Riga, Colonna).Value = "No"
                Else
                    Colonna = Colonna + 1
                    MyXl.Application.Cells(Riga, Colonna).Select()
                    MyXl.Application.Cells(Riga, Colonna).Font.Bold = True
                    MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields(N).Value
                    MyXl.Application.Cells(Riga, Colonna).Value = "Yes"
                End If

                ' Field 19 goes to column O. Fields 20 to 22 are not written, and fields from 23
                ' onward fill columns P onward in recordset order.
                For N = 19 To 19
                    Colonna = Colonna + 1
                    MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields(N).Value
                Next N

                For N = 23 To rrcd1.Fields.Count - 1
                    Colonna = Colonna + 1
                    MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields(N).Value
                Next N

                ' Field 9 serves as the transaction number and idsede as the site for finding the
                ' other lines of the same double-entry transaction.
                If Not IsNothing.IsNt(rrcd1.Fields(9).Value) And Not IsNothing.IsNt(rrcd1.Fields("idsede").Value) Then

                    With rs4
                        ' The query returns the account name of every partitadoppia line with that
                        ' transaction number and site.
                        sql = " select nomeconto from"
                        sql = sql & vbCrLf & " partitadoppia"
                        sql = sql & vbCrLf & " inner join conti on partitadoppia.idconto = conti.idconto"
                        sql = sql & vbCrLf & " where "
                        sql = sql & vbCrLf & " numerotransazione = " & rrcd1.Fields(9).Value
                        sql = sql & vbCrLf & " and"
                        sql = sql & vbCrLf & " partitadoppia.idsede =" & rrcd1.Fields("idsede").Value
                        .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                        ' Each line whose account name differs from field 6 gets its own row below
                        ' the entry, labelled in column E according to Id_LinguaClient. These rows
                        ' advance Riga, which RigaUltima then records.
                        While .State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not .EOF

                            ' From here, errors jump to L3, whose Resume Next continues at the
                            ' statement after the failing one; this handler stays in force for the
                            ' rest of the sub.
                            On Error GoTo L3

                            If Not .Fields("nomeconto").Value = rrcd1.Fields(6).Value Then
                                Riga = Riga + 1
                                Select Case Id_LinguaClient
                                    Case "IT"
                                        MyXl.Application.Cells(Riga, 5).Value = "C/Partita " & .Fields("nomeconto").Value
                                    Case Else
                                        MyXl.Application.Cells(Riga, 5).Value = "C/Account " & .Fields("nomeconto").Value
                                End Select
                            End If

                            .MoveNext()

                        End While

                        ' Closing rs4 lets the same object open the next record's query.
                        .Close()
                    End With

                End If

                RigaUltima = Riga
                .MoveNext()
            End With
        End While

        ' The subtotal goes on the row after the last one used. MovePrevious steps back from EOF
        ' to the last record to copy its BudgetItem, and MoveNext returns to EOF.
        Riga = Riga + 1
        rrcd1.MovePrevious()
        MyXl.Application.Cells(Riga, 1).Value = rrcd1.Fields("BudgetItem").Value
        rrcd1.MoveNext()

        For i = 1 To 16
            MyXl.Application.Cells(Riga, i).Select()
            MyXl.Application.Cells(Riga, i).Font.Bold = True
        Next i

        Select Case Id_LinguaClient
            Case "IT"
                MyXl.Application.Cells(Riga, 5).Value = "Totale  " & memoria_SConto
            Case Else
                MyXl.Application.Cells(Riga, 5).Value = "Total " & memoria_SConto
        End Select

        ' If the block started on the row now holding the total, the start moves up one so the
        ' sums do not include their own cell.
        If RigaInizioSConto = Riga Then RigaInizioSConto = Riga - 1

        ' Example: a block starting at row 5 with the total at row 12 gives "=sum(H5:H11)";
        ' columns I, K and L follow the same pattern.
        Stringa1 = "=sum(H" & RigaInizioSConto & ":H" & Riga - 1 & ")"
        Stringa2 = "=sum(I" & RigaInizioSConto & ":I" & Riga - 1 & ")"
        Stringa3 = "=sum(K" & RigaInizioSConto & ":K" & Riga - 1 & ")"
        Stringa4 = "=sum(L" & RigaInizioSConto & ":L" & Riga - 1 & ")"

        MyXl.Application.Cells(Riga, 8).Value = Stringa1
        MyXl.Application.Cells(Riga, 9).Value = Stringa2
        MyXl.Application.Cells(Riga, 11).Value = Stringa3
        MyXl.Application.Cells(Riga, 12).Value = Stringa4

        ' The subtotal row is stored at index z2 of ArrayRigheTotaliConti for the account total
        ' below.
        z2 = z2 + 1

        ArrayRigheTotaliConti(z2) = Riga

        If Not IsNothing.IsNt(z2) Then
            On Error Resume Next
            ' The account total sits two rows below the subtotal.
            Riga = Riga + 2
            For i = 1 To 16
                MyXl.Application.Cells(Riga, i).Select()
                MyXl.Application.Cells(Riga, i).Font.Bold = True
            Next i

            Stringa1 = ""
            Stringa2 = ""
            Stringa3 = ""
            Stringa4 = ""

            MyXl.Application.Cells(Riga, 5).Value = "Totale  " & memoria_Conto
            Stringa1 = "="
            Stringa2 = "="
            Stringa3 = "="
            Stringa4 = "="

            ' The account total adds the subtotal rows stored at indices 1 to z2: rows 12 and 30
            ' give "=H12+H30", and likewise for I, K and L.
            If Not IsNothing.IsNt(ArrayRigheTotaliConti(1)) Then
                Stringa1 = Stringa1 & "H" & ArrayRigheTotaliConti(1)
                Stringa2 = Stringa2 & "I" & ArrayRigheTotaliConti(1)
                Stringa3 = Stringa3 & "K" & ArrayRigheTotaliConti(1)
                Stringa4 = Stringa4 & "L" & ArrayRigheTotaliConti(1)
            End If

            If z2 > 1 Then

                For N = 2 To z2

                    If Not IsNothing.IsNt(ArrayRigheTotaliConti(N)) Then

                        Stringa1 = Stringa1 & "+H" & ArrayRigheTotaliConti(N)
                        Stringa2 = Stringa2 & "+I" & ArrayRigheTotaliConti(N)

                        Stringa3 = Stringa3 & "+K" & ArrayRigheTotaliConti(N)
                        Stringa4 = Stringa4 & "+L" & ArrayRigheTotaliConti(N)

                    End If

                Next

            End If

            MyXl.Application.Cells(Riga, 8).Value = Stringa1
            MyXl.Application.Cells(Riga, 9).Value = Stringa2
            MyXl.Application.Cells(Riga, 11).Value = Stringa3
            MyXl.Application.Cells(Riga, 12).Value = Stringa4

            ' The account total row is stored for the ledger total, and then the account list and
            ' z2 are cleared.
            z1 = z1 + 1

            ArrayRigheTotaliMastri(z1) = Riga

            z2 = 0

            For i = 0 To 500
                ArrayRigheTotaliConti(i) = 0
            Next i

        End If
LBL_AvantiStampa2:
        ' The ledger total, two rows further down, chains the stored account total rows the same
        ' way; with a single one it is just "=H" followed by that row. z1 and the array are reset
        ' afterwards.
        If Not IsNothing.IsNt(z1) Then

            Riga = Riga + 2

            For i = 1 To 16
                MyXl.Application.Cells(Riga, i).Select()
                MyXl.Application.Cells(Riga, i).Font.Bold = True
            Next i

            MyXl.Application.Cells(Riga, 5).Value = "Totale  " & memoria_Mastro

            Stringa1 = "=H" & ArrayRigheTotaliMastri(1)
            Stringa2 = "=I" & ArrayRigheTotaliMastri(1)
            Stringa3 = "=K" & ArrayRigheTotaliMastri(1)
            Stringa4 = "=L" & ArrayRigheTotaliMastri(1)

            If z1 > 1 Then

                For N = 2 To z1

                    Stringa1 = Stringa1 & "+H" & ArrayRigheTotaliMastri(N)
                    Stringa2 = Stringa2 & "+I" & ArrayRigheTotaliMastri(N)

                    Stringa3 = Stringa3 & "+K" & ArrayRigheTotaliMastri(N)
                    Stringa4 = Stringa4 & "+L" & ArrayRigheTotaliMastri(N)

                Next N

            End If

            MyXl.Application.Cells(Riga, 8).Value = Stringa1
            MyXl.Application.Cells(Riga, 9).Value = Stringa2
            MyXl.Application.Cells(Riga, 11).Value = Stringa3
            MyXl.Application.Cells(Riga, 12).Value = Stringa4

            z1 = 0

            For i = 0 To 500
                ArrayRigheTotaliMastri(i) = 0
            Next i

        End If
Esci:
        Exit Sub
' L3 is the handler installed inside the counter-account loop.
L3:
        Resume Next

    End Sub

End Module
