<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CespitiTender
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
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents tipo As System.Windows.Forms.TextBox
    Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Minimo As System.Windows.Forms.TextBox
    Public WithEvents Massimo As System.Windows.Forms.TextBox
    Public WithEvents DCTipoAcq As System.Windows.Forms.ComboBox
    Public WithEvents DCFinanziatore As System.Windows.Forms.ComboBox
    Public WithEvents Elenco As New DataTable
    Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label21 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CespitiTender))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.Command2 = New System.Windows.Forms.Button()
        Me.tipo = New System.Windows.Forms.TextBox()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Minimo = New System.Windows.Forms.TextBox()
        Me.Massimo = New System.Windows.Forms.TextBox()
        Me.DCTipoAcq = New System.Windows.Forms.ComboBox()
        Me.DCFinanziatore = New System.Windows.Forms.ComboBox()
        Me.DataGrid1 = New System.Windows.Forms.DataGridView()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Location = New System.Drawing.Point(608, 49)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(81, 49)
        Me.Command2.TabIndex = 13
        Me.Command2.Text = "DOUBLE SERIES"
        Me.Command2.UseVisualStyleBackColor = False
        '
        'tipo
        '
        Me.tipo.AcceptsReturn = True
        Me.tipo.BackColor = System.Drawing.SystemColors.Window
        Me.tipo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.tipo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.tipo.Location = New System.Drawing.Point(8, 55)
        Me.tipo.MaxLength = 60
        Me.tipo.Name = "tipo"
        Me.tipo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.tipo.Size = New System.Drawing.Size(394, 20)
        Me.tipo.TabIndex = 2
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
        Me.Command4.Location = New System.Drawing.Point(699, 49)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(81, 49)
        Me.Command4.TabIndex = 7
        Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command4.UseVisualStyleBackColor = False
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
        Me.Command1.Location = New System.Drawing.Point(517, 49)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(81, 49)
        Me.Command1.TabIndex = 6
        Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command1.UseVisualStyleBackColor = False
        '
        'Minimo
        '
        Me.Minimo.AcceptsReturn = True
        Me.Minimo.BackColor = System.Drawing.SystemColors.Window
        Me.Minimo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Minimo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Minimo.Location = New System.Drawing.Point(174, 78)
        Me.Minimo.MaxLength = 60
        Me.Minimo.Name = "Minimo"
        Me.Minimo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Minimo.Size = New System.Drawing.Size(126, 20)
        Me.Minimo.TabIndex = 3
        Me.Minimo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Massimo
        '
        Me.Massimo.AcceptsReturn = True
        Me.Massimo.BackColor = System.Drawing.SystemColors.Window
        Me.Massimo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Massimo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Massimo.Location = New System.Drawing.Point(330, 78)
        Me.Massimo.MaxLength = 60
        Me.Massimo.Name = "Massimo"
        Me.Massimo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Massimo.Size = New System.Drawing.Size(126, 20)
        Me.Massimo.TabIndex = 4
        Me.Massimo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DCTipoAcq
        '
        Me.DCTipoAcq.FormattingEnabled = True
        Me.DCTipoAcq.Location = New System.Drawing.Point(289, 30)
        Me.DCTipoAcq.Name = "DCTipoAcq"
        Me.DCTipoAcq.Size = New System.Drawing.Size(113, 21)
        Me.DCTipoAcq.TabIndex = 1
        '
        'DCFinanziatore
        '
        Me.DCFinanziatore.FormattingEnabled = True
        Me.DCFinanziatore.Location = New System.Drawing.Point(97, 30)
        Me.DCFinanziatore.Name = "DCFinanziatore"
        Me.DCFinanziatore.Size = New System.Drawing.Size(143, 21)
        Me.DCFinanziatore.TabIndex = 0
        '
        'DataGrid1
        '
        Me.DataGrid1.AllowUserToAddRows = False
        Me.DataGrid1.AllowUserToDeleteRows = False
        Me.DataGrid1.AllowUserToOrderColumns = True
        Me.DataGrid1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGrid1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DataGrid1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGrid1.Location = New System.Drawing.Point(3, 104)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.ReadOnly = True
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
        Me.DataGrid1.Size = New System.Drawing.Size(780, 409)
        Me.DataGrid1.StandardTab = True
        Me.DataGrid1.TabIndex = 12
        Me.DataGrid1.TabStop = False
        Me.DataGrid1.VirtualMode = True
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.SystemColors.Control
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label14.Location = New System.Drawing.Point(8, 32)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(92, 17)
        Me.Label14.TabIndex = 11
        Me.Label14.Text = "Donor"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(246, 32)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(37, 17)
        Me.Label2.TabIndex = 10
        Me.Label2.Text = "Kind of purchase"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(8, 80)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(166, 17)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Amount in Euro between"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(300, 80)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(30, 17)
        Me.Label1.TabIndex = 8
        Me.Label1.Text = "And"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(-39, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(864, 26)
        Me.Label21.TabIndex = 5
        Me.Label21.Text = "Fixed Assets - Purchase Procedure"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CespitiTender
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(787, 515)
        Me.Controls.Add(Me.Command2)
        Me.Controls.Add(Me.tipo)
        Me.Controls.Add(Me.Command4)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.Minimo)
        Me.Controls.Add(Me.Massimo)
        Me.Controls.Add(Me.DCTipoAcq)
        Me.Controls.Add(Me.DCFinanziatore)
        Me.Controls.Add(Me.DataGrid1)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label21)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(3, 22)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CespitiTender"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
