' Copies rows of two budget tables from a source database into a target database, where both are
' named in three-part SQL Server names. Each method first runs one set-based INSERT…SELECT that
' skips keys already present in the target. If errorImp is True after that attempt, it falls back
' to a row-by-row upsert: it reads from CnS, opened with StringaSynchro, and writes through cn,
' moving the ImportaParziale progress bar as it goes. Both methods build their SQL in the shared
' sSql string and reuse the shared recordsets rrcd0 and rrcd1, so each recordset is closed before
' its next Open. Each run is then recorded through AggiornaSynchro.
Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Module ImportaInHq1

    Public Sub Import_BudgetPagamenti(ByRef DbOut As String, ByRef DbSource As String)
        Dim Passo As Double
        Dim step_Renamed As Double


        ' With Resume Next in the handler, a failing statement shows its message and execution
        ' carries on at the following statement, so one bad row in the loop does not stop the
        ' import.
        On Error GoTo errori

        Err.Clear()

        sSql = ""

        ' Doubling "]" keeps each database name a single bracketed identifier even when the name
        ' itself contains a closing bracket.
        sSql = sSql & vbCrLf & "INSERT INTO [" & Replace(DbOut, "]", "]]") & "].[dbo].[BudgetPagamenti] ("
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

        sSql = sSql & vbCrLf & " from [" & Replace(DbSource, "]", "]]") & "].[dbo].[BudgetPagamenti]"
        sSql = sSql & vbCrLf & " where "
        ' The correlated NOT EXISTS on IdDebito inserts only debts missing from the target, so
        ' rows already there keep their target values in this step.
        sSql = sSql & vbCrLf & " NOT Exists ( select IdDebito  "
        sSql = sSql & vbCrLf & " from [" & Replace(DbOut, "]", "]]") & "].[dbo].[BudgetPagamenti]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IdDebito = [" & Replace(DbSource, "]", "]]") & "].[dbo].[BudgetPagamenti].IdDebito"
        sSql = sSql & vbCrLf & ")"

        CreaEseguiSpImport(sSql)


        ' The fallback copies every source row and overwrites matching target rows, unlike the
        ' insert above, which leaves them untouched.
        If errorImp = True Then
            CnS.Open(StringaSynchro, "", "", -1)
            sSql = "select * from BudgetPagamenti"
            ' A keyset cursor is used so that RecordCount is reliable after MoveLast, which the
            ' step size below needs.
            rrcd0.Open(sSql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd0.EOF = False Then
                ImportaParziale.Comunica.Text = "BudgetPagamenti"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                ' EOF was False, so RecordCount is at least 1 and the division is defined. For
                ' example, Maximum 100 with 400 rows gives a step of 0.25 per row.
                step_Renamed = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                Passo = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = Passo
            End If
            Do While rrcd0.State = ObjectStateEnum.adStateOpen AndAlso rrcd0.EOF = False
                sSql = "select * from "
                sSql = sSql & vbCrLf & " BudgetPagamenti"
                sSql = sSql & vbCrLf & " where "
                ' The key value is appended as a bare literal, which reads correctly as a numeric
                ' IdDebito.
                sSql = sSql & vbCrLf & " IdDebito = " & rrcd0.Fields("idDebito").Value


                rrcd1.Open(sSql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' An empty result means the key is absent in the target, so a new row is added.
                ' Otherwise the fields below overwrite the existing row.
                If rrcd1.EOF = True Then
                    rrcd1.AddNew()
                End If
                rrcd1.Fields("idDebito").Value = rrcd0.Fields("idDebito").Value
                rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                rrcd1.Fields("NrRate").Value = rrcd0.Fields("NrRate").Value
                rrcd1.Fields("RataNr").Value = rrcd0.Fields("RataNr").Value
                rrcd1.Fields("iddata").Value = rrcd0.Fields("iddata").Value
                rrcd1.Fields("DataPagamento").Value = rrcd0.Fields("DataPagamento").Value
                rrcd1.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value
                rrcd1.Fields("Note").Value = rrcd0.Fields("Note").Value
                rrcd1.Fields("IDPagamento").Value = rrcd0.Fields("IDPagamento").Value
                rrcd1.Fields("IdBanca").Value = rrcd0.Fields("IdBanca").Value
                rrcd1.Fields("AliquotaIva").Value = rrcd0.Fields("AliquotaIva").Value
                rrcd1.Fields("Pagato").Value = rrcd0.Fields("Pagato").Value
                rrcd1.Fields("ImportoPagato").Value = rrcd0.Fields("ImportoPagato").Value
                rrcd1.Update()
                rrcd1.Close()
                ' The bar wraps instead of exceeding Maximum. For example, Maximum 100 and step 30
                ' give 30, 60, 90, and then, because 90+30 > 100, the value resets to 0 and
                ' becomes 30.
                If Passo + step_Renamed > ImportaParziale.ProgressBar1.Maximum Then
                    Passo = 0
                End If
                Passo = Passo + step_Renamed
                ImportaParziale.ProgressBar1.Value = Passo


                rrcd0.MoveNext()

            Loop
            rrcd0.Close()
            CnS.Close()
        End If

        ' This runs whether or not the fallback was taken, logging the target database and a
        ' description against Id_SedeGlobale.
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Pagamenti Buste Paga", "")

        Exit Sub
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Mirrors Import_BudgetPagamenti for the project budget summary, keyed on Idprogetto and
    ''' copying four columns.
    ''' </summary>
    Public Sub Import_BudgetRiepilogo(ByRef DbOut As String, ByRef DbSource As String)
        Dim Passo As Double
        Dim step_Renamed As Double


        On Error GoTo errori

        Err.Clear()

        sSql = ""

        sSql = sSql & vbCrLf & "INSERT INTO [" & Replace(DbOut, "]", "]]") & "].[dbo].[BudgetRiepilogo] ("
        sSql = sSql & vbCrLf & "Idprogetto"
        sSql = sSql & vbCrLf & " ,BudgetValuta"
        sSql = sSql & vbCrLf & " ,BudgetEuro"
        sSql = sSql & vbCrLf & " ,TassoCambio"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "Idprogetto"
        sSql = sSql & vbCrLf & " ,BudgetValuta"
        sSql = sSql & vbCrLf & " ,BudgetEuro"
        sSql = sSql & vbCrLf & " ,TassoCambio"

        sSql = sSql & vbCrLf & " from [" & Replace(DbSource, "]", "]]") & "].[dbo].[BudgetRiepilogo]"
        sSql = sSql & vbCrLf & " where "
        ' Only projects whose Idprogetto is not yet in the target are inserted; existing summaries
        ' are left as they are in this step.
        sSql = sSql & vbCrLf & " NOT Exists ( select Idprogetto  "
        sSql = sSql & vbCrLf & " from [" & Replace(DbOut, "]", "]]") & "].[dbo].[BudgetRiepilogo]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " Idprogetto = [" & Replace(DbSource, "]", "]]") & "].[dbo].[BudgetRiepilogo].Idprogetto"
        sSql = sSql & vbCrLf & ")"

        CreaEseguiSpImport(sSql)


        If errorImp = True Then
            CnS.Open(StringaSynchro, "", "", -1)
            sSql = "select * from BudgetRiepilogo"
            ' The source table is read in full on the synchro connection, while writes go through
            ' cn to the local table of the same name.
            rrcd0.Open(sSql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd0.EOF = False Then
                ImportaParziale.Comunica.Text = "BudgetRiepilogo"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                step_Renamed = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                Passo = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = Passo
            End If
            Do While rrcd0.State = ObjectStateEnum.adStateOpen AndAlso rrcd0.EOF = False
                sSql = "select * from "
                sSql = sSql & vbCrLf & " BudgetRiepilogo"
                sSql = sSql & vbCrLf & " where "
                ' Idprogetto is appended unquoted, so the lookup treats it as a numeric key.
                sSql = sSql & vbCrLf & " Idprogetto = " & rrcd0.Fields("idprogetto").Value


                rrcd1.Open(sSql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' This is the same upsert rule as for payments: add a row when the project is
                ' missing, otherwise overwrite its currency, euro and rate values.
                If rrcd1.EOF = True Then
                    rrcd1.AddNew()
                End If
                rrcd1.Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
                rrcd1.Fields("BudgetValuta").Value = rrcd0.Fields("BudgetValuta").Value
                rrcd1.Fields("BudgetEuro").Value = rrcd0.Fields("BudgetEuro").Value
                rrcd1.Fields("TassoCambio").Value = rrcd0.Fields("TassoCambio").Value
                rrcd1.Update()
                rrcd1.Close()
                ' The same wrap-around keeps the progress value within Maximum when the rounded
                ' steps overshoot.
                If Passo + step_Renamed > ImportaParziale.ProgressBar1.Maximum Then
                    Passo = 0
                End If
                Passo = Passo + step_Renamed
                ImportaParziale.ProgressBar1.Value = Passo

                rrcd0.MoveNext()

            Loop
            rrcd0.Close()
            CnS.Close()
        End If

        ' The synchro log entry names the target database with a fixed description for this table.
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Riepilogo Budget", "")

        Exit Sub
' The message box reports the error, and Resume Next continues with the statement after the
' failing one.
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Module
