' Copies financier and staff-function rows from a source database into an output database, first
' through a set-based INSERT ... SELECT handed to CreaEseguiSpImport and then row by row through
' ADO recordsets. Both procedures build the same row filter from Id_SedeGlobale, Is_Coordinamento
' and Id_sede, keeping only rows with idsedelocale above 1 when the global sede is 1 and also
' dropping the global sede's own rows on a coordination site that is not the global one. They
' share module-level state: the sql and sSql strings, the connections cn, cn_Synchro and CnS, and
' the recordsets rrcd0 (source, on CnS) and rrcd1 (target, on cn), which each pass opens and
' closes again so the next procedure can reuse them.
Imports ADODB
Partial Module ImportaInHq1
    ''' <summary>
    ''' Removes duplicate idFinanziatore rows on both sides, replaces output rows of idSedeLocale 1
    ''' and bulk-inserts missing rows, then upserts every filtered source row into cn by
    ''' idFinanziatore. Because the handler uses Resume Next, a failing statement is reported and
    ''' skipped, so the later steps and AggiornaSynchro still run.
    ''' </summary>
    Public Sub Import_finanziatore(ByRef DbOut As String, ByRef DbSource As String)
        Dim sk As Double
        Dim passo As Double
        On Error GoTo errori
        Err.Clear()

        'togliere duplicati

        sql = "Delete FROM  Finanziatore WHERE  " &
       "(SELECT   COUNT(idFinanziatore) AS Conta"
        sql = sql & vbCrLf & " FROM finanziatore AS F" &
        vbCrLf & " WHERE (idFinanziatore = Finanziatore.idFinanziatore) AND (IdFinanziatoreComodo < Finanziatore.IdFinanziatoreComodo)) > 0 "
        ' The copy of a repeated idFinanziatore with the lowest IdFinanziatoreComodo is kept and the
        ' other copies are deleted.
        cn.Execute(sql)
        ' The same removal runs on the source table through cn_Synchro, leaving one row per
        ' idFinanziatore unless copies also tie on IdFinanziatoreComodo.
        sql = "Delete FROM  [" & DbSource & "].[dbo].[finanziatore] WHERE  " &
       "(SELECT   COUNT(idFinanziatore) AS Conta"
        sql = sql & vbCrLf & " FROM [" & DbSource & "].[dbo].[finanziatore] AS F" &
        vbCrLf & " WHERE (idFinanziatore = Finanziatore.idFinanziatore) AND (IdFinanziatoreComodo < Finanziatore.IdFinanziatoreComodo)) > 0 "
        cn_Synchro.Execute(sql)

        ' fine togliere duplicati

        'query di elimina

        sSql = ""
        ' The delete and the insert go into one batch, delete first, so output rows of
        ' idSedeLocale 1 are gone before the NOT EXISTS test and any such source row passing the
        ' filters is inserted again.
        sSql = sSql & vbCrLf & "DELETE FROM [" & DbOut & "].[dbo].[finanziatore]" &
        " WHERE  idSedeLocale = 1"

        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[finanziatore] ("
        sSql = sSql & vbCrLf & " idFinanziatore"
        sSql = sSql & vbCrLf & " ,Finanziatore"
        sSql = sSql & vbCrLf & " ,Type"
        sSql = sSql & vbCrLf & " ,LineaFinanziaria"
        sSql = sSql & vbCrLf & " ,NumeroLineaFinanziaria"
        sSql = sSql & vbCrLf & " ,idSottoSettore"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "


        sSql = sSql & vbCrLf & "idFinanziatore"
        sSql = sSql & vbCrLf & " ,Finanziatore"
        sSql = sSql & vbCrLf & " ,Type"
        sSql = sSql & vbCrLf & " ,LineaFinanziaria"
        sSql = sSql & vbCrLf & " ,NumeroLineaFinanziaria"
        sSql = sSql & vbCrLf & " ,idSottoSettore"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"

        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[finanziatore]"


        ' Each optional filter ends with " and ", so the NOT EXISTS test always closes the clause;
        ' with Id_SedeGlobale = 3 on a coordination site whose Id_sede is 5 it reads where
        ' idsedelocale > 1 and not idsedelocale = 3 and NOT Exists(...).
        sSql = sSql & vbCrLf & " where "
        If Id_SedeGlobale = 1 Then
            sSql = sSql & vbCrLf & " idsedelocale > 1 "
            sSql = sSql & vbCrLf & " and "
        End If

        If Is_Coordinamento = True And Id_SedeGlobale <> Id_sede Then
            sSql = sSql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            sSql = sSql & vbCrLf & " and "
        End If

        sSql = sSql & vbCrLf & " NOT Exists ( select idFinanziatore  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[finanziatore]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " idFinanziatore = " & "[" & DbSource & "].[dbo].[finanziatore].idFinanziatore"

        sSql = sSql & vbCrLf & ")"


        CreaEseguiSpImport(sSql)


        ' The second pass reads the source through CnS and writes through cn with the same filter
        ' but no NOT EXISTS test, so rows already present are rewritten as well.
        CnS.Open(StringaSynchro)
        sSql = "select * from finanziatore"
        If Id_SedeGlobale = 1 Then
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " idsedelocale > 1"
        End If

        If Is_Coordinamento = True And Id_SedeGlobale <> Id_sede Then
            ' The keyword depends on whether the sede-1 filter already opened the WHERE clause;
            ' with Id_SedeGlobale = 4 the query ends where idsedelocale > 1 and not idsedelocale =
            ' 4.
            If Id_SedeGlobale = 1 Then sSql = sSql & vbCrLf & " and " Else sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
        End If
        rrcd0.Open(sSql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            ImportaParziale.Comunica.Text = "finanziatore"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            ' RecordCount is read after moving to the last row, then MoveFirst rewinds for the
            ' loop; passo is the bar's share per row, so a Maximum of 100 over 40 rows gives 2.5.
            rrcd0.MoveLast()
            passo = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            sk = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = sk
        End If
        ' Checking State as well as EOF keeps the loop off a recordset whose Open failed, since
        ' the handler resumes after the failing statement.
        Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
            sSql = "select * from "
            sSql = sSql & vbCrLf & " finanziatore"
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " idFinanziatore = " & rrcd0!IdFinanziatore
            ' rrcd1 holds the target rows with this idFinanziatore; when there are none, AddNew
            ' starts a new row, so the same field copies serve as insert or update.
            rrcd1.Open(sSql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd1.EOF Then
                rrcd1.AddNew()
            End If
            rrcd1!IdFinanziatore = rrcd0!IdFinanziatore
            rrcd1!finanziatore = rrcd0!finanziatore
            rrcd1!Type = rrcd0!Type
            rrcd1!LineaFinanziaria = rrcd0!LineaFinanziaria
            rrcd1!NumeroLineaFinanziaria = rrcd0!NumeroLineaFinanziaria
            rrcd1!idSottoSettore = rrcd0!idSottoSettore
            rrcd1!ComodoAutoNumberSede = rrcd0!ComodoAutoNumberSede
            rrcd1!idsedelocale = rrcd0!idsedelocale
            rrcd1.Update()
            ' If Update failed and execution resumed here, the pending edit is cancelled so Close
            ' is not called on an unsaved row.
            If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()

            ' sk restarts at 0 when another step would pass Maximum, so the accumulated value
            ' never goes outside the bar's range.
            If sk + passo > ImportaParziale.ProgressBar1.Maximum Then sk = 0
            sk = sk + passo
            ImportaParziale.ProgressBar1.Value = sk

            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        CnS.Close()
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Linee Finanziarie", "")
        Exit Sub
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Bulk-inserts staff functions missing from the output by ComodoAutoNumberSede and, only when
    ''' errorImp is True, upserts each filtered source row into cn. Unlike the financier import it
    ''' deletes nothing first, and its handler leaves the procedure after releasing the open ADO
    ''' objects.
    ''' </summary>
    Public Sub Import_funzione(ByRef DbOut As String, ByRef DbSource As String)
        Dim sk As Double
        Dim passo As Double
        On Error GoTo errori
        Err.Clear()
        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[funzione] ("
        sSql = sSql & vbCrLf & "DescrizioneFunzione"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "

        sSql = sSql & vbCrLf & "DescrizioneFunzione"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"

        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[funzione]"

        sSql = sSql & vbCrLf & " where "
        If Id_SedeGlobale = 1 Then
            sSql = sSql & vbCrLf & " idsedelocale > 1 "
            sSql = sSql & vbCrLf & " and "
        End If

        If Is_Coordinamento = True And Id_SedeGlobale <> Id_sede Then
            sSql = sSql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            sSql = sSql & vbCrLf & " and "
        End If

        ' The match key here is ComodoAutoNumberSede, and the row loop below looks up target rows
        ' by that same key.
        sSql = sSql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[funzione]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " ComodoAutoNumberSede = " & "[" & DbSource & "].[dbo].[funzione].ComodoAutoNumberSede"

        sSql = sSql & vbCrLf & ")"


        CreaEseguiSpImport(sSql)


        ' When errorImp is False the row-by-row copy is skipped and the bulk insert is the only
        ' copy made.
        If errorImp = True Then
            CnS.Open(StringaSynchro)
            sSql = "select * from funzione"
            ' The same Id_SedeGlobale = 1 and coordination filters as the bulk insert are applied.
            If Id_SedeGlobale = 1 Then
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " idsedelocale > 1 "
            End If
            If Is_Coordinamento = True And Id_SedeGlobale <> Id_sede Then
                sSql = sSql & vbCrLf & If(Id_SedeGlobale = 1, " and ", " where ") & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            End If
            rrcd0.Open(sSql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "funzione"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                passo = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                sk = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = sk
            End If
            ' Only EOF is checked because any error jumps to the handler and leaves the procedure
            ' instead of resuming inside the loop.
            Do While Not rrcd0.EOF
                sSql = "select * from "
                sSql = sSql & vbCrLf & " funzione"
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " ComodoAutoNumberSede= " & rrcd0!ComodoAutoNumberSede
                rrcd1.Open(sSql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' A target row with the same ComodoAutoNumberSede is overwritten with the source
                ' description and sede; otherwise AddNew creates one.
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If
                rrcd1!DescrizioneFunzione = rrcd0!DescrizioneFunzione
                rrcd1!ComodoAutoNumberSede = rrcd0!ComodoAutoNumberSede
                rrcd1!idsedelocale = rrcd0!idsedelocale
                rrcd1.Update()
                rrcd1.Close()
                If sk + passo > ImportaParziale.ProgressBar1.Maximum Then sk = 0
                sk = sk + passo
                ImportaParziale.ProgressBar1.Value = sk
                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Funzioni Staff", "")
        Exit Sub
' Reports the error, cancels any pending edit on rrcd1 before closing it, then closes rrcd0 and
' CnS if open so the shared objects can be reopened; AggiornaSynchro is not called on this path.
errori:
        MsgBox(Err.Description)
        If rrcd1.State = ObjectStateEnum.adStateOpen Then
            If rrcd1.EditMode <> EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
        If rrcd0.State = ObjectStateEnum.adStateOpen Then rrcd0.Close()
        If CnS.State = ObjectStateEnum.adStateOpen Then CnS.Close()
    End Sub
End Module
