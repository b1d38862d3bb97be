Friend Class Avvio_Previsionali
    Inherits System.Windows.Forms.Form

    ' Avvio_1 hides itself when it opens this menu; closing it shows the form that opened it, as
    ' every sub-menu does.
    Private Sub Avvio_Previsionali_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Back_Form()
    End Sub
End Class
