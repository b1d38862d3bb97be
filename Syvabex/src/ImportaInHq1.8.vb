' Copies the BilancioMastri and BudgetMensili tables from a source database into a target
' database. Each routine first builds one INSERT ... SELECT that adds only the source rows whose
' key is not yet in the target, and passes it to CreaEseguiSpImport. If the shared errorImp flag
' is True afterwards, a row-by-row fallback runs. It reads source rows through CnS into rrcd0, and
' for each one it opens rrcd1 on cn by key, adds a row when none matches, then overwrites the
' fields. Both routines share the module-level Ssql, rrcd0, rrcd1, cn and CnS and report progress
' on ImportaParziale, and each finishes by logging the step through AggiornaSynchro.
Partial Module ImportaInHq1

    ''' <summary>
    ''' TipoConto is the matching key, and the rows taken depend on Id_SedeGlobale and Id_sede.
    ''' </summary>
    Public Sub Import_BilancioMastri(ByRef DbOut As String, ByRef DbSource As String)
        Dim Quanti As Double
        Dim Incremento As Double
        On Error GoTo errExit

        Err.Clear()
        ' Every fragment is prefixed with vbCrLf, so the text starts with a line break and no two
        ' keywords run together.
        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO" & " [" & DbOut & "].[dbo].[BilancioMastri] ("
        Ssql = Ssql & vbCrLf & "TipoConto"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,IdMacro"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "TipoConto"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,IdMacro"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[BilancioMastri]"

        ' The WHERE always ends with NOT EXISTS, so each optional site filter appends its
        ' condition plus "and". With Id_SedeGlobale = 1 alone it reads "where idsedelocale > 1 and
        ' NOT Exists (...)". When both conditions hold, both filters are chained.
        Ssql = Ssql & vbCrLf & " where "

        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 "
            Ssql = Ssql & vbCrLf & " and "
        End If
        If F_Coordinamento(Id_SedeGlobale) And Id_SedeGlobale <> Id_sede Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            Ssql = Ssql & vbCrLf & " and "
        End If
        ' Source rows whose TipoConto already exists in the target are skipped, so a rerun adds no
        ' duplicates, and existing target rows are left unchanged by this statement.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select TipoConto  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[BilancioMastri]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " TipoConto = [" & DbSource & "].[dbo].[BilancioMastri].TipoConto"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpImport(Ssql)

        ' When errorImp is True, the same data is copied row by row, and this path also overwrites
        ' target rows that already exist.
        If errorImp = True Then
            CnS.Open(StringaSynchro)
            Ssql = "select * from " & "BilancioMastri"
            If Id_SedeGlobale = 1 Then
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " idsedelocale > 1"
            End If
            If F_Coordinamento(Id_SedeGlobale) And Id_SedeGlobale <> Id_sede Then
                ' The site filter is rebuilt for the plain table name. The If(...) picks " and"
                ' when the Id_SedeGlobale = 1 block already opened the WHERE, and " where"
                ' otherwise.
                Ssql = Ssql & vbCrLf & If(Id_SedeGlobale = 1, " and", " where") & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            End If


            rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' MoveLast on the keyset cursor makes RecordCount reliable. For example, Maximum 100
            ' and 40 rows gives an increment of 2.5 per row. On an empty recordset nothing is
            ' divided and the loop below does not run.
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "BilancioMastri"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                Incremento = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                Quanti = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = Quanti
            End If
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " BilancioMastri"
                Ssql = Ssql & vbCrLf & " where "
                ' Single quotes are doubled so TipoConto can sit inside a SQL literal, and & ""
                ' turns a Null into an empty string.
                Ssql = Ssql & vbCrLf & " TipoConto = '" & Replace(rrcd0.Fields("TipoConto").Value & "", "'", "''") & "'"
                rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                ' When no target row matches, AddNew creates one; otherwise the first matching row
                ' is updated in place.
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If


                rrcd1.Fields("TipoConto").Value = rrcd0.Fields("TipoConto").Value
                rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value
                rrcd1.Fields("IdMacro").Value = rrcd0.Fields("IdMacro").Value
                rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
                rrcd1.Update()
                rrcd1.Close()
                ' If the next step would pass Maximum, the bar restarts from zero, so a rounding
                ' excess from fractional increments never sets Value above Maximum.
                If Quanti + Incremento > ImportaParziale.ProgressBar1.Maximum Then
                    Quanti = 0
                End If
                Quanti = Quanti + Incremento
                ImportaParziale.ProgressBar1.Value = Quanti
                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If
        ' This runs after either path, and also after a handled error, because the handler resumes
        ' execution.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " PdC Conti", "")
        Exit Sub
' The handler shows the error text and resumes at the statement after the one that failed, so the
' routine continues rather than stopping.
errExit:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Follows the same two-phase pattern as Import_BilancioMastri for BudgetMensili, matched on
    ''' IdBudget and without any site filter.
    ''' </summary>
    Public Sub Import_BudgetMensili(ByRef DbOut As String, ByRef DbSource As String)
        Dim Quanti As Double
        Dim Incremento As Double
        On Error GoTo errExit

        Err.Clear()
        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO" & " [" & DbOut & "].[dbo].[BudgetMensili] ("
        Ssql = Ssql & vbCrLf & "IdBudget"
        Ssql = Ssql & vbCrLf & " ,IdConto"
        Ssql = Ssql & vbCrLf & " ,NRrate"
        Ssql = Ssql & vbCrLf & " ,RataNr"
        Ssql = Ssql & vbCrLf & " ,DataPagamento"
        Ssql = Ssql & vbCrLf & " ,ImportoPagamento"
        Ssql = Ssql & vbCrLf & " ,Note"
        Ssql = Ssql & vbCrLf & " ,IDPagamento"
        Ssql = Ssql & vbCrLf & " ,IDBanca"
        Ssql = Ssql & vbCrLf & " ,AliquotaIva"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdBudget"
        Ssql = Ssql & vbCrLf & " ,IdConto"
        Ssql = Ssql & vbCrLf & " ,NRrate"
        Ssql = Ssql & vbCrLf & " ,RataNr"
        Ssql = Ssql & vbCrLf & " ,DataPagamento"
        Ssql = Ssql & vbCrLf & " ,ImportoPagamento"
        Ssql = Ssql & vbCrLf & " ,Note"
        Ssql = Ssql & vbCrLf & " ,IDPagamento"
        Ssql = Ssql & vbCrLf & " ,IDBanca"
        Ssql = Ssql & vbCrLf & " ,AliquotaIva"
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[BudgetMensili]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " NOT Exists ( select IdBudget  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[BudgetMensili]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IdBudget = [" & DbSource & "].[dbo].[BudgetMensili].IdBudget"
        Ssql = Ssql & vbCrLf & ")"
        ' The NOT EXISTS on IdBudget makes the set-based insert add only budgets missing from the
        ' target.
        CreaEseguiSpImport(Ssql)
        If errorImp = True Then
            CnS.Open(StringaSynchro)
            Ssql = "select * from " & "BudgetMensili"
            rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' The increment is computed only when rows exist, so the division by RecordCount never
            ' sees zero.
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "BudgetMensili"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                Incremento = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                Quanti = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = Quanti
            End If
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " BudgetMensili"
                Ssql = Ssql & vbCrLf & " where "
                ' Unlike TipoConto, IdBudget is concatenated without quotes, so it is matched as a
                ' numeric key.
                Ssql = Ssql & vbCrLf & " IdBudget = " & rrcd0.Fields("IdBudget").Value
                rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If

                ' The key is written as well, because a row created by AddNew has no IdBudget yet.
                rrcd1.Fields("IdBudget").Value = rrcd0.Fields("IdBudget").Value
                rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                rrcd1.Fields("NRrate").Value = rrcd0.Fields("NRrate").Value
                rrcd1.Fields("RataNr").Value = rrcd0.Fields("RataNr").Value
                rrcd1.Fields("Datapagamento").Value = rrcd0.Fields("Datapagamento").Value
                rrcd1.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value
                rrcd1.Fields("Note").Value = rrcd0.Fields("Note").Value
                rrcd1.Fields("IdPagamento").Value = rrcd0.Fields("IdPagamento").Value
                rrcd1.Fields("IdBanca").Value = rrcd0.Fields("IdBanca").Value
                rrcd1.Fields("AliquotaIva").Value = rrcd0.Fields("AliquotaIva").Value

                rrcd1.Update()
                rrcd1.Close()
                ' Wraps the progress value back to zero instead of letting it pass Maximum.
                If Quanti + Incremento > ImportaParziale.ProgressBar1.Maximum Then
                    Quanti = 0
                End If
                Quanti = Quanti + Incremento
                ImportaParziale.ProgressBar1.Value = Quanti
                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If
        ' Logs the step under a label that includes the target database name.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Budget Mensili ", "")
        Exit Sub
errExit:
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Module
