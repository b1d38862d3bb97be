' Copies four lookup tables (stati, tipi_di_conto, tipo_infoamministrative, tipocontributo) from
' the source database into the output database. Each routine builds a cross-database INSERT ...
' SELECT in the shared sSql string, filtered by site and by a NOT EXISTS key check, and hands it
' to CreaEseguiSpImport. Three routines then run a second, row-by-row pass: rows are read through
' CnS (opened with StringaSynchro) into rrcd0, and matching rows are found or added through cn in
' rrcd1, while the progress bar on ImportaParziale advances. Those three finish by calling
' AggiornaSynchro, and all of them share the module-level connections, recordsets and site flags.
Imports VB = Microsoft.VisualBasic
Imports ADODB

Partial Module ImportaInHq1

    ''' <summary>
    ''' Copies states whose description is missing from the target, then, except when Id_SedeGlobale
    ''' is 1, inserts or updates every non-null-description state read through CnS, matching on
    ''' DescStato.
    ''' </summary>
    Public Sub Import_stati(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo ErrorHandler
        Dim ProgressBar1Value As Double, passo As Double
        Err.Clear()

        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[stati] ("

        sSql = sSql & vbCrLf & "DescStato"
        sSql = sSql & vbCrLf & " ,IdNazionaleStato"
        sSql = sSql & vbCrLf & " ,DataIstituzioneStato"
        sSql = sSql & vbCrLf & " ,DataSoppressioneStato"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " ,IsoValuta"
        sSql = sSql & vbCrLf & " ,Area"


        sSql = sSql & vbCrLf & " )"

        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "DescStato"
        sSql = sSql & vbCrLf & " ,IdNazionaleStato"
        sSql = sSql & vbCrLf & " ,DataIstituzioneStato"
        sSql = sSql & vbCrLf & " ,DataSoppressioneStato"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " ,IsoValuta"
        sSql = sSql & vbCrLf & " ,Area"


        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[stati]"

        ' The WHERE clause always ends in the NOT EXISTS check, so each optional site filter ends
        ' with "and". With Id_SedeGlobale = 3, Is_Coordinamento True and Id_sede = 1, the clause
        ' reads "where idsedelocale > 1 and not idsedelocale = 3 and NOT Exists (...)". If both
        ' conditions hold, both fragments are joined by "and".
        sSql = sSql & vbCrLf & " where "
        If Id_SedeGlobale = 1 Then
            sSql = sSql & vbCrLf & " idsedelocale > 1 "
            sSql = sSql & vbCrLf & " and "
        End If
        If Is_Coordinamento And Id_SedeGlobale <> Id_sede Then
            sSql = sSql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            sSql = sSql & vbCrLf & " and "
        End If

        ' The key is DescStato, so a state already present in the target by description is
        ' skipped, and rerunning the import adds no duplicates.
        sSql = sSql & vbCrLf & " NOT Exists ( select DescStato  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[stati]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " DescStato = [" & DbSource & "].[dbo].[stati].DescStato"

        sSql = sSql & vbCrLf & ")"


        '-------------------------------------------------
        CreaEseguiSpImport(sSql)
        ' When Id_SedeGlobale is 1, the set-based insert is the whole import; the row pass is
        ' skipped, but the synchro log at ExitSub still runs.
        If Id_SedeGlobale = 1 Then
            GoTo ExitSub
        End If

        ' The source rows for the row pass come from this connection, while rrcd1 writes through
        ' cn.
        CnS.Open(StringaSynchro)

        sSql = "select * from stati"
        ' Null descriptions are excluded because each row is looked up in the target by DescStato.
        sSql = sSql & vbCrLf & " where  not DescStato is null "
        If Id_SedeGlobale = 1 Then
            sSql = sSql & vbCrLf & " AND "
            sSql = sSql & vbCrLf & " idsedelocale > 1"
        End If
        If Is_Coordinamento And Id_SedeGlobale <> Id_sede Then
            sSql = sSql & vbCrLf & " AND idsedelocale > 1  and not idsedelocale = " & Id_SedeGlobale
        End If

        rrcd0.Open(sSql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            ImportaParziale.Comunica.Text = "stati"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            ' MoveLast fills the keyset so RecordCount holds the full count, and MoveFirst returns
            ' to the start for the loop. For example, a Maximum of 100 with 40 rows gives a passo
            ' of 2.5 per row. On an empty result passo stays 0 and the loop never runs.
            rrcd0.MoveLast()
            passo = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            ProgressBar1Value = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = ProgressBar1Value
        End If

        ' Checking State first stops the loop when the Open failed and Resume Next carried on,
        ' since reading EOF on a closed recordset would raise another error.
        Do While rrcd0.State = ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF

            sSql = "select * from "
            sSql = sSql & vbCrLf & " stati"
            sSql = sSql & vbCrLf & " where "
            ' The description goes through Controlla_Likestringa before being quoted into the LIKE
            ' pattern.
            sSql = sSql & vbCrLf & " DescStato like '" & Controlla_Likestringa(rrcd0.Fields("DescStato").Value) & "'"
            rrcd1.Open(sSql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' If no row matches, a new record is added. If rows do match, the fields below
            ' overwrite the first of them.
            If rrcd1.EOF Then
                rrcd1.AddNew()
            End If
            rrcd1.Fields("DescStato").Value = rrcd0.Fields("DescStato").Value
            rrcd1.Fields("IdNazionaleStato").Value = rrcd0.Fields("IdNazionaleStato").Value
            ' The dates, IsoValuta and Area are copied only when not null, so a null in the source
            ' never overwrites a value already in the target.
            If Not IsDBNull(rrcd0.Fields("DataIstituzioneStato").Value) Then

                rrcd1.Fields("DataIstituzioneStato").Value = rrcd0.Fields("DataIstituzioneStato").Value
            End If
            If Not IsDBNull(rrcd0.Fields("DataSoppressioneStato").Value) Then
                rrcd1.Fields("DataSoppressioneStato").Value = rrcd0.Fields("DataSoppressioneStato").Value
            End If
            rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
            rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
            If Not IsDBNull(rrcd0.Fields("IsoValuta").Value) Then
                rrcd1.Fields("IsoValuta").Value = rrcd0.Fields("IsoValuta").Value
            End If
            If Not IsDBNull(rrcd0.Fields("Area").Value) Then
                rrcd1.Fields("Area").Value = rrcd0.Fields("Area").Value
            End If
            rrcd1.Update()
            ' If the record is still in edit mode after Update, CancelUpdate drops the pending
            ' edit, because ADO raises an error on Close while an edit is in progress.
            If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()

            ' Resets the bar to 0 before the next step would pass Maximum, so the assigned Value
            ' stays within the bar's range even when rounding of passo overshoots.
            If ProgressBar1Value + passo > ImportaParziale.ProgressBar1.Maximum Then
                ProgressBar1Value = 0
            End If
            ProgressBar1Value = ProgressBar1Value + passo
            ImportaParziale.ProgressBar1.Value = ProgressBar1Value


            rrcd0.MoveNext()
        Loop
        rrcd0.Close()


        CnS.Close()

' Both the normal path and the early exit reach this log call with the table-specific message.
ExitSub:

        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Stati", "")
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
        ' Resume Next continues with the statement after the one that failed, so one error is
        ' shown and the rest of the routine still runs.
        Resume Next
    End Sub


    ''' <summary>
    ''' Only the set-based insert is done here, with no row pass and no synchro log. IDTipoConto is
    ''' copied explicitly, so the target keeps the source ids.
    ''' </summary>
    Public Sub Import_tipi_di_conto(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo ErrorHandler


        Err.Clear()

        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[tipi_di_conto] ("

        sSql = sSql & vbCrLf & "IDTipoConto"
        sSql = sSql & vbCrLf & " ,TipoConto"
        sSql = sSql & vbCrLf & " ,BudgetItem"
        sSql = sSql & vbCrLf & " ,IdFinanziatore"
        sSql = sSql & vbCrLf & " ,Category"
        sSql = sSql & vbCrLf & " ,Number"
        sSql = sSql & vbCrLf & " ,IdMastro"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"


        sSql = sSql & vbCrLf & " )"

        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "IDTipoConto"
        sSql = sSql & vbCrLf & " ,TipoConto"
        sSql = sSql & vbCrLf & " ,BudgetItem"
        sSql = sSql & vbCrLf & " ,IdFinanziatore"
        sSql = sSql & vbCrLf & " ,Category"
        sSql = sSql & vbCrLf & " ,Number"
        sSql = sSql & vbCrLf & " ,IdMastro"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"


        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[tipi_di_conto]"

        sSql = sSql & vbCrLf & " where "
        If Id_SedeGlobale = 1 Then
            sSql = sSql & vbCrLf & " idsedelocale > 1 "
            sSql = sSql & vbCrLf & " and "
        End If
        If Is_Coordinamento And Id_SedeGlobale <> Id_sede Then
            sSql = sSql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            sSql = sSql & vbCrLf & " and "
        End If

        ' Rows are keyed by IDTipoConto, so an id already in the target is not inserted again.
        sSql = sSql & vbCrLf & " NOT Exists ( select IDTipoConto  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[tipi_di_conto]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IDTipoConto = [" & DbSource & "].[dbo].[tipi_di_conto].IDTipoConto"

        sSql = sSql & vbCrLf & ")"


        '-------------------------------------------------
        CreaEseguiSpImport(sSql)


        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
        Resume Next
    End Sub


    ''' <summary>
    ''' Inserts missing administrative info types by ComodoAutoNumberSede, then, when errorImp is
    ''' True after the insert, upserts each row matched by Descrizione.
    ''' </summary>
    Public Sub Import_tipo_infoamministrative(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo ErrorHandler

        Dim ProgressBar1Value As Double, passo As Double
        Err.Clear()

        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[tipo_infoamministrative] ("

        sSql = sSql & vbCrLf & "Descrizione"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"


        sSql = sSql & vbCrLf & " )"

        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "Descrizione"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"

        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[tipo_infoamministrative]"

        sSql = sSql & vbCrLf & " where "
        If Id_SedeGlobale = 1 Then
            sSql = sSql & vbCrLf & " idsedelocale > 1 "
            sSql = sSql & vbCrLf & " and "
        End If
        If Is_Coordinamento And Id_SedeGlobale <> Id_sede Then
            sSql = sSql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            sSql = sSql & vbCrLf & " and "
        End If

        ' The set-based step keys on ComodoAutoNumberSede, while the row pass below matches on
        ' Descrizione.
        sSql = sSql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[tipo_infoamministrative]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " ComodoAutoNumberSede = [" & DbSource & "].[dbo].[tipo_infoamministrative].ComodoAutoNumberSede"

        sSql = sSql & vbCrLf & ")"


        '-------------------------------------------------
        CreaEseguiSpImport(sSql)
        ' The row pass runs only when errorImp is True after CreaEseguiSpImport; otherwise control
        ' jumps straight to the log call.
        If errorImp = False Then
            GoTo ExitSub
        End If

        CnS.Open(StringaSynchro)

        sSql = "select * from tipo_infoamministrative"
        If Id_SedeGlobale = 1 Then
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " idsedelocale > 1 "
        End If
        If Is_Coordinamento And Id_SedeGlobale <> Id_sede Then
            ' The base query has no WHERE of its own, so the connector depends on whether the
            ' central-site filter already opened it. With Id_SedeGlobale = 3, this appends " where
            ' idsedelocale > 1 and not idsedelocale = 3".
            sSql = sSql & vbCrLf & If(Id_SedeGlobale = 1, " and", " where") & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
        End If

        rrcd0.Open(sSql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            ImportaParziale.Comunica.Text = "tipo_infoamministrative"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            rrcd0.MoveLast()
            passo = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            ProgressBar1Value = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = ProgressBar1Value
        End If

        Do While rrcd0.State = ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF


            sSql = "select * from "
            sSql = sSql & vbCrLf & " tipo_infoamministrative"
            sSql = sSql & vbCrLf & " where "
            ' The row is found by a LIKE on the description after Controlla_Likestringa, so a
            ' matched description updates the existing row instead of adding one.
            sSql = sSql & vbCrLf & " Descrizione like '" & Controlla_Likestringa(rrcd0.Fields("descrizione").Value) & "'"
            rrcd1.Open(sSql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd1.EOF Then
                rrcd1.AddNew()
            End If
            rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value
            rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
            rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value

            rrcd1.Update()
            If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
            If ProgressBar1Value + passo > ImportaParziale.ProgressBar1.Maximum Then
                ProgressBar1Value = 0
            End If
            ProgressBar1Value = ProgressBar1Value + passo
            ImportaParziale.ProgressBar1.Value = ProgressBar1Value

            rrcd0.MoveNext()
        Loop
        rrcd0.Close()

        CnS.Close()

ExitSub:

        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Tipi Info Amministrative", "")
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
        Resume Next
    End Sub


    ''' <summary>
    ''' Rebuilds the tipocontributo table on cn, copies the contribution types from the source, and
    ''' then, when errorImp is True, upserts each row by IdTipoContributo.
    ''' </summary>
    Public Sub Import_tipocontributo(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo ErrorHandler

        Dim ProgressBar1Value As Double, passo As Double
        Err.Clear()

        ' If the drop fails, for example because the table is absent, the handler shows the error
        ' and Resume Next goes on to the CREATE.
        sql = "DROP TABLE TipoContributo"
        cn.Execute(sql)

        sql = "CREATE TABLE tipocontributo("

        sql = sql & vbCrLf & " [IdTipoContributo] [int]  NOT NULL,"
        sql = sql & vbCrLf & " [TipoContributo] [nvarchar](20) NULL,"
        sql = sql & vbCrLf & " [ComodoAutoNumber] [int] NULL,"
        sql = sql & vbCrLf & " [ComodoAutoNumberSede] [int] NULL,"
        sql = sql & vbCrLf & " [idSedeLocale] [int] NULL"

        sql = sql & vbCrLf & "  ) ON [PRIMARY]"

        cn.Execute(sql)

        sSql = ""
        ' NOT EXISTS on IdTipoContributo still guards the insert, and explicit ids are copied into
        ' the non-null IdTipoContributo column.
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[tipocontributo] ("

        sSql = sSql & vbCrLf & "IdTipoContributo"
        sSql = sSql & vbCrLf & " ,TipoContributo"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"


        sSql = sSql & vbCrLf & " )"

        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "IdTipoContributo"
        sSql = sSql & vbCrLf & " ,TipoContributo"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"


        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[tipocontributo]"

        sSql = sSql & vbCrLf & " where "
        If Id_SedeGlobale = 1 Then
            sSql = sSql & vbCrLf & " idsedelocale > 1 "
            sSql = sSql & vbCrLf & " and "
        End If
        If Is_Coordinamento And Id_SedeGlobale <> Id_sede Then
            sSql = sSql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            sSql = sSql & vbCrLf & " and "
        End If

        sSql = sSql & vbCrLf & " NOT Exists ( select IdTipoContributo  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[tipocontributo]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IdTipoContributo = [" & DbSource & "].[dbo].[tipocontributo].IdTipoContributo"

        sSql = sSql & vbCrLf & ")"


        '-------------------------------------------------
        CreaEseguiSpImport(sSql)
        ' As in the other routines, the row-by-row refresh depends on errorImp being True after
        ' the insert.
        If errorImp = False Then
            GoTo ExitSub
        End If

        CnS.Open(StringaSynchro)

        sSql = "select * from tipocontributo"
        If Id_SedeGlobale = 1 Then
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " idsedelocale > 1 "
        End If
        If Is_Coordinamento And Id_SedeGlobale <> Id_sede Then
            sSql = sSql & vbCrLf & If(Id_SedeGlobale = 1, " and", " where") & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
        End If

        rrcd0.Open(sSql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            ImportaParziale.Comunica.Text = "tipocontributo"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            rrcd0.MoveLast()
            passo = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            ProgressBar1Value = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = ProgressBar1Value
        End If


        Do While rrcd0.State = ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF

            sSql = "select * from "
            sSql = sSql & vbCrLf & " tipocontributo"
            sSql = sSql & vbCrLf & " where "
            ' The match is by numeric equality on IdTipoContributo, so the value is concatenated
            ' without quotes.
            sSql = sSql & vbCrLf & " IdTipoContributo = " & rrcd0.Fields("IdTipoContributo").Value
            rrcd1.Open(sSql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd1.EOF Then
                rrcd1.AddNew()
            End If
            rrcd1.Fields("IdTipoContributo").Value = rrcd0.Fields("IdTipoContributo").Value
            rrcd1.Fields("tipocontributo").Value = rrcd0.Fields("tipocontributo").Value
            rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
            rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value

            rrcd1.Update()
            If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
            If ProgressBar1Value + passo > ImportaParziale.ProgressBar1.Maximum Then
                ProgressBar1Value = 0
            End If
            ProgressBar1Value = ProgressBar1Value + passo
            ImportaParziale.ProgressBar1.Value = ProgressBar1Value

            rrcd0.MoveNext()
        Loop
        rrcd0.Close()

        CnS.Close()


ExitSub:
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Tipi Contributi", "")
        Exit Sub
ErrorHandler:
        MsgBox(Err.Description)
        Resume Next
    End Sub


End Module
