' Windows form that builds and prints the bookkeeping journal for a date range. On load it reads
' the contatorePD counters and proposes a start date one day after the last definitive print. It
' also reads the company name from datiazienda. CaricaLgg rebuilds the StampaLgg work table from
' the PartitaDoppia rows in the range. It then walks that table row by row, setting line, page,
' progressive number and running totals, and writes a carry-forward row every 40 lines before the
' Access report opens. With the definitive box checked, the run starts from the stored counters
' and writes the new totals, last page, progressive number and end date back to contatorePD.
Imports ADODB
Friend Class Lgg_stamparegistri
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Company name stamped into every StampaLgg row. Intesta_PaginaMdb fills it during Load, so it
	''' is set before any run of CaricaLgg.
	''' </summary>
	Dim NomeAziendaRegistro As String
	Dim PIva As String
	Dim Valore_Data As String
	Dim DataComodo As Date
	''' <summary>
	''' Progress bar state: Passi is the amount added per processed record and Passo_attuale is the
	''' current bar position.
	''' </summary>
	Dim Passo_attuale, Passi As Double
	''' <summary>
	''' Reads the name column from the first datiazienda row, if there is one, and cleans it through
	''' Controlla_stringa_spazio. With an empty table, NomeAziendaRegistro keeps its previous value.
	''' </summary>
	Private Sub Intesta_PaginaMdb()

		TblInput = "select * from datiazienda"
		rrcd10.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		If rrcd10.EOF = False Then
			NomeAziendaRegistro = rrcd10("nome").Value
			NomeAziendaRegistro = Controlla_stringa_spazio(NomeAziendaRegistro)
		End If
		rrcd10.Close()
	End Sub

	''' <summary>
	''' Line number within the current journal page. CaricaLgg and Stampa_totali both change it, and
	''' a page break happens when it reaches 40.
	''' </summary>
	Dim C_rig As Double = 0
	Private Sub Stampa()
	End Sub


	Private Sub VerificaData()
	End Sub


	Private Sub Check1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.Click
		Command6.Focus()
	End Sub


	Private Sub Check1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.Enter

		VerificaData()

	End Sub


	Private Sub Check1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Check1.Leave

		VerificaData()

	End Sub




	''' <summary>
	''' Resets the journal counters in contatorePD after a confirmation. A second question decides
	''' whether the last printed date is also rolled back, so that the last year can be reprinted.
	''' If the table is empty, a new counter row is added.
	''' </summary>
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		ITA = "Azzero i contatori ? " : ENG = "Should empty counter?" : ESP = "Debería vaciar contador??" : POR = "Deve esvaziar contador?" : FRA = "Devrait vider comptoir?"
		If MsgBox(S_Ask(), MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
			TblInput3 = "contatorePD"
			rrcd20.Open(TblInput3, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			If rrcd20.EOF = False Then
				rrcd20.MoveFirst()
			Else
				rrcd20.AddNew()
			End If
			' Moves the date back to 31 December of the year before the stored date, so a last
			' date in year Y becomes the end of Y-1. If the stored date is not set, DataComodo
			' keeps whatever value it already held.
			If Not IsNothing.IsNt(rrcd20("ultimadatalgg").Value) Then DataComodo = DateSerial(Year(rrcd20("ultimadatalgg").Value) - 1, 12, 31)
			ITA = "Modifico anche la data " & rrcd20("ultimadatalgg").Value & " per ristampare l'ultimo anno stampato?" : ENG = "The date " & rrcd20("ultimadatalgg").Value & " also?" : ESP = "Fecha " & rrcd20("ultimadatalgg").Value & " tambien?" : POR = "A data " & rrcd20("ultimadatalgg").Value & " também?" : FRA = "La date " & rrcd20("ultimadatalgg").Value & " aussi?"
			If MsgBox(S_Ask(), MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then rrcd20("ultimadatalgg").Value = DataComodo
			' Page, progressive number and both running totals go to zero, so the next definitive
			' run numbers from the start.
			rrcd20("UltimaPaginaLgg").Value = 0
			rrcd20("UltimoProgrLgg").Value = 0
			rrcd20("TotaleDare").Value = 0
			rrcd20("TotaleAvere").Value = 0
			rrcd20.Update()
			Close_rrcd()
			' Clears the definitive flag so the reset is not followed straight away by a
			' definitive print that uses stale form state.
			Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
		End If
	End Sub
	''' <summary>
	''' Reprints the current contents of StampaLgg without recomputing them. It shows whatever the
	''' last CaricaLgg run left in the table.
	''' </summary>
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		Cursor = System.Windows.Forms.Cursors.AppStarting
		AccessReport(Percorso_db, "Stampalgg", 2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub


	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		CaricaLgg()
		AccessReport(Percorso_db, "StampalggBis", 2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Cursor = System.Windows.Forms.Cursors.Default
	End Sub

	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		Me.Close()
	End Sub

	Private Sub Stampa_totali()
		On Error GoTo L0
		C_rig += 1 : ProgressivoPagina += 1 : Pagina = ProgressivoPagina : C_rig = 1

		sql = "INSERT INTO StampaLgg ("
		sql += vbCrLf & " Riga"
		sql += vbCrLf & "  ,Pagina"
		sql += vbCrLf & "  ,Azienda"
		sql += vbCrLf & "  ,descrizione"
		sql += vbCrLf & "  ,Dare"
		sql += vbCrLf & "  ,Avere"
		sql += vbCrLf & ")"
		sql += vbCrLf & "VALUES ("
		sql += vbCrLf & C_rig
		sql += vbCrLf & " , " & Pagina
		sql += vbCrLf & " , '" & Replace(NomeAziendaRegistro, "'", "''") & "'"
		sql += vbCrLf & " , '" & "Riporto pagina precedente" & "'"
		' Converting a Double to String follows the current culture, which may use a comma decimal
		' separator. SQL needs a dot, so 1234,5 becomes 1234.5.
		Dim puntodare As String = RiportoDare
		puntodare = Replace(puntodare, ",", ".")
		sql += vbCrLf & " , " & puntodare
		Dim puntoAvere As String = RiportoAvere
		puntoAvere = Replace(puntoAvere, ",", ".")
		sql += vbCrLf & " , " & puntoAvere


		sql += vbCrLf & ")"

		cn.Execute(sql)

		C_rig = 3
		rrcd5.Fields("azienda").Value = NomeAziendaRegistro
		rrcd5("Pagina").Value = Pagina
		rrcd5("Riga").Value = C_rig

		rrcd5.Update()
		Exit Sub
' Shows the error, saves the SQL text through SalvaInTxtComando, then carries on with the
' statement after the one that failed.
L0:
		MsgBox(Err.Description)
		SalvaInTxtComando(sql) : Resume Next
	End Sub
	''' <summary>
	''' Appends three closing rows to rrcd5, which must already be open: an empty line at Righe, the
	''' page's partial carry at Righe+1 and the running total at Righe+2. Page carries are zeroed
	''' after they are written.
	''' </summary>
	Private Sub Stampa_totali_UltimaPagina()

		rrcd5.AddNew()
		rrcd5.Fields("azienda").Value = NomeAziendaRegistro
		rrcd5("Pagina").Value = Pagina
		rrcd5("Riga").Value = Righe
		rrcd5.Update()

		rrcd5.AddNew()
		rrcd5.Fields("azienda").Value = NomeAziendaRegistro
		rrcd5("Pagina").Value = Pagina
		rrcd5("Riga").Value = Righe + 1
		rrcd5("descrizione").Value = "Riporti parziali Pagina"
		rrcd5("dare").Value = RiportoDare
		rrcd5("avere").Value = RiportoAvere
		RiportoDare = 0
		RiportoAvere = 0
		rrcd5.Update()


		rrcd5.AddNew()
		rrcd5.Fields("azienda").Value = NomeAziendaRegistro
		rrcd5("Pagina").Value = Pagina
		rrcd5("Riga").Value = Righe + 2
		rrcd5("descrizione").Value = "Totale Progressivo"
		rrcd5("dare").Value = TotaleDare
		rrcd5("avere").Value = TotaleAvere

		rrcd5.Update()
	End Sub

	''' <summary>
	''' Rebuilds StampaLgg through CaricaLgg and then opens the Stampalgg report on it.
	''' </summary>
	Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
		CaricaLgg()
		AccessReport(Percorso_db, "Stampalgg", 2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub

	''' <summary>
	''' Run totals shared by CaricaLgg and the page-break routines. TotaleDare/TotaleAvere are
	''' progressive across pages, while RiportoDare/RiportoAvere are reset at each page break.
	''' </summary>
	Dim ProgressivoPagina, Pagina, TotaleAvere, TotaleDare, Righe As Double
	Dim RDare, RiportoDare, RiportoAvere, RAvere As Double
	''' <summary>
	''' Rebuilds the journal work table. It drops and recreates StampaLgg, copies the period's
	''' entries into it in date order, and then numbers lines, pages and progressives in one pass
	''' through the rows. Every counter is zeroed at the start, so each call is independent of
	''' earlier runs unless the definitive flag loads stored values.
	''' </summary>
	Private Sub CaricaLgg()
		On Error GoTo L0
		ProgressivoPagina = 0
		Pagina = 0
		TotaleAvere = 0
		TotaleDare = 0
		RiportoDare = 0
		RiportoAvere = 0
		Dim pass2 As Integer = 0
		' Starts as "0" so that the first row's NumeroPn differs from it and opens progressive
		' number 1.
		Dim PnEstratto0 As String = 0
		Righe = 0


		' The table is recreated on every run, so reports only ever see the current period.
		sql = "drop TABLE [StampaLgg] "
		EseguiSqlComm(sql)


		sql = "CREATE TABLE [StampaLgg] ("
		sql += vbCrLf & "  [ID] [int] IDENTITY (1, 1) NOT NULL ,"
		sql += vbCrLf & "  [Pagina] [int] NULL ,"
		sql += vbCrLf & "  [Riga] [int] NULL ,"
		sql += vbCrLf & "  [Progressivo] [int] NULL ,"
		sql += vbCrLf & "  [DataReg] [datetime] NULL ,"
		sql += vbCrLf & "  [DataFattura] [datetime] NULL ,"
		sql += vbCrLf & "  [NumeroFattura] [nvarchar] (50) NULL ,"
		sql += vbCrLf & "  [NumeroPn] [nvarchar] (50) NULL ,"
		sql += vbCrLf & "  [BudgetItem] [nvarchar] (50) COLLATE Latin1_General_CI_AS NULL ,"
		sql += vbCrLf & "  [Dettagli] [nvarchar] (60) COLLATE Latin1_General_CI_AS NULL ,"
		sql += vbCrLf & "  [Descrizione] [nvarchar] (255) COLLATE Latin1_General_CI_AS NULL ,"
		sql += vbCrLf & "  [Dare] [Decimal](18, 2) NULL ,"
		sql += vbCrLf & "  [Avere] [Decimal](18, 2) NULL,"
		sql += vbCrLf & " Azienda nvarchar(255) null,"
		sql += vbCrLf & " PaginaText nvarchar(20) null,"
		sql += vbCrLf & " PDare decimal(18,2) null,"
		sql += vbCrLf & " PAvere decimal(18,2) null,"
		sql += vbCrLf & " RDare decimal(18,2) null,"
		sql += vbCrLf & " RAvere decimal(18,2) null"
		sql += vbCrLf & ") "

		EseguiSqlComm(sql)


		' Copies the period's entries with zeroed page, line and progressive values. Those fields
		' are filled in the loop below, and the ORDER BY sets the order of the IDENTITY values
		' used as line order.
		sql = "INSERT INTO StampaLgg ("
		sql += vbCrLf & "Pagina"
		sql += vbCrLf & "           ,Riga"
		sql += vbCrLf & "           ,Progressivo"
		sql += vbCrLf & "           ,DataReg"
		sql += vbCrLf & "           ,DataFattura"
		sql += vbCrLf & "           ,NumeroFattura"
		sql += vbCrLf & "           ,NumeroPn"
		sql += vbCrLf & "           ,BudgetItem"
		sql += vbCrLf & "           ,Dettagli"
		sql += vbCrLf & "           ,Descrizione"
		sql += vbCrLf & "           ,Dare"
		sql += vbCrLf & "           ,Avere"
		sql += vbCrLf & "           ,Azienda"
		sql += vbCrLf & "           ,PaginaText"
		sql += vbCrLf & "           ,PDare"
		sql += vbCrLf & "           ,PAvere"
		sql += vbCrLf & ")"
		sql += vbCrLf & "SELECT"
		sql += vbCrLf & "0"
		sql += vbCrLf & "           ,0"
		sql += vbCrLf & "          , 0"
		sql += vbCrLf & "           ,DataTransazione"
		sql += vbCrLf & "           ,DataFattura"
		sql += vbCrLf & "           ,NumeroFattura"
		' NumeroPn joins the transaction number, padded to 9 characters by the Char cast, with the
		' branch city. A change in this value is what separates one registration from the next.
		sql += vbCrLf & "           , Cast(P.NumeroTransazione AS Char(9)) +' ' + E.Città as numerotransazione"
		sql += vbCrLf & "           ,BudgetItem"
		sql += vbCrLf & "           ,Dettagli"
		sql += vbCrLf & "           ,P.Description"
		sql += vbCrLf & "           ,EuroDepositi"
		sql += vbCrLf & "           ,EuroPrelievi"
		sql += vbCrLf & "           , '" & Replace(NomeAziendaRegistro, "'", "''") & "'"
		sql += vbCrLf & "           ,''"
		sql += vbCrLf & "           ,0"
		sql += vbCrLf & "           ,0"
		sql += vbCrLf & "FROM PartitaDoppia P"
		sql += vbCrLf & "INNER JOIN Elencosedi E ON E.IdSede=P.IdSede"
		sql += vbCrLf & "INNER JOIN GruppiCoge G on G.idgruppo=P.idGruppo"
		' Both ends of the range are included, since BETWEEN covers its limits.
		sql += vbCrLf & "WHERE DataTransazione Between " & StringaData(DataInizio1.Text) & " AND " & StringaData(DataFine.Text)
		sql += vbCrLf & "ORDER BY"
		sql += vbCrLf & "DataTransazione"
		sql += vbCrLf & ", Cast(P.NumeroTransazione AS Char(9)) +' ' + E.Città"
		cn.Execute(sql)
		' For a definitive print the starting counters come either from zero, for a run that
		' begins on 1 January, or from the values stored by the previous definitive run.
		If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then
			If Day(DataInizio1.Text) = 1 And Month(DataInizio1.Text) = 1 Then
				pass2 = 0
				ProgressivoPagina = 0
				RDare = 0
				TotaleDare = 0
				RAvere = 0
				TotaleAvere = 0
			Else
				' A missing counter row is added in memory so the reads below see empty values and
				' fall back to 0.
				TblInput = " select * from contatorepd "
				rrcd2.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
				If rrcd2.EOF = True Then
					rrcd2.AddNew()
				End If
				If Not IsNothing.IsNt(rrcd2("UltimoProgrLgg").Value) = True Then
					pass2 = rrcd2("UltimoProgrLgg").Value
				Else
					pass2 = 0
				End If
				If Not IsNothing.IsNt(rrcd2("UltimaPaginaLgg").Value) = True Then
					ProgressivoPagina = rrcd2("UltimaPaginaLgg").Value
				Else
					ProgressivoPagina = 0
				End If
				If Not IsNothing.IsNt(rrcd2("TotaleDare").Value) = True Then
					TotaleDare = rrcd2("TotaleDare").Value
					RDare = TotaleDare
				Else
					TotaleDare = 0
				End If
				If Not IsNothing.IsNt(rrcd2("TotaleAvere").Value) = True Then
					TotaleAvere = rrcd2("TotaleAvere").Value
				Else
					TotaleAvere = 0
				End If

				RDare = TotaleDare
				RAvere = TotaleAvere
				rrcd2.Close()
			End If
		End If


		' Gives every row its insertion position as a provisional line number.
		sql = "UPDATE  StampaLgg  SET  Riga = ID"
		cn.Execute(sql)
		' Entries with neither amount are dropped, and the remaining nulls become 0 so the sums
		' and the report always have numbers.
		sql = "DELETE FROM   StampaLgg    Where Dare is null AND  Avere is null"
		cn.Execute(sql)
		sql = "UPDATE  StampaLgg  SET  Dare = 0 Where Dare is null"
		cn.Execute(sql)
		sql = "UPDATE  StampaLgg  SET  Avere = 0 Where Avere is null"
		cn.Execute(sql)
		' Provisional page from the line: ID 39 gives 39/40 = 0, which is page 1, and ID 80 gives
		' page 3. The loop below then overwrites Pagina with its own page counter.
		sql = "UPDATE StampaLgg SET  Pagina = FLOOR(Riga/40)+1"

		cn.Execute(sql)
		' The first page of this run follows the last stored page, so the run opens on page 1 when
		' starting from zero.
		ProgressivoPagina += 1
		Pagina = ProgressivoPagina


		rrcd5.Open("select * from Stampalgg Order BY ID", cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockOptimistic)
		ProgressBar1.Visible = True
		If rrcd5.EOF = False Then
			rrcd5.MoveLast()
			Passo_attuale = 0   'inizializzo la progress bar
			Passi = rrcd5.RecordCount
			' Per-record increment of the bar. With Maximum 100 and 250 records, each record adds
			' 0.4.
			Passi = ProgressBar1.Maximum / Passi
			rrcd5.MoveFirst()
		End If


		Dim Anno As Integer = Year(DataInizio1.Text)
		' A non-definitive run always numbers registrations from 1.
		If Check1.CheckState <> System.Windows.Forms.CheckState.Checked Then pass2 = 0
		C_rig = 0
		Do While rrcd5.EOF = False

			On Error GoTo L0
			Dim ID As Integer = rrcd5("ID").Value

			' A new progressive number starts only when NumeroPn changes. Rows A, A, B get 1, 1, 2
			' when pass2 starts at 0.
			If IsNothing.IsNt(PnEstratto0) Or Not PnEstratto0 = rrcd5("NumeroPn").Value Then
				pass2 += 1
				PnEstratto0 = rrcd5("NumeroPn").Value
			End If

			C_rig += 1
			' With C_rig starting at 0, the 40th record triggers the break. The carry row holds
			' the amounts of the 39 records before it, and C_rig comes back as 3. Later records
			' continue 4, 5 and so on until C_rig reaches 40 again.
			If C_rig = 40 Then
				Stampa_totali()
				RiportoDare = 0
				RiportoAvere = 0
			End If

			rrcd5.Fields("Riga").Value = C_rig

			rrcd5("Progressivo").Value = pass2
			rrcd5.Fields("azienda").Value = NomeAziendaRegistro
			rrcd5.Fields("Pagina").Value = Pagina
			rrcd5.Fields("Paginatext").Value = Pagina

			' Null amounts are skipped so they do not turn the running sums into errors.
			If IsDBNull(rrcd5("Dare").Value) = False Then
				RiportoDare += rrcd5("Dare").Value
			End If

			If IsDBNull(rrcd5("Avere").Value) = False Then
				RiportoAvere += rrcd5("Avere").Value
			End If

			If IsDBNull(rrcd5("Dare").Value) = False Then
				TotaleDare += rrcd5("Dare").Value
			End If

			If IsDBNull(rrcd5("Avere").Value) = False Then
				TotaleAvere += rrcd5("Avere").Value
			End If

			' PDare/PAvere carry the progressive totals, including any values loaded from
			' contatorepd. RDare/RAvere carry the running sum since the last page break.
			rrcd5.Fields("PDare").Value = TotaleDare
			rrcd5.Fields("PAvere").Value = TotaleAvere

			rrcd5.Fields("RDare").Value = RiportoDare
			rrcd5.Fields("RAvere").Value = RiportoAvere


			rrcd5.Update()
			rrcd5.MoveNext()

			' If rounding pushes the position past Maximum, the bar wraps to 0 so that setting
			' Value does not go out of range.
			Passo_attuale += Passi
			If Passo_attuale > ProgressBar1.Maximum Then
				Passo_attuale = 0
			End If
			ProgressBar1.Value = Passo_attuale
		Loop
		rrcd5.Close()

		On Error Resume Next

		' Page labels take the form page/year, using the year of DataInizio0, so page 5 in year Y
		' reads "5/Y".
		sql = "UPDATE StampaLgg Set  PaginaText=CONCAT(pagina,'/'," & Year(DataInizio0.Text) & ") "
		cn.Execute(sql)
		cn.Execute(sql)

		' Stores the state a later definitive run will continue from. Totals are rounded to 2
		' decimals to match the decimal(18,2) columns, and the end date becomes the last printed
		' date.
		If Check1.CheckState = System.Windows.Forms.CheckState.Checked Then

			TblInput = " select * from contatorepd"
			rrcd2.Open(TblInput, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic) 'Inizializzo ultimoprogrpn
			If rrcd2.EOF = True Then
				rrcd2.AddNew()
			End If

			rrcd2("TotaleDare").Value = Math.Round(TotaleDare, 2)
			rrcd2("TotaleAvere").Value = Math.Round(TotaleAvere, 2)


			rrcd2("UltimoProgrLgg").Value = pass2
			rrcd2("UltimaPaginaLgg").Value = Pagina
			rrcd2("ultimadatalgg").Value = DataFine.Text

			rrcd2.Update()
			rrcd2.Close()
		End If


		RefreshLinks()
		Exit Sub
' Any error in the body is reported, and execution resumes at the statement after the one that
' failed.
L0:
		MsgBox(Err.Description) : Resume Next
	End Sub

	Private Sub Command6_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Enter

		VerificaData()

	End Sub


	''' <summary>
	''' Proposes today's date when the field is empty, and selects the whole text so that typing
	''' replaces it.
	''' </summary>
	Private Sub DataFine_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFine.Enter
		If IsNothing.IsNt(DataFine.Text) Then DataFine.Text = FormatDateTime(Now, DateFormat.ShortDate)
		With DataFine
			.Select(0, Len(.Text))
		End With
	End Sub

	''' <summary>
	''' Enter (13) or Tab (9) moves on to the process button. Marking the key as handled stops it
	''' from reaching the text box.
	''' </summary>
	Private Sub Datafine_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataFine.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			Command6.Focus()
		End If
	End Sub

	''' <summary>
	''' Validates the end date when the field is left. It first clears the definitive flag and
	''' offers it again only if the range is valid. Text that is not a date is passed to FormatData,
	''' which returns the rewritten value in Valore_Data.
	''' </summary>
	Private Sub DataFine_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataFine.Leave

		Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
		If IsNothing.IsNt(DataFine.Text) Then DataFine.Text = FormatDateTime(Now, DateFormat.ShortDate) : Exit Sub
		If IsNothing.IsNt(DataFine.Text) Then Exit Sub
		If Not IsDate(DataFine.Text) = True Then
			Valore_Data = DataFine.Text
			FormatData(Valore_Data, Risultato_Data)
			DataFine.Text = Valore_Data
		End If
		' An end date before the start date shows the wrong-date message and leaves the flag
		' cleared.
		If CDate(DataFine.Text) < CDate(DataInizio1.Text) Then
			MsgBox(S_WrongDate()) : Exit Sub
		Else
			' Answering Yes marks the run as definitive, so CaricaLgg will update the stored
			' counters.
			ITA = "Vuoi stampare in definitivo ? " : ENG = "Do you want the final print?" : ESP = "Quieres imprimir en la final?" : POR = "Você quer imprimir no final?" : FRA = "Voulez-vous imprimer en finale?"
			If MsgBox(S_Ask(), MsgBoxStyle.YesNo + MsgBoxStyle.Question) = MsgBoxResult.Yes Then
				Check1.CheckState = System.Windows.Forms.CheckState.Checked
				Command6.Focus()
			End If
		End If
	End Sub


	Private Sub DataInizio1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataInizio1.Enter
		With DataInizio1 : .Select(0, Len(.Text)) : End With
	End Sub
	Private Sub DataInizio1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataInizio1.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			If Not IsNothing.IsNt(DataInizio1.Text) = True Then
				If Not IsDate(DataInizio1.Text) = True Then
					Valore_Data = DataInizio1.Text
					FormatData(Valore_Data, Risultato_Data)
					DataInizio1.Text = Valore_Data
				End If
			End If
			DataFine.Focus()
		End If
	End Sub

	''' <summary>
	''' An empty start date falls back to the proposed continuation date DataInizio0.
	''' </summary>
	Private Sub DataInizio1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataInizio1.Leave

		If IsNothing.IsNt(DataInizio1.Text) Then DataInizio1.Text = DataInizio0.Text
		' A start date other than the continuation date clears the definitive flag, so stored
		' counters are not picked up for a different start.
		If DataInizio1.Text <> DataInizio0.Text Then
			Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
			DataFine.Enabled = True
		End If

	End Sub


	''' <summary>
	''' Sets the form language, and makes sure the global branch id is set when IsNothing.IsNt
	''' reports Id_SedeGlobale. It proposes the start date from contatorePD, resets the definitive
	''' flag and loads the company name.
	''' </summary>
	Private Sub Lgg_stamparegistri_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		TraduciFormLgg_stamparegistri()


		If IsNothing.IsNt(Id_SedeGlobale) Then Call IdSedeGlobal()

		TblInput3 = "contatorePD"

		rrcd20.Open(TblInput3, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
		If rrcd20.EOF = False Then
			If IsNothing.IsNt(rrcd20("ultimadatalgg").Value) = False Then
				' DateSerial rolls an overflowing day into the next month. A last date of 31
				' December of year Y gives 1 January of Y+1.
				DataComodo = DateSerial(Year(rrcd20("ultimadatalgg").Value), Month(rrcd20("ultimadatalgg").Value), Day(rrcd20("ultimadatalgg").Value) + 1)
				DataInizio0.Text = FormatDateTime(DataComodo, DateFormat.ShortDate)
			Else
				' With no stored date, the proposal is DatMinContab.
				DataInizio0.Text = FormatDateTime(DatMinContab(), DateFormat.ShortDate)
			End If
		Else
			DataInizio0.Text = FormatDateTime(DatMinContab(), DateFormat.ShortDate)
		End If

		' DataInizio0 keeps the proposed value so that DataInizio1_Leave can tell whether the user
		' moved the start.
		DataInizio1.Text = DataInizio0.Text
		rrcd20.Close()
		Check1.CheckState = System.Windows.Forms.CheckState.Unchecked


		Intesta_PaginaMdb()
		Me.DataInizio1.Focus()
	End Sub

	''' <summary>
	''' Errors are ignored so that closing always reaches Back_Form.
	''' </summary>
	Private Sub Lgg_stamparegistri_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		On Error Resume Next
		Back_Form()
	End Sub


	Private Sub Lgg_stamparegistri_Shown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Shown

		Me.DataInizio1.Focus()

	End Sub
	''' <summary>
	''' Sets button and label captions from Id_LinguaClient. Any code not listed, including an empty
	''' one, gets the Italian captions.
	''' </summary>
	Private Sub TraduciFormLgg_stamparegistri()
		On Error Resume Next
		Select Case Id_LinguaClient
			Case "EN"
				Command1.Text = "Reset Counters"
				Command2.Text = "Reprint"
				Command6.Text = "Processes and prints"
				Frame5.Text = "Print period"
				Label1.Text = "Print definitive"
				Label2.Text = "To"
				Label21.Text = "Print Bookkeeping Journal"
				Label3.Text = "From"
			Case "ES"
				Command1.Text = "Reajusta Contadores"
				Command2.Text = "Reimpresión"
				Command6.Text = "Procesos y grabados"
				Frame5.Text = "Período Imprimir"
				Label1.Text = "Imprimir definitiva"
				Label2.Text = "A"
				Label21.Text = "Imprimir Diario"
				Label3.Text = "Del"
			Case "PO"
				Command1.Text = "Contadores de reset"
				Command2.Text = "Reimpressão"
				Command6.Text = "Processos e impressões"
				Frame5.Text = "Período de Impressão"
				Label1.Text = "Imprimir Definitive"
				Label2.Text = "A"
				Label21.Text = "Contabilidade"
				Label3.Text = "De"
			Case "FR"
				Command1.Text = "Réinitialiser les compteurs"
				Command2.Text = "Réimpression"
				Command6.Text = "Élaborer et gravures"
				Frame5.Text = "Période Imprimer"
				Label1.Text = "Imprimer définitif"
				Label2.Text = "Un"
				Label21.Text = "Imprimer journal de comptabilité"
				Label3.Text = "De"
			Case Else
				Command1.Text = "Azzera Contatori"
				Command2.Text = "Ristampa"
				Command6.Text = "Elabora e stampa"
				Frame5.Text = "Periodo Stampa"
				Label1.Text = "Stampa Definitiva"
				Label2.Text = "Al"
				Label21.Text = "Stampa giornale di contabilità"
				Label3.Text = "Dal"
		End Select
	End Sub
End Class
