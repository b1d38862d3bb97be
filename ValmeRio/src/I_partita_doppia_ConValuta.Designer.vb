Partial Class I_partita_doppia_ConValuta
    Inherits System.Windows.Forms.Form

    Public WithEvents Data As TextBox
    Public WithEvents Option12 As RadioButton
    Public WithEvents Check3 As CheckBox
    Public WithEvents ImportoPrelievi As TextBox
    Public WithEvents ImportoDepositi As TextBox
    Public WithEvents DataFattura As TextBox
    Public WithEvents NumeroFattura As TextBox
    Public WithEvents Command3 As Button
    Public WithEvents Ref_Nr As TextBox
    Public WithEvents Eurodepositi As TextBox
    Public WithEvents Europrelievi As TextBox
    Public WithEvents DataCombo3 As ComboBox
    Public WithEvents DataCombo2 As ComboBox
    Public WithEvents DCBItem As ComboBox
    Public WithEvents Label31 As Label
    Public WithEvents Label30 As Label
    Public WithEvents Label10 As Label
    Public WithEvents Label25 As Label
    Public WithEvents Label24 As Label
    Public WithEvents Label23 As Label
    Public WithEvents Label5 As Label
    Public WithEvents Label19 As Label
    Public WithEvents Label18 As Label
    Public WithEvents Label11 As Label
    Public WithEvents Label12 As Label
    Public WithEvents Label13 As Label
    Public WithEvents Label14 As Label
    Public WithEvents Label7 As Label
    Public WithEvents Frame2 As GroupBox
    Public WithEvents Label21 As Label
    Public WithEvents Command23 As Button
    Public WithEvents Button1 As Button
    Public WithEvents Button2 As Button
End Class
