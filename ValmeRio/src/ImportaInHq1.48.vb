''' <summary>
''' Copies data between two SQL Server databases named by the caller, using three-part
''' [db].[dbo].[table] names. Each Import_ method first builds a single T-SQL batch and hands it to
''' CreaEseguiSpImport. A NOT EXISTS test on ComodoAutoNumberSede, idCancella or BadgeCancella
''' inserts only rows whose key is missing from the target. When the shared errorImp flag is set
''' after that call, the ProventiPartners and Risorse imports fall back to a row-by-row upsert: they
''' read from CnS opened on StringaSynchro, write through cn and advance the ImportaParziale
''' progress bar. Those two log success through AggiornaSynchro, and on error they show a message
''' box and run ChiudiRecordsetImportHq1.
''' </summary>
Module ImportaInHq1
    ''' <summary>
    ''' Scratch buffer shared by every method; each method assigns it afresh before building a
    ''' statement.
    ''' </summary>
    Private sSql As String
    Private C_Sede As Double

    ''' <summary>
    ''' Checked right after CreaEseguiSpImport; when True, the ProventiPartners and Risorse imports
    ''' switch to copying rows one at a time through ADO recordsets.
    ''' </summary>
    Public errorImp As Boolean

    ''' <summary>
    ''' Replaces the target's ProventiPartners rows for one project, one site when the project is
    ''' 10000001, and optionally one year, with the matching source rows. The DELETE runs before the
    ''' INSERT, so NOT EXISTS then skips only keys held in the target outside that slice, such as
    ''' rows of another project.
    ''' </summary>
    Public Sub Import_ProventiPartners(ByRef DbOut As String, ByRef DbSource As String, ByRef C_Progetto As Double, ByRef C_Sede As Double, ByRef C_Anno As Int16)
        On Error GoTo errorHandler
        Dim progres, stepPro As Double
        Err.Clear()
        sSql = ""


        ' Project 10000001 is also filtered by site; when IsNt(C_Sede) is true there is no site to
        ' filter on, so nothing is deleted or copied. C_Sede here is the parameter, which shadows
        ' the module field of the same name.
        If C_Progetto = 10000001 And IsNt(C_Sede) Then Exit Sub

        sSql = sSql & vbCrLf & "Delete from [" & DbOut & "].[dbo].[ProventiPartners] "
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IdProgetto = " & C_Progetto
        If C_Progetto = 10000001 Then
            sSql = sSql & vbCrLf & " and "
            sSql = sSql & vbCrLf & " IdSede = " & C_Sede
        End If

        ' The year filter is optional: with C_Progetto = 42 and IsNt(C_Anno) true the clause is
        ' just "IdProgetto = 42", and every year of that project is replaced.
        If IsNt(C_Anno) = False Then
            sSql = sSql & vbCrLf & " and "
            sSql = sSql & vbCrLf & " anno = " & C_Anno
        End If
        ' The INSERT is appended to the same string as the DELETE, separated only by a line break,
        ' so both run as one batch through CreaEseguiSpImport.
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[ProventiPartners] ("
        sSql = sSql & vbCrLf & "IdProgetto"
        sSql = sSql & vbCrLf & " ,idData"
        sSql = sSql & vbCrLf & " ,IdConto"
        sSql = sSql & vbCrLf & " ,Descrizione"
        sSql = sSql & vbCrLf & " ,Importo"
        sSql = sSql & vbCrLf & " ,IdTipoContributo"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idsedelocale"
        sSql = sSql & vbCrLf & " ,idSede"
        sSql = sSql & vbCrLf & " ,idValuta"
        sSql = sSql & vbCrLf & " ,Tasso"
        sSql = sSql & vbCrLf & " ,Anno"
        sSql = sSql & vbCrLf & " ,Precedente"
        sSql = sSql & vbCrLf & " ,Mese1"
        sSql = sSql & vbCrLf & " ,Mese2"
        sSql = sSql & vbCrLf & " ,Mese3"
        sSql = sSql & vbCrLf & " ,Mese4"
        sSql = sSql & vbCrLf & " ,Mese5"
        sSql = sSql & vbCrLf & " ,Mese6"
        sSql = sSql & vbCrLf & " ,Mese7"
        sSql = sSql & vbCrLf & " ,Mese8"
        sSql = sSql & vbCrLf & " ,Mese9"
        sSql = sSql & vbCrLf & " ,Mese10"
        sSql = sSql & vbCrLf & " ,Mese11"
        sSql = sSql & vbCrLf & " ,Mese12"
        sSql = sSql & vbCrLf & " ,Successivo"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "IdProgetto"
        sSql = sSql & vbCrLf & " ,idData"
        sSql = sSql & vbCrLf & " ,IdConto"
        sSql = sSql & vbCrLf & " ,Descrizione"
        sSql = sSql & vbCrLf & " ,Importo"
        sSql = sSql & vbCrLf & " ,IdTipoContributo"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idsedelocale"
        sSql = sSql & vbCrLf & " ,idSede"
        sSql = sSql & vbCrLf & " ,idValuta"
        sSql = sSql & vbCrLf & " ,Tasso"
        sSql = sSql & vbCrLf & " ,Anno"
        sSql = sSql & vbCrLf & " ,Precedente"
        sSql = sSql & vbCrLf & " ,Mese1"
        sSql = sSql & vbCrLf & " ,Mese2"
        sSql = sSql & vbCrLf & " ,Mese3"
        sSql = sSql & vbCrLf & " ,Mese4"
        sSql = sSql & vbCrLf & " ,Mese5"
        sSql = sSql & vbCrLf & " ,Mese6"
        sSql = sSql & vbCrLf & " ,Mese7"
        sSql = sSql & vbCrLf & " ,Mese8"
        sSql = sSql & vbCrLf & " ,Mese9"
        sSql = sSql & vbCrLf & " ,Mese10"
        sSql = sSql & vbCrLf & " ,Mese11"
        sSql = sSql & vbCrLf & " ,Mese12"
        sSql = sSql & vbCrLf & " ,Successivo"
        ' The source filter mirrors the DELETE filter above; if the two drifted apart, rows
        ' deleted from the target would not be copied back.
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[ProventiPartners]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IdProgetto = " & C_Progetto
        If C_Progetto = 10000001 Then
            sSql = sSql & vbCrLf & " and "
            sSql = sSql & vbCrLf & " IdSede = " & C_Sede
        End If

        If IsNt(C_Anno) = False Then
            sSql = sSql & vbCrLf & " and "
            sSql = sSql & vbCrLf & " anno = " & C_Anno
        End If


        ' NOT EXISTS keeps ComodoAutoNumberSede unique in the target: a source row whose key
        ' already appears anywhere in the target table is skipped rather than duplicated.
        sSql = sSql & vbCrLf & " and "
        sSql = sSql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[ProventiPartners]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " ComodoAutoNumberSede = " & "[" & DbSource & "].[dbo].[ProventiPartners].ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & ")"
        CreaEseguiSpImport(sSql)


        ' Fallback when the batch flagged an error: it reads the filtered rows through CnS and
        ' writes each one through cn. Unlike the batch, nothing is deleted here; target rows with
        ' the same key are overwritten and all other rows stay.
        If errorImp = True Then


            CnS.Open(StringaSynchro)
            sSql = "select * from ProventiPartners"
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " idProgetto = " & C_Progetto
            If C_Progetto = 10000001 Then
                sSql = sSql & vbCrLf & " and "
                sSql = sSql & vbCrLf & " IdSede = " & C_Sede
            End If

            If IsNt(C_Anno) = False Then
                sSql = sSql & vbCrLf & " and "
                sSql = sSql & vbCrLf & " anno = " & C_Anno
            End If

            rrcd0.Open(sSql, CnS, ADODB.CursorTypeEnum.adOpenKeyset,
                       ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd0.EOF = False Then
                ImportaParziale.Comunica.Text = "ProventiPartners"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                ' MoveLast then MoveFirst makes RecordCount complete before dividing, and the EOF
                ' guard keeps the divisor from being zero. Example: Maximum 100 and 8 rows give
                ' stepPro 12.5.
                rrcd0.MoveLast()
                stepPro = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                progres = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = progres
            End If
            Do While rrcd0.EOF = False
                sSql = "select * from "
                sSql = sSql & vbCrLf & " ProventiPartners"
                sSql = sSql & vbCrLf & " where "

                sSql = sSql & vbCrLf & " ComodoAutoNumberSede = " & rrcd0.Fields("ComodoAutoNumberSede").Value
                ' Looks up the same key in the target through cn; the keyset cursor with
                ' pessimistic locking lets the found row be edited in place.
                rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset,
                           ADODB.LockTypeEnum.adLockPessimistic)

                ' Upsert: an empty result means the key is new, so a row is added; otherwise the
                ' first matching row is overwritten with every copied column.
                If rrcd1.EOF = True Then rrcd1.AddNew()
                rrcd1.Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
                rrcd1.Fields("iddata").Value = rrcd0.Fields("iddata").Value
                rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value
                rrcd1.Fields("importo").Value = rrcd0.Fields("importo").Value
                rrcd1.Fields("IdTipoContributo").Value = rrcd0.Fields("IdTipoContributo").Value
                rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
                rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value
                rrcd1.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                rrcd1.Fields("Tasso").Value = rrcd0.Fields("Tasso").Value
                rrcd1.Fields("Anno").Value = rrcd0.Fields("Anno").Value
                rrcd1.Fields("Precedente").Value = rrcd0.Fields("Precedente").Value
                rrcd1.Fields("mese1").Value = rrcd0.Fields("mese1").Value
                rrcd1.Fields("mese2").Value = rrcd0.Fields("mese2").Value
                rrcd1.Fields("mese3").Value = rrcd0.Fields("mese3").Value
                rrcd1.Fields("mese4").Value = rrcd0.Fields("mese4").Value
                rrcd1.Fields("Mese5").Value = rrcd0.Fields("Mese5").Value
                rrcd1.Fields("Mese6").Value = rrcd0.Fields("Mese6").Value
                rrcd1.Fields("Mese7").Value = rrcd0.Fields("Mese7").Value
                rrcd1.Fields("Mese8").Value = rrcd0.Fields("Mese8").Value
                rrcd1.Fields("Mese9").Value = rrcd0.Fields("Mese9").Value
                rrcd1.Fields("Mese10").Value = rrcd0.Fields("Mese10").Value
                rrcd1.Fields("Mese11").Value = rrcd0.Fields("Mese11").Value
                rrcd1.Fields("Mese12").Value = rrcd0.Fields("Mese12").Value
                rrcd1.Fields("Successivo").Value = rrcd0.Fields("Successivo").Value


                ' Update commits the added or changed row, and Close frees rrcd1 so it can be
                ' reopened for the next key.
                rrcd1.Update()
                rrcd1.Close()
                ' Restarts the bar when the next step would pass Maximum, because
                ' ProgressBar.Value throws when set above Maximum. With 3 rows, floating-point
                ' rounding of 100/3 can push the running sum slightly past 100 on the last row.
                If progres + stepPro > ImportaParziale.ProgressBar1.Maximum Then progres = 0
                progres = progres + stepPro
                ImportaParziale.ProgressBar1.Value = progres
                rrcd0.MoveNext()
            Loop

            rrcd0.Close()

            CnS.Close()
        End If

        ' Reached only when no error occurred; any error jumps to errorHandler and skips this log
        ' call.
        AggiornaSynchro(Identificasede.Id_SedeGlobale, "Import in " & DbOut & " PianFin - Proventi dai Partner", "")

        Exit Sub
