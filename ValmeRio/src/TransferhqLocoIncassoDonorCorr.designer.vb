Partial Class TransferhqLocoIncassoDonorCorr
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	Public WithEvents NetTransferred As System.Windows.Forms.TextBox
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents DataCombo3 As System.Windows.Forms.ComboBox
	Public WithEvents Label19 As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Label18 As System.Windows.Forms.Label
	Public WithEvents Frame4 As System.Windows.Forms.GroupBox
	Public WithEvents Command4 As System.Windows.Forms.Button
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label11 As System.Windows.Forms.Label
	Public WithEvents Label21 As System.Windows.Forms.Label
#End Region 
End Class
