' Loads DataCombo2 with the contacts joined through BudgetsCoFinanziati to the account in
' C_ContoSpese_C, sorted by company name, then shows the company of C_Contatto when that is set.
Partial Friend Class TransferhqToHq
	Inherits System.Windows.Forms.Form
	Private C_ContoSpese_C As Double
	Private C_Contatto As Double
	
	Private Sub Carica_CoFinanziatore()
		
		
		If IsNt(C_ContoSpese_C) Then Exit Sub
		sql = "SELECT  contatti.IdContatto as idcontatto, NomeSocietà as NomeSocietà From contatti"
		sql = sql & vbCrLf & " inner join BudgetsCoFinanziati on BudgetsCoFinanziati.idcontatto = contatti.idcontatto"
		sql = sql & vbCrLf & " where "
		sql = sql & vbCrLf & " BudgetsCoFinanziati.idconto =" & C_ContoSpese_C
		' Grouping gives one entry per contact, even when a contact has several
		' BudgetsCoFinanziati rows for this account.
		sql = sql & vbCrLf & " group by  contatti.IdContatto, NomeSocietà "
		sql = sql & vbCrLf & " ORDER BY NomeSocietà"
		CaricaCB(DataCombo2, sql, "nomesocietà", "idcontatto")
		
		On Error Resume Next
		' From here a failing lookup raises no error.
		If IsNt(C_Contatto) = False Then
			DataCombo2.Text = CaricaValore("contatti", "nomesocietà", "idcontatto", C_Contatto)
			On Error Resume Next
		End If
		
	End Sub

End Class
