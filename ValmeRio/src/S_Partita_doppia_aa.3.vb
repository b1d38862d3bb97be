' Drives several entry fields of the form: the account combo DCBItem, the contact combo
' DataCombo2, the two site combos and the invoice date. The handlers share variables such as
' C_Conto, C_IdGruppo_1, C_Contatto, Id_Badge and N_Badge. Choosing an account sets C_Conto and
' its linked group. Entering the contact combo uses them to fill the contact list, and leaving it
' can derive the account back from the contact and show an amount in Saldo1. Enter generally moves
' focus forward, from site to account to contact to Description.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class S_Partita_doppia_aa
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the contact list each time the combo gets focus, so the list always matches the
    ''' current account. With no account, every contact is loaded unfiltered. For an account where
    ''' F_UsaBadge is true, every contact is loaded and the text is preset from N_Badge, then from
    ''' C_Contatto, then from P_BadgeOri, in that order of preference.
    ''' </summary>
    Private Sub DataCombo2_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DataCombo2.Enter
        If Not IsNt(C_Conto) Then

            If ValutaIdeale.F_UsaBadge(C_Conto) Then

                sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà " _
                & " From contatti ORDER BY NomeSocietà  + ' ' + Badge"
                CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")
                If Not IsNt(N_Badge) Then
                    DataCombo2.Text = CaricaLikeValore("contatti", "NomeSocietà  + ' ' + Badge", "badge", N_Badge)

                Else

                    If Not IsNt(C_Contatto) Then
                        ' Keeps the badge pair in step with the chosen contact, so that later
                        ' lookups by N_Badge find the same record.
                        Id_Badge = C_Contatto
                        N_Badge = F_Badge(Id_Badge)
                        DataCombo2.Text = CaricaValore("contatti", "nomesocietà + ' ' + badge", "idcontatto", C_Contatto)
                    Else
                        If Not IsNt(P_BadgeOri) Then
                            Id_Badge = C_fornitore_2
                            N_Badge = P_BadgeOri
                            DataCombo2.Text = CaricaLikeValore("contatti", "NomeSocietà  + ' ' + Badge", "badge", N_Badge)
                        End If
                    End If
                End If
            Else

                ' The account and its linked group are copied into the two Variabile_passaggio
                ' values before they are handed to IdContoLeggi.
                Variabile_passaggio = C_Conto
                Variabile_passaggio1 = C_IdGruppo_1

                If Not IsNt(C_Conto) Then
                    DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
                End If


                sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà " _
                & " From contatti"

                ' When IdContoLeggi accepts the pair, the SQL text from F_IdTipo is added after
                ' the FROM clause and before ORDER BY.
                If IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) Then
                    sql = sql & F_IdTipo(C_Conto)
                End If

                sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge "

                CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")

            End If

            ' Runs after either branch, so a set C_Contatto overrides any text chosen from a badge
            ' above.
            If Not IsNt(C_Contatto) Then
                DataCombo2.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge ", "idcontatto", C_Contatto)

            End If
        Else

            ' With no account the pair is reset to 0, so stale values from a previous account do
            ' not carry over.
            Variabile_passaggio = 0
            Variabile_passaggio1 = 0

            If Not IsNt(C_Conto) Then

                DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
            End If

            sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà " _
                & " From contatti"
            sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge "
            CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")
            If Not IsNt(C_Contatto) Then
                DataCombo2.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge ", "idcontatto", C_Contatto)
            End If
        End If

        With DataCombo2
            ' Selects the whole text, so that typing replaces the shown contact instead of
            ' appending to it.
            DataCombo2.Select(0, Len(DataCombo2.Text))
        End With

    End Sub

    Private Sub DataCombo2_KeyPress(ByVal eventSender As Object, ByVal e As KeyPressEventArgs) Handles DataCombo2.KeyPress
        ' On Enter the text is reloaded from C_Contatto showing the company name only, without the
        ' badge, and input moves on to Description.
        If Asc(e.KeyChar) = 13 Then 'converte il carattere in intero
            DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
            Description.Enabled = True

            Description.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Function keys without Shift work as follows. F3 clears the contact and supplier and opens
    ''' the "anagrafica" form while this form hides. Delete empties all contact and badge state. F8
    ''' narrows the list to the typed text.
    ''' </summary>
    Private Sub DataCombo2_KeyUp(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles DataCombo2.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F3 And eventArgs.Shift = 0 Then
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            C_Contatto = 0
            Id_Fornitore = 0
            LoadForm("anagrafica", True)
            Me.Hide()
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            C_Contatto = 0
            Id_Fornitore = 0
            N_Badge = 0
            Id_Badge = 0
            DataCombo2.Text = ""
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " From contatti "
            sql = sql & vbCrLf & " where "
            ' The typed text is passed through Controlla_Likestringa before it goes into each of
            ' the three LIKE patterns. A row matches on its name, on its badge, or on both joined
            ' by a space.
            sql = sql & vbCrLf & " nomesocietà like '%" & Controlla_Likestringa(DataCombo2.Text) & "%' "
            sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(DataCombo2.Text) & "%' "
            sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(DataCombo2.Text) & "%' "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"

            CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")

            On Error Resume Next
            ' After the list is reloaded, the text is set back to the current contact's name.
            DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F3 And eventArgs.Shift = 0 Then
            ' Ripeti is set before the "anagrafica" form is opened.
            Ripeti = True
            Id_Fornitore = 0
            LoadForm("anagrafica", True)
            Me.Hide()
        Else

        End If
    End Sub

    ''' <summary>
    ''' On leaving the contact combo, Saldo1 shows the result of Speso_budget with two decimals, for
    ''' example 1234.5 becomes 1234.50, with grouping as the regional settings define. The result is
    ''' for the contact when one is set, otherwise for the account and C_progetto_2.
    ''' </summary>
    Private Sub DataCombo2_Leave(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DataCombo2.Leave
        If Not IsNt(C_Conto) Then
            If Not IsNt(C_Contatto) Then
                Saldo1.Text = FormatNumber(Speso_budget(C_Contatto, 0, 0, 0, 0), 2)
            Else
                Saldo1.Text = FormatNumber(Speso_budget(0, C_Conto, C_progetto_2, 0, 0), 2)
            End If
        End If

        If Not IsNt(C_Conto) Then

            ' Badge accounts keep their account as it is. Only the badge pair and both texts are
            ' refreshed, and the handler returns before the account is derived from the contact.
            If ValutaIdeale.F_UsaBadge(C_Conto) Then
                If Not IsNt(C_Contatto) Then
                    Id_Badge = C_Contatto
                    N_Badge = F_Badge(Id_Badge)

                End If
                DataCombo2.Text = CaricaValore("contatti", "nomesocietà + ' ' + badge", "idcontatto", C_Contatto)
                DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)

                On Error Resume Next
                Exit Sub
            End If
        End If

        If Not IsNt(C_Contatto) Then

            ' For other accounts the contact decides the account. C_Conto is read back from
            ' C_Contatto, its linked group is recomputed, and the balance is refreshed.
            C_Conto = IdContoRiLeggi(C_Contatto)
            C_IdGruppo_1 = Conto_Collegato(C_Conto)

            DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
            If Not IsNt(C_Conto) Then
                If Not IsNt(C_Contatto) Then

                    Saldo1.Text = FormatNumber(Speso_budget(C_Contatto, 0, 0, 0, 0), 2)
                Else

                    Saldo1.Text = FormatNumber(Speso_budget(0, C_Conto, C_progetto_2, 0, 0), 2)

                End If
            End If
        End If
        If Not IsNt(C_Conto) Then
            Variabile_passaggio = C_Conto
            Variabile_passaggio1 = C_IdGruppo_1
            ' An account that neither uses badges nor is accepted by IdContoLeggi takes no
            ' contact, so any contact just derived or chosen is cleared.
            If Not ValutaIdeale.F_UsaBadge(C_Conto) = True And IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) = False Then
                Id_Badge = 0
                C_Contatto = 0
                N_Badge = ""
                DataCombo2.Text = ""
            End If

        End If
    End Sub

    Private Sub DataFattura_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DataFattura.Enter
        With DataFattura
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DataFattura_KeyPress(ByVal eventSender As Object, ByVal eventArgs As KeyPressEventArgs) Handles DataFattura.KeyPress

        ' The key is handled as its character code, and 13 is Enter.
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim giorno_valido As Boolean

        If KeyAscii = 13 Then
            Dim testo_data As String = DataFattura.Text
            ' The code relies on Formatta_data to write the normalised date back into testo_data
            ' and the validity into giorno_valido.
            Formatta_data(testo_data, giorno_valido)
            ' An invalid date blocks moving on only when an invoice number is present. Without a
            ' number, focus goes to Ref_Nr and the typed text is left as it is.
            If Not giorno_valido And Not IsNt(NumeroFattura.Text) Then

                DataFattura.Focus()
                With DataFattura
                    .Select(0, Len(.Text))
                End With
            ElseIf Not giorno_valido Then

                Ref_Nr.Focus()
            Else
                DataFattura.Text = testo_data
                Ref_Nr.Focus()
            End If

        End If
        ' KeyAscii is not changed in this handler, so the key passes through unless it was already
        ' character 0.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub ComboSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSede.SelectionChangeCommitted
        ' Returns early when SelectedValue is Nothing.
        If ComboSede.SelectedValue Is Nothing Then Exit Sub 'questo serve per evitare errori
        C_SedeCompetenza = ComboSede.SelectedValue()
        ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)

        ' When no administrative site is set yet, it defaults to the competence site just chosen.
        ' A site that is already set is not overwritten.
        If IsNt(Id_SedeAmm) And Not IsNt(C_SedeCompetenza) Then Id_SedeAmm = C_SedeCompetenza
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)
        ' Focus goes to the administrative site combo only when UsaSedeAmm allows it; otherwise it
        ' skips ahead to the account.
        If UsaSedeAmm() Then
            ComboSedeAmm.Focus()
        Else
            DCBItem.Focus()
        End If
    End Sub

    Private Sub ComboSede_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles ComboSede.Enter
        ' For a project id above 10000001 (for example 10000002, but not 10000001), the site comes
        ' from the project and focus jumps past this combo, so the user cannot pick a site here.
        If C_progetto_2 > 10000001 Then
            C_SedeCompetenza = Sede_progetto(C_progetto_2)
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)

            If IsNt(Id_SedeAmm) And Not IsNt(C_SedeCompetenza) Then
                Id_SedeAmm = C_SedeCompetenza
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)
            End If
            If UsaSedeAmm() Then
                ComboSedeAmm.Focus()
            Else
                DCBItem.Focus()
            End If
        Else

            With ComboSede
                .Select(0, Len(.Text))
            End With
        End If
    End Sub
    Private Sub ComboSede_KeyPress(ByVal eventSender As Object, ByVal e As KeyPressEventArgs) Handles ComboSede.KeyPress
        ' Both Enter (13) and Tab (9) confirm the site. Focus moves on only when a competence site
        ' is set, and without UsaSedeAmm it goes to Data.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then

            If IsNt(Id_SedeAmm) And Not IsNt(C_SedeCompetenza) Then
                Id_SedeAmm = C_SedeCompetenza
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)
            End If
            If Not IsNt(C_SedeCompetenza) Then
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)
                If UsaSedeAmm() Then
                    ComboSedeAmm.Focus()
                Else
                    Data.Focus()
                End If
            End If
        End If
    End Sub

    Private Sub DCBitem_KeyPress(ByVal eventSender As Object, ByVal e As KeyPressEventArgs) Handles DCBItem.KeyPress
        If Asc(e.KeyChar) = 13 Then 'converte il carattere in intero
            If Not IsNt(C_Conto) Then
                Variabile_passaggio = C_Conto
                Variabile_passaggio1 = C_IdGruppo_1
                ' Enter applies the same no-contact rule as leaving the contact combo. When it
                ' applies, the contact is cleared and focus skips straight to Description.
                If Not ValutaIdeale.F_UsaBadge(C_Conto) = True And IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) = False Then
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

    Private Sub DCBitem_Enter(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles DCBItem.Enter
        ' The account can be entered only after both dates parse. Data is checked first, and focus
        ' returns to the first field that fails.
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
            DCBItem.Select(0, Len(DCBItem.Text))
        End With
    End Sub

    ''' <summary>
    ''' Choosing an account sets C_Conto and its linked group. Unless the account takes no contact,
    ''' the contact combo is enabled and focused, and its Enter handler then reloads the contact
    ''' list for this account.
    ''' </summary>
    Private Sub DCBitem_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBItem.SelectionChangeCommitted
        If DCBItem.SelectedValue Is Nothing Then Exit Sub
        C_Conto = DCBItem.SelectedValue()
        DCBItem.Text = DCBItem.GetItemText(DCBItem.SelectedItem)
        C_IdGruppo_1 = Conto_Collegato(C_Conto)
        If Not IsNt(C_Conto) Then
            Variabile_passaggio = C_Conto
            Variabile_passaggio1 = C_IdGruppo_1
            If Not ValutaIdeale.F_UsaBadge(C_Conto) = True And IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) = False Then
                Id_Badge = 0
                C_Contatto = 0
                N_Badge = ""
                DataCombo2.Text = ""
                Description.Focus()
                Exit Sub
            End If
        End If

        DataCombo2.Enabled = True
        DataCombo2.Focus()
    End Sub

    Private Sub DCBItem_KeyUp(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles DCBItem.KeyUp
        ' Delete clears only the stored account and group, while the combo text stays as it is.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            C_Conto = 0
            C_IdGruppo_1 = 0
        End If
    End Sub
End Class
