Partial Class I_PD
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart11()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(I_PD))
        Me.TRTransfercharges.MaxLength = 0
        Me.TRTransfercharges.Name = "TRTransfercharges"
        Me.TRTransfercharges.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRTransfercharges.Size = New System.Drawing.Size(107, 20)
        Me.TRTransfercharges.TabIndex = 2
        Me.TRTransfercharges.Text = "0,00"
        Me.TRTransfercharges.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TRNetTransferred.AcceptsReturn = True
        Me.TRNetTransferred.BackColor = System.Drawing.SystemColors.Window
        Me.TRNetTransferred.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TRNetTransferred.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TRNetTransferred.Location = New System.Drawing.Point(306, 32)
        Me.TRNetTransferred.MaxLength = 0
        Me.TRNetTransferred.Name = "TRNetTransferred"
        Me.TRNetTransferred.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRNetTransferred.Size = New System.Drawing.Size(97, 20)
        Me.TRNetTransferred.TabIndex = 3
        Me.TRNetTransferred.Text = "0,00"
        Me.TRNetTransferred.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TRLabel3.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.TRLabel3.Cursor = System.Windows.Forms.Cursors.Default
        Me.TRLabel3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TRLabel3.Location = New System.Drawing.Point(91, 16)
        Me.TRLabel3.Name = "TRLabel3"
        Me.TRLabel3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRLabel3.Size = New System.Drawing.Size(108, 15)
        Me.TRLabel3.TabIndex = 18
        Me.TRLabel3.Text = "Gross charged"
        Me.TRLabel3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.TRLabel5.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.TRLabel5.Cursor = System.Windows.Forms.Cursors.Default
        Me.TRLabel5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TRLabel5.Location = New System.Drawing.Point(199, 16)
        Me.TRLabel5.Name = "TRLabel5"
        Me.TRLabel5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRLabel5.Size = New System.Drawing.Size(107, 15)
        Me.TRLabel5.TabIndex = 17
        Me.TRLabel5.Text = "Expend. in Italy"
        Me.TRLabel5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.TRLabel7.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.TRLabel7.Cursor = System.Windows.Forms.Cursors.Default
        Me.TRLabel7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TRLabel7.Location = New System.Drawing.Point(306, 16)
        Me.TRLabel7.Name = "TRLabel7"
        Me.TRLabel7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRLabel7.Size = New System.Drawing.Size(97, 15)
        Me.TRLabel7.TabIndex = 16
        Me.TRLabel7.Text = "Net Sent"
        Me.TRLabel7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.TRLabel10.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.TRLabel10.Cursor = System.Windows.Forms.Cursors.Default
        Me.TRLabel10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TRLabel10.Location = New System.Drawing.Point(455, 211)
        Me.TRLabel10.Name = "TRLabel10"
        Me.TRLabel10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRLabel10.Size = New System.Drawing.Size(97, 15)
        Me.TRLabel10.TabIndex = 47
        Me.TRLabel10.Text = "Net sent"
        Me.TRLabel10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.TRCombo4.AcceptsReturn = True
        Me.TRCombo4.BackColor = System.Drawing.SystemColors.Info
        Me.TRCombo4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TRCombo4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TRCombo4.Location = New System.Drawing.Point(4, 381)
        Me.TRCombo4.MaxLength = 0
        Me.TRCombo4.Name = "TRCombo4"
        Me.TRCombo4.ReadOnly = True
        Me.TRCombo4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRCombo4.Size = New System.Drawing.Size(419, 20)
        Me.TRCombo4.TabIndex = 50
        Me.TRCombo4.TabStop = False
        Me.TRIddate.AcceptsReturn = True
        Me.TRIddate.BackColor = System.Drawing.SystemColors.Window
        Me.TRIddate.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TRIddate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TRIddate.Location = New System.Drawing.Point(120, 36)
        Me.TRIddate.MaxLength = 10
        Me.TRIddate.Name = "TRIddate"
        Me.TRIddate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRIddate.Size = New System.Drawing.Size(69, 20)
        Me.TRIddate.TabIndex = 37
        Me.TRNumReg.AcceptsReturn = True
        Me.TRNumReg.BackColor = System.Drawing.SystemColors.Info
        Me.TRNumReg.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TRNumReg.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TRNumReg.Location = New System.Drawing.Point(429, 381)
        Me.TRNumReg.MaxLength = 0
        Me.TRNumReg.Name = "TRNumReg"
        Me.TRNumReg.ReadOnly = True
        Me.TRNumReg.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRNumReg.Size = New System.Drawing.Size(123, 20)
        Me.TRNumReg.TabIndex = 47
        Me.TRNumReg.TabStop = False
        Me.TRCommand1.BackColor = System.Drawing.SystemColors.Control
        Me.TRCommand1.Cursor = System.Windows.Forms.Cursors.Default
        Me.TRCommand1.Enabled = False
        Me.TRCommand1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TRCommand1.Image = CType(resources.GetObject("TRCommand1.Image"), System.Drawing.Image)
        Me.TRCommand1.Location = New System.Drawing.Point(340, 416)
        Me.TRCommand1.Name = "TRCommand1"
        Me.TRCommand1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRCommand1.Size = New System.Drawing.Size(103, 46)
        Me.TRCommand1.TabIndex = 49
        Me.TRCommand1.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.TRCommand1.UseVisualStyleBackColor = False
        Me.TRDcContatto.FormattingEnabled = True
        Me.TRDcContatto.Location = New System.Drawing.Point(158, 333)
        Me.TRDcContatto.Name = "TRDcContatto"
        Me.TRDcContatto.Size = New System.Drawing.Size(394, 21)
        Me.TRDcContatto.TabIndex = 48
        Me.TRDCBanca1.FormattingEnabled = True
        Me.TRDCBanca1.Location = New System.Drawing.Point(194, 267)
        Me.TRDCBanca1.Name = "TRDCBanca1"
        Me.TRDCBanca1.Size = New System.Drawing.Size(358, 21)
        Me.TRDCBanca1.TabIndex = 45
        Me.TRDcSpese.FormattingEnabled = True
        Me.TRDcSpese.Location = New System.Drawing.Point(158, 311)
        Me.TRDcSpese.Name = "TRDcSpese"
        Me.TRDcSpese.Size = New System.Drawing.Size(394, 21)
        Me.TRDcSpese.TabIndex = 46
        Me.TRDCSedeAmm.FormattingEnabled = True
        Me.TRDCSedeAmm.Location = New System.Drawing.Point(415, 77)
        Me.TRDCSedeAmm.Name = "TRDCSedeAmm"
        Me.TRDCSedeAmm.Size = New System.Drawing.Size(145, 21)
        Me.TRDCSedeAmm.TabIndex = 41
        Me.TRComboSede.FormattingEnabled = True
        Me.TRComboSede.Location = New System.Drawing.Point(120, 77)
        Me.TRComboSede.Name = "TRComboSede"
        Me.TRComboSede.Size = New System.Drawing.Size(145, 21)
        Me.TRComboSede.TabIndex = 39
        Me.TRDcProgetto.FormattingEnabled = True
        Me.TRDcProgetto.Location = New System.Drawing.Point(120, 56)
        Me.TRDcProgetto.Name = "TRDcProgetto"
        Me.TRDcProgetto.Size = New System.Drawing.Size(440, 21)
        Me.TRDcProgetto.TabIndex = 38
        Me.TRLabel11.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.TRLabel11.Cursor = System.Windows.Forms.Cursors.Default
        Me.TRLabel11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TRLabel11.Location = New System.Drawing.Point(429, 364)
        Me.TRLabel11.Name = "TRLabel11"
        Me.TRLabel11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRLabel11.Size = New System.Drawing.Size(123, 15)
        Me.TRLabel11.TabIndex = 60
        Me.TRLabel11.Text = "Transaction Nr."
        Me.TRLabel11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.TRLabel6.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.TRLabel6.Cursor = System.Windows.Forms.Cursors.Default
        Me.TRLabel6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TRLabel6.Location = New System.Drawing.Point(9, 101)
        Me.TRLabel6.Name = "TRLabel6"
        Me.TRLabel6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRLabel6.Size = New System.Drawing.Size(105, 15)
        Me.TRLabel6.TabIndex = 59
        Me.TRLabel6.Text = "Description"
        Me.TRLabel6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TRLabel20.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.TRLabel20.Cursor = System.Windows.Forms.Cursors.Default
        Me.TRLabel20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TRLabel20.Location = New System.Drawing.Point(4, 364)
        Me.TRLabel20.Name = "TRLabel20"
        Me.TRLabel20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRLabel20.Size = New System.Drawing.Size(177, 15)
        Me.TRLabel20.TabIndex = 58
        Me.TRLabel20.Text = "Account funds transfer"
        Me.TRLabel20.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TRLabel24.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.TRLabel24.Cursor = System.Windows.Forms.Cursors.Default
        Me.TRLabel24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TRLabel24.Location = New System.Drawing.Point(268, 80)
        Me.TRLabel24.Name = "TRLabel24"
        Me.TRLabel24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRLabel24.Size = New System.Drawing.Size(140, 15)
        Me.TRLabel24.TabIndex = 57
        Me.TRLabel24.Text = "Field"
        Me.TRLabel24.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.TRLabel1.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.TRLabel1.Cursor = System.Windows.Forms.Cursors.Default
        Me.TRLabel1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TRLabel1.Location = New System.Drawing.Point(9, 39)
        Me.TRLabel1.Name = "TRLabel1"
        Me.TRLabel1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRLabel1.Size = New System.Drawing.Size(105, 15)
        Me.TRLabel1.TabIndex = 56
        Me.TRLabel1.Text = "Date"
        Me.TRLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TRLabel2.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.TRLabel2.Cursor = System.Windows.Forms.Cursors.Default
        Me.TRLabel2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TRLabel2.Location = New System.Drawing.Point(9, 59)
        Me.TRLabel2.Name = "TRLabel2"
        Me.TRLabel2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRLabel2.Size = New System.Drawing.Size(105, 15)
        Me.TRLabel2.TabIndex = 55
        Me.TRLabel2.Text = "Project"
        Me.TRLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TRLabel22.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.TRLabel22.Cursor = System.Windows.Forms.Cursors.Default
        Me.TRLabel22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TRLabel22.Location = New System.Drawing.Point(9, 80)
        Me.TRLabel22.Name = "TRLabel22"
        Me.TRLabel22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRLabel22.Size = New System.Drawing.Size(105, 15)
        Me.TRLabel22.TabIndex = 54
        Me.TRLabel22.Text = "Branch"
        Me.TRLabel22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TRLabel27.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.TRLabel27.Cursor = System.Windows.Forms.Cursors.Default
        Me.TRLabel27.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TRLabel27.Location = New System.Drawing.Point(14, 336)
        Me.TRLabel27.Name = "TRLabel27"
        Me.TRLabel27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRLabel27.Size = New System.Drawing.Size(127, 15)
        Me.TRLabel27.TabIndex = 53
        Me.TRLabel27.Text = "BADGE"
        Me.TRLabel27.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TRLabel12.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.TRLabel12.Cursor = System.Windows.Forms.Cursors.Default
        Me.TRLabel12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TRLabel12.Location = New System.Drawing.Point(14, 315)
        Me.TRLabel12.Name = "TRLabel12"
        Me.TRLabel12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRLabel12.Size = New System.Drawing.Size(127, 15)
        Me.TRLabel12.TabIndex = 52
        Me.TRLabel12.Text = "Expense account"
        Me.TRLabel12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TRLabel13.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.TRLabel13.Cursor = System.Windows.Forms.Cursors.Default
        Me.TRLabel13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TRLabel13.Location = New System.Drawing.Point(15, 270)
        Me.TRLabel13.Name = "TRLabel13"
        Me.TRLabel13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRLabel13.Size = New System.Drawing.Size(127, 15)
        Me.TRLabel13.TabIndex = 51
        Me.TRLabel13.Text = "Account to be debited"
        Me.TRLabel13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TRLabel21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TRLabel21.Cursor = System.Windows.Forms.Cursors.Default
        Me.TRLabel21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TRLabel21.ForeColor = System.Drawing.Color.White
        Me.TRLabel21.Location = New System.Drawing.Point(-7, -3)
        Me.TRLabel21.Name = "TRLabel21"
        Me.TRLabel21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRLabel21.Size = New System.Drawing.Size(585, 29)
        Me.TRLabel21.TabIndex = 40
        Me.TRLabel21.Text = "Transfer to project"
        Me.TRLabel21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.TabPage3.Controls.Add(Me.Button3)
        Me.TabPage3.Controls.Add(Me.GroupBox13)
        Me.TabPage3.Location = New System.Drawing.Point(4, 49)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(1410, 641)
        Me.TabPage3.TabIndex = 19
        Me.TabPage3.Text = "Sending Funds to Partners"
        Me.TabPage3.UseVisualStyleBackColor = True
        Me.Button3.BackColor = System.Drawing.SystemColors.Control
        Me.Button3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button3.Location = New System.Drawing.Point(1048, 102)
        Me.Button3.Margin = New System.Windows.Forms.Padding(4)
        Me.Button3.Name = "Button3"
        Me.Button3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button3.Size = New System.Drawing.Size(103, 46)
        Me.Button3.TabIndex = 124
        Me.Button3.Text = "Sitgen"
        Me.Button3.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button3.UseVisualStyleBackColor = False
        Me.GroupBox13.Controls.Add(Me.Label47)
        Me.GroupBox13.Controls.Add(Me.RadioButton6)
        Me.GroupBox13.Controls.Add(Me.RadioButton5)
        Me.GroupBox13.Controls.Add(Me.RadioButton4)
        Me.GroupBox13.Controls.Add(Me.CmdClean3)
        Me.GroupBox13.Controls.Add(Me.DCCPartner)
        Me.GroupBox13.Controls.Add(Me.TRPFrame2)
        Me.GroupBox13.Controls.Add(Me.TRPDescrizione)
        Me.GroupBox13.Controls.Add(Me.TRPFrame1)
        Me.GroupBox13.Controls.Add(Me.TRPIddate)
        Me.GroupBox13.Controls.Add(Me.TRPNumReg)
        Me.GroupBox13.Controls.Add(Me.TRPCommand1)
        Me.GroupBox13.Controls.Add(Me.TRPDcContatto)
        Me.GroupBox13.Controls.Add(Me.TRPDCBanca1)
        Me.GroupBox13.Controls.Add(Me.TRPDcSpese)
        Me.GroupBox13.Controls.Add(Me.TRPDCSedeAmm)
        Me.GroupBox13.Controls.Add(Me.TRPComboSede)
        Me.GroupBox13.Controls.Add(Me.TRPDcProgetto)
        Me.GroupBox13.Controls.Add(Me.TRPLabel11)
        Me.GroupBox13.Controls.Add(Me.TRPLabel6)
        Me.GroupBox13.Controls.Add(Me.TRPLabel20)
        Me.GroupBox13.Controls.Add(Me.TRPLabel24)
        Me.GroupBox13.Controls.Add(Me.TRPLabel1)
        Me.GroupBox13.Controls.Add(Me.TRPLabel2)
        Me.GroupBox13.Controls.Add(Me.TRPLabel22)
        Me.GroupBox13.Controls.Add(Me.TRPLabel27)
        Me.GroupBox13.Controls.Add(Me.TRPLabel12)
        Me.GroupBox13.Controls.Add(Me.TRPLabel13)
        Me.GroupBox13.Controls.Add(Me.TRPLabel21)
        Me.GroupBox13.Location = New System.Drawing.Point(389, 102)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Size = New System.Drawing.Size(633, 437)
        Me.GroupBox13.TabIndex = 0
        Me.GroupBox13.TabStop = False
        Me.RadioButton6.ForeColor = System.Drawing.Color.Navy
        Me.RadioButton6.Location = New System.Drawing.Point(512, 288)
        Me.RadioButton6.Name = "RadioButton6"
        Me.RadioButton6.Size = New System.Drawing.Size(101, 17)
        Me.RadioButton6.TabIndex = 164
        Me.RadioButton6.Text = "Clear filters"
        Me.RadioButton6.UseVisualStyleBackColor = True
        Me.RadioButton5.ForeColor = System.Drawing.Color.Navy
        Me.RadioButton5.Location = New System.Drawing.Point(351, 288)
        Me.RadioButton5.Name = "RadioButton5"
        Me.RadioButton5.Size = New System.Drawing.Size(155, 17)
        Me.RadioButton5.TabIndex = 163
        Me.RadioButton5.Text = "Project A ----> Z"
        Me.RadioButton5.UseVisualStyleBackColor = True
        Me.RadioButton4.Checked = True
        Me.RadioButton4.ForeColor = System.Drawing.Color.Navy
        Me.RadioButton4.Location = New System.Drawing.Point(198, 288)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Size = New System.Drawing.Size(153, 17)
        Me.RadioButton4.TabIndex = 162
        Me.RadioButton4.TabStop = True
        Me.RadioButton4.Text = "View: Digit B.Items"
        Me.RadioButton4.UseVisualStyleBackColor = True
        Me.CmdClean3.BackColor = System.Drawing.SystemColors.Control
        Me.CmdClean3.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdClean3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdClean3.Image = CType(resources.GetObject("CmdClean3.Image"), System.Drawing.Image)
        Me.CmdClean3.Location = New System.Drawing.Point(512, 379)
        Me.CmdClean3.Name = "CmdClean3"
        Me.CmdClean3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdClean3.Size = New System.Drawing.Size(103, 46)
        Me.CmdClean3.TabIndex = 161
        Me.CmdClean3.TabStop = False
        Me.CmdClean3.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.CmdClean3.UseVisualStyleBackColor = False
        Me.DCCPartner.BackColor = System.Drawing.Color.White
        Me.DCCPartner.FormattingEnabled = True
        Me.DCCPartner.Location = New System.Drawing.Point(195, 329)
        Me.DCCPartner.Name = "DCCPartner"
        Me.DCCPartner.Size = New System.Drawing.Size(420, 21)
        Me.DCCPartner.TabIndex = 47
        Me.TRPFrame2.BackColor = System.Drawing.SystemColors.Control
        Me.TRPFrame2.Controls.Add(Me.TRPTransfersChargeVal)
        Me.TRPFrame2.Controls.Add(Me.TRPNettoValuta)
        Me.TRPFrame2.Controls.Add(Me.TRPExcRate)
        Me.TRPFrame2.Controls.Add(Me.TRPAmountInCurr)
        Me.TRPFrame2.Controls.Add(Me.TRPDCValute)
        Me.TRPFrame2.Controls.Add(Me.TRPLabel4)
        Me.TRPFrame2.Controls.Add(Me.TRPLabel10)
        Me.TRPFrame2.Controls.Add(Me.TRPLabel9)
        Me.TRPFrame2.Controls.Add(Me.TRPLabel16)
        Me.TRPFrame2.Controls.Add(Me.TRPLabel8)
        Me.TRPFrame2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TRPFrame2.Location = New System.Drawing.Point(24, 127)
        Me.TRPFrame2.Name = "TRPFrame2"
        Me.TRPFrame2.Padding = New System.Windows.Forms.Padding(0)
        Me.TRPFrame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRPFrame2.Size = New System.Drawing.Size(545, 65)
        Me.TRPFrame2.TabIndex = 43
        Me.TRPFrame2.TabStop = False
        Me.TRPTransfersChargeVal.AcceptsReturn = True
        Me.TRPTransfersChargeVal.BackColor = System.Drawing.SystemColors.Window
        Me.TRPTransfersChargeVal.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TRPTransfersChargeVal.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TRPTransfersChargeVal.Location = New System.Drawing.Point(323, 33)
        Me.TRPTransfersChargeVal.MaxLength = 0
        Me.TRPTransfersChargeVal.Name = "TRPTransfersChargeVal"
        Me.TRPTransfersChargeVal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRPTransfersChargeVal.Size = New System.Drawing.Size(96, 20)
        Me.TRPTransfersChargeVal.TabIndex = 3
        Me.TRPTransfersChargeVal.Text = "0,00"
        Me.TRPTransfersChargeVal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TRPNettoValuta.AcceptsReturn = True
        Me.TRPNettoValuta.BackColor = System.Drawing.SystemColors.Info
        Me.TRPNettoValuta.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TRPNettoValuta.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TRPNettoValuta.Location = New System.Drawing.Point(425, 33)
        Me.TRPNettoValuta.MaxLength = 0
        Me.TRPNettoValuta.Name = "TRPNettoValuta"
        Me.TRPNettoValuta.ReadOnly = True
        Me.TRPNettoValuta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRPNettoValuta.Size = New System.Drawing.Size(97, 20)
        Me.TRPNettoValuta.TabIndex = 41
        Me.TRPNettoValuta.TabStop = False
        Me.TRPNettoValuta.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TRPExcRate.AcceptsReturn = True
        Me.TRPExcRate.BackColor = System.Drawing.SystemColors.Window
        Me.TRPExcRate.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TRPExcRate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TRPExcRate.Location = New System.Drawing.Point(223, 33)
        Me.TRPExcRate.MaxLength = 0
        Me.TRPExcRate.Name = "TRPExcRate"
        Me.TRPExcRate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRPExcRate.Size = New System.Drawing.Size(97, 20)
        Me.TRPExcRate.TabIndex = 2
        Me.TRPExcRate.Text = "0,00"
        Me.TRPExcRate.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TRPAmountInCurr.AcceptsReturn = True
        Me.TRPAmountInCurr.BackColor = System.Drawing.SystemColors.Window
        Me.TRPAmountInCurr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TRPAmountInCurr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TRPAmountInCurr.Location = New System.Drawing.Point(98, 33)
        Me.TRPAmountInCurr.MaxLength = 0
        Me.TRPAmountInCurr.Name = "TRPAmountInCurr"
        Me.TRPAmountInCurr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRPAmountInCurr.Size = New System.Drawing.Size(119, 20)
        Me.TRPAmountInCurr.TabIndex = 1
        Me.TRPAmountInCurr.Text = "0,00"
        Me.TRPAmountInCurr.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TRPDCValute.FormattingEnabled = True
        Me.TRPDCValute.Location = New System.Drawing.Point(22, 33)
        Me.TRPDCValute.Name = "TRPDCValute"
        Me.TRPDCValute.Size = New System.Drawing.Size(73, 21)
        Me.TRPDCValute.TabIndex = 0
        Me.TRPLabel4.BackColor = System.Drawing.SystemColors.Control
        Me.TRPLabel4.Cursor = System.Windows.Forms.Cursors.Default
        Me.TRPLabel4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TRPLabel4.Location = New System.Drawing.Point(326, 14)
        Me.TRPLabel4.Name = "TRPLabel4"
        Me.TRPLabel4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRPLabel4.Size = New System.Drawing.Size(96, 15)
        Me.TRPLabel4.TabIndex = 46
        Me.TRPLabel4.Text = "Expend. in Italy"
        Me.TRPLabel4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.TRPLabel10.BackColor = System.Drawing.SystemColors.Control
        Me.TRPLabel10.Cursor = System.Windows.Forms.Cursors.Default
        Me.TRPLabel10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TRPLabel10.Location = New System.Drawing.Point(425, 14)
        Me.TRPLabel10.Name = "TRPLabel10"
        Me.TRPLabel10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRPLabel10.Size = New System.Drawing.Size(97, 15)
        Me.TRPLabel10.TabIndex = 47
        Me.TRPLabel10.Text = "Net sent"
        Me.TRPLabel10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.TRPLabel9.BackColor = System.Drawing.SystemColors.Control
        Me.TRPLabel9.Cursor = System.Windows.Forms.Cursors.Default
        Me.TRPLabel9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TRPLabel9.Location = New System.Drawing.Point(223, 14)
        Me.TRPLabel9.Name = "TRPLabel9"
        Me.TRPLabel9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRPLabel9.Size = New System.Drawing.Size(97, 15)
        Me.TRPLabel9.TabIndex = 45
        Me.TRPLabel9.Text = "Change to Euro"
        Me.TRPLabel9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.TRPLabel16.BackColor = System.Drawing.SystemColors.Control
        Me.TRPLabel16.Cursor = System.Windows.Forms.Cursors.Default
        Me.TRPLabel16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TRPLabel16.Location = New System.Drawing.Point(104, 14)
        Me.TRPLabel16.Name = "TRPLabel16"
        Me.TRPLabel16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRPLabel16.Size = New System.Drawing.Size(119, 15)
        Me.TRPLabel16.TabIndex = 44
        Me.TRPLabel16.Text = "Charge in Curr"
        Me.TRPLabel16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.TRPLabel8.BackColor = System.Drawing.SystemColors.Control
        Me.TRPLabel8.Cursor = System.Windows.Forms.Cursors.Default
        Me.TRPLabel8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TRPLabel8.Location = New System.Drawing.Point(22, 14)
        Me.TRPLabel8.Name = "TRPLabel8"
        Me.TRPLabel8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRPLabel8.Size = New System.Drawing.Size(73, 15)
        Me.TRPLabel8.TabIndex = 43
        Me.TRPLabel8.Text = "Currency"
        Me.TRPLabel8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.TRPDescrizione.AcceptsReturn = True
        Me.TRPDescrizione.BackColor = System.Drawing.SystemColors.Window
        Me.TRPDescrizione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TRPDescrizione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TRPDescrizione.Location = New System.Drawing.Point(129, 101)
        Me.TRPDescrizione.MaxLength = 60
        Me.TRPDescrizione.Name = "TRPDescrizione"
        Me.TRPDescrizione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRPDescrizione.Size = New System.Drawing.Size(440, 20)
        Me.TRPDescrizione.TabIndex = 42
        Me.TRPFrame1.BackColor = System.Drawing.SystemColors.Control
        Me.TRPFrame1.Controls.Add(Me.TRPGrossTransferred)
        Me.TRPFrame1.Controls.Add(Me.TRPTransfercharges)
        Me.TRPFrame1.Controls.Add(Me.TRPNetTransferred)
        Me.TRPFrame1.Controls.Add(Me.TRPLabel3)
        Me.TRPFrame1.Controls.Add(Me.TRPLabel5)
        Me.TRPFrame1.Controls.Add(Me.TRPLabel7)
        Me.TRPFrame1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TRPFrame1.Location = New System.Drawing.Point(24, 192)
        Me.TRPFrame1.Name = "TRPFrame1"
        Me.TRPFrame1.Padding = New System.Windows.Forms.Padding(0)
        Me.TRPFrame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRPFrame1.Size = New System.Drawing.Size(413, 66)
        Me.TRPFrame1.TabIndex = 44
        Me.TRPFrame1.TabStop = False
        Me.TRPFrame1.Text = "Euro"
        Me.TRPGrossTransferred.AcceptsReturn = True
        Me.TRPGrossTransferred.BackColor = System.Drawing.SystemColors.Window
        Me.TRPGrossTransferred.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TRPGrossTransferred.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TRPGrossTransferred.Location = New System.Drawing.Point(89, 32)
        Me.TRPGrossTransferred.MaxLength = 0
        Me.TRPGrossTransferred.Name = "TRPGrossTransferred"
        Me.TRPGrossTransferred.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRPGrossTransferred.Size = New System.Drawing.Size(108, 20)
        Me.TRPGrossTransferred.TabIndex = 0
        Me.TRPGrossTransferred.Text = "0,00"
        Me.TRPGrossTransferred.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TRPTransfercharges.AcceptsReturn = True
        Me.TRPTransfercharges.BackColor = System.Drawing.SystemColors.Window
        Me.TRPTransfercharges.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TRPTransfercharges.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TRPTransfercharges.Location = New System.Drawing.Point(197, 32)
        Me.TRPTransfercharges.MaxLength = 0
        Me.TRPTransfercharges.Name = "TRPTransfercharges"
        Me.TRPTransfercharges.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRPTransfercharges.Size = New System.Drawing.Size(107, 20)
        Me.TRPTransfercharges.TabIndex = 1
        Me.TRPTransfercharges.Text = "0,00"
        Me.TRPTransfercharges.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TRPNetTransferred.AcceptsReturn = True
        Me.TRPNetTransferred.BackColor = System.Drawing.SystemColors.Window
        Me.TRPNetTransferred.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TRPNetTransferred.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TRPNetTransferred.Location = New System.Drawing.Point(304, 32)
        Me.TRPNetTransferred.MaxLength = 0
        Me.TRPNetTransferred.Name = "TRPNetTransferred"
        Me.TRPNetTransferred.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRPNetTransferred.Size = New System.Drawing.Size(97, 20)
        Me.TRPNetTransferred.TabIndex = 2
        Me.TRPNetTransferred.Text = "0,00"
        Me.TRPNetTransferred.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TRPLabel3.BackColor = System.Drawing.SystemColors.Control
        Me.TRPLabel3.Cursor = System.Windows.Forms.Cursors.Default
        Me.TRPLabel3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TRPLabel3.Location = New System.Drawing.Point(89, 16)
        Me.TRPLabel3.Name = "TRPLabel3"
        Me.TRPLabel3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRPLabel3.Size = New System.Drawing.Size(108, 15)
        Me.TRPLabel3.TabIndex = 18
        Me.TRPLabel3.Text = "Gross charged"
        Me.TRPLabel3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.TRPLabel5.BackColor = System.Drawing.SystemColors.Control
        Me.TRPLabel5.Cursor = System.Windows.Forms.Cursors.Default
        Me.TRPLabel5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TRPLabel5.Location = New System.Drawing.Point(197, 16)
        Me.TRPLabel5.Name = "TRPLabel5"
        Me.TRPLabel5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRPLabel5.Size = New System.Drawing.Size(107, 15)
        Me.TRPLabel5.TabIndex = 17
        Me.TRPLabel5.Text = "Expend. in Italy"
        Me.TRPLabel5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.TRPLabel7.BackColor = System.Drawing.SystemColors.Control
        Me.TRPLabel7.Cursor = System.Windows.Forms.Cursors.Default
        Me.TRPLabel7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TRPLabel7.Location = New System.Drawing.Point(304, 16)
        Me.TRPLabel7.Name = "TRPLabel7"
        Me.TRPLabel7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRPLabel7.Size = New System.Drawing.Size(97, 15)
        Me.TRPLabel7.TabIndex = 16
        Me.TRPLabel7.Text = "Net Euro Sent"
        Me.TRPLabel7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.TRPIddate.AcceptsReturn = True
        Me.TRPIddate.BackColor = System.Drawing.SystemColors.Window
        Me.TRPIddate.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TRPIddate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TRPIddate.Location = New System.Drawing.Point(129, 39)
        Me.TRPIddate.MaxLength = 10
        Me.TRPIddate.Name = "TRPIddate"
        Me.TRPIddate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRPIddate.Size = New System.Drawing.Size(69, 20)
        Me.TRPIddate.TabIndex = 37
        Me.TRPNumReg.AcceptsReturn = True
        Me.TRPNumReg.BackColor = System.Drawing.SystemColors.Info
        Me.TRPNumReg.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TRPNumReg.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TRPNumReg.Location = New System.Drawing.Point(238, 405)
        Me.TRPNumReg.MaxLength = 0
        Me.TRPNumReg.Name = "TRPNumReg"
        Me.TRPNumReg.ReadOnly = True
        Me.TRPNumReg.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRPNumReg.Size = New System.Drawing.Size(123, 20)
        Me.TRPNumReg.TabIndex = 48
        Me.TRPNumReg.TabStop = False
        Me.TRPCommand1.BackColor = System.Drawing.SystemColors.Control
        Me.TRPCommand1.Cursor = System.Windows.Forms.Cursors.Default
        Me.TRPCommand1.Enabled = False
        Me.TRPCommand1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.TRPCommand1.Image = CType(resources.GetObject("TRPCommand1.Image"), System.Drawing.Image)
        Me.TRPCommand1.Location = New System.Drawing.Point(385, 379)
        Me.TRPCommand1.Name = "TRPCommand1"
        Me.TRPCommand1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRPCommand1.Size = New System.Drawing.Size(103, 46)
        Me.TRPCommand1.TabIndex = 50
        Me.TRPCommand1.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.TRPCommand1.UseVisualStyleBackColor = False
        Me.TRPDcContatto.FormattingEnabled = True
        Me.TRPDcContatto.Location = New System.Drawing.Point(195, 351)
        Me.TRPDcContatto.Name = "TRPDcContatto"
        Me.TRPDcContatto.Size = New System.Drawing.Size(420, 21)
        Me.TRPDcContatto.TabIndex = 49
        Me.TRPDCBanca1.FormattingEnabled = True
        Me.TRPDCBanca1.Location = New System.Drawing.Point(195, 267)
        Me.TRPDCBanca1.Name = "TRPDCBanca1"
        Me.TRPDCBanca1.Size = New System.Drawing.Size(418, 21)
        Me.TRPDCBanca1.TabIndex = 45
        Me.TRPDcSpese.FormattingEnabled = True
        Me.TRPDcSpese.Location = New System.Drawing.Point(195, 307)
        Me.TRPDcSpese.Name = "TRPDcSpese"
        Me.TRPDcSpese.Size = New System.Drawing.Size(420, 21)
        Me.TRPDcSpese.TabIndex = 46
        Me.TRPDCSedeAmm.FormattingEnabled = True
        Me.TRPDCSedeAmm.Location = New System.Drawing.Point(424, 80)
        Me.TRPDCSedeAmm.Name = "TRPDCSedeAmm"
        Me.TRPDCSedeAmm.Size = New System.Drawing.Size(145, 21)
        Me.TRPDCSedeAmm.TabIndex = 41
        Me.TRPComboSede.FormattingEnabled = True
        Me.TRPComboSede.Location = New System.Drawing.Point(129, 80)
        Me.TRPComboSede.Name = "TRPComboSede"
        Me.TRPComboSede.Size = New System.Drawing.Size(145, 21)
        Me.TRPComboSede.TabIndex = 39
        Me.TRPDcProgetto.FormattingEnabled = True
        Me.TRPDcProgetto.Location = New System.Drawing.Point(129, 59)
        Me.TRPDcProgetto.Name = "TRPDcProgetto"
        Me.TRPDcProgetto.Size = New System.Drawing.Size(440, 21)
        Me.TRPDcProgetto.TabIndex = 38
        Me.TRPLabel11.BackColor = System.Drawing.SystemColors.Control
        Me.TRPLabel11.Cursor = System.Windows.Forms.Cursors.Default
        Me.TRPLabel11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TRPLabel11.Location = New System.Drawing.Point(238, 388)
        Me.TRPLabel11.Name = "TRPLabel11"
        Me.TRPLabel11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRPLabel11.Size = New System.Drawing.Size(123, 15)
        Me.TRPLabel11.TabIndex = 60
        Me.TRPLabel11.Text = "Transaction Nr."
        Me.TRPLabel11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.TRPLabel6.BackColor = System.Drawing.SystemColors.Control
        Me.TRPLabel6.Cursor = System.Windows.Forms.Cursors.Default
        Me.TRPLabel6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TRPLabel6.Location = New System.Drawing.Point(18, 104)
        Me.TRPLabel6.Name = "TRPLabel6"
        Me.TRPLabel6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRPLabel6.Size = New System.Drawing.Size(105, 15)
        Me.TRPLabel6.TabIndex = 59
        Me.TRPLabel6.Text = "Description"
        Me.TRPLabel6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TRPLabel20.BackColor = System.Drawing.SystemColors.Control
        Me.TRPLabel20.Cursor = System.Windows.Forms.Cursors.Default
        Me.TRPLabel20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TRPLabel20.Location = New System.Drawing.Point(24, 329)
        Me.TRPLabel20.Name = "TRPLabel20"
        Me.TRPLabel20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRPLabel20.Size = New System.Drawing.Size(135, 15)
        Me.TRPLabel20.TabIndex = 58
        Me.TRPLabel20.Text = "Partner account"
        Me.TRPLabel20.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TRPLabel24.BackColor = System.Drawing.SystemColors.Control
        Me.TRPLabel24.Cursor = System.Windows.Forms.Cursors.Default
        Me.TRPLabel24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TRPLabel24.Location = New System.Drawing.Point(277, 83)
        Me.TRPLabel24.Name = "TRPLabel24"
        Me.TRPLabel24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRPLabel24.Size = New System.Drawing.Size(140, 15)
        Me.TRPLabel24.TabIndex = 57
        Me.TRPLabel24.Text = "Field"
        Me.TRPLabel24.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.TRPLabel1.BackColor = System.Drawing.SystemColors.Control
        Me.TRPLabel1.Cursor = System.Windows.Forms.Cursors.Default
        Me.TRPLabel1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TRPLabel1.Location = New System.Drawing.Point(18, 42)
        Me.TRPLabel1.Name = "TRPLabel1"
        Me.TRPLabel1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRPLabel1.Size = New System.Drawing.Size(105, 15)
        Me.TRPLabel1.TabIndex = 56
        Me.TRPLabel1.Text = "Date"
        Me.TRPLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TRPLabel2.BackColor = System.Drawing.SystemColors.Control
        Me.TRPLabel2.Cursor = System.Windows.Forms.Cursors.Default
        Me.TRPLabel2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TRPLabel2.Location = New System.Drawing.Point(18, 62)
        Me.TRPLabel2.Name = "TRPLabel2"
        Me.TRPLabel2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRPLabel2.Size = New System.Drawing.Size(105, 15)
        Me.TRPLabel2.TabIndex = 55
        Me.TRPLabel2.Text = "Project"
        Me.TRPLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TRPLabel22.BackColor = System.Drawing.SystemColors.Control
        Me.TRPLabel22.Cursor = System.Windows.Forms.Cursors.Default
        Me.TRPLabel22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TRPLabel22.Location = New System.Drawing.Point(18, 83)
        Me.TRPLabel22.Name = "TRPLabel22"
        Me.TRPLabel22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRPLabel22.Size = New System.Drawing.Size(105, 15)
        Me.TRPLabel22.TabIndex = 54
        Me.TRPLabel22.Text = "Branch"
        Me.TRPLabel22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TRPLabel27.BackColor = System.Drawing.SystemColors.Control
        Me.TRPLabel27.Cursor = System.Windows.Forms.Cursors.Default
        Me.TRPLabel27.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TRPLabel27.Location = New System.Drawing.Point(24, 351)
        Me.TRPLabel27.Name = "TRPLabel27"
        Me.TRPLabel27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRPLabel27.Size = New System.Drawing.Size(127, 15)
        Me.TRPLabel27.TabIndex = 53
        Me.TRPLabel27.Text = "BADGE"
        Me.TRPLabel27.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TRPLabel12.BackColor = System.Drawing.SystemColors.Control
        Me.TRPLabel12.Cursor = System.Windows.Forms.Cursors.Default
        Me.TRPLabel12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TRPLabel12.Location = New System.Drawing.Point(24, 307)
        Me.TRPLabel12.Name = "TRPLabel12"
        Me.TRPLabel12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRPLabel12.Size = New System.Drawing.Size(127, 15)
        Me.TRPLabel12.TabIndex = 52
        Me.TRPLabel12.Text = "Expense account"
        Me.TRPLabel12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TRPLabel13.BackColor = System.Drawing.SystemColors.Control
        Me.TRPLabel13.Cursor = System.Windows.Forms.Cursors.Default
        Me.TRPLabel13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TRPLabel13.Location = New System.Drawing.Point(24, 270)
        Me.TRPLabel13.Name = "TRPLabel13"
        Me.TRPLabel13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRPLabel13.Size = New System.Drawing.Size(127, 15)
        Me.TRPLabel13.TabIndex = 51
        Me.TRPLabel13.Text = "Account to be debited"
        Me.TRPLabel13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TRPLabel21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TRPLabel21.Cursor = System.Windows.Forms.Cursors.Default
        Me.TRPLabel21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TRPLabel21.ForeColor = System.Drawing.Color.White
        Me.TRPLabel21.Location = New System.Drawing.Point(-47, 0)
        Me.TRPLabel21.Name = "TRPLabel21"
        Me.TRPLabel21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRPLabel21.Size = New System.Drawing.Size(697, 29)
        Me.TRPLabel21.TabIndex = 40
        Me.TRPLabel21.Text = "Transfers to Project Partners"
        Me.TRPLabel21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Button1.BackColor = System.Drawing.SystemColors.Control
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button1.Location = New System.Drawing.Point(678, 36)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4)
        Me.Button1.Name = "Button1"
        Me.Button1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button1.Size = New System.Drawing.Size(112, 58)
        Me.Button1.TabIndex = 86
        Me.Button1.Text = "Funds Projects/locations"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button1.UseVisualStyleBackColor = False
        Me.ToolTip3.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label35.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label35.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label35.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label35.ForeColor = System.Drawing.Color.White
        Me.Label35.Location = New System.Drawing.Point(-102, 0)
        Me.Label35.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label35.Name = "Label35"
        Me.Label35.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label35.Size = New System.Drawing.Size(1637, 31)
        Me.Label35.TabIndex = 87
        Me.Label35.Text = "Bookkeeping"
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Button25.BackColor = System.Drawing.SystemColors.Control
        Me.Button25.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button25.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button25.Image = CType(resources.GetObject("Button25.Image"), System.Drawing.Image)
        Me.Button25.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button25.Location = New System.Drawing.Point(932, 34)
        Me.Button25.Margin = New System.Windows.Forms.Padding(4)
        Me.Button25.Name = "Button25"
        Me.Button25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button25.Size = New System.Drawing.Size(112, 58)
        Me.Button25.TabIndex = 123
        Me.Button25.Text = "Kind of Deb/Creditor"
        Me.Button25.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button25.UseVisualStyleBackColor = False
        Me.Button2.BackColor = System.Drawing.SystemColors.Control
        Me.Button2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.Location = New System.Drawing.Point(1186, 36)
        Me.Button2.Margin = New System.Windows.Forms.Padding(4)
        Me.Button2.Name = "Button2"
        Me.Button2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button2.Size = New System.Drawing.Size(112, 58)
        Me.Button2.TabIndex = 124
        Me.Button2.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button2.UseVisualStyleBackColor = False
        Me.Button5.BackColor = System.Drawing.SystemColors.Control
        Me.Button5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button5.Location = New System.Drawing.Point(805, 36)
        Me.Button5.Margin = New System.Windows.Forms.Padding(4)
        Me.Button5.Name = "Button5"
        Me.Button5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button5.Size = New System.Drawing.Size(112, 58)
        Me.Button5.TabIndex = 125
        Me.Button5.Text = "Bookkeeping"
        Me.Button5.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button5.UseVisualStyleBackColor = False
        Me.Label41.BackColor = System.Drawing.SystemColors.Control
        Me.Label41.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label41.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label41.Location = New System.Drawing.Point(14, 76)
        Me.Label41.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label41.Name = "Label41"
        Me.Label41.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label41.Size = New System.Drawing.Size(161, 15)
        Me.Label41.TabIndex = 167
        Me.Label41.Text = "Last Rcd. Number"
        Me.Label41.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LastNrPn.AcceptsReturn = True
        Me.LastNrPn.BackColor = System.Drawing.SystemColors.Info
        Me.LastNrPn.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.LastNrPn.ForeColor = System.Drawing.SystemColors.WindowText
        Me.LastNrPn.Location = New System.Drawing.Point(177, 73)
        Me.LastNrPn.Margin = New System.Windows.Forms.Padding(4)
        Me.LastNrPn.MaxLength = 0
        Me.LastNrPn.Name = "LastNrPn"
        Me.LastNrPn.ReadOnly = True
        Me.LastNrPn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LastNrPn.Size = New System.Drawing.Size(101, 20)
        Me.LastNrPn.TabIndex = 166
        Me.LastNrPn.TabStop = False
        Me.LastNrPn.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Button6.BackColor = System.Drawing.SystemColors.Control
        Me.Button6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button6.Location = New System.Drawing.Point(1059, 34)
        Me.Button6.Margin = New System.Windows.Forms.Padding(4)
        Me.Button6.Name = "Button6"
        Me.Button6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button6.Size = New System.Drawing.Size(112, 58)
        Me.Button6.TabIndex = 168
        Me.Button6.Text = "Enable Tabs"
        Me.Button6.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button6.UseVisualStyleBackColor = False
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1432, 795)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Label41)
        Me.Controls.Add(Me.LastNrPn)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button25)
        Me.Controls.Add(Me.Label35)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.TabControl2)
        Me.Controls.Add(Me.Command4)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 84)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "I_PD"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Npw - Non Profit World"
        CType(Me.Elenco, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage20.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.TabPage17.ResumeLayout(False)
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.TabPage12.ResumeLayout(False)
        Me.BPLGroupBox1.ResumeLayout(False)
        Me.BPLGroupBox1.PerformLayout()
        Me.BPLFrame2.ResumeLayout(False)
        Me.BPLFrame2.PerformLayout()
        Me.TabPage11.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.RAFrame1.ResumeLayout(False)
        Me.RAFrame1.PerformLayout()
        CType(Me.RADataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.RAFrame3.ResumeLayout(False)
        Me.GroupBox14.ResumeLayout(False)
        Me.GroupBox14.PerformLayout()
        Me.TabPage10.ResumeLayout(False)
        Me.GroupBox17.ResumeLayout(False)
        Me.GroupBox17.PerformLayout()
        Me.BPFrame3.ResumeLayout(False)
        Me.BPFrame3.PerformLayout()
        Me.GroupBox16.ResumeLayout(False)
        Me.GroupBox16.PerformLayout()
        Me.BPFrame2.ResumeLayout(False)
        Me.BPFrame2.PerformLayout()
        Me.BPFrame1.ResumeLayout(False)
        Me.BPFrame1.PerformLayout()
        CType(Me.BPDataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage9.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        Me.GCFrame7.ResumeLayout(False)
        Me.TabPage8.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.SAFrame3.ResumeLayout(False)
        Me.ScdFrame1.ResumeLayout(False)
        Me.ScdFrame1.PerformLayout()
        Me.ScdFrame4.ResumeLayout(False)
        Me.ScdFrame4.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.IFrame3.ResumeLayout(False)
        Me.ICPFrame1.ResumeLayout(False)
        Me.ICPFrame1.PerformLayout()
        Me.ICPFrame4.ResumeLayout(False)
        Me.ICPFrame4.PerformLayout()
        Me.TabPage7.ResumeLayout(False)
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.TabPage6.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.Frame4IDP.ResumeLayout(False)
        Me.Frame4IDP.PerformLayout()
        Me.TabPage5.ResumeLayout(False)
        Me.GroupBox12.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        Me.TabControl2.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage13.ResumeLayout(False)
        Me.GroupBox15.ResumeLayout(False)
        Me.BP24Panel1.ResumeLayout(False)
        Me.BP24Panel1.PerformLayout()
        CType(Me.BP24_DGBustaPaga, System.ComponentModel.ISupportInitialize).EndInit()
        Me.BP24Frame2.ResumeLayout(False)
        Me.BP24Frame2.PerformLayout()
        Me.BP24Frame1.ResumeLayout(False)
        Me.BP24Frame1.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        Me.RALFRALme1.ResumeLayout(False)
        Me.RALFRALme1.PerformLayout()
        Me.RALFrame2.ResumeLayout(False)
        Me.RALFrame2.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.TRFrame2.ResumeLayout(False)
        Me.TRFrame2.PerformLayout()
        Me.TRFrame1.ResumeLayout(False)
        Me.TRFrame1.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox13.ResumeLayout(False)
        Me.GroupBox13.PerformLayout()
        Me.TRPFrame2.ResumeLayout(False)
        Me.TRPFrame2.PerformLayout()
        Me.TRPFrame1.ResumeLayout(False)
        Me.TRPFrame1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
