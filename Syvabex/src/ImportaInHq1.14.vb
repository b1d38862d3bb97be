' Copies rows of the BudgetVenditeIncassi and BudgetVenditeMensili tables from a source database
' into an output database, one table per procedure. Each procedure first builds one INSERT ...
' SELECT that adds only rows whose key is missing in the output, and hands it to
' CreaEseguiSpImport. When errorImp is set after that call, it falls back to reading every row
' through CnS and writing each one through cn, showing progress on ImportaParziale. Both
' procedures share the module-level Ssql, rrcd0, rrcd1 and connections, so one call must finish
' before the next reuses them. Both end by logging the step with AggiornaSynchro.
Imports ADODB
Imports System.Math

Partial Module ImportaInHq1

    ''' <summary>
    ''' Imports BudgetVenditeIncassi keyed by IdDebito; DbOut and DbSource are database names placed
    ''' into three-part object names.
    ''' </summary>
    Public Sub Import_BudgetVenditeIncassi(ByRef DbOut As String, ByRef DbSource As String)
        Dim Inc As Double
        Dim Avanza As Double
        Dim DbOutSql As String
        Dim DbSourceSql As String


        ' Any runtime error from here on jumps to the handler at the end, so a failed step
        ' abandons the rest of the procedure.
        On Error GoTo err_import_BudgetVenditeIncassi

        Err.Clear()
        Ssql = ""

        ' Doubling closing brackets keeps each name inside its [ ] quoting, e.g. a name A]B
        ' becomes [A]]B].
        DbOutSql = Replace(DbOut, "]", "]]")
        DbSourceSql = Replace(DbSource, "]", "]]")

        ' The INSERT and SELECT column lists match position by position, so a column added to one
        ' list must go into the other at the same place.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOutSql & "].[dbo].[BudgetVenditeIncassi] ("
        Ssql = Ssql & vbCrLf & "IdDebito"
        Ssql = Ssql & vbCrLf & " ,IdConto"
        Ssql = Ssql & vbCrLf & " ,NRrate"
        Ssql = Ssql & vbCrLf & " ,RataNr"
        Ssql = Ssql & vbCrLf & " ,IdData"
        Ssql = Ssql & vbCrLf & " ,DataPagamento"
        Ssql = Ssql & vbCrLf & " ,ImportoPagamento"
        Ssql = Ssql & vbCrLf & " ,Note"
        Ssql = Ssql & vbCrLf & " ,IDPagamento"
        Ssql = Ssql & vbCrLf & " ,IDBanca"
        Ssql = Ssql & vbCrLf & " ,AliquotaIva"
        Ssql = Ssql & vbCrLf & " ,Pagato"
        Ssql = Ssql & vbCrLf & " ,importopagato"

        Ssql = Ssql & vbCrLf & " )"

        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdDebito"
        Ssql = Ssql & vbCrLf & " ,IdConto"
        Ssql = Ssql & vbCrLf & " ,NRrate"
        Ssql = Ssql & vbCrLf & " ,RataNr"
        Ssql = Ssql & vbCrLf & " ,IdData"
        Ssql = Ssql & vbCrLf & " ,DataPagamento"
        Ssql = Ssql & vbCrLf & " ,ImportoPagamento"
        Ssql = Ssql & vbCrLf & " ,Note"
        Ssql = Ssql & vbCrLf & " ,IDPagamento"
        Ssql = Ssql & vbCrLf & " ,IDBanca"
        Ssql = Ssql & vbCrLf & " ,AliquotaIva"
        Ssql = Ssql & vbCrLf & " ,Pagato"
        Ssql = Ssql & vbCrLf & " ,importopagato"

        Ssql = Ssql & vbCrLf & " from [" & DbSourceSql & "].[dbo].[BudgetVenditeIncassi]"
        Ssql = Ssql & vbCrLf & " where "

        ' Correlated subquery: a source row is inserted only when no output row has the same
        ' IdDebito, so a second run adds no duplicates and leaves existing output rows unchanged.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select " & "IdDebito  "
        Ssql = Ssql & vbCrLf & " from [" & DbOutSql & "].[dbo].[BudgetVenditeIncassi]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " " & "IdDebito" & " = [" & DbSourceSql & "].[dbo].[BudgetVenditeIncassi]." & "IdDebito"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpImport(Ssql)
        ' The row-by-row path is taken only when errorImp is set after the bulk statement; unlike
        ' the INSERT, it also overwrites rows that already exist in the target.
        If errorImp Then


            CnS.Open(StringaSynchro)

            Ssql = "select * from BudgetVenditeIncassi"

            ' The keyset cursor gives a usable RecordCount for sizing the progress bar.
            rrcd0.Open(Ssql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "BudgetVenditeIncassi"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                ' Moving to the last row before reading RecordCount makes the count complete, and
                ' MoveFirst then rewinds so the loop starts at the first row; e.g. Maximum 100 and
                ' 40 rows give Inc 2.5. On an empty table this block and the loop are both
                ' skipped.
                rrcd0.MoveLast()
                Inc = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                Avanza = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = Avanza
            End If
            Do While Not rrcd0.EOF


                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " BudgetVenditeIncassi"
                Ssql = Ssql & vbCrLf & " where "
                ' The key is appended as a bare literal, so for IdDebito 57 the filter reads
                ' IdDebito = 57 against the table on cn.
                Ssql = Ssql & vbCrLf & " IdDebito" & " = " & rrcd0.Fields("IdDebito").Value


                rrcd1.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                ' With no match a new row is added; otherwise the found row is edited in place, so
                ' its existing values are replaced by the source values.
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If
                rrcd1.Fields("IdDebito").Value = rrcd0.Fields("IdDebito").Value
                ' ADO looks up fields by name without regard to case, so idconto matches the
                ' IdConto column.
                rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                rrcd1.Fields("NRrate").Value = rrcd0.Fields("NRrate").Value
                rrcd1.Fields("RataNr").Value = rrcd0.Fields("RataNr").Value
                rrcd1.Fields("iddata").Value = rrcd0.Fields("iddata").Value
                rrcd1.Fields("Datapagamento").Value = rrcd0.Fields("Datapagamento").Value
                rrcd1.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value
                rrcd1.Fields("Note").Value = rrcd0.Fields("Note").Value

                rrcd1.Fields("IdPagamento").Value = rrcd0.Fields("IdPagamento").Value
                rrcd1.Fields("IdBanca").Value = rrcd0.Fields("IdBanca").Value
                rrcd1.Fields("AliquotaIva").Value = rrcd0.Fields("AliquotaIva").Value
                rrcd1.Fields("Pagato").Value = rrcd0.Fields("Pagato").Value
                rrcd1.Fields("ImportoPagato").Value = rrcd0.Fields("ImportoPagato").Value
                ' Update commits the row before Close, and closing rrcd1 on each pass lets it be
                ' reopened with the next key.
                rrcd1.Update()
                rrcd1.Close()

                ' Restarting from zero when the next step would pass Maximum keeps Value within
                ' the bar's range, e.g. if rounding makes the total exceed 100, the bar restarts
                ' instead.
                If Avanza + Inc > ImportaParziale.ProgressBar1.Maximum Then
                    Avanza = 0
                End If

                Avanza = Avanza + Inc
                ImportaParziale.ProgressBar1.Value = Avanza
                rrcd0.MoveNext()
            Loop

            rrcd0.Close()

            CnS.Close()

        End If

        ' Runs after either path, including when the bulk insert succeeded, and logs the step with
        ' the output database name.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Budget Vendite Incassi")

        Exit Sub
' An error stops the import here. Open recordsets and the sync connection are closed, and
' AggiornaSynchro does not run after an error.
err_import_BudgetVenditeIncassi:
        MsgBox(Err.Description)
        ChiudiRecordsetImportHq1()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Same two-path import for BudgetVenditeMensili keyed by IdBudget, with a shorter column set
    ''' that has no IdData, Pagato or ImportoPagato.
    ''' </summary>
    Public Sub Import_BudgetVenditeMensili(ByRef DbOut As String, ByRef DbSource As String)
        Dim Inc As Double
        Dim Avanza As Double
        Dim DbOutSql As String
        Dim DbSourceSql As String


        On Error GoTo err_import_BudgetVenditeMensili

        Err.Clear()
        Ssql = ""

        DbOutSql = Replace(DbOut, "]", "]]")
        DbSourceSql = Replace(DbSource, "]", "]]")

        ' As in the previous procedure, both column lists must stay aligned column for column.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOutSql & "].[dbo].[BudgetVenditeMensili] ("
        Ssql = Ssql & vbCrLf & "IdBudget"
        Ssql = Ssql & vbCrLf & " ,IdConto"
        Ssql = Ssql & vbCrLf & " ,NRrate"
        Ssql = Ssql & vbCrLf & " ,RataNr"
        Ssql = Ssql & vbCrLf & " ,DataPagamento"
        Ssql = Ssql & vbCrLf & " ,ImportoPagamento"
        Ssql = Ssql & vbCrLf & " ,Note"
        Ssql = Ssql & vbCrLf & " ,AliquotaIva"
        Ssql = Ssql & vbCrLf & " ,IDPagamento"
        Ssql = Ssql & vbCrLf & " ,IDBanca"

        Ssql = Ssql & vbCrLf & " )"

        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdBudget"
        Ssql = Ssql & vbCrLf & " ,IdConto"
        Ssql = Ssql & vbCrLf & " ,NRrate"
        Ssql = Ssql & vbCrLf & " ,RataNr"
        Ssql = Ssql & vbCrLf & " ,DataPagamento"
        Ssql = Ssql & vbCrLf & " ,ImportoPagamento"
        Ssql = Ssql & vbCrLf & " ,Note"
        Ssql = Ssql & vbCrLf & " ,AliquotaIva"
        Ssql = Ssql & vbCrLf & " ,IDPagamento"
        Ssql = Ssql & vbCrLf & " ,IDBanca"

        Ssql = Ssql & vbCrLf & " from [" & DbSourceSql & "].[dbo].[BudgetVenditeMensili]"
        Ssql = Ssql & vbCrLf & " where "

        ' Only source rows whose IdBudget is absent from the output table are inserted.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select " & "IdBudget  "
        Ssql = Ssql & vbCrLf & " from [" & DbOutSql & "].[dbo].[BudgetVenditeMensili]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " " & "IdBudget" & " = [" & DbSourceSql & "].[dbo].[BudgetVenditeMensili]." & "IdBudget"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpImport(Ssql)
        ' The row-by-row copy through CnS and cn runs only when errorImp is set after the bulk
        ' statement.
        If errorImp Then


            CnS.Open(StringaSynchro)

            Ssql = "select * from BudgetVenditeMensili"

            rrcd0.Open(Ssql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "BudgetVenditeMensili"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                ' The step size makes the bar reach Maximum after the last row; e.g. Maximum 100
                ' with 8 rows gives 12.5 per row.
                Inc = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                Avanza = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = Avanza
            End If
            Do While Not rrcd0.EOF


                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " BudgetVenditeMensili"
                Ssql = Ssql & vbCrLf & " where "
                ' IdBudget is written unquoted, so it is compared as a numeric literal.
                Ssql = Ssql & vbCrLf & " IdBudget" & " = " & rrcd0.Fields("IdBudget").Value


                rrcd1.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                ' Missing rows are created, and rows that are found are overwritten with the
                ' source values.
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If
                rrcd1.Fields("IdBudget").Value = rrcd0.Fields("IdBudget").Value
                rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                rrcd1.Fields("NRrate").Value = rrcd0.Fields("NRrate").Value
                rrcd1.Fields("RataNr").Value = rrcd0.Fields("RataNr").Value

                rrcd1.Fields("Datapagamento").Value = rrcd0.Fields("Datapagamento").Value
                rrcd1.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value
                rrcd1.Fields("Note").Value = rrcd0.Fields("Note").Value
                rrcd1.Fields("AliquotaIva").Value = rrcd0.Fields("AliquotaIva").Value
                rrcd1.Fields("IdPagamento").Value = rrcd0.Fields("IdPagamento").Value
                rrcd1.Fields("IdBanca").Value = rrcd0.Fields("IdBanca").Value

                rrcd1.Update()
                rrcd1.Close()

                ' The same overflow guard as in the previous procedure keeps the bar's Value
                ' within Maximum.
                If Avanza + Inc > ImportaParziale.ProgressBar1.Maximum Then
                    Avanza = 0
                End If

                Avanza = Avanza + Inc
                ImportaParziale.ProgressBar1.Value = Avanza
                rrcd0.MoveNext()
            Loop

            rrcd0.Close()

            CnS.Close()

        End If

        ' Logs the step whether the rows went through the bulk insert or the fallback loop.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Budget Vendite Mensili")

        Exit Sub
' An error stops the import here, closes what is open and skips the sync log.
err_import_BudgetVenditeMensili:
        MsgBox(Err.Description)
        ChiudiRecordsetImportHq1()
        Exit Sub
    End Sub

End Module
