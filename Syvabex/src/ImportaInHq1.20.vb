' Copies fixed-asset records (Cespiti) and their depreciation rows (CespitiAmmortamenti) from a
' source database into a target database, one local site (IdSedeLocale) at a time. Import_Cespiti
' first reads the distinct site ids through the synchro connection. For each site it runs a
' set-based INSERT ... SELECT that adds only rows whose key is absent in the target, then a
' row-by-row upsert through ADODB recordsets. It then calls Import_CespitiAmmortamenti and three
' further per-site imports, and records the step with AggiornaSynchro. The procedures share
' module-level state: Ssql, the connections CnS and cn, the recordsets rrcd0 and rrcd1, and the
' ImportaParziale progress form.
Imports ADODB
Partial Module ImportaInHq1

''' <summary>
''' Ssql is rebuilt from scratch for each query. DbOut and DbSource appear only in the bulk INSERT;
''' the per-row pass reads through CnS and writes through cn, whatever databases those connections
''' point to.
''' </summary>
Public Sub Import_Cespiti(ByRef DbOut As String, ByRef DbSource As String)
    Dim rrcd00 As ADODB.Recordset
    On Error GoTo errori
    Dim OldProg As Double, Increm As Double
    Err.Clear()
    NumInd = 0
    ' arrInd is reset to one slot so the site list starts empty on every run; it grows with ReDim
    ' Preserve below.
    ReDim arrInd(NumInd)
    CnS.Open(Variabili.StringaSynchro)

    ' Lists the sites present in the synchro Cespiti table; null sites are excluded so each entry
    ' can be inlined as a number in later WHERE clauses.
    Ssql = "select idsedelocale from Cespiti where not " & "IdSedeLocale" & " is null"
    ' When the global site is 1, site 1 itself is left out and only sites with ids above 1 are
    ' imported.
    If Id_SedeGlobale = 1 Then
        Ssql = Ssql & vbCrLf & " and "
        Ssql = Ssql & vbCrLf & " idsedelocale > 1"
    End If
    Dim Sede_Coordinat As Double
    Sede_Coordinat = Funzioni_leggi_conto_fornitori.F_Coordinamento(Id_SedeGlobale)
    ' Not binds looser than =, so this reads Sede_Coordinat And (Id_SedeGlobale <> Id_sede). It
    ' holds when F_Coordinamento's result is nonzero (for instance 1) and the current site is not
    ' the global one; then both site 1 and the global site are excluded.
    If Sede_Coordinat And Not Id_SedeGlobale = Id_sede Then
        Ssql = Ssql & vbCrLf & " and idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
    End If
    ' GROUP BY on the single column makes each site id appear once, so no site is imported twice
    ' in the loop below.
    Ssql = Ssql & vbCrLf & " group by IdSedeLocale "
    ' rrcd00 is only another reference to the rrcd0 object, so it has to be closed before rrcd0 is
    ' reopened for each site.
    rrcd00 = rrcd0
    rrcd00.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
    NumInd = 0
    ' If no site qualifies, the list falls back to the current site Id_sede, so the loop below
    ' always runs at least once; an empty result gives arrInd = {Id_sede} and NumInd = 0.
    If Not rrcd00.EOF Then
        arrInd(NumInd) = rrcd00.Fields("idsedelocale").Value
    Else
        arrInd(NumInd) = Id_sede
    End If

    ' The first row is already stored in slot 0, so the cursor skips it before the loop appends
    ' the rest; with sites 2, 5, 7 the result is arrInd = {2, 5, 7} and NumInd = 2.
    If Not rrcd00.EOF Then rrcd00.MoveNext()
    Do While Not rrcd00.EOF
        NumInd = NumInd + 1
        ReDim Preserve arrInd(NumInd)
        arrInd(NumInd) = rrcd00.Fields("idsedelocale").Value
        rrcd00.MoveNext()
    Loop
    rrcd00.Close()
    ' CnS is closed here because the per-site block opens it again before reading.
    CnS.Close()
    rrcd00 = Nothing

    ' For each site: bulk copy of new assets, per-row upsert, then the dependent tables for the
    ' same site.
    For PS = 0 To NumInd

        C_Sede = arrInd(PS)
        Ssql = ""
        ' Copies only the source rows of this site whose IdCespite is not yet in the target. The
        ' correlated NOT EXISTS names the source table in full, so the inner IdCespite refers to
        ' the target and the outer one to the source row. A second run therefore inserts nothing
        ' new.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[Cespiti] ("
        Ssql = Ssql & vbCrLf & "IdCespite"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdOrigine"
        Ssql = Ssql & vbCrLf & " ,IdField"
        Ssql = Ssql & vbCrLf & " ,DataInizioProcedura"
        Ssql = Ssql & vbCrLf & " ,DataAcquisto"
        Ssql = Ssql & vbCrLf & " ,DataInstallazione"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IDContatto"
        Ssql = Ssql & vbCrLf & " ,Marca"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,PrezzoUnitario"
        Ssql = Ssql & vbCrLf & " ,Quantità"
        Ssql = Ssql & vbCrLf & " ,QuotaAmm"
        Ssql = Ssql & vbCrLf & " ,QuotaAmmAcc"
        Ssql = Ssql & vbCrLf & " ,Importo"
        Ssql = Ssql & vbCrLf & " ,Euro"
        Ssql = Ssql & vbCrLf & " ,IDFondo"
        Ssql = Ssql & vbCrLf & " ,DataTransazione"
        Ssql = Ssql & vbCrLf & " ,NumeroFattura"
        Ssql = Ssql & vbCrLf & " ,Titolo"
        Ssql = Ssql & vbCrLf & " ,IDCondizioni"
        Ssql = Ssql & vbCrLf & " ,IDCQuota"
        Ssql = Ssql & vbCrLf & " ,IdSedeCompetenza"
        Ssql = Ssql & vbCrLf & " ,IdSedeLocale"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdCespite"
        Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdOrigine"
        Ssql = Ssql & vbCrLf & " ,IdField"
        Ssql = Ssql & vbCrLf & " ,DataInizioProcedura"
        Ssql = Ssql & vbCrLf & " ,DataAcquisto"
        Ssql = Ssql & vbCrLf & " ,DataInstallazione"
        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,IDConto"
        Ssql = Ssql & vbCrLf & " ,IDContatto"
        Ssql = Ssql & vbCrLf & " ,Marca"
        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,IdValuta"
        Ssql = Ssql & vbCrLf & " ,PrezzoUnitario"
        Ssql = Ssql & vbCrLf & " ,Quantità"
        Ssql = Ssql & vbCrLf & " ,QuotaAmm"
        Ssql = Ssql & vbCrLf & " ,QuotaAmmAcc"
        Ssql = Ssql & vbCrLf & " ,Importo"
        Ssql = Ssql & vbCrLf & " ,Euro"
        Ssql = Ssql & vbCrLf & " ,IDFondo"
        Ssql = Ssql & vbCrLf & " ,DataTransazione"
        Ssql = Ssql & vbCrLf & " ,NumeroFattura"
        Ssql = Ssql & vbCrLf & " ,Titolo"
        Ssql = Ssql & vbCrLf & " ,IDCondizioni"
        Ssql = Ssql & vbCrLf & " ,IDCQuota"
        Ssql = Ssql & vbCrLf & " ,IdSedeCompetenza"
        Ssql = Ssql & vbCrLf & " ,IdSedeLocale"
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[Cespiti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " " & "IdSedeLocale" & " =" & C_Sede
        Ssql = Ssql & vbCrLf & " and "
        Ssql = Ssql & vbCrLf & " NOT Exists ( select " & "IdCespite" & "  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[Cespiti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " " & "IdCespite" & " = [" & DbSource & "].[dbo].[Cespiti]." & "IdCespite"
        Ssql = Ssql & vbCrLf & ")"
        ' The row-by-row pass below runs after this statement in every case, and it also updates
        ' assets that already existed in the target.
        CreaEseguiSpImport(Ssql)

        CnS.Open(Variabili.StringaSynchro)
        Ssql = "select * from Cespiti"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " " & "IdSedeLocale" & " =" & C_Sede

        ' Reads every asset of this site from the synchro database. This pass also overwrites
        ' target rows that the bulk insert skipped because they already existed.
        rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            ImportaParziale.Comunica.Text = "Cespiti"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            ' MoveLast then MoveFirst leave the cursor on the first row for the loop. Increm
            ' splits the bar evenly, so Maximum 100 and 4 rows give 25 per row. The division runs
            ' only when a row exists, so RecordCount is at least 1.
            rrcd0.MoveLast()
            Increm = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            OldProg = 0

            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = OldProg
        End If

        Do While Not rrcd0.EOF
            Ssql = "select * from "
            Ssql = Ssql & vbCrLf & " Cespiti"
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " " & "IdCespite" & " = " & rrcd0.Fields("IdCespite").Value
            ' Looks up the asset in the target by IdCespite through cn. An empty result starts a
            ' new record with AddNew; otherwise the first matching row is edited in place.
            rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If rrcd1.EOF Then
                rrcd1.AddNew()
            End If

            ' Every column is copied, including the key, so a new row gets the source IdCespite
            ' and an existing row keeps the same one.
            rrcd1.Fields("IdCespite").Value = rrcd0("IdCespite").Value
            rrcd1.Fields("NumeroTransazione").Value = rrcd0("NumeroTransazione").Value
            rrcd1.Fields("idsede").Value = rrcd0("idsede").Value
            rrcd1.Fields("idorigine").Value = rrcd0("idorigine").Value
            rrcd1.Fields("IdField").Value = rrcd0("IdField").Value
            rrcd1.Fields("DataInizioProcedura").Value = rrcd0("DataInizioProcedura").Value
            rrcd1.Fields("DataAcquisto").Value = rrcd0("DataAcquisto").Value
            rrcd1.Fields("DataInstallazione").Value = rrcd0("DataInstallazione").Value
            rrcd1.Fields("idprogetto").Value = rrcd0("idprogetto").Value
            rrcd1.Fields("idconto").Value = rrcd0("idconto").Value
            rrcd1.Fields("idContatto").Value = rrcd0("idContatto").Value
            rrcd1.Fields("Marca").Value = rrcd0("Marca").Value
            rrcd1.Fields("descrizione").Value = rrcd0("descrizione").Value
            rrcd1.Fields("IdValuta").Value = rrcd0("IdValuta").Value
            rrcd1.Fields("PrezzoUnitario").Value = rrcd0("PrezzoUnitario").Value
            rrcd1.Fields("Quantità").Value = rrcd0("Quantità").Value
            rrcd1.Fields("QuotaAmm").Value = rrcd0("QuotaAmm").Value
            rrcd1.Fields("QuotaAmmAcc").Value = rrcd0("QuotaAmmAcc").Value
            rrcd1.Fields("importo").Value = rrcd0("importo").Value
            rrcd1.Fields("Euro").Value = rrcd0("Euro").Value
            rrcd1.Fields("IDFondo").Value = rrcd0("IDFondo").Value
            rrcd1.Fields("dataTransazione").Value = rrcd0("dataTransazione").Value
            rrcd1.Fields("NumeroFattura").Value = rrcd0("NumeroFattura").Value
            rrcd1.Fields("Titolo").Value = rrcd0("Titolo").Value
            rrcd1.Fields("IDCondizioni").Value = rrcd0("IDCondizioni").Value
            rrcd1.Fields("IDCQuota").Value = rrcd0("IDCQuota").Value
            rrcd1.Fields("IdSedeCompetenza").Value = rrcd0("IdSedeCompetenza").Value
            rrcd1.Fields("idsedelocale").Value = rrcd0("idsedelocale").Value

            ' rrcd1 is closed after each row because it is reopened with a different query on the
            ' next iteration.
            rrcd1.Update()
            rrcd1.Close()
            ' When adding Increm would pass Maximum, the bar restarts from 0 rather than taking an
            ' out-of-range value. With 3 rows and Maximum 100 the steps are about 33.3, 66.7 and
            ' 100.
            If OldProg + Increm > ImportaParziale.ProgressBar1.Maximum Then
                OldProg = 0
            End If
            OldProg = OldProg + Increm
            ImportaParziale.ProgressBar1.Value = OldProg
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        CnS.Close()
        ' The dependent tables are imported for the same site, but with database names taken from
        ' ApriDbSede.Nome_Db and Variabili.NomeDbSynchro rather than this procedure's DbOut and
        ' DbSource.
        Call Import_CespitiAmmortamenti(ApriDbSede.Nome_Db, Variabili.NomeDbSynchro, C_Sede)
        Call Import_CespitiGareOfferte(ApriDbSede.Nome_Db, Variabili.NomeDbSynchro, C_Sede)
        Call Import_CespitiOfferte(ApriDbSede.Nome_Db, Variabili.NomeDbSynchro, C_Sede)
        Call Import_ControlloProceduraAcquisti(ApriDbSede.Nome_Db, Variabili.NomeDbSynchro, C_Sede)
        ' Writes one synchro log entry for each site processed.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Cespiti", "")
    Next
    Exit Sub
' Each error shows a message, closes what is still open and stops the import, so no later row is
' written through a closed or half-edited recordset.
errori:
    MsgBox(Err.Description, MsgBoxStyle.OkOnly)
    ChiudiRecordsetImportHq1()
End Sub

''' <summary>
''' Copies the depreciation rows of one site. ComodoAutoNumberSede is the key for both the duplicate
''' check and the upsert; it is called from Import_Cespiti after that site's assets.
''' </summary>
Public Sub Import_CespitiAmmortamenti(ByRef DbOut As String, ByRef DbSource As String, ByRef C_Sede As Double)
    On Error GoTo errori
    Dim OldProg As Double, Increm As Double
    Err.Clear()

    Ssql = ""
    Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[CespitiAmmortamenti] ("
    Ssql = Ssql & vbCrLf & "IdCespite"
    Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
    Ssql = Ssql & vbCrLf & " ,IdSede"
    Ssql = Ssql & vbCrLf & " ,DataInizio"
    Ssql = Ssql & vbCrLf & " ,DataFine"
    Ssql = Ssql & vbCrLf & " ,IdProgetto"
    Ssql = Ssql & vbCrLf & " ,IDConto"
    Ssql = Ssql & vbCrLf & " ,IDCondizioni"
    Ssql = Ssql & vbCrLf & " ,Descrizione"
    Ssql = Ssql & vbCrLf & " ,IdValuta"
    Ssql = Ssql & vbCrLf & " ,Importo"
    Ssql = Ssql & vbCrLf & " ,Euro"
    Ssql = Ssql & vbCrLf & " ,IDCQuota"
    Ssql = Ssql & vbCrLf & " ,DataTransazione"
    Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
    Ssql = Ssql & vbCrLf & " ,idSedeLocale"
    Ssql = Ssql & vbCrLf & " )"
    Ssql = Ssql & vbCrLf & " SELECT "
    Ssql = Ssql & vbCrLf & "IdCespite"
    Ssql = Ssql & vbCrLf & " ,NumeroTransazione"
    Ssql = Ssql & vbCrLf & " ,IdSede"
    Ssql = Ssql & vbCrLf & " ,DataInizio"
    Ssql = Ssql & vbCrLf & " ,DataFine"
    Ssql = Ssql & vbCrLf & " ,IdProgetto"
    Ssql = Ssql & vbCrLf & " ,IDConto"
    Ssql = Ssql & vbCrLf & " ,IDCondizioni"
    Ssql = Ssql & vbCrLf & " ,Descrizione"
    Ssql = Ssql & vbCrLf & " ,IdValuta"
    Ssql = Ssql & vbCrLf & " ,Importo"
    Ssql = Ssql & vbCrLf & " ,Euro"
    Ssql = Ssql & vbCrLf & " ,IDCQuota"
    Ssql = Ssql & vbCrLf & " ,DataTransazione"
    Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
    Ssql = Ssql & vbCrLf & " ,idSedeLocale"
    Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[CespitiAmmortamenti]"
    Ssql = Ssql & vbCrLf & " where "
    Ssql = Ssql & vbCrLf & " " & "IdSedeLocale" & " =" & C_Sede
    Ssql = Ssql & vbCrLf & " and "
    ' Skips rows whose ComodoAutoNumberSede already exists in the target, so repeated runs insert
    ' nothing new for rows already copied.
    Ssql = Ssql & vbCrLf & " NOT Exists ( select " & "ComodoAutoNumberSede" & "  "
    Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[CespitiAmmortamenti]"
    Ssql = Ssql & vbCrLf & " where "
    Ssql = Ssql & vbCrLf & " " & "ComodoAutoNumberSede" & " = [" & DbSource & "].[dbo].[CespitiAmmortamenti]." & "ComodoAutoNumberSede"
    Ssql = Ssql & vbCrLf & ")"
    CreaEseguiSpImport(Ssql)


    ' Unlike Import_Cespiti, the row-by-row upsert runs only when errorImp is True. Otherwise the
    ' bulk insert is the whole copy, and existing target rows are not updated.
    If errorImp = True Then

        CnS.Open(StringaSynchro)
        Ssql = "select * from CespitiAmmortamenti"
        Ssql = Ssql & vbCrLf & " where IdSedeLocale =" & C_Sede
        rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            ImportaParziale.Comunica.Text = "CespitiAmmortamenti"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            rrcd0.MoveLast()
            ' Uses the same even split of the progress bar as Import_Cespiti; it is computed only
            ' when rows exist, so RecordCount is at least 1.
            Increm = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            OldProg = 0

            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = OldProg
        End If

        Do While Not rrcd0.EOF
            Ssql = "select * from "
            Ssql = Ssql & vbCrLf & " CespitiAmmortamenti"
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " " & "ComodoAutoNumberSede" & " = " & rrcd0.Fields("ComodoAutoNumberSede").Value
            ' Upsert keyed by ComodoAutoNumberSede: AddNew when the target lacks the row,
            ' otherwise the found row is edited.
            rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If rrcd1.EOF Then
                rrcd1.AddNew()
            End If


            rrcd1.Fields("IdCespite").Value = rrcd0("IdCespite").Value
            rrcd1.Fields("NumeroTransazione").Value = rrcd0("NumeroTransazione").Value
            rrcd1.Fields("idsede").Value = rrcd0("idsede").Value
            rrcd1.Fields("DataInizio").Value = rrcd0("DataInizio").Value
            rrcd1.Fields("DataFine").Value = rrcd0("DataFine").Value
            rrcd1.Fields("idprogetto").Value = rrcd0("idprogetto").Value
            rrcd1.Fields("idconto").Value = rrcd0("idconto").Value
            rrcd1.Fields("IDCondizioni").Value = rrcd0("IDCondizioni").Value
            rrcd1.Fields("descrizione").Value = rrcd0("descrizione").Value
            rrcd1.Fields("IdValuta").Value = rrcd0("IdValuta").Value
            rrcd1.Fields("importo").Value = rrcd0("importo").Value
            rrcd1.Fields("Euro").Value = rrcd0("Euro").Value
            rrcd1.Fields("IDCQuota").Value = rrcd0("IDCQuota").Value
            rrcd1.Fields("dataTransazione").Value = rrcd0("dataTransazione").Value
            rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0("ComodoAutoNumberSede").Value
            rrcd1.Fields("idsedelocale").Value = rrcd0("idsedelocale").Value
            rrcd1.Update()
            rrcd1.Close()
            If OldProg + Increm > ImportaParziale.ProgressBar1.Maximum Then
                OldProg = 0
            End If
            OldProg = OldProg + Increm
            ImportaParziale.ProgressBar1.Value = OldProg
            rrcd0.MoveNext()

        Loop
        rrcd0.Close()
        CnS.Close()
    End If
    ' The log entry is written for the site even when the row pass was skipped.
    Call AggiornaSynchro(IdSource, "Import in " & DbOut & " Cespiti - Ammortamenti", "")

    Exit Sub
errori:
    MsgBox(Err.Description, MsgBoxStyle.OkOnly)
    ChiudiRecordsetImportHq1()

End Sub

End Module
