Partial Class Movimenti_conto_1_14
    Inherits System.Windows.Forms.Form

    Public WithEvents DataCombo3 As System.Windows.Forms.ComboBox
    Public WithEvents Text1 As System.Windows.Forms.TextBox
    Public WithEvents Command7 As System.Windows.Forms.Button
    Public WithEvents DataFine As System.Windows.Forms.TextBox
    Public WithEvents DataInizio As System.Windows.Forms.TextBox
    Public WithEvents _SSTab1_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents Option12 As System.Windows.Forms.RadioButton
    Public WithEvents Option11 As System.Windows.Forms.RadioButton
    Public WithEvents Option10 As System.Windows.Forms.RadioButton
    Public WithEvents DataCombo1 As System.Windows.Forms.ComboBox
    Public WithEvents DataCombo5 As System.Windows.Forms.ComboBox
    Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox
    Public WithEvents DCBItem As System.Windows.Forms.ComboBox
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents Label25 As System.Windows.Forms.Label
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents Label26 As System.Windows.Forms.Label
    Public WithEvents _SSTab1_TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents DataReport As System.Windows.Forms.TextBox
    Public WithEvents Command9 As System.Windows.Forms.Button
    Public WithEvents _SSTab1_TabPage2 As System.Windows.Forms.TabPage
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents DataCombo4 As System.Windows.Forms.ComboBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents _SSTab1_TabPage3 As System.Windows.Forms.TabPage
    Public WithEvents SSTab1 As System.Windows.Forms.TabControl
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label21 As System.Windows.Forms.Label
End Class
