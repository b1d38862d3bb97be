<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class DiffCambiInfoEuroImportaCsv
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
	Public WithEvents Tasso As System.Windows.Forms.TextBox
	Public WithEvents Valuta As System.Windows.Forms.TextBox
	Public WithEvents CTasso As System.Windows.Forms.TextBox
	Public WithEvents CValuta As System.Windows.Forms.TextBox
	Public CommonDialog1Open As System.Windows.Forms.OpenFileDialog
    Public WithEvents Inizio As System.Windows.Forms.TextBox
    Public WithEvents Fine As System.Windows.Forms.TextBox
    Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
    Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents Command35 As System.Windows.Forms.Button
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents Elenco As System.Data.DataTable = New System.Data.DataTable
	Public WithEvents ElencoCsv As System.Data.DataTable = New System.Data.DataTable
	Public WithEvents progetti As System.Data.DataTable = New System.Data.DataTable
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label25 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DiffCambiInfoEuroImportaCsv))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Tasso = New System.Windows.Forms.TextBox()
        Me.Valuta = New System.Windows.Forms.TextBox()
        Me.CTasso = New System.Windows.Forms.TextBox()
        Me.CValuta = New System.Windows.Forms.TextBox()
        Me.CommonDialog1Open = New System.Windows.Forms.OpenFileDialog()
        Me.Inizio = New System.Windows.Forms.TextBox()
        Me.Fine = New System.Windows.Forms.TextBox()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.DataGrid1 = New System.Windows.Forms.DataGridView()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Command35 = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Tasso
        '
        Me.Tasso.AcceptsReturn = True
        Me.Tasso.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Tasso.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Tasso.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Tasso.Location = New System.Drawing.Point(449, 59)
        Me.Tasso.MaxLength = 0
        Me.Tasso.Name = "Tasso"
        Me.Tasso.ReadOnly = True
        Me.Tasso.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Tasso.Size = New System.Drawing.Size(73, 20)
        Me.Tasso.TabIndex = 17
        Me.Tasso.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Valuta
        '
        Me.Valuta.AcceptsReturn = True
        Me.Valuta.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Valuta.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Valuta.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Valuta.Location = New System.Drawing.Point(281, 59)
        Me.Valuta.MaxLength = 0
        Me.Valuta.Name = "Valuta"
        Me.Valuta.ReadOnly = True
        Me.Valuta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Valuta.Size = New System.Drawing.Size(73, 20)
        Me.Valuta.TabIndex = 16
        Me.Valuta.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'CTasso
        '
        Me.CTasso.AcceptsReturn = True
        Me.CTasso.BackColor = System.Drawing.SystemColors.Window
        Me.CTasso.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.CTasso.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CTasso.Location = New System.Drawing.Point(376, 59)
        Me.CTasso.MaxLength = 0
        Me.CTasso.Name = "CTasso"
        Me.CTasso.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CTasso.Size = New System.Drawing.Size(73, 20)
        Me.CTasso.TabIndex = 3
        Me.CTasso.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'CValuta
        '
        Me.CValuta.AcceptsReturn = True
        Me.CValuta.BackColor = System.Drawing.SystemColors.Window
        Me.CValuta.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.CValuta.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CValuta.Location = New System.Drawing.Point(208, 59)
        Me.CValuta.MaxLength = 0
        Me.CValuta.Name = "CValuta"
        Me.CValuta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CValuta.Size = New System.Drawing.Size(73, 20)
        Me.CValuta.TabIndex = 2
        Me.CValuta.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Inizio
        '
        Me.Inizio.AcceptsReturn = True
        Me.Inizio.BackColor = System.Drawing.SystemColors.Window
        Me.Inizio.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Inizio.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Inizio.Location = New System.Drawing.Point(16, 59)
        Me.Inizio.MaxLength = 0
        Me.Inizio.Name = "Inizio"
        Me.Inizio.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Inizio.Size = New System.Drawing.Size(73, 20)
        Me.Inizio.TabIndex = 0
        '
        'Fine
        '
        Me.Fine.AcceptsReturn = True
        Me.Fine.BackColor = System.Drawing.SystemColors.Window
        Me.Fine.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Fine.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Fine.Location = New System.Drawing.Point(96, 59)
        Me.Fine.MaxLength = 0
        Me.Fine.Name = "Fine"
        Me.Fine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Fine.Size = New System.Drawing.Size(73, 20)
        Me.Fine.TabIndex = 1
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(5, 428)
        Me.ProgressBar1.Maximum = 10000
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(650, 10)
        Me.ProgressBar1.TabIndex = 11
        Me.ProgressBar1.Visible = False
        '
        'DataGrid1
        '
        Me.DataGrid1.AllowUserToAddRows = False
        Me.DataGrid1.AllowUserToDeleteRows = False
        Me.DataGrid1.AllowUserToOrderColumns = True
        Me.DataGrid1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGrid1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DataGrid1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGrid1.Location = New System.Drawing.Point(5, 164)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.ReadOnly = True
        Me.DataGrid1.RowHeadersWidth = 20
        Me.DataGrid1.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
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
        Me.DataGrid1.Size = New System.Drawing.Size(650, 258)
        Me.DataGrid1.StandardTab = True
        Me.DataGrid1.TabIndex = 12
        Me.DataGrid1.TabStop = False
        Me.DataGrid1.VirtualMode = True
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.Command1)
        Me.Frame1.Controls.Add(Me.Command35)
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(343, 85)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(312, 73)
        Me.Frame1.TabIndex = 4
        Me.Frame1.TabStop = False
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
        Me.Command1.Location = New System.Drawing.Point(16, 16)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(139, 49)
        Me.Command1.TabIndex = 10
        Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command1.UseVisualStyleBackColor = False
        '
        'Command35
        '
        Me.Command35.BackColor = System.Drawing.SystemColors.Control
        Me.Command35.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command35.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command35.Image = CType(resources.GetObject("Command35.Image"), System.Drawing.Image)
        Me.Command35.Location = New System.Drawing.Point(177, 16)
        Me.Command35.Name = "Command35"
        Me.Command35.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command35.Size = New System.Drawing.Size(119, 49)
        Me.Command35.TabIndex = 9
        Me.Command35.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command35.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(370, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(152, 14)
        Me.Label2.TabIndex = 15
        Me.Label2.Text = "Column Number for Rate"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(210, 42)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(144, 14)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "Column Number for Iso"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(16, 41)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(73, 15)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "From"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(96, 41)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(73, 15)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "To"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label25
        '
        Me.Label25.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label25.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.ForeColor = System.Drawing.Color.White
        Me.Label25.Location = New System.Drawing.Point(-95, 0)
        Me.Label25.Name = "Label25"
        Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label25.Size = New System.Drawing.Size(850, 26)
        Me.Label25.TabIndex = 6
        Me.Label25.Text = "Monthly InforEuro"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'DiffCambiInfoEuroImportaCsv
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(661, 445)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Tasso)
        Me.Controls.Add(Me.DataGrid1)
        Me.Controls.Add(Me.Valuta)
        Me.Controls.Add(Me.CTasso)
        Me.Controls.Add(Me.CValuta)
        Me.Controls.Add(Me.Inizio)
        Me.Controls.Add(Me.Fine)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label25)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.MaximizeBox = False
        Me.Name = "DiffCambiInfoEuroImportaCsv"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents ShowAllLabel As System.Windows.Forms.ToolStripStatusLabel = New System.Windows.Forms.ToolStripStatusLabel("Show &All")
#End Region
End Class
