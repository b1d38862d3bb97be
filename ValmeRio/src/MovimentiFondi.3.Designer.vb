Partial Class MovimentiFondi
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MovimentiFondi))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.S_Report = New System.Windows.Forms.TextBox
        Me.ComboLingua = New System.Windows.Forms.ComboBox
        Me.CheckCBL73 = New System.Windows.Forms.CheckBox
        Me.CheckCBL72 = New System.Windows.Forms.CheckBox
        Me.CheckCBL71 = New System.Windows.Forms.CheckBox
        Me.SSTabCBL = New System.Windows.Forms.TabControl
        Me.SSTabCBL_TabPage0 = New System.Windows.Forms.TabPage
        Me.CheckCBL77 = New System.Windows.Forms.CheckBox
        Me.CheckCBL78 = New System.Windows.Forms.CheckBox
        Me.CheckCBL79 = New System.Windows.Forms.CheckBox
        Me.CheckCBL80 = New System.Windows.Forms.CheckBox
        Me.CheckCBL81 = New System.Windows.Forms.CheckBox
        Me.CheckCBL82 = New System.Windows.Forms.CheckBox
        Me.CheckCBL83 = New System.Windows.Forms.CheckBox
        Me.CheckCBL84 = New System.Windows.Forms.CheckBox
        Me.CheckCBL85 = New System.Windows.Forms.CheckBox
        Me.CheckCBL86 = New System.Windows.Forms.CheckBox
        Me.CheckCBL87 = New System.Windows.Forms.CheckBox
        Me.CheckCBL91 = New System.Windows.Forms.CheckBox
        Me.CheckCBL90 = New System.Windows.Forms.CheckBox
        Me.CheckCBL89 = New System.Windows.Forms.CheckBox
        Me.CheckCBL88 = New System.Windows.Forms.CheckBox
        Me.CheckCBL76 = New System.Windows.Forms.CheckBox
        Me.CheckCBL97 = New System.Windows.Forms.CheckBox
        Me.CheckCBL96 = New System.Windows.Forms.CheckBox
        Me.CheckCBL95 = New System.Windows.Forms.CheckBox
        Me.CheckCBL94 = New System.Windows.Forms.CheckBox
        Me.CheckCBL93 = New System.Windows.Forms.CheckBox
        Me.CheckCBL92 = New System.Windows.Forms.CheckBox
        Me.CheckCBL99 = New System.Windows.Forms.CheckBox
        Me.CheckCBL98 = New System.Windows.Forms.CheckBox
        Me.CheckCBL75 = New System.Windows.Forms.CheckBox
        Me.CheckCBL74 = New System.Windows.Forms.CheckBox
        Me.SSTabCBL_TabPage1 = New System.Windows.Forms.TabPage
        Me.CheckCBL46 = New System.Windows.Forms.CheckBox
        Me.CheckCBL47 = New System.Windows.Forms.CheckBox
        Me.CheckCBL48 = New System.Windows.Forms.CheckBox
        Me.CheckCBL52 = New System.Windows.Forms.CheckBox
        Me.CheckCBL55 = New System.Windows.Forms.CheckBox
        Me.CheckCBL57 = New System.Windows.Forms.CheckBox
        Me.CheckCBL56 = New System.Windows.Forms.CheckBox
        Me.CheckCBL51 = New System.Windows.Forms.CheckBox
        Me.CheckCBL50 = New System.Windows.Forms.CheckBox
        Me.CheckCBL49 = New System.Windows.Forms.CheckBox
        Me.CheckCBL54 = New System.Windows.Forms.CheckBox
        Me.CheckCBL68 = New System.Windows.Forms.CheckBox
        Me.CheckCBL69 = New System.Windows.Forms.CheckBox
        Me.CheckCBL70 = New System.Windows.Forms.CheckBox
        Me.CheckCBL53 = New System.Windows.Forms.CheckBox
        Me.CheckCBL58 = New System.Windows.Forms.CheckBox
        Me.CheckCBL59 = New System.Windows.Forms.CheckBox
        Me.CheckCBL60 = New System.Windows.Forms.CheckBox
        Me.CheckCBL61 = New System.Windows.Forms.CheckBox
        Me.CheckCBL62 = New System.Windows.Forms.CheckBox
        Me.CheckCBL63 = New System.Windows.Forms.CheckBox
        Me.CheckCBL64 = New System.Windows.Forms.CheckBox
        Me.CheckCBL65 = New System.Windows.Forms.CheckBox
        Me.CheckCBL66 = New System.Windows.Forms.CheckBox
        Me.CheckCBL67 = New System.Windows.Forms.CheckBox
        Me.SSTabCBL_TabPage2 = New System.Windows.Forms.TabPage
        Me.CheckCBL1_45 = New System.Windows.Forms.CheckBox
        Me.DataInizio = New System.Windows.Forms.TextBox
        Me.Text1 = New System.Windows.Forms.TextBox
        Me.Europrelievi = New System.Windows.Forms.TextBox
        Me.DataFine = New System.Windows.Forms.TextBox
        Me.DataCombo1 = New System.Windows.Forms.ComboBox
        Me.DataCombo2 = New System.Windows.Forms.ComboBox
        Me.DataSedeAmm = New System.Windows.Forms.ComboBox
        Me.DCValute = New System.Windows.Forms.ComboBox
        Me.Label22 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.SSTabCBL_TabPage3 = New System.Windows.Forms.TabPage
        Me.CommandCBL9 = New System.Windows.Forms.Button
        Me.CommandCBL8 = New System.Windows.Forms.Button
        Me.CommandCBL3 = New System.Windows.Forms.Button
        Me.CommandCBL34 = New System.Windows.Forms.Button
        Me.CommandCBL6 = New System.Windows.Forms.Button
        Me.CommandCBL4 = New System.Windows.Forms.Button
        Me.CheckCBL10 = New System.Windows.Forms.CheckBox
        Me.s_locale = New System.Windows.Forms.TextBox
        Me.s_euro = New System.Windows.Forms.TextBox
        Me.Command18 = New System.Windows.Forms.Button
        Me.CommandCBL1 = New System.Windows.Forms.Button
        Me.CommandCBL7 = New System.Windows.Forms.Button
        Me.CommandCBL5 = New System.Windows.Forms.Button
        Me.CommandCBL2 = New System.Windows.Forms.Button
        Me.CommonDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.DataGridCBL = New System.Windows.Forms.DataGridView
        Me.DataGridCBL2 = New System.Windows.Forms.DataGridView
        Me.DataGridCBL3 = New System.Windows.Forms.DataGridView
        Me.DataGridCBL4 = New System.Windows.Forms.DataGridView
        Me.Elenco = New System.Data.DataTable
        Me.Elenco2 = New System.Data.DataTable
        Me.Elenco3 = New System.Data.DataTable
        Me.Elenco4 = New System.Data.DataTable
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.CheckBL74 = New System.Windows.Forms.CheckBox
        Me.SSTabCBL.SuspendLayout()
        Me.SSTabCBL_TabPage0.SuspendLayout()
        Me.SSTabCBL_TabPage1.SuspendLayout()
        Me.SSTabCBL_TabPage2.SuspendLayout()
        Me.SSTabCBL_TabPage3.SuspendLayout()
        CType(Me.DataGridCBL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridCBL2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridCBL3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridCBL4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Elenco, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Elenco2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Elenco3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Elenco4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'S_Report
        '
        Me.S_Report.AcceptsReturn = True
        Me.S_Report.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.S_Report.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.S_Report.ForeColor = System.Drawing.SystemColors.WindowText
        Me.S_Report.Location = New System.Drawing.Point(1248, 225)
        Me.S_Report.Margin = New System.Windows.Forms.Padding(4)
        Me.S_Report.MaxLength = 0
        Me.S_Report.Name = "S_Report"
        Me.S_Report.ReadOnly = True
        Me.S_Report.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.S_Report.Size = New System.Drawing.Size(117, 20)
        Me.S_Report.TabIndex = 147
        Me.S_Report.TabStop = False
        Me.S_Report.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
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
        Me.ComboLingua.TabIndex = 142
        Me.ComboLingua.Text = "IT"
        '
        'CheckCBL73
        '
        Me.CheckCBL73.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.CheckCBL73.Checked = True
        Me.CheckCBL73.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckCBL73.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL73.ForeColor = System.Drawing.Color.White
        Me.CheckCBL73.Location = New System.Drawing.Point(1013, 131)
        Me.CheckCBL73.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL73.Name = "CheckCBL73"
        Me.CheckCBL73.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL73.Size = New System.Drawing.Size(147, 21)
        Me.CheckCBL73.TabIndex = 104
        Me.CheckCBL73.Text = "Group"
        Me.CheckCBL73.UseVisualStyleBackColor = False
        '
        'CheckCBL72
        '
        Me.CheckCBL72.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.CheckCBL72.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL72.ForeColor = System.Drawing.Color.White
        Me.CheckCBL72.Location = New System.Drawing.Point(1013, 110)
        Me.CheckCBL72.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL72.Name = "CheckCBL72"
        Me.CheckCBL72.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL72.Size = New System.Drawing.Size(147, 21)
        Me.CheckCBL72.TabIndex = 103
        Me.CheckCBL72.Text = "Sum By B.Line and Project"
        Me.CheckCBL72.UseVisualStyleBackColor = False
        '
        'CheckCBL71
        '
        Me.CheckCBL71.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.CheckCBL71.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL71.ForeColor = System.Drawing.Color.White
        Me.CheckCBL71.Location = New System.Drawing.Point(1013, 89)
        Me.CheckCBL71.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL71.Name = "CheckCBL71"
        Me.CheckCBL71.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL71.Size = New System.Drawing.Size(147, 21)
        Me.CheckCBL71.TabIndex = 102
        Me.CheckCBL71.Text = "Sum By B.Line + Branch"
        Me.CheckCBL71.UseVisualStyleBackColor = False
        '
        'SSTabCBL
        '
        Me.SSTabCBL.Controls.Add(Me.SSTabCBL_TabPage0)
        Me.SSTabCBL.Controls.Add(Me.SSTabCBL_TabPage1)
        Me.SSTabCBL.Controls.Add(Me.SSTabCBL_TabPage2)
        Me.SSTabCBL.Controls.Add(Me.SSTabCBL_TabPage3)
        Me.SSTabCBL.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.SSTabCBL.ItemSize = New System.Drawing.Size(42, 18)
        Me.SSTabCBL.Location = New System.Drawing.Point(5, 39)
        Me.SSTabCBL.Margin = New System.Windows.Forms.Padding(4)
        Me.SSTabCBL.Name = "SSTabCBL"
        Me.SSTabCBL.SelectedIndex = 0
        Me.SSTabCBL.Size = New System.Drawing.Size(1004, 208)
        Me.SSTabCBL.TabIndex = 11
        '
        'SSTabCBL_TabPage0
        '
        Me.SSTabCBL_TabPage0.Controls.Add(Me.CheckCBL77)
        Me.SSTabCBL_TabPage0.Controls.Add(Me.CheckCBL78)
        Me.SSTabCBL_TabPage0.Controls.Add(Me.CheckCBL79)
        Me.SSTabCBL_TabPage0.Controls.Add(Me.CheckCBL80)
        Me.SSTabCBL_TabPage0.Controls.Add(Me.CheckCBL81)
        Me.SSTabCBL_TabPage0.Controls.Add(Me.CheckCBL82)
        Me.SSTabCBL_TabPage0.Controls.Add(Me.CheckCBL83)
        Me.SSTabCBL_TabPage0.Controls.Add(Me.CheckCBL84)
        Me.SSTabCBL_TabPage0.Controls.Add(Me.CheckCBL85)
        Me.SSTabCBL_TabPage0.Controls.Add(Me.CheckCBL86)
        Me.SSTabCBL_TabPage0.Controls.Add(Me.CheckCBL87)
        Me.SSTabCBL_TabPage0.Controls.Add(Me.CheckCBL91)
        Me.SSTabCBL_TabPage0.Controls.Add(Me.CheckCBL90)
        Me.SSTabCBL_TabPage0.Controls.Add(Me.CheckCBL89)
        Me.SSTabCBL_TabPage0.Controls.Add(Me.CheckCBL88)
        Me.SSTabCBL_TabPage0.Controls.Add(Me.CheckCBL76)
        Me.SSTabCBL_TabPage0.Controls.Add(Me.CheckCBL97)
        Me.SSTabCBL_TabPage0.Controls.Add(Me.CheckCBL96)
        Me.SSTabCBL_TabPage0.Controls.Add(Me.CheckCBL95)
        Me.SSTabCBL_TabPage0.Controls.Add(Me.CheckCBL94)
        Me.SSTabCBL_TabPage0.Controls.Add(Me.CheckCBL93)
        Me.SSTabCBL_TabPage0.Controls.Add(Me.CheckCBL92)
        Me.SSTabCBL_TabPage0.Controls.Add(Me.CheckCBL99)
        Me.SSTabCBL_TabPage0.Controls.Add(Me.CheckCBL98)
        Me.SSTabCBL_TabPage0.Controls.Add(Me.CheckCBL75)
        Me.SSTabCBL_TabPage0.Controls.Add(Me.CheckCBL74)
        Me.SSTabCBL_TabPage0.Location = New System.Drawing.Point(4, 22)
        Me.SSTabCBL_TabPage0.Margin = New System.Windows.Forms.Padding(4)
        Me.SSTabCBL_TabPage0.Name = "SSTabCBL_TabPage0"
        Me.SSTabCBL_TabPage0.Size = New System.Drawing.Size(996, 182)
        Me.SSTabCBL_TabPage0.TabIndex = 0
        Me.SSTabCBL_TabPage0.Text = "Curr /Financial"
        '
        'CheckCBL77
        '
        Me.CheckCBL77.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL77.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL77.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckCBL77.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL77.Location = New System.Drawing.Point(4, 7)
        Me.CheckCBL77.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL77.Name = "CheckCBL77"
        Me.CheckCBL77.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL77.Size = New System.Drawing.Size(320, 15)
        Me.CheckCBL77.TabIndex = 12
        Me.CheckCBL77.Text = "Microsoft ...."
        Me.CheckCBL77.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.CheckCBL77.UseVisualStyleBackColor = False
        '
        'CheckCBL78
        '
        Me.CheckCBL78.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL78.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL78.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL78.Location = New System.Drawing.Point(4, 28)
        Me.CheckCBL78.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL78.Name = "CheckCBL78"
        Me.CheckCBL78.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL78.Size = New System.Drawing.Size(320, 15)
        Me.CheckCBL78.TabIndex = 13
        Me.CheckCBL78.UseVisualStyleBackColor = False
        '
        'CheckCBL79
        '
        Me.CheckCBL79.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL79.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL79.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL79.Location = New System.Drawing.Point(4, 49)
        Me.CheckCBL79.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL79.Name = "CheckCBL79"
        Me.CheckCBL79.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL79.Size = New System.Drawing.Size(320, 15)
        Me.CheckCBL79.TabIndex = 14
        Me.CheckCBL79.UseVisualStyleBackColor = False
        '
        'CheckCBL80
        '
        Me.CheckCBL80.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL80.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL80.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL80.Location = New System.Drawing.Point(4, 70)
        Me.CheckCBL80.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL80.Name = "CheckCBL80"
        Me.CheckCBL80.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL80.Size = New System.Drawing.Size(320, 15)
        Me.CheckCBL80.TabIndex = 15
        Me.CheckCBL80.UseVisualStyleBackColor = False
        '
        'CheckCBL81
        '
        Me.CheckCBL81.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL81.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL81.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL81.Location = New System.Drawing.Point(4, 91)
        Me.CheckCBL81.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL81.Name = "CheckCBL81"
        Me.CheckCBL81.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL81.Size = New System.Drawing.Size(320, 15)
        Me.CheckCBL81.TabIndex = 16
        Me.CheckCBL81.UseVisualStyleBackColor = False
        '
        'CheckCBL82
        '
        Me.CheckCBL82.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL82.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL82.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL82.Location = New System.Drawing.Point(4, 112)
        Me.CheckCBL82.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL82.Name = "CheckCBL82"
        Me.CheckCBL82.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL82.Size = New System.Drawing.Size(320, 15)
        Me.CheckCBL82.TabIndex = 17
        Me.CheckCBL82.UseVisualStyleBackColor = False
        '
        'CheckCBL83
        '
        Me.CheckCBL83.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL83.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL83.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL83.Location = New System.Drawing.Point(4, 133)
        Me.CheckCBL83.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL83.Name = "CheckCBL83"
        Me.CheckCBL83.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL83.Size = New System.Drawing.Size(320, 15)
        Me.CheckCBL83.TabIndex = 29
        Me.CheckCBL83.UseVisualStyleBackColor = False
        '
        'CheckCBL84
        '
        Me.CheckCBL84.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL84.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL84.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL84.Location = New System.Drawing.Point(4, 153)
        Me.CheckCBL84.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL84.Name = "CheckCBL84"
        Me.CheckCBL84.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL84.Size = New System.Drawing.Size(320, 15)
        Me.CheckCBL84.TabIndex = 30
        Me.CheckCBL84.UseVisualStyleBackColor = False
        '
        'CheckCBL85
        '
        Me.CheckCBL85.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL85.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL85.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL85.Location = New System.Drawing.Point(324, 7)
        Me.CheckCBL85.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL85.Name = "CheckCBL85"
        Me.CheckCBL85.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL85.Size = New System.Drawing.Size(320, 15)
        Me.CheckCBL85.TabIndex = 31
        Me.CheckCBL85.UseVisualStyleBackColor = False
        '
        'CheckCBL86
        '
        Me.CheckCBL86.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL86.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL86.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL86.Location = New System.Drawing.Point(324, 28)
        Me.CheckCBL86.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL86.Name = "CheckCBL86"
        Me.CheckCBL86.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL86.Size = New System.Drawing.Size(320, 15)
        Me.CheckCBL86.TabIndex = 32
        Me.CheckCBL86.UseVisualStyleBackColor = False
        '
        'CheckCBL87
        '
        Me.CheckCBL87.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL87.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL87.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL87.Location = New System.Drawing.Point(324, 49)
        Me.CheckCBL87.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL87.Name = "CheckCBL87"
        Me.CheckCBL87.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL87.Size = New System.Drawing.Size(320, 15)
        Me.CheckCBL87.TabIndex = 33
        Me.CheckCBL87.UseVisualStyleBackColor = False
        '
        'CheckCBL91
        '
        Me.CheckCBL91.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL91.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL91.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL91.Location = New System.Drawing.Point(324, 133)
        Me.CheckCBL91.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL91.Name = "CheckCBL91"
        Me.CheckCBL91.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL91.Size = New System.Drawing.Size(320, 15)
        Me.CheckCBL91.TabIndex = 34
        Me.CheckCBL91.UseVisualStyleBackColor = False
        '
        'CheckCBL90
        '
        Me.CheckCBL90.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL90.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL90.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL90.Location = New System.Drawing.Point(324, 112)
        Me.CheckCBL90.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL90.Name = "CheckCBL90"
        Me.CheckCBL90.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL90.Size = New System.Drawing.Size(320, 15)
        Me.CheckCBL90.TabIndex = 45
        Me.CheckCBL90.UseVisualStyleBackColor = False
        '
        'CheckCBL89
        '
        Me.CheckCBL89.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL89.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL89.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL89.Location = New System.Drawing.Point(324, 91)
        Me.CheckCBL89.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL89.Name = "CheckCBL89"
        Me.CheckCBL89.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL89.Size = New System.Drawing.Size(320, 15)
        Me.CheckCBL89.TabIndex = 46
        Me.CheckCBL89.UseVisualStyleBackColor = False
        '
        'CheckCBL88
        '
        Me.CheckCBL88.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL88.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL88.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL88.Location = New System.Drawing.Point(324, 70)
        Me.CheckCBL88.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL88.Name = "CheckCBL88"
        Me.CheckCBL88.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL88.Size = New System.Drawing.Size(320, 15)
        Me.CheckCBL88.TabIndex = 47
        Me.CheckCBL88.UseVisualStyleBackColor = False
        '
        'CheckCBL76
        '
        Me.CheckCBL76.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL76.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL76.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL76.Location = New System.Drawing.Point(644, 153)
        Me.CheckCBL76.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL76.Name = "CheckCBL76"
        Me.CheckCBL76.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL76.Size = New System.Drawing.Size(104, 16)
        Me.CheckCBL76.TabIndex = 53
        Me.CheckCBL76.UseVisualStyleBackColor = False
        '
        'CheckCBL97
        '
        Me.CheckCBL97.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL97.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL97.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL97.Location = New System.Drawing.Point(644, 91)
        Me.CheckCBL97.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL97.Name = "CheckCBL97"
        Me.CheckCBL97.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL97.Size = New System.Drawing.Size(320, 15)
        Me.CheckCBL97.TabIndex = 75
        Me.CheckCBL97.UseVisualStyleBackColor = False
        '
        'CheckCBL96
        '
        Me.CheckCBL96.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL96.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL96.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL96.Location = New System.Drawing.Point(644, 70)
        Me.CheckCBL96.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL96.Name = "CheckCBL96"
        Me.CheckCBL96.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL96.Size = New System.Drawing.Size(320, 15)
        Me.CheckCBL96.TabIndex = 76
        Me.CheckCBL96.UseVisualStyleBackColor = False
        '
        'CheckCBL95
        '
        Me.CheckCBL95.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL95.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL95.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL95.Location = New System.Drawing.Point(644, 49)
        Me.CheckCBL95.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL95.Name = "CheckCBL95"
        Me.CheckCBL95.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL95.Size = New System.Drawing.Size(320, 15)
        Me.CheckCBL95.TabIndex = 77
        Me.CheckCBL95.UseVisualStyleBackColor = False
        '
        'CheckCBL94
        '
        Me.CheckCBL94.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL94.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL94.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL94.Location = New System.Drawing.Point(644, 28)
        Me.CheckCBL94.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL94.Name = "CheckCBL94"
        Me.CheckCBL94.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL94.Size = New System.Drawing.Size(320, 15)
        Me.CheckCBL94.TabIndex = 78
        Me.CheckCBL94.UseVisualStyleBackColor = False
        '
        'CheckCBL93
        '
        Me.CheckCBL93.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL93.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL93.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL93.Location = New System.Drawing.Point(644, 7)
        Me.CheckCBL93.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL93.Name = "CheckCBL93"
        Me.CheckCBL93.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL93.Size = New System.Drawing.Size(320, 15)
        Me.CheckCBL93.TabIndex = 79
        Me.CheckCBL93.UseVisualStyleBackColor = False
        '
        'CheckCBL92
        '
        Me.CheckCBL92.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL92.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL92.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL92.Location = New System.Drawing.Point(324, 153)
        Me.CheckCBL92.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL92.Name = "CheckCBL92"
        Me.CheckCBL92.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL92.Size = New System.Drawing.Size(320, 15)
        Me.CheckCBL92.TabIndex = 80
        Me.CheckCBL92.UseVisualStyleBackColor = False
        '
        'CheckCBL99
        '
        Me.CheckCBL99.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL99.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL99.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL99.Location = New System.Drawing.Point(644, 133)
        Me.CheckCBL99.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL99.Name = "CheckCBL99"
        Me.CheckCBL99.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL99.Size = New System.Drawing.Size(320, 15)
        Me.CheckCBL99.TabIndex = 89
        Me.CheckCBL99.UseVisualStyleBackColor = False
        '
        'CheckCBL98
        '
        Me.CheckCBL98.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL98.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL98.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL98.Location = New System.Drawing.Point(644, 112)
        Me.CheckCBL98.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL98.Name = "CheckCBL98"
        Me.CheckCBL98.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL98.Size = New System.Drawing.Size(320, 15)
        Me.CheckCBL98.TabIndex = 90
        Me.CheckCBL98.UseVisualStyleBackColor = False
        '
        'CheckCBL75
        '
        Me.CheckCBL75.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL75.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL75.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL75.Location = New System.Drawing.Point(757, 153)
        Me.CheckCBL75.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL75.Name = "CheckCBL75"
        Me.CheckCBL75.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL75.Size = New System.Drawing.Size(104, 16)
        Me.CheckCBL75.TabIndex = 105
        Me.CheckCBL75.UseVisualStyleBackColor = False
        '
        'CheckCBL74
        '
        Me.CheckCBL74.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL74.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL74.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL74.Location = New System.Drawing.Point(870, 153)
        Me.CheckCBL74.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL74.Name = "CheckCBL74"
        Me.CheckCBL74.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL74.Size = New System.Drawing.Size(104, 16)
        Me.CheckCBL74.TabIndex = 139
        Me.CheckCBL74.UseVisualStyleBackColor = False
        '
        'SSTabCBL_TabPage1
        '
        Me.SSTabCBL_TabPage1.Controls.Add(Me.CheckCBL46)
        Me.SSTabCBL_TabPage1.Controls.Add(Me.CheckCBL47)
        Me.SSTabCBL_TabPage1.Controls.Add(Me.CheckCBL48)
        Me.SSTabCBL_TabPage1.Controls.Add(Me.CheckCBL52)
        Me.SSTabCBL_TabPage1.Controls.Add(Me.CheckCBL55)
        Me.SSTabCBL_TabPage1.Controls.Add(Me.CheckCBL57)
        Me.SSTabCBL_TabPage1.Controls.Add(Me.CheckCBL56)
        Me.SSTabCBL_TabPage1.Controls.Add(Me.CheckCBL51)
        Me.SSTabCBL_TabPage1.Controls.Add(Me.CheckCBL50)
        Me.SSTabCBL_TabPage1.Controls.Add(Me.CheckCBL49)
        Me.SSTabCBL_TabPage1.Controls.Add(Me.CheckCBL54)
        Me.SSTabCBL_TabPage1.Controls.Add(Me.CheckCBL68)
        Me.SSTabCBL_TabPage1.Controls.Add(Me.CheckCBL69)
        Me.SSTabCBL_TabPage1.Controls.Add(Me.CheckCBL70)
        Me.SSTabCBL_TabPage1.Controls.Add(Me.CheckCBL53)
        Me.SSTabCBL_TabPage1.Controls.Add(Me.CheckCBL58)
        Me.SSTabCBL_TabPage1.Controls.Add(Me.CheckCBL59)
        Me.SSTabCBL_TabPage1.Controls.Add(Me.CheckCBL60)
        Me.SSTabCBL_TabPage1.Controls.Add(Me.CheckCBL61)
        Me.SSTabCBL_TabPage1.Controls.Add(Me.CheckCBL62)
        Me.SSTabCBL_TabPage1.Controls.Add(Me.CheckCBL63)
        Me.SSTabCBL_TabPage1.Controls.Add(Me.CheckCBL64)
        Me.SSTabCBL_TabPage1.Controls.Add(Me.CheckCBL65)
        Me.SSTabCBL_TabPage1.Controls.Add(Me.CheckCBL66)
        Me.SSTabCBL_TabPage1.Controls.Add(Me.CheckCBL67)
        Me.SSTabCBL_TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.SSTabCBL_TabPage1.Margin = New System.Windows.Forms.Padding(4)
        Me.SSTabCBL_TabPage1.Name = "SSTabCBL_TabPage1"
        Me.SSTabCBL_TabPage1.Size = New System.Drawing.Size(996, 182)
        Me.SSTabCBL_TabPage1.TabIndex = 1
        Me.SSTabCBL_TabPage1.Text = "Economic Accounts/All"
        '
        'CheckCBL46
        '
        Me.CheckCBL46.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL46.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL46.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL46.Location = New System.Drawing.Point(11, 8)
        Me.CheckCBL46.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL46.Name = "CheckCBL46"
        Me.CheckCBL46.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL46.Size = New System.Drawing.Size(325, 15)
        Me.CheckCBL46.TabIndex = 36
        Me.CheckCBL46.UseVisualStyleBackColor = False
        '
        'CheckCBL47
        '
        Me.CheckCBL47.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL47.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL47.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL47.Location = New System.Drawing.Point(11, 28)
        Me.CheckCBL47.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL47.Name = "CheckCBL47"
        Me.CheckCBL47.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL47.Size = New System.Drawing.Size(325, 15)
        Me.CheckCBL47.TabIndex = 38
        Me.CheckCBL47.UseVisualStyleBackColor = False
        '
        'CheckCBL48
        '
        Me.CheckCBL48.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL48.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL48.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL48.Location = New System.Drawing.Point(11, 48)
        Me.CheckCBL48.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL48.Name = "CheckCBL48"
        Me.CheckCBL48.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL48.Size = New System.Drawing.Size(325, 15)
        Me.CheckCBL48.TabIndex = 40
        Me.CheckCBL48.UseVisualStyleBackColor = False
        '
        'CheckCBL52
        '
        Me.CheckCBL52.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL52.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL52.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL52.Location = New System.Drawing.Point(11, 128)
        Me.CheckCBL52.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL52.Name = "CheckCBL52"
        Me.CheckCBL52.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL52.Size = New System.Drawing.Size(325, 15)
        Me.CheckCBL52.TabIndex = 51
        Me.CheckCBL52.UseVisualStyleBackColor = False
        '
        'CheckCBL55
        '
        Me.CheckCBL55.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL55.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL55.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL55.Location = New System.Drawing.Point(336, 28)
        Me.CheckCBL55.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL55.Name = "CheckCBL55"
        Me.CheckCBL55.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL55.Size = New System.Drawing.Size(325, 15)
        Me.CheckCBL55.TabIndex = 54
        Me.CheckCBL55.UseVisualStyleBackColor = False
        '
        'CheckCBL57
        '
        Me.CheckCBL57.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL57.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL57.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL57.Location = New System.Drawing.Point(336, 68)
        Me.CheckCBL57.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL57.Name = "CheckCBL57"
        Me.CheckCBL57.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL57.Size = New System.Drawing.Size(325, 15)
        Me.CheckCBL57.TabIndex = 56
        Me.CheckCBL57.UseVisualStyleBackColor = False
        '
        'CheckCBL56
        '
        Me.CheckCBL56.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL56.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL56.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL56.Location = New System.Drawing.Point(336, 48)
        Me.CheckCBL56.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL56.Name = "CheckCBL56"
        Me.CheckCBL56.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL56.Size = New System.Drawing.Size(325, 15)
        Me.CheckCBL56.TabIndex = 87
        Me.CheckCBL56.UseVisualStyleBackColor = False
        '
        'CheckCBL51
        '
        Me.CheckCBL51.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL51.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL51.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL51.Location = New System.Drawing.Point(11, 108)
        Me.CheckCBL51.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL51.Name = "CheckCBL51"
        Me.CheckCBL51.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL51.Size = New System.Drawing.Size(325, 15)
        Me.CheckCBL51.TabIndex = 93
        Me.CheckCBL51.UseVisualStyleBackColor = False
        '
        'CheckCBL50
        '
        Me.CheckCBL50.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL50.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL50.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL50.Location = New System.Drawing.Point(11, 88)
        Me.CheckCBL50.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL50.Name = "CheckCBL50"
        Me.CheckCBL50.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL50.Size = New System.Drawing.Size(325, 15)
        Me.CheckCBL50.TabIndex = 94
        Me.CheckCBL50.UseVisualStyleBackColor = False
        '
        'CheckCBL49
        '
        Me.CheckCBL49.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL49.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL49.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL49.Location = New System.Drawing.Point(11, 68)
        Me.CheckCBL49.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL49.Name = "CheckCBL49"
        Me.CheckCBL49.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL49.Size = New System.Drawing.Size(325, 15)
        Me.CheckCBL49.TabIndex = 95
        Me.CheckCBL49.UseVisualStyleBackColor = False
        '
        'CheckCBL54
        '
        Me.CheckCBL54.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL54.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL54.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL54.Location = New System.Drawing.Point(336, 8)
        Me.CheckCBL54.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL54.Name = "CheckCBL54"
        Me.CheckCBL54.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL54.Size = New System.Drawing.Size(325, 15)
        Me.CheckCBL54.TabIndex = 106
        Me.CheckCBL54.UseVisualStyleBackColor = False
        '
        'CheckCBL68
        '
        Me.CheckCBL68.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL68.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL68.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL68.Location = New System.Drawing.Point(336, 148)
        Me.CheckCBL68.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL68.Name = "CheckCBL68"
        Me.CheckCBL68.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL68.Size = New System.Drawing.Size(197, 15)
        Me.CheckCBL68.TabIndex = 107
        Me.CheckCBL68.UseVisualStyleBackColor = False
        '
        'CheckCBL69
        '
        Me.CheckCBL69.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL69.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL69.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL69.Location = New System.Drawing.Point(560, 148)
        Me.CheckCBL69.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL69.Name = "CheckCBL69"
        Me.CheckCBL69.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL69.Size = New System.Drawing.Size(197, 15)
        Me.CheckCBL69.TabIndex = 108
        Me.CheckCBL69.UseVisualStyleBackColor = False
        '
        'CheckCBL70
        '
        Me.CheckCBL70.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL70.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL70.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL70.Location = New System.Drawing.Point(770, 148)
        Me.CheckCBL70.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL70.Name = "CheckCBL70"
        Me.CheckCBL70.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL70.Size = New System.Drawing.Size(197, 15)
        Me.CheckCBL70.TabIndex = 109
        Me.CheckCBL70.UseVisualStyleBackColor = False
        '
        'CheckCBL53
        '
        Me.CheckCBL53.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL53.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL53.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL53.Location = New System.Drawing.Point(11, 148)
        Me.CheckCBL53.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL53.Name = "CheckCBL53"
        Me.CheckCBL53.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL53.Size = New System.Drawing.Size(325, 15)
        Me.CheckCBL53.TabIndex = 111
        Me.CheckCBL53.UseVisualStyleBackColor = False
        '
        'CheckCBL58
        '
        Me.CheckCBL58.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL58.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL58.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL58.Location = New System.Drawing.Point(336, 88)
        Me.CheckCBL58.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL58.Name = "CheckCBL58"
        Me.CheckCBL58.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL58.Size = New System.Drawing.Size(325, 15)
        Me.CheckCBL58.TabIndex = 115
        Me.CheckCBL58.UseVisualStyleBackColor = False
        '
        'CheckCBL59
        '
        Me.CheckCBL59.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL59.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL59.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL59.Location = New System.Drawing.Point(336, 108)
        Me.CheckCBL59.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL59.Name = "CheckCBL59"
        Me.CheckCBL59.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL59.Size = New System.Drawing.Size(325, 15)
        Me.CheckCBL59.TabIndex = 117
        Me.CheckCBL59.UseVisualStyleBackColor = False
        '
        'CheckCBL60
        '
        Me.CheckCBL60.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL60.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL60.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL60.Location = New System.Drawing.Point(336, 128)
        Me.CheckCBL60.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL60.Name = "CheckCBL60"
        Me.CheckCBL60.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL60.Size = New System.Drawing.Size(325, 15)
        Me.CheckCBL60.TabIndex = 119
        Me.CheckCBL60.UseVisualStyleBackColor = False
        '
        'CheckCBL61
        '
        Me.CheckCBL61.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL61.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL61.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL61.Location = New System.Drawing.Point(661, 8)
        Me.CheckCBL61.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL61.Name = "CheckCBL61"
        Me.CheckCBL61.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL61.Size = New System.Drawing.Size(325, 15)
        Me.CheckCBL61.TabIndex = 121
        Me.CheckCBL61.UseVisualStyleBackColor = False
        '
        'CheckCBL62
        '
        Me.CheckCBL62.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL62.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL62.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL62.Location = New System.Drawing.Point(661, 28)
        Me.CheckCBL62.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL62.Name = "CheckCBL62"
        Me.CheckCBL62.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL62.Size = New System.Drawing.Size(325, 15)
        Me.CheckCBL62.TabIndex = 123
        Me.CheckCBL62.UseVisualStyleBackColor = False
        '
        'CheckCBL63
        '
        Me.CheckCBL63.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL63.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL63.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL63.Location = New System.Drawing.Point(661, 48)
        Me.CheckCBL63.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL63.Name = "CheckCBL63"
        Me.CheckCBL63.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL63.Size = New System.Drawing.Size(325, 15)
        Me.CheckCBL63.TabIndex = 125
        Me.CheckCBL63.UseVisualStyleBackColor = False
        '
        'CheckCBL64
        '
        Me.CheckCBL64.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL64.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL64.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL64.Location = New System.Drawing.Point(661, 68)
        Me.CheckCBL64.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL64.Name = "CheckCBL64"
        Me.CheckCBL64.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL64.Size = New System.Drawing.Size(325, 15)
        Me.CheckCBL64.TabIndex = 127
        Me.CheckCBL64.UseVisualStyleBackColor = False
        '
        'CheckCBL65
        '
        Me.CheckCBL65.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL65.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL65.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL65.Location = New System.Drawing.Point(661, 88)
        Me.CheckCBL65.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL65.Name = "CheckCBL65"
        Me.CheckCBL65.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL65.Size = New System.Drawing.Size(325, 15)
        Me.CheckCBL65.TabIndex = 129
        Me.CheckCBL65.UseVisualStyleBackColor = False
        '
        'CheckCBL66
        '
        Me.CheckCBL66.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL66.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL66.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL66.Location = New System.Drawing.Point(661, 108)
        Me.CheckCBL66.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL66.Name = "CheckCBL66"
        Me.CheckCBL66.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL66.Size = New System.Drawing.Size(325, 15)
        Me.CheckCBL66.TabIndex = 131
        Me.CheckCBL66.UseVisualStyleBackColor = False
        '
        'CheckCBL67
        '
        Me.CheckCBL67.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL67.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL67.ForeColor = System.Drawing.Color.Navy
        Me.CheckCBL67.Location = New System.Drawing.Point(661, 128)
        Me.CheckCBL67.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL67.Name = "CheckCBL67"
        Me.CheckCBL67.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL67.Size = New System.Drawing.Size(325, 15)
        Me.CheckCBL67.TabIndex = 133
        Me.CheckCBL67.UseVisualStyleBackColor = False
        '
        'SSTabCBL_TabPage2
        '
        Me.SSTabCBL_TabPage2.Controls.Add(Me.CheckCBL1_45)
        Me.SSTabCBL_TabPage2.Controls.Add(Me.DataInizio)
        Me.SSTabCBL_TabPage2.Controls.Add(Me.Text1)
        Me.SSTabCBL_TabPage2.Controls.Add(Me.Europrelievi)
        Me.SSTabCBL_TabPage2.Controls.Add(Me.DataFine)
        Me.SSTabCBL_TabPage2.Controls.Add(Me.DataCombo1)
        Me.SSTabCBL_TabPage2.Controls.Add(Me.DataCombo2)
        Me.SSTabCBL_TabPage2.Controls.Add(Me.DataSedeAmm)
        Me.SSTabCBL_TabPage2.Controls.Add(Me.DCValute)
        Me.SSTabCBL_TabPage2.Controls.Add(Me.Label22)
        Me.SSTabCBL_TabPage2.Controls.Add(Me.Label18)
        Me.SSTabCBL_TabPage2.Controls.Add(Me.Label13)
        Me.SSTabCBL_TabPage2.Controls.Add(Me.Label11)
        Me.SSTabCBL_TabPage2.Controls.Add(Me.Label4)
        Me.SSTabCBL_TabPage2.Controls.Add(Me.Label9)
        Me.SSTabCBL_TabPage2.Controls.Add(Me.Label3)
        Me.SSTabCBL_TabPage2.Controls.Add(Me.Label2)
        Me.SSTabCBL_TabPage2.Controls.Add(Me.Label1)
        Me.SSTabCBL_TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.SSTabCBL_TabPage2.Margin = New System.Windows.Forms.Padding(4)
        Me.SSTabCBL_TabPage2.Name = "SSTabCBL_TabPage2"
        Me.SSTabCBL_TabPage2.Size = New System.Drawing.Size(996, 182)
        Me.SSTabCBL_TabPage2.TabIndex = 2
        Me.SSTabCBL_TabPage2.Text = "Filters"
        '
        'CheckCBL1_45
        '
        Me.CheckCBL1_45.BackColor = System.Drawing.SystemColors.Control
        Me.CheckCBL1_45.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL1_45.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckCBL1_45.Location = New System.Drawing.Point(686, 27)
        Me.CheckCBL1_45.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL1_45.Name = "CheckCBL1_45"
        Me.CheckCBL1_45.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL1_45.Size = New System.Drawing.Size(23, 21)
        Me.CheckCBL1_45.TabIndex = 145
        Me.CheckCBL1_45.UseVisualStyleBackColor = False
        '
        'DataInizio
        '
        Me.DataInizio.AcceptsReturn = True
        Me.DataInizio.BackColor = System.Drawing.Color.White
        Me.DataInizio.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataInizio.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataInizio.Location = New System.Drawing.Point(124, 103)
        Me.DataInizio.Margin = New System.Windows.Forms.Padding(4)
        Me.DataInizio.MaxLength = 0
        Me.DataInizio.Name = "DataInizio"
        Me.DataInizio.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataInizio.Size = New System.Drawing.Size(96, 20)
        Me.DataInizio.TabIndex = 137
        Me.DataInizio.TabStop = False
        Me.DataInizio.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Text1
        '
        Me.Text1.AcceptsReturn = True
        Me.Text1.BackColor = System.Drawing.Color.White
        Me.Text1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text1.Location = New System.Drawing.Point(124, 126)
        Me.Text1.Margin = New System.Windows.Forms.Padding(4)
        Me.Text1.MaxLength = 0
        Me.Text1.Name = "Text1"
        Me.Text1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text1.Size = New System.Drawing.Size(331, 20)
        Me.Text1.TabIndex = 60
        Me.Text1.TabStop = False
        '
        'Europrelievi
        '
        Me.Europrelievi.AcceptsReturn = True
        Me.Europrelievi.BackColor = System.Drawing.Color.White
        Me.Europrelievi.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Europrelievi.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Europrelievi.Location = New System.Drawing.Point(572, 127)
        Me.Europrelievi.Margin = New System.Windows.Forms.Padding(4)
        Me.Europrelievi.MaxLength = 0
        Me.Europrelievi.Name = "Europrelievi"
        Me.Europrelievi.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Europrelievi.Size = New System.Drawing.Size(117, 20)
        Me.Europrelievi.TabIndex = 59
        Me.Europrelievi.TabStop = False
        Me.Europrelievi.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DataFine
        '
        Me.DataFine.AcceptsReturn = True
        Me.DataFine.BackColor = System.Drawing.Color.White
        Me.DataFine.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataFine.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataFine.Location = New System.Drawing.Point(329, 103)
        Me.DataFine.Margin = New System.Windows.Forms.Padding(4)
        Me.DataFine.MaxLength = 0
        Me.DataFine.Name = "DataFine"
        Me.DataFine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataFine.Size = New System.Drawing.Size(96, 20)
        Me.DataFine.TabIndex = 58
        Me.DataFine.TabStop = False
        Me.DataFine.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DataCombo1
        '
        Me.DataCombo1.FormattingEnabled = True
        Me.DataCombo1.Location = New System.Drawing.Point(124, 28)
        Me.DataCombo1.Margin = New System.Windows.Forms.Padding(4)
        Me.DataCombo1.Name = "DataCombo1"
        Me.DataCombo1.Size = New System.Drawing.Size(249, 21)
        Me.DataCombo1.TabIndex = 61
        '
        'DataCombo2
        '
        Me.DataCombo2.FormattingEnabled = True
        Me.DataCombo2.Location = New System.Drawing.Point(124, 53)
        Me.DataCombo2.Margin = New System.Windows.Forms.Padding(4)
        Me.DataCombo2.Name = "DataCombo2"
        Me.DataCombo2.Size = New System.Drawing.Size(137, 21)
        Me.DataCombo2.TabIndex = 62
        '
        'DataSedeAmm
        '
        Me.DataSedeAmm.FormattingEnabled = True
        Me.DataSedeAmm.Location = New System.Drawing.Point(124, 78)
        Me.DataSedeAmm.Margin = New System.Windows.Forms.Padding(4)
        Me.DataSedeAmm.Name = "DataSedeAmm"
        Me.DataSedeAmm.Size = New System.Drawing.Size(137, 21)
        Me.DataSedeAmm.TabIndex = 63
        '
        'DCValute
        '
        Me.DCValute.FormattingEnabled = True
        Me.DCValute.Location = New System.Drawing.Point(368, 77)
        Me.DCValute.Margin = New System.Windows.Forms.Padding(4)
        Me.DCValute.Name = "DCValute"
        Me.DCValute.Size = New System.Drawing.Size(57, 21)
        Me.DCValute.TabIndex = 64
        '
        'Label22
        '
        Me.Label22.BackColor = System.Drawing.SystemColors.Control
        Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label22.Location = New System.Drawing.Point(409, 27)
        Me.Label22.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label22.Size = New System.Drawing.Size(268, 21)
        Me.Label22.TabIndex = 146
        Me.Label22.Text = "Except closing /opening records"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.SystemColors.Control
        Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label18.Location = New System.Drawing.Point(16, 105)
        Me.Label18.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(108, 21)
        Me.Label18.TabIndex = 138
        Me.Label18.Text = "From Date"
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(16, 80)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(87, 21)
        Me.Label13.TabIndex = 71
        Me.Label13.Text = "Field"
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(16, 128)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(117, 21)
        Me.Label11.TabIndex = 70
        Me.Label11.Text = "Find String"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(16, 54)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(76, 21)
        Me.Label4.TabIndex = 69
        Me.Label4.Text = "Branch"
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(16, 28)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(76, 21)
        Me.Label9.TabIndex = 68
        Me.Label9.Text = "Project"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(460, 128)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(108, 21)
        Me.Label3.TabIndex = 67
        Me.Label3.Text = "Find Amount"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(221, 105)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(108, 21)
        Me.Label2.TabIndex = 66
        Me.Label2.Text = "Until date"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(316, 80)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(65, 21)
        Me.Label1.TabIndex = 65
        Me.Label1.Text = "Currency"
        '
        'SSTabCBL_TabPage3
        '
        Me.SSTabCBL_TabPage3.Controls.Add(Me.CommandCBL9)
        Me.SSTabCBL_TabPage3.Controls.Add(Me.CommandCBL8)
        Me.SSTabCBL_TabPage3.Controls.Add(Me.CommandCBL3)
        Me.SSTabCBL_TabPage3.Controls.Add(Me.CommandCBL34)
        Me.SSTabCBL_TabPage3.Controls.Add(Me.CommandCBL6)
        Me.SSTabCBL_TabPage3.Controls.Add(Me.CommandCBL4)
        Me.SSTabCBL_TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.SSTabCBL_TabPage3.Margin = New System.Windows.Forms.Padding(4)
        Me.SSTabCBL_TabPage3.Name = "SSTabCBL_TabPage3"
        Me.SSTabCBL_TabPage3.Size = New System.Drawing.Size(996, 182)
        Me.SSTabCBL_TabPage3.TabIndex = 3
        Me.SSTabCBL_TabPage3.Text = "Standards"
        '
        'CommandCBL9
        '
        Me.CommandCBL9.BackColor = System.Drawing.SystemColors.Control
        Me.CommandCBL9.Cursor = System.Windows.Forms.Cursors.Default
        Me.CommandCBL9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CommandCBL9.Image = CType(resources.GetObject("CommandCBL9.Image"), System.Drawing.Image)
        Me.CommandCBL9.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.CommandCBL9.Location = New System.Drawing.Point(763, 67)
        Me.CommandCBL9.Margin = New System.Windows.Forms.Padding(4)
        Me.CommandCBL9.Name = "CommandCBL9"
        Me.CommandCBL9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CommandCBL9.Size = New System.Drawing.Size(111, 48)
        Me.CommandCBL9.TabIndex = 143
        Me.CommandCBL9.Text = "Loans"
        Me.CommandCBL9.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.CommandCBL9.UseVisualStyleBackColor = False
        '
        'CommandCBL8
        '
        Me.CommandCBL8.BackColor = System.Drawing.SystemColors.Control
        Me.CommandCBL8.Cursor = System.Windows.Forms.Cursors.Default
        Me.CommandCBL8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CommandCBL8.Image = CType(resources.GetObject("CommandCBL8.Image"), System.Drawing.Image)
        Me.CommandCBL8.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.CommandCBL8.Location = New System.Drawing.Point(635, 67)
        Me.CommandCBL8.Margin = New System.Windows.Forms.Padding(4)
        Me.CommandCBL8.Name = "CommandCBL8"
        Me.CommandCBL8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CommandCBL8.Size = New System.Drawing.Size(111, 48)
        Me.CommandCBL8.TabIndex = 144
        Me.CommandCBL8.Text = "Loans - Summary"
        Me.CommandCBL8.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.CommandCBL8.UseVisualStyleBackColor = False
        '
        'CommandCBL3
        '
        Me.CommandCBL3.BackColor = System.Drawing.SystemColors.Control
        Me.CommandCBL3.Cursor = System.Windows.Forms.Cursors.Default
        Me.CommandCBL3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CommandCBL3.Image = CType(resources.GetObject("CommandCBL3.Image"), System.Drawing.Image)
        Me.CommandCBL3.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.CommandCBL3.Location = New System.Drawing.Point(507, 67)
        Me.CommandCBL3.Margin = New System.Windows.Forms.Padding(4)
        Me.CommandCBL3.Name = "CommandCBL3"
        Me.CommandCBL3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CommandCBL3.Size = New System.Drawing.Size(111, 48)
        Me.CommandCBL3.TabIndex = 74
        Me.CommandCBL3.Text = "Curr Available"
        Me.CommandCBL3.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.CommandCBL3.UseVisualStyleBackColor = False
        '
        'CommandCBL34
        '
        Me.CommandCBL34.BackColor = System.Drawing.SystemColors.Control
        Me.CommandCBL34.Cursor = System.Windows.Forms.Cursors.Default
        Me.CommandCBL34.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CommandCBL34.Image = CType(resources.GetObject("CommandCBL34.Image"), System.Drawing.Image)
        Me.CommandCBL34.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.CommandCBL34.Location = New System.Drawing.Point(123, 67)
        Me.CommandCBL34.Margin = New System.Windows.Forms.Padding(4)
        Me.CommandCBL34.Name = "CommandCBL34"
        Me.CommandCBL34.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CommandCBL34.Size = New System.Drawing.Size(111, 48)
        Me.CommandCBL34.TabIndex = 141
        Me.CommandCBL34.Text = "Manage Accounts Flags"
        Me.CommandCBL34.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.CommandCBL34.UseVisualStyleBackColor = False
        '
        'CommandCBL6
        '
        Me.CommandCBL6.BackColor = System.Drawing.SystemColors.Control
        Me.CommandCBL6.Cursor = System.Windows.Forms.Cursors.Default
        Me.CommandCBL6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CommandCBL6.Image = CType(resources.GetObject("CommandCBL6.Image"), System.Drawing.Image)
        Me.CommandCBL6.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.CommandCBL6.Location = New System.Drawing.Point(251, 67)
        Me.CommandCBL6.Margin = New System.Windows.Forms.Padding(4)
        Me.CommandCBL6.Name = "CommandCBL6"
        Me.CommandCBL6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CommandCBL6.Size = New System.Drawing.Size(111, 48)
        Me.CommandCBL6.TabIndex = 72
        Me.CommandCBL6.Text = "Available Funds"
        Me.CommandCBL6.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.CommandCBL6.UseVisualStyleBackColor = False
        '
        'CommandCBL4
        '
        Me.CommandCBL4.BackColor = System.Drawing.SystemColors.Control
        Me.CommandCBL4.Cursor = System.Windows.Forms.Cursors.Default
        Me.CommandCBL4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CommandCBL4.Image = CType(resources.GetObject("CommandCBL4.Image"), System.Drawing.Image)
        Me.CommandCBL4.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.CommandCBL4.Location = New System.Drawing.Point(379, 67)
        Me.CommandCBL4.Margin = New System.Windows.Forms.Padding(4)
        Me.CommandCBL4.Name = "CommandCBL4"
        Me.CommandCBL4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CommandCBL4.Size = New System.Drawing.Size(111, 48)
        Me.CommandCBL4.TabIndex = 73
        Me.CommandCBL4.Text = "Donor credit"
        Me.CommandCBL4.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.CommandCBL4.UseVisualStyleBackColor = False
        '
        'CheckCBL10
        '
        Me.CheckCBL10.BackColor = System.Drawing.Color.Navy
        Me.CheckCBL10.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckCBL10.ForeColor = System.Drawing.Color.White
        Me.CheckCBL10.Location = New System.Drawing.Point(1013, 173)
        Me.CheckCBL10.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckCBL10.Name = "CheckCBL10"
        Me.CheckCBL10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckCBL10.Size = New System.Drawing.Size(147, 21)
        Me.CheckCBL10.TabIndex = 135
        Me.CheckCBL10.Text = "All Detailled"
        Me.CheckCBL10.UseVisualStyleBackColor = False
        '
        's_locale
        '
        Me.s_locale.AcceptsReturn = True
        Me.s_locale.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.s_locale.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.s_locale.ForeColor = System.Drawing.SystemColors.WindowText
        Me.s_locale.Location = New System.Drawing.Point(1013, 225)
        Me.s_locale.Margin = New System.Windows.Forms.Padding(4)
        Me.s_locale.MaxLength = 0
        Me.s_locale.Name = "s_locale"
        Me.s_locale.ReadOnly = True
        Me.s_locale.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.s_locale.Size = New System.Drawing.Size(117, 20)
        Me.s_locale.TabIndex = 8
        Me.s_locale.TabStop = False
        Me.s_locale.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        's_euro
        '
        Me.s_euro.AcceptsReturn = True
        Me.s_euro.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.s_euro.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.s_euro.ForeColor = System.Drawing.SystemColors.WindowText
        Me.s_euro.Location = New System.Drawing.Point(1131, 225)
        Me.s_euro.Margin = New System.Windows.Forms.Padding(4)
        Me.s_euro.MaxLength = 0
        Me.s_euro.Name = "s_euro"
        Me.s_euro.ReadOnly = True
        Me.s_euro.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.s_euro.Size = New System.Drawing.Size(117, 20)
        Me.s_euro.TabIndex = 7
        Me.s_euro.TabStop = False
        Me.s_euro.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Command18
        '
        Me.Command18.BackColor = System.Drawing.SystemColors.Control
        Me.Command18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command18.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command18.Image = CType(resources.GetObject("Command18.Image"), System.Drawing.Image)
        Me.Command18.Location = New System.Drawing.Point(1465, 182)
        Me.Command18.Margin = New System.Windows.Forms.Padding(4)
        Me.Command18.Name = "Command18"
        Me.Command18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command18.Size = New System.Drawing.Size(101, 63)
        Me.Command18.TabIndex = 6
        Me.Command18.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command18.UseVisualStyleBackColor = False
        '
        'CommandCBL1
        '
        Me.CommandCBL1.BackColor = System.Drawing.SystemColors.Control
        Me.CommandCBL1.Cursor = System.Windows.Forms.Cursors.Default
        Me.CommandCBL1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CommandCBL1.Image = CType(resources.GetObject("CommandCBL1.Image"), System.Drawing.Image)
        Me.CommandCBL1.Location = New System.Drawing.Point(1264, 120)
        Me.CommandCBL1.Margin = New System.Windows.Forms.Padding(4)
        Me.CommandCBL1.Name = "CommandCBL1"
        Me.CommandCBL1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CommandCBL1.Size = New System.Drawing.Size(101, 63)
        Me.CommandCBL1.TabIndex = 5
        Me.CommandCBL1.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.CommandCBL1.UseVisualStyleBackColor = False
        '
        'CommandCBL7
        '
        Me.CommandCBL7.BackColor = System.Drawing.SystemColors.Control
        Me.CommandCBL7.Cursor = System.Windows.Forms.Cursors.Default
        Me.CommandCBL7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CommandCBL7.Image = CType(resources.GetObject("CommandCBL7.Image"), System.Drawing.Image)
        Me.CommandCBL7.Location = New System.Drawing.Point(1365, 120)
        Me.CommandCBL7.Margin = New System.Windows.Forms.Padding(4)
        Me.CommandCBL7.Name = "CommandCBL7"
        Me.CommandCBL7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CommandCBL7.Size = New System.Drawing.Size(101, 63)
        Me.CommandCBL7.TabIndex = 4
        Me.CommandCBL7.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.CommandCBL7.UseVisualStyleBackColor = False
        '
        'CommandCBL5
        '
        Me.CommandCBL5.BackColor = System.Drawing.SystemColors.Control
        Me.CommandCBL5.Cursor = System.Windows.Forms.Cursors.Default
        Me.CommandCBL5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CommandCBL5.Image = CType(resources.GetObject("CommandCBL5.Image"), System.Drawing.Image)
        Me.CommandCBL5.Location = New System.Drawing.Point(1466, 120)
        Me.CommandCBL5.Margin = New System.Windows.Forms.Padding(4)
        Me.CommandCBL5.Name = "CommandCBL5"
        Me.CommandCBL5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CommandCBL5.Size = New System.Drawing.Size(101, 63)
        Me.CommandCBL5.TabIndex = 3
        Me.CommandCBL5.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.CommandCBL5.UseVisualStyleBackColor = False
        '
        'CommandCBL2
        '
        Me.CommandCBL2.BackColor = System.Drawing.SystemColors.Control
        Me.CommandCBL2.Cursor = System.Windows.Forms.Cursors.Default
        Me.CommandCBL2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CommandCBL2.Image = CType(resources.GetObject("CommandCBL2.Image"), System.Drawing.Image)
        Me.CommandCBL2.Location = New System.Drawing.Point(1163, 120)
        Me.CommandCBL2.Margin = New System.Windows.Forms.Padding(4)
        Me.CommandCBL2.Name = "CommandCBL2"
        Me.CommandCBL2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CommandCBL2.Size = New System.Drawing.Size(101, 63)
        Me.CommandCBL2.TabIndex = 2
        Me.CommandCBL2.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.CommandCBL2.UseVisualStyleBackColor = False
        '
        'DataGridCBL
        '
        Me.DataGridCBL.AllowUserToAddRows = False
        Me.DataGridCBL.AllowUserToDeleteRows = False
        Me.DataGridCBL.AllowUserToOrderColumns = True
        Me.DataGridCBL.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGridCBL.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DataGridCBL.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridCBL.Location = New System.Drawing.Point(5, 256)
        Me.DataGridCBL.Margin = New System.Windows.Forms.Padding(4)
        Me.DataGridCBL.Name = "DataGridCBL"
        Me.DataGridCBL.ReadOnly = True
        Me.DataGridCBL.RowHeadersWidth = 20
        Me.DataGridCBL.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGridCBL.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.DataGridCBL.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.LightGray
        Me.DataGridCBL.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGridCBL.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridCBL.RowTemplate.Height = 18
        Me.DataGridCBL.RowTemplate.ReadOnly = True
        Me.DataGridCBL.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridCBL.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridCBL.ShowCellErrors = False
        Me.DataGridCBL.ShowEditingIcon = False
        Me.DataGridCBL.ShowRowErrors = False
        Me.DataGridCBL.Size = New System.Drawing.Size(1559, 602)
        Me.DataGridCBL.StandardTab = True
        Me.DataGridCBL.TabIndex = 1
        Me.DataGridCBL.TabStop = False
        Me.DataGridCBL.VirtualMode = True
        '
        'DataGridCBL2
        '
        Me.DataGridCBL2.AllowUserToAddRows = False
        Me.DataGridCBL2.AllowUserToDeleteRows = False
        Me.DataGridCBL2.AllowUserToOrderColumns = True
        Me.DataGridCBL2.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGridCBL2.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DataGridCBL2.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridCBL2.Location = New System.Drawing.Point(5, 256)
        Me.DataGridCBL2.Margin = New System.Windows.Forms.Padding(4)
        Me.DataGridCBL2.Name = "DataGridCBL2"
        Me.DataGridCBL2.ReadOnly = True
        Me.DataGridCBL2.RowHeadersWidth = 20
        Me.DataGridCBL2.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGridCBL2.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.DataGridCBL2.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.LightGray
        Me.DataGridCBL2.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGridCBL2.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridCBL2.RowTemplate.Height = 16
        Me.DataGridCBL2.RowTemplate.ReadOnly = True
        Me.DataGridCBL2.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridCBL2.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridCBL2.ShowCellErrors = False
        Me.DataGridCBL2.ShowEditingIcon = False
        Me.DataGridCBL2.ShowRowErrors = False
        Me.DataGridCBL2.Size = New System.Drawing.Size(1559, 602)
        Me.DataGridCBL2.StandardTab = True
        Me.DataGridCBL2.TabIndex = 1
        Me.DataGridCBL2.TabStop = False
        Me.DataGridCBL2.VirtualMode = True
        '
        'DataGridCBL3
        '
        Me.DataGridCBL3.AllowUserToAddRows = False
        Me.DataGridCBL3.AllowUserToDeleteRows = False
        Me.DataGridCBL3.AllowUserToOrderColumns = True
        Me.DataGridCBL3.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGridCBL3.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DataGridCBL3.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridCBL3.Location = New System.Drawing.Point(5, 256)
        Me.DataGridCBL3.Margin = New System.Windows.Forms.Padding(4)
        Me.DataGridCBL3.Name = "DataGridCBL3"
        Me.DataGridCBL3.ReadOnly = True
        Me.DataGridCBL3.RowHeadersWidth = 20
        Me.DataGridCBL3.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGridCBL3.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.DataGridCBL3.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.LightGray
        Me.DataGridCBL3.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGridCBL3.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridCBL3.RowTemplate.Height = 16
        Me.DataGridCBL3.RowTemplate.ReadOnly = True
        Me.DataGridCBL3.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridCBL3.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridCBL3.ShowCellErrors = False
        Me.DataGridCBL3.ShowEditingIcon = False
        Me.DataGridCBL3.ShowRowErrors = False
        Me.DataGridCBL3.Size = New System.Drawing.Size(1559, 602)
        Me.DataGridCBL3.StandardTab = True
        Me.DataGridCBL3.TabIndex = 1
        Me.DataGridCBL3.TabStop = False
        Me.DataGridCBL3.VirtualMode = True
        '
        'DataGridCBL4
        '
        Me.DataGridCBL4.AllowUserToAddRows = False
        Me.DataGridCBL4.AllowUserToDeleteRows = False
        Me.DataGridCBL4.AllowUserToOrderColumns = True
        Me.DataGridCBL4.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGridCBL4.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DataGridCBL4.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridCBL4.Location = New System.Drawing.Point(5, 256)
        Me.DataGridCBL4.Margin = New System.Windows.Forms.Padding(4)
        Me.DataGridCBL4.Name = "DataGridCBL4"
        Me.DataGridCBL4.ReadOnly = True
        Me.DataGridCBL4.RowHeadersWidth = 20
        Me.DataGridCBL4.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGridCBL4.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.DataGridCBL4.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.LightGray
        Me.DataGridCBL4.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGridCBL4.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridCBL4.RowTemplate.Height = 16
        Me.DataGridCBL4.RowTemplate.ReadOnly = True
        Me.DataGridCBL4.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridCBL4.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridCBL4.ShowCellErrors = False
        Me.DataGridCBL4.ShowEditingIcon = False
        Me.DataGridCBL4.ShowRowErrors = False
        Me.DataGridCBL4.Size = New System.Drawing.Size(1559, 602)
        Me.DataGridCBL4.StandardTab = True
        Me.DataGridCBL4.TabIndex = 1
        Me.DataGridCBL4.TabStop = False
        Me.DataGridCBL4.VirtualMode = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(4, 200)
        Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(4)
        Me.ProgressBar1.Maximum = 10000
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(753, 9)
        Me.ProgressBar1.TabIndex = 9
        Me.ProgressBar1.Visible = False
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(1013, 208)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(353, 18)
        Me.Label5.TabIndex = 10
        Me.Label5.Text = "Balances"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(0, 0)
        Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(1569, 31)
        Me.Label21.TabIndex = 0
        Me.Label21.Text = "Compare Budget Lines"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CheckBL74
        '
        Me.CheckBL74.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.CheckBL74.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckBL74.ForeColor = System.Drawing.Color.White
        Me.CheckBL74.Location = New System.Drawing.Point(1013, 152)
        Me.CheckBL74.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBL74.Name = "CheckBL74"
        Me.CheckBL74.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckBL74.Size = New System.Drawing.Size(147, 21)
        Me.CheckBL74.TabIndex = 148
        Me.CheckBL74.Text = "Balance"
        Me.CheckBL74.UseVisualStyleBackColor = False
        '
        'MovimentiFondi
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1568, 868)
        Me.Controls.Add(Me.CheckBL74)
        Me.Controls.Add(Me.S_Report)
        Me.Controls.Add(Me.ComboLingua)
        Me.Controls.Add(Me.CheckCBL10)
        Me.Controls.Add(Me.CheckCBL73)
        Me.Controls.Add(Me.CheckCBL72)
        Me.Controls.Add(Me.CheckCBL71)
        Me.Controls.Add(Me.SSTabCBL)
        Me.Controls.Add(Me.s_locale)
        Me.Controls.Add(Me.s_euro)
        Me.Controls.Add(Me.Command18)
        Me.Controls.Add(Me.CommandCBL1)
        Me.Controls.Add(Me.CommandCBL7)
        Me.Controls.Add(Me.CommandCBL5)
        Me.Controls.Add(Me.CommandCBL2)
        Me.Controls.Add(Me.DataGridCBL)
        Me.Controls.Add(Me.DataGridCBL2)
        Me.Controls.Add(Me.DataGridCBL3)
        Me.Controls.Add(Me.DataGridCBL4)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label21)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "MovimentiFondi"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.SSTabCBL.ResumeLayout(False)
        Me.SSTabCBL_TabPage0.ResumeLayout(False)
        Me.SSTabCBL_TabPage1.ResumeLayout(False)
        Me.SSTabCBL_TabPage2.ResumeLayout(False)
        Me.SSTabCBL_TabPage2.PerformLayout()
        Me.SSTabCBL_TabPage3.ResumeLayout(False)
        CType(Me.DataGridCBL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridCBL2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridCBL3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridCBL4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Elenco, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Elenco2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Elenco3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Elenco4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
