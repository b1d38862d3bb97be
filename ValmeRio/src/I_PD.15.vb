' A data-entry form for one line of the daily economic journal, which the user fills in with Enter
' or Tab, each key press moving focus to the next field: date, reference, project, sites, contact,
' accounts, description, currency, gross and net amounts, then the save button. Combo handlers
' copy the chosen ids into shared PD_ variables (project, sites, contact, accounts, currency), and
' other handlers read these to decide where focus goes next. Command1IDP_Click checks those
' variables and the text boxes in a fixed order, calls AggiornaIDP_Lgg to write the row, and
' clears only the per-line fields. VisualizzaIDP_G works the other way: it fills the combos and
' labels from ids already held in the PD_ variables.
Partial Friend Class I_PD
    Inherits System.Windows.Forms.Form
    '********************************************************************
    '* Name:           basic_pd_ipd                                    **
    '* Module:         INSERIMENTI PRIMA NOTA GIORNALIERA ECONOMICA   **
    '********************************************************************

#Region "CONTO RICAVO"
    ' CI SERVONO DEI CONTI
    ' CONTO RICAVO
    Private Sub DCBItem1IDP_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcBitem1IDP.Enter
        ' CERCA IL CONTO RICAVO
        If IsNothing.IsNt((PD_ProgR)) Then Exit Sub
        ' Projects above 10000001 (for example 10000002, but not 10000001 itself) always get the
        ' account returned by Id_ContoProventiTerzi, and its name is shown. Any other project
        ' keeps whatever account is already in PD_ContoRicavo.
        If PD_ProgR > 10000001 Then
            PD_ContoRicavo = Id_ContoProventiTerzi()
            DcBitem1IDP.Text = CaricaValore("conti", "nomeconto", "idconto", PD_ContoRicavo)
        End If
        ' Selecting from 0 to the text length highlights the whole entry, so typing replaces it. A
        ' 7-character name selects characters 0 to 7.
        DcBitem1IDP.Select(0, Len(DcBitem1IDP.Text))
    End Sub
    Private Sub DCBItem1IDP_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcBitem1IDP.KeyPress
        ' ORACLE: OK
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            ' Key codes 13 (Enter) and 9 (Tab) are marked as handled, so the combo does not
            ' process them itself. Focus moves on only when a revenue account is set; otherwise it
            ' stays here.
            e.Handled = True
            ' CERCA IL CONTO RICAVO
            If IsNothing.IsNt((PD_ContoRicavo)) Then Exit Sub
            DCBItem2IDP.Focus()
        End If
    End Sub
#End Region
#Region "DcSede di competenza"
    Private Sub ComboSedeIDP_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles ComboSedeIDP.SelectionChangeCommitted
        ' SelectedValue is Nothing when no list item is chosen, and CDbl would fail on it, so the
        ' handler stops early.
        If ComboSedeIDP.SelectedValue Is Nothing Then Exit Sub
        PD_SedeCom = CDbl(ComboSedeIDP.SelectedValue)
        ComboSedeIDP.Text = ComboSedeIDP.GetItemText(ComboSedeIDP.SelectedItem)
        ' The administrative site falls back to Id_SedeGlobale when none is set. UsaSedeAmm then
        ' decides whether the administrative-site combo is visited or skipped in favour of the
        ' contact.
        If IsNothing.IsNt((PD_SedeAmm)) Then PD_SedeAmm = Id_SedeGlobale
        If UsaSedeAmm() = True Then
            ComboSedeAmmIDP.Focus()
        Else
            IDPDcContatto.Focus()
        End If
    End Sub
    Private Sub ComboSedeIDP_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeIDP.Enter
        ' For projects above 10000001 the site comes from Sede_progetto, and focus jumps straight
        ' past this combo. Otherwise the text is selected for editing.
        If IsNothing.IsNt(PD_ProgR) = False And PD_ProgR > 10000001 Then
            'CERCA DI SOSTITUIRE CON LA DEFINIZIONE DEL DC SEDE della Riga
            PD_SedeCom = Sede_progetto(
                PD_ProgR)
            PD_SedeAmm = 0
            If IsNothing.IsNt(PD_SedeAmm) Then PD_SedeAmm = Id_SedeGlobale
            ' The site's "città" column is shown as the label for the administrative site id.
            ComboSedeAmmIDP.Text = CaricaValore("elencosedi",
                                                "città",
                                                "idsede",
                                                PD_SedeAmm)
            If UsaSedeAmm() = True Then
                ComboSedeAmmIDP.Focus()
            Else
                IDPDcContatto.Focus()
            End If
        Else
            ComboSedeIDP.Select(0, Len(ComboSedeIDP.Text))
        End If
    End Sub
    Private Sub ComboSedeIDP_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeIDP.KeyPress
        'ORACLE: TOLTO DOPO AVER COPERTO I CONTI
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            ' Pressing Enter or Tab refreshes the administrative-site label, but focus leaves only
            ' when PD_SedeCom already holds a site.
            e.Handled = True
            If IsNothing.IsNt((PD_SedeAmm)) Then PD_SedeAmm = Id_SedeGlobale
            ComboSedeAmmIDP.Text = CaricaValore("elencosedi",
                                                "città",
                                                "idsede",
                                                PD_SedeAmm)
            If IsNothing.IsNt(PD_SedeCom) = False Then
                If UsaSedeAmm() = True Then
                    ComboSedeAmmIDP.Focus()
                Else
                    IDPDcContatto.Focus()
                End If
            End If
        End If
    End Sub
