' Lets the user pick a project and one of its report interims, then prepares report data and opens
' the matching Access reports. Choosing a project runs Carica_combo, which fills the shared fields
' DataInizio, DataFine, Id_Valuta and ArrDate, and also resets the revision and the budget table
' name in StringaNome. Choosing an interim sets DataFine and the period number in Colonne. The
' print buttons read all of this and must come after both choices. Most steps run under On Error
' Resume Next, so a failed query or field read is skipped silently and the method carries on.
Partial Friend Class ReportProgetti
	Inherits System.Windows.Forms.Form
	
	Private Function Exho() As Boolean
		Exho = False
		
		If IsNothing.IsNt(Id_Progetto) Then
			Exit Function
		End If
		
		Dim Primo As Integer
		Dim appo As Integer
		Dim appo1 As Integer
		Dim Primo_Trovato As Integer
		Dim Secondo_Trovato As Integer
		Dim Secondo As Integer
		Dim Terzo As Integer
		Dim Terzo_Trovato As Integer
		
		Primo = 0
		appo = 0
		appo1 = 0
		Primo_Trovato = 0
		Secondo_Trovato = 0
		Secondo = 0
		Terzo = 0
		Terzo_Trovato = 0
		
		On Error Resume Next
		'cerco tutti i conti che hanno report anche impropri
		rrcd0.Close()
		' Codes ending in ".0" are left out, so only codes below the top level are scanned.
		sql = "select contoreport"
		sql = sql & vbCrLf & " from " & StringaNome
		sql = sql & vbCrLf & " where not contoreport like '%.0'"
		
		rrcd0.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		
		Do While Not rrcd0.EOF
			' InStr returns 0 when no dot is found, so the next search then starts again from
			' position 1.
			Primo = InStr(1, rrcd0.Fields("ContoReport").Value, ".")
			appo = InStr(Primo + 1, rrcd0.Fields("ContoReport").Value, ".")
			appo1 = InStr(appo + 1, rrcd0.Fields("ContoReport").Value, ".")
			If Primo = 3 Then Primo_Trovato = Primo
			If appo = 6 Then Secondo_Trovato = appo
			If appo1 = 9 Then Terzo_Trovato = appo1
			rrcd0.MoveNext()
		Loop 
		If Primo_Trovato = 3 And Secondo_Trovato = 6 And Terzo_Trovato = 9 Then
			Exho = True
		End If
		
		rrcd0.Close()
	End Function
	''' <summary>
	''' Reads the selected project's start date, extension date, office and currency, then loads the
	''' currency and interim combos and fills ArrDate. Slot 0 of ArrDate holds the start date and
	''' slots 1 to 13 hold report dates.
	''' </summary>
	Private Sub Carica_combo()
		
		If IsNothing.IsNt(Id_Progetto) Then Exit Sub
		
		' Sized 0 to 17, which sets the limit for any period number later stored into it.
		ReDim ArrDate(17)
		
		On Error Resume Next
		rrcd0.Close()
		
		rrcd0.Open("select IdValutareport,idsede, iddatestart, iddateproroga from progetti where id = " & Id_Progetto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		' A project with no start date falls back to the fixed start "01/01/2000" for every report
		' range.
		If Not IsNothing.IsNt(rrcd0.Fields("IdDateStart").Value) Then
			Datainiziotrans.Text = rrcd0.Fields("IdDateStart").Value
			Inizio.Text = Datainiziotrans.Text
		Else
			Datainiziotrans.Text = "01/01/2000"
			Inizio.Text = Datainiziotrans.Text
		End If
		
		DataInizio = CDate(Datainiziotrans.Text)
		
		' The extension date, not the planned end date, becomes the default end of the report
		' period.
		DataFine = rrcd0.Fields("IdDateProroga").Value
		DataProroga.Text = CStr(DataFine)
		
		ArrDate(0) = DataInizio
		
		If Not IsNothing.IsNt(rrcd0.Fields("idsede").Value) Then
			C_Sede = rrcd0.Fields("idsede").Value
		Else
			C_Sede = 1
		End If
		
		' The project's own report currency comes first, and the office currency is used only when
		' it is empty.
		If Not IsNothing.IsNt(rrcd0.Fields("IdValutaReport").Value) Then
			Id_Valuta = rrcd0.Fields("IdValutaReport").Value
		Else
			Id_Valuta = F_IdValutaSede(C_Sede)
		End If
		
		' Office 1 always reports in currency 1001, whatever was read above.
		If C_Sede = 1 Then Id_Valuta = 1001
		
		rrcd0.Close()
		
		CaricaCB(DataCombo3, StringaCaricaValute(C_Sede), "descrizione", "id")
		On Error Resume Next
		DataCombo3.Text = CaricaValore("valute", "descrizione", "id", Id_Valuta)
		
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		
		' Gives the day after DataFine, so the strict "<" below still lists the end date itself.
		' Day+1 rolls over: 31/12/2020 gives 01/01/2021.
		DataComodo = DateSerial(Year(DataFine), Month(DataFine), Day(DataFine) + 1)
		
		Dim Conta_Interim As Short
		
		Conta_Interim = 0
		CaricaCB(DCInterim, "SELECT Periodo, IdData From DateReport " & " Where id = " & Id_Progetto & " And KindOfReport = 'Report' And IdData < " & StringaData(DataComodo) & " ORDER BY periodo,IdData", "IdData", "Periodo")
		
		On Error Resume Next
		Conta_Interim = 0
		Dim Conto As Integer
		
		Conto = 0
		
		' Unlike the combo query, this one has no date limit, so report dates after the extension
		' date can also fill ArrDate.
		rrcd0.Open("SELECT Periodo, IdData From DateReport " & " Where id = " & Id_Progetto & " And KindOfReport = 'Report' ORDER BY periodo,IdData", cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		
		Do While Not rrcd0.EOF
			' Stops after 13 dates, so ArrDate(1) to ArrDate(13) hold the first 13 report dates in
			' period order.
			If Conto = 13 Then Exit Do
			Conto = Conto + 1
			ArrDate(Conto) = rrcd0.Fields("iddata").Value
			rrcd0.MoveNext()
		Loop 
		rrcd0.Close()
		
		' The earliest ledger date for the project is shown in Datainiziotrans, and the print
		' buttons later pass it as the start date.
		rrcd0.Open("select min(DataReport) as Datareport from " & NomeContabilità & " where idprogettorendiconto =" & Id_Progetto, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		
		
		If Not IsNothing.IsNt(rrcd0.Fields("DataReport").Value) And Not rrcd0.EOF Then
			Datainiziotrans.Text = CDate(rrcd0.Fields("DataReport").Value)
			DataInizio = CDate(Datainiziotrans.Text)
		End If
		
		rrcd0.Close()
		
		' DataInizio goes back to the project start, so it can differ from the ledger date now
		' shown in Datainiziotrans.
		DataInizio = ArrDate(0)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		DCInterim.Focus()
	End Sub
	''' <summary>
	''' Rebuilds the view dettaglispese for the selected project and period, then opens the detail
	''' report that reads it.
	''' </summary>
	Private Sub Command30_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command30.Click
		' The same three checks, in this order, guard every print button: an interim date, then
		' the required values, then start not after end.
		If Not IsDate(DCInterim.Text) Then
			DCInterim.Focus()
			Exit Sub
		End If
		If IsNothing.IsNt(DataInizio) Or IsNothing.IsNt(DataFine) Or IsNothing.IsNt(Id_Progetto) Then
			MsgBox(S_NonCompleto)
			DataCombo3.Focus()
			Exit Sub
		End If
		If DataInizio > DataFine Then
			MsgBox(S_WrongDate)
			DataCombo3.Focus()
			Exit Sub
		End If
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		On Error Resume Next
		
		'il CURRENT_USER non va bene cosi per via dei link, lasciare che sia sempre dbo
		
		Esiste = False
		Esiste = TrovaVIEW("dettaglispese")
		
		' The view is dropped and created again on each print because the dates and currency are
		' written into it as constants. Any error from dropping a view that does not exist is
		' ignored.
		sql = "drop view dettaglispese  "
		EseguiSqlComm(sql)
		sql = "create view dettaglispese as "
		' SQL Server accepts ORDER BY in a view only with TOP, so "top 100 percent" lets the
		' ordering below be kept.
		sql = sql & vbCrLf & " SELECT top 100 percent"
		sql = sql & StringaData(DataInizio) & " as DataInizio, "
		sql = sql & StringaData(DataFine) & " as datafine, "
		
		sql = sql & Id_Valuta & " as idValutaReport, "
		sql = sql & vbCrLf & " Conti.ContoReport, "
		sql = sql & vbCrLf & " Conti.NomeConto, "
		sql = sql & vbCrLf & " " & NomeContabilità & ".NumeroTransazione, "
		sql = sql & vbCrLf & " " & NomeContabilità & ".IDsede, "
		sql = sql & vbCrLf & " " & NomeContabilità & ".IDConto, "
		sql = sql & vbCrLf & " " & NomeContabilità & ".ImportoDepositi-" & NomeContabilità & ".ImportoPrelievi AS ImportoDepositi, "
		sql = sql & vbCrLf & " " & NomeContabilità & ".DareRendiconto-" & NomeContabilità & ".AvereRendiconto AS EuroDepositi, "
		sql = sql & vbCrLf & " " & NomeContabilità & ".DataReport, "
		sql = sql & vbCrLf & " " & NomeContabilità & ".Ref_Nr, "
		sql = sql & vbCrLf & " " & NomeContabilità & ".Description, "
		sql = sql & vbCrLf & " " & NomeContabilità & ".DataTransazione,"
		sql = sql & vbCrLf & " " & NomeContabilità & ".IdValuta, "
		sql = sql & NomeContabilità & ".idTransazione,"
		sql = sql & vbCrLf & " progetti.TitoloBreve, "
		sql = sql & vbCrLf & " progetti.number, "
		sql = sql & vbCrLf & " progetti.IdDateStart, "
		sql = sql & vbCrLf & " progetti.IdDateEnd, "
		sql = sql & vbCrLf & " progetti.IdDateProroga, "
		sql = sql & vbCrLf & " progetti.ProjectLocation,"
		sql = sql & vbCrLf & " progetti.kindofproject,"
		sql = sql & vbCrLf & " Conti.IdProgetto"
		
		' Like without wildcards is a plain match on the lowercased name. The extra ledger also
		' gets the project and account of the original posting, through the join on IdOrigine.
		If LCase(NomeContabilità) Like "partitadoppiaextra" Then
			sql = sql & vbCrLf & " , partitadoppia.IdProgetto AS IdprogOri, partitadoppia.IDConto AS IdContoOri"
		End If
		
		sql = sql & vbCrLf & " FROM "
		
		sql = sql & vbCrLf & " Conti "
		sql = sql & vbCrLf & " INNER JOIN " & NomeContabilità & " ON Conti.IdConto = " & NomeContabilità & ".IDConto"
		sql = sql & vbCrLf & " INNER JOIN progetti ON progetti.id = conti.IDprogetto"
		If LCase(NomeContabilità) Like "partitadoppiaextra" Then
			sql = sql & vbCrLf & " INNER JOIN partitadoppia ON partitadoppiaExtra.IdOrigine = partitadoppia.IDTransazione"
		End If
		
		sql = sql & vbCrLf & " WHERE (" & NomeContabilità & ".DataReport between " & StringaData(DataInizio)
		sql = sql & vbCrLf & " And " & StringaData(DataFine)
		sql = sql & vbCrLf & " AND Conti.IdProgetto=" & Id_Progetto & ") "
		' Leaves out a whole transaction, matched by number and office, whenever any line of it
		' books to the opening account or either closing account.
		sql = sql & vbCrLf & " and (NOT EXISTS"
		
		
		sql = sql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
		sql = sql & vbCrLf & "  WHERE"
		sql = sql & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
		sql = sql & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
		sql = sql & vbCrLf & " and ("
		sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura
		sql = sql & vbCrLf & " or"
		sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP
		sql = sql & vbCrLf & " or"
		sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE
		sql = sql & vbCrLf & " )))  "
		sql = sql & vbCrLf & " ORDER BY Conti.ContoReport, " & NomeContabilità & ".DataReport, " & NomeContabilità & ".Ref_Nr"
		' Only an error from creating the view is shown, and the report is not opened when that
		' happens.
		Err.Clear()
		cn.Execute(sql)
		If Err.Number <> 0 Then
			MsgBox(Err.Description)
			Me.Cursor = System.Windows.Forms.Cursors.Default
			Exit Sub
		End If
		
		RefreshLinks()
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		' Each ledger has its own report layout.
		If LCase(NomeContabilità) Like "partitadoppiaextra" Then
			AccessReport(Percorso_db, "DetailForDonorNoValutaByDateExtra", 2)
		Else
			AccessReport(Percorso_db, "DetailForDonorNoValutaByDate", 2)
		End If
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	''' <summary>
	''' Selecting a project reloads everything that depends on it, then checks its budget.
	''' </summary>
	Private Sub DcProgettoL_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcProgettoL.SelectionChangeCommitted
		If DcProgettoL.SelectedValue Is Nothing Then Exit Sub
		Id_Progetto = DcProgettoL.SelectedValue
		DcProgettoL.Text = DcProgettoL.GetItemText(DcProgettoL.SelectedItem)
		Stringa = CStr(DataInizio)
		
		Carica_combo()
		DCInterim.Focus()
		Stringa = CStr(DataInizio)
		' Reset before the budget check so a project without a budget does not show the previous
		' revision nor print from the previous project's budget table.
		Revisions.Text = CStr(0)
		StringaNome = ""
		' The budget routines take the project id as a Double.
		Dim IdProgettoCorrente As Double = Id_Progetto
		If VerificaBudget(IdProgettoCorrente) Then
			N_revisione = Seleziona_revisione(IdProgettoCorrente)
			Revisions.Text = CStr(N_revisione)
			StringaNome = Nome_TabellaBudgetRaggr(Id_Progetto)
		Else
			MsgBox(S_NoBudget)
		End If
		Datainiziotrans.Focus()
	End Sub
	
	Private Sub DcProgettoL_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgettoL.Enter
		DcProgettoL.Select(0, Len(DcProgettoL.Text))
	End Sub
	
	
	Private Sub DcProgettoL_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DcProgettoL.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Enter (13) and Tab (9) confirm the typed project and do the same reload as a selection.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			If Not IsNothing.IsNt(Id_Progetto) Then
				Carica_combo()
				' Only when Carica_combo left no currency is it asked of the project report
				' settings.
				If IsNothing.IsNt(Id_Valuta) Then
					Id_Valuta = F_ValutaReport(Id_Progetto)
				End If
				Revisions.Text = CStr(0)
				StringaNome = ""
				If VerificaBudget(Id_Progetto) Then
					N_revisione = Seleziona_revisione(Id_Progetto)
					Revisions.Text = CStr(N_revisione)
					StringaNome = Nome_TabellaBudgetRaggr(Id_Progetto)
				Else
					MsgBox(S_NoBudget)
				End If
				DCInterim.Focus()
			Else
				DcProgettoL.Focus()
			End If
		End If
	End Sub
	
	''' <summary>
	''' Selecting an interim makes its date the report end. The period number is kept in Colonne,
	''' where Command8 reads it back as N_Interim.
	''' </summary>
	Private Sub DCInterim_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCInterim.SelectionChangeCommitted
		If DCInterim.SelectedValue Is Nothing Then Exit Sub
		Id_periodo = DCInterim.SelectedValue
		DCInterim.Text = DCInterim.GetItemText(DCInterim.SelectedItem)
		If IsDate(DCInterim.Text) Then
			DataFine = DCInterim.Text
		Else
			DCInterim.Focus()
			Exit Sub
		End If
		Colonne.Text = CStr(Id_periodo)
		ControllaInterim()
		Command4.Enabled = True
		Command4.Focus()
	End Sub
	
	Private Sub DCInterim_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCInterim.Enter
		DCInterim.Select(0, Len(DCInterim.Text))
	End Sub
	
	''' <summary>
	''' A typed interim date is formatted, then stored both as the report end and in the ArrDate
	''' slot for the period. That period must therefore be between 0 and 17.
	''' </summary>
	Private Sub DCInterim_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DCInterim.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			' With no selected period, the typed date is treated as period 1.
			If IsNothing.IsNt(Id_periodo) Then Id_periodo = 1
			Colonne.Text = CStr(Id_periodo)
			If Not IsNothing.IsNt(DCInterim.Text) Then
				Val_Data = DCInterim.Text
				Call Formatta_data(Val_Data, valida)
				If valida Then DCInterim.Text = Val_Data
				If IsDate(DCInterim.Text) Then
					DataFine = DCInterim.Text
					ArrDate(Id_periodo) = DataFine
					Command4.Focus()
				Else
					DCInterim.Focus()
				End If
			Else
			End If
		Else
		End If
	End Sub
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		If Not IsDate(DCInterim.Text) Then
			DCInterim.Focus()
			Exit Sub
		End If
		If IsNothing.IsNt(DataInizio) Or IsNothing.IsNt(DataFine) Or IsNothing.IsNt(Id_Progetto) Then
			MsgBox(S_NonCompleto)
			DataCombo3.Focus()
			Exit Sub
		End If
		If DataInizio > DataFine Then
			MsgBox(S_WrongDate)
			DataCombo3.Focus()
			Exit Sub
		End If
		If IsNothing.IsNt(DataInizio) Or IsNothing.IsNt(DataFine) Or IsNothing.IsNt(Id_Progetto) Then
			MsgBox(S_NonCompleto)
			DataCombo3.Focus()
			Exit Sub
		End If
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		' Without a budget table name nothing is printed.
		If IsNothing.IsNt(StringaNome) Then Exit Sub
		' Builds the local-expense data for the chosen revision and interims. It takes the date in
		' Datainiziotrans as the start, not DataInizio, and the MovimentiLoco report is then
		' opened on it.
		StampaSpesoLoco(StringaNome, CInt(Revisions.Text), N_Interim, ArrDate, DataFine, CDate(Datainiziotrans.Text), False)
		Close_rrcd()
		RefreshLinks()
		Dim NomeTabella As String
		NomeTabella = "MovimentiLoco"
		Me.Visible = True
		AccessReport(Percorso_db, NomeTabella, 2)
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	''' <summary>
	''' The non-local twin of Command1: PreparaStampaNonLoco leaves out the transactions that
	''' PreparaStampaLoco holds, so that view is built first for the same period.
	''' </summary>
	Private Sub Command6_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command6.Click
		If Not IsDate(DCInterim.Text) Then
			DCInterim.Focus()
			Exit Sub
		End If
		If IsNothing.IsNt(DataInizio) Or IsNothing.IsNt(DataFine) Or IsNothing.IsNt(Id_Progetto) Then
			MsgBox(S_NonCompleto)
			DataCombo3.Focus()
			Exit Sub
		End If
		If DataInizio > DataFine Then
			MsgBox(S_WrongDate)
			DataCombo3.Focus()
			Exit Sub
		End If
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		' The local build must run first, because the non-local one leaves out what it holds.
		StampaSpesoLoco(StringaNome, CInt(Revisions.Text), N_Interim, ArrDate, DataFine, CDate(Datainiziotrans.Text), False)
		StampaSpesoNonLoco(StringaNome, CInt(Revisions.Text), N_Interim, ArrDate, DataFine, CDate(Datainiziotrans.Text), False)
		Close_rrcd()
		RefreshLinks()
		Me.Visible = True
		AccessReport(Percorso_db, "MovimentiNonLoco", 2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	''' <summary>
	''' The non-local expenses in total, with the currency pair of Command6's routines
	''' (StampaValutaSpesoNonLoco reads the PreparaStampaLoco that StampaValutaSpesoLoco builds).
	''' </summary>
	Private Sub Command7_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command7.Click
		If Not IsDate(DCInterim.Text) Then
			DCInterim.Focus()
			Exit Sub
		End If
		If IsNothing.IsNt(DataInizio) Or IsNothing.IsNt(DataFine) Or IsNothing.IsNt(Id_Progetto) Then
			MsgBox(S_NonCompleto)
			DataCombo3.Focus()
			Exit Sub
		End If
		If DataInizio > DataFine Then
			MsgBox(S_WrongDate)
			DataCombo3.Focus()
			Exit Sub
		End If
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		' The same order applies here: the local build comes before the non-local one.
		StampaValutaSpesoLoco(StringaNome, CInt(Revisions.Text), N_Interim, ArrDate, DataFine, CDate(Datainiziotrans.Text), False)
		StampaValutaSpesoNonLoco(StringaNome, CInt(Revisions.Text), N_Interim, ArrDate, DataFine, CDate(Datainiziotrans.Text), False)
		Close_rrcd()
		RefreshLinks()
		Me.Visible = True
		AccessReport(Percorso_db, "TotaleMovimentiNonLoco", 2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	''' <summary>
	''' The local expenses in total by budget line: StampaValutaSommaSpesoLoco builds
	''' PreparaStampaSommaLoco from the currency ledger, with the budget of the first interims.
	''' </summary>
	Private Sub Command8_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command8.Click
		If Not IsDate(DCInterim.Text) Then
			DCInterim.Focus()
			Exit Sub
		End If
		If IsNothing.IsNt(DataInizio) Or IsNothing.IsNt(DataFine) Or IsNothing.IsNt(Id_Progetto) Then
			MsgBox(S_NonCompleto)
			DataCombo3.Focus()
			Exit Sub
		End If
		If DataInizio > DataFine Then
			MsgBox(S_WrongDate)
			DataCombo3.Focus()
			Exit Sub
		End If
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		' Colonne holds the period number set by the interim choice, so an interim must be chosen
		' before this button.
		N_Interim = CInt(Colonne.Text)
		If IsNothing.IsNt(StringaNome) Then Exit Sub
		' Loads the currency ledger before the sums by budget line are built from it.
		CaricaPartitadoppiaValuta()
		StampaValutaSommaSpesoLoco(StringaNome, CInt(Revisions.Text), N_Interim, ArrDate, DataFine, CDate(Datainiziotrans.Text))
		Close_rrcd()
		RefreshLinks()
		Me.Visible = True
		AccessReport(Percorso_db, "TotaleMovimentiLoco", 2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	''' <summary>
	''' Opens the staff report directly, with no project or date checks.
	''' </summary>
	Private Sub Command10_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command10.Click
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		AccessReport(Percorso_db, "StaffProgetto", 2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	''' <summary>
	''' Opens the purchases report directly, with no project or date checks.
	''' </summary>
	Private Sub Command29_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command29.Click
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		AccessReport(Percorso_db, "AcquistiProgetto", 2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	
	
End Class
