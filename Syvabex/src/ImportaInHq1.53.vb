' Merges currency rows from the synchro database, opened on CnS, into the destination database on
' cn, matching rows by description. A source description missing from the destination gets a new
' destination row whose id is one above the current highest. Whenever the matched ids differ,
' SostituisciidValuta rewrites that currency id across the synchro database's referencing tables,
' and then the source row takes the destination id. Both procedures share module-level connections
' and recordsets, and SostituisciidValuta needs CnS already open, as Import_valute leaves it.
' Progress is shown on the ImportaParziale form, and each run is logged through AggiornaSynchro.
Partial Module ImportaInHq1

    Public Sub Import_valute(ByRef DbOut As String, ByRef DbSource As String)

        Dim Primo As Double
        Dim Step1 As Double

        On Error GoTo Trappola


        Err.Clear()
        ' Rows with a null id or description are removed first, so the description match and the
        ' id renumbering only ever see complete rows.
        CnS.Open(StringaSynchro)

        CnS.Execute("Delete from valute where id is null")
        CnS.Execute("Delete from valute where Descrizione is null")


        Ssql = "select * from valute"
        ' Only one of the two filters can add a WHERE clause, because the second one requires
        ' Id_SedeGlobale <> 1. With Id_SedeGlobale = 1, only rows from local sites above 1 are
        ' read. A coordinating site that is not the current one also excludes its own rows.
        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 "
        End If

        If F_Coordinamento(Id_SedeGlobale) And Id_sede = Id_SedeGlobale Then
        ElseIf F_Coordinamento(Id_SedeGlobale) And Not (Id_sede = Id_SedeGlobale) And Id_SedeGlobale <> 1 Then
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
        End If

        rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' If the recordset did not open, the synchro connection is closed and nothing is imported.
        If rrcd0.State = ADODB.ObjectStateEnum.adStateClosed Then CnS.Close() : Exit Sub

        If Not rrcd0.EOF Then
            ImportaParziale.Comunica.Text = "valute"
            ImportaParziale.Refresh()

            ImportaParziale.ProgressBar1.Visible = True


            ' MoveLast makes RecordCount reliable on the keyset cursor. The step is the bar
            ' maximum divided by the row count, e.g. 100 / 40 = 2.5 per row.
            rrcd0.MoveLast()
            Step1 = (ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount)


            Primo = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = Primo


        End If



        Do While Not rrcd0.EOF

            Ssql = "select * from "
            Ssql = Ssql & vbCrLf & " valute"
            Ssql = Ssql & vbCrLf & " where "
            ' Doubling single quotes keeps a description such as an apostrophe-bearing name inside
            ' the SQL literal, and & "" turns a Null into an empty string.
            Ssql = Ssql & vbCrLf & " Descrizione = '" & Replace(rrcd0.Fields("descrizione").Value & "", "'", "''") & "'"

            ' The lookup runs against the destination connection cn, not CnS.
            rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If rrcd1.EOF Then
                rrcd1.AddNew()
                ' With ids in descending order, the first row holds the highest id, so a highest
                ' id of 12 gives the new row id 13.
                rrcd3.Open("select * from valute order by id desc", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                rrcd1.Fields("id").Value = rrcd3.Fields("id").Value + 1
                rrcd3.Close()

                rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value
                rrcd1.Fields("idsede").Value = 1
                rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
                rrcd1.Update()

                Dim Appo1 As Double
                Dim Appo2 As Double

                ' The values are copied into Appo1 and Appo2 because SostituisciidValuta takes
                ' them ByRef. After the call, the source row is given the destination id, e.g.
                ' source 7 and destination 13 leave the source row and its synchro references at
                ' 13.
                Appo1 = rrcd0.Fields("id").Value
                Appo2 = rrcd1.Fields("id").Value
                SostituisciidValuta(Appo1, Appo2)
                rrcd1.Fields("id").Value = Appo2
                rrcd0.Fields("id").Value = Appo1
                rrcd0.Fields("id").Value = rrcd1.Fields("id").Value
                rrcd0.Update()
            Else
                ' Same description but different ids: the source side is renumbered to the
                ' destination id exactly as for a new row.
                If Not rrcd1.Fields("id").Value = rrcd0.Fields("id").Value Then
                    Dim Appo1 As Double
                    Dim Appo2 As Double

                    Appo1 = rrcd0.Fields("id").Value
                    Appo2 = rrcd1.Fields("id").Value
                    SostituisciidValuta(Appo1, Appo2)
                    rrcd1.Fields("id").Value = Appo2
                    rrcd0.Fields("id").Value = Appo1
                    rrcd0.Fields("id").Value = rrcd1.Fields("id").Value
                    rrcd0.Update()
                End If
            End If

            ' Any edit still pending on rrcd1 is cancelled before Close, so the close does not run
            ' with an unfinished edit.
            rrcd1.Update()
            If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()

            ' The bar restarts from zero instead of being set past its Maximum, which would raise
            ' an error and end the import through Trappola.
            If Primo + Step1 > ImportaParziale.ProgressBar1.Maximum Then
                Primo = 0
            End If
            Primo = Primo + Step1
            ImportaParziale.ProgressBar1.Value = Primo
            rrcd0.MoveNext()
        Loop

        rrcd0.Close()

        CnS.Close()

        ' Records in the synchro log that the currency import into DbOut completed.
        Call AggiornaSynchro(IdSource, "Import in " & DbOut & " Valute", "")
        Exit Sub
' Each error is shown, then the open recordsets and CnS are closed and the import of this table
' stops.
Trappola:
        MsgBox(Err.Description)
        If rrcd3.State <> ADODB.ObjectStateEnum.adStateClosed Then rrcd3.Close()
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

    ''' <summary>
    ''' Does nothing unless Id_SedeGlobale is 1. Otherwise it remaps idOr to IdNew in ValuteLoco and
    ''' in every listed table that holds a currency id, all on CnS.
    ''' </summary>
    Public Sub SostituisciidValuta(ByRef idOr As Double, ByRef IdNew As Double)

        On Error GoTo Trappola

        If Not Id_SedeGlobale = 1 Then
            Exit Sub
        End If

        ' ValuteLoco keeps the previous id in IdOld while taking the new one.
        CnS.Execute("Update  ValuteLoco set Id = " & IdNew & ",  IdOld = " & idOr & " where id = " & idOr)

        CnS.Execute("Update  AcquistiPagamenti set IdValuta = " & IdNew & " where idValuta = " & idOr)
        CnS.Execute("Update  BancheSedi set IdValuta = " & IdNew & " where idValuta = " & idOr)
        CnS.Execute("Update  BudgetOng set IdValuta = " & IdNew & " where idValuta = " & idOr)
        CnS.Execute("Update  BudgetsMae set IdValuta = " & IdNew & " where idValuta = " & idOr)
        CnS.Execute("Update  bustetesta set IdValuta = " & IdNew & " where idValuta = " & idOr)
        CnS.Execute("Update  BusteTestaPagamento set IdValuta = " & IdNew & " where idValuta = " & idOr)

        ' CambiFissi holds two currency columns, so both are remapped separately. Progetti is
        ' remapped only on IdValutaReport.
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
        CnS.Execute("Update  progetti    set IdValutaReport = " & IdNew & " where IdValutaReport = " & idOr)
        CnS.Execute("Update  ProgettiReports set IdValuta = " & IdNew & " where idValuta = " & idOr)
        CnS.Execute("Update  ProventiPartners set IdValuta = " & IdNew & " where idValuta = " & idOr)


        ' Logs the code update before the remaining tables are imported.
        Call AggiornaSynchro(IdSource, "Import -  Aggiornamento Codici Valuta dal Loco prima di importare il resto", "")

        Exit Sub
Trappola:
        MsgBox(Err.Description)
        ' Resume Next reports a failing statement and carries on with the next update, so one
        ' failed table does not stop the remapping of the others.
        Resume Next

    End Sub


End Module
