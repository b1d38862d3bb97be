Partial Class Project
    Inherits System.Windows.Forms.Form

    Public WithEvents Label11 As Label
    Public WithEvents Command13 As Button
    Public WithEvents Command1 As Button
    Public WithEvents DataCombo2 As ComboBox
    Public WithEvents DataGrid1 As DataGridView
    Public WithEvents Label34 As Label
    Public WithEvents Label21 As Label
    Public WithEvents MesiExtra As TextBox
    Public WithEvents Label9 As Label
End Class
