''' <summary>
''' Form that starts a database backup for an authorised user and reports the result in a message
''' box. Its caption label is set from the client language. When the form closes it calls Back_Form.
''' </summary>
Friend Class Backup_datiSql
	Inherits System.Windows.Forms.Form

	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		' The backup runs only while AB_Synchro is true. Otherwise the S_NonAutorizzato message is
		' shown and the handler stops.
		If Not AB_Synchro Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		' BackupDb's Boolean result chooses between the success and the error message.
		If BackupDb() Then
			MsgBox("Done!!")
		Else
			MsgBox("Error Backup!!!")
		End If
	End Sub

	Private Sub Command4_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command4.Click
		Me.Close()
	End Sub

	Private Sub Backup_datiSql_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
	End Sub

	Private Sub Backup_datiSql_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		' Errors raised by Back_Form are ignored, so closing the form never fails.
		On Error Resume Next

		Back_Form()
	End Sub
	Private Sub TraduciFormBackup_datiSql()
		On Error Resume Next
		'Select Case
		Select Case Id_LinguaClient
			Case "EN"
				Label21.Text = "Database saving"
			Case "ES"
				Label21.Text = "Guardar DataBase"
			Case "PO"
				Label21.Text = "Salvamento de Database"

			Case "FR"
				Label21.Text = "Sauvegarde de la DataBase"
			Case Else
				'Italiano
				Label21.Text = "Salvataggio DataBase"
		End Select
	End Sub
End Class
