Partial Class ChiusuraPatrimonialiC
    Inherits System.Windows.Forms.Form

    Public WithEvents DCSede As ComboBox
    Public WithEvents Label8 As Label
    Public WithEvents Label6 As Label
    Public WithEvents Label18 As Label
    Public WithEvents Label5 As Label
    Public WithEvents Label4 As Label
    Public WithEvents Label3 As Label
    Public WithEvents Label2 As Label
    Public WithEvents Label1 As Label
    Public WithEvents Label7 As Label
    Public WithEvents Label9 As Label
    Public WithEvents Label10 As Label
    Public WithEvents Label21 As Label
End Class
