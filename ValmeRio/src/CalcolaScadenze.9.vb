Imports ADODB

Partial Module CalcolaScadenze

    ''' <summary>
    ''' The parameters hide the module fields of the same name. IDPagamento and idDebito may be
    ''' written back to the caller.
    ''' </summary>
    Sub Calcola_scadenza(ByRef idFornitore, ByRef ImportoDebito, ByRef ImportoDebitoVal, ByRef IdValuta, ByRef idDebito, ByRef DataEmissione, ByRef IDPagamento)
        'idFornitore = variabile che contiene l'ID del Fornitore
        'ImportoDebito = variabile che contiene l'Importo del debito da rateizzare. li deve essere compreso imponibile + iva
        'idValuta = id. della valuta dove contiene 1 = euro   2 = lira  3 = franchi        4 = dollari      5 = dracme

        'IDPagamento = variabile che contiene l' ID pagamento che regola il debito. Es.90 gg DF.BB  oppure Bonifico Bancario.
        ' DataEmissione = data dell'emissione della fattura su cui calcolare le scadenze.

        ' Tutto calcolato in euro per le macro su altri pcsu doc clienti e fornitori si calcolerà anche
        ' in valuta secondaria delta euro


        Dim Decine As Short
        Dim Scadenza As Short

        Dim f As Short
        Dim sqlContatto As String
        Dim sqlDecorrenza As String
        Dim sql7 As String
        Dim m As Short
        Dim Giorni As Short
        Dim mese As Short
        Dim anno As Short
        Dim ImportoResiduo As Decimal
        Dim ImportoResiduoVal As Decimal
        Dim dataInizio As Date
        ' Errors in the setup below are skipped, so missing rows leave defaults in place
        ' instead of stopping.
        On Error Resume Next
        If IsNothing.IsNt(ImportoDebito) Then Exit Sub
        ImportoResiduo = CType(ImportoDebito, Decimal)
        ImportoResiduoVal = CType(ImportoDebitoVal, Decimal)
        Dim rs6 As ADODB.Recordset = New Recordset()

        ' Without a payment id, the supplier's default from Contatti is used and returned to
        ' the caller.
        If IsNothing.IsNt(IDPagamento) Then
            sqlContatto = "select * from Contatti where idcontatto = " & idFornitore
            rs6.Open(sqlContatto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            IDPagamento = rs6.Fields("IDPagamento").Value
            rs6.Close()
        End If

        sql7 = "select * from CondizioniPagamento where idpagamento = " & IDPagamento
        ' rrcd7 must be closed on entry; it is closed again at L2.
        rrcd7.Open(sql7, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' An unknown payment id falls back to the first condition by idpagamento.
        If rrcd7.EOF Then
            rrcd7.Close()
            sql7 = "select * from CondizioniPagamento order by idpagamento"
            rrcd7.Open(sql7, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        End If

        Dim NrRate As Integer
        Dim NrRateOriginale As Integer = 0
        Dim primaRata As Integer
        NrRate = 0
        f = rrcd7.Fields("NrRate").Value
        NrRate = f
        ' vuole pagamento in due o piu rate il numero di rate e lo legge qui
        ' qui deve imputare solo le rate rimanebbti da pagare
        NrRateOriginale = NumeroRateFornitoriPagate(idDebito)
        ' The installment count read from NrRate is kept; the paid count returned for the
        ' debt only sets where the loop starts. f is kept at least 1.
        f = NrRate
        NrRate = f
        If f <= 0 Then f = 1
        ' Giorno to Giorno3 and mese1 to mese3 are module-level. When IDDecorrenza is empty
        ' they are set to 0.
        If Not IsNothing.IsNt(rrcd7.Fields("IDDecorrenza").Value) Then
            sqlDecorrenza = "select * from CondizioniPagamentoDecorrenza where iddecorrenza = " & rrcd7.Fields("IDDecorrenza").Value
            rs6.Open(sqlDecorrenza, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not rs6.EOF Then
                Giorno = rs6.Fields("GiornoScadenza").Value
                Giorno1 = rs6.Fields("GiornoScadenza1").Value
                Giorno2 = rs6.Fields("GiornoScadenza2").Value
                Giorno3 = rs6.Fields("GiornoScadenza3").Value
                If Not IsNothing.IsNt(rs6.Fields("mese1").Value) Then mese1 = rs6.Fields("mese1").Value Else mese1 = 0
                If Not IsNothing.IsNt(rs6.Fields("mese2").Value) Then mese2 = rs6.Fields("mese2").Value Else mese2 = 0
                If Not IsNothing.IsNt(rs6.Fields("mese3").Value) Then mese3 = rs6.Fields("mese3").Value Else mese3 = 0
            Else
                mese1 = 0
                mese2 = 0
                mese3 = 0
                Giorno = 0
                Giorno1 = 0
                Giorno2 = 0
                Giorno3 = 0
            End If
            rs6.Close()
        Else
            mese1 = 0
            mese2 = 0
            mese3 = 0
            Giorno = 0
            Giorno1 = 0
            Giorno2 = 0
            Giorno3 = 0
        End If

        Dim addMesi As Short
        Dim addGiorni As Short
        Dim dataArrivo As Date
        ' This drops any time part, so the dates are whole days.
        dataInizio = DateSerial(Year(DataEmissione), Month(DataEmissione), Day(DataEmissione))
        If NrRate = 0 Then NrRate = 1
        ' This makes the loop run at least once. When both counts are equal, it
        ' runs exactly once, for the last installment.
        If NrRateOriginale + 1 > NrRate Then NrRateOriginale = NrRate - 1
        Dim nomeTabella As String
        For m = NrRateOriginale + 1 To NrRate

            ' A failure while computing the date leaves the loop and skips the remaining
            ' installments.
            On Error GoTo L2
            ' This is the RataNr written. For example, m 3 gives 3.
            Scadenza = m
            ' Each installment number has its own days column, and 13 uses Oltre12. For m
            ' above 13, Decine keeps the value of the previous pass.
            Select Case m
                Case 1
                    Decine = rrcd7.Fields("Scadenza1").Value
                Case 2
                    Decine = rrcd7.Fields("Scadenza2").Value
                Case 3
                    Decine = rrcd7.Fields("Scadenza3").Value
                Case 4
                    Decine = rrcd7.Fields("Scadenza4").Value
                Case 5
                    Decine = rrcd7.Fields("Scadenza5").Value
                Case 6
                    Decine = rrcd7.Fields("Scadenza6").Value
                Case 7
                    Decine = rrcd7.Fields("Scadenza7").Value
                Case 8
                    Decine = rrcd7.Fields("Scadenza8").Value
                Case 9
                    Decine = rrcd7.Fields("Scadenza9").Value
                Case 10
                    Decine = rrcd7.Fields("Scadenza10").Value
                Case 11
                    Decine = rrcd7.Fields("Scadenza11").Value
                Case 12
                    Decine = rrcd7.Fields("Scadenza12").Value
                Case 13
                    Decine = rrcd7.Fields("Oltre12").Value
            End Select

            If Decine <> 0 Then

                ' Integer division gives whole 30-day months. For example, 95 days gives mese
                ' 3 and Giorni 5. When Decine is 0, mese is 0.
                mese = CShort(12 * Decine \ 360) ' trova i mesi esatti

            Else
                mese = 0
            End If

            Giorni = (Decine - mese * 30)

            ' qui arriva a capire quale sia la scadenza

            addGiorni = Day(dataInizio)
            addMesi = Month(dataInizio)
            anno = Year(dataInizio)

            ' This is an approximate roll-over that treats every month as 31 days. For
            ' example, day 25 plus 10 becomes day 4 of the next month. Months wrap past 12
            ' only once here.
            addGiorni = addGiorni + Giorni
            addMesi = addMesi + mese
            Select Case addGiorni
                Case Is > 31
                    addGiorni = addGiorni - 31
                    addMesi = addMesi + 1
            End Select
            Select Case addMesi
                Case Is > 12
                    addMesi = addMesi - 12
                    anno = anno + 1
            End Select

            ' fine del calcolo sulle scdenza in data arrivo
            ' versione 1.01

            If (Giorno = 0 And Giorno1 = 0 And Giorno2 = 0 And Giorno3 = 0) Then
            Else
                ' Fixed payment days take the first fixed day not before the computed one. The
                ' ranges assume Giorno < Giorno1 < Giorno2 < Giorno3; otherwise a range is
                ' empty. Past the last fixed day, the date moves to Giorno of the next month.
                ' For example, with days 10 and 25, day 14 becomes 25 and day 27 becomes 10 of
                ' the next month.
                If Giorno <> 0 And Giorno1 <> 0 And Giorno2 <> 0 And Giorno3 <> 0 Then

                    Select Case addGiorni
                        Case Is <= Giorno
                            addGiorni = Giorno
                        Case Giorno + 1 To Giorno1
                            addGiorni = Giorno1
                        Case Giorno1 + 1 To Giorno2
                            addGiorni = Giorno2
                        Case Giorno2 + 1 To Giorno3
                            addGiorni = Giorno3
                        Case Else
                            addGiorni = Giorno
                            addMesi = addMesi + 1
                            Select Case addMesi
                                ' mese1, mese2 and mese3 are tested in sequence, so
                                ' consecutive excluded months chain. Each match moves the date
                                ' to day 10 of the following month.
                                Case mese1
                                    addMesi = addMesi + 1
                                    addGiorni = 10
                            End Select
                            Select Case addMesi
                                Case mese2
                                    addMesi = addMesi + 1
                                    addGiorni = 10
                            End Select
                            Select Case addMesi
                                Case mese3
                                    addMesi = addMesi + 1
                                    addGiorni = 10
                            End Select
                    End Select

                End If
                If Giorno <> 0 And Giorno1 <> 0 And Giorno2 <> 0 And Giorno3 = 0 Then
                    Select Case addGiorni
                        Case Is <= Giorno
                            addGiorni = Giorno
                        Case Giorno + 1 To Giorno1
                            addGiorni = Giorno1
                        Case Giorno1 + 1 To Giorno2
                            addGiorni = Giorno2
                        Case Else
                            addGiorni = Giorno
                            addMesi = addMesi + 1
                            Select Case addMesi
                                Case mese1
                                    addMesi = addMesi + 1
                                    addGiorni = 10
                            End Select
                            Select Case addMesi
                                Case mese2
                                    addMesi = addMesi + 1
                                    addGiorni = 10
                            End Select
                            Select Case addMesi
                                Case mese3
                                    addMesi = addMesi + 1
                                    addGiorni = 10
                            End Select
                    End Select

                End If
                If Giorno <> 0 And Giorno1 <> 0 And Giorno2 = 0 And Giorno3 = 0 Then
                    Select Case addGiorni
                        Case Is <= Giorno
                            addGiorni = Giorno
                        Case Giorno + 1 To Giorno1
                            addGiorni = Giorno1
                        Case Else
                            addGiorni = Giorno
                            addMesi = addMesi + 1
                            Select Case addMesi
                                Case mese1
                                    addMesi = addMesi + 1
                                    addGiorni = 10
                            End Select
                            Select Case addMesi
                                Case mese2
                                    addMesi = addMesi + 1
                                    addGiorni = 10
                            End Select
                            Select Case addMesi
                                Case mese3
                                    addMesi = addMesi + 1
                                    addGiorni = 10
                            End Select
                    End Select

                End If


                ' This is a single Select, so at most one excluded-month shift happens here,
                ' and mese3 is not tested. The check after the If still applies.
                If Giorno <> 0 And Giorno1 = 0 And Giorno2 = 0 And Giorno3 = 0 Then
                    Select Case addGiorni
                        Case Is <= Giorno
                            addGiorni = Giorno
                        Case Else
                            addGiorni = Giorno
                            addMesi = addMesi + 1
                            Select Case addMesi
                                Case mese1
                                    addMesi = addMesi + 1
                                    addGiorni = 10
                                Case mese2
                                    addMesi = addMesi + 1
                                    addGiorni = 10
                                Case mese2
                                    addMesi = addMesi + 1
                                    addGiorni = 10
                            End Select
                    End Select

                End If

            End If

            ' altri controlli a differenza della scadenza clienti sono qui due gg di mese 9 10 luglio 90gg div fine
            ' in realta anche la scadenza sopra andrebbe corrette sopra ma devo verificare se cosi rispetta il 30 gg
            Select Case addMesi
                ' This applies even when no fixed days are set. At most one shift happens
                ' here.
                Case mese1
                    addMesi = addMesi + 1
                    addGiorni = 10
                Case mese2
                    addMesi = addMesi + 1
                    addGiorni = 10
                Case mese3
                    addMesi = addMesi + 1
                    addGiorni = 10
            End Select

            ' The shifts above can push the month to 13 or more; only 12 is subtracted, once.
            Select Case addMesi
                Case Is > 12
                    addMesi = addMesi - 12
                    anno = anno + 1
            End Select


            ' DateSerial(anno, m + 1, 0) is the last day of month m. Day 29 in February
            ' becomes 28 or 29. Day 30 becomes 31 in 31-day months, the month end in February,
            ' and stays 30 elsewhere. Day 31 always becomes the month end.
            Select Case addGiorni
                Case Is < 29
                    dataArrivo = DateSerial(anno, addMesi, addGiorni)
                Case 29
                    If addMesi <> 2 Then
                        dataArrivo = DateSerial(anno, addMesi, addGiorni)
                    Else
                        dataArrivo = DateSerial(anno, addMesi + 1, 0)
                    End If
                Case 30
                    Select Case addMesi
                        Case 1
                            dataArrivo = DateSerial(anno, addMesi + 1, 0)
                        Case 2
                            dataArrivo = DateSerial(anno, addMesi + 1, 0)
                        Case 3
                            dataArrivo = DateSerial(anno, addMesi + 1, 0)
                        Case 5
                            dataArrivo = DateSerial(anno, addMesi + 1, 0)
                        Case 7
                            dataArrivo = DateSerial(anno, addMesi + 1, 0)
                        Case 8
                            dataArrivo = DateSerial(anno, addMesi + 1, 0)
                        Case 10
                            dataArrivo = DateSerial(anno, addMesi + 1, 0)
                        Case 12
                            dataArrivo = DateSerial(anno, addMesi + 1, 0)
                        Case Else
                            dataArrivo = DateSerial(anno, addMesi, addGiorni)
                    End Select
                Case 31
                    dataArrivo = DateSerial(anno, addMesi + 1, 0)
            End Select
            On Error Resume Next
            If IsNothing.IsNt(dataArrivo) Then
                dataArrivo = DateSerial(anno, addMesi, addGiorni)
            End If
            ' NomeTabellaPagamento must be set before the call; it is concatenated into the
            ' SQL.
            nomeTabella = NomeTabellaPagamento
            If IsNothing.IsNt(idDebito) Then
                idDebito = rrcdScadenza.Fields("idDebito").Value
            End If
            ' max without GROUP BY returns one row. When the debt has no installments yet, the
            ' value is NULL and f keeps its earlier value.
            Dim rrcdTempScad As New Recordset
            sqlS = "select max(RataNr) as rataNr, max(RataNr) as NrRate from " & nomeTabella
            sqlS = sqlS & " where iddebito =  " & idDebito
            rrcdTempScad.Open(sqlS, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not rrcdTempScad.EOF Then
                If Not IsNothing.IsNt(rrcdTempScad.Fields("RataNr").Value) Then
                    primaRata = CInt(rrcdTempScad.Fields("RataNr").Value + 1)
                    f = rrcdTempScad.Fields("NrRate").Value + 1
                End If
            Else
                primaRata = 1
                f = primaRata
            End If
            On Error GoTo L3
            rrcdTempScad.Close()
            If IsNothing.IsNt(primaRata) Then
                primaRata = 1
            End If
            ' The row is keyed by debt and installment number, so an existing installment is
            ' overwritten instead of duplicated.
            sqlS = "select * from " & nomeTabella
            sqlS = sqlS & " where iddebito =  " & idDebito & " and RataNr = " & Scadenza
            On Error GoTo L3
            rrcdTempScad.Open(sqlS, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcdTempScad.EOF Then
                rrcdTempScad.AddNew()
            End If

            rrcdTempScad.Fields("DataPagamento").Value = DateSerial(Year(dataArrivo), Month(dataArrivo), Day(dataArrivo))
            rrcdTempScad.Fields("iddata").Value = DataEmissione
            rrcdTempScad.Fields("idDebito").Value = idDebito
            ' rcTemp must already be open on the invoice's transaction row. Currency,
            ' transaction, project and invoice number are copied from it.
            rrcdTempScad.Fields("IdValuta").Value = rcTemp.Fields("IdValuta").Value ' codice valuta
            rrcdTempScad.Fields("idFornitore").Value = idFornitore
            rrcdTempScad.Fields("NrRate").Value = f
            rrcdTempScad.Fields("RataNr").Value = Scadenza
            rrcdTempScad.Fields("idtransazione").Value = rcTemp.Fields("idtransazione").Value 'ID
            rrcdTempScad.Fields("idprogettorendiconto").Value = rcTemp.Fields("idprogettorendiconto").Value
            If Not IsNothing.IsNt(rcTemp.Fields("NumerofatturaAcquisto").Value) Then
                rrcdTempScad.Fields("Note").Value = "Scadenza " & rcTemp.Fields("NumerofatturaAcquisto").Value
            Else
                rrcdTempScad.Fields("Note").Value = "Scadenza " & rcTemp.Fields("numerotransazione").Value
            End If
            rrcdTempScad.Fields("IDPagamento").Value = IDPagamento

            ' Each installment is the total divided by NrRate and rounded to cents. The
            ' installment numbered NrRate also takes what is left of ImportoResiduo, so
            ' rounding cents land on the last one. For example, 100 over 3 gives 33.33 each,
            ' and if all three are written in this call the last becomes 33.34. ImportoResiduo
            ' starts from the amount passed in, the same one that is split.
            rrcdTempScad.Fields("ImportoPagamento").Value = Math.Round(ImportoDebito / NrRate, 2)

            rrcdTempScad.Fields("ImportoPagamentoVal").Value = Math.Round(ImportoDebitoVal / NrRate, 2)

            ImportoResiduo = ImportoResiduo - rrcdTempScad.Fields("ImportoPagamento").Value
            ImportoResiduoVal = ImportoResiduoVal - rrcdTempScad.Fields("ImportoPagamentoVal").Value
            If Scadenza = NrRate Then
                rrcdTempScad.Fields("ImportoPagamento").Value = rrcdTempScad.Fields("ImportoPagamento").Value + ImportoResiduo
                rrcdTempScad.Fields("ImportoPagamentoVal").Value = rrcdTempScad.Fields("ImportoPagamentoval").Value + ImportoResiduoVal
            End If


            ' After Update, Stringa holds the id of the row written.
            Stringa = rrcdTempScad.Fields("id").Value
            rrcdTempScad.Update()

            Stringa = rrcdTempScad.Fields("id").Value

            rrcdTempScad.Close()
        Next
' This is reached when the loop ends or on a date error; it always closes rrcd7.
L2:

        rrcd7.Close()
        Exit Sub

' After L3 is set, a failing statement is skipped and the installment is still written as far as
' possible.
L3:
        Resume Next

    End Sub
End Module
