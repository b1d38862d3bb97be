Partial Class TransfersProjToOngCor
    Inherits System.Windows.Forms.Form

    Public WithEvents Label1 As Label
    Public WithEvents Label2 As Label
    Public WithEvents Label22 As Label
    Public WithEvents Label10 As Label
    Public WithEvents Label21 As Label
End Class
