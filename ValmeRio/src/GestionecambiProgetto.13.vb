' Reconciles a ledger table's amounts with reporting currency and euro. Two routines copy stored
' amounts into the reporting columns DareRendiconto/AvereRendiconto. The ConvertInforEuro routines
' read rate periods from CambiInfoEuro, invert each rate and pass one period at a time to an
' update routine that writes the euro columns, advancing a progress bar on whichever report form
' is loaded. All of them build SQL in the shared `sql` string, run it on `cn`, and default the
' table name in NomeContabilità to "Partitadoppia" when it is empty. Errors show a message box and
' `Resume Next` carries on with the following statement.
Partial Module GestionecambiProgetto

    ''' <summary>
    ''' Copies deposits and withdrawals unchanged into the reporting columns and sets TassoCambio to
    ''' 1. It then stamps the ISO code of the same currency on the same rows. Both UPDATEs use an
    ''' identical filter: currency, project and a date range. A blank date, currency or project
    ''' aborts before anything is written.
    ''' </summary>
    Public Sub GiraImportiInValutaDiRendicontazione(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef Check2 As Boolean, ByRef Option5 As Boolean, ByRef C_Progetto As Double, ByRef C_Valuta As Double)

        Dim mySQLC As String
        If IsNt(DataInizio) Then Exit Sub
        If IsNt(DataFine) Then Exit Sub
        If IsNt(C_Valuta) Then Exit Sub
        If IsNt(C_Progetto) Then Exit Sub
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"

        On Error GoTo ERR_LABEL
        ' A rate of 1 is stored because the amounts stay in their own currency: for example, 500
        ' in importodepositi becomes DareRendiconto 500.
        sql = " update " & NomeContabilità & " set  "
        sql = sql + vbNewLine & " DareRendiconto = importodepositi,"
        sql = sql + vbNewLine & " AvereRendiconto=  importoprelievi, TassoCambio = 1 "
        sql = sql + vbNewLine & " where "
        sql = sql + vbNewLine & " idValuta=  " & C_Valuta
        sql = sql + vbNewLine & " and "
        sql = sql + vbNewLine & "  ( idprogettorendiconto =" & C_Progetto
        ' Stringa_Unione is appended inside the same parenthesised group as the project condition,
        ' so its text is combined with that single condition.
        If S_Unione = True Then sql = sql & Stringa_Unione
        sql = sql + vbNewLine & ")"
        sql = sql + vbNewLine & " and ( "
        ' In this routine Option5 selects DataReport and otherwise datatransazione; both range
        ' ends are inclusive because of BETWEEN.
        If Option5 = True Then
            sql = sql + vbNewLine & " DataReport "
        Else
            sql = sql + vbNewLine & " datatransazione "
        End If
        sql = sql + vbNewLine & " between " & StringaData(DataInizio)
        sql = sql + vbNewLine & " AND " & StringaData(DataFine)
        sql = sql + vbNewLine & ") "
        On Error GoTo ERR_LABEL
        cn.Execute(sql)
        ' F_ValutaIso's result is quoted with single quotes doubled, so an apostrophe in the code
        ' cannot end the SQL literal.
        mySQLC = F_ValutaIso(C_Valuta)
        sql = " update " & NomeContabilità & " set  "
        sql = sql + vbNewLine & " IsoValuta ='" & Replace(mySQLC, "'", "''") & "'"
        sql = sql + vbNewLine & " where "
        sql = sql + vbNewLine & " idValuta=  " & C_Valuta
        sql = sql + vbNewLine & " and "
        sql = sql + vbNewLine & "  ( idprogettorendiconto =" & C_Progetto
        If S_Unione = True Then sql = sql & Stringa_Unione
        sql = sql + vbNewLine & ")"
        sql = sql + vbNewLine & " and ( "
        If Option5 = True Then
            sql = sql + vbNewLine & " DataReport "
        Else
            sql = sql + vbNewLine & " datatransazione "
        End If
        sql = sql + vbNewLine & " between " & StringaData(DataInizio)
        sql = sql + vbNewLine & " AND " & StringaData(DataFine)
        sql = sql + vbNewLine & ") "
        On Error GoTo ERR_LABEL
        cn.Execute(sql)

        Exit Sub
