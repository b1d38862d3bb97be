Partial Friend Class I_IvaIntra
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    Public WithEvents Combo4 As System.Windows.Forms.ComboBox
    Public WithEvents DCSezionale As System.Windows.Forms.ComboBox
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents Label20 As System.Windows.Forms.Label
    Public WithEvents DCIvaTrattamento As System.Windows.Forms.ComboBox
    Public WithEvents Label33 As System.Windows.Forms.Label
    Public WithEvents TraIva As System.Windows.Forms.TextBox
    Public WithEvents Detrazione As System.Windows.Forms.TextBox
    Public WithEvents Aliquota As System.Windows.Forms.TextBox
    Public WithEvents Label32 As System.Windows.Forms.Label
    Public WithEvents Label34 As System.Windows.Forms.Label
    Public WithEvents TassoCambio As System.Windows.Forms.TextBox
    Public WithEvents Label35 As System.Windows.Forms.Label
    Public WithEvents TotaleContropartite As System.Windows.Forms.TextBox
    Public WithEvents IvaNonDed As System.Windows.Forms.TextBox
    Public WithEvents TotaleFattura As System.Windows.Forms.TextBox
    Public WithEvents Label38 As System.Windows.Forms.Label
    Public WithEvents Label39 As System.Windows.Forms.Label
    Public WithEvents Label40 As System.Windows.Forms.Label
    Public WithEvents Nrmov As System.Windows.Forms.TextBox
    Public WithEvents Data_report As System.Windows.Forms.TextBox
    Public WithEvents Data As System.Windows.Forms.TextBox
    Public WithEvents DcProgetto As System.Windows.Forms.ComboBox
    Public WithEvents ComboSede As System.Windows.Forms.ComboBox
    Public WithEvents ComboSedeAmm As System.Windows.Forms.ComboBox
    Public WithEvents Label29 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents Option10 As System.Windows.Forms.RadioButton
    Public WithEvents Option11 As System.Windows.Forms.RadioButton
    Public WithEvents Option12 As System.Windows.Forms.RadioButton
    Public WithEvents ImportoPrelievi As System.Windows.Forms.TextBox
    Public WithEvents ImportoDepositi As System.Windows.Forms.TextBox
    Public WithEvents DataFattura As System.Windows.Forms.TextBox
    Public WithEvents NumeroFattura As System.Windows.Forms.TextBox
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
#End Region 
End Class
