' Handles the keyboard and focus events of a payment-issuing form's contact, account and address
' fields, moving the user from field to field with Enter or Tab. The chosen contact, its accounts,
' the withholding-tax account, the contact type and the state live in shared variables
' (C_Fornitore, C_Conto, C_contoF, C_ContoRF, C_tipo_contatto, C_Stato). The handlers read and
' write these, and rebuild each combo's visible text from them through
' CaricaValoriControlli.CaricaValore. Function keys reload combo lists through
' CaricaValoriControlli.CaricaCB with SQL built in place. Database checks open ADODB recordsets on
' the shared connection cn, and each handler closes its recordset before returning.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Friend Class PagamentiEmissione3
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Enter (13) or Tab (9) is swallowed and the contact's account is resolved. With no account
    ''' yet, both C_contoF and C_Conto take the contact's account from F_IdContoContatti. With an
    ''' account for which F_UsaContatto is true, C_Conto is reset to C_contoF. Otherwise, unless
    ''' F_UsaBadge is true, the user is asked about recording the cost. Visualizza and the move to
    ''' NomeSocietà run only when IsNt is true for C_Fornitore.
    ''' </summary>
    Private Sub DcContatti_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles DcContatti.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            ' From here a run-time error in any lookup is skipped and execution goes on with the
            ' next statement, so a failed call leaves the variable or text it was meant to set
            ' unchanged.
            On Error Resume Next
            If IsNothing.IsNt(C_Fornitore) = False Then
                If IsNothing.IsNt(C_Fornitore) = False Then
                    If IsNothing.IsNt(C_Conto) = True Then
                        C_contoF = F_IdContoContatti(C_Fornitore)
                        C_Conto = F_IdContoContatti(C_Fornitore)
                        ' The account combo shows the account as its name followed by its report
                        ' code, looked up by idconto.
                        DCBItem.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contoF)
                    Else
                        If F_UsaContatto(C_Conto) = True Then
                            C_Conto = C_contoF
                            DCBItem.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
                        Else
                            If F_UsaBadge(C_Conto) = False Then
                                ' Yes keeps whatever account is already in C_Conto; No replaces it
                                ' with the contact's own account C_contoF and refreshes DCBItem.
                                If MsgBox("Vuoi Registrare anche il costo?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
                                    C_Conto = C_contoF
                                    DCBItem.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
                                End If
                            End If
                        End If
                    End If
                    ' With a contact chosen, the handler ends here and focus stays on the contact
                    ' combo.
                    DcContatti.Focus()
                    Exit Sub
                End If
            End If
            Visualizza()
            NomeSocietà.Focus()
        End If
    End Sub
    ''' <summary>
    ''' Nothing happens when no contact is set. For a badge account, both combo texts are refreshed
    ''' and N_Badge is reloaded. For any other account, the contact's anagraphic type is read to set
    ''' C_contoF.
    ''' </summary>
    Private Sub DcContatti_Leave(sender As Object, e As EventArgs) Handles DcContatti.Leave
        If IsNothing.IsNt(C_Fornitore) = True Then
            Exit Sub
        End If
        ' An empty account is normalised to 0, so the F_UsaBadge calls below always receive a
        ' number.
        If IsNothing.IsNt(C_Conto) = True Then
            C_Conto = 0
        End If
        If IsNothing.IsNt(C_Conto) = False Then
            If F_UsaBadge(C_Conto) = True Then
                If IsNothing.IsNt(C_Fornitore) = False Then
                    N_Badge = ""
                    N_Badge = F_Badge(C_Fornitore)
                    ' Badge accounts show the contact as company name plus badge, and the handler
                    ' returns without touching C_contoF.
                    DcContatti.Text = CaricaValoriControlli.CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_Fornitore)
                    DCBItem.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
                    On Error Resume Next

                End If
                Exit Sub
            End If
        End If
        If F_UsaBadge(C_Conto) = False Then
            ' The join takes the IDConto of the contact's anagraphic type as the contact's default
            ' account. The contact id is concatenated into the SQL as a bare number.
            TblInput = "SELECT "
            TblInput = TblInput & vbCrLf & "tipoanagrafica.IdTipoAnagrafica"
            TblInput = TblInput & vbCrLf & ", tipoanagrafica.TipoAnagrafe"
            TblInput = TblInput & vbCrLf & ",  tipoanagrafica.IDConto"
            TblInput = TblInput & vbCrLf & ",  tipoanagrafica.idconto1"
            TblInput = TblInput & vbCrLf & ",  contatti.IdContatto  "
            TblInput = TblInput & vbCrLf & " FROM contatti "
            TblInput = TblInput & vbCrLf & " INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica  "
            TblInput = TblInput & vbCrLf & " where idcontatto = " & C_Fornitore
            ' Keyset cursor with pessimistic locking on cn. Both branches close rrcd21, so the
            ' same recordset object can be opened again on the next Leave.
            rrcd21.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If rrcd21.EOF = False Then
                C_contoF = rrcd21.Fields("idconto").Value
                rrcd21.Close()
                If IsNothing.IsNt(C_Conto) = False Then DCBItem.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
                DcContatti.Text = CaricaValoriControlli.CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_Fornitore)
            Else
                rrcd21.Close()
            End If
        Else
            ' In this branch only the account text is refreshed; C_contoF keeps its previous
            ' value.
            DCBItem.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
            Exit Sub
        End If
    End Sub

    ''' <summary>
    ''' F8 (key value 119) reloads the withholding-account list with accounts whose report code or
    ''' name contains the typed text. The option buttons decide whether the label and the sort order
    ''' put the name or the report code first. F9 (120), or F8 with no option checked, loads a fixed
    ''' list filtered by mastro and group that excludes report codes ending in ".0".
    ''' </summary>
    Private Sub DCBItemRF_KeyUp(sender As Object, e As KeyEventArgs) Handles DcBitemRF.KeyUp

        If e.KeyValue = 119 Then
            If Option12.Checked = True Then
                sql = "SELECT  "
                sql = sql & vbCrLf & " Idconto, "
                sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
                sql = sql & vbCrLf & " FROM conti "
                sql = sql & vbCrLf & " where"
                sql = sql & vbCrLf & " (idprogetto = 10000001) "
                ' Apostrophes are doubled for the SQL literal: typing O'Neil yields LIKE
                ' '%O''Neil%', which matches the literal name.
                sql = sql & vbCrLf & " and ((contoreport like '%" & Replace(DcBitemRF.Text, "'", "''") & "%')"
                sql = sql & vbCrLf & "       OR (NomeConto like '%" & Replace(DcBitemRF.Text, "'", "''") & "%'))"
                sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
                CaricaValoriControlli.CaricaCB(DcBitemRF, sql, "NomeConto", "idConto")
            ElseIf Option10.Checked = True Then
                sql = "SELECT  "
                sql = sql & vbCrLf & " Idconto, "
                ' This option labels and sorts each account by report code first, so a user who
                ' knows the code finds it at the top.
                sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
                sql = sql & vbCrLf & " FROM conti "
                sql = sql & vbCrLf & " where"
                sql = sql & vbCrLf & " (idprogetto = 10000001) "
                sql = sql & vbCrLf & " and ((contoreport like '%" & Replace(DcBitemRF.Text, "'", "''") & "%')"
                sql = sql & vbCrLf & "       OR (NomeConto like '%" & Replace(DcBitemRF.Text, "'", "''") & "%'))"
                sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
                CaricaValoriControlli.CaricaCB(DcBitemRF, sql, "NomeConto", "idConto")
            ElseIf Option11.Checked = True Then
                sql = "SELECT  "
                sql = sql & vbCrLf & " Idconto, "
                sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
                sql = sql & vbCrLf & " FROM conti "
                sql = sql & vbCrLf & " where"
                sql = sql & vbCrLf & " (idprogetto = 10000001) "
                sql = sql & vbCrLf & " and ((contoreport like '%" & Replace(DcBitemRF.Text, "'", "''") & "%')"
                sql = sql & vbCrLf & "       OR (NomeConto like '%" & Replace(DcBitemRF.Text, "'", "''") & "%'))"
                sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
                CaricaValoriControlli.CaricaCB(DcBitemRF, sql, "NomeConto", "idConto")

            Else

                sql = "SELECT "
                sql = sql & vbCrLf & " idconto, "
                sql = sql & vbCrLf & " NomeConto+ ' ' + contoreport as NomeConto"
                sql = sql & vbCrLf & " from "
                sql = sql & vbCrLf & " conti C"
                sql = sql & vbCrLf & " where C.idmastro = 2 and C.idgruppi like 'D.XI.%' and not C.contoreport like '%.0' "
                sql = sql & vbCrLf & " order by nomeconto + ' ' + contoreport"
                CaricaValoriControlli.CaricaCB(DcBitemRF, sql, "NomeConto", "idConto")
            End If
        End If
        If e.KeyValue = 120 Then
            sql = "SELECT "
            sql = sql & vbCrLf & " idconto, "
            sql = sql & vbCrLf & " NomeConto+ ' ' + contoreport as NomeConto"
            sql = sql & vbCrLf & " from "
            sql = sql & vbCrLf & " conti C"
            sql = sql & vbCrLf & " where C.idmastro = 2 and C.idgruppi like 'D.XI.%' and not C.contoreport like '%.0' "
            sql = sql & vbCrLf & " order by nomeconto + ' ' + contoreport"
            CaricaValoriControlli.CaricaCB(DcBitemRF, sql, "NomeConto", "idConto")
        End If

        ' Delete (46) resets the withholding account to 0 and empties the combo text.
        If e.KeyValue = 46 Then
            C_ContoRF = 0
            DcBitemRF.Text = ""
        Else

        End If
    End Sub
    ''' <summary>
    ''' A committed selection stores its value in C_ContoRF, shows the item's text, and enables and
    ''' focuses RitenutaFiscale. A null selection changes nothing.
    ''' </summary>
    Private Sub DCBItemRF_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DcBitemRF.SelectionChangeCommitted
        If DcBitemRF.SelectedValue Is Nothing Then
        Else
            C_ContoRF = DcBitemRF.SelectedValue
            DcBitemRF.Text = DcBitemRF.GetItemText(DcBitemRF.SelectedItem)
            RitenutaFiscale.Enabled = True
            RitenutaFiscale.Focus()
        End If
        Exit Sub
