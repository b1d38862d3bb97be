' Loads one Transfershq record into a form for viewing and writes the form back to that table,
' either as a new row or over the existing row. Visualizza reads the row picked by Id_Transferhq,
' fills the amount boxes and the account, site, project, contact and currency combos, then fixes
' the signs of the amounts. SalvaTrasfRicevuti reverses the same field-to-box mapping, reusing the
' module-level C_ values that Visualizza set. InvertiSegno is shared by both paths to flip the
' sign of the five amount boxes.
Option Strict Off
Option Explicit On
Partial Friend Class Transferhq_IE
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Does nothing when Id_Transferhq is empty, so a new record keeps a blank form.
	''' </summary>
	Private Sub Visualizza()
		If IsNothing.IsNt(VariabiliComuni.Id_Transferhq) Then
			Exit Sub
		End If
		Inserimento = False
		Carica_Conti_C()
		
		
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		Dim r_id_tras As New ADODB.Recordset
		' The recordset is only read here and is closed on both branches before the cursor is
		' reset.
		r_id_tras.Open("Select * from Transfershq where id=" & Id_Transferhq, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		If r_id_tras.EOF Then
			r_id_tras.Close()
			Me.Cursor = System.Windows.Forms.Cursors.Default
			
		Else
			If Not IsNothing.IsNt(r_id_tras.Fields("Iddate").Value) Then Iddate.Text = r_id_tras.Fields("Iddate").Value
			' The NetTransferred column goes to CambiatiInforEuro and grossTransferred goes to the
			' NetTransferred box; SalvaTrasfRicevuti keeps the same crossed mapping when it saves.
			If Not IsNothing.IsNt(r_id_tras.Fields("NetTransferred").Value) Then CambiatiInforEuro.Text = FormatNumber(r_id_tras.Fields("NetTransferred").Value, 2)
			If Not IsNothing.IsNt(r_id_tras.Fields("grossTransferred").Value) Then NetTransferred.Text = FormatNumber(r_id_tras.Fields("grossTransferred").Value, 2)
			If Not IsNothing.IsNt(r_id_tras.Fields("grossbirr").Value) Then grossbirr.Text = FormatNumber(r_id_tras.Fields("grossbirr").Value, 2)
			If Not IsNothing.IsNt(r_id_tras.Fields("bankcharges").Value) Then Bankcharges.Text = FormatNumber(r_id_tras.Fields("bankcharges").Value, 2)
			If Not IsNothing.IsNt(r_id_tras.Fields("Received").Value) Then received.Text = FormatNumber(r_id_tras.Fields("Received").Value, 2)
			If Not IsNothing.IsNt(r_id_tras.Fields("ExchangeRate").Value) Then ExchangeRate.Text = FormatNumber(r_id_tras.Fields("ExchangeRate").Value, 6)
			
			If Not IsNothing.IsNt(r_id_tras.Fields("numerotransazione").Value) Then
				Numerotransazione.Text = r_id_tras.Fields("numerotransazione").Value
			Else
				Numerotransazione.Text = 0
			End If
			
			If Not IsNothing.IsNt(r_id_tras.Fields("IdSede1").Value) Then Sede_Passaggio = r_id_tras.Fields("IdSede1").Value
			If Not IsNothing.IsNt(r_id_tras.Fields("IdSedeAmm").Value) Then C_SedeAmm = r_id_tras.Fields("IdSedeAmm").Value
			' Origin and destination are always reset to 0, and SalvaTrasfRicevuti writes these
			' zeros into idorigine and IdDestinazione.
			C_SedeOrigine = 0
			C_SedeDestino = 0
			If Not IsNothing.IsNt(r_id_tras.Fields("NumeroTransazioneDC").Value) Then NumeroTransazioneDC = r_id_tras.Fields("NumeroTransazioneDC").Value
			
			' When an exchange difference is stored, the two amount boxes are overwritten with the
			' raw column values, without the two-decimal formatting used above.
			If Not IsNothing.IsNt(r_id_tras.Fields("DCambio").Value) Then
				DiffCambioCambiati.Text = r_id_tras.Fields("DCambio").Value
				CambiatiInforEuro.Text = r_id_tras.Fields("NetTransferred").Value
				NetTransferred.Text = r_id_tras.Fields("grossTransferred").Value
			End If
			
			
			If Not IsNothing.IsNt(r_id_tras.Fields("IDContoDC").Value) Then
				C_ContoDiffC = r_id_tras.Fields("IDContoDC").Value
				DcDCambio.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoDiffC)
			End If
			
			If Not IsNothing.IsNt(C_SedeAmm) Then ComboSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
			
			If Not IsNothing.IsNt(r_id_tras.Fields("idprogetto").Value) Then
				C_progetto_Crendiconto_C = r_id_tras.Fields("idprogetto").Value
				DcProgetto.Text = CaricaValore("progetti", "titolobreve", "id", C_progetto_Crendiconto_C)
			End If
			
			If Not IsNothing.IsNt(r_id_tras.Fields("IdProgettoAdmin").Value) Then C_Contatto = r_id_tras.Fields("IdProgettoAdmin").Value
			If Not IsNothing.IsNt(C_Contatto) Then
				DCDestin.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
				N_Badge = CaricaValore("contatti", "badge", "idcontatto", C_Contatto)
				' From here to the end of the method, any runtime error is skipped and the next
				' statement runs.
				On Error Resume Next
			End If
			If Not IsNothing.IsNt(r_id_tras.Fields("IDContoBanca").Value) Then C_ContoBanca_C = r_id_tras.Fields("IDContoBanca").Value
			
			If Not IsNothing.IsNt(r_id_tras.Fields("IDContoSpese").Value) Then C_ContoSpese_C = r_id_tras.Fields("IDContoSpese").Value

			If Not IsNothing.IsNt(r_id_tras.Fields("IDContoBanca").Value) Then
				Carica_Conti_C()
				C_ContoBanca_C = r_id_tras.Fields("IDContoBanca").Value
				If Not IsNothing.IsNt(C_ContoBanca_C) Then
					Dim DCBanca As System.Windows.Forms.ComboBox

					DCBanca = DCBanca1
					DCBanca.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoBanca_C)
					DCBanca = Nothing
				End If
			End If
			If Not IsNothing.IsNt(r_id_tras.Fields("IdProgettoAdmin").Value) Then C_Contatto = r_id_tras.Fields("IdProgettoAdmin").Value
			If Not IsNothing.IsNt(C_Contatto) Then
				DCDestin.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
				On Error Resume Next
			End If
			If Not IsNothing.IsNt(r_id_tras.Fields("IDContoSpese").Value) Then
				C_ContoSpese_C = r_id_tras.Fields("IDContoSpese").Value
				Carica_Conti_C_spese()
				Dim CmbSpese As System.Windows.Forms.ComboBox
				CmbSpese = DcSpese
				CmbSpese.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoSpese_C)
				CmbSpese = Nothing
			End If
			
			If Not IsNothing.IsNt(r_id_tras.Fields("idsede").Value) Then C_SedeC = r_id_tras.Fields("idsede").Value
			ComboSede.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeC)
			
			' ValutaCaricata, when present, overrides Valuta; saving writes the same value to both
			' columns.
			If Not IsNothing.IsNt(r_id_tras.Fields("Valuta").Value) Then
				C_Valuta_2_C = r_id_tras.Fields("Valuta").Value
			Else
				C_Valuta_2_C = 0
			End If
			If Not IsNothing.IsNt(r_id_tras.Fields("ValutaCaricata").Value) Then
				C_Valuta_2_C = r_id_tras.Fields("ValutaCaricata").Value
			End If
			' The currency list is loaded for site 1 for this one project id and for the record's
			' own site otherwise, before the stored currency is shown by name.
			If C_progetto_Crendiconto_C = 10000001 Then
				CaricaCB(DataCombo3, StringaCaricaValute(1), "descrizione", "id")
			Else
				CaricaCB(DataCombo3, StringaCaricaValute(C_SedeC), "descrizione", "id")
			End If
			On Error Resume Next

			DataCombo3.Text = CaricaValore("valute", "descrizione", "id", C_Valuta_2_C)
			If Not IsNothing.IsNt(r_id_tras.Fields("IdSede1").Value) Then Sede_Passaggio = r_id_tras.Fields("IdSede1").Value
			r_id_tras.Close()
			
			' When ControllaCambio is false, the amounts are negated only if grossbirr is
			' negative, so -150.00 becomes 150.00 and the other four boxes flip with it. When it
			' is true, they are always negated.
			If ControllaCambio() Then
				Check3.CheckState = System.Windows.Forms.CheckState.Checked
				InvertiSegno()
			Else
				Check3.CheckState = System.Windows.Forms.CheckState.Unchecked
				If CDbl(grossbirr.Text) < 0 Then InvertiSegno()
			End If
			
			Me.Cursor = System.Windows.Forms.Cursors.Default
			' The second command is enabled only when both a transaction number and a site from
			' IdSede1 are known.
			If Not IsNothing.IsNt(Numerotransazione.Text) And Not IsNothing.IsNt(Sede_Passaggio) Then Command2.Enabled = True
			
			If Not IsNothing.IsNt(C_ContoDiffC) Then DcDCambio.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoDiffC)
			If Not IsNothing.IsNt(C_ContoSpese_C) Then DcSpese.Text = CaricaValore("conti", "nomeconto + ' ' + ContoReport", "idconto", C_ContoSpese_C)
			If Not IsNothing.IsNt(C_ContoBanca_C) Then
				Dim DCBanca As System.Windows.Forms.ComboBox
				DCBanca = DCBanca1

				DCBanca.Text = CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", C_ContoBanca_C)
				DCBanca = Nothing
			End If
			' Check1 marks that the two amounts differ. For example, saving 1000 with an exchange
			' difference of 20 stores NetTransferred as 980, so on reload 980 differs from 1000
			' and the box is checked.
			If Not IsNothing.IsNt(CambiatiInforEuro.Text) And Not IsNothing.IsNt(NetTransferred.Text) Then
				If CDbl(CambiatiInforEuro.Text) <> CDbl(NetTransferred.Text) Then Check1.CheckState = System.Windows.Forms.CheckState.Checked
			End If
			' Reads the description from the first partitadoppia row that matches N_transizione
			' and the site; with no match, Description is left as it was.
			If Not IsNothing.IsNt(N_transizione) And Not IsNothing.IsNt(Sede_Passaggio) Then
				Dim rr As ADODB.Recordset
				rr = rrcd1
				rr.Open("select * from partitadoppia where numerotransazione = " & N_transizione & " and idsede = " & Sede_Passaggio, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
				If Not rr.EOF Then
					Description.Text = rr.Fields("Description").Value
				End If
				rr.Close()
				rr = Nothing
			End If

		End If
	End Sub
	''' <summary>
	''' Negates each non-empty amount box and formats it again to two decimals; empty boxes and
	''' ExchangeRate are left unchanged.
	''' </summary>
	Private Sub InvertiSegno()
		If Not IsNothing.IsNt(NetTransferred.Text) Then NetTransferred.Text = FormatNumber(CDbl(NetTransferred.Text) * -1, 2)
		If Not IsNothing.IsNt(grossbirr.Text) Then grossbirr.Text = FormatNumber(CDbl(grossbirr.Text) * -1, 2)
		If Not IsNothing.IsNt(Bankcharges.Text) Then Bankcharges.Text = FormatNumber(CDbl(Bankcharges.Text) * -1, 2)
		If Not IsNothing.IsNt(received.Text) Then received.Text = FormatNumber(CDbl(received.Text) * -1, 2)
		If Not IsNothing.IsNt(CambiatiInforEuro.Text) Then CambiatiInforEuro.Text = FormatNumber(CDbl(CambiatiInforEuro.Text) * -1, 2)
	End Sub
	Private Sub InvertiSegnoSalvataggio()
	End Sub
	
	
	Private Sub SalvaTrasfRicevuti()
		
		'riapro la tabella trasferimenti ricevuti
		On Error Resume Next
		
		' An empty Id_Transferhq means insert: the new row takes the global site as IdSede1, which
		' the id calculation below needs.
		If IsNothing.IsNt(Id_Transferhq) Then
			
			TblInput = "Select * from Transfershq "
			rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			rrcd1.AddNew()
			rrcd1.Fields("IdSede1").Value = Id_SedeGlobale
			
		Else
			TblInput = "Select * from Transfershq where id=" & Id_Transferhq
			rrcd1.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			rrcd1.MoveFirst()
		End If
		
		
		With rrcd1
			
			.Fields("Iddate").Value = Iddate.Text
			' grossTransferred is always taken from the NetTransferred box as it is shown; only
			' the NetTransferred column is reduced by the exchange difference.
			.Fields("grossTransferred").Value = CDbl(NetTransferred.Text) + 0
			.Fields("Transfercharges").Value = 0
			If IsNothing.IsNt(DiffCambioCambiati.Text) Then
				.Fields("NetTransferred").Value = CDbl(NetTransferred.Text) + 0
			Else
				.Fields("NetTransferred").Value = CDbl(NetTransferred.Text) + 0 - (CDbl(DiffCambioCambiati.Text) + 0)
			End If
			.Fields("grossbirr").Value = grossbirr.Text
			.Fields("bankcharges").Value = Bankcharges.Text
			.Fields("Received").Value = received.Text
			' Rounded to six decimals, the same precision Visualizza uses to display the rate.
			.Fields("ExchangeRate").Value = Math.Round(CDbl(ExchangeRate.Text), 6)
			
			If Not IsNothing.IsNt(Numerotransazione.Text) Then .Fields("numerotransazione").Value = Numerotransazione.Text
			.Fields("idprogetto").Value = C_progetto_Crendiconto_C
			.Fields("IDContoBanca").Value = C_ContoBanca_C
			.Fields("IDContoSpese").Value = C_ContoSpese_C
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
			.Fields("idorigine").Value = C_SedeOrigine
			.Fields("IdDestinazione").Value = C_SedeDestino
			.Fields("IdProgettoAdmin").Value = C_Contatto
			' The three exchange-difference columns are zeroed first so that a row saved without a
			' difference loses any earlier values, then filled below when one is entered.
			.Fields("IDContoDC").Value = 0
			.Fields("DCambio").Value = 0
			.Fields("NumeroTransazioneDC").Value = 0

			If Not IsNothing.IsNt(DiffCambioCambiati.Text) Then
				.Fields("IDContoDC").Value = C_ContoDiffC
				.Fields("DCambio").Value = DiffCambioCambiati.Text
				.Fields("NumeroTransazioneDC").Value = NumeroTransazioneDC
			End If
		End With
		' The first Update stores the row so that IdAutonumber has a value. The id is then built
		' from it and saved with a second Update: for IdSede1 3 and IdAutonumber 42, the id is
		' 30000042.
		rrcd1.Update()
		rrcd1.Fields("id").Value = (rrcd1.Fields("IdSede1").Value * 10000000) + rrcd1.Fields("IdAutonumber").Value
		rrcd1.Update()
		Close_rrcd()
	End Sub
End Class
