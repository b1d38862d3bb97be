' Handles data entry for a transfer posting. On Enter or Tab, each amount field is normalised,
' formatted to two decimals and passes focus to the next field. Enter and Leave handlers keep the
' derived values in step: gross minus charges gives the net transferred, the currency amount minus
' its charge gives the currency net, and dividing one by the other gives the exchange rate. A
' PD_Val of 1001 keeps the rate at 1. Arithmetic runs on control text through implicit conversion,
' so handlers reset non-numeric fields to zero strings before computing. TRPCommand1_Click checks
' the required fields and accounts, derives the TRC_ values, posts through TRPAggiorna_Lgg and
' resets the form.
Partial Friend Class I_PD
	Inherits System.Windows.Forms.Form

	Private Sub TRPGrossTransferred_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TRPGrossTransferred.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Only Enter (13) and Tab (9) act here. Marking the event handled keeps the key out of the
		' box, and focus moves to the charges field explicitly instead.
		If (KeyAscii = 13) Or (KeyAscii = 9) Then
			eventArgs.Handled = True

			' Non-empty text goes through ControllaVirgola by way of ImportoConVirgola before it
			' is formatted. Empty text becomes zero, so after Enter the field is never left blank.
			If Not IsNothing.IsNt(TRPGrossTransferred.Text) Then
				ImportoConVirgola = TRPGrossTransferred.Text
				ControllaVirgola(ImportoConVirgola)
				TRPGrossTransferred.Text = FormatNumber(ImportoConVirgola, 2)
			Else
				TRPGrossTransferred.Text = FormatNumber(0, 2)
			End If

            TRPTransfercharges.Focus()
        End If
    End Sub

    Private Sub TRPGrossTransferred_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TRPGrossTransferred.Leave
        ' Non-numeric gross is reset to zero and nothing else is recomputed. Otherwise net is
        ' rebuilt as gross minus charges, for example 1000,00 - 10,00 = 990,00.
        If Not IsNumeric(TRPGrossTransferred.Text) Then
            TRPGrossTransferred.Text = "0,00"
        Else
            TRPGrossTransferred.Text = FormatNumber(TRPGrossTransferred.Text, 2)
            ' Net and charges get zero defaults so that the subtraction below never meets
            ' non-numeric text.
            If Not IsNumeric(TRPNetTransferred.Text) Then
                TRPNetTransferred.Text = "0,00"
            End If

            If Not IsNumeric(TRPTransfercharges.Text) Then
                TRPTransfercharges.Text = "0,0000"
            End If

            TRPNetTransferred.Text = FormatNumber((TRPGrossTransferred.Text - TRPTransfercharges.Text), 2)

            ' The rate is derived only while it still reads exactly 1 and PD_Val is not 1001. It
            ' runs after the net is recomputed above, and not on a zero net.
            ' For example, 990 / 495 = 2,000000.
            If PD_Val <> 1001 AndAlso TRPExcRate.Text + 0 = 1 Then
                If Not IsNothing.IsNt(TRPAmountInCurr.Text) And IsNumeric(TRPNetTransferred.Text) AndAlso CDbl(TRPNetTransferred.Text) <> 0 Then
                    TRPExcRate.Text = FormatNumber((TRPAmountInCurr.Text - If(IsNumeric(TRPTransfersChargeVal.Text), TRPTransfersChargeVal.Text, "0")) / TRPNetTransferred.Text, 6)
                End If
            End If
        End If
    End Sub
	
	Private Sub TRPIddate_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TRPIddate.Enter
		With TRPIddate
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub TRPIddate_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TRPIddate.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If (KeyAscii = 13) Or (KeyAscii = 9) Then
			eventArgs.Handled = True
			' Empty text leaves without validating or moving focus.
			If IsNothing.IsNt(TRPIddate.Text) Then Exit Sub
			Val_Data = TRPIddate.Text
			' Formatta_data sets valida and may rewrite Val_Data. Only a valid result replaces the
			' text. Invalid non-empty input has its text selected, but the ControllaDate check
			' still runs.
			Formatta_data(Val_Data, valida)
			If Not valida And Not IsNothing.IsNt(Val_Data) Then
				With TRPIddate
					.Select(0, Len(.Text))
				End With
			ElseIf valida Then 
				TRPIddate.Text = Val_Data
			End If
            ' A failed check shows S_WrongDate and keeps focus here, so focus reaches the project
            ' field only when the check passes.
            If ControllaDate(TRPIddate.Text, TRPIddate.Text, 10000001.0#, Id_SedeGlobale) = False Then
                MsgBox(S_WrongDate(), 16)
                TRPIddate.Focus()
                Exit Sub
            Else
            End If
			
			TRPDcProgetto.Focus()
		End If
	End Sub
	
	Private Sub TRPIddate_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TRPIddate.Leave
		If IsNothing.IsNt(TRPIddate.Text) Then
			Exit Sub
		End If
	End Sub
	
	Private Sub TRPNetTransferred_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TRPNetTransferred.Enter

		'metto alcuni valori di default
		If Not IsNumeric(TRPGrossTransferred.Text) Then
			TRPGrossTransferred.Text = "0,00"
		End If
		If Not IsNumeric(TRPTransfercharges.Text) Then
			TRPTransfercharges.Text = "0,00"
		End If
		TRPNetTransferred.Text = TRPGrossTransferred.Text - TRPTransfercharges.Text + 0
		TRPNetTransferred.Text = FormatNumber((TRPGrossTransferred.Text - TRPTransfercharges.Text), 2)
		' The currency amount and its charge are not defaulted first, so both must already hold
		' numbers.
		TRPNettoValuta.Text = FormatNumber((TRPAmountInCurr.Text - TRPTransfersChargeVal.Text), 2)

		With TRPNetTransferred
			.Select(0, Len(.Text))
		End With
    End Sub

    Private Sub TRPNetTransferred_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TRPNetTransferred.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If (KeyAscii = 13) Or (KeyAscii = 9) Then
            eventArgs.Handled = True

            If Not IsNothing.IsNt(TRPNetTransferred.Text) Then
                ImportoConVirgola = TRPNetTransferred.Text
                ControllaVirgola(ImportoConVirgola)
                TRPNetTransferred.Text = FormatNumber(ImportoConVirgola, 2)
            Else
                TRPNetTransferred.Text = FormatNumber(0, 2)
            End If

            ' Enter on the net moves on to the bank field.
            TRPDCBanca1.Focus()
        End If
    End Sub
	
	Private Sub TRPTransfercharges_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TRPTransfercharges.Enter

		' Whenever the field is entered with both the currency charge and the rate non-empty, the
		' charges are recomputed as currency charge divided by rate, for example 20,00 / 2 =
		' 10,00. This replaces whatever was typed before.
		If Not IsNothing.IsNt(TRPTransfersChargeVal.Text) And Not IsNothing.IsNt(TRPExcRate.Text) Then _
			TRPTransfercharges.Text = FormatNumber(Math.Round(TRPTransfersChargeVal.Text / TRPExcRate.Text, 2), 2)
		
		With TRPTransfercharges
			.Select(0, Len(.Text))
        End With
    End Sub

    Private Sub TRPTransfercharges_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TRPTransfercharges.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If (KeyAscii = 13) Or (KeyAscii = 9) Then
            eventArgs.Handled = True
            If Not IsNothing.IsNt(TRPTransfercharges.Text) Then
                ImportoConVirgola = TRPTransfercharges.Text
                ControllaVirgola(ImportoConVirgola)
                TRPTransfercharges.Text = FormatNumber(ImportoConVirgola, 2)
				If Not IsNothing.IsNt(CType(PD_Val, Object)) Then
					' Applies when PD_Val is above 1001, a currency amount exists and no currency
					' charge is set yet. The currency charge becomes charges times rate, for
					' example 10,00 * 2 = 20,00. An existing currency charge is left alone.
					If PD_Val > 1001 And Not IsNothing.IsNt(TRPAmountInCurr.Text) And IsNothing.IsNt(TRPTransfersChargeVal.Text) Then
						TRPTransfersChargeVal.Text = TRPTransfercharges.Text * TRPExcRate.Text 
						TRPTransfersChargeVal.Text = FormatNumber(TRPTransfersChargeVal.Text, 2)
					End If
					
				End If
			Else
                TRPTransfercharges.Text = FormatNumber(0, 2)
            End If

            TRPNetTransferred.Focus()
        End If
    End Sub

    Private Sub TRPTransfercharges_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TRPTransfercharges.Leave

        If IsNumeric(TRPTransfercharges.Text) Then
            'Controllo se è un numero
            TRPTransfercharges.Text = FormatNumber(TRPTransfercharges.Text, 2)
            ' With PD_Val 1001 the currency charge mirrors the charges one to one.
            If PD_Val = 1001 Then
                TRPTransfersChargeVal.Text = FormatNumber(TRPTransfercharges.Text, 2)
            Else
            End If
		Else
			TRPTransfercharges.Text = "0,00"
		End If
    End Sub
	
	Private Sub TRPTransfersChargeVal_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TRPTransfersChargeVal.Enter
		With TRPTransfersChargeVal
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub TRPTransfersChargeVal_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TRPTransfersChargeVal.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If (KeyAscii = 13) Or (KeyAscii = 9) Then
			eventArgs.Handled = True
			
			If Not IsNothing.IsNt(TRPTransfersChargeVal.Text) Then 
				ImportoConVirgola = TRPTransfersChargeVal.Text
				ControllaVirgola(ImportoConVirgola)
				TRPTransfersChargeVal.Text = FormatNumber(ImportoConVirgola, 2)
			Else
				TRPTransfersChargeVal.Text = FormatNumber(0, 2)
			End If
			
			' The currency net is the amount minus its charge, for example 2000,00 - 20,00 =
			' 1980,00. Focus then returns to the gross field.
			If Not IsNothing.IsNt(TRPAmountInCurr.Text) And Not IsNothing.IsNt(TRPTransfersChargeVal.Text) Then
				TRPNettoValuta.Text = FormatNumber(TRPAmountInCurr.Text, 2)
				TRPNettoValuta.Text = FormatNumber((TRPAmountInCurr.Text - TRPTransfersChargeVal.Text), 2)
			End If
			TRPGrossTransferred.Focus()
		End If

    End Sub

    Private Sub TRPCommand1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TRPCommand1.Click
        ' From here on a statement that raises an error stops the posting and the error is shown.
        ' The explicit checks below also stop the posting.
        On Error GoTo ErrPost
        ' A registration number of -1 leaves silently, before any check.
        If Not IsNothing.IsNt(TRPNumReg.Text) And TRPNumReg.Text = "-1" Then
            Exit Sub
        End If
        If Not IsDate(TRPIddate.Text) Then
            MsgBox(S_NonCompleto(), 0 + 0)
            TRPIddate.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(TRPDescrizione.Text) Then
            MsgBox(S_NonCompleto(), 0 + 0)
            TRPDescrizione.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(PD_ProgR) Then
            MsgBox(S_NonCompleto(), 0 + 0)
            TRPDcProgetto.Focus()
            Exit Sub
        End If
        ' Charges entered without an expense account block posting.
        If IsNothing.IsNt(PD_ContoSpese) And Not IsNothing.IsNt(TRPTransfercharges.Text) Then
            MsgBox(S_NonCompleto(), 0 + 0)
            TRPDcSpese.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(PD_ContoBanca) Then
            MsgBox(S_NonCompleto(), 0 + 0)
            TRPDCBanca1.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(PD_Val) Then
            MsgBox(S_NonCompleto(), 0 + 0)
            TRPDCValute.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(TRPC_ContoTransfers) Then
            MsgBox(S_NonCompleto(), 0 + 0)
            DCCPartner.Focus()
            Exit Sub
        End If

        ' A contact is required whenever F_UsaContatto or F_UsaBadge returns true for the partner
        ' account.
        If F_UsaContatto(TRPC_ContoTransfers) And IsNothing.IsNt(PD_Contatto) Then
            MsgBox(S_NonCompleto(), 0 + 0)
            TRPDcContatto.Focus()
            Exit Sub
        End If
        If F_UsaBadge(TRPC_ContoTransfers) And IsNothing.IsNt(PD_Contatto) Then
            MsgBox(S_NonCompleto(), 0 + 0)
            TRPDcContatto.Focus()
            Exit Sub
        End If
        If F_UsaContatto(TRC_ContoTransfers) And IsNothing.IsNt(PD_Contatto) Then
            MsgBox(S_NonCompleto(), 0 + 0)
            DCCPartner.Focus()
            Exit Sub
        End If
        ' The same expense-account rule applies to the currency charge, but here posting stops
        ' without a message.
        If IsNothing.IsNt(PD_ContoSpese) And Not IsNothing.IsNt(TRPTransfersChargeVal.Text) Then
            TRPDcSpese.Focus()
            Exit Sub
        End If
        If ControllaDate(TRPIddate.Text, TRPIddate.Text, PD_ProgR, Id_SedeGlobale) = False Then
            MsgBox(S_WrongDate(), 16)
            TRPIddate.Focus()
            Exit Sub
        Else
        End If
        If Not IsNumeric(TRPGrossTransferred.Text) Then
            MsgBox(S_NonCompleto(), 0 + 0)
            TRPGrossTransferred.Focus()
            Exit Sub
        End If
        ' A net that rounds to zero is rejected. This also keeps the division that computes
        ' TRC_Tasso from dividing by zero.
        If Not IsNumeric(TRPNetTransferred.Text) OrElse Math.Round(CDbl(TRPNetTransferred.Text), 2) = 0 Then
            MsgBox(S_NonCompleto(), 0 + 0)
            TRPNetTransferred.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(PD_Val) Then
            MsgBox(S_NonCompleto(), 0 + 0)
            TRPDCValute.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(TRPDescrizione.Text) Then
            MsgBox(S_NonCompleto(), 0 + 0)
            TRPDescrizione.Focus()
            Exit Sub
        End If
       
        If IsNothing.IsNt(Id_SedeGlobale) Then Id_SedeGlobale = Id_SedeGlobale
        ' An empty currency charge becomes zero so the subtractions below can convert it.
        If IsNothing.IsNt(TRPTransfersChargeVal.Text) Then TRPTransfersChargeVal.Text = "0,00"
        ' Example: an amount of 2000, a charge of 20 and a net of 990 give a rate of (2000 - 20) /
        ' 990 = 2 and a received value of 1980.
        TRC_Tasso = (TRPAmountInCurr.Text - TRPTransfersChargeVal.Text) / Math.Round(CDbl(TRPNetTransferred.Text), 2)
        TRC_Transferred = FormatNumber(Math.Round(CDbl(TRPNetTransferred.Text), 2), 2)
        TRC_Received = Math.Round(TRPAmountInCurr.Text - TRPTransfersChargeVal.Text, 2)
        ' When PD_Val is above 1001 the bank charge comes from the local charges. Otherwise it
        ' comes from the currency charge.
        If PD_Val > 1001 Then
            TRC_Bank = TRPTransfercharges.Text
        Else
            TRC_Bank = TRPTransfersChargeVal.Text
        End If
        TRC_Transferred = FormatNumber(Math.Round(CDbl(TRPNetTransferred.Text), 2), 2)
        ' If gross equals the rounded net, there were no charges. Received is then the full
        ' currency amount and the bank charge is zero. The text is compared with the number
        ' through implicit conversion.
        If TRPGrossTransferred.Text = Math.Round(CDbl(TRPNetTransferred.Text), 2) Then
            TRC_Received = FormatNumber(TRPAmountInCurr.Text, 2)
            TRC_Bank = 0
        End If

        On Error GoTo ErrPost
        If ControllaDate(TRPIddate.Text, TRPIddate.Text, PD_ProgR, Id_SedeGlobale) = False Then
            MsgBox(S_WrongDate(), 16)
            TRPIddate.Focus()
            Exit Sub
        Else
        End If
       
        Me.Cursor = Cursors.AppStarting

        'Memorizzo il prossimo valore libero e i precedenti
        TRPAggiorna_Lgg()
        LastNrPn.Text = TRPNumReg.Text
        Close_rrcd()
        TRPAzzeraI_Pd()

        ViewTabPage3()
        Me.Cursor = Cursors.Default
		TRPIddate.Focus()
		Exit Sub
ErrPost:
		' The cursor is restored before the message box, so the wait cursor is not left showing
		' during the error.
		Me.Cursor = Cursors.Default
		MsgBox(Err.Description, 16)
		' A row left pending in rrcd4 would keep it open, and the next posting from opening it.
		If rrcd4.State <> ADODB.ObjectStateEnum.adStateClosed AndAlso rrcd4.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd4.CancelUpdate()
		Close_rrcd()
	End Sub
	
	Private Sub TRPCommand1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TRPCommand1.Enter
        ' Focusing the post button reloads the bank text from the conti table. It joins nomeconto
        ' and contoreport with a space for the row whose idconto equals PD_ContoBanca.
        TRPDCBanca1.Text =
                     CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", PD_ContoBanca)
    End Sub

    Private Sub TRPCalcola_ControValore()
		' PD_Val 1001 forces the rate to 1,0000, and any non-numeric rate also falls back to
		' 1,0000.
		If PD_Val = 1001 Then 
			TRPExcRate.Text = "1,0000"
		End If
		If Not IsNumeric(TRPExcRate.Text) Then 
			TRPExcRate.Text = "1,0000"
		End If
		
		If IsNothing.IsNt(TRPExcRate.Text) Then
			TRPExcRate.Focus()
		End If
		
		If Not IsNumeric(TRPAmountInCurr.Text) Then TRPAmountInCurr.Text = "0,00"
		' For other PD_Val values a zero amount only sends focus to the amount field, leaving
		' gross and charges unchanged.
		If (PD_Val <> 1001 And (Not IsNumeric(TRPAmountInCurr.Text) Or TRPAmountInCurr.Text = 0)) Then
			TRPAmountInCurr.Focus()
		Else
			If Not IsNothing.IsNt(TRPAmountInCurr.Text) And Not IsNothing.IsNt(TRPExcRate.Text) Then
				' Gross is the currency amount divided by the rate, rounded to two decimals, for
				' example 2000,00 / 2 = 1000,00. The charges are derived the same way from the
				' currency charge.
				TRPGrossTransferred.Text = FormatNumber(Math.Round(TRPAmountInCurr.Text / TRPExcRate.Text, 2), 2)
			End If
			If Not IsNothing.IsNt(TRPTransfersChargeVal.Text) And Not IsNothing.IsNt(TRPExcRate.Text) Then
                TRPTransfercharges.Text = FormatNumber(Math.Round(TRPTransfersChargeVal.Text / TRPExcRate.Text, 2), 2)

            End If
        End If
    End Sub
End Class
