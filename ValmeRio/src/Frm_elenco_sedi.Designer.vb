<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Frm_elenco_sedi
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
	Public WithEvents Command4 As System.Windows.Forms.Button
	Public WithEvents sedi As System.Data.DataTable = New System.Data.DataTable
	Public WithEvents Command3 As System.Windows.Forms.Button
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents CAP As System.Windows.Forms.TextBox
	Public WithEvents StatoOProvincia As System.Windows.Forms.TextBox
	Public WithEvents Indirizzo As System.Windows.Forms.TextBox
	Public WithEvents Combo1 As System.Windows.Forms.ComboBox
	Public WithEvents DataCombo1 As System.Windows.Forms.ComboBox
	Public WithEvents Note As System.Windows.Forms.TextBox
	Public WithEvents IndirizzoPostaElettronica As System.Windows.Forms.TextBox
	Public WithEvents NumeroFax As System.Windows.Forms.TextBox
	Public WithEvents TelefonoUfficio As System.Windows.Forms.TextBox
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents sede_contatti As System.Data.DataTable = New System.Data.DataTable
	Public WithEvents Label21 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Frm_elenco_sedi))
		Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Command4 = New System.Windows.Forms.Button()
		Me.Frame1 = New System.Windows.Forms.GroupBox()
		Me.CheckField = New System.Windows.Forms.CheckBox()
		Me.CAP = New System.Windows.Forms.TextBox()
		Me.StatoOProvincia = New System.Windows.Forms.TextBox()
		Me.Indirizzo = New System.Windows.Forms.TextBox()
		Me.Combo1 = New System.Windows.Forms.ComboBox()
		Me.DataCombo1 = New System.Windows.Forms.ComboBox()
		Me.Note = New System.Windows.Forms.TextBox()
		Me.IndirizzoPostaElettronica = New System.Windows.Forms.TextBox()
		Me.NumeroFax = New System.Windows.Forms.TextBox()
		Me.TelefonoUfficio = New System.Windows.Forms.TextBox()
		Me.Label9 = New System.Windows.Forms.Label()
		Me.Label8 = New System.Windows.Forms.Label()
		Me.Label7 = New System.Windows.Forms.Label()
		Me.Label6 = New System.Windows.Forms.Label()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.Label4 = New System.Windows.Forms.Label()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Command3 = New System.Windows.Forms.Button()
		Me.Command2 = New System.Windows.Forms.Button()
		Me.Label21 = New System.Windows.Forms.Label()
		Me.DataGridCoord = New System.Windows.Forms.DataGridView()
		Me.DataArea = New System.Windows.Forms.ComboBox()
		Me.DataSede2 = New System.Windows.Forms.ComboBox()
		Me.Label0 = New System.Windows.Forms.Label()
		Me.Label25 = New System.Windows.Forms.Label()
		Me.Label11 = New System.Windows.Forms.Label()
		Me.Frame1.SuspendLayout()
		CType(Me.DataGridCoord, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'Command4
		'
		Me.Command4.BackColor = System.Drawing.SystemColors.Control
		Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
		Me.Command4.Location = New System.Drawing.Point(746, 603)
		Me.Command4.Name = "Command4"
		Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command4.Size = New System.Drawing.Size(105, 55)
		Me.Command4.TabIndex = 33
		Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command4.UseVisualStyleBackColor = False
		'
		'Frame1
		'
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me.CheckField)
		Me.Frame1.Controls.Add(Me.CAP)
		Me.Frame1.Controls.Add(Me.StatoOProvincia)
		Me.Frame1.Controls.Add(Me.Indirizzo)
		Me.Frame1.Controls.Add(Me.Combo1)
		Me.Frame1.Controls.Add(Me.DataCombo1)
		Me.Frame1.Controls.Add(Me.Note)
		Me.Frame1.Controls.Add(Me.IndirizzoPostaElettronica)
		Me.Frame1.Controls.Add(Me.NumeroFax)
		Me.Frame1.Controls.Add(Me.TelefonoUfficio)
		Me.Frame1.Controls.Add(Me.Label9)
		Me.Frame1.Controls.Add(Me.Label8)
		Me.Frame1.Controls.Add(Me.Label7)
		Me.Frame1.Controls.Add(Me.Label6)
		Me.Frame1.Controls.Add(Me.Label5)
		Me.Frame1.Controls.Add(Me.Label4)
		Me.Frame1.Controls.Add(Me.Label3)
		Me.Frame1.Controls.Add(Me.Label2)
		Me.Frame1.Controls.Add(Me.Label1)
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(6, 32)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(940, 214)
		Me.Frame1.TabIndex = 5
		Me.Frame1.TabStop = False
		'
		'CheckField
		'
		Me.CheckField.AutoSize = True
		Me.CheckField.ForeColor = System.Drawing.Color.Navy
		Me.CheckField.Location = New System.Drawing.Point(507, 16)
		Me.CheckField.Name = "CheckField"
		Me.CheckField.Size = New System.Drawing.Size(48, 17)
		Me.CheckField.TabIndex = 28
		Me.CheckField.Text = "Field"
		Me.CheckField.UseVisualStyleBackColor = True
		'
		'CAP
		'
		Me.CAP.AcceptsReturn = True
		Me.CAP.BackColor = System.Drawing.SystemColors.Window
		Me.CAP.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.CAP.ForeColor = System.Drawing.SystemColors.WindowText
		Me.CAP.Location = New System.Drawing.Point(16, 57)
		Me.CAP.MaxLength = 5
		Me.CAP.Name = "CAP"
		Me.CAP.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.CAP.Size = New System.Drawing.Size(65, 20)
		Me.CAP.TabIndex = 27
		'
		'StatoOProvincia
		'
		Me.StatoOProvincia.AcceptsReturn = True
		Me.StatoOProvincia.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.StatoOProvincia.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.StatoOProvincia.ForeColor = System.Drawing.SystemColors.WindowText
		Me.StatoOProvincia.Location = New System.Drawing.Point(88, 57)
		Me.StatoOProvincia.MaxLength = 0
		Me.StatoOProvincia.Name = "StatoOProvincia"
		Me.StatoOProvincia.ReadOnly = True
		Me.StatoOProvincia.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StatoOProvincia.Size = New System.Drawing.Size(33, 20)
		Me.StatoOProvincia.TabIndex = 26
		Me.StatoOProvincia.TabStop = False
		'
		'Indirizzo
		'
		Me.Indirizzo.AcceptsReturn = True
		Me.Indirizzo.BackColor = System.Drawing.SystemColors.Window
		Me.Indirizzo.CausesValidation = False
		Me.Indirizzo.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Indirizzo.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Indirizzo.Location = New System.Drawing.Point(128, 56)
		Me.Indirizzo.MaxLength = 60
		Me.Indirizzo.Name = "Indirizzo"
		Me.Indirizzo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Indirizzo.Size = New System.Drawing.Size(265, 20)
		Me.Indirizzo.TabIndex = 25
		'
		'Combo1
		'
		Me.Combo1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.Combo1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Combo1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Combo1.Location = New System.Drawing.Point(400, 56)
		Me.Combo1.Name = "Combo1"
		Me.Combo1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Combo1.Size = New System.Drawing.Size(224, 21)
		Me.Combo1.TabIndex = 24
		Me.Combo1.TabStop = False
		Me.Combo1.Text = "Seleziona il Comune"
		'
		'DataCombo1
		'
		Me.DataCombo1.FormattingEnabled = True
		Me.DataCombo1.Location = New System.Drawing.Point(56, 14)
		Me.DataCombo1.Name = "DataCombo1"
		Me.DataCombo1.Size = New System.Drawing.Size(433, 21)
		Me.DataCombo1.TabIndex = 0
		'
		'Note
		'
		Me.Note.AcceptsReturn = True
		Me.Note.BackColor = System.Drawing.SystemColors.Window
		Me.Note.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Note.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Note.Location = New System.Drawing.Point(16, 139)
		Me.Note.MaxLength = 255
		Me.Note.Multiline = True
		Me.Note.Name = "Note"
		Me.Note.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Note.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
		Me.Note.Size = New System.Drawing.Size(608, 67)
		Me.Note.TabIndex = 4
		'
		'IndirizzoPostaElettronica
		'
		Me.IndirizzoPostaElettronica.AcceptsReturn = True
		Me.IndirizzoPostaElettronica.BackColor = System.Drawing.SystemColors.Window
		Me.IndirizzoPostaElettronica.CausesValidation = False
		Me.IndirizzoPostaElettronica.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.IndirizzoPostaElettronica.ForeColor = System.Drawing.SystemColors.WindowText
		Me.IndirizzoPostaElettronica.Location = New System.Drawing.Point(399, 96)
		Me.IndirizzoPostaElettronica.MaxLength = 50
		Me.IndirizzoPostaElettronica.Name = "IndirizzoPostaElettronica"
		Me.IndirizzoPostaElettronica.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.IndirizzoPostaElettronica.Size = New System.Drawing.Size(225, 20)
		Me.IndirizzoPostaElettronica.TabIndex = 3
		'
		'NumeroFax
		'
		Me.NumeroFax.AcceptsReturn = True
		Me.NumeroFax.BackColor = System.Drawing.SystemColors.Window
		Me.NumeroFax.CausesValidation = False
		Me.NumeroFax.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.NumeroFax.ForeColor = System.Drawing.SystemColors.WindowText
		Me.NumeroFax.Location = New System.Drawing.Point(208, 96)
		Me.NumeroFax.MaxLength = 30
		Me.NumeroFax.Name = "NumeroFax"
		Me.NumeroFax.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.NumeroFax.Size = New System.Drawing.Size(185, 20)
		Me.NumeroFax.TabIndex = 2
		'
		'TelefonoUfficio
		'
		Me.TelefonoUfficio.AcceptsReturn = True
		Me.TelefonoUfficio.BackColor = System.Drawing.SystemColors.Window
		Me.TelefonoUfficio.CausesValidation = False
		Me.TelefonoUfficio.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TelefonoUfficio.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TelefonoUfficio.Location = New System.Drawing.Point(16, 96)
		Me.TelefonoUfficio.MaxLength = 30
		Me.TelefonoUfficio.Name = "TelefonoUfficio"
		Me.TelefonoUfficio.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TelefonoUfficio.Size = New System.Drawing.Size(185, 20)
		Me.TelefonoUfficio.TabIndex = 1
		'
		'Label9
		'
		Me.Label9.BackColor = System.Drawing.SystemColors.Control
		Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label9.Location = New System.Drawing.Point(16, 119)
		Me.Label9.Name = "Label9"
		Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label9.Size = New System.Drawing.Size(65, 17)
		Me.Label9.TabIndex = 14
		Me.Label9.Text = "Notes"
		'
		'Label8
		'
		Me.Label8.BackColor = System.Drawing.SystemColors.Control
		Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label8.Location = New System.Drawing.Point(400, 80)
		Me.Label8.Name = "Label8"
		Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label8.Size = New System.Drawing.Size(73, 17)
		Me.Label8.TabIndex = 13
		Me.Label8.Text = "E-mail"
		'
		'Label7
		'
		Me.Label7.BackColor = System.Drawing.SystemColors.Control
		Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label7.Location = New System.Drawing.Point(208, 80)
		Me.Label7.Name = "Label7"
		Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label7.Size = New System.Drawing.Size(89, 17)
		Me.Label7.TabIndex = 12
		Me.Label7.Text = "Fax number"
		'
		'Label6
		'
		Me.Label6.BackColor = System.Drawing.SystemColors.Control
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label6.Location = New System.Drawing.Point(16, 80)
		Me.Label6.Name = "Label6"
		Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label6.Size = New System.Drawing.Size(113, 17)
		Me.Label6.TabIndex = 11
		Me.Label6.Text = "Phone"
		'
		'Label5
		'
		Me.Label5.BackColor = System.Drawing.SystemColors.Control
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label5.Location = New System.Drawing.Point(400, 40)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(65, 17)
		Me.Label5.TabIndex = 10
		Me.Label5.Text = "Country"
		'
		'Label4
		'
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label4.Location = New System.Drawing.Point(128, 40)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(73, 17)
		Me.Label4.TabIndex = 9
		Me.Label4.Text = "Street"
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label3.Location = New System.Drawing.Point(88, 40)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(41, 17)
		Me.Label3.TabIndex = 8
		Me.Label3.Text = "Distr"
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label2.Location = New System.Drawing.Point(16, 40)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(65, 17)
		Me.Label2.TabIndex = 7
		Me.Label2.Text = "ZIP Code"
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label1.Location = New System.Drawing.Point(16, 16)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(81, 17)
		Me.Label1.TabIndex = 6
		Me.Label1.Text = "Town"
		'
		'Command3
		'
		Me.Command3.BackColor = System.Drawing.SystemColors.Control
		Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command3.Image = CType(resources.GetObject("Command3.Image"), System.Drawing.Image)
		Me.Command3.Location = New System.Drawing.Point(524, 603)
		Me.Command3.Name = "Command3"
		Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command3.Size = New System.Drawing.Size(105, 55)
		Me.Command3.TabIndex = 32
		Me.Command3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command3.UseVisualStyleBackColor = False
		'
		'Command2
		'
		Me.Command2.BackColor = System.Drawing.SystemColors.Control
		Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
		Me.Command2.Location = New System.Drawing.Point(635, 603)
		Me.Command2.Name = "Command2"
		Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command2.Size = New System.Drawing.Size(105, 55)
		Me.Command2.TabIndex = 29
		Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command2.UseVisualStyleBackColor = False
		'
		'Label21
		'
		Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label21.ForeColor = System.Drawing.Color.White
		Me.Label21.Location = New System.Drawing.Point(-60, 0)
		Me.Label21.Name = "Label21"
		Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label21.Size = New System.Drawing.Size(978, 29)
		Me.Label21.TabIndex = 21
		Me.Label21.Text = "Manage local office"
		Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'DataGridCoord
		'
		Me.DataGridCoord.AllowUserToAddRows = False
		Me.DataGridCoord.AllowUserToDeleteRows = False
		Me.DataGridCoord.AllowUserToOrderColumns = True
		Me.DataGridCoord.BackgroundColor = System.Drawing.SystemColors.Info
		Me.DataGridCoord.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
		DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
		DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.ControlText
		DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DataGridCoord.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
		DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
		DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
		DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
		DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Control
		DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
		DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
		Me.DataGridCoord.DefaultCellStyle = DataGridViewCellStyle2
		Me.DataGridCoord.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
		Me.DataGridCoord.Location = New System.Drawing.Point(9, 327)
		Me.DataGridCoord.Name = "DataGridCoord"
		Me.DataGridCoord.ReadOnly = True
		Me.DataGridCoord.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.DataGridCoord.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
		Me.DataGridCoord.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
		Me.DataGridCoord.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DataGridCoord.RowTemplate.Height = 18
		Me.DataGridCoord.RowTemplate.ReadOnly = True
		Me.DataGridCoord.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DataGridCoord.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
		Me.DataGridCoord.ShowCellErrors = False
		Me.DataGridCoord.ShowEditingIcon = False
		Me.DataGridCoord.ShowRowErrors = False
		Me.DataGridCoord.Size = New System.Drawing.Size(842, 270)
		Me.DataGridCoord.StandardTab = True
		Me.DataGridCoord.TabIndex = 37
		Me.DataGridCoord.TabStop = False
		Me.DataGridCoord.VirtualMode = True
		'
		'DataArea
		'
		Me.DataArea.FormattingEnabled = True
		Me.DataArea.Location = New System.Drawing.Point(174, 300)
		Me.DataArea.Name = "DataArea"
		Me.DataArea.Size = New System.Drawing.Size(257, 21)
		Me.DataArea.TabIndex = 34
		'
		'DataSede2
		'
		Me.DataSede2.FormattingEnabled = True
		Me.DataSede2.Location = New System.Drawing.Point(531, 300)
		Me.DataSede2.Name = "DataSede2"
		Me.DataSede2.Size = New System.Drawing.Size(257, 21)
		Me.DataSede2.TabIndex = 35
		'
		'Label0
		'
		Me.Label0.BackColor = System.Drawing.SystemColors.Control
		Me.Label0.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label0.Location = New System.Drawing.Point(431, 302)
		Me.Label0.Name = "Label0"
		Me.Label0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label0.Size = New System.Drawing.Size(100, 17)
		Me.Label0.TabIndex = 41
		Me.Label0.Text = "Main Branch"
		Me.Label0.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label25
		'
		Me.Label25.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label25.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label25.ForeColor = System.Drawing.Color.White
		Me.Label25.Location = New System.Drawing.Point(-102, 268)
		Me.Label25.Name = "Label25"
		Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label25.Size = New System.Drawing.Size(1062, 21)
		Me.Label25.TabIndex = 39
		Me.Label25.Text = "Coordination Off."
		Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label11
		'
		Me.Label11.BackColor = System.Drawing.SystemColors.Control
		Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label11.Location = New System.Drawing.Point(71, 302)
		Me.Label11.Name = "Label11"
		Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label11.Size = New System.Drawing.Size(103, 17)
		Me.Label11.TabIndex = 38
		Me.Label11.Text = "Geographical Area"
		Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Frm_elenco_sedi
		'
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(858, 674)
		Me.Controls.Add(Me.DataGridCoord)
		Me.Controls.Add(Me.DataArea)
		Me.Controls.Add(Me.DataSede2)
		Me.Controls.Add(Me.Label0)
		Me.Controls.Add(Me.Label25)
		Me.Controls.Add(Me.Label11)
		Me.Controls.Add(Me.Command3)
		Me.Controls.Add(Me.Command4)
		Me.Controls.Add(Me.Command2)
		Me.Controls.Add(Me.Frame1)
		Me.Controls.Add(Me.Label21)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(95, 54)
		Me.MaximizeBox = False
		Me.Name = "Frm_elenco_sedi"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Frame1.ResumeLayout(False)
		Me.Frame1.PerformLayout()
		CType(Me.DataGridCoord, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents CheckField As System.Windows.Forms.CheckBox
	Public WithEvents DataGridCoord As System.Windows.Forms.DataGridView
	Public WithEvents DataArea As System.Windows.Forms.ComboBox
	Public WithEvents DataSede2 As System.Windows.Forms.ComboBox
	Public WithEvents Label0 As System.Windows.Forms.Label
	Public WithEvents Label25 As System.Windows.Forms.Label
	Public WithEvents Label11 As System.Windows.Forms.Label
#End Region
End Class
