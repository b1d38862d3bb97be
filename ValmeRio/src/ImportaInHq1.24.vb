' Copies contact records and contact-to-site links from a source database into an output database.
' Each routine first runs one set-based INSERT ... SELECT through CreaEseguiSpImport, inserting
' only rows whose key is not already in the output table. If the shared errorImp flag is True
' afterwards, it falls back to a row-by-row copy: it reads the rows over the CnS connection opened
' with StringaSynchro, then inserts or updates each one over cn while moving the ImportaParziale
' progress bar. Both routines build their SQL in the shared sSql string and finish by logging the
' step through AggiornaSynchro.
Partial Module ImportaInHq1


    Public Sub Import_contattidaelenco(ByRef DbOut As String, ByRef DbSource As String)

        ' Together with the Resume Next handler at the end, any failing statement shows its
        ' message and execution continues with the statement after it, so the routine always runs
        ' on to AggiornaSynchro.
        On Error GoTo errori


        Dim Conta As Double
        Dim Avanza As Double
        Dim avemaria As Double

        Err.Clear()

        sSql = ""


        ' ComodoAutoNumberSede is the matching key. The NOT EXISTS clause at the end inserts only
        ' source rows whose key is absent from the output table, so running the import again adds
        ' no duplicates.
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[contattidaelenco] ("
        sSql = sSql & vbCrLf & "IDContatto"
        sSql = sSql & vbCrLf & " ,TelefonoUfficio"
        sSql = sSql & vbCrLf & " ,TelefonoCellulare"
        sSql = sSql & vbCrLf & " ,NumeroFax"
        sSql = sSql & vbCrLf & " ,IndirizzoPostaElettronica"
        sSql = sSql & vbCrLf & " ,Nome"
        sSql = sSql & vbCrLf & " ,Cognome"
        sSql = sSql & vbCrLf & " ,Funzione"
        sSql = sSql & vbCrLf & " ,ChiamatoDa"
        sSql = sSql & vbCrLf & " ,Note"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "IDContatto"
        sSql = sSql & vbCrLf & " ,TelefonoUfficio"
        sSql = sSql & vbCrLf & " ,TelefonoCellulare"
        sSql = sSql & vbCrLf & " ,NumeroFax"
        sSql = sSql & vbCrLf & " ,IndirizzoPostaElettronica"
        sSql = sSql & vbCrLf & " ,Nome"
        sSql = sSql & vbCrLf & " ,Cognome"
        sSql = sSql & vbCrLf & " ,Funzione"
        sSql = sSql & vbCrLf & " ,ChiamatoDa"
        sSql = sSql & vbCrLf & " ,Note"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[contattidaelenco]"
        sSql = sSql & vbCrLf & " where "
        ' When the global site id is 1, only rows with idsedelocale above 1 are copied. Each
        ' filter ends with "and" so that NOT EXISTS can follow it. If neither filter applies,
        ' "where" is followed directly by NOT EXISTS.
        If Id_sedeglobale = 1 Then
            sSql = sSql & vbCrLf & " idsedelocale > 1 "
            sSql = sSql & vbCrLf & " and "
        End If
        ' For a coordination site whose global id differs from Id_sede, the global site's own rows
        ' are also excluded. For example, with Id_sedeglobale = 3 the clause becomes "idsedelocale
        ' > 1 and not idsedelocale = 3 and NOT Exists (...)".
        If Is_Coordinamento And Id_sedeglobale <> Id_sede Then
            sSql = sSql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_sedeglobale
            sSql = sSql & vbCrLf & " and "
        End If
        sSql = sSql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[contattidaelenco]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & "  ComodoAutoNumberSede = [" & DbSource & "].[dbo].[contattidaelenco].ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & ")"

        CreaEseguiSpImport(sSql)

        ' This is the row-by-row fallback. It reads from the synchro connection, applies the same
        ' site filters and upserts each row into the local cn database.
        If errorImp = True Then
            CnS.Open(StringaSynchro)

            sSql = "select * from contattidaelenco"
            If Id_sedeglobale = 1 Then
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " idsedelocale > 1"
            End If

            If Is_Coordinamento And Id_sedeglobale <> Id_sede Then
                ' The If picks " and" when the Id_sedeglobale = 1 branch has already added a where
                ' clause, and " where" otherwise. This keeps the combined SQL valid in both cases.
                sSql = sSql & vbCrLf & If(Id_sedeglobale = 1, " and", " where") & " idsedelocale > 1 and not idsedelocale = " & Id_sedeglobale
            End If


            ' A keyset cursor is used so that RecordCount gives the real row count after MoveLast,
            ' which the progress step below depends on.
            rrcd0.Open(sSql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not rrcd0.EOF Then

                ImportaParziale.Comunica.Text = "contattidaelenco"
                ImportaParziale.Refresh()

                ImportaParziale.ProgressBar1.Visible = True

                rrcd0.MoveLast()
                Conta = rrcd0.RecordCount

                ' This is the progress increment per record. For example, a Maximum of 100 and 400
                ' records gives 0.25 per row, and CInt rounds the running total when it is shown.
                avemaria = ImportaParziale.ProgressBar1.Maximum / Conta
                Avanza = 0

                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = CInt(Avanza)
            End If

            ' The loop also stops if rrcd0 is not open. Because errors resume at the next
            ' statement, the loop can be reached after a failed Open.
            Do Until rrcd0.State <> ADODB.ObjectStateEnum.adStateOpen OrElse rrcd0.EOF


                sSql = "select * from "
                sSql = sSql & vbCrLf & " contattidaelenco"
                sSql = sSql & vbCrLf & " where "
                ' The key value is concatenated into the SQL without quotes, so the lookup expects
                ' a numeric ComodoAutoNumberSede.
                sSql = sSql & vbCrLf & " ComodoAutoNumberSede = " & rrcd0.Fields("ComodoAutoNumberSede").Value

                rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                ' This is an upsert. When no local row has the key, a new row is added; otherwise
                ' the existing row is overwritten with every source column below.
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If

                rrcd1.Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
                rrcd1.Fields("telefonoufficio").Value = rrcd0.Fields("telefonoufficio").Value
                rrcd1.Fields("TelefonoCellulare").Value = rrcd0.Fields("TelefonoCellulare").Value
                rrcd1.Fields("numerofax").Value = rrcd0.Fields("numerofax").Value
                rrcd1.Fields("indirizzopostaelettronica").Value = rrcd0.Fields("indirizzopostaelettronica").Value
                rrcd1.Fields("nome").Value = rrcd0.Fields("nome").Value
                rrcd1.Fields("cognome").Value = rrcd0.Fields("cognome").Value
                rrcd1.Fields("Funzione").Value = rrcd0.Fields("Funzione").Value
                rrcd1.Fields("ChiamatoDa").Value = rrcd0.Fields("ChiamatoDa").Value
                rrcd1.Fields("Note").Value = rrcd0.Fields("Note").Value
                rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value

                rrcd1.Update()
                rrcd1.Close()

                ' When the next step would pass Maximum, the bar wraps back to 0, so the value
                ' assigned never exceeds the bar's range.
                If Avanza + avemaria > ImportaParziale.ProgressBar1.Maximum Then
                    Avanza = 0
                End If

                Avanza = Avanza + avemaria

                ImportaParziale.ProgressBar1.Value = CInt(Avanza)

                rrcd0.MoveNext()

            Loop
            rrcd0.Close()
            CnS.Close()
        End If

        ' The step is logged after both the set-based path and the fallback path.
        AggiornaSynchro(Id_sedeglobale, "Import in " & DbOut & " Debitori e Creditori - Contatti", "")

        Exit Sub
errori:
        MsgBox(Err.Description)
        ' Resume Next continues with the statement after the one that failed, so one bad row does
        ' not stop the rest of the import.
        Resume Next

    End Sub

    Public Sub Import_ContattiSedi(ByRef DbOut As String, ByRef DbSource As String)

        On Error GoTo errori

        Dim Conta As Double
        Dim Avanza As Double
        Dim avemaria As Double

        Err.Clear()

        sSql = ""

        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[ContattiSedi] ("
        sSql = sSql & vbCrLf & "idContatto"
        sSql = sSql & vbCrLf & " ,idSede"
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & "idContatto"
        sSql = sSql & vbCrLf & " ,idSede"
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[ContattiSedi]"
        sSql = sSql & vbCrLf & " where "
        ' A link is identified by the pair idContatto plus idSede. A source pair is inserted only
        ' when that exact pair is missing from the output table.
        sSql = sSql & vbCrLf & " NOT Exists ( select idContatto  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[ContattiSedi]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " idContatto = [" & DbSource & "].[dbo].[ContattiSedi].idContatto"
        sSql = sSql & vbCrLf & " and idsede = [" & DbSource & "].[dbo].[ContattiSedi].idsede"
        sSql = sSql & vbCrLf & ")"

        CreaEseguiSpImport(sSql)

        ' Over the local connection cn, this removes links whose contact no longer exists in
        ' Contatti. It runs after the insert and before the fallback.
        sSql = "DELETE FROM ContattiSedi "
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " NOT Exists ( select idContatto  "
        sSql = sSql & vbCrLf & " from Contatti "
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " idContatto = ContattiSedi.idContatto"
        sSql = sSql & vbCrLf & ")"
        cn.Execute(sSql)


        If errorImp = True Then

            CnS.Open(StringaSynchro)

            ' Unlike the contacts routine, no site filter is applied here, so every synchro link
            ' row is processed.
            sSql = "select * from ContattiSedi"
            rrcd0.Open(sSql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If Not rrcd0.EOF Then

                ImportaParziale.Comunica.Text = "ContattiSedi"
                ImportaParziale.Refresh()

                ImportaParziale.ProgressBar1.Visible = True

                rrcd0.MoveLast()
                Conta = rrcd0.RecordCount

                avemaria = ImportaParziale.ProgressBar1.Maximum / Conta
                Avanza = 0

                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = CInt(Avanza)
            End If

            Do Until rrcd0.State <> ADODB.ObjectStateEnum.adStateOpen OrElse rrcd0.EOF


                sSql = "select * from "
                sSql = sSql & vbCrLf & " ContattiSedi"
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " idContatto = " & rrcd0.Fields("idContatto").Value
                ' Both key values are concatenated unquoted, so the lookup matches the composite
                ' key and expects numeric ids.
                sSql = sSql & vbCrLf & " and idsede = " & rrcd0.Fields("idsede").Value

                rrcd1.Open(sSql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If

                rrcd1.Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
                rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value

                rrcd1.Update()
                rrcd1.Close()

                If Avanza + avemaria > ImportaParziale.ProgressBar1.Maximum Then
                    Avanza = 0
                End If

                Avanza = Avanza + avemaria

                ImportaParziale.ProgressBar1.Value = CInt(Avanza)

                rrcd0.MoveNext()

            Loop
            rrcd0.Close()
            CnS.Close()
        End If

        ' The step is logged under its own label, whichever path was taken.
        AggiornaSynchro(Id_sedeglobale, "Import in " & DbOut & " Contatti - Lista per sedi", "")

        Exit Sub
errori:
        MsgBox(Err.Description)
        Resume Next

    End Sub


End Module
