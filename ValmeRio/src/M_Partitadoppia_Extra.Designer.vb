<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class M_Partitadoppia_Extra

    Private components As System.ComponentModel.IContainer
    Public WithEvents Command3 As Button
    Public WithEvents Command2 As Button

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Option12 = New System.Windows.Forms.RadioButton()
        Me.Option11 = New System.Windows.Forms.RadioButton()
        Me.Option10 = New System.Windows.Forms.RadioButton()
        Me.Check3 = New System.Windows.Forms.CheckBox()
        Me.DcBItem = New System.Windows.Forms.ComboBox()
        Me.DCValute = New System.Windows.Forms.ComboBox()
        Me.Europrelievi = New System.Windows.Forms.TextBox()
        Me.Eurodepositi = New System.Windows.Forms.TextBox()
        Me.Importodepositi = New System.Windows.Forms.TextBox()
        Me.Importoprelievi = New System.Windows.Forms.TextBox()
        Me.Ref_Nr = New System.Windows.Forms.TextBox()
        Me.DataCombo2 = New System.Windows.Forms.ComboBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.Eurodare = New System.Windows.Forms.TextBox()
        Me.Euroavere = New System.Windows.Forms.TextBox()
        Me.saldoeuro = New System.Windows.Forms.TextBox()
        Me.saldo = New System.Windows.Forms.TextBox()
        Me.avere = New System.Windows.Forms.TextBox()
        Me.Dare = New System.Windows.Forms.TextBox()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Check1 = New System.Windows.Forms.CheckBox()
        Me.Command3 = New System.Windows.Forms.Button()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Nrmov = New System.Windows.Forms.TextBox()
        Me.Data_report = New System.Windows.Forms.TextBox()
        Me.Data = New System.Windows.Forms.TextBox()
        Me.NumeroFattura = New System.Windows.Forms.TextBox()
        Me.DataFattura = New System.Windows.Forms.TextBox()
        Me.sede = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.DataGrid1 = New System.Windows.Forms.DataGridView()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Description = New System.Windows.Forms.TextBox()
        Me.Frame3.SuspendLayout()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Europrelievi
        '
        Me.Europrelievi.AcceptsReturn = True
        Me.Europrelievi.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Europrelievi.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Europrelievi.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Europrelievi.Location = New System.Drawing.Point(1066, 179)
        Me.Europrelievi.Margin = New System.Windows.Forms.Padding(4)
        Me.Europrelievi.MaxLength = 0
        Me.Europrelievi.Name = "Europrelievi"
        Me.Europrelievi.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Europrelievi.Size = New System.Drawing.Size(107, 20)
        Me.Europrelievi.TabIndex = 45
        Me.Europrelievi.TabStop = False
        Me.Europrelievi.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Eurodepositi
        '
        Me.Eurodepositi.AcceptsReturn = True
        Me.Eurodepositi.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Eurodepositi.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Eurodepositi.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Eurodepositi.Location = New System.Drawing.Point(959, 179)
        Me.Eurodepositi.Margin = New System.Windows.Forms.Padding(4)
        Me.Eurodepositi.MaxLength = 0
        Me.Eurodepositi.Name = "Eurodepositi"
        Me.Eurodepositi.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Eurodepositi.Size = New System.Drawing.Size(107, 20)
        Me.Eurodepositi.TabIndex = 44
        Me.Eurodepositi.TabStop = False
        Me.Eurodepositi.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Combo1
        '
        '
        'Importodepositi
        '
        Me.Importodepositi.AcceptsReturn = True
        Me.Importodepositi.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Importodepositi.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Importodepositi.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Importodepositi.Location = New System.Drawing.Point(745, 179)
        Me.Importodepositi.Margin = New System.Windows.Forms.Padding(4)
        Me.Importodepositi.MaxLength = 0
        Me.Importodepositi.Name = "Importodepositi"
        Me.Importodepositi.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Importodepositi.Size = New System.Drawing.Size(107, 20)
        Me.Importodepositi.TabIndex = 42
        Me.Importodepositi.TabStop = False
        Me.Importodepositi.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Importoprelievi
        '
        Me.Importoprelievi.AcceptsReturn = True
        Me.Importoprelievi.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Importoprelievi.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Importoprelievi.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Importoprelievi.Location = New System.Drawing.Point(852, 179)
        Me.Importoprelievi.Margin = New System.Windows.Forms.Padding(4)
        Me.Importoprelievi.MaxLength = 0
        Me.Importoprelievi.Name = "Importoprelievi"
        Me.Importoprelievi.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Importoprelievi.Size = New System.Drawing.Size(107, 20)
        Me.Importoprelievi.TabIndex = 41
        Me.Importoprelievi.TabStop = False
        Me.Importoprelievi.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Combo4
        '
        '
        'Ref_Nr
        '
        Me.Ref_Nr.AcceptsReturn = True
        Me.Ref_Nr.BackColor = System.Drawing.Color.White
        Me.Ref_Nr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Ref_Nr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Ref_Nr.Location = New System.Drawing.Point(397, 179)
        Me.Ref_Nr.Margin = New System.Windows.Forms.Padding(4)
        Me.Ref_Nr.MaxLength = 0
        Me.Ref_Nr.Name = "Ref_Nr"
        Me.Ref_Nr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Ref_Nr.Size = New System.Drawing.Size(286, 20)
        Me.Ref_Nr.TabIndex = 39
        Me.Ref_Nr.TabStop = False
        '
        'DataCombo2
        '
        Me.DataCombo2.FormattingEnabled = True
        Me.DataCombo2.Location = New System.Drawing.Point(718, 134)
        Me.DataCombo2.Margin = New System.Windows.Forms.Padding(4)
        Me.DataCombo2.Name = "DataCombo2"
        Me.DataCombo2.Size = New System.Drawing.Size(313, 21)
        Me.DataCombo2.TabIndex = 46
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.SystemColors.Control
        Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label17.Location = New System.Drawing.Point(745, 164)
        Me.Label17.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label17.Size = New System.Drawing.Size(107, 15)
        Me.Label17.TabIndex = 54
        Me.Label17.Text = "Debit"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label16.Location = New System.Drawing.Point(852, 164)
        Me.Label16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label16.Size = New System.Drawing.Size(107, 15)
        Me.Label16.TabIndex = 53
        Me.Label16.Text = "Credit"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.SystemColors.Control
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label14.Location = New System.Drawing.Point(1066, 164)
        Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(107, 15)
        Me.Label14.TabIndex = 52
        Me.Label14.Text = "Credit Euro"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(959, 164)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(107, 15)
        Me.Label13.TabIndex = 51
        Me.Label13.Text = "Debit Euro"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(6, 164)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(140, 15)
        Me.Label11.TabIndex = 50
        Me.Label11.Text = "Description"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label24
        '
        Me.Label24.BackColor = System.Drawing.SystemColors.Control
        Me.Label24.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label24.Location = New System.Drawing.Point(683, 164)
        Me.Label24.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label24.Name = "Label24"
        Me.Label24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label24.Size = New System.Drawing.Size(62, 15)
        Me.Label24.TabIndex = 49
        Me.Label24.Text = "Currency"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label25
        '
        Me.Label25.BackColor = System.Drawing.SystemColors.Control
        Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label25.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label25.Location = New System.Drawing.Point(397, 164)
        Me.Label25.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label25.Name = "Label25"
        Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label25.Size = New System.Drawing.Size(97, 15)
        Me.Label25.TabIndex = 48
        Me.Label25.Text = "Ref nr"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.Eurodare)
        Me.Frame3.Controls.Add(Me.Euroavere)
        Me.Frame3.Controls.Add(Me.saldoeuro)
        Me.Frame3.Controls.Add(Me.saldo)
        Me.Frame3.Controls.Add(Me.avere)
        Me.Frame3.Controls.Add(Me.Dare)
        Me.Frame3.Controls.Add(Me.Command2)
        Me.Frame3.Controls.Add(Me.Command1)
        Me.Frame3.Controls.Add(Me.Check1)
        Me.Frame3.Controls.Add(Me.Command3)
        Me.Frame3.Controls.Add(Me.Label20)
        Me.Frame3.Controls.Add(Me.Label19)
        Me.Frame3.Controls.Add(Me.Label18)
        Me.Frame3.Controls.Add(Me.Label8)
        Me.Frame3.Controls.Add(Me.Label6)
        Me.Frame3.Controls.Add(Me.Label4)
        Me.Frame3.Controls.Add(Me.Label5)
        Me.Frame3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Frame3.Location = New System.Drawing.Point(9, 210)
        Me.Frame3.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(1173, 74)
        Me.Frame3.TabIndex = 20
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "Total"
        '
        'Eurodare
        '
        Me.Eurodare.AcceptsReturn = True
        Me.Eurodare.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Eurodare.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Eurodare.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Eurodare.Location = New System.Drawing.Point(64, 40)
        Me.Eurodare.Margin = New System.Windows.Forms.Padding(4)
        Me.Eurodare.MaxLength = 0
        Me.Eurodare.Name = "Eurodare"
        Me.Eurodare.ReadOnly = True
        Me.Eurodare.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Eurodare.Size = New System.Drawing.Size(96, 20)
        Me.Eurodare.TabIndex = 30
        Me.Eurodare.TabStop = False
        Me.Eurodare.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Euroavere
        '
        Me.Euroavere.AcceptsReturn = True
        Me.Euroavere.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Euroavere.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Euroavere.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Euroavere.Location = New System.Drawing.Point(235, 40)
        Me.Euroavere.Margin = New System.Windows.Forms.Padding(4)
        Me.Euroavere.MaxLength = 0
        Me.Euroavere.Name = "Euroavere"
        Me.Euroavere.ReadOnly = True
        Me.Euroavere.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Euroavere.Size = New System.Drawing.Size(107, 20)
        Me.Euroavere.TabIndex = 29
        Me.Euroavere.TabStop = False
        Me.Euroavere.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'saldoeuro
        '
        Me.saldoeuro.AcceptsReturn = True
        Me.saldoeuro.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.saldoeuro.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.saldoeuro.ForeColor = System.Drawing.SystemColors.WindowText
        Me.saldoeuro.Location = New System.Drawing.Point(427, 40)
        Me.saldoeuro.Margin = New System.Windows.Forms.Padding(4)
        Me.saldoeuro.MaxLength = 0
        Me.saldoeuro.Name = "saldoeuro"
        Me.saldoeuro.ReadOnly = True
        Me.saldoeuro.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.saldoeuro.Size = New System.Drawing.Size(107, 20)
        Me.saldoeuro.TabIndex = 28
        Me.saldoeuro.TabStop = False
        Me.saldoeuro.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'saldo
        '
        Me.saldo.AcceptsReturn = True
        Me.saldo.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.saldo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.saldo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.saldo.Location = New System.Drawing.Point(427, 20)
        Me.saldo.Margin = New System.Windows.Forms.Padding(4)
        Me.saldo.MaxLength = 0
        Me.saldo.Name = "saldo"
        Me.saldo.ReadOnly = True
        Me.saldo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.saldo.Size = New System.Drawing.Size(107, 20)
        Me.saldo.TabIndex = 27
        Me.saldo.TabStop = False
        Me.saldo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'avere
        '
        Me.avere.AcceptsReturn = True
        Me.avere.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.avere.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.avere.ForeColor = System.Drawing.SystemColors.WindowText
        Me.avere.Location = New System.Drawing.Point(235, 20)
        Me.avere.Margin = New System.Windows.Forms.Padding(4)
        Me.avere.MaxLength = 0
        Me.avere.Name = "avere"
        Me.avere.ReadOnly = True
        Me.avere.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.avere.Size = New System.Drawing.Size(107, 20)
        Me.avere.TabIndex = 26
        Me.avere.TabStop = False
        Me.avere.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Dare
        '
        Me.Dare.AcceptsReturn = True
        Me.Dare.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Dare.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Dare.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Dare.Location = New System.Drawing.Point(64, 20)
        Me.Dare.Margin = New System.Windows.Forms.Padding(4)
        Me.Dare.MaxLength = 0
        Me.Dare.Name = "Dare"
        Me.Dare.ReadOnly = True
        Me.Dare.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Dare.Size = New System.Drawing.Size(96, 20)
        Me.Dare.TabIndex = 25
        Me.Dare.TabStop = False
        Me.Dare.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Location = New System.Drawing.Point(906, 17)
        Me.Command2.Margin = New System.Windows.Forms.Padding(4)
        Me.Command2.Name = "Command2"
        Me.Command2.Text = "Update"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(124, 52)
        Me.Command2.TabIndex = 24
        Me.Command2.TabStop = False
        Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command2.UseVisualStyleBackColor = False
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Location = New System.Drawing.Point(1044, 17)
        Me.Command1.Margin = New System.Windows.Forms.Padding(4)
        Me.Command1.Name = "Command1"
        Me.Command1.Text = "Save"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(124, 52)
        Me.Command1.TabIndex = 23
        Me.Command1.TabStop = False
        Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command1.UseVisualStyleBackColor = False
        '
        'Check1
        '
        Me.Check1.BackColor = System.Drawing.SystemColors.Control
        Me.Check1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check1.ForeColor = System.Drawing.Color.Black
        Me.Check1.Location = New System.Drawing.Point(612, 42)
        Me.Check1.Margin = New System.Windows.Forms.Padding(4)
        Me.Check1.Name = "Check1"
        Me.Check1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check1.Size = New System.Drawing.Size(23, 16)
        Me.Check1.TabIndex = 22
        Me.Check1.UseVisualStyleBackColor = False
        Me.Check1.Visible = False
        '
        'Command3
        '
        Me.Command3.BackColor = System.Drawing.SystemColors.Control
        Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command3.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command3.Location = New System.Drawing.Point(760, 17)
        Me.Command3.Margin = New System.Windows.Forms.Padding(4)
        Me.Command3.Name = "Command3"
        Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command3.Size = New System.Drawing.Size(124, 52)
        Me.Command3.TabIndex = 21
        Me.Command3.Text = "Edit"
        Me.Command3.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command3.UseVisualStyleBackColor = False
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.SystemColors.Control
        Me.Label20.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label20.Location = New System.Drawing.Point(11, 40)
        Me.Label20.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label20.Size = New System.Drawing.Size(45, 15)
        Me.Label20.TabIndex = 37
        Me.Label20.Text = "Debit €"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.SystemColors.Control
        Me.Label19.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label19.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label19.Location = New System.Drawing.Point(158, 42)
        Me.Label19.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label19.Size = New System.Drawing.Size(79, 15)
        Me.Label19.TabIndex = 36
        Me.Label19.Text = "Credit €"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.SystemColors.Control
        Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label18.Location = New System.Drawing.Point(350, 40)
        Me.Label18.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(79, 15)
        Me.Label18.TabIndex = 35
        Me.Label18.Text = "Balance €"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(350, 21)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(79, 15)
        Me.Label8.TabIndex = 34
        Me.Label8.Text = "Balance"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(158, 23)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(79, 15)
        Me.Label6.TabIndex = 33
        Me.Label6.Text = "Credit"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(11, 21)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(45, 15)
        Me.Label4.TabIndex = 32
        Me.Label4.Text = "Debit"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(542, 25)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(162, 15)
        Me.Label5.TabIndex = 31
        Me.Label5.Text = "REMAINING ENGAGED MAE"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Label5.Visible = False
        '
        'Frame4
        '
        Me.Controls.Add(Me.Nrmov)
        Me.Controls.Add(Me.Data_report)
        Me.Controls.Add(Me.Data)
        Me.Controls.Add(Me.NumeroFattura)
        Me.Controls.Add(Me.DataFattura)
        Me.Controls.Add(Me.sede)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label12)
        '
        'Text1
        '
        '
        'Nrmov
        '
        Me.Nrmov.AcceptsReturn = True
        Me.Nrmov.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Nrmov.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Nrmov.ForeColor = System.Drawing.Color.Black
        Me.Nrmov.Location = New System.Drawing.Point(145, 55)
        Me.Nrmov.Margin = New System.Windows.Forms.Padding(4)
        Me.Nrmov.MaxLength = 0
        Me.Nrmov.Name = "Nrmov"
        Me.Nrmov.ReadOnly = True
        Me.Nrmov.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Nrmov.Size = New System.Drawing.Size(85, 20)
        Me.Nrmov.TabIndex = 10
        Me.Nrmov.TabStop = False
        '
        'Data_report
        '
        Me.Data_report.AcceptsReturn = True
        Me.Data_report.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Data_report.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Data_report.ForeColor = System.Drawing.SystemColors.Window
        Me.Data_report.Location = New System.Drawing.Point(490, 55)
        Me.Data_report.Margin = New System.Windows.Forms.Padding(4)
        Me.Data_report.MaxLength = 0
        Me.Data_report.Name = "Data_report"
        Me.Data_report.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Data_report.Size = New System.Drawing.Size(96, 20)
        Me.Data_report.TabIndex = 9
        Me.Data_report.TabStop = False
        '
        'Data
        '
        Me.Data.AcceptsReturn = True
        Me.Data.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Data.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Data.ForeColor = System.Drawing.Color.Black
        Me.Data.Location = New System.Drawing.Point(295, 55)
        Me.Data.Margin = New System.Windows.Forms.Padding(4)
        Me.Data.MaxLength = 0
        Me.Data.Name = "Data"
        Me.Data.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Data.Size = New System.Drawing.Size(96, 20)
        Me.Data.TabIndex = 8
        Me.Data.TabStop = False
        '
        'NumeroFattura
        '
        Me.NumeroFattura.AcceptsReturn = True
        Me.NumeroFattura.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.NumeroFattura.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NumeroFattura.ForeColor = System.Drawing.SystemColors.Window
        Me.NumeroFattura.Location = New System.Drawing.Point(605, 55)
        Me.NumeroFattura.Margin = New System.Windows.Forms.Padding(4)
        Me.NumeroFattura.MaxLength = 0
        Me.NumeroFattura.Name = "NumeroFattura"
        Me.NumeroFattura.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NumeroFattura.Size = New System.Drawing.Size(159, 20)
        Me.NumeroFattura.TabIndex = 7
        Me.NumeroFattura.TabStop = False
        Me.NumeroFattura.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DataFattura
        '
        Me.DataFattura.AcceptsReturn = True
        Me.DataFattura.BackColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataFattura.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataFattura.ForeColor = System.Drawing.SystemColors.Window
        Me.DataFattura.Location = New System.Drawing.Point(765, 55)
        Me.DataFattura.Margin = New System.Windows.Forms.Padding(4)
        Me.DataFattura.MaxLength = 0
        Me.DataFattura.Name = "DataFattura"
        Me.DataFattura.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataFattura.Size = New System.Drawing.Size(96, 20)
        Me.DataFattura.TabIndex = 6
        Me.DataFattura.TabStop = False
        '
        'Combo2
        '
        '
        'ComboSede
        '
        '
        'ComboSedeAmm
        '
        '
        'sede
        '
        Me.sede.AcceptsReturn = True
        Me.sede.BackColor = System.Drawing.Color.Red
        Me.sede.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.sede.ForeColor = System.Drawing.SystemColors.WindowText
        Me.sede.Location = New System.Drawing.Point(1052, 58)
        Me.sede.Margin = New System.Windows.Forms.Padding(4)
        Me.sede.MaxLength = 0
        Me.sede.Name = "sede"
        Me.sede.ReadOnly = True
        Me.sede.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.sede.Size = New System.Drawing.Size(85, 20)
        Me.sede.TabIndex = 2
        Me.sede.TabStop = False
        Me.sede.Visible = False
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(17, 58)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(129, 15)
        Me.Label3.TabIndex = 19
        Me.Label3.Text = "Record Nr"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(401, 58)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(97, 15)
        Me.Label2.TabIndex = 18
        Me.Label2.Text = "Report Date"
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(241, 58)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(55, 15)
        Me.Label9.TabIndex = 17
        Me.Label9.Text = "Date"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(605, 38)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(159, 15)
        Me.Label7.TabIndex = 16
        Me.Label7.Text = "Doc. Number"
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label12.Location = New System.Drawing.Point(765, 38)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(96, 15)
        Me.Label12.TabIndex = 15
        Me.Label12.Text = "Doc. Date"
        '
        'Label23
        '
        '
        'Label1
        '
        '
        'Label26
        '
        '
        'DataGrid1
        '
        Me.DataGrid1.AllowUserToAddRows = False
        Me.DataGrid1.AllowUserToDeleteRows = False
        Me.DataGrid1.AllowUserToOrderColumns = True
        Me.DataGrid1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGrid1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DataGrid1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGrid1.Location = New System.Drawing.Point(6, 350)
        Me.DataGrid1.Margin = New System.Windows.Forms.Padding(4)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.ReadOnly = True
        Me.DataGrid1.RowHeadersWidth = 20
        Me.DataGrid1.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGrid1.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.DataGrid1.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.LightGray
        Me.DataGrid1.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGrid1.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid1.RowTemplate.Height = 18
        Me.DataGrid1.RowTemplate.ReadOnly = True
        Me.DataGrid1.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGrid1.ShowCellErrors = False
        Me.DataGrid1.ShowEditingIcon = False
        Me.DataGrid1.ShowRowErrors = False
        Me.DataGrid1.Size = New System.Drawing.Size(1173, 355)
        Me.DataGrid1.StandardTab = True
        Me.DataGrid1.TabIndex = 55
        Me.DataGrid1.TabStop = False
        Me.DataGrid1.VirtualMode = True
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.White
        Me.Label10.Location = New System.Drawing.Point(-7, 0)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(1260, 24)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "View Bookkeeping"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Description
        '
        Me.Description.AcceptsReturn = True
        Me.Description.BackColor = System.Drawing.SystemColors.Window
        Me.Description.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Description.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Description.Location = New System.Drawing.Point(6, 179)
        Me.Description.Margin = New System.Windows.Forms.Padding(4)
        Me.Description.MaxLength = 60
        Me.Description.Name = "Description"
        Me.Description.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Description.Size = New System.Drawing.Size(383, 20)
        Me.Description.TabIndex = 58
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(8, 290)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(164, 20)
        Me.Label21.Text = "Edit Currency and Euro"
        Me.Controls.Add(Me.Label21)
        '
        'Label28
        '
        Me.Label28.Location = New System.Drawing.Point(178, 290)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(143, 20)
        Me.Label28.Text = "View: Digit B.Items"
        Me.Controls.Add(Me.Label28)
        '
        'Label27
        '
        Me.Label27.Location = New System.Drawing.Point(327, 290)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(206, 20)
        Me.Label27.Text = "Only B.Items Project A---->Z"
        Me.Controls.Add(Me.Label27)
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(539, 290)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(60, 20)
        Me.Label22.Text = "Check"
        Me.Controls.Add(Me.Label22)
        '
        'Label29
        '
        Me.Label29.Location = New System.Drawing.Point(605, 290)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(108, 20)
        Me.Label29.Text = "Fixed exchange"
        Me.Controls.Add(Me.Label29)
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(719, 290)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(60, 20)
        Me.Label15.Text = "Branch"
        Me.Controls.Add(Me.Label15)
        '
        'Option12
        '
        Me.Option12.Location = New System.Drawing.Point(785, 290)
        Me.Option12.Name = "Option12"
        Me.Option12.Size = New System.Drawing.Size(24, 24)
        Me.Option12.Text = ""
        Me.Controls.Add(Me.Option12)
        '
        'Option11
        '
        Me.Option11.Location = New System.Drawing.Point(815, 290)
        Me.Option11.Name = "Option11"
        Me.Option11.Size = New System.Drawing.Size(24, 24)
        Me.Option11.Text = ""
        Me.Controls.Add(Me.Option11)
        '
        'Option10
        '
        Me.Option10.Location = New System.Drawing.Point(845, 290)
        Me.Option10.Name = "Option10"
        Me.Option10.Size = New System.Drawing.Size(24, 24)
        Me.Option10.Text = ""
        Me.Controls.Add(Me.Option10)
        '
        'Check3
        '
        Me.Check3.Location = New System.Drawing.Point(875, 290)
        Me.Check3.Name = "Check3"
        Me.Check3.Size = New System.Drawing.Size(24, 24)
        Me.Check3.Text = ""
        Me.Controls.Add(Me.Check3)
        '
        'DcBItem
        '
        Me.DcBItem.Location = New System.Drawing.Point(905, 290)
        Me.DcBItem.Name = "DcBItem"
        Me.DcBItem.Size = New System.Drawing.Size(220, 24)
        Me.Controls.Add(Me.DcBItem)
        '
        'DCValute
        '
        Me.DCValute.Location = New System.Drawing.Point(8, 320)
        Me.DCValute.Name = "DCValute"
        Me.DCValute.Size = New System.Drawing.Size(220, 24)
        Me.Controls.Add(Me.DCValute)
        '
        'M_Partitadoppia_Extra
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1186, 713)
        Me.Controls.Add(Me.Description)
        Me.Controls.Add(Me.Europrelievi)
        Me.Controls.Add(Me.Eurodepositi)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.Importodepositi)
        Me.Controls.Add(Me.Importoprelievi)
        Me.Controls.Add(Me.DataGrid1)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Ref_Nr)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.DataCombo2)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label14)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "M_Partitadoppia_Extra"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Frame3.ResumeLayout(False)
        Me.Frame3.PerformLayout()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
