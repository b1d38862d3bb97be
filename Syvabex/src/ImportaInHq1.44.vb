' Copies project rows from the DbSource database into DbOut, with the source values winning over
' those already present. A set-based INSERT adds missing IDs under a site filter, and four UPDATEs
' refresh selected columns. A row-by-row pass then merges each rrcd0 record, read through CnS,
' into the rrcd1 record with the same ID, read through cn. That pass also renames objects when a
' description changes and moves the report lock date forward through AggiornaLggReportLocked. A
' second pass over locked rows repeats the lock-date step, then the related project imports run
' and AggiornaSynchro records the run. The module-level Ssql, rrcd0, rrcd1, CnS, cn and the
' ImportaParziale progress form are shared by every step.
Partial Module ImportaInHq1
    ''' <summary>
    ''' DbOut and DbSource are database names pasted inside square brackets to build three-part
    ''' table names, so each must be a bare database name. They are passed ByRef but never assigned
    ''' here.
    ''' </summary>
    Public Sub Import_progettiPrevLoco(ByRef DbOut As String,
                                  ByRef DbSource As String)
        'prev loco non ricollegabili al progetto
        On Error GoTo errori
        Dim p As Double
        Dim passo As Double
        Dim Lrag As String
        Dim Rrag As String
        Dim kl As Date
        Dim Ak As Date
        Dim Ay As Double

        Err.Clear()
        Ssql = ""
        ' The INSERT column list and the SELECT list below are matched by position, so any column
        ' added to or moved in one list must be mirrored in the other at the same place.
        Ssql = "INSERT INTO [" & DbOut & "].[dbo].[progetti] ("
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
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[progetti]"
        Ssql = Ssql & vbCrLf & " where "
        ' Each optional filter ends with "and", so whichever filters are added, the NOT EXISTS
        ' clause always completes the WHERE. With Id_SedeGlobale = 1, only rows whose idsedelocale
        ' is above 1 are copied.
        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 "
            Ssql = Ssql & vbCrLf & " and "
        End If
        ' The And of the Double with the Boolean is nonzero only when F_Coordinamento returns a
        ' nonzero value and Id_SedeGlobale differs from Id_sede. For example, with Id_SedeGlobale
        ' = 3, Id_sede = 5 and a nonzero yx, the clause reads "idsedelocale > 1 and not
        ' idsedelocale = 3 and NOT Exists ...".
        Dim yx As Double = F_Coordinamento(Id_SedeGlobale)
        If yx And Not Id_SedeGlobale = Id_sede Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            Ssql = Ssql & vbCrLf & " and "
        End If
        ' Only IDs absent from DbOut are inserted, so this statement never duplicates or
        ' overwrites an existing destination row.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select ID  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[progetti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " ID = [" & DbSource & "].[dbo].[progetti].ID"
        Ssql = Ssql & vbCrLf & ")"
        CreaEseguiSpImport(Ssql)
        ' The scalar subquery gives NULL when the source row is missing or its IdWhat is null, and
        ' the NOT ... IS NULL test then excludes that row. Destination rows keep their own value
        ' unless the source has a real one. The next three UPDATEs follow the same pattern for
        ' UseDReport, UseDDoc and FieldPrev.
        Ssql = "UPDATE [" & DbOut & "].[dbo].[progetti] SET IdWhat = "
        Ssql = Ssql & vbCrLf & " (SELECT  IdWhat from [" & DbSource & "].[dbo].[progetti]"
        Ssql = Ssql & vbCrLf & "     WHERE ID = [" & DbOut & "].[dbo].[progetti].ID)"
        Ssql = Ssql & vbCrLf & " WHERE NOT "
        Ssql = Ssql & vbCrLf & "(SELECT  IdWhat from [" & DbSource & "].[dbo].[progetti]"
        Ssql = Ssql & vbCrLf & "     WHERE ID = [" & DbOut & "].[dbo].[progetti].ID)"
        Ssql = Ssql & vbCrLf & " IS NULL"
        CreaEseguiSpImport(Ssql)

        Ssql = "UPDATE [" & DbOut & "].[dbo].[progetti] SET  UseDReport= "
        Ssql = Ssql & vbCrLf & " (SELECT   UseDReport from [" & DbSource & "].[dbo].[progetti]"
        Ssql = Ssql & vbCrLf & "     WHERE ID = [" & DbOut & "].[dbo].[progetti].ID)"
        Ssql = Ssql & vbCrLf & " WHERE NOT "
        Ssql = Ssql & vbCrLf & "(SELECT   UseDReport from [" & DbSource & "].[dbo].[progetti]"
        Ssql = Ssql & vbCrLf & "     WHERE ID = [" & DbOut & "].[dbo].[progetti].ID)"
        Ssql = Ssql & vbCrLf & " IS NULL"
        CreaEseguiSpImport(Ssql)

        Ssql = "UPDATE [" & DbOut & "].[dbo].[progetti] SET UseDDoc= "
        Ssql = Ssql & vbCrLf & " (SELECT  UseDDoc from [" & DbSource & "].[dbo].[progetti]"
        Ssql = Ssql & vbCrLf & "     WHERE ID = [" & DbOut & "].[dbo].[progetti].ID)"
        Ssql = Ssql & vbCrLf & " WHERE NOT "
        Ssql = Ssql & vbCrLf & "(SELECT  UseDDoc from [" & DbSource & "].[dbo].[progetti]"
        Ssql = Ssql & vbCrLf & "     WHERE ID = [" & DbOut & "].[dbo].[progetti].ID)"
        Ssql = Ssql & vbCrLf & " IS NULL"
        CreaEseguiSpImport(Ssql)

        Ssql = "UPDATE [" & DbOut & "].[dbo].[progetti] SET FieldPrev= "
        Ssql = Ssql & vbCrLf & " (SELECT  FieldPrev from [" & DbSource & "].[dbo].[progetti]"
        Ssql = Ssql & vbCrLf & "     WHERE ID = [" & DbOut & "].[dbo].[progetti].ID)"
        Ssql = Ssql & vbCrLf & " WHERE NOT "
        Ssql = Ssql & vbCrLf & "(SELECT  FieldPrev from [" & DbSource & "].[dbo].[progetti]"
        Ssql = Ssql & vbCrLf & "     WHERE ID = [" & DbOut & "].[dbo].[progetti].ID)"
        Ssql = Ssql & vbCrLf & " IS NULL"
        CreaEseguiSpImport(Ssql)


        ' CnS stays open through both row-by-row passes and is closed only after the second one.
        CnS.Open(StringaSynchro)
        Ssql = "select * from progetti"
        rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset,
                   ADODB.LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            ImportaParziale.Comunica.Text = "progetti"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            ' MoveLast before reading RecordCount gives the keyset cursor a full count. For
            ' example, a bar Maximum of 100 and 40 rows give a step of 2.5 per row.
            rrcd0.MoveLast()
            passo = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            p = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = p
        End If
        ' Checking State first makes the loop skip, rather than read a closed recordset, when the
        ' Open above failed and the error handler resumed past it.
        Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
            'completa progetto
            Ssql = "select * from "
            Ssql = Ssql & vbCrLf & " progetti"
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " ID = " & rrcd0("id").Value
            rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset,
                       ADODB.LockTypeEnum.adLockPessimistic)
            ' These fields are filled only when the target row is created. On an existing target
            ' row they keep the target's values, apart from the description handling further down.
            If rrcd1.EOF Then
                rrcd1.AddNew()
                rrcd1("id").Value = rrcd0("id").Value
                rrcd1("Idfinanziatore").Value = rrcd0("Idfinanziatore").Value
                rrcd1("Type").Value = rrcd0("Type").Value
                rrcd1("Number").Value = rrcd0("Number").Value
                rrcd1("Description").Value = rrcd0("Description").Value
                rrcd1("Iddate").Value = rrcd0("Iddate").Value
                rrcd1("idconto1").Value = rrcd0("idconto1").Value
                rrcd1("IDConto2").Value = rrcd0("IDConto2").Value
                rrcd1("IDConto3").Value = rrcd0("IDConto3").Value
                rrcd1("IDConto4").Value = rrcd0("IDConto4").Value
                rrcd1("IDConto5").Value = rrcd0("IDConto5").Value
                rrcd1("IDConto6").Value = rrcd0("IDConto6").Value
                rrcd1("IDConto7").Value = rrcd0("IDConto7").Value
                rrcd1("IDConto8").Value = rrcd0("IDConto8").Value
                rrcd1("IDConto9").Value = rrcd0("IDConto9").Value
                rrcd1("IDConto10").Value = rrcd0("IDConto10").Value
                rrcd1("ComodoAutoNumberSede").Value = rrcd0("ComodoAutoNumberSede").Value
                rrcd1("idsedelocale").Value = rrcd0("idsedelocale").Value
                rrcd1("idDataBilancio").Value = rrcd0("idDataBilancio").Value
                rrcd1("InfoEuro").Value = rrcd0("InfoEuro").Value
                rrcd1("QuotaOng").Value = rrcd0("QuotaOng").Value
                rrcd1("QuotaTerzi").Value = rrcd0("QuotaTerzi").Value
                rrcd1("QuotaVal").Value = rrcd0("QuotaVal").Value
                rrcd1("IdValutaReport").Value = rrcd0("IdValutaReport").Value
                rrcd1("Report").Value = rrcd0("Report").Value
                rrcd1("Mese1").Value = rrcd0("Mese1").Value
                rrcd1("Mese2").Value = rrcd0("Mese2").Value
                rrcd1("Mese3").Value = rrcd0("Mese3").Value
                rrcd1("Mese4").Value = rrcd0("Mese4").Value
                rrcd1("NomeOld").Value = rrcd0("NomeOld").Value
                rrcd1("TypeOld").Value = rrcd0("TypeOld").Value
                rrcd1("NumberOld").Value = rrcd0("NumberOld").Value
                rrcd1("IdAreaBilEts").Value = rrcd0("IdAreaBilEts").Value
                rrcd1("IdWhat").Value = rrcd0("IdWhat").Value
                rrcd1("UseDReport").Value = rrcd0("UseDReport").Value
                rrcd1("UseDDoc").Value = rrcd0("UseDDoc").Value
                rrcd1("FieldPrev").Value = rrcd0("FieldPrev").Value

            End If
            ' These fields are overwritten on every pass, whether the target row is new or
            ' existing.
            rrcd1("titolobreve").Value = rrcd0("titolobreve").Value
            rrcd1("iddatestart").Value = rrcd0("iddatestart").Value
            rrcd1("IdDateProroga").Value = rrcd0("IdDateProroga").Value
            rrcd1("IdDateEnd").Value = rrcd0("IdDateEnd").Value
            rrcd1("ProjectLocation").Value = rrcd0("ProjectLocation").Value
            rrcd1("KindOfProject").Value = rrcd0("KindOfProject").Value
            rrcd1("PrimoReport").Value = rrcd0("PrimoReport").Value
            rrcd1("Revision").Value = rrcd0("Revision").Value
            rrcd1("idconto").Value = rrcd0("idconto").Value
            rrcd1("idsede").Value = rrcd0("idsede").Value
            rrcd1("Chiuso").Value = rrcd0("Chiuso").Value
            rrcd1("MesiExtra").Value = rrcd0("MesiExtra").Value
            'correggi Description
            Rrag = rrcd1("Description").Value
            Lrag = rrcd0("Description").Value
            If Not Lrag = Rrag Then
                rrcd1("Description").Value = rrcd0("Description").Value
                rrcd1("NomeOld").Value = rrcd0("NomeOld").Value
                rrcd1("NomeOld").Value = rrcd1("Description").Value
                rrcd1("TypeOld").Value = rrcd0("Type").Value
                rrcd1("NumberOld").Value = rrcd0("Number").Value
                sql = " EXECUTE sp_rename N'" & Replace(Rrag, "'", "''") & "', N'" & Replace(Lrag, "'", "''") & "', 'OBJECT'"
                cn.Execute(sql)
                Rrag = Lrag
            End If
            ' Setting 0 first means IncLoco ends as 0 whenever IsNt is true for the source value.
            rrcd1("IncLoco").Value = 0
            If Not IsNt(rrcd0("IncLoco").Value) Then
                rrcd1("IncLoco").Value = rrcd0("IncLoco").Value
            End If
            ' The lock date only moves forward. If the target holds month 3 and the source month
            ' 6, AggiornaLggReportLocked receives (id, month 3, month 6) and the target becomes
            ' month 6. If the target is already later, nothing changes. A null target date starts
            ' the range from F_DataMinProgetto instead. These calls happen before rrcd1.Update
            ' saves the row.
            If Not IsDBNull(rrcd0("DateReportLocked").Value) Then
                If Not IsDBNull(rrcd1("DateReportLocked").Value) Then
                    If CDate(rrcd1("DateReportLocked").Value) <
                            CDate(rrcd0("DateReportLocked").Value) Then
                        AggiornaLggReportLocked(CDbl(rrcd0("id").Value), CDate(rrcd1("DateReportLocked").Value), CDate(rrcd0("DateReportLocked").Value), DbOut, DbSource)
                        rrcd1("DateReportLocked").Value = rrcd0("DateReportLocked").Value
                    End If
                Else
                    If Not IsDBNull(rrcd0("DateReportLocked").Value) Then
                        AggiornaLggReportLocked(CDbl(rrcd0("id").Value), F_DataMinProgetto(CDbl(rrcd0("id").Value)), CDate(rrcd0("DateReportLocked").Value), DbOut, DbSource)
                        rrcd1("DateReportLocked").Value = rrcd0("DateReportLocked").Value
                    End If
                End If
            End If
            rrcd1.Update()
            ' A pending edit after Update means the save failed and was skipped by the handler.
            ' CancelUpdate discards it so that Close succeeds and the next row starts clean.
            If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
            ' Wrapping p to 0 keeps the bar value within Maximum. With Maximum 100 and a step of
            ' 30, the values go 30, 60, 90, then 90 + 30 exceeds 100, so p restarts and the bar
            ' shows 30.
            If p + passo > ImportaParziale.ProgressBar1.Maximum Then p = 0
            p = p + passo
            ImportaParziale.ProgressBar1.Value = p
            rrcd0.MoveNext()
        Loop

        rrcd0.Close()
        'AGGIORNA DATA CHIUSURA REPORT
        Ssql = "select * from progetti where not DateReportLocked is null"
        rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset,
                      ADODB.LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            ImportaParziale.Comunica.Text = "Progetti - Data Chiusura Report"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            rrcd0.MoveLast()
            passo = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            p = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = p
        End If
        Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
            ' kl always holds the source date of the current record. Ak is set only when the
            ' head-office row has a date; DclNull tells when it had none.
            kl = rrcd0("DateReportLocked").Value
            'completa progetto
            Ssql = "select * from "
            Ssql = Ssql & vbCrLf & " progetti"
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " ID = " & rrcd0("id").Value
            rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset,
                       ADODB.LockTypeEnum.adLockPessimistic)
            ' Trovato and DclNull keep the state of the target row after rrcd1 is closed, because
            ' AggiornaLggReportLocked is called only after the Close. Source rows with no target
            ' row are skipped entirely.
            Dim Trovato As Boolean = Not rrcd1.EOF
            Dim DclNull As Boolean = False
            If Not rrcd1.EOF Then

                If Not IsDBNull(rrcd1("DateReportLocked").Value) Then
                    Ak = rrcd1("DateReportLocked").Value
                    If Ak < kl Then
                        rrcd1("DateReportLocked").Value =
                            rrcd0("DateReportLocked").Value
                    End If
                Else
                    DclNull = True
                    rrcd1("DateReportLocked").Value =
                        rrcd0("DateReportLocked").Value
                End If
                ' Only a found target row is saved. Its date is replaced only when it was null or
                ' earlier than the source date.
                rrcd1.Update()
            End If
            ' The ID is read from the source record, which matches the destination ID.
            Ay = rrcd0("id").Value
            If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
            ' A null target date gives the range F_DataMinProgetto to kl. Otherwise the call is
            ' made only when kl is later than the old target date Ak. For a row the first loop
            ' already advanced, kl equals Ak, so no second call is made.
            If Trovato Then
                If DclNull Then
                    Ak = F_DataMinProgetto(Ay)
                    AggiornaLggReportLocked(Ay, Ak, kl, DbOut, DbSource)
                Else
                    If kl > Ak Then
                        AggiornaLggReportLocked(Ay, Ak, kl, DbOut, DbSource)
                    End If
                End If
            End If
            If p + passo > ImportaParziale.ProgressBar1.Maximum Then p = 0
            p = p + passo
            ImportaParziale.ProgressBar1.Value = p
            rrcd0.MoveNext()

        Loop
        rrcd0.Close()
        CnS.Close()
        ' These imports run in this fixed order after CnS is closed. AggiornaSynchro then records
        ' the run for IdSource, with a text naming DbOut.
        Import_progettiarchivio(DbOut, DbSource)
        Import_progettitermine(DbOut, DbSource)
        Import_ProgettiTermineHq(DbOut, DbSource)
        Import_ProgettiTitoli(DbOut, DbSource)
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Progetti Prevale Loco", "")
        ' Exit Sub keeps the normal path from falling into the error handler.
        Exit Sub
' Resume Next returns to the statement after the one that failed, so a single bad row or query
' never stops the whole import.
errori:
        MsgBox(Err.Description)
        Resume Next

    End Sub

End Module
