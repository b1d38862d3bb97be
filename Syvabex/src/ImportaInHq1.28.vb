' Copies rows of four tables from a source database into a target database in two phases, all
' through module-level state (Ssql, the rrcd0 and rrcd1 recordsets, the CnS and cn connections,
' the ImportaParziale progress form). Each routine first builds a set-based INSERT…SELECT that
' skips rows whose key already exists in the target and hands it to CreaEseguiSpImport. It then
' opens CnS on StringaSynchro, walks the same table row by row and upserts each row into the cn
' database by a single key column, moving the progress bar as it goes. Each routine ends by
' calling AggiornaSynchro with a description. Because the shared recordsets and CnS are reopened
' on every call, they must be closed on entry, and two routines must never run at once.
Imports System.Management
Imports System.Data.SqlClient

Imports ADODB

Partial Module ImportaInHq1
    ''' <summary>
    ''' Copies ContiForfait rows keyed by ComodoAutoNumberSede, excluding local site 1 when the
    ''' global site is 1, and excluding the global site itself when F_Coordinamento reports
    ''' coordination for a global site different from Id_sede.
    ''' </summary>
    Public Sub Import_ContiForfait(ByRef DbOut As String, ByRef DbSource As String)
        ' Resume Next in the handler carries on with the statement after the failing one, so a
        ' failed row only shows a message box and the loop continues.
        On Error GoTo errori
        Err.Clear()

        Ssql = ""
        ' Doubling "]" keeps the name valid inside the brackets: a database name "A]B" becomes
        ' [A]]B].
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(DbOut, "]", "]]") & "].[dbo].[ContiForfait] ("
        Ssql = Ssql & vbCrLf & "IDconto"
        Ssql = Ssql & vbCrLf & " ,Forfait"
        Ssql = Ssql & vbCrLf & " ,QuotaForfait"
        Ssql = Ssql & vbCrLf & " ,EuroDefinitivo"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,DataReportDefinitivo"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,QuotaFissa"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IDconto"
        Ssql = Ssql & vbCrLf & " ,Forfait"
        Ssql = Ssql & vbCrLf & " ,QuotaForfait"
        Ssql = Ssql & vbCrLf & " ,EuroDefinitivo"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,DataReportDefinitivo"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,QuotaFissa"
        Ssql = Ssql & vbCrLf & " from [" & Replace(DbSource, "]", "]]") & "].[dbo].[ContiForfait]"
        ' Each optional filter below ends with " and", and the NOT EXISTS clause always closes the
        ' predicate, so "where" is never left empty.
        Ssql = Ssql & vbCrLf & " where "

        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 "
            Ssql = Ssql & vbCrLf & " and "
        End If

        Dim I_Sede As Double
        I_Sede = F_Coordinamento(Id_SedeGlobale)
        ' I_Sede is combined with the Boolean by bitwise And, so the branch runs when I_Sede
        ' converts to a nonzero integer and the two site ids differ.
        If I_Sede And Id_SedeGlobale <> Id_sede Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            Ssql = Ssql & vbCrLf & " and "
        End If

        ' Rows whose ComodoAutoNumberSede is already in the target are skipped, so running the
        ' import again adds no duplicates: a source key 17 that is already present in DbOut is not
        ' inserted a second time.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede  "
        Ssql = Ssql & vbCrLf & " from [" & Replace(DbOut, "]", "]]") & "].[dbo].[ContiForfait]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " ComodoAutoNumberSede = [" & Replace(DbSource, "]", "]]") & "].[dbo].[ContiForfait].ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & ")"


        ' Unlike the other routines, this one runs the row-by-row phase whatever happens in
        ' CreaEseguiSpImport.
        CreaEseguiSpImport(Ssql)

        ' CnS is opened here and closed after the loop, so it has to be closed on entry.
        CnS.Open(StringaSynchro)

        Ssql = "select * from ContiForfait"
        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " idsedelocale > 1"
        End If

        I_Sede = F_Coordinamento(Id_SedeGlobale)
        If I_Sede And Id_SedeGlobale <> Id_sede Then
            ' The joining word depends on whether a where already exists: with Id_SedeGlobale = 3
            ' and Id_sede = 2 the query becomes "select * from ContiForfait where idsedelocale > 1
            ' and not idsedelocale = 3".
            Ssql = Ssql & vbCrLf & If(Id_SedeGlobale = 1, " and", " where") & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
        End If

        rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        Dim num_rec As Double
        Dim num_zz As Double
        If Not rrcd0.EOF Then
            ImportaParziale.Comunica.Text = "ContiForfait"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            ' Moving to the end before reading RecordCount lets the cursor reach the last row, and
            ' MoveFirst then rewinds for the loop.
            rrcd0.MoveLast()
            ' The step per row spreads the bar over the records: with a Maximum of 100 and 8
            ' records each row adds 12.5, so the bar reaches 100 after the eighth row.
            num_rec = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            num_zz = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = num_zz
        End If
        ' Checking State first ends the loop at once if rrcd0 did not open, because AndAlso then
        ' never reads EOF on a closed recordset.
        Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
            Ssql = "select * from "
            Ssql = Ssql & vbCrLf & " ContiForfait"
            Ssql = Ssql & vbCrLf & " where "

            ' The key is concatenated without quotes, so it must be numeric and not null for the
            ' query to be valid.
            Ssql = Ssql & vbCrLf & " ComodoAutoNumberSede = " & rrcd0.Fields("ComodoAutoNumberSede").Value

            ' The lookup either finds the existing target row or, when it is empty, adds a new
            ' one, so the assignments below serve as both update and insert.
            rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd1.EOF Then
                rrcd1.AddNew()
            End If

            ' Every column, the key included, is overwritten, so an existing target row takes the
            ' source values in full.
            rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
            rrcd1.Fields("Forfait").Value = rrcd0.Fields("Forfait").Value
            rrcd1.Fields("QuotaForfait").Value = rrcd0.Fields("QuotaForfait").Value
            rrcd1.Fields("EuroDefinitivo").Value = rrcd0.Fields("EuroDefinitivo").Value
            rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value
            rrcd1.Fields("DataReportDefinitivo").Value = rrcd0.Fields("DataReportDefinitivo").Value
            rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
            rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
            rrcd1.Fields("QuotaFissa").Value = rrcd0.Fields("QuotaFissa").Value

            rrcd1.Update()
            rrcd1.Close()

            ' Rounding can push the running total just past Maximum, and assigning that to Value
            ' would raise an error; restarting from zero keeps it in range.
            If num_zz + num_rec > ImportaParziale.ProgressBar1.Maximum Then
                num_zz = 0
            End If
            num_zz = num_zz + num_rec
            ImportaParziale.ProgressBar1.Value = num_zz
            rrcd0.MoveNext()
        Loop

        rrcd0.Close()
        CnS.Close()

        ' Logging happens even when the source table returned no rows.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Budget Lines - Lista Forfait per progetti", "")

        Exit Sub
' Shows the error text and goes back to the statement after the one that failed.
errori:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Copies the single-column ContiIrap table keyed by idGruppo, and runs the row-by-row phase
    ''' only when errorImp is True after CreaEseguiSpImport.
    ''' </summary>
    Public Sub Import_ContiIrap(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo errori
        Err.Clear()

        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(DbOut, "]", "]]") & "].[dbo].[ContiIrap] ("
        Ssql = Ssql & vbCrLf & "idGruppo"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "idGruppo"

        Ssql = Ssql & vbCrLf & " from [" & Replace(DbSource, "]", "]]") & "].[dbo].[ContiIrap]"
        Ssql = Ssql & vbCrLf & " where "


        ' With no site filter, NOT EXISTS is the entire where clause, so only idGruppo values
        ' missing from the target are inserted.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select idGruppo  "
        Ssql = Ssql & vbCrLf & " from [" & Replace(DbOut, "]", "]]") & "].[dbo].[ContiIrap]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " idGruppo = [" & Replace(DbSource, "]", "]]") & "].[dbo].[ContiIrap].idGruppo"
        Ssql = Ssql & vbCrLf & ")"


        CreaEseguiSpImport(Ssql)
        ' When errorImp is not True the whole second phase is skipped, but AggiornaSynchro below
        ' still runs.
        If errorImp = True Then


            CnS.Open(StringaSynchro)

            Ssql = "select * from ContiIrap"

            rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            Dim num_rec As Double
            Dim num_zz As Double
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "ContiIrap"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                num_rec = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                num_zz = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = num_zz
            End If
            ' This loop checks only EOF, so it relies on rrcd0 having opened.
            Do While Not rrcd0.EOF
                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " ContiIrap"
                Ssql = Ssql & vbCrLf & " where "

                ' idGruppo is concatenated without quotes, so it must be numeric.
                Ssql = Ssql & vbCrLf & " idGruppo = " & rrcd0.Fields("IdGruppo").Value

                rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If

                ' Only the key is copied, so an existing row is rewritten with the value it
                ' already holds, and a missing one is created.
                rrcd1.Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
                rrcd1.Update()
                rrcd1.Close()

                If num_zz + num_rec > ImportaParziale.ProgressBar1.Maximum Then
                    num_zz = 0
                End If
                num_zz = num_zz + num_rec
                ImportaParziale.ProgressBar1.Value = num_zz
                rrcd0.MoveNext()
            Loop

            rrcd0.Close()
            CnS.Close()
        End If
        ' Runs whether or not the second phase ran.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Budget Lines - Irap", "")

        Exit Sub
errori:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Same two-phase copy as for ContiIrap, applied to ContiOneriStruttura keyed by IdGruppo, with
    ''' the second phase gated on errorImp.
    ''' </summary>
    Public Sub Import_ContiOneriStruttura(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo errori
        Err.Clear()

        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(DbOut, "]", "]]") & "].[dbo].[ContiOneriStruttura] ("
        Ssql = Ssql & vbCrLf & "IdGruppo"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdGruppo"

        Ssql = Ssql & vbCrLf & " from [" & Replace(DbSource, "]", "]]") & "].[dbo].[ContiOneriStruttura]"
        Ssql = Ssql & vbCrLf & " where "


        ' Only IdGruppo values not already in the target are inserted.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select IdGruppo  "
        Ssql = Ssql & vbCrLf & " from [" & Replace(DbOut, "]", "]]") & "].[dbo].[ContiOneriStruttura]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IdGruppo = [" & Replace(DbSource, "]", "]]") & "].[dbo].[ContiOneriStruttura].IdGruppo"
        Ssql = Ssql & vbCrLf & ")"


        CreaEseguiSpImport(Ssql)
        ' The row-by-row phase depends on errorImp being True.
        If errorImp = True Then


            CnS.Open(StringaSynchro)

            Ssql = "select * from ContiOneriStruttura"

            rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            Dim num_rec As Double
            Dim num_zz As Double
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "ContiOneriStruttura"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                num_rec = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                num_zz = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = num_zz
            End If
            ' The State check stops the loop immediately if rrcd0 failed to open.
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " ContiOneriStruttura"
                Ssql = Ssql & vbCrLf & " where "

                Ssql = Ssql & vbCrLf & " IdGruppo = " & rrcd0.Fields("IdGruppo").Value

                rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If

                ' As in ContiIrap, only the key column is written, which in practice inserts the
                ' rows that are missing.
                rrcd1.Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
                rrcd1.Update()
                rrcd1.Close()

                If num_zz + num_rec > ImportaParziale.ProgressBar1.Maximum Then
                    num_zz = 0
                End If
                num_zz = num_zz + num_rec
                ImportaParziale.ProgressBar1.Value = num_zz
                rrcd0.MoveNext()
            Loop

            rrcd0.Close()
            CnS.Close()
        End If
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Budget Lines - Costi struttura", "")

        Exit Sub
errori:
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Copies ControlloProceduraAcquisti rows for the single local site C_Sede, keyed by
    ''' ComodoAutoNumberSede.
    ''' </summary>
    Public Sub Import_ControlloProceduraAcquisti(ByRef DbOut As String, ByRef DbSource As String, ByRef C_Sede As Double)
        On Error GoTo errori
        Err.Clear()

        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(DbOut, "]", "]]") & "].[dbo].[ControlloProceduraAcquisti] ("
        Ssql = Ssql & vbCrLf & "DutyDate"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdConto"
        Ssql = Ssql & vbCrLf & " ,IdFornitore"
        Ssql = Ssql & vbCrLf & " ,IdProcedura"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,Quantita"
        Ssql = Ssql & vbCrLf & " ,Prezzo"
        Ssql = Ssql & vbCrLf & " ,Amount"
        Ssql = Ssql & vbCrLf & " ,AmountEuro"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "DutyDate"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdConto"
        Ssql = Ssql & vbCrLf & " ,IdFornitore"
        Ssql = Ssql & vbCrLf & " ,IdProcedura"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,Quantita"
        Ssql = Ssql & vbCrLf & " ,Prezzo"
        Ssql = Ssql & vbCrLf & " ,Amount"
        Ssql = Ssql & vbCrLf & " ,AmountEuro"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " from [" & Replace(DbSource, "]", "]]") & "].[dbo].[ControlloProceduraAcquisti]"
        Ssql = Ssql & vbCrLf & " where "

        ' C_Sede is concatenated as text: with C_Sede = 4 the clause reads "IdSedeLocale =4", so
        ' only that site's rows are inserted.
        Ssql = Ssql & vbCrLf & " IdSedeLocale =" & C_Sede
        Ssql = Ssql & vbCrLf & " and "

        Ssql = Ssql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede  "
        Ssql = Ssql & vbCrLf & " from [" & Replace(DbOut, "]", "]]") & "].[dbo].[ControlloProceduraAcquisti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " ComodoAutoNumberSede = [" & Replace(DbSource, "]", "]]") & "].[dbo].[ControlloProceduraAcquisti].ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & ")"


        CreaEseguiSpImport(Ssql)
        If errorImp = True Then


            CnS.Open(StringaSynchro)

            Ssql = "select * from ControlloProceduraAcquisti"
            ' The row-by-row read uses the same site filter, so it walks only the rows the insert
            ' considered.
            Ssql = Ssql & vbCrLf & " where IdSedeLocale =" & C_Sede

            rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            Dim num_rec As Double
            Dim num_zz As Double
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "ControlloProceduraAcquisti"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                num_rec = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                num_zz = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = num_zz
            End If
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " ControlloProceduraAcquisti"
                Ssql = Ssql & vbCrLf & " where "

                ' ComodoAutoNumberSede is concatenated without quotes, so it must be numeric.
                Ssql = Ssql & vbCrLf & " ComodoAutoNumberSede = " & rrcd0.Fields("ComodoAutoNumberSede").Value

                rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If

                rrcd1.Fields("DutyDate").Value = rrcd0.Fields("DutyDate").Value
                rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value
                rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                rrcd1.Fields("IdFornitore").Value = rrcd0.Fields("IdFornitore").Value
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
                ' If Update raises an error, the handler resumes here with the row still in edit
                ' mode, and CancelUpdate discards the pending edit so Close can run.
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()

                If num_zz + num_rec > ImportaParziale.ProgressBar1.Maximum Then
                    num_zz = 0
                End If
                num_zz = num_zz + num_rec
                ImportaParziale.ProgressBar1.Value = num_zz
                ' Advancing the read cursor last means a failure on any earlier statement in the
                ' body still moves on to the next source row.
                rrcd0.MoveNext()
            Loop

            rrcd0.Close()
            CnS.Close()
        End If
        ' Logged whether or not the second phase ran.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Controlli procedure di acquisto", "")

        Exit Sub
errori:
        MsgBox(Err.Description)
        Resume Next

    End Sub

End Module
