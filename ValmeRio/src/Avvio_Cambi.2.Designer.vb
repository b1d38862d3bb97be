Partial Class Avvio_Cambi
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata mediante Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Avvio_Cambi))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Text1 = New System.Windows.Forms.TextBox()
        Me.SSTab1 = New System.Windows.Forms.TabControl()
        Me._SSTab1_TabPage0 = New System.Windows.Forms.TabPage()
        Me.SSTab3 = New System.Windows.Forms.TabControl()
        Me._SSTab3_TabPage0 = New System.Windows.Forms.TabPage()
        Me.Command26 = New System.Windows.Forms.Button()
        Me.Command24 = New System.Windows.Forms.Button()
        Me.Command23 = New System.Windows.Forms.Button()
        Me.Command5 = New System.Windows.Forms.Button()
        Me._SSTab3_TabPage1 = New System.Windows.Forms.TabPage()
        Me.Command31 = New System.Windows.Forms.Button()
        Me.Command30 = New System.Windows.Forms.Button()
        Me.Command29 = New System.Windows.Forms.Button()
        Me.Command18 = New System.Windows.Forms.Button()
        Me._SSTab3_TabPage2 = New System.Windows.Forms.TabPage()
        Me.Command25 = New System.Windows.Forms.Button()
        Me.Command32 = New System.Windows.Forms.Button()
        Me.Command33 = New System.Windows.Forms.Button()
        Me.Command34 = New System.Windows.Forms.Button()
        Me._SSTab3_TabPage3 = New System.Windows.Forms.TabPage()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Command7 = New System.Windows.Forms.Button()
        Me.Command19 = New System.Windows.Forms.Button()
        Me._SSTab1_TabPage1 = New System.Windows.Forms.TabPage()
        Me.Command8 = New System.Windows.Forms.Button()
        Me.Command17 = New System.Windows.Forms.Button()
        Me.Command16 = New System.Windows.Forms.Button()
        Me.Command15 = New System.Windows.Forms.Button()
        Me.Command13 = New System.Windows.Forms.Button()
        Me.Command9 = New System.Windows.Forms.Button()
        Me.Command3 = New System.Windows.Forms.Button()
        Me.Command6 = New System.Windows.Forms.Button()
        Me.Command4 = New System.Windows.Forms.Button()
        Me._SSTab1_TabPage2 = New System.Windows.Forms.TabPage()
        Me.SSTab2 = New System.Windows.Forms.TabControl()
        Me._SSTab2_TabPage0 = New System.Windows.Forms.TabPage()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button13 = New System.Windows.Forms.Button()
        Me.ACommand1 = New System.Windows.Forms.Button()
        Me.ACommand2 = New System.Windows.Forms.Button()
        Me.ACommand8 = New System.Windows.Forms.Button()
        Me.ACommand7 = New System.Windows.Forms.Button()
        Me.ACommand15 = New System.Windows.Forms.Button()
        Me.Command1 = New System.Windows.Forms.Button()
        Me._SSTab2_TabPage1 = New System.Windows.Forms.TabPage()
        Me.ACommand16 = New System.Windows.Forms.Button()
        Me.ACommand9 = New System.Windows.Forms.Button()
        Me._SSTab2_TabPage2 = New System.Windows.Forms.TabPage()
        Me.Command11 = New System.Windows.Forms.Button()
        Me.ACommand13 = New System.Windows.Forms.Button()
        Me.ACommand14 = New System.Windows.Forms.Button()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.CheckBox6 = New System.Windows.Forms.CheckBox()
        Me.CheckErr = New System.Windows.Forms.CheckBox()
        Me.CheckBox5 = New System.Windows.Forms.CheckBox()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.DataGridCambi = New System.Windows.Forms.DataGridView()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Check2 = New System.Windows.Forms.CheckBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.CheckBox7 = New System.Windows.Forms.CheckBox()
        Me.CheckBox8 = New System.Windows.Forms.CheckBox()
        Me.CheckBox9 = New System.Windows.Forms.CheckBox()
        Me.CheckBox10 = New System.Windows.Forms.CheckBox()
        Me.CheckBox11 = New System.Windows.Forms.CheckBox()
        Me.DataGridMiss = New System.Windows.Forms.DataGridView()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.CommonDialog1Open = New System.Windows.Forms.OpenFileDialog()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.ACommand19 = New System.Windows.Forms.Button()
        Me.Command10 = New System.Windows.Forms.Button()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.SSTab1.SuspendLayout()
        Me._SSTab1_TabPage0.SuspendLayout()
        Me.SSTab3.SuspendLayout()
        Me._SSTab3_TabPage0.SuspendLayout()
        Me._SSTab3_TabPage1.SuspendLayout()
        Me._SSTab3_TabPage2.SuspendLayout()
        Me._SSTab3_TabPage3.SuspendLayout()
        Me._SSTab1_TabPage1.SuspendLayout()
        Me._SSTab1_TabPage2.SuspendLayout()
        Me.SSTab2.SuspendLayout()
        Me._SSTab2_TabPage0.SuspendLayout()
        Me._SSTab2_TabPage1.SuspendLayout()
        Me._SSTab2_TabPage2.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        CType(Me.DataGridCambi, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.DataGridMiss, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Text1
        '
        Me.Text1.AcceptsReturn = True
        Me.Text1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Text1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text1.Location = New System.Drawing.Point(0, 32)
        Me.Text1.MaxLength = 0
        Me.Text1.Name = "Text1"
        Me.Text1.ReadOnly = True
        Me.Text1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text1.Size = New System.Drawing.Size(305, 20)
        Me.Text1.TabIndex = 38
        Me.Text1.TabStop = False
        Me.Text1.Text = "Text1"
        '
        'SSTab1
        '
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage0)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage1)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage2)
        Me.SSTab1.Controls.Add(Me.TabPage3)
        Me.SSTab1.Controls.Add(Me.TabPage2)
        Me.SSTab1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.SSTab1.ItemSize = New System.Drawing.Size(42, 18)
        Me.SSTab1.Location = New System.Drawing.Point(0, 56)
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SelectedIndex = 0
        Me.SSTab1.Size = New System.Drawing.Size(767, 305)
        Me.SSTab1.TabIndex = 3
        '
        '_SSTab1_TabPage0
        '
        Me._SSTab1_TabPage0.Controls.Add(Me.SSTab3)
        Me._SSTab1_TabPage0.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage0.Name = "_SSTab1_TabPage0"
        Me._SSTab1_TabPage0.Size = New System.Drawing.Size(759, 279)
        Me._SSTab1_TabPage0.TabIndex = 0
        Me._SSTab1_TabPage0.Text = "Exchange rates"
        '
        'SSTab3
        '
        Me.SSTab3.Controls.Add(Me._SSTab3_TabPage0)
        Me.SSTab3.Controls.Add(Me._SSTab3_TabPage1)
        Me.SSTab3.Controls.Add(Me._SSTab3_TabPage2)
        Me.SSTab3.Controls.Add(Me._SSTab3_TabPage3)
        Me.SSTab3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.SSTab3.ItemSize = New System.Drawing.Size(42, 18)
        Me.SSTab3.Location = New System.Drawing.Point(78, 14)
        Me.SSTab3.Name = "SSTab3"
        Me.SSTab3.SelectedIndex = 0
        Me.SSTab3.Size = New System.Drawing.Size(603, 251)
        Me.SSTab3.TabIndex = 39
        '
        '_SSTab3_TabPage0
        '
        Me._SSTab3_TabPage0.Controls.Add(Me.Command26)
        Me._SSTab3_TabPage0.Controls.Add(Me.Command24)
        Me._SSTab3_TabPage0.Controls.Add(Me.Command23)
        Me._SSTab3_TabPage0.Controls.Add(Me.Command5)
        Me._SSTab3_TabPage0.Location = New System.Drawing.Point(4, 22)
        Me._SSTab3_TabPage0.Name = "_SSTab3_TabPage0"
        Me._SSTab3_TabPage0.Size = New System.Drawing.Size(595, 225)
        Me._SSTab3_TabPage0.TabIndex = 0
        Me._SSTab3_TabPage0.Text = "InforEuro"
        '
        'Command26
        '
        Me.Command26.BackColor = System.Drawing.SystemColors.Control
        Me.Command26.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command26.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command26.Image = CType(resources.GetObject("Command26.Image"), System.Drawing.Image)
        Me.Command26.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command26.Location = New System.Drawing.Point(297, 55)
        Me.Command26.Name = "Command26"
        Me.Command26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command26.Size = New System.Drawing.Size(201, 57)
        Me.Command26.TabIndex = 42
        Me.Command26.Text = "Rates insertion"
        Me.Command26.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command26.UseVisualStyleBackColor = False
        '
        'Command24
        '
        Me.Command24.BackColor = System.Drawing.SystemColors.Control
        Me.Command24.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command24.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command24.Image = CType(resources.GetObject("Command24.Image"), System.Drawing.Image)
        Me.Command24.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command24.Location = New System.Drawing.Point(297, 112)
        Me.Command24.Name = "Command24"
        Me.Command24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command24.Size = New System.Drawing.Size(201, 57)
        Me.Command24.TabIndex = 43
        Me.Command24.Text = "Import Tab."
        Me.Command24.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command24.UseVisualStyleBackColor = False
        '
        'Command23
        '
        Me.Command23.BackColor = System.Drawing.SystemColors.Control
        Me.Command23.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command23.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command23.Image = CType(resources.GetObject("Command23.Image"), System.Drawing.Image)
        Me.Command23.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command23.Location = New System.Drawing.Point(96, 55)
        Me.Command23.Name = "Command23"
        Me.Command23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command23.Size = New System.Drawing.Size(201, 57)
        Me.Command23.TabIndex = 44
        Me.Command23.Text = "View rate"
        Me.Command23.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command23.UseVisualStyleBackColor = False
        '
        'Command5
        '
        Me.Command5.BackColor = System.Drawing.SystemColors.Control
        Me.Command5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command5.Image = CType(resources.GetObject("Command5.Image"), System.Drawing.Image)
        Me.Command5.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command5.Location = New System.Drawing.Point(96, 112)
        Me.Command5.Name = "Command5"
        Me.Command5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command5.Size = New System.Drawing.Size(201, 57)
        Me.Command5.TabIndex = 45
        Me.Command5.Text = "Download InforEuro"
        Me.Command5.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command5.UseVisualStyleBackColor = False
        '
        '_SSTab3_TabPage1
        '
        Me._SSTab3_TabPage1.Controls.Add(Me.Command31)
        Me._SSTab3_TabPage1.Controls.Add(Me.Command30)
        Me._SSTab3_TabPage1.Controls.Add(Me.Command29)
        Me._SSTab3_TabPage1.Controls.Add(Me.Command18)
        Me._SSTab3_TabPage1.Location = New System.Drawing.Point(4, 22)
        Me._SSTab3_TabPage1.Name = "_SSTab3_TabPage1"
        Me._SSTab3_TabPage1.Size = New System.Drawing.Size(595, 225)
        Me._SSTab3_TabPage1.TabIndex = 1
        Me._SSTab3_TabPage1.Text = "Banca d'Italia"
        '
        'Command31
        '
        Me.Command31.BackColor = System.Drawing.SystemColors.Control
        Me.Command31.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command31.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command31.Image = CType(resources.GetObject("Command31.Image"), System.Drawing.Image)
        Me.Command31.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command31.Location = New System.Drawing.Point(86, 115)
        Me.Command31.Name = "Command31"
        Me.Command31.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command31.Size = New System.Drawing.Size(211, 57)
        Me.Command31.TabIndex = 48
        Me.Command31.Text = "Rates insertion"
        Me.Command31.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command31.UseVisualStyleBackColor = False
        '
        'Command30
        '
        Me.Command30.BackColor = System.Drawing.SystemColors.Control
        Me.Command30.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command30.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command30.Image = CType(resources.GetObject("Command30.Image"), System.Drawing.Image)
        Me.Command30.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command30.Location = New System.Drawing.Point(297, 52)
        Me.Command30.Name = "Command30"
        Me.Command30.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command30.Size = New System.Drawing.Size(211, 57)
        Me.Command30.TabIndex = 49
        Me.Command30.Text = "Import Tab."
        Me.Command30.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command30.UseVisualStyleBackColor = False
        '
        'Command29
        '
        Me.Command29.BackColor = System.Drawing.SystemColors.Control
        Me.Command29.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command29.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command29.Image = CType(resources.GetObject("Command29.Image"), System.Drawing.Image)
        Me.Command29.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command29.Location = New System.Drawing.Point(297, 115)
        Me.Command29.Name = "Command29"
        Me.Command29.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command29.Size = New System.Drawing.Size(211, 57)
        Me.Command29.TabIndex = 50
        Me.Command29.Text = "View rate."
        Me.Command29.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command29.UseVisualStyleBackColor = False
        '
        'Command18
        '
        Me.Command18.BackColor = System.Drawing.SystemColors.Control
        Me.Command18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command18.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command18.Image = CType(resources.GetObject("Command18.Image"), System.Drawing.Image)
        Me.Command18.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command18.Location = New System.Drawing.Point(86, 52)
        Me.Command18.Name = "Command18"
        Me.Command18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command18.Size = New System.Drawing.Size(211, 57)
        Me.Command18.TabIndex = 51
        Me.Command18.Text = "Download OER"
        Me.Command18.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command18.UseVisualStyleBackColor = False
        '
        '_SSTab3_TabPage2
        '
        Me._SSTab3_TabPage2.Controls.Add(Me.Command25)
        Me._SSTab3_TabPage2.Controls.Add(Me.Command32)
        Me._SSTab3_TabPage2.Controls.Add(Me.Command33)
        Me._SSTab3_TabPage2.Controls.Add(Me.Command34)
        Me._SSTab3_TabPage2.Location = New System.Drawing.Point(4, 22)
        Me._SSTab3_TabPage2.Name = "_SSTab3_TabPage2"
        Me._SSTab3_TabPage2.Size = New System.Drawing.Size(595, 225)
        Me._SSTab3_TabPage2.TabIndex = 2
        Me._SSTab3_TabPage2.Text = "UN"
        '
        'Command25
        '
        Me.Command25.BackColor = System.Drawing.SystemColors.Control
        Me.Command25.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command25.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command25.Image = CType(resources.GetObject("Command25.Image"), System.Drawing.Image)
        Me.Command25.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command25.Location = New System.Drawing.Point(96, 55)
        Me.Command25.Name = "Command25"
        Me.Command25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command25.Size = New System.Drawing.Size(201, 57)
        Me.Command25.TabIndex = 55
        Me.Command25.Text = "An Exchange Rates"
        Me.Command25.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command25.UseVisualStyleBackColor = False
        '
        'Command32
        '
        Me.Command32.BackColor = System.Drawing.SystemColors.Control
        Me.Command32.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command32.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command32.Image = CType(resources.GetObject("Command32.Image"), System.Drawing.Image)
        Me.Command32.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command32.Location = New System.Drawing.Point(297, 55)
        Me.Command32.Name = "Command32"
        Me.Command32.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command32.Size = New System.Drawing.Size(201, 57)
        Me.Command32.TabIndex = 54
        Me.Command32.Text = "Import UN Rate"
        Me.Command32.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command32.UseVisualStyleBackColor = False
        '
        'Command33
        '
        Me.Command33.BackColor = System.Drawing.SystemColors.Control
        Me.Command33.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command33.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command33.Image = CType(resources.GetObject("Command33.Image"), System.Drawing.Image)
        Me.Command33.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command33.Location = New System.Drawing.Point(96, 112)
        Me.Command33.Name = "Command33"
        Me.Command33.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command33.Size = New System.Drawing.Size(201, 57)
        Me.Command33.TabIndex = 53
        Me.Command33.Text = "UN - Enter rate"
        Me.Command33.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command33.UseVisualStyleBackColor = False
        '
        'Command34
        '
        Me.Command34.BackColor = System.Drawing.SystemColors.Control
        Me.Command34.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command34.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command34.Image = CType(resources.GetObject("Command34.Image"), System.Drawing.Image)
        Me.Command34.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command34.Location = New System.Drawing.Point(297, 112)
        Me.Command34.Name = "Command34"
        Me.Command34.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command34.Size = New System.Drawing.Size(201, 57)
        Me.Command34.TabIndex = 52
        Me.Command34.Text = "UN - Look rate"
        Me.Command34.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command34.UseVisualStyleBackColor = False
        '
        '_SSTab3_TabPage3
        '
        Me._SSTab3_TabPage3.Controls.Add(Me.Button1)
        Me._SSTab3_TabPage3.Controls.Add(Me.Button4)
        Me._SSTab3_TabPage3.Controls.Add(Me.Command7)
        Me._SSTab3_TabPage3.Controls.Add(Me.Command19)
        Me._SSTab3_TabPage3.Location = New System.Drawing.Point(4, 22)
        Me._SSTab3_TabPage3.Name = "_SSTab3_TabPage3"
        Me._SSTab3_TabPage3.Size = New System.Drawing.Size(595, 225)
        Me._SSTab3_TabPage3.TabIndex = 3
        Me._SSTab3_TabPage3.Text = "Utilities"
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.SystemColors.Control
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button1.Location = New System.Drawing.Point(93, 115)
        Me.Button1.Name = "Button1"
        Me.Button1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button1.Size = New System.Drawing.Size(201, 65)
        Me.Button1.TabIndex = 95
        Me.Button1.Text = "Replace ISO Currency Country"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button1.UseVisualStyleBackColor = False
        '
        'Button4
        '
        Me.Button4.BackColor = System.Drawing.SystemColors.Control
        Me.Button4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button4.Location = New System.Drawing.Point(300, 116)
        Me.Button4.Margin = New System.Windows.Forms.Padding(4)
        Me.Button4.Name = "Button4"
        Me.Button4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button4.Size = New System.Drawing.Size(201, 65)
        Me.Button4.TabIndex = 94
        Me.Button4.TabStop = False
        Me.Button4.Text = "Import Rate to A Currency"
        Me.Button4.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button4.UseVisualStyleBackColor = False
        '
        'Command7
        '
        Me.Command7.BackColor = System.Drawing.SystemColors.Control
        Me.Command7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command7.Image = CType(resources.GetObject("Command7.Image"), System.Drawing.Image)
        Me.Command7.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command7.Location = New System.Drawing.Point(93, 44)
        Me.Command7.Name = "Command7"
        Me.Command7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command7.Size = New System.Drawing.Size(201, 65)
        Me.Command7.TabIndex = 47
        Me.Command7.Text = "Export Rate Tables"
        Me.Command7.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command7.UseVisualStyleBackColor = False
        '
        'Command19
        '
        Me.Command19.BackColor = System.Drawing.SystemColors.Control
        Me.Command19.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command19.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command19.Image = CType(resources.GetObject("Command19.Image"), System.Drawing.Image)
        Me.Command19.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command19.Location = New System.Drawing.Point(300, 44)
        Me.Command19.Name = "Command19"
        Me.Command19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command19.Size = New System.Drawing.Size(201, 65)
        Me.Command19.TabIndex = 46
        Me.Command19.Text = "Tables Import Exchange Rates"
        Me.Command19.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command19.UseVisualStyleBackColor = False
        '
        '_SSTab1_TabPage1
        '
        Me._SSTab1_TabPage1.Controls.Add(Me.Command8)
        Me._SSTab1_TabPage1.Controls.Add(Me.Command17)
        Me._SSTab1_TabPage1.Controls.Add(Me.Command16)
        Me._SSTab1_TabPage1.Controls.Add(Me.Command15)
        Me._SSTab1_TabPage1.Controls.Add(Me.Command13)
        Me._SSTab1_TabPage1.Controls.Add(Me.Command9)
        Me._SSTab1_TabPage1.Controls.Add(Me.Command3)
        Me._SSTab1_TabPage1.Controls.Add(Me.Command6)
        Me._SSTab1_TabPage1.Controls.Add(Me.Command4)
        Me._SSTab1_TabPage1.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage1.Name = "_SSTab1_TabPage1"
        Me._SSTab1_TabPage1.Size = New System.Drawing.Size(759, 279)
        Me._SSTab1_TabPage1.TabIndex = 1
        Me._SSTab1_TabPage1.Text = "Views and prints"
        '
        'Command8
        '
        Me.Command8.BackColor = System.Drawing.SystemColors.Control
        Me.Command8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command8.Image = CType(resources.GetObject("Command8.Image"), System.Drawing.Image)
        Me.Command8.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command8.Location = New System.Drawing.Point(121, 23)
        Me.Command8.Name = "Command8"
        Me.Command8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command8.Size = New System.Drawing.Size(172, 49)
        Me.Command8.TabIndex = 13
        Me.Command8.Text = "Transfers"
        Me.Command8.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command8.UseVisualStyleBackColor = False
        '
        'Command17
        '
        Me.Command17.BackColor = System.Drawing.SystemColors.Control
        Me.Command17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command17.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command17.Image = CType(resources.GetObject("Command17.Image"), System.Drawing.Image)
        Me.Command17.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command17.Location = New System.Drawing.Point(293, 207)
        Me.Command17.Name = "Command17"
        Me.Command17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command17.Size = New System.Drawing.Size(172, 49)
        Me.Command17.TabIndex = 12
        Me.Command17.Text = "Sent currency to the branch"
        Me.Command17.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command17.UseVisualStyleBackColor = False
        '
        'Command16
        '
        Me.Command16.BackColor = System.Drawing.SystemColors.Control
        Me.Command16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command16.Image = CType(resources.GetObject("Command16.Image"), System.Drawing.Image)
        Me.Command16.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command16.Location = New System.Drawing.Point(121, 207)
        Me.Command16.Name = "Command16"
        Me.Command16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command16.Size = New System.Drawing.Size(172, 49)
        Me.Command16.TabIndex = 11
        Me.Command16.Text = "Sent currency to the branch/project"
        Me.Command16.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command16.UseVisualStyleBackColor = False
        '
        'Command15
        '
        Me.Command15.BackColor = System.Drawing.SystemColors.Control
        Me.Command15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command15.Image = CType(resources.GetObject("Command15.Image"), System.Drawing.Image)
        Me.Command15.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command15.Location = New System.Drawing.Point(465, 151)
        Me.Command15.Name = "Command15"
        Me.Command15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command15.Size = New System.Drawing.Size(172, 49)
        Me.Command15.TabIndex = 10
        Me.Command15.Text = "Sent currency to the branch"
        Me.Command15.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command15.UseVisualStyleBackColor = False
        '
        'Command13
        '
        Me.Command13.BackColor = System.Drawing.SystemColors.Control
        Me.Command13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command13.Image = CType(resources.GetObject("Command13.Image"), System.Drawing.Image)
        Me.Command13.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command13.Location = New System.Drawing.Point(293, 151)
        Me.Command13.Name = "Command13"
        Me.Command13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command13.Size = New System.Drawing.Size(172, 49)
        Me.Command13.TabIndex = 9
        Me.Command13.Text = "Movements of funds to projects"
        Me.Command13.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command13.UseVisualStyleBackColor = False
        '
        'Command9
        '
        Me.Command9.BackColor = System.Drawing.SystemColors.Control
        Me.Command9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command9.Image = CType(resources.GetObject("Command9.Image"), System.Drawing.Image)
        Me.Command9.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command9.Location = New System.Drawing.Point(121, 151)
        Me.Command9.Name = "Command9"
        Me.Command9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command9.Size = New System.Drawing.Size(172, 49)
        Me.Command9.TabIndex = 8
        Me.Command9.Text = "Curr received for pr. (progr.)"
        Me.Command9.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command9.UseVisualStyleBackColor = False
        '
        'Command3
        '
        Me.Command3.BackColor = System.Drawing.SystemColors.Control
        Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command3.Image = CType(resources.GetObject("Command3.Image"), System.Drawing.Image)
        Me.Command3.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command3.Location = New System.Drawing.Point(465, 95)
        Me.Command3.Name = "Command3"
        Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command3.Size = New System.Drawing.Size(172, 49)
        Me.Command3.TabIndex = 7
        Me.Command3.Text = "Curr received for project"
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
        Me.Command6.Location = New System.Drawing.Point(121, 95)
        Me.Command6.Name = "Command6"
        Me.Command6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command6.Size = New System.Drawing.Size(172, 49)
        Me.Command6.TabIndex = 6
        Me.Command6.Text = "Exchange Rates"
        Me.Command6.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command6.UseVisualStyleBackColor = False
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
        Me.Command4.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command4.Location = New System.Drawing.Point(293, 95)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(172, 49)
        Me.Command4.TabIndex = 5
        Me.Command4.Text = "Curr by projects"
        Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command4.UseVisualStyleBackColor = False
        '
        '_SSTab1_TabPage2
        '
        Me._SSTab1_TabPage2.Controls.Add(Me.SSTab2)
        Me._SSTab1_TabPage2.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage2.Name = "_SSTab1_TabPage2"
        Me._SSTab1_TabPage2.Size = New System.Drawing.Size(759, 279)
        Me._SSTab1_TabPage2.TabIndex = 2
        Me._SSTab1_TabPage2.Text = "Compute/Apply Rates"
        '
        'SSTab2
        '
        Me.SSTab2.Controls.Add(Me._SSTab2_TabPage0)
        Me.SSTab2.Controls.Add(Me._SSTab2_TabPage1)
        Me.SSTab2.Controls.Add(Me._SSTab2_TabPage2)
        Me.SSTab2.Controls.Add(Me.TabPage1)
        Me.SSTab2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.SSTab2.ItemSize = New System.Drawing.Size(42, 18)
        Me.SSTab2.Location = New System.Drawing.Point(103, 15)
        Me.SSTab2.Name = "SSTab2"
        Me.SSTab2.SelectedIndex = 0
        Me.SSTab2.Size = New System.Drawing.Size(553, 249)
        Me.SSTab2.TabIndex = 14
        '
        '_SSTab2_TabPage0
        '
        Me._SSTab2_TabPage0.Controls.Add(Me.Button5)
        Me._SSTab2_TabPage0.Controls.Add(Me.Button13)
        Me._SSTab2_TabPage0.Controls.Add(Me.ACommand1)
        Me._SSTab2_TabPage0.Controls.Add(Me.ACommand2)
        Me._SSTab2_TabPage0.Controls.Add(Me.ACommand8)
        Me._SSTab2_TabPage0.Controls.Add(Me.ACommand7)
        Me._SSTab2_TabPage0.Controls.Add(Me.ACommand15)
        Me._SSTab2_TabPage0.Controls.Add(Me.Command1)
        Me._SSTab2_TabPage0.Location = New System.Drawing.Point(4, 22)
        Me._SSTab2_TabPage0.Name = "_SSTab2_TabPage0"
        Me._SSTab2_TabPage0.Size = New System.Drawing.Size(545, 223)
        Me._SSTab2_TabPage0.TabIndex = 0
        Me._SSTab2_TabPage0.Text = "Project"
        '
        'Button5
        '
        Me.Button5.BackColor = System.Drawing.SystemColors.Control
        Me.Button5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button5.Location = New System.Drawing.Point(274, 113)
        Me.Button5.Name = "Button5"
        Me.Button5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button5.Size = New System.Drawing.Size(167, 65)
        Me.Button5.TabIndex = 167
        Me.Button5.Text = "Direct Exchanges"
        Me.Button5.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button5.UseVisualStyleBackColor = False
        '
        'Button13
        '
        Me.Button13.BackColor = System.Drawing.SystemColors.Control
        Me.Button13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button13.Image = CType(resources.GetObject("Button13.Image"), System.Drawing.Image)
        Me.Button13.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button13.Location = New System.Drawing.Point(274, 45)
        Me.Button13.Margin = New System.Windows.Forms.Padding(2)
        Me.Button13.Name = "Button13"
        Me.Button13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button13.Size = New System.Drawing.Size(167, 65)
        Me.Button13.TabIndex = 166
        Me.Button13.Text = "Convert Report"
        Me.Button13.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button13.UseVisualStyleBackColor = False
        '
        'ACommand1
        '
        Me.ACommand1.BackColor = System.Drawing.SystemColors.Control
        Me.ACommand1.Cursor = System.Windows.Forms.Cursors.Default
        Me.ACommand1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ACommand1.Image = CType(resources.GetObject("ACommand1.Image"), System.Drawing.Image)
        Me.ACommand1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ACommand1.Location = New System.Drawing.Point(103, 113)
        Me.ACommand1.Name = "ACommand1"
        Me.ACommand1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ACommand1.Size = New System.Drawing.Size(167, 65)
        Me.ACommand1.TabIndex = 19
        Me.ACommand1.Text = "Exchange Weighted Average"
        Me.ACommand1.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.ACommand1.UseVisualStyleBackColor = False
        '
        'ACommand2
        '
        Me.ACommand2.BackColor = System.Drawing.SystemColors.Control
        Me.ACommand2.Cursor = System.Windows.Forms.Cursors.Default
        Me.ACommand2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ACommand2.Image = CType(resources.GetObject("ACommand2.Image"), System.Drawing.Image)
        Me.ACommand2.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ACommand2.Location = New System.Drawing.Point(14, 176)
        Me.ACommand2.Name = "ACommand2"
        Me.ACommand2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ACommand2.Size = New System.Drawing.Size(111, 44)
        Me.ACommand2.TabIndex = 20
        Me.ACommand2.Text = "Apply Change"
        Me.ACommand2.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.ACommand2.UseVisualStyleBackColor = False
        Me.ACommand2.Visible = False
        '
        'ACommand8
        '
        Me.ACommand8.BackColor = System.Drawing.SystemColors.Control
        Me.ACommand8.Cursor = System.Windows.Forms.Cursors.Default
        Me.ACommand8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ACommand8.Image = CType(resources.GetObject("ACommand8.Image"), System.Drawing.Image)
        Me.ACommand8.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ACommand8.Location = New System.Drawing.Point(14, 176)
        Me.ACommand8.Name = "ACommand8"
        Me.ACommand8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ACommand8.Size = New System.Drawing.Size(111, 44)
        Me.ACommand8.TabIndex = 21
        Me.ACommand8.Text = "Apply Avg InforEuro"
        Me.ACommand8.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.ACommand8.UseVisualStyleBackColor = False
        Me.ACommand8.Visible = False
        '
        'ACommand7
        '
        Me.ACommand7.BackColor = System.Drawing.SystemColors.Control
        Me.ACommand7.Cursor = System.Windows.Forms.Cursors.Default
        Me.ACommand7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ACommand7.Image = CType(resources.GetObject("ACommand7.Image"), System.Drawing.Image)
        Me.ACommand7.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ACommand7.Location = New System.Drawing.Point(14, 176)
        Me.ACommand7.Name = "ACommand7"
        Me.ACommand7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ACommand7.Size = New System.Drawing.Size(111, 44)
        Me.ACommand7.TabIndex = 22
        Me.ACommand7.Text = "Apply InforEuro"
        Me.ACommand7.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.ACommand7.UseVisualStyleBackColor = False
        Me.ACommand7.Visible = False
        '
        'ACommand15
        '
        Me.ACommand15.BackColor = System.Drawing.SystemColors.Control
        Me.ACommand15.Cursor = System.Windows.Forms.Cursors.Default
        Me.ACommand15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ACommand15.Image = CType(resources.GetObject("ACommand15.Image"), System.Drawing.Image)
        Me.ACommand15.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ACommand15.Location = New System.Drawing.Point(14, 176)
        Me.ACommand15.Name = "ACommand15"
        Me.ACommand15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ACommand15.Size = New System.Drawing.Size(111, 44)
        Me.ACommand15.TabIndex = 23
        Me.ACommand15.Text = "Apply OER"
        Me.ACommand15.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.ACommand15.UseVisualStyleBackColor = False
        Me.ACommand15.Visible = False
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
        Me.Command1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command1.Location = New System.Drawing.Point(103, 45)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(167, 65)
        Me.Command1.TabIndex = 36
        Me.Command1.Text = "Exchange rate by Project"
        Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command1.UseVisualStyleBackColor = False
        '
        '_SSTab2_TabPage1
        '
        Me._SSTab2_TabPage1.Controls.Add(Me.ACommand16)
        Me._SSTab2_TabPage1.Controls.Add(Me.ACommand9)
        Me._SSTab2_TabPage1.Location = New System.Drawing.Point(4, 22)
        Me._SSTab2_TabPage1.Name = "_SSTab2_TabPage1"
        Me._SSTab2_TabPage1.Size = New System.Drawing.Size(545, 223)
        Me._SSTab2_TabPage1.TabIndex = 1
        Me._SSTab2_TabPage1.Text = "Country (to Euro)"
        '
        'ACommand16
        '
        Me.ACommand16.BackColor = System.Drawing.SystemColors.Control
        Me.ACommand16.Cursor = System.Windows.Forms.Cursors.Default
        Me.ACommand16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ACommand16.Image = CType(resources.GetObject("ACommand16.Image"), System.Drawing.Image)
        Me.ACommand16.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ACommand16.Location = New System.Drawing.Point(85, 73)
        Me.ACommand16.Name = "ACommand16"
        Me.ACommand16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ACommand16.Size = New System.Drawing.Size(185, 65)
        Me.ACommand16.TabIndex = 25
        Me.ACommand16.Text = "Apply InforEuro"
        Me.ACommand16.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.ACommand16.UseVisualStyleBackColor = False
        '
        'ACommand9
        '
        Me.ACommand9.BackColor = System.Drawing.SystemColors.Control
        Me.ACommand9.Cursor = System.Windows.Forms.Cursors.Default
        Me.ACommand9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ACommand9.Image = CType(resources.GetObject("ACommand9.Image"), System.Drawing.Image)
        Me.ACommand9.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ACommand9.Location = New System.Drawing.Point(277, 73)
        Me.ACommand9.Name = "ACommand9"
        Me.ACommand9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ACommand9.Size = New System.Drawing.Size(185, 65)
        Me.ACommand9.TabIndex = 24
        Me.ACommand9.Text = "Apply OER"
        Me.ACommand9.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.ACommand9.UseVisualStyleBackColor = False
        '
        '_SSTab2_TabPage2
        '
        Me._SSTab2_TabPage2.Controls.Add(Me.Command11)
        Me._SSTab2_TabPage2.Controls.Add(Me.ACommand13)
        Me._SSTab2_TabPage2.Controls.Add(Me.ACommand14)
        Me._SSTab2_TabPage2.Location = New System.Drawing.Point(4, 22)
        Me._SSTab2_TabPage2.Name = "_SSTab2_TabPage2"
        Me._SSTab2_TabPage2.Size = New System.Drawing.Size(545, 223)
        Me._SSTab2_TabPage2.TabIndex = 2
        Me._SSTab2_TabPage2.Text = "Branch (to Euro)"
        '
        'Command11
        '
        Me.Command11.BackColor = System.Drawing.SystemColors.Control
        Me.Command11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command11.Image = CType(resources.GetObject("Command11.Image"), System.Drawing.Image)
        Me.Command11.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command11.Location = New System.Drawing.Point(13, 79)
        Me.Command11.Name = "Command11"
        Me.Command11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command11.Size = New System.Drawing.Size(169, 65)
        Me.Command11.TabIndex = 37
        Me.Command11.Text = "Apply InforEuro by Branch Entering"
        Me.Command11.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command11.UseVisualStyleBackColor = False
        '
        'ACommand13
        '
        Me.ACommand13.BackColor = System.Drawing.SystemColors.Control
        Me.ACommand13.Cursor = System.Windows.Forms.Cursors.Default
        Me.ACommand13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ACommand13.Image = CType(resources.GetObject("ACommand13.Image"), System.Drawing.Image)
        Me.ACommand13.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ACommand13.Location = New System.Drawing.Point(363, 79)
        Me.ACommand13.Name = "ACommand13"
        Me.ACommand13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ACommand13.Size = New System.Drawing.Size(169, 65)
        Me.ACommand13.TabIndex = 28
        Me.ACommand13.Text = "Apply OER"
        Me.ACommand13.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.ACommand13.UseVisualStyleBackColor = False
        '
        'ACommand14
        '
        Me.ACommand14.BackColor = System.Drawing.SystemColors.Control
        Me.ACommand14.Cursor = System.Windows.Forms.Cursors.Default
        Me.ACommand14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ACommand14.Image = CType(resources.GetObject("ACommand14.Image"), System.Drawing.Image)
        Me.ACommand14.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ACommand14.Location = New System.Drawing.Point(188, 79)
        Me.ACommand14.Name = "ACommand14"
        Me.ACommand14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ACommand14.Size = New System.Drawing.Size(169, 65)
        Me.ACommand14.TabIndex = 27
        Me.ACommand14.Text = "Branch - Apply InforEuro"
        Me.ACommand14.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.ACommand14.UseVisualStyleBackColor = False
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.Button6)
        Me.TabPage1.Controls.Add(Me.Button3)
        Me.TabPage1.Controls.Add(Me.Button2)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(545, 223)
        Me.TabPage1.TabIndex = 3
        Me.TabPage1.Text = "BookKeeping"
        '
        'Button6
        '
        Me.Button6.BackColor = System.Drawing.SystemColors.Control
        Me.Button6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button6.Location = New System.Drawing.Point(81, 107)
        Me.Button6.Name = "Button6"
        Me.Button6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button6.Size = New System.Drawing.Size(169, 65)
        Me.Button6.TabIndex = 30
        Me.Button6.Text = "Convert all reports"
        Me.Button6.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button6.UseVisualStyleBackColor = False
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.SystemColors.Control
        Me.Button3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button3.Location = New System.Drawing.Point(273, 36)
        Me.Button3.Name = "Button3"
        Me.Button3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button3.Size = New System.Drawing.Size(169, 65)
        Me.Button3.TabIndex = 29
        Me.Button3.Text = "Official Exchange Rate"
        Me.Button3.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button3.UseVisualStyleBackColor = False
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.SystemColors.Control
        Me.Button2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button2.Location = New System.Drawing.Point(81, 36)
        Me.Button2.Name = "Button2"
        Me.Button2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button2.Size = New System.Drawing.Size(169, 65)
        Me.Button2.TabIndex = 28
        Me.Button2.Text = "InforEuro"
        Me.Button2.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button2.UseVisualStyleBackColor = False
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.CheckBox6)
        Me.TabPage3.Controls.Add(Me.CheckErr)
        Me.TabPage3.Controls.Add(Me.CheckBox5)
        Me.TabPage3.Controls.Add(Me.CheckBox4)
        Me.TabPage3.Controls.Add(Me.CheckBox3)
        Me.TabPage3.Controls.Add(Me.CheckBox2)
        Me.TabPage3.Controls.Add(Me.CheckBox1)
        Me.TabPage3.Controls.Add(Me.DataGridCambi)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(759, 279)
        Me.TabPage3.TabIndex = 3
        Me.TabPage3.Text = "Check ERR"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'CheckBox6
        '
        Me.CheckBox6.Location = New System.Drawing.Point(584, 6)
        Me.CheckBox6.Name = "CheckBox6"
        Me.CheckBox6.Size = New System.Drawing.Size(166, 17)
        Me.CheckBox6.TabIndex = 88
        Me.CheckBox6.Text = "Locked Exchange Rates"
        Me.CheckBox6.UseVisualStyleBackColor = True
        '
        'CheckErr
        '
        Me.CheckErr.AutoSize = True
        Me.CheckErr.Checked = True
        Me.CheckErr.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckErr.ForeColor = System.Drawing.Color.Navy
        Me.CheckErr.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CheckErr.Location = New System.Drawing.Point(31, 29)
        Me.CheckErr.Name = "CheckErr"
        Me.CheckErr.Size = New System.Drawing.Size(83, 17)
        Me.CheckErr.TabIndex = 81
        Me.CheckErr.Text = "Check ERR"
        Me.CheckErr.UseVisualStyleBackColor = True
        Me.CheckErr.Visible = False
        '
        'CheckBox5
        '
        Me.CheckBox5.Location = New System.Drawing.Point(453, 6)
        Me.CheckBox5.Name = "CheckBox5"
        Me.CheckBox5.Size = New System.Drawing.Size(123, 17)
        Me.CheckBox5.TabIndex = 87
        Me.CheckBox5.Text = "Fixed Rates Curr"
        Me.CheckBox5.UseVisualStyleBackColor = True
        '
        'CheckBox4
        '
        Me.CheckBox4.Location = New System.Drawing.Point(230, 6)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.Size = New System.Drawing.Size(133, 17)
        Me.CheckBox4.TabIndex = 86
        Me.CheckBox4.Text = "Direct Rates (man.)"
        Me.CheckBox4.UseVisualStyleBackColor = True
        '
        'CheckBox3
        '
        Me.CheckBox3.Location = New System.Drawing.Point(371, 6)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.Size = New System.Drawing.Size(74, 17)
        Me.CheckBox3.TabIndex = 85
        Me.CheckBox3.Text = "UN Rates"
        Me.CheckBox3.UseVisualStyleBackColor = True
        '
        'CheckBox2
        '
        Me.CheckBox2.Location = New System.Drawing.Point(108, 6)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.Size = New System.Drawing.Size(114, 17)
        Me.CheckBox2.TabIndex = 84
        Me.CheckBox2.Text = "Banca d`Italia"
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'CheckBox1
        '
        Me.CheckBox1.Location = New System.Drawing.Point(8, 6)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(92, 17)
        Me.CheckBox1.TabIndex = 83
        Me.CheckBox1.Text = "InforEuro"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'DataGridCambi
        '
        Me.DataGridCambi.AllowUserToAddRows = False
        Me.DataGridCambi.AllowUserToDeleteRows = False
        Me.DataGridCambi.AllowUserToOrderColumns = True
        Me.DataGridCambi.BackgroundColor = System.Drawing.Color.LemonChiffon
        Me.DataGridCambi.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.DataGridCambi.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.Color.White
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridCambi.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGridCambi.ColumnHeadersHeight = 36
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridCambi.DefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridCambi.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridCambi.Location = New System.Drawing.Point(7, 28)
        Me.DataGridCambi.Margin = New System.Windows.Forms.Padding(2)
        Me.DataGridCambi.Name = "DataGridCambi"
        Me.DataGridCambi.ReadOnly = True
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.Color.White
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridCambi.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.DataGridCambi.RowHeadersWidth = 20
        DataGridViewCellStyle4.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        DataGridViewCellStyle4.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        DataGridViewCellStyle4.SelectionForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGridCambi.RowsDefaultCellStyle = DataGridViewCellStyle4
        Me.DataGridCambi.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGridCambi.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.DataGridCambi.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        Me.DataGridCambi.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGridCambi.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridCambi.RowTemplate.Height = 18
        Me.DataGridCambi.RowTemplate.ReadOnly = True
        Me.DataGridCambi.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridCambi.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridCambi.ShowCellErrors = False
        Me.DataGridCambi.ShowEditingIcon = False
        Me.DataGridCambi.ShowRowErrors = False
        Me.DataGridCambi.Size = New System.Drawing.Size(746, 246)
        Me.DataGridCambi.StandardTab = True
        Me.DataGridCambi.TabIndex = 82
        Me.DataGridCambi.TabStop = False
        Me.DataGridCambi.VirtualMode = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Check2)
        Me.TabPage2.Controls.Add(Me.Label23)
        Me.TabPage2.Controls.Add(Me.CheckBox7)
        Me.TabPage2.Controls.Add(Me.CheckBox8)
        Me.TabPage2.Controls.Add(Me.CheckBox9)
        Me.TabPage2.Controls.Add(Me.CheckBox10)
        Me.TabPage2.Controls.Add(Me.CheckBox11)
        Me.TabPage2.Controls.Add(Me.DataGridMiss)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(759, 279)
        Me.TabPage2.TabIndex = 4
        Me.TabPage2.Text = "Missing Rates"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'Check2
        '
        Me.Check2.BackColor = System.Drawing.SystemColors.Control
        Me.Check2.Checked = True
        Me.Check2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check2.Location = New System.Drawing.Point(705, 39)
        Me.Check2.Name = "Check2"
        Me.Check2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check2.Size = New System.Drawing.Size(17, 15)
        Me.Check2.TabIndex = 95
        Me.Check2.TabStop = False
        Me.Check2.UseVisualStyleBackColor = False
        '
        'Label23
        '
        Me.Label23.BackColor = System.Drawing.SystemColors.Control
        Me.Label23.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label23.Location = New System.Drawing.Point(579, 38)
        Me.Label23.Name = "Label23"
        Me.Label23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label23.Size = New System.Drawing.Size(121, 15)
        Me.Label23.TabIndex = 96
        Me.Label23.Text = "Use Doc. Date"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CheckBox7
        '
        Me.CheckBox7.Location = New System.Drawing.Point(546, 15)
        Me.CheckBox7.Name = "CheckBox7"
        Me.CheckBox7.Size = New System.Drawing.Size(123, 17)
        Me.CheckBox7.TabIndex = 94
        Me.CheckBox7.Text = "Fixed Rates"
        Me.CheckBox7.UseVisualStyleBackColor = True
        '
        'CheckBox8
        '
        Me.CheckBox8.Location = New System.Drawing.Point(317, 15)
        Me.CheckBox8.Name = "CheckBox8"
        Me.CheckBox8.Size = New System.Drawing.Size(133, 17)
        Me.CheckBox8.TabIndex = 93
        Me.CheckBox8.Text = "Direct Rates (man.)"
        Me.CheckBox8.UseVisualStyleBackColor = True
        '
        'CheckBox9
        '
        Me.CheckBox9.Location = New System.Drawing.Point(461, 15)
        Me.CheckBox9.Name = "CheckBox9"
        Me.CheckBox9.Size = New System.Drawing.Size(74, 17)
        Me.CheckBox9.TabIndex = 92
        Me.CheckBox9.Text = "UN Rates"
        Me.CheckBox9.UseVisualStyleBackColor = True
        '
        'CheckBox10
        '
        Me.CheckBox10.Location = New System.Drawing.Point(192, 15)
        Me.CheckBox10.Name = "CheckBox10"
        Me.CheckBox10.Size = New System.Drawing.Size(114, 17)
        Me.CheckBox10.TabIndex = 91
        Me.CheckBox10.Text = "Banca d`Italia"
        Me.CheckBox10.UseVisualStyleBackColor = True
        '
        'CheckBox11
        '
        Me.CheckBox11.Location = New System.Drawing.Point(89, 15)
        Me.CheckBox11.Name = "CheckBox11"
        Me.CheckBox11.Size = New System.Drawing.Size(92, 17)
        Me.CheckBox11.TabIndex = 90
        Me.CheckBox11.Text = "InforEuro"
        Me.CheckBox11.UseVisualStyleBackColor = True
        '
        'DataGridMiss
        '
        Me.DataGridMiss.AllowUserToAddRows = False
        Me.DataGridMiss.AllowUserToDeleteRows = False
        Me.DataGridMiss.AllowUserToOrderColumns = True
        Me.DataGridMiss.BackgroundColor = System.Drawing.Color.Moccasin
        Me.DataGridMiss.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.DataGridMiss.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle5.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle5.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle5.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridMiss.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle5
        Me.DataGridMiss.ColumnHeadersHeight = 60
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle6.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        DataGridViewCellStyle6.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle6.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle6.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridMiss.DefaultCellStyle = DataGridViewCellStyle6
        Me.DataGridMiss.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridMiss.Location = New System.Drawing.Point(157, 38)
        Me.DataGridMiss.Name = "DataGridMiss"
        Me.DataGridMiss.ReadOnly = True
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle7.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle7.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle7.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle7.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle7.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridMiss.RowHeadersDefaultCellStyle = DataGridViewCellStyle7
        Me.DataGridMiss.RowHeadersWidth = 20
        Me.DataGridMiss.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.Moccasin
        Me.DataGridMiss.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.DataGridMiss.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.LightGray
        Me.DataGridMiss.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGridMiss.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridMiss.RowTemplate.Height = 18
        Me.DataGridMiss.RowTemplate.ReadOnly = True
        Me.DataGridMiss.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridMiss.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridMiss.ShowCellErrors = False
        Me.DataGridMiss.ShowEditingIcon = False
        Me.DataGridMiss.ShowRowErrors = False
        Me.DataGridMiss.Size = New System.Drawing.Size(416, 235)
        Me.DataGridMiss.StandardTab = True
        Me.DataGridMiss.TabIndex = 89
        Me.DataGridMiss.TabStop = False
        Me.DataGridMiss.VirtualMode = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(320, 40)
        Me.ProgressBar1.Maximum = 10000
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(337, 9)
        Me.ProgressBar1.TabIndex = 2
        Me.ProgressBar1.Visible = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(32, 384)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(281, 17)
        Me.Label1.TabIndex = 56
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(-148, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(1064, 25)
        Me.Label21.TabIndex = 0
        Me.Label21.Text = "EXCHANGE RATES"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CommonDialog1Open
        '
        Me.CommonDialog1Open.FileName = "OpenFileDialog1"
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'ACommand19
        '
        Me.ACommand19.BackColor = System.Drawing.SystemColors.Control
        Me.ACommand19.Cursor = System.Windows.Forms.Cursors.Default
        Me.ACommand19.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ACommand19.Image = CType(resources.GetObject("ACommand19.Image"), System.Drawing.Image)
        Me.ACommand19.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ACommand19.Location = New System.Drawing.Point(452, 367)
        Me.ACommand19.Name = "ACommand19"
        Me.ACommand19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ACommand19.Size = New System.Drawing.Size(153, 65)
        Me.ACommand19.TabIndex = 4
        Me.ACommand19.Text = "Utility Rates and Dates"
        Me.ACommand19.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.ACommand19.UseVisualStyleBackColor = False
        Me.ACommand19.Visible = False
        '
        'Command10
        '
        Me.Command10.BackColor = System.Drawing.SystemColors.Control
        Me.Command10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command10.Image = CType(resources.GetObject("Command10.Image"), System.Drawing.Image)
        Me.Command10.Location = New System.Drawing.Point(612, 367)
        Me.Command10.Name = "Command10"
        Me.Command10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command10.Size = New System.Drawing.Size(153, 65)
        Me.Command10.TabIndex = 1
        Me.Command10.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command10.UseVisualStyleBackColor = False
        '
        'Avvio_Cambi
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(768, 439)
        Me.Controls.Add(Me.Text1)
        Me.Controls.Add(Me.ACommand19)
        Me.Controls.Add(Me.SSTab1)
        Me.Controls.Add(Me.Command10)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label21)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.MaximizeBox = False
        Me.Name = "Avvio_Cambi"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Currencies"
        Me.SSTab1.ResumeLayout(False)
        Me._SSTab1_TabPage0.ResumeLayout(False)
        Me.SSTab3.ResumeLayout(False)
        Me._SSTab3_TabPage0.ResumeLayout(False)
        Me._SSTab3_TabPage1.ResumeLayout(False)
        Me._SSTab3_TabPage2.ResumeLayout(False)
        Me._SSTab3_TabPage3.ResumeLayout(False)
        Me._SSTab1_TabPage1.ResumeLayout(False)
        Me._SSTab1_TabPage2.ResumeLayout(False)
        Me.SSTab2.ResumeLayout(False)
        Me._SSTab2_TabPage0.ResumeLayout(False)
        Me._SSTab2_TabPage1.ResumeLayout(False)
        Me._SSTab2_TabPage2.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        CType(Me.DataGridCambi, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        CType(Me.DataGridMiss, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
