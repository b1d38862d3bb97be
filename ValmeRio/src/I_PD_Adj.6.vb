' Resets the fund-posting form I_PD_Fondi and fills the summary tab of I_PD from the posting state
' held in module variables. The reset first blanks or zeroes the text of many controls. It then
' picks account ids from the F_ account functions, storing some of them in shared variables such
' as PD_ContoD and TRC_ContoTransfers, and shows their names through CaricaValore lookups.
' ViewTabPage1 turns the stored ids into descriptions the same way and ends by showing the posting
' counter read by F_lastPn. F_lastPn and ViewTabPage1 run under On Error Resume Next, so a failing
' lookup skips that step and the procedure carries on.
Partial Module I_PD_Adj

    ''' <summary>
    ''' Clears every section of the form before a new entry. Text fields get "", amount fields get
    ''' "0,00" and the exchange rate gets "0,0000", all with a comma as decimal separator. Some
    ''' controls are set more than once, and only the last assignment counts. The default accounts
    ''' are loaded only after the clearing, so they are not wiped.
    ''' </summary>
    Public Sub I_Pd_FSvuotaValori()

        I_PD_Fondi.FhqDcProgetto.Text = ""
        I_PD_Fondi.FhqDCBanca1.Text = ""
        I_PD_Fondi.FhqDcTransfer.Text = ""
        I_PD_Fondi.FhqDcSede.Text = ""
        I_PD_Fondi.FhqDcValute.Text = ""
        I_PD_Fondi.FhqDcSedeAmm.Text = ""
        I_PD_Fondi.FPDCData1.Text = ""
        I_PD_Fondi.FPDCData2.Text = ""
        I_PD_Fondi.FPDcData3.Text = ""
        I_PD_Fondi.FRLDcSede.Text = ""
        I_PD_Fondi.ACVDcSpese.Text = ""
        I_PD_Fondi.CNGCDcSede.Text = ""
        I_PD_Fondi.FPDcValuta.Text = ""
        I_PD_Fondi.FRLDcSpese.Text = ""
        I_PD_Fondi.IPR_DcSede.Text = ""
        I_PD_Fondi.IDNumTr.Text = ""
        I_PD_Fondi.TCOMDcSede.Text = ""
        I_PD_Fondi.TCOMDcSede.Text = ""
        I_PD_Fondi.TLHQDcSede.Text = ""
        I_PD_Fondi.ACVDcBanca2.Text = ""
        I_PD_Fondi.ACVDcValuta.Text = ""
        I_PD_Fondi.AVCDCBanca1.Text = ""
        I_PD_Fondi.CNGCDcSede1.Text = ""
        I_PD_Fondi.FPComboSede.Text = ""
        I_PD_Fondi.FPDCSedeAmm.Text = ""
        I_PD_Fondi.FRLCSedeAmm.Text = ""
        I_PD_Fondi.FRLDCBanca1.Text = ""
        I_PD_Fondi.FRLDcValute.Text = ""
        I_PD_Fondi.IPR_DcSpese.Text = ""
        ' The Integer 0 is converted implicitly to the text "0", so this counter field starts at
        ' zero rather than blank.
        I_PD_Fondi.FRLNumTr.Text = 0
        I_PD_Fondi.IDCBSede.Text = ""
        I_PD_Fondi.TLHQNrTr.Text = ""
        ' This replaces the blank set just before, so the field ends up showing "0".
        I_PD_Fondi.TLHQNrTr.Text = 0
        I_PD_Fondi.TRNumReg.Text = ""
        I_PD_Fondi.TCOMDcSede1.Text = ""
        I_PD_Fondi.THqHqDcSede.Text = ""
        I_PD_Fondi.TLHQDcSpese.Text = ""
        I_PD_Fondi.ACVComboSede.Text = ""
        I_PD_Fondi.CNGCDCBanca1.Text = ""
        I_PD_Fondi.CNGCDcBanca2.Text = ""
        I_PD_Fondi.FPDcProgetto.Text = ""
        I_PD_Fondi.FRLDcDCambio.Text = ""
        I_PD_Fondi.IPR_DCBanca1.Text = ""
        I_PD_Fondi.IPR_DcValute.Text = ""
        I_PD_Fondi.FRLDcSede.Text = ""
        I_PD_Fondi.IDLCombo7.Text = ""
        I_PD_Fondi.IDLDCSede.Text = ""
        I_PD_Fondi.TRDcSpese.Text = ""
        I_PD_Fondi.TRDcSpese.Text = ""
        ' The exchange-rate default keeps four decimals, for example "0,0000", while the money
        ' fields use two.
        I_PD_Fondi.TRExcRate.Text = "0,0000"
        I_PD_Fondi.TLHQDCBanca1.Text = ""
        I_PD_Fondi.TLHQDcValute.Text = ""
        I_PD_Fondi.ACVDcContatto.Text = ""
        I_PD_Fondi.ACVDcProgetto.Text = ""
        I_PD_Fondi.CNGCDcDCambio.Text = ""
        I_PD_Fondi.CNGCDcSedeAmm.Text = ""
        I_PD_Fondi.FPDescription.Text = ""
        I_PD_Fondi.FRLDcProgetto.Text = ""
        I_PD_Fondi.IPR_DcSedeAmm.Text = ""
        I_PD_Fondi.IDDCBItem2.Text = ""
        I_PD_Fondi.TLHQDcSede.Text = ""
        I_PD_Fondi.TRDCBanca1.Text = ""
        I_PD_Fondi.TRDCBanca1.Text = ""
        I_PD_Fondi.TRDCValute.Text = ""
        I_PD_Fondi.TCOMDcDCambio.Text = ""
        I_PD_Fondi.TCOMDcSedeAmm.Text = ""
        I_PD_Fondi.TCOMDcValute1.Text = ""
        I_PD_Fondi.TCOMDcValute2.Text = ""
        I_PD_Fondi.THqHqDcValute.Text = ""
        I_PD_Fondi.TLHQDcSedeAmm.Text = ""
        I_PD_Fondi.TONGComboSede.Text = ""
        I_PD_Fondi.TONGDcDCambio.Text = ""
        I_PD_Fondi.TONGDcValute1.Text = ""
        I_PD_Fondi.TONGDcValute2.Text = ""
        I_PD_Fondi.CNGCDcProgetto.Text = ""
        I_PD_Fondi.CNGCDcSedeAmm1.Text = ""
        I_PD_Fondi.IPR_DcProgetto.Text = ""
        I_PD_Fondi.IDCBSedeAmm.Text = ""
        I_PD_Fondi.IDGrossBirr.Text = "0,00"
        I_PD_Fondi.IDLDCBanca1.Text = ""
        I_PD_Fondi.IDLDcValuta.Text = ""
        I_PD_Fondi.THqHqDcSede.Text = ""
        I_PD_Fondi.TLHQDcSede.Text = ""
        I_PD_Fondi.TRComboSede.Text = ""
        I_PD_Fondi.TRDCSedeAmm.Text = ""
        I_PD_Fondi.TCOMDcProgetto.Text = ""
        I_PD_Fondi.TCOMDcSedeAmm1.Text = ""
        I_PD_Fondi.THqHqDcSedeAmm.Text = ""
        I_PD_Fondi.TLHQDcProgetto.Text = ""
        I_PD_Fondi.TONGComboSede1.Text = ""
        I_PD_Fondi.TONGDcProgetto.Text = ""
        I_PD_Fondi.ACVComboSedeAmm.Text = ""
        I_PD_Fondi.CNGCDcValute1.Text = ""
        I_PD_Fondi.CNGCDcValute2.Text = ""
        I_PD_Fondi.CNGCDcProgetto1.Text = ""
        I_PD_Fondi.IDDataCombo2.Text = ""
        I_PD_Fondi.IDDataCombo3.Text = ""
        I_PD_Fondi.IDDcProgetto.Text = ""
        I_PD_Fondi.IDLDCSedeAmm.Text = ""
        I_PD_Fondi.TRDcContatto.Text = ""
        I_PD_Fondi.TRDcProgetto.Text = ""
        I_PD_Fondi.TCOMDcProgetto1.Text = ""
        I_PD_Fondi.THqHqDcProgetto.Text = ""
        I_PD_Fondi.IDLDataCombo2.Text = ""
        I_PD_Fondi.IDLDcProgetto.Text = ""
        I_PD_Fondi.TLHQDcSedeAmm.Text = ""
        I_PD_Fondi.TONGComboSede.Text = ""
        I_PD_Fondi.TONGComboSede.Text = ""
        I_PD_Fondi.TONGComboSedeAmm.Text = ""
        I_PD_Fondi.TLHQDcSedeAmm.Text = ""
        I_PD_Fondi.TONGComboSede1.Text = ""
        I_PD_Fondi.TRAmountInCurr.Text = "0,00"
        I_PD_Fondi.TONGComboSedeAmm1.Text = ""
        I_PD_Fondi.IdNetTransferred.Text = "0,00"
        I_PD_Fondi.TONGComboSedeAmm.Text = ""
        I_PD_Fondi.TRNetTransferred.Text = "0,00"
        I_PD_Fondi.IDContoAvereDonor.Text = ""
        I_PD_Fondi.TONGComboSedeAmm1.Text = ""
        I_PD_Fondi.TRTransfercharges.Text = "0,00"
        I_PD_Fondi.TRTransfercharges.Text = "0,00"
        I_PD_Fondi.TRGrossTransferred.Text = "0,00"
        I_PD_Fondi.TRTransfersChargeVal.Text = "0,00"
        I_PD_Fondi.ACVComboSede.Text = ""
        I_PD_Fondi.ACVComboSedeAmm.Text = ""
        I_PD_Fondi.ACVDcBanca2.Text = ""
        I_PD_Fondi.ACVDcContatto.Text = ""
        I_PD_Fondi.ACVDcSpese.Text = ""
        I_PD_Fondi.ACVDcProgetto.Text = ""
        I_PD_Fondi.ACVComboSede.Text = ""
        I_PD_Fondi.ACVComboSedeAmm.Text = ""
        I_PD_Fondi.ACVDcValuta.Text = ""
        I_PD_Fondi.AVCDCBanca1.Text = ""
        ' F_AvereIntroitiDonor is called once for each variable, so the holding account and the
        ' current donor account start with the same id.
        PD_ContoAppoggioD = F_AvereIntroitiDonor()
        PD_ContoD = F_AvereIntroitiDonor()
        ' The CaricaValore calls take a table, a display column or expression, a key column and a
        ' key value. Here they turn the donor account id into its account name.
        I_PD_Fondi.IDContoAvereDonor.Text = CaricaValore("conti", "Nomeconto", "idconto", PD_ContoD)
        I_PD_Fondi.IDLCombo7.Text = CaricaValore("conti", "Nomeconto", "idconto", F_AvereIntroitiLocoDonor())
        ' The currency picks the transfer account. When PD_Val is 1001, TRC_ContoTransfers comes
        ' from F_ContoInvii, and any other currency uses F_ContoTransfers. Both branches then show
        ' the chosen account in TRCombo4.
        If PD_Val = 1001 Then
            TRC_ContoTransfers = F_ContoInvii
            I_PD_Fondi.TRCombo4.Text = CaricaValore("Conti", "nomeconto", "idconto", TRC_ContoTransfers)
        Else
            TRC_ContoTransfers = F_ContoTransfers
            I_PD_Fondi.TRCombo4.Text = CaricaValore("Conti", "nomeconto", "idconto", TRC_ContoTransfers)
        End If
        ' The TCOM section always uses F_ContoTransfers, whatever the currency, and takes its
        ' transit account from F_ContoCompensazioni.
        TCOMC_ContoTransfers = F_ContoTransfers
        TCOMC_contoTransitorio = F_ContoCompensazioni
        I_PD_Fondi.TCOMCombo7.Text = CaricaValore("conti", "Nomeconto", "idconto", TCOMC_contoTransitorio)
        ' The display expression joins the account name and its report code with a space, so the
        ' combo shows both, for example "name code".
        I_PD_Fondi.TCOMCombo4.Text = CaricaValore("Conti", "NomeConto + ' ' +  contoreport", "idconto", TCOMC_ContoTransfers)
        I_PD_Fondi.THqHqDcTransfer.Text = CaricaValore("Conti", "NomeConto + ' ' +  contoreport", "idconto", F_ContoTransfersDaLoco())
        I_PD_Fondi.TLHQDcTransfer.Text = CaricaValore("Conti", "NomeConto + ' ' +  contoreport", "idconto", F_ContoInviiTraloco())
        I_PD_Fondi.VDCValute.Text = ""
        I_PD_Fondi.VDcSede.Text = ""
        I_PD_Fondi.VDcSedeAmm.Text = ""
        I_PD_Fondi.VDcProgetto.Text = ""

    End Sub

    ''' <summary>
    ''' Reads the contatore column of the row with id 1 in contatorepd. If that row does not exist,
    ''' the function keeps the Integer default of 0. The recordset is opened with a keyset cursor
    ''' and pessimistic lock, but the value is only read here.
    ''' </summary>
    Public Function F_lastPn() As Integer
        On Error Resume Next
        Dim RsContatore As New ADODB.Recordset
        With RsContatore
            .Open("Select * from contatorepd where id = 1", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If Not .EOF Then F_lastPn = CInt(.Fields("contatore").Value)
            .Close()
        End With
        ' Drops the reference once the recordset has been closed inside the With block.
        RsContatore = Nothing
    End Function

    ''' <summary>
    ''' Fills the summary tab from the current posting variables: project, operating and
    ''' administrative offices, counterpart account and contact, currency, main account and contact.
    ''' Each id is shown as its description through CaricaValore.
    ''' </summary>
    Public Sub ViewTabPage1()
        On Error Resume Next

        I_PD.SIDcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
        I_PD.SIDcSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
        I_PD.SIDcSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
        I_PD.SIDCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoCp)
        I_PD.SIDcContatto.Text = CaricaValore("contatti", "NomeSocietà  + ' ' + Badge", "IdContatto", PD_ContattoCp)
        I_PD.ICPDValuta.Text = CaricaValore("Valute", "Descrizione", "Id", PD_Val)
        I_PD.ICPDCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Conto)
        I_PD.ICPDcContatto.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", PD_Contatto)
        ' When IsNt rejects the badge value, the contact text is replaced by a CaricaLikeValore
        ' match on the Badge column. This must run after the id lookup above, which it overrides.
        If Not IsNt(P_BadgeOri) Then I_PD.SIDcContatto.Text = CaricaLikeValore("contatti", "NomeSocietà  + ' ' + Badge", "Badge", P_BadgeOri)
        ' Does the same for the main contact, using N_Badge in place of the contact id.
        If Not IsNt(N_Badge) Then I_PD.ICPDcContatto.Text = CaricaLikeValore("contatti", "NomeSocietà  + ' ' + Badge", "Badge", N_Badge)
        ' The Integer counter is converted to text, and Refresh repaints the label at once rather
        ' than on the next paint cycle.
        I_PD.LastNrPn.Text = F_lastPn()
        I_PD.LastNrPn.Refresh()

    End Sub


End Module
