Partial Class I_PD
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart6()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(I_PD))
        Me.BPLabel29.Text = "View: Digit B.Items"
        Me.BPLabel29.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BPLabel24.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.BPLabel24.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLabel24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLabel24.Location = New System.Drawing.Point(328, 8)
        Me.BPLabel24.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLabel24.Name = "BPLabel24"
        Me.BPLabel24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLabel24.Size = New System.Drawing.Size(105, 15)
        Me.BPLabel24.TabIndex = 102
        Me.BPLabel24.Text = "Project A ----> Z"
        Me.BPLabel24.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BPLabel2.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.BPLabel2.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLabel2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLabel2.Location = New System.Drawing.Point(456, 8)
        Me.BPLabel2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLabel2.Name = "BPLabel2"
        Me.BPLabel2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLabel2.Size = New System.Drawing.Size(83, 15)
        Me.BPLabel2.TabIndex = 101
        Me.BPLabel2.Text = "Clear filters"
        Me.BPLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BPLabel9.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.BPLabel9.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLabel9.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BPLabel9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLabel9.Location = New System.Drawing.Point(11, 28)
        Me.BPLabel9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLabel9.Name = "BPLabel9"
        Me.BPLabel9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLabel9.Size = New System.Drawing.Size(161, 15)
        Me.BPLabel9.TabIndex = 68
        Me.BPLabel9.Text = "Budget Item  (F9  -> END)"
        Me.BPLabel9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BPLabel11.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.BPLabel11.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLabel11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLabel11.Location = New System.Drawing.Point(623, 28)
        Me.BPLabel11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLabel11.Name = "BPLabel11"
        Me.BPLabel11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLabel11.Size = New System.Drawing.Size(65, 15)
        Me.BPLabel11.TabIndex = 67
        Me.BPLabel11.Text = "Euro"
        Me.BPLabel11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.BPLabel12.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.BPLabel12.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLabel12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLabel12.Location = New System.Drawing.Point(11, 49)
        Me.BPLabel12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLabel12.Name = "BPLabel12"
        Me.BPLabel12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLabel12.Size = New System.Drawing.Size(97, 15)
        Me.BPLabel12.TabIndex = 66
        Me.BPLabel12.Text = "Description"
        Me.BPLabel12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.BPLabel13.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.BPLabel13.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLabel13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLabel13.Location = New System.Drawing.Point(623, 49)
        Me.BPLabel13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLabel13.Name = "BPLabel13"
        Me.BPLabel13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLabel13.Size = New System.Drawing.Size(65, 15)
        Me.BPLabel13.TabIndex = 65
        Me.BPLabel13.Text = "Ref nr"
        Me.BPLabel13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'TabPage9
        Me.TabPage9.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage9.Controls.Add(Me.GroupBox7)
        Me.TabPage9.Location = New System.Drawing.Point(4, 49)
        Me.TabPage9.Name = "TabPage9"
        Me.TabPage9.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage9.Size = New System.Drawing.Size(1410, 641)
        Me.TabPage9.TabIndex = 4
        Me.TabPage9.Text = "Account diversion"
        'GroupBox7
        Me.GroupBox7.Controls.Add(Me.CmdClean9)
        Me.GroupBox7.Controls.Add(Me.GCOption13)
        Me.GroupBox7.Controls.Add(Me.GCLabel21)
        Me.GroupBox7.Controls.Add(Me.GCCheck3)
        Me.GroupBox7.Controls.Add(Me.GCOption15)
        Me.GroupBox7.Controls.Add(Me.GCOption14)
        Me.GroupBox7.Controls.Add(Me.GCDescrizione)
        Me.GroupBox7.Controls.Add(Me.GCNumerotransazione_C)
        Me.GroupBox7.Controls.Add(Me.GCNumerotransazione_S)
        Me.GroupBox7.Controls.Add(Me.GCV_Valuta)
        Me.GroupBox7.Controls.Add(Me.GCV_Euro)
        Me.GroupBox7.Controls.Add(Me.IGCddate)
        Me.GroupBox7.Controls.Add(Me.GCCommand1)
        Me.GroupBox7.Controls.Add(Me.GCDcSede)
        Me.GroupBox7.Controls.Add(Me.GCDcProgetto)
        Me.GroupBox7.Controls.Add(Me.GCFrame7)
        Me.GroupBox7.Controls.Add(Me.GCDC_Valuta)
        Me.GroupBox7.Controls.Add(Me.GCDcCTransitorio)
        Me.GroupBox7.Controls.Add(Me.GCDcSedeAmm)
        Me.GroupBox7.Controls.Add(Me.GCDCDebito)
        Me.GroupBox7.Controls.Add(Me.GCDcContatto2)
        Me.GroupBox7.Controls.Add(Me.GCLabel12)
        Me.GroupBox7.Controls.Add(Me.GCLabel31)
        Me.GroupBox7.Controls.Add(Me.GCLabel28)
        Me.GroupBox7.Controls.Add(Me.GCLabel33)
        Me.GroupBox7.Controls.Add(Me.GCLabel32)
        Me.GroupBox7.Controls.Add(Me.GCLabel30)
        Me.GroupBox7.Controls.Add(Me.GCLabel29)
        Me.GroupBox7.Controls.Add(Me.GCLabel8)
        Me.GroupBox7.Controls.Add(Me.GCLabel4)
        Me.GroupBox7.Controls.Add(Me.GCLabel6)
        Me.GroupBox7.Controls.Add(Me.GCLabel5)
        Me.GroupBox7.Controls.Add(Me.GCLabel14)
        Me.GroupBox7.Controls.Add(Me.GCLabel1)
        Me.GroupBox7.Controls.Add(Me.GCLabel2)
        Me.GroupBox7.Controls.Add(Me.GCLabel22)
        Me.GroupBox7.Controls.Add(Me.GCLabel10)
        Me.GroupBox7.Location = New System.Drawing.Point(322, 93)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(766, 455)
        Me.GroupBox7.TabIndex = 121
        Me.GroupBox7.TabStop = False
        'CmdClean9
        Me.CmdClean9.BackColor = System.Drawing.SystemColors.Control
        Me.CmdClean9.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdClean9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdClean9.Image = CType(resources.GetObject("CmdClean9.Image"), System.Drawing.Image)
        Me.CmdClean9.Location = New System.Drawing.Point(19, 400)
        Me.CmdClean9.Name = "CmdClean9"
        Me.CmdClean9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdClean9.Size = New System.Drawing.Size(103, 46)
        Me.CmdClean9.TabIndex = 121
        Me.CmdClean9.TabStop = False
        Me.CmdClean9.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.CmdClean9.UseVisualStyleBackColor = False
        'GCOption13
        Me.GCOption13.BackColor = System.Drawing.SystemColors.Control
        Me.GCOption13.Checked = True
        Me.GCOption13.Cursor = System.Windows.Forms.Cursors.Default
        Me.GCOption13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GCOption13.Location = New System.Drawing.Point(540, 107)
        Me.GCOption13.Name = "GCOption13"
        Me.GCOption13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GCOption13.Size = New System.Drawing.Size(17, 15)
        Me.GCOption13.TabIndex = 120
        Me.GCOption13.TabStop = True
        Me.GCOption13.UseVisualStyleBackColor = False
        'GCLabel21
        Me.GCLabel21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GCLabel21.Cursor = System.Windows.Forms.Cursors.Default
        Me.GCLabel21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GCLabel21.ForeColor = System.Drawing.Color.White
        Me.GCLabel21.Location = New System.Drawing.Point(-359, 0)
        Me.GCLabel21.Name = "GCLabel21"
        Me.GCLabel21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GCLabel21.Size = New System.Drawing.Size(1489, 29)
        Me.GCLabel21.TabIndex = 97
        Me.GCLabel21.Text = "Diversion between Hq/projects"
        Me.GCLabel21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'GCCheck3
        Me.GCCheck3.BackColor = System.Drawing.SystemColors.Control
        Me.GCCheck3.Cursor = System.Windows.Forms.Cursors.Default
        Me.GCCheck3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GCCheck3.Location = New System.Drawing.Point(716, 184)
        Me.GCCheck3.Name = "GCCheck3"
        Me.GCCheck3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GCCheck3.Size = New System.Drawing.Size(17, 17)
        Me.GCCheck3.TabIndex = 117
        Me.GCCheck3.UseVisualStyleBackColor = False
        'GCOption15
        Me.GCOption15.BackColor = System.Drawing.SystemColors.Control
        Me.GCOption15.Cursor = System.Windows.Forms.Cursors.Default
        Me.GCOption15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GCOption15.Location = New System.Drawing.Point(240, 107)
        Me.GCOption15.Name = "GCOption15"
        Me.GCOption15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GCOption15.Size = New System.Drawing.Size(17, 15)
        Me.GCOption15.TabIndex = 113
        Me.GCOption15.TabStop = True
        Me.GCOption15.UseVisualStyleBackColor = False
        'GCOption14
        Me.GCOption14.BackColor = System.Drawing.SystemColors.Control
        Me.GCOption14.Cursor = System.Windows.Forms.Cursors.Default
        Me.GCOption14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GCOption14.Location = New System.Drawing.Point(442, 107)
        Me.GCOption14.Name = "GCOption14"
        Me.GCOption14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GCOption14.Size = New System.Drawing.Size(17, 15)
        Me.GCOption14.TabIndex = 112
        Me.GCOption14.TabStop = True
        Me.GCOption14.UseVisualStyleBackColor = False
        'GCDescrizione
        Me.GCDescrizione.AcceptsReturn = True
        Me.GCDescrizione.BackColor = System.Drawing.SystemColors.Window
        Me.GCDescrizione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.GCDescrizione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GCDescrizione.Location = New System.Drawing.Point(105, 182)
        Me.GCDescrizione.MaxLength = 60
        Me.GCDescrizione.Name = "GCDescrizione"
        Me.GCDescrizione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GCDescrizione.Size = New System.Drawing.Size(321, 20)
        Me.GCDescrizione.TabIndex = 91
        Me.GCDescrizione.Text = "Account diversion"
        'GCNumerotransazione_C
        Me.GCNumerotransazione_C.AcceptsReturn = True
        Me.GCNumerotransazione_C.BackColor = System.Drawing.SystemColors.Info
        Me.GCNumerotransazione_C.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.GCNumerotransazione_C.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GCNumerotransazione_C.Location = New System.Drawing.Point(542, 426)
        Me.GCNumerotransazione_C.MaxLength = 0
        Me.GCNumerotransazione_C.Name = "GCNumerotransazione_C"
        Me.GCNumerotransazione_C.ReadOnly = True
        Me.GCNumerotransazione_C.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GCNumerotransazione_C.Size = New System.Drawing.Size(90, 20)
        Me.GCNumerotransazione_C.TabIndex = 109
        Me.GCNumerotransazione_C.TabStop = False
        'GCNumerotransazione_S
        Me.GCNumerotransazione_S.AcceptsReturn = True
        Me.GCNumerotransazione_S.BackColor = System.Drawing.SystemColors.Info
        Me.GCNumerotransazione_S.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.GCNumerotransazione_S.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GCNumerotransazione_S.Location = New System.Drawing.Point(452, 426)
        Me.GCNumerotransazione_S.MaxLength = 0
        Me.GCNumerotransazione_S.Name = "GCNumerotransazione_S"
        Me.GCNumerotransazione_S.ReadOnly = True
        Me.GCNumerotransazione_S.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GCNumerotransazione_S.Size = New System.Drawing.Size(90, 20)
        Me.GCNumerotransazione_S.TabIndex = 108
        Me.GCNumerotransazione_S.TabStop = False
        'GCV_Valuta
        Me.GCV_Valuta.AcceptsReturn = True
        Me.GCV_Valuta.BackColor = System.Drawing.Color.White
        Me.GCV_Valuta.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.GCV_Valuta.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GCV_Valuta.Location = New System.Drawing.Point(504, 182)
        Me.GCV_Valuta.MaxLength = 0
        Me.GCV_Valuta.Name = "GCV_Valuta"
        Me.GCV_Valuta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GCV_Valuta.Size = New System.Drawing.Size(97, 20)
        Me.GCV_Valuta.TabIndex = 93
        Me.GCV_Valuta.TabStop = False
        Me.GCV_Valuta.Text = "0,00"
        Me.GCV_Valuta.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'GCV_Euro
        Me.GCV_Euro.AcceptsReturn = True
        Me.GCV_Euro.BackColor = System.Drawing.Color.White
        Me.GCV_Euro.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.GCV_Euro.ForeColor = System.Drawing.SystemColors.WindowText
        Me.GCV_Euro.Location = New System.Drawing.Point(601, 182)
        Me.GCV_Euro.MaxLength = 0
        Me.GCV_Euro.Name = "GCV_Euro"
        Me.GCV_Euro.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GCV_Euro.Size = New System.Drawing.Size(89, 20)
        Me.GCV_Euro.TabIndex = 94
        Me.GCV_Euro.TabStop = False
        Me.GCV_Euro.Text = "0,00"
        Me.GCV_Euro.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'IGCddate
        Me.IGCddate.AcceptsReturn = True
        Me.IGCddate.BackColor = System.Drawing.SystemColors.Window
        Me.IGCddate.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.IGCddate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.IGCddate.Location = New System.Drawing.Point(108, 46)
        Me.IGCddate.MaxLength = 0
        Me.IGCddate.Name = "IGCddate"
        Me.IGCddate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.IGCddate.Size = New System.Drawing.Size(72, 20)
        Me.IGCddate.TabIndex = 85
        'GCCommand1
        Me.GCCommand1.BackColor = System.Drawing.SystemColors.Control
        Me.GCCommand1.Cursor = System.Windows.Forms.Cursors.Default
        Me.GCCommand1.Enabled = False
        Me.GCCommand1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.GCCommand1.Image = CType(resources.GetObject("GCCommand1.Image"), System.Drawing.Image)
        Me.GCCommand1.Location = New System.Drawing.Point(645, 400)
        Me.GCCommand1.Name = "GCCommand1"
        Me.GCCommand1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GCCommand1.Size = New System.Drawing.Size(103, 46)
        Me.GCCommand1.TabIndex = 96
        Me.GCCommand1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.GCCommand1.UseVisualStyleBackColor = False
        'GCDcSede
        Me.GCDcSede.FormattingEnabled = True
        Me.GCDcSede.Location = New System.Drawing.Point(107, 73)
        Me.GCDcSede.Name = "GCDcSede"
        Me.GCDcSede.Size = New System.Drawing.Size(171, 21)
        Me.GCDcSede.TabIndex = 87
        'GCDcProgetto
        Me.GCDcProgetto.FormattingEnabled = True
        Me.GCDcProgetto.Location = New System.Drawing.Point(287, 46)
        Me.GCDcProgetto.Name = "GCDcProgetto"
        Me.GCDcProgetto.Size = New System.Drawing.Size(345, 21)
        Me.GCDcProgetto.TabIndex = 86
        'GCFrame7
        Me.GCFrame7.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.GCFrame7.Controls.Add(Me.GCOption10)
        Me.GCFrame7.Controls.Add(Me.GCOption11)
        Me.GCFrame7.Controls.Add(Me.GCOption12)
        Me.GCFrame7.Controls.Add(Me.GCDcContatto4)
        Me.GCFrame7.Controls.Add(Me.GCDcSedeAmm1)
        Me.GCFrame7.Controls.Add(Me.GCDcSede1)
        Me.GCFrame7.Controls.Add(Me.GCDcProgetto1)
        Me.GCFrame7.Controls.Add(Me.GCDcCredito)
        Me.GCFrame7.Controls.Add(Me.GCLabel9)
        Me.GCFrame7.Controls.Add(Me.GCLabel24)
        Me.GCFrame7.Controls.Add(Me.GCLabel7)
        Me.GCFrame7.Controls.Add(Me.GCLabel16)
        Me.GCFrame7.Controls.Add(Me.GCLabel3)
        Me.GCFrame7.Controls.Add(Me.GCLabel11)
        Me.GCFrame7.Controls.Add(Me.GCLabel25)
        Me.GCFrame7.Controls.Add(Me.GCLabel27)
        Me.GCFrame7.ForeColor = System.Drawing.Color.White
        Me.GCFrame7.Location = New System.Drawing.Point(19, 213)
        Me.GCFrame7.Name = "GCFrame7"
        Me.GCFrame7.Padding = New System.Windows.Forms.Padding(0)
        Me.GCFrame7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GCFrame7.Size = New System.Drawing.Size(729, 154)
        Me.GCFrame7.TabIndex = 98
        Me.GCFrame7.TabStop = False
        Me.GCFrame7.Text = "Credit"
        'GCOption10
        Me.GCOption10.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.GCOption10.Cursor = System.Windows.Forms.Cursors.Default
        Me.GCOption10.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.GCOption10.Location = New System.Drawing.Point(263, 66)
        Me.GCOption10.Name = "GCOption10"
        Me.GCOption10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GCOption10.Size = New System.Drawing.Size(17, 15)
        Me.GCOption10.TabIndex = 40
        Me.GCOption10.TabStop = True
        Me.GCOption10.UseVisualStyleBackColor = False
        'GCOption11
        Me.GCOption11.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.GCOption11.Cursor = System.Windows.Forms.Cursors.Default
        Me.GCOption11.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.GCOption11.Location = New System.Drawing.Point(465, 66)
        Me.GCOption11.Name = "GCOption11"
        Me.GCOption11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GCOption11.Size = New System.Drawing.Size(17, 15)
        Me.GCOption11.TabIndex = 39
        Me.GCOption11.TabStop = True
        Me.GCOption11.UseVisualStyleBackColor = False
        'GCOption12
        Me.GCOption12.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.GCOption12.Checked = True
        Me.GCOption12.Cursor = System.Windows.Forms.Cursors.Default
        Me.GCOption12.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.GCOption12.Location = New System.Drawing.Point(563, 66)
        Me.GCOption12.Name = "GCOption12"
        Me.GCOption12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GCOption12.Size = New System.Drawing.Size(17, 15)
        Me.GCOption12.TabIndex = 38
        Me.GCOption12.TabStop = True
        Me.GCOption12.UseVisualStyleBackColor = False
        'GCDcContatto4
        Me.GCDcContatto4.FormattingEnabled = True
        Me.GCDcContatto4.Location = New System.Drawing.Point(128, 109)
        Me.GCDcContatto4.Name = "GCDcContatto4"
        Me.GCDcContatto4.Size = New System.Drawing.Size(452, 21)
        Me.GCDcContatto4.TabIndex = 14
        'GCDcSedeAmm1
        Me.GCDcSedeAmm1.FormattingEnabled = True
        Me.GCDcSedeAmm1.Location = New System.Drawing.Point(417, 41)
        Me.GCDcSedeAmm1.Name = "GCDcSedeAmm1"
        Me.GCDcSedeAmm1.Size = New System.Drawing.Size(163, 21)
        Me.GCDcSedeAmm1.TabIndex = 12
        'GCDcSede1
        Me.GCDcSede1.FormattingEnabled = True
        Me.GCDcSede1.Location = New System.Drawing.Point(128, 41)
        Me.GCDcSede1.Name = "GCDcSede1"
        Me.GCDcSede1.Size = New System.Drawing.Size(163, 21)
        Me.GCDcSede1.TabIndex = 11
        'GCDcProgetto1
        Me.GCDcProgetto1.FormattingEnabled = True
        Me.GCDcProgetto1.Location = New System.Drawing.Point(128, 16)
        Me.GCDcProgetto1.Name = "GCDcProgetto1"
        Me.GCDcProgetto1.Size = New System.Drawing.Size(345, 21)
        Me.GCDcProgetto1.TabIndex = 10
        'GCDcCredito
        Me.GCDcCredito.FormattingEnabled = True
        Me.GCDcCredito.Location = New System.Drawing.Point(128, 84)
        Me.GCDcCredito.Name = "GCDcCredito"
        Me.GCDcCredito.Size = New System.Drawing.Size(452, 21)
        Me.GCDcCredito.TabIndex = 13
        'GCLabel9
        Me.GCLabel9.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.GCLabel9.Cursor = System.Windows.Forms.Cursors.Default
        Me.GCLabel9.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.GCLabel9.Location = New System.Drawing.Point(482, 66)
        Me.GCLabel9.Name = "GCLabel9"
        Me.GCLabel9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GCLabel9.Size = New System.Drawing.Size(81, 15)
        Me.GCLabel9.TabIndex = 43
        Me.GCLabel9.Text = "Clear filters"
        Me.GCLabel9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'GCLabel24
        Me.GCLabel24.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.GCLabel24.Cursor = System.Windows.Forms.Cursors.Default
        Me.GCLabel24.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.GCLabel24.Location = New System.Drawing.Point(280, 66)
        Me.GCLabel24.Name = "GCLabel24"
        Me.GCLabel24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GCLabel24.Size = New System.Drawing.Size(185, 15)
        Me.GCLabel24.TabIndex = 42
        Me.GCLabel24.Text = "Only B.Items Project A---->Z"
        Me.GCLabel24.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'GCLabel7
        Me.GCLabel7.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.GCLabel7.Cursor = System.Windows.Forms.Cursors.Default
        Me.GCLabel7.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.GCLabel7.Location = New System.Drawing.Point(127, 66)
        Me.GCLabel7.Name = "GCLabel7"
        Me.GCLabel7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GCLabel7.Size = New System.Drawing.Size(136, 15)
        Me.GCLabel7.TabIndex = 41
        Me.GCLabel7.Text = "View: Digit B.Items"
        Me.GCLabel7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'GCLabel16
        Me.GCLabel16.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.GCLabel16.Cursor = System.Windows.Forms.Cursors.Default
        Me.GCLabel16.ForeColor = System.Drawing.Color.White
        Me.GCLabel16.Location = New System.Drawing.Point(8, 19)
        Me.GCLabel16.Name = "GCLabel16"
        Me.GCLabel16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GCLabel16.Size = New System.Drawing.Size(113, 15)
        Me.GCLabel16.TabIndex = 27
        Me.GCLabel16.Text = "Project"
        Me.GCLabel16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'GCLabel3
        Me.GCLabel3.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.GCLabel3.Cursor = System.Windows.Forms.Cursors.Default
        Me.GCLabel3.ForeColor = System.Drawing.Color.White
        Me.GCLabel3.Location = New System.Drawing.Point(8, 44)
        Me.GCLabel3.Name = "GCLabel3"
        Me.GCLabel3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GCLabel3.Size = New System.Drawing.Size(113, 15)
        Me.GCLabel3.TabIndex = 26
        Me.GCLabel3.Text = "Branch"
        Me.GCLabel3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'GCLabel11
        Me.GCLabel11.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.GCLabel11.Cursor = System.Windows.Forms.Cursors.Default
        Me.GCLabel11.ForeColor = System.Drawing.Color.White
        Me.GCLabel11.Location = New System.Drawing.Point(298, 43)
        Me.GCLabel11.Name = "GCLabel11"
        Me.GCLabel11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GCLabel11.Size = New System.Drawing.Size(112, 17)
        Me.GCLabel11.TabIndex = 25
        Me.GCLabel11.Text = "Field"
        Me.GCLabel11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'GCLabel25
        Me.GCLabel25.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.GCLabel25.Cursor = System.Windows.Forms.Cursors.Default
        Me.GCLabel25.ForeColor = System.Drawing.Color.White
        Me.GCLabel25.Location = New System.Drawing.Point(8, 87)
        Me.GCLabel25.Name = "GCLabel25"
        Me.GCLabel25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GCLabel25.Size = New System.Drawing.Size(113, 15)
        Me.GCLabel25.TabIndex = 20
        Me.GCLabel25.Text = "Credit"
        Me.GCLabel25.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'GCLabel27
        Me.GCLabel27.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.GCLabel27.Cursor = System.Windows.Forms.Cursors.Default
        Me.GCLabel27.ForeColor = System.Drawing.Color.White
        Me.GCLabel27.Location = New System.Drawing.Point(8, 112)
        Me.GCLabel27.Name = "GCLabel27"
        Me.GCLabel27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GCLabel27.Size = New System.Drawing.Size(113, 15)
        Me.GCLabel27.TabIndex = 19
        Me.GCLabel27.Text = "Supplier"
        Me.GCLabel27.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'GCDC_Valuta
        Me.GCDC_Valuta.FormattingEnabled = True
        Me.GCDC_Valuta.Location = New System.Drawing.Point(427, 182)
        Me.GCDC_Valuta.Name = "GCDC_Valuta"
        Me.GCDC_Valuta.Size = New System.Drawing.Size(77, 21)
        Me.GCDC_Valuta.TabIndex = 92
        'GCDcCTransitorio
        Me.GCDcCTransitorio.FormattingEnabled = True
        Me.GCDcCTransitorio.Location = New System.Drawing.Point(149, 373)
        Me.GCDcCTransitorio.Name = "GCDcCTransitorio"
        Me.GCDcCTransitorio.Size = New System.Drawing.Size(599, 21)
        Me.GCDcCTransitorio.TabIndex = 95
        'GCDcSedeAmm
        Me.GCDcSedeAmm.FormattingEnabled = True
        Me.GCDcSedeAmm.Location = New System.Drawing.Point(460, 73)
        Me.GCDcSedeAmm.Name = "GCDcSedeAmm"
        Me.GCDcSedeAmm.Size = New System.Drawing.Size(171, 21)
        Me.GCDcSedeAmm.TabIndex = 88
        'GCDCDebito
        Me.GCDCDebito.FormattingEnabled = True
        Me.GCDCDebito.Location = New System.Drawing.Point(105, 125)
        Me.GCDCDebito.Name = "GCDCDebito"
        Me.GCDCDebito.Size = New System.Drawing.Size(452, 21)
        Me.GCDCDebito.TabIndex = 89
        'GCDcContatto2
        Me.GCDcContatto2.FormattingEnabled = True
        Me.GCDcContatto2.Location = New System.Drawing.Point(105, 151)
        Me.GCDcContatto2.Name = "GCDcContatto2"
        Me.GCDcContatto2.Size = New System.Drawing.Size(321, 21)
        Me.GCDcContatto2.TabIndex = 90
        'GCLabel12
        Me.GCLabel12.BackColor = System.Drawing.SystemColors.Control
        Me.GCLabel12.Cursor = System.Windows.Forms.Cursors.Default
        Me.GCLabel12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.GCLabel12.Location = New System.Drawing.Point(19, 154)
        Me.GCLabel12.Name = "GCLabel12"
        Me.GCLabel12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GCLabel12.Size = New System.Drawing.Size(83, 15)
        Me.GCLabel12.TabIndex = 119
        Me.GCLabel12.Text = "Supplier"
        Me.GCLabel12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'GCLabel31
        Me.GCLabel31.BackColor = System.Drawing.SystemColors.Control
        Me.GCLabel31.Cursor = System.Windows.Forms.Cursors.Default
        Me.GCLabel31.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.GCLabel31.Location = New System.Drawing.Point(695, 147)
        Me.GCLabel31.Name = "GCLabel31"
        Me.GCLabel31.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GCLabel31.Size = New System.Drawing.Size(62, 34)
        Me.GCLabel31.TabIndex = 118
        Me.GCLabel31.Text = "Fixed exchange"
        Me.GCLabel31.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'GCLabel28
        Me.GCLabel28.BackColor = System.Drawing.SystemColors.Control
        Me.GCLabel28.Cursor = System.Windows.Forms.Cursors.Default
        Me.GCLabel28.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.GCLabel28.Location = New System.Drawing.Point(459, 107)
        Me.GCLabel28.Name = "GCLabel28"
        Me.GCLabel28.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GCLabel28.Size = New System.Drawing.Size(81, 15)
        Me.GCLabel28.TabIndex = 116
        Me.GCLabel28.Text = "Clear filters"
        Me.GCLabel28.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'GCLabel33
        Me.GCLabel33.BackColor = System.Drawing.SystemColors.Control
        Me.GCLabel33.Cursor = System.Windows.Forms.Cursors.Default
        Me.GCLabel33.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.GCLabel33.Location = New System.Drawing.Point(257, 107)
        Me.GCLabel33.Name = "GCLabel33"
        Me.GCLabel33.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GCLabel33.Size = New System.Drawing.Size(185, 15)
        Me.GCLabel33.TabIndex = 115
        Me.GCLabel33.Text = "Only B.Items Project A---->Z"
        Me.GCLabel33.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'GCLabel32
        Me.GCLabel32.BackColor = System.Drawing.SystemColors.Control
        Me.GCLabel32.Cursor = System.Windows.Forms.Cursors.Default
        Me.GCLabel32.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.GCLabel32.Location = New System.Drawing.Point(104, 107)
        Me.GCLabel32.Name = "GCLabel32"
        Me.GCLabel32.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GCLabel32.Size = New System.Drawing.Size(136, 15)
        Me.GCLabel32.TabIndex = 114
        Me.GCLabel32.Text = "View: Digit B.Items"
        Me.GCLabel32.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'GCLabel30
        Me.GCLabel30.BackColor = System.Drawing.SystemColors.Control
        Me.GCLabel30.Cursor = System.Windows.Forms.Cursors.Default
        Me.GCLabel30.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.GCLabel30.Location = New System.Drawing.Point(24, 376)
        Me.GCLabel30.Name = "GCLabel30"
        Me.GCLabel30.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GCLabel30.Size = New System.Drawing.Size(121, 15)
        Me.GCLabel30.TabIndex = 111
        Me.GCLabel30.Text = "Diversion Account"
        Me.GCLabel30.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'GCLabel29
        Me.GCLabel29.BackColor = System.Drawing.SystemColors.Control
        Me.GCLabel29.Cursor = System.Windows.Forms.Cursors.Default
        Me.GCLabel29.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.GCLabel29.Location = New System.Drawing.Point(356, 429)
        Me.GCLabel29.Name = "GCLabel29"
        Me.GCLabel29.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GCLabel29.Size = New System.Drawing.Size(76, 15)
        Me.GCLabel29.TabIndex = 110
        Me.GCLabel29.Text = "Rkd Nr."
        Me.GCLabel29.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'GCLabel8
        Me.GCLabel8.BackColor = System.Drawing.SystemColors.Control
        Me.GCLabel8.Cursor = System.Windows.Forms.Cursors.Default
        Me.GCLabel8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.GCLabel8.Location = New System.Drawing.Point(601, 166)
        Me.GCLabel8.Name = "GCLabel8"
        Me.GCLabel8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GCLabel8.Size = New System.Drawing.Size(89, 15)
        Me.GCLabel8.TabIndex = 107
        Me.GCLabel8.Text = "Euro"
        Me.GCLabel8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'GCLabel4
        Me.GCLabel4.BackColor = System.Drawing.SystemColors.Control
        Me.GCLabel4.Cursor = System.Windows.Forms.Cursors.Default
        Me.GCLabel4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.GCLabel4.Location = New System.Drawing.Point(440, 166)
        Me.GCLabel4.Name = "GCLabel4"
        Me.GCLabel4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GCLabel4.Size = New System.Drawing.Size(48, 15)
        Me.GCLabel4.TabIndex = 106
        Me.GCLabel4.Text = "Currency"
        Me.GCLabel4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'GCLabel6
        Me.GCLabel6.BackColor = System.Drawing.SystemColors.Control
        Me.GCLabel6.Cursor = System.Windows.Forms.Cursors.Default
        Me.GCLabel6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.GCLabel6.Location = New System.Drawing.Point(504, 166)
        Me.GCLabel6.Name = "GCLabel6"
        Me.GCLabel6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GCLabel6.Size = New System.Drawing.Size(97, 15)
        Me.GCLabel6.TabIndex = 105
        Me.GCLabel6.Text = "Amount"
        Me.GCLabel6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'GCLabel5
        Me.GCLabel5.BackColor = System.Drawing.SystemColors.Control
        Me.GCLabel5.Cursor = System.Windows.Forms.Cursors.Default
        Me.GCLabel5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.GCLabel5.Location = New System.Drawing.Point(19, 185)
        Me.GCLabel5.Name = "GCLabel5"
        Me.GCLabel5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GCLabel5.Size = New System.Drawing.Size(83, 15)
        Me.GCLabel5.TabIndex = 104
        Me.GCLabel5.Text = "Description"
        Me.GCLabel5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'GCLabel14
        Me.GCLabel14.BackColor = System.Drawing.SystemColors.Control
        Me.GCLabel14.Cursor = System.Windows.Forms.Cursors.Default
        Me.GCLabel14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.GCLabel14.Location = New System.Drawing.Point(19, 128)
        Me.GCLabel14.Name = "GCLabel14"
        Me.GCLabel14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GCLabel14.Size = New System.Drawing.Size(83, 15)
        Me.GCLabel14.TabIndex = 103
        Me.GCLabel14.Text = "Debit"
        Me.GCLabel14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'GCLabel1
        Me.GCLabel1.BackColor = System.Drawing.SystemColors.Control
        Me.GCLabel1.Cursor = System.Windows.Forms.Cursors.Default
        Me.GCLabel1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.GCLabel1.Location = New System.Drawing.Point(20, 51)
        Me.GCLabel1.Name = "GCLabel1"
        Me.GCLabel1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GCLabel1.Size = New System.Drawing.Size(83, 15)
        Me.GCLabel1.TabIndex = 102
        Me.GCLabel1.Text = "Date"
        Me.GCLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'GCLabel2
        Me.GCLabel2.BackColor = System.Drawing.SystemColors.Control
        Me.GCLabel2.Cursor = System.Windows.Forms.Cursors.Default
        Me.GCLabel2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.GCLabel2.Location = New System.Drawing.Point(199, 49)
        Me.GCLabel2.Name = "GCLabel2"
        Me.GCLabel2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GCLabel2.Size = New System.Drawing.Size(83, 15)
        Me.GCLabel2.TabIndex = 101
        Me.GCLabel2.Text = "Project"
        Me.GCLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'GCLabel22
        Me.GCLabel22.BackColor = System.Drawing.SystemColors.Control
        Me.GCLabel22.Cursor = System.Windows.Forms.Cursors.Default
        Me.GCLabel22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.GCLabel22.Location = New System.Drawing.Point(19, 78)
        Me.GCLabel22.Name = "GCLabel22"
        Me.GCLabel22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GCLabel22.Size = New System.Drawing.Size(83, 15)
        Me.GCLabel22.TabIndex = 100
        Me.GCLabel22.Text = "Branch"
        Me.GCLabel22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'GCLabel10
        Me.GCLabel10.BackColor = System.Drawing.SystemColors.Control
        Me.GCLabel10.Cursor = System.Windows.Forms.Cursors.Default
        Me.GCLabel10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.GCLabel10.Location = New System.Drawing.Point(287, 76)
        Me.GCLabel10.Name = "GCLabel10"
        Me.GCLabel10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.GCLabel10.Size = New System.Drawing.Size(167, 15)
        Me.GCLabel10.TabIndex = 99
        Me.GCLabel10.Text = "Field"
        Me.GCLabel10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'TabPage8
        Me.TabPage8.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage8.Controls.Add(Me.GroupBox3)
        Me.TabPage8.Location = New System.Drawing.Point(4, 49)
        Me.TabPage8.Name = "TabPage8"
        Me.TabPage8.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage8.Size = New System.Drawing.Size(1410, 641)
        Me.TabPage8.TabIndex = 3
        Me.TabPage8.Text = "Payment - Simple to Simple"
        'GroupBox3
        Me.GroupBox3.Controls.Add(Me.SAFrame3)
        Me.GroupBox3.Controls.Add(Me.SALabel7)
        Me.GroupBox3.Controls.Add(Me.SALabel8)
        Me.GroupBox3.Controls.Add(Me.Label21SA)
        Me.GroupBox3.Controls.Add(Me.SAData_report)
        Me.GroupBox3.Controls.Add(Me.CmdClean8)
        Me.GroupBox3.Controls.Add(Me.SAData)
        Me.GroupBox3.Controls.Add(Me.ScdFrame1)
        Me.GroupBox3.Controls.Add(Me.ScdCommand1)
        Me.GroupBox3.Controls.Add(Me.ScdFrame4)
        Me.GroupBox3.Location = New System.Drawing.Point(251, 106)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(908, 428)
        Me.GroupBox3.TabIndex = 90
        Me.GroupBox3.TabStop = False
        'SAFrame3
        Me.SAFrame3.BackColor = System.Drawing.Color.NavajoWhite
        Me.SAFrame3.Controls.Add(Me.Label50)
        Me.SAFrame3.Controls.Add(Me.SAOption12)
        Me.SAFrame3.Controls.Add(Me.SADcComp)
        Me.SAFrame3.Controls.Add(Me.SAOption11)
        Me.SAFrame3.Controls.Add(Me.SAOption10)
        Me.SAFrame3.Controls.Add(Me.SADCCreditore)
        Me.SAFrame3.Controls.Add(Me.SADCBItem)
        Me.SAFrame3.Controls.Add(Me.SALabel25)
        Me.SAFrame3.Controls.Add(Me.SALabel1)
        Me.SAFrame3.Controls.Add(Me.SALabel26)
        Me.SAFrame3.Controls.Add(Me.SALabel2)
        Me.SAFrame3.Controls.Add(Me.SAComboSedeAmm)
        Me.SAFrame3.Controls.Add(Me.SALabel24)
        Me.SAFrame3.Controls.Add(Me.SALabel22)
        Me.SAFrame3.Controls.Add(Me.SADcProgetto)
        Me.SAFrame3.Controls.Add(Me.SALabel10)
        Me.SAFrame3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.SAFrame3.Location = New System.Drawing.Point(15, 45)
        Me.SAFrame3.Name = "SAFrame3"
        Me.SAFrame3.Padding = New System.Windows.Forms.Padding(0)
        Me.SAFrame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SAFrame3.Size = New System.Drawing.Size(878, 92)
        Me.SAFrame3.TabIndex = 95
        Me.SAFrame3.TabStop = False
        Me.SAFrame3.Text = "Account to be debited"
        'SAOption12
        Me.SAOption12.BackColor = System.Drawing.Color.NavajoWhite
        Me.SAOption12.Checked = True
        Me.SAOption12.Cursor = System.Windows.Forms.Cursors.Default
        Me.SAOption12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SAOption12.Location = New System.Drawing.Point(509, 44)
        Me.SAOption12.Name = "SAOption12"
        Me.SAOption12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SAOption12.Size = New System.Drawing.Size(17, 17)
        Me.SAOption12.TabIndex = 23
        Me.SAOption12.TabStop = True
        Me.SAOption12.UseVisualStyleBackColor = False
        'SADcComp
        Me.SADcComp.FormattingEnabled = True
        Me.SADcComp.Location = New System.Drawing.Point(416, 20)
        Me.SADcComp.Name = "SADcComp"
        Me.SADcComp.Size = New System.Drawing.Size(153, 21)
        Me.SADcComp.TabIndex = 1
        'SAOption11
        Me.SAOption11.BackColor = System.Drawing.Color.NavajoWhite
        Me.SAOption11.Cursor = System.Windows.Forms.Cursors.Default
        Me.SAOption11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SAOption11.Location = New System.Drawing.Point(401, 44)
        Me.SAOption11.Name = "SAOption11"
        Me.SAOption11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SAOption11.Size = New System.Drawing.Size(17, 17)
        Me.SAOption11.TabIndex = 22
        Me.SAOption11.TabStop = True
        Me.SAOption11.UseVisualStyleBackColor = False
        'SAOption10
        Me.SAOption10.BackColor = System.Drawing.Color.NavajoWhite
        Me.SAOption10.Cursor = System.Windows.Forms.Cursors.Default
        Me.SAOption10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.SAOption10.Location = New System.Drawing.Point(206, 44)
        Me.SAOption10.Name = "SAOption10"
        Me.SAOption10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SAOption10.Size = New System.Drawing.Size(17, 17)
        Me.SAOption10.TabIndex = 21
        Me.SAOption10.TabStop = True
        Me.SAOption10.UseVisualStyleBackColor = False
        'SADCCreditore
        Me.SADCCreditore.FormattingEnabled = True
        Me.SADCCreditore.Location = New System.Drawing.Point(553, 62)
        Me.SADCCreditore.Name = "SADCCreditore"
        Me.SADCCreditore.Size = New System.Drawing.Size(305, 21)
        Me.SADCCreditore.TabIndex = 4
        'SADCBItem
        Me.SADCBItem.FormattingEnabled = True
        Me.SADCBItem.Location = New System.Drawing.Point(72, 62)
        Me.SADCBItem.Name = "SADCBItem"
        Me.SADCBItem.Size = New System.Drawing.Size(456, 21)
        Me.SADCBItem.TabIndex = 3
        'SALabel25
        Me.SALabel25.BackColor = System.Drawing.Color.NavajoWhite
        Me.SALabel25.Cursor = System.Windows.Forms.Cursors.Default
        Me.SALabel25.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.SALabel25.Location = New System.Drawing.Point(72, 45)
        Me.SALabel25.Name = "SALabel25"
        Me.SALabel25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SALabel25.Size = New System.Drawing.Size(131, 15)
        Me.SALabel25.TabIndex = 26
        Me.SALabel25.Text = "View: Digit B.Items"
        Me.SALabel25.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'SALabel1
        Me.SALabel1.BackColor = System.Drawing.Color.NavajoWhite
        Me.SALabel1.Cursor = System.Windows.Forms.Cursors.Default
        Me.SALabel1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.SALabel1.Location = New System.Drawing.Point(226, 45)
        Me.SALabel1.Name = "SALabel1"
        Me.SALabel1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SALabel1.Size = New System.Drawing.Size(172, 15)
        Me.SALabel1.TabIndex = 25
        Me.SALabel1.Text = "Only B.Items Project A---->Z"
        Me.SALabel1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'SALabel26
        Me.SALabel26.BackColor = System.Drawing.Color.NavajoWhite
        Me.SALabel26.Cursor = System.Windows.Forms.Cursors.Default
        Me.SALabel26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.SALabel26.Location = New System.Drawing.Point(421, 45)
        Me.SALabel26.Name = "SALabel26"
        Me.SALabel26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SALabel26.Size = New System.Drawing.Size(85, 15)
        Me.SALabel26.TabIndex = 24
        Me.SALabel26.Text = "Clear filters"
        Me.SALabel26.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'SALabel2
        Me.SALabel2.BackColor = System.Drawing.Color.NavajoWhite
        Me.SALabel2.Cursor = System.Windows.Forms.Cursors.Default
        Me.SALabel2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.SALabel2.Location = New System.Drawing.Point(553, 45)
        Me.SALabel2.Name = "SALabel2"
        Me.SALabel2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SALabel2.Size = New System.Drawing.Size(138, 15)
        Me.SALabel2.TabIndex = 18
        Me.SALabel2.Text = "Creditor/Debitor"
        Me.SALabel2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'SAComboSedeAmm
        Me.SAComboSedeAmm.FormattingEnabled = True
        Me.SAComboSedeAmm.Location = New System.Drawing.Point(705, 20)
        Me.SAComboSedeAmm.Name = "SAComboSedeAmm"
        Me.SAComboSedeAmm.Size = New System.Drawing.Size(153, 21)
        Me.SAComboSedeAmm.TabIndex = 2
        'SALabel24
        Me.SALabel24.BackColor = System.Drawing.Color.NavajoWhite
        Me.SALabel24.Cursor = System.Windows.Forms.Cursors.Default
        Me.SALabel24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.SALabel24.Location = New System.Drawing.Point(569, 23)
        Me.SALabel24.Name = "SALabel24"
        Me.SALabel24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SALabel24.Size = New System.Drawing.Size(136, 15)
        Me.SALabel24.TabIndex = 96
        Me.SALabel24.Text = "Field"
        Me.SALabel24.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'SALabel22
        Me.SALabel22.BackColor = System.Drawing.Color.NavajoWhite
        Me.SALabel22.Cursor = System.Windows.Forms.Cursors.Default
        Me.SALabel22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.SALabel22.Location = New System.Drawing.Point(302, 23)
        Me.SALabel22.Name = "SALabel22"
        Me.SALabel22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SALabel22.Size = New System.Drawing.Size(114, 15)
        Me.SALabel22.TabIndex = 99
        Me.SALabel22.Text = "Branch"
        Me.SALabel22.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'SADcProgetto
        Me.SADcProgetto.FormattingEnabled = True
        Me.SADcProgetto.Location = New System.Drawing.Point(81, 20)
        Me.SADcProgetto.Name = "SADcProgetto"
        Me.SADcProgetto.Size = New System.Drawing.Size(221, 21)
        Me.SADcProgetto.TabIndex = 0
        'SALabel10
        Me.SALabel10.BackColor = System.Drawing.Color.NavajoWhite
        Me.SALabel10.Cursor = System.Windows.Forms.Cursors.Default
        Me.SALabel10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.SALabel10.Location = New System.Drawing.Point(5, 23)
        Me.SALabel10.Name = "SALabel10"
        Me.SALabel10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SALabel10.Size = New System.Drawing.Size(70, 15)
        Me.SALabel10.TabIndex = 98
        Me.SALabel10.Text = "Project"
        Me.SALabel10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'SALabel7
        Me.SALabel7.BackColor = System.Drawing.SystemColors.Control
        Me.SALabel7.Cursor = System.Windows.Forms.Cursors.Default
        Me.SALabel7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.SALabel7.Location = New System.Drawing.Point(19, 146)
        Me.SALabel7.Name = "SALabel7"
        Me.SALabel7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SALabel7.Size = New System.Drawing.Size(92, 15)
        Me.SALabel7.TabIndex = 12
        Me.SALabel7.Text = "Date"
        Me.SALabel7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'SALabel8
        Me.SALabel8.BackColor = System.Drawing.SystemColors.Control
        Me.SALabel8.Cursor = System.Windows.Forms.Cursors.Default
        Me.SALabel8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.SALabel8.Location = New System.Drawing.Point(183, 146)
        Me.SALabel8.Name = "SALabel8"
        Me.SALabel8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SALabel8.Size = New System.Drawing.Size(96, 15)
        Me.SALabel8.TabIndex = 11
        Me.SALabel8.Text = "Report Date"
        Me.SALabel8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'Label21SA
        Me.Label21SA.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label21SA.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21SA.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21SA.ForeColor = System.Drawing.Color.White
        Me.Label21SA.Location = New System.Drawing.Point(-502, 0)
        Me.Label21SA.Name = "Label21SA"
        Me.Label21SA.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21SA.Size = New System.Drawing.Size(1913, 25)
        Me.Label21SA.TabIndex = 93
        Me.Label21SA.Text = "Payments Simple to simple"
        Me.Label21SA.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'SAData_report
        Me.SAData_report.AcceptsReturn = True
        Me.SAData_report.BackColor = System.Drawing.SystemColors.Window
        Me.SAData_report.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SAData_report.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SAData_report.Location = New System.Drawing.Point(279, 143)
        Me.SAData_report.MaxLength = 0
        Me.SAData_report.Name = "SAData_report"
        Me.SAData_report.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SAData_report.Size = New System.Drawing.Size(72, 20)
        Me.SAData_report.TabIndex = 1
        Me.SAData_report.TabStop = False
        'CmdClean8
        Me.CmdClean8.BackColor = System.Drawing.SystemColors.Control
        Me.CmdClean8.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdClean8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdClean8.Image = CType(resources.GetObject("CmdClean8.Image"), System.Drawing.Image)
        Me.CmdClean8.Location = New System.Drawing.Point(790, 375)
        Me.CmdClean8.Name = "CmdClean8"
        Me.CmdClean8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdClean8.Size = New System.Drawing.Size(103, 46)
        Me.CmdClean8.TabIndex = 106
        Me.CmdClean8.TabStop = False
        Me.CmdClean8.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.CmdClean8.UseVisualStyleBackColor = False
        'SAData
        Me.SAData.AcceptsReturn = True
        Me.SAData.BackColor = System.Drawing.SystemColors.Window
        Me.SAData.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SAData.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SAData.Location = New System.Drawing.Point(111, 143)
        Me.SAData.MaxLength = 0
        Me.SAData.Name = "SAData"
        Me.SAData.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SAData.Size = New System.Drawing.Size(72, 20)
        Me.SAData.TabIndex = 0
        Me.SAData.TabStop = False
        'ScdFrame1
        Me.ScdFrame1.BackColor = System.Drawing.SystemColors.Control
        Me.ScdFrame1.Controls.Add(Me.Label51)
        Me.ScdFrame1.Controls.Add(Me.ScdOption12)
        Me.ScdFrame1.Controls.Add(Me.ScdOption11)
        Me.ScdFrame1.Controls.Add(Me.ScdOption10)
        Me.ScdFrame1.Controls.Add(Me.ScdCheck1)
        Me.ScdFrame1.Controls.Add(Me.ScdSaldo1)
        Me.ScdFrame1.Controls.Add(Me.ScdS_budget)
        Me.ScdFrame1.Controls.Add(Me.ScdDcContatto2)
        Me.ScdFrame1.Controls.Add(Me.ScdDCBItem)
        Me.ScdFrame1.Controls.Add(Me.ScdLabel25)
        Me.ScdFrame1.Controls.Add(Me.ScdLabel1)
        Me.ScdFrame1.Controls.Add(Me.ScdLabel26)
        Me.ScdFrame1.Controls.Add(Me.ScdLabel34)
        Me.ScdFrame1.Controls.Add(Me.ScdLabel20)
        Me.ScdFrame1.Controls.Add(Me.ScdLabel16)
        Me.ScdFrame1.Controls.Add(Me.ScdLabel6)
        Me.ScdFrame1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ScdFrame1.Location = New System.Drawing.Point(15, 172)
        Me.ScdFrame1.Name = "ScdFrame1"
        Me.ScdFrame1.Padding = New System.Windows.Forms.Padding(0)
        Me.ScdFrame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ScdFrame1.Size = New System.Drawing.Size(878, 87)
        Me.ScdFrame1.TabIndex = 101
        Me.ScdFrame1.TabStop = False
        Me.ScdFrame1.Text = "Account to be credited"
        'ScdOption12
        Me.ScdOption12.BackColor = System.Drawing.SystemColors.Control
        Me.ScdOption12.Checked = True
        Me.ScdOption12.Cursor = System.Windows.Forms.Cursors.Default
        Me.ScdOption12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ScdOption12.Location = New System.Drawing.Point(508, 18)
        Me.ScdOption12.Name = "ScdOption12"
        Me.ScdOption12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ScdOption12.Size = New System.Drawing.Size(17, 15)
        Me.ScdOption12.TabIndex = 46
        Me.ScdOption12.TabStop = True
        Me.ScdOption12.UseVisualStyleBackColor = False
        'ScdOption11
        Me.ScdOption11.BackColor = System.Drawing.SystemColors.Control
        Me.ScdOption11.Cursor = System.Windows.Forms.Cursors.Default
        Me.ScdOption11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ScdOption11.Location = New System.Drawing.Point(400, 18)
        Me.ScdOption11.Name = "ScdOption11"
        Me.ScdOption11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ScdOption11.Size = New System.Drawing.Size(17, 15)
        Me.ScdOption11.TabIndex = 45
        Me.ScdOption11.TabStop = True
        Me.ScdOption11.UseVisualStyleBackColor = False
        'ScdOption10
        Me.ScdOption10.BackColor = System.Drawing.SystemColors.Control
        Me.ScdOption10.Cursor = System.Windows.Forms.Cursors.Default
        Me.ScdOption10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ScdOption10.Location = New System.Drawing.Point(205, 18)
        Me.ScdOption10.Name = "ScdOption10"
        Me.ScdOption10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ScdOption10.Size = New System.Drawing.Size(17, 15)
        Me.ScdOption10.TabIndex = 44
        Me.ScdOption10.TabStop = True
        Me.ScdOption10.UseVisualStyleBackColor = False
        'ScdCheck1
        Me.ScdCheck1.BackColor = System.Drawing.SystemColors.Control
        Me.ScdCheck1.Checked = True
        Me.ScdCheck1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ScdCheck1.Cursor = System.Windows.Forms.Cursors.Default
        Me.ScdCheck1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ScdCheck1.Location = New System.Drawing.Point(181, 62)
        Me.ScdCheck1.Name = "ScdCheck1"
        Me.ScdCheck1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ScdCheck1.Size = New System.Drawing.Size(17, 17)
        Me.ScdCheck1.TabIndex = 38
        Me.ScdCheck1.UseVisualStyleBackColor = False
        Me.ScdCheck1.Visible = False
        'ScdSaldo1
        Me.ScdSaldo1.AcceptsReturn = True
        Me.ScdSaldo1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ScdSaldo1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ScdSaldo1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ScdSaldo1.Location = New System.Drawing.Point(598, 60)
        Me.ScdSaldo1.MaxLength = 0
        Me.ScdSaldo1.Name = "ScdSaldo1"
        Me.ScdSaldo1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ScdSaldo1.Size = New System.Drawing.Size(97, 20)
        Me.ScdSaldo1.TabIndex = 31
        Me.ScdSaldo1.TabStop = False
        Me.ScdSaldo1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'ScdS_budget
        Me.ScdS_budget.AcceptsReturn = True
        Me.ScdS_budget.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ScdS_budget.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ScdS_budget.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ScdS_budget.Location = New System.Drawing.Point(760, 60)
        Me.ScdS_budget.MaxLength = 0
        Me.ScdS_budget.Name = "ScdS_budget"
        Me.ScdS_budget.ReadOnly = True
        Me.ScdS_budget.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ScdS_budget.Size = New System.Drawing.Size(97, 20)
        Me.ScdS_budget.TabIndex = 30
        Me.ScdS_budget.TabStop = False
        Me.ScdS_budget.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'ScdDcContatto2
        Me.ScdDcContatto2.FormattingEnabled = True
        Me.ScdDcContatto2.Location = New System.Drawing.Point(553, 35)
        Me.ScdDcContatto2.Name = "ScdDcContatto2"
        Me.ScdDcContatto2.Size = New System.Drawing.Size(305, 21)
        Me.ScdDcContatto2.TabIndex = 1
        'ScdDCBItem
        Me.ScdDCBItem.FormattingEnabled = True
        Me.ScdDCBItem.Location = New System.Drawing.Point(72, 35)
        Me.ScdDCBItem.Name = "ScdDCBItem"
        Me.ScdDCBItem.Size = New System.Drawing.Size(456, 21)
        Me.ScdDCBItem.TabIndex = 0
        'ScdLabel25
        Me.ScdLabel25.BackColor = System.Drawing.SystemColors.Control
        Me.ScdLabel25.Cursor = System.Windows.Forms.Cursors.Default
        Me.ScdLabel25.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ScdLabel25.Location = New System.Drawing.Point(72, 18)
        Me.ScdLabel25.Name = "ScdLabel25"
        Me.ScdLabel25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ScdLabel25.Size = New System.Drawing.Size(130, 15)
        Me.ScdLabel25.TabIndex = 50
        Me.ScdLabel25.Text = "View: Digit B.Items"
        Me.ScdLabel25.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'ScdLabel1
        Me.ScdLabel1.BackColor = System.Drawing.SystemColors.Control
        Me.ScdLabel1.Cursor = System.Windows.Forms.Cursors.Default
        Me.ScdLabel1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.ScdLabel1.Location = New System.Drawing.Point(225, 18)
        Me.ScdLabel1.Name = "ScdLabel1"
        Me.ScdLabel1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ScdLabel1.Size = New System.Drawing.Size(172, 15)
        Me.ScdLabel1.TabIndex = 49
        Me.ScdLabel1.Text = "Only B.Items Project A---->Z"
        Me.ScdLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'ScdLabel26
        Me.ScdLabel26.BackColor = System.Drawing.SystemColors.Control
        Me.ScdLabel26.Cursor = System.Windows.Forms.Cursors.Default
    End Sub
End Class
