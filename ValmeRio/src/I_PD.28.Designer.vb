Friend Partial Class I_PD
    Inherits System.Windows.Forms.Form
#Region "Codice generato da Progettazione Windows Form "
    Public WithEvents QuotaInail As System.Windows.Forms.TextBox
    Public WithEvents Label59 As System.Windows.Forms.Label
    Public WithEvents Label60 As System.Windows.Forms.Label
    Public WithEvents Label61 As System.Windows.Forms.Label
    Friend WithEvents TabPage13 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox15 As System.Windows.Forms.GroupBox
    Public WithEvents BP24Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents BP24Button3 As System.Windows.Forms.Button
    Public WithEvents BP24Button6 As System.Windows.Forms.Button
    Public WithEvents BP24Button1 As System.Windows.Forms.Button
    Public WithEvents BP24Command5 As System.Windows.Forms.Button
    Public WithEvents BP24Command1 As System.Windows.Forms.Button
    Public WithEvents BP24DataBusta As System.Windows.Forms.TextBox
    Public WithEvents BP24Data As System.Windows.Forms.TextBox
    Public WithEvents BP24DcProgetto As System.Windows.Forms.ComboBox
    Public WithEvents BP24ComboSede As System.Windows.Forms.ComboBox
    Public WithEvents BP24Field As System.Windows.Forms.ComboBox
    Public WithEvents BP24Label29 As System.Windows.Forms.Label
    Public WithEvents BP24DcValuta As System.Windows.Forms.ComboBox
    Public WithEvents BP24Label3 As System.Windows.Forms.Label
    Public WithEvents BP24Label2 As System.Windows.Forms.Label
    Public WithEvents BP24Label22 As System.Windows.Forms.Label
    Public WithEvents BP24Label1 As System.Windows.Forms.Label
    Public WithEvents BP24Label5 As System.Windows.Forms.Label
    Public WithEvents BP24Dipendente As System.Windows.Forms.ComboBox
    Public WithEvents BP24Label7 As System.Windows.Forms.Label
    Public WithEvents BP24Label21 As System.Windows.Forms.Label
    Public WithEvents BP24Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents BP24_DcCreditore As System.Windows.Forms.ComboBox
    Public WithEvents BP24Label32 As System.Windows.Forms.Label
    Public WithEvents BP24Label33 As System.Windows.Forms.Label
    Public WithEvents BP24Descrizione As System.Windows.Forms.TextBox
    Public WithEvents BP24CheckFC As System.Windows.Forms.CheckBox
    Public WithEvents BP24Label68 As System.Windows.Forms.Label
    Public WithEvents BP24Button2 As System.Windows.Forms.Button
    Public WithEvents BP24Option10 As System.Windows.Forms.RadioButton
    Public WithEvents BP24Option11 As System.Windows.Forms.RadioButton
    Public WithEvents BP24Option12 As System.Windows.Forms.RadioButton
    Public WithEvents BP24Command3 As System.Windows.Forms.Button
    Public WithEvents BP24S_budget As System.Windows.Forms.TextBox
    Public WithEvents BP24BP24Label16 As System.Windows.Forms.Label
    Public WithEvents BP24Saldo1 As System.Windows.Forms.TextBox
    Public WithEvents BP24BP24Label15 As System.Windows.Forms.Label
    Public WithEvents BP24DCBItem As System.Windows.Forms.ComboBox
    Public WithEvents BP24Label31 As System.Windows.Forms.Label
    Public WithEvents BP24Label30 As System.Windows.Forms.Label
    Public WithEvents BP24BP24Label10 As System.Windows.Forms.Label
    Friend WithEvents BP24Panel1 As System.Windows.Forms.Panel
    Public WithEvents BP24BNrMov As System.Windows.Forms.TextBox
    Public WithEvents BP24Avere As System.Windows.Forms.TextBox
    Public WithEvents BP24Label9 As System.Windows.Forms.Label
    Public WithEvents BP24Label8 As System.Windows.Forms.Label
    Public WithEvents BP24Saldo As System.Windows.Forms.TextBox
#End Region
End Class
