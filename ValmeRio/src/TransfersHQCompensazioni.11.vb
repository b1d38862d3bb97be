' Records a transfer between sites: it converts a gross amount, works out the exchange rate and
' the exchange difference, checks the date, and loads the account lists. Each account choice is
' kept in a shared C_ variable rather than read back from the combo boxes. Salva_Carica reads
' those variables and the text boxes to add one Transfershq row, so the selection handlers must
' have run first. Focus moves from Iddate to DcProgetto, then through DcBanca2, DcSpese and
' DcDCambio, and ends on Command1, which these handlers enable.
Option Strict Off
Option Explicit On

Imports ADODB
Partial Friend Class TransfersHQCompensazioni
	Inherits System.Windows.Forms.Form

	
	''' <summary>
	''' Because of Resume Next, any CDbl that fails (for example on a non-numeric Grossbirr) skips
	''' only its own line, and the target box keeps its previous text.
	''' </summary>
	Private Sub Grossbirr_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Grossbirr.Leave
		On Error Resume Next
		If IsNothing.IsNt(NetTransferred.Text) Then
			NetTransferred.Text = FormatNumber(0, 2)
		End If
		If IsNothing.IsNt(CambiatiInforEuro.Text) Then
			CambiatiInforEuro.Text = FormatNumber(0, 2)
		End If
		If IsNothing.IsNt(DiffCambioCambiati.Text) Then
			DiffCambioCambiati.Text = FormatNumber(0, 2)
		End If
		' Converts the gross amount with Cambio, using the currency in DataCombo2 and the date in
		' Iddate. This runs before Grossbirr is checked for being numeric.
		CambiatiInforEuro.Text = FormatNumber(Cambio((DataCombo2.Text), (CDbl(Grossbirr.Text) + 0), Iddate.Text), 2)
		' The difference is worked out here and again further down, after NetTransferred has been
		' reset to zero if it was not numeric.
		DiffCambioCambiati.Text = FormatNumber((CDbl(NetTransferred.Text) + 0) - (CDbl(CambiatiInforEuro.Text) + 0), 2)
		
		If IsNumeric(Grossbirr.Text) = False Then
			' This reset is the fixed literal "0,00", while the empty-box resets above use
			' FormatNumber(0, 2).
			Grossbirr.Text = "0,00"
		Else
			Grossbirr.Text = FormatNumber(Grossbirr.Text, 2)
		End If
		If IsNumeric(NetTransferred.Text) = False Then
			NetTransferred.Text = "0,00"
		End If
		If IsNumeric(CambiatiInforEuro.Text) AndAlso CDbl(CambiatiInforEuro.Text) <> 0 Then
			' The rate is gross divided by converted. For example, 1000 / 40 gives 25.000000.
			xRate_C = Math.Round(CDbl(Grossbirr.Text) / CDbl(CambiatiInforEuro.Text), 6)
			ExchangeRate_C.Text = FormatNumber(xRate_C, 6)
		Else
			' A converted amount that is zero or not numeric gives a rate of 1, which avoids
			' dividing by zero.
			xRate_C = 1
			ExchangeRate_C.Text = FormatNumber(xRate_C, 6)
		End If
		' This is net minus converted. For example, net 42 and converted 40 give 2.00.
		DiffCambioCambiati.Text = FormatNumber((CDbl(NetTransferred.Text) + 0) - (CDbl(CambiatiInforEuro.Text) + 0), 2)
		' When C_ValutaC is 1001, the difference is taken against the gross amount itself instead
		' of the converted one.
		If C_ValutaC = 1001 Then
			DiffCambioCambiati.Text = FormatNumber((CDbl(NetTransferred.Text) + 0) - (CDbl(Grossbirr.Text) + 0), 2)
		End If
		
	End Sub
	
	Private Sub Iddate_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Iddate.Enter
		' Selects all the text so that new typing replaces the old date.
		With Iddate
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub Iddate_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Iddate.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Only Enter (13) or Tab (9) starts validation. Any other key passes through untouched.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			If IsNothing.IsNt(Iddate.Text) Then
				GoTo EventExitSub
			End If
			Val_Data = Iddate.Text
			' Formatta_data rewrites the shared Val_Data and sets the shared valida flag.
			Formatta_data(Val_Data, valida)
			' A non-empty date that cannot be parsed is selected again so it can be retyped. Focus
			' does not move on.
			If valida = False And IsNothing.IsNt(Val_Data) = False Then
				With Iddate
					.Select(0, Len(.Text))
				End With
			Else
				If valida = True Then
					Iddate.Text = Val_Data
				End If
				' The date is passed as both bounds, together with project 10000001 and the global
				' site. A rejected date keeps focus here, and an accepted one moves focus to
				' DcProgetto.
				If ControllaDate(CDate(Iddate.Text), CDate(Iddate.Text), 10000001, Id_SedeGlobale) = False Then
					MsgBox(S_WrongDate, MsgBoxStyle.Critical)
					Iddate.Focus()
				Else
					DcProgetto.Focus()
				End If
			End If
		End If
