' Resets the I_PD form and the shared state behind it, ready for a new entry. SvuotaValori clears
' or defaults the controls of every form section: lookup and combo texts become empty, amounts
' become "0,00", rates become "0,0000", and a few combos get a fixed or looked-up default. Partway
' through, it calls BPLPrepara_inserimento to set the enabled and colour state of the BPL section.
' I_PDFAzzera is separate: it zeroes the module-level ids, amounts and badge strings, reloads two
' account ids from lookup functions, and stamps today's date into the date fields of I_PD_Fondi.
Partial Module I_PD_Adj
    Public Sub SvuotaValori()
        ' With On Error Resume Next, a failing assignment (for example the CaricaValore lookup) is
        ' skipped and the reset carries on, so one bad control does not leave the rest of the form
        ' uncleared.
        On Error Resume Next
        ' Holds the value returned by F_AnticipiEspatriati so it can be passed as the key to the
        ' lookup that fills AECombo3.
        Dim Appoggio As Double

        I_PD.ACVComboSede.Text = ""
        I_PD.ACVComboSedeAmm.Text = ""
        I_PD.ACVDcBanca2.Text = ""
        I_PD.ACVDcContatto.Text = ""
        I_PD.ACVDcSpese.Text = ""
        I_PD.ACVDcProgetto.Text = ""
        I_PD.ACVComboSede.Text = ""
        I_PD.ACVComboSedeAmm.Text = ""
        I_PD.ACVDcValuta.Text = ""
        I_PD.AVCDCBanca1.Text = ""
        Appoggio = F_AnticipiEspatriati()
        ' AECombo3 is not left blank: it gets the text CaricaValore returns for the "conti" names
        ' together with the value from F_AnticipiEspatriati, so this section opens with a default
        ' account.
        I_PD.AECombo3.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto", "idconto", Appoggio)
        I_PD.AEDataCombo3.Text = ""
        I_PD.AEDcContatti.Text = ""
        I_PD.AEDCBItem.Text = ""
        I_PD.AEDcProgettoL.Text = ""
        I_PD.AEDCSede.Text = ""
        I_PD.AEDCSedeAmm.Text = ""
        I_PD.BP_NrTr.Text = ""
        ' Money fields are reset to the text "0,00", with a comma as the decimal separator. The
        ' INPS and INAIL fields below and BPNettoBusta get "0" instead.
        I_PD.BPAccontiInB.Text = "0,00"
        I_PD.BPAltreTratt.Text = "0,00"
        I_PD.BPAltriFondiDatore.Text = "0,00"
        I_PD.BPAltriFondiDipendente.Text = "0,00"
        I_PD.BPArrAttuale.Text = "0,00"
        I_PD.BPArrPrecedente.Text = "0,00"
        ' BPCombo1 and BPCombo4 get fixed defaults ("Debito" and "Euro") rather than an empty
        ' text. RACombo1 is handled the same way further down.
        I_PD.BPCombo1.Text = "Debito"
        I_PD.BPCombo4.Text = "Euro"
        I_PD.BPComboSede.Text = ""
        I_PD.BPComboSedeAmm.Text = ""
        I_PD.BPDCBItem.Text = ""
        I_PD.BPDcContatto.Text = ""
        I_PD.BPDCIrpef0.Text = ""
        I_PD.BPDCIrpef1.Text = ""
        I_PD.BPDCIrpef2.Text = ""
        I_PD.BPDCIrpef3.Text = ""
        I_PD.BPDCIrpef4.Text = ""
        I_PD.BPDCIrpef5.Text = ""
        I_PD.BPDCIrpef6.Text = ""
        I_PD.BPDCIrpef7.Text = ""
        I_PD.BPDcProgetto.Text = ""
        I_PD.BPEmolumentolordo.Text = "0,00"
        I_PD.BPEmolumentoNetto.Text = "0,00"
        I_PD.BPImpIrpef0.Text = "0,00"
        I_PD.BPImpIrpef1.Text = "0,00"
        I_PD.BPImpIrpef2.Text = "0,00"
        I_PD.BPImpIrpef3.Text = "0,00"
        I_PD.BPImpIrpef4.Text = "0,00"
        I_PD.BPImpIrpef5.Text = "0,00"
        I_PD.BPImpIrpef6.Text = "0,00"
        I_PD.BPImpIrpef7.Text = "0,00"
        I_PD.BPImponibileInail.Text = "0,00"
        I_PD.BPInailDatore.Text = "0"
        I_PD.BPInailDipendente.Text = "0"
        I_PD.BPInailTotale.Text = "0"
        I_PD.BPInpsDatore.Text = "0"
        I_PD.BPInpsDipendente.Text = "0"
        I_PD.BPInpsTotale.Text = "0"
        I_PD.BPIrpefNetta.Text = "0,00"
        I_PD.BPLAcconti.Text = "0,00"
        I_PD.BPLAdvance.Text = "0,00"
        I_PD.BPLDcBanca.Text = ""
        I_PD.BPLDCBItem.Text = ""
        I_PD.BPLDcContatti.Text = ""
        I_PD.BPLDCProgetto.Text = ""
        I_PD.BPLDCSede.Text = ""
        I_PD.BPLDCSedeAmm.Text = ""
        I_PD.BPLDcValuta.Text = ""
        I_PD.BPLEmolumentoLordo.Text = "0,00"
        I_PD.BPLEmolumentoNetto.Text = "0,00"
        I_PD.BPLEurodepositi.Text = "0,00"
        I_PD.BPLIrpefLorda.Text = "0,00"
        I_PD.BPLLoan.Text = "0,00"
        I_PD.BPLN_Advance.Text = ""
        I_PD.BPLN_Pagamento.Text = ""
        I_PD.BPLNumeroTransazione.Text = ""
        I_PD.BPLOneri0.Text = "0,00"
        I_PD.BPLOneri1.Text = "0,00"
        I_PD.BPLOneri2.Text = "0,00"
        I_PD.BPLOneri3.Text = "0,00"
        I_PD.BPLOneri4.Text = "0,00"
        I_PD.BPLOneriOng0.Text = "0,00"
        I_PD.BPLOneriOng1.Text = "0,00"
        I_PD.BPLOneriOng2.Text = "0,00"
        I_PD.BPLOneriOng3.Text = "0,00"
        I_PD.BPLOneriOng4.Text = "0,00"
        ' Runs after the BPLOneri fields have been set to "0,00", so its enabled and colour
        ' settings are applied on top of the cleared values. The BPL fields assigned after this
        ' call (BPLRef_Nr, BPLS_budget) are still set by code even though BPLRef_Nr has just been
        ' disabled.
        BPLPrepara_inserimento()
        I_PD.BPLRef_Nr.Text = ""
        I_PD.BPLS_budget.Text = "0,00"
        I_PD.BPLSaldo1.Text = "0,00"
        I_PD.BPNettoBusta.Text = "0"
        I_PD.BPNrPr.Text = ""
        I_PD.BPTotaleAltriFondi.Text = "0,00"
        I_PD.ComboSedeAmmIDP.Text = ""
        I_PD.ComboSedeIDP.Text = ""
        I_PD.DcBitem1IDP.Text = ""
        I_PD.DCBItem2IDP.Text = ""
        I_PD.DcProgettoIDP.Text = ""
        I_PD.GCDC_Valuta.Text = ""
        I_PD.GCDcContatto2.Text = ""
        I_PD.DCCPartner.Text = ""
        If IsNt(PD_BadgeD) = False Then
        End If
        I_PD.GCDcContatto4.Text = ""
        I_PD.GCDcCredito.Text = ""
        I_PD.GCDcCTransitorio.Text = ""
        I_PD.GCDCDebito.Text = ""
        I_PD.GCDcProgetto.Text = ""
        I_PD.GCDcProgetto1.Text = ""
        I_PD.GCDcSede.Text = ""
        I_PD.GCDcSede1.Text = ""
        I_PD.GCDcSedeAmm.Text = ""
        I_PD.GCDcSedeAmm1.Text = ""
        I_PD.ICPDCBItem.Text = ""
        I_PD.ICPDcContatto.Text = ""
        I_PD.ICPDValuta.Text = ""
        I_PD.IDPDcContatto.Text = ""
        I_PD.IDPDcValute.Text = ""
        I_PD.INC_DCBItem_0.Text = ""
        I_PD.INC_DCBItem_1.Text = ""
        I_PD.INC_DcProgetto.Text = ""
        I_PD.INC_DcSede.Text = ""
        I_PD.INC_DcSedeAmm.Text = ""
        I_PD.Inc_DCValuta.Text = ""
        I_PD.RACombo1.Text = "Debito"
        I_PD.RADcBItem.Text = ""
        I_PD.RADcContatti.Text = ""
        I_PD.RADcProgetto.Text = ""
        I_PD.RADcRitenuta.Text = ""
        I_PD.RADcSede.Text = ""
        I_PD.RADcSedeAmm.Text = ""
        I_PD.RADcValute.Text = ""
        I_PD.RADcBanca.Text = ""
        I_PD.RALDCBItem.Text = ""
        I_PD.RALDCBItem1.Text = ""
        I_PD.RALDCBItem2.Text = ""
        I_PD.RALDcContatto.Text = ""
        I_PD.RALDcProgetto.Text = ""
        I_PD.RALDcSede.Text = ""
        I_PD.RALDcSedeAmm.Text = ""
        I_PD.RALDcValuta.Text = ""
        I_PD.SAComboSedeAmm.Text = ""
        ' Assigning the Date from Today to a Text property converts it to a string with the
        ' current culture's format, so the report date defaults to today rather than to empty.
        I_PD.SAData_report.Text = Today
        I_PD.SADCBItem.Text = ""
        I_PD.SADcComp.Text = ""
        I_PD.SADCCreditore.Text = ""
        I_PD.SADcProgetto.Text = ""
        I_PD.SADcProgetto.Text = ""
        I_PD.ScdDCBItem.Text = ""
        I_PD.ScdDcContatto2.Text = ""
        ' ScdDcValute is the one control here whose enabled state and white background are also
        ' restored, so it is editable after the reset whatever state it was in before.
        I_PD.ScdDcValute.BackColor = Color.FromArgb(255, 255, 255)
        I_PD.ScdDcValute.Enabled = True
        I_PD.ScdDcValute.Text = ""
        I_PD.SIDCBItem.Text = ""
        I_PD.SIDcContatto.Text = ""
        I_PD.SIDcProgetto.Text = ""
        I_PD.SIDcSede.Text = ""
        I_PD.SIDcSedeAmm.Text = ""
        I_PD.TRAmountInCurr.Text = "0,00"
        I_PD.TRComboSede.Text = ""
        I_PD.TRDCBanca1.Text = ""
        I_PD.TRDcContatto.Text = ""
        I_PD.TRDcProgetto.Text = ""
        I_PD.TRDCSedeAmm.Text = ""
        I_PD.TRDcSpese.Text = ""
        I_PD.TRDCValute.Text = ""
        ' Exchange-rate fields use four decimal places ("0,0000"), unlike the two used for
        ' amounts. The TRP section below follows the same pattern.
        I_PD.TRExcRate.Text = "0,0000"
        I_PD.TRGrossTransferred.Text = "0,00"
        I_PD.TRIddate.Text = ""
        I_PD.TRNetTransferred.Text = "0,00"
        I_PD.TRNumReg.Text = ""
        I_PD.TRPAmountInCurr.Text = "0,00"
        I_PD.TRPComboSede.Text = ""
        I_PD.TRPDCBanca1.Text = ""
        I_PD.TRPDcContatto.Text = ""
        I_PD.TRPDcProgetto.Text = ""
        I_PD.TRPDCSedeAmm.Text = ""
        I_PD.TRPDcSpese.Text = ""
        I_PD.TRPDCValute.Text = ""
        I_PD.TRPExcRate.Text = "0,0000"
        I_PD.TRPGrossTransferred.Text = "0,00"
        I_PD.TRPIddate.Text = ""
        I_PD.TRPNetTransferred.Text = "0,00"
        I_PD.TRPNumReg.Text = ""
        I_PD.TRPTransfercharges.Text = "0,00"
        I_PD.TRPTransfersChargeVal.Text = "0,00"
        I_PD.TRPDcContatto.Text = ""
        I_PD.BP24DcProgetto.Text = ""
        I_PD.BP24DcValuta.Text = ""
        I_PD.BP24DCBItem.Text = ""
        I_PD.BP24Field.Text = ""
        I_PD.BP24ComboSede.Text = ""
        I_PD.BP24Dipendente.Text = ""
        I_PD.BP24DCBItem.Text = ""
    End Sub


    ''' <summary>
    ''' Puts the BPL section into its entry state. Description, item, deposit and reference fields
    ''' are disabled, and the project lookup gets a white background. The five paired charge fields
    ''' (indexes 0 to 4) are zeroed only when the shared flag BPLC_Personalizza is True.
    ''' </summary>
    Public Sub BPLPrepara_inserimento()
        I_PD.BPLDCBItem.Enabled = False
        I_PD.BPLCampoDes.Enabled = False
        I_PD.BPLEurodepositi.Enabled = False
        I_PD.BPLRef_Nr.Enabled = False
        I_PD.BPLDCProgetto.BackColor = Color.FromArgb(255, 255, 255)
        ' When BPLC_Personalizza is False, the charge fields keep whatever text they hold. Called
        ' from SvuotaValori, they have already been set to "0,00" just before, so the result is
        ' the same either way.
        If BPLC_Personalizza = True Then
            I_PD.BPLOneri0.Text = "0,00"
            I_PD.BPLOneriOng0.Text = "0,00"
            I_PD.BPLOneri1.Text = "0,00"
            I_PD.BPLOneriOng1.Text = "0,00"
            I_PD.BPLOneri2.Text = "0,00"
            I_PD.BPLOneriOng2.Text = "0,00"
            I_PD.BPLOneri3.Text = "0,00"
            I_PD.BPLOneriOng3.Text = "0,00"
            I_PD.BPLOneri4.Text = "0,00"
            I_PD.BPLOneriOng4.Text = "0,00"
        End If
    End Sub

    ''' <summary>
    ''' Clears the module-level state used by the posting code. Numeric ids, rates and partial
    ''' amounts go to 0 and badge and description strings go to "". The transfer and compensation
    ''' account ids are reloaded. This does not touch the I_PD controls, so it is called
    ''' independently of SvuotaValori.
    ''' </summary>
    Public Sub I_PDFAzzera()
        Id_Transferhq = 0
        N_transizione = 0
        PD_Contatto = 0
        PD_ContattoD = 0
        PD_ContoBanca = 0
        PD_ContoBancaC = 0
        PD_ContoAppoggio = 0
        PD_ContoCp = 0
        PD_ContoD = 0
        PD_ContoDiffC = 0
        PD_ContoSpese = 0
        PD_ContoSpeseC = 0
        PD_ProgRDiv = 0
        PD_SedeComDiv = 0
        PD_Val = 0
        PD_ValCr = 0
        PD_xRateC = 0
        Sede_Passaggio = 0
        TCOM_VBank = 0
        TCOMC_ContoTransfers = 0
        TCOMC_ContoTransfers_C = 0
        TCOMC_contoTransitorio = 0
        TCOMC_Received = 0
        TCOMC_Transferred = 0
        TCOMEuro_Cambiato = 0
        TCOMImporto_cambiato = 0
        TCOMParziale = 0
        TCOMParziale_cambiato = 0
        TCOMParziale_EuroCambiato = 0
        TCOMRapporto = 0
        ' TCOMC_ContoTransfers was zeroed above and is overwritten here, so after this method it
        ' holds whatever F_ContoTransfers returns, not 0. CNGCC_ContoTransfers is loaded from the
        ' same function below.
        TCOMC_ContoTransfers = F_ContoTransfers()
        PD_ContoCompensazioni = F_ContoCompensazioni()
        N_Badge = ""
        PD_BadgeC = ""
        PD_BadgeD = ""
        PD_Descrizione = ""
        CNGCC_ContoTransfers = F_ContoTransfers()
        ' Date fields on I_PD_Fondi, not on I_PD, are set to today's date converted to text. Some
        ' fields are assigned twice with the same value.
        I_PD_Fondi.ACVIddate.Text = Today
        I_PD_Fondi.CNGCIddate.Text = Today
        I_PD_Fondi.FRLIddate.Text = Today
        I_PD_Fondi.IDIddate.Text = Today
        I_PD_Fondi.ACVIddate.Text = Today
        I_PD_Fondi.FPData.Text = Today
        I_PD_Fondi.IDIddate.Text = Today
        I_PD_Fondi.TCOMIddate.Text = Today
        I_PD_Fondi.TCOMIddate.Text = Today
        I_PD_Fondi.THqHqIdDataBil.Text = Today
        I_PD_Fondi.THqHqIdDataBil.Text = Today
        I_PD_Fondi.TLHQIdDataBil.Text = Today
        I_PD_Fondi.TONGIddate.Text = Today
        I_PD_Fondi.TRIddate.Text = Today
        ' Copies the text just written into THqHqIdDataBil, so both fields show the same date.
        ' This has to come after THqHqIdDataBil is set, or it would copy that field's previous
        ' date.
        I_PD_Fondi.THqHqIdDate.Text = I_PD_Fondi.THqHqIdDataBil.Text
    End Sub
End Module
