' Copies four project-related tables (per-site dependencies, submitted reports, site lists and
' term records) from the DbSource database into the DbOut database. Each sub runs the same
' sequence: an INSERT ... SELECT of source rows whose key is absent from the target, sent through
' CreaEseguiSpImport; for three of the tables, a DELETE on cn of rows whose project is gone from
' progetti; then, unless the site gate excludes it, a row-by-row upsert from the sync connection
' CnS into cn that drives ImportaParziale's progress bar; and finally an AggiornaSynchro log
' entry. All four share the module-level sSql, cn, CnS, rrcd0 and rrcd1, so one import must finish
' before the next starts, and each sub opens and closes CnS itself.
#Region "Imports"
Imports System.ComponentModel
Imports System.Data.OleDb
Imports System.Data.SqlClient
#End Region

Partial Module ImportaInHq1

    ''' <summary>
    ''' Keyed by Id alone. DbOut and DbSource are placed inside brackets to form three-part names,
    ''' so they must be database names that the connection used by CreaEseguiSpImport can reach that
    ''' way.
    ''' </summary>
    Public Sub Import_ProgettiDipendenze(ByRef DbOut As String, ByRef DbSource As String)
        ' Any runtime error jumps to erroracapo, which shows the message and resumes at the
        ' statement after the one that failed, so later steps still run after a failure.
        On Error GoTo erroracapo
        Err.Clear()

        Dim progresso As Double
        Dim monitor As Double

        ' sSql is shared module state, so it is reset before each statement is built; the leading
        ' vbCrLf only adds whitespace to the SQL.
        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO" & " [" & DbOut & "].[dbo].[ProgettiDipendenze] ("
        sSql = sSql & vbCrLf & "Id"
        sSql = sSql & vbCrLf & " ,IDSede"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "Id"
        sSql = sSql & vbCrLf & " ,IDSede"
        sSql = sSql & vbCrLf & " from" & " [" & DbSource & "].[dbo].[ProgettiDipendenze]"
        sSql = sSql & vbCrLf & " where "
        ' The correlated NOT EXISTS adds only Ids missing from the target and leaves existing
        ' target rows untouched: with source Ids 1, 2, 3 and target Id 2, only 1 and 3 are
        ' inserted.
        sSql = sSql & vbCrLf & " NOT Exists ( select Id  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[ProgettiDipendenze]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " Id = [" & DbSource & "].[dbo].[ProgettiDipendenze].Id"
        sSql = sSql & vbCrLf & ")"

        CreaEseguiSpImport(sSql)
        ' The table name is unqualified, so this runs in whatever database cn points at. It
        ' removes dependency rows whose Id has no matching progetti.Id. It runs after the insert,
        ' so freshly inserted orphans are removed as well.
        sSql = "DELETE FROM ProgettiDipendenze "
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " NOT Exists ( select Id  "
        sSql = sSql & vbCrLf & " from progetti "
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " Id = ProgettiDipendenze.Id"
        sSql = sSql & vbCrLf & ")"

        cn.Execute(sSql)

        ' Sync is skipped when the global site is 1, or when Is_Coordinamento is set and the
        ' global site equals Id_sede. For example, Id_SedeGlobale 3 with Is_Coordinamento False
        ' runs the sync, while Id_SedeGlobale 3 with Is_Coordinamento True and Id_sede 3 skips it.
        If Not Id_SedeGlobale = 1 And Not (Is_Coordinamento And Id_SedeGlobale = Id_sede) Then
            CnS.Open(StringaSynchro)
            sSql = "select * from ProgettiDipendenze"
            ' A keyset cursor gives a usable RecordCount after MoveLast, which the progress step
            ' below depends on.
            rrcd0.Open(sSql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "ProgettiDipendenze"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                ' This is the progress increment per row. With Maximum 100 and 400 rows it is
                ' 0.25. It is only computed when rows exist; for an empty table the loop body
                ' never runs.
                monitor = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                progresso = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = progresso
            End If
            ' Testing State as well as EOF means that if the Open above failed and execution
            ' resumed, the loop is skipped rather than reading a closed recordset.
            While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso rrcd0.EOF = False

                sSql = "select * from "
                sSql = sSql & vbCrLf & " ProgettiDipendenze"
                sSql = sSql & vbCrLf & " where "
                ' The Id is concatenated as a bare literal, so it only forms valid SQL for a
                ' numeric key.
                sSql = sSql & vbCrLf & " Id = " & rrcd0("id").Value
                rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                ' This is an upsert: a missing row is appended with AddNew, an existing row is
                ' edited in place, and in both cases every field is overwritten with the sync
                ' value.
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If
                rrcd1("id").Value = rrcd0("id").Value
                rrcd1("idsede").Value = rrcd0("idsede").Value
                rrcd1.Update()
                ' If Update raised an error and execution resumed, the edit would still be
                ' pending; CancelUpdate discards it so that Close and the next Open on rrcd1 can
                ' proceed.
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()
                ' The bar wraps to 0 when the next step would pass Maximum. With Maximum 100 and 3
                ' rows, monitor is 33.33…, and rounding can push the third sum just above 100,
                ' which this check catches.
                If progresso + monitor > ImportaParziale.ProgressBar1.Maximum Then
                    progresso = 0
                End If
                progresso = progresso + monitor
                ImportaParziale.ProgressBar1.Value = progresso
                rrcd0.MoveNext()
            End While
            rrcd0.Close()
            CnS.Close()
        End If

        ' This is reached whether or not the sync ran, and also after errors, because the handler
        ' resumes.
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Progetti - Elenco sedi di pertinenza", "")
        Exit Sub

erroracapo:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Reports use the composite key ID plus ReportDate, so one project can hold many reports; both
    ''' the insert guard and the per-row lookup match on both columns.
    ''' </summary>
    Public Sub Import_ProgettiReports(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo erroracapo
        Err.Clear()

        Dim progresso As Double
        Dim monitor As Double

        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO" & " [" & DbOut & "].[dbo].[ProgettiReports] ("
        sSql = sSql & vbCrLf & "ID"
        sSql = sSql & vbCrLf & " ,StartDate"
        sSql = sSql & vbCrLf & " ,EndDate"
        sSql = sSql & vbCrLf & " ,ReportDate"
        sSql = sSql & vbCrLf & " ,CashDate"
        sSql = sSql & vbCrLf & " ,IdValuta"
        sSql = sSql & vbCrLf & " ,Spent"
        sSql = sSql & vbCrLf & " ,SpentEuro"
        sSql = sSql & vbCrLf & " ,FundsRequest"
        sSql = sSql & vbCrLf & " ,CashRequest"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "ID"
        sSql = sSql & vbCrLf & " ,StartDate"
        sSql = sSql & vbCrLf & " ,EndDate"
        sSql = sSql & vbCrLf & " ,ReportDate"
        sSql = sSql & vbCrLf & " ,CashDate"
        sSql = sSql & vbCrLf & " ,IdValuta"
        sSql = sSql & vbCrLf & " ,Spent"
        sSql = sSql & vbCrLf & " ,SpentEuro"
        sSql = sSql & vbCrLf & " ,FundsRequest"
        sSql = sSql & vbCrLf & " ,CashRequest"
        sSql = sSql & vbCrLf & " from" & " [" & DbSource & "].[dbo].[ProgettiReports]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " NOT Exists ( select ID  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[ProgettiReports]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " ID = [" & DbSource & "].[dbo].[ProgettiReports].ID"
        sSql = sSql & vbCrLf & " and "
        ' A source row with ID 7 and a new ReportDate is inserted even though ID 7 already has
        ' other reports in the target.
        sSql = sSql & vbCrLf & " ReportDate = [" & DbSource & "].[dbo].[ProgettiReports].ReportDate"
        sSql = sSql & vbCrLf & ")"

        CreaEseguiSpImport(sSql)

        ' This removes reports whose Id no longer exists in progetti, using the same
        ' unqualified-table rule as the dependency delete.
        sSql = "DELETE FROM ProgettiReports "
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " NOT Exists ( select Id  "
        sSql = sSql & vbCrLf & " from progetti "
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " Id = ProgettiReports.Id"
        sSql = sSql & vbCrLf & ")"

        cn.Execute(sSql)

        If Not Id_SedeGlobale = 1 And Not (Is_Coordinamento And Id_SedeGlobale = Id_sede) Then
            CnS.Open(StringaSynchro)
            sSql = "select * from ProgettiReports"
            rrcd0.Open(sSql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "ProgettiReports"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                monitor = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                progresso = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = progresso
            End If
            While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso rrcd0.EOF = False

                sSql = "select * from "
                sSql = sSql & vbCrLf & " ProgettiReports"
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " ID = " & rrcd0("id").Value
                sSql = sSql & vbCrLf & " and "
                ' The date is turned into a SQL literal by StringaData, so whether an existing row
                ' is found depends on that format matching the column.
                sSql = sSql & vbCrLf & " ReportDate = " & StringaData(rrcd0("ReportDate").Value)
                rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If
                rrcd1("id").Value = rrcd0("id").Value
                rrcd1("StartDate").Value = rrcd0("StartDate").Value
                rrcd1("EndDate").Value = rrcd0("EndDate").Value
                rrcd1("ReportDate").Value = rrcd0("ReportDate").Value
                rrcd1("CashDate").Value = rrcd0("CashDate").Value
                rrcd1("IdValuta").Value = rrcd0("IdValuta").Value
                rrcd1("Spent").Value = rrcd0("Spent").Value
                rrcd1("SpentEuro").Value = rrcd0("SpentEuro").Value
                rrcd1("FundsRequest").Value = rrcd0("FundsRequest").Value
                rrcd1("CashRequest").Value = rrcd0("CashRequest").Value
                rrcd1.Update()
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()
                ' This follows the same wrap-around rule as the progress bar in the other imports.
                If progresso + monitor > ImportaParziale.ProgressBar1.Maximum Then
                    progresso = 0
                End If
                progresso = progresso + monitor
                ImportaParziale.ProgressBar1.Value = progresso
                rrcd0.MoveNext()
            End While
            rrcd0.Close()
            CnS.Close()
        End If

        ' This logs the step as "Rendiconti presentati" under the current global site.
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Progetti - Rendiconti presentati", "")
        Exit Sub

erroracapo:
        ' Unlike the other handlers, this one shows no message; errors in this import only resume
        ' silently.
        Resume Next
    End Sub

    ''' <summary>
    ''' This is a link table keyed by the pair idProgetto and idSede with no Id column, so a project
    ''' appears once for each site it belongs to.
    ''' </summary>
    Public Sub Import_ProgettiSedi(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo erroracapo
        Err.Clear()

        Dim progresso As Double
        Dim monitor As Double

        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO" & " [" & DbOut & "].[dbo].[ProgettiSedi] ("
        sSql = sSql & vbCrLf & "idProgetto"
        sSql = sSql & vbCrLf & " ,idSede"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "idProgetto"
        sSql = sSql & vbCrLf & " ,idSede"
        sSql = sSql & vbCrLf & " from" & " [" & DbSource & "].[dbo].[ProgettiSedi]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " NOT Exists ( select idProgetto  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[ProgettiSedi]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " idProgetto = [" & DbSource & "].[dbo].[ProgettiSedi].idProgetto"
        sSql = sSql & vbCrLf & " and "
        ' The pair guard lets project 5 gain site 2 in the target even when it already lists site
        ' 1.
        sSql = sSql & vbCrLf & " idsede = [" & DbSource & "].[dbo].[ProgettiSedi].idSede"
        sSql = sSql & vbCrLf & ")"

        CreaEseguiSpImport(sSql)

        ' Orphans are found by matching ProgettiSedi.idProgetto against progetti.Id.
        sSql = "DELETE FROM ProgettiSedi "
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " NOT Exists ( select Id  "
        sSql = sSql & vbCrLf & " from progetti "
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " Id = ProgettiSedi.idProgetto"
        sSql = sSql & vbCrLf & ")"

        cn.Execute(sSql)

        ' Only the site-1 test gates this sync; the coordinating-site condition used by the other
        ' three imports is not applied here.
        If Not Id_SedeGlobale = 1 Then
            CnS.Open(StringaSynchro)
            sSql = "select * from ProgettiSedi"
            rrcd0.Open(sSql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "ProgettiSedi"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                monitor = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                progresso = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = progresso
            End If
            While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso rrcd0.EOF = False

                sSql = "select * from "
                sSql = sSql & vbCrLf & " ProgettiSedi"
                sSql = sSql & vbCrLf & " where "
                ' Both key values are concatenated unquoted, so both must be numeric.
                sSql = sSql & vbCrLf & " idProgetto = " & rrcd0("idprogetto").Value
                sSql = sSql & vbCrLf & " and "
                sSql = sSql & vbCrLf & " idSede = " & rrcd0("idsede").Value
                rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If
                ' Writing the key columns back is needed for new rows; for matched rows it
                ' rewrites the same values.
                rrcd1("idprogetto").Value = rrcd0("idprogetto").Value
                rrcd1("idsede").Value = rrcd0("idsede").Value
                rrcd1.Update()
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()
                If progresso + monitor > ImportaParziale.ProgressBar1.Maximum Then
                    progresso = 0
                End If
                progresso = progresso + monitor
                ImportaParziale.ProgressBar1.Value = progresso
                rrcd0.MoveNext()
            End While
            rrcd0.Close()
            CnS.Close()
        End If

        ' This logs the step as "Lista sedi" under the current global site.
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Progetti - Lista sedi", "")
        Exit Sub

erroracapo:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Keyed by ID alone. No DELETE step follows the insert, so term rows stay in place even after
    ''' their project leaves progetti.
    ''' </summary>
    Public Sub Import_progettitermine(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo erroracapo
        Err.Clear()

        Dim progresso As Double
        Dim monitor As Double

        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO" & " [" & DbOut & "].[dbo].[progettitermine] ("
        sSql = sSql & vbCrLf & "ID"
        sSql = sSql & vbCrLf & " ,Giorni"
        sSql = sSql & vbCrLf & " ,Audit"
        sSql = sSql & vbCrLf & " ,dataAudit"
        sSql = sSql & vbCrLf & " ,UltimoReport"
        sSql = sSql & vbCrLf & " ,dataRendiconto"
        sSql = sSql & vbCrLf & " ,IDstato"
        sSql = sSql & vbCrLf & " ,TassoBudget"
        sSql = sSql & vbCrLf & " ,Rendiconto"
        sSql = sSql & vbCrLf & " ,IdProgettoPrincipale"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "ID"
        sSql = sSql & vbCrLf & " ,Giorni"
        sSql = sSql & vbCrLf & " ,Audit"
        sSql = sSql & vbCrLf & " ,dataAudit"
        sSql = sSql & vbCrLf & " ,UltimoReport"
        sSql = sSql & vbCrLf & " ,dataRendiconto"
        sSql = sSql & vbCrLf & " ,IDstato"
        sSql = sSql & vbCrLf & " ,TassoBudget"
        sSql = sSql & vbCrLf & " ,Rendiconto"
        sSql = sSql & vbCrLf & " ,IdProgettoPrincipale"
        sSql = sSql & vbCrLf & " from" & " [" & DbSource & "].[dbo].[progettitermine]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " NOT Exists ( select ID  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[progettitermine]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " ID = [" & DbSource & "].[dbo].[progettitermine].ID"
        sSql = sSql & vbCrLf & ")"

        ' Only IDs missing from the target are inserted; differing values in existing rows are
        ' corrected later by the sync loop, when it runs.
        CreaEseguiSpImport(sSql)

        ' This uses the same two-part gate as the dependency and report imports.
        If Not Id_SedeGlobale = 1 And Not (Is_Coordinamento And Id_SedeGlobale = Id_sede) Then
            CnS.Open(StringaSynchro)
            sSql = "select * from progettitermine"
            rrcd0.Open(sSql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "progettitermine"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                monitor = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                progresso = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = progresso
            End If
            While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso rrcd0.EOF = False

                sSql = "select * from "
                sSql = sSql & vbCrLf & " progettitermine"
                sSql = sSql & vbCrLf & " where "
                ' Same row lookup pattern: a single numeric ID selects at most one target row to
                ' update, or none to append.
                sSql = sSql & vbCrLf & " ID = " & rrcd0("id").Value
                rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If
                rrcd1("id").Value = rrcd0("id").Value
                rrcd1("Giorni").Value = rrcd0("Giorni").Value
                rrcd1("Audit").Value = rrcd0("Audit").Value
                rrcd1("DataAudit").Value = rrcd0("DataAudit").Value
                rrcd1("UltimoReport").Value = rrcd0("UltimoReport").Value
                rrcd1("DataRendiconto").Value = rrcd0("DataRendiconto").Value
                rrcd1("IdStato").Value = rrcd0("IdStato").Value
                rrcd1("TassoBudget").Value = rrcd0("TassoBudget").Value
                rrcd1("Rendiconto").Value = rrcd0("Rendiconto").Value
                ' All ten columns are copied, including IdProgettoPrincipale, so a row's link to a
                ' principal project follows the sync source.
                rrcd1("IdProgettoPrincipale").Value = rrcd0("IdProgettoPrincipale").Value
                rrcd1.Update()
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()
                If progresso + monitor > ImportaParziale.ProgressBar1.Maximum Then
                    progresso = 0
                End If
                progresso = progresso + monitor
                ImportaParziale.ProgressBar1.Value = progresso
                rrcd0.MoveNext()
            End While
            rrcd0.Close()
            CnS.Close()
        End If
        ' This logs the step as "Termini di riferimento". It is also reached when the sync was
        ' skipped or an earlier step failed.
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Progetti - Termini di riferimento", "")
        Exit Sub

erroracapo:
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Module
