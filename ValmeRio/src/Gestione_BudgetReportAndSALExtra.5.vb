' Shows a project's budget against reported amounts for a chosen currency and interim period, and
' lets the user drill into the underlying movements. Choosing a currency or period fills any empty
' date range from DataAvvio and DataClose, then runs CreaVista, Ridimensiona_riepilogo,
' Calcola_totali and VisualizzaFinanziari. Calcola_totali sums the budget column for the current
' revision from Nome_tabella and the Report column from the per-machine VisualizzaSal view. It
' then fills the total labels and a one-row grid, DataGrid3. Pressing F6 on several total fields
' builds a join and where fragment in Id_StringaFiltro, opens MovimentiSAL and hides this form.
Imports ADODB.Recordset
Imports VB = Microsoft.VisualBasic
Imports System
Imports ADODB
Imports System.Data.Sql
Imports System.Data
Imports System.Data.SqlClient
Imports System.Runtime.InteropServices.Marshal
Imports Microsoft.Win32
Imports System.Management

Partial Friend Class Gestione_BudgetReportAndSALExtra
    Inherits System.Windows.Forms.Form

	Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
	Public WithEvents DataGrid3 As System.Windows.Forms.DataGridView


	''' <summary>
	''' Enter (13) or Tab (9) confirms the period: Id_periodo is copied into N_Interim and
	''' NomeContabilità is set to "partitadoppiaextra", the ledger table that the ForLocoDaHQ filter
	''' queries.
	''' </summary>
	Private Sub DCInterim_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCInterim.KeyPress
		Dim KeyAscii As Integer = Asc(e.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
            If IsNothing.IsNt(Id_periodo) Then
                Exit Sub
            End If
            N_Interim = Id_periodo
            If IsNothing.IsNt(Id_periodo) Then
				Id_periodo = 1
			End If
			NomeContabilità = "partitadoppiaextra"
			DataInizio.Focus()
		End If
	End Sub
    Private Sub DCInterim_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCInterim.SelectedIndexChanged
        Exit Sub
        MsgBox(Err.Description)
        Resume Next
    End Sub
    ''' <summary>
    ''' The committed SelectedValue is the idautonumber key into datereport. Its iddata becomes the
    ''' combo text and the end date, and its periodo becomes the interim number. A periodo above 12
    ''' is reset to 1, so periodo 14 shows 1 in Colonne.
    ''' </summary>
    Private Sub DCInterim_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCInterim.SelectionChangeCommitted
        If Not IsNothing.IsNt(DCInterim.SelectedIndex) Then
            Dim X As Double = DCInterim.SelectedValue
            On Error GoTo Err_Renamed
            DCInterim.Text = CaricaValore("datereport", "iddata", "idautonumber", X)
            Id_periodo = CaricaValore("datereport", "periodo", "idautonumber", X)
            If IsNothing.IsNt(Id_periodo) Then
                Id_periodo = 1
            End If
            If Id_periodo > 12 Then
                Id_periodo = 1
            End If
            N_Interim = Id_periodo
            Colonne.Text = N_Interim
            DataFine.Text = DCInterim.Text
            DataFineR = DCInterim.Text
            ControllaInterim()
            DataInizio.Focus()
        End If
        Exit Sub
