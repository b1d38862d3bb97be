' Event handlers for a form that records a transfer in another currency, with bank charges, an
' amount in euro and an exchange difference, tied to a project, a site and an administrative site.
' Choosing a project in DcProgetto fixes the site: ids above 10000001 take the site from
' Funzioni.Sede_progetto, other ids fall back to Identificasede.Id_SedeGlobale, and the
' administrative site copies the site whenever IsNt holds for it. Leaving DcProgetto loads the
' transfer accounts and the currency list for that site, so a project has to be chosen before the
' currencies. Enter or Tab in the numeric fields formats them to two decimals and moves focus
' along a fixed route, and the shared fields C_SedeC, C_SedeAmm and C_ProgettoRendiconto carry the
' choices from one handler to the next.
Imports VB = Microsoft.VisualBasic
Partial Friend Class TransfersHQCambiaValutaIE
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Becomes visible only when a project above 10000001 is committed and UsaSedeAmm returns true;
    ''' DcProgetto_Leave checks this visibility to decide where focus goes.
    ''' </summary>
    Public WithEvents ComboSedeAmm As System.Windows.Forms.ComboBox
    Public WithEvents ComboSede As System.Windows.Forms.ComboBox
    Public WithEvents DcProgetto As System.Windows.Forms.ComboBox
    Public WithEvents received As System.Windows.Forms.TextBox
    Public WithEvents DcProgetto1 As System.Windows.Forms.ComboBox
    ''' <summary>
    ''' Enter (13) or Tab (9) confirms the amount; any other key passes through unchanged.
    ''' </summary>
    Private Sub AmountInCurrency_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AmountInCurrency.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNumeric(AmountInCurrency.Text) Then
                ' When IsNt holds for the text, focus stays here and nothing is formatted or
                ' calculated.
                If IsNt(AmountInCurrency.Text) Then
                    AmountInCurrency.Focus()
                Else
                    Dim Numero_Formattato As String = AmountInCurrency.Text
                    ' The text is passed through ControllaVirgola before FormatNumber rounds it to
                    ' two decimals.
                    ControllaVirgola(Numero_Formattato)
                    AmountInCurrency.Text = FormatNumber(Numero_Formattato, 2)
                    ' The calculation needs a valid date, so an invalid one sends focus back to
                    ' Iddate and skips the recalculation.
                    If Not IsDate(Iddate.Text) Then
                        Iddate.Focus()
                    Else
                        ' Check1 chooses the method: checked runs Calcola_Lifo, unchecked runs
                        ' Calcola_Tasso.
                        If Check1.CheckState = 1 Then Calcola_Lifo() Else Calcola_Tasso()
                        ' The amount is checked again after the calculation, and focus moves on to
                        ' NetTransferred only when IsNt does not hold for it.
                        If IsNt(AmountInCurrency.Text) Then AmountInCurrency.Focus() Else NetTransferred.Focus()
                    End If
                End If
            Else
                ' Non-numeric input is fully selected so the next keystroke replaces it.
                With AmountInCurrency
                    .Select(0, VB.Len(.Text))
                End With
                AmountInCurrency.Focus()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Selects the whole value on entry so typing overwrites it.
    ''' </summary>
    Private Sub Bankcharges_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Bankcharges.Enter
        With Bankcharges
            .Select(0, VB.Len(.Text))
        End With
        Bankcharges.Focus()
    End Sub

    Private Sub Bankcharges_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Bankcharges.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            ' Non-numeric charges are not rejected; they become 0,00, and focus moves to received
            ' in both cases.
            If IsNumeric(Bankcharges.Text) Then
                Dim NumeroFormattato As String = Bankcharges.Text
                ControllaVirgola(NumeroFormattato)
                Bankcharges.Text = FormatNumber(NumeroFormattato, 2)
                received.Focus()
            Else
                Bankcharges.Text = FormatNumber(0, 2)
                received.Focus()
            End If

        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Leaving the field formats it as well, so charges that were never confirmed with Enter are
    ''' still normalised before the rate is recomputed.
    ''' </summary>
    Private Sub Bankcharges_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Bankcharges.Leave
        If IsNumeric(Bankcharges.Text) Then
            Bankcharges.Text = FormatNumber(Bankcharges.Text, 2)
        Else
            Bankcharges.Text = "0,00"
        End If
        ' The rate is recomputed each time the charges field is left, whatever the charges hold.
        ' Example: 250000 / 5000 gives 50,000000. When IsNt holds for the euro amount, or it is
        ' zero, the rate is set to 1.
        If Not IsNt(CambiatiInforEuro.Text) And IsNumeric(grossbirr.Text) AndAlso CDbl(CambiatiInforEuro.Text) <> 0 Then
            xRate_C = Math.Round(grossbirr.Text / CambiatiInforEuro.Text, 6)
            ExchangeRate_C.Text = FormatNumber(xRate_C, 6)
        Else
            xRate_C = 1
            ExchangeRate_C.Text = FormatNumber(xRate_C, 6)
        End If
    End Sub
    Private Sub CambiatiInforEuro_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles CambiatiInforEuro.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        ' The modifier keys sit above the low 16 bits of KeyData, so dividing by &H10000 leaves
        ' only them, and zero means no Shift, Ctrl or Alt.
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        'eventualmente posiziona su valuta
        On Error Resume Next
        ' F10 with no modifiers fills in the euro amount from CambiUtilizza.Cambio, using the
        ' currency in DataCombo2, the gross amount and the date.
        If KeyCode = System.Windows.Forms.Keys.F10 And Shift = 0 Then
            Err.Clear()
            ' Under On Error Resume Next a failed call or conversion sets Err, and the handler
            ' exits without touching the euro amount.
            Dim xCambio As Double = CambiUtilizza.Cambio(DataCombo2.Text, CDbl(grossbirr.Text), Iddate.Text)
            If Err.Number <> 0 Then Exit Sub
            CambiatiInforEuro.Text = FormatNumber(xCambio, 2)
            ' The difference is the net transferred minus the euro amount, e.g. 1.000,00 - 980,00
            ' = 20,00.
            DiffCambioCambiati.Text = FormatNumber(CDbl(NetTransferred.Text) + 0 - (CDbl(CambiatiInforEuro.Text) + 0), 2)
        End If
    End Sub
    Private Sub Check1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.Click
        ' Both branches leave the three amount fields editable; the checkbox only switches their
        ' background colour between the two modes.
        If Check1.CheckState = 1 Then
            DiffCambioCambiati.ReadOnly = False
            DiffCambioCambiati.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
            CambiatiInforEuro.ReadOnly = False
            CambiatiInforEuro.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
            NetTransferred.ReadOnly = False
            NetTransferred.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
            DcProgetto.Focus()
        Else
            CambiatiInforEuro.ReadOnly = False
            CambiatiInforEuro.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
            DiffCambioCambiati.ReadOnly = False
            DiffCambioCambiati.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
            NetTransferred.ReadOnly = False
            NetTransferred.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
            On Error Resume Next
            DcProgetto.Focus()
            Exit Sub
            On Error Resume Next
        End If
    End Sub
    Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcProgetto.SelectionChangeCommitted
        'prende in carico amm di rendiconto
        If DcProgetto.SelectedValue Is Nothing Then Exit Sub
        C_ProgettoRendiconto = DcProgetto.SelectedValue
        DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)
        ' The first project chosen is also copied into C_progetto_Crendiconto_C while IsNt holds
        ' for it.
        If IsNt(C_progetto_Crendiconto_C) Then C_progetto_Crendiconto_C = C_ProgettoRendiconto
        DiffCambioCambiati.ReadOnly = False
        DiffCambioCambiati.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
        CambiatiInforEuro.ReadOnly = False
        CambiatiInforEuro.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
        ' Projects above 10000001 carry their own site; any other id takes the global site and
        ' leaves ComboSede white and focused so it can be changed.
        If Not IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
            Me.C_SedeC = Funzioni.Sede_progetto(C_ProgettoRendiconto)
            If IsNt(C_SedeAmm) Then C_SedeAmm = C_SedeC : ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            If Not IsNt(C_SedeC) Then
                If IsNt(C_SedeAmm) And Not IsNt(C_SedeC) Then C_SedeAmm = C_SedeC : ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            End If
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
            ' The administrative site is shown and asked for only when UsaSedeAmm is true;
            ' otherwise focus skips to the currency combo.
            If UsaSedeAmm() Then ComboSedeAmm.Visible = True : ComboSedeAmm.Focus() Else DataCombo1.Focus()
        Else
            Me.C_SedeC = Identificasede.Id_SedeGlobale
            If Not IsNt(C_SedeC) Then
                If IsNt(C_SedeAmm) And Not IsNt(C_SedeC) Then C_SedeAmm = C_SedeC : ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            End If
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
            ComboSede.Focus()
        End If
    End Sub
    Private Sub DcProgetto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Enter
        If Not IsDate(Iddate.Text) Then Iddate.Focus() : Exit Sub
        ' The date is checked against the current project and the global site before a project can
        ' be chosen; on failure the user is sent back to the date.
        If Not ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_ProgettoRendiconto, Identificasede.Id_SedeGlobale) Then MsgBox(S_WrongDate, MsgBoxStyle.Critical) : Iddate.Focus() : Exit Sub
        ' Zeroes the site so that it is set again from the project that is chosen next.
        Me.C_SedeC = 0
        DcProgetto.Select(0, VB.Len(DcProgetto.Text))
    End Sub
    Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
        If Asc(e.KeyChar) <> 13 Then Exit Sub
        ' Enter moves on only after a project has been committed.
        If IsNt(C_ProgettoRendiconto) Then Exit Sub
        On Error Resume Next
        ComboSede.Focus()
    End Sub
    Private Sub DcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto.KeyUp
        ' F8 reloads both project combos with open projects whose short title contains the typed
        ' text, e.g. typing "ac" matches every open title containing "ac".
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve from progetti"
            ' The base query has no where clause, so the filter is always joined with " where ".
            If InStr(1, sql, "where") <> 0 Then
                sql = sql & vbCrLf & " and "
            Else
                sql = sql & vbCrLf & " where "
            End If
            ' The typed text goes through Controlla_Likestringa before it is put inside the LIKE
            ' pattern.
            sql = sql & vbCrLf & " titolobreve like '%" & ModuliUniversali.Controlla_Likestringa((DcProgetto.Text)) & "%' "
            sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
            CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            CaricaCB(DcProgetto1, sql, "TitoloBreve", "id")

            On Error Resume Next
            On Error Resume Next
            ' Reloading the list clears the text, so the title of the current project is looked up
            ' again and selected.
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
            With DcProgetto
                .Select(0, VB.Len(.Text))
            End With
        End If
        ' F9 reloads both combos with every project, closed ones included, and no text filter.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve from progetti"
            sql = sql & vbCrLf & "    order by titolobreve"
            CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            CaricaCB(DcProgetto1, sql, "TitoloBreve", "id")

            On Error Resume Next
            On Error Resume Next
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
            With DcProgetto
                .Select(0, VB.Len(.Text))
            End With
        End If
    End Sub

    Private Sub DcProgetto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Leave
        ' Nothing is loaded when no project is set, but Visualizza and the focus move below still
        ' run.
        If Not IsNt(C_ProgettoRendiconto) Then
            DiffCambioCambiati.ReadOnly = False
            DiffCambioCambiati.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
            CambiatiInforEuro.ReadOnly = False
            CambiatiInforEuro.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
            If IsNt(C_sede_1) Then C_sede_1 = Identificasede.Id_SedeGlobale
            ' Only ids above 10000001 always read the site again; id 10000001 keeps a site already
            ' set and falls back to the global site only when IsNt holds.
            If C_ProgettoRendiconto > 10000001 Then
                Me.C_SedeC = Funzioni.Sede_progetto(C_ProgettoRendiconto)
            ElseIf C_ProgettoRendiconto = 10000001 And IsNt(C_SedeC) Then
                C_SedeC = Identificasede.Id_SedeGlobale
            End If
            If IsNt(C_SedeAmm) Then C_SedeAmm = C_SedeC
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            ' The transfer and compensation accounts are looked up again for each project, and
            ' C_idgruppo3 follows the transfer account.
            C_ContoTransfers = F_ContoTransfers()
            C_ContoCompensazioni = F_ContoCompensazioni()
            C_idgruppo3 = Conto_Collegato(C_ContoTransfers)
            Combo4.Text = CaricaValore("Conti", "NomeConto + ' ' +  contoreport", "idconto", C_ContoTransfers)
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            ' The currency list depends on C_SedeC, so it is loaded only after the site has been
            ' settled above.
            CaricaCB(DataCombo1, StringaCaricaValute(Me.C_SedeC), "descrizione", "id")

            ' From here to the end of the handler, lookup errors are skipped, so a missing
            ' currency leaves its combo text unchanged.
            On Error Resume Next
            On Error Resume Next
            If Not IsNt(C_ValutaC) Then
                DataCombo2.Text = CaricaValore("valute", "descrizione", "id", C_ValutaC)
            End If
            If Not IsNt(C_ValutaSC) Then
                DataCombo1.Text = CaricaValore("valute", "descrizione", "id", C_ValutaSC)
            End If
            On Error Resume Next
            ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If
        Visualizza()
        ' Project 10000001 lets the user pick the site; other projects keep it fixed and move
        ' focus past it.
        If C_ProgettoRendiconto = 10000001 Then
            ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
            ComboSede.Focus()
        Else
            ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
            If ComboSedeAmm.Visible Then ComboSedeAmm.Focus() Else DataCombo1.Focus()
        End If
    End Sub
    Private Sub DCBanca1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBanca1.Enter
        With DCBanca1
            DCBanca1.Select(0, VB.Len(DCBanca1.Text))
        End With
    End Sub
    Private Sub DCBanca1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBanca1.SelectionChangeCommitted

        If DCBanca1.SelectedValue Is Nothing Then Exit Sub
        ' The bank account id is stored, and C_idgruppo2 is set from the account linked to it.
        C_contobanca = DCBanca1.SelectedValue
        DCBanca1.Text = DCBanca1.GetItemText(DCBanca1.SelectedItem)
        C_idgruppo2 = Conto_Collegato(C_contobanca)
        Descrizione.Focus()
    End Sub

    Private Sub DCBanca1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBanca1.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            ' Enter or Tab leaves only once a bank account has been committed.
            If IsNt(C_contobanca) Then Exit Sub
            Descrizione.Focus()
        End If
    End Sub
    Private Sub ComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Enter
        ' For projects above 10000001 the site is reset from the project on every entry, and focus
        ' is moved on once an administrative site is known, so the site cannot be edited by hand.
        If Not IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
            Me.C_SedeC = Funzioni.Sede_progetto(C_ProgettoRendiconto)
            If IsNt(C_SedeAmm) And Not IsNt(C_SedeC) Then C_SedeAmm = C_SedeC : ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            If Not IsNt(C_SedeAmm) Then
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                If Funzioni.UsaSedeAmm Then ComboSedeAmm.Focus() Else DataCombo1.Focus()
            End If
        Else
            ' Otherwise a missing site defaults to the global one and the administrative site
            ' copies it, but a site already chosen is kept.
            If IsNt(C_SedeC) Then
                Me.C_SedeC = Identificasede.Id_SedeGlobale
                If IsNt(C_SedeAmm) Then C_SedeAmm = C_SedeC
            End If
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        End If
    End Sub
    Private Sub ComboSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSede.SelectionChangeCommitted
        If ComboSede.SelectedValue Is Nothing Then Exit Sub
        C_SedeC = ComboSede.SelectedValue
        ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)
        ' Picking a site fills the administrative site only when IsNt holds for it, so an earlier
        ' choice is never overwritten.
        If IsNt(C_SedeAmm) And Not IsNt(C_SedeC) Then C_SedeAmm = C_SedeC : ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
        If Not IsNt(C_SedeC) Then
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            If UsaSedeAmm() Then ComboSedeAmm.Focus() Else DataCombo1.Focus()
        End If
        ' Visualizza runs after every committed site change, including one where IsNt holds for
        ' the new site.
        Visualizza()
    End Sub
End Class
