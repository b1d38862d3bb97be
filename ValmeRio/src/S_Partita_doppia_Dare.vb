' A Windows Forms entry form that collects the first half of a double-entry posting: a project, a
' competence branch and an optional administrative branch, a posting date and a report date, an
' account, and a contact or badge when that account needs one. Handlers pass the selection through
' shared variables such as C_progetto_2, C_conto_2, C_IdGruppo_2, C_fornitore_2, C_SedeCompetenza,
' Id_SedeAmm and P_BadgeOri. Focus normally moves from project to branch, administrative branch,
' posting date, report date, account, contact, and finally Command1. The account list is rebuilt
' whenever the project or the option buttons change. Command1 validates the whole set in a fixed
' order, copies the texts into S_Partitadoppia_A and hides this form, while the F3 key opens the
' contact registry and the Ripeti flag lets Activated reload the contacts when this form is shown
' again.
Partial Friend Class S_Partita_doppia_Dare
    Inherits System.Windows.Forms.Form

    Dim C_Idmacro As Double
    ''' <summary>
    ''' Result flag written by Formatta_data. The date KeyPress handlers read it right after the
    ''' call to decide whether to reselect the box or accept the text.
    ''' </summary>
    Dim valida As Boolean
    ''' <summary>
    ''' Date text handed to Formatta_data. It is copied back into the date box only when valida
    ''' comes back True.
    ''' </summary>
    Dim Val_Data As String
    ''' <summary>
    ''' Group id linked to the current account through Conto_Collegato. It is passed with the
    ''' account to IdContoLeggi, and Command1 refuses to continue while it is empty.
    ''' </summary>
    Dim C_IdGruppo_2 As Double
    ''' <summary>
    ''' Fills the contact combo with only the contacts that have a BudgetsCoFinanziati row for the
    ''' current account. It returns without touching the combo when no account is set.
    ''' </summary>
    Private Sub Carica_CoFinanziatore()

        If IsNt(C_conto_2) Then Exit Sub

        sql = "SELECT  contatti.IdContatto as IdContatto, NomeSocietà  + ' ' + Badge as NomeSocieta From contatti"
        sql = sql + vbCrLf & " inner join BudgetsCoFinanziati on BudgetsCoFinanziati.IdContatto = contatti.IdContatto"

        sql = sql + vbCrLf & " where "
        sql = sql + vbCrLf & " BudgetsCoFinanziati.idconto =" & C_conto_2


        ' Grouping collapses a contact to one entry when it has several budget rows for the same
        ' account.
        sql = sql + vbCrLf & " group by  contatti.IdContatto, NomeSocietà  + ' ' + Badge "

        sql = sql + vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"

        CaricaCB(DataCombo3, sql, "NomeSocieta", "IdContatto")
        ' From here on a runtime error moves on to the next statement, so a failed text lookup
        ' leaves the list loaded.
        On Error Resume Next

        If Not IsNt(C_fornitore_2) Then DataCombo3.Text = CaricaValore("contatti", "NomeSocietà  + ' ' + Badge", "IdContatto", C_fornitore_2)

    End Sub
    ''' <summary>
    ''' Rebuilds the account combo from the option button that is checked. Option12 and the fallback
    ''' branch list accounts of project 10000001 together with those of the current project, if one
    ''' is set. Option10 and Option11 list a single project: the current one, or 10000001 when none
    ''' is chosen. Option10 shows the code before the name and sorts by it, while the other branches
    ''' show the name first. Every branch drops codes ending in ".0" and a set of special accounts
    ''' returned by the F_ helpers.
    ''' </summary>
    Private Sub CaricaDcBitem()

        If Option12.Checked Then

            sql = "SELECT  "
            sql = sql + vbCrLf & " Idconto, "
            sql = sql + vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql + vbCrLf & " From conti "
            sql = sql + vbCrLf & " where ("
            ' For example, with C_progetto_2 = 42 this builds "((idprogetto = 10000001) or
            ' (idprogetto = 42))".
            sql = sql + vbCrLf & " (idprogetto = 10000001) "
            If Not IsNt(C_progetto_2) Then
                sql = sql + vbCrLf & " or "
                sql = sql + vbCrLf & " (idprogetto =  " & C_progetto_2 & ") "
            End If
            sql = sql + vbCrLf & " )"
            ' Drops any report code whose text ends in ".0", for example "3.0".
            sql = sql + vbCrLf & " and not (contoreport like '%.0')"
            sql = sql + vbCrLf & " and NOT("
            ' The first three exclusions are always added. Each later one is added only when its
            ' helper returns a value, so the NOT(...) list grows or shrinks with the
            ' configuration.
            sql = sql + vbCrLf & " idconto =  " & F_ContoInvii()
            sql = sql + vbCrLf & " OR idconto = " & F_ContoTransfers()
            sql = sql + vbCrLf & " or idconto = " & F_ContoPrestitiAProgetti()
            If Not IsNt(Id_ContoIntroiti()) Then sql = sql + vbCrLf & " or  idconto = " & Id_ContoIntroiti()
            If Not IsNt(F_DareIntroitiDonor()) Then sql = sql + vbCrLf & " or idconto = " & F_DareIntroitiDonor()
            If Not IsNt(F_AvereIntroitiDonor()) Then sql = sql + vbCrLf & " or  idconto = " & F_AvereIntroitiDonor()

            If Not IsNt(F_AvereIntroitiLocoDonor()) Then sql = sql + vbCrLf & " or  idconto = " & F_AvereIntroitiLocoDonor()


            If Not IsNt(F_ContoTransfersDaLoco()) Then sql = sql + vbCrLf & " or  idconto = " & F_ContoTransfersDaLoco()

            If Not IsNt(F_ContoInviiDaloco()) Then sql = sql + vbCrLf & " or  idconto = " & F_ContoInviiDaloco()

            If Not IsNt(F_ContoInviiTraloco()) Then sql = sql + vbCrLf & " or  idconto = " & F_ContoInviiTraloco()


            ' Closes the NOT( opened above. The optional lines must stay between the two so that
            ' every exclusion stays inside it.
            sql = sql + vbCrLf & ") "
            sql = sql + vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"


        ElseIf Option10.Checked Then

            sql = "SELECT  "
            sql = sql + vbCrLf & " Idconto, "
            ' Code-first label, so the list reads and sorts by report code, for example "3.1 Rent"
            ' rather than "Rent 3.1".
            sql = sql + vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
            sql = sql + vbCrLf & " From conti "
            sql = sql + vbCrLf & " where ("
            sql = sql + vbCrLf & " idprogetto =  "
            If IsNt(C_progetto_2) Then
                sql = sql + vbCrLf & " 10000001"
            Else
                ' Appended with no line break, so the clause becomes "idprogetto =  42" for
                ' project 42.
                sql = sql & C_progetto_2
            End If
            sql = sql + vbCrLf & " )"
            sql = sql + vbCrLf & " and not (contoreport like '%.0')"
            sql = sql + vbCrLf & " and NOT("
            sql = sql + vbCrLf & " idconto =  " & F_ContoInvii()
            sql = sql + vbCrLf & " OR idconto = " & F_ContoTransfers()
            sql = sql + vbCrLf & " or idconto = " & F_ContoPrestitiAProgetti()
            If Not IsNt(Id_ContoIntroiti()) Then sql = sql + vbCrLf & " or  idconto = " & Id_ContoIntroiti()
            If Not IsNt(F_DareIntroitiDonor()) Then sql = sql + vbCrLf & " or idconto = " & F_DareIntroitiDonor()
            If Not IsNt(F_AvereIntroitiDonor()) Then sql = sql + vbCrLf & " or  idconto = " & F_AvereIntroitiDonor()

            If Not IsNt(F_AvereIntroitiLocoDonor()) Then sql = sql + vbCrLf & " or  idconto = " & F_AvereIntroitiLocoDonor()


            If Not IsNt(F_ContoTransfersDaLoco()) Then sql = sql + vbCrLf & " or  idconto = " & F_ContoTransfersDaLoco()

            If Not IsNt(F_ContoInviiDaloco()) Then sql = sql + vbCrLf & " or  idconto = " & F_ContoInviiDaloco()

            If Not IsNt(F_ContoInviiTraloco()) Then sql = sql + vbCrLf & " or  idconto = " & F_ContoInviiTraloco()


            sql = sql + vbCrLf & ") "
            sql = sql + vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"

        ElseIf Option11.Checked Then

            sql = "SELECT  "
            sql = sql + vbCrLf & " Idconto, "
            sql = sql + vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql + vbCrLf & " From conti "
            sql = sql + vbCrLf & " where ("
            sql = sql + vbCrLf & " idprogetto =  "
            If IsNt(C_progetto_2) Then
                sql = sql + vbCrLf & " 10000001"
            Else
                sql = sql & C_progetto_2
            End If
            sql = sql + vbCrLf & " )"
            sql = sql + vbCrLf & " and not (contoreport like '%.0')"
            ' The ".0" filter is repeated here, and the SQL result is the same as with one copy.
            sql = sql + vbCrLf & " and not (contoreport like '%.0')"
            sql = sql + vbCrLf & " and NOT("
            sql = sql + vbCrLf & " idconto =  " & F_ContoInvii()
            sql = sql + vbCrLf & " OR idconto = " & F_ContoTransfers()
            sql = sql + vbCrLf & " or idconto = " & F_ContoPrestitiAProgetti()
            If Not IsNt(Id_ContoIntroiti()) Then sql = sql + vbCrLf & " or  idconto = " & Id_ContoIntroiti()
            If Not IsNt(F_DareIntroitiDonor()) Then sql = sql + vbCrLf & " or idconto = " & F_DareIntroitiDonor()
            If Not IsNt(F_AvereIntroitiDonor()) Then sql = sql + vbCrLf & " or  idconto = " & F_AvereIntroitiDonor()

            If Not IsNt(F_AvereIntroitiLocoDonor()) Then sql = sql + vbCrLf & " or  idconto = " & F_AvereIntroitiLocoDonor()


            If Not IsNt(F_ContoTransfersDaLoco()) Then sql = sql + vbCrLf & " or  idconto = " & F_ContoTransfersDaLoco()

            If Not IsNt(F_ContoInviiDaloco()) Then sql = sql + vbCrLf & " or  idconto = " & F_ContoInviiDaloco()

            If Not IsNt(F_ContoInviiTraloco()) Then sql = sql + vbCrLf & " or  idconto = " & F_ContoInviiTraloco()


            sql = sql + vbCrLf & ") "
            sql = sql + vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        Else

            sql = "SELECT  "
            sql = sql + vbCrLf & " Idconto, "
            sql = sql + vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql + vbCrLf & " From conti "
            sql = sql + vbCrLf & " where ("
            sql = sql + vbCrLf & " (idprogetto = 10000001) "
            If Not IsNt(C_progetto_2) Then
                sql = sql + vbCrLf & " or "
                sql = sql + vbCrLf & " (idprogetto =  " & C_progetto_2 & ") "
            End If
            sql = sql + vbCrLf & " )"
            sql = sql + vbCrLf & " and not (contoreport like '%.0')"
            sql = sql + vbCrLf & " and NOT("
            sql = sql + vbCrLf & " idconto =  " & F_ContoInvii()
            sql = sql + vbCrLf & " OR idconto = " & F_ContoTransfers()
            sql = sql + vbCrLf & " or idconto = " & F_ContoPrestitiAProgetti()
            If Not IsNt(Id_ContoIntroiti()) Then sql = sql + vbCrLf & " or  idconto = " & Id_ContoIntroiti()
            If Not IsNt(F_DareIntroitiDonor()) Then sql = sql + vbCrLf & " or idconto = " & F_DareIntroitiDonor()
            If Not IsNt(F_AvereIntroitiDonor()) Then sql = sql + vbCrLf & " or  idconto = " & F_AvereIntroitiDonor()

            If Not IsNt(F_AvereIntroitiLocoDonor()) Then sql = sql + vbCrLf & " or  idconto = " & F_AvereIntroitiLocoDonor()


            If Not IsNt(F_ContoTransfersDaLoco()) Then sql = sql + vbCrLf & " or  idconto = " & F_ContoTransfersDaLoco()

            If Not IsNt(F_ContoInviiDaloco()) Then sql = sql + vbCrLf & " or  idconto = " & F_ContoInviiDaloco()

            If Not IsNt(F_ContoInviiTraloco()) Then sql = sql + vbCrLf & " or  idconto = " & F_ContoInviiTraloco()
            sql = sql + vbCrLf & ") "
            sql = sql + vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"

        End If

        ' The combo shows the NomeConto alias and uses idconto as its value, which
        ' DCBitem_SelectionChangeCommitted reads back into C_conto_2.
        CaricaCB(DCBItem, sql, "NomeConto", "idconto")
        On Error Resume Next

        ' Puts the current account's name and code back into the box after the reload. Errors are
        ' ignored, so a missing account leaves the text unchanged.
        DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_conto_2)

    End Sub

    ''' <summary>
    ''' Accepts the chosen contact into C_fornitore_2 and hands focus to Command1. An empty
    ''' selection is ignored.
    ''' </summary>
    Private Sub DataCombo3_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataCombo3.SelectionChangeCommitted
        If DataCombo3.SelectedValue Is Nothing Then Exit Sub
        C_fornitore_2 = DataCombo3.SelectedValue
        DataCombo3.Text = DataCombo3.GetItemText(DataCombo3.SelectedItem)
        Command1.Enabled = True
        Command1.Focus()
    End Sub
    ''' <summary>
    ''' Refills the contact list each time the combo gains focus, based on the current account. For
    ''' a badge account, all contacts are listed and the entry is found through the current
    ''' contact's badge. For other accounts, the list may be narrowed by F_IdTipo when IdContoLeggi
    ''' accepts the account and group. With no account, all contacts are listed.
    ''' </summary>
    Private Sub DataCombo3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo3.Enter

        If Not IsNt(C_conto_2) Then
            If F_UsaBadge(C_conto_2) Then
                ' Lists all contacts; the badge below selects the entry.
                sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as NomeSocieta  From contatti"
                sql = sql + vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge "
                CaricaCB(DataCombo3, sql, "NomeSocieta", "IdContatto")
                If Not IsNt(C_fornitore_2) Then

                    ' Id_Badge and P_BadgeOri are refreshed from the current contact, so the badge
                    ' lookup below follows the latest selection.
                    Id_Badge = C_fornitore_2
                    P_BadgeOri = F_Badge(Id_Badge)

                End If

                If Not IsNt(P_BadgeOri) Then

                    DataCombo3.Text = CaricaLikeValore("contatti", "NomeSocietà  + ' ' + Badge", "badge", P_BadgeOri)

                End If

            Else

                ' IdContoLeggi takes its arguments through these shared variables, so they are set
                ' just before each call.
                Variabile_passaggio = C_conto_2
                Variabile_passaggio1 = C_IdGruppo_2


                sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as NomeSocieta  From contatti"
                ' F_IdTipo's text is appended right after "From contatti" with no separator, so it
                ' has to supply its own leading space and filter clause.
                If IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) Then sql = sql + F_IdTipo(C_conto_2)

                sql = sql + vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge "

                CaricaCB(DataCombo3, sql, "NomeSocieta", "IdContatto")

            End If
        Else

            ' Zeroing the shared arguments keeps a later reader from seeing the previous account.
            Variabile_passaggio = 0
            Variabile_passaggio1 = 0
            sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as NomeSocieta  From contatti"

            sql = sql + vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge "

            CaricaCB(DataCombo3, sql, "NomeSocieta", "IdContatto")


        End If

        If Not IsNt(C_fornitore_2) Then DataCombo3.Text = CaricaValore("contatti", "NomeSocietà  + ' ' + Badge", "IdContatto", C_fornitore_2)

        With DataCombo3
            ' Selects the whole text so that typing replaces it instead of appending to it.
            .Select(0, Len(.Text))
        End With

    End Sub

    Private Sub DataCombo3_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo3.KeyPress

        ' Enter (code 13) skips any further checks and moves straight to Command1.
        If Asc(e.KeyChar) = 13 Then

            Command1.Enabled = True
            Command1.Focus()

        End If
    End Sub

    ''' <summary>
    ''' Brings account and contact back into line when focus leaves the contact combo. When Ripeti
    ''' is set, the registry opened with F3 has taken over and nothing is synchronised. For a badge
    ''' account, only the badge text is restored. Otherwise a chosen contact overwrites the account
    ''' and group with the ones linked to it, and a contact that the resulting account does not need
    ''' is cleared.
    ''' </summary>
    Private Sub DataCombo3_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo3.Leave

        On Error Resume Next
        If Ripeti Then
            Exit Sub
        End If
        If Not IsNt(C_conto_2) Then
            If F_UsaBadge(C_conto_2) Then


                If Not IsNt(C_fornitore_2) Then

                    Id_Badge = C_fornitore_2
                    P_BadgeOri = F_Badge(Id_Badge)

                End If
                On Error Resume Next
                If Not IsNt(P_BadgeOri) Then

                    DataCombo3.Text = CaricaLikeValore("contatti", "NomeSocietà  + ' ' + Badge", "badge", P_BadgeOri)

                End If

                Exit Sub

            End If
        End If

        If Not IsNt(C_fornitore_2) Then
            ' The contact decides the account here: C_conto_2, C_IdGruppo_2 and the account text
            ' are all replaced.
            C_conto_2 = IdContoRiLeggi(C_fornitore_2)
            C_IdGruppo_2 = Conto_Collegato(C_conto_2)
            DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_conto_2)
        End If

        If Not IsNt(C_conto_2) Then

            Variabile_passaggio = C_conto_2
            Variabile_passaggio1 = C_IdGruppo_2

            ' VB's And is not short-circuit, so IdContoLeggi runs even for badge accounts. The
            ' contact is cleared only when both tests fail.
            If Not F_UsaBadge(C_conto_2) And Not IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) Then
                C_fornitore_2 = 0
                P_BadgeOri = ""
                DataCombo3.Text = ""
            End If

        End If

    End Sub

    ''' <summary>
    ''' F8 searches contacts by the typed text, Delete clears the contact, and F3 opens the
    ''' registry. KeyData divided by &amp;H10000 leaves the modifier bits, and bit 1 is Shift, so
    ''' every shortcut is ignored while Shift is held.
    ''' </summary>
    Private Sub DataCombo3_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo3.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000


        If (KeyCode = System.Windows.Forms.Keys.F8 And (Shift And 1) = 0) Then

            sql = "SELECT  "
            sql = sql + vbCrLf & " IdContatto, "
            sql = sql + vbCrLf & " NomeSocietà + ' ' + Badge as NomeSocieta "
            sql = sql + vbCrLf & " From contatti "
            sql = sql + vbCrLf & " where "
            ' The typed text goes through Controlla_Likestringa before it is placed inside the
            ' quoted LIKE pattern. The same text is matched against the name, the badge and the
            ' combined label.
            sql = sql + vbCrLf & " nomesocietà like '%" & Controlla_Likestringa(DataCombo3.Text) & "%' "
            sql = sql + vbCrLf & " or badge like '%" & Controlla_Likestringa(DataCombo3.Text) & "%' "
            sql = sql + vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(DataCombo3.Text) & "%' "
            sql = sql + vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"

            CaricaCB(DataCombo3, sql, "NomeSocieta", "IdContatto")
            On Error Resume Next
            ' Re-shows the previously selected contact after the search, even if the new list no
            ' longer contains it.
            DataCombo3.Text = CaricaValore("contatti", "NomeSocietà  + ' ' + Badge", "IdContatto", C_fornitore_2)


        End If


        If (KeyCode = System.Windows.Forms.Keys.Delete And (Shift And 1) = 0) Then

            On Error Resume Next
            ' Clears the contact, its badge and the badge id together, so the badge branches
            ' elsewhere do not restore the old entry.
            C_fornitore_2 = 0
            P_BadgeOri = ""
            Id_Badge = 0
            DataCombo3.Text = ""


        End If

        If KeyCode = System.Windows.Forms.Keys.F3 And (Shift And 1) = 0 Then

            ' Ripeti is raised before the registry opens. Leave then skips its synchronisation and
            ' Activated reloads the contacts when this form comes back.
            Ripeti = True
            Id_Fornitore = 0
            LoadForm("anagrafica", True)

            Me.Hide()
        Else

        End If
    End Sub
    ''' <summary>
    ''' Accepts the chosen account and looks up its group. When the account neither uses a badge nor
    ''' passes IdContoLeggi, the contact is cleared and focus jumps to Command1. Otherwise the
    ''' contact combo gets focus.
    ''' </summary>
    Private Sub DCBitem_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCBItem.SelectionChangeCommitted

        If DCBItem.SelectedValue Is Nothing Then Exit Sub

        On Error Resume Next

        C_conto_2 = DCBItem.SelectedValue
        DCBItem.Text = DCBItem.GetItemText(DCBItem.SelectedItem)
        C_IdGruppo_2 = Conto_Collegato(C_conto_2)
        If Not IsNt(C_conto_2) Then

            Variabile_passaggio = C_conto_2
            Variabile_passaggio1 = C_IdGruppo_2
            If Not F_UsaBadge(C_conto_2) And Not IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) Then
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
    ''' The account combo can only be used with two valid dates. Focus goes back to the first
    ''' invalid date box.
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
    ''' Enter applies the same routing as a committed selection, but to the account already stored
    ''' in C_conto_2.
    ''' </summary>
    Private Sub DCBitem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)


        If KeyAscii = 13 Then

            On Error Resume Next

            C_IdGruppo_2 = Conto_Collegato(C_conto_2)
            If Not IsNt(C_conto_2) Then
                Variabile_passaggio = C_conto_2
                Variabile_passaggio1 = C_IdGruppo_2

                If Not F_UsaBadge(C_conto_2) And Not IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) Then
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

    Private Sub DCBItem_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCBItem.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        ' Delete without Shift clears the account. The group and the contact are left as they are.
        If KeyCode = System.Windows.Forms.Keys.Delete And (Shift And 1) = 0 Then
            On Error Resume Next
            C_conto_2 = 0
            DCBItem.Text = ""
        End If
    End Sub


    ''' <summary>
    ''' When focus leaves the account combo, the badge text is refreshed for badge accounts. A
    ''' contact the account does not need is cleared, and focus goes to Command1. With no account,
    ''' focus returns to the contact combo.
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

            If Not F_UsaBadge(C_conto_2) And Not IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) Then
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

        ' Enter (13) or Tab (9) moves on to the branch only when a project is set. Otherwise focus
        ' stays on the project combo.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If Not IsNt(C_progetto_2) Then

                ComboSede.Focus()
                Exit Sub


            End If
        End If
    End Sub


    ''' <summary>
    ''' Stores the competence branch and, when no administrative branch is set, defaults it to
    ''' Id_SedeGlobale. Focus then goes to the administrative branch if UsaSedeAmm is on, or to the
    ''' date.
    ''' </summary>
    Private Sub ComboSede_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboSede.SelectionChangeCommitted


        If ComboSede.SelectedValue Is Nothing Then Exit Sub
        C_SedeCompetenza = ComboSede.SelectedValue
        ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)

        If IsNt(Id_SedeAmm) Then
            Id_SedeAmm = Id_SedeGlobale
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)
        End If


        If UsaSedeAmm() Then
            ComboSedeAmm.Focus()

        Else


            Data.Focus()
        End If

    End Sub

    Private Sub ComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSede.Enter
        ' Only projects above 10000001 carry their own branch. For project 10000002, Sede_progetto
        ' supplies the branch and focus skips past this combo. For 10000001 or below, the user
        ' picks the branch here.
        If C_progetto_2 > 10000001 Then
            C_SedeCompetenza = Sede_progetto(C_progetto_2)
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)

            If IsNt(Id_SedeAmm) Then
                Id_SedeAmm = Id_SedeGlobale
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)
            End If

            If UsaSedeAmm() Then
                ComboSedeAmm.Focus()

            Else

                Data.Focus()
            End If

        Else
            With ComboSede

                .Select(0, Len(ComboSede.Text))

            End With
        End If

    End Sub

    Private Sub ComboSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSede.KeyPress

        ' Enter or Tab fills a missing administrative branch with the global one. Focus moves on
        ' only when a competence branch is set.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then

            If IsNt(Id_SedeAmm) Then
                Id_SedeAmm = Id_SedeGlobale

                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)

            End If

            If Not IsNt(C_SedeCompetenza) Then

                ' Refreshes the administrative branch text from Id_SedeAmm, even when it was set
                ' earlier.
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)

                If UsaSedeAmm() Then
                    ComboSedeAmm.Focus()

                Else


                    Data.Focus()
                End If

            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores the project and, for ids above 10000001, the branch derived from it. The account list
    ''' is then rebuilt, because its query depends on C_progetto_2.
    ''' </summary>
    Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcProgetto.SelectionChangeCommitted


        If DcProgetto.SelectedValue Is Nothing Then Exit Sub

        Me.Cursor = Cursors.Default

        C_progetto_2 = DcProgetto.SelectedValue
        DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)

        If Not IsNt(C_progetto_2) And C_progetto_2 > 10000001 Then
            C_SedeCompetenza = Sede_progetto(C_progetto_2)
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
            If Not IsNt(C_SedeCompetenza) Then
                If IsNt(Id_SedeAmm) Then
                    Id_SedeAmm = Id_SedeGlobale
                    ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)

                End If
            End If
        End If

        CaricaDcBitem()
        ComboSede.Focus()

    End Sub

    ''' <summary>
    ''' Stores the administrative branch and moves on to the date only when a value was chosen.
    ''' </summary>
    Private Sub ComboSedeAmm_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted


        If ComboSedeAmm.SelectedValue Is Nothing Then Exit Sub
        Id_SedeAmm = ComboSedeAmm.SelectedValue

        ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)
        If Not IsNt(Id_SedeAmm) Then

            Data.Focus()
        End If

    End Sub

    Private Sub ComboSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm.Enter

        ' Without a project, the administrative branch is skipped and focus goes to the account
        ' combo.
        If IsNt(C_progetto_2) Then

            DCBItem.Focus()
            Exit Sub

        End If


        If IsNt(Id_SedeAmm) Then
            Id_SedeAmm = Id_SedeGlobale

            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)

        End If


        With ComboSedeAmm

            .Select(0, Len(.Text))

        End With

    End Sub

    Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress

        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then

            If Not IsNt(Id_SedeAmm) Then
                Data.Focus()

            End If

        End If


    End Sub

    ''' <summary>
    ''' Validates the posting before handing it on. The checks run in this order: account, group,
    ''' contact when IdContoLeggi requires one, badge when the account uses one, both dates,
    ''' project, and ControllaDate for the project and global branch. Each failure focuses the
    ''' control to correct and exits. On success, the project id goes into passaggio,
    ''' S_Partitadoppia_A is loaded and filled from this form's texts, and this form hides, keeping
    ''' its state for Back_Form.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

        Me.Cursor = Cursors.Default
        ' Errors from here on are skipped, so a lookup or form error does not stop the hand-over
        ' halfway through.
        On Error Resume Next


        If IsNt(C_conto_2) Then


            DCBItem.Focus()
            Exit Sub


        End If

        If IsNt(C_IdGruppo_2) Then


            DCBItem.Focus()
            Exit Sub


        End If

        If Not IsNt(C_conto_2) And Not IsNt(C_IdGruppo_2) Then
            Variabile_passaggio = C_conto_2
            Variabile_passaggio1 = C_IdGruppo_2

            ' IdContoLeggi returning True means the account needs a contact, so an empty
            ' C_fornitore_2 sends focus to the contact combo.
            If IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) Then


                If IsNt(C_fornitore_2) Then


                    DataCombo3.Focus()
                    Exit Sub

                End If
            End If
        End If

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

        ' The check uses the posting date, the report date, the project and Id_SedeGlobale. A
        ' failure shows S_WrongDate and puts focus back on the posting date.
        If Not ControllaDate(Data.Text, Data_report.Text, C_progetto_2, Id_SedeGlobale) Then

            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Data.Focus()
            Exit Sub

        End If
        passaggio.Text = C_progetto_2
        LoadForm("S_Partitadoppia_A", True)


        S_Partitadoppia_A.DcProgetto.Text = DcProgetto.Text
        S_Partitadoppia_A.ComboSede.Text = ComboSede.Text
        S_Partitadoppia_A.Data.Text = Data.Text
        S_Partitadoppia_A.Data_report.Text = Data_report.Text
        ' The invoice date on the next form is set from the report date, not from the posting
        ' date.
        S_Partitadoppia_A.DataFattura.Text = Data_report.Text
        S_Partitadoppia_A.Conto_Addebitato.Text = DCBItem.Text

        ' The administrative branch is looked up again from Id_SedeAmm instead of copying the
        ' combo text.
        S_Partitadoppia_A.ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)
        Me.Hide()
        Me.Cursor = Cursors.Default

    End Sub


    Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click

        Close()

    End Sub

    ''' <summary>
    ''' The posting date requires a project first. An empty box gets today's date and its text is
    ''' selected for overwriting.
    ''' </summary>
    Private Sub Data_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data.Enter

        If IsNt(C_progetto_2) Then

            DcProgetto.Focus()
            Exit Sub

        End If
        If IsNt(Data.Text) Then Data.Text = Today
        With Data

            .Select(0, Len(.Text))

        End With

    End Sub

    Private Sub Data_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' On Enter, Formatta_data rewrites the text. An invalid result keeps focus here with the
        ' text selected. A valid date is then checked with ControllaDate, using the same date as
        ' both arguments, before focus moves to the report date.
        If KeyAscii = 13 Then


            If Not IsNt(Data.Text) Then
                Val_Data = Data.Text
                Formatta_data(Val_Data, valida)

                If Not valida Then
                    With Data

                        .Select(0, Len(.Text))

                    End With
                    Data.Focus()
                Else
                    Data.Text = Val_Data
                End If
            Else
                Data.Focus()
            End If


            If Not IsDate(Data.Text) Then
                Data.Focus()
                Exit Sub
            End If


            If Not ControllaDate(Data.Text, Data.Text, C_progetto_2, Id_SedeGlobale) Then

                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                Data.Focus()
                Exit Sub

            End If

            Data_report.Focus()

        End If


        ' KeyAscii is never changed in this handler, so the key is passed through and Handled is
        ' set only for a character with code 0.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True

        End If
    End Sub

    Private Sub Data_report_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Data_report.Enter
        On Error Resume Next

        With Data_report

            .Select(0, Len(.Text))

        End With


        If Not IsDate(Data.Text) Then


            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            Data.Focus()

        End If


        ' Load sets both boxes to Today, so on the first visit the report date takes whatever
        ' posting date the user has just typed.
        If Not IsDate(Data_report.Text) Or Data_report.Text = Today Then
            Data_report.Text = Data.Text

        End If
        ' The posting date replaces the report date only when the test above finds it invalid
        ' or still set to today.

        With Data_report

            .Select(0, Len(.Text))

        End With


    End Sub

    Private Sub Data_report_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Data_report.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        ' Enter or Tab formats the report date. A valid date is checked together with the posting
        ' date against the project before focus moves to the account combo.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            Val_Data = Data_report.Text
            Formatta_data(Val_Data, valida)
            If Not valida Then
                With Data_report

                    .Select(0, Len(.Text))

                End With
                Data_report.Focus()
            Else
                Data_report.Text = Val_Data

                If Not IsNt(C_progetto_2) Then
                    ' A failure sends focus back to the posting date, not the report date, because
                    ' either date may be the one out of range.
                    If Not ControllaDate(Data.Text, Data_report.Text, C_progetto_2, Id_SedeGlobale) Then

                        MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                        Data.Focus()
                        Exit Sub

                    End If

                End If
                DCBItem.Focus()
            End If
        End If

        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True

        End If
    End Sub
    ''' <summary>
    ''' F8 lists the open projects whose short title contains the typed text. F9 lists every
    ''' project, closed ones included. Either way the current project's title is restored and
    ''' selected afterwards.
    ''' </summary>
    Private Sub DcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If (KeyCode = System.Windows.Forms.Keys.F8 And (Shift And 1) = 0) Then

            sql = "Select id,titolobreve from progetti"
            ' The query has no "where" at this point, so InStr returns 0. The Else branch adds "
            ' where " and jumps to Salta, which skips the " and ".
            If InStr(1, sql, "where") Then
            Else
                sql = sql + vbCrLf & " where "
                GoTo Salta
            End If
            sql = sql + vbCrLf & " and "
