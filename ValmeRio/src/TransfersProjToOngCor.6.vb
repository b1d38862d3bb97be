' Event handlers for a transfer entry form. Enter or Tab in each amount field checks and formats
' the value, works out the dependent totals and rates, then moves focus on: AmountInCurrency to
' NetTransferred to DCBanca1 to Description, and CambiatiInforEuro to Bankcharges to received.
' Check1 decides whether CambiatiInforEuro is worked out through CambiUtilizza.Cambio or copied
' from NetTransferred, and whether it and DiffCambioCambiati can be edited. Choosing a project
' fills the site combos from C_ProgettoRendiconto. The handlers share the form fields
' importoSalvato, xRate_C, C_ProgettoRendiconto, C_SedeC, C_SedeAmm and C_contobanca.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Partial Friend Class TransfersProjToOngCor
	Inherits System.Windows.Forms.Form

	
	''' <summary>
	''' Before a value is worked out, the currency (DataCombo2) and grossbirr must be filled in;
	''' otherwise focus goes back to the first missing one. The placeholder "Seleziona" counts as no
	''' currency chosen.
	''' </summary>
	Private Sub CambiatiInforEuro_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CambiatiInforEuro.Enter
		If isnothing.Isnt(DataCombo2.Text) = True Then
			DataCombo2.Focus()
			Exit Sub
		End If
		If DataCombo2.Text = "Seleziona" Then
			DataCombo2.Focus()
			Exit Sub
		End If
		If isnothing.Isnt(grossbirr.Text) = True Then
			grossbirr.Focus()
			Exit Sub
		End If
		
		' From here on, runtime errors are skipped and execution goes on at the next line. So a
		' CDbl on empty or non-numeric text leaves the affected field as it was instead of raising
		' an error.
		On Error Resume Next
		' Checked: the euro value is CambiUtilizza.Cambio for the currency, gross amount and date,
		' rounded to 2 places. Unchecked: it is a copy of NetTransferred, so the difference below
		' comes out as 0,00.
		If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then CambiatiInforEuro.Text = System.Math.Round(CambiUtilizza.Cambio(DataCombo2.Text, CDbl(grossbirr.Text), Iddate.Text), 2)
		If Check1.CheckState = System.Windows.Forms.CheckState.Unchecked Then CambiatiInforEuro.Text = FormatNumber(NetTransferred.Text, 2)
		' The difference is net transferred minus the amount in euro, e.g. 1.200,00 - 1.150,00 =
		' 50,00.
		DiffCambioCambiati.Text = FormatNumber(CDbl(NetTransferred.Text) + 0 - (CDbl(CambiatiInforEuro.Text) + 0), 2)
		With CambiatiInforEuro
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
	End Sub
	Private Sub CambiatiInforEuro_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CambiatiInforEuro.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Only Enter (13) and Tab (9) are acted on; every other key passes through unchanged.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			If IsNumeric(CambiatiInforEuro.Text) Then
				If isnothing.Isnt(CambiatiInforEuro.Text) = True Then
					CambiatiInforEuro.Focus()
				Else
					Dim Testo As String = CambiatiInforEuro.Text
					' ControllaVirgola is given Testo before it is formatted, and the field is
					' refilled from Testo afterwards.
					ErrorHandling.ControllaVirgola(Testo)
					CambiatiInforEuro.Text = FormatNumber(Testo, 2)
					
					If  Not IsDate(Iddate.Text) Then
						Iddate.Focus()
					ElseIf isnothing.Isnt(CambiatiInforEuro.Text) = True Then
						Iddate.Focus()
					Else
						' The difference is worked out again here because the user may have typed
						' an euro value different from the one set on entering the field.
						DiffCambioCambiati.Text = FormatNumber(CDbl(NetTransferred.Text) + 0 - (CDbl(CambiatiInforEuro.Text) + 0), 2)
						
						
						' The rate is gross amount divided by euro amount, e.g. 2.000 / 1.000 = 2.
						' It is written without formatting here and is set to 1,000000 when
						' isnothing.Isnt returns True for the euro text.
						If isnothing.Isnt(CambiatiInforEuro.Text) = False Then ExchangeRate_C.Text = (CDbl(grossbirr.Text) + 0) / (CDbl(CambiatiInforEuro.Text) + 0) Else ExchangeRate_C.Text = FormatNumber(1, 6)
						
						Bankcharges.Focus()
					End If
				End If
			Else
				With CambiatiInforEuro
					.Select(0, Len(.Text))
				End With
				CambiatiInforEuro.Focus()
			End If
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub AmountInCurrency_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AmountInCurrency.Enter
		
		' Keeps the amount as it was on entering the field, so the KeyPress handler can tell
		' whether the user changed it. Non-numeric text is saved as 0.
		If IsNumeric(AmountInCurrency.Text) Then importoSalvato = CDbl(AmountInCurrency.Text) Else importoSalvato = 0
		
		With AmountInCurrency
			.Select(0, Len(.Text))
		End With
	End Sub
	Private Sub AmountInCurrency_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AmountInCurrency.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		If KeyAscii = 13 Or KeyAscii = 9 Then
			If IsNumeric(AmountInCurrency.Text) Then
				If isnothing.Isnt(AmountInCurrency.Text) = True Then
					AmountInCurrency.Focus()
				Else
					Dim Testo As String = AmountInCurrency.Text
					ErrorHandling.ControllaVirgola(Testo)
					AmountInCurrency.Text = FormatNumber(Testo, 2)
					
					
					
					'PARTE NUOVA AGGIUNTA
					If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
						' With Check1 checked, Calcola_Lifo runs only when the formatted amount
						' differs from importoSalvato. Pressing Enter on an unchanged amount does
						' not recompute.
						If importoSalvato <> CDbl(AmountInCurrency.Text) Then Calcola_Lifo()
					Else
						Calcola_Tasso()
					End If
					
					'FINE PARTE NUOVA
					
					If  Not IsDate(Iddate.Text) Then
						Iddate.Focus()
					ElseIf isnothing.Isnt(AmountInCurrency.Text) = True Then
						AmountInCurrency.Focus()
					Else
						' Sets the same read-only state and colours as Check1_Click. White
						' (&HFFFFFF) marks the two fields as editable. &HC0FFFF, in OLE BGR order
						' a pale yellow, goes with ReadOnly = True.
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
							
						End If
						
						NetTransferred.Focus()
					End If
				End If
				
			Else
				With AmountInCurrency
					.Select(0, Len(.Text))
				End With
				AmountInCurrency.Focus()
			End If
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub NetTransferred_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NetTransferred.Enter
		With NetTransferred
			.Select(0, Len(.Text))
		End With
	End Sub
	Private Sub NetTransferred_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NetTransferred.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			' Enter and Tab are always swallowed here, so they never reach the control's default
			' key handling.
			eventArgs.Handled = True
			If IsNumeric(NetTransferred.Text) Then
				
				' A zero net amount keeps focus in the field, because it would be the divisor of
				' the exchange rate below.
				If CDbl(NetTransferred.Text) = 0 Then
					NetTransferred.Focus()
				Else
					Dim Testo As String = NetTransferred.Text
					ErrorHandling.ControllaVirgola(Testo)
					NetTransferred.Text = FormatNumber(Testo, 2)
					
					' Refreshes importoSalvato from the currency amount now in the field, keeping
					' it up to date without having to re-enter AmountInCurrency.
					If IsNumeric(AmountInCurrency.Text) Then importoSalvato = CDbl(AmountInCurrency.Text) Else importoSalvato = 0
					
					
					If isnothing.Isnt(AmountInCurrency.Text) = False And isnothing.Isnt(NetTransferred.Text) = False Then
						' The rate is currency amount per unit of net amount, rounded and shown to
						' 6 places, e.g. 1.500,00 / 1.200,00 = 1,250000.
						Dim Cambio As Double = CDbl(AmountInCurrency.Text) / CDbl(NetTransferred.Text)
						ExchangeRate.Text = FormatNumber(System.Math.Round(Cambio, 6), 6)
					Else
						ExchangeRate.Text = FormatNumber(0, 6)
					End If
					
					DCBanca1.Focus()
					
				End If
			Else
				
				With NetTransferred
					.Select(0, Len(.Text))
				End With
				NetTransferred.Focus()
				
			End If
		End If
	End Sub
	
	Private Sub NetTransferred_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles NetTransferred.KeyUp
		
		' F9 and F10 on the net amount field start Calcola_LifoUIC and Calcola_Lifo.
		If e.KeyCode = System.Windows.Forms.Keys.F9 And e.Shift = 0 Then
			Calcola_LifoUIC()
		End If
		
		If e.KeyCode = System.Windows.Forms.Keys.F10 And e.Shift = 0 Then
			Calcola_Lifo()
		End If
		
	End Sub
	
	Private Sub NetTransferred_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles NetTransferred.Leave
		
		' The rate is worked out again whenever focus leaves the field, so it also follows edits
		' that were not confirmed with Enter. Errors such as a non-numeric value are skipped and
		' leave ExchangeRate as it was.
		On Error Resume Next
		If isnothing.Isnt(AmountInCurrency.Text) = False And isnothing.Isnt(NetTransferred.Text) = False Then
			With ExchangeRate
				Dim Cambio As Double = CDbl(AmountInCurrency.Text) / CDbl(NetTransferred.Text)
				.Text = FormatNumber(System.Math.Round(Cambio, 6), 6)
			End With
		Else
			ExchangeRate.Text = FormatNumber(0, 6)
		End If
	End Sub
	
	Private Sub Bankcharges_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Bankcharges.Enter
		With Bankcharges
			.Select(0, Len(.Text))
		End With
		Bankcharges.Focus()
	End Sub
	Private Sub Bankcharges_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Bankcharges.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			' Non-numeric or empty charges are replaced with 0,00 rather than blocking the user;
			' focus moves to received either way.
			If IsNumeric(Bankcharges.Text) Then
				Dim Testo As String = Bankcharges.Text
				ErrorHandling.ControllaVirgola(Testo)
				Bankcharges.Text = FormatNumber(Testo, 2)
				received.Focus()
			Else
				Bankcharges.Text = FormatNumber(0, 2)
				received.Focus()
			End If
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	Private Sub Bankcharges_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Bankcharges.Leave
		If IsNumeric(Bankcharges.Text) Then
			Bankcharges.Text = FormatNumber(Bankcharges.Text, 2)
		Else
			' "0,00" is written as literal text with a comma decimal, not produced through
			' FormatNumber.
			Bankcharges.Text = "0,00"
		End If
		If isnothing.Isnt(CambiatiInforEuro.Text) = False Then
			' Keeps the rounded gross / euro rate in the form field xRate_C as well as showing it.
			' It falls back to 1 when isnothing.Isnt returns True for the euro amount.
			xRate_C = System.Math.Round((CDbl(grossbirr.Text)) / (CDbl(CambiatiInforEuro.Text)), 6)
			ExchangeRate_C.Text = FormatNumber(xRate_C, 6)
		Else
			xRate_C = 1
			ExchangeRate_C.Text = FormatNumber(xRate_C, 6)
		End If
	End Sub
	
	Private Sub Check1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.Click
		If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
			DiffCambioCambiati.ReadOnly = False
			DiffCambioCambiati.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
			CambiatiInforEuro.ReadOnly = False
			
			CambiatiInforEuro.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
			grossbirr.Focus()
		Else
			CambiatiInforEuro.ReadOnly = True
			CambiatiInforEuro.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
			
			DiffCambioCambiati.ReadOnly = True
			DiffCambioCambiati.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
		End If
		' Errors from here to the end of the handler are skipped, so a focus call that fails does
		' not stop the click handling.
		On Error Resume Next
		
		
		grossbirr.Focus()
        grossbirr.Focus()
    End Sub
    Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcProgetto.SelectionChangeCommitted
        ' A commit with no selected value leaves the project and sites as they were.
        If DcProgetto.SelectedValue Is Nothing Then Exit Sub
        C_ProgettoRendiconto = DcProgetto.SelectedValue
        DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)
        DiffCambioCambiati.ReadOnly = False
        DiffCambioCambiati.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
        CambiatiInforEuro.ReadOnly = False

        CambiatiInforEuro.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
        ' Project codes above 10000001 take their site from Sede_progetto. The admin site copies
        ' it only while isnothing.IsNt returns True for C_SedeAmm, so an admin site chosen earlier
        ' is kept. The site combo is then shown in the read-only colour.
        If isnothing.IsNt(C_ProgettoRendiconto) = False And C_ProgettoRendiconto > 10000001 Then
            Me.C_SedeC = Sede_progetto(C_ProgettoRendiconto)
            If isnothing.IsNt(C_SedeAmm) = True Then C_SedeAmm = C_SedeC
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
            If UsaSedeAmm() = True Then
                ComboSedeAmm.Focus()
            Else
                DataCombo1.Focus()
            End If
        Else
            ' Otherwise the site falls back to Sede_Passaggio, but only when isnothing.IsNt
            ' returns True for C_SedeC. The site combo stays white and gets focus so the user can
            ' change it.
            If isnothing.IsNt(C_SedeC) = True Then
                Me.C_SedeC = Sede_Passaggio
                If isnothing.IsNt(C_SedeC) = False Then
                    If isnothing.IsNt(Me.C_SedeAmm) = True And isnothing.IsNt(Me.C_SedeC) = False Then
                        Me.C_SedeAmm = Me.C_SedeC
                    End If
                End If
            End If
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
            ComboSede.Focus()
        End If
    End Sub
    Private Sub DcProgetto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Enter
        ' The date must be valid before a project can be chosen. ControllaDate is given it as both
        ' the start and end date, together with the current project and Sede_Passaggio.
        If Not IsDate(Iddate.Text) Then
            Iddate.Focus()
            Exit Sub
        End If
        If ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_ProgettoRendiconto, Sede_Passaggio) = False Then
            MsgBox(S_WrongDate, vbCritical)

            Iddate.Focus()
            Exit Sub
        End If
        DcProgetto.Select(0, Len(DcProgetto.Text))
    End Sub
    Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
        If Asc(e.KeyChar) = 13 Then
            ' Enter moves on to the site combo only after a project code has been set by a
            ' committed selection.
            If isnothing.IsNt(C_ProgettoRendiconto) = True Then Exit Sub
            On Error Resume Next
            ComboSede.Focus()
        End If
    End Sub
    Private Sub DcProgetto_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcProgetto.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        ' Modifier flags sit above the low 16 bits of KeyData: Shift is &H10000, Control &H20000,
        ' Alt &H40000. So a plain F8 gives 0 and Shift+F8 gives 1.
        Dim Shift As Short = eventArgs.KeyData \ &H10000
        ' F8 reloads the list with projects whose short title contains the typed text and whose
        ' chiuso is 0 or null, sorted by title.
        If KeyCode = System.Windows.Forms.Keys.F8 And Shift = 0 Then
            sql = "Select id,titolobreve from progetti"
            If InStr(1, sql, "where") = 0 Then
                sql = sql & vbCrLf & " where "
            Else
                sql = sql & vbCrLf & " and "
            End If
            ' IN CASO DI UNA SOLA TABELLA
            sql = sql & vbCrLf & " titolobreve like '%" & Controlla_Likestringa(DcProgetto.Text) & "%' "
            sql = sql & vbCrLf & "   and (chiuso=0 or chiuso is null ) order by titolobreve"
            CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            On Error Resume Next
            ' After the reload, the text is set back to the title of the current
            ' C_ProgettoRendiconto and selected in full.
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
            With DcProgetto
                .SelectionStart = 0
                .SelectionLength = Len(.Text)
            End With
        End If

        ' F9 reloads every project, closed ones included, with no filter on the typed text.
        If KeyCode = System.Windows.Forms.Keys.F9 And Shift = 0 Then
            sql = "Select id,titolobreve from progetti"
            sql = sql & vbCrLf & "    order by titolobreve"
            CaricaCB(DcProgetto, sql, "TitoloBreve", "id")
            On Error Resume Next
            DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
            With DcProgetto
                .SelectionStart = 0
                .SelectionLength = Len(.Text)
            End With
        End If
    End Sub
    Private Sub DcProgetto_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Leave
        If isnothing.IsNt(C_ProgettoRendiconto) = False Then
            DiffCambioCambiati.ReadOnly = False
            DiffCambioCambiati.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
            CambiatiInforEuro.ReadOnly = False

            CambiatiInforEuro.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
            ' Codes above 10000001 always take the site from Sede_progetto. Exactly 10000001 uses
            ' Sede_Passaggio, and only if no site is set yet. Lower codes keep the current
            ' C_SedeC.
            If C_ProgettoRendiconto > 10000001 Then
                Me.C_SedeC = Sede_progetto(C_ProgettoRendiconto)
            ElseIf C_ProgettoRendiconto = 10000001 And isnothing.IsNt(C_SedeC) = True Then
                Me.C_SedeC = Sede_Passaggio
            End If
            If isnothing.IsNt(C_SedeAmm) = True Then C_SedeAmm = C_SedeC
            ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
            ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
            Cursor = System.Windows.Forms.Cursors.AppStarting

            ' Currency combos are refilled only for currency codes that are already set. The
            ' cursor shows busy while these values are looked up.
            If isnothing.IsNt(C_ValutaC) = False Then DataCombo2.Text = CaricaValore("valute", "descrizione", "id", C_ValutaC)
            If isnothing.IsNt(C_ValutaSC) = False Then DataCombo1.Text = CaricaValore("valute", "descrizione", "id", C_ValutaSC)
            On Error Resume Next
            ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
            Cursor = System.Windows.Forms.Cursors.Default
        End If
        ' Visualizza runs whether or not a project code is set.
        Visualizza()

        ' For code 10000001 the site stays editable and takes focus. Otherwise the site is shown
        ' read-only and focus skips to the admin site, if that combo is visible, or else to
        ' DataCombo1.
        If C_ProgettoRendiconto = 10000001 Then
            ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
            ComboSede.Focus()
        Else
            ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
            If ComboSedeAmm.Visible = True Then
                ComboSedeAmm.Focus()
            Else
                DataCombo1.Focus()
            End If
        End If
    End Sub
    Private Sub DCBanca1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCBanca1.SelectionChangeCommitted
        If DCBanca1.SelectedValue Is Nothing Then Exit Sub
        ' The chosen bank account code is kept in C_contobanca. The DCBanca1_KeyPress handler
        ' below checks it before letting Enter or Tab move on to Description.
        C_contobanca = DCBanca1.SelectedValue
        DCBanca1.Text = DCBanca1.GetItemText(DCBanca1.SelectedItem)
        Description.Focus()
    End Sub
    Private Sub DCBanca1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCBanca1.KeyPress
        If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
            If isNothing.IsNt(C_contobanca) = True Then Exit Sub
            Description.Focus()
        End If
    End Sub
	
End Class
