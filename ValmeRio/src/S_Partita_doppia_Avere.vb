' Collects the header for a double-entry posting: a project, a competence branch, an optional
' administrative branch, a posting date, a report date, an account and, when the account needs
' one, a contact. It then opens S_Partitadoppia_D with those values as control texts and hides
' itself. Handlers share state through variables declared outside this class (C_progetto_2,
' C_conto_2, C_fornitore_2, P_BadgeOri, Id_SedeAmm, C_SedeCompetenza) and through C_IdGruppo_2,
' declared here. Focus is pushed along a fixed chain: project, branch, admin branch (only when
' UsaSedeAmm), date, report date, account, contact, Command1. Enter handlers send focus back to
' the first missing field. Command1_Click repeats every check in the same order before anything is
' opened.
Option Strict Off
Option Explicit On
Friend Class S_Partita_doppia_Avere
	Inherits System.Windows.Forms.Form
	Dim C_Idmacro As Double
	''' <summary>
	''' Read back after each Formatta_data call as the validity result for the date text in
	''' Val_Data.
	''' </summary>
	Dim valida As Boolean
	''' <summary>
	''' Date text handed to Formatta_data. Its value after the call is written back into the
	''' textbox, so the box shows the formatted date.
	''' </summary>
	Dim Val_Data As String
	''' <summary>
	''' Set from Conto_Collegato(C_conto_2) whenever the account changes, and passed with the
	''' account to IdContoLeggi. Command1_Click stops and refocuses the account combo while it is
	''' empty.
	''' </summary>
	Dim C_IdGruppo_2 As Double
	''' <summary>
	''' Rebuilds the account list from conti according to which view option is checked. Option12,
	''' and the case where none is checked, list accounts of project 10000001 plus the current
	''' project, labelled name then report code. Option10 lists only the current project's accounts
	''' (10000001 when none is set), labelled and sorted by report code first. Option11 uses the
	''' same project filter but labels and sorts by name. Every branch drops report codes ending in
	''' ".0" and the same set of special accounts.
	''' </summary>
	Private Sub CaricaDcBitem()
        If Option12.Checked Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            ' The project tests sit in their own parentheses so the AND clauses below apply to
            ' both alternatives. Without them, SQL precedence would attach the exclusions only to
            ' the current-project test.
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            If Not IsNt(C_progetto_2) Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " (idprogetto =  " & C_progetto_2 & ") "
            End If
            sql = sql & vbCrLf & " )"
            ' LIKE '%.0' matches report codes whose text ends in ".0". For example "4.0" is
            ' removed, while "4.01" and "40" stay.
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"
            ' Builds NOT(idconto = a OR idconto = b ...). The first three ids are always included;
            ' each later one is appended only when its lookup is not empty. With lookups 12, 13,
            ' 14 and only Id_ContoIntroiti set to 20, it yields NOT(idconto = 12 OR idconto = 13
            ' or idconto = 14 or idconto = 20).
            sql = sql & vbCrLf & " and NOT("
            sql = sql & vbCrLf & " idconto =  " & F_ContoInvii()
            sql = sql & vbCrLf & " OR idconto = " & F_ContoTransfers()
            sql = sql & vbCrLf & " or idconto = " & F_ContoPrestitiAProgetti()
            ' The emptiness check keeps an unset account from producing "or idconto = " with no
            ' value, which would break the statement.
            If Not IsNt(Id_ContoIntroiti) Then sql = sql & vbCrLf & " or  idconto = " & Id_ContoIntroiti()
            If Not IsNt(F_DareIntroitiDonor) Then sql = sql & vbCrLf & " or idconto = " & F_DareIntroitiDonor()
            If Not IsNt(F_AvereIntroitiDonor) Then sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiDonor()
            If Not IsNt(F_AvereIntroitiLocoDonor) Then sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiLocoDonor()
            If Not IsNt(F_ContoTransfersDaLoco) Then sql = sql & vbCrLf & " or  idconto = " & F_ContoTransfersDaLoco()
            If Not IsNt(F_ContoInviiDaloco) Then sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiDaloco()
            If Not IsNt(F_ContoInviiTraloco) Then sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiTraloco()
            sql = sql & vbCrLf & ") "
            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        Else
            ' Project-only view ordered by report code. The project id is appended right after
            ' "idprogetto =", so the text reads "idprogetto = N" either way.
            If Option10.Checked Then
                sql = "SELECT  "
                sql = sql & vbCrLf & " Idconto, "
                sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
                sql = sql & vbCrLf & " From conti "
                sql = sql & vbCrLf & " where ("
                sql = sql & vbCrLf & " idprogetto =  "
                ' With no project chosen, this branch falls back to the accounts of project
                ' 10000001 rather than producing an empty comparison.
                If IsNt(C_progetto_2) Then
                    sql = sql & vbCrLf & " 10000001"
                Else
                    sql = sql & C_progetto_2
                End If
                sql = sql & vbCrLf & " )"
                sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                sql = sql & vbCrLf & " and NOT("
                sql = sql & vbCrLf & " idconto =  " & F_ContoInvii()
                sql = sql & vbCrLf & " OR idconto = " & F_ContoTransfers()
                sql = sql & vbCrLf & " or idconto = " & F_ContoPrestitiAProgetti()
                If Not IsNt(Id_ContoIntroiti) Then sql = sql & vbCrLf & " or  idconto = " & Id_ContoIntroiti()
                If Not IsNt(F_DareIntroitiDonor) Then sql = sql & vbCrLf & " or idconto = " & F_DareIntroitiDonor()
                If Not IsNt(F_AvereIntroitiDonor) Then sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiDonor()
                If Not IsNt(F_AvereIntroitiLocoDonor) Then sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiLocoDonor()
                If Not IsNt(F_ContoTransfersDaLoco) Then sql = sql & vbCrLf & " or  idconto = " & F_ContoTransfersDaLoco()
                If Not IsNt(F_ContoInviiDaloco) Then sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiDaloco()
                If Not IsNt(F_ContoInviiTraloco) Then sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiTraloco()
                sql = sql & vbCrLf & ") "
                sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
            Else
                ' Project-only view with name-first labels and name ordering; otherwise the same
                ' filter as the Option10 branch.
                If Option11.Checked Then
                    sql = "SELECT  "
                    sql = sql & vbCrLf & " Idconto, "
                    sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
                    sql = sql & vbCrLf & " From conti "
                    sql = sql & vbCrLf & " where ("
                    sql = sql & vbCrLf & " idprogetto =  "
                    If IsNt(C_progetto_2) Then
                        sql = sql & vbCrLf & " 10000001"
                    Else
                        sql = sql & C_progetto_2
                    End If
                    sql = sql & vbCrLf & " )"
                    sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                    sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                    sql = sql & vbCrLf & " and NOT("
                    sql = sql & vbCrLf & " idconto =  " & F_ContoInvii()
                    sql = sql & vbCrLf & " OR idconto = " & F_ContoTransfers()
                    sql = sql & vbCrLf & " or idconto = " & F_ContoPrestitiAProgetti()
                    If Not IsNt(Id_ContoIntroiti) Then sql = sql & vbCrLf & " or  idconto = " & Id_ContoIntroiti()
                    If Not IsNt(F_DareIntroitiDonor) Then sql = sql & vbCrLf & " or idconto = " & F_DareIntroitiDonor()
                    If Not IsNt(F_AvereIntroitiDonor) Then sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiDonor()
                    If Not IsNt(F_AvereIntroitiLocoDonor) Then sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiLocoDonor()
                    If Not IsNt(F_ContoTransfersDaLoco) Then sql = sql & vbCrLf & " or  idconto = " & F_ContoTransfersDaLoco()
                    If Not IsNt(F_ContoInviiDaloco) Then sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiDaloco()
                    If Not IsNt(F_ContoInviiTraloco) Then sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiTraloco()
                    sql = sql & vbCrLf & ") "
                    sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
                Else
                    ' Reached when none of the three options is checked, as on first load. It
                    ' builds the same list as the Option12 branch.
                    sql = "SELECT  "
                    sql = sql & vbCrLf & " Idconto, "
                    sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
                    sql = sql & vbCrLf & " From conti "
                    sql = sql & vbCrLf & " where ("
                    sql = sql & vbCrLf & " (idprogetto = 10000001) "
                    If Not IsNt(C_progetto_2) Then
                        sql = sql & vbCrLf & " or "
                        sql = sql & vbCrLf & " (idprogetto =  " & C_progetto_2 & ") "
                    End If
                    sql = sql & vbCrLf & " )"
                    sql = sql & vbCrLf & " and not (contoreport like '%.0')"
                    sql = sql & vbCrLf & " and NOT("
                    sql = sql & vbCrLf & " idconto =  " & F_ContoInvii()
                    sql = sql & vbCrLf & " OR idconto = " & F_ContoTransfers()
                    sql = sql & vbCrLf & " or idconto = " & F_ContoPrestitiAProgetti()
                    If Not IsNt(Id_ContoIntroiti) Then sql = sql & vbCrLf & " or  idconto = " & Id_ContoIntroiti()
                    If Not IsNt(F_DareIntroitiDonor) Then sql = sql & vbCrLf & " or idconto = " & F_DareIntroitiDonor()
                    If Not IsNt(F_AvereIntroitiDonor) Then sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiDonor()
                    If Not IsNt(F_AvereIntroitiLocoDonor) Then sql = sql & vbCrLf & " or  idconto = " & F_AvereIntroitiLocoDonor()
                    If Not IsNt(F_ContoTransfersDaLoco) Then sql = sql & vbCrLf & " or  idconto = " & F_ContoTransfersDaLoco()
                    If Not IsNt(F_ContoInviiDaloco) Then sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiDaloco()
                    If Not IsNt(F_ContoInviiTraloco) Then sql = sql & vbCrLf & " or  idconto = " & F_ContoInviiTraloco()
                    sql = sql & vbCrLf & ") "
                    sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
                End If
            End If
        End If
        ' The combo shows the NomeConto alias, which holds the concatenated label, and keeps
        ' idconto as the selected value.
        Call CaricaCB(DCBItem, sql, "NomeConto", "idconto")
        ' After reloading, the previously chosen account's label is written back so the selection
        ' stays visible. Lookup errors are ignored and the text is left as the load set it.
        On Error Resume Next
        DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_conto_2)

    End Sub

    ''' <summary>
    ''' For a project id above 10000001, the branch comes from the project via Sede_progetto. The
    ''' admin branch defaults to the global branch, and focus jumps past this combo, so the user
    ''' normally never edits it. Otherwise the text is selected so typing replaces it.
    ''' </summary>
    Private Sub ComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Enter
        Dim x As Double
        ' Ids of 10000001 or lower, including 0, take the Else path, and the user picks the branch
        ' by hand.
        If C_progetto_2 > 10000001 Then
            x = Sede_progetto(C_progetto_2)
            C_SedeCompetenza = x
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
            ' Id_SedeAmm is filled from Id_SedeGlobale only when empty, so an admin branch already
            ' chosen is kept.
            If IsNt(Id_SedeAmm) Then
                Id_SedeAmm = Id_SedeGlobale
            End If
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)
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
    ''' <summary>
    ''' Stores the chosen contact id and moves straight to Command1, since the contact is the last
    ''' input of the chain.
    ''' </summary>
    Private Sub DataCombo3_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo3.SelectionChangeCommitted
        If DataCombo3.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_fornitore_2 = DataCombo3.SelectedValue
        ' Sets the text from the selected item's display member so the box shows the full label.
        DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)
        Command1.Enabled = True
        Command1.Focus()
    End Sub
    ''' <summary>
    ''' Reloads the contact list to suit the current account. For a badge account, the full list is
    ''' shown and the box is positioned by the contact's badge. For other accounts, the list can be
    ''' narrowed by F_IdTipo when IdContoLeggi accepts the account/group pair. Without an account,
    ''' the full list is shown. Finally, the stored contact's label is restored.
    ''' </summary>
    Private Sub DataCombo3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo3.Enter
        If Not IsNt(C_conto_2) Then
            If F_UsaBadge(C_conto_2) Then
                sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as NomeSocieta  From contatti"
                sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge "
                Call CaricaCB(DataCombo3, sql, "NomeSocieta", "IdContatto")
                If Not IsNt(C_fornitore_2) Then
                    ' Refreshes Id_Badge and P_BadgeOri from the current contact. Command1_Click
                    ' requires P_BadgeOri for badge accounts.
                    Id_Badge = C_fornitore_2
                    P_BadgeOri = F_Badge(Id_Badge)
                End If
                If Not IsNt(P_BadgeOri) Then
                    DataCombo3.Text = CaricaLikeValore("contatti", "NomeSocietà  + ' ' + Badge", "badge", P_BadgeOri)
                End If
            Else
                ' The account and group are copied into the shared variables that are passed to
                ' IdContoLeggi. The same pattern precedes every IdContoLeggi call in this form.
                Variabile_passaggio = C_conto_2
                Variabile_passaggio1 = C_IdGruppo_2
                sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as NomeSocieta  From contatti"
                ' F_IdTipo's text is concatenated directly after "From contatti" with no
                ' separator, so it has to bring its own leading space and filter keyword for the
                ' statement to stay valid.
                If IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) Then sql = sql & F_IdTipo(C_conto_2)
                sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge "

                Call CaricaCB(DataCombo3, sql, "NomeSocieta", "IdContatto")

            End If
        Else
            ' With no account, the shared pair is zeroed so later readers do not see a previous
            ' account.
            Variabile_passaggio = 0
            Variabile_passaggio1 = 0
            sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as NomeSocieta  From contatti"

            sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge "

            Call CaricaCB(DataCombo3, sql, "NomeSocieta", "IdContatto")
            On Error Resume Next

        End If

        If Not IsNt(C_fornitore_2) Then
            DataCombo3.Text = CaricaValore("contatti", "NomeSocietà  + ' ' + Badge", "IdContatto", C_fornitore_2)
        End If
        ' Selecting the whole text lets the first keystroke replace the label instead of appending
        ' to it.
        With DataCombo3
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub DataCombo3_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo3.KeyPress
        ' Key code 13 is Enter, which moves on to the confirm button.
        If Asc(e.KeyChar) = 13 Then
            Command1.Enabled = True
            Command1.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Errors are ignored for the whole handler. Badge accounts only refresh the badge and return.
    ''' Otherwise a chosen contact overrides the account: IdContoRiLeggi gives the account, and the
    ''' group and account label are recomputed. The contact is then cleared if the resulting account
    ''' takes neither a badge nor a contact.
    ''' </summary>
    Private Sub DataCombo3_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo3.Leave
        On Error Resume Next

        If Not IsNt(C_conto_2) Then
            If F_UsaBadge(C_conto_2) Then
                If Not IsNt(C_fornitore_2) Then
                    Id_Badge = C_fornitore_2
                    P_BadgeOri = F_Badge(Id_Badge)
                End If
                Exit Sub
            End If
        End If
        If Not IsNt(C_fornitore_2) Then
            ' The account follows the contact, so picking a contact can replace an account chosen
            ' earlier in the account combo.
            C_conto_2 = IdContoRiLeggi(C_fornitore_2)
            C_IdGruppo_2 = Conto_Collegato(C_conto_2)
            DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_conto_2)
        End If

        If Not IsNt(C_conto_2) Then
            Variabile_passaggio = C_conto_2
            Variabile_passaggio1 = C_IdGruppo_2
            ' VB's And evaluates both calls, so IdContoLeggi runs even when F_UsaBadge is true.
            ' The contact is cleared only when both report False.
            If Not F_UsaBadge(C_conto_2) And Not (IdContoLeggi(Variabile_passaggio, Variabile_passaggio1)) Then
                C_fornitore_2 = 0
                P_BadgeOri = ""
                DataCombo3.Text = ""
            End If
        End If


    End Sub
    Private Sub DataCombo3_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo3.KeyUp
        ' Shift is a Boolean compared to 0 under Option Strict Off, so the test means Shift is not
        ' held. F3 opens the "anagrafica" form with Id_Fornitore reset and hides this one. The
        ' Activated handler reloads contacts when Ripeti is set.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F3 And eventArgs.Shift = 0 Then
            Me.Cursor = System.Windows.Forms.Cursors.AppStarting
            Id_Fornitore = 0
            LoadForm("anagrafica", True)
            Me.Hide()
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If
        ' F8 narrows the list to contacts whose name, badge or combined label contains the typed
        ' text. Typing "ros" keeps any contact with "ros" in either field.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as NomeSocieta "
            sql = sql & vbCrLf & " From contatti "
            sql = sql & vbCrLf & " where "
            ' The typed text passes through Controlla_Likestringa before it is placed between the
            ' % wildcards.
            sql = sql & vbCrLf & " nomesocietà like '%" & Controlla_Likestringa(DataCombo3.Text) & "%' "
            sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(DataCombo3.Text) & "%' "
            sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(DataCombo3.Text) & "%' "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            Call CaricaCB(DataCombo3, sql, "NomeSocieta", "IdContatto")
            On Error Resume Next
            ' After filtering, the stored contact's label is put back. If that contact is not in
            ' the filtered list, the box still shows its name.
            DataCombo3.Text = CaricaValore("contatti", "NomeSocietà  + ' ' + Badge", "IdContatto", C_fornitore_2)
        End If
        ' Delete clears the contact together with its badge values, so Command1_Click will again
        ' ask for a contact where one is required.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            On Error Resume Next
            C_fornitore_2 = 0
            P_BadgeOri = ""
            Id_Badge = 0
            DataCombo3.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' Stores the account and its group. If the account needs neither a badge nor a contact, any
    ''' contact is cleared and focus skips to Command1. Otherwise focus goes to the contact combo.
    ''' </summary>
    Private Sub DCBitem_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBItem.SelectionChangeCommitted
        If DCBItem.SelectedValue Is Nothing Then
            Exit Sub
        End If
        ' Errors are ignored from here, so a failing lookup leaves the previous values in place.
        On Error Resume Next
        C_conto_2 = DCBItem.SelectedValue
        DCBItem.Text = DCBItem.GetItemText(DCBItem.SelectedItem)
        C_IdGruppo_2 = Conto_Collegato(C_conto_2)
        If Not IsNt(C_conto_2) Then
            Variabile_passaggio = C_conto_2
            Variabile_passaggio1 = C_IdGruppo_2
            If Not F_UsaBadge(C_conto_2) And Not (IdContoLeggi(Variabile_passaggio, Variabile_passaggio1)) Then
                C_fornitore_2 = 0
                P_BadgeOri = ""
                DataCombo3.Text = ""
                Command1.Enabled = True
                Command1.Focus()
                Exit Sub
            End If
        End If
        DataCombo3.Focus()
    End Sub
    ''' <summary>
    ''' The account cannot be chosen before both dates parse. Focus is sent back to the first date
    ''' that does not parse.
    ''' </summary>
    Private Sub DCBitem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem.Enter
        On Error Resume Next
        If Not IsDate(Data.Text) Then
            Data.Focus()
            Exit Sub
        End If
        If Not IsDate(Data_report.Text) Then
            Data_report.Focus()
            Exit Sub
        End If
        With DCBItem
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Enter applies the same decision as a committed selection. It uses the current C_conto_2, so
    ''' typing without selecting keeps the account already stored.
    ''' </summary>
    Private Sub DCBitem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem.KeyPress
        If Asc(e.KeyChar) = 13 Then
            On Error Resume Next
            C_IdGruppo_2 = Conto_Collegato(C_conto_2)
            If Not IsNt(C_conto_2) Then
                Variabile_passaggio = C_conto_2
                Variabile_passaggio1 = C_IdGruppo_2
                If Not F_UsaBadge(C_conto_2) And Not (IdContoLeggi(Variabile_passaggio, Variabile_passaggio1)) Then
                    C_fornitore_2 = 0
                    P_BadgeOri = ""
                    DataCombo3.Text = ""
                    Command1.Focus()
                    Exit Sub
                End If
            End If
            DataCombo3.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Delete clears the account id and text. The next validation in Command1_Click then sends
    ''' focus back here.
    ''' </summary>
    Private Sub DCBItem_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCBItem.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
            On Error Resume Next
            C_conto_2 = 0
            DCBItem.Text = ""
        End If

    End Sub

    ''' <summary>
    ''' For a badge account, the contact box is repositioned by badge. With an account, any contact
    ''' the account does not accept is dropped and focus goes to Command1. Without an account, the
    ''' contact combo is enabled and focused.
    ''' </summary>
    Private Sub DCBItem_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem.Leave
        If Not IsNt(C_conto_2) Then
            If F_UsaBadge(C_conto_2) Then
                If Not IsNt(C_fornitore_2) Then
                    Id_Badge = C_fornitore_2
                    P_BadgeOri = F_Badge(Id_Badge)
                End If
                If Not IsNt(P_BadgeOri) Then
                    DataCombo3.Text = CaricaLikeValore("contatti", "NomeSocietà  + ' ' + Badge", "badge", P_BadgeOri)
                End If
            End If
        End If

        If Not IsNt(C_conto_2) Then
            Variabile_passaggio = C_conto_2
            Variabile_passaggio1 = C_IdGruppo_2
            If Not F_UsaBadge(C_conto_2) And Not (IdContoLeggi(Variabile_passaggio, Variabile_passaggio1)) Then
                C_fornitore_2 = 0
                P_BadgeOri = ""
                DataCombo3.Text = ""
            End If
            Command1.Focus()
        Else
            DataCombo3.Enabled = True
            DataCombo3.Focus()
        End If

    End Sub
    Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
        ' Enter leaves the project combo only once a project id is stored.
        If Asc(e.KeyChar) = 13 Then
            If Not IsNt(C_progetto_2) Then
                ComboSede.Focus()
            Else
            End If
        Else
        End If
    End Sub
    ''' <summary>
    ''' F8 filters open projects by the typed title. The freshly built query never contains "where",
    ''' so " where " is appended and the GoTo skips " and ". The result reads: Select id,titolobreve
    ''' from progetti where titolobreve like '%text%' and (chiuso=0 or chiuso is null) order by
    ''' titolobreve.
    ''' </summary>
    Private Sub DcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto.KeyUp
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve from progetti"
            If InStr(1, sql, "where") <> 0 Then


            Else
                sql = sql & vbCrLf & " where "
                GoTo fine
            End If
            sql = sql & vbCrLf & " and "
fine:
            sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DcProgetto.Text) & "%' "
            sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
            Call CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            On Error Resume Next
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_2)
            With DcProgetto
                .Select(0, Len(.Text))
            End With
        End If
        ' F9 lists every project, including closed ones, because no chiuso filter is added.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
            sql = "Select id,titolobreve from progetti"
            sql = sql & vbCrLf & "    order by titolobreve"
            Call CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            On Error Resume Next
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_2)
            With DcProgetto
                .Select(0, Len(.Text))
            End With
        End If

    End Sub
    ''' <summary>
    ''' Leaving with a project chosen reloads the account list, so the accounts follow the project.
    ''' </summary>
    Private Sub DcProgetto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Leave
        If IsNt(C_progetto_2) Then Exit Sub
        Call CaricaDcBitem()
    End Sub

    ''' <summary>
    ''' A manual branch choice also fills the admin branch default, then advances to the admin
    ''' branch when UsaSedeAmm is true, or to the date.
    ''' </summary>
    Private Sub ComboSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSede.SelectionChangeCommitted
        If ComboSede.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_SedeCompetenza = ComboSede.SelectedValue
        ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)
        If IsNt(Id_SedeAmm) Then
            Id_SedeAmm = Id_SedeGlobale
        End If
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)

        If UsaSedeAmm() Then
            ComboSedeAmm.Focus()
        Else
            Data.Focus()
        End If

    End Sub
    Private Sub ComboSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress
        ' Codes 13 and 9 are Enter and Tab. Focus advances only once a competence branch is
        ' stored.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then

            If IsNt(Id_SedeAmm) Then
                Id_SedeAmm = Id_SedeGlobale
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
        ' Runs on every key press, re-selecting the whole text.
        With ComboSede
            .Select(0, Len(.Text))
        End With
    End Sub
    ''' <summary>
    ''' Stores the project and, for ids above 10000001, derives the competence branch and defaults
    ''' the admin branch. Focus then goes to the branch combo, whose Enter handler moves on again
    ''' for such projects. For project 10000001, the branch stays for the user to pick.
    ''' </summary>
    Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcProgetto.SelectionChangeCommitted
        If DcProgetto.SelectedValue Is Nothing Then
            Exit Sub
        End If
        Me.Cursor = System.Windows.Forms.Cursors.Default

        C_progetto_2 = DcProgetto.SelectedValue
        DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)
        Dim x As Double
        If Not IsNt(C_progetto_2) And C_progetto_2 > 10000001 Then
            x = Sede_progetto(C_progetto_2)
            C_SedeCompetenza = x
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
            If Not IsNt(C_SedeCompetenza) Then
                If IsNt(Id_SedeAmm) Then
                    Id_SedeAmm = Id_SedeGlobale
                    ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)
                End If
            End If
        End If
        ComboSede.Focus()
        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
    ''' <summary>
    ''' The chosen admin branch replaces the default. Focus moves to the date only when the value is
    ''' not empty.
    ''' </summary>
    Private Sub ComboSedeAmm_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted
        If ComboSedeAmm.SelectedValue Is Nothing Then
            Exit Sub
        End If
        Id_SedeAmm = ComboSedeAmm.SelectedValue
        ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)
        If Not IsNt(Id_SedeAmm) Then Data.Focus()

    End Sub

    ''' <summary>
    ''' Without a project the admin branch is skipped and focus goes to the account. Otherwise an
    ''' empty admin branch is defaulted to the global one and shown.
    ''' </summary>
    Private Sub ComboSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm.Enter
        If IsNt(C_progetto_2) Then
            DCBItem.Focus()
            Exit Sub
        End If

        If IsNt(Id_SedeAmm) Then
            Id_SedeAmm = Id_SedeGlobale
        End If
        ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)
        ComboSedeAmm.Select(0, Len(ComboSedeAmm.Text))
    End Sub

    Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then

            If Not IsNt(Id_SedeAmm) Then
                Data.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Checks run in a fixed order, and each failure focuses the first missing input. The order is:
    ''' account, project, group, contact (where required), badge (for badge accounts), both dates,
    ''' then the date rule. On success the detail form is opened and filled with this form's texts.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Me.Cursor = System.Windows.Forms.Cursors.Default
        On Error Resume Next
        If IsNt(C_conto_2) Then
            DCBItem.Focus()
            Exit Sub
        End If

        If IsNt(C_progetto_2) Then
            DcProgetto.Focus()
            Exit Sub
        End If


        If IsNt(C_IdGruppo_2) Then
            DCBItem.Focus()
            Exit Sub
        End If

        ' A contact is required only for non-badge accounts that IdContoLeggi accepts with their
        ' group.
        If Not IsNt(C_conto_2) And Not IsNt(C_IdGruppo_2) Then
            If Not F_UsaBadge(C_conto_2) Then
                Variabile_passaggio = C_conto_2
                Variabile_passaggio1 = C_IdGruppo_2
                If IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) Then
                    If IsNt(C_fornitore_2) Then
                        DataCombo3.Focus()
                        Exit Sub
                    End If
                End If
            End If
        End If

        ' Badge accounts need a badge value rather than a contact id.
        If F_UsaBadge(C_conto_2) Then

            If IsNt(P_BadgeOri) Then
                DataCombo3.Focus()
                Exit Sub
            End If
        End If
        If Not IsDate(Data.Text) Then
            Data.Focus()
            Exit Sub
        End If
        If Not IsDate(Data_report.Text) Then
            Data_report.Focus()
            Exit Sub
        End If
        If IsNt(C_progetto_2) Then
            DcProgetto.Focus()
            Exit Sub
        End If
        ' ControllaDate gets both dates, the project and the global branch. A False result shows
        ' S_WrongDate and sends focus back to the posting date.
        If Not ControllaDate(CDate(Data.Text), CDate(Data_report.Text), C_progetto_2, Id_SedeGlobale) Then
            MsgBox(S_WrongDate(), MsgBoxStyle.Critical, Nothing)
            Data.Focus()
        Else
            ' The detail form receives display texts, not ids. The invoice date is set from the
            ' report date, and the admin branch name is looked up again from Id_SedeAmm.
            LoadForm("S_Partitadoppia_D", True)
            S_Partitadoppia_D.DcProgetto.Text = DcProgetto.Text
            S_Partitadoppia_D.ComboSede.Text = ComboSede.Text
            S_Partitadoppia_D.Data.Text = Data.Text
            S_Partitadoppia_D.Data_report.Text = Data_report.Text
            S_Partitadoppia_D.DataFattura.Text = Data_report.Text
            S_Partitadoppia_D.Conto_Addebitato.Text = DCBItem.Text
            S_Partitadoppia_D.ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)
            ' Hide, rather than Close, keeps FormClosed from running, so C_SedeCompetenza is not
            ' reset while the detail form is in use.
            Me.Hide()
            Me.Cursor = System.Windows.Forms.Cursors.Default
        End If
    End Sub
    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
        ' Closing triggers FormClosed, which resets the competence branch and calls Back_Form.
        Me.Close()
    End Sub
    ''' <summary>
    ''' The date is entered only after a project. An empty date is filled with today's date and
    ''' selected for overwriting.
    ''' </summary>
    Private Sub Data_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data.Enter
        If IsNt(C_progetto_2) Then
            DcProgetto.Focus()
            Exit Sub
        End If
        If IsNt(Data.Text) Then
            Data.Text = Today
        End If
        With Data
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Data_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' On Enter an empty date keeps focus here. A non-empty one is normalised by Formatta_data,
        ' and invalid input stays selected for retyping.
        If KeyAscii = 13 Then
            If Not IsNt(Data.Text) Then
                Val_Data = Data.Text
                Call Formatta_data(Val_Data, valida)
                If Not (valida) Then
                    With Data
                        .Select(0, Len(.Text))
                    End With
                    Data.Focus()
                    GoTo NOvalida
                Else
                    Data.Text = Val_Data
                End If
            Else
                Data.Focus()
                GoTo NOvalida
            End If
            ' The posting date is checked alone by passing it as both dates. Only a passing date
            ' moves focus to the report date.
            If Not ControllaDate(CDate(Data.Text), CDate(Data.Text), C_progetto_2, Id_SedeGlobale) Then
                MsgBox(S_WrongDate(), MsgBoxStyle.Critical, Nothing)
                Data.Focus()
            Else
                Data_report.Focus()
            End If
        End If
' Both exits reach this label. The key is handed back unchanged and is suppressed only when its
' code is 0.
NOvalida:
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Entering the report date requires the posting date to pass DataDefinitivaLeggi. The report
    ''' date copies the posting date when it is invalid or still shows today. For example, a past
    ''' posting date with the default report date of today makes the report date equal to the
    ''' posting date.
    ''' </summary>
    Private Sub Data_report_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data_report.Enter
        On Error Resume Next
        With Data_report
            .Select(0, Len(.Text))
        End With
        If Not IsDate(Data.Text) Then
            MsgBox(S_WrongDate(), MsgBoxStyle.Critical, Nothing)
            Data.Focus()
        End If
        If Not DataDefinitivaLeggi(CDate(Data.Text)) Then
            Data.Focus()
            Exit Sub
        End If
        ' Under Option Strict Off, the text is compared with Today as a date.
        If Not IsDate(Data_report.Text) Or Data_report.Text = Today Then
            Data_report.Text = Data.Text
        End If

        With Data_report
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Data_report_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data_report.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Enter or Tab validates the report date and checks both dates together. A failed
        ' DataValiditaProgetto only shows a warning and still lets focus reach the account combo.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            Val_Data = Data_report.Text
            Call Formatta_data(Val_Data, valida)
            If Not (valida) Then
                With Data_report
                    .Select(0, Len(.Text))
                End With
                Data_report.Focus()
                GoTo NOvalida
            Else
                Data_report.Text = Val_Data
            End If

            If Not IsNt(C_progetto_2) Then
                If Not ControllaDate(CDate(Data.Text), CDate(Data_report.Text), C_progetto_2, Id_SedeGlobale) Then
                    MsgBox(S_WrongDate(), MsgBoxStyle.Critical, Nothing)
                    Data.Focus()
                    GoTo NOvalida
                End If
                If Not (DataValiditaProgetto(CDate(Data_report.Text), C_progetto_2)) Then
                    MsgBox(S_NonElDate(), MsgBoxStyle.Critical, Nothing)
                End If
            End If
            ' The account combo is enabled here, so valid dates are the path to it.
            DCBItem.Enabled = True
            DCBItem.Focus()
        End If
NOvalida:

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Leaving with an unparsable date sends focus back to whichever date fails, posting date
    ''' first.
    ''' </summary>
    Private Sub Data_report_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data_report.Leave
        If Not IsDate(Data.Text) Then
            Data.Focus()
            Exit Sub
        End If
        If Not IsDate(Data_report.Text) Then
            Data_report.Focus()
            Exit Sub
        End If
    End Sub
    Private Sub S_Partita_doppia_Avere_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Ripeti is reset before reloading, so the contact list is rebuilt once per setting of the
        ' flag.
        If Ripeti Then
            Ripeti = False
            Call CaricaCB(DataCombo3, "SELECT  IdContatto, NomeSocietà + ' ' + Badge as NomeSocieta From contatti ORDER BY NomeSocietà + ' ' + Badge", "NomeSocieta", "IdContatto")
        End If
    End Sub
    Private Sub S_Partita_doppia_Avere_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' The admin branch combo and its label are shown only when UsaSedeAmm is true, matching
        ' the focus chain that skips it otherwise.
        If UsaSedeAmm() Then
            ComboSedeAmm.Visible = True
            Label24.Visible = True
        Else
            ComboSedeAmm.Visible = False
            Label24.Visible = False
        End If

        Call IdSedeGlobal()
        ' The shared account, group and contact ids are reset before the combos are loaded.
        Call Prepara_inserimento()
        ' Only open projects, with chiuso 0 or null, are offered at start; F9 widens the list
        ' later.
        Call CaricaCB(DcProgetto, "SELECT ID, titolobreve,Description, Type, Number From progetti  where chiuso=0 or chiuso is null  ORDER BY Titolobreve", "TitoloBreve", "id")
        Call CaricaCB(DataCombo3, "SELECT  IdContatto, NomeSocietà + ' ' + Badge as NomeSocieta  From contatti ORDER BY NomeSocietà  + ' ' + Badge", "NomeSocieta", "IdContatto")
        Call CaricaCB(ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")
        Call CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")
        ComboSede.Text = "Seleziona"

        ' A competence branch kept from an earlier use is shown, and the admin branch gets its
        ' default. FormClosed zeroes the competence branch, so after a close this block is
        ' skipped.
        If Not IsNt(C_SedeCompetenza) Then
            If IsNt(Id_SedeAmm) Then
                Id_SedeAmm = Id_SedeGlobale
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)
            End If
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
        End If

        DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_2)


        ' Both dates start at today. The combos show the "Seleziona" placeholder until a choice is
        ' made.
        Data.Text = Today
        Data_report.Text = Today
        DcProgetto.Text = "Seleziona"
        DCBItem.Text = "Seleziona"
        DataCombo3.Text = "Seleziona"
        ' Errors from here on are ignored, so a failing language setup does not stop the form from
        ' loading.
        On Error Resume Next
        ComboLingua.Visible = False
        ComboLingua.Text = Id_LinguaClient

        Call TraduciFormS_partita_doppia_Avere()
    End Sub
    ''' <summary>
    ''' Resetting the competence branch means the next load starts without one. Back_Form is called
    ''' even if the reset fails.
    ''' </summary>
    Private Sub S_Partita_doppia_Avere_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next
        C_SedeCompetenza = 0
        Back_Form()
    End Sub
    ''' <summary>
    ''' The three view options are kept mutually exclusive by hand. Unchecking the others raises
    ''' their CheckedChanged, but they do nothing because they are no longer checked. The account
    ''' list is then rebuilt for the new view.
    ''' </summary>
    Private Sub Option10_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option10.CheckedChanged
        If eventSender.Checked Then
            Option11.Checked = False
            Option12.Checked = False
            Call CaricaDcBitem()
        End If
    End Sub
    Private Sub Option11_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option11.CheckedChanged
        If eventSender.Checked Then
            Option10.Checked = False
            Option12.Checked = False
            Call CaricaDcBitem()
        End If
    End Sub

    Private Sub Option12_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option12.CheckedChanged
        If eventSender.Checked Then
            Option10.Checked = False
            Option11.Checked = False
            Call CaricaDcBitem()
        End If
    End Sub
    ''' <summary>
    ''' Clears the account, group and contact ids and puts the placeholder back into both combos, so
    ''' no earlier choice carries over.
    ''' </summary>
    Private Sub Prepara_inserimento()
        C_conto_2 = 0
        C_IdGruppo_2 = 0
        C_fornitore_2 = 0
        DCBItem.Text = "Seleziona"
        DataCombo3.Text = "Seleziona"

    End Sub
    Private Sub ComboLingua_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.SelectedIndexChanged
        ' Any non-empty choice hides the combo and reapplies the labels. The labels follow
        ' Id_LinguaClient.
        If ComboLingua.Text <> "" Then
            ComboLingua.Visible = False
            Call TraduciFormS_partita_doppia_Avere()
        End If

    End Sub
    ''' <summary>
    ''' The list is rebuilt on each entry with three codes, and preset from F_Lingua("").
    ''' </summary>
    Private Sub ComboLingua_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.Enter
        On Error Resume Next
        With ComboLingua
            .Items.Clear()
            .Items.Add("EN")
            .Items.Add("ES")
            .Items.Add("IT")
            .Text = F_Lingua("")
            .Select(0, Len(.Text))

        End With
    End Sub
    Private Sub ComboLingua_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboLingua.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter or Tab with a non-empty choice hides the combo and reapplies the labels. The key
        ' is passed through unchanged.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If ComboLingua.Text <> "" Then
                ComboLingua.Visible = False
                Call TraduciFormS_partita_doppia_Avere()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Sets captions by the value of Id_LinguaClient, with separate sets for EN, ES, PO and FR.
    ''' Errors on any control are ignored, so the other captions are still set.
    ''' </summary>
    Private Sub TraduciFormS_partita_doppia_Avere()
        On Error Resume Next
        Select Case Id_LinguaClient
            Case "EN"

                Command1.Text = "Enter C/Accounts"

                Frame3.text = "Account to be debited"



                Label1.text = "Only B.Items Project A---->Z"


                Label10.text = "Project"


                Label2.text = "Deb/Creditor"


                Label21.text = "Bookkeeping - Simple to Simple"

                Label22.text = "Branch"

                Label24.text = "Field"

                Label25.text = "View: Digit B.Items"

                Label26.text = "Clear filters"

                Label7.text = "Date"

                Label8.text = "Report Date"

                Label9.text = "Last Rcd. Number"
            Case "ES"

                Command1.Text = "Ingrese C/Cuentas"

                Frame3.text = "La cuenta de adeudo"



                Label1.text = "Sólo B. Elementos Proyecto A---->Z"


                Label10.text = "Proyecto"


                Label2.text = "Deu/Acreedore"


                Label21.text = "Contabilidad - Simple a simple"

                Label22.text = "Rama Principal"

                Label24.text = "Rama Adm."

                Label25.text = "Ver: Dígito B.Artículos"

                Label26.text = "Limpiar Filtros"

                Label7.text = "Fecha"

                Label8.text = "Informe Fecha"

                Label9.text = "Último Número de inscripción. Inserted"

            Case "PO"

                Command1.Text = "Digite C/partita"

                Frame3.text = "Conta a ser debitada"



                Label1.text = "Somente B.Items Projeto A---->Z"


                Label10.text = "Projeto"


                Label2.text = "Cre/Devedores"


                Label21.text = "Contabilidadde - Simples a simples"

                Label22.text = "Filial Comp."

                Label24.text = "Filial debitado"

                Label25.text = "Visualizar: Dígito B.Itens"

                Label26.text = "Limpar filtros"

                Label7.text = "Data"

                Label8.text = "Data relatório"

                Label9.text = "Último Número Reg. Inserida"
            Case "FR"

                Command1.Text = "Entrez C/Comptes"

                Frame3.text = "Compte à débiter"



                Label1.text = "Uniquement le projet B.Items A---->Z"


                Label10.text = "Projet"


                Label2.text = "Déb/Créancier"


                Label21.text = "Comptabilisation - simples à simples"

                Label22.text = "Branche Compétence"

                Label24.text = "Branche Adm"

                ' ChrW(160) is a no-break space, which keeps "Vue" and the colon together on one
                ' line.
                Label25.text = "Vue" & ChrW(160) & ":" & ChrW(160) & "Chiffre B.Items"

                Label26.text = "Effacer les filtres"

                Label7.text = "Date"

                Label8.text = "Date du rapport"

                Label9.text = "Dernière Nombre Reg. Inséré"
            ' Any other code, including IT or an empty value, gets these Italian captions.
            Case Else

                Command1.Text = "Inserisci C/Partite"

                Frame3.text = "Conto da addebitare"



                Label1.text = "Solo B.Items Progetto A---->Z"


                Label10.text = "Progetto"


                Label2.text = "Fornitore"


                Label21.text = "Contabilita - Semplice a semplice"

                Label22.text = "Sede Competenza"

                Label24.text = "Sede Secondaria"

                Label25.text = "Visualizza: Digit B.Items"

                Label26.text = "Rimuovi filtri"

                Label7.text = "Data"

                Label8.text = "Data report"

                Label9.text = "Ultimo Numero Reg. inserito"
        End Select  'IT, EN, PO, etc...
    End Sub
End Class
