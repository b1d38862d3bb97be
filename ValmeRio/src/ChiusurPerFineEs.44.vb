' Rebuilds the assignment of accounts in conti to balance areas, kept both in AreaBilOng and in
' BilancioRiassuntoDettagliato. It first makes sure area rows 0 to 5 exist in areebilanci, with
' descriptions in the client language, and removes area 6. Next, INSERT…SELECT statements give
' each account that has no AreaBilOng row an initial area. Then five recordset passes rewrite
' IdAreaBil per account in both tables while advancing ProgressBar1. Because later passes
' overwrite earlier ones for the accounts they share, the order of the steps decides the final
' area. All steps share the recordset rrcd1, the sql string and the progress counters, so each
' pass closes rrcd1 before the next one opens it.
Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Friend Class ChiusurPerFineEs
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' The steps run strictly in sequence: area rows, then inserts, then update passes. Moving a
    ''' pass changes which area wins for accounts matched by more than one pass.
    ''' </summary>
    Private Sub Aggiorna_idAreaB()
        ' The handler at err_riempi does Resume Next, so a failing statement is skipped and
        ' execution carries on with the following one instead of leaving the method.
        On Error GoTo err_riempi
        With rrcd1
            ' Arguments 3, 3 are the ADODB adOpenStatic cursor and adLockOptimistic lock, which
            ' allow editing and Update on the opened row.
            .Open("select * from areebilanci where IdAreaBil = 0", , 3, 3)
            ' Upsert: when no row with this id exists, a new one is added; otherwise the existing
            ' row is edited in place, so running the method again creates no duplicate areas.
            If .EOF Then
                .AddNew()
                .Fields("IdAreaBil").Value = 0
            End If
            ' With a language other than "IT" or "EN", descrizione is left as it was: blank on a
            ' newly added row, or the old text on an existing one.
            Select Case Id_LinguaClient
                Case "IT"
                    .Fields("descrizione").Value = "Voci Patrimoniali"
                Case "EN"
                    .Fields("descrizione").Value = "Patrimonial accounts"
            End Select
            ' Update writes the new or edited row, and Close must follow before rrcd1 can be
            ' opened again with the next id.
            .Update()
            .Close()
            ' Same upsert for area 1, and the blocks below repeat it for areas 2 to 5.
            .Open("select * from areebilanci where IdAreaBil = 1", , 3, 3)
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
            .Open("select * from areebilanci where IdAreaBil = 2", , 3, 3)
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
            .Open("select * from areebilanci where IdAreaBil = 3", , 3, 3)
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
            .Open("select * from areebilanci where IdAreaBil = 4", , 3, 3)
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
            .Open("select * from areebilanci where IdAreaBil = 5", , 3, 3)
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
            ' Row 6 is deleted if it exists; ids above 6 are not touched here.
            .Open("select * from areebilanci where IdAreaBil = 6", , 3, 3)
            If Not .EOF Then
                .Delete()
            End If
            .Close()
        End With

        ' Accounts of projects above 10000001 take the area listed for their project in
        ' areabilprogetti. Every insert carries NOT EXISTS, so an account that already has an
        ' AreaBilOng row keeps it, and the first insert that matches an account decides its
        ' starting area.
        sql = "insert into "
        sql = sql & vbCrLf & " AreaBilOng (idconto, idareabil)"
        sql = sql & vbCrLf & "select "
        sql = sql & vbCrLf & "conti.idconto,"
        sql = sql & vbCrLf & "AreaBilProgetti.IdAreaBil"
        sql = sql & vbCrLf & "from conti"
        sql = sql & vbCrLf & "inner join areabilprogetti on areabilprogetti.idprogetto= conti.idprogetto"
        sql = sql & vbCrLf & "where "
        sql = sql & vbCrLf & "conti.idprogetto >10000001 and not exists (select idconto from  AreaBilOng  where conti.idconto = AreaBilOng.idconto)"
        EseguiSqlComm(sql)

        ' From here on, only project 10000001 is handled, by group code. With no wildcard, LIKE
        ' 'A.1.1' matches just that exact code, and only mastro 1 accounts qualify.
        sql = "insert into "
        sql = sql & vbCrLf & " AreaBilOng (idconto, idareabil)"
        sql = sql & vbCrLf & "select "
        sql = sql & vbCrLf & "conti.idconto,"
        sql = sql & vbCrLf & "1"
        sql = sql & vbCrLf & "from conti"
        sql = sql & vbCrLf & "where "
        sql = sql & vbCrLf & "conti.idprogetto =10000001 "
        sql = sql & vbCrLf & "and (conti.idgruppi like 'A.1.1') and (conti.idmastro = 1)"
        sql = sql & vbCrLf & "and not exists (select idconto from  AreaBilOng  where conti.idconto = AreaBilOng.idconto)"
        EseguiSqlComm(sql)

        ' A.1.2 and, in the next block, A.1.3 both map to area 2.
        sql = "insert into "
        sql = sql & vbCrLf & " AreaBilOng (idconto, idareabil)"
        sql = sql & vbCrLf & "select "
        sql = sql & vbCrLf & "conti.idconto,"
        sql = sql & vbCrLf & "2"
        sql = sql & vbCrLf & "from conti"
        sql = sql & vbCrLf & "where "
        sql = sql & vbCrLf & "conti.idprogetto =10000001 "
        sql = sql & vbCrLf & "and (conti.idgruppi like 'A.1.2') and (conti.idmastro = 1)"
        sql = sql & vbCrLf & "and not exists (select idconto from  AreaBilOng  where conti.idconto = AreaBilOng.idconto)"
        EseguiSqlComm(sql)


        sql = "insert into "
        sql = sql & vbCrLf & " AreaBilOng (idconto, idareabil)"
        sql = sql & vbCrLf & "select "
        sql = sql & vbCrLf & "conti.idconto,"
        sql = sql & vbCrLf & "2"
        sql = sql & vbCrLf & "from conti"
        sql = sql & vbCrLf & "where "
        sql = sql & vbCrLf & "conti.idprogetto =10000001 "
        sql = sql & vbCrLf & "and (conti.idgruppi like 'A.1.3') and (conti.idmastro = 1)"
        sql = sql & vbCrLf & "and not exists (select idconto from  AreaBilOng  where conti.idconto = AreaBilOng.idconto)"
        EseguiSqlComm(sql)


        ' A.1.4 maps to area 3.
        sql = "insert into "
        sql = sql & vbCrLf & " AreaBilOng (idconto, idareabil)"
        sql = sql & vbCrLf & "select "
        sql = sql & vbCrLf & "conti.idconto,"
        sql = sql & vbCrLf & "3"
        sql = sql & vbCrLf & "from conti"
        sql = sql & vbCrLf & "where "
        sql = sql & vbCrLf & "conti.idprogetto =10000001 "
        sql = sql & vbCrLf & "and (conti.idgruppi like 'A.1.4') and (conti.idmastro = 1)"
        sql = sql & vbCrLf & "and not exists (select idconto from  AreaBilOng  where conti.idconto = AreaBilOng.idconto)"
        EseguiSqlComm(sql)

        ' Prefix matches E.2%, D.1% and C% map to area 4 and accept mastro 4 as well as mastro 1.
        sql = "insert into "
        sql = sql & vbCrLf & " AreaBilOng (idconto, idareabil)"
        sql = sql & vbCrLf & "select "
        sql = sql & vbCrLf & "conti.idconto,"
        sql = sql & vbCrLf & "4"
        sql = sql & vbCrLf & "from conti"
        sql = sql & vbCrLf & "where "
        sql = sql & vbCrLf & "conti.idprogetto =10000001 "
        sql = sql & vbCrLf & "and (conti.idgruppi like 'E.2%') and (conti.idmastro = 4 or conti.idmastro = 1)"
        sql = sql & vbCrLf & "and not exists (select idconto from  AreaBilOng  where conti.idconto = AreaBilOng.idconto)"
        EseguiSqlComm(sql)

        sql = "insert into "
        sql = sql & vbCrLf & " AreaBilOng (idconto, idareabil)"
        sql = sql & vbCrLf & "select "
        sql = sql & vbCrLf & "conti.idconto,"
        sql = sql & vbCrLf & "4"
        sql = sql & vbCrLf & "from conti"
        sql = sql & vbCrLf & "where "
        sql = sql & vbCrLf & "conti.idprogetto =10000001 "
        sql = sql & vbCrLf & "and (conti.idgruppi like 'D.1%') and (conti.idmastro = 4 or conti.idmastro = 1)"
        sql = sql & vbCrLf & "and not exists (select idconto from  AreaBilOng  where conti.idconto = AreaBilOng.idconto)"
        EseguiSqlComm(sql)

        sql = "insert into "
        sql = sql & vbCrLf & " AreaBilOng (idconto, idareabil)"
        sql = sql & vbCrLf & "select "
        sql = sql & vbCrLf & "conti.idconto,"
        sql = sql & vbCrLf & "4"
        sql = sql & vbCrLf & "from conti"
        sql = sql & vbCrLf & "where "
        sql = sql & vbCrLf & "conti.idprogetto =10000001 "
        sql = sql & vbCrLf & "and (conti.idgruppi like 'C%' ) and (conti.idmastro = 4 or conti.idmastro = 1)"
        sql = sql & vbCrLf & "and not exists (select idconto from  AreaBilOng  where conti.idconto = AreaBilOng.idconto)"
        EseguiSqlComm(sql)


        ' Mastro 2 and 3 accounts of any project get area 0. The ones of projects above 10000001
        ' already received their project area from the first insert and are skipped by NOT EXISTS.
        sql = "insert into "
        sql = sql & vbCrLf & " AreaBilOng (idconto, idareabil)"
        sql = sql & vbCrLf & "select "
        sql = sql & vbCrLf & "conti.idconto,"
        sql = sql & vbCrLf & "0"
        sql = sql & vbCrLf & "from conti where "
        sql = sql & vbCrLf & "conti.idmastro between 2 and 3"
        sql = sql & vbCrLf & "and not exists (select idconto from  AreaBilOng  where conti.idconto = AreaBilOng.idconto)"
        EseguiSqlComm(sql)

        ' Catch-all for project 10000001, mastro 4 or 1: area 5. It works only because it runs
        ' after the specific inserts. For example, a mastro 4 account in group E.2.1 already got
        ' area 4 and is skipped here.
        sql = "insert into "
        sql = sql & vbCrLf & " AreaBilOng (idconto, idareabil)"
        sql = sql & vbCrLf & "select "
        sql = sql & vbCrLf & "conti.idconto,"
        sql = sql & vbCrLf & "5"
        sql = sql & vbCrLf & "from conti"
        sql = sql & vbCrLf & "where "
        sql = sql & vbCrLf & "conti.idprogetto =10000001 "
        sql = sql & vbCrLf & "and (conti.idmastro = 4 or conti.idmastro = 1)"
        sql = sql & vbCrLf & "and not exists (select idconto from  AreaBilOng  where conti.idconto = AreaBilOng.idconto)"
        EseguiSqlComm(sql)

        ' Pass 1 covers every mastro 1 account of all projects, not just project 10000001.
        sql = "select "
        sql = sql & vbCrLf & "*"
        sql = sql & vbCrLf & "from conti"
        sql = sql & vbCrLf & "where conti.idmastro = 1"

        With rrcd1
            ' Opened on cn with a static cursor. MoveLast before RecordCount and MoveFirst
            ' afterwards bring the recordset to a full count and back to the start.
            .Open(sql, cn, 3, 3)
            If Not .EOF Then
                .MoveLast()
                passi_attuale = 0
                ProgressBar1.Visible = True
                ' Resume Next stays in force after this pass, through pass 2, until the handler is
                ' set back to err_riempi in pass 3.
                On Error Resume Next
                Passi = .RecordCount
                ' Passi is the progress step per record: Maximum divided by the record count. For
                ' instance, a Maximum of 100 with 50 records gives 2 per record. The count cannot
                ' be zero here, because the recordset is not at EOF.
                Passi = ProgressBar1.Maximum / Passi
                .MoveFirst()
                Do Until .EOF
                    ' Exact string match on IdGruppi: A.1.1 gives 1, A.1.2 and A.1.3 give 2, and
                    ' A.1.4 and every other code give 3. Each branch updates both tables with the
                    ' same value so they stay in step.
                    Select Case .Fields("IdGruppi").Value
                        Case "A.1.1"
                            sql = "update  "
                            sql = sql & vbCrLf & "AreaBilOng set IdAreaBil = 1"
                            sql = sql & vbCrLf & "where "
                            sql = sql & vbCrLf & "idconto = " & .Fields("idconto").Value
                            EseguiSqlComm(sql)
                            sql = "update  "
                            sql = sql & vbCrLf & "BilancioRiassuntoDettagliato set IdAreaBil = 1"
                            sql = sql & vbCrLf & "where "
                            sql = sql & vbCrLf & "idconto = " & .Fields("idconto").Value
                            EseguiSqlComm(sql)

                        Case "A.1.2"
                            sql = "update  "
                            sql = sql & vbCrLf & "AreaBilOng set IdAreaBil = 2"
                            sql = sql & vbCrLf & "where "
                            sql = sql & vbCrLf & "idconto = " & .Fields("idconto").Value
                            EseguiSqlComm(sql)
                            sql = "update  "
                            sql = sql & vbCrLf & "BilancioRiassuntoDettagliato set IdAreaBil = 2"
                            sql = sql & vbCrLf & "where "
                            sql = sql & vbCrLf & "idconto = " & .Fields("idconto").Value
                            EseguiSqlComm(sql)
                        Case "A.1.3"
                            sql = "update  "
                            sql = sql & vbCrLf & "AreaBilOng set IdAreaBil = 2"
                            sql = sql & vbCrLf & "where "
                            sql = sql & vbCrLf & "idconto = " & .Fields("idconto").Value
                            EseguiSqlComm(sql)
                            sql = "update  "
                            sql = sql & vbCrLf & "BilancioRiassuntoDettagliato set IdAreaBil = 2"
                            sql = sql & vbCrLf & "where "
                            sql = sql & vbCrLf & "idconto = " & .Fields("idconto").Value
                            EseguiSqlComm(sql)
                        Case "A.1.4"
                            sql = "update  "
                            sql = sql & vbCrLf & "AreaBilOng set IdAreaBil = 3"
                            sql = sql & vbCrLf & "where "
                            sql = sql & vbCrLf & "idconto = " & .Fields("idconto").Value
                            EseguiSqlComm(sql)
                            sql = "update  "
                            sql = sql & vbCrLf & "BilancioRiassuntoDettagliato set IdAreaBil = 3"
                            sql = sql & vbCrLf & "where "
                            sql = sql & vbCrLf & "idconto = " & .Fields("idconto").Value
                            EseguiSqlComm(sql)
                        ' Case Else also catches mastro 1 accounts of other projects and of the C,
                        ' D.1, E.2 groups. Passes 3, 4 and 5 later overwrite many of these 3s.
                        Case Else
                            sql = "update  "
                            sql = sql & vbCrLf & "AreaBilOng set IdAreaBil = 3"
                            sql = sql & vbCrLf & "where "
                            sql = sql & vbCrLf & "idconto = " & .Fields("idconto").Value
                            EseguiSqlComm(sql)
                            sql = "update  "
                            sql = sql & vbCrLf & "BilancioRiassuntoDettagliato set IdAreaBil = 3"
                            sql = sql & vbCrLf & "where "
                            sql = sql & vbCrLf & "idconto = " & .Fields("idconto").Value
                            EseguiSqlComm(sql)
                    End Select
                    ' Accumulated steps can pass Maximum, and a WinForms ProgressBar throws if
                    ' Value is set above Maximum, so the total is clamped first.
                    passi_attuale = passi_attuale + Passi
                    If passi_attuale > ProgressBar1.Maximum Then
                        passi_attuale = ProgressBar1.Maximum
                    End If
                    ProgressBar1.Value = passi_attuale

                    .MoveNext()
                Loop
            End If
            ' Closing here is required, since the next pass reopens the same rrcd1.
            .Close()
        End With

        ' Pass 2 sets area 0 in both tables for mastro 2 and 3 accounts of any project. Those of
        ' projects above 10000001 are set again by pass 3, which runs after it.
        sql = "select "
        sql = sql & vbCrLf & "*"
        sql = sql & vbCrLf & "from conti"
        sql = sql & vbCrLf & "where conti.idmastro between 2 and 3"
        With rrcd1
            .Open(sql, cn, 3, 3)
            If Not .EOF Then
                .MoveLast()
                passi_attuale = 0
                ProgressBar1.Visible = True
                ' Resume Next is still active from pass 1; this line only repeats it.
                On Error Resume Next
                Passi = .RecordCount
                Passi = ProgressBar1.Maximum / Passi
                .MoveFirst()
                Do Until .EOF
                    sql = "update  "
                    sql = sql & vbCrLf & "AreaBilOng set IdAreaBil = 0"
                    sql = sql & vbCrLf & "where "
                    sql = sql & vbCrLf & "idconto = " & .Fields("idconto").Value
                    EseguiSqlComm(sql)
                    sql = "update  "
                    sql = sql & vbCrLf & "BilancioRiassuntoDettagliato set IdAreaBil = 0"
                    sql = sql & vbCrLf & "where "
                    sql = sql & vbCrLf & "idconto = " & .Fields("idconto").Value
                    EseguiSqlComm(sql)
                    passi_attuale = passi_attuale + Passi
                    If passi_attuale > ProgressBar1.Maximum Then
                        passi_attuale = ProgressBar1.Maximum
                    End If
                    ProgressBar1.Value = passi_attuale

                    .MoveNext()
                Loop
            End If
            .Close()
        End With

        ' Pass 3 covers every account of projects above 10000001, whatever its mastro. The value
        ' returned by F_IdAreaBil for the account's project is concatenated into both statements,
        ' one call per statement.
        sql = "select "
        sql = sql & vbCrLf & "*"
        sql = sql & vbCrLf & "from conti"
        sql = sql & vbCrLf & "where idprogetto > 10000001"
        With rrcd1
            .Open(sql, cn, 3, 3)
            If Not .EOF Then
                .MoveLast()
                passi_attuale = 0
                ProgressBar1.Visible = True
                ' From here on, errors jump to err_riempi again, which still resumes at the next
                ' statement.
                On Error GoTo err_riempi
                Passi = .RecordCount
                Passi = ProgressBar1.Maximum / Passi
                .MoveFirst()
                Do Until .EOF
                    sql = "update  "
                    sql = sql & vbCrLf & "AreaBilOng set idareabil = " & F_IdAreaBil(.Fields("idprogetto").Value)
                    sql = sql & vbCrLf & "where "
                    sql = sql & vbCrLf & "idconto = " & .Fields("idconto").Value
                    EseguiSqlComm(sql)
                    sql = "update  "
                    sql = sql & vbCrLf & "BilancioRiassuntoDettagliato set IdAreaBil =" & F_IdAreaBil(.Fields("idprogetto").Value)
                    sql = sql & vbCrLf & "where "
                    sql = sql & vbCrLf & "idconto = " & .Fields("idconto").Value
                    EseguiSqlComm(sql)
                    passi_attuale = passi_attuale + Passi
                    If passi_attuale > ProgressBar1.Maximum Then
                        passi_attuale = ProgressBar1.Maximum
                    End If
                    ProgressBar1.Value = passi_attuale
                    .MoveNext()
                Loop
            End If
            .Close()
        End With

        ' Pass 4 sets area 4 for project 10000001 accounts in the C, D.1 and E.2 groups with
        ' mastro 4 or 1. For example, a mastro 1 account in group C.3 receives 3 from pass 1 and
        ' then 4 here.
        sql = "select "
        sql = sql & vbCrLf & "*"
        sql = sql & vbCrLf & "from conti"
        sql = sql & vbCrLf & "where "
        sql = sql & vbCrLf & "conti.idprogetto =10000001 "
        sql = sql & vbCrLf & "and (conti.idgruppi like 'E.2%' or conti.idgruppi like 'D.1%' or conti.idgruppi like 'C%' ) and (conti.idmastro = 4 or conti.idmastro = 1)"

        With rrcd1
            .Open(sql, cn, 3, 3)
            If Not .EOF Then
                .MoveLast()
                passi_attuale = 0
                ProgressBar1.Visible = True
                ' Errors are skipped in place again for the last two passes.
                On Error Resume Next
                Passi = .RecordCount
                Passi = ProgressBar1.Maximum / Passi
                .MoveFirst()
                Do Until .EOF
                    sql = "update  "
                    sql = sql & vbCrLf & "AreaBilOng set idareabil = 4"
                    sql = sql & vbCrLf & "where "
                    sql = sql & vbCrLf & "idconto = " & .Fields("idconto").Value
                    EseguiSqlComm(sql)
                    sql = "update  "
                    sql = sql & vbCrLf & "BilancioRiassuntoDettagliato set idareabil = 4"
                    sql = sql & vbCrLf & "where "
                    sql = sql & vbCrLf & "idconto = " & .Fields("idconto").Value
                    EseguiSqlComm(sql)
                    passi_attuale = passi_attuale + Passi
                    If passi_attuale > ProgressBar1.Maximum Then
                        passi_attuale = ProgressBar1.Maximum
                    End If
                    ProgressBar1.Value = passi_attuale
                    .MoveNext()
                Loop
            End If
            .Close()
        End With

        ' Pass 5 sets area 5 for the remaining project 10000001 accounts with mastro 4 or 1: those
        ' outside C, D.1, E.2 and every A. group. For example, a mastro 1 account in group B.2
        ' goes from 3 in pass 1 to 5 here, while one in A.2 keeps the 3 from pass 1.
        sql = "select "
        sql = sql & vbCrLf & "*"
        sql = sql & vbCrLf & "from conti"
        sql = sql & vbCrLf & "where "
        sql = sql & vbCrLf & "conti.idprogetto =10000001 "
        sql = sql & vbCrLf & "and not (conti.idgruppi like 'E.2%' or conti.idgruppi like 'D.1%' or conti.idgruppi like 'C%' or conti.idgruppi like 'A.%') and (conti.idmastro = 4 or conti.idmastro = 1)"
        With rrcd1
            .Open(sql, cn, 3, 3)
            If Not .EOF Then
                .MoveLast()
                passi_attuale = 0
                ProgressBar1.Visible = True
                On Error Resume Next
                Passi = .RecordCount
                Passi = ProgressBar1.Maximum / Passi
                .MoveFirst()
                Do Until .EOF
                    sql = "update  "
                    sql = sql & vbCrLf & "AreaBilOng set idareabil = 5"
                    sql = sql & vbCrLf & "where "
                    sql = sql & vbCrLf & "idconto = " & .Fields("idconto").Value
                    EseguiSqlComm(sql)
                    sql = "update  "
                    sql = sql & vbCrLf & "BilancioRiassuntoDettagliato set idareabil = 5"
                    sql = sql & vbCrLf & "where "
                    sql = sql & vbCrLf & "idconto = " & .Fields("idconto").Value
                    EseguiSqlComm(sql)
                    passi_attuale = passi_attuale + Passi
                    If passi_attuale > ProgressBar1.Maximum Then
                        passi_attuale = ProgressBar1.Maximum
                    End If
                    ProgressBar1.Value = passi_attuale
                    .MoveNext()
                Loop
            End If
            .Close()

        End With
        ' Exit Sub keeps the normal flow from falling into the error handler below.
        Exit Sub
' Errors are neither reported nor raised to the caller. Resume Next continues after the failing
' statement, so the remaining statements still run even after one has failed.
err_riempi:

        Resume Next
    End Sub
End Class
