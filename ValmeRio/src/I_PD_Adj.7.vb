' Fills the lookup fields on each tab page of the I_PD form from record IDs held in module-level
' variables shared with the rest of the module. Each ViewTabPage routine turns stored keys for
' project, sites, currency, accounts and contact into display text through CaricaValore, which
' takes a table, the column or SQL expression to show, the key column and the key value. Contact
' text can be replaced by a badge-based match, and every routine also shows the latest entry
' number from F_lastPn. The shared IDs must be set before a routine is called; pages 2 and 6 first
' refresh a transfer account ID from F_ContoInvii.
Partial Module I_PD_Adj


    Public Sub ViewTabPage2()
        ' On Error Resume Next means a failing lookup skips only that assignment, leaving the
        ' control's previous text, and the rest of the page still fills.
        On Error Resume Next

        ' This must run before the account combo below, which looks up the name by this ID; if
        ' F_ContoInvii raises an error, TRC_ContoTransfers keeps its previous value.
        TRC_ContoTransfers = F_ContoInvii()

        I_PD.TRCombo4.Text = CaricaValore("conti", "nomeconto", "idconto", TRC_ContoTransfers)

        I_PD.TRDcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
        I_PD.TRComboSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
        I_PD.TRDCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
        I_PD.TRDCValute.Text = CaricaValore("valute", "descrizione", "id", PD_Val)
        ' The display column is an SQL expression, so the text is the account name and report code
        ' joined by a space.
        I_PD.TRDCBanca1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoBanca)
        I_PD.TRDcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoSpese)

        I_PD.TRDcContatto.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", PD_Contatto)
        ' When IsNt returns False for N_Badge, the contact text found by ID above is overwritten
        ' by the CaricaLikeValore result on the Badge column, showing company name plus badge.
        If IsNt(N_Badge) = False Then I_PD.TRDcContatto.Text = CaricaLikeValore("contatti", "NomeSocietà  + ' ' + Badge", "Badge", N_Badge)

        I_PD.LastNrPn.Text = F_lastPn()
        ' Refresh repaints the control at once instead of waiting for the next paint cycle.
        I_PD.LastNrPn.Refresh()

    End Sub

    ''' <summary>
    ''' Mirrors page 2 on the TRP-prefixed controls, but the partner account uses
    ''' TRPC_ContoTransfers as already stored and is not reread here.
    ''' </summary>
    Public Sub ViewTabPage3()
        On Error Resume Next

        I_PD.TRPDcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
        I_PD.TRPComboSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
        I_PD.TRPDCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
        I_PD.TRPDCValute.Text = CaricaValore("valute", "descrizione", "id", PD_Val)
        I_PD.TRPDcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoSpese)
        I_PD.TRPDCBanca1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoBanca)
        I_PD.DCCPartner.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", TRPC_ContoTransfers)

        I_PD.TRPDcContatto.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", PD_Contatto)
        If IsNt(N_Badge) = False Then I_PD.TRPDcContatto.Text = CaricaLikeValore("contatti", "NomeSocietà  + ' ' + Badge", "Badge", N_Badge)

        I_PD.LastNrPn.Text = F_lastPn()
        I_PD.LastNrPn.Refresh()
    End Sub

    Public Sub ViewTabPage4()
        On Error Resume Next
        I_PD.RALDcContatto.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", PD_Contatto)
        I_PD.RALDcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
        I_PD.RALDcSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
        I_PD.RALDcSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
        I_PD.RALDcValuta.Text = CaricaValore("Valute", "Descrizione", "id", PD_Val)
        I_PD.RALDCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoSpese)
        I_PD.RALDCBItem1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoBanca)
        ' The third account field shows the account whose ID is held in PD_ArrIrpef.
        I_PD.RALDCBItem2.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ArrIrpef)
        I_PD.LastNrPn.Text = F_lastPn()
        I_PD.LastNrPn.Refresh()
        ' The description starts empty each time this page is shown.
        I_PD.RALDescription.Text = ""
    End Sub

    Public Sub ViewTabPage5()
        On Error Resume Next
        I_PD.DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
        I_PD.ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
        I_PD.ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
        I_PD.DcValute.Text = CaricaValore("valute", "descrizione", "id", PD_Val)
        ' This page has a single account field, keyed by PD_Conto instead of the expense or bank
        ' account.
        I_PD.DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Conto)
        I_PD.DcContatti.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", PD_Contatto)
        If IsNt(N_Badge) = False Then I_PD.DcContatti.Text = CaricaLikeValore("contatti", "NomeSocietà  + ' ' + Badge", "Badge", N_Badge)
        I_PD.LastNrPn.Text = F_lastPn()
        I_PD.LastNrPn.Refresh()
    End Sub

    Public Sub ViewTabPage6()
        On Error Resume Next

        ' PD_Cinvio is refreshed here but not shown on this page; code that reads it later gets
        ' this value.
        PD_Cinvio = F_ContoInvii()

        I_PD.DcProgettoIDP.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
        I_PD.ComboSedeIDP.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
        I_PD.ComboSedeAmmIDP.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
        I_PD.IDPDcValute.Text = CaricaValore("valute", "descrizione", "id", PD_Val)
        I_PD.IDPDcContatto.Text = CaricaValore("Contatti", "nomesocietà", "idcontatto", PD_Contatto)
        I_PD.DCBItem2IDP.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoBanca)
        ' The second account field is keyed by the revenue account PD_ContoRicavo.
        I_PD.DcBitem1IDP.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoRicavo)

        I_PD.LastNrPn.Text = F_lastPn()
        I_PD.LastNrPn.Refresh()


    End Sub

    Public Sub ViewTabPage7()
        ' X holds the account ID returned by F_AnticipiEspatriati and is used below as the key for
        ' AECombo3.
        Dim X As Double
        On Error Resume Next
        I_PD.AEDcProgettoL.Text = CaricaValore("Progetti", "titolobreve", "id", PD_ProgR)
        I_PD.AEDCSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
        I_PD.AEDCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
        I_PD.AEDataCombo3.Text = CaricaValore("valute", "descrizione", "id", PD_Val)
        I_PD.AEDCBItem.Text = CaricaValore("conti", "nomeconto", "idConto", PD_Ccassa)
        X = F_AnticipiEspatriati()
        I_PD.AECombo3.Text = CaricaValore("conti", "nomeconto", "idconto", X)

        I_PD.LastNrPn.Text = F_lastPn()
        I_PD.LastNrPn.Refresh()
        ' This contact text includes the badge even without the override, and it is set after the
        ' entry number, so a failed contact lookup cannot block the number update.
        I_PD.AEDcContatti.Text = CaricaValore("contatti", "NomeSocietà +' '+Badge", "idcontatto", PD_Contatto)
        If IsNt(N_Badge) = False Then I_PD.AEDcContatti.Text = CaricaLikeValore("contatti", "NomeSocietà  + ' ' + Badge", "Badge", N_Badge)
    End Sub

End Module
