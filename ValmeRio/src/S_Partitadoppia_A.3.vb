' Handles the focus and key events of a double-entry posting form. The form links an account
' (DCBItem), a contact (DataCombo2), a competence site and an administrative site, and also holds
' invoice date and number fields. The handlers share module-level state such as C_Conto,
' C_IdGruppo_1, C_Contatto, Id_Badge, N_Badge, C_SedeCompetenza and Id_SedeAmm, and they mostly
' reload combo text from those ids. Focus moves from site to administrative site or account, then
' from account to contact, then to Description, so the account chosen first decides how the
' contact list is built. When the account neither uses badges nor passes IdContoLeggi, the contact
' values are cleared and the contact step is skipped.
Option Strict Off
Option Explicit On
Partial Friend Class S_Partitadoppia_A
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These are declared WithEvents so that the Handles clauses below can bind DataFattura and
    ''' ComboSede; the other fields are only read, written or focused by these handlers.
    ''' </summary>
    Public WithEvents DataFattura As System.Windows.Forms.TextBox
    Public WithEvents NumeroFattura As System.Windows.Forms.TextBox
    Public WithEvents Ref_Nr As System.Windows.Forms.TextBox
    Public WithEvents ComboSedeAmm As System.Windows.Forms.ComboBox
    Public WithEvents ComboSede As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Rebuilds the contact list each time the combo gains focus, with the query chosen from the
    ''' current account. Badge accounts list every contact labelled name plus badge. Other accounts
    ''' append the F_IdTipo filter when IdContoLeggi accepts the account and its group. With no
    ''' account, the full list is loaded.
    ''' </summary>
    Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter
        If Not IsNothing.IsNt(C_Conto) Then
            If F_UsaBadge(C_Conto) Then
                sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà  From contatti ORDER BY NomeSocietà  + ' ' + Badge"
                Call CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")
                ' The contact shown is picked in priority order: first a known badge number, then
                ' a current contact id, then P_BadgeOri, in which case the badge id is taken from
                ' C_fornitore_2.
                If Not IsNothing.IsNt(N_Badge) Then
                    ' The label is looked up by badge rather than by id, so this works when only
                    ' N_Badge is known.
                    DataCombo2.Text = CaricaLikeValore("contatti", "NomeSocietà  + ' ' + Badge", "badge", N_Badge)
                ElseIf Not IsNothing.IsNt(C_Contatto) Then
                    Id_Badge = C_Contatto
                    N_Badge = F_Badge(Id_Badge)
                    DataCombo2.Text = CaricaValore("contatti", "nomesocietà + ' ' + badge", "idcontatto", C_Contatto)
                ElseIf Not IsNothing.IsNt(P_BadgeOri) Then
                    Id_Badge = C_fornitore_2
                    N_Badge = F_Badge(Id_Badge)
                    DataCombo2.Text = CaricaLikeValore("contatti", "NomeSocietà  + ' ' + Badge", "badge", N_Badge)
                End If
            Else
                ' IdContoLeggi receives the account and its group through the shared passaggio
                ' variables, and every handler here sets them just before the call.
                Variabile_passaggio = C_Conto
                Variabile_passaggio1 = C_IdGruppo_1
                If Not IsNothing.IsNt(C_Conto) Then
                    DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
                End If
                sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà  From contatti"
                If IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) Then
                    sql = sql & F_IdTipo(C_Conto)
                End If
                sql = sql & vbNewLine & " ORDER BY NomeSocietà + ' ' + Badge "
                Call CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")
            End If
            ' This runs after either branch, so an already chosen contact replaces any badge-based
            ' text set above.
            If Not IsNothing.IsNt(C_Contatto) Then
                DataCombo2.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge ", "idcontatto", C_Contatto)
            End If
        Else
            Variabile_passaggio = 0
            Variabile_passaggio1 = 0
            If Not IsNothing.IsNt(C_Conto) Then
                DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
            End If
            ' No filter is applied here: every contact is listed, ordered by name plus badge.
            sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà  From contatti"
            sql = sql & vbNewLine & " ORDER BY NomeSocietà + ' ' + Badge "
            Call CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")
            If Not IsNothing.IsNt(C_Contatto) Then
                DataCombo2.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge ", "idcontatto", C_Contatto)
            End If
        End If
        ' Selecting the whole text lets the first keystroke replace the shown contact.
        With DataCombo2
            .Select(0, Len(DataCombo2.Text))
        End With
    End Sub

    ''' <summary>
    ''' On Enter, the text is reloaded as the plain company name of C_Contatto, without the badge.
    ''' Focus then moves to Description, which is enabled first.
    ''' </summary>
    Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
            Description.Enabled = True
            Description.Focus()
        End If
    End Sub

    Private Sub DataCombo2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo2.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        ' KeyData divided by &H10000 leaves only the modifier bits, so Shift is zero only when no
        ' Shift, Ctrl or Alt is held. For example, Ctrl+F3 gives 2 and is ignored by these checks.
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.F3 And Shift = 0 Then
            ' F3 clears the contact and supplier ids, sets Ripeti, loads the anagrafica form and
            ' hides this form.
            Ripeti = True
            C_Contatto = 0
            Id_Fornitore = 0
            Call TreatForms.LoadForm("anagrafica", True)
            Me.Hide()
        End If
        ' Delete clears the contact, supplier and badge values along with the displayed text.
        If KeyCode = System.Windows.Forms.Keys.Delete And Shift = 0 Then
            C_Contatto = 0
            Id_Fornitore = 0
            N_Badge = 0
            Id_Badge = 0
            DataCombo2.Text = ""
        End If
        If KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then
            ' F8 narrows the list to contacts whose name, badge or combined label contain the
            ' typed text, which passes through Controlla_Likestringa before being placed between %
            ' wildcards. For example, typing ros matches any name or badge containing ros.
            sql = "SELECT  "
            sql = sql & vbNewLine & " IdContatto, "
            sql = sql & vbNewLine & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbNewLine & " From contatti "
            sql = sql & vbNewLine & " where "
            sql = sql & vbNewLine & " nomesocietà like '%" & Controlla_Likestringa(DataCombo2.Text) & "%' "
            sql = sql & vbNewLine & " or badge like '%" & Controlla_Likestringa(DataCombo2.Text) & "%' "
            sql = sql & vbNewLine & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(DataCombo2.Text) & "%' "
            sql = sql & vbNewLine & " ORDER BY NomeSocietà  + ' ' + Badge"
            Call CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")
            On Error Resume Next

            ' The typed search text is then replaced by the plain name of the current contact.
            DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
        End If
    End Sub

    ''' <summary>
    ''' On leaving, Saldo1 shows the Speso_budget amount with two decimals: by contact when one is
    ''' chosen, otherwise by account and project.
    ''' </summary>
    Private Sub DataCombo2_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Leave
        If Not IsNothing.IsNt(C_Conto) Then
            If Not IsNothing.IsNt(C_Contatto) Then
                Saldo1.Text = FormatNumber(Speso_budget(C_Contatto, 0, 0, 0, 0), 2)
            Else
                Saldo1.Text = FormatNumber(Speso_budget(0, C_Conto, C_progetto_2, 0, 0), 2)
            End If
        End If
        If Not IsNothing.IsNt(C_Conto) Then
            ' For badge accounts, the badge values are taken from the chosen contact and both
            ' labels are refreshed. The handler returns here, so the account is not re-derived
            ' from the contact below.
            If F_UsaBadge(C_Conto) Then
                If Not IsNothing.IsNt(C_Contatto) Then
                    Id_Badge = C_Contatto
                    N_Badge = F_Badge(Id_Badge)
                End If
                DataCombo2.Text = CaricaValore("contatti", "nomesocietà + ' ' + badge", "idcontatto", C_Contatto)
                DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
                On Error Resume Next
                Exit Sub
            End If
        End If
        ' For other accounts the chosen contact decides the account: IdContoRiLeggi gives the
        ' account, Conto_Collegato gives its linked group, and the balance is recomputed against
        ' the new account.
        If Not IsNothing.IsNt(C_Contatto) Then
            C_Conto = IdContoRiLeggi(C_Contatto)
            C_IdGruppo_1 = Conto_Collegato(C_Conto)
            DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
            If Not IsNothing.IsNt(C_Conto) Then
                If Not IsNothing.IsNt(C_Contatto) Then
                    Saldo1.Text = FormatNumber(Speso_budget(C_Contatto, 0, 0, 0, 0), 2)
                Else
                    Saldo1.Text = FormatNumber(Speso_budget(0, C_Conto, C_progetto_2, 0, 0), 2)
                End If
            End If
        End If
        ' If the resulting account neither uses badges nor passes IdContoLeggi, the contact and
        ' badge values and the text are cleared.
        If Not IsNothing.IsNt(C_Conto) Then
            Variabile_passaggio = C_Conto
            Variabile_passaggio1 = C_IdGruppo_1
            If Not F_UsaBadge(C_Conto) And Not IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) Then
                Id_Badge = 0
                C_Contatto = 0
                N_Badge = ""
                DataCombo2.Text = ""
            End If
        End If
    End Sub

    Private Sub DataFattura_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFattura.Enter
        With DataFattura
            .Select(0, Len(.Text))
        End With
    End Sub

    ''' <summary>
    ''' On Enter, Errore is read after Formatta_data to choose the next field. A valid date with an
    ''' invoice number present keeps focus here with the text selected. A valid date without a
    ''' number moves focus to Ref_Nr. On error, the text is set back from Foo and focus moves to
    ''' Ref_Nr.
    ''' </summary>
    Private Sub DataFattura_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFattura.KeyPress
        Dim Foo As String
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Errore As Boolean
        If KeyAscii = 13 Then
            Foo = DataFattura.Text
            Call Formatta_data(Foo, Errore)
            If Not Errore And Not IsNothing.IsNt(NumeroFattura.Text) Then
                DataFattura.Focus()
                With DataFattura
                    .Select(0, Len(.Text))
                End With
            ElseIf Not Errore Then
                Ref_Nr.Focus()
            Else
                DataFattura.Text = Foo
                Ref_Nr.Focus()
            End If
        End If
        ' The character is written back from KeyAscii, and a zero code marks the key as handled so
        ' that it is not typed.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Ignores commits that carry no value, so C_SedeCompetenza is only overwritten by a real
    ''' selection.
    ''' </summary>
    Private Sub ComboSede_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboSede.SelectionChangeCommitted
        If ComboSede.SelectedValue Is Nothing Then
            Exit Sub
        End If
        'l'istruzione che riporta il valore della selezione fatta dall'utente alla variabile
        C_SedeCompetenza = ComboSede.SelectedValue
        ' e questa invece lo visualizza in ComboSede
        ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)
        ' The administrative site defaults to the competence site only when it is still empty, so
        ' an administrative site chosen earlier is kept.
        If IsNothing.IsNt(Id_SedeAmm) And Not IsNothing.IsNt(C_SedeCompetenza) Then
            Id_SedeAmm = C_SedeCompetenza
        End If
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)
        ' UsaSedeAmm decides whether the user goes next to the administrative site or straight to
        ' the account.
        If UsaSedeAmm() Then
            ComboSedeAmm.Focus()
        Else
            DCBItem.Focus()
        End If
    End Sub

    Private Sub ComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Enter
        If C_progetto_2 > 10000001 Then
            'la sede è ricavata non dalla cartella ma dal progetto!
            C_SedeCompetenza = Sede_progetto(C_progetto_2)
            'il nome lo carichiamo dalla tabella ..
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
            If IsNothing.IsNt(Id_SedeAmm) And Not IsNothing.IsNt(C_SedeCompetenza) Then
                Id_SedeAmm = C_SedeCompetenza
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)
            End If
            If UsaSedeAmm() Then
                ComboSedeAmm.Focus()
            Else
                DCBItem.Focus()
            End If
        Else
            ' For projects with an id up to 10000001, the site is left for the user to choose, so
            ' its text is only selected.
            With ComboSede
                .Select(0, Len(.Text))
            End With
        End If
    End Sub

    Private Sub ComboSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress
        ' The character code is compared with the Keys values for Return and Tab, which are 13 and
        ' 9.
        If Asc(e.KeyChar) = Keys.Return Or Asc(e.KeyChar) = Keys.Tab Then  ' ENTER
            If IsNothing.IsNt(Id_SedeAmm) And Not IsNothing.IsNt(C_SedeCompetenza) Then
                Id_SedeAmm = C_SedeCompetenza
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)
            End If
            ' Focus only moves on when a competence site is set; otherwise the key leaves the user
            ' in this combo. The fallback target here is Data, not DCBItem as in the other site
            ' handlers.
            If Not IsNothing.IsNt(C_SedeCompetenza) Then
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)
                If UsaSedeAmm() Then
                    ComboSedeAmm.Focus()
                Else
                    Data.Focus()
                End If
            End If
        End If
    End Sub

    Private Sub DCBitem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem.KeyPress
        ' On Enter, the same badge and IdContoLeggi test as on selection decides whether focus
        ' goes to the contact combo or skips to Description.
        If Asc(e.KeyChar) = Keys.Return Then
            If Not IsNothing.IsNt(C_Conto) Then
                Variabile_passaggio = C_Conto
                Variabile_passaggio1 = C_IdGruppo_1
                If Not F_UsaBadge(C_Conto) And Not IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) Then
                    Id_Badge = 0
                    C_Contatto = 0
                    N_Badge = ""
                    DataCombo2.Text = ""
                    Description.Focus()
                    Exit Sub
                End If
            End If
            DataCombo2.Focus()
        End If
    End Sub

    Private Sub DCBitem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem.Enter
        ' Entering the account is refused until both Data and Data_report hold valid dates, and
        ' focus is sent back to the first one that is wrong.
        If Not IsDate(Data.Text) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Data.Focus()
            Exit Sub
        End If
        If Not IsDate(Data_report.Text) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Data_report.Focus()
            Exit Sub
        End If
        With DCBItem
            .Select(0, Len(DCBItem.Text))
        End With
    End Sub

    Private Sub DCBitem_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCBItem.SelectionChangeCommitted
        If DCBItem.SelectedValue Is Nothing Then
            Exit Sub
        End If
        ' C_Conto and its linked group, set here, are what DataCombo2_Enter and DataCombo2_Leave
        ' later read to build the contact list and the balance.
        C_Conto = DCBItem.SelectedValue
        DCBItem.Text = DCBItem.GetItemText(DCBItem.SelectedItem)
        C_IdGruppo_1 = Conto_Collegato(C_Conto)
        If Not IsNothing.IsNt(C_Conto) Then
            Variabile_passaggio = C_Conto
            Variabile_passaggio1 = C_IdGruppo_1
            If Not F_UsaBadge(C_Conto) And Not IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) Then
                Id_Badge = 0
                C_Contatto = 0
                N_Badge = ""
                DataCombo2.Text = ""
                Description.Focus()
                Exit Sub
            End If
        End If
        ' The contact combo is enabled on this path, which is reached only after an account that
        ' passes the badge or IdContoLeggi test, or when no account is set.
        DataCombo2.Enabled = True
        DataCombo2.Focus()
    End Sub

    Private Sub DCBItem_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCBItem.KeyUp
        ' Delete clears the account and its group but leaves the displayed text and the contact
        ' values untouched.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            C_Conto = Nothing
            C_IdGruppo_1 = 0
        End If
    End Sub
End Class
