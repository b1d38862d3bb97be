' Records a currency exchange on a transfers form: the user sets the date, project, site and
' currency, types the amount in currency, and the form works out the euro value, the exchange
' difference and the rate. Confirming the amount calls Calcola_Tasso, which sums earlier
' transfer-account movements for the same project, site and currency and shows that balance in
' Lifo when it is smaller than the amount. Numeric fields are checked and formatted on Enter or
' Tab, then focus moves on: amount to NetTransferred, euro value to Bankcharges, Bankcharges to
' received. Shared values such as C_ProgettoRendiconto, C_SedeC and C_SedeAmm are set by the
' project selection and read by the query.
Partial Friend Class TransfersHQCambiaValutaIECorr
	Inherits System.Windows.Forms.Form
	Public WithEvents ExchangeRate_C As System.Windows.Forms.TextBox
	Public WithEvents CambiatiInforEuro As System.Windows.Forms.TextBox
	Public WithEvents DiffCambioCambiati As System.Windows.Forms.TextBox
	Public WithEvents received As System.Windows.Forms.TextBox
	Public WithEvents Grossbirr As System.Windows.Forms.TextBox
	Public WithEvents Bankcharges As System.Windows.Forms.TextBox
	Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox
	Public WithEvents NumeroTransazioneGcS As System.Windows.Forms.TextBox
	Public WithEvents NumeroTransazioneGcC As System.Windows.Forms.TextBox
	Public WithEvents Numerotransazione_D As System.Windows.Forms.TextBox
	Public WithEvents Numerotransazione_C As System.Windows.Forms.TextBox
	Public WithEvents ComboSedeAmm As System.Windows.Forms.ComboBox
	Public WithEvents ComboSede As System.Windows.Forms.ComboBox
	Public WithEvents DcProgetto As System.Windows.Forms.ComboBox

    ''' <summary>
    ''' Finds the balance still open on the transfers account up to and including the chosen date,
    ''' so the user can see when the amount being exchanged is larger than what is available. The
    ''' result is written to Lifo only in that case; e.g. balance 800 and amount 1000 shows 800,00,
    ''' while amount 700 leaves Lifo unchanged.
    ''' </summary>
    Private Sub Calcola_Tasso()
        Dim len_sql As Integer
        Dim importo As Decimal
        ' Without a currency there is nothing to sum, so focus goes back to the currency combo.
        If IsNothing.IsNt(C_ValutaSC) Then DataCombo1.Focus() : Exit Sub
        If IsNothing.IsNt(AmountInCurrency.Text) Then Exit Sub

        If Not IsDate(Iddate.Text) Then
            Iddate.Focus()
            Exit Sub
        End If

        ' Adding 0 turns the text into a number for the comparison at the end.
        Importo_cambiato = AmountInCurrency.Text + 0

        ' rrcd0 is reopened below, and an ADO recordset cannot be opened while it is still open.
        Call Close_rrcd()
        sql = " SELECT "
        sql = sql & vbCrLf & " Sum(importoprelievi-importodepositi) AS grossbirr, "
        sql = sql & vbCrLf & " Sum(europrelievi-eurodepositi) AS netTransferred"
        sql = sql & vbCrLf & " FROM partitadoppia   "
        sql = sql & vbCrLf & " INNER JOIN Valute AS V ON idValuta = V.Id"
        sql = sql & vbCrLf & " where "

        ' Day plus one, together with the strict "<" below, includes every movement on the chosen
        ' day whatever its time part. DateSerial carries the overflow, so 31/01 becomes 01/02.
        DComodo = DateSerial(Year(Iddate.Text), Month(Iddate.Text), Day(Iddate.Text) + 1)

        sql = sql & vbCrLf & " (datatransazione < " & StringaData(DComodo) & " )"

        sql = sql & vbCrLf & " and idconto = " & F_ContoTransfers()

        If Not IsNothing.IsNt(C_SedeC) Then
            sql = sql & vbCrLf & " and idsedecompetenza = " & C_SedeC
        End If
        If UsaSedeAmm() Then
            If Not IsNothing.IsNt(C_SedeAmm) Then
                sql = sql & vbCrLf & " and idsedeamm = " & C_SedeAmm
            End If
        End If
        sql = sql & vbCrLf & " and "
        sql = sql & vbCrLf & " idprogettorendiconto = " & C_ProgettoRendiconto
        sql = sql & vbCrLf & " and  "
        sql = sql & vbCrLf & " idValuta = " & C_ValutaSC
        ' Leaves out any transaction that also has a row, in the same site, on one of the
        ' exchange-difference or exchange-risk accounts, so amounts already exchanged are not
        ' counted again.
        sql = sql & vbCrLf & " and (   NOT EXISTS"
        sql = sql & vbCrLf & "         (   SELECT  IdConto FROM  Partitadoppia AS B"
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & "     (B.NumeroTransazione = Partitadoppia.NumeroTransazione"
        sql = sql & vbCrLf & "     and B.idsede = Partitadoppia.idsede)"
        ' Marks where the subquery text ends, so the InStr checks below only see text added after
        ' this point.
        len_sql = Len(sql)

        If Not IsNothing.IsNt(Id_contoDiffCambioA) Then
            ' The first account that is configured opens a group with " and ("; later ones find
            ' that text after len_sql and are joined with " or ". For example, with only the two
            ' exchange-difference accounts set, the result is "and ( b.idconto = x or b.idconto =
            ' y )".
            If InStr(len_sql, sql, "and (") = 0 Then sql = sql & vbCrLf & " and (" Else sql = sql & vbCrLf & " or "
            sql = sql & vbCrLf & " b.idconto = " & Id_contoDiffCambioA()
        End If

        If Not IsNothing.IsNt(Id_contoDiffCambioP) Then
            If InStr(len_sql, sql, "and (") = 0 Then sql = sql & vbCrLf & " and (" Else sql = sql & vbCrLf & " or "
            sql = sql & vbCrLf & " b.idconto = " & Id_contoDiffCambioP()
        End If

        If Not IsNothing.IsNt(Id_contoSpravvRischiCambioA) Then
            If InStr(len_sql, sql, "and (") = 0 Then sql = sql & vbCrLf & " and (" Else sql = sql & vbCrLf & " or "
            sql = sql & vbCrLf & " b.idconto = " & Id_contoSpravvRischiCambioA()
        End If

        If Not IsNothing.IsNt(Id_contoSpravvRischiCambioP) Then
            If InStr(len_sql, sql, "and (") = 0 Then sql = sql & vbCrLf & " and (" Else sql = sql & vbCrLf & " or "
            sql = sql & vbCrLf & " b.idconto = " & Id_contoSpravvRischiCambioP()
        End If

        ' The group is closed only if at least one account opened it; with no accounts set,
        ' nothing is added.
        If InStr(len_sql, sql, "and (") > 0 Then
            sql = sql & vbCrLf & ")"
        End If

        sql = sql & vbCrLf & "))  "
        ' Leaves out the transactions this form is entering (C and S always, the Gc and D numbers
        ' only when filled in), but only for the Sede_Passaggio site, so the entry does not count
        ' against itself.
        sql = sql & vbCrLf & " and not ( ("
        sql = sql & vbCrLf & " numerotransazione = " & Val(Numerotransazione_C.Text)
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " numerotransazione = " & Val(Numerotransazione_S.Text)


        If Not IsNothing.IsNt(NumeroTransazioneGcC.Text) Then

            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " numerotransazione = " & Val(NumeroTransazioneGcC.Text)
        End If

        If Not IsNothing.IsNt(NumeroTransazioneGcS.Text) Then

            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " numerotransazione = " & Val(NumeroTransazioneGcS.Text)
        End If


        If Not IsNothing.IsNt(Numerotransazione_D.Text) Then

            sql = sql & vbCrLf & " or"
            sql = sql & vbCrLf & " numerotransazione = " & Val(Numerotransazione_D.Text)
        End If

        sql = sql & vbCrLf & " ) and partitadoppia.idsede = " & Sede_Passaggio

        sql = sql & vbCrLf & ")"

        ' Only groups where both the currency total and the euro total are positive come back;
        ' otherwise the recordset is empty and the balance counts as zero.
        sql = sql & vbCrLf & " having  Sum(importoprelievi-importodepositi) >0 "
        sql = sql & vbCrLf & " and Sum(europrelievi-eurodepositi) > 0"

        rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

        Importo_cambiato = AmountInCurrency.Text + 0

        If Not rrcd0.EOF Then
            ' Currency 1001 is read from the euro column and every other currency from the
            ' currency column.
            If C_ValutaSC = 1001 Then
                importo = rrcd0.Fields("NetTransferred").Value
            Else
                importo = rrcd0.Fields("grossbirr").Value
            End If
        Else
            importo = 0
        End If

        If Not IsNothing.IsNt(importo) Then

            If importo < Importo_cambiato Then
                Lifo.Text = FormatNumber(importo, 2)
            End If
        End If
        rrcd0.Close()

    End Sub

    ''' <summary>
    ''' Blocks entry of the euro value until a currency is chosen in DataCombo2 (not left on
    ''' "Seleziona") and a gross amount exists, because the rate is computed from both.
    ''' </summary>
    Private Sub CambiatiInforEuro_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CambiatiInforEuro.Enter
        Dim Numerica As Double

        If IsNothing.IsNt(DataCombo2.Text) Then DataCombo2.Focus() : Exit Sub

        If DataCombo2.Text = "Seleziona" Then
            DataCombo2.Focus()
            Exit Sub
        End If

        If IsNothing.IsNt(Grossbirr.Text) Then Grossbirr.Focus() : Exit Sub

        On Error Resume Next
        With CambiatiInforEuro
            .Select(0, Len(.Text))
        End With

    End Sub
	
	Private Sub CambiatiInforEuro_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles CambiatiInforEuro.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Enter (13) and Tab (9) both confirm the value; Handled stops the default key handling.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			
				If IsNumeric(CambiatiInforEuro.Text) Then
					If IsNothing.IsNt(CambiatiInforEuro.Text) Then CambiatiInforEuro.Focus() : Exit Sub
					
					Call ControllaVirgola(CambiatiInforEuro.Text)
					
					
					CambiatiInforEuro.Text = FormatNumber(CambiatiInforEuro.Text, 2)
					
					
					If Not IsDate(Iddate.Text) Then
						Iddate.Focus()
						Exit Sub
					End If
					
					
					If IsNothing.IsNt(CambiatiInforEuro.Text) Then
						Iddate.Focus()
						Exit Sub
					End If
					
					' The exchange difference is NetTransferred minus the euro value; e.g. 52,00
					' and 50,00 give 2,00.
					DiffCambioCambiati.Text = FormatNumber((NetTransferred.Text + 0 - (CambiatiInforEuro.Text + 0)), 2)
					
					If Not IsNothing.IsNt(CambiatiInforEuro.Text) Then
						' The rate is currency per euro and is not rounded here; e.g. 1000 gross
						' over 50 euro gives 20. Bankcharges_Leave rounds it later.
						ExchangeRate_C.Text = CStr((Grossbirr.Text + 0) / (CambiatiInforEuro.Text + 0))
					Else
                        ExchangeRate_C.Text = FormatNumber(1, 6)
                    End If
					
					Bankcharges.Focus()
				Else
                    With CambiatiInforEuro
                        .Select(0, Len(.Text))
                    End With
                    CambiatiInforEuro.Focus()
                    Exit Sub
                End If


			
		End If
	End Sub
	
	Private Sub AmountInCurrency_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles AmountInCurrency.Enter
        With AmountInCurrency
            .Select(0, Len(.Text))
        End With
    End Sub
	
	''' <summary>
	''' Confirms the amount in currency and drives the lookup. Non-numeric input keeps focus here
	''' with the text selected.
	''' </summary>
	Private Sub AmountInCurrency_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles AmountInCurrency.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			
				If IsNumeric(AmountInCurrency.Text) Then
					
					If IsNothing.IsNt(AmountInCurrency.Text) Then AmountInCurrency.Focus() : Exit Sub
					
					Call ControllaVirgola(AmountInCurrency.Text)
					AmountInCurrency.Text = FormatNumber(AmountInCurrency.Text, 2)
					
					
					If Not IsDate(Iddate.Text) Then
						Iddate.Focus()
						Exit Sub
					End If
					
					If IsNothing.IsNt(AmountInCurrency.Text) Then AmountInCurrency.Focus() : Exit Sub
					
					' For currency 1001 the amount is already in euro, so it is copied straight
					' into NetTransferred.
					If Not IsNothing.IsNt(AmountInCurrency.Text) And C_ValutaSC = 1001 Then
						NetTransferred.Text = FormatNumber(AmountInCurrency.Text, 2)
					End If


					' Calcola_Tasso reads AmountInCurrency again, so it must run after the text
					' has been formatted above.
					Calcola_Tasso()
					
					' The euro value and the difference become editable only after an amount is
					' confirmed or a project chosen; white marks them as open for input.
					DiffCambioCambiati.ReadOnly = False
					DiffCambioCambiati.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
					CambiatiInforEuro.ReadOnly = False
					
					CambiatiInforEuro.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
					NetTransferred.Focus()
				Else
                    With AmountInCurrency
                        .Select(0, Len(.Text))
                    End With
                    AmountInCurrency.Focus()

                    Exit Sub
                End If


			
		End If
	End Sub
	
	Private Sub Bankcharges_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Bankcharges.Enter
		
            With Bankcharges
                .Select(0, Len(.Text))
            End With
            Bankcharges.Focus()
		
	End Sub
	
	''' <summary>
	''' A non-numeric or empty charge becomes zero, so focus always moves on to received.
	''' </summary>
	Private Sub Bankcharges_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Bankcharges.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			
				If IsNumeric(Bankcharges.Text) Then
                    Call ControllaVirgola(Bankcharges.Text)
                    Bankcharges.Text = FormatNumber(Bankcharges.Text, 2)
                    received.Focus()
                Else
                    Bankcharges.Text = FormatNumber(0, 2)
                    received.Focus()
                End If
				
			
		End If
	End Sub
	
	Private Sub Bankcharges_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Bankcharges.Leave
		
			
		If IsNumeric(Bankcharges.Text) Then
			Bankcharges.Text = FormatNumber(Bankcharges.Text, 2)
		Else
			' Written as a fixed text with a comma decimal separator, unlike the FormatNumber
			' result in the other branch.
			Bankcharges.Text = "0,00"
		End If
		
		If Not IsNothing.IsNt(CambiatiInforEuro.Text) AndAlso IsNumeric(CambiatiInforEuro.Text) AndAlso IsNumeric(Grossbirr.Text) AndAlso CDbl(CambiatiInforEuro.Text) <> 0 Then
			' The rate is recomputed when leaving bank charges, rounded to 6 decimals, so it
			' matches the latest gross amount and euro value. If CambiatiInforEuro or Grossbirr is
			' not a usable number, the rate is 1.
			xRate_C = Math.Round(Grossbirr.Text / CambiatiInforEuro.Text, 6)
			ExchangeRate_C.Text = FormatNumber(xRate_C, 6)
		Else
            xRate_C = 1
            ExchangeRate_C.Text = FormatNumber(xRate_C, 6)
        End If
		
	End Sub
	
	''' <summary>
	''' F10 (key code 121) with no modifier fills the euro value by converting the gross amount at
	''' the chosen date through Cambio. Dividing KeyData by &amp;H10000 keeps only the modifier
	''' bits, so Shift, Ctrl or Alt with F10 does nothing.
	''' </summary>
	Private Sub CambiatiInforEuro_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles CambiatiInforEuro.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
        Dim Outvalue As Double
        Dim strValuta As String

        On Error GoTo ErrCambio

            If KeyCode = 121 And Shift = 0 Then
                strValuta = DataCombo2.Text
                Outvalue = Cambio(strValuta, Grossbirr.Text + 0, Iddate.Text)
                CambiatiInforEuro.Text = FormatNumber(Outvalue, 2)

                ' Only the difference is recomputed here; the rate is refreshed when Bankcharges
                ' is left.
                DiffCambioCambiati.Text = FormatNumber((NetTransferred.Text + 0 - (CambiatiInforEuro.Text + 0)), 2)

            End If
        Exit Sub
' Any error from the conversion or the number parsing lands here and ends the handler without
' changing the fields further.
ErrCambio:

	End Sub
	
	''' <summary>
	''' Stores the chosen project and fills the site fields from it. C_progetto_Crendiconto_C takes
	''' the project only if it is still empty, so a value already set stays.
	''' </summary>
	Private Sub DcProgetto_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcProgetto.SelectionChangeCommitted
		
		If DcProgetto.SelectedValue Is Nothing Then Exit Sub
		C_ProgettoRendiconto = DcProgetto.SelectedValue
		DcProgetto.Text = DcProgetto.GetItemText(DcProgetto.SelectedItem)
		
        If IsNothing.IsNt(C_progetto_Crendiconto_C) Then C_progetto_Crendiconto_C = C_ProgettoRendiconto
        DiffCambioCambiati.ReadOnly = False
		DiffCambioCambiati.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
        CambiatiInforEuro.ReadOnly = False
		CambiatiInforEuro.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
		
            
			' For ids above 10000001 the site comes from the project itself, the admin site
			' defaults to it, and ComboSede gets a different background. Focus then goes to the
			' admin site when UsaSedeAmm is on, or to the currency combo.
			If Not IsNothing.IsNt(C_ProgettoRendiconto) And C_ProgettoRendiconto > 10000001 Then
				C_SedeC = Sede_progetto(C_ProgettoRendiconto)
				If IsNothing.IsNt(C_SedeAmm) Then C_SedeAmm = C_SedeC
				If Not IsNothing.IsNt(C_SedeC) Then
					If IsNothing.IsNt(C_SedeAmm) And Not IsNothing.IsNt(C_SedeC) Then C_SedeAmm = C_SedeC
				End If
				
				
				ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
				ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HC0FFFF)
				
				If UsaSedeAmm() Then
					ComboSedeAmm.Visible = True
					ComboSedeAmm.Focus()
				Else
                    DataCombo1.Focus()
                End If
				
				
			Else
				
                ' For other projects the current site is kept, the admin site defaults to it if
                ' empty, and focus goes to ComboSede so the user can choose the site.
                If Not IsNothing.IsNt(C_SedeC) Then
                    If IsNothing.IsNt(C_SedeAmm) And Not IsNothing.IsNt(C_SedeC) Then C_SedeAmm = C_SedeC
				End If
				
				ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
				ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
                ComboSede.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
				ComboSede.Focus()
			
		End If
		
	End Sub
	
	''' <summary>
	''' The project can only be picked once the date is valid and ControllaDate accepts it for the
	''' current project and Sede_Passaggio; otherwise an error message is shown and focus returns to
	''' the date.
	''' </summary>
	Private Sub DcProgetto_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgetto.Enter
		
			If Not IsDate(Iddate.Text) Then Iddate.Focus()  : Exit Sub
			If Not ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), C_ProgettoRendiconto, Sede_Passaggio) Then
				
				MsgBox(S_WrongDate(), MsgBoxStyle.Critical)
				Iddate.Focus()
				Exit Sub
			End If
			
			DcProgetto.Select(0, Len(DcProgetto.Text))
		
	End Sub
	
	Private Sub DcProgetto_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcProgetto.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		' Only Enter is handled here, not Tab; with no project chosen, focus stays on the combo.
		If KeyAscii = 13 Then
			e.Handled = True
			
				If IsNothing.IsNt(C_ProgettoRendiconto) Then Exit Sub
				On Error Resume Next
			ComboSede.Focus()
		End If
	End Sub
End Class
