' Builds the data for the VAT register print from the transactions in rrcd0 and then opens an
' Access report on it. StampaMdb writes two rows per transaction into stampaIva. StampaMdbNew
' writes one heading row per transaction into stampaIvaOr, lets the Sub_ family add one row per
' rate and kind of amount through Sub_RigheIva, and then numbers the pages in a second pass. All
' of them share the form-level counters Progressivo, Riga and Pagina, the invoice-change state
' MemoryFattura and accredito, and the recordsets rrcd0 and rrcd1. CheckIntra_Click keeps the
' Intra box in line with the chosen VAT section.
Imports System.Management
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Partial Class I_Iva_stamparegistri
	Inherits System.Windows.Forms.Form

	'__________________________________________________________________________________
	'                                stampa registro Iva orizzontale modalita Mdb
	'__________________________________________________________________________________
	Private Sub StampaMdb()

		' Progressivo carries over from an earlier print unless it is empty; Pulisci sets it back
		' to 0 so numbering restarts at 1.
		If IsNt(Progressivo) Then
			Progressivo = 0
		End If
		Riga = 2
		Col = 1
		MemoryFattura = 0
		Progressivo = Progressivo
		' rrcd0 must already be open on at least one record, since reading a field at EOF raises
		' an ADO error.
		MemoryFattura = rrcd0!NumeroFattura
		memorydatafattura = rrcd0!DataFattura

		rrcd1.Open("stampaIva", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

		Riga = 0

		Intesta_PaginaMdb()

		accredito = False

		Do While Not rrcd0.EOF

			' Runs only when the invoice number changes, before the new record's rows are written,
			' so Stampa_fatturaMdb still sees the previous invoice; the credit flag is cleared so
			' it does not carry over.
			If Not MemoryFattura = rrcd0!NumeroFattura Then
				Stampa_fatturaMdb()
				accredito = False
			End If
			' A record with no contact writes no rows, but Carica_Fattura below still runs for it.
			If Not IsNt(rrcd0!idContatto) Then
				' Any R in tipoiva marks a credit note, and its invoice number is printed with "
				' R" after it, so invoice 125 becomes "125 R".
				If rrcd0!tipoiva Like ("*R*") Then
					accredito = True
				End If

				MemoryFattura = rrcd0!NumeroFattura
				Progressivo += 1
				Riga += 1
				' The page limit is 60 rows minus MaxArray rounded half up; with MaxArray 4.6,
				' Int(5.1) gives 5, so a new page starts once Riga passes 55.
				If Riga > 60 - Int(MaxArray + 0.5) Then
					Intesta_PaginaMdb()
				End If

				With rrcd1
					.AddNew()
					.Fields("Pagina").Value = Pagina
					.Fields("Progressivo").Value = Progressivo
					.Fields("Riga").Value = Riga
					.Fields("DataReg").Value = FormatDateTime(rrcd0!dataTransazione, DateFormat.ShortDate)
					' Name and VAT number are cut to 255 and 250 characters to fit the table
					' columns.
					.Fields("nome").Value = Mid(nome, 1, 255)
					.Fields("PIva").Value = Strings.Left(PIva, 250)
					.Fields("NumeroFattura").Value = rrcd0!NumeroFattura
					If accredito Then
						.Fields("NumeroFattura").Value = rrcd0!NumeroFattura & " R"
					End If
					NumeroFattura = rrcd0!NumeroFattura
					.Fields("descrizione").Value = rrcd0!nomesocietà
					.Update()
				End With

				If Riga > 60 - Int(MaxArray + 0.5) Then
					Intesta_PaginaMdb()
				End If

				Riga += 1
				With rrcd1
					.AddNew()
					.Fields("Pagina").Value = Pagina
					.Fields("Progressivo").Value = Progressivo
					.Fields("Riga").Value = Riga
					.Fields("nome").Value = Mid(nome, 1, 255)
					.Fields("PIva").Value = Strings.Left(PIva, 250)
					.Fields("DataReg").Value = FormatDateTime(rrcd0.Fields("dataTransazione").Value, DateFormat.ShortDate)
					dataTransazione = FormatDateTime(rrcd0!dataTransazione, DateFormat.ShortDate)
					.Fields("NumeroFattura").Value = rrcd0!NumeroFattura
					If accredito Then
						.Fields("NumeroFattura").Value = rrcd0!NumeroFattura & " R"
					End If
					NumeroFattura = rrcd0!NumeroFattura
					.Fields("descrizione").Value = "N.Fatt."
					' Builds "N.Fatt." followed by the purchase invoice number, " del " and the
					' invoice date, for example "N.Fatt.45 del " and then the date.
					.Fields("descrizione").Value = .Fields("descrizione").Value & rrcd0!NumerofatturaAcquisto
					.Fields("descrizione").Value = .Fields("descrizione").Value & " del " & rrcd0!DataFattura

					' For a register of type C, the invoice text is replaced by "Corrisp." plus
					' two spaces and the date.
					If C_TipoIva = "C" Then
						.Fields("descrizione").Value = "Corrisp."
						.Fields("descrizione").Value = .Fields("descrizione").Value & "  " & rrcd0!DataFattura
						.Fields("DataReg").Value = FormatDateTime(rrcd0!dataTransazione, DateFormat.ShortDate)

					End If

					' After Update the new row stays current, so the second Update below writes
					' QuotaDeduzione into the same row.
					.Update()

					' Sales registers count deposits minus withdrawals, and every other type
					' counts the reverse. A deposit of 100 adds 100 to both running sums for V and
					' -100 for the others.
					If C_TipoIva = "V" Then
						.Fields("QuotaDeduzione").Value = FormatNumber(rrcd0!eurodepositi - rrcd0!europrelievi, 2)
						PImpArray(1) = PImpArray(1) + rrcd0!eurodepositi - rrcd0!europrelievi
						TImpArray(1) = TImpArray(1) + rrcd0!eurodepositi - rrcd0!europrelievi

					Else
						.Fields("QuotaDeduzione").Value = FormatNumber(rrcd0!europrelievi - rrcd0!eurodepositi, 2)
						PImpArray(1) = PImpArray(1) + rrcd0!europrelievi - rrcd0!eurodepositi
						TImpArray(1) = TImpArray(1) + rrcd0!europrelievi - rrcd0!eurodepositi

					End If
					.Update()
				End With

			End If
			Carica_Fattura()

			rrcd0.MoveNext()

		Loop

		rrcd1.Close()

		' Stampa_fatturaMdb and Stampa_totaliMdb each get a freshly opened recordset on stampaIva.
		rrcd1.Open("stampaIva", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

		' The loop calls Stampa_fatturaMdb only on a change of invoice, so the last invoice is
		' handled here.
		Stampa_fatturaMdb()

		rrcd1.Close()

		rrcd1.Open("stampaIva", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

		Stampa_totaliMdb()

		rrcd1.Close()

		Stringa = "A1:I" & Riga & Chr(34)

		With CommonDialog1
			' The report runs only after stampaIva has been filled and closed.
			AccessReport(Percorso_db, "StampaRegistroIva", 2)

			On Error Resume Next

		End With
		Cursor.Current = Cursors.Default

		Close_rrcd()
		Exit Sub
Errore_MDB_StampaFatture:
		MsgBox(Err.Number & " " & Err.Description)

		Close_rrcd()

	End Sub

	Private Sub StampaMdbNew()

		' The bar moves by Maximum / RecordCount per record; with a Maximum of 100 and 400
		' records, each step is 0.25.
		Dim PercProgress As Double = 0
		Dim SvaluePercProgress As Double = 0

		If IsNt(Progressivo) Then
			Progressivo = 0
		End If
		Riga = 2
		Col = 1
		MemoryFattura = 0

		Progressivo = Progressivo
		MemoryFattura = rrcd0!NumeroFattura
		memorydatafattura = rrcd0!DataFattura

		Apri_SCTemp()

		rrcd1.Open("stampaIvaOr", cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

		Riga = 0

		Intesta_PaginaMdb()

		accredito = False

		If Not rrcd0.EOF Then
			' Moves to the last record before reading RecordCount so the count covers the whole
			' set, then moves back to the first record for the loop.
			rrcd0.MoveLast()
			PercProgress = 0
			SvaluePercProgress = 0
			SvaluePercProgress = ProgressBar1.Maximum / rrcd0.RecordCount

			rrcd0.MoveFirst()
			ProgressBar1.Visible = True
		End If

		Do While Not rrcd0.EOF

			If Not MemoryFattura = rrcd0!NumeroFattura Then
				Stampa_fatturaMdb()
				accredito = False
			End If
			If Not IsNt(rrcd0!idContatto) Then
				If rrcd0!tipoiva Like ("*R*") Then
					accredito = True
				End If

				MemoryFattura = rrcd0!NumeroFattura
				Progressivo += 1
				' Riga goes up twice per transaction in this layout; page breaks are worked out
				' later from row order instead.
				Riga += 1

				With rrcd1
					Riga += 1
					If Progressivo = 14 Then
					End If
					.AddNew()
					.Fields("Pagina").Value = Pagina
					.Fields("Progressivo").Value = Progressivo
					.Fields("Riga").Value = Riga
					.Fields("DataReg").Value = FormatDateTime(rrcd0.Fields("dataTransazione").Value, DateFormat.ShortDate)
					.Fields("nome").Value = Mid(nome, 1, 255)
					.Fields("PIva").Value = Strings.Left(PIva, 250)
					.Fields("NumeroFattura").Value = rrcd0.Fields("NumeroFattura").Value
					If accredito Then
						.Fields("NumeroFattura").Value = rrcd0!NumeroFattura & " R"
					End If
					NumeroFattura = rrcd0.Fields("NumeroFattura").Value
					.Fields("descrizione").Value = rrcd0.Fields("nomesocietà").Value
					.Fields("IdValuta").Value = rrcd0.Fields("IdValuta").Value

					On Error Resume Next

					' The description is the company name with "N.Fatt.", a space, the purchase
					' number, " del " and the invoice date added after it.
					.Fields("descrizione").Value = .Fields("descrizione").Value & "N.Fatt."
					.Fields("descrizione").Value = .Fields("descrizione").Value & " " & rrcd0!NumerofatturaAcquisto
					.Fields("descrizione").Value = .Fields("descrizione").Value & " del " & rrcd0!DataFattura

					.Fields("DataReg").Value = FormatDateTime(rrcd0!dataTransazione, DateFormat.ShortDate)
					dataTransazione = FormatDateTime(rrcd0!dataTransazione, DateFormat.ShortDate)
					.Fields("NumeroFattura").Value = rrcd0!NumeroFattura
					If accredito Then
						.Fields("NumeroFattura").Value = rrcd0!NumeroFattura & " R"
					End If

					' Here the A type takes withdrawals minus deposits, so a purchase with a
					' withdrawal of 122 and no deposit gives a Tfattura of 122.
					If C_TipoIva = "A" Then
						.Fields("Tfattura").Value = rrcd0!europrelievi - rrcd0!eurodepositi
					Else
						.Fields("Tfattura").Value = rrcd0!eurodepositi - rrcd0!europrelievi

					End If

					NumeroFattura = rrcd0.Fields("NumeroFattura").Value


					.Update()

					' Each call adds amount rows under the same Progressivo as the heading row
					' just saved. Sub_IvaParzDed looks for rows whose ImponibileEuro is already
					' set at the same rate, so it must come after Sub_ParzDed, or its amounts
					' would go on new rows.
					Sub_Imponibile(rrcd0!SezIva, rrcd0!tipoiva, rrcd0!numerotransazione, Progressivo, Pagina)

					Sub_NonImponibile(rrcd0!SezIva, rrcd0!tipoiva, rrcd0!numerotransazione, Progressivo, Pagina)

					Sub_Esente(rrcd0!SezIva, rrcd0!tipoiva, rrcd0!numerotransazione, Progressivo, Pagina)

					Sub_Escluso(rrcd0!SezIva, rrcd0!tipoiva, rrcd0!numerotransazione, Progressivo, Pagina)

					Sub_NonDed(rrcd0!SezIva, rrcd0!tipoiva, rrcd0!numerotransazione, Progressivo, Pagina)

					Sub_ParzDed(rrcd0!SezIva, rrcd0!tipoiva, rrcd0!numerotransazione, Progressivo, Pagina)

					Sub_IvaParzDed(rrcd0!SezIva, rrcd0!tipoiva, rrcd0!numerotransazione, Progressivo, Pagina)

					Sub_IvaNonDed(rrcd0!SezIva, rrcd0!tipoiva, rrcd0!numerotransazione, Progressivo, Pagina)

					Sub_IvaDed(rrcd0!SezIva, rrcd0!tipoiva, rrcd0!numerotransazione, Progressivo, Pagina)

				End With

			End If
			' Wraps back to 0 before the value would pass Maximum, because a ProgressBar rejects a
			' Value above its Maximum.
			If PercProgress + SvaluePercProgress > ProgressBar1.Maximum Then
				PercProgress = 0
			End If
			PercProgress = PercProgress + SvaluePercProgress
			ProgressBar1.Value = PercProgress
			rrcd0.MoveNext()

		Loop


		' The source transactions are closed here so rrcd0 can be reused for the page pass over
		' stampaIvaOr.
		rrcd0.Close()

		rrcd1.Close()


		Apri_SCTemp()

		rrcd0.Open("stampaIvaOr", cn_temp, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

		Riga = 0
		' Page numbers continue from PaginaPrima.
		Pagina = PaginaPrima + 1

		If Not rrcd0.EOF Then
			rrcd0.MoveLast()
			PercProgress = 0
			SvaluePercProgress = 0
			SvaluePercProgress = ProgressBar1.Maximum / rrcd0.RecordCount

			rrcd0.MoveFirst()
			ProgressBar1.Visible = True
		End If

		Do While Not rrcd0.EOF
			Riga += 1
			' Gives 19 rows per page in the order the table is opened. With PaginaPrima 10, rows 1
			' to 19 get page 11 and row 20 starts page 12.
			If Riga > 19 Then
				Riga = 1
				Pagina += 1
			End If
			rrcd0.Fields("Pagina").Value = Pagina
			rrcd0.Update()
			If PercProgress + SvaluePercProgress > ProgressBar1.Maximum Then
				PercProgress = 0
			End If
			PercProgress = PercProgress + SvaluePercProgress
			ProgressBar1.Value = PercProgress

			rrcd0.MoveNext()

		Loop

		Close_rrcd()

		ProgressBar1.Visible = False

		' The horizontal report reads stampaIvaOr after every row has its page number.
		AccessReport(Percorso_db, "StampaRegistroIvaOR", 2)

		Close_rrcd()
		Exit Sub
Errore_MDB_StampaFatture:
		MsgBox(Err.Number & " " & Err.Description)

		Close_rrcd()

	End Sub


	Private Sub CheckIntra_Click(sender As Object, e As EventArgs) Handles CheckIntra.Click

		' Intra applies only to sales registers; for any other type the box is cleared straight
		' away.
		If Combo4.Text <> "V" Then
			CheckIntra.CheckState = CheckState.Unchecked
			Exit Sub
		End If

		If IsNt(C_Sezionale_Iva) Then
			Exit Sub
		End If

		With rrcd1
			sql = "Select * from IvaSezionale where id=" & C_Sezionale_Iva
			.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			' If no section row is found, the box keeps whatever state the click gave it;
			' otherwise a non-zero Intra value checks it and zero clears it.
			If Not .EOF Then
				If Not .Fields("Intra").Value = 0 Then

					If Combo4.Text = "V" Then
						CheckIntra.CheckState = CheckState.Checked

					End If
				Else
					CheckIntra.CheckState = CheckState.Unchecked
				End If
			End If
			.Close()
		End With

		Mese.Focus()

	End Sub

	''' <summary>
	''' The taxable amounts of transaction numerotransazione whose VAT is not deductible (view
	''' EstraiIvaNonDeducibile) go to ImponibileNDEuro, where Sub_IvaNonDed finds them.
	''' </summary>
	Private Sub Sub_NonDed(ByRef SezIva As Integer, ByRef tipoiva As String, ByRef numerotransazione As String, ByRef Progressivo As Integer, ByRef Pagina As Double)
		Sub_RigheIva("EstraiIvaNonDeducibile", "ImponibileNDEuro", "", SezIva, tipoiva, numerotransazione, Progressivo, Pagina)
	End Sub

	''' <summary>
	''' The taxable amounts whose VAT is deductible in part (view EstraiIvaParzDeducibile) go to
	''' ImponibileEuro with their deduction share.
	''' </summary>
	Private Sub Sub_ParzDed(ByRef SezIva As Integer, ByRef tipoiva As String, ByRef numerotransazione As String, ByRef Progressivo As Integer, ByRef Pagina As Double)
		Sub_RigheIva("EstraiIvaParzDeducibile", "ImponibileEuro", "", SezIva, tipoiva, numerotransazione, Progressivo, Pagina)
	End Sub

	''' <summary>
	''' The deductible share of a partly deductible VAT (view EstraiTotIvaParzDeducibile) goes to
	''' IvaDeducibile on a row that holds a taxable amount at the same rate.
	''' </summary>
	Private Sub Sub_IvaParzDed(ByRef SezIva As Integer, ByRef tipoiva As String, ByRef numerotransazione As String, ByRef Progressivo As Integer, ByRef Pagina As Double)
		Sub_RigheIva("EstraiTotIvaParzDeducibile", "IvaDeducibile", "ImponibileEuro", SezIva, tipoiva, numerotransazione, Progressivo, Pagina)
	End Sub

	''' <summary>
	''' Writes the euro totals per rate and deduction share of one transaction, read from the view
	''' Vista, into column Colonna of StampaIvaOr under Progressivo, as ElenchiIva's Sub_Imponibile
	''' and Sub_IvaDed do for the other kinds: each total goes on the first row of the group whose
	''' Colonna is still empty (with ConImponibile, one that holds that column at the same rate), or
	''' on a new row. rrcd1 is left open on the group, as those subs leave it.
	''' </summary>
	Private Sub Sub_RigheIva(ByVal Vista As String, ByVal Colonna As String, ByVal ConImponibile As String, ByRef SezIva As Integer, ByRef tipoiva As String, ByRef numerotransazione As String, ByRef Progressivo As Integer, ByRef Pagina As Double)
		Dim K As New ADODB.Recordset
		Dim Cmd As New ADODB.Command
		Dim S As String
		' A register whose type holds an A takes deposits minus withdrawals, as Sub_Imponibile does.
		If LCase(tipoiva) Like "*a*" Then
			S = "select sum(eurodepositi-europrelievi) as Importo, Aliquota, QuotaDeduzione FROM "
		Else
			S = "select sum(europrelievi-eurodepositi) as Importo, Aliquota, QuotaDeduzione FROM "
		End If
		Cmd.ActiveConnection = cn
		' One K row per pair of rate and deduction share, ordered by rate.
		Cmd.CommandText = S & Vista & " where SezIva = ? and tipoiva = ? and numerotransazione = ? group By Aliquota, QuotaDeduzione order by Aliquota"
		' Parameters are bound by position to the three question marks. Val turns a transaction
		' number of "123" into 123, and a number with no leading digits into 0.
		Cmd.Parameters.Append(Cmd.CreateParameter("SezIva", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamInput, 0, SezIva))
		' Keeps the declared size at least 1 even when tipoiva is empty.
		Cmd.Parameters.Append(Cmd.CreateParameter("TipoIva", ADODB.DataTypeEnum.adVarWChar, ADODB.ParameterDirectionEnum.adParamInput, Math.Max(1, Len(tipoiva)), tipoiva))
		Cmd.Parameters.Append(Cmd.CreateParameter("Transazione", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamInput, 0, Val(numerotransazione)))
		K.Open(Cmd, , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockReadOnly)
		Do While Not K.EOF
			' The target query runs again for each K row. The previous Update filled Colonna, so
			' that row no longer matches "is null". With rates 10 and 22 and one empty row, 10
			' fills that row and 22 gets a new one.
			rrcd1.Close()
			Cmd = New ADODB.Command
			Cmd.ActiveConnection = cn_temp
			S = "Select * FROM StampaIvaOr where progressivo = ? and " & Colonna & " is null"
			Cmd.Parameters.Append(Cmd.CreateParameter("Progressivo", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamInput, 0, Progressivo))
			If ConImponibile <> "" Then
				S = S & " and not " & ConImponibile & " is null and aliquota = ?"
				Cmd.Parameters.Append(Cmd.CreateParameter("Aliquota", ADODB.DataTypeEnum.adDouble, ADODB.ParameterDirectionEnum.adParamInput, 0, K.Fields("Aliquota").Value))
			End If
			Cmd.CommandText = S & " Order by id"
			rrcd1.Open(Cmd, , ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			If rrcd1.EOF Then
				' A new row gets only Pagina and Progressivo; the amount, rate and share are set
				' just below for both new and found rows.
				rrcd1.AddNew()
				rrcd1.Fields("Pagina").Value = Pagina
				rrcd1.Fields("Progressivo").Value = Progressivo
			End If
			rrcd1.Fields(Colonna).Value = K.Fields("Importo").Value
			rrcd1.Fields("Aliquota").Value = K.Fields("Aliquota").Value
			rrcd1.Fields("QuotaDeduzione").Value = K.Fields("QuotaDeduzione").Value
			rrcd1.Update()
			K.MoveNext()
		Loop
		K.Close()
	End Sub

	''' <summary>
	''' Clears what an earlier print left before a new one: the running sequence number and the
	''' progress bar.
	''' </summary>
	Private Sub Pulisci()
		' With Progressivo at 0, the next print numbers its transactions from 1.
		Progressivo = 0
		ProgressBar1.Value = 0
	End Sub

End Class
