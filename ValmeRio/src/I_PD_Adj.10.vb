' Fills the controls on several tab pages of the I_PD form with display texts for the currently
' selected project, offices, contact, currency and accounts held in module-level variables. Each
' id is turned into text by CaricaValoriControlli.CaricaValore, which takes a table, a display
' expression (sometimes a concatenation such as name plus report code), the key column and the id.
' Each ViewTabPage routine ends by refreshing I_PD.LastNrPn from F_lastPn. BPLAzzera resets the
' BPL page's variables and controls, including PD_ContoCp, which ViewTabPage12 and ViewTabPage17
' then read. ViewTabPage13 reports errors in a message box, while the other routines skip them
' silently.
Partial Module I_PD_Adj

    ''' <summary>
    ''' With On Error Resume Next, a lookup that raises an error skips only its own assignment, so
    ''' that control keeps its previous text. The contact is shown twice: RADcContatti gets the
    ''' company name alone, and RALDcContatto gets the company name followed by a space and the
    ''' badge.
    ''' </summary>
    Sub ViewTabPage11() 'BPL att
        On Error Resume Next


        I_PD.RADcContatti.Text = CaricaValoriControlli.CaricaValore("contatti", "nomesocietà", "idcontatto", PD_Contatto)


        I_PD.RADcProgetto.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
        I_PD.RADcSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
        I_PD.RADcSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)


        I_PD.RADcValute.Text = CaricaValoriControlli.CaricaValore("Valute", "Descrizione", "id", PD_Val)


        I_PD.RADcBItem.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoSpese)
        I_PD.RADcRitenuta.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ArrIrpef)

        I_PD.RALDcContatto.Text = CaricaValoriControlli.CaricaValore("contatti", "NomeSocietà +' '+Badge", "idcontatto", PD_Contatto)

        ' The direction combo is set to "Debito" every time this page is shown, overriding any
        ' earlier choice.
        I_PD.RACombo1.Text = "Debito"
        I_PD.RADcBanca.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoBanca)
        I_PD.LastNrPn.Text = F_lastPn()

    End Sub

    ''' <summary>
    ''' PD_CIrpef is not zeroed but recomputed from Id_ContoOneriLocali. BPLPercProgetto starts at
    ''' 100 rather than 0, while the other ids, flags and counters go back to 0 or False.
    ''' </summary>
    Sub BPLAzzera()
        On Error Resume Next
        PD_CIrpef = Id_ContoOneriLocali()
        PD_ContoCp = 0
        Id_Busta = 0
        BPLC_busta_dettaglio = 0
        BPLErrore_Dati = False
        RipetiBpl = False
        BPLPercProgetto = 100
        I_PD.BPLDCSedeAmm.Text = ""
        I_PD.BPLDcContatti.Text = ""
        I_PD.BPLDCSede.Text = ""
        I_PD.BPLDcValuta.Text = ""
        ' The literal "0,00" always uses a comma as the decimal separator, whereas FormatNumber(0,
        ' 2) further down formats according to the current culture. Several fields are assigned
        ' more than once, and only the last assignment has any effect.
        I_PD.BPLIrpefLorda.Text = "0,00"
        I_PD.BPLLoan.Text = "0,00"
        I_PD.BPLAcconti.Text = "0,00"
        I_PD.BPLAdvance.Text = "0,00"
        I_PD.BPLLoan.Text = "0,00"
        I_PD.BPLRef_Nr.Text = ""
        I_PD.BPLEmolumentoNetto.Text = "0,00"
        I_PD.BPLNumeroTransazione.Text = ""
        I_PD.BPLN_Pagamento.Text = ""
        I_PD.BPLN_Advance.Text = ""
        I_PD.BPLEurodepositi.Text = "0,00"
        I_PD.BPLEmolumentoNetto.Text = "0,00"
        I_PD.BPLIrpefLorda.Text = "0,00"
        I_PD.BPLAcconti.Text = "0,00"
        I_PD.BPLS_budget.Text = FormatNumber(0, 2)

        I_PD.BPLSaldo1.Text = FormatNumber(0, 2)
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

        I_PD.BPLEmolumentoLordo.Text = FormatNumber(0, 2)
        I_PD.BPLEurodepositi.Text = "0,00"

        ' All five charge slots, 0 to 4, start the same way: both amount boxes disabled and their
        ' "Not Available" label visible.
        I_PD.BPLLabelOneri0.Text = "Not Available"
        I_PD.BPLLabelOneri1.Text = "Not Available"
        I_PD.BPLLabelOneri2.Text = "Not Available"
        I_PD.BPLLabelOneri3.Text = "Not Available"
        I_PD.BPLLabelOneri4.Text = "Not Available"

        I_PD.BPLOneriOng0.Enabled = False
        I_PD.BPLOneriOng1.Enabled = False
        I_PD.BPLOneriOng2.Enabled = False
        I_PD.BPLOneriOng3.Enabled = False
        I_PD.BPLOneriOng4.Enabled = False
        I_PD.BPLOneri0.Enabled = False
        I_PD.BPLOneri1.Enabled = False
        I_PD.BPLOneri2.Enabled = False
        I_PD.BPLOneri3.Enabled = False
        I_PD.BPLOneri4.Enabled = False
        I_PD.BPLLabelOneri0.Visible = True
        I_PD.BPLLabelOneri1.Visible = True
        I_PD.BPLLabelOneri2.Visible = True
        I_PD.BPLLabelOneri3.Visible = True
        I_PD.BPLLabelOneri4.Visible = True
        I_PD.BPLLabel24.Visible = True
        ' The list is cleared before "Debito" and "Credito" are added, so calling the reset
        ' repeatedly never duplicates entries. It always ends with "Debito" selected.
        I_PD.BPLCombo1.Items.Clear()

        With I_PD.BPLCombo1
            .Items.Add("Debito")
        End With
        With I_PD.BPLCombo1
            .Items.Add("Credito")
        End With
        With I_PD.BPLCombo1
            .Text = "Debito"
        End With
    End Sub

    ''' <summary>
    ''' The cost account box resolves PD_ContoCp, which BPLAzzera sets to 0. Its text therefore
    ''' depends on whether the reset ran after that account was chosen.
    ''' </summary>
    Sub ViewTabPage12() 'BPL c/c
        On Error Resume Next

        I_PD.BPLDCProgetto.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
        I_PD.BPLDCSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
        I_PD.BPLDCSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
        I_PD.BPLDcContatti.Text = CaricaValoriControlli.CaricaValore("contatti", "nomesocietà", "idcontatto", PD_Contatto)
        I_PD.BPLDcValuta.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", PD_Val)

        I_PD.BPLDCBItem.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoCp)
        I_PD.BPLDcBanca.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoBanca)
        I_PD.LastNrPn.Text = F_lastPn()
    End Sub


    ''' <summary>
    ''' Every field is blanked first, so a lookup that fails leaves an empty box rather than the
    ''' text from an earlier entry. The L0 handler shows the error, and Resume Next continues at the
    ''' following statement, so one failure does not stop the remaining lookups.
    ''' </summary>
    Sub ViewTabPage13() 'Frame Bp D24

        On Error GoTo L0
        Dim Blank As String = ""

        I_PD.BP24DcProgetto.Text = Blank
        I_PD.BP24DcValuta.Text = Blank
        I_PD.BP24DCBItem.Text = Blank
        I_PD.BP24Field.Text = Blank
        I_PD.BP24ComboSede.Text = Blank
        I_PD.BP24Dipendente.Text = Blank
        I_PD.BP24DCBItem.Text = Blank
        I_PD.DcStati.Text = Blank
        ' A database-null state falls back to 1 before it is used as the key for the Stati lookup.
        If IsDBNull(BP24_Stato) Then BP24_Stato = 1

        ' The project is looked up only when IsNt(PD_ProgR) is False; otherwise the box stays
        ' blank from the clearing above.
        If IsNt(PD_ProgR) = False Then
            I_PD.BP24DcProgetto.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
        End If
        I_PD.BP24DcValuta.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", PD_Val)
        I_PD.BP24Field.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
        I_PD.BP24ComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
        I_PD.BP24Dipendente.Text = CaricaValoriControlli.CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", PD_Contatto) 'prende il nome del contatto
        I_PD.BP24DCBItem.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Conto)
        I_PD.BP24DcValuta.Text = CaricaValoriControlli.CaricaValore("Valute", "Descrizione", "id", PD_Val)
        I_PD.DcStati.Text = CaricaValoriControlli.CaricaValore("Stati", "DescStato", "idStato", BP24_Stato)


        I_PD.BP24Frame2.Enabled = True
        I_PD.BP24Command5.Visible = True
        I_PD.LastNrPn.Text = F_lastPn()
        ' Focus moves to the date field so entry can begin as soon as the page is loaded.
        I_PD.BP24Data.Focus()
        Exit Sub
L0:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' The boxes are cleared before loading, so under Resume Next a failing lookup leaves a box
    ''' blank instead of holding stale text. The first bank box uses PD_Conto, the second uses
    ''' PD_ContoCp, and the expense box uses PD_ContoSpese.
    ''' </summary>
    Sub ViewTabPage17()
        On Error Resume Next
        I_PD.ACVDcProgetto.Text = ""
        I_PD.ACVComboSede.Text = ""
        I_PD.ACVComboSedeAmm.Text = ""
        I_PD.ACVDcValuta.Text = ""
        I_PD.AVCDCBanca1.Text = ""
        I_PD.ACVDcBanca2.Text = ""
        I_PD.ACVDcSpese.Text = ""
        I_PD.ACVDcProgetto.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
        I_PD.ACVComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
        I_PD.ACVComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
        I_PD.ACVDcValuta.Text = CaricaValoriControlli.CaricaValore("Valute", "Descrizione", "id", PD_Val)
        I_PD.AVCDCBanca1.Text = CaricaValoriControlli.CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", PD_Conto)
        I_PD.ACVDcBanca2.Text = CaricaValoriControlli.CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", PD_ContoCp)
        I_PD.ACVDcSpese.Text = CaricaValoriControlli.CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", PD_ContoSpese)
        ' Both transaction number fields are emptied so every visit to this page starts without
        ' them.
        I_PD.ACVNumerotransazione_S.Text = ""
        I_PD.ACVNumerotransazione_C.Text = ""

        I_PD.LastNrPn.Text = F_lastPn()
    End Sub

    ''' <summary>
    ''' Item 0 shows the bank account (PD_ContoBanca) and item 1 the cash account (PD_Ccassa).
    ''' Refresh forces the counter to repaint immediately.
    ''' </summary>
    Sub ViewTabPage20()
        On Error Resume Next
        I_PD.INC_DcProgetto.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
        I_PD.INC_DcSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
        I_PD.INC_DcSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
        I_PD.Inc_DCValuta.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", PD_Val)
        I_PD.INC_DCBItem_0.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoBanca)
        I_PD.INC_DCBItem_1.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Ccassa)
        I_PD.LastNrPn.Text = F_lastPn()
        I_PD.LastNrPn.Refresh()
    End Sub


End Module
