<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class ElaboraQuotaOng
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
	Public WithEvents Check1 As System.Windows.Forms.CheckBox
	Public WithEvents DataFine As System.Windows.Forms.TextBox
	Public WithEvents DataInizio As System.Windows.Forms.TextBox
	Public WithEvents Command24 As System.Windows.Forms.Button
	Public WithEvents Command3 As System.Windows.Forms.Button
	Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
	Public WithEvents Elenco As New System.Data.DataTable
	Public CommonDialog1Open As System.Windows.Forms.OpenFileDialog
	Public WithEvents Label18 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label21 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ElaboraQuotaOng))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Check1 = New System.Windows.Forms.CheckBox()
		Me.DataFine = New System.Windows.Forms.TextBox()
		Me.DataInizio = New System.Windows.Forms.TextBox()
		Me.Command24 = New System.Windows.Forms.Button()
		Me.Command3 = New System.Windows.Forms.Button()
		Me.DataGrid1 = New System.Windows.Forms.DataGridView()
		Me.CommonDialog1Open = New System.Windows.Forms.OpenFileDialog()
		Me.Label18 = New System.Windows.Forms.Label()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Label21 = New System.Windows.Forms.Label()
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		Me.Check1.BackColor = System.Drawing.SystemColors.Control
		Me.Check1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Check1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Check1.Location = New System.Drawing.Point(427, 388)
		Me.Check1.Margin = New System.Windows.Forms.Padding(4)
		Me.Check1.Name = "Check1"
		Me.Check1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Check1.Size = New System.Drawing.Size(23, 21)
		Me.Check1.TabIndex = 8
		Me.Check1.UseVisualStyleBackColor = False
		Me.DataFine.AcceptsReturn = True
		Me.DataFine.BackColor = System.Drawing.SystemColors.Window
		Me.DataFine.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.DataFine.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DataFine.Location = New System.Drawing.Point(373, 435)
		Me.DataFine.Margin = New System.Windows.Forms.Padding(4)
		Me.DataFine.MaxLength = 0
		Me.DataFine.Name = "DataFine"
		Me.DataFine.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DataFine.Size = New System.Drawing.Size(96, 20)
		Me.DataFine.TabIndex = 5
		Me.DataFine.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.DataInizio.AcceptsReturn = True
		Me.DataInizio.BackColor = System.Drawing.SystemColors.Window
		Me.DataInizio.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.DataInizio.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DataInizio.Location = New System.Drawing.Point(373, 411)
		Me.DataInizio.Margin = New System.Windows.Forms.Padding(4)
		Me.DataInizio.MaxLength = 0
		Me.DataInizio.Name = "DataInizio"
		Me.DataInizio.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DataInizio.Size = New System.Drawing.Size(96, 20)
		Me.DataInizio.TabIndex = 4
		Me.DataInizio.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.Command24.BackColor = System.Drawing.SystemColors.Control
		Me.Command24.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command24.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command24.Image = CType(resources.GetObject("Command24.Image"), System.Drawing.Image)
		Me.Command24.Location = New System.Drawing.Point(16, 386)
		Me.Command24.Margin = New System.Windows.Forms.Padding(4)
		Me.Command24.Name = "Command24"
		Me.Command24.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command24.Size = New System.Drawing.Size(225, 70)
		Me.Command24.TabIndex = 2
		Me.Command24.Text = "Export Summary"
		Me.Command24.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command24.UseVisualStyleBackColor = False
		Me.Command3.BackColor = System.Drawing.SystemColors.Control
		Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command3.Image = CType(resources.GetObject("Command3.Image"), System.Drawing.Image)
		Me.Command3.Location = New System.Drawing.Point(477, 388)
		Me.Command3.Margin = New System.Windows.Forms.Padding(4)
		Me.Command3.Name = "Command3"
		Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command3.Size = New System.Drawing.Size(225, 70)
		Me.Command3.TabIndex = 1
		Me.Command3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command3.UseVisualStyleBackColor = False
		Me.DataGrid1.AllowUserToAddRows = False
		Me.DataGrid1.AllowUserToDeleteRows = False
		Me.DataGrid1.AllowUserToOrderColumns = True
		Me.DataGrid1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.DataGrid1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
		Me.DataGrid1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
		Me.DataGrid1.Location = New System.Drawing.Point(16, 39)
		Me.DataGrid1.Margin = New System.Windows.Forms.Padding(4)
		Me.DataGrid1.Name = "DataGrid1"
		Me.DataGrid1.ReadOnly = True
		Me.DataGrid1.RowHeadersWidth = 38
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
		Me.DataGrid1.Size = New System.Drawing.Size(686, 341)
		Me.DataGrid1.StandardTab = True
		Me.DataGrid1.TabIndex = 3
		Me.DataGrid1.TabStop = False
		Me.DataGrid1.VirtualMode = True
		Me.Label18.BackColor = System.Drawing.SystemColors.Control
		Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label18.Location = New System.Drawing.Point(267, 391)
		Me.Label18.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label18.Name = "Label18"
		Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label18.Size = New System.Drawing.Size(151, 15)
		Me.Label18.TabIndex = 9
		Me.Label18.Text = "Use Summary Date"
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label2.Location = New System.Drawing.Point(267, 438)
		Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(87, 15)
		Me.Label2.TabIndex = 7
		Me.Label2.Text = "End date"
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label1.Location = New System.Drawing.Point(267, 414)
		Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(97, 15)
		Me.Label1.TabIndex = 6
		Me.Label1.Text = "Start Date"
		Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label21.ForeColor = System.Drawing.Color.White
		Me.Label21.Location = New System.Drawing.Point(-306, 0)
		Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label21.Name = "Label21"
		Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label21.Size = New System.Drawing.Size(1320, 31)
		Me.Label21.TabIndex = 0
		Me.Label21.Text = "Process NGOs Quote"
		Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(709, 468)
		Me.Controls.Add(Me.Check1)
		Me.Controls.Add(Me.DataFine)
		Me.Controls.Add(Me.DataInizio)
		Me.Controls.Add(Me.Command24)
		Me.Controls.Add(Me.Command3)
		Me.Controls.Add(Me.DataGrid1)
		Me.Controls.Add(Me.Label18)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.Label21)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(4, 23)
		Me.Margin = New System.Windows.Forms.Padding(4)
		Me.MaximizeBox = False
		Me.Name = "ElaboraQuotaOng"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()
	End Sub
#End Region 
End Class
