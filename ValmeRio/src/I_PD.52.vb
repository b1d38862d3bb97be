' Handles a transfer-entry page of a form. Leaving or confirming the charge fields formats amounts
' and derives the net figure. Choosing a contact sets N_Badge when the charge account uses badges.
' The confirm button validates the entries, computes the rate, transferred, received and bank
' figures, calls TRFAggiorna_Lgg and adds a link row. Helpers fill the bank and charge-account
' combo boxes and read an exchange rate for the entry date. The handlers share module-level values
' such as PD_Val, PD_ContoSpese, PD_Contatto, PD_ProgR, N_Badge and the TRC_ fields, and set them
' before TRCommand1_Click reads them. Option Strict Off lets amounts held as text be subtracted
' and divided directly, converted under the current culture.
Option Strict Off
Option Explicit On

Partial Friend Class I_PD
	Inherits System.Windows.Forms.Form


    Private Sub TRTransfercharges_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TRTransfercharges.Leave

        If IsNumeric(TRTransfercharges.Text) Then
            ' Numeric input is rewritten with two decimals. When PD_Val is 1001 the same figure is
            ' copied to TRTransfersChargeVal, so both charge fields agree.
            TRTransfercharges.Text = FormatNumber(TRTransfercharges.Text, 2)
            If PD_Val = 1001 Then
                TRTransfersChargeVal.Text = FormatNumber(TRTransfercharges.Text, 2)

            Else
            End If
        Else
            ' Non-numeric input, including an empty box, becomes zero written with a comma decimal
            ' separator. For example, "abc" becomes "0,00".
            TRTransfercharges.Text = "0,00"
        End If

    End Sub


    Private Sub TRTransfersChargeVal_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TRTransfersChargeVal.Enter
        With TRTransfersChargeVal
            ' Selecting the whole text on entry means the first keystroke replaces the old amount
            ' instead of appending to it.
            .Select(0, Len(.Text))
        End With
    End Sub


    Private Sub TRTransfersChargeVal_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TRTransfersChargeVal.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Enter (13) or Tab (9) confirms the value. Setting Handled keeps the text box from
        ' processing the key itself.
        If KeyAscii = 13 Or KeyAscii = 9 Then
            eventArgs.Handled = True
            If Not IsNt(TRTransfersChargeVal.Text) Then
                ' The text goes through ImportoConVirgola so that ControllaVirgola receives it
                ' before it is formatted back into the box.
                ImportoConVirgola = TRTransfersChargeVal.Text
                ControllaVirgola(ImportoConVirgola)
                TRTransfersChargeVal.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                TRTransfersChargeVal.Text = FormatNumber(0, 2)
            End If

            ' Net equals the amount in currency minus the charge. For example, 1.000,00 - 25,00
            ' gives TRNettoValuta 975,00.
            If Not IsNothing.IsNt(TRAmountInCurr.Text) And Not IsNothing.IsNt(TRTransfersChargeVal.Text) Then
                TRNettoValuta.Text = FormatNumber(TRAmountInCurr.Text, 2)
                TRNettoValuta.Text = FormatNumber(TRAmountInCurr.Text - TRTransfersChargeVal.Text, 2)
            End If
            ' Moving focus to the gross field makes Enter and Tab act as navigation to the next
            ' field.
            TRGrossTransferred.Focus()
        End If
    End Sub

    Private Sub TRDcContatto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles TRDcContatto.SelectionChangeCommitted

        ' With no selected value, PD_Contatto keeps whatever it held before.
        If TRDcContatto.SelectedValue Is Nothing Then Exit Sub
        PD_Contatto = TRDcContatto.SelectedValue
        TRDcContatto.Text = TRDcContatto.GetItemText(TRDcContatto.SelectedItem)

        ' N_Badge is cleared first, then filled from F_Badge for the new contact only when
        ' F_UsaBadge reports that the charge account uses badges.
        N_Badge = ""
        If F_UsaBadge(PD_ContoSpese) = True Then
            Dim Appoggio As String
            Appoggio = F_Badge(PD_Contatto)
            N_Badge = Appoggio
        Else
            N_Badge = ""
        End If

        ' A chosen contact enables the confirm button and hands focus to it.
        TRCommand1.Enabled = True
        TRCommand1.Focus()

    End Sub


    Private Sub TRDcContatto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TRDcContatto.Enter
        ' With no charge account, or one that does not use badges, the contact box is skipped and
        ' focus goes straight to TRCommand1.
        If IsNothing.IsNt(PD_ContoSpese) Then
            TRCommand1.Focus()

        ElseIf F_UsaBadge(PD_ContoSpese) = False Then
            TRCommand1.Focus()
        Else
            With TRDcContatto
                TRDcContatto.Select(0, Len(TRDcContatto.Text))
            End With
        End If
    End Sub

    Private Sub TRDcContatto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TRDcContatto.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then

            e.Handled = 1
            ' Because errors resume at the next statement, a failing badge lookup still lets the
            ' button be enabled and focused.
            On Error Resume Next
            Dim appoggio As String
            ' N_Badge is first set unconditionally from F_Badge. It is then recomputed only when
            ' PD_Contatto is set, so an empty contact keeps this first value.
            appoggio = F_Badge(PD_Contatto)
            N_Badge = appoggio
            If Not IsNothing.IsNt(PD_Contatto) Then
                If F_UsaBadge(PD_ContoSpese) = True Then
                    Dim AppoggioBadge As String
                    AppoggioBadge = F_Badge(PD_Contatto)
                    N_Badge = AppoggioBadge
                Else
                    N_Badge = ""
                End If
            End If

            TRCommand1.Enabled = True
            TRCommand1.Focus()
        End If

    End Sub



    Private Sub TRCommand1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TRCommand1.Click
        ' A failing statement reports its error and ends at EventExitSub. Otherwise the checks
        ' that jump to EventExitSub are the only way this handler stops before saving.
        On Error GoTo ErrorHandler

        ' The checks run in order, and the first failure focuses its control and stops. Only some
        ' of them also show S_NonCompleto.
        If Not IsDate(TRIddate.Text) Then
            TRIddate.Focus()
            GoTo EventExitSub
        End If
        If IsNothing.IsNt(TRDescrizione.Text) Then
            MsgBox(S_NonCompleto)
            TRDescrizione.Focus()
            GoTo EventExitSub
        End If

        If IsNothing.IsNt(PD_ProgR) Then
            TRDcProgetto.Focus()
            GoTo EventExitSub
        End If

        ' A missing charge account blocks saving only when a charge value has been entered.
        If IsNothing.IsNt(PD_ContoSpese) And Not IsNothing.IsNt(TRTransfersChargeVal.Text) Then
            TRDcSpese.Focus()
            GoTo EventExitSub
        End If

        If IsNothing.IsNt(PD_ContoBanca) Then
            TRDCBanca1.Focus()
            GoTo EventExitSub
        End If
        If IsNothing.IsNt(PD_Val) Then
            TRDCValute.Focus()
            GoTo EventExitSub
        End If

        If IsNothing.IsNt(PD_ContoSpese) And Not IsNothing.IsNt(TRTransfersChargeVal.Text) Then
            TRDcSpese.Focus()
            GoTo EventExitSub
        End If


        ' The same date is passed as both bounds, together with the project and site, so a single
        ' day is checked.
        If Not ControllaDate(TRIddate.Text, TRIddate.Text, PD_ProgR, Id_SedeGlobale) Then
            MsgBox(S_WrongDate, MsgBoxStyle.Critical)
            TRIddate.Focus()
            GoTo EventExitSub
        End If


        If Not IsNumeric(TRGrossTransferred.Text) Then
            MsgBox(S_NonCompleto)
            TRGrossTransferred.Focus()
            GoTo EventExitSub
        End If
        ' OrElse keeps CDbl from running on non-numeric text. A net that rounds to zero, such as
        ' "0,004", is rejected, which also keeps the divisor of TRC_Tasso nonzero.
        If Not IsNumeric(TRNetTransferred.Text) OrElse Math.Round(CDbl(TRNetTransferred.Text), 2) = 0 Then
            MsgBox(S_NonCompleto)
            TRNetTransferred.Focus()
            GoTo EventExitSub
        End If


        If IsNothing.IsNt(PD_Val) Then
            MsgBox(S_NonCompleto)
            TRDCValute.Focus()
            GoTo EventExitSub
        End If


        If IsNothing.IsNt(TRDescrizione.Text) Then
            MsgBox(S_NonCompleto)
            TRDescrizione.Focus()
            GoTo EventExitSub
        End If

        ' The transfers account comes from F_ContoInvii when PD_Val is 1001 and from
        ' F_ContoTransfers otherwise. An empty result warns and stops.
        If PD_Val = 1001 Then
            TRC_ContoTransfers = F_ContoInvii
        Else
            TRC_ContoTransfers = F_ContoTransfers
        End If
        If IsNothing.IsNt(TRC_ContoTransfers) Then
            MsgBox(S_WarnAccTransfers)
            GoTo EventExitSub

        End If
        TRCombo4.Text = CaricaValore("Conti", "nomeconto", "idconto", TRC_ContoTransfers)


        ' An empty charge is set to zero so that the subtractions below have a number to work
        ' with.
        If IsNothing.IsNt(TRTransfersChargeVal.Text) Then
            TRTransfersChargeVal.Text = "0,00"
        End If


        ' Rate = (amount in currency - charge) / rounded net. For example, (1.000,00 - 20,00) /
        ' 490,00 = 2.
        TRC_Tasso = (TRAmountInCurr.Text - TRTransfersChargeVal.Text) / Math.Round(CDbl(TRNetTransferred.Text), 2)
        TRC_Transferred = FormatNumber(Math.Round(CDbl(TRNetTransferred.Text), 2), 2)
        ' Received is the amount in currency minus the charge, rounded to two decimals. For
        ' example, 1.000,00 - 20,00 = 980,00.
        TRC_Received = Math.Round(CDbl(TRAmountInCurr.Text) - TRTransfersChargeVal.Text, 2)


        ' When PD_Val is above 1001, the bank charge is taken from TRTransfercharges; otherwise it
        ' comes from the currency charge field.
        If PD_Val > 1001 Then
            TRC_Bank = TRTransfercharges.Text
        Else
            TRC_Bank = TRTransfersChargeVal.Text
        End If

        TRC_Transferred = FormatNumber(Math.Round(CDbl(TRNetTransferred.Text), 2), 2)

        ' The text is compared numerically with the rounded net. When gross equals net, received
        ' becomes the full amount in currency and the bank charge becomes zero.
        If TRGrossTransferred.Text = Math.Round(CDbl(TRNetTransferred.Text), 2) Then
            TRC_Received = FormatNumber(TRAmountInCurr.Text, 2)
            TRC_Bank = 0
        End If

        Me.Cursor = Cursors.AppStarting
        TRFAggiorna_Lgg()
        MsgBox(TRNumReg.Text)
        Close_rrcd()
        With rrcd1
            ' The numerotransazione = 0 filter opens an updatable recordset for AddNew, usually
            ' with no existing rows.
            sql = "select * from partitadoppiaCollegate where numerotransazione = 0"
            .Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
            .AddNew()

            .Fields("idsede").Value = Id_SedeGlobale
            .Fields("Form").Value = "TransfersALocoCorrezione"
            ' All four transaction numbers start at zero. The first is replaced by TRNumReg when a
            ' registration number exists.
            .Fields("numerotransazione").Value = 0
            .Fields("NumeroTransazione1").Value = 0
            .Fields("NumeroTransazione2").Value = 0
            .Fields("NumeroTransazione3").Value = 0
            If Not IsNt(TRNumReg.Text) Then .Fields("numerotransazione").Value = TRNumReg.Text
            .Update()
            .Close()
        End With
        LastNrPn.Text = TRNumReg.Text
        ' After the form is reset, the transfers account and its displayed name go back to
        ' F_ContoInvii for the next entry.
        TRAzzeraI_Pd()

        TRC_ContoTransfers = F_ContoInvii()
        TRCombo4.Text = CaricaValore("Conti", "nomeconto", "idconto", TRC_ContoTransfers)

        ViewTabPage2()
        Me.Cursor = Cursors.Default


