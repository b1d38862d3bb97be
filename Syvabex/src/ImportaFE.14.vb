' Handles the payment part of the form: the payment date DataPag, the payment account combo
' DCBItem and the contact combo DcConto. Enter or Tab moves focus along DataPag, DCBItem, then
' either DcConto or Command8. The handlers share C_contoPag and C_ContattoPag, and LggRegistraPag
' later books the payment line on C_contoPag dated with DataPag.Text. The account decides whether
' a contact is needed: badge accounts open DcConto, accounts without a contact clear
' C_ContattoPag, and the rest require a contact to be picked.
Partial Public Class ImportaFE
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' An empty payment date is prefilled with today, and all text is selected so that typing
    ''' replaces it.
    ''' </summary>
    Private Sub DataPag_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataPag.Enter
        If IsNt(DataPag.Text) Then
            DataPag.Text = Today
        End If
        With DataPag
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub DataPag_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataPag.KeyPress

        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim NValido As Boolean
        ' Only Enter (13) and Tab (9) are acted on, and marking them handled keeps them from
        ' reaching the text box.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True

            Dim TestoData As String = DataPag.Text
            ' The text is copied to TestoData, which is written back to DataPag only when NValido
            ' comes back True; otherwise focus stays here with the text selected.
            Formatta_data(TestoData, NValido)
            If NValido = False Then
                With DataPag
                    .Select(0, Len(.Text))
                End With
            Else
                DataPag.Text = TestoData
                ' The closed-period check runs only once a project is chosen, as for Data. A
                ' rejected date keeps focus on DataPag.
                If Not IsNt(C_ProgettoR) Then
                    If DataDefinitivaLeggi(CDate(DataPag.Text)) = False Then
                        MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                        DataPag.Focus()
                        Exit Sub
                    End If
                End If
                DCBItem.Focus()
            End If
        End If
    End Sub
    Private Sub DCConto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcConto.KeyUp
        With eventArgs
            ' Shift is a Boolean, and True converts to -1, so -1 And 3 gives 3. The test is
            ' therefore 0 only when Shift is not held.
            If (.KeyCode = System.Windows.Forms.Keys.F8) And ((.Shift And 3) = 0) Then
                sql = "SELECT  "
                sql = sql & vbCrLf & " IdContatto, "
                sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
                sql = sql & vbCrLf & " FROM contatti "
                sql = sql & vbCrLf & " where "
                ' F8 reloads contacts whose name, badge or name plus badge contains the typed
                ' text. The text is passed through Controlla_Likestringa before it goes into each
                ' LIKE pattern.
                sql = sql & vbCrLf & " nomesocietà like '%" & Controlla_Likestringa(DcConto.Text) & "%' "
                sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(DcConto.Text) & "%' "
                sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(DcConto.Text) & "%' "
                sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"

                CaricaCB2(DcConto, sql, "nomesocietà", "idcontatto")
                ' Reloading changes the text, so the chosen contact's name is put back. On Error
                ' Resume Next skips a failed lookup and stays in effect for the rest of the
                ' handler.
                On Error Resume Next
                DcConto.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_ContattoPag)

            End If

            If (.KeyCode = System.Windows.Forms.Keys.F9) And ((.Shift And 3) = 0) Then
                ' F9 reloads the full list. When the company name contains "evvatia", it lists
                ' registry type 42. Otherwise it lists contacts whose registry type's account has
                ' IdMastro 3, unlike the IdMastro 2 list loaded with the form.
                If ApriDbSede.Nome_Azienda Like "*evvatia*" Then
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
                    sql = sql & vbCrLf & " Where Exists ( SELECT  C.IdContatto FROM    contatti C "
                    sql = sql & vbCrLf & "       INNER JOIN tipoanagrafica T ON C.IdTipoAnagrafica = T.IdTipoAnagrafica "
                    sql = sql & vbCrLf & "       INNER JOIN conti CO ON T.IDConto = CO.IdConto"
                    sql = sql & vbCrLf & "       WHERE (CO.IdMastro = 3)"
                    sql = sql & vbCrLf & "       AND (C.IdContatto = Contatti.IdContatto))"
                    sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"

                    CaricaCB2(DcConto, sql, "nomesocietà", "idcontatto")
                End If
                On Error Resume Next
                DcConto.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_ContattoPag)

            End If

            ' F3 Anagrafica
            If (.KeyCode = System.Windows.Forms.Keys.F3) And ((.Shift And 3) = 0) Then
                ' F3 clears the chosen contact before opening the registry form and hiding this
                ' one.
                Ripeti = True
                C_ContattoPag = 0
                LoadForm("anagrafica", True)
                Me.Hide()
                Exit Sub
            End If
        End With
    End Sub
    Private Sub DCConto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcConto.SelectionChangeCommitted
        If DcConto.SelectedValue Is Nothing Then Exit Sub
        On Error Resume Next
        ' With On Error Resume Next, a value that fails conversion leaves C_ContattoPag unchanged,
        ' and focus still moves to Button2.
        C_ContattoPag = CDbl(DcConto.SelectedValue)
        DcConto.Text = DcConto.GetItemText(DcConto.SelectedItem)
        Button2.Focus()
    End Sub
    Private Sub DCConto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcConto.Enter
        On Error Resume Next
        ' Entering shows the name of the contact already chosen again and selects it.
        If Not IsNt(C_ContattoPag) Then
            DcConto.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_ContattoPag)
        End If
        With DcConto
            DcConto.Select(0, Len(DcConto.Text))
        End With
    End Sub
    Private Sub DCConto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcConto.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            On Error Resume Next
            ' Enter or Tab goes on to Command8, except when the account uses a contact and none is
            ' chosen. In that case focus stays here.
            If F_UsaContatto(C_contoPag) Then
                If IsNt(C_ContattoPag) = True Then Exit Sub
            End If
            Command8.Focus()
        End If
    End Sub
    Private Sub DcConto_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcConto.Leave
        ' Leaving without a contact does nothing. An empty account becomes 0, so the checks below
        ' still run.
        If IsNt(C_ContattoPag) Then Exit Sub
        If IsNt(C_contoPag) = True Then
            C_contoPag = 0
        End If

        If Not IsNt(C_contoPag) Then
            ' For a badge account, N_Badge is refreshed, both combos show their labels, and the
            ' handler stops without reading tipoanagrafica.
            If F_UsaBadge(C_contoPag) Then
                If Not IsNt(C_ContattoPag) Then

                    N_Badge = ""
                    N_Badge = F_Badge(C_ContattoPag)
                    DcConto.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_ContattoPag)
                    DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contoPag)
                    On Error Resume Next
                End If
                Exit Sub
            End If
        End If
        ' This is also reached with C_contoPag 0. Here the account is replaced by the IDConto of
        ' the contact's registry type, and then both labels are refreshed.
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
            ' Cursor type 1 and lock type 2 are ADO's keyset and pessimistic modes.
            rrcd21.Open(TblInput, cn, 1, 2)
            ' carico il conto
            If Not rrcd21.EOF Then
                C_contoPag = rrcd21.Fields("idconto").Value
                rrcd21.Close()
                If Not IsNt(C_contoPag) Then DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contoPag)
                DcConto.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_ContattoPag)
            Else
                ' rrcd21 is closed on both branches so that the next Leave can open it again.
                rrcd21.Close()
            End If
        Else
            DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contoPag)
        End If
    End Sub
    Private Sub DCBItem_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DCBItem.KeyUp
        ' Key value 46 is Delete, which clears the chosen account.
        If e.KeyValue = 46 Then
            C_contoPag = 0
            DCBItem.Text = ""
        End If
    End Sub
    Private Sub DCBitem_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBItem.SelectionChangeCommitted
        If DCBItem.SelectedValue Is Nothing Then Exit Sub
        C_contoPag = CDbl(DCBItem.SelectedValue)
        DCBItem.Text = DCBItem.GetItemText(DCBItem.SelectedItem)

        ' An empty selection sends focus back to the payment date.
        If IsNt(C_contoPag) Then
            DataPag.Focus()
            Exit Sub
        Else

            If Not IsNt(C_contoPag) Then
                ' A badge account enables DcConto, shows it and makes its background white, but
                ' leaves focus where it is. An account without a contact clears C_ContattoPag and
                ' jumps to Command8. Any other account opens DcConto for a contact.
                If F_UsaBadge(C_contoPag) Then
                    DcConto.Enabled = True
                    DcConto.Visible = True
                    DcConto.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
                    Exit Sub
                End If
                If F_UsaContatto(C_contoPag) = False Then
                    C_ContattoPag = 0
                    Command8.Focus()
                    Exit Sub
                Else
                    DcConto.Enabled = True
                    DcConto.Focus()
                    Exit Sub
                End If
            End If
        End If
        Exit Sub
