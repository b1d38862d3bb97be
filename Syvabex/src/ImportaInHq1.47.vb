' Copies project-related tables (report submissions, project–site links, reference terms and HQ
' timing) into the database named by DbOut, one public Sub per table, each following the same
' three steps. Each first passes CreaEseguiSpImport an INSERT…SELECT that adds rows from the
' DbSource database whose key is not already present, and two of them then delete rows on cn whose
' project no longer exists in progetti. When the site tests allow it, each then reads every row of
' the same table through CnS, opened on StringaSynchro, and writes it into cn, inserting or
' overwriting by key while advancing the ImportaParziale progress bar. The subs share the
' module-level Ssql, rrcd0, rrcd1, cn and CnS, so they must run one at a time, and each ends by
' recording the step with AggiornaSynchro.
Partial Module ImportaInHq1

' IN ORDINE ALFABETICO 

    Public Sub Import_ProgettiReports(ByRef DbOut As String, ByRef DbSource As String)

        ' Aq is the current progress-bar position and Passo the amount added per copied row; both
        ' are Double so fractional steps accumulate without rounding at each row.
        Dim Aq As Double
        Dim Passo As Double
        ' Any runtime error jumps to Errore, which shows the message and resumes at the statement
        ' after the failing one, so the later steps, AggiornaSynchro included, still run after a
        ' failure.
        On Error GoTo Errore

        Err.Clear()

        ' Ssql is module-level and reused by every step, so it is reset before the insert is
        ' built.
        Ssql = ""

        ' Both database names are spliced into three-part names, so the statement moves rows
        ' between databases on the same server; the column list here must match the SELECT list
        ' below in order and count.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[ProgettiReports] ("

        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,StartDate"
        Ssql = Ssql & vbCrLf & " ,EndDate"
        Ssql = Ssql & vbCrLf & " ,ReportDate"
        Ssql = Ssql & vbCrLf & " ,CashDate"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,Spent"
        Ssql = Ssql & vbCrLf & " ,SpentEuro"
        Ssql = Ssql & vbCrLf & " ,FundsRequest"
        Ssql = Ssql & vbCrLf & " ,CashRequest"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,StartDate"
        Ssql = Ssql & vbCrLf & " ,EndDate"
        Ssql = Ssql & vbCrLf & " ,ReportDate"
        Ssql = Ssql & vbCrLf & " ,CashDate"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,Spent"
        Ssql = Ssql & vbCrLf & " ,SpentEuro"
        Ssql = Ssql & vbCrLf & " ,FundsRequest"
        Ssql = Ssql & vbCrLf & " ,CashRequest"

        ' Only source rows whose (ID, ReportDate) pair is absent from the target are inserted, so
        ' a second run adds nothing; target rows that already exist are not changed by this
        ' statement.
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[ProgettiReports]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " NOT Exists ( select ID  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[ProgettiReports]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " ID = [" & DbSource & "].[dbo].[ProgettiReports].ID"
        Ssql = Ssql & vbCrLf & " and "
        Ssql = Ssql & vbCrLf & " ReportDate = [" & DbSource & "].[dbo].[ProgettiReports].ReportDate"
        Ssql = Ssql & vbCrLf & ")"


        ' The finished text is handed to CreaEseguiSpImport rather than executed on cn directly.
        CreaEseguiSpImport(Ssql)


        ' Unqualified names resolve in cn's current database; reports whose ID has no row in
        ' progetti are removed, so report rows for ID 12 disappear once project 12 is gone.
        Ssql = "DELETE FROM ProgettiReports "

        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " NOT Exists ( select Id  "
        Ssql = Ssql & vbCrLf & " from progetti "
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Id = ProgettiReports.Id"
        Ssql = Ssql & vbCrLf & ")"

        cn.Execute(Ssql)


        'Aggiunto 11/11/2016
        If Id_SedeGlobale <> 1 And Not (F_Coordinamento(Id_SedeGlobale) And Id_SedeGlobale = Id_sede) Then
            ' Reached when the global site is not 1 and is not a coordination site that is also
            ' the current site; And does not short-circuit, so F_Coordinamento is called even when
            ' Id_SedeGlobale is 1.
            CnS.Open(StringaSynchro)
            Ssql = "select * from ProgettiReports"

            ' A keyset cursor is used because the code below moves to the last row and back and
            ' reads RecordCount.
            rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If rrcd0.EOF = False Then


                ImportaParziale.Comunica.Text = "ProgettiReports"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                ' Moving to the end before reading RecordCount lets the count cover every row, and
                ' MoveFirst rewinds for the copy loop; for example Maximum 100 and 40 rows give
                ' Passo 2.5.
                rrcd0.MoveLast()
                Passo = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                Aq = 0
                rrcd0.MoveFirst()


                ImportaParziale.ProgressBar1.Value = Aq


            End If
            ' With no rows EOF is already true and the loop is skipped; the State test also stops
            ' it when rrcd0 did not open and the handler resumed past the Open.
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso rrcd0.EOF = False
                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " ProgettiReports"
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " ID = " & rrcd0!id
                Ssql = Ssql & vbCrLf & " and "
                ' The report is matched on both key columns, with the date turned into SQL text by
                ' StringaData; the lookup runs on cn, the target.
                Ssql = Ssql & vbCrLf & " ReportDate = " & StringaData(rrcd0!ReportDate)
                rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                ' No match means a new row is appended; otherwise the found row is overwritten, so
                ' this step also refreshes rows the earlier INSERT skipped.
                If rrcd1.EOF = True Then
                    rrcd1.AddNew()
                End If

                rrcd1!id = rrcd0!id
                rrcd1!StartDate = rrcd0!StartDate
                rrcd1!EndDate = rrcd0!EndDate
                rrcd1!ReportDate = rrcd0!ReportDate
                rrcd1!CashDate = rrcd0!CashDate
                rrcd1!IdValuta = rrcd0!IdValuta
                rrcd1!Spent = rrcd0!Spent
                rrcd1!SpentEuro = rrcd0!SpentEuro
                rrcd1!FundsRequest = rrcd0!FundsRequest
                rrcd1!CashRequest = rrcd0!CashRequest


                ' If Update fails, the handler resumes here with the row possibly still being
                ' edited; cancelling lets Close succeed and keeps the failed values from carrying
                ' into the next row.
                rrcd1.Update()
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()

                ' Keeps the bar within Maximum: with Passo 2.5 and Maximum 100, row 40 lands
                ' exactly on 100, and a further step would exceed it, so Aq restarts from 0 before
                ' adding.
                If (Aq + Passo) > ImportaParziale.ProgressBar1.Maximum Then


                    Aq = 0
                End If
                Aq = Aq + Passo
                ImportaParziale.ProgressBar1.Value = Aq

                rrcd0.MoveNext()
            Loop
            ' rrcd0 is closed before CnS because it reads through that connection.
            rrcd0.Close()
            CnS.Close()
        End If

        ' Runs whether or not the sync branch ran, recording this table's import against IdSource.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Progetti - Rendiconti presentati", "")


        Exit Sub
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    Public Sub Import_ProgettiSedi(ByRef DbOut As String, ByRef DbSource As String)

        Dim Aq As Double
        Dim Passo As Double
        On Error GoTo Errore

        Err.Clear()

        Ssql = ""

        ' The link table is checked on the (idProgetto, idSede) pair, so the same project may be
        ' linked to several sites but each pair is inserted once.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[ProgettiSedi] ("

        Ssql = Ssql & vbCrLf & "idProgetto"
        Ssql = Ssql & vbCrLf & " ,idSede"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "idProgetto"
        Ssql = Ssql & vbCrLf & " ,idSede"

        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[ProgettiSedi]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " NOT Exists ( select idProgetto  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[ProgettiSedi]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " idProgetto = [" & DbSource & "].[dbo].[ProgettiSedi].idProgetto"
        Ssql = Ssql & vbCrLf & " and "
        Ssql = Ssql & vbCrLf & " idsede = [" & DbSource & "].[dbo].[ProgettiSedi].idSede"
        Ssql = Ssql & vbCrLf & ")"


        CreaEseguiSpImport(Ssql)


        ' Drops site links whose idProgetto has no row in progetti, so links survive only for
        ' projects present in the target.
        Ssql = "DELETE FROM ProgettiSedi "

        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " NOT Exists ( select Id  "
        Ssql = Ssql & vbCrLf & " from progetti "
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " Id = ProgettiSedi.idProgetto"
        Ssql = Ssql & vbCrLf & ")"

        cn.Execute(Ssql)

        ' Unlike the reports and reference-terms imports, this sync runs for every global site
        ' other than 1, with no coordination test.
        If Id_SedeGlobale <> 1 Then
            CnS.Open(StringaSynchro)
            Ssql = "select * from ProgettiSedi"

            rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If rrcd0.EOF = False Then


                ImportaParziale.Comunica.Text = "ProgettiSedi"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                Passo = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                Aq = 0
                rrcd0.MoveFirst()


                ImportaParziale.ProgressBar1.Value = Aq


            End If
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso rrcd0.EOF = False
                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " ProgettiSedi"
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " idProgetto = " & rrcd0!idprogetto
                Ssql = Ssql & vbCrLf & " and "
                ' The lookup uses both columns, which are all the columns copied, so an existing
                ' match is rewritten with identical values and only missing pairs change the
                ' target.
                Ssql = Ssql & vbCrLf & " idSede = " & rrcd0!idsede
                rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF = True Then
                    rrcd1.AddNew()
                End If

                rrcd1!idprogetto = rrcd0!idprogetto
                rrcd1!idsede = rrcd0!idsede

                rrcd1.Update()
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()

                If (Aq + Passo) > ImportaParziale.ProgressBar1.Maximum Then


                    Aq = 0
                End If
                Aq = Aq + Passo
                ImportaParziale.ProgressBar1.Value = Aq

                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Progetti - Lista sedi", "")


        Exit Sub
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    Public Sub Import_progettitermine(ByRef DbOut As String, ByRef DbSource As String)

        Dim Aq As Double
        Dim Passo As Double
        On Error GoTo Errore

        Err.Clear()

        Ssql = ""

        ' Matched on ID alone, one row per project; no orphan cleanup follows for this table.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[progettitermine] ("

        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,Giorni"
        Ssql = Ssql & vbCrLf & " ,Audit"
        Ssql = Ssql & vbCrLf & " ,dataAudit"
        Ssql = Ssql & vbCrLf & " ,UltimoReport"
        Ssql = Ssql & vbCrLf & " ,dataRendiconto"
        Ssql = Ssql & vbCrLf & " ,IDstato"
        Ssql = Ssql & vbCrLf & " ,TassoBudget"
        Ssql = Ssql & vbCrLf & " ,Rendiconto"
        Ssql = Ssql & vbCrLf & " ,IdProgettoPrincipale"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,Giorni"
        Ssql = Ssql & vbCrLf & " ,Audit"
        Ssql = Ssql & vbCrLf & " ,dataAudit"
        Ssql = Ssql & vbCrLf & " ,UltimoReport"
        Ssql = Ssql & vbCrLf & " ,dataRendiconto"
        Ssql = Ssql & vbCrLf & " ,IDstato"
        Ssql = Ssql & vbCrLf & " ,TassoBudget"
        Ssql = Ssql & vbCrLf & " ,Rendiconto"
        Ssql = Ssql & vbCrLf & " ,IdProgettoPrincipale"

        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[progettitermine]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " NOT Exists ( select ID  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[progettitermine]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " ID = [" & DbSource & "].[dbo].[progettitermine].ID"
        Ssql = Ssql & vbCrLf & ")"


        CreaEseguiSpImport(Ssql)

        ' Same site test as the reports import, so coordination sites working as the current site
        ' skip the sync.
        If Id_SedeGlobale <> 1 And Not (F_Coordinamento(Id_SedeGlobale) And Id_SedeGlobale = Id_sede) Then
            CnS.Open(StringaSynchro)
            Ssql = "select * from progettitermine"

            rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If rrcd0.EOF = False Then


                ImportaParziale.Comunica.Text = "progettitermine"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                Passo = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                Aq = 0
                rrcd0.MoveFirst()


                ImportaParziale.ProgressBar1.Value = Aq


            End If
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso rrcd0.EOF = False
                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " progettitermine"
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " ID = " & rrcd0!id
                rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF = True Then
                    rrcd1.AddNew()
                End If

                ' Every column, IdProgettoPrincipale included, is taken from the synchro copy, so
                ' values edited in the target are replaced.
                rrcd1!id = rrcd0!id
                rrcd1!Giorni = rrcd0!Giorni
                rrcd1!Audit = rrcd0!Audit
                rrcd1!DataAudit = rrcd0!DataAudit
                rrcd1!UltimoReport = rrcd0!UltimoReport
                rrcd1!dataRendiconto = rrcd0!dataRendiconto
                rrcd1!IdStato = rrcd0!IdStato
                rrcd1!TassoBudget = rrcd0!TassoBudget
                rrcd1!Rendiconto = rrcd0!Rendiconto
                rrcd1!IdProgettoPrincipale = rrcd0!IdProgettoPrincipale


                rrcd1.Update()
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()

                If (Aq + Passo) > ImportaParziale.ProgressBar1.Maximum Then


                    Aq = 0
                End If
                Aq = Aq + Passo
                ImportaParziale.ProgressBar1.Value = Aq

                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Progetti - Termini di riferimento", "")


        Exit Sub
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    Public Sub Import_ProgettiTermineHq(ByRef DbOut As String, ByRef DbSource As String)

        Dim Aq As Double
        Dim Passo As Double
        On Error GoTo Errore

        Err.Clear()

        Ssql = ""

        ' Keyed on IdProgetto; timing rows already in the target keep their values until the sync
        ' step below rewrites them.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[ProgettiTermineHq] ("

        Ssql = Ssql & vbCrLf & "IdProgetto"
        Ssql = Ssql & vbCrLf & " ,GiorniValutazione"
        Ssql = Ssql & vbCrLf & " ,GiorniMonitoraggio"
        Ssql = Ssql & vbCrLf & " ,DataAudit"
        Ssql = Ssql & vbCrLf & " ,GiorniFinalReport"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdProgetto"
        Ssql = Ssql & vbCrLf & " ,GiorniValutazione"
        Ssql = Ssql & vbCrLf & " ,GiorniMonitoraggio"
        Ssql = Ssql & vbCrLf & " ,DataAudit"
        Ssql = Ssql & vbCrLf & " ,GiorniFinalReport"

        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[ProgettiTermineHq]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " NOT Exists ( select IdProgetto  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[ProgettiTermineHq]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IdProgetto = [" & DbSource & "].[dbo].[ProgettiTermineHq].IdProgetto"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpImport(Ssql)

        ' As for ProgettiSedi, only the global-site test guards the sync.
        If Id_SedeGlobale <> 1 Then
            CnS.Open(StringaSynchro)
            Ssql = "select * from ProgettiTermineHq"

            rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If rrcd0.EOF = False Then


                ImportaParziale.Comunica.Text = "ProgettiTermineHq"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                Passo = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                Aq = 0
                rrcd0.MoveFirst()


                ImportaParziale.ProgressBar1.Value = Aq


            End If
            Do While rrcd0.EOF = False
                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " ProgettiTermineHq"
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " IdProgetto = " & rrcd0!idprogetto
                rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF = True Then
                    rrcd1.AddNew()
                End If

                rrcd1!idprogetto = rrcd0!idprogetto
                rrcd1!GiorniValutazione = rrcd0!GiorniValutazione
                rrcd1!GiorniMonitoraggio = rrcd0!GiorniMonitoraggio
                rrcd1!DataAudit = rrcd0!DataAudit
                rrcd1!GiorniFinalReport = rrcd0!GiorniFinalReport

                ' Errors here do not resume: they leave through the handler below, which cancels
                ' any pending edit before closing.
                rrcd1.Update()
                rrcd1.Close()

                If (Aq + Passo) > ImportaParziale.ProgressBar1.Maximum Then


                    Aq = 0
                End If
                Aq = Aq + Passo
                ImportaParziale.ProgressBar1.Value = Aq

                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Progetti - Timing", "")


        Exit Sub
Errore:
        ' The message is shown, open recordsets and the synchro connection are closed and the
        ' method returns, so the AggiornaSynchro entry is not written after a failure.
        MsgBox(Err.Description)
        ChiudiRecordsetImportHq1()
        Exit Sub
    End Sub

    ''' <summary>
    ''' Closes whatever the import left open, each object only if it is open, so it can run after a
    ''' failure at any point. State is a bit mask, so the open flag is tested with And rather than
    ''' equality; rrcd1 has any pending edit cancelled first because ADO refuses to close a row
    ''' still being edited, and CnS goes last since rrcd0 reads through it.
    ''' </summary>
    Private Sub ChiudiRecordsetImportHq1()
        If (rrcd1.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then
            If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
        If (rrcd0.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then rrcd0.Close()
        If (CnS.State And ADODB.ObjectStateEnum.adStateOpen) <> 0 Then CnS.Close()
    End Sub

End Module
