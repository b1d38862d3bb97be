' Copies five exchange-rate tables (CambiDiretti, CambiFissi, CambiInfoEuro, cambistati, CambiUic)
' from the DbSource database into the DbOut database, mostly with set-based DELETE and INSERT
' statements built as text and run by CreaEseguiSpImport. The CambiDiretti and cambistati routines
' then make a second, row-by-row pass: they read recent rows through the synchro connection CnS
' and upsert each one through cn, advancing the ImportaParziale progress bar. All routines share
' module-level state: the sSql buffer, the recordsets rrcd0 and rrcd1, the connections cn and CnS,
' and Id_SedeGlobale. Each routine ends by calling AggiornaSynchro with a description of the
' import. Errors show a message box and resume at the next statement, so one failing step does not
' stop the later ones.
Partial Module ImportaInHq1
    ''' <summary>
    ''' Works in three steps: delete the target rows that the source will replace, insert the source
    ''' rows, then upsert the rows after the balance date from the synchro database.
    ''' </summary>
    Public Sub Import_CambiDiretti(ByRef DbOut As String, ByRef DbSource As String)
        ' Together with Resume Next in the handler, a failing statement only shows its message and
        ' execution continues at the following statement, so every step must cope with an earlier
        ' step having failed.
        On Error GoTo errori
        Err.Clear()
        Dim j As Double
        Dim StepProgress As Double
        sSql = ""
        ' DbOut and DbSource are concatenated inside brackets as database names, so each one must
        ' be a bare database name.
        sSql = sSql & vbCrLf & "DELETE FROM [" & DbOut & "].[dbo].[CambiDiretti] "
        sSql = sSql & vbCrLf & " WHERE Exists ( select IdValuta  "
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[CambiDiretti]"
        sSql = sSql & vbCrLf & " where "
        ' Target rows are removed when the source has a row with the same IdValuta, IdProgetto and
        ' inizio, whatever their Fine.
        sSql = sSql & vbCrLf & " IdValuta = [" & DbOut & "].[dbo].[CambiDiretti].IdValuta"
        sSql = sSql & vbCrLf & " and IdProgetto = [" & DbOut & "].[dbo].[CambiDiretti].IdProgetto"
        sSql = sSql & vbCrLf & " and inizio = [" & DbOut & "].[dbo].[CambiDiretti].inizio"
        sSql = sSql & vbCrLf & ")"
        CreaEseguiSpImport(sSql)

        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[CambiDiretti] ("
        sSql = sSql & vbCrLf & "IdValuta"
        sSql = sSql & vbCrLf & " ,Inizio"
        sSql = sSql & vbCrLf & " ,Fine"
        sSql = sSql & vbCrLf & " ,Tasso"
        sSql = sSql & vbCrLf & " ,IdProgetto"
        sSql = sSql & vbCrLf & " ,IdSede"
        sSql = sSql & vbCrLf & " ,TassoCalcolato"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "IdValuta"
        sSql = sSql & vbCrLf & " ,Inizio"
        sSql = sSql & vbCrLf & " ,Fine"
        sSql = sSql & vbCrLf & " ,Tasso"
        sSql = sSql & vbCrLf & " ,IdProgetto"
        sSql = sSql & vbCrLf & " ,IdSede"
        sSql = sSql & vbCrLf & " ,TassoCalcolato"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[CambiDiretti]"
        sSql = sSql & vbCrLf & " where "
        ' The match also compares Fine, but the delete above already removed every target row
        ' matching on the other three keys, so when that delete succeeded every source row gets
        ' inserted.
        sSql = sSql & vbCrLf & " NOT Exists ( select IdValuta  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[CambiDiretti]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IdValuta = [" & DbSource & "].[dbo].[CambiDiretti].IdValuta"
        sSql = sSql & vbCrLf & " and IdProgetto = [" & DbSource & "].[dbo].[CambiDiretti].IdProgetto"
        sSql = sSql & vbCrLf & " and inizio = [" & DbSource & "].[dbo].[CambiDiretti].inizio"
        sSql = sSql & vbCrLf & " and Fine = [" & DbSource & "].[dbo].[CambiDiretti].Fine"
        sSql = sSql & vbCrLf & ")"
        CreaEseguiSpImport(sSql)


        ' CnS must be closed again at the end of this routine, because Import_cambistati opens the
        ' same connection, and ADO raises an error when Open is called on a connection that is
        ' already open.
        CnS.Open(Variabili.StringaSynchro)

        sSql = "select * from CambiDiretti"
        ' Each optional filter ends with its own "and", so the date clause appended last always
        ' completes the WHERE; for example, with Id_SedeGlobale = 1 and no coordination it reads
        ' "where idsedelocale > 1 and inizio > <date>".
        sSql = sSql & vbCrLf & " where "

        If Id_SedeGlobale = 1 Then
            sSql = sSql & vbCrLf & " idsedelocale > 1"
            sSql = sSql & vbCrLf & " and "
        End If
        ' With coordination active on a site other than the global one, rows from the global site
        ' are also excluded; when Id_SedeGlobale is 1 as well, both filters appear, joined by
        ' "and".
        If Variabili.Is_Coordinamento Then
            If Id_SedeGlobale <> Id_sede Then
                sSql = sSql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
                sSql = sSql & vbCrLf & " and "
            End If
        End If
        ' Only rates starting after the date from F_DataBilancio are read, formatted for SQL by
        ' StringaData.
        sSql = sSql & vbCrLf & "  inizio  > " & StringaData(F_DataBilancio())
        ' A keyset cursor is used so that RecordCount returns the real row count once the cursor
        ' has moved to the last row.
        rrcd0.Open(sSql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            ImportaParziale.Comunica.Text = "CambiDiretti"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            rrcd0.MoveLast()
            ' Each row advances the bar by an equal share; for example, with Maximum 100 and 400
            ' rows, StepProgress is 0.25.
            StepProgress = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            j = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = j

        End If
        ' Checking State keeps the loop from running when Open failed and the handler resumed here
        ' with a closed recordset.
        While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
            sSql = "select * from "

            sSql = sSql & vbCrLf & " CambiDiretti"

            sSql = sSql & vbCrLf & " where "
            ' IdValuta and IdProgetto are concatenated without quotes, so they are expected to be
            ' numeric.
            sSql = sSql & vbCrLf & " IdValuta = " & rrcd0.Fields("IdValuta").Value
            sSql = sSql & vbCrLf & " and IdProgetto = " & rrcd0.Fields("idprogetto").Value
            sSql = sSql & vbCrLf & " and inizio = " & StringaData(rrcd0.Fields("Inizio").Value)


            ' The lookup runs on cn, the target connection, not on CnS, so a row that already
            ' exists there is overwritten and a missing one is added through AddNew.
            rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd1.EOF Then
                rrcd1.AddNew()
            End If
            ' All nine columns are copied, so an existing row found by the lookup ends up
            ' identical to the synchro row.
            rrcd1.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
            rrcd1.Fields("Inizio").Value = rrcd0.Fields("Inizio").Value
            rrcd1.Fields("Fine").Value = rrcd0.Fields("Fine").Value
            rrcd1.Fields("Tasso").Value = rrcd0.Fields("Tasso").Value
            rrcd1.Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
            rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value
            rrcd1.Fields("TassoCalcolato").Value = rrcd0.Fields("TassoCalcolato").Value
            rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
            rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
            rrcd1.Update()
            ' rrcd1 is closed on each pass because the next iteration reopens it with a different
            ' query.
            rrcd1.Close()
            ' When the next step would pass Maximum, for example through rounding after many
            ' additions, j restarts from zero so the value assigned to the bar stays in range.
            If j + StepProgress > ImportaParziale.ProgressBar1.Maximum Then
                j = 0
            End If
            j = j + StepProgress
            ImportaParziale.ProgressBar1.Value = j
            rrcd0.MoveNext()
        End While
        rrcd0.Close()
        CnS.Close()


        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Cambi Fissi", "")
        Exit Sub
errori:
        ' Shows the error and, through Resume Next, returns to the statement after the one that
        ' failed.
        MsgBox(Err.Description)
        Resume Next
    End Sub

    '-------------------------------------------------
    '   importa CambiFissi
    '-------------------------------------------------
    Public Sub Import_CambiFissi(ByRef DbOut As String, ByRef DbSource As String)

        ' Unlike the other routines, this one deletes nothing in DbOut before inserting, so
        ' existing target rows stay and only missing ones are added.
        On Error GoTo errori
        Err.Clear()

        ' Runs through cn with an unqualified table name, so it affects the CambiFissi table of
        ' the database that cn points to; the same delete is repeated after the insert.
        cn.Execute("Delete from cambifissi where IdValutaReport =0")
        'Import dei cambiFissi solo per la fincazione del progetto
        'successivamente dovrebbero essere cancellati
        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[CambiFissi] ("
        sSql = sSql & vbCrLf & "IdValuta"
        sSql = sSql & vbCrLf & " ,Inizio"
        sSql = sSql & vbCrLf & " ,Fine"
        sSql = sSql & vbCrLf & " ,Tasso"
        sSql = sSql & vbCrLf & " ,IdProgetto"
        sSql = sSql & vbCrLf & " ,IdSede"
        sSql = sSql & vbCrLf & " ,TassoCalcolato"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " ,IdValutaReport"
        sSql = sSql & vbCrLf & " ,Dividi"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "IdValuta"
        sSql = sSql & vbCrLf & " ,Inizio"
        sSql = sSql & vbCrLf & " ,Fine"
        sSql = sSql & vbCrLf & " ,Tasso"
        sSql = sSql & vbCrLf & " ,IdProgetto"
        sSql = sSql & vbCrLf & " ,IdSede"
        sSql = sSql & vbCrLf & " ,TassoCalcolato"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " ,IdValutaReport"
        sSql = sSql & vbCrLf & " ,Dividi"
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[CambiFissi]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " NOT Exists ( select IdValuta  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[CambiFissi]"
        sSql = sSql & vbCrLf & " where "
        ' A source row is skipped only when the target already has a row with the same IdValuta,
        ' IdValutaReport, IdProgetto, inizio and Fine.
        sSql = sSql & vbCrLf & " IdValuta = [" & DbSource & "].[dbo].[CambiFissi].IdValuta"
        sSql = sSql & vbCrLf & " and IdValutaReport = [" & DbSource & "].[dbo].[CambiFissi].IdValutaReport"
        sSql = sSql & vbCrLf & " and IdProgetto = [" & DbSource & "].[dbo].[CambiFissi].IdProgetto"
        sSql = sSql & vbCrLf & " and inizio = [" & DbSource & "].[dbo].[CambiFissi].inizio"
        sSql = sSql & vbCrLf & " and Fine = [" & DbSource & "].[dbo].[CambiFissi].Fine"
        sSql = sSql & vbCrLf & ")"
        CreaEseguiSpImport(sSql)

        'cancello i cambi fissi del progetto
        cn.Execute("Delete from cambifissi where IdValutaReport =0")


        ' The log text names this import "Cambi Fissi in Valuta".
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Cambi Fissi in Valuta", "")

        Exit Sub
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    '-------------------------------------------------
    '   importa Cambi info EURO
    '-------------------------------------------------
    Public Sub Import_CambiInfoEuro(ByRef DbOut As String, ByRef DbSource As String)

        ' Follows the delete-then-insert pattern, keyed on IsoValuta and inizio, and adds a
        ' clean-up of rows whose date range is reversed.
        On Error GoTo errori
        Err.Clear()
        sSql = ""
        sSql = sSql & vbCrLf & "DELETE FROM [" & DbOut & "].[dbo].[CambiInfoEuro] "
        sSql = sSql & vbCrLf & " WHERE Exists ( select IsoValuta  "
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[CambiInfoEuro]"
        sSql = sSql & vbCrLf & " where "
        ' Target rows are removed when the source holds the same IsoValuta and inizio, so the
        ' insert below brings in their source versions.
        sSql = sSql & vbCrLf & " IsoValuta = [" & DbOut & "].[dbo].[CambiInfoEuro].IsoValuta"
        sSql = sSql & vbCrLf & " and inizio = [" & DbOut & "].[dbo].[CambiInfoEuro].inizio"
        sSql = sSql & vbCrLf & ")"
        CreaEseguiSpImport(sSql)
        'per le date errate
        sSql = ""
        ' Rows whose inizio falls after Fine are dropped from the target, and the next statement
        ' drops them from the source as well, so they are not copied by the insert.
        sSql = sSql & vbCrLf & "DELETE FROM [" & DbOut & "].[dbo].[CambiInfoEuro] "
        sSql = sSql & vbCrLf & " WHERE  inizio > Fine"
        cn.Execute(sSql)
        sSql = ""
        ' This statement changes the source database too, not only the target.
        sSql = sSql & vbCrLf & "DELETE FROM [" & DbSource & "].[dbo].[CambiInfoEuro] "
        sSql = sSql & vbCrLf & " WHERE  inizio > Fine"
        cn.Execute(sSql)


        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[CambiInfoEuro] ("
        sSql = sSql & vbCrLf & "IsoValuta"
        sSql = sSql & vbCrLf & " ,Inizio"
        sSql = sSql & vbCrLf & " ,Fine"
        sSql = sSql & vbCrLf & " ,Tasso"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "IsoValuta"
        sSql = sSql & vbCrLf & " ,Inizio"
        sSql = sSql & vbCrLf & " ,Fine"
        sSql = sSql & vbCrLf & " ,Tasso"

        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[CambiInfoEuro]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " NOT Exists ( select IsoValuta  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[CambiInfoEuro]"
        sSql = sSql & vbCrLf & " where "
        ' The match also includes Fine; after the delete above, source rows sharing IsoValuta and
        ' inizio find no counterpart and are all inserted.
        sSql = sSql & vbCrLf & " IsoValuta = [" & DbSource & "].[dbo].[CambiInfoEuro].IsoValuta"
        sSql = sSql & vbCrLf & " and inizio = [" & DbSource & "].[dbo].[CambiInfoEuro].inizio"
        sSql = sSql & vbCrLf & " and Fine = [" & DbSource & "].[dbo].[CambiInfoEuro].Fine"
        sSql = sSql & vbCrLf & ")"
        CreaEseguiSpImport(sSql)

        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Cambi - InforEuro", "")

        Exit Sub
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    '-------------------------------------------------
    '   importa cambi per Stato
    '-------------------------------------------------
    Public Sub Import_cambistati(ByRef DbOut As String, ByRef DbSource As String)

        On Error GoTo errori
        Err.Clear()
        Dim j As Double
        Dim StepProgress As Double
        sSql = ""
        ' Rows are only added: nothing is deleted first, so target rows that already exist stay as
        ' they are until the row-by-row pass below overwrites them.
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[cambistati] ("
        sSql = sSql & vbCrLf & "IdValuta"
        sSql = sSql & vbCrLf & " ,Inizio"
        sSql = sSql & vbCrLf & " ,Fine"
        sSql = sSql & vbCrLf & " ,Tasso"
        sSql = sSql & vbCrLf & " ,IdProgetto"
        sSql = sSql & vbCrLf & " ,IdSede"
        sSql = sSql & vbCrLf & " ,TassoCalcolato"
        sSql = sSql & vbCrLf & " ,ComodoAutonumberSede"
        sSql = sSql & vbCrLf & " ,IdSedeLocale"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "IdValuta"
        sSql = sSql & vbCrLf & " ,Inizio"
        sSql = sSql & vbCrLf & " ,Fine"
        sSql = sSql & vbCrLf & " ,Tasso"
        sSql = sSql & vbCrLf & " ,IdProgetto"
        sSql = sSql & vbCrLf & " ,IdSede"
        sSql = sSql & vbCrLf & " ,TassoCalcolato"
        sSql = sSql & vbCrLf & " ,ComodoAutonumberSede"
        sSql = sSql & vbCrLf & " ,IdSedeLocale"

        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[cambistati]"
        sSql = sSql & vbCrLf & " where "
        ' A source row is skipped when the target has a row with the same IDValuta, Id, IdProgetto
        ' and inizio; Id is compared here but is not in the inserted column list.
        sSql = sSql & vbCrLf & " NOT Exists ( select ID  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[cambistati]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IDvaluta = [" & DbSource & "].[dbo].[cambistati].IDValuta"
        sSql = sSql & vbCrLf & " and Id = [" & DbSource & "].[dbo].[Cambistati].Id"
        sSql = sSql & vbCrLf & " and IdProgetto = [" & DbSource & "].[dbo].[Cambistati].IdProgetto"
        sSql = sSql & vbCrLf & " and inizio = [" & DbSource & "].[dbo].[Cambistati].inizio"
        sSql = sSql & vbCrLf & ")"
        CreaEseguiSpImport(sSql)


        CnS.Open(Variabili.StringaSynchro)

        sSql = "select * from cambistati"
        sSql = sSql & vbCrLf & " where "

        ' Builds the same site filter as in Import_CambiDiretti, with each optional clause ending
        ' in "and" before the closing date clause.
        If Id_SedeGlobale = 1 Then
            sSql = sSql & vbCrLf & " idsedelocale > 1"
            sSql = sSql & vbCrLf & " and "
        End If
        If Variabili.Is_Coordinamento Then
            If Id_SedeGlobale <> Id_sede Then
                sSql = sSql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
                sSql = sSql & vbCrLf & " and "
            End If
        End If
        sSql = sSql & vbCrLf & "  inizio  > " & StringaData(F_DataBilancio())
        rrcd0.Open(sSql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            ImportaParziale.Comunica.Text = "cambistati"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            rrcd0.MoveLast()
            ' Same progress arithmetic as in Import_CambiDiretti: Maximum divided by the row count
            ' read after MoveLast.
            StepProgress = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            j = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = j

        End If
        ' The State check skips the loop when the synchro query failed to open.
        While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
            sSql = "select * from "
            sSql = sSql & vbCrLf & " cambistati"
            sSql = sSql & vbCrLf & " where "
            ' The lookup adds ID to the keys used in Import_CambiDiretti, so rows that differ only
            ' in ID are kept apart.
            sSql = sSql & vbCrLf & " ID = " & rrcd0.Fields("id").Value
            sSql = sSql & vbCrLf & " and IDvaluta = " & rrcd0.Fields("IdValuta").Value
            sSql = sSql & vbCrLf & " and IdProgetto = " & rrcd0.Fields("idprogetto").Value
            sSql = sSql & vbCrLf & " and inizio = " & StringaData(rrcd0.Fields("Inizio").Value)


            rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd1.EOF Then
                rrcd1.AddNew()
            End If
            ' id is written explicitly, so both new and updated target rows carry the synchro
            ' row's identifier.
            rrcd1.Fields("id").Value = rrcd0.Fields("id").Value
            rrcd1.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
            rrcd1.Fields("Inizio").Value = rrcd0.Fields("Inizio").Value
            rrcd1.Fields("Fine").Value = rrcd0.Fields("Fine").Value
            rrcd1.Fields("Tasso").Value = rrcd0.Fields("Tasso").Value
            rrcd1.Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
            rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value
            rrcd1.Fields("TassoCalcolato").Value = rrcd0.Fields("TassoCalcolato").Value

            rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
            rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
            rrcd1.Update()
            rrcd1.Close()
            ' Restarts the bar from zero when the next step would exceed Maximum.
            If j + StepProgress > ImportaParziale.ProgressBar1.Maximum Then
                j = 0
            End If
            j = j + StepProgress
            ImportaParziale.ProgressBar1.Value = j
            rrcd0.MoveNext()
        End While
        rrcd0.Close()
        CnS.Close()


        ' Logs the import under the text "Cambi Stati".
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Cambi Stati", "")
        Exit Sub
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    '-------------------------------------------------
    '   importa cambi UIC
    '-------------------------------------------------
    Public Sub Import_CambiUic(ByRef DbOut As String, ByRef DbSource As String)

        ' Uses only the set-based pass: delete the target rows the source will replace, then
        ' insert what is missing.
        On Error GoTo errori
        Err.Clear()


        sSql = ""
        ' Rows are matched on IsoValuta and inizio only, without IdProgetto.
        sSql = sSql & vbCrLf & "DELETE FROM [" & DbOut & "].[dbo].[CambiUIC] "
        sSql = sSql & vbCrLf & " WHERE Exists ( select IsoValuta  "
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[CambiUic]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IsoValuta = [" & DbOut & "].[dbo].[CambiUic].IsoValuta"
        sSql = sSql & vbCrLf & " and inizio = [" & DbOut & "].[dbo].[CambiUic].inizio"
        sSql = sSql & vbCrLf & ")"
        CreaEseguiSpImport(sSql)

        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[CambiUic] ("
        sSql = sSql & vbCrLf & "IsoValuta"
        sSql = sSql & vbCrLf & " ,Inizio"
        sSql = sSql & vbCrLf & " ,Fine"
        sSql = sSql & vbCrLf & " ,Tasso"
        sSql = sSql & vbCrLf & " ,IdValuta"
        sSql = sSql & vbCrLf & " ,IdProgetto"
        sSql = sSql & vbCrLf & " ,IdSede"
        sSql = sSql & vbCrLf & " ,TassoCalcolato"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "IsoValuta"
        sSql = sSql & vbCrLf & " ,Inizio"
        sSql = sSql & vbCrLf & " ,Fine"
        sSql = sSql & vbCrLf & " ,Tasso"
        sSql = sSql & vbCrLf & " ,IdValuta"
        sSql = sSql & vbCrLf & " ,IdProgetto"
        sSql = sSql & vbCrLf & " ,IdSede"
        sSql = sSql & vbCrLf & " ,TassoCalcolato"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"

        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[CambiUic]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " NOT Exists ( select IsoValuta  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[CambiUic]"
        sSql = sSql & vbCrLf & " where "
        ' The insert's match adds IdProgetto to IsoValuta and inizio; since the delete removed
        ' every target row sharing IsoValuta and inizio, source rows are inserted whatever their
        ' IdProgetto.
        sSql = sSql & vbCrLf & " IsoValuta = [" & DbSource & "].[dbo].[CambiUic].IsoValuta"
        sSql = sSql & vbCrLf & " and IdProgetto = [" & DbSource & "].[dbo].[CambiUic].IdProgetto"
        sSql = sSql & vbCrLf & " and inizio = [" & DbSource & "].[dbo].[CambiUic].inizio"
        sSql = sSql & vbCrLf & ")"
        CreaEseguiSpImport(sSql)

        ' Logs the import under the text "Cambi - O.E.R.".
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Cambi - O.E.R.", "")
        Exit Sub
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Module
