Partial Class I_PD
    Inherits System.Windows.Forms.Form

    Public WithEvents ScdNumeroFattura As System.Windows.Forms.TextBox
    Public WithEvents ScdNr_record As System.Windows.Forms.TextBox
    Public WithEvents ScdDataFattura As System.Windows.Forms.TextBox
    Public WithEvents ScdRef_Nr As System.Windows.Forms.TextBox
    Public WithEvents ScdAccount As System.Windows.Forms.TextBox
    Public WithEvents SALabel9 As System.Windows.Forms.Label
    Public WithEvents ScdDcValute As System.Windows.Forms.ComboBox
    Public WithEvents ScdLabel14 As System.Windows.Forms.Label
    Public WithEvents ScdLabel15 As System.Windows.Forms.Label
    Public WithEvents ScdLabel18 As System.Windows.Forms.Label
    Public WithEvents ScdLabel19 As System.Windows.Forms.Label
    Public WithEvents ScdLabel5 As System.Windows.Forms.Label
    Public WithEvents ScdLabel12 As System.Windows.Forms.Label
    Public WithEvents ScdLabel3 As System.Windows.Forms.Label
    Public WithEvents ScdLabel4 As System.Windows.Forms.Label
    Public WithEvents SALabel8 As System.Windows.Forms.Label
    Public WithEvents SAComboSedeAmm As System.Windows.Forms.ComboBox
    Public WithEvents SALabel22 As System.Windows.Forms.Label
    Public WithEvents SALabel10 As System.Windows.Forms.Label
    Public WithEvents SAFrame3 As System.Windows.Forms.GroupBox
    Public WithEvents SAOption12 As System.Windows.Forms.RadioButton
    Public WithEvents SAOption11 As System.Windows.Forms.RadioButton
    Public WithEvents SAOption10 As System.Windows.Forms.RadioButton
    Public WithEvents SADCCreditore As System.Windows.Forms.ComboBox
    Public WithEvents SADCBItem As System.Windows.Forms.ComboBox
    Public WithEvents SALabel25 As System.Windows.Forms.Label
    Public WithEvents SALabel1 As System.Windows.Forms.Label
    Public WithEvents SALabel26 As System.Windows.Forms.Label
    Public WithEvents SALabel2 As System.Windows.Forms.Label
    Public WithEvents SADcComp As System.Windows.Forms.ComboBox
    Public WithEvents SADcProgetto As System.Windows.Forms.ComboBox
    Public WithEvents SALabel24 As System.Windows.Forms.Label
    Public WithEvents Label21SA As System.Windows.Forms.Label
    Friend WithEvents TabPage7 As System.Windows.Forms.TabPage
    Public WithEvents AENrMov As System.Windows.Forms.TextBox
    Public WithEvents AELabel21 As System.Windows.Forms.Label
    Public WithEvents AELabel11 As System.Windows.Forms.Label
    Public WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Public WithEvents AECombo3 As System.Windows.Forms.TextBox
    Public WithEvents AEDescription As System.Windows.Forms.TextBox
    Public WithEvents AEGrossbirr As System.Windows.Forms.TextBox
    Public WithEvents AEIddate As System.Windows.Forms.TextBox
    Public WithEvents AEDataCombo3 As System.Windows.Forms.ComboBox
    Public WithEvents AEDcProgettoL As System.Windows.Forms.ComboBox
    Public WithEvents AEDCSede As System.Windows.Forms.ComboBox
    Public WithEvents AEDCSedeAmm As System.Windows.Forms.ComboBox

End Class
