' Event handlers of a data-entry form that collects an account, a project, sites, two dates, a
' description, a currency and two amounts, then hands them to Aggiorna. The handlers share state
' through form- or module-level variables such as C_Conto, C_progetto_2, C_SedeCompetenza,
' Id_SedeAmm, C_Valuta and N_Badge. Focus moves along a set path: from the project to ComboSede,
' from ComboSedeAmm to Data, from Data to Data_report and then to DCBItem. Several Enter handlers
' send focus back to DcProgetto while no project is set, so a project has to be chosen first.
' Command1_Click checks those values again in a fixed order before saving, and Command2_Click
' resets them all.
#Region "Imports"

Imports System.Windows.Forms
#End Region


Partial Friend Class S_Partita_doppia_aa
    Inherits System.Windows.Forms.Form

    ' inizio modifica giugno 2017
    Private Sub DCBItem_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem.Leave

        ' When an account is set, Saldo1 shows the Speso_budget figure for the account and current
        ' project, rounded to two decimals. For badge accounts the contact combo is reloaded with
        ' name plus badge and the routine exits early, so the group block below runs only for
        ' accounts where F_UsaBadge is false.
        If Not IsNothing.IsNt(C_Conto) Then

            Saldo1.Text = FormatNumber(Speso_budget(0, C_Conto, C_progetto_2, 0, 0), 2)

            If F_UsaBadge(C_Conto) Then

                CaricaCB(DataCombo2, "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà  From contatti ORDER BY NomeSocietà  + ' ' + Badge", "nomesocietà", "idcontatto")
                ' From here on, a failing lookup is skipped instead of stopping the handler, so
                ' the combo texts may stay as they were.
                On Error Resume Next

                If Not IsNothing.IsNt(C_Contatto) Then


                    ' This is one place that fills Id_Badge and N_Badge, and Command1_Click
                    ' refuses to save a badge account while N_Badge is unset.
                    Id_Badge = C_Contatto

                    N_Badge = F_Badge(Id_Badge)


                    DataCombo2.Text = CaricaValore("contatti", "nomesocietà + ' ' + badge", "idcontatto", C_Contatto)


                End If


                DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)

                On Error Resume Next

                Exit Sub

            End If

        End If

        ' Stores the account and group pair that Command1_Click later passes to IdContoLeggi. Both
        ' operands of And are always evaluated.
        If Not IsNothing.IsNt(C_Conto) And Not IsNothing.IsNt(C_IdGruppo_1) Then

            Variabile_passaggio = C_Conto
            Variabile_passaggio1 = C_IdGruppo_1

            If Not IsNothing.IsNt(C_Conto) Then

                DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)

            End If

        End If

    End Sub
    ' fine modifica giugno 2017

    Private Sub DcProgetto_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DcProgetto.SelectionChangeCommitted
        ' Returns when nothing is selected, so C_progetto_2 is only overwritten by a real
        ' selection.
        If DcProgetto.SelectedValue Is Nothing Then
            Return
        End If
        Me.Cursor = Cursors.Default
        C_progetto_2 = DcProgetto.SelectedValue

        DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)

        ' The project's site is looked up only for ids above 10000001. For example, id 10000002
        ' loads the site, while id 10000001 leaves the site fields unchanged.
        If Not IsNothing.IsNt(C_progetto_2) And C_progetto_2 > 10000001 Then

            C_SedeCompetenza = Sede_progetto(C_progetto_2)

            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)

            If Not IsNothing.IsNt(C_SedeCompetenza) Then

                ' The site read from the project becomes Id_SedeAmm only while Id_SedeAmm is still
                ' unset, so a ComboSedeAmm choice made earlier is kept.
                If IsNothing.IsNt(Id_SedeAmm) And Not IsNothing.IsNt(C_SedeCompetenza) Then
                    Id_SedeAmm = C_SedeCompetenza

                    ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)

                End If

            End If
        End If

        ComboSede.Focus()
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
        ' Enter (code 13) advances to ComboSede only once a project is set. Otherwise focus stays
        ' on the combo.
        If Asc(e.KeyChar) = 13 Then
            If Not IsNothing.IsNt(C_progetto_2) Then

                ComboSede.Focus()

            End If
        End If

    End Sub
    Private Sub DcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto.KeyUp
        ' F8 with Shift not held reloads the combo with open projects whose short title contains
        ' the typed text.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then

            sql = "Select id,titolobreve from progetti"

            ' The query was just rebuilt without a where, so InStr returns 0, the Else branch runs
            ' and the and line is jumped over.
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo salta
            End If

            sql = sql & vbCrLf & " and "

