' Copies the Contatti rows read through cn_Synchro into the Contatti table reached through cn,
' keyed on idContatto: a missing row is inserted and an existing row has every listed column
' overwritten with the source value. A second pass then makes sure each source contact whose
' idsede is greater than 1 has its idContatto/idsede pair in ContattiSedi, adding only the missing
' pairs. Both passes use the shared recordsets rrcd0 as source and rrcd1 as target, and the shared
' counter Passo_attuale. They move ImportaParziale.ProgressBar1 only while IsLd("importaparziale")
' is true. On any error the handler closes whatever is still open and rethrows.
Imports ADODB
Partial Module ImportaInHq1
    Public Sub ImportaTabellaContattiPLoco(ByRef NomeTabella As String)
        'prendo da Loco
        On Error GoTo ErrHandler
        ' Share of the bar's Maximum that each source row is worth, kept as Decimal so fractional
        ' steps such as 100 / 40 = 2.5 are not lost.
        Dim PassoProgressBar As Decimal
        ' Passes the current site id and a label for this import step before any table is read.
        Call AggiornaSynchro(Id_sede, "Importa Contatti  prevale loco", "")
        sql = "select * from Contatti"
        ' A keyset cursor lets the block below jump to the last row and read RecordCount to size
        ' the progress step.
        rrcd0.Open(sql, cn_Synchro, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        Passo_attuale = 0
        ' The EOF test also guards the division below: with no source rows the step is never
        ' computed and the loop body never runs.
        If Not rrcd0.EOF Then
            If IsLd("importaparziale") Then
                ImportaParziale.ProgressBar1.Enabled = True
                ImportaParziale.ProgressBar1.Visible = True
                ' RecordCount is read after MoveLast, and MoveFirst rewinds so the loop still
                ' starts from the first source row.
                rrcd0.MoveLast()
                ' Example: Maximum 100 and 40 source rows give a step of 2.5 per row.
                PassoProgressBar = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                Passo_attuale = 0
                rrcd0.MoveFirst()
            End If
        End If
        Do While Not rrcd0.EOF
            sql = "select * from Contatti"
            sql = sql & " where  "
            ' The id is appended unquoted, so this relies on idContatto being a non-null number;
            ' otherwise the query fails and control goes to ErrHandler.
            sql = sql & vbCrLf & " idcontatto =  " & rrcd0.Fields("idContatto").Value

            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' No target row with this idContatto, so a new row is added with the same column list
            ' as the update branch below.
            If rrcd1.EOF Then
                rrcd1.AddNew()
                rrcd1.Fields("nomesocietà").Value = rrcd0.Fields("nomesocietà").Value
                rrcd1.Fields("indirizzo").Value = rrcd0.Fields("indirizzo").Value
                rrcd1.Fields("Città").Value = rrcd0.Fields("Città").Value
                rrcd1.Fields("statooprovincia").Value = rrcd0.Fields("statooprovincia").Value
                rrcd1.Fields("cap").Value = rrcd0.Fields("cap").Value
                rrcd1.Fields("IdStato").Value = rrcd0.Fields("IdStato").Value
                rrcd1.Fields("telefonoufficio").Value = rrcd0.Fields("telefonoufficio").Value
                rrcd1.Fields("numerofax").Value = rrcd0.Fields("numerofax").Value
                rrcd1.Fields("indirizzopostaelettronica").Value = rrcd0.Fields("indirizzopostaelettronica").Value

                rrcd1.Fields("ChiamatoDa").Value = rrcd0.Fields("ChiamatoDa").Value
                rrcd1.Fields("Note").Value = rrcd0.Fields("Note").Value
                rrcd1.Fields("Settore1").Value = rrcd0.Fields("Settore1").Value
                rrcd1.Fields("Settore2").Value = rrcd0.Fields("Settore2").Value
                rrcd1.Fields("Settore3").Value = rrcd0.Fields("Settore3").Value
                rrcd1.Fields("Idtipoanagrafica").Value = rrcd0.Fields("Idtipoanagrafica").Value
                rrcd1.Fields("NatoA").Value = rrcd0.Fields("NatoA").Value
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
                ' The source idContatto is written explicitly, so the next run's lookup by
                ' idContatto finds this row and updates it instead of inserting it again.
                rrcd1.Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
                rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
                rrcd1.Fields("IDPagamento").Value = rrcd0.Fields("IDPagamento").Value
                rrcd1.Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
                rrcd1.Fields("Cin").Value = rrcd0.Fields("Cin").Value
                rrcd1.Fields("IBAN").Value = rrcd0.Fields("IBAN").Value
                rrcd1.Fields("BIC").Value = rrcd0.Fields("BIC").Value
                rrcd1.Fields("Banca").Value = rrcd0.Fields("Banca").Value
                rrcd1.Fields("Intestatario").Value = rrcd0.Fields("Intestatario").Value
                rrcd1.Fields("Sesso").Value = rrcd0.Fields("Sesso").Value
                rrcd1.Fields("Mnemo").Value = rrcd0.Fields("Mnemo").Value
                rrcd1.Fields("Badge").Value = rrcd0.Fields("Badge").Value
                rrcd1.Fields("Chiuso").Value = rrcd0.Fields("Chiuso").Value
                rrcd1.Fields("ID_Card").Value = rrcd0.Fields("ID_Card").Value
                rrcd1.Fields("ID_NSSF").Value = rrcd0.Fields("ID_NSSF").Value
                rrcd1.Fields("ID_WHI").Value = rrcd0.Fields("ID_WHI").Value
                rrcd1.Fields("I_Proj").Value = rrcd0.Fields("I_Proj").Value
                ' Commits the new row before rrcd1 is closed further down.
                rrcd1.Update()
            Else
                ' The row already exists, and every listed column is overwritten with the source
                ' value, so the source side prevails over any target-side edits.
                rrcd1.Fields("nomesocietà").Value = rrcd0.Fields("nomesocietà").Value
                rrcd1.Fields("indirizzo").Value = rrcd0.Fields("indirizzo").Value
                rrcd1.Fields("Città").Value = rrcd0.Fields("Città").Value
                rrcd1.Fields("statooprovincia").Value = rrcd0.Fields("statooprovincia").Value
                rrcd1.Fields("cap").Value = rrcd0.Fields("cap").Value
                rrcd1.Fields("IdStato").Value = rrcd0.Fields("IdStato").Value
                rrcd1.Fields("telefonoufficio").Value = rrcd0.Fields("telefonoufficio").Value
                rrcd1.Fields("numerofax").Value = rrcd0.Fields("numerofax").Value
                rrcd1.Fields("indirizzopostaelettronica").Value = rrcd0.Fields("indirizzopostaelettronica").Value

                rrcd1.Fields("ChiamatoDa").Value = rrcd0.Fields("ChiamatoDa").Value
                rrcd1.Fields("Note").Value = rrcd0.Fields("Note").Value
                rrcd1.Fields("Settore1").Value = rrcd0.Fields("Settore1").Value
                rrcd1.Fields("Settore2").Value = rrcd0.Fields("Settore2").Value
                rrcd1.Fields("Settore3").Value = rrcd0.Fields("Settore3").Value
                rrcd1.Fields("Idtipoanagrafica").Value = rrcd0.Fields("Idtipoanagrafica").Value
                rrcd1.Fields("NatoA").Value = rrcd0.Fields("NatoA").Value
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
                rrcd1.Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
                rrcd1.Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                rrcd1.Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
                rrcd1.Fields("IDPagamento").Value = rrcd0.Fields("IDPagamento").Value
                rrcd1.Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
                rrcd1.Fields("Cin").Value = rrcd0.Fields("Cin").Value
                rrcd1.Fields("IBAN").Value = rrcd0.Fields("IBAN").Value
                rrcd1.Fields("BIC").Value = rrcd0.Fields("BIC").Value
                rrcd1.Fields("Banca").Value = rrcd0.Fields("Banca").Value
                rrcd1.Fields("Intestatario").Value = rrcd0.Fields("Intestatario").Value
                rrcd1.Fields("Sesso").Value = rrcd0.Fields("Sesso").Value
                rrcd1.Fields("Mnemo").Value = rrcd0.Fields("Mnemo").Value
                rrcd1.Fields("Badge").Value = rrcd0.Fields("Badge").Value
                rrcd1.Fields("Chiuso").Value = rrcd0.Fields("Chiuso").Value
                rrcd1.Fields("ID_Card").Value = rrcd0.Fields("ID_Card").Value
                rrcd1.Fields("ID_NSSF").Value = rrcd0.Fields("ID_NSSF").Value
                rrcd1.Fields("ID_WHI").Value = rrcd0.Fields("ID_WHI").Value
                rrcd1.Fields("I_Proj").Value = rrcd0.Fields("I_Proj").Value
                rrcd1.Update()
            End If
            If IsLd("importaparziale") Then
                ' The counter advances only while it stays below Maximum. With step 2.5 and
                ' Maximum 100, the 40th row would reach exactly 100, so the value stays at 97.5.
                If Passo_attuale + PassoProgressBar < ImportaParziale.ProgressBar1.Maximum Then
                    Passo_attuale = Passo_attuale + PassoProgressBar
                End If
                ImportaParziale.ProgressBar1.Value = Passo_attuale
            End If
            ' rrcd1 is closed on every iteration so it can be reopened with the next row's query.
            rrcd1.Close()
            rrcd0.MoveNext()
        Loop
        ' The source recordset must be closed before it is reopened with the second query.
        rrcd0.Close()

        ' Only contacts with an idsede greater than 1 get a ContattiSedi link, so the idsede
        ' appended below is never null.
        rrcd0.Open("select * from contatti where idsede > 1 and not idsede is null", cn_Synchro, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        ' The bar restarts from zero for the second pass. The step is recomputed below from this
        ' query's row count.
        Passo_attuale = 0
        If Not rrcd0.EOF Then
            If IsLd("importaparziale") Then
                ImportaParziale.ProgressBar1.Enabled = True
                ImportaParziale.ProgressBar1.Visible = True
                rrcd0.MoveLast()
                PassoProgressBar = ImportaParziale.ProgressBar1.Maximum / rrcd0.RecordCount
                Passo_attuale = 0
                rrcd0.MoveFirst()
            End If
        End If
        Do While Not rrcd0.EOF

            sql = "select * from ContattiSedi"
            sql = sql & " where  "
            sql = sql & vbCrLf & " idcontatto = " & rrcd0.Fields("idContatto").Value
            sql = sql & " and  "
            ' The lookup matches on the idContatto and idsede pair, so one contact can be linked
            ' to several sites.
            sql = sql & vbCrLf & " idsede = " & rrcd0.Fields("idsede").Value

            With rrcd1
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' Only a missing pair is inserted and an existing pair is left untouched, so
                ' running the import again adds no duplicates.
                If .EOF Then
                    .AddNew()
                    .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
                    .Fields("idsede").Value = rrcd0.Fields("idsede").Value
                    .Update()
                End If
            End With
            If IsLd("importaparziale") Then
                If Passo_attuale + PassoProgressBar < ImportaParziale.ProgressBar1.Maximum Then
                    Passo_attuale = Passo_attuale + PassoProgressBar
                End If
                ImportaParziale.ProgressBar1.Value = Passo_attuale
            End If
            rrcd1.Close()
            rrcd0.MoveNext()
        Loop
        rrcd0.Close()
        ' Keeps the normal path from falling through into the error handler.
        Exit Sub
ErrHandler:
        ' The original error is captured before the cleanup calls run, so the error rethrown is
        ' the one that interrupted the import.
        Dim ErroreImport As Exception = Err.GetException()
        If rrcd1.State <> ObjectStateEnum.adStateClosed Then
            ' A pending AddNew or field edit is cancelled first, because ADO raises an error when
            ' a recordset with an edit in progress is closed.
            If rrcd1.EditMode <> EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
        ' The source recordset may already be closed if the error struck between passes, so its
        ' state is checked first.
        If rrcd0.State <> ObjectStateEnum.adStateClosed Then rrcd0.Close()
        ' Rethrows to the caller after cleanup. Target rows updated before the failure stay
        ' written, because each row was committed on its own.
        Throw ErroreImport
    End Sub
End Module
