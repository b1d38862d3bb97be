' Handles the keyboard and focus flow of a transfer entry form, moving the user from date and
' project to office, currency, amounts, bank and expense accounts, and finally to Command1.
' Selection handlers store the chosen ids in shared values such as C_progetto_Crendiconto_C,
' C_SedeC, C_SedeAmm, C_ContoBanca_C, C_ContoSpese_C and C_ContoDiffC, and later handlers read
' them to choose what to load or where to move focus next. Amount boxes are reformatted to two
' decimals when Enter or Tab is pressed or when focus leaves them. Exchange rate and exchange
' difference are recalculated from the gross, net and converted amounts. Check1 decides whether
' the converted amount and the difference can be edited by hand.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Partial Friend Class Transferhq_IE
	Inherits System.Windows.Forms.Form
	
	
	
	''' <summary>
	''' Selects the whole text so typing replaces the existing charge.
	''' </summary>
	Private Sub Bankcharges_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Bankcharges.Enter
		With Bankcharges
			.Select(0, Len(.Text))
		End With
	End Sub
	''' <summary>
	''' Enter (13) and Tab (9) are marked handled, so the box itself does not process them, and
	''' focus moves to received whether or not the input was numeric.
	''' </summary>
	Private Sub Bankcharges_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Bankcharges.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			
			If IsNumeric(Bankcharges.Text) Then
				
				Dim tmpNumber As String
				tmpNumber = Bankcharges.Text
				' The text is passed through ControllaVirgola before FormatNumber rounds it to two
				' decimals.
				ControllaVirgola(tmpNumber)
				Bankcharges.Text = FormatNumber(tmpNumber, 2)
				received.Focus()
			Else
				' Input that is not numeric is replaced by 0 formatted to two decimals.
				Bankcharges.Text = FormatNumber(0, 2)
				received.Focus()
			End If
			
		End If
	End Sub
	''' <summary>
	''' Besides normalising the charge, leaving the box recalculates the exchange rate.
	''' </summary>
	Private Sub Bankcharges_Leave(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles Bankcharges.Leave
		If IsNumeric(Bankcharges.Text) Then
			Bankcharges.Text = FormatNumber(Bankcharges.Text, 2)
		Else
			Bankcharges.Text = "0,00"
		End If
		If IsNothing.IsNt(NetTransferred.Text) = False Then
			' With Option Strict Off, both texts are converted to numbers and divided, then the
			' result is rounded to six places. For example, a gross of 5500 and a net of 100 give
			' 55.000000.
			xRate_C = System.Math.Round(Me.grossbirr.Text / Me.NetTransferred.Text, 6)
			Me.ExchangeRate.Text = FormatNumber(xRate_C, 6)
		Else
			' With no net amount the rate falls back to 1, which also avoids dividing by an empty
			' value.
			xRate_C = 1
			Me.ExchangeRate.Text = FormatNumber(xRate_C, 6)
		End If
	End Sub
	''' <summary>
	''' Focus is sent back to the currency or the gross amount until both are filled in and the
	''' currency is not the "Seleziona" placeholder.
	''' </summary>
	Private Sub CambiatiInforEuro_Enter(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles CambiatiInforEuro.Enter
		If IsNothing.IsNt(DataCombo3.Text) = True Then DataCombo3.Focus() : Exit Sub
		If DataCombo3.Text = "Seleziona" Then DataCombo3.Focus() : Exit Sub
		
		If IsNothing.IsNt(grossbirr.Text) = True Then grossbirr.Focus() : Exit Sub
		If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
			
			' When Check1 is checked, the gross amount is converted with F_CambioInforEuro using
			' the transfer date and the currency description, then rounded to two places. Adding 0
			' forces the text to become a number.
			CambiatiInforEuro.Text = System.Math.Round(F_CambioInforEuro(grossbirr.Text + 0, CDate(Iddate.Text), (DataCombo3.Text)), 2)
		Else
			' When Check1 is unchecked, the converted amount simply mirrors the net amount, so the
			' difference below comes out as 0.
			CambiatiInforEuro.Text = NetTransferred.Text
		End If
		' The difference is net minus converted. For example, 100 - 98.50 gives 1.50.
		If IsNothing.IsNt(NetTransferred.Text) = False Then DiffCambioCambiati.Text = FormatNumber(NetTransferred.Text + 0 - (CambiatiInforEuro.Text + 0), 2)
		With CambiatiInforEuro
			.Select(0, Len(.Text))
		End With
	End Sub
	Private Sub CambiatiInforEuro_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CambiatiInforEuro.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		' On Enter or Tab, a numeric value is normalised and then routed. An invalid date sends
		' focus to Iddate. An empty net amount is filled with the converted value and receives
		' focus. Otherwise the difference is computed and Bankcharges is enabled.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			If IsNumeric(CambiatiInforEuro.Text) Then
				If IsNothing.IsNt(CambiatiInforEuro.Text) = True Then CambiatiInforEuro.Focus() : Exit Sub
				Dim tmpNumber As String
				tmpNumber = CambiatiInforEuro.Text
				ControllaVirgola(tmpNumber)
				CambiatiInforEuro.Text = FormatNumber(tmpNumber, 2)
				
				If IsDate(Iddate.Text) = False Then
					Iddate.Focus()
					Exit Sub
				End If
				If IsNothing.IsNt(CambiatiInforEuro.Text) Then Iddate.Focus() : Exit Sub
				If IsNothing.IsNt(NetTransferred.Text) Then
					' Copying the converted value into the empty net amount lets the following
					' difference start at zero.
					NetTransferred.Text = CambiatiInforEuro.Text
					NetTransferred.Focus()
					Exit Sub
				End If
				
				DiffCambioCambiati.Text = FormatNumber(NetTransferred.Text + 0 - (CambiatiInforEuro.Text + 0), 2) ' Added +0
				Bankcharges.Enabled = True
				Bankcharges.Focus()
			Else
				' Non-numeric input stays in the box, fully selected, so it can be retyped.
				With CambiatiInforEuro
					.Select(0, Len(.Text))
				End With
				CambiatiInforEuro.Focus()
			End If
		End If
	End Sub
	Private Sub Check1_Click(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles Check1.Click
		' Checking the box makes the converted amount and the difference editable with a white
		' background. Unchecking makes both read-only with a different color.
		If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
			DiffCambioCambiati.ReadOnly = False
			DiffCambioCambiati.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
			CambiatiInforEuro.ReadOnly = False
			CambiatiInforEuro.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
		Else
			CambiatiInforEuro.ReadOnly = True
			CambiatiInforEuro.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
			DiffCambioCambiati.ReadOnly = True
			DiffCambioCambiati.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
			Exit Sub
			On Error Resume Next
			If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
				 
				CambiatiInforEuro.Text = System.Math.Round(CambiUtilizza.Cambio((DataCombo3.Text), CDbl(grossbirr.Text), Iddate.Text), 2)
			Else
				 
				CambiatiInforEuro.Text = FormatNumber(NetTransferred.Text, 2)
			End If
			DiffCambioCambiati.Text = FormatNumber(NetTransferred.Text + 0 - (CambiatiInforEuro.Text + 0), 2)
		End If
	End Sub
	
	''' <summary>
	''' Stores the chosen project id, enables Frame4 and Frame5, and reloads the accounts through
	''' Carica_Conti_C after choosing where focus goes.
	''' </summary>
	Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcProgetto.SelectionChangeCommitted
		If DcProgetto.SelectedValue Is Nothing Then Exit Sub
		C_progetto_Crendiconto_C = DcProgetto.SelectedValue
		DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)
		Frame4.Enabled = True
		Frame5.Enabled = True
		
		' When IsNothing.IsNt reports True for the transaction number, the read-only state of the
		' two amount boxes is resynchronised with Check1.
		If IsNothing.IsNt(Numerotransazione.Text) Then
			If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
				Check1.CheckState = System.Windows.Forms.CheckState.Checked
				DiffCambioCambiati.ReadOnly = False
				DiffCambioCambiati.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
				CambiatiInforEuro.ReadOnly = False
				CambiatiInforEuro.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
			Else
				Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
				CambiatiInforEuro.ReadOnly = True
				CambiatiInforEuro.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
				DiffCambioCambiati.ReadOnly = True
				DiffCambioCambiati.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
			End If
		End If
		' Project ids above 10000001 skip the office combo. Otherwise ComboSede is enabled only
		' while C_SedeC is still unset. UsaSedeAmm decides whether the administrative office or
		' the currency comes next.
		If C_progetto_Crendiconto_C > 10000001 Then
			If UsaSedeAmm() Then
				ComboSedeAmm.Focus()
			Else
				DataCombo3.Focus()
			End If
		ElseIf IsNothing.IsNt((C_SedeC)) = True Then
			ComboSede.Enabled = True
			ComboSede.Focus()
		Else
			If UsaSedeAmm() Then
				ComboSedeAmm.Focus()
			Else
				DataCombo3.Focus()
			End If
		End If
		Carica_Conti_C()
		
	End Sub
	
	
	''' <summary>
	''' Entering the project combo first validates the transfer date. Formatta_data rewrites
	''' Val_Data and sets valida, and an invalid date sends focus back to Iddate with its text
	''' selected.
	''' </summary>
	Private Sub DcProgetto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Enter
		If IsDate(Iddate.Text) = False Then
			Iddate.Focus()
			Exit Sub
		End If
		Val_Data = Iddate.Text
		Formatta_data(Val_Data, valida)
		If valida = False And IsNothing.IsNt(Val_Data) = False Then
			With Iddate
				.Select(0, Len(.Text))
			End With
			Iddate.Focus()
		ElseIf valida = True Then 
			Iddate.Text = Val_Data
			DcProgetto.Focus()
		End If
		
		If IsNothing.IsNt((C_progetto_Crendiconto_C)) = True Then Exit Sub
		
		' When the balance date, the transfer date and the project are all present, ControllaDate
		' must accept them. Otherwise S_WrongDate is shown and the text is left unselected.
		If IsNothing.IsNt(IdDataBilancio.Text) = False And IsNothing.IsNt(Iddate.Text) = False And IsNothing.IsNt(C_progetto_Crendiconto_C) = False Then
			If ControllaDate(CDate(IdDataBilancio.Text), CDate(Iddate.Text), C_progetto_Crendiconto_C, Sede_Passaggio) = False Then Call MsgBox(ModuleTraduzioni.S_WrongDate, MsgBoxStyle.Exclamation) : Exit Sub
		End If
		With DcProgetto
			DcProgetto.Select(0, Len(DcProgetto.Text))
		End With
	End Sub
	Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True
			If IsNothing.IsNt((C_progetto_Crendiconto_C)) = True Then Exit Sub
			Frame4.Enabled = True
			Frame5.Enabled = True
			If IsNothing.IsNt(Numerotransazione.Text) Then
				If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
					Check1.CheckState = System.Windows.Forms.CheckState.Checked
					DiffCambioCambiati.ReadOnly = False
					DiffCambioCambiati.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
					CambiatiInforEuro.ReadOnly = False
					CambiatiInforEuro.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
				Else
					Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
					CambiatiInforEuro.ReadOnly = True
					CambiatiInforEuro.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
					DiffCambioCambiati.ReadOnly = True
					DiffCambioCambiati.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
				End If
			End If
			If C_progetto_Crendiconto_C > 10000001 Then
				ComboSede.Enabled = False
				If UsaSedeAmm() Then
					ComboSedeAmm.Focus()
				Else
					DataCombo3.Focus()
				End If
			ElseIf IsNothing.IsNt((C_SedeC)) = True Then
				ComboSede.Enabled = True
				ComboSede.Focus()
			Else
				If UsaSedeAmm() Then
					ComboSedeAmm.Focus()
				Else
					DataCombo3.Focus()
				End If
			End If
			Carica_Conti_C()
		End If
	End Sub
	Private Sub DcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto.KeyUp
		' F8 without Shift reloads the combo with projects whose short title contains the typed
		' text and that are open (chiuso is 0 or null).
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F8 And eventArgs.Shift = 0 Then
			sql = "Select id,titolobreve from " & "progetti"
			If InStr(1, sql, "where") = 0 Then
				sql = sql & vbCrLf & " where "
			Else
				sql = sql & vbCrLf & " and "
			End If
			sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa((DcProgetto.Text)) & "%' "
			sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
			CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
			' Errors are ignored from here on, so a failed lookup of the current project title
			' leaves the typed text in place.
			On Error Resume Next
			DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Crendiconto_C)
			With DcProgetto
				.Select(0, Len(.Text))
			End With
		End If
		' F9 without Shift reloads every project, closed ones included, ordered by short title.
		If eventArgs.KeyCode = System.Windows.Forms.Keys.F9 And eventArgs.Shift = 0 Then
			sql = "Select id,titolobreve from " & "progetti"
			sql = sql & vbCrLf & "    order by titolobreve"
			CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
			On Error Resume Next
			DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Crendiconto_C)
			With DcProgetto
				.Select(0, Len(.Text))
			End With
		End If
	End Sub
	''' <summary>
	''' Leaving the project combo loads the currency list that fits the project, and for ids above
	''' 10000001 also fills the office from the project's idsede.
	''' </summary>
	Private Sub DcProgetto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles DcProgetto.Leave
		
		If IsNothing.IsNt((C_progetto_Crendiconto_C)) = True Then Exit Sub
		
		TblInput = "select * from Progetti where id = "
		TblInput = TblInput & C_progetto_Crendiconto_C
		' Sede_Passaggio defaults to Id_SedeGlobale when it is unset, so ControllaDate in
		' DcProgetto_Enter receives an office.
		If IsNothing.IsNt(Sede_Passaggio) = True Then Sede_Passaggio = Id_SedeGlobale
		Dim Rs As ADODB.Recordset
		Rs = New ADODB.Recordset
		If C_progetto_Crendiconto_C > 10000001 Then
			Rs.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			' Walks the recordset until the row whose id matches the selected project. C_SedeC is
			' then read from that row.
			Do While Rs.EOF <> True
				If Rs.Fields.Item("id").Value = C_progetto_Crendiconto_C Then Exit Do
				Rs.MoveNext()
			Loop 
			C_SedeC = Rs.Fields.Item("idsede").Value
			Rs.Close()
			Rs.Open("Select * from elencosedi where idsede=" & C_SedeC, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			If Rs.EOF = False Then
				ComboSede.Text = Rs.Fields.Item("Città").Value
			End If
			Rs.Close()
		End If
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		' Project 10000001 loads currencies for office 1. Every other project loads them for
		' C_SedeC.
		If C_progetto_Crendiconto_C = 10000001 Then
			CaricaCB(DataCombo3, StringaCaricaValute(1), "descrizione", "id")
		Else
			CaricaCB(DataCombo3, StringaCaricaValute(C_SedeC), "descrizione", "id")
		End If
		' Errors are ignored while the current currency and administrative office names are
		' restored, and the cursor is reset afterwards.
		On Error Resume Next
		DataCombo3.Text = CaricaValore("valute", "descrizione", "id", C_Valuta_2_C)
		ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		
	End Sub
	''' <summary>
	''' A chosen bank account is stored in Variabile_passaggio together with its linked account, and
	''' focus is routed by the account's settings.
	''' </summary>
	Private Sub DCBanca1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBanca1.Leave
		
		If IsNothing.IsNt((C_ContoBanca_C)) = True Then
			
		Else
			
			Variabile_passaggio = C_ContoBanca_C
			Variabile_passaggio1 = Conto_Collegato(C_ContoBanca_C)
			' Badge accounts relabel Label14 as "Badge" and show DCDestin. Accounts without a
			' contact clear C_Contatto and N_Badge and skip straight to the expense account.
			If F_UsaBadge(C_ContoBanca_C) Then
				Label14.Text = "Badge"
				DCDestin.Visible = True
				DCDestin.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
				DCDestin.Focus()
			ElseIf F_UsaContatto(C_ContoBanca_C) = False Then 
				C_Contatto = 0
				N_Badge = ""
				DcSpese.Enabled = True
				DcSpese.Focus()
			Else
				DCDestin.Enabled = True
				DCDestin.Focus()
			End If
		End If
	End Sub
	Private Sub DCBanca1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBanca1.SelectionChangeCommitted
		If DCBanca1.SelectedValue Is Nothing Then Exit Sub
		C_ContoBanca_C = DCBanca1.SelectedValue
		DCBanca1.Text = DCBanca1.GetItemText(DCBanca1.SelectedItem)
		DCDestin.Focus()
	End Sub
	Private Sub DCBanca1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBanca1.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			e.Handled = True
			If IsNothing.IsNt((C_ContoBanca_C)) = False Then DCDestin.Focus()
		End If
	End Sub
	''' <summary>
	''' Command1 is enabled only after a non-empty expense account is committed.
	''' </summary>
	Private Sub DcSpese_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcSpese.SelectionChangeCommitted
		If DcSpese.SelectedValue Is Nothing Then Exit Sub
		C_ContoSpese_C = DcSpese.SelectedValue
		DcSpese.Text = DcSpese.GetItemText(DcSpese.SelectedItem)
		If IsNothing.IsNt((C_ContoSpese_C)) = False Then
			
			Command1.Enabled = True
			Command1.Focus()
		End If
	End Sub
	Private Sub DcSpese_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcSpese.Enter
		' When IsNothing.IsNt reports True for the bank charges, focus jumps to the
		' exchange-difference account.
		If IsNothing.IsNt(Bankcharges.Text) = True Then
			DcDCambio.Enabled = True
			DcDCambio.Focus()
		End If
		With DcSpese
			.Select(0, Len(.Text))
		End With
	End Sub
	''' <summary>
	''' After an expense account is chosen, a non-empty difference leads to the difference account.
	''' Otherwise the form goes straight to Command1.
	''' </summary>
	Private Sub DcSpese_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcSpese.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			On Error Resume Next
			e.Handled = True
			If IsNothing.IsNt((C_ContoSpese_C)) = True Then Exit Sub
			If IsNothing.IsNt((C_ContoSpese_C)) = False Then
				If IsNothing.IsNt(DiffCambioCambiati.Text) = False Then ' AGGIUNTO!!!
					DcDCambio.Focus()
				Else
					
					Command1.Enabled = True
					Command1.Focus()
				End If
			End If
		End If
	End Sub
	''' <summary>
	''' Either the expense account or the difference account can require a badge. In that case
	''' Label14 and DCDestin are shown and DCDestin takes focus.
	''' </summary>
	Private Sub DcSpese_Leave(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles DcSpese.Leave
		If IsNothing.IsNt((C_ContoSpese_C)) = False Then
			If F_UsaBadge(C_ContoSpese_C) Then
				Label14.Visible = True
				DCDestin.Visible = True
				DCDestin.Enabled = True
				DCDestin.Focus()
			End If
		End If
		If IsNothing.IsNt((C_ContoDiffC)) = False Then
			If F_UsaBadge(C_ContoDiffC) Then
				Label14.Visible = True
				DCDestin.Visible = True
				DCDestin.Enabled = True
				DCDestin.Focus()
			End If
		End If
	End Sub
	Private Sub DcDCambio_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcDCambio.Enter
		With DcDCambio
			.Select(0, Len(.Text))
		End With
	End Sub
	Private Sub DcDCambio_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcDCambio.SelectionChangeCommitted
		If DcDCambio.SelectedValue Is Nothing Then Exit Sub
		C_ContoDiffC = DcDCambio.SelectedValue
		DcDCambio.Text = DcDCambio.GetItemText(DcDCambio.SelectedItem)
		Command1.Enabled = True
		Command1.Focus()
	End Sub
	''' <summary>
	''' Goes to the expense account when bank charges are present. Otherwise it enables and focuses
	''' Command1.
	''' </summary>
	Private Sub DcDCambio_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcDCambio.KeyPress
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			On Error Resume Next
			e.Handled = True
			If IsNothing.IsNt((C_ContoDiffC)) = False Or IsNothing.IsNt(DiffCambioCambiati.Text) Then
				If IsNothing.IsNt(Bankcharges.Text) = False Then 'questa era l'aggiunta
					DcSpese.Focus()
				Else
					
					Command1.Enabled = True
					Command1.Focus()
				End If
			End If
		End If
	End Sub
	''' <summary>
	''' When no administrative office has been set yet, the chosen office also becomes the
	''' administrative office.
	''' </summary>
	Private Sub ComboSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboSede.SelectionChangeCommitted
		If ComboSede.SelectedValue Is Nothing Then Exit Sub
		
		C_SedeC = ComboSede.SelectedValue
		ComboSede.Text = ComboSede.GetItemText(ComboSede.SelectedItem)
		If IsNothing.IsNt((C_SedeAmm)) = True And IsNothing.IsNt((C_SedeC)) = False Then C_SedeAmm = C_SedeC
		If IsNothing.IsNt((C_SedeC)) = False And C_progetto_Crendiconto_C > 10000001 Then
			ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
		End If
		If UsaSedeAmm() Then ComboSedeAmm.Focus() : Exit Sub
		DataCombo3.Focus()
	End Sub
	''' <summary>
	''' For projects above 10000001, the office comes from Sede_progetto and both office names are
	''' shown. Focus then moves on, so the user does not choose an office by hand.
	''' </summary>
	Private Sub ComboSede_Enter(ByVal eventSender As System.Object, ByVal eventArgs As EventArgs) Handles ComboSede.Enter
		If IsNothing.IsNt(C_progetto_Crendiconto_C) = False And C_progetto_Crendiconto_C > 10000001 Then
			C_SedeC = Sede_progetto(C_progetto_Crendiconto_C)
			If IsNothing.IsNt((C_SedeAmm)) = True And IsNothing.IsNt((C_SedeC)) = False Then C_SedeAmm = C_SedeC
			If IsNothing.IsNt((C_SedeC)) = False Then
				ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
				ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
				If UsaSedeAmm() Then ComboSedeAmm.Focus() : Exit Sub
				DataCombo3.Focus()
			End If
		End If
	End Sub
End Class
