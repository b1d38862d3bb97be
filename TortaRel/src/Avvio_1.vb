''' <summary>
''' The main menu that the login opens: a button for each form that TreatForms routes by name,
''' and the exit. A button hides the menu and opens its form, whose close (Back_Form) shows the
''' menu again.
''' </summary>
Friend Class Avvio_1

	Private Sub Avvio_1_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
		Call IdSedeGlobal()
		Id_LinguaClient = F_Lingua("")
	End Sub

	Private Sub Apri_Form(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button1.Click, Button2.Click, Button3.Click, Button4.Click, Button5.Click, Button6.Click, Button7.Click, Button8.Click, Button9.Click
		Dim n As String = sender.Tag
		Me.Hide()
		LoadForm(n, True)
	End Sub

	Private Sub Command8_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Command8.Click
		Me.Close()
	End Sub

	' Closing the menu closes the hidden splash too, which ends the program.
	Private Sub Avvio_1_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
		Avvio.Close()
	End Sub
End Class
