' Handles a form for entering one double-entry accounting movement: the user picks a project, an
' item account, offices, dates, currency and amounts, and Command1 validates them and saves
' through Aggiorna. The handlers share module-level state (C_progetto_2, C_Conto, C_Contatto,
' Id_SedeAmm, C_Valuta, Errore and others) instead of passing values, so each handler reads what
' earlier ones stored. The project must be chosen first: the Enter handlers of ComboSedeAmm and
' Data send focus back to DcProgetto while C_progetto_2 is unset. Enter keys move focus along
' project, office, entry date, report date and item, and the amount fields stay disabled until a
' currency is committed.
Imports System.Math
Imports VB = Microsoft.VisualBasic


Partial Class S_Partitadoppia_A
    Inherits System.Windows.Forms.Form

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths

#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths

    Public WithEvents Check3 As System.Windows.Forms.CheckBox
    Public WithEvents DcProgetto As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' On leaving the item combo with an account set, shows that account's spent budget for the
    ''' current project in Saldo1 to two decimals. When F_UsaBadge is true for the account, it
    ''' reloads DataCombo2 with contacts labelled by company name plus badge, restores the current
    ''' contact and badge, and returns without the group handling below.
    ''' </summary>
    Private Sub DCBItem_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem.Leave

        If IsNt(C_Conto) = False Then
            Saldo1.Text = FormatNumber(GestisciBudgetTmp.Speso_budget(0, C_Conto, C_progetto_2, 0, 0), 2)

            If F_UsaBadge(C_Conto) = True Then
                CaricaCB(DataCombo2, "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà  From contatti ORDER BY NomeSocietà  + ' ' + Badge", "nomesocietà", "idcontatto")
                ' From here on, runtime errors in this handler are skipped, so a failed lookup
                ' leaves the combo text as it was instead of raising.
                On Error Resume Next
                If IsNt(C_Contatto) = False Then
                    Id_Badge = C_Contatto
                    N_Badge = F_Badge(Id_Badge)
                    DataCombo2.Text = CaricaValore("contatti", "nomesocietà + ' ' + badge", "idcontatto", C_Contatto)
                End If
                DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
                On Error Resume Next
                Exit Sub
            End If
        End If

        ' Both account and group must be set before they are copied into the Variabile_passaggio
        ' pair and the item text is restored.
        If Not IsNt(C_Conto) And Not IsNt(C_IdGruppo_1) Then
            Variabile_passaggio = C_Conto
            Variabile_passaggio1 = C_IdGruppo_1
            If IsNt(C_Conto) = False Then
                DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Runs only on a committed choice; a commit with no selected value is ignored, so C_progetto_2
    ''' keeps its previous value.
    ''' </summary>
    Private Sub DcProgetto_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DcProgetto.SelectionChangeCommitted
        If DcProgetto.SelectedValue Is Nothing Then Exit Sub
        Me.Cursor = System.Windows.Forms.Cursors.Default

        C_progetto_2 = DcProgetto.SelectedValue
        DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)

        ' The office lookup runs only for project ids above 10000001; for example 10000002 loads
        ' its office, while 10000001 leaves ComboSede unchanged.
        If IsNt(C_progetto_2) = False And C_progetto_2 > 10000001 Then

            C_SedeCompetenza = Sede_progetto(C_progetto_2)

            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
            If IsNt(C_SedeCompetenza) = False Then
                ' The administrative office takes the project's office only while it is still
                ' unset, so an office the user already chose is kept.
                If IsNt(Id_SedeAmm) = True And IsNt(C_SedeCompetenza) = False Then
                    Id_SedeAmm = C_SedeCompetenza
                    ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)
                End If
            End If
        End If
        ComboSede.Focus()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress

        If Asc(eventArgs.KeyChar) = System.Windows.Forms.Keys.Enter Then
            If IsNt(C_progetto_2) = False Then
                ComboSede.Focus()
            End If
        End If

    End Sub

    ''' <summary>
    ''' F8 reloads the project list filtered by the typed text and limited to rows with chiuso 0 or
    ''' null; F9 reloads every project, closed ones included. Both only act when the Shift value is
    ''' 0.
    ''' </summary>
    Private Sub DcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve from progetti"
            If InStr(1, sql, "where") <> vbFalse Then

            Else
                sql = sql & vbCrLf & " where "
                GoTo no3
            End If
            sql = sql & vbCrLf & " and "
no3:
            ' The typed text passes through Controlla_Likestringa before it goes into the LIKE
            ' pattern between percent signs.
            sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DcProgetto.Text) & "%' "
            sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"

            CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            On Error Resume Next
            ' After the list is reloaded, the text is set back to the current project's title so
            ' the reload does not change the shown selection; lookup errors are ignored.
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_2)
            With DcProgetto
                ' Selecting the whole text lets the next keystroke replace it.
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
                Exit Sub
            End With

        End If
    End Sub

    Private Sub DcProgetto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Leave
        ' The item list is loaded through CaricaDcBitem only once a project is set, so item
        ' choices follow the chosen project.
        If (Not IsNt(C_progetto_2)) Then CaricaDcBitem()

    End Sub

    ''' <summary>
    ''' Focus advances to the entry date only when a committed office gives Id_SedeAmm a value.
    ''' </summary>
    Private Sub ComboSedeAmm_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted
        If ComboSedeAmm.SelectedValue Is Nothing Then Exit Sub
        Id_SedeAmm = ComboSedeAmm.SelectedValue
        ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)
        If IsNt(Id_SedeAmm) = True Then
            Exit Sub
        End If
        Data.Focus()
    End Sub

    Private Sub ComboSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm.Enter

        ' Without a project, entering this combo sends focus back to the project combo.
        If IsNt(C_progetto_2) Then
            DcProgetto.Focus()
            Exit Sub
        End If

        ' Fills an unset administrative office with the project's office, the same default the
        ' project handler applies.
        If IsNt(Id_SedeAmm) = True And IsNt(C_SedeCompetenza) = False Then
            Id_SedeAmm = C_SedeCompetenza
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)

        End If
        With ComboSedeAmm
            .Select(0, Len(.Text))
        End With
        Exit Sub

    End Sub
    Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress

        ' Enter or Tab advances to the entry date, but only once an administrative office is set.
        If Asc(eventArgs.KeyChar) = System.Windows.Forms.Keys.Enter Or Asc(eventArgs.KeyChar) = System.Windows.Forms.Keys.Tab Then
            If IsNt(Id_SedeAmm) = True Then
                Exit Sub
            End If
            Data.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Saves the movement. Checks run in order: currency, project, balance amount unless Check3 is
    ''' checked, amounts against the currency, same-account conflicts, contact and badge
    ''' requirements, then dates; the first failure shows a message and stops. Example: with
    ''' C_Valuta 1001 and accountE empty, it shows S_WrongAmount, sets Errore and jumps to
    ''' esci_salvataggio.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        If IsNt(C_Valuta) = True Then
            MsgBox(S_WrongData())
            DataCombo4.Focus()
            Exit Sub
        End If
        If IsNt(C_progetto_2) Then
            MsgBox(S_MancaProgetto())
            DcProgetto.Focus()
            Exit Sub
        End If

        ' Any CheckState other than 1, unchecked or indeterminate, makes accountE required.
        If Check3.CheckState <> 1 Then
            If IsNt(accountE.Text) = True Then
                MsgBox(S_WrongBalance())
                accountE.Focus()
                Exit Sub
            End If
        End If

        If IsNt(account.Text) = True And IsNt(accountE.Text) = True Then
            MsgBox(S_WrongAmount, MsgBoxStyle.Critical)
            Errore = True
            GoTo esci_salvataggio
        End If

        If C_Valuta = 1001 And IsNt(accountE.Text) = True Then
            MsgBox(S_WrongAmount, MsgBoxStyle.Critical)
            Errore = True
            GoTo esci_salvataggio
        End If

        If IsNt(account.Text) = True And C_Valuta > 1001 Then
            MsgBox(S_WrongAmount, MsgBoxStyle.Critical)
            Errore = True
            GoTo esci_salvataggio
        End If

        ' From here to the end of the handler a runtime error, Aggiorna included, stops the
        ' save and is reported, leaving the fields as they are.
        On Error GoTo errore_salvataggio
        ' Rejects a movement whose account equals C_conto_2 when the contact also equals
        ' C_fornitore_2 and is nonzero; the next check catches the same account with both contacts
        ' unset.
        If C_Conto = C_conto_2 And (C_Contatto = C_fornitore_2 And C_Contatto <> 0) Then
            MsgBox(S_WarnAccContraAcc)
            DCBItem.Focus()
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If

        If C_Conto = C_conto_2 And IsNt(C_Contatto) And IsNt(C_fornitore_2) Then
            MsgBox(S_WarnAccContraAcc)
            DCBItem.Focus()
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If

        ' When IdContoLeggi is true for the account and group, a contact is required and focus
        ' moves to the contact combo.
        If (Not IsNt(C_Conto) And Not IsNt(C_IdGruppo_1)) = True Then
            Variabile_passaggio = C_Conto
            Variabile_passaggio1 = C_IdGruppo_1
            If IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) = True Then
                If IsNt(C_Contatto) Then
                    DataCombo2.Focus()
                    Exit Sub
                End If
            End If


        End If

        ' Accounts for which F_UsaBadge is true cannot be saved until N_Badge is set.
        If F_UsaBadge(C_Conto) = True Then
            If IsNt(N_Badge) Then
                DataCombo2.Focus()
                Exit Sub
            End If
        End If


        ' Errore is reset just before Aggiorna, so the test after the call reflects only this
        ' save.
        Errore = False
        ' An empty report date shows S_WrongDate and stops before the date pair is checked.
        If IsNt(Data_report.Text) Then MsgBox(S_WrongDate()) : Exit Sub
        If Not ControllaDate(Data.Text, Data_report.Text, C_progetto_2, Id_SedeGlobale) = True Then
            MsgBox(S_WrongDate(), 16)
            Data.Focus()
            Exit Sub
        End If

        Aggiorna()
        If Errore Then Exit Sub

        ' After a successful save only the amounts and NrPr are cleared; the project, account and
        ' dates stay for the next entry.
        account.Text = "0,00"
        accountE.Text = "0,00"
        NrPr.Text = ""
        Me.Cursor = System.Windows.Forms.Cursors.Default
        ' When one of the listed forms is loaded, this form closes after the save; for three of
        ' them C_conto_2, C_fornitore_2 and C_progetto_2 are zeroed and Scegli_Badge is closed
        ' too, while movimenti_contabilità_Cerca only closes this form.
        If IsLd("MovimentiFiltri_Pd") = True Then
            C_conto_2 = 0 : C_fornitore_2 = 0 : C_progetto_2 = 0
            Scegli_Badge.Close() : Me.Close()
            Exit Sub
        End If

        If IsLd("movimenti_contabilità_Cerca") = True Then Me.Close() : Exit Sub


        If IsLd("movimentiBadge_filtra") = True Then
            C_conto_2 = 0 : C_fornitore_2 = 0 : C_progetto_2 = 0
            Scegli_Badge.Close()
            Me.Close()
            Exit Sub
        End If
        If IsLd("movimenti_conto_1") = True Then
            C_conto_2 = 0 : C_fornitore_2 = 0 : C_progetto_2 = 0
            Scegli_Badge.Close()
            Me.Close()
            Exit Sub
        End If

        ' When none of those forms is loaded, focus returns to the entry date for another
        ' movement.
        Data.Focus()
        Exit Sub