ERR_LABEL:
        MsgBox(Err.Description)
        ' Resume Next means a failed first UPDATE still lets the IsoValuta UPDATE run.
        Resume Next

    End Sub
    ''' <summary>
    ''' Copies the existing euro amounts into the reporting columns for the project's rows dated
    ''' before LaDataDef(). It does nothing unless the currency id is exactly 1001, and that id is
    ''' also the currency filter of the UPDATE.
    ''' </summary>
    Public Sub GiraImportiInEuroPrimaDiBil(ByRef C_Progetto As Double, ByRef C_Valuta As Double)

        Dim DataDef As Date



        If IsNt(C_Valuta) Then Exit Sub
        If IsNt(C_Progetto) Then Exit Sub
        If C_Valuta <> 1001 Then Exit Sub

        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"


        On Error GoTo ERR_LABEL
        sql = " update " & NomeContabilità & " set  "
        sql = sql + vbNewLine & " DareRendiconto = Eurodepositi,"
        sql = sql + vbNewLine & " AvereRendiconto=  Europrelievi "
        sql = sql + vbNewLine & " where "
        sql = sql + vbNewLine & "  ( idprogettorendiconto =" & C_Progetto
        If S_Unione = True Then sql = sql & Stringa_Unione
        sql = sql + vbNewLine & ")"

        DataDef = LaDataDef()
        sql = sql + vbNewLine & " and ( "
        ' A strict less-than is used, so rows on the LaDataDef() date itself are left unchanged.
        sql = sql + vbNewLine & " datatransazione  < " & MinoreStringaData(DataDef) & ") "
        sql = sql + vbNewLine & " and (IdValuta= " & C_Valuta & ")"
        On Error GoTo ERR_LABEL
        cn.Execute(sql)
        Exit Sub
ERR_LABEL:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Recomputes euro amounts for every currency that has rows in the ledger for the project. It
    ''' selects each CambiInfoEuro rate period that starts inside the requested range and hands each
    ''' period to ApplicaTassoCalcolatoX. C_Val is passed by value, so the caller's variable never
    ''' changes.
    ''' </summary>
    Public Sub ConvertInforEuro(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef Check2 As Boolean, ByRef Option5 As Boolean, ByRef C_Progetto As Double, ByVal C_Val As Double)

        Dim TassoCalcolato As Double

        Dim rsC_Ricerca As ADODB.Recordset

        Dim d As Date
        TassoCalcolato = 0


        If IsNt(DataInizio) Then Exit Sub
        If IsNt(DataFine) Then Exit Sub
        If IsNt(C_Progetto) Then Exit Sub
        If IsDate(DataInizio) = False Then Exit Sub
        If IsDate(DataFine) = False Then Exit Sub
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"


        sql = "SELECT     "
        sql = sql + vbNewLine & " CambiInfoEuro.IsoValuta, "
        sql = sql + vbNewLine & " CambiInfoEuro.Inizio, "
        sql = sql + vbNewLine & " CambiInfoEuro.Fine, "
        sql = sql + vbNewLine & " valute.id as IdValuta, "
        sql = sql + vbNewLine & " valute.descrizione, "
        sql = sql + vbNewLine & " CambiInfoEuro.Tasso"
        sql = sql + vbNewLine & " FROM "
        sql = sql + vbNewLine & " CambiInfoEuro "
        sql = sql + vbNewLine & " INNER JOIN"
        sql = sql + vbNewLine & " valute ON CambiInfoEuro.IsoValuta = valute.Descrizione "
        ' The EXISTS subquery keeps only currencies that actually occur in the ledger for this
        ' project, so no work is done for unused rates.
        sql = sql + vbNewLine & " where exists (select idValuta from"
        sql = sql + vbNewLine & " " & NomeContabilità & " "
        sql = sql + vbNewLine & " where (" & NomeContabilità & ".IdValuta = valute.Id) "

        sql = sql + vbNewLine & " and ( idprogettorendiconto =" & C_Progetto
        If S_Unione = True Then sql = sql & Stringa_Unione
        sql = sql + vbNewLine & ")"
        ' Rate periods starting on day 31 are skipped entirely; their Inizio never reaches the
        ' per-period update.
        sql = sql + vbNewLine & ") and not  (day(CambiInfoEuro.Inizio) = 31) "
        sql = sql + vbNewLine & " and "
        sql = sql + vbNewLine & " ( "
        sql = sql + vbNewLine & " CambiInfoEuro.Inizio "
        ' The lower bound is moved to the first of the month so that month-long rate periods still
        ' match. For example, DataInizio 15 March gives 1 March, and a period starting 1 March is
        ' included.
        d = DateSerial(Year(DataInizio), Month(DataInizio), 1)
        sql = sql + vbNewLine & " between   " & StringaData(d) & " and " & StringaData(DataFine)
        sql = sql + vbNewLine & ")"

        ' Grouping on every selected column removes duplicate rows produced by the join, so each
        ' period is processed once.
        sql = sql + vbNewLine & " GROUP BY "
        sql = sql + vbNewLine & " valute.id, "
        sql = sql + vbNewLine & " valute.Descrizione, "
        sql = sql + vbNewLine & " CambiInfoEuro.IsoValuta, "
        sql = sql + vbNewLine & " CambiInfoEuro.Inizio,"
        sql = sql + vbNewLine & " CambiInfoEuro.Fine,"
        sql = sql + vbNewLine & " CambiInfoEuro.Tasso"

        On Error GoTo ERR_LABEL
        rsC_Ricerca = New ADODB.Recordset
        On Error GoTo ERR_LABEL
        rsC_Ricerca.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)


        ' P is the progress step on a 0–10000 scale. For example, 4 periods give P = 2500, and PP
        ' reaches 10000 on the last one. MoveLast comes before RecordCount so that the count is
        ' fully known.
        P = 0
        PP = 0
        If rsC_Ricerca.EOF = False Then
            rsC_Ricerca.MoveLast()
            P = rsC_Ricerca.RecordCount
            P = Math.Round(10000 / P, 6)
            rsC_Ricerca.MoveFirst()
        End If
        If TreatForms.IsLd("Gestione_BudgetReportAndSAL") = True Then
            Gestione_BudgetReportAndSAL.ProgressBar1.Visible = True
            Gestione_BudgetReportAndSAL.ProgressBar2.Visible = True
        Else
            If TreatForms.IsLd("Gestione_BudgetReportAndSALExtra") = True Then
                Gestione_BudgetReportAndSALExtra.ProgressBar1.Visible = True
                Gestione_BudgetReportAndSALExtra.ProgressBar2.Visible = True
            End If
        End If

        Do Until rsC_Ricerca.EOF = True
            ' A null or blank rate falls back to 1, so those amounts are converted unchanged.
            If IsDBNull(rsC_Ricerca.Fields("Tasso").Value) Then TassoCalcolato = 1 Else TassoCalcolato = rsC_Ricerca.Fields("Tasso").Value
            If IsNt(TassoCalcolato) Then TassoCalcolato = 1
            ' The stored rate is inverted before use. For example, a Tasso of 1.25 becomes 0.8, so
            ' 100 in the foreign currency becomes 80 euro.
            TassoCalcolato = 1 / TassoCalcolato
            InizioD = rsC_Ricerca.Fields("Inizio").Value
            FineD = rsC_Ricerca.Fields("Fine").Value

            ' InizioD and FineD are module-level, and each call receives the bounds of the current
            ' period only.
            ApplicaTassoCalcolatoX(C_Progetto, TassoCalcolato, CDbl(rsC_Ricerca.Fields("IdValuta").Value), InizioD, FineD, Check2, Option5, DataInizio, DataFine, C_Val)

            ' Progress-bar errors are suppressed here so that a bar refresh cannot break the loop.
            ' ERR_LABEL is re-armed before MoveNext.
            On Error Resume Next
            PP = PP + P
            ' If rounding pushes PP past 10000, it restarts at P instead of exceeding the bar's
            ' scale.
            If PP > 10000 Then
                PP = P
            End If
            If TreatForms.IsLd("Gestione_BudgetReportAndSAL") = True Then
                Gestione_BudgetReportAndSAL.ProgressBar2.Value = PP
            Else
                If TreatForms.IsLd("Gestione_BudgetReportAndSALExtra") = True Then
                    Gestione_BudgetReportAndSALExtra.ProgressBar2.Value = PP
                End If
            End If
            On Error GoTo ERR_LABEL
            rsC_Ricerca.MoveNext()
        Loop

ESCI:

        rsC_Ricerca.Close()
        Exit Sub
        Resume ESCI
ERR_LABEL:
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Works like ConvertInforEuro but has no project filter, so rates are applied to the whole
    ''' ledger through ApplicaTassoCalcolatoALL. It also drives the progress bar of
    ''' Gestione_AnalisiONG when neither report form is loaded.
    ''' </summary>
    Public Sub ConvertInforEuroALL(ByRef DataInizio As Date, ByRef DataFine As Date, ByRef Check2 As Boolean, ByRef Option5 As Boolean, ByVal C_Val As Double)

        Dim TassoCalcolato As Double

        Dim rsC_Ricerca As ADODB.Recordset

        Dim d As Date
        TassoCalcolato = 0


        If IsNt(DataInizio) Then Exit Sub
        If IsNt(DataFine) Then Exit Sub
        If IsDate(DataInizio) = False Then Exit Sub
        If IsDate(DataFine) = False Then Exit Sub
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"


        sql = "SELECT     "
        sql = sql + vbNewLine & " CambiInfoEuro.IsoValuta, "
        sql = sql + vbNewLine & " CambiInfoEuro.Inizio, "
        sql = sql + vbNewLine & " CambiInfoEuro.Fine, "
        sql = sql + vbNewLine & " valute.id as IdValuta, "
        sql = sql + vbNewLine & " valute.descrizione, "
        sql = sql + vbNewLine & " CambiInfoEuro.Tasso"
        sql = sql + vbNewLine & " FROM "
        sql = sql + vbNewLine & " CambiInfoEuro "
        sql = sql + vbNewLine & " INNER JOIN"
        sql = sql + vbNewLine & " valute ON CambiInfoEuro.IsoValuta = valute.Descrizione "
        sql = sql + vbNewLine & " where exists (select idValuta from"
        sql = sql + vbNewLine & " " & NomeContabilità & " "
        sql = sql + vbNewLine & " where (" & NomeContabilità & ".IdValuta = valute.Id) "

        sql = sql + vbNewLine & ") and not  (day(CambiInfoEuro.Inizio) = 31) "
        sql = sql + vbNewLine & " and "
        sql = sql + vbNewLine & " ( "
        sql = sql + vbNewLine & " CambiInfoEuro.Inizio "
        ' Unlike the project version, the range starts at DataInizio itself, so a period that
        ' began earlier in the same month is not selected.
        d = DataInizio
        sql = sql + vbNewLine & " between   " & StringaData(d) & " and " & StringaData(DataFine)
        sql = sql + vbNewLine & ")"

        sql = sql + vbNewLine & " GROUP BY "
        sql = sql + vbNewLine & " valute.id, "
        sql = sql + vbNewLine & " valute.Descrizione, "
        sql = sql + vbNewLine & " CambiInfoEuro.IsoValuta, "
        sql = sql + vbNewLine & " CambiInfoEuro.Inizio,"
        sql = sql + vbNewLine & " CambiInfoEuro.Fine,"
        sql = sql + vbNewLine & " CambiInfoEuro.Tasso"

        On Error GoTo ERR_LABEL
        rsC_Ricerca = New ADODB.Recordset
        On Error GoTo ERR_LABEL
        rsC_Ricerca.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)


        P = 0
        PP = 0
        If rsC_Ricerca.EOF = False Then
            rsC_Ricerca.MoveLast()
            P = rsC_Ricerca.RecordCount
            P = Math.Round(10000 / P, 6)
            rsC_Ricerca.MoveFirst()
        End If
        If TreatForms.IsLd("Gestione_BudgetReportAndSAL") = True Then
            Gestione_BudgetReportAndSAL.ProgressBar1.Visible = True
            Gestione_BudgetReportAndSAL.ProgressBar2.Visible = True
        Else
            If TreatForms.IsLd("Gestione_BudgetReportAndSALExtra") = True Then
                Gestione_BudgetReportAndSALExtra.ProgressBar1.Visible = True
                Gestione_BudgetReportAndSALExtra.ProgressBar2.Visible = True
            Else
                If TreatForms.IsLd("Gestione_AnalisiONG") = True Then
                    Gestione_AnalisiONG.ProgressBar1.Visible = True
                    Gestione_AnalisiONG.ProgressBar2.Visible = True
                End If
            End If
        End If

        Do Until rsC_Ricerca.EOF = True
            ' Here Tasso is assigned without a DBNull check; only what IsNt recognises falls back
            ' to 1 before the inversion.
            TassoCalcolato = rsC_Ricerca.Fields("Tasso").Value
            If IsNt(TassoCalcolato) Then TassoCalcolato = 1
            TassoCalcolato = 1 / TassoCalcolato
            InizioD = rsC_Ricerca.Fields("Inizio").Value
            FineD = rsC_Ricerca.Fields("Fine").Value
            ApplicaTassoCalcolatoALL(TassoCalcolato, CDbl(rsC_Ricerca.Fields("IdValuta").Value), InizioD, FineD, Check2, Option5, DataInizio, DataFine, C_Val)
            On Error Resume Next
            PP = PP + P
            If PP > 10000 Then
                PP = P
            End If
            If TreatForms.IsLd("Gestione_BudgetReportAndSAL") = True Then
                Gestione_BudgetReportAndSAL.ProgressBar2.Value = PP
            Else
                If TreatForms.IsLd("Gestione_BudgetReportAndSALExtra") = True Then
                    Gestione_BudgetReportAndSALExtra.ProgressBar2.Value = PP
                Else
                    If TreatForms.IsLd("Gestione_AnalisiONG") = True Then
                        Gestione_AnalisiONG.ProgressBar2.Value = PP
                    End If
                End If
            End If
            On Error GoTo ERR_LABEL
            rsC_Ricerca.MoveNext()
        Loop

