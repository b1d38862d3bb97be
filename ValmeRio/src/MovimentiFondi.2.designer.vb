Partial Class MovimentiFondi
    Inherits System.Windows.Forms.Form

    Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox
    Public WithEvents DataSedeAmm As System.Windows.Forms.ComboBox
    Public WithEvents DCValute As System.Windows.Forms.ComboBox
    Public WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents SSTabCBL_TabPage2 As System.Windows.Forms.TabPage
    Public WithEvents CommandCBL6 As System.Windows.Forms.Button
    Public WithEvents CommandCBL4 As System.Windows.Forms.Button
    Public WithEvents CommandCBL3 As System.Windows.Forms.Button
    Public WithEvents CommandCBL9 As System.Windows.Forms.Button
    Public WithEvents CommandCBL8 As System.Windows.Forms.Button
    Public WithEvents SSTabCBL_TabPage3 As System.Windows.Forms.TabPage
    Public WithEvents SSTabCBL As System.Windows.Forms.TabControl
    Public WithEvents s_locale As System.Windows.Forms.TextBox
    Public WithEvents s_euro As System.Windows.Forms.TextBox
    Public WithEvents Command18 As System.Windows.Forms.Button
    Public WithEvents CommandCBL1 As System.Windows.Forms.Button
    Public WithEvents CommandCBL7 As System.Windows.Forms.Button
    Public WithEvents CommandCBL5 As System.Windows.Forms.Button
    Public WithEvents CommandCBL2 As System.Windows.Forms.Button
    Public WithEvents DataGridCBL As System.Windows.Forms.DataGridView
    Public WithEvents DataGridCBL2 As System.Windows.Forms.DataGridView
    Public WithEvents DataGridCBL3 As System.Windows.Forms.DataGridView
    Public WithEvents DataGridCBL4 As System.Windows.Forms.DataGridView
    Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label21 As System.Windows.Forms.Label
End Class
