' Recomputes the report-currency amounts (DareRendiconto, AvereRendiconto) and TassoCambio of one
' project's ledger rows whose report or transaction date falls between DataInizio and DataFine. It
' works in three passes: rows already in Id_Valuta get rate 1, rows in other currencies (except
' 1001) are converted once per CambiInfoEuro rate period, and rows in currency 1001 are converted
' month by month from their euro columns. Each conversion is two UPDATEs with the same filter: the
' first writes the rate scaled by 1,000,000 and the second divides it back. The passes share the
' form's sql, rrcd20, cn, Passi and Passo_attuale, and drive ProgressBar1.
Option Strict Off
Option Explicit On
Imports ADODB
Partial Friend Class Gestione_BudgetReportAndSALExtra
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' The results go only to the database, and failures are reported only through message boxes;
	''' the date column used throughout is DataReport when DataRep is True, otherwise
	''' datatransazione.
	''' </summary>
	Private Sub ConvertInCurrencyFromEuro()
		Dim TassoAttuale, Tasso_in_euro As Double
		Dim DataInizioCambio, DataFineCambio As Date
		' Aggiornamento dei campi TassoCambio, DareRendiconto e AvereRendiconto del progetto nel periodo indicato.
		
		TassoAttuale = 0
		' A missing project or date, or text that is not a valid date, exits before anything is
		' written.
		If IsNothing.IsNt(Id_Progetto) Then Exit Sub
		If IsNothing.IsNt(DataInizio.Text) Then Exit Sub
		If IsNothing.IsNt(DataFine.Text) Then Exit Sub
		
		If Not IsDate(DataInizio.Text) Then Exit Sub
		If Not IsDate(DataFine.Text) Then Exit Sub
		
		On Error GoTo RIPROVA
RIPROVA: 
		
		' First pass: rows already in the target currency keep their original amounts with rate 1,
		' and ReportLocked rows are not excluded here.
		sql = "Update " & NomeContabilità & " "
		sql = sql & vbCrLf & "  set DareRendiconto =ImportoDepositi  , AvereRendiconto=ImportoPrelievi, TassoCambio=1  "
		sql = sql & vbCrLf & "  Where (idprogettorendiconto =" & Id_Progetto & " )"
		sql = sql & vbCrLf & "  and  idValuta = " & Id_Valuta
		
		sql = sql & vbCrLf & "  and "
		If DataRep = True Then
			sql = sql & vbCrLf & "  DataReport "
		Else
			sql = sql & vbCrLf & "  datatransazione "
		End If
		sql = sql & vbCrLf & "  between " & StringaData(DataInizio.Text) & " and " & StringaData((DataFine.Text))
		
		EseguiSqlComm(sql)
		
		On Error Resume Next
		
		' Lists one row per currency and CambiInfoEuro rate period (Inizio, Fine, Tasso) among the
		' project's rows, matching valute.Descrizione to the ISO code.
		sql = "SELECT     "
		sql = sql & vbCrLf & "  TOP 100 PERCENT "
		sql = sql & vbCrLf & "  CambiInfoEuro.IsoValuta, "
		sql = sql & vbCrLf & "  CambiInfoEuro.Inizio, "
		sql = sql & vbCrLf & "  CambiInfoEuro.Fine, "
		sql = sql & vbCrLf & "  " & NomeContabilità & ".IdValuta, "
		sql = sql & vbCrLf & "  valute.descrizione, "
		sql = sql & vbCrLf & "  CambiInfoEuro.Tasso"
		sql = sql & vbCrLf & "  FROM "
		sql = sql & vbCrLf & "  CambiInfoEuro "
		sql = sql & vbCrLf & "  INNER JOIN"
		sql = sql & vbCrLf & "  partitadoppia "
		sql = sql & vbCrLf & "  INNER JOIN"
		sql = sql & vbCrLf & "  valute ON " & NomeContabilità & ".IdValuta = valute.Id ON CambiInfoEuro.IsoValuta = valute.Descrizione"
		
		
		sql = sql & vbCrLf & "  Where (" & NomeContabilità & ".idprogettorendiconto =" & Id_Progetto & ")"
		' Unless Check2 is checked, only rate periods that start inside the requested range are
		' used.
		If Check2.CheckState <> System.Windows.Forms.CheckState.Checked Then
			sql = sql & vbCrLf & "  and (CambiInfoEuro.Inizio "
			sql = sql & vbCrLf & "  BETWEEN " & StringaData(DataInizio.Text) & " and " & StringaData((DataFine.Text))
			sql = sql & vbCrLf & " )"
			
		End If
		
		
		' The target currency and currency 1001 are left out because the first and third passes
		' handle them.
		sql = sql & vbCrLf & "  and not " & NomeContabilità & ".IdValuta= " & Id_Valuta
		sql = sql & vbCrLf & "  and not " & NomeContabilità & ".IdValuta= 1001"
		sql = sql & vbCrLf & "  GROUP BY "
		sql = sql & vbCrLf & "  " & NomeContabilità & ".IdValuta, "
		sql = sql & vbCrLf & "  valute.Descrizione, "
		sql = sql & vbCrLf & "  CambiInfoEuro.IsoValuta, "
		sql = sql & vbCrLf & "  CambiInfoEuro.Inizio,"
		sql = sql & vbCrLf & "  CambiInfoEuro.Fine,"
		sql = sql & vbCrLf & "  CambiInfoEuro.Tasso"
		sql = sql & vbCrLf & "  ORDER BY " & NomeContabilità & ".IdValuta,CambiInfoEuro.IsoValuta, CambiInfoEuro.Inizio"
		' On Error Resume Next is active, so a failed Open only shows up in Err, which is checked
		' below.
		Err.Clear()
		
		rrcd20.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		
		Passi = 0
		Passo_attuale = 0
		
		
		If Err.Number <> 0 Then
			MsgBox(Err.Description)
			GoTo AGGIORNABUDGET
		End If
		
		If Not rrcd20.EOF Then
			rrcd20.MoveLast()
			Passi = rrcd20.RecordCount
			' The progress step per record is kept to 6 decimals: with Maximum 100 and 3 records
			' each step is 33.333333, giving 99.999999 after three steps, which CInt shows as 100.
			Passi = Math.Round(ProgressBar1.Maximum / Passi, 6)
			
			rrcd20.MoveFirst()
		Else
			'***** nessun cambio da applicare alle transazioni del periodo
			Close_rrcd()
			' With no foreign rate periods, the second pass is skipped but the currency 1001 rows
			' are still processed.
			GoTo AGGIORNACONT
		End If
		
		If Month(rrcd20.Fields("Inizio").Value) = 1 Then
			
			Stringa = ""
		End If
		
		
		
		Do Until rrcd20.EOF = True
			TassoAttuale = rrcd20.Fields("Tasso").Value
			Dim valoreenone As Double = 1
			Tasso_in_euro = Funzioni_Tassi_Di_cambio.TassoInforEuro((DCValute.Text), rrcd20.Fields("Inizio").Value)
			
			' This builds a cross rate, Tasso divided by the rate of the DCValute currency on the
			' period start. For example, Tasso 1.2 and TassoInforEuro 0.8 give 1.5.
			valoreenone = valoreenone / Tasso_in_euro
			TassoAttuale = TassoAttuale * valoreenone
			
			If IsNothing.IsNt(TassoAttuale) = True Then
				TassoAttuale = 1
			End If
			
			' The rate is stored as a whole number times 1,000,000 (1.5 becomes 1500000), so the
			' SQL literal has no decimal separator that would depend on the current culture. The
			' amount expressions below multiply by 1,000,000 again, so 150 withdrawn becomes
			' round(150*1000000/1500000, 2) = 100.
			TassoAttuale = Int(Math.Round(TassoAttuale * 1000000, 0))
			
			sql = " Update " & NomeContabilità & " set  "
			sql = sql & vbCrLf & "  AvereRendiconto = round(importoprelievi * 1000000/  (" & TassoAttuale & "), 2),"
			sql = sql & vbCrLf & "  DareRendiconto = round(importodepositi * 1000000/  (" & TassoAttuale & "), 2)"
			sql = sql & vbCrLf & " , TassoCambio = " & TassoAttuale
			sql = sql & vbCrLf & "  where "
			' Rows with ReportLocked set keep their existing amounts and rate.
			sql = sql & vbCrLf & " (ReportLocked =0 or ReportLocked is null) "
			sql = sql & vbCrLf & " and "
			sql = sql & vbCrLf & "  (idprogettorendiconto = " & Id_Progetto
			' Stringa_Unione is appended inside the project parentheses, so it extends the project
			' condition before the date filters.
			If S_Unione = True Then
				sql = sql & Stringa_Unione
			End If
			sql = sql & vbCrLf & " ) and ( "
			' With Check2 checked, rows are placed in a rate period by datafattura, while the
			' report or transaction date must still fall inside the requested range.
			If Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
				sql = sql & vbCrLf & "  datafattura "
			Else
				If DataRep = False Then
					sql = sql & vbCrLf & "  datatransazione "
				Else
					sql = sql & vbCrLf & "  DataReport "
				End If
			End If
			DataInizioCambio = rrcd20.Fields("Inizio").Value
			DataFineCambio = rrcd20.Fields("Fine").Value
			
			sql = sql & vbCrLf & "  between " & StringaData(DataInizioCambio)
			
			sql = sql & vbCrLf & "  AND "
			sql = sql & StringaData(DataFineCambio)
			sql = sql & vbCrLf & " ) "
			sql = sql & vbCrLf & "  and ("
			If DataRep = True Then
				sql = sql & vbCrLf & "  DataReport "
			Else
				sql = sql & vbCrLf & "  datatransazione "
			End If
			sql = sql & vbCrLf & "  between " & StringaData(DataInizio.Text) & " and " & StringaData((DataFine.Text))
			sql = sql & vbCrLf & " ) and "
			
			sql = sql & vbCrLf & " (idValuta = " & rrcd20.Fields("IdValuta").Value & " )"
			EseguiSqlComm(sql)
			
			
			
			
			
			
			' This WHERE clause must stay identical to the previous one, so that only the rows
			' just written get their scaled rate divided back. A row matched here but not there
			' would have its TassoCambio divided a second time.
			sql = " Update " & NomeContabilità & " set  "
			sql = sql & vbCrLf & "  TassoCambio = TassoCambio /1000000"
			sql = sql & vbCrLf & "  where "
			sql = sql & vbCrLf & " (ReportLocked =0 or ReportLocked is null) "
			sql = sql & vbCrLf & " and "
			sql = sql & vbCrLf & "  (idprogettorendiconto = " & Id_Progetto
			If S_Unione = True Then
				sql = sql & Stringa_Unione
			End If
			sql = sql & vbCrLf & " ) and ( "
			If Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
				sql = sql & vbCrLf & "  datafattura "
			Else
				If DataRep = False Then
					sql = sql & vbCrLf & "  datatransazione "
				Else
					sql = sql & vbCrLf & "  DataReport "
				End If
			End If
			DataInizioCambio = rrcd20.Fields("Inizio").Value
			DataFineCambio = rrcd20.Fields("Fine").Value
			sql = sql & vbCrLf & "  between " & StringaData(DataInizioCambio)
			
			sql = sql & vbCrLf & "  AND "
			sql = sql & StringaData(DataFineCambio)
			sql = sql & vbCrLf & " ) "
			sql = sql & vbCrLf & "  and ("
			If DataRep = True Then
				sql = sql & vbCrLf & "  DataReport "
			Else
				sql = sql & vbCrLf & "  datatransazione "
			End If
			sql = sql & vbCrLf & "  between " & StringaData(DataInizio.Text) & " and " & StringaData((DataFine.Text))
			sql = sql & vbCrLf & " ) and "
			
			sql = sql & vbCrLf & " (idValuta = " & rrcd20.Fields("IdValuta").Value & " )"
			EseguiSqlComm(sql)
			
			' Passo_attuale is clamped so that rounding can never push ProgressBar1.Value past
			' Maximum.
			Passo_attuale = Passo_attuale + Passi
			If Passo_attuale > ProgressBar1.Maximum Then
				Passo_attuale = ProgressBar1.Maximum
			End If
			ProgressBar1.Value = CInt(Passo_attuale)
			rrcd20.MoveNext()
		Loop 
		
		Close_rrcd()
		
		
AGGIORNACONT: 
		
		' Third pass: finds whether the project has any currency 1001 rows in the range, giving at
		' most one grouped row.
		sql = "Select "
		sql = sql & vbCrLf & "  " & NomeContabilità & ".IDprogettorendiconto as IDprogettorendiconto from partitadoppia "
		sql = sql & vbCrLf & "  where "
		sql = sql & vbCrLf & "  (idprogettorendiconto = " & Id_Progetto
		sql = sql & vbCrLf & " )   "
		sql = sql & vbCrLf & "  and idValuta = 1001"
		sql = sql & vbCrLf & "  and "
		If DataRep = True Then
			sql = sql & vbCrLf & "  DataReport "
		Else
			sql = sql & vbCrLf & "  datatransazione "
		End If
		sql = sql & vbCrLf & "  between " & StringaData(DataInizio.Text) & " and " & StringaData((DataFine.Text))
		sql = sql & vbCrLf & "  group by " & NomeContabilità & ".IDprogettorendiconto  "
		
		rrcd20.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		
		Passi = 0
		Passo_attuale = 0
		
		
		' With no such rows, the method goes straight to cleanup.
		If Not rrcd20.EOF Then
			rrcd20.MoveLast()
			Passi = rrcd20.RecordCount
			Passi = Math.Round(ProgressBar1.Maximum / Passi, 6)
			
			rrcd20.MoveFirst()
		Else
			'***** nessuna transazione in euro da aggiornare
			Close_rrcd()
			GoTo AGGIORNABUDGET
		End If
		
		While Not rrcd20.EOF
			' From here on, an error in a month's update is shown and execution resumes at the
			' next statement, so the remaining months still run.
			On Error GoTo ERRORE_CONVERSIONE
			
			
			Dim DataUltimaTras As Date = DataInizio.Text
			
			' Day 0 of the next month is the last day of the current month. For example, a start
			' date of 15 March gives an end of 31 March.
			Dim Data_Giorno_Precedente As Date = DateSerial(Year(DataUltimaTras), Month(DataUltimaTras) + 1, 0)
			
			
			
			
			Do Until DataUltimaTras > CDate(DataFine.Text)
				TassoAttuale = 1
				
				
				
				
				' Each month uses the rate of the DCValute currency on that month's first
				' processed day. The rate for the 1001 rows is its reciprocal: 0.8 gives 1.25,
				' stored as 1250000.
				Tasso_in_euro = Funzioni_Tassi_Di_cambio.TassoInforEuro((DCValute.Text), DataUltimaTras)
				
				
				
				Dim valoreenone As Double = 1
				
				valoreenone = valoreenone / Tasso_in_euro
				
				
				TassoAttuale = TassoAttuale * valoreenone
				
				
				
				If IsNothing.IsNt(TassoAttuale) = True Then
					TassoAttuale = 1
				End If
				
				TassoAttuale = Int(Math.Round(TassoAttuale * 1000000, 0))
				
				sql = " Update " & NomeContabilità & " set  "
				' These rows are converted from Europrelievi and eurodepositi rather than the
				' import columns. With rate 1.25, 100 becomes round(100*1000000/1250000, 2) = 80.
				sql = sql & vbCrLf & "  AvereRendiconto = round(Europrelievi * 1000000/  (" & TassoAttuale & "), 2),"
				sql = sql & vbCrLf & "  DareRendiconto = round(eurodepositi * 1000000/  (" & TassoAttuale & "), 2)"
				sql = sql & vbCrLf & " , TassoCambio = " & TassoAttuale & ""
				sql = sql & vbCrLf & "  where "
				sql = sql & vbCrLf & " (ReportLocked =0 or ReportLocked is null) "
				sql = sql & vbCrLf & " and "
				sql = sql & vbCrLf & "  ( idprogettorendiconto = " & rrcd20.Fields("idprogettorendiconto").Value
				sql = sql & vbCrLf & " ) "
				sql = sql & vbCrLf & "  and ( "
				If Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
					sql = sql & vbCrLf & "  datafattura "
				Else
					If DataRep = False Then
						sql = sql & vbCrLf & "  datatransazione "
					Else
						sql = sql & vbCrLf & "  DataReport "
					End If
				End If
				
				sql = sql & vbCrLf & "  between " & StringaData(DataUltimaTras)
				sql = sql & vbCrLf & "  AND "
				sql = sql & StringaData(Data_Giorno_Precedente)
				sql = sql & vbCrLf & " ) "
				sql = sql & vbCrLf & "  and ("
				If DataRep = True Then
					sql = sql & vbCrLf & "  DataReport "
				Else
					sql = sql & vbCrLf & "  datatransazione "
				End If
				' The month window can run past DataFine, and this extra range filter keeps rows
				' after the requested end untouched.
				sql = sql & vbCrLf & "  between " & StringaData(DataInizio.Text) & " and " & StringaData((DataFine.Text))
				sql = sql & vbCrLf & " ) and "
				sql = sql & vbCrLf & " (idValuta = 1001)"
				EseguiSqlComm(sql)
				
				
				
				
				
				
				sql = " Update " & NomeContabilità & " set  "
				
				' Divides back only the rows of this month's window, mirroring the WHERE clause
				' above.
				sql = sql & vbCrLf & "  TassoCambio = TassoCambio/1000000"
				
				sql = sql & vbCrLf & "  where "
				sql = sql & vbCrLf & " (ReportLocked =0 or ReportLocked is null) "
				sql = sql & vbCrLf & " and "
				sql = sql & vbCrLf & "  ( idprogettorendiconto = " & rrcd20.Fields("idprogettorendiconto").Value
				sql = sql & vbCrLf & " ) "
				sql = sql & vbCrLf & "  and ( "
				If Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
					sql = sql & vbCrLf & "  datafattura "
				Else
					If DataRep = False Then
						sql = sql & vbCrLf & "  datatransazione "
					Else
						sql = sql & vbCrLf & "  DataReport "
					End If
				End If
				sql = sql & vbCrLf & "  between " & StringaData(DataUltimaTras)
				sql = sql & vbCrLf & "  AND "
				sql = sql & StringaData(Data_Giorno_Precedente)
				sql = sql & vbCrLf & " ) "
				sql = sql & vbCrLf & "  and ("
				If DataRep = True Then
					sql = sql & vbCrLf & "  DataReport "
				Else
					sql = sql & vbCrLf & "  datatransazione "
				End If
				sql = sql & vbCrLf & "  between " & StringaData(DataInizio.Text) & " and " & StringaData((DataFine.Text))
				sql = sql & vbCrLf & " ) and "
				
				sql = sql & vbCrLf & " (idValuta = 1001)"
				EseguiSqlComm(sql)
				
				
				' Advances to the first and last day of the next month; DateSerial rolls month 13
				' into January of the following year.
				DataUltimaTras = DateSerial(Year(Data_Giorno_Precedente), Month(Data_Giorno_Precedente) + 1, 1)
				Data_Giorno_Precedente = DateSerial(Year(DataUltimaTras), Month(DataUltimaTras) + 1, 0)
			Loop 
			
			' Progress advances once per project row, not per month.
			Passo_attuale = Passo_attuale + Passi
			If Passo_attuale > ProgressBar1.Maximum Then
				Passo_attuale = ProgressBar1.Maximum
			End If
			ProgressBar1.Value = CInt(Passo_attuale)
			rrcd20.MoveNext()
		End While 
' Shared exit point for every path: it restores the cursor, hides the progress bar and closes
' rrcd20.
AGGIORNABUDGET: 
		
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
		ProgressBar1.Visible = False
		Close_rrcd()
		Exit Sub
		Resume AGGIORNABUDGET
		
' Shows the error and resumes at the statement after the one that failed, inside the month loop.
ERRORE_CONVERSIONE: 
		MsgBox(Err.Description)
		Resume Next
		
	End Sub
End Class