ESCI:

        rsC_Ricerca.Close()
        Exit Sub
        Resume ESCI
ERR_LABEL:
        MsgBox(Err.Description)
        Resume Next

    End Sub


    ''' <summary>
    ''' Writes euro amounts as the original amounts times the given rate, rounded to two decimals.
    ''' It applies to every row of one currency whose chosen date falls in the rate period
    ''' [InizioRic, FineRic]. Rows that are defined, in the VAT section, locked by a report or
    ''' transacted on or before DataStartElaborazioneCambi() are skipped.
    ''' </summary>
    Public Sub ApplicaTassoCalcolatoALL(ByRef TassoCalcolato As Double,
                            ByRef CValutaRic As Object, ByRef InizioRic As Object, ByRef FineRic As Object, ByRef Check2 As Boolean, ByRef Option5 As Boolean, ByRef DataInizio As Date, ByRef DataFine As Date, ByVal C_val As Double)
        Dim mValuta As Double

        Dim Inizio As Date
        Dim Fine As Date

        ' The Object arguments are converted to Double and Date once here, and all later SQL uses
        ' these locals.
        mValuta = CValutaRic
        Inizio = InizioRic
        Fine = FineRic

        Dim DataS As String
        DataS = DataStartElaborazioneCambi()

        Dim mSQLC As String


        ' CStr follows the current culture, so a comma decimal separator is replaced with a dot
        ' for the SQL literal. For example, "0,8" becomes "0.8".
        mSQLC = CStr(TassoCalcolato)
        mSQLC = Replace(mSQLC, ",", ".")

        On Error GoTo ERR_LABEL
        If IsNt(NomeContabilità) Then NomeContabilità = "Partitadoppia"
        sql = " update " & NomeContabilità & " set  "
        sql = sql & vbNewLine & " europrelievi = round(importoprelievi *  " & mSQLC & ", 2)"
        sql = sql & vbNewLine & ", eurodepositi = round(importodepositi *  " & mSQLC & ", 2)"
        sql = sql + vbNewLine & " where "
        ' A NULL flag is treated as 0, so rows that were never flagged are still updated.
        sql = sql + vbNewLine & " (Definito =0 or Definito is null) "
        sql = sql + vbNewLine & " and "
        sql = sql + vbNewLine & " (SezIva =0 or SezIva is null) "
        sql = sql + vbNewLine & " and ( "
        ' Check2 takes priority and selects datafattura. Otherwise, in this routine, Option5
        ' selects datatransazione and its absence selects DataReport.
        If Check2 = True Then
            sql = sql + vbNewLine & " datafattura "
        Else
            If Option5 = True Then
                sql = sql + vbNewLine & " datatransazione "
            Else
                sql = sql + vbNewLine & " DataReport "
            End If
        End If

        sql = sql + vbNewLine & " between " & StringaData(Inizio)
        sql = sql + vbNewLine & " AND " & StringaData(Fine)
        sql = sql + vbNewLine & ") "
        sql = sql + vbNewLine & " and "
        sql = sql + vbNewLine & " ( "
        sql = sql + vbNewLine & " datatransazione "
        ' DataS is concatenated without quoting, so DataStartElaborazioneCambi must return text
        ' the database already reads as a date value.
        sql = sql + vbNewLine & " >  " & DataS
        sql = sql + vbNewLine & ")"

        sql = sql + vbNewLine & " and "
        sql = sql + vbNewLine & "(idValuta = " & mValuta & " )"
        sql = sql + vbNewLine & " And (ReportLocked=0 Or ReportLocked IS NULL)"


        cn.Execute(sql)

        Exit Sub
ERR_LABEL:
        MsgBox(Err.Description)
        Resume Next


    End Sub


End Module
