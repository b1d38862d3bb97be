' Event handlers for a pay-slip entry form that keeps its working lines in a per-computer table
' named TempLggBusta plus NomePc, reached through the shared connection cn and the shared sql
' string. The Enter key moves focus along a chain: entry date, slip date, employee combo, project,
' then currency. Each step writes its choice into shared variables such as C_Contatto, C_Valuta,
' C_ProgettoRendiconto and C_SedeCompetenza, and may update the temp table to match. The delete,
' reset and currency handlers then call BPNRidimensiona and BPNCalcola_balance so the grid and
' balance follow the table's contents.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Friend Class BustePagaHQ
    Inherits System.Windows.Forms.Form

    Private Sub BPNCommand3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPNCommand3.Click
        ' The comparison reads as (Value = 1) = False, so the handler stops for any row whose
        ' Ordine cell is not 1, and only those rows can be deleted.
        If DGBustaPaga.Rows(DGBustaPaga.CurrentRow.Index).Cells("Ordine").Value = 1 = False Then
            MsgBox("Si possono modificare solo le Budget Lines dell'emolumento !!!")
            Exit Sub
        End If
        ' The first visible row and the current row index are stored in the shared PosStart1 and
        ' PosDgv1 before the user is asked to confirm.
        PosStart1 = DGBustaPaga.FirstDisplayedScrollingRowIndex
        PosDgv1 = 0
        PosDgv1 = DGBustaPaga.CurrentRow.Index
        Dim risp As Integer
        risp = MsgBox(S_SicuroCancella, vbQuestion + vbYesNo)
        If risp = vbNo Then Exit Sub
        If IsNt(DGBustaPaga.Rows.Count) Then Exit Sub
        ' From here on, a failed delete is ignored and the grid refresh and balance recalculation
        ' still run.
        On Error Resume Next
        ' The delete is keyed on the shared C_riga, not on the grid row just checked, and removes
        ' every temp row whose idtransazione equals it.
        sql = "delete  from TempLggBusta" & NomePc & " where idtransazione=" & C_riga
        cn.Execute(sql)
        On Error Resume Next
        BPNRidimensiona()
        BPNCalcola_balance()
    End Sub
    Private Sub BPNCommand4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPNCommand4.Click
        ' Resetting the supplier and site ids and closing a loaded Partitario form run under On
        ' Error Resume Next, so a failure in any of them does not stop this form from closing.
        On Error Resume Next
        Id_Fornitore = 0
        C_SedeCompetenza = 0
        If TreatForms.IsLd("Partitario") Then
            Partitario.Close()
        End If
        Me.Close()
    End Sub
    Private Sub BPNCommand5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPNCommand5.Click
        Me.Cursor = Cursors.Default
        ' The delete has no WHERE clause, so it empties this computer's whole temp table. It runs
        ' before On Error Resume Next, so a database error here stops the handler before any field
        ' is reset.
        sql = "delete  from TempLggBusta" & NomePc
        cn.Execute(sql)

        On Error Resume Next
        Nrmov.Text = ""
        ' The account, contact, project and site ids are all set to 0, and the texts below are
        ' reloaded from those ids. The sede and project combos therefore show whatever
        ' CaricaValore returns for id 0.
        C_Conto = 0
        C_Contatto = 0
        C_ProgettoRendiconto = 0
        C_SedeCompetenza = 0
        BPNDcValuta.Text = CaricaValore("valute", _
                           "descrizione", "id", _
                           C_Valuta)
        BPNField.Text = CaricaValore("elencosedi", _
                           "città", "idsede", _
                           C_SedeAmm)

        BPNComboSede.Text = CaricaValore("elencosedi", _
                           "città", "idsede", _
                           C_SedeCompetenza)
        BPNDcProgetto.Text = CaricaValore("progetti", _
                           "titolobreve", "id", _
                           C_ProgettoRendiconto)
        N_Badge = ""
        BPNRidimensiona()
        BPNCalcola_balance()
        BPNDcProgetto.Enabled = True
        BPNDipendente.Focus()
        BPNFrame2.Enabled = True
        DGBustaPaga.Visible = True
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub BPNData_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPNData.Enter
        Dim BPNDataEnter As System.Windows.Forms.TextBox = BPNData
        ' Selecting the whole text on entry lets the user's first keystroke replace the old date.
        BPNDataEnter.Select(0, Len(BPNDataEnter.Text))
        BPNDataEnter = Nothing
    End Sub
    Private Sub BPNData_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPNData.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim risp As Boolean
        ' Key code 13 is Enter; marking it handled stops the default beep or newline.
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            Dim bpndateLicenziato As String
            bpndateLicenziato = BPNData.Text
            ' Formatta_data receives the local copy and reports success in risp. On failure the
            ' text is reselected and focus stays here.
            Formatta_data(bpndateLicenziato, risp)
            If risp = False Then
                Dim BPNDataEnter As System.Windows.Forms.TextBox = BPNData
                BPNDataEnter.Select(0, Len(BPNDataEnter.Text))
                BPNDataEnter = Nothing
                Exit Sub
            End If
            BPNData.Text = bpndateLicenziato
            ' An empty slip date defaults to the entry date just accepted.
            If IsNt(BPNDataBusta.Text) Then
                BPNDataBusta.Text = bpndateLicenziato
            End If
            ' The date check against project and site is skipped when no project is set, so focus
            ' simply moves on.
            If IsNt(C_ProgettoRendiconto) = False Then
                If ControllaDate(BPNData.Text, _
                    BPNDataBusta.Text, _
                    C_ProgettoRendiconto, _
                    Id_SedeGlobale) = False Then
                    MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                    BPNData.Focus()
                    Exit Sub
                End If
            End If
            BPNDataBusta.Focus()
        End If
    End Sub
    Private Sub BPNData_report_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPNDataBusta.Enter
        On Error Resume Next
        If IsDate(BPNData.Text) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            BPNData.Focus()
            Exit Sub
        End If

        ' On entering the slip-date box the entry date is checked again, passed as both dates, so
        ' the user cannot reach this field with a date the project rejects.
        If ControllaDate(CDate(BPNData.Text), _
                CDate(BPNData.Text), _
                C_ProgettoRendiconto, _
                Id_SedeGlobale) = False Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            BPNData.Focus()
            Exit Sub
        End If

        ' A slip date that is not a valid date or still equals today is replaced by the entry
        ' date.
        If Not (IsDate(BPNDataBusta.Text)) Or CDate(BPNDataBusta.Text) = Today Then
            BPNDataBusta.Text = BPNData.Text
        End If

        Dim BPNDataBuEnter As System.Windows.Forms.TextBox = BPNDataBusta
        BPNDataBuEnter.Select(0, Len(BPNDataBuEnter.Text))
        BPNDataBuEnter = Nothing
    End Sub
    Private Sub BPNData_report_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BPNDataBusta.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        Dim risp As Boolean
        If KeyAscii = 13 Then
            eventArgs.Handled = True
            Dim BPNDataBustaLicenziato As String
            BPNDataBustaLicenziato = BPNDataBusta.Text
            Formatta_data(BPNDataBustaLicenziato, risp)
            If risp = False Then
                BPNDataBusta.Focus()
                Exit Sub
            End If
            BPNDataBusta.Text = BPNDataBustaLicenziato
            ' A rejected date pair sends focus back to the entry date, not to this box.
            If ControllaDate(CDate(BPNData.Text), _
                    CDate(BPNDataBusta.Text), _
                    C_ProgettoRendiconto, _
                    Id_SedeGlobale) = False Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                BPNData.Focus()
                Exit Sub
            End If
            ' Unlike ControllaDate, a failure here only warns; the form still unlocks the frame
            ' and grid below.
            If DataValiditaProgetto(CDate(BPNDataBusta.Text), _
                                    C_ProgettoRendiconto) = False Then
                MsgBox(S_NonElDate, MsgBoxStyle.Critical)
            End If
            ' The detail frame and grid become usable only after the slip date has passed
            ' ControllaDate.
            BPNFrame2.Enabled = True
            DGBustaPaga.Visible = True
            BPNDipendente.Focus()
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub
    Private Sub BPNDipendente_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles BPNDipendente.KeyUp
        Dim KeyCode As Integer = eventArgs.KeyCode
        ' Shift is a Boolean, so CInt gives -1 when Shift is held and 0 otherwise. Each function
        ' key below acts only without Shift.
        Dim Shift As Integer = CInt(eventArgs.Shift)
        ' F7 loads every contact, F8 only those whose name, badge or name plus badge contains the
        ' typed text, and F9 a fixed set of registry types.
        If KeyCode = System.Windows.Forms.Keys.F7 And Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " From contatti "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            CaricaCB2(BPNDipendente, sql, "nomesocietà", "idcontatto")
            On Error Resume Next
            BPNDipendente.Text = CaricaValore("contatti", _
                               "nomesocietà", "idcontatto", _
                                C_Contatto)
        End If
        If KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & " IdContatto, "
            sql = sql & vbCrLf & " NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & " From contatti "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & " nomesocietà like '%" & Controlla_Likestringa(BPNDipendente.Text) & "%' "
            sql = sql & vbCrLf & " or badge like '%" & Controlla_Likestringa(BPNDipendente.Text) & "%' "
            sql = sql & vbCrLf & " or NomeSocietà + ' ' + Badge like '%" & Controlla_Likestringa(BPNDipendente.Text) & "%' "
            sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
            CaricaCB2(BPNDipendente, sql, "nomesocietà", "idcontatto")
            On Error Resume Next
            BPNDipendente.Text = CaricaValore("contatti", _
                               "nomesocietà", "idcontatto", _
                                C_Contatto)
        End If
        If KeyCode = System.Windows.Forms.Keys.F9 And Shift = 0 Then
            sql = "SELECT  "
            sql = sql & vbCrLf & "IdContatto"
            sql = sql & vbCrLf & ", NomeSocietà + ' ' + Badge as nomesocietà "
            sql = sql & vbCrLf & "From "
            sql = sql & vbCrLf & "contatti "
            sql = sql & vbCrLf & "WHERE "
            ' CheckLoco picks the type filter: type 7 when checked, otherwise types 4, 5, 19 or
            ' 20.
            If CheckLoco.Checked = True Then
                sql = sql & vbCrLf & "IdTipoAnagrafica = 7"
            Else
                sql = sql & vbCrLf & "IdTipoAnagrafica = 4 OR IdTipoAnagrafica = 5 OR IdTipoAnagrafica = 19 OR IdTipoAnagrafica = 20"
            End If
            sql = sql & vbCrLf & "ORDER BY NomeSocietà + ' ' + Badge"
            CaricaCB2(BPNDipendente, sql, "nomesocietà", "idcontatto")
            ' Any error from this first lookup is not trapped. The second lookup runs under On
            ' Error Resume Next and replaces the text with the name column alone; if it fails, the
            ' name-plus-badge text stays.
            BPNDipendente.Text = CaricaValore("contatti", _
                              "NomeSocietà + ' ' + Badge", "idcontatto", _
                               C_Contatto)
            On Error Resume Next
            BPNDipendente.Text = CaricaValore("contatti", _
                               "nomesocietà", "idcontatto", _
                                C_Contatto)
        End If
        ' Only F3 leaves this form: it flags Ripeti, clears the supplier id, opens the anagrafica
        ' form and hides this one. Any other key ends the handler here.
        If KeyCode = System.Windows.Forms.Keys.F3 And Shift = 0 Then
            Ripeti = True
            Id_Fornitore = 0
            TreatForms.LoadForm("anagrafica", True)
            Me.Hide()
        Else
            Exit Sub
        End If
    End Sub
    Private Sub BPNDipendente_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles BPNDipendente.SelectionChangeCommitted

        If BPNDipendente.SelectedValue Is Nothing Then Exit Sub
        On Error Resume Next
        C_Contatto = CDbl(BPNDipendente.SelectedValue)
        BPNDipendente.Text = BPNDipendente.GetItemText(BPNDipendente.SelectedItem)

        C_TipoAnagrafica = F_IdTipoAnagrafica(C_Contatto)
        ' Only temp rows with IdTipoR = 0 are assigned the chosen contact; other rows keep their
        ' IdContatto.
        sql = "update TempLggBusta" & NomePc _
            & " set IdContatto = " + CStr(C_Contatto) _
            & " WHERE IdTipoR =0"
        cn.Execute(sql)

        NomeDip = CaricaValore("Contatti", "NomeSocietà", "IdContatto", C_Contatto)
        NomeDip = Apostrofo(NomeDip)
        NomeDip = NomeDip & " " & BPNDataBusta.Text
        ' NomeDip is the contact name, passed through Apostrofo, plus the slip date, cut to 55
        ' characters. A 50-character name plus a space and a 10-character date makes 61
        ' characters, so the date is cut to its first 4.
        NomeDip = Trim(Microsoft.VisualBasic.Left(NomeDip, 55))
        BPNCaricaDcBitem()

        BPNDcProgetto.Focus()
    End Sub
    Private Sub BPNDipendente_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPNDipendente.Enter
        On Error Resume Next
        ' When F_UsaBadge accepts the account, the list is left as is and only the text is
        ' selected. Otherwise, if an account is set, the list is reloaded with the clause from
        ' F_IdTipo and the current contact redisplayed.
        If F_UsaBadge(C_Conto) Then
            BPNDipendente.Select(0, Len(BPNDipendente.Text))
        Else
            If IsNt(C_Conto) = False Then
                sql = "SELECT  IdContatto, NomeSocietà + ' ' + Badge as nomesocietà From contatti"
                sql = sql & F_IdTipo(C_Conto)
                sql = sql & vbCrLf & " ORDER BY NomeSocietà + ' ' + Badge"
                On Error Resume Next
                CaricaCB2(BPNDipendente, sql, "nomesocietà", "idcontatto")
                If IsNt(C_Contatto) = False Then
                    BPNDipendente.Text = CaricaValore("contatti", _
                                       "NomeSocietà + ' ' + Badge", "idcontatto", _
                                       C_Contatto)
                End If
                ' The account id is copied into Variabile_passaggio only when the list is rebuilt.
                Variabile_passaggio = C_Conto
            Else
            End If
            Dim BPNDipendenteNt As System.Windows.Forms.ComboBox = BPNDipendente
            BPNDipendente.Select(0, Len(BPNDipendente.Text))
            BPNDipendenteNt = Nothing
        End If
    End Sub
    Private Sub BPNDipendente_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles BPNDipendente.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)

        If KeyAscii = 13 Then
            e.Handled = True
            On Error Resume Next
            ' On Enter, an account for which IsNt holds is set to 0 before focus moves to the
            ' project combo.
            If IsNt(C_Conto) Then
                C_Conto = 0
            End If
            BPNDcProgetto.Focus()
        End If
    End Sub

    Private Sub BPNDcValuta_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) _
        Handles BPNDcValuta.SelectionChangeCommitted

        If BPNDcValuta.SelectedValue Is Nothing Then Exit Sub
        ' Any error, including a non-numeric SelectedValue, jumps to the label and skips the
        ' update and focus change.
        On Error GoTo ERR_Renamed

        C_Valuta = CDbl(BPNDcValuta.SelectedValue)
        BPNDcValuta.Text = BPNDcValuta.GetItemText(BPNDcValuta.SelectedItem)
        ' The update has no WHERE clause, so every temp row takes the new currency.
        cn.Execute("update TempLggBusta" & NomePc & " set idValuta = " & C_Valuta)

        If IsNt(C_Valuta) = False Then
            Button1.Focus()
        End If

