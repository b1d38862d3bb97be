' Shows the financial totals of the budget report for the current project over the date range
' typed on the form, and lets the user drill down into one account's movements.
' VisualizzaFinanziari exits unless a project and both dates are set. It then runs the preparation
' calls in a fixed order, ending with CaricaFin, and after that reads the StampaSal row for the
' project into the total boxes. Double-clicking a grid row passes the account id and the dates to
' MovimentiFiltri_PdExtra. The date boxes select their text on entry and check it when Enter is
' pressed. Shared state between the methods includes sql, rrcd0, cn, Id_conto, Val_Data and
' valida.
Imports ADODB

Partial Friend Class Gestione_BudgetReportAndSALExtra
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Fills the totals panel in two phases: first the helper calls rebuild the queries and views
	''' for the chosen period, then every box is zeroed and overwritten from StampaSal. The helpers
	''' therefore need to run before StampaSal is read.
	''' </summary>
	Private Sub VisualizzaFinanziari()
		Dim cc As DateTime
		Dim dd As DateTime
		
		If IsNt(VariabiliComuni.Id_Progetto) Then
			Exit Sub
		End If
		
		If IsNt(DataFine.Text) Or IsNt(DataInizio.Text) Then
			Exit Sub
		End If
		
		' DataRep is only ever set to True here, never back to False, so once Option51 has been
		' checked the flag stays True on later calls.
		If Option51.Checked = True Then
			DataRep = True
		End If
		'=== CREA DELLE QUERY ELASTICHE PER IL CALCOLO DEGLI INTERI BUDGETS
		Call CreaViewes_14.CreaQueryBilanciExtra()
		
		'======================================================================
		'=== CALCOLA LE UNITA BUDGET PER INTERIM O NORMAL 2.0 = SPESO
		cc = CDate(DataInizio.Text)
		dd = CDate(DataFine.Text)
		' Each Vedi routine receives the start date first and the end date second.
		VediSpesoLoco(cc, dd)
		
		'=== OK CALCOLA LE UNITA BUDGET PER INTERIM O NORMAL 2.1 = ONERI
		dd = CDate(DataInizio.Text)
		' The names dd and cc swap roles in this call, but the argument order is still start then
		' end, the same as VediSpesoLoco.
		cc = CDate(DataFine.Text)
		VediOneriPagatiLoco(dd, cc)
		
		'=== OK CALCOLA LE UNITA BUDGET PER INTERIM O NORMAL 2.2 = ALTRI DEBITI PAGATI
		cc = CDate(DataInizio.Text)
		dd = CDate(DataFine.Text)
		VediPagatoLocoAltri(cc, dd)
		
		'======================================================================
		'=== OK CALCOLA LE UNITA BUDGET PER INTERIM O NORMAL 2.2 = FORNITORI
		dd = CDate(DataInizio.Text)
		cc = CDate(DataFine.Text)
		VediFornitoriPagatiLoco(dd, cc)
		
		Call CreaVistaContEl(CDate(DataInizio.Text), CDate(DataFine.Text))
		Call CreaVistaContForfait(CDate(DataInizio.Text), CDate(DataFine.Text))
		
		' CaricaFin also converts DataAvvio and DataClose with CDate. No error handler is active
		' yet, so a non-date in any of the four boxes raises an error back to the caller.
		Call CaricaFin(VariabiliComuni.Id_Progetto, VariabiliComuni.Id_Valuta, CDate(DataInizio.Text), CDate(DataFine.Text), CDate(DataAvvio.Text), CDate(DataClose.Text), NomeTabellaBdg.NomeTabellaBudget)
		
		' From here on a failing statement jumps to lbl1, which resumes at the following line, so
		' one bad box does not stop the rest.
		On Error GoTo lbl1
		
		' Zeroing first means a project with no StampaSal row shows 0.00 everywhere instead of
		' figures from the previous project.
		With Me
			
			.DataImport.Text = ""
			
			.SaldoRicevuti.Text = FormatNumber(0, 2)
			.Speso.Text = FormatNumber(0, 2)
			.Sent.Text = FormatNumber(0, 2)
			.Ricevuto.Text = FormatNumber(0, 2)
			
			.RimbAOng.Text = FormatNumber(0, 2)
			.RimbRicevuti.Text = FormatNumber(0, 2)
			
			.LoanRec.Text = FormatNumber(0, 2)
			.LoanSent.Text = FormatNumber(0, 2)
			
			.AtDisposal.Text = FormatNumber(0, 2)
			.BankBalance.Text = FormatNumber(0, 2)
			
			.SafeBalance.Text = FormatNumber(0, 2)
			
			.FornitoriLoco.Text = FormatNumber(0, 2)
			.AltriDebiti.Text = FormatNumber(0, 2)
			.ExpLoco.Text = FormatNumber(0, 2)
			
			.QuotaOng0.Text = FormatNumber(0, 2)
			.QuotaPartners0.Text = FormatNumber(0, 2)
			.QuotaOng1.Text = FormatNumber(0, 2)
			.QuotaPartners1.Text = FormatNumber(0, 2)
			
			.PQuotaOng.Text = FormatNumber(0, 2)
			.PQuotaPartners.Text = FormatNumber(0, 2)
			.Forfait0.Text = FormatNumber(0, 2)
			.Forfait1.Text = FormatNumber(0, 2)
			.PForfait.Text = FormatNumber(0, 2)
			
			.Introiti.Text = FormatNumber(0, 2)
			.SaldoDisponibile.Text = FormatNumber(0, 2)
			
			.SaldoCash.Text = FormatNumber(0, 2)
			
			.SpesoItalia.Text = FormatNumber(0, 2)
			.SpesoLoco.Text = FormatNumber(0, 2)
			.OngLocoCash.Text = FormatNumber(0, 2)
			.OngFornitoriLoco.Text = FormatNumber(0, 2)
			.DebitiFornitori.Text = FormatNumber(0, 2)
			.ForLocoDaHQ.Text = FormatNumber(0, 2)
			.LoanRec.Text = FormatNumber(0, 2)
			.LoanSent.Text = FormatNumber(0, 2)
			
			.AtDisposal.Text = FormatNumber(0, 2)
			.RimbAOng.Text = FormatNumber(0, 2)
			.RimbRicevuti.Text = FormatNumber(0, 2)
		End With
		
		With rrcd0
			' The project id is concatenated into the SQL text, and the query filters on that id
			' alone.
			sql = "Select * from StampaSal where idprogetto = " & VariabiliComuni.Id_Progetto
			
			On Error GoTo lbl0
lbl0: 
			.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			
			' Only the first matching row is read. Each field goes through FormatNumber with two
			' decimals; for example, 1234.5 is shown as 1,234.50 under the usual regional
			' settings.
			If rrcd0.EOF <> True Then
				AltriDebiti.Text = FormatNumber(.Fields("AltriDebiti").Value, 2)
				AtDisposal.Text = FormatNumber(.Fields("AtDisposal").Value, 2)
				BankBalance.Text = FormatNumber(.Fields("BankBalance").Value, 2)
				
				DebitiFornitori.Text = FormatNumber(.Fields("FornitoriDebiti").Value, 2)
				ExpLoco.Text = FormatNumber(.Fields("ExpLoco").Value, 2)
				Forfait0.Text = FormatNumber(.Fields("Forfait").Value, 2)
				Forfait1.Text = FormatNumber(.Fields("Forfait1").Value, 2)
				
				ForLocoDaHQ.Text = FormatNumber(.Fields("ForLocoDaHQ").Value, 2)
				FornitoriLoco.Text = FormatNumber(.Fields("FornitoriLoco").Value, 2)
				Introiti.Text = FormatNumber(.Fields("Introiti").Value, 2)
				LoanRec.Text = FormatNumber(.Fields("LoanRec").Value, 2)
				LoanSent.Text = FormatNumber(.Fields("LoanSent").Value, 2)
				
				OngFornitoriLoco.Text = FormatNumber(.Fields("OngFornitoriLoco").Value, 2)
				OngLocoCash.Text = FormatNumber(.Fields("OngLocoCash").Value, 2)
				PQuotaOng.Text = FormatNumber(.Fields("PQuotaOng").Value, 2)
				PQuotaPartners.Text = FormatNumber(.Fields("PQuotaPartners").Value, 2)
				QuotaOng0.Text = FormatNumber(.Fields("QuotaOng").Value, 2)
				QuotaOng1.Text = FormatNumber(.Fields("QuotaOng1").Value, 2)
				QuotaPartners0.Text = FormatNumber(.Fields("QuotaPartners").Value, 2)
				QuotaPartners1.Text = FormatNumber(.Fields("QuotaPartners1").Value, 2)
				Ricevuto.Text = FormatNumber(.Fields("Ricevuto").Value, 2)
				RimbAOng.Text = FormatNumber(.Fields("RimborsiAOng").Value, 2)
				RimbRicevuti.Text = FormatNumber(.Fields("RimborsiRicevuti").Value, 2)
				SafeBalance.Text = FormatNumber(.Fields("SafeBalance").Value, 2)
				SaldoCash.Text = FormatNumber(.Fields("SaldoCash").Value, 2)
				SaldoDisponibile.Text = FormatNumber(.Fields("SaldoDisponibile").Value, 2)
				SaldoRicevuti.Text = FormatNumber(.Fields("SaldoRicevuti").Value, 2)
				Sent.Text = FormatNumber(.Fields("Sent").Value, 2)
				Speso.Text = FormatNumber(.Fields("Speso").Value, 2)
				SpesoItalia.Text = FormatNumber(.Fields("SpesoItalia").Value, 2)
				SpesoLoco.Text = FormatNumber(.Fields("SpesoLoco").Value, 2)
				
				PForfait.Text = FormatNumber(.Fields("PForfait").Value, 2)
			End If
			' The recordset is closed so rrcd0 can be opened again by other methods, such as the
			' grid double-click.
			.Close()
		End With
		
		Exit Sub
		
lbl1: 
		' Skips the statement that failed and carries on with the next one.
		Resume Next
	End Sub
	
	''' <summary>
	''' Double-clicking a row opens the movement filter form for the account id held in the first
	''' cell of that row, after checking that the account has movements.
	''' </summary>
	Private Sub DataGrid1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick
		If IsNt(DataGrid1.Rows.Count) Then
			Exit Sub
		End If
		On Error Resume Next
		
		' Stores the scroll position and the current row in shared variables, so the grid position
		' can be restored later.
		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		
		Err.Clear()
		PosDgv1 = DataGrid1.CurrentRow.Index
		If Not IsNt(DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value) Then
			Id_conto = DataGrid1.Rows(DataGrid1.CurrentRow.Index).Cells(0).Value
		Else
			Exit Sub
		End If
		' With Resume Next active, a failed read of the current row is caught here, and the
		' handler stops before any query runs.
		If Err.Number <> 0 Then Exit Sub
		
		If Not IsNt(Id_conto) Then
			sql = " SELECT  * "
			sql = sql & vbCrLf & "  FROM " & VariabiliComuni.NomeContabilità & " "
			sql = sql & vbCrLf & "  WHERE (((IDConto)=" & Id_conto & ")) "
			sql = sql & vbCrLf & "  ORDER BY DataReport"
			sql = sql & vbCrLf & " , NumeroTransazione"
			' The query only tests whether the account has movements; the rows are not used, and
			' the recordset is closed straight away.
			rrcd0.Open(sql, cn, CursorTypeEnum.adOpenKeyset, LockTypeEnum.adLockPessimistic)
			If Err.Number <> 0 Then Exit Sub
			
			If rrcd0.EOF <> True Then
			Else
				' When there are no movements, the user is told, and Id_conto is reset to 0 so no
				' stale account id is left behind.
				MsgBox(S_NoRcd())
				Id_conto = 0
				rrcd0.Close()
				Exit Sub
			End If
			rrcd0.Close()
			
			Absolute_Position = DataGrid1.CurrentRow.Index
			Me.Cursor = System.Windows.Forms.Cursors.AppStarting
			
			' Id_Valuta is saved in C_TempVal and set to 0 while the filter form loads, then
			' restored after LoadForm returns. C_TempVal is then cleared.
			C_TempVal = Id_Valuta
			
			Id_Valuta = 0
			
			' The filter form gets the same date range as this report, so the movements it lists
			' match the period of the totals.
			MovimentiFiltri_PdExtra.DataInizio.Text = Me.DataInizio.Text
			MovimentiFiltri_PdExtra.DataFine.Text = Me.DataFine.Text
			
			MovimentiFiltri_PdExtra.Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
			MovimentiFiltri_PdExtra.CheckBox2.CheckState = System.Windows.Forms.CheckState.Checked
			
			MovimentiFiltri_PdExtra.Check2.CheckState = System.Windows.Forms.CheckState.Unchecked
			MovimentiFiltri_PdExtra.Check16.CheckState = System.Windows.Forms.CheckState.Checked
			
			MovimentiFiltri_PdExtra.Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
			LoadForm("MovimentiFiltri_PdExtra", True)
			Id_Valuta = C_TempVal
			
			' Ripeti is set to True and this form is hidden once the filter form has been shown.
			Ripeti = True
			
			C_TempVal = 0
			
			Me.Hide()
			Me.Cursor = System.Windows.Forms.Cursors.Default
			Me.Cursor = System.Windows.Forms.Cursors.Default
			
		End If
	End Sub
	
	Private Sub DataImport_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataImport.Enter
		' Selecting all the text on entry means the first key typed replaces the old date.
		With DataImport
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub DataImport_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataImport.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Enter (ASCII 13) triggers checking: Formatta_data writes the result into Val_Data and
		' valida. An invalid date empties the box, and a valid one is written back formatted.
		If KeyAscii = 13 Then
			If IsNt(DataImport.Text) Then
				GoTo lbl1
			End If
			Val_Data = DataImport.Text
			Formatta_data(Val_Data, valida)
			If valida = False Then
				DataImport.Text = ""
			Else
				DataImport.Text = Val_Data
			End If
		End If
lbl1: 
		' KeyAscii is never changed in this handler, so the typed key always passes through
		' unchanged.
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub DataInizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataInizio.Enter
		With DataInizio
			.Select(0, Len(.Text))
		End With
	End Sub
	
	''' <summary>
	''' Unlike DataImport, an invalid start date is left as typed. A valid one is written back
	''' formatted, and focus moves to DataFine.
	''' </summary>
	Private Sub DataInizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataInizio.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			If IsNt(DataInizio.Text) Then
				GoTo lbl1
			End If
			Val_Data = DataInizio.Text
			Formatta_data(Val_Data, valida)
			If valida = False Then
				GoTo lbl1
			End If
			DataInizio.Text = Val_Data
			DataFine.Focus()
		End If
lbl1: 
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub DCInterim_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCInterim.Enter
		' Selects the whole text on entry, the same as the date boxes.
		DCInterim.Select(0, Len(DCInterim.Text))
	End Sub
End Class