Salta:
            sql = sql + vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DcProgetto.Text) & "%' "
            ' Treats a null chiuso like 0, so projects without the flag still count as open.
            sql = sql + vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"

            CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            On Error Resume Next
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_2)


            With DcProgetto

                .Select(0, Len(.Text))

            End With

        End If


        If (KeyCode = System.Windows.Forms.Keys.F9 And (Shift And 1) = 0) Then
            sql = "Select id,titolobreve from progetti"
            sql = sql + vbCrLf & "    order by titolobreve"
            CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            On Error Resume Next
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_2)

            With DcProgetto

                .Select(0, Len(.Text))

            End With
        End If
    End Sub

    ''' <summary>
    ''' Leaving the project combo derives the branch for ids above 10000001 and always rebuilds the
    ''' account list.
    ''' </summary>
    Private Sub DcProgetto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Leave

        If Not IsNt(C_progetto_2) And C_progetto_2 > 10000001 Then
            C_SedeCompetenza = Sede_progetto(C_progetto_2)
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
        End If

        CaricaDcBitem()

    End Sub


    Private Sub S_Partita_doppia_Dare_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated


        ' Ripeti is set only by F3 in the contact combo. It is cleared here so that the contact
        ' Leave handler syncs normally again, and the full contact list is reloaded once.
        If Ripeti Then

            Ripeti = False
            CaricaCB(DataCombo3, "SELECT  IdContatto, NomeSocietà + ' ' + Badge as NomeSocieta From contatti ORDER BY NomeSocietà + ' ' + Badge", "NomeSocieta", "IdContatto")

        End If


    End Sub


    Private Sub S_Partita_doppia_Dare_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load


        ' Runs first, before the Id_SedeGlobale value that the branch defaults below read.
        IdSedeGlobal()


        ' The account list is built before the project list, using whatever C_progetto_2 holds
        ' when the form opens.
        CaricaDcBitem()

        ' The administrative branch combo and its label are shown or hidden together, following
        ' UsaSedeAmm.
        If UsaSedeAmm() Then
            ComboSedeAmm.Visible = True
            Label24.Visible = True

        Else
            ComboSedeAmm.Visible = False
            Label24.Visible = False

        End If
        CaricaCB(DcProgetto, "SELECT ID, titolobreve,Description, Type, Number From progetti  where chiuso=0 or chiuso is null  ORDER BY Titolobreve", "TitoloBreve", "id")
        On Error Resume Next
        CaricaCB(ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")
        CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")
        ComboSede.Text = "Seleziona"
        ' A competence branch that is already set is kept and shown, and the administrative branch
        ' gets its global default.
        If Not IsNt(C_SedeCompetenza) Then
            If IsNt(Id_SedeAmm) Then
                Id_SedeAmm = Id_SedeGlobale
                ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", Id_SedeAmm)
            End If
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
        End If
        Data.Text = Today
        Data_report.Text = Today
        DcProgetto.Text = "Seleziona"
        DCBItem.Text = "Seleziona"
        DataCombo3.Text = "Seleziona"
        ' Resets account, group and contact after the combos are loaded. The project and the
        ' branches are kept.
        Prepara_inserimento()
        On Error Resume Next
        ComboLingua.Visible = False
        ' Translation reads Id_LinguaClient, so the hidden language combo only mirrors it here.
        ComboLingua.Text = Id_LinguaClient
        TraduciFormS_partita_doppia_Dare()
        On Error Resume Next
        sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as NomeSocieta  From contatti"

        sql = sql + vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
        CaricaCB(DataCombo3, sql, "NomeSocieta", "IdContatto")


        On Error Resume Next

    End Sub
    ''' <summary>
    ''' Clears the competence branch so that the next opening does not inherit it, then returns
    ''' through Back_Form.
    ''' </summary>
    Private Sub S_Partita_doppia_Dare_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        On Error Resume Next

        C_SedeCompetenza = 0
        Back_Form()

    End Sub

    ''' <summary>
    ''' The three option buttons are kept exclusive by hand. Unchecking the others raises their
    ''' handlers with Checked False, which do nothing, so the account list is rebuilt only once.
    ''' </summary>
    Private Sub Option10_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option10.CheckedChanged
        If eventSender.Checked Then
            Option11.Checked = False
            Option12.Checked = False
            CaricaDcBitem()
        End If
    End Sub

    Private Sub Option11_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option11.CheckedChanged
        If eventSender.Checked Then
            Option10.Checked = False
            Option12.Checked = False
            CaricaDcBitem()
        End If
    End Sub

    Private Sub Option12_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option12.CheckedChanged
        If eventSender.Checked Then
            Option10.Checked = False
            Option11.Checked = False
            CaricaDcBitem()
        End If
    End Sub
    ''' <summary>
    ''' Clears the account, group and contact ids and puts the placeholder text back. The project,
    ''' branches and dates are not touched.
    ''' </summary>
    Private Sub Prepara_inserimento()

        C_conto_2 = 0
        C_IdGruppo_2 = 0
        C_fornitore_2 = 0
        DCBItem.Text = "Seleziona"
        DataCombo3.Text = "Seleziona"

    End Sub

    Private Sub ComboLingua_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.SelectedIndexChanged
        ' Any non-empty text hides the combo and re-applies the labels.
        If Not ComboLingua.Text = "" Then
            ComboLingua.Visible = False
            TraduciFormS_partita_doppia_Dare()
        End If
    End Sub
    Private Sub ComboLingua_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.Enter
        On Error Resume Next

        With ComboLingua


            ' Only EN, ES and IT are offered, while the translation routine also handles PO and
            ' FR.
            .Items.Clear()
            .Items.Add("EN")
            .Items.Add("ES")
            .Items.Add("IT")

        End With
        ComboLingua.Text = F_Lingua()
        With ComboLingua

            .Select(0, Len(.Text))

        End With

    End Sub
    Private Sub ComboLingua_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboLingua.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            If Not ComboLingua.Text = "" Then
                ComboLingua.Visible = False
                TraduciFormS_partita_doppia_Dare()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True

        End If
    End Sub
    ''' <summary>
    ''' Sets every caption from Id_LinguaClient, not from ComboLingua's text. EN, ES, PO and FR have
    ''' their own texts, and any other value, including an empty one, gets the Italian captions.
    ''' </summary>
    Private Sub TraduciFormS_partita_doppia_Dare()
        On Error Resume Next

        Select Case Id_LinguaClient

            Case "EN"

                Command1.Text = "Enter C/Accounts"
                Frame3.Text = "Account to be credited"
                Label1.Text = "Only B.Items Project A---->Z"
                Label10.Text = "Project"
                Label2.Text = "Deb/Creditor"
                Label21.Text = "Bookkeeping - Simple to Simple"
                Label22.Text = "Branch"
                Label24.Text = "Field"
                Label25.Text = "View: Digit B.Items"
                Label26.Text = "Clear filters"
                Label7.Text = "Date"
                Label8.Text = "Report Date"
                Label9.Text = "Last Rcd. Number"


            Case "ES"

                Command1.Text = "Ingrese C/Cuentas"
                Frame3.Text = "Cuenta C/partida"
                Label1.Text = "Sólo B. Elementos Proyecto A---->Z"
                Label10.Text = "Proyecto"
                Label2.Text = "Deu/Acreedore"
                Label21.Text = "Contabilidad - Simple a simple"
                Label22.Text = "Rama Principal"
                Label24.Text = "Rama Adm."
                Label25.Text = "Ver: Dígito B.Artículos"
                Label26.Text = "Limpiar Filtros"
                Label7.Text = "Fecha"
                Label8.Text = "Informe Fecha"
                Label9.Text = "Último Número de inscripción. Inserted"

            Case "PO"

                Command1.Text = "Digite C/partita"
                Frame3.Text = "Conta a ser creditada"
                Label1.Text = "Somente B.Items Projeto A---->Z"
                Label10.Text = "Projeto"
                Label2.Text = "Cre/Devedores"
                Label21.Text = "Contabilidadde - Simples a simples"
                Label22.Text = "Filial Comp."
                Label24.Text = "Filial debitado"
                Label25.Text = "Visualizar: Dígito B.Itens"
                Label26.Text = "Limpar filtros"
                Label7.Text = "Data"
                Label8.Text = "Data relatório"
                Label9.Text = "Último Número Reg. Inserida"


            Case "FR"

                Command1.Text = "Entrez C/Comptes"
                Frame3.Text = "Compte à créditer"
                Label1.Text = "Uniquement le projet B.Items A---->Z"
                Label10.Text = "Projet"
                Label2.Text = "Déb/Créancier"
                Label21.Text = "Comptabilisation - simples à simples"
                Label22.Text = "Branche Compétence"
                Label24.Text = "Branche Adm"
                ' Non-breaking spaces around the colon keep "Vue :" on one line.
                Label25.Text = "Vue" & ChrW(160) & ":" & ChrW(160) & "Chiffre B.Items"
                Label26.Text = "Effacer les filtres"
                Label7.Text = "Date"
                Label8.Text = "Date du rapport"
                Label9.Text = "Dernière Nombre Reg. Inséré"
            Case Else


                Command1.Text = "Inserisci C/Partite"
                Frame3.Text = "Conto da accreditare"
                Label1.Text = "Solo B.Items Progetto A---->Z"
                Label10.Text = "Progetto"
                Label2.Text = "Fornitore"
                Label21.Text = "Contabilita - Semplice a semplice"
                Label22.Text = "Sede Competenza"
                Label24.Text = "Sede Secondaria"
                Label25.Text = "Visualizza: Digit B.Items"
                Label26.Text = "Rimuovi filtri"
                Label7.Text = "Data"
                Label8.Text = "Data report"
                Label9.Text = "Ultimo Numero Reg. inserito"


        End Select

    End Sub


End Class
