' Copies account data from a source database into a target database for three tables: accounts
' (conti), account badges (ContiBadge) and account-to-site links (ContiDipendenze). Each sub first
' runs one set-based INSERT ... SELECT through CreaEseguiSpImport, which adds only the source rows
' whose key is missing in the target. A conditional row-by-row pass can follow: it reads the
' source table through CnS, opens the matching row through cn, adds the row if it is absent,
' overwrites its fields and saves it, while moving the ImportaParziale progress bar. The subs
' share Ssql, rrcd0, rrcd1, CnS and cn, which are declared outside them, so each recordset and CnS
' must be closed before the next open. Each sub ends by logging the step through AggiornaSynchro.
Imports ADODB
Partial Module ImportaInHq1

    Public Sub Import_conti(ByRef DbOut As String, ByRef DbSource As String)
        'Insert non mettere campi bit (si, no)
        On Error GoTo Errore
        Err.Clear()
        Dim avanza As Double
        Dim Avanzamento As Double
        Ssql = ""
        ' The SELECT list below is matched to this column list by position, so a column added or
        ' moved here must be added or moved at the same place in the SELECT.
        Ssql = "INSERT INTO [" & DbOut & "].[dbo].[conti] ("
        Ssql = Ssql & vbCrLf & "IdConto"

        Ssql = Ssql & vbCrLf & " ,NumeroConto"
        Ssql = Ssql & vbCrLf & " ,NomeConto"
        Ssql = Ssql & vbCrLf & " ,IDTipoConto"
        Ssql = Ssql & vbCrLf & " ,IDTitolo"
        Ssql = Ssql & vbCrLf & " ,ContoReport"

        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,IdGruppoCoge"


        Ssql = Ssql & vbCrLf & " ,IdChiave"
        Ssql = Ssql & vbCrLf & " ,category"
        Ssql = Ssql & vbCrLf & " ,Number"

        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdMastro"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"

        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,idgruppi"

        Ssql = Ssql & vbCrLf & " ,Seleziona"

        Ssql = Ssql & vbCrLf & " ,FirstBudget"
        Ssql = Ssql & vbCrLf & " ,Revisions"
        Ssql = Ssql & vbCrLf & " ,UnMisura"
        Ssql = Ssql & vbCrLf & " ,Quant"
        Ssql = Ssql & vbCrLf & " ,Price "

        Ssql = Ssql & vbCrLf & " , IdAreaBil"
        Ssql = Ssql & vbCrLf & " , IdQuadro "
        Ssql = Ssql & vbCrLf & " , IdAreaEts "
        Ssql = Ssql & vbCrLf & " , IdGruppiEts "
        Ssql = Ssql & vbCrLf & " , IdBilETS"
        Ssql = Ssql & vbCrLf & " , IdEcon  "


        Ssql = Ssql & vbCrLf & " )"

        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdConto"
        Ssql = Ssql & vbCrLf & " ,NumeroConto"
        Ssql = Ssql & vbCrLf & " ,NomeConto"
        Ssql = Ssql & vbCrLf & " ,IDTipoConto"
        Ssql = Ssql & vbCrLf & " ,IDTitolo"
        Ssql = Ssql & vbCrLf & " ,ContoReport"

        Ssql = Ssql & vbCrLf & " ,IdProgetto"
        Ssql = Ssql & vbCrLf & " ,IdGruppoCoge"


        Ssql = Ssql & vbCrLf & " ,IdChiave"
        Ssql = Ssql & vbCrLf & " ,category"
        Ssql = Ssql & vbCrLf & " ,Number"

        Ssql = Ssql & vbCrLf & " ,Descrizione"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdMastro"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"

        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,idgruppi"

        ' Seleziona is not copied from the source; every inserted row gets 0 here.
        Ssql = Ssql & vbCrLf & " ,0"

        Ssql = Ssql & vbCrLf & " ,FirstBudget"
        Ssql = Ssql & vbCrLf & " ,Revisions"
        Ssql = Ssql & vbCrLf & " ,UnMisura"
        Ssql = Ssql & vbCrLf & " ,Quant"
        Ssql = Ssql & vbCrLf & " ,Price "

        Ssql = Ssql & vbCrLf & " , IdAreaBil"
        Ssql = Ssql & vbCrLf & " , IdQuadro "
        Ssql = Ssql & vbCrLf & " , IdAreaEts "
        Ssql = Ssql & vbCrLf & " , IdGruppiEts "
        Ssql = Ssql & vbCrLf & " , IdBilETS"
        Ssql = Ssql & vbCrLf & " , IdEcon  "


        ' NOT EXISTS on IdConto inserts only accounts the target lacks and leaves existing target
        ' rows as they are, so running this twice adds nothing the second time; existing rows are
        ' refreshed by the loop further down.
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[conti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " NOT Exists ( select IdConto  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[conti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " [" & DbOut & "].[dbo].[conti].IdConto = [" & DbSource & "].[dbo].[conti].IdConto"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpImport(Ssql)


        ' Runs only when IsNt(F_sede) is false. It deletes a target account only if all three
        ' tests hold: its IdConto is absent from the source, no Partitadoppia row uses it, and its
        ' idsedelocale equals F_sede. For example, account 42 missing from the source but used in
        ' Partitadoppia is kept.
        If Not IsNothing.IsNt(F_sede) Then
            Ssql = "DELETE FROM [" & DbOut & "].[dbo].[conti] "
            Ssql = Ssql & vbCrLf & " WHERE NOT Exists ( select IdConto  "
            Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[conti]"
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " [" & DbSource & "].[dbo].[conti].IdConto = [" & DbOut & "].[dbo].[conti].IdConto"
            Ssql = Ssql & vbCrLf & ")"
            Ssql = Ssql & vbCrLf & " AND NOT Exists ( select IdConto  "
            Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[Partitadoppia]"
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " IdConto = [" & DbOut & "].[dbo].[conti].IdConto"
            Ssql = Ssql & vbCrLf & ")"


            ' The text of F_sede is placed directly into the SQL as the compared value.
            Ssql = Ssql & vbCrLf & " AND [" & DbOut & "].[dbo].[conti].idsedelocale = " & F_sede & ""

            CreaEseguiSpImport(Ssql)
        End If


        ' CnS stays open through the loop and the V_vellalor updates and is closed only at the
        ' end. ADO raises an error if an open connection is opened again, so the next sub needs it
        ' closed.
        CnS.Open(StringaSynchro)

        Ssql = "select * from conti"
        ' With Id_SedeGlobale = 1 only accounts whose idsedelocale is above 1 are read; any other
        ' value reads every account.
        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 "
        End If

        rrcd0.Open(Ssql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then

            ImportaParziale.Comunica.Text = "conti"
            ImportaParziale.Refresh()

            ImportaParziale.ProgressBar1.Visible = True
            ' MoveLast makes the keyset cursor's RecordCount reliable. The bar step is Maximum /
            ' RecordCount, so Maximum 100 with 400 rows gives 0.25 per row. On an empty set this
            ' block is skipped and the loop does not run, so no division takes place.
            rrcd0.MoveLast()
            Avanzamento = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            avanza = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = avanza
        End If

        ' The State test stops the loop if rrcd0 failed to open and the handler resumed past that
        ' failure.
        Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF

            Ssql = "select * from "
            Ssql = Ssql & vbCrLf & " conti"
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " IdConto = " & rrcd0.Fields("idconto").Value & ""

            ' The target row is looked up on cn, not CnS, and the source idconto is written into
            ' the query as a literal.
            rrcd1.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' When no row is found a new one is added; otherwise the found row is edited in place.
            ' Either way every field below is overwritten, so the loop acts as an
            ' insert-or-update.
            If rrcd1.EOF Then

                rrcd1.AddNew()
            End If

            rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
            rrcd1.Fields("NumeroConto").Value = rrcd0.Fields("NumeroConto").Value
            rrcd1.Fields("NomeConto").Value = rrcd0.Fields("NomeConto").Value

            rrcd1.Fields("IDTipoConto").Value = rrcd0.Fields("IDTipoConto").Value
            rrcd1.Fields("ContoReport").Value = rrcd0.Fields("ContoReport").Value
            rrcd1.Fields("idprogetto").Value = rrcd0.Fields("idprogetto").Value
            rrcd1.Fields("IdGruppoCoge").Value = rrcd0.Fields("IdGruppoCoge").Value
            rrcd1.Fields("idchiave").Value = rrcd0.Fields("idchiave").Value
            rrcd1.Fields("category").Value = rrcd0.Fields("category").Value
            rrcd1.Fields("Number").Value = rrcd0.Fields("Number").Value


            rrcd1.Fields("descrizione").Value = rrcd0.Fields("descrizione").Value
            rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value
            rrcd1.Fields("Idmastro").Value = rrcd0.Fields("Idmastro").Value
            rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
            rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
            rrcd1.Fields("IdGruppi").Value = rrcd0.Fields("IdGruppi").Value

            ' Seleziona is reset to 0 on existing rows as well as on new ones.
            rrcd1.Fields("Seleziona").Value = 0

            rrcd1.Fields("IDTitolo").Value = rrcd0.Fields("IDTitolo").Value


            rrcd1.Fields("UnMisura").Value = rrcd0.Fields("UnMisura").Value
            rrcd1.Fields("Quant").Value = rrcd0.Fields("Quant").Value
            rrcd1.Fields("Price").Value = rrcd0.Fields("Price").Value

            ' From here to the IdEcon copy, errors are skipped instead of going to
            ' Errore.
            On Error Resume Next

            rrcd1.Fields("IdAreaBil").Value = rrcd0.Fields("IdAreaBil").Value
            rrcd1.Fields("IdQuadro").Value = rrcd0.Fields("IdQuadro").Value
            rrcd1.Fields("IdAreaEts").Value = rrcd0.Fields("IdAreaEts").Value
            rrcd1.Fields("IdGruppiEts").Value = rrcd0.Fields("IdGruppiEts").Value
            rrcd1.Fields("IdBilETS").Value = rrcd0.Fields("IdBilETS").Value

            ' IdEcon is written only when the source value is not null, so a null in the source
            ' keeps whatever the target row already holds.
            If Not IsDBNull(rrcd0.Fields("IdEcon").Value) Then
                rrcd1.Fields("IdEcon").Value = rrcd0.Fields("IdEcon").Value
            End If
            On Error GoTo Errore

            rrcd1.Update()

            ' rrcd1 is reopened with a new query on the next pass, and ADO will not open a
            ' recordset that is still open, so it is closed here.
            rrcd1.Close()

            ' The bar wraps when the next step would pass Maximum. With Maximum 100 and step 30
            ' the values go 30, 60, 90, then 90+30 > 100 resets to 0 and gives 30, so Value never
            ' goes above Maximum.
            If avanza + Avanzamento > ImportaParziale.ProgressBar1.Maximum Then
                avanza = 0
            End If
            avanza = avanza + Avanzamento
            ImportaParziale.ProgressBar1.Value = avanza

            rrcd0.MoveNext()
        Loop


        rrcd0.Close()

        ' With V_vellalor set, three UPDATEs copy ContoReport, Category and IDTitolo from the
        ' source. They touch only target rows with IdProgetto above 10000001 that are not closed
        ' (chiuso 0 or null). The NOT ... IS NULL test skips a row when the source value is null
        ' or there is no matching source account, so nulls never wipe target values.
        If V_vellalor Then
            Ssql = " UPDATE  [" & DbOut & "].[dbo].[conti] SET ContoReport ="
            Ssql = Ssql & vbCrLf & " (Select ContoReport FROM [" & DbSource & "].[dbo].[conti] "
            Ssql = Ssql & vbCrLf & " WHERE [" & DbOut & "].[dbo].[conti].IdConto = [" & DbSource & "].[dbo].[conti].IdConto)"
            Ssql = Ssql & vbCrLf & " WHERE IdProgetto > 10000001 and (chiuso=0 or chiuso is NULL)"
            Ssql = Ssql & vbCrLf & " AND NOT  (Select ContoReport FROM [" & DbSource & "].[dbo].[conti] "
            Ssql = Ssql & vbCrLf & " WHERE [" & DbOut & "].[dbo].[conti].IdConto = [" & DbSource & "].[dbo].[conti].IdConto) IS NULL"

            ' These run on CnS, so they must stay before CnS.Close below.
            CnS.Execute(Ssql)
            Ssql = " UPDATE  [" & DbOut & "].[dbo].[conti] SET Category ="
            Ssql = Ssql & vbCrLf & " (Select Category FROM [" & DbSource & "].[dbo].[conti] "
            Ssql = Ssql & vbCrLf & " WHERE [" & DbOut & "].[dbo].[conti].IdConto = [" & DbSource & "].[dbo].[conti].IdConto)"
            Ssql = Ssql & vbCrLf & " WHERE IdProgetto > 10000001 and (chiuso=0 or chiuso is NULL)"
            Ssql = Ssql & vbCrLf & " AND NOT  (Select Category FROM [" & DbSource & "].[dbo].[conti] "
            Ssql = Ssql & vbCrLf & " WHERE [" & DbOut & "].[dbo].[conti].IdConto = [" & DbSource & "].[dbo].[conti].IdConto) IS NULL"

            CnS.Execute(Ssql)
            Ssql = " UPDATE  [" & DbOut & "].[dbo].[conti] SET IDTitolo ="
            Ssql = Ssql & vbCrLf & " (Select IDTitolo FROM [" & DbSource & "].[dbo].[conti] "
            Ssql = Ssql & vbCrLf & " WHERE [" & DbOut & "].[dbo].[conti].IdConto = [" & DbSource & "].[dbo].[conti].IdConto)"
            Ssql = Ssql & vbCrLf & " WHERE IdProgetto > 10000001 and (chiuso=0 or chiuso is NULL)"
            Ssql = Ssql & vbCrLf & " AND NOT  (Select IDTitolo FROM [" & DbSource & "].[dbo].[conti] "
            Ssql = Ssql & vbCrLf & " WHERE [" & DbOut & "].[dbo].[conti].IdConto = [" & DbSource & "].[dbo].[conti].IdConto) IS NULL"

            CnS.Execute(Ssql)
        End If

        CnS.Close()
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Budget Lines", "")


        ' Exit Sub keeps the normal path from running into the Errore handler.
        Exit Sub
Errore:
        MsgBox(Err.Description)
        ' After the message, execution resumes after the failing statement. An error inside the
        ' loop therefore skips one statement and the loop carries on.
        Resume Next
    End Sub

    Public Sub Import_ContiBadge(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo Errore
        Err.Clear()
        Dim avanza As Double
        Dim Avanzamento As Double
        Ssql = ""
        ' Ssql begins with a line break because it is appended to an empty string, and SQL ignores
        ' it.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[ContiBadge] ("
        Ssql = Ssql & vbCrLf & "achi"
        Ssql = Ssql & vbCrLf & " ,idConto"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "achi"
        Ssql = Ssql & vbCrLf & " ,idConto"
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[ContiBadge]"
        Ssql = Ssql & vbCrLf & " where "
        ' The existence test compares only IdConto. A source row is skipped when the target
        ' already has any row with that IdConto, whatever its achi.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select IdConto  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[ContiBadge]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IdConto = [" & DbSource & "].[dbo].[ContiBadge].IdConto"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpImport(Ssql)
        Dim TestcoordinaDo As Long
        ' TestcoordinaDo is a Long, so the Boolean is stored as -1 for True and 0 for False.
        TestcoordinaDo = Id_SedeGlobale <> 1

        ' The bitwise And on -1/0 values acts like a logical And: -1 And -1 is -1, which counts as
        ' true. The row pass runs only when Id_SedeGlobale is not 1 and it is not the case that
        ' both F_Coordinamento(Id_SedeGlobale) holds and Id_SedeGlobale equals Id_sede.
        If TestcoordinaDo And Not (F_Coordinamento(Id_SedeGlobale) And Id_SedeGlobale = Id_sede) Then

            CnS.Open(StringaSynchro)

            Ssql = "select * from ContiBadge"
            rrcd0.Open(Ssql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not rrcd0.EOF Then

                ImportaParziale.Comunica.Text = "ContiBadge"
                ImportaParziale.Refresh()

                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                Avanzamento = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                avanza = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = avanza
            End If

            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF

                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " ContiBadge"
                Ssql = Ssql & vbCrLf & " where "
                ' The lookup uses IdConto only. If the target has several rows for that account,
                ' the recordset opens on the first one and only that row is overwritten with the
                ' source achi.
                Ssql = Ssql & vbCrLf & " IdConto = " & rrcd0.Fields("idconto").Value & ""


                rrcd1.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF Then

                    rrcd1.AddNew()
                End If

                rrcd1.Fields("achi").Value = rrcd0.Fields("achi").Value
                rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value

                rrcd1.Update()

                rrcd1.Close()

                If avanza + Avanzamento > ImportaParziale.ProgressBar1.Maximum Then
                    avanza = 0
                End If
                avanza = avanza + Avanzamento
                ImportaParziale.ProgressBar1.Value = avanza

                rrcd0.MoveNext()
            Loop


            rrcd0.Close()
            ' CnS is opened and closed only inside this branch, while AggiornaSynchro below runs
            ' in both cases.
            CnS.Close()
        End If

        AggiornaSynchro(IdSource, "Import in " & DbOut & " Conti Badge", "")


        Exit Sub
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub
    Public Sub Import_ContiDipendenzeCancellato(ByRef DbOut As String, ByRef DbSource As String)
        On Error GoTo Errore
        Err.Clear()
        Dim avanza As Double
        Dim Avanzamento As Double
        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[ContiDipendenze] ("
        Ssql = Ssql & vbCrLf & "IdConto"
        Ssql = Ssql & vbCrLf & " ,IDSede"

        Ssql = Ssql & vbCrLf & " ,IDDipendenza"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IdConto"
        Ssql = Ssql & vbCrLf & " ,IDSede"

        Ssql = Ssql & vbCrLf & " ,IDDipendenza"

        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[ContiDipendenze]"
        Ssql = Ssql & vbCrLf & " where "
        ' When Id_SedeGlobale = 1, source links with IdSede 1 are left out and the trailing "and"
        ' joins that filter to NOT EXISTS; otherwise the WHERE clause starts straight at NOT
        ' EXISTS.
        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " IdSede  > 1"
            Ssql = Ssql & vbCrLf & " and "
        End If
        ' A link counts as present when IdConto and IdSede both match; IDDipendenza is not part of
        ' the test.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select IdConto  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[ContiDipendenze]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IdConto = [" & DbSource & "].[dbo].[ContiDipendenze].IdConto"
        Ssql = Ssql & vbCrLf & " and IdSede = [" & DbSource & "].[dbo].[ContiDipendenze].IdSede"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpImport(Ssql)

        ' This runs on cn after the insert. It removes links whose IdConto no longer exists in
        ' Conti, but only for IdSede above 1, so links for site 1 or with a null IdSede are kept.
        Ssql = "DELETE FROM ContiDipendenze "
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " NOT Exists ( select IdConto  "
        Ssql = Ssql & vbCrLf & " from Conti "
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IdConto = ContiDipendenze.IdConto"
        Ssql = Ssql & vbCrLf & ")"
        Ssql = Ssql & vbCrLf & " and IdSede >1"
        cn.Execute(Ssql)
        ' The row-by-row pass runs only when errorImp is True; otherwise only the insert and the
        ' delete above take effect.
        If errorImp = True Then

            CnS.Open(StringaSynchro)

            Ssql = "select * from ContiDipendenze"
            rrcd0.Open(Ssql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not rrcd0.EOF Then

                ImportaParziale.Comunica.Text = "ContiDipendenze"
                ImportaParziale.Refresh()

                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                Avanzamento = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                avanza = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = avanza
            End If

            Do While Not rrcd0.EOF

                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " ContiDipendenze"
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " IdConto = " & rrcd0.Fields("idconto").Value & ""
                Ssql = Ssql & vbCrLf & " and Idsede = " & rrcd0.Fields("idsede").Value & ""
                If Not IsNothing.IsNt(rrcd0.Fields("iddipendenza").Value) Then
                    Ssql = Ssql & vbCrLf & " and iddipendenza = " & rrcd0.Fields("iddipendenza").Value & ""
                End If

                rrcd1.Open(Ssql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF Then

                    rrcd1.AddNew()
                End If

                rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value
                rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value

                If Not IsNothing.IsNt(rrcd0.Fields("iddipendenza").Value) Then
                    rrcd1.Fields("iddipendenza").Value = rrcd0.Fields("iddipendenza").Value
                End If

                rrcd1.Update()

                rrcd1.Close()

                If avanza + Avanzamento > ImportaParziale.ProgressBar1.Maximum Then
                    avanza = 0
                End If
                avanza = avanza + Avanzamento
                ImportaParziale.ProgressBar1.Value = avanza

                rrcd0.MoveNext()
            Loop


            rrcd0.Close()

            CnS.Close()
        End If
        ' The step is logged under the Budget Lines - Lista sedi label whether or not the row pass
        ' ran.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Budget Lines - Lista sedi", "")


        Exit Sub
Errore:
        MsgBox(Err.Description)
        Resume Next
    End Sub

End Module
