Partial Friend Class BustePagaHQ
	Inherits System.Windows.Forms.Form

	Public WithEvents BPNS_budget As System.Windows.Forms.TextBox
	Public WithEvents BPNCommand1 As System.Windows.Forms.Button
	Public WithEvents BPNCommand5 As System.Windows.Forms.Button
	Public WithEvents BPNCommand4 As System.Windows.Forms.Button
	Public WithEvents BPNSaldo1 As System.Windows.Forms.TextBox
	Public WithEvents BPNLabel8 As System.Windows.Forms.Label
	Public WithEvents BPNLabel6 As System.Windows.Forms.Label
	Public WithEvents BPNLabel4 As System.Windows.Forms.Label
	Public WithEvents BPNLabel20 As System.Windows.Forms.Label
	Public WithEvents BPNLabel15 As System.Windows.Forms.Label
	Public WithEvents BPNLabel16 As System.Windows.Forms.Label
	Public WithEvents BPNOption10 As System.Windows.Forms.RadioButton
	Public WithEvents BPNOption11 As System.Windows.Forms.RadioButton
	Public WithEvents BPNOption12 As System.Windows.Forms.RadioButton
	Public WithEvents BPNCommand3 As System.Windows.Forms.Button
	Public WithEvents BPNDcValuta As System.Windows.Forms.ComboBox
	Public WithEvents BPNDipendente As System.Windows.Forms.ComboBox
	Public WithEvents BPNDCBItem As System.Windows.Forms.ComboBox
	Public WithEvents BPNLabel31 As System.Windows.Forms.Label
	Public WithEvents BPNLabel30 As System.Windows.Forms.Label
	Public WithEvents BPNLabel10 As System.Windows.Forms.Label
	Public WithEvents BPNLabel5 As System.Windows.Forms.Label
	Public WithEvents BPNLabel7 As System.Windows.Forms.Label
	Public WithEvents BPNFrame2 As System.Windows.Forms.GroupBox
	Public WithEvents BPNLabel21 As System.Windows.Forms.Label
    Public WithEvents BPNButton8 As System.Windows.Forms.Button
    Friend WithEvents DGBustaPaga As System.Windows.Forms.DataGridView
    Friend WithEvents BPNPanel1 As System.Windows.Forms.Panel
End Class
