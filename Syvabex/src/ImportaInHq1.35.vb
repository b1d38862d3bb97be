' Copies double-entry ledger rows (partitadoppia), their linked-transaction rows and their
' per-user rows into a target database, skipping any row whose NumeroTransazione and IdSede pair
' is already there. Import_partitadoppiaPerData works out a date window for one site, then moves
' ledger rows slice by slice. Each slice's INSERT…SELECT is wrapped in a stored procedure named
' after NomePc, which is dropped, recreated and run; when that fails, the slice is shortened and
' retried. Import_partitadoppiaCollegate copies the linked and user tables, can prune or re-sync
' linked rows, and logs a synchro step. Both methods share the module-level Ssql string, the cn
' and CnS connections and the rrcd0 and rrcd1 recordsets.
Imports ADODB
Imports System.Data.OleDb
Imports System.Data.SqlClient
Partial Module ImportaInHq1

    ''' <summary>
    ''' Moves ledger rows for site C_Sede from the per-machine temp table into partitadoppia, in
    ''' slices bounded by DataOperazioneInizioMeseSucc and DataMaxDefinitivo. A failure while
    ''' computing the window shows a message and ends the sub. A failure while running a slice
    ''' shrinks the slice length and retries.
    ''' </summary>
    Public Sub Import_partitadoppiaPerData(ByRef DbSource As String, ByRef C_Sede As Double)
        Dim DataOperazioneInizioMeseSucc As Date
        Dim DataOperazioneFine As Date
        Dim RsMax As ADODB.Recordset
        Dim DataMaxDefinitivo As Date
        Dim DeltaGenerazioniFatture As Short
        Dim LCount As Short
        On Error GoTo ERR_Date
        ' Sets the start date. When Id_SedeGlobale is 1, the start is January 1 of the year after
        ' F_DataBilancio if the site's synchro date is earlier than F_DataBilancio; otherwise it
        ' is the day after the synchro date. DateSerial normalises day+1, so the 31st of a 31-day
        ' month rolls over to the 1st of the next month.
        If Id_SedeGlobale = 1 Then
            If LaDataDefSedeSynchro(C_Sede) < F_DataBilancio() Then
                DataOperazioneInizioMeseSucc = DateSerial(Year(F_DataBilancio()) + 1, 1, 1)
            Else
                DataOperazioneInizioMeseSucc = DateSerial(Year(LaDataDefSedeSynchro(C_Sede)), Month(LaDataDefSedeSynchro(C_Sede)), Day(LaDataDefSedeSynchro(C_Sede)) + 1)
            End If
        Else
            ' Under coordination, for a site other than Id_sede, site 1 starts after the balance
            ' year and every other site starts the day after its synchro date. All remaining cases
            ' start on January 1 after the balance year.
            If F_Coordinamento(Id_SedeGlobale) And C_Sede <> Id_sede Then
                If C_Sede = 1 Then
                    DataOperazioneInizioMeseSucc = DateSerial(Year(F_DataBilancio()) + 1, 1, 1)
                Else
                    DataOperazioneInizioMeseSucc = DateSerial(Year(LaDataDefSedeSynchro(C_Sede)), Month(LaDataDefSedeSynchro(C_Sede)), Day(LaDataDefSedeSynchro(C_Sede)) + 1)
                End If
            Else
                DataOperazioneInizioMeseSucc = DateSerial(Year(F_DataBilancio()) + 1, 1, 1)
            End If
        End If
        ' Sets the end date. In these cases it is December 31 of the year of the newest
        ' transaction in the temp table for this site; with no rows it is December 31 of next
        ' year. Otherwise it is the site's synchro date itself, so a start of synchro date + 1
        ' makes the loop body never run.
        If Id_SedeGlobale = 1 Or C_Sede = 1 Or (F_Coordinamento(Id_SedeGlobale) And C_Sede <> Id_sede) Then
            ' RsMax is the shared rrcd0 object, not a new recordset, so it is closed and released
            ' before the loop.
            RsMax = rrcd0
            RsMax.Open("select top 1000 * from Temppartitadoppia" & NomePc & " where idsede = " & C_Sede & " order by datatransazione desc", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not RsMax.EOF Then
                DataMaxDefinitivo = DateSerial(Year(RsMax.Fields("dataTransazione").Value), 12, 31)
            Else
                DataMaxDefinitivo = DateSerial(Year(Today) + 1, 12, 31)
            End If
            RsMax.Close()
            CnS.Close()
            RsMax = Nothing
        Else
            DataMaxDefinitivo = DateSerial(Year(LaDataDefSedeSynchro(C_Sede)), Month(LaDataDefSedeSynchro(C_Sede)), Day(LaDataDefSedeSynchro(C_Sede)))
        End If

        ' From here on, SQL-building errors go to ERR_Rtn, which shows the message and carries on
        ' with the next statement.
        On Error GoTo ERR_Rtn
        Err.Clear()
        Ssql = ""
        ' The slice length in months starts at 12 and only ever shrinks (to 6, 3, then 1) through
        ' ERR_3. A later slice keeps the reduced length.
        DeltaGenerazioniFatture = 12
' ERR_3 and Emd_Rtn resume here. The loop restarts from the current start date, so slices already
' inserted are not repeated.
Label_A_A:
        Do While DataOperazioneInizioMeseSucc <= DataMaxDefinitivo
            ' Assignment, not append, so each iteration builds a fresh statement.
            Ssql = vbCrLf & "INSERT INTO [" & Nome_Db & "].[dbo].[partitadoppia] ("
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
            Ssql = Ssql & vbCrLf & " ,ReportLocked"
            Ssql = Ssql & vbCrLf & " ,Loco"
            Ssql = Ssql & vbCrLf & " , NrRes "
            Ssql = Ssql & vbCrLf & ", Quantita  "
            Ssql = Ssql & vbCrLf & ", Prezzo  "
            Ssql = Ssql & vbCrLf & ",  NrPr "
            Ssql = Ssql & vbCrLf & " , IDMacroP "
            Ssql = Ssql & vbCrLf & " , IDModuloP  "
            Ssql = Ssql & vbCrLf & " , IDAreaBilP "
            Ssql = Ssql & vbCrLf & " , IDQuadroP  "
            Ssql = Ssql & vbCrLf & " , IdBilETSP"
            Ssql = Ssql & vbCrLf & " , IdEconP  "
            Ssql = Ssql & vbCrLf & " , IDGruppiP  "
            Ssql = Ssql & vbCrLf & " , EtsLocked "

            On Error GoTo ERR_Rtn
            Ssql = Ssql & vbCrLf & " )"
            Ssql = Ssql & vbCrLf & " SELECT "
            ' The SELECT column list is mapped by position to the INSERT list above, so both lists
            ' must stay in the same order with the same count.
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
            Ssql = Ssql & vbCrLf & " ,ReportLocked"
            Ssql = Ssql & vbCrLf & " ,Loco"
            Ssql = Ssql & vbCrLf & " , NrRes"
            Ssql = Ssql & vbCrLf & ", Quantita  "
            Ssql = Ssql & vbCrLf & ", Prezzo  "
            Ssql = Ssql & vbCrLf & ",  NrPr "
            Ssql = Ssql & vbCrLf & " , IDMacroP "
            Ssql = Ssql & vbCrLf & " , IDModuloP  "
            Ssql = Ssql & vbCrLf & " , IDAreaBilP "
            Ssql = Ssql & vbCrLf & " , IDQuadroP  "
            Ssql = Ssql & vbCrLf & " , IdBilETSP"
            Ssql = Ssql & vbCrLf & " , IdEconP  "
            Ssql = Ssql & vbCrLf & " , IDGruppiP  "
            Ssql = Ssql & vbCrLf & " , EtsLocked "

            On Error GoTo ERR_Rtn
            ' Rows come from the temp table for this site only and only after the balance date.
            ' NOT EXISTS skips rows whose NumeroTransazione and idsede pair is already in
            ' partitadoppia, which also keeps a retried slice from inserting duplicates.
            Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[Temppartitadoppia" & NomePc & "]"
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " idsedelocale  = " & C_Sede
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " dataTransazione  > " & StringaData(F_DataBilancio())
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " NOT Exists ( select NumeroTransazione "
            Ssql = Ssql & vbCrLf & " from [" & Nome_Db & "].[dbo].[partitadoppia]"
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " NumeroTransazione = [" & DbSource & "].[dbo].[Temppartitadoppia" & NomePc & "].NumeroTransazione"
            Ssql = Ssql & vbCrLf & " and idsede = [" & DbSource & "].[dbo].[Temppartitadoppia" & NomePc & "].idsede"
            Ssql = Ssql & vbCrLf & ")"
            ' The BETWEEN bounds are inclusive at both ends.
            Ssql = Ssql & vbCrLf & " and (datatransazione between "
            Ssql = Ssql & vbCrLf & StringaData(DataOperazioneInizioMeseSucc)
            Ssql = Ssql & vbCrLf & " and"
            ' Day 0 in DateSerial gives the last day of the previous month. Example: a start in
            ' April with a length of 12 becomes DateSerial(Y, 16, 0), which is the last day of
            ' March in year Y+1. A start in April with a length of 3 becomes DateSerial(Y, 7, 0),
            ' which is June 30.
            Ssql = Ssql & vbCrLf & StringaData(DateSerial(Year(DataOperazioneInizioMeseSucc), Month(DataOperazioneInizioMeseSucc) + DeltaGenerazioniFatture, 0))
            Ssql = Ssql & vbCrLf & " )"

            ' The label shows the slice end date and the attempt number LCount + 1.
            ImportaParziale.Comunica.Text = "Imoorta Tabelle.........Partita Doppia " & DateSerial(Year(DataOperazioneInizioMeseSucc), Month(DataOperazioneInizioMeseSucc) + DeltaGenerazioniFatture, 0) & " Nr. " & LCount + 1
            ImportaParziale.Refresh()
            Dim InsertIntoMagazzino As String
            ' Dropping a procedure that does not exist must not stop the import, so errors are
            ' ignored for the DROP only.
            On Error Resume Next

            InsertIntoMagazzino = vbCrLf & " DROP PROCEDURE [Sp_ImpTabella" & NomePc & "]" & vbCrLf

            cn.Execute(InsertIntoMagazzino)
            ' Any failure while creating or running the procedure goes to ERR_3, which shrinks the
            ' slice instead of skipping it.
            On Error GoTo ERR_3

            InsertIntoMagazzino = vbCrLf
            ' The NomePc suffix gives each machine its own procedure name, matching its own
            ' Temppartitadoppia table.
            InsertIntoMagazzino = InsertIntoMagazzino & "CREATE PROCEDURE [Sp_ImpTabella" & NomePc & "]" & vbCrLf
            InsertIntoMagazzino = InsertIntoMagazzino & "AS " & vbCrLf
            InsertIntoMagazzino = InsertIntoMagazzino & "BEGIN " & vbCrLf
            InsertIntoMagazzino = InsertIntoMagazzino & Ssql & vbCrLf
            InsertIntoMagazzino = InsertIntoMagazzino & "End " & vbCrLf
            cn.Execute(InsertIntoMagazzino)
            cn.Execute("[Sp_ImpTabella" & NomePc & "]")

            ' The next slice starts on day 1 of the month after the current slice end. Only the
            ' first slice can begin mid-month.
            DataOperazioneInizioMeseSucc = DateSerial(Year(DataOperazioneInizioMeseSucc), Month(DataOperazioneInizioMeseSucc) + DeltaGenerazioniFatture, 1)
        Loop

Exit_Rtn:
        Exit Sub
' Resume Next keeps the loop going after a message, so a failing statement here does not abort the
' import.
ERR_Rtn:
        MsgBox(Err.Description)

        Resume Next

' A failure while computing the start or end date leaves the window unusable, so this handler
' leaves the sub.
ERR_Date:
        MsgBox(Err.Description)
        Resume Exit_Rtn

ERR_3:

        ' Failed slices step down from 12 to 6 to 3 to 1 month. A failure at 1 month goes to the
        ' retry counter. DeltaGenerazioniFatture only ever takes these four values, so no other
        ' case is needed.
        Select Case DeltaGenerazioniFatture

            Case 1
                GoTo Emd_Rtn
            Case 3
                DeltaGenerazioniFatture = 1
            Case 12
                DeltaGenerazioniFatture = 6
            Case 6
                DeltaGenerazioniFatture = 3

        End Select


        ' Re-enters the loop with the same start date and the shorter slice.
        Resume Label_A_A

Emd_Rtn:

        ' LCount counts failures at the 1-month length across the whole run and is never reset
        ' after a success. Failures 1 to 9 retry the same month; the 10th shows the message and
        ' exits.
        LCount = LCount + 1
        If LCount < 10 Then
            Resume Label_A_A
        End If
        ' The site is named by its città value, looked up in elencosedi by idsede.
        MsgBox("Non è stato possibile importare la sede " & CaricaValore("elencosedi", "città", "idsede", C_Sede))
        Resume Exit_Rtn

    End Sub

    ''' <summary>
    ''' Copies partitadoppiaCollegate from DbSource into DbOut, optionally prunes and re-syncs it,
    ''' logs a synchro step, and then copies PartitaDoppiaUsers. Because ERR_Rtn resumes next, a
    ''' failure in one step does not prevent the later steps from running.
    ''' </summary>
    Public Sub Import_partitadoppiaCollegate(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo ERR_Rtn
        Err.Clear()
        Ssql = ""
        ' Inserts only the source rows whose NumeroTransazione and IDSede pair is not yet in the
        ' target table.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[partitadoppiaCollegate] ("
        Ssql = Ssql & vbCrLf & "NumeroTransazione"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione1"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione2"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione3"
        Ssql = Ssql & vbCrLf & " ,IDSede"
        Ssql = Ssql & vbCrLf & " ,Form"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "NumeroTransazione"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione1"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione2"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione3"
        Ssql = Ssql & vbCrLf & " ,IDSede"
        Ssql = Ssql & vbCrLf & " ,Form"
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[partitadoppiaCollegate]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " NOT Exists ( select NumeroTransazione  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[partitadoppiaCollegate]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " NumeroTransazione = [" & DbSource & "].[dbo].[partitadoppiaCollegate].NumeroTransazione"
        Ssql = Ssql & vbCrLf & " and IDSede = [" & DbSource & "].[dbo].[partitadoppiaCollegate].IDSede"
        Ssql = Ssql & vbCrLf & ")"
        CreaEseguiSpImport(Ssql)

        ' When Id_SedeGlobale is not 1, deletes linked rows whose transaction has no partitadoppia
        ' row with the same number and site. Unqualified names resolve in cn's current database.
        If Id_SedeGlobale <> 1 Then
            Ssql = "DELETE FROM partitadoppiaCollegate "
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " NOT Exists ( select NumeroTransazione  "
            Ssql = Ssql & vbCrLf & " from partitadoppia"
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " NumeroTransazione = partitadoppiaCollegate.NumeroTransazione"
            Ssql = Ssql & vbCrLf & " and IDSede = partitadoppiaCollegate.IDSede"
            Ssql = Ssql & vbCrLf & ")"
            cn.Execute(Ssql)

        End If

        ' When errorImp is set, every row read through the synchro connection is upserted one by
        ' one through cn, which also covers rows the bulk insert could not add.
        If errorImp = True Then
            Dim passo As Double
            Dim Km As Double
            CnS.Open(StringaSynchro)
            Ssql = "select * from partitadoppiaCollegate"
            rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "partitadoppiaCollegate"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                ' The step is the bar maximum divided by the row count. The EOF check above
                ' guarantees the count is not zero here.
                passo = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                Km = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = Km
            End If
            ' The State check keeps the loop from touching rrcd0 unless it is open; the loop ends
            ' at EOF.
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " partitadoppiaCollegate"
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " NumeroTransazione = " & rrcd0.Fields("NumeroTransazione").Value
                Ssql = Ssql & vbCrLf & " and "
                Ssql = Ssql & vbCrLf & " idsede = " & rrcd0.Fields("idsede").Value
                rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                ' Upsert: an existing row with the same number and site is overwritten, otherwise
                ' a new row is added.
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If
                rrcd1.Fields("NumeroTransazione").Value = rrcd0.Fields("NumeroTransazione").Value
                rrcd1.Fields("NumeroTransazione1").Value = rrcd0.Fields("NumeroTransazione1").Value
                rrcd1.Fields("NumeroTransazione2").Value = rrcd0.Fields("NumeroTransazione2").Value
                rrcd1.Fields("NumeroTransazione3").Value = rrcd0.Fields("NumeroTransazione3").Value
                rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value
                rrcd1.Fields("Form").Value = rrcd0.Fields("Form").Value
                rrcd1.Update()
                ' Discards any edit that Update left pending, before the recordset is closed and
                ' reopened for the next row.
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()
                ' Fractional steps can push the running total just past the maximum through
                ' rounding, so the bar wraps to 0. Example: with 7 rows and a maximum of 100, each
                ' step is about 14.2857.
                If Km + passo > ImportaParziale.ProgressBar1.Maximum Then
                    Km = 0
                End If
                Km = Km + passo
                ImportaParziale.ProgressBar1.Value = Km
                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If

        ' Records this import step for IdSource through AggiornaSynchro.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Contabilità - Elenco origine Records", "")

        Ssql = ""
        ' Same pattern as the linked table: inserts only the PartitaDoppiaUsers rows whose
        ' NumeroTransazione and IDSede pair is missing in DbOut.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[PartitaDoppiaUsers] ("
        Ssql = Ssql & vbCrLf & " AccessName,"
        Ssql = Ssql & vbCrLf & " IdSede ,"
        Ssql = Ssql & vbCrLf & " NumeroTransazione ,"
        Ssql = Ssql & vbCrLf & " DataCorr ,"
        Ssql = Ssql & vbCrLf & " Upd"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & " AccessName,"
        Ssql = Ssql & vbCrLf & " IdSede ,"
        Ssql = Ssql & vbCrLf & " NumeroTransazione ,"
        Ssql = Ssql & vbCrLf & " DataCorr ,"
        Ssql = Ssql & vbCrLf & " Upd"
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[PartitaDoppiaUsers]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " NOT Exists ( select NumeroTransazione  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[PartitaDoppiaUsers]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " NumeroTransazione = [" & DbSource & "].[dbo].[PartitaDoppiaUsers].NumeroTransazione"
        Ssql = Ssql & vbCrLf & " and IDSede = [" & DbSource & "].[dbo].[PartitaDoppiaUsers].IDSede"
        Ssql = Ssql & vbCrLf & ")"
        CreaEseguiSpImport(Ssql)
        Exit Sub
' Shows the error and resumes at the next statement, so the remaining steps of the sub still run.
ERR_Rtn:
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Module
