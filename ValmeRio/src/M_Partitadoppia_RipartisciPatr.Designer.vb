Partial Class M_Partitadoppia_RipartisciPatr
    Inherits System.Windows.Forms.Form

    Public WithEvents Data As System.Windows.Forms.TextBox
    Public WithEvents DatareportOrigine As System.Windows.Forms.TextBox
    Public WithEvents DataOrigine As System.Windows.Forms.TextBox
    Public WithEvents AvereOrigine As System.Windows.Forms.TextBox
    Public WithEvents DareOrigine As System.Windows.Forms.TextBox
    Public WithEvents sedeAmmOriginale As System.Windows.Forms.TextBox
    Public WithEvents ProgettoOrigine As System.Windows.Forms.TextBox
    Public WithEvents SedeCompetenzaOrigine As System.Windows.Forms.TextBox
    Public WithEvents BudgetItemOrigine As System.Windows.Forms.TextBox
    Public WithEvents ValutaOrigine As System.Windows.Forms.TextBox
    Public WithEvents PropOrigine As System.Windows.Forms.TextBox
    Public WithEvents TotaleOriginale As System.Windows.Forms.TextBox
    Public WithEvents Riga As System.Windows.Forms.TextBox
    Public WithEvents Nrmov As System.Windows.Forms.TextBox
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents Label19 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents Label20 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label25 As System.Windows.Forms.Label
    Public WithEvents Label23 As System.Windows.Forms.Label
    Public WithEvents Label27 As System.Windows.Forms.Label
    Public WithEvents Label26 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents Command13 As System.Windows.Forms.Button
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents saldoeuro As System.Windows.Forms.TextBox
    Public WithEvents avere As System.Windows.Forms.TextBox
    Public WithEvents Dare As System.Windows.Forms.TextBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
    Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
    Public WithEvents DataGrid2 As System.Windows.Forms.DataGridView
    Public WithEvents Label21 As System.Windows.Forms.Label
End Class
