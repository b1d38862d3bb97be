Partial Class PagamentiEmissione3
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	Friend WithEvents CheckEstero As System.Windows.Forms.CheckBox
	Public WithEvents ImportoEmissione As System.Windows.Forms.TextBox
	Public WithEvents DCBanca As System.Windows.Forms.ComboBox
	Public WithEvents lblLabels1 As System.Windows.Forms.Label
	Public WithEvents lblLabels2 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents CCorr As System.Windows.Forms.TextBox
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents NomeB As System.Windows.Forms.TextBox
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents IbanSwift As System.Windows.Forms.TextBox
	Public WithEvents TextBox2 As System.Windows.Forms.TextBox
	Public WithEvents lblLabels0 As System.Windows.Forms.Label
	Public WithEvents Banca As System.Windows.Forms.TextBox
	Public WithEvents Intestatario As System.Windows.Forms.TextBox
	Public WithEvents IBAN As System.Windows.Forms.TextBox
	Public WithEvents SWIFT As System.Windows.Forms.TextBox
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents Badge As System.Windows.Forms.TextBox
	Public WithEvents p_iva As System.Windows.Forms.TextBox
	Public WithEvents Codice_fiscale As System.Windows.Forms.TextBox
	Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox
	Public WithEvents statooprovincia As System.Windows.Forms.TextBox
	Public WithEvents DataCombo1 As System.Windows.Forms.ComboBox
	Public WithEvents Cap As System.Windows.Forms.TextBox
	Public WithEvents Indirizzo As System.Windows.Forms.TextBox
	Public WithEvents NomeSocietà As System.Windows.Forms.TextBox
	Public WithEvents DataTipoAnagr As System.Windows.Forms.ComboBox
	Public WithEvents Label35 As System.Windows.Forms.Label
	Public WithEvents Label34 As System.Windows.Forms.Label
	Public WithEvents Label33 As System.Windows.Forms.Label
	Public WithEvents Label32 As System.Windows.Forms.Label
	Public WithEvents Label31 As System.Windows.Forms.Label
	Public WithEvents Label26 As System.Windows.Forms.Label
	Public WithEvents Label24 As System.Windows.Forms.Label
	Public WithEvents Label23 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label11 As System.Windows.Forms.Label
	Public WithEvents Label13 As System.Windows.Forms.Label
	Public WithEvents Label14 As System.Windows.Forms.Label
	Public WithEvents CCorrente As System.Windows.Forms.TextBox
	Public WithEvents Label30 As System.Windows.Forms.Label
	Public WithEvents DcProgetto As System.Windows.Forms.ComboBox
	Public WithEvents Label29 As System.Windows.Forms.Label
	Public WithEvents Label22 As System.Windows.Forms.Label
	Public WithEvents ComboSede As System.Windows.Forms.ComboBox
	Public WithEvents Label56 As System.Windows.Forms.Label
#End Region 
End Class
