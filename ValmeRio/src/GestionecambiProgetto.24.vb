' Two routines balance each transaction of the ledger table named by NomeContabilità, working only
' on rows dated after the balance date. ControllaArrotondamentoTutti works on the euro columns: it
' sets 0.01 placeholders and rounds amounts to two decimals; for each NumeroTransazione and idsede
' pair whose deposits and withdrawals do not net to zero, it adds the whole difference to one row;
' finally it copies the euro amounts into the report columns of euro rows.
' ControllaQuadraturaTutto applies the placeholder and balancing steps to DareRendiconto and
' AvereRendiconto. Both routines drive the label and progress bar of CambiApplicaEsercizioAperto.
Partial Module GestionecambiProgetto

    Public Sub ControllaArrotondamentoTutti(ByRef DataInizio As Date, ByRef DataFine As Date)

        Dim rs As ADODB.Recordset
        Dim cnc As ADODB.Connection
        Dim TotaleRighe As Decimal
        Dim Differenza As Decimal
        Dim NTransazioneC As Integer
        Dim IdsedeC As Integer
        Dim DataStart As String

        ' With no ledger table name set, the table Partitadoppia is used; every statement below
        ' builds its table name from NomeContabilità.
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        DataStart = DataStartElaborazioneCambi()

        rs = New ADODB.Recordset
        cnc = New ADODB.Connection

        ' The grouped query is read through this local connection cnc, while the UPDATE statements
        ' and the edits made through rrcd13 are executed through cn.
        cnc.Open(ConnServer & "Database=" & Nome_Db)

        On Error GoTo ErroreArrotondamento

        ' A row whose original deposit is positive but whose euro deposit converted to zero gets
        ' 0.01, unless it already has a positive euro withdrawal. Only rows after F_DataBilancio
        ' whose definito is 0 or NULL are touched.
        sql = " Update " & NomeContabilità & "  Set Eurodepositi = .01 where (eurodepositi = 0 And importodepositi > 0 And Not EuroPrelievi > 0) "

        sql = sql & vbCrLf & " And" & _
        vbCrLf & " datatransazione   > " & StringaData(F_DataBilancio)

       
    sql = sql & vbCrLf & " And " & _
       "(definito= 0 Or definito Is null)"
    cn.Execute(sql)


        ' This is the mirror step for withdrawals: a positive importoPrelievi with a zero
        ' EuroPrelievi gets 0.01, unless EuroDepositi is positive.
        sql = " Update " & NomeContabilità & "  Set EuroPrelievi = .01 where (euroPrelievi = 0 And importoPrelievi > 0 And Not EuroDepositi > 0) "

        sql = sql & vbCrLf & " And" & _
        vbCrLf & " datatransazione   > " & StringaData(F_DataBilancio)

   
        sql = sql & vbCrLf & " And " & _
       "(definito= 0 Or definito Is null)"
        cn.Execute(sql)

        ' The six rounding updates filter on Id_DataBilancio rather than F_DataBilancio and ignore
        ' definito. Because every amount then has two decimals, the per-group sums below are whole
        ' cents.
        sql = "update " & NomeContabilità & " Set Eurodepositi = Round(Eurodepositi, 2) where dataTransazione > " & StringaData(Id_DataBilancio)


        cn.Execute(sql)

        sql = "update " & NomeContabilità & " Set EuroPrelievi = Round(EuroPrelievi, 2) where dataTransazione > " & StringaData(Id_DataBilancio)


        cn.Execute(sql)

        sql = "update " & NomeContabilità & " Set Importodepositi = Round(Importodepositi, 2) where dataTransazione > " & StringaData(Id_DataBilancio)


        cn.Execute(sql)


        sql = "update " & NomeContabilità & " Set ImportoPrelievi = Round(ImportoPrelievi, 2) where dataTransazione > " & StringaData(Id_DataBilancio)


        cn.Execute(sql)


        sql = "update " & NomeContabilità & " Set DareRendiconto = Round(DareRendiconto, 2) where dataTransazione > " & StringaData(Id_DataBilancio)


        cn.Execute(sql)

        sql = "update " & NomeContabilità & " Set AvereRendiconto = Round(AvereRendiconto, 2) where dataTransazione > " & StringaData(Id_DataBilancio)


        cn.Execute(sql)

        ' The query returns one row per NumeroTransazione and idsede with the net euro balance,
        ' deposits minus withdrawals. HAVING > 0 OR < 0 keeps only unbalanced groups, so groups
        ' whose sum is zero or NULL never reach the loop.
        sql = "Select "

        sql = sql & vbCrLf & " sum(eurodepositi-europrelievi) As differenza,"
        sql = sql & vbCrLf & " NumeroTransazione,"
        sql = sql & vbCrLf & " idsede"

        sql = sql & vbCrLf & " FROM " & NomeContabilità & " "


        sql = sql & vbCrLf & " where "


        sql = sql & vbCrLf & " datatransazione   > " & StringaData(F_DataBilancio)

    
    sql = sql & vbCrLf & " And " & _
       "(definito= 0 Or definito Is null)"

        sql = sql & vbCrLf & " group BY "

        sql = sql & vbCrLf & " NumeroTransazione,"
        sql = sql & vbCrLf & " idsede"

        sql = sql & vbCrLf & " having"

        sql = sql & vbCrLf & " sum(eurodepositi-europrelievi) > 0 "

        sql = sql & vbCrLf & " Or "

        sql = sql & vbCrLf & " sum(eurodepositi-europrelievi) < 0 "

        sql = sql & vbCrLf & " ORDER BY "

        sql = sql & vbCrLf & " NumeroTransazione,"
        sql = sql & vbCrLf & " idsede"

        ' A keyset cursor is opened so that MoveLast and RecordCount give the number of unbalanced
        ' groups before the loop starts.
        rs.Open(sql, cnc, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        P = 0
        PP = 0
        ' When there are no unbalanced groups, P stays 0, the division below is skipped and the
        ' While loop does not run.
        If Not rs.EOF Then

        rs.MoveLast()
        P = rs.RecordCount

        TotaleRighe = P

        With CambiApplicaEsercizioAperto
            .Label2.Text = "Diff. " & TotaleRighe
            .Label2.Refresh()
        End With

        ' P becomes the progress step per group on a 10000 scale. With 400 groups each row adds
        ' 25. With 3 groups each adds 3333.333333, and three rows give 9999.999999, which CInt
        ' turns into 10000.
        P = Math.Round(10000 / P, 6)

        rs.MoveFirst()

        End If
        With CambiApplicaEsercizioAperto
            .ProgressBar1.Visible = True
        End With

        Differenza = 0

        While Not rs.EOF
            NTransazioneC = rs.Fields("numerotransazione").Value
            IdsedeC = rs.Fields("idsede").Value
            Differenza = rs.Fields("Differenza").Value

            With CambiApplicaEsercizioAperto
                .Label2.Text = "Diff. " & TotaleRighe & " € " & Differenza
                .Label2.Refresh()
            End With


            If Not IsNt(Differenza) Then
                sql = "Select idtransazione, "
                ' A negative difference means withdrawals exceed deposits, so the largest positive
                ' eurodepositi row absorbs the gap. For example, deposits of 100.00 against
                ' withdrawals of 100.01 give -0.01, and that deposit grows by 0.01 so the group
                ' nets to zero. If no row has a positive deposit, the group stays unbalanced.
                If Differenza < 0 Then
                    sql = sql & vbCrLf & " eurodepositi"
                    sql = sql & vbCrLf & " from " & NomeContabilità
                    sql = sql & vbCrLf & " where "
                    sql = sql & vbCrLf & " NumeroTransazione = " & NTransazioneC
                    sql = sql & vbCrLf & " And idsede = " & IdsedeC
                    sql = sql & vbCrLf & " And eurodepositi > 0 And Not eurodepositi Is null "
                    sql = sql & vbCrLf & " order by eurodepositi desc"
                    rrcd13.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                    If rrcd13.EOF = False Then
                        rrcd13.MoveFirst()
                        rrcd13.Fields("eurodepositi").Value = rrcd13.Fields("eurodepositi").Value + (Differenza * -1)
                        Cn_rrcd1Update(rrcd13)
                    End If

                Else
                    ' A positive difference is added to the largest nonzero europrelievi row. For
                    ' example, a net +0.02 raises that withdrawal by 0.02, and the group then sums
                    ' to zero.
                    sql = sql & vbCrLf & " EuroPrelievi"
                    sql = sql & vbCrLf & " from " & NomeContabilità
                    sql = sql & vbCrLf & " where "
                    sql = sql & vbCrLf & " NumeroTransazione = " & NTransazioneC
                    sql = sql & vbCrLf & " And idsede = " & IdsedeC
                    sql = sql & vbCrLf & " And europrelievi <> 0 And Not europrelievi Is null"
                    sql = sql & vbCrLf & " order by europrelievi desc "

                    rrcd13.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                    If rrcd13.EOF = False Then
                        rrcd13.MoveFirst()
                        rrcd13.Fields("europrelievi").Value = rrcd13.Fields("europrelievi").Value + Differenza
                        Cn_rrcd1Update(rrcd13)
                    End If

                End If

                ' rrcd13 is closed after each group so the same recordset can be reopened with the
                ' next group's query.
                rrcd13.Close()

            End If

            'avanza etichette segnalazione
            On Error Resume Next
            ' The progress update runs under On Error Resume Next, so a display error cannot stop
            ' the balancing. If PP would pass 10000, it wraps back to a single step.
            PP = PP + P

            If PP > 10000 Then PP = P

            CambiApplicaEsercizioAperto.ProgressBar1.Value = CInt(PP)
            ' The real error handler is restored before the next group is processed.
            On Error GoTo ErroreArrotondamento

            rs.MoveNext()


        End While


        rs.Close()

        ' Once balancing is done, rows whose Isovaluta is like 'euro' take their report amounts
        ' from the balanced euro columns. Rows already equal are skipped, and ReportLocked rows
        ' (nonzero) are left alone, unlike the definito filter used above.
        sql = " Update " & NomeContabilità & "  Set AvereRendiconto = EuroPrelievi where Isovaluta Like 'euro' and not AvereRendiconto = EuroPrelievi "

        sql = sql & vbCrLf & " AND datatransazione   > " & StringaData(F_DataBilancio)

    sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL) "

        cn.Execute(sql)

        sql = " Update " & NomeContabilità & "  set DareRendiconto = EuroDepositi where Isovaluta like 'euro' and not DareRendiconto = EuroDepositi "

        sql = sql & vbCrLf & " AND datatransazione   > " & StringaData(F_DataBilancio)

    sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL) "

        cn.Execute(sql)

        cnc.Close()
        Exit Sub
