' Rebuilds per-project exchange rates from stored rate tables and passes each rate on to the
' ApplicaTassoCalcolato routines. Each sub opens a driving recordset in the shared rrcd20 and
' walks it row by row. For each row it inverts the rate, hands it to the apply routine with a
' currency id and a date span, and finally releases recordsets through Close_rrcd.
' ConvertMediaInforEuro averages monthly CambiInfoEuro rates per currency and also writes them
' into cambi, while the two Uic variants pass each CambiUic period through one by one, one limited
' to a project and one across all projects. All three share the module globals sql, cn, P, PP and
' NomeContabilità, and drive the progress bar of whichever report form is loaded.
Imports ADODB

Partial Module GestionecambiProgetto

    ''' <summary>
    ''' Only currencies that occur in the accounting table for project C_Progetto are processed, and
    ''' only CambiInfoEuro rows dated on the first of a month count toward each currency's average.
    ''' </summary>
    Public Sub ConvertMediaInforEuro(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef Check2 As Boolean, ByRef Option5 As Boolean, ByRef C_Progetto As Double, ByRef C_Valuta As Double)

        On Error GoTo L1


        ' Any missing argument or non-date bound ends the sub silently, before anything is
        ' deleted.
        If IsNothing.IsNt(DataInizio) = True Then Exit Sub

        If IsNothing.IsNt(DataFine) = True Then Exit Sub

        If IsNothing.IsNt(C_Valuta) = True Then Exit Sub

        If IsNothing.IsNt(C_Progetto) = True Then Exit Sub

        If IsDate(DataInizio) = False Then Exit Sub
        If IsDate(DataFine) = False Then Exit Sub
        'diventa percento i cambi in euro

        Dim Tasso, X_tasso As Double
        Tasso = 0
        ' An empty accounting table name defaults to Partitadoppia; the name is spliced into the
        ' exists subquery below.
        If IsNothing.IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        ' Clears this project's cambi rows whose start falls in the requested span, so the loop
        ' below rewrites them instead of piling up new rows.
        sql = "delete from cambi"

        sql = sql & vbCrLf & " where ( idprogetto = " & C_Progetto
        sql = sql & vbCrLf & ") "

        sql = sql & vbCrLf & " and inizio between " & StringaData(DataInizio) & " and " & StringaData(DataFine)
        cn.Execute(sql)


        sql = "SELECT     "
        sql = sql & vbCrLf & " AVG(CambiInfoEuro.Tasso) AS TassoInforEuro, "
        sql = sql & vbCrLf & " valute.Descrizione, "
        sql = sql & vbCrLf & " valute.Id"
        sql = sql & vbCrLf & " FROM         "
        sql = sql & vbCrLf & " CambiInfoEuro "
        sql = sql & vbCrLf & " INNER JOIN valute ON CambiInfoEuro.IsoValuta = valute.Descrizione"

        'usiamo direttamente il progetto da modificare 

        DataComodo = DateSerial(Year(DataInizio), Month(DataInizio), 1)
        ' The range starts on the first of DataInizio's month, which is earlier than the delete
        ' window when DataInizio is mid-month; e.g. DataInizio 15 March gives 1 March, so a 1
        ' March cambi row survives the delete and is found and overwritten below.
        sql = sql & vbCrLf & " where      (CambiInfoEuro.Inizio BETWEEN " & StringaData(DataComodo)
        sql = sql & vbCrLf & " AND " & StringaData(DataFine)
        sql = sql & vbCrLf & " )"

        sql = sql & vbCrLf & " And exists (Select idValuta from " & NomeContabilità & " P where idValuta = valute.id and p.idprogettorendiconto= " & C_Progetto & ")"

        sql = sql & vbCrLf & " and   day(CambiInfoEuro.Inizio) = 1 "

        sql = sql & vbCrLf & " GROUP BY  valute.Descrizione, valute.Id"

        rrcd20.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        P = 0
        PP = 0
        ' MoveLast before RecordCount makes the keyset cursor report the full count; P is each
        ' currency's share of a 0 to 10000 bar, e.g. 3 currencies give P = 3333.333333.
        If rrcd20.EOF = False Then
            rrcd20.MoveLast()
            P = rrcd20.RecordCount
            P = Math.Round(10000 / P, 6)
            rrcd20.MoveFirst()
        End If
        If TreatForms.IsLd("Gestione_BudgetReportAndSAL") = True Then
            Gestione_BudgetReportAndSAL.ProgressBar1.Visible = True
            Gestione_BudgetReportAndSAL.ProgressBar2.Visible = True
        ElseIf TreatForms.IsLd("Gestione_BudgetReportAndSALExtra") = True Then
            Gestione_BudgetReportAndSALExtra.ProgressBar1.Visible = True
            Gestione_BudgetReportAndSALExtra.ProgressBar2.Visible = True
        End If


        Do While rrcd20.EOF = False

            sql = "Select * from cambi"
            sql = sql & vbCrLf & " where      (Inizio BETWEEN " & StringaData(DataComodo)
            sql = sql & vbCrLf & " AND " & StringaData(DataFine)
            sql = sql & vbCrLf & " )"

            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( idprogetto = " & C_Progetto
            sql = sql & vbCrLf & ")  "
            sql = sql & vbCrLf & " and ( idValuta=" & rrcd20.Fields("id").Value
            sql = sql & vbCrLf & ") "

            rrcd3.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' Reuses the first existing cambi row for this project, currency and span, or appends
            ' one when none exists, so each currency gets one row written per run.
            If rrcd3.EOF = True Then
                rrcd3.AddNew()
            End If
            rrcd3.Fields("idprogetto").Value = C_Progetto
            rrcd3.Fields("IdValuta").Value = rrcd20.Fields("id").Value
            rrcd3.Fields("idsede").Value = Sede_progetto(C_Progetto)

            rrcd3.Fields("Inizio").Value = DataComodo
            rrcd3.Fields("Fine").Value = DataFine
            rrcd3.Fields("Tasso").Value = Math.Round(rrcd20.Fields("TassoInforEuro").Value, 6)
            rrcd3.Update()
            rrcd3.Close()

            ' The cambi table keeps the average as read, but the apply routine receives its
            ' reciprocal, e.g. an average of 1.25 is stored as 1.25 and passed as 0.8; a null
            ' average falls back to 1.
            Tasso = Math.Round(rrcd20.Fields("TassoInforEuro").Value, 6)
            If IsNothing.IsNt(Tasso) = True Then Tasso = 1
            Tasso = 1 / Tasso

            Dim X As Double
            X = rrcd20.Fields("id").Value

            ' The span passed is first-of-month to DataFine, the same one written to cambi, while
            ' the caller's DataInizio and DataFine travel along separately.
            ApplicaTassoCalcolatoX(C_Progetto, Tasso, X, DataComodo, DataFine, Check2, Option5, DataInizio, DataFine, C_Valuta)

            ' Resume Next stays in effect from here on, so errors in the progress update and in
            ' every later iteration are skipped instead of reaching L1.
            On Error Resume Next
            PP = PP + P
            ' PP wraps back to a single step once it passes 10000, keeping it inside the bar's
            ' range.
            If PP > 10000 Then PP = P
            If TreatForms.IsLd("Gestione_BudgetReportAndSAL") = True Then
                Gestione_BudgetReportAndSAL.ProgressBar1.Value = PP
            ElseIf TreatForms.IsLd("Gestione_BudgetReportAndSALExtra") = True Then
                Gestione_BudgetReportAndSALExtra.ProgressBar1.Value = PP
            End If
            rrcd20.MoveNext()
        Loop

        rrcd20.Close()
L0:
        Close_rrcd()

        Exit Sub
' Errors raised while the L1 handler is active land here and leave through Close_rrcd without a
' message.
L1:
        Resume L0
        Resume Next

    End Sub
    ''' <summary>
    ''' There is no error handler while building or opening the query, so a failure there
    ''' reaches the caller.
    ''' </summary>
    Public Sub ConvertUic(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef Check2 As Boolean, ByRef Option5 As Boolean, ByRef C_Progetto As Double, ByRef C_Valuta As Double)

        'diventa percento i cambi in euro

        Dim Tasso, X_tasso As Double
        Dim DataComodo As Date
        Tasso = 0
        If IsNothing.IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        sql = "SELECT     "
        sql = sql & vbCrLf & " CambiUic.IsoValuta, "
        sql = sql & vbCrLf & " CambiUic.Inizio, "
        sql = sql & vbCrLf & " CambiUic.Fine, "
        sql = sql & vbCrLf & " valute.id as IdValuta, "
        sql = sql & vbCrLf & " valute.descrizione, "
        sql = sql & vbCrLf & " CambiUic.Tasso"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " CambiUic "
        sql = sql & vbCrLf & " INNER JOIN"
        sql = sql & vbCrLf & " valute ON CambiUic.IsoValuta = valute.Descrizione "

        DataComodo = DateSerial(Year(DataInizio), Month(DataInizio), 1)

        ' Limits rates to currencies used in the accounting table for the global Id_Progetto; the
        ' same global, not C_Progetto, is passed to the apply routine below.
        sql = sql & vbCrLf & " where exists (select idValuta from"
        sql = sql & vbCrLf & " " & NomeContabilità & " "
        sql = sql & vbCrLf & " where " & NomeContabilità & ".IdValuta = valute.Id "
        sql = sql & vbCrLf & " and (" & NomeContabilità & ".idprogettorendiconto =" & Id_Progetto & "))"

        ' Both branches append the same start-date condition, so the query does not vary with
        ' Check2; the flag only travels on to ApplicaTassoCalcolatoX.
        If Check2 = True Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( "
            sql = sql & vbCrLf & " inizio "
            sql = sql & vbCrLf & " >  " & MaggioreStringaData(DataComodo)
            sql = sql & vbCrLf & ")"

        Else
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( "
            sql = sql & vbCrLf & " inizio "
            sql = sql & vbCrLf & " >  " & MaggioreStringaData(DataComodo)
            sql = sql & vbCrLf & ")"

        End If

        ' Grouping on every selected column collapses duplicate rate rows, and the ordering feeds
        ' each currency's periods in start-date order.
        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " valute.id, "
        sql = sql & vbCrLf & " valute.Descrizione, "
        sql = sql & vbCrLf & " CambiUic.IsoValuta, "
        sql = sql & vbCrLf & " CambiUic.Inizio,"
        sql = sql & vbCrLf & " CambiUic.Fine,"
        sql = sql & vbCrLf & " CambiUic.Tasso"
        sql = sql & vbCrLf & " ORDER BY CambiUic.IsoValuta, CambiUic.Inizio"
        rrcd20.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' From here until the first iteration's progress update, errors show a message and end the
        ' run through Close_rrcd.
        On Error GoTo L1
        If rrcd20.EOF = False Then
            rrcd20.MoveLast()
            P = rrcd20.RecordCount
            ' P scales progress to 10 per full pass rather than 10000, e.g. 20 rows give P = 0.5;
            ' PP is not reset here, so it continues from its current value.
            P = Math.Round(10 / P, 6)
            rrcd20.MoveFirst()
        End If
        If TreatForms.IsLd("Gestione_BudgetReportAndSAL") = True Then
            Gestione_BudgetReportAndSAL.ProgressBar1.Visible = True
            Gestione_BudgetReportAndSAL.ProgressBar2.Visible = True
        ElseIf TreatForms.IsLd("Gestione_BudgetReportAndSALExtra") = True Then
            Gestione_BudgetReportAndSALExtra.ProgressBar1.Visible = True
            Gestione_BudgetReportAndSALExtra.ProgressBar2.Visible = True
        End If


        Do While rrcd20.EOF = False

            ' Each CambiUic row is applied over its own Inizio to Fine period with the reciprocal
            ' of its rate, e.g. 4 becomes 0.25.
            Tasso = CDbl(rrcd20.Fields("Tasso").Value)
            If IsNothing.IsNt(Tasso) = True Then Tasso = 1
            Tasso = 1 / Tasso

            Dim X As Double
            Dim InizioCambio, FineCambio As Date
            X = rrcd20.Fields("IdValuta").Value
            InizioCambio = rrcd20.Fields("Inizio").Value
            FineCambio = rrcd20.Fields("Fine").Value

            ApplicaTassoCalcolatoX(Id_Progetto, Tasso, X, InizioCambio, FineCambio, Check2, Option5, DataInizio, DataFine, C_Valuta)

            On Error Resume Next
            PP = PP + P
            If PP > 10000 Then PP = P
            If TreatForms.IsLd("Gestione_BudgetReportAndSAL") = True Then
                Gestione_BudgetReportAndSAL.ProgressBar1.Value = PP
            ElseIf TreatForms.IsLd("Gestione_BudgetReportAndSALExtra") = True Then
                Gestione_BudgetReportAndSALExtra.ProgressBar1.Value = PP
            End If
            ' From the first iteration onward errors show their message and resume at the next
            ' statement, so one failing row does not stop the loop.
            On Error GoTo L2
            rrcd20.MoveNext()
        Loop
L0:
        Close_rrcd()

        Exit Sub
L1:
        MsgBox(Err.Description)
        Resume L0
L2:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Same flow as ConvertUic but across every project: the exists filter keeps any currency
    ''' present in the accounting table, and the start filter uses DataInizio itself rather than its
    ''' month start.
    ''' </summary>
    Public Sub ConvertUicALL(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef Check2 As Boolean, ByRef Option5 As Boolean, ByRef C_Valuta As Double)

        'diventa percento i cambi in euro

        Dim Tasso, X_tasso As Double
        Dim DataComodo As Date
        Tasso = 0
        If IsNothing.IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        sql = "SELECT     "
        sql = sql & vbCrLf & " CambiUic.IsoValuta, "
        sql = sql & vbCrLf & " CambiUic.Inizio, "
        sql = sql & vbCrLf & " CambiUic.Fine, "
        sql = sql & vbCrLf & " valute.id as IdValuta, "
        sql = sql & vbCrLf & " valute.descrizione, "
        sql = sql & vbCrLf & " CambiUic.Tasso"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " CambiUic "
        sql = sql & vbCrLf & " INNER JOIN"
        sql = sql & vbCrLf & " valute ON CambiUic.IsoValuta = valute.Descrizione "

        sql = sql & vbCrLf & " where exists (select idValuta from"
        sql = sql & vbCrLf & " " & NomeContabilità & " "
        sql = sql & vbCrLf & " where " & NomeContabilità & ".IdValuta = valute.Id "
        sql = sql & vbCrLf & " )"

        DataComodo = DataInizio
        If Check2 = True Then
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( "
            sql = sql & vbCrLf & " inizio "
            sql = sql & vbCrLf & " >  " & MaggioreStringaData(DataComodo)
            sql = sql & vbCrLf & ")"

        Else
            sql = sql & vbCrLf & " and "
            sql = sql & vbCrLf & " ( "
            sql = sql & vbCrLf & " inizio "
            sql = sql & vbCrLf & " >  " & MaggioreStringaData(DataComodo)
            sql = sql & vbCrLf & ")"

        End If

        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & " valute.id, "
        sql = sql & vbCrLf & " valute.Descrizione, "
        sql = sql & vbCrLf & " CambiUic.IsoValuta, "
        sql = sql & vbCrLf & " CambiUic.Inizio,"
        sql = sql & vbCrLf & " CambiUic.Fine,"
        sql = sql & vbCrLf & " CambiUic.Tasso"
        sql = sql & vbCrLf & " ORDER BY CambiUic.IsoValuta, CambiUic.Inizio"
        ' No handler is set before the loop, so errors in building the query, opening it or the
        ' first apply call reach the caller.
        rrcd20.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd20.EOF = False Then
            rrcd20.MoveLast()
            P = rrcd20.RecordCount
            P = Math.Round(10 / P, 6)
            rrcd20.MoveFirst()
        End If
        If TreatForms.IsLd("Gestione_BudgetReportAndSAL") = True Then
            Gestione_BudgetReportAndSAL.ProgressBar1.Visible = True
            Gestione_BudgetReportAndSAL.ProgressBar2.Visible = True
        ElseIf TreatForms.IsLd("Gestione_BudgetReportAndSALExtra") = True Then
            Gestione_BudgetReportAndSALExtra.ProgressBar1.Visible = True
            Gestione_BudgetReportAndSALExtra.ProgressBar2.Visible = True
        ElseIf TreatForms.IsLd("Gestione_AnalisiONG") = True Then
            Gestione_AnalisiONG.ProgressBar1.Visible = True
            Gestione_AnalisiONG.ProgressBar2.Visible = True
        End If


        Do While rrcd20.EOF = False

            Tasso = CDbl(rrcd20.Fields("Tasso").Value)
            If IsNothing.IsNt(Tasso) = True Then Tasso = 1
            Tasso = 1 / Tasso

            Dim X As Double
            Dim InizioCambio, FineCambio As Date
            X = rrcd20.Fields("IdValuta").Value
            InizioCambio = rrcd20.Fields("Inizio").Value
            FineCambio = rrcd20.Fields("Fine").Value

            ' ApplicaTassoCalcolatoALL takes no project id, matching the query that is not
            ' filtered by project.
            ApplicaTassoCalcolatoALL(Tasso, X, InizioCambio, FineCambio, Check2, Option5, DataInizio, DataFine, C_Valuta)

            On Error Resume Next
            PP = PP + P
            If PP > 10000 Then PP = P
            If TreatForms.IsLd("Gestione_BudgetReportAndSAL") = True Then
                Gestione_BudgetReportAndSAL.ProgressBar1.Value = PP
            ElseIf TreatForms.IsLd("Gestione_BudgetReportAndSALExtra") = True Then
                Gestione_BudgetReportAndSALExtra.ProgressBar1.Value = PP
            ElseIf TreatForms.IsLd("Gestione_AnalisiONG") = True Then
                Gestione_AnalisiONG.ProgressBar1.Value = PP
            End If
            On Error GoTo L2
            rrcd20.MoveNext()
        Loop
' Close_rrcd runs on normal loop exit; errors after the first progress update go to L2 instead and
' resume inside the loop.
L0:
        Close_rrcd()

        Exit Sub
        Resume L0
L2:
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Module