' A successful save also falls through to this label, so both paths refocus the date and call
' Close_rrcd.
EventExitSub:
        TRIddate.Focus()
        Close_rrcd()
        Exit Sub
ErrorHandler:
        Me.Cursor = Cursors.Default
        MsgBox(Err.Description, MsgBoxStyle.Critical)
        ' A link row left pending would keep Close_rrcd from closing rrcd1, and the next save from
        ' opening it.
        If rrcd1.State <> ADODB.ObjectStateEnum.adStateClosed AndAlso rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
        Resume EventExitSub
    End Sub


    Private Sub TRCommand1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TRCommand1.Enter
        ' Entering the confirm button refreshes the bank combo text from PD_ContoBanca in case it
        ' changed.
        TRDCBanca1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoBanca)
    End Sub

    Private Sub TRCalcola_ControValore()

        ' The rate is forced to 1 when PD_Val is 1001 or when the rate text is not numeric.
        If PD_Val = 1001 Then TRExcRate.Text = "1,0000"
        If Not IsNumeric(TRExcRate.Text) Then TRExcRate.Text = "1,0000"
        If IsNothing.IsNt(TRExcRate.Text) Then TRExcRate.Focus()

        If Not IsNumeric(TRAmountInCurr.Text) Then TRAmountInCurr.Text = "0,00"

        ' When DValuta is 1001, the amount and the charge are both cleared to zero.
        If DValuta = 1001 Then
            TRAmountInCurr.Text = "0,00"
            TRTransfersChargeVal.Text = "0,00"
            TRAmountInCurr.Text = "0,00"

        End If


        ' For other currencies, a zero or non-numeric amount stops the calculation and focuses the
        ' amount.
        If PD_Val <> 1001 And (Not IsNumeric(TRAmountInCurr.Text) Or TRAmountInCurr.Text = 0) Then
            TRAmountInCurr.Focus()
            Exit Sub
        End If


        If Not IsNothing.IsNt(TRAmountInCurr.Text) And Not IsNothing.IsNt(TRExcRate.Text) Then

            ' Gross = amount / rate, rounded to two decimals. For example, 1.000,00 / 2,0000 =
            ' 500,00.
            TRGrossTransferred.Text = FormatNumber(Math.Round(TRAmountInCurr.Text / TRExcRate.Text, 2), 2)
        End If

        If Not IsNothing.IsNt(TRTransfersChargeVal.Text) And Not IsNothing.IsNt(TRExcRate.Text) Then


            ' The charge in currency is converted with the same rate into TRTransfercharges.
            TRTransfercharges.Text = FormatNumber(Math.Round(TRTransfersChargeVal.Text / TRExcRate.Text, 2), 2)

        End If
    End Sub

    Private Function TRCambioInv() As Decimal
        Dim TassoLetto As Decimal

        ' The result defaults to 0, which is returned for an invalid date, an empty currency or no
        ' matching row.
        TRCambioInv = 0
        If Not IsDate(TRIddate.Text) Then Exit Function
        If IsNothing.IsNt(TRDCValute.Text) Then Exit Function

        sql = "select * from   "
        ' F_UsaUic decides which rate table is queried.
        If F_UsaUic() Then
            sql = sql & vbCrLf & " CambiUIC  "
        Else
            sql = sql & vbCrLf & " CambiInfoEuro  "
        End If

        sql = sql & vbCrLf & "where ("

        ' Both bounds are inclusive, so a rate whose period starts or ends on the entry date still
        ' matches.
        sql = sql & vbCrLf & vbTab & " (inizio <=" & StringaData(TRIddate.Text) & ")"
        sql = sql & vbCrLf & vbTab & "and  "

        sql = sql & vbCrLf & vbTab & " (fine >=" & StringaData(TRIddate.Text) & ")"

        sql = sql & vbCrLf & ")  "

        ' Single quotes are doubled so that the currency text stays inside the literal. Matching
        ' is by substring, and only the first returned row is read.
        sql = sql & vbCrLf & "AND ( isoValuta like  '%" & Replace(TRDCValute.Text, "'", "''") & "%' )"

        rrcd30.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        ' Errors after the open are ignored, so a bad Tasso value leaves the result at 0 or at the
        ' last value read.
        On Error Resume Next
        If rrcd30.EOF Or rrcd30.BOF Then
            TRCambioInv = 0
        Else
            If IsNt(rrcd30.Fields("Tasso").Value) = False Then
                TassoLetto = rrcd30.Fields("Tasso").Value
            End If
            If IsNt(TassoLetto) = True Then
                TRCambioInv = 0
            Else
                TRCambioInv = Math.Round(TassoLetto, 4)
            End If
        End If

        rrcd30.Close()
    End Function


    Private Sub TRCarica_Conti()

        ' ApriDbSede.Stringa is set to exclude report codes ending in ".0" or ".00".
        ApriDbSede.Stringa = " and not (ContoReport like '%.0')  and not (ContoReport like '%.00')"
        sql = "select "
        sql = sql & vbCrLf & " conti.IdConto, "
        sql = sql & vbCrLf & " NomeConto + ' ' +  contoreport as NomeConto,"
        sql = sql & vbCrLf & " conti.IdProgetto,"
        sql = sql & vbCrLf & " conti.IdGruppoCoge,"
        sql = sql & vbCrLf & " conti.IDTipoConto, "
        sql = sql & vbCrLf & " conti.idmastro,  "
        sql = sql & vbCrLf & " gruppicoge.budgetitem, "
        sql = sql & vbCrLf & " conti.idchiave "
        sql = sql & vbCrLf & " from conti "
        sql = sql & vbCrLf & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
        sql = sql & vbCrLf & " where "
        sql = sql & vbCrLf & StringaIdGruppoCogeBanca("Conti")
        sql = sql & vbCrLf & " and not contoreport like '%.0'"

        sql = sql & vbCrLf & " ORDER BY  NomeConto + ' ' +  contoreport "
        ' The query text built above is replaced by the StringaBancaHq(1) result, and CaricaCB
        ' fills the bank combo from that.
        sql = StringaBancaHq(1)
        CaricaCB(TRDCBanca1, sql, "NomeConto", "idconto")

        On Error Resume Next
        ' The saved bank account's name is restored into the combo, with lookup errors ignored.
        If Not IsNothing.IsNt(PD_ContoBanca) Then _
