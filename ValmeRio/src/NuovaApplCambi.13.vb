' Recomputes report-currency amounts for the rows of the ledger table named by NomeContabilità,
' through a fixed sequence of UPDATE statements sent over cn. Every statement touches only rows
' whose ReportLocked is 0 or NULL and whose DataTransazione is after Id_DataBilancio, plus one
' site when C_sede is given. The order of the steps matters: IsoValuta and the euro copy come
' first, then the Dividi flag and TassoCambio are looked up in CambiaDirettoReport & NomePc, then
' the amounts are divided or multiplied, rounded, reset for rows already in the report currency,
' and finally Prezzo is derived. Dividi must be written before the rate steps, which filter on it,
' and TassoCambio must be final before the conversion steps, which read it.
Partial Module NuovaApplCambi


    ''' <summary>
    ''' Builds each statement in the shared sql variable and runs it at once. When IsNt(C_sede) is
    ''' False, every statement also gets "AND IdSedeCompetenza = C_sede", so only that site's rows
    ''' change. Otherwise all sites are processed.
    ''' </summary>
    Public Sub Applica_NewTassiReportTutti(ByVal InizioPeriodo As Date, ByVal FinePeriodo As Date, ByVal C_sede As Double)


        ' All SQL text is built against this table name, so it is set to "PartitaDoppia" before
        ' any statement is built whenever IsNt reports it as not set.
        If IsNt(NomeContabilità) Then NomeContabilità = "PartitaDoppia"

        ' Any failing statement jumps to ee, which reports it and resumes at the next line. Later
        ' steps therefore still run, but they work on whatever values the failed step left behind.
        On Error GoTo ee
        If IsDate(InizioPeriodo) = False Then Exit Sub
        If IsDate(FinePeriodo) = False Then Exit Sub

        ' Correlated subquery: IsoValuta gets the Descrizione of the project's report currency
        ' (Progetti.idvalutaReport). A row whose IdProgettoRendiconto matches no project gets
        ' NULL.
        sql = " UPDATE " & NomeContabilità & " Set IsoValuta =  "
        sql = sql & vbCrLf & " (SELECT Descrizione FROM Valute V "
        sql = sql & vbCrLf & "      INNER JOIN Progetti P on P.idvalutaReport= V.ID AND P.id = " & NomeContabilità & ".IdProgettoRendiconto)"
        sql = sql & vbCrLf & " WHERE"
        'DATATRANSAZIONE MENOR >
        sql = sql & vbCrLf & "  (ReportLocked=0 or ReportLocked IS NULL)"
        ' Strictly greater than, so rows dated exactly on the Id_DataBilancio date are left
        ' untouched by this and every later statement.
        sql = sql & vbCrLf & "  AND DataTransazione > " & StringaData(Id_DataBilancio)

        If IsNt(C_sede) = False Then
            sql = sql & vbCrLf & "  AND IdSedeCompetenza = " & C_sede
        End If

        cn.Execute(sql)


        'PRIMA ASSEGNO GLI EURO CALCOLATI NELLA DETERMINAZIONE DEL TASSO
        sql = "UPDATE " & NomeContabilità & " Set DareRendiconto =EuroDepositi, AvereRendiconto=EuroPrelievi "
        ' Only rows whose own currency already equals the project's report currency take their
        ' amounts from EuroDepositi/EuroPrelievi here. The step at the end of the routine later
        ' overwrites these same rows with ImportoDepositi/ImportoPrelievi.
        sql = sql & vbCrLf & " WHERE EXISTS(SELECT id FROM  Progetti P WHERE P.idvalutaReport= " & NomeContabilità & ".IdValuta "
        sql = sql & vbCrLf & "                AND P.id =" & NomeContabilità & ".IdProgettoRendiconto) "
        sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL) "

        sql = sql & vbCrLf & " AND DataTransazione > " & StringaData(Id_DataBilancio)

        If IsNt(C_sede) = False Then
            sql = sql & vbCrLf & "  AND IdSedeCompetenza = " & C_sede
        End If

        cn.Execute(sql)

        'si rileva il tasso della data effettiva della fattura

        sql = "UPDATE " & NomeContabilità & " Set Dividi = "
        ' First of three mutually exclusive Dividi lookups, keyed on the project flags. Projects
        ' with UseDDoc = 1 match the rate period on DataFattura, whatever UseDReport is. The
        ' subquery is scalar, so two overlapping periods for the same project and currency make
        ' the statement fail and the handler skip it.
        sql = sql & vbCrLf & "(Select Dividi From CambiaDirettoReport" & NomePc
        sql = sql & vbCrLf & "            Where IdProgetto = " & NomeContabilità & ".idProgettorendiconto "
        sql = sql & vbCrLf & "            AND IdValuta = " & NomeContabilità & ".idValuta "
        sql = sql & vbCrLf & "            AND Inizio <= " & NomeContabilità & ".DataFattura "
        sql = sql & vbCrLf & "            AND Fine >= " & NomeContabilità & ".DataFattura) "
        sql = sql & vbCrLf & " WHERE EXISTS(SELECT id FROM  Progetti P "
        sql = sql & vbCrLf & "              WHERE   P.id =" & NomeContabilità & ".IdProgettoRendiconto AND UseDDoc = 1) "
        sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL) "

        sql = sql & vbCrLf & " AND DataTransazione > " & StringaData(Id_DataBilancio)

        If IsNt(C_sede) = False Then
            sql = sql & vbCrLf & "  AND IdSedeCompetenza = " & C_sede
        End If

        ' Repeats the lookup so that only rows with a matching period are updated. A row with no
        ' period covering its date keeps its previous Dividi instead of being set to NULL.
        sql = sql & vbCrLf & " AND NOT (Select Dividi From CambiaDirettoReport" & NomePc
        sql = sql & vbCrLf & " Where IdProgetto = " & NomeContabilità & ".idProgettorendiconto "
        sql = sql & vbCrLf & "            AND IdValuta = " & NomeContabilità & ".idValuta "
        sql = sql & vbCrLf & "            AND Inizio <= " & NomeContabilità & ".DataFattura "
        sql = sql & vbCrLf & "            AND Fine >= " & NomeContabilità & ".DataFattura) IS NULL "

        cn.Execute(sql)

        'si rileva il tasso della data effettiva della fattura se il progetto USA LA DATA REPORT, 0VVERO NON USA LE DATE FATTURE
        sql = "UPDATE " & NomeContabilità & " Set Dividi = "
        ' Second case: UseDDoc = 0 and UseDReport = 1 match the period on DataReport instead of
        ' the invoice date.
        sql = sql & vbCrLf & "(Select Dividi From CambiaDirettoReport" & NomePc
        sql = sql & vbCrLf & "            Where IdProgetto = " & NomeContabilità & ".idProgettorendiconto "
        sql = sql & vbCrLf & "            AND IdValuta = " & NomeContabilità & ".idValuta "
        sql = sql & vbCrLf & "            AND Inizio <= " & NomeContabilità & ".DataReport "
        sql = sql & vbCrLf & "            AND Fine >= " & NomeContabilità & ".DataReport) "

        sql = sql & vbCrLf & " WHERE EXISTS(SELECT id FROM  Progetti P WHERE   P.id =" & NomeContabilità & ".IdProgettoRendiconto "
        sql = sql & vbCrLf & "              AND UseDDoc = 0 and UseDReport = 1) "
        sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL) "

        sql = sql & vbCrLf & " AND DataTransazione > " & StringaData(Id_DataBilancio)

        If IsNt(C_sede) = False Then
            sql = sql & vbCrLf & "  AND IdSedeCompetenza = " & C_sede
        End If

        ' Same guard as the invoice-date case: rows without a covering period on DataReport keep
        ' their old Dividi.
        sql = sql & vbCrLf & " AND NOT (Select Dividi From CambiaDirettoReport" & NomePc
        sql = sql & vbCrLf & "Where IdProgetto = " & NomeContabilità & ".idProgettorendiconto "
        sql = sql & vbCrLf & "            AND IdValuta = " & NomeContabilità & ".idValuta "
        sql = sql & vbCrLf & "            AND Inizio <= " & NomeContabilità & ".DataReport "
        sql = sql & vbCrLf & "            AND Fine >= " & NomeContabilità & ".DataReport) IS NULL"

        cn.Execute(sql)

        'si rileva il tasso della data della registrazione nf progetto senza data fattura, eo senza datareport
        sql = "UPDATE " & NomeContabilità & " Set Dividi = "
        ' Third case: with both flags 0, the period is matched on DataTransazione. Together the
        ' three cases give each row at most one Dividi lookup.
        sql = sql & vbCrLf & "(Select Dividi From CambiaDirettoReport" & NomePc
        sql = sql & vbCrLf & " Where IdProgetto = " & NomeContabilità & ".idProgettorendiconto "
        sql = sql & vbCrLf & "            AND IdValuta = " & NomeContabilità & ".idValuta "
        sql = sql & vbCrLf & "            AND Inizio <= " & NomeContabilità & ".DataTransazione "
        sql = sql & vbCrLf & "            AND Fine >= " & NomeContabilità & ".DataTransazione) "
        sql = sql & vbCrLf & " WHERE EXISTS(SELECT id FROM  Progetti P "
        sql = sql & vbCrLf & "              WHERE   P.id =" & NomeContabilità & ".IdProgettoRendiconto AND UseDDoc = 0 and UseDReport = 0) "
        sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL) "

        sql = sql & vbCrLf & " AND DataTransazione > " & StringaData(Id_DataBilancio)

        If IsNt(C_sede) = False Then
            sql = sql & vbCrLf & "  AND IdSedeCompetenza = " & C_sede
        End If

        sql = sql & vbCrLf & " AND NOT (Select Dividi From CambiaDirettoReport" & NomePc
        sql = sql & vbCrLf & " Where IdProgetto = " & NomeContabilità & ".idProgettorendiconto "
        sql = sql & vbCrLf & "           AND IdValuta = " & NomeContabilità & ".idValuta "
        sql = sql & vbCrLf & "            AND Inizio <= " & NomeContabilità & ".DataTransazione "
        sql = sql & vbCrLf & "            AND Fine >= " & NomeContabilità & ".DataTransazione) IS NULL"
        cn.Execute(sql)


        'si rileva il tasso della data effettiva della fattura
        sql = "UPDATE " & NomeContabilità & " Set TassoCambio = "
        ' For Dividi = 1 rows the rate is Tasso / TassoBase. For example, Tasso 150 and TassoBase
        ' 100 give 1.5, and the later division turns ImportoDepositi 300 into DareRendiconto 200.
        ' No NOT ... IS NULL guard exists here, so a row with no covering period gets TassoCambio
        ' NULL, which the fallback step below turns into 1.
        sql = sql & vbCrLf & "(Select (Tasso / TassoBase) From CambiaDirettoReport" & NomePc
        sql = sql & vbCrLf & " Where IdProgetto = " & NomeContabilità & ".idProgettorendiconto "
        sql = sql & vbCrLf & "            AND IdValuta = " & NomeContabilità & ".idValuta "
        sql = sql & vbCrLf & "            AND Inizio <= " & NomeContabilità & ".DataFattura "
        sql = sql & vbCrLf & "            AND Fine >= " & NomeContabilità & ".DataFattura) "
        sql = sql & vbCrLf & " WHERE EXISTS(SELECT id FROM  Progetti P "
        sql = sql & vbCrLf & "              WHERE   P.id =" & NomeContabilità & ".IdProgettoRendiconto AND UseDDoc = 1) "
        sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL) "

        sql = sql & vbCrLf & " AND DataTransazione > " & StringaData(Id_DataBilancio)

        ' Relies on the Dividi values just written above. A row whose Dividi is still NULL matches
        ' neither this filter nor the Dividi = 0 one, so it gets no rate from these steps.
        sql = sql & vbCrLf & " AND Dividi=1 "

        If IsNt(C_sede) = False Then
            sql = sql & vbCrLf & "  AND IdSedeCompetenza = " & C_sede
        End If
        cn.Execute(sql)


        sql = "UPDATE " & NomeContabilità & " Set TassoCambio = "
        ' Same Tasso / TassoBase rate for Dividi = 1 rows, matched on DataReport for projects with
        ' UseDDoc = 0 and UseDReport = 1.
        sql = sql & vbCrLf & "(Select (Tasso / TassoBase) From CambiaDirettoReport" & NomePc
        sql = sql & vbCrLf & "Where IdProgetto = " & NomeContabilità & ".idProgettorendiconto "
        sql = sql & vbCrLf & "            AND IdValuta = " & NomeContabilità & ".idValuta "
        sql = sql & vbCrLf & "            AND Inizio <= " & NomeContabilità & ".DataReport "
        sql = sql & vbCrLf & "            AND Fine >= " & NomeContabilità & ".DataReport) "
        sql = sql & vbCrLf & " WHERE EXISTS(SELECT id FROM  Progetti P "
        sql = sql & vbCrLf & "              WHERE   P.id =" & NomeContabilità & ".IdProgettoRendiconto "
        sql = sql & vbCrLf & "              AND UseDDoc = 0 and UseDReport = 1) "
        sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL) "

        sql = sql & vbCrLf & " AND DataTransazione > " & StringaData(Id_DataBilancio)

        sql = sql & vbCrLf & " AND Dividi=1 "

        If IsNt(C_sede) = False Then
            sql = sql & vbCrLf & "  AND IdSedeCompetenza = " & C_sede
        End If

        cn.Execute(sql)

        'si rileva il tasso della data della registrazione nf progetto senza data fattura, eo senza datareport
        sql = "UPDATE " & NomeContabilità & " Set TassoCambio = "
        ' Same Tasso / TassoBase rate for Dividi = 1 rows, matched on DataTransazione for projects
        ' with both date flags 0.
        sql = sql & vbCrLf & "(Select (Tasso / TassoBase) From CambiaDirettoReport" & NomePc
        sql = sql & vbCrLf & " Where IdProgetto = " & NomeContabilità & ".idProgettorendiconto "
        sql = sql & vbCrLf & "            AND IdValuta = " & NomeContabilità & ".idValuta "
        sql = sql & vbCrLf & "            AND Inizio <= " & NomeContabilità & ".DataTransazione "
        sql = sql & vbCrLf & "            AND Fine >= " & NomeContabilità & ".DataTransazione) "
        sql = sql & vbCrLf & " WHERE EXISTS(SELECT id FROM  Progetti P "
        sql = sql & vbCrLf & "              WHERE   P.id =" & NomeContabilità & ".IdProgettoRendiconto "
        sql = sql & vbCrLf & "              AND UseDDoc = 0 and UseDReport = 0) "
        sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL) "

        sql = sql & vbCrLf & " AND DataTransazione > " & StringaData(Id_DataBilancio)

        sql = sql & vbCrLf & " AND Dividi=1 "

        If IsNt(C_sede) = False Then
            sql = sql & vbCrLf & "  AND IdSedeCompetenza = " & C_sede
        End If

        cn.Execute(sql)

        'si rileva il tasso della data effettiva della fattura
        sql = "UPDATE " & NomeContabilità & " Set TassoCambio = "
        ' For Dividi = 0 rows, Tasso is used alone, with no TassoBase, because these amounts are
        ' later multiplied. For example, Tasso 0.9 turns ImportoDepositi 100 into DareRendiconto
        ' 90.
        sql = sql & vbCrLf & "(Select (Tasso) From CambiaDirettoReport" & NomePc
        sql = sql & vbCrLf & " Where IdProgetto = " & NomeContabilità & ".idProgettorendiconto "
        sql = sql & vbCrLf & "            AND IdValuta = " & NomeContabilità & ".idValuta "
        sql = sql & vbCrLf & "            AND Inizio <= " & NomeContabilità & ".DataFattura "
        sql = sql & vbCrLf & "            AND Fine >= " & NomeContabilità & ".DataFattura) "
        sql = sql & vbCrLf & " WHERE EXISTS(SELECT id FROM  Progetti P "
        sql = sql & vbCrLf & "              WHERE   P.id =" & NomeContabilità & ".IdProgettoRendiconto AND UseDDoc = 1) "
        sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL) "

        sql = sql & vbCrLf & " AND DataTransazione > " & StringaData(Id_DataBilancio)

        sql = sql & vbCrLf & " AND Dividi=0 "

        If IsNt(C_sede) = False Then
            sql = sql & vbCrLf & "  AND IdSedeCompetenza = " & C_sede
        End If
        cn.Execute(sql)


        sql = "UPDATE " & NomeContabilità & " Set TassoCambio = "
        ' Multiplicative rate for Dividi = 0 rows, matched on DataReport for projects with UseDDoc
        ' = 0 and UseDReport = 1.
        sql = sql & vbCrLf & "(Select (Tasso ) From CambiaDirettoReport" & NomePc
        sql = sql & vbCrLf & "Where IdProgetto = " & NomeContabilità & ".idProgettorendiconto "
        sql = sql & vbCrLf & "            AND IdValuta = " & NomeContabilità & ".idValuta "
        sql = sql & vbCrLf & "            AND Inizio <= " & NomeContabilità & ".DataReport "
        sql = sql & vbCrLf & "            AND Fine >= " & NomeContabilità & ".DataReport) "
        sql = sql & vbCrLf & " WHERE EXISTS(SELECT id FROM  Progetti P "
        sql = sql & vbCrLf & "              WHERE   P.id =" & NomeContabilità & ".IdProgettoRendiconto "
        sql = sql & vbCrLf & "              AND UseDDoc = 0 and UseDReport = 1) "
        sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL) "

        sql = sql & vbCrLf & " AND DataTransazione > " & StringaData(Id_DataBilancio)

        sql = sql & vbCrLf & " AND Dividi=0 "

        If IsNt(C_sede) = False Then
            sql = sql & vbCrLf & "  AND IdSedeCompetenza = " & C_sede
        End If

        cn.Execute(sql)
        sql = "UPDATE " & NomeContabilità & " Set TassoCambio = "
        ' Multiplicative rate for Dividi = 0 rows, matched on DataTransazione for projects with
        ' both date flags 0.
        sql = sql & vbCrLf & "(Select (Tasso ) From CambiaDirettoReport" & NomePc
        sql = sql & vbCrLf & " Where IdProgetto = " & NomeContabilità & ".idProgettorendiconto "
        sql = sql & vbCrLf & "            AND IdValuta = " & NomeContabilità & ".idValuta "
        sql = sql & vbCrLf & "            AND Inizio <= " & NomeContabilità & ".DataTransazione "
        sql = sql & vbCrLf & "            AND Fine >= " & NomeContabilità & ".DataTransazione) "
        sql = sql & vbCrLf & " WHERE EXISTS(SELECT id FROM  Progetti P "
        sql = sql & vbCrLf & "              WHERE   P.id =" & NomeContabilità & ".IdProgettoRendiconto "
        sql = sql & vbCrLf & "              AND UseDDoc = 0 and UseDReport = 0) "
        sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL) "

        sql = sql & vbCrLf & " AND DataTransazione > " & StringaData(Id_DataBilancio)

        sql = sql & vbCrLf & " AND Dividi=0 "

        If IsNt(C_sede) = False Then
            sql = sql & vbCrLf & "  AND IdSedeCompetenza = " & C_sede
        End If

        cn.Execute(sql)
        ' Rows already in the project's report currency are forced to rate 1 with Dividi 0,
        ' overriding any rate found above. The multiply branch below then leaves their amounts
        ' equal to the originals.
        sql = " UPDATE " & NomeContabilità & ""
        sql = sql & vbCrLf & " SET TassoCambio = 1, Dividi =0"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " EXISTS(SELECT id FROM  Progetti P "
        sql = sql & vbCrLf & "  WHERE   P.id =" & NomeContabilità & ".IdProgettoRendiconto AND IdValutaReport = " & NomeContabilità & ".idValuta) "
        sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL) "

        sql = sql & vbCrLf & " AND DataTransazione > " & StringaData(Id_DataBilancio)

        If IsNt(C_sede) = False Then
            sql = sql & vbCrLf & "  AND IdSedeCompetenza = " & C_sede
        End If

        cn.Execute(sql)
        'Si sistemano i più buffi
        sql = " UPDATE " & NomeContabilità & ""
        sql = sql & vbCrLf & " Set  TassoCambio = 1"
        sql = sql & vbCrLf & " WHERE "
        sql = sql & vbCrLf & " (TassoCambio  IS NULL OR TassoCambio =0)"

        sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL) "

        sql = sql & vbCrLf & " AND DataTransazione > " & StringaData(Id_DataBilancio)

        If IsNt(C_sede) = False Then
            sql = sql & vbCrLf & "  AND IdSedeCompetenza = " & C_sede
        End If

        cn.Execute(sql)
        sql = " UPDATE " & NomeContabilità & ""
        ' Division branch for Dividi = 1. Under SQL three-valued logic, a row with Dividi NULL
        ' fails both "Dividi = 1" and "NOT (Dividi = 1)", so neither branch converts it and its
        ' Rendiconto amounts keep their prior values.
        sql = sql & vbCrLf & " Set DareRendiconto = Importodepositi / TassoCambio"
        sql = sql & vbCrLf & " WHERE  NOT"
        sql = sql & vbCrLf & " TassoCambio IS NULL"
        sql = sql & vbCrLf & " AND NOT TassoCambio =0"
        sql = sql & vbCrLf & " AND (Dividi = 1)"
        sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL) "
        sql = sql & vbCrLf & " AND DataTransazione > " & StringaData(Id_DataBilancio)

        If IsNt(C_sede) = False Then
            sql = sql & vbCrLf & "  AND IdSedeCompetenza = " & C_sede
        End If

        cn.Execute(sql)

        sql = " UPDATE " & NomeContabilità & ""
        ' Same division for the withdrawal side, with ImportoPrelievi feeding AvereRendiconto.
        sql = sql & vbCrLf & " Set AvereRendiconto = ImportoPrelievi / TassoCambio"
        sql = sql & vbCrLf & " WHERE  NOT"
        sql = sql & vbCrLf & " TassoCambio IS NULL"
        sql = sql & vbCrLf & " AND (Dividi = 1)"
        sql = sql & vbCrLf & " AND NOT TassoCambio =0"
        sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL) "
        sql = sql & vbCrLf & " AND DataTransazione > " & StringaData(Id_DataBilancio)

        If IsNt(C_sede) = False Then
            sql = sql & vbCrLf & "  AND IdSedeCompetenza = " & C_sede
        End If

        cn.Execute(sql)

        sql = " UPDATE " & NomeContabilità & ""
        ' Multiply branch for rows whose Dividi is 0, including the report-currency rows forced to
        ' Dividi 0 above.
        sql = sql & vbCrLf & " Set DareRendiconto = Importodepositi * TassoCambio"
        sql = sql & vbCrLf & " WHERE  NOT"
        sql = sql & vbCrLf & " TassoCambio IS NULL"
        sql = sql & vbCrLf & " AND NOT TassoCambio =0"
        sql = sql & vbCrLf & " AND NOT (Dividi = 1)"
        sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL) "
        sql = sql & vbCrLf & " AND DataTransazione > " & StringaData(Id_DataBilancio)

        If IsNt(C_sede) = False Then
            sql = sql & vbCrLf & "  AND IdSedeCompetenza = " & C_sede
        End If
        cn.Execute(sql)
        sql = " UPDATE " & NomeContabilità & ""
        ' Same multiplication for the withdrawal side.
        sql = sql & vbCrLf & " Set AvereRendiconto = ImportoPrelievi * TassoCambio"
        sql = sql & vbCrLf & " WHERE  NOT"
        sql = sql & vbCrLf & " TassoCambio IS NULL"
        sql = sql & vbCrLf & " AND NOT (Dividi = 1)"
        sql = sql & vbCrLf & " AND NOT TassoCambio =0"
        sql = sql & vbCrLf & " AND (ReportLocked=0 or ReportLocked IS NULL) "
        sql = sql & vbCrLf & " AND DataTransazione > " & StringaData(Id_DataBilancio)

        If IsNt(C_sede) = False Then
            sql = sql & vbCrLf & "  AND IdSedeCompetenza = " & C_sede
        End If

        cn.Execute(sql)


        ' Rounds the converted amounts to two decimals; for example, 100 / 3 = 33.333… is stored
        ' as 33.33.
        sql = " UPDATE " & NomeContabilità & " Set DareRendiconto = Round(DareRendiconto,2) "
        sql = sql & vbCrLf & " WHERE (ReportLocked=0 or ReportLocked IS NULL) "

        sql = sql & vbCrLf & " AND DataTransazione > " & StringaData(Id_DataBilancio)

        If IsNt(C_sede) = False Then
            sql = sql & vbCrLf & "  AND IdSedeCompetenza = " & C_sede
        End If

        cn.Execute(sql)
        ' Same two-decimal rounding for AvereRendiconto.
        sql = " UPDATE " & NomeContabilità & " Set AvereRendiconto = Round(AvereRendiconto,2) "
        sql = sql & vbCrLf & " WHERE (ReportLocked=0 or ReportLocked IS NULL) "

        sql = sql & vbCrLf & " AND DataTransazione > " & StringaData(Id_DataBilancio)

        If IsNt(C_sede) = False Then
            sql = sql & vbCrLf & "  AND IdSedeCompetenza = " & C_sede
        End If

        cn.Execute(sql)

        ' Runs after rounding, so rows in the report currency end up with their original,
        ' unrounded amounts and rate 1. This replaces both the euro copy from the start of the
        ' routine and the converted values.
        sql = " UPDATE " & NomeContabilità & " Set DareRendiconto = ImportoDepositi, AvereRendiconto= ImportoPrelievi, TassoCambio = 1 "
        sql = sql & vbCrLf & " WHERE (ReportLocked=0 or ReportLocked IS NULL) "

        sql = sql & vbCrLf & " AND DataTransazione > " & StringaData(Id_DataBilancio)

        If IsNt(C_sede) = False Then
            sql = sql & vbCrLf & "  AND IdSedeCompetenza = " & C_sede
        End If
        sql = sql & vbCrLf & " AND EXISTS(SELECT IdValutaReport FROM  Progetti P "
        sql = sql & vbCrLf & "  WHERE   P.id =" & NomeContabilità & ".IdProgettoRendiconto AND IdValutaReport = " & NomeContabilità & ".IdValuta) "

        cn.Execute(sql)


        ' Unit price is derived from the final converted amounts. For example, Dare 0, Avere 50
        ' and Quantita 4 give Prezzo 12.5. If either Rendiconto amount is NULL, the sum is NULL
        ' and so is Prezzo.
        sql = "Update " & NomeContabilità & " SET  Prezzo = ((DareRendiconto+AvereRendiconto) / Quantita)"
        sql = sql & vbCrLf & " WHERE (ReportLocked=0 or ReportLocked IS NULL) "

        sql = sql & vbCrLf & " AND DataTransazione > " & StringaData(Id_DataBilancio)

        If IsNt(C_sede) = False Then
            sql = sql & vbCrLf & "  AND IdSedeCompetenza = " & C_sede
        End If

        ' Guard that keeps zero or missing quantities out of the division; the next statement
        ' handles those rows instead.
        sql = sql & vbCrLf & " and not (Quantita = 0 or Quantita is null)"
        cn.Execute(sql)


        ' Complement of the previous step: rows with Quantita 0 or NULL get Prezzo NULL rather
        ' than a stale value.
        sql = "Update " & NomeContabilità & " Set Prezzo = NULL"
        sql = sql & vbCrLf & " WHERE (ReportLocked=0 or ReportLocked IS NULL) "

        sql = sql & vbCrLf & " AND DataTransazione > " & StringaData(Id_DataBilancio)

        If IsNt(C_sede) = False Then
            sql = sql & vbCrLf & "  AND IdSedeCompetenza = " & C_sede
        End If
        sql = sql & vbCrLf & " and (Quantita = 0 or Quantita is null)"
        cn.Execute(sql)

        ' Stops normal flow before the ee label, so the handler runs only after an error.
        Exit Sub
' Shows the database error, saves the failing statement text through SalvaInTxtComando, then
' resumes at the line after the failed cn.Execute. The remaining steps keep running.
ee:     MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
    End Sub

End Module
