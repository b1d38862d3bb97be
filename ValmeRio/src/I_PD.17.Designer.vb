Partial Class I_PD
    Inherits System.Windows.Forms.Form
#Region "Codice generato da Progettazione Windows Form "
    Public WithEvents CmdClean5 As System.Windows.Forms.Button
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label27 As System.Windows.Forms.Label
    Public WithEvents saldo As System.Windows.Forms.TextBox
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label28 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Dare As System.Windows.Forms.TextBox
    Public WithEvents Label20 As System.Windows.Forms.Label
    Public WithEvents Check1 As System.Windows.Forms.CheckBox
    Friend WithEvents DataGrid2 As System.Windows.Forms.DataGridView
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents Quantita As System.Windows.Forms.TextBox
    Public WithEvents Label33 As System.Windows.Forms.Label
    Public WithEvents NrPr As System.Windows.Forms.TextBox
    Public WithEvents Label32 As System.Windows.Forms.Label
    Public WithEvents NrRes As System.Windows.Forms.TextBox
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents ComBudget14 As System.Windows.Forms.Button
    Public WithEvents Button8 As System.Windows.Forms.Button
    Public WithEvents Description As System.Windows.Forms.TextBox
    Public WithEvents Option10 As System.Windows.Forms.RadioButton
    Public WithEvents Option11 As System.Windows.Forms.RadioButton
    Public WithEvents Option12 As System.Windows.Forms.RadioButton
    Public WithEvents Check3 As System.Windows.Forms.CheckBox
    Public WithEvents ImportoPrelievi As System.Windows.Forms.TextBox
    Public WithEvents ImportoDepositi As System.Windows.Forms.TextBox
    Public WithEvents DataFattura As System.Windows.Forms.TextBox
    Public WithEvents NumeroFattura As System.Windows.Forms.TextBox
    Public WithEvents Command3 As System.Windows.Forms.Button
    Public WithEvents Ref_Nr As System.Windows.Forms.TextBox
    Public WithEvents S_budget As System.Windows.Forms.TextBox
    Public WithEvents Eurodepositi As System.Windows.Forms.TextBox
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents Europrelievi As System.Windows.Forms.TextBox
    Public WithEvents DcValute As System.Windows.Forms.ComboBox
    Public WithEvents DcContatti As System.Windows.Forms.ComboBox
    Public WithEvents Saldo1 As System.Windows.Forms.TextBox
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents DCBItem As System.Windows.Forms.ComboBox
    Public WithEvents Label31 As System.Windows.Forms.Label
    Public WithEvents Label30 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label25 As System.Windows.Forms.Label
    Public WithEvents Label24 As System.Windows.Forms.Label
    Public WithEvents Label23 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label19 As System.Windows.Forms.Label
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
#End Region
End Class
