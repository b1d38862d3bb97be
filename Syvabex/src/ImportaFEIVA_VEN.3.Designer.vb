Partial Class ImportaFEIVA_VEN
    Inherits System.Windows.Forms.Form

    Public WithEvents TPiede As System.Windows.Forms.TextBox
    Public WithEvents Label25 As System.Windows.Forms.Label
    Public WithEvents TIvaDett As System.Windows.Forms.TextBox
    Public WithEvents Label21 As System.Windows.Forms.Label
    Public WithEvents TIvaPiede As System.Windows.Forms.TextBox
    Public WithEvents Label36 As System.Windows.Forms.Label
    Public WithEvents TImpDett As System.Windows.Forms.TextBox
    Public WithEvents Label37 As System.Windows.Forms.Label
    Public WithEvents TImpPiede As System.Windows.Forms.TextBox
    Public WithEvents Combo4 As System.Windows.Forms.ComboBox
    Public WithEvents DCSezionale As System.Windows.Forms.ComboBox
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Label20 As System.Windows.Forms.Label
    Public WithEvents ConPag As System.Windows.Forms.TextBox
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents GG1 As System.Windows.Forms.TextBox
    Public WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents DataGrid3 As System.Windows.Forms.DataGridView
    Public WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents DataGrid2 As System.Windows.Forms.DataGridView
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents DataDoc As System.Windows.Forms.TextBox
    Friend WithEvents DataGrid1 As System.Windows.Forms.DataGridView
    Friend WithEvents Option11 As System.Windows.Forms.RadioButton
    Friend WithEvents DataGrid4 As System.Windows.Forms.DataGridView
    Public WithEvents TFatt As System.Windows.Forms.TextBox
    Friend WithEvents Option10 As System.Windows.Forms.RadioButton
    Public WithEvents DcContatti As System.Windows.Forms.ComboBox
    Public WithEvents CommandClose As System.Windows.Forms.Button
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Command8 As System.Windows.Forms.Button
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents DCProgetti As System.Windows.Forms.ComboBox
    Public WithEvents Data_report As System.Windows.Forms.TextBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents ComboSedeAmm As System.Windows.Forms.ComboBox
    Public WithEvents ComboSede As System.Windows.Forms.ComboBox
    Public WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents Data As System.Windows.Forms.TextBox
End Class
