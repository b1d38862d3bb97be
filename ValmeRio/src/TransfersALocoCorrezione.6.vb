' Correction form for a transfer. On load it fills the site, project and contact combos from
' database queries, resets many shared variables to zero, shows or hides the administrative site
' combo, and calls VisualizzaC when N_transizione is set. The amount boxes depend on each other.
' AmountInCurrency and TransfersChargeValuta are divided by ExchangeRate to give grossTransferred
' and Transfercharges, and net is gross minus charges. Enter or Tab in a box normalises its amount
' and moves focus on to the next field. Closing clears N_transizione, Sede_Passaggio and
' Id_Transferhq before calling Back_Form.
Partial Friend Class TransfersALocoCorrezione
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Set on load from Conto_Collegato applied to the F_ContoInvii account.
	''' </summary>
	Dim C_idgruppo3 As Double
	Dim C_Sede As Double
	''' <summary>
	''' valida and Val_Data are passed to Formatta_data in Iddate_KeyPress, and the values left in
	''' them afterwards decide whether the date text is replaced.
	''' </summary>
	Dim valida As Boolean
	Dim Val_Data As String
	Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
	Public WithEvents Label24 As System.Windows.Forms.Label

	Private Sub TransfersALocoCorrezione_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' With On Error Resume Next, any failing query or control step is skipped silently, so the
		' form can open with combos only partly filled.
		On Error Resume Next
		' Amount strings in this form are written with a decimal comma, so they parse as numbers
		' only under a culture that uses the comma as its decimal separator.
		TransfersChargeValuta.Text = "0,00"
		If IsNt(Sede_Passaggio) Then Sede_Passaggio = 0
		C_ContoTransfers = F_ContoInvii() : C_idgruppo3 = Conto_Collegato(F_ContoInvii())
		CaricaCB(ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")
		CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")
		Carica_Conti()
		' Only projects whose chiuso is 0 or null are offered.
		CaricaCB(DcProgetto, "SELECT ID,titolobreve, Description, Type, Number,idsede From progetti  where chiuso=0 or chiuso is null  ORDER BY Titolobreve", "TitoloBreve", "id")
		sql = "SELECT "
		sql = sql & vbCrLf & " P.idContatto, "
		sql = sql & vbCrLf & " P.NomeSocietà  + ' ' + p.Badge as nomesocietà"
		sql = sql & vbCrLf & " FROM "
		' Contacts with idtipoanagrafica 1, 8, 17 or 18 are excluded, and each entry is shown as
		' NomeSocietà, a space, then Badge.
		sql = sql & vbCrLf & " contatti AS P where (not idtipoanagrafica = 1 and not idtipoanagrafica = 8 and not idtipoanagrafica =17 and not idtipoanagrafica=18) "
		sql = sql & vbCrLf & " order by "
		sql = sql & vbCrLf & " P.NomeSocietà  + ' ' + p.Badge "
		CaricaCB(DataCombo4, sql, "nomesocietà", "idcontatto")
		ComboSede.Text = "Seleziona"
		' When C_SedeCompetenza is set, an empty C_SedeAmm takes its value, and both combos show
		' the città of those ids.
		If Not IsNt(C_SedeCompetenza) Then
			If IsNt(C_SedeAmm) And Not IsNt(C_SedeCompetenza) Then C_SedeAmm = C_SedeCompetenza
			ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
			ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
		End If
		C_sede_1 = 0
		' C_sede_1 takes the id in the Idsede_1 box, or stays 0 when the box is empty.
		If Not IsNt(Idsede_1.Text) Then C_sede_1 = Idsede_1.Text
		C_Sede = 0 : C_idgruppo1 = 0 : C_idgruppo2 = 0 : C_ProgettoRendiconto = 0
		C_contobanca = 0 : C_ContoSpese = 0 : C_Contatto = 0
		On Error Resume Next
		ComboLingua.Visible = False
		' The language combo stays hidden and only supplies the client language to the translation
		' routine.
		ComboLingua.Text = Id_LinguaClient
		TraduciFormTransfersALocoCorrezione()
		' Label24 is shown or hidden together with ComboSedeAmm.
		If Funzioni.UsaSedeAmm Then
			ComboSedeAmm.Visible = True : Label24.Visible = True
		Else
			ComboSedeAmm.Visible = False : Label24.Visible = False
		End If
		' In ADO, cursor type 1 is keyset and lock type 2 is pessimistic; the account id is
		' concatenated straight into the query text.
		rrcd0.Open("SELECT  NomeConto From conti where IdConto = " & C_ContoTransfers, cn, 1, 2)
		If Not rrcd0.EOF Then rrcd0.MoveFirst() : Combo4.Text = rrcd0("nomeconto")
		rrcd0.Close()
		On Error Resume Next
		On Error Resume Next
		If Not IsNt(Me.C_Contatto) Then
			DataCombo4.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", Me.C_Contatto)
			On Error Resume Next
		End If

		' Existing transfer data is loaded only when N_transizione is set, then the date box
		' receives focus.
		If Not IsNt(N_transizione) Then VisualizzaC()
		Iddate.Focus()
	End Sub

	Private Sub TransfersALocoCorrezione_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		On Error Resume Next
		N_transizione = 0 : Sede_Passaggio = 0 : Id_Transferhq = 0
		N_transizione = 0
		Sede_Passaggio = 0
		Id_Transferhq = 0
		Back_Form()

	End Sub

	Private Sub GrossTransferred_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles grossTransferred.Enter
		' With no currency chosen, focus is sent to DataCombo2, but the recalculation below still
		' runs.
		If IsNt(C_Valuta_1) Then DataCombo2.Focus()
		Calcola_ControValore()
		With grossTransferred : .Select(0, Len(.Text)) : End With
	End Sub

	Private Sub GrossTransferred_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles grossTransferred.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			' Enter or Tab normalises the typed amount through ControllaVirgola and formats it to
			' two decimals; an empty box becomes 0,00.
			If Not IsNt(grossTransferred.Text) Then ImportoConVirgola = grossTransferred.Text : ControllaVirgola(ImportoConVirgola) : grossTransferred.Text = FormatNumber(ImportoConVirgola, 2) Else grossTransferred.Text = FormatNumber(0, 2)
			Transfercharges.Focus()
		End If
	End Sub
	''' <summary>
	''' Recomputes local values from currency values, e.g. AmountInCurrency 1500,00 at rate 1,2500
	''' gives gross 1200,00, and a currency charge of 25,00 gives Transfercharges 20,00. When
	''' C_Valuta_1 is 1001 the rate is forced to 1,0000.
	''' </summary>
	Private Sub Calcola_ControValore()
		If C_Valuta_1 = 1001 Then ExchangeRate.Text = "1,0000"
		If Not IsNumeric(ExchangeRate.Text) Then ExchangeRate.Text = "1,0000"
		If IsNt(ExchangeRate.Text) Then ExchangeRate.Focus()
		If Not IsNumeric(AmountInCurrency.Text) Then AmountInCurrency.Text = "0,00"
		' For any currency other than 1001 with a zero amount, focus returns to AmountInCurrency
		' and nothing is recomputed.
		If C_Valuta_1 <> 1001 And (Not IsNumeric(AmountInCurrency.Text) Or AmountInCurrency.Text = 0) Then AmountInCurrency.Focus() : Exit Sub
		If Not IsNt(AmountInCurrency.Text) And Not IsNt(ExchangeRate.Text) Then grossTransferred.Text = FormatNumber(Math.Round(AmountInCurrency.Text / ExchangeRate.Text, 2), 2)
		If Not IsNt(TransfersChargeValuta.Text) And Not IsNt(ExchangeRate.Text) Then Transfercharges.Text = FormatNumber(Math.Round(TransfersChargeValuta.Text / ExchangeRate.Text, 2), 2)
	End Sub

	Private Sub GrossTransferred_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles grossTransferred.Leave
		' A non-numeric gross resets to 0,00 and leaves before net is recomputed.
		If Not IsNumeric(grossTransferred.Text) Then grossTransferred.Text = "0,00" : Exit Sub
		grossTransferred.Text = FormatNumber(grossTransferred.Text, 2)
		' A rate still at exactly 1 for a currency other than 1001 is derived as AmountInCurrency
		' / grossTransferred to 6 places. This uses the gross value just entered, so 1500,00 /
		' 1200,00 gives 1,250000.
		If C_Valuta_1 <> 1001 And (ExchangeRate.Text + 0) = 1 Then If Not IsNt(AmountInCurrency.Text) And IsNumeric(grossTransferred.Text) Then ExchangeRate.Text = FormatNumber(AmountInCurrency.Text / grossTransferred.Text, 6)
		If Not IsNumeric(NetTransferred.Text) Then NetTransferred.Text = "0,00"
		If Not IsNumeric(Transfercharges.Text) Then Transfercharges.Text = "0,0000"
		' Net is gross minus charges, e.g. 1200,00 - 20,00 gives 1180,00.
		NetTransferred.Text = FormatNumber(grossTransferred.Text - Transfercharges.Text, 2)
	End Sub

	Private Sub Iddate_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Iddate.Enter
		With Iddate
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub Iddate_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Iddate.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			' An empty date ends the handler without moving focus.
			If IsNt(Iddate.Text) Then Exit Sub
			Val_Data = Iddate.Text
			ModuliUniversali.Formatta_data(Val_Data, valida)
			' An invalid date that is not empty is selected so it can be retyped; a valid one is
			' replaced by the formatted value.
			If Not valida And Not IsNt(Val_Data) Then
				With Iddate : .Select(0, Len(.Text)) : End With
			ElseIf valida Then
				Iddate.Text = Val_Data
			End If
			If Not IsDate(Iddate.Text) Then Exit Sub
			' The same date serves as both minimum and maximum, and ControllaDate checks it
			' against 10000001 and Sede_Passaggio; on failure S_WrongDate is shown and the date
			' box keeps focus.
			Dim MyMin As Date = Iddate.Text
			Dim MyMax As Date = Iddate.Text
			If Not ControllaDate(MyMin, MyMax, 10000001, Sede_Passaggio) Then MsgBox(S_WrongDate, MsgBoxStyle.Critical) : Iddate.Focus() : Exit Sub
			DcProgetto.Focus()
		End If
	End Sub

	Private Sub Iddate_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Iddate.Leave
		If IsNt(Iddate.Text) Then
		End If
	End Sub

	Private Sub NetTransferred_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NetTransferred.Enter
		If Not IsNumeric(grossTransferred.Text) Then grossTransferred.Text = "0,00"
		If Not IsNumeric(Transfercharges.Text) Then Transfercharges.Text = "0,00"
		NetTransferred.Text = grossTransferred.Text - Transfercharges.Text + 0
		' On entry both nets are recomputed, e.g. currency 1500,00 - 25,00 gives NettoValuta
		' 1475,00.
		NetTransferred.Text = FormatNumber(grossTransferred.Text - Transfercharges.Text, 2)
		NettoValuta.Text = FormatNumber(AmountInCurrency.Text - TransfersChargeValuta.Text, 2)
		With NetTransferred : .Select(0, Len(.Text)) : End With
	End Sub

	Private Sub NetTransferred_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NetTransferred.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			If Not IsNt(NetTransferred.Text) Then ImportoConVirgola = NetTransferred.Text : ControllaVirgola(ImportoConVirgola) : NetTransferred.Text = FormatNumber(ImportoConVirgola, 2) Else NetTransferred.Text = FormatNumber(0, 2)
			' Enter or Tab here moves focus on to the bank combo DCBanca1.
			DCBanca1.Focus()
		End If
	End Sub

	Private Sub Transfercharges_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Transfercharges.Enter
		' On entry the local charge is derived again from the currency charge and the rate.
		If Not IsNt(TransfersChargeValuta.Text) And Not IsNt(ExchangeRate.Text) Then Transfercharges.Text = FormatNumber(Math.Round(TransfersChargeValuta.Text / ExchangeRate.Text, 2), 2)
		With Transfercharges : .Select(0, Len(.Text)) : End With
	End Sub

	Private Sub Transfercharges_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Transfercharges.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			If Not IsNt(Transfercharges.Text) Then
				ImportoConVirgola = Transfercharges.Text : ControllaVirgola(ImportoConVirgola) : Transfercharges.Text = FormatNumber(ImportoConVirgola, 2)
				' When C_Valuta_1 is above 1001, a currency amount exists and the currency charge
				' is empty, that charge is derived as local charge times rate, e.g. 20,00 × 1,25 =
				' 25,00.
				If Not IsNt(C_Valuta_1) Then If C_Valuta_1 > 1001 And Not IsNt(AmountInCurrency.Text) And IsNt(TransfersChargeValuta.Text) Then TransfersChargeValuta.Text = Transfercharges.Text * ExchangeRate.Text : TransfersChargeValuta.Text = FormatNumber(TransfersChargeValuta.Text, 2)
			Else
				Transfercharges.Text = FormatNumber(0, 2)
			End If
			NetTransferred.Focus()
		End If
	End Sub

	Private Sub Transfercharges_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Transfercharges.Leave
		If IsNumeric(Transfercharges.Text) Then
			Transfercharges.Text = FormatNumber(Transfercharges.Text, 2)
			' For 1001 the currency charge simply mirrors the local charge.
			If C_Valuta_1 = 1001 Then TransfersChargeValuta.Text = FormatNumber(Transfercharges.Text, 2)
		Else
			Transfercharges.Text = "0,00"
		End If
	End Sub

	Private Sub TransfersChargeValuta_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles TransfersChargeValuta.Enter
		With TransfersChargeValuta
			.Select(0, Len(.Text))
		End With
	End Sub

	Private Sub TransfersChargeValuta_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TransfersChargeValuta.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			If Not IsNt(TransfersChargeValuta.Text) Then ImportoConVirgola = TransfersChargeValuta.Text : ControllaVirgola(ImportoConVirgola) : TransfersChargeValuta.Text = FormatNumber(ImportoConVirgola, 2) Else TransfersChargeValuta.Text = FormatNumber(0, 2)
			' NettoValuta ends as AmountInCurrency minus the currency charge.
			If Not IsNt(AmountInCurrency.Text) And Not IsNt(TransfersChargeValuta.Text) Then NettoValuta.Text = FormatNumber(AmountInCurrency.Text, 2) : NettoValuta.Text = FormatNumber(AmountInCurrency.Text - TransfersChargeValuta.Text, 2)
			' Moving to grossTransferred runs its Enter handler, which recalculates the local
			' amounts from these currency values.
			grossTransferred.Focus()
		End If
	End Sub

	Private Sub DataCombo4_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo4.SelectionChangeCommitted
		' With no selection C_Contatto keeps its previous value.
		If DataCombo4.SelectedValue Is Nothing Then Exit Sub
		C_Contatto = CType(DataCombo4.SelectedValue, Double)
		DataCombo4.Text = DataCombo4.GetItemText(DataCombo4.SelectedItem)
		N_Badge = ""
		' A badge is looked up only when the expense account C_ContoSpese uses badges; otherwise
		' N_Badge stays empty.
		If F_UsaBadge(C_ContoSpese) Then N_Badge = F_Badge(C_Contatto)
		Command1.Enabled = True
		Command1.Focus()
	End Sub

	Private Sub DataCombo4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo4.Enter
		' The contact combo is skipped when there is no expense account or the account does not
		' use badges.
		If IsNt(C_ContoSpese) Then Command1.Focus() : Exit Sub
		If Not F_UsaBadge(C_ContoSpese) Then Command1.Focus() : Exit Sub
		With DataCombo4
			DataCombo4.Select(0, Len(DataCombo4.Text))
		End With
	End Sub

	Private Sub DataCombo4_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo4.KeyPress
		Dim KeyAscii As Integer = Asc(e.KeyChar)
		If KeyAscii = 13 Then
			e.Handled = True
			On Error Resume Next
			N_Badge = F_Badge(C_Contatto)
			' With C_Contatto empty, the badge from the line above is kept; with a contact set but
			' a non-badge account, N_Badge is cleared.
			If Not IsNt(C_Contatto) Then If F_UsaBadge(C_ContoSpese) Then N_Badge = F_Badge(C_Contatto) Else N_Badge = ""
			Command1.Enabled = True
			Command1.Focus()
		End If
	End Sub

	Private Sub ComboLingua_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.SelectedIndexChanged
		' Choosing a non-empty language hides the combo and translates the form again.
		If Not ComboLingua.Text = "" Then ComboLingua.Visible = False : TraduciFormTransfersALocoCorrezione()
	End Sub

	Private Sub ComboLingua_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ComboLingua.Enter
		On Error Resume Next
		' The language list is rebuilt on each entry and preset to what F_Lingua("") returns.
		ComboLingua.Items.Clear()
		ComboLingua.Items.Add("EN")
		ComboLingua.Items.Add("ES")
		ComboLingua.Items.Add("IT")
		ComboLingua.Text = F_Lingua("")
		With ComboLingua : .Select(0, Len(.Text)) : End With
	End Sub

	Private Sub ComboLingua_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles ComboLingua.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			If Not ComboLingua.Text = "" Then ComboLingua.Visible = False : TraduciFormTransfersALocoCorrezione()
		End If
	End Sub

	Private Sub TransfersALocoCorrezione_Shown(sender As Object, e As EventArgs) Handles Me.Shown
		' Focus is set again here because a control cannot take focus before the form is visible,
		' so the call made in Load may have no effect.
		Iddate.Focus()
	End Sub
End Class
