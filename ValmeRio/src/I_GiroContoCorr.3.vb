' Handles the credit-side contact and account pickers, the option groups that reload account
' lists, the amount fields and the debit-side project choice of a transfer entry form. The credit
' account C_ContoCredito and contact C_ContattoCredito are state that several handlers both read
' and write. Picking a contact normally derives the account from the contact's registry type.
' Accounts for which F_UsaBadge is true instead keep the account and store the contact's badge in
' N_BadgeCredito. Focus follows a fixed sequence: contact combo, then credit account, then
' DcCTransitorio; and V_Valuta, then V_Euro, then DcProgetto1. Lookups open rrcd21 on connection
' cn and then call Close_rrcd.
Partial Class I_GiroContoCorr
    Inherits System.Windows.Forms.Form

#Region "Codice generato da Progettazione Windows Form "
#End Region

    ''' <summary>
    ''' Runs when a contact is committed in DataCombo4; the chosen contact id becomes
    ''' C_ContattoCredito before any branch decides how the credit account is set.
    ''' </summary>
    Private Sub DataCombo4_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataCombo4.SelectionChangeCommitted

        If DataCombo4.SelectedValue Is Nothing Then


        Else
            ' From here any runtime error is skipped and execution continues with the next
            ' statement, so a failed conversion or query leaves earlier values in place.
            On Error Resume Next
            C_ContattoCredito = DataCombo4.SelectedValue
            DataCombo4.Text = DataCombo4.GetItemText(DataCombo4.SelectedItem)


            ' Badge accounts keep their account: the badge number of the chosen contact goes into
            ' N_BadgeCredito, the account text is refreshed, and Exit Sub skips the account lookup
            ' below so C_ContoCredito is not replaced.
            If Not IsNt(C_ContoCredito) Then
                If F_UsaBadge(C_ContoCredito) = True Then
                    N_Badge = ""
                    If Not IsNt(C_ContattoCredito) Then
                        Id_Badge = C_ContattoCredito
                        N_BadgeCredito = F_Badge(Id_Badge)
                    End If
                    DcCredito.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoCredito)
                    DcCTransitorio.Focus()
                    On Error Resume Next
                    Exit Sub
                End If
            End If

            If Not IsNt(C_ContattoCredito) Then
                ' Joins the contact to its tipoanagrafica row, whose idconto becomes the credit
                ' account; the id is concatenated into the SQL text, e.g. contact 57 gives "where
                ' idcontatto = 57".
                TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica, tipoanagrafica.TipoAnagrafe,  tipoanagrafica.IDConto,  tipoanagrafica.idconto1,  contatti.IdContatto  FROM contatti INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica  where idcontatto = " & C_ContattoCredito
                rrcd21.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                ' EOF means the contact has no matching type row, so the account is left as it was
                ' and focus does not move.
                If rrcd21.EOF = False Then
                    C_ContoCredito = rrcd21("idconto").Value
                    Close_rrcd()
                    If Not IsNt(C_ContoCredito) Then
                        DcCredito.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoCredito)
                    End If
                    DcCTransitorio.Focus()
                Else
                    Close_rrcd()
                End If

            ElseIf Not IsNt(C_ContattoCredito) And IsNt(C_ContoCredito) Then
                TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica, tipoanagrafica.TipoAnagrafe,  tipoanagrafica.IDConto,  tipoanagrafica.idconto1,  contatti.IdContatto  FROM contatti INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica  where idcontatto = " & C_ContattoCredito
                rrcd21.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rrcd21.EOF = False Then
                    C_ContoCredito = rrcd21("idconto").Value
                    Close_rrcd()
                    If Not IsNt(C_ContoCredito) Then
                        DcCredito.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoCredito)
                    End If
                    DcCTransitorio.Focus()
                End If
            Else
                ' Reached when no contact is set; for non-badge accounts the account, combo text
                ' and badge number are all cleared together.
                Close_rrcd()
                On Error Resume Next
                If F_UsaBadge(C_ContoCredito) = False Then
                    C_ContoCredito = 0
                    DataCombo4.Text = ""
                    N_BadgeCredito = ""
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Fills DataCombo4 each time it gains focus, then shows the current contact or badge and
    ''' selects the whole text so typing replaces it.
    ''' </summary>
    Private Sub DataCombo4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo4.Enter

        If Not IsNt(C_ContoCredito) Then


            If F_UsaBadge(C_ContoCredito) = True Then
                ' Badge accounts list every contact, ordered by name plus badge; the list value is
                ' idcontatto and the shown text is that same concatenation.
                sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà From contatti"
                sql = sql + vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge"
                On Error Resume Next
                CaricaCB(DataCombo4, sql, "nomesocietà", "idcontatto")
                If Not IsNt(C_ContattoCredito) Then
                    DataCombo4.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_ContattoCredito)
                End If

                ' Assigned after the contact text, so when a badge number is known it wins;
                ' CaricaLikeValore matches it against the badge column.
                If Not IsNt(N_BadgeCredito) Then
                    DataCombo4.Text = CaricaLikeValore("contatti", "NomeSocietà + ' ' + Badge", "badge", N_BadgeCredito)
                End If
                DataCombo4.Select(0, Len(DataCombo4.Text))
                Exit Sub

            End If
            sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà From contatti"
            ' F_IdTipo's result is pasted right after "From contatti" and before ORDER BY, so it
            ' must be empty or a complete filter clause that limits contacts to those fitting this
            ' account.
            sql = sql & F_IdTipo(C_ContoCredito)
            sql = sql + vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge"
            On Error Resume Next
            CaricaCB(DataCombo4, sql, "nomesocietà", "idcontatto")
            ' After the list loads, Variabile_passaggio holds the account and Variabile_passaggio1
            ' the account Conto_Collegato links to it.
            Variabile_passaggio = C_ContoCredito
            Variabile_passaggio1 = Conto_Collegato(C_ContoCredito)
        Else
            ' With no credit account yet, every contact is offered.
            sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà From contatti"
            sql = sql + vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge"
            On Error Resume Next
            CaricaCB(DataCombo4, sql, "nomesocietà", "idcontatto")
        End If
        If Not IsNt(C_ContattoCredito) Then
            DataCombo4.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_ContattoCredito)
        End If

        If Not IsNt(N_BadgeCredito) Then
            DataCombo4.Text = CaricaLikeValore("contatti", "NomeSocietà + ' ' + Badge", "badge", N_BadgeCredito)
        End If
        With DataCombo4
            .Select(0, Len(.Text))
        End With

    End Sub

    ''' <summary>
    ''' Enter in DataCombo4 confirms a typed contact with the same rules as a committed selection;
    ''' unlike that handler, badge accounts reset the contact to 0 after reading its badge, and
    ''' unresolved contacts keep focus here.
    ''' </summary>
    Private Sub DataCombo4_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo4.KeyPress

        ' Keys.Return has value 13, the code Asc returns for the Enter character.
        If Asc(e.KeyChar) = Keys.Return Then
            On Error Resume Next
            If Not IsNt(C_ContoCredito) Then
                If F_UsaBadge(C_ContoCredito) = True Then
                    If Not IsNt(C_ContattoCredito) Then
                        Id_Badge = C_ContattoCredito
                        N_BadgeCredito = F_Badge(Id_Badge)
                    End If
                    ' On badge accounts only the badge number identifies the counterpart, so the
                    ' contact id is dropped once the badge is read.
                    C_ContattoCredito = 0
                    DcCredito.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoCredito)
                    DcCTransitorio.Focus()
                    Exit Sub
                End If
            End If

            ' The F_UsaBadge test keeps badge accounts out of the account lookup that would
            ' replace C_ContoCredito.
            If Not IsNt(C_ContattoCredito) And F_UsaBadge(C_ContoCredito) = False Then
                TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica, tipoanagrafica.TipoAnagrafe,  tipoanagrafica.IDConto,  tipoanagrafica.idconto1,  contatti.IdContatto  FROM contatti INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica  where idcontatto = " & C_ContattoCredito
                rrcd21.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rrcd21.EOF = False Then
                    C_ContoCredito = rrcd21("idconto").Value
                    Close_rrcd()
                    If Not IsNt(C_ContoCredito) Then
                        DcCredito.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoCredito)
                    End If
                    Close_rrcd()
                    DcCTransitorio.Focus()
                Else
                    ' The contact has no type row: it is discarded and focus stays on the combo so
                    ' the user can pick again.
                    Close_rrcd()
                    C_ContattoCredito = 0
                    DataCombo4.Focus()

                End If
            ElseIf Not IsNt(C_ContattoCredito) And IsNt(C_ContoCredito) Then
                TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica, tipoanagrafica.TipoAnagrafe,  tipoanagrafica.IDConto,  tipoanagrafica.idconto1,  contatti.IdContatto  FROM contatti INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica  where idcontatto = " & C_ContattoCredito
                rrcd21.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rrcd21.EOF = False Then
                    C_ContoCredito = rrcd21("idconto").Value
                    Close_rrcd()
                    If Not IsNt(C_ContoCredito) Then
                        DcCredito.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoCredito)
                    End If
                    DcCTransitorio.Focus()
                Else
                    Close_rrcd()
                End If
            Else
                ' No usable contact: the combo is emptied and refocused.
                Close_rrcd()
                C_ContattoCredito = 0
                DataCombo4.Text = ""
                DataCombo4.Focus()
                If F_UsaBadge(C_ContoCredito) = True Then
                    If Not IsNt(C_ContattoCredito) Then
                        Id_Badge = C_ContattoCredito
                        N_BadgeCredito = F_Badge(Id_Badge)
                    End If
                    C_ContattoCredito = 0
                    DataCombo4.Text = ""
                    DataCombo4.Focus()
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' Committing a credit account stores its id, shows its display text and moves straight to
    ''' DcCTransitorio.
    ''' </summary>
    Private Sub DcCredito_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcCredito.SelectionChangeCommitted
        If DcCredito.SelectedValue Is Nothing Then
            Exit Sub
        Else
            C_ContoCredito = DcCredito.SelectedValue
            DcCredito.Text = DcCredito.GetItemText(DcCredito.SelectedItem)

            DcCTransitorio.Focus()
        End If

    End Sub

    ''' <summary>
    ''' Enter or Tab (code 9) advances only once an account is set; otherwise focus stays here.
    ''' </summary>
    Private Sub DcCredito_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcCredito.KeyPress

        If Asc(e.KeyChar) = Keys.Return Or Asc(e.KeyChar) = 9 Then
            If Not IsNt(C_ContoCredito) Then
                DcCTransitorio.Focus()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Chooses the next field when the account combo loses focus: with no account it goes back to
    ''' the contact combo, and badge accounts enable and focus the contact combo.
    ''' </summary>
    Private Sub DcCredito_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcCredito.Leave
        If IsNt(C_ContoCredito) Then
            DataCombo4.Focus()
            Exit Sub
        End If

        If Not IsNt(C_ContoCredito) Then
            If F_UsaBadge(C_ContoCredito) = True Then
                DataCombo4.Enabled = True
                DataCombo4.Focus()
                Exit Sub
            Else
                ' For other accounts IdContoLeggi is given the account and its linked account;
                ' when it returns False no contact is needed, so the contact is cleared and entry
                ' jumps to DcCTransitorio.
                If IdContoLeggi(C_ContoCredito, Conto_Collegato(C_ContoCredito)) = False Then
                    C_ContattoCredito = 0
                    DcCTransitorio.Enabled = True
                    DcCTransitorio.Focus()
                    Exit Sub
                End If
                DataCombo4.Enabled = True
                DataCombo4.Focus()
            End If
        End If
        If Not IsNt(C_ContoCredito) Then
            If F_UsaBadge(C_ContoCredito) = True Then
                DataCombo4.Focus()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Option10 to Option12 form one exclusive group: checking one unchecks the other two and
    ''' reloads the credit accounts. The unchecked buttons fire this event too, but their Checked is
    ''' False, so only one reload happens.
    ''' </summary>
    Private Sub Option10_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option10.CheckedChanged
        If eventSender.Checked Then

            Option11.Checked = False
            Option12.Checked = False
            Carica_ContiCredito()
        End If
    End Sub

    Private Sub Option11_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option11.CheckedChanged
        If eventSender.Checked Then

            Option10.Checked = False
            Option12.Checked = False
            Carica_ContiCredito()
        End If
    End Sub

    Private Sub Option12_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option12.CheckedChanged
        If eventSender.Checked Then

            Option10.Checked = False
            Option11.Checked = False
            Carica_ContiCredito()
        End If
    End Sub

    ''' <summary>
    ''' Option13 to Option15 form the same kind of exclusive group for the debit account list,
    ''' reloaded through Carica_ContiDebito.
    ''' </summary>
    Private Sub Option13_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option13.CheckedChanged
        If eventSender.Checked Then

            Option14.Checked = False
            Option15.Checked = False
            Carica_ContiDebito()
        End If
    End Sub

    Private Sub Option14_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option14.CheckedChanged
        If eventSender.Checked Then

            Option13.Checked = False
            Option15.Checked = False
            Carica_ContiDebito()
        End If
    End Sub
    Private Sub Option15_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option15.CheckedChanged
        If eventSender.Checked Then

            Option13.Checked = False
            Option14.Checked = False
            Carica_ContiDebito()
        End If
    End Sub

    ''' <summary>
    ''' Unless Check3 is checked (CheckState 1), entering V_Euro recomputes it from the foreign
    ''' amount with Cambio, using currency, amount and the date in Iddate; a non-numeric amount
    ''' leaves V_Euro unchanged.
    ''' </summary>
    Private Sub V_Euro_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles V_Euro.Enter
        If Check3.CheckState <> 1 Then
            If Not IsNt(V_Valuta) AndAlso IsNumeric(V_Valuta.Text) Then
                V_Euro.Text = Cambio((DC_Valuta.Text), (V_Valuta.Text), Iddate.Text)
            End If
        End If

        With V_Euro
            .Select(0, Len(.Text))
        End With


    End Sub

    ''' <summary>
    ''' Enter (13) or Tab (9) tidies a numeric amount: ControllaVirgola is run on a copy, then
    ''' FormatNumber gives exactly two decimals, e.g. 3 is shown as 3 with two zero decimals in the
    ''' current culture's format; text that is not numeric is left as typed.
    ''' </summary>
    Private Sub V_Euro_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles V_Euro.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then

            Dim Appoggio1 As String
            If IsNumeric(V_Euro.Text) Then
                Appoggio1 = V_Euro.Text
                Call ControllaVirgola(Appoggio1)
                V_Euro.Text = FormatNumber(Appoggio1, 2)
            End If
            DcProgetto1.Focus()
        End If
        ' The key is written back from KeyAscii, and only a KeyAscii of 0 marks it handled and
        ' suppresses it.
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If

    End Sub

    Private Sub V_Valuta_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles V_Valuta.Enter
        With V_Valuta
            .Select(0, Len(.Text))
        End With

    End Sub


    ''' <summary>
    ''' Same formatting as V_Euro, but focus then moves to V_Euro, whose Enter handler converts the
    ''' amount.
    ''' </summary>
    Private Sub V_Valuta_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles V_Valuta.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then

            Dim Appoggio1 As String
            If IsNumeric(V_Valuta.Text) Then
                Appoggio1 = V_Valuta.Text
                Call ControllaVirgola(Appoggio1)
                V_Valuta.Text = FormatNumber(Appoggio1, 2)
            End If
            V_Euro.Focus()

        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Committing a project stores its id and reloads the debit accounts, then sets the competence
    ''' seat C_SedeCompetenzaDebito and the administrative seat C_SedeAmmDebito and shows both by
    ''' city name.
    ''' </summary>
    Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcProgetto.SelectionChangeCommitted
        If DcProgetto.SelectedValue Is Nothing Then
            Exit Sub
        End If
        C_progetto_Debito = DcProgetto.SelectedValue
        DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)
        Carica_ContiDebito()

        ' Ids above 10000001 take their seat from Sede_progetto: 10000005 follows this branch,
        ' 10000001 itself does not.
        If Not IsNt(C_progetto_Debito) And C_progetto_Debito > 10000001 Then
            C_SedeCompetenzaDebito = Sede_progetto(C_progetto_Debito)
            ' An administrative seat that is still empty defaults to the project's competence
            ' seat.
            If IsNt(C_SedeAmmDebito) = True Then
                C_SedeAmmDebito = C_SedeCompetenzaDebito
            End If
            If Not IsNt(C_SedeCompetenzaDebito) Then
                If IsNt(C_SedeAmmDebito) = True And Not IsNt(C_SedeCompetenzaDebito) Then
                    C_SedeAmmDebito = C_SedeCompetenzaDebito
                End If
            End If

            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmDebito)
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenzaDebito)
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmDebito)

            ' A light yellow background marks a seat taken from the project; the other branch
            ' resets it to white.
            ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)

            ' UsaSedeAmm decides whether the administrative seat combo is shown and focused or
            ' entry moves on to the debit account.
            If UsaSedeAmm = True Then
                ComboSedeAmm.Visible = True
                ComboSedeAmm.Focus()
            Else
                DCDebito.Focus()

            End If
        Else
            ' Without a project seat the global seat Id_SedeGlobale fills an empty competence
            ' seat, which then fills an empty administrative seat, and the user continues in
            ' ComboSede.
            If IsNt(C_SedeCompetenzaDebito) Then
                C_SedeCompetenzaDebito = Id_SedeGlobale
            End If
            If Not IsNt(C_SedeCompetenzaDebito) Then
                If IsNt(C_SedeAmmDebito) = True And Not IsNt(C_SedeCompetenzaDebito) Then
                    C_SedeAmmDebito = C_SedeCompetenzaDebito
                    ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmDebito)
                End If
            End If
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenzaDebito)
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmmDebito)
            ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
            ComboSede.Focus()
        End If

    End Sub
End Class
