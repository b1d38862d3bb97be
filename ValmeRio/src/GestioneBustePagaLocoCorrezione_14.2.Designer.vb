Partial Class GestioneBustePagaLocoCorrezione_14
    Inherits System.Windows.Forms.Form

    Public WithEvents datareport As TextBox
    Public WithEvents Command7 As Button
    Public WithEvents Saldo1 As TextBox
    Public WithEvents S_budget As TextBox
    Public WithEvents EmolumentoLordo As TextBox
    Public WithEvents Command5 As Button
    Public WithEvents Balance As TextBox
    Public WithEvents Acconti As TextBox
    Public WithEvents DataPagamento As TextBox
    Public WithEvents DescrizionePagamento As TextBox
    Public WithEvents DataReportPag As TextBox
    Public WithEvents DataCombo3 As ComboBox
    Public WithEvents DcContoCp As ComboBox
    Public WithEvents Label26 As Label
    Public WithEvents Label17 As Label
    Public WithEvents Label7 As Label
    Public WithEvents Label8 As Label
    Public WithEvents Label14 As Label
    Public WithEvents Label5 As Label
    Public WithEvents Frame3 As GroupBox
    Public WithEvents Command3 As Button
    Public WithEvents TotaleAcconti As TextBox
    Public WithEvents EmolumentoNetto As TextBox
    Public WithEvents Command1 As Button
    Public WithEvents N_Pagamento As TextBox
    Public WithEvents DataGrid2 As DataGridView
    Public WithEvents Label16 As Label
    Public WithEvents Label15 As Label
    Public WithEvents Label25 As Label
    Public WithEvents Label18 As Label
    Public WithEvents Label10 As Label
    Public WithEvents Label34 As Label
    Public WithEvents Label6 As Label
    Public WithEvents Frame2 As GroupBox
    Public WithEvents databusta As TextBox
    Public WithEvents DataCombo1 As ComboBox
    Public WithEvents Label1 As Label
    Public WithEvents Label37 As Label
    Public WithEvents Label36 As Label
    Public WithEvents Label4 As Label
    Public WithEvents Label3 As Label
End Class
