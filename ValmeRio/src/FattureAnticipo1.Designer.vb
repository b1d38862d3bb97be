<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class FattureAnticipo1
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
	Public WithEvents Elenco As New System.Data.DataTable
	Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents Data As System.Windows.Forms.TextBox
	Public WithEvents TotaleDistinta As System.Windows.Forms.TextBox
	Public WithEvents Command4 As System.Windows.Forms.Button
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents ImportoEmissione As System.Windows.Forms.TextBox
	Public WithEvents DataCombo1 As System.Windows.Forms.ComboBox
	Public WithEvents lblLabels1 As System.Windows.Forms.Label
	Public WithEvents lblLabels0 As System.Windows.Forms.Label
	Public WithEvents lblLabels3 As System.Windows.Forms.Label
	Public WithEvents lblLabels2 As System.Windows.Forms.Label
	Public WithEvents Label21 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FattureAnticipo1))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Frame2 = New System.Windows.Forms.GroupBox()
		Me.DataGrid1 = New System.Windows.Forms.DataGridView()
		Me.Data = New System.Windows.Forms.TextBox()
		Me.TotaleDistinta = New System.Windows.Forms.TextBox()
		Me.Command4 = New System.Windows.Forms.Button()
		Me.Command2 = New System.Windows.Forms.Button()
		Me.ImportoEmissione = New System.Windows.Forms.TextBox()
		Me.DataCombo1 = New System.Windows.Forms.ComboBox()
		Me.lblLabels1 = New System.Windows.Forms.Label()
		Me.lblLabels0 = New System.Windows.Forms.Label()
		Me.lblLabels3 = New System.Windows.Forms.Label()
		Me.lblLabels2 = New System.Windows.Forms.Label()
		Me.Label21 = New System.Windows.Forms.Label()
		Me.Frame2.SuspendLayout()
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'Frame2
		'
		Me.Frame2.BackColor = System.Drawing.SystemColors.Control
		Me.Frame2.Controls.Add(Me.DataGrid1)
		Me.Frame2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Frame2.Location = New System.Drawing.Point(4, 32)
		Me.Frame2.Name = "Frame2"
		Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame2.Size = New System.Drawing.Size(817, 513)
		Me.Frame2.TabIndex = 8
		Me.Frame2.TabStop = False
		'
		'DataGrid1
		'
		Me.DataGrid1.AllowUserToAddRows = False
		Me.DataGrid1.AllowUserToDeleteRows = False
		Me.DataGrid1.AllowUserToOrderColumns = True
		Me.DataGrid1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.DataGrid1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.Single
		Me.DataGrid1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
		Me.DataGrid1.Location = New System.Drawing.Point(8, 16)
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
		Me.DataGrid1.Size = New System.Drawing.Size(801, 489)
		Me.DataGrid1.StandardTab = True
		Me.DataGrid1.TabIndex = 9
		Me.DataGrid1.TabStop = False
		Me.DataGrid1.VirtualMode = True
		'
		'Data
		'
		Me.Data.AcceptsReturn = True
		Me.Data.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.Data.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Data.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Data.Location = New System.Drawing.Point(64, 598)
		Me.Data.MaxLength = 0
		Me.Data.Name = "Data"
		Me.Data.ReadOnly = True
		Me.Data.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Data.Size = New System.Drawing.Size(65, 20)
		Me.Data.TabIndex = 7
		Me.Data.TabStop = False
		Me.Data.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'TotaleDistinta
		'
		Me.TotaleDistinta.AcceptsReturn = True
		Me.TotaleDistinta.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.TotaleDistinta.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TotaleDistinta.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TotaleDistinta.Location = New System.Drawing.Point(480, 598)
		Me.TotaleDistinta.MaxLength = 0
		Me.TotaleDistinta.Name = "TotaleDistinta"
		Me.TotaleDistinta.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TotaleDistinta.Size = New System.Drawing.Size(89, 20)
		Me.TotaleDistinta.TabIndex = 5
		Me.TotaleDistinta.TabStop = False
		Me.TotaleDistinta.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Command4
		'
		Me.Command4.BackColor = System.Drawing.SystemColors.Control
		Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
		Me.Command4.Location = New System.Drawing.Point(722, 552)
		Me.Command4.Name = "Command4"
		Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command4.Size = New System.Drawing.Size(89, 65)
		Me.Command4.TabIndex = 4
		Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command4.UseVisualStyleBackColor = False
		'
		'Command2
		'
		Me.Command2.BackColor = System.Drawing.SystemColors.Control
		Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
		Me.Command2.Location = New System.Drawing.Point(632, 552)
		Me.Command2.Name = "Command2"
		Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command2.Size = New System.Drawing.Size(89, 65)
		Me.Command2.TabIndex = 3
		Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command2.UseVisualStyleBackColor = False
		'
		'ImportoEmissione
		'
		Me.ImportoEmissione.AcceptsReturn = True
		Me.ImportoEmissione.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.ImportoEmissione.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.ImportoEmissione.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ImportoEmissione.Location = New System.Drawing.Point(280, 598)
		Me.ImportoEmissione.MaxLength = 0
		Me.ImportoEmissione.Name = "ImportoEmissione"
		Me.ImportoEmissione.ReadOnly = True
		Me.ImportoEmissione.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ImportoEmissione.Size = New System.Drawing.Size(89, 20)
		Me.ImportoEmissione.TabIndex = 2
		Me.ImportoEmissione.TabStop = False
		Me.ImportoEmissione.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'DataCombo1
		'
		Me.DataCombo1.FormattingEnabled = True
		Me.DataCombo1.Location = New System.Drawing.Point(102, 552)
		Me.DataCombo1.Name = "DataCombo1"
		Me.DataCombo1.Size = New System.Drawing.Size(400, 21)
		Me.DataCombo1.TabIndex = 12
		'
		'lblLabels1
		'
		Me.lblLabels1.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels1.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels1.Location = New System.Drawing.Point(4, 554)
		Me.lblLabels1.Name = "lblLabels1"
		Me.lblLabels1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels1.Size = New System.Drawing.Size(121, 17)
		Me.lblLabels1.TabIndex = 11
		Me.lblLabels1.Text = "Account"
		Me.lblLabels1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lblLabels0
		'
		Me.lblLabels0.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels0.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels0.Location = New System.Drawing.Point(4, 600)
		Me.lblLabels0.Name = "lblLabels0"
		Me.lblLabels0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels0.Size = New System.Drawing.Size(121, 17)
		Me.lblLabels0.TabIndex = 10
		Me.lblLabels0.Text = "Due Date"
		Me.lblLabels0.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'lblLabels3
		'
		Me.lblLabels3.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels3.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels3.Location = New System.Drawing.Point(384, 600)
		Me.lblLabels3.Name = "lblLabels3"
		Me.lblLabels3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels3.Size = New System.Drawing.Size(97, 17)
		Me.lblLabels3.TabIndex = 6
		Me.lblLabels3.Text = "Total List"
		Me.lblLabels3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'lblLabels2
		'
		Me.lblLabels2.BackColor = System.Drawing.SystemColors.Control
		Me.lblLabels2.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblLabels2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblLabels2.Location = New System.Drawing.Point(136, 600)
		Me.lblLabels2.Name = "lblLabels2"
		Me.lblLabels2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblLabels2.Size = New System.Drawing.Size(145, 17)
		Me.lblLabels2.TabIndex = 1
		Me.lblLabels2.Text = "Disposal amount"
		Me.lblLabels2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label21
		'
		Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label21.ForeColor = System.Drawing.Color.White
		Me.Label21.Location = New System.Drawing.Point(-103, 0)
		Me.Label21.Name = "Label21"
		Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label21.Size = New System.Drawing.Size(1031, 25)
		Me.Label21.TabIndex = 0
		Me.Label21.Text = "Installments"
		Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'FattureAnticipo1
		'
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(825, 624)
		Me.Controls.Add(Me.Frame2)
		Me.Controls.Add(Me.Data)
		Me.Controls.Add(Me.TotaleDistinta)
		Me.Controls.Add(Me.Command4)
		Me.Controls.Add(Me.Command2)
		Me.Controls.Add(Me.ImportoEmissione)
		Me.Controls.Add(Me.DataCombo1)
		Me.Controls.Add(Me.lblLabels1)
		Me.Controls.Add(Me.lblLabels0)
		Me.Controls.Add(Me.lblLabels3)
		Me.Controls.Add(Me.lblLabels2)
		Me.Controls.Add(Me.Label21)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(3, 22)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "FattureAnticipo1"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Frame2.ResumeLayout(False)
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
End Class
