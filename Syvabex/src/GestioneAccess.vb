''' <summary>
''' Opens a Microsoft Access database through COM automation, makes Access visible, and opens a
''' named report maximized in a normal window. AccessReport always opens the report in print
''' preview. AccessReportFatture passes the caller's Modalità as the view and then makes the active
''' report visible. In both, any failure jumps to a handler that shows the error description instead
''' of raising it.
''' </summary>
Module GestioneAccess
    Public OAccess As System.Windows.Forms.Application

	Public Sub AccessReport(ByRef FileMDB As String, ByRef NomeReport As String, ByRef Modalità As Short)
		' Errors such as a missing file or an unknown report are shown in a message box.
		On Error GoTo SbagliatoAncheQui

        Dim OAccess As New Microsoft.Office.Interop.Access.Application

		On Error GoTo SbagliatoAncheQui
        OAccess = CreateObject("Access.Application")
		' False opens the database in shared rather than exclusive mode.
		OAccess.OpenCurrentDatabase(FileMDB, False)
		' Without this the Access window stays hidden and the user would not see the report.
		OAccess.Visible = True

		OAccess.DoCmd.OpenReport(NomeReport, Microsoft.Office.Interop.Access.AcView.acViewPreview, , , Microsoft.Office.Interop.Access.AcWindowMode.acWindowNormal)
		OAccess.DoCmd.Maximize()
		Dim vA As Microsoft.Office.Interop.Access.Report
		vA = OAccess.Screen.ActiveReport
		Exit Sub
SbagliatoAncheQui: 

		' Shows the description of whichever automation step failed, such as opening the file or
		' the report.
		MsgBox(Err().Description)
	End Sub
	Public Sub AccessReportFatture(ByRef FileMDB As String, ByRef NomeReport As String, ByRef Modalità As Short)
		On Error GoTo SbagliatoAncheQui

		On Error GoTo SbagliatoAncheQui

        Dim OAccess As New Microsoft.Office.Interop.Access.Application

        OAccess = CreateObject("Access.Application")

        OAccess.OpenCurrentDatabase(FileMDB, False)
        OAccess.Visible = True

        ' Modalità is passed as the AcView value, so the caller decides whether the report is
        ' previewed, printed or opened another way.
        OAccess.DoCmd.OpenReport(NomeReport, Modalità, , , Microsoft.Office.Interop.Access.AcWindowMode.acWindowNormal)
        OAccess.DoCmd.Maximize()
        Dim rpt As Microsoft.Office.Interop.Access.Report
        rpt = OAccess.Screen.ActiveReport
        rpt.Visible = True

        Exit Sub
SbagliatoAncheQui: 

		MsgBox(Err().Description)
	End Sub
End Module
