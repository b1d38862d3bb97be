' Records a donor income transfer in table Transfershq. Load fills the account, contact, project,
' currency and seat combos, then shows a preset project through Visualizza_G, an existing transfer
' through Visualizza, or resets the shared globals to zero. The entry boxes chain on Enter or Tab:
' the date moves on to the project, and Grossbirr moves on to NetTransferred. For a non-euro
' currency NetTransferred gets Cambio's conversion, and for a currency id above 1001 ExchangeRate
' becomes gross divided by net. Salvataggio writes the boxes into a Transfershq row through the
' shared rrcd1 recordset, and closing the form clears N_transizione, Sede_Passaggio and
' Id_Transferhq.
Partial Friend Class TransferhqIncassoDonorCor
Inherits System.Windows.Forms.Form


	Private Sub TransferhqIncassoDonorCor_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		' With On Error Resume Next, a failing lookup or combo load is skipped and the rest of the
		' setup still runs.
		On Error Resume Next
		
		If UsaSedeAmm Then
			ComboSedeAmm.Visible = True
			Label24.Visible = True
		Else
			ComboSedeAmm.Visible = False
			Label24.Visible = False
		End If
		
		
		' The working debit account and its fallback both start as F_AvereIntroitiDonor, whose
		' account name is shown in ContoAvereDonor.
		C_ContoDebitoAppoggio = F_AvereIntroitiDonor
		C_ContoDebito = F_AvereIntroitiDonor
		
		ContoAvereDonor.Text = CaricaValore("conti", "Nomeconto", "idconto", C_ContoDebito)
		
		' Each entry shows the company name and badge joined by a space and stores IdContatto as
		' its value; without V_vellalor only contacts of type 6 are listed.
		sql = "SELECT  IdContatto, NomeSocietà  + ' ' + Badge as nomesocietà From contatti "
		sql = sql & vbCrLf & " where idtipoanagrafica = 6 "
		' Contacts of type 20 are listed only when V_vellalor is set.
		If V_vellalor = True Then
			sql = sql & vbCrLf & " or idtipoanagrafica = 20 "
		End If
		sql = sql & vbCrLf & " ORDER BY NomeSocietà  + ' ' + Badge"
		
		CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")
		
		On Error Resume Next
		' The six checks test F_UsaContatto and then F_UsaBadge on F_AvereIntroitiDonor,
		' F_DareIntroitiDonor and Id_ContoIntroiti in turn. DataCombo2 ends visible and enabled on
		' every branch, and Label5 is hidden only when none of the checks returns True.
		If F_UsaContatto(F_AvereIntroitiDonor) = True Then
			DataCombo2.Visible = True
			DataCombo2.Enabled = True
			Label5.Visible = True
		Else
			If F_UsaContatto(F_DareIntroitiDonor) = True Then
				DataCombo2.Visible = True
				DataCombo2.Enabled = True
				Label5.Visible = True
			Else
				If F_UsaContatto(Id_ContoIntroiti) = True Then
					DataCombo2.Visible = True
					DataCombo2.Enabled = True
					Label5.Visible = True
				Else
					
					If F_UsaBadge(F_AvereIntroitiDonor) = True Then
						DataCombo2.Visible = True
						DataCombo2.Enabled = True
						Label5.Visible = True
					Else
						If F_UsaBadge(F_DareIntroitiDonor) = True Then
							DataCombo2.Visible = True
							DataCombo2.Enabled = True
							Label5.Visible = True
						Else
							If F_UsaBadge(Id_ContoIntroiti) = True Then
								DataCombo2.Visible = True
								DataCombo2.Enabled = True
								Label5.Visible = True
							Else
								DataCombo2.Visible = True
								DataCombo2.Enabled = True
								Label5.Visible = False
							End If
						End If
					End If
				End If
			End If
		End If
		' No contact is selected when the form opens.
		C_Contatto = 0
		
		Combo7.Text = CaricaValore("conti", "nomeconto", "idconto", F_AvereIntroitiDonor)
		
		
		Carica_Conti()
		
		
		
		C_ContoInvio = F_ContoInvii
		
		
		' Only projects whose chiuso is 0 or NULL are offered, ordered by short title, with id as
		' the value.
		CaricaCB(DcProgetto, "SELECT ID,titolobreve, Description, Type, Number From progetti  where chiuso=0 or chiuso is null  ORDER BY Titolobreve", "TitoloBreve", "id")
		
		
		On Error Resume Next
		
		TblInput = "SELECT Valute.Id, Valute.Descrizione From Valute "
		TblInput = TblInput & " ORDER BY Valute.Descrizione"
		
		CaricaCB(DataCombo3, TblInput, "descrizione", "id")
		
		On Error Resume Next
		CaricaCB(ComboSedeAmm, "Select * from elencosedi order by città", "Città", "idsede")
		CaricaCB(ComboSede, "Select * from elencosedi order by città", "Città", "idsede")
		
		
		On Error Resume Next
		
		
		On Error Resume Next
		' "Seleziona" stays as the placeholder when no competence seat is set; when one is set but
		' no admin seat is, the admin seat is copied from it.
		ComboSede.Text = "Seleziona"
		If Not IsNt(C_SedeCompetenza) Then
			If IsNt(C_SedeAmm) And Not IsNt(C_SedeCompetenza) Then
				C_SedeAmm = C_SedeCompetenza
				ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
			End If
			ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
		End If
		
		
		' A preset project takes precedence over a transfer id; with neither, the seat, project,
		' bank account and transaction number are reset to zero.
		If Not IsNt(Id_Progetto) Then
			C_ProgettoRendiconto = Id_Progetto
			C_Progetto = Id_Progetto
			Visualizza_G()
		Else
			If Id_Transferhq <> 0 Then
				Visualizza()
			Else
				
				C_SedeCompetenza = 0
				C_ProgettoRendiconto = 0
				C_Progetto = 0
				C_Progetto = 0
				C_contobanca = 0
				Numerotransazione.Text = 0
				
				
			End If
		End If
		
		
		
		
		Frame4.Enabled = False
		Frame5.Enabled = False
		
		
		
		On Error Resume Next
		ComboLingua.Visible = False
		ComboLingua.Text = Id_LinguaClient
		TraduciFormTransferHqIncassoDonorCor()
		
		' With no N_transizione the form closes straight after loading; otherwise the record is
		' shown and focus starts on the date.
		If IsNt(N_transizione) Then
			Me.Close()
		Else
			Visualizza()
			On Error Resume Next
			N_Badge = ""
			Iddate.Focus()
		End If
		
	End Sub

	Private Sub TransferhqIncassoDonorCor_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		On Error Resume Next
		
		' These globals are cleared before Back_Form runs, so the next opening of the form does
		' not pick up this transfer's ids.
		N_transizione = 0
		Sede_Passaggio = 0
		Id_Transferhq = 0
		
		
		N_transizione = 0
		Sede_Passaggio = 0
		Id_Transferhq = 0
		
		
		Back_Form()
		
	End Sub

	Private Sub Grossbirr_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Grossbirr.Enter

		With Grossbirr
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
	End Sub

	Private Sub Grossbirr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Grossbirr.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

		' Enter (13) and Tab (9) confirm the amount, and any other key passes through unchanged. A
		' zero amount keeps focus here, and non-numeric text is selected for retyping.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			
			If IsNumeric(Grossbirr.Text) Then
				If CDbl(Grossbirr.Text) = 0 Then
					Grossbirr.Focus()
				Else
					ControllaVirgola(Grossbirr.Text)
					Grossbirr.Text = FormatNumber(Grossbirr.Text, 2)
					' When C_Valuta_2 is 1001 the net amount is copied from the gross before focus
					' moves on.
					If C_Valuta_2 = 1001 Then
						NetTransferred.Text = Grossbirr.Text
					End If
					NetTransferred.Focus()
				End If
			Else
				With Grossbirr
					.SelectionStart = 0
					.SelectionLength = Len(.Text)
				End With
				Grossbirr.Focus()
			End If
		End If
		
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
		
	End Sub

	Private Sub Grossbirr_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Grossbirr.Leave
		
		If Not IsNumeric(Grossbirr.Text) Then
			' Non-numeric text is replaced by zero written with a comma decimal separator, so both
			' boxes hold a number when focus moves on.
			Grossbirr.Text = "0,00"
		Else
			Grossbirr.Text = FormatNumber(Grossbirr.Text, 2)
		End If
		If Not IsNumeric(NetTransferred.Text) Then
			NetTransferred.Text = "0,00"
		End If
		
	End Sub

	Private Sub Iddate_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Iddate.Enter

		With Iddate
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
	End Sub

	Private Sub Iddate_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Iddate.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

		If KeyAscii = 13 Or KeyAscii = 9 Then
			' An empty date skips validation and lets the key through.
			If IsNt(Iddate.Text) Then
				GoTo Uscita
			End If
			Val_Data = Iddate.Text
			' Formatta_data works on Val_Data and valida is read afterwards. An invalid, non-empty
			' date is selected for retyping, and anything else moves focus to the project combo.
			Formatta_data(Val_Data, valida)
			If valida = False And IsNt(Val_Data) = False Then
				With Iddate
					.SelectionStart = 0
					.SelectionLength = Len(.Text)
				End With
				Iddate.Focus()
			Else
				If valida = True Then
					Iddate.Text = Val_Data
					DcProgetto.Focus()
				End If
				DcProgetto.Focus()
			End If
			
		End If
