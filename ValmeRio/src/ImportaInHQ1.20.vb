' Copies asset-offer, purchase-limit, asset-type and municipality rows from a source database into
' a target database, with one public routine per table. Each routine builds an INSERT ... SELECT
' with a NOT EXISTS guard in the shared sSql string and passes it to CreaEseguiSpImport, so rows
' whose key is already in the target are skipped. The three asset routines can then reread their
' table through CnS, opened from StringaSynchro. They write each row through cn using the shared
' recordsets rrcd0 and rrcd1, and advance the ImportaParziale progress bar as they go. Because
' rrcd0, rrcd1 and CnS are opened and closed inside each routine, they have to be closed on entry,
' and every routine ends by calling AggiornaSynchro with a description of the import.
Partial Module ImportaInHq1

    ''' <summary>
    ''' Imports the offers of one site, C_Sede, in two stages. First a set-based insert adds the
    ''' missing rows. Then, only when errorImp is True afterwards, a row-by-row copy inserts or
    ''' overwrites each of that site's rows.
    ''' </summary>
    Public Sub Import_CespitiOfferte(ByRef DbOut As String, ByRef DbSource As String, ByRef C_Sede As Double)
        Dim StepProgresso As Double
        Dim ValoreBarra As Double
        ' Any runtime error jumps to errori, which shows the message and resumes at the statement
        ' after the one that failed, so the routine carries on instead of stopping.
        On Error GoTo errori

        ' sSql is shared module state; it is rebuilt from empty here and reused for every later
        ' statement in the routine.
        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[CespitiOfferte] ("
        sSql = sSql & vbCrLf & "IdCespite"
        sSql = sSql & vbCrLf & " ,IdTipoOfferta"
        sSql = sSql & vbCrLf & " ,IDContatto"
        sSql = sSql & vbCrLf & " ,DataOfferta"
        sSql = sSql & vbCrLf & " ,Approvata"
        sSql = sSql & vbCrLf & " ,DataApprovazione"
        sSql = sSql & vbCrLf & " ,Description"
        sSql = sSql & vbCrLf & " ,IdValuta"
        sSql = sSql & vbCrLf & " ,Importo"
        sSql = sSql & vbCrLf & " ,Euro"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "IdCespite"
        sSql = sSql & vbCrLf & " ,IdTipoOfferta"
        sSql = sSql & vbCrLf & " ,IDContatto"
        sSql = sSql & vbCrLf & " ,DataOfferta"
        sSql = sSql & vbCrLf & " ,Approvata"
        sSql = sSql & vbCrLf & " ,DataApprovazione"
        sSql = sSql & vbCrLf & " ,Description"
        sSql = sSql & vbCrLf & " ,IdValuta"
        sSql = sSql & vbCrLf & " ,Importo"
        sSql = sSql & vbCrLf & " ,Euro"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[CespitiOfferte]"
        sSql = sSql & vbCrLf & " where "
        ' C_Sede is concatenated as a number, so 3 gives "IdSedeLocale =3" and only that site's
        ' rows are candidates.
        sSql = sSql & vbCrLf & " IdSedeLocale =" & C_Sede
        sSql = sSql & vbCrLf & " and "


        sSql = sSql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede   "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[CespitiOfferte]"
        sSql = sSql & vbCrLf & " where "
        ' The unqualified ComodoAutoNumberSede belongs to the inner target table and is compared
        ' with the outer source row named in full. A source row is therefore inserted only if no
        ' target row shares its ComodoAutoNumberSede.
        sSql = sSql & vbCrLf & " ComodoAutoNumberSede = [" & DbSource & "].[dbo].[CespitiOfferte].ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & ")"
        CreaEseguiSpImport(sSql)
        ' This path reads from the database reached through StringaSynchro using unqualified table
        ' names, not from DbSource, and keeps the same C_Sede filter.
        If errorImp = True Then
            CnS.Open(StringaSynchro)
            sSql = "select * from CespitiOfferte"
            sSql = sSql & vbCrLf & " where IdSedeLocale =" & C_Sede
            ' A keyset cursor supports moving backwards and gives a RecordCount, and the progress
            ' set-up below needs both.
            rrcd0.Open(sSql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not rrcd0.EOF Then

                ImportaParziale.Comunica.Text = "CespitiOfferte"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                ' The cursor moves last so that RecordCount covers every row, then moves first
                ' again. The bar maximum is shared out across the rows, so a maximum of 100 and 40
                ' rows gives a step of 2.5.
                StepProgresso = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                ValoreBarra = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = ValoreBarra
            End If

            ' An empty recordset is already at EOF, so the body never runs and the step stays 0.
            Do Until rrcd0.EOF

                'CONTROLLO CHE L'ARTICOLO NON SIA PRESENTE

                sSql = "select * from "
                sSql = sSql & vbCrLf & " CespitiOfferte"
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " ComodoAutoNumberSede = " & rrcd0!ComodoAutoNumberSede
                ' Looks up the target row in cn by ComodoAutoNumberSede, the key that ties a
                ' target row to its source row.
                rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                ' With no match a new row is added; a match is overwritten field by field, so
                ' rerunning the copy updates rows instead of duplicating them.
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If

                rrcd1!IdCespite = rrcd0!IdCespite
                rrcd1!IdTipoOfferta = rrcd0!IdTipoOfferta
                rrcd1!idContatto = rrcd0!idContatto

                rrcd1!DataOfferta = rrcd0!DataOfferta
                rrcd1!Approvata = rrcd0!Approvata
                rrcd1!DataApprovazione = rrcd0!DataApprovazione
                rrcd1!Description = rrcd0!Description
                rrcd1!IdValuta = rrcd0!IdValuta
                rrcd1!importo = rrcd0!importo
                rrcd1!Euro = rrcd0!Euro
                rrcd1!ComodoAutoNumberSede = rrcd0!ComodoAutoNumberSede
                rrcd1!idsedelocale = rrcd0!idsedelocale
                rrcd1.Update()
                ' rrcd1 is closed on each pass because it is reopened for the next source row.
                rrcd1.Close()

                ' If the next step would pass the maximum, the bar restarts from 0 so Value stays
                ' in range. With a maximum of 100 and a step of 30, the values run 30, 60, 90 and
                ' then 30.
                If ValoreBarra + StepProgresso > ImportaParziale.ProgressBar1.Maximum Then
                    ValoreBarra = 0
                End If
                ValoreBarra = ValoreBarra + StepProgresso
                ImportaParziale.ProgressBar1.Value = ValoreBarra

                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If
        ' Because errors resume at the next statement, this is still reached after a failed step.
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Cespiti - Offerte Ricevute", "")
        Exit Sub
errori:


        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Imports purchase limits with no site filter on the set-based insert. The row-by-row copy
    ''' that follows always runs, filtered by Id_SedeGlobale, Is_Coordinamento and Id_sede.
    ''' </summary>
    Public Sub Import_CespitiProceduraAcquisti(ByRef DbOut As String, ByRef DbSource As String)
        Dim StepProgresso As Double
        Dim ValoreBarra As Double
        On Error GoTo errori

        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[CespitiProceduraAcquisti] ("
        sSql = sSql & vbCrLf & "ID"
        sSql = sSql & vbCrLf & " ,Descrizione"
        sSql = sSql & vbCrLf & " ,Minimo"
        sSql = sSql & vbCrLf & " ,Massimo"
        sSql = sSql & vbCrLf & " ,Finanziatore"
        sSql = sSql & vbCrLf & " ,IdTipo"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "ID"
        sSql = sSql & vbCrLf & " ,Descrizione"
        sSql = sSql & vbCrLf & " ,Minimo"
        sSql = sSql & vbCrLf & " ,Massimo"
        sSql = sSql & vbCrLf & " ,Finanziatore"
        sSql = sSql & vbCrLf & " ,IdTipo"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[CespitiProceduraAcquisti]"
        sSql = sSql & vbCrLf & " where "


        sSql = sSql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[CespitiProceduraAcquisti]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " ComodoAutoNumberSede = [" & DbSource & "].[dbo].[CespitiProceduraAcquisti].ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & ")"


        CreaEseguiSpImport(sSql)
        ' CnS is opened here and closed after the loop, which leaves it closed for the next
        ' routine that opens it.
        CnS.Open(StringaSynchro)
        sSql = "select * from CespitiProceduraAcquisti"
        ' Site 1 takes only rows that belong to sites above 1.
        If Id_SedeGlobale = 1 Then
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " idsedelocale > 1"
        End If
        If Is_Coordinamento = True And Id_SedeGlobale <> Id_sede Then
            ' The joining word depends on whether a WHERE is already present. For example,
            ' Id_SedeGlobale 3 in coordination with Id_sede 1 gives "where idsedelocale > 1 and
            ' not idsedelocale = 3", which leaves out the site's own rows.
            sSql = sSql & vbCrLf & If(Id_SedeGlobale = 1, " and", " where") & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
        End If
        rrcd0.Open(sSql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then

            ImportaParziale.Comunica.Text = "CespitiProceduraAcquisti"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            rrcd0.MoveLast()
            StepProgresso = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            ValoreBarra = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = ValoreBarra
        End If

        ' The loop also stops if rrcd0 is not open, for example when the Open above failed and
        ' execution resumed past it, so a closed recordset is never read.
        Do Until rrcd0.State <> ADODB.ObjectStateEnum.adStateOpen OrElse rrcd0.EOF

            'CONTROLLO CHE L'ARTICOLO NON SIA PRESENTE

            sSql = "select * from "
            sSql = sSql & vbCrLf & " CespitiProceduraAcquisti"
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " ComodoAutoNumberSede = " & rrcd0!ComodoAutoNumberSede
            rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd1.EOF Then
                rrcd1.AddNew()
            End If

            rrcd1!id = rrcd0!id
            rrcd1!descrizione = rrcd0!descrizione
            rrcd1!Minimo = rrcd0!Minimo
            rrcd1!Massimo = rrcd0!Massimo
            rrcd1!finanziatore = rrcd0!finanziatore
            rrcd1!idTipo = rrcd0!idTipo
            rrcd1!ComodoAutoNumberSede = rrcd0!ComodoAutoNumberSede
            rrcd1!idsedelocale = rrcd0!idsedelocale
            rrcd1.Update()
            rrcd1.Close()

            If ValoreBarra + StepProgresso > ImportaParziale.ProgressBar1.Maximum Then
                ValoreBarra = 0
            End If
            ValoreBarra = ValoreBarra + StepProgresso
            ImportaParziale.ProgressBar1.Value = ValoreBarra

            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        CnS.Close()
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Cespiti - Limiti di acquisto", "")
        Exit Sub
errori:


        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Imports the asset-type list keyed by ID alone; it has no site columns.
    ''' </summary>
    Public Sub Import_CespitiTipoBene(ByRef DbOut As String, ByRef DbSource As String)
        Dim StepProgresso As Double
        Dim ValoreBarra As Double
        On Error GoTo errori

        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[CespitiTipoBene] ("
        sSql = sSql & vbCrLf & "ID"
        sSql = sSql & vbCrLf & " ,Descrizione"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "ID"
        sSql = sSql & vbCrLf & " ,Descrizione"
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[CespitiTipoBene]"
        sSql = sSql & vbCrLf & " where "

        sSql = sSql & vbCrLf & " NOT Exists ( select ID  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[CespitiTipoBene]"
        sSql = sSql & vbCrLf & " where "
        ' A source row is inserted only if its ID is not yet in the target.
        sSql = sSql & vbCrLf & " ID = [" & DbSource & "].[dbo].[CespitiTipoBene].ID"
        sSql = sSql & vbCrLf & ")"
        CreaEseguiSpImport(sSql)
        ' The row-by-row copy is skipped for site 1 and for a coordinating site whose
        ' Id_SedeGlobale equals Id_sede. For example, Id_SedeGlobale 2 with Is_Coordinamento False
        ' runs it.
        If Id_SedeGlobale <> 1 And (Is_Coordinamento = True And Id_SedeGlobale = Id_sede) = False Then
            CnS.Open(StringaSynchro)
            sSql = "select * from CespitiTipoBene"

            rrcd0.Open(sSql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not rrcd0.EOF Then

                ImportaParziale.Comunica.Text = "CespitiTipoBene"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                StepProgresso = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                ValoreBarra = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = ValoreBarra
            End If

            Do Until rrcd0.State <> ADODB.ObjectStateEnum.adStateOpen OrElse rrcd0.EOF

                'CONTROLLO CHE L'ARTICOLO NON SIA PRESENTE

                sSql = "select * from "
                sSql = sSql & vbCrLf & " CespitiTipoBene"
                sSql = sSql & vbCrLf & " where "
                ' Matches the target row by ID, so an existing type keeps its ID and has its
                ' description overwritten.
                sSql = sSql & vbCrLf & " ID = " & rrcd0!id
                rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If

                rrcd1!id = rrcd0!id
                rrcd1!descrizione = rrcd0!descrizione
                rrcd1.Update()
                rrcd1.Close()

                If ValoreBarra + StepProgresso > ImportaParziale.ProgressBar1.Maximum Then
                    ValoreBarra = 0
                End If
                ValoreBarra = ValoreBarra + StepProgresso
                ImportaParziale.ProgressBar1.Value = ValoreBarra

                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Cespiti - Tipi di beni", "")
        Exit Sub
errori:

        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Imports municipalities by a set-based insert only, then removes target rows that have no
    ''' name.
    ''' </summary>
    Public Sub Import_comuni(ByRef DbOut As String, ByRef DbSource As String)

        On Error GoTo errori

        sSql = ""
        sSql = "INSERT INTO [" & DbOut & "].[dbo].[comuni] ("
        sSql = sSql & vbCrLf & "DES_COMUNE"
        sSql = sSql & vbCrLf & " ,DES_PROVIN"
        sSql = sSql & vbCrLf & " ,COD_CAP"
        sSql = sSql & vbCrLf & " ,IdStato"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & " DES_COMUNE"
        sSql = sSql & vbCrLf & " ,DES_PROVIN"
        sSql = sSql & vbCrLf & " ,COD_CAP"
        sSql = sSql & vbCrLf & " ,IdStato"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[comuni]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " NOT Exists ( select DES_COMUNE  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[comuni]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " DES_COMUNE = [" & DbSource & "].[dbo].[comuni].DES_COMUNE"
        sSql = sSql & vbCrLf & " AND "
        ' A municipality counts as present when both name and IdStato match. Two NULL IdStato
        ' values are treated as equal, since NULL = NULL is not true in SQL.
        sSql = sSql & vbCrLf & " (IdStato = [" & DbSource & "].[dbo].[comuni].IdStato OR (IdStato IS NULL AND [" & DbSource & "].[dbo].[comuni].IdStato IS NULL))"
        sSql = sSql & vbCrLf & ")"
        CreaEseguiSpImport(sSql)
        'PULISCO EVENTUALI RECORD SPORCHI
        sSql = "DELETE FROM [" & DbOut & "].[dbo].[comuni] "
        sSql = sSql & vbCrLf & " WHERE DES_COMUNE IS NULL"
        CreaEseguiSpImport(sSql)

        ' Reports under IdSource rather than Id_SedeGlobale, unlike the other routines.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Comuni", "")

        Exit Sub
errori:

        MsgBox(Err.Description)
        Resume Next
    End Sub
End Module
