' Copies payment rows and budget-area tables from a source database into a target, in two passes
' per table. Each routine first builds an INSERT ... SELECT as text and hands it to
' CreaEseguiSpImport; that statement adds only the source rows whose key is not yet in the target.
' It then opens CnS on StringaSynchro, walks the rows found there and upserts each one by key into
' the cn connection, moving the ImportaParziale progress bar as it goes. The routines all use
' Ssql, rrcd0, rrcd1 and CnS, none of which is declared locally, so they must run one at a time.
' AggiornaSynchro records each import, at a different point in each routine.
Partial Module ImportaInHq1


    ''' <summary>
    ''' Imports the payments of sede C_Sede. The INSERT adds source payments whose purchase already
    ''' exists in the target and whose ComodoAutoNumberSede is not there yet. The row pass then
    ''' re-reads the same date window through CnS and overwrites or adds each row in cn, keyed by
    ''' ComodoAutoNumberSede. The ByRef parameters are never reassigned here.
    ''' </summary>
    Public Sub Import_AcquistiPagamenti(ByRef DbOut As String, ByRef DbSource As String, ByRef C_Sede As Double)
        ' Holds the cutoff date from LaDataDefSedeSynchro for this sede. It is read once and
        ' reused by both date filters, so the INSERT and the row pass select the same window.
        Dim tmpData As Date
        ' Any error shows its message. Before the per-row pass execution resumes at the next
        ' statement. An error in the per-row pass closes the recordsets and leaves without
        ' updating the synchro log.
        On Error GoTo errori1

        ' Clears any error left by an earlier call, so the handler reacts only to errors raised in
        ' this routine.
        Err.Clear()

        ' Ssql is rebuilt from empty, and every fragment starts with vbCrLf so the pieces never
        ' run together.
        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[AcquistiPagamenti] ("
        Ssql = Ssql & vbCrLf & "IdAcquisto"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,idValuta"
        Ssql = Ssql & vbCrLf & " ,ImportoPrelievi"
        Ssql = Ssql & vbCrLf & " ,EuroPrelievi"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,Ref_Nr"
        Ssql = Ssql & vbCrLf & " ,Datapagamento"
        Ssql = Ssql & vbCrLf & " ,DataReport"
        Ssql = Ssql & vbCrLf & " ,numerotransazione"
        Ssql = Ssql & vbCrLf & " ,idsede"
        Ssql = Ssql & vbCrLf & " ,idprogettorendiconto"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,IdSedeAmm"
        Ssql = Ssql & vbCrLf & " )"

        Ssql = Ssql & vbCrLf & " SELECT "

        Ssql = Ssql & vbCrLf & "IdAcquisto"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,idValuta"
        Ssql = Ssql & vbCrLf & " ,ImportoPrelievi"
        Ssql = Ssql & vbCrLf & " ,EuroPrelievi"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,Ref_Nr"
        Ssql = Ssql & vbCrLf & " ,Datapagamento"
        Ssql = Ssql & vbCrLf & " ,DataReport"
        Ssql = Ssql & vbCrLf & " ,numerotransazione"
        Ssql = Ssql & vbCrLf & " ,idsede"
        Ssql = Ssql & vbCrLf & " ,idprogettorendiconto"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,IdSedeAmm"

        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[AcquistiPagamenti]"

        Ssql = Ssql & vbCrLf & " where "

        ' Only payments whose IdAcquisto already exists in the target Acquisti table are copied,
        ' so purchases must be imported before their payments.
        Ssql = Ssql & vbCrLf & " Exists ( select IdAcquisto  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[Acquisti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IdAcquisto = [" & DbSource & "].[dbo].[AcquistiPagamenti].IdAcquisto"
        Ssql = Ssql & vbCrLf & ")"
        Ssql = Ssql & vbCrLf & " and "

        ' ComodoAutoNumberSede is the duplicate key: a source row is skipped when a target row
        ' already carries the same value, so running the import again adds nothing twice.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[AcquistiPagamenti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " ComodoAutoNumberSede = [" & DbSource & "].[dbo].[AcquistiPagamenti].ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & ")"

        Ssql = Ssql & vbCrLf & " and "
        tmpData = LaDataDefSedeSynchro(C_Sede)
        ' Date window: with Id_SedeGlobale 1, every sede takes payments after tmpData. Otherwise
        ' sede 1 takes those after F_DataBilancio, the sede returned by F_Coordinamento takes
        ' those from F_DataEsercizio through tmpData with both ends included, and any other sede
        ' takes those after tmpData.
        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " DataPagamento  > " & StringaData(tmpData)
        Else
            If C_Sede = 1 Then
                Ssql = Ssql & vbCrLf & " DataPagamento  > " & StringaData(F_DataBilancio)
            Else
                If C_Sede = F_Coordinamento(Id_SedeGlobale) Then
                    Ssql = Ssql & vbCrLf & " DataPagamento  between " & StringaData(F_DataEsercizio)
                    Ssql = Ssql & vbCrLf & " and " & StringaData(tmpData)
                Else
                    Ssql = Ssql & vbCrLf & " DataPagamento  > " & StringaData(tmpData)
                End If
            End If
        End If

        Ssql = Ssql & vbCrLf & " and "
        ' C_Sede is a Double joined in as text, so an integral value such as 3 gives idsedelocale
        ' = 3.
        Ssql = Ssql & vbCrLf & " idsedelocale = " & C_Sede

        ' Runs the set-based insert; the row pass below follows whether or not any rows were
        ' added.
        CreaEseguiSpImport(Ssql)

        CnS.Open(StringaSynchro)


        ' The second pass reads through CnS with the same date and sede filter as the INSERT but
        ' without the two EXISTS tests, so rows already present in the target are revisited and
        ' overwritten.
        Ssql = "select * from AcquistiPagamenti"
        Ssql = Ssql & vbCrLf & " where "
        ' Mirrors the branch used for the INSERT; the two must stay in step or the passes cover
        ' different windows.
        If Identificasede.Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " DataPagamento  > " & StringaData(tmpData)
        Else
            If C_Sede = 1 Then
                Ssql = Ssql & vbCrLf & " DataPagamento  > " & StringaData(F_DataBilancio)
            Else
                If C_Sede = F_Coordinamento(Id_SedeGlobale) Then
                    Ssql = Ssql & vbCrLf & " DataPagamento  between " & StringaData(F_DataEsercizio)
                    Ssql = Ssql & vbCrLf & " and " & StringaData(tmpData)
                Else
                    Ssql = Ssql & vbCrLf & " DataPagamento  > " & StringaData(tmpData)
                End If
            End If
        End If

        Ssql = Ssql & vbCrLf & " and "
        Ssql = Ssql & vbCrLf & " idsedelocale = " & C_Sede

        ' A keyset cursor gives a usable RecordCount after MoveLast, which sizes the progress
        ' steps.
        rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        Dim k As Double
        Dim i As Double

        ' With Maximum 100 and 40 rows, i is 2.5 per row. MoveLast fills the count and MoveFirst
        ' returns to the start. On an empty set the bar is left untouched and the loop body never
        ' runs.
        If Not rrcd0.EOF Then
            ImportaParziale.Comunica.Text = "AcquistiPagamenti"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            rrcd0.MoveLast()
            i = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            k = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = k
        End If

        ' Testing State stops the loop when rrcd0 failed to open, because that error leaves rrcd0
        ' closed and the handler then resumes at the next statement.
        Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
            Ssql = "select * from "
            Ssql = Ssql & vbCrLf & " AcquistiPagamenti"
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " comodoautonumbersede = " & rrcd0!ComodoAutoNumberSede
            ' Looks the row up in cn by ComodoAutoNumberSede. A match is overwritten in place;
            ' with no match, AddNew starts a new row that Update then writes.
            rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd1.EOF Then
                rrcd1.AddNew()
            End If
            rrcd1!IdAcquisto = rrcd0!IdAcquisto
            rrcd1!idconto = rrcd0!idconto
            rrcd1!IdValuta = rrcd0!IdValuta
            rrcd1!ImportoPrelievi = rrcd0!ImportoPrelievi
            rrcd1!EuroPrelievi = rrcd0!EuroPrelievi
            rrcd1!Description = rrcd0!Description
            rrcd1!Ref_Nr = rrcd0!Ref_Nr
            rrcd1!Datapagamento = rrcd0!Datapagamento
            rrcd1!DataReport = rrcd0!DataReport
            rrcd1!NumeroTransazione = rrcd0!NumeroTransazione
            rrcd1!idsede = rrcd0!idsede
            rrcd1!idprogettorendiconto = rrcd0!idprogettorendiconto
            rrcd1!ComodoAutoNumberSede = rrcd0!ComodoAutoNumberSede
            rrcd1!idsedelocale = rrcd0!idsedelocale
            rrcd1!IdSedeAmm = rrcd0!IdSedeAmm
            rrcd1.Update()
            ' rrcd1 is closed on every row so it can be reopened with the next key's query.
            rrcd1.Close()


            ' Wraps the bar by resetting k before it would pass Maximum. With i at 2.5 and Maximum
            ' at 100, the 40th row brings k from 97.5 to exactly 100, so a full run never resets.
            ' Value receives k converted to a whole number.
            If k + i > ImportaParziale.ProgressBar1.Maximum Then
                k = 0
            End If
            k = k + i
            ImportaParziale.ProgressBar1.Value = k

            rrcd0.MoveNext()
        Loop


        rrcd0.Close()

        CnS.Close()

        ' The synchro log is written only on this success path; an error in the row pass leaves
        ' through the handler without logging.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Pagamenti Acquisti", "")
        Exit Sub
errori1:
        MsgBox(Err.Description)
        If rrcd0.State <> ADODB.ObjectStateEnum.adStateClosed Then
            If rrcd1.State <> ADODB.ObjectStateEnum.adStateClosed Then
                ' A pending AddNew or edit is cancelled before closing, so the half-filled row is
                ' not written.
                If Not rrcd1.EOF AndAlso rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then
                    rrcd1.CancelUpdate()
                End If
                rrcd1.Close()
            End If
            rrcd0.Close()
            CnS.Close()
            Exit Sub
        End If
        Resume Next
    End Sub
    ''' <summary>
    ''' Imports AreaBilOng keyed by IdConto. The INSERT adds accounts missing from the target and
    ''' the import is logged at once. Only when Id_SedeGlobale is not 1 does the row pass then
    ''' upsert every row read through CnS, with no date or sede filter.
    ''' </summary>
    Public Sub Import_AreaBilOng(ByRef DbOut As String, ByRef DbSource As String)

        ' Every error shows its message and resumes at the next statement, so a failure anywhere,
        ' even inside the row pass, does not stop the routine.
        On Error GoTo errori1

        Err.Clear()

        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[AreaBilOng] ("
        Ssql = Ssql & vbCrLf & "IdConto"
        Ssql = Ssql & vbCrLf & " ,IdAreaBil"
        Ssql = Ssql & vbCrLf & " )"

        Ssql = Ssql & vbCrLf & " SELECT "

        Ssql = Ssql & vbCrLf & "IdConto"
        Ssql = Ssql & vbCrLf & " ,IdAreaBil"

        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[AreaBilOng]"

        Ssql = Ssql & vbCrLf & " where "

        ' IdConto alone decides whether a row is present, so a source row whose IdConto is already
        ' in the target is skipped even if its IdAreaBil differs.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select IdConto  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[AreaBilOng]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IdConto = [" & DbSource & "].[dbo].[AreaBilOng].IdConto"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpImport(Ssql)

        AggiornaSynchro(IdSource, "Import in " & DbOut & " Aree Bilanci", "")

        ' With Id_SedeGlobale 1 the INSERT is the whole import, and rows already in the target
        ' keep their values.
        If Id_SedeGlobale = 1 Then
            Exit Sub
        End If

        CnS.Open(StringaSynchro)


        Ssql = "select * from AreaBilOng"


        rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        Dim k As Double
        Dim i As Double

        If Not rrcd0.EOF Then
            ImportaParziale.Comunica.Text = "AreaBilOng"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            rrcd0.MoveLast()
            i = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            k = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = k
        End If

        Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
            Ssql = "select * from "
            Ssql = Ssql & vbCrLf & " AreaBilOng"
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " IdConto = " & rrcd0!idconto
            rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd1.EOF Then
                rrcd1.AddNew()
            End If
            ' IdAreaEts is copied here although the INSERT column list leaves it out, so for new
            ' rows only the row pass fills it.
            rrcd1!IdAreaEts = rrcd0!IdAreaEts
            rrcd1!idconto = rrcd0!idconto
            rrcd1!IdAreaBil = rrcd0!IdAreaBil
            rrcd1.Update()
            rrcd1.Close()
            ' Same wrapping step as in the payments import: k restarts at 0 before it would pass
            ' Maximum.
            If k + i > ImportaParziale.ProgressBar1.Maximum Then
                k = 0
            End If
            k = k + i
            ImportaParziale.ProgressBar1.Value = k

            rrcd0.MoveNext()
        Loop


        rrcd0.Close()

        CnS.Close()

        Exit Sub
errori1:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Follows the same two-pass pattern, keyed by Idprogetto and carrying IdAreaBil, CoFin and
    ''' IdAreaEts. The log is written right after the INSERT, and the row pass runs only when
    ''' Id_SedeGlobale is not 1.
    ''' </summary>
    Public Sub Import_AreaBilProgetti(ByRef DbOut As String, ByRef DbSource As String)

        On Error GoTo errori1

        Err.Clear()

        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[AreaBilProgetti] ("
        Ssql = Ssql & vbCrLf & "Idprogetto"
        Ssql = Ssql & vbCrLf & " ,IdAreaBil"
        Ssql = Ssql & vbCrLf & " ,CoFin"
        Ssql = Ssql & vbCrLf & " ,IdAreaEts "
        Ssql = Ssql & vbCrLf & " )"

        Ssql = Ssql & vbCrLf & " SELECT "

        Ssql = Ssql & vbCrLf & "Idprogetto"
        Ssql = Ssql & vbCrLf & " ,IdAreaBil"
        Ssql = Ssql & vbCrLf & " ,CoFin"
        Ssql = Ssql & vbCrLf & " ,IdAreaEts "

        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[AreaBilProgetti]"

        Ssql = Ssql & vbCrLf & " where "

        ' Idprogetto alone decides whether a row is present, so a project already in the target is
        ' not inserted again even if its other columns differ.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select Idprogetto  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[AreaBilProgetti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Idprogetto = [" & DbSource & "].[dbo].[AreaBilProgetti].Idprogetto"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpImport(Ssql)

        AggiornaSynchro(IdSource, "Import in " & DbOut & " Aree Bilancio dei progetti", "")

        If Id_SedeGlobale = 1 Then
            Exit Sub
        End If

        CnS.Open(StringaSynchro)


        Ssql = "select * from AreaBilProgetti"


        rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        Dim k As Double
        Dim i As Double

        If Not rrcd0.EOF Then
            ImportaParziale.Comunica.Text = "AreaBilProgetti"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            rrcd0.MoveLast()
            i = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            k = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = k
        End If

        Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
            Ssql = "select * from "
            Ssql = Ssql & vbCrLf & " AreaBilProgetti"
            Ssql = Ssql & vbCrLf & " where "
            ' rrcd0!idprogetto is joined in without quotes, so the key must be numeric for this
            ' query to parse.
            Ssql = Ssql & vbCrLf & " Idprogetto = " & rrcd0!idprogetto
            rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd1.EOF Then
                rrcd1.AddNew()
            End If
            rrcd1!idprogetto = rrcd0!idprogetto
            rrcd1!IdAreaBil = rrcd0!IdAreaBil
            rrcd1!IdAreaEts = rrcd0!IdAreaEts
            rrcd1!CoFin = rrcd0!CoFin
            rrcd1.Update()
            rrcd1.Close()
            If k + i > ImportaParziale.ProgressBar1.Maximum Then
                k = 0
            End If
            k = k + i
            ImportaParziale.ProgressBar1.Value = k

            rrcd0.MoveNext()
        Loop


        rrcd0.Close()

        CnS.Close()

        Exit Sub
errori1:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Inserts the IdAreaBil rows missing from the target, then runs the row pass only when
    ''' errorImp is True after CreaEseguiSpImport. The log entry comes last.
    ''' </summary>
    Public Sub Import_AreeBilanci(ByRef DbOut As String, ByRef DbSource As String)

        On Error GoTo errori1

        Err.Clear()

        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[AreeBilanci] ("
        Ssql = Ssql & vbCrLf & "IdAreaBil"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " )"

        Ssql = Ssql & vbCrLf & " SELECT "

        Ssql = Ssql & vbCrLf & "IdAreaBil"
        Ssql = Ssql & vbCrLf & " ,Descrizione"

        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[AreeBilanci]"

        Ssql = Ssql & vbCrLf & " where "

        Ssql = Ssql & vbCrLf & " NOT Exists ( select IdAreaBil  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[AreeBilanci]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IdAreaBil = [" & DbSource & "].[dbo].[AreeBilanci].IdAreaBil"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpImport(Ssql)

        ' When errorImp is False only the INSERT has run, and CnS is never opened.
        If errorImp = True Then

            CnS.Open(StringaSynchro)


            Ssql = "select * from AreeBilanci"

            rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            Dim k As Double
            Dim i As Double

            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "AreeBilanci"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                i = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                k = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = k
            End If

            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " AreeBilanci"
                Ssql = Ssql & vbCrLf & " where "
                ' IdAreaBil is the lookup key: a matching row in cn has its Descrizione
                ' overwritten, otherwise a new row is added.
                Ssql = Ssql & vbCrLf & " IdAreaBil = " & rrcd0!IdAreaBil
                rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If
                rrcd1!IdAreaBil = rrcd0!IdAreaBil
                rrcd1!descrizione = rrcd0!descrizione
                rrcd1.Update()
                rrcd1.Close()
                If k + i > ImportaParziale.ProgressBar1.Maximum Then
                    k = 0
                End If
                k = k + i
                ImportaParziale.ProgressBar1.Value = k

                rrcd0.MoveNext()
            Loop


            rrcd0.Close()

            CnS.Close()
        End If

        ' Unlike the two routines above, this log entry follows the row pass and is written for
        ' every sede. Under Resume Next it is reached even after errors.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Aree Bilanci", "")

        Exit Sub
errori1:
        MsgBox(Err.Description)
        Resume Next
    End Sub


End Module
