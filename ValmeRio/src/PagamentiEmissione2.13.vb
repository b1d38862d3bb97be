' Builds the payment file for one batch (distinta) and then records the batch as presented and
' paid in the database. EmissioneEstero first normalizes the batch rows and sums their net
' amounts. It then opens the output text with ApriTesto, writes the header with XMLNoSepaTesta and
' walks the selected rows, calling LggRegistra and RigaCreditoreNoSepa for each one. It closes the
' file with literal closing tags and ChiudiTesto, then runs a fixed sequence of SQL updates and an
' insert that carry the presented and paid status to the supplier tables. The steps share the
' form-level sql, cn and rrcdPag objects, Id_Distinta, P_Sepa and the counters
' NumeroPagamentoDistinta, PP and P.
Partial Friend Class PagamentiEmissione2
	Inherits System.Windows.Forms.Form
	
	
	
	''' <summary>
	''' C_str is handed unchanged to ApriTesto and ChiudiTesto. The method writes nothing when IsNt
	''' reports ImportoEmissione.Text or C_ContoBanca as empty.
	''' </summary>
	Private Sub EmissioneEstero(ByVal C_str As String)
		
		Dim ImportoDistinta As Decimal
		Dim IdI_CBI As String
		Dim EnteCBI As String
		Dim QuantiPagamenti As Integer
		If IsNt(ImportoEmissione.Text) Then Exit Sub
		If IsNt(C_ContoBanca) Then Exit Sub
		
		' From here on, an error shows its message, saves the failing sql through
		' SalvaInTxtComando and resumes at the next statement, so a failed query does not stop the
		' later steps.
		On Error GoTo Errore_Renamed
		
		' Later filters test Manuale = 0, which a NULL never satisfies, so NULLs are set to 0
		' first so that those rows are included.
		sql = "UPDATE   PagamentiDistintaDefinitiva set  Manuale =0 where Manuale is null"
		cn.Execute(sql)
        TotaleDistinta.Text = 0
		
		' Numbering restarts for each emission, so the first written payment gets number 1.
		QuantePagamento = 0
		NumeroPagamentoDistinta = 0
		
        ' DateSerial rolls an overflowing day into the next month, so the day after the last day
        ' of a month becomes the 1st of the following month.
        DataComodo = DateSerial(Year(TextBox2.Text), Month(TextBox2.Text), Day(TextBox2.Text) + 1)
		
        Dim X As Decimal = Decimal.Zero
		
		' Copies IdContoF into IdContoD for this batch, but only for non-manual rows whose
		' IdContoF is set and non-zero.
		sql = "UPDATE   PagamentiDistintaDefinitiva set  IdContoD = IdContoF "
		sql = sql & vbCrLf & " Where   numerodistinta = " & Id_Distinta
		sql = sql & vbCrLf & " AND   Manuale =0 and not IdContoF IS NULL AND NOT IdContoF=0 "
		
		cn.Execute(sql)
		
		' Net total for the header. The filter (Emetti = 1, not presented, positive net, SEPA
		' flag, and PagInEuro when P_Sepa) is repeated in the row query and the later updates, so
		' any change must be made in all of them.
		sql = "Select   Sum(ImportoPagamento-ImportoRitenuta) FROM PagamentiDistintaDefinitiva  "
		sql = sql & vbCrLf & " Where numerodistinta = " & Id_Distinta
		sql = sql & vbCrLf & " AND   (ImportoPagamento-ImportoRitenuta) > 0 "
		sql = sql & vbCrLf & " AND   Emetti =1 "
		sql = sql & vbCrLf & " AND   Presentata =0 "
		If P_Sepa = True Then
			sql = sql & vbCrLf & " AND Sepa = 1 "
			sql = sql & vbCrLf & " AND PagInEuro = 1 "
		Else
			sql = sql & vbCrLf & " AND Sepa = 0 "
		End If
        rrcdPag.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		
		If rrcdPag.EOF = True Then
			rrcdPag.Close()
			Exit Sub
		Else
			' ImportoDistinta is passed to the header as the batch total.
			ImportoDistinta = rrcdPag.Fields(0).Value
			rrcdPag.Close()
		End If
		
		' Lookup failures are ignored here, so the fallback values below apply instead.
		On Error Resume Next
		
		IdI_CBI = F_IdentificativoCBI()
		' With no identifier found, the code falls back to "SIA" followed by CodiceSia. The result
		' is trimmed either way.
		If IsNt(IdI_CBI) Then IdI_CBI = "SIA" & CodiceSia
        IdI_CBI = Trim(IdI_CBI)
		
		EnteCBI = F_EnteCBI()
		If IsNt(EnteCBI) Then EnteCBI = "SIA"
		
		Firma = F_Firma()
		
		' Same row filter as the total. The ordering by supplier, project and site keeps each
		' supplier's rows adjacent in the output and in the numbering.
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
		
		If rrcdPag.EOF = True Then
			rrcdPag.Close()
			Exit Sub
		Else
			' Moving to the last record and back lets RecordCount cover the whole keyset before
			' QuantiPagamenti is written into the header.
			rrcdPag.MoveLast()
			rrcdPag.MoveFirst()
			QuantiPagamenti = rrcdPag.RecordCount
		End If
		
		' X accumulates the net amounts written, and its value is shown in TotaleDistinta.
		X = 0
		
		' The output must be opened before the header and the rows are appended.
		ApriTesto(C_str)
		
		XMLNoSepaTesta(QuantiPagamenti, ImportoDistinta, StringaDistinta, IdI_CBI, EnteCBI)
		
		' Restores the logging handler that was suspended during the lookups.
		On Error GoTo Errore_Renamed
		
		Do While rrcdPag.EOF = False
            Dim Importi As Decimal
            Dim IdFornitore As Double
			
			' Rows whose gross amount is zero or negative get no payment number and add nothing to
			' the total, but they are still registered and marked presented below.
			If rrcdPag.Fields("ImportoPagamento").Value < 0 Or rrcdPag.Fields("ImportoPagamento").Value = 0 Then
				
			Else
                NumeroPagamentoDistinta += 1

                ' Net amount per row: for example, 1000 gross with 200 withheld adds 800 to X.
                Importi = rrcdPag.Fields("ImportoPagamento").Value - rrcdPag.Fields("ImportoRitenuta").Value

                X += Importi

                ' Right-aligns the supplier id in a 12-character field.
                idCliente = RSet(rrcdPag.Fields("idFornitore").Value, 12)
				
				' NumeroFattura is always a 24-character text built from the first available
				' source. With an invoice number, that number is cut or padded to 24 characters
				' and followed by the invoice date as two-digit day, month and year.
				If Not IsNt(rrcdPag.Fields("MaxNumFatt").Value) Then
                    Stringa = Trim(rrcdPag.Fields("MaxNumFatt").Value)
                    Dim xlen As Integer = Len(Stringa)
                    Stringa = Microsoft.VisualBasic.Left(Stringa & Space(Math.Max(0, 24 - xlen)), 24)
                    NumeroFattura = Stringa
                    NumeroFattura = FillR(NumeroFattura, 24)
                    NumeroFattura = NumeroFattura & FormatIntZero(Day(rrcdPag.Fields("MaxDataFatt").Value), 2, "0") & FormatIntZero(Month(rrcdPag.Fields("MaxDataFatt").Value), 2, "0") & Strings.Right(FormatIntZero(Year(rrcdPag.Fields("MaxDataFatt").Value), 4, "0"), 2)
                Else
                    ' Without an invoice number but with a date, a fixed prefix plus the date is
                    ' padded to 24 characters.
                    If Not IsNt(rrcdPag.Fields("MaxDataFatt").Value) Then
                        Stringa = "Fatt.sino al " & Trim(rrcdPag.Fields("MaxDataFatt").Value)
                        Dim xlen As Integer = Len(Stringa)
                        Stringa = Stringa & Space(24 - xlen)
                        NumeroFattura = Stringa
                        NumeroFattura = FillR(NumeroFattura, 24)
                    Else
                        ' With neither, the row's Note (empty if NULL) is cut or padded to 24
                        ' characters.
                        If IsDBNull(rrcdPag.Fields("Note").Value) Then Stringa = "" Else Stringa = Trim(rrcdPag.Fields("Note").Value)
                        Dim xlen As Integer = Len(Stringa)
                        If xlen > 24 Then
                            Stringa = Strings.Left(Stringa, 24)
                            NumeroFattura = Stringa
                        Else
                            Stringa = Stringa & Space(24 - xlen)
                            NumeroFattura = Stringa
                        End If
                        NumeroFattura = FillR(NumeroFattura, 24)
                    End If
                End If
                ' Refreshes the displayed running total after each counted row.
                TotaleDistinta.Text = X
			End If
			
			' Registration runs for every selected row. NrLggPag is then stored as
			' NumeroTransazione, and the later joins on partitadoppia and the back-fill of
			' FornitoriEmettiPagamenti depend on that value.
			LggRegistra()
			
			' The withholding is registered separately only when ImportoRitenuta is not empty.
			If Not IsNt(rrcdPag.Fields("ImportoRitenuta").Value) Then
				LggRegistraRitenuta()
			End If
            ' Marking Presentata = 1 on the row as it is written, under the pessimistic lock,
            ' records which rows have already been emitted.
            rrcdPag.Fields("NumeroPagamento").Value = NumeroPagamentoDistinta
			rrcdPag.Fields("IdSede").Value = Id_SedeGlobale
			rrcdPag.Fields("NumeroTransazione").Value = NrLggPag
			rrcdPag.Fields("Presentata").Value = 1
            rrcdPag.Update()

            ' The creditor entry is written after the row update, using the payment number just
            ' assigned.
            RigaCreditoreNoSepa(NumeroPagamentoDistinta)
            IdFornitore = rrcdPag.Fields("IdFornitore").Value


            ' PP advances by P and wraps back to P when it would exceed Maximum, keeping
            ' ProgressBar1.Value within range as long as P itself fits.
            PP += P
			If PP > ProgressBar1.Maximum Then
				PP = P
			End If
			ProgressBar1.Value = PP
			
			rrcdPag.MoveNext()
		Loop 
		
		rrcdPag.Close()
		
		
		' Resets the shared progress step for the next run.
		PP = 0
		P = 0
		
		' The closing tags must be appended after the last row and before ChiudiTesto.
		Stringa = Space(5) & "</PmtInf>"
		AggiungiTesto(Stringa)
		
		Stringa = "</CBIPaymentRequest>"
		AggiungiTesto(Stringa)
		
		ChiudiTesto(C_str)
		
		' Shows the range of registration numbers used, from NrInizio to NrNrFine.
		MsgBox("Num. Reg. da " & NrInizio & " a " & NrNrFine)
		
		' Applies Presentata = 1 in bulk with the same filter, covering any matching row that is
		' still at 0.
		sql = "UPDATE PagamentiDistintaDefinitiva SET Presentata = 1"
		sql = sql & vbCrLf & " WHERE NumeroDistinta =" & Id_Distinta
		sql = sql & vbCrLf & " AND   Emetti =1 "
		sql = sql & vbCrLf & " AND   Presentata =0 "
		If P_Sepa = True Then
			sql = sql & vbCrLf & " AND Sepa = 1 "
			sql = sql & vbCrLf & " AND PagInEuro = 1 "
		Else
			sql = sql & vbCrLf & " AND Sepa = 0 "
		End If
		sql = sql & vbCrLf & " AND   (ImportoPagamento-ImportoRitenuta) > 0 "
		
		cn.Execute(sql)
		
		' Marks the matching source rows as presented. The insert below selects FR.Presentata = 1,
		' so this update must run first.
		sql = "UPDATE FornitoriEmettiPagamenti SET Presentata = 1"
		sql = sql & vbCrLf & " WHERE NumeroDistinta =" & Id_Distinta
		sql = sql & vbCrLf & " AND   Emetti =1 "
		sql = sql & vbCrLf & " AND   Presentata =0 "
		If P_Sepa = True Then
			sql = sql & vbCrLf & " AND Sepa = 1 "
			sql = sql & vbCrLf & " AND PagInEuro = 1 "
		Else
			sql = sql & vbCrLf & " AND Sepa = 0 "
		End If
		sql = sql & vbCrLf & " AND   (ImportoPagamento-ImportoRitenuta) > 0 "
		
		
		cn.Execute(sql)
		
		' Adds one installment-payment row per emitted, non-manual source row. The source row is
		' linked to its batch row by original batch number, supplier and project, and to
		' partitadoppia by transaction number and site with a contact greater than 0. GROUP BY
		' merges the duplicates that several partitadoppia lines would produce.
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
		
		' Sets Pagato = 1 on blocked, presented instalments that are still underpaid. This must
		' run before ImportoPagato is overwritten below, because it tests ImportoPagato <
		' ImportoPagamento.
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
		
		' Flags as presented those blocked instalments of this batch that have an emitted,
		' presented source row but are still at 0.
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
		
		' Copies DataPresentazione only when the matching source value is not NULL, so existing
		' dates are not cleared. Each subquery must return at most one row per idDebito, or the
		' statement fails and the handler logs it.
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
		sql = sql & vbCrLf & " AND  Presentata= 1 "
		sql = sql & vbCrLf & " AND Bloccata= 1 "
		sql = sql & vbCrLf & " AND NumeroDistinta =  " & Id_Distinta
		
		cn.Execute(sql)
		
		' Same pattern for the paid amount, taken from the source row's ImportoPagamento.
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
		
		' The foreign-currency amount is matched by IdScadenziario against FornitoriPagamenti.ID
		' rather than by idDebito, and does not check Emetti.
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
		
		' Unblocking clears Bloccata, which the earlier FornitoriPagamenti updates require to be
		' 1, so this step must stay after them.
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
		
		' Setting Emetti = 0 ends the batch. Every query above that filters on Emetti = 1 must run
		' before this.
		sql = "UPDATE FornitoriEmettiPagamenti SET Presentata= 1, Emetti =0, Pagato= 1 WHERE Emetti = 1 AND NumeroDistinta =  " & Id_Distinta
		
		cn.Execute(sql)
		
		' Stamps the global site on every source row of the batch and takes the highest
		' transaction number recorded on the matching batch rows.
		sql = "UPDATE FornitoriEmettiPagamenti SET IdSede = " & Id_SedeGlobale & ",NumeroTransazione ="
		sql = sql & vbCrLf & "   (Select Max(NumeroTransazione) from PagamentiDistintaDefinitiva "
		sql = sql & vbCrLf & "                                 where    (NumeroDistintaOR = FornitoriEmettiPagamenti.numerodistinta)"
		sql = sql & vbCrLf & "                                 and IdFornitore = FornitoriEmettiPagamenti.idfornitore "
		sql = sql & vbCrLf & "                                 and IdProgettoRendiconto = FornitoriEmettiPagamenti.idProgettoRendiconto)"
		sql = sql & vbCrLf & "   WHERE (NumeroDistinta = " & Id_Distinta & ")"
		
		cn.Execute(sql)
		' Exit Sub keeps the normal path from falling into the error handler.
		RiparaEC()
		Exit Sub
		
Errore_Renamed: 
		MsgBox(Err.Description)
		SalvaInTxtComando(sql)
		
		' Execution continues after the failing statement, so the remaining steps still run.
		Resume Next
	End Sub
End Class
