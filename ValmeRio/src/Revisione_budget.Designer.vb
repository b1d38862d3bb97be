<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Revisione_budget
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
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents BudgetInizio As System.Windows.Forms.TextBox
	Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
	Public WithEvents Elenco As New System.Data.DataTable
    Public WithEvents s_b_revisione As System.Windows.Forms.TextBox
    Public WithEvents s_revisione As System.Windows.Forms.TextBox
    Public WithEvents somma As System.Windows.Forms.TextBox
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents Label25 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Revisione_budget))
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Command1 = New System.Windows.Forms.Button
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.Command2 = New System.Windows.Forms.Button
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.Nomeconto = New System.Windows.Forms.TextBox
        Me.Contoreport = New System.Windows.Forms.TextBox
        Me.BudgetPrec = New System.Windows.Forms.TextBox
        Me.Variazione = New System.Windows.Forms.TextBox
        Me.BudgetRev = New System.Windows.Forms.TextBox
        Me.BudgetInizio = New System.Windows.Forms.TextBox
        Me.DataGrid1 = New System.Windows.Forms.DataGridView
        Me.s_b_revisione = New System.Windows.Forms.TextBox
        Me.s_revisione = New System.Windows.Forms.TextBox
        Me.somma = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label25 = New System.Windows.Forms.Label
        Me.Frame1.SuspendLayout()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
        Me.Command1.Location = New System.Drawing.Point(625, 755)
        Me.Command1.Margin = New System.Windows.Forms.Padding(4)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(204, 60)
        Me.Command1.TabIndex = 10
        Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command1.UseVisualStyleBackColor = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(11, 783)
        Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(4)
        Me.ProgressBar1.Maximum = 10000
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(595, 10)
        Me.ProgressBar1.TabIndex = 9
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
        Me.Command2.Location = New System.Drawing.Point(838, 755)
        Me.Command2.Margin = New System.Windows.Forms.Padding(4)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(204, 60)
        Me.Command2.TabIndex = 8
        Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command2.UseVisualStyleBackColor = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.Nomeconto)
        Me.Frame1.Controls.Add(Me.Contoreport)
        Me.Frame1.Controls.Add(Me.BudgetPrec)
        Me.Frame1.Controls.Add(Me.Variazione)
        Me.Frame1.Controls.Add(Me.BudgetRev)
        Me.Frame1.Controls.Add(Me.BudgetInizio)
        Me.Frame1.Controls.Add(Me.DataGrid1)
        Me.Frame1.Controls.Add(Me.s_b_revisione)
        Me.Frame1.Controls.Add(Me.s_revisione)
        Me.Frame1.Controls.Add(Me.somma)
        Me.Frame1.Controls.Add(Me.Label4)
        Me.Frame1.Controls.Add(Me.Label3)
        Me.Frame1.Controls.Add(Me.Label2)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(0, 35)
        Me.Frame1.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(1042, 714)
        Me.Frame1.TabIndex = 0
        Me.Frame1.TabStop = False
        '
        'Nomeconto
        '
        Me.Nomeconto.AcceptsReturn = True
        Me.Nomeconto.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Nomeconto.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Nomeconto.Enabled = False
        Me.Nomeconto.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Nomeconto.Location = New System.Drawing.Point(187, 39)
        Me.Nomeconto.Margin = New System.Windows.Forms.Padding(4)
        Me.Nomeconto.MaxLength = 0
        Me.Nomeconto.Name = "Nomeconto"
        Me.Nomeconto.ReadOnly = True
        Me.Nomeconto.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Nomeconto.Size = New System.Drawing.Size(360, 20)
        Me.Nomeconto.TabIndex = 18
        Me.Nomeconto.TabStop = False
        '
        'Contoreport
        '
        Me.Contoreport.AcceptsReturn = True
        Me.Contoreport.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Contoreport.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Contoreport.Enabled = False
        Me.Contoreport.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Contoreport.Location = New System.Drawing.Point(11, 39)
        Me.Contoreport.Margin = New System.Windows.Forms.Padding(4)
        Me.Contoreport.MaxLength = 0
        Me.Contoreport.Name = "Contoreport"
        Me.Contoreport.ReadOnly = True
        Me.Contoreport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Contoreport.Size = New System.Drawing.Size(171, 20)
        Me.Contoreport.TabIndex = 17
        Me.Contoreport.TabStop = False
        '
        'BudgetPrec
        '
        Me.BudgetPrec.AcceptsReturn = True
        Me.BudgetPrec.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BudgetPrec.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BudgetPrec.Enabled = False
        Me.BudgetPrec.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BudgetPrec.Location = New System.Drawing.Point(550, 39)
        Me.BudgetPrec.Margin = New System.Windows.Forms.Padding(4)
        Me.BudgetPrec.MaxLength = 0
        Me.BudgetPrec.Name = "BudgetPrec"
        Me.BudgetPrec.ReadOnly = True
        Me.BudgetPrec.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BudgetPrec.Size = New System.Drawing.Size(159, 20)
        Me.BudgetPrec.TabIndex = 14
        Me.BudgetPrec.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Variazione
        '
        Me.Variazione.AcceptsReturn = True
        Me.Variazione.BackColor = System.Drawing.SystemColors.Window
        Me.Variazione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Variazione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Variazione.Location = New System.Drawing.Point(714, 39)
        Me.Variazione.Margin = New System.Windows.Forms.Padding(4)
        Me.Variazione.MaxLength = 0
        Me.Variazione.Name = "Variazione"
        Me.Variazione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Variazione.Size = New System.Drawing.Size(159, 20)
        Me.Variazione.TabIndex = 15
        Me.Variazione.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BudgetRev
        '
        Me.BudgetRev.AcceptsReturn = True
        Me.BudgetRev.BackColor = System.Drawing.SystemColors.Window
        Me.BudgetRev.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BudgetRev.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BudgetRev.Location = New System.Drawing.Point(878, 39)
        Me.BudgetRev.Margin = New System.Windows.Forms.Padding(4)
        Me.BudgetRev.MaxLength = 0
        Me.BudgetRev.Name = "BudgetRev"
        Me.BudgetRev.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BudgetRev.Size = New System.Drawing.Size(159, 20)
        Me.BudgetRev.TabIndex = 16
        Me.BudgetRev.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BudgetInizio
        '
        Me.BudgetInizio.AcceptsReturn = True
        Me.BudgetInizio.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BudgetInizio.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BudgetInizio.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BudgetInizio.Location = New System.Drawing.Point(550, 669)
        Me.BudgetInizio.Margin = New System.Windows.Forms.Padding(4)
        Me.BudgetInizio.MaxLength = 0
        Me.BudgetInizio.Name = "BudgetInizio"
        Me.BudgetInizio.ReadOnly = True
        Me.BudgetInizio.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BudgetInizio.Size = New System.Drawing.Size(117, 20)
        Me.BudgetInizio.TabIndex = 13
        Me.BudgetInizio.TabStop = False
        Me.BudgetInizio.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DataGrid1
        '
        Me.DataGrid1.AllowUserToAddRows = False
        Me.DataGrid1.AllowUserToDeleteRows = False
        Me.DataGrid1.AllowUserToOrderColumns = True
        Me.DataGrid1.BackgroundColor = System.Drawing.SystemColors.Info
        Me.DataGrid1.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.DataGrid1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle4.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle4
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGrid1.DefaultCellStyle = DataGridViewCellStyle5
        Me.DataGrid1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGrid1.Location = New System.Drawing.Point(11, 81)
        Me.DataGrid1.Margin = New System.Windows.Forms.Padding(4)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.ReadOnly = True
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid1.RowHeadersDefaultCellStyle = DataGridViewCellStyle6
        Me.DataGrid1.RowHeadersWidth = 20
        Me.DataGrid1.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.SystemColors.Info
        Me.DataGrid1.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.DataGrid1.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.LightGray
        Me.DataGrid1.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGrid1.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid1.RowTemplate.Height = 18
        Me.DataGrid1.RowTemplate.ReadOnly = True
        Me.DataGrid1.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGrid1.ShowCellErrors = False
        Me.DataGrid1.ShowEditingIcon = False
        Me.DataGrid1.ShowRowErrors = False
        Me.DataGrid1.Size = New System.Drawing.Size(1031, 580)
        Me.DataGrid1.StandardTab = True
        Me.DataGrid1.TabIndex = 7
        Me.DataGrid1.TabStop = False
        Me.DataGrid1.VirtualMode = True
        '
        's_b_revisione
        '
        Me.s_b_revisione.AcceptsReturn = True
        Me.s_b_revisione.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.s_b_revisione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.s_b_revisione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.s_b_revisione.Location = New System.Drawing.Point(901, 669)
        Me.s_b_revisione.Margin = New System.Windows.Forms.Padding(4)
        Me.s_b_revisione.MaxLength = 0
        Me.s_b_revisione.Name = "s_b_revisione"
        Me.s_b_revisione.ReadOnly = True
        Me.s_b_revisione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.s_b_revisione.Size = New System.Drawing.Size(117, 20)
        Me.s_b_revisione.TabIndex = 5
        Me.s_b_revisione.TabStop = False
        Me.s_b_revisione.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        's_revisione
        '
        Me.s_revisione.AcceptsReturn = True
        Me.s_revisione.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.s_revisione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.s_revisione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.s_revisione.Location = New System.Drawing.Point(784, 669)
        Me.s_revisione.Margin = New System.Windows.Forms.Padding(4)
        Me.s_revisione.MaxLength = 0
        Me.s_revisione.Name = "s_revisione"
        Me.s_revisione.ReadOnly = True
        Me.s_revisione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.s_revisione.Size = New System.Drawing.Size(117, 20)
        Me.s_revisione.TabIndex = 4
        Me.s_revisione.TabStop = False
        Me.s_revisione.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'somma
        '
        Me.somma.AcceptsReturn = True
        Me.somma.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.somma.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.somma.ForeColor = System.Drawing.SystemColors.WindowText
        Me.somma.Location = New System.Drawing.Point(667, 669)
        Me.somma.Margin = New System.Windows.Forms.Padding(4)
        Me.somma.MaxLength = 0
        Me.somma.Name = "somma"
        Me.somma.ReadOnly = True
        Me.somma.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.somma.Size = New System.Drawing.Size(117, 20)
        Me.somma.TabIndex = 3
        Me.somma.TabStop = False
        Me.somma.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(882, 16)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(160, 20)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Budget revised"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(398, 669)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(140, 21)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Totali by column"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(718, 16)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(156, 20)
        Me.Label2.TabIndex = 2
        Me.Label2.Text = "Revision"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(558, 16)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(160, 20)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Previous budget"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label25
        '
        Me.Label25.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label25.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.ForeColor = System.Drawing.Color.White
        Me.Label25.Location = New System.Drawing.Point(-113, 0)
        Me.Label25.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label25.Name = "Label25"
        Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label25.Size = New System.Drawing.Size(1271, 31)
        Me.Label25.TabIndex = 6
        Me.Label25.Text = "Budget Revisions - Insert, Update and Reports"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Revisione_budget
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1044, 816)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Command2)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Label25)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "Revisione_budget"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents BudgetPrec As System.Windows.Forms.TextBox
    Public WithEvents Variazione As System.Windows.Forms.TextBox
    Public WithEvents BudgetRev As System.Windows.Forms.TextBox
    Public WithEvents Nomeconto As System.Windows.Forms.TextBox
    Public WithEvents Contoreport As System.Windows.Forms.TextBox
#End Region
End Class
