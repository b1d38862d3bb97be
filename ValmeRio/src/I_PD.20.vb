' Partial form class that drives keyboard, focus and selection handling for the Scd controls, so
' entry follows a fixed path: account combo ScdDCBItem, then contact combo ScdDcContatto2, then
' ScdDescription; separately, amount ScdAccount, then ScdAccountE, then ScdCommand1. The handlers
' share state through PD_Conto, PD_Contatto, N_Badge, Id_Badge and PD_Val, and each reads what
' earlier ones wrote. After an account is chosen, F_UsaBadge and F_UsaContatto decide whether a
' contact is needed. If neither holds, the contact state is cleared and focus skips to the
' description. Enter or Tab in an amount box formats the value to two decimals and moves focus on.
Partial Friend Class I_PD
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' On entry, text for which IsNt holds is blanked and the whole text is selected, so typing
    ''' replaces it. On Error Resume Next silently skips any failing step.
    ''' </summary>
    Private Sub ScdAccount_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ScdAccount.Enter
        On Error Resume Next
        If IsNt(ScdAccount.Text) Then ScdAccount.text = ""
        With ScdAccount
            .SelectionStart = 0
            .SelectionLength = Len(.text)
        End With
    End Sub
    ''' <summary>
    ''' Enter (13) or Tab (9) is swallowed so the box itself never acts on it. A numeric value is
    ''' passed through ControllaVirgola and then shown with two decimals, e.g. 12.5 becomes 12.50.
    ''' ScdAccountE is then enabled and focused.
    ''' </summary>
    Private Sub ScdAccount_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ScdAccount.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        'Enter
        Dim Appoggio As String
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If IsNumeric(ScdAccount.Text) Then
                ' Stays in the box when IsNt holds and PD_Val exceeds 1001. The ScdAccountE
                ' handler tests PD_Val equal to 1001 instead, so PD_Val decides which of the two
                ' amounts may not be left blank.
                If IsNt(ScdAccount.Text) And PD_Val > 1001 Then Exit Sub
                Appoggio = ScdAccount.Text
                ControllaVirgola(Appoggio)
                ScdAccount.Text = FormatNumber(Appoggio, 2)
                ScdAccountE.Enabled = True
                ScdAccountE.Focus()
            Else
                ' Non-numeric text is only reselected under that same condition. Otherwise the key
                ' is just consumed and focus does not move.
                If IsNt(ScdAccount.Text) And PD_Val > 1001 Then
                    ScdAccount.Focus()
                    With ScdAccount
                        .Select(0, Len(.Text))
                    End With
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Recomputes ScdAccountE from ScdAccount through Cambio, using the currency in ScdDcValute and
    ''' the date in Data_report. It overwrites any typed value, and runs only when IsNt is false for
    ''' both ScdAccount and PD_Val.
    ''' </summary>
    Private Sub ScdAccountE_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ScdAccountE.DoubleClick
        If Not IsNt(ScdAccount.Text) And Not IsNt(PD_Val) Then ScdAccountE.text = FormatNumber(Cambio(ScdDcValute.text, ScdAccount.text, Data_report.text), 2)
    End Sub

    Private Sub ScdAccountE_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ScdAccountE.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        'Enter
        Dim Appoggio As String
        ' Same Enter/Tab handling as ScdAccount, but on success the next stop is ScdCommand1.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If IsNumeric(ScdAccountE.Text) Then
                If IsNt(ScdAccountE.Text) And PD_Val = 1001 Then Exit Sub
                Appoggio = ScdAccountE.Text
                ControllaVirgola(Appoggio)
                ScdAccountE.Text = FormatNumber(Appoggio, 2)
                ScdCommand1.Enabled = True
                ScdCommand1.Focus()
            Else
                If IsNt(ScdAccountE.Text) And PD_Val = 1001 Then
                    ScdAccountE.Focus()
                    With ScdAccountE
                        .Select(0, Len(.Text))
                    End With
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Prefills only a box whose text satisfies IsNt, converting ScdAccount through
    ''' F_CambioInforEuro. Adding 0 coerces the text to a number. If the date text fails CDate,
    ''' Resume Next skips the assignment and the box keeps its text.
    ''' </summary>
    Private Sub ScdAccountE_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ScdAccountE.Enter
        On Error Resume Next
        If IsNt(ScdAccountE.Text) Then
            If Not IsNt(ScdAccount.Text) And Not IsNt(PD_Val) Then
                ScdAccountE.text = FormatNumber(F_CambioInforEuro(ScdAccount.text + 0, CDate(Data_report.text), ScdDcValute.text), 2)
            End If
        End If
        With ScdAccountE
            .SelectionStart = 0
            .SelectionLength = Len(.text)
        End With
    End Sub

    ''' <summary>
    ''' ScadenziarioYN mirrors the checkbox after each click.
    ''' </summary>
    Private Sub ScdCheck1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ScdCheck1.Click
        If ScdCheck1.CheckState = System.Windows.Forms.CheckState.Checked Then
            ScadenziarioYN = True
        Else
            ScadenziarioYN = False
        End If
    End Sub
    ''' <summary>
    ''' Sends focus back when prerequisites are missing: to the account combo when PD_Conto fails,
    ''' or to the contact combo when the account needs a badge or contact and none is set. The
    ''' checks are not exclusive, so the last Focus call wins, and the selection below still runs.
    ''' </summary>
    Private Sub ScdDescription_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ScdDescription.Enter
        On Error Resume Next
        If IsNt(PD_Conto) Then ScdDCBItem.Focus() 'salta al conto
        If F_UsaBadge(PD_Conto) = True Then
            If IsNt(N_Badge) Then
                ScdDcContatto2.Focus()
            End If
        End If
        If F_UsaContatto(PD_Conto) = True Then
            If IsNt(PD_Contatto) Then
                ScdDcContatto2.Focus()
            End If
        End If
        With ScdDescription
            .SelectionStart = 0
            .SelectionLength = Len(ScdDescription.Text)
        End With
    End Sub

    ''' <summary>
    ''' Stores the chosen id in PD_Contatto. The name looked up by that id then replaces the display
    ''' text set from GetItemText, so the badge part is dropped.
    ''' </summary>
    Private Sub ScdDcContatto2_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ScdDcContatto2.SelectionChangeCommitted
        If ScdDcContatto2.SelectedValue Is Nothing Then Exit Sub
        PD_Contatto = ScdDcContatto2.SelectedValue
        ScdDcContatto2.Text = ScdDcContatto2.GetItemText(ScdDcContatto2.SelectedItem)
        ScdDcContatto2.text = CaricaValore("contatti", "nomesocietà", "idcontatto", PD_Contatto)
        ScdDescription.Enabled = True
        ScdDescription.Focus()
    End Sub
    ''' <summary>
    ''' Reloads the contact list on every entry. Badge accounts get the full name-plus-badge list
    ''' and a preselection from N_Badge. Failing that, it derives N_Badge from PD_Contatto via
    ''' F_Badge, or falls back to P_BadgeOri with PD_ContattoCp. Other accounts get a list filtered
    ''' by F_IdTipo when they use contacts.
    ''' </summary>
    Private Sub ScdDcContatto2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ScdDcContatto2.Enter
        If Not IsNt(PD_Conto) Then
            If F_UsaBadge(PD_Conto) = True Then
                sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà  FROM contatti ORDER BY NomeSocietà  + ' ' + Badge"
                CaricaCB(ScdDcContatto2, sql, "nomesocietà", "idcontatto")
                If Not IsNt(N_Badge) Then
                    ScdDcContatto2.text = CaricaLikeValore("contatti", "NomeSocietà  + ' ' + Badge", "badge", N_Badge)
                Else
                    If Not IsNt(PD_Contatto) Then
                        Id_Badge = PD_Contatto
                        N_Badge = F_Badge(Id_Badge)
                        ScdDcContatto2.text = CaricaValore("contatti", "nomesocietà + ' ' + badge", "idcontatto", PD_Contatto)
                    Else
                        If Not IsNt(P_BadgeOri) Then
                            Id_Badge = PD_ContattoCp
                            N_Badge = P_BadgeOri
                            ScdDcContatto2.text = CaricaLikeValore("contatti", "NomeSocietà  + ' ' + Badge", "badge", N_Badge)
                        End If
                    End If
                End If
            Else
                If Not IsNt(PD_Conto) Then
                    ScdDCBItem.text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Conto)
                End If
                sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà  FROM contatti"
                If F_UsaContatto(PD_Conto) = True Then
                    ' F_IdTipo's text is appended directly after FROM contatti, so it must form a
                    ' valid continuation before the ORDER BY.
                    sql = sql & F_IdTipo(PD_Conto)
                End If
                sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge "
                CaricaCB(ScdDcContatto2, sql, "nomesocietà", "idcontatto")
            End If
            ' Runs after either branch, so text set above from N_Badge or P_BadgeOri is replaced
            ' by the lookup on PD_Contatto.
            ScdDcContatto2.text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge ", "idcontatto", PD_Contatto)
        Else
            sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà  FROM contatti"
            sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge "
            CaricaCB(ScdDcContatto2, sql, "nomesocietà", "idcontatto")
            ScdDcContatto2.text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge ", "idcontatto", PD_Contatto)
        End If
        With ScdDcContatto2
            .Select(0, Len(ScdDcContatto2.text))
        End With
    End Sub
    ''' <summary>
    ''' Enter or Tab discards typed text, shows the stored contact's name and moves on to the
    ''' description.
    ''' </summary>
    Private Sub ScdDcContatto2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ScdDcContatto2.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            ScdDcContatto2.text = CaricaValore("contatti", "nomesocietà", "idcontatto", PD_Contatto)
            ScdDescription.Enabled = True
            ScdDescription.Focus()
        End If
    End Sub

    Private Sub ScdDcContatto2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ScdDcContatto2.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        ' Integer division by &H10000 keeps only the modifier bits. For example, Ctrl+F3 gives
        ' (&H72 + &H20000) \ &H10000 = 2, so the F3 branch below is skipped.
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        'F3
        If KeyCode = System.Windows.Forms.Keys.F3 And Shift = 0 Then
            ' F3 flags RipetiSCD, opens the anagrafica form and hides this one.
            RipetiSCD = True
            Id_Fornitore = 0
            TreatForms.LoadForm("anagrafica", True)
            Me.Hide()
        Else
            'Canc
            If KeyCode = System.Windows.Forms.Keys.Delete And Shift = 0 Then
                PD_Contatto = 0
                Id_Fornitore = 0
                N_Badge = 0
                Id_Badge = 0
                ScdDcContatto2.Text = ""
            End If
            ' F8 searches the typed text in the name, the badge, or both combined, and reloads the
            ' list with the matches.
            If KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then
                sql = "SELECT  "
                sql = sql & vbCrLf & " IdContatto, "
                sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
                sql = sql & vbCrLf & " FROM contatti "
                sql = sql & vbCrLf & " where "
                sql = sql & vbCrLf & " nomesocietà like '%" & Controlla_Likestringa(ScdDcContatto2.Text) & "%' "
                sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(ScdDcContatto2.Text) & "%' "
                sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(ScdDcContatto2.Text) & "%' "

                sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
                CaricaCB(ScdDcContatto2, sql, "nomesocietà", "idcontatto")
                ' From here on, errors in the lookup below are ignored.
                On Error Resume Next
                ScdDcContatto2.text = CaricaValore("contatti", "nomesocietà", "idcontatto", PD_Contatto)
            End If
        End If
    End Sub

    ''' <summary>
    ''' On leaving the contact combo, budget and spent figures are refreshed for the account. Badge
    ''' accounts then just refresh texts and exit. Otherwise a chosen contact re-derives the
    ''' account, and accounts needing neither badge nor contact clear all contact state.
    ''' </summary>
    Private Sub ScdDcContatto2_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ScdDcContatto2.Leave
        If Not IsNt(PD_Conto) Then
            On Error Resume Next
            rrcd0.Open("select * FROM conti where idconto= " & PD_Conto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' Reset first, so an account whose Idmastro is not 4 shows 0 rather than the previous
            ' budget.
            ScdS_budget.text = 0
            If rrcd0.Fields("Idmastro").Value = 4 Then
                ScdS_budget.text = FormatNumber(Valore_budget(PD_ProgR, PD_Conto), 2)
            End If
            rrcd0.Close()
            If Not IsNt(PD_Contatto) Then
                ' Spent is totalled per contact when one is set, otherwise per account and
                ' PD_ProgR.
                ScdSaldo1.text = FormatNumber(Speso_budget(PD_Contatto, 0, 0, 0, 0), 2)
            Else
                ScdSaldo1.text = FormatNumber(Speso_budget(0, PD_Conto, PD_ProgR, 0, 0), 2)
            End If
        End If
        If Not IsNt(PD_Conto) Then
            If F_UsaBadge(PD_Conto) = True Then
                If Not IsNt(PD_Contatto) Then
                    Id_Badge = PD_Contatto
                    N_Badge = F_Badge(Id_Badge)
                End If
                ScdDcContatto2.text = CaricaValore("contatti", "nomesocietà + ' ' + badge", "idcontatto", PD_Contatto)
                ScdDCBItem.text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Conto)
                On Error Resume Next
                Exit Sub
            End If
        End If
        If Not IsNt(PD_Contatto) Then
            ' The account read back from the contact overwrites PD_Conto, so the contact choice
            ' takes precedence over the account combo.
            PD_Conto = IdContoRiLeggi(PD_Contatto)
            ScdDCBItem.text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Conto)
            If Not IsNt(PD_Conto) Then
                If Not IsNt(PD_Contatto) Then
                    ScdSaldo1.text = FormatNumber(Speso_budget(PD_Contatto, 0, 0, 0, 0), 2)
                Else
                    ScdSaldo1.text = FormatNumber(Speso_budget(0, PD_Conto, PD_ProgR, 0, 0), 2)
                End If
            End If
        End If
        If Not IsNt(PD_Conto) Then
            If F_UsaBadge(PD_Conto) = False And F_UsaContatto(PD_Conto) = False Then
                Id_Badge = 0
                PD_Contatto = 0
                N_Badge = ""
                ScdDcContatto2.Text = ""

            End If
        End If

    End Sub

    ''' <summary>
    ''' Enter or Tab skips the contact field, after clearing contact state, when the account needs
    ''' neither badge nor contact. Otherwise focus goes to the contact combo.
    ''' </summary>
    Private Sub ScdDCBitem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ScdDCBItem.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If Not IsNt(PD_Conto) Then
                If F_UsaBadge(PD_Conto) = False And F_UsaContatto(PD_Conto) = False Then
                    Id_Badge = 0
                    PD_Contatto = 0
                    N_Badge = ""
                    ScdDcContatto2.Text = ""
                    ScdDescription.Focus()
                    Exit Sub
                End If
            End If
            ScdDcContatto2.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Selects the whole text on entry, so typing replaces it.
    ''' </summary>
    Private Sub ScdDCBitem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ScdDCBItem.Enter
        With ScdDCBItem
            ScdDCBItem.Select(0, Len(ScdDCBItem.Text))
        End With
    End Sub
    ''' <summary>
    ''' Stores the chosen account in PD_Conto and applies the same skip rule as the keypress
    ''' handler. When a contact is needed, the contact combo is enabled before it takes focus.
    ''' </summary>
    Private Sub ScdDCBitem_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ScdDCBItem.SelectionChangeCommitted
        If ScdDCBItem.SelectedValue Is Nothing Then Exit Sub
        PD_Conto = ScdDCBItem.SelectedValue
        ScdDCBItem.Text = ScdDCBItem.GetItemText(ScdDCBItem.SelectedItem)
        If Not IsNt(PD_Conto) Then
            If F_UsaBadge(PD_Conto) = False And F_UsaContatto(PD_Conto) = False Then
                Id_Badge = 0
                PD_Contatto = 0
                N_Badge = ""
                ScdDcContatto2.Text = ""
                ScdDescription.Focus()
                Exit Sub
            End If
        End If
        ScdDcContatto2.Enabled = True
        ScdDcContatto2.Focus()
    End Sub

End Class
