Partial Class I_Iva
    Inherits System.Windows.Forms.Form

    Public WithEvents Command3 As System.Windows.Forms.Button
    Public WithEvents Ref_Nr As System.Windows.Forms.TextBox
    Public WithEvents Eurodepositi As System.Windows.Forms.TextBox
    Public WithEvents Europrelievi As System.Windows.Forms.TextBox
    Public WithEvents DataCombo3 As System.Windows.Forms.ComboBox
    Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox
    Public WithEvents DCBItem As System.Windows.Forms.ComboBox
    Public WithEvents Label31 As System.Windows.Forms.Label
    Public WithEvents Label30 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label24 As System.Windows.Forms.Label
    Public WithEvents Label23 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label19 As System.Windows.Forms.Label
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents Elenco As System.Data.DataTable
    Public WithEvents Label21 As System.Windows.Forms.Label
    Public WithEvents IvaDeducibile As System.Windows.Forms.TextBox
    Public WithEvents Label36 As System.Windows.Forms.Label
    Public WithEvents TotaleCPartite As System.Windows.Forms.TextBox
    Public WithEvents Label25 As System.Windows.Forms.Label
    Public WithEvents Check3 As System.Windows.Forms.CheckBox
    Public WithEvents DescrizioneRiga As System.Windows.Forms.TextBox
    Public WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Public WithEvents Label37 As System.Windows.Forms.Label
End Class