salta:

            ' The typed text, after Controlla_Likestringa, is wrapped in % wildcards. For example,
            ' typing mare gives titolobreve like '%mare%'.
            sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DcProgetto.Text) & "%' "

            ' Keeps only projects whose chiuso flag is 0 or null, sorted by title.
            sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"

            CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            ' Lookup errors are ignored from here on. The title of the project already held in
            ' C_progetto_2 is put back and fully selected, so the next keystroke replaces it.
            On Error Resume Next
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_2)

            With DcProgetto

                .Select(0, Len(.Text))

            End With

        End If
        ' F9 reloads every project, closed ones included, with no text filter.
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
        ' Loading DCBItem through CaricaDcBitem depends on a project having been chosen first.
        If IsNothing.IsNt(C_progetto_2) = False Then
            CaricaDcBitem()

        End If

    End Sub
    Private Sub ComboSedeAmm_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted
        If ComboSedeAmm.SelectedValue Is Nothing Then
            Return
        End If
        ' A committed selection moves straight on to the entry date.
        Id_SedeAmm = ComboSedeAmm.SelectedValue

        ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)

        If Not IsNothing.IsNt(Id_SedeAmm) Then

            Data.Focus()

            Exit Sub

        End If
    End Sub
    Private Sub ComboSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm.Enter

        ' No project yet: focus goes back to DcProgetto before anything else.
        If Not IsNothing.IsNt(C_progetto_2) Then
        Else
            DcProgetto.Focus()
            Exit Sub
        End If

        ' When ComboSedeAmm is empty, it defaults to the project's site C_SedeCompetenza. If that
        ' is also unset, the control is left untouched and only its text is selected.
        If Not IsNothing.IsNt(Id_SedeAmm) Then
        Else
            If Not IsNothing.IsNt(C_SedeCompetenza) Then
                Id_SedeAmm = C_SedeCompetenza
            Else
                GoTo salta
            End If

            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)

        End If

