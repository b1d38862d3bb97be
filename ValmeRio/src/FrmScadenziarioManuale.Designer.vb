<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmScadenziarioManuale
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
	Public WithEvents TotaleScadFornitore As System.Windows.Forms.TextBox
	Public WithEvents TotaleScadCliente As System.Windows.Forms.TextBox
	Public WithEvents Option1 As System.Windows.Forms.RadioButton
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents DataGrid2 As System.Windows.Forms.DataGridView
	Public WithEvents Frame4 As System.Windows.Forms.GroupBox
	Public WithEvents Label11 As System.Windows.Forms.Label
	Public WithEvents Label10 As System.Windows.Forms.Label
	Public WithEvents Label21 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmScadenziarioManuale))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Command1 = New System.Windows.Forms.Button()
		Me.Command2 = New System.Windows.Forms.Button()
		Me.TotaleScadFornitore = New System.Windows.Forms.TextBox()
		Me.TotaleScadCliente = New System.Windows.Forms.TextBox()
		Me.Option1 = New System.Windows.Forms.RadioButton()
		Me.Frame4 = New System.Windows.Forms.GroupBox()
		Me.DataGrid2 = New System.Windows.Forms.DataGridView()
		Me.Label11 = New System.Windows.Forms.Label()
		Me.Label10 = New System.Windows.Forms.Label()
		Me.Label21 = New System.Windows.Forms.Label()
		Me.Frame4.SuspendLayout()
		CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'Command1
		'
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
		Me.Command1.Location = New System.Drawing.Point(618, 440)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(113, 57)
		Me.Command1.TabIndex = 4
		Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.Command1, "Chiude le fatture in ordine di data di emissione e scadenza")
		Me.Command1.UseVisualStyleBackColor = False
		'
		'Command2
		'
		Me.Command2.BackColor = System.Drawing.SystemColors.Control
		Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
		Me.Command2.Location = New System.Drawing.Point(498, 440)
		Me.Command2.Name = "Command2"
		Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command2.Size = New System.Drawing.Size(113, 57)
		Me.Command2.TabIndex = 3
		Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.ToolTip1.SetToolTip(Me.Command2, "Chiude le fatture in ordine di data di emissione e scadenza")
		Me.Command2.UseVisualStyleBackColor = False
		Me.Command2.Visible = False
		'
		'TotaleScadFornitore
		'
		Me.TotaleScadFornitore.AcceptsReturn = True
		Me.TotaleScadFornitore.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.TotaleScadFornitore.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TotaleScadFornitore.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TotaleScadFornitore.Location = New System.Drawing.Point(220, 476)
		Me.TotaleScadFornitore.MaxLength = 0
		Me.TotaleScadFornitore.Name = "TotaleScadFornitore"
		Me.TotaleScadFornitore.ReadOnly = True
		Me.TotaleScadFornitore.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TotaleScadFornitore.Size = New System.Drawing.Size(81, 20)
		Me.TotaleScadFornitore.TabIndex = 7
		Me.TotaleScadFornitore.TabStop = False
		Me.TotaleScadFornitore.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'TotaleScadCliente
		'
		Me.TotaleScadCliente.AcceptsReturn = True
		Me.TotaleScadCliente.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.TotaleScadCliente.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TotaleScadCliente.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TotaleScadCliente.Location = New System.Drawing.Point(220, 457)
		Me.TotaleScadCliente.MaxLength = 0
		Me.TotaleScadCliente.Name = "TotaleScadCliente"
		Me.TotaleScadCliente.ReadOnly = True
		Me.TotaleScadCliente.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TotaleScadCliente.Size = New System.Drawing.Size(81, 20)
		Me.TotaleScadCliente.TabIndex = 6
		Me.TotaleScadCliente.TabStop = False
		Me.TotaleScadCliente.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Option1
		'
		Me.Option1.BackColor = System.Drawing.SystemColors.Control
		Me.Option1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Option1.ForeColor = System.Drawing.Color.Navy
		Me.Option1.Location = New System.Drawing.Point(353, 454)
		Me.Option1.Name = "Option1"
		Me.Option1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Option1.Size = New System.Drawing.Size(129, 25)
		Me.Option1.TabIndex = 5
		Me.Option1.TabStop = True
		Me.Option1.Text = "Debitors"
		Me.Option1.UseVisualStyleBackColor = False
		'
		'Frame4
		'
		Me.Frame4.BackColor = System.Drawing.SystemColors.Control
		Me.Frame4.Controls.Add(Me.DataGrid2)
		Me.Frame4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame4.Location = New System.Drawing.Point(2, 32)
		Me.Frame4.Name = "Frame4"
		Me.Frame4.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame4.Size = New System.Drawing.Size(729, 401)
		Me.Frame4.TabIndex = 1
		Me.Frame4.TabStop = False
		'
		'DataGrid2
		'
		Me.DataGrid2.AllowUserToAddRows = False
		Me.DataGrid2.AllowUserToDeleteRows = False
		Me.DataGrid2.AllowUserToOrderColumns = True
		Me.DataGrid2.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.DataGrid2.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
		Me.DataGrid2.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
		Me.DataGrid2.Location = New System.Drawing.Point(8, 16)
		Me.DataGrid2.Name = "DataGrid2"
		Me.DataGrid2.ReadOnly = True
		Me.DataGrid2.RowHeadersWidth = 20
		Me.DataGrid2.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.DataGrid2.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
		Me.DataGrid2.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.LightGray
		Me.DataGrid2.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
		Me.DataGrid2.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DataGrid2.RowTemplate.Height = 16
		Me.DataGrid2.RowTemplate.ReadOnly = True
		Me.DataGrid2.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DataGrid2.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
		Me.DataGrid2.ShowCellErrors = False
		Me.DataGrid2.ShowEditingIcon = False
		Me.DataGrid2.ShowRowErrors = False
		Me.DataGrid2.Size = New System.Drawing.Size(713, 377)
		Me.DataGrid2.StandardTab = True
		Me.DataGrid2.TabIndex = 2
		Me.DataGrid2.TabStop = False
		Me.DataGrid2.VirtualMode = True
		'
		'Label11
		'
		Me.Label11.BackColor = System.Drawing.SystemColors.Control
		Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label11.Location = New System.Drawing.Point(2, 477)
		Me.Label11.Name = "Label11"
		Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label11.Size = New System.Drawing.Size(249, 17)
		Me.Label11.TabIndex = 9
		Me.Label11.Text = "Balance Creditors"
		'
		'Label10
		'
		Me.Label10.BackColor = System.Drawing.SystemColors.Control
		Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label10.Location = New System.Drawing.Point(2, 458)
		Me.Label10.Name = "Label10"
		Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label10.Size = New System.Drawing.Size(212, 17)
		Me.Label10.TabIndex = 8
		Me.Label10.Text = "Balance Ri.Ba. Excluded"
		'
		'Label21
		'
		Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label21.ForeColor = System.Drawing.Color.White
		Me.Label21.Location = New System.Drawing.Point(-230, 0)
		Me.Label21.Name = "Label21"
		Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label21.Size = New System.Drawing.Size(1193, 25)
		Me.Label21.TabIndex = 0
		Me.Label21.Text = "Timetable Deb/Credits"
		Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'FrmScadenziarioManuale
		'
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(732, 502)
		Me.ControlBox = False
		Me.Controls.Add(Me.TotaleScadFornitore)
		Me.Controls.Add(Me.TotaleScadCliente)
		Me.Controls.Add(Me.Option1)
		Me.Controls.Add(Me.Command1)
		Me.Controls.Add(Me.Command2)
		Me.Controls.Add(Me.Frame4)
		Me.Controls.Add(Me.Label11)
		Me.Controls.Add(Me.Label10)
		Me.Controls.Add(Me.Label21)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(4, 4)
		Me.MaximizeBox = False
		Me.Name = "FrmScadenziarioManuale"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Frame4.ResumeLayout(False)
		CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

End Sub
#End Region 
End Class
