' Copies project rows (progetti) from a source database into an output database, then aligns
' selected fields and report lock dates between them. Import_progetti first runs set-based SQL
' through CreaEseguiSpImport: an INSERT…SELECT for IDs not yet present in the output, then four
' UPDATEs that take values from source rows flagged FieldPrev = 1. Next it walks source rows over
' the CnS connection and matches each by ID over cn. It adds rows that are missing there and moves
' DateReportLocked forward, calling AggiornaLggReportLocked with the old and new dates whenever
' the date advances. A second pass repeats the date check for every source row that has a lock
' date. Related project tables are then imported and AggiornaSynchro records the run. Ssql, rrcd0,
' rrcd1, CnS and cn are shared state declared outside this method and reused by each step, so
' every recordset is closed before it is reopened.
Imports ADODB

Partial Module ImportaInHq1




    ''' <summary>
    ''' DbOut and DbSource are database names that go into bracketed three-part names such as
    ''' [db].[dbo].[progetti]; each "]" is doubled so a name containing a bracket still forms one
    ''' identifier. Neither argument is modified here.
    ''' </summary>
    Public Sub Import_progetti(ByRef DbOut As String, ByRef DbSource As String)

        ' Any runtime error jumps to Errore_Handler, which shows the message and resumes at the
        ' statement after the failing one, so the import carries on past individual failures
        ' instead of stopping.
        On Error GoTo Errore_Handler

        Dim segno As Double
        ' Perc is the current progress bar value and Avanza the step added per record; both are
        ' recomputed for each of the two record loops.
        Dim Perc As Double
        Dim Avanza As Double
        Err.Clear()

        'Init
        Ssql = ""

        'Colonne da importare
        Ssql = "INSERT INTO [" & Replace(DbOut, "]", "]]") & "].[dbo].[progetti] ("

        ' The INSERT column list and the SELECT list below pair up by position, so a column added,
        ' removed or reordered here must change in the same place in both lists.
        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,idFinanziatore"
        Ssql = Ssql & vbCrLf & " ,Type"
        Ssql = Ssql & vbCrLf & " ,Number"

        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,TitoloBreve"

        Ssql = Ssql & vbCrLf & " ,IdDateStart"
        Ssql = Ssql & vbCrLf & " ,IdDateProroga"
        Ssql = Ssql & vbCrLf & " ,IdDateEnd"

        Ssql = Ssql & vbCrLf & " ,Report"
        Ssql = Ssql & vbCrLf & " ,ProjectLocation"
        Ssql = Ssql & vbCrLf & " ,KindOfProject"


        Ssql = Ssql & vbCrLf & " ,Mese1"
        Ssql = Ssql & vbCrLf & " ,Mese2"
        Ssql = Ssql & vbCrLf & " ,Mese3"
        Ssql = Ssql & vbCrLf & " ,Mese4"
        Ssql = Ssql & vbCrLf & " ,PrimoReport"
        Ssql = Ssql & vbCrLf & " ,Revision"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IdDate"

        Ssql = Ssql & vbCrLf & " ,IDConto1"
        Ssql = Ssql & vbCrLf & " ,IDConto2"
        Ssql = Ssql & vbCrLf & " ,IDConto3"
        Ssql = Ssql & vbCrLf & " ,IDConto4"
        Ssql = Ssql & vbCrLf & " ,IDConto5"
        Ssql = Ssql & vbCrLf & " ,IDConto6"
        Ssql = Ssql & vbCrLf & " ,IDConto7"
        Ssql = Ssql & vbCrLf & " ,IDConto8"
        Ssql = Ssql & vbCrLf & " ,IDConto9"

        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,Chiuso"
        Ssql = Ssql & vbCrLf & " ,IdValutaReport"
        Ssql = Ssql & vbCrLf & " ,IDConto10"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"

        Ssql = Ssql & vbCrLf & " ,idSedeLocale"

        Ssql = Ssql & vbCrLf & " ,IdDataBilancio"
        Ssql = Ssql & vbCrLf & " ,Infoeuro"
        Ssql = Ssql & vbCrLf & " ,QuotaOng"
        Ssql = Ssql & vbCrLf & " ,QuotaTerzi"
        Ssql = Ssql & vbCrLf & " ,QuotaVal"

        Ssql = Ssql & vbCrLf & " ,MesiExtra"

        Ssql = Ssql & vbCrLf & " ,IncLoco"

        Ssql = Ssql & vbCrLf & " ,DateReportLocked"

        Ssql = Ssql & vbCrLf & " ,NomeOld "
        Ssql = Ssql & vbCrLf & " ,TypeOld  "
        Ssql = Ssql & vbCrLf & " ,NumberOld  "
        Ssql = Ssql & vbCrLf & " ,IdAreaBilEts "

        Ssql = Ssql & vbCrLf & " ,IdWhat "

        Ssql = Ssql & vbCrLf & " ,UseDReport"
        Ssql = Ssql & vbCrLf & " ,UseDDoc"

        Ssql = Ssql & vbCrLf & " ,FieldPrev"

        Ssql = Ssql & vbCrLf & " )"

        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "ID"
        Ssql = Ssql & vbCrLf & " ,idFinanziatore"
        Ssql = Ssql & vbCrLf & " ,Type"
        Ssql = Ssql & vbCrLf & " ,Number"

        Ssql = Ssql & vbCrLf & " ,Description"
        Ssql = Ssql & vbCrLf & " ,TitoloBreve"

        Ssql = Ssql & vbCrLf & " ,IdDateStart"
        Ssql = Ssql & vbCrLf & " ,IdDateProroga"
        Ssql = Ssql & vbCrLf & " ,IdDateEnd"

        Ssql = Ssql & vbCrLf & " ,Report"
        Ssql = Ssql & vbCrLf & " ,ProjectLocation"
        Ssql = Ssql & vbCrLf & " ,KindOfProject"


        Ssql = Ssql & vbCrLf & " ,Mese1"
        Ssql = Ssql & vbCrLf & " ,Mese2"
        Ssql = Ssql & vbCrLf & " ,Mese3"
        Ssql = Ssql & vbCrLf & " ,Mese4"
        Ssql = Ssql & vbCrLf & " ,PrimoReport"
        Ssql = Ssql & vbCrLf & " ,Revision"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IdDate"

        Ssql = Ssql & vbCrLf & " ,IDConto1"
        Ssql = Ssql & vbCrLf & " ,IDConto2"
        Ssql = Ssql & vbCrLf & " ,IDConto3"
        Ssql = Ssql & vbCrLf & " ,IDConto4"
        Ssql = Ssql & vbCrLf & " ,IDConto5"
        Ssql = Ssql & vbCrLf & " ,IDConto6"
        Ssql = Ssql & vbCrLf & " ,IDConto7"
        Ssql = Ssql & vbCrLf & " ,IDConto8"
        Ssql = Ssql & vbCrLf & " ,IDConto9"

        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,Chiuso"
        Ssql = Ssql & vbCrLf & " ,IdValutaReport"
        Ssql = Ssql & vbCrLf & " ,IDConto10"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"

        Ssql = Ssql & vbCrLf & " ,idSedeLocale"

        Ssql = Ssql & vbCrLf & " ,IdDataBilancio"
        Ssql = Ssql & vbCrLf & " ,Infoeuro"
        Ssql = Ssql & vbCrLf & " ,QuotaOng"
        Ssql = Ssql & vbCrLf & " ,QuotaTerzi"
        Ssql = Ssql & vbCrLf & " ,QuotaVal"

        Ssql = Ssql & vbCrLf & " ,MesiExtra"

        Ssql = Ssql & vbCrLf & " ,IncLoco"
        Ssql = Ssql & vbCrLf & " ,DateReportLocked"
        Ssql = Ssql & vbCrLf & " ,NomeOld "
        Ssql = Ssql & vbCrLf & " ,TypeOld  "
        Ssql = Ssql & vbCrLf & " ,NumberOld  "
        Ssql = Ssql & vbCrLf & " ,IdAreaBilEts "


        Ssql = Ssql & vbCrLf & " ,IdWhat "
        Ssql = Ssql & vbCrLf & " ,UseDReport"
        Ssql = Ssql & vbCrLf & " ,UseDDoc"
        Ssql = Ssql & vbCrLf & " ,FieldPrev"

        ' Rows are read from the source database's table and written to the output database's
        ' table; both names are escaped the same way.
        Ssql = Ssql & vbCrLf & " from [" & Replace(DbSource, "]", "]]") & "].[dbo].[progetti]"
        Ssql = Ssql & vbCrLf & " where "

        If Id_SedeGlobale = 1 Then
        End If

        ' When F_Coordinamento returns a non-zero value and the global site differs from Id_sede,
        ' the INSERT skips rows whose idsedelocale is 1 or lower, or equal to the global site.
        segno = F_Coordinamento(Id_SedeGlobale)

        If segno And Not Id_SedeGlobale = Id_sede Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            Ssql = Ssql & vbCrLf & " and "
        End If

        ' NOT EXISTS limits the INSERT to IDs absent from the output, so rerunning the import adds
        ' no duplicates and never overwrites existing rows; the optional site filter above ends
        ' with "and" so it chains into this clause.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select ID  "
        Ssql = Ssql & vbCrLf & " from [" & Replace(DbOut, "]", "]]") & "].[dbo].[progetti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " ID = [" & Replace(DbSource, "]", "]]") & "].[dbo].[progetti].ID"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpImport(Ssql)

        'Sede Contratto
        Ssql = "UPDATE [" & Replace(DbOut, "]", "]]") & "].[dbo].[progetti] SET IdWhat = "
        ' The value comes from the source row with the same ID and FieldPrev = 1. The outer WHERE
        ' applies NOT to "(subquery) IS NULL", so output rows with no such source row, or whose
        ' source value is NULL, keep their current value. Example: output ID 7 has IdWhat 3 and
        ' source ID 7 has FieldPrev 1 and IdWhat 5, giving 5; if the source FieldPrev were 0 it
        ' would stay 3.
        Ssql = Ssql & vbCrLf & " (SELECT  IdWhat from [" & Replace(DbSource, "]", "]]") & "].[dbo].[progetti]"
        Ssql = Ssql & vbCrLf & "     WHERE FieldPrev = 1 And ID  = [" & Replace(DbOut, "]", "]]") & "].[dbo].[progetti].ID)"
        Ssql = Ssql & vbCrLf & " WHERE NOT "
        Ssql = Ssql & vbCrLf & "(SELECT  IdWhat from [" & Replace(DbSource, "]", "]]") & "].[dbo].[progetti]"
        Ssql = Ssql & vbCrLf & "     WHERE FieldPrev = 1 And ID  = [" & Replace(DbOut, "]", "]]") & "].[dbo].[progetti].ID)"
        Ssql = Ssql & vbCrLf & " IS NULL"

        CreaEseguiSpImport(Ssql)

        Ssql = "UPDATE [" & Replace(DbOut, "]", "]]") & "].[dbo].[progetti] SET  UseDReport= "
        Ssql = Ssql & vbCrLf & " (SELECT   UseDReport from [" & Replace(DbSource, "]", "]]") & "].[dbo].[progetti]"
        Ssql = Ssql & vbCrLf & "     WHERE FieldPrev = 1 And ID  = [" & Replace(DbOut, "]", "]]") & "].[dbo].[progetti].ID)"
        Ssql = Ssql & vbCrLf & " WHERE NOT "
        Ssql = Ssql & vbCrLf & "(SELECT   UseDReport from [" & Replace(DbSource, "]", "]]") & "].[dbo].[progetti]"
        Ssql = Ssql & vbCrLf & "     WHERE FieldPrev = 1 And ID  = [" & Replace(DbOut, "]", "]]") & "].[dbo].[progetti].ID)"
        Ssql = Ssql & vbCrLf & " IS NULL"

        CreaEseguiSpImport(Ssql)

        Ssql = "UPDATE [" & Replace(DbOut, "]", "]]") & "].[dbo].[progetti] SET UseDDoc= "
        Ssql = Ssql & vbCrLf & " (SELECT  UseDDoc from [" & Replace(DbSource, "]", "]]") & "].[dbo].[progetti]"
        Ssql = Ssql & vbCrLf & "     WHERE FieldPrev = 1 And ID  = [" & Replace(DbOut, "]", "]]") & "].[dbo].[progetti].ID)"
        Ssql = Ssql & vbCrLf & " WHERE NOT "
        Ssql = Ssql & vbCrLf & "(SELECT  UseDDoc from [" & Replace(DbSource, "]", "]]") & "].[dbo].[progetti]"
        Ssql = Ssql & vbCrLf & "     WHERE FieldPrev = 1 And ID  = [" & Replace(DbOut, "]", "]]") & "].[dbo].[progetti].ID)"
        Ssql = Ssql & vbCrLf & " IS NULL"

        CreaEseguiSpImport(Ssql)

        ' The subquery only matches source rows whose FieldPrev is 1, so this update can only set
        ' FieldPrev to 1 on matching output rows and never clears it.
        Ssql = "UPDATE [" & Replace(DbOut, "]", "]]") & "].[dbo].[progetti] SET FieldPrev= "
        Ssql = Ssql & vbCrLf & " (SELECT  FieldPrev from [" & Replace(DbSource, "]", "]]") & "].[dbo].[progetti]"
        Ssql = Ssql & vbCrLf & "     WHERE FieldPrev = 1 And ID  = [" & Replace(DbOut, "]", "]]") & "].[dbo].[progetti].ID)"
        Ssql = Ssql & vbCrLf & " WHERE NOT "
        Ssql = Ssql & vbCrLf & "(SELECT  FieldPrev from [" & Replace(DbSource, "]", "]]") & "].[dbo].[progetti]"
        Ssql = Ssql & vbCrLf & "     WHERE FieldPrev = 1 And ID  = [" & Replace(DbOut, "]", "]]") & "].[dbo].[progetti].ID)"
        Ssql = Ssql & vbCrLf & " IS NULL"

        CreaEseguiSpImport(Ssql)

        ' DateReportLocked non può essere allineato

        CnS.Open(StringaSynchro)

        ' The source rows are read over CnS, opened from StringaSynchro, while each matching
        ' destination row is opened over cn inside the loop.
        Ssql = "select * from progetti"

        ' The two filters cannot both apply because the second excludes Id_SedeGlobale = 1, so
        ' "where" is appended at most once.
        If Id_SedeGlobale = 1 Then
            Ssql += vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " idsedelocale > 1"
        End If


        segno = F_Coordinamento(Id_SedeGlobale)

        If segno And Not Id_SedeGlobale = Id_sede And Not Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " where idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
        End If

        rrcd0.Open(Ssql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' The cursor moves to the last record before RecordCount is read and back to the first
        ' before the loop starts. Example: with a maximum of 100 and 8 records, Avanza is 12.5 per
        ' record.
        If Not rrcd0.EOF Then
            ImportaParziale.Comunica.Text = "progetti"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            rrcd0.MoveLast()
            Avanza = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            Perc = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = Perc
        End If
        ' If Open failed and the handler resumed, the recordset is not open and the loop is
        ' skipped instead of reading a closed cursor.
        Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF


            Ssql = "select * from "
            Ssql = Ssql & vbCrLf & " progetti"
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " ID = " & rrcd0!id


            rrcd1.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)


            ' Only a missing destination row is filled field by field here. An existing row is
            ' left unchanged apart from the DateReportLocked handling below, and DateReportLocked
            ' is not copied in this block either.
            If rrcd1.EOF Then

                rrcd1.AddNew()
                rrcd1!id = rrcd0!id
                rrcd1!Idfinanziatore = rrcd0!Idfinanziatore
                rrcd1!Type = rrcd0!Type
                rrcd1!Number = rrcd0!Number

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

                ' IncLoco starts at 0 and is replaced by the source value further down unless IsNt
                ' flags that value.
                rrcd1!IncLoco = 0
                rrcd1!Description = rrcd0!Description


                rrcd1!NomeOld = rrcd0!NomeOld
                rrcd1!TypeOld = rrcd0!TypeOld
                rrcd1!NumberOld = rrcd0!NumberOld

                If Not IsNt(rrcd0!IncLoco) Then
                    rrcd1!IncLoco = rrcd0!IncLoco
                End If
                If Not IsNt(rrcd0!IdAreaBilEts) Then
                    rrcd1!IdAreaBilEts = rrcd0!IdAreaBilEts
                End If

                Ssql = Ssql & vbCrLf & " ,"


            End If
            ' The lock date only moves forward. With destination date D1 earlier than source date
            ' D2, AggiornaLggReportLocked receives D1 and D2 before D1 is replaced. A later
            ' destination date is left as is. When the destination has no date, the starting point
            ' comes from F_DataMinProgetto for that project.
            If Not IsDBNull(rrcd0!DateReportLocked.Value) Then
                If Not IsDBNull(rrcd1!DateReportLocked.Value) Then
                    If CDate(rrcd1!DateReportLocked) < CDate(rrcd0!DateReportLocked) Then
                        AggiornaLggReportLocked(CDbl(rrcd0!id), CDate(rrcd1!DateReportLocked), CDate(rrcd0!DateReportLocked), DbOut, DbSource)
                        rrcd1!DateReportLocked = rrcd0!DateReportLocked
                    End If
                Else
                    If Not IsDBNull(rrcd0!DateReportLocked) Then
                        AggiornaLggReportLocked(CDbl(rrcd0!id), F_DataMinProgetto(CDbl(rrcd0!id)), CDate(rrcd0!DateReportLocked), DbOut, DbSource)
                        rrcd1!DateReportLocked = rrcd0!DateReportLocked
                    End If
                End If
            End If

            ' Update saves either the new row or the changed lock date. If the recordset is still
            ' in edit mode, for example after a failed Update skipped by the handler, the pending
            ' edit is discarded so Close and the next Open start clean.
            rrcd1.Update()
            If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()

            rrcd1.Close()

            ' The bar wraps back to 0 instead of exceeding its maximum, since setting Value above
            ' Maximum is not allowed.
            If Perc + Avanza > ImportaParziale.ProgressBar1.Maximum Then
                Perc = 0
            End If
            Perc = Perc + Avanza
            ImportaParziale.ProgressBar1.Value = Perc
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        ' This pass has no site filter, so it checks every source project that has a lock date,
        ' including rows the first loop skipped. For rows the first loop already raised, the dates
        ' are now equal and no second call is made.
        Ssql = "select * from progetti where not DateReportLocked is null"

        rrcd0.Open(Ssql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            ImportaParziale.Comunica.Text = "Progetti - Data Chiusura Report"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            rrcd0.MoveLast()
            Avanza = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            Perc = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = Perc
        End If
        Dim DataLoad As Date
        Dim DataMinProgetto As Date
        Dim IdProgetto As Double
        Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF


            DataLoad = rrcd0!DateReportLocked


            Ssql = "select * from "
            Ssql = Ssql & vbCrLf & " progetti"
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " ID = " & rrcd0!id


            rrcd1.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' Trovato and DclNull are captured before rrcd1 is closed, because the calls to
            ' AggiornaLggReportLocked below run after the recordset is gone.
            Dim Trovato As Boolean = Not rrcd1.EOF
            Dim DclNull As Boolean = False

            If Not rrcd1.EOF Then
                If Not IsDBNull(rrcd1!DateReportLocked) Then
                    ' DataMinProgetto keeps the destination's previous date, which becomes the
                    ' start of the range passed to AggiornaLggReportLocked when the source date is
                    ' later.
                    DataMinProgetto = rrcd1!DateReportLocked
                    If DataMinProgetto < DataLoad Then
                        rrcd1!DateReportLocked = rrcd0!DateReportLocked
                    End If
                Else
                    DclNull = True
                    rrcd1!DateReportLocked = rrcd0!DateReportLocked
                End If
                'Puntellamento sull'update()
                rrcd1.Update()
            End If

            ' The ID is read from the source record, which matches the destination ID.
            IdProgetto = rrcd0!id
            If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
            'DataMinore
            If Trovato Then
                ' A destination row that had no lock date takes its range start from
                ' F_DataMinProgetto; otherwise the call is made only when the source date is
                ' strictly later than the previous destination date.
                If DclNull Then
                    DataMinProgetto = F_DataMinProgetto(IdProgetto)
                    AggiornaLggReportLocked(IdProgetto, DataMinProgetto, DataLoad, DbOut, DbSource)
                Else
                    If DataLoad > DataMinProgetto Then
                        AggiornaLggReportLocked(IdProgetto, DataMinProgetto, DataLoad, DbOut, DbSource)
                    End If
                End If
            End If
            ' This uses the same wrap-around progress logic as the first loop, with Avanza
            ' recomputed for this record count.
            If Perc + Avanza > ImportaParziale.ProgressBar1.Maximum Then
                Perc = 0
            End If
            Perc = Perc + Avanza
            ImportaParziale.ProgressBar1.Value = Perc
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()

        ' The related project tables are imported only after both passes over progetti and after
        ' CnS is closed.
        CnS.Close()

        ' Aggiungi le date dei report

        Import_progettiarchivio(DbOut, DbSource)

        Import_progettitermine(DbOut, DbSource)

        Import_ProgettiTermineHq(DbOut, DbSource)
        Import_ProgettiTitoli(DbOut, DbSource)

        ' Records the completed project import for IdSource, with the output database name in the
        ' description.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Progetti", "")

        ' Exit Sub stops normal flow from falling into the error handler.
        Exit Sub

' The handler shows the error text and resumes at the next statement. A failure inside a loop can
' therefore raise further errors on the following lines, each shown as its own message.
Errore_Handler:
        MsgBox(Err.Description)
        Resume Next

    End Sub
End Module
