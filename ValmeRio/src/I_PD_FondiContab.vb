' Clears the entry controls and shared state behind the FP, ID, IDL and TR control groups of the
' I_PD_Fondi form, and posts a fund entry as a pair of PartitaDoppia rows. The Azzera routines set
' controls to empty or zero text such as "0,00" and zero the shared PD_ variables, N_Badge and
' Sede_Passaggio that the posting code reads. Some of them also preload a default transfers or
' partners account. FPAggiorna_Lgg reads the FP controls and those shared variables and converts
' the amount with F_CambioInforEuro. It then writes a debit row and a credit row under one
' transaction number and calls P_AggiornaLoco. F_TassoPd is a separate rate lookup that falls back
' to 1 and records the currency it handled in C_valR.
Partial Module I_PD_FondiContab

    Public Sub FPAzzera()


        ' FPAggiorna_Lgg tests this box with IsNt and parses it as the amount, so it is reset to a
        ' zero amount rather than left empty.
        I_PD_Fondi.FPContratto.Text = "0,00"

        ' These are the accounts, contact, currency and description that FPAggiorna_Lgg reads when
        ' building its rows, so a new entry starts without the previous entry's values.
        PD_ContoCp = 0
        PD_ContattoD = 0
        PD_Descrizione = ""
        PD_Val = 0
        PD_ContoD = 0
        N_Badge = ""
        I_PD_Fondi.FPDCData1.Text = ""
        I_PD_Fondi.FPDCData2.Text = ""
        I_PD_Fondi.FPDcData3.Text = ""
        I_PD_Fondi.FPDcProgetto.Text = ""
        I_PD_Fondi.FPComboSede.Text = ""
        I_PD_Fondi.FPDCSedeAmm.Text = ""
        I_PD_Fondi.FPData.Text = ""
        I_PD_Fondi.FPDescription.Text = ""
        I_PD_Fondi.FPDcValuta.Text = ""


    End Sub

    Public Sub IdAzzera()



        I_PD_Fondi.IDDcProgetto.Text = ""
        I_PD_Fondi.IDDCBItem2.Text = ""
        I_PD_Fondi.IDCBSede.Text = ""
        I_PD_Fondi.IDCBSedeAmm.Text = ""

        I_PD_Fondi.IDDataCombo3.Text = ""
        I_PD_Fondi.IDDataCombo2.Text = ""
        I_PD_Fondi.IDIddate.Text = ""
        PD_Val = 0
        PD_Contatto = 0
        N_Badge = ""
        I_PD_Fondi.IDGrossBirr.Text = "0,00"
        I_PD_Fondi.IdNetTransferred.Text = "0,00"
        I_PD_Fondi.IDNumTr.Text = ""

        ' The reset leaves IDDataCombo2 editable again.
        I_PD_Fondi.IDDataCombo2.Enabled = True



    End Sub

    Public Sub IDLAzzera()
        I_PD_Fondi.IDLDcProgetto.Text = ""
        I_PD_Fondi.IDLDCBanca1.Text = ""
        I_PD_Fondi.IDLDCSede.Text = ""
        I_PD_Fondi.IDLDCSedeAmm.Text = ""
        I_PD_Fondi.IDLDcValuta.Text = ""
        I_PD_Fondi.IDLDataCombo2.Text = ""

        N_Badge = ""
        PD_ContoBanca = 0
        PD_Val = 0
        PD_Contatto = 0
        ' GrossBirr, NetTransferred and NumTr are set again to empty text below, so after this
        ' routine those boxes end up empty, not "0,00".
        I_PD_Fondi.IDLGrossBirr.Text = "0,00"
        I_PD_Fondi.IDLNetTransferred.Text = "0,00"
        I_PD_Fondi.IDLNumTr.Text = ""
        I_PD_Fondi.IDLDescription.Text = ""
        I_PD_Fondi.IDLExchRate.Text = ""
        I_PD_Fondi.IDLGrossBirr.Text = ""
        I_PD_Fondi.IDLNetTransferred.Text = ""
        I_PD_Fondi.IDLNumTr.Text = ""
        I_PD_Fondi.IDLNumTrIncasso.Text = ""
        I_PD_Fondi.IDLDataCombo2.Enabled = True


    End Sub

    Public Sub FTRAzzera()
        ' Any assignment that raises is skipped, so the rest of the reset still runs and no error
        ' reaches the caller.
        On Error Resume Next


        I_PD_Fondi.TRIddate.Text = ""
        I_PD_Fondi.TRDcProgetto.Text = ""
        I_PD_Fondi.TRDCBanca1.Text = ""
        I_PD_Fondi.TRDcSpese.Text = ""
        I_PD_Fondi.TRDcSpese.Text = ""
        I_PD_Fondi.TRDCBanca1.Text = ""
        I_PD_Fondi.TRComboSede.Text = ""
        I_PD_Fondi.TRDCValute.Text = ""
        I_PD_Fondi.TRNumReg.Text = ""
        I_PD_Fondi.TRGrossTransferred.Text = "0,00"
        I_PD_Fondi.TRExcRate.Text = "0,0000"
        I_PD_Fondi.TRAmountInCurr.Text = "0,00"
        I_PD_Fondi.TRNetTransferred.Text = "0,00"
        I_PD_Fondi.TRTransfercharges.Text = "0,00"
        I_PD_Fondi.TRTransfersChargeVal.Text = "0,00"
        I_PD_Fondi.TRTransfercharges.Text = "0,00"
        I_PD_Fondi.TRDescrizione.Text = ""
        I_PD_Fondi.TRNettoValuta.Text = ""
        Sede_Passaggio = 0
        PD_Val = 0
        PD_ContoBanca = 0
        PD_ContoSpese = 0
        PD_Contatto = 0
        ' After clearing, the transfers account is preloaded from F_ContoTransfers rather than
        ' left at zero.
        TRC_ContoTransfers = F_ContoTransfers
    End Sub

    Public Sub TRPAzzera()

        PD_Val = 0
        PD_ContoSpese = 0
        PD_ContoBanca = 0
        TRPC_ContoTransfers = 0
        PD_Contatto = 0

        ' The zero set above is replaced straight away by the partners account from
        ' F_ContoPartners.
        TRPC_ContoTransfers = F_ContoPartners()

        ' Only the date, registration number and amount boxes are reset here; the project, bank,
        ' expense and currency selectors keep their text.
        I_PD_Fondi.TRIddate.Text = ""
        I_PD_Fondi.TRNumReg.Text = ""
        I_PD_Fondi.TRGrossTransferred.Text = "0,00"
        I_PD_Fondi.TRExcRate.Text = "0,0000"
        I_PD_Fondi.TRAmountInCurr.Text = "0,00"
        I_PD_Fondi.TRNetTransferred.Text = "0,00"
        I_PD_Fondi.TRTransfercharges.Text = "0,00"
        I_PD_Fondi.TRTransfersChargeVal.Text = "0,00"
        I_PD_Fondi.TRTransfercharges.Text = "0,00"

        PD_SedeCom = 0
        Sede_Passaggio = 0

    End Sub
    ''' <summary>
    ''' Holds the currency code from the last F_TassoPd call that got past its argument checks.
    ''' </summary>
    Dim C_valR As String


    ''' <summary>
    ''' Returns 1 when an argument is IsNt, when the looked-up rate is IsNt, or when the lookup
    ''' raises. Example: if F_TassoRendiconto raises, the handler shows the message and sets 1.
    ''' Resume Next then continues at the IsNt check, which keeps 1, and IsoV is stored in C_valR.
    ''' </summary>
    Public Function F_TassoPd(IsoV As String, DataR As Date, ProgR As Double) As Decimal
        On Error GoTo Errore
        F_TassoPd = 1
        If IsNt(IsoV) = True Then Exit Function
        If IsNt(DataR) = True Then Exit Function
        If IsNt(ProgR) = True Then Exit Function
        F_TassoPd = F_TassoRendiconto(IsoV, DataR, ProgR)
        If IsNt(F_TassoPd) = True Then F_TassoPd = 1
        C_valR = IsoV
        Exit Function
