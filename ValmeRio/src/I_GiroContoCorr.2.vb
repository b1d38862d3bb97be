' Handles the debit side of the transfer form. Carica_ContiDebito fills the DCDebito account list
' for the project in C_progetto_Debito, and the DataCombo2 handlers let the user pick a debit
' contact. The handlers share the form fields sql, TblInput, rrcd21, C_ContoDebito,
' C_ContattoDebito and N_BadgeDebito, so each one reads what an earlier one stored. When
' F_UsaBadge holds for the debit account, choosing a contact only records a badge number.
' Otherwise the account is read from the contact's tipoanagrafica row and shown in DCDebito.
' DataCombo4_KeyUp gives the credit contact the same F8 search and Delete clearing.
Partial Friend Class I_GiroContoCorr
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds the account query from whichever option is checked. Option13 and the fallback branch
    ''' list project 10000001 plus the debit project when one is set. Option14 and Option15 list the
    ''' debit project alone, or 10000001 when none is set. Option14 puts ContoReport first in both
    ''' the label and the ordering, and the other branches put NomeConto first.
    ''' </summary>
    Private Sub Carica_ContiDebito()

        If Option13.Checked = True Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            ' The debit project widens the list rather than replacing 10000001. For example, with
            ' C_progetto_Debito set to 10000005 the filter becomes (idprogetto = 10000001) or
            ' (idprogetto = 10000005).
            If IsNt(C_progetto_Debito) = False Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " (idprogetto =  " & C_progetto_Debito & ") "
            End If
            sql = sql & vbCrLf & " )"

            ' LIKE '%.0' matches report codes that end in ".0", such as "12.0", and those accounts
            ' are left out; "12.01" is still listed.
            sql = sql & vbCrLf & " and not (contoreport like '%.0')"

            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
        ElseIf Option14.Checked = True Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("

            sql = sql & vbCrLf & " idprogetto =  "
            ' Unlike Option13, only one project is queried here: the debit project takes the place
            ' of 10000001 instead of being added to it.
            If IsNt(C_progetto_Debito) = True Then
                sql = sql & vbCrLf & " 10000001"
            Else
                sql = sql & C_progetto_Debito
            End If

            sql = sql & vbCrLf & " )"


            sql = sql & vbCrLf & " and not (contoreport like '%.0')"

            sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
        ElseIf Option15.Checked = True Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("

            sql = sql & vbCrLf & " idprogetto =  "
            If IsNt(C_progetto_Debito) = True Then
                sql = sql & vbCrLf & " 10000001"
            Else
                sql = sql & C_progetto_Debito
            End If

            sql = sql & vbCrLf & " )"

            sql = sql & vbCrLf & " and not (contoreport like '%.0')"

            sql = sql & vbCrLf & " and not (contoreport like '%.0')"

            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"

        Else

            sql = "SELECT  "
            sql = sql & vbCrLf & " Idconto, "
            sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
            sql = sql & vbCrLf & " From conti "
            sql = sql & vbCrLf & " where ("
            sql = sql & vbCrLf & " (idprogetto = 10000001) "
            If IsNt(C_progetto_Debito) = False Then
                sql = sql & vbCrLf & " or "
                sql = sql & vbCrLf & " (idprogetto =  " & C_progetto_Debito & ") "
            End If
            sql = sql & vbCrLf & " )"

            sql = sql & vbCrLf & " and not (contoreport like '%.0')"

            sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"

        End If

        ' The list is filled before the text is set, so the current account's label can match an
        ' item.
        CaricaValoriControlli.CaricaCB(DCDebito, sql, "NomeConto", "idconto")

        ' From here runtime errors are skipped, so a failed lookup leaves the combo as it was
        ' loaded.
        On Error Resume Next
        If IsNt(C_ContoDebito) = False Then
            ' The label expression follows the same order as the list, with ContoReport first only
            ' for Option14, so the text matches a listed item.
            DCDebito.Text = CaricaValoriControlli.CaricaValore("conti", If(Option14.Checked, "contoreport + ' ' + nomeconto", "nomeconto + ' ' + contoreport"), "idconto", C_ContoDebito)
        End If

    End Sub

    ''' <summary>
    ''' Delete with Shift up clears the debit contact and sends focus back to the account. F8 runs a
    ''' search on the typed text.
    ''' </summary>
    Private Sub DataCombo2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo2.KeyUp
        Dim KeyCode As Integer = eventArgs.KeyCode
        ' Shift is 0 only when the Shift key is up. Ctrl and Alt are not checked.
        Dim Shift As Integer = CInt(eventArgs.Shift)
        If KeyCode = System.Windows.Forms.Keys.Delete And Shift = 0 Then
            C_ContattoDebito = 0
            DataCombo2.Text = ""
            DCDebito.Focus()
        End If

        If KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then

            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " From contatti "
            sql = sql & vbCrLf & " where "
            ' The typed text, passed through Controlla_Likestringa, is matched anywhere in the
            ' company name, in the badge or in their joined label.
            sql = sql & vbCrLf & " nomesocietà like '%" & Controlla_Likestringa(DataCombo2.Text) & "%' "
            sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(DataCombo2.Text) & "%' "
            sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(DataCombo2.Text) & "%' "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"

            CaricaValoriControlli.CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")


            On Error Resume Next
            ' After the search the text is set to the label of C_ContattoDebito, so the contact
            ' already held is shown again.
            DataCombo2.Text = CaricaValoriControlli.CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_ContattoDebito)

        End If

    End Sub

    ''' <summary>
    ''' Commits the chosen contact as the debit counterpart. For a badge account only the badge
    ''' number is kept. Otherwise the debit account is derived from the contact.
    ''' </summary>
    Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted
        If DataCombo2.SelectedValue Is Nothing Then Exit Sub
        On Error Resume Next
        ' Errors are skipped from here on, so a value that CDbl cannot convert leaves
        ' C_ContattoDebito unchanged.
        C_ContattoDebito = CDbl(DataCombo2.SelectedValue)


        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)

        If IsNt(C_ContattoDebito) = False Then
            ' For a badge account the account stays as chosen. The contact's badge from F_Badge is
            ' stored in N_BadgeDebito and focus moves to Descrizione.
            If F_UsaBadge(C_ContoDebito) = True Then
                N_BadgeDebito = ""
                If IsNt(C_ContattoDebito) = False Then
                    Id_Badge = C_ContattoDebito
                    N_BadgeDebito = F_Badge(Id_Badge)
                End If
                Descrizione.Focus()
                On Error Resume Next
                Exit Sub
            End If
        End If
        If IsNt(C_ContattoDebito) = False Then
            ' The debit account is tipoanagrafica.IDConto of the contact's registry type, joined
            ' on IdTipoAnagrafica, not a field of the contact itself.
            TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica, tipoanagrafica.TipoAnagrafe,  tipoanagrafica.IDConto,  tipoanagrafica.idconto1,  contatti.IdContatto  FROM contatti INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica  where idcontatto = " & C_ContattoDebito
            rrcd21.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd21.EOF = False Then
                ' The value is read before the recordset is closed, because rrcd21 is shared with
                ' the other lookups of the form.
                C_ContoDebito = rrcd21.Fields("idconto").Value
                rrcd21.Close()
                If IsNt(C_ContoDebito) = False Then
                    DCDebito.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoDebito)
                End If
                Descrizione.Focus()
            Else
                rrcd21.Close()
            End If
        Else
            On Error Resume Next
            ' With no contact, the contact text and badge are cleared only for non-badge accounts.
            If F_UsaBadge(C_ContoDebito) = False Then
                C_ContattoDebito = 0
                DataCombo2.Text = ""
                N_BadgeDebito = ""
            End If
        End If

    End Sub

    ''' <summary>
    ''' Fills the contact list when the field is entered. Badge accounts list every contact, and
    ''' other accounts list contacts filtered by F_IdTipo.
    ''' </summary>
    Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter


        If IsNt(C_ContoDebito) = False Then
            If F_UsaBadge(C_ContoDebito) = True Then
                sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà From contatti"
                sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge"
                On Error Resume Next
                CaricaValoriControlli.CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")

                If IsNt(C_ContattoDebito) = False Then
                    DataCombo2.Text = CaricaValoriControlli.CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_ContattoDebito)
                End If

                ' A stored badge number is applied after the contact id, so its label overrides
                ' the contact name.
                If IsNt(N_BadgeDebito) = False Then
                    DataCombo2.Text = CaricaValoriControlli.CaricaLikeValore("contatti", "NomeSocietà + ' ' + Badge", "badge", N_BadgeDebito)
                End If

                DataCombo2.Select(0, Len(DataCombo2.Text))
                Exit Sub
            End If
        End If

        If IsNt(C_ContoDebito) = False Then
            sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà From contatti"
            ' The F_IdTipo clause is appended before ORDER BY, which must come last.
            sql = sql & F_IdTipo(C_ContoDebito)
            sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge"
            On Error Resume Next
            CaricaValoriControlli.CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")

            ' Variabile_passaggio and Variabile_passaggio1 receive the account and the linked
            ' account from Conto_Collegato, only on this filtered path.
            Variabile_passaggio = C_ContoDebito
            Variabile_passaggio1 = Conto_Collegato(C_ContoDebito)
        Else
            sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà From contatti"
            sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge"
            On Error Resume Next
            CaricaValoriControlli.CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")
        End If

        If IsNt(C_ContattoDebito) = False Then
            DataCombo2.Text = CaricaValoriControlli.CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_ContattoDebito)
        End If
        If IsNt(N_BadgeDebito) = False Then
            DataCombo2.Text = CaricaValoriControlli.CaricaLikeValore("contatti", "NomeSocietà + ' ' + Badge", "badge", N_BadgeDebito)

        End If

        ' Selects the whole text so that typing replaces the proposed contact.
        DataCombo2.Select(0, Len(DataCombo2.Text))
    End Sub

    Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Only Enter (13) confirms the contact, and every other key returns at once.
        If KeyAscii <> 13 Then
            Exit Sub
        End If
        On Error Resume Next
        If IsNt(C_ContoDebito) = False Then
            If F_UsaBadge(C_ContoDebito) = True Then
                If IsNt(C_ContattoDebito) = False Then
                    Id_Badge = C_ContattoDebito
                    N_BadgeDebito = F_Badge(Id_Badge)
                End If
                ' For badge accounts the holder is carried by N_BadgeDebito alone. The contact id
                ' is reset to 0, so the debit stays on the account itself.
                C_ContattoDebito = 0
                DCDebito.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoDebito)
                Descrizione.Focus()
                Exit Sub
            End If
        End If
        ' Non-badge accounts are looked up through the contact. When the contact has no registry
        ' type row, the contact is cleared and focus stays on the field.
        If IsNt(C_ContattoDebito) = False And F_UsaBadge(C_ContoDebito) = False Then
            TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica, tipoanagrafica.TipoAnagrafe,  tipoanagrafica.IDConto,  tipoanagrafica.idconto1,  contatti.IdContatto  FROM contatti INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica  where idcontatto = " & C_ContattoDebito
            rrcd21.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            If rrcd21.EOF = False Then
                C_ContoDebito = rrcd21.Fields("idconto").Value
                Close_rrcd()
                If IsNt(C_ContoDebito) = False Then
                    DCDebito.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoDebito)
                End If
                Close_rrcd()
                Descrizione.Focus()
            Else
                Close_rrcd()
                C_ContattoDebito = 0
                DataCombo2.Focus()
            End If
        Else
            ' Reached when the test above fails. The account is looked up only when a contact is
            ' set but no account is.
            If IsNt(C_ContattoDebito) = False And IsNt(C_ContoDebito) = True Then
                TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica, tipoanagrafica.TipoAnagrafe,  tipoanagrafica.IDConto,  tipoanagrafica.idconto1,  contatti.IdContatto  FROM contatti INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica  where idcontatto = " & C_ContattoDebito
                rrcd21.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
                If rrcd21.EOF = False Then
                    C_ContoDebito = rrcd21.Fields("idconto").Value
                    Close_rrcd()
                    If IsNt(C_ContoDebito) = False Then
                        DCDebito.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoDebito)
                    End If
                    Descrizione.Focus()
                Else
                    Close_rrcd()
                End If
            Else
                ' Here, for a badge account, any contact is turned into a stored badge number and
                ' cleared, and focus stays on the contact field.
                Close_rrcd()
                If F_UsaBadge(C_ContoDebito) = True Then
                    If IsNt(C_ContattoDebito) = False Then
                        Id_Badge = C_ContattoDebito
                        N_BadgeDebito = F_Badge(Id_Badge)
                    End If
                    C_ContattoDebito = 0
                    DataCombo2.Focus()
                End If

            End If
        End If


    End Sub

    ''' <summary>
    ''' Mirrors DataCombo2_KeyUp for the credit contact. Delete returns focus to DcCredito, and F8
    ''' restores the text from C_ContattoCredito.
    ''' </summary>
    Private Sub DataCombo4_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo4.KeyUp
        Dim KeyCode As Integer = eventArgs.KeyCode
        Dim Shift As Integer = CInt(eventArgs.Shift)
        If KeyCode = System.Windows.Forms.Keys.Delete And Shift = 0 Then
            C_ContattoCredito = 0
            DataCombo4.Text = ""
            DcCredito.Focus()
        End If

        If KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then

            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " From contatti "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " nomesocietà like '%" & Controlla_Likestringa(DataCombo4.Text) & "%' "
            sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(DataCombo4.Text) & "%' "
            sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(DataCombo4.Text) & "%' "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"

            CaricaValoriControlli.CaricaCB(DataCombo4, sql, "nomesocietà", "idcontatto")

            On Error Resume Next
            On Error Resume Next
            DataCombo4.Text = CaricaValoriControlli.CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_ContattoCredito)

        End If

    End Sub
End Class
