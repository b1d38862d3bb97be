Friend Class PreparabilancioMSC
    Inherits System.Windows.Forms.Form

    ' The form that opens this one hides itself; closing this one shows it again, as every form
    ' of the program does.
    Private Sub PreparabilancioMSC_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Back_Form()
    End Sub
End Class
