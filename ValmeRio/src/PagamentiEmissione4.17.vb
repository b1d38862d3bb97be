' Handles the date-entry and file-emission steps of a payment batch identified by Id_Distinta. It
' works through the connection cn, the recordset rrcdPag and the string sql that it shares with
' the rest of the class. The value-date key handler writes presentation and value dates onto the
' batch's unsubmitted rows in FornitoriEmettiPagamenti and PagamentiDistintaDefinitiva, then
' re-enables the emission buttons. Emissione and EmissioneTemp select the same filtered rows and
' write a CBIPaymentRequest XML file through ApriTesto, XMLSepaTesta, RigaInvioFdiSepa,
' AggiungiTesto and ChiudiTesto. Only Emissione registers each row, stamps it as submitted and
' closes the batch afterwards, while P_Sepa chooses which payment type a run covers.
Imports VB = Microsoft.VisualBasic
Partial Friend Class PagamentiEmissione4
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Enter or Tab commits the date typed in TextBox3, while other keys pass through unchanged;
	''' nothing happens until a batch is selected.
	''' </summary>
	Private Sub TextBox3_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		If IsNothing.IsNt(Id_Distinta) Then Exit Sub
		
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			Val_Data = TextBox3.Text
			' Val_Data is written back to the box after Formatta_data, and Valida decides whether
			' it is accepted; an invalid entry is fully selected and kept focused so it can be
			' retyped.
			Formatta_data(Val_Data, Valida)
			If Valida = False Then
				TextBox3.SelectionStart = 0
				TextBox3.SelectionLength = Len(TextBox3.Text)
				TextBox3.Focus()
			Else
				TextBox3.Text = Val_Data
				' From here a failing CDate or SQL statement shows the error text and ends the
				' handler, and any update already run stays in place.
				On Error GoTo Err_P
				
				
				' The presentation date in TextBox1 is written first so that the value-date update
				' below compares against the new DataPresentazione. A year more than one past the
				' current one is refused: if today falls in year N, N+1 is accepted, but N+2
				' clears the box and stops before any update.
				If Not IsNothing.IsNt(TextBox1.Text) Then
					If Year(CDate(TextBox1.Text)) > Year(Today) + 1 Then
						MsgBox(S_WrongDate)
						TextBox1.Text = ""
						Exit Sub
					Else
						sql = "Update FornitoriEmettiPagamenti SET DataPresentazione=" & StringaData(TextBox1.Text)
						sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
						' Only rows not yet submitted are changed in either table, so rows already
						' sent keep the dates they were emitted with.
						sql = sql & vbCrLf & " AND Presentata =0"
						
						cn.Execute(sql)
						
						sql = "Update PagamentiDistintaDefinitiva  SET DataPresentazione=" & StringaData(TextBox1.Text)
						sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
						sql = sql & vbCrLf & " AND Presentata =0"
						
						cn.Execute(sql)
					End If
				End If
				
				If Not IsNothing.IsNt(TextBox3.Text) Then
					If Year(CDate(TextBox3.Text)) > Year(Today) + 1 Then
						MsgBox(S_WrongDate)
						' By this point the presentation date has already been saved, so only the
						' value date is dropped.
						TextBox3.Text = ""
						Exit Sub
					Else
						sql = "Update FornitoriEmettiPagamenti SET DataValuta=" & StringaData(TextBox3.Text)
						sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
						sql = sql & vbCrLf & " AND Presentata =0"
						' The value date replaces only a DataValuta earlier than the row's
						' presentation date. For example, a row presented on day 10 with value day
						' 8 takes the new value, while one with value day 12 keeps it.
						sql = sql & vbCrLf & " AND DataValuta <DataPresentazione"
						
						cn.Execute(sql)
						
						sql = "Update PagamentiDistintaDefinitiva  SET DataValuta=" & StringaData(TextBox3.Text)
						sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
						sql = sql & vbCrLf & " AND Presentata =0"
						sql = sql & vbCrLf & " AND DataValuta <DataPresentazione"
						
						cn.Execute(sql)
					End If
				End If
				' Totals are recalculated and both emission buttons are enabled only after both
				' dates have been accepted.
				CalcolaTotali()
				Command2.Enabled = True
				Button1.Enabled = True
				TextBox3.Focus()
			End If
		End If
		Exit Sub
		
