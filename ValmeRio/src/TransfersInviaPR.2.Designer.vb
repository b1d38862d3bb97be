Partial Class TransfersInviaPR
    Inherits System.Windows.Forms.Form

    Public WithEvents DcDonor As System.Windows.Forms.ComboBox
    Public WithEvents Label5 As System.Windows.Forms.Label
End Class