ERR_DCBItem_Click:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    Private Sub DCBitem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCBItem.Enter

        On Error Resume Next
        ' Entering requires both dates to be valid. DataPag is checked before Data, and focus goes
        ' to the first invalid one.
        If Not IsDate(DataPag.Text) Then
            DataPag.Focus()
            Exit Sub
        End If
        If Not IsDate(Data.Text) Then
            Data.Focus()
            Exit Sub
        End If

        If Not IsNt(C_contoPag) Then
            DCBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contoPag)
        End If
        ' The current account's label is reloaded and selected, so typing replaces it.
        DCBItem.Select(0, Len(DCBItem.Text))
    End Sub

    Private Sub DCBitem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBItem.KeyPress
        ' Cancel is True only for Enter or Tab.
        Dim Cancel As Boolean = e.KeyChar = Chr(13) Or e.KeyChar = Chr(9)
        If Cancel Then

            e.Handled = True
            If IsNt(C_contoPag) Then
                DataPag.Focus()
                Exit Sub
            End If
            If Not IsNt(C_contoPag) Then
                ' Variabile_passaggio is set from C_Conto before the routing below.
                Variabile_passaggio = C_Conto
                ' This routing is the same as on selection commit. A badge account stops here, and
                ' the rest decide between Command8 and DcConto.
                Select Case F_UsaBadge(C_contoPag)
                    Case True
                        DcConto.Enabled = True
                        DcConto.Visible = True
                        DcConto.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)

                        Exit Sub
                End Select
                If F_UsaContatto(C_contoPag) = False Then
                    C_ContattoPag = 0
                    Command8.Focus()
                    Exit Sub
                Else
                    DcConto.Enabled = True
                    DcConto.Focus()
                End If
            End If
        End If
    End Sub

End Class
