Partial Class TransfersHQCompensazioni
	Inherits System.Windows.Forms.Form

	Public WithEvents Label22 As System.Windows.Forms.Label
	Public WithEvents Label10 As System.Windows.Forms.Label
	Public WithEvents Label21 As System.Windows.Forms.Label
End Class
