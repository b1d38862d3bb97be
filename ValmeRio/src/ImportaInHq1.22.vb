' Copies contacts (contatti) and registry types (TipoAnagrafica) from one SQL Server database into
' another. Each method builds a single INSERT ... SELECT batch with bracketed three-part names and
' runs it through CreaEseguiSpImport. Both filter source rows by idsedelocale according to the
' selected site (Identificasede.Id_SedeGlobale, Id_sede and the coordination check), and use NOT
' EXISTS to skip ids already in the target. When errorImp is set after the batch, the contacts
' import repeats the copy row by row through ADODB recordsets, driving the ImportaParziale
' progress bar, and then records the run with AggiornaSynchro. Both methods share the module-level
' sSql buffer, and On Error with Resume Next shows any error and carries on.
Imports ADODB

Partial Module ImportaInHq1

    ''' <summary>
    ''' Copies contatti rows from DbSource into DbOut, by batch or by the recordset fallback. DbOut
    ''' and DbSource are spliced inside square brackets, so they must be bare database names that
    ''' contain no closing bracket.
    ''' </summary>
    Public Sub Import_contatti(ByRef DbOut As String, ByRef DbSource As String)
        ' step_Renamed is the progress-bar distance per row. pos accumulates as a Double, so
        ' fractional steps add up before CInt rounds them for the bar.
        Dim step_Renamed As Double
        Dim pos As Double
        ' The handler shows the error and resumes at the statement after the failing one, so the
        ' rest of the method still runs.
        On Error GoTo errori
        Err.Clear()
        ' sSql is shared module state and must be emptied before building. Every fragment starts
        ' with vbCrLf, so the batch begins with a line break.
        sSql = ""

        ' The column list is matched to the SELECT list by position, so any column added or
        ' removed must change both lists in the same place.
        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[contatti] ("
        sSql = sSql & vbCrLf & " IdContatto"
        sSql = sSql & vbCrLf & " ,NomeSocietà"
        sSql = sSql & vbCrLf & " ,Indirizzo"
        sSql = sSql & vbCrLf & " ,Città"
        sSql = sSql & vbCrLf & " ,StatoOProvincia"
        sSql = sSql & vbCrLf & " ,CAP"
        sSql = sSql & vbCrLf & " ,IdStato"
        sSql = sSql & vbCrLf & " ,IdSede"
        sSql = sSql & vbCrLf & " ,IdTipoAnagrafica"
        sSql = sSql & vbCrLf & " ,TelefonoUfficio"
        sSql = sSql & vbCrLf & " ,NumeroFax"
        sSql = sSql & vbCrLf & " ,IndirizzoPostaElettronica"
        sSql = sSql & vbCrLf & " ,ChiamatoDa"
        sSql = sSql & vbCrLf & " ,Note"
        sSql = sSql & vbCrLf & " ,Settore1"
        sSql = sSql & vbCrLf & " ,Settore2"
        sSql = sSql & vbCrLf & " ,Settore3"
        sSql = sSql & vbCrLf & " ,Natoa"
        sSql = sSql & vbCrLf & " ,ProvinciaNascita"
        sSql = sSql & vbCrLf & " ,Il"
        sSql = sSql & vbCrLf & " ,Codicefiscale"
        sSql = sSql & vbCrLf & " ,PartitaIva"
        sSql = sSql & vbCrLf & " ,ABI"
        sSql = sSql & vbCrLf & " ,CAB"
        sSql = sSql & vbCrLf & " ,CCORRENTE"
        sSql = sSql & vbCrLf & " ,ImpHConsulente"
        sSql = sSql & vbCrLf & " ,ImportoMensile"
        sSql = sSql & vbCrLf & " ,ProvvigioniPM"
        sSql = sSql & vbCrLf & " ,ProvvigioniADV"
        sSql = sSql & vbCrLf & " ,DataInContr"
        sSql = sSql & vbCrLf & " ,DataScaContr"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " ,idpagamento"
        sSql = sSql & vbCrLf & " ,IdGruppo"
        sSql = sSql & vbCrLf & " ,cin"
        sSql = sSql & vbCrLf & " ,Iban"
        sSql = sSql & vbCrLf & " ,Bic"
        sSql = sSql & vbCrLf & " ,Banca"
        sSql = sSql & vbCrLf & " ,Intestatario"
        sSql = sSql & vbCrLf & " ,Mnemo"
        sSql = sSql & vbCrLf & " ,Sesso"
        sSql = sSql & vbCrLf & " ,Badge"
        sSql = sSql & vbCrLf & " ,Sito"
        sSql = sSql & vbCrLf & " ,Chiuso ,ID_Card, ID_NSSF,ID_WHI"
        sSql = sSql & vbCrLf & " ,I_Proj "
        sSql = sSql & vbCrLf & " )"
        sSql = sSql & vbCrLf & " SELECT "
        sSql = sSql & vbCrLf & " IdContatto"
        sSql = sSql & vbCrLf & " ,NomeSocietà"
        sSql = sSql & vbCrLf & " ,Indirizzo"
        sSql = sSql & vbCrLf & " ,Città"
        sSql = sSql & vbCrLf & " ,StatoOProvincia"
        sSql = sSql & vbCrLf & " ,CAP"
        sSql = sSql & vbCrLf & " ,IdStato"
        sSql = sSql & vbCrLf & " ,IdSede"
        sSql = sSql & vbCrLf & " ,IdTipoAnagrafica"
        sSql = sSql & vbCrLf & " ,TelefonoUfficio"
        sSql = sSql & vbCrLf & " ,NumeroFax"
        sSql = sSql & vbCrLf & " ,IndirizzoPostaElettronica"
        sSql = sSql & vbCrLf & " ,ChiamatoDa"
        sSql = sSql & vbCrLf & " ,Note"
        sSql = sSql & vbCrLf & " ,Settore1"
        sSql = sSql & vbCrLf & " ,Settore2"
        sSql = sSql & vbCrLf & " ,Settore3"
        sSql = sSql & vbCrLf & " ,Natoa"
        sSql = sSql & vbCrLf & " ,ProvinciaNascita"
        sSql = sSql & vbCrLf & " ,Il"
        sSql = sSql & vbCrLf & " ,Codicefiscale"
        sSql = sSql & vbCrLf & " ,PartitaIva"
        sSql = sSql & vbCrLf & " ,ABI"
        sSql = sSql & vbCrLf & " ,CAB"
        sSql = sSql & vbCrLf & " ,CCORRENTE"
        sSql = sSql & vbCrLf & " ,ImpHConsulente"
        sSql = sSql & vbCrLf & " ,ImportoMensile"
        sSql = sSql & vbCrLf & " ,ProvvigioniPM"
        sSql = sSql & vbCrLf & " ,ProvvigioniADV"
        sSql = sSql & vbCrLf & " ,DataInContr"
        sSql = sSql & vbCrLf & " ,DataScaContr"
        sSql = sSql & vbCrLf & " ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & " ,idSedeLocale"
        sSql = sSql & vbCrLf & " ,idpagamento"
        sSql = sSql & vbCrLf & " ,IdGruppo"
        sSql = sSql & vbCrLf & " ,cin"
        sSql = sSql & vbCrLf & " ,Iban"
        sSql = sSql & vbCrLf & " ,Bic"
        sSql = sSql & vbCrLf & " ,Banca"
        sSql = sSql & vbCrLf & " ,Intestatario"
        sSql = sSql & vbCrLf & " ,Mnemo"
        sSql = sSql & vbCrLf & " ,Sesso"
        sSql = sSql & vbCrLf & " ,Badge"
        sSql = sSql & vbCrLf & " ,Sito"
        sSql = sSql & vbCrLf & " ,Chiuso ,ID_Card, ID_NSSF,ID_WHI"
        sSql = sSql & vbCrLf & " ,I_Proj "
        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[contatti]"
        ' WHERE is followed by zero, one or two optional blocks, each ending in " and ", so the
        ' NOT EXISTS clause always completes the predicate. With no block, it is the whole
        ' condition.
        sSql = sSql & vbCrLf & " where "

        ' For the consolidated site, a row passes if its idsedelocale is above 1 or if any
        ' PartitaDoppia row in the source refers to the contact. A contact with idsedelocale 1 and
        ' no PartitaDoppia row is left out.
        If Identificasede.Id_SedeGlobale = 1 Then
            ' se sono in sequel e ho selezionato la sede consolidata
            ' voglio importare anche daini inseriti con idsedelocale = 1
            ' ma che sono collegati a qualche prima nota nota creata su una sede satellite
            sSql = sSql & vbCrLf & " ((idsedelocale > 1) "
            sSql = sSql & vbCrLf & " OR Exists ( select IdContatto  "
            sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[PartitaDoppia]"
            sSql = sSql & vbCrLf & " where "
            ' Correlated subquery: the outer contatti row is named by its full three-part name, so
            ' the inner IdContatto compares against the row being selected.
            sSql = sSql & vbCrLf & " [" & DbSource & "].[dbo].[PartitaDoppia].IdContatto = [" & DbSource & "].[dbo].[contatti].IdContatto"
            sSql = sSql & vbCrLf & "))"
            sSql = sSql & vbCrLf & " and "
        End If

        ' This can hold together with the block above, and then the two are ANDed. Example with
        ' Id_SedeGlobale 3: idsedelocale 2 or 4 pass directly, while 1 or 3 pass only when
        ' referenced in PartitaDoppia.
        If (F_Coordinamento(Identificasede.Id_SedeGlobale) And Not (Identificasede.Id_SedeGlobale = Id_sede)) Then
            ' se sono in sequel e ho selezionato una sede satellite
            ' voglio importare anche daini inseriti con idsedelocale = 1
            ' ma che sono collegati a qualche prima nota nota creata su sede satellite richiesta
            sSql = sSql & vbCrLf & " ((idsedelocale > 1 and not idsedelocale = " & Identificasede.Id_SedeGlobale & ")"
            sSql = sSql & vbCrLf & " OR Exists ( select IdContatto  "
            sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[PartitaDoppia]"
            sSql = sSql & vbCrLf & " where "
            sSql = sSql & vbCrLf & " [" & DbSource & "].[dbo].[PartitaDoppia].IdContatto = [" & DbSource & "].[dbo].[contatti].IdContatto"
            sSql = sSql & vbCrLf & "))"
            sSql = sSql & vbCrLf & " and "
        End If

        ' Ids already in the target are skipped, so rerunning adds only missing contacts. This
        ' path never updates rows that already exist.
        sSql = sSql & vbCrLf & " NOT Exists ( select IdContatto  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[contatti]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IdContatto = [" & DbSource & "].[dbo].[contatti].IdContatto"
        sSql = sSql & vbCrLf & ")"

        ' errorImp is read right after this call to decide whether the row-by-row copy runs.
        CreaEseguiSpImport(sSql)

        ' The fallback reads source rows over the StringaSynchro connection. Unlike the batch, it
        ' overwrites contacts that already exist in the target.
        If errorImp Then
            CnS.Open(StringaSynchro)
            sSql = "select * from contatti"

            ' This filter has only the idsedelocale conditions and no PartitaDoppia link, and it
            ' tests the unqualified Id_SedeGlobale and Is_Coordinamento.
            If Id_SedeGlobale = 1 Then
                ' se sono in sequel e ho selezionato la sede consolidata
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " idsedelocale > 1"
            End If

            If Is_Coordinamento And Not (Identificasede.Id_SedeGlobale = Id_sede) Then
                ' se sono in sequel e ho selezionato una sede satellite
                sSql = sSql & vbCrLf & If(Id_SedeGlobale = 1, " and", " where") & " idsedelocale > 1 and not idsedelocale = " & Identificasede.Id_SedeGlobale
            End If
            rrcd0.Open(sSql, CnS, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' Setup runs only when rows exist, so RecordCount is at least 1 in the division and
            ' step_Renamed stays 0 otherwise.
            If (Not rrcd0.EOF) Then
                ImportaParziale.Comunica.Text = "contatti"
                ImportaParziale.Refresh()
                ImportaParziale.ProgressBar1.Visible = True
                ' Moving to the last row before reading RecordCount gives the full count, and
                ' MoveFirst then rewinds. Example: Maximum 100 and 40 rows give a step of 2.5.
                rrcd0.MoveLast()
                step_Renamed = CDbl(ImportaParziale.ProgressBar1.Maximum) / CDbl(rrcd0.RecordCount)
                pos = 0
                rrcd0.MoveFirst()
                ImportaParziale.ProgressBar1.Value = CInt(pos)
            End If
            ' The State test matters because, under Resume Next, a failed Open leaves rrcd0
            ' closed. AndAlso then skips EOF, which would raise another error.
            Do While rrcd0.State = ObjectStateEnum.adStateOpen AndAlso Not rrcd0.EOF
                sSql = "select * from "
                sSql = sSql & vbCrLf & " contatti"
                sSql = sSql & vbCrLf & " where "
                sSql = sSql & vbCrLf & " IdContatto = " & rrcd0("idContatto").Value
                ' The target row is looked up by id on cn, a different connection from the CnS
                ' source.
                rrcd1.Open(sSql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' If no target row has this id, a new record is added; otherwise the fields below
                ' overwrite the existing one.
                If rrcd1.EOF Then
                    rrcd1.AddNew()
                End If
                ' Only the company name is trimmed; every other field is copied unchanged.
                rrcd1("nomesocietà").Value = Trim(rrcd0("nomesocietà").Value)
                rrcd1("indirizzo").Value = rrcd0("indirizzo").Value
                rrcd1("Città").Value = rrcd0("Città").Value
                rrcd1("statooprovincia").Value = rrcd0("statooprovincia").Value
                rrcd1("cap").Value = rrcd0("cap").Value
                rrcd1("IdStato").Value = rrcd0("IdStato").Value
                rrcd1("telefonoufficio").Value = rrcd0("telefonoufficio").Value
                rrcd1("numerofax").Value = rrcd0("numerofax").Value
                rrcd1("indirizzopostaelettronica").Value = rrcd0("indirizzopostaelettronica").Value
                rrcd1("ChiamatoDa").Value = rrcd0("ChiamatoDa").Value
                rrcd1("Note").Value = rrcd0("Note").Value
                rrcd1("Settore1").Value = rrcd0("Settore1").Value
                rrcd1("Settore2").Value = rrcd0("Settore2").Value
                rrcd1("Settore3").Value = rrcd0("Settore3").Value
                rrcd1("Idtipoanagrafica").Value = rrcd0("Idtipoanagrafica").Value
                rrcd1("NatoA").Value = rrcd0("NatoA").Value
                rrcd1("ProvinciaNascita").Value = rrcd0("ProvinciaNascita").Value
                rrcd1("Il").Value = rrcd0("Il").Value
                rrcd1("Codicefiscale").Value = rrcd0("Codicefiscale").Value
                rrcd1("PartitaIva").Value = rrcd0("PartitaIva").Value
                rrcd1("Abi").Value = rrcd0("Abi").Value
                rrcd1("Cab").Value = rrcd0("Cab").Value
                rrcd1("ccorrente").Value = rrcd0("ccorrente").Value
                rrcd1("ImpHConsulente").Value = rrcd0("ImpHConsulente").Value
                rrcd1("ImportoMensile").Value = rrcd0("ImportoMensile").Value
                rrcd1("ProvvigioniPM").Value = rrcd0("ProvvigioniPM").Value
                rrcd1("ProvvigioniADV").Value = rrcd0("ProvvigioniADV").Value
                rrcd1("DataInContr").Value = rrcd0("DataInContr").Value
                rrcd1("DataScaContr").Value = rrcd0("DataScaContr").Value
                rrcd1("idsede").Value = rrcd0("idsede").Value
                ' The key is copied explicitly, so a new target row keeps the source id and later
                ' NOT EXISTS checks match it.
                rrcd1("idContatto").Value = rrcd0("idContatto").Value
                rrcd1("ComodoAutoNumberSede").Value = rrcd0("ComodoAutoNumberSede").Value
                rrcd1("idsedelocale").Value = rrcd0("idsedelocale").Value
                rrcd1("IDPagamento").Value = rrcd0("IDPagamento").Value
                rrcd1("IdGruppo").Value = rrcd0("IdGruppo").Value
                rrcd1("Cin").Value = rrcd0("Cin").Value
                rrcd1("IBAN").Value = rrcd0("IBAN").Value
                rrcd1("BIC").Value = rrcd0("BIC").Value
                rrcd1("Banca").Value = rrcd0("Banca").Value
                rrcd1("Intestatario").Value = rrcd0("Intestatario").Value
                rrcd1("Mnemo").Value = rrcd0("Mnemo").Value
                rrcd1("Sesso").Value = rrcd0("Sesso").Value
                rrcd1("Badge").Value = rrcd0("Badge").Value
                rrcd1("SITO").Value = rrcd0("SITO").Value
                rrcd1("Chiuso").Value = rrcd0("Chiuso").Value
                rrcd1("ID_Card").Value = rrcd0("ID_Card").Value
                rrcd1("ID_NSSF").Value = rrcd0("ID_NSSF").Value
                rrcd1("ID_WHI").Value = rrcd0("ID_WHI").Value
                rrcd1("I_Proj").Value = rrcd0("I_Proj").Value
                rrcd1.Update()
                ' rrcd1 is reopened for the next row, so it must be closed first, or that Open
                ' fails.
                rrcd1.Close()
                ' The bar wraps to zero instead of passing Maximum. With step 2.5 and Maximum 100,
                ' the 40th row reaches exactly 100 without wrapping.
                If pos + step_Renamed > ImportaParziale.ProgressBar1.Maximum Then
                    pos = 0
                End If
                pos = pos + step_Renamed
                ImportaParziale.ProgressBar1.Value = CInt(pos)
                rrcd0.MoveNext()
            Loop
            rrcd0.Close()
            CnS.Close()
        End If
        ' This runs after either path, including when the batch succeeded and no fallback ran.
        AggiornaSynchro(Identificasede.Id_SedeGlobale, "Import in " & DbOut & " Debitori e Creditori", "")
        Exit Sub
errori:
        ' A failing row in the loop shows a message and continues with the next statement, so the
        ' loop still moves to the next row.
        MsgBox(Err.Description)
        Resume Next

    End Sub

    ''' <summary>
    ''' Refreshes TipoAnagrafica in DbOut from DbSource in one batch. It has no row-by-row fallback,
    ''' no errorImp check and no AggiornaSynchro call.
    ''' </summary>
    Public Sub Import_TipoAnagrafica(ByRef DbOut As String, ByRef DbSource As String)


        On Error GoTo errori
        Err.Clear()
        sSql = ""

        ' The DELETE comes first in the same batch, so the NOT EXISTS below sees only target rows
        ' whose idSedeLocale is not 1. Deleted ids can then be inserted again from the source.
        sSql = sSql & vbCrLf & "DELETE FROM [" & DbOut & "].[dbo].[TipoAnagrafica] WHERE idSedeLocale =1"

        sSql = sSql & vbCrLf & "INSERT INTO [" & DbOut & "].[dbo].[TipoAnagrafica] "
        sSql = sSql & vbCrLf & "            (IdTipoAnagrafica"
        sSql = sSql & vbCrLf & "            ,TipoAnagrafe"
        sSql = sSql & vbCrLf & "            ,IDConto"
        sSql = sSql & vbCrLf & "            ,ComodoAutoNumber"
        sSql = sSql & vbCrLf & "            ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & "            ,idSedeLocale"
        sSql = sSql & vbCrLf & "            ,idconto1)"
        sSql = sSql & vbCrLf & " SELECT"
        sSql = sSql & vbCrLf & "            IdTipoAnagrafica"
        sSql = sSql & vbCrLf & "            ,TipoAnagrafe"
        sSql = sSql & vbCrLf & "            ,IDConto"
        sSql = sSql & vbCrLf & "            ,ComodoAutoNumber"
        sSql = sSql & vbCrLf & "            ,ComodoAutoNumberSede"
        sSql = sSql & vbCrLf & "            ,idSedeLocale"
        sSql = sSql & vbCrLf & "            ,idconto1"

        sSql = sSql & vbCrLf & " from [" & DbSource & "].[dbo].[TipoAnagrafica]"
        sSql = sSql & vbCrLf & " where "
        ' With the consolidated site selected, only source rows with idsedelocale above 1 are
        ' taken. Target rows deleted above with idSedeLocale 1 are therefore not put back in this
        ' case.
        If Id_SedeGlobale = 1 Then
            ' se sono in sequel e ho selezionato la sede consolidata
            ' voglio importare intanto solo le anagrafiche fatte sul consolidato perchè
            ' le sedi satellite mantengono una propria tabella tipi anagrafiche
            sSql = sSql & vbCrLf & " idsedelocale > 1 "
            sSql = sSql & vbCrLf & " and "
        End If

        ' If both conditions hold, the clauses are ANDed. The repeated "idsedelocale > 1" is
        ' harmless and leaves out the selected site's own rows.
        If Is_Coordinamento And Not (Identificasede.Id_SedeGlobale = Id_sede) Then
            ' se sono in sequel e ho selezionato una sede satellite
            sSql = sSql & vbCrLf & " idsedelocale > 1 and not idsedelocale = " & Identificasede.Id_SedeGlobale
            sSql = sSql & vbCrLf & " and "
        End If
        ' With no optional block, every source row whose id is absent from the target is inserted,
        ' including rows with idsedelocale 1.
        sSql = sSql & vbCrLf & " NOT Exists ( select IdTipoAnagrafica  "
        sSql = sSql & vbCrLf & " from [" & DbOut & "].[dbo].[TipoAnagrafica]"
        sSql = sSql & vbCrLf & " where "
        sSql = sSql & vbCrLf & " IdTipoAnagrafica = [" & DbSource & "].[dbo].[TipoAnagrafica].IdTipoAnagrafica"
        sSql = sSql & vbCrLf & ")"

        CreaEseguiSpImport(sSql)
        Exit Sub
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub


End Module
