<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ContabilizzaPdSedeMe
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
	Public WithEvents txtFileOrigine As System.Windows.Forms.TextBox
	Public WithEvents Command4 As System.Windows.Forms.Button
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents NumRighe As System.Windows.Forms.TextBox
	Public CommonDialog1Open As System.Windows.Forms.OpenFileDialog
	Public CommonDialog1Save As System.Windows.Forms.SaveFileDialog
	Public WithEvents DataGrid2 As System.Windows.Forms.DataGridView
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label21 As System.Windows.Forms.Label
	Public WithEvents Label12 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ContabilizzaPdSedeMe))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.txtFileOrigine = New System.Windows.Forms.TextBox
		Me.Frame2 = New System.Windows.Forms.GroupBox
		Me.Command4 = New System.Windows.Forms.Button
		Me.Command1 = New System.Windows.Forms.Button
		Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
		Me.NumRighe = New System.Windows.Forms.TextBox
		Me.CommonDialog1Open = New System.Windows.Forms.OpenFileDialog
		Me.CommonDialog1Save = New System.Windows.Forms.SaveFileDialog
		Me.DataGrid2 = New System.Windows.Forms.DataGridView
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label21 = New System.Windows.Forms.Label
		Me.Label12 = New System.Windows.Forms.Label
		Me.Frame2.SuspendLayout()
		CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		Me.txtFileOrigine.AcceptsReturn = True
		Me.txtFileOrigine.BackColor = System.Drawing.Color.Red
		Me.txtFileOrigine.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtFileOrigine.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtFileOrigine.Location = New System.Drawing.Point(110, 10)
		Me.txtFileOrigine.MaxLength = 0
		Me.txtFileOrigine.Name = "txtFileOrigine"
		Me.txtFileOrigine.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtFileOrigine.Size = New System.Drawing.Size(202, 24)
		Me.txtFileOrigine.TabIndex = 5
		Me.txtFileOrigine.Visible = False
		Me.Frame2.BackColor = System.Drawing.SystemColors.Control
		Me.Frame2.Controls.Add(Me.Command4)
		Me.Frame2.Controls.Add(Me.Command1)
		Me.Frame2.Controls.Add(Me.ProgressBar1)
		Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame2.Location = New System.Drawing.Point(5, 810)
		Me.Frame2.Name = "Frame2"
		Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame2.Size = New System.Drawing.Size(1272, 101)
		Me.Frame2.TabIndex = 1
		Me.Frame2.TabStop = False
		Me.Command4.BackColor = System.Drawing.SystemColors.Control
		Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
		Me.Command4.Location = New System.Drawing.Point(1140, 20)
		Me.Command4.Name = "Command4"
		Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command4.Size = New System.Drawing.Size(122, 62)
		Me.Command4.TabIndex = 3
		Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command4.UseVisualStyleBackColor = False
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
		Me.Command1.Location = New System.Drawing.Point(1010, 20)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(122, 62)
		Me.Command1.TabIndex = 2
		Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command1.UseVisualStyleBackColor = False
		Me.ProgressBar1.Location = New System.Drawing.Point(10, 70)
		Me.ProgressBar1.Maximum = 10000
		Me.ProgressBar1.Name = "ProgressBar1"
		Me.ProgressBar1.Size = New System.Drawing.Size(731, 11)
		Me.ProgressBar1.TabIndex = 4
		Me.NumRighe.AcceptsReturn = True
		Me.NumRighe.BackColor = System.Drawing.SystemColors.Window
		Me.NumRighe.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.NumRighe.ForeColor = System.Drawing.SystemColors.WindowText
		Me.NumRighe.Location = New System.Drawing.Point(1192, 40)
		Me.NumRighe.MaxLength = 0
		Me.NumRighe.Name = "NumRighe"
		Me.NumRighe.ReadOnly = True
		Me.NumRighe.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.NumRighe.Size = New System.Drawing.Size(82, 24)
		Me.NumRighe.TabIndex = 0
		Me.NumRighe.TabStop = False
		Me.NumRighe.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.DataGrid2.AllowUserToAddRows = False
		Me.DataGrid2.AllowUserToDeleteRows = False
		Me.DataGrid2.AllowUserToOrderColumns = True
		Me.DataGrid2.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.DataGrid2.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
		Me.DataGrid2.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
		Me.DataGrid2.Location = New System.Drawing.Point(5, 80)
		Me.DataGrid2.Margin = New System.Windows.Forms.Padding(4)
		Me.DataGrid2.Name = "DataGrid2"
		Me.DataGrid2.ReadOnly = True
		Me.DataGrid2.RowHeadersWidth = 20
		Me.DataGrid2.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.DataGrid2.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
		Me.DataGrid2.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.LightGray
		Me.DataGrid2.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
		Me.DataGrid2.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DataGrid2.RowTemplate.Height = 18
		Me.DataGrid2.RowTemplate.ReadOnly = True
		Me.DataGrid2.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DataGrid2.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
		Me.DataGrid2.ShowCellErrors = False
		Me.DataGrid2.ShowEditingIcon = False
		Me.DataGrid2.ShowRowErrors = False
		Me.DataGrid2.Size = New System.Drawing.Size(1271, 721)
		Me.DataGrid2.StandardTab = True
		Me.DataGrid2.TabIndex = 6
		Me.DataGrid2.TabStop = False
		Me.DataGrid2.VirtualMode = True
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.Color.FromARGB(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label2.Location = New System.Drawing.Point(0, 10)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(162, 24)
		Me.Label2.TabIndex = 10
		Me.Label2.Text = "Local XLS file"
		Me.Label2.Visible = False
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.Color.FromARGB(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label1.Location = New System.Drawing.Point(10, 123)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(92, 22)
		Me.Label1.TabIndex = 9
		Me.Label1.Text = "Contra Account"
		Me.Label21.BackColor = System.Drawing.Color.FromARGB(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label21.Font = New System.Drawing.Font("Arial", 14.4!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label21.ForeColor = System.Drawing.Color.White
		Me.Label21.Location = New System.Drawing.Point(0, 0)
		Me.Label21.Name = "Label21"
		Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label21.Size = New System.Drawing.Size(1282, 32)
		Me.Label21.TabIndex = 8
		Me.Label21.Text = "Import Pn"
		Me.Label21.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.Label12.BackColor = System.Drawing.SystemColors.Control
		Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label12.ForeColor = System.Drawing.Color.FromARGB(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label12.Location = New System.Drawing.Point(1110, 42)
		Me.Label12.Name = "Label12"
		Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label12.Size = New System.Drawing.Size(71, 21)
		Me.Label12.TabIndex = 7
		Me.Label12.Text = "Rows"
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(1280, 916)
		Me.Controls.Add(Me.txtFileOrigine)
		Me.Controls.Add(Me.Frame2)
		Me.Controls.Add(Me.NumRighe)
		Me.Controls.Add(Me.DataGrid2)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.Label21)
		Me.Controls.Add(Me.Label12)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(4, 29)
		Me.Name = "ContabilizzaPdSedeMe"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame2.ResumeLayout(False)
		CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
