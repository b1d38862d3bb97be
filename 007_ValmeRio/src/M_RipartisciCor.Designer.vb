Partial Class M_RipartisciCor
    Inherits System.Windows.Forms.Form

    Public WithEvents Data As System.Windows.Forms.TextBox

    Public WithEvents Label21 As System.Windows.Forms.Label
End Class