' Resume Chiusura clears the error and runs ChiudiRecordsetImportHq1. The normal path leaves at
' Exit Sub, so this cleanup runs only after an error.
errorHandler:
        MsgBox(Err.Description)
        Resume Chiusura
Chiusura:
        ChiudiRecordsetImportHq1()
    End Sub
    ''' <summary>
    ''' Copies Risorse rows whose ComodoAutoNumberSede is missing from the target. Nothing is
    ''' deleted first, so the batch path does not refresh rows that changed in the source.
    ''' </summary>
    Public Sub Import_Risorse(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo errorHandler
        Dim progres, stepPro As Double
        Err.Clear()
        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[Risorse] ("
        sSql = sSql & vbCrLf & "NomeFornitore"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "NomeFornitore"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[Risorse]"
        ' WHERE is always emitted because the NOT EXISTS clause always follows, and each optional
        ' filter ends with "and" so it chains onto it. Example: Id_SedeGlobale = 1 with no
        ' coordination gives "where idsedelocale > 1 and NOT Exists (...)".
        sSql = sSql & vbCrLf & " where "
        If Id_SedeGlobale = 1 Then
            sSql = sSql & vbCrLf & " idsedelocale > 1 "
            sSql = sSql & vbCrLf & " and "
        End If
        ' When coordinating and the global site differs from Id_sede, rows with idsedelocale 1 or
        ' equal to the global site are excluded.
        If Is_Coordinamento = True And Not Id_SedeGlobale = Id_sede Then
            sSql = sSql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            sSql = sSql & vbCrLf & " and "
        End If
        sSql = sSql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[Risorse]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " ComodoAutoNumberSede = " & "[" & DbSource & "].[dbo].[Risorse].ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & ")"
        CreaEseguiSpImport(sSql)


        If errorImp = True Then


            CnS.Open(StringaSynchro)
            sSql = "select * from Risorse"
            ' This query has no NOT EXISTS, so WHERE is added only when a filter applies, and the
            ' second filter picks "and" or "where" depending on whether the first one opened the
            ' clause. Example: Id_SedeGlobale 3, Is_Coordinamento True and Id_sede 1 give " where
            ' idsedelocale > 1 and not idsedelocale = 3"; with neither condition every row is
            ' copied.
            If Id_SedeGlobale = 1 Then
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " idsedelocale > 1 "
            End If
            If Is_Coordinamento = True And Not Id_SedeGlobale = Id_sede Then
                sSql = sSql & vbCrLf & If(Id_SedeGlobale = 1, " and", " where") & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            End If
            rrcd0.Open(sSql, CnS, ADODB.CursorTypeEnum.adOpenKeyset,
                       ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd0.EOF = False Then
                ImportaParziale.Comunica.Text = "Risorse"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                stepPro = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                progres = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = progres
            End If
            Do While rrcd0.EOF = False
                sSql = "select * from "
                sSql = sSql & vbCrLf & " Risorse"
                sSql = sSql & vbCrLf & " where "

                sSql = sSql & vbCrLf & " ComodoAutoNumberSede =" & rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset,
                           ADODB.LockTypeEnum.adLockPessimistic)

                ' Same upsert as for ProventiPartners: a missing key adds a row, and an existing
                ' one has its three columns overwritten.
                If rrcd1.EOF = True Then rrcd1.AddNew()
                rrcd1.Fields("NomeFornitore").Value = rrcd0.Fields("NomeFornitore").Value
                rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value


                rrcd1.Update()
                rrcd1.Close()
                If progres + stepPro > ImportaParziale.ProgressBar1.Maximum Then progres = 0
                progres = progres + stepPro
                ImportaParziale.ProgressBar1.Value = progres
                rrcd0.MoveNext()
            Loop

            rrcd0.Close()
            CnS.Close()
        End If
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Risorse", "")

        Exit Sub
errorHandler:
        MsgBox(Err.Description)
        Resume Chiusura
Chiusura:
        ChiudiRecordsetImportHq1()
    End Sub
    ''' <summary>
    ''' Copies contact merge mappings (idCancella to IdNuovo) and badge mappings into the target. It
    ''' then cleans the badge table through cn and calls RigeneraContattiRaggruppa last, after both
    ''' tables are cleaned.
    ''' </summary>
    Public Sub Import_ContattiRaggruppa(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo errorHandler
        sSql = ""
        ' Self-mappings where idCancella equals IdNuovo are removed from both source and target
        ' before copying, so none is copied or remains in either table.
        sSql = sSql & vbCrLf & " DELETE "
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[contattiRaggruppa]"
        sSql = sSql & vbCrLf & " where idCancella=IdNuovo"
        CreaEseguiSpImport(sSql)
        sSql = ""
        sSql = sSql & vbCrLf & " DELETE "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[contattiRaggruppa]"
        sSql = sSql & vbCrLf & " where idCancella=IdNuovo"
        CreaEseguiSpImport(sSql)
        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[ContattiRaggruppa] ("
        sSql = sSql & vbCrLf & " idCancella"
        sSql = sSql & vbCrLf & ", IdNuovo"
        sSql = sSql & vbCrLf & ")"
        sSql = sSql & vbCrLf & " Select"
        sSql = sSql & vbCrLf & " idCancella"
        sSql = sSql & vbCrLf & " ,IdNuovo"
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[contattiRaggruppa]"

        ' Only mappings whose idCancella is absent from the target are inserted; an existing
        ' idCancella keeps its current IdNuovo even if the source maps it differently.
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " NOT Exists ( select idCancella  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[contattiRaggruppa]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " idCancella = " & "[" & DbSource & "].[dbo].[contattiRaggruppa].[idCancella]"
        sSql = sSql & vbCrLf & ")"
        CreaEseguiSpImport(sSql)
        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[ContattiRaggruppaBadge] ("
        sSql = sSql & vbCrLf & "  BadgeCancella "
        sSql = sSql & vbCrLf & " , BadgeNuovo "
        sSql = sSql & vbCrLf & " ) "
        sSql = sSql & vbCrLf & " Select"
        sSql = sSql & vbCrLf & "  BadgeCancella "
        sSql = sSql & vbCrLf & " , BadgeNuovo "
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[ContattiRaggruppaBadge]"
        sSql = sSql & vbCrLf & " WHERE NOT Exists ( select BadgeCancella  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[contattiRaggruppaBadge]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " BadgeCancella = " & "[" & DbSource & "].[dbo].[ContattiRaggruppaBadge].[BadgeCancella]"
        sSql = sSql & vbCrLf & ")"
        ' This batch goes through CreaEseguiSpExport rather than CreaEseguiSpImport; this method
        ' never checks errorImp and has no row-by-row fallback.
        CreaEseguiSpExport(sSql)

        ' Cleanup runs through cn on the unqualified ContattiRaggruppaBadge table, removing rows
        ' with a NULL side or a badge mapped to itself.
        cn.Execute("delete from ContattiRaggruppaBadge where BadgeCancella IS NULL")
        cn.Execute("delete from ContattiRaggruppaBadge where BadgeNuovo IS NULL")
        cn.Execute("delete from ContattiRaggruppaBadge where BadgeNuovo =BadgeCancella")

        sql = " DELETE "
        sql = sql & vbCrLf & " from ContattiRaggruppaBadge"
        ' NOT (x > '') catches empty strings, and blank ones too, because SQL Server ignores
        ' trailing spaces when comparing. A NULL makes the comparison unknown, so NOT alone would
        ' keep that row; the IS NULL test removes it.
        sql = sql & vbCrLf & " where not BadgeNuovo> '' OR BadgeNuovo is NULL"

        cn.Execute(sql)
        sql = " DELETE "
        sql = sql & vbCrLf & " from ContattiRaggruppaBadge"
        sql = sql & vbCrLf & " where not BadgeCancella> '' OR BadgeCancella is NULL"

        cn.Execute(sql)
        sql = " DELETE "
        sql = sql & vbCrLf & " from ContattiRaggruppaBadge"
        sql = sql & vbCrLf & " where   BadgeNuovo = BadgeCancella"

        cn.Execute(sql)
        RigeneraContattiRaggruppa()
        Exit Sub
' Resume Next shows the error and continues with the next statement, so a failed step does not
' stop the later deletes or RigeneraContattiRaggruppa.
errorHandler:
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Module