Uscita: 
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	Private Sub NetTransferred_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles NetTransferred.Enter
		
		If Not IsNumeric(Grossbirr.Text) Then
			Grossbirr.Text = "0,00"
		End If
		If IsNt(NetTransferred.Text) Then
			NetTransferred.Text = "0,00"
		End If
		Grossbirr.Text = FormatNumber(Grossbirr.Text, 2)
		
		With NetTransferred
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
		On Error Resume Next
		' LCase makes the match case-insensitive, and because "euro" has no wildcards Like matches
		' only that word, in which case the typed net amount is kept. Any other currency
		' overwrites it with Cambio's conversion of the gross amount at the date in Iddate.
		If LCase(DataCombo3.Text) Like "euro" Then
			
		Else
			NetTransferred.Text = FormatNumber(Cambio(DataCombo3.Text, Grossbirr.Text, Iddate.Text), 2)
			Grossbirr.Text = FormatNumber(Grossbirr.Text, 2)
			
			
			With NetTransferred
				.SelectionStart = 0
				.SelectionLength = Len(.Text)
			End With
		End If
	End Sub

	Private Sub NetTransferred_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NetTransferred.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)

		If KeyAscii = 13 Or KeyAscii = 9 Then
			
			If IsNumeric(NetTransferred.Text) Then
				ControllaVirgola(NetTransferred.Text)
				NetTransferred.Text = FormatNumber(NetTransferred.Text, 2)
				Description.Focus()
			Else
				NetTransferred.Text = FormatNumber(0, 2)
			End If
			
			' For a currency id above 1001 the rate is gross over net, rounded to six places:
			' gross 1000 and net 50 give 20,000000. Otherwise the gross is zeroed and the rate is
			' set to 1.
			If Not IsNt(NetTransferred.Text) And C_Valuta_2 > 1001 Then
				xRate = Math.Round(Grossbirr.Text / NetTransferred.Text, 6)
				ExchangeRate.Text = FormatNumber(xRate, 6, )
			Else
				Grossbirr.Text = "0,00"
				ExchangeRate.Text = FormatNumber(1, 6, )
			End If
		End If
		
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub

	Private Sub Visualizza_G()
		Cursor = System.Windows.Forms.Cursors.AppStarting
		
		
		DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_ProgettoRendiconto)
		' Calling the Leave handler directly runs the same steps as when focus leaves the project
		' combo, so anything that depends on the project follows the preset one.
		DcProgetto_Leave(DcProgetto, New System.EventArgs())
		
		
		
		Carica_Conti()
		If Not IsNt(C_SedeCompetenza) Then
			If IsNt(C_SedeAmm) And Not IsNt(C_SedeCompetenza) Then
				C_SedeAmm = C_SedeCompetenza
				ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
			End If
			
			ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeCompetenza)
		End If
		
		
		Combo7.Text = CaricaValore("conti", "nomeconto", "idconto", F_AvereIntroitiDonor)
		
		' DataCombo3 is loaded twice, first with the currencies for C_SedeCompetenza and then with
		' those for seat 1; C_Valuta_2 is then selected by its description.
		CaricaCB(DataCombo3, StringaCaricaValute(C_SedeCompetenza), "descrizione", "id")
		
		CaricaCB(DataCombo3, StringaCaricaValute(1), "descrizione", "id")
		
		On Error Resume Next
		DataCombo3.Text = CaricaValore("valute", "descrizione", "id", C_Valuta_2)
		Cursor = System.Windows.Forms.Cursors.Default
	End Sub

	Private Sub Salvataggio()
		
		' When C_Valuta_2 is 1001 nothing is saved.
		If C_Valuta_2 = 1001 Then
			Exit Sub
		End If
		Dim RR As ADODB.Recordset
		RR = New ADODB.Recordset
		' An empty Id_Transferhq adds a new row; otherwise the row with that id is opened for
		' editing under a pessimistic lock.
		If IsNt(Id_Transferhq) Then
			TblInput = "Select * from Transfershq "
			rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			rrcd1.AddNew()
		Else
			TblInput = "Select * from Transfershq where id=" & Id_Transferhq
			rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			rrcd1.MoveFirst()
		End If
		
		Try
		With rrcd1
			.Fields("Iddate").Value = Iddate.Text
			' Gross and net transferred both take NetTransferred, while Received takes Grossbirr.
			' Charges, other-currency fields and groups are written as zero, and origin and
			' destination are both set to the admin seat.
			.Fields("grossTransferred").Value = NetTransferred.Text
			.Fields("Transfercharges").Value = 0
			.Fields("NetTransferred").Value = NetTransferred.Text
			.Fields("grossbirr").Value = Grossbirr.Text
			.Fields("bankcharges").Value = 0
			.Fields("Received").Value = Grossbirr.Text
			.Fields("ExchangeRate").Value = Math.Round(CDbl(ExchangeRate.Text), 6)
			If Not IsNt(Numerotransazione.Text) Then
				.Fields("numerotransazione").Value = Numerotransazione.Text
			End If
			.Fields("idprogetto").Value = C_ProgettoRendiconto
			.Fields("IDContoBanca").Value = F_ContoInvii
			.Fields("IDContoSpese").Value = 0
			.Fields("Valuta").Value = 0
			.Fields("ExchangeRateAltraValuta").Value = 1
			.Fields("AmountInCurrency").Value = 0
			.Fields("TransferChargesAV").Value = 0
			.Fields("ValutaCaricata").Value = C_Valuta_2
			.Fields("idsede").Value = C_SedeCompetenza
			.Fields("IdSede1").Value = Id_SedeGlobale
			.Fields("IdSedeAmm").Value = C_SedeAmm
			
			.Fields("idgruppo1").Value = 0
			.Fields("idgruppo2").Value = 0
			.Fields("idgruppo3").Value = 0
			.Fields("idorigine").Value = C_SedeAmm
			.Fields("IdDestinazione").Value = C_SedeAmm
		End With
		
		
		' After the first Update, id is computed from IdSede1 and IdAutonumber and saved by the
		' second Update. For example, IdSede1 3 and IdAutonumber 42 give id 30000042.
		rrcd1.Update()
		
		rrcd1.Fields("id").Value = rrcd1.Fields("IdSede1").Value * 10000000 + rrcd1.Fields("IdAutonumber").Value
		
		rrcd1.Update()
		Catch
			' On any failure a pending edit is cancelled, Close_rrcd is called and the error is
			' rethrown to the caller.
			If rrcd1.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcd1.CancelUpdate()
			Close_rrcd()
			Throw
		End Try
		Close_rrcd()
		
	End Sub

	Private Sub Carica_Conti()

		' Accounts whose ContoReport ends in ".0" or ".00" are excluded from the list.
		Stringa = " and not (ContoReport like '%.0')  and not (ContoReport like '%.00')"

		' StringaFinCash, read after IdgruppoLeggiCash is called, forms the main condition.
		' F_ContoInvii is added with OR, so that account is listed even when the condition leaves
		' it out.
		IdgruppoLeggiCash(Cassa, Banca, 0, 0, 0, 0, 0)
		TblInput = "select "
		TblInput = TblInput & " conti.IdConto, "
		TblInput = TblInput & " NomeConto + ' ' +  contoreport as nomeconto"
		TblInput = TblInput & " from conti "
		TblInput = TblInput & " WHERE ("
		TblInput = TblInput & StringaFinCash
		If Not IsNt(F_ContoInvii) Then
			TblInput = TblInput & " or conti.idconto = " & F_ContoInvii
		End If
		TblInput = TblInput & ")  " & Stringa
		TblInput = TblInput & " ORDER BY  NomeConto + ' ' +  contoreport "
		
		' Each entry shows the account name and report code; C_contobanca, when set, is
		' preselected by that same combined text.
		CaricaCB(DCBanca1, TblInput, "NomeConto", "idconto")
		On Error Resume Next
		If Not IsNt(C_contobanca) Then
			DCBanca1.Text = CaricaValore("conti", "NomeConto + ' ' +  contoreport", "idconto", C_contobanca)
		End If
	End Sub


End Class
