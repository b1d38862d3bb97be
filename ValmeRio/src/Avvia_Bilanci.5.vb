' Handles the Command11 button click by resetting Id_Area to zero, then calling
' Command11_NoIdGroup.
Imports System.Data.OleDb
Imports System.Management

Partial Friend Class Avvia_Bilanci
	Inherits System.Windows.Forms.Form
	
	Private Sub Command11_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles Command11.Click
		
		Id_Area = 0
		Call Command11_NoIdGroup()
		
	End Sub
	
End Class
