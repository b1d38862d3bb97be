' Copies three project tables (ProgettiTermineHq, ProgettiTitoli and ProgettiTransfers) from
' DbSource into DbOut, each in two stages. First a set-based statement across the two databases is
' built in sSql and handed to CreaEseguiSpImport. For the first two tables it is an INSERT…SELECT
' guarded by NOT EXISTS; for ProgettiTransfers a DELETE comes first. Then, under a condition that
' differs per method, rows are read from the synchro database through CnS and upserted one by one
' through rrcd1 on cn, while ImportaParziale's progress bar advances. The methods share the
' module-level sSql, rrcd0, rrcd1 and CnS, so their calls cannot interleave, and
' ChiudiRecordsetImportHq1 closes these after an error.
Imports ADODB

Partial Module ImportaInHq1
    ''' <summary>
    ''' Adds to DbOut only the ProgettiTermineHq rows whose IdProgetto is not already there, so this
    ''' step never changes existing target rows. Updating rows that already exist is left to the
    ''' row-by-row pass further down.
    ''' </summary>
    Public Sub Import_ProgettiTermineHq(ByRef DbOut As String, ByRef DbSource As String)
        Dim ValoreProgressBar As Double
        Dim IncProgressBar As Double
        ' On any error, its message is shown, open recordsets and the synchro connection are
        ' closed and the method returns, so the AggiornaSynchro entry is not written after a
        ' failure.
        On Error GoTo errori
        Err.Clear()
        sSql = ""
        ' The subquery's IdProgetto is compared with the outer row's IdProgetto, qualified by the
        ' full [DbSource].[dbo].[ProgettiTermineHq] name, because both databases hold a table with
        ' the same name.
        sSql = sSql & vbCrLf & "INSERT INTO " & "[" & DbOut & "]" & ".[dbo].[ProgettiTermineHq] ("
        sSql = sSql & vbCrLf & "IdProgetto"
        sSql = sSql & vbCrLf & " ,GiorniValutazione"
        sSql = sSql & vbCrLf & " ,GiorniMonitoraggio"
        sSql = sSql & vbCrLf & " ,DataAudit"
        sSql = sSql & vbCrLf & " ,GiorniFinalReport"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "IdProgetto"
        sSql = sSql & vbCrLf & " ,GiorniValutazione"
        sSql = sSql & vbCrLf & " ,GiorniMonitoraggio"
        sSql = sSql & vbCrLf & " ,DataAudit"
        sSql = sSql & vbCrLf & " ,GiorniFinalReport"
        sSql = sSql & vbCrLf & " from " & "[" & DbSource & "]" & ".[dbo].[ProgettiTermineHq]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " NOT Exists ( select IdProgetto  "
        sSql = sSql & vbCrLf & " from " & "[" & DbOut & "]" & ".[dbo].[ProgettiTermineHq]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IdProgetto = [" & DbSource & "]" & ".[dbo].[ProgettiTermineHq].IdProgetto"
        sSql = sSql & vbCrLf & ")"

        CreaEseguiSpImport(sSql)


        ' The synchro copy is read only when the global sede is not 1. For sede 1 the method goes
        ' straight from the set-based insert to AggiornaSynchro.
        If Identificasede.Id_SedeGlobale <> 1 Then 'import dalle sedi periferiche
            CnS.Open(StringaSynchro)
            sSql = "select * from ProgettiTermineHq"
            rrcd0.Open(sSql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            ' The progress setup runs only when rows exist, which also keeps RecordCount from
            ' being zero in the division. With no rows the loop is skipped and IncProgressBar
            ' stays 0.
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "ProgettiTermineHq"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                ' MoveLast before reading RecordCount makes the keyset fully fetched, so the count
                ' is exact; MoveFirst then rewinds for the loop. For example, Maximum 100 and 8
                ' rows give a step of 12.5.
                rrcd0.MoveLast()
                IncProgressBar = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                ValoreProgressBar = 0
                rrcd0.MoveFirst()

                ImportaParziale.ProgressBar1.Value = CInt(ValoreProgressBar)
            End If
            Do While Not rrcd0.EOF

                sSql = "select * from "
                sSql = sSql & vbCrLf & " ProgettiTermineHq"
                sSql = sSql & vbCrLf & " where "
                ' The key is concatenated unquoted, so the SQL depends on IdProgetto being
                ' numeric.
                sSql = sSql & vbCrLf & " IdProgetto = " & rrcd0.Fields("idprogetto").Value

                ' rrcd1 reads and writes through cn while rrcd0 reads through CnS. Each source row
                ' opens and closes its own rrcd1.
                rrcd1.Open(sSql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' This is the upsert. An empty result means AddNew creates the row; otherwise the
                ' assignments below overwrite the first matching row.
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If
                rrcd1.Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
                rrcd1.Fields("GiorniValutazione").Value = rrcd0.Fields("GiorniValutazione").Value
                rrcd1.Fields("GiorniMonitoraggio").Value = rrcd0.Fields("GiorniMonitoraggio").Value
                rrcd1.Fields("DataAudit").Value = rrcd0.Fields("DataAudit").Value
                rrcd1.Fields("GiorniFinalReport").Value = rrcd0.Fields("GiorniFinalReport").Value

                rrcd1.Update()
                rrcd1.Close()
                ' If the next step would pass Maximum, the value restarts from 0, which keeps
                ' Value within range. With step 12.5 the eighth step lands exactly on 100 and is
                ' kept, because only exceeding Maximum resets.
                If ValoreProgressBar + IncProgressBar > ImportaParziale.ProgressBar1.Maximum Then
                    ValoreProgressBar = 0
                End If
                ValoreProgressBar = ValoreProgressBar + IncProgressBar
                ' CInt rounds halves to the even integer, so 12.5 shows as 12 and 37.5 as 38.
                ImportaParziale.ProgressBar1.Value = CInt(ValoreProgressBar)

                rrcd0.MoveNext()

            Loop

            ' Both synchro objects are closed here so the next import method can reopen CnS and
            ' rrcd0.
            rrcd0.Close()
            CnS.Close()
        End If

        ' This line is reached only without an error. The text records DbOut and the table group
        ' imported.
        AggiornaSynchro(Identificasede.Id_SedeGlobale, "Import in " & DbOut & " Progetti - Timing", "")
        Exit Sub
errori:
        MsgBox(Err.Description)
        ChiudiRecordsetImportHq1()
        Exit Sub

    End Sub
    ''' <summary>
    ''' Follows the same two-stage pattern as Import_ProgettiTermineHq, keyed on id instead of
    ''' IdProgetto: missing rows are inserted set-based, then the synchro rows are upserted.
    ''' </summary>
    Public Sub Import_ProgettiTitoli(ByRef DbOut As String, ByRef DbSource As String)
        Dim ValoreProgressBar As Double
        Dim IncProgressBar As Double
        On Error GoTo errori
        Err.Clear()
        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO " & "[" & DbOut & "]" & ".[dbo].[ProgettiTitoli] ("
        sSql = sSql & vbCrLf & "id"
        sSql = sSql & vbCrLf & " ,idfinanziatore"
        sSql = sSql & vbCrLf & " ,Type"
        sSql = sSql & vbCrLf & " ,Number"
        sSql = sSql & vbCrLf & " ,Description"
        sSql = sSql & vbCrLf & " ,NomePc"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "id"
        sSql = sSql & vbCrLf & " ,idfinanziatore"
        sSql = sSql & vbCrLf & " ,Type"
        sSql = sSql & vbCrLf & " ,Number"
        sSql = sSql & vbCrLf & " ,Description"
        sSql = sSql & vbCrLf & " ,NomePc"
        sSql = sSql & vbCrLf & " from " & "[" & DbSource & "]" & ".[dbo].[ProgettiTitoli]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " NOT Exists ( select id  "
        sSql = sSql & vbCrLf & " from " & "[" & DbOut & "]" & ".[dbo].[ProgettiTitoli]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " id = [" & DbSource & "]" & ".[dbo].[ProgettiTitoli].id"
        sSql = sSql & vbCrLf & ")"

        CreaEseguiSpImport(sSql)


        ' The synchro pass is skipped for global sede 1, and also when Is_Coordinamento is true
        ' and the global sede equals Id_sede. VB's And evaluates both operands.
        If Identificasede.Id_SedeGlobale <> 1 And Not (Is_Coordinamento And Identificasede.Id_SedeGlobale = Id_sede) Then 'import dalle sedi periferiche

            CnS.Open(StringaSynchro)
            sSql = "select * from ProgettiTitoli"
            rrcd0.Open(sSql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "ProgettiTitoli"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                IncProgressBar = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                ValoreProgressBar = 0
                rrcd0.MoveFirst()

                ImportaParziale.ProgressBar1.Value = CInt(ValoreProgressBar)
            End If
            Do While Not rrcd0.EOF

                sSql = "select * from "
                sSql = sSql & vbCrLf & " ProgettiTitoli"
                sSql = sSql & vbCrLf & " where "
                ' As with IdProgetto above, id is concatenated unquoted and must be numeric.
                sSql = sSql & vbCrLf & " id = " & rrcd0.Fields("id").Value

                rrcd1.Open(sSql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' If no row has this id, a new one is added. If one exists, its remaining columns
                ' are overwritten, so repeated imports converge on the synchro values.
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If
                rrcd1.Fields("id").Value = rrcd0.Fields("id").Value
                rrcd1.Fields("IdFinanziatore").Value = rrcd0.Fields("IdFinanziatore").Value
                rrcd1.Fields("Type").Value = rrcd0.Fields("Type").Value
                rrcd1.Fields("Number").Value = rrcd0.Fields("Number").Value
                rrcd1.Fields("Description").Value = rrcd0.Fields("Description").Value
                rrcd1.Fields("NomePc").Value = rrcd0.Fields("NomePc").Value

                rrcd1.Update()
                rrcd1.Close()
                If ValoreProgressBar + IncProgressBar > ImportaParziale.ProgressBar1.Maximum Then
                    ValoreProgressBar = 0
                End If
                ValoreProgressBar = ValoreProgressBar + IncProgressBar
                ImportaParziale.ProgressBar1.Value = CInt(ValoreProgressBar)

                ' The cursor advances only after the progress bar update. An error in the row
                ' above jumps to errori with rrcd0 still open.
                rrcd0.MoveNext()

            Loop

            rrcd0.Close()
            CnS.Close()
        End If

        AggiornaSynchro(Identificasede.Id_SedeGlobale, "Import in " & DbOut & " Progetti - Titoli", "")
        Exit Sub
' On error the message is shown and cleanup runs, as in the first method, and AggiornaSynchro is
' skipped.
errori:
        MsgBox(Err.Description)
        ChiudiRecordsetImportHq1()
        Exit Sub

    End Sub
    ''' <summary>
    ''' Replaces a filtered slice of ProgettiTransfers rather than only adding missing rows. The
    ''' slice is IdProgetto = C_Progetto, narrowed to idsedeinvio = C_Sede for project 10000001, and
    ''' to anno = C_Anno unless IsNt(C_Anno) holds.
    ''' </summary>
    Public Sub Import_ProgettiTransfers(ByRef DbOut As String, ByRef DbSource As String, ByRef C_Progetto As Double, ByRef C_Sede As Double, ByRef C_Anno As Short)
        Dim ValoreProgressBar As Double
        Dim IncProgressBar As Double
        On Error GoTo errori
        Err.Clear()
        sSql = ""

        ' Project 10000001 needs a sede for its filter. When IsNt(C_Sede) holds, the method
        ' returns before any SQL is built, and no AggiornaSynchro entry is written.
        If C_Progetto = 10000001 And IsNt(C_Sede) Then
            Exit Sub
        End If
        ' The DELETE and the INSERT are put into one sSql string, so they are submitted together
        ' and the delete comes first. The same filter is written three times (delete, insert
        ' source and synchro read), and the copies must stay identical or the deleted and
        ' reinserted rows would differ.
        sSql = sSql & vbCrLf & "Delete from " & "[" & DbOut & "]" & ".[dbo].[ProgettiTransfers] "
        sSql = sSql & vbCrLf & " where "
        ' Example: C_Progetto 42 gives "IdProgetto = 42" with no sede clause. C_Progetto 10000001
        ' with C_Sede 7 adds "and (idsedeinvio = 7)". The sede clause is added only for that one
        ' project value.
        sSql = sSql & vbCrLf & " IdProgetto = " & C_Progetto
        If C_Progetto = 10000001 Then
            sSql = sSql & vbCrLf & " and "
            sSql = sSql & vbCrLf & " (idsedeinvio = " & C_Sede
            sSql = sSql & vbCrLf & " )"
        End If
        ' The year clause is added only when IsNt(C_Anno) is false. Otherwise every year of the
        ' selected project, or project and sede, is deleted and copied.
        If Not IsNt(C_Anno) Then
            sSql = sSql & vbCrLf & " and "
            sSql = sSql & vbCrLf & " anno = " & C_Anno
        End If
        sSql = sSql & vbCrLf & "INSERT INTO " & "[" & DbOut & "]" & ".[dbo].[ProgettiTransfers] ("
        sSql = sSql & vbCrLf & "IdValuta"
        sSql = sSql & vbCrLf & " ,IdProgetto"
        sSql = sSql & vbCrLf & " ,IdSedeInvio"
        sSql = sSql & vbCrLf & " ,IdSedeDestino"
        sSql = sSql & vbCrLf & " ,Descrizione"
        sSql = sSql & vbCrLf & " ,dataInizio"
        sSql = sSql & vbCrLf & " ,Importo"
        sSql = sSql & vbCrLf & " ,ImportoEuro"
        sSql = sSql & vbCrLf & " ,Tasso"
        sSql = sSql & vbCrLf & " ,Anno"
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
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "IdValuta"
        sSql = sSql & vbCrLf & " ,IdProgetto"
        sSql = sSql & vbCrLf & " ,IdSedeInvio"
        sSql = sSql & vbCrLf & " ,IdSedeDestino"
        sSql = sSql & vbCrLf & " ,Descrizione"
        sSql = sSql & vbCrLf & " ,dataInizio"
        sSql = sSql & vbCrLf & " ,Importo"
        sSql = sSql & vbCrLf & " ,ImportoEuro"
        sSql = sSql & vbCrLf & " ,Tasso"
        sSql = sSql & vbCrLf & " ,Anno"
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
        sSql = sSql & vbCrLf & " from " & "[" & DbSource & "]" & ".[dbo].[ProgettiTransfers]"
        sSql = sSql & vbCrLf & " where "
        ' This source filter repeats the one on the DELETE above, so the rows inserted are exactly
        ' the slice just removed.
        sSql = sSql & vbCrLf & " IdProgetto = " & C_Progetto
        If C_Progetto = 10000001 Then
            sSql = sSql & vbCrLf & " and "
            sSql = sSql & vbCrLf & " (idsedeinvio = " & C_Sede
            sSql = sSql & vbCrLf & " )"
        End If
        If Not IsNt(C_Anno) Then
            sSql = sSql & vbCrLf & " and "
            sSql = sSql & vbCrLf & " anno = " & C_Anno
        End If

        CreaEseguiSpImport(sSql)

        ' Unlike the other two methods, this synchro pass depends on errorImp after
        ' CreaEseguiSpImport, not on the sede. It reads only the same filtered slice.
        If errorImp Then
            CnS.Open(StringaSynchro)
            sSql = "select * from ProgettiTransfers"
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " IdProgetto = " & C_Progetto
            If C_Progetto = 10000001 Then
                sSql = sSql & vbCrLf & " and "
                sSql = sSql & vbCrLf & " (idsedeinvio = " & C_Sede
                sSql = sSql & vbCrLf & " )"
            End If
            If Not IsNt(C_Anno) Then
                sSql = sSql & vbCrLf & " and "
                sSql = sSql & vbCrLf & " anno = " & C_Anno
            End If
            ' Here rrcd0 holds only the filtered rows, so the progress bar step is based on that
            ' slice's row count, not the whole table.
            rrcd0.Open(sSql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "ProgettiTransfers"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                IncProgressBar = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                ValoreProgressBar = 0
                rrcd0.MoveFirst()

                ImportaParziale.ProgressBar1.Value = CInt(ValoreProgressBar)
            End If
            Do While Not rrcd0.EOF

                ' Target rows are matched on four columns: IdSedeInvio, IdProgetto, IdSedeDestino
                ' and Anno. Rows present through cn but absent from the synchro slice are not
                ' removed by this pass.
                sSql = "select * from "
                sSql = sSql & vbCrLf & " ProgettiTransfers"
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " IdSedeInvio = " & rrcd0.Fields("idsedeinvio").Value
                sSql = sSql & vbCrLf & " and "
                sSql = sSql & vbCrLf & " IdProgetto = " & rrcd0.Fields("idprogetto").Value
                sSql = sSql & vbCrLf & " and "
                sSql = sSql & vbCrLf & " IdSedeDestino = " & rrcd0.Fields("IdSedeDestino").Value
                sSql = sSql & vbCrLf & " and "
                sSql = sSql & vbCrLf & " anno = " & rrcd0.Fields("Anno").Value

                rrcd1.Open(sSql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If
                ' The target row receives every column, the four matching keys included, so a
                ' newly added row is complete and an existing match is fully refreshed.
                rrcd1.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                rrcd1.Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
                rrcd1.Fields("idsedeinvio").Value = rrcd0.Fields("idsedeinvio").Value
                rrcd1.Fields("IdSedeDestino").Value = rrcd0.Fields("IdSedeDestino").Value
                rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value
                rrcd1.Fields("DataInizio").Value = rrcd0.Fields("DataInizio").Value
                rrcd1.Fields("importo").Value = rrcd0.Fields("importo").Value
                rrcd1.Fields("ImportoEuro").Value = rrcd0.Fields("ImportoEuro").Value
                rrcd1.Fields("Tasso").Value = rrcd0.Fields("Tasso").Value
                rrcd1.Fields("Anno").Value = rrcd0.Fields("Anno").Value
                rrcd1.Fields("Precedente").Value = rrcd0.Fields("Precedente").Value
                rrcd1.Fields("mese1").Value = rrcd0.Fields("mese1").Value
                rrcd1.Fields("mese2").Value = rrcd0.Fields("mese2").Value
                rrcd1.Fields("mese3").Value = rrcd0.Fields("mese3").Value
                rrcd1.Fields("mese4").Value = rrcd0.Fields("mese4").Value
                rrcd1.Fields("Mese5").Value = rrcd0.Fields("Mese5").Value
                rrcd1.Fields("Mese6").Value = rrcd0.Fields("Mese6").Value
                rrcd1.Fields("Mese7").Value = rrcd0.Fields("Mese7").Value
                rrcd1.Fields("Mese8").Value = rrcd0.Fields("Mese8").Value
                rrcd1.Fields("Mese9").Value = rrcd0.Fields("Mese9").Value
                rrcd1.Fields("Mese10").Value = rrcd0.Fields("Mese10").Value
                rrcd1.Fields("Mese11").Value = rrcd0.Fields("Mese11").Value
                rrcd1.Fields("Mese12").Value = rrcd0.Fields("Mese12").Value
                rrcd1.Fields("Successivo").Value = rrcd0.Fields("Successivo").Value

                rrcd1.Update()
                rrcd1.Close()
                If ValoreProgressBar + IncProgressBar > ImportaParziale.ProgressBar1.Maximum Then
                    ValoreProgressBar = 0
                End If
                ValoreProgressBar = ValoreProgressBar + IncProgressBar
                ImportaParziale.ProgressBar1.Value = CInt(ValoreProgressBar)

                rrcd0.MoveNext()

            Loop

            rrcd0.Close()
            CnS.Close()
        End If

        ' This line is reached after the set-based step, and after the synchro pass when it ran.
        ' The text names DbOut and this table group.
        AggiornaSynchro(Identificasede.Id_SedeGlobale, "Import in " & DbOut & " PianFin - Trasferimenti Fondi ", "")
        Exit Sub
errori:
        MsgBox(Err.Description)
        ChiudiRecordsetImportHq1()
        Exit Sub

    End Sub

    ''' <summary>
    ''' Cleanup for the error paths: it closes whichever of rrcd1, rrcd0 and CnS is still open, so a
    ''' later import can open them again. cn is left open, since these methods never open it.
    ''' </summary>
    Private Sub ChiudiRecordsetImportHq1()
        ' State is a bit mask, so adStateOpen is tested with And instead of by equality.
        If (rrcd1.State And ObjectStateEnum.adStateOpen) <> 0 Then
            ' An ADO recordset with a pending AddNew or field change raises an error on Close
            ' unless Update or CancelUpdate runs first. CancelUpdate discards the half-copied row.
            If rrcd1.EditMode <> EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
        If (rrcd0.State And ObjectStateEnum.adStateOpen) <> 0 Then rrcd0.Close()
        If (CnS.State And ObjectStateEnum.adStateOpen) <> 0 Then CnS.Close()
    End Sub
End Module
