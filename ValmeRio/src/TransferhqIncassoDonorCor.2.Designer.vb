Partial Class TransferhqIncassoDonorCor
    Inherits System.Windows.Forms.Form

    Public WithEvents Grossbirr As System.Windows.Forms.TextBox
    Public WithEvents Label6 As System.Windows.Forms.Label
End Class
