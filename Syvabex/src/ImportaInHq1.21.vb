' Copies three tables (CespitiConservazione, CespitiGareOfferte and CespitiOfferte) from the
' database named by DbSource into the one named by DbOut. Each sub builds one INSERT ... SELECT
' that copies only source rows whose ComodoAutoNumberSede is not yet in the target, and passes it
' to CreaEseguiSpImport. If errorImp is True afterwards, the sub copies row by row through ADO
' recordsets instead, keyed on ComodoAutoNumberSede, and reports progress on the ImportaParziale
' form. The subs share the module-level Ssql, rrcd0, rrcd1, CnS and cn objects, so each must close
' what it opens before the next runs. Each sub ends by logging the step through AggiornaSynchro.
Imports System.Data.SqlClient
Imports System.Data.Sql


Partial Module ImportaInHq1

    ''' <summary>
    ''' Copies CespitiConservazione for every site, in both the set-based and the row-by-row path;
    ''' DbOut and DbSource are used only as bracketed database names in three-part table names.
    ''' </summary>
    Public Sub Import_CespitiConservazione(ByRef DbOut As String, ByRef DbSource As String)

        ' Any runtime error shows its message and resumes at the statement after the failing one,
        ' so one bad row neither ends the loop nor skips the AggiornaSynchro call.
        On Error GoTo errori
        Err.Clear()

        ' Every fragment is prefixed with vbCrLf, so the statement starts with a line break that
        ' SQL Server treats as whitespace.
        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[CespitiConservazione] ("

        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "

        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"

        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[CespitiConservazione]"
        Ssql = Ssql & vbCrLf & " where "

        ' The correlated NOT EXISTS skips source rows whose key is already in the target, so
        ' rerunning the import adds nothing twice; for example, source keys 5, 6 and 7 against
        ' target key 6 insert only 5 and 7, and existing target rows are never updated by this
        ' path.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[CespitiConservazione]"
        Ssql = Ssql & vbCrLf & " where "
        ' The outer FROM has no alias, so the subquery refers to the outer row through the full
        ' three-part source table name.
        Ssql = Ssql & vbCrLf & " ComodoAutoNumberSede = [" & DbSource & "].[dbo].[CespitiConservazione].ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & ")"

        ' errorImp is read right after this call; only when it is True does the row-by-row copy
        ' run.
        CreaEseguiSpImport(Ssql)
        If errorImp = True Then

            ' The fallback reads through CnS (StringaSynchro) and writes through cn. As in the
            ' bulk INSERT, the source rows are not filtered by IdSedeLocale.
            CnS.Open(StringaSynchro)

            Ssql = "select * from CespitiConservazione"
            ' A keyset cursor is used so that RecordCount gives a real count after MoveLast.
            rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            Dim avanza As Double
            Dim Progresso As Double
            ' On an empty source the setup is skipped, avanza stays 0 and the loop below never
            ' runs.
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "CespitiConservazione"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                ' The progress step spreads the bar across all rows; with Maximum 100 and 8 rows
                ' each row adds 12.5, and the Double is rounded to a whole number when assigned to
                ' Value.
                avanza = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                Progresso = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = Progresso
            End If

            ' The State check stops the loop cleanly if the earlier Open failed and execution
            ' resumed past it.
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " CespitiConservazione"
                Ssql = Ssql & vbCrLf & " where "
                ' The key value is concatenated without quotes, so the lookup parses only while
                ' ComodoAutoNumberSede is numeric.
                Ssql = Ssql & vbCrLf & " ComodoAutoNumberSede = " & rrcd0.Fields("ComodoAutoNumberSede").Value
                ' rrcd1 reads the target through cn; a match is overwritten with the source values
                ' and a miss becomes a new row, so unlike the INSERT this path also refreshes
                ' existing rows.
                rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If

                rrcd1.Fields("id").Value = rrcd0.Fields("id").Value
                rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value
                rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
                rrcd1.Update()
                ' rrcd1 is closed every pass because the next row reopens it with a different
                ' query.
                rrcd1.Close()

                ' Resets to 0 before a step that would go past Maximum, since a ProgressBar
                ' rejects a Value above Maximum; floating-point sums of steps such as 33.33 can
                ' drift just over the limit.
                If Progresso + avanza > ImportaParziale.ProgressBar1.Maximum Then
                    Progresso = 0
                End If
                Progresso = Progresso + avanza
                ImportaParziale.ProgressBar1.Value = Progresso
                rrcd0.MoveNext()

            Loop
            ' Closing the recordset and the connection leaves the shared objects free for the next
            ' import to open again.
            rrcd0.Close()
            CnS.Close()

        End If

        ' Runs after either path, recording the step against IdSource with a description naming
        ' the target database.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Cespiti Tabella di Base Stato di Conservazione", "")
        ' Keeps normal flow out of the error handler below.
        Exit Sub
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Copies CespitiGareOfferte, limited to rows whose IdSedeLocale equals C_Sede in both the
    ''' set-based and the row-by-row path.
    ''' </summary>
    Public Sub Import_CespitiGareOfferte(ByRef DbOut As String, ByRef DbSource As String, ByRef C_Sede As Double)

        On Error GoTo errori
        Err.Clear()

        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[CespitiGareOfferte] ("

        Ssql = Ssql & vbCrLf & "IdCespite"
        Ssql = Ssql & vbCrLf & " ,IdTipoOfferta"
        Ssql = Ssql & vbCrLf & " ,DataAvvio"
        Ssql = Ssql & vbCrLf & " ,Chiusa"
        Ssql = Ssql & vbCrLf & " ,DataFine"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,Importo"
        Ssql = Ssql & vbCrLf & " ,Euro"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "

        Ssql = Ssql & vbCrLf & "IdCespite"
        Ssql = Ssql & vbCrLf & " ,IdTipoOfferta"
        Ssql = Ssql & vbCrLf & " ,DataAvvio"
        Ssql = Ssql & vbCrLf & " ,Chiusa"
        Ssql = Ssql & vbCrLf & " ,DataFine"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,Importo"
        Ssql = Ssql & vbCrLf & " ,Euro"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"

        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[CespitiGareOfferte]"
        Ssql = Ssql & vbCrLf & " where "

        ' C_Sede is concatenated as text; a whole value such as 3 produces "IdSedeLocale =3".
        Ssql = Ssql & vbCrLf & " IdSedeLocale =" & C_Sede

        ' A source row is copied only when it belongs to the site and its key is not yet in the
        ' target.
        Ssql = Ssql & vbCrLf & " and "

        Ssql = Ssql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[CespitiGareOfferte]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " ComodoAutoNumberSede = [" & DbSource & "].[dbo].[CespitiGareOfferte].ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpImport(Ssql)
        If errorImp = True Then

            CnS.Open(StringaSynchro)

            Ssql = "select * from CespitiGareOfferte"
            ' The fallback applies the same site filter, so both paths cover the same source rows.
            Ssql = Ssql & vbCrLf & " where IdSedeLocale =" & C_Sede
            rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            Dim avanza As Double
            Dim Progresso As Double
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "CespitiGareOfferte"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                avanza = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                Progresso = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = Progresso
            End If

            ' This loop checks only EOF, with no check of the recordset State.
            Do While Not rrcd0.EOF
                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " CespitiGareOfferte"
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " ComodoAutoNumberSede = " & rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If

                ' Every column is copied as stored, with no conversion between Importo and Euro.
                rrcd1.Fields("IdCespite").Value = rrcd0.Fields("IdCespite").Value
                rrcd1.Fields("IdTipoOfferta").Value = rrcd0.Fields("IdTipoOfferta").Value
                rrcd1.Fields("DataAvvio").Value = rrcd0.Fields("DataAvvio").Value
                rrcd1.Fields("Chiusa").Value = rrcd0.Fields("Chiusa").Value
                rrcd1.Fields("DataFine").Value = rrcd0.Fields("DataFine").Value
                rrcd1.Fields("Description").Value = rrcd0.Fields("Description").Value
                rrcd1.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                rrcd1.Fields("importo").Value = rrcd0.Fields("importo").Value
                rrcd1.Fields("Euro").Value = rrcd0.Fields("Euro").Value
                rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
                rrcd1.Update()
                rrcd1.Close()

                If Progresso + avanza > ImportaParziale.ProgressBar1.Maximum Then
                    Progresso = 0
                End If
                Progresso = Progresso + avanza
                ImportaParziale.ProgressBar1.Value = Progresso
                rrcd0.MoveNext()

            Loop
            rrcd0.Close()
            CnS.Close()

        End If

        ' The log text names this step as tender offers, separating it from the received-offers
        ' step below.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Cespiti - Offerte Gare", "")
        Exit Sub
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' Copies CespitiOfferte for site C_Sede the same way as the tender-offer import, plus the
    ''' contact, offer date and approval columns.
    ''' </summary>
    Public Sub Import_CespitiOfferte(ByRef DbOut As String, ByRef DbSource As String, ByRef C_Sede As Double)

        On Error GoTo errori
        Err.Clear()

        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[CespitiOfferte] ("

        Ssql = Ssql & vbCrLf & "IdCespite"
        Ssql = Ssql & vbCrLf & " ,IdTipoOfferta"
        Ssql = Ssql & vbCrLf & " ,IDContatto"
        Ssql = Ssql & vbCrLf & " ,DataOfferta"
        Ssql = Ssql & vbCrLf & " ,Approvata"
        Ssql = Ssql & vbCrLf & " ,DataApprovazione"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,Importo"
        Ssql = Ssql & vbCrLf & " ,Euro"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "

        Ssql = Ssql & vbCrLf & "IdCespite"
        Ssql = Ssql & vbCrLf & " ,IdTipoOfferta"
        Ssql = Ssql & vbCrLf & " ,IDContatto"
        Ssql = Ssql & vbCrLf & " ,DataOfferta"
        Ssql = Ssql & vbCrLf & " ,Approvata"
        Ssql = Ssql & vbCrLf & " ,DataApprovazione"
        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,Importo"
        Ssql = Ssql & vbCrLf & " ,Euro"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"

        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[CespitiOfferte]"
        Ssql = Ssql & vbCrLf & " where "

        Ssql = Ssql & vbCrLf & " IdSedeLocale =" & C_Sede

        Ssql = Ssql & vbCrLf & " and "


        ' The same NOT EXISTS keying on ComodoAutoNumberSede keeps a rerun from duplicating offers
        ' already in the target.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede   "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[CespitiOfferte]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " ComodoAutoNumberSede = [" & DbSource & "].[dbo].[CespitiOfferte].ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpImport(Ssql)
        If errorImp = True Then

            CnS.Open(StringaSynchro)

            Ssql = "select * from CespitiOfferte"
            Ssql = Ssql & vbCrLf & " where IdSedeLocale =" & C_Sede
            ' Because the table name is unqualified, it resolves in whichever database
            ' StringaSynchro opens.
            rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            Dim avanza As Double
            Dim Progresso As Double
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "CespitiOfferte"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                avanza = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                Progresso = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = Progresso

            End If

            Do While Not rrcd0.EOF
                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " CespitiOfferte"
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " ComodoAutoNumberSede = " & rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If

                rrcd1.Fields("IdCespite").Value = rrcd0.Fields("IdCespite").Value
                rrcd1.Fields("IdTipoOfferta").Value = rrcd0.Fields("IdTipoOfferta").Value
                ' The spelling idContatto differs from IDContatto in the INSERT, but ADO matches
                ' field names regardless of case.
                rrcd1.Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
                rrcd1.Fields("DataOfferta").Value = rrcd0.Fields("DataOfferta").Value
                rrcd1.Fields("Approvata").Value = rrcd0.Fields("Approvata").Value
                rrcd1.Fields("DataApprovazione").Value = rrcd0.Fields("DataApprovazione").Value
                rrcd1.Fields("Description").Value = rrcd0.Fields("Description").Value
                rrcd1.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value
                rrcd1.Fields("importo").Value = rrcd0.Fields("importo").Value
                rrcd1.Fields("Euro").Value = rrcd0.Fields("Euro").Value
                rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
                rrcd1.Update()
                rrcd1.Close()

                ' Same wrap-around guard as in the other two imports, keeping Value within
                ' Maximum.
                If Progresso + avanza > ImportaParziale.ProgressBar1.Maximum Then
                    Progresso = 0
                End If
                Progresso = Progresso + avanza
                ImportaParziale.ProgressBar1.Value = Progresso
                rrcd0.MoveNext()

            Loop
            ' Closing here lets a later import reopen rrcd0 and CnS.
            rrcd0.Close()
            CnS.Close()

        End If

        ' Logged even when some rows failed, because the error handler resumes execution.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Cespiti - Offerte Ricevute", "")
        Exit Sub
errori:
        ' Errors surface only as a message box; the caller receives no error code.
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Module
