' Shows the application's version in a label when the form loads, then repaints the form.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class FormRefreshLinks
	Inherits System.Windows.Forms.Form

	Dim retval As Integer
	Dim compname As String
	''' <summary>
	''' ANSI Win32 call that needs a preallocated string buffer and its size, passed by reference.
	''' </summary>
	Private Declare Function GetComputerName Lib "kernel32.dll" Alias "GetComputerNameA" (ByVal lpBuffer As String, ByRef nSize As Integer) As Integer


	Private Sub FormRefreshLinks_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		lblVersion.Text = "Ver. " & My.Application.Info.Version.Major & "." & My.Application.Info.Version.Minor & "." & My.Application.Info.Version.Revision
		Me.Refresh()

	End Sub
End Class
