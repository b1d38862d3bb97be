Partial Class Gestionebustepagadipendentiinserimento_14
    Inherits System.Windows.Forms.Form

    Public WithEvents TotaleImponibile As TextBox
    Public WithEvents DataGrid1 As DataGridView
    Public WithEvents DataCombo2 As ComboBox
    Public WithEvents DCBItem As ComboBox
    Public WithEvents Label29 As Label
    Public WithEvents Label24 As Label
    Public WithEvents Label2 As Label
    Public WithEvents Label9 As Label
    Public WithEvents Label11 As Label
    Public WithEvents Label12 As Label
    Public WithEvents Label13 As Label
    Public WithEvents Label44 As Label
    Public WithEvents Frame1 As GroupBox
    Public WithEvents Command7 As Button
    Public WithEvents DataReport As TextBox
    Public WithEvents Combo4 As ComboBox
    Public WithEvents Combo1 As ComboBox
    Public WithEvents ArrAttuale As TextBox
    Public WithEvents ArrPrecedente As TextBox
    Public WithEvents EmolumentoNetto As TextBox
    Public WithEvents NumeroTransazione As TextBox
    Public WithEvents Command2 As Button
    Public WithEvents NettoInBusta As TextBox
    Public WithEvents Label34 As Label
    Public WithEvents Label35 As Label
    Public WithEvents Label28 As Label
    Public WithEvents Frame3 As GroupBox
    Public WithEvents AltreTrattenute As TextBox
    Public WithEvents Acconti As TextBox
    Public WithEvents IrpefNetta As TextBox
    Public WithEvents Elenco As DataTable
    Public WithEvents DataCombo1 As ComboBox
    Public WithEvents DcProgetto As ComboBox
    Public WithEvents ComboSedeAmm As ComboBox
    Public WithEvents ComboSede As ComboBox
    Public WithEvents DCIrpef0 As ComboBox
    Public WithEvents DCIrpef1 As ComboBox
    Public WithEvents DCIrpef2 As ComboBox
    Public WithEvents DCIrpef3 As ComboBox
    Public WithEvents DCIrpef4 As ComboBox
    Public WithEvents DCIrpef5 As ComboBox
    Public WithEvents DCIrpef6 As ComboBox
End Class
