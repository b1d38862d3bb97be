Partial Class I_PD
    Inherits System.Windows.Forms.Form

#Region "Codice generato da Progettazione Windows Form "

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponentPart4()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(I_PD))
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.RADescription.BackColor = System.Drawing.SystemColors.Window
        Me.RADescription.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RADescription.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RADescription.Location = New System.Drawing.Point(90, 69)
        Me.RADescription.Margin = New System.Windows.Forms.Padding(4)
        Me.RADescription.MaxLength = 60
        Me.RADescription.Name = "RADescription"
        Me.RADescription.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RADescription.Size = New System.Drawing.Size(399, 20)
        Me.RADescription.TabIndex = 5
        '
        'RAOption10
        '
        Me.RAOption10.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.RAOption10.Checked = True
        Me.RAOption10.Cursor = System.Windows.Forms.Cursors.Default
        Me.RAOption10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RAOption10.Location = New System.Drawing.Point(198, 9)
        Me.RAOption10.Margin = New System.Windows.Forms.Padding(4)
        Me.RAOption10.Name = "RAOption10"
        Me.RAOption10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RAOption10.Size = New System.Drawing.Size(23, 15)
        Me.RAOption10.TabIndex = 53
        Me.RAOption10.TabStop = True
        Me.RAOption10.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.RAOption10.UseVisualStyleBackColor = False
        '
        'RAEmLordo
        '
        Me.RAEmLordo.AcceptsReturn = True
        Me.RAEmLordo.BackColor = System.Drawing.SystemColors.Info
        Me.RAEmLordo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RAEmLordo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RAEmLordo.Location = New System.Drawing.Point(890, 32)
        Me.RAEmLordo.Margin = New System.Windows.Forms.Padding(4)
        Me.RAEmLordo.MaxLength = 0
        Me.RAEmLordo.Name = "RAEmLordo"
        Me.RAEmLordo.ReadOnly = True
        Me.RAEmLordo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RAEmLordo.Size = New System.Drawing.Size(128, 20)
        Me.RAEmLordo.TabIndex = 42
        Me.RAEmLordo.TabStop = False
        Me.RAEmLordo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'RAOption11
        '
        Me.RAOption11.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.RAOption11.Cursor = System.Windows.Forms.Cursors.Default
        Me.RAOption11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RAOption11.Location = New System.Drawing.Point(361, 9)
        Me.RAOption11.Margin = New System.Windows.Forms.Padding(4)
        Me.RAOption11.Name = "RAOption11"
        Me.RAOption11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RAOption11.Size = New System.Drawing.Size(23, 15)
        Me.RAOption11.TabIndex = 52
        Me.RAOption11.TabStop = True
        Me.RAOption11.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.RAOption11.UseVisualStyleBackColor = False
        '
        'RANettPercip
        '
        Me.RANettPercip.AcceptsReturn = True
        Me.RANettPercip.BackColor = System.Drawing.SystemColors.Info
        Me.RANettPercip.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RANettPercip.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RANettPercip.Location = New System.Drawing.Point(889, 67)
        Me.RANettPercip.Margin = New System.Windows.Forms.Padding(4)
        Me.RANettPercip.MaxLength = 0
        Me.RANettPercip.Name = "RANettPercip"
        Me.RANettPercip.ReadOnly = True
        Me.RANettPercip.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RANettPercip.Size = New System.Drawing.Size(128, 20)
        Me.RANettPercip.TabIndex = 16
        Me.RANettPercip.TabStop = False
        Me.RANettPercip.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'RAOption12
        '
        Me.RAOption12.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.RAOption12.Cursor = System.Windows.Forms.Cursors.Default
        Me.RAOption12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RAOption12.Location = New System.Drawing.Point(491, 9)
        Me.RAOption12.Margin = New System.Windows.Forms.Padding(4)
        Me.RAOption12.Name = "RAOption12"
        Me.RAOption12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RAOption12.Size = New System.Drawing.Size(15, 15)
        Me.RAOption12.TabIndex = 51
        Me.RAOption12.TabStop = True
        Me.RAOption12.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.RAOption12.UseVisualStyleBackColor = False
        '
        'RALabel28
        '
        Me.RALabel28.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.RALabel28.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALabel28.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.RALabel28.Location = New System.Drawing.Point(890, 52)
        Me.RALabel28.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.RALabel28.Name = "RALabel28"
        Me.RALabel28.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALabel28.Size = New System.Drawing.Size(128, 15)
        Me.RALabel28.TabIndex = 18
        Me.RALabel28.Text = "Net to Pay"
        Me.RALabel28.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RACheck1
        '
        Me.RACheck1.BackColor = System.Drawing.SystemColors.Control
        Me.RACheck1.Cursor = System.Windows.Forms.Cursors.Default
        Me.RACheck1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RACheck1.Location = New System.Drawing.Point(474, 51)
        Me.RACheck1.Margin = New System.Windows.Forms.Padding(4)
        Me.RACheck1.Name = "RACheck1"
        Me.RACheck1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RACheck1.Size = New System.Drawing.Size(15, 15)
        Me.RACheck1.TabIndex = 46
        Me.RACheck1.TabStop = False
        Me.RACheck1.UseVisualStyleBackColor = False
        '
        'RAAlIrpef
        '
        Me.RAAlIrpef.AcceptsReturn = True
        Me.RAAlIrpef.BackColor = System.Drawing.SystemColors.Window
        Me.RAAlIrpef.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RAAlIrpef.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RAAlIrpef.Location = New System.Drawing.Point(335, 48)
        Me.RAAlIrpef.Margin = New System.Windows.Forms.Padding(4)
        Me.RAAlIrpef.MaxLength = 0
        Me.RAAlIrpef.Name = "RAAlIrpef"
        Me.RAAlIrpef.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RAAlIrpef.Size = New System.Drawing.Size(64, 20)
        Me.RAAlIrpef.TabIndex = 4
        Me.RAAlIrpef.TabStop = False
        Me.RAAlIrpef.Text = "0"
        Me.RAAlIrpef.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'RAImporto
        '
        Me.RAImporto.AcceptsReturn = True
        Me.RAImporto.BackColor = System.Drawing.SystemColors.Window
        Me.RAImporto.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RAImporto.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RAImporto.Location = New System.Drawing.Point(90, 48)
        Me.RAImporto.Margin = New System.Windows.Forms.Padding(4)
        Me.RAImporto.MaxLength = 0
        Me.RAImporto.Name = "RAImporto"
        Me.RAImporto.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RAImporto.Size = New System.Drawing.Size(107, 20)
        Me.RAImporto.TabIndex = 3
        Me.RAImporto.TabStop = False
        Me.RAImporto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'RARef_Nr
        '
        Me.RARef_Nr.AcceptsReturn = True
        Me.RARef_Nr.BackColor = System.Drawing.SystemColors.Window
        Me.RARef_Nr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RARef_Nr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RARef_Nr.Location = New System.Drawing.Point(593, 69)
        Me.RARef_Nr.Margin = New System.Windows.Forms.Padding(4)
        Me.RARef_Nr.MaxLength = 50
        Me.RARef_Nr.Name = "RARef_Nr"
        Me.RARef_Nr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RARef_Nr.Size = New System.Drawing.Size(273, 20)
        Me.RARef_Nr.TabIndex = 7
        Me.RARef_Nr.TabStop = False
        '
        'RACommand3
        '
        Me.RACommand3.BackColor = System.Drawing.SystemColors.Control
        Me.RACommand3.Cursor = System.Windows.Forms.Cursors.Default
        Me.RACommand3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RACommand3.Image = CType(resources.GetObject("RACommand3.Image"), System.Drawing.Image)
        Me.RACommand3.Location = New System.Drawing.Point(1026, 41)
        Me.RACommand3.Margin = New System.Windows.Forms.Padding(4)
        Me.RACommand3.Name = "RACommand3"
        Me.RACommand3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RACommand3.Size = New System.Drawing.Size(103, 46)
        Me.RACommand3.TabIndex = 22
        Me.RACommand3.TabStop = False
        Me.RACommand3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.RACommand3.UseVisualStyleBackColor = False
        '
        'RADataGrid1
        '
        Me.RADataGrid1.AllowUserToAddRows = False
        Me.RADataGrid1.AllowUserToDeleteRows = False
        Me.RADataGrid1.AllowUserToOrderColumns = True
        Me.RADataGrid1.BackgroundColor = System.Drawing.SystemColors.Info
        Me.RADataGrid1.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.RADataGrid1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle11.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle11.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle11.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle11.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle11.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle11.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.RADataGrid1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle11
        Me.RADataGrid1.ColumnHeadersHeight = 29
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle12.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle12.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        DataGridViewCellStyle12.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle12.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle12.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.RADataGrid1.DefaultCellStyle = DataGridViewCellStyle12
        Me.RADataGrid1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.RADataGrid1.Location = New System.Drawing.Point(6, 97)
        Me.RADataGrid1.Margin = New System.Windows.Forms.Padding(4)
        Me.RADataGrid1.Name = "RADataGrid1"
        Me.RADataGrid1.ReadOnly = True
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle13.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle13.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle13.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle13.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle13.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.RADataGrid1.RowHeadersDefaultCellStyle = DataGridViewCellStyle13
        Me.RADataGrid1.RowHeadersWidth = 20
        Me.RADataGrid1.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.SystemColors.Info
        Me.RADataGrid1.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.RADataGrid1.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.LightGray
        Me.RADataGrid1.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.RADataGrid1.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.RADataGrid1.RowTemplate.Height = 18
        Me.RADataGrid1.RowTemplate.ReadOnly = True
        Me.RADataGrid1.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.RADataGrid1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.RADataGrid1.ShowCellErrors = False
        Me.RADataGrid1.ShowEditingIcon = False
        Me.RADataGrid1.ShowRowErrors = False
        Me.RADataGrid1.Size = New System.Drawing.Size(1126, 180)
        Me.RADataGrid1.StandardTab = True
        Me.RADataGrid1.TabIndex = 23
        Me.RADataGrid1.TabStop = False
        Me.RADataGrid1.VirtualMode = True
        '
        'RADcBItem
        '
        Me.RADcBItem.FormattingEnabled = True
        Me.RADcBItem.Location = New System.Drawing.Point(90, 26)
        Me.RADcBItem.Margin = New System.Windows.Forms.Padding(4)
        Me.RADcBItem.Name = "RADcBItem"
        Me.RADcBItem.Size = New System.Drawing.Size(481, 21)
        Me.RADcBItem.TabIndex = 2
        '
        'RALabel26
        '
        Me.RALabel26.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.RALabel26.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALabel26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.RALabel26.Location = New System.Drawing.Point(383, 9)
        Me.RALabel26.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.RALabel26.Name = "RALabel26"
        Me.RALabel26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALabel26.Size = New System.Drawing.Size(108, 15)
        Me.RALabel26.TabIndex = 56
        Me.RALabel26.Text = "Clear filters"
        Me.RALabel26.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RALabel24
        '
        Me.RALabel24.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.RALabel24.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALabel24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.RALabel24.Location = New System.Drawing.Point(221, 9)
        Me.RALabel24.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.RALabel24.Name = "RALabel24"
        Me.RALabel24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALabel24.Size = New System.Drawing.Size(140, 15)
        Me.RALabel24.TabIndex = 55
        Me.RALabel24.Text = "Project A ----> Z"
        Me.RALabel24.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RALabel15
        '
        Me.RALabel15.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.RALabel15.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALabel15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.RALabel15.Location = New System.Drawing.Point(890, 17)
        Me.RALabel15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.RALabel15.Name = "RALabel15"
        Me.RALabel15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALabel15.Size = New System.Drawing.Size(128, 15)
        Me.RALabel15.TabIndex = 43
        Me.RALabel15.Text = "Total Taxable"
        Me.RALabel15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RALabel25
        '
        Me.RALabel25.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.RALabel25.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALabel25.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.RALabel25.Location = New System.Drawing.Point(90, 9)
        Me.RALabel25.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.RALabel25.Name = "RALabel25"
        Me.RALabel25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALabel25.Size = New System.Drawing.Size(108, 15)
        Me.RALabel25.TabIndex = 54
        Me.RALabel25.Text = "Digits - B.Items"
        Me.RALabel25.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RALabel31
        '
        Me.RALabel31.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.RALabel31.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALabel31.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.RALabel31.Location = New System.Drawing.Point(411, 51)
        Me.RALabel31.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.RALabel31.Name = "RALabel31"
        Me.RALabel31.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALabel31.Size = New System.Drawing.Size(44, 15)
        Me.RALabel31.TabIndex = 47
        Me.RALabel31.Text = "Import Activities. Do Export Prev Activities"
        Me.RALabel31.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RALabel14
        '
        Me.RALabel14.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.RALabel14.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALabel14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.RALabel14.Location = New System.Drawing.Point(218, 51)
        Me.RALabel14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.RALabel14.Name = "RALabel14"
        Me.RALabel14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALabel14.Size = New System.Drawing.Size(119, 15)
        Me.RALabel14.TabIndex = 45
        Me.RALabel14.Text = "Tax rate"
        Me.RALabel14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RALabel10
        '
        Me.RALabel10.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.RALabel10.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALabel10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.RALabel10.Location = New System.Drawing.Point(6, 51)
        Me.RALabel10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.RALabel10.Name = "RALabel10"
        Me.RALabel10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALabel10.Size = New System.Drawing.Size(76, 15)
        Me.RALabel10.TabIndex = 40
        Me.RALabel10.Text = "Amount"
        Me.RALabel10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RALabel9
        '
        Me.RALabel9.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.RALabel9.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALabel9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.RALabel9.Location = New System.Drawing.Point(6, 29)
        Me.RALabel9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.RALabel9.Name = "RALabel9"
        Me.RALabel9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALabel9.Size = New System.Drawing.Size(76, 15)
        Me.RALabel9.TabIndex = 29
        Me.RALabel9.Text = "Budget Item"
        Me.RALabel9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RALabel12
        '
        Me.RALabel12.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.RALabel12.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALabel12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.RALabel12.Location = New System.Drawing.Point(6, 72)
        Me.RALabel12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.RALabel12.Name = "RALabel12"
        Me.RALabel12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALabel12.Size = New System.Drawing.Size(76, 15)
        Me.RALabel12.TabIndex = 28
        Me.RALabel12.Text = "Description"
        Me.RALabel12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RALabel13
        '
        Me.RALabel13.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.RALabel13.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALabel13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.RALabel13.Location = New System.Drawing.Point(512, 72)
        Me.RALabel13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.RALabel13.Name = "RALabel13"
        Me.RALabel13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALabel13.Size = New System.Drawing.Size(58, 15)
        Me.RALabel13.TabIndex = 27
        Me.RALabel13.Text = "Ref nr"
        Me.RALabel13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RADataReport
        '
        Me.RADataReport.AcceptsReturn = True
        Me.RADataReport.BackColor = System.Drawing.Color.White
        Me.RADataReport.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RADataReport.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RADataReport.Location = New System.Drawing.Point(348, 60)
        Me.RADataReport.Margin = New System.Windows.Forms.Padding(4)
        Me.RADataReport.MaxLength = 0
        Me.RADataReport.Name = "RADataReport"
        Me.RADataReport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RADataReport.Size = New System.Drawing.Size(85, 20)
        Me.RADataReport.TabIndex = 108
        Me.RADataReport.TabStop = False
        '
        'RACombo1
        '
        Me.RACombo1.BackColor = System.Drawing.SystemColors.Window
        Me.RACombo1.Cursor = System.Windows.Forms.Cursors.Default
        Me.RACombo1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RACombo1.Location = New System.Drawing.Point(710, 38)
        Me.RACombo1.Margin = New System.Windows.Forms.Padding(4)
        Me.RACombo1.Name = "RACombo1"
        Me.RACombo1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RACombo1.Size = New System.Drawing.Size(160, 21)
        Me.RACombo1.TabIndex = 106
        Me.RACombo1.TabStop = False
        Me.RACombo1.Visible = False
        '
        'RAFrame3
        '
        Me.RAFrame3.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.RAFrame3.Controls.Add(Me.GroupBox14)
        Me.RAFrame3.Controls.Add(Me.CmdClean11)
        Me.RAFrame3.Controls.Add(Me.RACommand2)
        Me.RAFrame3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RAFrame3.Location = New System.Drawing.Point(10, 394)
        Me.RAFrame3.Margin = New System.Windows.Forms.Padding(4)
        Me.RAFrame3.Name = "RAFrame3"
        Me.RAFrame3.Padding = New System.Windows.Forms.Padding(0)
        Me.RAFrame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RAFrame3.Size = New System.Drawing.Size(1138, 85)
        Me.RAFrame3.TabIndex = 115
        Me.RAFrame3.TabStop = False
        Me.RAFrame3.Visible = False
        '
        'GroupBox14
        '
        Me.GroupBox14.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.GroupBox14.Controls.Add(Me.RANrPrPag)
        Me.GroupBox14.Controls.Add(Me.Label39)
        Me.GroupBox14.Controls.Add(Me.RANrTr)
        Me.GroupBox14.Controls.Add(Me.RADataPag)
        Me.GroupBox14.Controls.Add(Me.Label37)
        Me.GroupBox14.Controls.Add(Me.RANettoPagato)
        Me.GroupBox14.Controls.Add(Me.RADcBanca)
        Me.GroupBox14.Controls.Add(Me.Label36)
        Me.GroupBox14.Controls.Add(Me.RAIrpef)
        Me.GroupBox14.Controls.Add(Me.RALabel40)
        Me.GroupBox14.Controls.Add(Me.RADcRitenuta)
        Me.GroupBox14.Location = New System.Drawing.Point(2, 6)
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.Size = New System.Drawing.Size(617, 76)
        Me.GroupBox14.TabIndex = 166
        Me.GroupBox14.TabStop = False
        '
        'RANrPrPag
        '
        Me.RANrPrPag.AcceptsReturn = True
        Me.RANrPrPag.BackColor = System.Drawing.SystemColors.Info
        Me.RANrPrPag.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RANrPrPag.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RANrPrPag.Location = New System.Drawing.Point(479, 52)
        Me.RANrPrPag.Margin = New System.Windows.Forms.Padding(4)
        Me.RANrPrPag.MaxLength = 0
        Me.RANrPrPag.Name = "RANrPrPag"
        Me.RANrPrPag.ReadOnly = True
        Me.RANrPrPag.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RANrPrPag.Size = New System.Drawing.Size(128, 20)
        Me.RANrPrPag.TabIndex = 164
        Me.RANrPrPag.TabStop = False
        Me.RANrPrPag.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.RANrPrPag.Visible = False
        '
        'Label39
        '
        Me.Label39.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.Label39.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label39.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label39.Location = New System.Drawing.Point(207, 55)
        Me.Label39.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label39.Name = "Label39"
        Me.Label39.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label39.Size = New System.Drawing.Size(107, 15)
        Me.Label39.TabIndex = 165
        Me.Label39.Text = "Transaction Nr."
        Me.Label39.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Label39.Visible = False
        '
        'RANrTr
        '
        Me.RANrTr.AcceptsReturn = True
        Me.RANrTr.BackColor = System.Drawing.SystemColors.Info
        Me.RANrTr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RANrTr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RANrTr.Location = New System.Drawing.Point(316, 52)
        Me.RANrTr.Margin = New System.Windows.Forms.Padding(4)
        Me.RANrTr.MaxLength = 0
        Me.RANrTr.Name = "RANrTr"
        Me.RANrTr.ReadOnly = True
        Me.RANrTr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RANrTr.Size = New System.Drawing.Size(128, 20)
        Me.RANrTr.TabIndex = 17
        Me.RANrTr.TabStop = False
        Me.RANrTr.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.RANrTr.Visible = False
        '
        'RADataPag
        '
        Me.RADataPag.AcceptsReturn = True
        Me.RADataPag.BackColor = System.Drawing.Color.White
        Me.RADataPag.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RADataPag.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RADataPag.Location = New System.Drawing.Point(99, 52)
        Me.RADataPag.Margin = New System.Windows.Forms.Padding(4)
        Me.RADataPag.MaxLength = 0
        Me.RADataPag.Name = "RADataPag"
        Me.RADataPag.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RADataPag.Size = New System.Drawing.Size(85, 20)
        Me.RADataPag.TabIndex = 162
        Me.RADataPag.TabStop = False
        '
        'Label37
        '
        Me.Label37.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.Label37.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label37.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label37.Location = New System.Drawing.Point(4, 55)
        Me.Label37.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label37.Name = "Label37"
        Me.Label37.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label37.Size = New System.Drawing.Size(95, 15)
        Me.Label37.TabIndex = 163
        Me.Label37.Text = "Report Date"
        Me.Label37.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RANettoPagato
        '
        Me.RANettoPagato.AcceptsReturn = True
        Me.RANettoPagato.BackColor = System.Drawing.SystemColors.Info
        Me.RANettoPagato.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RANettoPagato.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RANettoPagato.Location = New System.Drawing.Point(99, 26)
        Me.RANettoPagato.Margin = New System.Windows.Forms.Padding(4)
        Me.RANettoPagato.MaxLength = 0
        Me.RANettoPagato.Name = "RANettoPagato"
        Me.RANettoPagato.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RANettoPagato.Size = New System.Drawing.Size(107, 20)
        Me.RANettoPagato.TabIndex = 161
        Me.RANettoPagato.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'RADcBanca
        '
        Me.RADcBanca.FormattingEnabled = True
        Me.RADcBanca.Location = New System.Drawing.Point(210, 26)
        Me.RADcBanca.Name = "RADcBanca"
        Me.RADcBanca.Size = New System.Drawing.Size(397, 21)
        Me.RADcBanca.TabIndex = 159
        '
        'Label36
        '
        Me.Label36.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.Label36.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label36.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label36.Location = New System.Drawing.Point(4, 29)
        Me.Label36.Name = "Label36"
        Me.Label36.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label36.Size = New System.Drawing.Size(95, 15)
        Me.Label36.TabIndex = 160
        Me.Label36.Text = "Bank/Cash"
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RAIrpef
        '
        Me.RAIrpef.AcceptsReturn = True
        Me.RAIrpef.BackColor = System.Drawing.Color.White
        Me.RAIrpef.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RAIrpef.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RAIrpef.Location = New System.Drawing.Point(99, 5)
        Me.RAIrpef.Margin = New System.Windows.Forms.Padding(4)
        Me.RAIrpef.MaxLength = 0
        Me.RAIrpef.Name = "RAIrpef"
        Me.RAIrpef.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RAIrpef.Size = New System.Drawing.Size(107, 20)
        Me.RAIrpef.TabIndex = 0
        Me.RAIrpef.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'RALabel40
        '
        Me.RALabel40.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.RALabel40.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALabel40.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.RALabel40.Location = New System.Drawing.Point(4, 8)
        Me.RALabel40.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.RALabel40.Name = "RALabel40"
        Me.RALabel40.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALabel40.Size = New System.Drawing.Size(95, 15)
        Me.RALabel40.TabIndex = 30
        Me.RALabel40.Text = "Withholding Tax"
        Me.RALabel40.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RADcRitenuta
        '
        Me.RADcRitenuta.FormattingEnabled = True
        Me.RADcRitenuta.Location = New System.Drawing.Point(210, 5)
        Me.RADcRitenuta.Margin = New System.Windows.Forms.Padding(4)
        Me.RADcRitenuta.Name = "RADcRitenuta"
        Me.RADcRitenuta.Size = New System.Drawing.Size(397, 21)
        Me.RADcRitenuta.TabIndex = 1
        '
        'CmdClean11
        '
        Me.CmdClean11.BackColor = System.Drawing.SystemColors.Control
        Me.CmdClean11.Cursor = System.Windows.Forms.Cursors.Default
        Me.CmdClean11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CmdClean11.Image = CType(resources.GetObject("CmdClean11.Image"), System.Drawing.Image)
        Me.CmdClean11.Location = New System.Drawing.Point(914, 17)
        Me.CmdClean11.Name = "CmdClean11"
        Me.CmdClean11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CmdClean11.Size = New System.Drawing.Size(103, 61)
        Me.CmdClean11.TabIndex = 158
        Me.CmdClean11.TabStop = False
        Me.CmdClean11.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.CmdClean11.UseVisualStyleBackColor = False
        '
        'RACommand2
        '
        Me.RACommand2.BackColor = System.Drawing.SystemColors.Control
        Me.RACommand2.Cursor = System.Windows.Forms.Cursors.Default
        Me.RACommand2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.RACommand2.Image = CType(resources.GetObject("RACommand2.Image"), System.Drawing.Image)
        Me.RACommand2.Location = New System.Drawing.Point(1026, 17)
        Me.RACommand2.Margin = New System.Windows.Forms.Padding(4)
        Me.RACommand2.Name = "RACommand2"
        Me.RACommand2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RACommand2.Size = New System.Drawing.Size(103, 61)
        Me.RACommand2.TabIndex = 2
        Me.RACommand2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.RACommand2.UseVisualStyleBackColor = False
        '
        'RADcContatti
        '
        Me.RADcContatti.FormattingEnabled = True
        Me.RADcContatti.Location = New System.Drawing.Point(153, 38)
        Me.RADcContatti.Margin = New System.Windows.Forms.Padding(4)
        Me.RADcContatti.Name = "RADcContatti"
        Me.RADcContatti.Size = New System.Drawing.Size(434, 21)
        Me.RADcContatti.TabIndex = 105
        '
        'RADcValute
        '
        Me.RADcValute.BackColor = System.Drawing.SystemColors.Info
        Me.RADcValute.Cursor = System.Windows.Forms.Cursors.Default
        Me.RADcValute.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RADcValute.Location = New System.Drawing.Point(942, 60)
        Me.RADcValute.Margin = New System.Windows.Forms.Padding(4)
        Me.RADcValute.Name = "RADcValute"
        Me.RADcValute.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RADcValute.Size = New System.Drawing.Size(57, 21)
        Me.RADcValute.TabIndex = 1
        Me.RADcValute.TabStop = False
        Me.RADcValute.Text = "Euro"
        '
        'RADcSedeAmm
        '
        Me.RADcSedeAmm.FormattingEnabled = True
        Me.RADcSedeAmm.Location = New System.Drawing.Point(787, 81)
        Me.RADcSedeAmm.Margin = New System.Windows.Forms.Padding(4)
        Me.RADcSedeAmm.Name = "RADcSedeAmm"
        Me.RADcSedeAmm.Size = New System.Drawing.Size(129, 21)
        Me.RADcSedeAmm.TabIndex = 113
        '
        'RADcSede
        '
        Me.RADcSede.FormattingEnabled = True
        Me.RADcSede.Location = New System.Drawing.Point(538, 81)
        Me.RADcSede.Margin = New System.Windows.Forms.Padding(4)
        Me.RADcSede.Name = "RADcSede"
        Me.RADcSede.Size = New System.Drawing.Size(129, 21)
        Me.RADcSede.TabIndex = 112
        '
        'RALabel11
        '
        Me.RALabel11.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.RALabel11.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALabel11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.RALabel11.Location = New System.Drawing.Point(433, 63)
        Me.RALabel11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.RALabel11.Name = "RALabel11"
        Me.RALabel11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALabel11.Size = New System.Drawing.Size(105, 15)
        Me.RALabel11.TabIndex = 127
        Me.RALabel11.Text = "Date Document"
        Me.RALabel11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RALabel8
        '
        Me.RALabel8.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.RALabel8.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALabel8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.RALabel8.Location = New System.Drawing.Point(623, 63)
        Me.RALabel8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.RALabel8.Name = "RALabel8"
        Me.RALabel8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALabel8.Size = New System.Drawing.Size(87, 15)
        Me.RALabel8.TabIndex = 126
        Me.RALabel8.Text = "Doc. Number"
        Me.RALabel8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RALabel3
        '
        Me.RALabel3.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.RALabel3.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALabel3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.RALabel3.Location = New System.Drawing.Point(595, 41)
        Me.RALabel3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.RALabel3.Name = "RALabel3"
        Me.RALabel3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALabel3.Size = New System.Drawing.Size(115, 15)
        Me.RALabel3.TabIndex = 125
        Me.RALabel3.Text = "Debit or Credit"
        Me.RALabel3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.RALabel3.Visible = False
        '
        'RALabel4
        '
        Me.RALabel4.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.RALabel4.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALabel4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.RALabel4.Location = New System.Drawing.Point(13, 63)
        Me.RALabel4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.RALabel4.Name = "RALabel4"
        Me.RALabel4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALabel4.Size = New System.Drawing.Size(129, 15)
        Me.RALabel4.TabIndex = 124
        Me.RALabel4.Text = "Record Date"
        Me.RALabel4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RALabel36
        '
        Me.RALabel36.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.RALabel36.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALabel36.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RALabel36.ForeColor = System.Drawing.Color.White
        Me.RALabel36.Location = New System.Drawing.Point(-20, 0)
        Me.RALabel36.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.RALabel36.Name = "RALabel36"
        Me.RALabel36.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALabel36.Size = New System.Drawing.Size(1195, 31)
        Me.RALabel36.TabIndex = 123
        Me.RALabel36.Text = "Inserting perceiver"
        Me.RALabel36.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RALabel37
        '
        Me.RALabel37.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.RALabel37.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALabel37.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.RALabel37.Location = New System.Drawing.Point(238, 63)
        Me.RALabel37.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.RALabel37.Name = "RALabel37"
        Me.RALabel37.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALabel37.Size = New System.Drawing.Size(110, 15)
        Me.RALabel37.TabIndex = 122
        Me.RALabel37.Text = "Report Date"
        Me.RALabel37.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RALabel5
        '
        Me.RALabel5.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.RALabel5.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALabel5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.RALabel5.Location = New System.Drawing.Point(433, 84)
        Me.RALabel5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.RALabel5.Name = "RALabel5"
        Me.RALabel5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALabel5.Size = New System.Drawing.Size(105, 15)
        Me.RALabel5.TabIndex = 121
        Me.RALabel5.Text = "Branch"
        Me.RALabel5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RALabel38
        '
        Me.RALabel38.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.RALabel38.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALabel38.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.RALabel38.Location = New System.Drawing.Point(13, 84)
        Me.RALabel38.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.RALabel38.Name = "RALabel38"
        Me.RALabel38.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALabel38.Size = New System.Drawing.Size(129, 15)
        Me.RALabel38.TabIndex = 120
        Me.RALabel38.Text = "Project"
        Me.RALabel38.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RALabel1
        '
        Me.RALabel1.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.RALabel1.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALabel1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.RALabel1.Location = New System.Drawing.Point(13, 41)
        Me.RALabel1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.RALabel1.Name = "RALabel1"
        Me.RALabel1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALabel1.Size = New System.Drawing.Size(129, 15)
        Me.RALabel1.TabIndex = 119
        Me.RALabel1.Text = "Supplier"
        Me.RALabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'RALabel6
        '
        Me.RALabel6.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.RALabel6.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALabel6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.RALabel6.Location = New System.Drawing.Point(667, 84)
        Me.RALabel6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.RALabel6.Name = "RALabel6"
        Me.RALabel6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALabel6.Size = New System.Drawing.Size(120, 15)
        Me.RALabel6.TabIndex = 118
        Me.RALabel6.Text = "Field"
        Me.RALabel6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'RADcProgetto
        '
        Me.RADcProgetto.FormattingEnabled = True
        Me.RADcProgetto.Location = New System.Drawing.Point(153, 81)
        Me.RADcProgetto.Margin = New System.Windows.Forms.Padding(4)
        Me.RADcProgetto.Name = "RADcProgetto"
        Me.RADcProgetto.Size = New System.Drawing.Size(280, 21)
        Me.RADcProgetto.TabIndex = 111
        '
        'RALabel7
        '
        Me.RALabel7.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.RALabel7.Cursor = System.Windows.Forms.Cursors.Default
        Me.RALabel7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.RALabel7.Location = New System.Drawing.Point(881, 63)
        Me.RALabel7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.RALabel7.Name = "RALabel7"
        Me.RALabel7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RALabel7.Size = New System.Drawing.Size(53, 15)
        Me.RALabel7.TabIndex = 33
        Me.RALabel7.Text = "Currency"
        Me.RALabel7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TabPage10
        '
        Me.TabPage10.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.TabPage10.Controls.Add(Me.GroupBox17)
        Me.TabPage10.Controls.Add(Me.GroupBox16)
        Me.TabPage10.Controls.Add(Me.BPFrame2)
        Me.TabPage10.Controls.Add(Me.BPFrame1)
        Me.TabPage10.Location = New System.Drawing.Point(4, 49)
        Me.TabPage10.Name = "TabPage10"
        Me.TabPage10.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage10.Size = New System.Drawing.Size(1410, 641)
        Me.TabPage10.TabIndex = 5
        Me.TabPage10.Text = "HQ Employee Payslip"
        '
        'GroupBox17
        '
        Me.GroupBox17.Controls.Add(Me.BPDCIrpef7)
        Me.GroupBox17.Controls.Add(Me.BPLabel40)
        Me.GroupBox17.Controls.Add(Me.BPFrame3)
        Me.GroupBox17.Controls.Add(Me.BPIrpefNetta)
        Me.GroupBox17.Controls.Add(Me.BPDCIrpef0)
        Me.GroupBox17.Controls.Add(Me.BPDCIrpef1)
        Me.GroupBox17.Controls.Add(Me.BPDCIrpef2)
        Me.GroupBox17.Controls.Add(Me.BPDCIrpef3)
        Me.GroupBox17.Controls.Add(Me.BPDCIrpef4)
        Me.GroupBox17.Controls.Add(Me.BPDCIrpef5)
        Me.GroupBox17.Controls.Add(Me.BPDCIrpef6)
        Me.GroupBox17.Controls.Add(Me.BPImpIrpef7)
        Me.GroupBox17.Controls.Add(Me.BPImpIrpef6)
        Me.GroupBox17.Controls.Add(Me.BPImpIrpef5)
        Me.GroupBox17.Controls.Add(Me.BPImpIrpef4)
        Me.GroupBox17.Controls.Add(Me.BPImpIrpef3)
        Me.GroupBox17.Controls.Add(Me.BPImpIrpef0)
        Me.GroupBox17.Controls.Add(Me.BPImpIrpef1)
        Me.GroupBox17.Controls.Add(Me.BPImpIrpef2)
        Me.GroupBox17.Controls.Add(Me.BPLabel25)
        Me.GroupBox17.Location = New System.Drawing.Point(54, 441)
        Me.GroupBox17.Name = "GroupBox17"
        Me.GroupBox17.Size = New System.Drawing.Size(1303, 197)
        Me.GroupBox17.TabIndex = 158
        Me.GroupBox17.TabStop = False
        '
        'BPDCIrpef7
        '
        Me.BPDCIrpef7.FormattingEnabled = True
        Me.BPDCIrpef7.Location = New System.Drawing.Point(7, 169)
        Me.BPDCIrpef7.Margin = New System.Windows.Forms.Padding(4)
        Me.BPDCIrpef7.Name = "BPDCIrpef7"
        Me.BPDCIrpef7.Size = New System.Drawing.Size(544, 21)
        Me.BPDCIrpef7.TabIndex = 22
        '
        'BPLabel40
        '
        Me.BPLabel40.BackColor = System.Drawing.SystemColors.GradientInactiveCaption
        Me.BPLabel40.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLabel40.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLabel40.Location = New System.Drawing.Point(11, 7)
        Me.BPLabel40.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLabel40.Name = "BPLabel40"
        Me.BPLabel40.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLabel40.Size = New System.Drawing.Size(129, 15)
        Me.BPLabel40.TabIndex = 139
        Me.BPLabel40.Text = "Tax Deductions"
        Me.BPLabel40.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BPFrame3
        '
        Me.BPFrame3.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.BPFrame3.Controls.Add(Me.BPArrPrecedente)
        Me.BPFrame3.Controls.Add(Me.BPEmolumentoNetto)
        Me.BPFrame3.Controls.Add(Me.BPAltreTratt)
        Me.BPFrame3.Controls.Add(Me.BP_NrTr)
        Me.BPFrame3.Controls.Add(Me.BPCommand2)
        Me.BPFrame3.Controls.Add(Me.BPNettoBusta)
        Me.BPFrame3.Controls.Add(Me.BPLabel34)
        Me.BPFrame3.Controls.Add(Me.BPArrAttuale)
        Me.BPFrame3.Controls.Add(Me.BPLabel35)
        Me.BPFrame3.Controls.Add(Me.BPLabel28)
        Me.BPFrame3.Controls.Add(Me.BPAccontiInB)
        Me.BPFrame3.Controls.Add(Me.BPLabel31)
        Me.BPFrame3.Controls.Add(Me.BPLabel26)
        Me.BPFrame3.Controls.Add(Me.BPLabel8)
        Me.BPFrame3.Controls.Add(Me.BPLabel27)
        Me.BPFrame3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BPFrame3.Location = New System.Drawing.Point(769, 22)
        Me.BPFrame3.Margin = New System.Windows.Forms.Padding(4)
        Me.BPFrame3.Name = "BPFrame3"
        Me.BPFrame3.Padding = New System.Windows.Forms.Padding(0)
        Me.BPFrame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPFrame3.Size = New System.Drawing.Size(527, 169)
        Me.BPFrame3.TabIndex = 136
        Me.BPFrame3.TabStop = False
        Me.BPFrame3.Visible = False
        '
        'BPArrPrecedente
        '
        Me.BPArrPrecedente.AcceptsReturn = True
        Me.BPArrPrecedente.BackColor = System.Drawing.SystemColors.Window
        Me.BPArrPrecedente.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BPArrPrecedente.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BPArrPrecedente.Location = New System.Drawing.Point(452, 17)
        Me.BPArrPrecedente.Margin = New System.Windows.Forms.Padding(4)
        Me.BPArrPrecedente.MaxLength = 0
        Me.BPArrPrecedente.Name = "BPArrPrecedente"
        Me.BPArrPrecedente.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPArrPrecedente.Size = New System.Drawing.Size(53, 20)
        Me.BPArrPrecedente.TabIndex = 26
        Me.BPArrPrecedente.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BPEmolumentoNetto
        '
        Me.BPEmolumentoNetto.AcceptsReturn = True
        Me.BPEmolumentoNetto.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BPEmolumentoNetto.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BPEmolumentoNetto.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BPEmolumentoNetto.Location = New System.Drawing.Point(377, 79)
        Me.BPEmolumentoNetto.Margin = New System.Windows.Forms.Padding(4)
        Me.BPEmolumentoNetto.MaxLength = 0
        Me.BPEmolumentoNetto.Name = "BPEmolumentoNetto"
        Me.BPEmolumentoNetto.ReadOnly = True
        Me.BPEmolumentoNetto.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPEmolumentoNetto.Size = New System.Drawing.Size(128, 20)
        Me.BPEmolumentoNetto.TabIndex = 54
        Me.BPEmolumentoNetto.TabStop = False
        Me.BPEmolumentoNetto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BPAltreTratt
        '
        Me.BPAltreTratt.AcceptsReturn = True
        Me.BPAltreTratt.BackColor = System.Drawing.SystemColors.Window
        Me.BPAltreTratt.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BPAltreTratt.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BPAltreTratt.Location = New System.Drawing.Point(186, 37)
        Me.BPAltreTratt.Margin = New System.Windows.Forms.Padding(4)
        Me.BPAltreTratt.MaxLength = 0
        Me.BPAltreTratt.Name = "BPAltreTratt"
        Me.BPAltreTratt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPAltreTratt.Size = New System.Drawing.Size(75, 20)
        Me.BPAltreTratt.TabIndex = 25
        Me.BPAltreTratt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BP_NrTr
        '
        Me.BP_NrTr.AcceptsReturn = True
        Me.BP_NrTr.BackColor = System.Drawing.SystemColors.Info
        Me.BP_NrTr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BP_NrTr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BP_NrTr.Location = New System.Drawing.Point(229, 139)
        Me.BP_NrTr.Margin = New System.Windows.Forms.Padding(4)
        Me.BP_NrTr.MaxLength = 0
        Me.BP_NrTr.Name = "BP_NrTr"
        Me.BP_NrTr.ReadOnly = True
        Me.BP_NrTr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BP_NrTr.Size = New System.Drawing.Size(128, 20)
        Me.BP_NrTr.TabIndex = 53
        Me.BP_NrTr.TabStop = False
        Me.BP_NrTr.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BPCommand2
        '
        Me.BPCommand2.BackColor = System.Drawing.SystemColors.Control
        Me.BPCommand2.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPCommand2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BPCommand2.Image = CType(resources.GetObject("BPCommand2.Image"), System.Drawing.Image)
        Me.BPCommand2.Location = New System.Drawing.Point(377, 102)
        Me.BPCommand2.Margin = New System.Windows.Forms.Padding(4)
        Me.BPCommand2.Name = "BPCommand2"
        Me.BPCommand2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPCommand2.Size = New System.Drawing.Size(128, 57)
        Me.BPCommand2.TabIndex = 0
        Me.BPCommand2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BPCommand2.UseVisualStyleBackColor = False
        '
        'BPNettoBusta
        '
        Me.BPNettoBusta.AcceptsReturn = True
        Me.BPNettoBusta.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BPNettoBusta.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BPNettoBusta.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BPNettoBusta.Location = New System.Drawing.Point(377, 59)
        Me.BPNettoBusta.Margin = New System.Windows.Forms.Padding(4)
        Me.BPNettoBusta.MaxLength = 0
        Me.BPNettoBusta.Name = "BPNettoBusta"
        Me.BPNettoBusta.ReadOnly = True
        Me.BPNettoBusta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPNettoBusta.Size = New System.Drawing.Size(128, 20)
        Me.BPNettoBusta.TabIndex = 52
        Me.BPNettoBusta.TabStop = False
        Me.BPNettoBusta.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BPLabel34
        '
        Me.BPLabel34.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.BPLabel34.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLabel34.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLabel34.Location = New System.Drawing.Point(217, 82)
        Me.BPLabel34.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLabel34.Name = "BPLabel34"
        Me.BPLabel34.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLabel34.Size = New System.Drawing.Size(140, 15)
        Me.BPLabel34.TabIndex = 57
        Me.BPLabel34.Text = "Net fee"
        Me.BPLabel34.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BPArrAttuale
        '
        Me.BPArrAttuale.AcceptsReturn = True
        Me.BPArrAttuale.BackColor = System.Drawing.SystemColors.Window
        Me.BPArrAttuale.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BPArrAttuale.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BPArrAttuale.Location = New System.Drawing.Point(452, 37)
        Me.BPArrAttuale.Margin = New System.Windows.Forms.Padding(4)
        Me.BPArrAttuale.MaxLength = 0
        Me.BPArrAttuale.Name = "BPArrAttuale"
        Me.BPArrAttuale.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPArrAttuale.Size = New System.Drawing.Size(53, 20)
        Me.BPArrAttuale.TabIndex = 27
        Me.BPArrAttuale.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BPLabel35
        '
        Me.BPLabel35.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.BPLabel35.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLabel35.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLabel35.Location = New System.Drawing.Point(229, 121)
        Me.BPLabel35.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLabel35.Name = "BPLabel35"
        Me.BPLabel35.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLabel35.Size = New System.Drawing.Size(128, 15)
        Me.BPLabel35.TabIndex = 56
        Me.BPLabel35.Text = "Transaction Nr."
        Me.BPLabel35.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BPLabel28
        '
        Me.BPLabel28.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.BPLabel28.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLabel28.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLabel28.Location = New System.Drawing.Point(217, 62)
        Me.BPLabel28.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLabel28.Name = "BPLabel28"
        Me.BPLabel28.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLabel28.Size = New System.Drawing.Size(140, 15)
        Me.BPLabel28.TabIndex = 55
        Me.BPLabel28.Text = "Net salary"
        Me.BPLabel28.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BPAccontiInB
        '
        Me.BPAccontiInB.AcceptsReturn = True
        Me.BPAccontiInB.BackColor = System.Drawing.SystemColors.Window
        Me.BPAccontiInB.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BPAccontiInB.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BPAccontiInB.Location = New System.Drawing.Point(186, 17)
        Me.BPAccontiInB.Margin = New System.Windows.Forms.Padding(4)
        Me.BPAccontiInB.MaxLength = 0
        Me.BPAccontiInB.Name = "BPAccontiInB"
        Me.BPAccontiInB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPAccontiInB.Size = New System.Drawing.Size(75, 20)
        Me.BPAccontiInB.TabIndex = 24
        Me.BPAccontiInB.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BPLabel31
        '
        Me.BPLabel31.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.BPLabel31.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLabel31.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLabel31.Location = New System.Drawing.Point(261, 40)
        Me.BPLabel31.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLabel31.Name = "BPLabel31"
        Me.BPLabel31.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLabel31.Size = New System.Drawing.Size(188, 15)
        Me.BPLabel31.TabIndex = 144
        Me.BPLabel31.Text = "Rounding Current"
        Me.BPLabel31.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BPLabel26
        '
        Me.BPLabel26.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.BPLabel26.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLabel26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLabel26.Location = New System.Drawing.Point(7, 20)
        Me.BPLabel26.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLabel26.Name = "BPLabel26"
        Me.BPLabel26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLabel26.Size = New System.Drawing.Size(174, 15)
        Me.BPLabel26.TabIndex = 141
        Me.BPLabel26.Text = "Advance"
        Me.BPLabel26.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BPLabel8
        '
        Me.BPLabel8.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.BPLabel8.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLabel8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLabel8.Location = New System.Drawing.Point(261, 20)
        Me.BPLabel8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLabel8.Name = "BPLabel8"
        Me.BPLabel8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLabel8.Size = New System.Drawing.Size(188, 15)
        Me.BPLabel8.TabIndex = 143
        Me.BPLabel8.Text = "Rounding previous"
        Me.BPLabel8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BPLabel27
        '
        Me.BPLabel27.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.BPLabel27.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPLabel27.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BPLabel27.Location = New System.Drawing.Point(7, 40)
        Me.BPLabel27.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPLabel27.Name = "BPLabel27"
        Me.BPLabel27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPLabel27.Size = New System.Drawing.Size(174, 15)
        Me.BPLabel27.TabIndex = 142
        Me.BPLabel27.Text = "Other deductions for prepaid expenses"
        Me.BPLabel27.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BPIrpefNetta
        '
        Me.BPIrpefNetta.AcceptsReturn = True
        Me.BPIrpefNetta.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BPIrpefNetta.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BPIrpefNetta.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BPIrpefNetta.Location = New System.Drawing.Point(666, 169)
        Me.BPIrpefNetta.Margin = New System.Windows.Forms.Padding(4)
        Me.BPIrpefNetta.MaxLength = 0
        Me.BPIrpefNetta.Name = "BPIrpefNetta"
        Me.BPIrpefNetta.ReadOnly = True
        Me.BPIrpefNetta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPIrpefNetta.Size = New System.Drawing.Size(96, 20)
        Me.BPIrpefNetta.TabIndex = 135
        Me.BPIrpefNetta.TabStop = False
        Me.BPIrpefNetta.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BPDCIrpef0
        '
        Me.BPDCIrpef0.FormattingEnabled = True
        Me.BPDCIrpef0.Location = New System.Drawing.Point(7, 22)
        Me.BPDCIrpef0.Margin = New System.Windows.Forms.Padding(4)
        Me.BPDCIrpef0.Name = "BPDCIrpef0"
        Me.BPDCIrpef0.Size = New System.Drawing.Size(544, 21)
        Me.BPDCIrpef0.TabIndex = 8
        '
        'BPDCIrpef1
        '
        Me.BPDCIrpef1.FormattingEnabled = True
        Me.BPDCIrpef1.Location = New System.Drawing.Point(7, 43)
        Me.BPDCIrpef1.Margin = New System.Windows.Forms.Padding(4)
        Me.BPDCIrpef1.Name = "BPDCIrpef1"
        Me.BPDCIrpef1.Size = New System.Drawing.Size(544, 21)
        Me.BPDCIrpef1.TabIndex = 10
        '
        'BPDCIrpef2
        '
        Me.BPDCIrpef2.FormattingEnabled = True
        Me.BPDCIrpef2.Location = New System.Drawing.Point(7, 64)
        Me.BPDCIrpef2.Margin = New System.Windows.Forms.Padding(4)
        Me.BPDCIrpef2.Name = "BPDCIrpef2"
        Me.BPDCIrpef2.Size = New System.Drawing.Size(544, 21)
    End Sub

#End Region

End Class
