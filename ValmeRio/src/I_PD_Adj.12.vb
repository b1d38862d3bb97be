' Fills the labels and combo texts of the I_PD_Fondi form for four tab pages. It turns ids held in
' shared variables (project, offices, bank, expense and exchange-difference accounts, currencies,
' contact) into display text through CaricaValore. Each call passes a table, a column expression,
' the key column and the id. Each page routine runs under On Error Resume Next, so a failing
' lookup leaves that control's text as it was and the remaining lines still run. Every routine
' ends by showing F_lastPn() in LastNrPn. ViewFTabPage20 reads PD_ProgRDiv and ViewFTabPage21
' overwrites it, so the order in which pages are shown changes which account page 20 displays.
Partial Module I_PD_Adj
#Region "View"
    Public Sub ViewFTabPage19()
        'Girato
        On Error Resume Next
        ' The transfers account id is kept in FRLC_ContoTransfers, outside this routine, so other
        ' code can read the value this page showed.
        FRLC_ContoTransfers = F_ContoTransfers()
        I_PD_Fondi.FRLCombo7.Text = CaricaValore("Conti", "contoreport + ' ' + nomeconto", "idconto", F_ContoTransfers)
        'Sede da cui escono i fondi del Progetto
        I_PD_Fondi.FRLCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
        I_PD_Fondi.FRLDCBanca1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoBanca)
        I_PD_Fondi.FRLDcDCambio.Text = CaricaValore("conti", "nomeconto", "idconto", PD_ContoDiffC)
        I_PD_Fondi.FRLDcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
        I_PD_Fondi.FRLDcSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
        I_PD_Fondi.FRLDcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", PD_ContoSpese)
        I_PD_Fondi.FRLDcValute.Text = CaricaValore("valute", "descrizione", "id", PD_Val)
        I_PD_Fondi.FRLDCDestin.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", PD_Contatto)
        ' When N_Badge gives False from IsNt, the destination text from the PD_Contatto lookup is
        ' replaced by a CaricaLikeValore match on the Badge column, shown as company name plus
        ' badge.
        If IsNt(N_Badge) = False Then
            I_PD_Fondi.FRLDCDestin.Text = CaricaLikeValore("contatti", "NomeSocietà  + ' ' + Badge", "Badge", N_Badge)
        End If
        I_PD_Fondi.LastNrPn.Text = F_lastPn()
        ' Refresh repaints LastNrPn at once rather than waiting for the next paint cycle.
        I_PD_Fondi.LastNrPn.Refresh()
    End Sub
    Public Sub ViewFTabPage20()
        'CON Fondi
        On Error Resume Next
        CNGCC_ContoTransfers = F_ContoTransfers()
        ' PD_ContoAppoggio is set on every call, even when the Else branch below shows the
        ' transfers account instead.
        PD_ContoAppoggio = F_ContoPrestitiAProgetti()
        ' The loan account is shown only when a second project is set and differs from the first.
        ' For example, PD_ProgR 5 with PD_ProgRDiv 7 shows PD_ContoAppoggio, while PD_ProgRDiv 0
        ' or 5 shows the transfers account.
        If (((PD_ProgR <> PD_ProgRDiv)) And (PD_ProgRDiv > 0)) Then
            I_PD_Fondi.CNGCCombo4.Text = CaricaValore("Conti", "NomeConto + ' ' +contoreport", "idconto", PD_ContoAppoggio)
        Else
            I_PD_Fondi.CNGCCombo4.Text = CaricaValore("Conti", "NomeConto + ' ' +contoreport", "idconto", CNGCC_ContoTransfers)
        End If

        I_PD_Fondi.CNGCDCBanca1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoBanca)
        I_PD_Fondi.CNGCDcBanca2.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoBancaC)
        I_PD_Fondi.CNGCDcValute1.Text = CaricaValore("valute", "descrizione", "id", PD_Val)
        I_PD_Fondi.CNGCDcValute2.Text = CaricaValore("valute", "descrizione", "id", PD_ValCr)
        I_PD_Fondi.CNGCDcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
        I_PD_Fondi.CNGCDcProgetto1.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgRDiv)

        I_PD_Fondi.CNGCDcSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
        I_PD_Fondi.CNGCDcSede1.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeComDiv)
        I_PD_Fondi.CNGCDcSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)

        I_PD_Fondi.CNGCDcSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmmDiv)
        I_PD_Fondi.CNGCDcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", PD_ContoSpeseC)
        I_PD_Fondi.CNGCDcDCambio.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", PD_ContoDiffC)
        I_PD_Fondi.LastNrPn.Text = F_lastPn()
        I_PD_Fondi.LastNrPn.Refresh()
    End Sub
    Public Sub ViewFTabPage21()
        'Tentativo di Pareggio
        On Error Resume Next

        I_PD_Fondi.TONGDcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoSpeseC)
        ' PD_ProgRDiv is overwritten here, not just read, so the second project on this page is
        ' always this fixed id. Any later ViewFTabPage20 call then sees a positive PD_ProgRDiv and
        ' picks the loan account unless PD_ProgR equals it.
        PD_ProgRDiv = 10000001#
        I_PD_Fondi.TONGCombo51.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgRDiv)
        I_PD_Fondi.TONGDcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
        I_PD_Fondi.TONGComboSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
        I_PD_Fondi.TONGComboSede1.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeComDiv)
        I_PD_Fondi.TONGComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
        I_PD_Fondi.TONGComboSedeAmm1.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmmDiv)
        I_PD_Fondi.TONGDCBanca1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoBanca)
        I_PD_Fondi.TONGDCBanca2.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoBancaC)

        I_PD_Fondi.TONGDcValute1.Text = CaricaValore("valute", "descrizione", "id", PD_Val)
        I_PD_Fondi.TONGDcValute2.Text = CaricaValore("valute", "descrizione", "id", PD_ValCr)
        I_PD_Fondi.LastNrPn.Text = F_lastPn()
        I_PD_Fondi.LastNrPn.Refresh()
    End Sub
    Public Sub ViewFTabPage22()
        'TRASFERIMENTO HQ HQ
        On Error Resume Next

        ' The transfer account comes from F_ContoTransfersDaLoco, and the bank shown is
        ' PD_ContoBancaC, not the PD_ContoBanca used on the giro page.
        I_PD_Fondi.THqHqDcTransfer.Text = CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", F_ContoTransfersDaLoco)
        I_PD_Fondi.THqHqDCBanca1.Text = CaricaValore("conti", "NomeConto + ' ' +contoreport", "idconto", PD_ContoBancaC)

        I_PD_Fondi.THqHqDcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
        'sede uscita fondi
        I_PD_Fondi.THqHqDcSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
        I_PD_Fondi.THqHqDcSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
        I_PD_Fondi.THqHqDcSpese.Text = CaricaValore("conti", "nomeconto", "idconto", PD_ContoSpeseC)
        I_PD_Fondi.THqHqDcTransfer.Text = CaricaValore("conti", "NomeConto + ' ' +contoreport", "idconto", F_ContoTransfersDaLoco)
        I_PD_Fondi.THqHqDcContatto.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", PD_Contatto)
        ' Same badge override as on the giro page: a badge for which IsNt gives False replaces the
        ' contact found through PD_Contatto.
        If IsNt(N_Badge) = False Then
            I_PD_Fondi.THqHqDcContatto.Text = CaricaLikeValore("contatti", "NomeSocietà  + ' ' + Badge", "Badge", N_Badge)
        End If
        I_PD_Fondi.LastNrPn.Text = F_lastPn()
        I_PD_Fondi.LastNrPn.Refresh()
    End Sub
#End Region

End Module
