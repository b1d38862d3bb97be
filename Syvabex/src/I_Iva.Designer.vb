Partial Class I_Iva
    Inherits System.Windows.Forms.Form

    Private Command01 As New System.Data.SqlClient.SqlCommand
    Private ShowAllLabel As New System.Windows.Forms.ToolStripStatusLabel("Show &All")

    <System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Public WithEvents Combo4 As System.Windows.Forms.ComboBox
    Public WithEvents DCSezionale As System.Windows.Forms.ComboBox
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents Label20 As System.Windows.Forms.Label
    Public WithEvents DCIvaTrattamento As System.Windows.Forms.ComboBox
    Public WithEvents Label33 As System.Windows.Forms.Label
    Public WithEvents TraIva As System.Windows.Forms.TextBox
    Public WithEvents Detrazione As System.Windows.Forms.TextBox
    Public WithEvents Aliquota As System.Windows.Forms.TextBox
    Public WithEvents Label32 As System.Windows.Forms.Label
    Public WithEvents Label34 As System.Windows.Forms.Label
    Public WithEvents TassoCambio As System.Windows.Forms.TextBox
    Public WithEvents Label35 As System.Windows.Forms.Label
    Public WithEvents TotaleContropartite As System.Windows.Forms.TextBox
    Public WithEvents IvaNonDed As System.Windows.Forms.TextBox
    Public WithEvents TotaleFattura As System.Windows.Forms.TextBox
    Public WithEvents Label38 As System.Windows.Forms.Label
    Public WithEvents Label39 As System.Windows.Forms.Label
    Public WithEvents Label40 As System.Windows.Forms.Label
    Public WithEvents Nrmov As System.Windows.Forms.TextBox
    Public WithEvents Data_report As System.Windows.Forms.TextBox
    Public WithEvents Data As System.Windows.Forms.TextBox
    Public WithEvents DcProgetto As System.Windows.Forms.ComboBox
    Public WithEvents ComboSede As System.Windows.Forms.ComboBox
    Public WithEvents ComboSedeAmm As System.Windows.Forms.ComboBox
    Public WithEvents Label29 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents Eurodare As System.Windows.Forms.TextBox
    Public WithEvents Euroavere As System.Windows.Forms.TextBox
    Public WithEvents saldoeuro As System.Windows.Forms.TextBox
    Public WithEvents saldo As System.Windows.Forms.TextBox
    Public WithEvents avere As System.Windows.Forms.TextBox
    Public WithEvents Dare As System.Windows.Forms.TextBox
    Public WithEvents S_budget As System.Windows.Forms.TextBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Command5 As System.Windows.Forms.Button
    Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents Saldo1 As System.Windows.Forms.TextBox
    Public WithEvents Label28 As System.Windows.Forms.Label
    Public WithEvents Label27 As System.Windows.Forms.Label
    Public WithEvents Label26 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents Label16 As System.Windows.Forms.Label
    Public WithEvents Option10 As System.Windows.Forms.RadioButton
    Public WithEvents Option11 As System.Windows.Forms.RadioButton
    Public WithEvents Option12 As System.Windows.Forms.RadioButton
    Public WithEvents ImportoPrelievi As System.Windows.Forms.TextBox
    Public WithEvents ImportoDepositi As System.Windows.Forms.TextBox
    Public WithEvents DataFattura As System.Windows.Forms.TextBox
    Public WithEvents NumeroFattura As System.Windows.Forms.TextBox
End Class
