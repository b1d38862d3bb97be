' Copies contact rows and contact-site links from a source database into a target one. Each
' routine first runs a single set-based INSERT ... SELECT that adds only rows missing from the
' target. When errorImp is set after that attempt, it falls back to reading the rows over CnS
' (opened from StringaSynchro) and upserting them one at a time through cn. Both routines share
' the module-level Ssql, rrcd0, rrcd1, CnS and cn and the ImportaParziale progress form. Their
' error handlers close the recordsets through ChiudiRecordsetImportHq1 before the run is logged
' with AggiornaSynchro.
Partial Module ImportaInHq1
    Public Sub Import_contattidaelenco(ByRef DbOut As String, ByRef DbSource As String)

        On Error GoTo errimport
        Dim Percentuale As Double
        Dim Incremento As Double



        Err.Clear()

        Ssql = ""
        ' Database names are bracket-quoted with any closing bracket doubled, so a name like a]b
        ' becomes [a]]b] and cannot end the identifier early.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(DbOut, "]", "]]") & "].[dbo].[contattidaelenco] ("
        Ssql = Ssql & vbCrLf & "IDContatto"
        Ssql = Ssql & vbCrLf & " ,TelefonoUfficio"
        Ssql = Ssql & vbCrLf & " ,TelefonoCellulare"
        Ssql = Ssql & vbCrLf & " ,NumeroFax"
        Ssql = Ssql & vbCrLf & " ,IndirizzoPostaElettronica"
        Ssql = Ssql & vbCrLf & " ,Nome"
        Ssql = Ssql & vbCrLf & " ,Cognome"
        Ssql = Ssql & vbCrLf & " ,Funzione"
        Ssql = Ssql & vbCrLf & " ,ChiamatoDa"
        Ssql = Ssql & vbCrLf & " ,Note"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "IDContatto"
        Ssql = Ssql & vbCrLf & " ,TelefonoUfficio"
        Ssql = Ssql & vbCrLf & " ,TelefonoCellulare"
        Ssql = Ssql & vbCrLf & " ,NumeroFax"
        Ssql = Ssql & vbCrLf & " ,IndirizzoPostaElettronica"
        Ssql = Ssql & vbCrLf & " ,Nome"
        Ssql = Ssql & vbCrLf & " ,Cognome"
        Ssql = Ssql & vbCrLf & " ,Funzione"
        Ssql = Ssql & vbCrLf & " ,ChiamatoDa"
        Ssql = Ssql & vbCrLf & " ,Note"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"

        Ssql = Ssql & vbCrLf & " from [" & Replace(DbSource, "]", "]]") & "].[dbo].[contattidaelenco]"

        ' WHERE is always followed at least by the NOT EXISTS test below, so each optional site
        ' filter ends with " and " to chain into it.
        Ssql = Ssql & vbCrLf & " where "

        ' When the global site is 1, source rows whose idsedelocale is 1 or less are left out.
        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " idsedelocale > 1 "
            Ssql = Ssql & vbCrLf & " and "
        Else
        End If
        ' For a coordinating site other than the current one, that site's own rows are also
        ' excluded; with Id_SedeGlobale = 1 both filters are appended, giving "idsedelocale > 1
        ' and idsedelocale > 1 and not idsedelocale = 1 and", which is still valid.
        If F_Coordinamento(Id_SedeGlobale) And Not Id_SedeGlobale = Id_sede Then

            Ssql = Ssql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            Ssql = Ssql & vbCrLf & " and "
        End If



        ' ComodoAutoNumberSede is the match key: a source row is inserted only if no target row
        ' has the same value, so repeating the import adds nothing twice.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select ComodoAutoNumberSede  "
        Ssql = Ssql & vbCrLf & " from [" & Replace(DbOut, "]", "]]") & "].[dbo].[contattidaelenco]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & "  ComodoAutoNumberSede = [" & Replace(DbSource, "]", "]]") & "].[dbo].[contattidaelenco].ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & ")"


        CreaEseguiSpImport(Ssql)

        ' errorImp, as left after CreaEseguiSpImport, picks the path: False returns here and skips
        ' AggiornaSynchro, True runs the row-by-row copy below.
        If Not errorImp Then Exit Sub

        CnS.Open(StringaSynchro)

        Ssql = "select * from contattidaelenco"
        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " idsedelocale > 1"

        Else
        End If
        If F_Coordinamento(Id_SedeGlobale) And Not Id_SedeGlobale = Id_sede Then

            ' The fallback query repeats the same site filters; when Id_SedeGlobale is 1 a WHERE
            ' was already written, so this clause is joined with AND instead.
            Ssql = Ssql & vbCrLf & If(Id_SedeGlobale = 1, " and", " where") & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
        Else
        End If


        rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        ' The progress bar is set up only for a non-empty set, which also keeps RecordCount from
        ' being zero in the division.
        If Not rrcd0.EOF Then
            ImportaParziale.Comunica.Text = "contattidaelenco"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            rrcd0.MoveLast()
            ' Each row moves the bar by Maximum divided by the row count, e.g. a maximum of 100
            ' over 400 rows gives steps of 0.25.
            Incremento = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            Percentuale = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = Percentuale

        End If
        Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF

            Ssql = "select * from "
            Ssql = Ssql & vbCrLf & " contattidaelenco"
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " ComodoAutoNumberSede = " & rrcd0.Fields("ComodoAutoNumberSede").Value

            ' Each source row is looked up in the target through cn by ComodoAutoNumberSede; an
            ' existing row is overwritten, otherwise a new one is added, so the loop acts as an
            ' upsert.
            rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd1.EOF Then
                rrcd1.AddNew()
            End If
            rrcd1.Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
            rrcd1.Fields("TelefonoUfficio").Value = rrcd0.Fields("TelefonoUfficio").Value
            rrcd1.Fields("TelefonoCellulare").Value = rrcd0.Fields("TelefonoCellulare").Value
            rrcd1.Fields("NumeroFax").Value = rrcd0.Fields("NumeroFax").Value
            rrcd1.Fields("IndirizzoPostaElettronica").Value = rrcd0.Fields("IndirizzoPostaElettronica").Value
            rrcd1.Fields("Nome").Value = rrcd0.Fields("Nome").Value
            rrcd1.Fields("cognome").Value = rrcd0.Fields("cognome").Value
            rrcd1.Fields("Funzione").Value = rrcd0.Fields("Funzione").Value
            rrcd1.Fields("ChiamatoDa").Value = rrcd0.Fields("ChiamatoDa").Value
            rrcd1.Fields("Note").Value = rrcd0.Fields("Note").Value
            rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
            rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value

            rrcd1.Update()
            rrcd1.Close()

            ' Accumulated fractional steps can pass Maximum, which a ProgressBar rejects, so the
            ' counter restarts from zero instead.
            If Percentuale + Incremento > ImportaParziale.ProgressBar1.Maximum Then

                Percentuale = 0
            End If
            Percentuale = Percentuale + Incremento
            ImportaParziale.ProgressBar1.Value = Percentuale
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        CnS.Close()
EsciDaqui:
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Debitori e Creditori - Contatti", "")
        Exit Sub
