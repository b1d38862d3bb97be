' Copies area tables from a source database into a target one in two passes. First an INSERT ...
' SELECT with a NOT EXISTS test, built as text between [DbSource] and [DbOut], adds the source
' rows whose key the target lacks, and the text is handed to CreaEseguiSpImport; for AreeStati a
' DELETE can also drop target rows that the source lacks. Then rows read into rrcd0 through CnS,
' opened with StringaSynchro, are upserted one at a time through rrcd1 on cn, while the
' ImportaParziale form shows the table name and a progress bar. Ssql, CnS, rrcd0 and rrcd1 are
' shared at module level, so they must be closed on entry and two imports must not run at the same
' time. A run that completes records a line through AggiornaSynchro with IdSource.
Partial Module ImportaInHq1

    Public Sub Import_AreeGeografiche(ByRef DbOut As String, ByRef DbSource As String)
        Exit Sub

        On Error GoTo L1
        Err.Clear()

        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[AreeGeografiche] ("
        Ssql = Ssql & vbCrLf & "IdAreaGeo"
        Ssql = Ssql & vbCrLf & " , Descrizione "
        Ssql = Ssql & vbCrLf & " , IdSedePrincipale "
        Ssql = Ssql & vbCrLf & " , IdSede "
        Ssql = Ssql & vbCrLf & " , idstatoCoordinamento "
        Ssql = Ssql & vbCrLf & " , Coordinamento "
        Ssql = Ssql & vbCrLf & " , idstatoSede"
        Ssql = Ssql & vbCrLf & " , Sede "
        Ssql = Ssql & vbCrLf & " , idDipendenza"
        Ssql = Ssql & vbCrLf & " , Dipendenza"
        Ssql = Ssql & vbCrLf & " , idstatoDipendenza"
        Ssql = Ssql & vbCrLf & " , ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " , IdSedelocale "
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdAreaGeo"
        Ssql = Ssql & vbCrLf & " , Descrizione "
        Ssql = Ssql & vbCrLf & " , IdSedePrincipale "
        Ssql = Ssql & vbCrLf & " , IdSede "
        Ssql = Ssql & vbCrLf & " , idstatoCoordinamento "
        Ssql = Ssql & vbCrLf & " , Coordinamento "
        Ssql = Ssql & vbCrLf & " , idstatoSede"
        Ssql = Ssql & vbCrLf & " , Sede "
        Ssql = Ssql & vbCrLf & " , idDipendenza"
        Ssql = Ssql & vbCrLf & " , Dipendenza"
        Ssql = Ssql & vbCrLf & " , idstatoDipendenza"
        Ssql = Ssql & vbCrLf & " , ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " , IdSedelocale "
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[AreeGeografiche]"
        Ssql = Ssql & vbCrLf & " where "
        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1"
            Ssql = Ssql & vbCrLf & " and "
        End If
        If F_Coordinamento(Id_SedeGlobale) And Not Id_SedeGlobale = Id_sede Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            Ssql = Ssql & vbCrLf & " and "
        End If

        Ssql = Ssql & vbCrLf & " NOT Exists ( select IdSedePrincipale  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[AreeGeografiche]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IdSedePrincipale = [" & DbSource & "].[dbo].[AreeGeografiche].IdSedePrincipale"
        Ssql = Ssql & vbCrLf & " AND "
        Ssql = Ssql & vbCrLf & " IdSede = [" & DbSource & "].[dbo].[AreeGeografiche].IdSede"
        Ssql = Ssql & vbCrLf & " AND "
        Ssql = Ssql & vbCrLf & " IdAreaGeo = [" & DbSource & "].[dbo].[AreeGeografiche].IdAreaGeo"
        Ssql = Ssql & vbCrLf & ")"
        CreaEseguiSpImport(Ssql)

        CnS.Open(StringaSynchro)
        Ssql = "select * from AreeGeografiche"
        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " idsedelocale > 1"
        End If
        If F_Coordinamento(Id_SedeGlobale) And Not Id_SedeGlobale = Id_sede Then
            Ssql = Ssql & vbCrLf & " where idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
        End If

        rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        Dim singola_barra As Double
        Dim conta_barre As Double
        If Not rrcd0.EOF Then
            ImportaParziale.Comunica.Text = "AreeGeografiche"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            rrcd0.MoveLast()

            singola_barra = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            conta_barre = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = conta_barre

        End If
        Do While Not rrcd0.EOF

            Ssql = "select * from "
            Ssql = Ssql & vbCrLf & " AreeGeografiche"
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " ComodoAutoNumberSede = " & rrcd0.Fields("ComodoAutoNumberSede").Value
            rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd1.EOF Then
                rrcd1.AddNew()
            End If


            rrcd1.Fields("IdAreaGeo").Value = rrcd0.Fields("IdAreaGeo").Value
            rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value
            rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value
            rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
            rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
            rrcd1.Fields("IdSedePrincipale").Value = rrcd0.Fields("IdSedePrincipale").Value

            rrcd1.Update()
            rrcd1.Close()
            If conta_barre + singola_barra > ImportaParziale.ProgressBar1.Maximum Then
                conta_barre = 0
            End If
            conta_barre = conta_barre + singola_barra

            ImportaParziale.ProgressBar1.Value = conta_barre


            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        CnS.Close()
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Aree Geografiche", "")
        Exit Sub
L1:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Pairs are keyed by (IdAreaGeo, IdSede) in both passes. The set insert skips a pair the
    ''' target already has, and the row pass then rewrites the local match, so an existing pair
    ''' still receives the source DataInvio. Every source row is read, with no filter on
    ''' Id_SedeGlobale.
    ''' </summary>
    Public Sub Import_AreeGeograficheSede(ByRef DbOut As String, ByRef DbSource As String)
        ' singola_barra is the bar amount for one row and conta_barre the running total; both stay
        ' 0 when the source table is empty.
        Dim singola_barra As Double
        Dim conta_barre As Double

        ' On any error the message is shown, the open recordsets and CnS are closed, and the
        ' import stops without writing the final log entry.
        On Error GoTo L0
        Err.Clear()

        Ssql = ""
        ' DbOut and DbSource are placed inside square brackets as database names, so they must be
        ' bare names. The subquery correlates on the source table's three-part name. Example:
        ' source pairs (1,10) and (2,10) against target (1,10) insert only (2,10).
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[AreeGeograficheSede] ("
        Ssql = Ssql & vbCrLf & "IdAreaGeo"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,DataInvio"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdAreaGeo"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,DataInvio"
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[AreeGeograficheSede]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " NOT Exists ( select IdAreaGeo  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[AreeGeograficheSede]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IdAreaGeo = [" & DbSource & "].[dbo].[AreeGeograficheSede].IdAreaGeo"
        Ssql = Ssql & vbCrLf & " and "
        Ssql = Ssql & vbCrLf & " IdSede = [" & DbSource & "].[dbo].[AreeGeograficheSede].IdSede"
        Ssql = Ssql & vbCrLf & ")"
        CreaEseguiSpImport(Ssql)

        ' CnS stays open until the end of the loop; ADO raises an error when Open is called on a
        ' connection that is already open, which sends control to L0.
        CnS.Open(StringaSynchro)
        Ssql = "select * from AreeGeograficheSede"
        rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If Not rrcd0.EOF Then
            ImportaParziale.Comunica.Text = "AreeGeograficheSede"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            ' MoveLast before RecordCount is read lets the keyset cursor report the full count,
            ' and MoveFirst rewinds for the loop. With a Maximum of 100 and 8 rows, each row adds
            ' 12.5. On an empty table this block is skipped and the loop never runs.
            rrcd0.MoveLast()

            singola_barra = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            conta_barre = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = conta_barre

        End If
        Do While Not rrcd0.EOF

            Ssql = "select * from "
            Ssql = Ssql & vbCrLf & " AreeGeograficheSede"
            Ssql = Ssql & vbCrLf & " where "
            ' Local rows are matched by (IdAreaGeo, IdSede): if none matches a row is added, otherwise
            ' the match is overwritten with the source values.
            Ssql = Ssql & vbCrLf & " IdAreaGeo = " & rrcd0.Fields("IdAreaGeo").Value
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " IdSede = " & rrcd0.Fields("IdSede").Value
            rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd1.EOF Then
                rrcd1.AddNew()
            End If


            rrcd1.Fields("IdAreaGeo").Value = rrcd0.Fields("IdAreaGeo").Value
            rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value
            rrcd1.Fields("DataInvio").Value = rrcd0.Fields("DataInvio").Value

            rrcd1.Update()
            rrcd1.Close()
            ' If the next step would pass Maximum, the bar restarts from zero, because a
            ' ProgressBar rejects a Value above Maximum. With 8 rows at 12.5 the eighth step lands
            ' on exactly 100, which is not greater, so no reset happens.
            If conta_barre + singola_barra > ImportaParziale.ProgressBar1.Maximum Then
                conta_barre = 0
            End If
            conta_barre = conta_barre + singola_barra

            ' Value is an Integer, so the Double total is rounded when it is assigned.
            ImportaParziale.ProgressBar1.Value = conta_barre


            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        CnS.Close()
        ' This line is reached only when no error was raised. The message embeds the target name,
        ' so DbOut "X" gives "Import in X Sede Area Geografica".
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Sede Area Geografica", "")
        Exit Sub
L0:
        MsgBox(Err.Description)
        ChiudiRecordsetImportHq1()
    End Sub


    ''' <summary>
    ''' Codice is the key. The set insert adds the source codes that [DbOut] lacks, and the row pass
    ''' runs only under the Id_SedeGlobale test below. The handler at L0 shows the message and
    ''' resumes with the next statement, so a failing step does not stop the import and
    ''' AggiornaSynchro is still called.
    ''' </summary>
    Public Sub Import_AreeProgetti(ByRef DbOut As String, ByRef DbSource As String)
        Dim singola_barra As Double
        Dim conta_barre As Double

        On Error GoTo L0
        Err.Clear()

        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[AreeProgetti] ("
        Ssql = Ssql & vbCrLf & "Codice"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "Codice"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[AreeProgetti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " NOT Exists ( select Codice  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[AreeProgetti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Codice = [" & DbSource & "].[dbo].[AreeProgetti].Codice"
        Ssql = Ssql & vbCrLf & ")"
        CreaEseguiSpImport(Ssql)


        ' And binds tighter than Or. The row pass therefore runs when Id_SedeGlobale is not 1, or
        ' when F_Coordinamento(Id_SedeGlobale) holds and Id_SedeGlobale differs from id_sede. When
        ' Id_SedeGlobale is 1 and that second pair fails, only the set insert takes place.
        If Not Id_SedeGlobale = 1 _
            Or F_Coordinamento(Id_SedeGlobale) _
            And Not Id_SedeGlobale = id_sede Then

            CnS.Open(StringaSynchro)
            Ssql = "select * from AreeProgetti"
            rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "AreeProgetti"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()

                singola_barra = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                conta_barre = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = conta_barre

            End If
            ' AndAlso keeps EOF from being read while rrcd0 is closed, which is its state when its
            ' Open failed and Resume Next carried on past it.
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF

                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " AreeProgetti"
                Ssql = Ssql & vbCrLf & " where "
                ' Codice is matched with LIKE as a quoted string after passing through
                ' Controlla_Likestringa. If several local rows match, the cursor sits on the first
                ' one and only that row is overwritten.
                Ssql = Ssql & vbCrLf & " Codice like '" & Controlla_Likestringa(rrcd0.Fields("Codice").Value) & "'"
                rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If


                rrcd1.Fields("Codice").Value = rrcd0.Fields("Codice").Value
                rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value
                rrcd1.Update()
                rrcd1.Close()
                ' This is the same wrap rule as in the Sede import: the total resets to zero only
                ' when one more step would pass Maximum.
                If conta_barre + singola_barra > ImportaParziale.ProgressBar1.Maximum Then
                    conta_barre = 0
                End If
                conta_barre = conta_barre + singola_barra

                ImportaParziale.ProgressBar1.Value = conta_barre


                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If

        ' This runs whether or not the row pass took place, and, because of Resume Next, also
        ' after errors.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Aree Attività", "")
        Exit Sub
L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' Mirrors the (IdStato, Idsede) pairs of the source. The method inserts the missing pairs,
    ''' deletes extra pairs under a condition, then upserts each source row through cn. Errors go to
    ''' L0, which shows the message and calls ChiudiRecordsetImportHq1 without logging the run.
    ''' </summary>
    Public Sub Import_AreeStati(ByRef DbOut As String, ByRef DbSource As String)
        Dim singola_barra As Double
        Dim conta_barre As Double

        On Error GoTo L0
        Err.Clear()

        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[AreeStati] ("
        Ssql = Ssql & vbCrLf & "IdStato"
        Ssql = Ssql & vbCrLf & " ,Idsede"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdStato"
        Ssql = Ssql & vbCrLf & " ,Idsede"
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[AreeStati]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " NOT Exists ( select IdStato  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[AreeStati]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IdStato = [" & DbSource & "].[dbo].[AreeStati].IdStato"
        Ssql = Ssql & vbCrLf & " and "
        Ssql = Ssql & vbCrLf & " Idsede = [" & DbSource & "].[dbo].[AreeStati].Idsede"
        Ssql = Ssql & vbCrLf & ")"
        CreaEseguiSpImport(Ssql)

        ' Here the second term requires Id_SedeGlobale to equal Id_sede. With And above Or, the
        ' delete runs when Id_SedeGlobale is not 1, or when F_Coordinamento holds and the two
        ' values are equal.
        If Not Id_SedeGlobale = 1 Or F_Coordinamento(Id_SedeGlobale) And Id_SedeGlobale = Id_sede Then
            ' Removes target pairs that have no match in the source, so together with the insert
            ' above the target ends up holding exactly the source's pairs. Example: target
            ' (1,2),(3,4) and source (1,2),(5,6); the insert adds (5,6) and this statement deletes
            ' (3,4).
            Ssql = "DELETE FROM [" & DbOut & "].[dbo].[AreeStati] "
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " NOT Exists ( select IdStato  "
            Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[AreeStati]"
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " IdStato = [" & DbOut & "].[dbo].[AreeStati].IdStato"
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " Idsede = [" & DbOut & "].[dbo].[AreeStati].Idsede"
            Ssql = Ssql & vbCrLf & ")"
            CreaEseguiSpImport(Ssql)
        End If

        ' Unlike the delete, the row pass always runs and reads every source row, with no filter.
        CnS.Open(StringaSynchro)
        Ssql = "select * from AreeStati"
        rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        If Not rrcd0.EOF Then
            ImportaParziale.Comunica.Text = "AreeStati"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            rrcd0.MoveLast()

            singola_barra = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            conta_barre = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = conta_barre

        End If
        ' As in Import_AreeProgetti, AndAlso skips the EOF read when rrcd0 is not open.
        Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF

            Ssql = "select * from "
            Ssql = Ssql & vbCrLf & " AreeStati"
            Ssql = Ssql & vbCrLf & " where "
            ' Both keys are joined in unquoted, so they must be numeric; a Null key leaves
            ' "IdStato = " incomplete, the open fails, and the error handler reports it and stops
            ' the import.
            Ssql = Ssql & vbCrLf & " IdStato = " & rrcd0.Fields("IdStato").Value
            Ssql = Ssql & vbCrLf & " and "
            Ssql = Ssql & vbCrLf & " idsede = " & rrcd0.Fields("idsede").Value
            rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' A missing pair gets a new row through AddNew. An existing row is assigned only its
            ' own key values, so its contents stay the same, but Update still runs.
            If rrcd1.EOF Then
                rrcd1.AddNew()
            End If


            rrcd1.Fields("IdStato").Value = rrcd0.Fields("IdStato").Value
            rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value

            rrcd1.Update()
            rrcd1.Close()
            ' The progress scheme is the same as in the Sede import: Maximum divided by the row
            ' count gives each step, and the total wraps to zero only when a step would pass
            ' Maximum.
            If conta_barre + singola_barra > ImportaParziale.ProgressBar1.Maximum Then
                conta_barre = 0
            End If
            conta_barre = conta_barre + singola_barra

            ImportaParziale.ProgressBar1.Value = conta_barre


            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        CnS.Close()
        ' Logged only when no error was raised, since L0 leaves the sub without resuming.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Aree e Stati", "")
        Exit Sub
L0:
        MsgBox(Err.Description)
        ChiudiRecordsetImportHq1()
    End Sub


End Module
