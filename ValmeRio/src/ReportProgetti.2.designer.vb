Partial Class ReportProgetti
    Inherits System.Windows.Forms.Form
#Region "Codice generato da Progettazione Windows Form "
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ReportProgetti))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.ComboLingua = New System.Windows.Forms.ComboBox
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.Command30 = New System.Windows.Forms.Button
        Me.Command15 = New System.Windows.Forms.Button
        Me.Command21 = New System.Windows.Forms.Button
        Me.Command22 = New System.Windows.Forms.Button
        Me.Command37 = New System.Windows.Forms.Button
        Me.Command23 = New System.Windows.Forms.Button
        Me.Command11 = New System.Windows.Forms.Button
        Me.Command25 = New System.Windows.Forms.Button
        Me.Colonne = New System.Windows.Forms.TextBox
        Me.Revisions = New System.Windows.Forms.TextBox
        Me.Command5 = New System.Windows.Forms.Button
        Me.Command4 = New System.Windows.Forms.Button
        Me.Command6 = New System.Windows.Forms.Button
        Me.Command16 = New System.Windows.Forms.Button
        Me.Command7 = New System.Windows.Forms.Button
        Me.Command1 = New System.Windows.Forms.Button
        Me.Command3 = New System.Windows.Forms.Button
        Me.Command8 = New System.Windows.Forms.Button
        Me.Command9 = New System.Windows.Forms.Button
        Me.MeseAnnoFiscale = New System.Windows.Forms.TextBox
        Me.Datainiziotrans = New System.Windows.Forms.TextBox
        Me.DataProroga = New System.Windows.Forms.TextBox
        Me.Inizio = New System.Windows.Forms.TextBox
        Me.DataCombo3 = New System.Windows.Forms.ComboBox
        Me.DcProgettoL = New System.Windows.Forms.ComboBox
        Me.DCInterim = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Etichetta14 = New System.Windows.Forms.Label
        Me.Etichetta8 = New System.Windows.Forms.Label
        Me.Etichetta29 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.DatainiziotransEtichetta = New System.Windows.Forms.Label
        Me.DatafinetransEtichetta = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Command29 = New System.Windows.Forms.Button
        Me.Command2 = New System.Windows.Forms.Button
        Me.Command10 = New System.Windows.Forms.Button
        Me.Frame9 = New System.Windows.Forms.GroupBox
        Me.Command24 = New System.Windows.Forms.Button
        Me.Command20 = New System.Windows.Forms.Button
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
        Me.Frame1.SuspendLayout()
        Me.Frame9.SuspendLayout()
        Me.SuspendLayout()
        '
        'ComboLingua
        '
        Me.ComboLingua.BackColor = System.Drawing.SystemColors.Window
        Me.ComboLingua.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComboLingua.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ComboLingua.Location = New System.Drawing.Point(469, 399)
        Me.ComboLingua.Margin = New System.Windows.Forms.Padding(4)
        Me.ComboLingua.Name = "ComboLingua"
        Me.ComboLingua.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboLingua.Size = New System.Drawing.Size(53, 21)
        Me.ComboLingua.TabIndex = 50
        Me.ComboLingua.Text = "IT"
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.ComboLingua)
        Me.Frame1.Controls.Add(Me.Command30)
        Me.Frame1.Controls.Add(Me.Command15)
        Me.Frame1.Controls.Add(Me.Command21)
        Me.Frame1.Controls.Add(Me.Command22)
        Me.Frame1.Controls.Add(Me.Command37)
        Me.Frame1.Controls.Add(Me.Command23)
        Me.Frame1.Controls.Add(Me.Command11)
        Me.Frame1.Controls.Add(Me.Command25)
        Me.Frame1.Controls.Add(Me.Colonne)
        Me.Frame1.Controls.Add(Me.Revisions)
        Me.Frame1.Controls.Add(Me.Command5)
        Me.Frame1.Controls.Add(Me.Command4)
        Me.Frame1.Controls.Add(Me.Command6)
        Me.Frame1.Controls.Add(Me.Command16)
        Me.Frame1.Controls.Add(Me.Command7)
        Me.Frame1.Controls.Add(Me.Command1)
        Me.Frame1.Controls.Add(Me.Command3)
        Me.Frame1.Controls.Add(Me.Command8)
        Me.Frame1.Controls.Add(Me.Command9)
        Me.Frame1.Controls.Add(Me.MeseAnnoFiscale)
        Me.Frame1.Controls.Add(Me.Datainiziotrans)
        Me.Frame1.Controls.Add(Me.DataProroga)
        Me.Frame1.Controls.Add(Me.Inizio)
        Me.Frame1.Controls.Add(Me.DataCombo3)
        Me.Frame1.Controls.Add(Me.DcProgettoL)
        Me.Frame1.Controls.Add(Me.DCInterim)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.Controls.Add(Me.Etichetta14)
        Me.Frame1.Controls.Add(Me.Etichetta8)
        Me.Frame1.Controls.Add(Me.Etichetta29)
        Me.Frame1.Controls.Add(Me.Label2)
        Me.Frame1.Controls.Add(Me.DatainiziotransEtichetta)
        Me.Frame1.Controls.Add(Me.DatafinetransEtichetta)
        Me.Frame1.Controls.Add(Me.Label3)
        Me.Frame1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Frame1.Location = New System.Drawing.Point(11, 10)
        Me.Frame1.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(876, 454)
        Me.Frame1.TabIndex = 7
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Budgets"
        '
        'Command30
        '
        Me.Command30.BackColor = System.Drawing.SystemColors.Control
        Me.Command30.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command30.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command30.Image = CType(resources.GetObject("Command30.Image"), System.Drawing.Image)
        Me.Command30.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command30.Location = New System.Drawing.Point(597, 142)
        Me.Command30.Margin = New System.Windows.Forms.Padding(4)
        Me.Command30.Name = "Command30"
        Me.Command30.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command30.Size = New System.Drawing.Size(267, 59)
        Me.Command30.TabIndex = 51
        Me.Command30.Text = "Expenditures by Date"
        Me.Command30.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command30.UseVisualStyleBackColor = False
        '
        'Command15
        '
        Me.Command15.BackColor = System.Drawing.SystemColors.Control
        Me.Command15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command15.Image = CType(resources.GetObject("Command15.Image"), System.Drawing.Image)
        Me.Command15.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command15.Location = New System.Drawing.Point(597, 384)
        Me.Command15.Margin = New System.Windows.Forms.Padding(4)
        Me.Command15.Name = "Command15"
        Me.Command15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command15.Size = New System.Drawing.Size(267, 59)
        Me.Command15.TabIndex = 48
        Me.Command15.Text = "Trial Balance"
        Me.Command15.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command15.UseVisualStyleBackColor = False
        '
        'Command21
        '
        Me.Command21.BackColor = System.Drawing.SystemColors.Control
        Me.Command21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command21.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command21.Image = CType(resources.GetObject("Command21.Image"), System.Drawing.Image)
        Me.Command21.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command21.Location = New System.Drawing.Point(597, 20)
        Me.Command21.Margin = New System.Windows.Forms.Padding(4)
        Me.Command21.Name = "Command21"
        Me.Command21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command21.Size = New System.Drawing.Size(267, 59)
        Me.Command21.TabIndex = 47
        Me.Command21.Text = "Detail B.Lines and Currency"
        Me.Command21.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command21.UseVisualStyleBackColor = False
        '
        'Command22
        '
        Me.Command22.BackColor = System.Drawing.SystemColors.Control
        Me.Command22.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command22.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command22.Image = CType(resources.GetObject("Command22.Image"), System.Drawing.Image)
        Me.Command22.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command22.Location = New System.Drawing.Point(597, 81)
        Me.Command22.Margin = New System.Windows.Forms.Padding(4)
        Me.Command22.Name = "Command22"
        Me.Command22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command22.Size = New System.Drawing.Size(267, 59)
        Me.Command22.TabIndex = 46
        Me.Command22.Text = "Detail B.Line"
        Me.Command22.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command22.UseVisualStyleBackColor = False
        '
        'Command37
        '
        Me.Command37.BackColor = System.Drawing.SystemColors.Control
        Me.Command37.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command37.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command37.Image = CType(resources.GetObject("Command37.Image"), System.Drawing.Image)
        Me.Command37.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command37.Location = New System.Drawing.Point(597, 202)
        Me.Command37.Margin = New System.Windows.Forms.Padding(4)
        Me.Command37.Name = "Command37"
        Me.Command37.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command37.Size = New System.Drawing.Size(267, 59)
        Me.Command37.TabIndex = 45
        Me.Command37.Text = "Total Expend. (Curr )"
        Me.Command37.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command37.UseVisualStyleBackColor = False
        '
        'Command23
        '
        Me.Command23.BackColor = System.Drawing.SystemColors.Control
        Me.Command23.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command23.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command23.Image = CType(resources.GetObject("Command23.Image"), System.Drawing.Image)
        Me.Command23.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command23.Location = New System.Drawing.Point(597, 263)
        Me.Command23.Margin = New System.Windows.Forms.Padding(4)
        Me.Command23.Name = "Command23"
        Me.Command23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command23.Size = New System.Drawing.Size(267, 59)
        Me.Command23.TabIndex = 44
        Me.Command23.Text = "Total Expenses for B.Item"
        Me.Command23.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command23.UseVisualStyleBackColor = False
        '
        'Command11
        '
        Me.Command11.BackColor = System.Drawing.SystemColors.Control
        Me.Command11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command11.Image = CType(resources.GetObject("Command11.Image"), System.Drawing.Image)
        Me.Command11.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command11.Location = New System.Drawing.Point(597, 324)
        Me.Command11.Margin = New System.Windows.Forms.Padding(4)
        Me.Command11.Name = "Command11"
        Me.Command11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command11.Size = New System.Drawing.Size(267, 59)
        Me.Command11.TabIndex = 43
        Me.Command11.Text = "Detail charges"
        Me.Command11.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command11.UseVisualStyleBackColor = False
        '
        'Command25
        '
        Me.Command25.BackColor = System.Drawing.SystemColors.Control
        Me.Command25.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command25.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command25.Image = CType(resources.GetObject("Command25.Image"), System.Drawing.Image)
        Me.Command25.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command25.Location = New System.Drawing.Point(11, 298)
        Me.Command25.Margin = New System.Windows.Forms.Padding(4)
        Me.Command25.Name = "Command25"
        Me.Command25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command25.Size = New System.Drawing.Size(193, 70)
        Me.Command25.TabIndex = 39
        Me.Command25.Text = "MAE - Budget and Interim"
        Me.Command25.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command25.UseVisualStyleBackColor = False
        '
        'Colonne
        '
        Me.Colonne.AcceptsReturn = True
        Me.Colonne.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Colonne.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Colonne.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Colonne.Location = New System.Drawing.Point(245, 102)
        Me.Colonne.Margin = New System.Windows.Forms.Padding(4)
        Me.Colonne.MaxLength = 0
        Me.Colonne.Name = "Colonne"
        Me.Colonne.ReadOnly = True
        Me.Colonne.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Colonne.Size = New System.Drawing.Size(40, 20)
        Me.Colonne.TabIndex = 21
        Me.Colonne.TabStop = False
        '
        'Revisions
        '
        Me.Revisions.AcceptsReturn = True
        Me.Revisions.BackColor = System.Drawing.Color.White
        Me.Revisions.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Revisions.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Revisions.Location = New System.Drawing.Point(107, 102)
        Me.Revisions.Margin = New System.Windows.Forms.Padding(4)
        Me.Revisions.MaxLength = 0
        Me.Revisions.Name = "Revisions"
        Me.Revisions.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Revisions.Size = New System.Drawing.Size(29, 20)
        Me.Revisions.TabIndex = 20
        Me.Revisions.TabStop = False
        '
        'Command5
        '
        Me.Command5.BackColor = System.Drawing.SystemColors.Control
        Me.Command5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command5.Image = CType(resources.GetObject("Command5.Image"), System.Drawing.Image)
        Me.Command5.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command5.Location = New System.Drawing.Point(397, 158)
        Me.Command5.Margin = New System.Windows.Forms.Padding(4)
        Me.Command5.Name = "Command5"
        Me.Command5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command5.Size = New System.Drawing.Size(193, 70)
        Me.Command5.TabIndex = 19
        Me.Command5.TabStop = False
        Me.Command5.Text = "Budget and Revision"
        Me.Command5.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command5.UseVisualStyleBackColor = False
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
        Me.Command4.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command4.Location = New System.Drawing.Point(11, 158)
        Me.Command4.Margin = New System.Windows.Forms.Padding(4)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(193, 70)
        Me.Command4.TabIndex = 18
        Me.Command4.TabStop = False
        Me.Command4.Text = "Budget and Interim"
        Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command4.UseVisualStyleBackColor = False
        '
        'Command6
        '
        Me.Command6.BackColor = System.Drawing.SystemColors.Control
        Me.Command6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command6.Image = CType(resources.GetObject("Command6.Image"), System.Drawing.Image)
        Me.Command6.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command6.Location = New System.Drawing.Point(11, 368)
        Me.Command6.Margin = New System.Windows.Forms.Padding(4)
        Me.Command6.Name = "Command6"
        Me.Command6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command6.Size = New System.Drawing.Size(193, 70)
        Me.Command6.TabIndex = 17
        Me.Command6.TabStop = False
        Me.Command6.Text = "Non Local Expend."
        Me.Command6.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command6.UseVisualStyleBackColor = False
        '
        'Command16
        '
        Me.Command16.BackColor = System.Drawing.SystemColors.Control
        Me.Command16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command16.Image = CType(resources.GetObject("Command16.Image"), System.Drawing.Image)
        Me.Command16.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command16.Location = New System.Drawing.Point(204, 298)
        Me.Command16.Margin = New System.Windows.Forms.Padding(4)
        Me.Command16.Name = "Command16"
        Me.Command16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command16.Size = New System.Drawing.Size(193, 70)
        Me.Command16.TabIndex = 16
        Me.Command16.Text = "Budget and Expenses Fiscal Year"
        Me.Command16.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command16.UseVisualStyleBackColor = False
        '
        'Command7
        '
        Me.Command7.BackColor = System.Drawing.SystemColors.Control
        Me.Command7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command7.Image = CType(resources.GetObject("Command7.Image"), System.Drawing.Image)
        Me.Command7.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command7.Location = New System.Drawing.Point(11, 228)
        Me.Command7.Margin = New System.Windows.Forms.Padding(4)
        Me.Command7.Name = "Command7"
        Me.Command7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command7.Size = New System.Drawing.Size(193, 70)
        Me.Command7.TabIndex = 15
        Me.Command7.TabStop = False
        Me.Command7.Text = "Total non Local Exp."
        Me.Command7.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command7.UseVisualStyleBackColor = False
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
        Me.Command1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command1.Location = New System.Drawing.Point(204, 368)
        Me.Command1.Margin = New System.Windows.Forms.Padding(4)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(193, 70)
        Me.Command1.TabIndex = 14
        Me.Command1.TabStop = False
        Me.Command1.Text = "Local Expend."
        Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command1.UseVisualStyleBackColor = False
        '
        'Command3
        '
        Me.Command3.BackColor = System.Drawing.SystemColors.Control
        Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command3.Image = CType(resources.GetObject("Command3.Image"), System.Drawing.Image)
        Me.Command3.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command3.Location = New System.Drawing.Point(204, 158)
        Me.Command3.Margin = New System.Windows.Forms.Padding(4)
        Me.Command3.Name = "Command3"
        Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command3.Size = New System.Drawing.Size(193, 70)
        Me.Command3.TabIndex = 13
        Me.Command3.TabStop = False
        Me.Command3.Text = "Expenses"
        Me.Command3.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command3.UseVisualStyleBackColor = False
        '
        'Command8
        '
        Me.Command8.BackColor = System.Drawing.SystemColors.Control
        Me.Command8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command8.Image = CType(resources.GetObject("Command8.Image"), System.Drawing.Image)
        Me.Command8.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command8.Location = New System.Drawing.Point(204, 228)
        Me.Command8.Margin = New System.Windows.Forms.Padding(4)
        Me.Command8.Name = "Command8"
        Me.Command8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command8.Size = New System.Drawing.Size(193, 70)
        Me.Command8.TabIndex = 12
        Me.Command8.TabStop = False
        Me.Command8.Text = "Total Local Exp."
        Me.Command8.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command8.UseVisualStyleBackColor = False
        '
        'Command9
        '
        Me.Command9.BackColor = System.Drawing.SystemColors.Control
        Me.Command9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command9.Image = CType(resources.GetObject("Command9.Image"), System.Drawing.Image)
        Me.Command9.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command9.Location = New System.Drawing.Point(397, 228)
        Me.Command9.Margin = New System.Windows.Forms.Padding(4)
        Me.Command9.Name = "Command9"
        Me.Command9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command9.Size = New System.Drawing.Size(193, 70)
        Me.Command9.TabIndex = 11
        Me.Command9.TabStop = False
        Me.Command9.Text = "WIP"
        Me.Command9.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command9.UseVisualStyleBackColor = False
        '
        'MeseAnnoFiscale
        '
        Me.MeseAnnoFiscale.AcceptsReturn = True
        Me.MeseAnnoFiscale.BackColor = System.Drawing.Color.White
        Me.MeseAnnoFiscale.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.MeseAnnoFiscale.ForeColor = System.Drawing.SystemColors.WindowText
        Me.MeseAnnoFiscale.Location = New System.Drawing.Point(424, 127)
        Me.MeseAnnoFiscale.Margin = New System.Windows.Forms.Padding(4)
        Me.MeseAnnoFiscale.MaxLength = 0
        Me.MeseAnnoFiscale.Name = "MeseAnnoFiscale"
        Me.MeseAnnoFiscale.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.MeseAnnoFiscale.Size = New System.Drawing.Size(29, 20)
        Me.MeseAnnoFiscale.TabIndex = 10
        Me.MeseAnnoFiscale.TabStop = False
        Me.MeseAnnoFiscale.Text = "12"
        '
        'Datainiziotrans
        '
        Me.Datainiziotrans.AcceptsReturn = True
        Me.Datainiziotrans.BackColor = System.Drawing.Color.White
        Me.Datainiziotrans.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Datainiziotrans.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Datainiziotrans.Location = New System.Drawing.Point(107, 55)
        Me.Datainiziotrans.Margin = New System.Windows.Forms.Padding(4)
        Me.Datainiziotrans.MaxLength = 0
        Me.Datainiziotrans.Name = "Datainiziotrans"
        Me.Datainiziotrans.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Datainiziotrans.Size = New System.Drawing.Size(117, 20)
        Me.Datainiziotrans.TabIndex = 1
        Me.Datainiziotrans.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'DataProroga
        '
        Me.DataProroga.AcceptsReturn = True
        Me.DataProroga.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataProroga.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataProroga.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataProroga.Location = New System.Drawing.Point(224, 79)
        Me.DataProroga.Margin = New System.Windows.Forms.Padding(4)
        Me.DataProroga.MaxLength = 0
        Me.DataProroga.Name = "DataProroga"
        Me.DataProroga.ReadOnly = True
        Me.DataProroga.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataProroga.Size = New System.Drawing.Size(116, 20)
        Me.DataProroga.TabIndex = 9
        Me.DataProroga.TabStop = False
        Me.DataProroga.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Inizio
        '
        Me.Inizio.AcceptsReturn = True
        Me.Inizio.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Inizio.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Inizio.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Inizio.Location = New System.Drawing.Point(107, 79)
        Me.Inizio.Margin = New System.Windows.Forms.Padding(4)
        Me.Inizio.MaxLength = 0
        Me.Inizio.Name = "Inizio"
        Me.Inizio.ReadOnly = True
        Me.Inizio.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Inizio.Size = New System.Drawing.Size(117, 20)
        Me.Inizio.TabIndex = 8
        Me.Inizio.TabStop = False
        Me.Inizio.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'DataCombo3
        '
        Me.DataCombo3.FormattingEnabled = True
        Me.DataCombo3.Location = New System.Drawing.Point(107, 126)
        Me.DataCombo3.Margin = New System.Windows.Forms.Padding(4)
        Me.DataCombo3.Name = "DataCombo3"
        Me.DataCombo3.Size = New System.Drawing.Size(73, 21)
        Me.DataCombo3.TabIndex = 22
        '
        'DcProgettoL
        '
        Me.DcProgettoL.FormattingEnabled = True
        Me.DcProgettoL.Location = New System.Drawing.Point(107, 31)
        Me.DcProgettoL.Margin = New System.Windows.Forms.Padding(4)
        Me.DcProgettoL.Name = "DcProgettoL"
        Me.DcProgettoL.Size = New System.Drawing.Size(313, 21)
        Me.DcProgettoL.TabIndex = 0
        '
        'DCInterim
        '
        Me.DCInterim.FormattingEnabled = True
        Me.DCInterim.Location = New System.Drawing.Point(289, 55)
        Me.DCInterim.Margin = New System.Windows.Forms.Padding(4)
        Me.DCInterim.Name = "DCInterim"
        Me.DCInterim.Size = New System.Drawing.Size(131, 21)
        Me.DCInterim.TabIndex = 2
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(149, 105)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(55, 13)
        Me.Label1.TabIndex = 30
        Me.Label1.Text = "Nr. Interim"
        '
        'Etichetta14
        '
        Me.Etichetta14.AutoSize = True
        Me.Etichetta14.BackColor = System.Drawing.SystemColors.Control
        Me.Etichetta14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Etichetta14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Etichetta14.Location = New System.Drawing.Point(11, 130)
        Me.Etichetta14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Etichetta14.Name = "Etichetta14"
        Me.Etichetta14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Etichetta14.Size = New System.Drawing.Size(49, 13)
        Me.Etichetta14.TabIndex = 29
        Me.Etichetta14.Text = "Currency"
        '
        'Etichetta8
        '
        Me.Etichetta8.AutoSize = True
        Me.Etichetta8.BackColor = System.Drawing.SystemColors.Control
        Me.Etichetta8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Etichetta8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Etichetta8.Location = New System.Drawing.Point(11, 34)
        Me.Etichetta8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Etichetta8.Name = "Etichetta8"
        Me.Etichetta8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Etichetta8.Size = New System.Drawing.Size(40, 13)
        Me.Etichetta8.TabIndex = 28
        Me.Etichetta8.Text = "Project"
        '
        'Etichetta29
        '
        Me.Etichetta29.AutoSize = True
        Me.Etichetta29.BackColor = System.Drawing.SystemColors.Control
        Me.Etichetta29.Cursor = System.Windows.Forms.Cursors.Default
        Me.Etichetta29.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Etichetta29.Location = New System.Drawing.Point(11, 105)
        Me.Etichetta29.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Etichetta29.Name = "Etichetta29"
        Me.Etichetta29.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Etichetta29.Size = New System.Drawing.Size(53, 13)
        Me.Etichetta29.TabIndex = 27
        Me.Etichetta29.Text = "Revisions"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(224, 130)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(129, 13)
        Me.Label2.TabIndex = 26
        Me.Label2.Text = "Month Closing Fiscal Year"
        '
        'DatainiziotransEtichetta
        '
        Me.DatainiziotransEtichetta.AutoSize = True
        Me.DatainiziotransEtichetta.BackColor = System.Drawing.SystemColors.Control
        Me.DatainiziotransEtichetta.Cursor = System.Windows.Forms.Cursors.Default
        Me.DatainiziotransEtichetta.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.DatainiziotransEtichetta.Location = New System.Drawing.Point(11, 59)
        Me.DatainiziotransEtichetta.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.DatainiziotransEtichetta.Name = "DatainiziotransEtichetta"
        Me.DatainiziotransEtichetta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DatainiziotransEtichetta.Size = New System.Drawing.Size(30, 13)
        Me.DatainiziotransEtichetta.TabIndex = 25
        Me.DatainiziotransEtichetta.Text = "From"
        '
        'DatafinetransEtichetta
        '
        Me.DatafinetransEtichetta.BackColor = System.Drawing.SystemColors.Control
        Me.DatafinetransEtichetta.Cursor = System.Windows.Forms.Cursors.Default
        Me.DatafinetransEtichetta.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.DatafinetransEtichetta.Location = New System.Drawing.Point(224, 59)
        Me.DatafinetransEtichetta.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.DatafinetransEtichetta.Name = "DatafinetransEtichetta"
        Me.DatafinetransEtichetta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DatafinetransEtichetta.Size = New System.Drawing.Size(65, 17)
        Me.DatafinetransEtichetta.TabIndex = 24
        Me.DatafinetransEtichetta.Text = "To"
        Me.DatafinetransEtichetta.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(11, 82)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(46, 13)
        Me.Label3.TabIndex = 23
        Me.Label3.Text = "Eligibility"
        '
        'Command29
        '
        Me.Command29.BackColor = System.Drawing.SystemColors.Control
        Me.Command29.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command29.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command29.Image = CType(resources.GetObject("Command29.Image"), System.Drawing.Image)
        Me.Command29.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command29.Location = New System.Drawing.Point(427, 482)
        Me.Command29.Margin = New System.Windows.Forms.Padding(4)
        Me.Command29.Name = "Command29"
        Me.Command29.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command29.Size = New System.Drawing.Size(140, 79)
        Me.Command29.TabIndex = 6
        Me.Command29.Text = "Purchases with Npw-Form"
        Me.Command29.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command29.UseVisualStyleBackColor = False
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
        Me.Command2.Location = New System.Drawing.Point(747, 482)
        Me.Command2.Margin = New System.Windows.Forms.Padding(4)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(140, 79)
        Me.Command2.TabIndex = 5
        Me.Command2.TabStop = False
        Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command2.UseVisualStyleBackColor = False
        '
        'Command10
        '
        Me.Command10.BackColor = System.Drawing.SystemColors.Control
        Me.Command10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command10.Image = CType(resources.GetObject("Command10.Image"), System.Drawing.Image)
        Me.Command10.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command10.Location = New System.Drawing.Point(589, 482)
        Me.Command10.Margin = New System.Windows.Forms.Padding(4)
        Me.Command10.Name = "Command10"
        Me.Command10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command10.Size = New System.Drawing.Size(140, 79)
        Me.Command10.TabIndex = 4
        Me.Command10.Text = "Staff"
        Me.Command10.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command10.UseVisualStyleBackColor = False
        '
        'Frame9
        '
        Me.Frame9.BackColor = System.Drawing.SystemColors.Control
        Me.Frame9.Controls.Add(Me.Command24)
        Me.Frame9.Controls.Add(Me.Command20)
        Me.Frame9.Controls.Add(Me.ProgressBar1)
        Me.Frame9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Frame9.Location = New System.Drawing.Point(11, 482)
        Me.Frame9.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame9.Name = "Frame9"
        Me.Frame9.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame9.Size = New System.Drawing.Size(408, 89)
        Me.Frame9.TabIndex = 3
        Me.Frame9.TabStop = False
        '
        'Command24
        '
        Me.Command24.BackColor = System.Drawing.SystemColors.Control
        Me.Command24.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command24.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command24.Image = CType(resources.GetObject("Command24.Image"), System.Drawing.Image)
        Me.Command24.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command24.Location = New System.Drawing.Point(204, 15)
        Me.Command24.Margin = New System.Windows.Forms.Padding(4)
        Me.Command24.Name = "Command24"
        Me.Command24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command24.Size = New System.Drawing.Size(193, 59)
        Me.Command24.TabIndex = 41
        Me.Command24.Text = "Exchange rates by Project"
        Me.Command24.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command24.UseVisualStyleBackColor = False
        '
        'Command20
        '
        Me.Command20.BackColor = System.Drawing.SystemColors.Control
        Me.Command20.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command20.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command20.Image = CType(resources.GetObject("Command20.Image"), System.Drawing.Image)
        Me.Command20.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command20.Location = New System.Drawing.Point(11, 15)
        Me.Command20.Margin = New System.Windows.Forms.Padding(4)
        Me.Command20.Name = "Command20"
        Me.Command20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command20.Size = New System.Drawing.Size(193, 59)
        Me.Command20.TabIndex = 38
        Me.Command20.Text = "Detail Charges + C/Accounts"
        Me.Command20.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command20.UseVisualStyleBackColor = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(-112, 79)
        Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(4)
        Me.ProgressBar1.Maximum = 10000
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(581, 10)
        Me.ProgressBar1.TabIndex = 40
        '
        'ReportProgetti
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(890, 571)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Command29)
        Me.Controls.Add(Me.Frame9)
        Me.Controls.Add(Me.Command10)
        Me.Controls.Add(Me.Command2)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "ReportProgetti"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Projects"
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.Frame9.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
