' Recomputes the euro amounts of foreign-currency entries in the accounting table named by
' nomecontabilità. Each original deposit or withdrawal amount is divided by a direct exchange rate
' looked up in the CambiaDiretto table suffixed with NomePc. Applica_NewTassiEuroATutti builds six
' UPDATE statements, one for each amount column and each date basis chosen by the UseDDoc and
' UseDReport flags, then two more that round the results to two decimals; all run through the
' shared connection cn using the shared sql string. The rate updates must run before the rounding
' ones, since rounding reads the values they write. Only rows not marked Definito, Correzione or
' ReportLocked and with DataTransazione after the date from F_DataBilancio are touched.
Partial Module NuovaApplCambi

    ''' <summary>
    ''' Takes a period start, a period end and an optional sede id. C_sede is tested with IsNt; when
    ''' it is set, every UPDATE is restricted to that IdSedeCompetenza, and otherwise entries of all
    ''' sedi are recomputed. Errors in any statement are reported and skipped rather than raised, so
    ''' a call can return with some updates applied and others not.
    ''' </summary>
    Public Sub Applica_NewTassiEuroATutti(ByVal InizioP As Date, FineP As Date, ByVal C_sede As Double)

        Dim Pezzo2 As String

        Dim NewDataRif As Date
        Dim NewDataFine As Date
        Dim INewData As Date
        Dim Fnewdata As Date


        ' nomecontabilità is shared state used as the table name in every statement below; it
        ' falls back to PartitaDoppia when unset.
        If IsNothing.IsNt(nomecontabilità) Then nomecontabilità = "PartitaDoppia"

        Pezzo2 = "Applicati cambi A Tutti i Progetti "
        ' Caps the log text at 254 characters before it is recorded with AggiornaSynchro against
        ' the global sede and the period start.
        Pezzo2 = Left(Pezzo2, 254)
        AggiornaSynchro(Id_SedeGlobale, Pezzo2, InizioP)

        If IsNothing.IsNt(nomecontabilità) Then nomecontabilità = "PartitaDoppia"

        ' The handler is installed only after the logging call, so a failure inside
        ' AggiornaSynchro propagates to the caller, while any later failure goes to errore1.
        On Error GoTo errore1


        ' The dates are copied only when IsNt reports them as set; otherwise the locals keep the
        ' default Date value.
        If Not IsNothing.IsNt(InizioP) Then NewDataRif = InizioP
        If Not IsNothing.IsNt(FineP) Then NewDataFine = FineP

        If Not IsDate(NewDataRif) Then Exit Sub
        If Not IsDate(NewDataFine) Then Exit Sub

        ' Rounds the start down to the first day of its month: an InizioP of 17 March gives 1
        ' March, so every BETWEEN window below covers the whole month of the start date.
        INewData = DateSerial(Year(NewDataRif), Month(NewDataRif), 1)
        ' Lower bound from F_DataBilancio: each statement also requires DataTransazione after this
        ' date, so entries on or before it are never recomputed or rounded.
        Fnewdata = Funzioni_datadefinitiva.F_DataBilancio()

        'MODIFICA 3.3.0 cambio diretto
        sql = " UPDATE " & nomecontabilità & ""
        ' Deposits dated by document (UseDDoc = 1): the rate is the Tasso of the row whose
        ' Inizio..Fine interval contains DataFattura for the same project and currency. The
        ' subquery is used as a single value, so it relies on at most one rate row matching each
        ' entry.
        sql = sql & vbCrLf & " Set EuroDepositi = Importodepositi / "
        sql = sql & vbCrLf & " (Select Tasso From CambiaDiretto" & NomePc & ""
        sql = sql & vbCrLf & " where Inizio <= " & nomecontabilità & ".DataFattura"
        sql = sql & vbCrLf & " And Fine >= " & nomecontabilità & ".DataFattura"
        sql = sql & vbCrLf & " And IdProgetto = " & nomecontabilità & ".IdProgettorendiconto"
        sql = sql & vbCrLf & " And IdValuta = " & nomecontabilità & ".IdValuta"
        ' Only this statement also requires the rate row's IdValutaR to be 1001; the other five
        ' look up the rate without that condition.
        sql = sql & vbCrLf & " And IdValutaR = 1001"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " WHERE  "
        'MODIFICA 3.2.9.6
        sql = sql & vbCrLf & " UseDDoc = 1"
        ' C_sede is concatenated directly as a number, and the filter is added only when IsNt says
        ' it is set.
        If Not IsNothing.IsNt(C_sede) Then sql = sql & vbCrLf & "  AND IdSedeCompetenza = " & C_sede
        ' Rows whose currency id is 1001 or below are excluded here and in every later statement,
        ' so their euro amounts are never changed by this method.
        sql = sql & vbCrLf & " And (IdValuta > 1001)"
        ' Rows flagged Definito, Correzione or ReportLocked are excluded; a NULL flag counts as
        ' not set.
        sql = sql & vbCrLf & " And (Definito = 0 Or Definito Is NULL)"
        sql = sql & vbCrLf & " And (Correzione=0 Or Correzione Is NULL)"
        sql = sql & vbCrLf & " And (ReportLocked=0 Or ReportLocked Is NULL)"
        sql = sql & vbCrLf & " And DataTransazione > " & StringaData(Fnewdata)
        ' For document-dated rows the period window applies to DataFattura, the same column used
        ' for the rate lookup, while the DataTransazione bound above still applies.
        sql = sql & vbCrLf & " And DataFattura between " & StringaData(INewData) & " And " & StringaData(NewDataFine)
        'CAMBIO CAMBIO
        sql = sql & vbCrLf & " And Not "
        ' The two NOT guards repeat the rate subquery and keep only rows with a non-NULL, nonzero
        ' rate. A missing rate therefore leaves EuroDepositi unchanged instead of setting it to
        ' NULL or dividing by zero.
        sql = sql & vbCrLf & " (Select Tasso From CambiaDiretto" & NomePc & ""
        sql = sql & vbCrLf & " where Inizio <= " & nomecontabilità & ".DataFattura"
        sql = sql & vbCrLf & " And Fine >= " & nomecontabilità & ".DataFattura"
        sql = sql & vbCrLf & " And IdProgetto = " & nomecontabilità & ".IdProgettorendiconto"
        sql = sql & vbCrLf & " And IdValuta = " & nomecontabilità & ".IdValuta"
        sql = sql & vbCrLf & " And IdValutaR = 1001"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " Is NULL"
        sql = sql & vbCrLf & " And Not "
        sql = sql & vbCrLf & " (Select Tasso From CambiaDiretto" & NomePc & ""
        sql = sql & vbCrLf & " where Inizio <= " & nomecontabilità & ".DataFattura"
        sql = sql & vbCrLf & " And Fine >= " & nomecontabilità & ".DataFattura"
        sql = sql & vbCrLf & " And IdProgetto = " & nomecontabilità & ".IdProgettorendiconto"
        sql = sql & vbCrLf & " And IdValuta = " & nomecontabilità & ".IdValuta"
        sql = sql & vbCrLf & " And IdValutaR = 1001"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " =0"
        ' If this statement fails, the handler shows and saves it, and execution resumes with the
        ' next statement.
        cn.Execute(sql)

        'MODIFICA 3.3.0 cambio diretto
        sql = " UPDATE " & nomecontabilità & ""
        ' Deposits with both UseDDoc and UseDReport at 0: same computation, but both the rate
        ' interval and the period window use DataTransazione.
        sql = sql & vbCrLf & " Set EuroDepositi = Importodepositi / "
        sql = sql & vbCrLf & " (Select Tasso From CambiaDiretto" & NomePc & ""
        sql = sql & vbCrLf & " where Inizio <= " & nomecontabilità & ".datatransazione"
        sql = sql & vbCrLf & " And Fine >= " & nomecontabilità & ".datatransazione"
        sql = sql & vbCrLf & " And IdProgetto = " & nomecontabilità & ".IdProgettorendiconto"
        sql = sql & vbCrLf & " And IdValuta = " & nomecontabilità & ".IdValuta"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " WHERE (IdValuta > 1001)"
        'MODIFICA 3.2.9.6
        sql = sql & vbCrLf & "           AND UseDDoc = 0"
        'MODIFICA 3.2.9.6
        sql = sql & vbCrLf & "           AND UseDReport = 0 "
        If Not IsNothing.IsNt(C_sede) Then sql = sql & vbCrLf & "  AND IdSedeCompetenza = " & C_sede

        sql = sql & vbCrLf & " And (Definito = 0 Or Definito Is NULL)"
        sql = sql & vbCrLf & " And (Correzione=0 Or Correzione Is NULL)"
        sql = sql & vbCrLf & " And (ReportLocked=0 Or ReportLocked Is NULL)"
        sql = sql & vbCrLf & " And DataTransazione > " & StringaData(Fnewdata)
        sql = sql & vbCrLf & " And DataTransazione between " & StringaData(INewData) & " And " & StringaData(NewDataFine)

        'CAMBIO CAMBIO
        sql = sql & vbCrLf & " AND  Not"
        sql = sql & vbCrLf & " (Select Tasso From CambiaDiretto" & NomePc & ""
        sql = sql & vbCrLf & " where Inizio <= " & nomecontabilità & ".datatransazione"
        sql = sql & vbCrLf & " And Fine >= " & nomecontabilità & ".datatransazione"
        sql = sql & vbCrLf & " And IdProgetto = " & nomecontabilità & ".IdProgettorendiconto"
        sql = sql & vbCrLf & " And IdValuta = " & nomecontabilità & ".IdValuta"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " Is NULL"
        sql = sql & vbCrLf & " And Not "
        sql = sql & vbCrLf & " (Select Tasso From CambiaDiretto" & NomePc & ""
        sql = sql & vbCrLf & " where Inizio <= " & nomecontabilità & ".datatransazione"
        sql = sql & vbCrLf & " And Fine >= " & nomecontabilità & ".datatransazione"
        sql = sql & vbCrLf & " And IdProgetto = " & nomecontabilità & ".IdProgettorendiconto"
        sql = sql & vbCrLf & " And IdValuta = " & nomecontabilità & ".IdValuta"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " =0"
        cn.Execute(sql)

        'MODIFICA 3.3.0 cambio diretto
        sql = " UPDATE " & nomecontabilità & ""
        ' Deposits with UseDDoc = 0 and UseDReport = 1 take the rate and the window from
        ' DataReport. Together with the two statements above, each deposit row matches at most one
        ' date basis. Rows whose UseDDoc is NULL or some other value match none of the three and
        ' keep their old EuroDepositi.
        sql = sql & vbCrLf & " Set EuroDepositi = Importodepositi / "
        sql = sql & vbCrLf & " (Select Tasso From CambiaDiretto" & NomePc & ""
        sql = sql & vbCrLf & " where Inizio <= " & nomecontabilità & ".DataReport"
        sql = sql & vbCrLf & " And Fine >= " & nomecontabilità & ".DataReport"
        sql = sql & vbCrLf & " And IdProgetto = " & nomecontabilità & ".IdProgettorendiconto"
        sql = sql & vbCrLf & " And IdValuta = " & nomecontabilità & ".IdValuta"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " WHERE (IdValuta > 1001)"
        If Not IsNothing.IsNt(C_sede) Then sql = sql & vbCrLf & "  AND IdSedeCompetenza = " & C_sede
        sql = sql & vbCrLf & "           AND UseDDoc = 0"
        'MODIFICA 3.2.9.6
        sql = sql & vbCrLf & "           AND UseDReport = 1 "
        sql = sql & vbCrLf & " And (Definito = 0 Or Definito Is NULL)"
        sql = sql & vbCrLf & " And (Correzione=0 Or Correzione Is NULL)"
        sql = sql & vbCrLf & " And (ReportLocked=0 Or ReportLocked Is NULL)"

        sql = sql & vbCrLf & " And DataTransazione > " & StringaData(Fnewdata)
        sql = sql & vbCrLf & " And DataReport between " & StringaData(INewData) & " And " & StringaData(NewDataFine)
        'CAMBIO CAMBIO
        sql = sql & vbCrLf & " AND  Not"
        sql = sql & vbCrLf & " (Select Tasso From CambiaDiretto" & NomePc & ""
        sql = sql & vbCrLf & " where Inizio <= " & nomecontabilità & ".DataReport"
        sql = sql & vbCrLf & " And Fine >= " & nomecontabilità & ".DataReport"
        sql = sql & vbCrLf & " And IdProgetto = " & nomecontabilità & ".IdProgettorendiconto"
        sql = sql & vbCrLf & " And IdValuta = " & nomecontabilità & ".IdValuta"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " Is NULL"
        sql = sql & vbCrLf & " And Not "
        sql = sql & vbCrLf & " (Select Tasso From CambiaDiretto" & NomePc & ""
        sql = sql & vbCrLf & " where Inizio <= " & nomecontabilità & ".DataReport"
        sql = sql & vbCrLf & " And Fine >= " & nomecontabilità & ".DataReport"
        sql = sql & vbCrLf & " And IdProgetto = " & nomecontabilità & ".IdProgettorendiconto"
        sql = sql & vbCrLf & " And IdValuta = " & nomecontabilità & ".IdValuta"
        sql = sql & vbCrLf & " )"
        'CONTROLLO
        sql = sql & vbCrLf & " =0"
        cn.Execute(sql)
        'PRELIEVI
        sql = " UPDATE " & nomecontabilità & ""
        ' Withdrawals follow the same three cases, writing EuroPrelievi from ImportoPrelievi; as
        ' with deposits, the document case ignores UseDReport and uses DataFattura.
        sql = sql & vbCrLf & " Set EuroPrelievi = ImportoPrelievi / "
        sql = sql & vbCrLf & " (Select Tasso From CambiaDiretto" & NomePc & ""
        sql = sql & vbCrLf & " where Inizio <= " & nomecontabilità & ".DataFattura"
        sql = sql & vbCrLf & " And Fine >= " & nomecontabilità & ".DataFattura"
        sql = sql & vbCrLf & " And IdProgetto = " & nomecontabilità & ".IdProgettorendiconto"
        sql = sql & vbCrLf & " And IdValuta = " & nomecontabilità & ".IdValuta"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " WHERE (IdValuta > 1001)"
        sql = sql & vbCrLf & "           AND UseDDoc = 1"
        If Not IsNothing.IsNt(C_sede) Then sql = sql & vbCrLf & "  AND IdSedeCompetenza = " & C_sede
        sql = sql & vbCrLf & " And (Definito = 0 Or Definito Is NULL)"
        sql = sql & vbCrLf & " And (Correzione=0 Or Correzione Is NULL)"
        sql = sql & vbCrLf & " And (ReportLocked=0 Or ReportLocked Is NULL)"

        sql = sql & vbCrLf & " And DataTransazione > " & StringaData(Fnewdata)
        sql = sql & vbCrLf & " And DataFattura between " & StringaData(INewData) & " And " & StringaData(NewDataFine)
        'CAMBIO CAMBIO
        sql = sql & vbCrLf & " AND  Not"
        sql = sql & vbCrLf & " (Select Tasso From CambiaDiretto" & NomePc & ""
        sql = sql & vbCrLf & " where Inizio <= " & nomecontabilità & ".DataFattura"
        sql = sql & vbCrLf & " And Fine >= " & nomecontabilità & ".DataFattura"
        sql = sql & vbCrLf & " And IdProgetto = " & nomecontabilità & ".IdProgettorendiconto"
        sql = sql & vbCrLf & " And IdValuta = " & nomecontabilità & ".IdValuta"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " Is NULL"
        sql = sql & vbCrLf & " And Not "
        sql = sql & vbCrLf & " (Select Tasso From CambiaDiretto" & NomePc & ""
        sql = sql & vbCrLf & " where Inizio <= " & nomecontabilità & ".DataFattura"
        sql = sql & vbCrLf & " And Fine >= " & nomecontabilità & ".DataFattura"
        sql = sql & vbCrLf & " And IdProgetto = " & nomecontabilità & ".IdProgettorendiconto"
        sql = sql & vbCrLf & " And IdValuta = " & nomecontabilità & ".IdValuta"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " =0"
        cn.Execute(sql)

        sql = " UPDATE " & nomecontabilità & ""
        ' Withdrawals dated by DataTransazione (both flags 0).
        sql = sql & vbCrLf & " Set EuroPrelievi = ImportoPrelievi / "
        sql = sql & vbCrLf & " (Select Tasso From CambiaDiretto" & NomePc & ""
        sql = sql & vbCrLf & " where Inizio <= " & nomecontabilità & ".datatransazione"
        sql = sql & vbCrLf & " And Fine >= " & nomecontabilità & ".datatransazione"
        sql = sql & vbCrLf & " And IdProgetto = " & nomecontabilità & ".IdProgettorendiconto"
        sql = sql & vbCrLf & " And IdValuta = " & nomecontabilità & ".IdValuta"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " WHERE (IdValuta > 1001)"

        'MODIFICA 3.2.9.6
        sql = sql & vbCrLf & "           AND UseDDoc = 0"
        'MODIFICA 3.2.9.6
        sql = sql & vbCrLf & "           AND UseDReport = 0 "
        If Not IsNothing.IsNt(C_sede) Then sql = sql & vbCrLf & "  AND IdSedeCompetenza = " & C_sede
        sql = sql & vbCrLf & " And (Definito = 0 Or Definito Is NULL)"
        sql = sql & vbCrLf & " And (Correzione=0 Or Correzione Is NULL)"
        sql = sql & vbCrLf & " And (ReportLocked=0 Or ReportLocked Is NULL)"
        sql = sql & vbCrLf & " And DataTransazione > " & StringaData(Fnewdata)
        sql = sql & vbCrLf & " And DataTransazione between " & StringaData(INewData) & " And " & StringaData(NewDataFine)

        'CAMBIO CAMBIO
        sql = sql & vbCrLf & " AND  Not"
        sql = sql & vbCrLf & " (Select Tasso From CambiaDiretto" & NomePc & ""
        sql = sql & vbCrLf & " where Inizio <= " & nomecontabilità & ".datatransazione"
        sql = sql & vbCrLf & " And Fine >= " & nomecontabilità & ".datatransazione"
        sql = sql & vbCrLf & " And IdProgetto = " & nomecontabilità & ".IdProgettorendiconto"
        sql = sql & vbCrLf & " And IdValuta = " & nomecontabilità & ".IdValuta"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " Is NULL"
        sql = sql & vbCrLf & " And Not "
        sql = sql & vbCrLf & " (Select Tasso From CambiaDiretto" & NomePc & ""
        sql = sql & vbCrLf & " where Inizio <= " & nomecontabilità & ".datatransazione"
        sql = sql & vbCrLf & " And Fine >= " & nomecontabilità & ".datatransazione"
        sql = sql & vbCrLf & " And IdProgetto = " & nomecontabilità & ".IdProgettorendiconto"
        sql = sql & vbCrLf & " And IdValuta = " & nomecontabilità & ".IdValuta"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " =0"
        cn.Execute(sql)


        sql = " UPDATE " & nomecontabilità & ""
        ' Withdrawals dated by DataReport (UseDDoc = 0, UseDReport = 1).
        sql = sql & vbCrLf & " Set EuroPrelievi = ImportoPrelievi / "
        sql = sql & vbCrLf & " (Select Tasso From CambiaDiretto" & NomePc & ""
        sql = sql & vbCrLf & " where Inizio <= " & nomecontabilità & ".DataReport"
        sql = sql & vbCrLf & " And Fine >= " & nomecontabilità & ".DataReport"
        sql = sql & vbCrLf & " And IdProgetto = " & nomecontabilità & ".IdProgettorendiconto"
        sql = sql & vbCrLf & " And IdValuta = " & nomecontabilità & ".IdValuta"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " WHERE (IdValuta > 1001)"

        'MODIFICA 3.2.9.6
        sql = sql & vbCrLf & "           AND UseDDoc = 0"
        'MODIFICA 3.2.9.6
        sql = sql & vbCrLf & "           AND UseDReport = 1 "
        If Not IsNothing.IsNt(C_sede) Then sql = sql & vbCrLf & "  AND IdSedeCompetenza = " & C_sede
        sql = sql & vbCrLf & " And (Definito = 0 Or Definito Is NULL)"
        sql = sql & vbCrLf & " And (Correzione=0 Or Correzione Is NULL)"
        sql = sql & vbCrLf & " And (ReportLocked=0 Or ReportLocked Is NULL)"
        sql = sql & vbCrLf & " And DataTransazione > " & StringaData(Fnewdata)
        sql = sql & vbCrLf & " And DataReport between " & StringaData(INewData) & " And " & StringaData(NewDataFine)
        'CAMBIO CAMBIO
        sql = sql & vbCrLf & " AND  Not"
        sql = sql & vbCrLf & " (Select Tasso From CambiaDiretto" & NomePc & ""
        sql = sql & vbCrLf & " where Inizio <= " & nomecontabilità & ".DataReport"
        sql = sql & vbCrLf & " And Fine >= " & nomecontabilità & ".DataReport"
        sql = sql & vbCrLf & " And IdProgetto = " & nomecontabilità & ".IdProgettorendiconto"
        sql = sql & vbCrLf & " And IdValuta = " & nomecontabilità & ".IdValuta"
        sql = sql & vbCrLf & " )"
        sql = sql & vbCrLf & " Is NULL"
        sql = sql & vbCrLf & " And Not "
        sql = sql & vbCrLf & " (Select Tasso From CambiaDiretto" & NomePc & ""
        sql = sql & vbCrLf & " where Inizio <= " & nomecontabilità & ".DataReport"
        sql = sql & vbCrLf & " And Fine >= " & nomecontabilità & ".DataReport"
        sql = sql & vbCrLf & " And IdProgetto = " & nomecontabilità & ".IdProgettorendiconto"
        sql = sql & vbCrLf & " And IdValuta = " & nomecontabilità & ".IdValuta"
        sql = sql & vbCrLf & " )"
        'CONTROLLO
        sql = sql & vbCrLf & " =0"

        cn.Execute(sql)
        'FINE MODIFICA 3.3.0 CAMBIO DIRETTO

        sql = " UPDATE " & nomecontabilità & ""
        ' Rounds the stored deposit values to two decimals; for example, 1234.5678 becomes
        ' 1234.57. This must follow the rate updates. It has no period window and no UseDDoc or
        ' UseDReport filter, so it also rounds unlocked foreign-currency rows outside the period,
        ' as long as DataTransazione is after Fnewdata.
        sql = sql & " Set EuroDepositi = Round(EuroDepositi,2) "
        'MODIFICA 3.2.5 IL SEGNO CAMBIAVA SEMPRE !
        sql = sql & vbCrLf & " WHERE (IdValuta > 1001)"
        sql = sql & vbCrLf & " And (Definito = 0 Or Definito Is NULL)"
        sql = sql & vbCrLf & " And (Correzione=0 Or Correzione Is NULL)"
        sql = sql & vbCrLf & " And (ReportLocked=0 Or ReportLocked Is NULL)"

        sql = sql & vbCrLf & " And DataTransazione > " & StringaData(Fnewdata)
        ' Rows with a nonzero SezIva are left unrounded.
        sql = sql & vbCrLf & " And  (SezIva =0 Or SezIva Is null) "
        If Not IsNothing.IsNt(C_sede) Then sql = sql & vbCrLf & "  AND IdSedeCompetenza = " & C_sede
        cn.Execute(sql)

        sql = " UPDATE " & nomecontabilità & ""
        ' Same rounding for withdrawals, with identical filters.
        sql = sql & " Set EuroPrelievi = Round(EuroPrelievi,2) "
        sql = sql & vbCrLf & " WHERE (IdValuta > 1001)"
        sql = sql & vbCrLf & " And (Definito = 0 Or Definito Is NULL)"
        sql = sql & vbCrLf & " And (Correzione=0 Or Correzione Is NULL)"
        sql = sql & vbCrLf & " And (ReportLocked=0 Or ReportLocked Is NULL)"

        sql = sql & vbCrLf & " And DataTransazione > " & StringaData(Fnewdata)

        sql = sql & vbCrLf & " And  (SezIva =0 Or SezIva Is null) "
        If Not IsNothing.IsNt(C_sede) Then sql = sql & vbCrLf & "  AND IdSedeCompetenza = " & C_sede
        cn.Execute(sql)

        ' Exit Sub keeps normal completion from falling into the handler.
        Exit Sub

errore1:
        ' sql is not local, so it still holds the statement that failed. The message is shown and
        ' that text is saved through SalvaInTxtComando before Resume Next continues with the line
        ' after the failure.
        MsgBox(Err.Description)
        Call SalvaInTxtComando(sql)
        Resume Next

    End Sub

End Module
