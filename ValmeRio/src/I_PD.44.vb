' Drives the data-entry flow of a payment form, where each field commits on Enter or Tab and then
' moves focus to the next control. The two RAL amounts are normalised with ControllaVirgola, shown
' with two decimals, and summed into RALTotCPartite. The AVC/ACV fields take a date, a project,
' seats, an amount, bank charges and accounts, in that order. Choices are kept in shared fields
' (PD_ProgR, PD_SedeCom, PD_SedeAmm, PD_Conto, PD_ContoSpese) that later handlers read to refill
' combo text and to choose the next focus. F-keys reload the project and account combos from SQL
' built on the typed text.
Partial Friend Class I_PD
    Inherits System.Windows.Forms.Form
    'Variabile per eventuale numero con virgola
    Private Sub RALPagamento_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles RALPagamento.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Only Enter (13) or Tab (9) commits the field; setting Handled keeps the key out of the
        ' text box.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            On Error Resume Next
            ' A value present is passed through ControllaVirgola in the shared ImportoConVirgola
            ' field and redisplayed with two decimals; otherwise the box is set to 0,00.
            If IsNothing.IsNt(RALPagamento.Text) = False Then
                ImportoConVirgola = RALPagamento.Text
                Call ControllaVirgola(ImportoConVirgola)
                RALPagamento.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                RALPagamento.Text = "0,00"
            End If
            ' Both boxes are forced to 0,00 when IsNt reports them so that the CDbl calls below
            ' always get a number.
            If IsNothing.IsNt(RALTotaleRit.Text) = True Then RALTotaleRit.Text = "0,00"
            If IsNothing.IsNt(RALPagamento.Text) = True Then RALPagamento.Text = "0,00"
            ' With a comma-decimal culture, 200,00 in RALTotaleRit and 50,00 in RALPagamento give
            ' 250 in RALTotCPartite.
            RALTotCPartite.Text = CDbl(RALTotaleRit.Text) + 0 + CDbl(RALPagamento.Text) + 0
            ' RALTotaleRit is enabled only here, so the payment has to be committed before the
            ' withholding total can be edited.
            RALTotaleRit.Enabled = True
            RALTotaleRit.Focus()
        End If
    End Sub
    Private Sub RALTotaleEuro_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RALTotaleRit.Enter
        ' Selecting all the text on entry lets new typing replace the old amount.
        On Error Resume Next
        With RALTotaleRit
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub RALTotaleEuro_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles RALTotaleRit.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            On Error Resume Next
            eventArgs.Handled = True
            If IsNothing.IsNt(RALTotaleRit.Text) = False Then
                ImportoConVirgola = RALTotaleRit.Text
                Call ControllaVirgola(ImportoConVirgola)
                RALTotaleRit.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                RALTotaleRit.Text = "0,00"
            End If
            If IsNothing.IsNt(RALTotaleRit.Text) = True Then RALTotaleRit.Text = "0,00"
            If IsNothing.IsNt(RALPagamento.Text) = True Then RALPagamento.Text = "0,00"
            ' Repeats the same sum as the payment handler, so the total is current whichever of
            ' the two boxes was committed last.
            RALTotCPartite.Text = CDbl(RALTotaleRit.Text) + 0 + CDbl(RALPagamento.Text) + 0
            ' Focus then moves on to RALDCBItem.
            RALDCBItem.Focus()
        End If
    End Sub
    Private Sub AVCAmountInEuro_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AVCAmountInEuro.Enter
        With AVCAmountInEuro
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub AVCAmountInEuro_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AVCAmountInEuro.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            ' Text that is not numeric is left in place, selected, and keeps focus, so the user
            ' cannot move past an invalid amount.
            If IsNumeric(AVCAmountInEuro.Text) = True Then
                If IsNothing.IsNt(AVCAmountInEuro.Text) = True Then
                    AVCAmountInEuro.Focus()
                    Exit Sub
                End If
                Dim Importo As String
                Importo = AVCAmountInEuro.Text
                Call ControllaVirgola(Importo)
                AVCAmountInEuro.Text = FormatNumber(Importo, 2)
                ' The net amount starts as the gross amount; adding 0 turns the text into a number
                ' before formatting.
                ACVNettoCambiato.Text = FormatNumber(AVCAmountInEuro.Text + 0, 2)
                ' When bank charges are present they are subtracted, so 1000,00 with 12,50 of
                ' charges gives 987,50.
                If IsNothing.IsNt(ACVBankcharges.Text) = False Then ACVNettoCambiato.Text = FormatNumber(AVCAmountInEuro.Text + 0 - (ACVBankcharges.Text + 0), 2)
                If IsNothing.IsNt(AVCAmountInEuro.Text) = True Then
                    ACVIddate.Focus()
                    Exit Sub
                End If
                ' The bank-account combo is enabled only once a numeric amount has been committed.
                AVCDCBanca1.Enabled = True
                AVCDCBanca1.Focus()
            Else
                With AVCAmountInEuro
                    .Select(0, Len(.Text))
                End With
                AVCAmountInEuro.Focus()
            End If
        End If
    End Sub
    Private Sub AVCBankcharges_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ACVBankcharges.Enter
        With ACVBankcharges
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub AVCBankcharges_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ACVBankcharges.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            ' A numeric charge is formatted and the net amount is recomputed from the current
            ' gross amount, in the same way as in the amount handler.
            If IsNumeric(ACVBankcharges.Text) = True Then
                Dim Importo As String
                Importo = ACVBankcharges.Text
                Call ControllaVirgola(Importo)
                ACVBankcharges.Text = FormatNumber(Importo, 2)
                If IsNothing.IsNt(AVCAmountInEuro.Text) = False Then ACVNettoCambiato.Text = FormatNumber(AVCAmountInEuro.Text + 0, 2)
                If IsNothing.IsNt(AVCAmountInEuro.Text) = False AndAlso IsNothing.IsNt(ACVBankcharges.Text) = False Then ACVNettoCambiato.Text = FormatNumber(AVCAmountInEuro.Text + 0 - (ACVBankcharges.Text + 0), 2)
                ' When IsNt returns True for the formatted charge, focus goes to ACVDcValuta;
                ' otherwise it goes to ACVDcSpese.
                If IsNothing.IsNt(ACVBankcharges.Text) = True Then
                    ACVDcValuta.Focus()
                Else
                    ACVDcSpese.Focus()
                End If
            Else
                ' Non-numeric charges are replaced by 0,00 and focus moves to the expense account.
                ACVBankcharges.Text = FormatNumber(0, 2)
                ACVDcSpese.Focus()
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then eventArgs.Handled = True
    End Sub
    Private Sub AVCDcProgetto_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ACVDcProgetto.SelectionChangeCommitted
        ' A commit with no selected item leaves all shared state unchanged.
        If ACVDcProgetto.SelectedValue Is Nothing Then Exit Sub
        PD_ProgR = ACVDcProgetto.SelectedValue()
        ACVDcProgetto.Text = ACVDcProgetto.GetItemText(ACVDcProgetto.SelectedItem)
        ' Project ids above 10000001 carry their own seat, read with Sede_progetto; when
        ' PD_SedeAmm returns True from IsNt it falls back to Id_SedeGlobale, and both seats are
        ' shown as city names from elencosedi.
        If IsNothing.IsNt(PD_ProgR) = False And PD_ProgR > 10000001 Then
            PD_SedeCom = Sede_progetto(PD_ProgR)
            If IsNothing.IsNt(PD_SedeAmm) = True Then PD_SedeAmm = Id_SedeGlobale
            ACVComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
            ACVComboSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
            AVCCarica_Conti()
            AVCAmountInEuro.Enabled = True
            AVCAmountInEuro.ReadOnly = False
            ' UsaSedeAmm decides whether the admin-seat combo is visited before the amount.
            If UsaSedeAmm() = True Then ACVComboSedeAmm.Focus() Else AVCAmountInEuro.Focus()
        ElseIf IsNothing.IsNt(PD_ProgR) = False Then
            AVCCarica_Conti()
            ACVComboSede.Enabled = True
            ACVComboSede.BackColor = Drawing.ColorTranslator.FromOle(&H80000005)
            ACVComboSede.Focus()
            Exit Sub
        End If
    End Sub
    Private Sub AVCDcProgetto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ACVDcProgetto.Enter
        ' A project can only be entered after a valid date that ControllaDate accepts for the
        ' current project and global seat; otherwise focus returns to the date field.
        If IsDate(ACVIddate.Text) = False Then
            ACVIddate.Focus()
            Exit Sub
        End If
        If ControllaDate(CDate(ACVIddate.Text), CDate(ACVIddate.Text), PD_ProgR, Id_SedeGlobale) = False Then
            MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
            ACVIddate.Focus()
            Exit Sub
        End If
        ACVDcProgetto.Select(0, Len(ACVDcProgetto.Text))
    End Sub
    Private Sub AVCDcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ACVDcProgetto.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            ' Does the same routing as SelectionChangeCommitted for a keyboard commit, but the
            ' admin seat is filled only when PD_SedeAmm returns True from IsNt, and the accounts
            ' are not reloaded here.
            If IsNothing.IsNt(PD_ProgR) = False And PD_ProgR > 10000001 Then
                PD_SedeCom = Sede_progetto(PD_ProgR)
                If IsNothing.IsNt(PD_SedeCom) = False Then
                    ACVComboSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
                    If IsNothing.IsNt(PD_SedeAmm) = True Then
                        PD_SedeAmm = Id_SedeGlobale
                        If IsNothing.IsNt(PD_SedeAmm) = False Then
                            ACVComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
                        End If
                    End If
                End If
                AVCAmountInEuro.Enabled = True
                AVCAmountInEuro.ReadOnly = False
                If UsaSedeAmm() = True Then ACVComboSedeAmm.Focus() Else AVCAmountInEuro.Focus()
            ElseIf IsNothing.IsNt(PD_ProgR) = False Then
                ACVComboSede.Enabled = True
                ACVComboSede.BackColor = Drawing.ColorTranslator.FromOle(&H80000005)
                ACVComboSede.Focus()
                Exit Sub
            End If
        End If
    End Sub
    Private Sub AVCDcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ACVDcProgetto.KeyUp
        ' Shift + 0 is 0 only when Shift is False, because True converts to -1, so Shift+F8 and
        ' Shift+F9 are ignored.
        If eventArgs.KeyCode = Keys.F8 And eventArgs.Shift + 0 = 0 Then
            sql = "Select id,titolobreve FROM progetti"
            sql = sql & vbCrLf & " where "
            ' F8 loads only projects whose short title contains the typed text, passed through
            ' Controlla_Likestringa, and that are not closed (chiuso 0 or null).
            sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(ACVDcProgetto.Text) & "%' "
            sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
            CaricaCB(ACVDcProgetto, sql, "TitoloBreve", "id")
            On Error Resume Next
            ' After the reload the combo text is reset to the title of the project already held in
            ' PD_ProgR.
            ACVDcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
            With ACVDcProgetto
                .Select(0, Len(.Text))
            End With
        End If
        ' F9 loads every project, closed ones included, ordered by short title.
        If eventArgs.KeyCode = Keys.F9 And eventArgs.Shift + 0 = 0 Then
            sql = "Select id,titolobreve FROM progetti"
            sql = sql & vbCrLf & "    order by titolobreve"
            CaricaCB(ACVDcProgetto, sql, "TitoloBreve", "id")
            On Error Resume Next
            ACVDcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", PD_ProgR)
            With ACVDcProgetto
                .Select(0, Len(.Text))
            End With
        End If
    End Sub
    Private Sub AVCDcProgetto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ACVDcProgetto.Leave
        ' Leaving the project combo reloads both account lists, so they always follow the last
        ' project chosen.
        AVCCarica_Conti()
        AVCCarica_Conti_C_spese()
    End Sub
    Private Sub AVCDCBanca1_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AVCDCBanca1.SelectionChangeCommitted
        If AVCDCBanca1.SelectedValue Is Nothing Then Exit Sub
        ' The account id is kept in PD_Conto, and focus jumps straight to the bank charges.
        PD_Conto = AVCDCBanca1.SelectedValue()
        AVCDCBanca1.Text = AVCDCBanca1.GetItemText(AVCDCBanca1.SelectedItem)
        ACVBankcharges.Focus()
    End Sub
    Private Sub AVCDCBanca1_Enter(ByVal sender As Object, ByVal e As EventArgs) Handles AVCDCBanca1.Enter
        ' On entry the combo shows the stored account as name plus report code, the same text the
        ' queries below build.
        If IsNothing.IsNt(PD_Conto) = False Then AVCDCBanca1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Conto)
        With AVCDCBanca1
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub AVCDCBanca1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles AVCDCBanca1.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            ' Enter or Tab moves on only once an account is stored; otherwise focus stays on the
            ' combo.
            If IsNothing.IsNt(PD_Conto) = False Then
                ACVBankcharges.Focus()
            End If
        End If
    End Sub
    Private Sub AVCDCBanca1_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles AVCDCBanca1.KeyUp
        If e.KeyCode = Keys.F7 And e.Shift + 0 = 0 Then
            ' F7 fills the combo from the query returned by StringaBancaHq(1).
            sql = StringaBancaHq(1)
            CaricaCB(AVCDCBanCa1, sql, "NomeConto", "idconto")
            On Error Resume Next
            If IsNothing.IsNt(PD_Conto) = False Then AVCDCBanca1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Conto)
        End If
        'conti cassa
        If e.KeyCode = Keys.F8 And e.Shift + 0 = 0 Then
            sql = "select "
            sql = sql & vbCrLf & " conti.IdConto, "
            sql = sql & vbCrLf & " conti.NomeConto+ ' ' +  conti.contoreport as nomeconto"
            sql = sql & vbCrLf & " from conti "
            sql = sql & vbCrLf & " where "
            ' F8 limits the accounts to IdMastro 3 with an IdGruppi matching the pattern
            ' 'C.IV.%1', then keeps those whose name, report code or combined text contains the
            ' typed text.
            sql = sql & vbCrLf & " IdMastro = 3 and IdGruppi like 'C.IV.%1' "


            sql = sql & vbCrLf & " AND (nomeconto like '%" & Controlla_Likestringa(AVCDCBanca1.Text) & "%' "
            sql = sql & vbCrLf & " or Contoreport like '%" & Controlla_Likestringa(AVCDCBanca1.Text) & "%' "
            sql = sql & vbCrLf & " or conti.NomeConto+ ' ' +  conti.contoreport like '%" & Controlla_Likestringa(AVCDCBanca1.Text) & "%') "
            sql = sql & vbCrLf & " ORDER BY conti.NomeConto+ ' ' +  conti.contoreport"
            ' This branch loads the list through CaricaCB2, while the F7 and F9 branches use
            ' CaricaCB.
            CaricaCB2(AVCDCBanca1, sql, "nomeconto", "idconto")
            On Error Resume Next
            If IsNothing.IsNt(PD_Conto) = False Then AVCDCBanca1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Conto)
        End If
        If e.KeyCode = Keys.F9 And e.Shift + 0 = 0 Then
            sql = "select "
            sql = sql & vbCrLf & " conti.IdConto, "
            sql = sql & vbCrLf & " conti.NomeConto+ ' ' +  conti.contoreport as nomeconto"
            sql = sql & vbCrLf & " from conti "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & "( "
            ' F9 wraps the condition from StringaFinCashItalia in parentheses and, when
            ' F_ContoInvii gives a value, ORs in that single account.
            sql = sql & vbCrLf & StringaFinCashItalia()
            If IsNothing.IsNt(F_ContoInvii) = False Then sql = sql & " or conti.idconto = " & F_ContoInvii()
            sql = sql & ")  "
            sql = sql & vbCrLf & " ORDER BY  conti.NomeConto+ ' ' +  conti.contoreport "
            CaricaCB(AVCDCBanCa1, sql, "NomeConto", "idconto")

            On Error Resume Next
            ' Each reload ends by putting back the text of the account already chosen, so the
            ' stored choice stays visible.
            If IsNothing.IsNt(PD_Conto) = False Then AVCDCBanca1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_Conto)
        End If
    End Sub
    Private Sub AVCDcSpese_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ACVDcSpese.Leave
        If IsNothing.IsNt(PD_ContoSpese) = False Then
            ' Leaving the expense account opens Scegli_Badge on its contacts list when F_UsaBadge
            ' returns True for that account.
            If F_UsaBadge(PD_ContoSpese) = True Then
                Scegli_Badge.Visible = True
                Scegli_Badge.DCContatti.Focus()
            End If
        End If
    End Sub
    Private Sub AVCComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ACVComboSede.Enter
        ' With a project above 10000001 the seat comes from the project, so this combo is skipped
        ' and focus moves on; otherwise its text is selected for editing.
        If IsNothing.IsNt(PD_ProgR) = False And PD_ProgR > 10000001 Then
            PD_SedeCom = Sede_progetto(PD_ProgR)
            If IsNothing.IsNt(PD_SedeAmm) = True Then PD_SedeAmm = Id_SedeGlobale
            ACVComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
            If UsaSedeAmm() = True Then ACVComboSedeAmm.Focus() Else AVCAmountInEuro.Focus()
        Else
            With ACVComboSede
                .Select(0, Len(.Text))
            End With
        End If
    End Sub
    Private Sub AVCComboSede_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ACVComboSede.SelectionChangeCommitted
        If ACVComboSede.SelectedValue Is Nothing Then Exit Sub
        PD_SedeCom = ACVComboSede.SelectedValue()
        ACVComboSede.Text = ACVComboSede.GetItemText(ACVComboSede.SelectedItem)
        ' The displayed text is replaced by the city that elencosedi holds for the chosen id.
        ACVComboSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
        If IsNothing.IsNt(PD_SedeAmm) = True Then PD_SedeAmm = Id_SedeGlobale
        ACVComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
        ' When the admin seat is not used, the amount is enabled here, since this is the last step
        ' before it.
        If UsaSedeAmm() = True Then
            ACVComboSedeAmm.Focus()
        Else
            AVCAmountInEuro.Enabled = True
            AVCAmountInEuro.ReadOnly = False
            AVCAmountInEuro.Focus()
        End If
    End Sub
    Private Sub AVCComboSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ACVComboSede.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            ' A keyboard commit keeps the seat already stored and only refreshes its city text; it
            ' does not read a new value from the combo.
            If IsNothing.IsNt(PD_SedeCom) = False Then ACVComboSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)
            If IsNothing.IsNt(PD_SedeAmm) = True Then PD_SedeAmm = Id_SedeGlobale
            ACVComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
            If UsaSedeAmm() = True Then
                ACVComboSedeAmm.Focus()
            Else
                AVCAmountInEuro.Enabled = True
                AVCAmountInEuro.ReadOnly = False
                AVCAmountInEuro.Focus()
            End If
        End If
    End Sub
End Class
