Partial Class S_Partita_doppia_aa
    Inherits System.Windows.Forms.Form

    Public WithEvents Frame2 As GroupBox
    Public WithEvents DataFattura As TextBox
    Public WithEvents NumeroFattura As TextBox
    Public WithEvents Check3 As CheckBox
    Public WithEvents accountE As TextBox
    Public WithEvents Conto_Addebitato As TextBox
    Public WithEvents Ref_Nr As TextBox
    Public WithEvents account As TextBox
    Public WithEvents DataCombo4 As ComboBox
    Public WithEvents Label19 As Label
    Public WithEvents Label18 As Label
    Public WithEvents Label14 As Label
    Public WithEvents Label15 As Label
    Public WithEvents Label2 As Label
    Public WithEvents Label5 As Label
    Public WithEvents Label12 As Label
    Public WithEvents Label3 As Label
    Public WithEvents Label4 As Label
    Public WithEvents Frame4 As GroupBox
    Public WithEvents Command1 As Button
    Public WithEvents Command4 As Button
    Public WithEvents ComboSedeAmm As ComboBox
    Public WithEvents ComboSede As ComboBox
    Public WithEvents DcProgetto As ComboBox
    Public WithEvents Label24 As Label
    Public WithEvents Label22 As Label
    Public WithEvents Label10 As Label
    Public WithEvents Label21 As Label
End Class
