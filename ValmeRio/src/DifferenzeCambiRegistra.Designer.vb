Partial Class DifferenzeCambiRegistra
    Inherits System.Windows.Forms.Form

    Public WithEvents DataInizio As System.Windows.Forms.TextBox
    Public WithEvents DataFine As System.Windows.Forms.TextBox
    Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
    Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Public WithEvents DcProgettoL As System.Windows.Forms.ComboBox
    Public WithEvents DataValute As System.Windows.Forms.ComboBox
    Public WithEvents DataBItem As System.Windows.Forms.ComboBox
    Public WithEvents DCSede As System.Windows.Forms.ComboBox
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents Label112 As System.Windows.Forms.Label
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label110 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label21 As System.Windows.Forms.Label
End Class
