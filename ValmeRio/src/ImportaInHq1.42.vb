' Copies the rows of the PrevisionaleAnno and PrevisionaleDebiti tables that match one project,
' and optionally a site and a year, from a source database into a target database, replacing the
' target's matching rows. Each method builds one SQL batch that deletes the matching target rows
' and then inserts the same-filtered source rows, and passes it to CreaEseguiSpImport. When
' errorImp is True afterwards, the method falls back to a row-by-row copy. It walks a recordset
' read through a connection opened with StringaSynchro, and for each row it finds or adds a
' matching row through cn and overwrites it, advancing ImportaParziale's progress bar. Both
' methods reuse the same sSql, rrcd0, rrcd1, CnS and cn, so one call must finish before another
' starts.
Imports ADODB

Partial Module ImportaInHq1

    ''' <summary>
    ''' Replaces the target's PrevisionaleAnno rows for the project (for code 10000001 also narrowed
    ''' to C_Sede, and to C_Anno when given) with the source's rows under the same filter, including
    ''' the IdContoRec and Spese columns.
    ''' </summary>
    Public Sub Import_PrevisionaleAnno(ByRef DbOut As String, ByRef DbSource As String,
                        ByRef C_Progetto As Double, ByRef C_Sede As Double, ByRef C_Anno As Int16)

        ' Any runtime error jumps to WhoErr, which shows the message and resumes at the following
        ' statement, so a failed step does not stop the later steps or the final AggiornaSynchro
        ' call.
        On Error GoTo WhoErr
        Err.Clear()
        sSql = ""
        ' For project code 10000001 the site filter is required, so with no usable C_Sede nothing
        ' is deleted or copied.
        If C_Progetto = 10000001 And IsNt(C_Sede) Then Exit Sub

        ' Doubling any closing bracket keeps DbOut a single bracketed identifier, so a name like
        ' a]b is emitted as [a]]b].
        sSql = "Delete from [" & Replace(DbOut, "]", "]]") & "].[dbo].[PrevisionaleAnno] "
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IdProposta = " & C_Progetto

        ' The site condition is added only for code 10000001; any other project, such as 42, is
        ' filtered by IdProposta alone, across all sites.
        If C_Progetto = 10000001 Then
            sSql = sSql & vbCrLf & " and "
            sSql = sSql & vbCrLf & " idsedecompetenza = " & C_Sede
        End If

        ' Without a year every year of the project is replaced; with one, e.g. C_Progetto 42 and
        ' C_Anno 3, only rows with IdProposta = 42 and anno = 3 are deleted and reinserted.
        If Not IsNt(C_Anno) Then
            sSql = sSql & vbCrLf & " and "
            sSql = sSql & vbCrLf & " anno = " & C_Anno
        End If

        ' The INSERT follows the DELETE in the same batch, and its WHERE clause repeats the same
        ' conditions, so the rows removed and the rows brought in are selected by identical
        ' criteria and no duplicates pile up.
        sSql = sSql & vbCrLf & "INSERT INTO [" & Replace(DbOut, "]", "]]") & "].[dbo].[PrevisionaleAnno] ("
        sSql = sSql & vbCrLf & "IdProposta"
        sSql = sSql & vbCrLf & " ,IdRisorsa"
        sSql = sSql & vbCrLf & "           ,DescrizioneAttività"
        sSql = sSql & vbCrLf & "           ,ANNO"
        sSql = sSql & vbCrLf & "           ,IdConto"
        sSql = sSql & vbCrLf & "           ,IdValuta"
        sSql = sSql & vbCrLf & "           ,Tasso"
        sSql = sSql & vbCrLf & "           ,Precedente"
        sSql = sSql & vbCrLf & "           ,Mese1"
        sSql = sSql & vbCrLf & "           ,Mese2"
        sSql = sSql & vbCrLf & "           ,Mese3"
        sSql = sSql & vbCrLf & "           ,Mese4"
        sSql = sSql & vbCrLf & "           ,Mese5"
        sSql = sSql & vbCrLf & "           ,Mese6"
        sSql = sSql & vbCrLf & "           ,Mese7"
        sSql = sSql & vbCrLf & "           ,Mese8"
        sSql = sSql & vbCrLf & "           ,Mese9"
        sSql = sSql & vbCrLf & "           ,Mese10"
        sSql = sSql & vbCrLf & "           ,Mese11"
        sSql = sSql & vbCrLf & "           ,Mese12"
        sSql = sSql & vbCrLf & "           ,Successivo"
        sSql = sSql & vbCrLf & "           ,idsedecompetenza"
        sSql = sSql & vbCrLf & "           ,IdContoRec"
        sSql = sSql & vbCrLf & "           ,SpeseP"
        sSql = sSql & vbCrLf & "           ,Spese1"
        sSql = sSql & vbCrLf & "           ,Spese2"
        sSql = sSql & vbCrLf & "           ,Spese3"
        sSql = sSql & vbCrLf & "           ,Spese4"
        sSql = sSql & vbCrLf & "           ,Spese5"
        sSql = sSql & vbCrLf & "           ,Spese6"
        sSql = sSql & vbCrLf & "           ,Spese7"
        sSql = sSql & vbCrLf & "           ,Spese8"
        sSql = sSql & vbCrLf & "           ,Spese9"
        sSql = sSql & vbCrLf & "           ,Spese10"
        sSql = sSql & vbCrLf & "           ,Spese11"
        sSql = sSql & vbCrLf & "           ,Spese12"
        sSql = sSql & vbCrLf & "           ,SpeseD"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "IdProposta"
        sSql = sSql & vbCrLf & " ,IdRisorsa"
        sSql = sSql & vbCrLf & "           ,DescrizioneAttività"
        sSql = sSql & vbCrLf & "           ,ANNO"
        sSql = sSql & vbCrLf & "           ,IdConto"
        sSql = sSql & vbCrLf & "           ,IdValuta"
        sSql = sSql & vbCrLf & "           ,Tasso"
        sSql = sSql & vbCrLf & "           ,Precedente"
        sSql = sSql & vbCrLf & "           ,Mese1"
        sSql = sSql & vbCrLf & "           ,Mese2"
        sSql = sSql & vbCrLf & "           ,Mese3"
        sSql = sSql & vbCrLf & "           ,Mese4"
        sSql = sSql & vbCrLf & "           ,Mese5"
        sSql = sSql & vbCrLf & "           ,Mese6"
        sSql = sSql & vbCrLf & "           ,Mese7"
        sSql = sSql & vbCrLf & "           ,Mese8"
        sSql = sSql & vbCrLf & "           ,Mese9"
        sSql = sSql & vbCrLf & "           ,Mese10"
        sSql = sSql & vbCrLf & "           ,Mese11"
        sSql = sSql & vbCrLf & "           ,Mese12"
        sSql = sSql & vbCrLf & "           ,Successivo"
        sSql = sSql & vbCrLf & "           ,idsedecompetenza"
        sSql = sSql & vbCrLf & "           ,IdContoRec"
        sSql = sSql & vbCrLf & "           ,SpeseP"
        sSql = sSql & vbCrLf & "           ,Spese1"
        sSql = sSql & vbCrLf & "           ,Spese2"
        sSql = sSql & vbCrLf & "           ,Spese3"
        sSql = sSql & vbCrLf & "           ,Spese4"
        sSql = sSql & vbCrLf & "           ,Spese5"
        sSql = sSql & vbCrLf & "           ,Spese6"
        sSql = sSql & vbCrLf & "           ,Spese7"
        sSql = sSql & vbCrLf & "           ,Spese8"
        sSql = sSql & vbCrLf & "           ,Spese9"
        sSql = sSql & vbCrLf & "           ,Spese10"
        sSql = sSql & vbCrLf & "           ,Spese11"
        sSql = sSql & vbCrLf & "           ,Spese12"
        sSql = sSql & vbCrLf & "           ,SpeseD"
        ' The bulk path reads from the database named by DbSource; the fallback below instead
        ' reads through the connection opened with StringaSynchro.
        sSql = sSql & vbCrLf & " from [" & Replace(DbSource, "]", "]]") & "].[dbo].[PrevisionaleAnno]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IdProposta = " & C_Progetto

        If C_Progetto = 10000001 Then
            sSql = sSql & vbCrLf & " and "
            sSql = sSql & vbCrLf & " idsedecompetenza = " & C_Sede
        End If

        If Not IsNt(C_Anno) Then
            sSql = sSql & vbCrLf & " and "
            sSql = sSql & vbCrLf & " anno = " & C_Anno
        End If

        ' The whole delete-plus-insert text runs as one call; only the errorImp flag read next
        ' decides whether the slower path is used.
        CreaEseguiSpImport(sSql)
        If errorImp = True Then
            ' CnS is opened only for the fallback and closed after the loop, so it must be closed
            ' on entry or Open raises an error.
            CnS.Open(StringaSynchro)
            sSql = "select * from PrevisionaleAnno"
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " IdProposta = " & C_Progetto
            If C_Progetto = 10000001 Then
                sSql = sSql & vbCrLf & " and "
                sSql = sSql & vbCrLf & " idsedecompetenza = " & C_Sede
            End If

            If Not IsNt(C_Anno) Then
                sSql = sSql & vbCrLf & " and "
                sSql = sSql & vbCrLf & " anno = " & C_Anno
            End If

            ' The fallback rebuilds the same filter as the bulk statement, so both paths cover the
            ' same set of source rows.
            rrcd0.Open(sSql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Dim nRec As Double
            Dim i As Double
            If rrcd0.EOF = False Then
                ImportaParziale.Comunica.Text = "PrevisionaleAnno"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                ' Moving to the last row before reading RecordCount and then back to the first
                ' lets the step be computed from the full count; with Maximum 100 and 8 rows each
                ' row adds 12.5.
                rrcd0.MoveLast()
                nRec = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                i = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = i
            End If
            ' Checking State as well as EOF skips the loop when the Open above failed and
            ' execution resumed past it.
            Do While rrcd0.State = ObjectStateEnum.adStateOpen AndAlso rrcd0.EOF = False

                ' A target row is matched on five columns: account, project, site, resource and
                ' year.
                sSql = "select * from "
                sSql = sSql & vbCrLf & " PrevisionaleAnno"
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " Idconto = " & rrcd0!idconto
                sSql = sSql & vbCrLf & " and "
                sSql = sSql & vbCrLf & " IdProposta = " & rrcd0!idproposta

                sSql = sSql & vbCrLf & " and "
                sSql = sSql & vbCrLf & " idsedecompetenza = " & rrcd0!IdSedeCompetenza

                sSql = sSql & vbCrLf & " and "
                sSql = sSql & vbCrLf & " IdRisorsa = " & rrcd0!idRisorsa

                sSql = sSql & vbCrLf & " and "
                sSql = sSql & vbCrLf & " anno = " & rrcd0!Anno

                ' The lookup and write use cn, a different connection from the CnS reader, so
                ' source and target can be distinct databases.
                rrcd1.Open(sSql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' When nothing matches, a new row is added. When a row matches, it is overwritten
                ' in place, and if several match only the first one is changed.
                If rrcd1.EOF = True Then
                    rrcd1.AddNew()
                End If
                ' This path writes the same columns as the bulk insert.
                rrcd1!idproposta = rrcd0!idproposta
                rrcd1!DescrizioneAttività = rrcd0!DescrizioneAttività
                rrcd1!Anno = rrcd0!Anno
                rrcd1!idconto = rrcd0!idconto
                rrcd1!IdValuta = rrcd0!IdValuta
                rrcd1!Tasso = rrcd0!Tasso
                rrcd1!Precedente = rrcd0!Precedente
                rrcd1!mese1 = rrcd0!mese1
                rrcd1!mese2 = rrcd0!mese2
                rrcd1!mese3 = rrcd0!mese3
                rrcd1!mese4 = rrcd0!mese4
                rrcd1!Mese5 = rrcd0!Mese5
                rrcd1!Mese6 = rrcd0!Mese6
                rrcd1!Mese7 = rrcd0!Mese7
                rrcd1!Mese8 = rrcd0!Mese8
                rrcd1!Mese9 = rrcd0!Mese9
                rrcd1!Mese10 = rrcd0!Mese10
                rrcd1!Mese11 = rrcd0!Mese11
                rrcd1!Mese12 = rrcd0!Mese12
                rrcd1!Successivo = rrcd0!Successivo
                rrcd1!idRisorsa = rrcd0!idRisorsa
                rrcd1!IdSedeCompetenza = rrcd0!IdSedeCompetenza
                rrcd1!IdContoRec = rrcd0!IdContoRec
                rrcd1!SpeseP = rrcd0!SpeseP
                rrcd1!Spese1 = rrcd0!Spese1
                rrcd1!Spese2 = rrcd0!Spese2
                rrcd1!Spese3 = rrcd0!Spese3
                rrcd1!Spese4 = rrcd0!Spese4
                rrcd1!Spese5 = rrcd0!Spese5
                rrcd1!Spese6 = rrcd0!Spese6
                rrcd1!Spese7 = rrcd0!Spese7
                rrcd1!Spese8 = rrcd0!Spese8
                rrcd1!Spese9 = rrcd0!Spese9
                rrcd1!Spese10 = rrcd0!Spese10
                rrcd1!Spese11 = rrcd0!Spese11
                rrcd1!Spese12 = rrcd0!Spese12
                rrcd1!SpeseD = rrcd0!SpeseD
                rrcd1.Update()
                ' If Update failed and execution resumed here, the recordset is still in edit
                ' mode; cancelling the pending edit lets Close succeed and leaves rrcd1 ready for
                ' the next row.
                If rrcd1.State = ObjectStateEnum.adStateOpen AndAlso rrcd1.EditMode <> EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()

                ' The counter restarts at zero instead of passing Maximum; with Maximum 100 and 3
                ' rows, i reaches 99.99 on the last row, which is shown as 100.
                If i + nRec > ImportaParziale.ProgressBar1.Maximum Then i = 0
                i = i + nRec
                ImportaParziale.ProgressBar1.Value = i
                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If
        ' Runs on every path that gets past the early exit, including after errors, with a text
        ' naming DbOut and the project.
        AggiornaSynchro(Identificasede.Id_SedeGlobale, "Import in " & DbOut & " PianFin - progetti e anno " & CStr(C_Progetto), "")
        Exit Sub
' Each error is shown once and then skipped, so a single call can show several messages and still
' end normally.
WhoErr:
        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Same flow as Import_PrevisionaleAnno but for PrevisionaleDebiti, which carries only the
    ''' month, Precedente and Successivo amounts with no IdContoRec or Spese columns.
    ''' </summary>
    Public Sub Import_PrevisionaleDebiti(ByRef DbOut As String, ByRef DbSource As String,
                        ByRef C_Progetto As Double, ByRef C_Sede As Double, ByRef C_Anno As Int16)

        On Error GoTo WhoErr

        Dim nRec As Double
        Dim i As Double
        Err.Clear()

        ' Same guard as above: for code 10000001 with no usable site, nothing is touched and sSql
        ' keeps its previous content.
        If C_Progetto = 10000001 And IsNt(C_Sede) Then Exit Sub
        sSql = ""
        ' The batch text starts with a line break because it is appended to an empty string; the
        ' SQL is unaffected.
        sSql = sSql & vbCrLf & "Delete from [" & Replace(DbOut, "]", "]]") & "].[dbo].[PrevisionaleDebiti] "
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IdProposta = " & C_Progetto

        If C_Progetto = 10000001 Then
            sSql = sSql & vbCrLf & " and "
            sSql = sSql & vbCrLf & " idsedecompetenza = " & C_Sede
        End If

        If Not IsNt(C_Anno) Then
            sSql = sSql & vbCrLf & " and "
            sSql = sSql & vbCrLf & " anno = " & C_Anno
        End If

        ' The column lists of the INSERT and the SELECT must stay in the same order, because
        ' values are matched by position, not by name.
        sSql = sSql & vbCrLf & "INSERT INTO [" & Replace(DbOut, "]", "]]") & "].[dbo].[PrevisionaleDebiti] ("
        sSql = sSql & vbCrLf & "IdProposta"
        sSql = sSql & vbCrLf & " ,DescrizioneAttività"
        sSql = sSql & vbCrLf & " ,ANNO"
        sSql = sSql & vbCrLf & " ,IdConto"
        sSql = sSql & vbCrLf & " ,IdValuta"
        sSql = sSql & vbCrLf & " ,Tasso"
        sSql = sSql & vbCrLf & " ,Precedente"
        sSql = sSql & vbCrLf & " ,Mese1"
        sSql = sSql & vbCrLf & " ,Mese2"
        sSql = sSql & vbCrLf & " ,Mese3"
        sSql = sSql & vbCrLf & " ,Mese4"
        sSql = sSql & vbCrLf & " ,Mese5"
        sSql = sSql & vbCrLf & " ,Mese6"
        sSql = sSql & vbCrLf & " ,Mese7"
        sSql = sSql & vbCrLf & " ,Mese8"
        sSql = sSql & vbCrLf & " ,Mese9"
        sSql = sSql & vbCrLf & " ,Mese10"
        sSql = sSql & vbCrLf & " ,Mese11"
        sSql = sSql & vbCrLf & " ,Mese12"
        sSql = sSql & vbCrLf & " ,Successivo"
        sSql = sSql & vbCrLf & " ,IdRisorsa"
        sSql = sSql & vbCrLf & " ,idsedecompetenza"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "IdProposta"
        sSql = sSql & vbCrLf & " ,DescrizioneAttività"
        sSql = sSql & vbCrLf & " ,ANNO"
        sSql = sSql & vbCrLf & " ,IdConto"
        sSql = sSql & vbCrLf & " ,IdValuta"
        sSql = sSql & vbCrLf & " ,Tasso"
        sSql = sSql & vbCrLf & " ,Precedente"
        sSql = sSql & vbCrLf & " ,Mese1"
        sSql = sSql & vbCrLf & " ,Mese2"
        sSql = sSql & vbCrLf & " ,Mese3"
        sSql = sSql & vbCrLf & " ,Mese4"
        sSql = sSql & vbCrLf & " ,Mese5"
        sSql = sSql & vbCrLf & " ,Mese6"
        sSql = sSql & vbCrLf & " ,Mese7"
        sSql = sSql & vbCrLf & " ,Mese8"
        sSql = sSql & vbCrLf & " ,Mese9"
        sSql = sSql & vbCrLf & " ,Mese10"
        sSql = sSql & vbCrLf & " ,Mese11"
        sSql = sSql & vbCrLf & " ,Mese12"
        sSql = sSql & vbCrLf & " ,Successivo"
        sSql = sSql & vbCrLf & " ,IdRisorsa"
        sSql = sSql & vbCrLf & " ,idsedecompetenza"
        sSql = sSql & vbCrLf & " from [" & Replace(DbSource, "]", "]]") & "].[dbo].[PrevisionaleDebiti]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IdProposta = " & C_Progetto

        If C_Progetto = 10000001 Then
            sSql = sSql & vbCrLf & " and "
            sSql = sSql & vbCrLf & " idsedecompetenza = " & C_Sede
        End If

        If Not IsNt(C_Anno) Then
            sSql = sSql & vbCrLf & " and "
            sSql = sSql & vbCrLf & " anno = " & C_Anno
        End If

        CreaEseguiSpImport(sSql)
        ' On this path the rows are copied one at a time, with the same upsert-by-key logic as for
        ' PrevisionaleAnno.
        If errorImp = True Then
            CnS.Open(StringaSynchro)
            sSql = "select * from PrevisionaleDebiti"
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " IdProposta = " & C_Progetto
            If C_Progetto = 10000001 Then
                sSql = sSql & vbCrLf & " and "
                sSql = sSql & vbCrLf & " idsedecompetenza = " & C_Sede
            End If

            If Not IsNt(C_Anno) Then
                sSql = sSql & vbCrLf & " and "
                sSql = sSql & vbCrLf & " anno = " & C_Anno
            End If

            ' The reader uses a keyset cursor so RecordCount is available for the progress step
            ' computed below.
            rrcd0.Open(sSql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd0.EOF = False Then
                ImportaParziale.Comunica.Text = "PrevisionaleDebiti"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                nRec = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                i = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = i
            End If

            ' If the reader failed to open or returned no rows, the loop does not run, and nRec
            ' and i keep their initial zero.
            Do While rrcd0.State = ObjectStateEnum.adStateOpen AndAlso rrcd0.EOF = False

                sSql = "select * from "
                sSql = sSql & vbCrLf & " PrevisionaleDebiti"
                sSql = sSql & vbCrLf & " where "
                ' The key columns match the ones used for PrevisionaleAnno, so IdRisorsa
                ' distinguishes rows that share account, project, site and year.
                sSql = sSql & vbCrLf & " Idconto = " & rrcd0!idconto
                sSql = sSql & vbCrLf & " and "
                sSql = sSql & vbCrLf & " IdProposta = " & rrcd0!idproposta

                sSql = sSql & vbCrLf & " and "
                sSql = sSql & vbCrLf & " idsedecompetenza = " & rrcd0!IdSedeCompetenza

                sSql = sSql & vbCrLf & " and "
                sSql = sSql & vbCrLf & " IdRisorsa = " & rrcd0!idRisorsa

                sSql = sSql & vbCrLf & " and "
                sSql = sSql & vbCrLf & " anno = " & rrcd0!Anno


                rrcd1.Open(sSql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' AddNew runs only when no target row matches the key; otherwise the fields below
                ' overwrite the first existing match.
                If rrcd1.EOF = True Then
                    rrcd1.AddNew()
                End If
                rrcd1!idproposta = rrcd0!idproposta
                rrcd1!DescrizioneAttività = rrcd0!DescrizioneAttività
                rrcd1!Anno = rrcd0!Anno
                rrcd1!idconto = rrcd0!idconto
                rrcd1!IdValuta = rrcd0!IdValuta
                rrcd1!Tasso = rrcd0!Tasso
                rrcd1!Precedente = rrcd0!Precedente
                rrcd1!mese1 = rrcd0!mese1
                rrcd1!mese2 = rrcd0!mese2
                rrcd1!mese3 = rrcd0!mese3
                rrcd1!mese4 = rrcd0!mese4
                rrcd1!Mese5 = rrcd0!Mese5
                rrcd1!Mese6 = rrcd0!Mese6
                rrcd1!Mese7 = rrcd0!Mese7
                rrcd1!Mese8 = rrcd0!Mese8
                rrcd1!Mese9 = rrcd0!Mese9
                rrcd1!Mese10 = rrcd0!Mese10
                rrcd1!Mese11 = rrcd0!Mese11
                rrcd1!Mese12 = rrcd0!Mese12
                rrcd1!Successivo = rrcd0!Successivo
                rrcd1!idRisorsa = rrcd0!idRisorsa
                rrcd1!IdSedeCompetenza = rrcd0!IdSedeCompetenza
                ' The field list written here is the same as the bulk INSERT column list, so both
                ' paths leave the target rows with the same content.
                rrcd1.Update()
                ' Discards an edit left pending by a failed Update, so the Close that follows does
                ' not fail and the next Open starts from a closed recordset.
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()
                ' Same wrap rule as above, keeping the bar value within 0..Maximum however the
                ' division rounds.
                If i + nRec > ImportaParziale.ProgressBar1.Maximum Then i = 0
                i = i + nRec
                ImportaParziale.ProgressBar1.Value = i

                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If
        ' The text differs from the PrevisionaleAnno one only in its label, so the two imports can
        ' be told apart in what AggiornaSynchro receives.
        AggiornaSynchro(Identificasede.Id_SedeGlobale, "Import in " & DbOut & " PianFin  - Debiti " & CStr(C_Progetto), "")
        Exit Sub
' The handler is reached from any failing statement above, including inside the loop; resuming
' moves on to the next field, row or step.
WhoErr:
        MsgBox(Err.Description)
        Resume Next

    End Sub
End Module
