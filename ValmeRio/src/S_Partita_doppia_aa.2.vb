' Fills the account list DCBItem from the conti table, choosing the filter and the display text by
' which of Option10, Option11 or Option12 is checked. It also steers the entry order account →
' accountE → Command1 through the Enter and Tab keys, formatting each amount to two decimals. On
' entry, accountE is prefilled with a converted amount computed from account, Data_report and
' DataCombo4. Entering Description sends focus back to DCBItem or DataCombo2 while the account,
' badge or contact is unset. Committing a DataCombo2 choice stores C_Contatto and returns focus to
' Description. State travels through shared variables such as sql, C_Conto, C_progetto_2, C_Valuta
' and C_Contatto.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class S_Partita_doppia_aa
	Inherits System.Windows.Forms.Form
	Public WithEvents BadgeAddebitato As System.Windows.Forms.TextBox
	Public WithEvents Description As System.Windows.Forms.TextBox
	Public WithEvents NrPr As System.Windows.Forms.TextBox
	Public WithEvents Label11 As System.Windows.Forms.Label
	
	''' <summary>
	''' Builds one SELECT over conti for the checked option and loads it into DCBItem. Every branch
	''' aliases its concatenated text as NomeConto, so CaricaCB can use one display column name. The
	''' Option12 branch and the final Else build the same text.
	''' </summary>
	Private Sub CaricaDcBitem()
		
		If Option12.Checked = True Then
			
			sql = "SELECT  "
			sql = sql & vbCrLf & " Idconto, "
			sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
			sql = sql & vbCrLf & " From conti "
			sql = sql & vbCrLf & " where ("
			' Project 10000001 is always listed, and C_progetto_2 is added when set; with
			' C_progetto_2 = 42 the filter reads ((idprogetto = 10000001) or (idprogetto = 42)).
			sql = sql & vbCrLf & " (idprogetto = 10000001) "
			If Not IsNothing.IsNt(C_progetto_2) Then
				sql = sql & vbCrLf & " or "
				sql = sql & vbCrLf & " (idprogetto =  " & C_progetto_2 & ") "
			End If
			sql = sql & vbCrLf & " )"

			' Rows whose contoreport ends in '.0' are left out, so '3.0' is excluded while '3.1'
			' stays.
			sql = sql & vbCrLf & " and not (contoreport like '%.0')"
			sql = sql & vbCrLf & " and NOT("

			
			' F_ContoInvii, F_ContoTransfers and F_ContoPrestitiAProgetti are appended with no
			' check, so each must hold a value for the NOT( ... ) list to parse; the other
			' accounts are added only when set.
			sql = sql & vbCrLf & " idconto =  " & F_ContoInvii
			sql = sql & vbCrLf & " OR idconto = " & F_ContoTransfers

			
			sql = sql & vbCrLf & " or idconto = " & F_ContoPrestitiAProgetti
			
			If Not IsNothing.IsNt(Id_ContoIntroiti) Then
				sql = sql & vbCrLf & " or "
				sql = sql & " idconto = " & Id_ContoIntroiti
			End If
			
			If Not IsNothing.IsNt(F_DareIntroitiDonor) Then
				sql = sql & vbCrLf & " or idconto = " & F_DareIntroitiDonor
			End If
			
			If Not IsNothing.IsNt(F_AvereIntroitiDonor) Then
				sql = sql & vbCrLf & " or "
				sql = sql & " idconto = " & F_AvereIntroitiDonor
			End If
			
			If Not IsNothing.IsNt(F_AvereIntroitiLocoDonor) Then
				sql = sql & vbCrLf & " or "
				sql = sql & " idconto = " & F_AvereIntroitiLocoDonor
			End If
			
			If Not IsNothing.IsNt(F_ContoTransfersDaLoco) Then
				sql = sql & vbCrLf & " or "
				sql = sql & " idconto = " & F_ContoTransfersDaLoco
			End If
			
			If Not IsNothing.IsNt(F_ContoInviiDaloco) Then
				sql = sql & vbCrLf & " or "
				sql = sql & " idconto = " & F_ContoInviiDaloco
			End If
			
			If Not IsNothing.IsNt(F_ContoInviiTraloco) Then
				sql = sql & vbCrLf & " or "
				sql = sql & " idconto = " & F_ContoInviiTraloco
			End If
			' Closes the NOT( list; the first entry carries no leading or, so the list stays well
			' formed however many optional accounts follow.
			sql = sql & vbCrLf & ") "
			sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
			
		ElseIf Option10.Checked = True Then 
			
			
			
			sql = "SELECT  "
			sql = sql & vbCrLf & " Idconto, "
			' Here the report code comes first in the display text, and the ORDER BY uses the same
			' expression, so the list sorts by report code.
			sql = sql & vbCrLf & " ContoReport + ' ' + NomeConto as NomeConto "
			sql = sql & vbCrLf & " From conti "
			sql = sql & vbCrLf & " where ("
			' Only one project is listed here: C_progetto_2 when set, otherwise 10000001. With
			' C_progetto_2 = 42 the filter is (idprogetto = 42) alone, unlike the Option12 branch,
			' which adds 42 to 10000001.
			sql = sql & vbCrLf & " idprogetto =  "
			If IsNothing.IsNt(C_progetto_2) Then
				sql = sql & vbCrLf & " 10000001"
			Else
				sql = sql & vbCrLf & C_progetto_2
			End If
			sql = sql & vbCrLf & " )"
			sql = sql & vbCrLf & " and not (contoreport like '%.0')"
			sql = sql & vbCrLf & " and NOT("

			
			sql = sql & vbCrLf & " idconto =  " & F_ContoInvii
			sql = sql & vbCrLf & " OR idconto = " & F_ContoTransfers
			sql = sql & vbCrLf & " or idconto = " & F_ContoPrestitiAProgetti
			If Not IsNothing.IsNt(Id_ContoIntroiti) Then
				sql = sql & vbCrLf & " or "
				sql = sql & " idconto = " & Id_ContoIntroiti
			End If
			If Not IsNothing.IsNt(F_DareIntroitiDonor) Then
				sql = sql & vbCrLf & " or idconto = " & F_DareIntroitiDonor
			End If
			If Not IsNothing.IsNt(F_AvereIntroitiDonor) Then
				sql = sql & vbCrLf & " or "
				sql = sql & " idconto = " & F_AvereIntroitiDonor
			End If
			If Not IsNothing.IsNt(F_AvereIntroitiLocoDonor) Then
				sql = sql & vbCrLf & " or "
				sql = sql & " idconto = " & F_AvereIntroitiLocoDonor
			End If
			If Not IsNothing.IsNt(F_ContoTransfersDaLoco) Then
				sql = sql & vbCrLf & " or "
				sql = sql & " idconto = " & F_ContoTransfersDaLoco
			End If
			If Not IsNothing.IsNt(F_ContoInviiDaloco) Then
				sql = sql & vbCrLf & " or "
				sql = sql & " idconto = " & F_ContoInviiDaloco
			End If
			If Not IsNothing.IsNt(F_ContoInviiTraloco) Then
				sql = sql & vbCrLf & " or "
				sql = sql & " idconto = " & F_ContoInviiTraloco
			End If
			sql = sql & vbCrLf & ") "
			sql = sql & vbCrLf & " ORDER BY ContoReport + ' ' + NomeConto"
			
		ElseIf Option11.Checked = True Then 
			
			
			
			' Same project filter and exclusions as Option10, but the name comes first and the
			' list sorts by name.
			sql = "SELECT  "
			sql = sql & vbCrLf & " Idconto, "
			sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
			sql = sql & vbCrLf & " From conti "
			sql = sql & vbCrLf & " where ("
			sql = sql & vbCrLf & " idprogetto =  "
			If IsNothing.IsNt(C_progetto_2) Then
				sql = sql & vbCrLf & " 10000001"
			Else
				sql = sql & vbCrLf & C_progetto_2
			End If
			sql = sql & vbCrLf & " )"
			sql = sql & vbCrLf & " and not (contoreport like '%.0')"
			sql = sql & vbCrLf & " and not (contoreport like '%.0')"
			sql = sql & vbCrLf & " and NOT("

			
			sql = sql & vbCrLf & " idconto =  " & F_ContoInvii
			sql = sql & vbCrLf & " OR idconto = " & F_ContoTransfers
			sql = sql & vbCrLf & " or idconto = " & F_ContoPrestitiAProgetti
			If Not IsNothing.IsNt(Id_ContoIntroiti) Then
				sql = sql & vbCrLf & " or "
				sql = sql & " idconto = " & Id_ContoIntroiti
			End If
			If Not IsNothing.IsNt(F_DareIntroitiDonor) Then
				sql = sql & vbCrLf & " or idconto = " & F_DareIntroitiDonor
			End If
			If Not IsNothing.IsNt(F_AvereIntroitiDonor) Then
				sql = sql & vbCrLf & " or "
				sql = sql & " idconto = " & F_AvereIntroitiDonor
			End If
			If Not IsNothing.IsNt(F_AvereIntroitiLocoDonor) Then
				sql = sql & vbCrLf & " or "
				sql = sql & " idconto = " & F_AvereIntroitiLocoDonor
			End If
			If Not IsNothing.IsNt(F_ContoTransfersDaLoco) Then
				sql = sql & vbCrLf & " or "
				sql = sql & " idconto = " & F_ContoTransfersDaLoco
			End If
			If Not IsNothing.IsNt(F_ContoInviiDaloco) Then
				sql = sql & vbCrLf & " or "
				sql = sql & " idconto = " & F_ContoInviiDaloco
			End If
			If Not IsNothing.IsNt(F_ContoInviiTraloco) Then
				sql = sql & vbCrLf & " or "
				sql = sql & " idconto = " & F_ContoInviiTraloco
			End If
			sql = sql & vbCrLf & ") "
			sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
			
		Else
			
			
			sql = "SELECT  "
			sql = sql & vbCrLf & " Idconto, "
			sql = sql & vbCrLf & " NomeConto + ' ' + ContoReport as NomeConto "
			sql = sql & vbCrLf & " From conti "
			sql = sql & vbCrLf & " where ("
			sql = sql & vbCrLf & " (idprogetto = 10000001) "
			If Not IsNothing.IsNt(C_progetto_2) Then
				sql = sql & vbCrLf & " or "
				sql = sql & vbCrLf & " (idprogetto =  " & C_progetto_2 & ") "
			End If
			sql = sql & vbCrLf & " )"

			sql = sql & vbCrLf & " and not (contoreport like '%.0')"
			sql = sql & vbCrLf & " and NOT("
			
			sql = sql & vbCrLf & " idconto =  " & F_ContoInvii
			sql = sql & vbCrLf & " OR idconto = " & F_ContoTransfers

			
			sql = sql & vbCrLf & " or idconto = " & F_ContoPrestitiAProgetti
			
			If Not IsNothing.IsNt(Id_ContoIntroiti) Then
				sql = sql & vbCrLf & " or "
				sql = sql & " idconto = " & Id_ContoIntroiti
			End If
			
			If Not IsNothing.IsNt(F_DareIntroitiDonor) Then
				sql = sql & vbCrLf & " or idconto = " & F_DareIntroitiDonor
			End If
			
			If Not IsNothing.IsNt(F_AvereIntroitiDonor) Then
				sql = sql & vbCrLf & " or "
				sql = sql & " idconto = " & F_AvereIntroitiDonor
			End If
			
			If Not IsNothing.IsNt(F_AvereIntroitiLocoDonor) Then
				sql = sql & vbCrLf & " or "
				sql = sql & " idconto = " & F_AvereIntroitiLocoDonor
			End If
			
			If Not IsNothing.IsNt(F_ContoTransfersDaLoco) Then
				sql = sql & vbCrLf & " or "
				sql = sql & " idconto = " & F_ContoTransfersDaLoco
			End If
			
			If Not IsNothing.IsNt(F_ContoInviiDaloco) Then
				sql = sql & vbCrLf & " or "
				sql = sql & " idconto = " & F_ContoInviiDaloco
			End If
			
			If Not IsNothing.IsNt(F_ContoInviiTraloco) Then
				sql = sql & vbCrLf & " or "
				sql = sql & " idconto = " & F_ContoInviiTraloco
			End If
			sql = sql & vbCrLf & ") "
			sql = sql & vbCrLf & " ORDER BY NomeConto + ' ' + ContoReport"
			
		End If
		

		' The list shows the NomeConto alias and carries idconto as its value.
		CaricaCB(DCBItem, sql, "NomeConto", "idconto")
		
		
		
		' Errors from the lookup below are ignored, so the refilled list stays in place even when
		' the current account cannot be found.
		On Error Resume Next

		' Reselects the current account by display text built in the same order as the item text
		' of the branch just loaded.
		DCBItem.Text = CaricaValore("conti", If(Option10.Checked, "contoreport + ' ' + nomeconto", "nomeconto + ' ' + contoreport"), "idconto", C_Conto)

	End Sub
	
	Private Sub Account_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles account.Enter
		On Error Resume Next
		
        ' A blank amount becomes "0.00", so the select-all below gives the user a value to type
        ' over.
        If IsNothing.IsNt((account.Text)) Then
            account.Text = "0.00"
        End If
		With account
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
	End Sub
	
	Private Sub Account_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles account.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		' Only Enter (13) and Tab (9) commit the amount; other keys pass through unchanged.
		If KeyAscii = 13 Or KeyAscii = 9 Then
			
			' Non-numeric text leaves focus here and accountE disabled.
			If IsNumeric(account.Text) Then
				Dim Importo As String = account.Text
				Call ControllaVirgola(Importo)
				
				' Two decimals are fixed here, so 12.5 shows as 12.50 under a culture that uses a
				' point.
				account.Text = FormatNumber(Importo, 2)
				accountE.Enabled = True
                accountE.Focus()
			End If
			
		End If
	End Sub
	
	Private Sub AccountE_DoubleClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles accountE.DoubleClick
		On Error Resume Next
		' A double-click recomputes the converted amount from account, DataCombo4 and Data_report,
		' replacing whatever accountE holds; errors are ignored.
		If Not (IsNothing.IsNt(account.Text)) And Not (IsNothing.IsNt(C_Valuta)) Then
            accountE.Text = FormatNumber(Cambio(DataCombo4.Text, account.Text, Data_report.Text), 2)
		End If
		
	End Sub
	
	Private Sub AccountE_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles accountE.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			
			If IsNumeric(accountE.Text) Then
				' When C_Valuta is 1001 and IsNothing.IsNt is true for the text, nothing is
				' formatted and focus stays. Otherwise the amount is formatted and Command1 is
				' enabled and focused.
				If IsNothing.IsNt(accountE.Text) And C_Valuta = 1001 Then
				Else
					Dim Importo As String = accountE.Text
					Call ControllaVirgola(Importo)
					
					accountE.Text = FormatNumber(Importo, 2)
					Command1.Enabled = True
                    Command1.Focus()
					
				End If
			ElseIf IsNothing.IsNt(accountE.Text) And C_Valuta = 1001 Then 
                ' Non-numeric text under the same condition keeps focus here with everything
                ' selected. Any other non-numeric text does nothing.
                accountE.Focus()
				With accountE
					.SelectionStart = 0
					.SelectionLength = Len(.Text)
				End With
			End If
			
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub AccountE_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles accountE.Enter
		
		On Error Resume Next
		' The box is prefilled only when empty, so a value the user already typed is not
		' overwritten on re-entry.
		If IsNothing.IsNt(accountE.Text) Then
			If Not (IsNothing.IsNt(account.Text)) And Not (IsNothing.IsNt(C_Valuta)) Then
                ' Under Option Strict Off, adding 0 converts the text to a number before the call,
                ' so "12.50" is passed as 12.5. The arguments run amount, date, DataCombo4, an
                ' order different from Cambio in the double-click handler.
                accountE.Text = FormatNumber(F_CambioInforEuro(account.Text + 0, Data_report.Text, DataCombo4.Text), 2)
			End If
		End If
		
		With accountE
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
		
	End Sub
	
	Private Sub Description_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Description.Enter
		
		On Error Resume Next
		
		' There is no Exit Sub here, so the badge and contact checks below still run after focus
		' moves to DCBItem.
		If IsNothing.IsNt(C_Conto) Then
            DCBItem.Focus()
			
		End If
		
		' The badge check comes before the contact check; an account needing a badge with N_Badge
		' unset sends focus to DataCombo2 first.
		If F_UsaBadge(C_Conto) = True Then
			If IsNothing.IsNt(N_Badge) Then
                DataCombo2.Focus()
				Exit Sub
			End If
		End If
		
		' IdContoLeggi receives the account and group through Variabile_passaggio and
		' Variabile_passaggio1, not through its own values.
		Variabile_passaggio = C_Conto
		Variabile_passaggio1 = C_IdGruppo_1
        If IdContoLeggi(Variabile_passaggio, Variabile_passaggio1) = True Then
			
			If IsNothing.IsNt(C_Contatto) Then
                DataCombo2.Focus()
				Exit Sub
			End If
		End If
		
		With Description
			.SelectionStart = 0
			.SelectionLength = Len(.Text)
		End With
		
		
	End Sub
	
	''' <summary>
	''' Storing C_Contatto before focusing Description lets the Description entry handler pass its
	''' contact check instead of sending focus back here.
	''' </summary>
	Private Sub DataCombo2_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DataCombo2.SelectionChangeCommitted
		If DataCombo2.SelectedValue Is Nothing Then
			Exit Sub
		End If
		C_Contatto = DataCombo2.SelectedValue
		DataCombo2.Text = DataCombo2.GetItemText(DataCombo2.SelectedItem)
        Description.Enabled = True
        Description.Focus()
	End Sub
	
End Class
