' Fills the I_PD form's description fields for two tab pages from stored ids, and prepares the
' pay-slip section for a new entry. The ViewTabPage routines turn each PD_ id held in shared
' module state into text through CaricaValore. When a badge is set, a badge lookup replaces the
' contact text, and the routines then show the value from F_lastPn. BP_Inizializza resets the
' shared PD_ and BP fields, empties the temporary pay-slip tables, refills the combo boxes through
' CaricaCB and BPCaricaContiIrpef, and only then calls the reset and temp-load routines. Most
' routines run under On Error Resume Next, so a failing lookup skips that assignment and
' processing continues.
Partial Module I_PD_Adj

    ''' <summary>
    ''' Fills the summary fields of this tab from the ids of the current entry: project, two sites,
    ''' contra account, creditor, currency, account and contact. Each CaricaValore call reads the
    ''' given column expression from the row whose key column equals the id. Expressions such as
    ''' nomeconto + ' ' + contoreport join two columns inside the SQL itself.
    ''' </summary>
    Public Sub ViewTabPage8()
        On Error Resume Next
        I_PD.SADcProgetto.Text =
            CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
        I_PD.SADcComp.Text =
            CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
        I_PD.SAComboSedeAmm.Text =
            CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
        I_PD.SADCBItem.Text =
            CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoCp)
        I_PD.SADCCreditore.Text =
            CaricaValore("contatti", "NomeSocietà  + ' ' + Badge", "IdContatto", PD_ContattoCp)
        I_PD.ScdDcValute.Text = _
            CaricaValore("Valute", _
            "Descrizione", "Id", PD_Val)

        I_PD.ScdDCBItem.Text =
            CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Conto)
        I_PD.ScdDcContatto2.Text =
            CaricaValore("contatti", "nomesocietà", "idcontatto", PD_Contatto)

        ' The badge lookup runs after the id lookup, so when P_BadgeOri is set it overrides the
        ' creditor text. CaricaLikeValore matches on the Badge column instead of the id.
        If IsNothing.IsNt(VariabiliComuni.P_BadgeOri) = False Then
            I_PD.SADCCreditore.Text =
                CaricaLikeValore("contatti", "NomeSocietà  + ' ' + Badge", "Badge", VariabiliComuni.P_BadgeOri)
        End If
        ' Same override for the second contact field, driven by N_Badge.
        If IsNothing.IsNt(VariabiliComuni.N_Badge) = False Then
            I_PD.ScdDcContatto2.Text =
                CaricaLikeValore("contatti", "NomeSocietà  + ' ' + Badge", "Badge", VariabiliComuni.N_Badge)
        End If
        I_PD.LastNrPn.Text = F_lastPn()
    End Sub

    ''' <summary>
    ''' Same pattern for the debit/credit tab. The first block uses the main PD_ ids and the
    ''' controls ending in 1 use the Div ids. PD_BadgeD and PD_BadgeC override the two contact
    ''' fields when they are set.
    ''' </summary>
    Public Sub ViewTabPage9()
        On Error Resume Next
        I_PD.GCDcProgetto.Text =
            CaricaValore("progetti", "titolobreve", "id", PD_ProgR)

        I_PD.GCDcSede.Text =
             CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)

        I_PD.GCDcSedeAmm.Text =
          CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)

        I_PD.GCDCDebito.Text =
          CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoD)

        I_PD.GCDcContatto2.Text =
          CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", PD_ContattoD)

        ' Placed after the id lookup so that a set debit badge wins over PD_ContattoD.
        If IsNothing.IsNt(PD_BadgeD) = False Then
            I_PD.GCDcContatto2.Text = CaricaLikeValore("contatti", "NomeSocietà + ' ' + Badge", "badge", PD_BadgeD)
        End If

        I_PD.GCDcCTransitorio.Text =
       CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoAppoggio)

        I_PD.GCDC_Valuta.Text =
         CaricaValore("valute", "descrizione", "id", PD_Val)

        I_PD.GCDcProgetto1.Text =
        CaricaValore("progetti", "titolobreve", "id", PD_ProgRDiv)


        I_PD.GCDcSede1.Text =
      CaricaValore("elencosedi", "Città", "idsede", PD_SedeComDiv)

        I_PD.GCDcSedeAmm1.Text =
        CaricaValore("elencosedi", "città", "idsede", PD_SedeAmmDiv)

        I_PD.GCDcCredito.Text =
     CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoCp)

        I_PD.GCDcContatto4.Text =
          CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", PD_ContattoC)

        If IsNothing.IsNt(PD_BadgeC) = False Then
            I_PD.GCDcContatto4.Text = CaricaLikeValore("contatti", "NomeSocietà + ' ' + Badge", "badge", PD_BadgeC)
        End If

        I_PD.LastNrPn.Text = F_lastPn()
    End Sub


#Region "BustePaga"
    ''' <summary>
    ''' Resets the pay-slip page for a new entry. State variables are cleared first, then the combos
    ''' are filled and the temporary tables emptied. BPAzzera, BPAzzera_dettaglio and
    ''' BPCaricaIrpefTemp run after the lists are loaded.
    ''' </summary>
    Sub BP_Inizializza()
        On Error Resume Next

        BPMemorizzaId = 0
        BPErrore_Dati = False
        PD_Errore_Dati = False
        PD_Contatto = 0
        BP_idBustaDett = 0
        PD_IPDC_Irpef0 = 0
        PD_IPDC_Irpef1 = 0
        PD_IPDC_Irpef2 = 0
        PD_IPDC_Irpef3 = 0
        PD_IPDC_Irpef4 = 0
        PD_IPDC_Irpef5 = 0
        PD_IPDC_Irpef6 = 0
        PD_IPDC_Irpef7 = 0
        PD_Contatto = 0
        PD_ArrIrpef = 0
        PD_MemorizzaId = 0
        PD_Val = 1001 '28-10-2014(per iva)
        ' The currency combo shows the ISO code for PD_Val, so PD_Val must be assigned before this
        ' call.
        I_PD.BPCombo4.Text = F_ValutaIso(PD_Val)
        N_Badge = ""

        ' Contact list limited to IdTipoAnagrafica 3, 4, 5 or anything above 18, sorted by name.
        ' The combo displays NomeSocietà and keeps IdContatto as its value.
        sql = "SELECT  "
        sql += vbCrLf & " IdContatto, "
        sql += vbCrLf & " NomeSocietà, "
        sql += vbCrLf & " IdTipoAnagrafica "
        sql += vbCrLf & " FROM "
        sql += vbCrLf & " contatti "
        sql += vbCrLf & " Where "
        sql += vbCrLf & " IdTipoAnagrafica = 3 "
        sql += vbCrLf & " Or IdTipoAnagrafica = 4  "
        sql += vbCrLf & " Or IdTipoAnagrafica = 5  "
        sql += vbCrLf & " Or IdTipoAnagrafica > 18  "
        sql += vbCrLf & " ORDER BY NomeSocietà, IdTipoAnagrafica"
        CaricaCB(I_PD.BPDcContatto, sql, "nomesocietà", "idcontatto")
        ' Runs with PD_Contatto as just reset above; the guard inside BPCaricaContiRif decides
        ' whether the account lookups happen.
        BPCaricaContiRif()
        I_PD.BPCombo1.Items.Add("Debito")
        I_PD.BPCombo1.Items.Add("Credito")

        'cancella eventuali righe nulle causa disfunzioni programma
        EseguiSqlComm("delete FROM BusteTesta" & NomePc)
        EseguiSqlComm("delete FROM " & Tabella_Buste)
        cn.Execute("delete from descrizione_buste_paga where description is null")

        ' Description rows with a null description were deleted just before, so they never reach
        ' this combo.
        CaricaCB(I_PD.BPDcDescr, "Select * FROM descrizione_buste_paga order by description", "description", "description")

        ' Only open projects are offered: Chiuso equal to 0 or null.
        sql = "SELECT ID, TitoloBreve FROM progetti where Chiuso =0 or Chiuso IS NUll ORDER BY titolobreve"
        CaricaCB(I_PD.BPDcProgetto, sql, "TitoloBreve", "id")
        CaricaCB(I_PD.BPComboSedeAmm, "Select * FROM elencosedi order by città", "Città", "idsede")
        CaricaCB(I_PD.BPComboSede, "Select * FROM elencosedi order by città", "Città", "idsede")

        BPCaricaContiIrpef()
        I_PD.BPCombo1.Text = "Debito"
        I_PD.BPDcProgetto.Text = ""

        I_PD.BPIrpefNetta.Text = "0,00"
        ' Only an empty IRPEF amount field gets the default. A field that already holds text keeps
        ' it. The default uses a comma as decimal separator.
        If IsNothing.IsNt(I_PD.BPImpIrpef7.Text) Then
            I_PD.BPImpIrpef7.Text = "0,00"
        End If
        If IsNothing.IsNt(I_PD.BPImpIrpef6.Text) Then
            I_PD.BPImpIrpef6.Text = "0,00"
        End If
        If IsNothing.IsNt(I_PD.BPImpIrpef5.Text) Then
            I_PD.BPImpIrpef5.Text = "0,00"
        End If
        If IsNothing.IsNt(I_PD.BPImpIrpef4.Text) Then
            I_PD.BPImpIrpef4.Text = "0,00"
        End If
        If IsNothing.IsNt(I_PD.BPImpIrpef3.Text) Then
            I_PD.BPImpIrpef3.Text = "0,00"
        End If
        If IsNothing.IsNt(I_PD.BPImpIrpef2.Text) Then
            I_PD.BPImpIrpef2.Text = "0,00"
        End If
        If IsNothing.IsNt(I_PD.BPImpIrpef1.Text) Then
            I_PD.BPImpIrpef1.Text = "0,00"

        End If

        If IsNothing.IsNt(I_PD.BPImpIrpef0.Text) Then
            I_PD.BPImpIrpef0.Text = "0,00"
        End If


        I_PD.BPIrpefNetta.Text = "0,00"
        I_PD.BPIrpefNetta.Text = "0,00"
        I_PD.BPIrpefNetta.Text = "0,00"
        I_PD.BPIrpefNetta.Text = "0,00"
        I_PD.BPIrpefNetta.Text = "0,00"
        I_PD.BPIrpefNetta.Text = "0,00"
        I_PD.BPIrpefNetta.Text = "0,00"
        I_PD.BPIrpefNetta.Text = "0,00"

        I_PD.BPComboSede.Text = ""

        ' Re-enables and shows the three frames and the Debito/Credito combo.
        I_PD.BPFrame1.Enabled = True
        I_PD.BPFrame2.Enabled = True
        I_PD.BPFrame3.Enabled = True
        I_PD.BPFrame1.Visible = True
        I_PD.BPFrame2.Visible = True
        I_PD.BPFrame3.Visible = True
        I_PD.BPCombo1.Visible = True
        BPAzzera()
        BPAzzera_dettaglio()
        BPCaricaIrpefTemp()
        On Error Resume Next
        BTRidimensiona(I_PD.BPDataGrid1)
        I_PD.BPDcProgetto.Text = ""
        ' Focus goes to the contact combo as the first field to fill.
        I_PD.BPDcContatto.Focus()
    End Sub

    ''' <summary>
    ''' Fills PD_CInps, PD_CInail, PD_CInpsE and PD_CInailE from the FF_ lookups for PD_Contatto.
    ''' When IsNt reports no contact, the four fields keep their previous values.
    ''' </summary>
    Sub BPCaricaContiRif()
        If IsNothing.IsNt(PD_Contatto) = False Then
            PD_CInps = FF_InpsP(PD_Contatto)
            PD_CInail = FF_InailP(PD_Contatto)
            PD_CInpsE = FF_InpsE(PD_Contatto)
            PD_CInailE = FF_InailE(PD_Contatto)

        End If
    End Sub

    ''' <summary>
    ''' Builds one query and loads the same account list into all eight IRPEF combos, so each row
    ''' can pick any of them. An account qualifies if its group starts with D.XI. and its mastro is
    ''' 2, or if it already appears in bustepagairpef. Accounts whose contoreport ends in .0 are
    ''' excluded in both cases. The alias nomeconto carries the name joined with contoreport, which
    ''' is why the combos read the NomeConto column.
    ''' </summary>
    Sub BPCaricaContiIrpef()
        Dim Rs_BPDCIrpef As New ADODB.Recordset
        On Error Resume Next
        sql = "select idconto,nomeconto + ' ' + contoreport as nomeconto FROM conti "
        sql += vbCrLf & " where "
        sql += vbCrLf & " ((conti.idgruppi like 'D.XI.%'"
        sql += vbCrLf & " and "
        sql += vbCrLf & " conti.idmastro = 2)"
        sql += vbCrLf & " or exists ( select idconto FROM bustepagairpef where bustepagairpef.idconto = conti.idconto))"
        sql += vbCrLf & " AND not conti.contoreport like '%.0' "
        sql += vbCrLf & " order by nomeconto + ' ' + contoreport"

        CaricaCB(I_PD.BPDCIrpef0, sql, "NomeConto", "idconto")
        CaricaCB(I_PD.BPDCIrpef1, sql, "NomeConto", "idconto")
        CaricaCB(I_PD.BPDCIrpef2, sql, "NomeConto", "idconto")
        CaricaCB(I_PD.BPDCIrpef3, sql, "NomeConto", "idconto")
        CaricaCB(I_PD.BPDCIrpef4, sql, "NomeConto", "idconto")
        CaricaCB(I_PD.BPDCIrpef5, sql, "NomeConto", "idconto")
        CaricaCB(I_PD.BPDCIrpef6, sql, "NomeConto", "idconto")
        CaricaCB(I_PD.BPDCIrpef7, sql, "NomeConto", "idconto")
        Exit Sub
        Resume Next
    End Sub

#End Region

End Module
