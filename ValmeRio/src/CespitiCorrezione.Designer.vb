Partial Class CespitiCorrezione
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	Public WithEvents Command4 As System.Windows.Forms.Button
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents Command8 As System.Windows.Forms.Button
	Public WithEvents Command3 As System.Windows.Forms.Button
    Public WithEvents Option13 As System.Windows.Forms.RadioButton
    Public WithEvents Option14 As System.Windows.Forms.RadioButton
    Public WithEvents Option15 As System.Windows.Forms.RadioButton
    Public WithEvents DataAmm As System.Windows.Forms.TextBox
    Public WithEvents EuroAmm As System.Windows.Forms.TextBox
    Public WithEvents ImportoAmm As System.Windows.Forms.TextBox
    Public WithEvents Inizio As System.Windows.Forms.TextBox
    Public WithEvents Fine As System.Windows.Forms.TextBox
    Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
    Public WithEvents DcProgettoL1 As System.Windows.Forms.ComboBox
    Public WithEvents DcBItemFondo1 As System.Windows.Forms.ComboBox
    Public WithEvents DcBItemQuota1 As System.Windows.Forms.ComboBox
    Public WithEvents lblLabels0 As System.Windows.Forms.Label
	Public WithEvents lblLabels1 As System.Windows.Forms.Label
	Public WithEvents lblLabels2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents lblLabels3 As System.Windows.Forms.Label
	Public WithEvents lblLabels4 As System.Windows.Forms.Label
	Public WithEvents lblLabels5 As System.Windows.Forms.Label
	Public WithEvents lblLabels6 As System.Windows.Forms.Label
	Public WithEvents lblLabels7 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents NumeroFattura As System.Windows.Forms.TextBox
	Public WithEvents Option12 As System.Windows.Forms.RadioButton
	Public WithEvents Option11 As System.Windows.Forms.RadioButton
	Public WithEvents Option10 As System.Windows.Forms.RadioButton
    Public WithEvents DataTransazione As System.Windows.Forms.TextBox
	Public WithEvents Titolo As System.Windows.Forms.TextBox
	Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents QuotaAmm As System.Windows.Forms.TextBox
    Public WithEvents Prezzo As System.Windows.Forms.TextBox
    Public WithEvents N_pn As System.Windows.Forms.TextBox
	Public WithEvents Euro As System.Windows.Forms.TextBox
	Public WithEvents Importo As System.Windows.Forms.TextBox
    Public WithEvents QuotaAmmAcc As System.Windows.Forms.TextBox
    Public WithEvents Quantita As System.Windows.Forms.TextBox
    Public WithEvents Descrizione As System.Windows.Forms.TextBox
	Public WithEvents Marca As System.Windows.Forms.TextBox
    Public WithEvents DataInstallazione As System.Windows.Forms.TextBox
    Public WithEvents DataAcquisto As System.Windows.Forms.TextBox
#End Region 
End Class
