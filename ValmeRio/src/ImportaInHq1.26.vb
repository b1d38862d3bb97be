' Copies rows of several account-related tables from a source database into a destination database
' whose names the caller passes. Each routine builds a cross-database INSERT ... SELECT in the
' shared sSql string and hands it to CreaEseguiSpImport. Most of these statements use NOT EXISTS
' on a key column, so keys already in the destination are skipped. In four of the five routines,
' depending on the site globals or on errorImp, the same table is then read through CnS (opened
' with StringaSynchro) and each row is upserted into cn through rrcd1, while the ImportaParziale
' progress bar advances. The recordsets, connections and sSql are module-level and reused, so each
' routine relies on them being closed when it starts, and every routine ends by logging through
' AggiornaSynchro.
Imports Microsoft.Office.Interop.Word

Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Data.Sql
Imports System.Management
Imports ADODB.LockTypeEnum

Partial Module ImportaInHq1



    ''' <summary>
    ''' Inserts the missing ContiBadge keys, then at sites other than 1, and other than a
    ''' coordinating site importing its own data, re-copies every row from the synchro source into
    ''' cn.
    ''' </summary>
    Public Sub Import_ContiBadge(ByRef DbOut As String, ByRef DbSource As String)
        Dim Avanzamento As Double
        Dim ContaC As Double
        ' Any runtime error shows its message and resumes at the next statement, so the routine
        ' keeps going, for example into AggiornaSynchro, even after a failed step.
        On Error GoTo errd
        Err.Clear()

        sSql = ""
        ' Only achi and idConto are copied, and only for IdConto values not yet present in the
        ' destination, so running this twice adds nothing new.
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[ContiBadge] ("
        sSql = sSql & vbCrLf & "achi"
        sSql = sSql & vbCrLf & " ,idConto"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "achi"
        sSql = sSql & vbCrLf & " ,idConto"
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[ContiBadge]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " NOT Exists ( select IdConto  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[ContiBadge]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IdConto = [" & DbSource & "].[dbo].[ContiBadge].IdConto"
        sSql = sSql & vbCrLf & ")"

        CreaEseguiSpImport(sSql)

        ' The row-by-row pass is skipped when Id_SedeGlobale is 1, or when the site is
        ' coordinating and Id_SedeGlobale equals Id_sede; with Id_SedeGlobale 4, Id_sede 1 and
        ' Is_Coordinamento true it runs.
        If Not (Id_SedeGlobale = 1) And Not (Is_Coordinamento And Id_SedeGlobale = Id_sede) Then
            CnS.Open(StringaSynchro)
            sSql = "select * from ContiBadge"
            ' Cursor type 1 and lock type 2 are the ADODB values adOpenKeyset and
            ' adLockPessimistic, so RecordCount is available after the cursor is positioned.
            rrcd0.Open(sSql, CnS, 1, 2)
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "ContiBadge"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                ' Moving to the last record first ensures RecordCount reflects the whole set
                ' before the per-row step is computed; MoveFirst then returns to the start for the
                ' loop.
                rrcd0.MoveLast()
                ' The bar's range is split evenly across the rows: with Maximum 100 and 40 records
                ' each row adds 2.5.
                ContaC = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                Avanzamento = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = Avanzamento
            End If
            ' Checking State keeps the loop from touching a recordset whose Open failed and was
            ' skipped by Resume Next.
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
                sSql = "select * from "
                sSql = sSql & vbCrLf & " ContiBadge"
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " IdConto = " & rrcd0!IdConto
                ' Opens the matching destination row by key; when none exists AddNew starts a new
                ' one, so the following assignments either overwrite or insert.
                rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, adLockPessimistic)
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If
                rrcd1!achi = rrcd0!achi
                rrcd1!idConto = rrcd0!idConto

                rrcd1.Update()
                rrcd1.Close()
                ' If the next step would pass Maximum, which rounding of the per-row step can
                ' cause, the bar restarts from zero instead of setting an out-of-range Value.
                If Avanzamento + ContaC > ImportaParziale.ProgressBar1.Maximum Then Avanzamento = 0
                Avanzamento = Avanzamento + ContaC
                ImportaParziale.ProgressBar1.Value = Avanzamento
                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If

        ' Logged even when an earlier step raised an error, because the handler resumes rather
        ' than exiting.
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Conti Badge", "")
        Exit Sub
' Shared handler: the message box blocks until dismissed, then execution resumes after the failing
' statement.
errd:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Replaces the destination ContiDipendenze wholesale with the source rows, then removes links
    ''' whose account no longer exists in Conti.
    ''' </summary>
    Public Sub Import_ContiDipendenze(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo errd
        Err.Clear()

        ' DELETE and INSERT are concatenated into one batch, so the destination is emptied and
        ' refilled by a single call with no NOT EXISTS guard.
        sSql = "DELETE FROM [" & DbOut & "].[dbo].[ContiDipendenze]"

        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[ContiDipendenze] ("
        sSql = sSql & vbCrLf & "IdConto"
        sSql = sSql & vbCrLf & " ,IDSede"
        sSql = sSql & vbCrLf & " ,IDDipendenza"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "IdConto"
        sSql = sSql & vbCrLf & " ,IDSede"
        sSql = sSql & vbCrLf & " ,IDDipendenza"
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[ContiDipendenze]"

        CreaEseguiSpImport(sSql)

        ' Runs directly on cn against unqualified table names, deleting ContiDipendenze rows whose
        ' IdConto has no row in Conti in the database cn points to.
        sSql = "DELETE FROM ContiDipendenze "
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " NOT Exists ( select IdConto  "
        sSql = sSql & vbCrLf & " from Conti "
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IdConto = ContiDipendenze.IdConto"
        sSql = sSql & vbCrLf & ")"
        cn.Execute(sSql)

        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Budget Lines - Lista sedi", "")
        Exit Sub
errd:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Imports ContiForfait keyed by ComodoAutoNumberSede, filtering by local site, then always
    ''' re-copies the filtered source rows into cn.
    ''' </summary>
    Public Sub Import_ContiForfait(ByRef DbOut As String, ByRef DbSource As String)
        Dim Avanzamento As Double
        Dim ContaC As Double
        On Error GoTo errd
        Err.Clear()

        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[ContiForfait] ("
        sSql = sSql & vbCrLf & "IDconto"
        sSql = sSql & vbCrLf & " ,Forfait"
        sSql = sSql & vbCrLf & " ,QuotaForfait"
        sSql = sSql & vbCrLf & " ,EuroDefinitivo"
        sSql = sSql & vbCrLf & " ,Descrizione"
        sSql = sSql & vbCrLf & " ,DataReportDefinitivo"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " ,QuotaFissa"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "IDconto"
        sSql = sSql & vbCrLf & " ,Forfait"
        sSql = sSql & vbCrLf & " ,QuotaForfait"
        sSql = sSql & vbCrLf & " ,EuroDefinitivo"
        sSql = sSql & vbCrLf & " ,Descrizione"
        sSql = sSql & vbCrLf & " ,DataReportDefinitivo"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " ,QuotaFissa"
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[ContiForfait]"
        sSql = sSql & vbCrLf & " where "
        ' Each filter adds its own trailing "and" so the NOT EXISTS clause that follows always
        ' completes a valid WHERE, whether zero, one or both filters apply.
        If Id_SedeGlobale = 1 Then
            sSql = sSql & vbCrLf & " idsedelocale > 1 "
            sSql = sSql & vbCrLf & " and "
        End If
        ' With Id_SedeGlobale 3, Is_Coordinamento true and Id_sede 1, the clause becomes
        ' "idsedelocale > 1 and not idsedelocale = 3 and NOT Exists (...)", excluding the site's
        ' own rows.
        If Is_Coordinamento And Not (Id_SedeGlobale = Id_sede) Then
            sSql = sSql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            sSql = sSql & vbCrLf & " and "
        End If
        ' Rows are matched on ComodoAutoNumberSede rather than IDconto, so several forfait rows
        ' may share one account.
        sSql = sSql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[ContiForfait]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " ComodoAutoNumberSede = [" & DbSource & "].[dbo].[ContiForfait].ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & ")"

        CreaEseguiSpImport(sSql)

        CnS.Open(StringaSynchro)

        sSql = "select * from ContiForfait"
        ' Unlike the INSERT, this uses ElseIf, so when Id_SedeGlobale is 1 only the idsedelocale >
        ' 1 filter applies here.
        If Id_SedeGlobale = 1 Then
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " idsedelocale > 1"
        ElseIf Is_Coordinamento And Not (Id_SedeGlobale = Id_sede) Then
            sSql = sSql & vbCrLf & " where idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
        End If

        ' Reads from the synchro connection, while the writes below go to cn.
        rrcd0.Open(sSql, CnS, 1, 2)
        If Not rrcd0.EOF Then
            ImportaParziale.Comunica.Text = "ContiForfait"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            rrcd0.MoveLast()
            ContaC = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            Avanzamento = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = Avanzamento
        End If
        Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
            sSql = "select * from "
            sSql = sSql & vbCrLf & " ContiForfait"
            sSql = sSql & vbCrLf & " where "
            ' The key value is concatenated unquoted, so it must be numeric for the lookup to
            ' parse.
            sSql = sSql & vbCrLf & " ComodoAutoNumberSede = " & rrcd0!ComodoAutoNumberSede
            rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, adLockPessimistic)
            If rrcd1.EOF Then
                rrcd1.AddNew()
            End If

            ' All nine columns are assigned, so an existing destination row is fully overwritten
            ' by the source values.
            rrcd1!idconto = rrcd0!IDconto
            rrcd1!forfait = rrcd0!forfait
            rrcd1!quotaForfait = rrcd0!quotaForfait
            rrcd1!EuroDefinitivo = rrcd0!EuroDefinitivo
            rrcd1!Descrizione = rrcd0!Descrizione
            rrcd1!DataReportDefinitivo = rrcd0!DataReportDefinitivo
            rrcd1!ComodoAutoNumberSede = rrcd0!ComodoAutoNumberSede
            rrcd1!idsedelocale = rrcd0!idsedelocale
            rrcd1!QuotaFissa = rrcd0!QuotaFissa

            rrcd1.Update()
            rrcd1.Close()
            If Avanzamento + ContaC > ImportaParziale.ProgressBar1.Maximum Then Avanzamento = 0
            Avanzamento = Avanzamento + ContaC
            ImportaParziale.ProgressBar1.Value = Avanzamento
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        CnS.Close()

        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Budget Lines - Lista Forfait per progetti", "")
        Exit Sub
errd:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Inserts missing idGruppo values into ContiIrap, then runs a row-by-row copy from the synchro
    ''' source only when errorImp is set.
    ''' </summary>
    Public Sub Import_ContiIrap(ByRef DbOut As String, ByRef DbSource As String)
        Dim Avanzamento As Double
        Dim ContaC As Double
        On Error GoTo errd
        Err.Clear()

        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[ContiIrap] ("
        sSql = sSql & vbCrLf & "idGruppo"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "idGruppo"
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[ContiIrap]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " NOT Exists ( select idGruppo  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[ContiIrap]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " idGruppo = [" & DbSource & "].[dbo].[ContiIrap].idGruppo"
        sSql = sSql & vbCrLf & ")"

        CreaEseguiSpImport(sSql)
        ' errorImp is read right after CreaEseguiSpImport; the per-row pass runs only when it is
        ' True.
        If errorImp Then
            CnS.Open(StringaSynchro)
            sSql = "select * from ContiIrap"
            rrcd0.Open(sSql, CnS, 1, 2)
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "ContiIrap"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                ContaC = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                Avanzamento = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = Avanzamento
            End If
            ' This loop tests only EOF, not the recordset State as the other loops do.
            Do While Not rrcd0.EOF
                sSql = "select * from "
                sSql = sSql & vbCrLf & " ContiIrap"
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " idGruppo = " & rrcd0!Idgruppo
                rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, adLockPessimistic)
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If

                ' Only the key column exists to copy, so for an existing row the update writes
                ' back the same value.
                rrcd1!Idgruppo = rrcd0!Idgruppo

                rrcd1.Update()
                rrcd1.Close()
                If Avanzamento + ContaC > ImportaParziale.ProgressBar1.Maximum Then Avanzamento = 0
                Avanzamento = Avanzamento + ContaC
                ImportaParziale.ProgressBar1.Value = Avanzamento
                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If

        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Budget Lines - Irap", "")
        Exit Sub
errd:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Same pattern as ContiIrap, applied to ContiOneriStruttura keyed by IdGruppo.
    ''' </summary>
    Public Sub Import_ContiOneriStruttura(ByRef DbOut As String, ByRef DbSource As String)
        Dim Avanzamento As Double
        Dim ContaC As Double
        On Error GoTo errd
        Err.Clear()

        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[ContiOneriStruttura] ("
        sSql = sSql & vbCrLf & "IdGruppo"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "IdGruppo"
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[ContiOneriStruttura]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " NOT Exists ( select IdGruppo  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[ContiOneriStruttura]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IdGruppo = [" & DbSource & "].[dbo].[ContiOneriStruttura].IdGruppo"
        sSql = sSql & vbCrLf & ")"

        CreaEseguiSpImport(sSql)
        ' As in ContiIrap, the row-by-row copy runs only when errorImp is True after the bulk
        ' insert.
        If errorImp Then
            CnS.Open(StringaSynchro)
            sSql = "select * from ContiOneriStruttura"
            rrcd0.Open(sSql, CnS, 1, 2)
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "ContiOneriStruttura"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                ContaC = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                Avanzamento = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = Avanzamento
            End If
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
                sSql = "select * from "
                sSql = sSql & vbCrLf & " ContiOneriStruttura"
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " IdGruppo = " & rrcd0!Idgruppo
                rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, adLockPessimistic)
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If

                ' The single key column is the only field, so the upsert's effect is adding the
                ' groups missing from cn.
                rrcd1!Idgruppo = rrcd0!Idgruppo

                rrcd1.Update()
                rrcd1.Close()
                If Avanzamento + ContaC > ImportaParziale.ProgressBar1.Maximum Then Avanzamento = 0
                Avanzamento = Avanzamento + ContaC
                ImportaParziale.ProgressBar1.Value = Avanzamento
                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If

        ' Logged whether or not the row-by-row branch ran.
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Budget Lines - Costi struttura", "")
        Exit Sub
errd:
        MsgBox(Err.Description)
        Resume Next
    End Sub


End Module
