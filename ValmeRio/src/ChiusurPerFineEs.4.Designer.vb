Partial Class ChiusurPerFineEs
	Inherits System.Windows.Forms.Form

	Public WithEvents Label15 As System.Windows.Forms.Label
	Friend WithEvents TabPage2 As TabPage
	Friend WithEvents DataGridGV As DataGridView
	Public WithEvents TassoCambio As TextBox
	Public WithEvents BalanceGV As TextBox
	Public WithEvents SaldoGV As TextBox
	Public WithEvents TDareGV As TextBox
	Public WithEvents TAvereGV As TextBox
	Public WithEvents DescrizioneGV As TextBox
	Public WithEvents Nr_RecordTGV As TextBox

	Public WithEvents Label28 As Label
	Public WithEvents DcDest As ComboBox

	Public WithEvents DCOr As ComboBox
	Public WithEvents Label29 As Label
	Public WithEvents Label30 As Label
	Public WithEvents Check2 As CheckBox
	Public WithEvents Label31 As Label
	Public WithEvents Label32 As Label
	Public WithEvents Label33 As Label
	Public WithEvents Label34 As Label
	Public WithEvents Label35 As Label
	Public WithEvents Label36 As Label
	Public WithEvents Label37 As Label
	Public WithEvents Button8GV As Button
	Public WithEvents Button1GV As Button
	Public WithEvents Button10GV As Button
	Public WithEvents Button2GV As Button
	Friend WithEvents TabPage1 As TabPage
	Friend WithEvents DataGridCCG As DataGridView
	Public WithEvents DCBLineCCG As ComboBox
	Public WithEvents Command8 As Button
	Public WithEvents Label13 As System.Windows.Forms.Label
	Public WithEvents Button3CCG As System.Windows.Forms.Button
	Public WithEvents ButtonCCG As System.Windows.Forms.Button
	Public WithEvents TDareCCG As TextBox
	Public WithEvents DescrizioneCCG As TextBox
	Public WithEvents Nr_RecordTCCG As TextBox
	Public WithEvents TDareConvCCG As TextBox
	Public WithEvents TDareEuroCCG As TextBox
	Public WithEvents SaldoCCG As TextBox
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label

	Public WithEvents Label9 As Label
	Friend WithEvents TabPage8 As TabPage
	Public WithEvents CheckHQNGO As CheckBox
	Public WithEvents Label57 As Label
	Public WithEvents CheckHQ As CheckBox
	Public WithEvents Label56 As Label
	Public WithEvents CheckFLErr As CheckBox
	Public WithEvents Label55 As Label
	Public WithEvents CheckCf As CheckBox
	Public WithEvents Label54 As Label
	Public WithEvents Label53 As Label
End Class
