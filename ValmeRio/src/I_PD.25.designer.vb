Partial Class I_PD
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    Public WithEvents RALTotaleRit As System.Windows.Forms.TextBox
    Public WithEvents RALRef_Nr As System.Windows.Forms.TextBox
    Public WithEvents RALDcContatto As System.Windows.Forms.ComboBox
    Public WithEvents RALDCBItem1 As System.Windows.Forms.ComboBox
    Public WithEvents RALDCBItem2 As System.Windows.Forms.ComboBox
    Public WithEvents RALLabel10 As System.Windows.Forms.Label
    Public WithEvents RALLabel4 As System.Windows.Forms.Label
    Public WithEvents RALLabel6 As System.Windows.Forms.Label
    Public WithEvents RALLabel5 As System.Windows.Forms.Label
    Public WithEvents RALLabel14 As System.Windows.Forms.Label
    Public WithEvents RALLabel12 As System.Windows.Forms.Label
    Public WithEvents RALLabel11 As System.Windows.Forms.Label
    Public WithEvents RALLabel3 As System.Windows.Forms.Label
    Public WithEvents RALLabel21 As System.Windows.Forms.Label
    Public WithEvents RANrPr As System.Windows.Forms.TextBox
    Public WithEvents RADataDoc As System.Windows.Forms.TextBox
    Public WithEvents RALabel16 As System.Windows.Forms.Label
    Public WithEvents RANumeroFattura As System.Windows.Forms.TextBox
    Public WithEvents RADataPercipienti As System.Windows.Forms.TextBox
    Public WithEvents RAFrame1 As System.Windows.Forms.GroupBox
    Public WithEvents RADescription As System.Windows.Forms.TextBox
    Public WithEvents RAOption10 As System.Windows.Forms.RadioButton
    Public WithEvents RAEmLordo As System.Windows.Forms.TextBox
    Public WithEvents RAOption11 As System.Windows.Forms.RadioButton
    Public WithEvents RAOption12 As System.Windows.Forms.RadioButton
    Public WithEvents RACheck1 As System.Windows.Forms.CheckBox
    Public WithEvents RAAlIrpef As System.Windows.Forms.TextBox
    Public WithEvents RAImporto As System.Windows.Forms.TextBox
    Public WithEvents RARef_Nr As System.Windows.Forms.TextBox
    Public WithEvents RACommand3 As System.Windows.Forms.Button
    Public WithEvents RADcValute As System.Windows.Forms.ComboBox
    Public WithEvents RADataGrid1 As System.Windows.Forms.DataGridView
    Public WithEvents RADcBItem As System.Windows.Forms.ComboBox
    Public WithEvents RALabel26 As System.Windows.Forms.Label
    Public WithEvents RALabel24 As System.Windows.Forms.Label
    Public WithEvents RALabel15 As System.Windows.Forms.Label
    Public WithEvents RALabel25 As System.Windows.Forms.Label
    Public WithEvents RALabel31 As System.Windows.Forms.Label
    Public WithEvents RALabel14 As System.Windows.Forms.Label
    Public WithEvents RALabel10 As System.Windows.Forms.Label
    Public WithEvents RALabel9 As System.Windows.Forms.Label
    Public WithEvents RALabel12 As System.Windows.Forms.Label
    Public WithEvents RALabel13 As System.Windows.Forms.Label
    Public WithEvents RALabel7 As System.Windows.Forms.Label
    Public WithEvents RADataReport As System.Windows.Forms.TextBox
    Public WithEvents RACombo1 As System.Windows.Forms.ComboBox
    Public WithEvents RAFrame3 As System.Windows.Forms.GroupBox
    Public WithEvents RANrTr As System.Windows.Forms.TextBox
    Public WithEvents RACommand2 As System.Windows.Forms.Button
    Public WithEvents RAIrpef As System.Windows.Forms.TextBox
    Public WithEvents RANettPercip As System.Windows.Forms.TextBox
    Public WithEvents RALabel28 As System.Windows.Forms.Label
#End Region
End Class
