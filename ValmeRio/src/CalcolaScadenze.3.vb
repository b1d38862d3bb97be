' Builds payment schedules in the database through ADODB. AggiornaIncassiCliente walks the rcTemp
' recordset left by ApriIncassiCliente. For each transaction it clears the installments in
' ClientiRateIncassi and passes the net amount to Registra_Pagamento through shared variables,
' which must be set before each call. Calcola_AltreScadenze_ProgettiDettaglioAttività reads
' project activities along with their payment conditions and those conditions' day and month
' rules, derives a due date for every installment, and inserts or updates the split amounts in
' BudgetPagamenti. Both routines rely on state at wider scope: the connection cn in the first, and
' in the second the recordsets rrcd0 to rrcd3 plus IDPagamento, Giorno and ImportoDebito.
Imports ADODB

Partial Module CalcolaScadenze
    ''' <summary>
    ''' The three arguments go only to ApriIncassiCliente. Each row of rcTemp then reaches
    ''' Registra_Pagamento through ImportoDebito, NomeTabella, NomeTabellaPagamento, TabRate and
    ''' NomeTabellaRate rather than through parameters.
    ''' </summary>
    Public Sub AggiornaIncassiCliente(ByVal iii As Double, ByVal C_sede As Double, ByVal C_Fornitore As Double)

        ApriIncassiCliente(iii, C_sede, C_Fornitore)

        With rcTemp

            Do While Not .EOF

                ' Existing installments of this transaction are deleted first, so a re-run
                ' rebuilds them instead of adding a second set.
                cn.Execute("delete from  ClientiRateIncassi " & _
                    " where idTransazione = " & .Fields("idtransazione").Value)

                ' Net amount of the transaction is withdrawals minus deposits. For example, 100
                ' withdrawn and 250 deposited gives -150, which the sign flip below turns into
                ' 150.
                ImportoDebito = .Fields("europrelievi").Value - .Fields("eurodepositi").Value
                NomeTabella = "clienticrediti"

                NomeTabellaPagamento = "ClientiIncassi"

                TabRate = "ClientiRateIncassi"

                ' These three updates run on every row, so each Registra_Pagamento call finds 0
                ' instead of NULL in ImportoPagamento, ImportoPagato and Bloccata of
                ' ClientiIncassi.
                cn.Execute("Update ClientiIncassi set ImportoPagamento=0 " & _
                        " where ImportoPagamento IS NULL ")

                cn.Execute("Update ClientiIncassi set ImportoPagato=0 " & _
                        " where ImportoPagato IS NULL  ")

                cn.Execute("Update ClientiIncassi set Bloccata=0 " & _
                        " where Bloccata IS NULL ")


                ' After the flip, ImportoDebito holds deposits minus withdrawals.
                ImportoDebito = ImportoDebito * -1
                NomeTabellaRate = "ClientiIncassi"
                Registra_Pagamento(True)

                .MoveNext()

            Loop


' Only an error while closing rcTemp goes to es, whose Resume Next carries on with the statements
' that follow.
On Error GoTo es
            .Close()
        End With
' From here errors are ignored. The null-to-zero cleanup is repeated for ClientiIncassi and also
' done for fornitoripagamenti, even when rcTemp had no rows.
On Error Resume Next

        cn.Execute("update clientiincassi set importopagato = 0 where importopagato is null")
        cn.Execute("update clientiincassi set importopagamento = 0 where importopagamento is null")
        cn.Execute("Update ClientiIncassi set Bloccata=0 " & _
                    " where Bloccata IS NULL")

        cn.Execute("update fornitoripagamenti set importopagato = 0 where importopagato is null")
        cn.Execute("update fornitoripagamenti set importopagamento = 0 where importopagamento is null")
        cn.Execute("Update fornitoripagamenti set Bloccata=0 " & _
                    " where Bloccata IS NULL ")

        Exit Sub

es:
        Resume Next
    End Sub
    ''' <summary>
    ''' Each activity row is expanded into one period per month of Durata. For each period, NrRate
    ''' installment rows are written to BudgetPagamenti, with due dates taken from
    ''' CondizioniPagamento offsets and the day and month rules in CondizioniPagamentoDecorrenza.
    ''' </summary>
    Public Sub Calcola_AltreScadenze_ProgettiDettaglioAttività()

        ' This local connection shadows any cn at wider scope. All four recordsets are opened on
        ' it, and it is closed at Esci5.
        Dim cn As ADODB.Connection
        Dim Dimensione As Double
        Dim numeroanni, numeromesi, NumeroGiorni, NumeroScadenze As Short
        Dim i, j As Short
        Dim pp As Short
        Dim mese, mese1, mese2, mese3, Giorno1 As Short
        Dim Anno, AnnoScadenza, Giorno2, AltroGiorno2 As Short
        Dim ddd As Date
        Dim pMax As Short
        Dim s As Integer, RS As Short
        Dim DataRed As Date
        Dim Ricavo, IncremtnoQuantita As Double


        ' Until the handler is switched to Resume Next inside the installment loop, any error
        ' jumps to the cleanup at Esci5 and the remaining activities are not processed.
        On Error GoTo err_frmVisualizzaScadenze

        cn = New ADODB.Connection

        ' apro la connessione al database
        cn.Open(ConnServer & "database=" & Nome_Db)

        TblInput = "ProgettiDettaglioAttività"
        ' Keyset cursors give a usable RecordCount and support the Filter, AddNew and Update calls
        ' made below.
        rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        TblInput2 = "CondizioniPagamentoDecorrenza"
        rrcd3.Open(TblInput2, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        tblinput1 = "select * from CondizioniPagamento "
        rrcd2.Open(tblinput1, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        TblOutput = "BudgetPagamenti"
        rrcd1.Open(TblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' MoveLast comes before RecordCount so the count covers the whole set. The EOF guard
        ' leaves the count at 0 for an empty table.
        If Not rrcd0.EOF Then

            rrcd0.MoveLast()
            pp = rrcd0.RecordCount
            rrcd0.MoveFirst()

        End If

        If Not rrcd2.EOF Then

            rrcd2.MoveLast()
            pMax = rrcd2.RecordCount
            rrcd2.MoveFirst()

        End If

        If Not rrcd3.EOF Then

            rrcd3.MoveLast()
            RS = rrcd3.RecordCount
            rrcd3.MoveFirst()

        End If

        Do Until rrcd0.EOF


            ' A null Durata counts as one month, while a Durata of 0 makes the For loop below run
            ' no periods.
            If IsNt(rrcd0.Fields("Durata").Value) Then
                Dimensione = 1
            End If
            If Not IsNt(rrcd0.Fields("Durata").Value) Then Dimensione = rrcd0.Fields("Durata").Value

            For i = 0 To Dimensione - 1

                ' DataRed is StartDate moved forward i months, and DateSerial normalises any
                ' overflow. Month 11 plus i = 2 gives month 13, which becomes January of the next
                ' year. Day 31 in a 30-day month rolls into the following month.
                DataRed = DateSerial(Year(rrcd0.Fields("StartDate").Value), Month(rrcd0.Fields("StartDate").Value) + i, Day(rrcd0.Fields("StartDate").Value))


                ' A missing payment condition falls back to id 4.
                IDPagamento = rrcd0.Fields("IDPagamento").Value
                If IsNt(IDPagamento) Then
                    IDPagamento = 4
                End If

' If the filter finds no CondizioniPagamento row, the id is replaced by 4 and the lookup is
' retried. The loop leaves only once a row is found.
Ripeti5:

                rrcd2.Filter = "idpagamento = " & IDPagamento

                If rrcd2.EOF = True Then
                    IDPagamento = 4
                Else
                    GoTo Prosegui5
                End If

                GoTo Ripeti5

Prosegui5:

                rrcd2.MoveFirst()

                ' An NrRate of zero or less becomes 1, so the split below never divides by zero.
                NumeroScadenze = rrcd2.Fields("NrRate").Value
                If Not NumeroScadenze > 0 Then NumeroScadenze = 1
                ' Day and month rules are reloaded only when the condition has an IDDecorrenza.
                ' Otherwise the four days and three months keep the values set for an earlier row.
                If Not IsNt(rrcd2.Fields("IDDecorrenza").Value) Then

                    rrcd3.Filter = "iddecorrenza = " & rrcd2.Fields("IDDecorrenza").Value

                    rrcd3.MoveFirst()

                    Giorno = rrcd3.Fields("GiornoScadenza").Value
                    Giorno1 = rrcd3.Fields("GiornoScadenza1").Value
                    Giorno2 = rrcd3.Fields("GiornoScadenza2").Value
                    AltroGiorno2 = rrcd3.Fields("GiornoScadenza3").Value
                    ' A null excluded month becomes 0, which never equals Mese because Mese is at
                    ' least 1.
                    If Not IsNt(rrcd3.Fields("mese1").Value) Then mese1 = rrcd3.Fields("mese1").Value Else mese1 = 0
                    If Not IsNt(rrcd3.Fields("mese2").Value) Then mese2 = rrcd3.Fields("mese2").Value Else mese2 = 0
                    If Not IsNt(rrcd3.Fields("mese3").Value) Then mese3 = rrcd3.Fields("mese3").Value Else mese3 = 0

                End If

                ' Requery makes rows added for earlier periods visible before filtering on this
                ' activity.
                rrcd1.Requery()

                ' devo leggere nella tabella se la spesa è stata già registrata

                rrcd1.Filter = "iddebito = " & rrcd0.Fields("IdAutonumber").Value


                For s = 1 To NumeroScadenze
                    j = s

                    ' The day offset of installment s comes from Scadenza1 to Scadenza12, or
                    ' Oltre12 for the thirteenth. For higher s no case matches, and NumeroGiorni
                    ' keeps the previous installment's value.
                    Select Case s
                        Case 1
                            NumeroGiorni = rrcd2.Fields("Scadenza1").Value
                        Case 2
                            NumeroGiorni = rrcd2.Fields("Scadenza2").Value
                        Case 3
                            NumeroGiorni = rrcd2.Fields("Scadenza3").Value
                        Case 4
                            NumeroGiorni = rrcd2.Fields("Scadenza4").Value
                        Case 5
                            NumeroGiorni = rrcd2.Fields("Scadenza5").Value
                        Case 6
                            NumeroGiorni = rrcd2.Fields("Scadenza6").Value
                        Case 7
                            NumeroGiorni = rrcd2.Fields("Scadenza7").Value
                        Case 8
                            NumeroGiorni = rrcd2.Fields("Scadenza8").Value
                        Case 9
                            NumeroGiorni = rrcd2.Fields("Scadenza9").Value
                        Case 10
                            NumeroGiorni = rrcd2.Fields("Scadenza10").Value
                        Case 11
                            NumeroGiorni = rrcd2.Fields("Scadenza11").Value
                        Case 12
                            NumeroGiorni = rrcd2.Fields("Scadenza12").Value
                        Case 13
                            NumeroGiorni = rrcd2.Fields("Oltre12").Value
                    End Select

                    If NumeroGiorni <> 0 Then
                        ' The product 12 * NumeroGiorni is divided with integer division, turning
                        ' the offset into whole 30-day blocks in numeroanni. numeromesi takes the
                        ' leftover days. For example, 75 days gives 900 \ 360 = 2 blocks and 75 -
                        ' 60 = 15 days.
                        numeroanni = 12 * NumeroGiorni \ 360

                    Else
                        numeroanni = 0
                    End If

                    numeromesi = NumeroGiorni - numeroanni * 30

                    ' Anno starts as the day of the month, Mese as the month and AnnoScadenza as
                    ' the year. The blocks are added to the month and the leftover days to the
                    ' day.
                    Anno = Day(DataRed)
                    Mese = Month(DataRed)
                    AnnoScadenza = Year(DataRed)

                    Anno = Anno + numeromesi
                    Mese = Mese + numeroanni

                    ' A day beyond 31 wraps into the next month by subtracting 31; day 20 plus 15
                    ' gives 35, which becomes day 4 one month later. Leftover days are under 30,
                    ' so one subtraction is enough.
                    Select Case Anno
                        Case Is > 31
                            Anno = Anno - 31
                            Mese = Mese + 1
                    End Select

                    Select Case Mese
                        Case Is > 12
                            Mese = Mese - 12
                            AnnoScadenza = AnnoScadenza + 1

                    End Select

                    ' Each excluded month pushes the date one month on. The three checks run in
                    ' sequence, so landing on mese1 and then on mese2 moves two months. A result
                    ' of 13 or more is wrapped at Maiuscole5.
                    Select Case Mese
                        Case Is = mese1
                            Mese = Mese + 1
                    End Select

                    Select Case Mese
                        Case Is = mese2
                            Mese = Mese + 1
                    End Select

                    Select Case Mese
                        Case Is = mese3
                            Mese = Mese + 1
                    End Select

                    ' The four GiornoScadenza values act as ascending day thresholds. The day is
                    ' raised to the first threshold it does not exceed; a day past the last
                    ' nonzero threshold moves to the first threshold of the next month. Only 4, 3,
                    ' 2, 1 or 0 leading nonzero thresholds are handled, and other patterns reach
                    ' Maiuscole5 unchanged. With thresholds 10 and 20, day 15 becomes 20 and day
                    ' 25 becomes day 10 of the next month.
                    If Giorno = 0 And _
                    Giorno1 = 0 And _
                    Giorno2 = 0 And _
                    AltroGiorno2 = 0 Then GoTo Maiuscole5
                    If Giorno <> 0 And _
                    Giorno1 <> 0 And _
                    Giorno2 <> 0 And AltroGiorno2 <> 0 Then
                        Select Case Anno
                            Case Is <= Giorno
                                Anno = Giorno
                            Case Giorno + 1 To Giorno1
                                Anno = Giorno1
                            Case Giorno1 + 1 To Giorno2
                                Anno = Giorno2
                            Case Giorno2 + 1 To AltroGiorno2
                                Anno = AltroGiorno2
                            ' Past the last threshold, the excluded-month checks are repeated for
                            ' the new month.
                            Case Else
                                Anno = Giorno
                                Mese = Mese + 1
                                Select Case Mese
                                    Case mese1
                                        Mese = Mese + 1
                                End Select
                                Select Case Mese
                                    Case mese2
                                        Mese = Mese + 1
                                End Select
                                Select Case Mese
                                    Case mese3
                                        Mese = Mese + 1
                                End Select
                        End Select
                    End If
                    If Giorno <> 0 And _
                        Giorno1 <> 0 And _
                        Giorno2 <> 0 And AltroGiorno2 <> 0 Then GoTo Maiuscole5
                    If Giorno <> 0 And _
                    Giorno1 <> 0 And _
                    Giorno2 <> 0 And AltroGiorno2 = 0 Then
                        Select Case Anno
                            Case Is <= Giorno
                                Anno = Giorno
                            Case Giorno + 1 To Giorno1
                                Anno = Giorno1
                            Case Giorno1 + 1 To Giorno2
                                Anno = Giorno2
                            Case Else
                                Anno = Giorno
                                Mese = Mese + 1
                                Select Case Mese
                                    Case mese1
                                        Mese = Mese + 1
                                End Select
                                Select Case Mese
                                    Case mese2
                                        Mese = Mese + 1
                                End Select
                                Select Case Mese
                                    Case mese3
                                        Mese = Mese + 1
                                End Select
                        End Select
                    End If
                    If Giorno <> 0 And _
                       Giorno1 <> 0 And _
                       Giorno2 <> 0 And AltroGiorno2 = 0 Then GoTo Maiuscole5
                    If Giorno <> 0 And _
                    Giorno1 <> 0 And _
                    Giorno2 = 0 And AltroGiorno2 = 0 Then
                        Select Case Anno
                            Case Is <= Giorno
                                Anno = Giorno
                            Case Giorno + 1 To Giorno1
                                Anno = Giorno1
                            Case Else
                                Anno = Giorno
                                Mese = Mese + 1
                                Select Case Mese
                                    Case mese1
                                        Mese = Mese + 1
                                End Select
                                Select Case Mese
                                    Case mese2
                                        Mese = Mese + 1
                                End Select
                                Select Case Mese
                                    Case mese3
                                        Mese = Mese + 1
                                End Select
                        End Select
                    End If
                    If Giorno <> 0 And _
                        Giorno1 <> 0 And _
                        Giorno2 = 0 And AltroGiorno2 = 0 Then GoTo Maiuscole5
                    If Giorno <> 0 And _
                    Giorno1 = 0 And _
                    Giorno2 = 0 And AltroGiorno2 = 0 Then
                        Select Case Anno
                            Case Is <= Giorno
                                Anno = Giorno
                            ' With a single threshold the excluded months are tested in one
                            ' Select, so at most one extra month is added here. The other branches
                            ' chain three separate checks.
                            Case Else
                                Anno = Giorno
                                Mese = Mese + 1
                                Select Case Mese
                                    Case mese1
                                        Mese = Mese + 1
                                    Case mese2
                                        Mese = Mese + 1
                                    Case mese3
                                        Mese = Mese + 1
                                End Select
                        End Select
                    End If
                    If Giorno <> 0 And _
                   Giorno1 = 0 And _
                     Giorno2 = 0 And AltroGiorno2 = 0 Then GoTo Maiuscole5
' Final wrap past December, needed because the excluded-month and next-month steps can push Mese
' past 12 again.
Maiuscole5:

                    Select Case Mese
                        Case Is > 12
                            Mese = Mese - 12
                            AnnoScadenza = AnnoScadenza + 1
                    End Select

                    ' Day 31 always becomes the last day of its month via day 0 of the following
                    ' month. Days 29 and 30 in February become the last day of February, so 30 in
                    ' a non-leap year gives the 28th. Every other day goes to DateSerial directly.
                    Select Case Anno
                        Case Is < 29
                            ddd = DateSerial(AnnoScadenza, Mese, Anno)
                        Case 29
                            If Mese = 2 Then
                                ddd = DateSerial(AnnoScadenza, Mese + 1, 0)
                            Else
                                ddd = DateSerial(AnnoScadenza, Mese, Anno)
                            End If


                        Case 30
                            If Mese = 2 Then
                                ddd = DateSerial(AnnoScadenza, Mese + 1, 0)
                            Else
                                ddd = DateSerial(AnnoScadenza, Mese, Anno)
                            End If
                        Case 31
                            ddd = DateSerial(AnnoScadenza, Mese + 1, 0)
                    End Select


                    ' From here on, every error in this and all later iterations continues at the
                    ' next statement instead of going to err_frmVisualizzaScadenze.
                    On Error Resume Next

                    If IsNt(ddd) Then
                        ddd = DateSerial(AnnoScadenza, Mese, Anno)
                    End If

                    ' The row is matched on activity, installment number and due date, with the
                    ' date written as an ISO literal between # signs. A match is overwritten,
                    ' otherwise a row is added, so a re-run with unchanged dates updates rather
                    ' than duplicates.
                    rrcd1.Filter = "iddebito =  " & rrcd0.Fields("IdAutonumber").Value & " AND RataNr = " & j & " AND DataPagamento = #" & Format(ddd, "yyyy-MM-dd") & "#"

                    If rrcd1.EOF Then
                        rrcd1.AddNew()
                    Else
                        rrcd1.MoveFirst()
                    End If


                    rrcd1.Fields("DataPagamento").Value = DateSerial(Year(ddd), Month(ddd), Day(ddd))
                    rrcd1.Fields("DataPagamento").Value = ddd


                    rrcd1.Fields("iddata").Value = rrcd0.Fields("DateStart").Value

                    rrcd1.Fields("idDebito").Value = rrcd0.Fields("IdAutonumber").Value
                    rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                    rrcd1.Fields("IDPagamento").Value = IDPagamento

                    rrcd1.Fields("NrRate").Value = NumeroScadenze
                    rrcd1.Fields("RataNr").Value = j
                    rrcd1.Fields("IdBanca").Value = 0

                    ' When both fields are present, the amount is Tasso times quantitàbudget; with
                    ' Tasso null it is quantitàbudget alone; with quantitàbudget null it is Tasso
                    ' times PrezzoBudget. For example, Tasso 2.5 and quantity 40 give 100. If both
                    ' are null, ImportoDebito keeps its earlier value.
                    If Not IsNt(rrcd0.Fields("Tasso").Value) And Not IsNt(rrcd0.Fields("quantitàbudget").Value) Then
                        ImportoDebito = rrcd0.Fields("Tasso").Value * rrcd0.Fields("quantitàbudget").Value
                    End If

                    If IsNt(rrcd0.Fields("Tasso").Value) And Not IsNt(rrcd0.Fields("quantitàbudget").Value) Then
                        ImportoDebito = 1 * rrcd0.Fields("quantitàbudget").Value
                    End If


                    If Not IsNt(rrcd0.Fields("Tasso").Value) And IsNt(rrcd0.Fields("quantitàbudget").Value) Then
                        ImportoDebito = 1 * rrcd0.Fields("Tasso").Value
                    End If

                    If Not IsNt(rrcd0.Fields("Tasso").Value) And IsNt(rrcd0.Fields("quantitàbudget").Value) Then
                        ImportoDebito = ImportoDebito * rrcd0.Fields("PrezzoBudget").Value
                    End If

                    ' Each installment gets the amount divided by the count, rounded to cents. The
                    ' last takes the remainder so the rows sum to the total; 100 over 3 gives
                    ' 33.33, 33.33 and 33.34.
                    rrcd1.Fields("ImportoPagamento").Value = Math.Round(ImportoDebito / NumeroScadenze, 2)

                    If j = NumeroScadenze Then
                        rrcd1.Fields("ImportoPagamento").Value = ImportoDebito - Math.Round(ImportoDebito / NumeroScadenze, 2) * (NumeroScadenze - 1)
                    End If


                    ' Mid keeps at most the first 40 characters of the description.
                    rrcd1.Fields("Note").Value = "Scadenza " & Mid(rrcd0.Fields("DescrizioneAttività").Value, 1, 40)

                    rrcd1.Update()
                    ' Requery makes the new row visible to the next installment's Filter.
                    rrcd1.Requery()


                Next

            Next
Avanti4:
            rrcd2.Requery()
            rrcd3.Requery()
            rrcd4.Requery()

            ' Ricavo grows by IncremtnoQuantita unless that equals 1, and is capped at 10000.
            If Not IncremtnoQuantita = 1 Then
                Ricavo = Ricavo + IncremtnoQuantita
                If Ricavo > 10000.0 Then
                    Ricavo = 10000.0
                End If
            End If


            rrcd0.MoveNext()


        Loop
' Cleanup runs with errors ignored, so a recordset that fails to close does not stop cn from being
' closed.
Esci5:
        On Error Resume Next
        rrcd3.Requery()
        rrcd1.Close()

        Close_rrcd()
        cn.Close()


        Exit Sub

' Resume Esci5 clears the error and jumps to the cleanup, so the error does not reach the caller.
err_frmVisualizzaScadenze:
        Resume Esci5
        Close_rrcd()

    End Sub

End Module
