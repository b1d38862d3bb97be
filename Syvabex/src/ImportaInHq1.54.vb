' Copies currency and geographic-zone rows from a source database into the target database named
' by DbOut. Each routine first builds an INSERT ... SELECT with a NOT EXISTS guard and runs it
' through CreaEseguiSpImport. When the shared flag errorImp is true after that call, it copies row
' by row instead: it reads source rows through CnS (opened with StringaSynchro) into rrcd0 and
' writes each one through rrcd1 on cn, inserting or overwriting, while a progress bar on
' ImportaParziale advances. The routines share the module-level Ssql, rrcd0, rrcd1, CnS and cn,
' and both finish by calling AggiornaSynchro.
Imports ADODB

Partial Module ImportaInHq1

    ''' <summary>
    ''' Imports valuteLoco rows, treating the Id plus IdSede pair as the row's identity.
    ''' </summary>
    Sub Import_valuteLoco(ByRef DbOut As String, ByRef DbSource As String)
        Dim Passo As Double
        Dim Passo1 As Double
        On Error GoTo err_Import_valuteLoco

        Err.Clear()

        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[valuteLoco] ("

        Ssql = Ssql & vbCrLf & "Id"
        Ssql = Ssql & vbCrLf & " ,IdOld"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "Id"
        Ssql = Ssql & vbCrLf & " ,IdOld"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"

        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[valuteLoco]"

        Ssql = Ssql & vbCrLf & " where "

        ' With global site 1, rows whose idsedelocale is 1 or lower are skipped. The trailing
        ' "and" keeps the WHERE valid, because the NOT Exists condition always follows.
        If Identificasede.Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 "
            Ssql = Ssql & vbCrLf & " and "
        End If


        ' When the global site is a coordinating site other than Id_sede, that site's own rows are
        ' also excluded. This filter is ANDed with the previous one when both apply.
        If F_Coordinamento(Identificasede.Id_SedeGlobale) And Not Identificasede.Id_SedeGlobale = Id_sede Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Identificasede.Id_SedeGlobale
            Ssql = Ssql & vbCrLf & " and "
        End If

        ' Matching on both Id and IdSede means a rerun inserts only missing pairs. A row with the
        ' same Id under another IdSede is still inserted.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select ID  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[valuteLoco]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " ID = [" & DbSource & "].[dbo].[valuteLoco].Id"
        Ssql = Ssql & vbCrLf & " AND "
        Ssql = Ssql & vbCrLf & " IdSede = [" & DbSource & "].[dbo].[valuteLoco].IdSede"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpImport(Ssql)

        ' The row-by-row copy below runs only when errorImp is set.
        If errorImp Then

            CnS.Open(StringaSynchro)

            Ssql = "select * from valuteLoco"


            If Identificasede.Id_SedeGlobale = 1 Then
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " idsedelocale > 1"
            End If


            If F_Coordinamento(Identificasede.Id_SedeGlobale) And Not Identificasede.Id_SedeGlobale = Id_sede Then
                ' Chooses "and" if the site-1 filter already opened a WHERE, otherwise "where".
                ' For example, with global site 3 coordinating and Id_sede 5, the query becomes
                ' "select * from valuteLoco where idsedelocale > 1 and not idsedelocale = 3".
                Ssql = Ssql & vbCrLf & If(Identificasede.Id_SedeGlobale = 1, " and", " where") & " idsedelocale > 1 and not idsedelocale = " & Identificasede.Id_SedeGlobale
            End If

            rrcd0.Open(Ssql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not rrcd0.EOF Then

                With My.Forms.ImportaParziale

                    .Comunica.Text = "Valute Loco"
                    .Refresh()
                    .ProgressBar1.Visible = True

                    ' Moves to the end so RecordCount is filled in, then returns to the first row.
                    ' With Maximum 100 and 40 rows, each row advances the bar by 2.5.
                    rrcd0.MoveLast()

                    Passo1 = .ProgressBar1.Maximum / rrcd0.RecordCount

                    Passo = 0

                    rrcd0.MoveFirst()

                    .ProgressBar1.Value = Passo

                End With

            End If

            ' The loop also ends if rrcd0 is no longer open, not only at EOF.
            Do Until rrcd0.State <> ADODB.ObjectStateEnum.adStateOpen OrElse rrcd0.EOF

                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " valuteLoco"
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " ID = " & rrcd0.Fields("ID").Value
                Ssql = Ssql & vbCrLf & " AND "
                Ssql = Ssql & vbCrLf & " IDSede = " & rrcd0.Fields("IDSede").Value

                ' Looks up the target row by the same Id and IdSede pair. The values are
                ' concatenated unquoted, so they are expected to be numeric.
                rrcd1.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                ' Existing rows are overwritten in place. Otherwise a new row is added, so each
                ' pass acts as an upsert.
                If rrcd1.EOF Then

                    rrcd1.AddNew()

                End If

                'nuovo metodo
                rrcd1.Fields("id").Value = rrcd0.Fields("id").Value
                rrcd1.Fields("idold").Value = rrcd0.Fields("idold").Value
                rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value

                rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value
                rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value

                rrcd1.Update()

                rrcd1.Close()

                With My.Forms.ImportaParziale

                    ' Wraps the bar back to 0 when the next step would pass Maximum, so Value
                    ' stays in range despite fractional steps.
                    If Passo + Passo1 > .ProgressBar1.Maximum Then
                        Passo = 0
                    End If

                    Passo = Passo + Passo1

                    .ProgressBar1.Value = Passo

                End With

                rrcd0.MoveNext()

            Loop

            rrcd0.Close()

            CnS.Close()

        End If

        ' Records the step whether the bulk insert or the row-by-row path was used.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Valute Disponibili per Sede", "")

        Exit Sub
' Shows the error and resumes at the statement after the failing one, so a bad row does not end
' the loop.
err_Import_valuteLoco:

        MsgBox(Err.Description)
        Resume Next

    End Sub
    ''' <summary>
    ''' Imports geographic zones matched only by Descrizione; no Id is copied, so the target assigns
    ''' its own keys.
    ''' </summary>
    Sub Import_ZoneGeografiche(ByRef DbOut As String, ByRef DbSource As String)
        Dim Passo As Double
        Dim Passo1 As Double
        On Error GoTo err_Import_ZoneGeografiche

        Err.Clear()

        Ssql = ""

        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[ZoneGeografiche] ("

        Ssql = Ssql & vbCrLf & "Descrizione"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "Descrizione"

        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[ZoneGeografiche]"

        Ssql = Ssql & vbCrLf & " where "

        ' Skips descriptions already present in the target, so identical descriptions are not
        ' duplicated.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select Descrizione  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[ZoneGeografiche]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Descrizione = [" & DbSource & "].[dbo].[ZoneGeografiche].Descrizione"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpImport(Ssql)

        If errorImp Then

            CnS.Open(StringaSynchro)

            Ssql = "select * from ZoneGeografiche"

            rrcd0.Open(Ssql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

            If Not rrcd0.EOF Then

                With My.Forms.ImportaParziale

                    .Comunica.Text = "ZoneGeografiche"
                    .Refresh()
                    .ProgressBar1.Visible = True

                    rrcd0.MoveLast()

                    Passo1 = .ProgressBar1.Maximum / rrcd0.RecordCount

                    Passo = 0

                    rrcd0.MoveFirst()

                    .ProgressBar1.Value = Passo

                End With

            End If

            ' Unlike the currency loop, this one checks only EOF.
            Do Until rrcd0.EOF

                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " ZoneGeografiche"
                Ssql = Ssql & vbCrLf & " where "
                ' Matches by LIKE on the description passed through Controlla_Likestringa. A
                ' matching row just gets its description rewritten with the source value.
                Ssql = Ssql & vbCrLf & " Descrizione like '" & Controlla_Likestringa(rrcd0.Fields("descrizione").Value) & "'"

                rrcd1.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

                If rrcd1.EOF Then

                    rrcd1.AddNew()

                End If

                'nuovo metodo

                rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value

                rrcd1.Update()

                rrcd1.Close()

                With My.Forms.ImportaParziale

                    If Passo + Passo1 > .ProgressBar1.Maximum Then
                        Passo = 0
                    End If

                    Passo = Passo + Passo1

                    .ProgressBar1.Value = Passo

                End With

                rrcd0.MoveNext()

            Loop

            rrcd0.Close()

            CnS.Close()

        End If

        AggiornaSynchro(IdSource, "Import in " & DbOut & " Zone Geografiche", "")

        Exit Sub
' Same handling as the currency import: message, then continue with the next statement.
err_Import_ZoneGeografiche:

        MsgBox(Err.Description)
        Resume Next

    End Sub
End Module