ErroreArrotondamento:
        ' A pending edit on rrcd13 is cancelled before the recordset is closed. Err.Raise then
        ' passes the original number, source and description up to the caller.
        If rrcd13.State <> ADODB.ObjectStateEnum.adStateClosed Then
            If rrcd13.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd13.CancelUpdate()
            rrcd13.Close()
        End If
        Err.Raise(Err.Number, Err.Source, Err.Description)
    End Sub


    ''' <summary>
    ''' This routine follows the same steps as ControllaArrotondamentoTutti but on DareRendiconto
    ''' and AvereRendiconto. It filters on ReportLocked instead of definito and uses the connection
    ''' RC for the grouped read.
    ''' </summary>
    Sub ControllaQuadraturaTutto(ByVal DataInizio As Date, ByVal DataFine As Date)


        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        On Error GoTo EDDD

        ' A DareRendiconto of 0 with a positive importodepositi gets 0.01, unless AvereRendiconto
        ' is already positive. These placeholder updates run through cn before RC is opened.
        sql = " Update " & NomeContabilità & "  set DareRendiconto = .01 where (DareRendiconto = 0 and importodepositi > 0 and not AvereRendiconto > 0) "
        sql = sql & vbCrLf & " AND"
        sql = sql & vbCrLf & " datatransazione   > " & StringaData(F_DataBilancio)

    sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL) "
        cn.Execute(sql)

        ' This is the mirror placeholder for AvereRendiconto, driven by a positive importoPrelievi
        ' and skipped when DareRendiconto is positive.
        sql = " Update " & NomeContabilità & "  set AvereRendiconto = .01 where (AvereRendiconto = 0 and importoPrelievi > 0 and not DareRendiconto > 0) "
        sql = sql & vbCrLf & " AND"
        sql = sql & vbCrLf & " datatransazione   > " & StringaData(F_DataBilancio)

    sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL) "
        cn.Execute(sql)

        ' The bar is reset because this routine can run after another pass has left it partly
        ' filled.
        CambiApplicaEsercizioAperto.ProgressBar1.Value = 0

        Dim rs As ADODB.Recordset
        Dim RC As ADODB.Connection


        rs = New ADODB.Recordset
        RC = New ADODB.Connection

        RC.Open(ConnServer & "Database=" & Nome_Db)


        ' The grouped query returns the net of DareRendiconto minus AvereRendiconto per
        ' NumeroTransazione and idsede, keeping only nonzero sums.
        sql = "SELECT "

        sql = sql & vbCrLf & " sum(DareRendiconto-AvereRendiconto) as differenza,"
        sql = sql & vbCrLf & " NumeroTransazione,"
        sql = sql & vbCrLf & " idsede"

        sql = sql & vbCrLf & " FROM " & NomeContabilità & " "

        sql = sql & vbCrLf & " where "

        sql = sql & vbCrLf & " datatransazione   > " & StringaData(F_DataBilancio)

    sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL) "
        sql = sql & vbCrLf & " group BY "

        sql = sql & vbCrLf & " NumeroTransazione,"
        sql = sql & vbCrLf & " idsede"

        sql = sql & vbCrLf & " having"

        sql = sql & vbCrLf & " sum(DareRendiconto-AvereRendiconto) > 0 "

        sql = sql & vbCrLf & " or "

        sql = sql & vbCrLf & " sum(DareRendiconto-AvereRendiconto) < 0 "

        sql = sql & vbCrLf & " ORDER BY "

        sql = sql & vbCrLf & " NumeroTransazione,"
        sql = sql & vbCrLf & " idsede"

        rs.Open(sql, RC, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


        P = 0
        PP = 0
        Dim bR As Integer
        bR = 0
        If Not rs.EOF Then

        rs.MoveLast()
        P = rs.RecordCount

        ' bR keeps the group count for the label, because P is overwritten with the progress step
        ' on the next line.
        bR = CInt(P)

        P = Math.Round(10000 / P, 6)

        rs.MoveFirst()
        End If

        Dim NTransazioneC As Integer
        Dim IdsedeC As Integer

        CambiApplicaEsercizioAperto.Label2.Text = bR
        CambiApplicaEsercizioAperto.Label2.Refresh()

        With CambiApplicaEsercizioAperto
            .ProgressBar1.Visible = True
        End With

        Dim Differenza As Decimal
        Differenza = 0


        CambiApplicaEsercizioAperto.Label2.Text = bR & "                 in Valuta " & Differenza

        CambiApplicaEsercizioAperto.Label2.Refresh()

        While Not rs.EOF
            NTransazioneC = rs.Fields("numerotransazione").Value
            IdsedeC = rs.Fields("idsede").Value
            Differenza = rs.Fields("Differenza").Value
            CambiApplicaEsercizioAperto.Label2.Text = bR & "                 in Valuta " & Differenza
            CambiApplicaEsercizioAperto.Label2.Refresh()

            If Not IsNt(Differenza) Then
                sql = "select idtransazione, "
                ' A negative difference means Avere exceeds Dare, so its absolute value is added
                ' to the largest positive DareRendiconto row. For example, Dare 50.00 against
                ' Avere 50.03 gives -0.03, and that row becomes 0.03 larger.
                If Differenza < 0 Then
                    sql = sql & vbCrLf & " DareRendiconto"
                    sql = sql & vbCrLf & " from " & NomeContabilità
                    sql = sql & vbCrLf & " where "
                    sql = sql & vbCrLf & " NumeroTransazione = " & NTransazioneC
                    sql = sql & vbCrLf & " and idsede = " & IdsedeC
                    sql = sql & vbCrLf & " and DareRendiconto > 0 and not DareRendiconto is null "
                    sql = sql & vbCrLf & " order by DareRendiconto desc"

                    rrcd13.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                    If rrcd13.EOF = False Then
                        rrcd13.MoveFirst()
                        rrcd13.Fields("DareRendiconto").Value = rrcd13.Fields("DareRendiconto").Value + (Differenza * -1)
                        Cn_rrcd1Update(rrcd13)
                    End If

                Else
                    ' A positive difference is added to the largest nonzero AvereRendiconto row,
                    ' bringing the group's Dare minus Avere to zero.
                    sql = sql & vbCrLf & " AvereRendiconto"
                    sql = sql & vbCrLf & " from " & NomeContabilità
                    sql = sql & vbCrLf & " where "
                    sql = sql & vbCrLf & " NumeroTransazione = " & NTransazioneC
                    sql = sql & vbCrLf & " and idsede = " & IdsedeC
                    sql = sql & vbCrLf & " and AvereRendiconto <> 0 and not AvereRendiconto is null"
                    sql = sql & vbCrLf & " order by AvereRendiconto desc "

                    rrcd13.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                    If rrcd13.EOF = False Then
                        rrcd13.MoveFirst()
                        rrcd13.Fields("AvereRendiconto").Value = rrcd13.Fields("AvereRendiconto").Value + Differenza
                        Cn_rrcd1Update(rrcd13)
                    End If

                End If

                rrcd13.Close()

            End If

            'avanza etichette segnalazione
            On Error Resume Next
            PP = PP + P

            If PP > 10000 Then PP = P

            CambiApplicaEsercizioAperto.ProgressBar1.Value = CInt(PP)
            On Error GoTo EDDD


            rs.MoveNext()

        End While

        rs.Close()

        sql = " Update " & NomeContabilità & "  set AvereRendiconto = AvereRendiconto where Isovaluta like 'euro' and not AvereRendiconto = AvereRendiconto "
        sql = sql & vbCrLf & " AND"
        sql = sql & vbCrLf & " datatransazione   > " & StringaData(F_DataBilancio)

        sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL) "
        RC.Execute(sql)
        sql = " Update " & NomeContabilità & "  set DareRendiconto = DareRendiconto where Isovaluta like 'euro' and not DareRendiconto = DareRendiconto "
        sql = sql & vbCrLf & " AND"
        sql = sql & vbCrLf & " datatransazione   > " & StringaData(F_DataBilancio)

    sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL) "
        RC.Execute(sql)

        RC.Close()

        Exit Sub
' Unlike the first routine, this handler shows the error text in a message box before closing
' rrcd13 and re-raising the error.
EDDD:
        MsgBox(Err.Description)
        If rrcd13.State <> ADODB.ObjectStateEnum.adStateClosed Then
            If rrcd13.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd13.CancelUpdate()
            rrcd13.Close()
        End If
        Err.Raise(Err.Number, Err.Source, Err.Description)

    End Sub

End Module