salta:

        With ComboSedeAmm
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
        ' Both Enter (13) and Tab (9) advance to Data, but only once Id_SedeAmm is set.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If Not IsNothing.IsNt(Id_SedeAmm) Then

                Data.Focus()

            End If

        End If

    End Sub
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

        ' Checks run in order and each failure exits with focus on the field at fault: currency,
        ' project, amount accountE (waived when Check3 is checked), then the amounts per currency.
        If Not IsNothing.IsNt(C_Valuta) Then
        Else
            MsgBox(S_WrongData)
            DataCombo4.Focus()
            Exit Sub
        End If

        If Not IsNothing.IsNt(C_progetto_2) Then
        Else

            MsgBox(S_MancaProgetto)

            DcProgetto.Focus()

            Exit Sub

        End If


        If Check3.CheckState = CheckState.Checked Then
        Else
            If Not IsNothing.IsNt(accountE.Text) Then
            Else
                MsgBox(S_WrongBalance)
                accountE.Focus()
                Exit Sub
            End If
        End If


        ' Rejects the entry when both amount fields are empty.
        If IsNothing.IsNt(account.Text) And IsNothing.IsNt(accountE.Text) Then
            MsgBox(S_WrongAmount, MsgBoxStyle.Critical)
            Errore = True
            Exit Sub
        End If

        ' Currency 1001 requires accountE, and any currency above 1001 requires account. For
        ' example, C_Valuta 1002 with account empty stops here, while a value below 1001 with
        ' account empty passes this block.
        If C_Valuta = 1001 Then

            If Not IsNothing.IsNt(accountE.Text) Then
            Else
                MsgBox(S_WrongAmount, MsgBoxStyle.Critical)
                Errore = True
                Exit Sub
            End If
        Else

            If Not IsNothing.IsNt(account.Text) Then
            Else
                If C_Valuta > 1001 Then

                    MsgBox(S_WrongAmount, MsgBoxStyle.Critical)
                    Errore = True
                    Exit Sub

                End If
            End If
        End If


        ' From here on, including Aggiorna and the closing logic, runtime errors are reported and
        ' the save stops.
        On Error GoTo Errore_salvataggio
        ' The same account on both sides is refused when both sides carry the same non-zero
        ' contact, or when neither carries one. For example, accounts 5 and 5 with contacts 7 and
        ' 7 are refused, while contacts 7 and 8 pass.
        If C_Conto = C_conto_2 And (C_Contatto = C_fornitore_2 And C_Contatto <> 0) Then
            MsgBox(S_WarnAccContraAcc)
            DCBItem.Focus()
            Me.Cursor = Cursors.Default
            Exit Sub
        ElseIf C_Conto = C_conto_2 And IsNothing.IsNt(C_Contatto) And IsNothing.IsNt(C_fornitore_2) Then
            MsgBox(S_WarnAccContraAcc)
            DCBItem.Focus()
            Me.Cursor = Cursors.Default
            Exit Sub
        End If

        If Not IsNothing.IsNt(C_Conto) And Not IsNothing.IsNt(C_IdGruppo_1) Then

            Variabile_passaggio = C_Conto
            Variabile_passaggio1 = C_IdGruppo_1

            ' When IdContoLeggi accepts the account and group pair, a contact becomes mandatory.
            ' Focus moves to DataCombo2 without a message.
            If IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) Then


                If Not IsNothing.IsNt(C_Contatto) Then
                Else
                    DataCombo2.Focus()
                    Exit Sub
                End If


            End If
        End If

        ' Badge accounts need N_Badge, which DCBItem_Leave fills from the selected contact.
        If F_UsaBadge(C_Conto) Then
            If Not IsNothing.IsNt(N_Badge) Then
            Else
                DataCombo2.Focus()
                Exit Sub
            End If
        End If

        ' Cleared here so that the test after Aggiorna reacts only to the value Aggiorna leaves in
        ' Errore.
        Errore = False

        If Not IsNothing.IsNt(Data_report.Text) Then '' aggiunta IF
        Else
            MsgBox(S_WrongDate)
            Exit Sub
        End If

        ' A date text that CDate cannot convert raises an error here, which goes to
        ' Errore_salvataggio and shows its description.
        If ControllaDate(CDate(Data.Text), CDate(Data_report.Text), C_progetto_2, Id_SedeGlobale) = True Then
        Else
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Data.Focus()
            Exit Sub
        End If

        Aggiorna()
        If Errore Then Exit Sub

        ' Amounts are reset with a comma as the decimal separator.
        account.Text = "0,00"
        accountE.Text = "0,00"

        Me.Cursor = Cursors.Default
        ' When one of these forms is loaded, the save also ends the session: shared ids are
        ' zeroed, Scegli_Badge is closed and this form closes. For movimenti_contabilità_Cerca the
        ' form closes without zeroing them. Otherwise the form stays open for the next entry.
        If IsLd("MovimentiFiltri_Pd") = True Then
            C_conto_2 = 0
            C_fornitore_2 = 0
            C_progetto_2 = 0
            Scegli_Badge.Close()
            Close()
            Exit Sub
        End If

        If IsLd("movimenti_contabilità_Cerca") = True Then
            Close()
            Exit Sub
        End If

        If IsLd("movimentiBadge_filtra") = True Then
            C_conto_2 = 0
            C_fornitore_2 = 0
            C_progetto_2 = 0
            Scegli_Badge.Close()
            Close()
            Exit Sub
        End If

        If IsLd("movimenti_conto_1") = True Then
            C_conto_2 = 0
            C_fornitore_2 = 0
            C_progetto_2 = 0
            Scegli_Badge.Close()
            Close()
            Exit Sub
        End If

        Data.Focus()
        Exit Sub

