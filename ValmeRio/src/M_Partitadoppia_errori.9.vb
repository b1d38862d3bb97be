' Handles the account combo (DcBItem), the contact or badge combo (DataCombo2) and the amount
' fields of the entry form, passing form-level state such as C_Conto, C_IdGruppo, C_Progetto,
' C_Contatto, N_Badge and Id_Badge between handlers. Choosing or confirming an account derives its
' group and project. Focus then goes to DataCombo2 as a badge field, to Description when the
' account takes no contact, or to DataCombo2 as a contact list. Leaving DataCombo2 can fill the
' account back in from the contact's registry type. Pressing Enter in Eurodepositi saves the line;
' when both balance fields are empty, it checks the transaction's projects and then either loads a
' mismatching entry or prepares the next entry and closes.
Partial Friend Class M_Partitadoppia_errori
    Inherits System.Windows.Forms.Form
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label15 As System.Windows.Forms.Label

    Private Sub DCBitem_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcBItem.SelectionChangeCommitted
        ' The combo fires this with no selected value, for example when the list is empty; the
        ' early exit keeps C_Conto unchanged.
        If DcBItem.SelectedValue Is Nothing Then Exit Sub
        C_Conto = DcBItem.SelectedValue
        DcBItem.Text = DcBItem.GetItemText(DcBItem.SelectedItem)  ' visualizza codice corretto
        If IsNothing.IsNt(C_Conto) Then Exit Sub
        DCValute.Enabled = True
        ' The group is derived before the Conti lookup so that both values are ready for the
        ' checks below.
        C_IdGruppo = Funzioni_base.Conto_Collegato(C_Conto)
        TblInput = "select * from Conti where idconto = "
        TblInput = TblInput & C_Conto
        ' From here on, an error shows its message, and Resume Next continues with the line after
        ' the one that failed.
        On Error GoTo Err_DCBItem_SelectionChangeCommitted
        rrcd0.Open(TblInput, cn, 3, 3)
        ' When the account row is missing, C_Progetto keeps its previous value.
        If rrcd0.EOF = False Then
            C_Progetto = rrcd0.Fields("idprogetto").Value
        End If
        rrcd0.Close()
        ' And is not short-circuiting, so both IsNt calls always run.
        If IsNothing.IsNt(C_Conto) = False _
           And IsNothing.IsNt(C_IdGruppo) = False Then
            ' These two values are the inputs to IdContoLeggi below and to the later contact-list
            ' build in DataCombo2_Enter.
            Variabile_passaggio = C_Conto
            Variabile_passaggio1 = C_IdGruppo
            ' Badge accounts skip the contact-type check entirely; DataCombo2 is enabled on a
            ' white background and takes focus.
            If ValutaIdeale.F_UsaBadge(C_Conto) = True Then
                Label15.Text = "Badge"
                DataCombo2.Enabled = True
                DataCombo2.Visible = True
                DataCombo2.Visible = True
                DataCombo2.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
                DataCombo2.Focus()
                Exit Sub
            End If
            ' Controllo tipo anagrafica
            If Funzioni_leggi_conto_fornitori.IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) = False Then
                C_Contatto = 0
                Description.Enabled = True
                DataCombo2.Text = "Seleziona"
                Description.Focus()
                Exit Sub
            End If
            DataCombo2.Enabled = True
            DataCombo2.Focus()
        End If
        Exit Sub
