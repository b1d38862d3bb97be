Imports ADODB
Partial Module ImportaInHq1

    ''' <summary>
    ''' Copies BudgetPagamenti rows from database DbSource into DbOut, matching rows on IdDebito. It
    ''' first tries a single INSERT ... SELECT, and runs a row-by-row ADO copy only when errorImp is
    ''' True afterwards.
    ''' </summary>
    Sub Import_BudgetPagamenti(ByRef DbOut As String, ByRef DbSource As String)

        ' Any runtime error jumps to ErrGest, which shows the message and resumes at the next
        ' statement, so the routine keeps going and still reaches AggiornaSynchro.
        On Error GoTo ErrGest

        Dim vstep As Double
        Dim vValue As Double

        Err.Clear()

        Ssql = ""
        ' A "]" inside a database name is doubled so the name stays inside its brackets, e.g. a]b
        ' becomes [a]]b].
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(DbOut, "]", "]]") & "].[dbo].[BudgetPagamenti] ("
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

        ' The SELECT column list must keep the same order as the INSERT list, since values are
        ' matched by position, not by name.
        Ssql = Ssql & vbCrLf & " from [" & Replace(DbSource, "]", "]]") & "].[dbo].[BudgetPagamenti]"

        Ssql = Ssql & vbCrLf & " where "


        ' Only source rows whose IdDebito is absent from the target are inserted; rows already
        ' present in DbOut are left unchanged by this statement.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select IdDebito  "
        Ssql = Ssql & vbCrLf & " from [" & Replace(DbOut, "]", "]]") & "].[dbo].[BudgetPagamenti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IdDebito = [" & Replace(DbSource, "]", "]]") & "].[dbo].[BudgetPagamenti].IdDebito"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpImport(Ssql)

        ' In this path the source table is read through CnS and each row is written through cn.
        ' Unlike the INSERT above, a row found by the per-row lookup is overwritten field by field
        ' rather than skipped.
        If errorImp = True Then
            CnS.Open(StringaSynchro)


            Ssql = "select * from BudgetPagamenti"

            rrcd0.Open(Ssql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If rrcd0.EOF = False Then

                ImportaParziale.Comunica.Text = "BudgetPagamenti"

                ImportaParziale.Refresh()

                ImportaParziale.ProgressBar1.Visible = True

                ' Moving to the last record before reading RecordCount lets the keyset cursor
                ' report the full count; MoveFirst then puts the loop back on the first row.
                rrcd0.MoveLast()

                ' Each row advances the bar by the same share, e.g. Maximum 100 with 400 rows
                ' gives 0.25 per row.
                vstep = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount

                vValue = 0

                rrcd0.MoveFirst()

                ImportaParziale.ProgressBar1.Value = vValue

            End If

            ' Checking State skips the loop when Open failed and execution resumed past it,
            ' instead of reading a closed recordset.
            Do While rrcd0.State = ObjectStateEnum.adStateOpen AndAlso rrcd0.EOF = False

                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " BudgetPagamenti"
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " IdDebito = " & rrcd0!IdDebito
                rrcd1.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                ' An empty lookup means the row is new, so AddNew starts an insert; otherwise the
                ' found row is edited in place and Update saves the changes.
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If

                rrcd1!IdDebito = rrcd0!IdDebito
                rrcd1!idconto = rrcd0!idconto
                rrcd1!NRrate = rrcd0!NRrate
                rrcd1!RataNr = rrcd0!RataNr

                rrcd1!iddata = rrcd0!iddata
                rrcd1!Datapagamento = rrcd0!Datapagamento
                rrcd1!ImportoPagamento = rrcd0!ImportoPagamento

                rrcd1!Note = rrcd0!Note
                rrcd1!IdPagamento = rrcd0!IdPagamento
                rrcd1!IdBanca = rrcd0!IdBanca
                rrcd1!AliquotaIva = rrcd0!AliquotaIva
                rrcd1!Pagato = rrcd0!Pagato
                rrcd1!ImportoPagato = rrcd0!ImportoPagato

                rrcd1.Update()
                rrcd1.Close()

                ' Resetting to 0 when the next step would pass Maximum keeps Value from being set
                ' above the bar's range.
                If vValue + vstep > ImportaParziale.ProgressBar1.Maximum Then
                    vValue = 0
                End If

                vValue = vValue + vstep

                ImportaParziale.ProgressBar1.Value = vValue
                rrcd0.MoveNext()
            Loop

            rrcd0.Close()

            CnS.Close()

        End If

        ' Runs after either path, and also after handled errors. It logs the import against
        ' IdSource with a message naming DbOut.
        AggiornaSynchro(IdSource,
                    "Import in " & DbOut & " Pagamenti Buste Paga", "")

        Exit Sub
ErrGest:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Same two-stage import as Import_BudgetPagamenti, applied to BudgetRiepilogo, with Idprogetto
    ''' as the key that decides whether a row already exists.
    ''' </summary>
    Sub Import_BudgetRiepilogo(ByRef DbOut As String, ByRef DbSource As String)

        On Error GoTo ErrGest

        Dim vstep As Double
        Dim vValue As Double

        Err.Clear()

        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(DbOut, "]", "]]") & "].[dbo].[BudgetRiepilogo] ("
        Ssql = Ssql & vbCrLf & "Idprogetto"
        Ssql = Ssql & vbCrLf & " ,BudgetValuta"
        Ssql = Ssql & vbCrLf & " ,BudgetEuro"
        Ssql = Ssql & vbCrLf & " ,TassoCambio"
        Ssql = Ssql & vbCrLf & " )"

        Ssql = Ssql & vbCrLf & " SELECT "

        Ssql = Ssql & vbCrLf & "Idprogetto"
        Ssql = Ssql & vbCrLf & " ,BudgetValuta"
        Ssql = Ssql & vbCrLf & " ,BudgetEuro"
        Ssql = Ssql & vbCrLf & " ,TassoCambio"

        Ssql = Ssql & vbCrLf & " from [" & Replace(DbSource, "]", "]]") & "].[dbo].[BudgetRiepilogo]"

        Ssql = Ssql & vbCrLf & " where "


        ' Source rows whose Idprogetto already appears in the DbOut table are skipped by the
        ' set-based insert.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select Idprogetto  "
        Ssql = Ssql & vbCrLf & " from [" & Replace(DbOut, "]", "]]") & "].[dbo].[BudgetRiepilogo]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Idprogetto = [" & Replace(DbSource, "]", "]]") & "].[dbo].[BudgetRiepilogo].Idprogetto"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpImport(Ssql)

        If errorImp = True Then
            CnS.Open(StringaSynchro)


            Ssql = "select * from BudgetRiepilogo"

            rrcd0.Open(Ssql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If rrcd0.EOF = False Then

                ImportaParziale.Comunica.Text = "BudgetRiepilogo"

                ImportaParziale.Refresh()

                ImportaParziale.ProgressBar1.Visible = True

                rrcd0.MoveLast()

                vstep = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount

                vValue = 0

                rrcd0.MoveFirst()

                ImportaParziale.ProgressBar1.Value = vValue

            End If

            Do While rrcd0.State = ObjectStateEnum.adStateOpen AndAlso rrcd0.EOF = False

                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " BudgetRiepilogo"
                Ssql = Ssql & vbCrLf & " where "
                ' The key value from the source row is placed directly in the SQL text, without
                ' quotes.
                Ssql = Ssql & vbCrLf & " Idprogetto = " & rrcd0!idprogetto
                rrcd1.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If

                rrcd1!idprogetto = rrcd0!idprogetto
                rrcd1!BudgetValuta = rrcd0!BudgetValuta
                rrcd1!BudgetEuro = rrcd0!BudgetEuro
                rrcd1!TassoCambio = rrcd0!TassoCambio

                rrcd1.Update()
                rrcd1.Close()

                ' Same wrap as in the payments import: e.g. Maximum 100 and 3 rows give a step of
                ' about 33.3, so three steps reach about 100.
                If vValue + vstep > ImportaParziale.ProgressBar1.Maximum Then
                    vValue = 0
                End If

                vValue = vValue + vstep

                ImportaParziale.ProgressBar1.Value = vValue
                rrcd0.MoveNext()
            Loop

            rrcd0.Close()

            CnS.Close()

        End If

        ' Logged with its own message text, so the synchro record tells this import apart from the
        ' payments one.
        AggiornaSynchro(IdSource,
                    "Import in " & DbOut & " Riepilogo Budget", "")

        Exit Sub
ErrGest:
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Module
