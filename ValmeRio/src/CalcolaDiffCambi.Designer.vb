<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CalcolaDiffCambi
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
	Public WithEvents Datafine As System.Windows.Forms.TextBox
	Public WithEvents Datainizio As System.Windows.Forms.TextBox
	Public WithEvents Option4 As System.Windows.Forms.RadioButton
	Public WithEvents Option1 As System.Windows.Forms.RadioButton
	Public WithEvents DcProgettoL As System.Windows.Forms.ComboBox
	Public WithEvents DatafinetransEtichetta As System.Windows.Forms.Label
	Public WithEvents DatainiziotransEtichetta As System.Windows.Forms.Label
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents Idprogetto As System.Windows.Forms.TextBox
	Public WithEvents DCCommand1 As System.Windows.Forms.Button
	Public WithEvents Command4 As System.Windows.Forms.Button
	Public CommonDialog1Open As System.Windows.Forms.OpenFileDialog
	Public WithEvents DCDataGrid1 As System.Windows.Forms.DataGridView
	Public WithEvents Elenco As New DataTable
	Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	Public WithEvents Label21 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CalcolaDiffCambi))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Frame1 = New System.Windows.Forms.GroupBox()
		Me.Datafine = New System.Windows.Forms.TextBox()
		Me.Datainizio = New System.Windows.Forms.TextBox()
		Me.Option4 = New System.Windows.Forms.RadioButton()
		Me.Option1 = New System.Windows.Forms.RadioButton()
		Me.DcProgettoL = New System.Windows.Forms.ComboBox()
		Me.DatafinetransEtichetta = New System.Windows.Forms.Label()
		Me.DatainiziotransEtichetta = New System.Windows.Forms.Label()
		Me.Label9 = New System.Windows.Forms.Label()
		Me.Idprogetto = New System.Windows.Forms.TextBox()
		Me.DCCommand1 = New System.Windows.Forms.Button()
		Me.Command4 = New System.Windows.Forms.Button()
		Me.CommonDialog1Open = New System.Windows.Forms.OpenFileDialog()
		Me.DCDataGrid1 = New System.Windows.Forms.DataGridView()
		Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
		Me.Label21 = New System.Windows.Forms.Label()
		Me.Frame1.SuspendLayout()
		CType(Me.DCDataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'Frame1
		'
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me.Datafine)
		Me.Frame1.Controls.Add(Me.Datainizio)
		Me.Frame1.Controls.Add(Me.Option4)
		Me.Frame1.Controls.Add(Me.Option1)
		Me.Frame1.Controls.Add(Me.DcProgettoL)
		Me.Frame1.Controls.Add(Me.DatafinetransEtichetta)
		Me.Frame1.Controls.Add(Me.DatainiziotransEtichetta)
		Me.Frame1.Controls.Add(Me.Label9)
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(9, 30)
		Me.Frame1.Margin = New System.Windows.Forms.Padding(4)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(513, 117)
		Me.Frame1.TabIndex = 0
		Me.Frame1.TabStop = False
		'
		'Datafine
		'
		Me.Datafine.AcceptsReturn = True
		Me.Datafine.BackColor = System.Drawing.Color.White
		Me.Datafine.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Datafine.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Datafine.Location = New System.Drawing.Point(232, 19)
		Me.Datafine.Margin = New System.Windows.Forms.Padding(4)
		Me.Datafine.MaxLength = 0
		Me.Datafine.Name = "Datafine"
		Me.Datafine.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Datafine.Size = New System.Drawing.Size(85, 20)
		Me.Datafine.TabIndex = 2
		Me.Datafine.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'Datainizio
		'
		Me.Datainizio.AcceptsReturn = True
		Me.Datainizio.BackColor = System.Drawing.Color.White
		Me.Datainizio.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Datainizio.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Datainizio.Location = New System.Drawing.Point(85, 19)
		Me.Datainizio.Margin = New System.Windows.Forms.Padding(4)
		Me.Datainizio.MaxLength = 0
		Me.Datainizio.Name = "Datainizio"
		Me.Datainizio.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Datainizio.Size = New System.Drawing.Size(85, 20)
		Me.Datainizio.TabIndex = 1
		Me.Datainizio.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'Option4
		'
		Me.Option4.BackColor = System.Drawing.SystemColors.Control
		Me.Option4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Option4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Option4.Location = New System.Drawing.Point(299, 85)
		Me.Option4.Margin = New System.Windows.Forms.Padding(4)
		Me.Option4.Name = "Option4"
		Me.Option4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Option4.Size = New System.Drawing.Size(171, 28)
		Me.Option4.TabIndex = 5
		Me.Option4.TabStop = True
		Me.Option4.Text = "Official Exchange Rate"
		Me.Option4.UseVisualStyleBackColor = False
		'
		'Option1
		'
		Me.Option1.BackColor = System.Drawing.SystemColors.Control
		Me.Option1.Checked = True
		Me.Option1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Option1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Option1.Location = New System.Drawing.Point(85, 85)
		Me.Option1.Margin = New System.Windows.Forms.Padding(4)
		Me.Option1.Name = "Option1"
		Me.Option1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Option1.Size = New System.Drawing.Size(117, 28)
		Me.Option1.TabIndex = 4
		Me.Option1.TabStop = True
		Me.Option1.Text = "InforEuro"
		Me.Option1.UseVisualStyleBackColor = False
		'
		'DcProgettoL
		'
		Me.DcProgettoL.FormattingEnabled = True
		Me.DcProgettoL.Location = New System.Drawing.Point(85, 53)
		Me.DcProgettoL.Margin = New System.Windows.Forms.Padding(4)
		Me.DcProgettoL.Name = "DcProgettoL"
		Me.DcProgettoL.Size = New System.Drawing.Size(410, 21)
		Me.DcProgettoL.TabIndex = 3
		'
		'DatafinetransEtichetta
		'
		Me.DatafinetransEtichetta.BackColor = System.Drawing.SystemColors.Control
		Me.DatafinetransEtichetta.Cursor = System.Windows.Forms.Cursors.Default
		Me.DatafinetransEtichetta.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.DatafinetransEtichetta.Location = New System.Drawing.Point(181, 21)
		Me.DatafinetransEtichetta.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.DatafinetransEtichetta.Name = "DatafinetransEtichetta"
		Me.DatafinetransEtichetta.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DatafinetransEtichetta.Size = New System.Drawing.Size(43, 17)
		Me.DatafinetransEtichetta.TabIndex = 13
		Me.DatafinetransEtichetta.Text = "To"
		Me.DatafinetransEtichetta.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'DatainiziotransEtichetta
		'
		Me.DatainiziotransEtichetta.AutoSize = True
		Me.DatainiziotransEtichetta.BackColor = System.Drawing.SystemColors.Control
		Me.DatainiziotransEtichetta.Cursor = System.Windows.Forms.Cursors.Default
		Me.DatainiziotransEtichetta.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.DatainiziotransEtichetta.Location = New System.Drawing.Point(11, 23)
		Me.DatainiziotransEtichetta.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.DatainiziotransEtichetta.Name = "DatainiziotransEtichetta"
		Me.DatainiziotransEtichetta.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DatainiziotransEtichetta.Size = New System.Drawing.Size(30, 13)
		Me.DatainiziotransEtichetta.TabIndex = 12
		Me.DatainiziotransEtichetta.Text = "From"
		Me.DatainiziotransEtichetta.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label9
		'
		Me.Label9.BackColor = System.Drawing.SystemColors.Control
		Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label9.Location = New System.Drawing.Point(11, 56)
		Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label9.Name = "Label9"
		Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label9.Size = New System.Drawing.Size(87, 21)
		Me.Label9.TabIndex = 11
		Me.Label9.Text = "Project"
		'
		'Idprogetto
		'
		Me.Idprogetto.AcceptsReturn = True
		Me.Idprogetto.BackColor = System.Drawing.Color.Red
		Me.Idprogetto.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Idprogetto.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Idprogetto.Location = New System.Drawing.Point(21, 0)
		Me.Idprogetto.Margin = New System.Windows.Forms.Padding(4)
		Me.Idprogetto.MaxLength = 0
		Me.Idprogetto.Name = "Idprogetto"
		Me.Idprogetto.ReadOnly = True
		Me.Idprogetto.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Idprogetto.Size = New System.Drawing.Size(96, 20)
		Me.Idprogetto.TabIndex = 6
		Me.Idprogetto.Visible = False
		'
		'DCCommand1
		'
		Me.DCCommand1.BackColor = System.Drawing.SystemColors.Control
		Me.DCCommand1.Cursor = System.Windows.Forms.Cursors.Default
		Me.DCCommand1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.DCCommand1.Image = CType(resources.GetObject("DCCommand1.Image"), System.Drawing.Image)
		Me.DCCommand1.Location = New System.Drawing.Point(181, 226)
		Me.DCCommand1.Margin = New System.Windows.Forms.Padding(4)
		Me.DCCommand1.Name = "DCCommand1"
		Me.DCCommand1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DCCommand1.Size = New System.Drawing.Size(161, 70)
		Me.DCCommand1.TabIndex = 5
		Me.DCCommand1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.DCCommand1.UseVisualStyleBackColor = False
		'
		'Command4
		'
		Me.Command4.BackColor = System.Drawing.SystemColors.Control
		Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
		Me.Command4.Location = New System.Drawing.Point(361, 226)
		Me.Command4.Margin = New System.Windows.Forms.Padding(4)
		Me.Command4.Name = "Command4"
		Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command4.Size = New System.Drawing.Size(161, 70)
		Me.Command4.TabIndex = 4
		Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command4.UseVisualStyleBackColor = False
		'
		'DCDataGrid1
		'
		Me.DCDataGrid1.AllowUserToAddRows = False
		Me.DCDataGrid1.AllowUserToDeleteRows = False
		Me.DCDataGrid1.AllowUserToOrderColumns = True
		Me.DCDataGrid1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.DCDataGrid1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.Single
		Me.DCDataGrid1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
		Me.DCDataGrid1.Location = New System.Drawing.Point(11, 177)
		Me.DCDataGrid1.Margin = New System.Windows.Forms.Padding(4)
		Me.DCDataGrid1.Name = "DCDataGrid1"
		Me.DCDataGrid1.ReadOnly = True
		Me.DCDataGrid1.RowHeadersWidth = 20
		Me.DCDataGrid1.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.DCDataGrid1.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
		Me.DCDataGrid1.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.LightGray
		Me.DCDataGrid1.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
		Me.DCDataGrid1.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DCDataGrid1.RowTemplate.Height = 18
		Me.DCDataGrid1.RowTemplate.ReadOnly = True
		Me.DCDataGrid1.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DCDataGrid1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
		Me.DCDataGrid1.ShowCellErrors = False
		Me.DCDataGrid1.ShowEditingIcon = False
		Me.DCDataGrid1.ShowRowErrors = False
		Me.DCDataGrid1.Size = New System.Drawing.Size(161, 119)
		Me.DCDataGrid1.StandardTab = True
		Me.DCDataGrid1.TabIndex = 7
		Me.DCDataGrid1.TabStop = False
		Me.DCDataGrid1.VirtualMode = True
		'
		'ProgressBar1
		'
		Me.ProgressBar1.Location = New System.Drawing.Point(11, 155)
		Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(4)
		Me.ProgressBar1.Maximum = 10000
		Me.ProgressBar1.Name = "ProgressBar1"
		Me.ProgressBar1.Size = New System.Drawing.Size(511, 9)
		Me.ProgressBar1.TabIndex = 14
		'
		'Label21
		'
		Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label21.ForeColor = System.Drawing.Color.White
		Me.Label21.Location = New System.Drawing.Point(-131, 0)
		Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label21.Name = "Label21"
		Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label21.Size = New System.Drawing.Size(791, 29)
		Me.Label21.TabIndex = 3
		Me.Label21.Text = "Calculate Exchange Diff."
		Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'CalcolaDiffCambi
		'
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(528, 304)
		Me.Controls.Add(Me.Frame1)
		Me.Controls.Add(Me.Idprogetto)
		Me.Controls.Add(Me.DCCommand1)
		Me.Controls.Add(Me.Command4)
		Me.Controls.Add(Me.DCDataGrid1)
		Me.Controls.Add(Me.ProgressBar1)
		Me.Controls.Add(Me.Label21)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(4, 23)
		Me.Margin = New System.Windows.Forms.Padding(4)
		Me.MaximizeBox = False
		Me.Name = "CalcolaDiffCambi"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Compute Exchange Differences"
		Me.Frame1.ResumeLayout(False)
		Me.Frame1.PerformLayout()
		CType(Me.DCDataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
End Class
