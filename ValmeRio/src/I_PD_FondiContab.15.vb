' Clears the funds-transfer screen's CNGC fields and the shared PD_ transfer state, and saves one
' headquarters-to-headquarters transfer from the IPR fields into Transfershq. The insert uses the
' module-level recordset rrcd1 on connection cn, and closes it on both success and failure so the
' next caller can open it again.
Partial Module I_PD_FondiContab
    Sub CNGCAzzera()
        PD_Contatto = 0
        PD_ContoDiffC = 0
        I_PD_Fondi.CNGCIddate.Text = ""
        I_PD_Fondi.CNGCgrossbirr.Text = "0,00"
        I_PD_Fondi.CNGCAmountInCurrency.Text = "0,00"
        I_PD_Fondi.CNGCNetTransferred.Text = "0,00"
        I_PD_Fondi.CNGCBankcharges.Text = "0,00"
        I_PD_Fondi.CNGCreceived.Text = "0,00"
        I_PD_Fondi.CNGCNetTransferred.Text = "0,00"
        I_PD_Fondi.CNGCNumTr_C.Text = ""
        I_PD_Fondi.CNGCNumTr_S.Text = ""
        I_PD_Fondi.CNGCNumTr_DC.Text = ""
        I_PD_Fondi.CNGCNumTrGcC.Text = ""
        I_PD_Fondi.CNGCNumTrGcS.Text = ""
        I_PD_Fondi.CNGCBankcharges.Text = "0,00"
        I_PD_Fondi.CNGCCambiatiInforEuro.Text = FormatNumber(0, 2)
        I_PD_Fondi.CNGCDiffCambioCambiati.Text = FormatNumber(0, 2)
        I_PD_Fondi.CNGCCommand1.Enabled = False
        I_PD_Fondi.CNGCDcSpese.Text = ""
        ' The two account ids are looked up again on every reset instead of being zeroed like the
        ' other PD_ values.
        CNGCC_ContoTransfers = F_ContoTransfers()
        PD_ContoAppoggio = F_ContoPrestitiAProgetti()
        PD_ProgRDiv = 0
        PD_SedeComDiv = 0
        PD_SedeAmmDiv = 0
        PD_ContoBanca = 0
        PD_ContoBancaC = 0
        PD_Val = 0
        PD_ValCr = 0
        PD_ContoSpeseC = 0
        N_Badge = ""
        N_Badge = ""
    End Sub
    Public Sub IPR_TrasfHqToHq()
        On Error GoTo IPR_TrasfHqToHq_Err
        Dim CNGCI_rrcdTr As New ADODB.Recordset
        TblInput = "Select * from Transfershq "
        ' A keyset cursor with pessimistic locking allows AddNew, and lets the generated
        ' IdAutonumber be read back after the first Update.
        rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic, -1)
        rrcd1.AddNew()
        rrcd1.Fields("IdSede1").Value = Id_SedeGlobale
        With rrcd1
            ' Runs before any value is copied from the form, so the record gets the values as they
            ' stand after this call.
            IPR_InvertiSegno()
            .Fields("Iddate").Value = I_PD_Fondi.IPR_Iddate.Text
            ' Gross is stored equal to net, with Transfercharges fixed at 0, for this kind of
            ' transfer.
            .Fields("grossTransferred").Value = I_PD_Fondi.IPR_NetTransferred.Text
            .Fields("Transfercharges").Value = 0
            .Fields("NetTransferred").Value = I_PD_Fondi.IPR_NetTransferred.Text
            .Fields("Grossbirr").Value = I_PD_Fondi.IPR_Grossbirr.Text
            ' An empty charges box, booked as no charge by IPR_LGG_HqToHq, leaves Bankcharges null.
            If I_PD_Fondi.IPR_Bankcharges.Text <> "" Then .Fields("Bankcharges").Value = I_PD_Fondi.IPR_Bankcharges.Text
            ' With the box unchecked, the charges are stored negated, so "12,50" becomes -12.5.
            If I_PD_Fondi.IPR_Check3.CheckState = CheckState.Unchecked And I_PD_Fondi.IPR_Bankcharges.Text <> "" Then
                .Fields("Bankcharges").Value = .Fields("Bankcharges").Value * -1
            End If
            .Fields("Received").Value = I_PD_Fondi.IPR_Received.Text
            ' CDbl parses with the current culture, and the rate is kept to 6 decimals, so
            ' 18.1234567 is stored as 18.123457.
            .Fields("ExchangeRate").Value = Math.Round(CDbl(I_PD_Fondi.IPR_ExcRate.Text), 6)

            If IsNt(I_PD_Fondi.IPR_NrTr.Text) = False Then
                .Fields("numerotransazione").Value = I_PD_Fondi.IPR_NrTr.Text
            End If
            .Fields("idprogetto").Value = PD_ProgR
            .Fields("IDContoBanca").Value = PD_ContoBancaC
            .Fields("IDContoSpese").Value = PD_ContoSpeseC
            .Fields("Valuta").Value = PD_Val
            .Fields("ExchangeRateAltraValuta").Value = 1
            .Fields("AmountInCurrency").Value = 0
            .Fields("TransferChargesAV").Value = 0
            .Fields("ValutaCaricata").Value = PD_Val
            .Fields("idsede").Value = PD_SedeCom
            .Fields("idgruppo1").Value = 0
            .Fields("idgruppo2").Value = 0
            .Fields("idgruppo3").Value = 0
            .Fields("IdSedeAmm").Value = PD_SedeAmm
            .Fields("IdProgettoAdmin").Value = 0
            .Fields("idorigine").Value = 0
            .Fields("IdDestinazione").Value = 0
        End With
        rrcd1.Update()
        ' The first Update assigns IdAutonumber. The second then stores an id made from the site
        ' and that number, so site 3 with autonumber 45 gives 30000045.
        rrcd1.Fields("id").Value = rrcd1.Fields("IdSede1").Value * 10000000 + rrcd1.Fields("IdAutonumber").Value
        rrcd1.Update()
        rrcd1.Close()
        Exit Sub
IPR_TrasfHqToHq_Err:
        ' The exception is taken before cleanup, and is thrown again once any pending edit is
        ' cancelled and rrcd1 is closed.
        Dim IPR_Errore As Exception = Err.GetException()
        If rrcd1.State = ADODB.ObjectStateEnum.adStateOpen Then
            If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
            rrcd1.Close()
        End If
        Throw IPR_Errore
    End Sub
End Module
