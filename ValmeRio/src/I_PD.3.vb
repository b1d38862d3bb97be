' Prepares and resets the tab pages of this form for tabs 8 to 13 and 17. Each tab's Enter handler
' uses its own TPnDone flag. On the first entry it fills the tab's combo boxes from SQL queries,
' sets office and date defaults in shared PD_* fields, and then calls the matching ViewTabPage
' routine. On later entries it only calls that routine. Each clear handler resets its tab's PD_*
' fields and controls, sets the flag back to False and calls the Enter handler directly, so the
' lists are reloaded even though focus never leaves the tab.
Partial Friend Class I_PD
    Inherits System.Windows.Forms.Form

    Private Sub TabPage8_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage8.Enter
        On Error Resume Next

        ' The flag is set before any loading, so a failure further down, which On Error Resume
        ' Next skips past, does not cause another reload on the next entry. Only a clear handler
        ' resetting the flag brings one back.
        If TP8Done = False Then
            TP8Done = True
        Else
            ViewTabPage8()
            Exit Sub
        End If

        ' The administrative-office combo and its label appear only when UsaSedeAmm returns True.
        ' The combos are filled below either way.
        If UsaSedeAmm() = True Then
            SIDcSedeAmm.Visible = True
            SILabel24.Visible = True
        Else
            SIDcSedeAmm.Visible = False
            SILabel24.Visible = False
        End If

        CaricaCB(SADcProgetto, "SELECT ID, titolobreve,Description, Type, Number FROM progetti  where chiuso=0 or chiuso is null  ORDER BY Titolobreve", "TitoloBreve", "id")
        CaricaCB(SADCCreditore, "SELECT  IdContatto, NomeSocietà + ' ' + Badge as NomeSocieta  FROM contatti WHERE NOT Chiuso = 1 ORDER BY NomeSocietà  + ' ' + Badge", "NomeSocieta", "IdContatto")
        CaricaCB(SAComboSedeAmm, "Select * FROM elencosedi order by città", "Città", "idsede")

        CaricaCB(SADcComp, "Select * FROM elencosedi order by città", "Città", "idsede")

    sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà  FROM contatti "

    If IsNt(PD_ContattoCp) = False Then
        sql = sql & vbCrLf & " where not idcontatto = " & PD_ContattoCp
    End If
    sql = sql & vbCrLf & "ORDER BY NomeSocietà  + ' ' + Badge"
    CaricaCB(ScdDcContatto2, "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà FROM contatti WHERE NOT Chiuso = 1 ORDER BY NomeSocietà + ' ' + Badge", "nomesocietà", "idcontatto")

    ' The currency query string is built once and shared by ScdDcValute and ICPDValuta.
    sql = StringaDcValute()
    CaricaCB(ScdDcValute, sql, "descrizione", "id")

    CaricaCB(ICPDValuta, sql, "descrizione", "id")
    ' Unlike the contact lists above, this query has no Chiuso filter, so SIDcContatto also lists
    ' closed contacts.
    sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as NomeSocieta  FROM contatti"

    sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
    CaricaCB(SIDcContatto, sql, "NomeSocieta", "IdContatto")

    sql = StringaDcValute()
    CaricaCB(Inc_DCValuta, sql, "descrizione", "id")
        SAPrepara_inserimento()

        Me.Cursor = System.Windows.Forms.Cursors.Default
        ScdDcValute.Enabled = True
        ScdDcValute.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)

        ' When no administrative office has been chosen, it defaults to the global office.
        If IsNt(PD_SedeAmm) = True Then
            PD_SedeAmm = Id_SedeGlobale
        End If


        ' A date already typed in is kept. Today's date is filled in only when the field is empty.
        If IsNt(SAData.Text) = True Then
            SAData.Text = Today
        End If

        ViewTabPage8()
        SADcProgetto.Focus()

    End Sub
    Private Sub CmdClean8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdClean8.Click
        ' The form is disabled while the fields are reset and re-enabled once they are done.
        Me.Enabled = False
        Me.Cursor = System.Windows.Forms.Cursors.Default

        PD_ProgR = 0
        PD_SedeCom = 0
        PD_SedeAmm = 0
        PD_Conto = 0
        PD_Contatto = 0
        ' Resets the administrative office to zero and restores it to the global office only when
        ' Id_SedeGlobale is above 1. For example, with Id_SedeGlobale = 1 it stays 0 here, and the
        ' IsNt check in TabPage8_Enter then sets it to 1.
        If Id_SedeGlobale > 1 Then
            PD_SedeAmm = Id_SedeGlobale
        End If

        SADcProgetto.Text = ""
        SAData_report.Text = ""
        SAData.Text = FormatDateTime(Now, DateFormat.ShortDate)
        ScdDCBItem.Text = ""
        ScdDescription.Text = ""

        ScdDcContatto2.Text = ""
        ScdDcValute.Text = ""

        ScdCheck3.CheckState = CheckState.Unchecked
        ScdNr_record.Text = ""

        ScdAccount.Enabled = True
        ScdAccountE.Enabled = True

        ' Amounts are written with a comma as the decimal separator, here and in the other clear
        ' handlers.
        ScdAccount.Text = "0,00"
        ScdFrame1.Visible = True
        Me.Enabled = True
        Me.Cursor = System.Windows.Forms.Cursors.Default
        SAPrepara_inserimento()
        ' The flag must be cleared before calling TabPage8_Enter. Otherwise that handler would
        ' only refresh the view and skip reloading the combos.
        TP8Done = False
        TabPage8_Enter(Me, eventArgs)
        SADcProgetto.Focus()
    End Sub
    Private Sub TabPage9_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage9.Enter
        On Error Resume Next
        If TP9Done = False Then
            TP9Done = True
        Else
            ViewTabPage9()
            Exit Sub
        End If

        If UsaSedeAmm() = True Then
            GCDcSedeAmm.Visible = True
            GCDcSedeAmm1.Visible = True
            GCLabel10.Visible = True
            GCLabel11.Visible = True
        Else
            GCDcSedeAmm.Visible = False
            GCDcSedeAmm1.Visible = False
            GCLabel10.Visible = False
            GCLabel11.Visible = False
        End If

        ' The debit and credit account lists are loaded before the project, currency and office
        ' combos. Every list is reloaded each time the flag is reset.
        GCCarica_ContiDebito()
        GCCarica_ContiCredito()

        ' GCDcProgetto and GCDcProgetto1 get the same open-project query, which also returns
        ' idsede.
        CaricaCB(GCDcProgetto, "SELECT ID,titolobreve, Description, Type, Number,idsede FROM progetti  where chiuso=0 or chiuso is null  ORDER BY Titolobreve", "TitoloBreve", "id")
        CaricaCB(GCDcProgetto1, "SELECT ID,titolobreve, Description, Type, Number,idsede FROM progetti  where chiuso=0 or chiuso is null  ORDER BY Titolobreve", "TitoloBreve", "id")

        CaricaCB(GCDC_Valuta, StringaCaricaValute(Id_SedeGlobale), "Descrizione", "id")

        ' PD_ContoAppoggio holds the same account id that F_IdContoTransitorioE supplies to the
        ' transit-account query below.
        PD_ContoAppoggio = F_IdContoTransitorioE()

        CaricaCB(GCDcSede, "Select * FROM elencosedi order by città", "Città", "idsede")

        CaricaCB(GCDcSedeAmm1, "Select * FROM elencosedi order by città", "Città", "idsede")
        CaricaCB(GCDcSede1, "Select * FROM elencosedi order by città", "Città", "idsede")
        CaricaCB(GCDcSedeAmm, "Select * FROM elencosedi order by città", "Città", "idsede")

    ' Builds a query limited to two accounts: the ids returned by F_IdContoTransitorio and
    ' F_IdContoTransitorioE. Each row is joined to its gruppicoge row, which supplies budgetitem.
    ' Both ids are concatenated straight into the SQL text.
    TblInput = "select "
    TblInput = TblInput & " IdConto, "
    TblInput = TblInput & " NomeConto + ' ' +  contoreport as nomeconto,"
    TblInput = TblInput & " IdProgetto,"
    TblInput = TblInput & " IdGruppoCoge,"
    TblInput = TblInput & " conti.IDTipoConto, "
    TblInput = TblInput & " conti.idmastro,  "
    TblInput = TblInput & " gruppicoge.budgetitem"

    TblInput = TblInput & " FROM conti "

    TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "

    TblInput = TblInput & " WHERE  "

    TblInput = TblInput & " ("
    TblInput = TblInput & " conti.idconto = " & F_IdContoTransitorio()
    TblInput = TblInput & " or "
    TblInput = TblInput & " conti.idconto = " & F_IdContoTransitorioE()
    TblInput = TblInput & " )"

    TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "

        CaricaCB(GCDcCTransitorio, TblInput, "NomeConto", "idconto")


        ViewTabPage9()

        If IsNt(IGCddate.Text) = True Then
            IGCddate.Text = Today
        End If

        IGCddate.Focus()
    End Sub
    Private Sub CmdClean9_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdClean9.Click
        On Error Resume Next
        Me.Cursor = System.Windows.Forms.Cursors.Default
        ' GCAzzera resets the tab's fields before the flag is cleared and the Enter handler
        ' reloads the lists.
        GCAzzera()
        TP9Done = False
        TabPage9_Enter(Me, eventArgs)
        IGCddate.Focus()

    End Sub

    Private Sub TabPage10_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage10.Enter
        On Error Resume Next

        If TP10Done = False Then
            TP10Done = True
            ' BP_Inizializza runs only on the first entry or after CmdClean10 clears the flag.
            ' Later entries just refresh the view.
            BP_Inizializza()
        Else
            ViewTabPage10()
            Exit Sub
        End If
        If UsaSedeAmm() = True Then
            BPComboSedeAmm.Visible = True
            BPLabel6.Visible = True
        Else
            BPComboSedeAmm.Visible = False
            BPLabel6.Visible = False
        End If

        ViewTabPage10()
        BPDcContatto.Focus()
    End Sub
    Private Sub CmdClean10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdClean10.Click
        On Error Resume Next
        Me.Cursor = System.Windows.Forms.Cursors.Default


        PD_ProgR = 0
        PD_SedeCom = 0
        PD_SedeAmm = 0
        If Id_SedeGlobale > 1 Then
            PD_SedeAmm = Id_SedeGlobale
        End If
        PD_Contatto = 0
        PD_ContoCp = 0


        ' Clears the eight IRPEF slots, PD_IPDC_Irpef0 to PD_IPDC_Irpef7, before the totals are
        ' recomputed below.
        PD_IPDC_Irpef0 = 0
        PD_IPDC_Irpef1 = 0
        PD_IPDC_Irpef2 = 0
        PD_IPDC_Irpef3 = 0
        PD_IPDC_Irpef4 = 0
        PD_IPDC_Irpef5 = 0
        PD_IPDC_Irpef6 = 0
        PD_IPDC_Irpef7 = 0

        BPNrRes.Text = ""
        PD_Descrizione = ""
        BPDcDescr.Text = ""
        ViewTabPage10()

        ' When V_vellalor is True, the NrRes field and its label are hidden after the view is
        ' refreshed.
        If V_vellalor = True Then
            NrRes.Visible = False
            Label57.Visible = False
        End If

        ' The reset runs in this order: header fields, detail, emolument total, reloading the
        ' temporary IRPEF data, IRPEF calculation and, last, the payslip total.
        BPAzzera()
        BPAzzera_dettaglio()
        BPSt_TotaleEmolumento()
        BPCaricaIrpefTemp()
        BPCalcola_irpef()

        BPTotale_busta()

        On Error Resume Next
        ' Empties the working tables for this machine. BusteTesta takes the NomePc suffix, and
        ' Tabella_Buste is used as given. Failures are ignored under On Error Resume Next.
        EseguiSqlComm("delete  FROM BusteTesta" & NomePc)
        EseguiSqlComm("delete  FROM " & Tabella_Buste)

        BTRidimensiona(BPDataGrid1)
        BPDcContatto.Enabled = True
        BPNrPr.Text = ""
        TP10Done = False
        TabPage10_Enter(Me, eventArgs)
        BPDcContatto.Focus()

    End Sub
    Private Sub TabPage11_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage11.Enter
        On Error Resume Next

        If TP11Done = False Then
            TP11Done = True
            ' Currency id 1001 is the default on first entry. CmdClean11 also sets it.
            PD_Val = 1001
            RAAzzera()
            ' RATotale_Percipienti runs both before and after RACaricaIrpefTemp. It runs again
            ' later in this handler, once the combos are loaded.
            RATotale_Percipienti()
            RACaricaIrpefTemp()
            RATotale_Percipienti()
            RARidimensionaDett()
        Else
            RADcContatti.Focus()
            ViewTabPage11()
            Exit Sub
        End If

        On Error Resume Next

        sql = "SELECT  "
        ' The two directions are added as items, and Debito is preselected.
        RACombo1.Items.Add("Debito")

        RACombo1.Items.Add("Credito")
        RACombo1.Text = "Debito"
        sql = sql & vbCrLf & " IdContatto, "
        sql = sql & vbCrLf & " NomeSocietà, "
        sql = sql & vbCrLf & " IdTipoAnagrafica "
        sql = sql & vbCrLf & " From "
        sql = sql & vbCrLf & " contatti "
        sql = sql & vbCrLf & " Where "
        ' Only contacts whose IdTipoAnagrafica is 3, 5 or 19 are listed. Rows are sorted by name,
        ' then by type.
        sql = sql & vbCrLf & " IdTipoAnagrafica = 3 "
        sql = sql & vbCrLf & " Or IdTipoAnagrafica = 5  Or IdTipoAnagrafica = 19 "
        sql = sql & vbCrLf & " ORDER BY NomeSocietà, IdTipoAnagrafica"

        CaricaCB(RADcContatti, sql, "nomesocietà", "idcontatto")

        CaricaCB(RADcSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaCB(RADcSede, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaCB(RADcProgetto, "SELECT ID, TitoloBreve,Description, Type From progetti where chiuso=0 or chiuso is null   ORDER BY titolobreve", "titolobreve", "id")

        CaricaContiIrpef()
        sql = "select "
        sql = sql & vbCrLf & " conti.IdConto, "
        sql = sql & vbCrLf & " conti.NomeConto + ' ' +  conti.contoreport as nomeconto"

        sql = sql & vbCrLf & " FROM conti "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & "( "
        ' The account filter comes from StringaFinCashItalia and is wrapped in parentheses so that
        ' it stays one condition inside the WHERE clause.
        sql = sql & StringaFinCashItalia()
        sql = sql & vbCrLf & ")  "
        sql = sql & vbCrLf & " ORDER BY  NomeConto "
        CaricaCB(RADcBanca, sql, "nomeconto", "idconto")

        RATotale_Percipienti()

        ' The commessa office name is shown only when one has already been set.
        If IsNt(PD_SedeCom) = False Then
            RADcSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
        End If

        ' The administrative office name is written into the combo only when the office was unset
        ' and has just been defaulted to the global office. An office that was already set leaves
        ' the combo text as it was.
        If IsNt(PD_SedeAmm) = True Then
            PD_SedeAmm = Id_SedeGlobale
            RADcSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
        End If

        If UsaSedeAmm() = True Then
            RADcSedeAmm.Visible = True
            RALabel6.Visible = True
        Else
            RADcSedeAmm.Visible = False
            RALabel6.Visible = False
        End If

        RAFrame1.Enabled = True
        RAFrame3.Enabled = True

        RAFrame1.Visible = True
        RAFrame3.Visible = True
        RACombo1.Visible = True
        RALabel3.Visible = True

        ViewTabPage11()
        RADcContatti.Focus()
    End Sub
    Private Sub CmdClean11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdClean11.Click
        On Error Resume Next
        ' Empties this machine's PercipientiTesta table and Tabella_Percipienti before the fields
        ' are reset.
        EseguiSqlComm("delete  from PercipientiTesta" & NomePc)
        EseguiSqlComm("delete  from " & Tabella_Percipienti)

        PD_ProgR = 0
        PD_SedeCom = 0
        PD_SedeAmm = 0
        If Id_SedeGlobale > 1 Then
            PD_SedeAmm = Id_SedeGlobale
        End If
        PD_Contatto = 0
        PD_Val = 1001

        RARidimensionaDett()
        RAAzzera()
        RAAzzera_dettaglio()

        ' The gross emolument is shown as zero in the comma-decimal format.
        RAEmLordo.Text = "0,00"

        TP11Done = False

        ' Because TP11Done is now False, TabPage11_Enter repeats the first-entry setup, including
        ' PD_Val = 1001 and RAAzzera.
        TabPage11_Enter(Me, eventArgs)
        RADcContatti.Enabled = True
        RADcContatti.Focus()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    Private Sub TabPage12_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage12.Enter
        On Error Resume Next

        If TP12Done = False Then
            TP12Done = True
            BPLAzzera()
        Else
            ViewTabPage12()
            Exit Sub
        End If

        If UsaSedeAmm() = True Then
            ' The administrative-office combo stays enabled in both branches. Only its visibility
            ' and that of its label change.
            BPLDCSedeAmm.Enabled = True
            BPLDCSedeAmm.Visible = True
            BPLLabel15.Visible = True
        Else
            BPLDCSedeAmm.Enabled = True
            BPLDCSedeAmm.Visible = False
            BPLLabel15.Visible = False
        End If

        BPLCaricaDcProgetti()
        BPLCaricaDcSedi()
        BPLCaricaDcBanca()
        BPLCaricaDcBitem()

        ' The currency list depends on PD_SedeCom at the moment of entry. After CmdClean12 that
        ' value is 0.
        CaricaCB(BPLDcValuta, StringaCaricaValute(PD_SedeCom), "descrizione", "id")
        ' Payslip descriptions use the description column for both the displayed text and the
        ' value.
        CaricaCB(BPLCampoDes, "Select * FROM descrizione_buste_paga order by description", "description", "description")
        ' Only contacts with IdTipoAnagrafica 7 are offered here.
        CaricaCB(BPLDcContatti, "SELECT  IdContatto, NomeSocietà, IdTipoAnagrafica FROM contatti Where  IdTipoAnagrafica  = 7  ORDER BY NomeSocietà", "nomesocietà", "idcontatto")

        BPLFrame2.Enabled = True
        BPLCombo1.Enabled = True
        ViewTabPage12()
        BPLDcContatti.Focus()

    End Sub
    Private Sub CmdClean12_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdClean12.Click
        On Error Resume Next


        Me.Cursor = System.Windows.Forms.Cursors.Default


        BPLNrPr.Text = ""

        ' BPLAzzera runs here and again in TabPage12_Enter, because the flag is cleared before
        ' that handler is called.
        BPLAzzera()
        TP12Done = False


        PD_ProgR = 0
        PD_SedeCom = 0
        PD_SedeAmm = 0
        If Id_SedeGlobale > 1 Then
            PD_SedeAmm = Id_SedeGlobale
        End If

        PD_Contatto = 0

        TabPage12_Enter(Me, eventArgs)
        BPLDcContatti.Enabled = True
        BPLDcContatti.Focus()


    End Sub
    Private Sub TabPage13_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage13.Enter
        On Error Resume Next

        If TP13Done = False Then
            TP13Done = True
            ' On first entry the handler resets the contact, state, creditor and currency fields.
            ' It then empties this machine's TempLggBusta table before BP24_InizializzaBusta and
            ' BP24Azzera run.
            Stringa = Id_LinguaClient
            BP24Command5.Visible = True

            PD_Contatto = 0
            BP24_Stato = 1
            BP24_Creditore = 0

            PD_Val = 1001

            sql = "delete  from TempLggBusta" & NomePc
            cn.Execute(sql)
            BP24_InizializzaBusta()
            BP24Azzera()
        Else
            ViewTabPage13()
            Exit Sub
        End If
        ' BP24Ridimensiona runs on every full load, not only the first one.
        BP24Ridimensiona()

        If UsaSedeAmm() = True Then
            BP24Field.Visible = True
            BP24Label1.Visible = True
        Else
            BP24Field.Visible = False
            BP24Label1.Visible = False
        End If

        BP24_Ripeti = False

        ' Unlike the other tabs, both dates are set to today on every full load, even if they
        ' already hold a value.
        BP24Data.Text = Today
        BP24DataBusta.Text = Today
        BP24Saldo1.Text = "0,00"


        sql = "SELECT  "
        sql = sql & vbCrLf & "IdContatto"
        sql = sql & vbCrLf & ", NomeSocietà + ' ' + Badge as nomesocietà "
        sql = sql & vbCrLf & "From "
        sql = sql & vbCrLf & "contatti "
        ' Employees are contacts of type 4, 5, 19 or 20 that are not closed.
        sql = sql & vbCrLf & "WHERE (IdTipoAnagrafica = 4 OR IdTipoAnagrafica = 5 OR IdTipoAnagrafica = 19 OR IdTipoAnagrafica = 20) AND NOT Chiuso = 1"
        sql = sql & vbCrLf & "ORDER BY NomeSocietà + ' ' + Badge"

        CaricaCB2(BP24Dipendente, sql, "nomesocietà", "idcontatto")

        ' A project is listed if it is open or if its extension year is no earlier than last year.
        ' In a given year Y, a closed project extended into Y-1 or later still appears.
        CaricaCB2(BP24DcProgetto, "SELECT ID,TitoloBreve From progetti Where Chiuso = 0 OR (year(IdDateProroga)>= year(GETDATE())-1) ORDER BY Titolobreve", "TitoloBreve", "id")
        CaricaCB2(BP24ComboSede, "Select * from elencosedi order by città", "Città", "idsede")

        CaricaCB2(BP24Field, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaCBValute2(BP24DcValuta)

        ' Every non-closed contact except those of type 7 can be chosen as creditor.
        CaricaCB2(BP24_DcCreditore, "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà From contatti WHERE NOT IdTipoAnagrafica = 7 AND NOT Chiuso = 1 ORDER BY NomeSocietà + ' ' + Badge", "nomesocietà", "idcontatto")

        ' Lists only the states that have at least one office. Grouping by IdStato and DescStato
        ' gives one row per state, however many offices it has.
        sql = "SELECT "
        sql = sql & vbCrLf & "Stati.IdStato"
        sql = sql & vbCrLf & ", DescStato "
        sql = sql & vbCrLf & "FROM stati"
        sql = sql & vbCrLf & "INNER JOIN ElencoSedi On Elencosedi.idStato= Stati.IdStato"

        sql = sql & vbCrLf & " GROUP BY "
        sql = sql & vbCrLf & "Stati.IdStato"
        sql = sql & vbCrLf & ", DescStato "
        sql = sql & vbCrLf & " order by descstato"

        CaricaCB(DcStati, sql, "descstato", "idStato")

        ' With CheckLoco checked and a project set, the commessa office comes from the project and
        ' the administrative office copies it. Without a project, both fall back to the global
        ' office. Either way, only unset values are replaced.
        If CheckLoco.Checked = True Then

            ' IsNt treats a zero left by BP24Command5 as unset, so the office is filled in
            ' below.
            If IsNt(PD_ProgR) = False Then
                If IsNt(PD_SedeCom) = True Then
                    PD_SedeCom = F_SedeProgetto(PD_ProgR)
                End If
                If IsNt(PD_SedeAmm) = True Then
                    PD_SedeAmm = PD_SedeCom
                End If

            Else

                If IsNt(PD_SedeCom) = True Then
                    PD_SedeCom = Id_SedeGlobale
                End If
                If IsNt(PD_SedeAmm) = True Then
                    PD_SedeAmm = Id_SedeGlobale
                End If

            End If


        Else
            ' When CheckLoco is unchecked, both offices fall back to the global office if unset,
            ' and BP24_Stato is set to 1.
            BP24_Stato = 1


            If IsNt(PD_SedeCom) = True Then
                PD_SedeCom = Id_SedeGlobale
            End If
            If IsNt(PD_SedeAmm) = True Then
                PD_SedeAmm = Id_SedeGlobale
            End If
        End If


        ViewTabPage13()
        BP24Data.Focus()
        Exit Sub
err_gestione:
        MsgBox(Err.Description)
        SalvaInTxtComando(sql)
        Resume Next
        BP24Data.Focus()


    End Sub
    Private Sub BP24Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BP24Command5.Click
        On Error Resume Next
        Me.Cursor = System.Windows.Forms.Cursors.Default

        BP24BNrMov.Text = ""
        PD_ProgR = 0
        ' The administrative office is cleared and then restored to the global office only when
        ' Id_SedeGlobale is above 1, as in the other clear handlers.
        PD_SedeAmm = 0
        PD_SedeCom = 0
        PD_Val = 1001
        PD_Contatto = 0
        TP13Done = False

        If Id_SedeGlobale > 1 Then
            PD_SedeAmm = Id_SedeGlobale
        End If
        BP24Azzera()
        ' The currency combo shows the Descrizione of currency id 1001 from Valute before the tab
        ' is reloaded.
        BP24DcValuta.Text = CaricaValore("Valute", "Descrizione", "id", PD_Val)

        TabPage13_Enter(Me, eventArgs)
        BP24Data.Focus()
    End Sub

    Private Sub TabPage17_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabPage17.Enter

        ' The three account ids are reset only on the first entry. The error handler starts after
        ' this block, so errors here are not skipped.
        If TP17Done = False Then
            TP17Done = True
            PD_ContoD = 0
            PD_ContoCp = 0
            PD_ContoSpese = 0
        Else
            ViewTabPage17()
            Exit Sub
        End If

        On Error Resume Next

        If UsaSedeAmm() = True Then
            ACVComboSedeAmm.Visible = True
            ACVLabel10.Visible = True
        Else
            ACVComboSedeAmm.Visible = False
            ACVLabel10.Visible = False
        End If

        ' Accounts are loaded before the project, office and currency combos.
        AVCCarica_Conti()
        CaricaCB(ACVDcProgetto, "SELECT ID,titolobreve, Description, Type, Number FROM progetti  where chiuso=0 or chiuso is null  ORDER BY Titolobreve", "TitoloBreve", "id")

        CaricaCB(ACVComboSedeAmm, "Select * FROM elencosedi order by città", "Città", "idsede")

        CaricaCB(ACVComboSede, "Select * FROM elencosedi order by città", "Città", "idsede")
        sql = StringaDcValute()
        CaricaCB(ACVDcValuta, sql, "descrizione", "id")


        ViewTabPage17()

        ' A date already entered is kept. Today's date is used only when the field is empty.
        If IsNt(ACVIddate.Text) = True Then
            ACVIddate.Text = Today
        End If

        ACVIddate.Focus()
    End Sub
    Private Sub CmdClean17_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdClean17.Click
        On Error Resume Next
        AVCAzzera()
        ' Resetting the flag makes TabPage17_Enter clear the three account ids and reload every
        ' list.
        TP17Done = False
        TabPage17_Enter(Me, eventArgs)
        ACVIddate.Focus()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

End Class
