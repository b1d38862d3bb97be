Partial Friend Class GestioneBustePagaLoco_14
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    Public WithEvents S_budget As System.Windows.Forms.TextBox
    Public WithEvents Oneri0 As System.Windows.Forms.TextBox
    Public WithEvents Oneri1 As System.Windows.Forms.TextBox
    Public WithEvents Oneri2 As System.Windows.Forms.TextBox
    Public WithEvents Oneri3 As System.Windows.Forms.TextBox
    Public WithEvents Oneri4 As System.Windows.Forms.TextBox
    Public WithEvents OneriOng0 As System.Windows.Forms.TextBox
    Public WithEvents OneriOng1 As System.Windows.Forms.TextBox
    Public WithEvents OneriOng2 As System.Windows.Forms.TextBox
    Public WithEvents OneriOng3 As System.Windows.Forms.TextBox
    Public WithEvents OneriOng4 As System.Windows.Forms.TextBox
    Public WithEvents EmolumentoLordo As System.Windows.Forms.TextBox
    Public WithEvents Option12 As System.Windows.Forms.RadioButton
    Public WithEvents DataReport As System.Windows.Forms.TextBox
    Public WithEvents Command7 As System.Windows.Forms.Button
    Public WithEvents Loan As System.Windows.Forms.TextBox
    Public WithEvents EmolumentoNetto As System.Windows.Forms.TextBox
    Public WithEvents Acconti As System.Windows.Forms.TextBox
    Public WithEvents Advance As System.Windows.Forms.TextBox
    Public WithEvents N_Advance As System.Windows.Forms.TextBox
    Public WithEvents Command3 As System.Windows.Forms.Button
    Public WithEvents N_Pagamento As System.Windows.Forms.TextBox
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents NumeroTransazione As System.Windows.Forms.TextBox
    Public WithEvents DcBanca As System.Windows.Forms.ComboBox
    Public WithEvents Label19 As System.Windows.Forms.Label
    Public WithEvents Label34 As System.Windows.Forms.Label
    Public WithEvents Label26 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label35 As System.Windows.Forms.Label
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents Databusta As System.Windows.Forms.TextBox
    Public WithEvents Combo1 As System.Windows.Forms.ComboBox
    Public WithEvents DcContatti As System.Windows.Forms.ComboBox
    Public WithEvents DCBItem As System.Windows.Forms.ComboBox
    Public WithEvents DcValuta As System.Windows.Forms.ComboBox
    Public WithEvents CampoDes As System.Windows.Forms.ComboBox
    Public WithEvents DCSede As System.Windows.Forms.ComboBox
    Public WithEvents DCSedeAmm As System.Windows.Forms.ComboBox
    Public WithEvents DCProgetto As System.Windows.Forms.ComboBox
#End Region
End Class
