' Handles the movement filter form's events. A double-click on a DataGrid2 row copies the row's
' account, group, project, site, currency and contact ids into shared filter variables, but only
' for the columns whose checkbox is ticked. It then refreshes each filter box's text through
' CaricaValore lookups and redraws the filters. Ctrl+N on a row checks the row, fills the
' debit-side variables ending in DebitoDC, stores the row's euro amount in ImportoDiffCambi, opens
' I_DiffCambi and hides this form. The other handlers let the date, site, type, currency and text
' boxes set or clear the same C_ variables from the keyboard, so values set in one handler are
' read by others.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Partial Friend Class MovimentiFiltri_Pd
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	''' <summary>
	''' Check15, Check17, Check10, Check11, Check12, Check8 and Check14 choose which row columns a
	''' double-click copies: account, group, project, competence site, admin site, currency and
	''' contact. Ctrl+N also requires Check10 and Check8 to be ticked.
	''' </summary>
	Public WithEvents Check17 As System.Windows.Forms.CheckBox
	Public WithEvents Check15 As System.Windows.Forms.CheckBox
	Public WithEvents Check14 As System.Windows.Forms.CheckBox
	Public WithEvents Check12 As System.Windows.Forms.CheckBox
	Public WithEvents Check11 As System.Windows.Forms.CheckBox
	Public WithEvents Check10 As System.Windows.Forms.CheckBox
	Public WithEvents Check8 As System.Windows.Forms.CheckBox
	Public WithEvents AvereRendiconto As System.Windows.Forms.TextBox
	Public WithEvents Text1 As System.Windows.Forms.TextBox
	Public WithEvents CheckBox1 As System.Windows.Forms.CheckBox
#End Region 
	' Variabili locali per gestione abbinamento con Lp-Ra
	Private Sub DataGrid2_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataGrid2.DoubleClick
		
		If DataGrid2 Is Nothing Then Exit Sub
		If IsNt(DataGrid2.Rows.Count) Then Exit Sub
		
		
		' From here any failing statement, such as a cell read when CurrentRow is Nothing or a
		' column is missing, is skipped, and its target keeps its earlier value.
		On Error Resume Next
		PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
		
		' Zeroed first so that, if reading CurrentRow fails, PosDgv2 stays 0 rather than holding
		' an old row index.
		PosDgv2 = 0
		PosDgv2 = DataGrid2.CurrentRow.Index
		Pos2 = DataGrid2.CurrentRow.Index
		
		C_rig = Pos2
		
		' An unticked checkbox leaves its filter variable as it was, so filters chosen earlier
		' carry over.
		If Check15.CheckState = System.Windows.Forms.CheckState.Checked Then
			C_Conto = DataGrid2.Rows(C_rig).Cells("idconto").Value
		End If
		
		If Check17.CheckState = System.Windows.Forms.CheckState.Checked Then
			C_gruppoMastro = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("IdGruppo").Value
		End If
		
		If Check10.CheckState = System.Windows.Forms.CheckState.Checked Then
			C_Progetto = DataGrid2.Rows(C_rig).Cells("idprogettorendiconto").Value
		End If
		
		If Check11.CheckState = System.Windows.Forms.CheckState.Checked Then
			C_SedeComp = DataGrid2.Rows(C_rig).Cells("IdSedeCompetenza").Value
		End If
		
		If Check12.CheckState = System.Windows.Forms.CheckState.Checked Then
			C_SedeAmm = DataGrid2.Rows(C_rig).Cells("IdSedeAmm").Value
			
		End If
		
		If Check8.CheckState = System.Windows.Forms.CheckState.Checked Then
			C_Valuta = DataGrid2.Rows(C_rig).Cells("IdValuta").Value
		End If
		
		C_Badge = 0
		
		
		C_Fornitore = 0
		
		
		' With CheckBox9 clear, the badge comes from BadgeFindDG2 and, when long enough, is
		' matched by company name to get the contact's real badge.
		If CheckBox9.CheckState <> System.Windows.Forms.CheckState.Checked Then
			
			C_Badge = BadgeFindDG2
			
			' The threshold depends on CheckBox1. With it clear, a 10-character value is looked
			' up, since 10 > 9. With it ticked, the same value fails 10 > 10 and is kept as it
			' came; only 11 or more characters are looked up.
			If Len(C_Badge) > 9 And CheckBox1.CheckState <> System.Windows.Forms.CheckState.Checked Then
				
				C_Fornitore = CaricaLikeValore("contatti", "idcontatto", "nomesocietà", C_Badge)
				
				C_Badge = CaricaLikeValore("contatti", "BADGE", "nomesocietà", C_Badge)
				
			Else
				
				
				If Len(C_Badge) > 10 Then
					
					C_Fornitore = CaricaLikeValore("contatti", "idcontatto", "nomesocietà", C_Badge)
					
					C_Badge = CaricaLikeValore("contatti", "BADGE", "nomesocietà", C_Badge)
					
				End If
				
			End If
			
			' C_Fornitore is reset after the lookup, so only Check14 below sets the supplier
			' filter, and the lookup serves only to replace C_Badge.
			C_Fornitore = 0
			
			If CheckBox11.CheckState = System.Windows.Forms.CheckState.Checked Then
				C_Badge = ""
				
			End If
			
			If CheckBox9.CheckState = System.Windows.Forms.CheckState.Checked Then
				C_Badge = ""
				
			End If
		End If
		
		If Check14.CheckState = System.Windows.Forms.CheckState.Checked Then
			
			C_Fornitore = DataGrid2.Rows(C_rig).Cells("idcontatto").Value
			
		End If
		
		
		
		Check13.CheckState = System.Windows.Forms.CheckState.Unchecked
		
		
		Ridimensiona()
		TabPage3.Focus()
		
		
		' Cleared first so that a failed lookup leaves the box empty rather than showing the
		' previous contact.
		DataContatti.Text = ""
		
		DCSede.Text = CaricaValore("elencosedi", "Città", "idsede", C_Sede)
		
		DCSedeComp.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeComp)
		DCSedeAmm.Text = CaricaValore("elencosedi", "città", "idsede", C_SedeAmm)
		DCValute.Text = CaricaValore("valute", "descrizione", "id", C_Valuta)
		DataCombo1.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
		DcTipo1.Text = CaricaValore("TipoAnagrafica", "TipoAnagrafe", "IdTipoAnagrafica", C_tipo)
		
		' Under SQL Server's default null handling, NomeSocietà + ' ' + Badge is NULL when Badge
		' is NULL, so coalesce falls back to the company name alone for a contact with no badge.
		DataContatti.Text = CaricaValore("contatti", "coalesce(NomeSocietà + ' ' +  Badge, NomeSocietà)", "idcontatto", C_Fornitore)
		
		' With a badge but no supplier id, the box is filled by matching the badge instead.
		If Not IsNt(C_Badge) And IsNt(C_Fornitore) Then
			DataContatti.Text = CaricaLikeValore("contatti", "NomeSocietà + ' ' + Badge", "badge", C_Badge)
			
		End If
		
		' Only RadioButton0 puts ContoReport before NomeConto in the account label; every other
		' choice shows NomeConto first.
		If RadioButton2.Checked = True Then 'ContoReport
			sql = " NomeConto + ' ' + ContoReport"
		ElseIf RadioButton0.Checked = True Then 'NomeConto
			sql = " ContoReport + ' ' + NomeConto"
		ElseIf RadioButton1.Checked = True Then 'BudgetItem
			sql = " NomeConto + ' ' + ContoReport"
		Else
			sql = " NomeConto + ' ' + ContoReport"
		End If
		
		
		DataBItem.Text = CaricaValore("conti", sql, "idconto", C_Conto)
		
		
		' sql is reused as the column expression for the group box: RadioButton3 puts budgetitem
		' first, otherwise Dettagli comes first.
		Select Case RadioButton3.Checked
			Case True
				sql = "budgetitem +'  '+ Dettagli"
			Case False
				sql = "Dettagli +'  '+ budgetitem"
		End Select
		
		VisualizzaFiltri
		
		SelectVisualizza_Scadenziario(sql)
		
		Exit Sub
		
	End Sub
	
	Private Sub DataGrid2_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DataGrid2.KeyUp
		Dim Keycode As Short = eventArgs.KeyCode
		
		On Error Resume Next
		If DataGrid2 Is Nothing Then Exit Sub
		
		If IsNt(DataGrid2.Rows.Count) Then Exit Sub
		
		PosStart2 = DataGrid2.FirstDisplayedScrollingRowIndex
		
		PosDgv2 = 0
		PosDgv2 = DataGrid2.CurrentRow.Index
		
		If IsNt(Keycode) Then Exit Sub
		
		' CTL-F3 = Visualizza note didascalica
		
		'F12 = ricostruisce Griglia con righe compresse
		
		If Keycode = System.Windows.Forms.Keys.C Then Exit Sub
		
		
		' F12 puts the height of the rows shown, and of rows created later, back to 19.
		If Keycode = System.Windows.Forms.Keys.F12 Then
			DataGrid2.RowTemplate.Height = 19
			For Each r As DataGridViewRow In DataGrid2.Rows
				r.Height = 19
			Next
			Exit Sub
		End If
		
		On Error Resume Next
		
		
		' And binds tighter than Or, so this fires for Ctrl+[ and for F3 with or without Ctrl.
		If eventArgs.Control And Keycode = System.Windows.Forms.Keys.OemOpenBrackets Or Keycode = System.Windows.Forms.Keys.F3 Then
			MsgBox(S_InfoDbC_F & vbCrLf & S_InfoCtrlN_ExcDiff & vbCrLf)
			Exit Sub
		End If
		
		
		' Every action below needs Ctrl, and only Ctrl+N gets past the next check.
		If eventArgs.Control = False Then
			Exit Sub
		End If
		
		
		
		'--------------------------------------------------------------
		'SPLIT
		' Semplifica situazioni rappresentate da righe in divisa
		'--------------------------------------------------------------
		' Apre Nuova i_Diffcambi e visualizza esigenze di cambio tra divise differenti
		' indicando il nuovo cambio dell'operazione corrente da inserire.
		'--------------------------------------------------------------
		If Keycode <> System.Windows.Forms.Keys.N Then
			Exit Sub
		End If
		
		Dim Idconto As Double
		Dim IdContatto As Double
		
		' Both ids start at 0, so a failed read leaves 0 and the row is refused below when neither
		' id is set.
		Idconto = 0
		IdContatto = 0
		
		Idconto = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idconto").Value
		IdContatto = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idContatto").Value
		
		
		If IsNt(Idconto) And IsNt(IdContatto) Then
			MsgBox(S_WarnNonConsentito)
			Exit Sub
		End If
		
		' Ctrl+N needs the project and currency checkboxes, the same ones that let a double-click
		' copy those columns.
		If Check10.CheckState <> System.Windows.Forms.CheckState.Checked Then
			MsgBox(S_WarnNonConsentitoSaldo)
			Exit Sub
		End If
		
		If Check8.CheckState <> System.Windows.Forms.CheckState.Checked Then
			MsgBox(S_WarnNonConsentitoSaldo)
			Exit Sub
		End If
		
		' A row whose currency id is 1001, or a currency filter of 1001, is refused with the euro
		' warning.
		If DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("IdValuta").Value = 1001 Then
			MsgBox(S_WarnNonConsentito & vbCrLf & "In Euro !!!")
			Exit Sub
		End If
		
		If C_Valuta = 1001 Then
			MsgBox(S_WarnNonConsentito & vbCrLf & "In Euro !!!")
			Exit Sub
		End If
		
		Ripeti = True
		Pos2 = DataGrid2.CurrentRow.Index
		
		On Error Resume Next
		
		Dim NucleoEuroDC As Double
		NucleoEuroDC = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Currency").Value
		
		Dim NucleoEuroDc_2 As Double
		' This Euro amount becomes ImportoDiffCambi; an amount IsNt rejects stops here with the
		' Euro = 0 warning.
		NucleoEuroDc_2 = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("Euro").Value
		
		If IsNt(NucleoEuroDc_2) Then
			MsgBox(S_WarnNonConsentito & " Euro = 0 !!!")
			Exit Sub
		End If
		
		' The original badge comes from the grid; when that is empty, the current P_Badge is used
		' instead.
		P_BadgeOri = BadgeFindDG2
		If Not IsNt(P_Badge) And IsNt(P_BadgeOri) Then
			P_BadgeOri = P_Badge
		End If
		
		
		
		
		C_ValutaDC = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("IdValuta").Value
		
		' With Check15 clear, the debit account comes from the group via FId_contoOng; with it
		' ticked, the row's idconto is used.
		If Check15.CheckState <> System.Windows.Forms.CheckState.Checked Then
			C_ContoDebitoDC = FId_contoOng(C_gruppoMastro)
		Else
			C_ContoDebitoDC = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idconto").Value
		End If
		
		C_progetto_DebitoDC = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idprogettorendiconto").Value
		
		If Not IsNt(C_progetto_DebitoDC) Then
			
			' Project ids above 10000001 take their competence site from Sede_progetto; any other
			' id, 10000001 included, uses the row's idsedecompetenza.
			If C_progetto_DebitoDC > 10000001 Then
				C_SedeCompetenzaDebitoDC = Sede_progetto(C_progetto_DebitoDC)
			Else
				C_SedeCompetenzaDebitoDC = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idsedecompetenza").Value
			End If
		End If
		
		C_SedeAmmDebitoDC = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idsedeamm").Value
		C_ContattoDebitoDC = DataGrid2.Rows(DataGrid2.CurrentRow.Index).Cells("idContatto").Value
		
		' Account, currency, project and competence site are each required. The first missing one
		' warns, then clears every debit-side value and both badges, so no partial set is left
		' behind.
		If IsNt(C_ContoDebitoDC) Then
			MsgBox(S_WarnNonConsentito)
			C_progetto_DebitoDC = 0
			C_SedeCompetenzaDebitoDC = 0
			C_SedeAmmDebitoDC = 0
			C_ContattoDebitoDC = 0
			C_ContoDebitoDC = 0
			C_ValutaDC = 0
			P_BadgeOri = ""
			P_Badge = ""
			Exit Sub
		End If
		
		If IsNt(C_ValutaDC) Then
			MsgBox(S_WarnNonConsentito)
			C_progetto_DebitoDC = 0
			C_SedeCompetenzaDebitoDC = 0
			C_SedeAmmDebitoDC = 0
			C_ContattoDebitoDC = 0
			C_ContoDebitoDC = 0
			C_ValutaDC = 0
			P_BadgeOri = ""
			P_Badge = ""
			Exit Sub
		End If
		
		If IsNt(C_progetto_DebitoDC) Then
			MsgBox(S_WarnNonConsentito)
			C_progetto_DebitoDC = 0
			C_SedeCompetenzaDebitoDC = 0
			C_SedeAmmDebitoDC = 0
			C_ContattoDebitoDC = 0
			C_ContoDebitoDC = 0
			C_ValutaDC = 0
			P_BadgeOri = ""
			P_Badge = ""
			Exit Sub
		End If
		
		If IsNt(C_SedeCompetenzaDebitoDC) Then
			MsgBox(S_WarnNonConsentito)
			C_progetto_DebitoDC = 0
			C_SedeCompetenzaDebitoDC = 0
			C_SedeAmmDebitoDC = 0
			C_ContattoDebitoDC = 0
			C_ContoDebitoDC = 0
			C_ValutaDC = 0
			P_BadgeOri = ""
			P_Badge = ""
			Exit Sub
			
		End If
		
		' A missing admin site falls back to the competence site rather than refusing the row.
		If IsNt(C_SedeAmmDebitoDC) Then
			C_SedeAmmDebitoDC = C_SedeCompetenzaDebitoDC
		End If
		
		ImportoDiffCambi = 0 'mov_Clear
		
		ImportoDiffCambi = NucleoEuroDc_2
		
		' ImportoDiffCambi is set before I_DiffCambi loads, and the form then receives DataFine's
		' date. This form is hidden, not closed, so its controls and filters stay as they were.
		LoadForm("I_DiffCambi", True)
		
		I_DiffCambi.Iddate.Text = DataFine.Text
		Me.Hide()
		
		Exit Sub
		
	End Sub
	
	Private Sub DataInizio_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataInizio.DoubleClick
		
		On Error Resume Next
		
		C_DataBilancio = F_DataBilancio()
		C_DataEsercizio = F_DataEsercizio()
		
		' The start box takes the value F_DataEsercizio just returned.
		DataInizio.Text = C_DataEsercizio
		
	End Sub
	
	Private Sub DataInizio_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DataInizio.Enter
		
		With DataInizio
			' Selecting all the text on entry lets typing replace the old value; the other Enter
			' handlers do the same.
			.Select(0, Len(.Text))
		End With
		
	End Sub
	
	Private Sub DataInizio_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DataInizio.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			'Inserimento data inizio Filtro
			
			
			If IsNt(DataInizio.Text) Then
				Exit Sub
			End If
			
			Val_Data = DataInizio.Text
			
			
			' If NumToDate accepts the text, F_NumToDate's converted form replaces it and focus
			' moves to DataFine; otherwise the box is cleared so that no bad start date stays.
			If NumToDate(Val_Data) Then
				Val_Data = F_NumToDate
				DataInizio.Text = Val_Data
				DataFine.Focus()
				
			Else
				DataInizio.Text = ""
			End If
			
			
		End If
		
	End Sub
	
	Private Sub DCSede_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCSede.SelectionChangeCommitted
		If DCSede.SelectedValue Is Nothing Then Return
		' A new site resets both N_Inizio and N_Fine to 0 before focus moves to the start number.
		C_Sede = DCSede.SelectedValue
		DCSede.Text = DCSede.GetItemText(DCSede.SelectedItem)
		N_Inizio.Text = CStr(0)
		N_Fine.Text = CStr(0)
		N_Inizio.Focus()
	End Sub
	
	Private Sub DCSede_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCSede.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		' Enter or Tab moves to N_Inizio only when a site id is held.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			e.Handled = True
			If Not IsNt(C_Sede) Then
				N_Inizio.Focus()
			End If
		End If
		
	End Sub
	
	Private Sub DCSede_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCSede.KeyUp
		Dim Keycode As Short = eventArgs.KeyCode
		If Keycode = System.Windows.Forms.Keys.Delete Then
			C_Sede = 0
			DCSede.Text = ""
		End If
		
	End Sub
	
	Private Sub DCTipo1_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DcTipo1.SelectionChangeCommitted
		If DcTipo1.SelectedValue Is Nothing Then Return
		C_tipo = DcTipo1.SelectedValue
		DcTipo1.Text = DcTipo1.GetItemText(DcTipo1.SelectedItem)
		' The supplier ids are reloaded for the new type before the filters are redrawn.
		CaricaIdFornitori()
		VisualizzaFiltri()
	End Sub
	
	Private Sub DCTipo1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcTipo1.Enter
		With DcTipo1
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub DCTipo1_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DcTipo1.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			e.Handled = True
			' Enter or Tab repeats the reload with the current C_tipo without changing it.
			CaricaIdFornitori()
			VisualizzaFiltri()
		End If
	End Sub
	
	Private Sub DCTipo1_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DcTipo1.KeyUp
		Dim Keycode As Short = eventArgs.KeyCode
		' Delete without Shift clears only the id; the text stays, and nothing reloads until
		' Enter, Tab or a new selection.
		If Keycode = System.Windows.Forms.Keys.Delete And eventArgs.Shift = 0 Then
			C_tipo = 0
		End If
	End Sub
	
	Private Sub DCValute_SelectionChangeCommitted(ByVal sender As Object, ByVal e As System.EventArgs) Handles DCValute.SelectionChangeCommitted
		If DCValute.SelectedValue Is Nothing Then Return
		C_Valuta = DCValute.SelectedValue
		DCValute.Text = DCValute.GetItemText(DCValute.SelectedItem)
		VisualizzaFiltri()
		' Focus moves on to the project box DataCombo1.
		DataCombo1.Focus()
	End Sub
	
	Private Sub DCValute_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DCValute.Enter
		With DCValute
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub DCValute_KeyPress(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles DCValute.KeyPress
		Dim KeyAscii As Short = Asc(e.KeyChar)
		If KeyAscii = 13 Then
			e.Handled = True
			VisualizzaFiltri()
			DataCombo1.Focus()
		End If
	End Sub
	
	Private Sub DCValute_KeyUp(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles DCValute.KeyUp
		Dim Keycode As Short = eventArgs.KeyCode
		
		' Delete without Shift clears the currency filter and redraws at once, unlike the type
		' box.
		If eventArgs.Shift = 0 And Keycode = System.Windows.Forms.Keys.Delete Then
			C_Valuta = 0
			VisualizzaFiltri()
		End If
	End Sub
	
	Private Sub Text1_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text1.Enter
		With Text1
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub Text1_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text1.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Then
			eventArgs.Handled = True
			AvereRendiconto.Focus()
		End If
	End Sub

	''' <summary>
	''' Shows the budget item chosen from the sub-accounts grid in its box, as Ordine (budget item
	''' and details in the order the caller picked) names it, as VisualizzaFiltri does.
	''' </summary>
	Private Sub SelectVisualizza_Scadenziario(ByVal Ordine As String)
		' Ordine is the column expression of the gruppicoge lookup keyed by C_gruppoMastro, the
		' group id a double-click sets when Check17 is ticked.
		DataConti.Text = CaricaValore("gruppicoge", Ordine, "idgruppo", C_gruppoMastro)
	End Sub
End Class
