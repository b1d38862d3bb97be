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

    ''' <summary>The controls the form's code uses, laid out plainly (written from the code: no designer of this form survives).</summary>
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.ToolTip1 = New ToolTip(Me.components)
        Me.CommonDialog1Open = New OpenFileDialog()
        Me.Command18 = New Button() With {.Name = "Command18", .Location = New Point(752, 124), .Size = New Size(120, 28)}
        Me.Numerotransazione = New TextBox() With {.Name = "Numerotransazione", .Location = New Point(624, 64), .Size = New Size(150, 24)}
        Me.DataFine = New TextBox() With {.Name = "DataFine", .Location = New Point(162, 64), .Size = New Size(150, 24)}
        Me.DataInizio = New TextBox() With {.Name = "DataInizio", .Location = New Point(316, 64), .Size = New Size(150, 24)}
        Me.Command8 = New Button() With {.Name = "Command8", .Location = New Point(628, 124), .Size = New Size(120, 28)}
        Me.s_euro = New TextBox() With {.Name = "s_euro", .Location = New Point(778, 64), .Size = New Size(150, 24)}
        Me.s_locale = New TextBox() With {.Name = "s_locale", .Location = New Point(8, 92), .Size = New Size(150, 24)}
        Me.DataCombo1 = New ComboBox() With {.Name = "DataCombo1", .Location = New Point(778, 36), .Size = New Size(150, 24)}
        Me.DataCombo2 = New ComboBox() With {.Name = "DataCombo2", .Location = New Point(8, 64), .Size = New Size(150, 24)}
        Me.DCValute = New ComboBox() With {.Name = "DCValute", .Location = New Point(470, 64), .Size = New Size(150, 24)}
        Me.Label6 = New Label() With {.Name = "Label6", .Location = New Point(778, 8), .Size = New Size(150, 24)}
        Me.Label4 = New Label() With {.Name = "Label4", .Location = New Point(470, 8), .Size = New Size(150, 24)}
        Me.Label3 = New Label() With {.Name = "Label3", .Location = New Point(316, 8), .Size = New Size(150, 24)}
        Me.Label2 = New Label() With {.Name = "Label2", .Location = New Point(162, 8), .Size = New Size(150, 24)}
        Me.Label9 = New Label() With {.Name = "Label9", .Location = New Point(8, 36), .Size = New Size(150, 24)}
        Me.Label5 = New Label() With {.Name = "Label5", .Location = New Point(624, 8), .Size = New Size(150, 24)}
        Me.Label1 = New Label() With {.Name = "Label1", .Location = New Point(8, 8), .Size = New Size(150, 24)}
        Me.Frame1 = New GroupBox() With {.Name = "Frame1", .Location = New Point(8, 160), .Size = New Size(984, 40)}
        Me.DataGridContollo = New DataGridView() With {.Name = "DataGridContollo", .Location = New Point(8, 208), .Size = New Size(984, 220)}
        Me.Label21 = New Label() With {.Name = "Label21", .Location = New Point(470, 36), .Size = New Size(150, 24)}
        Me.DataGridDett = New DataGridView() With {.Name = "DataGridDett", .Location = New Point(8, 436), .Size = New Size(984, 220)}
        Me.Label14 = New Label() With {.Name = "Label14", .Location = New Point(162, 36), .Size = New Size(150, 24)}
        Me.Check1 = New CheckBox() With {.Name = "Check1", .Location = New Point(162, 92), .Size = New Size(150, 24)}
        Me.Label19 = New Label() With {.Name = "Label19", .Location = New Point(316, 36), .Size = New Size(150, 24)}
        Me.Check2 = New CheckBox() With {.Name = "Check2", .Location = New Point(316, 92), .Size = New Size(150, 24)}
        Me.Check3 = New CheckBox() With {.Name = "Check3", .Location = New Point(470, 92), .Size = New Size(150, 24)}
        Me.Label23 = New Label() With {.Name = "Label23", .Location = New Point(624, 36), .Size = New Size(150, 24)}
        Me.Command2 = New Button() With {.Name = "Command2", .Location = New Point(504, 124), .Size = New Size(120, 28)}
        Me.Command1 = New Button() With {.Name = "Command1", .Location = New Point(380, 124), .Size = New Size(120, 28)}
        Me.Button1 = New Button() With {.Name = "Button1", .Location = New Point(8, 124), .Size = New Size(120, 28)}
        Me.DataGridRiassunto = New DataGridView() With {.Name = "DataGridRiassunto", .Location = New Point(8, 664), .Size = New Size(984, 220)}
        Me.Button2 = New Button() With {.Name = "Button2", .Location = New Point(132, 124), .Size = New Size(120, 28)}
        Me.Button3 = New Button() With {.Name = "Button3", .Location = New Point(256, 124), .Size = New Size(120, 28)}
        Me.ClientSize = New Size(1000, 896)
        Me.Controls.Add(Me.Command18)
        Me.Controls.Add(Me.Numerotransazione)
        Me.Controls.Add(Me.DataFine)
        Me.Controls.Add(Me.DataInizio)
        Me.Controls.Add(Me.Command8)
        Me.Controls.Add(Me.s_euro)
        Me.Controls.Add(Me.s_locale)
        Me.Controls.Add(Me.DataCombo1)
        Me.Controls.Add(Me.DataCombo2)
        Me.Controls.Add(Me.DCValute)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.DataGridContollo)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.DataGridDett)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Check1)
        Me.Controls.Add(Me.Label19)
        Me.Controls.Add(Me.Check2)
        Me.Controls.Add(Me.Check3)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.Command2)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.DataGridRiassunto)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button3)
        Me.Name = "Movimenti_Ripartizione2"
        Me.Text = "Control Diversions"
    End Sub
End Class
