' Copies partitadoppia rows for one sede from the database named by Nome_Db into the one named by
' Nome_Database, skipping rows whose comodoautonumbersede is already in the target. The date range
' runs from the first of January of a start year to the thirty-first of December of the year of
' the newest transaction. It is walked in windows of mesi months, and each window is exported by
' recreating and running a stored procedure on the shared connection cn. When a window fails, the
' errexc handler shrinks the window (twelve, six, three, then one month) and resumes at the nuovo
' label without advancing the start date. After four failures at one month, control moves to the
' lenta path, which reads the remaining range through cn and writes rows one at a time through a
' second connection opened from StringaSynchro.
Imports ADODB
Imports stdole

Partial Module ExpTabelle1_14

    ''' <summary>
    ''' C_Sede is the sede id spliced into every filter as a number; both ByRef arguments are only
    ''' read here, never assigned.
    ''' </summary>
    Public Sub Export_partitadoppiaMancante(ByRef Nome_Database As String, ByRef C_Sede As Double)
        Dim dal_data, al_data As Date
        Dim mesi As Short
        Dim m As Short
        ' ap and misura drive the progress bar in the lenta path: misura is the bar step per
        ' copied row and ap is the running bar value.
        Dim ap, misura As Double
        Dim sqlProc As String
        Dim cn1 As ADODB.Connection
        ' m counts failed one-month windows; it is never reset after a window succeeds, so the
        ' four-attempt limit applies to the whole run, not to a single window.
        m = 0

        ' In the F_BilancioNo branch this handler stays active for the end-date read as well, so
        ' an error there jumps straight into the loop with whatever dates are already set.
        On Error GoTo nuovo

        ' A sede that IsNt flags ends the export before any query runs.
        If IsNt(C_Sede) = True Then Exit Sub

        ' With F_BilancioNo true, the export starts on the first of January of the year after
        ' F_DataBilancio; otherwise it starts on the first of January of the year of the oldest
        ' transaction read through cn.
        If F_BilancioNo(C_Sede) = True Then
            dal_data = DateSerial(Year(F_DataBilancio) + 1, 1, 1)
        Else
            With rrcd30
                ' From here until the handler changes to errorHandler, errors go to errLettura,
                ' which shows the message and continues with the next statement instead of leaving
                ' the sub.
                On Error GoTo errLettura
                ' Only the first row of the ascending order is read, giving the oldest
                ' DataTransazione; an empty table falls back to the first of January of last year.
                .Open("select top 1000 * from partitadoppia order by datatransazione", cn,
                CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If .EOF = False Then
                    dal_data = DateSerial(Year(CDate(!dataTransazione)), 1, 1)
                Else
                    dal_data = DateSerial(Year(Today) - 1, 1, 1)
                End If
                .Close()
            End With
        End If

        ' Same pattern in descending order: the newest transaction's year gives the end date as
        ' the thirty-first of December of that year, and an empty table gives the end of next
        ' year.
        With rrcd30
            .Open("select top 1000 * from partitadoppia order by datatransazione desc", cn,
            CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If .EOF = False Then
                al_data = DateSerial(Year(CDate(!dataTransazione)), 12, 31)
            Else
                al_data = DateSerial(Year(Today) + 1, 12, 31)
            End If
            .Close()
        End With

        ' If either date is judged missing or not a date, the start falls back to the year after
        ' F_DataBilancio and the end to the thirty-first of December of the current year.
        If IsNt(dal_data) = True Or IsDate(dal_data) = False Then
            dal_data = DateSerial(Year(F_DataBilancio) + 1, 1, 1)
        End If
        If IsNt(al_data) = True Or IsDate(al_data) = False Then
            al_data = DateSerial(Year(Today), 12, 31)
        End If
        On Error GoTo errorHandler
        ' Err.Clear drops any error left over from the date reads, so it is not carried into the
        ' loop.
        Err.Clear()
        ' Each run starts with twelve-month windows; errexc only ever lowers mesi and nothing
        ' raises it again, so after one failure the rest of the range goes in smaller windows.
        mesi = 12
' nuovo is the resume point after a window-size change: the loop restarts from the current
' dal_data, which only advances after a window succeeds, so a failed window is retried rather than
' skipped.
nuovo:
        ' The loop runs while dal_data is on or before al_data; both come from DateSerial and so
        ' carry no time of day.
        Do While Not (Date.Compare(dal_data, al_data) > 0)
            On Error Resume Next
            ' The procedure name is made per machine with NomePc; the Resume Next above lets the
            ' DROP fail without effect when the procedure does not exist yet.
            sql = vbCrLf & " DROP PROCEDURE [Sp_ExpTabella" & NomePc & "]" & vbCrLf
            cn.Execute(sql)
            Ssql = "CREATE PROCEDURE [Sp_ExpTabella" & NomePc & "]" & vbCrLf
            Ssql = Ssql & vbCrLf & "AS " & vbCrLf
            Ssql = Ssql & vbCrLf & "BEGIN " & vbCrLf
            ' INSERT ... SELECT maps columns by position, so the two column lists below must keep
            ' the same order and length; adding a column means adding it to both lists and to the
            ' field copy in the lenta path.
            Ssql = Ssql & vbCrLf & "INSERT INTO [" & Nome_Database & "].[dbo].[partitadoppia] ("
            Ssql = Ssql & vbCrLf & "NumeroTransazioneTemp"
            Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
            Ssql = Ssql & vbCrLf & " ,DataTransazione"
            Ssql = Ssql & vbCrLf & " ,IDConto"
            Ssql = Ssql & vbCrLf & " ,IDContatto"
            Ssql = Ssql & vbCrLf & " ,IdValuta"
            Ssql = Ssql & vbCrLf & " ,ImportoDepositi"
            Ssql = Ssql & vbCrLf & " ,ImportoPrelievi"
            Ssql = Ssql & vbCrLf & " ,Description"
            Ssql = Ssql & vbCrLf & " ,Ref_Nr"
            Ssql = Ssql & vbCrLf & " ,EuroDepositi"
            Ssql = Ssql & vbCrLf & " ,EuroPrelievi"
            Ssql = Ssql & vbCrLf & " ,IdProgetto"
            Ssql = Ssql & vbCrLf & " ,DataReport"
            Ssql = Ssql & vbCrLf & " ,Spunta"
            Ssql = Ssql & vbCrLf & " ,Correzione"
            Ssql = Ssql & vbCrLf & " ,Definito"
            Ssql = Ssql & vbCrLf & " ,IdSede"
            Ssql = Ssql & vbCrLf & " ,IdProgettoAdmin"
            Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
            Ssql = Ssql & vbCrLf & " ,idSedeLocale"
            Ssql = Ssql & vbCrLf & " ,idprogettorendiconto"
            Ssql = Ssql & vbCrLf & " ,idgruppo"
            Ssql = Ssql & vbCrLf & " ,SezIva"
            Ssql = Ssql & vbCrLf & " ,TipoIva"
            Ssql = Ssql & vbCrLf & " ,NumeroFattura"
            Ssql = Ssql & vbCrLf & " ,NumeroFatturaAcquisto"
            Ssql = Ssql & vbCrLf & " ,DataFattura"
            Ssql = Ssql & vbCrLf & " ,TraIva"
            Ssql = Ssql & vbCrLf & " ,Aliquota"
            Ssql = Ssql & vbCrLf & " ,QuotaDeduzione"
            Ssql = Ssql & vbCrLf & " ,IdSedeCompetenza"
            Ssql = Ssql & vbCrLf & " ,IdSedeAmm"
            Ssql = Ssql & vbCrLf & " ,IdPrevidenza"
            Ssql = Ssql & vbCrLf & " ,IdImpegnoDettaglio"
            Ssql = Ssql & vbCrLf & " ,Seleziona"
            Ssql = Ssql & vbCrLf & " ,Badge"
            Ssql = Ssql & vbCrLf & " ,DareRendiconto"
            Ssql = Ssql & vbCrLf & " ,AvereRendiconto"
            Ssql = Ssql & vbCrLf & " ,Dividi"
            Ssql = Ssql & vbCrLf & " ,EuroDepositiInforEuro"
            Ssql = Ssql & vbCrLf & " ,EuroPrelieviInforEuro"
            Ssql = Ssql & vbCrLf & " ,EuroDepositiUic"
            Ssql = Ssql & vbCrLf & " ,EuroPrelieviUic"
            Ssql = Ssql & vbCrLf & " ,EuroCont"
            Ssql = Ssql & vbCrLf & " ,eurobilancio"
            Ssql = Ssql & vbCrLf & " ,EuroReport"
            Ssql = Ssql & vbCrLf & " ,DiffCambioInforEuro"
            Ssql = Ssql & vbCrLf & " ,DiffCambioUic"
            Ssql = Ssql & vbCrLf & " ,IsoValuta"
            Ssql = Ssql & vbCrLf & " ,DValuta"
            Ssql = Ssql & vbCrLf & " ,AValuta"
            Ssql = Ssql & vbCrLf & " ,DareBLoco"
            Ssql = Ssql & vbCrLf & " ,AvereBLoco"
            Ssql = Ssql & vbCrLf & " ,TassoCambio"
            Ssql = Ssql & vbCrLf & " ,idPagamento"
            Ssql = Ssql & vbCrLf & " ,Loco"
            Ssql = Ssql & vbCrLf & " ,ReportLocked"
            Ssql = Ssql & vbCrLf & " , NrRes "
            Ssql = Ssql & vbCrLf & ", Quantita "
            Ssql = Ssql & vbCrLf & ", Prezzo  "
            Ssql = Ssql & vbCrLf & " , NrPr "
            Ssql = Ssql & vbCrLf & " , IDMacroP  "
            Ssql = Ssql & vbCrLf & " , IDModuloP "
            Ssql = Ssql & vbCrLf & " , IDAreaBilP   "
            Ssql = Ssql & vbCrLf & " , IDQuadroP  "
            Ssql = Ssql & vbCrLf & " , IdBilETSP"
            Ssql = Ssql & vbCrLf & " , IdEconP  "
            Ssql = Ssql & vbCrLf & " , IDGruppiP  "
            Ssql = Ssql & vbCrLf & " )"
            Ssql = Ssql & vbCrLf & " Select "
            Ssql = Ssql & vbCrLf & "NumeroTransazioneTemp"
            Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
            Ssql = Ssql & vbCrLf & " ,DataTransazione"
            Ssql = Ssql & vbCrLf & " ,IDConto"
            Ssql = Ssql & vbCrLf & " ,IDContatto"
            Ssql = Ssql & vbCrLf & " ,IdValuta"
            Ssql = Ssql & vbCrLf & " ,ImportoDepositi"
            Ssql = Ssql & vbCrLf & " ,ImportoPrelievi"
            Ssql = Ssql & vbCrLf & " ,Description"
            Ssql = Ssql & vbCrLf & " ,Ref_Nr"
            Ssql = Ssql & vbCrLf & " ,EuroDepositi"
            Ssql = Ssql & vbCrLf & " ,EuroPrelievi"
            Ssql = Ssql & vbCrLf & " ,IdProgetto"
            Ssql = Ssql & vbCrLf & " ,DataReport"
            Ssql = Ssql & vbCrLf & " ,Spunta"
            Ssql = Ssql & vbCrLf & " ,Correzione"
            Ssql = Ssql & vbCrLf & " ,Definito"
            Ssql = Ssql & vbCrLf & " ,IdSede"
            Ssql = Ssql & vbCrLf & " ,IdProgettoAdmin"
            Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
            Ssql = Ssql & vbCrLf & " ,idSedeLocale"
            Ssql = Ssql & vbCrLf & " ,idprogettorendiconto"
            Ssql = Ssql & vbCrLf & " ,idgruppo"
            Ssql = Ssql & vbCrLf & " ,SezIva"
            Ssql = Ssql & vbCrLf & " ,TipoIva"
            Ssql = Ssql & vbCrLf & " ,NumeroFattura"
            Ssql = Ssql & vbCrLf & " ,NumeroFatturaAcquisto"
            Ssql = Ssql & vbCrLf & " ,DataFattura"
            Ssql = Ssql & vbCrLf & " ,TraIva"
            Ssql = Ssql & vbCrLf & " ,Aliquota"
            Ssql = Ssql & vbCrLf & " ,QuotaDeduzione"
            Ssql = Ssql & vbCrLf & " ,IdSedeCompetenza"
            Ssql = Ssql & vbCrLf & " ,IdSedeAmm"
            Ssql = Ssql & vbCrLf & " ,IdPrevidenza"
            Ssql = Ssql & vbCrLf & " ,IdImpegnoDettaglio"
            Ssql = Ssql & vbCrLf & " ,Seleziona"
            Ssql = Ssql & vbCrLf & " ,Badge"
            Ssql = Ssql & vbCrLf & " ,DareRendiconto"
            Ssql = Ssql & vbCrLf & " ,AvereRendiconto"
            Ssql = Ssql & vbCrLf & " ,Dividi"
            Ssql = Ssql & vbCrLf & " ,EuroDepositiInforEuro"
            Ssql = Ssql & vbCrLf & " ,EuroPrelieviInforEuro"
            Ssql = Ssql & vbCrLf & " ,EuroDepositiUic"
            Ssql = Ssql & vbCrLf & " ,EuroPrelieviUic"
            Ssql = Ssql & vbCrLf & " ,EuroCont"
            Ssql = Ssql & vbCrLf & " ,eurobilancio"
            Ssql = Ssql & vbCrLf & " ,EuroReport"
            Ssql = Ssql & vbCrLf & " ,DiffCambioInforEuro"
            Ssql = Ssql & vbCrLf & " ,DiffCambioUic"
            Ssql = Ssql & vbCrLf & " ,IsoValuta"
            Ssql = Ssql & vbCrLf & " ,DValuta"
            Ssql = Ssql & vbCrLf & " ,AValuta"
            Ssql = Ssql & vbCrLf & " ,DareBLoco"
            Ssql = Ssql & vbCrLf & " ,AvereBLoco"
            Ssql = Ssql & vbCrLf & " ,TassoCambio"
            Ssql = Ssql & vbCrLf & " ,idPagamento"
            Ssql = Ssql & vbCrLf & " ,Loco"
            Ssql = Ssql & vbCrLf & " ,ReportLocked"
            Ssql = Ssql & vbCrLf & " , NrRes"
            Ssql = Ssql & vbCrLf & ", Quantita "
            Ssql = Ssql & vbCrLf & ", Prezzo "
            Ssql = Ssql & vbCrLf & " , NrPr "
            Ssql = Ssql & vbCrLf & " , IDMacroP  "
            Ssql = Ssql & vbCrLf & " , IDModuloP "
            Ssql = Ssql & vbCrLf & " , IDAreaBilP   "
            Ssql = Ssql & vbCrLf & " , IDQuadroP  "
            Ssql = Ssql & vbCrLf & " , IdBilETSP"
            Ssql = Ssql & vbCrLf & " , IdEconP  "
            Ssql = Ssql & vbCrLf & " , IDGruppiP  "
            ' Rows are read from Nome_Db and written into Nome_Database, both through three-part
            ' names, so both databases must be reachable through cn.
            Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[partitadoppia]"
            Ssql = Ssql & vbCrLf & " where "
            ' Three sede filters: ExportField matches C_Sede on IdSedeAmm, IdSedeLocale or IdSede;
            ' ExportCountry takes rows where any of four sede columns names a sede in elencosedi
            ' whose IdStato equals Id_Stato; otherwise C_Sede is matched on all four columns,
            ' IdSedecompetenza included.
            If ExportField = True Then
                Ssql = Ssql & vbCrLf & " (([IdSedeAmm] = " & C_Sede
                Ssql = Ssql & vbCrLf & ") or ("
                Ssql = Ssql & vbCrLf & "[IdSedeLocale] = " & C_Sede
                Ssql = Ssql & vbCrLf & ") or ("
                Ssql = Ssql & vbCrLf & "[IdSede] = " & C_Sede
                Ssql = Ssql & vbCrLf & "))"
            Else
                If ExportCountry = True Then
                    ' The EXISTS is correlated through the fully qualified source table name,
                    ' because the outer table carries no alias.
                    Stringa = "  exists (Select IdSede " &
                                    "FROM [" & Nome_Db & "].[dbo].[elencosedi] A"
                    Stringa = Stringa & vbCrLf & " where  "
                    Stringa = Stringa & vbCrLf & " (A.IdStato = " &
                                          Id_Stato & ") "
                    Stringa = Stringa & vbCrLf & "AND ("
                    Stringa = Stringa & vbCrLf & "[" & Nome_Db & "].[dbo].[partitadoppia].[IdSede] = A.idsede"
                    Stringa = Stringa & vbCrLf & " OR [" & Nome_Db & "].[dbo].[partitadoppia].[IdSedeAmm] = A.idsede"
                    Stringa = Stringa & vbCrLf & " OR [" & Nome_Db & "].[dbo].[partitadoppia].[IdSedecompetenza] = A.idsede"
                    Stringa = Stringa & vbCrLf & " OR [" & Nome_Db & "].[dbo].[partitadoppia].[IdSedeLocale] = A.idsede)"
                    Stringa = Stringa & vbCrLf & ")"
                    Ssql = Ssql & Stringa
                Else
                    Ssql = Ssql & vbCrLf & "(([IdSedeAmm] = " & C_Sede
                    Ssql = Ssql & vbCrLf & ") or ("
                    Ssql = Ssql & vbCrLf & "[IdSedecompetenza] = " & C_Sede
                    Ssql = Ssql & vbCrLf & ") or ("
                    Ssql = Ssql & vbCrLf & "[IdSedeLocale] = " & C_Sede
                    Ssql = Ssql & vbCrLf & ") or ("
                    Ssql = Ssql & vbCrLf & "[IdSede] = " & C_Sede
                    Ssql = Ssql & vbCrLf & "))"
                    Ssql = Ssql & vbCrLf & ""
                End If
            End If
            ' Rows whose comodoautonumbersede is already in the target are skipped, so rerunning a
            ' window after a partial failure, or the whole export, inserts only rows not yet
            ' copied.
            Ssql = Ssql & vbCrLf & " and NOT (exists "
            Ssql = Ssql & vbCrLf & " (select comodoautonumbersede "
            Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[partitadoppia] P"
            Ssql = Ssql & vbCrLf & " where  "
            Ssql = Ssql & vbCrLf & " comodoautonumbersede= [" & Nome_Db & "].[dbo].[partitadoppia].comodoautonumbersede))"
            ' Only rows whose idprogettorendiconto points at a progetti row with chiuso other than
            ' 1 are copied; NOT P.chiuso=1 is unknown when chiuso is NULL, so such projects also
            ' keep their rows out.
            Ssql = Ssql & vbCrLf & " and  (exists "
            Ssql = Ssql & vbCrLf & " (select id "
            Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].progetti P"
            Ssql = Ssql & vbCrLf & " where not P.chiuso=1 "
            Ssql = Ssql & vbCrLf & " and P.id=[" & Nome_Db & "].[dbo].[partitadoppia].idprogettorendiconto))"
            ' With I_NonExportBuste set, transactions that have a header in BUSTETesta or
            ' BUSTETestaPagamento with the same NumeroTransazione and sede are left out.
            If I_NonExportBuste = True Then
                Ssql = Ssql & vbCrLf & " AND NOT EXISTS"
                Ssql = Ssql & vbCrLf & "   (SELECT     pp.NumeroTransazione"
                Ssql = Ssql & vbCrLf & "       FROM  [" & Nome_Db & "].[dbo].[BUSTETesta] AS pp "
                Ssql = Ssql & vbCrLf & "       WHERE      "
                Ssql = Ssql & vbCrLf & "       (pp.NumeroTransazione = [" & Nome_Db & "].[dbo].[partitadoppia].NumeroTransazione) "
                Ssql = Ssql & vbCrLf & "       AND (pp.IdSedeLocale = [" & Nome_Db & "].[dbo].[partitadoppia].IdSede) "
                Ssql = Ssql & vbCrLf & " )"
                Ssql = Ssql & vbCrLf & " AND NOT EXISTS"
                Ssql = Ssql & vbCrLf & "   (SELECT     pp.NumeroTransazione"
                Ssql = Ssql & vbCrLf & "       FROM  [" & Nome_Db & "].[dbo].[BUSTETestaPagamento] AS pp "
                Ssql = Ssql & vbCrLf & "       WHERE      "
                Ssql = Ssql & vbCrLf & "       (pp.NumeroTransazione = [" & Nome_Db & "].[dbo].[partitadoppia].NumeroTransazione) "
                Ssql = Ssql & vbCrLf & "       AND (pp.IdSedeLocale = [" & Nome_Db & "].[dbo].[partitadoppia].IdSede) "
                Ssql = Ssql & vbCrLf & " )"
            End If
            ' DateSerial with day 0 gives the last day of the month before Month + mesi. Starting
            ' from the first of month 1 with mesi 12, DateSerial(y, 13, 0) is the thirty-first of
            ' December of year y; from month 7 with mesi 6, it gives the same day.
            Ssql = Ssql & vbCrLf & " and (datatransazione between " _
                & vbCrLf & StringaData(dal_data) _
                & vbCrLf & " and" & vbCrLf _
                & StringaData(DateSerial(Year(dal_data), Month(dal_data) + mesi, 0)) _
                & vbCrLf & " )"
            ' From here any error, whether in the CREATE, the procedure call or the status update,
            ' goes to errexc, which shrinks the window.
            On Error GoTo errexc
            Ssql = Ssql & vbCrLf & "End " & vbCrLf
            ' The procedure is created and then executed by name as separate commands; CREATE
            ' PROCEDURE must be the only statement in its batch, which is also why the DROP runs
            ' on its own.
            cn.Execute(Ssql)
            cn.Execute("[Sp_ExpTabella" & NomePc & "]")
            ' The status text shows the window end date, the one-month retry count plus one and
            ' the city of the sede looked up with CaricaValore.
            Creadblocale.lblStep3.Text = "Esporta Tabelle....." &
               "Partita Doppia " &
               DateSerial(Year(dal_data), Month(dal_data) + mesi, 0) _
                 & vbCrLf & "Nr. " & m + 1 & "Sede " & CaricaValore("elencosedi",
                   "Città",
                    "Idsede", C_Sede)
            Creadblocale.Refresh()
            On Error Resume Next
            On Error GoTo errexc
            sqlProc = vbCrLf
            sqlProc = sqlProc & "CREATE PROCEDURE [Sp_ExpTabella" & NomePc & "]" & vbCrLf
            sqlProc = sqlProc & "AS " & vbCrLf
            sqlProc = sqlProc & "BEGIN " & vbCrLf
            sqlProc = sqlProc & Ssql & vbCrLf
            sqlProc = sqlProc & "End " & vbCrLf
            ' The CREATE text in Ssql is also handed to CreaEseguiSpExport; this call is still
            ' under errexc, so a failure here shrinks the window and the same window runs again.
            CreaEseguiSpExport(Ssql)
            ' The next window starts on the first of the month after the window end. From month 1
            ' with mesi 12, DateSerial(y, 13, 1) rolls the month overflow into the first of
            ' January of year y + 1.
            dal_data = DateSerial(Year(dal_data), Month(dal_data) + mesi, 1)
        Loop
fine:
        Exit Sub
' errorHandler shows the error, writes the current Ssql through SalvaInTxtComando and resumes at
' the statement after the one that failed, so the export carries on.
errorHandler:
        MsgBox(Err.Description)
        SalvaInTxtComando(Ssql)
        Resume Next
errexc:
        ' A new ADODB connection object is created on every entry here; it is opened only in the
        ' lenta path.
        cn1 = New ADODB.Connection
        ' Twelve becomes six and six becomes three, both resuming through riprendi; three goes to
        ' tre, which sets one; a failure at one goes to uno. A window that keeps failing is tried
        ' at twelve, six and three months, then four times at one month, before lenta takes over.
        Select Case mesi
            Case 1
                GoTo uno
            Case 3
                GoTo tre
            Case 12
                mesi = 6
                GoTo riprendi
            Case 6
                mesi = 3
                GoTo riprendi
            ' mesi is only ever set to 12, 6, 3 or 1, so this branch retries with the window
            ' unchanged.
            Case Else
                GoTo riprendi
        End Select
tre:
        mesi = 1
        GoTo riprendi
uno:
        ' Below four one-month failures the window is retried; on the fourth, Resume lenta clears
        ' the error state and moves to the row-by-row copy.
        m = m + 1
        If m < 4 Then Resume nuovo
        Resume lenta
lenta:
        ' The slow path copies everything from the current dal_data to al_data in one pass;
        ' windows already inserted by the procedure path are still excluded by the
        ' comodoautonumbersede check.
        On Error GoTo errorHandler
        ' cn1, opened from StringaSynchro, receives the writes, while the rows are read through
        ' cn.
        cn1.Open(StringaSynchro)
        Ssql = "select * "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[partitadoppia]"
        ' The filter differs from the procedure path: it is ((sede filter AND open project) OR
        ' bank match), with the duplicate, buste and date conditions ANDed after it. AND binds
        ' tighter than OR, so a row chosen by the bank match needs no open project.
        Ssql = Ssql & vbCrLf & " where (("
        If ExportField = True Then
            Ssql = Ssql & vbCrLf & ""
            Ssql = Ssql & vbCrLf & " ([IdSedeAmm] = " & C_Sede
            Ssql = Ssql & vbCrLf & ") or ("
            Ssql = Ssql & vbCrLf & "[IdSedeLocale] = " & C_Sede
            Ssql = Ssql & vbCrLf & ") or ("
            Ssql = Ssql & vbCrLf & "[IdSede] = " & C_Sede
            Ssql = Ssql & vbCrLf & ")"
        Else
            If ExportCountry = True Then
                Stringa = "  exists (Select IdSede " &
                            "FROM [" & Nome_Db & "].[dbo].[elencosedi] A"
                Stringa = Stringa & vbCrLf & " where  "
                Stringa = Stringa & vbCrLf & " (A.IdStato = " &
                                  Id_Stato & ") "
                Stringa = Stringa & vbCrLf & "AND ("
                Stringa = Stringa & vbCrLf & "[" & Nome_Db & "].[dbo].[partitadoppia].[IdSede] = A.idsede"
                Stringa = Stringa & vbCrLf & " OR [" & Nome_Db & "].[dbo].[partitadoppia].[IdSedeAmm] = A.idsede"
                Stringa = Stringa & vbCrLf & " OR [" & Nome_Db & "].[dbo].[partitadoppia].[IdSedecompetenza] = A.idsede"
                Stringa = Stringa & vbCrLf & " OR [" & Nome_Db & "].[dbo].[partitadoppia].[IdSedeLocale] = A.idsede)"
                Stringa = Stringa & vbCrLf & ")"
                Ssql = Ssql & Stringa
            Else
                Ssql = Ssql & vbCrLf & ""
                Ssql = Ssql & vbCrLf & "([IdSedeAmm] = " & C_Sede
                Ssql = Ssql & vbCrLf & ") or ("
                Ssql = Ssql & vbCrLf & "[IdSedecompetenza] = " & C_Sede
                Ssql = Ssql & vbCrLf & ") or ("
                Ssql = Ssql & vbCrLf & "[IdSedeLocale] = " & C_Sede
                Ssql = Ssql & vbCrLf & ") or ("
                Ssql = Ssql & vbCrLf & "[IdSede] = " & C_Sede
                Ssql = Ssql & vbCrLf & ")"
            End If
        End If
        Ssql = Ssql & vbCrLf & ") and  (exists "
        Ssql = Ssql & vbCrLf & " (select id "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].progetti P"
        Ssql = Ssql & vbCrLf & " where not P.chiuso=1 "
        Ssql = Ssql & vbCrLf & " and P.id=partitadoppia.idprogettorendiconto))"
        Ssql = Ssql & vbCrLf & " or "
        Ssql = Ssql & vbCrLf & "  EXISTS"
        Ssql = Ssql & vbCrLf & "   (SELECT     pp.NumeroTransazione"
        ' The bank match joins partitadoppia to BancheSedi by IDConto and looks for any line with
        ' the same transaction number and IdSede whose account BancheSedi lists for C_Sede, so
        ' every line of such a transaction qualifies.
        Ssql = Ssql & vbCrLf & "       FROM  [" & Nome_Db & "].[dbo].[partitadoppia] AS pp "
        Ssql = Ssql & vbCrLf & "       INNER JOIN [" & Nome_Db & "].[dbo].[BancheSedi] AS bb ON pp.IDConto = bb.IDConto"
        Ssql = Ssql & vbCrLf & "       WHERE      "
        Ssql = Ssql & vbCrLf & "       (pp.NumeroTransazione = [" & Nome_Db & "].[dbo].[partitadoppia].NumeroTransazione) "
        Ssql = Ssql & vbCrLf & "       AND (pp.IdSede = [" & Nome_Db & "].[dbo].[partitadoppia].IdSede) "
        Ssql = Ssql & vbCrLf & "       AND (bb.IDSede= " & C_Sede & ")"
        Ssql = Ssql & vbCrLf & " ))"
        Ssql = Ssql & vbCrLf & " and NOT (exists "
        Ssql = Ssql & vbCrLf & " (select comodoautonumbersede "
        Ssql = Ssql & vbCrLf & " from [" & Nome_Database & "].[dbo].[partitadoppia] P"
        Ssql = Ssql & vbCrLf & " where  "
        Ssql = Ssql & vbCrLf & " comodoautonumbersede= [" & Nome_Db & "].[dbo].[partitadoppia].comodoautonumbersede))"
        If I_NonExportBuste = True Then
            Ssql = Ssql & vbCrLf & " AND NOT EXISTS"
            Ssql = Ssql & vbCrLf & "   (SELECT     pp.NumeroTransazione"
            Ssql = Ssql & vbCrLf & "       FROM  [" & Nome_Db & "].[dbo].[BUSTETesta] AS pp "
            Ssql = Ssql & vbCrLf & "       WHERE      "
            Ssql = Ssql & vbCrLf & "       (pp.NumeroTransazione = [" & Nome_Db & "].[dbo].[partitadoppia].NumeroTransazione) "
            Ssql = Ssql & vbCrLf & "       AND (pp.IdSedeLocale = [" & Nome_Db & "].[dbo].[partitadoppia].IdSede) "
            Ssql = Ssql & vbCrLf & " )"
            Ssql = Ssql & vbCrLf & " AND NOT EXISTS"
            Ssql = Ssql & vbCrLf & "   (SELECT     pp.NumeroTransazione"
            Ssql = Ssql & vbCrLf & "       FROM  [" & Nome_Db & "].[dbo].[BUSTETestaPagamento] AS pp "
            Ssql = Ssql & vbCrLf & "       WHERE      "
            Ssql = Ssql & vbCrLf & "       (pp.NumeroTransazione = [" & Nome_Db & "].[dbo].[partitadoppia].NumeroTransazione) "
            Ssql = Ssql & vbCrLf & "       AND (pp.IdSedeLocale = [" & Nome_Db & "].[dbo].[partitadoppia].IdSede) "
            Ssql = Ssql & vbCrLf & " )"
        End If
        ' The range here is not windowed: it spans the current dal_data to al_data in a single
        ' query.
        Ssql = Ssql & vbCrLf & " and (datatransazione between " _
            & vbCrLf & StringaData(dal_data) _
            & vbCrLf & " and" & vbCrLf _
            & StringaData(al_data) _
            & vbCrLf & " )"
        ' The status shows the full range end date and the sede's city, with a label that differs
        ' from the procedure path.
        Creadblocale.lblStep3.Text = "Esporta Tabelle con procedura lenta........." & vbCrLf &
                "Partita Doppia " &
           DateSerial(Year(al_data), Month(al_data), Day(al_data)) _
             & CaricaValore("elencosedi",
               "città",
                "idsede", C_Sede)
        Creadblocale.Refresh()
        Creadblocale.ProgressBar1.Visible = True
        ' rrcd1 is opened on cn1 with a filter on NumeroTransazione 0 and serves as the target for
        ' AddNew; each Update writes one row through cn1.
        rrcd1.Open("select * from partitadoppia where numerotransazione =0",
               cn1, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        With rrcd0
            ' An error while opening the source recordset sends control back to start_, which
            ' opens it again.
            On Error GoTo start_
start_:
            .Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' MoveLast makes the keyset cursor's RecordCount complete before the step per row is
            ' computed, and MoveFirst returns to the start. A bar maximum of 100 and 400 rows
            ' gives misura 0.25.
            If .EOF = False Then
                .MoveLast()
                misura = Creadblocale.ProgressBar1.Maximum / .RecordCount
                ap = 0
                .MoveFirst()
                Creadblocale.ProgressBar1.Value = ap
            End If
            ' Each source row becomes one new row in rrcd1, copied field by field under the same
            ' column names as the procedure path.
            Do While .EOF = False
                On Error GoTo errorHandler
                rrcd1.AddNew()
                On Error GoTo errorHandler
                rrcd1!NumeroTransazioneTemp = !NumeroTransazioneTemp
                rrcd1!NumeroTransazione = !NumeroTransazione
                rrcd1!dataTransazione = !dataTransazione
                rrcd1!idconto = !idconto
                rrcd1!idContatto = !idContatto
                rrcd1!IdValuta = !IdValuta
                rrcd1!ImportoDepositi = !ImportoDepositi
                rrcd1!ImportoPrelievi = !ImportoPrelievi
                rrcd1!Description = !Description
                rrcd1!Ref_Nr = !Ref_Nr
                rrcd1!EuroDepositi = !EuroDepositi
                rrcd1!EuroPrelievi = !EuroPrelievi
                rrcd1!idprogetto = !idprogetto
                rrcd1!DataReport = !DataReport
                rrcd1!Spunta = !Spunta
                rrcd1!Correzione = !Correzione
                rrcd1!Definito = !Definito
                rrcd1!idsede = !idsede
                rrcd1!IdProgettoAdmin = !IdProgettoAdmin
                rrcd1!ComodoAutoNumberSede = !ComodoAutoNumberSede
                rrcd1!idsedelocale = !idsedelocale
                rrcd1!idprogettorendiconto = !idprogettorendiconto
                rrcd1!IdGruppo = !IdGruppo
                rrcd1!SezIva = !SezIva
                rrcd1!tipoiva = !tipoiva
                rrcd1!NumeroFattura = !NumeroFattura
                rrcd1!NumeroFatturaAcquisto = !NumeroFatturaAcquisto
                rrcd1!DataFattura = !DataFattura
                rrcd1!TraIva = !TraIva
                rrcd1!Aliquota = !Aliquota
                rrcd1!QuotaDeduzione = !QuotaDeduzione
                rrcd1!IdSedeCompetenza = !IdSedeCompetenza
                rrcd1!IdSedeAmm = !IdSedeAmm
                rrcd1!IdPrevidenza = !IdPrevidenza
                rrcd1!IdImpegnoDettaglio = !IdImpegnoDettaglio
                rrcd1!Seleziona = !Seleziona
                rrcd1!Badge = !Badge
                rrcd1!DareRendiconto = !DareRendiconto
                rrcd1!AvereRendiconto = !AvereRendiconto
                rrcd1!Dividi = !Dividi
                rrcd1!EuroDepositiInforEuro = !EuroDepositiInforEuro
                rrcd1!EuroPrelieviInforEuro = !EuroPrelieviInforEuro
                rrcd1!EuroDepositiUic = !EuroDepositiUic
                rrcd1!EuroPrelieviUic = !EuroPrelieviUic
                rrcd1!EuroCont = !EuroCont
                rrcd1!eurobilancio = !eurobilancio
                rrcd1!EuroReport = !EuroReport
                rrcd1!DiffCambioInforEuro = !DiffCambioInforEuro
                rrcd1!DiffCambioUic = !DiffCambioUic
                rrcd1!IsoValuta = !IsoValuta
                rrcd1!DValuta = !DValuta
                rrcd1!AValuta = !AValuta
                rrcd1!DareBLoco = !DareBLoco
                rrcd1!AvereBLoco = !AvereBLoco
                rrcd1!TassoCambio = !TassoCambio
                ' A missing IdPagamento is written as 1 instead of being copied.
                If IsNt(!IdPagamento) = False Then
                    rrcd1!IdPagamento = !IdPagamento
                Else
                    rrcd1!IdPagamento = 1
                End If
                rrcd1!Loco = !Loco
                ' These columns are assigned only when the source value is not DBNull, so the
                ' target keeps its own default or NULL for them.
                If IsDBNull(!Quantita) = False Then rrcd1!Quantita = !Quantita
                If IsDBNull(!Prezzo) = False Then rrcd1!Prezzo = !Prezzo
                If IsDBNull(!NrPr) = False Then rrcd1!NrPr = !NrPr
                If IsDBNull(rrcd0!NrRes) = False Then rrcd1!NrRes = rrcd0!NrRes
                If IsDBNull(rrcd0!Quantita) = False Then rrcd1!Quantita = rrcd0!Quantita
                If IsDBNull(rrcd0!Prezzo) = False Then rrcd1!Prezzo = rrcd0!Prezzo
                If IsDBNull(rrcd0!IDMacroP) = False Then rrcd1!IDMacroP = rrcd0!IDMacroP
                If IsDBNull(rrcd0!IDModuloP) = False Then rrcd1!IDModuloP = rrcd0!IDModuloP
                If IsDBNull(rrcd0!IDAreaBilP) = False Then rrcd1!IDAreaBilP = rrcd0!IDAreaBilP
                If IsDBNull(rrcd0!IDQuadroP) = False Then rrcd1!IDQuadroP = rrcd0!IDQuadroP
                If IsDBNull(rrcd0!IDGruppiP) = False Then rrcd1!IDGruppiP = rrcd0!IDGruppiP
                If IsDBNull(rrcd0!IdBilETSP) = False Then rrcd1!IdBilETSP = rrcd0!IdBilETSP
                If IsDBNull(rrcd0!IdEconP) = False Then rrcd1!IdEconP = rrcd0!IdEconP
                Ssql = Ssql & vbCrLf & " , IdEconP  "
                On Error GoTo errorHandler
                rrcd1.Update()
                ' The bar value goes back to 0 before it would pass the maximum, which accumulated
                ' fractional steps can reach.
                If (ap + misura) > Creadblocale.ProgressBar1.Maximum Then ap = 0
                ap = ap + misura
                Creadblocale.ProgressBar1.Value = ap
                .MoveNext()
            Loop

            ' Both recordsets are closed before cn1, and then the sub leaves past the handler
            ' labels below.
            .Close()
            On Error GoTo errorHandler
            rrcd1.Close()
        End With

        cn1.Close()
        ' Ends the sub through fine.
        GoTo fine
' riprendi uses Resume nuovo to clear the pending error and restart the loop at the current
' dal_data with the new mesi.
riprendi:
        Resume nuovo
' errLettura serves the start and end date reads: it shows the message, passes sql to
' SalvaInTxtComando and continues with the next statement.
errLettura:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next

    End Sub
End Module
