' Collects one entry against an account (conti) and a project (progetti): project, administrative
' and competence site, entry and report dates, account item, optional contact or badge,
' description, currency and amounts. The handlers share their state through variables such as
' C_progetto_2, C_Conto, C_Contatto, C_Valuta, Id_SedeAmm and C_SedeCompetenza rather than reading
' the controls directly. Focus moves forward through project, site, entry date, report date and
' item. The Enter handlers of the administrative site and entry date send the user back to the
' project combo while IsNt holds for C_progetto_2. Command1 runs every check before calling
' Aggiorna, Command2 resets the form and Command4 closes it.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Friend Class S_Partitadoppia_D
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When a C_Conto is set, shows the amount already spent on it for the current project in
    ''' Saldo1 and reads the account row to decide whether a budget is shown. Badge accounts reload
    ''' the contact combo and stop here; other accounts copy account and group into the passing
    ''' variables.
    ''' </summary>
    Private Sub DCBItem_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem.Leave
        If Not IsNothing.IsNt(C_Conto) Then
            On Error Resume Next
            Saldo1.Text = FormatNumber(Speso_budget(0, C_Conto, C_progetto_2, 0, 0), 2)
            rrcd0.Open("select * from conti where idconto= " & C_Conto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            ' S_budget is reset before the check, so an account without a budget never keeps the
            ' figure of the account shown before it.
            S_budget.Text = 0
            ' The budget value from Valore_budget is shown only when Idmastro is 4; for any other
            ' mastro the field stays 0.
            If rrcd0.Fields("Idmastro").Value = 4 Then
                S_budget.Text = FormatNumber(Valore_budget(C_progetto_2, C_Conto), 2)
            End If
            rrcd0.Close()

            If F_UsaBadge(C_Conto) = True Then
                ' Each label joins NomeSocietà and Badge with a space, and the list is sorted by
                ' that same joined text, so display text and sort order match.
                CaricaCB(DataCombo2, "SELECT  " & "IdContatto, NomeSocietà + ' ' + Badge as nomesocietà  From contatti ORDER BY NomeSocietà  + ' ' + Badge", "nomesocietà", "idcontatto")
                On Error Resume Next
                If Not IsNothing.IsNt(C_Contatto) Then
                    ' For an already chosen contact, its id becomes Id_Badge and its badge number
                    ' goes into N_Badge, which Command1 requires before saving a badge account.
                    Id_Badge = C_Contatto
                    N_Badge = F_Badge(Id_Badge)
                    DataCombo2.Text = CaricaValore("contatti", "nomesocietà + ' ' + badge", "idcontatto", C_Contatto)
                End If
                DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
                On Error Resume Next
                ' Leaving here skips the passing-variable assignments below, which apply only to
                ' accounts that do not use badges.
                Exit Sub

            End If
        End If
        If Not IsNothing.IsNt(C_Conto) And Not IsNothing.IsNt(C_IdGruppo_1) Then
            ' Both passing variables are filled only when account and group are both set; Command1
            ' fills them the same way before calling IdContoLeggi.
            Variabile_passaggio = C_Conto
            Variabile_passaggio1 = C_IdGruppo_1
            If Not IsNothing.IsNt(C_Conto) Then

                DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
            End If


        End If
    End Sub

    ''' <summary>
    ''' Committing a project stores its id in C_progetto_2 and, for ids in the accepted range,
    ''' derives the competence site and defaults the administrative site from it.
    ''' </summary>
    Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcProgetto.SelectionChangeCommitted
        If DcProgetto.SelectedValue Is Nothing Then Exit Sub

        Me.Cursor = System.Windows.Forms.Cursors.Default

        C_progetto_2 = DcProgetto.SelectedValue
        DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)

        ' Sede_progetto is called only for ids above 10000001; for example 10000005 looks up its
        ' site, while 10000001 or lower leaves C_SedeCompetenza unchanged.
        If Not IsNothing.IsNt(C_progetto_2) And C_progetto_2 > 10000001 Then
            C_SedeCompetenza = Sede_progetto(C_progetto_2)
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)

            If Not IsNothing.IsNt(C_SedeCompetenza) Then


                ' The administrative site is defaulted only while IsNt holds for Id_SedeAmm, so a
                ' site the user already chose survives a change of project.
                If IsNothing.IsNt(Id_SedeAmm) And Not IsNothing.IsNt(C_SedeCompetenza) Then
                    Id_SedeAmm = C_SedeCompetenza
                End If
            End If

        End If

        ' Both site combos are refreshed even when the id check above failed, so they show
        ' whatever site ids are currently held.
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)

        ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
        ComboSede.Focus()
        Me.Cursor = System.Windows.Forms.Cursors.Default

    End Sub

    Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)


        ' Enter (13) moves on to the site only once a project has been committed.
        If KeyAscii = 13 Then
            If Not IsNothing.IsNt(C_progetto_2) Then
                ComboSede.Focus()
            End If


        End If

    End Sub
    ''' <summary>
    ''' F8 reloads the project list filtered by the typed text and limited to projects with chiuso 0
    ''' or null; F9 reloads every project unfiltered.
    ''' </summary>
    Private Sub DcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then

            sql = "Select id,titolobreve from progetti"
            If InStr(1, sql, "where") = 0 Then
                sql = sql & vbCrLf & " where "
            Else

                sql = sql & vbCrLf & " and "
            End If

            ' The typed text passes through Controlla_Likestringa and sits between % wildcards, so
            ' typing ros matches any titolobreve containing ros.
            sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DcProgetto.Text) & "%' "

            sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
            CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            On Error Resume Next
            ' After the reload the text is restored from C_progetto_2 and fully selected, so the
            ' next keystroke replaces it.
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_2)

            With DcProgetto
                .Select(0, Len(.Text))
            End With

        End If

        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then

            sql = "Select id,titolobreve from progetti"

            sql = sql & vbCrLf & "    order by titolobreve"
            CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            On Error Resume Next
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_2)

            With DcProgetto
                .Select(0, Len(.Text))
            End With
        End If
    End Sub

    Private Sub DcProgetto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Leave
        If IsNothing.IsNt(C_progetto_2) Then
            Exit Sub
        End If
        ' The item list is loaded only once a project is set; leaving the combo with no project
        ' loads nothing.
        CaricaDcBitem()
    End Sub

    Private Sub ComboSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm.Enter
        If IsNothing.IsNt(C_progetto_2) Then
            DcProgetto.Focus()
            Exit Sub

        End If

        ' Same default as on project selection: the competence site fills the administrative site
        ' only when none is held yet.
        If IsNothing.IsNt(Id_SedeAmm) And Not IsNothing.IsNt(C_SedeCompetenza) Then
            Id_SedeAmm = C_SedeCompetenza
        End If

        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)
        ComboSedeAmm.Select(0, Len(ComboSedeAmm.Text))

    End Sub

    Private Sub ComboSedeAmm_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted
        If ComboSedeAmm.SelectedValue Is Nothing Then Exit Sub

        ' Focus moves to the entry date only after a usable site id has been stored.
        Id_SedeAmm = ComboSedeAmm.SelectedValue
        ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)
        If Not IsNothing.IsNt(Id_SedeAmm) Then
            Data.Focus()
        End If

    End Sub

    Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' Both Enter (13) and Tab (9) advance to the entry date, again only once a site is held.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If Not IsNothing.IsNt(Id_SedeAmm) Then
                Data.Focus()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Checks run in a fixed order: project, account against counter-account, required contact or
    ''' badge, currency, amounts, then dates. Each failure focuses the relevant field and returns
    ''' before Aggiorna.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

        Me.Cursor = System.Windows.Forms.Cursors.Default
        On Error Resume Next


        If IsNothing.IsNt(C_progetto_2) Then
            MsgBox(S_WrongData)
            DcProgetto.Focus()
            Exit Sub
        End If

        ' Rejects the same account on both sides when the contact equals C_fornitore_2 and is
        ' non-zero; with C_Conto and C_conto_2 both 120, contacts 35 and 35 fail while 35 and 36
        ' pass.
        If C_Conto = C_conto_2 And (C_Contatto = C_fornitore_2 And C_Contatto <> 0) Then
            MsgBox(S_WarnAccContraAcc)
            DCBItem.Focus()
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub

        End If

        ' Covers the remaining same-account case, where neither side has a contact.
        If C_Conto = C_conto_2 And IsNothing.IsNt(C_Contatto) And IsNothing.IsNt(C_fornitore_2) Then
            MsgBox(S_WarnAccContraAcc)
            DCBItem.Focus()
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub

        End If
        If Not IsNothing.IsNt(C_Conto) And Not IsNothing.IsNt(C_IdGruppo_1) Then
            Variabile_passaggio = C_Conto
            Variabile_passaggio1 = C_IdGruppo_1
            ' When IdContoLeggi returns True for this account and group, a contact is mandatory
            ' and focus goes to DataCombo2.
            If IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) = True Then
                If IsNothing.IsNt(C_Contatto) Then
                    DataCombo2.Focus()
                    Exit Sub
                End If
            End If
        End If
        ' Badge accounts also need N_Badge, which DCBItem_Leave fills from the chosen contact.
        If F_UsaBadge(C_Conto) = True Then
            If IsNothing.IsNt(N_Badge) Then
                DataCombo2.Focus()
                Exit Sub
            End If
        End If

        If IsNothing.IsNt(C_Valuta) Then
            MsgBox(S_WrongData)
            DataCombo4.Focus()
        Else
            ' Unless Check3 is checked, accountE must not be empty.
            If Check3.CheckState <> System.Windows.Forms.CheckState.Checked Then
                If IsNothing.IsNt(accountE.Text) Then
                    MsgBox(S_WrongBalance)
                    accountE.Focus()
                    Exit Sub
                End If

            End If
            ' Amount rules by currency id: both boxes empty always fails, C_Valuta 1001 requires
            ' accountE, and any id above 1001 requires account. For example, C_Valuta 1003 with
            ' account empty fails even when accountE is filled.
            If IsNothing.IsNt(account.Text) And IsNothing.IsNt(accountE.Text) Then
                MsgBox(S_WrongAmount, MsgBoxStyle.Critical)
                Errore = True
            ElseIf C_Valuta = 1001 And IsNothing.IsNt(accountE.Text) Then
                MsgBox(S_WrongAmount, MsgBoxStyle.Critical)
                Errore = True

            ElseIf IsNothing.IsNt(account.Text) And C_Valuta > 1001 Then
                MsgBox(S_WrongAmount, MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
                Errore = True
            Else

                Errore = False
                ' ControllaDate checks entry and report date against the project and
                ' Id_SedeGlobale and blocks on failure; a report date failing DataValiditaProgetto
                ' only asks, and No cancels the save.
                If ControllaDate(Data.Text, Data_report.Text, C_progetto_2, Id_SedeGlobale) <> True Then
                    MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
                    Data.Focus()
                Else
                    If DataValiditaProgetto(CDate(Data_report.Text), C_progetto_2) <> True Then
                        If MsgBox(S_NonElDate(), MsgBoxStyle.YesNo, CStr(16)) = MsgBoxResult.No Then Exit Sub
                    End If

                    Call Aggiorna()
                    ' Errore is tested after Aggiorna, so a failed save leaves the amounts on
                    ' screen; they are reset to 0,00 only after success.
                    If Errore Then Exit Sub
                    account.Text = "0,00"
                    accountE.Text = "0,00"

                    Me.Cursor = System.Windows.Forms.Cursors.Default
                    ' When one of these forms is loaded the form closes right after saving instead
                    ' of staying open for another entry.
                    If IsLd("MovimentiFiltri_Pd") Then
                        Me.Close()
                        Exit Sub
                    End If
                    If IsLd("movimenti_contabilità_Cerca") Then
                        Me.Close()
                        Exit Sub
                    End If

                    If IsLd("MovimentiFiltri_Pd") Then
                        C_conto_2 = 0
                        C_fornitore_2 = 0
                        C_progetto_2 = 0
                        Scegli_Badge.Close()

                        Me.Close()
                        Exit Sub
                    End If
                    ' For these callers the shared account, supplier and project ids are also
                    ' zeroed and Scegli_Badge is closed before this form closes.
                    If IsLd("movimenti_conto_1") = True Then
                        C_conto_2 = 0
                        C_fornitore_2 = 0
                        C_progetto_2 = 0
                        Scegli_Badge.Close()

                        Me.Close()
                        Exit Sub
                    End If
                    If IsLd("movimentiBadge_filtra") = True Then
                        C_conto_2 = 0
                        C_fornitore_2 = 0
                        C_progetto_2 = 0
                        Scegli_Badge.Close()

                        Me.Close()
                        Exit Sub
                    End If
                    On Error Resume Next
                    ' With no listed caller loaded the form stays open and focus returns to the
                    ' entry date for the next entry.
                    Data.Focus()
                End If
            End If


        End If
    End Sub

    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        ' The form is disabled while every control returns to its Seleziona placeholder and the
        ' shared ids are zeroed; the amount boxes stay disabled until a currency is chosen again
        ' in DataCombo4.
        Me.Enabled = False
        Me.Cursor = System.Windows.Forms.Cursors.Default
        DCBItem.Text = "Seleziona"
        DcProgetto.Text = "Seleziona"

        Description.Text = "Seleziona"

        DataCombo2.Text = "Seleziona"
        DataCombo4.Text = "Seleziona"
        Data_report.Text = ""
        Data.Text = FormatDateTime(Now, DateFormat.ShortDate)
        C_progetto_2 = 0
        Nr_record.Text = ""

        account.Enabled = False
        accountE.Enabled = False


        C_Conto = 0
        C_IdGruppo_1 = 0
        C_Contatto = 0
        account.Text = "0,00"
        Frame1.Visible = True
        Me.Enabled = True
        Me.Cursor = System.Windows.Forms.Cursors.Default
        DcProgetto.Focus()
        Exit Sub
    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        ' P_BadgeOri and Id_Valuta are cleared before closing, so the next opening does not
        ' inherit them.
        P_BadgeOri = ""
        Id_Valuta = 0
        Me.Close()
        Exit Sub

    End Sub


    Private Sub Data_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data.Enter
        If IsNothing.IsNt(C_progetto_2) Then
            DcProgetto.Focus()
            Exit Sub
        End If


        ' An empty entry date defaults to today before the text is selected for overtyping.
        If IsNothing.IsNt(Data.Text) Then
            Data.Text = Today
        End If

        With Data
            .Select(0, Len(.Text))
        End With

    End Sub

    Private Sub Data_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' On Enter, Formatta_data rewrites Val_Data in place and sets valida; only a valid,
        ' rewritten date replaces the box text.
        If KeyAscii = 13 Then

            If Not IsNothing.IsNt(Data.Text) Then
                Val_Data = Data.Text

                Call Formatta_data(Val_Data, valida)
                If valida = False Then
                    With Data
                        .Select(0, Len(.Text))
                    End With
                    Data.Focus()
                Else
                    Data.Text = Val_Data
                    If Not IsNothing.IsNt(C_progetto_2) Then
                        ' With a report date present both dates are checked as a pair; without one
                        ' the entry date is checked against itself.
                        If Not IsNothing.IsNt(Data_report.Text) Then
                            If ControllaDate(Data.Text, Data_report.Text, C_progetto_2, Id_SedeGlobale) <> True Then

                                MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
                                Data.Focus()
                                Exit Sub
                            Else
                                If DataValiditaProgetto(CDate(Data_report.Text), C_progetto_2) <> True Then


                                    ' A report date outside the project validity only asks for
                                    ' confirmation; No keeps focus here instead of moving to the
                                    ' report date.
                                    If MsgBox(S_NonElDate(), MsgBoxStyle.YesNo, CStr(16)) = MsgBoxResult.No Then Exit Sub
                                End If


                            End If

                        Else
                            If ControllaDate(Data.Text, Data.Text, C_progetto_2, Id_SedeGlobale) <> True Then

                                MsgBox(S_WrongDate(), MsgBoxStyle.Critical)

                                Data.Focus()
                                Exit Sub
                            End If
                        End If
                    End If
                    Data_report.Focus()

                End If


            End If

        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub Data_report_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data_report.Enter
        If Not IsDate(Data.Text) Then
            MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
            Data.Focus()
            Exit Sub
        End If

        ' The entry date replaces the report date only when the report date is not a valid date or
        ' is still today's, so a report date set by the user is kept.
        If Not IsDate(Data_report.Text) OrElse CDate(Data_report.Text) = Today Then Data_report.Text = Data.Text
        If ControllaDate(Data.Text, Data_report.Text, C_progetto_2, Id_SedeGlobale) <> True Then
            MsgBox(S_WrongDate(), MsgBoxStyle.Critical)

            Data.Focus()

        Else


            With Data_report
                .Select(0, Len(.Text))
            End With
        End If

    End Sub

    Private Sub Data_report_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data_report.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' On Enter the report date is rewritten by Formatta_data, then the entry date is checked
        ' alone and afterwards the pair; either failure sends focus back to Data.
        If KeyAscii = 13 Then
            Val_Data = Data_report.Text
            Call Formatta_data(Val_Data, valida)

            If valida = False Then
                With Data_report
                    .Select(0, Len(.Text))
                End With
                Data_report.Focus()
                Exit Sub
            End If
            Data_report.Text = Val_Data
            If ControllaDate(Data.Text, Data.Text, C_progetto_2, Id_SedeGlobale) <> True Then
                MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
                Data.Focus()
                Exit Sub
            End If
            If ControllaDate(Data.Text, Data_report.Text, C_progetto_2, Id_SedeGlobale) <> True Then
                MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
                Data.Focus()
                Exit Sub
            End If

            ' An empty invoice date defaults to the rewritten report date before focus moves to
            ' the account item.
            If IsNothing.IsNt(DataFattura.Text) Then
                DataFattura.Text = Val_Data
            End If
            DCBItem.Focus()

        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub

    Private Sub Description_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Description.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' On Enter an empty description keeps focus here; otherwise Ref_Nr is enabled and focus
        ' goes to NumeroFattura.
        If KeyAscii = 13 Then

            C_descrizione = Description.Text
            If IsNothing.IsNt(C_descrizione) Then

                Exit Sub
            End If
            Ref_Nr.Enabled = True

            NumeroFattura.Focus()

        End If


    End Sub

    Private Sub Description_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Description.Leave
        ' Only real text is stored, so the Seleziona placeholder set by Command2 never reaches
        ' C_descrizione.
        If Description.Text <> "" And Description.Text <> "Seleziona" Then
            C_descrizione = Description.Text

        End If

    End Sub

    ''' <summary>
    ''' Choosing a currency stores C_Valuta, fills any empty amount with 0 and enables both amount
    ''' boxes, which Command2 had disabled.
    ''' </summary>
    Private Sub DataCombo4_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataCombo4.SelectionChangeCommitted
        If DataCombo4.SelectedValue Is Nothing Then Exit Sub

        C_Valuta = DataCombo4.SelectedValue
        DataCombo4.Text = DataCombo4.GetItemText(DataCombo4.SelectedItem)

        If Not IsNothing.IsNt(C_Valuta) Then
            If IsNothing.IsNt(account.Text) Then
                account.Text = 0
            End If

            If IsNothing.IsNt(accountE.Text) Then
                accountE.Text = 0
            End If

            account.Enabled = True
            accountE.Enabled = True

            account.Focus()
        Else
            DataCombo4.Focus()
        End If

    End Sub

    Private Sub DataCombo4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo4.Enter
        On Error Resume Next

        With DataCombo4
            .Select(0, Len(DataCombo4.Text))
        End With

    End Sub

End Class
