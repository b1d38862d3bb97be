Imports ADODB
Partial Module ImportaInHq1

    ''' <summary>
    ''' Copies ProgetiTipoSpesa rows (ID, Descrizione) from DbSource into DbOut, first with a single
    ''' set-based insert of missing IDs; only when errorImp is set after it does a row-by-row copy
    ''' from CnS into cn run.
    ''' </summary>
    Public Sub Import_ProgetiTipoSpesa(ByRef DbOut As String, ByRef DbSource As String)

        Dim maxstep As Double
        Dim passo As Double
        Dim stepp As Double

        On Error GoTo errori

        Err.Clear()

        sSql = ""

        ' inserimento se non ci sono
        sSql = sSql & vbCrLf & "INSERT INTO [" & Replace(DbOut, "]", "]]") & "].[dbo].[ProgetiTipoSpesa] ("
        sSql = sSql & vbCrLf & "ID"
        sSql = sSql & vbCrLf & " ,Descrizione"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "ID"
        sSql = sSql & vbCrLf & " ,Descrizione"
        sSql = sSql & vbCrLf & " from [" & Replace(DbSource, "]", "]]") & "].[dbo].[ProgetiTipoSpesa]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " NOT Exists ( select ID  "
        sSql = sSql & vbCrLf & " from [" & Replace(DbOut, "]", "]]") & "].[dbo].[ProgetiTipoSpesa]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " ID = [" & Replace(DbSource, "]", "]]") & "].[dbo].[ProgetiTipoSpesa].ID"
        sSql = sSql & vbCrLf & ")"


        CreaEseguiSpImport(sSql)

        ' errorImp False means the set-based insert worked, so the row-by-row fallback is skipped.
        If errorImp Then
        Else
            GoTo Aggiornasyn
        End If

        CnS.Open(StringaSynchro)

        sSql = "select * from ProgetiTipoSpesa"
        rrcd0.Open(sSql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            ImportaParziale.Comunica.Text = "ProgetiTipoSpesa"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            rrcd0.MoveLast()
            ' Each record moves the bar by an equal share of its Maximum, e.g. Maximum 100 with 4
            ' records gives 25, 50, 75, 100.
            maxstep = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            stepp = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = CInt(stepp)
        End If

        While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF

            sSql = "select * from "
            sSql = sSql & vbCrLf & " ProgetiTipoSpesa"
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " ID = " & rrcd0.Fields("id").Value

            rrcd1.Open(sSql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            ' An ID not found in the target gets a new row, while a found one is overwritten with
            ' the source description, so running again updates rather than duplicates.
            If rrcd1.EOF Then

                rrcd1.AddNew()

            End If

            rrcd1.Fields("id").Value = rrcd0.Fields("id").Value
            rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value
            rrcd1.Update()
            ' Discards any change that Update left pending before the recordset is closed.
            If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()

            rrcd1.Close()

            passo = stepp + maxstep
            ' If the next step would pass Maximum, stepp restarts so the assigned Value stays
            ' within the bar's range.
            If passo > ImportaParziale.ProgressBar1.Maximum Then
                stepp = 0
            End If
            stepp = stepp + maxstep

            ImportaParziale.ProgressBar1.Value = CInt(stepp)
            rrcd0.MoveNext()
        End While
        rrcd0.Close()

        CnS.Close()

Aggiornasyn:
        ' Reached after either path finishes, while any error jumps past this to errori.
        AggiornaSynchro(Identificasede.Id_SedeGlobale, "Import in " & DbOut & " Progetti - Tipi di Oneri", "")

        Exit Sub
errori:
        MsgBox(Err.Description)
        ' After the message the open objects are closed and the sub ends, so the synchronization step is
        ' not recorded.
        ChiudiRecordsetImportHq1()
        Exit Sub
    End Sub

End Module