Errore:
        MsgBox("Wrong Exchange rate")
        F_TassoPd = 1
        Resume Next
    End Function


    Public Sub FPAggiorna_Lgg()
        ' Any failing step, such as a bad date or a failed Update, stops the routine and is
        ' reported by the handler at the end.
        On Error GoTo Errore

        ' Num goes to AggiornaProgressivoPrimaNota and is then stamped as numerotransazione on
        ' both rows, passed to P_AggiornaLoco and shown to the user.
        Dim Num As Double
        AggiornaProgressivoPrimaNota(Num)

        ' The filter idtransazione = 0 opens PartitaDoppia as a target for AddNew, with a keyset
        ' cursor and pessimistic locking on cn.
        TblOutput = "select * from PartitaDoppia where idtransazione =0"
        rrcd4.Open(TblOutput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)

        ' The competence site comes from project PD_ProgR and goes into idsedecompetenza on both
        ' rows.
        PD_SedeCom = Sede_progetto(PD_ProgR)

        ' A blank amount skips both rows, but the recordset is still closed, P_AggiornaLoco still
        ' runs and Num is still reported.
        If IsNt(I_PD_Fondi.FPContratto.Text) Then GoTo Prossimo
        Dim Importo1 As Double
        Dim ImportoInEuro As Decimal
        Dim Valuta As String
        Dim DataA As Date

        ' The conversions use the current culture: with comma decimals "1500,50" becomes 1500.5
        ' and is written back as "1500,5". The rows then read that rewritten text.
        Importo1 = I_PD_Fondi.FPContratto.Text
        DataA = I_PD_Fondi.FPData.Text
        Valuta = Trim(I_PD_Fondi.FPDcValuta.Text)

        ImportoInEuro = F_CambioInforEuro(Importo1, DataA, Valuta)
        I_PD_Fondi.FPContratto.Text = Importo1
        ' Only the converted amount is rounded to two decimals; the typed amount goes into the
        ' rows as rewritten above.
        ImportoInEuro = Math.Round(ImportoInEuro, 2)

        '************************** DARE *************************************************''''''''
        '******************* 10 ***** 02 ***********************************
        '********************** 01 *******************************

        rrcd4.AddNew()


        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.FPData.Text

        rrcd4.Fields("dataFattura").Value = I_PD_Fondi.FPData.Text
        rrcd4.Fields("Description").Value = PD_Descrizione
        rrcd4.Fields("Ref_Nr").Value = ""

        rrcd4.Fields("idContatto").Value = 0
        ' For an account that F_Anagrafica accepts, the row is booked on the account tied to
        ' contact PD_ContattoD instead of PD_ContoCp. Group and project then follow whichever
        ' account was chosen.
        If F_Anagrafica(PD_ContoCp) = True Then
            rrcd4.Fields("idContatto").Value = PD_ContattoD
            rrcd4.Fields("idconto").Value = F_IdContoContatti(rrcd4.Fields("idContatto").Value)
        Else
            rrcd4.Fields("idconto").Value = PD_ContoCp
        End If
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)


        rrcd4.Fields("DataReport").Value = I_PD_Fondi.FPData.Text

        rrcd4.Fields("idsedecompetenza").Value = PD_SedeCom

        ' With currency 1001, both the local and euro debit columns take the typed amount. For any
        ' other currency, the euro column takes the converted, rounded amount.
        If PD_Val = 1001D Then
            rrcd4.Fields("importodepositi").Value = I_PD_Fondi.FPContratto.Text
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = I_PD_Fondi.FPContratto.Text
            rrcd4.Fields("europrelievi").Value = 0

        Else
            rrcd4.Fields("importodepositi").Value = I_PD_Fondi.FPContratto.Text
            rrcd4.Fields("importoprelievi").Value = 0
            rrcd4.Fields("eurodepositi").Value = ImportoInEuro
            rrcd4.Fields("europrelievi").Value = 0
        End If

        ' These four checks keep each column pair non-negative by moving a negative value to the
        ' opposite column as a positive one. Example: a converted amount of -200 leaves
        ' eurodepositi at -200, and the second check sets europrelievi to 200 and eurodepositi to
        ' 0.
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4.Fields("europrelievi").Value = 0

        End If
        '**********************************************************
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
            rrcd4.Fields("eurodepositi").Value = 0

        End If
        '********************************************************
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
            rrcd4.Fields("importoprelievi").Value = 0

        End If
        '********************************************************
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
            rrcd4.Fields("importodepositi").Value = 0


        End If
        ' Every status flag starts at 0 on the new row.
        rrcd4.Fields("Definito").Value = 0
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0
        rrcd4.Fields("DataReport").Value = I_PD_Fondi.FPData.Text

        rrcd4.Fields("idProgettoRendiconto").Value = PD_ProgR 'Progetto
        rrcd4.Fields("idsedeamm").Value = PD_SedeAmm
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("idsedecompetenza").Value = PD_SedeCom
        rrcd4.Fields("numerotransazione").Value = Num
        rrcd4.Fields("IdValuta").Value = PD_Val
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        ' The badge is stored only when F_UsaBadge accepts the row's final account, which may be
        ' the contact's account.
        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("Badge").Value = N_Badge

        ' For currency 1001 the local columns are overwritten with the normalised euro columns, so
        ' both pairs hold the same values.
        If rrcd4.Fields("IdValuta").Value = 1001D Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If


        ' Dividi is set to 1 on the debit row only; the credit row below leaves it unset.
        rrcd4.Fields("Dividi").Value = 1

        rrcd4.Update()

        '************************** AVERE *************************************************''''''''
        '******************* 10 ***** 02 ***********************************
        '********************** 02 *******************************

        rrcd4.AddNew()


        rrcd4.Fields("dataTransazione").Value = I_PD_Fondi.FPData.Text

        rrcd4.Fields("dataFattura").Value = I_PD_Fondi.FPData.Text
        rrcd4.Fields("Description").Value = PD_Descrizione
        rrcd4.Fields("Ref_Nr").Value = ""

        rrcd4.Fields("idContatto").Value = 0
        ' The credit side uses PD_ContoD with the same contact substitution as the debit side. Its
        ' amounts go in the prelievi columns, so the pair mirrors the debit row.
        rrcd4.Fields("idconto").Value = PD_ContoD

        If F_Anagrafica(PD_ContoD) = True Then
            rrcd4.Fields("idContatto").Value = PD_ContattoD
            rrcd4.Fields("idconto").Value = F_IdContoContatti(rrcd4.Fields("idContatto").Value)
        Else
            rrcd4.Fields("idconto").Value = PD_ContoD
        End If
        rrcd4.Fields("IdGruppo").Value = Conto_Collegato(rrcd4.Fields("idconto").Value)
        rrcd4.Fields("idprogetto").Value = Progetto_Collegato(rrcd4.Fields("idconto").Value)

        rrcd4.Fields("DataReport").Value = I_PD_Fondi.FPData.Text

        rrcd4.Fields("idsedecompetenza").Value = PD_SedeCom

        rrcd4.Fields("Definito").Value = 0
        rrcd4.Fields("Spunta").Value = 0
        rrcd4.Fields("Correzione").Value = 0
        rrcd4.Fields("ReportLocked").Value = 0
        rrcd4.Fields("EtsLocked").Value = 0

        ' Mirror of the debit amounts: currency 1001 takes the typed amount in both prelievi
        ' columns, any other currency takes the rounded euro amount.
        If PD_Val = 1001D Then
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = I_PD_Fondi.FPContratto.Text
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = I_PD_Fondi.FPContratto.Text
        Else
            rrcd4.Fields("importodepositi").Value = 0
            rrcd4.Fields("importoprelievi").Value = I_PD_Fondi.FPContratto.Text
            rrcd4.Fields("eurodepositi").Value = 0
            rrcd4.Fields("europrelievi").Value = ImportoInEuro
        End If


        ' Same normalisation as the debit row, so a converted amount of -200 ends up as
        ' eurodepositi 200 here.
        If rrcd4.Fields("europrelievi").Value < 0 Then
            rrcd4.Fields("eurodepositi").Value = rrcd4.Fields("europrelievi").Value * -1
            rrcd4.Fields("europrelievi").Value = 0


        End If
        '********************************************************
        If rrcd4.Fields("eurodepositi").Value < 0 Then
            rrcd4.Fields("europrelievi").Value = rrcd4.Fields("eurodepositi").Value * -1
            rrcd4.Fields("eurodepositi").Value = 0


        End If
        '********************************************************
        If rrcd4.Fields("importoprelievi").Value < 0 Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("importoprelievi").Value * -1
            rrcd4.Fields("importoprelievi").Value = 0


        End If
        '********************************************************
        If rrcd4.Fields("importodepositi").Value < 0 Then
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("importodepositi").Value * -1
            rrcd4.Fields("importodepositi").Value = 0

        End If

        rrcd4.Fields("DataReport").Value = I_PD_Fondi.FPData.Text

        rrcd4.Fields("idProgettoRendiconto").Value = PD_ProgR 'Progetto
        rrcd4.Fields("idsedeamm").Value = PD_SedeAmm
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        rrcd4.Fields("idsedecompetenza").Value = PD_SedeCom
        rrcd4.Fields("numerotransazione").Value = Num
        rrcd4.Fields("IdValuta").Value = PD_Val
        rrcd4.Fields("idsede").Value = Id_SedeGlobale
        If F_UsaBadge(rrcd4.Fields("idconto").Value) = True Then rrcd4.Fields("Badge").Value = N_Badge

        ' As on the debit row, currency 1001 makes the local columns equal the euro columns.
        If rrcd4.Fields("IdValuta").Value = 1001D Then
            rrcd4.Fields("importodepositi").Value = rrcd4.Fields("eurodepositi").Value
            rrcd4.Fields("importoprelievi").Value = rrcd4.Fields("europrelievi").Value
        End If

        rrcd4.Update()


        Prossimo:

        ' Reached after the credit row is saved and also when the amount was blank.
        rrcd4.Close()

        P_AggiornaLoco(Num, Id_SedeGlobale)

        MsgBox(S_InfoRcdNr() & Num, MsgBoxStyle.Information)
        Exit Sub
