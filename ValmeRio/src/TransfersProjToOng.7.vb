' Handles the entry side of a form that moves an amount from a project to an NGO. Combo events
' keep the office and currency ids (C_SedeAmm, C_SedeAmm1, C_ValutaSC, C_ValutaC) in step with
' their displayed text and move focus forward. Command1_Click checks the required fields, then
' posts an outgoing ("Scarica") transaction with negated amounts and an incoming ("Carica") one
' with the amounts restored. It then records the transaction numbers in Numerotransazione_S, _D
' and _C in one partitadoppiaCollegate row. Azzera resets the inputs after a posting finishes or
' fails, and DiffCambioCambiati_Enter derives the rate and exchange difference from the typed
' amounts.
Partial Public Class TransfersProjToOng
	Inherits System.Windows.Forms.Form
	Private Sub ComboSedeAmm_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSedeAmm.SelectionChangeCommitted
		If ComboSedeAmm.SelectedValue Is Nothing Then Return
		' The committed value, not the typed text, becomes C_SedeAmm, and Visualizza is called
		' only after it is stored.
		C_SedeAmm = ComboSedeAmm.SelectedValue
		ComboSedeAmm.Text = ComboSedeAmm.GetItemText(ComboSedeAmm.SelectedItem)
		Visualizza()
		DataCombo1.Focus()
	End Sub
	Private Sub ComboSedeAmm_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm.Enter
		' On entry both office combos are reloaded by id from elencosedi, so partly typed text is
		' replaced with the stored city. The text is then fully selected so typing overwrites it.
		ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
		ComboSede.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeC)
		ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
		ComboSedeAmm.SelectionStart = 0
		ComboSedeAmm.SelectionLength = Len(ComboSedeAmm.Text)
	End Sub
	Private Sub ComboSedeAmm_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		' Enter (13) and Tab (9) are swallowed. The stored city name is restored before refreshing
		' and moving to the currency combo, but only when C_SedeAmm holds a value.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			e.Handled = True
			If Not IsNothing.IsNt(C_SedeAmm) Then
				ComboSedeAmm.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
			End If
			Visualizza()
			DataCombo1.Focus()
		End If
	End Sub
	Private Sub ComboSedeAmm_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ComboSedeAmm.KeyUp
		' F3 without Shift opens the filtered office list instead of moving on.
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F3 And eventArgs.Shift = 0 Then
			VisualizzaFiltraAmm()
		End If
	End Sub
	Private Sub ComboSedeAmm1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSedeAmm1.SelectionChangeCommitted
		If ComboSedeAmm1.SelectedValue Is Nothing Then Return
		C_SedeAmm1 = ComboSedeAmm1.SelectedValue
		ComboSedeAmm1.Text = ComboSedeAmm1.GetItemText(ComboSedeAmm1.SelectedItem)
		DataCombo2.Focus()
	End Sub
	Private Sub ComboSedeAmm1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboSedeAmm1.Enter
		' With no second office chosen yet, it defaults to C_SedeDestino before its name is
		' loaded.
		If IsNothing.IsNt(C_SedeAmm1) Then
			C_SedeAmm1 = C_SedeDestino
		End If
		ComboSedeAmm1.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)
		ComboSedeAmm1.Select(0, Len(ComboSedeAmm1.Text))
	End Sub
	Private Sub ComboSedeAmm1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles ComboSedeAmm1.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			e.Handled = True
			' On Enter or Tab with no second office, it falls back to C_SedeCompetenza_C when that
			' has a value.
			If IsNothing.IsNt(C_SedeAmm1) And Not IsNothing.IsNt(C_SedeCompetenza_C) Then
				C_SedeAmm1 = C_SedeCompetenza_C
				ComboSedeAmm1.Text = CaricaValoriControlli.CaricaValore("elencosedi", "città", "idsede", C_SedeAmm1)
			End If
			DataCombo2.Focus()
		End If
	End Sub
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		' Runtime errors go to ErrHand, which shows the message and resumes at Esci so Azzera
		' still runs. Validation failures exit before Esci and leave the entered data for
		' correction.
		On Error GoTo ErrHand
		' If the result of either pre-check satisfies IsNothing.IsNt, a warning is shown and
		' nothing is posted.
		If IsNothing.IsNt(F_ProgettiCreditiOng()) Then
			MsgBox(S_WarnAccNgosCredits)
			Exit Sub
		End If
		
		If IsNothing.IsNt(F_ProgettiDebiti_V_Ong()) Then
			MsgBox(S_WarnAccDebitsToNgo)
			Exit Sub
		End If
		
		If IsNothing.IsNt(Description.Text) Then
			Description.Focus()
			Exit Sub
		End If
		If Not IsDate(Iddate.Text) Then
			MsgBox(S_WrongDate, MsgBoxStyle.Critical)
			Iddate.Focus()
			Exit Sub
		End If
		' An exchange difference or bank charge may only be entered with its account chosen;
		' otherwise focus goes to that account's combo.
		If IsNothing.IsNt(C_ContoDiffC) And Not IsNothing.IsNt(DiffCambioCambiati.Text) Then
			DcDCambio.Focus()
			Exit Sub
		End If
		
		If IsNothing.IsNt(C_ContoSpese_C) And Not IsNothing.IsNt(Bankcharges.Text) Then
			DcSpese.Focus()
			Exit Sub
		End If
		
		If IsNothing.IsNt(C_ProgettoRendiconto) Then
			DcProgetto.Focus()
			Exit Sub
		End If
		'progetto di destinazione
		If IsNothing.IsNt(C_progetto_Crendiconto_C) Then
			DcProgetto.Focus()
			Exit Sub
		End If
		If IsNothing.IsNt(C_contobanca) Then
			DCBanca1.Focus()
			Exit Sub
		End If
		If IsNothing.IsNt(Description.Text) Then
			Description.Focus()
			Exit Sub
		End If
		If IsNothing.IsNt(C_ContoBanca_C) Then
			DcBanca2.Focus()
			Exit Sub
		End If
		If IsNothing.IsNt(C_SedeC) Then
			DcProgetto.Focus()
			Exit Sub
		End If
		If IsNothing.IsNt(C_SedeAmm) Then
			DcProgetto.Focus()
			Exit Sub
		End If
		If IsNothing.IsNt(C_SedeCompetenza_C) Then
			DcProgetto.Focus()
			Exit Sub
		End If
		If IsNothing.IsNt(C_SedeAmm1) Then
			DcProgetto.Focus()
			Exit Sub
		End If
		' Id_Progetto is set to the source project before the date checks run.
		Id_Progetto = C_ProgettoRendiconto
		
		' The date is checked against both the source and the destination project, used as both
		' ends of the range, for Sede_Passaggio.
		If ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_ProgettoRendiconto, Sede_Passaggio) = False Then MsgBox(S_WrongDate, MsgBoxStyle.Critical) : Iddate.Focus() : Exit Sub
		
		If ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_progetto_Crendiconto_C, Sede_Passaggio) = False Then MsgBox(S_WrongDate, MsgBoxStyle.Critical) : Iddate.Focus() : Exit Sub
		
		' OrElse skips the comparison with 0 when the text is not numeric. Both rates must be
		' numeric and non-zero.
		If Not IsNumeric(ExchangeRate.Text) OrElse ExchangeRate.Text = 0 Then
			MsgBox(S_NonCompleto)
			AmountInCurrency.Focus()
			Exit Sub
		End If
		If Not IsNumeric(ExchangeRate_C.Text) OrElse ExchangeRate_C.Text = 0 Then
			MsgBox(S_NonCompleto)
			AmountInCurrency.Focus()
			Exit Sub
		End If
		
		If Not IsNumeric(NetTransferred.Text) Or IsNothing.IsNt(NetTransferred.Text) Then
			MsgBox(S_NonCompleto)
			NetTransferred.Focus()
			Exit Sub
		End If
		If Not IsNumeric(NetTransferred.Text) Or IsNothing.IsNt(NetTransferred.Text) Then
			MsgBox(S_NonCompleto)
			NetTransferred.Focus()
			Exit Sub
		End If
		If Not IsNothing.IsNt(Bankcharges.Text) And IsNothing.IsNt(C_ContoSpese_C) Then
			MsgBox(S_NonCompleto)
			DcSpese.Focus()
			Exit Sub
		End If
		If IsNothing.IsNt(C_ValutaSC) Then
			MsgBox(S_NonCompleto)
			DataCombo1.Focus()
			Exit Sub
		End If
		If Not IsNumeric(grossbirr.Text) Or IsNothing.IsNt(grossbirr.Text) Then
			MsgBox(S_NonCompleto)
			grossbirr.Focus()
			Exit Sub
		End If
		If Not IsNumeric(received.Text) Or IsNothing.IsNt(received.Text) Then
			MsgBox(S_NonCompleto)
			received.Focus()
			Exit Sub
		End If
		If IsNothing.IsNt(C_ValutaC) Then
			MsgBox(S_NonCompleto)
			Exit Sub
		End If
		If IsNothing.IsNt(C_ValutaSC) Then
			MsgBox(S_NonCompleto)
			Exit Sub
		End If
		If IsNothing.IsNt(C_ValutaSC) Then C_ValutaSC = C_ValutaSC
		' The amounts are negated for the outgoing transaction, e.g. 1.500,00 becomes -1.500,00
		' with two decimals. They are negated back after the outgoing save, so the incoming side
		' gets positive values.
		AmountInCurrency.Text = FormatNumber(AmountInCurrency.Text * -1, 2)
		NetTransferred.Text = FormatNumber(NetTransferred.Text * -1, 2)
		'valutaC e valutaSC non sono valorizzate sullla transazione di sfrido
		'quindi se una di queste è null la transazione è in un'altra valuta diversa dalle due valute
		If Not IsNumeric(C_ValutaC) Or Not IsNumeric(C_ValutaSC) Then
			MsgBox(S_SelCurr)
			Exit Sub
		End If
		' Outgoing step, run with the negated amounts.
		AggLgg_ProjToOngScarica()
		Salva_ProjToOngScarica()
		AmountInCurrency.Text = FormatNumber(AmountInCurrency.Text * -1, 2)
		NetTransferred.Text = FormatNumber(NetTransferred.Text * -1, 2)
		' Incoming step. The exchange-difference update runs only when a difference is present.
		AggLgg_ProjToOngCarica()
		SalvaRiga()
		SalvaRigaS()
		SalvaRigaOneri()
		If Not IsNothing.IsNt(DiffCambioCambiati.Text) Then Aggiorna_LggDiffCambi()
		Salva_ProjToOngCarica()
		
		AggLgg_ProjToOngStorni()
		' The query matches any of the three transaction numbers in any of the three number
		' columns. The D number is included only when present. CLng needs numeric text in the C
		' and S boxes; otherwise the error handler takes over.
		Dim rs As ADODB.Recordset = rrcd1
		sql = "select * from partitadoppiaCollegate"
		sql = sql & vbNewLine & " where ("
		sql = sql & vbNewLine & " numerotransazione = " & CLng(Numerotransazione_C.Text)
		sql = sql & vbNewLine & " or"
		sql = sql & vbNewLine & " numerotransazione1 = " & CLng(Numerotransazione_C.Text)
		sql = sql & vbNewLine & " or"
		sql = sql & vbNewLine & " numerotransazione2 = " & CLng(Numerotransazione_C.Text)
		If Not IsNothing.IsNt(Numerotransazione_D.Text) Then
			sql = sql & vbNewLine & " or"
			sql = sql & vbNewLine & " numerotransazione = " & CLng(Numerotransazione_D.Text)
			sql = sql & vbNewLine & " or"
			sql = sql & vbNewLine & " numerotransazione1 = " & CLng(Numerotransazione_D.Text)
			sql = sql & vbNewLine & " or"
			sql = sql & vbNewLine & " numerotransazione2 = " & CLng(Numerotransazione_D.Text)
		End If
		
		sql = sql & vbNewLine & " or"
		sql = sql & vbNewLine & " numerotransazione = " & CLng(Numerotransazione_S.Text)
		sql = sql & vbNewLine & " or"
		sql = sql & vbNewLine & " numerotransazione1 = " & CLng(Numerotransazione_S.Text)
		sql = sql & vbNewLine & " or"
		sql = sql & vbNewLine & " numerotransazione2 = " & CLng(Numerotransazione_S.Text)
		' The office is Sede_Passaggio when it has a value, else Identificasede.Id_SedeGlobale.
		' The same rule applies when idsede is written below.
		If IsNothing.IsNt(Sede_Passaggio) Then
			sql = sql & vbNewLine & " ) and idsede = " & Identificasede.Id_SedeGlobale
		Else
			sql = sql & vbNewLine & " ) and idsede = " & Sede_Passaggio
		End If
		rs.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		' With no match a new link row is added; otherwise the first matching row is overwritten
		' under a pessimistic lock.
		If rs.EOF Then
			rs.AddNew()
		End If
		' Form records the form's Name, cut to 100 characters.
		rs.Fields("Form").Value = Microsoft.VisualBasic.Left(Name, 100)
		' All number columns start at 0, so a missing number is stored as 0 and NumeroTransazione3
		' stays 0. S goes to numerotransazione, D to NumeroTransazione1 and C to
		' NumeroTransazione2.
		rs.Fields("numerotransazione").Value = 0
		rs.Fields("NumeroTransazione1").Value = 0
		rs.Fields("NumeroTransazione2").Value = 0
		rs.Fields("NumeroTransazione3").Value = 0
		If Not IsNothing.IsNt(Numerotransazione_S.Text) Then rs.Fields("numerotransazione").Value = Numerotransazione_S.Text
		If Not IsNothing.IsNt(Numerotransazione_D.Text) Then rs.Fields("NumeroTransazione1").Value = Numerotransazione_D.Text
		If Not IsNothing.IsNt(Numerotransazione_C.Text) Then rs.Fields("NumeroTransazione2").Value = Numerotransazione_C.Text
		If IsNothing.IsNt(Sede_Passaggio) Then
			rs.Fields("idsede").Value = Identificasede.Id_SedeGlobale
		Else
			rs.Fields("idsede").Value = Sede_Passaggio
		End If
		rs.Update()
		rs.Close()
		
		rs = Nothing
		' Runs only after the link row has been saved.
		E_UpdateDataFattura()
