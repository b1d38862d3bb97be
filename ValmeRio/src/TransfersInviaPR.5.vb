' Handles data entry for one headquarters transfer record on this form. Key and focus handlers
' format the gross, net, bank-charge and received amounts to two decimals, and they keep the
' exchange rate (gross divided by net, six decimals) in step as the user moves between fields.
' Visualizza fills the controls and the shared C_ identifiers from the Transfershq row named by
' Id_Transferhq. Salva_Trasf_HqToHq writes those same controls and identifiers back, and it adds a
' new row when IsNt holds for Id_Transferhq. Amounts are always written with the opposite sign to
' the one on screen: InvertiSegno flips them around the write, and Visualizza can flip a loaded
' negative gross back for display.
Option Strict Off
Option Explicit On

Imports ADODB
Partial Friend Class TransfersInviaPR
	Inherits System.Windows.Forms.Form
	
	'Variabili di ANAG_da_passare
	
	'Variabili di Anagrafica
	
	Private Sub Grossbirr_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles grossbirr.KeyPress
		' Enter (13) and Tab (9) both mean confirm and advance, and Handled keeps the key from
		' reaching the box. A zero gross keeps focus here and a non-numeric one is selected for
		' retyping. Only a non-zero number is formatted and passes focus to NetTransferred.
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			If IsNumeric(grossbirr.Text) Then
				If CDbl(grossbirr.Text) = 0 Then
					grossbirr.Focus()
				Else
					Call ControllaVirgola(grossbirr.Text)
					grossbirr.Text = FormatNumber(grossbirr.Text, 2)
					NetTransferred.Focus()
				End If
			Else
				With grossbirr
					.Select(0, Len(.Text))
				End With
				grossbirr.Focus()
			End If
		End If
	End Sub
	
	
	Private Sub Grossbirr_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles grossbirr.Leave
		If Not IsNumeric(grossbirr.Text) Then
			grossbirr.Text = "0,00"
		Else
			grossbirr.Text = FormatNumber(grossbirr.Text, 2)
		End If
		' Non-numeric net text is reset so that the division below can convert it. Text for which
		' IsNt holds is left alone and goes to the fallback branch.
		If Not IsNumeric(NetTransferred.Text) And Not IsNt(NetTransferred.Text) Then
			NetTransferred.Text = "0,00"
		End If
		
		' AndAlso stops CDbl from running on net text that IsNt accepts. Example: gross 1500 and
		' net 100 give xRate_C = 15, shown as 15.000000.
		If Not IsNt(NetTransferred.Text) AndAlso CDbl(NetTransferred.Text) <> 0 Then
			xRate_C = Math.Round(CDbl(grossbirr.Text) / CDbl(NetTransferred.Text), 6)
			ExchangeRate.Text = FormatNumber(xRate_C, 6)
		Else
			' With no net amount, or a zero one, the rate falls back to 1.
			xRate_C = 1
			ExchangeRate.Text = FormatNumber(xRate_C, 6)
		End If
		
	End Sub
	
	Private Sub IdDataBilancio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles IdDataBilancio.Enter
		With IdDataBilancio
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub IdDataBilancio_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles IdDataBilancio.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			
			
			If IsNt(IdDataBilancio.Text) Then
				Exit Sub
			End If
			' Val_Data and valida are shared with Formatta_data. Both are read back after the
			' call: valida as the verdict and Val_Data as the date text to show.
			Val_Data = IdDataBilancio.Text
			Call Formatta_data(Val_Data, valida)
			' An invalid date for which IsNt is false keeps focus with its text selected. Every
			' other outcome ends with focus on DcProgetto.
			If Not valida And Not IsNt(Val_Data) Then
				With IdDataBilancio
					.Select(0, Len(.Text))
				End With
				IdDataBilancio.Focus()
				Exit Sub
			ElseIf valida Then 
				' A valid date is written back and copied into Iddate, which is the control
				' Salva_Trasf_HqToHq saves.
				IdDataBilancio.Text = Val_Data
				If Not IsNt(IdDataBilancio.Text) Then
					IdDataBilancio.Text = Val_Data
					Iddate.Text = ((IdDataBilancio.Text))
				End If
				DcProgetto.Focus()
				
			End If
			
			DcProgetto.Focus()
			
		End If
	End Sub
	
	Private Sub NetTransferred_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NetTransferred.Enter
		If IsNt(NetTransferred.Text) Then
			' The net box is prefilled only when it is blank by IsNt and a gross amount, a
			' currency in DataCombo3 and a real date are all present. F_CambioInforEuro receives
			' the gross as Decimal, the date and the currency text.
			If Not IsNt(grossbirr.Text) And Not IsNt(DataCombo3.Text) And IsDate(IdDataBilancio.Text) Then
				NetTransferred.Text = F_CambioInforEuro(CDec(grossbirr.Text), CDate(IdDataBilancio.Text), (DataCombo3.Text))
			End If
		End If
		
		With NetTransferred
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub NetTransferred_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NetTransferred.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			If IsNumeric(NetTransferred.Text) Then
				Call ControllaVirgola(NetTransferred.Text)
				NetTransferred.Text = FormatNumber(NetTransferred.Text, 2)
				' The rate is refreshed as gross / net, so 1500 and 100 give 15. A non-numeric
				' entry is reset to zero and focus stays, so the user must enter it again.
				If Not IsNt(NetTransferred.Text) Then ExchangeRate.Text = (Math.Round(CDbl(grossbirr.Text) / CDbl(NetTransferred.Text), 6))
				Bankcharges.Focus()
			Else
				NetTransferred.Text = FormatNumber(0, 2)
			End If
		End If
	End Sub
	
	Private Sub Received_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles received.Enter
		' Defaulting the three boxes to zero ensures the CDbl calls below always have numbers to
		' convert.
		If Not IsNumeric(grossbirr.Text) Then
			grossbirr.Text = "0,00"
		End If
		If Not IsNumeric(NetTransferred.Text) Then
			NetTransferred.Text = "0,00"
		End If
		If Not IsNumeric(Bankcharges.Text) Then
			Bankcharges.Text = "0,00"
		End If
		' Received is derived as gross minus bank charges and ignores the net amount. Gross 1500
		' and charges 25 give 1475.00.
		received.Text = FormatNumber(CDbl(grossbirr.Text) - CDbl(Bankcharges.Text), 2)
		If Not IsNt(NetTransferred.Text) Then
			ExchangeRate.Text = FormatNumber(CDbl(grossbirr.Text) / CDbl(NetTransferred.Text), 6)
		Else
			ExchangeRate.Text = FormatNumber(1, 6)
		End If
	End Sub
	
	Private Sub Received_KeyPress(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles received.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			If IsNumeric(received.Text) Then
				' This follows the same rule as the gross box: zero keeps focus, and a non-zero
				' number is formatted and moves on to Description.
				If CDbl(received.Text) = 0 Then
					received.Focus()
				Else
					Call ControllaVirgola(received.Text)
					received.Text = FormatNumber(received.Text, 2)
					Description.Focus()
				End If
			Else
				With received
					.Select(0, Len(.Text))
				End With
				received.Focus()
			End If
		End If
	End Sub
	
	Private Sub Received_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles received.Leave
		' Leaving the box always leaves a two-decimal value, using zero when IsNt holds.
		If Not IsNt(received.Text) Then
			received.Text = FormatNumber(received.Text, 2)
		Else
			received.Text = FormatNumber(0, 2)
		End If
	End Sub
	
	
	Private Sub Visualizza()
		Dim RsAnagTesto As ADODB.Recordset
		
		If IsNt((Id_Transferhq)) Then
			Exit Sub
		End If
		
		' Inserimento is cleared before the lookup, so the form is in editing mode even when no
		' row is found.
		Inserimento = False
		
		RsAnagTesto = New ADODB.Recordset
		' Id_Transferhq is joined into the SQL as text. An empty result only closes the recordset
		' and leaves the controls as they were.
		RsAnagTesto.Open("Select * from Transfershq where id=" & CStr(Id_Transferhq), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		
		If RsAnagTesto.EOF = True Then
			RsAnagTesto.Close()
		Else 
			
			If Not IsNt(RsAnagTesto.Fields("Iddate").Value) Then
				Iddate.Text = RsAnagTesto.Fields("Iddate").Value
				IdDataBilancio.Text = RsAnagTesto.Fields("Iddate").Value
			End If
			If Not IsNt(RsAnagTesto.Fields("NetTransferred").Value) Then
				NetTransferred.Text = FormatNumber(RsAnagTesto.Fields("NetTransferred").Value, 2)
			End If
			If Not IsNt(RsAnagTesto.Fields("grossbirr").Value) Then
				grossbirr.Text = FormatNumber(RsAnagTesto.Fields("grossbirr").Value, 2)
			End If
			If Not IsNt(RsAnagTesto.Fields("bankcharges").Value) Then
				Bankcharges.Text = FormatNumber(RsAnagTesto.Fields("bankcharges").Value, 2)
			End If
			If Not IsNt(RsAnagTesto.Fields("Received").Value) Then
				received.Text = FormatNumber(RsAnagTesto.Fields("Received").Value, 2)
			End If
			If Not IsNt(RsAnagTesto.Fields("ExchangeRate").Value) Then
				ExchangeRate.Text = FormatNumber(RsAnagTesto.Fields("ExchangeRate").Value, 6)
			End If
			If Not IsNt(RsAnagTesto.Fields("numerotransazione").Value) Then
				
				Numerotransazione.Text = RsAnagTesto.Fields("numerotransazione").Value
			Else
				Numerotransazione.Text = 0
			End If
			' ************ sede amministrativa *************
			If Not IsNt(RsAnagTesto.Fields("IdSedeAmm").Value) Then
				' The C_ values loaded here are the ones Salva_Trasf_HqToHq later writes back to
				' the same columns.
				C_SedeAmm = RsAnagTesto.Fields("IdSedeAmm").Value
			End If
			If Not IsNt((C_SedeAmm)) Then
				
				ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
			End If
			If Not IsNt(RsAnagTesto.Fields("idorigine").Value) Then
				C_SedeOrigine = RsAnagTesto.Fields("idorigine").Value
			End If
			If Not IsNt(RsAnagTesto.Fields("IdDestinazione").Value) Then
				C_SedeDestino = RsAnagTesto.Fields("IdDestinazione").Value
			End If
			
			If Not IsNt(RsAnagTesto.Fields("idprogetto").Value) Then
				C_progetto_Crendiconto_C = RsAnagTesto.Fields("idprogetto").Value
				
				DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Crendiconto_C)
			Else
				C_progetto_Crendiconto_C = 0
			End If
			' Carica_Conti_C runs before the bank account lookup and again after the charges
			' account. The charges list is reloaded only when IDContoSpese is not null.
			Carica_Conti_C()
			
			If Not IsNt(RsAnagTesto.Fields("IDContoBanca").Value) Then
				C_ContoBanca_C = RsAnagTesto.Fields("IDContoBanca").Value
				
				If Not IsNt((C_ContoBanca_C)) Then
					'ricerca banca
					DCBanca1.Text = CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", C_ContoBanca_C)
				End If
			End If
			
			If Not IsNt(RsAnagTesto.Fields("IDContoSpese").Value) Then
				C_ContoSpese_C = RsAnagTesto.Fields("IDContoSpese").Value
				Carica_Conti_C_spese()
				If Not IsNt((C_ContoSpese_C)) Then
					DcSpese.Text = CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", C_ContoSpese_C)
				End If
			End If
			Carica_Conti_C()
			If Not IsNt(RsAnagTesto.Fields("idsede").Value) Then
				
				C_SedeC = RsAnagTesto.Fields("idsede").Value
				If Not IsNt((C_SedeC)) Then
					'ricerca sede
					ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
				End If
			End If
			If Not IsNt(RsAnagTesto.Fields("Valuta").Value) Then
				C_Valuta_1_C = RsAnagTesto.Fields("Valuta").Value
			Else
				C_Valuta_1_C = 0
			End If
			If Not IsNt(RsAnagTesto.Fields("ValutaCaricata").Value) Then
				C_Valuta_2_C = RsAnagTesto.Fields("ValutaCaricata").Value
			Else
				C_Valuta_2_C = 0
			End If
			
			' The currency list depends on C_SedeC, so it must be built after idsede is read.
			' Project 10000001 replaces it with the list for Id_SedeGlobale.
			Call CaricaCB(DataCombo3, (StringaCaricaValute(C_SedeC)), "descrizione", "id")
			If C_progetto_Crendiconto_C = 10000001 Then
				Call CaricaCB(DataCombo3, (StringaCaricaValute(Id_SedeGlobale)), "descrizione", "id")
			End If
			
			' From here to the end of the procedure, On Error Resume Next stays in force. A
			' failing lookup or query leaves its control unchanged and execution carries on.
			On Error Resume Next
			DataCombo3.Text = CaricaValore("valute", "descrizione", "id", C_Valuta_2_C)
			
			If Not IsNt(RsAnagTesto.Fields("IdSede1").Value) Then
				' IdSede1 overwrites C_SedeC after the currency list has used idsede. From here on
				' C_SedeC holds the IdSede1 value, which the Command1 check and a later save both
				' use.
				C_SedeC = RsAnagTesto.Fields("IdSede1").Value
			End If
			
			'Ricerca sul giornale Sede
			On Error Resume Next
			Dim RsTesto As New ADODB.Recordset
			
			With RsTesto
				' The description comes from partitadoppia: rows for N_transizione in
				' Sede_Passaggio on the F_ContoTransfers account. Only the first matching row's
				' Description is shown.
				TblInput = "select * from partitadoppia"
				TblInput = TblInput & " where "
				TblInput = TblInput & " numerotransazione = " & N_transizione
				TblInput = TblInput & " and idsede = " & Sede_Passaggio
				TblInput = TblInput & " and ( "
				TblInput = TblInput & " idconto = " & F_ContoTransfers()
				TblInput = TblInput & ") "
				.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
				If Not .EOF Then
					Description.Text = .Fields("Description").Value
				End If
				.Close()
			End With
			
			
			
			DcTransfer.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", F_ContoTransfers)
			
			' Saving stores amounts inverted. So when ControllaCambio is true, a negative gross is
			' flipped back and the form shows the figures with the signs they were entered with.
			If Not ControllaCambio Then
				Check3.CheckState = System.Windows.Forms.CheckState.Checked
			Else
				Check3.CheckState = System.Windows.Forms.CheckState.Unchecked
				If CDbl(grossbirr.Text) + 0 < 0 Then
					Call InvertiSegno()
				End If
			End If
			
			Me.Cursor = System.Windows.Forms.Cursors.Default
			RsAnagTesto.Close()
			' Command1 is enabled only when a transaction number and a site are both present. This
			' code never disables it.
			If Not IsNt(Numerotransazione.Text) And Not IsNt((C_SedeC)) Then
				Command1.Enabled = True
				
				
			End If
		End If
		
	End Sub
	
	Private Sub InvertiSegno()
		' The four amounts are negated and the exchange rate is only reformatted, so the rate
		' stays positive. Two calls bring the amounts back to their starting values.
		If Not IsNt(NetTransferred.Text) Then NetTransferred.Text = FormatNumber((CDbl(NetTransferred.Text) + 0) * -1, 2)
		If Not IsNt(grossbirr.Text) Then grossbirr.Text = FormatNumber((CDbl(grossbirr.Text) + 0) * -1, 2)
		If Not IsNt(Bankcharges.Text) Then Bankcharges.Text = FormatNumber((CDbl(Bankcharges.Text) + 0) * -1, 2)
		If Not IsNt(received.Text) Then received.Text = FormatNumber((CDbl(received.Text) + 0) * -1, 2)
		If Not IsNt(ExchangeRate.Text) Then ExchangeRate.Text = FormatNumber((CDbl(ExchangeRate.Text) + 0), 6)
	End Sub
	
	
	
	Private Sub Salva_Trasf_HqToHq()
		Dim Rs12 As ADODB.Recordset
		Dim Invertito As Boolean
		On Error GoTo ErrSalva
		Rs12 = New ADODB.Recordset
		' rrcd1 is a shared recordset that both the success path and the error path close before
		' leaving. A new row takes IdSede1 from Id_SedeGlobale, and an existing row is looked up
		' by id.
		If IsNt((Id_Transferhq)) Then
			TblInput = "Select * from Transfershq "
			rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			rrcd1.AddNew()
			rrcd1.Fields("IdSede1").Value = Id_SedeGlobale
		Else
			
			TblInput = "Select * from Transfershq where id=" & CStr(Id_Transferhq)
			rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			rrcd1.MoveFirst()
		End If
		With rrcd1
			
			' Amounts are negated before they are written, so the row holds the opposite signs to
			' those on screen. Invertito records this so the error path can undo it.
			Call InvertiSegno()
			Invertito = True
			.Fields("Iddate").Value = Iddate.Text
			' grossTransferred receives the net amount as well, while Transfercharges is fixed at
			' zero.
			.Fields("grossTransferred").Value = NetTransferred.Text
			.Fields("Transfercharges").Value = 0
			.Fields("NetTransferred").Value = NetTransferred.Text
			.Fields("grossbirr").Value = grossbirr.Text
			If Not IsNt(Bankcharges.Text) Then .Fields("bankcharges").Value = Bankcharges.Text
			.Fields("Received").Value = received.Text
			.Fields("ExchangeRate").Value = Math.Round(CDbl(ExchangeRate.Text), 6)
			If Not IsNt(Numerotransazione.Text) Then
				.Fields("numerotransazione").Value = Numerotransazione.Text
			End If
			.Fields("idprogetto").Value = C_progetto_Crendiconto_C
			.Fields("IDContoBanca").Value = C_ContoBanca_C
			.Fields("IDContoSpese").Value = C_ContoSpese_C
			' Both currency columns receive C_Valuta_2_C, and C_Valuta_1_C is not written.
			.Fields("Valuta").Value = C_Valuta_2_C
			.Fields("ExchangeRateAltraValuta").Value = 1
			.Fields("AmountInCurrency").Value = 0
			.Fields("TransferChargesAV").Value = 0
			.Fields("ValutaCaricata").Value = C_Valuta_2_C
			.Fields("idsede").Value = C_SedeC
			.Fields("idgruppo1").Value = 0
			.Fields("idgruppo2").Value = 0
			.Fields("idgruppo3").Value = 0
			.Fields("IdSedeAmm").Value = C_SedeAmm
			.Fields("IdProgettoAdmin").Value = 0
			.Fields("idorigine").Value = C_SedeOrigine
			.Fields("IdDestinazione").Value = C_SedeDestino
			
		End With
		
		' The first Update gives the row its IdAutonumber, which the id formula needs. The id is
		' IdSede1 * 10000000 + IdAutonumber, so 3 and 42 give 30000042, and the second Update
		' stores it. An existing row has its id recomputed the same way.
		rrcd1.Update()
		rrcd1.Fields("id").Value = (rrcd1.Fields("IdSede1").Value * 10000000) + rrcd1.Fields("IdAutonumber").Value
		
		rrcd1.Update()
		rrcd1.Close()
		' This second inversion puts the on-screen signs back to what the user entered.
		Call InvertiSegno()
		Exit Sub
ErrSalva:
		' A failed save is shown; the pending row is dropped and the signs flipped back.
		MsgBox(Err.Description, MsgBoxStyle.Critical)
		' Resume clears the error before cleanup, and under On Error Resume Next a failing
		' CancelUpdate or Close is ignored. The signs are flipped back only if the first inversion
		' ran.
		Resume AnnullaSalva
AnnullaSalva:
		On Error Resume Next
		If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
		rrcd1.Close()
		If Invertito Then Call InvertiSegno()
	End Sub
	
End Class