EventExitSub:
		' KeyAscii is never set to zero in this handler, so the key is always handed back
		' unchanged.
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub Salva_Carica()
		Dim RRCS As New ADODB.Recordset
		TblInput = "Select * from Transfershq "
		' Opens the shared rrcd1 on the whole table with a keyset cursor and pessimistic locking,
		' only so that a row can be appended.
		rrcd1.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		rrcd1.AddNew()
		' This assignment comes before the error handler is set, so a failure here does not reach
		' ErroreSalva.
		rrcd1.Fields("IdSede1").Value = Id_SedeGlobale
		With rrcd1
			' From here on, a field that fails to convert cancels the new row and the error is
			' passed back to the caller.
			On Error GoTo ErroreSalva
			.Fields("Iddate").Value = Iddate.Text
			' The NetTransferred box fills grossTransferred, and the converted amount from
			' CambiatiInforEuro fills NetTransferred.
			.Fields("grossTransferred").Value = CDbl(NetTransferred.Text) + 0
			.Fields("Transfercharges").Value = 0
			.Fields("NetTransferred").Value = CDbl(CambiatiInforEuro.Text) + 0
			.Fields("grossbirr").Value = Grossbirr.Text
			.Fields("bankcharges").Value = Bankcharges.Text
			.Fields("Received").Value = received.Text
			.Fields("ExchangeRate").Value = Math.Round(CDbl(ExchangeRate_C.Text), 6)
			' The transaction number is written only when it is not empty. Otherwise the column is
			' left as the database sets it.
			If IsNothing.IsNt(Numerotransazione_C.Text) = False Then
				.Fields("numerotransazione").Value = Numerotransazione_C.Text
			End If
			.Fields("idprogetto").Value = C_progetto_Crendiconto_C
			.Fields("IDContoBanca").Value = C_ContoBanca_C
			.Fields("IDContoSpese").Value = C_ContoSpese_C
			.Fields("IDContoDC").Value = C_ContoDiffC
			.Fields("DCambio").Value = DiffCambioCambiati.Text
			.Fields("NumeroTransazioneDC").Value = Numerotransazione_DC.Text
			.Fields("Valuta").Value = C_ValutaSC
			.Fields("ExchangeRateAltraValuta").Value = 1
			.Fields("AmountInCurrency").Value = 0
			.Fields("TransferChargesAV").Value = 0
			.Fields("ValutaCaricata").Value = C_ValutaC
			.Fields("idsede").Value = C_SedeCompetenza_C
			.Fields("idgruppo1").Value = C_idgruppo1_C
			.Fields("idgruppo2").Value = C_idgruppo2_C
			.Fields("idgruppo3").Value = C_idgruppo3_C
			' An empty C_SedeAmm1 falls back to C_SedeCompetenza_C. The shared variable keeps that
			' value for later calls.
			If IsNothing.IsNt(C_SedeAmm1) Then
				C_SedeAmm1 = C_SedeCompetenza_C
			End If
			.Fields("IdSedeAmm").Value = C_SedeAmm1
			.Fields("idorigine").Value = C_SedeAmm
			.Fields("IdDestinazione").Value = C_SedeAmm1
			.Fields("IdProgettoAdmin").Value = C_Contatto
		End With
		rrcd1.Update()
		On Error GoTo 0
		Close_rrcd()
		' This must run after Update so that IdAutonumber exists. Every row with a null ID gets
		' idsede1 * 10000000 + IdAutonumber, so site 3 with autonumber 45 becomes 30000045.
		cn.Execute("Update Transfershq set ID = idsede1 * 10000000  + IdAutonumber  where id is null")
		Exit Sub
