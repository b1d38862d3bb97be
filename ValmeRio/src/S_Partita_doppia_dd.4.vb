' Handles the events of a form for entering one accounting movement: project, sites, entry and
' report dates, account, contact or badge, currency and amounts. The handlers share module-level
' values (C_progetto_2, C_Conto, C_Contatto, Id_SedeAmm, C_SedeCompetenza, C_Valuta) rather than
' reading the controls at save time, so each combo's commit or leave handler must run before the
' save sees its value. Enter-key handlers move focus in a fixed order: project, site, entry date,
' report date, account. Enter handlers send focus back to the project combo while no project is
' set. Command1 validates and calls Aggiorna, Command2 clears the form for a new entry, and
' Command4 closes it.
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports System.data.OleDb
Imports System
Imports Microsoft.VisualBasic.ApplicationServices
Imports System.ComponentModel
Imports Microsoft.VisualBasic.CompilerServices


Partial Friend Class S_Partita_doppia_dd
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These controls are declared WithEvents so the Handles clauses below can bind to them. When
    ''' Check3 is checked, saving does not require an accountE amount.
    ''' </summary>
    Public WithEvents Nr_record As System.Windows.Forms.TextBox
    Public WithEvents Check3 As System.Windows.Forms.CheckBox
    Public WithEvents NumeroFattura As System.Windows.Forms.TextBox
    Public WithEvents DataFattura As System.Windows.Forms.TextBox
    Public WithEvents Ref_Nr As System.Windows.Forms.TextBox
    Public WithEvents DcProgetto As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' When focus leaves the account combo, shows the account's spent amount in Saldo1 and, only
    ''' for accounts whose Idmastro is 4, its budget in S_budget. If F_UsaBadge reports the account
    ''' as badge-based, the contact list is reloaded with badge text and the handler exits early.
    ''' </summary>
    Private Sub DCBItem_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem.Leave

        Dim Usa2 As Boolean

        If Not IsNothing.IsNt(C_Conto) Then
            On Error Resume Next
            ' Errors from the budget lookup or the recordset are skipped here. Saldo1 is reset to
            ' 0 first so a failed lookup does not leave an earlier account's value.
            Saldo1.Text = 0
            Saldo1.Text = VB.FormatNumber(GestisciBudgetTmp.Speso_budget(0, C_Conto, C_progetto_2, 0, 0), 2)
            rrcd0.Open("select * from conti where idconto= " & C_Conto, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            S_budget.Text = 0
            ' Idmastro is read from the conti row just opened. Any other value leaves S_budget at
            ' 0.
            If rrcd0.Fields("Idmastro").Value = 4 Then
                S_budget.Text = VB.FormatNumber(GestisciBudgetTmp.Valore_budget(C_progetto_2, C_Conto), 2)
            End If
            rrcd0.Close()

            ' A badge-based account needs a contact with a badge, so the contact combo is reloaded
            ' with NomeSocietà and Badge joined, and the current contact's badge is kept in
            ' Id_Badge and N_Badge.
            Usa2 = ValutaIdeale.F_UsaBadge(C_Conto)

            If Usa2 = True Then
                CaricaValoriControlli.CaricaCB(DataCombo2, "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà  From contatti ORDER BY NomeSocietà  + ' ' + Badge", "nomesocietà", "idcontatto")
                On Error Resume Next
                If Not IsNothing.IsNt(C_Contatto) Then
                    Id_Badge = C_Contatto
                    N_Badge = F_Badge(Id_Badge)
                    DataCombo2.Text = CaricaValoriControlli.CaricaValore("contatti", "nomesocietà + ' ' + badge", "idcontatto", C_Contatto)
                End If
                DCBItem.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
                On Error Resume Next
                ' The exit leaves On Error Resume Next in force and skips the Variabile_passaggio
                ' assignments below.
                Exit Sub
            End If

            ' Restores normal error raising for the non-badge path after the skipped-error lookups
            ' above.
            On Error GoTo 0
        End If

        ' Uses And rather than AndAlso, so both IsNt calls are always evaluated. The account and
        ' group ids are copied into the Variabile_passaggio pair that Command1_Click also fills
        ' before calling IdContoLeggi.
        If Not IsNothing.IsNt(C_Conto) And Not IsNothing.IsNt(C_IdGruppo_1) Then
            Variabile_passaggio = C_Conto
            Variabile_passaggio1 = C_IdGruppo_1
            If Not IsNothing.IsNt(C_Conto) Then DCBItem.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
        End If

    End Sub

    ''' <summary>
    ''' Stores the committed project id in C_progetto_2. For ids above 10000001 it also looks up the
    ''' project's site with Sede_progetto. For example, project 10000005 sets C_SedeCompetenza from
    ''' the lookup, while project 500 leaves both site values as they were.
    ''' </summary>
    Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcProgetto.SelectionChangeCommitted
        If DcProgetto.SelectedValue Is Nothing Then
            Exit Sub
        End If
        Me.Cursor = Cursors.Default
        C_progetto_2 = DcProgetto.SelectedValue
        DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)
        If Not IsNothing.IsNt(C_progetto_2) And C_progetto_2 > 10000001 Then
            C_SedeCompetenza = Funzioni.Sede_progetto(C_progetto_2)
            ComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
            If Not IsNothing.IsNt(C_SedeCompetenza) Then
                ' The administrative site takes the project's site only when it is still empty, so
                ' a site the user already picked in ComboSedeAmm is kept.
                If IsNothing.IsNt(Id_SedeAmm) And Not IsNothing.IsNt(C_SedeCompetenza) Then
                    Id_SedeAmm = C_SedeCompetenza
                End If
            End If
        End If
        ' Both site combos are refreshed even when the project id is at or below the threshold, so
        ' they show whatever ids are currently stored.
        ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)
        ComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
        ComboSede.Focus()
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' 13 is the Enter key. It moves on to the site combo only after a project has been
        ' committed.
        If KeyAscii = 13 Then
            If Not IsNothing.IsNt(C_progetto_2) Then ComboSede.Focus()
        End If

    End Sub
    ''' <summary>
    ''' F8 reloads the project list filtered by the typed text, and F9 reloads the full list. Shift
    ''' holds the modifier bits of KeyData, so it is 0 only with no Shift, Ctrl or Alt. Ctrl+F8
    ''' gives KeyData &amp;H20077, and dividing by &amp;H10000 gives 2, so neither branch runs.
    ''' </summary>
    Private Sub DcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then

            sql = "Select id,titolobreve from progetti"
            If InStr(1, sql, "where") <> 0 Then
            Else
                sql = sql & vbCrLf & " where "
                GoTo 1000

            End If
            sql = sql & vbCrLf & " and "
1000:
            ' The typed text goes through Controlla_Likestringa before being placed inside the
            ' LIKE pattern. The clause on the next line then hides closed projects, where chiuso
            ' is neither 0 nor null.
            sql = sql & vbCrLf & " titolobreve like '%" & ModuliUniversali.Controlla_Likestringa(DcProgetto.Text) & "%' "

            sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"

            CaricaValoriControlli.CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            On Error Resume Next
            ' After the reload, the combo text is set back to the currently stored project title,
            ' then fully selected so typing replaces it.
            DcProgetto.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_progetto_2)

            With DcProgetto
                .Select(0, Len(.Text))
            End With

        End If

        ' Unlike F8, this list has no text filter and no chiuso condition, so closed projects are
        ' listed too.
        If KeyCode = System.Windows.Forms.Keys.F9 And Shift = 0 Then

            sql = "Select id,titolobreve from progetti"

            sql = sql & vbCrLf & "    order by titolobreve"

            CaricaValoriControlli.CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            On Error Resume Next
            DcProgetto.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_progetto_2)

            With DcProgetto
                .Select(0, Len(.Text))
            End With


        End If

    End Sub
    ''' <summary>
    ''' Loads the account combo through CaricaDcBitem only once a project is set, because the
    ''' accounts depend on the project.
    ''' </summary>
    Private Sub DcProgetto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Leave
        If IsNothing.IsNt(C_progetto_2) Then
            Exit Sub
        End If

        CaricaDcBitem()
    End Sub


    ''' <summary>
    ''' Stores the committed administrative site id. Focus moves to the entry date only when that id
    ''' is not empty.
    ''' </summary>
    Private Sub ComboSedeAmm_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted

        If ComboSedeAmm.SelectedValue Is Nothing Then
            Exit Sub
        End If
        Id_SedeAmm = ComboSedeAmm.SelectedValue
        ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)
        If Not IsNothing.IsNt(Id_SedeAmm) Then
            Data.Focus()
        End If


    End Sub
    Private Sub ComboSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm.Enter

        If IsNothing.IsNt(C_progetto_2) Then
            DcProgetto.Focus()
            Exit Sub
        End If

        ' On entry, an empty administrative site takes the project's site, the same defaulting
        ' done in DcProgetto_SelectionChangeCommitted.
        If IsNothing.IsNt(Id_SedeAmm) And Not IsNothing.IsNt(C_SedeCompetenza) Then
            Id_SedeAmm = C_SedeCompetenza
        End If
        ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)
        With ComboSedeAmm
            .Select(0, Len(.Text))
        End With


    End Sub

    Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        ' 13 is Enter and 9 is Tab. Either one moves on to the date only when a site is stored.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If Not IsNothing.IsNt(Id_SedeAmm) Then
                Data.Focus()
            End If


        End If

    End Sub

    ''' <summary>
    ''' Saves the movement after a fixed chain of checks. Each failing check shows a message or
    ''' moves focus to the field at fault, then exits before Aggiorna runs.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Me.Cursor = Cursors.Default

        ' From here on, a runtime error stops the save handler. Execution jumps to 2020, where the
        ' error is reported and nothing further is saved, reset or closed.
        On Error GoTo 2020

        If IsNothing.IsNt(C_progetto_2) Then

            MsgBox(S_WrongData, MsgBoxStyle.OkOnly)
            DcProgetto.Focus()
            Exit Sub

        End If

        ' Rejects posting an account against itself. This happens when both the account and the
        ' contact match the counterpart values C_conto_2 and C_fornitore_2 and the contact is not
        ' 0.
        If C_Conto = C_conto_2 And C_Contatto = C_fornitore_2 And C_Contatto <> 0 Then
            MsgBox(S_WarnAccContraAcc, MsgBoxStyle.OkOnly)
            Me.DCBItem.Focus()
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        '### senza conto ma
        If C_Conto = C_conto_2 And IsNothing.IsNt(C_Contatto) And IsNothing.IsNt(C_fornitore_2) Then
            MsgBox(S_WarnAccContraAcc, MsgBoxStyle.OkOnly)
            Me.DCBItem.Focus()
            Me.Cursor = Cursors.Default
            Exit Sub
        End If
        If Not IsNothing.IsNt(C_Conto) And Not IsNothing.IsNt(C_IdGruppo_1) Then

            Variabile_passaggio = C_Conto
            Variabile_passaggio1 = C_IdGruppo_1
            ' When IdContoLeggi returns True for the account and group, a contact is required, and
            ' focus goes to the contact combo without a message.
            If IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) = True Then
                If IsNothing.IsNt(C_Contatto) Then
                    Me.DataCombo2.Focus()
                    Exit Sub
                End If
            End If

        End If

        If ValutaIdeale.F_UsaBadge(C_Conto) = True Then
            If IsNothing.IsNt(N_Badge) Then
                Me.DataCombo2.Focus()
                Exit Sub
            End If
        End If

        If IsNothing.IsNt(C_Valuta) Then
            MsgBox(S_WrongData, MsgBoxStyle.OkOnly)
            Me.DataCombo4.Focus()
            Exit Sub

        End If

        ' With Check3 unchecked, the accountE amount is mandatory.
        If Check3.CheckState <> False Then
        Else
            If IsNothing.IsNt(accountE.Text) Then
                MsgBox(S_WrongBalance, MsgBoxStyle.OkOnly)
                Me.accountE.Focus()
                Exit Sub
            End If
        End If
        ' At least one amount must be filled. The amount checks set Errore so callers can see that
        ' the save failed.
        If IsNothing.IsNt(Me.account.Text) And IsNothing.IsNt(Me.accountE.Text) Then
            MsgBox(S_WrongAmount, MsgBoxStyle.Critical)
            DCBItem.Focus()
            Errore = True
            Exit Sub

        End If
        ' The amount required depends on the currency id. With 1001 the accountE amount must be
        ' filled, and with any id above 1001 the account amount must be filled.
        If C_Valuta = 1001 And IsNothing.IsNt(Me.accountE.Text) Then
            MsgBox(S_WrongAmount, MsgBoxStyle.Critical)
            DCBItem.Focus()
            Errore = True
            Exit Sub

        End If
        If IsNothing.IsNt(account.Text) And C_Valuta > 1001 Then
            MsgBox(S_WrongAmount, MsgBoxStyle.Critical)
            DCBItem.Focus()
            Errore = True
            Exit Sub

        End If


        ' Errore is cleared before Aggiorna, so only Aggiorna can set it again from here on. If it
        ' comes back True, the amounts are not reset and the form stays open.
        Errore = False

        'CONTROLLO DATA


        If Not ControllaDate(CDate(Me.Data.Text), CDate(Me.Data_report.Text), C_progetto_2, Id_SedeGlobale) Then

            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Me.Data.Focus()
            Exit Sub

        End If

        Dim Rrisul_S As String
        If DataValiditaProgetto(CDate(Me.Data_report.Text), C_progetto_2) = False Then

            ' YesNo + 16 adds the critical icon. Answering No cancels the save, while Yes saves
            ' even though DataValiditaProgetto rejected the report date.
            Rrisul_S = MsgBox(S_NonElDate, MsgBoxStyle.YesNo + 16)

            If Rrisul_S = vbNo Then
                Exit Sub

            End If
        End If

        Aggiorna()
        If Errore Then Exit Sub
        account.Text = "0,00"
        accountE.Text = "0,00"
        Me.Cursor = Cursors.Default
