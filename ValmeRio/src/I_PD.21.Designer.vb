Partial Class I_PD
    Inherits System.Windows.Forms.Form
#Region "Codice generato da Progettazione Windows Form "
    Public WithEvents BPLLabel27 As System.Windows.Forms.Label
	Public WithEvents BPLCommand39 As System.Windows.Forms.Button
	Public WithEvents BPLOption11 As System.Windows.Forms.RadioButton
	Public WithEvents BPLOption10 As System.Windows.Forms.RadioButton
	Public WithEvents BPLEurodepositi As System.Windows.Forms.TextBox
	Public WithEvents BPLRef_Nr As System.Windows.Forms.TextBox
	Public WithEvents BPLIrpefLorda As System.Windows.Forms.TextBox
	Public WithEvents BPLSaldo1 As System.Windows.Forms.TextBox
	Public WithEvents BPLS_budget As System.Windows.Forms.TextBox
	Public WithEvents BPLCommand2 As System.Windows.Forms.Button
	Public WithEvents BPLOneri0 As System.Windows.Forms.TextBox
	Public WithEvents BPLEmolumentoLordo As System.Windows.Forms.TextBox
	Public WithEvents BPLOption12 As System.Windows.Forms.RadioButton
	Public WithEvents BPLOneri1 As System.Windows.Forms.TextBox
	Public WithEvents BPLDataReport As System.Windows.Forms.TextBox
	Public WithEvents BPLOneri2 As System.Windows.Forms.TextBox
	Public WithEvents BPLFrame2 As System.Windows.Forms.GroupBox
	Public WithEvents BPLLoan As System.Windows.Forms.TextBox
	Public WithEvents BPLEmolumentoNetto As System.Windows.Forms.TextBox
	Public WithEvents BPLAcconti As System.Windows.Forms.TextBox
	Public WithEvents BPLAdvance As System.Windows.Forms.TextBox
	Public WithEvents BPLN_Advance As System.Windows.Forms.TextBox
	Public WithEvents BPLCommand3 As System.Windows.Forms.Button
	Public WithEvents BPLN_Pagamento As System.Windows.Forms.TextBox
	Public WithEvents BPLNumeroTransazione As System.Windows.Forms.TextBox
	Public WithEvents BPLDcBanca As System.Windows.Forms.ComboBox
	Public WithEvents BPLLabel19 As System.Windows.Forms.Label
	Public WithEvents BPLLabel34 As System.Windows.Forms.Label
	Public WithEvents BPLLabel26 As System.Windows.Forms.Label
	Public WithEvents BPLLabel5 As System.Windows.Forms.Label
	Public WithEvents BPLLabel17 As System.Windows.Forms.Label
	Public WithEvents BPLLabel18 As System.Windows.Forms.Label
	Public WithEvents BPLLabel6 As System.Windows.Forms.Label
	Public WithEvents BPLLabel35 As System.Windows.Forms.Label
	Public WithEvents BPLDatabusta As System.Windows.Forms.TextBox
	Public WithEvents BPLOneri3 As System.Windows.Forms.TextBox
	Public WithEvents BPLCombo1 As System.Windows.Forms.ComboBox
	Public WithEvents BPLDcContatti As System.Windows.Forms.ComboBox
	Public WithEvents BPLOneri4 As System.Windows.Forms.TextBox
	Public WithEvents BPLDCBItem As System.Windows.Forms.ComboBox
	Public WithEvents BPLDcValuta As System.Windows.Forms.ComboBox
	Public WithEvents BPLOneriOng0 As System.Windows.Forms.TextBox
	Public WithEvents BPLCampoDes As System.Windows.Forms.ComboBox
#End Region 
End Class
