<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CambiDiretti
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
	Public WithEvents Check2 As System.Windows.Forms.CheckBox
	Public WithEvents Option51 As System.Windows.Forms.RadioButton
	Public WithEvents Option50 As System.Windows.Forms.RadioButton
	Public WithEvents Command3 As System.Windows.Forms.Button
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents Command35 As System.Windows.Forms.Button
	Public WithEvents Command6 As System.Windows.Forms.Button
	Public WithEvents TassoCalcolato As System.Windows.Forms.TextBox
	Public WithEvents Tasso As System.Windows.Forms.TextBox
	Public WithEvents Fine As System.Windows.Forms.TextBox
	Public WithEvents Inizio As System.Windows.Forms.TextBox
	Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	Public WithEvents DCValute As System.Windows.Forms.ComboBox
	Public WithEvents DcProgettoL2 As System.Windows.Forms.ComboBox
	Public WithEvents Label23 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Frame3 As System.Windows.Forms.GroupBox
	Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents Elenco As New DataTable
    Public CommonDialog1 As System.Windows.Forms.SaveFileDialog
	Public WithEvents Label25 As System.Windows.Forms.Label

    '------------------------------------------------------------------
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CambiDiretti))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.Frame3 = New System.Windows.Forms.GroupBox
		Me.Label6 = New System.Windows.Forms.Label
		Me.Check2 = New System.Windows.Forms.CheckBox
		Me.Option51 = New System.Windows.Forms.RadioButton
		Me.Option50 = New System.Windows.Forms.RadioButton
		Me.Command3 = New System.Windows.Forms.Button
		Me.Command2 = New System.Windows.Forms.Button
		Me.Command35 = New System.Windows.Forms.Button
		Me.Command6 = New System.Windows.Forms.Button
		Me.TassoCalcolato = New System.Windows.Forms.TextBox
		Me.Tasso = New System.Windows.Forms.TextBox
		Me.Fine = New System.Windows.Forms.TextBox
		Me.Inizio = New System.Windows.Forms.TextBox
		Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
		Me.DCValute = New System.Windows.Forms.ComboBox
		Me.DcProgettoL2 = New System.Windows.Forms.ComboBox
		Me.Label23 = New System.Windows.Forms.Label
		Me.Label5 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.Frame2 = New System.Windows.Forms.GroupBox
		Me.DataGrid1 = New System.Windows.Forms.DataGridView
		Me.CommonDialog1 = New System.Windows.Forms.SaveFileDialog
		Me.Label25 = New System.Windows.Forms.Label
		Me.Frame3.SuspendLayout()
		Me.Frame2.SuspendLayout()
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'Frame3
		'
		Me.Frame3.BackColor = System.Drawing.SystemColors.Control
		Me.Frame3.Controls.Add(Me.Label6)
		Me.Frame3.Controls.Add(Me.Check2)
		Me.Frame3.Controls.Add(Me.Option51)
		Me.Frame3.Controls.Add(Me.Option50)
		Me.Frame3.Controls.Add(Me.Command3)
		Me.Frame3.Controls.Add(Me.Command2)
		Me.Frame3.Controls.Add(Me.Command35)
		Me.Frame3.Controls.Add(Me.Command6)
		Me.Frame3.Controls.Add(Me.TassoCalcolato)
		Me.Frame3.Controls.Add(Me.Tasso)
		Me.Frame3.Controls.Add(Me.Fine)
		Me.Frame3.Controls.Add(Me.Inizio)
		Me.Frame3.Controls.Add(Me.ProgressBar1)
		Me.Frame3.Controls.Add(Me.DCValute)
		Me.Frame3.Controls.Add(Me.DcProgettoL2)
		Me.Frame3.Controls.Add(Me.Label23)
		Me.Frame3.Controls.Add(Me.Label5)
		Me.Frame3.Controls.Add(Me.Label4)
		Me.Frame3.Controls.Add(Me.Label3)
		Me.Frame3.Controls.Add(Me.Label2)
		Me.Frame3.Controls.Add(Me.Label1)
		Me.Frame3.ForeColor = System.Drawing.SystemColors.Highlight
		Me.Frame3.Location = New System.Drawing.Point(5, 44)
		Me.Frame3.Name = "Frame3"
		Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame3.Size = New System.Drawing.Size(905, 144)
		Me.Frame3.TabIndex = 0
		Me.Frame3.TabStop = False
		'
		'Label6
		'
		Me.Label6.BackColor = System.Drawing.SystemColors.Control
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label6.Location = New System.Drawing.Point(608, 13)
		Me.Label6.Name = "Label6"
		Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label6.Size = New System.Drawing.Size(82, 15)
		Me.Label6.TabIndex = 27
		Me.Label6.Text = "Fi.Fo. Rate"
		Me.Label6.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		'
		'Check2
		'
		Me.Check2.BackColor = System.Drawing.SystemColors.Control
		Me.Check2.Checked = True
		Me.Check2.CheckState = System.Windows.Forms.CheckState.Checked
		Me.Check2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Check2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Check2.Location = New System.Drawing.Point(538, 57)
		Me.Check2.Name = "Check2"
		Me.Check2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Check2.Size = New System.Drawing.Size(17, 17)
		Me.Check2.TabIndex = 26
		Me.Check2.UseVisualStyleBackColor = False
		Me.Check2.Visible = False
		'
		'Option51
		'
		Me.Option51.BackColor = System.Drawing.SystemColors.Control
		Me.Option51.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.Option51.Checked = True
		Me.Option51.Cursor = System.Windows.Forms.Cursors.Default
		Me.Option51.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Option51.Location = New System.Drawing.Point(186, 55)
		Me.Option51.Name = "Option51"
		Me.Option51.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Option51.Size = New System.Drawing.Size(147, 15)
		Me.Option51.TabIndex = 24
		Me.Option51.TabStop = True
		Me.Option51.Text = "Use Report Date"
		Me.Option51.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.Option51.UseVisualStyleBackColor = False
		'
		'Option50
		'
		Me.Option50.BackColor = System.Drawing.SystemColors.Control
		Me.Option50.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.Option50.Cursor = System.Windows.Forms.Cursors.Default
		Me.Option50.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Option50.Location = New System.Drawing.Point(4, 55)
		Me.Option50.Name = "Option50"
		Me.Option50.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Option50.Size = New System.Drawing.Size(182, 15)
		Me.Option50.TabIndex = 23
		Me.Option50.TabStop = True
		Me.Option50.Text = "Use Summary Date"
		Me.Option50.UseVisualStyleBackColor = False
		'
		'Command3
		'
		Me.Command3.BackColor = System.Drawing.SystemColors.Control
		Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command3.Image = CType(resources.GetObject("Command3.Image"), System.Drawing.Image)
		Me.Command3.Location = New System.Drawing.Point(320, 88)
		Me.Command3.Name = "Command3"
		Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command3.Size = New System.Drawing.Size(145, 50)
		Me.Command3.TabIndex = 14
		Me.Command3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command3.UseVisualStyleBackColor = False
		'
		'Command2
		'
		Me.Command2.BackColor = System.Drawing.SystemColors.Control
		Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
		Me.Command2.Location = New System.Drawing.Point(611, 88)
		Me.Command2.Name = "Command2"
		Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command2.Size = New System.Drawing.Size(145, 50)
		Me.Command2.TabIndex = 5
		Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command2.UseVisualStyleBackColor = False
		'
		'Command35
		'
		Me.Command35.BackColor = System.Drawing.SystemColors.Control
		Me.Command35.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command35.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command35.Image = CType(resources.GetObject("Command35.Image"), System.Drawing.Image)
		Me.Command35.Location = New System.Drawing.Point(756, 88)
		Me.Command35.Name = "Command35"
		Me.Command35.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command35.Size = New System.Drawing.Size(145, 50)
		Me.Command35.TabIndex = 12
		Me.Command35.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command35.UseVisualStyleBackColor = False
		'
		'Command6
		'
		Me.Command6.BackColor = System.Drawing.SystemColors.Control
		Me.Command6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command6.Image = CType(resources.GetObject("Command6.Image"), System.Drawing.Image)
		Me.Command6.Location = New System.Drawing.Point(466, 88)
		Me.Command6.Name = "Command6"
		Me.Command6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command6.Size = New System.Drawing.Size(145, 50)
		Me.Command6.TabIndex = 11
		Me.Command6.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command6.UseVisualStyleBackColor = False
		'
		'TassoCalcolato
		'
		Me.TassoCalcolato.AcceptsReturn = True
		Me.TassoCalcolato.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.TassoCalcolato.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TassoCalcolato.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TassoCalcolato.Location = New System.Drawing.Point(608, 32)
		Me.TassoCalcolato.MaxLength = 0
		Me.TassoCalcolato.Name = "TassoCalcolato"
		Me.TassoCalcolato.ReadOnly = True
		Me.TassoCalcolato.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TassoCalcolato.Size = New System.Drawing.Size(81, 20)
		Me.TassoCalcolato.TabIndex = 10
		Me.TassoCalcolato.TabStop = False
		Me.TassoCalcolato.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Tasso
		'
		Me.Tasso.AcceptsReturn = True
		Me.Tasso.BackColor = System.Drawing.SystemColors.Window
		Me.Tasso.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Tasso.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Tasso.Location = New System.Drawing.Point(528, 32)
		Me.Tasso.MaxLength = 0
		Me.Tasso.Name = "Tasso"
		Me.Tasso.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Tasso.Size = New System.Drawing.Size(81, 20)
		Me.Tasso.TabIndex = 4
		Me.Tasso.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Fine
		'
		Me.Fine.AcceptsReturn = True
		Me.Fine.BackColor = System.Drawing.SystemColors.Window
		Me.Fine.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Fine.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Fine.Location = New System.Drawing.Point(455, 32)
		Me.Fine.MaxLength = 0
		Me.Fine.Name = "Fine"
		Me.Fine.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Fine.Size = New System.Drawing.Size(73, 20)
		Me.Fine.TabIndex = 3
		Me.Fine.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'Inizio
		'
		Me.Inizio.AcceptsReturn = True
		Me.Inizio.BackColor = System.Drawing.SystemColors.Window
		Me.Inizio.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Inizio.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Inizio.Location = New System.Drawing.Point(382, 32)
		Me.Inizio.MaxLength = 0
		Me.Inizio.Name = "Inizio"
		Me.Inizio.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Inizio.Size = New System.Drawing.Size(73, 20)
		Me.Inizio.TabIndex = 2
		'
		'ProgressBar1
		'
		Me.ProgressBar1.Location = New System.Drawing.Point(8, 128)
		Me.ProgressBar1.Maximum = 10000
		Me.ProgressBar1.Name = "ProgressBar1"
		Me.ProgressBar1.Size = New System.Drawing.Size(305, 9)
		Me.ProgressBar1.TabIndex = 15
		Me.ProgressBar1.Visible = False
		'
		'DCValute
		'
		Me.DCValute.FormattingEnabled = True
		Me.DCValute.Location = New System.Drawing.Point(303, 31)
		Me.DCValute.Name = "DCValute"
		Me.DCValute.Size = New System.Drawing.Size(73, 21)
		Me.DCValute.TabIndex = 1
		'
		'DcProgettoL2
		'
		Me.DcProgettoL2.FormattingEnabled = True
		Me.DcProgettoL2.Location = New System.Drawing.Point(8, 31)
		Me.DcProgettoL2.Name = "DcProgettoL2"
		Me.DcProgettoL2.Size = New System.Drawing.Size(289, 21)
		Me.DcProgettoL2.TabIndex = 0
		'
		'Label23
		'
		Me.Label23.BackColor = System.Drawing.SystemColors.Control
		Me.Label23.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label23.Location = New System.Drawing.Point(379, 57)
		Me.Label23.Name = "Label23"
		Me.Label23.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label23.Size = New System.Drawing.Size(153, 15)
		Me.Label23.TabIndex = 25
		Me.Label23.Text = "Use Doc. Date"
		Me.Label23.Visible = False
		'
		'Label5
		'
		Me.Label5.BackColor = System.Drawing.SystemColors.Control
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label5.Location = New System.Drawing.Point(527, 13)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(82, 15)
		Me.Label5.TabIndex = 22
		Me.Label5.Text = "Adopted  Rate"
		Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		'
		'Label4
		'
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label4.Location = New System.Drawing.Point(452, 13)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(65, 15)
		Me.Label4.TabIndex = 21
		Me.Label4.Text = "To"
		Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label3.Location = New System.Drawing.Point(379, 13)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(73, 15)
		Me.Label3.TabIndex = 20
		Me.Label3.Text = "From"
		Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label2.Location = New System.Drawing.Point(303, 13)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(73, 15)
		Me.Label2.TabIndex = 19
		Me.Label2.Text = "Currency"
		Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label1.Location = New System.Drawing.Point(5, 13)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(97, 15)
		Me.Label1.TabIndex = 18
		Me.Label1.Text = "Project"
		Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomLeft
		'
		'Frame2
		'
		Me.Frame2.BackColor = System.Drawing.SystemColors.Control
		Me.Frame2.Controls.Add(Me.DataGrid1)
		Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame2.Location = New System.Drawing.Point(5, 194)
		Me.Frame2.Name = "Frame2"
		Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame2.Size = New System.Drawing.Size(905, 439)
		Me.Frame2.TabIndex = 6
		Me.Frame2.TabStop = False
		'
		'DataGrid1
		'
		Me.DataGrid1.AllowUserToAddRows = False
		Me.DataGrid1.AllowUserToDeleteRows = False
		Me.DataGrid1.AllowUserToOrderColumns = True
		Me.DataGrid1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.DataGrid1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
		Me.DataGrid1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
		Me.DataGrid1.Location = New System.Drawing.Point(8, 12)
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
		Me.DataGrid1.Size = New System.Drawing.Size(889, 415)
		Me.DataGrid1.StandardTab = True
		Me.DataGrid1.TabIndex = 7
		Me.DataGrid1.TabStop = False
		Me.DataGrid1.VirtualMode = True
		'
		'Label25
		'
		Me.Label25.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label25.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label25.ForeColor = System.Drawing.Color.White
		Me.Label25.Location = New System.Drawing.Point(1, 0)
		Me.Label25.Name = "Label25"
		Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label25.Size = New System.Drawing.Size(913, 41)
		Me.Label25.TabIndex = 8
		Me.Label25.Text = "Exchange Rates - FiFo Averaged"
		Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'CambiDiretti
		'
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(914, 632)
		Me.Controls.Add(Me.Frame3)
		Me.Controls.Add(Me.Frame2)
		Me.Controls.Add(Me.Label25)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(4, 23)
		Me.MaximizeBox = False
		Me.Name = "CambiDiretti"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Frame3.ResumeLayout(False)
		Me.Frame3.PerformLayout()
		Me.Frame2.ResumeLayout(False)
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
	Public WithEvents Label6 As System.Windows.Forms.Label
#End Region 
End Class
