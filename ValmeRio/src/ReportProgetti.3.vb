' Builds and opens Access reports for one project over the date range and project picked on the
' form. Command11 and Command21 follow the same path: check the dates and project, index the
' ledger through creaindecModSpeseSingleProject, drop and recreate the dettaglispese view from
' Conti, the ledger table named by NomeContabilità and progetti, refresh links when needed, then
' call AccessReport on Percorso_db. Command16 instead counts whole years between two dates, passes
' that count to StampaBudgetSpeseYear and picks a report by it. The handlers read shared values
' such as DataInizio, DataFine, Id_Progetto, sql and Esiste, so each one sets what it needs before
' use.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Partial Friend Class ReportProgetti
    Inherits System.Windows.Forms.Form

	''' <summary>
	''' Rebuilds dettaglispese for the chosen project and range and opens DetailForDonorNoValuta on
	''' it; the view built here has no DValuta or Badge columns, unlike the one Command21 builds.
	''' </summary>
	Private Sub Command11_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command11.Click

		' DCInterim must hold a date, although this handler does not read its value afterwards.
		If IsDate(DCInterim.Text) = False Then
            DCInterim.Focus()
            Exit Sub
        End If

        ' Missing start date, end date or project stops the handler with S_NonCompleto; only a
        ' complete set goes on to the order check of the two dates.
        If IsNothing.IsNt(DataInizio) Or IsNothing.IsNt(DataFine) Or IsNothing.IsNt(Id_Progetto) Then
            MsgBox(S_NonCompleto)
            DataCombo3.Focus()
            Exit Sub
        Else
            If DataInizio > DataFine Then
                MsgBox(S_WrongDate)
                DataCombo3.Focus()
                Exit Sub
            End If
        End If


		' The indexes are added before the view is rebuilt, so the view's joins and its NOT EXISTS
		' lookup can use them.
		Call creaindecModSpeseSingleProject()

		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		' Errors up to the create are skipped, so if the drop below raises because the view is absent,
		' the create still runs.
		On Error Resume Next


        ' Esiste is read before the drop, so it records whether the view existed beforehand; a
        ' newly created view is what triggers RefreshLinks further down.
        Esiste = False
        Esiste = TrovaVIEW("dettaglispese")

        sql = "drop view dettaglispese  "
        EseguiSqlComm(sql)

        ' The view is rebuilt on each click because the dates, currency and project are written
        ' into its text as literals, not passed as parameters.
        sql = "create view dettaglispese as "
        sql = sql & vbCrLf & " SELECT top 100 percent" ' aggiunto Top100 perche con Access 2013 appare un messaggio di warning
        ' The range and Id_Valuta become constant columns on every row, so a report can show
        ' DataInizio, datafine and idValutaReport without asking for them again.
        sql = sql & StringaData(DataInizio) & " as DataInizio, " & StringaData(DataFine) & " as datafine, " & Id_Valuta & " as idValutaReport, "
        sql = sql & vbCrLf & " Conti.ContoReport, "
        sql = sql & vbCrLf & " Conti.NomeConto, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".NumeroTransazione, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".IDsede, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".IDConto, "
        ' Each row keeps one signed amount: for example, deposits 100 and withdrawals 30 give
        ' ImportoDepositi 70, and the same subtraction of AvereRendiconto from DareRendiconto
        ' gives EuroDepositi.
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

        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " Conti "
        sql = sql & vbCrLf & " INNER JOIN " & NomeContabilità & " ON Conti.IdConto = " & NomeContabilità & ".IDConto"
        sql = sql & vbCrLf & " INNER JOIN progetti ON progetti.id = conti.IDprogetto"

        ' Rows are kept only when their DataReport lies inside the range, bounds included, and
        ' their account belongs to Id_Progetto.
        sql = sql & vbCrLf & " WHERE (" & NomeContabilità & ".DataReport between " & StringaData(DataInizio)
        sql = sql & vbCrLf & " And " & StringaData(DataFine)
        sql = sql & vbCrLf & " AND Conti.IdProgetto=" & Id_Progetto
        ' A ledger row is dropped when any row with the same NumeroTransazione and idsede is
        ' posted to one of the three accounts these functions return; for example, if transaction
        ' 57 at sede 2 has one line on the opening account, every line of 57 at sede 2 leaves the
        ' view.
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

        ' Rows come out grouped by ContoReport, then by report date and Ref_Nr within each
        ' account.
        sql = sql & vbCrLf & " ORDER BY Conti.ContoReport, " & NomeContabilità & ".DataReport, " & NomeContabilità & ".Ref_Nr"
        ' From here on errors are no longer skipped: a failure creating the view or opening the
        ' report shows its description.
        On Error GoTo ErrHandler
        cn.Execute(sql)
        ' Links are refreshed only when the view did not exist before this click.
        If Esiste = False Then RefreshLinks()
        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        AccessReport(Percorso_db, "DetailForDonorNoValuta", 2)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Exit Sub
