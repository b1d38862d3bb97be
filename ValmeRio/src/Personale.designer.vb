Partial Class Personale
    Inherits System.Windows.Forms.Form

    Friend WithEvents Frame3 As System.Windows.Forms.GroupBox
End Class
