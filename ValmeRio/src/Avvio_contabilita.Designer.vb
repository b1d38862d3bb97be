<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Avvio_contabilita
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
	Public WithEvents Text1 As System.Windows.Forms.TextBox
	Public WithEvents Command33 As System.Windows.Forms.Button
	Public WithEvents Command7 As System.Windows.Forms.Button
	Public WithEvents Command5 As System.Windows.Forms.Button
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents Command8 As System.Windows.Forms.Button
	Public WithEvents Command11 As System.Windows.Forms.Button
	Public WithEvents Command9 As System.Windows.Forms.Button
	Public WithEvents Command71 As System.Windows.Forms.Button
	Public WithEvents Command26 As System.Windows.Forms.Button
	Public WithEvents Command79 As System.Windows.Forms.Button
	Public WithEvents Command18 As System.Windows.Forms.Button
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents Command4 As System.Windows.Forms.Button
	Public WithEvents Command10 As System.Windows.Forms.Button
	Public WithEvents _SSTab1_TabPage0 As System.Windows.Forms.TabPage
	Public WithEvents Command62 As System.Windows.Forms.Button
	Public WithEvents Command69 As System.Windows.Forms.Button
	Public WithEvents _SSTab3_TabPage0 As System.Windows.Forms.TabPage
	Public WithEvents Command67 As System.Windows.Forms.Button
	Public WithEvents Command66 As System.Windows.Forms.Button
	Public WithEvents _SSTab3_TabPage1 As System.Windows.Forms.TabPage
	Public WithEvents Command52 As System.Windows.Forms.Button
	Public WithEvents Command34 As System.Windows.Forms.Button
	Public WithEvents Command51 As System.Windows.Forms.Button
	Public WithEvents Command50 As System.Windows.Forms.Button
	Public WithEvents Command32 As System.Windows.Forms.Button
	Public WithEvents Command65 As System.Windows.Forms.Button
	Public WithEvents Command78 As System.Windows.Forms.Button
	Public WithEvents Command63 As System.Windows.Forms.Button
	Public WithEvents Command68 As System.Windows.Forms.Button
	Public WithEvents _SSTab3_TabPage3 As System.Windows.Forms.TabPage
	Public WithEvents Label0 As System.Windows.Forms.TextBox
	Public WithEvents Command64 As System.Windows.Forms.Button
	Public WithEvents _SSTab3_TabPage4 As System.Windows.Forms.TabPage
	Public WithEvents SSTab3 As System.Windows.Forms.TabControl
	Public WithEvents _SSTab1_TabPage1 As System.Windows.Forms.TabPage
	Public WithEvents Command80 As System.Windows.Forms.Button
	Public WithEvents Command72 As System.Windows.Forms.Button
	Public WithEvents Command73 As System.Windows.Forms.Button
	Public WithEvents Command74 As System.Windows.Forms.Button
	Public WithEvents Command75 As System.Windows.Forms.Button
	Public WithEvents _SSTab1_TabPage2 As System.Windows.Forms.TabPage
	Public WithEvents SSTab1 As System.Windows.Forms.TabControl
	Public WithEvents Label21 As System.Windows.Forms.Label
	Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	Public WithEvents Button1 As System.Windows.Forms.Button
	Public WithEvents Button2 As System.Windows.Forms.Button
	Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
	Public WithEvents Button3 As System.Windows.Forms.Button
	Public WithEvents Button4 As System.Windows.Forms.Button
	Public WithEvents Button5 As System.Windows.Forms.Button
	Public WithEvents Button6 As System.Windows.Forms.Button
	Public WithEvents Button7 As System.Windows.Forms.Button
	Public WithEvents _SSTab3_TabPage2 As System.Windows.Forms.TabPage
	Public WithEvents Button8 As System.Windows.Forms.Button
	Public WithEvents Button9 As System.Windows.Forms.Button
	Public WithEvents Button10 As System.Windows.Forms.Button
	Public WithEvents Button11 As System.Windows.Forms.Button
	Public WithEvents Button12 As System.Windows.Forms.Button
	Public WithEvents Button13 As System.Windows.Forms.Button
	Public WithEvents Button14 As System.Windows.Forms.Button
	Public WithEvents Button15 As System.Windows.Forms.Button
	Public WithEvents Button16 As System.Windows.Forms.Button
	Public WithEvents Button17 As System.Windows.Forms.Button
	Public WithEvents Button18 As System.Windows.Forms.Button
	Public WithEvents Button19 As System.Windows.Forms.Button
	Public WithEvents Button20 As System.Windows.Forms.Button
	Public WithEvents TabPage1 As System.Windows.Forms.TabPage
	Public WithEvents DataGrid2 As System.Windows.Forms.DataGridView
	Public WithEvents Button22 As System.Windows.Forms.Button
#End Region
	' Fine modifiche 20/09/07
	Dim CommDG As New SqlClient.SqlCommand
	Dim Command02 As New SqlClient.SqlCommand
End Class
