' Copies reference tables from a source database into a target database on the same SQL Server
' instance by composing T-SQL in sSql and passing the finished text to CreaEseguiSpImport. The
' three Update_ routines overwrite chosen columns of target rows that have a matching source row,
' pairing rows through the filter text from StringaFiltro1Synchro. They do nothing when
' Id_SedeGlobale is 1, or when Is_Coordinamento is set and Id_SedeGlobale differs from Id_sede.
' The Import_ routines append source rows whose key is absent from the target and leave existing
' target rows unchanged. Each routine starts sSql from scratch, so one call's text never carries
' into the next.
Partial Module ImportaInHq1

    ''' <summary>
    ''' Rewrites four columns of each TabellaContiUtiliContributi row in DbOut that DbSource also
    ''' holds with the values from the matching DbSource row. Rows are not added or removed.
    ''' </summary>
    Public Sub Update_TabellaContiUtiliContributi(ByRef DbOut As String,
                                       ByRef DbSource As String, Optional ByRef C_Sede As Double = 0)

        ' This routine checks Id_SedeGlobale = 1 before touching the status label, so in that case
        ' the label keeps its previous text. The two routines after it set the label first and
        ' only then apply the same test.
        If Id_SedeGlobale = 1 Then Exit Sub
        ' Refresh forces the form to repaint immediately, so the table name is visible while the
        ' single batch below runs on the UI thread.
        ImportaParziale.Comunica.Text = "TabellaContiUtiliContributi"
        ImportaParziale.Refresh()

        ' Any error raised from here on shows its description, and Resume Next then continues at
        ' the statement after the one that failed. A failure while building the text therefore
        ' does not stop the build. A failure inside CreaEseguiSpImport resumes at Exit Sub.
        On Error GoTo L0
        Err.Clear()
        ' sSql is not declared in these routines. Clearing it here keeps text left by an earlier
        ' routine out of this batch, because everything below appends with &=.
        sSql = ""

        ' Worked case: with Id_SedeGlobale = 3, Is_Coordinamento True and Id_sede = 3, the test is
        ' False and the update runs. With Id_sede = 5, the second clause is True and the routine
        ' exits with nothing sent. With Is_Coordinamento False, only Id_SedeGlobale = 1 stops it.
        If Id_SedeGlobale = 1 Or (Is_Coordinamento And Id_SedeGlobale <> Id_sede) Then Exit Sub

        ' Each UPDATE touches only the DbOut rows whose ID DbSource also holds, so a row of DbOut's
        ' own keeps its values. Which source row each target row reads is decided by the filter text
        ' from StringaFiltro1Synchro. If it finds more than one, SQL Server raises an error.
        sSql &= vbCrLf & "Update [" & DbOut & "].[dbo].[TabellaContiUtiliContributi] SET "
        ' The WHERE EXISTS below repeats the subquery's filter text exactly. As a result, every
        ' row the UPDATE reaches has at least one source row, and the scalar subquery never sets
        ' IDConto to NULL just because no match was found.
        sSql &= vbCrLf & "IDConto = (Select IDConto FROM "
        sSql &= vbCrLf & " [" & DbSource & "].[dbo].[TabellaContiUtiliContributi] " &
         " where " & StringaFiltro1Synchro(DbOut, DbSource, "TabellaContiUtiliContributi", "TabellaContiUtiliContributi", "ID")
        sSql &= vbCrLf & ")"
        sSql &= vbCrLf & " where exists (Select ID FROM [" & DbSource & "].[dbo].[TabellaContiUtiliContributi] where " & StringaFiltro1Synchro(DbOut, DbSource, "TabellaContiUtiliContributi", "TabellaContiUtiliContributi", "ID") & ")"

        sSql &= vbCrLf & "Update [" & DbOut & "].[dbo].[TabellaContiUtiliContributi] SET "
        sSql &= vbCrLf & "IdProgetto = (Select IdProgetto FROM "
        sSql &= vbCrLf & " [" & DbSource & "].[dbo].[TabellaContiUtiliContributi] " &
         " where " & StringaFiltro1Synchro(DbOut, DbSource, "TabellaContiUtiliContributi", "TabellaContiUtiliContributi", "ID")
        sSql &= vbCrLf & ")"
        sSql &= vbCrLf & " where exists (Select ID FROM [" & DbSource & "].[dbo].[TabellaContiUtiliContributi] where " & StringaFiltro1Synchro(DbOut, DbSource, "TabellaContiUtiliContributi", "TabellaContiUtiliContributi", "ID") & ")"

        sSql &= vbCrLf & "Update [" & DbOut & "].[dbo].[TabellaContiUtiliContributi] SET "
        sSql &= vbCrLf & "Description = (Select Description FROM "
        sSql &= vbCrLf & " [" & DbSource & "].[dbo].[TabellaContiUtiliContributi] " &
         " where " & StringaFiltro1Synchro(DbOut, DbSource, "TabellaContiUtiliContributi", "TabellaContiUtiliContributi", "ID")
        sSql &= vbCrLf & ")"
        sSql &= vbCrLf & " where exists (Select ID FROM [" & DbSource & "].[dbo].[TabellaContiUtiliContributi] where " & StringaFiltro1Synchro(DbOut, DbSource, "TabellaContiUtiliContributi", "TabellaContiUtiliContributi", "ID") & ")"

        ' The four statements are separated only by line breaks, which T-SQL accepts inside one
        ' batch. Each one reads only the source table, so their order does not change the result.
        ' To add a column, add a fourth-line block of the same shape with the column name in both
        ' the SET and the inner SELECT.
        sSql &= vbCrLf & "Update [" & DbOut & "].[dbo].[TabellaContiUtiliContributi] SET "
        sSql &= vbCrLf & "IDConto1 = (Select IDConto1 FROM "
        sSql &= vbCrLf & " [" & DbSource & "].[dbo].[TabellaContiUtiliContributi] " &
         " where " & StringaFiltro1Synchro(DbOut, DbSource, "TabellaContiUtiliContributi", "TabellaContiUtiliContributi", "ID")
        sSql &= vbCrLf & ")"
        sSql &= vbCrLf & " where exists (Select ID FROM [" & DbSource & "].[dbo].[TabellaContiUtiliContributi] where " & StringaFiltro1Synchro(DbOut, DbSource, "TabellaContiUtiliContributi", "TabellaContiUtiliContributi", "ID") & ")"

        ' The whole multi-statement text goes to CreaEseguiSpImport in one call. Nothing is sent
        ' if the guard above exited.
        CreaEseguiSpImport(sSql)
        Exit Sub
