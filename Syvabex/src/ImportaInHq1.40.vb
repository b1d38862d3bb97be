' Copies staff rows (Personale) from a source database into a target one in two passes. First, a
' single INSERT…SELECT built as text adds every source row whose ComodoAutoNumberSede is not yet
' in the target. Then, only when the shared flag errorImp is True, the rows of one contact and
' year are read through a separate connection and written row by row into the recordset opened on
' cn, updating a match or adding a new row. A progress bar on ImportaParziale advances once per
' row. The SQL text, both recordsets and cn are kept outside the sub and shared with other code,
' so each must be closed before it is reused.
Imports ADODB
Imports Syvabex.Variabili
Imports Syvabex.ModuliUniversali
Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports System.Windows.Forms

Partial Module ImportaInHq1
    Sub Import_Personale(ByRef DbOut As String, ByRef DbSource As String, ByRef C_Contatto As Double, ByRef Anno As Int16)
        ' Any failing statement shows its message, closes what is still open and leaves the sub, so
        ' a failed insert, open or update stops the remaining steps.
        On Error GoTo err_

        ' Progress-bar step: the bar's Maximum divided by the number of rows to copy.
        Dim i As Double
        ' Running progress value. It is Double so the fractional steps add up before being handed
        ' to the bar.
        Dim flag As Double
        Err.Clear()
        Ssql = ""
        ' Doubling any "]" keeps the database name inside its bracket quoting; the same escaping
        ' is applied to every database name below.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(DbOut, "]", "]]") & "].[dbo].[Personale] ("
        Ssql = Ssql & vbCrLf & "idProgetto"
        Ssql = Ssql & vbCrLf & " ,Tipo1"
        Ssql = Ssql & vbCrLf & " ,Cognome"
        Ssql = Ssql & vbCrLf & " ,Nome"
        Ssql = Ssql & vbCrLf & " ,IdFunzione"
        Ssql = Ssql & vbCrLf & " ,Salario"
        Ssql = Ssql & vbCrLf & " ,DataContratto"
        Ssql = Ssql & vbCrLf & " ,DurataContratto"
        Ssql = Ssql & vbCrLf & " ,DataFunzione"
        Ssql = Ssql & vbCrLf & " ,IdTipoContributo"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,idContatto"
        Ssql = Ssql & vbCrLf & " ,Datastart"
        Ssql = Ssql & vbCrLf & " ,DataFine"
        Ssql = Ssql & vbCrLf & " ,Anno"
        Ssql = Ssql & vbCrLf & " ,SalarioPagato"
        Ssql = Ssql & vbCrLf & " ,Diaria"
        Ssql = Ssql & vbCrLf & " ,Giorni"
        Ssql = Ssql & vbCrLf & " ,DiariaMax"
        Ssql = Ssql & vbCrLf & " ,ImportoNetto"
        Ssql = Ssql & vbCrLf & " ,DataProrogata"
        Ssql = Ssql & vbCrLf & " ,CessateFunzioni"
        Ssql = Ssql & vbCrLf & " ,Donazione"
        Ssql = Ssql & vbCrLf & " ,ContrMae"
        Ssql = Ssql & vbCrLf & " ,Annullamento"
        Ssql = Ssql & vbCrLf & " ,idTipoContatto"
        Ssql = Ssql & vbCrLf & " ,idValuta"
        Ssql = Ssql & vbCrLf & " ,idConto"
        Ssql = Ssql & vbCrLf & " ,Assicurazione"
        Ssql = Ssql & vbCrLf & " ,tasso"
        Ssql = Ssql & vbCrLf & " ,idsede"
        Ssql = Ssql & vbCrLf & " ,Importo"
        Ssql = Ssql & vbCrLf & " ,Precedente"
        Ssql = Ssql & vbCrLf & " ,Mese1"
        Ssql = Ssql & vbCrLf & " ,Mese2"
        Ssql = Ssql & vbCrLf & " ,Mese3"
        Ssql = Ssql & vbCrLf & " ,Mese4"
        Ssql = Ssql & vbCrLf & " ,Mese5"
        Ssql = Ssql & vbCrLf & " ,Mese6"
        Ssql = Ssql & vbCrLf & " ,Mese7"
        Ssql = Ssql & vbCrLf & " ,Mese8"
        Ssql = Ssql & vbCrLf & " ,Mese9"
        Ssql = Ssql & vbCrLf & " ,Mese10"
        Ssql = Ssql & vbCrLf & " ,Mese11"
        Ssql = Ssql & vbCrLf & " ,Mese12"
        Ssql = Ssql & vbCrLf & " ,Successivo"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "idProgetto"
        Ssql = Ssql & vbCrLf & " ,Tipo1"
        Ssql = Ssql & vbCrLf & " ,Cognome"
        Ssql = Ssql & vbCrLf & " ,Nome"
        Ssql = Ssql & vbCrLf & " ,IdFunzione"
        Ssql = Ssql & vbCrLf & " ,Salario"
        Ssql = Ssql & vbCrLf & " ,DataContratto"
        Ssql = Ssql & vbCrLf & " ,DurataContratto"
        Ssql = Ssql & vbCrLf & " ,DataFunzione"
        Ssql = Ssql & vbCrLf & " ,IdTipoContributo"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,idContatto"
        Ssql = Ssql & vbCrLf & " ,Datastart"
        Ssql = Ssql & vbCrLf & " ,DataFine"
        Ssql = Ssql & vbCrLf & " ,Anno"
        Ssql = Ssql & vbCrLf & " ,SalarioPagato"
        Ssql = Ssql & vbCrLf & " ,Diaria"
        Ssql = Ssql & vbCrLf & " ,Giorni"
        Ssql = Ssql & vbCrLf & " ,DiariaMax"
        Ssql = Ssql & vbCrLf & " ,ImportoNetto"
        Ssql = Ssql & vbCrLf & " ,DataProrogata"
        Ssql = Ssql & vbCrLf & " ,CessateFunzioni"
        Ssql = Ssql & vbCrLf & " ,Donazione"
        Ssql = Ssql & vbCrLf & " ,ContrMae"
        Ssql = Ssql & vbCrLf & " ,Annullamento"
        Ssql = Ssql & vbCrLf & " ,idTipoContatto"
        Ssql = Ssql & vbCrLf & " ,idValuta"
        Ssql = Ssql & vbCrLf & " ,idConto"
        Ssql = Ssql & vbCrLf & " ,Assicurazione"
        Ssql = Ssql & vbCrLf & " ,tasso"
        Ssql = Ssql & vbCrLf & " ,idsede"
        Ssql = Ssql & vbCrLf & " ,Importo"
        Ssql = Ssql & vbCrLf & " ,Precedente"
        Ssql = Ssql & vbCrLf & " ,Mese1"
        Ssql = Ssql & vbCrLf & " ,Mese2"
        Ssql = Ssql & vbCrLf & " ,Mese3"
        Ssql = Ssql & vbCrLf & " ,Mese4"
        Ssql = Ssql & vbCrLf & " ,Mese5"
        Ssql = Ssql & vbCrLf & " ,Mese6"
        Ssql = Ssql & vbCrLf & " ,Mese7"
        Ssql = Ssql & vbCrLf & " ,Mese8"
        Ssql = Ssql & vbCrLf & " ,Mese9"
        Ssql = Ssql & vbCrLf & " ,Mese10"
        Ssql = Ssql & vbCrLf & " ,Mese11"
        Ssql = Ssql & vbCrLf & " ,Mese12"
        Ssql = Ssql & vbCrLf & " ,Successivo"
        Ssql = Ssql & vbCrLf & " from [" & Replace(DbSource, "]", "]]") & "].[dbo].[Personale]"
        Ssql = Ssql & vbCrLf & " where "
        ' Correlated test against the outer source row. A row is skipped when its
        ' ComodoAutoNumberSede already exists in the target. A NULL key never compares equal, so
        ' rows with a NULL key are inserted again on every run.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede  "
        Ssql = Ssql & vbCrLf & " from [" & Replace(DbOut, "]", "]]") & "].[dbo].[Personale]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " ComodoAutoNumberSede = [" & Replace(DbSource, "]", "]]") & "].[dbo].[Personale].ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & ")"
        ' The statement text is handed to CreaEseguiSpImport to run. The second pass depends on
        ' errorImp, which is read right after this call.
        CreaEseguiSpImport(Ssql)
        ' Declared before the branch and the error handler, so the handler can test and close it.
        ' If the error happens before this line runs, cn0 is still Nothing, and the handler checks
        ' for that.
        Dim cn0 As New ADODB.Connection

        ' The row-by-row pass runs only when errorImp is True at this point. Otherwise the sub
        ' ends after the bulk insert.
        If errorImp = True Then

            cn0.Open(StringaSynchro)


            Ssql = "select * from Personale"
            Ssql = Ssql & vbCrLf & " where "
            ' Both values are concatenated as bare numbers, so this selects every source row of
            ' one contact and one year.
            Ssql = Ssql & vbCrLf & " idcontatto = " & C_Contatto
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " anno = " & Anno
            ' A keyset cursor is used so that RecordCount is known after MoveLast, which the step
            ' size needs.
            rrcd0.Open(Ssql, cn0, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' With no rows the bar is left untouched and the loop below exits at once.
            If rrcd0.EOF = False Then
                ImportaParziale.Comunica.Text = "Personale"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                ' Example: Maximum 100 and 3 rows give i = 33.33, so the bar shows about 33, 67
                ' and 100.
                i = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                flag = 0
                ' Moves back to the first row after MoveLast so the loop starts from the
                ' beginning.
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = flag
            End If
            ' The loop also stops if rrcd0 is no longer open, instead of reading EOF on a closed
            ' recordset.
            Do Until rrcd0.State <> ADODB.ObjectStateEnum.adStateOpen OrElse rrcd0.EOF



                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " Personale"
                Ssql = Ssql & vbCrLf & " where "
                ' Each lookup uses the current row's own contact and year, not the sub's
                ' parameters.
                Ssql = Ssql & vbCrLf & " idContatto = " & rrcd0.Fields("idContatto").Value
                Ssql = Ssql & vbCrLf & " and "
                Ssql = Ssql & vbCrLf & " anno = " & rrcd0.Fields("Anno").Value
                ' When the source key is NULL, only contact and year filter the target. The first
                ' matching row in that set is then the one overwritten.
                If Not IsDBNull(rrcd0.Fields("ComodoAutoNumberSede").Value) Then Ssql = Ssql & vbCrLf & " and ComodoAutoNumberSede = " & rrcd0.Fields("ComodoAutoNumberSede").Value

                ' The target row is matched by contact, year and ComodoAutoNumberSede, through the
                ' connection cn. If one exists, its fields are overwritten; otherwise a new row is
                ' added, so several staff rows of one contact and year are each kept.
                rrcd1.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' No match means a new row is added. Otherwise the assignments below edit the
                ' current record in place.
                If rrcd1.EOF = True Then
                    rrcd1.AddNew()
                End If
                ' Every column of the bulk insert is copied one for one, including the key fields
                ' used for matching. A column added to one list must be added to the other as
                ' well.
                rrcd1.Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
                rrcd1.Fields("Tipo1").Value = rrcd0.Fields("Tipo1").Value
                rrcd1.Fields("cognome").Value = rrcd0.Fields("cognome").Value
                rrcd1.Fields("Nome").Value = rrcd0.Fields("Nome").Value
                rrcd1.Fields("IdFunzione").Value = rrcd0.Fields("IdFunzione").Value
                rrcd1.Fields("Salario").Value = rrcd0.Fields("Salario").Value
                rrcd1.Fields("DataContratto").Value = rrcd0.Fields("DataContratto").Value
                rrcd1.Fields("DurataContratto").Value = rrcd0.Fields("DurataContratto").Value
                rrcd1.Fields("DataFunzione").Value = rrcd0.Fields("DataFunzione").Value
                rrcd1.Fields("IdTipoContributo").Value = rrcd0.Fields("IdTipoContributo").Value
                rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
                rrcd1.Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
                rrcd1.Fields("Datastart").Value = rrcd0.Fields("Datastart").Value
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
                rrcd1.Fields("Mese1").Value = rrcd0.Fields("Mese1").Value
                rrcd1.Fields("Mese2").Value = rrcd0.Fields("Mese2").Value
                rrcd1.Fields("Mese3").Value = rrcd0.Fields("Mese3").Value
                rrcd1.Fields("Mese4").Value = rrcd0.Fields("Mese4").Value
                rrcd1.Fields("Mese5").Value = rrcd0.Fields("Mese5").Value
                rrcd1.Fields("Mese6").Value = rrcd0.Fields("Mese6").Value
                rrcd1.Fields("Mese7").Value = rrcd0.Fields("Mese7").Value
                rrcd1.Fields("Mese8").Value = rrcd0.Fields("Mese8").Value
                rrcd1.Fields("Mese9").Value = rrcd0.Fields("Mese9").Value
                rrcd1.Fields("Mese10").Value = rrcd0.Fields("Mese10").Value
                rrcd1.Fields("Mese11").Value = rrcd0.Fields("Mese11").Value
                rrcd1.Fields("Mese12").Value = rrcd0.Fields("Mese12").Value
                rrcd1.Fields("Successivo").Value = rrcd0.Fields("Successivo").Value


                ' Writes the new or edited row through cn. A failure here jumps to err_, which
                ' stops the remaining rows.
                rrcd1.Update()
                ' If the record is still in edit mode after Update, its pending changes are
                ' discarded so the Close below does not fail on them.
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()

                ' rrcd1 is reopened with new SQL for every source row, so it must be closed here
                ' each time.
                rrcd1.Close()

                ' If the next step would pass Maximum, the running value restarts from zero, so
                ' the bar's Value never goes past its Maximum.
                If flag + i > ImportaParziale.ProgressBar1.Maximum Then flag = 0
                flag = flag + i
                ImportaParziale.ProgressBar1.Value = flag
                rrcd0.MoveNext()
            Loop

            ' Closes the shared source recordset and its own connection. cn is left open for other
            ' code.
            rrcd0.Close()
            cn0.Close()

        End If

        ' Leaves the sub on success so the handler below is not run.
        Exit Sub
err_:
        ' Shows the failure text, then releases whatever is still open so later imports can reuse
        ' the shared recordsets.
        MsgBox(Err.Description)
        ' rrcd1 may be mid-edit when the failure comes from a field write or from Update. Its
        ' pending changes are cancelled first so Close can succeed.
        If rrcd1.State <> ObjectStateEnum.adStateClosed Then
            If rrcd1.EditMode <> EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
        If rrcd0.State <> ObjectStateEnum.adStateClosed Then rrcd0.Close()
        ' Closed only if it was created and opened, because the failure may come from the bulk
        ' insert or from cn0.Open itself.
        If cn0 IsNot Nothing AndAlso cn0.State <> ObjectStateEnum.adStateClosed Then cn0.Close()
    End Sub
End Module