errori:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    ''' <summary>
    ''' On entry the text is rebuilt from C_ContoRF, or cleared when no account is set, then fully
    ''' selected so typing replaces it.
    ''' </summary>
    Private Sub DCBItemRF_Enter(eventSender As Object, eventArgs As EventArgs) Handles DcBitemRF.Enter
        On Error Resume Next
        If IsNothing.IsNt(C_ContoRF) = False Then
            DcBitemRF.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoRF)
        Else
            DcBitemRF.Text = ""
        End If
        DcBitemRF.Select(0, VB.Len(DcBitemRF.Text))
    End Sub
    ''' <summary>
    ''' Enter or Tab only enables and focuses RitenutaFiscale; unlike committing a selection,
    ''' C_ContoRF is left as it was.
    ''' </summary>
    Private Sub DCBItemRF_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles DcBitemRF.KeyPress

        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            RitenutaFiscale.Enabled = True
            RitenutaFiscale.Focus()
        Else
        End If
    End Sub

    ''' <summary>
    ''' Selecting the whole text on entry lets typing overwrite the old value; the other Enter
    ''' handlers on this form do the same.
    ''' </summary>
    Private Sub Nomesocietà_Enter(eventSender As Object, eventArgs As EventArgs) Handles NomeSocietà.Enter


        With NomeSocietà
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    ''' <summary>
    ''' Enter with a non-empty name passes the text through Apostrofo. Focus then goes to the
    ''' contact-type combo when that combo is enabled or IsNt is true for Badge, and straight to
    ''' Indirizzo otherwise.
    ''' </summary>
    Private Sub Nomesocietà_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles NomeSocietà.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 And IsNothing.IsNt(NomeSocietà.Text) = False Then
            eventArgs.Handled = True
            NomeSocietà.Text = Apostrofo(NomeSocietà.Text)
            If DataTipoAnagr.Enabled = True Or IsNothing.IsNt(Badge.Text) Then
                DataTipoAnagr.Focus()
            Else
                Indirizzo.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Shows the name of the type in C_tipo_contatto. With a contact set, partitadoppia is searched
    ''' for rows of that contact. If any exist, the combo gets one back colour and focus jumps on to
    ''' Indirizzo. If none exist, it gets the other colour and its text is selected. Without a
    ''' contact, the search is skipped via vai.
    ''' </summary>
    Private Sub DataTipoAnagr_Enter(eventSender As Object, eventArgs As EventArgs) Handles DataTipoAnagr.Enter
        DataTipoAnagr.Text = CaricaValoriControlli.CaricaValore("tipoanagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_tipo_contatto)

        If IsNothing.IsNt(C_Fornitore) = True Then GoTo vai
        TblInput = "select * from partitadoppia where idcontatto = " & C_Fornitore
        rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd1.EOF = False Then
            DataTipoAnagr.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
            Indirizzo.Focus()
            rrcd1.Close()
            Exit Sub
        End If
        DataTipoAnagr.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFC0)
        rrcd1.Close()
vai:
        With DataTipoAnagr
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    ''' <summary>
    ''' Enter or Tab is accepted only once a type is chosen; otherwise the key passes through and
    ''' focus stays.
    ''' </summary>
    Private Sub DataTipoAnagr_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles DataTipoAnagr.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If IsNothing.IsNt(C_tipo_contatto) = False Then
                e.Handled = True
                DataTipoAnagr.Text = CaricaValoriControlli.CaricaValore("tipoanagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_tipo_contatto)
                Indirizzo.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' F8 without Shift lists every anagraphic type. F9 without Shift lists only types whose
    ''' account has IdMastro 2. Every key release then overwrites the text with the name of the
    ''' current type, 0 when none is set, so typed text never stays in the box.
    ''' </summary>
    Private Sub DataTipoAnagr_KeyUp(sender As Object, e As KeyEventArgs) Handles DataTipoAnagr.KeyUp
        If e.KeyCode = System.Windows.Forms.Keys.F8 And (e.Shift And 3) = 0 Then
            sql = "SELECT "
            sql = sql & vbCrLf & "IdTipoAnagrafica"
            sql = sql & vbCrLf & ",tipoanagrafe"
            sql = sql & vbCrLf & " from tipoanagrafica T"
            sql = sql & vbCrLf & " order by tipoanagrafe"
            CaricaValoriControlli.CaricaCB(DataTipoAnagr, sql, "TipoAnagrafe", "IdTipoAnagrafica")
        End If
        If e.KeyCode = System.Windows.Forms.Keys.F9 And (e.Shift And 3) = 0 Then
            sql = "SELECT "
            sql = sql & vbCrLf & "IdTipoAnagrafica"
            sql = sql & vbCrLf & ",tipoanagrafe"
            sql = sql & vbCrLf & " from tipoanagrafica T"
            sql = sql & vbCrLf & " INNER JOIN conti CO ON T.IDConto = CO.IdConto"
            sql = sql & vbCrLf & " WHERE (CO.IdMastro = 2)"
            sql = sql & vbCrLf & " order by tipoanagrafe"
            CaricaValoriControlli.CaricaCB(DataTipoAnagr, sql, "TipoAnagrafe", "IdTipoAnagrafica")
        End If
        If IsNothing.IsNt(C_tipo_contatto) = True Then C_tipo_contatto = 0
        DataTipoAnagr.Text = CaricaValoriControlli.CaricaValore("tipoanagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_tipo_contatto)
    End Sub
    ''' <summary>
    ''' Committing a selection stores the type id, shows its name and moves on to Indirizzo.
    ''' </summary>
    Private Sub DataTipoAnagr_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataTipoAnagr.SelectionChangeCommitted
        If DataTipoAnagr.SelectedValue Is Nothing Then
        Else
            C_tipo_contatto = DataTipoAnagr.SelectedValue
            DataTipoAnagr.Text = DataTipoAnagr.GetItemText(DataTipoAnagr.SelectedItem)
            Indirizzo.Focus()
        End If
    End Sub
    Private Sub Iban_Enter(eventSender As Object, eventArgs As EventArgs) Handles IBAN.Enter


        With IBAN
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    ''' <summary>
    ''' Enter or Tab first clears the CIN, ABI, CAB and account-number variables and the CCorrente
    ''' box, so an IBAN that VerificaIban rejects leaves them all empty. When it passes, each part
    ''' is copied from the matching P_ variable only if IsNt is false for it. Focus moves to SWIFT
    ''' in both cases.
    ''' </summary>
    Private Sub Iban_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles IBAN.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            C_Cin = ""
            C_Abi = ""
            C_Cab = ""
            C_Ccorrente = ""
            CCorrente.Text = C_Ccorrente

            If VerificaIban(IBAN.Text) = True Then
                C_Cin = P_Cin
                If Not IsNothing.IsNt(P_Abi) Then C_Abi = P_Abi
                If Not IsNothing.IsNt(P_Cab) Then C_Cab = P_Cab
                If Not IsNothing.IsNt(P_CCorr) Then C_Ccorrente = P_CCorr
                CCorrente.Text = C_Ccorrente
            End If
            SWIFT.Focus()
        End If

    End Sub
    Private Sub Indirizzo_Enter(eventSender As Object, eventArgs As EventArgs) Handles Indirizzo.Enter


        With Indirizzo
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    ''' <summary>
    ''' Enter moves through the address fields in this order: Indirizzo, DataCombo1, Cap,
    ''' statooprovincia, DataCombo2, Codice_fiscale, p_iva.
    ''' </summary>
    Private Sub Indirizzo_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles Indirizzo.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Then
            eventArgs.Handled = True
            DataCombo1.Focus()
        End If
    End Sub
    Private Sub StatoOProvincia_Enter(eventSender As Object, eventArgs As EventArgs) Handles statooprovincia.Enter


        With statooprovincia
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    Private Sub StatoOProvincia_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles statooprovincia.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

        If KeyAscii = 13 Then
            eventArgs.Handled = True
            DataCombo2.Focus()
        End If
    End Sub
    ''' <summary>
    ''' A committed state selection sets C_Stato, which Codice_fiscale_Leave later uses to decide
    ''' whether to validate the code.
    ''' </summary>
    Private Sub DataCombo2_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo2.SelectionChangeCommitted
        If DataCombo2.SelectedValue Is Nothing Then
        Else
            C_Stato = DataCombo2.SelectedValue
            DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
            Codice_fiscale.Focus()
        End If
    End Sub
    ''' <summary>
    ''' On entry the text is rebuilt from C_Stato by looking up Descstato in stati.
    ''' </summary>
    Private Sub DataCombo2_Enter(eventSender As Object, eventArgs As EventArgs) Handles DataCombo2.Enter
        DataCombo2.Text = CaricaValoriControlli.CaricaValore("stati", "Descstato", "idstato", C_Stato)

        With DataCombo2
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    ''' <summary>
    ''' Enter moves on only when a state is set; otherwise focus stays here.
    ''' </summary>
    Private Sub DataCombo2_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles DataCombo2.KeyPress
        If Asc(e.KeyChar) = 13 Then
            If IsNothing.IsNt(C_Stato) = False Then
                e.Handled = True
                DataCombo2.Text = CaricaValoriControlli.CaricaValore("stati", "Descstato", "idstato", C_Stato)
                Codice_fiscale.Focus()
            End If
        End If
    End Sub
    Private Sub Cap_Enter(eventSender As Object, eventArgs As EventArgs) Handles Cap.Enter

        With Cap
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    Private Sub CAP_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles Cap.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            statooprovincia.Focus()
        End If

    End Sub
    Private Sub Codice_fiscale_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles Codice_fiscale.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            p_iva.Focus()
        End If

    End Sub
    Private Sub Codice_fiscale_Enter(eventSender As Object, eventArgs As EventArgs) Handles Codice_fiscale.Enter
        On Error Resume Next
        With Codice_fiscale
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    ''' <summary>
    ''' An empty field is skipped. Otherwise the code is uppercased and, when C_Stato is 1,
    ''' validated: a non-numeric value through CFISC and a numeric one, such as 12345678901, through
    ''' ControllaPIva. Both report through Flag. On failure focus returns and the duplicate check is
    ''' skipped. Other states skip validation entirely.
    ''' </summary>
    Private Sub Codice_fiscale_Leave(eventSender As Object, eventArgs As EventArgs) Handles Codice_fiscale.Leave

        If IsNothing.IsNt(Codice_fiscale.Text) = True Then Exit Sub
        Codice_fiscale.Text = UCase(Codice_fiscale.Text)
        Dim Flag As Boolean
        If C_Stato = 1 Then
            If IsNumeric(Codice_fiscale.Text) = False Then
                CFISC(Codice_fiscale.Text, Flag)
            Else
                ControllaPIva(Codice_fiscale.Text, Flag)
            End If
            If Flag = False Then
                Codice_fiscale.Focus()
                Exit Sub
            End If
        End If
        ' The duplicate search matches the trimmed code, limited to the current sede when one is
        ' set. It leaves out the current contact, so editing a contact does not match its own
        ' record.
        sql = "select * from contatti "
        sql = sql & vbCrLf & " where codicefiscale = '" & Replace(Trim(Codice_fiscale.Text), "'", "''") & "'"
        If Not IsNothing.IsNt(C_sede) Then sql = sql & vbCrLf & " and idsede=" & C_sede
        If Not IsNothing.IsNt(C_Fornitore) Then sql = sql & vbCrLf & " and not idcontatto = " & C_Fornitore
        rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
        If rrcd0.EOF = True Then
            Close_rrcd()
            Exit Sub
        Else
            ' Yes accepts the duplicate; No only returns focus here and leaves the text as typed.
            If MsgBox("Codice fiscale già caricato, vuoi duplicarlo?", MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.No Then Codice_fiscale.Focus()

        End If
        rrcd0.Close()
    End Sub
    ''' <summary>
    ''' A committed selection stores its value in C_Id and moves to Cap, without rewriting the combo
    ''' text.
    ''' </summary>
    Private Sub DataCombo1_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles DataCombo1.SelectionChangeCommitted
        If DataCombo1.SelectedValue Is Nothing Then
        Else
            C_Id = DataCombo1.SelectedValue
            Cap.Focus()
        End If
    End Sub
    Private Sub DataCombo1_Enter(eventSender As Object, eventArgs As EventArgs) Handles DataCombo1.Enter


        With DataCombo1
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
        End With
    End Sub
    ''' <summary>
    ''' Enter moves to Cap without changing C_Id.
    ''' </summary>
    Private Sub DataCombo1_KeyPress(eventSender As Object, e As KeyPressEventArgs) Handles DataCombo1.KeyPress

        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            Cap.Focus()
        End If
    End Sub
End Class
