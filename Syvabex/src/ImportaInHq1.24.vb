' Copies contact records from the DbSource database into the DbOut database's contatti table and
' then tidies the related tables on the shared connection cn. Import_contatti first clears
' ContattiSalva of contacts already present in Contatti, then builds one INSERT ... SELECT whose
' filter depends on Id_SedeGlobale, Id_sede and F_Coordinamento, and hands it to
' CreaEseguiSpImport. When errorImp is set after that call, it falls back to a row-by-row copy
' from the StringaSynchro connection into cn, advancing the ImportaParziale progress bar. It
' finishes with PuliziaContatti, a second ContattiSalva cleanup and an AggiornaSynchro record.
Partial Module ImportaInHq1
    ''' <summary>
    ''' DbOut and DbSource are database names spliced between brackets into three-part table names,
    ''' so they must be valid SQL Server database names.
    ''' </summary>
    Public Sub Import_contatti(ByRef DbOut As String, ByRef DbSource As String)
        ' Every runtime error jumps to errimpcont, which reports it and resumes at the following
        ' statement, so the import keeps going past failed steps.
        On Error GoTo errimpcont
        Dim RdP As Double
        Dim addRdP As Double
        Err.Clear()

        ' Removes saved rows whose IdContatto already exists in Contatti on cn. The same delete
        ' runs again after the import.
        sql = "DELETE FROM ContattiSalva"
        sql = sql & vbCrLf & "WHERE EXISTS (SELECT IdContatto from Contatti C WHERE IdContatto = ContattiSalva.IdContatto)"

        cn.Execute(sql)
        Ssql = ""
        ' The column list here and the SELECT list below are matched by position, so a column
        ' added or moved in one list must be changed the same way in the other.
        Ssql = Ssql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[contatti] ("
        Ssql = Ssql & vbCrLf & " IdContatto"
        Ssql = Ssql & vbCrLf & " ,NomeSocietà"
        Ssql = Ssql & vbCrLf & " ,Indirizzo"
        Ssql = Ssql & vbCrLf & " ,Città"
        Ssql = Ssql & vbCrLf & " ,StatoOProvincia"
        Ssql = Ssql & vbCrLf & " ,CAP"
        Ssql = Ssql & vbCrLf & " ,IdStato"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdTipoAnagrafica"
        Ssql = Ssql & vbCrLf & " ,TelefonoUfficio"
        Ssql = Ssql & vbCrLf & " ,NumeroFax"
        Ssql = Ssql & vbCrLf & " ,IndirizzoPostaElettronica"
        Ssql = Ssql & vbCrLf & " ,ChiamatoDa"
        Ssql = Ssql & vbCrLf & " ,Note"
        Ssql = Ssql & vbCrLf & " ,Settore1"
        Ssql = Ssql & vbCrLf & " ,Settore2"
        Ssql = Ssql & vbCrLf & " ,Settore3"
        Ssql = Ssql & vbCrLf & " ,Natoa"
        Ssql = Ssql & vbCrLf & " ,ProvinciaNascita"
        Ssql = Ssql & vbCrLf & " ,Il"
        Ssql = Ssql & vbCrLf & " ,Codicefiscale"
        Ssql = Ssql & vbCrLf & " ,PartitaIva"
        Ssql = Ssql & vbCrLf & " ,ABI"
        Ssql = Ssql & vbCrLf & " ,CAB"
        Ssql = Ssql & vbCrLf & " ,CCORRENTE"
        Ssql = Ssql & vbCrLf & " ,ImpHConsulente"
        Ssql = Ssql & vbCrLf & " ,ImportoMensile"
        Ssql = Ssql & vbCrLf & " ,ProvvigioniPM"
        Ssql = Ssql & vbCrLf & " ,ProvvigioniADV"
        Ssql = Ssql & vbCrLf & " ,DataInContr"
        Ssql = Ssql & vbCrLf & " ,DataScaContr"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,idpagamento"
        Ssql = Ssql & vbCrLf & " ,IdGruppo"
        Ssql = Ssql & vbCrLf & " ,cin"
        Ssql = Ssql & vbCrLf & " ,Iban"
        Ssql = Ssql & vbCrLf & " ,Swift"
        Ssql = Ssql & vbCrLf & " ,Bic"
        Ssql = Ssql & vbCrLf & " ,Banca"
        Ssql = Ssql & vbCrLf & " ,Intestatario"
        Ssql = Ssql & vbCrLf & " ,Mnemo"
        Ssql = Ssql & vbCrLf & " ,Sesso"
        Ssql = Ssql & vbCrLf & " ,Badge"
        Ssql = Ssql & vbCrLf & " ,Sito"
        Ssql = Ssql & vbCrLf & " ,Chiuso"
        Ssql = Ssql & vbCrLf & " ,ID_Card"
        Ssql = Ssql & vbCrLf & " ,ID_NSSF "
        Ssql = Ssql & vbCrLf & " ,ID_WHI "
        Ssql = Ssql & vbCrLf & " ,I_Proj"
        Ssql = Ssql & vbCrLf & " )"
        Ssql = Ssql & vbCrLf & " SELECT "
        Ssql = Ssql & vbCrLf & " IdContatto"
        Ssql = Ssql & vbCrLf & " ,NomeSocietà"
        Ssql = Ssql & vbCrLf & " ,Indirizzo"
        Ssql = Ssql & vbCrLf & " ,Città"
        Ssql = Ssql & vbCrLf & " ,StatoOProvincia"
        Ssql = Ssql & vbCrLf & " ,CAP"
        Ssql = Ssql & vbCrLf & " ,IdStato"
        Ssql = Ssql & vbCrLf & " ,IdSede"
        Ssql = Ssql & vbCrLf & " ,IdTipoAnagrafica"
        Ssql = Ssql & vbCrLf & " ,TelefonoUfficio"
        Ssql = Ssql & vbCrLf & " ,NumeroFax"
        Ssql = Ssql & vbCrLf & " ,IndirizzoPostaElettronica"
        Ssql = Ssql & vbCrLf & " ,ChiamatoDa"
        Ssql = Ssql & vbCrLf & " ,Note"
        Ssql = Ssql & vbCrLf & " ,Settore1"
        Ssql = Ssql & vbCrLf & " ,Settore2"
        Ssql = Ssql & vbCrLf & " ,Settore3"
        Ssql = Ssql & vbCrLf & " ,Natoa"
        Ssql = Ssql & vbCrLf & " ,ProvinciaNascita"
        Ssql = Ssql & vbCrLf & " ,Il"
        Ssql = Ssql & vbCrLf & " ,Codicefiscale"
        Ssql = Ssql & vbCrLf & " ,PartitaIva"
        Ssql = Ssql & vbCrLf & " ,ABI"
        Ssql = Ssql & vbCrLf & " ,CAB"
        Ssql = Ssql & vbCrLf & " ,CCORRENTE"
        Ssql = Ssql & vbCrLf & " ,ImpHConsulente"
        Ssql = Ssql & vbCrLf & " ,ImportoMensile"
        Ssql = Ssql & vbCrLf & " ,ProvvigioniPM"
        Ssql = Ssql & vbCrLf & " ,ProvvigioniADV"
        Ssql = Ssql & vbCrLf & " ,DataInContr"
        Ssql = Ssql & vbCrLf & " ,DataScaContr"
        Ssql = Ssql & vbCrLf & " ,ComodoAutoNumberSede"
        Ssql = Ssql & vbCrLf & " ,idSedeLocale"
        Ssql = Ssql & vbCrLf & " ,idpagamento"
        Ssql = Ssql & vbCrLf & " ,IdGruppo"
        Ssql = Ssql & vbCrLf & " ,cin"
        Ssql = Ssql & vbCrLf & " ,Iban"
        Ssql = Ssql & vbCrLf & " ,Swift"
        Ssql = Ssql & vbCrLf & " ,Bic"
        Ssql = Ssql & vbCrLf & " ,Banca"
        Ssql = Ssql & vbCrLf & " ,Intestatario"
        Ssql = Ssql & vbCrLf & " ,Mnemo"
        Ssql = Ssql & vbCrLf & " ,Sesso"
        Ssql = Ssql & vbCrLf & " ,Badge"
        Ssql = Ssql & vbCrLf & " ,Sito"
        Ssql = Ssql & vbCrLf & " ,Chiuso"
        Ssql = Ssql & vbCrLf & " ,ID_Card"
        Ssql = Ssql & vbCrLf & " , ID_NSSF "
        Ssql = Ssql & vbCrLf & " ,ID_WHI "
        Ssql = Ssql & vbCrLf & " ,I_Proj "
        ' The WHERE clause is built in pieces: each optional site filter ends with " and ", so the
        ' NOT EXISTS test that follows always completes a valid condition.
        Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[contatti]"
        'Add 23/08/2018
        Ssql = Ssql & vbCrLf & " where "
        ' With global site 1, only contacts from other local sites (idsedelocale above 1) or
        ' contacts referenced in PartitaDoppia are taken.
        If Id_SedeGlobale = 1 Then
            Ssql = Ssql & vbCrLf & " ((idsedelocale > 1) "
            Ssql = Ssql & vbCrLf & " OR Exists ( select IdContatto  "
            Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[PartitaDoppia]"
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " [" & DbSource & "].[dbo].[PartitaDoppia].IdContatto = [" & DbSource & "].[dbo].[contatti].IdContatto"
            Ssql = Ssql & vbCrLf & "))"
            Ssql = Ssql & vbCrLf & " and "
        End If
        ' For a coordinating site that is not the current one, contacts of that site are left out
        ' as well. For example, with Id_SedeGlobale = 3, rows with idsedelocale 2 or 4 pass, while
        ' 1 and 3 pass only through PartitaDoppia. Both filters are ANDed when both conditions
        ' hold.
        If F_Coordinamento(Id_SedeGlobale) And Not Id_SedeGlobale = Id_sede Then
            Ssql = Ssql & vbCrLf & " ((idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale & ")"
            Ssql = Ssql & vbCrLf & " OR Exists ( select IdContatto  "
            Ssql = Ssql & vbCrLf & " from [" & DbSource & "].[dbo].[PartitaDoppia]"
            Ssql = Ssql & vbCrLf & " where "
            Ssql = Ssql & vbCrLf & " [" & DbSource & "].[dbo].[PartitaDoppia].IdContatto = [" & DbSource & "].[dbo].[contatti].IdContatto"
            Ssql = Ssql & vbCrLf & "))"
            Ssql = Ssql & vbCrLf & " and "
        End If
        ' Skips IDs already in the output table, so this path inserts only new contacts and never
        ' updates existing ones, and rerunning it adds no duplicate keys.
        Ssql = Ssql & vbCrLf & " NOT Exists ( select IdContatto  "
        Ssql = Ssql & vbCrLf & " from [" & DbOut & "].[dbo].[contatti]"
        Ssql = Ssql & vbCrLf & " where "
        Ssql = Ssql & vbCrLf & " IdContatto = [" & DbSource & "].[dbo].[contatti].IdContatto"
        Ssql = Ssql & vbCrLf & ")"

        CreaEseguiSpImport(Ssql)

        ' Fallback path: the source rows are read through CnS and written one at a time through
        ' cn.
        If errorImp Then
            CnS.Open(StringaSynchro)
            Ssql = "select * from contatti"

            ' Unlike the set-based query, this filter looks only at idsedelocale and has no
            ' PartitaDoppia test.
            If Id_SedeGlobale = 1 Then
                Ssql = Ssql & vbCrLf & " where "
                Ssql = Ssql & vbCrLf & " idsedelocale > 1"
            End If

            If F_Coordinamento(Id_SedeGlobale) And Not Id_SedeGlobale = Id_sede Then
                ' Picks " and" when the first filter already opened the WHERE clause, and " where"
                ' otherwise. For Id_SedeGlobale = 1 the result is "where idsedelocale > 1 and
                ' idsedelocale > 1 and not idsedelocale = 1".
                Ssql = Ssql & vbCrLf & If(Id_SedeGlobale = 1, " and", " where") & " idsedelocale > 1 and not idsedelocale = " & Id_SedeGlobale
            End If

            rrcd0.Open(Ssql, CnS, Adodb.CursorTypeEnum.adOpenKeyset, Adodb.LockTypeEnum.adLockPessimistic)

            ' On an empty recordset this block is skipped, addRdP stays 0 and the loop below does
            ' not run.
            If Not rrcd0.EOF Then
                ImportaParziale.Comunica.Text = "contatti"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                ' Moving to the last record before reading RecordCount makes the keyset count
                ' available. The recordset then returns to the first row for the loop.
                rrcd0.MoveLast()
                ' The step per record is Maximum divided by the row count. For example, a Maximum
                ' of 100 with 400 rows gives 0.25 per row.
                addRdP = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                RdP = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = RdP
            End If

            ' Testing State first, with AndAlso, ends the loop at once if the Open above failed
            ' and execution resumed past it, instead of reading EOF on a closed recordset.
            Do While rrcd0.State = ADODB.ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
                Ssql = "select * from "
                Ssql = Ssql & vbCrLf & " contatti"
                Ssql = Ssql & vbCrLf & " where "
                ' The ID is concatenated unquoted, so the query relies on it being numeric.
                Ssql = Ssql & vbCrLf & " IdContatto = " & rrcd0.Fields("idContatto").Value

                rrcd1.Open(Ssql, cn, Adodb.CursorTypeEnum.adOpenKeyset, Adodb.LockTypeEnum.adLockPessimistic)
                ' Acts as an upsert: an existing target row is edited in place, otherwise a new
                ' row is added and filled from the source.
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If
                ' Only the company name is trimmed. All other fields are copied as they are,
                ' including nulls.
                rrcd1.Fields("nomesocietà").Value = Trim(rrcd0.Fields("nomesocietà").Value)
                rrcd1.Fields("indirizzo").Value = rrcd0.Fields("indirizzo").Value
                rrcd1.Fields("Città").Value = rrcd0.Fields("Città").Value
                rrcd1.Fields("statooprovincia").Value = rrcd0.Fields("statooprovincia").Value
                rrcd1.Fields("cap").Value = rrcd0.Fields("cap").Value
                rrcd1.Fields("IdStato").Value = rrcd0.Fields("IdStato").Value
                rrcd1.Fields("TelefonoUfficio").Value = rrcd0.Fields("TelefonoUfficio").Value
                rrcd1.Fields("NumeroFax").Value = rrcd0.Fields("NumeroFax").Value
                rrcd1.Fields("IndirizzoPostaElettronica").Value = rrcd0.Fields("IndirizzoPostaElettronica").Value
                rrcd1.Fields("ChiamatoDa").Value = rrcd0.Fields("ChiamatoDa").Value
                rrcd1.Fields("Note").Value = rrcd0.Fields("Note").Value
                rrcd1.Fields("Settore1").Value = rrcd0.Fields("Settore1").Value
                rrcd1.Fields("Settore2").Value = rrcd0.Fields("Settore2").Value
                rrcd1.Fields("Settore3").Value = rrcd0.Fields("Settore3").Value
                rrcd1.Fields("Idtipoanagrafica").Value = rrcd0.Fields("Idtipoanagrafica").Value
                rrcd1.Fields("Natoa").Value = rrcd0.Fields("Natoa").Value
                rrcd1.Fields("ProvinciaNascita").Value = rrcd0.Fields("ProvinciaNascita").Value
                rrcd1.Fields("Il").Value = rrcd0.Fields("Il").Value
                rrcd1.Fields("Codicefiscale").Value = rrcd0.Fields("Codicefiscale").Value
                rrcd1.Fields("PartitaIva").Value = rrcd0.Fields("PartitaIva").Value
                rrcd1.Fields("Abi").Value = rrcd0.Fields("Abi").Value
                rrcd1.Fields("Cab").Value = rrcd0.Fields("Cab").Value
                rrcd1.Fields("ccorrente").Value = rrcd0.Fields("ccorrente").Value
                rrcd1.Fields("ImpHConsulente").Value = rrcd0.Fields("ImpHConsulente").Value
                rrcd1.Fields("ImportoMensile").Value = rrcd0.Fields("ImportoMensile").Value
                rrcd1.Fields("ProvvigioniPM").Value = rrcd0.Fields("ProvvigioniPM").Value
                rrcd1.Fields("ProvvigioniADV").Value = rrcd0.Fields("ProvvigioniADV").Value
                rrcd1.Fields("DataInContr").Value = rrcd0.Fields("DataInContr").Value
                rrcd1.Fields("DataScaContr").Value = rrcd0.Fields("DataScaContr").Value
                rrcd1.Fields("idsede").Value = rrcd0.Fields("idsede").Value
                ' Setting the key explicitly matters for rows created by AddNew. For an existing
                ' row it rewrites the same value.
                rrcd1.Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
                rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
                rrcd1.Fields("IdPagamento").Value = rrcd0.Fields("IdPagamento").Value
                rrcd1.Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
                rrcd1.Fields("Cin").Value = rrcd0.Fields("Cin").Value
                ' A null source IBAN, like a null Swift below, leaves the target's current value
                ' untouched instead of clearing it.
                If Not IsDBNull(rrcd0.Fields("Iban").Value) Then
                    rrcd1.Fields("IBAN").Value = rrcd0.Fields("IBAN").Value
                End If
                If Not IsDBNull(rrcd0.Fields("Swift").Value) Then
                    rrcd1.Fields("Swift").Value = rrcd0.Fields("Swift").Value
                End If
                rrcd1.Fields("BIC").Value = rrcd0.Fields("BIC").Value
                rrcd1.Fields("Banca").Value = rrcd0.Fields("Banca").Value
                rrcd1.Fields("Intestatario").Value = rrcd0.Fields("Intestatario").Value
                rrcd1.Fields("Mnemo").Value = rrcd0.Fields("Mnemo").Value
                rrcd1.Fields("Sesso").Value = rrcd0.Fields("Sesso").Value
                rrcd1.Fields("Badge").Value = rrcd0.Fields("Badge").Value
                rrcd1.Fields("SITO").Value = rrcd0.Fields("SITO").Value
                rrcd1.Fields("Chiuso").Value = rrcd0.Fields("Chiuso").Value
                rrcd1.Fields("ID_Card").Value = rrcd0.Fields("ID_Card").Value
                rrcd1.Fields("ID_NSSF").Value = rrcd0.Fields("ID_NSSF").Value
                rrcd1.Fields("ID_WHI").Value = rrcd0.Fields("ID_WHI").Value
                rrcd1.Fields("I_Proj").Value = rrcd0.Fields("I_Proj").Value

                ' Update writes the row and Close frees rrcd1 so it can be reopened for the next
                ' ID.
                rrcd1.Update()
                rrcd1.Close()
                ' Resets the bar before it would pass Maximum because of rounding. For example,
                ' with Maximum 100 and 3 rows, each step is 33.33, so the third step reaches 99.99
                ' without a reset.
                If RdP + addRdP > ImportaParziale.ProgressBar1.Maximum Then
                    RdP = 0
                End If
                RdP = RdP + addRdP
                ImportaParziale.ProgressBar1.Value = RdP
                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If
        ' Runs on both paths, after the insert or after the row-by-row copy.
        PuliziaContatti()
        ' Repeats the first cleanup, now covering contacts that this import has just added to
        ' Contatti.
        sql = "DELETE FROM ContattiSalva"
        sql = sql & vbCrLf & "WHERE EXISTS (SELECT IdContatto from Contatti C WHERE IdContatto = ContattiSalva.IdContatto)"

        cn.Execute(sql)
        ' Records the completed import for IdSource, with a description that names the target
        ' database.
        AggiornaSynchro(IdSource, "Import in " & DbOut & " Debitori e Creditori", "")
        Exit Sub
errimpcont:
        ' Shows the error text, then Resume Next continues with the statement after the one that
        ' failed. For example, a failing field copy skips only that assignment.
        MsgBox(Err.Description)
        Resume Next
    End Sub
End Module
