' Event handlers for a form that launches accounting reports and Excel exports. Each button
' prepares data first, by calling shared routines or running SQL over the module-level connection
' cn, and then opens a report in the database at Percorso_db or fills an Excel sheet. The handlers
' share module-level state (sql, rrcd1, Id_Valuta, C_Sede, C_Stato, C_Donor, Id_Area) rather than
' passing values, so each one resets or fills that state before calling the routine that reads it.
Imports ADODB
Partial Friend Class Avvia_Bilanci
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Sets Id_Valuta to 0 before the next form loads. Hide keeps this form alive instead of
	''' disposing it.
	''' </summary>
	Private Sub Command14_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command14.Click
		Id_Valuta = 0
		LoadForm("preparaMastri_Acces", True)
		Hide()
	End Sub

	''' <summary>
	''' Same pattern as Command14, but it opens the preparaSottoconto form.
	''' </summary>
	Private Sub Command15_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command15.Click
		Id_Valuta = 0
		LoadForm("preparaSottoconto", True)
		Hide()
	End Sub

	''' <summary>
	''' Builds the verification balance for the date range, then opens one of five reports. The
	''' report is picked by the first filter that passes the IsnT check, in the order sede, stato,
	''' donor, area. For example, with both C_Sede and C_Stato set, the Hq variant is shown. CheckCD
	''' switches to the CD routine and the CD report names.
	''' </summary>
	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
		If IsnT(DataInizio.Text) Or IsnT(DataFine.Text) Then
			MsgBox(S_NonCompleto)
			DataInizio.Focus()
		Else
			If IsnT(DataInizio.Text) Or IsnT(DataFine.Text) Then
				MsgBox(S_NonCompleto)
				DataInizio.Focus()
			ElseIf Not IsDate(DataInizio.Text) Then
				DataInizio.Focus()
			ElseIf Not IsDate(DataFine.Text) Then
				DataFine.Focus()
			Else
				' Filters that fail the IsnT check are set to 0 so the routine receives a number.
				If IsnT(C_Sede) Then C_Sede = 0
				If IsnT(C_Progetto) Then C_Progetto = 0
				' CheckState is Unchecked=0, Checked=1, Indeterminate=2. Folding Indeterminate
				' into Unchecked means the CInt below passes only 0 or 1.
				If Check3.CheckState <> System.Windows.Forms.CheckState.Checked Then Check3.CheckState = System.Windows.Forms.CheckState.Unchecked
				Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
				If CheckCD.CheckState <> System.Windows.Forms.CheckState.Checked Then
					StampaBilancioPdCVerificaPro(CStr(DataInizio.Text), CStr(DataFine.Text), C_Progetto, "Euro", C_Sede, CInt(Check3.CheckState), C_Stato, C_Donor, CInt(Check1.CheckState), -1, CInt(Check7.CheckState))

					' Runs after the data routine and before the report opens, so the report reads
					' the freshly built data.
					RefreshLinks()
					If Not IsnT(C_Sede) Then
						AccessReport(Percorso_db, "Bilancio2018PdCVerificaHq", 2)
					ElseIf Not IsnT(C_Stato) Then
						AccessReport(Percorso_db, "Bilancio2018PdCVerificaSt", 2)
					ElseIf Not IsnT(C_Donor) Then
						AccessReport(Percorso_db, "Bilancio2018PdCVerificaDo", 2)
					ElseIf Not IsnT(Id_Area) Then
						AccessReport(Percorso_db, "Bilancio2018PdCVerificaIA", 2)
					Else
						AccessReport(Percorso_db, "Bilancio2018PdCVerifica", 2)
					End If
					Me.Cursor = System.Windows.Forms.Cursors.Default
				Else
					StampaBilancioPdCVerificaProCD(CStr(DataInizio.Text), CStr(DataFine.Text), C_Progetto, "Euro", C_Sede, CInt(Check3.CheckState), C_Stato, C_Donor, CInt(Check1.CheckState), -1, CInt(Check7.CheckState))

					RefreshLinks()
					If Not IsnT(C_Sede) Then
						AccessReport(Percorso_db, "Bilancio2018PdCVerificaHqCD", 2)
					ElseIf Not IsnT(C_Stato) Then
						AccessReport(Percorso_db, "Bilancio2018PdCVerificaStCD", 2)
					ElseIf Not IsnT(C_Donor) Then
						AccessReport(Percorso_db, "Bilancio2018PdCVerificaDoCD", 2)
					ElseIf Not IsnT(Id_Area) Then
						AccessReport(Percorso_db, "Bilancio2018PdCVerificaIACD", 2)
					Else
						AccessReport(Percorso_db, "Bilancio2018PdCVerificaCD", 2)
					End If
				End If
				Me.Cursor = System.Windows.Forms.Cursors.Default
			End If
		End If
	End Sub


	''' <summary>
	''' Loads projects and then refreshes budget values, in that order, with a wait cursor shown
	''' meanwhile.
	''' </summary>
	Private Sub Command35_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command35.Click
		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor


		CaricaProgetti(0)


		AggiornaContiValoreBudget(True, 0)
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub

	Private Sub Command37_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command37.Click
		Dim i As Integer
		Dim NomeFile As String
		EstrazioniParzialiProgetti(0)
		CreaTabelleAnalisiProgettiEuro(0)

		VediValoriEuro()
		On Error GoTo Coderr
		' Adds one row for each project not yet in AnalisiProgettiEuro. The NOT EXISTS check keeps
		' a second run from duplicating IdProgetto. The later update step fills the amounts for
		' these rows.
		sql = "Insert Into AnalisiProgettiEuro"
		sql = sql & vbCrLf & "(IdProgetto "
		sql = sql & vbCrLf & " )"
		sql = sql & vbCrLf & " SELECT     "
		sql = sql & vbCrLf & " ID"
		sql = sql & vbCrLf & "  FROM         "
		sql = sql & vbCrLf & "  progetti "
		sql = sql & vbCrLf & "  WHERE NOT EXISTS "
		sql = sql & vbCrLf & "  (Select IdProgetto from AnalisiProgettiEuro"
		sql = sql & vbCrLf & " where progetti.ID = AnalisiProgettiEuro.idprogetto)"
		cn.Execute(sql)

		AggiornaTabelleAnalisiProgettiEuro(0)

		' Clears the helper views whose names end with NomePc. Resume Next lets a missing view be
		' skipped instead of aborting the export.
		On Error Resume Next
		sql = "drop view VediLocoEuro" & NomePc
		cn.Execute(sql)
		sql = "drop view VediCashLocoEuro" & NomePc
		cn.Execute(sql)
		sql = "drop view VediFornitoriLocoEuro" & NomePc
		cn.Execute(sql)
		sql = "drop view VediAltriLocoEuro" & NomePc
		cn.Execute(sql)
		sql = "drop view VediLocoSalEuro" & NomePc
		cn.Execute(sql)
		cn.Execute("Drop VIEW [VediLocoAltriEuro" & NomePc & "]    ")
		sql = "drop view VediFornitoriPagatiLocoEuro" & NomePc
		cn.Execute(sql)
		sql = "drop view VediExpLocoEuro" & NomePc
		cn.Execute(sql)

		sql = "drop view EstrazioneBudgetImpegnato" & NomePc
		EseguiSqlComm(sql)

		sql = " DROP VIEW EstrazioneFondoApportoOngEuro" & NomePc
		cn.Execute(sql)
		sql = " DROP VIEW EstrazioneFondoApportoTerziEuro" & NomePc
		cn.Execute(sql)
		' Restores the Coderr handler for the Excel part.
		On Error GoTo Coderr

		GetExcel(NomeFolderTemp & "\AnalisiProgetti.xlsx")
		MyXl.Application.Visible = True
		FocusSheet("AnalisiProgetti")

		xlSheet.Range("A1").Activate()

		MyXl.Application.Cells(1, 1).Font.Bold = True

		MyXl.Application.Cells(1, 1).Value = "Analisi Progetti"

		xlSheet.Range("A1").Activate()

		sql = "SELECT TOP (100) PERCENT "
		sql = sql & vbCrLf & "  progetti.TitoloBreve AS Progetto"
		sql = sql & vbCrLf & ", AreeBilanci.Descrizione AS AreaAttività"
		sql = sql & vbCrLf & ", elencosedi.Città AS Sede"
		sql = sql & vbCrLf & ", stati.DescStato AS Stato "
		sql = sql & vbCrLf & ", progetti.IdDateStart "
		sql = sql & vbCrLf & ", progetti.IdDateProroga"
		sql = sql & vbCrLf & ", valute.Descrizione AS Valuta "
		sql = sql & vbCrLf & ", APE.Budget"
		sql = sql & vbCrLf & ", APE.BudgetRevision"
		sql = sql & vbCrLf & ", APE.BudgetRevised"
		sql = sql & vbCrLf & ", APE.TassoBudget"
		sql = sql & vbCrLf & ", APE.BudgetEuro"
		sql = sql & vbCrLf & ", APE.BudgetRevisionEuro"
		sql = sql & vbCrLf & ", APE.BudgetRevisedEuro"
		sql = sql & vbCrLf & ", APE.SpesoEl"
		sql = sql & vbCrLf & ", APE.ImponibileForfait"
		sql = sql & vbCrLf & ", APE.PForfait"
		sql = sql & vbCrLf & ", APE.SpesoForfait"
		sql = sql & vbCrLf & ", APE.PQuotaVal"
		sql = sql & vbCrLf & ", APE.QuotaVal"
		sql = sql & vbCrLf & ", APE.SpesoVal"

		sql = sql & vbCrLf & ", APE.PQuotaTerzi"
		sql = sql & vbCrLf & ", APE.QuotaTerzi"
		sql = sql & vbCrLf & ", APE.SpesoTerzi"

		' Unnamed computed columns: the revised euro budget minus SpesoEl, then minus the forfait
		' base, forfait spending, third-party spending and SpesoVal.
		sql = sql & vbCrLf & ", APE.BudgetRevisedEuro-APE.SpesoEl"
		sql = sql & vbCrLf & ", APE.BudgetRevisedEuro-APE.ImponibileForfait-APE.SpesoForfait-APE.SpesoTerzi-APE.SpesoVal"
		sql = sql & vbCrLf & ", APE.Sent"
		sql = sql & vbCrLf & ", APE.Ricevuto"
		sql = sql & vbCrLf & ", APE.SaldoRicevuti"
		sql = sql & vbCrLf & ", APE.LoanRec"
		sql = sql & vbCrLf & ", APE.LoanSent"
		sql = sql & vbCrLf & ", APE.RimbAOng"
		sql = sql & vbCrLf & ", APE.RimbRicevuti"
		sql = sql & vbCrLf & ", APE.ExpLoco"
		sql = sql & vbCrLf & ", APE.RipartitoLoco"
		sql = sql & vbCrLf & ",         APE.AtDisposal"
		sql = sql & vbCrLf & ", APE.SpesoLoco"
		sql = sql & vbCrLf & ", APE.SpesoLocoCash"
		sql = sql & vbCrLf & ", APE.FornitoriLoco"
		sql = sql & vbCrLf & ", APE.ForLocoDaHQ"
		sql = sql & vbCrLf & ", APE.SpesoLocoOther"
		sql = sql & vbCrLf & ", APE.SpesoLocoDeb"
		sql = sql & vbCrLf & ",         APE.SaldoDisponibileLoco"
		sql = sql & vbCrLf & ", APE.PQuotaong"
		sql = sql & vbCrLf & ", APE.QuotaOng"
		sql = sql & vbCrLf & ",         APE.ExpendituresFromGrants"
		sql = sql & vbCrLf & ", APE.Speso"
		sql = sql & vbCrLf & ", APE.SpesoEl"
		sql = sql & vbCrLf & " , APE.Speso-APE.SpesoEl"
		sql = sql & vbCrLf & ", APE.SpesoLoco"
		sql = sql & vbCrLf & ", APE.SpesoItalia"
		sql = sql & vbCrLf & ", APE.RimbAOng-APE.SpesoItalia"
		sql = sql & vbCrLf & ", APE.Introiti"
		sql = sql & vbCrLf & ", APE.IntroitiLoco"
		sql = sql & vbCrLf & ", APE.PayableToDonor"
		sql = sql & vbCrLf & ", APE.ReceivableFromDonor"
		sql = sql & vbCrLf & ", APE.AdvancedByNgo"
		sql = sql & vbCrLf & " FROM   "
		sql = sql & vbCrLf & " progetti" & "  "
		sql = sql & vbCrLf & " INNER JOIN valute ON valute.Id = progetti.IdValutaReport "
		sql = sql & vbCrLf & " INNER JOIN AnalisiProgettiEuro APE ON progetti.ID = APE.IdProgetto "
		sql = sql & vbCrLf & " INNER Join progettitermine ON progetti.ID = progettitermine.ID "
		sql = sql & vbCrLf & " INNER JOIN stati ON progettitermine.IDstato = stati.IdStato "
		sql = sql & vbCrLf & " INNER JOIN  elencosedi ON progetti.IdSede = elencosedi.IdSede "
		' Inner joins drop any project lacking a valuta, progettitermine, stato, sede or area row,
		' so those projects are not exported.
		sql = sql & vbCrLf & " INNER JOIN AreaBilProgetti ON APE.IdProgetto = AreaBilProgetti.Idprogetto "
		sql = sql & vbCrLf & " INNER JOIN AreeBilanci ON AreaBilProgetti.IdAreaBil = AreeBilanci.IdAreaBil"
		sql = sql & vbCrLf & " ORDER BY "
		sql = sql & vbCrLf & " Progetto"
		sql = sql & vbCrLf & " , AreaAttività"
		sql = sql & vbCrLf & " , Sede"
		sql = sql & vbCrLf & " , progetti.IdDateStart"
		sql = sql & vbCrLf & " , progetti.IdDateProroga"
		sql = sql & vbCrLf & " , Stato"
		' Data lands from A5 down. Rows 1 to 4 hold the title and headers.
		ExportRsetInXls("A5", sql)
		NomeFile = Me.Name
		' Reopens the same query only to read its column names into row 4. Excel columns are
		' 1-based, hence i + 1.
		rrcd1.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		For i = 0 To rrcd1.Fields.Count - 1
			MyXl.Application.Cells(4, i + 1).Value = rrcd1.Fields.Item(i).Name
		Next
		rrcd1.Close()
		NomeFile = "AnalisiProgetti"
		SalvaXls(NomeFile)
		Exit Sub
Coderr:
		MsgBox(Err.Description)
		Resume Next
	End Sub

	Private Sub Command38_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command38.Click
		CreaVistaSaldiLiquidi()
		AccessReport(Percorso_db, "EstrazioneSaldiCassa", 2)
	End Sub

	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		Close()
	End Sub

	''' <summary>
	''' Asks for a year, builds the balance attachment data for it, and computes opening, increase
	''' and decrease values row by row for each group. It then opens the BilanciVerificaAllegati
	''' report. Every error in this handler is ignored.
	''' </summary>
	Private Sub Command48_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command48.Click
		Dim CampoApert As ADODB.Field
		Dim CampoIncrem As ADODB.Field
		Dim CampoIdGruppo As ADODB.Field
		Dim CampoAnno As ADODB.Field
		Dim CampoDecr As ADODB.Field

		On Error Resume Next
		Anno = InputBox("Progetti movimentati nell'Anno", "Anno", Year(Today))
		' Only a non-numeric answer that also fails the IsnT check stops the procedure.
		If IsNumeric(Anno) = False And Not IsnT(Anno) Then Exit Sub
		Id_Valuta = 0 '---------------- Euro
		CreaVistaAllegatiBilancio((Anno))
		rrcd1.Open("EstrazioneAllegatiBilancioPC", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		' With errors ignored, a failed Open leaves the recordset closed, and this check stops the
		' loop from running on it.
		If rrcd1.State <> ObjectStateEnum.adStateOpen Then Exit Sub
		If rrcd1.EOF = False Then
			ProgressBar1.Visible = True
			' Moves to the end before reading RecordCount, then back to the first row. Each row
			' advances the bar by Maximum / RecordCount. For example, with a Maximum of 10000 and
			' 400 rows, the step is 25.
			rrcd1.MoveLast()
			Passi = ProgressBar1.Maximum / rrcd1.RecordCount
			Passo_attuale = Passi
			ProgressBar1.Value = Passi
			rrcd1.MoveFirst()
		End If
		Do While rrcd1.EOF = False

			CampoApert = rrcd1.Fields.Item("Aperture")
			CampoIdGruppo = rrcd1.Fields.Item("IdGruppo")
			CampoAnno = rrcd1.Fields.Item("Anno")
			' Each of the three values is computed from the row's IdGruppo and Anno.
			CampoApert.Value = F_AperturePc(CampoIdGruppo.Value, CampoAnno.Value)

			CampoIncrem = rrcd1.Fields.Item("Incrementi")
			CampoIdGruppo = rrcd1.Fields.Item("IdGruppo")
			CampoAnno = rrcd1.Fields.Item("Anno")
			CampoIncrem.Value = F_IncrementiPc(CampoIdGruppo.Value, CampoAnno.Value)

			CampoDecr = rrcd1.Fields.Item("Decrementi")
			CampoIdGruppo = rrcd1.Fields.Item("IdGruppo")
			CampoAnno = rrcd1.Fields.Item("Anno")
			CampoDecr.Value = F_DecrementiPc(CampoIdGruppo.Value, CampoAnno.Value)
			' Writes the three computed fields back to the row before moving on.
			rrcd1.Update()
			Passo_attuale = Passo_attuale + Passi
			' The accumulated steps can pass 10000, so they are capped there before being assigned
			' to the bar.
			If Passo_attuale > 10000 Then Passo_attuale = 10000
			ProgressBar1.Value = CInt(Passo_attuale)
			rrcd1.MoveNext()
		Loop
		ProgressBar1.Visible = False
		rrcd1.Close()

		' Called after rrcd1 is closed and before the report opens, matching the order used in
		' Command3.
		RefreshLinks()

		Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
		AccessReport(Percorso_db, "BilancioVerificaAllegati", 2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
End Class
