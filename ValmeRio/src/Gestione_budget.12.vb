' Edits budget rows kept in a per-computer work table (TmpRevision followed by ApriDbSede.NomePc),
' writing one column of the current row back as the user leaves an amount box, and on save copies
' that work table into the table named by Nome_tabella and updates the matching conti rows.
' Salvataggio handles the single-field writes. SaveRecords does the bulk copy through the shared
' recordsets rrcd0 (source), rrcd1 (destination) and rrcd2 (conti), using the shared connection cn
' and moving ProgressBar1 as it goes. After SaveRecords the work table is emptied, so anything
' that reads it must refill it first.
Option Strict Off
Option Explicit On

Partial Friend Class Gestione_budget
	Inherits System.Windows.Forms.Form

	'-----------------VARIABLES-----------------'


	Private Sub Salvataggio(ByRef Nome_campo As String, ByRef Valore_campo As String)
		' Both the row id and the Contoreport box must be filled; otherwise nothing is written and
		' no message is shown.
		If IsNothing.IsNt(Me.Id.Text) Then Exit Sub
		If IsNothing.IsNt(Me.Contoreport.Text) Then Exit Sub

		Dim rs As New ADODB.Recordset

		On Error Resume Next
		' This replaces the Resume Next just above, so any failure from the Open onward jumps to
		' L0.
		On Error GoTo L0

		' Val turns the id text into a number, so "12abc" gives 12 and blank text gives 0. The
		' column name is placed straight into the query, and because id is selected first,
		' Fields(1) is the requested column.
		rs.Open("Select id," & Nome_campo & " from TmpRevision" & ApriDbSede.NomePc & " where id=" & Val(Me.Id.Text), cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

		' Update the database with the record.      
		rs.Fields(1).Value = Valore_campo
		' Ridimensiona runs only after a successful write.
		rs.Update() ' Update the database.   
		rs.Close()
		Call Ridimensiona()
		Exit Sub
' After showing the error, a pending edit is cancelled before closing, so the recordset is not
' left open or half-edited.
L0: 	MsgBox(Err.Description)
		If rs.State = ADODB.ObjectStateEnum.adStateOpen Then
			If rs.EditMode <> ADODB.EditModeEnum.adEditNone Then rs.CancelUpdate()
			rs.Close()
		End If
	End Sub
	Private Sub SaveRecords()
		On Error GoTo L1
		' The currency id found for C_Progetto is used below both to filter the work rows and to
		' stamp IdValuta on every copied row.
		C_Valuta = F_ValutaReport(C_Progetto)


		' Null quotas become 0 before copying, so the destination never receives nulls in these
		' three columns.
		Call EseguiSqlComm("update TmpRevision" & ApriDbSede.NomePc & " set quotaong =0 where quotaong is null")
		Call EseguiSqlComm("update TmpRevision" & ApriDbSede.NomePc & " set quotaterzi =0 where quotaterzi is null")
		Call EseguiSqlComm("update TmpRevision" & ApriDbSede.NomePc & " set quotaaltri =0 where quotaaltri is null")

		' The destination table is emptied first, so after the save it holds only the rows copied
		' in this pass.
		Call EseguiSqlComm("Delete from  " & Nome_tabella)


		' Work rows whose idvaluta differs from C_Valuta are deleted, so only rows in the report
		' currency are copied.
		tblInput = "delete from TmpRevision" & ApriDbSede.NomePc & " where not idvaluta = " & C_Valuta
		cn.Execute(tblInput)


		tblOutput = "Select * from TmpRevision" & ApriDbSede.NomePc
		tblInput = "select * from " & Nome_tabella
		'Apro La tabella Risultnale
		On Error GoTo L1

		rrcd1.Open(tblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)

		ProgressBar1.Visible = True
		rrcd0.Open(tblOutput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
		' With an empty work table, the code goes straight to cleanup.
		If rrcd0.EOF Then GoTo L0

		' The move to the last row comes before reading RecordCount, so the count covers the whole
		' keyset. With 4 rows, the bar starts at 25 and Passi becomes 25, the step added per row.
		rrcd0.MoveLast()
		Passo_attuale = 0
		Passi = rrcd0.RecordCount
		rrcd0.MoveFirst()
		If Passi = 1 Then
			ProgressBar1.Value = 50
		Else
			ProgressBar1.Value = 100 / Passi
			Passi = 100 / Passi
		End If
		Do While rrcd0.EOF = False
			rrcd1.AddNew()

			rrcd1.Fields("id").Value = rrcd0.Fields("id").Value
			rrcd1.Fields("idconto").Value = rrcd0.Fields("idconto").Value

			rrcd1.Fields("IdValuta").Value = C_Valuta
			rrcd1.Fields("numeroconto").Value = rrcd0.Fields("numeroconto").Value
			rrcd1.Fields("nomeconto").Value = rrcd0.Fields("nomeconto").Value
			rrcd1.Fields("IdTipoConto").Value = rrcd0.Fields("IdTipoConto").Value
			rrcd1.Fields("ContoReport").Value = rrcd0.Fields("ContoReport").Value
			' This overwrites the value set on the line above with the trimmed text.
			rrcd1.Fields("ContoReport").Value = Trim(rrcd0.Fields("ContoReport").Value)
			rrcd1.Fields("Expenses_1_1").Value = rrcd0.Fields("Expenses_1_1").Value
			rrcd1.Fields("Expenses_2_1").Value = rrcd0.Fields("Expenses_2_1").Value
			rrcd1.Fields("Expenses_1_2").Value = rrcd0.Fields("Expenses_1_2").Value
			rrcd1.Fields("Expenses_2_2").Value = rrcd0.Fields("Expenses_2_2").Value
			rrcd1.Fields("Expenses_1_3").Value = rrcd0.Fields("Expenses_1_3").Value
			rrcd1.Fields("Expenses_2_3").Value = rrcd0.Fields("Expenses_2_3").Value
			rrcd1.Fields("Expenses_1_4").Value = rrcd0.Fields("Expenses_1_4").Value
			rrcd1.Fields("Expenses_2_4").Value = rrcd0.Fields("Expenses_2_4").Value
			rrcd1.Fields("Expenses_1_5").Value = rrcd0.Fields("Expenses_1_5").Value
			rrcd1.Fields("Expenses_2_5").Value = rrcd0.Fields("Expenses_2_5").Value
			rrcd1.Fields("Expenses_1_6").Value = rrcd0.Fields("Expenses_1_6").Value
			rrcd1.Fields("Expenses_2_6").Value = rrcd0.Fields("Expenses_2_6").Value
			rrcd1.Fields("euroexpenses_1_1").Value = rrcd0.Fields("euroexpenses_1_1").Value
			rrcd1.Fields("euroexpenses_2_1").Value = rrcd0.Fields("euroexpenses_2_1").Value
			rrcd1.Fields("euroexpenses_1_2").Value = rrcd0.Fields("euroexpenses_1_2").Value
			rrcd1.Fields("euroexpenses_2_2").Value = rrcd0.Fields("euroexpenses_2_2").Value
			rrcd1.Fields("euroexpenses_1_3").Value = rrcd0.Fields("euroexpenses_1_3").Value
			rrcd1.Fields("euroexpenses_2_3").Value = rrcd0.Fields("euroexpenses_2_3").Value
			rrcd1.Fields("euroexpenses_1_4").Value = rrcd0.Fields("euroexpenses_1_4").Value
			rrcd1.Fields("euroexpenses_2_4").Value = rrcd0.Fields("euroexpenses_2_4").Value
			rrcd1.Fields("euroexpenses_1_5").Value = rrcd0.Fields("euroexpenses_1_5").Value
			rrcd1.Fields("euroexpenses_2_5").Value = rrcd0.Fields("euroexpenses_2_5").Value
			rrcd1.Fields("euroexpenses_1_6").Value = rrcd0.Fields("euroexpenses_1_6").Value
			rrcd1.Fields("euroexpenses_2_6").Value = rrcd0.Fields("euroexpenses_2_6").Value
			rrcd1.Fields("Budget_1_1").Value = rrcd0.Fields("Budget_1_1").Value
			rrcd1.Fields("Budget_2_1").Value = rrcd0.Fields("Budget_2_1").Value
			rrcd1.Fields("Budget_1_2").Value = rrcd0.Fields("Budget_1_2").Value
			rrcd1.Fields("Budget_2_2").Value = rrcd0.Fields("Budget_2_2").Value
			rrcd1.Fields("Budget_1_3").Value = rrcd0.Fields("Budget_1_3").Value
			rrcd1.Fields("Budget_2_3").Value = rrcd0.Fields("Budget_2_3").Value
			rrcd1.Fields("Budget_1_4").Value = rrcd0.Fields("Budget_1_4").Value
			rrcd1.Fields("Budget_2_4").Value = rrcd0.Fields("Budget_2_4").Value
			rrcd1.Fields("Budget_1_5").Value = rrcd0.Fields("Budget_1_5").Value
			rrcd1.Fields("Budget_2_5").Value = rrcd0.Fields("Budget_2_5").Value
			rrcd1.Fields("Budget_1_6").Value = rrcd0.Fields("Budget_1_6").Value
			rrcd1.Fields("Budget_2_6").Value = rrcd0.Fields("Budget_2_6").Value
			' Non-numeric revision values are set to 0 on the source row itself, so both the copy
			' below and the Revisions sum on conti see numbers.
			If Not IsNumeric(rrcd0.Fields("BudgetRevised1").Value) Then rrcd0.Fields("BudgetRevised1").Value = 0
			If Not IsNumeric(rrcd0.Fields("Revision1").Value) Then rrcd0.Fields("Revision1").Value = 0
			If Not IsNumeric(rrcd0.Fields("BudgetRevised2").Value) Then rrcd0.Fields("BudgetRevised2").Value = 0
			If Not IsNumeric(rrcd0.Fields("Revision2").Value) Then rrcd0.Fields("Revision2").Value = 0
			If Not IsNumeric(rrcd0.Fields("BudgetRevised3").Value) Then rrcd0.Fields("BudgetRevised3").Value = 0
			If Not IsNumeric(rrcd0.Fields("Revision3").Value) Then rrcd0.Fields("Revision3").Value = 0
			If Not IsNumeric(rrcd0.Fields("BudgetRevised4").Value) Then rrcd0.Fields("BudgetRevised4").Value = 0
			If Not IsNumeric(rrcd0.Fields("Revision4").Value) Then rrcd0.Fields("Revision4").Value = 0
			If Not IsNumeric(rrcd0.Fields("BudgetRevised5").Value) Then rrcd0.Fields("BudgetRevised5").Value = 0
			If Not IsNumeric(rrcd0.Fields("Revision5").Value) Then rrcd0.Fields("Revision5").Value = 0
			' Empty contributions are stored as 0 rather than copied.
			If IsNothing.IsNt(rrcd0.Fields("PContribution").Value) Then
				rrcd1.Fields("PContribution").Value = 0
			Else
				rrcd1.Fields("PContribution").Value = rrcd0.Fields("PContribution").Value
			End If
			If IsNothing.IsNt(rrcd0.Fields("O_Contribution").Value) Then
				rrcd1.Fields("O_Contribution").Value = 0
			Else
				rrcd1.Fields("O_Contribution").Value = rrcd0.Fields("O_Contribution").Value
			End If

			' BudgetProposal and BudgetApproved fall back to 0 when the source value is not
			' numeric.
			If Not IsNumeric(rrcd0.Fields("BudgetProposal").Value) Then rrcd1.Fields("BudgetProposal").Value = 0 Else rrcd1.Fields("BudgetProposal").Value = rrcd0.Fields("BudgetProposal").Value
			If Not IsNumeric(rrcd0.Fields("BudgetApproved").Value) Then rrcd1.Fields("BudgetApproved").Value = 0 Else rrcd1.Fields("BudgetApproved").Value = rrcd0.Fields("BudgetApproved").Value
			rrcd1.Fields("QuotaOng").Value = rrcd0.Fields("QuotaOng").Value
			rrcd1.Fields("QuotaTerzi").Value = rrcd0.Fields("QuotaTerzi").Value
			rrcd1.Fields("QuotaAltri").Value = rrcd0.Fields("QuotaAltri").Value
			rrcd1.Fields("BudgetRevised1").Value = rrcd0.Fields("BudgetRevised1").Value
			rrcd1.Fields("Revision1").Value = rrcd0.Fields("Revision1").Value
			rrcd1.Fields("BudgetRevised2").Value = rrcd0.Fields("BudgetRevised2").Value
			rrcd1.Fields("Revision2").Value = rrcd0.Fields("Revision2").Value
			rrcd1.Fields("BudgetRevised3").Value = rrcd0.Fields("BudgetRevised3").Value
			rrcd1.Fields("Revision3").Value = rrcd0.Fields("Revision3").Value
			rrcd1.Fields("BudgetRevised4").Value = rrcd0.Fields("BudgetRevised4").Value
			rrcd1.Fields("Revision4").Value = rrcd0.Fields("Revision4").Value
			rrcd1.Fields("BudgetRevised5").Value = rrcd0.Fields("BudgetRevised5").Value
			rrcd1.Fields("Revision5").Value = rrcd0.Fields("Revision5").Value
			rrcd1.Update()

			'aggiorno budget.revision first and eur column
			rrcd2.Open("Select * from conti where idconto = " & rrcd0.Fields("idconto").Value, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			If Not rrcd2.EOF Then
				rrcd2.Fields("FirstBudget").Value = rrcd0.Fields("BudgetApproved").Value 'l'ultima revisione
				' FirstBudget takes BudgetApproved unless the value returned for Id_Progetto
				' exceeds 1001, in which case BudgetProposal replaces it.
				If F_ValutaReport(Id_Progetto) > 1001 Then
					rrcd2.Fields("FirstBudget").Value = rrcd0.Fields("BudgetProposal").Value 'la proposta
				End If
				' Revisions is the sum of Revision1 to Revision5. For example, 100, 0, -20, 0, 0
				' gives 80.
				rrcd2.Fields("Revisions").Value = rrcd0.Fields("Revision1").Value
				rrcd2.Fields("Revisions").Value = rrcd2.Fields("Revisions").Value + rrcd0.Fields("Revision2").Value
				rrcd2.Fields("Revisions").Value = rrcd2.Fields("Revisions").Value + rrcd0.Fields("Revision3").Value
				rrcd2.Fields("Revisions").Value = rrcd2.Fields("Revisions").Value + rrcd0.Fields("Revision4").Value
				rrcd2.Fields("Revisions").Value = rrcd2.Fields("Revisions").Value + rrcd0.Fields("Revision5").Value
				rrcd2.Fields("BudgetEuro").Value = rrcd0.Fields("BudgetApproved").Value 'l'ultima revisione
				rrcd2.Update()
			End If
			rrcd2.Close()

			' In the multi-row case, each step is added and the total is capped at 100, so
			' rounding can never push the bar past its maximum. A single row jumps straight to
			' 100.
			If Passi <> 1 Then
				Passo_attuale = Passo_attuale + Passi
				If Passo_attuale > 100 Then Passo_attuale = 100
				If Passo_attuale > 100 Then Passo_attuale = 100
				ProgressBar1.Value = Passo_attuale
			Else
				ProgressBar1.Value = 100
			End If
			rrcd0.MoveNext()
		Loop
' Cleanup is reached on normal completion, on an empty work table, and through Resume from L1. It
' closes the recordsets, hides the bar and deletes every row of the work table, ignoring errors.
L0:
		Call Close_rrcd()

		ProgressBar1.Visible = False

		On Error Resume Next
		Call EseguiSqlComm("Delete from TmpRevision" & ApriDbSede.NomePc)
		Exit Sub
' The error is reported and control resumes at L0, so the cleanup always runs.
L1:
		MsgBox(Err.Description)
		Resume L0
	End Sub
	''' <summary>
	''' Shows the account name, report account, approved budget and the twelve Budget boxes.
	''' </summary>
	Private Sub Visualizza_controlli()

		Nomeconto.Visible = True
		Contoreport.Visible = True
		BudgetApproved.Visible = True
		Budget_1_1.Visible = True
		Budget_2_1.Visible = True
		Budget_1_2.Visible = True
		Budget_2_2.Visible = True
		Budget_1_3.Visible = True
		Budget_2_3.Visible = True
		Budget_1_4.Visible = True
		Budget_2_4.Visible = True
		Budget_1_5.Visible = True
		Budget_2_5.Visible = True
		Budget_1_6.Visible = True
		Budget_2_6.Visible = True

	End Sub
	''' <summary>
	''' Resets the four quota boxes to zero, written with a comma as the decimal separator.
	''' </summary>
	Private Sub Azzera()
		QuotaForfait.Text = "0,00"
		QuotaOng.Text = "0,00"
		QuotaAltri.Text = "0,00"
		QuotaTerzi.Text = "0,00"
	End Sub
	''' <summary>
	''' Errors here are ignored. The code calls Leggi_bilancio and Calcola_totali, then selects the
	''' whole text so that typing replaces the old amount.
	''' </summary>
	Private Sub Budget_1_1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Budget_1_1.Enter
		On Error Resume Next

		Leggi_bilancio()

		Calcola_totali()

		With Budget_1_1
			.Select(0, Len(.Text))
		End With
	End Sub
	Private Sub Budget_1_1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Budget_1_1.Leave

		' Only numeric input is saved; anything else resets the box to "0,00" with no write.
		If IsNumeric(Budget_1_1.Text) Then

			Me.Cursor = System.Windows.Forms.Cursors.AppStarting
			' With a rate given, the typed amount goes to expenses_1_1 and budget_1_1 receives it
			' divided by the rate; for example, 1000 at a rate of 4 stores 250. Without a rate,
			' the amount goes to budget_1_1 unchanged. Adding 0 to the text relies on Option
			' Strict Off to convert it to a number.
			If Trim(RateOfExchange.Text) <> "" AndAlso Not IsNothing.IsNt(RateOfExchange.Text + 0) Then
				Salvataggio("expenses_1_1", Budget_1_1.Text)
				Salvataggio("budget_1_1", (Budget_1_1.Text + 0) / (RateOfExchange.Text + 0))
			Else
				Salvataggio("budget_1_1", Budget_1_1.Text + 0)
			End If
			' The box is reformatted to two decimals after saving, and the totals are recomputed.
			Budget_1_1.Text = FormatNumber(Budget_1_1.Text, 2)
			Calcola_totali()
			Me.Cursor = System.Windows.Forms.Cursors.Default
		Else
			Budget_1_1.Text = "0,00"
		End If
	End Sub
	''' <summary>
	''' Unlike Budget_1_1, entering this box only recomputes the totals and selects its text;
	''' Leggi_bilancio is not called.
	''' </summary>
	Private Sub Budget_2_1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Budget_2_1.Enter
		On Error Resume Next

		Calcola_totali()

		With Budget_2_1
			.Select(0, Len(.Text))
		End With
	End Sub
End Class
