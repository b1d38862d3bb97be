' Copies progetti rows from a source database into a destination database and reconciles their
' report-lock dates. Import_progetti first makes sure the NomeOld, TypeOld and NumberOld columns
' exist. It then inserts missing rows with a cross-database INSERT…SELECT and refreshes IdWhat,
' UseDReport, UseDDoc and FieldPrev for rows whose FieldPrev is still 0. Unless PrevaleLoco is
' set, it walks the source rows through CnS, overwrites or adds the matching row through cn, and
' renames an object when the Description changes. A second pass raises each destination
' DateReportLocked to the source value and calls AggiornaLggReportLocked for the widened range,
' after which the related progetti tables are imported and the run is logged.
Imports ADODB

Partial Module ImportaInHq1

    ''' <summary>
    ''' DbOut and DbSource are spliced verbatim between brackets into three-part table names.
    ''' PrevaleLoco True skips only the field-by-field overwrite; the insert of missing rows, the
    ''' FieldPrev updates and the lock-date pass still run.
    ''' </summary>
    Public Sub Import_progetti(ByRef DbOut As String, ByRef DbSource As String, ByVal PrevaleLoco As Boolean)

        Dim DaAl As Double
        Dim Posiz As Double
        Dim DCL As Date


        ' Errors are ignored for the schema step: on a database that already has the columns, each
        ' ALTER TABLE fails and execution simply moves on to the backfill.
        On Error Resume Next

        CnS.Open(StringaSynchro)

        sql = "alter table progetti ADD   NomeOld   nvarchar(50) Null"
        cn.Execute(sql)
        CnS.Close()
        ' The backfill touches only NULLs, so repeated runs keep whatever NomeOld already holds,
        ' and a fresh column starts equal to the current Description; the same holds for TypeOld
        ' and NumberOld below.
        sql = "Update progetti set NomeOld  =Description WHERE NomeOld IS NULL"
        cn.Execute(sql)
        CnS.Close()

        sql = "alter table progetti ADD   TypeOld   nvarchar(10) Null"
        cn.Execute(sql)
        CnS.Close()

        sql = "Update progetti set TypeOld  =Type WHERE TypeOld IS NULL"
        cn.Execute(sql)
        CnS.Close()

        sql = "alter table progetti ADD   NumberOld   nvarchar(30) Null"
        cn.Execute(sql)
        CnS.Close()

        sql = "Update progetti set NumberOld  =Number WHERE NumberOld IS NULL"
        cn.Execute(sql)
        CnS.Close()

        ' From here errors jump to L0, which shows the message and resumes at the statement after
        ' the one that failed, so one failing step does not stop the rest of the import.
        On Error GoTo L0
        Err.Clear()

        sSql = ""

        ' The column list and the SELECT list must stay in the same order, because INSERT…SELECT
        ' maps them by position; a new column has to be added to both.
        sSql = "INSERT INTO [" & DbOut & "].[dbo].[progetti] ("
        sSql = sSql & vbCrLf & "ID"
        sSql = sSql & vbCrLf & " ,idFinanziatore"
        sSql = sSql & vbCrLf & " ,Type"
        sSql = sSql & vbCrLf & " ,Number"
        sSql = sSql & vbCrLf & " ,Description"
        sSql = sSql & vbCrLf & " ,TitoloBreve"
        sSql = sSql & vbCrLf & " ,IdDateStart"
        sSql = sSql & vbCrLf & " ,IdDateProroga"
        sSql = sSql & vbCrLf & " ,IdDateEnd"
        sSql = sSql & vbCrLf & " ,Report"
        sSql = sSql & vbCrLf & " ,ProjectLocation"
        sSql = sSql & vbCrLf & " ,KindOfProject"
        sSql = sSql & vbCrLf & " ,Mese1"
        sSql = sSql & vbCrLf & " ,Mese2"
        sSql = sSql & vbCrLf & " ,Mese3"
        sSql = sSql & vbCrLf & " ,Mese4"
        sSql = sSql & vbCrLf & " ,PrimoReport"
        sSql = sSql & vbCrLf & " ,Revision"
        sSql = sSql & vbCrLf & " ,IDConto"
        sSql = sSql & vbCrLf & " ,IdDate"
        sSql = sSql & vbCrLf & " ,IDConto1"
        sSql = sSql & vbCrLf & " ,IDConto2"
        sSql = sSql & vbCrLf & " ,IDConto3"
        sSql = sSql & vbCrLf & " ,IDConto4"
        sSql = sSql & vbCrLf & " ,IDConto5"
        sSql = sSql & vbCrLf & " ,IDConto6"
        sSql = sSql & vbCrLf & " ,IDConto7"
        sSql = sSql & vbCrLf & " ,IDConto8"
        sSql = sSql & vbCrLf & " ,IDConto9"
        sSql = sSql & vbCrLf & " ,IdSede"
        sSql = sSql & vbCrLf & " ,Chiuso"
        sSql = sSql & vbCrLf & " ,IdValutaReport"
        sSql = sSql & vbCrLf & " ,IDConto10"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " ,IdDataBilancio"
        sSql = sSql & vbCrLf & " ,Infoeuro"
        sSql = sSql & vbCrLf & " ,QuotaOng"
        sSql = sSql & vbCrLf & " ,QuotaTerzi"
        sSql = sSql & vbCrLf & " ,QuotaVal"
        sSql = sSql & vbCrLf & " ,MesiExtra"
        sSql = sSql & vbCrLf & " ,IncLoco"
        sSql = sSql & vbCrLf & " ,DateReportLocked"
        sSql = sSql & vbCrLf & " ,NomeOld "
        sSql = sSql & vbCrLf & " ,TypeOld  "
        sSql = sSql & vbCrLf & " ,NumberOld  "
        sSql = sSql & vbCrLf & " ,IdAreaBilEts"
        sSql = sSql & vbCrLf & " ,IdWhat "
        sSql = sSql & vbCrLf & " ,UseDReport"
        sSql = sSql & vbCrLf & " ,UseDDoc"
        sSql = sSql & vbCrLf & " ,FieldPrev"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "ID"
        sSql = sSql & vbCrLf & " ,idFinanziatore"
        sSql = sSql & vbCrLf & " ,Type"
        sSql = sSql & vbCrLf & " ,Number"
        sSql = sSql & vbCrLf & " ,Description"
        sSql = sSql & vbCrLf & " ,TitoloBreve"
        sSql = sSql & vbCrLf & " ,IdDateStart"
        sSql = sSql & vbCrLf & " ,IdDateProroga"
        sSql = sSql & vbCrLf & " ,IdDateEnd"
        sSql = sSql & vbCrLf & " ,Report"
        sSql = sSql & vbCrLf & " ,ProjectLocation"
        sSql = sSql & vbCrLf & " ,KindOfProject"
        sSql = sSql & vbCrLf & " ,Mese1"
        sSql = sSql & vbCrLf & " ,Mese2"
        sSql = sSql & vbCrLf & " ,Mese3"
        sSql = sSql & vbCrLf & " ,Mese4"
        sSql = sSql & vbCrLf & " ,PrimoReport"
        sSql = sSql & vbCrLf & " ,Revision"
        sSql = sSql & vbCrLf & " ,IDConto"
        sSql = sSql & vbCrLf & " ,IdDate"
        sSql = sSql & vbCrLf & " ,IDConto1"
        sSql = sSql & vbCrLf & " ,IDConto2"
        sSql = sSql & vbCrLf & " ,IDConto3"
        sSql = sSql & vbCrLf & " ,IDConto4"
        sSql = sSql & vbCrLf & " ,IDConto5"
        sSql = sSql & vbCrLf & " ,IDConto6"
        sSql = sSql & vbCrLf & " ,IDConto7"
        sSql = sSql & vbCrLf & " ,IDConto8"
        sSql = sSql & vbCrLf & " ,IDConto9"
        sSql = sSql & vbCrLf & " ,IdSede"
        sSql = sSql & vbCrLf & " ,Chiuso"
        sSql = sSql & vbCrLf & " ,IdValutaReport"
        sSql = sSql & vbCrLf & " ,IDConto10"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " ,IdDataBilancio"
        sSql = sSql & vbCrLf & " ,Infoeuro"
        sSql = sSql & vbCrLf & " ,QuotaOng"
        sSql = sSql & vbCrLf & " ,QuotaTerzi"
        sSql = sSql & vbCrLf & " ,QuotaVal"
        sSql = sSql & vbCrLf & " ,MesiExtra"
        sSql = sSql & vbCrLf & " ,IncLoco"
        sSql = sSql & vbCrLf & " ,DateReportLocked"
        sSql = sSql & vbCrLf & " ,NomeOld "
        sSql = sSql & vbCrLf & " ,TypeOld  "
        sSql = sSql & vbCrLf & " ,NumberOld  "
        sSql = sSql & vbCrLf & " ,IdAreaBilEts"
        sSql = sSql & vbCrLf & " ,IdWhat "
        sSql = sSql & vbCrLf & " ,UseDReport"
        sSql = sSql & vbCrLf & " ,UseDDoc"
        sSql = sSql & vbCrLf & " ,FieldPrev"
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[progetti]"
        sSql = sSql & vbCrLf & " where "

        Dim Coord As Double = F_Coordinamento(Id_SedeGlobale)

        ' Coord is a Double combined with a Boolean by And, which works bitwise on its Long value
        ' with True as -1. The test passes when Coord rounds to a nonzero number and the global
        ' site differs from Id_sede. Example: Coord 1, Id_SedeGlobale 3, Id_sede 2 gives 1 And -1
        ' = 1, so the filter is added.
        If Coord And Not Id_SedeGlobale = Id_sede Then

            ' Only rows from other local sites are then inserted: idsedelocale must exceed 1 and
            ' differ from the global site, and the trailing and chains this to the NOT EXISTS
            ' test.
            sSql = sSql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            sSql = sSql & vbCrLf & " and "

        End If





        ' Rows whose ID already exists in the destination are left out, so the insert never
        ' duplicates an ID and can be rerun; existing rows are handled by the updates and the
        ' record loop below.
        sSql = sSql & vbCrLf & " NOT Exists ( select ID  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[progetti]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " ID = [" & DbSource & "].[dbo].[progetti].ID"
        sSql = sSql & vbCrLf & ")"

        CreaEseguiSpImport(sSql)

        ' Each of the next three updates copies one column from the source row with the same ID,
        ' but only where both source and destination FieldPrev are 0. When the source row has a
        ' nonzero FieldPrev or is missing, the subquery yields NULL and the NOT … IS NULL test
        ' skips the row instead of writing NULL. Example: destination FieldPrev 0, source
        ' FieldPrev 0, source IdWhat 7 gives destination IdWhat 7.
        sSql = "UPDATE [" & DbOut & "].[dbo].[progetti] SET IdWhat = "
        sSql = sSql & vbCrLf & " (SELECT  IdWhat from [" & DbSource & "].[dbo].[progetti]"
        sSql = sSql & vbCrLf & "     WHERE FieldPrev = 0 And ID  = [" & DbOut & "].[dbo].[progetti].ID)"
        sSql = sSql & vbCrLf & " WHERE NOT "
        sSql = sSql & vbCrLf & "(SELECT  IdWhat from [" & DbSource & "].[dbo].[progetti]"
        sSql = sSql & vbCrLf & "     WHERE FieldPrev = 0 And ID  = [" & DbOut & "].[dbo].[progetti].ID)"
        sSql = sSql & vbCrLf & " IS NULL AND FieldPrev = 0 "

        CreaEseguiSpImport(sSql)

        sSql = "UPDATE [" & DbOut & "].[dbo].[progetti] SET  UseDReport= "
        sSql = sSql & vbCrLf & " (SELECT   UseDReport from [" & DbSource & "].[dbo].[progetti]"
        sSql = sSql & vbCrLf & "     WHERE FieldPrev = 0 And ID  = [" & DbOut & "].[dbo].[progetti].ID)"
        sSql = sSql & vbCrLf & " WHERE NOT "
        sSql = sSql & vbCrLf & "(SELECT   UseDReport from [" & DbSource & "].[dbo].[progetti]"
        sSql = sSql & vbCrLf & "     WHERE FieldPrev = 0 And ID  = [" & DbOut & "].[dbo].[progetti].ID)"
        sSql = sSql & vbCrLf & " IS NULL AND FieldPrev = 0 "

        CreaEseguiSpImport(sSql)



        sSql = "UPDATE [" & DbOut & "].[dbo].[progetti] SET UseDDoc= "
        sSql = sSql & vbCrLf & " (SELECT  UseDDoc from [" & DbSource & "].[dbo].[progetti]"
        sSql = sSql & vbCrLf & "     WHERE FieldPrev = 0 And ID  = [" & DbOut & "].[dbo].[progetti].ID)"
        sSql = sSql & vbCrLf & " WHERE NOT "
        sSql = sSql & vbCrLf & "(SELECT  UseDDoc from [" & DbSource & "].[dbo].[progetti]"
        sSql = sSql & vbCrLf & "     WHERE FieldPrev = 0 And ID  = [" & DbOut & "].[dbo].[progetti].ID)"
        sSql = sSql & vbCrLf & " IS NULL AND FieldPrev = 0 "

        CreaEseguiSpImport(sSql)

        ' FieldPrev is copied last and without the source FieldPrev = 0 filter. Once a destination
        ' row gets a nonzero FieldPrev it no longer matches FieldPrev = 0, so this update and the
        ' three above leave it alone on later runs.
        sSql = "UPDATE [" & DbOut & "].[dbo].[progetti] SET FieldPrev= "
        sSql = sSql & vbCrLf & " (SELECT  FieldPrev from [" & DbSource & "].[dbo].[progetti]"
        sSql = sSql & vbCrLf & "     WHERE ID  = [" & DbOut & "].[dbo].[progetti].ID)"
        sSql = sSql & vbCrLf & " WHERE NOT "
        sSql = sSql & vbCrLf & "(SELECT  FieldPrev from [" & DbSource & "].[dbo].[progetti]"
        sSql = sSql & vbCrLf & "     WHERE ID  = [" & DbOut & "].[dbo].[progetti].ID)"
        sSql = sSql & vbCrLf & " IS NULL AND FieldPrev = 0 "

        CreaEseguiSpImport(sSql)



        ' The record loops read source rows through CnS and write destination rows through cn.
        CnS.Open(StringaSynchro)

        If Not PrevaleLoco Then


            sSql = "select * from progetti"

            ' Both WHERE branches cannot apply together, because the second one requires
            ' Id_SedeGlobale not to be 1, so the query never gets two WHERE keywords.
            If Id_SedeGlobale = 1 Then
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " idsedelocale > 1"

            End If


            Coord = F_Coordinamento(Id_SedeGlobale)

            If Coord And Not Id_SedeGlobale = Id_sede And Not Id_SedeGlobale = 1 Then

                sSql = sSql & vbCrLf & " where idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale

            End If



            rrcd0.Open(sSql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "progetti"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True

                ' MoveLast comes before RecordCount is read on the keyset cursor, and MoveFirst
                ' restores the start. DaAl is the bar step per record: a Maximum of 100 and 40
                ' records give 2.5.
                rrcd0.MoveLast()
                DaAl = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                Posiz = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = Posiz
            End If


            ' The loop checks State as well as EOF, so it simply does not run when the Open above
            ' failed and the handler resumed past it.
            Do While rrcd0.State = ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF


                sSql = "select * from "
                sSql = sSql & vbCrLf & " progetti"
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " ID = " & rrcd0!id
                rrcd1.Open(sSql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' A new row gets the source DateReportLocked at once, so the later comparison
                ' finds equal dates and makes no AggiornaLggReportLocked call for a row that did
                ' not exist before.
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                    If Not IsDBNull(rrcd0!DateReportLocked) Then
                        rrcd1!DateReportLocked = rrcd0!DateReportLocked
                    End If

                End If



                rrcd1!id = rrcd0!id
                rrcd1!Idfinanziatore = rrcd0!Idfinanziatore
                rrcd1!Type = rrcd0!Type
                rrcd1!Number = rrcd0!Number
                ' Desco ends up holding the destination's current Description, or the source one
                ' for a new row or a NULL destination value; it is compared with the source
                ' Description after the first Update.
                Dim Desco As String = rrcd0!Description
                If Not IsDBNull(rrcd1!Description) Then Desco = rrcd1!Description
                rrcd1!Description = rrcd0!Description
                rrcd1!titolobreve = rrcd0!titolobreve
                rrcd1!iddatestart = rrcd0!iddatestart
                rrcd1!IdDateProroga = rrcd0!IdDateProroga
                rrcd1!IdDateEnd = rrcd0!IdDateEnd
                rrcd1!Report = rrcd0!Report
                rrcd1!ProjectLocation = rrcd0!ProjectLocation
                rrcd1!KindOfProject = rrcd0!KindOfProject
                rrcd1!Mese1 = rrcd0!Mese1
                rrcd1!Mese2 = rrcd0!Mese2
                rrcd1!Mese3 = rrcd0!Mese3
                rrcd1!Mese4 = rrcd0!Mese4
                rrcd1!PrimoReport = rrcd0!PrimoReport
                rrcd1!Revision = rrcd0!Revision
                rrcd1!idconto = rrcd0!idconto
                rrcd1!Iddate = rrcd0!Iddate
                rrcd1!idconto1 = rrcd0!idconto1
                rrcd1!IDConto2 = rrcd0!IDConto2
                rrcd1!IDConto3 = rrcd0!IDConto3
                rrcd1!IDConto4 = rrcd0!IDConto4
                rrcd1!IDConto5 = rrcd0!IDConto5
                rrcd1!IDConto6 = rrcd0!IDConto6
                rrcd1!IDConto7 = rrcd0!IDConto7
                rrcd1!IDConto8 = rrcd0!IDConto8
                rrcd1!IDConto9 = rrcd0!IDConto9
                rrcd1!idsede = rrcd0!idsede
                rrcd1!Chiuso = rrcd0!Chiuso
                rrcd1!IdValutaReport = rrcd0!IdValutaReport
                rrcd1!IDConto10 = rrcd0!IDConto10
                rrcd1!ComodoAutoNumberSede = rrcd0!ComodoAutoNumberSede
                rrcd1!idsedelocale = rrcd0!idsedelocale
                rrcd1!idDataBilancio = rrcd0!idDataBilancio
                rrcd1!InfoEuro = rrcd0!InfoEuro
                rrcd1!QuotaOng = rrcd0!QuotaOng
                rrcd1!QuotaTerzi = rrcd0!QuotaTerzi
                rrcd1!QuotaVal = rrcd0!QuotaVal
                rrcd1!MesiExtra = rrcd0!MesiExtra
                ' IncLoco defaults to 0 and takes the source value only when IsNothing.IsNt
                ' returns False for it.
                rrcd1!IncLoco = 0
                If Not IsNothing.IsNt(rrcd0!IncLoco) Then
                    rrcd1!IncLoco = rrcd0!IncLoco
                End If
                ' IdAreaBilEts and, further down, DateReportLocked are never overwritten with
                ' NULL, so a destination value survives a source row that lacks one.
                If Not IsDBNull(rrcd0!IdAreaBilEts) Then
                    rrcd1!IdAreaBilEts = rrcd0!IdAreaBilEts
                End If


                ' The lock date only moves forward. If the destination date is earlier,
                ' AggiornaLggReportLocked gets the old and new dates before the field is raised;
                ' if the destination has none, the range starts at F_DataMinProgetto for that ID.
                ' Example: destination D1 earlier than source D2 gives a call with D1 and D2, then
                ' D2 is stored; an equal or later destination date is left as it is.
                If Not IsDBNull(rrcd0!DateReportLocked.Value) Then
                    If Not IsDBNull(rrcd1!DateReportLocked.Value) Then

                        If CDate(rrcd1!DateReportLocked) < CDate(rrcd0!DateReportLocked) Then
                            AggiornaLggReportLocked(CDbl(rrcd0!id), CDate(rrcd1!DateReportLocked), CDate(rrcd0!DateReportLocked), DbOut, DbSource)
                            rrcd1!DateReportLocked = rrcd0!DateReportLocked
                        End If

                    Else
                        AggiornaLggReportLocked(CDbl(rrcd0!id), F_DataMinProgetto(CDbl(rrcd0!id)), CDate(rrcd0!DateReportLocked), DbOut, DbSource)
                        rrcd1!DateReportLocked = rrcd0!DateReportLocked

                    End If

                End If

                ' The first Update saves the copied fields; the rename block below edits the row
                ' again and is saved by the second Update.
                rrcd1.Update()
                Dim Desc As String = rrcd0!Description

                ' A change is detected by comparing the source Description with the destination
                ' value captured before the overwrite.
                If Not Desc = Desco Then

                    rrcd1!Description = rrcd0!Description
                    rrcd1!NomeOld = rrcd0!NomeOld

                    ' NomeOld first takes the source value and is then replaced with the new
                    ' Description, so it ends equal to Description; TypeOld and NumberOld take the
                    ' source Type and Number.
                    rrcd1!NomeOld = rrcd1!Description
                    rrcd1!TypeOld = rrcd0!Type
                    rrcd1!NumberOld = rrcd0!Number


                    ' sp_rename renames the database object named after the old Description to the
                    ' new one; single quotes are doubled so names containing apostrophes stay
                    ' inside the N'…' literals.
                    sql = " EXECUTE sp_rename N'" & Replace(Desco, "'", "''") & "', N'" & Replace(Desc, "'", "''") & "', 'OBJECT'"

                    cn.Execute(sql)

                    Desco = Desc

                End If



                rrcd1.Update()

                ' Any edit still pending is discarded so the recordset is closed without an open
                ' change.
                If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
                rrcd1.Close()

                ' The position wraps to 0 rather than exceed the bar's Maximum, since a
                ' ProgressBar rejects a Value above it. Example: Maximum 100 and step 30 give 30,
                ' 60, 90; then 90 + 30 > 100 resets, and the next value is 30.
                If Posiz + DaAl > ImportaParziale.ProgressBar1.Maximum Then
                    Posiz = 0
                End If
                Posiz = Posiz + DaAl


                ImportaParziale.ProgressBar1.Value = Posiz

                rrcd0.MoveNext()
            Loop
            rrcd0.Close()

        End If

        ' pezzone del before di import
        sSql = "select * from progetti where not DateReportLocked is null"

        ' This pass runs whether or not PrevaleLoco is set and reads every source row with a lock
        ' date, with no site filter, so lock dates propagate even when the field copy above is
        ' skipped.
        rrcd0.Open(sSql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then

            ImportaParziale.Comunica.Text = "Progetti - Data Chiusura Report"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True

            rrcd0.MoveLast()
            DaAl = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            Posiz = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = Posiz
        End If


        Do While rrcd0.State = ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF

            Dim DCR As Date = rrcd0!DateReportLocked

            sSql = "select * from "
            sSql = sSql & vbCrLf & " progetti"
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " ID = " & rrcd0!id

            rrcd1.Open(sSql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' Source rows with no destination row are skipped in this pass; Trovato records that
            ' before rrcd1 is closed.
            Dim Trovato As Boolean = Not rrcd1.EOF
            Dim DclNull As Boolean = False

            If Not rrcd1.EOF Then

                If Not IsDBNull(rrcd1!DateReportLocked) Then
                    DCL = rrcd1!DateReportLocked

                    If DCL < DCR Then
                        rrcd1!DateReportLocked = rrcd0!DateReportLocked
                    End If


                Else
                    ' DclNull marks a destination that had no lock date, so the logged range later
                    ' starts at F_DataMinProgetto instead of at DCL.
                    DclNull = True
                    rrcd1!DateReportLocked = rrcd0!DateReportLocked

                End If

                rrcd1.Update()

            End If

            ' The ID is read from the source record, which matches the destination ID.
            Dim Idp As Double = rrcd0!id

            If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()

            ' AggiornaLggReportLocked is called only after rrcd1 has been updated and closed. When
            ' the first loop already raised the date, DCL equals DCR here and no second call is
            ' made.
            If Trovato Then

                If DclNull Then

                    DCL = F_DataMinProgetto(Idp)

                    AggiornaLggReportLocked(Idp, DCL, DCR, DbOut, DbSource)

                Else

                    ' Example: DCL earlier than DCR gives a call with DCL and DCR; when they are
                    ' equal or DCL is later, nothing is logged and the field was not changed
                    ' above.
                    If DCR > DCL Then

                        AggiornaLggReportLocked(Idp, DCL, DCR, DbOut, DbSource)

                    End If

                End If

            End If

            If Posiz + DaAl > ImportaParziale.ProgressBar1.Maximum Then
                Posiz = 0
            End If
            Posiz = Posiz + DaAl

            ImportaParziale.ProgressBar1.Value = Posiz


            rrcd0.MoveNext()


        Loop
        rrcd0.Close()


        CnS.Close()

        ' The dependent progetti tables are imported only after the main table is complete, with
        ' the same database pair.
        Import_progettiarchivio(DbOut, DbSource)

        Import_progettitermine(DbOut, DbSource)

        Import_ProgettiTermineHq(DbOut, DbSource)

        Import_ProgettiTitoli(DbOut, DbSource)

        ' The synchronisation log records this import against IdSource, naming the destination
        ' database.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Progetti", "")

        Exit Sub
' Errors raised after the schema step land here; Resume Next continues with the statement after
' the failing one, so the message is shown and the import goes on.
L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Module
