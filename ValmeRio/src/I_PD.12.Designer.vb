Partial Class I_PD
    Inherits System.Windows.Forms.Form

    Public WithEvents ToolTip2 As System.Windows.Forms.ToolTip
    Friend WithEvents TabPage20 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage17 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage12 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage11 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage10 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage9 As System.Windows.Forms.TabPage
    Public WithEvents GCOption13 As System.Windows.Forms.RadioButton
    Public WithEvents GCCheck3 As System.Windows.Forms.CheckBox
    Public WithEvents GCOption15 As System.Windows.Forms.RadioButton
    Public WithEvents GCOption14 As System.Windows.Forms.RadioButton
    Public WithEvents GCDescrizione As System.Windows.Forms.TextBox
    Public WithEvents GCNumerotransazione_C As System.Windows.Forms.TextBox
    Public WithEvents GCNumerotransazione_S As System.Windows.Forms.TextBox
    Public WithEvents GCV_Valuta As System.Windows.Forms.TextBox
    Public WithEvents GCV_Euro As System.Windows.Forms.TextBox
    Public WithEvents IGCddate As System.Windows.Forms.TextBox
    Public WithEvents GCCommand1 As System.Windows.Forms.Button
    Public WithEvents GCDcSede As System.Windows.Forms.ComboBox
    Public WithEvents GCDcProgetto As System.Windows.Forms.ComboBox
    Public WithEvents GCFrame7 As System.Windows.Forms.GroupBox
    Public WithEvents GCOption10 As System.Windows.Forms.RadioButton
    Public WithEvents GCOption11 As System.Windows.Forms.RadioButton
    Public WithEvents GCOption12 As System.Windows.Forms.RadioButton
    Public WithEvents GCDcContatto4 As System.Windows.Forms.ComboBox
    Public WithEvents GCDcSedeAmm1 As System.Windows.Forms.ComboBox
    Public WithEvents GCDcSede1 As System.Windows.Forms.ComboBox
    Public WithEvents GCDcProgetto1 As System.Windows.Forms.ComboBox
    Public WithEvents GCDcCredito As System.Windows.Forms.ComboBox
    Public WithEvents GCLabel9 As System.Windows.Forms.Label
    Public WithEvents GCLabel24 As System.Windows.Forms.Label
    Public WithEvents GCLabel7 As System.Windows.Forms.Label
    Public WithEvents GCLabel16 As System.Windows.Forms.Label
    Public WithEvents GCLabel3 As System.Windows.Forms.Label
    Public WithEvents GCLabel11 As System.Windows.Forms.Label
    Public WithEvents GCLabel25 As System.Windows.Forms.Label
    Public WithEvents GCLabel27 As System.Windows.Forms.Label
    Public WithEvents GCDC_Valuta As System.Windows.Forms.ComboBox
    Public WithEvents GCDcCTransitorio As System.Windows.Forms.ComboBox
    Public WithEvents GCDcSedeAmm As System.Windows.Forms.ComboBox
    Public WithEvents GCDCDebito As System.Windows.Forms.ComboBox

End Class
