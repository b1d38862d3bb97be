<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Movimenti_Ripartizione2
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
	Public WithEvents Command18 As System.Windows.Forms.Button
	Public WithEvents Numerotransazione As System.Windows.Forms.TextBox
	Public WithEvents DataFine As System.Windows.Forms.TextBox
	Public WithEvents DataInizio As System.Windows.Forms.TextBox
	Public WithEvents Command8 As System.Windows.Forms.Button
	Public WithEvents s_euro As System.Windows.Forms.TextBox
	Public WithEvents s_locale As System.Windows.Forms.TextBox
	Public WithEvents DataCombo1 As System.Windows.Forms.ComboBox
	Public CommonDialog1Open As System.Windows.Forms.OpenFileDialog
	Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox
	Public WithEvents DCValute As System.Windows.Forms.ComboBox
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents Elenco As DataTable = New DataTable
	Public WithEvents DataGridContollo As System.Windows.Forms.DataGridView
	Public WithEvents Label21 As System.Windows.Forms.Label
#End Region 
	Private C_Progetto As Double
	Private C_Sede As Double
	Private StringaExportDataGrid1 As String
	Private Command As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand
	Private PosStart1 As Double
	Private PosDgv1 As Double
	Private PosStart1Dett As Double
	Private PosDgv1Dett As Double
	Private PosStart1Riassunto As Double
	Private PosDgv1Riassunto As Double
	Private StringaExportDataGridDett As String
	Private CommandDett As System.Data.SqlClient.SqlCommand = New System.Data.SqlClient.SqlCommand
	Private Saldo_locale As Double
	Private Ricevuto_locale As Double
	Private Pagato_locale As Double
	Private C_Valuta As Double
	Private Saldo_euro As Double
	Private Ricevuto_euro As Double
	Private Pagato_euro As Double
	Private mastro1 As Double
	Private Mastro2 As Double
	Private Val_Data As String
	Private C_F_IdContoTransitorio As Double
	Private WithEvents ShowAllLabel As System.Windows.Forms.ToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel("Show &All")
End Class
