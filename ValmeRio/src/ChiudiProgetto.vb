''' <summary>
''' Lets the user pick a project from a combo box and set its final date, then saves that date and
''' marks the project's entries final. C_Progetto holds the selected id and is shared by the combo
''' handlers, the save button and the load routine. Choosing a project, or pressing Enter or Tab in
''' the combo, fills the date box from F_DateProroga. Enter or Tab in the date box passes the text
''' through Formatta_data and moves focus to the save button. On load the labels are translated
''' first, then the combo is filled.
''' </summary>
Friend Class ChiudiProgetto
	Inherits System.Windows.Forms.Form
	''' <summary>
	''' Selected project id, set to 0 by the Enter handler and loader when IsNt is true, and cleared
	''' to 0 after a successful save.
	''' </summary>
	Dim C_Progetto As Double
	
	
	Private Sub DcProgettoL_SelectionChangeCommitted(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DcProgettoL.SelectionChangeCommitted
		If DcProgettoL.SelectedValue Is Nothing Then Exit Sub
		C_Progetto = CDbl(DcProgettoL.SelectedValue)
		' Shows the display text of the chosen item, not its id value.
		DcProgettoL.Text = DcProgettoL.GetItemText(DcProgettoL.SelectedItem)
		If Not IsNt(C_Progetto) Then
			Iddateend.Text = FormatDateTime(F_DateProroga(C_Progetto), DateFormat.ShortDate)
			Iddateend.Focus()
		End If
	End Sub
	
	Private Sub DcProgettoL_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles DcProgettoL.KeyPress
		If Asc(eventArgs.KeyChar) = 13 Or Asc(eventArgs.KeyChar) = 9 Then
			If Not IsNt(C_Progetto) Then
				Iddateend.Text = FormatDateTime(F_DateProroga(C_Progetto), DateFormat.ShortDate)
				Iddateend.Focus()
			End If
		End If
	End Sub
	
	Private Sub DcProgettoL_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles DcProgettoL.Enter
		If IsNt(C_Progetto) Then C_Progetto = 0
		' Reloads the title from the stored id, so the visible text matches C_Progetto even if the
		' user typed over it.
		DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
		If Not IsNt(C_Progetto) Then
			Iddateend.Text = FormatDateTime(F_DateProroga(C_Progetto), DateFormat.ShortDate)
		End If
		With DcProgettoL
			' Selecting all the text lets the next keystroke replace it.
			DcProgettoL.Select(0, Len(DcProgettoL.Text))
		End With
	End Sub
	
	Private Sub CaricaDcProgettiL()
		If IsNt(C_Progetto) Then C_Progetto = 0
		sql = "Select id,titolobreve from progetti "
		sql = sql & vbCrLf & " ORDER BY titolobreve"
		
		' Binds titolobreve as the shown text and id as the value later read through
		' SelectedValue.
		CaricaCB(DcProgettoL, sql, "titolobreve", "id")
		DcProgettoL.Text = CaricaValore("progetti", "titolobreve", "id", C_Progetto)
	End Sub
	
	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		
		If IsNt(C_Progetto) Then Exit Sub
		If IsNt(Iddateend.Text) Then Exit Sub

		' From here on an error is shown and the form is kept as it is. The project date is written
		' first, then the entries are marked final.
		On Error GoTo ErroreSalva
		TblOutput = "update progetti"
		TblOutput = TblOutput & " set iddate ="
		' The date is rebuilt as year-month-day without zero padding, for example month 3 and day
		' 5 give '...-3-5', and SQL Server style 102 reads it in that order.
		TblOutput = TblOutput & " CONVERT(DATETIME, '" & Year(Iddateend.Text) & "-" & Month(Iddateend.Text) & "-" & Day(Iddateend.Text) & "', 102)"
		TblOutput = TblOutput & " where id =" & C_Progetto
		EseguiSqlComm(TblOutput)
		Dim DataFinale As Date
		' Adding one day through DateSerial rolls over month ends, so day 31 of a 31-day month
		' becomes the 1st of the next month; the strict < below then includes every time on the
		' chosen day.
		DataFinale = DateSerial(Year(Iddateend.Text), Month(Iddateend.Text), Day(Iddateend.Text) + 1)
		TblOutput = "update partitadoppia"
		TblOutput = TblOutput & " set definito =1 "
		TblOutput = TblOutput & " where idprogettorendiconto =" & C_Progetto
		TblOutput = TblOutput & " and "
		TblOutput = TblOutput & " DataReport <"
		TblOutput = TblOutput & " CONVERT(DATETIME, '" & Year(DataFinale) & "-" & Month(DataFinale) & "-" & Day(DataFinale) & "', 102)"
		EseguiSqlComm(TblOutput)
		' Reached only after both updates succeed; if either fails, control jumps to ErroreSalva
		' and the selection and date stay on screen.
		C_Progetto = 0
		DcProgettoL.Text = ""
		Iddateend.Text = ""
		Exit Sub
ErroreSalva:
		MsgBox(Err.Description, MsgBoxStyle.Critical)
	End Sub
	
	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		Me.Close()
	End Sub
	
	Private Sub MascheraAttivata(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Activated
		
	End Sub
	
	Private Sub ChiudiProgetto_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		
		TraduciFormChiudiProgetto()
		' A failure while filling the combo is ignored, so the form still opens.
		On Error Resume Next
		CaricaDcProgettiL()
	End Sub
	
	Private Sub ChiudiProgetto_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
		Back_Form()
	End Sub
	
	Private Sub IdDateEnd_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Iddateend.Enter
		With Iddateend
			.Select(0, Len(.Text))
		End With
	End Sub
	
	Private Sub Iddateend_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Iddateend.KeyPress
		Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
		If KeyAscii = 13 Or KeyAscii = 9 Then
			Dim stringa As String
			Dim result As Boolean
			stringa = Iddateend.Text
			Call Formatta_data(stringa, result)
			' Invalid non-empty text stays selected for retyping; on success the formatted string
			' replaces it.
			If Not result And Not IsNt(stringa) Then
				With Iddateend
					.Select(0, Len(.Text))
				End With
				Iddateend.Focus()
			ElseIf result = True Then
				Iddateend.Text = stringa
				Command1.Focus()
			End If
		End If
		eventArgs.KeyChar = Chr(KeyAscii)
		If KeyAscii = 0 Then
			eventArgs.Handled = True
		End If
	End Sub
	
	Private Sub TraduciFormChiudiProgetto()
		On Error Resume Next
		' Any language code not listed falls through to the Italian labels.
		Select Case Id_LinguaClient 'Eng
			Case "EN"
				Label1.Text = "Project"
				Label21.Text = "Update Final Date Project"
				Label22.Text = "Final Date"
			Case "ES" 'ESP
				Label1.Text = "Proyecto"
				Label21.Text = "Actualiza fecha definitiva Proyecto"
				Label22.Text = "Fecha Final"
			Case "PO"
				Label1.Text = "Projeto"
				Label21.Text = "Atualização Data Projeto Final"
				Label22.Text = "Definitive Data"
			Case "FR"
				Label1.Text = "Projet"
				Label21.Text = "Date de Actualiser du projet final"
				Label22.Text = "Date de définitif"
			Case Else
				Label1.Text = "Progetto"
				Label21.Text = "Aggiorna Data Definitiva Progetto"
				Label22.Text = "Data Definitiva"
		End Select
	End Sub
End Class
