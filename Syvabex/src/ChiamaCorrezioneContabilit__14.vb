Module ChiamaCorrezioneContabilità_14
    Public Sub Correggi_Contabilità()
        Dim cn_Appoggio As New ADODB.Recordset
        Dim cn_Intermedio As New ADODB.Recordset
        ' errore is reset at entry; each refusal path below sets it to 1 before leaving, so
        ' callers can read it after the call returns.
        errore = 0
        ' A missing sede or transaction number jumps to Errore_exit, which only sets errore to 1,
        ' so the caller gets no message.
        If IsNt(Sede_Passaggio) Or IsNt(N_transizione) Then
            GoTo Errore_exit
        End If
        If Not AB_Inserisci Then
            errore = 1
            MsgBox(S_NonAutorizzato(), vbOKOnly)
            Exit Sub
        End If

        CloseCn()
        ' The delete covers every sede and transaction, not only the current one. It removes
        ' allocation rows whose NumeroTransazione/idsede pair no longer has a partitadoppia row.
        cn.Execute("DELETE FROM PartitaDoppiaRipartizioni WHERE NOT EXISTS (SELECT numerotransazione from partitadoppia where numerotransazione = PartitaDoppiaRipartizioni.NumeroTransazione and idsede =PartitaDoppiaRipartizioni.idsede)")


        ' Fills comodoautonumbersede only where it is still null, so existing values are kept.
        ' Example: Id_SedeGlobale 3 and idtransazione 42 give 42 + 3*10000000 = 30000042.
        sql = "update partitadoppia"
        sql = sql & vbCrLf & " set comodoautonumbersede = " & "(idtransazione ) + " & Id_SedeGlobale * 10000000#
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " NumeroTransazione =" & N_transizione
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " idsede =" & Sede_Passaggio
        sql = sql & vbCrLf & " and comodoautonumbersede is null"
        EseguiSqlComm(sql)

        ' From here on, a runtime error shows its description at ERR_Gestione and Resume Next
        ' carries on with the statement after the one that failed.
        On Error GoTo ERR_Gestione

        ' This is an existence check only. When the transaction has no rows, errore becomes 1 and
        ' the sub leaves without a message.
        sql = "select * FROM partitadoppia"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " NumeroTransazione =" & N_transizione
        sql = sql & vbCrLf & " and "

        sql = sql & vbCrLf & " partitadoppia.idsede =" & Sede_Passaggio
        cn_Appoggio.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If cn_Appoggio.EOF Then
            cn_Appoggio.Close()
            errore = 1
            Exit Sub
        End If
        cn_Appoggio.Close()

        ' Failures in the two badge updates below are ignored.
        On Error Resume Next

        ' Clears a badge on rows whose account has no entry in ContiBadge.
        sql = "UPDATE  partitadoppia Set Badge = NULL"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " NumeroTransazione =" & N_transizione
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " partitadoppia.idsede =" & Sede_Passaggio
        sql = sql & vbCrLf & " and NOT Exists (Select IdConto from ContiBadge where idConto = Partitadoppia.idConto)"
        sql = sql & vbCrLf & " and not badge is null"
        cn.Execute(sql)

        ' Clears a badge on rows whose badge value matches no Contatti badge.
        sql = "UPDATE  partitadoppia Set Badge = NULL"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " NumeroTransazione =" & N_transizione
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " partitadoppia.idsede =" & Sede_Passaggio

        sql = sql & vbCrLf & " and NOT Exists (Select Badge from Contatti where Badge = Partitadoppia.Badge)"
        sql = sql & vbCrLf & " and not badge is null"
        cn.Execute(sql)


        sql = "select * FROM partitadoppia"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " NumeroTransazione =" & N_transizione
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " partitadoppia.idsede =" & Sede_Passaggio
        ' Both 1 and -1 are tested, so either encoding of a true flag blocks the correction. Any
        ' matching row stops everything.
        sql = sql & vbCrLf & " and (Correzione = 1 or Correzione = -1 OR ReportLocked = 1 or ReportLocked=-1 )"
        cn_Appoggio.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not cn_Appoggio.EOF Then
            MsgBox(S_RcdLocked(), vbCritical)
            errore = 1
            cn_Appoggio.Close()
            Exit Sub
        End If
        cn_Appoggio.Close()



        ' Matches allocation rows where this transaction is either the origin or the target. The
        ' result only triggers a warning, and processing continues.
        sql = "select * FROM PartitaDoppiaRipartizioni"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " (NumeroTransazioneOrigine =" & N_transizione
        sql = sql & vbCrLf & " OR "
        sql = sql & vbCrLf & " NumeroTransazione =" & N_transizione & ")"
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " PartitaDoppiaRipartizioni.idsede =" & Sede_Passaggio
        cn_Appoggio.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not cn_Appoggio.EOF Then
            MsgBox(S_InfoRcdDiverted(), vbExclamation)
        End If
        cn_Appoggio.Close()


        sql = "select * FROM partitadoppia"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " NumeroTransazione =" & N_transizione
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " partitadoppia.idsede =" & Sede_Passaggio
        ' A ticked row (spunta 1 or -1) also only warns and does not stop the correction.
        sql = sql & vbCrLf & " and (spunta = 1 or spunta = -1)"
        cn_Appoggio.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
        If Not cn_Appoggio.EOF Then
            MsgBox(S_InfoRcdSpuntato(), vbExclamation)
        End If
        cn_Appoggio.Close()

        ' These four updates act on the whole percipientitesta table, and their order matters.
        ' Null advances become 0, then a date with no matching payment rows is cleared. Next,
        ' undated headers get 0, and dated ones get NettoInPercipienti. Example: a header dated
        ' but with no PercipientiTestaPagamento row ends with a null date and 0 advances.
        sql = "update percipientitesta set AccontiPagamenti = 0 where AccontiPagamenti is null"
        EseguiSqlComm(sql)


        sql = "update percipientitesta set DataPagamento = Null WHERE not exists (select idPercipienti from PercipientiTestaPagamento"
        sql = sql & vbCrLf & " where idPercipienti = percipientitesta.idpercipienti  )"
        EseguiSqlComm(sql)

        sql = "update percipientitesta set AccontiPagamenti = 0 WHERE DataPagamento IS NULL"
        EseguiSqlComm(sql)


        sql = "update percipientitesta set AccontiPagamenti = NettoInPercipienti where NOT DataPagamento IS NULL"
        EseguiSqlComm(sql)

        ' The checks that follow read only the current (first) row. The sort decides which row
        ' that is: highest importodepositi first, then eurodepositi, idmastro, importoprelievi and
        ' europrelievi, all descending.
        sql = "select partitadoppia.*,conti.idmastro from partitadoppia inner join conti on conti.idconto = partitadoppia.idconto"
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & " NumeroTransazione =" & N_transizione
        sql = sql & vbCrLf & " and "

        sql = sql & vbCrLf & " partitadoppia.idsede =" & Sede_Passaggio

        sql = sql & vbCrLf & " order by"
        sql = sql & vbCrLf & " importodepositi desc,"
        sql = sql & vbCrLf & " eurodepositi desc,"
        sql = sql & vbCrLf & " conti.idmastro  desc,"
        sql = sql & vbCrLf & " importoprelievi desc,"
        sql = sql & vbCrLf & " europrelievi desc"

        cn_Appoggio.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)


        On Error Resume Next
        ' The date check applies only when idprogettorendiconto has a value. ControllaDate
        ' receives the transaction date, report date, project and sede, and a False result refuses
        ' the correction.
        If Not IsNt(cn_Appoggio.Fields("idprogettorendiconto").Value) AndAlso Not ControllaDate(cn_Appoggio.Fields("dataTransazione").Value, cn_Appoggio.Fields("DataReport").Value, cn_Appoggio.Fields("idprogettorendiconto").Value, Sede_Passaggio) Then
            MsgBox(S_WrongDate(), vbOKOnly)
            errore = 1
            cn_Appoggio.Close()
            Exit Sub
        End If


        ' No joined rows, for example when no account in conti matches, means a silent refusal
        ' with errore = 1.
        If cn_Appoggio.EOF Then
            errore = 1
            cn_Appoggio.Close()
            Exit Sub
        End If

        ' A value in SezIva refuses the correction with a message.
        If Not IsNt(cn_Appoggio.Fields("SezIva").Value) Then
            MsgBox(S_NotDelVat(), vbOKOnly)
            errore = 1
            cn_Appoggio.Close()
            Exit Sub
        End If


        ' Without idprogettorendiconto the error-list form opens and the sub leaves with errore
        ' still 0. A non-null Correzione marks a system record, which is refused.
        If IsNt(cn_Appoggio.Fields("idprogettorendiconto").Value) Then
            cn_Appoggio.Close()
            LoadForm("M_Partitadoppia_errori", True)
            Exit Sub

        ElseIf Not IsNt(cn_Appoggio.Fields("Correzione").Value) Then
            cn_Appoggio.Close()
            MsgBox(S_WArnSyStemRecordDontTouch())
            errore = 1
            Exit Sub
        End If


        cn_Appoggio.Close()
        cn_Appoggio = Nothing


        ' Ripeti defaults to True for the dispatch below; only the Controlla_Buste_Paga2024 branch
        ' sets it to False.
        Ripeti = True

        On Error GoTo ERR_Gestione
        ' Only the first test in this chain that returns True decides the form, so moving a test
        ' changes which form a transaction reaches. The payroll branches need AB_Personale and
        ' leave at once. The other branches fall through to the Exit Sub after the chain.
        If Controlla_BustePagaPagamento() Then

            If Not AB_Personale Then
                errore = 1
                MsgBox(S_NonAutorizzato(), vbOKOnly)
                Exit Sub
            End If

            If Controlla_Buste_Paga_loco Then
                If Not AB_Personale Then
                    errore = 1
                    MsgBox(S_NonAutorizzato(), vbOKOnly)
                    Exit Sub
                End If
                Ripeti = True
                LoadForm("GestioneBustePagaLocoCorrezione", True)
            Else

                If Not AB_Personale Then
                    errore = 1
                    MsgBox(S_NonAutorizzato(), vbOKOnly)
                    Exit Sub
                End If

                Ripeti = True
                LoadForm("CorrezioneBustePagamenti", True)

            End If

            Exit Sub

        ElseIf Controlla_Buste_Paga() Then

            If Not AB_Personale Then
                errore = 1
                MsgBox(S_NonAutorizzato(), vbOKOnly)
                Exit Sub
            End If

            If Controlla_Buste_Paga_loco Then

                If Not AB_Personale Then
                    errore = 1
                    MsgBox(S_NonAutorizzato(), vbOKOnly)
                    Exit Sub
                End If


                LoadForm("GestioneBustePagaLocoCorrezione", True)
                Ripeti = True
            Else

                Tabella_Buste = "bustedettaglio"


                LoadForm("gestionebustepagadipendenti", True)

                Ripeti = True
            End If
            Exit Sub

        ElseIf Controlla_Buste_Paga2024() Then

            If Not AB_Personale Then
                errore = 1
                MsgBox(S_NonAutorizzato(), vbOKOnly)
                Exit Sub
            End If

            Ripeti = False
            LoadForm("BustePagaHQCorr", True)
            Exit Sub

        ElseIf Controlla_GConti() Then
            Ripeti = True
            LoadForm("I_GirocontoCorr", True)

        ElseIf Controlla_IDiffCambi() Then
            Ripeti = True
            LoadForm("I_DiffCambiCorr", True)
            Ripeti = True

        ElseIf Controlla_NotaDonatori() Then

            Ripeti = True
            LoadForm("i_Nota_Modifica", True)


        ElseIf Controlla_Cespiti() Then

            Ripeti = True
            LoadForm("CespitiCorrezione", True)

        ElseIf Controlla_CespitiAmmortamento() Then

            Ripeti = True
            LoadForm("CespitiCorrezione", True)

        ElseIf Controlla_Percipienti() Then
            ' errore was 0 when the chain started, so a nonzero value here can only have been set
            ' by a call made in this chain. In that case only the payment warning is shown.
            If errore Then
                MsgBox(S_WarnPaymReg(), vbOKOnly)
            ElseIf AB_Personale = False Then
                errore = 1
                MsgBox(S_NonAutorizzato(), vbOKOnly)
            Else
                Tabella_Percipienti = "percipientidettaglio"

                Ripeti = True
                LoadForm("PercipientiCorrezione", True)
            End If

        ElseIf Controlla_PercipientiPagamento() Then
            If errore Then
                MsgBox(S_WarnPaymReg(), vbOKOnly)
            ElseIf AB_Personale = False Then
                errore = 1
                MsgBox(S_NonAutorizzato(), vbOKOnly)
            Else
                Ripeti = True
                LoadForm("M_Partitadoppia_errori", True)
            End If

        ElseIf ControllaSeLoanHQ() Then

            ' The transfer branches clear errore, and most of them also set Id_Progetto to 0
            ' before the form is loaded.
            errore = 0
            Ripeti = True
            LoadForm("TransfersLoanHQ", True)
        ElseIf ControllaSeInviaProj() Then

            errore = 0
            Ripeti = True
            LoadForm("TransfersInviaPR", True)

        ElseIf Controlla_Prestiti() Then


            errore = 0
            Ripeti = True
            LoadForm("TransferhqToHq", True)

        ElseIf ControllaSeProjToOng() Then
            errore = 0

            Id_Progetto = 0
            Ripeti = True
            LoadForm("TransfersProjToOngCor", True)
        ElseIf ControllaSeIntroito() Then
            errore = 0

            Id_Progetto = 0
            Ripeti = True
            LoadForm("TransferHqIncassoDonorCor", True)
        ElseIf ControllaSeIntroitoLoco() Then
            errore = 0

            Id_Progetto = 0
            Ripeti = True
            LoadForm("TransferhqLocoIncassoDonorCorr", True)

        ElseIf ControllaSeAcquistoValuta() Then
            errore = 0

            Id_Progetto = 0
            Ripeti = True
            LoadForm("TransfersAcquistoValutaCorr", True)

        ElseIf ControllaSeChiusurePatrimoniali() Then

            ' The button the user picks is not read; the record is refused with errore = 1 either
            ' way.
            MsgBox(S_WArnSyStemRecordDontTouch(), vbOKCancel)
            errore = 1
            Exit Sub

        ElseIf ControllaSeRipartizioni() Then

            ' Besides Id_Progetto, this branch also zeroes C_SedeCompetenza and Id_SedeAmm.
            ' ControllaRipaMultiRighe chooses between the multi-row and single-row allocation
            ' forms.
            errore = 0

            Id_Progetto = 0
            C_SedeCompetenza = 0
            Id_SedeAmm = 0
            Ripeti = True
            If ControllaRipaMultiRighe() Then
                LoadForm("m_RipartisciCorMR", True)
            Else
                LoadForm("m_RipartisciCor", True)
            End If
        ElseIf Controlla_Prestiti() Then


            errore = 0
            Id_Progetto = 0
            Ripeti = True
            LoadForm("TransferhqToHq", True)

        ElseIf ControllaSeCambio() Then

            errore = 0

            Id_Progetto = 0
            Ripeti = True
            LoadForm("TransfersHQCambiaValutaIECorr", True)
        ElseIf ControllaSeCompensazioni() Then

            errore = 0

            Id_Progetto = 0
            Ripeti = True
            LoadForm("TransfersHQCompensazioniCorr", True)
        ElseIf Controlla_Invii() Then


            errore = 0
            Ripeti = True
            LoadForm("TransfersALocoCorrezione", True)

        ElseIf Controlla_Transfers() Then

            errore = 0

            Id_Progetto = 0
            Ripeti = True
            LoadForm("Transferhq_IE", True)
        Else

            Dim TotaleD As Decimal
            Dim TotaleDF As Decimal
            Dim TotaleA As Decimal
            Dim TotaleAf As Decimal

            On Error Resume Next
            If IsLd("Find_error") Then
                Ripeti = True
                LoadForm("M_Partitadoppia_errori", True)

            Else

                Ripeti = True
                LoadForm("M_Partitadoppia_errori", True)
            End If
        End If

        ' Stops normal flow from running into the error labels below.
        Exit Sub

