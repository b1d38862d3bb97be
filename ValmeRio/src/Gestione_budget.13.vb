' Handles the budget grid text boxes of the form. On entering a box it refreshes the totals and
' selects the whole text; on leaving it checks that the text is a number, stores it through
' Salvataggio and recomputes the totals. When RateOfExchange holds a number that passes the IsNt
' check, the typed amount goes under an expenses_ key and the budget_ key gets that amount divided
' by the rate; otherwise only the budget_ key gets the typed value. Text that is not a number
' becomes "0,00" and nothing is saved. Button21 opens another form, and Leggi_bilancio reads and
' shows an account balance.
Partial Class Gestione_budget
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Saves budget_2_1 with the raw text first, then overwrites it in either branch, so the last
	''' Salvataggio call for the key decides what is kept. There is no On Error Resume Next here, so
	''' an error from CDbl or FormatNumber is raised out of the event handler.
	''' </summary>
	Private Sub Budget_2_1_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Budget_2_1.Leave

		If IsNumeric(Budget_2_1.Text) Then

			Me.Cursor = System.Windows.Forms.Cursors.AppStarting

			Salvataggio("budget_2_1", Budget_2_1.Text)

			' AndAlso skips the right side when the left is False, so CDbl only converts rate text
			' that IsNumeric has already accepted.
			If IsNumeric(RateOfExchange.Text) AndAlso Not IsNt(CDbl(RateOfExchange.Text) + 0) Then
				Salvataggio("expenses_2_1", CDbl(Budget_2_1.Text) + 0)
				' Example: typing 300 with a rate of 1,5 stores expenses_2_1 = 300 and budget_2_1
				' = "200". CStr turns the quotient into text using the current culture.
				Salvataggio("budget_2_1", CStr((CDbl(Budget_2_1.Text) + 0) / (CDbl(RateOfExchange.Text) + 0)))
			Else
				' Without a usable rate the value passes through CDbl, so a Double is stored
				' rather than the typed string.
				Salvataggio("budget_2_1", CDbl(Budget_2_1.Text) + 0)
			End If
			' The box shows the typed amount with two decimals even when the converted value was
			' saved, so 300 is displayed while 200 is stored.
			Budget_2_1.Text = FormatNumber(Budget_2_1.Text, 2)

			Calcola_totali()

			Me.Cursor = System.Windows.Forms.Cursors.Default

		Else
			' Empty or non-numeric input is shown as zero, but no Salvataggio call runs, so the
			' stored value is left unchanged.
			Budget_2_1.Text = "0,00"
		End If
	End Sub
	''' <summary>
	''' Each Enter handler refreshes the totals, then selects all the text so that typing replaces
	''' the old amount. On Error Resume Next lets a failure in Calcola_totali fall through to the
	''' selection.
	''' </summary>
	Private Sub Budget_1_2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Budget_1_2.Enter
		On Error Resume Next
		Calcola_totali()
		With Budget_1_2
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
	End Sub
	''' <summary>
	''' Same flow as Budget_2_1, but the fallback branch stores the text exactly as typed. This
	''' handler also has no On Error Resume Next.
	''' </summary>
	Private Sub Budget_1_2_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Budget_1_2.Leave

		If IsNumeric(Budget_1_2.Text) Then

			Me.Cursor = System.Windows.Forms.Cursors.AppStarting
			If IsNumeric(RateOfExchange.Text) AndAlso Not IsNt(CDbl(RateOfExchange.Text) + 0) Then
				Salvataggio("expenses_1_2", CDbl(Budget_1_2.Text) + 0)
				' Example: 1000 with a rate of 4 stores expenses_1_2 = 1000 and budget_1_2 =
				' "250".
				Salvataggio("budget_1_2", CStr((CDbl(Budget_1_2.Text) + 0) / (CDbl(RateOfExchange.Text) + 0)))
			Else
				Salvataggio("budget_1_2", Budget_1_2.Text)
			End If
			Budget_1_2.Text = FormatNumber(Budget_1_2.Text, 2)

			Calcola_totali()

			Me.Cursor = System.Windows.Forms.Cursors.Default
		Else
			Budget_1_2.Text = "0,00"
		End If

	End Sub
	Private Sub Budget_2_2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Budget_2_2.Enter
		On Error Resume Next
		Calcola_totali()
		With Budget_2_2
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
	End Sub
	Private Sub Budget_2_2_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Budget_2_2.Leave
		' With On Error Resume Next a failing statement is skipped and execution goes on, so the
		' cursor is still reset to Default at the end.
		On Error Resume Next

		If IsNumeric(Budget_2_2.Text) Then

			Me.Cursor = System.Windows.Forms.Cursors.AppStarting

			If IsNumeric(RateOfExchange.Text) AndAlso Not IsNt(CDbl(RateOfExchange.Text) + 0) Then
				Salvataggio("expenses_2_2", CDbl(Budget_2_2.Text) + 0)
				Salvataggio("budget_2_2", CStr((CDbl(Budget_2_2.Text) + 0) / (CDbl(RateOfExchange.Text) + 0)))
			Else
				Salvataggio("budget_2_2", Budget_2_2.Text)
			End If

			Budget_2_2.Text = FormatNumber(Budget_2_2.Text, 2)

			Calcola_totali()

			Me.Cursor = System.Windows.Forms.Cursors.Default
		Else
			Budget_2_2.Text = "0,00"
		End If
	End Sub
	Private Sub Budget_1_3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Budget_1_3.Enter
		On Error Resume Next
		Calcola_totali()
		With Budget_1_3
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
	End Sub
	Private Sub Budget_1_3_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Budget_1_3.Leave
		On Error Resume Next

		If IsNumeric(Budget_1_3.Text) Then

			Me.Cursor = System.Windows.Forms.Cursors.AppStarting
			If IsNumeric(RateOfExchange.Text) AndAlso Not IsNt(CDbl(RateOfExchange.Text) + 0) Then
				' The typed amount goes to the expenses_ key and the amount divided by the rate
				' goes to the budget_ key, as in the other cells.
				Salvataggio("expenses_1_3", CDbl(Budget_1_3.Text) + 0)
				Salvataggio("budget_1_3", CStr((CDbl(Budget_1_3.Text) + 0) / (CDbl(RateOfExchange.Text) + 0)))
			Else
				' The fallback stores the typed string without converting it through CDbl.
				Salvataggio("budget_1_3", Budget_1_3.Text)
			End If
			Budget_1_3.Text = FormatNumber(Budget_1_3.Text, 2)

			Calcola_totali()

			Me.Cursor = System.Windows.Forms.Cursors.Default
		Else
			Budget_1_3.Text = "0,00"
		End If
	End Sub
	Private Sub Budget_2_3_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Budget_2_3.Enter
		On Error Resume Next
		Calcola_totali()
		With Budget_2_3
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
	End Sub
	Private Sub Budget_2_3_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Budget_2_3.Leave
		On Error Resume Next

		If IsNumeric(Budget_2_3.Text) Then

			Me.Cursor = System.Windows.Forms.Cursors.AppStarting
			If IsNumeric(RateOfExchange.Text) AndAlso Not IsNt(CDbl(RateOfExchange.Text) + 0) Then
				Salvataggio("expenses_2_3", CDbl(Budget_2_3.Text) + 0)
				Salvataggio("budget_2_3", CStr((CDbl(Budget_2_3.Text) + 0) / (CDbl(RateOfExchange.Text) + 0)))
			Else
				Salvataggio("budget_2_3", Budget_2_3.Text)
			End If
			Budget_2_3.Text = FormatNumber(Budget_2_3.Text, 2)

			Calcola_totali()

			Me.Cursor = System.Windows.Forms.Cursors.Default
		Else
			Budget_2_3.Text = "0,00"
		End If
	End Sub
	Private Sub Budget_1_4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Budget_1_4.Enter
		On Error Resume Next
		Calcola_totali()
		With Budget_1_4
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
	End Sub
	Private Sub Budget_1_4_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Budget_1_4.Leave
		On Error Resume Next

		If IsNumeric(Budget_1_4.Text) Then

			Me.Cursor = System.Windows.Forms.Cursors.AppStarting
			If IsNumeric(RateOfExchange.Text) AndAlso Not IsNt(CDbl(RateOfExchange.Text) + 0) Then
				' expenses_1_4 keeps the amount as typed, and budget_1_4 gets it divided by the
				' rate.
				Salvataggio("expenses_1_4", CDbl(Budget_1_4.Text) + 0)
				Salvataggio("budget_1_4", CStr((CDbl(Budget_1_4.Text) + 0) / (CDbl(RateOfExchange.Text) + 0)))
			Else
				Salvataggio("budget_1_4", Budget_1_4.Text)
			End If
			Budget_1_4.Text = FormatNumber(Budget_1_4.Text, 2)

			Calcola_totali()

			Me.Cursor = System.Windows.Forms.Cursors.Default
		Else
			Budget_1_4.Text = "0,00"
		End If
	End Sub

	Private Sub Budget_2_4_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Budget_2_4.Enter
		On Error Resume Next
		Calcola_totali()
		With Budget_2_4
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
	End Sub
	Private Sub Budget_2_4_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Budget_2_4.Leave
		On Error Resume Next

		If IsNumeric(Budget_2_4.Text) Then

			Me.Cursor = System.Windows.Forms.Cursors.AppStarting
			If IsNumeric(RateOfExchange.Text) AndAlso Not IsNt(CDbl(RateOfExchange.Text) + 0) Then
				' Same split as the other cells: the typed amount under expenses_2_4, the
				' converted amount under budget_2_4.
				Salvataggio("expenses_2_4", CDbl(Budget_2_4.Text) + 0)
				Salvataggio("budget_2_4", CStr((CDbl(Budget_2_4.Text) + 0) / (CDbl(RateOfExchange.Text) + 0)))
			Else
				Salvataggio("budget_2_4", Budget_2_4.Text)
			End If
			Budget_2_4.Text = FormatNumber(Budget_2_4.Text, 2)

			Calcola_totali()

			Me.Cursor = System.Windows.Forms.Cursors.Default
		Else
			Budget_2_4.Text = "0,00"
		End If
	End Sub

	Private Sub Budget_1_5_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Budget_1_5.Enter
		On Error Resume Next
		Calcola_totali()
		With Budget_1_5
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
	End Sub
	Private Sub Budget_1_5_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Budget_1_5.Leave
		On Error Resume Next

		If IsNumeric(Budget_1_5.Text) Then

			Me.Cursor = System.Windows.Forms.Cursors.AppStarting
			If IsNumeric(RateOfExchange.Text) AndAlso Not IsNt(CDbl(RateOfExchange.Text) + 0) Then
				' The division uses the rate as a Double, and the quotient is saved as text
				' through CStr.
				Salvataggio("expenses_1_5", CDbl(Budget_1_5.Text) + 0)
				Salvataggio("budget_1_5", CStr((CDbl(Budget_1_5.Text) + 0) / (CDbl(RateOfExchange.Text) + 0)))
			Else
				Salvataggio("budget_1_5", Budget_1_5.Text)
			End If
			Budget_1_5.Text = FormatNumber(Budget_1_5.Text, 2)

			Calcola_totali()

			Me.Cursor = System.Windows.Forms.Cursors.Default
		Else
			Budget_1_5.Text = "0,00"
		End If
	End Sub
	Private Sub Budget_2_5_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Budget_2_5.Enter
		On Error Resume Next
		Calcola_totali()
		With Budget_2_5
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
	End Sub
	Private Sub Budget_1_6_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Budget_1_6.Enter
		On Error Resume Next
		Calcola_totali()
		With Budget_1_6
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
	End Sub
	''' <summary>
	''' The text box is not reformatted after saving, so Budget_1_6 keeps the text as the user typed
	''' it while the totals are still recomputed.
	''' </summary>
	Private Sub Budget_1_6_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Budget_1_6.Leave
		On Error Resume Next

		If IsNumeric(Budget_1_6.Text) Then

			Me.Cursor = System.Windows.Forms.Cursors.AppStarting
			If IsNumeric(RateOfExchange.Text) AndAlso Not IsNt(CDbl(RateOfExchange.Text) + 0) Then
				Salvataggio("expenses_1_6", CDbl(Budget_1_6.Text) + 0)
				Salvataggio("budget_1_6", CStr((CDbl(Budget_1_6.Text) + 0) / (CDbl(RateOfExchange.Text) + 0)))
			Else
				Salvataggio("budget_1_6", Budget_1_6.Text)
			End If

			Calcola_totali()

			Me.Cursor = System.Windows.Forms.Cursors.Default
		Else
			Budget_1_6.Text = "0,00"
		End If
	End Sub
	Private Sub Budget_2_6_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Budget_2_6.Enter
		On Error Resume Next
		Calcola_totali()
		With Budget_2_6
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
	End Sub

	Private Sub Budget_2_6_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Budget_2_6.Leave
		On Error Resume Next

		If IsNumeric(Budget_2_6.Text) Then

			Me.Cursor = System.Windows.Forms.Cursors.AppStarting
			If IsNumeric(RateOfExchange.Text) AndAlso Not IsNt(CDbl(RateOfExchange.Text) + 0) Then
				Salvataggio("expenses_2_6", CDbl(Budget_2_6.Text) + 0)
				Salvataggio("budget_2_6", CStr((CDbl(Budget_2_6.Text) + 0) / (CDbl(RateOfExchange.Text) + 0)))
			Else
				' As in Budget_2_1, the fallback stores the CDbl result rather than the raw text.
				Salvataggio("budget_2_6", CDbl(Budget_2_6.Text) + 0)
			End If
			' Reformatted after both branches, once the value has been saved.
			Budget_2_6.Text = FormatNumber(Budget_2_6.Text, 2)

			Calcola_totali()

			Me.Cursor = System.Windows.Forms.Cursors.Default
		Else
			Budget_2_6.Text = "0,00"
		End If
	End Sub
	Private Sub BudgetApproved_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BudgetApproved.Enter
		On Error Resume Next
		Calcola_totali()
		With BudgetApproved
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
	End Sub
	''' <summary>
	''' LoadForm runs before Hide. Hide keeps this form alive with its current values, rather than
	''' closing it.
	''' </summary>
	Private Sub Button21_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button21.Click
		LoadForm("Gestione_budgetAICS", True)

		Me.Hide()
	End Sub
	''' <summary>
	''' BudgetProposal always gets the typed amount as a Double. budgetapproved gets either the
	''' rate-converted amount or the typed text.
	''' </summary>
	Private Sub BudgetApproved_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BudgetApproved.Leave
		On Error Resume Next
		If IsNumeric(BudgetApproved.Text) Then

			Me.Cursor = System.Windows.Forms.Cursors.AppStarting
			If IsNumeric(RateOfExchange.Text) AndAlso Not IsNt(CDbl(RateOfExchange.Text) + 0) Then
				Salvataggio("BudgetProposal", CDbl(BudgetApproved.Text) + 0)
				' Unlike the grid cells, the converted value is rounded to two decimals: 1000 with
				' a rate of 3 gives 333.333…, which is stored as the text of 333.33.
				Salvataggio("budgetapproved", CStr(Math.Round(CDbl(BudgetApproved.Text) / (CDbl(RateOfExchange.Text) + 0), 2)))
			Else
				Salvataggio("BudgetProposal", CDbl(BudgetApproved.Text) + 0)
				' Without a usable rate, budgetapproved keeps the typed string while
				' BudgetProposal gets the same amount as a Double.
				Salvataggio("budgetapproved", BudgetApproved.Text)
			End If
			BudgetApproved.Text = FormatNumber(BudgetApproved.Text, 2)

			Calcola_totali()

			Me.Cursor = System.Windows.Forms.Cursors.Default
		Else
			BudgetApproved.Text = "0,00"
		End If

	End Sub

	''' <summary>
	''' Shows the balance for account C_Conto in Bilancio. It does nothing when C_Progetto is
	''' greater than 10000001 or when Id is empty. On Error Resume Next lets it carry on past any
	''' failure in the query.
	''' </summary>
	Private Sub Leggi_bilancio()
		On Error Resume Next
		If C_Progetto > 10000001 Then
			Exit Sub
		End If

		' The lookup runs only in the Else branch, that is when Id.Text is not empty.
		If Id.Text = "" Then
		Else
			' The balance box and its label become visible before the query runs, so they appear
			' even if the lookup fails.
			Bilancio.Visible = True
			Label20.Visible = True
			' Id.Text is the TmpRevision row id; the balance is the one of the row's account.
			TblInput = "Select * from bilancioriassuntodettagliato where idconto = " & C_Conto
			' The recordset rrcd0 uses the connection cn. Close_rrcd is called after reading,
			' because ADO raises an error when Open is called on a recordset that is already open.
			rrcd0.Open(TblInput, cn, ADODB.CursorTypeEnum.adOpenKeyset, ADODB.LockTypeEnum.adLockPessimistic)
			' Only the first row's parzialeeuroConto is shown; with no rows it shows 0,00.
			Bilancio.Text = "0,00"
			If rrcd0.EOF = False Then
				rrcd0.MoveFirst()
				' The field value goes into Text unformatted, unlike the two-decimal formatting
				' used by the budget boxes.
				Bilancio.Text = rrcd0.Fields("parzialeeuroConto").Value
			End If
			Close_rrcd()
		End If

	End Sub

End Class
