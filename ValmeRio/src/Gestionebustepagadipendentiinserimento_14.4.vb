' Handles the keyboard and selection events of a payslip entry form, moving the user through its
' fields in a fixed order. Choosing a contact in DataCombo1 fills the shared variables C_Contatto,
' C_Conto, c_conto1 and ArrContoIrpef0 to 2, then enables the frames and moves focus to Databusta.
' Later fields advance on Enter: DataReport must pass Formatta_data before focus goes to
' DcProgetto, and Eurodepositi must be a nonzero number before DataCombo2 is enabled. DataCombo2
' builds Cd_descrizione, which is capped at 60 characters, and then passes focus to Ref_Nr.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Friend Class Gestionebustepagadipendentiinserimento_14
	Inherits System.Windows.Forms.Form

	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents Eurodepositi As System.Windows.Forms.TextBox
	Public WithEvents Ref_Nr As System.Windows.Forms.TextBox
	
	
	''' <summary>
	''' Runs when the user commits a choice in the list; SelectedValue holds the contact id, which
	''' becomes C_Contatto for every later lookup on the form.
	''' </summary>
	Private Sub DataCombo1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo1.SelectionChangeCommitted
		If DataCombo1.SelectedValue Is Nothing Then Exit Sub
		C_Contatto = CDbl(DataCombo1.SelectedValue)
		' Shows the display text of the chosen item rather than the raw id.
		DataCombo1.Text = DataCombo1.GetItemText(DataCombo1.SelectedItem)
		If Not IsNothing.IsNt(C_Contatto) Then
			'************************************************
			'*   prelevo i conti Irpef del contatto         *
			'************************************************
			ArrContoIrpef0 = LeggiTabellaBustePaga.FF_Irpef(C_Contatto)
			' The regional and municipal accounts are assigned only when they differ from the main
			' IRPEF account. Otherwise ArrContoIrpef1 or 2 is cleared for this
			' selection.
			If LeggiTabellaBustePaga.FF_Irpef(C_Contatto) <> LeggiTabellaBustePaga.FF_IrpefReg(C_Contatto) Then
				ArrContoIrpef1 = LeggiTabellaBustePaga.FF_IrpefReg(C_Contatto)
			Else
				ArrContoIrpef1 = Nothing
			End If
			If LeggiTabellaBustePaga.FF_Irpef(C_Contatto) <> LeggiTabellaBustePaga.FF_IrpefCom(C_Contatto) Then
				ArrContoIrpef2 = LeggiTabellaBustePaga.FF_IrpefCom(C_Contatto)
			Else
				ArrContoIrpef2 = Nothing
			End If
			' Each IRPEF label shows the account name and report code read from conti by idconto;
			' the regional and municipal labels are looked up even when their arrays were cleared
			' above.
			DCIrpef0.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", ArrContoIrpef0)
			DCIrpef1.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", ArrContoIrpef1)
			DCIrpef2.Text = CaricaValoriControlli.CaricaValore("conti", "nomeconto + ' ' + contoreport", "idconto", ArrContoIrpef2)
			
			'************************************************
			'*   prelevo conto del contatto corrente        *
			'************************************************
			Variabile_passaggio = C_Contatto
			' Both account lookups receive the contact id through Variabile_passaggio, and their
			' results stay in C_Conto and c_conto1 for the rest of the form.
			C_Conto = Funzioni_leggi_conto_fornitori.IdContoRiLeggi(Variabile_passaggio)
			c_conto1 = Funzioni_leggi_conto_fornitori.IdContoRiLeggi_1(Variabile_passaggio)
			'************************************************
			
			On Error Resume Next
			Frame1.Enabled = True
			Frame2.Enabled = True
			Frame3.Enabled = True
			Combo1.Visible = True
			Combo1.Enabled = True
			Databusta.Enabled = True
			Databusta.Focus()
		End If
	End Sub
	
	''' <summary>
	''' Enter reuses the C_Contatto already set and does not parse the typed text; it only shows the
	''' company name again and reloads the supplier accounts.
	''' </summary>
	Private Sub DataCombo1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo1.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		
		Dim RecFor As ADODB.Recordset = New ADODB.Recordset
		
		If KeyAscii = 13 Then
			'************************************************************
			'*  Verifica il codice del fornitore inserito e lo ricerca  * 
			'*  qui viene eseguita solo la routine del MODULO combo1    *
			'************************************************************
			
			eventArgs.Handled = True
			' Stops when no contact has been chosen yet, so the frames stay disabled.
			If IsNothing.IsNt(C_Contatto) Then Exit Sub
			DataCombo1.Text = CaricaValoriControlli.CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
			
			
			'************************************************
			'*   prelevo conto del contatto corrente        *
			'************************************************
			Variabile_passaggio = C_Contatto
			C_Conto = Funzioni_leggi_conto_fornitori.IdContoRiLeggi(Variabile_passaggio)
			c_conto1 = Funzioni_leggi_conto_fornitori.IdContoRiLeggi_1(Variabile_passaggio)
			'************************************************
			
			
			
			On Error Resume Next
			Frame1.Enabled = True
			Frame2.Enabled = True
			Frame3.Enabled = True
			Combo1.Visible = True
			Combo1.Enabled = True
			Databusta.Enabled = True
			Databusta.Focus()
		End If
		
	End Sub
	
	Private Sub DataCombo1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataCombo1.KeyUp
		Dim KeyCode As Short = eventArgs.KeyCode
		' eventArgs.Shift is a Boolean, so CShort gives -1 when Shift is held and 0 when it is
		' not; each branch below runs only without Shift.
		Dim Shift As Short = CShort(eventArgs.Shift)
		
		Dim RecFor As ADODB.Recordset = New ADODB.Recordset
		
		
		' F3 resets Id_Fornitore to 0, opens the anagrafica form and hides this one.
		If KeyCode = System.Windows.Forms.Keys.F3 And Shift = 0 Then
			Me.Cursor = System.Windows.Forms.Cursors.AppStarting
			Id_Fornitore = 0
			TreatForms.LoadForm("anagrafica", True)
			Me.Hide()
			Me.Cursor = System.Windows.Forms.Cursors.Default
		End If
		
		' Down keeps the current C_Contatto, shows its company name and reloads its accounts
		' without changing the selection.
		If KeyCode = System.Windows.Forms.Keys.Down And Shift = 0 Then
			
			On Error Resume Next
			If Not IsNothing.IsNt(C_Contatto) Then
				DataCombo1.Text = CaricaValoriControlli.CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
				
				'***************************************************
				Variabile_passaggio = C_Contatto
				'prelevo conto del contatto corrente               *
				C_Conto = Funzioni_leggi_conto_fornitori.IdContoRiLeggi(Variabile_passaggio)
				c_conto1 = Funzioni_leggi_conto_fornitori.IdContoRiLeggi_1(Variabile_passaggio)
				'***************************************************
				
				Databusta.Focus()
			End If
			
		End If
		
		If KeyCode = System.Windows.Forms.Keys.Up And Shift = 0 Then
			
			On Error Resume Next
			' Up reads the typed text as a numeric id. If the text is not numeric, CDbl fails,
			' Resume Next skips the assignment, and the previous C_Contatto is used.
			C_Contatto = CDbl(DataCombo1.Text)
			If Not IsNothing.IsNt(C_Contatto) Then
				DataCombo1.Text = CaricaValoriControlli.CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
				
				
				'***************************************************
				Variabile_passaggio = C_Contatto
				'prelevo conto del contatto corrente               *
				C_Conto = Funzioni_leggi_conto_fornitori.IdContoRiLeggi(Variabile_passaggio)
				c_conto1 = Funzioni_leggi_conto_fornitori.IdContoRiLeggi_1(Variabile_passaggio)
				'***************************************************
				
				Databusta.Focus()
			End If
			
		End If
	End Sub
	
	''' <summary>
	''' Selecting all text on entry lets typing replace the whole value; the other Enter handlers
	''' below do the same.
	''' </summary>
	Private Sub DataCombo1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo1.Enter
		With DataCombo1
			.Select(0, Len(.Text))
		End With
	End Sub
	
	
	''' <summary>
	''' Appends the contact name to Cd_descrizione unless Like already finds it there. For example,
	''' "abc" with the name "xyz" becomes "abc xyz", and committing again leaves it unchanged.
	''' Characters such as [ ? # in the name act as Like wildcards.
	''' </summary>
	Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted
		If DataCombo2.SelectedValue Is Nothing Then Exit Sub
		DataCombo2.Text = VB.Mid(DataCombo2.Text, 1, 60)
		'se l'item non è già presente allora lo aggiunge
		If Cd_descrizione Like "*" & DataCombo1.Text & "*" = False Then Cd_descrizione = Cd_descrizione & " " & DataCombo1.Text
		DataCombo2.Text = Cd_descrizione
		Ref_Nr.Enabled = True
		Ref_Nr.Focus()
		'****************************
		
	End Sub
	
	Private Sub DataCombo2_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Enter
		With DataCombo2
			.Select(0, Len(.Text))
		End With
	End Sub
	
	
	Private Sub DataCombo2_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataCombo2.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		
		' Tab sends focus back to DataCombo2 itself.
		If KeyAscii = 9 Then DataCombo2.Focus()
		
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			
			' An empty description on Enter leaves Cd_descrizione untouched and keeps focus here.
			If IsNothing.IsNt(DataCombo2.Text) Then Exit Sub
			DataCombo2.Text = VB.Mid(DataCombo2.Text, 1, 60)
			'se l'item non è già presente allora lo aggiunge
			If Cd_descrizione Like "*" & DataCombo1.Text & "*" = False Then Cd_descrizione = Cd_descrizione & " " & DataCombo1.Text
			DataCombo2.Text = Cd_descrizione
			Ref_Nr.Focus()
		End If
	End Sub
	
	''' <summary>
	''' Caps Cd_descrizione at 60 characters when leaving, so a 75-character text keeps only its
	''' first 60.
	''' </summary>
	Private Sub DataCombo2_Leave(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataCombo2.Leave
		On Error Resume Next
		If Len(Cd_descrizione) <> 0 Then
			Cd_descrizione = VB.Mid(Cd_descrizione, 1, 60)
		End If
	End Sub
	
	''' <summary>
	''' Enter moves on to TotaleImponibile.
	''' </summary>
	Private Sub NrPr_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles NrPr.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		If KeyAscii = 13 Then
			'****************************
			eventArgs.Handled = True
			TotaleImponibile.Focus()
			'***************************
		End If
	End Sub
	
	Private Sub NrPr_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles NrPr.Enter
		With NrPr
			.Select(0, Len(.Text))
		End With
	End Sub
	''' <summary>
	''' Saves the grid's scroll position and current row in PosStart1 and PosDgv1 before
	''' Visualizza_dettaglio runs, then puts the user on DCBItem.
	''' </summary>
	Private Sub DataGrid1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid1.DoubleClick
		
		On Error Resume Next
		If IsNothing.IsNt(DataGrid1.Rows.Count) Then Exit Sub
		PosStart1 = DataGrid1.FirstDisplayedScrollingRowIndex
		PosDgv1 = DataGrid1.CurrentRow.Index
		
		Call Visualizza_dettaglio()
		DCBItem.Enabled = True
		DCBItem.Focus()
	End Sub
	''' <summary>
	''' An empty report date defaults to the payslip date in Databusta.
	''' </summary>
	Private Sub DataReport_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataReport.Enter
		If IsNothing.IsNt(DataReport.Text) Then DataReport.Text = Databusta.Text
		With DataReport
			.Select(0, Len(.Text))
		End With
	End Sub
	
	
	Private Sub DataReport_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataReport.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		Dim flag As Boolean
		
		
		If KeyAscii = 9 Then DataReport.Focus()
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			
			'*****************************************************
			Dim DataDigitata As String = DataReport.Text
			' Formatta_data sets flag; when it is False, the text is reselected and focus stays
			' here, so the frames are not shown.
			Call ModuliUniversali.Formatta_data(DataDigitata, flag)
			If flag = False Then
				With DataReport
					.Select(0, Len(.Text))
				End With
				DataReport.Focus()
				Exit Sub
			Else
				DataReport.Text = DataDigitata
			End If
			' These run only once the date has been accepted, so focus then ends on DcProgetto.
			Frame1.Visible = True
			Frame2.Visible = True
			Frame3.Visible = True
			DcProgetto.Focus()
			'****************************************************
		End If
	End Sub
	
	Private Sub Eurodepositi_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Eurodepositi.Enter
		With Eurodepositi
			.Select(0, Len(.Text))
		End With
	End Sub
	
	''' <summary>
	''' Both Enter and Tab confirm the amount. An empty, non-numeric or zero value keeps focus in
	''' the box with its text selected.
	''' </summary>
	Private Sub Eurodepositi_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Eurodepositi.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		
		If KeyAscii = 13 Or KeyAscii = 9 Then
			eventArgs.Handled = True
			
			
			If Eurodepositi.Text = "" Then
				With Eurodepositi
					.Select(0, Len(.Text))
				End With
				Eurodepositi.Focus()
			ElseIf IsNumeric(Eurodepositi.Text) = False OrElse Eurodepositi.Text = 0 Then 
				With Eurodepositi
					.Select(0, Len(.Text))
				End With
				Eurodepositi.Focus()
			Else
				' ControllaVirgola receives the raw text through ImportoConVirgola, and the result
				' is shown with two decimal places in the current culture's format.
				ImportoConVirgola = Eurodepositi.Text
				Call ControllaVirgola(ImportoConVirgola)
				Eurodepositi.Text = VB.FormatNumber(ImportoConVirgola, 2)
				
				' DataCombo2 is enabled only after a valid amount, which keeps the entry order
				' fixed.
				DataCombo2.Enabled = True
				DataCombo2.Focus()
			End If
		End If
	End Sub
	
	
End Class