TRDCBanca1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoBanca)

        On Error Resume Next
        If Not IsNt(PD_ContoSpese) Then TRDcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoSpese)
    End Sub

    Private Sub TRCarica_Conti_spese()
        ' Without a project, the charge-account list is left unchanged.
        If IsNothing.IsNt(PD_ProgR) Then Exit Sub
        sql = "select "
        ' Buttons 1 and 3 show the code before the name, and button 2 shows the name first.
        If RadioButton1.Checked Then
            sql = sql & vbCrLf & " IdConto, "
            sql = sql & vbCrLf & " contoreport + ' ' + NomeConto  as NomeConto"

        ElseIf RadioButton2.Checked Then
            sql = sql & vbCrLf & " IdConto, "
            sql = sql & vbCrLf & " NomeConto + ' ' +  contoreport as NomeConto"

        ElseIf RadioButton3.Checked Then

            sql = sql & vbCrLf & " IdConto, "
            sql = sql & vbCrLf & " contoreport + ' ' + NomeConto  as NomeConto"
        End If
        sql = sql & vbCrLf & " from conti "

        sql = sql & vbCrLf & " WHERE  "

        If RadioButton1.Checked Or RadioButton2.Checked Then
            sql = sql & vbCrLf & " (conti.idprogetto = " & PD_ProgR & "  )"
            ' Typed text filters on the name, the code or both joined by a space, after
            ' Controlla_Likestringa processes it.
            If Not IsNothing.IsNt(TRDcSpese.Text) Then
                sql = sql & vbCrLf & vbTab & vbTab & vbTab & " AND (nomeconto like '%" & Controlla_Likestringa(TRDcSpese.Text) & "%' "
                sql = sql & vbCrLf & vbTab & vbTab & vbTab & "or Contoreport like '%" & Controlla_Likestringa(TRDcSpese.Text) & "%' "
                sql = sql & vbCrLf & vbTab & vbTab & vbTab & "or conti.NomeConto+ ' ' +  conti.contoreport like '%" & Controlla_Likestringa(TRDcSpese.Text) & "%') "
            End If
        ElseIf RadioButton3.Checked Then

            ' Button 3 adds the accounts with idmastro 4 and idprogetto 10000001 to the project's
            ' accounts, excluding codes ending in ".0".
            sql = sql & vbCrLf & " ((conti.idprogetto = " & PD_ProgR
            sql = sql & vbCrLf & " and not conti.contoreport like '%.0' )"
            sql = sql & vbCrLf & " OR (conti.idmastro = 4"
            sql = sql & vbCrLf & "     and conti.idprogetto = 10000001"
            sql = sql & vbCrLf & "     and not conti.contoreport like '%.0' ))"
            If Not IsNothing.IsNt(TRDcSpese.Text) Then
                sql = sql & vbCrLf & vbTab & vbTab & vbTab & " AND (nomeconto like '%" & Controlla_Likestringa(TRDcSpese.Text) & "%' "
                sql = sql & vbCrLf & vbTab & vbTab & vbTab & "or Contoreport like '%" & Controlla_Likestringa(TRDcSpese.Text) & "%' "
                sql = sql & vbCrLf & vbTab & vbTab & vbTab & "or conti.NomeConto+ ' ' +  conti.contoreport like '%" & Controlla_Likestringa(TRDcSpese.Text) & "%') "
            End If

        End If
        ' Only button 1 sorts by code first. Buttons 2 and 3 sort by name first.
        If RadioButton1.Checked Then
            sql = sql & vbCrLf & " ORDER BY  contoreport + ' ' + NomeConto "
        Else
            sql = sql & vbCrLf & " ORDER BY  NomeConto + ' ' +  contoreport "
        End If
        CaricaCB(TRDcSpese, sql, "NomeConto", "idconto")

        On Error Resume Next
        If Not IsNothing.IsNt(PD_ContoSpese) Then
            ' The restored text uses the same column order as the listed entries.
            If RadioButton1.Checked Or RadioButton3.Checked Then
                TRDcSpese.Text = CaricaValore("conti", "contoreport + ' ' + nomeconto", "idconto", PD_ContoSpese)
            Else
                TRDcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoSpese)
            End If
        End If
    End Sub
End Class
