' Builds the instalment schedule for immobilized items. For every row of
' ProgettiDettaglioImmobilizzi it reads the payment condition in CondizioniPagamento and that
' condition's start rule in CondizioniPagamentoDecorrenza. It then writes one
' ProgettiDettaglioImmobilizziPagamenti row per instalment, with its due date and amount. The four
' module-level recordsets rrcd0 to rrcd3 share one connection and are narrowed with Filter for
' each source row. The remaining functions look up a reference row by description or by type
' through the shared connection cn, insert it with default values when it is absent, and return
' its key; the condition functions call Id_Vista and the type functions to fill the new row.
Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Module CalcolaScadenze

    ''' <summary>
    ''' Opens its own connection, built from the ApriDbSede server string and database name, instead
    ''' of using cn. It walks every source row and inserts or overwrites that row's instalment
    ''' payments.
    ''' </summary>
    Public Sub Calcola_Immobilizzi_Da_File()
        Dim VarConnectionString As String = ""
        Dim cnImm As New ADODB.connection

        Dim Sql As String
        Dim Sql2 As String
        Dim Sql1 As String
        Dim gs As String
        VarConnectionString = ApriDbSede.ConnServer & "database=" & ApriDbSede.Nome_Db


        ' An error jumps to Errore, which resumes at Fine so the recordsets and the connection are
        ' still closed. After the loop switches to On Error Resume Next, later errors are skipped
        ' instead and the loop carries on.
        On Error GoTo Errore
        cnImm.Open(VarConnectionString)
        Sql1 = "ProgettiDettaglioImmobilizzi"

        ' rrcd0 holds the rows to schedule, rrcd3 the start rules, rrcd2 the conditions and rrcd1
        ' the generated payments. All four use keyset cursors with pessimistic locking, so they
        ' can be counted, filtered and updated in place.
        rrcd0.Open(Sql1, cnImm, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        Sql2 = "CondizioniPagamentoDecorrenza"

        rrcd3.Open(Sql2, cnImm, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        Sql = "select * from CondizioniPagamento "

        rrcd2.Open(Sql, cnImm, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        gs = "ProgettiDettaglioImmobilizziPagamenti"
        rrcd1.Open(gs, cnImm, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        Dim Rate As Short
        Dim m As Short
        Dim k As Short
        Dim mm As Short
        Dim W1 As Short
        Dim W2 As Short
        Dim w3 As Short
        Dim i As Short
        Dim Deb As Short
        Dim Mesi As Short
        Dim Mes As Short
        Dim anno As Short
        Dim gg As Short
        Dim gIniz As Date
        Dim DataPag As Date
        Dim Miglioria As Double
        Dim Arrotonda As Double

        Dim vist As Short
        Dim vista As Short
        Dim MM1 As Short
        Dim MM2 As Short
        Dim MM3 As Short

        ' MoveLast before reading RecordCount gives a full count on a keyset cursor; MoveFirst
        ' then returns to the first row for the loop.
        If Not rrcd0.EOF Then
            rrcd0.MoveLast()
            m = rrcd0.RecordCount
            rrcd0.MoveFirst()
        End If

        If Not rrcd2.EOF Then
            rrcd2.MoveLast()
            vist = rrcd2.RecordCount
            rrcd2.MoveFirst()
        End If

        If Not rrcd3.EOF Then
            rrcd3.MoveLast()
            vista = rrcd3.RecordCount
            rrcd3.MoveFirst()
        End If

        Do While Not rrcd0.EOF

            ' A row without a payment condition falls back to condition 4.
            IDPagamento = rrcd0.Fields("IDPagamento").Value
            If IsNt(IDPagamento) Then IDPagamento = 4


            ' Retries the filter with condition 4 when the row's condition id has no match in
            ' CondizioniPagamento.
            Do
                rrcd2.Filter = "idpagamento = " & IDPagamento
                If rrcd2.EOF Then
                    IDPagamento = 4
                Else
                    Exit Do
                End If
            Loop
            rrcd2.MoveFirst()


            ' NrRate sets how many instalments are written; zero or negative counts become a
            ' single instalment.
            Rate = rrcd2.Fields("NrRate").Value
            If Rate <= 0 Then Rate = 1


            ' When the condition has no IDDecorrenza, Giorno, W1..w3 and MM1..MM3 are set to zero.
            If Not IsNt(rrcd2.Fields("IDDecorrenza").Value) Then


                ' Selects the start rule named by the condition. Its GiornoScadenza and
                ' GiornoScadenza1 to 3 are the days of the month a due date is pushed to, and
                ' mese1 to mese3 are months to skip.
                rrcd3.Filter = "iddecorrenza = " & rrcd2.Fields("IDDecorrenza").Value

                rrcd3.MoveFirst()

                Giorno = rrcd3.Fields("GiornoScadenza").Value
                W1 = rrcd3.Fields("GiornoScadenza1").Value
                W2 = rrcd3.Fields("GiornoScadenza2").Value
                w3 = rrcd3.Fields("GiornoScadenza3").Value

                ' A null month becomes 0. mm starts at 1 or more and only grows, so 0 never
                ' matches and means no skipped month.
                If Not IsNt(rrcd3.Fields("mese1").Value) Then
                    MM1 = rrcd3.Fields("mese1").Value
                Else
                    MM1 = 0
                End If

                If Not IsNt(rrcd3.Fields("mese2").Value) Then
                    MM2 = rrcd3.Fields("mese2").Value
                Else
                    MM2 = 0
                End If

                If Not IsNt(rrcd3.Fields("mese3").Value) Then
                    MM3 = rrcd3.Fields("mese3").Value
                Else
                    MM3 = 0
                End If
            Else
                Giorno = 0
                W1 = 0
                W2 = 0
                w3 = 0
                MM1 = 0
                MM2 = 0
                MM3 = 0
            End If


            ' Rebuilds the start date from its year, month and day, which drops any time part.
            gIniz = DateSerial(Year(rrcd0.Fields("StartDate").Value), Month(rrcd0.Fields("StartDate").Value), Day(rrcd0.Fields("StartDate").Value))

            rrcd1.Requery()

            ' Narrows the payment table to this debt; it is narrowed again per instalment below.
            rrcd1.Filter = "IdDebito = " & rrcd0.Fields("IdAutonumber").Value
            ' Instalments past 13 hit no Case, so they reuse the previous Deb.
            For k = 1 To Rate
                i = k
                ' Deb is the instalment's offset from the start date in days, counted on 30-day
                ' months.
                Select Case k
                    Case 1
                        Deb = rrcd2.Fields("Scadenza1").Value
                    Case 2
                        Deb = rrcd2.Fields("Scadenza2").Value
                    Case 3
                        Deb = rrcd2.Fields("Scadenza3").Value
                    Case 4
                        Deb = rrcd2.Fields("Scadenza4").Value
                    Case 5
                        Deb = rrcd2.Fields("Scadenza5").Value
                    Case 6
                        Deb = rrcd2.Fields("Scadenza6").Value
                    Case 7
                        Deb = rrcd2.Fields("Scadenza7").Value
                    Case 8
                        Deb = rrcd2.Fields("Scadenza8").Value
                    Case 9
                        Deb = rrcd2.Fields("Scadenza9").Value
                    Case 10
                        Deb = rrcd2.Fields("Scadenza10").Value
                    Case 11
                        Deb = rrcd2.Fields("Scadenza11").Value
                    Case 12
                        Deb = rrcd2.Fields("Scadenza12").Value
                    Case 13
                        Deb = rrcd2.Fields("Oltre12").Value
                End Select
                ' Multiplication binds before \, so Mesi is Deb \ 30 and Mes is the leftover days.
                ' For example, Deb 45 gives Mesi 1 and Mes 15; Deb 60 gives Mesi 2 and Mes 0.
                If Not Deb = 0 Then Mesi = (12 * Deb \ 360) Else Mesi = 0
                Mes = Deb - (Mesi * 30)

                ' Works on day, month and year separately so that the rollovers below can be
                ' applied by hand.
                gg = Day(gIniz)
                mm = Month(gIniz)
                anno = Year(gIniz)
                gg = gg + Mes
                mm = mm + Mesi

                ' Folds a day past 31 into the next month whatever the month's length. Start 20
                ' January with Deb 45 gives gg 35, then day 4 of month 3.
                Select Case gg
                    Case Is > 31

                        gg = gg - 31
                        mm = mm + 1

                End Select

                Select Case mm
                    Case Is > 12
                        mm = mm - 12
                        anno = anno + 1
                End Select

                ' The three checks run in sequence, so if mm equals MM1 and MM1+1 equals MM2, the
                ' date moves past both months.
                Select Case mm
                    Case MM1
                        mm = mm + 1
                End Select

                Select Case mm
                    Case MM2
                        mm = mm + 1
                End Select

                Select Case mm
                    Case MM3
                        mm = mm + 1
                End Select

                ' With all four days zero, as in the Vista rule, the computed day is kept as is.
                If (Giorno = 0 And W1 = 0 And W2 = 0 And w3 = 0) Then

                Else

                    ' Pushes gg up to the next allowed day. With Giorno 10, W1 20, W2 25 and w3
                    ' 30: gg 8 gives 10, gg 22 gives 25, and gg 31 gives day 10 of the next month,
                    ' with the skip months checked again.
                    If (Not Giorno = 0 And W1 <> 0 And W2 <> 0 And w3 <> 0) Then

                        Select Case gg

                            Case Is <= Giorno
                                gg = Giorno
                            Case Is >= Giorno + 1
                                If gg <= W1 Then
                                    gg = W1
                                ElseIf gg >= W1 + 1 And gg <= W2 Then
                                    gg = W2
                                ElseIf gg >= W2 + 1 And gg <= w3 Then
                                    gg = w3
                                Else
                                    gg = Giorno
                                    mm = mm + 1
                                    Select Case mm
                                        Case MM1
                                            mm = mm + 1
                                    End Select
                                    Select Case mm
                                        Case MM2
                                            mm = mm + 1
                                    End Select
                                    Select Case mm
                                        Case MM3
                                            mm = mm + 1
                                    End Select
                                End If

                        End Select

                    ElseIf (Not Giorno = 0 And W1 <> 0 And W2 <> 0 And w3 = 0) Then

                        ' The same snapping, with two allowed days after Giorno.
                        Select Case gg

                            Case Is <= Giorno
                                gg = Giorno
                            Case Is >= Giorno + 1
                                If gg <= W1 Then
                                    gg = W1
                                ElseIf gg >= W1 + 1 And gg <= W2 Then
                                    gg = W2
                                Else
                                    gg = Giorno
                                    mm = mm + 1
                                    Select Case mm
                                        Case MM1
                                            mm = mm + 1
                                    End Select
                                    Select Case mm
                                        Case MM2
                                            mm = mm + 1
                                    End Select
                                    Select Case mm
                                        Case MM3
                                            mm = mm + 1
                                    End Select
                                End If

                        End Select

                    ElseIf (Not Giorno = 0 And W1 <> 0 And W2 = 0 And w3 = 0) Then

                        ' The same snapping, with one allowed day after Giorno.
                        Select Case gg

                            Case Is <= Giorno
                                gg = Giorno
                            Case Is >= Giorno + 1
                                If gg <= W1 Then
                                    gg = W1
                                Else
                                    gg = Giorno
                                    mm = mm + 1
                                    Select Case mm
                                        Case MM1
                                            mm = mm + 1
                                    End Select
                                    Select Case mm
                                        Case MM2
                                            mm = mm + 1
                                    End Select
                                    Select Case mm
                                        Case MM3
                                            mm = mm + 1
                                    End Select
                                End If

                        End Select

                    ElseIf (Not Giorno = 0 And W1 = 0 And W2 = 0 And w3 = 0) Then

                        ' Only Giorno is set, so any later day moves to Giorno of the next month.
                        ' Here a single Select is used, so at most one skip month is applied.
                        Select Case gg

                            Case Is <= Giorno
                                gg = Giorno
                            Case Else
                                gg = Giorno
                                mm = mm + 1
                                Select Case mm
                                    Case MM1
                                        mm = mm + 1
                                    Case MM2
                                        mm = mm + 1
                                    Case MM3
                                        mm = mm + 1
                                End Select

                        End Select
                    End If

                End If


                ' Folds a month pushed past December by the skips or the snapping into the next
                ' year.
                Select Case mm
                    Case Is > 12
                        mm = mm - 12
                        anno = anno + 1
                End Select


                ' Days 1 to 28 are used as is. Day 29 or 30 in February, and any day 31, become
                ' the month's last day through DateSerial with day 0 of the following month. For
                ' example, 31 April gives 30 April.
                Select Case gg

                    Case Is < 29
                        DataPag = DateSerial(anno, mm, gg)
                    Case 29
                        If mm = 2 Then
                            DataPag = DateSerial(anno, mm + 1, 0)
                        Else

                            DataPag = DateSerial(anno, mm, gg)

                        End If
                    Case 30
                        If mm = 2 Then
                            DataPag = DateSerial(anno, mm + 1, 0)
                        Else
                            DataPag = DateSerial(anno, mm, gg)
                        End If
                    Case 31
                        DataPag = DateSerial(anno, mm + 1, 0)


                End Select
                On Error Resume Next

                ' Falls back to building the date straight from anno, mm and gg.
                If IsNt(DataPag) Then DataPag = DateSerial(anno, mm, gg)


                ' A payment row is added only when this debt has none yet for this instalment.
                ' Otherwise the existing row for that instalment is overwritten in place.
                rrcd1.Filter = "IdDebito =  " & rrcd0.Fields("IdAutonumber").Value & " AND RataNr = " & i
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                Else
                    rrcd1.MoveFirst()
                End If

                rrcd1.Fields("DataPagamento").Value = DateSerial(Year(DataPag), Month(DataPag), Day(DataPag))
                rrcd1.Fields("DataPagamento").Value = DataPag

                ' Each payment row keeps the source start date, the debt id, the account and the
                ' condition actually used. The bank is fixed at 0 and the project-report id at
                ' 10000001.
                rrcd1.Fields("iddata").Value = rrcd0.Fields("StartDate").Value
                rrcd1.Fields("idDebito").Value = rrcd0.Fields("IdAutonumber").Value
                rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                rrcd1.Fields("IDPagamento").Value = IDPagamento


                rrcd1.Fields("NrRate").Value = Rate
                rrcd1.Fields("RataNr").Value = i

                rrcd1.Fields("IdBanca").Value = 0

                rrcd1.Fields("idprogettorendiconto").Value = 10000001

                rrcd1.Fields("NrRate").Value = Rate
                rrcd1.Fields("RataNr").Value = i

                rrcd1.Fields("IdBanca").Value = 0

                On Error Resume Next
                ' The debt amount is quantity times price divided by Tasso. Each instalment is
                ' that amount converted to a whole Int64, divided by Rate and rounded to two
                ' decimals.
                ImportoDebito = rrcd0.Fields("QuantitaBudget").Value * rrcd0.Fields("PrezzoBudget").Value / rrcd0.Fields("Tasso").Value
                rrcd1.Fields("ImportoPagamento").Value = Math.Round(CDec(CType(ImportoDebito, Int64) / Rate), 2)

                ' The last instalment takes the rest of the unrounded amount, so the instalments
                ' add up to ImportoDebito. For example, 100 over 3 instalments gives 33.33, 33.33
                ' and 33.34.
                If i = Rate Then rrcd1.Fields("ImportoPagamento").Value = ImportoDebito - (Math.Round(CDec(CType(ImportoDebito, Int64) / Rate), 2) * (Rate - 1))
                ' The note keeps at most the first 40 characters of the activity description.
                rrcd1.Fields("Note").Value = "Scadenza " & Mid(rrcd0.Fields("DescrizioneAttività").Value, 1, 40)

                ' Requery after each Update lets the next instalment's filter see the row that was
                ' just added.
                rrcd1.Update()
                rrcd1.Requery()
            Next

            ' Refreshes the condition and rule recordsets before the next source row filters them
            ' again.
            rrcd2.Requery()
            rrcd3.Requery()

            On Error Resume Next
            ' Miglioria adds Arrotonda whenever Arrotonda is not 1 and is capped at 10000.
            If Not Arrotonda = 1 Then
                Miglioria = Miglioria + Arrotonda
                If Miglioria > 10000 Then Miglioria = 10000

            End If
            rrcd0.MoveNext()

        Loop

' Cleanup runs under Resume Next, so a recordset that is already closed does not stop the
' connection from closing.
Fine:
        On Error Resume Next
        rrcd3.Requery()

        rrcd1.Close()
        ' rrcd1 is closed explicitly before Close_rrcd is called.
        Close_rrcd()
        cnImm.Close()

        Exit Sub
Errore:
        Resume Fine


Fine1:
        Close_rrcd()


    End Sub
    ''' <summary>
    ''' Returns the IDDecorrenza of the start rule described as Vista, first inserting it with every
    ''' day and month set to 0 when it is missing. In the schedule computation, such a rule leaves
    ''' due dates unsnapped and skips no month.
    ''' </summary>
    Public Function Id_Vista() As Integer
        Dim VistaR As ADODB.Recordset

        ' Uses the module-level sqlS and the shared connection cn, not the connection opened by
        ' the schedule computation.
        sqlS = " select * from CondizioniPagamentoDecorrenza where  Descrizione= 'Vista'"
        VistaR = New ADODB.Recordset

        VistaR.Open(sqlS, cn, CursorTypeEnum.adOpenKeyset,
                LockTypeEnum.adLockPessimistic)
        If VistaR.EOF Then
            VistaR.AddNew()
            VistaR.Fields("descrizione").Value = "Vista"
            VistaR.Fields("GiornoScadenza").Value = 0
            VistaR.Fields("GiornoScadenza1").Value = 0
            VistaR.Fields("GiornoScadenza2").Value = 0
            VistaR.Fields("GiornoScadenza3").Value = 0
            VistaR.Fields("mese1").Value = 0
            VistaR.Fields("mese2").Value = 0
            VistaR.Fields("mese3").Value = 0
            VistaR.Update()
            Id_Vista = VistaR.Fields("IDDecorrenza").Value
        Else
            Id_Vista = VistaR.Fields("IDDecorrenza").Value
        End If
        VistaR.Close()
    End Function
    ''' <summary>
    ''' Returns the IdTipoRimessa of the collection type described as Già effettuato, inserting a
    ''' row with only that description when none exists.
    ''' </summary>
    Public Function Id_TipoIncassato() As Integer
        Dim TIncassatoR As ADODB.Recordset

        sqlS = " select * from CondizioniPagamentoTipoIncasso where  Descrizione= 'Già effettuato'"
        TIncassatoR = New ADODB.Recordset
        TIncassatoR.Open(sqlS, cn, CursorTypeEnum.adOpenKeyset,
                LockTypeEnum.adLockPessimistic)
        If TIncassatoR.EOF Then
            TIncassatoR.AddNew()
            TIncassatoR.Fields("descrizione").Value = "Già effettuato"
            TIncassatoR.Update()
            Id_TipoIncassato = TIncassatoR.Fields("IdTipoRimessa").Value
        Else
            Id_TipoIncassato = TIncassatoR.Fields("IdTipoRimessa").Value
        End If
        TIncassatoR.Close()
    End Function
    ''' <summary>
    ''' Returns the IDPagamento of the condition whose type is Già effettuato, creating one when
    ''' none exists. The new condition has one instalment, all offsets at 0 and the Vista start
    ''' rule.
    ''' </summary>
    Public Function Id_CondizioneIncassato() As Integer
        Dim CondIncassatoR As ADODB.Recordset

        sqlS = " select * from CondizioniPagamento where  IdTipoRimessa= " & Id_TipoIncassato()
        CondIncassatoR = New ADODB.Recordset
        CondIncassatoR.Open(sqlS, cn, CursorTypeEnum.adOpenKeyset,
                LockTypeEnum.adLockPessimistic)
        ' Through the schedule computation, this condition gives Deb 0, so its single payment
        ' falls on the start date and carries the whole amount.
        If CondIncassatoR.EOF Then
            CondIncassatoR.AddNew()
            CondIncassatoR.Fields("IdTipoRimessa").Value = Id_TipoIncassato()
            CondIncassatoR.Fields("descrizione").Value = "Già effettuato"
            CondIncassatoR.Fields("IDDecorrenza").Value = Id_Vista()
            CondIncassatoR.Fields("NrRate").Value = 1
            CondIncassatoR.Fields("Scadenza1").Value = 0
            CondIncassatoR.Fields("Scadenza2").Value = 0
            CondIncassatoR.Fields("Scadenza3").Value = 0
            CondIncassatoR.Fields("Scadenza4").Value = 0
            CondIncassatoR.Fields("Scadenza5").Value = 0
            CondIncassatoR.Fields("Scadenza6").Value = 0
            CondIncassatoR.Fields("Scadenza7").Value = 0
            CondIncassatoR.Fields("Scadenza8").Value = 0
            CondIncassatoR.Fields("Scadenza9").Value = 0
            CondIncassatoR.Fields("Scadenza10").Value = 0
            CondIncassatoR.Fields("Scadenza11").Value = 0
            CondIncassatoR.Fields("Scadenza12").Value = 0
            CondIncassatoR.Fields("Oltre12").Value = 0

            CondIncassatoR.Update()
            Id_CondizioneIncassato = CondIncassatoR.Fields("IDPagamento").Value
        Else
            Id_CondizioneIncassato = CondIncassatoR.Fields("IDPagamento").Value
        End If
        CondIncassatoR.Close()
    End Function
    ''' <summary>
    ''' Returns the IDPagamento of the condition whose type comes from Id_TipoInsoluta, creating an
    ''' Insoluta condition when none exists. The new condition has one instalment, zero offsets and
    ''' the Vista start rule.
    ''' </summary>
    Public Function Id_CondizioneInsoluta() As Integer
        Dim CondInsolR As ADODB.Recordset

        sqlS = " select * from CondizioniPagamento where  IdTipoRimessa= " & Id_TipoInsoluta()
        CondInsolR = New ADODB.Recordset
        CondInsolR.Open(sqlS, cn, CursorTypeEnum.adOpenKeyset,
                LockTypeEnum.adLockPessimistic)
        If CondInsolR.EOF Then
            CondInsolR.AddNew()
            ' Id_TipoInsoluta is called again here, so the new row gets the same type id that the
            ' query used.
            CondInsolR.Fields("IdTipoRimessa").Value = Id_TipoInsoluta()
            CondInsolR.Fields("descrizione").Value = "Insoluta"
            CondInsolR.Fields("IDDecorrenza").Value = Id_Vista()
            CondInsolR.Fields("NrRate").Value = 1
            CondInsolR.Fields("Scadenza1").Value = 0
            CondInsolR.Fields("Scadenza2").Value = 0
            CondInsolR.Fields("Scadenza3").Value = 0
            CondInsolR.Fields("Scadenza4").Value = 0
            CondInsolR.Fields("Scadenza5").Value = 0
            CondInsolR.Fields("Scadenza6").Value = 0
            CondInsolR.Fields("Scadenza7").Value = 0
            CondInsolR.Fields("Scadenza8").Value = 0
            CondInsolR.Fields("Scadenza9").Value = 0
            CondInsolR.Fields("Scadenza10").Value = 0
            CondInsolR.Fields("Scadenza11").Value = 0
            CondInsolR.Fields("Scadenza12").Value = 0
            CondInsolR.Fields("Oltre12").Value = 0

            CondInsolR.Update()
            Id_CondizioneInsoluta = CondInsolR.Fields("IDPagamento").Value
        Else
            Id_CondizioneInsoluta = CondInsolR.Fields("IDPagamento").Value
        End If
        CondInsolR.Close()
    End Function
End Module