L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Same shape as Update_TabellaContiUtiliContributi: IDConto, IdProgetto, Description and
    ''' IDConto1 in TabellaContiUtiliTransfersHq are overwritten from DbSource rows that the ID
    ''' filter pairs with them. Target rows without a match keep their values, and no rows are added
    ''' or removed.
    ''' </summary>
    Public Sub Update_TabellaContiUtiliTransfersHq(ByRef DbOut As String,
                                       ByRef DbSource As String, Optional ByRef C_Sede As Double = 0)

        ' The label is updated before the guard, so it shows this table name even when the guard
        ' then exits without sending anything.
        ImportaParziale.Comunica.Text = "TabellaContiUtiliTransfersHq"
        ImportaParziale.Refresh()

        On Error GoTo L0
        Err.Clear()
        sSql = ""

        ' Same exit rule as the other Update routines. It runs after sSql is cleared, so an early
        ' exit leaves sSql empty.
        If Id_SedeGlobale = 1 Or (Is_Coordinamento And Id_SedeGlobale <> Id_sede) Then Exit Sub

        ' The column name appears twice in each block, once after SET and once in the inner
        ' SELECT. The two must stay identical, or a different source column is copied into this
        ' one.
        sSql &= vbCrLf & "Update [" & DbOut & "].[dbo].[TabellaContiUtiliTransfersHq] SET "
        sSql &= vbCrLf & "IDConto = (Select IDConto FROM "
        sSql &= vbCrLf & " [" & DbSource & "].[dbo].[TabellaContiUtiliTransfersHq] " &
         " where " & StringaFiltro1Synchro(DbOut, DbSource, "TabellaContiUtiliTransfersHq", "TabellaContiUtiliTransfersHq", "ID")
        sSql &= vbCrLf & ")"
        sSql &= vbCrLf & " where exists (Select ID FROM [" & DbSource & "].[dbo].[TabellaContiUtiliTransfersHq] where " & StringaFiltro1Synchro(DbOut, DbSource, "TabellaContiUtiliTransfersHq", "TabellaContiUtiliTransfersHq", "ID") & ")"

        sSql &= vbCrLf & "Update [" & DbOut & "].[dbo].[TabellaContiUtiliTransfersHq] SET "
        sSql &= vbCrLf & "IdProgetto = (Select IdProgetto FROM "
        sSql &= vbCrLf & " [" & DbSource & "].[dbo].[TabellaContiUtiliTransfersHq] " &
         " where " & StringaFiltro1Synchro(DbOut, DbSource, "TabellaContiUtiliTransfersHq", "TabellaContiUtiliTransfersHq", "ID")
        sSql &= vbCrLf & ")"
        sSql &= vbCrLf & " where exists (Select ID FROM [" & DbSource & "].[dbo].[TabellaContiUtiliTransfersHq] where " & StringaFiltro1Synchro(DbOut, DbSource, "TabellaContiUtiliTransfersHq", "TabellaContiUtiliTransfersHq", "ID") & ")"

        sSql &= vbCrLf & "Update [" & DbOut & "].[dbo].[TabellaContiUtiliTransfersHq] SET "
        sSql &= vbCrLf & "Description = (Select Description FROM "
        sSql &= vbCrLf & " [" & DbSource & "].[dbo].[TabellaContiUtiliTransfersHq] " &
         " where " & StringaFiltro1Synchro(DbOut, DbSource, "TabellaContiUtiliTransfersHq", "TabellaContiUtiliTransfersHq", "ID")
        sSql &= vbCrLf & ")"
        sSql &= vbCrLf & " where exists (Select ID FROM [" & DbSource & "].[dbo].[TabellaContiUtiliTransfersHq] where " & StringaFiltro1Synchro(DbOut, DbSource, "TabellaContiUtiliTransfersHq", "TabellaContiUtiliTransfersHq", "ID") & ")"

        sSql &= vbCrLf & "Update [" & DbOut & "].[dbo].[TabellaContiUtiliTransfersHq] SET "
        sSql &= vbCrLf & "IDConto1 = (Select IDConto1 FROM "
        sSql &= vbCrLf & " [" & DbSource & "].[dbo].[TabellaContiUtiliTransfersHq] " &
         " where " & StringaFiltro1Synchro(DbOut, DbSource, "TabellaContiUtiliTransfersHq", "TabellaContiUtiliTransfersHq", "ID")
        sSql &= vbCrLf & ")"
        sSql &= vbCrLf & " where exists (Select ID FROM [" & DbSource & "].[dbo].[TabellaContiUtiliTransfersHq] where " & StringaFiltro1Synchro(DbOut, DbSource, "TabellaContiUtiliTransfersHq", "TabellaContiUtiliTransfersHq", "ID") & ")"

        ' A failure reported by this call is shown by the L0 handler, and Resume Next lands on
        ' Exit Sub.
        CreaEseguiSpImport(sSql)
        Exit Sub
