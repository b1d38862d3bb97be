Partial Friend Class I_Iva_ModificaModifica
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    Public WithEvents TotaleCPartite As System.Windows.Forms.TextBox
    Public WithEvents Detrazione As System.Windows.Forms.TextBox
    Public WithEvents Option12 As System.Windows.Forms.RadioButton
    Public WithEvents Aliquota As System.Windows.Forms.TextBox
    Public WithEvents Label25 As System.Windows.Forms.Label
    Public WithEvents IvaDeducibile As System.Windows.Forms.TextBox
    Public WithEvents Label36 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Option10 As System.Windows.Forms.RadioButton
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents TraIva As System.Windows.Forms.TextBox
    Public WithEvents Option11 As System.Windows.Forms.RadioButton
    Public WithEvents DCBItem As System.Windows.Forms.ComboBox
    Public WithEvents DCSezionale As System.Windows.Forms.ComboBox
    Public WithEvents Elenco As System.Data.DataTable
    Public WithEvents Label21 As System.Windows.Forms.Label
    Public WithEvents Combo4 As System.Windows.Forms.ComboBox
    Public WithEvents Label32 As System.Windows.Forms.Label
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents Label31 As System.Windows.Forms.Label
    Public WithEvents Label34 As System.Windows.Forms.Label
    Public WithEvents Label30 As System.Windows.Forms.Label
    Public WithEvents DCIvaTrattamento As System.Windows.Forms.ComboBox
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label33 As System.Windows.Forms.Label
    Public WithEvents ImportoPrelievi As System.Windows.Forms.TextBox
    Public WithEvents ImportoDepositi As System.Windows.Forms.TextBox
    Public WithEvents Ref_Nr As System.Windows.Forms.TextBox
    Public WithEvents Eurodepositi As System.Windows.Forms.TextBox
    Public WithEvents Europrelievi As System.Windows.Forms.TextBox
    Public WithEvents DataCombo3 As System.Windows.Forms.ComboBox
    Public WithEvents Label24 As System.Windows.Forms.Label
    Public WithEvents Label23 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label37 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents ComboBox1 As System.Windows.Forms.ComboBox
    Public WithEvents Data_report As System.Windows.Forms.TextBox
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents NumeroFattura As System.Windows.Forms.TextBox
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents DataFattura As System.Windows.Forms.TextBox
    Public WithEvents TassoCambio As System.Windows.Forms.TextBox
    Public WithEvents Label35 As System.Windows.Forms.Label
    Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label19 As System.Windows.Forms.Label
    Public WithEvents DcProgetto As System.Windows.Forms.ComboBox
    Public WithEvents Check3 As System.Windows.Forms.CheckBox
#End Region
End Class
