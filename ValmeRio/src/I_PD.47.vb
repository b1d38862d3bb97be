' Drives keyboard-led entry on the I_PD form. Enter or Tab in a field checks it and moves focus
' onward, from the contact to the envelope date, the sites, the item and the amounts, ending at
' the save button. The working values live in shared PD_ fields (contact, project, commercial and
' administrative site, accounts, currency), which the handlers read and write while the controls
' only display them. CaricaValore turns a site id into its city name for display.
' BPLCommand2_Click rechecks the required values in a fixed order and only then registers, prints
' and resets for the next contact; BPLErrore_Dati carries failure between those checks and
' BPLRegistra.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class I_PD
    Inherits System.Windows.Forms.Form
    ' Gestione Inserimento Distinte dei Professionisti
    ' ---------------------------------------------------------------------------

    Private Sub BPLDCSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPLDCSede.Enter
        Dim x As Object
        ' PD_SedeCom is set to zero when IsNothing.IsNt reports it, so the comparison with 1
        ' further down works on a number.
        If IsNothing.IsNt(PD_SedeCom) Then
            PD_SedeCom = 0.0#
        End If
        If Not IsNothing.IsNt(PD_ProgR) Then
            ' When the project code is above 10000001, the commercial site comes from the project
            ' rather than from the user, so the site box is locked and focus skips past it.
            If PD_ProgR > 10000001 Then
                'il progetto è di una sede commerciale, non abbiamo bisogno di chiedere la sede commerciale
                x = PD_ProgR
                ' The project is passed through x and copied back into PD_ProgR afterwards, so any
                ' change Sede_progetto makes to its argument reaches the shared field.
                PD_SedeCom = Sede_progetto(x)
                PD_ProgR = x
                ' The currency list depends on the commercial site, so it is reloaded as soon as
                ' that site is known.
                CaricaCB(BPLDcValuta, StringaCaricaValute(PD_SedeCom), "descrizione", "id")
                'Sede commerciale
                BPLDCSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
                BPLDCSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
                BPLDCSede.Enabled = False
                ' UsaSedeAmm decides whether the administrative site is asked for; otherwise it is
                ' fixed to Id_SedeGlobale and entry jumps straight to the item.
                If UsaSedeAmm() Then
                    BPLDCSedeAmm.Enabled = True
                    BPLDCSedeAmm.Focus()
                Else
                    PD_SedeAmm = Id_SedeGlobale
                    BPLDCBItem.Enabled = True
                    BPLDCBItem.Focus()
                End If
                Exit Sub
            Else
                ' Projects at or below the threshold leave the site editable, defaulting to
                ' Id_SedeGlobale when nothing was chosen yet.
                If IsNothing.IsNt(PD_SedeCom) Then PD_SedeCom = Id_SedeGlobale
                BPLDCSede.BackColor = System.Drawing.ColorTranslator.FromOle(&H80000005)
                BPLDCSede.Enabled = True
                BPLDCSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
            End If
        End If
        ' An administrative site still at 1 follows a commercial site other than 1; for example,
        ' SedeCom 3 with SedeAmm 1 leaves SedeAmm 3.
        If PD_SedeCom > 1 And PD_SedeAmm = 1 Then PD_SedeAmm = PD_SedeCom
        'Sede commerciale
        BPLDCSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
        'Sede amministrativa
        BPLDCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
        ' Selecting the whole text lets the next keystroke overwrite the city name.
        With BPLDCSede
            .Select(0, Len(BPLDCSede.Text))
        End With
    End Sub
    Private Sub BPLDCSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles BPLDCSede.KeyPress
        ' Only Enter (13) and Tab (9) are handled; marking them Handled stops the control's
        ' default processing of the key.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            ' With no commercial site chosen, the key does nothing and focus stays here.
            If Not IsNothing.IsNt(PD_SedeCom) Then
                BPLDCSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
                If UsaSedeAmm() Then
                    BPLDCSedeAmm.Enabled = True
                    BPLDCSedeAmm.Enabled = True
                    BPLDCSedeAmm.Focus()
                Else
                    PD_SedeAmm = Id_SedeGlobale
                    BPLDCBItem.Enabled = True
                    BPLDCBItem.Enabled = True
                    BPLDCBItem.Focus()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Leaving the commercial site rechecks the dates and can re-derive the sites, because the
    ''' project or dates may have changed since the site was entered.
    ''' </summary>
    Private Sub BPLDCSede_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPLDCSede.Leave
        Dim x As Object
        ' A missing project sends focus back to the project box before any other check.
        If IsNothing.IsNt(PD_ProgR) Then
            BPLDCProgetto.Focus()
        Else
            If UsaSedeAmm() Then
                BPLDCSedeAmm.Enabled = True
            Else
                PD_SedeAmm = Id_SedeGlobale
                BPLDCBItem.Enabled = True
            End If

            ' The envelope date is checked before the report date; the first one failing takes
            ' focus and sets BPLErrore_Dati for the save routine.
            If Not IsDate(BPLDatabusta.Text) Or IsNothing.IsNt(BPLDatabusta.Text) Then
                MsgBox(S_WrongDate)
                BPLDatabusta.Focus()
                BPLErrore_Dati = True
                Cursor = System.Windows.Forms.Cursors.Default
            Else
                If Not IsDate(BPLDataReport.Text) Or IsNothing.IsNt(BPLDataReport.Text) Then
                    MsgBox(S_WrongDate)
                    BPLDataReport.Focus()
                    BPLErrore_Dati = True
                    Cursor = System.Windows.Forms.Cursors.Default
                Else
                    ' ControllaDate is given the current project and commercial site; when it
                    ' fails, the handler exits before the sites are derived or the custom checks
                    ' run.
                    If Not ControllaDate(CDate(BPLDatabusta.Text), CDate(BPLDatabusta.Text), PD_ProgR, PD_SedeCom) Then
                        MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                        BPLDatabusta.Focus()
                        Exit Sub
                    End If
                    BPLDCSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
                    If IsNothing.IsNt(PD_SedeCom) Then
                        PD_SedeCom = Id_SedeGlobale
                    End If
                    ' Same rule as on entry: a project above 10000001 dictates the commercial
                    ' site, and the administrative site is filled from it only when still empty.
                    If PD_ProgR > 10000001 Then
                        'il progetto è di una sede commerciale, non abbiamo bisogno di chiedere la sede commerciale
                        x = PD_ProgR
                        PD_SedeCom = Sede_progetto(x)
                        PD_ProgR = x
                        'ricaricato il progetto si cambia anche il permesso
                        If IsNothing.IsNt(PD_SedeAmm) Then
                            x = PD_ProgR
                            PD_SedeAmm = Sede_progetto(x)
                            PD_ProgR = x
                        End If
                    End If
                    ' BPLControlliPersonalizzati runs after both sites are settled and before
                    ' their city names are refreshed.
                    BPLControlliPersonalizzati()
                    'Sede commerciale
                    BPLDCSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
                    'Sede amministrativa
                    BPLDCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' SelectedValue holds the site id and the displayed text is rebuilt from the selected item; a
    ''' null selection leaves PD_SedeAmm unchanged.
    ''' </summary>
    Private Sub BPLDCSedeAmm_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles BPLDCSedeAmm.SelectionChangeCommitted
        If BPLDCSedeAmm.SelectedValue Is Nothing Then Exit Sub
        PD_SedeAmm = BPLDCSedeAmm.SelectedValue
        BPLDCSedeAmm.Text = BPLDCSedeAmm.GetItemText(BPLDCSedeAmm.SelectedItem)
        If Not IsNothing.IsNt(PD_SedeAmm) Then
            BPLDCBItem.Enabled = True
            BPLDCBItem.Focus()
        End If
    End Sub
    Private Sub BPLDCSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPLDCSedeAmm.Enter
        ' Entering the administrative site defaults it to Id_SedeGlobale, and its city is shown
        ' only when UsaSedeAmm allows the field.
        If IsNothing.IsNt(PD_SedeAmm) Then
            PD_SedeAmm = Id_SedeGlobale
        End If
        If UsaSedeAmm() Then BPLDCSedeAmm.Text = CaricaValore("elencosedi", "città", "idSede", PD_SedeAmm)
        With BPLDCSedeAmm
            .Select(0, Len(BPLDCSedeAmm.Text))
        End With
    End Sub
    Private Sub BPLDCSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles BPLDCSedeAmm.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            ' Without an administrative site, Enter or Tab leaves focus here; otherwise the item
            ' box is unlocked and takes focus.
            If Not IsNothing.IsNt(PD_SedeAmm) Then
                BPLDCSedeAmm.Text = CaricaValore("elencosedi", "città", "idSede", PD_SedeAmm)
                BPLDCBItem.Enabled = True
                BPLDCBItem.Focus()
            End If
        End If
    End Sub
    Private Sub BPLLoan_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPLLoan.Enter
        With BPLLoan
            .Select(0, Len(BPLLoan.Text))
        End With
    End Sub
    Private Sub BPLLoan_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPLLoan.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            ' A numeric value goes through ControllaVirgola before formatting to two decimals in
            ' the regional format; anything else becomes 0 with two decimals.
            If IsNumeric((BPLLoan.Text)) Then
                ImportoConVirgola = BPLLoan.Text
                ControllaVirgola(ImportoConVirgola)
                BPLLoan.Text = FormatNumber(ImportoConVirgola, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
            Else
                BPLLoan.Text = FormatNumber(0, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
            End If
            ' Focus always passes to the advances field, which recomputes its own value on entry.
            BPLAcconti.Focus()
        End If
    End Sub
    Private Sub BPLAcconti_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPLAcconti.Enter
        ' The advances field is recomputed on every entry and overwrites whatever was typed
        ' before.
        Dim x As Double = 0
        BPLAcconti.Text = "0,00"
        ' Empty loan or advance boxes are filled with zero first so that CDbl on them below does
        ' not fail.
        If IsNothing.IsNt(BPLLoan.Text) Then
            BPLLoan.Text = "0,00"
        End If
        If IsNothing.IsNt(BPLAdvance.Text) Then
            BPLAdvance.Text = "0,00"
        End If
        If Not IsNothing.IsNt(BPLEmolumentoNetto.Text) Then
            ' Advances are the net fee minus advance and loan; for example, 1000,00 minus 200,00
            ' minus 300,00 gives 500,00.
            BPLAcconti.Text = CDbl(BPLEmolumentoNetto.Text) + x - (CDbl(BPLAdvance.Text) + x) - (CDbl(BPLLoan.Text) + x)
        Else
            BPLAcconti.Text = "0,00"
        End If
        With BPLAcconti
            .Select(0, Len(BPLAcconti.Text))
        End With
    End Sub
    Private Sub BPLAcconti_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPLAcconti.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Same two-decimal normalisation as the loan field; after it, focus goes to the save
        ' button.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If IsNumeric((BPLAcconti.Text)) Then
                ImportoConVirgola = BPLAcconti.Text
                ControllaVirgola(ImportoConVirgola)
                BPLAcconti.Text = FormatNumber(ImportoConVirgola, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
            Else
                BPLAcconti.Text = FormatNumber(0, 2, TriState.UseDefault, TriState.UseDefault, TriState.UseDefault)
            End If
            BPLCommand2.Focus()
        End If
    End Sub

    Private Sub BPLCombo1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPLCombo1.Enter
        ' Without a contact (PD_Contatto equal to 0), this combo cannot be used and focus returns
        ' to the contact list.
        If PD_Contatto = 0 Then
            BPLDcContatti.Focus()

        End If
        On Error Resume Next
        With BPLCombo1
        End With
    End Sub
    Private Sub BPLCombo1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPLCombo1.Leave
        ' Once a contact exists, leaving the combo moves on to the envelope date.
        If PD_Contatto > 0 Then
            BPLDatabusta.Focus()
        End If
    End Sub
    Private Sub BPLCommand2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPLCommand2.Click
        Dim PD_ProgRa As Object
        Dim Control As Double
        ' The error flag is cleared first so that only the checks of this click and of BPLRegistra
        ' can set it.
        BPLErrore_Dati = False

        ' The report date is checked before the envelope date; each failed check focuses the field
        ' to fix and ends the click.
        If Not IsDate(BPLDataReport.Text) Or IsNothing.IsNt(BPLDataReport.Text) Then
            MsgBox(S_WrongDate)
            BPLDataReport.Focus()
            BPLErrore_Dati = True
            Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If

        If Not IsDate(BPLDatabusta.Text) Or IsNothing.IsNt(BPLDatabusta.Text) Then
            MsgBox(S_WrongDate)
            BPLDatabusta.Focus()
            BPLErrore_Dati = True
            Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If

        'Controlli campi obbligatori
        If IsNothing.IsNt(PD_ProgR) Then
            BPLDCProgetto.Focus()
            BPLErrore_Dati = True
            Exit Sub
        Else
            If IsNothing.IsNt(PD_ContoCp) Then
                MsgBox(S_MancaConto)
                BPLDCBItem.Enabled = True
                BPLDCBItem.Focus()
                BPLErrore_Dati = True
                Exit Sub
            Else
                'Verifica progetto collegato al contobudget
                Control = Progetto_Collegato(PD_ContoCp)
                ' A budget account tied to a project must belong to PD_ProgR; a Progetto_Collegato
                ' result of 10000001, or one IsNothing.IsNt reports, is exempt from the match.
                If Not IsNothing.IsNt(Control) And Control <> 10000001 Then
                    If Not Control = PD_ProgR Then
                        MsgBox(S_MancaConto)
                        BPLDCBItem.Enabled = True
                        BPLDCBItem.Focus()
                        BPLErrore_Dati = True
                        Exit Sub
                    End If
                End If
            End If
        End If

        ' An advances amount requires a bank account, checked on the text only and not on its
        ' value.
        If Not IsNothing.IsNt(BPLAcconti.Text) And IsNothing.IsNt(PD_ContoBanca) Then
            BPLDcBanca.Focus()
            BPLErrore_Dati = True
            Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If

        If IsNothing.IsNt(PD_Val) Then
            BPLDcValuta.Focus()
            Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If

        If IsNothing.IsNt(BPLEurodepositi.Text) Or Not IsNumeric(BPLEurodepositi.Text) Then
            BPLEurodepositi.Focus()
            Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If

        If IsNothing.IsNt(PD_Contatto) Then
            BPLDcContatti.Focus()
            Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If
        If IsNothing.IsNt(PD_ProgR) Then
            BPLDCProgetto.Focus()
            Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If

        If IsNothing.IsNt(PD_SedeCom) Then
            BPLDCProgetto.Focus()
            Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If

        If IsNothing.IsNt(PD_SedeAmm) Then
            BPLDCSedeAmm.Focus()
            Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If

        If IsNothing.IsNt(BPLCampoDes.Text) Then
            BPLCampoDes.Focus()
            Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If
        ' A report date outside the project's validity only produces a warning, and saving
        ' continues.
        PD_ProgRa = CDate(BPLDataReport.Text)
        If Not DataValiditaProgetto(PD_ProgRa, PD_ProgR) Then
            MsgBox(S_NonElDate, MsgBoxStyle.Critical)
        End If

        ' This second ControllaDate call passes 0 as the site, unlike the call in BPLDCSede_Leave,
        ' which passes PD_SedeCom.
        If Not ControllaDate(CDate(BPLDatabusta.Text), CDate(BPLDatabusta.Text), PD_ProgR, 0) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            BPLDatabusta.Focus()
            Exit Sub
        Else
            BPLErrore_Dati = False
            ' BPLRegistra may set BPLErrore_Dati; the flag is read after the progressive-number
            ' boxes are refreshed, and when it is set, the success message, printing and reset are
            ' skipped.
            Call BPLRegistra()
            LastNrPn.Text = F_lastPn()
            BPLNrPr.Text = ""
            BLNrRes.Text = ""
            Cursor = System.Windows.Forms.Cursors.Default
            If BPLErrore_Dati Then
                Exit Sub
            End If

            MsgBox(S_RegistraOk)
            Cursor = System.Windows.Forms.Cursors.AppStarting
            ' The envelope just registered is printed through Id_Busta, which is converted to
            ' Integer for CreaStampaBusta.
            Call CreaStampaBusta(CInt(Id_Busta))
            Cursor = System.Windows.Forms.Cursors.Default
            'riporto la pagina sul inizio 
            Call BPLAzzera()
            Call Close_rrcd()
            ViewTabPage12()
            BPLDcContatti.Enabled = True
            BPLDcContatti.Focus()
        End If
    End Sub

    Private Sub BPLCommand3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPLCommand3.Click
        Cursor = System.Windows.Forms.Cursors.AppStarting
        ' The receipt report is opened through AccessReport on the database at Percorso_db, with
        ' the AppStarting cursor shown while it runs.
        AccessReport(Percorso_db, "dbo_StampaRicevutaBusta", 2)
        Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub BPLDatabusta_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPLDatabusta.Enter
        On Error Resume Next
        ' An empty envelope date defaults to today and is then fully selected so typing replaces
        ' it.
        If IsNothing.IsNt(BPLDatabusta.Text) Then
            BPLDatabusta.Text = Today
        End If
        With BPLDatabusta
            .Select(0, Len(BPLDatabusta.Text))
        End With
    End Sub

    Private Sub BPLDatabusta_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPLDatabusta.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim x As Boolean
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            ' The envelope date cannot be confirmed before a contact is chosen; the message result
            ' goes to Risposta and focus returns to the contacts.
            If IsNothing.IsNt(PD_Contatto) Then
                Risposta = MsgBox(S_NonCompleto, MsgBoxStyle.Critical)
                BPLDcContatti.Focus()
                Exit Sub
            End If
            Dim TestoData As String = BPLDatabusta.Text
            ' Formatta_data normalises TestoData in place and reports success through x; on
            ' failure the raw text is left, reselected, for correction.
            Formatta_data(TestoData, x)
            If Not x Then
                With BPLDatabusta
                    .Select(0, Len(BPLDatabusta.Text))
                End With
                BPLDatabusta.Focus()
                Exit Sub
            End If
            BPLDatabusta.Text = TestoData
            ' DataDefinitivaLeggi decides whether the date is accepted; only then is the entry
            ' frame shown and prepared by BPLPrepara_inserimento.
            If Not DataDefinitivaLeggi(CDate(BPLDatabusta.Text)) Then
                MsgBox(S_WrongDate)
                BPLDatabusta.Focus()
            Else
                BPLFrame2.Visible = True
                Call BPLPrepara_inserimento()
                BPLDataReport.Enabled = True
                BPLDataReport.Focus()
                BPLCombo1.Enabled = True
                BPLDatabusta.Enabled = True
                BPLDatabusta.Focus()
                ' Of the focus moves in this branch, the last one wins, so the report date ends up
                ' focused.
                BPLDataReport.Focus()
            End If
        End If
    End Sub
    Private Sub BPLDatabusta_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPLDatabusta.Leave
        BPLDataReport.Enabled = True
    End Sub
    Private Sub BPLDcContatti_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles BPLDcContatti.SelectionChangeCommitted
        If BPLDcContatti.SelectedValue Is Nothing Then Exit Sub
        ' The contact id from the list becomes PD_Contatto; F_Badge then gets it through temp and
        ' its result is stored in N_Badge.
        PD_Contatto = BPLDcContatti.SelectedValue
        BPLDcContatti.Text = BPLDcContatti.GetItemText(BPLDcContatti.SelectedItem)
        If Not IsNothing.IsNt(PD_Contatto) Then
            Dim temp As Object = PD_Contatto
            N_Badge = F_Badge(temp)
            ' temp is copied back so that any change F_Badge makes to its argument reaches
            ' PD_Contatto before Id_Badge is taken from it.
            PD_Contatto = temp
            Id_Badge = PD_Contatto
            ' A valid contact unlocks the entry frame and moves on to the envelope date, where the
            ' data entry sequence starts.
            BPLFrame2.Enabled = True
            BPLDatabusta.Enabled = True
            BPLDatabusta.Focus()
        End If
    End Sub

End Class
