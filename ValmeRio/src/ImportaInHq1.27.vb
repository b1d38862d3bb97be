' Copies the rows of four tables from a source database into a target database on the same SQL
' Server instance. Each sub first builds one INSERT…SELECT that adds only the rows whose key is
' not yet in the target, and passes it to CreaEseguiSpImport. A second path then reopens the
' source through CnS with StringaSynchro, walks it with rrcd0 and upserts each row into the target
' through rrcd1 on cn, showing progress on the ImportaParziale form; it runs when errorImp is
' True, or, for datereport, depending on the site settings. The subs share sSql, both recordsets
' and both connections, so one sub must finish before the next starts. Each sub ends by logging
' the import with AggiornaSynchro.
Partial Module ImportaInHq1

    ''' <summary>
    ''' Imports purchase-procedure check rows for one site. C_Sede selects the source rows by
    ''' IdSedeLocale, and a row counts as already present when its ComodoAutoNumberSede is found in
    ''' the target, whichever site wrote it.
    ''' </summary>
    Public Sub Import_ControlloProceduraAcquisti(ByRef DbOut As String, ByRef DbSource As String, ByRef C_Sede As Double)
        ' step1 is the running position of the progress bar and i is the increment per row; both
        ' stay 0 when the source has no rows.
        Dim step1 As Double, i As Double
        ' Any runtime error jumps to errori, which shows the message and resumes at the statement
        ' after the failing one, so a failing row is reported and the loop goes on with the next
        ' row.
        On Error GoTo errori
        Err.Clear()
        sSql = ""
        ' The INSERT and SELECT column lists must stay in the same order; adding a column means
        ' adding it to both lists and to the row-by-row copy below.
        sSql = sSql & vbNewLine & "INSERT INTO [" & DbOut & "].[dbo].[ControlloProceduraAcquisti] ("
        sSql = sSql & vbNewLine & "DutyDate"
        sSql = sSql & vbNewLine & " ,IdSede"
        sSql = sSql & vbNewLine & " ,IdConto"
        sSql = sSql & vbNewLine & " ,IdFornitore"
        sSql = sSql & vbNewLine & " ,IdProcedura"
        sSql = sSql & vbNewLine & " ,Descrizione"
        sSql = sSql & vbNewLine & " ,IdValuta"
        sSql = sSql & vbNewLine & " ,Quantita"
        sSql = sSql & vbNewLine & " ,Prezzo"
        sSql = sSql & vbNewLine & " ,Amount"
        sSql = sSql & vbNewLine & " ,AmountEuro"
        sSql = sSql & vbNewLine & " ,ComodoAutoNumberSede"
        sSql = sSql & vbNewLine & " ,idSedeLocale"
        sSql = sSql & vbNewLine & " )"
        sSql = sSql & vbNewLine & " SELECT "
        sSql = sSql & vbNewLine & "DutyDate"
        sSql = sSql & vbNewLine & " ,IdSede"
        sSql = sSql & vbNewLine & " ,IdConto"
        sSql = sSql & vbNewLine & " ,IdFornitore"
        sSql = sSql & vbNewLine & " ,IdProcedura"
        sSql = sSql & vbNewLine & " ,Descrizione"
        sSql = sSql & vbNewLine & " ,IdValuta"
        sSql = sSql & vbNewLine & " ,Quantita"
        sSql = sSql & vbNewLine & " ,Prezzo"
        sSql = sSql & vbNewLine & " ,Amount"
        sSql = sSql & vbNewLine & " ,AmountEuro"
        sSql = sSql & vbNewLine & " ,ComodoAutoNumberSede"
        sSql = sSql & vbNewLine & " ,idSedeLocale"
        sSql = sSql & vbNewLine & " from [" & DbSource & "].[dbo].[ControlloProceduraAcquisti]"
        sSql = sSql & vbNewLine & " where "
        ' C_Sede is a Double concatenated into the text, so a site value of 3 yields IdSedeLocale
        ' =3.
        sSql = sSql & vbNewLine & " IdSedeLocale =" & C_Sede
        sSql = sSql & vbNewLine & " and "
        ' The correlated NOT EXISTS skips source rows whose ComodoAutoNumberSede is already in the
        ' target, so running the import a second time inserts nothing new.
        sSql = sSql & vbNewLine & " NOT Exists ( select ComodoAutoNumberSede  "
        sSql = sSql & vbNewLine & " from [" & DbOut & "].[dbo].[ControlloProceduraAcquisti]"
        sSql = sSql & vbNewLine & " where "
        sSql = sSql & vbNewLine & " ComodoAutoNumberSede = [" & DbSource & "].[dbo].[ControlloProceduraAcquisti].ComodoAutoNumberSede"
        sSql = sSql & vbNewLine & ")"
        CreaEseguiSpImport(sSql)

        ' The row-by-row path runs only when errorImp is True after the bulk statement. It reads
        ' the same site's rows through the connection opened with StringaSynchro, not through the
        ' DbSource name.
        If errorImp = True Then
            CnS.Open(StringaSynchro)
            sSql = "select * from ControlloProceduraAcquisti"
            sSql = sSql & vbNewLine & " where IdSedeLocale =" & C_Sede

            rrcd0.Open(sSql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "ControlloProceduraAcquisti"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                ' MoveLast comes before reading RecordCount so that the count covers every row;
                ' MoveFirst then rewinds for the loop.
                rrcd0.MoveLast()
                ' i is the bar increment per row. With Maximum 100 and 40 rows, i = 2.5, and after
                ' three rows step1 = 7.5, which CInt shows as 8.
                i = CDbl((ImportaParziale.ProgressBar1.Maximum) / rrcd0.RecordCount)

                step1 = 0

                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = CInt(step1)

            End If
            ' The State check plus EOF means an empty result skips the loop, so the bar keeps its
            ' previous value.
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
                sSql = "select * from "
                sSql = sSql & vbNewLine & " ControlloProceduraAcquisti"
                sSql = sSql & vbNewLine & " where "
                ' The target row is looked up by ComodoAutoNumberSede alone, the same key as the
                ' bulk NOT EXISTS; the value is concatenated without quotes.
                sSql = sSql & vbNewLine & " ComodoAutoNumberSede = " & rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                ' No match means AddNew; otherwise the existing row is overwritten in place, so
                ' this loop is an upsert rather than a plain insert.
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If
                rrcd1.Fields("DutyDate").Value = rrcd0.Fields("DutyDate").Value
                rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value
                rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                rrcd1.Fields("idFornitore").Value = rrcd0.Fields("idFornitore").Value
                rrcd1.Fields("IdProcedura").Value = rrcd0.Fields("IdProcedura").Value
                rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value
                rrcd1.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                rrcd1.Fields("Quantita").Value = rrcd0.Fields("Quantita").Value
                rrcd1.Fields("Prezzo").Value = rrcd0.Fields("Prezzo").Value
                rrcd1.Fields("Amount").Value = rrcd0.Fields("Amount").Value
                rrcd1.Fields("AmountEuro").Value = rrcd0.Fields("AmountEuro").Value
                rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
                rrcd1.Update()
                ' If Update leaves an edit pending, CancelUpdate drops it so that rrcd1 can be
                ' closed and reopened for the next row.
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()
                ' step1 is reset before it would pass Maximum, because adding i once per row can
                ' overshoot through floating-point rounding, and the ProgressBar rejects a Value
                ' above Maximum.
                If step1 + i > ImportaParziale.ProgressBar1.Maximum Then
                    step1 = 0
                End If
                step1 = step1 + i
                ImportaParziale.ProgressBar1.Value = CInt(step1)
                rrcd0.MoveNext()
            Loop
            ' rrcd0 and CnS are closed before leaving, because the other subs open the same shared
            ' objects again.
            rrcd0.Close()
            CnS.Close()
        End If
        ' This line is reached after both paths, even after errors were shown, since Resume Next
        ' carries execution on to here.
        AggiornaSynchro(Identificasede.Id_SedeGlobale, "Import in " & DbOut & " Controlli procedure di acquisto", "")
        Exit Sub
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Imports country representative periods. A row is identified by IdSede plus IdDateStart, and
    ''' which source rows are taken depends on Identificasede.Id_SedeGlobale, Is_Coordinamento and
    ''' Id_sede.
    ''' </summary>
    Public Sub Import_countryrapresentative(ByRef DbOut As String, ByRef DbSource As String)
        Dim step1 As Double, i As Double
        On Error GoTo errori
        Err.Clear()
        sSql = ""
        sSql = sSql & vbNewLine & "INSERT INTO [" & DbOut & "].[dbo].[countryrapresentative] ("
        sSql = sSql & vbNewLine & "IdSede"
        sSql = sSql & vbNewLine & " ,CountryRappresentative"
        sSql = sSql & vbNewLine & " ,IdDateStart"
        sSql = sSql & vbNewLine & " ,IdDateEnd"
        sSql = sSql & vbNewLine & " ,ComodoAutoNumberSede"
        sSql = sSql & vbNewLine & " ,idSedeLocale"
        sSql = sSql & vbNewLine & " )"
        sSql = sSql & vbNewLine & " SELECT "
        sSql = sSql & vbNewLine & "IdSede"
        sSql = sSql & vbNewLine & " ,CountryRappresentative"
        sSql = sSql & vbNewLine & " ,IdDateStart"
        sSql = sSql & vbNewLine & " ,IdDateEnd"
        sSql = sSql & vbNewLine & " ,ComodoAutoNumberSede"
        sSql = sSql & vbNewLine & " ,idSedeLocale"
        sSql = sSql & vbNewLine & " from [" & DbSource & "].[dbo].[countryrapresentative]"
        sSql = sSql & vbNewLine & " where "
        ' With Id_SedeGlobale 1, only rows whose idsedelocale is above 1 are taken. Each optional
        ' filter ends with "and" so that the NOT EXISTS clause can follow it.
        If Identificasede.Id_SedeGlobale = 1 Then
            sSql = sSql & vbNewLine & " idsedelocale > 1 "
            sSql = sSql & vbNewLine & " and "
        End If
        ' When Is_Coordinamento is set and the global site differs from Id_sede, rows from site 1
        ' and from the global site itself are left out. Both filters can apply at once, giving two
        ' joined conditions.
        If Is_Coordinamento And Identificasede.Id_SedeGlobale <> Id_sede Then
            sSql = sSql & vbNewLine & " idsedelocale > 1 and not idsedelocale = " & Identificasede.Id_SedeGlobale
            sSql = sSql & vbNewLine & " and "
        End If
        ' Duplicates are judged on the pair IdSede and IdDateStart, so one site can hold several
        ' periods that start on different dates.
        sSql = sSql & vbNewLine & " NOT Exists ( select IdSede  "
        sSql = sSql & vbNewLine & " from [" & DbOut & "].[dbo].[countryrapresentative]"
        sSql = sSql & vbNewLine & " where "
        sSql = sSql & vbNewLine & " IdSede = [" & DbSource & "].[dbo].[countryrapresentative].IdSede"
        sSql = sSql & vbNewLine & " and IdDateStart = [" & DbSource & "].[dbo].[countryrapresentative].IdDateStart"
        sSql = sSql & vbNewLine & ")"
        CreaEseguiSpImport(sSql)

        If errorImp = True Then
            CnS.Open(StringaSynchro)
            sSql = "select * from countryrapresentative"
            ' The fallback query repeats the same site filters, and the second filter starts with
            ' "where" or "and" depending on whether the first one already opened the clause. For
            ' example, Id_SedeGlobale 4 with coordination yields "where idsedelocale > 1 and not
            ' idsedelocale = 4".
            If Identificasede.Id_SedeGlobale = 1 Then
                sSql = sSql & vbNewLine & " where "
                sSql = sSql & vbNewLine & " idsedelocale > 1"
            End If
            If Is_Coordinamento And Identificasede.Id_SedeGlobale <> Id_sede Then
                sSql = sSql & vbNewLine & If(Identificasede.Id_SedeGlobale = 1, " and", " where") & " idsedelocale > 1 and not idsedelocale = " & Identificasede.Id_SedeGlobale
            End If

            rrcd0.Open(sSql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "countryrapresentative"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                i = CDbl((ImportaParziale.ProgressBar1.Maximum) / rrcd0.RecordCount)

                step1 = 0

                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = CInt(step1)

            End If
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
                sSql = "select * from "
                sSql = sSql & vbNewLine & " countryrapresentative"
                sSql = sSql & vbNewLine & " where "
                sSql = sSql & vbNewLine & " IdSede = " & rrcd0.Fields("idsede").Value
                ' StringaData turns IdDateStart into a SQL date literal, so the lookup matches the
                ' same key pair as the bulk NOT EXISTS.
                sSql = sSql & vbNewLine & " and IdDateStart =  " & StringaData(rrcd0.Fields("IdDateStart").Value)
                rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If
                rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value
                rrcd1.Fields("CountryRappresentative").Value = rrcd0.Fields("CountryRappresentative").Value
                rrcd1.Fields("IdDateStart").Value = rrcd0.Fields("IdDateStart").Value
                rrcd1.Fields("IdDateEnd").Value = rrcd0.Fields("IdDateEnd").Value
                rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
                rrcd1.Update()
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()
                If step1 + i > ImportaParziale.ProgressBar1.Maximum Then
                    step1 = 0
                End If
                step1 = step1 + i
                ImportaParziale.ProgressBar1.Value = CInt(step1)
                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If
        AggiornaSynchro(Identificasede.Id_SedeGlobale, "Import in " & DbOut & " Country Representative", "")
        Exit Sub
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Imports report dates keyed by ID. PrevaleLoco decides whether target rows that share an ID
    ''' with the source are kept (True) or replaced by the source version (False).
    ''' </summary>
    Public Sub Import_datereport(ByRef DbOut As String, ByRef DbSource As String, ByVal PrevaleLoco As Boolean)
        Dim step1 As Double, i As Double
        On Error GoTo errori
        Err.Clear()
        sSql = ""
        ' With PrevaleLoco False, and either a global site other than 1 or coordination, a DELETE
        ' of every target row whose ID is in the source goes in front of the INSERT in the same
        ' sSql batch. The NOT EXISTS below then finds none of those IDs and reinserts them all
        ' from the source.
        If Not PrevaleLoco Then
            If Identificasede.Id_SedeGlobale <> 1 Or Is_Coordinamento Then

                sSql = sSql & vbNewLine & "DELETE FROM [" & DbOut & "].[dbo].[datereport] "
                sSql = sSql & vbNewLine & " WHERE Exists ( select ID  "
                sSql = sSql & vbNewLine & " from [" & DbSource & "].[dbo].[datereport]"
                sSql = sSql & vbNewLine & " where "
                sSql = sSql & vbNewLine & " ID = [" & DbOut & "].[dbo].[datereport].ID"
                sSql = sSql & vbNewLine & ")"
            End If
        End If
        sSql = sSql & vbNewLine & "INSERT INTO [" & DbOut & "].[dbo].[datereport] ("
        sSql = sSql & vbNewLine & "ID"
        sSql = sSql & vbNewLine & " ,IdData"
        sSql = sSql & vbNewLine & " ,KindOfReport"
        sSql = sSql & vbNewLine & " ,Periodo"
        sSql = sSql & vbNewLine & " ,ComodoAutoNumberSede"
        sSql = sSql & vbNewLine & " ,idSedeLocale"
        sSql = sSql & vbNewLine & " )"
        sSql = sSql & vbNewLine & " SELECT "
        sSql = sSql & vbNewLine & "ID"
        sSql = sSql & vbNewLine & " ,IdData"
        sSql = sSql & vbNewLine & " ,KindOfReport"
        sSql = sSql & vbNewLine & " ,Periodo"
        sSql = sSql & vbNewLine & " ,ComodoAutoNumberSede"
        sSql = sSql & vbNewLine & " ,idSedeLocale"
        sSql = sSql & vbNewLine & " from [" & DbSource & "].[dbo].[datereport]"
        sSql = sSql & vbNewLine & " where "
        sSql = sSql & vbNewLine & " NOT Exists ( select ID  "
        sSql = sSql & vbNewLine & " from [" & DbOut & "].[dbo].[datereport]"
        sSql = sSql & vbNewLine & " where "
        sSql = sSql & vbNewLine & " ID = [" & DbSource & "].[dbo].[datereport].ID"
        sSql = sSql & vbNewLine & ")"
        CreaEseguiSpImport(sSql)
        ' This path does not test errorImp. It runs whenever the global site is not 1 and is not a
        ' coordination site whose global id equals Id_sede, and it reads every datereport row with
        ' no site filter.
        If Identificasede.Id_SedeGlobale <> 1 And Not (Is_Coordinamento And Identificasede.Id_SedeGlobale = Id_sede) Then

            CnS.Open(StringaSynchro)
            sSql = "select * from datereport"
            rrcd0.Open(sSql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "Date report"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                i = CDbl((ImportaParziale.ProgressBar1.Maximum) / rrcd0.RecordCount)

                step1 = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = CInt(step1)

            End If
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
                sSql = "select * from "
                sSql = sSql & vbNewLine & " datereport"
                sSql = sSql & vbNewLine & " where "
                ' The lookup key is Id, Periodo and KindOfReport. Id and Periodo are concatenated
                ' without quotes, while KindOfReport is quoted with its single quotes doubled, and
                ' & "" turns a Null field into an empty string before Replace.
                sSql = sSql & vbNewLine & " Id = " & rrcd0.Fields("Id").Value
                sSql = sSql & vbNewLine & " AND "
                sSql = sSql & vbNewLine & " Periodo = " & rrcd0.Fields("Periodo").Value
                sSql = sSql & vbNewLine & " AND "
                sSql = sSql & vbNewLine & " KindOfReport = '" & Replace(rrcd0.Fields("KindOfReport").Value & "", "'", "''") & "'"
                On Error GoTo errori
                rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If
                ' Only these four columns are copied on this path; ComodoAutoNumberSede and
                ' idSedeLocale are written by the bulk INSERT but not here.
                rrcd1.Fields("id").Value = rrcd0.Fields("id").Value
                rrcd1.Fields("iddata").Value = rrcd0.Fields("iddata").Value
                rrcd1.Fields("KindOfReport").Value = rrcd0.Fields("KindOfReport").Value
                rrcd1.Fields("periodo").Value = rrcd0.Fields("periodo").Value
                rrcd1.Update()
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()
                If step1 + i > ImportaParziale.ProgressBar1.Maximum Then
                    step1 = 0
                End If
                step1 = step1 + i
                ImportaParziale.ProgressBar1.Value = CInt(step1)
                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If
        AggiornaSynchro(Identificasede.Id_SedeGlobale, "Import in " & DbOut & " Progetti - Date Interims", "")
        Exit Sub
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Imports payroll description texts from a one-column table in which the description itself is
    ''' the key.
    ''' </summary>
    Public Sub Import_descrizione_buste_paga(ByRef DbOut As String, ByRef DbSource As String)
        Dim step1 As Double, i As Double
        On Error GoTo errori
        Err.Clear()
        sSql = ""
        sSql = sSql & vbNewLine & "INSERT INTO [" & DbOut & "].[dbo].[descrizione_buste_paga] ("
        sSql = sSql & vbNewLine & "description"
        sSql = sSql & vbNewLine & " )"
        sSql = sSql & vbNewLine & " SELECT "
        sSql = sSql & vbNewLine & "description"
        sSql = sSql & vbNewLine & " from [" & DbSource & "].[dbo].[descrizione_buste_paga]"
        sSql = sSql & vbNewLine & " where "
        ' Exact equality on description decides which source texts are new; a text repeated in the
        ' source is inserted once per repetition when the target lacks it.
        sSql = sSql & vbNewLine & " NOT Exists ( select description  "
        sSql = sSql & vbNewLine & " from [" & DbOut & "].[dbo].[descrizione_buste_paga]"
        sSql = sSql & vbNewLine & " where "
        sSql = sSql & vbNewLine & " description = [" & DbSource & "].[dbo].[descrizione_buste_paga].description"
        sSql = sSql & vbNewLine & ")"
        CreaEseguiSpImport(sSql)

        If errorImp = True Then
            CnS.Open(StringaSynchro)
            sSql = "select * from descrizione_buste_paga"

            rrcd0.Open(sSql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "descrizione_buste_paga"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                i = CDbl((ImportaParziale.ProgressBar1.Maximum) / rrcd0.RecordCount)

                step1 = 0

                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = CInt(step1)

            End If
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
                sSql = "select * from "
                sSql = sSql & vbNewLine & " descrizione_buste_paga"
                sSql = sSql & vbNewLine & " where "
                ' The fallback matches with LIKE on the text returned by Controlla_Likestringa
                ' rather than with =, so which row is found depends on how that function prepares
                ' the pattern.
                sSql = sSql & vbNewLine & " description like '" & Controlla_Likestringa(rrcd0.Fields("Description").Value) & "'"
                rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If
                ' When a match exists, the description is written back over the stored one, so
                ' only missing texts produce new rows.
                rrcd1.Fields("Description").Value = rrcd0.Fields("Description").Value
                rrcd1.Update()
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()
                If step1 + i > ImportaParziale.ProgressBar1.Maximum Then
                    step1 = 0
                End If
                step1 = step1 + i
                ImportaParziale.ProgressBar1.Value = CInt(step1)
                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If
        ' Logs the run under the global site id whether or not the row-by-row path was needed.
        AggiornaSynchro(Identificasede.Id_SedeGlobale, "Import in " & DbOut & " Buste Paga - Descrizioni", "")
        Exit Sub
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub


End Module