L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Refreshes Lunghezza and Descrizione of each TabellaUilityConti row DbSource holds, using the
    ''' same filter and guard as the other Update routines.
    ''' </summary>
    Public Sub Update_TabellaUilityConti(ByRef DbOut As String,
                                       ByRef DbSource As String, Optional ByRef C_Sede As Double = 0)

        ' Only two columns are refreshed here, as two separate UPDATE statements in one batch,
        ' both paired through the same ID filter.
        ImportaParziale.Comunica.Text = "TabellaUilityConti"
        ImportaParziale.Refresh()

        On Error GoTo L0
        Err.Clear()
        sSql = ""

        ' If this test exits, the status label already names TabellaUilityConti even though no
        ' statement is sent.
        If Id_SedeGlobale = 1 Or (Is_Coordinamento And Id_SedeGlobale <> Id_sede) Then Exit Sub

        sSql &= vbCrLf & "Update [" & DbOut & "].[dbo].[TabellaUilityConti] SET "
        sSql &= vbCrLf & "Lunghezza = (Select Lunghezza FROM "
        sSql &= vbCrLf & " [" & DbSource & "].[dbo].[TabellaUilityConti] " &
         " where " & StringaFiltro1Synchro(DbOut, DbSource, "TabellaUilityConti", "TabellaUilityConti", "ID")
        sSql &= vbCrLf & ")"
        ' A target ID with no source match fails this EXISTS test and keeps its current Lunghezza.
        sSql &= vbCrLf & " where exists (Select ID FROM [" & DbSource & "].[dbo].[TabellaUilityConti] where " & StringaFiltro1Synchro(DbOut, DbSource, "TabellaUilityConti", "TabellaUilityConti", "ID") & ")"

        sSql &= vbCrLf & "Update [" & DbOut & "].[dbo].[TabellaUilityConti] SET "
        sSql &= vbCrLf & "Descrizione = (Select Descrizione FROM "
        sSql &= vbCrLf & " [" & DbSource & "].[dbo].[TabellaUilityConti] " &
         " where " & StringaFiltro1Synchro(DbOut, DbSource, "TabellaUilityConti", "TabellaUilityConti", "ID")
        sSql &= vbCrLf & ")"
        sSql &= vbCrLf & " where exists (Select ID FROM [" & DbSource & "].[dbo].[TabellaUilityConti] where " & StringaFiltro1Synchro(DbOut, DbSource, "TabellaUilityConti", "TabellaUilityConti", "ID") & ")"

        CreaEseguiSpImport(sSql)
        Exit Sub
