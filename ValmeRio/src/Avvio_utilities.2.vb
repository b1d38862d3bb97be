' Utility form whose buttons start maintenance tasks: opening the Excel import form, refreshing
' linked tables, replacing the temporary data database with a copy from a fixed folder and
' relinking it, and exporting the sync history to a workbook. The handlers rely on shared module
' state such as permission flags, the connection cnn, folder and database names, and MyXl.
Partial Friend Class Avvio_utilities
	Inherits Form

	Public WithEvents ProgressBar1 As ProgressBar
	Public WithEvents TabPage2 As TabPage
	Public WithEvents Command38 As Button
	Public WithEvents Command37 As Button
	Public WithEvents Button2 As Button
	Public WithEvents Command34 As Button
	Public WithEvents Command35 As Button
	Public WithEvents TabPage3 As TabPage
	Public WithEvents Button1 As Button
	Public WithEvents Command17 As Button
	Public WithEvents Command13 As Button
	Public WithEvents Command18 As Button
	Public WithEvents Command6 As Button
	Public WithEvents Command12 As Button
	Public WithEvents TabPage0 As TabPage
	Public WithEvents Command1 As Button
	Public WithEvents Command9 As Button
	Public WithEvents Command2 As Button
	Public WithEvents Command3 As Button
	Public WithEvents SSTabPage As TabControl
	Public WithEvents Button3 As Button
	Public WithEvents Button4 As Button
	Public WithEvents CommonDialog1Open As OpenFileDialog
	Public WithEvents DataGridD As DataGridView

	Private Sub Command1_Click(eventSender As Object, eventArgs As EventArgs) Handles Command1.Click
		' Both AB_Inserisci and AB_Synchro must be true; if either is false, the not-authorized
		' message is shown and nothing loads.
		If AB_Inserisci = False Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If
		If AB_Synchro = False Then
			MsgBox(S_NonAutorizzato)
			Exit Sub
		End If

		' From here errors are ignored, so the form hides even if loading the import form fails.
		On Error Resume Next
		TreatForms.LoadForm("ImportaDaFileXlsDaltalor", True)
		Hide()
	End Sub

	Private Sub Command12_Click(eventSender As Object, eventArgs As EventArgs) Handles Command12.Click
		Cursor = Cursors.AppStarting
		CollegaTabelleLinked.RefreshLinks()
		Cursor = Cursors.Default
	End Sub

	Private Sub Command13_Click(eventSender As Object, eventArgs As EventArgs) Handles Command13.Click

		Dim MyAcc As Object
		MyAcc = CreateObject("Access.Application")
		On Error Resume Next

		cnn.Close()
		Cursor = Cursors.AppStarting
		Kill(NomeFolderTemp & "\" & NomeDataBaseDati)
		' This discards any error from Close or Kill, such as a missing temp file, so the test
		' below sees only the copy's result.
		Err.Clear()
		FileCopy("C:\coge\cogedati\" & NomeDataBaseDati, NomeFolderTemp & "\" & NomeDataBaseDati)
		If Err.Number <> 0 Then
			MsgBox(Err.Description)
		Else
			' Links are refreshed only when the copy succeeded.
			CollegaTabelleLinked.RefreshLinks()
		End If
		Cursor = Cursors.Default
		MyAcc.Quit()
		MyAcc = Nothing
	End Sub


	Private Sub Command17_Click(eventSender As Object, eventArgs As EventArgs) Handles Command17.Click

		EsportaStoriaSynchro()
		MyXl.Application.Visible = True
		' Slashes are stripped from the short date, so a dd/mm/yyyy date leaves eight digits after
		' the prefix.
		NomeFile = "StoriaSYnchro" & Replace(CStr(Today), "/", "")
		SalvaXls(NomeFile)

	End Sub

End Class
