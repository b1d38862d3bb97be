' Runs the project report form's report buttons. Each button except the exchange-rate one first
' checks that the interim box holds a date, that the start date, end date and project are set, and
' that the start is not after the end. It then prepares the data the chosen report reads and opens
' that report from Percorso_db through AccessReport. Two buttons rebuild the SQL view
' dettaglispese with the period and currency written into it. The budget buttons call a Stampa
' routine, then Close_rrcd and RefreshLinks, before opening the report, and Exho picks between
' each report and its NoE twin.
Option Strict Off
Option Explicit On
Partial Friend Class ReportProgetti
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Builds a detail view of every ledger line on the chosen project's accounts within the
	''' period, minus opening and closing transactions, then opens a detail report that matches the
	''' ledger named in NomeContabilità.
	''' </summary>
	Private Sub Command22_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command22.Click
		
		' Without a valid interim date the handler stops silently and only returns focus to the
		' box; the checks below show a message instead.
		If Not IsDate(DCInterim.Text) Then
			DCInterim.Focus()
			Exit Sub
		End If
		
		' Any of the three unset stops the report, and focus goes to DataCombo3 so the user can
		' complete the choice.
		If IsNt(DataInizio) Or IsNt(DataFine) Or IsNt(Id_Progetto) Then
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
		
		' From here on errors are ignored, so dropping a view that does not exist yet does not
		' stop the create that follows. A failing create is reported and stops the report.
		On Error Resume Next
        Esiste = False
        ' Esiste records whether the view existed before the drop; this handler goes on to call
        ' RefreshLinks whatever its value.
        Esiste = TrovaVIEW("dettaglispese")
		sql = "drop view dettaglispese  "
		EseguiSqlComm(sql)
        Err.Clear()
        sql = "create view dettaglispese as "
        sql = sql & vbCrLf & " SELECT top 100 percent"
        ' The period bounds and the currency are written into the view as constant columns, so the
        ' report reads them from each row rather than from the form.
        sql = sql & StringaData(DataInizio) & " as DataInizio, "
        sql = sql & StringaData(DataFine) & " as datafine, "
        sql = sql & Id_Valuta & " as idValutaReport, "
        sql = sql & vbCrLf & " Conti.ContoReport, "
        sql = sql & vbCrLf & " Conti.NomeConto, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".NumeroTransazione, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".IDsede, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".IDConto, "
        ' Each amount column is a net figure: a line with 100 in ImportoDepositi and 30 in
        ' ImportoPrelievi shows 70, and withdrawals come out negative.
        sql = sql & vbCrLf & " " & NomeContabilità & ".ImportoDepositi-" & NomeContabilità & ".ImportoPrelievi AS ImportoDepositi, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".DareRendiconto-" & NomeContabilità & ".AvereRendiconto AS EuroDepositi, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".DValuta-" & NomeContabilità & ".AValuta AS DValuta, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".TassoCambio, "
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
        ' With no wildcard characters, Like works here as a case-insensitive equality, so
        ' "PartitaDoppiaExtra" takes this branch and any other ledger name does not.
        If LCase(NomeContabilità) Like "partitadoppiaextra" Then
            sql = sql & vbCrLf & " , partitadoppia.IdProgetto AS IdprogOri, partitadoppia.IDConto AS IdContoOri"
        End If
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " Conti "
        sql = sql & vbCrLf & " INNER JOIN " & NomeContabilità & " ON Conti.IdConto = " & NomeContabilità & ".IDConto"
        sql = sql & vbCrLf & " INNER JOIN progetti ON progetti.id = conti.IDprogetto"
        If LCase(NomeContabilità) Like "partitadoppiaextra" Then
            ' For the extra ledger, each line is joined through IdOrigine to its source
            ' transaction in partitadoppia, which supplies the source project and account selected
            ' above.
            sql = sql & vbCrLf & " INNER JOIN partitadoppia ON " & NomeContabilità & ".IdOrigine = partitadoppia.IDTransazione"
        End If
        sql = sql & vbCrLf & " WHERE (" & NomeContabilità & ".DataReport between "
        sql = sql & StringaData(DataInizio)
        sql = sql & vbCrLf & " And "
        sql = sql & StringaData(DataFine)
        sql = sql & vbCrLf & " AND Conti.IdProgetto=" & Id_Progetto
        ' The NOT EXISTS drops every line of a transaction when any line with the same
        ' NumeroTransazione and idsede posts to the opening or either closing account. For
        ' example, if transaction 15 at site 2 has one line on the opening account, all of its
        ' lines leave the view.
        sql = sql & vbCrLf & ") and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " )))  "
        sql = sql & vbCrLf & " ORDER BY Conti.ContoReport, " & NomeContabilità & ".DataReport, " & NomeContabilità & ".Ref_Nr"
        cn.Execute(sql)
        ' Because errors are resumed, a failed create only shows up in Err here. The Err.Clear
        ' above keeps an error from the drop from being read as a failure of the create.
        If Err.Number <> 0 Then
            MsgBox(Err.Description)
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If
        RefreshLinks()
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        ' This uses the same ledger test as the view, so the report layout always matches the
        ' columns that were built. The Extra report gets the two extra source columns.
        If LCase(NomeContabilità) Like "partitadoppiaextra" Then
            AccessReport(Percorso_db, "DetailForDonorNoValutaExtra", 2)
        Else
            AccessReport(Percorso_db, "DetailForDonorNoValuta", 2)
        End If
        Me.Cursor = System.Windows.Forms.Cursors.Default
		
	End Sub
	''' <summary>
	''' Builds the same view without the currency columns DValuta, TassoCambio and idTransazione,
	''' and without the extra-ledger join, then opens the project grand-total report.
	''' </summary>
	Private Sub Command23_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command23.Click
		
		If Not IsDate(DCInterim.Text) Then
			DCInterim.Focus()
			Exit Sub
		End If
		
		If IsNt(DataInizio) Or IsNt(DataFine) Or IsNt(Id_Progetto) Then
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
        Esiste = False
        ' The result is read after the create: links are refreshed only when the view did not
        ' exist before this call.
        Esiste = TrovaVIEW("dettaglispese")
		sql = "drop view dettaglispese  "
		EseguiSqlComm(sql)
        Err.Clear()
        sql = "create view dettaglispese as "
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
        sql = sql & vbCrLf & " progetti.TitoloBreve, "
        sql = sql & vbCrLf & " progetti.number, "
        sql = sql & vbCrLf & " progetti.IdDateStart, "
        sql = sql & vbCrLf & " progetti.IdDateEnd, "
        sql = sql & vbCrLf & " progetti.IdDateProroga, "
        sql = sql & vbCrLf & " progetti.ProjectLocation,"
        sql = sql & vbCrLf & " progetti.kindofproject,"
        sql = sql & vbCrLf & " Conti.IdProgetto"
        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " Conti "
        sql = sql & vbCrLf & " INNER JOIN " & NomeContabilità & " ON Conti.IdConto = " & NomeContabilità & ".IDConto"
        sql = sql & vbCrLf & " INNER JOIN progetti ON progetti.id = conti.IDprogetto"
        sql = sql & vbCrLf & " WHERE (" & NomeContabilità & ".DataReport between "
        sql = sql & StringaData(DataInizio)
        sql = sql & vbCrLf & " And "
        sql = sql & StringaData(DataFine)
        sql = sql & vbCrLf & " AND Conti.IdProgetto=" & Id_Progetto
        sql = sql & vbCrLf & ") and (NOT EXISTS"
        sql = sql & vbCrLf & " (SELECT idconto FROM  " & NomeContabilità & " AS B "
        sql = sql & vbCrLf & "  WHERE"
        sql = sql & vbCrLf & " B.NumeroTransazione = " & NomeContabilità & ".NumeroTransazione"
        sql = sql & vbCrLf & " and B.idsede = " & NomeContabilità & ".idsede"
        sql = sql & vbCrLf & " and ("
        sql = sql & vbCrLf & " b.idconto = " & Id_contoApertura()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraP()
        sql = sql & vbCrLf & " or"
        sql = sql & vbCrLf & " b.idconto = " & Id_contoChiusuraE()
        sql = sql & vbCrLf & " )))  "
        sql = sql & vbCrLf & " ORDER BY Conti.ContoReport, " & NomeContabilità & ".DataReport, " & NomeContabilità & ".Ref_Nr"
        cn.Execute(sql)
        If Err.Number <> 0 Then
            MsgBox(Err.Description)
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        If Not Esiste Then RefreshLinks()
		
		AccessReport(Percorso_db, "GrandTotalForProjectNV", 2)
		
		Me.Cursor = System.Windows.Forms.Cursors.Default
		
	End Sub
	''' <summary>
	''' Opens the exchange-rate report directly, with no checks on the period or the project.
	''' </summary>
	Private Sub Command24_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command24.Click
		
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		
		AccessReport(Percorso_db, "Exchange Rates", 2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	''' <summary>
	''' Shows budget against expenditure for the chosen periods through StampaBudgetPeriodiMAE. Any
	''' runtime error goes to ErrHandler, which shows its text and resumes at the cursor reset.
	''' </summary>
	Private Sub Command25_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command25.Click
		Dim Report As String
		
		On Error GoTo ErrHandler
		
		If Not IsDate(DCInterim.Text) Then
			DCInterim.Focus()
			Exit Sub
		End If
		
		If IsNt(DataInizio) Or IsNt(DataFine) Or IsNt(Id_Progetto) Then
            MsgBox(S_NonCompleto)
			DataCombo3.Focus()
			Exit Sub
		End If
		
		If DataInizio > DataFine Then
            MsgBox(S_WrongDate)
			DataCombo3.Focus()
			Exit Sub
		End If
		
		If IsNt(DataInizio) Or IsNt(DataFine) Or IsNt(Id_Progetto) Then
            MsgBox(S_NonCompleto)
			DataCombo3.Focus()
			Exit Sub
		End If
		
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		' CInt fails on text that is not numeric, and the error handler then reports it; N_Interim
		' is kept for the period routine and for the report choice below.
		N_Interim = CInt(Colonne.Text)
		' Leaving here goes through the cursor reset at Exit_Renamed.
		If IsNt(StringaNome) Then GoTo Exit_Renamed
        StampaBudgetPeriodiMAE(StringaNome, CInt(Revisions.Text), N_Interim, ArrDate, DataFine)
		Close_rrcd()
		RefreshLinks()
		If Exho Then
			' Only two layouts exist: 1 selects the one-period report, and any other number, 0
			' included, selects the two-period report.
			Select Case N_Interim
				Case 1
					Report = "MaeBudgetAndExp01Period"
				Case Else
					Report = "MaeBudgetAndExp02Periods"
			End Select
		Else
			Select Case N_Interim
				Case 1
					Report = "MaeBudgetAndExp01PeriodNoE"
				Case Else
					Report = "MaeBudgetAndExp02PeriodsNoE"
			End Select
		End If
		' The form is made visible again before the report opens.
		Me.Visible = True
		AccessReport(Percorso_db, Report, 2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
Exit_Renamed: 
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Exit Sub
		
ErrHandler: 
        MsgBox(Err.Description)
		Resume Exit_Renamed
	End Sub
	''' <summary>
	''' Budget and interim periods, as Command25 without MAE: StampaBudgetPeriodi, like the other
	''' budget buttons' routines, reads the form's ledger (NomeContabilità) and picks the budget
	''' columns of the chosen currency (Id_Valuta) itself; it builds PreparaStampaBudgetTmp and
	''' AAARep, which the report reads.
	''' </summary>
	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		' Follows the same order as Command25: it validates, fills N_Interim from Colonne, builds
		' the data, closes, refreshes links, then picks between the E and NoE report.
		Dim Report As String
		
		On Error GoTo ErrHandler
		
		If Not IsDate(DCInterim.Text) Then
			DCInterim.Focus()
			Exit Sub
		End If
		
		If IsNt(DataInizio) Or IsNt(DataFine) Or IsNt(Id_Progetto) Then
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
		N_Interim = CInt(Colonne.Text)
		' Leaving here skips Exit_Renamed, so the cursor set above is not reset by this path.
		If IsNt(StringaNome) Then Exit Sub
		StampaBudgetPeriodi(StringaNome, CInt(Revisions.Text), N_Interim, ArrDate, DataFine)
		Close_rrcd()
		' Links are refreshed after the data routine and Close_rrcd, so the report opens on the
		' data just written.
		RefreshLinks()
		If Exho Then
			Report = "BudgetAndInterim"
		Else
			Report = "BudgetAndInterimNoE"
		End If
		Me.Visible = True
		AccessReport(Percorso_db, Report, 2)
Exit_Renamed: 
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Exit Sub
		
ErrHandler: 
        MsgBox(Err.Description)
		Resume Exit_Renamed
	End Sub
	Private Sub Command4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Enter
		' The report needs an interim date; without one the focus goes back to its box.
		If Not IsDate(DCInterim.Text) Then DCInterim.Focus()
	End Sub
	''' <summary>
	''' Budget and its revisions up to the number in Revisions: StampaBudgetRevision builds
	''' PreparaStampaBudgetRevised, in the chosen currency (Id_Valuta) as Command4's routine.
	''' </summary>
	Private Sub Command5_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command5.Click
		Dim Report As String
		
		If Not IsDate(DCInterim.Text) Then
			DCInterim.Focus()
			Exit Sub
		End If
		
		If IsNt(DataInizio) Or IsNt(DataFine) Or IsNt(Id_Progetto) Then
            MsgBox(S_NonCompleto)
			DataCombo3.Focus()
			Exit Sub
		End If
		
		If DataInizio > DataFine Then
            MsgBox(S_WrongDate)
			DataCombo3.Focus()
			Exit Sub
		End If
		
		' N_Interim is not read from Colonne here, so StampaBudgetRevision receives whatever value
		' the last period-based button left.
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		If IsNt(StringaNome) Then Exit Sub
		' Revisions.Text goes through CInt with no error handler in this method, so a non-numeric
		' value raises its error to the caller.
		StampaBudgetRevision(StringaNome, CInt(Revisions.Text), N_Interim, ArrDate, DataFine)
		Close_rrcd()
		RefreshLinks()
		If Exho Then
			Report = "BudgetAndRevision"
		Else
			Report = "BudgetAndRevisionNoE"
		End If
		Me.Visible = True
		AccessReport(Percorso_db, Report, 2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	''' <summary>
	''' The form's currency button: StampaValutaBudgetSpese is the currency twin of Command3's
	''' StampaBudgetSpese, from the currency ledger PartitaDoppiaValuta; it builds
	''' PreparaStampaSpeseTmp and PreparaStampaSpese, which the report reads.
	''' </summary>
	Private Sub Command37_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command37.Click
		Dim Report As String
		
		If Not IsDate(DCInterim.Text) Then
			DCInterim.Focus()
			Exit Sub
		End If
		
		If IsNt(DataInizio) Or IsNt(DataFine) Or IsNt(Id_Progetto) Then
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
		' The number of periods comes from Colonne, as in the other period buttons.
		N_Interim = CInt(Colonne.Text)
		If IsNt(StringaNome) Then Exit Sub
		' The currency ledger is loaded first, because the routine on the next line reads from it.
		CaricaPartitadoppiaValuta()
		StampaValutaBudgetSpese(StringaNome, CInt(Revisions.Text), N_Interim, ArrDate, DataFine)
		Close_rrcd()
		RefreshLinks()
		If Exho Then
			Report = "TotalExpensesCurr"
		Else
			Report = "TotalExpensesCurrNoE"
		End If
		Me.Visible = True
		AccessReport(Percorso_db, Report, 2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub
	''' <summary>
	''' Shows expenses by period through StampaBudgetSpese, which, unlike the other budget routines,
	''' also receives the start date. The report is chosen by how many periods are asked for.
	''' </summary>
	Private Sub Command3_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command3.Click
		Dim Report As String
		
		If Not IsDate(DCInterim.Text) Then
			DCInterim.Focus()
			Exit Sub
		End If
		
		If IsNt(DataInizio) Or IsNt(DataFine) Or IsNt(Id_Progetto) Then
            MsgBox(S_NonCompleto)
			DataCombo3.Focus()
			Exit Sub
		End If
		
		If DataInizio > DataFine Then
            MsgBox(S_WrongDate)
			DataCombo3.Focus()
			Exit Sub
		End If
		
		If IsNt(DataInizio) Or IsNt(DataFine) Or IsNt(Id_Progetto) Then
            MsgBox(S_NonCompleto)
			DataCombo3.Focus()
			Exit Sub
		End If
		
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		On Error GoTo ErrHandler
		' From this line on, a bad number in Colonne or Revisions or a failure in the data routine
		' reaches ErrHandler. Earlier failures are not covered by the handler.
		N_Interim = CInt(Colonne.Text)
		If IsNt(StringaNome) Then GoTo Exit_Renamed
		
		StampaBudgetSpese(StringaNome, CInt(Revisions.Text), N_Interim, ArrDate, DataFine, DataInizio)
		Close_rrcd()
		RefreshLinks()
		' Values 1 to 12 each have their own layout: Colonne "7" gives "Expenses07", or
		' "Expenses07NoE" when Exho is False. Any other value, including 0 or 13, falls to the
		' plain "Expenses" report.
		If Exho Then
			Select Case N_Interim
				Case 1
					Report = "Expenses01"
				Case 2
					Report = "Expenses02"
				Case 3
					Report = "Expenses03"
				Case 4
					Report = "Expenses04"
				Case 5
					Report = "Expenses05"
				Case 6
					Report = "Expenses06"
				Case 7
					Report = "Expenses07"
				Case 8
					Report = "Expenses08"
				Case 9
					Report = "Expenses09"
				Case 10
					Report = "Expenses10"
				Case 11
					Report = "Expenses11"
				Case 12
					Report = "Expenses12"
				Case Else
					Report = "Expenses"
			End Select
		Else
			Select Case N_Interim
				Case 1
					Report = "Expenses01NoE"
				Case 2
					Report = "Expenses02NoE"
				Case 3
					Report = "Expenses03NoE"
				Case 4
					Report = "Expenses04NoE"
				Case 5
					Report = "Expenses05NoE"
				Case 6
					Report = "Expenses06NoE"
				Case 7
					Report = "Expenses07NoE"
				Case 8
					Report = "Expenses08NoE"
				Case 9
					Report = "Expenses09NoE"
				Case 10
					Report = "Expenses10NoE"
				Case 11
					Report = "Expenses11NoE"
				Case 12
					Report = "Expenses12NoE"
				Case Else
					Report = "ExpensesNoE"
			End Select
		End If
		' The cursor is set to Default here and again at Exit_Renamed; the second reset also
		' covers the early exit and the error path.
		Me.Visible = True
		AccessReport(Percorso_db, Report, 2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		
Exit_Renamed: 
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Exit Sub
		
' The error text is shown, and Resume then clears the error and passes through the cursor reset
' before leaving.
ErrHandler: 
        MsgBox(Err.Description)
		Resume Exit_Renamed
	End Sub
End Class
