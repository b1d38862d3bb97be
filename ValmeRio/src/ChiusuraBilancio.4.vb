' Rebuilds the assignment of accounts in conti to balance areas and writes the area id into
' AreaBilOng and BilancioRiassuntoDettagliato. Aggiorna_idAreaB first makes sure the area rows 0
' to 5 exist in areebilanci, with a description in the client language, and removes area 6. It
' then inserts a mapping for every account that has none. Finally it runs a series of update
' passes that overwrite the area of the mapped accounts. Order matters twice: the inserts skip
' accounts already mapped, so the first matching insert wins, while the update passes overwrite
' one another, so the last matching pass wins.
Partial Friend Class ChiusuraBilancio
    Inherits System.Windows.Forms.Form

    Private Sub Aggiorna_idAreaB()
        ' Any runtime error jumps to L12, which resumes at the statement after the failing one. A
        ' failed query or field write is therefore skipped and the method carries on.
        On Error GoTo L12
        With rrcd1
            ' Each block below is an upsert on a single area id: it opens the row, adds it if
            ' missing, sets its description, then saves and closes. rrcd1 must be closed before it
            ' is reopened.
            .Open("select * from areebilanci where IdAreaBil = 0")
            If .EOF Then
                .AddNew()

                ' The key is set only on a new row; an existing row keeps its id and only gets its
                ' description rewritten.
                .Fields("IdAreaBil").Value = 0
            End If

            ' Only "IT" and "EN" are handled. For any other language code the description is not
            ' assigned, so an existing row keeps its text and a new row is saved without one.
            Select Case Id_LinguaClient
                Case "IT"
                    .Fields("descrizione").Value = "Voci Patrimoniali"
                Case "EN"
                    .Fields("descrizione").Value = "Patrimonial accounts"
            End Select

            ' Update saves either the newly added row or the changed description of the existing
            ' one.
            .Update()
            .Close()
            .Open("select * from areebilanci where IdAreaBil = 1")
            If .EOF Then
                .AddNew()

                .Fields("IdAreaBil").Value = 1
            End If
            Select Case Id_LinguaClient
                Case "IT"
                    .Fields("descrizione").Value = "Attività Tipiche"
                Case "EN"
                    .Fields("descrizione").Value = "Core Activities"
            End Select
            .Update()
            .Close()
            .Open("select * from areebilanci where IdAreaBil = 2")
            If .EOF Then
                .AddNew()

                .Fields("IdAreaBil").Value = 2
            End If
            Select Case Id_LinguaClient
                Case "IT"
                    .Fields("descrizione").Value = "Attività Promozionali e di raccolta fondi"
                Case "EN"
                    .Fields("descrizione").Value = "Fund Raising"
            End Select
            .Update()
            .Close()
            .Open("select * from areebilanci where IdAreaBil = 3")
            If .EOF Then
                .AddNew()

                .Fields("IdAreaBil").Value = 3
            End If
            Select Case Id_LinguaClient
                Case "IT"
                    .Fields("descrizione").Value = "Attività Accessorie"
                Case "EN"
                    .Fields("descrizione").Value = "Other activities"
            End Select
            .Update()
            .Close()
            .Open("select * from areebilanci where IdAreaBil = 4")
            If .EOF Then
                .AddNew()

                .Fields("IdAreaBil").Value = 4
            End If
            Select Case Id_LinguaClient
                Case "IT"
                    .Fields("descrizione").Value = "Oneri/Proventi Finanziari e Patrimoniali Correnti e Straordinari"
                Case "EN"
                    .Fields("descrizione").Value = "Financial and Other Revenues/Losses"
            End Select
            .Update()
            .Close()
            .Open("select * from areebilanci where IdAreaBil = 5")
            If .EOF Then
                .AddNew()

                .Fields("IdAreaBil").Value = 5
            End If
            Select Case Id_LinguaClient
                Case "IT"
                    .Fields("descrizione").Value = "Oneri di supporto generale"
                Case "EN"
                    .Fields("descrizione").Value = "General Expenditures"
            End Select
            .Update()

            .Close()
            ' Only areas 0 to 5 are kept; a leftover area 6 row is removed if one is found.
            .Open("select * from areebilanci where IdAreaBil = 6")
            If Not .EOF Then
                .Delete()
            End If
            .Close()
        End With


        ' Project accounts (idprogetto above 10000001) take their area from that project's row in
        ' AreaBilProgetti. An account whose project has no such row gets no mapping from this
        ' insert.
        sql = "insert into "
        sql += vbCrLf & " AreaBilOng (idconto, idareabil)"
        sql += vbCrLf & " select "
        sql += vbCrLf & " conti.idconto,"
        sql += vbCrLf & " AreaBilProgetti.IdAreaBil"
        sql += vbCrLf & " from conti"
        sql += vbCrLf & " inner join areabilprogetti on areabilprogetti.idprogetto= conti.idprogetto"
        sql += vbCrLf & " where "
        ' The NOT EXISTS guard makes every insert in this chain add only unmapped accounts.
        ' Running the method twice never duplicates rows, and an account keeps the area from the
        ' first insert that matched it.
        sql += vbCrLf & " conti.idprogetto >10000001 and not exists (select idconto from  AreaBilOng  where conti.idconto = AreaBilOng.idconto)"


        EseguiSqlComm(sql)

        sql = "insert into "
        sql += vbCrLf & " AreaBilOng (idconto, idareabil)"
        sql += vbCrLf & " select "
        sql += vbCrLf & " conti.idconto,"
        sql += vbCrLf & " 1"
        sql += vbCrLf & " from conti"
        sql += vbCrLf & " where "
        sql += vbCrLf & " conti.idprogetto =10000001 "
        ' LIKE without a wildcard matches only the exact group code. Group 'A.1.1' in master 1 of
        ' project 10000001 becomes area 1.
        sql += vbCrLf & " and (conti.idgruppi like 'A.1.1') and (conti.idmastro = 1)"
        sql += vbCrLf & " and not exists (select idconto from  AreaBilOng  where conti.idconto = AreaBilOng.idconto)"


        EseguiSqlComm(sql)
        sql = "insert into "
        sql += vbCrLf & " AreaBilOng (idconto, idareabil)"
        sql += vbCrLf & " select "
        sql += vbCrLf & " conti.idconto,"
        sql += vbCrLf & " 2"
        sql += vbCrLf & " from conti"
        sql += vbCrLf & " where "
        sql += vbCrLf & " conti.idprogetto =10000001 "
        ' Groups A.1.2 and A.1.3, in this insert and the next, both map to area 2.
        sql += vbCrLf & " and (conti.idgruppi like 'A.1.2') and (conti.idmastro = 1)"
        sql += vbCrLf & " and not exists (select idconto from  AreaBilOng  where conti.idconto = AreaBilOng.idconto)"


        EseguiSqlComm(sql)
        sql = "insert into "
        sql += vbCrLf & " AreaBilOng (idconto, idareabil)"
        sql += vbCrLf & " select "
        sql += vbCrLf & " conti.idconto,"
        sql += vbCrLf & " 2"
        sql += vbCrLf & " from conti"
        sql += vbCrLf & " where "
        sql += vbCrLf & " conti.idprogetto =10000001 "
        sql += vbCrLf & " and (conti.idgruppi like 'A.1.3') and (conti.idmastro = 1)"
        sql += vbCrLf & " and not exists (select idconto from  AreaBilOng  where conti.idconto = AreaBilOng.idconto)"


        EseguiSqlComm(sql)
        sql = "insert into "
        sql += vbCrLf & " AreaBilOng (idconto, idareabil)"
        sql += vbCrLf & " select "
        sql += vbCrLf & " conti.idconto,"
        sql += vbCrLf & " 3"
        sql += vbCrLf & " from conti"
        sql += vbCrLf & " where "
        sql += vbCrLf & " conti.idprogetto =10000001 "
        ' Group A.1.4 maps to area 3.
        sql += vbCrLf & " and (conti.idgruppi like 'A.1.4') and (conti.idmastro = 1)"
        sql += vbCrLf & " and not exists (select idconto from  AreaBilOng  where conti.idconto = AreaBilOng.idconto)"


        EseguiSqlComm(sql)
        sql = "insert into "
        sql += vbCrLf & " AreaBilOng (idconto, idareabil)"
        sql += vbCrLf & " select "
        sql += vbCrLf & " conti.idconto,"
        sql += vbCrLf & " 4"
        sql += vbCrLf & " from conti"
        sql += vbCrLf & " where "
        sql += vbCrLf & " conti.idprogetto =10000001 "
        ' These three inserts put master 4 or master 1 accounts of project 10000001 in groups
        ' starting with E.2, D.1 or C into area 4.
        sql += vbCrLf & " and (conti.idgruppi like 'E.2%') and (conti.idmastro = 4 or conti.idmastro = 1)"
        sql += vbCrLf & " and not exists (select idconto from  AreaBilOng  where conti.idconto = AreaBilOng.idconto)"
        EseguiSqlComm(sql)

        sql = "insert into "
        sql += vbCrLf & " AreaBilOng (idconto, idareabil)"
        sql += vbCrLf & " select "
        sql += vbCrLf & " conti.idconto,"
        sql += vbCrLf & " 4"
        sql += vbCrLf & " from conti"
        sql += vbCrLf & " where "
        sql += vbCrLf & " conti.idprogetto =10000001 "
        sql += vbCrLf & " and (conti.idgruppi like 'D.1%') and (conti.idmastro = 4 or conti.idmastro = 1)"
        sql += vbCrLf & " and not exists (select idconto from  AreaBilOng  where conti.idconto = AreaBilOng.idconto)"
        EseguiSqlComm(sql)

        sql = "insert into "
        sql += vbCrLf & " AreaBilOng (idconto, idareabil)"
        sql += vbCrLf & " select "
        sql += vbCrLf & " conti.idconto,"
        sql += vbCrLf & " 4"
        sql += vbCrLf & " from conti"
        sql += vbCrLf & " where "
        sql += vbCrLf & " conti.idprogetto =10000001 "
        sql += vbCrLf & " and (conti.idgruppi like 'C%' ) and (conti.idmastro = 4 or conti.idmastro = 1)"
        sql += vbCrLf & " and not exists (select idconto from  AreaBilOng  where conti.idconto = AreaBilOng.idconto)"
        EseguiSqlComm(sql)

        ' Master 2 and 3 accounts of any project become area 0. Project accounts already mapped by
        ' the AreaBilProgetti insert are skipped here.
        sql = "insert into "
        sql += vbCrLf & " AreaBilOng (idconto, idareabil)"
        sql += vbCrLf & " select "
        sql += vbCrLf & " conti.idconto,"
        sql += vbCrLf & " 0"
        sql += vbCrLf & " from conti where "
        sql += vbCrLf & " conti.idmastro between 2 and 3"
        sql += vbCrLf & " and not exists (select idconto from  AreaBilOng  where conti.idconto = AreaBilOng.idconto)"
        EseguiSqlComm(sql)
        ' This is the catch-all and must stay last. Any master 1 or 4 account of project 10000001
        ' not matched above gets area 5. Moving it earlier would give those accounts area 5 before
        ' their specific rule could apply.
        sql = "insert into "
        sql += vbCrLf & " AreaBilOng (idconto, idareabil)"
        sql += vbCrLf & " select "
        sql += vbCrLf & " conti.idconto,"
        sql += vbCrLf & " 5"
        sql += vbCrLf & " from conti"
        sql += vbCrLf & " where "
        sql += vbCrLf & " conti.idprogetto =10000001 "
        sql += vbCrLf & " and (conti.idmastro = 4 or conti.idmastro = 1)"
        sql += vbCrLf & " and not exists (select idconto from  AreaBilOng  where conti.idconto = AreaBilOng.idconto)"
        EseguiSqlComm(sql)

        ' The update passes follow. Each pass rewrites the area in both AreaBilOng and
        ' BilancioRiassuntoDettagliato, one account at a time. A later pass overrides an earlier
        ' one for any account both of them select.
        sql = "select "
        sql += vbCrLf & " *"
        sql += vbCrLf & " from conti"
        sql += vbCrLf & " where conti.idmastro = 1"
        With rrcd1
            ' ADO open with CursorType 1 (keyset) and LockType 2 (pessimistic). A keyset cursor
            ' reports a usable RecordCount once it has been moved to the last record.
            .Open(sql, cn, 1, 2)
            If Not .EOF Then
                ' MoveLast is done only so RecordCount is filled in for the progress step;
                ' MoveFirst then rewinds before the loop.
                .MoveLast()

                passi_attuale = 0
                ProgressBar1.Visible = True
                ' From here on, errors simply continue with the next statement instead of going
                ' through L12.
                On Error Resume Next

                Passi = .RecordCount
                ' Each record advances the bar by Maximum divided by the record count. For
                ' example, Maximum 100 with 400 accounts gives 0.25 per account. The count is
                ' never zero here because the recordset is not at EOF.
                Passi = ProgressBar1.Maximum / Passi

                .MoveFirst()

                While Not .EOF
                    ' For master 1 accounts, A.1.1 gives area 1, A.1.2 and A.1.3 give area 2, and
                    ' A.1.4 and every other group give area 3. Later passes then override some of
                    ' these.
                    Select Case .Fields("IdGruppi").Value
                        Case "A.1.1"
                            sql = "update  "
                            sql += vbCrLf & " AreaBilOng set IdAreaBil = 1"
                            sql += vbCrLf & " where "
                            sql &= vbCrLf & " idconto = " & .Fields("idconto").Value
                            EseguiSqlComm(sql)

                            sql = "update  "
                            sql += vbCrLf & " BilancioRiassuntoDettagliato set IdAreaBil = 1"
                            sql += vbCrLf & " where "
                            sql &= vbCrLf & " idconto = " & .Fields("idconto").Value
                            EseguiSqlComm(sql)
                        Case "A.1.2"
                            sql = "update  "
                            sql += vbCrLf & " AreaBilOng set IdAreaBil = 2"
                            sql += vbCrLf & " where "
                            sql &= vbCrLf & " idconto = " & .Fields("idconto").Value
                            EseguiSqlComm(sql)
                            sql = "update  "
                            sql += vbCrLf & " BilancioRiassuntoDettagliato set IdAreaBil = 2"
                            sql += vbCrLf & " where "
                            sql &= vbCrLf & " idconto = " & .Fields("idconto").Value
                            EseguiSqlComm(sql)
                        Case "A.1.3"
                            sql = "update  "
                            sql += vbCrLf & " AreaBilOng set IdAreaBil = 2"
                            sql += vbCrLf & " where "
                            sql &= vbCrLf & " idconto = " & .Fields("idconto").Value
                            EseguiSqlComm(sql)
                            sql = "update  "
                            sql += vbCrLf & " BilancioRiassuntoDettagliato set IdAreaBil = 2"
                            sql += vbCrLf & " where "
                            sql &= vbCrLf & " idconto = " & .Fields("idconto").Value
                            EseguiSqlComm(sql)
                        Case "A.1.4"
                            sql = "update  "
                            sql += vbCrLf & " AreaBilOng set IdAreaBil = 3"
                            sql += vbCrLf & " where "
                            sql &= vbCrLf & " idconto = " & .Fields("idconto").Value
                            EseguiSqlComm(sql)
                            sql = "update  "
                            sql += vbCrLf & " BilancioRiassuntoDettagliato set IdAreaBil = 3"
                            sql += vbCrLf & " where "
                            sql &= vbCrLf & " idconto = " & .Fields("idconto").Value
                            EseguiSqlComm(sql)
                        ' Master 1 accounts in other groups land in area 3 for now. Those of
                        ' project 10000001 in E.2, D.1 or C are later set to 4, and those outside
                        ' A., E.2, D.1 and C are later set to 5.
                        Case Else
                            sql = "update  "
                            sql += vbCrLf & " AreaBilOng set IdAreaBil = 3"
                            sql += vbCrLf & " where "
                            sql &= vbCrLf & " idconto = " & .Fields("idconto").Value
                            EseguiSqlComm(sql)
                            sql = "update  "
                            sql += vbCrLf & " BilancioRiassuntoDettagliato set IdAreaBil = 3"
                            sql += vbCrLf & " where "
                            sql &= vbCrLf & " idconto = " & .Fields("idconto").Value
                            EseguiSqlComm(sql)

                    End Select
                    ' Rounding can make the sum of fractional steps slightly exceed Maximum, so it
                    ' is capped before being assigned to the bar. Assigning a value above Maximum
                    ' would raise an error.
                    passi_attuale += Passi

                    If passi_attuale > ProgressBar1.Maximum Then
                        passi_attuale = ProgressBar1.Maximum
                    End If
                    ' CInt rounds to the nearest whole number. With a step of 0.25, the bar moves
                    ' only every second or third account.
                    ProgressBar1.Value = CInt(passi_attuale)
                    .MoveNext()
                End While

            End If
            .Close()
        End With

        sql = "select "
        sql += vbCrLf & " *"
        sql += vbCrLf & " from conti"
        ' All master 2 and 3 accounts are reset to area 0 here, whatever their earlier mapping.
        sql += vbCrLf & " where conti.idmastro between 2 and 3"

        With rrcd1
            .Open(sql, cn, 1, 2)
            If Not .EOF Then
                .MoveLast()
                passi_attuale = 0
                ProgressBar1.Visible = True
                On Error Resume Next
                Passi = .RecordCount
                Passi = ProgressBar1.Maximum / Passi

                .MoveFirst()
                While Not .EOF
                    sql = "update  "
                    sql += vbCrLf & " AreaBilOng set IdAreaBil = 0"
                    sql += vbCrLf & " where "
                    sql &= vbCrLf & " idconto = " & .Fields("idconto").Value
                    EseguiSqlComm(sql)
                    sql = "update  "
                    sql += vbCrLf & " BilancioRiassuntoDettagliato set IdAreaBil = 0"
                    sql += vbCrLf & " where "
                    sql &= vbCrLf & " idconto = " & .Fields("idconto").Value
                    EseguiSqlComm(sql)
                    passi_attuale += Passi

                    If passi_attuale > ProgressBar1.Maximum Then
                        passi_attuale = ProgressBar1.Maximum
                    End If
                    ProgressBar1.Value = CInt(passi_attuale)

                    .MoveNext()
                End While
            End If
            .Close()
        End With


        sql = "select "
        sql += vbCrLf & " *"
        sql += vbCrLf & " from conti"
        ' This pass runs after the master passes. Project accounts therefore end up with their
        ' project's area even when they are in masters 1, 2 or 3.
        sql += vbCrLf & " where idprogetto > 10000001"

        With rrcd1
            .Open(sql, cn, 1, 2)
            If Not .EOF Then
                .MoveLast()
                passi_attuale = 0
                ProgressBar1.Visible = True
                ' Error handling goes back to L12 for this pass. A failure still resumes at the
                ' next statement, but through the handler.
                On Error GoTo L12
                Passi = .RecordCount
                Passi = ProgressBar1.Maximum / Passi

                .MoveFirst()
                While Not .EOF
                    sql = "update  "
                    ' F_IdAreaBil is looked up from the account's idprogetto, and its result is
                    ' placed in the SQL text as is. The same lookup is repeated for the second
                    ' table.
                    sql += vbCrLf & " AreaBilOng set idareabil = " & Funzioni_leggi_conto_fornitori.F_IdAreaBil(.Fields("idprogetto").Value)
                    sql += vbCrLf & " where "
                    sql &= vbCrLf & " idconto = " & .Fields("idconto").Value
                    EseguiSqlComm(sql)
                    sql = "update  "
                    sql += vbCrLf & " BilancioRiassuntoDettagliato set IdAreaBil =" & Funzioni_leggi_conto_fornitori.F_IdAreaBil(.Fields("idprogetto").Value)
                    sql += vbCrLf & " where "
                    sql &= vbCrLf & " idconto = " & .Fields("idconto").Value
                    EseguiSqlComm(sql)
                    passi_attuale += Passi

                    If passi_attuale > ProgressBar1.Maximum Then
                        passi_attuale = ProgressBar1.Maximum
                    End If
                    ProgressBar1.Value = CInt(passi_attuale)

                    .MoveNext()
                End While
            End If
            .Close()
        End With


        sql = "select "
        sql += vbCrLf & " *"
        sql += vbCrLf & " from conti"
        sql += vbCrLf & " where "
        sql += vbCrLf & " conti.idprogetto =10000001 "
        ' Master 1 and 4 accounts of project 10000001 in groups E.2, D.1 or C are set to area 4.
        ' This overrides the area 3 that the master 1 pass gave them.
        sql += vbCrLf & " and (conti.idgruppi like 'E.2%' or conti.idgruppi like 'D.1%' or conti.idgruppi like 'C%' ) and (conti.idmastro = 4 or conti.idmastro = 1)"
        With rrcd1
            .Open(sql, cn, 1, 2)

            If Not .EOF Then
                .MoveLast()
                passi_attuale = 0
                ProgressBar1.Visible = True
                On Error Resume Next
                Passi = .RecordCount
                Passi = ProgressBar1.Maximum / Passi

                .MoveFirst()
                While Not .EOF
                    sql = "update  "
                    sql += vbCrLf & " AreaBilOng set idareabil = 4"
                    sql += vbCrLf & " where "
                    sql &= vbCrLf & " idconto = " & .Fields("idconto").Value
                    EseguiSqlComm(sql)
                    sql = "update  "
                    sql += vbCrLf & " BilancioRiassuntoDettagliato set idareabil = 4"
                    sql += vbCrLf & " where "
                    sql &= vbCrLf & " idconto = " & .Fields("idconto").Value
                    EseguiSqlComm(sql)
                    passi_attuale += Passi

                    If passi_attuale > ProgressBar1.Maximum Then
                        passi_attuale = ProgressBar1.Maximum
                    End If
                    ProgressBar1.Value = CInt(passi_attuale)

                    .MoveNext()
                End While
            End If
            .Close()
        End With


        sql = "select "
        sql += vbCrLf & " *"
        sql += vbCrLf & " from conti"
        sql += vbCrLf & " where "
        sql += vbCrLf & " conti.idprogetto =10000001 "
        ' This is the remaining set of project 10000001, master 1 or 4: every group except A.,
        ' E.2, D.1 and C. These accounts become area 5, which replaces the earlier area 3 for
        ' master 1 rows. Master 1 accounts in A. groups keep the area from the master 1 pass.
        sql += vbCrLf & " and not (conti.idgruppi like 'E.2%' or conti.idgruppi like 'D.1%' or conti.idgruppi like 'C%' or conti.idgruppi like 'A.%') and (conti.idmastro = 4 or conti.idmastro = 1)"


        With rrcd1
            .Open(sql, cn, 1, 2)

            If Not .EOF Then
                .MoveLast()
                passi_attuale = 0
                ProgressBar1.Visible = True
                On Error Resume Next
                Passi = .RecordCount
                Passi = ProgressBar1.Maximum / Passi

                .MoveFirst()
                While Not .EOF
                    sql = "update  "
                    sql += vbCrLf & " AreaBilOng set idareabil = 5"
                    sql += vbCrLf & " where "
                    sql &= vbCrLf & " idconto = " & .Fields("idconto").Value
                    EseguiSqlComm(sql)
                    sql = "update  "
                    sql += vbCrLf & " BilancioRiassuntoDettagliato set idareabil = 5"
                    sql += vbCrLf & " where "
                    sql &= vbCrLf & " idconto = " & .Fields("idconto").Value
                    EseguiSqlComm(sql)
                    passi_attuale += Passi

                    If passi_attuale > ProgressBar1.Maximum Then
                        passi_attuale = ProgressBar1.Maximum
                    End If
                    ProgressBar1.Value = CInt(passi_attuale)

                    .MoveNext()
                End While
                ' In this pass the recordset is closed only inside the non-empty branch.
                .Close()
            End If
        End With
        ' Exit Sub keeps normal completion from falling into the error label.
        Exit Sub
L12:
        ' Resume Next returns to the statement after the one that failed. The method never reports
        ' an error and keeps running the remaining statements.
        Resume Next
    End Sub
End Class