' Any error is shown and execution resumes at the next statement, so the remaining assignments
' still run.
Err_Renamed:
        MsgBox(Err.Description)
        Resume Next 'Forza la gestione degli errori nella routine corrente e salta la riga dove è stato generato l’errore 

    End Sub

	''' <summary>
	''' Stores the chosen currency in Id_Valuta, fills empty dates so a range is always set, then
	''' rebuilds the view and refreshes layout, totals and financial figures in that order.
	''' </summary>
	Private Sub DCValute_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DCValute.SelectionChangeCommitted
		If DCValute.SelectedValue Is Nothing Then
			Exit Sub
		End If
		Id_Valuta = DCValute.SelectedValue
		DCValute.Text = DCValute.GetItemText(DCValute.SelectedItem)
		Cursor = System.Windows.Forms.Cursors.Default
		If IsNothing.IsNt(DataInizio.Text) Then
			DataInizio.Text = DataAvvio.Text
		End If
		If IsNothing.IsNt(DataFine.Text) Then
			DataFine.Text = DataClose.Text
		End If
		CreaVista()
		Ridimensiona_riepilogo()
		Call Calcola_totali()
		VisualizzaFinanziari()
		DataGrid1.Focus()
	End Sub

	Private Sub DCValute_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCValute.Enter
		' Selects the whole text so typing replaces the current currency name.
		DCValute.Select(0, Len(DCValute.Text))
	End Sub

	''' <summary>
	''' Enter or Tab repeats the refresh without changing Id_Valuta, and here VisualizzaFinanziari
	''' runs before Calcola_totali.
	''' </summary>
	Private Sub DCValute_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCValute.KeyPress
		Dim KeyAscii As Integer = Asc(e.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			If IsNothing.IsNt(DataInizio.Text) Then
				DataInizio.Text = DataAvvio.Text
			End If
			If IsNothing.IsNt(DataFine.Text) Then
				DataFine.Text = DataClose.Text
			End If
			CreaVista()
			Ridimensiona_riepilogo()
			VisualizzaFinanziari()
			Call Calcola_totali()
			DataGrid1.Focus()
		End If
	End Sub

	''' <summary>
	''' KeyData divided by &amp;H10000 leaves only the Shift, Ctrl and Alt bits, so Shift = 0 means
	''' F6 was pressed alone. The fragment aliases movements as P and keeps rows of this project
	''' whose contact has idcontatto &gt; 0 and idstato &gt; 1.
	''' </summary>
	Private Sub DebitiFornitori_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DebitiFornitori.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		If KeyCode = System.Windows.Forms.Keys.F6 And Shift = 0 Then
			sql = " inner join contatti on P.idcontatto=contatti.idcontatto"
			sql = sql & vbCrLf & "  where "

			sql = sql & vbCrLf & "  idprogettorendiconto = " & Id_Progetto
			sql = sql & vbCrLf & "  and "
			sql = sql & vbCrLf & " P.idcontatto > 0 and contatti.idstato> 1"
			' The end bound is exclusive and set to the day after DataFine, so a whole end day is
			' included whatever its time part. DateSerial rolls over, so 31 March plus one day
			' gives 1 April. DataRep selects the report date column instead of the transaction
			' date.
			If IsDate(DataFine.Text) Then
				sql = sql & vbCrLf & "  and P"
				If DataRep = False Then
					sql = sql & vbCrLf & ".datatransazione "
				Else
					sql = sql & vbCrLf & ".DataReport "
				End If
				sql = sql & vbCrLf & "  <" & MinoreStringaData(DateSerial(Year(DataFine.Text), Month(DataFine.Text), Day(DataFine.Text) + 1))

			End If
			' The filter reaches MovimentiSAL through the shared Id_StringaFiltro. This form is
			' hidden, not closed, so it can be shown again.
			Id_StringaFiltro = sql
            LoadForm("MovimentiSAL", True)
            Me.Hide()
            Exit Sub

		End If
	End Sub

	Private Sub ExpLoco_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ExpLoco.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000
		If KeyCode = System.Windows.Forms.Keys.F6 And Shift = 0 And IsDate(DataInizio.Text) And IsDate(DataFine.Text) Then
            ' Keeps the text of StringaLocoExpSal from its first "inner join" to the end. The
            ' filter therefore reuses that query's joins and conditions without its select list.
            ' The function is called four times with the same dates.
            Stringa = vbCrLf & Mid(StringaLocoExpSal(CDate(DataInizio.Text), CDate(DataFine.Text)), InStr(1, StringaLocoExpSal(CDate(DataInizio.Text), CDate(DataFine.Text)), "inner join"), Len(StringaLocoExpSal(CDate(DataInizio.Text), CDate(DataFine.Text))) - InStr(1, StringaLocoExpSal(CDate(DataInizio.Text), CDate(DataFine.Text)), "inner join") + 1)

            Id_StringaFiltro = Stringa
            LoadForm("MovimentiSAL", True)
            Me.Hide()
        End If

	End Sub

	''' <summary>
	''' Same filter shape as the supplier debts, plus an EXISTS condition. It keeps a movement only
	''' if another line with the same NumeroTransazione and IdSede, in the table named by
	''' NomeContabilità, has an account group matching C.IV.%.1. The idtransazione test stops the
	''' row from matching itself, and the bound is formatted with StringaData.
	''' </summary>
	Private Sub ForLocoDaHQ_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles ForLocoDaHQ.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		Dim Shift As Short = eventArgs.KeyData \ &H10000

		If KeyCode = System.Windows.Forms.Keys.F6 And Shift = 0 Then
			sql = " inner join contatti on p.idcontatto=contatti.idcontatto"
			sql = sql & vbCrLf & "  where "

			sql = sql & vbCrLf & "  idprogettorendiconto = " & Id_Progetto
			sql = sql & vbCrLf & "  and "
			sql = sql & vbCrLf & "  contatti.idstato> 1"
			sql = sql & vbCrLf & "   and  exists "
			sql = sql & vbCrLf & "   ("
			sql = sql & vbCrLf & "    select D.idconto from  " & NomeContabilità & " D  inner join conti on conti.idconto=D.idconto   "
			sql = sql & vbCrLf & "   where D.numerotransazione =p.NumeroTransazione"
			sql = sql & vbCrLf & "   and D.idsede =p.IdSede"
			sql = sql & vbCrLf & "  and "
			sql = sql & vbCrLf & "  (conti.IdGruppi like N'C.IV.%.1')"
			sql = sql & vbCrLf & "  and not "
			sql = sql & vbCrLf & "  (d.idtransazione=p.idtransazione)"
			sql = sql & vbCrLf & "   )     "
			If IsDate(DataFine.Text) Then
				sql = sql & vbCrLf & "  and P"
				If DataRep = False Then
					sql = sql & vbCrLf & ".datatransazione  "
				Else
					sql = sql & vbCrLf & ".DataReport  "
				End If
				sql = sql & vbCrLf & "  <" & StringaData(DateSerial(Year(DataFine.Text), Month(DataFine.Text), Day(DataFine.Text) + 1))

			End If
			Id_StringaFiltro = sql
            LoadForm("MovimentiSAL", True)
            Me.Hide()
        End If

	End Sub

	''' <summary>
	''' Resets the totals, then picks the budget column from N_revisione. For revision 0 it uses
	''' budgetapproved when the currency is 1001 or differs from the project's report currency, and
	''' budgetproposal otherwise. Revisions 1 to 5 use budgetrevised1 to budgetrevised5.
	''' </summary>
	Private Sub Calcola_totali()
		V_budget = 0
		V_contabilità = 0
		V_contabilitàEl = 0
		V_Report = 0
		On Error GoTo Err_Renamed
		V_budget = 0

		Dim Rs1 As ADODB.Recordset = New ADODB.Recordset()
		' An unset currency defaults to 1001.
		If IsNothing.IsNt(Id_Valuta) Then
			Id_Valuta = 1001
		End If
		If N_revisione = 0 Then
			If Id_Valuta = 1001 Or Id_Valuta <> ValutaIdeale.F_ValutaReport(Id_Progetto) Then
				sql = "SELECT Sum(budgetapproved) AS TotaleBudget FROM " & Nome_tabella
			Else
				sql = "SELECT Sum(budgetproposal) AS TotaleBudget FROM " & Nome_tabella
			End If
		ElseIf N_revisione = 1 Then
			sql = "SELECT Sum(budgetrevised1) AS TotaleBudget FROM " & Nome_tabella
		ElseIf N_revisione = 2 Then
			sql = "SELECT Sum(budgetrevised2) AS TotaleBudget FROM " & Nome_tabella
		ElseIf N_revisione = 3 Then
			sql = "SELECT Sum(budgetrevised3) AS TotaleBudget FROM " & Nome_tabella
		ElseIf N_revisione = 4 Then
			sql = "SELECT Sum(budgetrevised4) AS TotaleBudget FROM " & Nome_tabella
		ElseIf N_revisione = 5 Then
			sql = "SELECT Sum(budgetrevised5) AS TotaleBudget FROM " & Nome_tabella
		End If
		Rs1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		s_budgetapproved.Text = 0
		V_budget = 0
		If Not IsNothing.IsNt(Rs1.Fields(0).Value) Then
			' For revisions above 0: a 1001 report currency shows the sum as is. With a budget
			' rate and currency 1001, the sum is divided by the rate, so 120000 at rate 1.2 shows
			' 100,000.00. With a rate in another currency the raw sum is shown, and with no rate
			' both labels show zero.
			If N_revisione = 0 Then
				s_budgetapproved1.Text = FormatNumber(Rs1.Fields(0).Value, 2)
				s_budgetapproved.Text = FormatNumber(Rs1.Fields(0).Value, 2)
			Else
				If ValutaIdeale.F_ValutaReport(Id_Progetto) = 1001 Then 'Voglio la vista in EUR
					s_budgetapproved1.Text = FormatNumber(Rs1.Fields(0).Value, 2)
					s_budgetapproved.Text = FormatNumber(Rs1.Fields(0).Value, 2)
				ElseIf Not IsNothing.IsNt(GestisciBudgetTmp.F_TassoBudget(Id_Progetto)) And Id_Valuta = 1001 Then
					'se io posso vedere il Budget riclassificato che è dato in da budgetproposal/TassoBudget e Id_Valuta=1001 vedo che il budget è quello reclassificato
					s_budgetapproved1.Text = FormatNumber(Rs1.Fields(0).Value / GestisciBudgetTmp.F_TassoBudget(Id_Progetto), 2)
					s_budgetapproved.Text = FormatNumber(Rs1.Fields(0).Value / GestisciBudgetTmp.F_TassoBudget(Id_Progetto), 2)
				Else
					If Not IsNothing.IsNt(GestisciBudgetTmp.F_TassoBudget(Id_Progetto)) Then
						s_budgetapproved1.Text = FormatNumber(Rs1.Fields(0).Value, 2)
						s_budgetapproved.Text = FormatNumber(Rs1.Fields(0).Value, 2)
					Else
						s_budgetapproved.Text = FormatNumber((0), 2)
						s_budgetapproved1.Text = FormatNumber((0), 2)
					End If
				End If
			End If
		Else
			s_budgetapproved1.Text = FormatNumber((0), 2)
		End If
		' V_budget is read back from the formatted label and both labels are reformatted from it,
		' so they always agree.
		V_budget = s_budgetapproved1.Text
		Rs1.Close()
		s_budgetapproved.Text = FormatNumber(V_budget, 2)
		s_budgetapproved1.Text = FormatNumber(V_budget, 2)
		V_contabilità = 0
		V_contabilitàEl = 0
		V_Report = 0

		' From here errors are ignored, so a missing view or a null sum leaves the reported totals
		' at 0.
		On Error Resume Next
		sql = "SELECT "
		sql = sql & vbCrLf & " Sum(Report) AS Report "

		sql = sql & vbCrLf & " FROM VisualizzaSal" & NomePc
		rrcd1.Open(sql, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		If Not rrcd1.EOF Then
			If Not IsNothing.IsNt(rrcd1.Fields("Report").Value) Then
				V_contabilità = rrcd1.Fields("Report").Value
			End If
			V_contabilitàEl = V_contabilità
		End If
		rrcd1.Close()


		S_contabilitàElegibile.Text = FormatNumber(V_contabilitàEl, 2)
		S_contabilità1.Text = FormatNumber(V_contabilitàEl, 2)
		PercDone.Text = FormatNumber(0, 2)
		' Remaining equals budget minus reported. The percentage is computed only when V_budget
		' passes the IsNt check, so 25000 reported against 100000 shows 25.00.
		V_Report = V_budget - V_contabilità

		S_Report.Text = FormatNumber(V_Report, 2)
		If Not IsNothing.IsNt(V_budget) Then
			PercDone.Text = FormatNumber((V_contabilitàEl / V_budget) * 100, 2)
		End If

		' One total row padded with constant columns so the fixed indexes used below apply: 0 id,
		' 1 to 3 text, 4 Budget, 5 Report, 6 Diff, 7 Perc Done, 8 Partner, 9 to 11 zeros. The CASE
		' avoids dividing by a zero budget.
		sql = "SELECT "
		sql = sql & vbCrLf & " 0, "
		sql = sql & vbCrLf & " '', "
		sql = sql & vbCrLf & " '',"
		sql = sql & vbCrLf & " '',"
		sql = sql & vbCrLf & " sum(Budget) as Budget, "
		sql = sql & vbCrLf & " sum(Report) as Report ,"
		sql = sql & vbCrLf & " Sum(Budget) - Sum(Report)  AS Diff,"
		sql = sql & vbCrLf & " Case when Sum(Budget)  = 0 THEN 0  ELSE  (sum(Report)/sum( Budget)*100 ) END AS [Perc Done],"
		sql = sql & vbCrLf & " Case when Sum(Partner) IS NULL THEN 0  ELSE  sum(Partner) END AS [Partner],"
		sql = sql & vbCrLf & " 0, "
		sql = sql & vbCrLf & " 0, "
		sql = sql & vbCrLf & " 0 "

		sql = sql & vbCrLf & " FROM VisualizzaSal" & NomePc & "  Bg "
		Apri_Cs()
		Dim dtm As New DataTable
		Command03 = cs.CreateCommand
		Command03.CommandText = sql
		' The query text is also kept in StringaExportDataGrid3.
		StringaExportDataGrid3 = Command03.CommandText

		dtm.Clear()

		dtm.Load(Command03.ExecuteReader)
		Command03.Dispose()

		DataGrid3.InitializeLifetimeService()
		Dim source1 = New BindingSource(dtm, Nothing)
		DataGrid3.ReadOnly = False
		DataGrid3.DataSource = source1
		DataGrid3.AutoResizeRows()
		Cs_close(cs, Command03)

		DataGrid3.Refresh()
		DataGrid3.ReadOnly = True
		On Error GoTo Err_Renamed
		On Error Resume Next

		' Binding sets ReadOnly to False, so every column is locked again here.
		For i = 0 To DataGrid3.Columns.Count - 1
			DataGrid3.Columns.Item(i).ReadOnly = True
		Next i


		DataGrid3.Columns(0).Visible = False
		DataGrid3.Columns(1).Width = 140
		DataGrid3.Columns(2).Width = 368
		DataGrid3.Columns(3).Width = 50
		' Count - 3 is 9 with twelve columns, so columns 4 to 9 get width 95 and number format.
		' Column 7, the percentage, is then narrowed to 65. Columns 9 to 11 are hidden, so Budget
		' through Partner remain visible.
		For i = 4 To DataGrid3.Columns.Count - 3
			DataGrid3.Columns(i).Width = 95
			DataGrid3.Columns(i).DefaultCellStyle.Format = "#,##0.00"
			DataGrid3.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
		Next
		For i = 7 To 7
			DataGrid3.Columns(i).Width = 65
			DataGrid3.Columns(i).DefaultCellStyle.Format = "#,##0.00"
			DataGrid3.Columns(i).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
		Next
		For i = 9 To DataGrid3.Columns.Count - 1
			DataGrid3.Columns(i).Visible = False
		Next i

		' Clears the default selection on the single total row.
		DataGrid3.Rows(0).Selected = False
		Exit Sub
Err_Renamed:
		MsgBox(Err.Description)

	End Sub

    Private Sub FornitoriLoco_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles FornitoriLoco.KeyUp
        Dim KeyCode As Short = eventArgs.KeyCode
        Dim Shift As Short = eventArgs.KeyData \ &H10000

        If KeyCode = System.Windows.Forms.Keys.F6 And Shift = 0 And IsDate(DataInizio.Text) And IsDate(DataFine.Text) Then
            '5/2/2016 escludo gli incassi loco per lasciare solo i pagamenti loco
            Stringa = " inner join contatti on P.idcontatto=contatti.idcontatto "
            ' Keeps StringaPagatiLocoFornitori from its first "where" to the end, after a join to
            ' contatti. Its own joins are dropped, and the remaining conditions can refer to P and
            ' contatti.
            Stringa = Stringa & vbCrLf & Mid(StringaPagatiLocoFornitori(CDate(DataInizio.Text), CDate(DataFine.Text)), InStr(1, StringaPagatiLocoFornitori(CDate(DataInizio.Text), CDate(DataFine.Text)), "where"), Len(StringaPagatiLocoFornitori(CDate(DataInizio.Text), CDate(DataFine.Text))) - InStr(1, StringaPagatiLocoFornitori(CDate(DataInizio.Text), CDate(DataFine.Text)), "where") + 1)


            Id_StringaFiltro = Stringa
            LoadForm("MovimentiSAL", True)
            Me.Hide()
        End If
    End Sub
End Class
