''' <summary>
''' Decides how one recorded double-entry transaction, identified by the shared N_transizione and
''' Sede_Passaggio, gets corrected, and computes the cutoff dates used for sites.
''' Correggi_Contabilità resets the shared Errore flag, then runs its checks in order: permissions
''' and protected-site rules, row existence, locks, and the data of the first ordered row. It then
''' tries a chain of transaction-type tests, and the first match opens its own correction form.
''' Errore is set True on refusals, and the branches that open a form leave it False. LaDataDefSede
''' and LaDataDefSedeHQ work the same way and differ only in the connection they query (cn versus
''' cn_Synchro).
''' </summary>
Module ChiamaCorrezioneContabilità
    Public Sub Correggi_Contabilità()
        Errore = False
        ' Both identifiers come from shared state set before the call; without either one, the
        ' routine refuses silently with no message.
        If IsNt(Sede_Passaggio) Or IsNt(N_transizione) Then
            Errore = True
            Exit Sub
        End If
        If Not AB_Inserisci Then
            Errore = True
            MsgBox(S_NonAutorizzato)
            Exit Sub
        End If
        Dim rstesteProgettiRendiconto As ADODB.Recordset = New ADODB.Recordset
        Dim rsPartitaDoppia As ADODB.Recordset = New ADODB.Recordset
        ' Site 1 can only be corrected when the running installation is itself site 1.
        If Sede_Passaggio = 1 And Sede_Passaggio <> Identificasede.Id_SedeGlobale Then
            Errore = True
            MsgBox(S_WarnDatiProtetti)
            Exit Sub
        End If
        ' In VB.NET every name in this list is typed Long, so the And expressions below are
        ' bitwise operations on Long values.
        Dim c, s, ret, p, vNumeroTransazioneCorrezione, Test_R As Long
        If Is_Coordinamento Then
            c = 0
        Else
            c = 1
        End If
        ret = F_Coordinamento(Sede_Passaggio)
        ' Boolean True converts to -1 (all bits set), so the expression is nonzero only when c is
        ' 1, ret has its low bit set and the global site is not 1. Example: c=1, ret=1, global
        ' site 5 gives 1 And 1 And -1 = 1, so the correction is refused.
        If (c And ret And Identificasede.Id_SedeGlobale <> 1) <> 0 Then
            Errore = True
            MsgBox(S_WarnDatiProtetti)
            Exit Sub
        End If
        ret = F_Coordinamento(Sede_Passaggio)
        ' Nonzero only when ret is nonzero and the transaction's site differs from the global
        ' site, which is not 1. Example: ret=1, passing site 4, global site 5 gives 1 And -1 And
        ' -1 = 1, so the correction is refused.
        If (ret And Sede_Passaggio <> Identificasede.Id_SedeGlobale And Identificasede.Id_SedeGlobale <> 1) <> 0 Then
            Errore = True
            MsgBox(S_WarnDatiProtetti)
            Exit Sub
        End If
        CloseCn()
        sql = "update partitadoppia"
        ' The value is idtransazione plus the global site times 10,000,000. For example, row 42 at
        ' global site 3 becomes 30000042. The "is null" filter leaves rows that already have a
        ' value untouched when the routine runs again.
        sql = sql + vbCrLf + "  set comodoautonumbersede = (idtransazione ) + " & Identificasede.Id_SedeGlobale * 10000000
        sql = sql + vbCrLf + "  where "
        sql = sql + vbCrLf + "  NumeroTransazione =" & N_transizione
        sql = sql + vbCrLf + "  and "
        sql = sql + vbCrLf + "  idsede =" & Sede_Passaggio
        sql = sql + vbCrLf + "  and comodoautonumbersede is null"
        EseguiSqlComm(sql)
        Dim Rs_PD As New ADODB.Recordset
        sql = "select * FROM partitadoppia"
        sql = sql + vbCrLf + "  where "
        sql = sql + vbCrLf + "  NumeroTransazione =" & N_transizione
        sql = sql + vbCrLf + "  and "
        sql = sql + vbCrLf + "  partitadoppia.idsede =" & Sede_Passaggio
        ' ADO cursor type 1 is keyset and lock type 2 is pessimistic, and every recordset in this
        ' module uses these two settings. When the transaction has no rows, the routine exits with
        ' Errore set and shows no message.
        Rs_PD.Open(sql, cn, 1, 2)
        If Rs_PD.EOF Then
            Rs_PD.Close()
            Errore = True
            Exit Sub
        End If
        Rs_PD.Close()
        Rs_PD = Nothing
        Dim Rs_PD_cor As New ADODB.Recordset
        sql = "select * FROM partitadoppia"
        sql = sql + vbCrLf + "  where "
        sql = sql + vbCrLf + "  NumeroTransazione =" & N_transizione
        sql = sql + vbCrLf + "  and "
        sql = sql + vbCrLf + "  partitadoppia.idsede =" & Sede_Passaggio
        ' A flag counts as set when it holds either 1 or -1. Any single flagged row blocks the
        ' whole transaction.
        sql = sql + vbCrLf + " and (Correzione = 1 or Correzione = -1 OR ReportLocked = 1 or ReportLocked=-1)"
        Rs_PD_cor.Open(sql, cn, 1, 2)
        If Rs_PD_cor.EOF = False Then
            MsgBox(S_RcdLocked, MsgBoxStyle.Critical)
            Errore = True
            Rs_PD_cor.Close()
            Exit Sub
        End If
        Rs_PD_cor.Close()
        Rs_PD_cor = Nothing
        Dim Rs_PD_Rip As New ADODB.Recordset
        sql = "select * FROM PartitaDoppiaRipartizioni"
        sql = sql + vbCrLf + " where "
        sql = sql + vbCrLf + " (NumeroTransazioneOrigine =" & N_transizione
        sql = sql + vbCrLf + " OR "
        sql = sql + vbCrLf + " NumeroTransazione =" & N_transizione & ")"
        sql = sql + vbCrLf + " and "
        sql = sql + vbCrLf + " PartitaDoppiaRipartizioni.idsede =" & Sede_Passaggio
        ' When the transaction has allocation rows, either as origin or as target, the user only
        ' gets a warning and processing continues.
        Rs_PD_Rip.Open(sql, cn, 1, 2)
        If Rs_PD_Rip.EOF = False Then
            MsgBox(S_InfoRcdDiverted, MsgBoxStyle.Exclamation)
        End If
        Rs_PD_Rip.Close()
        Rs_PD_Rip = Nothing
        Dim Rs_Spunta As New ADODB.Recordset
        sql = "select * FROM partitadoppia"
        sql = sql + vbCrLf + "  where "
        sql = sql + vbCrLf + "  NumeroTransazione =" & N_transizione
        sql = sql + vbCrLf + "  and "
        sql = sql + vbCrLf + "  partitadoppia.idsede =" & Sede_Passaggio
        sql = sql + vbCrLf + "  and (spunta = 1 or spunta = -1)"
        ' Checked rows also only warn and do not stop the correction.
        Rs_Spunta.Open(sql, cn, 1, 2)
        If Rs_Spunta.EOF = False Then
            MsgBox(S_InfoRcdSpuntato, MsgBoxStyle.Critical)
        End If
        Rs_Spunta.Close()
        Rs_Spunta = Nothing
        ' The join with conti drops rows whose account is missing. The ordering decides which row
        ' comes first, and the checks below read only that first row.
        sql = "select partitadoppia.*,conti.idmastro from partitadoppia inner join conti on conti.idconto = partitadoppia.idconto"
        sql = sql + vbCrLf + "  where "
        sql = sql + vbCrLf + "  NumeroTransazione =" & N_transizione
        sql = sql + vbCrLf + "  and "
        sql = sql + vbCrLf + "  partitadoppia.idsede =" & Sede_Passaggio
        sql = sql + vbCrLf + "  order by"
        sql = sql + vbCrLf + "  importodepositi desc,"
        sql = sql + vbCrLf + "  eurodepositi desc,"
        sql = sql + vbCrLf + "  conti.idmastro  desc,"
        sql = sql + vbCrLf + "  importoprelievi desc,"
        sql = sql + vbCrLf + "  europrelievi desc"
        rsPartitaDoppia.Open(sql, cn, 1, 2)
        Dim DataT, Data As Date
        DataT = rsPartitaDoppia.Fields("dataTransazione").Value
        Data = rsPartitaDoppia.Fields("datareport").Value
        Dim Id_progettoverifica As Double
        If IsNt(rsPartitaDoppia.Fields("idprogettorendiconto").Value) = False Then Id_progettoverifica = rsPartitaDoppia.Fields("idprogettorendiconto").Value
        ' Because of AndAlso, ControllaDate runs only when the first row has a project; a False
        ' result refuses with S_WrongDate.
        If IsNt(rsPartitaDoppia.Fields("idprogettorendiconto").Value) = False AndAlso ControllaDate(DataT, Data, Id_progettoverifica, Sede_Passaggio) = False Then
            MsgBox(S_WrongDate)
            Errore = True
            rsPartitaDoppia.Close()
            Exit Sub
        End If
        If rsPartitaDoppia.EOF Then
            Errore = True
            rsPartitaDoppia.Close()
            Exit Sub
        End If
        ' A non-null VAT section makes the transaction uncorrectable here.
        If IsNt(rsPartitaDoppia.Fields("SezIva").Value) = False Then
            MsgBox(S_NotDelVat)
            Errore = True
            rsPartitaDoppia.Close()
            Exit Sub
        End If
        ' A row with no project goes to the generic error form, and Errore stays False.
        If IsNt(rsPartitaDoppia.Fields("idprogettorendiconto").Value) = True Then
            rsPartitaDoppia.Close()
            TreatForms.LoadForm("m_partitadoppia_errori", True)
            Exit Sub
        End If
        ' A non-null Correzione on the first row marks a system-generated record.
        If IsNt(rsPartitaDoppia.Fields("Correzione").Value) = False Then
            rsPartitaDoppia.Close()
            MsgBox(S_WArnSyStemRecordDontTouch)
            Errore = True
            Exit Sub
        End If
        rsPartitaDoppia.Close()
        rsPartitaDoppia = Nothing
        ' The shared Id_sede receives the transaction's site before the type tests below run.
        Id_sede = Sede_Passaggio
        ' The type tests run in a fixed order, and the first one that returns True loads its form
        ' and exits. Moving a test changes which form opens for transactions that match more than
        ' one test.
        If Controlla_Buste_Paga() Then
            If AB_Personale = False Then
                Errore = True
                MsgBox(S_NonAutorizzato)
                Exit Sub
            End If
            'chiamaformCORREZIONE Buste Loco V8.4.4
            If Controlla_Buste_Paga_loco Then
                TreatForms.LoadForm("GestioneBustePagaLocoCorrezione", True)
            Else
                ' Tabella_Buste is assigned even though this branch then refuses with
                ' S_NonAutorizzato.
                Tabella_Buste = "bustedettaglio"
                Errore = True
                MsgBox(S_NonAutorizzato)
            End If
            Exit Sub
        End If
        If Controlla_Buste_Paga2024() Then
            If AB_Personale = False Then
                Errore = True
                MsgBox(S_NonAutorizzato)
                Exit Sub
            End If
            Ripeti = False
            TreatForms.LoadForm("BustePagaHQCorr", True)

            Exit Sub
        End If
        If Controlla_GConti() Then
            TreatForms.LoadForm("I_GirocontoCorr", True)
            Exit Sub
        End If
        If Controlla_IDiffCambi() Then
            TreatForms.LoadForm("I_DiffCambiCorr", True)
            Exit Sub
        End If
        If Controlla_NotaDonatori() Then
            TreatForms.LoadForm("i_Nota_Modifica", True)
            Exit Sub
        End If
        If Controlla_Cespiti() Then
        End If
        If Controlla_CespitiAmmortamento() Then
        End If
        If Controlla_Percipienti() Then
            ' Errore was False when each earlier refusal exited, so a True value here comes from
            ' one of the test calls made since the routine started.
            If Errore = True Then
                MsgBox(S_WarnPaymReg)
                Exit Sub
            End If
            If AB_Personale = False Then
                Errore = True
                MsgBox(S_NonAutorizzato)
                Exit Sub
            End If
            ' Tabella_Percipienti is set before the correction form loads.
            Tabella_Percipienti = "percipientidettaglio"
            'chiamaformCORREZIONE Percipienti
            TreatForms.LoadForm("PercipientiCorrezione", True)
            Exit Sub
        End If
        If Controlla_PercipientiPagamento() Then
            If Errore = True Then
                MsgBox(S_WarnPaymReg)
                Exit Sub
            End If
            If AB_Personale = False Then
                Errore = True
                MsgBox(S_NonAutorizzato)
                Exit Sub
            End If
            TreatForms.LoadForm("m_partitadoppia_errori", True)
            Exit Sub
        End If
        If ControllaSeLoanHQ() = True Then
            Errore = False
            TreatForms.LoadForm("TransfersLoanHQ", True)
            Exit Sub
        End If
        If ControllaSeInviaProj() = True Then
            Errore = False
            TreatForms.LoadForm("TransfersInviaPR", True)
            Exit Sub
        End If
        If Controlla_Prestiti() Then
            Errore = False
            TreatForms.LoadForm("transferhqToHq", True)
            Exit Sub
        End If
        If ControllaSeProjToOng() = True Then
            Errore = False
            Id_Progetto = Nothing
            TreatForms.LoadForm("TransfersProjToOngCor", True)
            Exit Sub
        End If
        If ControllaSeIntroito() = True Then
            Errore = False
            Id_Progetto = Nothing
            TreatForms.LoadForm("TransferHqIncassoDonorCor", True)
            Exit Sub
        End If
        If ControllaSeIntroitoLoco() = True Then
            Errore = False
            Id_Progetto = Nothing
            TreatForms.LoadForm("TransferhqLocoIncassoDonorCorr", True)
            Exit Sub
        End If
        If ControllaSeAcquistoValuta() Then
            Errore = False
            Id_Progetto = Nothing
            TreatForms.LoadForm("TransfersAcquistoValutaCorr", True)
            Exit Sub
        End If

        ' Closing entries are refused silently with Errore set and no form.
        If ControllaSeChiusurePatrimoniali() = True Then
            Errore = True
            Exit Sub
        End If

        ' Allocations clear project, responsible site and administrative site, and set Ripeti to
        ' True. Multi-row allocations get their own form, and all others use m_RipartisciCor.
        If ControllaSeRipartizioni() = True Then
            Errore = False
            Id_Progetto = Nothing
            C_SedeCompetenza = Nothing
            Id_SedeAmm = Nothing
            Ripeti = True
            If ControllaRipaMultiRighe() = True Then
                TreatForms.LoadForm("m_RipartisciCorMR", True)
                Exit Sub
            End If
            TreatForms.LoadForm("m_RipartisciCor", True)

            Exit Sub
        End If
        If Controlla_Prestiti() Then
            Errore = False
            Id_Progetto = Nothing
            TreatForms.LoadForm("transferhqToHq", True)
            Exit Sub
        End If

        If ControllaSeCambio() = True Then
            Errore = False
            Id_Progetto = Nothing
            TreatForms.LoadForm("TransfersHQCambiaValutaIECorr", True)
            Exit Sub
        End If
        If ControllaSeCompensazioni() = True Then
            Errore = False
            Id_Progetto = Nothing
            TreatForms.LoadForm("TransfersHQCompensazioniCorr", True)
            Exit Sub
        End If
        If Controlla_Invii() Then
            Errore = False
            TreatForms.LoadForm("TransfersALocoCorrezione", True)
            Exit Sub
        End If
        If Controlla_Transfers() Then
            Errore = False
            Id_Progetto = Nothing
            TreatForms.LoadForm("transferhq_IE", True)
            Exit Sub
        End If
        Dim Entrata, Uscita, Saldo, SaldoP As Decimal

        On Error Resume Next
        ' Errors are ignored from here on. Whatever IsLd returns, the generic error form opens for
        ' transactions that matched no type test.
        If IsLd("Find_error") Then
            TreatForms.LoadForm("m_partitadoppia_errori", True)
            Exit Sub
        End If
        TreatForms.LoadForm("m_partitadoppia_errori", True)
        Exit Sub
    End Sub
    ''' <summary>
    ''' Returns the latest of the balance date, the running site's sending date and, outside
    ''' coordination mode, the sending date of C_Sede, all read through cn. With On Error Resume
    ''' Next, a failed query or conversion just leaves the date reached so far.
    ''' </summary>
    Public Function LaDataDefSede(ByRef C_Sede As Object) As Date
        Dim rs_Invio As New ADODB.Recordset
        On Error Resume Next
        LaDataDefSede = F_DataBilancio
        ' The Date is converted to text, its dots become slashes, and the result is converted back
        ' to Date. All three points where this happens use the same conversion.
        LaDataDefSede = Replace(LaDataDefSede, ".", "/")
        ' A null site or site 1 (given or running) gets just the balance date.
        If IsNt(C_Sede) Then
            Exit Function
        End If
        If Identificasede.Id_SedeGlobale = 1 Or C_Sede = 1 Then
            Exit Function
        End If
        rs_Invio.Open("Select * from elencosedi where idsede = " & Identificasede.Id_SedeGlobale, cn, 1, 2)
        If rs_Invio.EOF = False Then
            If IsNt(rs_Invio.Fields("idDatainvio").Value) = False Then
                ' A sending date only replaces the current result when it is later. Example:
                ' balance date 31/12 and sending date 15/01 of the next year gives 15/01.
                If CDate(rs_Invio.Fields("idDatainvio").Value) > LaDataDefSede Then
                    LaDataDefSede = rs_Invio.Fields("idDatainvio").Value
                End If
            End If
        End If
        rs_Invio.Close()
        LaDataDefSede = Replace(LaDataDefSede, ".", "/")
        ' In coordination mode only the running site's date counts, and C_Sede's own date is not
        ' read.
        If Is_Coordinamento Then
            Exit Function
        End If
        ' CLng converts the site, which arrives as Object, into the number placed in the query.
        rs_Invio.Open("Select * from elencosedi where idsede = " & CLng(C_Sede), cn, 1, 2)
        If rs_Invio.EOF = False Then
            If IsNt(rs_Invio.Fields("idDatainvio").Value) = False Then
                If CDate(rs_Invio.Fields("idDatainvio").Value) > LaDataDefSede Then
                    LaDataDefSede = rs_Invio.Fields("idDatainvio").Value
                End If
            End If
        End If
        rs_Invio.Close()
        LaDataDefSede = Replace(LaDataDefSede, ".", "/")
    End Function
    ''' <summary>
    ''' Same steps and result as LaDataDefSede, but both site lookups read elencosedi through
    ''' cn_Synchro instead of cn.
    ''' </summary>
    Public Function LaDataDefSedeHQ(ByRef C_Sede As Object) As Date
        Dim rs_Invio As New ADODB.Recordset
        On Error Resume Next
        LaDataDefSedeHQ = F_DataBilancio
        LaDataDefSedeHQ = Replace(LaDataDefSedeHQ, ".", "/")
        If IsNt(C_Sede) Then
            Exit Function
        End If
        If Identificasede.Id_SedeGlobale = 1 Or C_Sede = 1 Then
            Exit Function
        End If
        ' The running site's sending date is compared first, and then C_Sede's date unless in
        ' coordination mode.
        rs_Invio.Open("Select * from elencosedi where idsede = " & Identificasede.Id_SedeGlobale, cn_Synchro, 1, 2)
        If rs_Invio.EOF = False Then
            If IsNt(rs_Invio.Fields("idDatainvio").Value) = False Then
                If CDate(rs_Invio.Fields("idDatainvio").Value) > LaDataDefSedeHQ Then
                    LaDataDefSedeHQ = rs_Invio.Fields("idDatainvio").Value
                End If
            End If
        End If
        rs_Invio.Close()
        LaDataDefSedeHQ = Replace(LaDataDefSedeHQ, ".", "/")
        If Is_Coordinamento Then
            Exit Function
        End If
        rs_Invio.Open("Select * from elencosedi where idsede = " & CLng(C_Sede), cn_Synchro, 1, 2)
        If rs_Invio.EOF = False Then
            If IsNt(rs_Invio.Fields("idDatainvio").Value) = False Then
                ' Only a later sending date replaces the result, so the value never moves back
                ' before the balance date.
                If CDate(rs_Invio.Fields("idDatainvio").Value) > LaDataDefSedeHQ Then
                    LaDataDefSedeHQ = rs_Invio.Fields("idDatainvio").Value
                End If
            End If
        End If
        rs_Invio.Close()
        LaDataDefSedeHQ = Replace(LaDataDefSedeHQ, ".", "/")
    End Function
End Module