' Reached only through the error handler set above. Any runtime error from the account checks to
' the closing logic ends up here.
Errore_salvataggio:
        Me.Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical)

    End Sub
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        ' The form is disabled while the fields go back to the Seleziona placeholders, today's
        ' entry date and zeroed ids.
        Me.Enabled = False
        Me.Cursor = Cursors.Default
        DCBItem.Text = "Seleziona"

        DcProgetto.Text = "Seleziona"
        Description.Text = "Seleziona"
        DataCombo2.Text = "Seleziona"
        DataCombo4.Text = "Seleziona"
        Data_report.Text = ""
        Data.Text = FormatDateTime(Now, DateFormat.ShortDate)
        C_progetto_2 = 0
        Nr_record.Text = ""

        ' The amount fields stay disabled until a currency is chosen in DataCombo4, whose handlers
        ' enable them again.
        account.Enabled = False
        accountE.Enabled = False

        C_Conto = 0
        C_IdGruppo_1 = 0

        C_Contatto = 0
        C_Valuta = 0

        account.Text = "0,00"
        accountE.Text = "0,00"

        Frame1.Visible = True

        Me.Enabled = True
        Me.Cursor = Cursors.Default
        DcProgetto.Focus()
    End Sub
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click

        ' Clears Id_Valuta and P_BadgeOri before closing, so the next form that reads them starts
        ' without a value.
        Id_Valuta = 0

        P_BadgeOri = ""

        Close()

    End Sub
    Private Sub Data_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data.Enter

        ' The entry date cannot be edited before a project is chosen. An empty date defaults to
        ' today, and the text is selected for overtyping.
        If Not IsNothing.IsNt(C_progetto_2) Then
        Else
            DcProgetto.Focus()
            Exit Sub
        End If

        If Not IsNothing.IsNt(Data.Text) Then
        Else
            Data.Text = Today
        End If

        With Data
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Data_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' On Enter, Formatta_data receives Val_Data and valida, and the code then reads both. An
        ' invalid date keeps focus with the text selected, while a valid one is written back and
        ' focus moves on to Data_report.
        If KeyAscii = 13 Then
            If Not IsNothing.IsNt(Data.Text) Then


                Val_Data = Data.Text

                Formatta_data(Val_Data, valida)

                If valida = False Then
                    With Data
                        .Select(0, Len(.Text))
                    End With
                    Data.Focus()

                Else
                    Data.Text = Val_Data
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

        ' The entry date must be valid before the report date can be edited, because both are
        ' converted with CDate below.
        If IsDate(Data.Text) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Data.Focus()
            Exit Sub
        End If

        ' The entry date replaces the report date only when the report date is not a valid date or
        ' is still today's, so a report date set by the user is kept.
        If Not IsDate(Data_report.Text) OrElse CDate(Data_report.Text) = Today Then Data_report.Text = Data.Text

        ' Each date pair is checked with ControllaDate for the current project and Id_SedeGlobale.
        ' A failure sends focus back to Data.
        If ControllaDate(CDate(Data.Text), CDate(Data_report.Text), C_progetto_2, Id_SedeGlobale) = True Then
        Else
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Data.Focus()
            Exit Sub
        End If

        With Data_report
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Data_report_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data_report.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter formats the report date. An invalid date exits with the text selected. A valid one
        ' is checked against Data through ControllaDate, then against the project's validity.
        If KeyAscii = 13 Then


            Val_Data = Data_report.Text

            Formatta_data(Val_Data, valida)

            If valida = False Then


                With Data_report
                    .Select(0, Len(.Text))
                End With
                Data_report.Focus()

                Exit Sub

            Else
                Data_report.Text = Val_Data

            End If

            If ControllaDate(CDate(Data.Text), CDate(Data_report.Text), C_progetto_2, Id_SedeGlobale) = True Then
            Else
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                Data.Focus()
                Exit Sub

            End If

            ' verifica se data non supere quella validità
            If DataValiditaProgetto(CDate(Data_report.Text), C_progetto_2) Then
            Else
                ' Only a warning: the handler carries on, fills DataFattura and moves to DCBItem.
                MsgBox(S_NonElDate, MsgBoxStyle.Critical)
            End If

            ' An empty DataFattura takes the formatted report date.
            If Not IsNothing.IsNt(DataFattura.Text) Then
            Else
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
        If Asc(e.KeyChar) = 13 Then
            ' An empty description keeps focus here. Otherwise Ref_Nr is enabled and focus moves
            ' to NumeroFattura.
            C_descrizione = Description.Text
            If Not IsNothing.IsNt(C_descrizione) Then
            Else
                Exit Sub
            End If

            Ref_Nr.Enabled = True
            NumeroFattura.Focus()
        End If
    End Sub
    Private Sub Description_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Description.Leave
        ' Keeps the Seleziona placeholder set by Command2_Click out of C_descrizione.
        If Not IsNothing.IsNt(Description.Text) And Description.Text <> "Seleziona" Then
            C_descrizione = Description.Text
        End If
    End Sub
    Private Sub DataCombo4_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo4.SelectionChangeCommitted
        If DataCombo4.SelectedValue Is Nothing Then
            Return
        End If
        ' Choosing a currency puts 0 into empty amount fields and enables both, which
        ' Command2_Click had disabled.
        C_Valuta = DataCombo4.SelectedValue

        DataCombo4.Text = DataCombo4.GetItemText(DataCombo4.SelectedItem)

        If Not IsNothing.IsNt(C_Valuta) Then

            If Not IsNothing.IsNt(account.Text) Then
            Else
                account.Text = 0
            End If

            If Not IsNothing.IsNt(accountE.Text) Then
            Else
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
        ' Errors from selecting the text are ignored.
        On Error Resume Next
        With DataCombo4
            .Select(0, Len(DataCombo4.Text))
        End With
    End Sub
    Private Sub DataCombo4_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo4.KeyPress
        ' Enter repeats the currency-selection logic for a currency already set, and keeps focus
        ' on the combo while none is set.
        If Asc(e.KeyChar) = 13 Then
            If Not IsNothing.IsNt(C_Valuta) Then

                If Not IsNothing.IsNt(account.Text) Then
                Else
                    account.Text = 0
                End If

                If Not IsNothing.IsNt(accountE.Text) Then
                Else
                    accountE.Text = 0
                End If

                account.Enabled = True
                accountE.Enabled = True
                account.Focus()

            Else

                DataCombo4.Focus()

            End If
        End If
    End Sub
    Private Sub Controlla_data()
        ' inizio giugno 2017
        On Error Resume Next

        If Not IsNothing.IsNt(Data.Text) Then
        Else
            Exit Sub
        End If

        ' Checks the entry date against itself first, then against Data_report, and then the
        ' project's validity for the report date. Each failure shows a message.
        If ControllaDate(CDate(Data.Text), CDate(Data.Text), C_progetto_2, Id_SedeGlobale) = True Then
        Else
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Data.Focus()
            Exit Sub
        End If

        If ControllaDate(CDate(Data.Text), CDate(Data_report.Text), C_progetto_2, Id_SedeGlobale) = True Then
        Else
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Data_report.Focus()
            Exit Sub
        End If

        ' verifica se data non supere quella validità
        If DataValiditaProgetto(CDate(Data_report.Text), C_progetto_2) Then
            ' A valid date ends the check silently. An invalid one only shows S_NonElDate.
            Exit Sub
        Else
            MsgBox(S_NonElDate, MsgBoxStyle.Critical)
        End If


    End Sub

End Class
