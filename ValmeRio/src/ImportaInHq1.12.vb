' Copies budget sales collection rows and monthly budget rows into the BudgetVenditeIncassi and
' BudgetVenditeMensili tables of the database named by DbOut. Each sub first builds a
' cross-database INSERT ... SELECT that adds only source rows whose key is missing in the target,
' and hands it to CreaEseguiSpImport. If errorImp is set afterwards, the sub instead reads the
' rows through the CnS connection and writes each one through cn, inserting or overwriting by key
' while advancing the ImportaParziale progress bar. Both subs share the module-level sSql, rrcd0,
' rrcd1, CnS and cn, and end by recording the import with AggiornaSynchro.
Imports ADODB
Imports System.Data.SqlClient
Imports ADODB.Recordset


Partial Module ImportaInHq1

    ''' <summary>
    ''' Imports BudgetVenditeIncassi keyed on IdDebito; DbOut and DbSource are database names placed
    ''' inside bracketed three-part table names.
    ''' </summary>
    Public Sub Import_BudgetVenditeIncassi(ByRef DbOut As String, ByRef DbSource As String)

        ' Any error shows a message box, closes what is open and stops the sub before
        ' AggiornaSynchro.
        On Error GoTo errori
        ' Pos is the current bar value and Incr the bar share per record; Double keeps fractional
        ' steps such as 0.25 from being lost.
        Dim Pos As Double
        Dim NumRec As Double
        Dim Incr As Double

        Err.Clear()

        sSql = ""
        ' Doubling each ] escapes a closing bracket inside the database name so it stays one
        ' bracketed identifier, e.g. Db]X becomes [Db]]X].
        sSql = sSql & vbCrLf & "INSERT INTO [" & Replace(DbOut, "]", "]]") & "].[dbo].[BudgetVenditeIncassi] ("
        sSql = sSql & vbCrLf & "IdDebito"
        sSql = sSql & vbCrLf & " ,IdConto"
        sSql = sSql & vbCrLf & " ,NRrate"
        sSql = sSql & vbCrLf & " ,RataNr"
        sSql = sSql & vbCrLf & " ,IdData"
        sSql = sSql & vbCrLf & " ,DataPagamento"
        sSql = sSql & vbCrLf & " ,ImportoPagamento"
        sSql = sSql & vbCrLf & " ,Note"
        sSql = sSql & vbCrLf & " ,IDPagamento"
        sSql = sSql & vbCrLf & " ,IDBanca"
        sSql = sSql & vbCrLf & " ,AliquotaIva"
        sSql = sSql & vbCrLf & " ,Pagato"
        sSql = sSql & vbCrLf & " ,importopagato"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        ' This column list must follow the INSERT list in the same order, since values are matched
        ' by position.
        sSql = sSql & vbCrLf & "IdDebito"
        sSql = sSql & vbCrLf & " ,IdConto"
        sSql = sSql & vbCrLf & " ,NRrate"
        sSql = sSql & vbCrLf & " ,RataNr"
        sSql = sSql & vbCrLf & " ,IdData"
        sSql = sSql & vbCrLf & " ,DataPagamento"
        sSql = sSql & vbCrLf & " ,ImportoPagamento"
        sSql = sSql & vbCrLf & " ,Note"
        sSql = sSql & vbCrLf & " ,IDPagamento"
        sSql = sSql & vbCrLf & " ,IDBanca"
        sSql = sSql & vbCrLf & " ,AliquotaIva"
        sSql = sSql & vbCrLf & " ,Pagato"
        sSql = sSql & vbCrLf & " ,importopagato"
        sSql = sSql & vbCrLf & " from [" & Replace(DbSource, "]", "]]") & "].[dbo].[BudgetVenditeIncassi]"
        sSql = sSql & vbCrLf & " where "
        ' NOT EXISTS keeps out any source row whose IdDebito is already in the target, so a rerun
        ' adds only new rows and leaves existing ones unchanged.
        sSql = sSql & vbCrLf & " NOT Exists ( select IdDebito  "
        sSql = sSql & vbCrLf & " from [" & Replace(DbOut, "]", "]]") & "].[dbo].[BudgetVenditeIncassi]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IdDebito = [" & Replace(DbSource, "]", "]]") & "].[dbo].[BudgetVenditeIncassi].IdDebito"
        sSql = sSql & vbCrLf & ")"

        CreaEseguiSpImport(sSql)

        ' When errorImp is set after the bulk statement, rows are copied one at a time instead,
        ' from the synchro connection to cn.
        If errorImp Then
            CnS.Open(StringaSynchro)


            ' The unqualified table name resolves in the database StringaSynchro connects to, not
            ' in DbSource.
            sSql = "select * from BudgetVenditeIncassi"


            rrcd0.Open(sSql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            ' Progress setup runs only for a non-empty set, which also keeps the division below
            ' from running with NumRec of zero.
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "BudgetVenditeIncassi"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                ' Moving to the end before reading RecordCount makes the keyset count cover every
                ' row; MoveFirst then rewinds for the loop.
                rrcd0.MoveLast()
                NumRec = rrcd0.RecordCount
                ' Example: a bar Maximum of 100 and 400 rows gives Incr 0.25, so the bar fills
                ' once over the whole loop.
                Incr = ImportaParziale.ProgressBar1.Maximum / NumRec
                Pos = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = Pos
            End If

            Do While Not rrcd0.EOF

                sSql = "select * from "
                sSql = sSql & vbCrLf & " BudgetVenditeIncassi"
                sSql = sSql & vbCrLf & " where "
                ' The key is concatenated unquoted, so the lookup expects IdDebito to be numeric.
                sSql = sSql & vbCrLf & " IdDebito = " & rrcd0("idDebito").Value

                rrcd1.Open(sSql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                ' No match means a new row; a match is overwritten field by field, making this an
                ' insert-or-update by IdDebito, unlike the bulk path, which never updates.
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If

                rrcd1("idDebito").Value = rrcd0("idDebito").Value
                rrcd1("idconto").Value = rrcd0("idconto").Value
                rrcd1("NrRate").Value = rrcd0("NrRate").Value
                rrcd1("RataNr").Value = rrcd0("RataNr").Value
                rrcd1("iddata").Value = rrcd0("iddata").Value
                rrcd1("DataPagamento").Value = rrcd0("DataPagamento").Value
                rrcd1("ImportoPagamento").Value = rrcd0("ImportoPagamento").Value
                rrcd1("Note").Value = rrcd0("Note").Value
                rrcd1("IDPagamento").Value = rrcd0("IDPagamento").Value
                rrcd1("IdBanca").Value = rrcd0("IdBanca").Value
                rrcd1("AliquotaIva").Value = rrcd0("AliquotaIva").Value
                rrcd1("Pagato").Value = rrcd0("Pagato").Value
                rrcd1("ImportoPagato").Value = rrcd0("ImportoPagato").Value

                ' Update writes the row; rrcd1 is closed on each pass so it can be reopened with
                ' the next key's query.
                rrcd1.Update()
                rrcd1.Close()
                ' Wrapping Pos to zero keeps the value given to the bar within its Maximum, which
                ' the summed Incr steps could otherwise pass through rounding.
                If Pos + Incr > ImportaParziale.ProgressBar1.Maximum Then
                    Pos = 0
                End If
                Pos = Pos + Incr
                ImportaParziale.ProgressBar1.Value = Pos
                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If

        ' Reached on either path when no error occurs, recording the import for Id_SedeGlobale
        ' with a message naming DbOut.
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Budget Vendite Incassi")

        ' Exit Sub keeps normal flow from falling into the error handler.
        Exit Sub
errori:
        MsgBox(Err.Description)
        ChiudiRecordsetImportHq1()


    End Sub
    ''' <summary>
    ''' Same two-step import for BudgetVenditeMensili keyed on IdBudget; it has no IdData, Pagato or
    ''' ImportoPagato columns, and lists AliquotaIva before IDPagamento in both lists.
    ''' </summary>
    Public Sub Import_BudgetVenditeMensili(ByRef DbOut As String, ByRef DbSource As String)

        ' As in the sub above, any error jumps to errori, which shows the message and closes open
        ' recordsets, skipping AggiornaSynchro.
        On Error GoTo errori
        Dim Pos As Double
        Dim NumRec As Double
        Dim Incr As Double

        Err.Clear()

        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO [" & Replace(DbOut, "]", "]]") & "].[dbo].[BudgetVenditeMensili] ("
        sSql = sSql & vbCrLf & "IdBudget"
        sSql = sSql & vbCrLf & " ,IdConto"
        sSql = sSql & vbCrLf & " ,NRrate"
        sSql = sSql & vbCrLf & " ,RataNr"
        sSql = sSql & vbCrLf & " ,DataPagamento"
        sSql = sSql & vbCrLf & " ,ImportoPagamento"
        sSql = sSql & vbCrLf & " ,Note"
        sSql = sSql & vbCrLf & " ,AliquotaIva"
        sSql = sSql & vbCrLf & " ,IDPagamento"
        sSql = sSql & vbCrLf & " ,IDBanca"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "IdBudget"
        sSql = sSql & vbCrLf & " ,IdConto"
        sSql = sSql & vbCrLf & " ,NRrate"
        sSql = sSql & vbCrLf & " ,RataNr"
        sSql = sSql & vbCrLf & " ,DataPagamento"
        sSql = sSql & vbCrLf & " ,ImportoPagamento"
        sSql = sSql & vbCrLf & " ,Note"
        sSql = sSql & vbCrLf & " ,AliquotaIva"
        sSql = sSql & vbCrLf & " ,IDPagamento"
        sSql = sSql & vbCrLf & " ,IDBanca"
        sSql = sSql & vbCrLf & " from [" & Replace(DbSource, "]", "]]") & "].[dbo].[BudgetVenditeMensili]"
        sSql = sSql & vbCrLf & " where "
        ' Only source rows whose IdBudget is absent from the target are inserted; existing target
        ' rows are not touched.
        sSql = sSql & vbCrLf & " NOT Exists ( select IdBudget  "
        sSql = sSql & vbCrLf & " from [" & Replace(DbOut, "]", "]]") & "].[dbo].[BudgetVenditeMensili]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IdBudget = [" & Replace(DbSource, "]", "]]") & "].[dbo].[BudgetVenditeMensili].IdBudget"
        sSql = sSql & vbCrLf & ")"

        CreaEseguiSpImport(sSql)
        ' Fallback path: when errorImp is set, each row is read from the synchro connection and
        ' written through cn.
        If errorImp Then
            CnS.Open(StringaSynchro)
            sSql = "select * from BudgetVenditeMensili"


            rrcd0.Open(sSql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "BudgetVenditeMensili"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                NumRec = rrcd0.RecordCount
                ' NumRec is at least one here, since this branch runs only when rrcd0 has a row.
                Incr = ImportaParziale.ProgressBar1.Maximum / NumRec
                Pos = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = Pos
            End If

            Do While Not rrcd0.EOF

                sSql = "select * from "
                sSql = sSql & vbCrLf & " BudgetVenditeMensili"
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " IdBudget = " & rrcd0("IdBudget").Value

                rrcd1.Open(sSql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                ' A missing IdBudget gets a new row; an existing one has its fields overwritten
                ' with the source values.
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If

                rrcd1("IdBudget").Value = rrcd0("IdBudget").Value
                rrcd1("idconto").Value = rrcd0("idconto").Value
                rrcd1("NrRate").Value = rrcd0("NrRate").Value
                rrcd1("RataNr").Value = rrcd0("RataNr").Value
                rrcd1("DataPagamento").Value = rrcd0("DataPagamento").Value
                rrcd1("ImportoPagamento").Value = rrcd0("ImportoPagamento").Value
                rrcd1("Note").Value = rrcd0("Note").Value
                rrcd1("AliquotaIva").Value = rrcd0("AliquotaIva").Value
                rrcd1("IDPagamento").Value = rrcd0("IDPagamento").Value
                rrcd1("IdBanca").Value = rrcd0("IdBanca").Value

                rrcd1.Update()
                rrcd1.Close()
                ' Same wrap as above, keeping the bar value from going past its Maximum.
                If Pos + Incr > ImportaParziale.ProgressBar1.Maximum Then
                    Pos = 0
                End If
                Pos = Pos + Incr
                ImportaParziale.ProgressBar1.Value = Pos
                rrcd0.MoveNext()
            Loop
            rrcd0.Close()


            CnS.Close()
        End If

        ' Logged only when no error jumped to errori.
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Budget Vendite Mensili")

        Exit Sub
errori:
        MsgBox(Err.Description)
        ChiudiRecordsetImportHq1()


    End Sub

End Module
