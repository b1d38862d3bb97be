Partial Class ChiusuraProgettiUltima
    Inherits System.Windows.Forms.Form

    Public WithEvents Label21 As System.Windows.Forms.Label
    Public WithEvents Budget As System.Data.DataTable
    Public WithEvents Elenco_3 As System.Data.DataTable
    Public WithEvents Elenco_2 As System.Data.DataTable
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label25 As System.Windows.Forms.Label
    Public WithEvents Label24 As System.Windows.Forms.Label
    Public WithEvents Label26 As System.Windows.Forms.Label
    Public WithEvents DCInterim As System.Windows.Forms.ComboBox
    Public WithEvents DCProgettoL As System.Windows.Forms.ComboBox
    Public WithEvents DCBitemOng As System.Windows.Forms.ComboBox
    Public WithEvents DCBItemD As System.Windows.Forms.ComboBox
    Public WithEvents DCBItemPL As System.Windows.Forms.ComboBox
    Public WithEvents DataComboD As System.Windows.Forms.ComboBox
    Public WithEvents DataComboPl As System.Windows.Forms.ComboBox
    Public WithEvents DataGrid5 As System.Windows.Forms.DataGridView
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents TotaledaReg As System.Windows.Forms.TextBox
    Public WithEvents QuotaTerzi As System.Windows.Forms.TextBox
    Public WithEvents QuotaOng As System.Windows.Forms.TextBox
    Public WithEvents QuotaDonor As System.Windows.Forms.TextBox
    Public WithEvents DataChiusura As System.Windows.Forms.TextBox
    Public WithEvents DataRegistrazione As System.Windows.Forms.TextBox
    Public WithEvents Option11 As System.Windows.Forms.RadioButton
    Public WithEvents Option10 As System.Windows.Forms.RadioButton
    Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents QuotaPl As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents DCBItemT As System.Windows.Forms.ComboBox
    Public WithEvents DataComboT As System.Windows.Forms.ComboBox
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents CreditoTotale As System.Windows.Forms.TextBox
    Public WithEvents DcBitemAF As System.Windows.Forms.ComboBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents QuotaAltriF As System.Windows.Forms.TextBox

End Class
