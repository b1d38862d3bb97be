' Copies three tables (country representatives, project report dates and payslip descriptions)
' from a source database into a target database named by the caller. Each routine first builds a
' set-based INSERT ... SELECT that adds only source rows whose key is missing in the target, and
' hands it to CreaEseguiSpImport. Then, when errorImp is set or the site test requires it, the
' routine re-reads the rows over CnS, upserts them one by one through cn and drives the progress
' bar on ImportaParziale. All three share Ssql, rrcd0, rrcd1 and CnS, so each recordset and CnS
' must be closed before the next step reopens it. Each routine ends by calling AggiornaSynchro
' with a label for the step.
Imports ADODB
Partial Module ImportaInHq1

    ''' <summary>
    ''' Adds country representatives missing from DbOut, keyed on IdSede plus IdDateStart, then
    ''' falls back to a row-by-row copy if errorImp is set after the bulk statement.
    ''' </summary>
    Public Sub Import_countryrapresentative(ByRef DbOut As String, ByRef DbSource As String)
        Dim progressive As Double
        Dim Step1 As Double

        ' The handler shows the error text and resumes at the statement after the one that failed,
        ' so a failing step is reported and skipped rather than ending the import.
        On Error GoTo errorHandler
        Err.Clear()

        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[countryrapresentative] ("
        Ssql = Ssql & vbCrLf & "IdSede"
        Ssql = Ssql & vbCrLf & " ,CountryRappresentative"
        Ssql = Ssql & vbCrLf & " ,IdDateStart"
        Ssql = Ssql & vbCrLf & " ,IdDateEnd"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdSede"
        Ssql = Ssql & vbCrLf & " ,CountryRappresentative"
        Ssql = Ssql & vbCrLf & " ,IdDateStart"
        Ssql = Ssql & vbCrLf & " ,IdDateEnd"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[countryrapresentative]"
        Ssql = Ssql & vbCrLf & " where "

        ' At site 1 only rows from other local sites (idsedelocale greater than 1) are taken; the
        ' trailing and joins this filter to the NOT EXISTS clause added below.
        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 "
            Ssql = Ssql & vbCrLf & " and "
        End If
        ' A coordinating site that is not the current Id_sede also skips its own rows; if both
        ' conditions hold the filters simply stack, e.g. idsedelocale > 1 and idsedelocale > 1 and
        ' not idsedelocale = 3.
        If F_Coordinamento(Id_SedeGlobale) And Not Id_SedeGlobale = Id_sede Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            Ssql = Ssql & vbCrLf & " and "
        End If

        ' Rows already in the target with the same IdSede and IdDateStart are left untouched, so
        ' rerunning the import adds nothing twice.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select IdSede  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[countryrapresentative]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IdSede = " & "[" & DbSource & "].[dbo].[countryrapresentative].IdSede"
        Ssql = Ssql & vbCrLf & " and IdDateStart = " & "[" & DbSource & "].[dbo].[countryrapresentative].IdDateStart"
        Ssql = Ssql & vbCrLf & ")"
        CreaEseguiSpImport(Ssql)
        ' Fallback path: the same rows are read from the connection opened with StringaSynchro and
        ' written one at a time through cn.
        If errorImp Then
            CnS.Open(StringaSynchro)
            Ssql = "select * from countryrapresentative"
            If Id_SedeGlobale = 1 Then
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " idsedelocale > 1"
            End If
            If F_Coordinamento(Id_SedeGlobale) And Not Id_SedeGlobale = Id_sede Then
                ' When site 1 has already opened the WHERE clause this condition is joined with
                ' and; otherwise it starts the clause itself.
                Ssql = Ssql & vbCrLf & If(Id_SedeGlobale = 1, " and", " where") & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            End If

            rrcd0.Open(Ssql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "countryrapresentative"
                ImportaParziale.Refresh()

                ImportaParziale.ProgressBar1.Visible = True
                ' MoveLast on the keyset cursor makes RecordCount reliable; Step1 spreads the bar
                ' over the rows, e.g. a Maximum of 100 and 40 rows gives 2.5 per row, and
                ' MoveFirst rewinds before the loop.
                rrcd0.MoveLast()
                Step1 = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                progressive = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = progressive
            End If
            ' Testing State first ends the loop quietly if the Open above failed and the handler
            ' resumed past it, instead of raising again on EOF.
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " countryrapresentative"
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " IdSede = " & rrcd0!idsede
                Ssql = Ssql & vbCrLf & " and IdDateStart =  " & StringaData(rrcd0!iddatestart)
                rrcd1.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' No matching row in the target means a new one is added; otherwise the found row
                ' is overwritten, so this is an upsert on IdSede and IdDateStart.
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If
                rrcd1!idsede = rrcd0!idsede
                rrcd1!CountryRappresentative = rrcd0!CountryRappresentative
                rrcd1!iddatestart = rrcd0!iddatestart
                rrcd1!IdDateEnd = rrcd0!IdDateEnd
                rrcd1!ComodoAutoNumberSede = rrcd0!ComodoAutoNumberSede
                rrcd1!idsedelocale = rrcd0!idsedelocale
                rrcd1.Update()
                ' If Update failed and the handler resumed here, the pending edit is discarded so
                ' Close can succeed and the next row starts clean.
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()
                ' Keeps the bar from exceeding Maximum, for example when accumulated rounding of
                ' Step1 pushes the sum past it, by wrapping back to zero.
                If progressive + Step1 > ImportaParziale.ProgressBar1.Maximum Then
                    progressive = 0
                End If
                progressive = progressive + Step1
                ImportaParziale.ProgressBar1.Value = progressive

                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If

        ' Runs even after handled errors, since the handler resumes execution.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Country Representative", "")

        Exit Sub
errorHandler:
        MsgBox(Err.Description)

        Resume Next
    End Sub
    ''' <summary>
    ''' Brings report dates into DbOut, keyed on ID, Periodo and KindOfReport. PrevaleLoco and the
    ''' site settings decide whether matching target rows are deleted first, and afterwards the user
    ''' is asked about projects whose IdData differs.
    ''' </summary>
    Public Sub Import_datereport(ByRef DbOut As String, ByRef DbSource As String, ByVal PrevaleLoco As Boolean)
        Dim progressive As Double
        Dim Step1 As Double

        On Error GoTo errorHandler
        Err.Clear()

        Ssql = ""

        ' With PrevaleLoco, each target row whose ID also appears in the source is deleted before
        ' the insert, but only for IDs above 10000001, so the source version of those rows
        ' replaces the target one.
        If PrevaleLoco Then
            Ssql = Ssql & vbCrLf & "DELETE FROM [" & DbOut & "].[dbo].[datereport] "
            Ssql = Ssql & vbCrLf & " WHERE Exists ( select ID  "
            Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[datereport]"
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " ID = [" & DbOut & "].[dbo].[datereport].ID"
            Ssql = Ssql & vbCrLf & ")"
            Ssql = Ssql & vbCrLf & " AND ID > 10000001 "
        Else
            ' And binds tighter than Or here: the delete runs at any site other than 1, or at a
            ' coordinating site that is the current Id_sede.
            If Id_SedeGlobale <> 1 Or F_Coordinamento(Id_SedeGlobale) And Id_SedeGlobale = Id_sede Then
                Ssql = Ssql & vbCrLf & "DELETE FROM [" & DbOut & "].[dbo].[datereport] "
                Ssql = Ssql & vbCrLf & " WHERE Exists ( select ID  "
                Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[datereport]"
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " ID = [" & DbOut & "].[dbo].[datereport].ID"
                Ssql = Ssql & vbCrLf & ")"
            End If
        End If

        ' Appended to the same batch as any DELETE above, so the delete runs first and the removed
        ' rows are reinserted from the source.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[datereport] ("
        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,IdData"
        Ssql = Ssql & vbCrLf & " ,KindOfReport"
        Ssql = Ssql & vbCrLf & " ,Periodo"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & " ID"
        Ssql = Ssql & vbCrLf & " ,IdData"
        Ssql = Ssql & vbCrLf & " ,KindOfReport"
        Ssql = Ssql & vbCrLf & " ,Periodo"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[datereport]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " NOT Exists ( select ID  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[datereport]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " ID = " & "[" & DbSource & "].[dbo].[datereport].ID"
        Ssql = Ssql & vbCrLf & " AND "
        Ssql = Ssql & vbCrLf & " Periodo = " & "[" & DbSource & "].[dbo].[datereport].Periodo"
        Ssql = Ssql & vbCrLf & " AND "
        Ssql = Ssql & vbCrLf & " KindOfReport = " & "[" & DbSource & "].[dbo].[datereport].KindOfReport"
        Ssql = Ssql & vbCrLf & ")"
        CreaEseguiSpImport(Ssql)
        ' Unlike the other routines, this pass is chosen by the site test rather than by errorImp:
        ' it runs at sites other than 1, except a coordinating site that is the current Id_sede.
        If Id_SedeGlobale <> 1 And Not (F_Coordinamento(Id_SedeGlobale) And Id_SedeGlobale = Id_sede) Then
            CnS.Open(StringaSynchro)
            Ssql = "select * from datereport"
            rrcd0.Open(Ssql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "datereport"
                ImportaParziale.Refresh()

                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                Step1 = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                progressive = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = progressive
            End If
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " datereport"
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " ID = " & rrcd0!ID
                Ssql = Ssql & vbCrLf & " AND "
                Ssql = Ssql & vbCrLf & " Periodo = " & rrcd0!Periodo
                Ssql = Ssql & vbCrLf & " AND "
                ' Doubling single quotes keeps KindOfReport a valid string literal, and appending
                ' an empty string turns a Null value into an empty one.
                Ssql = Ssql & vbCrLf & " KindOfReport = '" & Replace(rrcd0!KindOfReport & "", "'", "''") & "'"
                rrcd1.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If
                rrcd1!id = rrcd0!id
                rrcd1!iddata = rrcd0!iddata
                rrcd1!KindOfReport = rrcd0!KindOfReport
                rrcd1!Periodo = rrcd0!Periodo
                rrcd1!ComodoAutoNumberSede = rrcd0!ComodoAutoNumberSede
                rrcd1!idsedelocale = rrcd0!idsedelocale
                rrcd1.Update()
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()
                If progressive + Step1 > ImportaParziale.ProgressBar1.Maximum Then
                    progressive = 0
                End If
                progressive = progressive + Step1
                ImportaParziale.ProgressBar1.Value = progressive

                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If

        ' IdProg holds the last project ID already offered to the user, so each re-query continues
        ' after it.
        Dim IdProg As Double = 0
        Dim SelNumero As String = ""
' Finds target rows that match a source row on ID, Periodo and KindOfReport but carry a different
' IdData, ordered by ID; the ID filter is added only when IsNt returns False for IdProg.
dac100:
        Ssql = " SELECT "
        Ssql = Ssql & vbCrLf & " ID"
        Ssql = Ssql & vbCrLf & " ,IdData"
        Ssql = Ssql & vbCrLf & " ,KindOfReport"
        Ssql = Ssql & vbCrLf & " ,Periodo"
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[datereport]"
        Ssql = Ssql & vbCrLf & " where "
        If Not IsNt(IdProg) Then
            Ssql = Ssql & vbCrLf & " ID >" & IdProg
            Ssql = Ssql & vbCrLf & " AND "
        End If
        Ssql = Ssql & vbCrLf & " Exists ( select ID  "
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[datereport]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " ID = " & "[" & DbOut & "].[dbo].[datereport].ID"
        Ssql = Ssql & vbCrLf & " AND "
        Ssql = Ssql & vbCrLf & " Periodo = " & "[" & DbOut & "].[dbo].[datereport].Periodo"
        Ssql = Ssql & vbCrLf & " AND "
        Ssql = Ssql & vbCrLf & " KindOfReport = " & "[" & DbOut & "].[dbo].[datereport].KindOfReport"
        Ssql = Ssql & vbCrLf & " AND NOT"
        Ssql = Ssql & vbCrLf & " IdData = " & "[" & DbOut & "].[dbo].[datereport].IdData"
        Ssql = Ssql & vbCrLf & ")"
        Ssql = Ssql & vbCrLf & " ORDER BY ID"
        rrcd0.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' The loop body always jumps back to dac100 to re-query, so each project is offered once.
        ' With mismatches under IDs 5 and 8, the first pass asks about 5, the next query with ID >
        ' 5 asks about 8, and the third finds nothing and leaves the loop.
        Do While Not rrcd0.EOF
            IdProg = rrcd0!id
            SelNumero = F_TitoloBreve(IdProg)
            If MsgBox("Vuoi sostituire le date report " & vbCrLf & "del progetto " & SelNumero & vbCrLf & "con quelle ricevute dal loco?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then

                ' The recordset is closed before the rows it was reading are rewritten, and before
                ' dac100 reopens it.
                rrcd0.Close()

                ' Every row of the project is removed through cn's default database, not only the
                ' mismatched ones, and then all of its source rows are inserted by ID.
                sql = "Delete from datereport where id = " & IdProg
                cn.Execute(sql)

                Ssql = "INSERT INTO [" & DbOut & "].[dbo].[datereport] ("
                Ssql = Ssql & vbCrLf & "ID"
                Ssql = Ssql & vbCrLf & " ,IdData"
                Ssql = Ssql & vbCrLf & " ,KindOfReport"
                Ssql = Ssql & vbCrLf & " ,Periodo"
                Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
                Ssql = Ssql & vbCrLf & " ,idSedeLocale"
                Ssql = Ssql & vbCrLf & " )"
                Ssql = Ssql & vbCrLf & " SELECT "
                Ssql = Ssql & vbCrLf & " ID"
                Ssql = Ssql & vbCrLf & " ,IdData"
                Ssql = Ssql & vbCrLf & " ,KindOfReport"
                Ssql = Ssql & vbCrLf & " ,Periodo"
                Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
                Ssql = Ssql & vbCrLf & " ,idSedeLocale"
                Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[datereport]"
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " ID = " & IdProg
                CreaEseguiSpImport(Ssql)
            Else
                rrcd0.Close()
            End If
            GoTo dac100
        Loop
        rrcd0.Close()
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Progetti - Date Interims", "")

        Exit Sub
errorHandler:
        MsgBox(Err.Description)

        Resume Next
    End Sub

    ''' <summary>
    ''' Adds payslip descriptions missing from DbOut, matching on the description text alone, with
    ''' the same errorImp fallback as the country representative import.
    ''' </summary>
    Public Sub Import_descrizione_buste_paga(ByRef DbOut As String, ByRef DbSource As String)
        Dim progressive As Double
        Dim Step1 As Double

        On Error GoTo errorHandler
        Err.Clear()
        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[descrizione_buste_paga] ("
        Ssql = Ssql & vbCrLf & "description"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "description"
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[descrizione_buste_paga]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " NOT Exists ( select description  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[descrizione_buste_paga]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " description = " & "[" & DbSource & "].[dbo].[descrizione_buste_paga].description"
        Ssql = Ssql & vbCrLf & ")"
        CreaEseguiSpImport(Ssql)

        If errorImp Then
            CnS.Open(StringaSynchro)
            Ssql = "select * from descrizione_buste_paga"
            rrcd0.Open(Ssql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "descrizione_buste_paga"
                ImportaParziale.Refresh()

                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                Step1 = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                progressive = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = progressive
            End If
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " descrizione_buste_paga"
                Ssql = Ssql & vbCrLf & " where "
                ' The fallback matches with LIKE on the text passed through Controlla_Likestringa,
                ' whereas the bulk insert compares descriptions with plain equality.
                Ssql = Ssql & vbCrLf & " description like '" & Controlla_Likestringa(rrcd0!Description) & "'"
                rrcd1.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If

                ' When a row was found, this rewrites it with the source text, so in practice only
                ' new descriptions add rows.
                rrcd1!Description = rrcd0!Description

                rrcd1.Update()
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()
                If progressive + Step1 > ImportaParziale.ProgressBar1.Maximum Then
                    progressive = 0
                End If
                progressive = progressive + Step1
                ImportaParziale.ProgressBar1.Value = progressive

                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Buste Paga - Descrizioni", "")
        Exit Sub
errorHandler:
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Module
