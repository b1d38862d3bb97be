Partial Class I_PD
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form.
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart10()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(I_PD))
        Me.CheckLoco.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckLoco.Location = New System.Drawing.Point(936, 15)
        Me.CheckLoco.Name = "CheckLoco"
        Me.CheckLoco.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckLoco.Size = New System.Drawing.Size(14, 15)
        Me.CheckLoco.TabIndex = 175
        Me.CheckLoco.UseVisualStyleBackColor = False
        Me.CheckLoco.Visible = False
        '
        'BP24Label34
        '
        Me.BP24Label34.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.BP24Label34.Cursor = System.Windows.Forms.Cursors.Default
        Me.BP24Label34.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BP24Label34.Location = New System.Drawing.Point(808, 15)
        Me.BP24Label34.Name = "BP24Label34"
        Me.BP24Label34.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BP24Label34.Size = New System.Drawing.Size(128, 15)
        Me.BP24Label34.TabIndex = 176
        Me.BP24Label34.Text = "Local Salary"
        Me.BP24Label34.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.BP24Label34.Visible = False
        '
        'BP24Button3
        '
        Me.BP24Button3.BackColor = System.Drawing.SystemColors.Control
        Me.BP24Button3.Cursor = System.Windows.Forms.Cursors.Default
        Me.BP24Button3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BP24Button3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BP24Button3.Image = CType(resources.GetObject("BP24Button3.Image"), System.Drawing.Image)
        Me.BP24Button3.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.BP24Button3.Location = New System.Drawing.Point(1081, 37)
        Me.BP24Button3.Margin = New System.Windows.Forms.Padding(4)
        Me.BP24Button3.Name = "BP24Button3"
        Me.BP24Button3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BP24Button3.Size = New System.Drawing.Size(86, 55)
        Me.BP24Button3.TabIndex = 64
        Me.BP24Button3.Text = "Distribute"
        Me.BP24Button3.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.BP24Button3.UseVisualStyleBackColor = False
        '
        'BP24Button6
        '
        Me.BP24Button6.BackColor = System.Drawing.SystemColors.Control
        Me.BP24Button6.Cursor = System.Windows.Forms.Cursors.Default
        Me.BP24Button6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BP24Button6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BP24Button6.Image = CType(resources.GetObject("BP24Button6.Image"), System.Drawing.Image)
        Me.BP24Button6.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.BP24Button6.Location = New System.Drawing.Point(975, 37)
        Me.BP24Button6.Margin = New System.Windows.Forms.Padding(4)
        Me.BP24Button6.Name = "BP24Button6"
        Me.BP24Button6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BP24Button6.Size = New System.Drawing.Size(105, 55)
        Me.BP24Button6.TabIndex = 63
        Me.BP24Button6.Text = "Pay Slip Standard in HQ"
        Me.BP24Button6.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.BP24Button6.UseVisualStyleBackColor = False
        '
        'BP24Button1
        '
        Me.BP24Button1.BackColor = System.Drawing.SystemColors.Control
        Me.BP24Button1.Cursor = System.Windows.Forms.Cursors.Default
        Me.BP24Button1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BP24Button1.Image = CType(resources.GetObject("BP24Button1.Image"), System.Drawing.Image)
        Me.BP24Button1.Location = New System.Drawing.Point(725, 37)
        Me.BP24Button1.Margin = New System.Windows.Forms.Padding(4)
        Me.BP24Button1.Name = "BP24Button1"
        Me.BP24Button1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BP24Button1.Size = New System.Drawing.Size(86, 55)
        Me.BP24Button1.TabIndex = 62
        Me.BP24Button1.TabStop = False
        Me.BP24Button1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BP24Button1.UseVisualStyleBackColor = False
        '
        'BP24Command5
        '
        Me.BP24Command5.BackColor = System.Drawing.SystemColors.Control
        Me.BP24Command5.Cursor = System.Windows.Forms.Cursors.Default
        Me.BP24Command5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BP24Command5.Image = CType(resources.GetObject("BP24Command5.Image"), System.Drawing.Image)
        Me.BP24Command5.Location = New System.Drawing.Point(897, 37)
        Me.BP24Command5.Margin = New System.Windows.Forms.Padding(4)
        Me.BP24Command5.Name = "BP24Command5"
        Me.BP24Command5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BP24Command5.Size = New System.Drawing.Size(78, 55)
        Me.BP24Command5.TabIndex = 28
        Me.BP24Command5.TabStop = False
        Me.BP24Command5.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BP24Command5.UseVisualStyleBackColor = False
        '
        'BP24Command1
        '
        Me.BP24Command1.BackColor = System.Drawing.SystemColors.Control
        Me.BP24Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.BP24Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BP24Command1.Image = CType(resources.GetObject("BP24Command1.Image"), System.Drawing.Image)
        Me.BP24Command1.Location = New System.Drawing.Point(811, 37)
        Me.BP24Command1.Margin = New System.Windows.Forms.Padding(4)
        Me.BP24Command1.Name = "BP24Command1"
        Me.BP24Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BP24Command1.Size = New System.Drawing.Size(86, 55)
        Me.BP24Command1.TabIndex = 1
        Me.BP24Command1.TabStop = False
        Me.BP24Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BP24Command1.UseVisualStyleBackColor = False
        '
        'BP24DataBusta
        '
        Me.BP24DataBusta.AcceptsReturn = True
        Me.BP24DataBusta.BackColor = System.Drawing.SystemColors.Window
        Me.BP24DataBusta.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BP24DataBusta.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BP24DataBusta.Location = New System.Drawing.Point(236, 12)
        Me.BP24DataBusta.Margin = New System.Windows.Forms.Padding(4)
        Me.BP24DataBusta.MaxLength = 0
        Me.BP24DataBusta.Name = "BP24DataBusta"
        Me.BP24DataBusta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BP24DataBusta.Size = New System.Drawing.Size(72, 20)
        Me.BP24DataBusta.TabIndex = 1
        Me.BP24DataBusta.TabStop = False
        '
        'BP24Data
        '
        Me.BP24Data.AcceptsReturn = True
        Me.BP24Data.BackColor = System.Drawing.SystemColors.Window
        Me.BP24Data.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BP24Data.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BP24Data.Location = New System.Drawing.Point(52, 12)
        Me.BP24Data.Margin = New System.Windows.Forms.Padding(4)
        Me.BP24Data.MaxLength = 0
        Me.BP24Data.Name = "BP24Data"
        Me.BP24Data.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BP24Data.Size = New System.Drawing.Size(72, 20)
        Me.BP24Data.TabIndex = 0
        Me.BP24Data.TabStop = False
        '
        'BP24DcProgetto
        '
        Me.BP24DcProgetto.FormattingEnabled = True
        Me.BP24DcProgetto.Location = New System.Drawing.Point(14, 55)
        Me.BP24DcProgetto.Margin = New System.Windows.Forms.Padding(4)
        Me.BP24DcProgetto.Name = "BP24DcProgetto"
        Me.BP24DcProgetto.Size = New System.Drawing.Size(253, 21)
        Me.BP24DcProgetto.TabIndex = 3
        '
        'BP24ComboSede
        '
        Me.BP24ComboSede.FormattingEnabled = True
        Me.BP24ComboSede.Location = New System.Drawing.Point(267, 55)
        Me.BP24ComboSede.Margin = New System.Windows.Forms.Padding(4)
        Me.BP24ComboSede.Name = "BP24ComboSede"
        Me.BP24ComboSede.Size = New System.Drawing.Size(153, 21)
        Me.BP24ComboSede.TabIndex = 4
        '
        'BP24Field
        '
        Me.BP24Field.FormattingEnabled = True
        Me.BP24Field.Location = New System.Drawing.Point(420, 55)
        Me.BP24Field.Margin = New System.Windows.Forms.Padding(4)
        Me.BP24Field.Name = "BP24Field"
        Me.BP24Field.Size = New System.Drawing.Size(153, 21)
        Me.BP24Field.TabIndex = 5
        '
        'BP24Label29
        '
        Me.BP24Label29.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.BP24Label29.Cursor = System.Windows.Forms.Cursors.Default
        Me.BP24Label29.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BP24Label29.Location = New System.Drawing.Point(14, 36)
        Me.BP24Label29.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BP24Label29.Name = "BP24Label29"
        Me.BP24Label29.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BP24Label29.Size = New System.Drawing.Size(253, 15)
        Me.BP24Label29.TabIndex = 61
        Me.BP24Label29.Text = "Project"
        Me.BP24Label29.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BP24DcValuta
        '
        Me.BP24DcValuta.FormattingEnabled = True
        Me.BP24DcValuta.Location = New System.Drawing.Point(573, 55)
        Me.BP24DcValuta.Margin = New System.Windows.Forms.Padding(4)
        Me.BP24DcValuta.Name = "BP24DcValuta"
        Me.BP24DcValuta.Size = New System.Drawing.Size(64, 21)
        Me.BP24DcValuta.TabIndex = 9
        '
        'BP24Label3
        '
        Me.BP24Label3.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.BP24Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.BP24Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BP24Label3.Location = New System.Drawing.Point(132, 15)
        Me.BP24Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BP24Label3.Name = "BP24Label3"
        Me.BP24Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BP24Label3.Size = New System.Drawing.Size(101, 15)
        Me.BP24Label3.TabIndex = 59
        Me.BP24Label3.Text = "Report and Pay Slip Date"
        Me.BP24Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BP24Label2
        '
        Me.BP24Label2.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.BP24Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.BP24Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BP24Label2.Location = New System.Drawing.Point(8, 15)
        Me.BP24Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BP24Label2.Name = "BP24Label2"
        Me.BP24Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BP24Label2.Size = New System.Drawing.Size(44, 15)
        Me.BP24Label2.TabIndex = 58
        Me.BP24Label2.Text = "Date"
        Me.BP24Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BP24Label22
        '
        Me.BP24Label22.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.BP24Label22.Cursor = System.Windows.Forms.Cursors.Default
        Me.BP24Label22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BP24Label22.Location = New System.Drawing.Point(267, 36)
        Me.BP24Label22.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BP24Label22.Name = "BP24Label22"
        Me.BP24Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BP24Label22.Size = New System.Drawing.Size(153, 15)
        Me.BP24Label22.TabIndex = 57
        Me.BP24Label22.Text = "Branch"
        Me.BP24Label22.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BP24Label1
        '
        Me.BP24Label1.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.BP24Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.BP24Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BP24Label1.Location = New System.Drawing.Point(420, 36)
        Me.BP24Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BP24Label1.Name = "BP24Label1"
        Me.BP24Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BP24Label1.Size = New System.Drawing.Size(153, 15)
        Me.BP24Label1.TabIndex = 56
        Me.BP24Label1.Text = "Field"
        Me.BP24Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BP24Label5
        '
        Me.BP24Label5.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.BP24Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.BP24Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BP24Label5.Location = New System.Drawing.Point(325, 15)
        Me.BP24Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BP24Label5.Name = "BP24Label5"
        Me.BP24Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BP24Label5.Size = New System.Drawing.Size(146, 15)
        Me.BP24Label5.TabIndex = 36
        Me.BP24Label5.Text = "Staff (F7 - ALL)"
        Me.BP24Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BP24Dipendente
        '
        Me.BP24Dipendente.FormattingEnabled = True
        Me.BP24Dipendente.Location = New System.Drawing.Point(479, 12)
        Me.BP24Dipendente.Margin = New System.Windows.Forms.Padding(4)
        Me.BP24Dipendente.Name = "BP24Dipendente"
        Me.BP24Dipendente.Size = New System.Drawing.Size(319, 21)
        Me.BP24Dipendente.TabIndex = 2
        '
        'BP24Label7
        '
        Me.BP24Label7.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.BP24Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.BP24Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BP24Label7.Location = New System.Drawing.Point(573, 36)
        Me.BP24Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BP24Label7.Name = "BP24Label7"
        Me.BP24Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BP24Label7.Size = New System.Drawing.Size(50, 15)
        Me.BP24Label7.TabIndex = 18
        Me.BP24Label7.Text = "Currency"
        Me.BP24Label7.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'BP24Label21
        '
        Me.BP24Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BP24Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.BP24Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BP24Label21.ForeColor = System.Drawing.Color.White
        Me.BP24Label21.Location = New System.Drawing.Point(-90, 0)
        Me.BP24Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BP24Label21.Name = "BP24Label21"
        Me.BP24Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BP24Label21.Size = New System.Drawing.Size(1581, 31)
        Me.BP24Label21.TabIndex = 19
        Me.BP24Label21.Text = "Pay Slip"
        Me.BP24Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BP24Label20
        '
        Me.BP24Label20.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.BP24Label20.Cursor = System.Windows.Forms.Cursors.Default
        Me.BP24Label20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BP24Label20.Location = New System.Drawing.Point(1209, 598)
        Me.BP24Label20.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BP24Label20.Name = "BP24Label20"
        Me.BP24Label20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BP24Label20.Size = New System.Drawing.Size(130, 16)
        Me.BP24Label20.TabIndex = 35
        Me.BP24Label20.Text = "Enter timetable automatically"
        Me.BP24Label20.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.BP24Label20.Visible = False
        '
        'BP24Check1
        '
        Me.BP24Check1.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.BP24Check1.Checked = True
        Me.BP24Check1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.BP24Check1.Cursor = System.Windows.Forms.Cursors.Default
        Me.BP24Check1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BP24Check1.Location = New System.Drawing.Point(1354, 596)
        Me.BP24Check1.Margin = New System.Windows.Forms.Padding(4)
        Me.BP24Check1.Name = "BP24Check1"
        Me.BP24Check1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BP24Check1.Size = New System.Drawing.Size(23, 21)
        Me.BP24Check1.TabIndex = 34
        Me.BP24Check1.UseVisualStyleBackColor = False
        Me.BP24Check1.Visible = False
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.Panel3)
        Me.TabPage4.Location = New System.Drawing.Point(4, 49)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(1410, 641)
        Me.TabPage4.TabIndex = 20
        Me.TabPage4.Text = "WithholdedSimple"
        Me.TabPage4.UseVisualStyleBackColor = True
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.SystemColors.Control
        Me.Panel3.Controls.Add(Me.CmdClean4)
        Me.Panel3.Controls.Add(Me.RALCommand1)
        Me.Panel3.Controls.Add(Me.RALNrmov)
        Me.Panel3.Controls.Add(Me.RALFRALme1)
        Me.Panel3.Controls.Add(Me.RALFrame2)
        Me.Panel3.Controls.Add(Me.RALLabel3)
        Me.Panel3.Controls.Add(Me.RALLabel21)
        Me.Panel3.Location = New System.Drawing.Point(429, 100)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Padding = New System.Windows.Forms.Padding(2)
        Me.Panel3.Size = New System.Drawing.Size(552, 440)
        Me.Panel3.TabIndex = 90
        '
        'CmdClean4
        '
        Me.CmdClean4.BackColor = System.Drawing.SystemColors.Control
        Me.CmdClean4.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdClean4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdClean4.Image = CType(resources.GetObject("CmdClean4.Image"), System.Drawing.Image)
        Me.CmdClean4.Location = New System.Drawing.Point(437, 385)
        Me.CmdClean4.Name = "CmdClean4"
        Me.CmdClean4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdClean4.Size = New System.Drawing.Size(103, 46)
        Me.CmdClean4.TabIndex = 159
        Me.CmdClean4.TabStop = False
        Me.CmdClean4.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.CmdClean4.UseVisualStyleBackColor = False
        '
        'RALCommand1
        '
        Me.RALCommand1.BackColor = System.Drawing.SystemColors.Control
        Me.RALCommand1.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALCommand1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RALCommand1.Image = CType(resources.GetObject("RALCommand1.Image"), System.Drawing.Image)
        Me.RALCommand1.Location = New System.Drawing.Point(326, 385)
        Me.RALCommand1.Name = "RALCommand1"
        Me.RALCommand1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALCommand1.Size = New System.Drawing.Size(103, 46)
        Me.RALCommand1.TabIndex = 28
        Me.RALCommand1.TabStop = False
        Me.RALCommand1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.RALCommand1.UseVisualStyleBackColor = False
        '
        'RALNrmov
        '
        Me.RALNrmov.AcceptsReturn = True
        Me.RALNrmov.BackColor = System.Drawing.SystemColors.Info
        Me.RALNrmov.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RALNrmov.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RALNrmov.Location = New System.Drawing.Point(237, 410)
        Me.RALNrmov.MaxLength = 0
        Me.RALNrmov.Name = "RALNrmov"
        Me.RALNrmov.ReadOnly = True
        Me.RALNrmov.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALNrmov.Size = New System.Drawing.Size(81, 20)
        Me.RALNrmov.TabIndex = 31
        Me.RALNrmov.TabStop = False
        '
        'RALFRALme1
        '
        Me.RALFRALme1.BackColor = System.Drawing.SystemColors.Control
        Me.RALFRALme1.Controls.Add(Me.RALData)
        Me.RALFRALme1.Controls.Add(Me.RALData_report)
        Me.RALFRALme1.Controls.Add(Me.RALDcSedeAmm)
        Me.RALFRALme1.Controls.Add(Me.RALDcSede)
        Me.RALFRALme1.Controls.Add(Me.RALDcProgetto)
        Me.RALFRALme1.Controls.Add(Me.RALLabel29)
        Me.RALFRALme1.Controls.Add(Me.RALLabel9)
        Me.RALFRALme1.Controls.Add(Me.RALLabel26)
        Me.RALFRALme1.Controls.Add(Me.RALLabel1)
        Me.RALFRALme1.Controls.Add(Me.RALLabel2)
        Me.RALFRALme1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RALFRALme1.Location = New System.Drawing.Point(13, 34)
        Me.RALFRALme1.Name = "RALFRALme1"
        Me.RALFRALme1.Padding = New System.Windows.Forms.Padding(0)
        Me.RALFRALme1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALFRALme1.Size = New System.Drawing.Size(526, 93)
        Me.RALFRALme1.TabIndex = 26
        Me.RALFRALme1.TabStop = False
        '
        'RALData
        '
        Me.RALData.AcceptsReturn = True
        Me.RALData.BackColor = System.Drawing.SystemColors.Window
        Me.RALData.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RALData.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RALData.Location = New System.Drawing.Point(142, 13)
        Me.RALData.MaxLength = 0
        Me.RALData.Name = "RALData"
        Me.RALData.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALData.Size = New System.Drawing.Size(72, 20)
        Me.RALData.TabIndex = 0
        Me.RALData.TabStop = False
        '
        'RALData_report
        '
        Me.RALData_report.AcceptsReturn = True
        Me.RALData_report.BackColor = System.Drawing.SystemColors.Window
        Me.RALData_report.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RALData_report.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RALData_report.Location = New System.Drawing.Point(317, 13)
        Me.RALData_report.MaxLength = 0
        Me.RALData_report.Name = "RALData_report"
        Me.RALData_report.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALData_report.Size = New System.Drawing.Size(72, 20)
        Me.RALData_report.TabIndex = 1
        Me.RALData_report.TabStop = False
        '
        'RALDcSedeAmm
        '
        Me.RALDcSedeAmm.FormattingEnabled = True
        Me.RALDcSedeAmm.Location = New System.Drawing.Point(342, 59)
        Me.RALDcSedeAmm.Name = "RALDcSedeAmm"
        Me.RALDcSedeAmm.Size = New System.Drawing.Size(145, 21)
        Me.RALDcSedeAmm.TabIndex = 4
        '
        'RALDcSede
        '
        Me.RALDcSede.FormattingEnabled = True
        Me.RALDcSede.Location = New System.Drawing.Point(142, 59)
        Me.RALDcSede.Name = "RALDcSede"
        Me.RALDcSede.Size = New System.Drawing.Size(129, 21)
        Me.RALDcSede.TabIndex = 3
        '
        'RALDcProgetto
        '
        Me.RALDcProgetto.FormattingEnabled = True
        Me.RALDcProgetto.Location = New System.Drawing.Point(142, 35)
        Me.RALDcProgetto.Name = "RALDcProgetto"
        Me.RALDcProgetto.Size = New System.Drawing.Size(345, 21)
        Me.RALDcProgetto.TabIndex = 2
        '
        'RALLabel29
        '
        Me.RALLabel29.BackColor = System.Drawing.SystemColors.Control
        Me.RALLabel29.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALLabel29.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.RALLabel29.Location = New System.Drawing.Point(278, 63)
        Me.RALLabel29.Name = "RALLabel29"
        Me.RALLabel29.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALLabel29.Size = New System.Drawing.Size(65, 17)
        Me.RALLabel29.TabIndex = 30
        Me.RALLabel29.Text = "Field"
        '
        'RALLabel9
        '
        Me.RALLabel9.BackColor = System.Drawing.SystemColors.Control
        Me.RALLabel9.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALLabel9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.RALLabel9.Location = New System.Drawing.Point(8, 39)
        Me.RALLabel9.Name = "RALLabel9"
        Me.RALLabel9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALLabel9.Size = New System.Drawing.Size(129, 17)
        Me.RALLabel9.TabIndex = 23
        Me.RALLabel9.Text = "Project"
        '
        'RALLabel26
        '
        Me.RALLabel26.BackColor = System.Drawing.SystemColors.Control
        Me.RALLabel26.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALLabel26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.RALLabel26.Location = New System.Drawing.Point(8, 63)
        Me.RALLabel26.Name = "RALLabel26"
        Me.RALLabel26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALLabel26.Size = New System.Drawing.Size(129, 17)
        Me.RALLabel26.TabIndex = 20
        Me.RALLabel26.Text = "Branch"
        '
        'RALLabel1
        '
        Me.RALLabel1.BackColor = System.Drawing.SystemColors.Control
        Me.RALLabel1.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALLabel1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.RALLabel1.Location = New System.Drawing.Point(8, 14)
        Me.RALLabel1.Name = "RALLabel1"
        Me.RALLabel1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALLabel1.Size = New System.Drawing.Size(129, 17)
        Me.RALLabel1.TabIndex = 18
        Me.RALLabel1.Text = "Registration Date"
        '
        'RALLabel2
        '
        Me.RALLabel2.BackColor = System.Drawing.SystemColors.Control
        Me.RALLabel2.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALLabel2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.RALLabel2.Location = New System.Drawing.Point(223, 14)
        Me.RALLabel2.Name = "RALLabel2"
        Me.RALLabel2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALLabel2.Size = New System.Drawing.Size(97, 17)
        Me.RALLabel2.TabIndex = 16
        Me.RALLabel2.Text = "Report Date"
        '
        'RALFrame2
        '
        Me.RALFrame2.BackColor = System.Drawing.SystemColors.Control
        Me.RALFrame2.Controls.Add(Me.RALDcValuta)
        Me.RALFrame2.Controls.Add(Me.RALLabel36)
        Me.RALFrame2.Controls.Add(Me.RALOption10)
        Me.RALFrame2.Controls.Add(Me.RALOption11)
        Me.RALFrame2.Controls.Add(Me.RALTotCPartite)
        Me.RALFrame2.Controls.Add(Me.RALOption12)
        Me.RALFrame2.Controls.Add(Me.RALLabel7)
        Me.RALFrame2.Controls.Add(Me.RALDCBItem)
        Me.RALFrame2.Controls.Add(Me.RALLabel8)
        Me.RALFrame2.Controls.Add(Me.RALLabel24)
        Me.RALFrame2.Controls.Add(Me.RALLabel25)
        Me.RALFrame2.Controls.Add(Me.RALLabel13)
        Me.RALFrame2.Controls.Add(Me.RALDescription)
        Me.RALFrame2.Controls.Add(Me.RALPagamento)
        Me.RALFrame2.Controls.Add(Me.RALTotaleRit)
        Me.RALFrame2.Controls.Add(Me.RALRef_Nr)
        Me.RALFrame2.Controls.Add(Me.RALDcContatto)
        Me.RALFrame2.Controls.Add(Me.RALDCBItem1)
        Me.RALFrame2.Controls.Add(Me.RALDCBItem2)
        Me.RALFrame2.Controls.Add(Me.RALLabel10)
        Me.RALFrame2.Controls.Add(Me.RALLabel4)
        Me.RALFrame2.Controls.Add(Me.RALLabel6)
        Me.RALFrame2.Controls.Add(Me.RALLabel5)
        Me.RALFrame2.Controls.Add(Me.RALLabel14)
        Me.RALFrame2.Controls.Add(Me.RALLabel12)
        Me.RALFrame2.Controls.Add(Me.RALLabel11)
        Me.RALFrame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RALFrame2.Location = New System.Drawing.Point(13, 133)
        Me.RALFrame2.Name = "RALFrame2"
        Me.RALFrame2.Padding = New System.Windows.Forms.Padding(0)
        Me.RALFrame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALFrame2.Size = New System.Drawing.Size(526, 246)
        Me.RALFrame2.TabIndex = 27
        Me.RALFrame2.TabStop = False
        '
        'RALDcValuta
        '
        Me.RALDcValuta.BackColor = System.Drawing.Color.White
        Me.RALDcValuta.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALDcValuta.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RALDcValuta.Location = New System.Drawing.Point(102, 80)
        Me.RALDcValuta.Margin = New System.Windows.Forms.Padding(4)
        Me.RALDcValuta.Name = "RALDcValuta"
        Me.RALDcValuta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALDcValuta.Size = New System.Drawing.Size(57, 21)
        Me.RALDcValuta.TabIndex = 3
        Me.RALDcValuta.TabStop = False
        Me.RALDcValuta.Text = "Euro"
        '
        'RALLabel36
        '
        Me.RALLabel36.BackColor = System.Drawing.SystemColors.Control
        Me.RALLabel36.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALLabel36.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.RALLabel36.Location = New System.Drawing.Point(13, 83)
        Me.RALLabel36.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.RALLabel36.Name = "RALLabel36"
        Me.RALLabel36.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALLabel36.Size = New System.Drawing.Size(65, 15)
        Me.RALLabel36.TabIndex = 68
        Me.RALLabel36.Text = "Currency"
        Me.RALLabel36.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RALOption10
        '
        Me.RALOption10.BackColor = System.Drawing.SystemColors.Control
        Me.RALOption10.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALOption10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RALOption10.Location = New System.Drawing.Point(233, 147)
        Me.RALOption10.Margin = New System.Windows.Forms.Padding(4)
        Me.RALOption10.Name = "RALOption10"
        Me.RALOption10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALOption10.Size = New System.Drawing.Size(15, 15)
        Me.RALOption10.TabIndex = 61
        Me.RALOption10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RALOption10.UseVisualStyleBackColor = False
        '
        'RALOption11
        '
        Me.RALOption11.BackColor = System.Drawing.SystemColors.Control
        Me.RALOption11.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALOption11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RALOption11.Location = New System.Drawing.Point(380, 147)
        Me.RALOption11.Margin = New System.Windows.Forms.Padding(4)
        Me.RALOption11.Name = "RALOption11"
        Me.RALOption11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALOption11.Size = New System.Drawing.Size(15, 15)
        Me.RALOption11.TabIndex = 60
        Me.RALOption11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RALOption11.UseVisualStyleBackColor = False
        '
        'RALTotCPartite
        '
        Me.RALTotCPartite.AcceptsReturn = True
        Me.RALTotCPartite.BackColor = System.Drawing.SystemColors.Info
        Me.RALTotCPartite.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RALTotCPartite.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RALTotCPartite.Location = New System.Drawing.Point(281, 120)
        Me.RALTotCPartite.MaxLength = 0
        Me.RALTotCPartite.Name = "RALTotCPartite"
        Me.RALTotCPartite.ReadOnly = True
        Me.RALTotCPartite.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALTotCPartite.Size = New System.Drawing.Size(105, 20)
        Me.RALTotCPartite.TabIndex = 19
        Me.RALTotCPartite.TabStop = False
        Me.RALTotCPartite.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'RALOption12
        '
        Me.RALOption12.BackColor = System.Drawing.SystemColors.Control
        Me.RALOption12.Checked = True
        Me.RALOption12.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALOption12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RALOption12.Location = New System.Drawing.Point(474, 147)
        Me.RALOption12.Margin = New System.Windows.Forms.Padding(4)
        Me.RALOption12.Name = "RALOption12"
        Me.RALOption12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALOption12.Size = New System.Drawing.Size(15, 15)
        Me.RALOption12.TabIndex = 59
        Me.RALOption12.TabStop = True
        Me.RALOption12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RALOption12.UseVisualStyleBackColor = False
        '
        'RALLabel7
        '
        Me.RALLabel7.BackColor = System.Drawing.SystemColors.Control
        Me.RALLabel7.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALLabel7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.RALLabel7.Location = New System.Drawing.Point(170, 125)
        Me.RALLabel7.Name = "RALLabel7"
        Me.RALLabel7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALLabel7.Size = New System.Drawing.Size(105, 15)
        Me.RALLabel7.TabIndex = 32
        Me.RALLabel7.Text = "Total Payment"
        Me.RALLabel7.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'RALDCBItem
        '
        Me.RALDCBItem.FormattingEnabled = True
        Me.RALDCBItem.Location = New System.Drawing.Point(121, 165)
        Me.RALDCBItem.Margin = New System.Windows.Forms.Padding(4)
        Me.RALDCBItem.Name = "RALDCBItem"
        Me.RALDCBItem.Size = New System.Drawing.Size(391, 21)
        Me.RALDCBItem.TabIndex = 7
        '
        'RALLabel8
        '
        Me.RALLabel8.BackColor = System.Drawing.SystemColors.Control
        Me.RALLabel8.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALLabel8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.RALLabel8.Location = New System.Drawing.Point(395, 147)
        Me.RALLabel8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.RALLabel8.Name = "RALLabel8"
        Me.RALLabel8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALLabel8.Size = New System.Drawing.Size(80, 15)
        Me.RALLabel8.TabIndex = 64
        Me.RALLabel8.Text = "Clear filters"
        Me.RALLabel8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RALLabel24
        '
        Me.RALLabel24.BackColor = System.Drawing.SystemColors.Control
        Me.RALLabel24.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALLabel24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.RALLabel24.Location = New System.Drawing.Point(248, 147)
        Me.RALLabel24.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.RALLabel24.Name = "RALLabel24"
        Me.RALLabel24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALLabel24.Size = New System.Drawing.Size(132, 15)
        Me.RALLabel24.TabIndex = 63
        Me.RALLabel24.Text = "Project A ----> Z"
        Me.RALLabel24.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RALLabel25
        '
        Me.RALLabel25.BackColor = System.Drawing.SystemColors.Control
        Me.RALLabel25.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALLabel25.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.RALLabel25.Location = New System.Drawing.Point(121, 147)
        Me.RALLabel25.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.RALLabel25.Name = "RALLabel25"
        Me.RALLabel25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALLabel25.Size = New System.Drawing.Size(108, 15)
        Me.RALLabel25.TabIndex = 62
        Me.RALLabel25.Text = "Digits - B.Items"
        Me.RALLabel25.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RALLabel13
        '
        Me.RALLabel13.BackColor = System.Drawing.SystemColors.Control
        Me.RALLabel13.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALLabel13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.RALLabel13.Location = New System.Drawing.Point(15, 168)
        Me.RALLabel13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.RALLabel13.Name = "RALLabel13"
        Me.RALLabel13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALLabel13.Size = New System.Drawing.Size(104, 15)
        Me.RALLabel13.TabIndex = 58
        Me.RALLabel13.Text = "Expenditures"
        Me.RALLabel13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RALDescription
        '
        Me.RALDescription.AcceptsReturn = True
        Me.RALDescription.BackColor = System.Drawing.SystemColors.Window
        Me.RALDescription.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RALDescription.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RALDescription.Location = New System.Drawing.Point(102, 36)
        Me.RALDescription.Margin = New System.Windows.Forms.Padding(4)
        Me.RALDescription.MaxLength = 60
        Me.RALDescription.Name = "RALDescription"
        Me.RALDescription.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALDescription.Size = New System.Drawing.Size(402, 20)
        Me.RALDescription.TabIndex = 1
        '
        'RALPagamento
        '
        Me.RALPagamento.AcceptsReturn = True
        Me.RALPagamento.BackColor = System.Drawing.SystemColors.Window
        Me.RALPagamento.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RALPagamento.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RALPagamento.Location = New System.Drawing.Point(281, 80)
        Me.RALPagamento.MaxLength = 0
        Me.RALPagamento.Name = "RALPagamento"
        Me.RALPagamento.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALPagamento.Size = New System.Drawing.Size(105, 20)
        Me.RALPagamento.TabIndex = 4
        Me.RALPagamento.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'RALTotaleRit
        '
        Me.RALTotaleRit.AcceptsReturn = True
        Me.RALTotaleRit.BackColor = System.Drawing.SystemColors.Window
        Me.RALTotaleRit.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RALTotaleRit.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RALTotaleRit.Location = New System.Drawing.Point(281, 100)
        Me.RALTotaleRit.MaxLength = 0
        Me.RALTotaleRit.Name = "RALTotaleRit"
        Me.RALTotaleRit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALTotaleRit.Size = New System.Drawing.Size(105, 20)
        Me.RALTotaleRit.TabIndex = 6
        Me.RALTotaleRit.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'RALRef_Nr
        '
        Me.RALRef_Nr.AcceptsReturn = True
        Me.RALRef_Nr.BackColor = System.Drawing.SystemColors.Window
        Me.RALRef_Nr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RALRef_Nr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RALRef_Nr.Location = New System.Drawing.Point(102, 56)
        Me.RALRef_Nr.MaxLength = 30
        Me.RALRef_Nr.Name = "RALRef_Nr"
        Me.RALRef_Nr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALRef_Nr.Size = New System.Drawing.Size(242, 20)
        Me.RALRef_Nr.TabIndex = 2
        '
        'RALDcContatto
        '
        Me.RALDcContatto.FormattingEnabled = True
        Me.RALDcContatto.Location = New System.Drawing.Point(102, 15)
        Me.RALDcContatto.Name = "RALDcContatto"
        Me.RALDcContatto.Size = New System.Drawing.Size(402, 21)
        Me.RALDcContatto.TabIndex = 0
        '
        'RALDCBItem1
        '
        Me.RALDCBItem1.FormattingEnabled = True
        Me.RALDCBItem1.Location = New System.Drawing.Point(121, 189)
        Me.RALDCBItem1.Name = "RALDCBItem1"
        Me.RALDCBItem1.Size = New System.Drawing.Size(391, 21)
        Me.RALDCBItem1.TabIndex = 8
        '
        'RALDCBItem2
        '
        Me.RALDCBItem2.FormattingEnabled = True
        Me.RALDCBItem2.Location = New System.Drawing.Point(121, 213)
        Me.RALDCBItem2.Name = "RALDCBItem2"
        Me.RALDCBItem2.Size = New System.Drawing.Size(391, 21)
        Me.RALDCBItem2.TabIndex = 9
        '
        'RALLabel10
        '
        Me.RALLabel10.BackColor = System.Drawing.SystemColors.Control
        Me.RALLabel10.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALLabel10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.RALLabel10.Location = New System.Drawing.Point(14, 216)
        Me.RALLabel10.Name = "RALLabel10"
        Me.RALLabel10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALLabel10.Size = New System.Drawing.Size(105, 15)
        Me.RALLabel10.TabIndex = 36
        Me.RALLabel10.Text = "Withholding Tax"
        Me.RALLabel10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RALLabel4
        '
        Me.RALLabel4.BackColor = System.Drawing.SystemColors.Control
        Me.RALLabel4.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALLabel4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.RALLabel4.Location = New System.Drawing.Point(14, 192)
        Me.RALLabel4.Name = "RALLabel4"
        Me.RALLabel4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALLabel4.Size = New System.Drawing.Size(105, 15)
        Me.RALLabel4.TabIndex = 35
        Me.RALLabel4.Text = "Bank/Cash"
        Me.RALLabel4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RALLabel6
        '
        Me.RALLabel6.BackColor = System.Drawing.SystemColors.Control
        Me.RALLabel6.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALLabel6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.RALLabel6.Location = New System.Drawing.Point(170, 83)
        Me.RALLabel6.Name = "RALLabel6"
        Me.RALLabel6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALLabel6.Size = New System.Drawing.Size(105, 15)
        Me.RALLabel6.TabIndex = 31
        Me.RALLabel6.Text = "Payment"
        Me.RALLabel6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RALLabel5
        '
        Me.RALLabel5.BackColor = System.Drawing.SystemColors.Control
        Me.RALLabel5.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALLabel5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.RALLabel5.Location = New System.Drawing.Point(13, 18)
        Me.RALLabel5.Name = "RALLabel5"
        Me.RALLabel5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALLabel5.Size = New System.Drawing.Size(73, 15)
        Me.RALLabel5.TabIndex = 14
        Me.RALLabel5.Text = "Supplier"
        Me.RALLabel5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RALLabel14
        '
        Me.RALLabel14.BackColor = System.Drawing.SystemColors.Control
        Me.RALLabel14.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALLabel14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.RALLabel14.Location = New System.Drawing.Point(170, 103)
        Me.RALLabel14.Name = "RALLabel14"
        Me.RALLabel14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALLabel14.Size = New System.Drawing.Size(105, 15)
        Me.RALLabel14.TabIndex = 13
        Me.RALLabel14.Text = "Total Deductions"
        Me.RALLabel14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RALLabel12
        '
        Me.RALLabel12.BackColor = System.Drawing.SystemColors.Control
        Me.RALLabel12.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALLabel12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.RALLabel12.Location = New System.Drawing.Point(13, 59)
        Me.RALLabel12.Name = "RALLabel12"
        Me.RALLabel12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALLabel12.Size = New System.Drawing.Size(73, 15)
        Me.RALLabel12.TabIndex = 12
        Me.RALLabel12.Text = "Ref nr"
        Me.RALLabel12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RALLabel11
        '
        Me.RALLabel11.BackColor = System.Drawing.SystemColors.Control
        Me.RALLabel11.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALLabel11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.RALLabel11.Location = New System.Drawing.Point(13, 39)
        Me.RALLabel11.Name = "RALLabel11"
        Me.RALLabel11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALLabel11.Size = New System.Drawing.Size(105, 15)
        Me.RALLabel11.TabIndex = 11
        Me.RALLabel11.Text = "Description"
        Me.RALLabel11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RALLabel3
        '
        Me.RALLabel3.BackColor = System.Drawing.SystemColors.Control
        Me.RALLabel3.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALLabel3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.RALLabel3.Location = New System.Drawing.Point(133, 413)
        Me.RALLabel3.Name = "RALLabel3"
        Me.RALLabel3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALLabel3.Size = New System.Drawing.Size(104, 15)
        Me.RALLabel3.TabIndex = 32
        Me.RALLabel3.Text = "Record Nr. PN"
        Me.RALLabel3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'RALLabel21
        '
        Me.RALLabel21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.RALLabel21.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALLabel21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RALLabel21.ForeColor = System.Drawing.Color.White
        Me.RALLabel21.Location = New System.Drawing.Point(-112, 2)
        Me.RALLabel21.Name = "RALLabel21"
        Me.RALLabel21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALLabel21.Size = New System.Drawing.Size(777, 29)
        Me.RALLabel21.TabIndex = 30
        Me.RALLabel21.Text = "Professional Charges"
        Me.RALLabel21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.TabPage2.Controls.Add(Me.GroupBox11)
        Me.TabPage2.Location = New System.Drawing.Point(4, 49)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(1410, 641)
        Me.TabPage2.TabIndex = 18
        Me.TabPage2.Text = "Transfer of Funds to Projects"
        '
        'GroupBox11
        '
        Me.GroupBox11.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.GroupBox11.Controls.Add(Me.Label43)
        Me.GroupBox11.Controls.Add(Me.RadioButton3)
        Me.GroupBox11.Controls.Add(Me.RadioButton2)
        Me.GroupBox11.Controls.Add(Me.RadioButton1)
        Me.GroupBox11.Controls.Add(Me.TRNettoValuta)
        Me.GroupBox11.Controls.Add(Me.CmdClean2)
        Me.GroupBox11.Controls.Add(Me.TRFrame2)
        Me.GroupBox11.Controls.Add(Me.TRDescrizione)
        Me.GroupBox11.Controls.Add(Me.TRFrame1)
        Me.GroupBox11.Controls.Add(Me.TRLabel10)
        Me.GroupBox11.Controls.Add(Me.TRCombo4)
        Me.GroupBox11.Controls.Add(Me.TRIddate)
        Me.GroupBox11.Controls.Add(Me.TRNumReg)
        Me.GroupBox11.Controls.Add(Me.TRCommand1)
        Me.GroupBox11.Controls.Add(Me.TRDcContatto)
        Me.GroupBox11.Controls.Add(Me.TRDCBanca1)
        Me.GroupBox11.Controls.Add(Me.TRDcSpese)
        Me.GroupBox11.Controls.Add(Me.TRDCSedeAmm)
        Me.GroupBox11.Controls.Add(Me.TRComboSede)
        Me.GroupBox11.Controls.Add(Me.TRDcProgetto)
        Me.GroupBox11.Controls.Add(Me.TRLabel11)
        Me.GroupBox11.Controls.Add(Me.TRLabel6)
        Me.GroupBox11.Controls.Add(Me.TRLabel20)
        Me.GroupBox11.Controls.Add(Me.TRLabel24)
        Me.GroupBox11.Controls.Add(Me.TRLabel1)
        Me.GroupBox11.Controls.Add(Me.TRLabel2)
        Me.GroupBox11.Controls.Add(Me.TRLabel22)
        Me.GroupBox11.Controls.Add(Me.TRLabel27)
        Me.GroupBox11.Controls.Add(Me.TRLabel12)
        Me.GroupBox11.Controls.Add(Me.TRLabel13)
        Me.GroupBox11.Controls.Add(Me.TRLabel21)
        Me.GroupBox11.Location = New System.Drawing.Point(420, 83)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(571, 470)
        Me.GroupBox11.TabIndex = 88
        Me.GroupBox11.TabStop = False
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.ForeColor = System.Drawing.Color.Navy
        Me.RadioButton3.Location = New System.Drawing.Point(473, 291)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(76, 17)
        Me.RadioButton3.TabIndex = 166
        Me.RadioButton3.Text = "Clear filters"
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.ForeColor = System.Drawing.Color.Navy
        Me.RadioButton2.Location = New System.Drawing.Point(301, 291)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(155, 17)
        Me.RadioButton2.TabIndex = 165
        Me.RadioButton2.Text = "Only B.Items Project A---->Z"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.ForeColor = System.Drawing.Color.Navy
        Me.RadioButton1.Location = New System.Drawing.Point(158, 291)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(113, 17)
        Me.RadioButton1.TabIndex = 164
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "View: Digit B.Items"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'TRNettoValuta
        '
        Me.TRNettoValuta.AcceptsReturn = True
        Me.TRNettoValuta.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TRNettoValuta.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TRNettoValuta.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TRNettoValuta.Location = New System.Drawing.Point(455, 227)
        Me.TRNettoValuta.MaxLength = 0
        Me.TRNettoValuta.Name = "TRNettoValuta"
        Me.TRNettoValuta.ReadOnly = True
        Me.TRNettoValuta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRNettoValuta.Size = New System.Drawing.Size(97, 20)
        Me.TRNettoValuta.TabIndex = 41
        Me.TRNettoValuta.TabStop = False
        Me.TRNettoValuta.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'CmdClean2
        '
        Me.CmdClean2.BackColor = System.Drawing.SystemColors.Control
        Me.CmdClean2.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdClean2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdClean2.Image = CType(resources.GetObject("CmdClean2.Image"), System.Drawing.Image)
        Me.CmdClean2.Location = New System.Drawing.Point(449, 416)
        Me.CmdClean2.Name = "CmdClean2"
        Me.CmdClean2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdClean2.Size = New System.Drawing.Size(103, 46)
        Me.CmdClean2.TabIndex = 163
        Me.CmdClean2.TabStop = False
        Me.CmdClean2.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.CmdClean2.UseVisualStyleBackColor = False
        '
        'TRFrame2
        '
        Me.TRFrame2.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.TRFrame2.Controls.Add(Me.TRTransfersChargeVal)
        Me.TRFrame2.Controls.Add(Me.TRExcRate)
        Me.TRFrame2.Controls.Add(Me.TRAmountInCurr)
        Me.TRFrame2.Controls.Add(Me.TRDCValute)
        Me.TRFrame2.Controls.Add(Me.TRLabel4)
        Me.TRFrame2.Controls.Add(Me.TRLabel9)
        Me.TRFrame2.Controls.Add(Me.TRLabel16)
        Me.TRFrame2.Controls.Add(Me.TRLabel8)
        Me.TRFrame2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TRFrame2.Location = New System.Drawing.Point(15, 124)
        Me.TRFrame2.Name = "TRFrame2"
        Me.TRFrame2.Padding = New System.Windows.Forms.Padding(0)
        Me.TRFrame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRFrame2.Size = New System.Drawing.Size(408, 65)
        Me.TRFrame2.TabIndex = 43
        Me.TRFrame2.TabStop = False
        '
        'TRTransfersChargeVal
        '
        Me.TRTransfersChargeVal.AcceptsReturn = True
        Me.TRTransfersChargeVal.BackColor = System.Drawing.SystemColors.Window
        Me.TRTransfersChargeVal.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TRTransfersChargeVal.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TRTransfersChargeVal.Location = New System.Drawing.Point(305, 33)
        Me.TRTransfersChargeVal.MaxLength = 0
        Me.TRTransfersChargeVal.Name = "TRTransfersChargeVal"
        Me.TRTransfersChargeVal.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRTransfersChargeVal.Size = New System.Drawing.Size(96, 20)
        Me.TRTransfersChargeVal.TabIndex = 3
        Me.TRTransfersChargeVal.Text = "0,00"
        Me.TRTransfersChargeVal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TRExcRate
        '
        Me.TRExcRate.AcceptsReturn = True
        Me.TRExcRate.BackColor = System.Drawing.SystemColors.Window
        Me.TRExcRate.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TRExcRate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TRExcRate.Location = New System.Drawing.Point(205, 33)
        Me.TRExcRate.MaxLength = 0
        Me.TRExcRate.Name = "TRExcRate"
        Me.TRExcRate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRExcRate.Size = New System.Drawing.Size(97, 20)
        Me.TRExcRate.TabIndex = 2
        Me.TRExcRate.Text = "0,00"
        Me.TRExcRate.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TRAmountInCurr
        '
        Me.TRAmountInCurr.AcceptsReturn = True
        Me.TRAmountInCurr.BackColor = System.Drawing.SystemColors.Window
        Me.TRAmountInCurr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TRAmountInCurr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TRAmountInCurr.Location = New System.Drawing.Point(80, 33)
        Me.TRAmountInCurr.MaxLength = 0
        Me.TRAmountInCurr.Name = "TRAmountInCurr"
        Me.TRAmountInCurr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRAmountInCurr.Size = New System.Drawing.Size(119, 20)
        Me.TRAmountInCurr.TabIndex = 1
        Me.TRAmountInCurr.Text = "0,00"
        Me.TRAmountInCurr.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TRDCValute
        '
        Me.TRDCValute.FormattingEnabled = True
        Me.TRDCValute.Location = New System.Drawing.Point(4, 33)
        Me.TRDCValute.Name = "TRDCValute"
        Me.TRDCValute.Size = New System.Drawing.Size(73, 21)
        Me.TRDCValute.TabIndex = 0
        '
        'TRLabel4
        '
        Me.TRLabel4.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.TRLabel4.Cursor = System.Windows.Forms.Cursors.Default
        Me.TRLabel4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TRLabel4.Location = New System.Drawing.Point(308, 14)
        Me.TRLabel4.Name = "TRLabel4"
        Me.TRLabel4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRLabel4.Size = New System.Drawing.Size(96, 15)
        Me.TRLabel4.TabIndex = 46
        Me.TRLabel4.Text = "Expend. in Italy"
        Me.TRLabel4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TRLabel9
        '
        Me.TRLabel9.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.TRLabel9.Cursor = System.Windows.Forms.Cursors.Default
        Me.TRLabel9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TRLabel9.Location = New System.Drawing.Point(205, 14)
        Me.TRLabel9.Name = "TRLabel9"
        Me.TRLabel9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRLabel9.Size = New System.Drawing.Size(97, 15)
        Me.TRLabel9.TabIndex = 45
        Me.TRLabel9.Text = "Change to Euro"
        Me.TRLabel9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TRLabel16
        '
        Me.TRLabel16.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.TRLabel16.Cursor = System.Windows.Forms.Cursors.Default
        Me.TRLabel16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TRLabel16.Location = New System.Drawing.Point(86, 14)
        Me.TRLabel16.Name = "TRLabel16"
        Me.TRLabel16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRLabel16.Size = New System.Drawing.Size(119, 15)
        Me.TRLabel16.TabIndex = 44
        Me.TRLabel16.Text = "Charge in Curr"
        Me.TRLabel16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TRLabel8
        '
        Me.TRLabel8.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.TRLabel8.Cursor = System.Windows.Forms.Cursors.Default
        Me.TRLabel8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TRLabel8.Location = New System.Drawing.Point(4, 14)
        Me.TRLabel8.Name = "TRLabel8"
        Me.TRLabel8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRLabel8.Size = New System.Drawing.Size(73, 15)
        Me.TRLabel8.TabIndex = 43
        Me.TRLabel8.Text = "Currency"
        Me.TRLabel8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TRDescrizione
        '
        Me.TRDescrizione.AcceptsReturn = True
        Me.TRDescrizione.BackColor = System.Drawing.SystemColors.Window
        Me.TRDescrizione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TRDescrizione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TRDescrizione.Location = New System.Drawing.Point(120, 98)
        Me.TRDescrizione.MaxLength = 60
        Me.TRDescrizione.Name = "TRDescrizione"
        Me.TRDescrizione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRDescrizione.Size = New System.Drawing.Size(440, 20)
        Me.TRDescrizione.TabIndex = 42
        '
        'TRFrame1
        '
        Me.TRFrame1.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.TRFrame1.Controls.Add(Me.TRGrossTransferred)
        Me.TRFrame1.Controls.Add(Me.TRTransfercharges)
        Me.TRFrame1.Controls.Add(Me.TRNetTransferred)
        Me.TRFrame1.Controls.Add(Me.TRLabel3)
        Me.TRFrame1.Controls.Add(Me.TRLabel5)
        Me.TRFrame1.Controls.Add(Me.TRLabel7)
        Me.TRFrame1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.TRFrame1.Location = New System.Drawing.Point(15, 195)
        Me.TRFrame1.Name = "TRFrame1"
        Me.TRFrame1.Padding = New System.Windows.Forms.Padding(0)
        Me.TRFrame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRFrame1.Size = New System.Drawing.Size(408, 66)
        Me.TRFrame1.TabIndex = 44
        Me.TRFrame1.TabStop = False
        Me.TRFrame1.Text = "Euro"
        '
        'TRGrossTransferred
        '
        Me.TRGrossTransferred.AcceptsReturn = True
        Me.TRGrossTransferred.BackColor = System.Drawing.SystemColors.Window
        Me.TRGrossTransferred.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TRGrossTransferred.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TRGrossTransferred.Location = New System.Drawing.Point(91, 32)
        Me.TRGrossTransferred.MaxLength = 0
        Me.TRGrossTransferred.Name = "TRGrossTransferred"
        Me.TRGrossTransferred.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TRGrossTransferred.Size = New System.Drawing.Size(108, 20)
        Me.TRGrossTransferred.TabIndex = 1
        Me.TRGrossTransferred.Text = "0,00"
        Me.TRGrossTransferred.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TRTransfercharges
        '
        Me.TRTransfercharges.AcceptsReturn = True
        Me.TRTransfercharges.BackColor = System.Drawing.SystemColors.Window
        Me.TRTransfercharges.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TRTransfercharges.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TRTransfercharges.Location = New System.Drawing.Point(199, 32)
    End Sub

End Class