errimport:
        ' An error shows its message, closes the shared recordsets and still logs the run before
        ' returning.
        MsgBox(Err.Description)
        ChiudiRecordsetImportHq1()
        Resume EsciDaqui

    End Sub

    ''' <summary>
    ''' Imports contact-site links keyed by the pair idContatto and idSede, then prunes links whose
    ''' contact is missing from Contatti or whose pair matches a Contatti row.
    ''' </summary>
    Public Sub Import_ContattiSedi(ByRef DbOut As String, ByRef DbSource As String)

        On Error GoTo errimport
        ' Set once cleanup starts, so an error inside cleanup ends the routine instead of resuming
        ' into the same cleanup again.
        Dim InPulizia As Boolean
        Dim Percentuale As Double
        Dim Incremento As Double



        Err.Clear()

        Ssql = ""
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & Replace(DbOut, "]", "]]") & "].[dbo].[ContattiSedi] ("
        Ssql = Ssql & vbCrLf & "idContatto"
        Ssql = Ssql & vbCrLf & " ,idSede"

        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & "idContatto"
        Ssql = Ssql & vbCrLf & " ,idSede"

        Ssql = Ssql & vbCrLf & " from [" & Replace(DbSource, "]", "]]") & "].[dbo].[ContattiSedi]"

        Ssql = Ssql & vbCrLf & " where "


        ' A link counts as new only when that exact (idContatto, idSede) pair is absent from the
        ' target; no site filter is applied here.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select idContatto  "
        Ssql = Ssql & vbCrLf & " from [" & Replace(DbOut, "]", "]]") & "].[dbo].[ContattiSedi]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " idContatto = [" & Replace(DbSource, "]", "]]") & "].[dbo].[ContattiSedi].idContatto"
        Ssql = Ssql & vbCrLf & " and idsede = [" & Replace(DbSource, "]", "]]") & "].[dbo].[ContattiSedi].idsede"
        Ssql = Ssql & vbCrLf & ")"


        CreaEseguiSpImport(Ssql)


        ' Runs on cn before the errorImp check, so links whose contact is absent from Contatti are
        ' removed on both paths.
        Ssql = "DELETE FROM ContattiSedi "
        Ssql = Ssql & vbCrLf & " where "

        Ssql = Ssql & vbCrLf & " NOT Exists ( select idContatto  "
        Ssql = Ssql & vbCrLf & " from Contatti "
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " idContatto = ContattiSedi.idContatto"
        Ssql = Ssql & vbCrLf & ")"

        cn.Execute(Ssql)


        ' Also drops every link whose pair equals a contatti row's own IdContatto and IdSede.
        sql = "delete"
        sql = sql & vbCrLf & "FROM  ContattiSedi"
        sql = sql & vbCrLf & "WHERE        EXISTS"
        sql = sql & vbCrLf & "        (SELECT IdContatto"
        sql = sql & vbCrLf & "           FROM contatti"
        sql = sql & vbCrLf & "           WHERE  (IdContatto = ContattiSedi.idContatto) AND (IdSede = ContattiSedi.idSede))"
        cn.Execute(sql)
        ' When errorImp is False the routine returns here, so the final cleanup and
        ' AggiornaSynchro run only on the fallback or error path.
        If Not errorImp Then Exit Sub

        CnS.Open(StringaSynchro)


        ' The fallback reads every link from the synchro source, unfiltered, and upserts each by
        ' its pair.
        Ssql = "select * from ContattiSedi"
        rrcd0.Open(Ssql, CnS, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not rrcd0.EOF Then
            ImportaParziale.Comunica.Text = "ContattiSedi"
            ImportaParziale.Refresh()
            ImportaParziale.ProgressBar1.Visible = True
            rrcd0.MoveLast()
            Incremento = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
            Percentuale = 0
            rrcd0.MoveFirst()
            ImportaParziale.ProgressBar1.Value = Percentuale

        End If
        Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF

            Ssql = "select * from "
            Ssql = Ssql & vbCrLf & " ContattiSedi"
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " idContatto = " & rrcd0.Fields("idContatto").Value
            Ssql = Ssql & vbCrLf & " and idsede = " & rrcd0.Fields("idsede").Value

            rrcd1.Open(Ssql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd1.EOF Then
                rrcd1.AddNew()
            End If
            rrcd1.Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
            rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value

            rrcd1.Update()
            rrcd1.Close()

            If Percentuale + Incremento > ImportaParziale.ProgressBar1.Maximum Then

                Percentuale = 0
            End If
            Percentuale = Percentuale + Incremento
            ImportaParziale.ProgressBar1.Value = Percentuale
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        CnS.Close()
' Repeats the own-site delete because the loop can re-add such pairs from the source; errors
' raised before this label resume here, so the cleanup still runs once.
primadiuscire:
        InPulizia = True
        sql = "delete"
        sql = sql & vbCrLf & "FROM  ContattiSedi"
        sql = sql & vbCrLf & "WHERE        EXISTS"
        sql = sql & vbCrLf & "        (SELECT IdContatto"
        sql = sql & vbCrLf & "           FROM contatti"
        sql = sql & vbCrLf & "           WHERE  (IdContatto = ContattiSedi.idContatto) AND (IdSede = ContattiSedi.idSede))"
        cn.Execute(sql)
EsciDaqui:
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Contatti - Lista per sedi", "")
        Exit Sub
errimport:
        MsgBox(Err.Description)
        ChiudiRecordsetImportHq1()
        If InPulizia Then Resume EsciDaqui
        Resume primadiuscire
    End Sub
End Module
