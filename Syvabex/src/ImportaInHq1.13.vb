' Copies budget rows of the BudgetsMaeQuote table from a source database into a target database,
' matching rows by IdConto. It first builds a single INSERT ... SELECT that adds only source rows
' whose IdConto is absent from the target, and hands it to CreaEseguiSpImport. When the
' module-level errorImp flag is True afterwards, it falls back to a row-by-row copy with ADO
' recordsets. That copy reads every row over CnS and inserts or overwrites the matching row over
' cn, while advancing the ImportaParziale progress bar. Ssql, the recordsets, the connections and
' IdSource are module-level state shared with the rest of the module.
Partial Module ImportaInHq1

    ''' <summary>
    ''' Both ByRef parameters are only read. Each name is spliced between brackets into a three-part
    ''' table name, so both databases must be reachable from the server that runs the statement.
    ''' </summary>
    Public Sub Import_BudgetsMaeQuote(ByRef DbOut As String, ByRef DbSource As String)
        ' mybarstep is the running progress position and stepbar the amount added per source
        ' record; both stay 0 when the fallback finds no rows.
        Dim mybarstep As Double
        Dim stepbar As Double
        ' updatefailed starts False and is set only when a fallback row cannot be saved.
        Dim updatefailed As Boolean

        ' Any runtime error jumps to EE1, which shows the message and resumes after the failing
        ' statement, so the routine keeps going instead of aborting; a failed Open, for example,
        ' falls through to the State check below.
        On Error GoTo EE1

        Err.Clear()
        ' Ssql is module-level and reused by other imports, so it is cleared first; every append
        ' starts with vbCrLf, so the statement begins with a line break, which SQL Server ignores.
        Ssql = ""

        ' INSERT ... SELECT pairs columns by position, not by name, so this list and the select
        ' list below must name the same columns in the same order; a new column also has to be
        ' added to the fallback copy.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[BudgetsMaeQuote] ("

        Ssql = Ssql & vbCrLf & "IdProgetto"
        Ssql = Ssql & vbCrLf & " ,DataInizio"
        Ssql = Ssql & vbCrLf & " ,DataFine"
        Ssql = Ssql & vbCrLf & " ,Interim"
        Ssql = Ssql & vbCrLf & " ,ResiduoImpegnato"
        Ssql = Ssql & vbCrLf & " ,IdConto"
        Ssql = Ssql & vbCrLf & " ,BudgetItem"
        Ssql = Ssql & vbCrLf & " ,NomeConto"
        Ssql = Ssql & vbCrLf & " ,BudgetTotale"
        Ssql = Ssql & vbCrLf & " ,Variazioni"

        ' Twelve numbered groups follow, each with the same six columns under one suffix, giving
        ' 10 leading columns plus 12 × 6 = 72, which makes 82 columns in each list.
        Ssql = Ssql & vbCrLf & " ,Budget1"
        Ssql = Ssql & vbCrLf & " ,Variazioni1"
        Ssql = Ssql & vbCrLf & " ,QuotaPL1"
        Ssql = Ssql & vbCrLf & " ,QuotaOng1"
        Ssql = Ssql & vbCrLf & " ,QuotaOngV1"
        Ssql = Ssql & vbCrLf & " ,QuotaAltri1"
        Ssql = Ssql & vbCrLf & " ,Budget2"
        Ssql = Ssql & vbCrLf & " ,Variazioni2"
        Ssql = Ssql & vbCrLf & " ,QuotaPL2"
        Ssql = Ssql & vbCrLf & " ,QuotaOng2"
        Ssql = Ssql & vbCrLf & " ,QuotaOngV2"
        Ssql = Ssql & vbCrLf & " ,QuotaAltri2"
        Ssql = Ssql & vbCrLf & " ,Budget3"
        Ssql = Ssql & vbCrLf & " ,Variazioni3"
        Ssql = Ssql & vbCrLf & " ,QuotaPL3"
        Ssql = Ssql & vbCrLf & " ,QuotaOng3"
        Ssql = Ssql & vbCrLf & " ,QuotaOngV3"
        Ssql = Ssql & vbCrLf & " ,QuotaAltri3"
        Ssql = Ssql & vbCrLf & " ,Budget4"
        Ssql = Ssql & vbCrLf & " ,Variazioni4"
        Ssql = Ssql & vbCrLf & " ,QuotaPL4"
        Ssql = Ssql & vbCrLf & " ,QuotaOng4"
        Ssql = Ssql & vbCrLf & " ,QuotaOngV4"
        Ssql = Ssql & vbCrLf & " ,QuotaAltri4"
        Ssql = Ssql & vbCrLf & " ,Budget5"
        Ssql = Ssql & vbCrLf & " ,Variazioni5"
        Ssql = Ssql & vbCrLf & " ,QuotaPL5"
        Ssql = Ssql & vbCrLf & " ,QuotaOng5"
        Ssql = Ssql & vbCrLf & " ,QuotaOngV5"
        Ssql = Ssql & vbCrLf & " ,QuotaAltri5"
        Ssql = Ssql & vbCrLf & " ,Budget6"
        Ssql = Ssql & vbCrLf & " ,Variazioni6"
        Ssql = Ssql & vbCrLf & " ,QuotaPL6"
        Ssql = Ssql & vbCrLf & " ,QuotaOng6"
        Ssql = Ssql & vbCrLf & " ,QuotaOngV6"
        Ssql = Ssql & vbCrLf & " ,QuotaAltri6"
        Ssql = Ssql & vbCrLf & " ,Budget7"
        Ssql = Ssql & vbCrLf & " ,Variazioni7"
        Ssql = Ssql & vbCrLf & " ,QuotaPL7"
        Ssql = Ssql & vbCrLf & " ,QuotaOng7"
        Ssql = Ssql & vbCrLf & " ,QuotaOngV7"
        Ssql = Ssql & vbCrLf & " ,QuotaAltri7"
        Ssql = Ssql & vbCrLf & " ,Budget8"
        Ssql = Ssql & vbCrLf & " ,Variazioni8"
        Ssql = Ssql & vbCrLf & " ,QuotaPL8"
        Ssql = Ssql & vbCrLf & " ,QuotaOng8"
        Ssql = Ssql & vbCrLf & " ,QuotaOngV8"
        Ssql = Ssql & vbCrLf & " ,QuotaAltri8"
        Ssql = Ssql & vbCrLf & " ,Budget9"
        Ssql = Ssql & vbCrLf & " ,Variazioni9"
        Ssql = Ssql & vbCrLf & " ,QuotaPL9"
        Ssql = Ssql & vbCrLf & " ,QuotaOng9"
        Ssql = Ssql & vbCrLf & " ,QuotaOngV9"
        Ssql = Ssql & vbCrLf & " ,QuotaAltri9"
        Ssql = Ssql & vbCrLf & " ,Budget10"
        Ssql = Ssql & vbCrLf & " ,Variazioni10"
        Ssql = Ssql & vbCrLf & " ,QuotaPL10"
        Ssql = Ssql & vbCrLf & " ,QuotaOng10"
        Ssql = Ssql & vbCrLf & " ,QuotaOngV10"
        Ssql = Ssql & vbCrLf & " ,QuotaAltri10"
        Ssql = Ssql & vbCrLf & " ,Budget11"
        Ssql = Ssql & vbCrLf & " ,Variazioni11"
        Ssql = Ssql & vbCrLf & " ,QuotaPL11"
        Ssql = Ssql & vbCrLf & " ,QuotaOng11"
        Ssql = Ssql & vbCrLf & " ,QuotaOngV11"
        Ssql = Ssql & vbCrLf & " ,QuotaAltri11"
        Ssql = Ssql & vbCrLf & " ,Budget12"
        Ssql = Ssql & vbCrLf & " ,Variazioni12"
        Ssql = Ssql & vbCrLf & " ,QuotaPL12"
        Ssql = Ssql & vbCrLf & " ,QuotaOng12"
        Ssql = Ssql & vbCrLf & " ,QuotaOngV12"
        Ssql = Ssql & vbCrLf & " ,QuotaAltri12"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "

        Ssql = Ssql & vbCrLf & "IdProgetto"
        Ssql = Ssql & vbCrLf & " ,DataInizio"
        Ssql = Ssql & vbCrLf & " ,DataFine"
        Ssql = Ssql & vbCrLf & " ,Interim"
        Ssql = Ssql & vbCrLf & " ,ResiduoImpegnato"
        Ssql = Ssql & vbCrLf & " ,IdConto"
        Ssql = Ssql & vbCrLf & " ,BudgetItem"
        Ssql = Ssql & vbCrLf & " ,NomeConto"
        Ssql = Ssql & vbCrLf & " ,BudgetTotale"
        Ssql = Ssql & vbCrLf & " ,Variazioni"

        Ssql = Ssql & vbCrLf & " ,Budget1"
        Ssql = Ssql & vbCrLf & " ,Variazioni1"
        Ssql = Ssql & vbCrLf & " ,QuotaPL1"
        Ssql = Ssql & vbCrLf & " ,QuotaOng1"
        Ssql = Ssql & vbCrLf & " ,QuotaOngV1"
        Ssql = Ssql & vbCrLf & " ,QuotaAltri1"
        Ssql = Ssql & vbCrLf & " ,Budget2"
        Ssql = Ssql & vbCrLf & " ,Variazioni2"
        Ssql = Ssql & vbCrLf & " ,QuotaPL2"
        Ssql = Ssql & vbCrLf & " ,QuotaOng2"
        Ssql = Ssql & vbCrLf & " ,QuotaOngV2"
        Ssql = Ssql & vbCrLf & " ,QuotaAltri2"
        Ssql = Ssql & vbCrLf & " ,Budget3"
        Ssql = Ssql & vbCrLf & " ,Variazioni3"
        Ssql = Ssql & vbCrLf & " ,QuotaPL3"
        Ssql = Ssql & vbCrLf & " ,QuotaOng3"
        Ssql = Ssql & vbCrLf & " ,QuotaOngV3"
        Ssql = Ssql & vbCrLf & " ,QuotaAltri3"
        Ssql = Ssql & vbCrLf & " ,Budget4"
        Ssql = Ssql & vbCrLf & " ,Variazioni4"
        Ssql = Ssql & vbCrLf & " ,QuotaPL4"
        Ssql = Ssql & vbCrLf & " ,QuotaOng4"
        Ssql = Ssql & vbCrLf & " ,QuotaOngV4"
        Ssql = Ssql & vbCrLf & " ,QuotaAltri4"
        Ssql = Ssql & vbCrLf & " ,Budget5"
        Ssql = Ssql & vbCrLf & " ,Variazioni5"
        Ssql = Ssql & vbCrLf & " ,QuotaPL5"
        Ssql = Ssql & vbCrLf & " ,QuotaOng5"
        Ssql = Ssql & vbCrLf & " ,QuotaOngV5"
        Ssql = Ssql & vbCrLf & " ,QuotaAltri5"
        Ssql = Ssql & vbCrLf & " ,Budget6"
        Ssql = Ssql & vbCrLf & " ,Variazioni6"
        Ssql = Ssql & vbCrLf & " ,QuotaPL6"
        Ssql = Ssql & vbCrLf & " ,QuotaOng6"
        Ssql = Ssql & vbCrLf & " ,QuotaOngV6"
        Ssql = Ssql & vbCrLf & " ,QuotaAltri6"
        Ssql = Ssql & vbCrLf & " ,Budget7"
        Ssql = Ssql & vbCrLf & " ,Variazioni7"
        Ssql = Ssql & vbCrLf & " ,QuotaPL7"
        Ssql = Ssql & vbCrLf & " ,QuotaOng7"
        Ssql = Ssql & vbCrLf & " ,QuotaOngV7"
        Ssql = Ssql & vbCrLf & " ,QuotaAltri7"
        Ssql = Ssql & vbCrLf & " ,Budget8"
        Ssql = Ssql & vbCrLf & " ,Variazioni8"
        Ssql = Ssql & vbCrLf & " ,QuotaPL8"
        Ssql = Ssql & vbCrLf & " ,QuotaOng8"
        Ssql = Ssql & vbCrLf & " ,QuotaOngV8"
        Ssql = Ssql & vbCrLf & " ,QuotaAltri8"
        Ssql = Ssql & vbCrLf & " ,Budget9"
        Ssql = Ssql & vbCrLf & " ,Variazioni9"
        Ssql = Ssql & vbCrLf & " ,QuotaPL9"
        Ssql = Ssql & vbCrLf & " ,QuotaOng9"
        Ssql = Ssql & vbCrLf & " ,QuotaOngV9"
        Ssql = Ssql & vbCrLf & " ,QuotaAltri9"
        Ssql = Ssql & vbCrLf & " ,Budget10"
        Ssql = Ssql & vbCrLf & " ,Variazioni10"
        Ssql = Ssql & vbCrLf & " ,QuotaPL10"
        Ssql = Ssql & vbCrLf & " ,QuotaOng10"
        Ssql = Ssql & vbCrLf & " ,QuotaOngV10"
        Ssql = Ssql & vbCrLf & " ,QuotaAltri10"
        Ssql = Ssql & vbCrLf & " ,Budget11"
        Ssql = Ssql & vbCrLf & " ,Variazioni11"
        Ssql = Ssql & vbCrLf & " ,QuotaPL11"
        Ssql = Ssql & vbCrLf & " ,QuotaOng11"
        Ssql = Ssql & vbCrLf & " ,QuotaOngV11"
        Ssql = Ssql & vbCrLf & " ,QuotaAltri11"
        Ssql = Ssql & vbCrLf & " ,Budget12"
        Ssql = Ssql & vbCrLf & " ,Variazioni12"
        Ssql = Ssql & vbCrLf & " ,QuotaPL12"
        Ssql = Ssql & vbCrLf & " ,QuotaOng12"
        Ssql = Ssql & vbCrLf & " ,QuotaOngV12"
        Ssql = Ssql & vbCrLf & " ,QuotaAltri12"

        ' The correlated NOT EXISTS copies a source row only when no target row has its IdConto.
        ' For example, with source accounts 5 and 7 and target account 5, only 7 is inserted. A
        ' rerun adds nothing for accounts already present and never updates them.
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[BudgetsMaeQuote]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " NOT Exists ( select IdConto  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[BudgetsMaeQuote]"
        Ssql = Ssql & vbCrLf & " where "
        ' The outer row is referenced by the source table's full three-part name; an unqualified
        ' IdConto would resolve to the inner target table and compare the column with itself.
        Ssql = Ssql & vbCrLf & " IdConto = [" & DbSource & "].[dbo].[BudgetsMaeQuote].IdConto"
        Ssql = Ssql & vbCrLf & ")"

        ' The fallback below runs only when errorImp is True after this call returns.
        CreaEseguiSpImport(Ssql)
        If errorImp = True Then
            ' The fallback reads over a separate connection opened with StringaSynchro and writes
            ' through cn. Its table names are unqualified, so each side uses its connection's
            ' default database rather than DbOut or DbSource.
            CnS.Open(StringaSynchro, "", "", -1)

            Ssql = "select * from BudgetsMaeQuote"
            ' A keyset cursor supports the MoveLast, MoveFirst and RecordCount calls used for the
            ' progress bar.
            rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
            ' If the source recordset did not open, the connection is closed and the routine
            ' returns before the log call at the end, so nothing is recorded for this run.
            If rrcd0.State <> ADODB.ObjectStateEnum.adStateOpen Then
                CnS.Close()
                Exit Sub
            End If
            ' With an empty source the progress bar is left as it was, stepbar stays 0 and the
            ' loop body never runs.
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "BudgetsMaeQuote"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                ' Moving to the last record before reading RecordCount makes the count complete;
                ' MoveFirst then rewinds for the loop.
                rrcd0.MoveLast()
                ' With a Maximum of 100, 40 records give a step of 2.5, and 200 records give a
                ' step of 0.5.
                stepbar = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                mybarstep = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = CInt(mybarstep)
            End If
            Do While Not rrcd0.EOF
                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " BudgetsMaeQuote"
                Ssql = Ssql & vbCrLf & " where "
                ' The IdConto value is appended without quotes, so the lookup expects a numeric
                ' key; it returns the target row for that account or nothing.
                Ssql = Ssql & vbCrLf & " IdConto = " & rrcd0!idconto

                rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
                ' Unlike the bulk insert, this is an upsert: a missing account gets a new row, and
                ' an existing one has every field overwritten with the source values.
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If

                ' Fields are copied by name, and the list must stay in step with the two column
                ' lists of the INSERT above.
                rrcd1!idprogetto = rrcd0!idprogetto
                rrcd1!DataInizio = rrcd0!DataInizio
                rrcd1!DataFine = rrcd0!DataFine
                rrcd1!Interim = rrcd0!Interim
                rrcd1!ResiduoImpegnato = rrcd0!ResiduoImpegnato
                ' For an existing row this rewrites the same key; for a new row it sets the key
                ' that the lookup of a later run will find.
                rrcd1!idconto = rrcd0!idconto
                rrcd1!BudgetItem = rrcd0!BudgetItem
                rrcd1!NomeConto = rrcd0!NomeConto
                rrcd1!BudgetTotale = rrcd0!BudgetTotale
                rrcd1!Variazioni = rrcd0!Variazioni

                rrcd1!Budget1 = rrcd0!Budget1
                rrcd1!Variazioni1 = rrcd0!Variazioni1
                rrcd1!QuotaPL1 = rrcd0!QuotaPL1
                rrcd1!QuotaOng1 = rrcd0!QuotaOng1
                rrcd1!QuotaOngV1 = rrcd0!QuotaOngV1
                rrcd1!QuotaAltri1 = rrcd0!QuotaAltri1
                rrcd1!Budget2 = rrcd0!Budget2
                rrcd1!Variazioni2 = rrcd0!Variazioni2
                rrcd1!QuotaPL2 = rrcd0!QuotaPL2
                rrcd1!QuotaOng2 = rrcd0!QuotaOng2
                rrcd1!QuotaOngV2 = rrcd0!QuotaOngV2
                rrcd1!QuotaAltri2 = rrcd0!QuotaAltri2
                rrcd1!Budget3 = rrcd0!Budget3
                rrcd1!Variazioni3 = rrcd0!Variazioni3
                rrcd1!QuotaPL3 = rrcd0!QuotaPL3
                rrcd1!QuotaOng3 = rrcd0!QuotaOng3
                rrcd1!QuotaOngV3 = rrcd0!QuotaOngV3
                rrcd1!QuotaAltri3 = rrcd0!QuotaAltri3
                rrcd1!Budget4 = rrcd0!Budget4
                rrcd1!Variazioni4 = rrcd0!Variazioni4
                rrcd1!QuotaPL4 = rrcd0!QuotaPL4
                rrcd1!QuotaOng4 = rrcd0!QuotaOng4
                rrcd1!QuotaOngV4 = rrcd0!QuotaOngV4
                rrcd1!QuotaAltri4 = rrcd0!QuotaAltri4
                rrcd1!Budget5 = rrcd0!Budget5
                rrcd1!Variazioni5 = rrcd0!Variazioni5
                rrcd1!QuotaPL5 = rrcd0!QuotaPL5
                rrcd1!QuotaOng5 = rrcd0!QuotaOng5
                rrcd1!QuotaOngV5 = rrcd0!QuotaOngV5
                rrcd1!QuotaAltri5 = rrcd0!QuotaAltri5
                rrcd1!Budget6 = rrcd0!Budget6
                rrcd1!Variazioni6 = rrcd0!Variazioni6
                rrcd1!QuotaPL6 = rrcd0!QuotaPL6
                rrcd1!QuotaOng6 = rrcd0!QuotaOng6
                rrcd1!QuotaOngV6 = rrcd0!QuotaOngV6
                rrcd1!QuotaAltri6 = rrcd0!QuotaAltri6
                rrcd1!Budget7 = rrcd0!Budget7
                rrcd1!Variazioni7 = rrcd0!Variazioni7
                rrcd1!QuotaPL7 = rrcd0!QuotaPL7
                rrcd1!QuotaOng7 = rrcd0!QuotaOng7
                rrcd1!QuotaOngV7 = rrcd0!QuotaOngV7
                rrcd1!QuotaAltri7 = rrcd0!QuotaAltri7
                rrcd1!Budget8 = rrcd0!Budget8
                rrcd1!Variazioni8 = rrcd0!Variazioni8
                rrcd1!QuotaPL8 = rrcd0!QuotaPL8
                rrcd1!QuotaOng8 = rrcd0!QuotaOng8
                rrcd1!QuotaOngV8 = rrcd0!QuotaOngV8
                rrcd1!QuotaAltri8 = rrcd0!QuotaAltri8
                rrcd1!Budget9 = rrcd0!Budget9
                rrcd1!Variazioni9 = rrcd0!Variazioni9
                rrcd1!QuotaPL9 = rrcd0!QuotaPL9
                rrcd1!QuotaOng9 = rrcd0!QuotaOng9
                rrcd1!QuotaOngV9 = rrcd0!QuotaOngV9
                rrcd1!QuotaAltri9 = rrcd0!QuotaAltri9
                rrcd1!Budget10 = rrcd0!Budget10
                rrcd1!Variazioni10 = rrcd0!Variazioni10
                rrcd1!QuotaPL10 = rrcd0!QuotaPL10
                rrcd1!QuotaOng10 = rrcd0!QuotaOng10
                rrcd1!QuotaOngV10 = rrcd0!QuotaOngV10
                rrcd1!QuotaAltri10 = rrcd0!QuotaAltri10
                rrcd1!Budget11 = rrcd0!Budget11
                rrcd1!Variazioni11 = rrcd0!Variazioni11
                rrcd1!QuotaPL11 = rrcd0!QuotaPL11
                rrcd1!QuotaOng11 = rrcd0!QuotaOng11
                rrcd1!QuotaOngV11 = rrcd0!QuotaOngV11
                rrcd1!QuotaAltri11 = rrcd0!QuotaAltri11
                rrcd1!Budget12 = rrcd0!Budget12
                rrcd1!Variazioni12 = rrcd0!Variazioni12
                rrcd1!QuotaPL12 = rrcd0!QuotaPL12
                rrcd1!QuotaOng12 = rrcd0!QuotaOng12
                rrcd1!QuotaOngV12 = rrcd0!QuotaOngV12
                rrcd1!QuotaAltri12 = rrcd0!QuotaAltri12

                ' If Update raises an error, the handler shows it and resumes here with the record
                ' still in edit mode, which the EditMode check detects.
                rrcd1.Update()
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then
                    ' Discarding the pending changes lets Close succeed and keeps the failed
                    ' values from leaking into the next row's recordset.
                    rrcd1.CancelUpdate()
                    updatefailed = True
                End If
                rrcd1.Close()

                ' The bar wraps to 0 instead of passing Maximum. With a step of 2.5 and a Maximum
                ' of 100, mybarstep reaches 100 after 40 rows, and a 41st row would restart at
                ' 2.5. CInt rounds halves to even, so 2.5 shows as 2 and 7.5 as 8.
                If mybarstep + stepbar > ImportaParziale.ProgressBar1.Maximum Then
                    mybarstep = 0
                End If
                mybarstep = mybarstep + stepbar
                ImportaParziale.ProgressBar1.Value = CInt(mybarstep)
                rrcd0.MoveNext()
            Loop
            ' rrcd1 is closed inside the loop for each row, so only the source recordset and its
            ' connection remain to close here.
            rrcd0.Close()
            CnS.Close()
        End If

        ' The log entry is written on both paths, and also after errors that were resumed past,
        ' except when a row update in the fallback failed. It
        ' uses the module-level IdSource, which must be set before the call.
        If Not updatefailed Then
            AggiornaSynchro(IdSource, "Import in " & DbOut & " Budget Mae - Quote", "")
        End If

        ' Exit Sub keeps normal flow from falling into the error handler below.
        Exit Sub
EE1:
        MsgBox(Err.Description)

        ' Resume Next returns to the statement after the one that failed, so a bad row or a failed
        ' Open does not stop the import.
        Resume Next
    End Sub

End Module
