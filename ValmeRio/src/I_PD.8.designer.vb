Partial Class I_PD
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart8()
		Dim resources As System.ComponentModel.ComponentResourceManager
		resources = New System.ComponentModel.ComponentResourceManager(GetType(I_PD))
        AEDcContatti.Location = New System.Drawing.Point(120, 131)
        AEDcContatti.Name = "AEDcContatti"
        AEDcContatti.Size = New System.Drawing.Size(337, 21)
        AEDcContatti.TabIndex = 29
        Label42.BackColor = System.Drawing.SystemColors.Control
        Label42.Cursor = System.Windows.Forms.Cursors.Default
        Label42.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Label42.Location = New System.Drawing.Point(8, 134)
        Label42.Name = "Label42"
        Label42.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label42.Size = New System.Drawing.Size(106, 15)
        Label42.TabIndex = 30
        Label42.Text = "BADGE"
        Label42.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        AECombo3.AcceptsReturn = True
        AECombo3.BackColor = System.Drawing.SystemColors.Info
        AECombo3.Cursor = System.Windows.Forms.Cursors.IBeam
        AECombo3.ForeColor = System.Drawing.SystemColors.WindowText
        AECombo3.Location = New System.Drawing.Point(120, 108)
        AECombo3.MaxLength = 0
        AECombo3.Name = "AECombo3"
        AECombo3.RightToLeft = System.Windows.Forms.RightToLeft.No
        AECombo3.Size = New System.Drawing.Size(337, 20)
        AECombo3.TabIndex = 28
        AEDescription.AcceptsReturn = True
        AEDescription.BackColor = System.Drawing.SystemColors.Window
        AEDescription.Cursor = System.Windows.Forms.Cursors.IBeam
        AEDescription.ForeColor = System.Drawing.SystemColors.WindowText
        AEDescription.Location = New System.Drawing.Point(120, 179)
        AEDescription.MaxLength = 60
        AEDescription.Name = "AEDescription"
        AEDescription.RightToLeft = System.Windows.Forms.RightToLeft.No
        AEDescription.Size = New System.Drawing.Size(337, 20)
        AEDescription.TabIndex = 6
        AEGrossbirr.AcceptsReturn = True
        AEGrossbirr.BackColor = System.Drawing.SystemColors.Window
        AEGrossbirr.Cursor = System.Windows.Forms.Cursors.IBeam
        AEGrossbirr.ForeColor = System.Drawing.SystemColors.WindowText
        AEGrossbirr.Location = New System.Drawing.Point(296, 201)
        AEGrossbirr.MaxLength = 0
        AEGrossbirr.Name = "AEGrossbirr"
        AEGrossbirr.RightToLeft = System.Windows.Forms.RightToLeft.No
        AEGrossbirr.Size = New System.Drawing.Size(161, 20)
        AEGrossbirr.TabIndex = 8
        AEGrossbirr.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        AEIddate.AcceptsReturn = True
        AEIddate.BackColor = System.Drawing.SystemColors.Window
        AEIddate.Cursor = System.Windows.Forms.Cursors.IBeam
        AEIddate.ForeColor = System.Drawing.SystemColors.WindowText
        AEIddate.Location = New System.Drawing.Point(120, 14)
        AEIddate.MaxLength = 0
        AEIddate.Name = "AEIddate"
        AEIddate.RightToLeft = System.Windows.Forms.RightToLeft.No
        AEIddate.Size = New System.Drawing.Size(72, 20)
        AEIddate.TabIndex = 0
        AEDataCombo3.FormattingEnabled = True
        AEDataCombo3.Location = New System.Drawing.Point(120, 201)
        AEDataCombo3.Name = "AEDataCombo3"
        AEDataCombo3.Size = New System.Drawing.Size(54, 21)
        AEDataCombo3.TabIndex = 7
        AEDcProgettoL.FormattingEnabled = True
        AEDcProgettoL.Location = New System.Drawing.Point(120, 36)
        AEDcProgettoL.Name = "AEDcProgettoL"
        AEDcProgettoL.Size = New System.Drawing.Size(337, 21)
        AEDcProgettoL.TabIndex = 1
        AEDCSede.FormattingEnabled = True
        AEDCSede.Location = New System.Drawing.Point(120, 60)
        AEDCSede.Name = "AEDCSede"
        AEDCSede.Size = New System.Drawing.Size(153, 21)
        AEDCSede.TabIndex = 2
        AEDCSedeAmm.FormattingEnabled = True
        AEDCSedeAmm.Location = New System.Drawing.Point(120, 84)
        AEDCSedeAmm.Name = "AEDCSedeAmm"
        AEDCSedeAmm.Size = New System.Drawing.Size(153, 21)
        AEDCSedeAmm.TabIndex = 3
        AEDCBItem.FormattingEnabled = True
        AEDCBItem.Location = New System.Drawing.Point(120, 155)
        AEDCBItem.Name = "AEDCBItem"
        AEDCBItem.Size = New System.Drawing.Size(337, 21)
        AEDCBItem.TabIndex = 5
        AELabel18.BackColor = System.Drawing.SystemColors.Control
        AELabel18.Cursor = System.Windows.Forms.Cursors.Default
        AELabel18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        AELabel18.Location = New System.Drawing.Point(8, 204)
        AELabel18.Name = "AELabel18"
        AELabel18.RightToLeft = System.Windows.Forms.RightToLeft.No
        AELabel18.Size = New System.Drawing.Size(106, 15)
        AELabel18.TabIndex = 22
        AELabel18.Text = "Currency"
        AELabel18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        AELabel8.BackColor = System.Drawing.SystemColors.Control
        AELabel8.Cursor = System.Windows.Forms.Cursors.Default
        AELabel8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        AELabel8.Location = New System.Drawing.Point(180, 204)
        AELabel8.Name = "AELabel8"
        AELabel8.RightToLeft = System.Windows.Forms.RightToLeft.No
        AELabel8.Size = New System.Drawing.Size(82, 15)
        AELabel8.TabIndex = 21
        AELabel8.Text = "Amount"
        AELabel8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        AELabel24.BackColor = System.Drawing.SystemColors.Control
        AELabel24.Cursor = System.Windows.Forms.Cursors.Default
        AELabel24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        AELabel24.Location = New System.Drawing.Point(8, 87)
        AELabel24.Name = "AELabel24"
        AELabel24.RightToLeft = System.Windows.Forms.RightToLeft.No
        AELabel24.Size = New System.Drawing.Size(106, 15)
        AELabel24.TabIndex = 19
        AELabel24.Text = "Field charged"
        AELabel24.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        AELabel22.BackColor = System.Drawing.SystemColors.Control
        AELabel22.Cursor = System.Windows.Forms.Cursors.Default
        AELabel22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        AELabel22.Location = New System.Drawing.Point(8, 63)
        AELabel22.Name = "AELabel22"
        AELabel22.RightToLeft = System.Windows.Forms.RightToLeft.No
        AELabel22.Size = New System.Drawing.Size(106, 15)
        AELabel22.TabIndex = 17
        AELabel22.Text = "Office"
        AELabel22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        AELabel2.BackColor = System.Drawing.SystemColors.Control
        AELabel2.Cursor = System.Windows.Forms.Cursors.Default
        AELabel2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        AELabel2.Location = New System.Drawing.Point(8, 39)
        AELabel2.Name = "AELabel2"
        AELabel2.RightToLeft = System.Windows.Forms.RightToLeft.No
        AELabel2.Size = New System.Drawing.Size(106, 15)
        AELabel2.TabIndex = 16
        AELabel2.Text = "Project"
        AELabel2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        AELabel1.BackColor = System.Drawing.SystemColors.Control
        AELabel1.Cursor = System.Windows.Forms.Cursors.Default
        AELabel1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        AELabel1.Location = New System.Drawing.Point(8, 17)
        AELabel1.Name = "AELabel1"
        AELabel1.RightToLeft = System.Windows.Forms.RightToLeft.No
        AELabel1.Size = New System.Drawing.Size(106, 15)
        AELabel1.TabIndex = 15
        AELabel1.Text = "Date"
        AELabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        AECommand1.BackColor = System.Drawing.SystemColors.Control
        AECommand1.Cursor = System.Windows.Forms.Cursors.Default
        AECommand1.ForeColor = System.Drawing.SystemColors.ControlText
        AECommand1.Image = CType(resources.GetObject("AECommand1.Image"), System.Drawing.Image)
        AECommand1.Location = New System.Drawing.Point(251, 285)
        AECommand1.Name = "AECommand1"
        AECommand1.RightToLeft = System.Windows.Forms.RightToLeft.No
        AECommand1.Size = New System.Drawing.Size(103, 46)
        AECommand1.TabIndex = 74
        AECommand1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        AECommand1.UseVisualStyleBackColor = False
        AELabel21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        AELabel21.Cursor = System.Windows.Forms.Cursors.Default
        AELabel21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        AELabel21.ForeColor = System.Drawing.Color.White
        AELabel21.Location = New System.Drawing.Point(-794, 0)
        AELabel21.Name = "AELabel21"
        AELabel21.RightToLeft = System.Windows.Forms.RightToLeft.No
        AELabel21.Size = New System.Drawing.Size(2063, 28)
        AELabel21.TabIndex = 75
        AELabel21.Text = "Advance for Staff"
        AELabel21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        TabPage6.BackColor = System.Drawing.SystemColors.Control
        TabPage6.Controls.Add(GroupBox6)
        TabPage6.Location = New System.Drawing.Point(4, 49)
        TabPage6.Name = "TabPage6"
        TabPage6.Padding = New System.Windows.Forms.Padding(3)
        TabPage6.Size = New System.Drawing.Size(1410, 641)
        TabPage6.TabIndex = 1
        TabPage6.Text = "Cash from private donor"
        GroupBox6.Controls.Add(CmdClean6)
        GroupBox6.Controls.Add(IDP_NrTr)
        GroupBox6.Controls.Add(Label40)
        GroupBox6.Controls.Add(Command1IDP)
        GroupBox6.Controls.Add(GroupBox1)
        GroupBox6.Controls.Add(Frame4IDP)
        GroupBox6.Controls.Add(Label21IDP)
        GroupBox6.Location = New System.Drawing.Point(385, 138)
        GroupBox6.Name = "GroupBox6"
        GroupBox6.Size = New System.Drawing.Size(640, 365)
        GroupBox6.TabIndex = 77
        GroupBox6.TabStop = False
        CmdClean6.BackColor = System.Drawing.SystemColors.Control
        CmdClean6.Cursor = System.Windows.Forms.Cursors.Default
        CmdClean6.ForeColor = System.Drawing.SystemColors.ControlText
        CmdClean6.Image = CType(resources.GetObject("CmdClean6.Image"), System.Drawing.Image)
        CmdClean6.Location = New System.Drawing.Point(14, 306)
        CmdClean6.Name = "CmdClean6"
        CmdClean6.RightToLeft = System.Windows.Forms.RightToLeft.No
        CmdClean6.Size = New System.Drawing.Size(103, 46)
        CmdClean6.TabIndex = 108
        CmdClean6.TabStop = False
        CmdClean6.TextAlign = System.Drawing.ContentAlignment.BottomRight
        CmdClean6.UseVisualStyleBackColor = False
        IDP_NrTr.AcceptsReturn = True
        IDP_NrTr.BackColor = System.Drawing.SystemColors.Info
        IDP_NrTr.Cursor = System.Windows.Forms.Cursors.IBeam
        IDP_NrTr.ForeColor = System.Drawing.SystemColors.WindowText
        IDP_NrTr.Location = New System.Drawing.Point(382, 332)
        IDP_NrTr.MaxLength = 0
        IDP_NrTr.Name = "IDP_NrTr"
        IDP_NrTr.ReadOnly = True
        IDP_NrTr.RightToLeft = System.Windows.Forms.RightToLeft.No
        IDP_NrTr.Size = New System.Drawing.Size(123, 20)
        IDP_NrTr.TabIndex = 76
        IDP_NrTr.TabStop = False
        Label40.BackColor = System.Drawing.SystemColors.Control
        Label40.Cursor = System.Windows.Forms.Cursors.Default
        Label40.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Label40.Location = New System.Drawing.Point(236, 334)
        Label40.Name = "Label40"
        Label40.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label40.Size = New System.Drawing.Size(123, 15)
        Label40.TabIndex = 77
        Label40.Text = "N° TRPansazione"
        Label40.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Command1IDP.BackColor = System.Drawing.SystemColors.Control
        Command1IDP.Cursor = System.Windows.Forms.Cursors.Default
        Command1IDP.Enabled = False
        Command1IDP.ForeColor = System.Drawing.SystemColors.ControlText
        Command1IDP.Image = CType(resources.GetObject("Command1IDP.Image"), System.Drawing.Image)
        Command1IDP.Location = New System.Drawing.Point(510, 307)
        Command1IDP.Margin = New System.Windows.Forms.Padding(4)
        Command1IDP.Name = "Command1IDP"
        Command1IDP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Command1IDP.Size = New System.Drawing.Size(103, 46)
        Command1IDP.TabIndex = 0
        Command1IDP.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Command1IDP.UseVisualStyleBackColor = False
        GroupBox1.BackColor = System.Drawing.SystemColors.Control
        GroupBox1.Controls.Add(Label54)
        GroupBox1.Controls.Add(Label4IDP)
        GroupBox1.Controls.Add(Label12IDP)
        GroupBox1.Controls.Add(Label3IDP)
        GroupBox1.Controls.Add(Label13IDP)
        GroupBox1.Controls.Add(Label5IDP)
        GroupBox1.Controls.Add(Label24IDP)
        GroupBox1.Controls.Add(Label22IDP)
        GroupBox1.Controls.Add(Label2IDP)
        GroupBox1.Controls.Add(Label1IDP)
        GroupBox1.Controls.Add(DescriptionIDP)
        GroupBox1.Controls.Add(Ref_NrIDP)
        GroupBox1.Controls.Add(IddateIDP)
        GroupBox1.Controls.Add(IDPDcContatto)
        GroupBox1.Controls.Add(ComboSedeAmmIDP)
        GroupBox1.Controls.Add(ComboSedeIDP)
        GroupBox1.Controls.Add(DcProgettoIDP)
        GroupBox1.Controls.Add(DCBItem2IDP)
        GroupBox1.Controls.Add(DcBitem1IDP)
        GroupBox1.ForeColor = System.Drawing.SystemColors.ControlText
        GroupBox1.Location = New System.Drawing.Point(14, 43)
        GroupBox1.Margin = New System.Windows.Forms.Padding(4)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Padding = New System.Windows.Forms.Padding(0)
        GroupBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
        GroupBox1.Size = New System.Drawing.Size(613, 197)
        GroupBox1.TabIndex = 75
        GroupBox1.TabStop = False
        Label4IDP.BackColor = System.Drawing.SystemColors.Control
        Label4IDP.Cursor = System.Windows.Forms.Cursors.Default
        Label4IDP.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Label4IDP.Location = New System.Drawing.Point(12, 166)
        Label4IDP.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label4IDP.Name = "Label4IDP"
        Label4IDP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label4IDP.Size = New System.Drawing.Size(140, 15)
        Label4IDP.TabIndex = 38
        Label4IDP.Text = "Description"
        Label4IDP.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Label12IDP.BackColor = System.Drawing.SystemColors.Control
        Label12IDP.Cursor = System.Windows.Forms.Cursors.Default
        Label12IDP.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Label12IDP.Location = New System.Drawing.Point(263, 24)
        Label12IDP.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label12IDP.Name = "Label12IDP"
        Label12IDP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label12IDP.Size = New System.Drawing.Size(67, 15)
        Label12IDP.TabIndex = 37
        Label12IDP.Text = "Ref nr"
        Label12IDP.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Label3IDP.BackColor = System.Drawing.SystemColors.Control
        Label3IDP.Cursor = System.Windows.Forms.Cursors.Default
        Label3IDP.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Label3IDP.Location = New System.Drawing.Point(12, 118)
        Label3IDP.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label3IDP.Name = "Label3IDP"
        Label3IDP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label3IDP.Size = New System.Drawing.Size(140, 15)
        Label3IDP.TabIndex = 36
        Label3IDP.Text = "Revenue account"
        Label3IDP.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Label13IDP.BackColor = System.Drawing.SystemColors.Control
        Label13IDP.Cursor = System.Windows.Forms.Cursors.Default
        Label13IDP.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Label13IDP.Location = New System.Drawing.Point(12, 142)
        Label13IDP.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label13IDP.Name = "Label13IDP"
        Label13IDP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label13IDP.Size = New System.Drawing.Size(140, 15)
        Label13IDP.TabIndex = 35
        Label13IDP.Text = "Cash account"
        Label13IDP.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Label5IDP.BackColor = System.Drawing.SystemColors.Control
        Label5IDP.Cursor = System.Windows.Forms.Cursors.Default
        Label5IDP.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Label5IDP.Location = New System.Drawing.Point(12, 94)
        Label5IDP.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label5IDP.Name = "Label5IDP"
        Label5IDP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label5IDP.Size = New System.Drawing.Size(140, 15)
        Label5IDP.TabIndex = 34
        Label5IDP.Text = "Donor"
        Label5IDP.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Label24IDP.BackColor = System.Drawing.SystemColors.Control
        Label24IDP.Cursor = System.Windows.Forms.Cursors.Default
        Label24IDP.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Label24IDP.Location = New System.Drawing.Point(303, 70)
        Label24IDP.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label24IDP.Name = "Label24IDP"
        Label24IDP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label24IDP.Size = New System.Drawing.Size(161, 15)
        Label24IDP.TabIndex = 33
        Label24IDP.Text = "Field"
        Label24IDP.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Label22IDP.BackColor = System.Drawing.SystemColors.Control
        Label22IDP.Cursor = System.Windows.Forms.Cursors.Default
        Label22IDP.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Label22IDP.Location = New System.Drawing.Point(12, 70)
        Label22IDP.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label22IDP.Name = "Label22IDP"
        Label22IDP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label22IDP.Size = New System.Drawing.Size(140, 15)
        Label22IDP.TabIndex = 32
        Label22IDP.Text = "Branch"
        Label22IDP.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Label2IDP.BackColor = System.Drawing.SystemColors.Control
        Label2IDP.Cursor = System.Windows.Forms.Cursors.Default
        Label2IDP.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Label2IDP.Location = New System.Drawing.Point(12, 46)
        Label2IDP.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label2IDP.Name = "Label2IDP"
        Label2IDP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label2IDP.Size = New System.Drawing.Size(140, 15)
        Label2IDP.TabIndex = 31
        Label2IDP.Text = "Project"
        Label2IDP.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Label1IDP.BackColor = System.Drawing.SystemColors.Control
        Label1IDP.Cursor = System.Windows.Forms.Cursors.Default
        Label1IDP.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Label1IDP.Location = New System.Drawing.Point(12, 24)
        Label1IDP.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label1IDP.Name = "Label1IDP"
        Label1IDP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label1IDP.Size = New System.Drawing.Size(140, 15)
        Label1IDP.TabIndex = 30
        Label1IDP.Text = "Date"
        Label1IDP.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        DescriptionIDP.AcceptsReturn = True
        DescriptionIDP.BackColor = System.Drawing.SystemColors.Window
        DescriptionIDP.Cursor = System.Windows.Forms.Cursors.IBeam
        DescriptionIDP.ForeColor = System.Drawing.SystemColors.WindowText
        DescriptionIDP.Location = New System.Drawing.Point(165, 163)
        DescriptionIDP.Margin = New System.Windows.Forms.Padding(4)
        DescriptionIDP.MaxLength = 0
        DescriptionIDP.Name = "DescriptionIDP"
        DescriptionIDP.RightToLeft = System.Windows.Forms.RightToLeft.No
        DescriptionIDP.Size = New System.Drawing.Size(416, 20)
        DescriptionIDP.TabIndex = 8
        Ref_NrIDP.AcceptsReturn = True
        Ref_NrIDP.BackColor = System.Drawing.SystemColors.Window
        Ref_NrIDP.Cursor = System.Windows.Forms.Cursors.IBeam
        Ref_NrIDP.ForeColor = System.Drawing.SystemColors.WindowText
        Ref_NrIDP.Location = New System.Drawing.Point(356, 21)
        Ref_NrIDP.Margin = New System.Windows.Forms.Padding(4)
        Ref_NrIDP.MaxLength = 0
        Ref_NrIDP.Name = "Ref_NrIDP"
        Ref_NrIDP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Ref_NrIDP.Size = New System.Drawing.Size(245, 20)
        Ref_NrIDP.TabIndex = 1
        Ref_NrIDP.TabStop = False
        IddateIDP.AcceptsReturn = True
        IddateIDP.BackColor = System.Drawing.SystemColors.Window
        IddateIDP.Cursor = System.Windows.Forms.Cursors.IBeam
        IddateIDP.ForeColor = System.Drawing.SystemColors.WindowText
        IddateIDP.Location = New System.Drawing.Point(165, 21)
        IddateIDP.Margin = New System.Windows.Forms.Padding(4)
        IddateIDP.MaxLength = 0
        IddateIDP.Name = "IddateIDP"
        IddateIDP.RightToLeft = System.Windows.Forms.RightToLeft.No
        IddateIDP.Size = New System.Drawing.Size(72, 20)
        IddateIDP.TabIndex = 0
        IDPDcContatto.FormattingEnabled = True
        IDPDcContatto.Location = New System.Drawing.Point(165, 91)
        IDPDcContatto.Margin = New System.Windows.Forms.Padding(4)
        IDPDcContatto.Name = "IDPDcContatto"
        IDPDcContatto.Size = New System.Drawing.Size(416, 21)
        IDPDcContatto.TabIndex = 5
        ComboSedeAmmIDP.FormattingEnabled = True
        ComboSedeAmmIDP.Location = New System.Drawing.Point(473, 67)
        ComboSedeAmmIDP.Margin = New System.Windows.Forms.Padding(4)
        ComboSedeAmmIDP.Name = "ComboSedeAmmIDP"
        ComboSedeAmmIDP.Size = New System.Drawing.Size(129, 21)
        ComboSedeAmmIDP.TabIndex = 4
        ComboSedeIDP.FormattingEnabled = True
        ComboSedeIDP.Location = New System.Drawing.Point(165, 67)
        ComboSedeIDP.Margin = New System.Windows.Forms.Padding(4)
        ComboSedeIDP.Name = "ComboSedeIDP"
        ComboSedeIDP.Size = New System.Drawing.Size(129, 21)
        ComboSedeIDP.TabIndex = 3
        DcProgettoIDP.FormattingEnabled = True
        DcProgettoIDP.Location = New System.Drawing.Point(165, 43)
        DcProgettoIDP.Margin = New System.Windows.Forms.Padding(4)
        DcProgettoIDP.Name = "DcProgettoIDP"
        DcProgettoIDP.Size = New System.Drawing.Size(437, 21)
        DcProgettoIDP.TabIndex = 2
        DCBItem2IDP.FormattingEnabled = True
        DCBItem2IDP.Location = New System.Drawing.Point(165, 139)
        DCBItem2IDP.Margin = New System.Windows.Forms.Padding(4)
        DCBItem2IDP.Name = "DCBItem2IDP"
        DCBItem2IDP.Size = New System.Drawing.Size(416, 21)
        DCBItem2IDP.TabIndex = 7
        DcBitem1IDP.FormattingEnabled = True
        DcBitem1IDP.Location = New System.Drawing.Point(165, 115)
        DcBitem1IDP.Margin = New System.Windows.Forms.Padding(4)
        DcBitem1IDP.Name = "DcBitem1IDP"
        DcBitem1IDP.Size = New System.Drawing.Size(416, 21)
        DcBitem1IDP.TabIndex = 6
        Frame4IDP.BackColor = System.Drawing.SystemColors.Control
        Frame4IDP.Controls.Add(Label19IDP)
        Frame4IDP.Controls.Add(Label7IDP)
        Frame4IDP.Controls.Add(Label8IDP)
        Frame4IDP.Controls.Add(Label18IDP)
        Frame4IDP.Controls.Add(ExchangeRateIDP)
        Frame4IDP.Controls.Add(NetTransferredIDP)
        Frame4IDP.Controls.Add(GrossBirrIDP)
        Frame4IDP.Controls.Add(IDPDcValute)
        Frame4IDP.ForeColor = System.Drawing.SystemColors.ControlText
        Frame4IDP.Location = New System.Drawing.Point(14, 240)
        Frame4IDP.Margin = New System.Windows.Forms.Padding(4)
        Frame4IDP.Name = "Frame4IDP"
        Frame4IDP.Padding = New System.Windows.Forms.Padding(0)
        Frame4IDP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Frame4IDP.Size = New System.Drawing.Size(613, 59)
        Frame4IDP.TabIndex = 74
        Frame4IDP.TabStop = False
        Label19IDP.BackColor = System.Drawing.SystemColors.Control
        Label19IDP.Cursor = System.Windows.Forms.Cursors.Default
        Label19IDP.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Label19IDP.Location = New System.Drawing.Point(477, 11)
        Label19IDP.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label19IDP.Name = "Label19IDP"
        Label19IDP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label19IDP.Size = New System.Drawing.Size(118, 15)
        Label19IDP.TabIndex = 37
        Label19IDP.Text = "Rate computed"
        Label19IDP.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Label7IDP.BackColor = System.Drawing.SystemColors.Control
        Label7IDP.Cursor = System.Windows.Forms.Cursors.Default
        Label7IDP.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Label7IDP.Location = New System.Drawing.Point(359, 11)
        Label7IDP.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label7IDP.Name = "Label7IDP"
        Label7IDP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label7IDP.Size = New System.Drawing.Size(118, 15)
        Label7IDP.TabIndex = 36
        Label7IDP.Text = "Euro Received"
        Label7IDP.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Label8IDP.BackColor = System.Drawing.SystemColors.Control
        Label8IDP.Cursor = System.Windows.Forms.Cursors.Default
        Label8IDP.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Label8IDP.Location = New System.Drawing.Point(241, 11)
        Label8IDP.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label8IDP.Name = "Label8IDP"
        Label8IDP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label8IDP.Size = New System.Drawing.Size(118, 15)
        Label8IDP.TabIndex = 35
        Label8IDP.Text = "Net received"
        Label8IDP.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Label18IDP.BackColor = System.Drawing.SystemColors.Control
        Label18IDP.Cursor = System.Windows.Forms.Cursors.Default
        Label18IDP.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Label18IDP.Location = New System.Drawing.Point(160, 11)
        Label18IDP.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label18IDP.Name = "Label18IDP"
        Label18IDP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label18IDP.Size = New System.Drawing.Size(81, 15)
        Label18IDP.TabIndex = 34
        Label18IDP.Text = "Currency"
        Label18IDP.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        ExchangeRateIDP.AcceptsReturn = True
        ExchangeRateIDP.BackColor = System.Drawing.SystemColors.Info
        ExchangeRateIDP.Cursor = System.Windows.Forms.Cursors.IBeam
        ExchangeRateIDP.ForeColor = System.Drawing.SystemColors.WindowText
        ExchangeRateIDP.Location = New System.Drawing.Point(477, 26)
        ExchangeRateIDP.Margin = New System.Windows.Forms.Padding(4)
        ExchangeRateIDP.MaxLength = 0
        ExchangeRateIDP.Name = "ExchangeRateIDP"
        ExchangeRateIDP.ReadOnly = True
        ExchangeRateIDP.RightToLeft = System.Windows.Forms.RightToLeft.No
        ExchangeRateIDP.Size = New System.Drawing.Size(118, 20)
        ExchangeRateIDP.TabIndex = 32
        ExchangeRateIDP.TabStop = False
        ExchangeRateIDP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        NetTransferredIDP.AcceptsReturn = True
        NetTransferredIDP.BackColor = System.Drawing.SystemColors.Window
        NetTransferredIDP.Cursor = System.Windows.Forms.Cursors.IBeam
        NetTransferredIDP.ForeColor = System.Drawing.SystemColors.WindowText
        NetTransferredIDP.Location = New System.Drawing.Point(359, 26)
        NetTransferredIDP.Margin = New System.Windows.Forms.Padding(4)
        NetTransferredIDP.MaxLength = 0
        NetTransferredIDP.Name = "NetTransferredIDP"
        NetTransferredIDP.RightToLeft = System.Windows.Forms.RightToLeft.No
        NetTransferredIDP.Size = New System.Drawing.Size(118, 20)
        NetTransferredIDP.TabIndex = 2
        NetTransferredIDP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        GrossBirrIDP.AcceptsReturn = True
        GrossBirrIDP.BackColor = System.Drawing.SystemColors.Window
        GrossBirrIDP.Cursor = System.Windows.Forms.Cursors.IBeam
        GrossBirrIDP.ForeColor = System.Drawing.SystemColors.WindowText
        GrossBirrIDP.Location = New System.Drawing.Point(241, 26)
        GrossBirrIDP.Margin = New System.Windows.Forms.Padding(4)
        GrossBirrIDP.MaxLength = 0
        GrossBirrIDP.Name = "GrossBirrIDP"
        GrossBirrIDP.RightToLeft = System.Windows.Forms.RightToLeft.No
        GrossBirrIDP.Size = New System.Drawing.Size(118, 20)
        GrossBirrIDP.TabIndex = 1
        GrossBirrIDP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        IDPDcValute.FormattingEnabled = True
        IDPDcValute.Location = New System.Drawing.Point(160, 26)
        IDPDcValute.Margin = New System.Windows.Forms.Padding(4)
        IDPDcValute.Name = "IDPDcValute"
        IDPDcValute.Size = New System.Drawing.Size(81, 21)
        IDPDcValute.TabIndex = 0
        Label21IDP.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Label21IDP.Cursor = System.Windows.Forms.Cursors.Default
        Label21IDP.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label21IDP.ForeColor = System.Drawing.Color.White
        Label21IDP.Location = New System.Drawing.Point(-131, 0)
        Label21IDP.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label21IDP.Name = "Label21IDP"
        Label21IDP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label21IDP.Size = New System.Drawing.Size(902, 28)
        Label21IDP.TabIndex = 71
        Label21IDP.Text = "Cashed Private Donor"
        Label21IDP.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        TabPage5.BackColor = System.Drawing.SystemColors.Control
        TabPage5.Controls.Add(GroupBox12)
        TabPage5.Location = New System.Drawing.Point(4, 49)
        TabPage5.Name = "TabPage5"
        TabPage5.Padding = New System.Windows.Forms.Padding(3)
        TabPage5.Size = New System.Drawing.Size(1410, 641)
        TabPage5.TabIndex = 0
        TabPage5.Text = "Bookkeeping - Double Entry"
        GroupBox12.Controls.Add(Panel1)
        GroupBox12.Controls.Add(Label21)
        GroupBox12.Controls.Add(GroupBox9)
        GroupBox12.Controls.Add(DataGrid2)
        GroupBox12.Controls.Add(Frame2)
        GroupBox12.Location = New System.Drawing.Point(38, 6)
        GroupBox12.Name = "GroupBox12"
        GroupBox12.Size = New System.Drawing.Size(1335, 628)
        GroupBox12.TabIndex = 102
        GroupBox12.TabStop = False
        Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Panel1.Controls.Add(Nrmov)
        Panel1.Controls.Add(Label9)
        Panel1.Controls.Add(Button4)
        Panel1.Controls.Add(Eurodare)
        Panel1.Controls.Add(avere)
        Panel1.Controls.Add(Euroavere)
        Panel1.Controls.Add(Label26)
        Panel1.Controls.Add(saldoeuro)
        Panel1.Controls.Add(Command1)
        Panel1.Controls.Add(CmdClean5)
        Panel1.Controls.Add(Label8)
        Panel1.Controls.Add(Label27)
        Panel1.Controls.Add(saldo)
        Panel1.Controls.Add(Label6)
        Panel1.Controls.Add(Label28)
        Panel1.Controls.Add(Label4)
        Panel1.Controls.Add(Dare)
        Panel1.Controls.Add(Label20)
        Panel1.Controls.Add(Check1)
        Panel1.Location = New System.Drawing.Point(23, 559)
        Panel1.Name = "Panel1"
        Panel1.Size = New System.Drawing.Size(1289, 51)
        Panel1.TabIndex = 100
        Nrmov.AcceptsReturn = True
        Nrmov.BackColor = System.Drawing.SystemColors.Info
        Nrmov.Cursor = System.Windows.Forms.Cursors.IBeam
        Nrmov.ForeColor = System.Drawing.SystemColors.WindowText
        Nrmov.Location = New System.Drawing.Point(572, 25)
        Nrmov.Margin = New System.Windows.Forms.Padding(4)
        Nrmov.MaxLength = 0
        Nrmov.Name = "Nrmov"
        Nrmov.ReadOnly = True
        Nrmov.RightToLeft = System.Windows.Forms.RightToLeft.No
        Nrmov.Size = New System.Drawing.Size(110, 20)
        Nrmov.TabIndex = 88
        Nrmov.TabStop = False
        Label9.BackColor = System.Drawing.SystemColors.Control
        Label9.Cursor = System.Windows.Forms.Cursors.Default
        Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Label9.Location = New System.Drawing.Point(572, 10)
        Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label9.Name = "Label9"
        Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label9.Size = New System.Drawing.Size(110, 15)
        Label9.TabIndex = 89
        Label9.Text = "Record Nr"
        Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Button4.BackColor = System.Drawing.SystemColors.Control
        Button4.Cursor = System.Windows.Forms.Cursors.Default
        Button4.ForeColor = System.Drawing.SystemColors.ControlText
        Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Button4.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Button4.Location = New System.Drawing.Point(1196, 2)
        Button4.Name = "Button4"
        Button4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Button4.Size = New System.Drawing.Size(87, 46)
        Button4.TabIndex = 87
        Button4.Text = "Distribute"
        Button4.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Button4.UseVisualStyleBackColor = False
        Eurodare.AcceptsReturn = True
        Eurodare.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Eurodare.Cursor = System.Windows.Forms.Cursors.IBeam
        Eurodare.ForeColor = System.Drawing.SystemColors.WindowText
        Eurodare.Location = New System.Drawing.Point(75, 25)
        Eurodare.Margin = New System.Windows.Forms.Padding(4)
        Eurodare.MaxLength = 0
        Eurodare.Name = "Eurodare"
        Eurodare.ReadOnly = True
        Eurodare.RightToLeft = System.Windows.Forms.RightToLeft.No
        Eurodare.Size = New System.Drawing.Size(96, 20)
        Eurodare.TabIndex = 46
        Eurodare.TabStop = False
        Eurodare.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        avere.AcceptsReturn = True
        avere.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        avere.Cursor = System.Windows.Forms.Cursors.IBeam
        avere.ForeColor = System.Drawing.SystemColors.WindowText
        avere.Location = New System.Drawing.Point(246, 5)
        avere.Margin = New System.Windows.Forms.Padding(4)
        avere.MaxLength = 0
        avere.Name = "avere"
        avere.ReadOnly = True
        avere.RightToLeft = System.Windows.Forms.RightToLeft.No
        avere.Size = New System.Drawing.Size(107, 20)
        avere.TabIndex = 42
        avere.TabStop = False
        avere.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Euroavere.AcceptsReturn = True
        Euroavere.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Euroavere.Cursor = System.Windows.Forms.Cursors.IBeam
        Euroavere.ForeColor = System.Drawing.SystemColors.WindowText
        Euroavere.Location = New System.Drawing.Point(246, 25)
        Euroavere.Margin = New System.Windows.Forms.Padding(4)
        Euroavere.MaxLength = 0
        Euroavere.Name = "Euroavere"
        Euroavere.ReadOnly = True
        Euroavere.RightToLeft = System.Windows.Forms.RightToLeft.No
        Euroavere.Size = New System.Drawing.Size(107, 20)
        Euroavere.TabIndex = 45
        Euroavere.TabStop = False
        Euroavere.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Label26.BackColor = System.Drawing.SystemColors.Control
        Label26.Cursor = System.Windows.Forms.Cursors.Default
        Label26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Label26.Location = New System.Drawing.Point(355, 28)
        Label26.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label26.Name = "Label26"
        Label26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label26.Size = New System.Drawing.Size(75, 15)
        Label26.TabIndex = 50
        Label26.Text = "Euro Balance"
        Label26.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        saldoeuro.AcceptsReturn = True
        saldoeuro.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        saldoeuro.Cursor = System.Windows.Forms.Cursors.IBeam
        saldoeuro.ForeColor = System.Drawing.SystemColors.WindowText
        saldoeuro.Location = New System.Drawing.Point(438, 25)
        saldoeuro.Margin = New System.Windows.Forms.Padding(4)
        saldoeuro.MaxLength = 0
        saldoeuro.Name = "saldoeuro"
        saldoeuro.ReadOnly = True
        saldoeuro.RightToLeft = System.Windows.Forms.RightToLeft.No
        saldoeuro.Size = New System.Drawing.Size(107, 20)
        saldoeuro.TabIndex = 44
        saldoeuro.TabStop = False
        saldoeuro.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Command1.BackColor = System.Drawing.SystemColors.Control
        Command1.Cursor = System.Windows.Forms.Cursors.Default
        Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
        Command1.Location = New System.Drawing.Point(1086, 2)
        Command1.Margin = New System.Windows.Forms.Padding(4)
        Command1.Name = "Command1"
        Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Command1.Size = New System.Drawing.Size(103, 46)
        Command1.TabIndex = 29
        Command1.TabStop = False
        Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Command1.UseVisualStyleBackColor = False
        CmdClean5.BackColor = System.Drawing.SystemColors.Control
        CmdClean5.Cursor = System.Windows.Forms.Cursors.Default
        CmdClean5.ForeColor = System.Drawing.SystemColors.ControlText
        CmdClean5.Image = CType(resources.GetObject("CmdClean5.Image"), System.Drawing.Image)
        CmdClean5.Location = New System.Drawing.Point(975, 2)
        CmdClean5.Margin = New System.Windows.Forms.Padding(4)
        CmdClean5.Name = "CmdClean5"
        CmdClean5.RightToLeft = System.Windows.Forms.RightToLeft.No
        CmdClean5.Size = New System.Drawing.Size(103, 46)
        CmdClean5.TabIndex = 28
        CmdClean5.TabStop = False
        CmdClean5.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        CmdClean5.UseVisualStyleBackColor = False
        Label8.BackColor = System.Drawing.SystemColors.Control
        Label8.Cursor = System.Windows.Forms.Cursors.Default
        Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Label8.Location = New System.Drawing.Point(355, 8)
        Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label8.Name = "Label8"
        Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label8.Size = New System.Drawing.Size(75, 15)
        Label8.TabIndex = 49
        Label8.Text = "Balance"
        Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Label27.BackColor = System.Drawing.SystemColors.Control
        Label27.Cursor = System.Windows.Forms.Cursors.Default
        Label27.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Label27.Location = New System.Drawing.Point(182, 28)
        Label27.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label27.Name = "Label27"
        Label27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label27.Size = New System.Drawing.Size(65, 15)
        Label27.TabIndex = 51
        Label27.Text = "Euro Credit"
        Label27.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        saldo.AcceptsReturn = True
        saldo.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        saldo.Cursor = System.Windows.Forms.Cursors.IBeam
        saldo.ForeColor = System.Drawing.SystemColors.WindowText
        saldo.Location = New System.Drawing.Point(438, 5)
        saldo.Margin = New System.Windows.Forms.Padding(4)
        saldo.MaxLength = 0
        saldo.Name = "saldo"
        saldo.ReadOnly = True
        saldo.RightToLeft = System.Windows.Forms.RightToLeft.No
        saldo.Size = New System.Drawing.Size(107, 20)
        saldo.TabIndex = 43
        saldo.TabStop = False
        saldo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Label6.BackColor = System.Drawing.SystemColors.Control
        Label6.Cursor = System.Windows.Forms.Cursors.Default
        Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Label6.Location = New System.Drawing.Point(182, 8)
        Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label6.Name = "Label6"
        Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label6.Size = New System.Drawing.Size(65, 15)
        Label6.TabIndex = 48
        Label6.Text = "Credit"
        Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Label28.BackColor = System.Drawing.SystemColors.Control
        Label28.Cursor = System.Windows.Forms.Cursors.Default
        Label28.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Label28.Location = New System.Drawing.Point(10, 28)
        Label28.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label28.Name = "Label28"
        Label28.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label28.Size = New System.Drawing.Size(57, 15)
        Label28.TabIndex = 52
        Label28.Text = "Euro Debit"
        Label28.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Label4.BackColor = System.Drawing.SystemColors.Control
        Label4.Cursor = System.Windows.Forms.Cursors.Default
        Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Label4.Location = New System.Drawing.Point(10, 8)
        Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label4.Name = "Label4"
        Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label4.Size = New System.Drawing.Size(57, 15)
        Label4.TabIndex = 47
        Label4.Text = "Debit"
        Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Dare.AcceptsReturn = True
        Dare.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Dare.Cursor = System.Windows.Forms.Cursors.IBeam
        Dare.ForeColor = System.Drawing.SystemColors.WindowText
        Dare.Location = New System.Drawing.Point(75, 5)
        Dare.Margin = New System.Windows.Forms.Padding(4)
        Dare.MaxLength = 0
        Dare.Name = "Dare"
        Dare.ReadOnly = True
        Dare.RightToLeft = System.Windows.Forms.RightToLeft.No
        Dare.Size = New System.Drawing.Size(96, 20)
        Dare.TabIndex = 41
        Dare.TabStop = False
        Dare.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Label20.BackColor = System.Drawing.SystemColors.Control
        Label20.Cursor = System.Windows.Forms.Cursors.Default
        Label20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Label20.Location = New System.Drawing.Point(699, 9)
        Label20.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label20.Name = "Label20"
        Label20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label20.Size = New System.Drawing.Size(119, 33)
        Label20.TabIndex = 35
        Label20.Text = "Enter timetable automatically"
        Label20.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Label20.Visible = False
        Check1.BackColor = System.Drawing.SystemColors.Control
        Check1.Checked = True
        Check1.CheckState = System.Windows.Forms.CheckState.Checked
        Check1.Cursor = System.Windows.Forms.Cursors.Default
        Check1.ForeColor = System.Drawing.SystemColors.ControlText
        Check1.Location = New System.Drawing.Point(830, 15)
        Check1.Margin = New System.Windows.Forms.Padding(4)
        Check1.Name = "Check1"
        Check1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Check1.Size = New System.Drawing.Size(23, 21)
        Check1.TabIndex = 34
        Check1.UseVisualStyleBackColor = False
        Check1.Visible = False
        GroupBox9.Controls.Add(DcProgetto)
        GroupBox9.Controls.Add(Label3)
        GroupBox9.Controls.Add(Label29)
        GroupBox9.Controls.Add(Label2)
        GroupBox9.Controls.Add(Data_report)
        GroupBox9.Controls.Add(ComboSedeAmm)
        GroupBox9.Controls.Add(Label22)
        GroupBox9.Controls.Add(Data)
        GroupBox9.Controls.Add(ComboSede)
        GroupBox9.Controls.Add(Label1)
        GroupBox9.Location = New System.Drawing.Point(23, 35)
        GroupBox9.Name = "GroupBox9"
        GroupBox9.Size = New System.Drawing.Size(1289, 63)
        GroupBox9.TabIndex = 101
        GroupBox9.TabStop = False
        DcProgetto.FormattingEnabled = True
        DcProgetto.Location = New System.Drawing.Point(87, 10)
        DcProgetto.Margin = New System.Windows.Forms.Padding(4)
        DcProgetto.Name = "DcProgetto"
        DcProgetto.Size = New System.Drawing.Size(398, 21)
        DcProgetto.TabIndex = 0
        Label3.BackColor = System.Drawing.SystemColors.Control
        Label3.Cursor = System.Windows.Forms.Cursors.Default
        Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Label3.Location = New System.Drawing.Point(164, 35)
        Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label3.Name = "Label3"
        Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label3.Size = New System.Drawing.Size(87, 15)
        Label3.TabIndex = 59
        Label3.Text = "Report Date"
        Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Label29.BackColor = System.Drawing.SystemColors.Control
        Label29.Cursor = System.Windows.Forms.Cursors.Default
        Label29.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Label29.Location = New System.Drawing.Point(7, 13)
        Label29.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label29.Name = "Label29"
        Label29.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label29.Size = New System.Drawing.Size(80, 15)
        Label29.TabIndex = 61
        Label29.Text = "Project"
        Label29.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Label2.BackColor = System.Drawing.SystemColors.Control
        Label2.Cursor = System.Windows.Forms.Cursors.Default
        Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Label2.Location = New System.Drawing.Point(7, 35)
        Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label2.Name = "Label2"
        Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label2.Size = New System.Drawing.Size(44, 15)
        Label2.TabIndex = 58
        Label2.Text = "Date"
        Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Data_report.AcceptsReturn = True
        Data_report.BackColor = System.Drawing.SystemColors.Window
        Data_report.Cursor = System.Windows.Forms.Cursors.IBeam
        Data_report.ForeColor = System.Drawing.SystemColors.WindowText
        Data_report.Location = New System.Drawing.Point(256, 32)
        Data_report.Margin = New System.Windows.Forms.Padding(4)
        Data_report.MaxLength = 0
        Data_report.Name = "Data_report"
        Data_report.RightToLeft = System.Windows.Forms.RightToLeft.No
        Data_report.Size = New System.Drawing.Size(72, 20)
        Data_report.TabIndex = 4
        Data_report.TabStop = False
        ComboSedeAmm.FormattingEnabled = True
        ComboSedeAmm.Location = New System.Drawing.Point(938, 10)
        ComboSedeAmm.Margin = New System.Windows.Forms.Padding(4)
        ComboSedeAmm.Name = "ComboSedeAmm"
        ComboSedeAmm.Size = New System.Drawing.Size(153, 21)
        ComboSedeAmm.TabIndex = 2
        Label22.BackColor = System.Drawing.SystemColors.Control
        Label22.Cursor = System.Windows.Forms.Cursors.Default
        Label22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Label22.Location = New System.Drawing.Point(493, 13)
        Label22.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label22.Name = "Label22"
        Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label22.Size = New System.Drawing.Size(116, 15)
        Label22.TabIndex = 57
        Label22.Text = "Branch"
        Label22.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Data.AcceptsReturn = True
        Data.BackColor = System.Drawing.SystemColors.Window
        Data.Cursor = System.Windows.Forms.Cursors.IBeam
        Data.ForeColor = System.Drawing.SystemColors.WindowText
        Data.Location = New System.Drawing.Point(87, 32)
        Data.Margin = New System.Windows.Forms.Padding(4)
        Data.MaxLength = 0
        Data.Name = "Data"
        Data.RightToLeft = System.Windows.Forms.RightToLeft.No
        Data.Size = New System.Drawing.Size(72, 20)
        Data.TabIndex = 3
        Data.TabStop = False
        ComboSede.FormattingEnabled = True
        ComboSede.Location = New System.Drawing.Point(614, 10)
        ComboSede.Margin = New System.Windows.Forms.Padding(4)
        ComboSede.Name = "ComboSede"
        ComboSede.Size = New System.Drawing.Size(153, 21)
        ComboSede.TabIndex = 1
        Label1.BackColor = System.Drawing.SystemColors.Control
        Label1.Cursor = System.Windows.Forms.Cursors.Default
        Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Label1.Location = New System.Drawing.Point(772, 13)
        Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Label1.Name = "Label1"
        Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label1.Size = New System.Drawing.Size(161, 15)
        Label1.TabIndex = 56
        Label1.Text = "Field"
        Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        DataGrid2.AllowUserToAddRows = False
        DataGrid2.AllowUserToDeleteRows = False
        DataGrid2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGrid2.Location = New System.Drawing.Point(3, 285)
        DataGrid2.Name = "DataGrid2"
        DataGrid2.RowTemplate.Height = 18
        DataGrid2.Size = New System.Drawing.Size(1328, 251)
        DataGrid2.TabIndex = 99
        Frame2.BackColor = System.Drawing.SystemColors.Control
        Frame2.Controls.Add(Label56)
        Frame2.Controls.Add(Quantita)
        Frame2.Controls.Add(Label33)
        Frame2.Controls.Add(NrPr)
        Frame2.Controls.Add(Label32)
        Frame2.Controls.Add(NrRes)
        Frame2.Controls.Add(Label17)
        Frame2.Controls.Add(ComBudget14)
        Frame2.Controls.Add(Button8)
        Frame2.Controls.Add(Description)
        Frame2.Controls.Add(Option10)
        Frame2.Controls.Add(Option11)
        Frame2.Controls.Add(Option12)
        Frame2.Controls.Add(Check3)
        Frame2.Controls.Add(ImportoPrelievi)
        Frame2.Controls.Add(ImportoDepositi)
        Frame2.Controls.Add(DataFattura)
        Frame2.Controls.Add(NumeroFattura)
        Frame2.Controls.Add(Command3)
        Frame2.Controls.Add(Ref_Nr)
        Frame2.Controls.Add(S_budget)
        Frame2.Controls.Add(Eurodepositi)
        Frame2.Controls.Add(Label16)
        Frame2.Controls.Add(Europrelievi)
        Frame2.Controls.Add(DcValute)
        Frame2.Controls.Add(DcContatti)
        Frame2.Controls.Add(Saldo1)
        Frame2.Controls.Add(Label15)
        Frame2.Controls.Add(DCBItem)
        Frame2.Controls.Add(Label31)
        Frame2.Controls.Add(Label30)
        Frame2.Controls.Add(Label10)
        Frame2.Controls.Add(Label25)
        Frame2.Controls.Add(Label24)
        Frame2.Controls.Add(Label23)
        Frame2.Controls.Add(Label5)
        Frame2.Controls.Add(Label19)
        Frame2.Controls.Add(Label18)
        Frame2.Controls.Add(Label11)
        Frame2.Controls.Add(Label12)
        Frame2.Controls.Add(Label13)
        Frame2.Controls.Add(Label14)
        Frame2.Controls.Add(Label7)
        Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Frame2.Location = New System.Drawing.Point(23, 102)
        Frame2.Margin = New System.Windows.Forms.Padding(4)
        Frame2.Name = "Frame2"
        Frame2.Padding = New System.Windows.Forms.Padding(0)
        Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Frame2.Size = New System.Drawing.Size(1289, 176)
        Frame2.TabIndex = 98
        Frame2.TabStop = False
    End Sub
#End Region
End Class
