' Event handlers for the payment part of the purchase-invoice import form: payment terms, registry
' type, payment date, payment account and payment contact. Enter or Tab in each field moves focus
' along a fixed chain. Payment terms lead to registry type and then Command9. Payment date leads
' to the account, and the account leads to the contact or Command8. The handlers share the
' form-level IDs C_Pagamento, C_Tipo_Contatto, C_contoPag and C_ContattoPag, and they rewrite each
' combo's text from those IDs through CaricaValoriControlli.CaricaValore. The chosen payment terms
' are also written to the per-machine temp table.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Public Class ImportaFEIVA_ACQ
	Inherits System.Windows.Forms.Form
    Private Sub DataTipoAnagr_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataTipoAnagr.KeyPress
        ' Key codes 13 and 9 are Enter and Tab. The registry text is refreshed and focus moves on
        ' only when C_Tipo_Contatto is set; otherwise focus stays here.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If Not IsNothing.IsNt(C_Tipo_Contatto) Then
                DataTipoAnagr.Text = CaricaValoriControlli.CaricaValore("tipoanagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_Tipo_Contatto)
                Command9.Focus()
            End If
        End If
    End Sub

    Private Sub DataPagamto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataPagamto.Enter
        ' An unset payment ID is forced to 0, so the lookup below always gets a number.
        If IsNothing.IsNt(C_Pagamento) Then C_Pagamento = 0
        DataPagamto.Text = CaricaValoriControlli.CaricaValore("CondizioniPagamento", "Descrizione", "IDPagamento", C_Pagamento)

        With DataPagamto
            ' Selecting the whole text lets typing replace the shown description instead of
            ' appending to it.
            .Select(0, Len(DataPagamto.Text))
        End With
    End Sub

    Private Sub DataPagamto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataPagamto.KeyPress

        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If Not IsNothing.IsNt(C_Pagamento) Then
                DataPagamto.Text = CaricaValoriControlli.CaricaValore("CondizioniPagamento", "Descrizione", "IDPagamento", C_Pagamento)
                ' After the payment terms, focus skips past the registry type to Command9 when a
                ' type is already known; otherwise the user is sent to the registry field to fill
                ' it.
                If Not IsNothing.IsNt(C_Tipo_Contatto) Then
                    DataTipoAnagr.Text = CaricaValoriControlli.CaricaValore("tipoanagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_Tipo_Contatto)
                    Command9.Focus()
                Else
                    DataTipoAnagr.Focus()
                End If

            End If
        End If
    End Sub

    Private Sub DataPagamto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataPagamto.KeyUp
        ' Shift = 0 compares the Boolean Shift flag loosely, so only an unshifted F3 opens the
        ' payment-terms form. Ripeti is set before opening it.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F3 And eventArgs.Shift = 0 Then
            Ripeti = True
            Me.Cursor = Cursors.AppStarting
            TreatForms.LoadForm("CondizioniPagamento", True)
            Me.Cursor = Cursors.Default
        End If
    End Sub

    Private Sub DataPagamto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataPagamto.SelectionChangeCommitted
        If DataPagamto.SelectedValue Is Nothing Then
            Exit Sub
        End If
        ' The selected value is the IDPagamento bound to the combo.
        C_Pagamento = DataPagamto.SelectedValue
        DataPagamto.Text = DataPagamto.GetItemText(DataPagamto.SelectedItem)
        If Not IsNothing.IsNt(C_Pagamento) Then
            ' The choice is saved to the machine-specific temp table, whose name is FE_Temp
            ' followed by NomePc, so NomePc "PC1" gives FE_TempPC1. Only the row with ID = 1 is
            ' updated.
            sql = "UPDATE FE_Temp" & NomePc & " Set IdPagamento = " & C_Pagamento & " WHERE ID = 1"
            cn.Execute(sql)
        End If
        DataTipoAnagr.Focus()
    End Sub


    Private Sub DataPag_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataPag.Enter
        ' An empty payment date defaults to the document date.
        If IsNothing.IsNt(DataPag.Text) Then
            DataPag.Text = DataDoc.Text
        End If

        With DataPag
            .Select(0, Len(DataPag.Text))
        End With
    End Sub

    Private Sub DataPag_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataPag.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim Risposta As Boolean
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            ' Formatta_data reports through Risposta whether the text is a valid date. On failure
            ' the text is reselected and focus stays here.
            Formatta_data(DataPag.Text, Risposta)

            If Risposta = False Then
                With DataPag
                    .Select(0, Len(DataPag.Text))
                End With
                Exit Sub
            End If

            ' controllo se per errore hanno messo data maggiore di fine anno
            If Not IsNothing.IsNt(C_ProgettoR) Then
                ' The empty Then branch means an accepted date simply falls through to the account
                ' field. This check only runs when C_ProgettoR is set.
                If DataDefinitivaLeggi(CDate(DataPag.Text)) Then
                Else
                    MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
                    DataPag.Focus()
                    Exit Sub
                End If
            End If
            DCBItem.Focus()
        End If
    End Sub

    Private Sub DCConto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcConto.KeyUp
        ' F8 reloads the contact list filtered by the typed text. Matching against name, badge,
        ' and name + ' ' + badge lets a search such as "abc 12" hit a contact whose name ends in
        ' "abc" and whose badge starts with "12".
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " FROM contatti "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " nomesocietà like '%" & Controlla_Likestringa(DcConto.Text) & "%' "
            sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(DcConto.Text) & "%' "
            sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(DcConto.Text) & "%' "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            CaricaCB2(DcConto, sql, "nomesocietà", "idcontatto")
            'Funzione in caricavaloricontrolli
            On Error Resume Next
            DcConto.Text = CaricaValoriControlli.CaricaValore("contatti", "nomesocietà", "idcontatto", C_ContattoPag)
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
            ' F9 loads an unfiltered contact list restricted by registry type. Which type IDs are
            ' used depends on whether the company name matches the pattern.
            If Nome_Azienda Like "*ipsia*" Then
                sql = "Select  "
                sql = sql & vbCrLf & " IdContatto, "
                sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
                sql = sql & vbCrLf & " FROM contatti "
                sql = sql & vbCrLf & " Where "
                sql = sql & vbCrLf & " idTipoanagrafica = 42 "
                sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
                CaricaCB2(DcConto, sql, "nomesocietà", "idcontatto")
            Else
                sql = "Select  "
                sql = sql & vbCrLf & " IdContatto, "
                sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
                sql = sql & vbCrLf & " FROM contatti "
                sql = sql & vbCrLf & " Where "
                sql = sql & vbCrLf & " idTipoanagrafica = 1 "
                sql = sql & vbCrLf & " OR idTipoanagrafica = 3 "
                sql = sql & vbCrLf & " OR idTipoanagrafica = 5 "
                sql = sql & vbCrLf & " OR idTipoanagrafica = 9 "
                sql = sql & vbCrLf & " OR idTipoanagrafica = 10 "
                sql = sql & vbCrLf & " OR idTipoanagrafica = 19 "
                sql = sql & vbCrLf & " OR idTipoanagrafica = 21 "
                sql = sql & vbCrLf & " OR idTipoanagrafica > 24 "
                sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
                CaricaCB2(DcConto, sql, "nomesocietà", "idcontatto")
            End If
            On Error Resume Next
            DcConto.Text = CaricaValoriControlli.CaricaValore("contatti", "nomesocietà", "idcontatto", C_ContattoPag)
        End If
        If eventArgs.KeyCode = System.Windows.Forms.Keys.F3 And eventArgs.Shift = 0 Then
            Ripeti = True
            ' F3 clears the chosen contact and opens the registry form, hiding this form while it
            ' is used.
            C_ContattoPag = 0
            TreatForms.LoadForm("anagrafica", True)
            Me.Hide()
        End If
    End Sub

    Private Sub DCConto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcConto.SelectionChangeCommitted
        If DcConto.SelectedValue Is Nothing Then
            Exit Sub
        End If
        On Error Resume Next
        ' The selected value is the idcontatto bound to the combo. Focus then jumps straight to
        ' Button2.
        C_ContattoPag = DcConto.SelectedValue
        DcConto.Text = DcConto.GetItemText(DcConto.SelectedItem)
        Button2.Focus()
    End Sub
    Private Sub DCConto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcConto.Enter
        On Error Resume Next
        If Not IsNothing.IsNt(C_ContattoPag) Then
            DcConto.Text = CaricaValoriControlli.CaricaValore("contatti", "nomesocietà", "idcontatto", C_ContattoPag)
        End If
        With DcConto
            .Select(0, Len(DcConto.Text))
        End With
    End Sub

    Private Sub DCConto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcConto.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            On Error Resume Next
            ' When the payment account requires a contact and none is chosen, focus stays here. In
            ' every other case Enter or Tab moves to Command8.
            If F_UsaContatto(C_contoPag) Then
                If IsNothing.IsNt(C_ContattoPag) Then
                    Exit Sub
                End If
            End If
            Command8.Focus()
        End If
    End Sub

    Private Sub DcConto_Leave(sender As Object, e As EventArgs) Handles DcConto.Leave
        ' Without a contact nothing is derived, so the account chosen earlier is left untouched.
        If IsNothing.IsNt(C_ContattoPag) Then
            Exit Sub
        End If
        If IsNothing.IsNt(C_contoPag) Then C_contoPag = 0
        If Not IsNothing.IsNt(C_contoPag) Then
            ' Badge accounts keep their account. Only the badge, the contact text with its badge,
            ' and the account text are refreshed, and the rest of the method is skipped.
            If F_UsaBadge(C_contoPag) Then
                If Not IsNothing.IsNt(C_ContattoPag) Then
                    N_Badge = ""
                    N_Badge = F_Badge(C_ContattoPag)
                    DcConto.Text = CaricaValoriControlli.CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_ContattoPag)
                    DCBItem.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contoPag)
                    On Error Resume Next
                End If
                Exit Sub
            End If
        End If
        ' For other accounts, the payment account is replaced by the IDConto of the contact's
        ' registry type. A contact whose type row is missing leaves the account as it was.
        If F_UsaBadge(C_contoPag) = False Then
            TblInput = "SELECT "
            TblInput = TblInput & vbCrLf & "tipoanagrafica.IdTipoAnagrafica"
            TblInput = TblInput & vbCrLf & ", tipoanagrafica.TipoAnagrafe"
            TblInput = TblInput & vbCrLf & ",  tipoanagrafica.IDConto"
            TblInput = TblInput & vbCrLf & ",  tipoanagrafica.idconto1"
            TblInput = TblInput & vbCrLf & ",  contatti.IdContatto  "
            TblInput = TblInput & vbCrLf & " FROM contatti "
            TblInput = TblInput & vbCrLf & " INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica  "
            TblInput = TblInput & vbCrLf & " where idcontatto = " & C_ContattoPag
            ' rrcd21 is a shared recordset, so every path closes it before leaving; opening it
            ' again while still open would fail.
            rrcd21.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
            If Not rrcd21.EOF Then
                C_contoPag = rrcd21.Fields("idconto").Value
                rrcd21.Close()
                If Not IsNothing.IsNt(C_contoPag) Then
                    'Cerca Nome Societa' conto
                    DCBItem.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contoPag)
                End If
                DcConto.Text = CaricaValoriControlli.CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_ContattoPag)
            Else
                rrcd21.Close()
            End If
        Else
            DCBItem.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contoPag)
        End If

    End Sub

    Private Sub DCBItem_KeyUp(sender As Object, e As KeyEventArgs) Handles DCBItem.KeyUp

        ' Key value 46 is Delete, which clears the chosen account and its text.
        If e.KeyValue = 46 Then
            C_contoPag = 0
            DCBItem.Text = ""
        End If
    End Sub
    Private Sub DCBitem_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBItem.SelectionChangeCommitted
        If DCBItem.SelectedValue Is Nothing Then
            Exit Sub
        End If
        ' The selected value is the idconto bound to the combo. An unset account sends the user
        ' back to the payment date.
        C_contoPag = DCBItem.SelectedValue
        DCBItem.Text = DCBItem.GetItemText(DCBItem.SelectedItem)
        If IsNothing.IsNt(C_contoPag) Then
            DataPag.Focus()
            Exit Sub
        End If
        If Not IsNothing.IsNt(C_contoPag) Then
            ' The account type decides the next step. Badge accounts enable, show and whiten the
            ' contact combo (&HFFFFFF is white) without moving focus. Accounts that need no
            ' contact clear any contact and move to Command8. The rest enable the contact combo
            ' and focus it.
            If F_UsaBadge(C_contoPag) Then
                DcConto.Enabled = True
                DcConto.Visible = True
                DcConto.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
            Else
                If F_UsaContatto(C_contoPag) = False Then
                    C_ContattoPag = 0
                    Command8.Focus()
                Else
                    DcConto.Enabled = True
                    DcConto.Focus()
                End If
            End If
        End If
        Exit Sub
        MsgBox(Err.Description)
        Resume Next
    End Sub
    Private Sub DCBitem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem.Enter
        On Error Resume Next
        ' The account can only be entered after the payment date and Data hold valid dates;
        ' otherwise focus is sent back to the first one that doesn't.
        If Not IsDate(DataPag.Text) Then
            DataPag.Focus()
            Exit Sub
        End If

        If Not IsDate(Data.Text) Then
            Data.Focus()
            Exit Sub
        End If
        If Not IsNothing.IsNt(C_contoPag) Then DCBItem.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contoPag)

        With DCBItem
            .Select(0, Len(DCBItem.Text))
        End With
    End Sub


    Private Sub DCBitem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            ' This repeats the branching of DCBitem_SelectionChangeCommitted for Enter or Tab on
            ' typed text. Before choosing a branch, it also stores C_Conto in Variabile_passaggio.
            If IsNothing.IsNt(C_contoPag) Then
                DataPag.Focus()
                Exit Sub
            End If
            If Not IsNothing.IsNt(C_contoPag) Then
                Variabile_passaggio = C_Conto
                If F_UsaBadge(C_contoPag) Then
                    DcConto.Enabled = True
                    DcConto.Visible = True
                    DcConto.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
                Else
                    If F_UsaContatto(C_contoPag) = False Then
                        C_ContattoPag = 0
                        Command8.Focus()
                    Else
                        DcConto.Enabled = True
                        DcConto.Focus()
                    End If
                End If
            End If
        End If
    End Sub


End Class
