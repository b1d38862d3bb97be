Partial Friend Class I_PD
	Inherits System.Windows.Forms.Form

	Private Sub Eurodepositi_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Eurodepositi.KeyUp
		If e.KeyCode = System.Windows.Forms.Keys.F9 And e.Shift = 0 Then
			If IsNothing.IsNt(PD_Val) = True Then
				DcValute.Focus()
				Exit Sub
			End If
			If IsNothing.IsNt(ImportoDepositi.Text) Then Exit Sub
			If IsDate(Data.Text) = False Then
				Data.Focus()
				Exit Sub
			End If
			Eurodepositi.Text = FormatNumber(System.Math.Round(CambioUIC((DcValute.Text), CDbl(ImportoDepositi.Text), Data.Text), 2), 2, TriState.False)
		End If
		If e.KeyCode = System.Windows.Forms.Keys.F10 And e.Shift = 0 Then
			Eurodepositi.Text = FormatNumber(Cambio((DcValute.Text), CDbl(ImportoDepositi.Text), DataFattura.Text), 2, TriState.False)
		End If
	End Sub
	
	Private Sub EuroPrelievi_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Europrelievi.KeyUp
		If e.KeyCode = System.Windows.Forms.Keys.F9 And e.Shift = 0 Then
			If IsNothing.IsNt(PD_Val) = True Then
				DcValute.Focus()
				Exit Sub
			End If
			If IsNothing.IsNt(ImportoPrelievi.Text) Then Exit Sub
			If IsDate(Data.Text) = False Then
				Data.Focus()
				Exit Sub
			End If
			Europrelievi.Text = FormatNumber(System.Math.Round(CambioUIC((DcValute.Text), CDbl(ImportoPrelievi.Text), Data.Text), 2), 2, TriState.False)
		End If
		If e.KeyCode = System.Windows.Forms.Keys.F10 And e.Shift = 0 Then
			Europrelievi.Text = FormatNumber(Cambio((DcValute.Text), CDbl(ImportoPrelievi.Text), DataFattura.Text), 2, TriState.False)
		End If
	End Sub
	
	Private Sub Europrelievi_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Europrelievi.DoubleClick
		If IsNothing.IsNt(ImportoPrelievi.Text) = False And PD_Val > 1001 And IsNothing.IsNt(DataFattura.Text) = False Then
			Europrelievi.Text = FormatNumber(Cambio(DcValute.Text, ImportoPrelievi.Text, DataFattura.Text), 2, TriState.False)
			ImportoPrelievi.Text = FormatNumber(ImportoPrelievi.Text, 2, TriState.False)
		End If
	End Sub

	Private Sub Europrelievi_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Europrelievi.Enter
		On Error Resume Next

		If DataGrid2.RowCount > 0 Then
			If IsNothing.IsNt(Europrelievi.Text) = True Then
				If CDbl(saldoeuro.Text) > 0 Then
					Europrelievi.Text = FormatNumber(saldoeuro.Text, 2, TriState.False)
				Else
					Europrelievi.Text = FormatNumber(CDbl(saldoeuro.Text) * -1, 2, TriState.False)
				End If
			End If
		End If

		If PD_Val = 1001 Then
			Europrelievi.Text = FormatNumber(ImportoPrelievi.Text, 2, TriState.False)
		Else
			If IsNothing.IsNt(ImportoPrelievi.Text) = False And IsNothing.IsNt(DataFattura.Text) = False Then
				Europrelievi.Text = FormatNumber(Cambio(DcValute.Text, ImportoPrelievi.Text, DataFattura.Text), 2, TriState.False)
				ImportoPrelievi.Text = FormatNumber(ImportoPrelievi.Text, 2, TriState.False)
			End If
		End If
		With Europrelievi
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub Europrelievi_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Europrelievi.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			If IsNothing.IsNt(Europrelievi.Text) = False And IsNumeric(Europrelievi.Text) = True Then
				ImportoConVirgola = Europrelievi.Text
				ControllaVirgola(ImportoConVirgola)
				Europrelievi.Text = FormatNumber(ImportoConVirgola, 2, TriState.False)
				If PD_Val = 1001 Then
					ImportoPrelievi.Text = FormatNumber(ImportoConVirgola, 2, TriState.False)
				End If
				Eurodepositi.Text = "0,00"
				ImportoDepositi.Text = "0,00"
			Else
				Europrelievi.Text = FormatNumber(0, 2, TriState.False)
			End If

			Errore = False
			Call Salvataggio()

			If Errore = False Then
				If Errore = False Then
					If IsNothing.IsNt(saldoeuro.Text) And IsNothing.IsNt(saldo.Text) And IsNothing.IsNt(Euroavere.Text) = False Then
						Cursor = System.Windows.Forms.Cursors.Default
						Risposta = MsgBox(S_Salvo, MsgBoxStyle.YesNo + MsgBoxStyle.Question)
						If Risposta = CStr(6) Then
							Command1_Click(Command1, New System.EventArgs())
							
							Data.Enabled = True
							Data.Focus()
							Exit Sub
						End If
						Call Prepara_inserimento()
						Cursor = System.Windows.Forms.Cursors.Default
						DCBItem.Focus()
						Exit Sub
					End If
					If IsNothing.IsNt(saldoeuro.Text) And IsNothing.IsNt(saldo.Text) And IsNothing.IsNt(avere.Text) = False Then
						Cursor = System.Windows.Forms.Cursors.Default
						Risposta = MsgBox(S_Salvo, MsgBoxStyle.YesNo + MsgBoxStyle.Question)
						If Risposta = CStr(6) Then
							Command1_Click(Command1, New System.EventArgs())
							
							Data.Enabled = True
							Data.Focus()
							Exit Sub
						End If
						Call Prepara_inserimento()
						Cursor = System.Windows.Forms.Cursors.Default
						DCBItem.Focus()
						Exit Sub
					End If
					Call Prepara_inserimento()
					Cursor = System.Windows.Forms.Cursors.Default
					DCBItem.Focus()
				Else
				End If
			Else
			End If
		End If
	End Sub
	
	Private Sub Importodepositi_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImportoDepositi.Enter
		If DataGrid2 Is Nothing = False Then
			If DataGrid2.RowCount > 0 Then
				If IsNothing.IsNt(ImportoDepositi.Text) = True Then
					If CDbl(saldo.Text) < 0 Then
						ImportoDepositi.Text = FormatNumber(CDbl(saldo.Text) * -1, 2, TriState.False)
					Else
						ImportoDepositi.Text = saldo.Text
					End If
				End If
			End If
		End If
		With ImportoDepositi
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub Importodepositi_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImportoDepositi.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			If IsNumeric(ImportoDepositi.Text) = True Then
				ImportoConVirgola = ImportoDepositi.Text
				ControllaVirgola(ImportoConVirgola)
				ImportoDepositi.Text = FormatNumber(ImportoConVirgola, 2, TriState.False)
			Else
				ImportoDepositi.Text = FormatNumber(0, 2, TriState.False)
			End If
			If CDbl(ImportoDepositi.Text) > 0 Then
				ImportoPrelievi.Text = "0"
				Eurodepositi.Enabled = True
				Eurodepositi.Focus()
			Else
				ImportoPrelievi.Enabled = True
				ImportoPrelievi.Focus()
			End If
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub Importodepositi_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImportoDepositi.Leave
		On Error Resume Next
		If IsNumeric(ImportoDepositi.Text) = True Then
			ImportoConVirgola = ImportoDepositi.Text
			ControllaVirgola(ImportoConVirgola)
			ImportoDepositi.Text = FormatNumber(ImportoConVirgola, 2, TriState.False)
		End If

	End Sub
	
	Private Sub Importoprelievi_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImportoPrelievi.Enter
		If DataGrid2 Is Nothing = False Then
			If DataGrid2.RowCount > 0 Then
				If IsNothing.IsNt(ImportoPrelievi.Text) = True Then
					If CDbl(saldo.Text) > 0 Then
						ImportoPrelievi.Text = FormatNumber(saldo.Text, 2, TriState.False)
					Else
						ImportoPrelievi.Text = FormatNumber(CDbl(saldo.Text) * -1, 2, TriState.False)
					End If
				End If
			End If
		End If
		With ImportoPrelievi
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub Importoprelievi_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ImportoPrelievi.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			If IsNumeric(ImportoPrelievi.Text) = True Then
				ImportoConVirgola = ImportoPrelievi.Text
				ControllaVirgola(ImportoConVirgola)
				ImportoPrelievi.Text = FormatNumber(ImportoConVirgola, 2, TriState.False)
			End If
			If IsNumeric(ImportoPrelievi.Text) = False Then ImportoPrelievi.Text = FormatNumber(0, 2, TriState.False)
			
			If IsNothing.IsNt(ImportoDepositi.Text) = False Then
				Eurodepositi.Enabled = True
				Eurodepositi.Focus()
				
			Else
				If CDbl(ImportoPrelievi.Text) > 0 Then
					ImportoDepositi.Text = "0,00"
					Europrelievi.Enabled = True
					Europrelievi.Focus()
				Else
				End If
			End If

		End If
	End Sub

	Private Sub ImportoPrelievi_KeyUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ImportoPrelievi.KeyUp
		If e.KeyValue = 9 Then
			If IsNothing.IsNt(ImportoDepositi.Text) = False Then
				Eurodepositi.Enabled = True
				Eurodepositi.Focus()
				
			Else
				If CDbl(ImportoPrelievi.Text) > 0 Then
					ImportoDepositi.Text = "0,00"
					Europrelievi.Enabled = True
					Europrelievi.Focus()
				Else
					Eurodepositi.Enabled = True
					Eurodepositi.Focus()
				End If
			End If
			
		End If
	End Sub

	Private Sub Importoprelievi_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ImportoPrelievi.Leave
		On Error Resume Next
		If IsNumeric(ImportoPrelievi.Text) = True Then
			ImportoConVirgola = ImportoPrelievi.Text
			ControllaVirgola(ImportoConVirgola)
			ImportoPrelievi.Text = FormatNumber(ImportoConVirgola, 2, TriState.False)
		End If
		
		If IsNothing.IsNt(ImportoDepositi.Text) = False Then
			Eurodepositi.Enabled = True
			Eurodepositi.Focus()
			
		Else
			If CDbl(ImportoPrelievi.Text) > 0 Then
				ImportoDepositi.Text = "0,00"
				Europrelievi.Enabled = True
				Europrelievi.Focus()
			Else
				Eurodepositi.Enabled = True
				Eurodepositi.Focus()
			End If
		End If
		
	End Sub
	
	Private Sub NumeroFattura_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NumeroFattura.Enter
		With NumeroFattura
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub NumeroFattura_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NumeroFattura.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			If IsNothing.IsNt(NumeroFattura.Text) = False And IsNothing.IsNt(PD_Contatto) = False Then
				TblInput = " select *"
				TblInput = TblInput + " FROM partitadoppia"
				TblInput = TblInput + " where"
				TblInput = TblInput + " idcontatto = " & PD_Contatto
				TblInput = TblInput + " and "
				TblInput = TblInput + " numerofatturaacquisto like ?"
				Dim cmdFattura As New ADODB.Command
				cmdFattura.ActiveConnection = cn
				cmdFattura.CommandText = TblInput
				cmdFattura.Parameters.Append(cmdFattura.CreateParameter("numerofattura", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, System.Math.Max(1, Len(NumeroFattura.Text)), NumeroFattura.Text))
				rrcd0.Open(cmdFattura, , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
				If rrcd0.EOF = False Then
					ITA = "E' già stata registrata una fattura con lo stesso numero" & vbCrLf & "Vuoi registrare ugualmente ?"
					ENG = "Invoice number already exists, double it?"
					ESP = "Ya existe el número de la factura, el doble que?"
					POR = "Número da fatura já existe, duplicá-la?"
					FRA = "Numéro de facture existe déjà, le doubler?"
					If MsgBox(S_Ask, MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
						rrcd0.Close()
						DataFattura.Focus()
					Else
						rrcd0.Close()
						With NumeroFattura
							.Select(0, Len(.Text))
						End With
					End If
				Else
					rrcd0.Close()
					DataFattura.Focus()
				End If
			Else
				DataFattura.Focus()
			End If
		End If
	End Sub
	
	Private Sub Option10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option10.Click
		If eventSender.Checked Then
			Option11.Checked = False
			Option12.Checked = False
			CaricaDcBitem()
		End If
	End Sub

	Private Sub Option11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option11.Click
		If eventSender.Checked Then
			Option10.Checked = False
			Option12.Checked = False
			CaricaDcBitem()

		End If
	End Sub

	Private Sub Option12_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Option12.Click
		If eventSender.Checked Then
			Option10.Checked = False
			Option11.Checked = False
			CaricaDcBitem()

		End If
	End Sub

	Private Sub Ref_Nr_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Ref_Nr.Enter
		With Ref_Nr
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub Ref_Nr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Ref_Nr.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			NrPr.Focus()
		End If
	End Sub
	
	Private Sub NrPr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NrPr.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			If V_vellalor = True Then
				DcValute.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
				DcValute.Enabled = True
				DcValute.Focus()
				Exit Sub
			End If
			If F_Economico(PD_Conto) = True Then
				NrRes.Focus()
			Else
				DcValute.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
				DcValute.Enabled = True
				Quantita.Focus()
			End If
		End If
	End Sub
	
	Private Sub NrPr_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NrPr.Enter
		With NrPr
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub NrRes_Enter(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles NrRes.Enter
		With NrRes
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub NrRes_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NrRes.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			DcValute.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
			DcValute.Enabled = True
			Quantita.Focus()
		End If
	End Sub
	
	Private Sub Quantita_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Quantita.Enter
		On Error Resume Next
		With Quantita
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub Quantita_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Quantita.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			If IsNumeric(Quantita.Text) = True And IsNothing.IsNt(Quantita.Text) = False Then
				ImportoConVirgola = Quantita.Text
				ControllaVirgola(ImportoConVirgola)
				Quantita.Text = FormatNumber(ImportoConVirgola, 2, TriState.False)
			End If
			DcValute.Focus()
		End If
	End Sub
	
	Private Sub Prepara_inserimento()
		
		Call Azzera()

		Tuttibi = 0
		On Error Resume Next

		DcProgetto.Focus()
	End Sub

	Private Sub Visualizza_Valuta()
		If IsNothing.IsNt(PD_Val) = False Then
			DcValute.Text = CaricaValore("valute", "descrizione", "id", PD_Val)
			Exit Sub
		End If
		
		TblInput = "Select idValuta FROM TempLgg" & NomePc & " where not idValuta is null group by idValuta"
		rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		On Error Resume Next
		PD_Val = rrcd0.Fields("IdValuta").Value
		rrcd0.Close()
		DcValute.Text = CaricaValore("valute", "descrizione", "id", PD_Val)
	End Sub
	
End Class
