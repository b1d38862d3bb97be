' Copies currency rows from the synchro connection CnS and the source database into the
' headquarters connection cn and the output database, keeping their ids consistent. Import_valute
' matches currencies by description, inserts the missing ones and, when a description already
' exists under another id, calls SostituisciidValuta to rewrite that id across the synchro tables
' before saving the new id on the synchro row. Import_valuteLoco first runs one cross-database
' INSERT…SELECT through CreaEseguiSpImport and copies row by row only when errorImp is set
' afterwards. All three routines share module-level state: sSql, the recordsets rrcd0 and rrcd1,
' CnS, the ImportaParziale progress form and the Id_SedeGlobale / Is_Coordinamento filters.
Partial Module ImportaInHq1
    ''' <summary>
    ''' Brings branch currencies from the synchro database (CnS) into the headquarters database
    ''' (cn), matching them by description. When a description already exists under another id, the
    ''' branch id is remapped to the headquarters id. Each error is shown, then the open recordsets
    ''' and CnS are closed and the import of this table stops.
    ''' </summary>
    Public Sub Import_valute(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo errori
        Err.Clear()
        Dim Counter As Double
        Dim Quanti As Double

        ' CnS is opened here and closed on every exit path below: the early Exit Sub, the normal
        ' end and the error handler.
        CnS.Open(StringaSynchro)
        sSql = "select * from valute"
        ' With Id_SedeGlobale equal to 1, only rows with idsedelocale greater than 1 are read.
        If Id_SedeGlobale = 1 Then
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " idsedelocale > 1 "

        End If

        ' The empty branch leaves the query unchanged for a coordinating site importing its own
        ' rows.
        If Is_Coordinamento And Id_sede = Id_SedeGlobale Then

        ElseIf Is_Coordinamento And Id_sede <> Id_SedeGlobale And Id_SedeGlobale <> 1 Then
            ' This branch needs Id_SedeGlobale other than 1, so it never adds a second WHERE after
            ' the one above. It also excludes the site's own rows.
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
        End If

        rrcd0.Open(sSql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' If the recordset is still closed, the sub returns without a progress display or a
        ' synchro log entry.
        If rrcd0.State = ADODB.ObjectStateEnum.adStateClosed Then CnS.Close() : Exit Sub
        If Not rrcd0.EOF Then
            ImportaParziale.Comunica.Text = "valute"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            ' MoveLast fills RecordCount for the keyset cursor. Quanti is the progress step per
            ' row. For example, a Maximum of 100 with 8 rows gives 12.5.
            rrcd0.MoveLast()
            Quanti = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            Counter = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = Counter
        End If

        Do While Not rrcd0.EOF


            sSql = "select * from "
            sSql = sSql & vbCrLf & " valute"
            sSql = sSql & vbCrLf & " where "
            ' Doubling single quotes keeps a description such as O'x a valid SQL literal.
            ' Appending "" turns a Null into an empty string.
            sSql = sSql & vbCrLf & " Descrizione = '" & Replace(rrcd0.Fields("descrizione").Value & "", "'", "''") & "'"

            Dim vecchiaValutaId As Double
            ' The synchro id is saved before the lookup, because rrcd0's id may be overwritten
            ' below.
            vecchiaValutaId = rrcd0.Fields("id").Value


            rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            Dim NuovaValutaId As Double
            ' When no headquarters row has this description, a row is added with the synchro id
            ' and idsede forced to 1.
            If rrcd1.EOF Then
                rrcd1.AddNew()
                rrcd1.Fields("id").Value = rrcd0.Fields("id").Value
                rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value
                rrcd1.Fields("idsede").Value = 1
                rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value

                rrcd1.Update()
            Else
                ' A matching description under another id triggers a remap. For example, synchro
                ' id 7 and headquarters id 3: references to 7 in the synchro tables become 3, then
                ' this synchro row's id is set to 3.
                NuovaValutaId = rrcd1.Fields("id").Value
                If NuovaValutaId <> vecchiaValutaId Then
                    SostituisciidValuta(vecchiaValutaId, NuovaValutaId)
                    rrcd0.Fields("id").Value = rrcd1.Fields("id").Value
                    rrcd0.Update()
                End If
            End If

            rrcd1.Update()
            ' Any edit still pending is cancelled so that Close does not run with an open edit.
            If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()

            ' Counter restarts at 0 when the next step would pass Maximum, which keeps
            ' ProgressBar1.Value in range.
            If Counter + Quanti > ImportaParziale.ProgressBar1.Maximum Then Counter = 0
            Counter = Counter + Quanti
            ImportaParziale.ProgressBar1.Value = Counter
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        CnS.Close()
        ' The synchro log entry is written only when the loop completes without an error.
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Valute", "")
        Exit Sub
' The handler shows the error, cancels pending edits, closes whatever is still open and ends the
' sub, so no log entry is written.
errori:
        MsgBox(Err.Description)
        If rrcd1.State <> ADODB.ObjectStateEnum.adStateClosed Then
            If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
        If rrcd0.State <> ADODB.ObjectStateEnum.adStateClosed Then
            If rrcd0.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd0.CancelUpdate()
            rrcd0.Close()
        End If
        If CnS.State <> ADODB.ObjectStateEnum.adStateClosed Then CnS.Close()
        Exit Sub
    End Sub
    Public Sub SostituisciidValuta(ByRef idOr As Double, ByRef IdNew As Double)
        On Error GoTo errori
        ' Nothing is rewritten unless Id_SedeGlobale is 1. The caller must already have CnS open,
        ' because every UPDATE runs on it.
        If Id_SedeGlobale <> 1 Then Exit Sub
        ' IdOld keeps the previous id on the ValuteLoco row, so the link to the branch id survives
        ' the remap.
        CnS.Execute("Update  ValuteLoco set Id = " & IdNew & ",  IdOld = " & idOr & " where id = " & idOr)
        ' Each statement moves one table's currency column from idOr to IdNew. Both ids are
        ' concatenated into the SQL as numbers.
        CnS.Execute("Update  AcquistiPagamenti set IdValuta = " & IdNew & " where idValuta = " & idOr)
        CnS.Execute("Update  BancheSedi set IdValuta = " & IdNew & " where idValuta = " & idOr)
        CnS.Execute("Update  BudgetOng set IdValuta = " & IdNew & " where idValuta = " & idOr)
        CnS.Execute("Update  BudgetsMae set IdValuta = " & IdNew & " where idValuta = " & idOr)
        CnS.Execute("Update  bustetesta set IdValuta = " & IdNew & " where idValuta = " & idOr)
        CnS.Execute("Update  BusteTestaPagamento set IdValuta = " & IdNew & " where idValuta = " & idOr)
        ' CambiFissi holds two currency columns, so both IdValuta and IdValutaReport are remapped.
        CnS.Execute("Update  CambiFissi  set IdValuta = " & IdNew & " where idValuta = " & idOr)
        CnS.Execute("Update  CambiFissi  set IdValutaReport = " & IdNew & " where IdValutaReport = " & idOr)
        CnS.Execute("Update  cambistati set IdValuta = " & IdNew & " where idValuta = " & idOr)
        CnS.Execute("Update  CambiUic set IdValuta = " & IdNew & " where idValuta = " & idOr)
        CnS.Execute("Update  CambiUn set IdValuta = " & IdNew & " where idValuta = " & idOr)
        CnS.Execute("Update  cashbalance set IdValuta = " & IdNew & " where idValuta = " & idOr)
        CnS.Execute("Update  Cespiti set IdValuta = " & IdNew & " where idValuta = " & idOr)
        CnS.Execute("Update  CespitiAmmortamenti set IdValuta = " & IdNew & " where idValuta = " & idOr)
        CnS.Execute("Update  CespitiGareOfferte set IdValuta = " & IdNew & " where idValuta = " & idOr)
        CnS.Execute("Update  CespitiOfferte set IdValuta = " & IdNew & " where idValuta = " & idOr)
        CnS.Execute("Update  ControlloProceduraAcquisti set IdValuta = " & IdNew & " where idValuta = " & idOr)
        CnS.Execute("Update  NotaIntestazione set IdValuta = " & IdNew & " where idValuta = " & idOr)
        CnS.Execute("Update  NoteDiDebito set IdValuta = " & IdNew & " where idValuta = " & idOr)
        CnS.Execute("Update  partitadoppia set IdValuta = " & IdNew & " where idValuta = " & idOr)
        CnS.Execute("Update  partitadoppiaExtra set IdValuta = " & IdNew & " where idValuta = " & idOr)
        CnS.Execute("Update  PercipientiTesta set IdValuta = " & IdNew & " where idValuta = " & idOr)
        CnS.Execute("Update  PercipientiTestaPagamento set IdValuta = " & IdNew & " where idValuta = " & idOr)
        CnS.Execute("Update  PrevisionaleAnno set IdValuta = " & IdNew & " where idValuta = " & idOr)
        CnS.Execute("Update  PrevisionaleDebiti set IdValuta = " & IdNew & " where idValuta = " & idOr)
        ' In progetti only IdValutaReport refers to a currency.
        CnS.Execute("Update  progetti    set IdValutaReport = " & IdNew & " where IdValutaReport = " & idOr)
        CnS.Execute("Update  ProgettiReports set IdValuta = " & IdNew & " where idValuta = " & idOr)
        CnS.Execute("Update  ProventiPartners set IdValuta = " & IdNew & " where idValuta = " & idOr)
        ' This log entry uses IdSource rather than Id_SedeGlobale.
        AggiornaSynchro(IdSource, "Import -  Aggiornamento Codici Valuta  prima di importare il resto", "")
        Exit Sub
' Resume Next shows the error and continues with the next statement, so a failing table does not
' stop the remaining updates.
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    Public Sub Import_valuteLoco(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo errori
        Err.Clear()
        Dim Counter As Double
        Dim Quanti As Double

        ' A single set-based INSERT…SELECT between the databases named by DbOut and DbSource is
        ' tried first.
        sSql = ""

        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[valuteLoco] ("
        sSql = sSql & vbCrLf & "Id"
        sSql = sSql & vbCrLf & " ,IdOld"
        sSql = sSql & vbCrLf & " ,Descrizione"
        sSql = sSql & vbCrLf & " ,IdSede"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " )"

        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "Id"
        sSql = sSql & vbCrLf & " ,IdOld"
        sSql = sSql & vbCrLf & " ,Descrizione"
        sSql = sSql & vbCrLf & " ,IdSede"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"


        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[valuteLoco]"
        ' WHERE is always present. Each optional filter ends with "and", so the NOT EXISTS clause
        ' always completes the condition.
        sSql = sSql & vbCrLf & " where "
        If Id_SedeGlobale = 1 Then
            sSql = sSql & vbCrLf & " idsedelocale > 1 "
            sSql = sSql & vbCrLf & " and "

        End If
        ' This filter is added even when the Id_SedeGlobale = 1 filter was already added. The two
        ' conditions are then simply combined with AND.
        If Is_Coordinamento And Id_SedeGlobale <> Id_sede Then
            sSql = sSql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            sSql = sSql & vbCrLf & " and "

        End If
        ' Rows whose (Id, IdSede) pair already exists in the target are skipped, so running the
        ' import again adds no duplicates.
        sSql = sSql & vbCrLf & " NOT Exists ( select ID  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[valuteLoco]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " ID = [" & DbSource & "].[dbo].[valuteLoco].Id"
        sSql = sSql & vbCrLf & " AND "
        sSql = sSql & vbCrLf & " IdSede = [" & DbSource & "].[dbo].[valuteLoco].IdSede"
        sSql = sSql & vbCrLf & ")"

        CreaEseguiSpImport(sSql)

        ' The row-by-row copy runs only when errorImp is true after CreaEseguiSpImport.
        If errorImp = True Then

            CnS.Open(StringaSynchro)
            sSql = "select * from valuteLoco"
            If Id_SedeGlobale = 1 Then
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " idsedelocale > 1"

            End If
            ' Unlike the INSERT filter above, this condition also requires Id_SedeGlobale other
            ' than 1, which avoids a second WHERE.
            If Is_Coordinamento And Id_SedeGlobale <> Id_sede And Id_SedeGlobale <> 1 Then
                sSql = sSql & vbCrLf & " where idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            End If
            rrcd0.Open(sSql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "valuteLoco"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                Quanti = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                Counter = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = Counter
            End If
            ' The loop also checks State, because an error resumed by the handler can leave rrcd0
            ' closed.
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
                sSql = "select * from "
                sSql = sSql & vbCrLf & " valuteLoco"
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " ID = " & rrcd0.Fields("ID").Value
                sSql = sSql & vbCrLf & " AND "
                sSql = sSql & vbCrLf & " IDSede = " & rrcd0.Fields("IDSede").Value
                rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                ' This is an upsert keyed on ID and IDSede. An existing row is overwritten field
                ' by field; otherwise a new row is added.
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If

                rrcd1.Fields("id").Value = rrcd0.Fields("id").Value
                rrcd1.Fields("idold").Value = rrcd0.Fields("idold").Value
                rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value
                rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value
                rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value


                rrcd1.Update()

                rrcd1.Close()
                If Counter + Quanti > ImportaParziale.ProgressBar1.Maximum Then Counter = 0
                Counter = Counter + Quanti
                ImportaParziale.ProgressBar1.Value = Counter
                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If
        ' The log entry is written after either path, including after errors that were resumed.
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Valute Disponibili per Sede", "")
        Exit Sub
' Errors are shown and then skipped with Resume Next, so the import keeps going at the next
' statement.
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Module