Esci: 
		Azzera()
		Exit Sub
ErrHand: 
		MsgBox(Err.Description)
		Resume Esci
	End Sub
	''' <summary>
	''' Clears the amounts to "0,00" and empties the transaction number boxes. It also disables
	''' Command1, resets the office ids and charges account, and shows the destination project's
	''' short title in Combo51. C_progetto_Crendiconto_C itself is kept.
	''' </summary>
	Private Sub Azzera()
		C_Contatto = 0
		DataCombo4.Text = ""
		Iddate.Text = ""
		
		' From here, a failing assignment is skipped and the reset continues with the next line.
		On Error Resume Next
		grossbirr.Text = "0,00"
		AmountInCurrency.Text = "0,00"
		NetTransferred.Text = "0,00"
		Bankcharges.Text = "0,00"
		received.Text = "0,00"
		NetTransferred.Text = "0,00"
		Numerotransazione_C.Text = ""
		Numerotransazione_S.Text = ""
		Numerotransazione_D.Text = ""
		Bankcharges.Text = "0,00"
		CambiatiInforEuro.Text = FormatNumber(0, 2)
		DiffCambioCambiati.Text = FormatNumber(0, 2)
		Command1.Enabled = False
		DcSpese.Text = "Seleziona"
		
		C_SedeAmm = 0
		C_SedeAmm1 = 0
		C_ContoSpese_C = 0
		Combo51.Text = CaricaValoriControlli.CaricaValore("progetti", "titolobreve", "id", C_progetto_Crendiconto_C)
	End Sub
	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		Me.Close()
	End Sub
	Private Sub DataCombo1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo1.SelectionChangeCommitted
		If DataCombo1.SelectedValue Is Nothing Then Return
		' One selection sets both currencies to the same id, so C_ValutaC follows C_ValutaSC.
		C_ValutaSC = DataCombo1.SelectedValue
		DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)
		If Not IsNothing.IsNt(C_ValutaSC) Then
			C_ValutaC = C_ValutaSC
			AmountInCurrency.Focus()
		Else
		End If
	End Sub
	Private Sub DataCombo1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo1.Enter
		With DataCombo1
			DataCombo1.Select(0, Len(DataCombo1.Text))
		End With
	End Sub
	Private Sub DataCombo1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		' Tab keeps focus on this combo. Enter copies the currency to C_ValutaC and reloads both
		' currency descriptions from valute by id.
		If KeyAscii = 9 Then
			e.Handled = True
			DataCombo1.Focus()
		ElseIf KeyAscii = 13 Then 
			e.Handled = True
			If Not IsNothing.IsNt(C_ValutaSC) Then
				C_ValutaC = C_ValutaSC
				If Not IsNothing.IsNt(C_ValutaC) Then DataCombo2.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_ValutaC)
				If Not IsNothing.IsNt(C_ValutaSC) Then DataCombo1.Text = CaricaValoriControlli.CaricaValore("valute", "descrizione", "id", C_ValutaSC)
				AmountInCurrency.Focus()
			Else
				
			End If
		End If
	End Sub
	Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter
		With DataCombo2
			DataCombo2.Select(0, Len(DataCombo2.Text))
		End With
	End Sub
	Private Sub Description_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Description.Enter
		With Description
			.Select(0, Len(.Text))
		End With
	End Sub
	Private Sub Description_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Description.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			' Enter moves on only when the description is filled.
			If Not IsNothing.IsNt(Description.Text) Then ComboSede1.Focus()
		End If
	End Sub
	Private Sub DiffCambioCambiati_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DiffCambioCambiati.Enter
		' Entry is refused until DataCombo2 shows a real currency, neither empty nor the
		' "Seleziona" placeholder, and grossbirr is filled. Focus is sent back to the missing
		' field.
		If IsNothing.IsNt(DataCombo2.Text) Then
			DataCombo2.Focus()
			Exit Sub
		End If
		If DataCombo2.Text = "Seleziona" Then
			DataCombo2.Focus()
			Exit Sub
		End If
		If IsNothing.IsNt(grossbirr.Text) Then
			grossbirr.Focus()
			Exit Sub
		End If
		If IsNothing.IsNt(CambiatiInforEuro.Text) OrElse CDbl(CambiatiInforEuro.Text) = 0 Then
			ExchangeRate_C.Text = FormatNumber(1, 6)
		Else
			' The rate is the gross amount divided by the converted amount, rounded to 6 places.
			' For example 1000 / 25 = 40.000000. With no or a zero converted amount the rate is 1.
			ExchangeRate_C.Text = FormatNumber(Math.Round(grossbirr.Text / CambiatiInforEuro.Text, 6), 6)
		End If
		' An empty net amount takes the converted amount, which gives a difference of 0,00.
		' Otherwise the difference is net minus converted, e.g. 1.020,00 − 1.000,00 = 20,00. The
		' "+ 0" terms turn the text into numbers before subtracting.
		If IsNothing.IsNt(NetTransferred.Text) Then NetTransferred.Text = CambiatiInforEuro.Text
		If Not IsNothing.IsNt(NetTransferred.Text) Then
			DiffCambioCambiati.Text = FormatNumber(NetTransferred.Text + 0 - (CambiatiInforEuro.Text + 0), 2)
		Else
			DiffCambioCambiati.Text = FormatNumber(0, 2)
		End If
		' The computed difference is selected so a typed value replaces it.
		With DiffCambioCambiati
			.Select(0, Len(.Text))
		End With
	End Sub
End Class
