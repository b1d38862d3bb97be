' Copies contact records for the current site from the cn_Synchro connection into the cn
' connection, letting the source values win. The first pass reads Contatti rows whose idSedeLocale
' equals Id_sede and, for each one, inserts or fully overwrites the Contatti row with the same
' idcontatto on cn. The second pass reads every source contact with idsede above 1 and adds the
' matching ContattiSedi link on cn when it is missing. Both passes share the module-level
' recordsets rrcd0 and rrcd1, the sql string and the progress counter Passo_attuale. rrcd1 is
' closed at the end of each iteration so it can be reopened for the next row.
Imports ADODB

Partial Module ImportaInHq1
    Public Sub ImportaTabellaContattiPLoco(ByRef Nometabella As String)
        On Error Resume Next

        ' Progress increment per source record, computed once per pass from the bar's Maximum
        ' divided by the record count.
        Dim PassoDipasso As Decimal
        AggiornaSynchro(Id_sede, "Importa Contatti  prevale loco", "")
        ' Id_sede is concatenated directly into the filter, and sorting by idcontatto makes the
        ' copy run in ascending id order.
        sql = "select * from Contatti where idSedeLocale = " & Id_sede & " order by idcontatto"
        ' From here on a runtime error jumps to edr0; until now errors were ignored, including any
        ' raised by the AggiornaSynchro call.
        On Error GoTo edr0
        With rrcd0
            .Open(sql, cn_Synchro, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Passo_attuale = 0
            If Not .EOF Then
                ' The progress bar is only set up when IsLd reports the ImportaParziale form;
                ' otherwise the rows are still copied with no progress shown.
                If IsLd("importaparziale") Then
                    ImportaParziale.ProgressBar1.Enabled = True
                    ImportaParziale.ProgressBar1.Visible = True
                    ' Moving to the last row and back makes RecordCount available on the keyset
                    ' cursor before dividing. For example, a Maximum of 100 and 40 rows gives a
                    ' step of 2.5.
                    .MoveLast()
                    PassoDipasso = CDec(ImportaParziale.ProgressBar1.Maximum / .RecordCount)
                    Passo_attuale = 0
                    .MoveFirst()
                End If

            End If
        End With

        ' First pass. Each local row is matched on cn by idcontatto, and the outcome is always an
        ' insert or a full overwrite.
        While Not rrcd0.EOF


            sql = "select * from Contatti"
            sql = sql & vbCrLf & " where  "
            sql = sql & vbCrLf & " idcontatto =  " & rrcd0.Fields("idContatto").Value
            ' The id is concatenated without quotes, so it is sent as a numeric literal. rrcd1
            ' must be closed at this point because it is opened once per iteration.
            rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            ' An empty result means the contact does not yet exist on cn. AddNew starts a new row,
            ' and the same field list as the overwrite branch fills it, including idContatto
            ' itself.
            If rrcd1.EOF Then
                rrcd1.AddNew()
                ' ApriDbSede.Stringa takes the id of the contact being copied before any field is
                ' written.
                ApriDbSede.Stringa = rrcd0.Fields("idContatto").Value
                With rrcd1
                    .Fields("nomesocietà").Value = rrcd0.Fields("nomesocietà").Value
                    .Fields("indirizzo").Value = rrcd0.Fields("indirizzo").Value
                    .Fields("Città").Value = rrcd0.Fields("Città").Value
                    .Fields("statooprovincia").Value = rrcd0.Fields("statooprovincia").Value
                    .Fields("cap").Value = rrcd0.Fields("cap").Value
                    .Fields("IdStato").Value = rrcd0.Fields("IdStato").Value

                    .Fields("TelefonoUfficio").Value = rrcd0.Fields("TelefonoUfficio").Value
                    .Fields("NumeroFax").Value = rrcd0.Fields("NumeroFax").Value
                    .Fields("IndirizzoPostaElettronica").Value = rrcd0.Fields("IndirizzoPostaElettronica").Value
                    .Fields("ChiamatoDa").Value = rrcd0.Fields("ChiamatoDa").Value
                    .Fields("Note").Value = rrcd0.Fields("Note").Value
                    .Fields("Settore1").Value = rrcd0.Fields("Settore1").Value
                    .Fields("Settore2").Value = rrcd0.Fields("Settore2").Value
                    .Fields("Settore3").Value = rrcd0.Fields("Settore3").Value
                    .Fields("Idtipoanagrafica").Value = rrcd0.Fields("Idtipoanagrafica").Value
                    .Fields("Natoa").Value = rrcd0.Fields("Natoa").Value
                    .Fields("ProvinciaNascita").Value = rrcd0.Fields("ProvinciaNascita").Value
                    .Fields("Il").Value = rrcd0.Fields("Il").Value
                    .Fields("Codicefiscale").Value = rrcd0.Fields("Codicefiscale").Value
                    .Fields("PartitaIva").Value = rrcd0.Fields("PartitaIva").Value
                    .Fields("Abi").Value = rrcd0.Fields("Abi").Value
                    .Fields("Cab").Value = rrcd0.Fields("Cab").Value
                    .Fields("ccorrente").Value = rrcd0.Fields("ccorrente").Value
                    .Fields("ImpHConsulente").Value = rrcd0.Fields("ImpHConsulente").Value
                    .Fields("ImportoMensile").Value = rrcd0.Fields("ImportoMensile").Value
                    .Fields("ProvvigioniPM").Value = rrcd0.Fields("ProvvigioniPM").Value
                    .Fields("ProvvigioniADV").Value = rrcd0.Fields("ProvvigioniADV").Value
                    .Fields("DataInContr").Value = rrcd0.Fields("DataInContr").Value
                    .Fields("DataScaContr").Value = rrcd0.Fields("DataScaContr").Value
                    .Fields("idsede").Value = rrcd0.Fields("idsede").Value
                    .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
                    .Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                    .Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
                    .Fields("IdPagamento").Value = rrcd0.Fields("IdPagamento").Value
                    .Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
                    .Fields("Cin").Value = rrcd0.Fields("Cin").Value
                    .Fields("IBAN").Value = rrcd0.Fields("IBAN").Value
                    .Fields("BIC").Value = rrcd0.Fields("BIC").Value
                    .Fields("Banca").Value = rrcd0.Fields("Banca").Value
                    .Fields("Intestatario").Value = rrcd0.Fields("Intestatario").Value
                    .Fields("Sesso").Value = rrcd0.Fields("Sesso").Value

                    .Fields("Mnemo").Value = rrcd0.Fields("Mnemo").Value
                    .Fields("Badge").Value = rrcd0.Fields("Badge").Value
                    .Fields("Chiuso").Value = rrcd0.Fields("Chiuso").Value
                    .Fields("ID_Card").Value = rrcd0.Fields("ID_Card").Value
                    .Fields("ID_NSSF").Value = rrcd0.Fields("ID_NSSF").Value
                    .Fields("ID_WHI").Value = rrcd0.Fields("ID_WHI").Value
                    .Fields("I_Proj").Value = rrcd0.Fields("I_Proj").Value

                    .Update()
                End With
            Else
                ' The row already exists, so every listed field is replaced with the source value.
                ' This is the "local copy prevails" rule, and no field on cn is kept. Any column
                ' added to one branch must also be added to the other to keep inserts and updates
                ' alike.
                ApriDbSede.Stringa = rrcd0.Fields("idContatto").Value
                With rrcd1
                    .Fields("nomesocietà").Value = rrcd0.Fields("nomesocietà").Value
                    .Fields("indirizzo").Value = rrcd0.Fields("indirizzo").Value
                    .Fields("Città").Value = rrcd0.Fields("Città").Value
                    .Fields("statooprovincia").Value = rrcd0.Fields("statooprovincia").Value
                    .Fields("cap").Value = rrcd0.Fields("cap").Value
                    .Fields("IdStato").Value = rrcd0.Fields("IdStato").Value

                    .Fields("TelefonoUfficio").Value = rrcd0.Fields("TelefonoUfficio").Value
                    .Fields("NumeroFax").Value = rrcd0.Fields("NumeroFax").Value
                    .Fields("IndirizzoPostaElettronica").Value = rrcd0.Fields("IndirizzoPostaElettronica").Value
                    .Fields("ChiamatoDa").Value = rrcd0.Fields("ChiamatoDa").Value
                    .Fields("Note").Value = rrcd0.Fields("Note").Value
                    .Fields("Settore1").Value = rrcd0.Fields("Settore1").Value
                    .Fields("Settore2").Value = rrcd0.Fields("Settore2").Value
                    .Fields("Settore3").Value = rrcd0.Fields("Settore3").Value
                    .Fields("Idtipoanagrafica").Value = rrcd0.Fields("Idtipoanagrafica").Value
                    .Fields("Natoa").Value = rrcd0.Fields("Natoa").Value
                    .Fields("ProvinciaNascita").Value = rrcd0.Fields("ProvinciaNascita").Value
                    .Fields("Il").Value = rrcd0.Fields("Il").Value
                    .Fields("Codicefiscale").Value = rrcd0.Fields("Codicefiscale").Value
                    .Fields("PartitaIva").Value = rrcd0.Fields("PartitaIva").Value
                    .Fields("Abi").Value = rrcd0.Fields("Abi").Value
                    .Fields("Cab").Value = rrcd0.Fields("Cab").Value
                    .Fields("ccorrente").Value = rrcd0.Fields("ccorrente").Value
                    .Fields("ImpHConsulente").Value = rrcd0.Fields("ImpHConsulente").Value
                    .Fields("ImportoMensile").Value = rrcd0.Fields("ImportoMensile").Value
                    .Fields("ProvvigioniPM").Value = rrcd0.Fields("ProvvigioniPM").Value
                    .Fields("ProvvigioniADV").Value = rrcd0.Fields("ProvvigioniADV").Value
                    .Fields("DataInContr").Value = rrcd0.Fields("DataInContr").Value
                    .Fields("DataScaContr").Value = rrcd0.Fields("DataScaContr").Value
                    .Fields("idsede").Value = rrcd0.Fields("idsede").Value
                    .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
                    .Fields("ComodoAutoNumberSede").Value = rrcd0.Fields("ComodoAutoNumberSede").Value
                    .Fields("idsedelocale").Value = rrcd0.Fields("idsedelocale").Value
                    .Fields("IdPagamento").Value = rrcd0.Fields("IdPagamento").Value
                    .Fields("IdGruppo").Value = rrcd0.Fields("IdGruppo").Value
                    .Fields("Cin").Value = rrcd0.Fields("Cin").Value
                    .Fields("IBAN").Value = rrcd0.Fields("IBAN").Value
                    .Fields("BIC").Value = rrcd0.Fields("BIC").Value
                    .Fields("Banca").Value = rrcd0.Fields("Banca").Value
                    .Fields("Intestatario").Value = rrcd0.Fields("Intestatario").Value
                    .Fields("Sesso").Value = rrcd0.Fields("Sesso").Value

                    .Fields("Mnemo").Value = rrcd0.Fields("Mnemo").Value
                    .Fields("Badge").Value = rrcd0.Fields("Badge").Value
                    .Fields("Chiuso").Value = rrcd0.Fields("Chiuso").Value
                    .Fields("ID_Card").Value = rrcd0.Fields("ID_Card").Value
                    .Fields("ID_NSSF").Value = rrcd0.Fields("ID_NSSF").Value
                    .Fields("ID_WHI").Value = rrcd0.Fields("ID_WHI").Value
                    .Fields("I_Proj").Value = rrcd0.Fields("I_Proj").Value

                    .Update()
                End With

            End If
            If IsLd("importaparziale") Then
                ' The step is only added if the total stays strictly below Maximum, so Value never
                ' goes past the bar's range. With a Maximum of 100 and a step of 2.5, the value
                ' reaches 97.5 after the 39th row and then stays there.
                If Passo_attuale + PassoDipasso < ImportaParziale.ProgressBar1.Maximum Then
                    Passo_attuale = Passo_attuale + PassoDipasso
                End If
                ImportaParziale.ProgressBar1.Value = Passo_attuale
            End If
            ' An edit can still be pending if an error interrupted Update and execution resumed.
            ' Cancelling it first lets Close run without an edit in progress.
            If rrcd1.State = ObjectStateEnum.adStateOpen AndAlso rrcd1.EditMode <> EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
            rrcd0.MoveNext()
        End While
        ' rrcd0 is closed before the second pass reuses it for a different query.
        rrcd0.Close()

        With rrcd0
            ' The second query is not limited to Id_sede. It takes every source contact whose
            ' idsede is set and greater than 1, and the progress counter restarts from zero.
            .Open("select * from contatti where idsede > 1 and not idsede is null", cn_Synchro, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            Passo_attuale = 0
            If Not .EOF Then
                If IsLd("importaparziale") Then
                    ImportaParziale.ProgressBar1.Enabled = True
                    ImportaParziale.ProgressBar1.Visible = True
                    .MoveLast()
                    PassoDipasso = CDec(ImportaParziale.ProgressBar1.Maximum / .RecordCount)
                    Passo_attuale = 0
                    .MoveFirst()
                End If

            End If
        End With

        ' Second pass. It makes sure each (idcontatto, idsede) pair has a ContattiSedi row on cn.
        While Not rrcd0.EOF


            sql = "select * from ContattiSedi"
            sql = sql & vbCrLf & " where  "
            ' Both ids are concatenated unquoted, so together they identify the link row to look
            ' for.
            sql = sql & vbCrLf & " idcontatto = " & rrcd0.Fields("idContatto").Value
            sql = sql & vbCrLf & " and  "
            sql = sql & vbCrLf & " idsede = " & rrcd0.Fields("idsede").Value
            With rrcd1
                .Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
                ' A link is only created when it is missing. Existing ContattiSedi rows are left
                ' unchanged, so running the pass twice adds nothing new.
                If .EOF Then
                    .AddNew()
                    .Fields("idContatto").Value = rrcd0.Fields("idContatto").Value
                    .Fields("idsede").Value = rrcd0.Fields("idsede").Value

                    .Update()
                End If
            End With
            If IsLd("importaparziale") Then
                If Passo_attuale + PassoDipasso < ImportaParziale.ProgressBar1.Maximum Then
                    Passo_attuale = Passo_attuale + PassoDipasso
                End If
                ImportaParziale.ProgressBar1.Value = Passo_attuale
            End If
            ' Same cleanup as the first pass: drop any pending edit, then close rrcd1 so the next
            ' iteration can reopen it.
            If rrcd1.State = ObjectStateEnum.adStateOpen AndAlso rrcd1.EditMode <> EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
            rrcd0.MoveNext()
        End While
        rrcd0.Close()
        ' Exit here so the normal path does not fall through into the error handler below.
        Exit Sub
' Error handler. It shows each field of the current rrcd0 row in its own message box, then the
' error text, so the user can see which record failed.
edr0:
        For i = 0 To rrcd0.Fields.Count - 1
            MsgBox(Convert.ToString(rrcd0.Fields(i).Value))
        Next i
        MsgBox(Err.Description)
        ' Resume Next continues with the statement after the one that failed, so the loops go on
        ' with the remaining rows instead of stopping the import.
        Resume Next
    End Sub


End Module
