<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Transferhq_IE
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
	Public WithEvents Check3 As System.Windows.Forms.CheckBox
	Public WithEvents V_sede As System.Windows.Forms.TextBox
	Public WithEvents v_progetto As System.Windows.Forms.TextBox
	Public WithEvents v_Valuta As System.Windows.Forms.TextBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents Description As System.Windows.Forms.TextBox
	Public WithEvents Combo7 As System.Windows.Forms.TextBox
	Public WithEvents Combo4 As System.Windows.Forms.TextBox
	Public WithEvents DCDestin As System.Windows.Forms.ComboBox
	Public WithEvents DCBanca1 As System.Windows.Forms.ComboBox
	Public WithEvents DcDCambio As System.Windows.Forms.ComboBox
	Public WithEvents DcSpese As System.Windows.Forms.ComboBox
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label30 As System.Windows.Forms.Label
	Public WithEvents Label14 As System.Windows.Forms.Label
	Public WithEvents Label20 As System.Windows.Forms.Label
	Public WithEvents Label12 As System.Windows.Forms.Label
	Public WithEvents Label13 As System.Windows.Forms.Label
	Public WithEvents Frame5 As System.Windows.Forms.GroupBox
#End Region
	Private Inserimento As Boolean
	Private Errore As Boolean
	Private CassaLoco As String
	Private Cassa As String
	Private Banca As String
	Private BancaLoco As String
	Private C_progetto_C As Double
	Private Id_Conto_C As Double
	Private C_progetto_Crendiconto_C As Double
	Private C_SedeC As Double
	Private C_ContoTransfers_C As Double
	Private C_ContoBanca_C As Double
	Private C_ContoSpese_C As Double
	Private CC_Cassaloco_C As Double
	Private CC_Bancaloco_C As Double
	Private NumeroTransazioneDC As Double
	Private xRate_C As Decimal
	Private C_ContoDiffC As Double
	Private C_Valuta_2_C As Double
	Private C_SedeAmm As Double
	Private Sede_PassaggioT As Double
	Private valida As Boolean
	Private Val_Data As String
	Private C_Contatto As Double
	Private C_Transferred As Decimal
	Private C_received As Decimal
	Private C_bank As Decimal
	Private ValoreBanca As Decimal
	Private C_SedeOrigine As Double
	Private C_SedeDestino As Double
	Private Valore As String
End Class