#End Region
#Region "DcSede Amministativa"
    Private Sub ComboSedeAmmIDP_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles ComboSedeAmmIDP.SelectionChangeCommitted
        If ComboSedeAmmIDP.SelectedValue Is Nothing Then Exit Sub
        ' The selected value is stored as a Double, matching PD_SedeCom in
        ' ComboSedeIDP_SelectionChangeCommitted, and focus moves on to the contact.
        PD_SedeAmm = CDbl(ComboSedeAmmIDP.SelectedValue)
        ComboSedeAmmIDP.Text = ComboSedeAmmIDP.GetItemText(ComboSedeAmmIDP.SelectedItem)
        If Not IsNothing.IsNt((PD_SedeAmm)) Then IDPDcContatto.Focus()
    End Sub
    Private Sub ComboSedeAmmIDP_Enter(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmmIDP.Enter
        ' With no project chosen there is nothing to fill, so focus goes directly to the contact
        ' combo.
        If IsNothing.IsNt(PD_ProgR) Then
            IDPDcContatto.Focus()
        Else
            If IsNothing.IsNt(PD_SedeAmm) Then PD_SedeAmm = Id_SedeGlobale
            ComboSedeAmmIDP.Text = CaricaValore("elencosedi",
                                                "città",
                                                "idsede",
                                                PD_SedeAmm)
            ComboSedeAmmIDP.Select(0, Len(ComboSedeAmmIDP.Text))
        End If
    End Sub
    Private Sub ComboSedeAmmIDP_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmmIDP.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            ' Focus advances only once an administrative site is set. Otherwise Enter and Tab are
            ' consumed and focus stays here.
            If Not IsNothing.IsNt(PD_SedeAmm) Then IDPDcContatto.Focus()
        End If
    End Sub
    Private Sub Command1IDP_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1IDP.Click
        ' Each check below focuses the first offending field and exits, so only one problem is
        ' reported per click. The date, project and description are checked first, without a
        ' message.
        If Not IsDate(IddateIDP.Text) Then
            IddateIDP.Focus()
            Exit Sub
        ElseIf IsNothing.IsNt(PD_ProgR) Then
            DcProgettoIDP.Focus()
            Exit Sub
        ElseIf IsNothing.IsNt(DescriptionIDP.Text) Then
            DescriptionIDP.Focus()
            Exit Sub
        End If
        '*******************************************
        '* CONTROLLO DATE          
        '*******************************************
        Dim datap As Date = IddateIDP.Text
        Dim datai As Date = IddateIDP.Text
        ' ControllaDate receives the same date twice, plus the project and the global site. If it
        ' returns False, the save stops and S_WrongDate is shown.
        If ControllaDate(
            datap,
            datai,
                        PD_ProgR,
                        Id_SedeGlobale) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            IddateIDP.Focus()
            Exit Sub
            '*******************************************
            '* CONTROLLO DATI
            '*******************************************
        ElseIf Not IsNumeric(NetTransferredIDP.Text) Then
            MsgBox(S_WrongData)
            NetTransferredIDP.Focus()
            Exit Sub
        ElseIf IsNothing.IsNt(PD_Val) Then
            MsgBox(S_WrongData)
            IDPDcValute.Focus()
            Exit Sub
        ElseIf IsNothing.IsNt(PD_Contatto) Then
            MsgBox(S_WrongData)
            IDPDcContatto.Focus()
            Exit Sub
        ElseIf Not IsNumeric(GrossBirrIDP.Text) And PD_ValCr > 1001 Then
            MsgBox(S_WrongData)
            GrossBirrIDP.Focus()
            Exit Sub
        ElseIf IsNothing.IsNt((PD_ContoRicavo)) Then
            DcBitem1IDP.Focus()
            Exit Sub
        ElseIf IsNothing.IsNt((PD_ContoBanca)) Then
            DCBItem2IDP.Focus()
            Exit Sub
        ElseIf IsNothing.IsNt((PD_Val)) Then
            IDPDcValute.Focus()
            Exit Sub
        ElseIf IsNothing.IsNt(NetTransferredIDP.Text) Then
            NetTransferredIDP.Focus()
            Exit Sub
        ElseIf IsNothing.IsNt(PD_Contatto) Then
            IDPDcContatto.Focus()
            Exit Sub
        End If
        ' The project's site is recomputed just before saving, so a project above 10000001 always
        ' saves with Sede_progetto's site, whatever the combo shows.
        If Not IsNothing.IsNt(PD_ProgR) And PD_ProgR > 10000001 Then
            'CERCA DI SOSTITUIRE CON LA DEFINIZIONE DEL DC SEDE della Riga
            PD_SedeCom = Sede_progetto(
                PD_ProgR)
        End If
        'riscrive su PRIMA NOTA GIORNALIERA ECONOMICA
        Me.Cursor = Cursors.AppStarting
        ' The cursor is set to AppStarting while AggiornaIDP_Lgg writes the row. The number in
        ' IDP_NrTr is then copied to LastNrPn, so the last saved number stays visible.
        AggiornaIDP_Lgg()
        LastNrPn.Text = IDP_NrTr.Text
        Id_Transferhq = 0
        Me.Cursor = Cursors.Default
        '***FINE SALVATAGGIO SU IPD*****
        Id_Transferhq = 0
        ' Only per-line values are cleared: contact, both accounts, description, amounts, rate and
        ' reference. The date, project, currency and sites are kept, so the next line reuses them.
        PD_Contatto = Nothing
        PD_ContoBanca = 0
        PD_ContoRicavo = 0
        DescriptionIDP.Text = ""
        GrossBirrIDP.Text = "0,00"
        NetTransferredIDP.Text = "0,00"
        ExchangeRateIDP.Text = "0,0000"
        Ref_NrIDP.Text = ""
        ViewTabPage6()
        IddateIDP.Focus()
        ' FINE OK ORACLE
    End Sub
    Private Sub IDPDcContatto_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles IDPDcContatto.KeyUp
        '*******************************************
        '* 
        '*  GESTIONE DATI CONTATTO
        '* 
        '*******************************************
        '* ricerca       
        '*******************************************
        If e.KeyCode = System.Windows.Forms.Keys.F8 And e.Shift = 0 Then 'ricerca CONTATTO
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " FROM contatti "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " nomesocietà like '%" &
                Controlla_Likestringa(IDPDcContatto.Text) & "%' "
            sql = sql & vbCrLf & " or badge like '%" &
                Controlla_Likestringa(IDPDcContatto.Text) & "%' "
            'Gestione Ricerca sul Database
            sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" &
                Controlla_Likestringa(IDPDcContatto.Text) & "%' "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            Call CaricaCB2(IDPDcContatto, sql, "nomesocietà", "idcontatto")
            ' From here to the end of the handler, errors are ignored, so a failed CaricaValore
            ' lookup leaves the typed text unchanged instead of raising.
            On Error Resume Next
            IDPDcContatto.Text = CaricaValore(
                "contatti",
                "nomesocietà",
                "idcontatto",
                PD_Contatto)
        ElseIf e.KeyCode = System.Windows.Forms.Keys.F9 And e.Shift = 0 Then 'ricerca NAS per tutti
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " FROM contatti "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            Call CaricaCB2(IDPDcContatto, sql, "nomesocietà", "idcontatto")
            On Error Resume Next
            IDPDcContatto.Text = CaricaValore(
                "contatti",
                "nomesocietà",
                "idcontatto",
                PD_Contatto)
            '*******************************************
            '* crea nuovo      
            '*******************************************
        ElseIf e.KeyCode = System.Windows.Forms.Keys.F3 And e.Shift = 0 Then
            ' F3 clears the current contact, sets RipetiIPD and resets Id_Fornitore, then opens
            ' the anagrafica form. That form's Nomesocietà is prefilled with the typed text, and
            ' this form is hidden.
            On Error Resume Next
            PD_Contatto = Nothing
            'USO DC RIFERITO AL FORNITORE
            RipetiIPD = True
            Id_Fornitore = 0
            'visualizza conto e nome del cliente
            LoadForm("anagrafica", True)
            Me.Cursor = Cursors.Default
            Anagrafica.Nomesocietà.Text = IDPDcContatto.Text
            Me.Hide()
        Else
        End If
    End Sub
    Private Sub IDPDcContatto_KeyPress(ByVal eventSender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles IDPDcContatto.KeyPress
        ' ORACLE: tolto controllo del contatto perche cliente/fornitore generico puo essere cmq nullo
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            ' The contact is checked as set before focus moves on, so Enter and Tab do nothing
            ' while no contact is chosen.
            If IsNothing.IsNt(PD_Contatto) = False Then
                DcBitem1IDP.Focus()
            End If
        End If
    End Sub
#End Region
    Private Sub IDPDcContatto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles IDPDcContatto.SelectionChangeCommitted
        If IDPDcContatto.SelectedValue Is Nothing Then Exit Sub
        ' The contact id is converted with CInt, unlike the site and currency ids, which use CDbl.
        ' Choosing a contact jumps straight to the revenue account.
        PD_Contatto = CInt(IDPDcContatto.SelectedValue)
        IDPDcContatto.Text = IDPDcContatto.GetItemText(IDPDcContatto.SelectedItem)
        DcBitem1IDP.Focus()
    End Sub
    Private Sub IDPDcContatto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles IDPDcContatto.Enter
        IDPDcContatto.Select(0, Len(IDPDcContatto.Text))
    End Sub
    Private Sub IDPDcValute_SelectionChangeCommitted(ByVal sender As Object, ByVal e As EventArgs) Handles IDPDcValute.SelectionChangeCommitted
        If IDPDcValute.SelectedValue Is Nothing Then Exit Sub
        PD_Val = CDbl(IDPDcValute.SelectedValue)
        IDPDcValute.Text = IDPDcValute.GetItemText(IDPDcValute.SelectedItem)
        ' When PD_ValCr equals 1001, the gross-amount field is skipped and focus goes directly to
        ' the net amount.
        If PD_ValCr = 1001 Then
            NetTransferredIDP.Focus()
        Else
            GrossBirrIDP.Focus()
        End If
    End Sub
    Private Sub IDPDcValute_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles IDPDcValute.Enter
        IDPDcValute.Select(0, Len(IDPDcValute.Text))
    End Sub
    Private Sub IDPDcValute_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles IDPDcValute.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            ' The Enter and Tab path tests PD_Val rather than PD_ValCr to choose between the net
            ' and gross fields.
            If PD_Val = 1001 Then
                NetTransferredIDP.Focus()

            Else
                GrossBirrIDP.Focus()

            End If
        End If
    End Sub
    Private Sub IDPDcValute_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles IDPDcValute.Leave
    End Sub
    Private Sub DescriptionIDP_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DescriptionIDP.Enter
        With DescriptionIDP
            .Select(0, Len(DescriptionIDP.Text))
        End With
    End Sub
    Private Sub DescriptionIDPIDP_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DescriptionIDP.KeyPress

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            ' After the description, focus goes to the currency combo.
            IDPDcValute.Focus()
        End If
    End Sub
    Private Sub GrossbirrIDP_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GrossBirrIDP.Enter
        With GrossBirrIDP
            .Select(0, Len(GrossBirrIDP.Text))
        End With
    End Sub
    Private Sub GrossbirrIDP_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles GrossBirrIDP.KeyPress

        ' ORACLE: OK

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            ' A gross of 0 keeps focus here, so a line cannot move on with an empty gross. A valid
            ' amount is reformatted to two decimals and focus moves to the net field.
            If IsNumeric(GrossBirrIDP.Text) Then
                'calcola la somma 
                If CDbl(GrossBirrIDP.Text) = 0 Then
                    GrossBirrIDP.Focus()
                    Exit Sub
                End If
                Dim valore As String = GrossBirrIDP.Text
                ControllaVirgola(valore)
                GrossBirrIDP.Text = FormatNumber(valore, 2)
                NetTransferredIDP.Focus()
            Else
                ' cerca di accendere la spia segnalando l'errore
                With GrossBirrIDP
                    ' On non-numeric input, the whole text is selected so the user can retype it
                    ' at once.
                    .Select(0, Len(.Text))
                End With
                'controllo campi e chiusura delle variabili campi
                GrossBirrIDP.Focus()
            End If
        End If
    End Sub
    Private Sub GrossbirrIDP_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles GrossBirrIDP.Leave
        ' On leaving, a non-numeric gross becomes "0,00" and a valid one is formatted to two
        ' decimals. A non-numeric net is also reset, so later arithmetic in
        ' NetTransferredIDP_KeyPress sees numbers.
        If IsNumeric(GrossBirrIDP.Text) = False Then
            GrossBirrIDP.Text = "0,00"
        Else
            GrossBirrIDP.Text = FormatNumber(GrossBirrIDP.Text, 2)
        End If
        If IsNumeric(NetTransferredIDP.Text) = False Then NetTransferredIDP.Text = "0,00"
    End Sub
    Private Sub IddateIDP_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles IddateIDP.Enter
        ' An empty date box defaults to today's date when the box is entered.
        If IsNothing.IsNt(IddateIDP.Text) Then IddateIDP.Text = Today
        If IsNothing.IsNt(IddateIDP.Text) Then IddateIDP.Text = Today
        With IddateIDP
            .Select(0, Len(.Text))
        End With
    End Sub
    ' ORACLE: OK E LINUX
    Private Sub IddateIDP_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles IddateIDP.KeyPress

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True

            ' An empty date is not validated, and focus stays put.
            If IsNothing.IsNt(IddateIDP.Text) Then Exit Sub
            ' Formatta_data is given the typed text. Afterwards, valida decides the outcome: when
            ' True, Val_Data is written back and focus moves to the reference field; when False,
            ' the text is selected for correction.
            Val_Data = IddateIDP.Text

            'formatta la data riportando un messaggio di errore nel caso questa non sia valida
            Formatta_data(
                Val_Data,
                valida)

            If valida = False And IsNothing.IsNt(Val_Data) = False Then
                ' cerca di accendere la spia segnalando l'errore
                With IddateIDP
                    .Select(0, Len(.Text))
                End With
                IddateIDP.Focus()
            ElseIf valida Then
                'inserisce la data giusta
                IddateIDP.Text = Val_Data
                'controllo campi e chiusura delle variabili campi

                Ref_NrIDP.Focus()
            End If
        End If

    End Sub
    Private Sub NetTransferredIDP_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NetTransferredIDP.Enter
        ' ORACLE: OK
        If IsNumeric(GrossBirrIDP.Text) = False Then
            ' Both amounts are normalised to "0,00" first, so Cambio always gets a numeric gross.
            GrossBirrIDP.Text = "0,00"
        End If
        If IsNothing.IsNt(NetTransferredIDP.Text) Then
            NetTransferredIDP.Text = "0,00"
        End If
        ' Cambio converts the gross using the selected currency and the date. Any error is
        ' ignored, so the old net text stays and the selection still runs. TriState.False drops
        ' the leading zero, so 0.5 shows as ",50".
        On Error Resume Next
        ' ________________CALCOLO DEL CAMBIO
        NetTransferredIDP.Text = FormatNumber(Cambio(
            IDPDcValute.Text,
                                                      GrossBirrIDP.Text,
            IddateIDP.Text), 2, TriState.False)
        With NetTransferredIDP
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub NetTransferredIDP_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NetTransferredIDP.KeyPress

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True

            ' A numeric net is formatted to two decimals, the save button is enabled and focused.
            ' Otherwise the net becomes 0 formatted to two decimals.
            If IsNumeric(NetTransferredIDP.Text) Then
                'inserisce la calcolo della somma
                Dim valore As String = NetTransferredIDP.Text
                ControllaVirgola(valore)
                NetTransferredIDP.Text =
                    FormatNumber(valore, 2)
                Command1IDP.Enabled = True
                Command1IDP.Focus()
            Else
                NetTransferredIDP.Text = FormatNumber(0, 2)

            End If

            ' The rate is gross divided by net, rounded to six places: gross 1500 and net 1000
            ' give 1.5, shown with six decimals. When PD_ValCr is not above 1001, the gross resets
            ' to zero and the rate to 1.
            If IsNothing.IsNt((NetTransferredIDP.Text)) = False And PD_ValCr > 1001 Then
                PD_xRate = Math.Round((GrossBirrIDP.Text / NetTransferredIDP.Text),
                                                              6)
                ExchangeRateIDP.Text =
            FormatNumber(PD_xRate, 6)
            Else
                GrossBirrIDP.Text = "0,00"
                ExchangeRateIDP.Text = FormatNumber(1, 6)
            End If
            'VIRGOLA
        End If
    End Sub
    Private Sub Ref_NrIDP_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Ref_NrIDP.KeyPress

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            ' After the reference number, focus returns to the project combo, continuing the Enter
            ' and Tab sequence that began at the date.
            DcProgettoIDP.Focus()
        End If
    End Sub
    '********************************************************************
    '* Name:           VisualizzaIDP_G                                 **
    '* Module:         EVENTI DATABASE MICROSOFT ACCESS
    '********************************************************************
    Private Sub VisualizzaIDP_G()
        ' Errors anywhere in this routine are ignored, so a failed lookup still lets the cursor
        ' reset to Default at the end.
        On Error Resume Next
        '*******************************************
        '*  INSERISCE NELLE DC I CAMPI RELATIVI          
        '*******************************************
        Me.Cursor = Cursors.AppStarting

        'apre dc progetto'
        DcProgettoIDP.Text = CaricaValore(
            "progetti",
            "titolobreve",
            "id",
            PD_ProgR)
        ' The project's Leave handler is called directly with a fresh EventArgs, so its follow-up
        ' logic runs as if the user had left the project field.
        DcProgettoIDP_Leave(
            DcProgettoIDP, New System.EventArgs())

        'CONTI
        CaricaIDP_Conti()
        'CERCA DI SOSTITUIRE CON LA DEFINIZIONE DEL DC SEDE della Riga
        'se la sede è attiva cerca la sede centrale
        'la cosa riguarda il filtro di ricerca
        If IsNothing.IsNt(PD_SedeCom) = False Then
            If IsNothing.IsNt(PD_SedeAmm) Then PD_SedeAmm = Id_SedeGlobale
            ComboSedeAmmIDP.Text = CaricaValore(
                "elencosedi",
                "città",
                "idsede",
                PD_SedeAmm)
            ComboSedeIDP.Text = CaricaValore(
                "elencosedi",
                "città",
                "idsede",
                PD_SedeCom)
        End If
        'VALUTE
        sql = StringaDcValute()
        ' The currency list is reloaded from StringaDcValute before the stored PD_Val is shown, so
        ' the description can match a list entry.
        CaricaCB(IDPDcValute, sql, "descrizione", "id")
        On Error Resume Next
        IDPDcValute.Text = CaricaValore(
            "valute",
            "descrizione",
            "id",
            PD_Val)
        Me.Cursor = Cursors.Default
        ' FINE OK ORACLE
    End Sub
End Class
