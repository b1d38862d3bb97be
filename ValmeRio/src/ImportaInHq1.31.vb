' Copies rows of four tables (mail addresses, administrative info, service kinds and debit-note
' descriptions) from a source database into a target one, one routine per table, each skipping
' rows whose key already exists in the target. Each routine first builds one cross-database INSERT
' ... SELECT with a NOT EXISTS guard and hands it to CreaEseguiSpImport. If errorImp is True after
' that call, it falls back to a row-by-row copy. That copy reads through rrcd0 on CnS and writes
' through rrcd1 on cn, advancing ImportaParziale's progress bar as it goes. Both paths end with an
' AggiornaSynchro log entry, and all routines share the module-level sSql, recordsets and
' connections.
Partial Module ImportaInHq1
    ''' <summary>
    ''' Copies indirizzomail rows keyed by ComodoAutoNumberSede, with DbOut and DbSource used as
    ''' database names inside square brackets.
    ''' </summary>
    Public Sub Import_indirizzomail(ByRef DbOut As String, ByRef DbSource As String)
        Dim sint As Double
        Dim i As Double
        Dim Salto As Double

        On Error GoTo errorImport
        Err.Clear()
        ' Every fragment is prefixed with vbCrLf, so the text starts with a line break; pieces are
        ' joined in order, and each clause depends on the previous one ending correctly.
        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[indirizzomail] ("
        sSql = sSql & vbCrLf & "IndirizzoMail"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " ,NomeCognome"
        sSql = sSql & vbCrLf & " ,Area"
        sSql = sSql & vbCrLf & " ,Includi"
        sSql = sSql & vbCrLf & " ,idsede"
        sSql = sSql & vbCrLf & " ,idprogetto"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "IndirizzoMail"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " ,NomeCognome"
        sSql = sSql & vbCrLf & " ,Area"
        sSql = sSql & vbCrLf & " ,Includi"
        sSql = sSql & vbCrLf & " ,idsede"
        sSql = sSql & vbCrLf & " ,idprogetto"
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[indirizzomail]"
        ' "where" is always emitted, and each optional filter ends with "and", so the NOT EXISTS
        ' clause always completes the predicate. With Id_SedeGlobale = 1 and no coordination, the
        ' text reads "where idsedelocale > 1 and NOT Exists (...)".
        sSql = sSql & vbCrLf & " where "
        If Id_SedeGlobale = 1 Then
            sSql = sSql & vbCrLf & " idsedelocale > 1 "
            sSql = sSql & vbCrLf & " and "
        End If
        ' This can hold together with the previous condition, for example Id_SedeGlobale = 1 with
        ' id_sede = 3 and Is_Coordinamento True. In that case both filters are appended and joined
        ' by the trailing "and".
        If Is_Coordinamento = True And Id_SedeGlobale <> id_sede Then
            sSql = sSql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            sSql = sSql & vbCrLf & " and "
        End If

        ' The correlated subquery names the outer source table by its full three-part name, so a
        ' source row is inserted only if no target row has the same ComodoAutoNumberSede.
        ' Rerunning the import therefore adds nothing twice.
        sSql = sSql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[indirizzomail]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " ComodoAutoNumberSede = [" & DbSource & "].[dbo].[indirizzomail].ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & ")"

        CreaEseguiSpImport(sSql)

        ' The fallback path runs only when errorImp is True after the bulk statement. It copies
        ' the same filtered rows one at a time.
        If errorImp = True Then

            CnS.Open(StringaSynchro)

            ' The same Id_SedeGlobale = 1 and coordination filters used in the bulk insert are
            ' applied here.
            sSql = "select * from indirizzomail"
            If Id_SedeGlobale = 1 Then
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " idsedelocale > 1 "
            End If
            If Is_Coordinamento = True And Id_SedeGlobale <> id_sede Then
                ' Here "where" exists only if the first filter was added, so the connector depends
                ' on it. With Id_SedeGlobale = 1 the text becomes "where idsedelocale > 1 and
                ' idsedelocale > 1 and not idsedelocale = 1"; otherwise it becomes "where
                ' idsedelocale > 1 and not idsedelocale = 5".
                sSql = sSql & vbCrLf & If(Id_SedeGlobale = 1, " and ", " where ") & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            End If

            ' Source rows are read through CnS, opened on StringaSynchro just above, while writes
            ' in the loop go through cn. The unqualified table name is therefore resolved by each
            ' connection's own database.
            rrcd0.Open(sSql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd0.EOF = False Then
                ImportaParziale.Comunica.Text = "indirizzomail"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                ' The cursor moves to the end before RecordCount is read so the count covers every
                ' row, then returns to the start. With Maximum 100 and 8 rows, i = 12.5, so the
                ' bar climbs 12.5, 25, … 100.
                rrcd0.MoveLast()
                i = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                sint = 0
                rrcd0.MoveFirst()

                ImportaParziale.ProgressBar1.Value = sint


            End If
            ' Because the State test comes first, the loop is skipped when rrcd0 failed to open
            ' and the error handler resumed past it. Without it, EOF would be read on a closed
            ' recordset.
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF

                sSql = "select * from "
                sSql = sSql & vbCrLf & " indirizzomail"
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & "  ComodoAutoNumberSede =" & rrcd0.Fields("ComodoAutoNumberSede").Value
                ' For each source row, rrcd1 opens on the target with the same key. It is closed
                ' again before the next row, so it is free for the next Open.
                rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                ' An empty result means the key is new, so a row is appended. Otherwise the
                ' existing target row is overwritten with the source values; the copy acts as an
                ' upsert.
                If rrcd1.EOF = True Then
                    rrcd1.AddNew()
                End If
                rrcd1.Fields("IndirizzoMail").Value = rrcd0.Fields("IndirizzoMail").Value
                rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
                rrcd1.Fields("NomeCognome").Value = rrcd0.Fields("NomeCognome").Value
                rrcd1.Fields("Area").Value = rrcd0.Fields("Area").Value
                rrcd1.Fields("Includi").Value = rrcd0.Fields("Includi").Value
                rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value
                rrcd1.Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
                rrcd1.Update()
                ' If Update left the row still in edit mode, the pending changes are discarded so
                ' that Close can proceed.
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()
                ' The bar wraps to zero rather than exceeding Maximum. With Maximum 100 and 3
                ' rows, i ≈ 33.33; three steps reach about 99.99, so no wrap happens.
                If sint + i > ImportaParziale.ProgressBar1.Maximum Then
                    sint = 0
                End If
                sint = sint + i

                ImportaParziale.ProgressBar1.Value = sint


                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()

        End If
        ' The log entry is written whether the bulk insert or the row-by-row path ran.
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Indirizzi Mail", "")

        Exit Sub
' Any runtime error shows its message, then execution resumes at the statement after the failing
' one. The routine therefore carries on and still reaches AggiornaSynchro.
errorImport:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Same two-phase copy for info_amministrative, also keyed by ComodoAutoNumberSede and using
    ''' the same site filters. It copies eight columns, including IdInfo, Data, Montante and
    ''' Progressivo.
    ''' </summary>
    Public Sub Import_info_amministrative(ByRef DbOut As String, ByRef DbSource As String)
        Dim sint As Double
        Dim i As Double
        Dim Salto As Double

        On Error GoTo errorImport
        Err.Clear()
        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[info_amministrative] ("
        sSql = sSql & vbCrLf & "IdInfo"
        sSql = sSql & vbCrLf & " ,IdProgetto"
        sSql = sSql & vbCrLf & " ,Data"
        sSql = sSql & vbCrLf & " ,Note"
        sSql = sSql & vbCrLf & " ,Montante"
        sSql = sSql & vbCrLf & " ,Progressivo"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "IdInfo"
        sSql = sSql & vbCrLf & " ,IdProgetto"
        sSql = sSql & vbCrLf & " ,Data"
        sSql = sSql & vbCrLf & " ,Note"
        sSql = sSql & vbCrLf & " ,Montante"
        sSql = sSql & vbCrLf & " ,Progressivo"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[info_amministrative]"
        sSql = sSql & vbCrLf & " where "
        If Id_SedeGlobale = 1 Then
            sSql = sSql & vbCrLf & " idsedelocale > 1 "
            sSql = sSql & vbCrLf & " and "
        End If
        If Is_Coordinamento = True And Id_SedeGlobale <> id_sede Then
            sSql = sSql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            sSql = sSql & vbCrLf & " and "
        End If

        sSql = sSql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[info_amministrative]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " ComodoAutoNumberSede = [" & DbSource & "].[dbo].[info_amministrative].ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & ")"

        ' Executes the assembled INSERT; errorImp, tested next, decides whether the fallback loop
        ' runs.
        CreaEseguiSpImport(sSql)

        If errorImp = True Then

            CnS.Open(StringaSynchro)

            ' As in the mail routine, the Id_SedeGlobale = 1 and coordination filters of the bulk
            ' insert apply in the fallback.
            sSql = "select * from info_amministrative"
            If Id_SedeGlobale = 1 Then
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " idsedelocale > 1 "
            End If
            If Is_Coordinamento = True And Id_SedeGlobale <> id_sede Then
                sSql = sSql & vbCrLf & If(Id_SedeGlobale = 1, " and ", " where ") & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            End If

            rrcd0.Open(sSql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd0.EOF = False Then
                ImportaParziale.Comunica.Text = "info_amministrative"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                i = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                sint = 0
                rrcd0.MoveFirst()

                ImportaParziale.ProgressBar1.Value = sint


            End If
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF

                sSql = "select * from "
                sSql = sSql & vbCrLf & " info_amministrative"
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " ComodoAutoNumberSede = " & rrcd0.Fields("ComodoAutoNumberSede").Value
                ' Each source row reopens rrcd1 on cn, filtered by the numeric key concatenated
                ' straight into the text.
                rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF = True Then
                    rrcd1.AddNew()
                End If
                rrcd1.Fields("IdInfo").Value = rrcd0.Fields("IdInfo").Value
                rrcd1.Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
                rrcd1.Fields("data").Value = rrcd0.Fields("data").Value
                rrcd1.Fields("Note").Value = rrcd0.Fields("Note").Value
                rrcd1.Fields("Montante").Value = rrcd0.Fields("Montante").Value
                rrcd1.Fields("Progressivo").Value = rrcd0.Fields("Progressivo").Value
                rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
                ' The fields are written in one Update per row, whether the row was appended or
                ' already existed.
                rrcd1.Update()
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()
                If sint + i > ImportaParziale.ProgressBar1.Maximum Then
                    sint = 0
                End If
                sint = sint + i

                ImportaParziale.ProgressBar1.Value = sint


                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()

        End If
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Progetti - Info Amministrative", "")

        Exit Sub
errorImport:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Copies NaturaServizi, whose only column is Descrizione, which also serves as the key. No
    ''' site filter applies, so every source row whose description is missing from the target is
    ''' inserted.
    ''' </summary>
    Public Sub Import_NaturaServizi(ByRef DbOut As String, ByRef DbSource As String)
        Dim sint As Double
        Dim i As Double
        Dim Salto As Double

        On Error GoTo errorImport
        Err.Clear()
        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[NaturaServizi] ("
        sSql = sSql & vbCrLf & "Descrizione"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "Descrizione"
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[NaturaServizi]"
        ' Nothing sits between "where" and NOT EXISTS here, so the guard is the whole predicate.
        sSql = sSql & vbCrLf & " where "

        sSql = sSql & vbCrLf & " NOT Exists ( select Descrizione  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[NaturaServizi]"
        sSql = sSql & vbCrLf & " where "
        ' Duplicates are judged by equal Descrizione text, not by an id.
        sSql = sSql & vbCrLf & " Descrizione = [" & DbSource & "].[dbo].[NaturaServizi].Descrizione"
        sSql = sSql & vbCrLf & ")"

        CreaEseguiSpImport(sSql)

        If errorImp = True Then

            CnS.Open(StringaSynchro)

            sSql = "select * from NaturaServizi"

            rrcd0.Open(sSql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd0.EOF = False Then
                ImportaParziale.Comunica.Text = "NaturaServizi"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                i = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                sint = 0
                rrcd0.MoveFirst()

                ImportaParziale.ProgressBar1.Value = sint


            End If
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF

                sSql = "select * from "
                sSql = sSql & vbCrLf & " NaturaServizi"
                sSql = sSql & vbCrLf & " where "
                ' The fallback finds the matching target row with LIKE against the value returned
                ' by Controlla_Likestringa, rather than with the equality test used in the bulk
                ' insert. If no row matches, a new one is appended.
                sSql = sSql & vbCrLf & " Descrizione like '" & Controlla_Likestringa(rrcd0.Fields("descrizione").Value) & "'"
                rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF = True Then
                    rrcd1.AddNew()
                End If
                ' Only the description is written, so for an existing match the row is rewritten
                ' with the source text.
                rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value
                rrcd1.Update()
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()
                If sint + i > ImportaParziale.ProgressBar1.Maximum Then
                    sint = 0
                End If
                sint = sint + i

                ImportaParziale.ProgressBar1.Value = sint


                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()

        End If
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Progetti - Natura Servizi", "")

        Exit Sub
errorImport:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Copies NotaDescrizone rows keyed by IdNota, limited to idnota values above a fixed numeric
    ''' threshold.
    ''' </summary>
    Public Sub Import_NotaDescrizone(ByRef DbOut As String, ByRef DbSource As String)
        Dim sint As Double
        Dim i As Double
        Dim Salto As Double

        On Error GoTo errorImport
        Err.Clear()
        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[NotaDescrizone] ("
        sSql = sSql & vbCrLf & "IdNota"
        sSql = sSql & vbCrLf & " ,descrizione"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "IdNota"
        sSql = sSql & vbCrLf & " ,descrizione"

        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[NotaDescrizone]"
        sSql = sSql & vbCrLf & " where "
        ' The threshold is concatenated into the SQL as a number, and the "and" after it joins the
        ' NOT EXISTS guard.
        sSql = sSql & vbCrLf & " idnota  > " & 19999999999.0
        sSql = sSql & vbCrLf & " and "

        sSql = sSql & vbCrLf & " NOT Exists ( select IdNota  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[NotaDescrizone]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IdNota = [" & DbSource & "].[dbo].[NotaDescrizone].IdNota"
        sSql = sSql & vbCrLf & ")"

        CreaEseguiSpImport(sSql)

        If errorImp = True Then

            CnS.Open(StringaSynchro)

            sSql = "select * from NotaDescrizone"

            sSql = sSql & vbCrLf & " where "
            ' The fallback reads with the same idnota threshold as the bulk insert, so both paths
            ' cover the same rows.
            sSql = sSql & vbCrLf & " idnota  > " & 19999999999.0


            rrcd0.Open(sSql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd0.EOF = False Then
                ImportaParziale.Comunica.Text = "NotaDescrizone"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                i = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                sint = 0
                rrcd0.MoveFirst()

                ImportaParziale.ProgressBar1.Value = sint


            End If
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF

                sSql = "select * from "
                sSql = sSql & vbCrLf & " NotaDescrizone"
                sSql = sSql & vbCrLf & " where "
                ' The target row is looked up by the source IdNota; if none exists, a new row is
                ' appended with that IdNota.
                sSql = sSql & vbCrLf & " IdNota = " & rrcd0.Fields("IDNota").Value
                rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF = True Then
                    rrcd1.AddNew()
                End If
                rrcd1.Fields("IDNota").Value = rrcd0.Fields("IDNota").Value
                rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value
                rrcd1.Update()
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()
                If sint + i > ImportaParziale.ProgressBar1.Maximum Then
                    sint = 0
                End If
                sint = sint + i

                ImportaParziale.ProgressBar1.Value = sint


                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()

        End If
        ' The log label differs per routine and records which table was imported into DbOut.
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Note Debito - Descrizione", "")

        Exit Sub
errorImport:
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Module
