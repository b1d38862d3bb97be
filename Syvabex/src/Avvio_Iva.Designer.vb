<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class Avvio_Iva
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
    Public WithEvents TrattamentoIva As New DataTable
    Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents Command10 As System.Windows.Forms.Button
        Public WithEvents Command2 As System.Windows.Forms.Button
        Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents Command8 As System.Windows.Forms.Button
	Public WithEvents Command9 As System.Windows.Forms.Button
        Public WithEvents Command11 As System.Windows.Forms.Button
	Public WithEvents _SSTab1_TabPage0 As System.Windows.Forms.TabPage
	Public WithEvents Command4 As System.Windows.Forms.Button
        Public WithEvents Command3 As System.Windows.Forms.Button
        Public WithEvents Command6 As System.Windows.Forms.Button
	Public WithEvents _SSTab1_TabPage2 As System.Windows.Forms.TabPage
	Public WithEvents Command5 As System.Windows.Forms.Button
	Public WithEvents SSTab1 As System.Windows.Forms.TabControl
	Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	Public WithEvents Command7 As System.Windows.Forms.Button
	Public WithEvents Label21 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Avvio_Iva))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.SSTab1 = New System.Windows.Forms.TabControl()
        Me._SSTab1_TabPage0 = New System.Windows.Forms.TabPage()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Command10 = New System.Windows.Forms.Button()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Command8 = New System.Windows.Forms.Button()
        Me.Command9 = New System.Windows.Forms.Button()
        Me.Command11 = New System.Windows.Forms.Button()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Button22 = New System.Windows.Forms.Button()
        Me.DataGrid2 = New System.Windows.Forms.DataGridView()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button20 = New System.Windows.Forms.Button()
        Me._SSTab1_TabPage2 = New System.Windows.Forms.TabPage()
        Me.Command5 = New System.Windows.Forms.Button()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Command3 = New System.Windows.Forms.Button()
        Me.Command6 = New System.Windows.Forms.Button()
        Me.TrattamentoIva = New System.Data.DataTable()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Command7 = New System.Windows.Forms.Button()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.SSTab1.SuspendLayout()
        Me._SSTab1_TabPage0.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._SSTab1_TabPage2.SuspendLayout()
        CType(Me.TrattamentoIva, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SSTab1
        '
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage0)
        Me.SSTab1.Controls.Add(Me.TabPage1)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage2)
        Me.SSTab1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.SSTab1.ItemSize = New System.Drawing.Size(42, 18)
        Me.SSTab1.Location = New System.Drawing.Point(2, 32)
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SelectedIndex = 0
        Me.SSTab1.Size = New System.Drawing.Size(1159, 548)
        Me.SSTab1.TabIndex = 3
        '
        '_SSTab1_TabPage0
        '
        Me._SSTab1_TabPage0.Controls.Add(Me.Button2)
        Me._SSTab1_TabPage0.Controls.Add(Me.Button1)
        Me._SSTab1_TabPage0.Controls.Add(Me.Command10)
        Me._SSTab1_TabPage0.Controls.Add(Me.Command2)
        Me._SSTab1_TabPage0.Controls.Add(Me.Command1)
        Me._SSTab1_TabPage0.Controls.Add(Me.Command8)
        Me._SSTab1_TabPage0.Controls.Add(Me.Command9)
        Me._SSTab1_TabPage0.Controls.Add(Me.Command11)
        Me._SSTab1_TabPage0.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage0.Name = "_SSTab1_TabPage0"
        Me._SSTab1_TabPage0.Size = New System.Drawing.Size(1151, 522)
        Me._SSTab1_TabPage0.TabIndex = 0
        Me._SSTab1_TabPage0.Text = "Data entry"
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.SystemColors.Control
        Me.Button2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button2.Location = New System.Drawing.Point(661, 171)
        Me.Button2.Name = "Button2"
        Me.Button2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button2.Size = New System.Drawing.Size(152, 57)
        Me.Button2.TabIndex = 17
        Me.Button2.Text = "Auto-Invoice Insertion"
        Me.Button2.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button2.UseVisualStyleBackColor = False
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.SystemColors.Control
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button1.Location = New System.Drawing.Point(503, 295)
        Me.Button1.Name = "Button1"
        Me.Button1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button1.Size = New System.Drawing.Size(152, 57)
        Me.Button1.TabIndex = 16
        Me.Button1.Text = "Tax treatment"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button1.UseVisualStyleBackColor = False
        '
        'Command10
        '
        Me.Command10.BackColor = System.Drawing.SystemColors.Control
        Me.Command10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command10.Image = CType(resources.GetObject("Command10.Image"), System.Drawing.Image)
        Me.Command10.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command10.Location = New System.Drawing.Point(503, 231)
        Me.Command10.Name = "Command10"
        Me.Command10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command10.Size = New System.Drawing.Size(152, 57)
        Me.Command10.TabIndex = 4
        Me.Command10.Text = "Find errors"
        Me.Command10.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command10.UseVisualStyleBackColor = False
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
        Me.Command2.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command2.Location = New System.Drawing.Point(338, 231)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(152, 57)
        Me.Command2.TabIndex = 5
        Me.Command2.Text = "Edit Invoices"
        Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command2.UseVisualStyleBackColor = False
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
        Me.Command1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command1.Location = New System.Drawing.Point(338, 171)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(152, 57)
        Me.Command1.TabIndex = 6
        Me.Command1.Text = "Entering Invoices"
        Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command1.UseVisualStyleBackColor = False
        '
        'Command8
        '
        Me.Command8.BackColor = System.Drawing.SystemColors.Control
        Me.Command8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command8.Image = CType(resources.GetObject("Command8.Image"), System.Drawing.Image)
        Me.Command8.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command8.Location = New System.Drawing.Point(503, 171)
        Me.Command8.Name = "Command8"
        Me.Command8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command8.Size = New System.Drawing.Size(152, 57)
        Me.Command8.TabIndex = 13
        Me.Command8.Text = "Insertion ""Corrispettivi"""
        Me.Command8.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command8.UseVisualStyleBackColor = False
        '
        'Command9
        '
        Me.Command9.BackColor = System.Drawing.SystemColors.Control
        Me.Command9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command9.Image = CType(resources.GetObject("Command9.Image"), System.Drawing.Image)
        Me.Command9.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command9.Location = New System.Drawing.Point(338, 295)
        Me.Command9.Name = "Command9"
        Me.Command9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command9.Size = New System.Drawing.Size(152, 57)
        Me.Command9.TabIndex = 14
        Me.Command9.Text = """Corrispettivi"" Treatment"
        Me.Command9.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command9.UseVisualStyleBackColor = False
        '
        'Command11
        '
        Me.Command11.BackColor = System.Drawing.SystemColors.Control
        Me.Command11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command11.Image = CType(resources.GetObject("Command11.Image"), System.Drawing.Image)
        Me.Command11.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command11.Location = New System.Drawing.Point(661, 231)
        Me.Command11.Name = "Command11"
        Me.Command11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command11.Size = New System.Drawing.Size(152, 57)
        Me.Command11.TabIndex = 15
        Me.Command11.Text = "Suspended VAT"
        Me.Command11.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command11.UseVisualStyleBackColor = False
        Me.Command11.Visible = False
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.Button22)
        Me.TabPage1.Controls.Add(Me.DataGrid2)
        Me.TabPage1.Controls.Add(Me.Button3)
        Me.TabPage1.Controls.Add(Me.Button20)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(1151, 522)
        Me.TabPage1.TabIndex = 3
        Me.TabPage1.Text = "Electronic Invoices - Import"
        '
        'Button22
        '
        Me.Button22.BackColor = System.Drawing.SystemColors.Control
        Me.Button22.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button22.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button22.Image = CType(resources.GetObject("Button22.Image"), System.Drawing.Image)
        Me.Button22.Location = New System.Drawing.Point(1056, 6)
        Me.Button22.Margin = New System.Windows.Forms.Padding(2)
        Me.Button22.Name = "Button22"
        Me.Button22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button22.Size = New System.Drawing.Size(85, 55)
        Me.Button22.TabIndex = 108
        Me.Button22.UseVisualStyleBackColor = False
        '
        'DataGrid2
        '
        Me.DataGrid2.AllowUserToAddRows = False
        Me.DataGrid2.AllowUserToDeleteRows = False
        Me.DataGrid2.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid2.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGrid2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGrid2.DefaultCellStyle = DataGridViewCellStyle2
        Me.DataGrid2.Location = New System.Drawing.Point(6, 69)
        Me.DataGrid2.Name = "DataGrid2"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid2.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.DataGrid2.RowHeadersWidth = 19
        Me.DataGrid2.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.SystemColors.Control
        Me.DataGrid2.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGrid2.RowTemplate.Height = 18
        Me.DataGrid2.Size = New System.Drawing.Size(1135, 447)
        Me.DataGrid2.TabIndex = 102
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.SystemColors.Control
        Me.Button3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button3.Location = New System.Drawing.Point(179, 6)
        Me.Button3.Name = "Button3"
        Me.Button3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button3.Size = New System.Drawing.Size(167, 57)
        Me.Button3.TabIndex = 24
        Me.Button3.Text = "Import Sales Invoices"
        Me.Button3.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button3.UseVisualStyleBackColor = False
        '
        'Button20
        '
        Me.Button20.BackColor = System.Drawing.SystemColors.Control
        Me.Button20.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button20.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button20.Image = CType(resources.GetObject("Button20.Image"), System.Drawing.Image)
        Me.Button20.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button20.Location = New System.Drawing.Point(6, 6)
        Me.Button20.Name = "Button20"
        Me.Button20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button20.Size = New System.Drawing.Size(167, 57)
        Me.Button20.TabIndex = 23
        Me.Button20.Text = "Import Purchase Invoices"
        Me.Button20.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button20.UseVisualStyleBackColor = False
        '
        '_SSTab1_TabPage2
        '
        Me._SSTab1_TabPage2.Controls.Add(Me.Command5)
        Me._SSTab1_TabPage2.Controls.Add(Me.Command4)
        Me._SSTab1_TabPage2.Controls.Add(Me.Command3)
        Me._SSTab1_TabPage2.Controls.Add(Me.Command6)
        Me._SSTab1_TabPage2.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage2.Name = "_SSTab1_TabPage2"
        Me._SSTab1_TabPage2.Size = New System.Drawing.Size(1151, 522)
        Me._SSTab1_TabPage2.TabIndex = 2
        Me._SSTab1_TabPage2.Text = "Prints and Views"
        '
        'Command5
        '
        Me.Command5.BackColor = System.Drawing.SystemColors.Control
        Me.Command5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command5.Image = CType(resources.GetObject("Command5.Image"), System.Drawing.Image)
        Me.Command5.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command5.Location = New System.Drawing.Point(354, 213)
        Me.Command5.Name = "Command5"
        Me.Command5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command5.Size = New System.Drawing.Size(207, 65)
        Me.Command5.TabIndex = 12
        Me.Command5.Text = "Sectional view VAT with C / account"
        Me.Command5.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command5.UseVisualStyleBackColor = False
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
        Me.Command4.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command4.Location = New System.Drawing.Point(590, 288)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(207, 65)
        Me.Command4.TabIndex = 10
        Me.Command4.Text = "Vat Journal"
        Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command4.UseVisualStyleBackColor = False
        '
        'Command3
        '
        Me.Command3.BackColor = System.Drawing.SystemColors.Control
        Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command3.Image = CType(resources.GetObject("Command3.Image"), System.Drawing.Image)
        Me.Command3.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command3.Location = New System.Drawing.Point(354, 288)
        Me.Command3.Name = "Command3"
        Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command3.Size = New System.Drawing.Size(207, 65)
        Me.Command3.TabIndex = 9
        Me.Command3.Text = "Periodic settlement"
        Me.Command3.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command3.UseVisualStyleBackColor = False
        '
        'Command6
        '
        Me.Command6.BackColor = System.Drawing.SystemColors.Control
        Me.Command6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command6.Image = CType(resources.GetObject("Command6.Image"), System.Drawing.Image)
        Me.Command6.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command6.Location = New System.Drawing.Point(610, 169)
        Me.Command6.Name = "Command6"
        Me.Command6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command6.Size = New System.Drawing.Size(187, 65)
        Me.Command6.TabIndex = 8
        Me.Command6.Text = "List Customers / Suppliers"
        Me.Command6.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command6.UseVisualStyleBackColor = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(12, 614)
        Me.ProgressBar1.Maximum = 10000
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(994, 9)
        Me.ProgressBar1.TabIndex = 2
        Me.ProgressBar1.Visible = False
        '
        'Command7
        '
        Me.Command7.BackColor = System.Drawing.SystemColors.Control
        Me.Command7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command7.Image = CType(resources.GetObject("Command7.Image"), System.Drawing.Image)
        Me.Command7.Location = New System.Drawing.Point(1012, 586)
        Me.Command7.Name = "Command7"
        Me.Command7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command7.Size = New System.Drawing.Size(145, 65)
        Me.Command7.TabIndex = 0
        Me.Command7.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command7.UseVisualStyleBackColor = False
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(-11, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(1181, 25)
        Me.Label21.TabIndex = 1
        Me.Label21.Text = "Manage VAT"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Avvio_Iva
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1159, 663)
        Me.Controls.Add(Me.SSTab1)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Command7)
        Me.Controls.Add(Me.Label21)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.MaximizeBox = False
        Me.Name = "Avvio_Iva"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.SSTab1.ResumeLayout(False)
        Me._SSTab1_TabPage0.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).EndInit()
        Me._SSTab1_TabPage2.ResumeLayout(False)
        CType(Me.TrattamentoIva, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
	Public WithEvents Button1 As System.Windows.Forms.Button
	Public WithEvents Button2 As System.Windows.Forms.Button
	Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Public WithEvents Button3 As System.Windows.Forms.Button
    Public WithEvents Button20 As System.Windows.Forms.Button
    Friend WithEvents DataGrid2 As DataGridView
    Public WithEvents Button22 As Button
#End Region
End Class
