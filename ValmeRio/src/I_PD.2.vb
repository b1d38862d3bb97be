' Manages a multi-tab data-entry form: it moves focus as the user changes tab, loads each tab's
' lookup lists, and resets each tab. Each TabPageN_Enter does a full load only when its TPnDone
' flag is False, then sets the flag. After that, entering the tab only calls I_PD_adj.ViewTabPageN
' to refresh what is shown. The CmdCleanN handlers clear shared PD_ variables and the tab's
' fields, set the flag back to False and call the Enter handler again, so the full load runs at
' once. Many steps share the module-level sql string and PD_ state, so the order of assignments
' matters.
Imports ADODB

Partial Friend Class I_PD
    Inherits System.Windows.Forms.Form

    Public WithEvents BP24Label6 As System.Windows.Forms.Label
    Public WithEvents BP24Label4 As System.Windows.Forms.Label
    Public WithEvents BP24Dare As System.Windows.Forms.TextBox
    Public WithEvents BP24Label20 As System.Windows.Forms.Label
    Public WithEvents BP24Check1 As System.Windows.Forms.CheckBox
    Public WithEvents Button7 As System.Windows.Forms.Button
    Public WithEvents CheckLoco As System.Windows.Forms.CheckBox
    Public WithEvents BP24Label34 As System.Windows.Forms.Label
    Public WithEvents DcStati As System.Windows.Forms.ComboBox
    Public WithEvents Label34 As System.Windows.Forms.Label
    Private WithEvents ShowAllLabel As System.Windows.Forms.ToolStripStatusLabel

    ''' <summary>
    ''' Every click on the tab strip clears and reinitialises the values held by I_PD_Adj, whichever
    ''' tab ends up selected.
    ''' </summary>
    Private Sub TabControl2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TabControl2.Click


        I_PD_Adj.SvuotaValori()
        I_PD_Adj.Inizializza()
    End Sub


    ''' <summary>
    ''' Full reset: I_PD_Adj.I_PDAzzera runs first, then values are emptied and reinitialised, then
    ''' the per-tab flags are cleared.
    ''' </summary>
    Private Sub Button2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Button2.Click
        'AZZERAMENTO!
        'CAUTION: AZZERA PURE I MOVIMENTI!
        '***************************************
        I_PD_Adj.I_PDAzzera()
        I_PD_Adj.SvuotaValori()
        I_PD_Adj.Inizializza()
        'INITIALISES FLAGS
        TP1Done = False
        TP2Done = False
        TP3Done = False
        TP4Done = False
        TP5Done = False
        TP6Done = False
        TP7Done = False
        TP8Done = False
        TP9Done = False
        TP10Done = False
        TP11Done = False
        TP12Done = False
        TP13Done = False
        TP17Done = False
        TP20Done = False

    End Sub

    ''' <summary>
    ''' Picks the site whose currencies fill a currency combo and returns the query from
    ''' StringaCaricaValute. Only when the global site is 1 does PD_SedeCom matter. For example,
    ''' global 1 with PD_SedeCom 4 gives StringaCaricaValute(4), and global 1 with PD_SedeCom
    ''' failing IsNt's test gives StringaCaricaValute(1). Global 3 always gives
    ''' StringaCaricaValute(3).
    ''' </summary>
    Private Function StringaDcValute() As String
        'nota tutte le sedi ammin non hanno delle valute con conversione in sede

        If Id_SedeGlobale = 1 Then
            If Not IsNt(PD_SedeCom) Then
                Return StringaCaricaValute(PD_SedeCom)
            Else
                Return StringaCaricaValute(1)
            End If
        End If

        Return StringaCaricaValute(Id_SedeGlobale)


    End Function

    ''' <summary>
    ''' Maps the selected index to a page and focuses that page's first input. Tab order doesn't
    ''' follow page names: index 0 is TabPage5 and index 1 is TabPage1. An index outside 0 to 13
    ''' changes nothing.
    ''' </summary>
    Private Sub TabControl2_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TabControl2.SelectedIndexChanged

        Select Case TabControl2.SelectedIndex
            Case Is = 0
                TabControl2.SelectedTab = TabPage5
                DcProgetto.Focus()
            Case Is = 1
                TabControl2.SelectedTab = TabPage1
                SIDcProgetto.Focus()
            Case Is = 2
                TabControl2.SelectedTab = TabPage8
                SADcProgetto.Focus()
            Case Is = 3
                TabControl2.SelectedTab = TabPage20
                INC_IdDate.Focus()
            Case Is = 4
                TabControl2.SelectedTab = TabPage6
                IddateIDP.Focus()
            Case Is = 5
                TabControl2.SelectedTab = TabPage9
                IGCddate.Focus()
            Case Is = 6
                TabControl2.SelectedTab = TabPage13
                BP24Data.Focus()
            Case Is = 7
                TabControl2.SelectedTab = TabPage12
                BPLDcContatti.Focus()
            Case Is = 8
                TabControl2.SelectedTab = TabPage11
                RADcContatti.Focus()
            Case Is = 9
                TabControl2.SelectedTab = TabPage4
                RALData.Focus()
            Case Is = 10
                TabControl2.SelectedTab = TabPage7
                AEIddate.Focus()
            Case Is = 11
                TabControl2.SelectedTab = TabPage17
                ACVIddate.Focus()
            Case Is = 12
                TabControl2.SelectedTab = TabPage2
                ' The transfer date gets today's date only when IsNt reports it empty, so a date
                ' already typed is kept.
                If IsNt(TRIddate.Text) Then TRIddate.Text = Today
                TRIddate.Focus()
            Case Is = 13
                TabControl2.SelectedTab = TabPage3
                TRPIddate.Focus()
        End Select

    End Sub


    ''' <summary>
    ''' Lazy loader for page 1. The first entry sets TP1Done and loads every combo. Later entries
    ''' skip straight to ViewTabPage1.
    ''' </summary>
    Private Sub TabPage1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TabPage1.Enter
        ' Errors do not stop the load. After each step Err.Number is tested, and a failure sets
        ' TP1Done back to False so the next entry retries the full load.
        On Error Resume Next

        If TP1Done = False Then
            TP1Done = True
        Else
            I_PD_adj.ViewTabPage1()
            Exit Sub
        End If

        ' The administrative-site combo and its label appear only when UsaSedeAmm returns True.
        ' They are still filled below in both cases.
        If UsaSedeAmm() = True Then
            SIDcSedeAmm.Visible = True
            SILabel24.Visible = True
        Else
            SIDcSedeAmm.Visible = False
            SILabel24.Visible = False
        End If

        'GENERICI ID/PD
        CaricaIDP_Conti()
        If Err.Number <> 0 Then TP1Done = False
        'Carica SL

        SICaricaDcBitem()
        If Err.Number <> 0 Then TP1Done = False
        SICPrepara_inserimento()
        If Err.Number <> 0 Then TP1Done = False


        'carica ICP
        ICPPrepara_inserimento()
        If Err.Number <> 0 Then TP1Done = False
        ICPCaricaDcBitem()
        If Err.Number <> 0 Then TP1Done = False
        'apertura cdprogetto

        CaricaCB(SIDcProgetto, "SELECT ID, titolobreve,Description, Type, Number FROM progetti  where chiuso=0 or chiuso is null  ORDER BY Titolobreve", "TitoloBreve", "id")
        If Err.Number <> 0 Then TP1Done = False

        'apertura cdsede
        CaricaCB(SIDcSedeAmm, "Select * FROM elencosedi order by città", "Città", "idsede")
        If Err.Number <> 0 Then TP1Done = False
        CaricaCB(SIDcSede, "Select * FROM elencosedi order by città", "Città", "idsede")
        If Err.Number <> 0 Then TP1Done = False

        'apertura cdValuta
        sql = StringaDcValute()
        If Err.Number <> 0 Then TP1Done = False
        CaricaCB(ICPDValuta, sql, "descrizione", "id")
        If Err.Number <> 0 Then TP1Done = False

        'apertura cdCpcontatti
        sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as NomeSocieta  FROM contatti"
        sql &= vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"

        CaricaCB(SIDcContatto, sql, "NomeSocieta", "IdContatto")
        If Err.Number <> 0 Then TP1Done = False

        ScdPrepara_inserimento()
        If Err.Number <> 0 Then TP1Done = False

        ' The movement and report dates default to today only when empty, so values kept from an
        ' earlier load survive.
        If IsNt(SIData.Text) Then SIData.Text = Today
        If IsNt(SIData_report.Text) Then SIData_report.Text = Today

        ' The view is refreshed after all combos are filled. The page is then forced as the
        ' selected tab, so focus lands on the project combo.
        I_PD_adj.ViewTabPage1()
        TabControl2.SelectedTab = TabPage1
        SIDcProgetto.Focus()


    End Sub

    ''' <summary>
    ''' Resets page 1. PD_SedeAmm is set to the global site here, not 0, so the administrative site
    ''' defaults to the user's own. Amount fields go back to "0,00", which uses a comma as the
    ''' decimal separator.
    ''' </summary>
    Private Sub CmdCle1an1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdClean1.Click

        On Error Resume Next
        Me.Cursor = System.Windows.Forms.Cursors.Default

        ICPFrame1.Visible = True

        PD_ProgR = 0
        PD_SedeCom = 0
        PD_SedeAmm = Id_SedeGlobale
        PD_ContoCp = 0
        PD_ContattoCp = 0

        PD_Val = 0
        PD_Conto = 0
        PD_Contatto = 0

        ICPDCBItem.Text = ""
        SIDcProgetto.Text = ""

        SIData_report.Text = ""
        SIData.Text = FormatDateTime(Now, vbShortDate)
        SINr_record.Text = ""
        ICPDescription.Text = ""
        ICPDcContatto.Text = ""
        ICPDValuta.Text = ""
        ICPDataFattura.Text = ""
        ICPNrPr.Text = ""

        ICPAccount.Enabled = True
        ICPAccountE.Enabled = True
        ICPAccountE.Text = "0,00"
        ICPAccount.Text = "0,00"

        TP1Done = False
        ' Clearing TP1Done first makes this call run the full load and not just the view refresh.
        TabPage1_Enter(Me, eventArgs)
        Me.Cursor = System.Windows.Forms.Cursors.Default

        SIDcProgetto.Focus()
    End Sub


    ''' <summary>
    ''' Lazy loader for the transfers page, built on the same flag pattern as page 1. Here
    ''' Err.Number is not checked, so a failed load still leaves TP2Done True.
    ''' </summary>
    Private Sub TabPage2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TabPage2.Enter


        On Error Resume Next
        If TP2Done = False Then
            TP2Done = True
        Else
            I_PD_adj.ViewTabPage2()
            Exit Sub
        End If
        If UsaSedeAmm() = True Then
            TRDCSedeAmm.Visible = True
            TRLabel24.Visible = True
        Else
            TRDCSedeAmm.Visible = False
            TRLabel24.Visible = False
        End If

        ' The transfer account is looked up again from F_ContoInvii on every full load of this
        ' page.
        TRC_ContoTransfers = F_ContoInvii()


        CaricaCB(TRDCSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaCB(TRComboSede, "Select * from elencosedi order by città", "Città", "idsede")
        TRCarica_Conti()
        CaricaCB(TRDcProgetto, "SELECT ID,titolobreve, Description, Type, Number,idsede From progetti  where chiuso=0 or chiuso is null  ORDER BY Titolobreve", "TitoloBreve", "id")

        'apertura cdcontatti
        sql = "SELECT "
        sql = sql & vbCrLf & " P.idContatto, "
        sql = sql & vbCrLf & " P.NomeSocietà  + ' ' + p.Badge as nomesocietà"
        sql = sql & vbCrLf & " FROM "
        ' Contacts whose registry type is 1, 8, 17 or 18 are left out of the transfer contact
        ' list.
        sql = sql & vbCrLf & " contatti AS P where (not idtipoanagrafica = 1 and not idtipoanagrafica = 8 and not idtipoanagrafica =17 and not idtipoanagrafica=18) "
        sql = sql & vbCrLf & " order by "
        sql = sql & vbCrLf & " P.NomeSocietà  + ' ' + p.Badge "

        CaricaCB(TRDcContatto, sql, "nomesocietà", "idcontatto")

        '*** POPOLA LE VARIABILI
        I_PD_adj.ViewTabPage2()

        If IsNt(TRIddate.Text) Then TRIddate.Text = Today
        TRIddate.Focus()

        '*** END
    End Sub

    ''' <summary>
    ''' Clears site, project and currency state, then TRAzzeraI_Pd clears the page's own fields
    ''' before the forced reload.
    ''' </summary>
    Private Sub CmdClean2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdClean2.Click

        On Error Resume Next

        PD_ProgR = 0
        PD_SedeCom = 0
        PD_SedeAmm = 0
        PD_Val = 0
        TRAzzeraI_Pd()


        TP2Done = False
        TabPage2_Enter(Me, eventArgs)

        TRIddate.Focus()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Lazy loader for the second transfer page; it mirrors page 2 with TRP-prefixed controls.
    ''' </summary>
    Private Sub TabPage3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TabPage3.Enter

        On Error Resume Next

        If TP3Done = False Then
            TP3Done = True
        Else
            I_PD_adj.ViewTabPage3()
            Exit Sub
        End If

        If UsaSedeAmm() = True Then
            TRPDCSedeAmm.Visible = True
            TRPLabel24.Visible = True
        Else
            TRPDCSedeAmm.Visible = False
            TRPLabel24.Visible = False
        End If

        CaricaCB(TRPDcProgetto, "SELECT ID,titolobreve, Description, Type, Number,idsede From progetti  where chiuso=0 or chiuso is null  ORDER BY Titolobreve", "TitoloBreve", "id")
        CaricaCB(TRPDCSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaCB(TRPComboSede, "Select * from elencosedi order by città", "Città", "idsede")
        TRPCarica_Conti()

        'apertura cdcontatti
        sql = "SELECT "
        sql = sql & vbCrLf & " P.idContatto, "
        sql = sql & vbCrLf & " P.NomeSocietà  + ' ' + p.Badge as nomesocietà"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " contatti AS P where (not idtipoanagrafica = 1 and not idtipoanagrafica = 8 and not idtipoanagrafica =17 and not idtipoanagrafica=18) "
        sql = sql & vbCrLf & " order by "
        sql = sql & vbCrLf & " P.NomeSocietà  + ' ' + p.Badge "

        ' The contact combo is filled from the query that StringaPartners returns, so sql holds
        ' that query at the moment CaricaCB runs.
        sql = StringaPartners()
        CaricaCB(TRPDcContatto, sql, "nomesocietà", "idcontatto")

        '*** POPOLA LE VARIABILI
        I_PD_adj.ViewTabPage3()

        If IsNt(TRPIddate.Text) Then TRPIddate.Text = Today

        TRPIddate.Focus()
        '*** END
    End Sub

    ''' <summary>
    ''' The transfer account is read again from F_ContoInvii before the reset, and then again when
    ''' the reload calls the Enter handler.
    ''' </summary>
    Private Sub CmdClean3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdClean3.Click

        On Error Resume Next
        TRC_ContoTransfers = F_ContoInvii()

        PD_ProgR = 0
        PD_SedeCom = 0
        PD_SedeAmm = 0
        PD_Val = 0
        TRPAzzeraI_Pd()

        TP3Done = False
        TabPage3_Enter(Me, eventArgs)


        TRPIddate.Focus()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Lazy loader for page 4. Unlike most pages, a repeat entry also puts focus on the date field.
    ''' </summary>
    Private Sub TabPage4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TabPage4.Enter


        On Error Resume Next
        If TP4Done = False Then
            TP4Done = True
        Else
            I_PD_adj.ViewTabPage4()
            RALData.Focus()
            Exit Sub
        End If


        If UsaSedeAmm() = True Then
            RALDcSedeAmm.Visible = True
            RALLabel29.Visible = True
        Else
            RALDcSedeAmm.Visible = False
            RALLabel29.Visible = False
        End If

        CaricaCB(RALDcSedeAmm, "Select * FROM elencosedi order by città", "Città", "idsede")
        CaricaCB(RALDcSede, "Select * FROM elencosedi order by città", "Città", "idsede")
        RALCarica_Conti()
        CaricaCB(RALDcProgetto, "SELECT ID, titolobreve FROM progetti  where chiuso=0 or chiuso is null  ORDER BY titolobreve", "TitoloBreve", "id")

        'apertura cdcontatti
        sql = "SELECT  "
        ' Contacts here include the city in the shown label. Only registry types 2, 3, 5, 10 and
        ' 19 are listed.
        sql &= vbCrLf & " IdContatto, "
        sql &= vbCrLf & " NomeSocietà + ' ' + Città + ' ' + Badge as nomesocietà "
        sql &= vbCrLf & " FROM contatti "
        sql &= vbCrLf & " Where "
        sql &= vbCrLf & " (IdTipoAnagrafica = 2 OR IdTipoAnagrafica = 3 "
        sql &= vbCrLf & " Or IdTipoAnagrafica = 5  Or IdTipoAnagrafica = 10 Or IdTipoAnagrafica = 19) "
        sql &= vbCrLf & " ORDER BY NomeSocietà  + ' ' +Città + ' ' + Badge"

        CaricaCB(RALDcContatto, sql, "nomesocietà", "idcontatto")

        'apertura cdValuta
        CaricaCB(RALDcValuta, "SELECT Id, Descrizione FROM Valute  ORDER BY Descrizione", "Descrizione", "Id")

        RALCarica_Conti()

        '*** POPOLA LE VARIABILI
        RALVisualizza()
        I_PD_adj.ViewTabPage4()

        If IsNt(RALData.Text) Then RALData.Text = Today
        RALData.Focus()
        '*** END
    End Sub

    ''' <summary>
    ''' RALAzzera clears the page's own state; the forced reload then refills its combos.
    ''' </summary>
    Private Sub CmdClean4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdClean4.Click

        On Error Resume Next

        RALAzzera()

        TP4Done = False
        TabPage4_Enter(Me, eventArgs)

        RALData.Focus()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Page 5 loads no combos of its own: the first entry only fills empty dates and refreshes the
    ''' view.
    ''' </summary>
    Private Sub TabPage5_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TabPage5.Enter


        On Error Resume Next
        If TP5Done = False Then
            TP5Done = True
        Else
            I_PD_adj.ViewTabPage5()
            Exit Sub
        End If


        'carica le date 
        If IsNt(Data.Text) Then Data.Text = Today
        If IsNt(Data_report.Text) Then Data_report.Text = Today

        '*** POPOLA LE VARIABILI
        I_PD_adj.ViewTabPage5()
        '*** END

    End Sub

    ''' <summary>
    ''' Resets page 5 and empties the temporary table whose name is templgg plus nomepc. The delete
    ''' has no WHERE clause, so every row in that table goes.
    ''' </summary>
    Private Sub CmdClean5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdClean5.Click

        Me.Cursor = System.Windows.Forms.Cursors.Default

        On Error Resume Next

        sql = "delete  FROM templgg" & nomepc
        cn.Execute(sql)

        PD_ProgR = 0
        PD_SedeCom = 0
        PD_SedeAmm = 0
        PD_Val = 0
        PD_Conto = 0
        PD_Contatto = 0

        Frame2.Enabled = True

        DataGrid2.Visible = True
        Check3.CheckState = 0

        I_PD_Adj.RidimensionaBasePD(DataGrid2)

        Nrmov.Text = ""
        Description.Text = ""
        Ref_Nr.Text = ""

        Eurodepositi.Text = "0,00"
        Europrelievi.Text = "0,00"
        ImportoDepositi.Text = "0,00"
        ImportoPrelievi.Text = "0,00"
        N_Badge = ""

        ' The report date is copied from the movement date before Calcola_balance recomputes the
        ' shown balance.
        Data_report.Text = Data.Text

        Calcola_balance()
        DcProgetto.Enabled = True
        ' The project combo is re-enabled and given the system window-background colour, so it
        ' looks editable again.
        DcProgetto.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)

        I_PD_adj.ViewTabPage5()

        DcProgetto.Text = ""
        DcProgetto.Focus()

        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Lazy loader for page 6. PD_Cinvio is read again from F_ContoInvii on repeat entries too, not
    ''' only on the first load.
    ''' </summary>
    Private Sub TabPage6_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TabPage6.Enter

        On Error Resume Next

        If TP6Done = False Then
            TP6Done = True
        Else
            PD_Cinvio = F_ContoInvii()
            I_PD_adj.ViewTabPage6()
            Exit Sub
        End If


        If UsaSedeAmm() = True Then
            ComboSedeAmmIDP.Visible = True
            Label24IDP.Visible = True
        Else
            ComboSedeAmmIDP.Visible = False
            Label24IDP.Visible = False
        End If


        'apertura cdcontatti
        On Error Resume Next
        CaricaCB(IDPDcContatto, "SELECT  IdContatto, NomeSocietà FROM contatti where idtipoanagrafica = 8 AND NOT Chiuso = 1 ORDER BY NomeSocietà", "nomesocietà", "idcontatto")
        CaricaCB(DcProgettoIDP, "SELECT ID,titolobreve, Description, Type, Number FROM progetti  where chiuso=0 or chiuso is null  ORDER BY Titolobreve", "TitoloBreve", "id")
        'apertura cdValuta

        sql = StringaDcValute()
        CaricaCB(IDPDcValute, sql, "descrizione", "id")
        CaricaCB(ComboSedeAmmIDP, "Select * FROM elencosedi order by città", "Città", "idsede")
        CaricaCB(ComboSedeIDP, "Select * FROM elencosedi order by città", "Città", "idsede")

        ' This filter drops accounts whose report code ends in ".0" or ".00".
        Stringa = " and not (contoreport Like '%.0') " _
                  & " and not (contoreport Like '%.00')"

        sql = "select "
        sql = sql & vbCrLf & " conti.IdConto, "
        sql = sql & vbCrLf & " conti.NomeConto + ' ' + conti.contoreport as nomeconto"

        sql = sql & vbCrLf & " FROM conti "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & "( "
        sql = sql & StringaFinCash()
        sql = sql & vbCrLf & ")  " & Stringa
        sql = sql & vbCrLf & " ORDER BY  conti.NomeConto + ' ' + conti.contoreport "

        ' The bank combo is filled from the query that StringaBancaLoco builds for the current
        ' PD_SedeCom, so sql holds that query when CaricaCB runs.
        sql = StringaBancaLoco(PD_SedeCom, 0)
        CaricaCB(DCBItem2IDP, sql, "nomeconto", "idconto")


        '*** POPOLA LE VARIABILI
        I_PD_adj.ViewTabPage6()

        If IsNt(IddateIDP.Text) Then IddateIDP.Text = Today

        IddateIDP.Focus()
        '*** END

    End Sub

    ''' <summary>
    ''' Resets page 6, including the transfer id and the bank and revenue accounts. The exchange
    ''' rate field goes back to "0,0000", with four decimal places.
    ''' </summary>
    Private Sub CmdClean6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdClean6.Click

        On Error Resume Next
        Me.Cursor = System.Windows.Forms.Cursors.Default

        Id_Transferhq = 0

        PD_ProgR = 0
        PD_SedeCom = 0
        PD_SedeAmm = 0
        PD_Val = 0
        PD_Contatto = 0
        PD_ContoBanca = 0
        PD_ContoRicavo = 0

        DescriptionIDP.Text = ""
        GrossBirrIDP.Text = "0,00"
        NetTransferredIDP.Text = "0,00"
        ExchangeRateIDP.Text = "0,0000"


        TP6Done = False
        TabPage6_Enter(Me, eventArgs)

        IddateIDP.Focus()

    End Sub

    ''' <summary>
    ''' Lazy loader for page 7. It fills the project, currency, both site, contact and account
    ''' lists, then refreshes the view.
    ''' </summary>
    Private Sub TabPage7_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TabPage7.Enter

        On Error Resume Next
        If TP7Done = False Then
            TP7Done = True
        Else
            I_PD_adj.ViewTabPage7()
            Exit Sub
        End If


        If UsaSedeAmm() = True Then
            AEDCSedeAmm.Visible = True
            AELabel24.Visible = True
        Else
            AEDCSedeAmm.Visible = False
            AELabel24.Visible = False
        End If

        CaricaCB(AEDcProgettoL, "SELECT ID,titolobreve FROM progetti  where chiuso =0 or chiuso is null ORDER BY Titolobreve", "titolobreve", "id")
        TblInput = "SELECT Valute.Id, Valute.Descrizione FROM Valute "
        TblInput &= " ORDER BY Valute.Descrizione"
        CaricaCB(AEDataCombo3, TblInput, "Descrizione", "id")


        CaricaCB(AEDCSede, "Select * FROM elencosedi order by città", "città", "idsede")
        CaricaCB(AEDCSedeAmm, "Select * FROM elencosedi order by città", "città", "idsede")

        ' Contacts are shown as company name plus Badge and are not filtered by registry type.
        CaricaCB(AEDcContatti, "SELECT IdContatto, NomeSocietà +' '+Badge as NomeSocietà  FROM contatti  ORDER BY NomeSocietà +' '+Badge", "nomesocietà", "idcontatto")
        AECarica_Conti()

        '*** POPOLA LE VARIABILI
        I_PD_adj.ViewTabPage7()

        If IsNt(AEIddate.Text) Then AEIddate.Text = Today

        AEIddate.Focus()
        '*** END
    End Sub

    ''' <summary>
    ''' Only the currency, contact, badge, amount and movement number are cleared here; site and
    ''' project state carry over into the forced reload.
    ''' </summary>
    Private Sub CmdClean7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdClean7.Click

        On Error Resume Next

        PD_Val = 0
        AEGrossbirr.Text = "0,00"
        AENrMov.Text = ""
        PD_Contatto = 0
        N_Badge = ""


        TP7Done = False
        TabPage7_Enter(Me, eventArgs)

        AEIddate.Focus()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub


End Class
