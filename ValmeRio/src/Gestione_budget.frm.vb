' Handles Enter/Tab navigation and saving for twelve budget text boxes named Budget_1_1 through
' Budget_2_6. Pressing Enter or Tab in a cell sends its text through the shared ImportoConVirgola
' field and ControllaVirgola, reformats it to two decimals, and moves focus to the next cell, or
' to QuotaTerzi when that cell is read-only. Leaving Budget_2_5 stores its amount through
' Salvataggio, converted by RateOfExchange when that value qualifies, and then recalculates
' totals. BudgetApproved adds up all twelve cells before passing focus to QuotaForfait.
' Command1_Click saves, reloads and closes the form.
Partial Friend Class Gestione_budget
	Inherits System.Windows.Forms.Form
	
    ''' <summary>
    ''' Every cell handler below follows this pattern. Only Enter (13) and Tab (9) act, and Handled
    ''' is set so the text box does not process the key itself. From a Budget_1 cell, focus goes to
    ''' the Budget_2 cell of the same column, or to QuotaTerzi if that cell is read-only.
    ''' </summary>
    Private Sub Budget_1_2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Budget_1_2.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        ' Because errors resume, a FormatNumber failure on non-numeric text skips only the
        ' assignment. The text stays as typed, and the focus move still runs.
        On Error Resume Next
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			ImportoConVirgola = Budget_1_2.Text
			ControllaVirgola(ImportoConVirgola)
			Budget_1_2.Text = FormatNumber(ImportoConVirgola, 2)
			If Budget_2_2.ReadOnly = False Then
				Budget_2_2.Focus()
			Else
				QuotaTerzi.Focus()
			End If
		End If
    End Sub

    Private Sub Budget_1_3_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Budget_1_3.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        On Error Resume Next
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			ImportoConVirgola = Budget_1_3.Text
			ControllaVirgola(ImportoConVirgola)
			Budget_1_3.Text = FormatNumber(ImportoConVirgola, 2)
			If Budget_2_3.ReadOnly = False Then
				Budget_2_3.Focus()
			Else
				QuotaTerzi.Focus()
			End If
		End If
    End Sub

    Private Sub Budget_1_4_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Budget_1_4.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        On Error Resume Next
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			ImportoConVirgola = Budget_1_4.Text
			ControllaVirgola(ImportoConVirgola)
			Budget_1_4.Text = FormatNumber(ImportoConVirgola, 2)
			If Budget_2_4.ReadOnly = False Then
				Budget_2_4.Focus()
			Else
				QuotaTerzi.Focus()
			End If
		End If
    End Sub

    Private Sub Budget_1_5_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Budget_1_5.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        On Error Resume Next
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			ImportoConVirgola = Budget_1_5.Text
			ControllaVirgola(ImportoConVirgola)
			Budget_1_5.Text = FormatNumber(ImportoConVirgola, 2)
			If Budget_2_5.ReadOnly = False Then
				Budget_2_5.Focus()
			Else
				QuotaTerzi.Focus()
			End If
		End If
    End Sub

    Private Sub Budget_1_6_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Budget_1_6.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        On Error Resume Next
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			ImportoConVirgola = Budget_1_6.Text
			ControllaVirgola(ImportoConVirgola)
			Budget_1_6.Text = FormatNumber(ImportoConVirgola, 2)
			If Budget_2_6.ReadOnly = False Then
				Budget_2_6.Focus()
			Else
				QuotaTerzi.Focus()
			End If
		End If
    End Sub

    ''' <summary>
    ''' From a Budget_2 cell, focus goes to the Budget_1 cell of the next column. The Enter/Tab
    ''' order is therefore 2_1, 1_2, 2_2, 1_3 and so on up to 2_6.
    ''' </summary>
    Private Sub Budget_2_1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Budget_2_1.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        On Error Resume Next
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			ImportoConVirgola = Budget_2_1.Text
			ControllaVirgola(ImportoConVirgola)
			Budget_2_1.Text = FormatNumber(ImportoConVirgola, 2)
			If Budget_1_2.ReadOnly = False Then
				Budget_1_2.Focus()
			Else
				QuotaTerzi.Focus()
			End If
		End If
    End Sub

    Private Sub Budget_2_2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Budget_2_2.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        On Error Resume Next
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			ImportoConVirgola = Budget_2_2.Text
			ControllaVirgola(ImportoConVirgola)
			Budget_2_2.Text = FormatNumber(ImportoConVirgola, 2)
			If Budget_1_3.ReadOnly = False Then
				Budget_1_3.Focus()
			Else
				QuotaTerzi.Focus()
			End If
		End If
    End Sub

    Private Sub Budget_2_3_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Budget_2_3.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        On Error Resume Next
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			ImportoConVirgola = Budget_2_3.Text
			ControllaVirgola(ImportoConVirgola)
			Budget_2_3.Text = FormatNumber(ImportoConVirgola, 2)
			If Budget_1_4.ReadOnly = False Then
				Budget_1_4.Focus()
			Else
				QuotaTerzi.Focus()
			End If
		End If
    End Sub

    Private Sub Budget_2_4_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Budget_2_4.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        On Error Resume Next
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			ImportoConVirgola = Budget_2_4.Text
			ControllaVirgola(ImportoConVirgola)
			Budget_2_4.Text = FormatNumber(ImportoConVirgola, 2)
			If Budget_1_5.ReadOnly = False Then
				Budget_1_5.Focus()
			Else
				QuotaTerzi.Focus()
			End If
		End If
    End Sub

    Private Sub Budget_2_5_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Budget_2_5.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        On Error Resume Next
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			ImportoConVirgola = Budget_2_5.Text
			ControllaVirgola(ImportoConVirgola)
			Budget_2_5.Text = FormatNumber(ImportoConVirgola, 2)
			If Budget_1_6.ReadOnly = False Then
				Budget_1_6.Focus()
			Else
				QuotaTerzi.Focus()
			End If
		End If
    End Sub

    ''' <summary>
    ''' This is the end of the sequence: focus always goes to QuotaTerzi, with no read-only check.
    ''' </summary>
    Private Sub Budget_2_6_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Budget_2_6.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        On Error Resume Next
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			ImportoConVirgola = Budget_2_6.Text
			ControllaVirgola(ImportoConVirgola)
			Budget_2_6.Text = FormatNumber(ImportoConVirgola, 2)
			QuotaTerzi.Focus()
		End If
    End Sub

    ''' <summary>
    ''' This runs whenever focus leaves Budget_2_5, whether or not Enter or Tab was pressed.
    ''' Salvataggio receives a name first and a value second, so k and w swap roles between the
    ''' calls below.
    ''' </summary>
    Private Sub Budget_2_5_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Budget_2_5.Leave
        On Error Resume Next
        If IsNumeric(Budget_2_5.Text) Then
            Dim k As String
            Dim w As String
            Me.Cursor = Cursors.AppStarting
            ' When the rate is numeric and IsNt on it is false, two records are saved. The typed
            ' amount goes under expenses_2_5, and the amount divided by the rate goes under
            ' budget_2_5; for example, 1000 at a rate of 2 saves 500. Otherwise only budget_2_5 is
            ' saved, with the typed amount unchanged.
            If IsNumeric(RateOfExchange.Text) AndAlso Not IsNt(CDbl(RateOfExchange.Text) + 0) Then
                k = "expenses_2_5"
                ' Assigning the Double to a String variable converts it using the current
                ' culture's number formatting.
                w = CDbl(Budget_2_5.Text) + 0
                Salvataggio(k, w)
                w = "budget_2_5"
                k = (CDbl(Budget_2_5.Text) + 0) / (CDbl(RateOfExchange.Text) + 0)
                Salvataggio(w, k)
            Else
                k = "budget_2_5"
                w = CDbl(Budget_2_5.Text) + 0
                Salvataggio(k, w)
            End If
            ' Totals are recalculated only after the saves, and the cursor is restored afterwards.
            ' Non-numeric text skips both saving and recalculation and resets the box to the
            ' literal "0,00".
            Calcola_totali()
            Me.Cursor = Cursors.Default
        Else
            Budget_2_5.Text = "0,00"
        End If
    End Sub

    Private Sub BudgetApproved_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles BudgetApproved.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		On Error Resume Next
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			ImportoConVirgola = BudgetApproved.Text
			ControllaVirgola(ImportoConVirgola)
			BudgetApproved.Text = FormatNumber(ImportoConVirgola, 2)
			' The sum covers all twelve cells, including Budget_1_1. If CDbl throws on a cell, the
			' whole statement for that cell is skipped, so that cell adds nothing and the
			' remaining cells are still summed.
			SommaColonne = CDbl(Budget_1_1.Text)
			SommaColonne = SommaColonne + CDbl(Budget_2_1.Text)
			SommaColonne = SommaColonne + CDbl(Budget_1_2.Text)
			SommaColonne = SommaColonne + CDbl(Budget_2_2.Text)
			SommaColonne = SommaColonne + CDbl(Budget_1_3.Text)
			SommaColonne = SommaColonne + CDbl(Budget_2_3.Text)
			SommaColonne = SommaColonne + CDbl(Budget_1_4.Text)
			SommaColonne = SommaColonne + CDbl(Budget_2_4.Text)
			SommaColonne = SommaColonne + CDbl(Budget_1_5.Text)
			SommaColonne = SommaColonne + CDbl(Budget_2_5.Text)
			SommaColonne = SommaColonne + CDbl(Budget_1_6.Text)
			SommaColonne = SommaColonne + CDbl(Budget_2_6.Text)
			
			' Every branch of this test reaches Leave_Keypress, either by leaving the If or
			' through the GoTo. Focus therefore moves to QuotaForfait whatever SommaColonne and
			' DurataMassima hold.
			If Not IsNt(SommaColonne) Then
			ElseIf IsNt(DurataMassima) Then
			Else
				GoTo Leave_Keypress
            End If
Leave_Keypress:
        QuotaForfait.Focus()
        End If
    End Sub

    ''' <summary>
    ''' SaveRecords runs before Carica_Progetto. Because errors resume, a failure in either call
    ''' does not stop the cursor reset or the closing of the form.
    ''' </summary>
    Private Sub Command1_Click()
		On Error Resume Next
		Me.Cursor = Cursors.AppStarting
        SaveRecords()
		Carica_Progetto()
		Me.Cursor = Cursors.Default
		Me.Close()
    End Sub

End Class
