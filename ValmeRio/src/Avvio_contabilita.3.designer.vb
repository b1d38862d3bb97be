Partial Class Avvio_contabilita
	Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Avvio_contabilita))
		Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
		Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
		Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Command71 = New System.Windows.Forms.Button
		Me.ComboLingua = New System.Windows.Forms.ComboBox
		Me.Text1 = New System.Windows.Forms.TextBox
		Me.Command33 = New System.Windows.Forms.Button
		Me.SSTab1 = New System.Windows.Forms.TabControl
		Me._SSTab1_TabPage0 = New System.Windows.Forms.TabPage
		Me.Button1 = New System.Windows.Forms.Button
		Me.Command7 = New System.Windows.Forms.Button
		Me.Command5 = New System.Windows.Forms.Button
		Me.Command2 = New System.Windows.Forms.Button
		Me.Command8 = New System.Windows.Forms.Button
		Me.Command11 = New System.Windows.Forms.Button
		Me.Command1 = New System.Windows.Forms.Button
		Me.Command9 = New System.Windows.Forms.Button
		Me.Command79 = New System.Windows.Forms.Button
		Me.Command10 = New System.Windows.Forms.Button
		Me.Command18 = New System.Windows.Forms.Button
		Me.TabPage1 = New System.Windows.Forms.TabPage
		Me.Button22 = New System.Windows.Forms.Button
		Me.DataGrid2 = New System.Windows.Forms.DataGridView
		Me.Button20 = New System.Windows.Forms.Button
		Me._SSTab1_TabPage1 = New System.Windows.Forms.TabPage
		Me.SSTab3 = New System.Windows.Forms.TabControl
		Me._SSTab3_TabPage1 = New System.Windows.Forms.TabPage
		Me.Button19 = New System.Windows.Forms.Button
		Me.Button7 = New System.Windows.Forms.Button
		Me.Button2 = New System.Windows.Forms.Button
		Me.Command67 = New System.Windows.Forms.Button
		Me._SSTab3_TabPage3 = New System.Windows.Forms.TabPage
		Me.Command63 = New System.Windows.Forms.Button
		Me.Command68 = New System.Windows.Forms.Button
		Me._SSTab3_TabPage0 = New System.Windows.Forms.TabPage
		Me.Command62 = New System.Windows.Forms.Button
		Me.Command69 = New System.Windows.Forms.Button
		Me._SSTab3_TabPage4 = New System.Windows.Forms.TabPage
		Me.Label0 = New System.Windows.Forms.TextBox
		Me.Command64 = New System.Windows.Forms.Button
		Me._SSTab3_TabPage2 = New System.Windows.Forms.TabPage
		Me.Button8 = New System.Windows.Forms.Button
		Me.Button9 = New System.Windows.Forms.Button
		Me.Button10 = New System.Windows.Forms.Button
		Me.Button11 = New System.Windows.Forms.Button
		Me.Button12 = New System.Windows.Forms.Button
		Me.Button13 = New System.Windows.Forms.Button
		Me.Button14 = New System.Windows.Forms.Button
		Me.Button15 = New System.Windows.Forms.Button
		Me.Button16 = New System.Windows.Forms.Button
		Me.Button17 = New System.Windows.Forms.Button
		Me.Button18 = New System.Windows.Forms.Button
		Me._SSTab1_TabPage2 = New System.Windows.Forms.TabPage
		Me.DataGrid1 = New System.Windows.Forms.DataGridView
		Me.Command80 = New System.Windows.Forms.Button
		Me.Command72 = New System.Windows.Forms.Button
		Me.Command73 = New System.Windows.Forms.Button
		Me.Command74 = New System.Windows.Forms.Button
		Me.Command75 = New System.Windows.Forms.Button
		Me.Button4 = New System.Windows.Forms.Button
		Me.Command66 = New System.Windows.Forms.Button
		Me.Button6 = New System.Windows.Forms.Button
		Me.Button5 = New System.Windows.Forms.Button
		Me.Button3 = New System.Windows.Forms.Button
		Me.Command52 = New System.Windows.Forms.Button
		Me.Command34 = New System.Windows.Forms.Button
		Me.Command51 = New System.Windows.Forms.Button
		Me.Command50 = New System.Windows.Forms.Button
		Me.Command32 = New System.Windows.Forms.Button
		Me.Command65 = New System.Windows.Forms.Button
		Me.Command78 = New System.Windows.Forms.Button
		Me.Command26 = New System.Windows.Forms.Button
		Me.Command4 = New System.Windows.Forms.Button
		Me.Label21 = New System.Windows.Forms.Label
		Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
		Me.SSTab1.SuspendLayout()
		Me._SSTab1_TabPage0.SuspendLayout()
		Me.TabPage1.SuspendLayout()
		CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).BeginInit()
		Me._SSTab1_TabPage1.SuspendLayout()
		Me.SSTab3.SuspendLayout()
		Me._SSTab3_TabPage1.SuspendLayout()
		Me._SSTab3_TabPage3.SuspendLayout()
		Me._SSTab3_TabPage0.SuspendLayout()
		Me._SSTab3_TabPage4.SuspendLayout()
		Me._SSTab3_TabPage2.SuspendLayout()
		Me._SSTab1_TabPage2.SuspendLayout()
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'Command71
		'
		Me.Command71.BackColor = System.Drawing.SystemColors.Control
		Me.Command71.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command71.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command71.Image = CType(resources.GetObject("Command71.Image"), System.Drawing.Image)
		Me.Command71.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command71.Location = New System.Drawing.Point(32, 400)
		Me.Command71.Name = "Command71"
		Me.Command71.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command71.Size = New System.Drawing.Size(167, 57)
		Me.Command71.TabIndex = 11
		Me.Command71.Text = "Ritenute Fiscali"
		Me.Command71.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.ToolTip1.SetToolTip(Me.Command71, "Usare solo se non utilizzate la Gestione dei Percipienti")
		Me.Command71.UseVisualStyleBackColor = False
		Me.Command71.Visible = False
		'
		'ComboLingua
		'
		Me.ComboLingua.BackColor = System.Drawing.SystemColors.Window
		Me.ComboLingua.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboLingua.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboLingua.Location = New System.Drawing.Point(0, 2)
		Me.ComboLingua.Name = "ComboLingua"
		Me.ComboLingua.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboLingua.Size = New System.Drawing.Size(41, 21)
		Me.ComboLingua.TabIndex = 13
		Me.ComboLingua.Text = "IT"
		'
		'Text1
		'
		Me.Text1.AcceptsReturn = True
		Me.Text1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.Text1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Text1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Text1.Location = New System.Drawing.Point(4, 32)
		Me.Text1.MaxLength = 0
		Me.Text1.Name = "Text1"
		Me.Text1.ReadOnly = True
		Me.Text1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Text1.Size = New System.Drawing.Size(305, 20)
		Me.Text1.TabIndex = 12
		Me.Text1.TabStop = False
		Me.Text1.Text = "Text1"
		'
		'Command33
		'
		Me.Command33.BackColor = System.Drawing.SystemColors.Control
		Me.Command33.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command33.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command33.Image = CType(resources.GetObject("Command33.Image"), System.Drawing.Image)
		Me.Command33.Location = New System.Drawing.Point(902, 400)
		Me.Command33.Name = "Command33"
		Me.Command33.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command33.Size = New System.Drawing.Size(161, 57)
		Me.Command33.TabIndex = 9
		Me.Command33.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command33.UseVisualStyleBackColor = False
		'
		'SSTab1
		'
		Me.SSTab1.Controls.Add(Me._SSTab1_TabPage0)
		Me.SSTab1.Controls.Add(Me.TabPage1)
		Me.SSTab1.Controls.Add(Me._SSTab1_TabPage1)
		Me.SSTab1.Controls.Add(Me._SSTab1_TabPage2)
		Me.SSTab1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.SSTab1.ItemSize = New System.Drawing.Size(42, 30)
		Me.SSTab1.Location = New System.Drawing.Point(4, 61)
		Me.SSTab1.Name = "SSTab1"
		Me.SSTab1.SelectedIndex = 0
		Me.SSTab1.Size = New System.Drawing.Size(1059, 321)
		Me.SSTab1.TabIndex = 1
		'
		'_SSTab1_TabPage0
		'
		Me._SSTab1_TabPage0.Controls.Add(Me.Button1)
		Me._SSTab1_TabPage0.Controls.Add(Me.Command7)
		Me._SSTab1_TabPage0.Controls.Add(Me.Command5)
		Me._SSTab1_TabPage0.Controls.Add(Me.Command2)
		Me._SSTab1_TabPage0.Controls.Add(Me.Command8)
		Me._SSTab1_TabPage0.Controls.Add(Me.Command11)
		Me._SSTab1_TabPage0.Controls.Add(Me.Command1)
		Me._SSTab1_TabPage0.Controls.Add(Me.Command9)
		Me._SSTab1_TabPage0.Controls.Add(Me.Command79)
		Me._SSTab1_TabPage0.Controls.Add(Me.Command10)
		Me._SSTab1_TabPage0.Controls.Add(Me.Command18)
		Me._SSTab1_TabPage0.Location = New System.Drawing.Point(4, 34)
		Me._SSTab1_TabPage0.Name = "_SSTab1_TabPage0"
		Me._SSTab1_TabPage0.Size = New System.Drawing.Size(1051, 283)
		Me._SSTab1_TabPage0.TabIndex = 0
		Me._SSTab1_TabPage0.Text = "Contabilità Generale"
		'
		'Button1
		'
		Me.Button1.BackColor = System.Drawing.SystemColors.Control
		Me.Button1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
		Me.Button1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Button1.Location = New System.Drawing.Point(529, 174)
		Me.Button1.Name = "Button1"
		Me.Button1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button1.Size = New System.Drawing.Size(167, 57)
		Me.Button1.TabIndex = 21
		Me.Button1.Text = "Ricerca errori Badge"
		Me.Button1.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Button1.UseVisualStyleBackColor = False
		'
		'Command7
		'
		Me.Command7.BackColor = System.Drawing.SystemColors.Control
		Me.Command7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command7.Image = CType(resources.GetObject("Command7.Image"), System.Drawing.Image)
		Me.Command7.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command7.Location = New System.Drawing.Point(529, 52)
		Me.Command7.Name = "Command7"
		Me.Command7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command7.Size = New System.Drawing.Size(167, 57)
		Me.Command7.TabIndex = 2
		Me.Command7.Text = "Canc. Serie P.Nota"
		Me.Command7.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command7.UseVisualStyleBackColor = False
		'
		'Command5
		'
		Me.Command5.BackColor = System.Drawing.SystemColors.Control
		Me.Command5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command5.Image = CType(resources.GetObject("Command5.Image"), System.Drawing.Image)
		Me.Command5.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command5.Location = New System.Drawing.Point(182, 52)
		Me.Command5.Name = "Command5"
		Me.Command5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command5.Size = New System.Drawing.Size(167, 57)
		Me.Command5.TabIndex = 3
		Me.Command5.Text = "Inserimento"
		Me.Command5.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command5.UseVisualStyleBackColor = False
		'
		'Command2
		'
		Me.Command2.BackColor = System.Drawing.SystemColors.Control
		Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
		Me.Command2.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command2.Location = New System.Drawing.Point(702, 52)
		Me.Command2.Name = "Command2"
		Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command2.Size = New System.Drawing.Size(167, 57)
		Me.Command2.TabIndex = 4
		Me.Command2.Text = "Ripartizione ai progetti"
		Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command2.UseVisualStyleBackColor = False
		'
		'Command8
		'
		Me.Command8.BackColor = System.Drawing.SystemColors.Control
		Me.Command8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command8.Image = CType(resources.GetObject("Command8.Image"), System.Drawing.Image)
		Me.Command8.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command8.Location = New System.Drawing.Point(356, 52)
		Me.Command8.Name = "Command8"
		Me.Command8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command8.Size = New System.Drawing.Size(167, 57)
		Me.Command8.TabIndex = 5
		Me.Command8.Text = "Correzione Contabilità "
		Me.Command8.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command8.UseVisualStyleBackColor = False
		'
		'Command11
		'
		Me.Command11.BackColor = System.Drawing.SystemColors.Control
		Me.Command11.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command11.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command11.Image = CType(resources.GetObject("Command11.Image"), System.Drawing.Image)
		Me.Command11.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command11.Location = New System.Drawing.Point(529, 115)
		Me.Command11.Name = "Command11"
		Me.Command11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command11.Size = New System.Drawing.Size(167, 57)
		Me.Command11.TabIndex = 7
		Me.Command11.Text = "Note di Addebito Donor"
		Me.Command11.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command11.UseVisualStyleBackColor = False
		'
		'Command1
		'
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
		Me.Command1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command1.Location = New System.Drawing.Point(356, 174)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(167, 57)
		Me.Command1.TabIndex = 18
		Me.Command1.Text = "Reg. Pagamento  Buste"
		Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command1.UseVisualStyleBackColor = False
		'
		'Command9
		'
		Me.Command9.BackColor = System.Drawing.SystemColors.Control
		Me.Command9.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command9.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command9.Image = CType(resources.GetObject("Command9.Image"), System.Drawing.Image)
		Me.Command9.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command9.Location = New System.Drawing.Point(702, 174)
		Me.Command9.Name = "Command9"
		Me.Command9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command9.Size = New System.Drawing.Size(167, 57)
		Me.Command9.TabIndex = 8
		Me.Command9.Text = "Ricerca errori"
		Me.Command9.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command9.UseVisualStyleBackColor = False
		'
		'Command79
		'
		Me.Command79.BackColor = System.Drawing.SystemColors.Control
		Me.Command79.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command79.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command79.Image = CType(resources.GetObject("Command79.Image"), System.Drawing.Image)
		Me.Command79.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command79.Location = New System.Drawing.Point(702, 115)
		Me.Command79.Name = "Command79"
		Me.Command79.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command79.Size = New System.Drawing.Size(167, 57)
		Me.Command79.TabIndex = 15
		Me.Command79.Text = "Cespiti - Gestione"
		Me.Command79.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command79.UseVisualStyleBackColor = False
		'
		'Command10
		'
		Me.Command10.BackColor = System.Drawing.SystemColors.Control
		Me.Command10.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command10.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command10.Image = CType(resources.GetObject("Command10.Image"), System.Drawing.Image)
		Me.Command10.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command10.Location = New System.Drawing.Point(183, 174)
		Me.Command10.Name = "Command10"
		Me.Command10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command10.Size = New System.Drawing.Size(167, 57)
		Me.Command10.TabIndex = 20
		Me.Command10.Text = "Pagamento  Percipienti"
		Me.Command10.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command10.UseVisualStyleBackColor = False
		'
		'Command18
		'
		Me.Command18.BackColor = System.Drawing.SystemColors.Control
		Me.Command18.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command18.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command18.Image = CType(resources.GetObject("Command18.Image"), System.Drawing.Image)
		Me.Command18.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command18.Location = New System.Drawing.Point(356, 115)
		Me.Command18.Name = "Command18"
		Me.Command18.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command18.Size = New System.Drawing.Size(167, 57)
		Me.Command18.TabIndex = 16
		Me.Command18.Text = "Gestione N.Debito Forfait"
		Me.Command18.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command18.UseVisualStyleBackColor = False
		'
		'TabPage1
		'
		Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
		Me.TabPage1.Controls.Add(Me.Button22)
		Me.TabPage1.Controls.Add(Me.DataGrid2)
		Me.TabPage1.Controls.Add(Me.Button20)
		Me.TabPage1.Location = New System.Drawing.Point(4, 34)
		Me.TabPage1.Name = "TabPage1"
		Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
		Me.TabPage1.Size = New System.Drawing.Size(1051, 283)
		Me.TabPage1.TabIndex = 3
		Me.TabPage1.Text = "Fatture Elettroniche"
		'
		'Button22
		'
		Me.Button22.BackColor = System.Drawing.SystemColors.Control
		Me.Button22.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button22.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button22.Image = CType(resources.GetObject("Button22.Image"), System.Drawing.Image)
		Me.Button22.Location = New System.Drawing.Point(958, 9)
		Me.Button22.Margin = New System.Windows.Forms.Padding(2)
		Me.Button22.Name = "Button22"
		Me.Button22.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button22.Size = New System.Drawing.Size(85, 55)
		Me.Button22.TabIndex = 107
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
		Me.DataGrid2.Size = New System.Drawing.Size(1037, 208)
		Me.DataGrid2.TabIndex = 101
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
		Me.Button20.TabIndex = 22
		Me.Button20.Text = "Importa Fatture Elettroniche"
		Me.Button20.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Button20.UseVisualStyleBackColor = False
		'
		'_SSTab1_TabPage1
		'
		Me._SSTab1_TabPage1.Controls.Add(Me.SSTab3)
		Me._SSTab1_TabPage1.Location = New System.Drawing.Point(4, 34)
		Me._SSTab1_TabPage1.Name = "_SSTab1_TabPage1"
		Me._SSTab1_TabPage1.Size = New System.Drawing.Size(1051, 283)
		Me._SSTab1_TabPage1.TabIndex = 1
		Me._SSTab1_TabPage1.Text = "Chiusure/Archivio"
		'
		'SSTab3
		'
		Me.SSTab3.Controls.Add(Me._SSTab3_TabPage1)
		Me.SSTab3.Controls.Add(Me._SSTab3_TabPage3)
		Me.SSTab3.Controls.Add(Me._SSTab3_TabPage0)
		Me.SSTab3.Controls.Add(Me._SSTab3_TabPage4)
		Me.SSTab3.Controls.Add(Me._SSTab3_TabPage2)
		Me.SSTab3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.SSTab3.ItemSize = New System.Drawing.Size(42, 30)
		Me.SSTab3.Location = New System.Drawing.Point(217, 27)
		Me.SSTab3.Name = "SSTab3"
		Me.SSTab3.SelectedIndex = 4
		Me.SSTab3.Size = New System.Drawing.Size(617, 233)
		Me.SSTab3.TabIndex = 21
		'
		'_SSTab3_TabPage1
		'
		Me._SSTab3_TabPage1.Controls.Add(Me.Button19)
		Me._SSTab3_TabPage1.Controls.Add(Me.Button7)
		Me._SSTab3_TabPage1.Controls.Add(Me.Button2)
		Me._SSTab3_TabPage1.Controls.Add(Me.Command67)
		Me._SSTab3_TabPage1.Location = New System.Drawing.Point(4, 34)
		Me._SSTab3_TabPage1.Name = "_SSTab3_TabPage1"
		Me._SSTab3_TabPage1.Size = New System.Drawing.Size(609, 195)
		Me._SSTab3_TabPage1.TabIndex = 1
		Me._SSTab3_TabPage1.Text = "Progetto a ONG"
		'
		'Button19
		'
		Me.Button19.BackColor = System.Drawing.SystemColors.Control
		Me.Button19.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button19.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button19.Image = CType(resources.GetObject("Button19.Image"), System.Drawing.Image)
		Me.Button19.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Button19.Location = New System.Drawing.Point(307, 102)
		Me.Button19.Name = "Button19"
		Me.Button19.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button19.Size = New System.Drawing.Size(176, 62)
		Me.Button19.TabIndex = 34
		Me.Button19.Text = "Controlla Aperture"
		Me.Button19.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Button19.UseVisualStyleBackColor = False
		'
		'Button7
		'
		Me.Button7.BackColor = System.Drawing.SystemColors.Control
		Me.Button7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button7.Image = CType(resources.GetObject("Button7.Image"), System.Drawing.Image)
		Me.Button7.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Button7.Location = New System.Drawing.Point(125, 34)
		Me.Button7.Name = "Button7"
		Me.Button7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button7.Size = New System.Drawing.Size(176, 62)
		Me.Button7.TabIndex = 33
		Me.Button7.Text = "Chiusure Bilancio Fine Es."
		Me.Button7.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Button7.UseVisualStyleBackColor = False
		'
		'Button2
		'
		Me.Button2.BackColor = System.Drawing.SystemColors.Control
		Me.Button2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
		Me.Button2.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Button2.Location = New System.Drawing.Point(125, 102)
		Me.Button2.Name = "Button2"
		Me.Button2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button2.Size = New System.Drawing.Size(176, 62)
		Me.Button2.TabIndex = 30
		Me.Button2.Text = "Chiusure Patrimoniali BADGE"
		Me.Button2.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Button2.UseVisualStyleBackColor = False
		'
		'Command67
		'
		Me.Command67.BackColor = System.Drawing.SystemColors.Control
		Me.Command67.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command67.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command67.Image = CType(resources.GetObject("Command67.Image"), System.Drawing.Image)
		Me.Command67.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command67.Location = New System.Drawing.Point(307, 34)
		Me.Command67.Name = "Command67"
		Me.Command67.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command67.Size = New System.Drawing.Size(176, 62)
		Me.Command67.TabIndex = 30
		Me.Command67.Text = "Contabilizza Chiusura progetto"
		Me.Command67.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command67.UseVisualStyleBackColor = False
		'
		'_SSTab3_TabPage3
		'
		Me._SSTab3_TabPage3.Controls.Add(Me.Command63)
		Me._SSTab3_TabPage3.Controls.Add(Me.Command68)
		Me._SSTab3_TabPage3.Location = New System.Drawing.Point(4, 34)
		Me._SSTab3_TabPage3.Name = "_SSTab3_TabPage3"
		Me._SSTab3_TabPage3.Size = New System.Drawing.Size(609, 195)
		Me._SSTab3_TabPage3.TabIndex = 3
		Me._SSTab3_TabPage3.Text = "Chiusure Bilancio"
		'
		'Command63
		'
		Me.Command63.BackColor = System.Drawing.SystemColors.Control
		Me.Command63.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command63.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command63.Image = CType(resources.GetObject("Command63.Image"), System.Drawing.Image)
		Me.Command63.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command63.Location = New System.Drawing.Point(304, 64)
		Me.Command63.Name = "Command63"
		Me.Command63.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command63.Size = New System.Drawing.Size(166, 66)
		Me.Command63.TabIndex = 34
		Me.Command63.Text = "Chiusure per Bilancio"
		Me.Command63.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command63.UseVisualStyleBackColor = False
		'
		'Command68
		'
		Me.Command68.BackColor = System.Drawing.SystemColors.Control
		Me.Command68.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command68.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command68.Image = CType(resources.GetObject("Command68.Image"), System.Drawing.Image)
		Me.Command68.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command68.Location = New System.Drawing.Point(138, 64)
		Me.Command68.Name = "Command68"
		Me.Command68.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command68.Size = New System.Drawing.Size(166, 66)
		Me.Command68.TabIndex = 35
		Me.Command68.Text = "Proventi Fine Esercizio"
		Me.Command68.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command68.UseVisualStyleBackColor = False
		'
		'_SSTab3_TabPage0
		'
		Me._SSTab3_TabPage0.Controls.Add(Me.Command62)
		Me._SSTab3_TabPage0.Controls.Add(Me.Command69)
		Me._SSTab3_TabPage0.Location = New System.Drawing.Point(4, 34)
		Me._SSTab3_TabPage0.Name = "_SSTab3_TabPage0"
		Me._SSTab3_TabPage0.Size = New System.Drawing.Size(609, 195)
		Me._SSTab3_TabPage0.TabIndex = 0
		Me._SSTab3_TabPage0.Text = "Protezioni"
		'
		'Command62
		'
		Me.Command62.BackColor = System.Drawing.SystemColors.Control
		Me.Command62.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command62.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command62.Image = CType(resources.GetObject("Command62.Image"), System.Drawing.Image)
		Me.Command62.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command62.Location = New System.Drawing.Point(311, 63)
		Me.Command62.Name = "Command62"
		Me.Command62.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command62.Size = New System.Drawing.Size(157, 60)
		Me.Command62.TabIndex = 32
		Me.Command62.Text = "Blocca Sede"
		Me.Command62.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command62.UseVisualStyleBackColor = False
		'
		'Command69
		'
		Me.Command69.BackColor = System.Drawing.SystemColors.Control
		Me.Command69.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command69.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command69.Image = CType(resources.GetObject("Command69.Image"), System.Drawing.Image)
		Me.Command69.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command69.Location = New System.Drawing.Point(123, 63)
		Me.Command69.Name = "Command69"
		Me.Command69.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command69.Size = New System.Drawing.Size(157, 60)
		Me.Command69.TabIndex = 33
		Me.Command69.Text = "Blocca Progetto"
		Me.Command69.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command69.UseVisualStyleBackColor = False
		'
		'_SSTab3_TabPage4
		'
		Me._SSTab3_TabPage4.Controls.Add(Me.Label0)
		Me._SSTab3_TabPage4.Controls.Add(Me.Command64)
		Me._SSTab3_TabPage4.Location = New System.Drawing.Point(4, 34)
		Me._SSTab3_TabPage4.Name = "_SSTab3_TabPage4"
		Me._SSTab3_TabPage4.Size = New System.Drawing.Size(609, 195)
		Me._SSTab3_TabPage4.TabIndex = 4
		Me._SSTab3_TabPage4.Text = "Archivia"
		'
		'Label0
		'
		Me.Label0.AcceptsReturn = True
		Me.Label0.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.Label0.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Label0.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Label0.Location = New System.Drawing.Point(15, 105)
		Me.Label0.MaxLength = 0
		Me.Label0.Name = "Label0"
		Me.Label0.ReadOnly = True
		Me.Label0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label0.Size = New System.Drawing.Size(381, 20)
		Me.Label0.TabIndex = 26
		Me.Label0.TabStop = False
		'
		'Command64
		'
		Me.Command64.BackColor = System.Drawing.SystemColors.Control
		Me.Command64.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command64.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command64.Image = CType(resources.GetObject("Command64.Image"), System.Drawing.Image)
		Me.Command64.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command64.Location = New System.Drawing.Point(402, 58)
		Me.Command64.Name = "Command64"
		Me.Command64.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command64.Size = New System.Drawing.Size(153, 69)
		Me.Command64.TabIndex = 36
		Me.Command64.Text = "Archiviazione progetti"
		Me.Command64.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command64.UseVisualStyleBackColor = False
		'
		'_SSTab3_TabPage2
		'
		Me._SSTab3_TabPage2.Controls.Add(Me.Button8)
		Me._SSTab3_TabPage2.Controls.Add(Me.Button9)
		Me._SSTab3_TabPage2.Controls.Add(Me.Button10)
		Me._SSTab3_TabPage2.Controls.Add(Me.Button11)
		Me._SSTab3_TabPage2.Controls.Add(Me.Button12)
		Me._SSTab3_TabPage2.Controls.Add(Me.Button13)
		Me._SSTab3_TabPage2.Controls.Add(Me.Button14)
		Me._SSTab3_TabPage2.Controls.Add(Me.Button15)
		Me._SSTab3_TabPage2.Controls.Add(Me.Button16)
		Me._SSTab3_TabPage2.Controls.Add(Me.Button17)
		Me._SSTab3_TabPage2.Controls.Add(Me.Button18)
		Me._SSTab3_TabPage2.Location = New System.Drawing.Point(4, 34)
		Me._SSTab3_TabPage2.Name = "_SSTab3_TabPage2"
		Me._SSTab3_TabPage2.Size = New System.Drawing.Size(609, 195)
		Me._SSTab3_TabPage2.TabIndex = 2
		Me._SSTab3_TabPage2.Text = "Patrimoniali a ONG"
		'
		'Button8
		'
		Me.Button8.BackColor = System.Drawing.SystemColors.Control
		Me.Button8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button8.Image = CType(resources.GetObject("Button8.Image"), System.Drawing.Image)
		Me.Button8.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Button8.Location = New System.Drawing.Point(3, 68)
		Me.Button8.Name = "Button8"
		Me.Button8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button8.Size = New System.Drawing.Size(146, 58)
		Me.Button8.TabIndex = 46
		Me.Button8.Text = "Chiusura Con G/Conto"
		Me.Button8.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Button8.UseVisualStyleBackColor = False
		'
		'Button9
		'
		Me.Button9.BackColor = System.Drawing.SystemColors.Control
		Me.Button9.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button9.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button9.Image = CType(resources.GetObject("Button9.Image"), System.Drawing.Image)
		Me.Button9.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Button9.Location = New System.Drawing.Point(3, 10)
		Me.Button9.Name = "Button9"
		Me.Button9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button9.Size = New System.Drawing.Size(146, 58)
		Me.Button9.TabIndex = 45
		Me.Button9.Text = "Giroconto Valuta"
		Me.Button9.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Button9.UseVisualStyleBackColor = False
		'
		'Button10
		'
		Me.Button10.BackColor = System.Drawing.SystemColors.Control
		Me.Button10.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button10.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button10.Image = CType(resources.GetObject("Button10.Image"), System.Drawing.Image)
		Me.Button10.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Button10.Location = New System.Drawing.Point(155, 10)
		Me.Button10.Name = "Button10"
		Me.Button10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button10.Size = New System.Drawing.Size(146, 58)
		Me.Button10.TabIndex = 44
		Me.Button10.Text = "Arrotondamenti"
		Me.Button10.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Button10.UseVisualStyleBackColor = False
		'
		'Button11
		'
		Me.Button11.BackColor = System.Drawing.SystemColors.Control
		Me.Button11.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button11.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button11.Image = CType(resources.GetObject("Button11.Image"), System.Drawing.Image)
		Me.Button11.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Button11.Location = New System.Drawing.Point(155, 126)
		Me.Button11.Name = "Button11"
		Me.Button11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button11.Size = New System.Drawing.Size(146, 58)
		Me.Button11.TabIndex = 43
		Me.Button11.Text = "Chiusure Patrimoniali BADGE"
		Me.Button11.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Button11.UseVisualStyleBackColor = False
		'
		'Button12
		'
		Me.Button12.BackColor = System.Drawing.SystemColors.Control
		Me.Button12.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button12.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button12.Image = CType(resources.GetObject("Button12.Image"), System.Drawing.Image)
		Me.Button12.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Button12.Location = New System.Drawing.Point(307, 126)
		Me.Button12.Name = "Button12"
		Me.Button12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button12.Size = New System.Drawing.Size(146, 58)
		Me.Button12.TabIndex = 36
		Me.Button12.Text = "Chiusure Automatiche Field"
		Me.Button12.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Button12.UseVisualStyleBackColor = False
		'
		'Button13
		'
		Me.Button13.BackColor = System.Drawing.SystemColors.Control
		Me.Button13.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button13.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button13.Image = CType(resources.GetObject("Button13.Image"), System.Drawing.Image)
		Me.Button13.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Button13.Location = New System.Drawing.Point(459, 10)
		Me.Button13.Name = "Button13"
		Me.Button13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button13.Size = New System.Drawing.Size(146, 58)
		Me.Button13.TabIndex = 37
		Me.Button13.Text = "Chiusura Invio  Fondi"
		Me.Button13.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Button13.UseVisualStyleBackColor = False
		'
		'Button14
		'
		Me.Button14.BackColor = System.Drawing.SystemColors.Control
		Me.Button14.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button14.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button14.Image = CType(resources.GetObject("Button14.Image"), System.Drawing.Image)
		Me.Button14.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Button14.Location = New System.Drawing.Point(3, 126)
		Me.Button14.Name = "Button14"
		Me.Button14.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button14.Size = New System.Drawing.Size(146, 58)
		Me.Button14.TabIndex = 38
		Me.Button14.Text = "Chiusure Automatiche Sedi"
		Me.Button14.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Button14.UseVisualStyleBackColor = False
		'
		'Button15
		'
		Me.Button15.BackColor = System.Drawing.SystemColors.Control
		Me.Button15.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button15.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button15.Image = CType(resources.GetObject("Button15.Image"), System.Drawing.Image)
		Me.Button15.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Button15.Location = New System.Drawing.Point(307, 10)
		Me.Button15.Name = "Button15"
		Me.Button15.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button15.Size = New System.Drawing.Size(146, 58)
		Me.Button15.TabIndex = 39
		Me.Button15.Text = "Registrazione Diff. Cambio"
		Me.Button15.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Button15.UseVisualStyleBackColor = False
		'
		'Button16
		'
		Me.Button16.BackColor = System.Drawing.Color.Red
		Me.Button16.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button16.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button16.Image = CType(resources.GetObject("Button16.Image"), System.Drawing.Image)
		Me.Button16.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Button16.Location = New System.Drawing.Point(514, 117)
		Me.Button16.Name = "Button16"
		Me.Button16.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button16.Size = New System.Drawing.Size(61, 58)
		Me.Button16.TabIndex = 40
		Me.Button16.Text = "Chiusure Patrimoniali Contatti"
		Me.Button16.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Button16.UseVisualStyleBackColor = False
		Me.Button16.Visible = False
		'
		'Button17
		'
		Me.Button17.BackColor = System.Drawing.SystemColors.Control
		Me.Button17.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button17.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button17.Image = CType(resources.GetObject("Button17.Image"), System.Drawing.Image)
		Me.Button17.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Button17.Location = New System.Drawing.Point(307, 68)
		Me.Button17.Name = "Button17"
		Me.Button17.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button17.Size = New System.Drawing.Size(146, 58)
		Me.Button17.TabIndex = 41
		Me.Button17.Text = "Chiusure Patrimoniali Progetti"
		Me.Button17.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Button17.UseVisualStyleBackColor = False
		'
		'Button18
		'
		Me.Button18.BackColor = System.Drawing.SystemColors.Control
		Me.Button18.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button18.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button18.Image = CType(resources.GetObject("Button18.Image"), System.Drawing.Image)
		Me.Button18.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Button18.Location = New System.Drawing.Point(155, 68)
		Me.Button18.Name = "Button18"
		Me.Button18.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button18.Size = New System.Drawing.Size(146, 58)
		Me.Button18.TabIndex = 42
		Me.Button18.Text = "Chiusure Automatiche Contatti"
		Me.Button18.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Button18.UseVisualStyleBackColor = False
		'
		'_SSTab1_TabPage2
		'
		Me._SSTab1_TabPage2.Controls.Add(Me.DataGrid1)
		Me._SSTab1_TabPage2.Controls.Add(Me.Command80)
		Me._SSTab1_TabPage2.Controls.Add(Me.Command72)
		Me._SSTab1_TabPage2.Controls.Add(Me.Command73)
		Me._SSTab1_TabPage2.Controls.Add(Me.Command74)
		Me._SSTab1_TabPage2.Controls.Add(Me.Command75)
		Me._SSTab1_TabPage2.Location = New System.Drawing.Point(4, 34)
		Me._SSTab1_TabPage2.Name = "_SSTab1_TabPage2"
		Me._SSTab1_TabPage2.Size = New System.Drawing.Size(1051, 283)
		Me._SSTab1_TabPage2.TabIndex = 2
		Me._SSTab1_TabPage2.Text = "Differenze Cambio"
		'
		'DataGrid1
		'
		Me.DataGrid1.AllowUserToAddRows = False
		Me.DataGrid1.AllowUserToDeleteRows = False
		Me.DataGrid1.AllowUserToOrderColumns = True
		Me.DataGrid1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.DataGrid1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
		Me.DataGrid1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
		Me.DataGrid1.Location = New System.Drawing.Point(200, 40)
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
		Me.DataGrid1.Size = New System.Drawing.Size(254, 203)
		Me.DataGrid1.StandardTab = True
		Me.DataGrid1.TabIndex = 44
		Me.DataGrid1.TabStop = False
		Me.DataGrid1.VirtualMode = True
		'
		'Command80
		'
		Me.Command80.BackColor = System.Drawing.SystemColors.Control
		Me.Command80.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command80.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command80.Image = CType(resources.GetObject("Command80.Image"), System.Drawing.Image)
		Me.Command80.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command80.Location = New System.Drawing.Point(721, 113)
		Me.Command80.Name = "Command80"
		Me.Command80.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command80.Size = New System.Drawing.Size(130, 65)
		Me.Command80.TabIndex = 38
		Me.Command80.Text = "Registrazione Manuale"
		Me.Command80.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command80.UseVisualStyleBackColor = False
		'
		'Command72
		'
		Me.Command72.BackColor = System.Drawing.SystemColors.Control
		Me.Command72.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command72.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command72.Image = CType(resources.GetObject("Command72.Image"), System.Drawing.Image)
		Me.Command72.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command72.Location = New System.Drawing.Point(461, 113)
		Me.Command72.Name = "Command72"
		Me.Command72.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command72.Size = New System.Drawing.Size(130, 65)
		Me.Command72.TabIndex = 39
		Me.Command72.Text = "Calcola Patrimoniali"
		Me.Command72.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command72.UseVisualStyleBackColor = False
		Me.Command72.Visible = False
		'
		'Command73
		'
		Me.Command73.BackColor = System.Drawing.SystemColors.Control
		Me.Command73.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command73.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command73.Image = CType(resources.GetObject("Command73.Image"), System.Drawing.Image)
		Me.Command73.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command73.Location = New System.Drawing.Point(461, 42)
		Me.Command73.Name = "Command73"
		Me.Command73.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command73.Size = New System.Drawing.Size(130, 65)
		Me.Command73.TabIndex = 40
		Me.Command73.Text = "Importa InforEuro"
		Me.Command73.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command73.UseVisualStyleBackColor = False
		'
		'Command74
		'
		Me.Command74.BackColor = System.Drawing.SystemColors.Control
		Me.Command74.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command74.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command74.Image = CType(resources.GetObject("Command74.Image"), System.Drawing.Image)
		Me.Command74.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command74.Location = New System.Drawing.Point(591, 42)
		Me.Command74.Name = "Command74"
		Me.Command74.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command74.Size = New System.Drawing.Size(130, 65)
		Me.Command74.TabIndex = 41
		Me.Command74.Text = "Importa UIC"
		Me.Command74.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command74.UseVisualStyleBackColor = False
		'
		'Command75
		'
		Me.Command75.BackColor = System.Drawing.SystemColors.Control
		Me.Command75.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command75.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command75.Image = CType(resources.GetObject("Command75.Image"), System.Drawing.Image)
		Me.Command75.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command75.Location = New System.Drawing.Point(591, 113)
		Me.Command75.Name = "Command75"
		Me.Command75.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command75.Size = New System.Drawing.Size(130, 65)
		Me.Command75.TabIndex = 42
		Me.Command75.Text = "Registra Patrimoniali"
		Me.Command75.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command75.UseVisualStyleBackColor = False
		'
		'Button4
		'
		Me.Button4.BackColor = System.Drawing.SystemColors.Control
		Me.Button4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
		Me.Button4.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Button4.Location = New System.Drawing.Point(526, 12)
		Me.Button4.Name = "Button4"
		Me.Button4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button4.Size = New System.Drawing.Size(122, 49)
		Me.Button4.TabIndex = 32
		Me.Button4.Text = "Giroconto Valuta Progetto"
		Me.Button4.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Button4.UseVisualStyleBackColor = False
		Me.Button4.Visible = False
		'
		'Command66
		'
		Me.Command66.BackColor = System.Drawing.SystemColors.Control
		Me.Command66.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command66.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command66.Image = CType(resources.GetObject("Command66.Image"), System.Drawing.Image)
		Me.Command66.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command66.Location = New System.Drawing.Point(476, 12)
		Me.Command66.Name = "Command66"
		Me.Command66.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command66.Size = New System.Drawing.Size(122, 49)
		Me.Command66.TabIndex = 31
		Me.Command66.Text = "Chiusura Patrimoniali Progetto"
		Me.Command66.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command66.UseVisualStyleBackColor = False
		Me.Command66.Visible = False
		'
		'Button6
		'
		Me.Button6.BackColor = System.Drawing.SystemColors.Control
		Me.Button6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
		Me.Button6.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Button6.Location = New System.Drawing.Point(556, 12)
		Me.Button6.Name = "Button6"
		Me.Button6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button6.Size = New System.Drawing.Size(122, 49)
		Me.Button6.TabIndex = 35
		Me.Button6.Text = "Chiusura Con G/Conto"
		Me.Button6.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Button6.UseVisualStyleBackColor = False
		Me.Button6.Visible = False
		'
		'Button5
		'
		Me.Button5.BackColor = System.Drawing.SystemColors.Control
		Me.Button5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
		Me.Button5.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Button5.Location = New System.Drawing.Point(552, 12)
		Me.Button5.Name = "Button5"
		Me.Button5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button5.Size = New System.Drawing.Size(122, 49)
		Me.Button5.TabIndex = 34
		Me.Button5.Text = "Giroconto Valuta"
		Me.Button5.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Button5.UseVisualStyleBackColor = False
		Me.Button5.Visible = False
		'
		'Button3
		'
		Me.Button3.BackColor = System.Drawing.SystemColors.Control
		Me.Button3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
		Me.Button3.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Button3.Location = New System.Drawing.Point(556, 12)
		Me.Button3.Name = "Button3"
		Me.Button3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button3.Size = New System.Drawing.Size(122, 49)
		Me.Button3.TabIndex = 31
		Me.Button3.Text = "Arrotondamenti"
		Me.Button3.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Button3.UseVisualStyleBackColor = False
		Me.Button3.Visible = False
		'
		'Command52
		'
		Me.Command52.BackColor = System.Drawing.SystemColors.Control
		Me.Command52.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command52.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command52.Image = CType(resources.GetObject("Command52.Image"), System.Drawing.Image)
		Me.Command52.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command52.Location = New System.Drawing.Point(462, 12)
		Me.Command52.Name = "Command52"
		Me.Command52.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command52.Size = New System.Drawing.Size(122, 49)
		Me.Command52.TabIndex = 22
		Me.Command52.Text = "Chiusure Automatiche Field"
		Me.Command52.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command52.UseVisualStyleBackColor = False
		Me.Command52.Visible = False
		'
		'Command34
		'
		Me.Command34.BackColor = System.Drawing.SystemColors.Control
		Me.Command34.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command34.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command34.Image = CType(resources.GetObject("Command34.Image"), System.Drawing.Image)
		Me.Command34.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command34.Location = New System.Drawing.Point(579, 12)
		Me.Command34.Name = "Command34"
		Me.Command34.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command34.Size = New System.Drawing.Size(122, 49)
		Me.Command34.TabIndex = 23
		Me.Command34.Text = "Chiusura Invio  Fondi"
		Me.Command34.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command34.UseVisualStyleBackColor = False
		Me.Command34.Visible = False
		'
		'Command51
		'
		Me.Command51.BackColor = System.Drawing.SystemColors.Control
		Me.Command51.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command51.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command51.Image = CType(resources.GetObject("Command51.Image"), System.Drawing.Image)
		Me.Command51.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command51.Location = New System.Drawing.Point(556, 12)
		Me.Command51.Name = "Command51"
		Me.Command51.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command51.Size = New System.Drawing.Size(122, 49)
		Me.Command51.TabIndex = 24
		Me.Command51.Text = "Chiusure Automatiche Sedi"
		Me.Command51.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command51.UseVisualStyleBackColor = False
		Me.Command51.Visible = False
		'
		'Command50
		'
		Me.Command50.BackColor = System.Drawing.SystemColors.Control
		Me.Command50.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command50.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command50.Image = CType(resources.GetObject("Command50.Image"), System.Drawing.Image)
		Me.Command50.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command50.Location = New System.Drawing.Point(580, 12)
		Me.Command50.Name = "Command50"
		Me.Command50.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command50.Size = New System.Drawing.Size(122, 49)
		Me.Command50.TabIndex = 25
		Me.Command50.Text = "Registrazione Diff. Cambio"
		Me.Command50.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command50.UseVisualStyleBackColor = False
		Me.Command50.Visible = False
		'
		'Command32
		'
		Me.Command32.BackColor = System.Drawing.Color.Red
		Me.Command32.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command32.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command32.Image = CType(resources.GetObject("Command32.Image"), System.Drawing.Image)
		Me.Command32.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command32.Location = New System.Drawing.Point(587, 12)
		Me.Command32.Name = "Command32"
		Me.Command32.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command32.Size = New System.Drawing.Size(61, 58)
		Me.Command32.TabIndex = 27
		Me.Command32.Text = "Chiusure Patrimoniali Contatti"
		Me.Command32.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command32.UseVisualStyleBackColor = False
		Me.Command32.Visible = False
		'
		'Command65
		'
		Me.Command65.BackColor = System.Drawing.SystemColors.Control
		Me.Command65.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command65.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command65.Image = CType(resources.GetObject("Command65.Image"), System.Drawing.Image)
		Me.Command65.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command65.Location = New System.Drawing.Point(556, 12)
		Me.Command65.Name = "Command65"
		Me.Command65.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command65.Size = New System.Drawing.Size(122, 49)
		Me.Command65.TabIndex = 28
		Me.Command65.Text = "Chiusure Patrimoniali Progetti"
		Me.Command65.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command65.UseVisualStyleBackColor = False
		Me.Command65.Visible = False
		'
		'Command78
		'
		Me.Command78.BackColor = System.Drawing.SystemColors.Control
		Me.Command78.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command78.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command78.Image = CType(resources.GetObject("Command78.Image"), System.Drawing.Image)
		Me.Command78.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command78.Location = New System.Drawing.Point(556, 12)
		Me.Command78.Name = "Command78"
		Me.Command78.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command78.Size = New System.Drawing.Size(122, 49)
		Me.Command78.TabIndex = 29
		Me.Command78.Text = "Chiusure Automatiche Contatti"
		Me.Command78.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command78.UseVisualStyleBackColor = False
		Me.Command78.Visible = False
		'
		'Command26
		'
		Me.Command26.BackColor = System.Drawing.SystemColors.Control
		Me.Command26.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command26.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command26.Image = CType(resources.GetObject("Command26.Image"), System.Drawing.Image)
		Me.Command26.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command26.Location = New System.Drawing.Point(205, 400)
		Me.Command26.Name = "Command26"
		Me.Command26.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command26.Size = New System.Drawing.Size(167, 57)
		Me.Command26.TabIndex = 14
		Me.Command26.Text = "Pagamento Acquisto"
		Me.Command26.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command26.UseVisualStyleBackColor = False
		Me.Command26.Visible = False
		'
		'Command4
		'
		Me.Command4.BackColor = System.Drawing.SystemColors.Control
		Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
		Me.Command4.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command4.Location = New System.Drawing.Point(375, 400)
		Me.Command4.Name = "Command4"
		Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command4.Size = New System.Drawing.Size(167, 57)
		Me.Command4.TabIndex = 19
		Me.Command4.Text = "Pagamento  Buste Loco"
		Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command4.UseVisualStyleBackColor = False
		Me.Command4.Visible = False
		'
		'Label21
		'
		Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label21.ForeColor = System.Drawing.Color.White
		Me.Label21.Location = New System.Drawing.Point(-252, 0)
		Me.Label21.Name = "Label21"
		Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label21.Size = New System.Drawing.Size(1571, 29)
		Me.Label21.TabIndex = 0
		Me.Label21.Text = "Contabilità"
		Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'ProgressBar1
		'
		Me.ProgressBar1.Location = New System.Drawing.Point(4, 384)
		Me.ProgressBar1.Maximum = 10000
		Me.ProgressBar1.Name = "ProgressBar1"
		Me.ProgressBar1.Size = New System.Drawing.Size(1059, 10)
		Me.ProgressBar1.TabIndex = 17
		Me.ProgressBar1.Visible = False
		'
		'Avvio_contabilita
		'
		Me._SSTab1_TabPage1.Text = "Closures/archive"
		Me._SSTab1_TabPage2.Text = "Exchange differences"
		Me._SSTab3_TabPage0.Text = "Protections"
		Me._SSTab3_TabPage1.Text = "Project to NGO"
		Me._SSTab3_TabPage2.Text = "Financial to NGO"
		Me._SSTab3_TabPage3.Text = "Annual closures"
		Me._SSTab3_TabPage4.Text = "Archieve"
		Me.Button1.Text = "Search Mistakes by BADGE"
		Me.Button10.Text = "Rounding"
		Me.Button11.Text = "Closing BADGE"
		Me.Button12.Text = "Automatic Closures Fields"
		Me.Button13.Text = "Closure Funds Sent"
		Me.Button14.Text = "Automatic Closures Fields"
		Me.Button15.Text = "Enter Exchange Differences"
		Me.Button16.Text = "Closures Deb/Creditors"
		Me.Button17.Text = "Closures Asset Projects"
		Me.Button18.Text = "Automatic Closures Deb/Creditor"
		Me.Button19.Text = "Check Openings"
		Me.Button2.Text = "Closing BADGE"
		Me.Button20.Text = "Import Electronic Invoices"
		Me.Button3.Text = "Rounding"
		Me.Button4.Text = "Diversion Currency Project"
		Me.Button5.Text = "Diversion of currencies"
		Me.Button6.Text = "Divert to close"
		Me.Button7.Text = "Closure for End of Period"
		Me.Button8.Text = "Divert to close"
		Me.Button9.Text = "Diversion of currencies"
		Me.Command1.Text = "Enter Staff Payment"
		Me.Command10.Text = "Payment perceiver"
		Me.Command11.Text = "Debit Note to Donor"
		Me.Command18.Text = "Managing Forfait"
		Me.Command2.Text = "Allocation to projects"
		Me.Command26.Text = "Purchases - settlement"
		Me.Command32.Text = "Closures Deb/Creditors"
		Me.Command34.Text = "Closure Funds Sent"
		Me.Command4.Text = "Payment to Staff"
		Me.Command5.Text = "Enter Book-Keeping"
		Me.Command50.Text = "Enter Exchange Differences"
		Me.Command51.Text = "Automatic Closures Fields"
		Me.Command52.Text = "Automatic Closures Fields"
		Me.Command62.Text = "Lock Branch"
		Me.Command63.Text = "Closure Fiscal Period"
		Me.Command64.Text = "Archiving projects"
		Me.Command65.Text = "Closures Asset Projects"
		Me.Command66.Text = "Closing Balances by Project"
		Me.Command67.Text = "Closing accounts by project"
		Me.Command68.Text = "Income Fiscal Year Ends"
		Me.Command69.Text = "Lock Project"
		Me.Command7.Text = "Delete Series from BK"
		Me.Command71.Text = "Withholding Tax"
		Me.Command72.Text = "Compute Financial"
		Me.Command73.Text = "Import InforEuro"
		Me.Command74.Text = "Import OER"
		Me.Command75.Text = "Asset Register"
		Me.Command78.Text = "Automatic Closures Deb/Creditor"
		Me.Command79.Text = "Fixed Assets - Management"
		Me.Command8.Text = "Edit Accounting"
		Me.Command80.Text = "Enter Manually"
		Me.Command9.Text = "Find errors"
		Me.Label21.Text = "Book-Keeping"
		Me.TabPage1.Text = "Electronic Invoices"
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(1067, 461)
		Me.Controls.Add(Me.Command52)
		Me.Controls.Add(Me.Button6)
		Me.Controls.Add(Me.ProgressBar1)
		Me.Controls.Add(Me.Button3)
		Me.Controls.Add(Me.Button5)
		Me.Controls.Add(Me.Command51)
		Me.Controls.Add(Me.Command34)
		Me.Controls.Add(Me.Command65)
		Me.Controls.Add(Me.Command78)
		Me.Controls.Add(Me.Command32)
		Me.Controls.Add(Me.Command50)
		Me.Controls.Add(Me.Button4)
		Me.Controls.Add(Me.ComboLingua)
		Me.Controls.Add(Me.Text1)
		Me.Controls.Add(Me.Command66)
		Me.Controls.Add(Me.Command33)
		Me.Controls.Add(Me.SSTab1)
		Me.Controls.Add(Me.Label21)
		Me.Controls.Add(Me.Command71)
		Me.Controls.Add(Me.Command4)
		Me.Controls.Add(Me.Command26)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(18, 51)
		Me.MaximizeBox = False
		Me.Name = "Avvio_contabilita"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Contabilità"
		Me.SSTab1.ResumeLayout(False)
		Me._SSTab1_TabPage0.ResumeLayout(False)
		Me.TabPage1.ResumeLayout(False)
		CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).EndInit()
		Me._SSTab1_TabPage1.ResumeLayout(False)
		Me.SSTab3.ResumeLayout(False)
		Me._SSTab3_TabPage1.ResumeLayout(False)
		Me._SSTab3_TabPage3.ResumeLayout(False)
		Me._SSTab3_TabPage0.ResumeLayout(False)
		Me._SSTab3_TabPage4.ResumeLayout(False)
		Me._SSTab3_TabPage4.PerformLayout()
		Me._SSTab3_TabPage2.ResumeLayout(False)
		Me._SSTab1_TabPage2.ResumeLayout(False)
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
End Class
