' Event handlers of the I_PD form that check and post one entry and guide the user through its
' amount, account and contact fields. The save button runs a chain of checks: currency, project,
' account and contra-account, amounts, dates, office, and the contact or badge each account needs.
' Only when every check passes does it call I_PD_Contab.ICPAggiorna and reset the amount boxes for
' the next entry. The amount boxes format what is typed and can fill the euro amount from the
' foreign amount through F_CambioInforEuro at the report date. The contact combo fills itself
' according to the current account and reacts to F3, Delete and F8. Many handlers read and write
' the same shared fields (PD_Val, PD_Conto, PD_Contatto, N_Badge, Id_Badge, Errore, sql), so the
' order in which the user visits the fields changes what each handler sees.
Option Strict Off
Option Explicit On

Partial Friend Class I_PD
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The checks form a cascade. The first one that fails shows a message or moves focus, and
    ''' nothing is posted. Some branches, such as an empty PD_Conto or PD_ContoCp, only move focus
    ''' without any message.
    ''' </summary>
    Private Sub CmdSave1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CmdSave1.Click

        If IsNt(PD_Val) Then
            MsgBox(S_WrongData())
            ICPDValuta.Focus()
        ElseIf IsNt(PD_ProgR) Then
            MsgBox(S_MancaProgetto)
            SIDcProgetto.Focus()
        ElseIf IsNt(PD_Conto) Then
            ICPDCBItem.Focus()
        ElseIf IsNt(PD_ContoCp) Then
            SIDCBItem.Focus()
        Else
            ' Unless ICPCheck3 is checked, the euro amount must be filled in before anything else
            ' is checked.
            If Not ICPCheck3.CheckState = System.Windows.Forms.CheckState.Checked Then
                If IsNt(ICPAccountE.Text) Then
                    MsgBox(S_WrongBalance())
                    ICPAccountE.Focus()
                    Exit Sub
                End If
            End If
            ' The entry is refused when both amounts are empty, or when the foreign amount is
            ' empty for a currency code above 1001. Refusals here set Errore and skip the rest of
            ' the save.
            If IsNt(ICPAccount.Text) And IsNt(ICPAccountE.Text) Then
                MsgBox((S_WrongAmount), MsgBoxStyle.Critical)
                Errore = True
            ElseIf PD_Val = 1001 And IsNt(ICPAccountE.Text) = False Then
                MsgBox(S_WrongAmount(), MsgBoxStyle.Critical)
                Errore = True
            ElseIf IsNt(ICPAccount.Text) And PD_Val > 1001 Then
                MsgBox(S_WrongAmount(), MsgBoxStyle.Critical)
                Errore = True
            Else
                If Not IsDate(SIData.Text) Then
                    MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
                    SIData.Focus()
                    Errore = True
                    Exit Sub
                End If
                ' Unlike the entry date, a bad report date does not exit here. The ElseIf further
                ' down still keeps the save from going on.
                If Not IsDate(SIData_report.Text) Then
                    MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
                    SIData_report.Focus()
                    Errore = True
                End If
                If IsNt(PD_SedeAmm) Then
                    SIDcSedeAmm.Focus()
                ElseIf Not IsDate(SIData_report.Text) Then
                    MsgBox(S_WrongDate(), MsgBoxStyle.OkOnly)
                Else
                    ' ControllaDate runs twice against the project and Id_SedeGlobale: first with
                    ' the entry date as both arguments, then with the entry date and the report
                    ' date. If either call returns False, the save is blocked and focus goes to
                    ' the matching date.
                    If ControllaDate(CDate((SIData.Text)), CDate((SIData.Text)), PD_ProgR, Id_SedeGlobale) = False Then
                        MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
                        SIData.Focus()
                    ElseIf ControllaDate(CDate((SIData.Text)), CDate((SIData_report.Text)), PD_ProgR, Id_SedeGlobale) = False Then
                        MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
                        SIData_report.Focus()
                    Else
                        ' For project ids above 10000000, PD_SedeCom is replaced by the office
                        ' that Sede_progetto returns, before PD_SedeCom is checked for emptiness.
                        If Not IsNt(PD_ProgR) And PD_ProgR > 10000000 Then
                            Dim s As Double
                            s = Sede_progetto(PD_ProgR)
                            PD_SedeCom = s
                        End If
                        If IsNt(PD_SedeCom) Then
                            SIDcSede.Focus()
                        Else
                            ' Unless ICPCheck3 is checked, the euro amount is recomputed from the
                            ' foreign amount at the report date. This overwrites any value the
                            ' user typed.
                            If Not IsNt(ICPAccount.Text) And Not IsNt(PD_Val) Then
                                If Not ICPCheck3.CheckState = System.Windows.Forms.CheckState.Checked Then
                                    ICPAccountE.Text = FormatNumber(F_CambioInforEuro(CDbl(ICPAccount.Text) + 0, CDate(SIData_report.Text), ICPDValuta.Text))
                                End If
                            End If
                            'piano dei conti di partenza e contropartita
                            On Error Resume Next
                            ' From the On Error line above onward, run-time errors are skipped, so
                            ' a failing lookup or posting call does not stop the handler. An
                            ' account equal to its contra-account is refused when both contacts
                            ' match and are non-zero, or when neither side has a contact. For
                            ' example, the same account with contacts 5 and 7 passes.
                            If PD_Conto = PD_ContoCp And PD_Contatto = PD_ContattoCp And Not PD_Contatto = 0 Then
                                MsgBox(S_WarnAccContraAcc(), MsgBoxStyle.OkOnly)
                                ICPDCBItem.Focus()
                                Me.Cursor = System.Windows.Forms.Cursors.Default
                            ElseIf PD_Conto = PD_ContoCp And IsNt(PD_Contatto) And IsNt(PD_ContattoCp) Then
                                MsgBox(S_WarnAccContraAcc(), MsgBoxStyle.OkOnly)
                                ICPDCBItem.Focus()
                                Me.Cursor = System.Windows.Forms.Cursors.Default
                            Else
                                'Verifica se il conto usa gestione a Partite
                                If F_UsaContatto(PD_ContoCp) = True Then
                                    ' The contra-account side is checked first: it needs
                                    ' PD_ContattoCp if it uses contacts, and P_BadgeOri if it uses
                                    ' badges. The main account is then checked the same way
                                    ' against PD_Contatto and N_Badge.
                                    If IsNt(PD_ContattoCp) Then
                                        SIDcContatto.Focus()
                                        Exit Sub
                                    End If
                                End If
                                If F_UsaBadge(PD_ContoCp) = True Then
                                    If IsNt(P_BadgeOri) Then
                                        SIDcContatto.Focus()
                                        Exit Sub
                                    End If
                                End If
                                'Verifica se il conto usa gestione a Partite
                                If F_UsaContatto(PD_Conto) = True Then
                                    If IsNt(PD_Contatto) Then
                                        ICPDcContatto.Focus()
                                        Exit Sub
                                    End If
                                End If
                                If F_UsaBadge(PD_Conto) = True Then
                                    If IsNt(N_Badge) Then
                                        ICPDcContatto.Focus()
                                        Exit Sub
                                    End If
                                End If
                                ' The dates are checked again right before posting, since earlier
                                ' checks may have run before the user edited them.
                                If IsNt(SIData_report.Text) Then
                                    MsgBox(S_WrongDate(), MsgBoxStyle.OkOnly)
                                Else
                                    If ControllaDate(CDate(SIData.Text), CDate(SIData_report.Text), PD_ProgR, Id_SedeGlobale) = False Then
                                        MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
                                        SIData.Focus()
                                        Exit Sub
                                    End If
                                    'Contabilizza la prima nota Introdotta
                                    Errore = False
                                    ' Errore is cleared before posting. Afterwards the new record
                                    ' number is copied to LastNrPn, both amounts are reset and the
                                    ' form is prepared for the next entry starting from the date.
                                    I_PD_Contab.ICPAggiorna()
                                    LastNrPn.Text = SINr_record.Text
                                    ICPAccount.Text = "0,00"
                                    ICPAccountE.Text = "0,00"
                                    ICPPrepara_inserimento()
                                    I_PD_Adj.ViewTabPage1()
                                    SIData.Focus()
                                End If
                            End If
                        End If
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub ICPAccount_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ICPAccount.Enter
        On Error Resume Next
        ' An empty amount becomes "0.00" and the whole text is selected, so typing replaces it.
        If IsNt(ICPAccount.Text) Then ICPAccount.Text = "0.00"
        With ICPAccount
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub

    Private Sub ICPAccount_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ICPAccount.KeyPress
        ' 13 is Enter and 9 is Tab. A numeric amount goes through ControllaVirgola, is formatted
        ' to two decimals, and focus moves to the euro box. Text that is not numeric leaves focus
        ' where it is, but the key is still swallowed.
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            'CONTROLLO INTRODUZIONE VALUTE
            If IsNumeric(ICPAccount.Text) Then
                Dim importo As String = ICPAccount.Text
                ControllaVirgola(importo)
                ICPAccount.Text = FormatNumber(importo, 2)
                ICPAccountE.Enabled = True
                ICPAccountE.Focus()
            End If
        End If
    End Sub

    Private Sub ICPAccountE_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ICPAccountE.DoubleClick

        ' Double-click recomputes the euro amount, but only when the foreign amount and currency
        ' are set and the report date is a valid date.
        If Not IsNt(ICPAccount.Text) And Not IsNt(PD_Val) And IsDate(SIData_report.Text) Then
            ICPAccountE.Text = FormatNumber(F_CambioInforEuro(CDbl(ICPAccount.Text) + 0, CDate(SIData_report.Text), ICPDValuta.Text), 2)
        End If

    End Sub

    Private Sub ICPAccountE_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ICPAccountE.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter or Tab on a numeric euro amount formats it and enables and focuses the save
        ' button.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If IsNumeric(ICPAccountE.Text) Then
                If IsNt(ICPAccountE.Text) And PD_Val = 1001 Then Exit Sub
                Dim importo As String = ICPAccountE.Text
                ControllaVirgola(importo)
                ICPAccountE.Text = FormatNumber(importo, 2)
                CmdSave1.Enabled = True
                CmdSave1.Focus()
            ElseIf IsNt(ICPAccountE.Text) And PD_Val = 1001 Then
                ICPAccountE.Focus()
                With ICPAccountE
                    .SelectionStart = 0
                    .SelectionLength = Len(.Text)
                End With
            End If
        End If
    End Sub

    Private Sub ICPAccountE_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ICPAccountE.Enter
        On Error Resume Next
        ' Only an empty euro box is filled on entry. With errors ignored, an invalid report date
        ' makes CDate fail, the assignment is skipped and the box stays empty.
        If IsNt(ICPAccountE.Text) Then

            If Not IsNt(ICPAccount.Text) And Not IsNt(PD_Val) Then
                ICPAccountE.Text = FormatNumber(F_CambioInforEuro(CDbl(ICPAccount.Text) + 0, CDate(SIData_report.Text), ICPDValuta.Text))
            End If
        End If
        With ICPAccountE
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub

    Private Sub ICPDescription_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ICPDescription.Enter

        On Error Resume Next
        ' The description can be reached only after an account is chosen. If that account needs a
        ' badge or a contact that is still missing, focus is sent back to the contact combo.
        ' Because of the ElseIf, a badge account is never checked for a contact.
        If IsNt(PD_Conto) = True Then
            ICPDCBItem.Focus()
            'CONTROLLO BADGE
        ElseIf F_UsaBadge(PD_Conto) = True Then
            If IsNt(N_Badge) Then
                ICPDcContatto.Focus()
                Exit Sub
            End If
            'CONTROLLO IDCONTATTO
        ElseIf F_UsaContatto(PD_Conto) = True Then
            If IsNt(PD_Contatto) Then
                ICPDcContatto.Focus()
                Exit Sub
            End If
        End If
        With ICPDescription
            ICPDescription.SelectionStart = 0
            ICPDescription.SelectionLength = Len(ICPDescription.Text)
        End With

    End Sub

    Private Sub ICPDcContatto_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ICPDcContatto.SelectionChangeCommitted

        ' An empty selection is ignored. Otherwise the contact id goes into PD_Contatto and focus
        ' moves on to the description.
        If Not ICPDcContatto.SelectedValue Is Nothing Then

            PD_Contatto = ICPDcContatto.SelectedValue
            ICPDcContatto.Text = ICPDcContatto.GetItemText(ICPDcContatto.SelectedItem)
            ICPDescription.Enabled = True
            ICPDescription.Focus()

        End If

    End Sub

    Private Sub ICPDcContatto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ICPDcContatto.Enter
        ' With an account chosen, badge accounts load every contact and pick the shown text from
        ' N_Badge. If N_Badge is empty, the badge is derived from PD_Contatto, or from
        ' PD_ContattoCp when P_BadgeOri is set. Other accounts load contacts filtered by F_IdTipo
        ' when the account uses contacts.
        If IsNt(PD_Conto) = False Then
            If F_UsaBadge(PD_Conto) = True Then
                sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà  FROM contatti" & " ORDER BY NomeSocietà  + ' ' + Badge"
                CaricaCB(Me.ICPDcContatto, sql, "nomesocietà", "idcontatto")
                If Not IsNt(N_Badge) Then
                    Me.ICPDcContatto.Text = CaricaLikeValore("contatti", "NomeSocietà  + ' ' + Badge", "badge", N_Badge)
                ElseIf IsNt(PD_Contatto) = False Then
                    'Leggi il contatto effettivo del badge scelto
                    Id_Badge = PD_Contatto
                    N_Badge = F_Badge(Id_Badge)
                    Me.ICPDcContatto.Text = CaricaValore("contatti", "nomesocietà + ' ' + badge", "idcontatto", PD_Contatto)
                ElseIf IsNt(P_BadgeOri) = False Then
                    Id_Badge = PD_ContattoCp
                    N_Badge = F_Badge(Id_Badge)
                    Me.ICPDcContatto.Text = CaricaLikeValore("contatti", "NomeSocietà  + ' ' + Badge", "badge", N_Badge)
                End If
            Else
                If IsNt(PD_Conto) = False Then
                    Me.ICPDCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Conto)
                End If
                sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà  FROM contatti"
                If F_UsaContatto(PD_Conto) = True Then
                    ' F_IdTipo's text is appended right after "FROM contatti", so it becomes the
                    ' filter clause of the query.
                    sql = sql & F_IdTipo(PD_Conto)
                End If
                sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge "
                CaricaCB(ICPDcContatto, sql, "nomesocietà", "idcontatto")
            End If
            ' A stored PD_Contatto overrides the text set above with that contact's label.
            If IsNt(PD_Contatto) = False Then
                Me.ICPDcContatto.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge ", "idcontatto", PD_Contatto)
            End If
        Else
            ' With no account chosen, every contact is listed.
            sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà  FROM contatti"
            sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge "
            CaricaCB(ICPDcContatto, sql, "nomesocietà", "idcontatto")
            If IsNt(PD_Contatto) = False Then
                Me.ICPDcContatto.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge ", "idcontatto", PD_Contatto)
            End If
        End If
        With ICPDcContatto
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub

    Private Sub ICPDcContatto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ICPDcContatto.KeyPress

        ' Enter or Tab replaces the typed text with the stored contact's name (without the badge)
        ' and moves on to the description.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            ICPDcContatto.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", PD_Contatto)
            ICPDescription.Enabled = True
            ICPDescription.Focus()
        End If

    End Sub

    Private Sub ICPDcContatto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ICPDcContatto.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        ' KeyData divided by &H10000 keeps only the modifier bits. For example, F3 alone gives 0,
        ' while Ctrl+F3 (&H20072) gives 2. So each key below acts only with no Shift, Ctrl or Alt
        ' held.
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        ' F3 clears the chosen contact and supplier, sets RipetiICP, opens the "anagrafica" form
        ' and hides this one.
        If KeyCode = System.Windows.Forms.Keys.F3 And Shift = 0 Then
            RipetiICP = True
            PD_Contatto = 0
            Id_Fornitore = 0
            LoadForm(("anagrafica"), True)
            Me.Hide()
        End If

        'CONTROLLO CANCELLAZIONE
        If KeyCode = System.Windows.Forms.Keys.Delete And Shift = 0 Then
            ' Delete clears every contact and badge id along with the shown text, so later checks
            ' see no contact.
            PD_Contatto = 0
            Id_Fornitore = 0
            N_Badge = 0
            Id_Badge = 0
            ICPDcContatto.Text = ""
        End If

        'RICERCA DOPO CANCELLAZIONE
        If KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then
            ' F8 lists contacts whose name, badge or combined label contains the typed text,
            ' passed through Controlla_Likestringa. The stored contact's name is then put back,
            ' with any lookup error ignored.
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " FROM contatti "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " nomesocietà like '%" & Controlla_Likestringa(ICPDcContatto.Text) & "%' "
            sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(ICPDcContatto.Text) & "%' "
            sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(ICPDcContatto.Text) & "%' "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            CaricaCB(ICPDcContatto, sql, "nomesocietà", "idcontatto")
            On Error Resume Next
            ICPDcContatto.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", PD_Contatto)
        End If
    End Sub

End Class
