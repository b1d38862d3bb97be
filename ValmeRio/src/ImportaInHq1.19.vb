' Copies rows of the CespitiAmmortamenti, CespitiConservazione and CespitiGareOfferte tables from
' database DbSource into DbOut. Each sub builds one INSERT…SELECT that adds only source rows whose
' ComodoAutoNumberSede is not yet in the target, and passes it to CreaEseguiSpImport. When
' errorImp is True after that call, the rows are copied again one at a time: rrcd0 reads over CnS,
' rrcd1 writes over cn, and a progress bar on ImportaParziale advances. The step is then logged
' with AggiornaSynchro. sSql, errorImp, rrcd0, rrcd1 and CnS live outside these subs, so each sub
' expects the recordsets and CnS closed on entry and closes them again on its normal path.
Imports ADODB
Partial Module ImportaInHq1
    ''' <summary>
    ''' C_Sede limits both the bulk insert and the fallback to rows whose IdSedeLocale equals it.
    ''' </summary>
    Public Sub Import_CespitiAmmortamenti(ByRef DbOut As String, ByRef DbSource As String, ByRef C_Sede As Double)
        ' Any error shows its message. Outside the row-by-row path the run resumes at the next
        ' statement; inside it the open objects are closed and the step is not logged.
        On Error GoTo errori
        Dim incremento As Double
        Dim Progress As Double
        Err.Clear()
        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[CespitiAmmortamenti] ("
        sSql = sSql & vbCrLf & "IdCespite"
        sSql = sSql & vbCrLf & " ,NumeroTransazione"
        sSql = sSql & vbCrLf & " ,IdSede"
        sSql = sSql & vbCrLf & " ,DataInizio"
        sSql = sSql & vbCrLf & " ,DataFine"
        sSql = sSql & vbCrLf & " ,IdProgetto"
        sSql = sSql & vbCrLf & " ,IDConto"
        sSql = sSql & vbCrLf & " ,IDCondizioni"
        sSql = sSql & vbCrLf & " ,Descrizione"
        sSql = sSql & vbCrLf & " ,IdValuta"
        sSql = sSql & vbCrLf & " ,Importo"
        sSql = sSql & vbCrLf & " ,Euro"
        sSql = sSql & vbCrLf & " ,IDCQuota"
        sSql = sSql & vbCrLf & " ,DataTransazione"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "IdCespite"
        sSql = sSql & vbCrLf & " ,NumeroTransazione"
        sSql = sSql & vbCrLf & " ,IdSede"
        sSql = sSql & vbCrLf & " ,DataInizio"
        sSql = sSql & vbCrLf & " ,DataFine"
        sSql = sSql & vbCrLf & " ,IdProgetto"
        sSql = sSql & vbCrLf & " ,IDConto"
        sSql = sSql & vbCrLf & " ,IDCondizioni"
        sSql = sSql & vbCrLf & " ,Descrizione"
        sSql = sSql & vbCrLf & " ,IdValuta"
        sSql = sSql & vbCrLf & " ,Importo"
        sSql = sSql & vbCrLf & " ,Euro"
        sSql = sSql & vbCrLf & " ,IDCQuota"
        sSql = sSql & vbCrLf & " ,DataTransazione"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[CespitiAmmortamenti]"
        sSql = sSql & vbCrLf & " where "
        ' The Double is appended as text, so C_Sede = 3 yields "IdSedeLocale =3".
        sSql = sSql & vbCrLf & " IdSedeLocale =" & C_Sede
        sSql = sSql & vbCrLf & " and "
        ' This filter makes a rerun add nothing already copied. For example, a source row with
        ' ComodoAutoNumberSede 57 is skipped when DbOut already holds a row with 57, and existing
        ' target rows are never changed.
        sSql = sSql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[CespitiAmmortamenti]"
        sSql = sSql & vbCrLf & " where "
        ' The outer table has no alias, so the subquery names it by its full three-part name to
        ' compare against the current source row.
        sSql = sSql & vbCrLf & " ComodoAutoNumberSede = [" & DbSource & "].[dbo].[CespitiAmmortamenti].ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & ")"
        ' The code reads errorImp only after this call, and that value alone decides whether the
        ' row-by-row fallback runs.
        CreaEseguiSpImport(sSql)
        If errorImp = True Then
            ' The fallback queries use unqualified table names. Rows are therefore read from the
            ' database CnS opens and written to the one cn points at; DbSource and DbOut are not
            ' used here.
            CnS.Open(Variabili.StringaSynchro)
            sSql = "select * from CespitiAmmortamenti"
            sSql = sSql & vbCrLf & " where IdSedeLocale =" & C_Sede
            ' A keyset cursor gives a usable RecordCount, which the progress arithmetic below
            ' divides by.
            rrcd0.Open(sSql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd0.EOF = False Then
                ImportaParziale.Comunica.Text = "CespitiAmmortamenti"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                ' The cursor goes to the end so RecordCount is filled in, then back to the first
                ' row before the loop starts.
                rrcd0.MoveLast()
                ' For example, Maximum 100 with 8 rows gives 12.5 per row; after the eighth row
                ' Progress is exactly 100.
                incremento = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount 'determina l'incremento
                Progress = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = Progress
            End If
            ' On an empty result incremento stays 0 and the loop body never runs; only the log
            ' entry is written.
            Do While rrcd0.EOF = False
                sSql = "select * from "
                sSql = sSql & vbCrLf & " CespitiAmmortamenti"
                sSql = sSql & vbCrLf & " where "
                ' Each source row triggers its own lookup in the target by its key value.
                sSql = sSql & vbCrLf & " ComodoAutoNumberSede = " & rrcd0!ComodoAutoNumberSede
                rrcd1.Open(sSql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' This is an upsert: with no match a new row is added, otherwise the first
                ' matching row is overwritten field by field. That differs from the bulk
                ' statement, which leaves existing rows untouched.
                If rrcd1.EOF = True Then
                    rrcd1.AddNew()
                End If

                rrcd1!IdCespite = rrcd0!IdCespite
                rrcd1!numerotransazione = rrcd0!numerotransazione
                rrcd1!idsede = rrcd0!idsede
                rrcd1!DataInizio = rrcd0!DataInizio
                rrcd1!DataFine = rrcd0!DataFine
                rrcd1!idprogetto = rrcd0!idprogetto
                rrcd1!idconto = rrcd0!idconto
                rrcd1!IDCondizioni = rrcd0!IDCondizioni
                rrcd1!descrizione = rrcd0!descrizione
                rrcd1!IdValuta = rrcd0!IdValuta
                rrcd1!importo = rrcd0!importo
                rrcd1!Euro = rrcd0!Euro
                rrcd1!IDCQuota = rrcd0!IDCQuota
                rrcd1!dataTransazione = rrcd0!dataTransazione
                rrcd1!ComodoAutoNumberSede = rrcd0!ComodoAutoNumberSede
                rrcd1!idsedelocale = rrcd0!idsedelocale
                ' rrcd1 is closed on every pass because the next iteration reopens the same object
                ' with a new query.
                rrcd1.Update()
                rrcd1.Close()
                ' Repeated Double additions can drift past Maximum. For example, 3 rows give
                ' 33.33… each, and the sum may come out slightly above 100. Restarting from 0
                ' keeps the assigned Value within the bar's range.
                If Progress + incremento > ImportaParziale.ProgressBar1.Maximum Then
                    Progress = 0
                End If
                Progress = Progress + incremento
                ImportaParziale.ProgressBar1.Value = Progress
                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If
        ' This is reached after either a successful bulk insert or a completed fallback, and the
        ' message names the target database.
        Call AggiornaSynchro(Identificasede.Id_SedeGlobale, "Import in " & DbOut & " Cespiti - Ammortamenti", "")
        Exit Sub
errori:
        MsgBox(Err.Description)
        If errorImp = True Then
            If rrcd1.State <> ObjectStateEnum.adStateClosed Then
                ' ADO will not close a recordset while an edit or AddNew is pending, so the
                ' half-filled row is discarded first.
                If rrcd1.EditMode <> EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()
            End If
            If rrcd0.State <> ObjectStateEnum.adStateClosed Then rrcd0.Close()
            If CnS.State <> ObjectStateEnum.adStateClosed Then CnS.Close()
            Exit Sub
        End If
        Resume Next
    End Sub
    Public Sub Import_CespitiConservazione(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo errori
        Dim incremento As Double
        Dim Progress As Double
        Err.Clear()
        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[CespitiConservazione] ("
        sSql = sSql & vbCrLf & "ID"
        sSql = sSql & vbCrLf & " ,Descrizione"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "ID"
        sSql = sSql & vbCrLf & " ,Descrizione"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[CespitiConservazione]"
        ' No IdSedeLocale filter is applied, because this sub takes no sede: every source row
        ' missing from the target is copied.
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[CespitiConservazione]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " ComodoAutoNumberSede = [" & DbSource & "].[dbo].[CespitiConservazione].ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & ")"
        CreaEseguiSpImport(sSql)
        If errorImp = True Then
            CnS.Open(Variabili.StringaSynchro)
            ' As in the bulk statement, the fallback reads every row, whatever its IdSedeLocale.
            sSql = "select * from CespitiConservazione"
            rrcd0.Open(sSql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd0.EOF = False Then
                ImportaParziale.Comunica.Text = "CespitiConservazione"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                incremento = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount 'determina l'incremento
                Progress = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = Progress
            End If
            ' If the Open above failed and the handler resumed, the closed rrcd0 ends the loop
            ' here before EOF is read.
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso rrcd0.EOF = False
                sSql = "select * from "
                sSql = sSql & vbCrLf & " CespitiConservazione"
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " ComodoAutoNumberSede = " & rrcd0!ComodoAutoNumberSede
                rrcd1.Open(sSql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF = True Then
                    rrcd1.AddNew()
                End If

                ' ID is copied as a value rather than generated, matching the column list of the
                ' bulk insert.
                rrcd1!id = rrcd0!id

                rrcd1!descrizione = rrcd0!descrizione

                rrcd1!ComodoAutoNumberSede = rrcd0!ComodoAutoNumberSede
                rrcd1!idsedelocale = rrcd0!idsedelocale
                rrcd1.Update()
                rrcd1.Close()
                ' Same range guard as in the Ammortamenti loop.
                If Progress + incremento > ImportaParziale.ProgressBar1.Maximum Then
                    Progress = 0
                End If
                Progress = Progress + incremento
                ImportaParziale.ProgressBar1.Value = Progress
                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If
        Call AggiornaSynchro(Identificasede.Id_SedeGlobale, "Import in " & DbOut & " Cespiti Tabella di Base Stato di Conservazione", "")
        Exit Sub
errori:
        ' Unlike Import_CespitiAmmortamenti, this handler has no separate cleanup for the
        ' fallback. A failure on one row resumes at the next statement, so the loop continues and
        ' the step is still logged.
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' This follows the same two-path scheme as Import_CespitiAmmortamenti, filtered by C_Sede on
    ''' IdSedeLocale.
    ''' </summary>
    Public Sub Import_CespitiGareOfferte(ByRef DbOut As String, ByRef DbSource As String, ByRef C_Sede As Double)
        On Error GoTo errori
        Dim incremento As Double
        Dim Progress As Double
        Err.Clear()
        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[CespitiGareOfferte] ("
        sSql = sSql & vbCrLf & "IdCespite"
        sSql = sSql & vbCrLf & " ,IdTipoOfferta"
        sSql = sSql & vbCrLf & " ,DataAvvio"
        sSql = sSql & vbCrLf & " ,Chiusa"
        sSql = sSql & vbCrLf & " ,DataFine"
        sSql = sSql & vbCrLf & " ,Description"
        sSql = sSql & vbCrLf & " ,IdValuta"
        sSql = sSql & vbCrLf & " ,Importo"
        sSql = sSql & vbCrLf & " ,Euro"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "IdCespite"
        sSql = sSql & vbCrLf & " ,IdTipoOfferta"
        sSql = sSql & vbCrLf & " ,DataAvvio"
        sSql = sSql & vbCrLf & " ,Chiusa"
        sSql = sSql & vbCrLf & " ,DataFine"
        sSql = sSql & vbCrLf & " ,Description"
        sSql = sSql & vbCrLf & " ,IdValuta"
        sSql = sSql & vbCrLf & " ,Importo"
        sSql = sSql & vbCrLf & " ,Euro"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[CespitiGareOfferte]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IdSedeLocale =" & C_Sede
        sSql = sSql & vbCrLf & " and "
        sSql = sSql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[CespitiGareOfferte]"
        sSql = sSql & vbCrLf & " where "
        ' The correlated key check keeps reruns from duplicating offers already present in DbOut.
        sSql = sSql & vbCrLf & " ComodoAutoNumberSede = [" & DbSource & "].[dbo].[CespitiGareOfferte].ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & ")"
        CreaEseguiSpImport(sSql)
        If errorImp = True Then
            CnS.Open(Variabili.StringaSynchro)
            sSql = "select * from CespitiGareOfferte"
            sSql = sSql & vbCrLf & " where IdSedeLocale =" & C_Sede
            rrcd0.Open(sSql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd0.EOF = False Then
                ImportaParziale.Comunica.Text = "CespitiGareOfferte"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                incremento = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount 'determina l'incremento
                Progress = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = Progress
            End If
            ' Unlike the Conservazione loop, this one tests only EOF and has no State check.
            Do While rrcd0.EOF = False
                sSql = "select * from "
                sSql = sSql & vbCrLf & " CespitiGareOfferte"
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " ComodoAutoNumberSede = " & rrcd0!ComodoAutoNumberSede
                rrcd1.Open(sSql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' If a matching target row exists it is overwritten, so values changed at the
                ' source reach the target only through this fallback.
                If rrcd1.EOF = True Then
                    rrcd1.AddNew()
                End If

                rrcd1!IdCespite = rrcd0!IdCespite
                rrcd1!IdTipoOfferta = rrcd0!IdTipoOfferta
                rrcd1!DataAvvio = rrcd0!DataAvvio
                rrcd1!Chiusa = rrcd0!Chiusa
                rrcd1!DataFine = rrcd0!DataFine
                rrcd1!Description = rrcd0!Description
                rrcd1!IdValuta = rrcd0!IdValuta
                rrcd1!importo = rrcd0!importo
                rrcd1!Euro = rrcd0!Euro
                rrcd1!ComodoAutoNumberSede = rrcd0!ComodoAutoNumberSede
                rrcd1!idsedelocale = rrcd0!idsedelocale
                rrcd1.Update()
                rrcd1.Close()
                If Progress + incremento > ImportaParziale.ProgressBar1.Maximum Then
                    Progress = 0
                End If
                Progress = Progress + incremento
                ImportaParziale.ProgressBar1.Value = Progress
                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If
        Call AggiornaSynchro(Identificasede.Id_SedeGlobale, "Import in " & DbOut & " Cespiti - Offerte Gare", "")
        Exit Sub
errori:
        ' Errors in either path show their message and resume at the next statement, so
        ' AggiornaSynchro still runs.
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Module
