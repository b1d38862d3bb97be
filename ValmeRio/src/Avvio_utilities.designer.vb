Partial Class Avvio_utilities
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Avvio_utilities))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ComboLingua = New System.Windows.Forms.ComboBox()
        Me.Text1 = New System.Windows.Forms.TextBox()
        Me.Command7 = New System.Windows.Forms.Button()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.ProgressBar2 = New System.Windows.Forms.ProgressBar()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Command38 = New System.Windows.Forms.Button()
        Me.Command37 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Command34 = New System.Windows.Forms.Button()
        Me.Command35 = New System.Windows.Forms.Button()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Command17 = New System.Windows.Forms.Button()
        Me.Command13 = New System.Windows.Forms.Button()
        Me.Command18 = New System.Windows.Forms.Button()
        Me.Command6 = New System.Windows.Forms.Button()
        Me.Command12 = New System.Windows.Forms.Button()
        Me.TabPage0 = New System.Windows.Forms.TabPage()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Command9 = New System.Windows.Forms.Button()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.Command3 = New System.Windows.Forms.Button()
        Me.SSTabPage = New System.Windows.Forms.TabControl()
        Me.CommonDialog1Open = New System.Windows.Forms.OpenFileDialog()
        Me.DataGridD = New System.Windows.Forms.DataGridView()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage0.SuspendLayout()
        Me.SSTabPage.SuspendLayout()
        CType(Me.DataGridD, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ComboLingua
        '
        Me.ComboLingua.BackColor = System.Drawing.SystemColors.Window
        Me.ComboLingua.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComboLingua.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ComboLingua.Location = New System.Drawing.Point(0, 2)
        Me.ComboLingua.Margin = New System.Windows.Forms.Padding(4)
        Me.ComboLingua.Name = "ComboLingua"
        Me.ComboLingua.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboLingua.Size = New System.Drawing.Size(53, 21)
        Me.ComboLingua.TabIndex = 45
        Me.ComboLingua.Text = "IT"
        '
        'Text1
        '
        Me.Text1.AcceptsReturn = True
        Me.Text1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Text1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text1.Location = New System.Drawing.Point(4, 36)
        Me.Text1.Margin = New System.Windows.Forms.Padding(4)
        Me.Text1.MaxLength = 0
        Me.Text1.Name = "Text1"
        Me.Text1.ReadOnly = True
        Me.Text1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text1.Size = New System.Drawing.Size(405, 20)
        Me.Text1.TabIndex = 18
        Me.Text1.TabStop = False
        Me.Text1.Text = "Text1"
        '
        'Command7
        '
        Me.Command7.BackColor = System.Drawing.SystemColors.Control
        Me.Command7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command7.Image = CType(resources.GetObject("Command7.Image"), System.Drawing.Image)
        Me.Command7.Location = New System.Drawing.Point(348, 388)
        Me.Command7.Margin = New System.Windows.Forms.Padding(4)
        Me.Command7.Name = "Command7"
        Me.Command7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command7.Size = New System.Drawing.Size(114, 55)
        Me.Command7.TabIndex = 1
        Me.Command7.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command7.UseVisualStyleBackColor = False
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(-77, 0)
        Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(630, 31)
        Me.Label21.TabIndex = 0
        Me.Label21.Text = "Utilities"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'ProgressBar2
        '
        Me.ProgressBar2.Location = New System.Drawing.Point(7, 428)
        Me.ProgressBar2.Margin = New System.Windows.Forms.Padding(4)
        Me.ProgressBar2.Maximum = 10000
        Me.ProgressBar2.Name = "ProgressBar2"
        Me.ProgressBar2.Size = New System.Drawing.Size(312, 10)
        Me.ProgressBar2.TabIndex = 50
        Me.ProgressBar2.Visible = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(7, 410)
        Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(4)
        Me.ProgressBar1.Maximum = 10000
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(312, 10)
        Me.ProgressBar1.TabIndex = 49
        Me.ProgressBar1.Visible = False
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.DataGridD)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(455, 295)
        Me.TabPage1.TabIndex = 3
        Me.TabPage1.Text = "Check"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.Command38)
        Me.TabPage2.Controls.Add(Me.Command37)
        Me.TabPage2.Controls.Add(Me.Button2)
        Me.TabPage2.Controls.Add(Me.Command34)
        Me.TabPage2.Controls.Add(Me.Command35)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(455, 295)
        Me.TabPage2.TabIndex = 2
        Me.TabPage2.Text = "Translate"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'Command38
        '
        Me.Command38.BackColor = System.Drawing.SystemColors.Control
        Me.Command38.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command38.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command38.Image = CType(resources.GetObject("Command38.Image"), System.Drawing.Image)
        Me.Command38.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command38.Location = New System.Drawing.Point(43, 150)
        Me.Command38.Name = "Command38"
        Me.Command38.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command38.Size = New System.Drawing.Size(123, 51)
        Me.Command38.TabIndex = 56
        Me.Command38.Text = "Translate"
        Me.Command38.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command38.UseVisualStyleBackColor = False
        '
        'Command37
        '
        Me.Command37.BackColor = System.Drawing.SystemColors.Control
        Me.Command37.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command37.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command37.Image = CType(resources.GetObject("Command37.Image"), System.Drawing.Image)
        Me.Command37.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command37.Location = New System.Drawing.Point(166, 150)
        Me.Command37.Name = "Command37"
        Me.Command37.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command37.Size = New System.Drawing.Size(123, 51)
        Me.Command37.TabIndex = 55
        Me.Command37.Text = "Select Language"
        Me.Command37.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command37.UseVisualStyleBackColor = False
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.SystemColors.Control
        Me.Button2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button2.Location = New System.Drawing.Point(43, 93)
        Me.Button2.Name = "Button2"
        Me.Button2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button2.Size = New System.Drawing.Size(123, 51)
        Me.Button2.TabIndex = 51
        Me.Button2.Text = "Main Chart Of Account"
        Me.Button2.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button2.UseVisualStyleBackColor = False
        Me.Button2.Visible = False
        '
        'Command34
        '
        Me.Command34.BackColor = System.Drawing.SystemColors.Control
        Me.Command34.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command34.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command34.Image = CType(resources.GetObject("Command34.Image"), System.Drawing.Image)
        Me.Command34.Location = New System.Drawing.Point(289, 150)
        Me.Command34.Name = "Command34"
        Me.Command34.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command34.Size = New System.Drawing.Size(123, 51)
        Me.Command34.TabIndex = 52
        Me.Command34.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command34.UseVisualStyleBackColor = False
        '
        'Command35
        '
        Me.Command35.BackColor = System.Drawing.SystemColors.Control
        Me.Command35.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command35.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command35.Image = CType(resources.GetObject("Command35.Image"), System.Drawing.Image)
        Me.Command35.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command35.Location = New System.Drawing.Point(166, 93)
        Me.Command35.Name = "Command35"
        Me.Command35.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command35.Size = New System.Drawing.Size(123, 51)
        Me.Command35.TabIndex = 53
        Me.Command35.Text = "Titles"
        Me.Command35.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command35.UseVisualStyleBackColor = False
        Me.Command35.Visible = False
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Button1)
        Me.TabPage3.Controls.Add(Me.Command17)
        Me.TabPage3.Controls.Add(Me.Command13)
        Me.TabPage3.Controls.Add(Me.Command18)
        Me.TabPage3.Controls.Add(Me.Command6)
        Me.TabPage3.Controls.Add(Me.Command12)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(455, 295)
        Me.TabPage3.TabIndex = 1
        Me.TabPage3.Text = "Utilities"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.SystemColors.Control
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button1.Location = New System.Drawing.Point(158, 159)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4)
        Me.Button1.Name = "Button1"
        Me.Button1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button1.Size = New System.Drawing.Size(138, 65)
        Me.Button1.TabIndex = 25
        Me.Button1.Text = "Backups"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button1.UseVisualStyleBackColor = False
        '
        'Command17
        '
        Me.Command17.BackColor = System.Drawing.SystemColors.Control
        Me.Command17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command17.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command17.Image = CType(resources.GetObject("Command17.Image"), System.Drawing.Image)
        Me.Command17.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command17.Location = New System.Drawing.Point(296, 159)
        Me.Command17.Margin = New System.Windows.Forms.Padding(4)
        Me.Command17.Name = "Command17"
        Me.Command17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command17.Size = New System.Drawing.Size(138, 65)
        Me.Command17.TabIndex = 21
        Me.Command17.Text = "Synchro History"
        Me.Command17.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command17.UseVisualStyleBackColor = False
        '
        'Command13
        '
        Me.Command13.BackColor = System.Drawing.SystemColors.Control
        Me.Command13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command13.Image = CType(resources.GetObject("Command13.Image"), System.Drawing.Image)
        Me.Command13.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command13.Location = New System.Drawing.Point(158, 71)
        Me.Command13.Margin = New System.Windows.Forms.Padding(4)
        Me.Command13.Name = "Command13"
        Me.Command13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command13.Size = New System.Drawing.Size(138, 65)
        Me.Command13.TabIndex = 10
        Me.Command13.Text = "Restore File for Prints"
        Me.Command13.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command13.UseVisualStyleBackColor = False
        '
        'Command18
        '
        Me.Command18.BackColor = System.Drawing.SystemColors.Control
        Me.Command18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command18.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command18.Image = CType(resources.GetObject("Command18.Image"), System.Drawing.Image)
        Me.Command18.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command18.Location = New System.Drawing.Point(20, 71)
        Me.Command18.Margin = New System.Windows.Forms.Padding(4)
        Me.Command18.Name = "Command18"
        Me.Command18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command18.Size = New System.Drawing.Size(138, 65)
        Me.Command18.TabIndex = 22
        Me.Command18.Text = "Verify Book Keeping"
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
        Me.Command6.Location = New System.Drawing.Point(20, 159)
        Me.Command6.Margin = New System.Windows.Forms.Padding(4)
        Me.Command6.Name = "Command6"
        Me.Command6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command6.Size = New System.Drawing.Size(138, 65)
        Me.Command6.TabIndex = 11
        Me.Command6.Text = "WIP - Book Keeping"
        Me.Command6.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command6.UseVisualStyleBackColor = False
        Me.Command6.Visible = False
        '
        'Command12
        '
        Me.Command12.BackColor = System.Drawing.SystemColors.Control
        Me.Command12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command12.Image = CType(resources.GetObject("Command12.Image"), System.Drawing.Image)
        Me.Command12.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command12.Location = New System.Drawing.Point(296, 71)
        Me.Command12.Margin = New System.Windows.Forms.Padding(4)
        Me.Command12.Name = "Command12"
        Me.Command12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command12.Size = New System.Drawing.Size(138, 65)
        Me.Command12.TabIndex = 12
        Me.Command12.Text = "Connect Db for prints"
        Me.Command12.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command12.UseVisualStyleBackColor = False
        '
        'TabPage0
        '
        Me.TabPage0.Controls.Add(Me.Button4)
        Me.TabPage0.Controls.Add(Me.Button3)
        Me.TabPage0.Controls.Add(Me.Command1)
        Me.TabPage0.Controls.Add(Me.Command9)
        Me.TabPage0.Controls.Add(Me.Command2)
        Me.TabPage0.Controls.Add(Me.Command3)
        Me.TabPage0.Location = New System.Drawing.Point(4, 22)
        Me.TabPage0.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage0.Name = "TabPage0"
        Me.TabPage0.Size = New System.Drawing.Size(455, 295)
        Me.TabPage0.TabIndex = 0
        Me.TabPage0.Text = "Accounting Excel"
        Me.TabPage0.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.BackColor = System.Drawing.SystemColors.Control
        Me.Button4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button4.Location = New System.Drawing.Point(164, 181)
        Me.Button4.Margin = New System.Windows.Forms.Padding(4)
        Me.Button4.Name = "Button4"
        Me.Button4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button4.Size = New System.Drawing.Size(136, 54)
        Me.Button4.TabIndex = 9
        Me.Button4.Text = "Import Different to Different Currency"
        Me.Button4.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button4.UseVisualStyleBackColor = False
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.SystemColors.Control
        Me.Button3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button3.Location = New System.Drawing.Point(300, 181)
        Me.Button3.Margin = New System.Windows.Forms.Padding(4)
        Me.Button3.Name = "Button3"
        Me.Button3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button3.Size = New System.Drawing.Size(136, 54)
        Me.Button3.TabIndex = 8
        Me.Button3.Text = "Import Different to Different Currency and Euro"
        Me.Button3.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button3.UseVisualStyleBackColor = False
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
        Me.Command1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command1.Location = New System.Drawing.Point(163, 59)
        Me.Command1.Margin = New System.Windows.Forms.Padding(4)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(136, 54)
        Me.Command1.TabIndex = 4
        Me.Command1.Text = "Import Project"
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
        Me.Command9.Location = New System.Drawing.Point(19, 59)
        Me.Command9.Margin = New System.Windows.Forms.Padding(4)
        Me.Command9.Name = "Command9"
        Me.Command9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command9.Size = New System.Drawing.Size(136, 54)
        Me.Command9.TabIndex = 5
        Me.Command9.Text = "Export File by Project"
        Me.Command9.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command9.UseVisualStyleBackColor = False
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
        Me.Command2.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command2.Location = New System.Drawing.Point(19, 120)
        Me.Command2.Margin = New System.Windows.Forms.Padding(4)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(136, 54)
        Me.Command2.TabIndex = 6
        Me.Command2.Text = "Compute Data by Head Branch"
        Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command2.UseVisualStyleBackColor = False
        '
        'Command3
        '
        Me.Command3.BackColor = System.Drawing.SystemColors.Control
        Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command3.Image = CType(resources.GetObject("Command3.Image"), System.Drawing.Image)
        Me.Command3.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command3.Location = New System.Drawing.Point(164, 120)
        Me.Command3.Margin = New System.Windows.Forms.Padding(4)
        Me.Command3.Name = "Command3"
        Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command3.Size = New System.Drawing.Size(136, 54)
        Me.Command3.TabIndex = 7
        Me.Command3.Text = "Import Bookkeeping"
        Me.Command3.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command3.UseVisualStyleBackColor = False
        '
        'SSTabPage
        '
        Me.SSTabPage.Controls.Add(Me.TabPage1)
        Me.SSTabPage.Controls.Add(Me.TabPage0)
        Me.SSTabPage.Controls.Add(Me.TabPage3)
        Me.SSTabPage.Controls.Add(Me.TabPage2)
        Me.SSTabPage.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.SSTabPage.ItemSize = New System.Drawing.Size(42, 18)
        Me.SSTabPage.Location = New System.Drawing.Point(7, 64)
        Me.SSTabPage.Margin = New System.Windows.Forms.Padding(4)
        Me.SSTabPage.Name = "SSTabPage"
        Me.SSTabPage.SelectedIndex = 0
        Me.SSTabPage.Size = New System.Drawing.Size(463, 321)
        Me.SSTabPage.TabIndex = 4
        '
        'DataGridD
        '
        Me.DataGridD.AllowUserToAddRows = False
        Me.DataGridD.AllowUserToDeleteRows = False
        Me.DataGridD.AllowUserToOrderColumns = True
        Me.DataGridD.BackgroundColor = System.Drawing.SystemColors.Info
        Me.DataGridD.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.DataGridD.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridD.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridD.DefaultCellStyle = DataGridViewCellStyle2
        Me.DataGridD.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridD.Location = New System.Drawing.Point(51, 4)
        Me.DataGridD.Margin = New System.Windows.Forms.Padding(4)
        Me.DataGridD.Name = "DataGridD"
        Me.DataGridD.ReadOnly = True
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridD.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.DataGridD.RowHeadersWidth = 20
        Me.DataGridD.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGridD.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.DataGridD.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.LightGray
        Me.DataGridD.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGridD.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridD.RowTemplate.Height = 18
        Me.DataGridD.RowTemplate.ReadOnly = True
        Me.DataGridD.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridD.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridD.ShowCellErrors = False
        Me.DataGridD.ShowEditingIcon = False
        Me.DataGridD.ShowRowErrors = False
        Me.DataGridD.Size = New System.Drawing.Size(352, 286)
        Me.DataGridD.StandardTab = True
        Me.DataGridD.TabIndex = 98
        Me.DataGridD.TabStop = False
        Me.DataGridD.VirtualMode = True
        '
        'Avvio_utilities
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(476, 446)
        Me.Controls.Add(Me.ProgressBar2)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.ComboLingua)
        Me.Controls.Add(Me.Text1)
        Me.Controls.Add(Me.Command7)
        Me.Controls.Add(Me.SSTabPage)
        Me.Controls.Add(Me.Label21)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "Avvio_utilities"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage0.ResumeLayout(False)
        Me.SSTabPage.ResumeLayout(False)
        CType(Me.DataGridD, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Public WithEvents ProgressBar2 As System.Windows.Forms.ProgressBar
End Class