' Shows the error text, then Resume Next continues with the statement after the one that failed,
' so an error does not end the sub.
ERR_Gestione:
        MsgBox(Err.Description)
        Resume Next
' Reached only through the GoTo from the input check at the top.
Errore_exit:
        errore = 1



    End Sub

    ''' <summary>
    ''' Returns F_DataBilancio, moved later when elencosedi has a later idDatainvio. A null C_Sede
    ''' or C_Sede = 1 returns the F_DataBilancio value unchanged. C_Sede is only read, never
    ''' assigned.
    ''' </summary>
    Public Function LaDataDefSede(ByRef C_Sede) As Date

        Dim cn_appoggio As New ADODB.Recordset

        LaDataDefSede = F_DataBilancio()


        On Error Resume Next
        ' The date's text form has dots turned into slashes and is converted back to Date. Under
        ' Resume Next, a failed conversion skips the assignment and keeps the previous value.
        LaDataDefSede = Replace(LaDataDefSede, ".", "/")
        If IsNt(C_Sede) Then
            Exit Function
        End If

        If C_Sede = 1 Then
            GoTo Salto
        Else
            ' The first lookup uses Id_SedeGlobale, not C_Sede. A null idDatainvio or a missing
            ' row leaves the date as it was.
            cn_appoggio.Open("Select * from elencosedi where idsede = " & Id_SedeGlobale, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

            If Not cn_appoggio.EOF Then

                If Not IsNt(cn_appoggio.Fields("idDatainvio").Value) Then
                    If cn_appoggio.Fields("idDatainvio").Value > LaDataDefSede Then
                        LaDataDefSede = cn_appoggio.Fields("idDatainvio").Value
                    End If
                End If
            End If
            cn_appoggio.Close()
            LaDataDefSede = Replace(LaDataDefSede, ".", "/")
            ' C_Sede is never 1 here, so the second test reduces to Not F_Coordinamento. The
            ' second lookup therefore runs only when F_Coordinamento(C_Sede) is True and C_Sede
            ' equals Id_SedeGlobale.
            If F_Coordinamento(C_Sede) And (Not C_Sede = Id_SedeGlobale) Then
                Exit Function
            ElseIf Not F_Coordinamento(C_Sede) And Not (C_Sede = 1) Then
                Exit Function

            End If


            'Il codice v cosi anche se non è bello
            cn_appoggio.Open("Select * from elencosedi where idsede = " & C_Sede, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' Same rule as the first lookup: the date only moves later, never earlier.
            If Not cn_appoggio.EOF Then

                If Not IsNt(cn_appoggio.Fields("idDatainvio").Value) Then
                    If cn_appoggio.Fields("idDatainvio").Value > LaDataDefSede Then
                        LaDataDefSede = cn_appoggio.Fields("idDatainvio").Value
                    End If
                End If
            End If
            cn_appoggio.Close()
            LaDataDefSede = Replace(LaDataDefSede, ".", "/")


        End If
Salto:

    End Function

End Module
