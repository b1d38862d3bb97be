Partial Class PercipientiInserimento_14
    Inherits System.Windows.Forms.Form

    Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
    Public WithEvents DCBItem As System.Windows.Forms.ComboBox
    Public WithEvents Label26 As System.Windows.Forms.Label
    Public WithEvents Label24 As System.Windows.Forms.Label
    Public WithEvents Label25 As System.Windows.Forms.Label
    Public WithEvents Label31 As System.Windows.Forms.Label
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Label44 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents Command7 As System.Windows.Forms.Button
    Public WithEvents DataReport As System.Windows.Forms.TextBox
    Public WithEvents Combo4 As System.Windows.Forms.ComboBox
    Public WithEvents Combo1 As System.Windows.Forms.ComboBox
    Public WithEvents NumeroTransazione As System.Windows.Forms.TextBox
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents NettoInPercipienti As System.Windows.Forms.TextBox
    Public WithEvents Label35 As System.Windows.Forms.Label
    Public WithEvents Label28 As System.Windows.Forms.Label
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
    Public WithEvents DataCombo1 As System.Windows.Forms.ComboBox
    Public WithEvents ComboSedeAmm As System.Windows.Forms.ComboBox
    Public WithEvents ComboSede As System.Windows.Forms.ComboBox
    Public WithEvents DcProgetto As System.Windows.Forms.ComboBox
    Public WithEvents DcRitenuta As System.Windows.Forms.ComboBox
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label36 As System.Windows.Forms.Label
    Public WithEvents Label37 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label38 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label40 As System.Windows.Forms.Label
End Class
