' Copies payment rows for pay envelopes, exchange rates and direct exchange rates from a source
' database into a target database. Each routine builds an INSERT ... SELECT statement that skips
' rows the target already holds and passes it to CreaEseguiSpImport. For envelope payments, when
' errorImp is True after that call, and always for direct rates, a second pass reads rows over the
' StringaSynchro connection and upserts them one at a time into cn while driving ImportaParziale's
' progress bar. The routines share Ssql, CnS, cn, rrcd0 and rrcd1, so they must not run at the
' same time, and each closes its recordsets before returning.
Imports ADODB

Partial Module ImportaInHq1
    ''' <summary>
    ''' Inserts a source payment row only if its IdBusta has a header in the target bustetesta
    ''' within the chosen date window, its ComodoAutoNumberSede is not already in the target, and
    ''' its idsedelocale equals C_Sede. It finishes by calling AggiornaSynchro. Because On Error
    ''' ends in Resume Next, any failing statement shows a message box and execution carries on with
    ''' the next line. The rest of the import therefore still runs.
    ''' </summary>
    Public Sub Import_BusteTestaPagamento(ByRef DbOut As String, ByRef DbSource As String, ByRef C_Sede As Double)
        Dim appo As Double
        Dim store As Date
        Dim Progress As Double
        Dim Count As Double
        On Error GoTo errore

        Err.Clear()
        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[BusteTestaPagamento] ("
        Ssql = Ssql & vbCrLf & "IdBusta"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IDgruppo"
        Ssql = Ssql & vbCrLf & " ,ImportoPrelievi"
        Ssql = Ssql & vbCrLf & " ,EuroPrelievi"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,Ref_Nr"
        Ssql = Ssql & vbCrLf & " ,DataReport"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,numerotransazione"
        Ssql = Ssql & vbCrLf & " ,idValuta"
        Ssql = Ssql & vbCrLf & " ,idprogettorendiconto"
        Ssql = Ssql & vbCrLf & " ,Datapagamento"
        Ssql = Ssql & vbCrLf & " ,idsede"
        Ssql = Ssql & vbCrLf & " ,IdSedeAmm"
        Ssql = Ssql & vbCrLf & " )"

        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdBusta"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IDgruppo"
        Ssql = Ssql & vbCrLf & " ,ImportoPrelievi"
        Ssql = Ssql & vbCrLf & " ,EuroPrelievi"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,Ref_Nr"
        Ssql = Ssql & vbCrLf & " ,DataReport"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,numerotransazione"
        Ssql = Ssql & vbCrLf & " ,idValuta"
        Ssql = Ssql & vbCrLf & " ,idprogettorendiconto"
        Ssql = Ssql & vbCrLf & " ,Datapagamento"
        Ssql = Ssql & vbCrLf & " ,idsede"
        Ssql = Ssql & vbCrLf & " ,IdSedeAmm"

        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[BusteTestaPagamento]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Exists ( select IdBusta  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[bustetesta]"
        Ssql = Ssql & vbCrLf & " where "

        Ssql = Ssql & vbCrLf & " IdBusta = [" & DbSource & "].[dbo].[BusteTestaPagamento].IdBusta"
        Ssql = Ssql & vbCrLf & " and "
        ' The date window depends on the sites. When Id_SedeGlobale is 1, it is DataBusta after
        ' the LaDataDefSedeSynchro date for C_Sede. Otherwise, when C_Sede is 1, it is after
        ' F_DataBilancio. Otherwise, when F_Coordinamento returns a nonzero value and C_Sede is
        ' the global site, it is between F_DataEsercizio and that date. In every other case the
        ' bound comes from MinoreStringaData. For example, with Id_SedeGlobale 3 and C_Sede 1, the
        ' filter is DataBusta after F_DataBilancio.
        store = LaDataDefSedeSynchro(C_Sede)
        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " DataBusta  > " & StringaData(store)
        Else
            If C_Sede = 1 Then
                Ssql = Ssql & vbCrLf & " DataBusta  > " & StringaData(F_DataBilancio)
            Else
                appo = F_Coordinamento(Id_SedeGlobale)
                ' Comparison binds tighter than And, so this reads as appo And (C_Sede =
                ' Id_SedeGlobale). It is true only when appo converts to a nonzero integer and the
                ' sites match.
                If appo And C_Sede = Id_SedeGlobale Then
                    Ssql = Ssql & vbCrLf & " DataBusta  between " & StringaData(F_DataEsercizio)
                    Ssql = Ssql & vbCrLf & " and " & StringaData(store)
                Else
                    Ssql = Ssql & vbCrLf & " DataBusta  > " & MinoreStringaData(store)
                End If
            End If
        End If
        Ssql = Ssql & vbCrLf & ")"
        Ssql = Ssql & vbCrLf & " and "
        ' Deduplication uses ComodoAutoNumberSede alone. A source row whose number already exists
        ' in the target is skipped, even if its other columns differ.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[BusteTestaPagamento]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " ComodoAutoNumberSede = [" & DbSource & "].[dbo].[BusteTestaPagamento].ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & ")"

        Ssql = Ssql & vbCrLf & " and "
        Ssql = Ssql & vbCrLf & " idsedelocale  = " & C_Sede
        CreaEseguiSpImport(Ssql)

        ' The fallback pass repeats the same site rules. It filters on the payment's own
        ' DataPagamento rather than on the header's DataBusta, and it does not require a matching
        ' header in the target.
        If errorImp = True Then
            CnS.Open(StringaSynchro)
            Ssql = "select * from BusteTestaPagamento"

            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " idsedelocale  = " & C_Sede
            Ssql = Ssql & vbCrLf & " and "
            store = LaDataDefSedeSynchro(C_Sede)
            If Id_SedeGlobale = 1 Then
                Ssql = Ssql & vbCrLf & " DataPagamento  > " & StringaData(store)
            Else
                If C_Sede = 1 Then
                    Ssql = Ssql & vbCrLf & " DataPagamento  > " & StringaData(F_DataBilancio)
                Else
                    appo = F_Coordinamento(Id_SedeGlobale)
                    If appo And C_Sede = Id_SedeGlobale Then
                        Ssql = Ssql & vbCrLf & " DataPagamento  between " & StringaData(F_DataEsercizio)
                        Ssql = Ssql & vbCrLf & " and " & StringaData(store)
                    Else
                        Ssql = Ssql & vbCrLf & " DataPagamento  > " & StringaData(store)
                    End If
                End If
            End If
            rrcd0.Open(Ssql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd0.EOF = False Then
                ImportaParziale.Comunica.Text = "BusteTestaPagamento"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                ' MoveLast forces the keyset cursor to populate before RecordCount is read. Count
                ' is the progress step per row: with a Maximum of 100 and 40 rows, each row adds
                ' 2.5. When the recordset is empty, this block is skipped, Count stays 0 and the
                ' loop below does not run.
                rrcd0.MoveLast()
                Count = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                Progress = 0 : rrcd0.MoveFirst() : ImportaParziale.ProgressBar1.Value = Progress
            End If
            ' This loop is a per-row upsert. It looks up the target by ComodoAutoNumberSede on cn,
            ' adds a new record when none is found, and otherwise overwrites the first match. It
            ' then copies every column from the source and saves.
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " BusteTestaPagamento"
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " comodoautonumbersede = " & rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF = True Then
                    rrcd1.AddNew()
                End If
                rrcd1.Fields("idbusta").Value = rrcd0.Fields("idbusta").Value
                rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                rrcd1.Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
                rrcd1.Fields("ImportoPrelievi").Value = rrcd0.Fields("ImportoPrelievi").Value
                rrcd1.Fields("EuroPrelievi").Value = rrcd0.Fields("EuroPrelievi").Value
                rrcd1.Fields("Description").Value = rrcd0.Fields("Description").Value
                rrcd1.Fields("Ref_Nr").Value = rrcd0.Fields("Ref_Nr").Value
                rrcd1.Fields("DataReport").Value = rrcd0.Fields("DataReport").Value
                rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
                rrcd1.Fields("NumeroTransazione").Value = rrcd0.Fields("NumeroTransazione").Value
                rrcd1.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                rrcd1.Fields("idprogettorendiconto").Value = rrcd0.Fields("idprogettorendiconto").Value
                rrcd1.Fields("Datapagamento").Value = rrcd0.Fields("Datapagamento").Value
                rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value
                rrcd1.Fields("IdSedeAmm").Value = rrcd0.Fields("IdSedeAmm").Value
                rrcd1.Update()
                ' rrcd1 is closed on every pass because the next row reopens the same recordset
                ' object with a new query.
                rrcd1.Close()
                ' The bar wraps to 0 rather than exceeding Maximum. With a step of 2.5 and a
                ' Maximum of 100, the 40th row brings the bar to exactly 100 without wrapping,
                ' because the test is strictly greater than.
                If Progress + Count > ImportaParziale.ProgressBar1.Maximum Then
                    Progress = 0
                End If
                Progress = Progress + Count : ImportaParziale.ProgressBar1.Value = Progress
                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Buste Paga - pagamenti", "")
        Exit Sub
errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' First purges the same rows from both the local connection and the source database: rows with
    ''' IdProgetto 0, and rows with rate 1 that fail the idValuta and Inizio-year test. It then
    ''' inserts the remaining source rates. There is no row-by-row fallback in this routine.
    ''' </summary>
    Public Sub Import_cambi(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo errore
        cn.Execute("Delete from Cambi where IdProgetto =0")
        cn.Execute("DELETE FROM Cambi where tasso = 1 and not idValuta = 1002")
        cn.Execute("DELETE FROM Cambi where tasso = 1 and idValuta = 1002 and not(Year(Inizio) = 2024)")

        cn_Synchro.Execute("Delete from [" & DbSource & "].[dbo].[Cambi] where IdProgetto =0")
        cn_Synchro.Execute("DELETE FROM [" & DbSource & "].[dbo].[Cambi] where tasso = 1 and not idValuta = 1002")
        cn_Synchro.Execute("DELETE FROM [" & DbSource & "].[dbo].[Cambi] where tasso = 1 and idValuta = 1002 and not(Year(Inizio) = 2024)")

        Err.Clear()
        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[cambi] ("
        Ssql = Ssql & vbCrLf & "IdValuta"
        Ssql = Ssql & vbCrLf & " ,Inizio"
        Ssql = Ssql & vbCrLf & " ,Fine"
        Ssql = Ssql & vbCrLf & " ,Tasso"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,TassoCalcolato"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " )"

        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdValuta"
        Ssql = Ssql & vbCrLf & " ,Inizio"
        Ssql = Ssql & vbCrLf & " ,Fine"
        Ssql = Ssql & vbCrLf & " ,Tasso"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,TassoCalcolato"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"

        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[cambi]"
        Ssql = Ssql & vbCrLf & " where "

        ' Matching is on IdProgetto only. Once the target holds any rate for a project, no further
        ' source rows for that project are inserted. For example, if the target has one row for
        ' project 7, a new currency row for project 7 in the source is skipped.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select IdProgetto  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[cambi]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IdProgetto = [" & DbSource & "].[dbo].[cambi].IdProgetto"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpImport(Ssql)
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Cambi", "")
        Exit Sub
errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Inserts direct rates dated after F_DataBilancio that the target lacks. The key is IdValuta,
    ''' IdProgetto and inizio together. Unlike Import_BusteTestaPagamento, the row-by-row upsert
    ''' pass always runs afterwards, whatever errorImp holds.
    ''' </summary>
    Public Sub Import_CambiDiretti(ByRef DbOut As String, ByRef DbSource As String)
        Dim appo As Double
        Dim Progress As Double
        Dim Count As Double
        On Error GoTo errore

        Err.Clear()
        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[CambiDiretti] ("
        Ssql = Ssql & vbCrLf & "IdValuta"
        Ssql = Ssql & vbCrLf & " ,Inizio"
        Ssql = Ssql & vbCrLf & " ,Fine"
        Ssql = Ssql & vbCrLf & " ,Tasso"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,TassoCalcolato"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " )"

        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdValuta"
        Ssql = Ssql & vbCrLf & " ,Inizio"
        Ssql = Ssql & vbCrLf & " ,Fine"
        Ssql = Ssql & vbCrLf & " ,Tasso"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,TassoCalcolato"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"

        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[CambiDiretti]"
        Ssql = Ssql & vbCrLf & " where "

        Ssql = Ssql & vbCrLf & " inizio  > " & StringaData(F_DataBilancio)
        Ssql = Ssql & vbCrLf & " and "
        Ssql = Ssql & vbCrLf & " NOT Exists ( select IdValuta  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[CambiDiretti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IdValuta = [" & DbSource & "].[dbo].[CambiDiretti].IdValuta"
        Ssql = Ssql & vbCrLf & " and IdProgetto = [" & DbSource & "].[dbo].[CambiDiretti].IdProgetto"
        Ssql = Ssql & vbCrLf & " and inizio = [" & DbSource & "].[dbo].[CambiDiretti].inizio"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpImport(Ssql)
        CnS.Open(StringaSynchro)
        Ssql = "select * from CambiDiretti"

        ' The WHERE clause is assembled from pieces that each end in "and", so that the final
        ' inizio condition always closes it. With Id_SedeGlobale 1 and a zero coordination value,
        ' it reads: IdValuta > 0 and idprogetto > 0 and idsedelocale > 1 and inizio > the
        ' F_DataBilancio date. When both optional branches apply, both clauses are appended.
        Ssql = Ssql & vbCrLf & " where IdValuta > 0 and idprogetto > 0 and"
        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1"
            Ssql = Ssql & vbCrLf & " and "
        End If

        appo = F_Coordinamento(Id_SedeGlobale)

        ' This branch excludes rows from the global site itself, and from site 1, when
        ' F_Coordinamento returns a nonzero value and the global site differs from id_sede.
        If appo And Id_SedeGlobale <> id_sede Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            Ssql = Ssql & vbCrLf & " and "
        End If
        Ssql = Ssql & vbCrLf & "  inizio  > " & StringaData(F_DataBilancio) & ""

        rrcd0.Open(Ssql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd0.EOF = False Then
            ImportaParziale.Comunica.Text = "CambiDiretti"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            rrcd0.MoveLast()
            Count = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            Progress = 0 : rrcd0.MoveFirst() : ImportaParziale.ProgressBar1.Value = Progress
        End If
        Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
            Ssql = "select * from "
            Ssql = Ssql & vbCrLf & " CambiDiretti"
            Ssql = Ssql & vbCrLf & " where "
            ' The lookup uses the same three-column key as the NOT EXISTS test above. Because of
            ' this, a row the INSERT already added is found here and overwritten with identical
            ' values rather than duplicated.
            Ssql = Ssql & vbCrLf & " IdValuta = " & rrcd0.Fields("IdValuta").Value
            Ssql = Ssql & vbCrLf & " and IdProgetto = " & rrcd0.Fields("idprogetto").Value
            ' Inizio passes through StringaData so that the date literal matches the format used
            ' in the other date filters of the module.
            Ssql = Ssql & vbCrLf & " and inizio = " & StringaData(rrcd0.Fields("Inizio").Value)
            rrcd1.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd1.EOF = True Then
                rrcd1.AddNew()
            End If
            rrcd1.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
            rrcd1.Fields("Inizio").Value = rrcd0.Fields("Inizio").Value
            rrcd1.Fields("Fine").Value = rrcd0.Fields("Fine").Value
            rrcd1.Fields("Tasso").Value = rrcd0.Fields("Tasso").Value
            rrcd1.Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
            rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value
            rrcd1.Fields("TassoCalcolato").Value = rrcd0.Fields("TassoCalcolato").Value
            rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
            rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
            rrcd1.Update()
            rrcd1.Close()
            If Progress + Count > ImportaParziale.ProgressBar1.Maximum Then
                Progress = 0
            End If
            Progress = Progress + Count : ImportaParziale.ProgressBar1.Value = Progress
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        CnS.Close()
        ' This runs after both passes. Because errors resume at the next statement, it is reached
        ' even when some row updates raised a message.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Cambi Fissi", "")
        Exit Sub
errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Module
