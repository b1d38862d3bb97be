Imports ADODB
Partial Module ImportaInHq1
    ''' <summary>
    ''' Replaces the whole AreeGeografiche table instead of merging into it. It empties the table,
    ''' then copies every source row in one INSERT ... SELECT, with no row-by-row pass afterwards.
    ''' </summary>
    Public Sub Import_AreeGeografiche(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo errori

        Err.Clear()
        ' The table name is unqualified, so the DELETE acts on whatever database cn is connected
        ' to. The INSERT targets the bracketed DbOut name, so both must be the same database for
        ' the copy to land in the emptied table.
        sSql = "DELETE from AreeGeografiche"
        cn.Execute(sSql)
        sSql = ""
        ' DbOut and DbSource are spliced in as bracketed three-part names, so one statement reads
        ' from one database and writes to the other.
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[AreeGeografiche] ("
        sSql = sSql & vbCrLf & "IdAreaGeo"
        sSql = sSql & vbCrLf & " ,Descrizione"
        sSql = sSql & vbCrLf & " ,IdSede"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,IdSedelocale"
        sSql = sSql & vbCrLf & " ,IdSedePrincipale"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "IdAreaGeo"
        sSql = sSql & vbCrLf & " ,Descrizione"
        sSql = sSql & vbCrLf & " ,IdSede"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,IdSedelocale"
        sSql = sSql & vbCrLf & " ,IdSedePrincipale"
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[AreeGeografiche]"
        ' The return of CreaEseguiSpImport is not used, so nothing here tells how many rows were
        ' copied.
        CreaEseguiSpImport(sSql)
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Aree Geografiche", "")
        Exit Sub
errori:
        MsgBox(Err.Description)
        ' Resume Next continues at the statement after the one that failed. A failed DELETE
        ' therefore still leads to the INSERT and the log entry, and each error gets its own
        ' message box.
        Resume Next
    End Sub
    ''' <summary>
    ''' Merges the area-to-site links in two steps. A set-based insert adds the pairs missing from
    ''' the target, then a row-by-row upsert from the synchro connection also rewrites DataInvio on
    ''' pairs that already existed.
    ''' </summary>
    Public Sub Import_AreeGeograficheSede(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo errori
        Dim TotRec As Double
        ' Passo holds the unrounded running bar value as a Double, so rounding of each step is not
        ' carried into the next one.
        Dim Passo As Double
        Err.Clear()
        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[AreeGeograficheSede] ("
        sSql = sSql & vbCrLf & "IdAreaGeo"
        sSql = sSql & vbCrLf & " ,IdSede"
        sSql = sSql & vbCrLf & " ,DataInvio"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "IdAreaGeo"
        sSql = sSql & vbCrLf & " ,IdSede"
        sSql = sSql & vbCrLf & " ,DataInvio"
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[AreeGeograficheSede]"
        sSql = sSql & vbCrLf & " where "
        ' NOT EXISTS on both IdAreaGeo and IdSede makes the insert skip any pair already in DbOut,
        ' so a second run adds nothing.
        sSql = sSql & vbCrLf & " NOT Exists ( select IdAreaGeo  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[AreeGeograficheSede]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IdAreaGeo = [" & DbSource & "].[dbo].[AreeGeograficheSede].IdAreaGeo"
        sSql = sSql & vbCrLf & " and "
        sSql = sSql & vbCrLf & " IdSede = [" & DbSource & "].[dbo].[AreeGeograficheSede].IdSede"
        sSql = sSql & vbCrLf & ")"

        CreaEseguiSpImport(sSql)

        ' The second pass reads through CnS, opened on StringaSynchro, and writes through cn. Its
        ' source and target are set by those connections, not by DbOut and DbSource.
        CnS.Open(StringaSynchro)
        sSql = "select * from AreeGeograficheSede"
        rrcd0.Open(sSql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' Progress setup runs only when rows exist. On an empty set TotRec stays 0, the division
        ' by RecordCount never happens and the loop body is skipped.
        If Not rrcd0.EOF Then
            ImportaParziale.Comunica.Text = "AreeGeograficheSede"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            ' The cursor goes to the last row for RecordCount and then back to the first, so the
            ' loop starts at the first record.
            rrcd0.MoveLast()
            ' TotRec is the bar share of one record. With Maximum 100 and 400 rows, each row adds
            ' 0.25. With 3 rows, each adds 33.33, giving bar values of about 33, 67 and 100.
            TotRec = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            Passo = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = Passo
        End If
        Do While Not rrcd0.EOF
            sSql = "select * from "
            sSql = sSql & vbCrLf & " AreeGeograficheSede"
            sSql = sSql & vbCrLf & " where "
            ' The match is on the IdAreaGeo and IdSede pair, so each source row updates only its
            ' own pair.
            sSql = sSql & vbCrLf & " IdAreaGeo = " & rrcd0!IdAreaGeo
            ' The ids are appended without quotes, so both fields are expected to be numeric.
            sSql = sSql & vbCrLf & " and IdSede = " & rrcd0!idsede
            rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' When cn has no row for this pair, AddNew starts one; otherwise the found row is
            ' overwritten. This makes the loop an upsert keyed on the pair.
            If rrcd1.EOF Then
                rrcd1.AddNew()
            End If
            rrcd1!IdAreaGeo = rrcd0!IdAreaGeo
            rrcd1!idsede = rrcd0!idsede
            rrcd1!DataInvio = rrcd0!DataInvio

            rrcd1.Update()
            ' rrcd1 is opened again for each source row, so it has to be closed here before the
            ' next iteration calls Open.
            rrcd1.Close()
            ' If the next step would pass Maximum, Passo wraps to 0 first. A sum pushed just over
            ' the top by floating-point error restarts the bar instead of being assigned above
            ' Maximum.
            If Passo + TotRec > ImportaParziale.ProgressBar1.Maximum Then
                Passo = 0
            End If
            Passo = Passo + TotRec
            ImportaParziale.ProgressBar1.Value = Passo
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        CnS.Close()
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Sede Area Geografica", "")
        Exit Sub
errori:
        MsgBox(Err.Description)
        ' There is no Resume here. After the message the procedure ends, skipping the rest of the
        ' loop and the log entry.
        ChiudiRecordsetImportHq1()
    End Sub
    ''' <summary>
    ''' Adds project areas whose Codice is missing from the target. Then, only under the site
    ''' condition below, it rewrites the description of every code row by row.
    ''' </summary>
    Public Sub Import_AreeProgetti(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo errori
        Dim TotRec As Double
        Dim Passo As Double
        Err.Clear()
        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[AreeProgetti] ("
        sSql = sSql & vbCrLf & "Codice"
        sSql = sSql & vbCrLf & " ,Descrizione"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "Codice"
        sSql = sSql & vbCrLf & " ,Descrizione"
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[AreeProgetti]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " NOT Exists ( select Codice  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[AreeProgetti]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " Codice = [" & DbSource & "].[dbo].[AreeProgetti].Codice"
        sSql = sSql & vbCrLf & ")"

        CreaEseguiSpImport(sSql)
        ' The row pass runs when the global site is not 1, or in coordination mode when the global
        ' site differs from Id_sede. For global site 1 outside coordination, only the set-based
        ' insert happens.
        If Id_SedeGlobale <> 1 Or (Is_Coordinamento And Id_SedeGlobale <> Id_sede) Then
            CnS.Open(StringaSynchro)
            sSql = "select * from AreeProgetti"
            rrcd0.Open(sSql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "AreeProgetti"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                TotRec = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                Passo = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = Passo
            End If
            ' Checking State first ends the loop when rrcd0 failed to open. The Resume Next
            ' handler lets execution reach this line after such a failure.
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
                sSql = "select * from "
                sSql = sSql & vbCrLf & " AreeProgetti"
                sSql = sSql & vbCrLf & " where "
                ' The match uses LIKE, with the code passed through Controlla_Likestringa and
                ' wrapped in quotes, unlike the numeric equality matches in the other imports.
                sSql = sSql & vbCrLf & " Codice like '" & Controlla_Likestringa(rrcd0!Codice) & "'"
                rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If
                ' Only Codice and Descrizione are written, so a code already present keeps its row
                ' and takes the source description.
                rrcd1!Codice = rrcd0!Codice
                rrcd1!descrizione = rrcd0!descrizione
                rrcd1.Update()
                rrcd1.Close()
                If Passo + TotRec > ImportaParziale.ProgressBar1.Maximum Then
                    Passo = 0
                End If
                Passo = Passo + TotRec
                ImportaParziale.ProgressBar1.Value = Passo
                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Aree Attività", "")
        Exit Sub
errori:
        MsgBox(Err.Description)
        ' Resume Next goes on with the statement after the failing one, so the procedure keeps
        ' running and still reaches the log entry.
        Resume Next
    End Sub
    ''' <summary>
    ''' Keeps the state-to-site pairs in line with the source in three steps. It inserts missing
    ''' pairs, deletes target pairs the source no longer has under the condition below, and then
    ''' upserts every row from the synchro connection.
    ''' </summary>
    Public Sub Import_AreeStati(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo errori
        Dim TotRec As Double
        Dim Passo As Double
        Err.Clear()
        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[AreeStati] ("
        sSql = sSql & vbCrLf & "IdStato"
        sSql = sSql & vbCrLf & " ,Idsede"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "IdStato"
        sSql = sSql & vbCrLf & " ,Idsede"
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[AreeStati]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " NOT Exists ( select IdStato  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[AreeStati]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IdStato = [" & DbSource & "].[dbo].[AreeStati].IdStato"
        sSql = sSql & vbCrLf & " and "
        sSql = sSql & vbCrLf & " Idsede = [" & DbSource & "].[dbo].[AreeStati].Idsede"
        sSql = sSql & vbCrLf & ")"

        CreaEseguiSpImport(sSql)
        ' Unlike the project areas, the coordination case here requires the global site to equal
        ' Id_sede. With global site 1 and no coordination match, pairs removed from the source
        ' stay in the target.
        If Id_SedeGlobale <> 1 Or (Is_Coordinamento And Id_SedeGlobale = Id_sede) Then
            ' Removes every DbOut pair with no matching IdStato and Idsede in DbSource. Together
            ' with the insert above, the target then holds exactly the source's pairs.
            sSql = "DELETE FROM [" & DbOut & "].[dbo].[AreeStati] "
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " NOT Exists ( select IdStato  "
            sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[AreeStati]"
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " IdStato = [" & DbOut & "].[dbo].[AreeStati].IdStato"
            sSql = sSql & vbCrLf & " and "
            sSql = sSql & vbCrLf & " Idsede = [" & DbOut & "].[dbo].[AreeStati].Idsede"
            sSql = sSql & vbCrLf & ")"
            CreaEseguiSpImport(sSql)
        End If
        ' This row pass has no site condition and runs in every case.
        CnS.Open(StringaSynchro)
        sSql = "select * from AreeStati"
        rrcd0.Open(sSql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            ImportaParziale.Comunica.Text = "AreeStati"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            rrcd0.MoveLast()
            TotRec = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            Passo = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = Passo
        End If
        Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
            sSql = "select * from "
            sSql = sSql & vbCrLf & " AreeStati"
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " IdStato = " & rrcd0!IdStato
            sSql = sSql & vbCrLf & " and "
            sSql = sSql & vbCrLf & " idsede = " & rrcd0!idsede
            rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' Both fields written are the match keys, so an existing pair is rewritten with the
            ' same values; only missing pairs add data.
            If rrcd1.EOF Then
                rrcd1.AddNew()
            End If
            rrcd1!IdStato = rrcd0!IdStato
            rrcd1!idsede = rrcd0!idsede
            rrcd1.Update()
            rrcd1.Close()
            If Passo + TotRec > ImportaParziale.ProgressBar1.Maximum Then
                Passo = 0
            End If
            Passo = Passo + TotRec
            ImportaParziale.ProgressBar1.Value = Passo
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        CnS.Close()
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Aree e Stati", "")
        Exit Sub
errori:
        MsgBox(Err.Description)
        ChiudiRecordsetImportHq1()
    End Sub
    ''' <summary>
    ''' Imports bank accounts keyed by IDConto. The same local-site filters apply to both the
    ''' set-based insert and the row pass, so some sites' accounts are left out of both.
    ''' </summary>
    Public Sub Import_banche(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo errori
        Dim TotRec As Double
        Dim Passo As Double
        Err.Clear()
        sSql = ""
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[banche] ("
        sSql = sSql & vbCrLf & " IDConto ,"
        sSql = sSql & vbCrLf & " IDSede,"
        sSql = sSql & vbCrLf & " idValuta,"

        sSql = sSql & vbCrLf & " idProgetto,"
        sSql = sSql & vbCrLf & " IdStato,"
        sSql = sSql & vbCrLf & " Banca ,"
        sSql = sSql & vbCrLf & " Luogo,"
        sSql = sSql & vbCrLf & " CIN ,"
        sSql = sSql & vbCrLf & " ABI ,"
        sSql = sSql & vbCrLf & " CAB ,"
        sSql = sSql & vbCrLf & " CC ,"
        sSql = sSql & vbCrLf & " IBAN ,"
        sSql = sSql & vbCrLf & " SWIFT ,"
        sSql = sSql & vbCrLf & " ComodoAutoNumberSede,"
        sSql = sSql & vbCrLf & " idSedeLocale"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & " IDConto ,"
        sSql = sSql & vbCrLf & " IDSede,"
        sSql = sSql & vbCrLf & " idValuta,"
        sSql = sSql & vbCrLf & " idProgetto,"
        sSql = sSql & vbCrLf & " IdStato,"
        sSql = sSql & vbCrLf & " Banca ,"
        sSql = sSql & vbCrLf & " Luogo,"
        sSql = sSql & vbCrLf & " CIN ,"
        sSql = sSql & vbCrLf & " ABI ,"
        sSql = sSql & vbCrLf & " CAB ,"
        sSql = sSql & vbCrLf & " CC ,"
        sSql = sSql & vbCrLf & " IBAN ,"
        sSql = sSql & vbCrLf & " SWIFT ,"
        sSql = sSql & vbCrLf & " ComodoAutoNumberSede,"
        sSql = sSql & vbCrLf & " idSedeLocale"
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[banche]"
        sSql = sSql & vbCrLf & " where "
        ' Each optional filter ends with "and", so the NOT EXISTS clause can always follow. With
        ' neither filter, the WHERE holds only NOT EXISTS.
        If Id_SedeGlobale = 1 Then
            sSql = sSql & vbCrLf & " idsedelocale > 1"
            sSql = sSql & vbCrLf & " and "
        End If
        ' In coordination with a global site other than Id_sede, accounts of local site 1 and of
        ' the global site are left out. For example, global site 3 gives "idsedelocale > 1 and not
        ' idsedelocale = 3". If the global site is 1, both filters apply and the "> 1" test
        ' appears twice.
        If Is_Coordinamento And Id_SedeGlobale <> Id_sede Then
            sSql = sSql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            sSql = sSql & vbCrLf & " and "
        End If
        sSql = sSql & vbCrLf & " NOT Exists ( select IDConto  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[banche]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IDConto = [" & DbSource & "].[dbo].[banche].IDConto"
        sSql = sSql & vbCrLf & ")"


        CreaEseguiSpImport(sSql)

        CnS.Open(StringaSynchro)
        sSql = "select * from banche"
        If Id_SedeGlobale = 1 Then
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " idsedelocale > 1 "
        End If
        If Is_Coordinamento And Id_SedeGlobale <> Id_sede Then
            ' The keyword depends on whether the first filter already opened a WHERE: global site
            ' 1 continues with "and", any other site starts with "where". The recordset therefore
            ' uses the same filters as the insert.
            sSql = sSql & vbCrLf & If(Id_SedeGlobale = 1, " and", " where") & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
        End If
        rrcd0.Open(sSql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            ImportaParziale.Comunica.Text = "banche"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            rrcd0.MoveLast()
            TotRec = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            Passo = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = Passo
        End If
        Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
            sSql = "select * from "
            sSql = sSql & vbCrLf & " banche"
            sSql = sSql & vbCrLf & " where "
            ' IDConto is the only match key and is appended unquoted, so each source account
            ' updates at most the target row with that id.
            sSql = sSql & vbCrLf & " IDConto = " & rrcd0!idconto
            rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd1.EOF Then
                rrcd1.AddNew()
            End If
            rrcd1!idprogetto = rrcd0!idprogetto
            rrcd1!Luogo = rrcd0!Luogo
            rrcd1!Banca = rrcd0!banca
            rrcd1!IdStato = rrcd0!IdStato
            rrcd1!IBAN = rrcd0!IBAN
            rrcd1!SWIFT = rrcd0!SWIFT
            rrcd1!CIN = rrcd0!CIN
            rrcd1!Abi = rrcd0!Abi
            rrcd1!Cab = rrcd0!Cab
            rrcd1!cc = rrcd0!cc
            ' Writing idconto also sets the key on rows just started by AddNew, so new rows keep
            ' the source's account id.
            rrcd1!idconto = rrcd0!idconto
            rrcd1!idValuta = rrcd0!idValuta
            rrcd1!IDSede = rrcd0!IDSede
            rrcd1!idSedeLocale = rrcd0!idSedeLocale
            rrcd1!ComodoAutoNumberSede = rrcd0!ComodoAutoNumberSede

            rrcd1.Update()
            rrcd1.Close()
            If Passo + TotRec > ImportaParziale.ProgressBar1.Maximum Then
                Passo = 0
            End If
            Passo = Passo + TotRec
            ImportaParziale.ProgressBar1.Value = Passo
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        CnS.Close()
        AggiornaSynchro(Id_SedeGlobale, "Import in " & DbOut & " Banche", "")
        Exit Sub
' Any error shows its message, closes what is open and stops the import without the log.
errori:
        MsgBox(Err.Description)
        ChiudiRecordsetImportHq1()
    End Sub

End Module
