' Copies three tables from the DbSource database into DbOut. Each routine sends one INSERT ...
' SELECT to CreaEseguiSpImport, and the statement skips rows already present in the target. If the
' module-level errorImp flag is set after that call, the routine copies again row by row: it reads
' the source through CnS opened on StringaSynchro, writes through cn, and moves the
' ImportaParziale progress bar once per row. All routines share module state: sSql, the recordsets
' rrcd0 and rrcd1, both connections, and the office settings Id_SedeGlobale, Id_sede and
' Is_Coordinamento. Each routine ends by logging a line through AggiornaSynchro. The
' PercipientiIrpef copy only accepts rows whose PercipientiTesta header is already in DbOut.
Imports ADODB

Partial Module ImportaInHq1

    ''' <summary>
    ''' Copies PartitaDoppiaRipartizioni rows whose four-column key is missing from DbOut. DbOut and
    ''' DbSource are pasted into the SQL as bracketed database names, so each must be a name the
    ''' server can resolve.
    ''' </summary>
    Public Sub Import_PartitaDoppiaRipartizioni(ByRef DbOut As String, ByRef DbSource As String)
        Dim Avanzamento As Double
        Dim ValoreProgress As Double
        ' Any error jumps to errHandler, which shows the message and resumes at the statement
        ' after the one that failed. The routine therefore keeps going and still reaches
        ' AggiornaSynchro.
        On Error GoTo errHandler
        Err.Clear()
        ' sSql is the module-level buffer reused by every query in this file, so it is cleared
        ' before each statement is built.
        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[PartitaDoppiaRipartizioni] ("
        sSql = sSql & vbCrLf & "NumeroTransazione"
        sSql = sSql & vbCrLf & " ,IdSede"
        sSql = sSql & vbCrLf & " ,NumeroTransazioneOrigine"
        sSql = sSql & vbCrLf & " ,IdSedeOrigine"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "NumeroTransazione"
        sSql = sSql & vbCrLf & " ,IdSede"
        sSql = sSql & vbCrLf & " ,NumeroTransazioneOrigine"
        sSql = sSql & vbCrLf & " ,IdSedeOrigine"

        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[PartitaDoppiaRipartizioni]"
        sSql = sSql & vbCrLf & " where "
        ' All four columns are compared together, so a source row is skipped only when one target
        ' row matches on NumeroTransazione, IdSede, NumeroTransazioneOrigine and IdSedeOrigine.
        ' Running the import again adds nothing for rows already copied.
        sSql = sSql & vbCrLf & " NOT Exists ( select NumeroTransazione  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[PartitaDoppiaRipartizioni]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " NumeroTransazione = [" & DbSource & "].[dbo].[PartitaDoppiaRipartizioni].NumeroTransazione"
        sSql = sSql & vbCrLf & " and IdSede = [" & DbSource & "].[dbo].[PartitaDoppiaRipartizioni].IdSede"
        sSql = sSql & vbCrLf & " and NumeroTransazioneOrigine = [" & DbSource & "].[dbo].[PartitaDoppiaRipartizioni].NumeroTransazioneOrigine"
        sSql = sSql & vbCrLf & " and IdSedeOrigine = [" & DbSource & "].[dbo].[PartitaDoppiaRipartizioni].IdSedeOrigine"
        sSql = sSql & vbCrLf & ")"


        ' After this call the code reads only errorImp to decide whether to repeat the copy row by
        ' row.
        CreaEseguiSpImport(sSql)

        If errorImp Then

            CnS.Open(StringaSynchro)
            sSql = "select * from PartitaDoppiaRipartizioni"

            ' Unlike the bulk insert, the fallback reads only rows with idSede above 1.
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " idSede > " & 1
            rrcd0.Open(sSql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' The count and step are computed only when rows exist, so MoveLast and the division
            ' never run on an empty recordset. Moving to the end gives a complete RecordCount, and
            ' MoveFirst then rewinds for the loop.
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "PartitaDoppiaRipartizioni"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                ' Example: a Maximum of 100 and 8 rows give a step of 12.5, and the eighth row
                ' lands exactly on 100.
                Avanzamento = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                ValoreProgress = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = ValoreProgress
            End If
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
                sSql = "select * from "
                sSql = sSql & vbCrLf & " PartitaDoppiaRipartizioni"
                sSql = sSql & vbCrLf & " where "
                ' The four key values are appended without quotes, so this lookup relies on them
                ' being numeric. It opens only the target row with the same full key.
                sSql = sSql & vbCrLf & " NumeroTransazione = " & rrcd0.Fields("numerotransazione").Value
                sSql = sSql & vbCrLf & " and IdSede = " & rrcd0.Fields("idsede").Value
                sSql = sSql & vbCrLf & " and NumeroTransazioneOrigine = " & rrcd0.Fields("NumeroTransazioneOrigine").Value
                sSql = sSql & vbCrLf & " and IdSedeOrigine = " & rrcd0.Fields("IdSedeOrigine").Value
                rrcd1.Open(sSql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' An empty result means the key is absent, so a new row is added. Otherwise the
                ' found row is overwritten with the source values.
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If
                rrcd1.Fields("numerotransazione").Value = rrcd0.Fields("numerotransazione").Value
                rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value
                rrcd1.Fields("NumeroTransazioneOrigine").Value = rrcd0.Fields("NumeroTransazioneOrigine").Value
                rrcd1.Fields("IdSedeOrigine").Value = rrcd0.Fields("IdSedeOrigine").Value
                rrcd1.Update()
                ' If Update raised an error and the handler resumed here, the record can still be
                ' in edit mode. CancelUpdate drops the pending change so Close is not left with an
                ' unsaved edit.
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()
                ' When adding another step would overshoot Maximum, the running value restarts
                ' from 0 first. The value written to the bar therefore stays within range even if
                ' the total drifts upward.
                If ValoreProgress + Avanzamento > ImportaParziale.ProgressBar1.Maximum Then
                    ValoreProgress = 0
                End If
                ValoreProgress = ValoreProgress + Avanzamento
                ImportaParziale.ProgressBar1.Value = ValoreProgress

                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If
        ' The log line is written whichever path ran, and it is keyed on Id_SedeGlobale.
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Contabilità - Ripartizioni ai Progetti", "")


        Exit Sub
errHandler:
        MsgBox(Err.Description)
        Resume Next
    End Sub


    ''' <summary>
    ''' Copies PercipientiDettaglio rows that are new by ComodoAutoNumberSede. The office filter
    ''' depends on Id_SedeGlobale and on coordination mode.
    ''' </summary>
    Public Sub Import_PercipientiDettaglio(ByRef DbOut As String, ByRef DbSource As String)
        Dim Avanzamento As Double
        Dim ValoreProgress As Double
        On Error GoTo errHandler
        Err.Clear()
        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[PercipientiDettaglio] ("
        sSql = sSql & vbCrLf & "IdPercipienti"
        sSql = sSql & vbCrLf & " ,IdProgetto"
        sSql = sSql & vbCrLf & " ,IDConto"
        sSql = sSql & vbCrLf & " ,PercentualeProgetto"
        sSql = sSql & vbCrLf & " ,ImportoDepositi"
        sSql = sSql & vbCrLf & " ,ImportoPrelievi"
        sSql = sSql & vbCrLf & " ,EuroDepositi"
        sSql = sSql & vbCrLf & " ,EuroPrelievi"
        sSql = sSql & vbCrLf & " ,AliquotaIrpef"
        sSql = sSql & vbCrLf & " ,ImpIva"
        sSql = sSql & vbCrLf & " ,Description"
        sSql = sSql & vbCrLf & " ,Ref_Nr"
        sSql = sSql & vbCrLf & " ,DataReport"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " ,IDConto1"
        sSql = sSql & vbCrLf & " ,IdProgettoAdmin"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "IdPercipienti"
        sSql = sSql & vbCrLf & " ,IdProgetto"
        sSql = sSql & vbCrLf & " ,IDConto"
        sSql = sSql & vbCrLf & " ,PercentualeProgetto"
        sSql = sSql & vbCrLf & " ,ImportoDepositi"
        sSql = sSql & vbCrLf & " ,ImportoPrelievi"
        sSql = sSql & vbCrLf & " ,EuroDepositi"
        sSql = sSql & vbCrLf & " ,EuroPrelievi"
        sSql = sSql & vbCrLf & " ,AliquotaIrpef"
        sSql = sSql & vbCrLf & " ,ImpIva"
        sSql = sSql & vbCrLf & " ,Description"
        sSql = sSql & vbCrLf & " ,Ref_Nr"
        sSql = sSql & vbCrLf & " ,DataReport"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " ,IDConto1"
        sSql = sSql & vbCrLf & " ,IdProgettoAdmin"
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[PercipientiDettaglio]"
        sSql = sSql & vbCrLf & " where "
        ' Each optional filter ends with "and", so the NOT EXISTS below closes the WHERE clause.
        ' When both conditions hold, both fragments are chained.
        If Id_SedeGlobale = 1 Then
            sSql = sSql & vbCrLf & " idsedelocale > 1 "
            sSql = sSql & vbCrLf & " and "
        End If
        ' Example: with Is_Coordinamento true, Id_sede 5 and Id_SedeGlobale 3, the clause becomes
        ' "idsedelocale > 1 and not idsedelocale = 3 and NOT Exists(...)". This leaves out offices
        ' 1 and 3.
        If Is_Coordinamento And Not (Id_SedeGlobale = Id_sede) Then
            sSql = sSql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            sSql = sSql & vbCrLf & " and "
        End If

        ' Only ComodoAutoNumberSede is compared, so a source row whose value already exists in
        ' DbOut is skipped even if its other columns differ.
        sSql = sSql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[PercipientiDettaglio]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " ComodoAutoNumberSede = [" & DbSource & "].[dbo].[PercipientiDettaglio].ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & ")"


        CreaEseguiSpImport(sSql)

        If errorImp Then

            CnS.Open(StringaSynchro)
            sSql = "select * from PercipientiDettaglio"
            ' Here only the first condition writes the WHERE keyword. With neither condition, the
            ' fallback reads every row of the table.
            If Id_SedeGlobale = 1 Then
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " idsedelocale > 1 "

            End If
            If Is_Coordinamento And Not (Id_SedeGlobale = Id_sede) Then
                ' The connector is chosen by the same Id_SedeGlobale = 1 test that decided whether
                ' WHERE was already written. This keeps the SQL valid in all four combinations of
                ' the two conditions.
                sSql = sSql & vbCrLf & If(Id_SedeGlobale = 1, " and", " where") & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            End If

            rrcd0.Open(sSql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "PercipientiDettaglio"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                Avanzamento = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                ValoreProgress = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = ValoreProgress
            End If
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
                sSql = "select * from "
                sSql = sSql & vbCrLf & " PercipientiDettaglio"
                sSql = sSql & vbCrLf & " where "
                ' The target row is found by ComodoAutoNumberSede, the same key the bulk insert
                ' deduplicates on. An existing row then gets all seventeen columns rewritten.
                sSql = sSql & vbCrLf & " ComodoAutoNumberSede = " & rrcd0.Fields("ComodoAutoNumberSede").Value

                rrcd1.Open(sSql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If
                rrcd1.Fields("IdPercipienti").Value = rrcd0.Fields("IdPercipienti").Value
                rrcd1.Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
                rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                rrcd1.Fields("percentualeprogetto").Value = rrcd0.Fields("percentualeprogetto").Value
                rrcd1.Fields("importodepositi").Value = rrcd0.Fields("importodepositi").Value
                rrcd1.Fields("importoprelievi").Value = rrcd0.Fields("importoprelievi").Value
                rrcd1.Fields("eurodepositi").Value = rrcd0.Fields("eurodepositi").Value
                rrcd1.Fields("europrelievi").Value = rrcd0.Fields("europrelievi").Value
                rrcd1.Fields("AliquotaIrpef").Value = rrcd0.Fields("AliquotaIrpef").Value
                rrcd1.Fields("ImpIva").Value = rrcd0.Fields("ImpIva").Value
                rrcd1.Fields("Description").Value = rrcd0.Fields("Description").Value
                rrcd1.Fields("ref_nr").Value = rrcd0.Fields("ref_nr").Value
                rrcd1.Fields("datareport").Value = rrcd0.Fields("datareport").Value
                rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
                rrcd1.Fields("idconto1").Value = rrcd0.Fields("idconto1").Value
                rrcd1.Fields("IdProgettoAdmin").Value = rrcd0.Fields("IdProgettoAdmin").Value
                rrcd1.Update()
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()
                If ValoreProgress + Avanzamento > ImportaParziale.ProgressBar1.Maximum Then
                    ValoreProgress = 0
                End If
                ValoreProgress = ValoreProgress + Avanzamento
                ImportaParziale.ProgressBar1.Value = ValoreProgress

                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Percipienti - Dettagli", "")

        Exit Sub
errHandler:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Copies PercipientiIrpef rows keyed on ComodoAutoNumberSede. It uses the same office filters
    ''' as PercipientiDettaglio, plus a check against the header table in DbOut.
    ''' </summary>
    Public Sub Import_PercipientiIrpef(ByRef DbOut As String, ByRef DbSource As String)
        Dim Avanzamento As Double
        Dim ValoreProgress As Double
        On Error GoTo errHandler
        Err.Clear()
        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[PercipientiIrpef] ("
        sSql = sSql & vbCrLf & "idPercipienti"
        sSql = sSql & vbCrLf & " ,idConto"
        sSql = sSql & vbCrLf & " ,ImportoDare"
        sSql = sSql & vbCrLf & " ,ImportoAvere"
        sSql = sSql & vbCrLf & " ,NumeroTransazione"
        sSql = sSql & vbCrLf & " ,idSede"
        sSql = sSql & vbCrLf & " ,ComodoautonumberSede"
        sSql = sSql & vbCrLf & " ,IdSedeLocale"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "idPercipienti"
        sSql = sSql & vbCrLf & " ,idConto"
        sSql = sSql & vbCrLf & " ,ImportoDare"
        sSql = sSql & vbCrLf & " ,ImportoAvere"
        sSql = sSql & vbCrLf & " ,NumeroTransazione"
        sSql = sSql & vbCrLf & " ,idSede"
        sSql = sSql & vbCrLf & " ,ComodoautonumberSede"
        sSql = sSql & vbCrLf & " ,IdSedeLocale"
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[PercipientiIrpef]"
        sSql = sSql & vbCrLf & " where "
        If Id_SedeGlobale = 1 Then
            sSql = sSql & vbCrLf & " idsedelocale > 1 "
            sSql = sSql & vbCrLf & " and "
        End If
        If Is_Coordinamento And Not (Id_SedeGlobale = Id_sede) Then
            sSql = sSql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            sSql = sSql & vbCrLf & " and "
        End If

        sSql = sSql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[PercipientiIrpef]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " ComodoAutoNumberSede = [" & DbSource & "].[dbo].[PercipientiIrpef].ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & ")"
        ' The second EXISTS lets a row through only when DbOut's PercipientiTesta already holds
        ' its ComodoAutoNumberSede, so the header import has to run first. A row without a header
        ' is left out now and can be inserted by a later run once the header exists.
        sSql = sSql & vbCrLf & " and "
        sSql = sSql & vbCrLf & " Exists ( select ComodoAutoNumberSede  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[PercipientiTesta]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " ComodoAutoNumberSede = [" & DbSource & "].[dbo].[PercipientiIrpef].ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & ")"

        CreaEseguiSpImport(sSql)

        If errorImp Then

            CnS.Open(StringaSynchro)
            ' This query has no header check, so in the fallback path rows are written whether or
            ' not DbOut has a matching PercipientiTesta row.
            sSql = "select * from PercipientiIrpef"
            If Id_SedeGlobale = 1 Then
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " idsedelocale > 1 "
            End If

            If Is_Coordinamento And Not (Id_SedeGlobale = Id_sede) Then
                sSql = sSql & vbCrLf & If(Id_SedeGlobale = 1, " and", " where") & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            End If
            rrcd0.Open(sSql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "PercipientiIrpef"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                Avanzamento = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                ValoreProgress = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = ValoreProgress
            End If
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF

                sSql = "select * from "
                sSql = sSql & vbCrLf & " PercipientiIrpef"
                sSql = sSql & vbCrLf & " where "
                ' The match is on ComodoAutoNumberSede, as in the bulk insert. Eight columns are
                ' then copied onto either the found row or a newly added one.
                sSql = sSql & vbCrLf & " ComodoAutoNumberSede = " & rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Open(sSql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If
                rrcd1.Fields("IdPercipienti").Value = rrcd0.Fields("IdPercipienti").Value
                rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                rrcd1.Fields("ImportoDare").Value = rrcd0.Fields("ImportoDare").Value
                rrcd1.Fields("ImportoAvere").Value = rrcd0.Fields("ImportoAvere").Value
                rrcd1.Fields("numerotransazione").Value = rrcd0.Fields("numerotransazione").Value
                rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value
                rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
                rrcd1.Update()
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()
                If ValoreProgress + Avanzamento > ImportaParziale.ProgressBar1.Maximum Then
                    ValoreProgress = 0
                End If
                ValoreProgress = ValoreProgress + Avanzamento
                ImportaParziale.ProgressBar1.Value = ValoreProgress

                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If
        ' As in the other two routines, this logs once after either path has finished.
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Percipienti - Tasse", "")
        Exit Sub
errHandler:
        MsgBox(Err.Description)
        ' Resuming at the next statement means a failure inside the row loop does not stop the
        ' routine from reaching the closing calls and the log line.
        Resume Next
    End Sub

End Module