ErroreSalva:
		' The error number and text are saved first, because CancelUpdate and Close_rrcd run
		' before the error is raised again.
		Dim nErrSalva As Integer = Err.Number
		Dim sErrSalva As String = Err.Description
		rrcd1.CancelUpdate()
		Close_rrcd()
		' Raises the saved error again so that the caller sees the original failure after the row
		' has been cancelled.
		Err.Raise(nErrSalva, , sErrSalva)
		
	End Sub
	
	Private Sub Carica_Conti_C()
		' Called before the bank account query is built, with the two cash/bank C_ variables and
		' zeros.
		Call IdgruppoLeggiCash(CC_Cassaloco_C, CC_Bancaloco_C, 0, 0, 0, 0, 0)
		' Prepara DC conti
		ApriDbSede.Stringa = " and not (ContoReport like '%.0')  and not (ContoReport like '%.00')"
		
		TblInput = "select "
		TblInput = TblInput & " conti.IdConto, "
		TblInput = TblInput & " NomeConto + ' ' +  contoreport as NomeConto,"
		TblInput = TblInput & " conti.contoreport,"
		TblInput = TblInput & " conti.IdProgetto,"
		TblInput = TblInput & " conti.IdGruppoCoge,"
		TblInput = TblInput & " conti.IDTipoConto, "
		TblInput = TblInput & " conti.idmastro,  "
		TblInput = TblInput & " gruppicoge.budgetitem, "
		TblInput = TblInput & " conti.idchiave "
		TblInput = TblInput & " from conti "
		TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
		TblInput = TblInput & " where "
		TblInput = TblInput & "( "
		' StringaIdGruppoCogeBanca supplies the bank-group condition for the conti table.
		TblInput = TblInput & StringaIdGruppoCogeBanca("conti") & ") "
		TblInput = TblInput & ApriDbSede.Stringa
		TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "
		' The same query fills both bank combo boxes.
		CaricaCB(DcBanca2, TblInput, "NomeConto", "idconto")
		CaricaCB(DCBanca1, TblInput, "NomeConto", "idconto")
		' From here on, errors are ignored, so a stored account id that CaricaValore cannot
		' resolve leaves the combo text unchanged.
		On Error Resume Next
		On Error Resume Next
		If IsNothing.IsNt(C_contobanca) = False Then
			DCBanca1.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_contobanca) ' cassa loco
		End If
		If IsNothing.IsNt(C_ContoBanca_C) = False Then
			DcBanca2.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoBanca_C) ' cassa loco
		End If
		
		
		TblInput = "select "
		TblInput = TblInput & " IdConto, "
		TblInput = TblInput & " NomeConto + ' ' +  contoreport as NomeConto,"
		TblInput = TblInput & " contoreport,"
		TblInput = TblInput & " IdProgetto,"
		TblInput = TblInput & " IdGruppoCoge,"
		TblInput = TblInput & " conti.IDTipoConto, "
		TblInput = TblInput & " conti.idmastro,  "
		TblInput = TblInput & " gruppicoge.budgetitem"
		TblInput = TblInput & " from conti "
		TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
		TblInput = TblInput & " WHERE  "
		' Like with no wildcards acts as an exact match on the lowercased name. That name switches
		' the filter from idmastro 4 to budget items that start with 050.030.
		If LCase(Nome_Azienda) Like "emergency" = False Then
			TblInput = TblInput & " (conti.idmastro = 4 "
		Else
			TblInput = TblInput & " (gruppicoge.budgetitem like '050.030%'"
		End If
		' The first group holds the accounts of project 10000001, with report codes not ending in
		' .0 and idmastro no higher than 4.
		TblInput = TblInput & " and conti.idprogetto = 10000001"
		TblInput = TblInput & " and not conti.contoreport like '%.0'"
		TblInput = TblInput & " and not conti.idmastro>4)"
		' A project id above 10000001 adds, through OR, that project's own accounts, except for
		' the four exchange-difference and exchange-risk accounts.
		If IsNothing.IsNt(C_progetto_Crendiconto_C) = False And C_progetto_Crendiconto_C > 10000001 Then
			TblInput = TblInput & " or "
			TblInput = TblInput & " (conti.idprogetto = " & C_progetto_Crendiconto_C
			TblInput = TblInput & " and not conti.contoreport like '%.0'"
			TblInput = TblInput & " and not conti.idconto = " & Id_contoDiffCambioA
			TblInput = TblInput & " and not "
			TblInput = TblInput & " conti.idconto = " & Id_contoDiffCambioP
			TblInput = TblInput & " and not  "
			TblInput = TblInput & " conti.idconto = " & Id_contoSpravvRischiCambioA
			TblInput = TblInput & " and not  "
			TblInput = TblInput & " conti.idconto = " & Id_contoSpravvRischiCambioP
			TblInput = TblInput & " and not conti.idmastro>4)"
		End If
		
		TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "
		
		CaricaCB(DcSpese, TblInput, "NomeConto", "idconto")
		On Error Resume Next
		If IsNothing.IsNt(C_ContoSpese_C) = False Then
			DcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_ContoSpese_C)
		End If
	End Sub
	''' <summary>
	''' Builds the same base set as Carica_Conti_C. Its project branch filters on idchiave instead
	''' of contoreport, keeps the exchange accounts, and sorts by budget item first.
	''' </summary>
	Private Sub Carica_Conti_C_spese()
		
		TblInput = "select "
		TblInput = TblInput & " IdConto, "
		TblInput = TblInput & " NomeConto + ' ' +  contoreport as NomeConto,"
		TblInput = TblInput & " contoreport,"
		TblInput = TblInput & " IdProgetto,"
		TblInput = TblInput & " IdGruppoCoge,"
		TblInput = TblInput & " conti.IDTipoConto, "
		TblInput = TblInput & " conti.idmastro,  "
		TblInput = TblInput & " gruppicoge.budgetitem"
		TblInput = TblInput & " from conti "
		TblInput = TblInput & " inner join  gruppicoge on conti.idgruppocoge=gruppicoge.idgruppo "
		TblInput = TblInput & " WHERE  "
		If LCase(Nome_Azienda) Like "emergency" = False Then
			TblInput = TblInput & " (conti.idmastro = 4"
		Else
			TblInput = TblInput & " (gruppicoge.budgetitem like '050.030%'"
		End If
		TblInput = TblInput & " and conti.idprogetto = 10000001"
		TblInput = TblInput & " and not conti.contoreport like '%.0'"
		TblInput = TblInput & " and  not conti.idmastro>4)"
		If IsNothing.IsNt(C_progetto_Crendiconto_C) = False And C_progetto_Crendiconto_C > 10000001 Then
			TblInput = TblInput & " or "
			TblInput = TblInput & " (conti.idprogetto = " & C_progetto_Crendiconto_C
			TblInput = TblInput & " and not conti.idchiave  like '%.0'"
			TblInput = TblInput & " and  not conti.idmastro>4)"
		End If
		
		TblInput = TblInput & " ORDER BY  budgetitem, NomeConto + ' ' +  contoreport "
		CaricaCB(DcSpese, TblInput, "NomeConto", "idconto")
		On Error Resume Next
		If IsNothing.IsNt(C_ContoSpese_C) = False Then
			DcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_ContoSpese_C)
		End If
	End Sub
	Private Sub DCBanca2_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcBanca2.SelectionChangeCommitted
		
		If DcBanca2.SelectedValue Is Nothing Then
			Exit Sub
		End If
		' This stored id is what Salva_Carica writes as IDContoBanca. The linked group from
		' Conto_Collegato becomes idgruppo2.
		C_ContoBanca_C = DcBanca2.SelectedValue 'ContoScelto
		DcBanca2.Text = DcBanca2.GetItemText(DcBanca2.SelectedItem)
		C_idgruppo2_C = Conto_Collegato(C_ContoBanca_C)
		DcSpese.Focus()
	End Sub
	
	Private Sub DCBanca2_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcBanca2.Leave
		' With no bank charges entered, focus moves straight on to the expense account.
		If IsNothing.IsNt(Bankcharges.Text) = True Then
			Call DcSpese.Focus()
		End If
	End Sub
	
	Private Sub DCBanca2_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcBanca2.KeyPress
		
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			DcSpese.Focus()
		End If
	End Sub
	
	Private Sub DcSpese_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcSpese.SelectionChangeCommitted
		
		If DcSpese.SelectedValue Is Nothing Then
			Exit Sub
		End If
		C_ContoSpese_C = DcSpese.SelectedValue 'ContoScelto
		DcSpese.Text = DcSpese.GetItemText(DcSpese.SelectedItem)
		' The expense account's linked group becomes idgruppo1 when the row is saved.
		C_idgruppo1_C = Conto_Collegato(C_ContoSpese_C)
		' Because the test uses Or, focus moves to DcDCambio when an expense account is set, or
		' when the bank charges box is empty.
		If IsNothing.IsNt(C_ContoSpese_C) = False Or IsNothing.IsNt(Bankcharges.Text) Then
			DcDCambio.Focus()
		End If
		
	End Sub
	
	Private Sub DcSpese_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcSpese.Enter
		' Empty bank charges enable Command1 and skip past the expense account.
		If IsNothing.IsNt(Bankcharges.Text) = True Then
			Command1.Enabled = True
			Me.DcDCambio.Focus()
		End If
		Me.DcSpese.Select(0, Len(Me.DcSpese.Text))
	End Sub
	Private Sub DcDCambio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcDCambio.Enter
		With Me.DcDCambio
			DcDCambio.Select(0, Len(DcDCambio.Text))
		End With
	End Sub
	
	Private Sub DcDCambio_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcDCambio.SelectionChangeCommitted
		
		If DcDCambio.SelectedValue Is Nothing Then
			Exit Sub
		End If
		
		' This id is saved as IDContoDC, the account for the exchange difference.
		C_ContoDiffC = DcDCambio.SelectedValue 'ContoScelto
		DcDCambio.Text = DcDCambio.GetItemText(DcDCambio.SelectedItem)
		If IsNothing.IsNt(C_ContoDiffC) = False Or IsNothing.IsNt(DiffCambioCambiati.Text) Then
			Me.Command1.Enabled = True
			Command1.Focus()
		End If
		
		
	End Sub
	
	Private Sub DcDCambio_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcDCambio.KeyPress
		
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			On Error Resume Next
			
			' Pressing Enter or Tab uses the same rule as a selection: Command1 is enabled and
			' takes focus.
			If IsNothing.IsNt(C_ContoDiffC) = False Or IsNothing.IsNt(DiffCambioCambiati.Text) Then
				Me.Command1.Enabled = True
				Command1.Focus()
			End If
		End If
		
	End Sub
	
	Private Sub DcSpese_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcSpese.KeyPress
		
		If Asc(e.KeyChar) = 13 Or Asc(e.KeyChar) = 9 Then
			On Error Resume Next
			' Works out idgruppo1 again from the currently stored expense account. The combo's
			' text is not used.
			C_idgruppo1_C = Conto_Collegato(C_ContoSpese_C)
			If IsNothing.IsNt(C_ContoSpese_C) = False Or IsNothing.IsNt(Bankcharges.Text) Then
				Me.DcDCambio.Enabled = True
				DcDCambio.Focus()
			End If
		End If
	End Sub
	
End Class
