' Makes each accounting transaction balance in euro. It first puts 0.01 into zero DareRendiconto,
' AvereRendiconto, EuroDepositi and EuroPrelievi fields of rows that have an original deposit or
' withdrawal amount. It then groups rows by NumeroTransazione and idsede and finds groups whose
' euro deposits and withdrawals differ. Each difference is pushed onto the largest deposit or
' withdrawal row, so the group nets to zero. The first updates and the grouping query run on the
' shared connection cn; the per-row corrections and the final euro copy run on a second connection
' CN1 opened here, and a progress bar on whichever known form is loaded is advanced per group.
Imports ADODB
Imports System.Math
Partial Module GestionecambiProgetto
    ''' <summary>
    ''' DataInizio and DataFine filter only when both are set, and Option5 makes that window apply
    ''' to DataReport instead of datatransazione. N_RegArr together with C_sedR restricts the
    ''' correction to a single transaction group.
    ''' </summary>
    Public Sub ControllaQuadraturaOLD(ByVal DataInizio As Date, ByVal DataFine As Date, ByVal C_Sede As Double, ByVal C_Progetto As Double, ByVal C_Valuta As Double, ByVal Option5 As Boolean, ByVal N_RegArr As Double, ByVal C_sedR As Double)


        ' The table name is global and is defaulted here, so every later statement in this routine
        ' targets the same table.
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        ' A transaction number without its sede is rejected before any update runs, because the
        ' single-group filter near the end needs both values.
        If IsNt(C_sedR) And Not IsNt(N_RegArr) Then Exit Sub
        ' Flags with 0.01 the rows whose deposit has a zero DareRendiconto and no AvereRendiconto.
        ' The next statement does the same for the withdrawal side.
        sql = " Update " & NomeContabilità & "  set DareRendiconto = .01 where (DareRendiconto = 0 and importodepositi > 0 and not AvereRendiconto > 0) "
        If Not IsNt(C_Progetto) Then
            sql = sql & vbNewLine & " and "
            sql = sql & vbNewLine & " ( idprogettorendiconto = " & C_Progetto
            ' Stringa_Unione is appended before the closing parenthesis, so whatever it adds is
            ' grouped with the project test rather than with the later sede test.
            If S_Unione Then sql = sql & Stringa_Unione
            sql = sql & vbNewLine & ")"
        End If

        If Not IsNt(C_Sede) Then
            sql = sql & vbNewLine & " and "
            sql = sql & vbNewLine & " ( idsedecompetenza = " & C_Sede
            sql = sql & vbNewLine & ")"
        End If

        cn.Execute(sql)
        sql = " Update " & NomeContabilità & "  set AvereRendiconto = .01 where (AvereRendiconto = 0 and importoPrelievi > 0 and not DareRendiconto > 0) "
        If Not IsNt(C_Progetto) Then
            sql = sql & vbNewLine & " and "
            sql = sql & vbNewLine & " ( idprogettorendiconto = " & C_Progetto
            If S_Unione Then sql = sql & Stringa_Unione
            sql = sql & vbNewLine & ")"
        End If

        If Not IsNt(C_Sede) Then
            sql = sql & vbNewLine & " and "
            sql = sql & vbNewLine & " ( idsedecompetenza = " & C_Sede
            sql = sql & vbNewLine & ")"
        End If

        cn.Execute(sql)
        ' The euro pre-updates touch only rows dated after F_DataBilancio. They run before the
        ' grouping query, so a row with importodepositi 5 and eurodepositi 0 now adds 0.01 to its
        ' group's sum.
        sql = " Update " & NomeContabilità & "  set Eurodepositi = .01 where (eurodepositi = 0 and importodepositi > 0 and not europrelievi > 0) "
        sql = sql & vbNewLine & " and"
        sql = sql & vbNewLine & " ( datatransazione "
        sql = sql & vbNewLine & " > " & StringaData(F_DataBilancio)
        sql = sql & vbNewLine & ") "
        If Not IsNt(C_Progetto) Then
            sql = sql & vbNewLine & " and "
            sql = sql & vbNewLine & " ( idprogettorendiconto = " & C_Progetto
            If S_Unione Then sql = sql & Stringa_Unione
            sql = sql & vbNewLine & ")"
        End If

        If Not IsNt(C_Sede) Then
            sql = sql & vbNewLine & " and "
            sql = sql & vbNewLine & " ( idsedecompetenza = " & C_Sede
            sql = sql & vbNewLine & ")"
        End If

        cn.Execute(sql)
        sql = " Update " & NomeContabilità & "  set EuroPrelievi = .01 where (euroPrelievi = 0 and importoPrelievi > 0 and not EuroDepositi > 0) "
        sql = sql & vbNewLine & " and"
        sql = sql & vbNewLine & " ( datatransazione "
        sql = sql & vbNewLine & " > " & StringaData(F_DataBilancio)
        sql = sql & vbNewLine & ") "
        If Not IsNt(C_Progetto) Then
            sql = sql & vbNewLine & " and "
            sql = sql & vbNewLine & " ( idprogettorendiconto = " & C_Progetto
            If S_Unione Then sql = sql & Stringa_Unione
            sql = sql & vbNewLine & ")"
        End If

        If Not IsNt(C_Sede) Then
            sql = sql & vbNewLine & " and "
            sql = sql & vbNewLine & " ( idsedecompetenza = " & C_Sede
            sql = sql & vbNewLine & ")"
        End If

        cn.Execute(sql)
        Dim TBCON As New ADODB.Recordset
        Dim CN1 As New ADODB.Connection
        ' CN1 is a separate connection for the row corrections, so TBCON on cn stays open while
        ' rrcd13 is opened and updated on CN1.
        CN1.Open(ConnServer & "Database=" & Nome_Db)
        Dim differenza As Decimal
        TblOutput = "SELECT "
        TblOutput = TblOutput & " sum(eurodepositi-europrelievi) as differenza,"
        TblOutput = TblOutput & " NumeroTransazione,"
        TblOutput = TblOutput & " idsede"
        TblOutput = TblOutput & " FROM " & NomeContabilità & " "
        TblOutput = TblOutput & " where "
        ' The date window is added only when both bounds are set. Otherwise only the
        ' F_DataEsercizio limit below bounds the dates.
        If Not IsNt(DataInizio) And Not IsNt(DataFine) Then
            TblOutput = TblOutput & " ( "
            If Option5 Then
                TblOutput = TblOutput & "DataReport "
            Else
                TblOutput = TblOutput & "datatransazione "
            End If

            TblOutput = TblOutput & " between "
            TblOutput = TblOutput & StringaData(DataInizio)
            TblOutput = TblOutput & " AND "
            TblOutput = TblOutput & StringaData(DataFine)
            TblOutput = TblOutput & ") and "
        End If

        ' This lower bound uses F_DataEsercizio, whereas the euro pre-updates use F_DataBilancio.
        TblOutput = TblOutput & " ("
        TblOutput = TblOutput & " DataTransazione "
        TblOutput = TblOutput & " > " & StringaData(F_DataEsercizio)
        TblOutput = TblOutput & " ) "
        If Not IsNt(C_Progetto) Then
            TblOutput = TblOutput & " and "
            TblOutput = TblOutput & " ( idprogettorendiconto = " & C_Progetto
            If S_Unione Then TblOutput = TblOutput & Stringa_Unione
            TblOutput = TblOutput & ")"
        End If

        If Not IsNt(C_Sede) Then
            TblOutput = TblOutput & " and "
            TblOutput = TblOutput & " ( idsedecompetenza = " & C_Sede
            TblOutput = TblOutput & ")"
        End If

        If Not IsNt(C_Valuta) Then
            TblOutput = TblOutput & " and "
            TblOutput = TblOutput & " ( idValuta = " & C_Valuta
            TblOutput = TblOutput & ")"
        End If

        ' Rows marked Definito or Correzione, with any nonzero value, are left out of the sums and
        ' are therefore never corrected.
        TblOutput = TblOutput & " and "
        TblOutput = TblOutput & " ( Definito = 0 OR Definito IS NULL)"
        TblOutput = TblOutput & " and "
        TblOutput = TblOutput & " ( Correzione = 0 OR Correzione IS NULL)"
        TblOutput = TblOutput & " group BY "
        TblOutput = TblOutput & " NumeroTransazione,"
        TblOutput = TblOutput & " idsede"
        ' Only unbalanced groups are returned. A group whose euro deposits minus withdrawals is
        ' exactly 0 produces no row.
        TblOutput = TblOutput & " having ("
        TblOutput = TblOutput & " sum(eurodepositi-europrelievi) > 0 "
        TblOutput = TblOutput & " or "
        TblOutput = TblOutput & " sum(eurodepositi-europrelievi) < 0 ) "
        ' When a single transaction is requested, the filter goes into HAVING on the grouped
        ' columns, so only that group can be returned.
        If Not IsNt(N_RegArr) And Not IsNt(C_sedR) Then
            TblOutput = TblOutput & " and "
            TblOutput = TblOutput & " ( numerotransazione = " & N_RegArr
            TblOutput = TblOutput & " and idsede = " & C_sedR
            TblOutput = TblOutput & ")"
        End If

        TblOutput = TblOutput & " ORDER BY "
        TblOutput = TblOutput & " NumeroTransazione,"
        TblOutput = TblOutput & " idsede"
        TBCON.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        P = 0
        PP = 0
        ' P becomes the progress step per group. With 200 groups, P = 10000 / 200 = 50, so PP
        ' would reach 10000 after the last group.
        If Not TBCON.EOF Then
            TBCON.MoveLast()
            P = TBCON.RecordCount
            P = 10000 / P
            TBCON.MoveFirst()
        End If

        ' Only the first loaded form in this chain gets its bar shown. If Gestione_BudgetTabUn is
        ' loaded, the chain stops there with no bar shown and P unscaled.
        If TreatForms.IsLd("Gestione_BudgetTabUn") Then
        ElseIf TreatForms.IsLd("Gestione_BudgetReportAndSAL") Then
            Gestione_BudgetReportAndSAL.ProgressBar1.Visible = True
            Gestione_BudgetReportAndSAL.ProgressBar2.Visible = True
        ElseIf TreatForms.IsLd("cambi_applica") Then
            Cambi_applica.ProgressBar1.Visible = True
            ' For the exchange-application forms the step is multiplied by 100. With 200 groups P
            ' becomes 5000, so PP goes past 10000 and is reset every few groups.
            P = P * 100
        ElseIf TreatForms.IsLd("Cambi_ApplicaInforEuro") Then
            Cambi_ApplicaInforEuro.ProgressBar1.Visible = True
            P = P * 100
        ElseIf TreatForms.IsLd("Cambi_ApplicaMediaInforEuro") Then
            Cambi_ApplicaMediaInforEuro.ProgressBar1.Visible = True
            P = P * 100
        ElseIf TreatForms.IsLd("Cambi_ApplicaUic") Then
            Cambi_ApplicaUic.ProgressBar1.Visible = True
            P = P * 100
        ElseIf TreatForms.IsLd("CambiApplicaInforEuroSedi") Then
            CambiApplicaInforEuroSedi.ProgressBar1.Visible = True
            P = P * 100
        ElseIf TreatForms.IsLd("CambiApplicaInforEuroStati") Then
            CambiApplicaInforEuroStati.ProgressBar1.Visible = True
            P = P * 100
        ElseIf TreatForms.IsLd("CambiApplicaUicSedi") Then
            CambiApplicaUicSedi.ProgressBar1.Visible = True
            P = P * 100
        ElseIf TreatForms.IsLd("CambiApplicaUicStati") Then
            CambiApplicaUicStati.ProgressBar1.Visible = True
            P = P * 100
        ElseIf TreatForms.IsLd("Gestione_BudgetReportAndSALExtra") Then
            Gestione_BudgetReportAndSALExtra.ProgressBar1.Visible = True
            Gestione_BudgetReportAndSALExtra.ProgressBar2.Visible = True
        End If

        Dim NumeroTransazione As Long
        Dim idsede As Long
        ' differenza is a Decimal, so Nothing sets it to 0 before the loop.
        differenza = Nothing
        If TBCON.EOF Then
        Else

            Do While Not TBCON.EOF
                NumeroTransazione = TBCON!numerotransazione
                idsede = TBCON!idsede
                differenza = TBCON!differenza
                If IsNt(differenza) Then

                Else

                    sql = "select idtransazione, "
                    ' A negative difference means withdrawals exceed deposits. For example,
                    ' deposits 100.00 and withdrawals 100.02 give -0.02, and the largest deposit
                    ' becomes 100.02.
                    If differenza < 0 Then
                        sql = sql & vbNewLine & " eurodepositi"
                        sql = sql & vbNewLine & " from " & NomeContabilità
                        sql = sql & vbNewLine & " where "
                        sql = sql & vbNewLine & " NumeroTransazione = " & NumeroTransazione
                        sql = sql & vbNewLine & " and idsede = " & idsede
                        sql = sql & vbNewLine & " and eurodepositi > 0 and not eurodepositi is null "
                        sql = sql & vbNewLine & " order by eurodepositi desc"
                        rrcd13.Open(sql, CN1, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                        If Not rrcd13.EOF Then
                            rrcd13.MoveFirst()
                            ' Only the first row of the descending order, the largest deposit,
                            ' absorbs the whole difference. If the group has no positive deposit,
                            ' nothing is changed.
                            rrcd13!eurodepositi = rrcd13!eurodepositi + differenza * -1
                            rrcd13.Update()
                        End If

                    Else
                        ' A positive difference is added to the largest withdrawal. This side
                        ' selects any nonzero EuroPrelievi, so a negative value also qualifies.
                        ' For example, +0.03 raises a 50.00 withdrawal to 50.03.
                        sql = sql & vbNewLine & " EuroPrelievi"
                        sql = sql & vbNewLine & " from " & NomeContabilità
                        sql = sql & vbNewLine & " where "
                        sql = sql & vbNewLine & " NumeroTransazione = " & NumeroTransazione
                        sql = sql & vbNewLine & " and idsede = " & idsede
                        sql = sql & vbNewLine & " and europrelievi <> 0 and not europrelievi is null"
                        sql = sql & vbNewLine & " order by europrelievi desc "
                        ' Errors from here on, including the Open below, show a message box and
                        ' continue with the next statement. The handler is re-armed each time this
                        ' branch runs, because the loop switches it off at the Resume Next further
                        ' down.
                        On Error GoTo ErrorHandler

                        rrcd13.Open(sql, CN1, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                        If Not rrcd13.EOF Then
                            rrcd13.MoveFirst()
                            rrcd13!EuroPrelievi = rrcd13!EuroPrelievi + differenza
                            rrcd13.Update()
                        End If
                    End If

                    ' rrcd13 is a shared recordset and must be closed before the next group opens
                    ' it again.
                    rrcd13.Close()
                End If
                ' From this point errors are skipped without a message, including in the negative
                ' branch on later groups and in all the final updates.
                On Error Resume Next
                PP = PP + P
                ' PP restarts from one step instead of exceeding 10000, so CInt(PP) stays within
                ' that range.
                If PP > 10000 Then
                    PP = P
                End If

                If TreatForms.IsLd("Gestione_BudgetReportAndSAL") Then
                    Gestione_BudgetReportAndSAL.ProgressBar1.Value = CInt(PP)
                ElseIf TreatForms.IsLd("cambi_applica") Then
                    Cambi_applica.ProgressBar1.Value = CInt(PP)
                ElseIf TreatForms.IsLd("Cambi_ApplicaInforEuro") Then
                    Cambi_ApplicaInforEuro.ProgressBar1.Value = CInt(PP)
                ElseIf TreatForms.IsLd("Cambi_ApplicaMediaInforEuro") Then
                    Cambi_ApplicaMediaInforEuro.ProgressBar1.Value = CInt(PP)
                ElseIf TreatForms.IsLd("Cambi_ApplicaUic") Then
                    Cambi_ApplicaUic.ProgressBar1.Value = CInt(PP)
                ElseIf TreatForms.IsLd("CambiApplicaInforEuroSedi") Then
                    CambiApplicaInforEuroSedi.ProgressBar1.Value = CInt(PP)
                ElseIf TreatForms.IsLd("CambiApplicaInforEuroStati") Then
                    CambiApplicaInforEuroStati.ProgressBar1.Value = CInt(PP)
                ElseIf TreatForms.IsLd("CambiApplicaUicSedi") Then
                    CambiApplicaUicSedi.ProgressBar1.Value = CInt(PP)
                ElseIf TreatForms.IsLd("CambiApplicaUicStati") Then
                    CambiApplicaUicStati.ProgressBar1.Value = CInt(PP)
                ElseIf TreatForms.IsLd("Gestione_BudgetReportAndSALExtra") Then
                    Gestione_BudgetReportAndSALExtra.ProgressBar1.Value = CInt(PP)
                End If

                TBCON.MoveNext()
            Loop
        End If

        TBCON.Close()
        ' This repeats the first pre-update after the corrections, but it is filtered by project
        ' only, not by sede.
        sql = " Update " & NomeContabilità & "  set DareRendiconto = .01 where (DareRendiconto = 0 and importodepositi > 0 and not AvereRendiconto > 0) "
        If Not IsNt(C_Progetto) Then
            sql = sql & vbNewLine & " and "
            sql = sql & vbNewLine & " ( idprogettorendiconto = " & C_Progetto
            If S_Unione Then sql = sql & Stringa_Unione
            sql = sql & vbNewLine & ")"
        End If

        cn.Execute(sql)
        ' For rows whose Isovaluta matches 'euro', the rendiconto fields are copied from the
        ' now-corrected euro fields, limited to dates after F_DataBilancio and the project.
        sql = " Update " & NomeContabilità & "  set AvereRendiconto = EuroPrelievi where Isovaluta like 'euro' and not AvereRendiconto = EuroPrelievi "
        sql = sql & vbNewLine & " and"
        sql = sql & vbNewLine & " ( datatransazione "
        sql = sql & vbNewLine & " > " & StringaData(F_DataBilancio)
        sql = sql & vbNewLine & ") "
        If Not IsNt(C_Progetto) Then
            sql = sql & vbNewLine & " and "
            sql = sql & vbNewLine & " ( idprogettorendiconto = " & C_Progetto
            If S_Unione Then sql = sql & Stringa_Unione
            sql = sql & vbNewLine & ")"
        End If

        ' These copies run on CN1, the connection that made the corrections, before it is closed.
        CN1.Execute(sql)
        sql = " Update " & NomeContabilità & "  set DareRendiconto = EuroDepositi where Isovaluta like 'euro' and not DareRendiconto = EuroDepositi "
        sql = sql & vbNewLine & " and"
        sql = sql & vbNewLine & " ( datatransazione "
        sql = sql & vbNewLine & " > " & StringaData(F_DataBilancio)
        sql = sql & vbNewLine & ") "
        If Not IsNt(C_Progetto) Then
            sql = sql & vbNewLine & " and "
            sql = sql & vbNewLine & " ( idprogettorendiconto = " & C_Progetto
            If S_Unione Then sql = sql & Stringa_Unione
            sql = sql & vbNewLine & ")"
        End If

        CN1.Execute(sql)
        CN1.Close()
        ' Exit Sub keeps the normal path from running into the handler.
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
        ' After the message, execution continues after the failing statement, so one failed group
        ' does not stop the rest of the loop.
        Resume Next
    End Sub
End Module
