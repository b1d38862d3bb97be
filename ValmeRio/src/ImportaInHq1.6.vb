' Copies the BancheSedi, BilancioMastri and BudgetMensili tables from a source database into an
' output database, each in two phases. First an INSERT ... SELECT is built that adds the source
' rows whose key is not yet in the output table, and the text is passed to CreaEseguiSpImport.
' Then the rows are read again through CnS, opened on StringaSynchro. Each row is looked up by key
' through cn, added if absent and overwritten field by field if present. The procedures share the
' module-level sSql, rrcd0, rrcd1, CnS and the ImportaParziale progress bar, and each opens and
' closes CnS itself, so their calls must not overlap. Each ends by calling AggiornaSynchro with
' Id_SedeGlobale and a table label.
Partial Module ImportaInHq1

    ''' <summary>
    ''' Keyed on IDConto, with rows filtered by local site. Unlike the other two procedures, the
    ''' row-by-row phase always runs here and is not gated on errorImp.
    ''' </summary>
    Public Sub Import_BancheSedi(ByRef DbOut As String, ByRef DbSource As String)


        ' Any error shows its message, closes what is open and stops the import, so the
        ' synchronisation log is not written.
        On Error GoTo errori
        ' f is the running progress-bar position and i is the amount it advances per copied row.
        Dim f As Double
        Dim i As Double

        Err.Clear()

        sSql = ""

        ' The database name goes inside brackets with any "]" doubled, so it stays one quoted
        ' identifier; for example a]b becomes [a]]b].
        sSql = sSql & vbCrLf & "INSERT INTO [" & Replace(DbOut, "]", "]]") & "].[dbo].[BancheSedi] ("

        sSql = sSql & vbCrLf & "ABI"
        sSql = sSql & vbCrLf & " ,CAB"
        sSql = sSql & vbCrLf & " ,ccorrente"
        sSql = sSql & vbCrLf & " ,cin"
        sSql = sSql & vbCrLf & " ,IBAN"
        sSql = sSql & vbCrLf & " ,Swift"
        sSql = sSql & vbCrLf & " ,NomeConto"
        sSql = sSql & vbCrLf & " ,IDConto"
        sSql = sSql & vbCrLf & " ,IDProgetto"
        sSql = sSql & vbCrLf & " ,IDSede"
        sSql = sSql & vbCrLf & " ,IDValuta"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"

        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "ABI"
        sSql = sSql & vbCrLf & " ,CAB"
        sSql = sSql & vbCrLf & " ,ccorrente"
        sSql = sSql & vbCrLf & " ,cin"
        sSql = sSql & vbCrLf & " ,IBAN"
        sSql = sSql & vbCrLf & " ,Swift"
        sSql = sSql & vbCrLf & " ,NomeConto"
        sSql = sSql & vbCrLf & " ,IDConto"
        sSql = sSql & vbCrLf & " ,IDProgetto"
        sSql = sSql & vbCrLf & " ,IDSede"
        sSql = sSql & vbCrLf & " ,IDValuta"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"

        sSql = sSql & vbCrLf & " from [" & Replace(DbSource, "]", "]]") & "].[dbo].[BancheSedi]"


        ' Each optional filter below ends in " and ", so the NOT EXISTS always closes the WHERE
        ' clause; when no filter applies, the clause is just the NOT EXISTS.
        sSql = sSql & vbCrLf & " where "


        ' Example: with Id_SedeGlobale = 3, Id_sede = 5 and Is_Coordinamento True, only the second
        ' filter is added, giving "where idsedelocale > 1 and not idsedelocale = 3 and NOT Exists
        ' (...)".
        If Id_SedeGlobale = 1 Then
            sSql = sSql & vbCrLf & " idsedelocale > 1 "

            sSql = sSql & vbCrLf & " and "

        End If
        ' When Id_SedeGlobale is 1 and this branch also applies, both filters are appended; the
        ' SQL stays valid because each fragment ends with " and ".
        If Is_Coordinamento Then
            If Id_SedeGlobale <> Id_sede Then
                sSql = sSql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
                sSql = sSql & vbCrLf & " and "
            End If
        End If

        ' This correlated subquery skips every source row whose IDConto already exists in the
        ' output table, so this statement only adds accounts and leaves existing ones to the loop
        ' below.
        sSql = sSql & vbCrLf & " NOT Exists ( select IDConto  "

        sSql = sSql & vbCrLf & " from [" & Replace(DbOut, "]", "]]") & "].[dbo].[BancheSedi]"


        sSql = sSql & vbCrLf & " where "

        sSql = sSql & vbCrLf & " IDConto = [" & Replace(DbSource, "]", "]]") & "].[dbo].[BancheSedi].IDConto"

        sSql = sSql & vbCrLf & ")"


        CreaEseguiSpImport(sSql)

        CnS.Open(StringaSynchro)


        ' This query has no database prefix, so it reads BancheSedi from whatever database the
        ' StringaSynchro connection points at.
        sSql = "select * from BancheSedi"

        If Id_SedeGlobale = 1 Then
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " idsedelocale > 1"
        End If

        If Is_Coordinamento Then
            ' The extra test against 1 keeps this branch from adding a second WHERE when the
            ' Id_SedeGlobale = 1 branch above has already added one.
            If Id_SedeGlobale <> Id_sede AndAlso Id_SedeGlobale <> 1 Then
                sSql = sSql & vbCrLf & " where idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            End If
        End If

        rrcd0.Open(sSql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' Progress setup runs only when rows exist; otherwise i stays 0 and the loop body never
        ' runs. The cursor is moved to the last row before RecordCount is read, then back to the
        ' first row.
        If Not rrcd0.EOF Then
            ImportaParziale.Comunica.Text = "BancheSedi"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            rrcd0.MoveLast()
            ' Example: a Maximum of 100 and 8 rows give i = 12.5, so the bar reads 12, 25, 38, 50
            ' and so on up to 100, because CInt rounds halves to even.
            i = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            f = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = CInt(f)
        End If
        ' Besides EOF, the loop also stops as soon as rrcd0 is no longer open.
        Do Until rrcd0.State <> ADODB.ObjectStateEnum.adStateOpen OrElse rrcd0.EOF

            sSql = "select * from "

            sSql = sSql & vbCrLf & " BancheSedi"
            sSql = sSql & vbCrLf & " where "

            ' The key is concatenated without quotes, so idconto must be a non-null number; a Null
            ' leaves the comparison incomplete, the Open fails and the error handler ends the
            ' import.
            sSql = sSql & vbCrLf & " IDConto =" & rrcd0.Fields("idconto").Value


            rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            ' An empty result means the account is missing in the cn database, so a new row is
            ' added; otherwise the found row is overwritten with every source field.
            If rrcd1.EOF Then
                rrcd1.AddNew()
            End If

            rrcd1.Fields("Abi").Value = rrcd0.Fields("Abi").Value
            rrcd1.Fields("Cab").Value = rrcd0.Fields("Cab").Value
            rrcd1.Fields("ccorrente").Value = rrcd0.Fields("ccorrente").Value
            rrcd1.Fields("Cin").Value = rrcd0.Fields("Cin").Value
            rrcd1.Fields("IBAN").Value = rrcd0.Fields("IBAN").Value
            rrcd1.Fields("Swift").Value = rrcd0.Fields("Swift").Value
            rrcd1.Fields("NomeConto").Value = rrcd0.Fields("NomeConto").Value
            rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
            rrcd1.Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
            rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value
            rrcd1.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
            rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
            rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value

            rrcd1.Update()
            ' rrcd1 must be closed here because the next iteration reopens the same object with a
            ' new query.
            rrcd1.Close()

            ' If another step would pass Maximum, the position restarts from 0, so the value never
            ' goes out of the bar's range.
            If (f + i) > ImportaParziale.ProgressBar1.Maximum Then
                f = 0
            End If
            f = f + i
            ImportaParziale.ProgressBar1.Value = CInt(f)

            rrcd0.MoveNext()

        Loop

        rrcd0.Close()
        CnS.Close()


        ' Reached only when no error occurred, because the handler below ends the procedure
        ' without coming back here.
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Banche sedi ")

        Exit Sub
errori:
        MsgBox(Err.Description)
        ChiudiRecordsetImportHq1()

    End Sub


    ''' <summary>
    ''' Same two-phase copy for BilancioMastri, keyed on the text column TipoConto and using the
    ''' same site filters.
    ''' </summary>
    Public Sub Import_BilancioMastri(ByRef DbOut As String, ByRef DbSource As String)


        On Error GoTo errori
        Dim f As Double
        Dim i As Double

        Err.Clear()

        sSql = ""

        sSql = sSql & vbCrLf & "INSERT INTO [" & Replace(DbOut, "]", "]]") & "].[dbo].[BilancioMastri] ("

        sSql = sSql & vbCrLf & "TipoConto"
        sSql = sSql & vbCrLf & " ,Descrizione"
        sSql = sSql & vbCrLf & " ,IdMacro"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"

        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "TipoConto"
        sSql = sSql & vbCrLf & " ,Descrizione"
        sSql = sSql & vbCrLf & " ,IdMacro"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"

        sSql = sSql & vbCrLf & " from [" & Replace(DbSource, "]", "]]") & "].[dbo].[BilancioMastri]"


        sSql = sSql & vbCrLf & " where "


        If Id_SedeGlobale = 1 Then
            sSql = sSql & vbCrLf & " idsedelocale > 1 "

            sSql = sSql & vbCrLf & " and "

        End If
        If Is_Coordinamento Then
            If Id_SedeGlobale <> Id_sede Then
                sSql = sSql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
                sSql = sSql & vbCrLf & " and "
            End If
        End If

        sSql = sSql & vbCrLf & " NOT Exists ( select TipoConto  "

        sSql = sSql & vbCrLf & " from [" & Replace(DbOut, "]", "]]") & "].[dbo].[BilancioMastri]"


        sSql = sSql & vbCrLf & " where "

        sSql = sSql & vbCrLf & " TipoConto = [" & Replace(DbSource, "]", "]]") & "].[dbo].[BilancioMastri].TipoConto"

        sSql = sSql & vbCrLf & ")"

        CreaEseguiSpImport(sSql)
        ' The row-by-row phase runs only when the module flag errorImp is True after
        ' CreaEseguiSpImport returns; otherwise nothing else happens here before AggiornaSynchro.
        If errorImp Then
            CnS.Open(StringaSynchro)


            sSql = "select * from BilancioMastri"

            If Id_SedeGlobale = 1 Then
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " idsedelocale > 1"
            End If

            If Is_Coordinamento Then
                ' As in BancheSedi, excluding site 1 prevents a second WHERE from being appended.
                If Id_SedeGlobale <> Id_sede AndAlso Id_SedeGlobale <> 1 Then
                    sSql = sSql & vbCrLf & " where idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
                End If
            End If

            rrcd0.Open(sSql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "BilancioMastri"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                i = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                f = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = CInt(f)
            End If
            Do Until rrcd0.EOF

                sSql = "select * from "

                sSql = sSql & vbCrLf & " BilancioMastri"
                sSql = sSql & vbCrLf & " where "

                ' Concatenating with "" turns a Null into an empty string, and doubling the quotes
                ' keeps the value one literal; for example O'Neil becomes 'O''Neil'.
                sSql = sSql & vbCrLf & " TipoConto = '" & Replace(rrcd0.Fields("tipoconto").Value & "", "'", "''") & "'"


                rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If

                rrcd1.Fields("tipoconto").Value = rrcd0.Fields("tipoconto").Value
                rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value
                rrcd1.Fields("IdMacro").Value = rrcd0.Fields("IdMacro").Value
                rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value

                rrcd1.Update()
                rrcd1.Close()

                If (f + i) > ImportaParziale.ProgressBar1.Maximum Then
                    f = 0
                End If
                f = f + i
                ImportaParziale.ProgressBar1.Value = CInt(f)

                rrcd0.MoveNext()

            Loop

            rrcd0.Close()
            CnS.Close()
        End If

        ' Runs whether or not the gated block ran, and also after errors, because the handler
        ' resumes execution.
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " PdC Conti")

        Exit Sub
errori:
        MsgBox(Err.Description)
        ' Resume Next continues with the statement after the failing one, so the rest of the loop
        ' and the AggiornaSynchro call still run after the message.
        Resume Next

    End Sub

    ''' <summary>
    ''' Same two-phase copy for BudgetMensili, keyed on the numeric IdBudget, but with no site
    ''' filter: every source row is a candidate.
    ''' </summary>
    Public Sub Import_BudgetMensili(ByRef DbOut As String, ByRef DbSource As String)

        On Error GoTo errori
        Dim f As Double
        Dim i As Double

        Err.Clear()

        sSql = ""

        sSql = sSql & vbCrLf & "INSERT INTO [" & Replace(DbOut, "]", "]]") & "].[dbo].[BudgetMensili] ("

        sSql = sSql & vbCrLf & "IdBudget"
        sSql = sSql & vbCrLf & " ,IdConto"
        sSql = sSql & vbCrLf & " ,NRrate"
        sSql = sSql & vbCrLf & " ,RataNr"
        sSql = sSql & vbCrLf & " ,DataPagamento"
        sSql = sSql & vbCrLf & " ,ImportoPagamento"
        sSql = sSql & vbCrLf & " ,Note"
        sSql = sSql & vbCrLf & " ,IDPagamento"
        sSql = sSql & vbCrLf & " ,IDBanca"
        sSql = sSql & vbCrLf & " ,AliquotaIva"

        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "IdBudget"
        sSql = sSql & vbCrLf & " ,IdConto"
        sSql = sSql & vbCrLf & " ,NRrate"
        sSql = sSql & vbCrLf & " ,RataNr"
        sSql = sSql & vbCrLf & " ,DataPagamento"
        sSql = sSql & vbCrLf & " ,ImportoPagamento"
        sSql = sSql & vbCrLf & " ,Note"
        sSql = sSql & vbCrLf & " ,IDPagamento"
        sSql = sSql & vbCrLf & " ,IDBanca"
        sSql = sSql & vbCrLf & " ,AliquotaIva"


        sSql = sSql & vbCrLf & " from [" & Replace(DbSource, "]", "]]") & "].[dbo].[BudgetMensili]"


        ' Because there is no site filter, NOT EXISTS follows WHERE directly.
        sSql = sSql & vbCrLf & " where "

        sSql = sSql & vbCrLf & " NOT Exists ( select IdBudget  "

        sSql = sSql & vbCrLf & " from [" & Replace(DbOut, "]", "]]") & "].[dbo].[BudgetMensili]"


        sSql = sSql & vbCrLf & " where "

        sSql = sSql & vbCrLf & " IdBudget = [" & Replace(DbSource, "]", "]]") & "].[dbo].[BudgetMensili].IdBudget"

        sSql = sSql & vbCrLf & ")"

        CreaEseguiSpImport(sSql)

        ' As in BilancioMastri, the row-by-row copy depends on errorImp being True.
        If errorImp Then
            CnS.Open(StringaSynchro)


            sSql = "select * from BudgetMensili"

            rrcd0.Open(sSql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "BudgetMensili"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                i = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                f = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = CInt(f)
            End If
            Do Until rrcd0.EOF

                sSql = "select * from "

                sSql = sSql & vbCrLf & " BudgetMensili"
                sSql = sSql & vbCrLf & " where "

                ' Like IDConto in BancheSedi, IdBudget is concatenated unquoted and must be a
                ' non-null number.
                sSql = sSql & vbCrLf & " IdBudget = " & rrcd0.Fields("IdBudget").Value


                rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If

                rrcd1.Fields("IdBudget").Value = rrcd0.Fields("IdBudget").Value
                rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                rrcd1.Fields("NrRate").Value = rrcd0.Fields("NrRate").Value
                rrcd1.Fields("RataNr").Value = rrcd0.Fields("RataNr").Value
                rrcd1.Fields("DataPagamento").Value = rrcd0.Fields("DataPagamento").Value
                rrcd1.Fields("ImportoPagamento").Value = rrcd0.Fields("ImportoPagamento").Value
                rrcd1.Fields("Note").Value = rrcd0.Fields("Note").Value
                rrcd1.Fields("IDPagamento").Value = rrcd0.Fields("IDPagamento").Value
                rrcd1.Fields("IdBanca").Value = rrcd0.Fields("IdBanca").Value
                rrcd1.Fields("AliquotaIva").Value = rrcd0.Fields("AliquotaIva").Value

                rrcd1.Update()
                rrcd1.Close()

                If (f + i) > ImportaParziale.ProgressBar1.Maximum Then
                    f = 0
                End If
                f = f + i
                ImportaParziale.ProgressBar1.Value = CInt(f)

                rrcd0.MoveNext()

            Loop

            rrcd0.Close()
            CnS.Close()
        End If

        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Budget Mensili ")

        Exit Sub
errori:
        MsgBox(Err.Description)
        ' Errors are shown and skipped here too, so one failing row does not stop the remaining
        ' rows or the synchronisation log.
        Resume Next

    End Sub


End Module
