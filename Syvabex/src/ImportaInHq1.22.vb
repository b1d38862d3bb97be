' Copies several tables from a source database into a target database, each addressed by a
' three-part [db].[dbo].[table] name. Each routine first builds a set-based INSERT ... SELECT that
' adds only the source rows whose key is missing in the target, and hands it to
' CreaEseguiSpImport. The two Cespiti routines then re-read the table over the synchro connection
' CnS and upsert each row through cn, so rows that already existed also get their values
' overwritten. The routines share module-level state: the SQL buffer Ssql, the recordsets rrcd0
' and rrcd1 and the connection CnS, which each routine opens and closes itself, so they are
' expected to be closed on entry. Errors show a message box and Resume Next, so a failed step is
' skipped and the routine carries on.
Imports Microsoft.VisualBasic.ApplicationServices
Imports bdp = System.Data.SqlClient

Partial Module ImportaInHq1


    ''' <summary>
    ''' Works in two passes: the bulk insert adds rows whose ComodoAutoNumberSede is absent in
    ''' DbOut, then the row loop copies every selected synchro row into cn's table, updating matches
    ''' and adding missing ones. DbOut and DbSource are only read, despite ByRef.
    ''' </summary>
    Public Sub Import_CespitiProceduraAcquisti(ByRef DbOut As String, ByRef DbSource As String)
        Dim comodo4 As Double
        Dim prev As Double
        ' Any error jumps to ImportErr, which reports it and resumes at the statement after the
        ' failing one, so the routine never stops midway.
        On Error GoTo ImportErr


        Err.Clear()
        Ssql = ""
        ' The NOT EXISTS filter keys on ComodoAutoNumberSede, so a second run inserts nothing the
        ' first run already copied; the database names are spliced in between brackets.
        Ssql = Ssql & vbNewLine & "INSERT INTO [" & DbOut & "].[dbo].[CespitiProceduraAcquisti] ("
        Ssql = Ssql & vbNewLine & "ID"
        Ssql = Ssql & vbNewLine & " ,Descrizione"
        Ssql = Ssql & vbNewLine & " ,Minimo"
        Ssql = Ssql & vbNewLine & " ,Massimo"
        Ssql = Ssql & vbNewLine & " ,Finanziatore"
        Ssql = Ssql & vbNewLine & " ,IdTipo"
        Ssql = Ssql & vbNewLine & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbNewLine & " ,idSedeLocale"
        Ssql = Ssql & vbNewLine & " )"

        Ssql = Ssql & vbNewLine & " SELECT "
        Ssql = Ssql & vbNewLine & "ID"
        Ssql = Ssql & vbNewLine & " ,Descrizione"
        Ssql = Ssql & vbNewLine & " ,Minimo"
        Ssql = Ssql & vbNewLine & " ,Massimo"
        Ssql = Ssql & vbNewLine & " ,Finanziatore"
        Ssql = Ssql & vbNewLine & " ,IdTipo"
        Ssql = Ssql & vbNewLine & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbNewLine & " ,idSedeLocale"

        Ssql = Ssql & vbNewLine & " from [" & DbSource & "].[dbo].[CespitiProceduraAcquisti]"
        Ssql = Ssql & vbNewLine & " where "
        Ssql = Ssql & vbNewLine & " NOT Exists ( select ComodoAutoNumberSede  "
        Ssql = Ssql & vbNewLine & " from [" & DbOut & "].[dbo].[CespitiProceduraAcquisti]"
        Ssql = Ssql & vbNewLine & " where "
        Ssql = Ssql & vbNewLine & " ComodoAutoNumberSede = [" & DbSource & "].[dbo].[CespitiProceduraAcquisti].ComodoAutoNumberSede"
        Ssql = Ssql & vbNewLine & ")"

        CreaEseguiSpImport(Ssql)

        CnS.Open(StringaSynchro)
        Ssql = "select * from CespitiProceduraAcquisti"
        ' Site 1 reads only rows from other sites (idsedelocale > 1). The second test cannot also
        ' hold for site 1 because it requires Id_SedeGlobale <> 1, so at most one WHERE is
        ' appended.
        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbNewLine & " where "
            Ssql = Ssql & vbNewLine & " idsedelocale > 1"
        End If
        Dim comodo2 As Double = F_Coordinamento(Id_SedeGlobale)
        ' comodo2 is combined with the Boolean tests through And, so a zero coordination result
        ' makes the whole test false. Example: with global site 3, local site 2 and coordination
        ' set, rows from sites above 1 except site 3 are read.
        If comodo2 And Id_SedeGlobale <> Id_sede And Id_SedeGlobale <> 1 Then
            Ssql = Ssql & vbNewLine & " where idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
        End If
        rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If rrcd0.EOF = False Then

            ImportaParziale.Comunica.Text = "CespitiProceduraAcquisti"
            ImportaParziale.Refresh()

            ImportaParziale.ProgressBar1.Visible = True
            ' comodo4 is the progress step per row: with Maximum 100 and 8 rows it is 12.5, so the
            ' bar reaches 100 on the last row. The cursor goes to the end before the count is
            ' read, then back to the first row for the loop.
            rrcd0.MoveLast()
            comodo4 = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            prev = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = prev
        End If

        ' State is checked first because, if the Open above failed, Resume Next lands here with a
        ' closed recordset, and reading EOF would raise again.
        Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso rrcd0.EOF = False
            Ssql = "select * from "
            Ssql = Ssql & vbNewLine & " CespitiProceduraAcquisti"
            Ssql = Ssql & vbNewLine & " where "
            ' The lookup uses ComodoAutoNumberSede, the same key as the bulk insert, so rows
            ' inserted there are found and overwritten here rather than added twice.
            Ssql = Ssql & vbNewLine & " ComodoAutoNumberSede = " & rrcd0.Fields("ComodoAutoNumberSede").Value
            rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' An empty result means cn's table has no matching row, so AddNew creates one and the
            ' assignments below fill it; otherwise the first match is overwritten in place.
            If rrcd1.EOF Then
                rrcd1.AddNew()
            End If
            rrcd1.Fields("id").Value = rrcd0.Fields("id").Value
            rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value
            rrcd1.Fields("Minimo").Value = rrcd0.Fields("Minimo").Value
            rrcd1.Fields("Massimo").Value = rrcd0.Fields("Massimo").Value
            rrcd1.Fields("finanziatore").Value = rrcd0.Fields("finanziatore").Value
            rrcd1.Fields("idTipo").Value = rrcd0.Fields("idTipo").Value
            rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
            rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
            rrcd1.Update()
            ' rrcd1 is closed on each pass because it is reopened with a new query for the next
            ' row.
            rrcd1.Close()

            ' Rounding can push the running total past Maximum. Example: 3 rows give steps of
            ' 33.33..., whose sum may land just above 100. Assigning such a value to the bar would
            ' fail, so the bar restarts from 0 instead.
            If prev + comodo4 > ImportaParziale.ProgressBar1.Maximum Then
                prev = 0
            End If
            prev = prev + comodo4
            ImportaParziale.ProgressBar1.Value = prev
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        CnS.Close()

        ' Records the completed step, with its description, through AggiornaSynchro for IdSource.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Cespiti - Limiti di acquisto", "")
        Exit Sub
ImportErr:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Uses the same two-pass scheme, keyed on ID, and the row pass copies only ID and Descrizione.
    ''' </summary>
    Public Sub Import_CespitiTipoBene(ByRef DbOut As String, ByRef DbSource As String)
        Dim comodo4 As Double
        Dim prev As Double
        On Error GoTo ImportErr


        Err.Clear()
        Ssql = ""
        Ssql = Ssql & vbNewLine & "INSERT INTO [" & DbOut & "].[dbo].[CespitiTipoBene] ("
        Ssql = Ssql & vbNewLine & "ID"
        Ssql = Ssql & vbNewLine & " ,Descrizione"
        Ssql = Ssql & vbNewLine & " )"

        Ssql = Ssql & vbNewLine & " SELECT "
        Ssql = Ssql & vbNewLine & "ID"
        Ssql = Ssql & vbNewLine & " ,Descrizione"

        Ssql = Ssql & vbNewLine & " from [" & DbSource & "].[dbo].[CespitiTipoBene]"
        Ssql = Ssql & vbNewLine & " where "
        Ssql = Ssql & vbNewLine & " NOT Exists ( select ID  "
        Ssql = Ssql & vbNewLine & " from [" & DbOut & "].[dbo].[CespitiTipoBene]"
        Ssql = Ssql & vbNewLine & " where "
        Ssql = Ssql & vbNewLine & " ID = [" & DbSource & "].[dbo].[CespitiTipoBene].ID"
        Ssql = Ssql & vbNewLine & ")"

        CreaEseguiSpImport(Ssql)

        ' The per-row pass is skipped for site 1 and for a coordinating site importing for itself
        ' (coordination set and Id_SedeGlobale = Id_sede); in those cases only the bulk insert
        ' runs.
        If Id_SedeGlobale <> 1 And Not (F_Coordinamento(Id_SedeGlobale) And Id_SedeGlobale = Id_sede) Then
            CnS.Open(StringaSynchro)
            Ssql = "select * from CespitiTipoBene"
            rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd0.EOF = False Then

                ImportaParziale.Comunica.Text = "CespitiTipoBene"
                ImportaParziale.Refresh()

                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                comodo4 = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                prev = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = prev
            End If

            Do While rrcd0.EOF = False
                Ssql = "select * from "
                Ssql = Ssql & vbNewLine & " CespitiTipoBene"
                Ssql = Ssql & vbNewLine & " where "
                ' Matches on ID, the same key the bulk insert uses, so rows just inserted are
                ' found and rewritten instead of added again.
                Ssql = Ssql & vbNewLine & " ID = " & rrcd0.Fields("id").Value
                rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If
                rrcd1.Fields("id").Value = rrcd0.Fields("id").Value
                rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value

                rrcd1.Update()
                rrcd1.Close()

                If prev + comodo4 > ImportaParziale.ProgressBar1.Maximum Then
                    prev = 0
                End If
                prev = prev + comodo4
                ImportaParziale.ProgressBar1.Value = prev
                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If

        AggiornaSynchro(IdSource, "Import in " & DbOut & " Cespiti - Tipi di beni", "")
        Exit Sub
