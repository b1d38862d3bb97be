' Drives keyboard entry of a funds transfer on the I_PD form. In the handled fields, Enter or Tab
' checks or formats the value and moves focus along a set chain: date, project, sites,
' description, currency, amounts, then bank account. F7, F8 and F9 reload the bank and expense
' account lists. Choices are kept in shared values such as PD_ProgR, PD_SedeCom, PD_SedeAmm,
' PD_Val, PD_ContoSpese and PD_ContoBanca, which later handlers read to choose defaults and the
' next field. Currency 1001 lets the gross amount stand for the amount in currency; other
' currencies go through the exchange rate and charges in both currencies, and the handlers derive
' net amounts, charges and rate from one another.
Imports VB = Microsoft.VisualBasic
Partial Friend Class I_PD
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each function key reloads the bank combo only while Shift is not held: F7 from
    ''' StringaBancaHq(1), F8 by searching the typed text, F9 from StringaBancaLoco(0, 1).
    ''' Afterwards the combo text is set back to the chosen bank account, if there is one.
    ''' </summary>
    Private Sub TRDCBanca1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TRDCBanca1.KeyUp
        If e.KeyCode = Keys.F7 And e.Shift = False Then
            sql = StringaBancaHq(1)
            CaricaCB(TRDCBanca1, sql, "NomeConto", "idconto")
            ' From here to the end of the handler, runtime errors are passed over, so a failing
            ' lookup leaves the combo text as the load left it.
            On Error Resume Next
            If IsNt(PD_ContoBanca) = False Then
                ' The shown text is the account name joined to its report name with a space, the
                ' same expression the F8 query sorts and searches on.
                TRDCBanca1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoBanca)
            End If
        End If

        If e.KeyCode = Keys.F8 And e.Shift = False Then
            sql = "select "
            sql = sql & vbCrLf & " conti.IdConto, "
            sql = sql & vbCrLf & " conti.NomeConto+ ' ' +  conti.contoreport as nomeconto"
            sql = sql & vbCrLf & " from conti "
            sql = sql & vbCrLf & " where "
            ' The typed text goes through Controlla_Likestringa before it is placed between %
            ' signs. It then matches the account name, the report name or both joined, within the
            ' fixed IdMastro and IdGruppi filter.
            sql = sql & vbCrLf & " IdMastro = 3 and IdGruppi like 'C.IV.%1' "
            sql = sql & vbCrLf & " AND (nomeconto like '%" & Controlla_Likestringa(TRDCBanca1.Text) & "%' "
            sql = sql & vbCrLf & " or Contoreport like '%" & Controlla_Likestringa(TRDCBanca1.Text) & "%' "
            sql = sql & vbCrLf & " or conti.NomeConto+ ' ' +  conti.contoreport like '%" & Controlla_Likestringa(TRDCBanca1.Text) & "%') "
            sql = sql & vbCrLf & " ORDER BY conti.NomeConto+ ' ' +  conti.contoreport"
            ' The search results are loaded with CaricaCB2, while the F7 and F9 lists use
            ' CaricaCB.
            CaricaCB2(TRDCBanca1, sql, "nomeconto", "idconto")
            On Error Resume Next
            If IsNt(PD_ContoBanca) = False Then
                TRDCBanca1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoBanca)
            End If
        End If


        If e.KeyCode = Keys.F9 And e.Shift = False Then
            sql = "select "
            sql = sql & vbCrLf & " conti.IdConto, "
            sql = sql & vbCrLf & " conti.NomeConto+ ' ' +  conti.contoreport as nomeconto"
            sql = sql & vbCrLf & " from conti "
            sql = sql & vbCrLf & " where "
            sql = sql & vbCrLf & "( "
            sql = sql & vbCrLf & StringaFinCashItalia()
            If IsNt(F_ContoInvii()) = False Then
                sql = sql & " or conti.idconto = " & F_ContoInvii()
            End If
            sql = sql & ")  "
            sql = sql & vbCrLf & " ORDER BY  conti.NomeConto+ ' ' +  conti.contoreport "
            ' The list that F9 loads into the combo is the one StringaBancaLoco(0, 1) returns.
            sql = StringaBancaLoco(0, 1)
            CaricaCB(TRDCBanca1, sql, "NomeConto", "idconto")
            On Error Resume Next
            If IsNt(PD_ContoBanca) = False Then
                TRDCBanca1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoBanca)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Runs only when the user commits a choice. It stores the expense account, then uses
    ''' F_UsaBadge to decide whether a contact must be picked before TRCommand1 is offered.
    ''' </summary>
    Private Sub TRDcSpese_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles TRDcSpese.SelectionChangeCommitted
        If TRDcSpese.SelectedValue Is Nothing Then
            Exit Sub
        Else
            PD_ContoSpese = TRDcSpese.SelectedValue
            TRDcSpese.Text = TRDcSpese.GetItemText(TRDcSpese.SelectedItem)
            If IsNt(PD_ContoSpese) = False Then
                If F_UsaBadge(PD_ContoSpese) = True Then
                    ' The contact combo is enabled here and not in the KeyPress path, which only
                    ' moves focus to it.
                    TRDcContatto.Enabled = True
                    TRDcContatto.Focus()
                Else
                    TRCommand1.Enabled = True
                    TRCommand1.Focus()
                End If
            End If
        End If
    End Sub


    ''' <summary>
    ''' F7, F8 and F9 all reload the expense list the same way, through TRCarica_Conti_spese.
    ''' </summary>
    Private Sub TRDcSpese_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TRDcSpese.KeyUp
        If e.KeyCode = Keys.F7 And e.Shift = False Then
            TRCarica_Conti_spese()
        End If
        If e.KeyCode = Keys.F8 And e.Shift = False Then
            TRCarica_Conti_spese()
        End If
        If e.KeyCode = Keys.F9 And e.Shift = False Then
            TRCarica_Conti_spese()
        End If
    End Sub
    Private Sub TRDcSpese_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TRDcSpese.KeyPress
        ' Enter or Tab moves on only once an expense account is stored. Otherwise the key goes
        ' through to the combo unhandled.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then ' you pressed enter
            If IsNt(PD_ContoSpese) = False Then
                e.Handled = True
                If F_UsaBadge(PD_ContoSpese) = True Then
                    TRDcContatto.Focus()
                Else
                    TRCommand1.Enabled = True
                    TRCommand1.Focus()
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Stores the commercial site. If no administrative site is set yet, it defaults to
    ''' Id_SedeGlobale and shows that site's city. UsaSedeAmm decides whether the user must next
    ''' confirm the administrative site or goes on to the description.
    ''' </summary>
    Private Sub TRComboSede_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TRComboSede.SelectionChangeCommitted
        If TRComboSede.SelectedValue Is Nothing Then
            Exit Sub
        Else
            PD_SedeCom = TRComboSede.SelectedValue
            TRComboSede.Text = TRComboSede.GetItemText(TRComboSede.SelectedItem)
            If IsNt(PD_SedeAmm) = True Then
                PD_SedeAmm = Id_SedeGlobale
                TRDCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
            End If
            If UsaSedeAmm() = True Then
                TRDCSedeAmm.Focus()
            Else
                TRDescrizione.Focus()
            End If
        End If
    End Sub
    Private Sub TRComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TRComboSede.Enter
        Me.Cursor = Cursors.Default
        ' With a project number above 10000001, the commercial site comes from the project via
        ' Sede_progetto and focus jumps past the description to the currency. Otherwise the site
        ' text is selected so typing replaces it.
        If IsNt(PD_ProgR) = False And PD_ProgR > 10000001 Then

            PD_SedeCom = Sede_progetto(PD_ProgR)
            TRComboSede.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeCom)

            If IsNt(PD_SedeAmm) = True Then
                PD_SedeAmm = Id_SedeGlobale
                TRDCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
            End If

            If UsaSedeAmm() = True Then
                TRDCSedeAmm.Focus()
            Else
                TRDCValute.Focus()
            End If
        Else
            With TRComboSede
                .Select(0, Len(.Text))
            End With
        End If
    End Sub
    Private Sub TRComboSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TRComboSede.KeyPress
        ' Enter or Tab is always consumed here. Focus moves on only when a commercial site is
        ' stored.
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            e.Handled = True
            If IsNt(PD_SedeAmm) = True Then
                PD_SedeAmm = Id_SedeGlobale
                TRDCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
            End If
            If IsNt(PD_SedeCom) = False Then
                ' Refreshes the administrative site's city text from PD_SedeAmm before moving on,
                ' whether or not it was just defaulted above.
                TRDCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
                If UsaSedeAmm() = True Then
                    TRDCSedeAmm.Focus()
                Else
                    TRDescrizione.Focus()
                End If
            End If
        End If
    End Sub
    Private Sub TRDCSedeAmm_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TRDCSedeAmm.SelectionChangeCommitted
        If TRDCSedeAmm.SelectedValue Is Nothing Then
            Exit Sub
        Else
            ' A committed choice overrides the default administrative site set by the commercial
            ' site handlers.
            PD_SedeAmm = TRDCSedeAmm.SelectedValue
            TRDCSedeAmm.Text = TRDCSedeAmm.GetItemText(TRDCSedeAmm.SelectedItem)
            If IsNt(PD_SedeAmm) = False Then
                TRDescrizione.Focus()
            End If
        End If
    End Sub
    Private Sub TRDCSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TRDCSedeAmm.Enter
        Me.Cursor = Cursors.Default
        ' Without a project, focus is sent back to the project combo, so the site can't be filled
        ' in before a project exists.
        If IsNt(PD_ProgR) = True Then
            TRDcProgetto.Focus()
        Else
            If IsNt(PD_SedeAmm) = True Then
                PD_SedeAmm = Id_SedeGlobale
                TRDCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", PD_SedeAmm)
            End If
            With TRDCSedeAmm
                .Select(0, Len(.Text))
            End With
        End If
    End Sub
    Private Sub TRDCSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TRDCSedeAmm.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then ' you pressed enter
            e.Handled = True
            If IsNt(PD_SedeAmm) = False Then
                TRDescrizione.Focus()
            End If
        End If
    End Sub
    Private Sub TRDCValute_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TRDCValute.SelectionChangeCommitted
        If TRDCValute.SelectedValue Is Nothing Then
            Exit Sub
        Else
            PD_Val = TRDCValute.SelectedValue
            TRDCValute.Text = TRDCValute.GetItemText(TRDCValute.SelectedItem)
            ' Currency 1001 uses the transfer account from F_ContoInvii and skips the separate
            ' amount in currency. Other currencies use F_ContoTransfers and go through the amount
            ' in currency first.
            If PD_Val = 1001 Then
                TRC_ContoTransfers = F_ContoInvii()
                TRCombo4.Text = CaricaValore("Conti", "nomeconto", "idconto", TRC_ContoTransfers)
                TRGrossTransferred.Focus()
            Else
                TRC_ContoTransfers = F_ContoTransfers()
                TRCombo4.Text = CaricaValore("Conti", "nomeconto", "idconto", TRC_ContoTransfers)
                TRAmountInCurr.Focus()
            End If
        End If
    End Sub
    Private Sub TRDCValute_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TRDCValute.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then ' you pressed enter
            e.Handled = True
            ' Follows the same branch as the currency selection handler: currency 1001 goes to the
            ' gross amount, any other currency to the amount in currency.
            If PD_Val = 1001 Then
                TRGrossTransferred.Focus()
            Else
                TRAmountInCurr.Focus()
            End If
        End If
    End Sub
    Private Sub TrDescrizione_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TRDescrizione.Enter
        ' An empty description gets the default "Invio fondi " text, selected whole so that typing
        ' replaces it.
        If IsNt(TRDescrizione.Text) = True Then
            TRDescrizione.Text = "Invio fondi "
        End If
        With TRDescrizione
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub TRDescrizione_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TRDescrizione.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If IsNt(TRDescrizione.Text) = False Then
                ' The currency combo is enabled only after a non-empty description is confirmed.
                TRDCValute.Enabled = True
                TRDCValute.Focus()
            End If
        End If
    End Sub
    Private Sub TRExcRate_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TRExcRate.Enter
        If IsNt(TRExcRate.Text) = True Then
            ' An empty rate defaults to TRCambioInv() with four decimals, without a leading zero
            ' for values below 1.
            TRExcRate.Text = FormatNumber(TRCambioInv(), 4, TriState.False)
        End If
        With TRExcRate
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub TRExcRate_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TRExcRate.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            ' Dots are turned into commas so the rate matches the comma-decimal text that the
            ' amount fields use, e.g. "1.25" becomes "1,25".
            TRExcRate.Text = Replace(TRExcRate.Text, ".", ",")
            TRTransfersChargeVal.Focus()
        End If
    End Sub
    Private Sub TRGrossTransferred_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TRGrossTransferred.Enter
        If IsNt(PD_Val) = True Then TRDCValute.Focus()


        ' The value is worked out by TRCalcola_ControValore each time the gross field is entered,
        ' before its text is selected.
        TRCalcola_ControValore()

        With TRGrossTransferred
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub TRGrossTransferred_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TRGrossTransferred.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then

            eventArgs.Handled = True

            If IsNt(TRGrossTransferred.Text) = False Then
                ImportoConVirgola = TRGrossTransferred.Text
                ' The typed amount goes through ControllaVirgola and is then shown with two
                ' decimals. For currency 1001 the same text also becomes the amount in currency.
                Call ControllaVirgola(ImportoConVirgola)
                TRGrossTransferred.Text = FormatNumber(ImportoConVirgola, 2)
                If PD_Val = 1001 Then TRAmountInCurr.Text = TRGrossTransferred.Text
            Else
                TRGrossTransferred.Text = FormatNumber(0, 2)
            End If
            TRTransfercharges.Focus()
        End If
    End Sub
    Private Sub TRGrossTransferred_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TRGrossTransferred.Leave
        ' On leaving, a non-numeric gross becomes "0,00". Empty net and charges are filled with
        ' zeros so the subtraction below can't fail, e.g. gross 1000 and charges 12,50 give a net
        ' of 987,50.
        If IsNumeric(TRGrossTransferred.Text) = False Then
            TRGrossTransferred.Text = "0,00"
        Else
            TRGrossTransferred.Text = FormatNumber(TRGrossTransferred.Text, 2)
            If IsNumeric(TRNetTransferred.Text) = False Then TRNetTransferred.Text = "0,00"
            If IsNumeric(TRTransfercharges.Text) = False Then TRTransfercharges.Text = "0,0000"
            TRNetTransferred.Text = FormatNumber(TRGrossTransferred.Text - TRTransfercharges.Text, 2)

            ' A rate of exactly 1 on a currency other than 1001 is taken as not yet entered, and
            ' the rate is derived as net amount in currency over net, e.g. 1500 / 1000 = 1,500000.
            If PD_Val <> 1001 AndAlso TRExcRate.Text + 0 = 1 Then
                ' Requires an amount in currency and a non-zero net, so the rate division never
                ' divides by zero.
                If Not IsNt(TRAmountInCurr.Text) And IsNumeric(TRNetTransferred.Text) AndAlso CDbl(TRNetTransferred.Text) <> 0 Then
                    ' The charges in currency are taken off first when they are numeric, e.g.
                    ' (1500 − 15) / 990 = 1,500000.
                    TRExcRate.Text = FormatNumber((TRAmountInCurr.Text - If(IsNumeric(TRTransfersChargeVal.Text), TRTransfersChargeVal.Text, "0")) / TRNetTransferred.Text, 6)
                End If

            End If

        End If

    End Sub
    Private Sub TRIddate_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TRIddate.Enter
        With TRIddate
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub TRIddate_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TRIddate.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            ' An empty date is accepted silently: focus stays and no check is made.
            If IsNt(TRIddate.Text) = True Then Exit Sub
            Val_Data = TRIddate.Text
            ' Formatta_data works on the copy in Val_Data and reports through valida. A valid
            ' result is written back, and an invalid non-empty one is selected for retyping.
            Call Formatta_data(Val_Data, valida)
            If valida = False And IsNt(Val_Data) = False Then
                With TRIddate
                    .Select(0, Len(.Text))
                End With
            Else
                If valida = True Then
                    TRIddate.Text = Val_Data
                End If
            End If

            ' Even after an invalid format, the date text is checked by ControllaDate against
            ' 10000001 and the global site. On failure a message is shown and focus stays on the
            ' date; otherwise it moves to the project.
            If ControllaDate(TRIddate.Text, TRIddate.Text, 10000001, Id_SedeGlobale) = False Then
                MsgBox(S_WrongDate, MsgBoxStyle.Critical)
                TRIddate.Focus()
                Exit Sub
            Else
                TRDcProgetto.Focus()
            End If

        End If
    End Sub
    Private Sub TRNetTransferred_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TRNetTransferred.Enter

        ' Non-numeric gross or charges are reset to zero text first, so the subtractions below
        ' convert cleanly.
        If IsNumeric(TRGrossTransferred.Text) = False Then TRGrossTransferred.Text = "0,00"
        If IsNumeric(TRTransfercharges.Text) = False Then TRTransfercharges.Text = "0,00"
        TRNetTransferred.Text = TRGrossTransferred.Text - TRTransfercharges.Text + 0
        TRNetTransferred.Text = FormatNumber(TRGrossTransferred.Text - TRTransfercharges.Text, 2)
        ' Net in currency is the amount in currency minus the charges in currency, with charges
        ' counted as 0 when not numeric, e.g. 1500 − 15 = 1485,00.
        TRNettoValuta.Text = FormatNumber(TRAmountInCurr.Text - If(IsNumeric(TRTransfersChargeVal.Text), TRTransfersChargeVal.Text, "0"), 2)
        With TRNetTransferred
            .Select(0, Len(.Text))
        End With

    End Sub
    Private Sub TRNetTransferred_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TRNetTransferred.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then

            eventArgs.Handled = True

            If IsNt(TRNetTransferred.Text) = False Then
                ImportoConVirgola = TRNetTransferred.Text
                Call ControllaVirgola(ImportoConVirgola)
                TRNetTransferred.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                TRNetTransferred.Text = FormatNumber(0, 2)
            End If
            ' Confirming the net amount ends the amount chain on the bank account combo.
            TRDCBanca1.Focus()
        End If
    End Sub
    Private Sub TRTransfercharges_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TRTransfercharges.Enter
        If IsNt(TRTransfersChargeVal.Text) = False And IsNt(TRExcRate.Text) = False Then
            ' Each time the field is entered, charges are recomputed from the currency charges
            ' divided by the rate and rounded to two decimals, e.g. 15 / 1,5 = 10,00. This
            ' overwrites whatever was typed before.
            TRTransfercharges.Text = FormatNumber(Math.Round(TRTransfersChargeVal.Text / TRExcRate.Text, 2), 2)
        End If
        With TRTransfercharges
            .Select(0, Len(.Text))
        End With
    End Sub
    Private Sub TRTransfercharges_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TRTransfercharges.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13 Or KeyAscii = 9 Then

            eventArgs.Handled = True

            If IsNt(TRTransfercharges.Text) = False Then
                ImportoConVirgola = TRTransfercharges.Text
                Call ControllaVirgola(ImportoConVirgola)
                TRTransfercharges.Text = FormatNumber(ImportoConVirgola, 2)
                If IsNt(PD_Val) = False Then
                    ' For currencies above 1001 with an amount in currency but no currency charges
                    ' yet, the charges in currency are filled as charges times rate, e.g. 10 × 1,5
                    ' = 15,00, the reverse of the Enter calculation.
                    If PD_Val > 1001 And IsNt(TRAmountInCurr.Text) = False And IsNt(TRTransfersChargeVal.Text) = True Then
                        TRTransfersChargeVal.Text = TRTransfercharges.Text * TRExcRate.Text
                        TRTransfersChargeVal.Text = FormatNumber(TRTransfersChargeVal.Text, 2)
                    End If
                End If

            Else
                TRTransfercharges.Text = FormatNumber(0, 2)
            End If
            ' Focus goes on to the net amount, whose Enter handler recomputes net as gross minus
            ' these charges.
            TRNetTransferred.Focus()
        End If
    End Sub


End Class