ERR_Renamed:
    End Sub
    Private Sub BPNDcValuta_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BPNDcValuta.Enter

        ' This block runs only for a set project id above 10000001; for 10000001 itself nothing is
        ' reloaded and only the cursor is reset.
        If IsNt(C_ProgettoRendiconto) = False _
            And C_ProgettoRendiconto > 10000001 Then
            Me.Cursor = Cursors.Default
            On Error Resume Next
            '** Identifica sede se exist progetto rendiconto imputato
            C_SedeCompetenza = Sede_progetto(C_ProgettoRendiconto)
            ' The project's site fills both the competence site and the site used for currency.
            ' The administrative site is only filled when it is still empty, so an existing
            ' C_SedeAmm is kept.
            C_IdentificaSedePerValuta = Sede_progetto(C_ProgettoRendiconto)
            '** in C_SedeAmm ripristino ID sede
            If IsNt(C_SedeCompetenza) = False Then
                If IsNt(C_SedeAmm) Then
                    C_SedeAmm = C_SedeCompetenza
                End If

            End If
            BPNDcValuta.Text = CaricaValore("valute", _
                               "descrizione", "id", _
                               C_Valuta)

            BPNField.Text = CaricaValore("elencosedi", _
                                "città", "idsede", _
                                C_SedeAmm)
            BPNComboSede.Text = CaricaValore("elencosedi", _
                            "città", "idsede", _
                            C_SedeCompetenza)
            BPNDipendente.Text = CaricaValore("contatti", _
                           "NomeSocietà + ' ' + Badge", "idcontatto", _
                            C_Contatto)

            Dim BPNDcValutaEnter As System.Windows.Forms.ComboBox = BPNDcValuta
            BPNDcValutaEnter.Select(0, Len(BPNDcValutaEnter.Text))
            BPNDcValutaEnter = Nothing
        End If
        Me.Cursor = Cursors.Default
    End Sub
    Private Sub BPNDcValuta_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles BPNDcValuta.KeyPress
        Dim KeyAscii As Short = Asc(e.KeyChar)
        If KeyAscii = 13 Then
            e.Handled = True
            ' The empty Then branch skips the update when the currency is unset or not numeric.
            ' BPNRidimensiona, BPNCalcolaPrezzo and BPNCalcola_balance run either way.
            If IsNt(C_Valuta) Or Not (IsNumeric(C_Valuta)) Then
            Else
                cn.Execute("update TempLggBusta" & NomePc & " set idValuta = " & C_Valuta)
                If IsNt(C_Valuta) = False Then
                    Button1.Focus()
                End If
            End If
            BPNRidimensiona()
            BPNCalcolaPrezzo()
            BPNCalcola_balance()
        End If
    End Sub

End Class