05:     If IsLd("MovimentiFiltri_Pd") Then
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
        If IsLd("movimenti_conto_1") Then
            C_conto_2 = 0
            C_fornitore_2 = 0
            C_progetto_2 = 0
            Scegli_Badge.Close()
            Me.Close()


            Exit Sub

        End If

        If IsLd("movimentiBadge_filtra") Then
            C_conto_2 = 0
            C_fornitore_2 = 0
            C_progetto_2 = 0
            Scegli_Badge.Close()
            Me.Close()


            Exit Sub

        End If

        On Error Resume Next
        Data.Focus()
        Exit Sub

2020:
        ' Any runtime error after the On Error GoTo 2020 line ends here with its description, and
        ' nothing is saved or reset.
        MsgBox(Err.Description, MsgBoxStyle.Critical)


    End Sub


    ''' <summary>
    ''' Resets the form for a new movement. Combos show the placeholder Seleziona, the entry date
    ''' becomes today, and the ids for project, account, group and contact become 0. The amount
    ''' boxes stay disabled until a currency is committed in DataCombo4.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        Me.Enabled = False
        Me.Cursor = Cursors.Default

        'Aggiorno il DCB OGGETTO

        DCBItem.Text = "Seleziona"
        DcProgetto.Text = "Seleziona"
        Description.Text = "Seleziona"

        DataCombo2.Text = "Seleziona"

        DataCombo4.Text = "Seleziona"


        Data_report.Text = ""

        Data.Text = VB.FormatDateTime(Now, DateFormat.ShortDate)


        C_progetto_2 = 0
        Nr_record.Text = ""
        account.Enabled = False
        accountE.Enabled = False
        C_Conto = 0
        C_IdGruppo_1 = 0
        C_Contatto = 0
        account.Text = "0,00"
        accountE.Text = "0,00"

        Me.Frame1.Visible = True

        Me.Enabled = True
        Me.Cursor = Cursors.Default
        DcProgetto.Focus()


    End Sub

    ''' <summary>
    ''' Cancels by clearing P_BadgeOri and Id_Valuta, then closing without saving.
    ''' </summary>
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        P_BadgeOri = ""
        Id_Valuta = 0

        Me.Close()
    End Sub

    Private Sub Data_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data.Enter

        ' The date cannot be entered before a project is set. An empty date defaults to today.
        If IsNothing.IsNt(C_progetto_2) Then
            DcProgetto.Focus()
            Exit Sub
        End If


        If IsNothing.IsNt(Data.Text) Then
            Data.Text = Today
        End If


        With Data
            .Select(0, Len(.Text))
        End With

    End Sub
    Private Sub Data_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' On Enter, Formatta_data rewrites Val_Data and reports through valida. If valida is
        ' False, the text is reselected and the key handling jumps to label 1.
        If KeyAscii = 13 Then


            If Not IsNothing.IsNt(Data.Text) Then
                Val_Data = Me.Data.Text


                Formatta_data(Val_Data, valida)


                If valida = False Then
                    With Data
                        .Select(0, Len(.Text))
                    End With
                    Data.Focus()

                    GoTo 1
                End If

                Me.Data.Text = Val_Data

                If Not IsNothing.IsNt(C_progetto_2) Then


                    ' With a report date present, both dates are checked together, and the project
                    ' validity check may be overridden with Yes. Without one, the entry date is
                    ' checked against itself.
                    If Not IsNothing.IsNt(Data_report.Text) Then
                        If Not ControllaDate(CDate(Me.Data.Text), CDate(Me.Data_report.Text), C_progetto_2, Id_SedeGlobale) Then
                            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                            Data.Focus()
                            GoTo 1
                        End If
                        Dim risT As String

                        If DataValiditaProgetto(CDate(Data_report.Text), C_progetto_2) = False Then


                            risT = MsgBox(S_NonElDate, MsgBoxStyle.YesNo + 16)

                            If risT = vbNo Then
                                GoTo 1

                            End If


                        End If
                    Else
                        If Not ControllaDate(CDate(Me.Data.Text), CDate(Me.Data.Text), C_progetto_2, Id_SedeGlobale) Then
                            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                            Data.Focus()
                            GoTo 1
                        End If

                    End If

                End If
                Data_report.Focus()

            End If

        End If
1:
        ' KeyAscii is written back to the event. A zero would mark the key as handled so the
        ' TextBox ignores it.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub


    ''' <summary>
    ''' Entering the report date requires a valid entry date first. The combined check then runs on
    ''' the pair before the text is selected.
    ''' </summary>
    Private Sub Data_report_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data_report.Enter

        If Not IsDate(Data.Text) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Data.Focus()
            Exit Sub
        End If

        ' The entry date replaces the report date only when the report date is not a valid date or
        ' is still today's, so a report date set by the user is kept.
        If Not IsDate(Data_report.Text) OrElse CDate(Data_report.Text) = Today Then Data_report.Text = Data.Text
        If Not ControllaDate(CDate(Me.Data.Text), CDate(Me.Data_report.Text), C_progetto_2, Id_SedeGlobale) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Data.Focus()
            Exit Sub
        End If
        With Data_report
            .Select(0, Len(.Text))
        End With


    End Sub
    ''' <summary>
    ''' On Enter, formats the report date, checks the entry date alone and then the two dates
    ''' together, and moves to the account combo.
    ''' </summary>
    Private Sub Data_report_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data_report.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then

            Val_Data = Data_report.Text


            Formatta_data(Val_Data, valida)

            If valida = False Then

                With Data_report
                    .Select(0, Len(.Text))
                End With

                Data_report.Focus()
                GoTo uscita_data_report

            End If
            Data_report.Text = Val_Data

            If Not ControllaDate(CDate(Me.Data.Text), CDate(Me.Data.Text), C_progetto_2, Id_SedeGlobale) Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                Data.Focus()
                GoTo uscita_data_report
            End If

            If Not ControllaDate(CDate(Me.Data.Text), CDate(Me.Data_report.Text), C_progetto_2, Id_SedeGlobale) Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                Data.Focus()
                GoTo uscita_data_report
            End If

            ' An empty invoice date takes the formatted report date.
            If IsNothing.IsNt(DataFattura.Text) Then
                DataFattura.Text = Val_Data
            End If

            DCBItem.Focus()

        End If

uscita_data_report:

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub

    ''' <summary>
    ''' On Enter, stores the description and enables Ref_Nr. An empty description stops here and
    ''' focus stays put.
    ''' </summary>
    Private Sub Description_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles Description.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then

            C_descrizione = Description.Text
            If IsNothing.IsNt(C_descrizione) Then Exit Sub

            Ref_Nr.Enabled = True
            NumeroFattura.Focus()



        End If

    End Sub
    Private Sub Description_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Description.Leave
        ' The Seleziona placeholder set by Command2 is never stored as a description.
        If Me.Description.Text <> "" And Me.Description.Text <> "Seleziona" Then

            C_descrizione = Description.Text


        End If

    End Sub

    ''' <summary>
    ''' Committing a currency stores C_Valuta, puts 0 into empty amount boxes and enables both for
    ''' input. These values are what the currency-dependent amount checks in Command1_Click use.
    ''' </summary>
    Private Sub DataCombo4_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo4.SelectionChangeCommitted
        If DataCombo4.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_Valuta = DataCombo4.SelectedValue
        DataCombo4.Text = DataCombo4.GetItemText(DataCombo4.SelectedItem)
        If Not IsNothing.IsNt(C_Valuta) Then

            If IsNothing.IsNt(account.Text) Then account.Text = 0
            If IsNothing.IsNt(accountE.Text) Then accountE.Text = 0

            account.Enabled = True
            accountE.Enabled = True

            account.Focus()

        Else
            DataCombo4.Focus()
        End If
    End Sub
    Private Sub DataCombo4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo4.Enter
        ' Errors from selecting the text are ignored, so entering the combo never raises.
        On Error Resume Next

        With DataCombo4
            .Select(0, Len(.Text))
        End With

    End Sub

End Class