Err_DCBItem_SelectionChangeCommitted:
        MsgBox(Err.Description)
        Resume Next
    End Sub

    Private Sub DCBitem_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcBItem.Enter
        On Error Resume Next
        ' Data must hold a valid date before Data_report is checked, and both must be valid before
        ' the account can be edited; otherwise focus is sent back to the first invalid one.
        If Len(Trim(Data.Text)) = 0 Or IsDate(Data.Text) = False Then
            Data.Focus()
        ElseIf Len(Data_report.Text) = 0 Or IsDate(Data_report.Text) = False Then
            Data_report.Focus()
        Else
            If IsNothing.IsNt(C_Conto) = False Then
                DcBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
            Else
                DcBItem.Text = "Seleziona"
            End If
            ' Selecting the whole text means the first key typed replaces it.
            DcBItem.Select(0, Len(DcBItem.Text))
        End If
    End Sub
    Private Sub DCBitem_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcBItem.KeyPress
        ' Enter (13) and Tab (9) are consumed here so that focus moves under this code's control.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            ' With no account chosen, the user still moves on to the contact combo.
            If IsNothing.IsNt(C_Conto) Then
                DataCombo2.Focus()
                Exit Sub
            End If
            ' Unlike the selection handler, the project comes from Progetto_Collegato, and the
            ' contact check uses F_UsaContatto rather than IdContoLeggi.
            C_IdGruppo = Funzioni_base.Conto_Collegato(C_Conto)
            C_Progetto = Funzioni_base.Progetto_Collegato(C_Conto)
            If IsNothing.IsNt(C_Conto) = False Then
                If ValutaIdeale.F_UsaBadge(C_Conto) = True Then
                    ' Here Label5 is set, whereas the selection handler sets Label15.
                    Label5.Text = "Badge"
                    DataCombo2.Enabled = True
                    DataCombo2.Visible = True
                    DataCombo2.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
                    DataCombo2.Focus()
                    Exit Sub
                Else
                    If ValutaIdeale.F_UsaContatto(C_Conto) = False Then
                        C_Contatto = 0
                        Description.Enabled = True
                        DataCombo2.Text = "Seleziona"
                        Description.Focus()
                        Exit Sub
                    Else
                        DataCombo2.Enabled = True
                        DataCombo2.Focus()
                    End If
                End If
            End If
        End If
    End Sub
    Private Sub DataCombo2_Leave(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataCombo2.Leave
        ' Nothing is derived until a contact is chosen.
        If IsNothing.IsNt(C_Contatto) Then Exit Sub
        If IsNothing.IsNt(C_Conto) Then C_Conto = 0
        ' For a non-badge account, the contact's registry type overwrites C_Conto and C_IdGruppo,
        ' even when an account was already chosen.
        If ValutaIdeale.F_UsaBadge(C_Conto) = False Then
            TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica, " _
            & "tipoanagrafica.TipoAnagrafe,  tipoanagrafica.IDConto, " _
            & " tipoanagrafica.idconto1,  contatti.IdContatto " _
            & " FROM contatti INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica " _
            & " where idcontatto = " & C_Contatto
            rrcd21.Open(TblInput, cn, 3, 3)
            If rrcd21.EOF = False Then
                C_Conto = rrcd21.Fields("idconto").Value
                C_IdGruppo = rrcd21.Fields("idconto1").Value
                rrcd21.Close()
                If IsNothing.IsNt(C_Conto) = False Then
                    DcBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
                End If
            Else
                rrcd21.Close()
            End If
        Else
            ' For a badge account, the lookup runs only when no account is set; it also reloads
            ' C_Progetto from the Conti row.
            If IsNothing.IsNt(C_Conto) Then
                TblInput = "SELECT tipoanagrafica.IdTipoAnagrafica, " _
                & "tipoanagrafica.TipoAnagrafe,  tipoanagrafica.IDConto, " _
                & " tipoanagrafica.idconto1,  contatti.IdContatto " _
                & " FROM contatti INNER JOIN tipoanagrafica ON contatti.IdTipoAnagrafica = tipoanagrafica.IdTipoAnagrafica " _
                & " where idcontatto = " & C_Contatto
                rrcd21.Open(TblInput, cn, 3, 3)
                If rrcd21.EOF = False Then
                    C_Conto = rrcd21.Fields("idconto").Value
                    C_IdGruppo = rrcd21.Fields("idconto1").Value
                    rrcd21.Close()
                    TblInput = "select * from Conti where idconto = "
                    TblInput = TblInput & C_Conto
                    rrcd0.Open(TblInput, cn, 3, 3)
                    rrcd0.MoveFirst()
                    C_Progetto = rrcd0.Fields("idprogetto").Value
                    rrcd0.Close()
                    If IsNothing.IsNt(C_Conto) = False Then
                        DcBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
                    End If
                Else
                    rrcd21.Close()
                End If
            End If
        End If
    End Sub
    Private Sub DataCombo2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo2.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        ' Modifier keys sit in the high word of KeyData. For example, Shift+Delete is 65536 + 46 =
        ' 65582, and 65582 \ 65536 = 1, so only a bare key gives Shift = 0.
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        If KeyCode = System.Windows.Forms.Keys.Delete And Shift = 0 Then
            C_Contatto = 0
            On Error Resume Next

            ' The lookup with contact 0 resets the displayed text after the selection is cleared.
            DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
            Exit Sub
        End If
        If KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " From contatti "
            sql = sql & vbCrLf & " where "

            ' F8 filters the list with the typed text, matching the name, the badge, or the name
            ' and badge joined by a space; the text passes through Controlla_Likestringa before it
            ' goes into the pattern.
            sql = sql & vbCrLf & " nomesocietà like '%" & Controlla_Likestringa(DataCombo2.Text) & "%' "
            sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(DataCombo2.Text) & "%' "
            sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(DataCombo2.Text) & "%' "

            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")
            On Error Resume Next

            ' After the list is reloaded, the typed filter text is replaced by the current
            ' contact's name.
            DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
        End If
        If KeyCode = System.Windows.Forms.Keys.F9 And Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " From contatti "
            ' F9 reloads every contact with no filter.
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")
            On Error Resume Next

            DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
        End If
        If KeyCode = System.Windows.Forms.Keys.F3 And Shift = 0 Then
            ' anagrafica 0 = fornitore
            Ripeti1 = True
            Id_Fornitore = False
            TreatForms.LoadForm("anagrafica", True)
            ' Hiding, rather than closing, keeps this form's fields and state for when it is shown
            ' again.
            Me.Hide()
        Else
        End If
    End Sub


    Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted
        If DataCombo2.SelectedValue Is Nothing Then Exit Sub
        On Error Resume Next
        ' The selected id becomes the contact; DataCombo2_Leave later uses it to derive the
        ' account when needed.
        C_Contatto = DataCombo2.SelectedValue
        DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
        Description.Focus()
    End Sub

    Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter
        ' When a badge is held, its holder is shown in both TestoBadge and DataCombo2.
        If IsNothing.IsNt(N_Badge) = False Then
            Id_Badge = Funzioni_leggi_conto_fornitori.F_IdBadge(N_Badge)
            TestoBadge.Text = Funzioni_leggi_conto_fornitori.F_Badge(Id_Badge) & " " & CaricaValore("contatti", "nomesocietà", "idcontatto", Id_Badge)
            DataCombo2.Text = Funzioni_leggi_conto_fornitori.F_Badge(Id_Badge) & " " & CaricaValore("contatti", "nomesocietà", "idcontatto", Id_Badge)
        Else
            TestoBadge.Text = ""
        End If
        ' For badge accounts, the text is only selected; the list is not reloaded.
        If ValutaIdeale.F_UsaBadge(C_Conto) = True Then
            DataCombo2.Select(0, Len(DataCombo2.Text))
        Else
            ' Chiamato da combo DcBItem 
            N_Badge = ""
            Id_Badge = 0
            TestoBadge.Text = ""
            If IsNothing.IsNt(C_Conto) = False And IsNothing.IsNt(C_IdGruppo) = False Then
                sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà From contatti"
                ' F_IdTipo(C_Conto) supplies the text that follows "From contatti", restricting
                ' the list to contacts that fit the account.
                sql = sql & Funzioni_leggi_conto_fornitori.F_IdTipo(C_Conto)
                sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge"
                On Error Resume Next
                CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")
                If IsNothing.IsNt(C_Contatto) = False Then
                    DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
                ElseIf IsNothing.IsNt(Id_Badge) = False Then
                    C_Contatto = Id_Badge
                    Id_Badge = 0
                End If
                If IsNothing.IsNt(C_Contatto) = False Then
                    ' This second lookup replaces the name shown above with the name followed by
                    ' the badge.
                    DataCombo2.Text = CaricaValore("contatti", "NomeSocietà + ' ' + Badge", "idcontatto", C_Contatto)
                End If
                Variabile_passaggio = C_Conto
                Variabile_passaggio1 = C_IdGruppo
                If IsNothing.IsNt(C_Conto) = False Then
                    DcBItem.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_Conto)
                End If

            Else
            End If

            With DataCombo2
                .Select(0, Len(DataCombo2.Text))
            End With
        End If
    End Sub
    Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
        If Asc(e.KeyChar) = 13 Then
            e.Handled = True
            On Error Resume Next
            ' An empty account is set to 0 before leaving for Description.
            If IsNothing.IsNt(C_Conto) Then C_Conto = 0
            Description.Focus()
        End If
    End Sub

    Private Sub Importodepositi_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Importodepositi.Enter
        If IsNothing.IsNt(Importodepositi.Text) = True Then
            ' An empty amount shows as zero, and the whole text is selected so that typing
            ' replaces it.
            Importodepositi.Text = "0,00"
        End If
        With Importodepositi
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub Importoprelievi_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Importoprelievi.Enter
        If IsNothing.IsNt(Importoprelievi.Text) = True Then
            Importoprelievi.Text = "0,00"
        End If
        With Importoprelievi
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Eurodepositi_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Eurodepositi.DoubleClick
        If IsNothing.IsNt(Importodepositi.Text) Then Exit Sub

        ' Converts the deposit amount to euro using the currency's name and the invoice date.
        ' TriState.False drops the leading zero, so 0.5 shows as ".50".
        Eurodepositi.Text = FormatNumber(CambiUtilizza.Cambio(DCValute.Text, Importodepositi.Text, DataFattura.Text), 2, TriState.False)
        Importodepositi.Text = FormatNumber(Importodepositi.Text, 2, TriState.False)
    End Sub

    Private Sub Eurodepositi_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Eurodepositi.Enter
        If IsNothing.IsNt(Importoprelievi.Text) = False And C_Valuta = 1001 Then
            Eurodepositi.Text = "0,00"
            Europrelievi.Text = Importoprelievi.Text
        End If
        If IsNothing.IsNt(Eurodepositi.Text) = True And IsNothing.IsNt(Importodepositi.Text) = False Then
            ' Adding 0 forces a numeric comparison. A balance of "-120" fills Eurodepositi with
            ' 120, which offsets it.
            If saldoeuro.Text + 0 < 0 Then
                Eurodepositi.Text = saldoeuro.Text * -1
            End If
        End If
        ' A deposit amount means this is a deposit line, so the withdrawal side is zeroed.
        If IsNothing.IsNt(Importodepositi.Text) = False Then
            Europrelievi.Text = "0,00"
            Importoprelievi.Text = "0,00"
        End If
        If IsNothing.IsNt(Importodepositi.Text) = False And C_Valuta = 1001 Then
            Europrelievi.Text = "0,00"
            Eurodepositi.Text = Importodepositi.Text
        End If
        With Eurodepositi
            .Select(0, Len(.Text))
        End With
    End Sub

    Private Sub Eurodepositi_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Eurodepositi.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            ' Non-numeric input becomes 0.00; a valid amount is formatted, and the withdrawal side
            ' is zeroed.
            If IsNumeric(Eurodepositi.Text) = True Then
                ImportoConVirgola = Eurodepositi.Text
                ControllaVirgola(ImportoConVirgola)
                Eurodepositi.Text = FormatNumber(ImportoConVirgola, 2)
                If IsNothing.IsNt(Eurodepositi.Text) = False Then
                    Europrelievi.Text = FormatNumber(0, 2)
                    Importoprelievi.Text = FormatNumber(0, 2)
                End If
            Else
                Eurodepositi.Text = FormatNumber(0, 2)
            End If

            If IsNothing.IsNt(Eurodepositi.Text) = False Then
                Europrelievi.Text = 0
                ' Errore is reset so that only a failure in this save stops the steps below.
                Errore = False
                Call Salvataggio()
                Ridimensiona()
                If Errore = True Then
                    Exit Sub
                End If
                ' Both balance fields being empty is the condition for checking projects and then
                ' closing; otherwise the form only prepares the next entry.
                If IsNothing.IsNt(saldoeuro.Text) = True And IsNothing.IsNt(saldo.Text) = True Then
                    If Controlla_primanota.Controlla_progetti(N_transizione, Sede_Passaggio, C_ProgettoRendiconto) = False Then

                        MsgBox(S_WarnCambiaBLinesPerProg)
                        ' The mismatching entry is loaded into the fields, and the account combo
                        ' is turned red (OLE &HFF) and focused so the user can change it.
                        Call Visualizza_errore()
                        On Error Resume Next
                        DcBItem.BackColor = System.Drawing.ColorTranslator.FromOle(&HFF)
                        DcBItem.Enabled = True
                        DcBItem.Focus()
                        Exit Sub
                    End If
                    Call Prepara_inserimento()
                    Me.Cursor = System.Windows.Forms.Cursors.Default

                    Call SalvaChiudi()
                    ' The form closes only when SalvaChiudi has set Chiudi.
                    If Chiudi = True Then
                        Close()
                    End If
                Else
                    Call Prepara_inserimento()
                End If

            Else
                Europrelievi.Enabled = True
                Europrelievi.Focus()
            End If
        End If
    End Sub

    Private Sub Europrelievi_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Europrelievi.DoubleClick
        ' Conversion runs only for C_Valuta above 1001 when a withdrawal amount is present; the
        ' deposit double-click checks the amount but not the currency.
        If IsNothing.IsNt(Importoprelievi.Text) = False And C_Valuta > 1001 Then

            Europrelievi.Text = FormatNumber(CambiUtilizza.Cambio(DCValute.Text, Importoprelievi.Text, DataFattura.Text), 2, TriState.False)
            Importoprelievi.Text = FormatNumber(Importoprelievi.Text, 2, TriState.False)
        End If
    End Sub
End Class
