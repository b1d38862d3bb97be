<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class Avvio_NoteDebito
#Region "Codice generato da Progettazione Windows Form "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'Chiamata richiesta da Progettazione Windows Form.
		InitializeComponent()
	End Sub
	'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Richiesto da Progettazione Windows Form
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents Command5 As System.Windows.Forms.Button
	Public WithEvents Command24 As System.Windows.Forms.Button
	Public WithEvents _SSTab1_TabPage0 As System.Windows.Forms.TabPage
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents Command7 As System.Windows.Forms.Button
	Public WithEvents Command3 As System.Windows.Forms.Button
	Public WithEvents Command18 As System.Windows.Forms.Button
	Public WithEvents Command6 As System.Windows.Forms.Button
	Public WithEvents Command15 As System.Windows.Forms.Button
	Public WithEvents Command4 As System.Windows.Forms.Button
	Public WithEvents Command9 As System.Windows.Forms.Button
	Public WithEvents Command8 As System.Windows.Forms.Button
	Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
	Public WithEvents _SSTab1_TabPage1 As System.Windows.Forms.TabPage
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents Command23 As System.Windows.Forms.Button
	Public WithEvents Command11 As System.Windows.Forms.Button
	Public WithEvents Command12 As System.Windows.Forms.Button
	Public WithEvents Command13 As System.Windows.Forms.Button
	Public WithEvents Command14 As System.Windows.Forms.Button
	Public WithEvents Command16 As System.Windows.Forms.Button
	Public WithEvents _SSTab1_TabPage2 As System.Windows.Forms.TabPage
	Public WithEvents SSTab1 As System.Windows.Forms.TabControl
	Public WithEvents Command10 As System.Windows.Forms.Button
	Public WithEvents Elenco As New System.Data.DataTable
	Public WithEvents DataCombo3 As System.Windows.Forms.ComboBox
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Label21 As System.Windows.Forms.Label
	'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
	'Può essere modificata in Progettazione Windows Form.  Non modificarla nell'editor del codice.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Avvio_NoteDebito))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SSTab1 = New System.Windows.Forms.TabControl()
        Me._SSTab1_TabPage0 = New System.Windows.Forms.TabPage()
        Me.Command5 = New System.Windows.Forms.Button()
        Me.Command24 = New System.Windows.Forms.Button()
        Me._SSTab1_TabPage1 = New System.Windows.Forms.TabPage()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.Command7 = New System.Windows.Forms.Button()
        Me.Command3 = New System.Windows.Forms.Button()
        Me.Command18 = New System.Windows.Forms.Button()
        Me.Command6 = New System.Windows.Forms.Button()
        Me.Command15 = New System.Windows.Forms.Button()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Command9 = New System.Windows.Forms.Button()
        Me.Command8 = New System.Windows.Forms.Button()
        Me.DataGrid1 = New System.Windows.Forms.DataGridView()
        Me._SSTab1_TabPage2 = New System.Windows.Forms.TabPage()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Command23 = New System.Windows.Forms.Button()
        Me.Command11 = New System.Windows.Forms.Button()
        Me.Command12 = New System.Windows.Forms.Button()
        Me.Command13 = New System.Windows.Forms.Button()
        Me.Command14 = New System.Windows.Forms.Button()
        Me.Command16 = New System.Windows.Forms.Button()
        Me.Command10 = New System.Windows.Forms.Button()
        Me.DataCombo3 = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.SSTab1.SuspendLayout()
        Me._SSTab1_TabPage0.SuspendLayout()
        Me._SSTab1_TabPage1.SuspendLayout()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._SSTab1_TabPage2.SuspendLayout()
        Me.SuspendLayout()
        '
        'SSTab1
        '
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage0)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage1)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage2)
        Me.SSTab1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.SSTab1.ItemSize = New System.Drawing.Size(42, 18)
        Me.SSTab1.Location = New System.Drawing.Point(11, 73)
        Me.SSTab1.Margin = New System.Windows.Forms.Padding(4)
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SelectedIndex = 0
        Me.SSTab1.Size = New System.Drawing.Size(725, 329)
        Me.SSTab1.TabIndex = 2
        '
        '_SSTab1_TabPage0
        '
        Me._SSTab1_TabPage0.Controls.Add(Me.Command5)
        Me._SSTab1_TabPage0.Controls.Add(Me.Command24)
        Me._SSTab1_TabPage0.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage0.Margin = New System.Windows.Forms.Padding(4)
        Me._SSTab1_TabPage0.Name = "_SSTab1_TabPage0"
        Me._SSTab1_TabPage0.Size = New System.Drawing.Size(717, 303)
        Me._SSTab1_TabPage0.TabIndex = 0
        Me._SSTab1_TabPage0.Text = "Basic Data"
        '
        'Command5
        '
        Me.Command5.BackColor = System.Drawing.SystemColors.Control
        Me.Command5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command5.Image = CType(resources.GetObject("Command5.Image"), System.Drawing.Image)
        Me.Command5.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command5.Location = New System.Drawing.Point(368, 130)
        Me.Command5.Margin = New System.Windows.Forms.Padding(4)
        Me.Command5.Name = "Command5"
        Me.Command5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command5.Size = New System.Drawing.Size(163, 86)
        Me.Command5.TabIndex = 3
        Me.Command5.Text = "Ins. Budget Items Fixed Fee"
        Me.Command5.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command5.UseVisualStyleBackColor = False
        '
        'Command24
        '
        Me.Command24.BackColor = System.Drawing.SystemColors.Control
        Me.Command24.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command24.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command24.Image = CType(resources.GetObject("Command24.Image"), System.Drawing.Image)
        Me.Command24.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command24.Location = New System.Drawing.Point(197, 130)
        Me.Command24.Margin = New System.Windows.Forms.Padding(4)
        Me.Command24.Name = "Command24"
        Me.Command24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command24.Size = New System.Drawing.Size(163, 86)
        Me.Command24.TabIndex = 4
        Me.Command24.Text = "Enter Budget Items Flat Rate"
        Me.Command24.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command24.UseVisualStyleBackColor = False
        '
        '_SSTab1_TabPage1
        '
        Me._SSTab1_TabPage1.Controls.Add(Me.Command2)
        Me._SSTab1_TabPage1.Controls.Add(Me.Command7)
        Me._SSTab1_TabPage1.Controls.Add(Me.Command3)
        Me._SSTab1_TabPage1.Controls.Add(Me.Command18)
        Me._SSTab1_TabPage1.Controls.Add(Me.Command6)
        Me._SSTab1_TabPage1.Controls.Add(Me.Command15)
        Me._SSTab1_TabPage1.Controls.Add(Me.Command4)
        Me._SSTab1_TabPage1.Controls.Add(Me.Command9)
        Me._SSTab1_TabPage1.Controls.Add(Me.Command8)
        Me._SSTab1_TabPage1.Controls.Add(Me.DataGrid1)
        Me._SSTab1_TabPage1.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage1.Margin = New System.Windows.Forms.Padding(4)
        Me._SSTab1_TabPage1.Name = "_SSTab1_TabPage1"
        Me._SSTab1_TabPage1.Size = New System.Drawing.Size(717, 303)
        Me._SSTab1_TabPage1.TabIndex = 1
        Me._SSTab1_TabPage1.Text = "Compute"
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
        Me.Command2.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command2.Location = New System.Drawing.Point(4, 230)
        Me.Command2.Margin = New System.Windows.Forms.Padding(4)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(176, 64)
        Me.Command2.TabIndex = 23
        Me.Command2.Text = "Automatic Debit Notes"
        Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command2.UseVisualStyleBackColor = False
        '
        'Command7
        '
        Me.Command7.BackColor = System.Drawing.SystemColors.Control
        Me.Command7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command7.Image = CType(resources.GetObject("Command7.Image"), System.Drawing.Image)
        Me.Command7.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command7.Location = New System.Drawing.Point(183, 230)
        Me.Command7.Margin = New System.Windows.Forms.Padding(4)
        Me.Command7.Name = "Command7"
        Me.Command7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command7.Size = New System.Drawing.Size(176, 64)
        Me.Command7.TabIndex = 12
        Me.Command7.Text = "Calculate Fixed Odds Budget Proj."
        Me.Command7.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command7.UseVisualStyleBackColor = False
        Me.Command7.Visible = False
        '
        'Command3
        '
        Me.Command3.BackColor = System.Drawing.SystemColors.Control
        Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command3.Image = CType(resources.GetObject("Command3.Image"), System.Drawing.Image)
        Me.Command3.Location = New System.Drawing.Point(214, 230)
        Me.Command3.Margin = New System.Windows.Forms.Padding(4)
        Me.Command3.Name = "Command3"
        Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command3.Size = New System.Drawing.Size(176, 64)
        Me.Command3.TabIndex = 11
        Me.Command3.Text = "Calculate FORFAIT Single Project"
        Me.Command3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command3.UseVisualStyleBackColor = False
        Me.Command3.Visible = False
        '
        'Command18
        '
        Me.Command18.BackColor = System.Drawing.SystemColors.Control
        Me.Command18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command18.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command18.Image = CType(resources.GetObject("Command18.Image"), System.Drawing.Image)
        Me.Command18.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command18.Location = New System.Drawing.Point(4, 13)
        Me.Command18.Margin = New System.Windows.Forms.Padding(4)
        Me.Command18.Name = "Command18"
        Me.Command18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command18.Size = New System.Drawing.Size(176, 64)
        Me.Command18.TabIndex = 10
        Me.Command18.Text = "Calculate Lump sum"
        Me.Command18.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command18.UseVisualStyleBackColor = False
        '
        'Command6
        '
        Me.Command6.BackColor = System.Drawing.SystemColors.Control
        Me.Command6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command6.Image = CType(resources.GetObject("Command6.Image"), System.Drawing.Image)
        Me.Command6.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command6.Location = New System.Drawing.Point(183, 13)
        Me.Command6.Margin = New System.Windows.Forms.Padding(4)
        Me.Command6.Name = "Command6"
        Me.Command6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command6.Size = New System.Drawing.Size(176, 64)
        Me.Command6.TabIndex = 9
        Me.Command6.Text = "Calculate Fixed Odds Budget"
        Me.Command6.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command6.UseVisualStyleBackColor = False
        '
        'Command15
        '
        Me.Command15.BackColor = System.Drawing.SystemColors.Control
        Me.Command15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command15.Image = CType(resources.GetObject("Command15.Image"), System.Drawing.Image)
        Me.Command15.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command15.Location = New System.Drawing.Point(4, 159)
        Me.Command15.Margin = New System.Windows.Forms.Padding(4)
        Me.Command15.Name = "Command15"
        Me.Command15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command15.Size = New System.Drawing.Size(176, 64)
        Me.Command15.TabIndex = 8
        Me.Command15.Text = "Emit DN Project"
        Me.Command15.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command15.UseVisualStyleBackColor = False
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
        Me.Command4.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command4.Location = New System.Drawing.Point(183, 159)
        Me.Command4.Margin = New System.Windows.Forms.Padding(4)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(176, 64)
        Me.Command4.TabIndex = 7
        Me.Command4.Text = "Edit Issued DN"
        Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command4.UseVisualStyleBackColor = False
        '
        'Command9
        '
        Me.Command9.BackColor = System.Drawing.SystemColors.Control
        Me.Command9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command9.Image = CType(resources.GetObject("Command9.Image"), System.Drawing.Image)
        Me.Command9.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command9.Location = New System.Drawing.Point(183, 83)
        Me.Command9.Margin = New System.Windows.Forms.Padding(4)
        Me.Command9.Name = "Command9"
        Me.Command9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command9.Size = New System.Drawing.Size(176, 64)
        Me.Command9.TabIndex = 6
        Me.Command9.Text = "Calculating Odds NGO"
        Me.Command9.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command9.UseVisualStyleBackColor = False
        '
        'Command8
        '
        Me.Command8.BackColor = System.Drawing.SystemColors.Control
        Me.Command8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command8.Image = CType(resources.GetObject("Command8.Image"), System.Drawing.Image)
        Me.Command8.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command8.Location = New System.Drawing.Point(4, 83)
        Me.Command8.Margin = New System.Windows.Forms.Padding(4)
        Me.Command8.Name = "Command8"
        Me.Command8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command8.Size = New System.Drawing.Size(176, 64)
        Me.Command8.TabIndex = 5
        Me.Command8.Text = "Enter Debit Note Project"
        Me.Command8.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command8.UseVisualStyleBackColor = False
        '
        'DataGrid1
        '
        Me.DataGrid1.AllowUserToAddRows = False
        Me.DataGrid1.AllowUserToDeleteRows = False
        Me.DataGrid1.AllowUserToOrderColumns = True
        Me.DataGrid1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGrid1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DataGrid1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGrid1.Location = New System.Drawing.Point(367, 13)
        Me.DataGrid1.Margin = New System.Windows.Forms.Padding(4)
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
        Me.DataGrid1.Size = New System.Drawing.Size(343, 281)
        Me.DataGrid1.StandardTab = True
        Me.DataGrid1.TabIndex = 22
        Me.DataGrid1.TabStop = False
        Me.DataGrid1.VirtualMode = True
        '
        '_SSTab1_TabPage2
        '
        Me._SSTab1_TabPage2.Controls.Add(Me.Command1)
        Me._SSTab1_TabPage2.Controls.Add(Me.Command23)
        Me._SSTab1_TabPage2.Controls.Add(Me.Command11)
        Me._SSTab1_TabPage2.Controls.Add(Me.Command12)
        Me._SSTab1_TabPage2.Controls.Add(Me.Command13)
        Me._SSTab1_TabPage2.Controls.Add(Me.Command14)
        Me._SSTab1_TabPage2.Controls.Add(Me.Command16)
        Me._SSTab1_TabPage2.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage2.Margin = New System.Windows.Forms.Padding(4)
        Me._SSTab1_TabPage2.Name = "_SSTab1_TabPage2"
        Me._SSTab1_TabPage2.Size = New System.Drawing.Size(717, 303)
        Me._SSTab1_TabPage2.TabIndex = 2
        Me._SSTab1_TabPage2.Text = "Prints"
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
        Me.Command1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command1.Location = New System.Drawing.Point(39, 196)
        Me.Command1.Margin = New System.Windows.Forms.Padding(4)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(203, 68)
        Me.Command1.TabIndex = 13
        Me.Command1.Text = "DN. from Exp. Diversions"
        Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command1.UseVisualStyleBackColor = False
        '
        'Command23
        '
        Me.Command23.BackColor = System.Drawing.SystemColors.Control
        Me.Command23.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command23.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command23.Image = CType(resources.GetObject("Command23.Image"), System.Drawing.Image)
        Me.Command23.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command23.Location = New System.Drawing.Point(39, 38)
        Me.Command23.Margin = New System.Windows.Forms.Padding(4)
        Me.Command23.Name = "Command23"
        Me.Command23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command23.Size = New System.Drawing.Size(203, 68)
        Me.Command23.TabIndex = 14
        Me.Command23.Text = "Debit Notes"
        Me.Command23.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command23.UseVisualStyleBackColor = False
        '
        'Command11
        '
        Me.Command11.BackColor = System.Drawing.SystemColors.Control
        Me.Command11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command11.Image = CType(resources.GetObject("Command11.Image"), System.Drawing.Image)
        Me.Command11.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command11.Location = New System.Drawing.Point(256, 38)
        Me.Command11.Margin = New System.Windows.Forms.Padding(4)
        Me.Command11.Name = "Command11"
        Me.Command11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command11.Size = New System.Drawing.Size(203, 68)
        Me.Command11.TabIndex = 15
        Me.Command11.Text = "Debit Notes Issued"
        Me.Command11.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command11.UseVisualStyleBackColor = False
        '
        'Command12
        '
        Me.Command12.BackColor = System.Drawing.SystemColors.Control
        Me.Command12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command12.Image = CType(resources.GetObject("Command12.Image"), System.Drawing.Image)
        Me.Command12.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command12.Location = New System.Drawing.Point(473, 38)
        Me.Command12.Margin = New System.Windows.Forms.Padding(4)
        Me.Command12.Name = "Command12"
        Me.Command12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command12.Size = New System.Drawing.Size(203, 68)
        Me.Command12.TabIndex = 16
        Me.Command12.Text = "DN to be issued"
        Me.Command12.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command12.UseVisualStyleBackColor = False
        '
        'Command13
        '
        Me.Command13.BackColor = System.Drawing.SystemColors.Control
        Me.Command13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command13.Image = CType(resources.GetObject("Command13.Image"), System.Drawing.Image)
        Me.Command13.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command13.Location = New System.Drawing.Point(474, 116)
        Me.Command13.Margin = New System.Windows.Forms.Padding(4)
        Me.Command13.Name = "Command13"
        Me.Command13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command13.Size = New System.Drawing.Size(203, 68)
        Me.Command13.TabIndex = 17
        Me.Command13.Text = "Summary DN"
        Me.Command13.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command13.UseVisualStyleBackColor = False
        '
        'Command14
        '
        Me.Command14.BackColor = System.Drawing.SystemColors.Control
        Me.Command14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command14.Image = CType(resources.GetObject("Command14.Image"), System.Drawing.Image)
        Me.Command14.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command14.Location = New System.Drawing.Point(39, 116)
        Me.Command14.Margin = New System.Windows.Forms.Padding(4)
        Me.Command14.Name = "Command14"
        Me.Command14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command14.Size = New System.Drawing.Size(203, 68)
        Me.Command14.TabIndex = 18
        Me.Command14.Text = "Summary Debit Notes"
        Me.Command14.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command14.UseVisualStyleBackColor = False
        '
        'Command16
        '
        Me.Command16.BackColor = System.Drawing.SystemColors.Control
        Me.Command16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command16.Image = CType(resources.GetObject("Command16.Image"), System.Drawing.Image)
        Me.Command16.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command16.Location = New System.Drawing.Point(256, 118)
        Me.Command16.Margin = New System.Windows.Forms.Padding(4)
        Me.Command16.Name = "Command16"
        Me.Command16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command16.Size = New System.Drawing.Size(203, 68)
        Me.Command16.TabIndex = 19
        Me.Command16.Text = "Summary Debit Notes to be Issued"
        Me.Command16.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command16.UseVisualStyleBackColor = False
        '
        'Command10
        '
        Me.Command10.BackColor = System.Drawing.SystemColors.Control
        Me.Command10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command10.Image = CType(resources.GetObject("Command10.Image"), System.Drawing.Image)
        Me.Command10.Location = New System.Drawing.Point(581, 406)
        Me.Command10.Margin = New System.Windows.Forms.Padding(4)
        Me.Command10.Name = "Command10"
        Me.Command10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command10.Size = New System.Drawing.Size(151, 66)
        Me.Command10.TabIndex = 1
        Me.Command10.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command10.UseVisualStyleBackColor = False
        '
        'DataCombo3
        '
        Me.DataCombo3.FormattingEnabled = True
        Me.DataCombo3.Location = New System.Drawing.Point(126, 39)
        Me.DataCombo3.Margin = New System.Windows.Forms.Padding(4)
        Me.DataCombo3.Name = "DataCombo3"
        Me.DataCombo3.Size = New System.Drawing.Size(297, 21)
        Me.DataCombo3.TabIndex = 20
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(21, 42)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(97, 21)
        Me.Label8.TabIndex = 21
        Me.Label8.Text = "Project"
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(-318, 0)
        Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(1375, 31)
        Me.Label21.TabIndex = 0
        Me.Label21.Text = "Manage Debit Notes"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Avvio_NoteDebito
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(738, 478)
        Me.Controls.Add(Me.SSTab1)
        Me.Controls.Add(Me.Command10)
        Me.Controls.Add(Me.DataCombo3)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label21)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "Avvio_NoteDebito"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.SSTab1.ResumeLayout(False)
        Me._SSTab1_TabPage0.ResumeLayout(False)
        Me._SSTab1_TabPage1.ResumeLayout(False)
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me._SSTab1_TabPage2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
