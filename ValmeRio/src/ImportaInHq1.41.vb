' Copies Personale rows from one SQL Server database to another, in two phases. First it builds a
' single INSERT ... SELECT between the two databases, named by the DbOut and DbSource arguments,
' and passes it to CreaEseguiSpImport. Only source rows whose ComodoAutoNumberSede is not already
' in the destination are inserted. Then, if errorImp is set, it reads the rows for one contact and
' year through a connection opened with StringaSynchro. It copies them one by one into the
' Personale table reached through cn, and advances the progress bar on ImportaParziale as it goes.
' It shares the module-level sSql, rrcd0 and rrcd1, so both recordsets must be closed when the sub
' is entered, because it calls Open on them.
Partial Module ImportaInHq1


    Public Sub Import_Personale(ByRef DbOut As String, ByRef DbSource As String, ByRef C_Contatto As Double, ByRef Anno As Short)
        Dim c1 As Double
        Dim a1, b1 As Double

        ' Any runtime error from here on jumps to errorHandler.
        On Error GoTo errorHandler
        Dim i As Double
        Err.Clear()
        sSql = ""
        ' Doubling each "]" keeps a database name that contains a closing bracket valid inside
        ' T-SQL bracket quoting. The same escaping is applied to every database name below.
        sSql = sSql & vbCrLf & "INSERT INTO [" & Replace(DbOut, "]", "]]") & "].[dbo].[Personale] ("
        sSql = sSql & vbCrLf & "idProgetto"
        sSql = sSql & vbCrLf & " ,Tipo1"
        sSql = sSql & vbCrLf & " ,Cognome"
        sSql = sSql & vbCrLf & " ,Nome"
        sSql = sSql & vbCrLf & " ,IdFunzione"
        sSql = sSql & vbCrLf & " ,Salario"
        sSql = sSql & vbCrLf & " ,DataContratto"
        sSql = sSql & vbCrLf & " ,DurataContratto"
        sSql = sSql & vbCrLf & " ,DataFunzione"
        sSql = sSql & vbCrLf & " ,IdTipoContributo"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " ,idContatto"
        sSql = sSql & vbCrLf & " ,Datastart"
        sSql = sSql & vbCrLf & " ,DataFine"
        sSql = sSql & vbCrLf & " ,Anno"
        sSql = sSql & vbCrLf & " ,SalarioPagato"
        sSql = sSql & vbCrLf & " ,Diaria"
        sSql = sSql & vbCrLf & " ,Giorni"
        sSql = sSql & vbCrLf & " ,DiariaMax"
        sSql = sSql & vbCrLf & " ,ImportoNetto"
        sSql = sSql & vbCrLf & " ,DataProrogata"
        sSql = sSql & vbCrLf & " ,CessateFunzioni"
        sSql = sSql & vbCrLf & " ,Donazione"
        sSql = sSql & vbCrLf & " ,ContrMae"
        sSql = sSql & vbCrLf & " ,Annullamento"
        sSql = sSql & vbCrLf & " ,idTipoContatto"
        sSql = sSql & vbCrLf & " ,idValuta"
        sSql = sSql & vbCrLf & " ,idConto"
        sSql = sSql & vbCrLf & " ,Assicurazione"
        sSql = sSql & vbCrLf & " ,tasso"
        sSql = sSql & vbCrLf & " ,idsede"
        sSql = sSql & vbCrLf & " ,Importo"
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
        ' INSERT ... SELECT maps columns by position, not by name. A column added to or removed
        ' from the insert list above must be changed at the same position in this select list.
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "idProgetto"
        sSql = sSql & vbCrLf & " ,Tipo1"
        sSql = sSql & vbCrLf & " ,Cognome"
        sSql = sSql & vbCrLf & " ,Nome"
        sSql = sSql & vbCrLf & " ,IdFunzione"
        sSql = sSql & vbCrLf & " ,Salario"
        sSql = sSql & vbCrLf & " ,DataContratto"
        sSql = sSql & vbCrLf & " ,DurataContratto"
        sSql = sSql & vbCrLf & " ,DataFunzione"
        sSql = sSql & vbCrLf & " ,IdTipoContributo"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " ,idContatto"
        sSql = sSql & vbCrLf & " ,Datastart"
        sSql = sSql & vbCrLf & " ,DataFine"
        sSql = sSql & vbCrLf & " ,Anno"
        sSql = sSql & vbCrLf & " ,SalarioPagato"
        sSql = sSql & vbCrLf & " ,Diaria"
        sSql = sSql & vbCrLf & " ,Giorni"
        sSql = sSql & vbCrLf & " ,DiariaMax"
        sSql = sSql & vbCrLf & " ,ImportoNetto"
        sSql = sSql & vbCrLf & " ,DataProrogata"
        sSql = sSql & vbCrLf & " ,CessateFunzioni"
        sSql = sSql & vbCrLf & " ,Donazione"
        sSql = sSql & vbCrLf & " ,ContrMae"
        sSql = sSql & vbCrLf & " ,Annullamento"
        sSql = sSql & vbCrLf & " ,idTipoContatto"
        sSql = sSql & vbCrLf & " ,idValuta"
        sSql = sSql & vbCrLf & " ,idConto"
        sSql = sSql & vbCrLf & " ,Assicurazione"
        sSql = sSql & vbCrLf & " ,tasso"
        sSql = sSql & vbCrLf & " ,idsede"
        sSql = sSql & vbCrLf & " ,Importo"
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
        sSql = sSql & vbCrLf & " from [" & Replace(DbSource, "]", "]]") & "].[dbo].[Personale]"
        sSql = sSql & vbCrLf & " where "
        ' Correlated filter that keeps only source rows with no destination row sharing their
        ' ComodoAutoNumberSede, so running the import again adds only new keys. A NULL
        ' ComodoAutoNumberSede never equals anything, so NOT EXISTS is true for those rows and
        ' they are inserted again on each run.
        sSql = sSql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede  "
        sSql = sSql & vbCrLf & " from [" & Replace(DbOut, "]", "]]") & "].[dbo].[Personale]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " ComodoAutoNumberSede = [" & Replace(DbSource, "]", "]]") & "].[dbo].[Personale].ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & ")"
        CreaEseguiSpImport(sSql)

        ' The connection is declared outside the branch so the error handler can test and close
        ' it.
        Dim cDest As New ADODB.Connection
        ' The row-by-row phase runs only when errorImp is True. Otherwise the sub ends after the
        ' bulk insert.
        If errorImp Then
            cDest.Open(StringaSynchro)
            sSql = "select * from Personale"
            sSql = sSql & vbCrLf & " where "
            ' The contact and year are concatenated into the SQL as plain numbers, without quotes.
            sSql = sSql & vbCrLf & " idcontatto = " & C_Contatto
            sSql = sSql & vbCrLf & " and "
            sSql = sSql & vbCrLf & " anno = " & Anno
            ' A keyset cursor gives a usable RecordCount, which the progress step below depends
            ' on.
            rrcd0.Open(sSql, cDest, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "Personale"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                ' Moves to the end so RecordCount covers every row, then MoveFirst returns to the
                ' start before the copy loop.
                rrcd0.MoveLast()

                a1 = ImportaParziale.ProgressBar1.Maximum
                b1 = rrcd0.RecordCount
                ' c1 is the progress-bar step per row. For example, with Maximum 100 and 8 rows,
                ' c1 = 12.5. b1 cannot be zero here, because this block runs only when rrcd0 has
                ' rows.
                c1 = a1 / b1
                i = 0
                rrcd0.MoveFirst()
                ' Value is an Integer, so i is rounded when assigned. Steps of 12.5 display as 12,
                ' 25, 38 and so on.
                ImportaParziale.ProgressBar1.Value = i
            End If
            ' With no matching rows the recordset is open but at EOF, so the loop body never runs
            ' and c1 stays 0.
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
                sSql = "select * from "
                sSql = sSql & vbCrLf & " Personale"
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " idContatto = " & rrcd0.Fields("idContatto").Value
                sSql = sSql & vbCrLf & " and "
                sSql = sSql & vbCrLf & " anno = " & rrcd0.Fields("Anno").Value
                ' When ComodoAutoNumberSede is NULL, the filter falls back to contact and year
                ' alone. The copy then overwrites whichever matching row the cursor returns first.
                If Not IsDBNull(rrcd0.Fields("ComodoAutoNumberSede").Value) Then sSql = sSql & vbCrLf & " and ComodoAutoNumberSede = " & rrcd0.Fields("ComodoAutoNumberSede").Value
                ' This lookup runs on cn, not cDest. Every row in rrcd0 has the same contact and
                ' year, so the lookup also matches on ComodoAutoNumberSede; each pass overwrites
                ' the row with that key, or adds a row when none matches.
                rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                ' No matching row means a new one is added. Otherwise the fields below overwrite
                ' the current, first-matched row in place.
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If
                ' Every column is copied, including NULLs, so the target row ends up as a full
                ' replica of the source row.
                rrcd1.Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
                rrcd1.Fields("Tipo1").Value = rrcd0.Fields("Tipo1").Value
                rrcd1.Fields("cognome").Value = rrcd0.Fields("cognome").Value
                rrcd1.Fields("nome").Value = rrcd0.Fields("nome").Value
                rrcd1.Fields("IdFunzione").Value = rrcd0.Fields("IdFunzione").Value
                rrcd1.Fields("salario").Value = rrcd0.Fields("salario").Value
                rrcd1.Fields("DataContratto").Value = rrcd0.Fields("DataContratto").Value
                rrcd1.Fields("DurataContratto").Value = rrcd0.Fields("DurataContratto").Value
                rrcd1.Fields("DataFunzione").Value = rrcd0.Fields("DataFunzione").Value
                rrcd1.Fields("IdTipoContributo").Value = rrcd0.Fields("IdTipoContributo").Value
                rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
                rrcd1.Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
                rrcd1.Fields("DataStart").Value = rrcd0.Fields("DataStart").Value
                rrcd1.Fields("DataFine").Value = rrcd0.Fields("DataFine").Value
                rrcd1.Fields("Anno").Value = rrcd0.Fields("Anno").Value
                rrcd1.Fields("SalarioPagato").Value = rrcd0.Fields("SalarioPagato").Value
                rrcd1.Fields("Diaria").Value = rrcd0.Fields("Diaria").Value
                rrcd1.Fields("Giorni").Value = rrcd0.Fields("Giorni").Value
                rrcd1.Fields("DiariaMax").Value = rrcd0.Fields("DiariaMax").Value
                rrcd1.Fields("ImportoNetto").Value = rrcd0.Fields("ImportoNetto").Value
                rrcd1.Fields("DataProrogata").Value = rrcd0.Fields("DataProrogata").Value
                rrcd1.Fields("CessateFunzioni").Value = rrcd0.Fields("CessateFunzioni").Value
                rrcd1.Fields("Donazione").Value = rrcd0.Fields("Donazione").Value
                rrcd1.Fields("ContrMae").Value = rrcd0.Fields("ContrMae").Value
                rrcd1.Fields("Annullamento").Value = rrcd0.Fields("Annullamento").Value
                rrcd1.Fields("idTipoContatto").Value = rrcd0.Fields("idTipoContatto").Value
                rrcd1.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                rrcd1.Fields("Assicurazione").Value = rrcd0.Fields("Assicurazione").Value
                rrcd1.Fields("Tasso").Value = rrcd0.Fields("Tasso").Value
                rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value
                rrcd1.Fields("importo").Value = rrcd0.Fields("importo").Value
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
                ' Update commits either the new row or the edits to the existing one.
                rrcd1.Update()
                ' ADO raises an error if a recordset is closed while an edit is pending. Any edit
                ' still open after Update is therefore cancelled first.
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                ' Closing rrcd1 lets the same object be reopened with the next row's query on the
                ' following pass.
                rrcd1.Close()
                ' Keeps the bar within its range when accumulated steps overshoot. For example,
                ' with Maximum 100 and 3 rows, c1 = 33.33…, and rounding can push the third sum
                ' slightly past 100. In that case i restarts from 0 before stepping.
                If i + c1 > ImportaParziale.ProgressBar1.Maximum Then
                    i = 0
                End If
                i = i + c1
                ImportaParziale.ProgressBar1.Value = i
                rrcd0.MoveNext()
            Loop
            ' rrcd0 was opened on cDest, so it is closed before the connection.
            rrcd0.Close()
            cDest.Close()
        End If
        ' Leaves before the handler label so a successful run does not fall into the error path.
        Exit Sub
' Every error shows its message, closes what is still open and leaves the sub, so the remaining
' steps do not run after a failure.
errorHandler:
        MsgBox(Err.Description)
        ' An error during the field copy leaves rrcd1 open in edit mode. The pending edit is
        ' cancelled before Close, for the same reason as inside the loop.
        If rrcd1.State <> ADODB.ObjectStateEnum.adStateClosed Then
            If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
        If rrcd0.State <> ADODB.ObjectStateEnum.adStateClosed Then rrcd0.Close()
        ' The connection is closed only if it was actually opened, which happens only on the
        ' errorImp branch.
        If cDest IsNot Nothing AndAlso cDest.State <> ADODB.ObjectStateEnum.adStateClosed Then cDest.Close()
    End Sub
End Module
