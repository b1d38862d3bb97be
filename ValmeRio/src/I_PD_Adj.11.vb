' Fills the read-only descriptions on the tab pages of the I_PD_Fondi form, with one routine per
' page. Each routine looks up a description for an id held in module-level variables such as
' PD_ProgR, PD_SedeCom, PD_SedeAmm and PD_Val, using CaricaValoriControlli.CaricaValore. Some
' routines first compute account ids with the F_ functions and store them in shared variables, so
' those assignments must run before the lookups that read them. Every routine ends by showing the
' F_lastPn value in LastNrPn.
Imports System.Data.OleDb
Partial Module I_PD_Adj
    ''' <summary>
    ''' Prepares the project-loan page: the loan account id is computed and stored first, because
    ''' the transfer description two lines below reads it.
    ''' </summary>
    Public Sub ViewFTabPage1()
        ' With On Error Resume Next, a failing call skips to the next statement. A control whose
        ' lookup fails keeps its previous text, and if F_ContoPrestitiAProgetti fails,
        ' PD_ContoPrestitiPr keeps its old value and that value is looked up instead.
        On Error Resume Next
        'CALCOLO IL NUMERO DEL DOCUMENTO DEL CONTO PRESTITI AI PROGETTI
        PD_ContoPrestitiPr = F_ContoPrestitiAProgetti()
        ' Account lookups pass a column expression that joins NomeConto and contoreport with a
        ' space, so the control shows the name and the report code together.
        I_PD_Fondi.IPR_DcTransfer.Text = CaricaValoriControlli.CaricaValore("conti", "NomeConto + ' ' +contoreport", "idconto", PD_ContoPrestitiPr)
        I_PD_Fondi.IPR_DcProgetto.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
        I_PD_Fondi.IPR_DcSede.Text = CaricaValoriControlli.CaricaValore("Elencosedi", "Città", "idSede", PD_SedeCom)
        I_PD_Fondi.IPR_DcSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
        I_PD_Fondi.IPR_DcSpese.Text = CaricaValoriControlli.CaricaValore("conti", "NomeConto + ' ' +contoreport", "idconto", PD_ContoSpeseC)
        I_PD_Fondi.IPR_DCBanca1.Text = CaricaValoriControlli.CaricaValore("conti", "NomeConto + ' ' +contoreport", "idconto", PD_ContoBancaC)
        ' LastNrPn is reloaded each time a page is shown so the number is current. Refresh
        ' repaints the label at once instead of waiting for the next paint.
        I_PD_Fondi.LastNrPn.Text = F_lastPn()
        I_PD_Fondi.LastNrPn.Refresh()
    End Sub
    ''' <summary>
    ''' Unlike the first page, this routine computes no ids, so PD_ContoAppoggio and PD_ContoBanca
    ''' must already be set before it runs.
    ''' </summary>
    Public Sub ViewFTabPage2()
        On Error Resume Next
        I_PD_Fondi.FhqDcTransfer.Text = CaricaValoriControlli.CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", PD_ContoAppoggio)
        I_PD_Fondi.FhqDcProgetto.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
        I_PD_Fondi.FhqDcSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
        I_PD_Fondi.FhqDcSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
        I_PD_Fondi.FhqDCBanca1.Text = CaricaValoriControlli.CaricaValore("conti", "NomeConto + ' ' +contoreport", "idconto", PD_ContoBanca)
        ' The currency description comes from valute, keyed on PD_Val.
        I_PD_Fondi.FhqDcValute.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", PD_Val)
        I_PD_Fondi.LastNrPn.Text = F_lastPn()
        I_PD_Fondi.LastNrPn.Refresh()
    End Sub
    ''' <summary>
    ''' The account controls here show only nomeconto, without the report code.
    ''' </summary>
    Public Sub ViewFTabPage14()
        On Error Resume Next
        I_PD_Fondi.FPDcProgetto.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
        I_PD_Fondi.FPComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
        I_PD_Fondi.FPDCSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
        I_PD_Fondi.FPDCData1.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto", "idconto", PD_ContoCp)
        I_PD_Fondi.FPDcData3.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto", "idconto", PD_ContoD)
        I_PD_Fondi.FPDcValuta.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", PD_Val)
        I_PD_Fondi.FPDCData2.Text = CaricaValoriControlli.CaricaValore("contatti", "NomeSocietà  + ' ' + Badge", "idcontatto", PD_ContattoD)
        ' When a badge is set, the contact text from PD_ContattoD is replaced by a lookup that
        ' matches the Badge column against N_Badge, so the badge takes precedence. Otherwise the
        ' id-based text stays.
        If IsNothing.IsNt(N_Badge) = False Then
            I_PD_Fondi.FPDCData2.Text = CaricaValoriControlli.CaricaLikeValore("contatti", "NomeSocietà  + ' ' + Badge", "Badge", N_Badge)
        End If
        I_PD_Fondi.LastNrPn.Text = F_lastPn()
        I_PD_Fondi.LastNrPn.Refresh()
    End Sub
    Public Sub ViewFTabPage15()
        On Error Resume Next
        'CALCOLO IL NUMERO DEL DOCUMENTO DEL CONTO AVERE INTROITI DA DONOR
        PD_ContoAppoggioD = F_AvereIntroitiDonor()
        PD_ContoD = F_AvereIntroitiDonor()
        ' PD_Cinvio and IDC_ContoTransfers are computed and stored here but not displayed by this
        ' routine, so they serve other code that reads those variables.
        PD_Cinvio = F_ContoInvii()
        IDC_ContoTransfers = F_ContoTransfers()
        I_PD_Fondi.IDCBSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
        I_PD_Fondi.IDCBSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
        I_PD_Fondi.IDContoAvereDonor.Text = CaricaValoriControlli.CaricaValore("conti", "Nomeconto", "idconto", PD_ContoD)
        I_PD_Fondi.IDDataCombo3.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", PD_Val)
        I_PD_Fondi.IDDCBItem2.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoBanca)
        I_PD_Fondi.IDDcProgetto.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
        I_PD_Fondi.IDDataCombo2.Text = CaricaValoriControlli.CaricaValore("contatti", "NomeSocietà  + ' ' + Badge", "idcontatto", PD_ContattoD)
        ' The same badge override as on page 14: a set N_Badge replaces the text found by
        ' PD_ContattoD.
        If IsNothing.IsNt(N_Badge) = False Then
            I_PD_Fondi.IDDataCombo2.Text = CaricaValoriControlli.CaricaLikeValore("contatti", "NomeSocietà  + ' ' + Badge", "Badge", N_Badge)
        End If
        I_PD_Fondi.LastNrPn.Text = F_lastPn()
        I_PD_Fondi.LastNrPn.Refresh()
    End Sub
    ''' <summary>
    ''' The local donor income account goes straight from F_AvereIntroitiLocoDonor into the lookup
    ''' without being stored. The contact is keyed on PD_Contatto rather than PD_ContattoD.
    ''' </summary>
    Public Sub ViewFTabPage16()
        On Error Resume Next
        ' IDLC_ContoTransfers and PD_Cinvio are stored for other code; neither is shown on this
        ' page.
        IDLC_ContoTransfers = F_ContoTransfers()
        PD_Cinvio = F_ContoInvii()
        I_PD_Fondi.IDLCombo7.Text = CaricaValoriControlli.CaricaValore("conti", "Nomeconto", "idconto", F_AvereIntroitiLocoDonor())
        I_PD_Fondi.IDLDCBanca1.Text = CaricaValoriControlli.CaricaValore("conti", "NomeConto + ' ' +contoreport", "idconto", PD_ContoBanca)
        I_PD_Fondi.IDLDcProgetto.Text = CaricaValoriControlli.CaricaValore("Progetti", "titolobreve", "id", PD_ProgR)
        I_PD_Fondi.IDLDCSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
        I_PD_Fondi.IDLDCSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
        I_PD_Fondi.IDLDcValuta.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", PD_Val)
        I_PD_Fondi.IDLDataCombo2.Text = CaricaValoriControlli.CaricaValore("contatti", "NomeSocietà  + ' ' + Badge", "idcontatto", PD_Contatto)
        If IsNothing.IsNt(N_Badge) = False Then
            I_PD_Fondi.IDLDataCombo2.Text = CaricaValoriControlli.CaricaLikeValore("contatti", "NomeSocietà  + ' ' + Badge", "Badge", N_Badge)
        End If
        I_PD_Fondi.LastNrPn.Text = F_lastPn()
        I_PD_Fondi.LastNrPn.Refresh()
    End Sub
    ''' <summary>
    ''' This routine only performs lookups, so PD_ContoCp, PD_ContoSpese and PD_Conto must already
    ''' hold valid ids.
    ''' </summary>
    Public Sub ViewFTabPage17()
        On Error Resume Next
        I_PD_Fondi.ACVDcProgetto.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
        I_PD_Fondi.ACVComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
        I_PD_Fondi.ACVComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
        I_PD_Fondi.ACVDcBanca2.Text = CaricaValoriControlli.CaricaValore("conti", "NomeConto + ' ' +contoreport", "idconto", PD_ContoCp)
        I_PD_Fondi.ACVDcSpese.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", PD_ContoSpese)
        I_PD_Fondi.AVCDCBanca1.Text = CaricaValoriControlli.CaricaValore("conti", "NomeConto + ' ' +contoreport", "idconto", PD_Conto)
        I_PD_Fondi.LastNrPn.Text = F_lastPn()
        I_PD_Fondi.LastNrPn.Refresh()
    End Sub
    Public Sub ViewFTabPage18()
        On Error Resume Next
        ' TRC_ContoTransfers is stored first because the next line looks it up for TRCombo4.
        TRC_ContoTransfers = F_ContoTransfers()
        I_PD_Fondi.TRCombo4.Text = CaricaValoriControlli.CaricaValore("Conti", "nomeconto", "idconto", TRC_ContoTransfers)
        I_PD_Fondi.TRDCBanca1.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoBanca)
        I_PD_Fondi.TRDcProgetto.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
        I_PD_Fondi.TRDCSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
        ' The expense account is shown with the report code before the name, the reverse of the
        ' other account controls.
        I_PD_Fondi.TRDcSpese.Text = CaricaValoriControlli.CaricaValore("conti", "ContoReport + ' ' + nomeconto", "idconto", PD_ContoSpese)
        I_PD_Fondi.TRDCValute.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", PD_Val)
        I_PD_Fondi.TRComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
        ' The id lookup shows only the company name. The badge override below shows the name
        ' followed by the badge.
        I_PD_Fondi.TRDcContatto.Text = CaricaValoriControlli.CaricaValore("contatti", "nomesocietà", "idcontatto", PD_Contatto)
        If IsNothing.IsNt(N_Badge) = False Then
            I_PD_Fondi.TRDcContatto.Text = CaricaValoriControlli.CaricaLikeValore("contatti", "NomeSocietà  + ' ' + Badge", "Badge", N_Badge)
        End If
        I_PD_Fondi.LastNrPn.Text = F_lastPn()
        I_PD_Fondi.LastNrPn.Refresh()
    End Sub
End Module
