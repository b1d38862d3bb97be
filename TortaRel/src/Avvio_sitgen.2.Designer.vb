Partial Class Avvio_Sitgen
  Inherits System.Windows.Forms.Form
  
  Public WithEvents Check3 As System.Windows.Forms.CheckBox
  Public WithEvents Label7 As System.Windows.Forms.Label
  Public WithEvents Frame4 As System.Windows.Forms.GroupBox
  Public WithEvents _SSTab1_TabPage3 As System.Windows.Forms.TabPage
  Public WithEvents Label12 As System.Windows.Forms.Label
  Public WithEvents DCBitem5 As System.Windows.Forms.ComboBox
  Public WithEvents DataGrid11 As System.Windows.Forms.DataGridView
  Public WithEvents DCBItems3 As System.Windows.Forms.ComboBox
  Public WithEvents Label3 As System.Windows.Forms.Label
  Public WithEvents Frame5 As System.Windows.Forms.GroupBox
  Public WithEvents Command1 As System.Windows.Forms.Button
  Public WithEvents Aliquota As System.Windows.Forms.TextBox
  Public WithEvents Detrazione As System.Windows.Forms.TextBox
  Public WithEvents Sigla As System.Windows.Forms.TextBox
  Public WithEvents _SSTab1_TabPage4 As System.Windows.Forms.TabPage
  Public WithEvents Command5 As System.Windows.Forms.Button
  Public WithEvents DCBitems4 As System.Windows.Forms.ComboBox
  Public WithEvents DataGridPersonale As System.Windows.Forms.DataGridView
  Public WithEvents Label8 As System.Windows.Forms.Label
  Public WithEvents Frame8 As System.Windows.Forms.GroupBox
  Public WithEvents _SSTab1_TabPage5 As System.Windows.Forms.TabPage
  Public WithEvents SSTab1 As System.Windows.Forms.TabControl
  
  Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
  Public WithEvents Label21 As System.Windows.Forms.Label
End Class
