' Works out installment due dates from payment conditions stored in the database, and creates a
' badge-to-state lookup view, both through the shared ADODB connection cn. CalcolaData_scadenza
' reads one payment condition row and its optional decorrenza row. It adds the installment's day
' offset to the issue date as whole 30-day months plus leftover days, snaps the day to the
' configured fixed due days, pushes excluded months forward and clamps days 29–31 to month ends.
' The shared variables rrcd7, Giorno to Giorno3 and mese1 to mese3 carry values between those
' steps. StringaStatoDaBadge only builds and runs one CREATE VIEW statement.
Imports ADODB
Partial Module CalcolaScadenze


    ''' <summary>
    ''' NrRata 1–12 selects column ScadenzaN and 13 selects Oltre12. Any other value leaves the
    ''' offset at 0, so the result is the issue date moved only by the fixed-day and excluded-month
    ''' rules.
    ''' </summary>
    Public Function CalcolaData_scadenza(ByRef DataEmissione As Object, ByRef IDPagamento As Object, ByVal NrRata As Integer) As Date

        Dim GgScad As Integer, N_Mesi As Integer

        ' Every runtime error jumps to errore, which resumes at the next statement, so a failing
        ' query or null field does not stop the calculation and later steps use whatever values
        ' were already set.
        On Error GoTo errore

        ' Preset so that the early exit below, and any path that never reaches the final
        ' assignment, returns the issue date.
        CalcolaData_scadenza = DataEmissione

        'Apro La tabella Scadenze in Base Al Tipo Di Pagamento
        '11/04/2015 cambiato da like a = perchè selezionava tutti i pagamenti
        'questi eventuali cambiamenti vanno fatti in tutte le stampe
        If IsNt(DataEmissione) Then Exit Function 'NON VIENE USATA Xche QUando si salva al primo giro ci sono in GruppoA le date che servono avanti
        ' Parameterised lookup of the single payment condition, with IDPagamento sent as a double.
        tblinput1 = "select * from CondizioniPagamento where idpagamento = ?"
        Dim cmdPagamento As Command = New Command
        cmdPagamento.ActiveConnection = cn
        cmdPagamento.CommandText = tblinput1
        cmdPagamento.Parameters.Append(cmdPagamento.CreateParameter("idpagamento", DataTypeEnum.adDouble, ParameterDirectionEnum.adParamInput, 0, IDPagamento))
        rrcd7.Open(cmdPagamento, , CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' With no matching condition the whole table is reopened ordered by id, so the fields
        ' below are read from the lowest-id condition instead.
        If rrcd7.EOF Then
            rrcd7.Close()
            tblinput1 = "select * from CondizioniPagamento order by idpagamento"
            rrcd7.Open(tblinput1, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Else

        End If
        Dim rrccDecorrenza As Recordset = New Recordset
        'controllo decorrenza
        If Not IsNt(rrcd7.Fields("IDDecorrenza").Value) Then
            ' The decorrenza row gives up to four fixed due days and up to three excluded months.
            ' When the id is null or the row is missing, all seven are zeroed, which turns off
            ' both the snapping and the month exclusion further down. Null months become 0, which
            ' never equals a real month 1–12.
            TblInput2 = "select * from CondizioniPagamentoDecorrenza where iddecorrenza = " & rrcd7.Fields("IDDecorrenza").Value
            rrccDecorrenza.Open(TblInput2, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not rrccDecorrenza.EOF Then
                Giorno = rrccDecorrenza.Fields("GiornoScadenza").Value 'giorno di scadenza
                Giorno1 = rrccDecorrenza.Fields("GiornoScadenza1").Value 'giorno di scadenza
                Giorno2 = rrccDecorrenza.Fields("GiornoScadenza2").Value 'giorno di scadenza
                Giorno3 = rrccDecorrenza.Fields("GiornoScadenza3").Value 'giorno di scadenza
                If Not IsNt(rrccDecorrenza.Fields("mese1").Value) Then
                    mese1 = rrccDecorrenza.Fields("mese1").Value
                Else
                    mese1 = 0
                End If
                If Not IsNt(rrccDecorrenza.Fields("mese2").Value) Then
                    mese2 = rrccDecorrenza.Fields("mese2").Value
                Else
                    mese2 = 0
                End If
                If Not IsNt(rrccDecorrenza.Fields("mese3").Value) Then
                    mese3 = rrccDecorrenza.Fields("mese3").Value
                Else
                    mese3 = 0
                End If
            Else
                mese1 = 0
                mese2 = 0
                mese3 = 0
                Giorno = 0
                Giorno1 = 0
                Giorno2 = 0
                Giorno3 = 0
            End If
            rrccDecorrenza.Close()
        Else
            mese1 = 0
            mese2 = 0
            mese3 = 0
            Giorno = 0
            Giorno1 = 0
            Giorno2 = 0
            Giorno3 = 0
        End If
        'FINE controllo decorrenza

        Dim VarData As Date

        ' Rebuilt from year, month and day so any time part of DataEmissione is dropped.
        VarData = DateSerial(Year(DataEmissione), Month(DataEmissione), Day(DataEmissione))

        Select Case NrRata
            Case 1
                GgScad = rrcd7.Fields("Scadenza1").Value
            Case 2
                GgScad = rrcd7.Fields("Scadenza2").Value
            Case 3
                GgScad = rrcd7.Fields("Scadenza3").Value
            Case 4
                GgScad = rrcd7.Fields("Scadenza4").Value
            Case 5
                GgScad = rrcd7.Fields("Scadenza5").Value
            Case 6
                GgScad = rrcd7.Fields("Scadenza6").Value
            Case 7
                GgScad = rrcd7.Fields("Scadenza7").Value
            Case 8
                GgScad = rrcd7.Fields("Scadenza8").Value
            Case 9
                GgScad = rrcd7.Fields("Scadenza9").Value
            Case 10
                GgScad = rrcd7.Fields("Scadenza10").Value
            Case 11
                GgScad = rrcd7.Fields("Scadenza11").Value
            Case 12
                GgScad = rrcd7.Fields("Scadenza12").Value
            Case 13
                GgScad = rrcd7.Fields("Oltre12").Value
        End Select

        ' Closed here so the shared recordset can be opened again on the next call.
        rrcd7.Close()

        'Quanti mesi ?
        If GgScad <> 0 Then
            ' Integer division makes this whole 30-day months: 60 gives 2 months and 0 extra days,
            ' and 45 gives 1 month and 15 days.
            N_Mesi = ((GgScad * 12) \ 360)
        End If
        'Quanti Giorni ?
        GgScad = GgScad - (N_Mesi * 30)
        'Incremento Del Numero Di Giorni novembre 2017
        Dim giorni As Integer = Day(VarData)
        Dim mesi As Integer = Month(VarData)
        Dim anni As Integer = Year(VarData)
        giorni = giorni + GgScad
        ' Example: issue date 20 January with 45 days gives day 35 of month 2, and the wrap below
        ' uses February's 28 days to yield 7 March.
        mesi = mesi + N_Mesi
        ' This wrap runs once and subtracts the month's length. Day 25 plus 15 in a 31-day month
        ' gives 40, which becomes day 9 of the next month.
        Select Case giorni
            ' DateSerial(anni, mesi + 1, 0) is the last day of month mesi, and DateSerial rolls a
            ' mesi past 12 into the next year, so this works before the year wrap below.
            Case Is > Day(DateSerial(anni, mesi + 1, 0))
                giorni = giorni - Day(DateSerial(anni, mesi + 1, 0))
                mesi = mesi + 1

        End Select
        ' Moves a month past December into the next year.
        Select Case mesi
            Case Is > 12
                mesi = mesi - 12
                anni = anni + 1

        End Select
        'NEED UN ORDINAMENTO
        'Giorno/mese/Giorno mese/Giorno mese

        If Giorno = 0 And Giorno1 = 0 And Giorno2 = 0 And Giorno3 = 0 Then GoTo salta

        ' With all four fixed days set, the computed day is raised to the first fixed day it does
        ' not exceed, and the ranges only line up when Giorno < Giorno1 < Giorno2 < Giorno3.
        ' Example with 5/15/25/30: day 18 becomes 25.
        If Giorno <> 0 And Giorno1 <> 0 And Giorno2 <> 0 And Giorno3 <> 0 Then
            Select Case giorni
                Case Is <= Giorno
                    giorni = Giorno
                Case Giorno + 1 To Giorno1
                    giorni = Giorno1
                Case Giorno1 + 1 To Giorno2
                    giorni = Giorno2
                Case Giorno2 + 1 To Giorno3
                    giorni = Giorno3
                ' Past the last fixed day the date moves to Giorno of the next month. If that
                ' month is excluded it moves one more month with day 10, and the checks run in the
                ' order mese1, mese2, mese3, each seeing the month left by the previous one.
                Case Else
                    giorni = Giorno
                    mesi = mesi + 1
                    If mesi > 12 Then mesi = mesi - 12 : anni = anni + 1
                    Select Case mesi
                        Case mese1
                            mesi = mesi + 1
                            giorni = 10
                    End Select
                    Select Case mesi
                        Case mese2
                            mesi = mesi + 1
                            giorni = 10
                    End Select
                    Select Case mesi
                        Case mese3
                            mesi = mesi + 1
                            giorni = 10
                    End Select

            End Select
        End If
        ' Each branch jumps to salta right after running, so the tests for fewer fixed days are
        ' not evaluated.
        If Giorno <> 0 And Giorno1 <> 0 And Giorno2 <> 0 And Giorno3 <> 0 Then
            GoTo salta

        End If
        ' Same snapping with three fixed days, Giorno3 being 0.
        If Giorno <> 0 And Giorno1 <> 0 And Giorno2 <> 0 And Giorno3 = 0 Then
            Select Case giorni
                Case Is <= Giorno
                    giorni = Giorno
                Case Giorno + 1 To Giorno1
                    giorni = Giorno1
                Case Giorno1 + 1 To Giorno2
                    giorni = Giorno2
                Case Else
                    giorni = Giorno
                    mesi = mesi + 1
                    If mesi > 12 Then mesi = mesi - 12 : anni = anni + 1
                    Select Case mesi
                        Case mese1
                            mesi = mesi + 1
                            giorni = 10
                    End Select
                    Select Case mesi
                        Case mese2
                            mesi = mesi + 1
                            giorni = 10
                    End Select
                    Select Case mesi
                        Case mese3
                            mesi = mesi + 1
                            giorni = 10
                    End Select
            End Select
        End If
        If Giorno <> 0 And Giorno1 <> 0 And Giorno2 <> 0 And Giorno3 = 0 Then
            GoTo salta

        End If
        ' Same snapping with two fixed days.
        If Giorno <> 0 And Giorno1 <> 0 And Giorno2 = 0 And Giorno3 = 0 Then
            Select Case giorni
                Case Is <= Giorno
                    giorni = Giorno
                Case Giorno + 1 To Giorno1
                    giorni = Giorno1
                Case Else
                    giorni = Giorno
                    mesi = mesi + 1
                    If mesi > 12 Then mesi = mesi - 12 : anni = anni + 1
                    Select Case mesi
                        Case mese1
                            mesi = mesi + 1
                            giorni = 10
                    End Select
                    Select Case mesi
                        Case mese2
                            mesi = mesi + 1
                            giorni = 10
                    End Select
                    Select Case mesi
                        Case mese3
                            mesi = mesi + 1
                            giorni = 10
                    End Select
            End Select
        End If
        If Giorno <> 0 And Giorno1 <> 0 And Giorno2 = 0 And Giorno3 = 0 Then
            GoTo salta

        End If
        ' Single fixed day: any day after Giorno moves to Giorno of the next month.
        If Giorno <> 0 And Giorno1 = 0 And Giorno2 = 0 And Giorno3 = 0 Then
            Select Case giorni
                Case Is <= Giorno
                    giorni = Giorno
                Case Else
                    giorni = Giorno
                    mesi = mesi + 1
                    If mesi > 12 Then mesi = mesi - 12 : anni = anni + 1
                    Select Case mesi
                        Case mese1
                            mesi = mesi + 1
                            giorni = 10
                        Case mese2
                            mesi = mesi + 1
                            giorni = 10
                        Case mese2
                            mesi = mesi + 1
                            giorni = 10
                    End Select


            End Select
        End If
        If Giorno <> 0 And Giorno1 = 0 And Giorno2 = 0 And Giorno3 = 0 Then
            GoTo salta

        End If

' Every path arrives here, including combinations such as Giorno = 0 with Giorno1 set, which match
' no branch and keep the computed day. The excluded-month check runs again for all paths: with
' mese1 = 9, 20 September becomes 10 October.
salta:
        'fine
        'Nel caso in cui il mese sia uguale a quello della scadenza - es il quindicesimo gg del mese sucessivo  a Settembre ! 
        ' vedere l'esempio escluso_per il_mese_di in condizionipagamento
        'aggiustiamo il mese                           (prima si aggiungeva 1 mese al mese successivo
        Select Case mesi
            Case mese1
                mesi = mesi + 1
                giorni = 10
            Case mese2
                mesi = mesi + 1
                giorni = 10
            Case mese3
                mesi = mesi + 1
                giorni = 10
        End Select
        'Controllo del superamento di dodici
        Select Case mesi
            ' Needed again because the exclusion step can push December to 13.
            Case Is > 12
                mesi = mesi - 12
                anni = anni + 1

        End Select

        'scadeza
        Dim VarData2 As Date

        '-----------------------------------------------29/30  21/03/2020
        Select Case giorni
            ' Days 29–31 act as end-of-month markers where the month is shorter, and
            ' DateSerial(anni, mesi + 1, 0) gives that month's last day.
            Case Is < 29
                VarData2 = DateSerial(anni, mesi, giorni)
            ' 29 in February becomes the 28th or 29th depending on leap year, while other months
            ' keep the 29th.
            Case 29
                Select Case mesi
                    Case 2
                        VarData2 = DateSerial(anni, mesi + 1, 0)
                    Case Else
                        VarData2 = DateSerial(anni, mesi, giorni)
                End Select
            ' The listed months are February and the 31-day months, so 30 becomes the end of
            ' February or the 31st, while 30-day months keep the 30th.
            Case 30
                Select Case mesi
                    Case 1
                        VarData2 = DateSerial(anni, mesi + 1, 0)
                    Case 2
                        VarData2 = DateSerial(anni, mesi + 1, 0)
                    Case 3
                        VarData2 = DateSerial(anni, mesi + 1, 0)
                    Case 5
                        VarData2 = DateSerial(anni, mesi + 1, 0)
                    Case 7
                        VarData2 = DateSerial(anni, mesi + 1, 0)
                    Case 8
                        VarData2 = DateSerial(anni, mesi + 1, 0)
                    Case 10
                        VarData2 = DateSerial(anni, mesi + 1, 0)
                    Case 12
                        VarData2 = DateSerial(anni, mesi + 1, 0)
                    Case Else
                        VarData2 = DateSerial(anni, mesi, giorni)
                End Select
            ' 31 always maps to the month's last day, for example 30 April.
            Case 31
                VarData2 = DateSerial(anni, mesi + 1, 0)


        End Select

        ' From here on errors are ignored without jumping to errore.
        On Error Resume Next
        ' When IsNt reports VarData2 as empty, the date is rebuilt directly from anni, mesi and
        ' giorni, and DateSerial rolls any overflowing day into the next month.
        If IsNt(VarData2) Then VarData2 = DateSerial(anni, mesi, giorni)
        CalcolaData_scadenza = VarData2

        Exit Function

errore:
        Resume Next


    End Function

    ''' <summary>
    ''' Creates view CercaStatoBadge, which links each contact to a site through the site code
    ''' inside the badge. A 9-character badge carries a 2-character code from position 3, and a
    ''' 10-character badge a 3-character code from position 3. Only sites whose IdStato equals
    ''' Id_StatoGlobale are kept.
    ''' </summary>
    Public Sub StringaStatoDaBadge()

        ' Any failure of the statement, for example when the view already exists, is silently
        ' ignored.
        On Error Resume Next

        SQL = " CREATE VIEW CercaStatoBadge AS ("


        SQL = SQL _
            & vbCrLf & " SELECT    C.Idcontatto,    LEN(C.Badge) AS Lun, SUBSTRING(C.Badge, 3, 2) AS Expr1, E.IdSede, C.Badge, E.IdStato" _
            & vbCrLf & " FROM            contatti AS C " _
            & vbCrLf & "                 INNER JOIN elencosedi AS E ON E.IdSede = SUBSTRING(C.Badge, 3, 2)" _
            & vbCrLf & " WHERE        (LEN(C.Badge) = 9)"
        ' The current Id_StatoGlobale is written into the view text, so the view keeps the state
        ' value from the call that created it.
        SQL = SQL & vbCrLf & " AND E.IdStato= " & Id_StatoGlobale

        ' UNION also removes duplicate rows across the two badge formats.
        SQL = SQL & vbCrLf & " UNION"

        SQL = SQL _
            & vbCrLf & " SELECT   C1.Idcontatto,     LEN(C1.Badge) AS Lun, SUBSTRING(C1.Badge, 3, 3) AS Expr1, E1.IdSede, C1.Badge, E1.IdStato" _
            & vbCrLf & " " _
            & vbCrLf & " FROM            contatti AS C1 " _
            & vbCrLf & "                 INNER JOIN elencosedi AS E1 ON E1.IdSede = SUBSTRING(C1.Badge, 3, 3)" _
            & vbCrLf & " WHERE        (LEN(C1.Badge) = 10)"

        SQL = SQL & vbCrLf & " AND E1.IdStato= " & Id_StatoGlobale

        SQL = SQL & vbCrLf & " )"


        ' Runs as DDL on the shared connection cn, so no rows come back.
        cn.Execute(SQL)

    End Sub

End Module