' On any error the message is shown; if the recordset is still open, a row in add mode is
' cancelled and the recordset is closed. P_AggiornaLoco and the success message are skipped.
Errore:
        MsgBox(Err.Description, MsgBoxStyle.Critical)
        If rrcd4.State <> ObjectStateEnum.adStateClosed Then
            If rrcd4.EditMode = EditModeEnum.adEditAdd Then rrcd4.CancelUpdate()
            rrcd4.Close()
        End If


    End Sub


    ''' <summary>
    ''' Clears the TR controls and transfer state much like FTRAzzera and also empties the contact
    ''' box. It has no error handler, so a failing assignment stops it and the error goes to the
    ''' caller.
    ''' </summary>
    Public Sub FTRAzzeraI_Pd()

        TRC_ContoTransfers = 0
        I_PD_Fondi.TRDcProgetto.Text = ""
        I_PD_Fondi.TRDCBanca1.Text = ""
        I_PD_Fondi.TRDcSpese.Text = ""
        I_PD_Fondi.TRDcSpese.Text = ""
        I_PD_Fondi.TRDCBanca1.Text = ""
        I_PD_Fondi.TRComboSede.Text = ""
        I_PD_Fondi.TRDCValute.Text = ""
        I_PD_Fondi.TRNumReg.Text = ""
        I_PD_Fondi.TRGrossTransferred.Text = "0,00"
        I_PD_Fondi.TRExcRate.Text = "0,0000"
        I_PD_Fondi.TRAmountInCurr.Text = "0,00"
        I_PD_Fondi.TRNetTransferred.Text = "0,00"
        I_PD_Fondi.TRTransfercharges.Text = "0,00"
        I_PD_Fondi.TRTransfersChargeVal.Text = "0,00"
        I_PD_Fondi.TRTransfercharges.Text = "0,00"

        Sede_Passaggio = 0
        PD_Val = 0
        PD_ContoBanca = 0
        PD_ContoSpese = 0

        PD_Contatto = 0

        I_PD_Fondi.TRDcContatto.Text = ""

        ' The transfers account is chosen by PD_Val, which was zeroed above: 1001 takes
        ' F_ContoInvii, any other value takes F_ContoTransfers. TRCombo4 then shows that account's
        ' nomeconto, looked up in Conti.
        If PD_Val = 1001 Then
            TRC_ContoTransfers = F_ContoInvii()
            I_PD_Fondi.TRCombo4.Text = CaricaValore("Conti", "nomeconto", "idconto", TRC_ContoTransfers)
        Else
            TRC_ContoTransfers = F_ContoTransfers()
            I_PD_Fondi.TRCombo4.Text = CaricaValore("Conti", "nomeconto", "idconto", TRC_ContoTransfers)
        End If


    End Sub

End Module