' Reached from any runtime error after the On Error GoTo; sets Errore, shows the error text and
' falls through to the exit label.
errore_salvataggio:
        Errore = True
        Me.Cursor = System.Windows.Forms.Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical)
esci_salvataggio:
    End Sub

    ''' <summary>
    ''' Resets the form for a new entry: combos show the placeholder "Seleziona", the entry date
    ''' becomes today, project, account, group and contact ids are zeroed, and the amount fields are
    ''' disabled until a currency is committed. The form is disabled while the fields change.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click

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
        Frame1.Visible = (True)
        Me.Enabled = True
        Me.Cursor = System.Windows.Forms.Cursors.Default
        DcProgetto.Focus()
    End Sub

    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click

        ' Id_Valuta and P_BadgeOri are cleared before closing, so they are empty when this form
        ' closes.
        Id_Valuta = 0
        P_BadgeOri = ""

        Me.Close()
    End Sub

    Private Sub Data_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data.Enter

        If IsNt(C_progetto_2) Then
            DcProgetto.Focus()
            Exit Sub
        End If
        ' An empty entry date defaults to today.
        If IsNt(Data.Text) = True Then Data.Text = Today

        With Data
            .Select(0, Len(.Text))
        End With

    End Sub

    ''' <summary>
    ''' On Enter, Formatta_data sets valida and may rewrite Val_Data; a valid value is written back
    ''' and focus moves to the report date, while an invalid one is selected for retyping.
    ''' </summary>
    Private Sub Data_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = System.Windows.Forms.Keys.Enter Then
            If Not IsNt(Data.Text) Then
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
        ' The report date cannot be entered until the entry date parses as a date.
        If IsDate(Data.Text) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Data.Focus()
            Exit Sub
        End If
        ' The entry date replaces the report date only when the report date is not a valid date or
        ' is still today's, so a report date set by the user is kept.
        If Not IsDate(Data_report.Text) OrElse CDate(Data_report.Text) = Today Then Data_report.Text = Data.Text
        ' ControllaDate checks the entry and report dates together with the project and
        ' Id_SedeGlobale; on failure focus returns to the entry date.
        If Not ControllaDate(Data.Text, Data_report.Text, C_progetto_2, Id_SedeGlobale) = True Then
            MsgBox(S_WrongDate(), 16)
            Data.Focus()
            Exit Sub
        End If
        With Data_report
            .Select(0, Len(.Text))
        End With

    End Sub

    ''' <summary>
    ''' On Enter, formats the report date and checks it with the entry date. If the pair passes, a
    ''' failed DataValiditaProgetto only warns and does not block, an empty invoice date takes the
    ''' report date, and focus moves to the item combo.
    ''' </summary>
    Private Sub Data_report_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data_report.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = System.Windows.Forms.Keys.Enter Then

            Val_Data = Data_report.Text
            Formatta_data(Val_Data, valida)
            If valida = False Then
                With Data_report
                    .Select(0, Len(.Text))
                End With
                Data_report.Focus()
            Else
                Data_report.Text = Val_Data

                If Not ControllaDate(Data.Text, Data_report.Text, C_progetto_2, Id_SedeGlobale) = True Then
                    MsgBox(S_WrongDate(), 16)
                    Data.Focus()
                Else
                    If DataValiditaProgetto(CDate(Data_report.Text), C_progetto_2) = False Then
                        MsgBox(S_NonElDate(), MsgBoxStyle.Critical)
                    End If
                    If IsNt(DataFattura.Text) Then DataFattura.Text = Val_Data
                    DCBItem.Focus()
                End If
            End If

        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' Enter stores the description; an empty description keeps focus here, otherwise Ref_Nr is
    ''' enabled and focus moves to the invoice number.
    ''' </summary>
    Private Sub Description_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Description.KeyPress
        If Asc(eventArgs.KeyChar) = System.Windows.Forms.Keys.Enter Then
            C_descrizione = Description.Text
            If IsNt(C_descrizione) = True Then
                Exit Sub
            End If
            Ref_Nr.Enabled = True
            NumeroFattura.Focus()
        End If
    End Sub

    Private Sub Description_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Description.Leave

        ' The placeholder "Seleziona" left by Command2 and an empty text are never stored, so
        ' C_descrizione keeps its last real value.
        If Not IsNt(Description.Text) And Description.Text <> "Seleziona" Then C_descrizione = Description.Text

    End Sub

    ''' <summary>
    ''' A committed currency fills empty amount fields with 0, enables both and moves to the first
    ''' amount; this is the only place besides the Enter key below where the amount fields are
    ''' enabled.
    ''' </summary>
    Private Sub DataCombo4_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo4.SelectionChangeCommitted
        If DataCombo4.SelectedValue Is Nothing Then Exit Sub
        C_Valuta = DataCombo4.SelectedValue
        DataCombo4.Text = DataCombo4.GetItemText(DataCombo4.SelectedItem)
        If IsNt(C_Valuta) = False Then

            If IsNt(account.Text) = True Then account.Text = 0
            If IsNt(accountE.Text) = True Then accountE.Text = 0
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

    Private Sub DataCombo4_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo4.KeyPress


        ' Enter with a currency already set does the same enabling as a committed selection;
        ' without one, focus stays on the currency combo.
        If Asc(eventArgs.KeyChar) = System.Windows.Forms.Keys.Enter Then
            If IsNt(C_Valuta) = False Then

                If IsNt(account.Text) = True Then account.Text = 0
                If IsNt(accountE.Text) = True Then accountE.Text = 0
                account.Enabled = True
                accountE.Enabled = True
                account.Focus()
            Else
                DataCombo4.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Checks the entry date alone by passing it as both dates, then the pair with the report date,
    ''' then project validity, which only warns. Errors are resumed past, and an empty entry date
    ''' skips all checks.
    ''' </summary>
    Private Sub Controlla_data()
        On Error Resume Next
        If IsNt(Data.Text) Then Exit Sub
        If ControllaDate(Data.Text, Data.Text, C_progetto_2, Id_SedeGlobale) = False Then
            MsgBox(S_WrongDate(), 16)
            Data.Focus()
        Else
            If ControllaDate(Data.Text, Data_report.Text, C_progetto_2, Id_SedeGlobale) = False Then
                MsgBox(S_WrongDate(), 16)
                Data_report.Focus()
            Else
                If DataValiditaProgetto(CDate(Data_report.Text), C_progetto_2) = False Then
                    MsgBox(S_NonElDate(), MsgBoxStyle.Critical)
                End If
            End If
        End If
    End Sub

End Class
