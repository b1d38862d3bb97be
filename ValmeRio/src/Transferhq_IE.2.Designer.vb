Partial Class Transferhq_IE
    Inherits Global.System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    Public WithEvents IdDataBilancio As Global.System.Windows.Forms.TextBox
    Public WithEvents Iddate As Global.System.Windows.Forms.TextBox
    Public WithEvents ComboSedeAmm As Global.System.Windows.Forms.ComboBox
    Public WithEvents ComboSede As Global.System.Windows.Forms.ComboBox
    Public WithEvents DcProgetto As Global.System.Windows.Forms.ComboBox
    Public WithEvents Label24 As Global.System.Windows.Forms.Label
    Public WithEvents Label9 As Global.System.Windows.Forms.Label
    Public WithEvents Label22 As Global.System.Windows.Forms.Label
    Public WithEvents Label2 As Global.System.Windows.Forms.Label
    Public WithEvents Label1 As Global.System.Windows.Forms.Label
    Public WithEvents Frame2 As Global.System.Windows.Forms.GroupBox
    Public WithEvents CambiatiInforEuro As Global.System.Windows.Forms.TextBox
    Public WithEvents DiffCambioCambiati As Global.System.Windows.Forms.TextBox
    Public WithEvents Check1 As Global.System.Windows.Forms.CheckBox
    Public WithEvents NetTransferred As Global.System.Windows.Forms.TextBox
    Public WithEvents Bankcharges As Global.System.Windows.Forms.TextBox
    Public WithEvents grossbirr As Global.System.Windows.Forms.TextBox
    Public WithEvents ExchangeRate As Global.System.Windows.Forms.TextBox
    Public WithEvents received As Global.System.Windows.Forms.TextBox
    Public WithEvents DataCombo3 As Global.System.Windows.Forms.ComboBox
    Public WithEvents Label31 As Global.System.Windows.Forms.Label
    Public WithEvents Label32 As Global.System.Windows.Forms.Label
    Public WithEvents Label3 As Global.System.Windows.Forms.Label
    Public WithEvents Label7 As Global.System.Windows.Forms.Label
    Public WithEvents Label19 As Global.System.Windows.Forms.Label
    Public WithEvents Label8 As Global.System.Windows.Forms.Label
    Public WithEvents Label6 As Global.System.Windows.Forms.Label
    Public WithEvents Label4 As Global.System.Windows.Forms.Label
    Public WithEvents Label18 As Global.System.Windows.Forms.Label
    Public WithEvents Frame4 As Global.System.Windows.Forms.GroupBox
    Public WithEvents Numerotransazione As Global.System.Windows.Forms.TextBox
    Public WithEvents Command4 As Global.System.Windows.Forms.Button
    Public WithEvents Label10 As Global.System.Windows.Forms.Label
    Public WithEvents Label11 As Global.System.Windows.Forms.Label
    Public WithEvents Label21 As Global.System.Windows.Forms.Label
#End Region 
End Class
