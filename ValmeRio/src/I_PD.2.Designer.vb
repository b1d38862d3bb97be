Partial Class I_PD
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart2()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(I_PD))
        Me.Label51.BackColor = System.Drawing.SystemColors.Control
        Me.Label51.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label51.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label51.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label51.Location = New System.Drawing.Point(5, 38)
        Me.Label51.Name = "Label51"
        Me.Label51.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label51.Size = New System.Drawing.Size(63, 15)
        Me.Label51.TabIndex = 170
        Me.Label51.Text = "F7-F8-F9"
        Me.Label51.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.Label51, "Debit = Dare")
        '
        'Label52
        '
        Me.Label52.BackColor = System.Drawing.SystemColors.Control
        Me.Label52.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label52.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label52.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label52.Location = New System.Drawing.Point(123, 120)
        Me.Label52.Name = "Label52"
        Me.Label52.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label52.Size = New System.Drawing.Size(63, 15)
        Me.Label52.TabIndex = 170
        Me.Label52.Text = "F7-F8-F9"
        Me.Label52.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.Label52, "Debit = Dare")
        '
        'Label53
        '
        Me.Label53.BackColor = System.Drawing.SystemColors.Control
        Me.Label53.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label53.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label53.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label53.Location = New System.Drawing.Point(123, 146)
        Me.Label53.Name = "Label53"
        Me.Label53.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label53.Size = New System.Drawing.Size(63, 15)
        Me.Label53.TabIndex = 171
        Me.Label53.Text = "F7-F8-F9"
        Me.Label53.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.Label53, "Debit = Dare")
        '
        'Label54
        '
        Me.Label54.BackColor = System.Drawing.SystemColors.Control
        Me.Label54.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label54.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label54.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label54.Location = New System.Drawing.Point(100, 142)
        Me.Label54.Name = "Label54"
        Me.Label54.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label54.Size = New System.Drawing.Size(63, 15)
        Me.Label54.TabIndex = 171
        Me.Label54.Text = "F7-F8-F9"
        Me.Label54.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.Label54, "Debit = Dare")
        '
        'Label55
        '
        Me.Label55.BackColor = System.Drawing.SystemColors.Control
        Me.Label55.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label55.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label55.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label55.Location = New System.Drawing.Point(54, 158)
        Me.Label55.Name = "Label55"
        Me.Label55.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label55.Size = New System.Drawing.Size(63, 15)
        Me.Label55.TabIndex = 171
        Me.Label55.Text = "F7-F8-F9"
        Me.Label55.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.Label55, "Debit = Dare")
        '
        'Label56
        '
        Me.Label56.BackColor = System.Drawing.SystemColors.Control
        Me.Label56.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label56.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label56.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label56.Location = New System.Drawing.Point(8, 42)
        Me.Label56.Name = "Label56"
        Me.Label56.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label56.Size = New System.Drawing.Size(63, 15)
        Me.Label56.TabIndex = 171
        Me.Label56.Text = "F7-F8-F9"
        Me.Label56.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip1.SetToolTip(Me.Label56, "Debit = Dare")
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
        Me.Command4.Location = New System.Drawing.Point(1313, 36)
        Me.Command4.Margin = New System.Windows.Forms.Padding(4)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(112, 58)
        Me.Command4.TabIndex = 27
        Me.Command4.TabStop = False
        Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command4.UseVisualStyleBackColor = False
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(-151, 1)
        Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(1637, 31)
        Me.Label21.TabIndex = 17
        Me.Label21.Text = "Double entry"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'AELabel13
        '
        Me.AELabel13.BackColor = System.Drawing.SystemColors.Control
        Me.AELabel13.Cursor = System.Windows.Forms.Cursors.Default
        Me.AELabel13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.AELabel13.Location = New System.Drawing.Point(8, 111)
        Me.AELabel13.Name = "AELabel13"
        Me.AELabel13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AELabel13.Size = New System.Drawing.Size(106, 15)
        Me.AELabel13.TabIndex = 20
        Me.AELabel13.Text = "Advance to Staff"
        Me.AELabel13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip2.SetToolTip(Me.AELabel13, "Credit = Avere")
        '
        'AELabel3
        '
        Me.AELabel3.BackColor = System.Drawing.SystemColors.Control
        Me.AELabel3.Cursor = System.Windows.Forms.Cursors.Default
        Me.AELabel3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.AELabel3.Location = New System.Drawing.Point(8, 158)
        Me.AELabel3.Name = "AELabel3"
        Me.AELabel3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AELabel3.Size = New System.Drawing.Size(106, 15)
        Me.AELabel3.TabIndex = 23
        Me.AELabel3.Text = "Bank"
        Me.AELabel3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip2.SetToolTip(Me.AELabel3, "Debit = Dare")
        '
        'AELabel4
        '
        Me.AELabel4.BackColor = System.Drawing.SystemColors.Control
        Me.AELabel4.Cursor = System.Windows.Forms.Cursors.Default
        Me.AELabel4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.AELabel4.Location = New System.Drawing.Point(8, 182)
        Me.AELabel4.Name = "AELabel4"
        Me.AELabel4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AELabel4.Size = New System.Drawing.Size(106, 15)
        Me.AELabel4.TabIndex = 24
        Me.AELabel4.Text = "Description"
        Me.AELabel4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToolTip2.SetToolTip(Me.AELabel4, "Debit = Dare")
        '
        'TabPage20
        '
        Me.TabPage20.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage20.Controls.Add(Me.GroupBox5)
        Me.TabPage20.Location = New System.Drawing.Point(4, 49)
        Me.TabPage20.Name = "TabPage20"
        Me.TabPage20.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage20.Size = New System.Drawing.Size(1410, 641)
        Me.TabPage20.TabIndex = 15
        Me.TabPage20.Text = "Withdrawal from Bank"
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Label53)
        Me.GroupBox5.Controls.Add(Me.Label52)
        Me.GroupBox5.Controls.Add(Me.CmdClean20)
        Me.GroupBox5.Controls.Add(Me.Inc_DCValuta)
        Me.GroupBox5.Controls.Add(Me.INC_Label21)
        Me.GroupBox5.Controls.Add(Me.INC_DcSedeAmm)
        Me.GroupBox5.Controls.Add(Me.INC_GrossBirr)
        Me.GroupBox5.Controls.Add(Me.INC_NrPn)
        Me.GroupBox5.Controls.Add(Me.INC_IdDate)
        Me.GroupBox5.Controls.Add(Me.INC_Command1)
        Me.GroupBox5.Controls.Add(Me.INC_DcSede)
        Me.GroupBox5.Controls.Add(Me.INC_Label3)
        Me.GroupBox5.Controls.Add(Me.INC_Label11)
        Me.GroupBox5.Controls.Add(Me.INC_Label18)
        Me.GroupBox5.Controls.Add(Me.INC_Label8)
        Me.GroupBox5.Controls.Add(Me.INC_DcProgetto)
        Me.GroupBox5.Controls.Add(Me.INC_Label13)
        Me.GroupBox5.Controls.Add(Me.INC_DCBItem_1)
        Me.GroupBox5.Controls.Add(Me.INC_Label24)
        Me.GroupBox5.Controls.Add(Me.INC_DCBItem_0)
        Me.GroupBox5.Controls.Add(Me.INC_Label22)
        Me.GroupBox5.Controls.Add(Me.INC_Label1)
        Me.GroupBox5.Controls.Add(Me.INC_Label2)
        Me.GroupBox5.Location = New System.Drawing.Point(433, 193)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(545, 255)
        Me.GroupBox5.TabIndex = 106
        Me.GroupBox5.TabStop = False
        '
        'CmdClean20
        '
        Me.CmdClean20.BackColor = System.Drawing.SystemColors.Control
        Me.CmdClean20.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdClean20.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdClean20.Image = CType(resources.GetObject("CmdClean20.Image"), System.Drawing.Image)
        Me.CmdClean20.Location = New System.Drawing.Point(313, 195)
        Me.CmdClean20.Name = "CmdClean20"
        Me.CmdClean20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdClean20.Size = New System.Drawing.Size(103, 46)
        Me.CmdClean20.TabIndex = 107
        Me.CmdClean20.TabStop = False
        Me.CmdClean20.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.CmdClean20.UseVisualStyleBackColor = False
        '
        'Inc_DCValuta
        '
        Me.Inc_DCValuta.FormattingEnabled = True
        Me.Inc_DCValuta.Location = New System.Drawing.Point(131, 169)
        Me.Inc_DCValuta.Name = "Inc_DCValuta"
        Me.Inc_DCValuta.Size = New System.Drawing.Size(81, 21)
        Me.Inc_DCValuta.TabIndex = 105
        '
        'INC_Label21
        '
        Me.INC_Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.INC_Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.INC_Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.INC_Label21.ForeColor = System.Drawing.Color.White
        Me.INC_Label21.Location = New System.Drawing.Point(-43, 0)
        Me.INC_Label21.Name = "INC_Label21"
        Me.INC_Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.INC_Label21.Size = New System.Drawing.Size(631, 28)
        Me.INC_Label21.TabIndex = 88
        Me.INC_Label21.Text = "Withdrawals from bank"
        Me.INC_Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'INC_DcSedeAmm
        '
        Me.INC_DcSedeAmm.FormattingEnabled = True
        Me.INC_DcSedeAmm.Location = New System.Drawing.Point(396, 91)
        Me.INC_DcSedeAmm.Name = "INC_DcSedeAmm"
        Me.INC_DcSedeAmm.Size = New System.Drawing.Size(129, 21)
        Me.INC_DcSedeAmm.TabIndex = 104
        '
        'INC_GrossBirr
        '
        Me.INC_GrossBirr.AcceptsReturn = True
        Me.INC_GrossBirr.BackColor = System.Drawing.SystemColors.Window
        Me.INC_GrossBirr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.INC_GrossBirr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.INC_GrossBirr.Location = New System.Drawing.Point(366, 169)
        Me.INC_GrossBirr.MaxLength = 0
        Me.INC_GrossBirr.Name = "INC_GrossBirr"
        Me.INC_GrossBirr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.INC_GrossBirr.Size = New System.Drawing.Size(159, 20)
        Me.INC_GrossBirr.TabIndex = 103
        Me.INC_GrossBirr.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'INC_NrPn
        '
        Me.INC_NrPn.AcceptsReturn = True
        Me.INC_NrPn.BackColor = System.Drawing.SystemColors.Info
        Me.INC_NrPn.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.INC_NrPn.ForeColor = System.Drawing.SystemColors.WindowText
        Me.INC_NrPn.Location = New System.Drawing.Point(132, 208)
        Me.INC_NrPn.MaxLength = 0
        Me.INC_NrPn.Name = "INC_NrPn"
        Me.INC_NrPn.ReadOnly = True
        Me.INC_NrPn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.INC_NrPn.Size = New System.Drawing.Size(99, 20)
        Me.INC_NrPn.TabIndex = 93
        Me.INC_NrPn.TabStop = False
        '
        'INC_IdDate
        '
        Me.INC_IdDate.AcceptsReturn = True
        Me.INC_IdDate.BackColor = System.Drawing.SystemColors.Window
        Me.INC_IdDate.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.INC_IdDate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.INC_IdDate.Location = New System.Drawing.Point(131, 39)
        Me.INC_IdDate.MaxLength = 0
        Me.INC_IdDate.Name = "INC_IdDate"
        Me.INC_IdDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.INC_IdDate.Size = New System.Drawing.Size(72, 20)
        Me.INC_IdDate.TabIndex = 84
        '
        'INC_Command1
        '
        Me.INC_Command1.BackColor = System.Drawing.SystemColors.Control
        Me.INC_Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.INC_Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.INC_Command1.Image = CType(resources.GetObject("INC_Command1.Image"), System.Drawing.Image)
        Me.INC_Command1.Location = New System.Drawing.Point(422, 195)
        Me.INC_Command1.Name = "INC_Command1"
        Me.INC_Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.INC_Command1.Size = New System.Drawing.Size(103, 46)
        Me.INC_Command1.TabIndex = 86
        Me.INC_Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.INC_Command1.UseVisualStyleBackColor = False
        '
        'INC_DcSede
        '
        Me.INC_DcSede.FormattingEnabled = True
        Me.INC_DcSede.Location = New System.Drawing.Point(132, 91)
        Me.INC_DcSede.Name = "INC_DcSede"
        Me.INC_DcSede.Size = New System.Drawing.Size(129, 21)
        Me.INC_DcSede.TabIndex = 100
        '
        'INC_Label3
        '
        Me.INC_Label3.BackColor = System.Drawing.SystemColors.Control
        Me.INC_Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.INC_Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.INC_Label3.Location = New System.Drawing.Point(20, 120)
        Me.INC_Label3.Name = "INC_Label3"
        Me.INC_Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.INC_Label3.Size = New System.Drawing.Size(105, 15)
        Me.INC_Label3.TabIndex = 99
        Me.INC_Label3.Text = "Debit account"
        Me.INC_Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'INC_Label11
        '
        Me.INC_Label11.BackColor = System.Drawing.SystemColors.Control
        Me.INC_Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.INC_Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.INC_Label11.Location = New System.Drawing.Point(20, 211)
        Me.INC_Label11.Name = "INC_Label11"
        Me.INC_Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.INC_Label11.Size = New System.Drawing.Size(113, 15)
        Me.INC_Label11.TabIndex = 94
        Me.INC_Label11.Text = "Transaction Nr."
        Me.INC_Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'INC_Label18
        '
        Me.INC_Label18.BackColor = System.Drawing.SystemColors.Control
        Me.INC_Label18.Cursor = System.Windows.Forms.Cursors.Default
        Me.INC_Label18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.INC_Label18.Location = New System.Drawing.Point(20, 172)
        Me.INC_Label18.Name = "INC_Label18"
        Me.INC_Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.INC_Label18.Size = New System.Drawing.Size(105, 15)
        Me.INC_Label18.TabIndex = 98
        Me.INC_Label18.Text = "Currency"
        Me.INC_Label18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'INC_Label8
        '
        Me.INC_Label8.BackColor = System.Drawing.SystemColors.Control
        Me.INC_Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.INC_Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.INC_Label8.Location = New System.Drawing.Point(245, 172)
        Me.INC_Label8.Name = "INC_Label8"
        Me.INC_Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.INC_Label8.Size = New System.Drawing.Size(105, 15)
        Me.INC_Label8.TabIndex = 97
        Me.INC_Label8.Text = "Net received"
        Me.INC_Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'INC_DcProgetto
        '
        Me.INC_DcProgetto.FormattingEnabled = True
        Me.INC_DcProgetto.Location = New System.Drawing.Point(132, 65)
        Me.INC_DcProgetto.Name = "INC_DcProgetto"
        Me.INC_DcProgetto.Size = New System.Drawing.Size(393, 21)
        Me.INC_DcProgetto.TabIndex = 85
        '
        'INC_Label13
        '
        Me.INC_Label13.BackColor = System.Drawing.SystemColors.Control
        Me.INC_Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.INC_Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.INC_Label13.Location = New System.Drawing.Point(20, 146)
        Me.INC_Label13.Name = "INC_Label13"
        Me.INC_Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.INC_Label13.Size = New System.Drawing.Size(105, 15)
        Me.INC_Label13.TabIndex = 96
        Me.INC_Label13.Text = "Cash account"
        Me.INC_Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'INC_DCBItem_1
        '
        Me.INC_DCBItem_1.FormattingEnabled = True
        Me.INC_DCBItem_1.Location = New System.Drawing.Point(192, 143)
        Me.INC_DCBItem_1.Name = "INC_DCBItem_1"
        Me.INC_DCBItem_1.Size = New System.Drawing.Size(333, 21)
        Me.INC_DCBItem_1.TabIndex = 101
        '
        'INC_Label24
        '
        Me.INC_Label24.BackColor = System.Drawing.SystemColors.Control
        Me.INC_Label24.Cursor = System.Windows.Forms.Cursors.Default
        Me.INC_Label24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.INC_Label24.Location = New System.Drawing.Point(268, 94)
        Me.INC_Label24.Name = "INC_Label24"
        Me.INC_Label24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.INC_Label24.Size = New System.Drawing.Size(122, 15)
        Me.INC_Label24.TabIndex = 95
        Me.INC_Label24.Text = "Field"
        Me.INC_Label24.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'INC_DCBItem_0
        '
        Me.INC_DCBItem_0.FormattingEnabled = True
        Me.INC_DCBItem_0.Location = New System.Drawing.Point(192, 117)
        Me.INC_DCBItem_0.Name = "INC_DCBItem_0"
        Me.INC_DCBItem_0.Size = New System.Drawing.Size(333, 21)
        Me.INC_DCBItem_0.TabIndex = 87
        '
        'INC_Label22
        '
        Me.INC_Label22.BackColor = System.Drawing.SystemColors.Control
        Me.INC_Label22.Cursor = System.Windows.Forms.Cursors.Default
        Me.INC_Label22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.INC_Label22.Location = New System.Drawing.Point(20, 94)
        Me.INC_Label22.Name = "INC_Label22"
        Me.INC_Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.INC_Label22.Size = New System.Drawing.Size(105, 15)
        Me.INC_Label22.TabIndex = 92
        Me.INC_Label22.Text = "Branch"
        Me.INC_Label22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'INC_Label1
        '
        Me.INC_Label1.BackColor = System.Drawing.SystemColors.Control
        Me.INC_Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.INC_Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.INC_Label1.Location = New System.Drawing.Point(20, 42)
        Me.INC_Label1.Name = "INC_Label1"
        Me.INC_Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.INC_Label1.Size = New System.Drawing.Size(105, 15)
        Me.INC_Label1.TabIndex = 90
        Me.INC_Label1.Text = "Date"
        Me.INC_Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'INC_Label2
        '
        Me.INC_Label2.BackColor = System.Drawing.SystemColors.Control
        Me.INC_Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.INC_Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.INC_Label2.Location = New System.Drawing.Point(20, 68)
        Me.INC_Label2.Name = "INC_Label2"
        Me.INC_Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.INC_Label2.Size = New System.Drawing.Size(105, 15)
        Me.INC_Label2.TabIndex = 91
        Me.INC_Label2.Text = "Project"
        Me.INC_Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TabPage17
        '
        Me.TabPage17.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.TabPage17.Controls.Add(Me.GroupBox10)
        Me.TabPage17.Location = New System.Drawing.Point(4, 49)
        Me.TabPage17.Name = "TabPage17"
        Me.TabPage17.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage17.Size = New System.Drawing.Size(1410, 641)
        Me.TabPage17.TabIndex = 12
        Me.TabPage17.Text = "Purchase Currency in HQ"
        '
        'GroupBox10
        '
        Me.GroupBox10.Controls.Add(Me.Label46)
        Me.GroupBox10.Controls.Add(Me.Label45)
        Me.GroupBox10.Controls.Add(Me.Label44)
        Me.GroupBox10.Controls.Add(Me.CmdClean17)
        Me.GroupBox10.Controls.Add(Me.ACVNettoCambiato)
        Me.GroupBox10.Controls.Add(Me.ACVLabel21)
        Me.GroupBox10.Controls.Add(Me.ACVNumerotransazione_S)
        Me.GroupBox10.Controls.Add(Me.ACVNumerotransazione_C)
        Me.GroupBox10.Controls.Add(Me.AVCAmountInEuro)
        Me.GroupBox10.Controls.Add(Me.ACVIddate)
        Me.GroupBox10.Controls.Add(Me.ACVBankcharges)
        Me.GroupBox10.Controls.Add(Me.ACVGrossbirr)
        Me.GroupBox10.Controls.Add(Me.ACVDcValuta)
        Me.GroupBox10.Controls.Add(Me.ACVDcContatto)
        Me.GroupBox10.Controls.Add(Me.ACVCommand1)
        Me.GroupBox10.Controls.Add(Me.ACVComboSedeAmm)
        Me.GroupBox10.Controls.Add(Me.ACVComboSede)
        Me.GroupBox10.Controls.Add(Me.ACVDcProgetto)
        Me.GroupBox10.Controls.Add(Me.AVCDCBanca1)
        Me.GroupBox10.Controls.Add(Me.ACVDcBanca2)
        Me.GroupBox10.Controls.Add(Me.ACVDcSpese)
        Me.GroupBox10.Controls.Add(Me.ACVLabel3)
        Me.GroupBox10.Controls.Add(Me.ACVLabel15)
        Me.GroupBox10.Controls.Add(Me.ACVLabel26)
        Me.GroupBox10.Controls.Add(Me.ACVLabel14)
        Me.GroupBox10.Controls.Add(Me.ACVLabel6)
        Me.GroupBox10.Controls.Add(Me.ACVLabel1)
        Me.GroupBox10.Controls.Add(Me.ACVLabel2)
        Me.GroupBox10.Controls.Add(Me.ACVLabel22)
        Me.GroupBox10.Controls.Add(Me.ACVLabel10)
        Me.GroupBox10.Controls.Add(Me.ACVLabel18)
        Me.GroupBox10.Controls.Add(Me.ACVLabel20)
        Me.GroupBox10.Controls.Add(Me.ACVLabel23)
        Me.GroupBox10.Controls.Add(Me.ACVLabel24)
        Me.GroupBox10.Controls.Add(Me.ACVLabel25)
        Me.GroupBox10.Controls.Add(Me.ACVLabel27)
        Me.GroupBox10.Location = New System.Drawing.Point(423, 151)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(565, 338)
        Me.GroupBox10.TabIndex = 118
        Me.GroupBox10.TabStop = False
        '
        'CmdClean17
        '
        Me.CmdClean17.BackColor = System.Drawing.SystemColors.Control
        Me.CmdClean17.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdClean17.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdClean17.Image = CType(resources.GetObject("CmdClean17.Image"), System.Drawing.Image)
        Me.CmdClean17.Location = New System.Drawing.Point(451, 280)
        Me.CmdClean17.Name = "CmdClean17"
        Me.CmdClean17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdClean17.Size = New System.Drawing.Size(103, 46)
        Me.CmdClean17.TabIndex = 162
        Me.CmdClean17.TabStop = False
        Me.CmdClean17.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.CmdClean17.UseVisualStyleBackColor = False
        '
        'ACVNettoCambiato
        '
        Me.ACVNettoCambiato.AcceptsReturn = True
        Me.ACVNettoCambiato.BackColor = System.Drawing.SystemColors.Info
        Me.ACVNettoCambiato.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ACVNettoCambiato.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ACVNettoCambiato.Location = New System.Drawing.Point(10, 204)
        Me.ACVNettoCambiato.MaxLength = 0
        Me.ACVNettoCambiato.Name = "ACVNettoCambiato"
        Me.ACVNettoCambiato.ReadOnly = True
        Me.ACVNettoCambiato.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ACVNettoCambiato.Size = New System.Drawing.Size(97, 20)
        Me.ACVNettoCambiato.TabIndex = 99
        Me.ACVNettoCambiato.TabStop = False
        Me.ACVNettoCambiato.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ACVLabel21
        '
        Me.ACVLabel21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ACVLabel21.Cursor = System.Windows.Forms.Cursors.Default
        Me.ACVLabel21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ACVLabel21.ForeColor = System.Drawing.Color.White
        Me.ACVLabel21.Location = New System.Drawing.Point(-43, 0)
        Me.ACVLabel21.Name = "ACVLabel21"
        Me.ACVLabel21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ACVLabel21.Size = New System.Drawing.Size(650, 28)
        Me.ACVLabel21.TabIndex = 100
        Me.ACVLabel21.Text = "Purchase of foreign currency"
        Me.ACVLabel21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ACVNumerotransazione_S
        '
        Me.ACVNumerotransazione_S.AcceptsReturn = True
        Me.ACVNumerotransazione_S.BackColor = System.Drawing.SystemColors.Info
        Me.ACVNumerotransazione_S.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ACVNumerotransazione_S.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ACVNumerotransazione_S.Location = New System.Drawing.Point(212, 283)
        Me.ACVNumerotransazione_S.MaxLength = 0
        Me.ACVNumerotransazione_S.Name = "ACVNumerotransazione_S"
        Me.ACVNumerotransazione_S.ReadOnly = True
        Me.ACVNumerotransazione_S.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ACVNumerotransazione_S.Size = New System.Drawing.Size(95, 20)
        Me.ACVNumerotransazione_S.TabIndex = 115
        Me.ACVNumerotransazione_S.TabStop = False
        '
        'ACVNumerotransazione_C
        '
        Me.ACVNumerotransazione_C.AcceptsReturn = True
        Me.ACVNumerotransazione_C.BackColor = System.Drawing.SystemColors.Info
        Me.ACVNumerotransazione_C.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ACVNumerotransazione_C.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ACVNumerotransazione_C.Location = New System.Drawing.Point(212, 305)
        Me.ACVNumerotransazione_C.MaxLength = 0
        Me.ACVNumerotransazione_C.Name = "ACVNumerotransazione_C"
        Me.ACVNumerotransazione_C.ReadOnly = True
        Me.ACVNumerotransazione_C.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ACVNumerotransazione_C.Size = New System.Drawing.Size(95, 20)
        Me.ACVNumerotransazione_C.TabIndex = 113
        Me.ACVNumerotransazione_C.TabStop = False
        '
        'AVCAmountInEuro
        '
        Me.AVCAmountInEuro.AcceptsReturn = True
        Me.AVCAmountInEuro.BackColor = System.Drawing.Color.White
        Me.AVCAmountInEuro.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.AVCAmountInEuro.ForeColor = System.Drawing.SystemColors.WindowText
        Me.AVCAmountInEuro.Location = New System.Drawing.Point(10, 128)
        Me.AVCAmountInEuro.MaxLength = 0
        Me.AVCAmountInEuro.Name = "AVCAmountInEuro"
        Me.AVCAmountInEuro.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AVCAmountInEuro.Size = New System.Drawing.Size(97, 20)
        Me.AVCAmountInEuro.TabIndex = 90
        Me.AVCAmountInEuro.Text = "0,00"
        Me.AVCAmountInEuro.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ACVIddate
        '
        Me.ACVIddate.AcceptsReturn = True
        Me.ACVIddate.BackColor = System.Drawing.SystemColors.Window
        Me.ACVIddate.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ACVIddate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ACVIddate.Location = New System.Drawing.Point(114, 37)
        Me.ACVIddate.MaxLength = 0
        Me.ACVIddate.Name = "ACVIddate"
        Me.ACVIddate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ACVIddate.Size = New System.Drawing.Size(72, 20)
        Me.ACVIddate.TabIndex = 86
        Me.ACVIddate.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ACVBankcharges
        '
        Me.ACVBankcharges.AcceptsReturn = True
        Me.ACVBankcharges.BackColor = System.Drawing.SystemColors.Window
        Me.ACVBankcharges.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ACVBankcharges.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ACVBankcharges.Location = New System.Drawing.Point(10, 166)
        Me.ACVBankcharges.MaxLength = 0
        Me.ACVBankcharges.Name = "ACVBankcharges"
        Me.ACVBankcharges.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ACVBankcharges.Size = New System.Drawing.Size(97, 20)
        Me.ACVBankcharges.TabIndex = 92
        Me.ACVBankcharges.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ACVGrossbirr
        '
        Me.ACVGrossbirr.AcceptsReturn = True
        Me.ACVGrossbirr.BackColor = System.Drawing.SystemColors.Window
        Me.ACVGrossbirr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ACVGrossbirr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ACVGrossbirr.Location = New System.Drawing.Point(114, 242)
        Me.ACVGrossbirr.MaxLength = 0
        Me.ACVGrossbirr.Name = "ACVGrossbirr"
        Me.ACVGrossbirr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ACVGrossbirr.Size = New System.Drawing.Size(97, 20)
        Me.ACVGrossbirr.TabIndex = 96
        Me.ACVGrossbirr.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ACVDcValuta
        '
        Me.ACVDcValuta.FormattingEnabled = True
        Me.ACVDcValuta.Location = New System.Drawing.Point(10, 242)
        Me.ACVDcValuta.Name = "ACVDcValuta"
        Me.ACVDcValuta.Size = New System.Drawing.Size(73, 21)
        Me.ACVDcValuta.TabIndex = 95
        '
        'ACVDcContatto
        '
        Me.ACVDcContatto.FormattingEnabled = True
        Me.ACVDcContatto.Location = New System.Drawing.Point(114, 204)
        Me.ACVDcContatto.Name = "ACVDcContatto"
        Me.ACVDcContatto.Size = New System.Drawing.Size(441, 21)
        Me.ACVDcContatto.TabIndex = 94
        '
        'ACVCommand1
        '
        Me.ACVCommand1.BackColor = System.Drawing.SystemColors.Control
        Me.ACVCommand1.Cursor = System.Windows.Forms.Cursors.Default
        Me.ACVCommand1.Enabled = False
        Me.ACVCommand1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ACVCommand1.Image = CType(resources.GetObject("ACVCommand1.Image"), System.Drawing.Image)
        Me.ACVCommand1.Location = New System.Drawing.Point(342, 280)
        Me.ACVCommand1.Name = "ACVCommand1"
        Me.ACVCommand1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ACVCommand1.Size = New System.Drawing.Size(103, 46)
        Me.ACVCommand1.TabIndex = 98
        Me.ACVCommand1.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.ACVCommand1.UseVisualStyleBackColor = False
        '
        'ACVComboSedeAmm
        '
        Me.ACVComboSedeAmm.FormattingEnabled = True
        Me.ACVComboSedeAmm.Location = New System.Drawing.Point(410, 86)
        Me.ACVComboSedeAmm.Name = "ACVComboSedeAmm"
        Me.ACVComboSedeAmm.Size = New System.Drawing.Size(145, 21)
        Me.ACVComboSedeAmm.TabIndex = 89
        '
        'ACVComboSede
        '
        Me.ACVComboSede.FormattingEnabled = True
        Me.ACVComboSede.Location = New System.Drawing.Point(114, 86)
        Me.ACVComboSede.Name = "ACVComboSede"
        Me.ACVComboSede.Size = New System.Drawing.Size(145, 21)
        Me.ACVComboSede.TabIndex = 88
        '
        'ACVDcProgetto
        '
        Me.ACVDcProgetto.FormattingEnabled = True
        Me.ACVDcProgetto.Location = New System.Drawing.Point(114, 59)
        Me.ACVDcProgetto.Name = "ACVDcProgetto"
        Me.ACVDcProgetto.Size = New System.Drawing.Size(441, 21)
        Me.ACVDcProgetto.TabIndex = 87
        '
        'AVCDCBanca1
        '
        Me.AVCDCBanca1.FormattingEnabled = True
        Me.AVCDCBanca1.Location = New System.Drawing.Point(114, 128)
        Me.AVCDCBanca1.Name = "AVCDCBanca1"
        Me.AVCDCBanca1.Size = New System.Drawing.Size(441, 21)
        Me.AVCDCBanca1.TabIndex = 91
        '
        'ACVDcBanca2
        '
        Me.ACVDcBanca2.FormattingEnabled = True
        Me.ACVDcBanca2.Location = New System.Drawing.Point(213, 242)
        Me.ACVDcBanca2.Name = "ACVDcBanca2"
        Me.ACVDcBanca2.Size = New System.Drawing.Size(341, 21)
        Me.ACVDcBanca2.TabIndex = 97
        '
        'ACVDcSpese
        '
        Me.ACVDcSpese.FormattingEnabled = True
        Me.ACVDcSpese.Location = New System.Drawing.Point(114, 166)
        Me.ACVDcSpese.Name = "ACVDcSpese"
        Me.ACVDcSpese.Size = New System.Drawing.Size(441, 21)
        Me.ACVDcSpese.TabIndex = 93
        '
        'ACVLabel3
        '
        Me.ACVLabel3.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ACVLabel3.Cursor = System.Windows.Forms.Cursors.Default
        Me.ACVLabel3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ACVLabel3.Location = New System.Drawing.Point(10, 188)
        Me.ACVLabel3.Name = "ACVLabel3"
        Me.ACVLabel3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ACVLabel3.Size = New System.Drawing.Size(97, 15)
        Me.ACVLabel3.TabIndex = 117
        Me.ACVLabel3.Text = "Euro Net"
        Me.ACVLabel3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ACVLabel15
        '
        Me.ACVLabel15.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ACVLabel15.Cursor = System.Windows.Forms.Cursors.Default
        Me.ACVLabel15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ACVLabel15.Location = New System.Drawing.Point(104, 286)
        Me.ACVLabel15.Name = "ACVLabel15"
        Me.ACVLabel15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ACVLabel15.Size = New System.Drawing.Size(102, 15)
        Me.ACVLabel15.TabIndex = 116
        Me.ACVLabel15.Text = "Transaction Nr."
        Me.ACVLabel15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ACVLabel26
        '
        Me.ACVLabel26.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ACVLabel26.Cursor = System.Windows.Forms.Cursors.Default
        Me.ACVLabel26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ACVLabel26.Location = New System.Drawing.Point(104, 308)
        Me.ACVLabel26.Name = "ACVLabel26"
        Me.ACVLabel26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ACVLabel26.Size = New System.Drawing.Size(102, 15)
        Me.ACVLabel26.TabIndex = 114
        Me.ACVLabel26.Text = "Transaction Nr."
        Me.ACVLabel26.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ACVLabel14
        '
        Me.ACVLabel14.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ACVLabel14.Cursor = System.Windows.Forms.Cursors.Default
        Me.ACVLabel14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ACVLabel14.Location = New System.Drawing.Point(114, 112)
        Me.ACVLabel14.Name = "ACVLabel14"
        Me.ACVLabel14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ACVLabel14.Size = New System.Drawing.Size(320, 15)
        Me.ACVLabel14.TabIndex = 112
        Me.ACVLabel14.Text = "Account to be debited"
        Me.ACVLabel14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ACVLabel6
        '
        Me.ACVLabel6.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ACVLabel6.Cursor = System.Windows.Forms.Cursors.Default
        Me.ACVLabel6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ACVLabel6.Location = New System.Drawing.Point(10, 112)
        Me.ACVLabel6.Name = "ACVLabel6"
        Me.ACVLabel6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ACVLabel6.Size = New System.Drawing.Size(98, 15)
        Me.ACVLabel6.TabIndex = 111
        Me.ACVLabel6.Text = "Amount in Euro"
        Me.ACVLabel6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ACVLabel1
        '
        Me.ACVLabel1.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ACVLabel1.Cursor = System.Windows.Forms.Cursors.Default
        Me.ACVLabel1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ACVLabel1.Location = New System.Drawing.Point(10, 40)
        Me.ACVLabel1.Name = "ACVLabel1"
        Me.ACVLabel1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ACVLabel1.Size = New System.Drawing.Size(98, 15)
        Me.ACVLabel1.TabIndex = 110
        Me.ACVLabel1.Text = "Date"
        Me.ACVLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ACVLabel2
        '
        Me.ACVLabel2.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ACVLabel2.Cursor = System.Windows.Forms.Cursors.Default
        Me.ACVLabel2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ACVLabel2.Location = New System.Drawing.Point(10, 63)
        Me.ACVLabel2.Name = "ACVLabel2"
        Me.ACVLabel2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ACVLabel2.Size = New System.Drawing.Size(98, 15)
        Me.ACVLabel2.TabIndex = 109
        Me.ACVLabel2.Text = "Project"
        Me.ACVLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ACVLabel22
        '
        Me.ACVLabel22.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ACVLabel22.Cursor = System.Windows.Forms.Cursors.Default
        Me.ACVLabel22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ACVLabel22.Location = New System.Drawing.Point(10, 90)
        Me.ACVLabel22.Name = "ACVLabel22"
        Me.ACVLabel22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ACVLabel22.Size = New System.Drawing.Size(98, 15)
        Me.ACVLabel22.TabIndex = 108
        Me.ACVLabel22.Text = "Branch"
        Me.ACVLabel22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ACVLabel10
        '
        Me.ACVLabel10.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ACVLabel10.Cursor = System.Windows.Forms.Cursors.Default
        Me.ACVLabel10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ACVLabel10.Location = New System.Drawing.Point(266, 90)
        Me.ACVLabel10.Name = "ACVLabel10"
        Me.ACVLabel10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ACVLabel10.Size = New System.Drawing.Size(138, 15)
        Me.ACVLabel10.TabIndex = 107
        Me.ACVLabel10.Text = "Field"
        Me.ACVLabel10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ACVLabel18
        '
        Me.ACVLabel18.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ACVLabel18.Cursor = System.Windows.Forms.Cursors.Default
        Me.ACVLabel18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ACVLabel18.Location = New System.Drawing.Point(10, 150)
        Me.ACVLabel18.Name = "ACVLabel18"
        Me.ACVLabel18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ACVLabel18.Size = New System.Drawing.Size(97, 15)
        Me.ACVLabel18.TabIndex = 106
        Me.ACVLabel18.Text = "Exp. in Euro"
        Me.ACVLabel18.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ACVLabel20
        '
        Me.ACVLabel20.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ACVLabel20.Cursor = System.Windows.Forms.Cursors.Default
        Me.ACVLabel20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ACVLabel20.Location = New System.Drawing.Point(114, 226)
        Me.ACVLabel20.Name = "ACVLabel20"
        Me.ACVLabel20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ACVLabel20.Size = New System.Drawing.Size(97, 15)
        Me.ACVLabel20.TabIndex = 105
        Me.ACVLabel20.Text = "Gross received"
        Me.ACVLabel20.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ACVLabel23
        '
        Me.ACVLabel23.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ACVLabel23.Cursor = System.Windows.Forms.Cursors.Default
        Me.ACVLabel23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ACVLabel23.Location = New System.Drawing.Point(10, 226)
        Me.ACVLabel23.Name = "ACVLabel23"
        Me.ACVLabel23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ACVLabel23.Size = New System.Drawing.Size(73, 15)
        Me.ACVLabel23.TabIndex = 104
        Me.ACVLabel23.Text = "Currency"
        Me.ACVLabel23.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ACVLabel24
        '
        Me.ACVLabel24.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ACVLabel24.Cursor = System.Windows.Forms.Cursors.Default
        Me.ACVLabel24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ACVLabel24.Location = New System.Drawing.Point(114, 150)
        Me.ACVLabel24.Name = "ACVLabel24"
        Me.ACVLabel24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ACVLabel24.Size = New System.Drawing.Size(316, 15)
        Me.ACVLabel24.TabIndex = 103
        Me.ACVLabel24.Text = "Expenditures"
        Me.ACVLabel24.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ACVLabel25
        '
        Me.ACVLabel25.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ACVLabel25.Cursor = System.Windows.Forms.Cursors.Default
        Me.ACVLabel25.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ACVLabel25.Location = New System.Drawing.Point(210, 226)
        Me.ACVLabel25.Name = "ACVLabel25"
        Me.ACVLabel25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ACVLabel25.Size = New System.Drawing.Size(329, 15)
        Me.ACVLabel25.TabIndex = 102
        Me.ACVLabel25.Text = "Account to be credited"
        Me.ACVLabel25.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ACVLabel27
        '
        Me.ACVLabel27.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.ACVLabel27.Cursor = System.Windows.Forms.Cursors.Default
        Me.ACVLabel27.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ACVLabel27.Location = New System.Drawing.Point(114, 188)
        Me.ACVLabel27.Name = "ACVLabel27"
        Me.ACVLabel27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ACVLabel27.Size = New System.Drawing.Size(134, 15)
        Me.ACVLabel27.TabIndex = 101
        Me.ACVLabel27.Text = "BADGE"
        Me.ACVLabel27.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TabPage12
        '
        Me.TabPage12.BackColor = System.Drawing.Color.Bisque
        Me.TabPage12.Controls.Add(Me.BPLGroupBox1)
        Me.TabPage12.Location = New System.Drawing.Point(4, 49)
        Me.TabPage12.Name = "TabPage12"
        Me.TabPage12.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage12.Size = New System.Drawing.Size(1410, 641)
        Me.TabPage12.TabIndex = 7
        Me.TabPage12.Text = "Local Staff"
        '
        'BPLGroupBox1
        '
        Me.BPLGroupBox1.Controls.Add(Me.BLNrRes)
        Me.BPLGroupBox1.Controls.Add(Me.Label58)
        Me.BPLGroupBox1.Controls.Add(Me.CmdClean12)
        Me.BPLGroupBox1.Controls.Add(Me.BPLLabel36)
        Me.BPLGroupBox1.Controls.Add(Me.BPLLabel28)
        Me.BPLGroupBox1.Controls.Add(Me.BPLLabel29)
        Me.BPLGroupBox1.Controls.Add(Me.BPLNrPr)
        Me.BPLGroupBox1.Controls.Add(Me.BPLLabel27)
        Me.BPLGroupBox1.Controls.Add(Me.BPLCommand39)
        Me.BPLGroupBox1.Controls.Add(Me.BPLOption11)
        Me.BPLGroupBox1.Controls.Add(Me.BPLOption10)
        Me.BPLGroupBox1.Controls.Add(Me.BPLEurodepositi)
        Me.BPLGroupBox1.Controls.Add(Me.BPLRef_Nr)
        Me.BPLGroupBox1.Controls.Add(Me.BPLIrpefLorda)
        Me.BPLGroupBox1.Controls.Add(Me.BPLSaldo1)
        Me.BPLGroupBox1.Controls.Add(Me.BPLS_budget)
        Me.BPLGroupBox1.Controls.Add(Me.BPLCommand2)
        Me.BPLGroupBox1.Controls.Add(Me.BPLOneri0)
        Me.BPLGroupBox1.Controls.Add(Me.BPLEmolumentoLordo)
        Me.BPLGroupBox1.Controls.Add(Me.BPLOption12)
        Me.BPLGroupBox1.Controls.Add(Me.BPLOneri1)
        Me.BPLGroupBox1.Controls.Add(Me.BPLDataReport)
        Me.BPLGroupBox1.Controls.Add(Me.BPLOneri2)
        Me.BPLGroupBox1.Controls.Add(Me.BPLFrame2)
        Me.BPLGroupBox1.Controls.Add(Me.BPLDatabusta)
        Me.BPLGroupBox1.Controls.Add(Me.BPLOneri3)
        Me.BPLGroupBox1.Controls.Add(Me.BPLCombo1)
        Me.BPLGroupBox1.Controls.Add(Me.BPLDcContatti)
        Me.BPLGroupBox1.Controls.Add(Me.BPLOneri4)
        Me.BPLGroupBox1.Controls.Add(Me.BPLDCBItem)
        Me.BPLGroupBox1.Controls.Add(Me.BPLDcValuta)
        Me.BPLGroupBox1.Controls.Add(Me.BPLOneriOng0)
        Me.BPLGroupBox1.Controls.Add(Me.BPLCampoDes)
        Me.BPLGroupBox1.Controls.Add(Me.BPLDCSede)
        Me.BPLGroupBox1.Controls.Add(Me.BPLOneriOng1)
        Me.BPLGroupBox1.Controls.Add(Me.BPLDCSedeAmm)
        Me.BPLGroupBox1.Controls.Add(Me.BPLDCProgetto)
        Me.BPLGroupBox1.Controls.Add(Me.BPLOneriOng2)
        Me.BPLGroupBox1.Controls.Add(Me.BPLLabel21)
        Me.BPLGroupBox1.Controls.Add(Me.BPLLabel20)
        Me.BPLGroupBox1.Controls.Add(Me.BPLOneriOng3)
        Me.BPLGroupBox1.Controls.Add(Me.BPLLabel9)
        Me.BPLGroupBox1.Controls.Add(Me.BPLLabel11)
        Me.BPLGroupBox1.Controls.Add(Me.BPLOneriOng4)
        Me.BPLGroupBox1.Controls.Add(Me.BPLLabel12)
        Me.BPLGroupBox1.Controls.Add(Me.BPLLabel13)
        Me.BPLGroupBox1.Controls.Add(Me.BPLLabel38)
        Me.BPLGroupBox1.Controls.Add(Me.BPLLabel14)
        Me.BPLGroupBox1.Controls.Add(Me.BPLLabel2)
        Me.BPLGroupBox1.Controls.Add(Me.BPLLabel10)
        Me.BPLGroupBox1.Controls.Add(Me.BPLLabel22)
        Me.BPLGroupBox1.Controls.Add(Me.BPLLabel7)
        Me.BPLGroupBox1.Controls.Add(Me.BPLLabel24)
        Me.BPLGroupBox1.Controls.Add(Me.BPLLabel16)
        Me.BPLGroupBox1.Controls.Add(Me.BPLLabel8)
        Me.BPLGroupBox1.Controls.Add(Me.BPLLabelOneri0)
        Me.BPLGroupBox1.Controls.Add(Me.BPLLabelOneri1)
        Me.BPLGroupBox1.Controls.Add(Me.BPLLabelOneri2)
        Me.BPLGroupBox1.Controls.Add(Me.BPLLabelOneri3)
        Me.BPLGroupBox1.Controls.Add(Me.BPLLabelOneri4)
        Me.BPLGroupBox1.Controls.Add(Me.BPLLabel15)
        Me.BPLGroupBox1.Controls.Add(Me.BPLLabel25)
        Me.BPLGroupBox1.Controls.Add(Me.BPLLabel23)
        Me.BPLGroupBox1.Controls.Add(Me.BPLLabel37)
        Me.BPLGroupBox1.Controls.Add(Me.BPLLabel4)
        Me.BPLGroupBox1.Controls.Add(Me.BPLLabel3)
        Me.BPLGroupBox1.Controls.Add(Me.BPLLabel1)
        Me.BPLGroupBox1.Location = New System.Drawing.Point(251, 59)
        Me.BPLGroupBox1.Name = "BPLGroupBox1"
        Me.BPLGroupBox1.Size = New System.Drawing.Size(908, 523)
        Me.BPLGroupBox1.TabIndex = 84
        Me.BPLGroupBox1.TabStop = False
        '
        'BLNrRes
        '
        Me.BLNrRes.AcceptsReturn = True
        Me.BLNrRes.BackColor = System.Drawing.SystemColors.Window
        Me.BLNrRes.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BLNrRes.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BLNrRes.Location = New System.Drawing.Point(545, 138)
        Me.BLNrRes.Margin = New System.Windows.Forms.Padding(4)
        Me.BLNrRes.MaxLength = 0
        Me.BLNrRes.Name = "BLNrRes"
        Me.BLNrRes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BLNrRes.Size = New System.Drawing.Size(72, 20)
        Me.BLNrRes.TabIndex = 159
        '
        'Label58
        '
        Me.Label58.BackColor = System.Drawing.Color.Bisque
        Me.Label58.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label58.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label58.Location = New System.Drawing.Point(545, 123)
        Me.Label58.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label58.Name = "Label58"
        Me.Label58.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label58.Size = New System.Drawing.Size(72, 15)
        Me.Label58.TabIndex = 160
        Me.Label58.Text = "Res. Nr."
        Me.Label58.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CmdClean12
        '
        Me.CmdClean12.BackColor = System.Drawing.SystemColors.Control
        Me.CmdClean12.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdClean12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdClean12.Image = CType(resources.GetObject("CmdClean12.Image"), System.Drawing.Image)
        Me.CmdClean12.Location = New System.Drawing.Point(680, 464)
        Me.CmdClean12.Name = "CmdClean12"
        Me.CmdClean12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdClean12.Size = New System.Drawing.Size(103, 46)
        Me.CmdClean12.TabIndex = 157
        Me.CmdClean12.TabStop = False
        Me.CmdClean12.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.CmdClean12.UseVisualStyleBackColor = False
        '
        'BPLLabel36
        '
        Me.BPLLabel36.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BPLLabel36.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLLabel36.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BPLLabel36.ForeColor = System.Drawing.Color.White
        Me.BPLLabel36.Location = New System.Drawing.Point(-208, 0)
        Me.BPLLabel36.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLLabel36.Name = "BPLLabel36"
        Me.BPLLabel36.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLLabel36.Size = New System.Drawing.Size(1324, 31)
        Me.BPLLabel36.TabIndex = 31
        Me.BPLLabel36.Text = "Local Staff"
        Me.BPLLabel36.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BPLLabel28
        '
        Me.BPLLabel28.BackColor = System.Drawing.Color.Bisque
        Me.BPLLabel28.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLLabel28.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLLabel28.Location = New System.Drawing.Point(789, 225)
        Me.BPLLabel28.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLLabel28.Name = "BPLLabel28"
        Me.BPLLabel28.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLLabel28.Size = New System.Drawing.Size(108, 15)
        Me.BPLLabel28.TabIndex = 81
        Me.BPLLabel28.Text = "NGO"
        Me.BPLLabel28.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'BPLLabel29
        '
        Me.BPLLabel29.BackColor = System.Drawing.Color.Bisque
        Me.BPLLabel29.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLLabel29.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLLabel29.Location = New System.Drawing.Point(683, 225)
        Me.BPLLabel29.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLLabel29.Name = "BPLLabel29"
        Me.BPLLabel29.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLLabel29.Size = New System.Drawing.Size(108, 15)
        Me.BPLLabel29.TabIndex = 82
        Me.BPLLabel29.Text = "Staff"
        Me.BPLLabel29.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'BPLNrPr
        '
        Me.BPLNrPr.AcceptsReturn = True
        Me.BPLNrPr.BackColor = System.Drawing.SystemColors.Window
        Me.BPLNrPr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BPLNrPr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BPLNrPr.Location = New System.Drawing.Point(768, 159)
        Me.BPLNrPr.Margin = New System.Windows.Forms.Padding(4)
        Me.BPLNrPr.MaxLength = 50
        Me.BPLNrPr.Name = "BPLNrPr"
        Me.BPLNrPr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLNrPr.Size = New System.Drawing.Size(128, 20)
        Me.BPLNrPr.TabIndex = 10
        '
        'BPLLabel27
        '
        Me.BPLLabel27.BackColor = System.Drawing.Color.Bisque
        Me.BPLLabel27.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLLabel27.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLLabel27.Location = New System.Drawing.Point(720, 162)
        Me.BPLLabel27.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLLabel27.Name = "BPLLabel27"
        Me.BPLLabel27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLLabel27.Size = New System.Drawing.Size(48, 15)
        Me.BPLLabel27.TabIndex = 80
        Me.BPLLabel27.Text = "Pr.Nt."
        Me.BPLLabel27.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BPLCommand39
        '
        Me.BPLCommand39.BackColor = System.Drawing.SystemColors.Control
        Me.BPLCommand39.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLCommand39.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BPLCommand39.Image = CType(resources.GetObject("BPLCommand39.Image"), System.Drawing.Image)
        Me.BPLCommand39.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.BPLCommand39.Location = New System.Drawing.Point(9, 464)
        Me.BPLCommand39.Margin = New System.Windows.Forms.Padding(4)
        Me.BPLCommand39.Name = "BPLCommand39"
        Me.BPLCommand39.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLCommand39.Size = New System.Drawing.Size(170, 46)
        Me.BPLCommand39.TabIndex = 78
        Me.BPLCommand39.Text = "Locali Staff Charges - Tables"
        Me.BPLCommand39.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.BPLCommand39.UseVisualStyleBackColor = False
        '
        'BPLOption11
        '
        Me.BPLOption11.BackColor = System.Drawing.Color.Bisque
        Me.BPLOption11.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLOption11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BPLOption11.Location = New System.Drawing.Point(398, 123)
        Me.BPLOption11.Margin = New System.Windows.Forms.Padding(4)
        Me.BPLOption11.Name = "BPLOption11"
        Me.BPLOption11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLOption11.Size = New System.Drawing.Size(15, 15)
        Me.BPLOption11.TabIndex = 76
        Me.BPLOption11.TabStop = True
        Me.BPLOption11.UseVisualStyleBackColor = False
        '
        'BPLOption10
        '
        Me.BPLOption10.BackColor = System.Drawing.Color.Bisque
        Me.BPLOption10.Checked = True
        Me.BPLOption10.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLOption10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BPLOption10.Location = New System.Drawing.Point(230, 123)
        Me.BPLOption10.Margin = New System.Windows.Forms.Padding(4)
        Me.BPLOption10.Name = "BPLOption10"
        Me.BPLOption10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLOption10.Size = New System.Drawing.Size(15, 15)
        Me.BPLOption10.TabIndex = 75
        Me.BPLOption10.TabStop = True
        Me.BPLOption10.UseVisualStyleBackColor = False
        '
        'BPLEurodepositi
        '
        Me.BPLEurodepositi.AcceptsReturn = True
        Me.BPLEurodepositi.BackColor = System.Drawing.SystemColors.Window
        Me.BPLEurodepositi.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BPLEurodepositi.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BPLEurodepositi.Location = New System.Drawing.Point(348, 180)
        Me.BPLEurodepositi.Margin = New System.Windows.Forms.Padding(4)
        Me.BPLEurodepositi.MaxLength = 0
        Me.BPLEurodepositi.Name = "BPLEurodepositi"
        Me.BPLEurodepositi.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLEurodepositi.Size = New System.Drawing.Size(107, 20)
        Me.BPLEurodepositi.TabIndex = 12
        Me.BPLEurodepositi.TabStop = False
        Me.BPLEurodepositi.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BPLRef_Nr
        '
        Me.BPLRef_Nr.AcceptsReturn = True
        Me.BPLRef_Nr.BackColor = System.Drawing.SystemColors.Window
        Me.BPLRef_Nr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BPLRef_Nr.ForeColor = System.Drawing.SystemColors.WindowText
    End Sub
End Class
