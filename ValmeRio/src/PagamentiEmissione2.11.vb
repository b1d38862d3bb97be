' Emits one batch of supplier payments as a CBI SEPA XML payment request and then records the
' batch as presented and paid across several tables. Emissione totals the eligible rows of
' PagamentiDistintaDefinitiva and writes the file header. It then walks the same rows in supplier
' order, posting each one, stamping it and writing its creditor block. After the file is closed, a
' chain of UPDATE and INSERT statements carries the presented state into FornitoriEmettiPagamenti,
' FornitoriRatePagamenti and FornitoriPagamenti. Work passes through shared fields such as sql,
' rrcdPag, Stringa, NumeroFattura, PP and P, so the order of steps matters.
Imports ADODB

Partial Friend Class PagamentiEmissione2
	Inherits System.Windows.Forms.Form


	''' <summary>
	''' C_str is passed to ApriTesto and ChiudiTesto to name the output. The method returns without
	''' doing anything when ImportoEmissione or C_ContoBanca fails the IsNt test.
	''' </summary>
	Private Sub Emissione(ByVal C_str As String)


		'emissioni con data del 15-1-2014
		Dim NumeroPagamenti As Integer
		Dim ImportoBonificoDistinta As Decimal
		Dim IdentificativoCBI As String
		Dim EnteCredCBI As String
		Dim Registrati As Boolean

		If IsNt(ImportoEmissione.Text) Then Exit Sub

		If IsNt(C_ContoBanca) Then
			Exit Sub
		End If

		On Error GoTo ContabilizzaErr
		' Resets the on-screen total and the counters, so payment numbering restarts at 1 on every
		' emission.
		TotaleDistinta.Text = 0
		QuantePagamento = 0
		NumeroPagamentoDistinta = 0
		' DateSerial normalises a day past the month's end, so the last day of a month in TextBox2
		' rolls into the first day of the next month.
		DataComodo = DateSerial(Year(TextBox2.Text), Month(TextBox2.Text), Day(TextBox2.Text) + 1)
		'24/09/2012
		Dim m As Decimal
		m = 0

		'05/01/2012
		sql = "UPDATE   PagamentiDistintaDefinitiva set  IdContoD = IdContoF "
		sql = sql & vbCrLf & " Where   numerodistinta = " & Id_Distinta
		sql = sql & vbCrLf & " AND   Manuale =0 and not IdContoF IS NULL AND NOT IdContoF=0 "
		cn.Execute(sql)

		' Net total, payment minus withholding, for the header. Its filters must stay identical to
		' those of the row query below and the Presentata update after the loop; otherwise the
		' header total will not match the transactions written.
		sql = "Select   Sum(ImportoPagamento-ImportoRitenuta) FROM PagamentiDistintaDefinitiva  "
		sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
		sql = sql & vbCrLf & " AND   Emetti =1 "
		sql = sql & vbCrLf & " AND   Presentata =0 "
		'10-12-2016
		If P_Sepa = True Then
			sql = sql & vbCrLf & " AND Sepa = 1 "
			sql = sql & vbCrLf & " AND PagInEuro = 1 "
		Else
			sql = sql & vbCrLf & " AND Sepa = 0 "
		End If
		sql = sql & vbCrLf & " AND   (ImportoPagamento-ImportoRitenuta) > 0 "

		rrcdPag.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		If rrcdPag.EOF Then
			rrcdPag.Close()
			Exit Sub
		End If
		ImportoBonificoDistinta = rrcdPag.Fields(0).Value
		rrcdPag.Close()
		'26/09/2019
		IdentificativoCBI = F_IdentificativoCBI()
		If IsNt(IdentificativoCBI) Then
			IdentificativoCBI = "SIA" & CodiceSia
		End If
		IdentificativoCBI = Trim(IdentificativoCBI)
		EnteCredCBI = F_EnteCBI()
		If IsNt(EnteCredCBI) Then
			EnteCredCBI = "SIA"
		End If
		Firma = F_Firma()

		' Same filters as the total above. The ordering keeps each supplier's rows together, by
		' project and then by seat, so payment numbers run in that order.
		sql = " SELECT "
		sql = sql & vbCrLf & " *"
		sql = sql & vbCrLf & " From PagamentiDistintaDefinitiva As PED "
		sql = sql & vbCrLf & "   WHERE PED.NumeroDistinta =" & Id_Distinta
		sql = sql & vbCrLf & " AND   Emetti =1 "
		sql = sql & vbCrLf & " AND   Presentata =0 "
		'10-12-2016
		If P_Sepa = True Then
			sql = sql & vbCrLf & " AND Sepa = 1 "
			sql = sql & vbCrLf & " AND PagInEuro = 1 "
		Else
			sql = sql & vbCrLf & " AND Sepa = 0 "
		End If
		'26/09/2019
		sql = sql & vbCrLf & " AND   (ImportoPagamento-ImportoRitenuta) > 0 "
		'30/09/2014
		sql = sql & vbCrLf & " ORDER BY"
		sql = sql & vbCrLf & "  PED.NumeroDistinta"
		sql = sql & vbCrLf & " , PED.IdFornitore"
		sql = sql & vbCrLf & " , PED.IdProgettoRendiconto"
		sql = sql & vbCrLf & " , PED.IdSedeCompetenza"
		rrcdPag.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		If rrcdPag.EOF Then
			rrcdPag.Close()
			Exit Sub
		End If
		' With a keyset cursor, moving to the end and back ensures RecordCount holds the real row
		' count, which becomes the transaction count in the header.
		rrcdPag.MoveLast()
		rrcdPag.MoveFirst()
		NumeroPagamenti = rrcdPag.RecordCount
		m = 0

		' The header must be written before the loop appends any creditor block, so these two
		' calls come first.
		ApriTesto(C_str)
		XMLSepaTesta(NumeroPagamenti, ImportoBonificoDistinta, StringaDistinta, IdentificativoCBI, EnteCredCBI)

		On Error GoTo ContabilizzaErr

		Dim ImportoPagamento As Decimal
		Dim IdFornitore As Double

		Registrati = True
		Do While Not rrcdPag.EOF


			' Rows with a non-positive ImportoPagamento skip numbering and the invoice text. They
			' still go through posting and stamping below, and get the previous payment number.
			If (rrcdPag.Fields("ImportoPagamento").Value < 0) Or (rrcdPag.Fields("ImportoPagamento").Value = 0) Then

			Else

				NumeroPagamentoDistinta = NumeroPagamentoDistinta + 1
				' m accumulates the net amounts and is shown in TotaleDistinta as the loop
				' advances.
				ImportoPagamento = rrcdPag.Fields("ImportoPagamento").Value - rrcdPag.Fields("ImportoRitenuta").Value
				m = m + ImportoPagamento

				If Not IsNt(rrcdPag.Fields("MaxNumFatt").Value) Then

					' The invoice reference is the invoice number padded to 24 characters, then
					' the invoice date as DDMMYY. For number "123" that is "123" plus 21 spaces
					' plus six digits, 30 characters in all.
					Stringa = Trim(rrcdPag.Fields("MaxNumFatt").Value)
					Dim A As Integer
					A = Len(Stringa)
					Stringa = Stringa & Space(24 - A)
					NumeroFattura = Stringa
					NumeroFattura = FillR(NumeroFattura, 24)

					NumeroFattura = NumeroFattura & FormatIntZero(Day(rrcdPag.Fields("MaxDataFatt").Value), 2, "0") & FormatIntZero(Month(rrcdPag.Fields("MaxDataFatt").Value), 2, "0") & Strings.Right(FormatIntZero(Year(rrcdPag.Fields("MaxDataFatt").Value), 4, "0"), 2)
				Else
					If Not IsNt(rrcdPag.Fields("MaxDataFatt").Value) Then
						' With no invoice number but a date, the text is "Fatt.sino al " followed
						' by the date, padded to 24.
						Stringa = "Fatt.sino al " & Trim(rrcdPag.Fields("MaxDataFatt").Value)
						Dim A As Integer
						A = Len(Stringa)
						Stringa = Stringa & Space(24 - A)
						NumeroFattura = Stringa
						NumeroFattura = FillR(NumeroFattura, 24)
					Else
						' A null note gives 24 spaces. Unlike the two branches above, the note is
						' cut to 24 characters before padding.
						If IsDBNull(rrcdPag.Fields("Note").Value) Then Stringa = "" Else Stringa = Trim(rrcdPag.Fields("Note").Value)
						Dim A As Integer
						A = Len(Stringa)

						If A > 24 Then
							Stringa = Strings.Left(Stringa, 24)
							NumeroFattura = Stringa
						Else
							Stringa = Stringa & Space(24 - A)
							NumeroFattura = Stringa
						End If
						NumeroFattura = FillR(NumeroFattura, 24)
					End If
				End If

				TotaleDistinta.Text = m
			End If

			' Each row read is posted, including rows skipped above. NrLggPag is read right after
			' these calls and stored as the row's NumeroTransazione.
			LggRegistra()

			' The withholding is posted only when ImportoRitenuta is not null.
			If Not IsNt(rrcdPag.Fields("ImportoRitenuta").Value) Then
				LggRegistraRitenuta()
			End If

			'Aggiunto qui 09/01/2014
			rrcdPag.Fields("NumeroPagamento").Value = NumeroPagamentoDistinta
			' Stamps seat, transaction number and Presentata on the row through the pessimistic
			' keyset cursor. The INSERT below finds the ledger entries through NumeroTransazione
			' and IdSede, so both must be written here.
			rrcdPag.Fields("IdSede").Value = Identificasede.Id_SedeGlobale
			rrcdPag.Fields("NumeroTransazione").Value = NrLggPag
			rrcdPag.Fields("Presentata").Value = 1
			rrcdPag.Update()
			' The creditor block is written after the row is saved, using the same payment number
			' stored in NumeroPagamento.
			Tr_PagamentoItalia.RigaCreditoreSepa(NumeroPagamentoDistinta)

			IdFornitore = rrcdPag.Fields("IdFornitore").Value
			' The bar advances by P per row and wraps back to P when it passes Maximum. With
			' Maximum 100 and P 30 it shows 30, 60, 90, then 30 again.
			PP = PP + P
			If PP > ProgressBar1.Maximum Then
				PP = P
			End If
			ProgressBar1.Value = CInt(PP)


			rrcdPag.MoveNext()

		Loop


		' The closing tags must follow the last creditor block, and ChiudiTesto must come after
		' them.
		rrcdPag.Close()
		PP = 0
		P = 0
		Stringa = Space(5) & "</PmtInf>"
		AggiungiTesto(Stringa)
		Stringa = "</CBIPaymentRequest>"
		AggiungiTesto(Stringa)
		ChiudiTesto(C_str)
		' Reports the range of registration numbers held in NrInizio and NrNrFine.
		MsgBox("Num. Reg. da " & NrInizio & " a " & NrNrFine)


		' Marks the Emetti=1 rows of the batch, with the same Sepa and amount filters as the query
		' that fed the file.
		sql = "UPDATE PagamentiDistintaDefinitiva SET Presentata = 1"
		sql = sql & vbCrLf & " WHERE        "
		'10-12-2016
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

		' Supplier emission rows are matched on NumeroDistintaOR rather than NumeroDistinta, with
		' supplier and project. Only rows with a presented payment row are marked.
		sql = "UPDATE FornitoriEmettiPagamenti SET Presentata = 1"
		sql = sql & vbCrLf & " WHERE        "
		'10-12-2016
		sql = sql & vbCrLf & " NumeroDistinta =  " & Id_Distinta
		sql = sql & vbCrLf & " AND Emetti=1        "
		sql = sql & vbCrLf & " AND EXISTS (Select PDD.IdFornitore from PagamentiDistintaDefinitiva PDD "
		sql = sql & vbCrLf & " WHERE PDD.NumeroDistintaOR = FornitoriEmettiPagamenti.NumeroDistinta"
		sql = sql & vbCrLf & " AND PDD.IdFornitore = FornitoriEmettiPagamenti.IdFornitore"
		sql = sql & vbCrLf & " AND PDD.IdProgettoRendiconto = FornitoriEmettiPagamenti.IdProgettoRendiconto"
		sql = sql & vbCrLf & " AND PDD.Presentata = 1) "
		cn.Execute(sql)
		'24/07/2019
		sql = " INSERT INTO FornitoriRatePagamenti ("
		sql = sql & vbCrLf & "   IdRata"
		sql = sql & vbCrLf & " , IdDebito"
		sql = sql & vbCrLf & " , IdTransazione"
		sql = sql & vbCrLf & " , IdFornitore"
		sql = sql & vbCrLf & " , DataPagato"
		sql = sql & vbCrLf & " , ImportoPagato"
		sql = sql & vbCrLf & " , IDBanca"
		sql = sql & vbCrLf & " , IdValuta"
		sql = sql & vbCrLf & " , ImportoPagatoVal"
		sql = sql & vbCrLf & " , TassoC"
		sql = sql & vbCrLf & " )"
		sql = sql & vbCrLf & " SELECT"
		sql = sql & vbCrLf & "      FR.IdScadenziario "
		sql = sql & vbCrLf & "       , FR.Iddebito "
		sql = sql & vbCrLf & "       , partitadoppia.IdTransazione"
		sql = sql & vbCrLf & "       , FR.IdFornitore "
		sql = sql & vbCrLf & "       , PDD.DataPresentazione "
		sql = sql & vbCrLf & "       , PDD.ImportoPagamento "
		sql = sql & vbCrLf & "       , PDD.IDBanca "
		sql = sql & vbCrLf & "       , FR.IdValutaOR"
		sql = sql & vbCrLf & "       , FR.ImportoPagatoVal"
		sql = sql & vbCrLf & "       , FR.TassoC"
		sql = sql & vbCrLf & " FROM   "
		sql = sql & vbCrLf & " FornitoriEmettiPagamenti FR"
		sql = sql & vbCrLf & " INNER JOIN PagamentiDistintaDefinitiva PDD "
		sql = sql & vbCrLf & " ON PDD.NumeroDistintaOr = FR.NumeroDistinta "
		sql = sql & vbCrLf & "          AND PDD.IdFornitore = FR.IdFornitore "
		sql = sql & vbCrLf & "          AND PDD.IdProgettoRendiconto =  FR.idprogettoRendiconto"
		sql = sql & vbCrLf & " INNER JOIN partitadoppia "
		sql = sql & vbCrLf & "          ON PDD.NumeroTransazione = partitadoppia.NumeroTransazione "
		sql = sql & vbCrLf & "          AND PDD.IDSede = partitadoppia.IdSede"
		sql = sql & vbCrLf & " WHERE FR.NumeroDistinta =" & Id_Distinta
		sql = sql & vbCrLf & " AND (partitadoppia.IDContatto > 0)"
		sql = sql & vbCrLf & " AND   FR.Emetti =1 "
		sql = sql & vbCrLf & " AND   FR.Manuale =0 "
		sql = sql & vbCrLf & " AND   FR.Presentata =1 "
		If P_Sepa = True Then
			sql = sql & vbCrLf & " AND FR.Sepa = 1 "
		Else
			sql = sql & vbCrLf & " AND FR.Sepa = 0 "
		End If
		sql = sql & vbCrLf & " GROUP BY"
		sql = sql & vbCrLf & "      FR.IdScadenziario "
		sql = sql & vbCrLf & "       , FR.Iddebito "
		sql = sql & vbCrLf & "       , partitadoppia.IdTransazione"
		sql = sql & vbCrLf & "       , FR.IdFornitore "
		sql = sql & vbCrLf & "       , PDD.DataPresentazione "
		sql = sql & vbCrLf & "       , PDD.ImportoPagamento "
		sql = sql & vbCrLf & "       , PDD.IDBanca "
		sql = sql & vbCrLf & "       , FR.IdValutaOR"
		sql = sql & vbCrLf & "       , FR.ImportoPagatoVal"
		sql = sql & vbCrLf & "       , FR.TassoC"
		cn.Execute(sql)
		' Runs while ImportoPagato still holds the old value, since the update below replaces it.
		' A debt paid in full already is not flagged again.
		sql = "UPDATE FornitoriPagamenti SET Pagato=1"
		sql = sql & vbCrLf & " WHERE  EXISTS (Select idDebito from FornitoriEmettiPagamenti FR "
		sql = sql & vbCrLf & " WHERE NumeroDistinta = FornitoriPagamenti.NumeroDistinta"
		sql = sql & vbCrLf & " AND Presentata=1 "
		sql = sql & vbCrLf & " AND Emetti=1 "
		sql = sql & vbCrLf & " AND idDebito =FornitoriPagamenti.idDebito) "
		sql = sql & vbCrLf & " AND ImportoPagato < ImportoPagamento "
		sql = sql & vbCrLf & " AND  Presentata= 1 "
		sql = sql & vbCrLf & " AND Bloccata= 1 "
		sql = sql & vbCrLf & " AND NumeroDistinta =  " & Id_Distinta
		cn.Execute(sql)

		' Must run before the DataPagato and ImportoPagato updates, which act only on rows that
		' have Presentata = 1.
		sql = "UPDATE FornitoriPagamenti SET Presentata=1"
		sql = sql & vbCrLf & " WHERE  EXISTS (Select idDebito from FornitoriEmettiPagamenti FR "
		sql = sql & vbCrLf & " WHERE NumeroDistinta = FornitoriPagamenti.NumeroDistinta"
		sql = sql & vbCrLf & " AND Presentata=1 "
		sql = sql & vbCrLf & " AND Emetti=1 "
		sql = sql & vbCrLf & " AND idDebito =FornitoriPagamenti.idDebito) "
		sql = sql & vbCrLf & " AND Presentata = 0 "
		sql = sql & vbCrLf & " AND Bloccata= 1 "
		sql = sql & vbCrLf & " AND NumeroDistinta =  " & Id_Distinta
		cn.Execute(sql)

		' The repeated subquery in the WHERE leaves DataPagato unchanged when the emission date is
		' null. Each subquery must return at most one row per batch and debt, or the statement
		' fails.
		sql = "UPDATE FornitoriPagamenti SET DataPagato=  "
		sql = sql & vbCrLf & " (Select DataPresentazione from FornitoriEmettiPagamenti FR "
		sql = sql & vbCrLf & " WHERE NumeroDistinta = FornitoriPagamenti.NumeroDistinta"
		sql = sql & vbCrLf & " AND Presentata=1 "
		sql = sql & vbCrLf & " AND Emetti=1 "
		sql = sql & vbCrLf & " AND idDebito =FornitoriPagamenti.idDebito) "
		sql = sql & vbCrLf & " WHERE  EXISTS (Select idDebito from FornitoriEmettiPagamenti FR "
		sql = sql & vbCrLf & " WHERE NumeroDistinta = FornitoriPagamenti.NumeroDistinta"
		sql = sql & vbCrLf & " AND Presentata=1 "
		sql = sql & vbCrLf & " AND Emetti=1 "
		sql = sql & vbCrLf & " AND idDebito =FornitoriPagamenti.idDebito) "
		sql = sql & vbCrLf & " AND NOT  "
		sql = sql & vbCrLf & " (Select DataPresentazione from FornitoriEmettiPagamenti FR "
		sql = sql & vbCrLf & " WHERE NumeroDistinta = FornitoriPagamenti.NumeroDistinta"
		sql = sql & vbCrLf & " AND Presentata=1 "
		sql = sql & vbCrLf & " AND Emetti=1 "
		sql = sql & vbCrLf & " AND idDebito =FornitoriPagamenti.idDebito) "
		sql = sql & vbCrLf & " IS NULL"
		sql = sql & vbCrLf & " AND ImportoPagato < ImportoPagamento "
		sql = sql & vbCrLf & " AND Presentata = 1 "
		sql = sql & vbCrLf & " AND Bloccata= 1 "
		sql = sql & vbCrLf & " AND NumeroDistinta =  " & Id_Distinta
		cn.Execute(sql)


		' Replaces ImportoPagato with the emitted amount rather than adding to it, under the same
		' single-row and non-null rules as the date update.
		sql = "UPDATE FornitoriPagamenti SET ImportoPagato=  "
		sql = sql & vbCrLf & " (Select ImportoPagamento from FornitoriEmettiPagamenti FR "
		sql = sql & vbCrLf & " WHERE NumeroDistinta = FornitoriPagamenti.NumeroDistinta"
		sql = sql & vbCrLf & " AND Presentata=1 "
		sql = sql & vbCrLf & " AND Emetti=1 "
		sql = sql & vbCrLf & " AND idDebito =FornitoriPagamenti.idDebito) "
		sql = sql & vbCrLf & " WHERE  EXISTS (Select idDebito from FornitoriEmettiPagamenti FR "
		sql = sql & vbCrLf & " WHERE NumeroDistinta = FornitoriPagamenti.NumeroDistinta"
		sql = sql & vbCrLf & " AND Presentata=1 "
		sql = sql & vbCrLf & " AND Emetti=1 "
		sql = sql & vbCrLf & " AND idDebito =FornitoriPagamenti.idDebito) "
		sql = sql & vbCrLf & " AND NOT   "
		sql = sql & vbCrLf & " (Select ImportoPagamento from FornitoriEmettiPagamenti FR "
		sql = sql & vbCrLf & " WHERE NumeroDistinta = FornitoriPagamenti.NumeroDistinta"
		sql = sql & vbCrLf & " AND Presentata=1 "
		sql = sql & vbCrLf & " AND Emetti=1 "
		sql = sql & vbCrLf & " AND idDebito =FornitoriPagamenti.idDebito) "
		sql = sql & vbCrLf & "  IS NULL"
		sql = sql & vbCrLf & " AND ImportoPagato < ImportoPagamento "
		sql = sql & vbCrLf & " AND  Presentata= 1 "
		sql = sql & vbCrLf & " AND Bloccata= 1 "
		sql = sql & vbCrLf & " AND NumeroDistinta =  " & Id_Distinta
		cn.Execute(sql)
		'***************** imp. pag. val.
		sql = "UPDATE FornitoriPagamenti SET ImportoPagatoVal=  "
		sql = sql & vbCrLf & " (Select ImportoPagamentoVal from FornitoriEmettiPagamenti FR "
		sql = sql & vbCrLf & " WHERE NumeroDistinta = FornitoriPagamenti.NumeroDistinta"
		sql = sql & vbCrLf & " AND Presentata=1 "
		sql = sql & vbCrLf & " AND IdScadenziario =FornitoriPagamenti.ID) "
		sql = sql & vbCrLf & " WHERE  EXISTS (Select IdScadenziario from FornitoriEmettiPagamenti FR "
		sql = sql & vbCrLf & " WHERE NumeroDistinta = FornitoriPagamenti.NumeroDistinta"
		sql = sql & vbCrLf & " AND Presentata=1 "
		sql = sql & vbCrLf & " AND IdScadenziario =FornitoriPagamenti.ID) "
		sql = sql & vbCrLf & " AND NOT (Select ImportoPagamentoVal from FornitoriEmettiPagamenti FR "
		sql = sql & vbCrLf & " WHERE NumeroDistinta = FornitoriPagamenti.NumeroDistinta"
		sql = sql & vbCrLf & " AND Presentata=1 "
		sql = sql & vbCrLf & " AND IdScadenziario =FornitoriPagamenti.ID) IS NULL"
		sql = sql & vbCrLf & " AND ImportoPagatoVal < ImportoPagamentoVal "
		sql = sql & vbCrLf & " AND  Presentata= 1 "
		sql = sql & vbCrLf & " AND Bloccata= 1 "
		sql = sql & vbCrLf & " AND NumeroDistinta =  " & Id_Distinta

		cn.Execute(sql)

		' Unlocks the debts. It must come after every FornitoriPagamenti update above, because
		' each of them requires Bloccata = 1.
		sql = "UPDATE FornitoriPagamenti SET Bloccata =0, Presentata= 1  "
		sql = sql & vbCrLf & " WHERE  EXISTS (Select idDebito from FornitoriEmettiPagamenti FR "
		sql = sql & vbCrLf & " WHERE NumeroDistinta = FornitoriPagamenti.NumeroDistinta"
		sql = sql & vbCrLf & " AND Presentata=1 "
		sql = sql & vbCrLf & " AND Emetti=1 "
		sql = sql & vbCrLf & " AND idDebito =FornitoriPagamenti.idDebito) "
		sql = sql & vbCrLf & " AND  Presentata= 1 "
		sql = sql & vbCrLf & " AND Bloccata= 1 "
		sql = sql & vbCrLf & " AND NumeroDistinta =  " & Id_Distinta
		cn.Execute(sql)

		' Setting Emetti = 0 takes the rows out of later emissions, so this must follow every
		' statement above that filters on Emetti = 1.
		sql = "UPDATE FornitoriEmettiPagamenti SET Presentata= 1, Emetti =0, Pagato= 1 WHERE Emetti = 1 AND Presentata = 1 AND NumeroDistinta =  " & Id_Distinta
		cn.Execute(sql)


		'09/07/2013  opp9 10/01/2014
		sql = "UPDATE FornitoriEmettiPagamenti SET IdSede = " & Identificasede.Id_SedeGlobale & ",NumeroTransazione ="
		sql = sql & vbCrLf & "   (Select Max(NumeroTransazione) from PagamentiDistintaDefinitiva "
		sql = sql & vbCrLf & "                                 where    (NumeroDistintaOR = FornitoriEmettiPagamenti.numerodistinta)"
		sql = sql & vbCrLf & "                                 and IdFornitore = FornitoriEmettiPagamenti.idfornitore "
		sql = sql & vbCrLf & "                                 and IdProgettoRendiconto = FornitoriEmettiPagamenti.idProgettoRendiconto)"
		sql = sql & vbCrLf & "   WHERE (NumeroDistinta = " & Id_Distinta & ")"
		cn.Execute(sql)



		RiparaEC()

		Exit Sub

' Shows the error and saves the failing SQL text. Before the loop that posts the payments, a
' failed step stops the steps after it; from the loop on the next statement runs.
ContabilizzaErr:
		MsgBox(Err.Description)

		Call SalvaInTxtComando(sql)
		' Once the loop that posts the payments has started, the rest still runs, so the rows posted
		' are marked presented and paid and not issued again in a later batch.
		If Registrati Then Resume Next
		' Reached only when the failure came before the posting loop. Both queries reuse rrcdPag,
		' and ADO cannot open a recordset that is already open, so it is closed if still open.
		ChiudiTesto(C_str)
		If rrcdPag.State <> ObjectStateEnum.adStateClosed Then rrcdPag.Close()
		Exit Sub

	End Sub
End Class
