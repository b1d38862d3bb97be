Partial Class I_PD
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponentPart7()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(I_PD))
        Me.ScdLabel26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ScdLabel26.Location = New System.Drawing.Point(420, 18)
        Me.ScdLabel26.Name = "ScdLabel26"
        Me.ScdLabel26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ScdLabel26.Size = New System.Drawing.Size(85, 15)
        Me.ScdLabel26.TabIndex = 48
        Me.ScdLabel26.Text = "Clear filters"
        Me.ScdLabel26.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ScdLabel34.BackColor = System.Drawing.SystemColors.Control
        Me.ScdLabel34.Cursor = System.Windows.Forms.Cursors.Default
        Me.ScdLabel34.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ScdLabel34.Location = New System.Drawing.Point(553, 18)
        Me.ScdLabel34.Name = "ScdLabel34"
        Me.ScdLabel34.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ScdLabel34.Size = New System.Drawing.Size(154, 15)
        Me.ScdLabel34.TabIndex = 41
        Me.ScdLabel34.Text = "Creditor/Debitor"
        Me.ScdLabel34.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ScdLabel20.BackColor = System.Drawing.SystemColors.Control
        Me.ScdLabel20.Cursor = System.Windows.Forms.Cursors.Default
        Me.ScdLabel20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ScdLabel20.Location = New System.Drawing.Point(38, 62)
        Me.ScdLabel20.Name = "ScdLabel20"
        Me.ScdLabel20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ScdLabel20.Size = New System.Drawing.Size(169, 17)
        Me.ScdLabel20.TabIndex = 39
        Me.ScdLabel20.Text = "Enter timetable automatically"
        Me.ScdLabel20.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ScdLabel20.Visible = False
        Me.ScdLabel16.BackColor = System.Drawing.SystemColors.Control
        Me.ScdLabel16.Cursor = System.Windows.Forms.Cursors.Default
        Me.ScdLabel16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ScdLabel16.Location = New System.Drawing.Point(509, 62)
        Me.ScdLabel16.Name = "ScdLabel16"
        Me.ScdLabel16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ScdLabel16.Size = New System.Drawing.Size(89, 17)
        Me.ScdLabel16.TabIndex = 33
        Me.ScdLabel16.Text = "Balance"
        Me.ScdLabel16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ScdLabel6.BackColor = System.Drawing.SystemColors.Control
        Me.ScdLabel6.Cursor = System.Windows.Forms.Cursors.Default
        Me.ScdLabel6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ScdLabel6.Location = New System.Drawing.Point(695, 62)
        Me.ScdLabel6.Name = "ScdLabel6"
        Me.ScdLabel6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ScdLabel6.Size = New System.Drawing.Size(65, 17)
        Me.ScdLabel6.TabIndex = 32
        Me.ScdLabel6.Text = "Budget"
        Me.ScdLabel6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ScdCommand1.BackColor = System.Drawing.SystemColors.Control
        Me.ScdCommand1.Cursor = System.Windows.Forms.Cursors.Default
        Me.ScdCommand1.Enabled = False
        Me.ScdCommand1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ScdCommand1.Image = CType(resources.GetObject("ScdCommand1.Image"), System.Drawing.Image)
        Me.ScdCommand1.Location = New System.Drawing.Point(677, 375)
        Me.ScdCommand1.Name = "ScdCommand1"
        Me.ScdCommand1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ScdCommand1.Size = New System.Drawing.Size(103, 46)
        Me.ScdCommand1.TabIndex = 2
        Me.ScdCommand1.TabStop = False
        Me.ScdCommand1.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.ScdCommand1.UseVisualStyleBackColor = False
        Me.ScdFrame4.BackColor = System.Drawing.SystemColors.Control
        Me.ScdFrame4.Controls.Add(Me.ScdNrPr)
        Me.ScdFrame4.Controls.Add(Me.ScdLabel13)
        Me.ScdFrame4.Controls.Add(Me.ScdDescription)
        Me.ScdFrame4.Controls.Add(Me.ScdCheck3)
        Me.ScdFrame4.Controls.Add(Me.ScdAccountE)
        Me.ScdFrame4.Controls.Add(Me.ScdNumeroFattura)
        Me.ScdFrame4.Controls.Add(Me.ScdNr_record)
        Me.ScdFrame4.Controls.Add(Me.ScdDataFattura)
        Me.ScdFrame4.Controls.Add(Me.ScdRef_Nr)
        Me.ScdFrame4.Controls.Add(Me.ScdAccount)
        Me.ScdFrame4.Controls.Add(Me.SALabel9)
        Me.ScdFrame4.Controls.Add(Me.ScdDcValute)
        Me.ScdFrame4.Controls.Add(Me.ScdLabel14)
        Me.ScdFrame4.Controls.Add(Me.ScdLabel15)
        Me.ScdFrame4.Controls.Add(Me.ScdLabel18)
        Me.ScdFrame4.Controls.Add(Me.ScdLabel19)
        Me.ScdFrame4.Controls.Add(Me.ScdLabel5)
        Me.ScdFrame4.Controls.Add(Me.ScdLabel12)
        Me.ScdFrame4.Controls.Add(Me.ScdLabel3)
        Me.ScdFrame4.Controls.Add(Me.ScdLabel4)
        Me.ScdFrame4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ScdFrame4.Location = New System.Drawing.Point(15, 259)
        Me.ScdFrame4.Name = "ScdFrame4"
        Me.ScdFrame4.Padding = New System.Windows.Forms.Padding(0)
        Me.ScdFrame4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ScdFrame4.Size = New System.Drawing.Size(878, 110)
        Me.ScdFrame4.TabIndex = 102
        Me.ScdFrame4.TabStop = False
        Me.ScdFrame4.Text = "Detailles"
        Me.ScdNrPr.AcceptsReturn = True
        Me.ScdNrPr.BackColor = System.Drawing.SystemColors.Window
        Me.ScdNrPr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ScdNrPr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ScdNrPr.Location = New System.Drawing.Point(434, 58)
        Me.ScdNrPr.Margin = New System.Windows.Forms.Padding(4)
        Me.ScdNrPr.MaxLength = 50
        Me.ScdNrPr.Name = "ScdNrPr"
        Me.ScdNrPr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ScdNrPr.Size = New System.Drawing.Size(128, 20)
        Me.ScdNrPr.TabIndex = 5
        Me.ScdLabel13.BackColor = System.Drawing.SystemColors.Control
        Me.ScdLabel13.Cursor = System.Windows.Forms.Cursors.Default
        Me.ScdLabel13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ScdLabel13.Location = New System.Drawing.Point(386, 61)
        Me.ScdLabel13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ScdLabel13.Name = "ScdLabel13"
        Me.ScdLabel13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ScdLabel13.Size = New System.Drawing.Size(48, 15)
        Me.ScdLabel13.TabIndex = 108
        Me.ScdLabel13.Text = "Pr.Nt."
        Me.ScdLabel13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ScdDescription.AcceptsReturn = True
        Me.ScdDescription.BackColor = System.Drawing.SystemColors.Window
        Me.ScdDescription.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ScdDescription.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ScdDescription.Location = New System.Drawing.Point(102, 18)
        Me.ScdDescription.Margin = New System.Windows.Forms.Padding(4)
        Me.ScdDescription.MaxLength = 60
        Me.ScdDescription.Name = "ScdDescription"
        Me.ScdDescription.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ScdDescription.Size = New System.Drawing.Size(464, 20)
        Me.ScdDescription.TabIndex = 0
        Me.ScdCheck3.BackColor = System.Drawing.SystemColors.Control
        Me.ScdCheck3.Cursor = System.Windows.Forms.Cursors.Default
        Me.ScdCheck3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ScdCheck3.Location = New System.Drawing.Point(505, 40)
        Me.ScdCheck3.Name = "ScdCheck3"
        Me.ScdCheck3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ScdCheck3.Size = New System.Drawing.Size(17, 17)
        Me.ScdCheck3.TabIndex = 3
        Me.ScdCheck3.UseVisualStyleBackColor = False
        Me.ScdAccountE.AcceptsReturn = True
        Me.ScdAccountE.BackColor = System.Drawing.SystemColors.Window
        Me.ScdAccountE.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ScdAccountE.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ScdAccountE.Location = New System.Drawing.Point(434, 78)
        Me.ScdAccountE.MaxLength = 0
        Me.ScdAccountE.Name = "ScdAccountE"
        Me.ScdAccountE.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ScdAccountE.Size = New System.Drawing.Size(128, 20)
        Me.ScdAccountE.TabIndex = 8
        Me.ScdAccountE.TabStop = False
        Me.ScdAccountE.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ScdNumeroFattura.AcceptsReturn = True
        Me.ScdNumeroFattura.BackColor = System.Drawing.SystemColors.Window
        Me.ScdNumeroFattura.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ScdNumeroFattura.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ScdNumeroFattura.Location = New System.Drawing.Point(102, 38)
        Me.ScdNumeroFattura.MaxLength = 0
        Me.ScdNumeroFattura.Name = "ScdNumeroFattura"
        Me.ScdNumeroFattura.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ScdNumeroFattura.Size = New System.Drawing.Size(121, 20)
        Me.ScdNumeroFattura.TabIndex = 1
        Me.ScdNumeroFattura.TabStop = False
        Me.ScdNr_record.AcceptsReturn = True
        Me.ScdNr_record.BackColor = System.Drawing.SystemColors.Info
        Me.ScdNr_record.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ScdNr_record.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ScdNr_record.Location = New System.Drawing.Point(738, 78)
        Me.ScdNr_record.MaxLength = 0
        Me.ScdNr_record.Name = "ScdNr_record"
        Me.ScdNr_record.ReadOnly = True
        Me.ScdNr_record.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ScdNr_record.Size = New System.Drawing.Size(97, 20)
        Me.ScdNr_record.TabIndex = 9
        Me.ScdNr_record.TabStop = False
        Me.ScdDataFattura.AcceptsReturn = True
        Me.ScdDataFattura.BackColor = System.Drawing.SystemColors.Window
        Me.ScdDataFattura.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ScdDataFattura.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ScdDataFattura.Location = New System.Drawing.Point(294, 38)
        Me.ScdDataFattura.MaxLength = 0
        Me.ScdDataFattura.Name = "ScdDataFattura"
        Me.ScdDataFattura.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ScdDataFattura.Size = New System.Drawing.Size(86, 20)
        Me.ScdDataFattura.TabIndex = 2
        Me.ScdDataFattura.TabStop = False
        Me.ScdRef_Nr.AcceptsReturn = True
        Me.ScdRef_Nr.BackColor = System.Drawing.SystemColors.Window
        Me.ScdRef_Nr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ScdRef_Nr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ScdRef_Nr.Location = New System.Drawing.Point(102, 58)
        Me.ScdRef_Nr.MaxLength = 0
        Me.ScdRef_Nr.Name = "ScdRef_Nr"
        Me.ScdRef_Nr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ScdRef_Nr.Size = New System.Drawing.Size(278, 20)
        Me.ScdRef_Nr.TabIndex = 4
        Me.ScdRef_Nr.TabStop = False
        Me.ScdAccount.AcceptsReturn = True
        Me.ScdAccount.BackColor = System.Drawing.SystemColors.Window
        Me.ScdAccount.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ScdAccount.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ScdAccount.Location = New System.Drawing.Point(275, 78)
        Me.ScdAccount.MaxLength = 0
        Me.ScdAccount.Name = "ScdAccount"
        Me.ScdAccount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ScdAccount.Size = New System.Drawing.Size(105, 20)
        Me.ScdAccount.TabIndex = 7
        Me.ScdAccount.TabStop = False
        Me.ScdAccount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.SALabel9.BackColor = System.Drawing.SystemColors.Control
        Me.SALabel9.Cursor = System.Windows.Forms.Cursors.Default
        Me.SALabel9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.SALabel9.Location = New System.Drawing.Point(588, 81)
        Me.SALabel9.Name = "SALabel9"
        Me.SALabel9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SALabel9.Size = New System.Drawing.Size(146, 15)
        Me.SALabel9.TabIndex = 10
        Me.SALabel9.Text = "Last Rcd. Number"
        Me.SALabel9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ScdDcValute.FormattingEnabled = True
        Me.ScdDcValute.Location = New System.Drawing.Point(102, 78)
        Me.ScdDcValute.Name = "ScdDcValute"
        Me.ScdDcValute.Size = New System.Drawing.Size(70, 21)
        Me.ScdDcValute.TabIndex = 6
        Me.ScdLabel14.BackColor = System.Drawing.SystemColors.Control
        Me.ScdLabel14.Cursor = System.Windows.Forms.Cursors.Default
        Me.ScdLabel14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ScdLabel14.Location = New System.Drawing.Point(401, 40)
        Me.ScdLabel14.Name = "ScdLabel14"
        Me.ScdLabel14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ScdLabel14.Size = New System.Drawing.Size(98, 17)
        Me.ScdLabel14.TabIndex = 55
        Me.ScdLabel14.Text = "Fixed exchange"
        Me.ScdLabel14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ScdLabel15.BackColor = System.Drawing.SystemColors.Control
        Me.ScdLabel15.Cursor = System.Windows.Forms.Cursors.Default
        Me.ScdLabel15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ScdLabel15.Location = New System.Drawing.Point(388, 80)
        Me.ScdLabel15.Name = "ScdLabel15"
        Me.ScdLabel15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ScdLabel15.Size = New System.Drawing.Size(40, 17)
        Me.ScdLabel15.TabIndex = 53
        Me.ScdLabel15.Text = "Euro"
        Me.ScdLabel15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ScdLabel18.BackColor = System.Drawing.SystemColors.Control
        Me.ScdLabel18.Cursor = System.Windows.Forms.Cursors.Default
        Me.ScdLabel18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ScdLabel18.Location = New System.Drawing.Point(11, 40)
        Me.ScdLabel18.Name = "ScdLabel18"
        Me.ScdLabel18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ScdLabel18.Size = New System.Drawing.Size(85, 17)
        Me.ScdLabel18.TabIndex = 37
        Me.ScdLabel18.Text = "Doc. Number"
        Me.ScdLabel18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ScdLabel19.BackColor = System.Drawing.SystemColors.Control
        Me.ScdLabel19.Cursor = System.Windows.Forms.Cursors.Default
        Me.ScdLabel19.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ScdLabel19.Location = New System.Drawing.Point(230, 40)
        Me.ScdLabel19.Name = "ScdLabel19"
        Me.ScdLabel19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ScdLabel19.Size = New System.Drawing.Size(65, 17)
        Me.ScdLabel19.TabIndex = 36
        Me.ScdLabel19.Text = "Doc. Date"
        Me.ScdLabel19.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ScdLabel5.BackColor = System.Drawing.SystemColors.Control
        Me.ScdLabel5.Cursor = System.Windows.Forms.Cursors.Default
        Me.ScdLabel5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ScdLabel5.Location = New System.Drawing.Point(183, 80)
        Me.ScdLabel5.Name = "ScdLabel5"
        Me.ScdLabel5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ScdLabel5.Size = New System.Drawing.Size(77, 17)
        Me.ScdLabel5.TabIndex = 17
        Me.ScdLabel5.Text = "Amount"
        Me.ScdLabel5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ScdLabel12.BackColor = System.Drawing.SystemColors.Control
        Me.ScdLabel12.Cursor = System.Windows.Forms.Cursors.Default
        Me.ScdLabel12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ScdLabel12.Location = New System.Drawing.Point(11, 80)
        Me.ScdLabel12.Name = "ScdLabel12"
        Me.ScdLabel12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ScdLabel12.Size = New System.Drawing.Size(85, 17)
        Me.ScdLabel12.TabIndex = 16
        Me.ScdLabel12.Text = "Currency"
        Me.ScdLabel12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ScdLabel3.BackColor = System.Drawing.SystemColors.Control
        Me.ScdLabel3.Cursor = System.Windows.Forms.Cursors.Default
        Me.ScdLabel3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ScdLabel3.Location = New System.Drawing.Point(11, 20)
        Me.ScdLabel3.Name = "ScdLabel3"
        Me.ScdLabel3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ScdLabel3.Size = New System.Drawing.Size(85, 17)
        Me.ScdLabel3.TabIndex = 15
        Me.ScdLabel3.Text = "Description"
        Me.ScdLabel3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ScdLabel4.BackColor = System.Drawing.SystemColors.Control
        Me.ScdLabel4.Cursor = System.Windows.Forms.Cursors.Default
        Me.ScdLabel4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ScdLabel4.Location = New System.Drawing.Point(11, 60)
        Me.ScdLabel4.Name = "ScdLabel4"
        Me.ScdLabel4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ScdLabel4.Size = New System.Drawing.Size(85, 17)
        Me.ScdLabel4.TabIndex = 14
        Me.ScdLabel4.Text = "Ref nr"
        Me.ScdLabel4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.GroupBox4.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox4.Controls.Add(Me.IFrame3)
        Me.GroupBox4.Controls.Add(Me.SIData)
        Me.GroupBox4.Controls.Add(Me.SILabel21)
        Me.GroupBox4.Controls.Add(Me.SILabel8)
        Me.GroupBox4.Controls.Add(Me.CmdClean1)
        Me.GroupBox4.Controls.Add(Me.SILabel7)
        Me.GroupBox4.Controls.Add(Me.SIData_report)
        Me.GroupBox4.Controls.Add(Me.CmdSave1)
        Me.GroupBox4.Controls.Add(Me.ICPFrame1)
        Me.GroupBox4.Controls.Add(Me.ICPFrame4)
        Me.GroupBox4.Location = New System.Drawing.Point(251, 78)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(908, 450)
        Me.GroupBox4.TabIndex = 91
        Me.GroupBox4.TabStop = False
        Me.IFrame3.BackColor = System.Drawing.Color.NavajoWhite
        Me.IFrame3.Controls.Add(Me.Label48)
        Me.IFrame3.Controls.Add(Me.SIOption12)
        Me.IFrame3.Controls.Add(Me.SIOption11)
        Me.IFrame3.Controls.Add(Me.SIOption10)
        Me.IFrame3.Controls.Add(Me.SIDcContatto)
        Me.IFrame3.Controls.Add(Me.SIDCBItem)
        Me.IFrame3.Controls.Add(Me.SILabel25)
        Me.IFrame3.Controls.Add(Me.SILabel1)
        Me.IFrame3.Controls.Add(Me.SILabel26)
        Me.IFrame3.Controls.Add(Me.SILabel2)
        Me.IFrame3.Controls.Add(Me.SIDcSede)
        Me.IFrame3.Controls.Add(Me.SILabel10)
        Me.IFrame3.Controls.Add(Me.SIDcProgetto)
        Me.IFrame3.Controls.Add(Me.SIDcSedeAmm)
        Me.IFrame3.Controls.Add(Me.SILabel22)
        Me.IFrame3.Controls.Add(Me.SILabel24)
        Me.IFrame3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.IFrame3.Location = New System.Drawing.Point(15, 53)
        Me.IFrame3.Name = "IFrame3"
        Me.IFrame3.Padding = New System.Windows.Forms.Padding(0)
        Me.IFrame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.IFrame3.Size = New System.Drawing.Size(878, 93)
        Me.IFrame3.TabIndex = 25
        Me.IFrame3.TabStop = False
        Me.IFrame3.Text = "Account to be credited"
        Me.SIOption12.BackColor = System.Drawing.Color.NavajoWhite
        Me.SIOption12.Checked = True
        Me.SIOption12.Cursor = System.Windows.Forms.Cursors.Default
        Me.SIOption12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SIOption12.Location = New System.Drawing.Point(517, 44)
        Me.SIOption12.Name = "SIOption12"
        Me.SIOption12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SIOption12.Size = New System.Drawing.Size(17, 15)
        Me.SIOption12.TabIndex = 23
        Me.SIOption12.TabStop = True
        Me.SIOption12.UseVisualStyleBackColor = False
        Me.SIOption11.BackColor = System.Drawing.Color.NavajoWhite
        Me.SIOption11.Cursor = System.Windows.Forms.Cursors.Default
        Me.SIOption11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SIOption11.Location = New System.Drawing.Point(397, 44)
        Me.SIOption11.Name = "SIOption11"
        Me.SIOption11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SIOption11.Size = New System.Drawing.Size(17, 15)
        Me.SIOption11.TabIndex = 22
        Me.SIOption11.TabStop = True
        Me.SIOption11.UseVisualStyleBackColor = False
        Me.SIOption10.BackColor = System.Drawing.Color.NavajoWhite
        Me.SIOption10.Cursor = System.Windows.Forms.Cursors.Default
        Me.SIOption10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SIOption10.Location = New System.Drawing.Point(207, 44)
        Me.SIOption10.Name = "SIOption10"
        Me.SIOption10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SIOption10.Size = New System.Drawing.Size(17, 15)
        Me.SIOption10.TabIndex = 21
        Me.SIOption10.TabStop = True
        Me.SIOption10.UseVisualStyleBackColor = False
        Me.SIDcContatto.FormattingEnabled = True
        Me.SIDcContatto.Location = New System.Drawing.Point(547, 60)
        Me.SIDcContatto.Name = "SIDcContatto"
        Me.SIDcContatto.Size = New System.Drawing.Size(321, 21)
        Me.SIDcContatto.TabIndex = 4
        Me.SIDCBItem.FormattingEnabled = True
        Me.SIDCBItem.Location = New System.Drawing.Point(78, 59)
        Me.SIDCBItem.Name = "SIDCBItem"
        Me.SIDCBItem.Size = New System.Drawing.Size(456, 21)
        Me.SIDCBItem.TabIndex = 3
        Me.SILabel25.BackColor = System.Drawing.Color.NavajoWhite
        Me.SILabel25.Cursor = System.Windows.Forms.Cursors.Default
        Me.SILabel25.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.SILabel25.Location = New System.Drawing.Point(78, 44)
        Me.SILabel25.Name = "SILabel25"
        Me.SILabel25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SILabel25.Size = New System.Drawing.Size(123, 15)
        Me.SILabel25.TabIndex = 26
        Me.SILabel25.Text = "View: Digit B.Items"
        Me.SILabel25.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SILabel1.BackColor = System.Drawing.Color.NavajoWhite
        Me.SILabel1.Cursor = System.Windows.Forms.Cursors.Default
        Me.SILabel1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.SILabel1.Location = New System.Drawing.Point(230, 44)
        Me.SILabel1.Name = "SILabel1"
        Me.SILabel1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SILabel1.Size = New System.Drawing.Size(161, 15)
        Me.SILabel1.TabIndex = 25
        Me.SILabel1.Text = "Only B.Items Project A---->Z"
        Me.SILabel1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.SILabel26.BackColor = System.Drawing.Color.NavajoWhite
        Me.SILabel26.Cursor = System.Windows.Forms.Cursors.Default
        Me.SILabel26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.SILabel26.Location = New System.Drawing.Point(420, 44)
        Me.SILabel26.Name = "SILabel26"
        Me.SILabel26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SILabel26.Size = New System.Drawing.Size(91, 15)
        Me.SILabel26.TabIndex = 24
        Me.SILabel26.Text = "Clear filters"
        Me.SILabel26.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.SILabel2.BackColor = System.Drawing.Color.NavajoWhite
        Me.SILabel2.Cursor = System.Windows.Forms.Cursors.Default
        Me.SILabel2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.SILabel2.Location = New System.Drawing.Point(547, 44)
        Me.SILabel2.Name = "SILabel2"
        Me.SILabel2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SILabel2.Size = New System.Drawing.Size(126, 15)
        Me.SILabel2.TabIndex = 16
        Me.SILabel2.Text = "Creditor/Debitor"
        Me.SILabel2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SIDcSede.FormattingEnabled = True
        Me.SIDcSede.Location = New System.Drawing.Point(442, 16)
        Me.SIDcSede.Name = "SIDcSede"
        Me.SIDcSede.Size = New System.Drawing.Size(145, 21)
        Me.SIDcSede.TabIndex = 1
        Me.SILabel10.BackColor = System.Drawing.Color.NavajoWhite
        Me.SILabel10.Cursor = System.Windows.Forms.Cursors.Default
        Me.SILabel10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.SILabel10.Location = New System.Drawing.Point(8, 19)
        Me.SILabel10.Name = "SILabel10"
        Me.SILabel10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SILabel10.Size = New System.Drawing.Size(64, 15)
        Me.SILabel10.TabIndex = 24
        Me.SILabel10.Text = "Project"
        Me.SILabel10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SIDcProgetto.FormattingEnabled = True
        Me.SIDcProgetto.Location = New System.Drawing.Point(78, 16)
        Me.SIDcProgetto.Name = "SIDcProgetto"
        Me.SIDcProgetto.Size = New System.Drawing.Size(238, 21)
        Me.SIDcProgetto.TabIndex = 0
        Me.SIDcSedeAmm.FormattingEnabled = True
        Me.SIDcSedeAmm.Location = New System.Drawing.Point(720, 16)
        Me.SIDcSedeAmm.Name = "SIDcSedeAmm"
        Me.SIDcSedeAmm.Size = New System.Drawing.Size(145, 21)
        Me.SIDcSedeAmm.TabIndex = 2
        Me.SILabel22.BackColor = System.Drawing.Color.NavajoWhite
        Me.SILabel22.Cursor = System.Windows.Forms.Cursors.Default
        Me.SILabel22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.SILabel22.Location = New System.Drawing.Point(322, 19)
        Me.SILabel22.Name = "SILabel22"
        Me.SILabel22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SILabel22.Size = New System.Drawing.Size(120, 15)
        Me.SILabel22.TabIndex = 27
        Me.SILabel22.Text = "Branch"
        Me.SILabel22.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.SILabel24.BackColor = System.Drawing.Color.NavajoWhite
        Me.SILabel24.Cursor = System.Windows.Forms.Cursors.Default
        Me.SILabel24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.SILabel24.Location = New System.Drawing.Point(587, 19)
        Me.SILabel24.Name = "SILabel24"
        Me.SILabel24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SILabel24.Size = New System.Drawing.Size(133, 15)
        Me.SILabel24.TabIndex = 26
        Me.SILabel24.Text = "Field"
        Me.SILabel24.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.SIData.AcceptsReturn = True
        Me.SIData.BackColor = System.Drawing.SystemColors.Window
        Me.SIData.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SIData.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SIData.Location = New System.Drawing.Point(102, 155)
        Me.SIData.MaxLength = 0
        Me.SIData.Name = "SIData"
        Me.SIData.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SIData.Size = New System.Drawing.Size(72, 20)
        Me.SIData.TabIndex = 0
        Me.SIData.TabStop = False
        Me.SILabel21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.SILabel21.Cursor = System.Windows.Forms.Cursors.Default
        Me.SILabel21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.SILabel21.ForeColor = System.Drawing.Color.White
        Me.SILabel21.Location = New System.Drawing.Point(-502, 0)
        Me.SILabel21.Name = "SILabel21"
        Me.SILabel21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SILabel21.Size = New System.Drawing.Size(1913, 25)
        Me.SILabel21.TabIndex = 22
        Me.SILabel21.Text = "Cash Simple to Simple"
        Me.SILabel21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.SILabel8.BackColor = System.Drawing.SystemColors.Control
        Me.SILabel8.Cursor = System.Windows.Forms.Cursors.Default
        Me.SILabel8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.SILabel8.Location = New System.Drawing.Point(174, 158)
        Me.SILabel8.Name = "SILabel8"
        Me.SILabel8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SILabel8.Size = New System.Drawing.Size(82, 15)
        Me.SILabel8.TabIndex = 9
        Me.SILabel8.Text = "Report Date"
        Me.SILabel8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.CmdClean1.BackColor = System.Drawing.SystemColors.Control
        Me.CmdClean1.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdClean1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdClean1.Image = CType(resources.GetObject("CmdClean1.Image"), System.Drawing.Image)
        Me.CmdClean1.Location = New System.Drawing.Point(790, 395)
        Me.CmdClean1.Name = "CmdClean1"
        Me.CmdClean1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdClean1.Size = New System.Drawing.Size(103, 46)
        Me.CmdClean1.TabIndex = 33
        Me.CmdClean1.TabStop = False
        Me.CmdClean1.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.CmdClean1.UseVisualStyleBackColor = False
        Me.SILabel7.BackColor = System.Drawing.SystemColors.Control
        Me.SILabel7.Cursor = System.Windows.Forms.Cursors.Default
        Me.SILabel7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.SILabel7.Location = New System.Drawing.Point(21, 158)
        Me.SILabel7.Name = "SILabel7"
        Me.SILabel7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SILabel7.Size = New System.Drawing.Size(81, 15)
        Me.SILabel7.TabIndex = 10
        Me.SILabel7.Text = "Date"
        Me.SILabel7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.SIData_report.AcceptsReturn = True
        Me.SIData_report.BackColor = System.Drawing.SystemColors.Window
        Me.SIData_report.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SIData_report.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SIData_report.Location = New System.Drawing.Point(256, 155)
        Me.SIData_report.MaxLength = 0
        Me.SIData_report.Name = "SIData_report"
        Me.SIData_report.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SIData_report.Size = New System.Drawing.Size(72, 20)
        Me.SIData_report.TabIndex = 1
        Me.SIData_report.TabStop = False
        Me.CmdSave1.BackColor = System.Drawing.SystemColors.Control
        Me.CmdSave1.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdSave1.Enabled = False
        Me.CmdSave1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdSave1.Image = CType(resources.GetObject("CmdSave1.Image"), System.Drawing.Image)
        Me.CmdSave1.Location = New System.Drawing.Point(684, 395)
        Me.CmdSave1.Name = "CmdSave1"
        Me.CmdSave1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdSave1.Size = New System.Drawing.Size(103, 46)
        Me.CmdSave1.TabIndex = 2
        Me.CmdSave1.TabStop = False
        Me.CmdSave1.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.CmdSave1.UseVisualStyleBackColor = False
        Me.ICPFrame1.BackColor = System.Drawing.SystemColors.Control
        Me.ICPFrame1.Controls.Add(Me.Label49)
        Me.ICPFrame1.Controls.Add(Me.ICPOption12)
        Me.ICPFrame1.Controls.Add(Me.ICPOption11)
        Me.ICPFrame1.Controls.Add(Me.ICPOption10)
        Me.ICPFrame1.Controls.Add(Me.ICPSaldo1)
        Me.ICPFrame1.Controls.Add(Me.ICPDcContatto)
        Me.ICPFrame1.Controls.Add(Me.ICPDCBItem)
        Me.ICPFrame1.Controls.Add(Me.ICPLabel25)
        Me.ICPFrame1.Controls.Add(Me.ICPLabel26)
        Me.ICPFrame1.Controls.Add(Me.ICPLabel6)
        Me.ICPFrame1.Controls.Add(Me.ICPLabel16)
        Me.ICPFrame1.Controls.Add(Me.ICPLabel1)
        Me.ICPFrame1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ICPFrame1.Location = New System.Drawing.Point(15, 184)
        Me.ICPFrame1.Name = "ICPFrame1"
        Me.ICPFrame1.Padding = New System.Windows.Forms.Padding(0)
        Me.ICPFrame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ICPFrame1.Size = New System.Drawing.Size(878, 89)
        Me.ICPFrame1.TabIndex = 30
        Me.ICPFrame1.TabStop = False
        Me.ICPFrame1.Text = "Account to be debited"
        Me.ICPOption12.BackColor = System.Drawing.SystemColors.Control
        Me.ICPOption12.Checked = True
        Me.ICPOption12.Cursor = System.Windows.Forms.Cursors.Default
        Me.ICPOption12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ICPOption12.Location = New System.Drawing.Point(514, 20)
        Me.ICPOption12.Name = "ICPOption12"
        Me.ICPOption12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ICPOption12.Size = New System.Drawing.Size(17, 17)
        Me.ICPOption12.TabIndex = 41
        Me.ICPOption12.TabStop = True
        Me.ICPOption12.UseVisualStyleBackColor = False
        Me.ICPOption11.BackColor = System.Drawing.SystemColors.Control
        Me.ICPOption11.Cursor = System.Windows.Forms.Cursors.Default
        Me.ICPOption11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ICPOption11.Location = New System.Drawing.Point(394, 20)
        Me.ICPOption11.Name = "ICPOption11"
        Me.ICPOption11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ICPOption11.Size = New System.Drawing.Size(17, 17)
        Me.ICPOption11.TabIndex = 40
        Me.ICPOption11.TabStop = True
        Me.ICPOption11.UseVisualStyleBackColor = False
        Me.ICPOption10.BackColor = System.Drawing.SystemColors.Control
        Me.ICPOption10.Cursor = System.Windows.Forms.Cursors.Default
        Me.ICPOption10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ICPOption10.Location = New System.Drawing.Point(204, 20)
        Me.ICPOption10.Name = "ICPOption10"
        Me.ICPOption10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ICPOption10.Size = New System.Drawing.Size(17, 17)
        Me.ICPOption10.TabIndex = 39
        Me.ICPOption10.TabStop = True
        Me.ICPOption10.UseVisualStyleBackColor = False
        Me.ICPSaldo1.AcceptsReturn = True
        Me.ICPSaldo1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ICPSaldo1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ICPSaldo1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ICPSaldo1.Location = New System.Drawing.Point(768, 63)
        Me.ICPSaldo1.MaxLength = 0
        Me.ICPSaldo1.Name = "ICPSaldo1"
        Me.ICPSaldo1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ICPSaldo1.Size = New System.Drawing.Size(97, 20)
        Me.ICPSaldo1.TabIndex = 33
        Me.ICPSaldo1.TabStop = False
        Me.ICPSaldo1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ICPDcContatto.FormattingEnabled = True
        Me.ICPDcContatto.Location = New System.Drawing.Point(544, 39)
        Me.ICPDcContatto.Name = "ICPDcContatto"
        Me.ICPDcContatto.Size = New System.Drawing.Size(321, 21)
        Me.ICPDcContatto.TabIndex = 1
        Me.ICPDCBItem.FormattingEnabled = True
        Me.ICPDCBItem.Location = New System.Drawing.Point(75, 39)
        Me.ICPDCBItem.Name = "ICPDCBItem"
        Me.ICPDCBItem.Size = New System.Drawing.Size(456, 21)
        Me.ICPDCBItem.TabIndex = 0
        Me.ICPLabel25.BackColor = System.Drawing.SystemColors.Control
        Me.ICPLabel25.Cursor = System.Windows.Forms.Cursors.Default
        Me.ICPLabel25.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ICPLabel25.Location = New System.Drawing.Point(75, 21)
        Me.ICPLabel25.Name = "ICPLabel25"
        Me.ICPLabel25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ICPLabel25.Size = New System.Drawing.Size(123, 15)
        Me.ICPLabel25.TabIndex = 44
        Me.ICPLabel25.Text = "View: Digit B.Items"
        Me.ICPLabel25.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ICPLabel26.BackColor = System.Drawing.SystemColors.Control
        Me.ICPLabel26.Cursor = System.Windows.Forms.Cursors.Default
        Me.ICPLabel26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ICPLabel26.Location = New System.Drawing.Point(417, 21)
        Me.ICPLabel26.Name = "ICPLabel26"
        Me.ICPLabel26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ICPLabel26.Size = New System.Drawing.Size(91, 15)
        Me.ICPLabel26.TabIndex = 42
        Me.ICPLabel26.Text = "Clear filters"
        Me.ICPLabel26.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ICPLabel6.BackColor = System.Drawing.SystemColors.Control
        Me.ICPLabel6.Cursor = System.Windows.Forms.Cursors.Default
        Me.ICPLabel6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ICPLabel6.Location = New System.Drawing.Point(550, 21)
        Me.ICPLabel6.Name = "ICPLabel6"
        Me.ICPLabel6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ICPLabel6.Size = New System.Drawing.Size(147, 15)
        Me.ICPLabel6.TabIndex = 37
        Me.ICPLabel6.Text = "Creditor/Debitor"
        Me.ICPLabel6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ICPLabel16.BackColor = System.Drawing.SystemColors.Control
        Me.ICPLabel16.Cursor = System.Windows.Forms.Cursors.Default
        Me.ICPLabel16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ICPLabel16.Location = New System.Drawing.Point(683, 66)
        Me.ICPLabel16.Name = "ICPLabel16"
        Me.ICPLabel16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ICPLabel16.Size = New System.Drawing.Size(84, 15)
        Me.ICPLabel16.TabIndex = 34
        Me.ICPLabel16.Text = "Balance"
        Me.ICPLabel16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ICPLabel1.BackColor = System.Drawing.SystemColors.Control
        Me.ICPLabel1.Cursor = System.Windows.Forms.Cursors.Default
        Me.ICPLabel1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ICPLabel1.Location = New System.Drawing.Point(227, 21)
        Me.ICPLabel1.Name = "ICPLabel1"
        Me.ICPLabel1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ICPLabel1.Size = New System.Drawing.Size(161, 15)
        Me.ICPLabel1.TabIndex = 43
        Me.ICPLabel1.Text = "Only B.Items Project A---->Z"
        Me.ICPLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ICPFrame4.BackColor = System.Drawing.SystemColors.Control
        Me.ICPFrame4.Controls.Add(Me.ICPNrPr)
        Me.ICPFrame4.Controls.Add(Me.SINr_record)
        Me.ICPFrame4.Controls.Add(Me.ICPLabel11)
        Me.ICPFrame4.Controls.Add(Me.SILabel9)
        Me.ICPFrame4.Controls.Add(Me.ICPDescription)
        Me.ICPFrame4.Controls.Add(Me.ICPDataFattura)
        Me.ICPFrame4.Controls.Add(Me.ICPNumeroFattura)
        Me.ICPFrame4.Controls.Add(Me.ICPCheck3)
        Me.ICPFrame4.Controls.Add(Me.ICPAccountE)
        Me.ICPFrame4.Controls.Add(Me.ICPRef_Nr)
        Me.ICPFrame4.Controls.Add(Me.ICPAccount)
        Me.ICPFrame4.Controls.Add(Me.ICPDValuta)
        Me.ICPFrame4.Controls.Add(Me.ICPLabel19)
        Me.ICPFrame4.Controls.Add(Me.ICPLabel18)
        Me.ICPFrame4.Controls.Add(Me.ICPLabel14)
        Me.ICPFrame4.Controls.Add(Me.ICPLabel15)
        Me.ICPFrame4.Controls.Add(Me.ICPLabel5)
        Me.ICPFrame4.Controls.Add(Me.ICPLabel12)
        Me.ICPFrame4.Controls.Add(Me.ICPLabel3)
        Me.ICPFrame4.Controls.Add(Me.ICPLabel4)
        Me.ICPFrame4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ICPFrame4.Location = New System.Drawing.Point(15, 273)
        Me.ICPFrame4.Name = "ICPFrame4"
        Me.ICPFrame4.Padding = New System.Windows.Forms.Padding(0)
        Me.ICPFrame4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ICPFrame4.Size = New System.Drawing.Size(878, 110)
        Me.ICPFrame4.TabIndex = 5
        Me.ICPFrame4.TabStop = False
        Me.ICPFrame4.Text = "Detailles"
        Me.ICPNrPr.AcceptsReturn = True
        Me.ICPNrPr.BackColor = System.Drawing.SystemColors.Window
        Me.ICPNrPr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ICPNrPr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ICPNrPr.Location = New System.Drawing.Point(436, 59)
        Me.ICPNrPr.Margin = New System.Windows.Forms.Padding(4)
        Me.ICPNrPr.MaxLength = 50
        Me.ICPNrPr.Name = "ICPNrPr"
        Me.ICPNrPr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ICPNrPr.Size = New System.Drawing.Size(128, 20)
        Me.ICPNrPr.TabIndex = 4
        Me.SINr_record.AcceptsReturn = True
        Me.SINr_record.BackColor = System.Drawing.SystemColors.Info
        Me.SINr_record.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SINr_record.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SINr_record.Location = New System.Drawing.Point(745, 79)
        Me.SINr_record.MaxLength = 0
        Me.SINr_record.Name = "SINr_record"
        Me.SINr_record.ReadOnly = True
        Me.SINr_record.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SINr_record.Size = New System.Drawing.Size(89, 20)
        Me.SINr_record.TabIndex = 7
        Me.SINr_record.TabStop = False
        Me.ICPLabel11.BackColor = System.Drawing.SystemColors.Control
        Me.ICPLabel11.Cursor = System.Windows.Forms.Cursors.Default
        Me.ICPLabel11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ICPLabel11.Location = New System.Drawing.Point(388, 62)
        Me.ICPLabel11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ICPLabel11.Name = "ICPLabel11"
        Me.ICPLabel11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ICPLabel11.Size = New System.Drawing.Size(48, 15)
        Me.ICPLabel11.TabIndex = 108
        Me.ICPLabel11.Text = "Pr.Nt."
        Me.ICPLabel11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.SILabel9.BackColor = System.Drawing.SystemColors.Control
        Me.SILabel9.Cursor = System.Windows.Forms.Cursors.Default
        Me.SILabel9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.SILabel9.Location = New System.Drawing.Point(592, 82)
        Me.SILabel9.Name = "SILabel9"
        Me.SILabel9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SILabel9.Size = New System.Drawing.Size(147, 15)
        Me.SILabel9.TabIndex = 8
        Me.SILabel9.Text = "Last Rcd. Number"
        Me.SILabel9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ICPDescription.AcceptsReturn = True
        Me.ICPDescription.BackColor = System.Drawing.SystemColors.Window
        Me.ICPDescription.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ICPDescription.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ICPDescription.Location = New System.Drawing.Point(99, 19)
        Me.ICPDescription.Margin = New System.Windows.Forms.Padding(4)
        Me.ICPDescription.MaxLength = 60
        Me.ICPDescription.Name = "ICPDescription"
        Me.ICPDescription.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ICPDescription.Size = New System.Drawing.Size(465, 20)
        Me.ICPDescription.TabIndex = 0
        Me.ICPDataFattura.AcceptsReturn = True
        Me.ICPDataFattura.BackColor = System.Drawing.SystemColors.Window
        Me.ICPDataFattura.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ICPDataFattura.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ICPDataFattura.Location = New System.Drawing.Point(300, 39)
        Me.ICPDataFattura.MaxLength = 0
        Me.ICPDataFattura.Name = "ICPDataFattura"
        Me.ICPDataFattura.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ICPDataFattura.Size = New System.Drawing.Size(86, 20)
        Me.ICPDataFattura.TabIndex = 2
        Me.ICPDataFattura.TabStop = False
        Me.ICPNumeroFattura.AcceptsReturn = True
        Me.ICPNumeroFattura.BackColor = System.Drawing.SystemColors.Window
        Me.ICPNumeroFattura.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ICPNumeroFattura.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ICPNumeroFattura.Location = New System.Drawing.Point(99, 39)
        Me.ICPNumeroFattura.MaxLength = 0
        Me.ICPNumeroFattura.Name = "ICPNumeroFattura"
        Me.ICPNumeroFattura.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ICPNumeroFattura.Size = New System.Drawing.Size(121, 20)
        Me.ICPNumeroFattura.TabIndex = 1
        Me.ICPNumeroFattura.TabStop = False
        Me.ICPCheck3.BackColor = System.Drawing.SystemColors.Control
        Me.ICPCheck3.Cursor = System.Windows.Forms.Cursors.Default
        Me.ICPCheck3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ICPCheck3.Location = New System.Drawing.Point(547, 41)
        Me.ICPCheck3.Name = "ICPCheck3"
        Me.ICPCheck3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ICPCheck3.Size = New System.Drawing.Size(17, 17)
        Me.ICPCheck3.TabIndex = 48
        Me.ICPCheck3.UseVisualStyleBackColor = False
        Me.ICPAccountE.AcceptsReturn = True
        Me.ICPAccountE.BackColor = System.Drawing.SystemColors.Window
        Me.ICPAccountE.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ICPAccountE.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ICPAccountE.Location = New System.Drawing.Point(436, 79)
        Me.ICPAccountE.MaxLength = 0
        Me.ICPAccountE.Name = "ICPAccountE"
        Me.ICPAccountE.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ICPAccountE.Size = New System.Drawing.Size(128, 20)
        Me.ICPAccountE.TabIndex = 5
        Me.ICPAccountE.TabStop = False
        Me.ICPAccountE.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ICPRef_Nr.AcceptsReturn = True
        Me.ICPRef_Nr.BackColor = System.Drawing.SystemColors.Window
        Me.ICPRef_Nr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ICPRef_Nr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ICPRef_Nr.Location = New System.Drawing.Point(99, 59)
        Me.ICPRef_Nr.MaxLength = 0
        Me.ICPRef_Nr.Name = "ICPRef_Nr"
        Me.ICPRef_Nr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ICPRef_Nr.Size = New System.Drawing.Size(288, 20)
        Me.ICPRef_Nr.TabIndex = 3
        Me.ICPRef_Nr.TabStop = False
        Me.ICPAccount.AcceptsReturn = True
        Me.ICPAccount.BackColor = System.Drawing.SystemColors.Window
        Me.ICPAccount.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ICPAccount.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ICPAccount.Location = New System.Drawing.Point(282, 79)
        Me.ICPAccount.MaxLength = 0
        Me.ICPAccount.Name = "ICPAccount"
        Me.ICPAccount.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ICPAccount.Size = New System.Drawing.Size(105, 20)
        Me.ICPAccount.TabIndex = 4
        Me.ICPAccount.TabStop = False
        Me.ICPAccount.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ICPDValuta.FormattingEnabled = True
        Me.ICPDValuta.Location = New System.Drawing.Point(99, 79)
        Me.ICPDValuta.Name = "ICPDValuta"
        Me.ICPDValuta.Size = New System.Drawing.Size(78, 21)
        Me.ICPDValuta.TabIndex = 3
        Me.ICPLabel19.BackColor = System.Drawing.SystemColors.Control
        Me.ICPLabel19.Cursor = System.Windows.Forms.Cursors.Default
        Me.ICPLabel19.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ICPLabel19.Location = New System.Drawing.Point(224, 42)
        Me.ICPLabel19.Name = "ICPLabel19"
        Me.ICPLabel19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ICPLabel19.Size = New System.Drawing.Size(76, 15)
        Me.ICPLabel19.TabIndex = 51
        Me.ICPLabel19.Text = "Doc. Date"
        Me.ICPLabel19.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ICPLabel18.BackColor = System.Drawing.SystemColors.Control
        Me.ICPLabel18.Cursor = System.Windows.Forms.Cursors.Default
        Me.ICPLabel18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ICPLabel18.Location = New System.Drawing.Point(8, 42)
        Me.ICPLabel18.Name = "ICPLabel18"
        Me.ICPLabel18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ICPLabel18.Size = New System.Drawing.Size(81, 15)
        Me.ICPLabel18.TabIndex = 50
        Me.ICPLabel18.Text = "Doc. Number"
        Me.ICPLabel18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ICPLabel14.BackColor = System.Drawing.SystemColors.Control
        Me.ICPLabel14.Cursor = System.Windows.Forms.Cursors.Default
        Me.ICPLabel14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ICPLabel14.Location = New System.Drawing.Point(436, 42)
        Me.ICPLabel14.Name = "ICPLabel14"
        Me.ICPLabel14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ICPLabel14.Size = New System.Drawing.Size(105, 15)
        Me.ICPLabel14.TabIndex = 49
        Me.ICPLabel14.Text = "Fixed exchange"
        Me.ICPLabel14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ICPLabel15.BackColor = System.Drawing.SystemColors.Control
        Me.ICPLabel15.Cursor = System.Windows.Forms.Cursors.Default
        Me.ICPLabel15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ICPLabel15.Location = New System.Drawing.Point(397, 82)
        Me.ICPLabel15.Name = "ICPLabel15"
        Me.ICPLabel15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ICPLabel15.Size = New System.Drawing.Size(33, 15)
        Me.ICPLabel15.TabIndex = 47
        Me.ICPLabel15.Text = "Euro"
        Me.ICPLabel15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ICPLabel5.BackColor = System.Drawing.SystemColors.Control
        Me.ICPLabel5.Cursor = System.Windows.Forms.Cursors.Default
        Me.ICPLabel5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ICPLabel5.Location = New System.Drawing.Point(211, 82)
        Me.ICPLabel5.Name = "ICPLabel5"
        Me.ICPLabel5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ICPLabel5.Size = New System.Drawing.Size(65, 15)
        Me.ICPLabel5.TabIndex = 19
        Me.ICPLabel5.Text = "Amount"
        Me.ICPLabel5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.ICPLabel12.BackColor = System.Drawing.SystemColors.Control
        Me.ICPLabel12.Cursor = System.Windows.Forms.Cursors.Default
        Me.ICPLabel12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ICPLabel12.Location = New System.Drawing.Point(8, 82)
        Me.ICPLabel12.Name = "ICPLabel12"
        Me.ICPLabel12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ICPLabel12.Size = New System.Drawing.Size(81, 15)
        Me.ICPLabel12.TabIndex = 18
        Me.ICPLabel12.Text = "Currency"
        Me.ICPLabel12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ICPLabel3.BackColor = System.Drawing.SystemColors.Control
        Me.ICPLabel3.Cursor = System.Windows.Forms.Cursors.Default
        Me.ICPLabel3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ICPLabel3.Location = New System.Drawing.Point(8, 22)
        Me.ICPLabel3.Name = "ICPLabel3"
        Me.ICPLabel3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ICPLabel3.Size = New System.Drawing.Size(81, 15)
        Me.ICPLabel3.TabIndex = 17
        Me.ICPLabel3.Text = "Description"
        Me.ICPLabel3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ICPLabel4.BackColor = System.Drawing.SystemColors.Control
        Me.ICPLabel4.Cursor = System.Windows.Forms.Cursors.Default
        Me.ICPLabel4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ICPLabel4.Location = New System.Drawing.Point(8, 62)
        Me.ICPLabel4.Name = "ICPLabel4"
        Me.ICPLabel4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ICPLabel4.Size = New System.Drawing.Size(81, 15)
        Me.ICPLabel4.TabIndex = 16
        Me.ICPLabel4.Text = "Ref nr"
        Me.ICPLabel4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TabPage7.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage7.Controls.Add(Me.GroupBox8)
        Me.TabPage7.Location = New System.Drawing.Point(4, 49)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage7.Size = New System.Drawing.Size(1410, 641)
        Me.TabPage7.TabIndex = 2
        Me.TabPage7.Text = "Advance to Staff"
        Me.GroupBox8.Controls.Add(Me.CmdClean7)
        Me.GroupBox8.Controls.Add(Me.AENrMov)
        Me.GroupBox8.Controls.Add(Me.AELabel11)
        Me.GroupBox8.Controls.Add(Me.GroupBox2)
        Me.GroupBox8.Controls.Add(Me.AECommand1)
        Me.GroupBox8.Controls.Add(Me.AELabel21)
        Me.GroupBox8.Location = New System.Drawing.Point(464, 150)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(482, 341)
        Me.GroupBox8.TabIndex = 82
        Me.GroupBox8.TabStop = False
        Me.CmdClean7.BackColor = System.Drawing.SystemColors.Control
        Me.CmdClean7.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdClean7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdClean7.Image = CType(resources.GetObject("CmdClean7.Image"), System.Drawing.Image)
        Me.CmdClean7.Location = New System.Drawing.Point(360, 285)
        Me.CmdClean7.Name = "CmdClean7"
        Me.CmdClean7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdClean7.Size = New System.Drawing.Size(103, 46)
        Me.CmdClean7.TabIndex = 160
        Me.CmdClean7.TabStop = False
        Me.CmdClean7.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.CmdClean7.UseVisualStyleBackColor = False
        Me.AENrMov.AcceptsReturn = True
        Me.AENrMov.BackColor = System.Drawing.SystemColors.Info
        Me.AENrMov.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.AENrMov.ForeColor = System.Drawing.SystemColors.WindowText
        Me.AENrMov.Location = New System.Drawing.Point(156, 298)
        Me.AENrMov.MaxLength = 0
        Me.AENrMov.Name = "AENrMov"
        Me.AENrMov.ReadOnly = True
        Me.AENrMov.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AENrMov.Size = New System.Drawing.Size(89, 20)
        Me.AENrMov.TabIndex = 80
        Me.AENrMov.TabStop = False
        Me.AELabel11.BackColor = System.Drawing.SystemColors.Control
        Me.AELabel11.Cursor = System.Windows.Forms.Cursors.Default
        Me.AELabel11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.AELabel11.Location = New System.Drawing.Point(34, 301)
        Me.AELabel11.Name = "AELabel11"
        Me.AELabel11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AELabel11.Size = New System.Drawing.Size(105, 15)
        Me.AELabel11.TabIndex = 81
        Me.AELabel11.Text = "Record Nr"
        Me.AELabel11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.GroupBox2.BackColor = System.Drawing.SystemColors.Control
        Me.GroupBox2.Controls.Add(Me.Label55)
        Me.GroupBox2.Controls.Add(Me.AEDcContatti)
        Me.GroupBox2.Controls.Add(Me.Label42)
        Me.GroupBox2.Controls.Add(Me.AECombo3)
        Me.GroupBox2.Controls.Add(Me.AEDescription)
        Me.GroupBox2.Controls.Add(Me.AEGrossbirr)
        Me.GroupBox2.Controls.Add(Me.AEIddate)
        Me.GroupBox2.Controls.Add(Me.AEDataCombo3)
        Me.GroupBox2.Controls.Add(Me.AEDcProgettoL)
        Me.GroupBox2.Controls.Add(Me.AEDCSede)
        Me.GroupBox2.Controls.Add(Me.AEDCSedeAmm)
        Me.GroupBox2.Controls.Add(Me.AEDCBItem)
        Me.GroupBox2.Controls.Add(Me.AELabel4)
        Me.GroupBox2.Controls.Add(Me.AELabel3)
        Me.GroupBox2.Controls.Add(Me.AELabel18)
        Me.GroupBox2.Controls.Add(Me.AELabel8)
        Me.GroupBox2.Controls.Add(Me.AELabel13)
        Me.GroupBox2.Controls.Add(Me.AELabel24)
        Me.GroupBox2.Controls.Add(Me.AELabel22)
        Me.GroupBox2.Controls.Add(Me.AELabel2)
        Me.GroupBox2.Controls.Add(Me.AELabel1)
        Me.GroupBox2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GroupBox2.Location = New System.Drawing.Point(6, 44)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(0)
        Me.GroupBox2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GroupBox2.Size = New System.Drawing.Size(470, 235)
        Me.GroupBox2.TabIndex = 78
        Me.GroupBox2.TabStop = False
        Me.AEDcContatti.FormattingEnabled = True
    End Sub
#End Region
End Class
