' These handlers drive keyboard-led entry on the form, moving through site, account (DCBItem),
' contact (DataCombo2) and then Description. They share state through variables declared
' elsewhere: C_Conto, C_IdGruppo_1, C_Contatto, Id_Badge, N_Badge, C_progetto_2 and the site ids.
' Choosing an account can clear the contact and skip straight to Description. That happens when
' F_UsaBadge is False and IdContoLeggi also returns False. Leaving the contact combo fills the
' budget and balance fields. It can also re-derive the account from the chosen contact, so the
' order in which the two combos are filled matters.
Imports System.Windows.Forms
Partial Friend Class S_Partitadoppia_D
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When the project id is above 10000001, for example 10000002, the competence site comes from
    ''' the project and both site combos are filled. Focus then moves on. At 10000001 or below, only
    ''' the text is selected.
    ''' </summary>
    Private Sub ComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Enter
        ' *** Entra per compilare la finestra dei resoconti, trasformando il numero in una stringa

        If C_progetto_2 > 10000001 Then

            C_SedeCompetenza = Sede_progetto(C_progetto_2)

            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
            ' The admin site takes the competence site only when it is empty, so an admin site
            ' already chosen is kept.
            If IsNt(Id_SedeAmm) And Not IsNt(C_SedeCompetenza) Then Id_SedeAmm = C_SedeCompetenza

            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)

            ' UsaSedeAmm decides whether the admin site combo comes next. Both branches exit, so
            ' the select below runs only when the project test fails.
            If UsaSedeAmm() Then
                ComboSedeAmm.Focus()
                Exit Sub
            Else
                DCBItem.Focus()
                Exit Sub
            End If
        End If

        With ComboSede
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub ComboSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' Enter (13) and Tab (9) both confirm the site. Any other key is left to the combo.
        If KeyAscii = 13 Or KeyAscii = 9 Then

            If IsNt(Id_SedeAmm) And Not IsNt(C_SedeCompetenza) Then Id_SedeAmm = C_SedeCompetenza
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)

            ' With no competence site, focus stays here. Note that this path goes to Data, while
            ' the Enter handler goes to DCBItem.
            If Not IsNt(C_SedeCompetenza) Then
                If UsaSedeAmm() Then
                    ComboSedeAmm.Focus()
                    Exit Sub
                Else
                    Data.Focus()
                End If
            End If
        End If
    End Sub


    Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted
        ' *** Entra per compilare la finestra dei resoconti, trasformando il numero in una stringa

        If DataCombo2.SelectedValue Is Nothing Then
            ' With nothing selected, C_Contatto keeps its previous value.
            Exit Sub
        End If

        ' The selected value is stored as a Double, the same type used for every contact id in
        ' this form.
        C_Contatto = CType(DataCombo2.SelectedValue, Double)

        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)

        ' The text shown is then reloaded as the company name alone, without the badge, by looking
        ' up C_Contatto.
        DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)

        ' Description is enabled before Focus, because a disabled control cannot take focus.
        Description.Enabled = True
        Description.Focus()
    End Sub

    Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter
        ' *** Entra per compilare la finestra dei resoconti, trasformando il numero in una stringa


        If Not IsNt(C_Conto) Then
            ' Badge accounts list every contact with no filter. The text shown is picked from
            ' N_Badge first, then C_Contatto, then P_BadgeOri, in that order.
            If F_UsaBadge(C_Conto) Then
                sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà  From contatti ORDER BY NomeSocietà  + ' ' + Badge"

                CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")
                If Not IsNt(N_Badge) Then
                    DataCombo2.Text = CaricaLikeValore("contatti", "NomeSocietà  + ' ' + Badge", "badge", N_Badge)
                ElseIf Not IsNt(C_Contatto) Then
                    ' The contact id doubles as the badge id, and N_Badge is refreshed from it so
                    ' later badge lookups match this contact.
                    Id_Badge = C_Contatto
                    N_Badge = F_Badge(Id_Badge)

                    DataCombo2.Text = CaricaValore("contatti", "nomesocietà + ' ' + badge", "idcontatto", C_Contatto)
                ElseIf Not IsNt(P_BadgeOri) Then
                    ' If only P_BadgeOri is set, C_fornitore_2 is used as the badge id.
                    Id_Badge = C_fornitore_2
                    N_Badge = F_Badge(Id_Badge)
                    DataCombo2.Text = CaricaLikeValore("contatti", "NomeSocietà  + ' ' + Badge", "badge", N_Badge)

                End If
            Else
                ' Copies of the account and group ids go to IdContoLeggi. When it returns True,
                ' the list is narrowed by the text F_IdTipo returns.
                Variabile_passaggio = C_Conto
                Variabile_passaggio1 = C_IdGruppo_1
                If Not IsNt(C_Conto) Then
                    DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
                End If


                sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà  From contatti"
                If IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) Then
                    ' This text is appended straight after "From contatti", so it has to form a
                    ' valid clause in that position.
                    sql = sql & F_IdTipo(C_Conto)
                End If

                ' ORDER BY is added last, after any filter, as SQL requires.
                sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge "


                CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")
            End If
            ' This runs in both branches. When C_Contatto is set, it replaces any text chosen from
            ' the badge lookups above.
            If Not IsNt(C_Contatto) Then
                DataCombo2.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge ", "idcontatto", C_Contatto)
            End If


        Else

            ' With no account, the pass-through ids are reset to 0 and the full contact list is
            ' loaded.
            Variabile_passaggio = 0
            Variabile_passaggio1 = 0
            If Not IsNt(C_Conto) Then
                DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
            End If
            sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà  From contatti"
            sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge "

            CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")

            If Not IsNt(C_Contatto) Then
                DataCombo2.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge ", "idcontatto", C_Contatto)
            End If

        End If
        ' ****** Questa istruzione serve a seleziona tutto il campo dopo essere entrato nella descrizione *********
        With DataCombo2
            ' Selecting all the text means that typing replaces the current contact name.
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then

            ' Enter only reloads the name from C_Contatto. Typed text is not resolved into a
            ' contact here.
            DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)

            Description.Enabled = True
            Description.Focus()
        End If
    End Sub

    Private Sub DataCombo2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo2.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.Shift
        ' Shift holds the modifier flags, so 0 means Delete was pressed with no Shift, Ctrl or
        ' Alt. The contact, supplier and badge state are then cleared together.
        If KeyCode = System.Windows.Forms.Keys.Delete And Shift = 0 Then
            C_Contatto = 0
            Id_Fornitore = 0
            N_Badge = ""

            Id_Badge = 0
            DataCombo2.Text = ""

        End If

        '*****   F8 per ricercare il fornitore    ****
        If KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then
            ' F8 searches the typed text as a substring of the name, the badge, or both joined.
            ' For example, "Ros" is wrapped as '%…%' around whatever Controlla_Likestringa returns
            ' for it.
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " From contatti "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " nomesocietà like '%" & Controlla_Likestringa(DataCombo2.Text) & "%' "
            sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(DataCombo2.Text) & "%' "
            sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(DataCombo2.Text) & "%' "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")
            ' Error trapping stays off until the sub ends, so an error in the lookup below or in
            ' the F3 branch is ignored.
            On Error Resume Next
            DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)

        End If
        '***** F3 per inserire un nuovo fornitore da localizzare *****
        If KeyCode = System.Windows.Forms.Keys.F3 And Shift = 0 Then
            ' F3 clears the contact and supplier ids, opens the "anagrafica" form and hides this
            ' one. The cursor is reset last.
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            C_Contatto = 0
            Id_Fornitore = 0
            LoadForm("anagrafica", True)
            Me.Hide()

            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If

    End Sub

    Private Sub DataCombo2_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Leave
        ' *** Entra sul conto per compilare il campo del budget

        If Not IsNt(C_Conto) Then

            On Error Resume Next
            ' The account row is read only to test Idmastro, and it is closed straight after.
            rrcd0.Open("select * from conti where idconto= " & C_Conto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' The budget shows 0 unless the account has Idmastro 4. A failed Open is reported
            ' and leaves the budget empty, and the balance lines below still run.
            If Err.Number <> 0 Then
                MsgBox(Err.Description, MsgBoxStyle.Exclamation)
                S_budget.Text = ""
            Else
                S_budget.Text = 0
                If rrcd0.Fields("Idmastro").Value = 4 Then S_budget.Text = FormatNumber(Valore_budget(C_progetto_2, C_Conto), 2)

                rrcd0.Close()
            End If
            On Error GoTo 0

            ' The balance is computed by contact when one is known, otherwise by account and
            ' project.
            If Not IsNt(C_Contatto) Then
                Saldo1.Text = FormatNumber(Speso_budget(C_Contatto, 0, 0, 0, 0), 2)
            Else
                Saldo1.Text = FormatNumber(Speso_budget(0, C_Conto, C_progetto_2, 0, 0), 2)
            End If
        End If

        If Not IsNt(C_Conto) Then
            ' For badge accounts, the badge is refreshed from the contact and both combos are
            ' redisplayed. The sub then exits, so the account is not re-derived below.
            If F_UsaBadge(C_Conto) Then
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
            ' Otherwise a chosen contact sets the account and its linked group, overwriting
            ' whatever account was chosen before.
            C_Conto = IdContoRiLeggi(C_Contatto)
            C_IdGruppo_1 = Conto_Collegato(C_Conto)
            DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)

            ' The balance is recomputed against the account just derived from the contact.
            If Not IsNt(C_Conto) Then
                If Not IsNt(C_Contatto) Then
                    Saldo1.Text = FormatNumber(Speso_budget(C_Contatto, 0, 0, 0, 0), 2)
                Else
                    Saldo1.Text = FormatNumber(Speso_budget(0, C_Conto, C_progetto_2, 0, 0), 2)
                End If
            End If
        End If
        ' *** Compila il campo per trovare gli idgruppo del contatto del fornitore

        If Not IsNt(C_Conto) Then
            Variabile_passaggio = C_Conto
            Variabile_passaggio1 = C_IdGruppo_1
            ' This is the same clearing rule used when an account is chosen. If the account uses
            ' no badge and IdContoLeggi returns False, the contact fields are emptied.
            If Not F_UsaBadge(C_Conto) And Not IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) Then
                Id_Badge = 0
                C_Contatto = 0
                N_Badge = ""
                DataCombo2.Text = ""

            End If
        End If


    End Sub

    Private Sub DCBitem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' Enter either skips to Description, after clearing the contact under the shared rule, or
        ' moves to the contact combo.
        If KeyAscii = 13 Then
            ' libera inseme e manda al Fornitore
            If Not IsNt(C_Conto) Then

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
        With DCBItem
            .Select(0, Len(.Text))
        End With

    End Sub

    Private Sub DCBitem_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCBItem.SelectionChangeCommitted

        If DCBItem.SelectedValue Is Nothing Then
            Exit Sub
        End If

        C_Conto = CType(DCBItem.SelectedValue, Double)
        DCBItem.Text = DCBItem.GetItemText(DCBItem.SelectedItem)
        ' The group id is derived before the check, because IdContoLeggi receives it through
        ' Variabile_passaggio1.
        C_IdGruppo_1 = Conto_Collegato(C_Conto)
        If Not IsNt(C_Conto) Then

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
        ' The contact combo is enabled before Focus, since a disabled control cannot take focus.
        DataCombo2.Enabled = True
        DataCombo2.Focus()

    End Sub

    Private Sub DCBItem_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCBItem.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.Shift
        ' Delete without modifiers clears the account and group ids but leaves the displayed text
        ' as it was.
        If KeyCode = System.Windows.Forms.Keys.Delete And Shift = 0 Then
            C_Conto = 0
            C_IdGruppo_1 = 0
        End If

    End Sub

End Class
