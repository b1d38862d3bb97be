<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class I_IvaCorrispettivi
#Region "Windows Form Designer generated code "	
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents Quota As System.Windows.Forms.TextBox
	Public WithEvents Option11 As System.Windows.Forms.RadioButton
	Public WithEvents Option10 As System.Windows.Forms.RadioButton
	Public WithEvents Ref_Nr As System.Windows.Forms.TextBox
	Public WithEvents DataReport As System.Windows.Forms.TextBox
	Public WithEvents DataCorrispettivo As System.Windows.Forms.TextBox
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents AlIva As System.Windows.Forms.TextBox
	Public WithEvents Eurodepositi As System.Windows.Forms.TextBox
	Public WithEvents Command7 As System.Windows.Forms.Button
	Public WithEvents DCBItem As System.Windows.Forms.ComboBox
	Public WithEvents DCSede As System.Windows.Forms.ComboBox
	Public WithEvents DCSedeAmm As System.Windows.Forms.ComboBox
	Public WithEvents DCProgetto As System.Windows.Forms.ComboBox
	Public WithEvents DCBitem1 As System.Windows.Forms.ComboBox
	Public WithEvents DCValute As System.Windows.Forms.ComboBox
	Public WithEvents DCTraiva As System.Windows.Forms.ComboBox
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label25 As System.Windows.Forms.Label
	Public WithEvents Label24 As System.Windows.Forms.Label
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents Label12 As System.Windows.Forms.Label
	Public WithEvents Label13 As System.Windows.Forms.Label
	Public WithEvents Label38 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label22 As System.Windows.Forms.Label
	Public WithEvents Label37 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label11 As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label36 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(I_IvaCorrispettivi))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Quota = New System.Windows.Forms.TextBox()
        Me.Option11 = New System.Windows.Forms.RadioButton()
        Me.Option10 = New System.Windows.Forms.RadioButton()
        Me.Ref_Nr = New System.Windows.Forms.TextBox()
        Me.DataReport = New System.Windows.Forms.TextBox()
        Me.DataCorrispettivo = New System.Windows.Forms.TextBox()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.AlIva = New System.Windows.Forms.TextBox()
        Me.Eurodepositi = New System.Windows.Forms.TextBox()
        Me.Command7 = New System.Windows.Forms.Button()
        Me.DCBItem = New System.Windows.Forms.ComboBox()
        Me.DCSede = New System.Windows.Forms.ComboBox()
        Me.DCSedeAmm = New System.Windows.Forms.ComboBox()
        Me.DCProgetto = New System.Windows.Forms.ComboBox()
        Me.DCBitem1 = New System.Windows.Forms.ComboBox()
        Me.DCValute = New System.Windows.Forms.ComboBox()
        Me.DCTraiva = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Descrizione = New System.Windows.Forms.TextBox()
        Me.SuspendLayout()
        '
        'Quota
        '
        Me.Quota.AcceptsReturn = True
        Me.Quota.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Quota.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Quota.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Quota.Location = New System.Drawing.Point(277, 287)
        Me.Quota.MaxLength = 0
        Me.Quota.Name = "Quota"
        Me.Quota.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Quota.Size = New System.Drawing.Size(85, 20)
        Me.Quota.TabIndex = 33
        Me.Quota.TabStop = False
        Me.Quota.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Option11
        '
        Me.Option11.BackColor = System.Drawing.SystemColors.Control
        Me.Option11.Checked = True
        Me.Option11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option11.Location = New System.Drawing.Point(361, 30)
        Me.Option11.Name = "Option11"
        Me.Option11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option11.Size = New System.Drawing.Size(17, 17)
        Me.Option11.TabIndex = 28
        Me.Option11.TabStop = True
        Me.Option11.UseVisualStyleBackColor = False
        '
        'Option10
        '
        Me.Option10.BackColor = System.Drawing.SystemColors.Control
        Me.Option10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option10.Location = New System.Drawing.Point(229, 30)
        Me.Option10.Name = "Option10"
        Me.Option10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option10.Size = New System.Drawing.Size(17, 17)
        Me.Option10.TabIndex = 27
        Me.Option10.TabStop = True
        Me.Option10.UseVisualStyleBackColor = False
        '
        'Ref_Nr
        '
        Me.Ref_Nr.AcceptsReturn = True
        Me.Ref_Nr.BackColor = System.Drawing.SystemColors.Window
        Me.Ref_Nr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Ref_Nr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Ref_Nr.Location = New System.Drawing.Point(129, 208)
        Me.Ref_Nr.MaxLength = 50
        Me.Ref_Nr.Name = "Ref_Nr"
        Me.Ref_Nr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Ref_Nr.Size = New System.Drawing.Size(233, 20)
        Me.Ref_Nr.TabIndex = 8
        '
        'DataReport
        '
        Me.DataReport.AcceptsReturn = True
        Me.DataReport.BackColor = System.Drawing.Color.White
        Me.DataReport.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataReport.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataReport.Location = New System.Drawing.Point(319, 131)
        Me.DataReport.MaxLength = 0
        Me.DataReport.Name = "DataReport"
        Me.DataReport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataReport.Size = New System.Drawing.Size(75, 20)
        Me.DataReport.TabIndex = 5
        '
        'DataCorrispettivo
        '
        Me.DataCorrispettivo.AcceptsReturn = True
        Me.DataCorrispettivo.BackColor = System.Drawing.Color.White
        Me.DataCorrispettivo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataCorrispettivo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataCorrispettivo.Location = New System.Drawing.Point(129, 131)
        Me.DataCorrispettivo.MaxLength = 0
        Me.DataCorrispettivo.Name = "DataCorrispettivo"
        Me.DataCorrispettivo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataCorrispettivo.Size = New System.Drawing.Size(75, 20)
        Me.DataCorrispettivo.TabIndex = 4
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
        Me.Command2.Location = New System.Drawing.Point(280, 343)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(113, 49)
        Me.Command2.TabIndex = 12
        Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command2.UseVisualStyleBackColor = False
        '
        'AlIva
        '
        Me.AlIva.AcceptsReturn = True
        Me.AlIva.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.AlIva.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.AlIva.ForeColor = System.Drawing.SystemColors.WindowText
        Me.AlIva.Location = New System.Drawing.Point(129, 287)
        Me.AlIva.MaxLength = 0
        Me.AlIva.Name = "AlIva"
        Me.AlIva.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AlIva.Size = New System.Drawing.Size(49, 20)
        Me.AlIva.TabIndex = 16
        Me.AlIva.TabStop = False
        Me.AlIva.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Eurodepositi
        '
        Me.Eurodepositi.AcceptsReturn = True
        Me.Eurodepositi.BackColor = System.Drawing.SystemColors.Window
        Me.Eurodepositi.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Eurodepositi.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Eurodepositi.Location = New System.Drawing.Point(257, 234)
        Me.Eurodepositi.MaxLength = 0
        Me.Eurodepositi.Name = "Eurodepositi"
        Me.Eurodepositi.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Eurodepositi.Size = New System.Drawing.Size(105, 20)
        Me.Eurodepositi.TabIndex = 10
        Me.Eurodepositi.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Command7
        '
        Me.Command7.BackColor = System.Drawing.SystemColors.Control
        Me.Command7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command7.Image = CType(resources.GetObject("Command7.Image"), System.Drawing.Image)
        Me.Command7.Location = New System.Drawing.Point(401, 343)
        Me.Command7.Name = "Command7"
        Me.Command7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command7.Size = New System.Drawing.Size(113, 49)
        Me.Command7.TabIndex = 15
        Me.Command7.TabStop = False
        Me.Command7.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command7.UseVisualStyleBackColor = False
        '
        'DCBItem
        '
        Me.DCBItem.FormattingEnabled = True
        Me.DCBItem.Location = New System.Drawing.Point(129, 50)
        Me.DCBItem.Name = "DCBItem"
        Me.DCBItem.Size = New System.Drawing.Size(385, 21)
        Me.DCBItem.TabIndex = 0
        '
        'DCSede
        '
        Me.DCSede.FormattingEnabled = True
        Me.DCSede.Location = New System.Drawing.Point(129, 104)
        Me.DCSede.Name = "DCSede"
        Me.DCSede.Size = New System.Drawing.Size(153, 21)
        Me.DCSede.TabIndex = 2
        '
        'DCSedeAmm
        '
        Me.DCSedeAmm.FormattingEnabled = True
        Me.DCSedeAmm.Location = New System.Drawing.Point(361, 104)
        Me.DCSedeAmm.Name = "DCSedeAmm"
        Me.DCSedeAmm.Size = New System.Drawing.Size(153, 21)
        Me.DCSedeAmm.TabIndex = 3
        '
        'DCProgetto
        '
        Me.DCProgetto.FormattingEnabled = True
        Me.DCProgetto.Location = New System.Drawing.Point(129, 77)
        Me.DCProgetto.Name = "DCProgetto"
        Me.DCProgetto.Size = New System.Drawing.Size(385, 21)
        Me.DCProgetto.TabIndex = 1
        '
        'DCBitem1
        '
        Me.DCBitem1.FormattingEnabled = True
        Me.DCBitem1.Location = New System.Drawing.Point(129, 156)
        Me.DCBitem1.Name = "DCBitem1"
        Me.DCBitem1.Size = New System.Drawing.Size(385, 21)
        Me.DCBitem1.TabIndex = 6
        '
        'DCValute
        '
        Me.DCValute.FormattingEnabled = True
        Me.DCValute.Location = New System.Drawing.Point(129, 233)
        Me.DCValute.Name = "DCValute"
        Me.DCValute.Size = New System.Drawing.Size(73, 21)
        Me.DCValute.TabIndex = 9
        '
        'DCTraiva
        '
        Me.DCTraiva.FormattingEnabled = True
        Me.DCTraiva.Location = New System.Drawing.Point(129, 260)
        Me.DCTraiva.Name = "DCTraiva"
        Me.DCTraiva.Size = New System.Drawing.Size(233, 21)
        Me.DCTraiva.TabIndex = 11
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(184, 289)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(90, 17)
        Me.Label6.TabIndex = 34
        Me.Label6.Text = "Taxable"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(8, 264)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(115, 17)
        Me.Label3.TabIndex = 32
        Me.Label3.Text = "Tax treatment"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(289, 108)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(65, 17)
        Me.Label5.TabIndex = 31
        Me.Label5.Text = "Field"
        '
        'Label25
        '
        Me.Label25.BackColor = System.Drawing.SystemColors.Control
        Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label25.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label25.Location = New System.Drawing.Point(126, 30)
        Me.Label25.Name = "Label25"
        Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label25.Size = New System.Drawing.Size(97, 17)
        Me.Label25.TabIndex = 30
        Me.Label25.Text = "Digits - B.Items"
        '
        'Label24
        '
        Me.Label24.BackColor = System.Drawing.SystemColors.Control
        Me.Label24.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label24.Location = New System.Drawing.Point(274, 30)
        Me.Label24.Name = "Label24"
        Me.Label24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label24.Size = New System.Drawing.Size(68, 17)
        Me.Label24.TabIndex = 29
        Me.Label24.Text = "A---->Z"
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(8, 160)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(115, 17)
        Me.Label9.TabIndex = 26
        Me.Label9.Text = "Budget Item"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label12.Location = New System.Drawing.Point(8, 186)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(115, 17)
        Me.Label12.TabIndex = 25
        Me.Label12.Text = "Description"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(8, 211)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(115, 17)
        Me.Label13.TabIndex = 24
        Me.Label13.Text = "Ref nr"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label38
        '
        Me.Label38.BackColor = System.Drawing.SystemColors.Control
        Me.Label38.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label38.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label38.Location = New System.Drawing.Point(8, 81)
        Me.Label38.Name = "Label38"
        Me.Label38.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label38.Size = New System.Drawing.Size(115, 17)
        Me.Label38.TabIndex = 23
        Me.Label38.Text = "Project"
        Me.Label38.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(8, 237)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(115, 17)
        Me.Label2.TabIndex = 22
        Me.Label2.Text = "Currency"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label22
        '
        Me.Label22.BackColor = System.Drawing.SystemColors.Control
        Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label22.Location = New System.Drawing.Point(8, 108)
        Me.Label22.Name = "Label22"
        Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label22.Size = New System.Drawing.Size(115, 17)
        Me.Label22.TabIndex = 21
        Me.Label22.Text = "Branch"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label37
        '
        Me.Label37.BackColor = System.Drawing.SystemColors.Control
        Me.Label37.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label37.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label37.Location = New System.Drawing.Point(220, 134)
        Me.Label37.Name = "Label37"
        Me.Label37.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label37.Size = New System.Drawing.Size(102, 17)
        Me.Label37.TabIndex = 20
        Me.Label37.Text = "Report Date"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(8, 134)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(115, 17)
        Me.Label4.TabIndex = 19
        Me.Label4.Text = "Date"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(209, 237)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(49, 17)
        Me.Label11.TabIndex = 18
        Me.Label11.Text = "Total"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(8, 289)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(115, 17)
        Me.Label7.TabIndex = 17
        Me.Label7.Text = "VAT rate"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label36
        '
        Me.Label36.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label36.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label36.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.ForeColor = System.Drawing.Color.White
        Me.Label36.Location = New System.Drawing.Point(-249, 0)
        Me.Label36.Name = "Label36"
        Me.Label36.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label36.Size = New System.Drawing.Size(993, 27)
        Me.Label36.TabIndex = 14
        Me.Label36.Text = "VAT - Corrispettivi"
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(8, 54)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(115, 17)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "Account"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Descrizione
        '
        Me.Descrizione.AcceptsReturn = True
        Me.Descrizione.BackColor = System.Drawing.SystemColors.Window
        Me.Descrizione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Descrizione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Descrizione.Location = New System.Drawing.Point(129, 183)
        Me.Descrizione.MaxLength = 50
        Me.Descrizione.Name = "Descrizione"
        Me.Descrizione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Descrizione.Size = New System.Drawing.Size(385, 20)
        Me.Descrizione.TabIndex = 35
        '
        'I_IvaCorrispettivi
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(517, 397)
        Me.Controls.Add(Me.Descrizione)
        Me.Controls.Add(Me.Quota)
        Me.Controls.Add(Me.Option11)
        Me.Controls.Add(Me.Option10)
        Me.Controls.Add(Me.Ref_Nr)
        Me.Controls.Add(Me.DataReport)
        Me.Controls.Add(Me.DataCorrispettivo)
        Me.Controls.Add(Me.Command2)
        Me.Controls.Add(Me.AlIva)
        Me.Controls.Add(Me.Eurodepositi)
        Me.Controls.Add(Me.Command7)
        Me.Controls.Add(Me.DCBItem)
        Me.Controls.Add(Me.DCSede)
        Me.Controls.Add(Me.DCSedeAmm)
        Me.Controls.Add(Me.DCProgetto)
        Me.Controls.Add(Me.DCBitem1)
        Me.Controls.Add(Me.DCValute)
        Me.Controls.Add(Me.DCTraiva)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label38)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.Label37)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label36)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.MaximizeBox = False
        Me.Name = "I_IvaCorrispettivi"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = """Prireno - Larkspur Tech"""
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents Descrizione As System.Windows.Forms.TextBox
#End Region 
End Class