ImportErr:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Runs only the bulk insert with no per-row pass, so rows already in the target keep their
    ''' existing values.
    ''' </summary>
    Public Sub Import_comuni(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo ImportErr


        Err.Clear()
        Ssql = ""
        Ssql = Ssql & vbNewLine & "INSERT INTO [" & DbOut & "].[dbo].[comuni] ("
        Ssql = Ssql & vbNewLine & "DES_COMUNE"
        Ssql = Ssql & vbNewLine & " ,DES_PROVIN"
        Ssql = Ssql & vbNewLine & " ,COD_CAP"
        Ssql = Ssql & vbNewLine & " ,IdStato"
        Ssql = Ssql & vbNewLine & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbNewLine & " ,idSedeLocale"
        Ssql = Ssql & vbNewLine & " )"

        Ssql = Ssql & vbNewLine & " SELECT "
        Ssql = Ssql & vbNewLine & "DES_COMUNE"
        Ssql = Ssql & vbNewLine & " ,DES_PROVIN"
        Ssql = Ssql & vbNewLine & " ,COD_CAP"
        Ssql = Ssql & vbNewLine & " ,IdStato"
        Ssql = Ssql & vbNewLine & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbNewLine & " ,idSedeLocale"

        Ssql = Ssql & vbNewLine & " from [" & DbSource & "].[dbo].[comuni]"
        Ssql = Ssql & vbNewLine & " where "
        ' A source row is skipped when the target holds the same DES_COMUNE with the same IdStato,
        ' and two NULL IdStato count as equal. Example: source 'A' with NULL and target 'A' with
        ' NULL is skipped, while target 'A' with IdStato 1 lets it in as a separate row.
        Ssql = Ssql & vbNewLine & " NOT Exists ( select DES_COMUNE  "
        Ssql = Ssql & vbNewLine & " from [" & DbOut & "].[dbo].[comuni]"
        Ssql = Ssql & vbNewLine & " where "
        Ssql = Ssql & vbNewLine & " DES_COMUNE = [" & DbSource & "].[dbo].[comuni].DES_COMUNE"
        Ssql = Ssql & vbNewLine & " AND "
        Ssql = Ssql & vbNewLine & " (IdStato = [" & DbSource & "].[dbo].[comuni].IdStato OR (IdStato IS NULL AND [" & DbSource & "].[dbo].[comuni].IdStato IS NULL))"
        Ssql = Ssql & vbNewLine & ")"

        CreaEseguiSpImport(Ssql)

        ' Runs after the insert, so rows without a DES_COMUNE are removed whether they were
        ' already there or just copied.
        Ssql = "DELETE FROM [" & DbOut & "].[dbo].[comuni] "
        Ssql = Ssql & vbNewLine & " WHERE DES_COMUNE IS NULL"

        CreaEseguiSpImport(Ssql)

        AggiornaSynchro(IdSource, "Import in " & DbOut & " Comuni", "")
        Exit Sub
ImportErr:
        MsgBox(Err.Description)
        Resume Next
    End Sub


    ''' <summary>
    ''' Copies merge pairs (idCancella to IdNuovo) and then badge pairs. Pairs that map an id to
    ''' itself are removed on both sides before copying, then invalid contact pairs are cleared
    ''' through cn, and RigeneraContattiRaggruppa runs last.
    ''' </summary>
    Public Sub Import_ContattiRaggruppa(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo ImportErr

        Ssql = ""
        Ssql = Ssql & vbNewLine & " DELETE "
        Ssql = Ssql & vbNewLine & " from [" & DbSource & "].[dbo].[contattiRaggruppa]"
        Ssql = Ssql & vbNewLine & " where idCancella=IdNuovo"

        CreaEseguiSpImport(Ssql)

        Ssql = ""
        Ssql = Ssql & vbNewLine & " DELETE "
        Ssql = Ssql & vbNewLine & " from [" & DbOut & "].[dbo].[contattiRaggruppa]"
        Ssql = Ssql & vbNewLine & " where idCancella=IdNuovo"

        CreaEseguiSpImport(Ssql)

        Ssql = ""
        Ssql = Ssql & vbNewLine & "INSERT INTO [" & DbOut & "].[dbo].[ContattiRaggruppa] ("
        Ssql = Ssql & vbNewLine & " idCancella"
        Ssql = Ssql & vbNewLine & ", IdNuovo"
        Ssql = Ssql & vbNewLine & ")"

        Ssql = Ssql & vbNewLine & " Select"
        Ssql = Ssql & vbNewLine & " idCancella"
        Ssql = Ssql & vbNewLine & " ,IdNuovo"

        Ssql = Ssql & vbNewLine & " from [" & DbSource & "].[dbo].[contattiRaggruppa]"
        Ssql = Ssql & vbNewLine & " where "
        ' Two guards apply: a source idCancella that is already an idCancella or already an
        ' IdNuovo in the target is not copied. Example: with target 5 to 9, source 5 to 7 and 9 to
        ' 12 are skipped and 3 to 9 is inserted.
        Ssql = Ssql & vbNewLine & " NOT Exists ( select idCancella  "
        Ssql = Ssql & vbNewLine & " from [" & DbOut & "].[dbo].[contattiRaggruppa]"
        Ssql = Ssql & vbNewLine & " where "
        Ssql = Ssql & vbNewLine & " idCancella = [" & DbSource & "].[dbo].[contattiRaggruppa].[idCancella]"
        Ssql = Ssql & vbNewLine & ")"

        Ssql = Ssql & vbNewLine & " and NOT Exists ( select idCancella  "
        Ssql = Ssql & vbNewLine & " from [" & DbOut & "].[dbo].[contattiRaggruppa]"
        Ssql = Ssql & vbNewLine & " where "
        Ssql = Ssql & vbNewLine & " IdNuovo = [" & DbSource & "].[dbo].[contattiRaggruppa].[idCancella]"
        Ssql = Ssql & vbNewLine & ")"

        CreaEseguiSpImport(Ssql)

        ' These deletes go through cn with no database prefix, so they act on whatever database cn
        ' is connected to.
        cn.Execute("delete from ContattiRaggruppa where idcancella =0")
        cn.Execute("delete from ContattiRaggruppa where IdNuovo =0")
        cn.Execute("delete from ContattiRaggruppa where IdNuovo =idcancella")
        sql = " DELETE "
        sql = sql & vbNewLine & " from contattiRaggruppa"
        ' The IS NULL branch is needed because NOT (NULL > 0) is unknown in SQL and would keep
        ' null rows; together the two tests drop zero, negative and null ids.
        sql = sql & vbNewLine & " where not IdNuovo> 0 OR IdNuovo is NULL"
        cn.Execute(sql)
        sql = " DELETE "
        sql = sql & vbNewLine & " from contattiRaggruppa"
        sql = sql & vbNewLine & " where not idCancella> 0 OR idCancella is NULL"
        cn.Execute(sql)
        sql = " DELETE "
        sql = sql & vbNewLine & " from contattiRaggruppa"
        ' Drops pairs whose target contact has no row in Contatti.
        sql = sql & vbNewLine & " where not EXISTS(Select IdContatto from Contatti where idContatto = contattiRaggruppa.IdNuovo)"
        cn.Execute(sql)

        '													BADGE

        Ssql = ""
        ' Badge pairs get the same self-pair cleanup and the same two-guard insert, without the cn
        ' cleanup pass.
        Ssql = Ssql & vbNewLine & " DELETE "
        Ssql = Ssql & vbNewLine & " from [" & DbSource & "].[dbo].[ContattiRaggruppaBadge]"
        Ssql = Ssql & vbNewLine & " where BadgeCancella=BadgeNuovo"

        CreaEseguiSpImport(Ssql)

        Ssql = ""
        Ssql = Ssql & vbNewLine & " DELETE "
        Ssql = Ssql & vbNewLine & " from [" & DbOut & "].[dbo].[ContattiRaggruppaBadge]"
        Ssql = Ssql & vbNewLine & " where BadgeCancella=BadgeNuovo"

        CreaEseguiSpImport(Ssql)

        Ssql = ""
        Ssql = Ssql & vbNewLine & "INSERT INTO [" & DbOut & "].[dbo].[ContattiRaggruppaBadge] ("
        Ssql = Ssql & vbNewLine & " BadgeCancella"
        Ssql = Ssql & vbNewLine & ", BadgeNuovo"
        Ssql = Ssql & vbNewLine & ")"

        Ssql = Ssql & vbNewLine & " Select"
        Ssql = Ssql & vbNewLine & " BadgeCancella"
        Ssql = Ssql & vbNewLine & " ,BadgeNuovo"

        Ssql = Ssql & vbNewLine & " from [" & DbSource & "].[dbo].[ContattiRaggruppaBadge]"
        Ssql = Ssql & vbNewLine & " where "
        Ssql = Ssql & vbNewLine & " NOT Exists ( select BadgeCancella  "
        Ssql = Ssql & vbNewLine & " from [" & DbOut & "].[dbo].[ContattiRaggruppaBadge]"
        Ssql = Ssql & vbNewLine & " where "
        Ssql = Ssql & vbNewLine & " BadgeCancella = [" & DbSource & "].[dbo].[ContattiRaggruppaBadge].[BadgeCancella]"
        Ssql = Ssql & vbNewLine & ")"

        Ssql = Ssql & vbNewLine & " AND NOT Exists ( select BadgeCancella  "
        Ssql = Ssql & vbNewLine & " from [" & DbOut & "].[dbo].[ContattiRaggruppaBadge]"
        Ssql = Ssql & vbNewLine & " where "
        Ssql = Ssql & vbNewLine & " BadgeNuovo = [" & DbSource & "].[dbo].[ContattiRaggruppaBadge].[BadgeCancella]"
        Ssql = Ssql & vbNewLine & ")"

        CreaEseguiSpImport(Ssql)

        ' Runs only after both pair tables are filled; this routine writes no AggiornaSynchro
        ' entry.
        RigeneraContattiRaggruppa()

        Exit Sub

ImportErr:
        MsgBox(Err.Description)
        Resume Next

    End Sub

End Module
