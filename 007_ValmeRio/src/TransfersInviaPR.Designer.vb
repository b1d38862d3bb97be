Partial Class TransfersInviaPR
    Inherits System.Windows.Forms.Form

    Public WithEvents NetTransferred As TextBox
    Public WithEvents Bankcharges As TextBox
    Public WithEvents grossbirr As TextBox
    Public WithEvents ExchangeRate As TextBox
    Public WithEvents received As TextBox
    Public WithEvents DataCombo3 As ComboBox
    Public WithEvents Label7 As Label
    Public WithEvents Label19 As Label
    Public WithEvents Label8 As Label
    Public WithEvents Label6 As Label
    Public WithEvents Label4 As Label
    Public WithEvents Label18 As Label
    Public WithEvents Frame4 As GroupBox
    Public WithEvents Label11 As Label
    Public WithEvents Label10 As Label
    Public WithEvents Label21 As Label
End Class