L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Appends to BilancioRiclETSConnOneriCee each source row whose IdNum the target lacks. No On
    ''' Error statement runs in this routine, so an error raised while building or sending the text
    ''' goes back to the caller.
    ''' </summary>
    Public Sub Import_BilancioRiclETSConnOneriCee(ByRef DbOut As String, ByRef DbSource As String)
        Err.Clear()
        ' INSERT … SELECT pairs columns by position, not by name. The column list and the select
        ' list below must contain the same 17 names in the same order, and any new column has to
        ' be added to both at matching positions.
        sSql = "INSERT INTO [" & DbOut & "].[dbo].[BilancioRiclETSConnOneriCee] ("
        sSql &= vbCrLf & " IdNum"
        sSql &= vbCrLf & "  ,IdQuadro"
        sSql &= vbCrLf & "  ,IDMacroCee"
        sSql &= vbCrLf & "  ,IdCodiceNew"
        sSql &= vbCrLf & "  ,IdCodice"
        sSql &= vbCrLf & "  ,Ledger"
        sSql &= vbCrLf & "  ,Master"
        sSql &= vbCrLf & "  ,Conto"
        sSql &= vbCrLf & "  ,IdGroup"
        sSql &= vbCrLf & "  ,IdGruppoC"
        sSql &= vbCrLf & "  ,IdGruppoC1"
        sSql &= vbCrLf & "  ,IdGruppoC2"
        sSql &= vbCrLf & "  ,IdGruppoC3"
        sSql &= vbCrLf & "  ,IdNumOrigine"
        sSql &= vbCrLf & "  ,BilancioRiclETSConn"
        sSql &= vbCrLf & "  ,IdNumOneri"
        sSql &= vbCrLf & "  ,BilRendicontoGestionaleConn"
        sSql &= vbCrLf & " )"
        sSql &= vbCrLf & " SELECT "
        sSql &= vbCrLf & " IdNum"
        sSql &= vbCrLf & "  ,IdQuadro"
        sSql &= vbCrLf & "  ,IDMacroCee"
        sSql &= vbCrLf & "  ,IdCodiceNew"
        sSql &= vbCrLf & "  ,IdCodice"
        sSql &= vbCrLf & "  ,Ledger"
        sSql &= vbCrLf & "  ,Master"
        sSql &= vbCrLf & "  ,Conto"
        sSql &= vbCrLf & "  ,IdGroup"
        sSql &= vbCrLf & "  ,IdGruppoC"
        sSql &= vbCrLf & "  ,IdGruppoC1"
        sSql &= vbCrLf & "  ,IdGruppoC2"
        sSql &= vbCrLf & "  ,IdGruppoC3"
        sSql &= vbCrLf & "  ,IdNumOrigine"
        sSql &= vbCrLf & "  ,BilancioRiclETSConn"
        sSql &= vbCrLf & "  ,IdNumOneri"
        sSql &= vbCrLf & "  ,BilRendicontoGestionaleConn"
        sSql &= vbCrLf & " from [" & DbSource & "].[dbo].[BilancioRiclETSConnOneriCee]"
        ' Inside the NOT EXISTS subquery, an unqualified column binds to the nearest FROM, which
        ' is the DbOut table. The source side has to be named in full, because the outer table has
        ' no alias. Worked case: source IdNum values 1, 2 and 3 against target IdNum 2 insert only
        ' rows 1 and 3. A second run inserts nothing.
        sSql &= vbCrLf & " WHERE NOT EXISTS (SELECT idNum "
        sSql &= vbCrLf & " from [" & DbOut & "].[dbo].[BilancioRiclETSConnOneriCee]"
        sSql &= vbCrLf & " WHERE IdNUM = [" & DbSource & "].[dbo].[BilancioRiclETSConnOneriCee].Idnum)"

        CreaEseguiSpImport(sSql)
        Exit Sub
        MsgBox(Err.Description)
SalvaInTxt:
        SalvaInTxtComando(sSql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Appends to BilRendicontoGestionaleConn each source row whose IdEcon the target lacks. On
    ''' error, L0 shows the message and then falls through into SalvaInTxt, which passes the current
    ''' sSql to SalvaInTxtComando before Resume Next continues after the failing statement.
    ''' </summary>
    Public Sub Import_BilRendicontoGestionaleConn(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo L0
        Err.Clear()
        ' 37 columns are copied: IdEcon and NomeConto, then five groups of Par1 to Par5, IdGruppi
        ' and NomeConto, suffixed _1 to _5. The SELECT list repeats them in the same order.
        sSql = "INSERT INTO [" & DbOut & "].[dbo].[BilRendicontoGestionaleConn] ("
        sSql &= vbCrLf & "  IdEcon"
        sSql &= vbCrLf & "  , NomeConto"
        sSql &= vbCrLf & "  , Par1_1"
        sSql &= vbCrLf & "  , Par2_1"
        sSql &= vbCrLf & "  , Par3_1"
        sSql &= vbCrLf & "  , Par4_1"
        sSql &= vbCrLf & "  , Par5_1"
        sSql &= vbCrLf & "  , IdGruppi_1"
        sSql &= vbCrLf & "  , NomeConto_1"
        sSql &= vbCrLf & "  , Par1_2"
        sSql &= vbCrLf & "  , Par2_2"
        sSql &= vbCrLf & "  , Par3_2"
        sSql &= vbCrLf & "  , Par4_2"
        sSql &= vbCrLf & "  , Par5_2"
        sSql &= vbCrLf & "  , IdGruppi_2"
        sSql &= vbCrLf & "  , NomeConto_2"
        sSql &= vbCrLf & "  , Par1_3"
        sSql &= vbCrLf & "  , Par2_3"
        sSql &= vbCrLf & "  , Par3_3"
        sSql &= vbCrLf & "  , Par4_3"
        sSql &= vbCrLf & "  , Par5_3"
        sSql &= vbCrLf & "  , IdGruppi_3"
        sSql &= vbCrLf & "  , NomeConto_3"
        sSql &= vbCrLf & "  , Par1_4"
        sSql &= vbCrLf & "  , Par2_4"
        sSql &= vbCrLf & "  , Par3_4"
        sSql &= vbCrLf & "  , Par4_4"
        sSql &= vbCrLf & "  , Par5_4"
        sSql &= vbCrLf & "  , IdGruppi_4"
        sSql &= vbCrLf & "  , NomeConto_4"
        sSql &= vbCrLf & "  , Par1_5"
        sSql &= vbCrLf & "  , Par2_5"
        sSql &= vbCrLf & "  , Par3_5"
        sSql &= vbCrLf & "  , Par4_5"
        sSql &= vbCrLf & "  , Par5_5"
        sSql &= vbCrLf & "  , IdGruppi_5"
        sSql &= vbCrLf & "  , NomeConto_5"
        sSql &= vbCrLf & " )"
        sSql &= vbCrLf & " SELECT "
        sSql &= vbCrLf & "  IdEcon"
        sSql &= vbCrLf & "  , NomeConto"
        sSql &= vbCrLf & "  , Par1_1"
        sSql &= vbCrLf & "  , Par2_1"
        sSql &= vbCrLf & "  , Par3_1"
        sSql &= vbCrLf & "  , Par4_1"
        sSql &= vbCrLf & "  , Par5_1"
        sSql &= vbCrLf & "  , IdGruppi_1"
        sSql &= vbCrLf & "  , NomeConto_1"
        sSql &= vbCrLf & "  , Par1_2"
        sSql &= vbCrLf & "  , Par2_2"
        sSql &= vbCrLf & "  , Par3_2"
        sSql &= vbCrLf & "  , Par4_2"
        sSql &= vbCrLf & "  , Par5_2"
        sSql &= vbCrLf & "  , IdGruppi_2"
        sSql &= vbCrLf & "  , NomeConto_2"
        sSql &= vbCrLf & "  , Par1_3"
        sSql &= vbCrLf & "  , Par2_3"
        sSql &= vbCrLf & "  , Par3_3"
        sSql &= vbCrLf & "  , Par4_3"
        sSql &= vbCrLf & "  , Par5_3"
        sSql &= vbCrLf & "  , IdGruppi_3"
        sSql &= vbCrLf & "  , NomeConto_3"
        sSql &= vbCrLf & "  , Par1_4"
        sSql &= vbCrLf & "  , Par2_4"
        sSql &= vbCrLf & "  , Par3_4"
        sSql &= vbCrLf & "  , Par4_4"
        sSql &= vbCrLf & "  , Par5_4"
        sSql &= vbCrLf & "  , IdGruppi_4"
        sSql &= vbCrLf & "  , NomeConto_4"
        sSql &= vbCrLf & "  , Par1_5"
        sSql &= vbCrLf & "  , Par2_5"
        sSql &= vbCrLf & "  , Par3_5"
        sSql &= vbCrLf & "  , Par4_5"
        sSql &= vbCrLf & "  , Par5_5"
        sSql &= vbCrLf & "  , IdGruppi_5"
        sSql &= vbCrLf & "  , NomeConto_5"
        sSql &= vbCrLf & " from [" & DbSource & "].[dbo].[BilRendicontoGestionaleConn]"
        ' The existence test compares IdEcon only. A target row with the same IdEcon but different
        ' contents blocks the insert and keeps its own values.
        sSql &= vbCrLf & " WHERE NOT EXISTS (SELECT IdEcon "
        sSql &= vbCrLf & " from [" & DbOut & "].[dbo].[BilRendicontoGestionaleConn]"
        sSql &= vbCrLf & " WHERE IdEcon = [" & DbSource & "].[dbo].[BilRendicontoGestionaleConn].IdEcon)"

        CreaEseguiSpImport(sSql)
        Exit Sub
L0:
        MsgBox(Err.Description)
SalvaInTxt:
        SalvaInTxtComando(sSql)
        Resume Next
    End Sub
    ''' <summary>
    ''' Appends BilancioRiclETSConn rows by ID. IdEcon is copied as a plain column and is not part
    ''' of the existence test here.
    ''' </summary>
    Public Sub Import_BilancioRiclETSConn(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo L0
        Err.Clear()
        sSql = "INSERT INTO [" & DbOut & "].[dbo].[BilancioRiclETSConn] ("
        sSql &= vbCrLf & "  Id "
        sSql &= vbCrLf & "  , IdModello "
        sSql &= vbCrLf & "  , IdQuadro "
        sSql &= vbCrLf & "  , IdArea "
        sSql &= vbCrLf & "  , Par1 "
        sSql &= vbCrLf & "  , Par2 "
        sSql &= vbCrLf & "  , Par3 "
        sSql &= vbCrLf & "  , Par4 "
        sSql &= vbCrLf & "  , Par5 "
        sSql &= vbCrLf & "  , IdGruppi "
        sSql &= vbCrLf & "  , Mastro "
        sSql &= vbCrLf & "  , Conto "
        sSql &= vbCrLf & "  , Sottoconto "
        sSql &= vbCrLf & "  , NomeConto "
        sSql &= vbCrLf & "  , IdEcon "
        sSql &= vbCrLf & " )"
        sSql &= vbCrLf & " SELECT "
        sSql &= vbCrLf & "  Id "
        sSql &= vbCrLf & "  , IdModello "
        sSql &= vbCrLf & "  , IdQuadro "
        sSql &= vbCrLf & "  , IdArea "
        sSql &= vbCrLf & "  , Par1 "
        sSql &= vbCrLf & "  , Par2 "
        sSql &= vbCrLf & "  , Par3 "
        sSql &= vbCrLf & "  , Par4 "
        sSql &= vbCrLf & "  , Par5 "
        sSql &= vbCrLf & "  , IdGruppi "
        sSql &= vbCrLf & "  , Mastro "
        sSql &= vbCrLf & "  , Conto "
        sSql &= vbCrLf & "  , Sottoconto "
        sSql &= vbCrLf & "  , NomeConto "
        sSql &= vbCrLf & "  , IdEcon "
        sSql &= vbCrLf & " from [" & DbSource & "].[dbo].[BilancioRiclETSConn]"
        ' NOT EXISTS is evaluated against the target as it stood when the statement began. Two
        ' source rows that share an ID both pass the test and are both inserted, unless a
        ' constraint on the target rejects the statement.
        sSql &= vbCrLf & " WHERE NOT EXISTS (SELECT ID "
        sSql &= vbCrLf & " from [" & DbOut & "].[dbo].[BilancioRiclETSConn]"
        sSql &= vbCrLf & " WHERE ID = [" & DbSource & "].[dbo].[BilancioRiclETSConn].ID)"

        CreaEseguiSpImport(sSql)
        Exit Sub
L0:
        MsgBox(Err.Description)
SalvaInTxt:
        SalvaInTxtComando(sSql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Appends BilancioQuadriETS_CashFlow rows whose ID is not yet in DbOut. Existing rows with
    ''' that ID are not updated.
    ''' </summary>
    Public Sub Import_BilancioQuadriETS_CashFlow(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo L0
        Err.Clear()
        sSql = "INSERT INTO [" & DbOut & "].[dbo].[BilancioQuadriETS_CashFlow] ("
        sSql &= vbCrLf & "  Id "
        sSql &= vbCrLf & "  , IdTipo "
        sSql &= vbCrLf & "  , DescrModello "
        sSql &= vbCrLf & "  , IdOrdine "
        sSql &= vbCrLf & "  , Quadro "
        sSql &= vbCrLf & "  , Modello "
        sSql &= vbCrLf & " )"
        sSql &= vbCrLf & " SELECT "
        sSql &= vbCrLf & "  Id "
        sSql &= vbCrLf & "  , IdTipo "
        sSql &= vbCrLf & "  , DescrModello "
        sSql &= vbCrLf & "  , IdOrdine "
        sSql &= vbCrLf & "  , Quadro "
        sSql &= vbCrLf & "  , Modello "
        sSql &= vbCrLf & " from [" & DbSource & "].[dbo].[BilancioQuadriETS_CashFlow]"
        sSql &= vbCrLf & " WHERE NOT EXISTS (SELECT ID "
        sSql &= vbCrLf & " from [" & DbOut & "].[dbo].[BilancioQuadriETS_CashFlow]"
        sSql &= vbCrLf & " WHERE ID = [" & DbSource & "].[dbo].[BilancioQuadriETS_CashFlow].ID)"

        ' Same error path as the other Import routines: a message first, then the command text
        ' goes to SalvaInTxtComando.
        CreaEseguiSpImport(sSql)
        Exit Sub
L0:
        MsgBox(Err.Description)
SalvaInTxt:
        SalvaInTxtComando(sSql)
        Resume Next
    End Sub
    ''' <summary>
    ''' Appends BilancioQuadriETS rows by ID. The eight columns, IdQuadroCEE and IdArea included,
    ''' are copied exactly as they are in DbSource.
    ''' </summary>
    Public Sub Import_BilancioQuadriETS(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo L0
        Err.Clear()
        sSql = "INSERT INTO [" & DbOut & "].[dbo].[BilancioQuadriETS] ("
        sSql &= vbCrLf & "  Id "
        sSql &= vbCrLf & "  , IdModello "
        sSql &= vbCrLf & "  , DescrModello "
        sSql &= vbCrLf & "  , IdQuadro "
        sSql &= vbCrLf & "  , Quadro "
        sSql &= vbCrLf & "  , Modello "
        sSql &= vbCrLf & "  , IdQuadroCEE "
        sSql &= vbCrLf & "  , IdArea "
        sSql &= vbCrLf & " )"
        sSql &= vbCrLf & " SELECT "
        sSql &= vbCrLf & "  Id "
        sSql &= vbCrLf & "  , IdModello "
        sSql &= vbCrLf & "  , DescrModello "
        sSql &= vbCrLf & "  , IdQuadro "
        sSql &= vbCrLf & "  , Quadro "
        sSql &= vbCrLf & "  , Modello "
        sSql &= vbCrLf & "  , IdQuadroCEE "
        sSql &= vbCrLf & "  , IdArea "
        sSql &= vbCrLf & " from [" & DbSource & "].[dbo].[BilancioQuadriETS]"
        sSql &= vbCrLf & " WHERE NOT EXISTS (SELECT ID "
        sSql &= vbCrLf & " from [" & DbOut & "].[dbo].[BilancioQuadriETS]"
        sSql &= vbCrLf & " WHERE ID = [" & DbSource & "].[dbo].[BilancioQuadriETS].ID)"

        CreaEseguiSpImport(sSql)
        Exit Sub
L0:
        MsgBox(Err.Description)
SalvaInTxt:
        SalvaInTxtComando(sSql)
        Resume Next
    End Sub

    ''' <summary>
    ''' The existence key here is IdTipo, not IdArea. A source row whose IdTipo is already in the
    ''' target is skipped even if its IdArea is new.
    ''' </summary>
    Public Sub Import_BilancioAreeAttETS(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo L0
        Err.Clear()
        sSql = "INSERT INTO [" & DbOut & "].[dbo].[BilancioAreeAttETS] ("
        sSql &= vbCrLf & "  IdTipo "
        sSql &= vbCrLf & "  , DescrArea "
        sSql &= vbCrLf & "  , IdArea "
        sSql &= vbCrLf & "  , Capitolo "
        sSql &= vbCrLf & "  , IdAreaAdO "
        sSql &= vbCrLf & " )"
        sSql &= vbCrLf & " SELECT "
        sSql &= vbCrLf & "  IdTipo "
        sSql &= vbCrLf & "  , DescrArea "
        sSql &= vbCrLf & "  , IdArea "
        sSql &= vbCrLf & "  , Capitolo "
        sSql &= vbCrLf & "  , IdAreaAdO "
        sSql &= vbCrLf & " from [" & DbSource & "].[dbo].[BilancioAreeAttETS]"
        sSql &= vbCrLf & " WHERE NOT EXISTS (SELECT IdTipo "
        sSql &= vbCrLf & " from [" & DbOut & "].[dbo].[BilancioAreeAttETS]"
        sSql &= vbCrLf & " WHERE IdTipo = [" & DbSource & "].[dbo].[BilancioAreeAttETS].IdTipo)"

        CreaEseguiSpImport(sSql)
        Exit Sub
L0:
        MsgBox(Err.Description)
SalvaInTxt:
        SalvaInTxtComando(sSql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Copies only IdTipo and Descrizione, keyed on IdTipo. A changed Descrizione for an existing
    ''' IdTipo does not reach the target.
    ''' </summary>
    Public Sub Import_BilancioRelazioneDiMissione(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo L0
        Err.Clear()
        sSql = "INSERT INTO [" & DbOut & "].[dbo].[BilancioRelazioneDiMissione] ("
        sSql &= vbCrLf & "  IdTipo "
        sSql &= vbCrLf & "  , Descrizione "
        sSql &= vbCrLf & " )"
        sSql &= vbCrLf & " SELECT "
        sSql &= vbCrLf & "  IdTipo "
        sSql &= vbCrLf & "  , Descrizione "
        sSql &= vbCrLf & " from [" & DbSource & "].[dbo].[BilancioRelazioneDiMissione]"
        sSql &= vbCrLf & " WHERE NOT EXISTS (SELECT IdTipo "
        sSql &= vbCrLf & " from [" & DbOut & "].[dbo].[BilancioRelazioneDiMissione]"
        sSql &= vbCrLf & " WHERE IdTipo = [" & DbSource & "].[dbo].[BilancioRelazioneDiMissione].IdTipo)"

        CreaEseguiSpImport(sSql)
        Exit Sub
L0:
        MsgBox(Err.Description)
SalvaInTxt:
        SalvaInTxtComando(sSql)
        Resume Next
    End Sub

    ''' <summary>
    ''' Appends BilancioRiclETS rows by ID, with the same column layout as BilancioRiclETSConn
    ''' except that the last column is IdEtsConn instead of IdEcon.
    ''' </summary>
    Public Sub Import_BilancioRiclETS(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo L0
        Err.Clear()
        sSql = "INSERT INTO [" & DbOut & "].[dbo].[BilancioRiclETS] ("
        sSql &= vbCrLf & "  Id "
        sSql &= vbCrLf & "       , IdModello "
        sSql &= vbCrLf & "       , IdQuadro "
        sSql &= vbCrLf & "       , IdArea "
        sSql &= vbCrLf & "       , Par1 "
        sSql &= vbCrLf & "       , Par2 "
        sSql &= vbCrLf & "       , Par3 "
        sSql &= vbCrLf & "       , Par4 "
        sSql &= vbCrLf & "       , Par5 "
        sSql &= vbCrLf & "       , IdGruppi "
        sSql &= vbCrLf & "       , Mastro "
        sSql &= vbCrLf & "       , Conto "
        sSql &= vbCrLf & "       , Sottoconto "
        sSql &= vbCrLf & "       , NomeConto "
        sSql &= vbCrLf & "       , IdEtsConn "
        sSql &= vbCrLf & " )"
        sSql &= vbCrLf & " SELECT "
        sSql &= vbCrLf & "  Id "
        sSql &= vbCrLf & "       , IdModello "
        sSql &= vbCrLf & "       , IdQuadro "
        sSql &= vbCrLf & "       , IdArea "
        sSql &= vbCrLf & "       , Par1 "
        sSql &= vbCrLf & "       , Par2 "
        sSql &= vbCrLf & "       , Par3 "
        sSql &= vbCrLf & "       , Par4 "
        sSql &= vbCrLf & "       , Par5 "
        sSql &= vbCrLf & "       , IdGruppi "
        sSql &= vbCrLf & "       , Mastro "
        sSql &= vbCrLf & "       , Conto "
        sSql &= vbCrLf & "       , Sottoconto "
        sSql &= vbCrLf & "       , NomeConto "
        sSql &= vbCrLf & "       , IdEtsConn "
        sSql &= vbCrLf & " from [" & DbSource & "].[dbo].[BilancioRiclETS]"
        ' Target rows whose ID already exists keep every column unchanged, so this routine can be
        ' rerun and only rows added to the source since the last run are inserted.
        sSql &= vbCrLf & " WHERE NOT EXISTS (SELECT ID "
        sSql &= vbCrLf & " from [" & DbOut & "].[dbo].[BilancioRiclETS]"
        sSql &= vbCrLf & " WHERE ID = [" & DbSource & "].[dbo].[BilancioRiclETS].ID)"

        CreaEseguiSpImport(sSql)
        Exit Sub
L0:
        MsgBox(Err.Description)
SalvaInTxt:
        SalvaInTxtComando(sSql)
        Resume Next
    End Sub

End Module