ErrHandler:
        MsgBox(Err.Description)
        ' Resume Next continues with the statement after the one that failed, so a failed create
        ' still goes on to open the report.
        Resume Next
	End Sub

	''' <summary>
	''' Indexes the columns by which the dettaglispese view of one project reads the ledger: its
	''' account, report date, transaction number and sede, and the accounts' project. It builds no
	''' view and changes no row (Command22 opens the same report without it); Add_Index rebuilds
	''' an index that is already there.
	''' </summary>
	Private Sub creaindecModSpeseSingleProject()
		On Error Resume Next
		Add_Index(NomeContabilità, "IDConto")
		Add_Index(NomeContabilità, "DataReport")
		Add_Index(NomeContabilità, "NumeroTransazione")
		Add_Index(NomeContabilità, "IdSede")
		Add_Index("Conti", "IdProgetto")
	End Sub


	''' <summary>
	''' Opens BilancioBItemsProgetto straight away, with no date or project checks and no view
	''' rebuilt.
	''' </summary>
	Private Sub Command15_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command15.Click
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		AccessReport(Percorso_db, "BilancioBItemsProgetto", 2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub

	''' <summary>
	''' Produces the budget-and-expense report by fiscal year, choosing one of the numbered reports
	''' from the count of whole years in the span.
	''' </summary>
	Private Sub Command16_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command16.Click
        Dim MyReport As String
        ' With no fiscal month and year the handler returns without any message.
        If IsNothing.IsNt(MeseAnnoFiscale.Text) Then Exit Sub


        If IsDate(DCInterim.Text) = False Then
            DCInterim.Focus()
            Exit Sub
        End If
        ' Datainiziotrans is the start of the span whose length in years picks the report, so it
        ' must be a date too.
        If IsDate(Datainiziotrans.Text) = False Then
            Datainiziotrans.Focus()
            Exit Sub
        End If
        If IsNothing.IsNt(DataInizio) Or IsNothing.IsNt(DataFine) Or IsNothing.IsNt(Id_Progetto) Then
            MsgBox(S_NonCompleto)
            DataCombo3.Focus()
            Exit Sub
        Else
            If DataInizio > DataFine Then
                MsgBox(S_WrongDate)
                DataCombo3.Focus()
                Exit Sub
            End If
        End If

        If IsNothing.IsNt(DataInizio) Or IsNothing.IsNt(DataFine) Or IsNothing.IsNt(Id_Progetto) Then
            MsgBox(S_NonCompleto)
            DataCombo3.Focus()
            Exit Sub

        End If


		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
		Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        ' Colonne is recomputed before it is read into N_Interim. It holds the whole years between
        ' the two dates: 800 days / 365 = 2.19, and Int gives 2. Int rounds down, so a span of
        ' -100 days gives -1.
        Colonne.Text = Int(DateDiff(DateInterval.Day, CDate(Datainiziotrans.Text), CDate(DCInterim.Text)) / 365)
        N_Interim = Colonne.Text
        ' Lets pending window messages run, so the new Colonne value can show before the longer
        ' work below.
        Application.DoEvents()
        ' Without StringaNome there is nothing to pass to StampaBudgetSpeseYear, so the cursor is
        ' restored before leaving.
        If IsNothing.IsNt(StringaNome) Then
            Me.Cursor = System.Windows.Forms.Cursors.Default
            Exit Sub
        End If
        ' Close_rrcd and RefreshLinks run after this call and before the report opens, in that
        ' order.
        StampaBudgetSpeseYear(StringaNome, Revisions.Text, N_Interim, ArrDate, DataFine, MeseAnnoFiscale.Text, DataInizio)
        Close_rrcd()
        RefreshLinks()
        ' Exho's result chooses between the two families of report names; the NoE family is used
        ' when it is not True.
        If Exho() = True Then
            ' The year count maps straight onto the name: 3 gives BudgetAndExpFiscalYear03. Zero,
            ' negative counts and counts above 12 fall to the name without a number.
            Select Case N_Interim
                Case 1
                    MyReport = "BudgetAndExpFiscalYear01"
                Case 2
                    MyReport = "BudgetAndExpFiscalYear02"
                Case 3
                    MyReport = "BudgetAndExpFiscalYear03"
                Case 4
                    MyReport = "BudgetAndExpFiscalYear04"
                Case 5
                    MyReport = "BudgetAndExpFiscalYear05"
                Case 6
                    MyReport = "BudgetAndExpFiscalYear06"
                Case 7
                    MyReport = "BudgetAndExpFiscalYear07"
                Case 8
                    MyReport = "BudgetAndExpFiscalYear08"
                Case 9
                    MyReport = "BudgetAndExpFiscalYear09"
                Case 10
                    MyReport = "BudgetAndExpFiscalYear10"
                Case 11
                    MyReport = "BudgetAndExpFiscalYear11"
                Case 12
                    MyReport = "BudgetAndExpFiscalYear12"
                Case Else
                    MyReport = "BudgetAndExpFiscalYear"
            End Select
        Else
            Select Case N_Interim
                Case 1
                    MyReport = "BudgetAndExpFiscalYear01NoE"
                Case 2
                    MyReport = "BudgetAndExpFiscalYear02NoE"
                Case 3
                    MyReport = "BudgetAndExpFiscalYear03NoE"
                Case 4
                    MyReport = "BudgetAndExpFiscalYear04NoE"
                Case 5
                    MyReport = "BudgetAndExpFiscalYear05NoE"
                Case 6
                    MyReport = "BudgetAndExpFiscalYear06NoE"
                Case 7
                    MyReport = "BudgetAndExpFiscalYear07NoE"
                Case 8
                    MyReport = "BudgetAndExpFiscalYear08NoE"
                Case 9
                    MyReport = "BudgetAndExpFiscalYear09NoE"
                Case 10
                    MyReport = "BudgetAndExpFiscalYear10NoE"
                Case 11
                    MyReport = "BudgetAndExpFiscalYear11NoE"
                Case 12
                    MyReport = "BudgetAndExpFiscalYear12NoE"
                Case Else
                    MyReport = "BudgetAndExpFiscalYearNoE"
            End Select
        End If

        ' The form is made visible again before the report opens.
        Me.Visible = True

		AccessReport(Percorso_db, MyReport, 2)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Cursor = System.Windows.Forms.Cursors.Default
	End Sub

	''' <summary>
	''' Closes the form with no further checks.
	''' </summary>
	Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        Me.Close()
	End Sub


    ''' <summary>
    ''' Opens DetailForDonorNoValuta1 only after the user answers Yes to S_Sicuro; no view is
    ''' rebuilt and no date or project is checked here.
    ''' </summary>
    Private Sub Command20_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command20.Click
        If MsgBox(S_Sicuro, MsgBoxStyle.Question + MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            Exit Sub
        End If

        Me.Cursor = System.Windows.Forms.Cursors.AppStarting

        AccessReport(Percorso_db, "DetailForDonorNoValuta1", 2)


        Me.Cursor = System.Windows.Forms.Cursors.Default
    End Sub

    ''' <summary>
    ''' Rebuilds dettaglispese like Command11, with two more columns, and opens three total-expense
    ''' reports one after the other.
    ''' </summary>
    Private Sub Command21_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command21.Click

        If IsDate(DCInterim.Text) = False Then
            DCInterim.Focus()
            Exit Sub
        End If

        If IsNothing.IsNt(DataInizio) Or IsNothing.IsNt(DataFine) Or IsNothing.IsNt(Id_Progetto) Then
            MsgBox(S_NonCompleto)
            DataCombo3.Focus()
            Exit Sub
        Else
            If DataInizio > DataFine Then
                MsgBox(S_WrongDate)
                DataCombo3.Focus()
                Exit Sub
            End If
        End If


        Call creaindecModSpeseSingleProject()

        Me.Cursor = System.Windows.Forms.Cursors.AppStarting
        On Error Resume Next


        Esiste = False
        Esiste = TrovaVIEW("dettaglispese")
        sql = "drop view dettaglispese  "
        EseguiSqlComm(sql)

        sql = "create view dettaglispese as "
        sql = sql & vbCrLf & " SELECT top 100 percent" ' aggiunto Top100 perche con Access 2013 appare un messaggio di warning
        sql = sql & StringaData(DataInizio) & " as DataInizio, " & StringaData(DataFine) & " as datafine, " & Id_Valuta & " as idValutaReport, "
        sql = sql & vbCrLf & " Conti.ContoReport, "
        sql = sql & vbCrLf & " Conti.NomeConto, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".NumeroTransazione, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".IDsede, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".IDConto, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".ImportoDepositi-" & NomeContabilità & ".ImportoPrelievi AS ImportoDepositi, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".DareRendiconto-" & NomeContabilità & ".AvereRendiconto AS EuroDepositi, "
        ' Extra column: for example, DValuta 50 and AValuta 20 give a DValuta of 30 in the view.
        sql = sql & vbCrLf & " " & NomeContabilità & ".DValuta-" & NomeContabilità & ".AValuta AS DValuta, "
        sql = sql & vbCrLf & " " & NomeContabilità & ".DataReport, "
        ' Badge is the other column this view adds; the two handlers otherwise build the same
        ' filter, joins and ordering.
        sql = sql & vbCrLf & " " & NomeContabilità & ".Badge, "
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

        sql = sql & vbCrLf & " FROM "
        sql = sql & vbCrLf & " Conti "
        sql = sql & vbCrLf & " INNER JOIN " & NomeContabilità & " ON Conti.IdConto = " & NomeContabilità & ".IDConto"
        sql = sql & vbCrLf & " INNER JOIN progetti ON progetti.id = conti.IDprogetto"

        sql = sql & vbCrLf & " WHERE (" & NomeContabilità & ".DataReport between " & StringaData(DataInizio)
        sql = sql & vbCrLf & " And " & StringaData(DataFine)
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
        On Error GoTo ErrHandler
        cn.Execute(sql)
        Esiste = False 'per forzare il rifacimwnto del COLLEGA TABELLE LINKED
        If Esiste = False Then RefreshLinks()
        ' The three reports open in this order, each through its own AccessReport call.
        AccessReport(Percorso_db, "DetailForDonerTotalexpenses", 2)
        AccessReport(Percorso_db, "DetailForDonerTotalexpenses1", 2)
        AccessReport(Percorso_db, "DetailForDonerTotalexpenses2", 2)

        Me.Cursor = System.Windows.Forms.Cursors.Default

        Exit Sub
ErrHandler:
        MsgBox(Err.Description)
        ' As in Command11, execution resumes after the failed statement, so a failure in one
        ' report call still goes on to the next.
        Resume Next

    End Sub
End Class