Err_P: 
		MsgBox(Err.Description)
	End Sub
	
	
	
	''' <summary>
	''' Builds the payment file named by C_str for the batch's unsubmitted rows of the current
	''' payment type, registers each row and marks it submitted, then closes the batch rows of both
	''' tables. It returns silently when no emission amount or bank account is set.
	''' </summary>
	Private Sub Emissione(ByVal C_str As String)
		Dim ImpPag As Decimal
		Dim TotPag As Decimal
		
		If IsNothing.IsNt(ImportoEmissione.Text) Then Exit Sub
		If IsNothing.IsNt(C_ContoBanca) Then Exit Sub
		
		On Error GoTo Err_P
		
		Dim IdentificativoCbi As String
		
		
		TotaleDistinta.Text = 0
		QuantePagamento = 0
		
		'*****UBI SE VIENE ELIMINATO UN PAGAMENTO SULLO STESSO FORNITORE NO PAGA!!! (ES."X")
		
		NumeroPagamentoDistinta = 0
		' DataComodo is the day after TextBox2's date. DateSerial rolls a day past month end into
		' the next month, so day 31 of month 1 gives day 1 of month 2.
		DataComodo = DateSerial(Year(CDate(TextBox2.Text)), Month(CDate(TextBox2.Text)), Day(CDate(TextBox2.Text)) + 1)
		
		TotPag = 0
		
		' The header total is summed with exactly the filters of the row query below, and P_Sepa
		' selects either the euro SEPA rows or the non-SEPA rows of the batch.
		sql = "Select   Sum(ImportoPagamento) FROM PagamentiDistintaDefinitiva  "
		sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
		sql = sql & vbCrLf & " AND   Emetti =1 "
		sql = sql & vbCrLf & " AND   Presentata =0 "
		If P_Sepa = True Then
			sql = sql & vbCrLf & " AND Sepa = 1 "
			sql = sql & vbCrLf & " AND PagInEuro = 1 "
		Else
			sql = sql & vbCrLf & " AND Sepa = 0 "
		End If
		sql = sql & vbCrLf & " AND   (ImportoPagamento-ImportoRitenuta) > 0 "
		
		
		rrcdPag.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		If rrcdPag.EOF Then
			rrcdPag.Close()
			Exit Sub
		End If
		
		
		
		
		ImpPag = rrcdPag.Fields(0).Value
		
		rrcdPag.Close()
		
		'identificativoCBI
		IdentificativoCbi = F_IdentificativoCBI
		' An empty CBI identifier falls back to SIA followed by CodiceSia, and an empty issuing
		' entity falls back to SIA.
		If IsNothing.IsNt(IdentificativoCbi) = True Then IdentificativoCbi = "SIA" & CodiceSia
		IdentificativoCbi = Trim(IdentificativoCbi)
		Dim EnteCbi As String
		EnteCbi = F_EnteCBI
		If IsNothing.IsNt(EnteCbi) = True Then EnteCbi = "SIA"
		Firma = F_Firma
		sql = " SELECT "
		sql = sql & vbCrLf & " *"
		sql = sql & vbCrLf & " From PagamentiDistintaDefinitiva As PED "
		sql = sql & vbCrLf & "   WHERE PED.NumeroDistinta =" & Id_Distinta
		sql = sql & vbCrLf & " AND   Emetti =1 "
		sql = sql & vbCrLf & " AND   Presentata =0 "
		If P_Sepa = True Then
			sql = sql & vbCrLf & " AND Sepa = 1 "
			sql = sql & vbCrLf & " AND PagInEuro = 1 "
		Else
			sql = sql & vbCrLf & " AND Sepa = 0 "
		End If
		sql = sql & vbCrLf & " AND   (ImportoPagamento-ImportoRitenuta) > 0 "
		' The ordering groups rows by supplier, project and site, which fixes the order in which
		' NumeroPagamentoDistinta numbers the payments in the file.
		sql = sql & vbCrLf & " ORDER BY"
		sql = sql & vbCrLf & "  PED.NumeroDistinta"
		sql = sql & vbCrLf & " , PED.IdFornitore"
		sql = sql & vbCrLf & " , PED.IdProgettoRendiconto"
		sql = sql & vbCrLf & " , PED.IdSedeCompetenza"
		
		rrcdPag.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		If rrcdPag.EOF Then
			' Transazione non trovata
			rrcdPag.Close()
			Exit Sub
		End If
		
		' Moving to the last row and back fetches the whole keyset, so RecordCount holds the row
		' count passed to the header.
		rrcdPag.MoveLast()
		rrcdPag.MoveFirst()
		
		Dim A_Contatore As Integer
		A_Contatore = rrcdPag.RecordCount
		
		TotPag = 0
		
		'Transazione generale
		ApriTesto(C_str)
		' The header total comes from the first query, which applies the same filters as the
		' rows written below.
		XMLSepaTesta(A_Contatore, ImpPag, StringaDistinta, IdentificativoCbi, EnteCbi)
		Dim Pagamento As Decimal
		On Error GoTo Err_P
		Do While rrcdPag.EOF = False
			' A row whose ImportoPagamento is zero or negative is not numbered or totalled, but it
			' is still registered, stamped with the previous payment number and written.
			If rrcdPag.Fields("ImportoPagamento").Value < 0 Or rrcdPag.Fields("ImportoPagamento").Value = 0 Then
			Else
				NumeroPagamentoDistinta = NumeroPagamentoDistinta + 1
				
				Pagamento = rrcdPag.Fields("ImportoPagamento").Value
				TotPag = TotPag + Pagamento
				If IsNothing.IsNt(rrcdPag.Fields("MaxNumFatt").Value) Then
				Else
					' The invoice reference is the trimmed MaxNumFatt padded with spaces to 24
					' characters, followed by the invoice date as DDMMYY. For example, number 123
					' dated day 7 of month 3 of a year ending in 24 gives 123, then 21 spaces,
					' then 070324.
					ApriDbSede.Stringa = Trim(rrcdPag.Fields("MaxNumFatt").Value)
					Dim xxK As Integer
					xxK = Len(ApriDbSede.Stringa)
					ApriDbSede.Stringa = ApriDbSede.Stringa & Space(24 - xxK)
					NumeroFattura = ApriDbSede.Stringa
					NumeroFattura = FillR(NumeroFattura, 24)
					NumeroFattura = NumeroFattura & FormatIntZero(Day(rrcdPag.Fields("MaxDataFatt").Value), 2, "0") & FormatIntZero(Month(rrcdPag.Fields("MaxDataFatt").Value), 2, "0") & VB.Right(FormatIntZero(Year(rrcdPag.Fields("MaxDataFatt").Value), 4, "0"), 2)
				End If
				
				TotaleDistinta.Text = TotPag
			End If
			' LggRegistra runs before the row is stamped, and the NrLggPag it leaves is stored as
			' the row's NumeroTransazione. Update commits the number, site and submitted flag
			' before the row's XML is written.
			LggRegistra()
			rrcdPag.Fields("NumeroPagamento").Value = NumeroPagamentoDistinta
			rrcdPag.Fields("IdSede").Value = Id_SedeGlobale
			rrcdPag.Fields("NumeroTransazione").Value = NrLggPag
			rrcdPag.Fields("Presentata").Value = 1
			rrcdPag.Update()
			
			RigaInvioFdiSepa(NumeroPagamentoDistinta)
			
			
			' The bar advances by P per row and wraps back to P when it would pass its maximum;
			' with maximum 100 and P 30 it shows 30, 60, 90, then 30.
			PP = PP + P
			If PP > ProgressBar1.Maximum Then
				PP = P
			End If
			ProgressBar1.Value = CInt(PP)
			
			rrcdPag.MoveNext()
		Loop 
		rrcdPag.Close()
		
		PP = 0
		P = 0
		' Closing tags for the payment block and the request are appended after the last row, and
		' then ChiudiTesto finishes the file.
		ApriDbSede.Stringa = Space(5) & "</PmtInf>"
		AggiungiTesto(ApriDbSede.Stringa)
		ApriDbSede.Stringa = "</CBIPaymentRequest>"
		AggiungiTesto(ApriDbSede.Stringa)
		
		ChiudiTesto(C_str)
		
		
		' NrInizio and NrNrFine report the range of registration numbers used by this emission.
		MsgBox("Num. Reg. da " & NrInizio & " a " & NrNrFine)
		
		' This update uses the same filters as the rows written, so rows of the other payment type
		' in the same batch are not marked submitted.
		sql = "UPDATE PagamentiDistintaDefinitiva SET Presentata = 1"
		sql = sql & vbCrLf & " WHERE        "
		sql = sql & vbCrLf & " NumeroDistinta =  " & Id_Distinta
		sql = sql & vbCrLf & " AND   Emetti =1 "
		If P_Sepa = True Then
			sql = sql & vbCrLf & " AND Sepa = 1 "
			sql = sql & vbCrLf & " AND PagInEuro = 1 "
		Else
			sql = sql & vbCrLf & " AND Sepa = 0 "
		End If
		sql = sql & vbCrLf & " AND   (ImportoPagamento-ImportoRitenuta) > 0 "
		cn.Execute(sql)
		
		' Supplier rows of the batch are closed only when no emitted row of the batch is still
		' unsubmitted. After a SEPA run that leaves non-SEPA rows, they stay open until the second
		' run submits the rest.
		sql = "UPDATE FornitoriEmettiPagamenti SET Presentata = 1"
		sql = sql & vbCrLf & " WHERE        "
		sql = sql & vbCrLf & " NumeroDistinta =  " & Id_Distinta
		sql = sql & vbCrLf & " AND Emetti=1        "
		sql = sql & vbCrLf & " AND NOT EXISTS (SELECT * FROM PagamentiDistintaDefinitiva WHERE NumeroDistinta = " & Id_Distinta & " AND Emetti = 1 AND Presentata = 0) "
		cn.Execute(sql)
		Exit Sub
		
Err_P: 
		MsgBox(Err.Description)
		SalvaInTxtComando(sql)
		' After logging the statement, the open rows are released and the emission stops, so
		' the file is not closed and the rows left are not marked submitted.
		If rrcdPag.State <> ADODB.ObjectStateEnum.adStateClosed Then
			If rrcdPag.EditMode <> ADODB.EditModeEnum.adEditNone Then rrcdPag.CancelUpdate()
			rrcdPag.Close()
		End If
		Exit Sub
	End Sub
	''' <summary>
	''' Writes the same payment file as Emissione from the same rows, but registers nothing, leaves
	''' every row unsubmitted and runs no closing updates, so it can be repeated for the batch.
	''' </summary>
	Private Sub EmissioneTemp(ByVal C_str As String)
		Dim ImpPag As Decimal
		Dim TotPag As Decimal
		
		If IsNothing.IsNt(ImportoEmissione.Text) Then Exit Sub
		If IsNothing.IsNt(C_ContoBanca) Then Exit Sub
		
		On Error GoTo Err_P
		
		Dim IdentificativoCbi As String
		
		' Manuale is set to 0 wherever it is null across the whole table, not only in this batch,
		' before anything else runs.
		sql = "UPDATE   PagamentiDistintaDefinitiva set Manuale =0 WHERE Manuale IS NULL "
		cn.Execute(sql)
		
		
		TotaleDistinta.Text = 0
		QuantePagamento = 0
		
		'*****UBI SE VIENE ELIMINATO UN PAGAMENTO SULLO STESSO FORNITORE NO PAGA!!! (ES."X")
		
		NumeroPagamentoDistinta = 0
		DataComodo = DateSerial(Year(CDate(TextBox2.Text)), Month(CDate(TextBox2.Text)), Day(CDate(TextBox2.Text)) + 1)
		
		TotPag = 0
		
		sql = "Select   Sum(ImportoPagamento) FROM PagamentiDistintaDefinitiva  "
		sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
		sql = sql & vbCrLf & " AND   Emetti =1 "
		sql = sql & vbCrLf & " AND   Presentata =0 "
		If P_Sepa = True Then
			sql = sql & vbCrLf & " AND Sepa = 1 "
			sql = sql & vbCrLf & " AND PagInEuro = 1 "
			
		Else
			sql = sql & vbCrLf & " AND Sepa = 0 "
		End If
		sql = sql & vbCrLf & " AND   (ImportoPagamento-ImportoRitenuta) > 0 "
		
		
		rrcdPag.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		If rrcdPag.EOF Then
			rrcdPag.Close()
			Exit Sub
		End If
		
		
		
		
		ImpPag = rrcdPag.Fields(0).Value
		
		rrcdPag.Close()
		
		'identificativoCBI
		IdentificativoCbi = F_IdentificativoCBI
		If IsNothing.IsNt(IdentificativoCbi) = True Then IdentificativoCbi = "SIA" & CodiceSia
		IdentificativoCbi = Trim(IdentificativoCbi)
		Dim EnteCbi As String
		EnteCbi = F_EnteCBI
		If IsNothing.IsNt(EnteCbi) = True Then EnteCbi = "SIA"
		Firma = F_Firma
		sql = " SELECT "
		sql = sql & vbCrLf & " *"
		sql = sql & vbCrLf & " From PagamentiDistintaDefinitiva As PED "
		sql = sql & vbCrLf & "   WHERE PED.NumeroDistinta =" & Id_Distinta
		sql = sql & vbCrLf & " AND   Emetti =1 "
		sql = sql & vbCrLf & " AND   Presentata =0 "
		If P_Sepa = True Then
			sql = sql & vbCrLf & " AND Sepa = 1 "
			sql = sql & vbCrLf & " AND PagInEuro = 1 "
			
		Else
			sql = sql & vbCrLf & " AND Sepa = 0 "
		End If
		sql = sql & vbCrLf & " AND   (ImportoPagamento-ImportoRitenuta) > 0 "
		sql = sql & vbCrLf & " ORDER BY"
		sql = sql & vbCrLf & "  PED.NumeroDistinta"
		sql = sql & vbCrLf & " , PED.IdFornitore"
		sql = sql & vbCrLf & " , PED.IdProgettoRendiconto"
		sql = sql & vbCrLf & " , PED.IdSedeCompetenza"
		
		rrcdPag.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		If rrcdPag.EOF Then
			' Transazione non trovata
			rrcdPag.Close()
			Exit Sub
		End If
		
		rrcdPag.MoveLast()
		rrcdPag.MoveFirst()
		
		Dim A_Contatore As Integer
		A_Contatore = rrcdPag.RecordCount
		
		TotPag = 0
		
		'Transazione generale
		ApriTesto(C_str)
		XMLSepaTesta(A_Contatore, ImpPag, StringaDistinta, IdentificativoCbi, EnteCbi)
		Dim Pagamento As Decimal
		On Error GoTo Err_P
		Do While rrcdPag.EOF = False
			If rrcdPag.Fields("ImportoPagamento").Value < 0 Or rrcdPag.Fields("ImportoPagamento").Value = 0 Then
			Else
				NumeroPagamentoDistinta = NumeroPagamentoDistinta + 1
				
				Pagamento = rrcdPag.Fields("ImportoPagamento").Value
				TotPag = TotPag + Pagamento
				If IsNothing.IsNt(rrcdPag.Fields("MaxNumFatt").Value) Then
				Else
					ApriDbSede.Stringa = Trim(rrcdPag.Fields("MaxNumFatt").Value)
					Dim xxK As Integer
					xxK = Len(ApriDbSede.Stringa)
					ApriDbSede.Stringa = ApriDbSede.Stringa & Space(24 - xxK)
					NumeroFattura = ApriDbSede.Stringa
					NumeroFattura = FillR(NumeroFattura, 24)
					NumeroFattura = NumeroFattura & FormatIntZero(Day(rrcdPag.Fields("MaxDataFatt").Value), 2, "0") & FormatIntZero(Month(rrcdPag.Fields("MaxDataFatt").Value), 2, "0") & VB.Right(FormatIntZero(Year(rrcdPag.Fields("MaxDataFatt").Value), 4, "0"), 2)
				End If
				
				TotaleDistinta.Text = TotPag
			End If
			
			
			' Rows are written without LggRegistra or any field update, so zero-amount rows reuse
			' the previous payment number here as well.
			RigaInvioFdiSepa(NumeroPagamentoDistinta)
			
			
			PP = PP + P
			If PP > ProgressBar1.Maximum Then
				PP = P
			End If
			ProgressBar1.Value = CInt(PP)
			
			rrcdPag.MoveNext()
		Loop 
		rrcdPag.Close()
		
		PP = 0
		P = 0
		ApriDbSede.Stringa = Space(5) & "</PmtInf>"
		AggiungiTesto(ApriDbSede.Stringa)
		ApriDbSede.Stringa = "</CBIPaymentRequest>"
		AggiungiTesto(ApriDbSede.Stringa)
		
		ChiudiTesto(C_str)
		
		
		Exit Sub
		
Err_P: 
		MsgBox(Err.Description)
		SalvaInTxtComando(sql)
		' Resume Next continues from the statement after the one that failed. After the message
		' and the logged SQL, the file is still built with that step left out.
		Resume Next
	End Sub
End Class
