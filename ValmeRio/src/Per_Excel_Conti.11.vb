' Fills the Excel sheet held by GestisciExcel with one row per record of the rrcd1 recordset. Each
' row gets budget and actual figures, two running-balance formulas, a Yes/No flag and extra
' fields. When a record carries a transaction number and sede, rows for its counterpart entries
' from partitadoppia are added. Riga and Colonna act as a write cursor, and they, the carried
' totals and the remembered keys are module-level state reset at the start. ParzialeSConto,
' TotaleSConto, TotaleConto and TotaleMastro run once, in that order, after the last record.
Partial Module Per_Excel_Conti

    ' variabili di EXCEL 

    ' variabili aggiuntive Rip=Riportato Segue=Segue

    Sub Crea_Excel_MastriNewDettagli_Cp()

        ' An empty recordset (EOF or BOF at entry) writes nothing and also skips the closing
        ' routines at the end.
        If rrcd1.EOF Or rrcd1.BOF Then Exit Sub

        z1 = 0
        z2 = 0
        z3 = 0

        N = 0
        i = 0

        Riga = 0
        Colonna = 1

        Riga = 0
        Colonna = 1
        ' Carried totals, start rows and remembered keys are reset so values left by a previous
        ' run do not flow into this sheet.
        Segue = 0
        RipSContoDv = 0
        RipSContoAv = 0
        RipSContoD = 0
        RipSContoA = 0
        RipSConto = 0
        RipSContoV = 0
        RipMastroDv = 0
        RipMastroAv = 0
        RipMastroD = 0
        RipMastroA = 0
        'SOTTOCONTI
        RipSContoV = 0
        RipContoDv = 0
        RipContoAv = 0

        RipContoD = 0
        RipContoA = 0
        RipConto = 0
        RipContoV = 0
        Ffflag = 0
        RigaInizioMastro = 0
        RigaInizioConto = 0
        RigaInizioSConto = 0
        RigaInizioProgetto = 0
        rigaInizioValuta = 0
        rigaInizioSede = 0
        memoria_Mastro = ""
        memoria_Conto = ""
        memoria_SConto = ""
        MemoriaValutaDes = ""
        MemoriaProgetto = 0
        MemoriaSede = 0
        MemoriaSedeAmm = 0

        ' From here errors are ignored and execution continues; inside the counterpart loop this
        ' is switched to a jump to L1.
        On Error Resume Next


        ' One recordset object serves every record's counterpart query; it is closed at L1 so the
        ' next record can open it again.
        Dim rrtransa5 As New ADODB.Recordset


        While rrcd1.EOF = False

            With rrcd1

                If rrcd1.EOF Then Exit While
                '##############TITOLO AZIENDALE

                Intestazione_Excel()

                Riga = Riga + 1
                Colonna = 1

                GestisciExcel.MyXl.Application.Cells(Riga, Colonna).Value = rrcd1("BudgetItem").Value

                ' Fields 7 to 14 fill columns B to I, so field 13 lands in H and field 14 in I,
                ' the two columns the J formula reads.
                For N = 7 To 14    'Budget

                    Colonna = Colonna + 1
                    GestisciExcel.MyXl.Application.Cells(Riga, Colonna).Value = rrcd1(N).Value

                Next


                ' After the loop N is 15 and Colonna is 10, column J.
                Colonna = Colonna + 1

                GestisciExcel.MyXl.Application.Cells(Riga, Colonna).Select()
                GestisciExcel.MyXl.Application.Cells(Riga, Colonna).Font.Bold = True


                GestisciExcel.MyXl.Application.Cells(Riga, Colonna).Value = rrcd1(N).Value

                ' Running balance: with Riga 5 this writes =J4 + H5-I5, the row above's balance
                ' plus H minus I, replacing the value written just before.
                GestisciExcel.MyXl.Application.Cells(Riga, Colonna).Value = "=J" & Riga - 1 & " + H" & Riga & "-I" & Riga


                'ACTUAL
                'TOTALE
                For N = 15 To 16

                    ' Fields 15 and 16 go to columns K and L.
                    Colonna = Colonna + 1
                    GestisciExcel.MyXl.Application.Cells(Riga, Colonna).Value = rrcd1(N).Value

                Next



                ' Column M keeps a second running balance built from K and L in the same way as J.
                Colonna = Colonna + 1

                GestisciExcel.MyXl.Application.Cells(Riga, Colonna).Select()
                GestisciExcel.MyXl.Application.Cells(Riga, Colonna).Font.Bold = True

                ' = M5 + K5 - L5
                GestisciExcel.MyXl.Application.Cells(Riga, Colonna).Value = "=M" & Riga - 1 & " + K" & Riga & "-L" & Riga

                'SPUNTA


                If IsNt(rrcd1("Spunta").Value) Then

                    ' Column N gets No or Yes depending on IsNt for Spunta; both branches advance
                    ' Colonna by one so the later columns stay aligned.
                    Colonna = Colonna + 1
                    GestisciExcel.MyXl.Application.Cells(Riga, Colonna).Value = "No"


                Else
                    Colonna = Colonna + 1

                    GestisciExcel.MyXl.Application.Cells(Riga, Colonna).Select()
                    GestisciExcel.MyXl.Application.Cells(Riga, Colonna).Font.Bold = True

                    GestisciExcel.MyXl.Application.Cells(Riga, Colonna).Value = rrcd1(N).Value
                    GestisciExcel.MyXl.Application.Cells(Riga, Colonna).Value = "Yes"

                End If

                ' Fields 18 and 19 go to columns O and P.
                For N = 18 To 19

                    Colonna = Colonna + 1
                    GestisciExcel.MyXl.Application.Cells(Riga, Colonna).Value = rrcd1(N).Value

                Next


                'CAMPI LIBERI
                For N = 23 To rrcd1.Fields.Count - 1

                    ' Fields 23 to the last go to column Q onward; with fewer than 24 fields this
                    ' loop writes nothing.
                    Colonna = Colonna + 1
                    GestisciExcel.MyXl.Application.Cells(Riga, Colonna).Value = rrcd1(N).Value
                Next

                '------------------------
                '---- SOTTOCONTI VOCI--
                '-----------------------


                ' TRANSAZIONI/PARTITE DOPPIE PER SOTTOCONTI


                ' selezionare per valori DI DETTAGLIO


                If Not IsNt(rrcd1("numerotransazione").Value) And Not IsNt(rrcd1("idsede").Value) Then


                    ' Both keys pass through CLng and are concatenated into the SQL text that
                    ' selects the counterpart entries of the same transaction and sede.
                    With rrtransa5
                        sql = " select gruppicoge.budgetitem, gruppicoge.dettagli," & _
                              " conti.contoreport,conti.nomeconto from"
                        sql = sql & vbCrLf & " partitadoppia"
                        sql = sql & vbCrLf & " inner join gruppicoge on partitadoppia.idgruppo = gruppicoge.idgruppo"
                        sql = sql & vbCrLf & " inner join conti on partitadoppia.idconto = conti.idconto"
                        sql = sql & vbCrLf & " where "
                        sql = sql & vbCrLf & " numerotransazione = " & CLng(rrcd1("numerotransazione").Value)
                        sql = sql & vbCrLf & " and"
                        sql = sql & vbCrLf & " partitadoppia.idsede =" & CLng(rrcd1("idsede").Value)

                        .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                        While Not .EOF
                            ' Any error while walking the counterparts jumps to L1, dropping the
                            ' remaining rows.
                            On Error GoTo L1

                            'sconto

                            If Not .Fields("dettagli").Value = rrcd1.Fields(6).Value Then


                                ' Counterparts whose dettagli equals field 6 of the current record
                                ' are skipped. The first one kept shares the main record's row;
                                ' Riga then advances so each further one gets its own row with J
                                ' and M formulas continuing the balances.
                                Colonna = 10
                                GestisciExcel.MyXl.Application.Cells(Riga, Colonna).Select()
                                GestisciExcel.MyXl.Application.Cells(Riga, Colonna).Font.Bold = True

                                GestisciExcel.MyXl.Application.Cells(Riga, Colonna).Value = rrcd1.Fields(15).Value
                                GestisciExcel.MyXl.Application.Cells(Riga, Colonna).Value = "=J" & Riga - 1 & " + H" & Riga & "-I" & Riga

                                'ACTUAL
                                'TOTALE
                                Colonna = 13

                                GestisciExcel.MyXl.Application.Cells(Riga, Colonna).Select()
                                GestisciExcel.MyXl.Application.Cells(Riga, Colonna).Font.Bold = True

                                'SALDO APERTURA
                                GestisciExcel.MyXl.Application.Cells(Riga, Colonna).Value = "=M" & Riga - 1 & " + K" & Riga & "-L" & Riga

                                '##############
                                GestisciExcel.MyXl.Application.Cells(Riga, 25).Value = .Fields("BudgetItem").Value

                                'conto 
                                GestisciExcel.MyXl.Application.Cells(Riga, 26).Value = .Fields("ContoReport").Value
                                'sottoconto

                                Select Case Id_LinguaClient

                                    ' Column AA gets the group detail and AB the account name,
                                    ' prefixed C/Partita for IT and C/Account for any other
                                    ' language.
                                    Case "IT"
                                        GestisciExcel.MyXl.Application.Cells(Riga, 27).Value = "C/Partita " & .Fields("dettagli").Value

                                        'Conto descrizione
                                        GestisciExcel.MyXl.Application.Cells(Riga, 28).Value = "C/Partita " & .Fields("nomeconto").Value

                                    Case Else
                                        GestisciExcel.MyXl.Application.Cells(Riga, 27).Value = "C/Account " & .Fields("dettagli").Value

                                        GestisciExcel.MyXl.Application.Cells(Riga, 28).Value = "C/Account " & .Fields("nomeconto").Value

                                End Select


                                ' Scrive dati
                                Riga = Riga + 1

                            End If


                            '---------------
                            ' Fine sconto 
                            '----------------------

                            .MoveNext()

                        End While


' Reached after the last counterpart or on an error; error handling returns to Resume Next before
' the recordset is closed.
L1:
                        On Error Resume Next
                        .Close()


                    End With

                End If

                ' This MoveNext acts on rrcd1, since the inner With on rrtransa5 has already
                ' ended.
                .MoveNext()
            End With


        End While

        ParzialeSConto()

        TotaleSConto()

        TotaleConto()


        TotaleMastro()

    End Sub

End Module
