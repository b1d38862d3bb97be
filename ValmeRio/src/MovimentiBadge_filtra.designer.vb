Partial Class MovimentiBadge_filtra
    Inherits System.Windows.Forms.Form
    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla tramite l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MovimentiBadge_filtra))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.DataGrid1 = New System.Windows.Forms.DataGridView()
        Me.CommonDialog1Open = New System.Windows.Forms.OpenFileDialog()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Check3 = New System.Windows.Forms.CheckBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.DataContoBadge = New System.Windows.Forms.ComboBox()
        Me.Text1 = New System.Windows.Forms.TextBox()
        Me.Check2 = New System.Windows.Forms.CheckBox()
        Me.Command7 = New System.Windows.Forms.Button()
        Me.Command8 = New System.Windows.Forms.Button()
        Me.DataFine = New System.Windows.Forms.TextBox()
        Me.DataInizio = New System.Windows.Forms.TextBox()
        Me.Check1 = New System.Windows.Forms.CheckBox()
        Me.Europrelievi = New System.Windows.Forms.TextBox()
        Me.Numero = New System.Windows.Forms.TextBox()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Command18 = New System.Windows.Forms.Button()
        Me.s_euro = New System.Windows.Forms.TextBox()
        Me.s_locale = New System.Windows.Forms.TextBox()
        Me.DataCombo1 = New System.Windows.Forms.ComboBox()
        Me.DataCombo2 = New System.Windows.Forms.ComboBox()
        Me.DataCombo3 = New System.Windows.Forms.ComboBox()
        Me.DCValute = New System.Windows.Forms.ComboBox()
        Me.DataCombo4 = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.CheckBox3 = New System.Windows.Forms.CheckBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.DCTipoAnagrafica = New System.Windows.Forms.ComboBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.DataGridSaldi = New System.Windows.Forms.DataGridView()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Check9 = New System.Windows.Forms.CheckBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.CheckBox4 = New System.Windows.Forms.CheckBox()
        Me.DataGridSaldiBiB = New System.Windows.Forms.DataGridView()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.DataGridSaldiBiB1 = New System.Windows.Forms.DataGridView()
        Me.DataGridSaldiCB = New System.Windows.Forms.DataGridView()
        Me.Command24 = New System.Windows.Forms.Button()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.CheckBiB = New System.Windows.Forms.CheckBox()
        Me.Filters = New System.Windows.Forms.TabPage()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridSaldi, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridSaldiBiB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridSaldiBiB1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridSaldiCB, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.Filters.SuspendLayout()
        Me.SuspendLayout()
        '
        'DataGrid1
        '
        Me.DataGrid1.AllowUserToAddRows = False
        Me.DataGrid1.AllowUserToDeleteRows = False
        Me.DataGrid1.AllowUserToOrderColumns = True
        Me.DataGrid1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGrid1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DataGrid1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGrid1.Location = New System.Drawing.Point(4, 224)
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
        Me.DataGrid1.Size = New System.Drawing.Size(1356, 576)
        Me.DataGrid1.StandardTab = True
        Me.DataGrid1.TabIndex = 0
        Me.DataGrid1.TabStop = False
        Me.DataGrid1.VirtualMode = True
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(-71, 0)
        Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(1505, 31)
        Me.Label21.TabIndex = 5
        Me.Label21.Text = "Records for the B.Item - BADGE"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Check3
        '
        Me.Check3.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Check3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check3.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Check3.Location = New System.Drawing.Point(228, 129)
        Me.Check3.Name = "Check3"
        Me.Check3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check3.Size = New System.Drawing.Size(17, 17)
        Me.Check3.TabIndex = 78
        Me.Check3.UseVisualStyleBackColor = False
        '
        'Label37
        '
        Me.Label37.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label37.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label37.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label37.Location = New System.Drawing.Point(7, 129)
        Me.Label37.Name = "Label37"
        Me.Label37.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label37.Size = New System.Drawing.Size(221, 17)
        Me.Label37.TabIndex = 79
        Me.Label37.Text = "View Movement Details"
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
        Me.Command2.Location = New System.Drawing.Point(849, 125)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(100, 57)
        Me.Command2.TabIndex = 77
        Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command2.UseVisualStyleBackColor = False
        '
        'DataContoBadge
        '
        Me.DataContoBadge.FormattingEnabled = True
        Me.DataContoBadge.Location = New System.Drawing.Point(134, 6)
        Me.DataContoBadge.Name = "DataContoBadge"
        Me.DataContoBadge.Size = New System.Drawing.Size(413, 21)
        Me.DataContoBadge.TabIndex = 76
        '
        'Text1
        '
        Me.Text1.AcceptsReturn = True
        Me.Text1.BackColor = System.Drawing.Color.White
        Me.Text1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text1.Location = New System.Drawing.Point(379, 126)
        Me.Text1.Margin = New System.Windows.Forms.Padding(4)
        Me.Text1.MaxLength = 0
        Me.Text1.Name = "Text1"
        Me.Text1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text1.Size = New System.Drawing.Size(305, 20)
        Me.Text1.TabIndex = 67
        Me.Text1.TabStop = False
        '
        'Check2
        '
        Me.Check2.BackColor = System.Drawing.SystemColors.Control
        Me.Check2.Checked = True
        Me.Check2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check2.Location = New System.Drawing.Point(614, 41)
        Me.Check2.Margin = New System.Windows.Forms.Padding(4)
        Me.Check2.Name = "Check2"
        Me.Check2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check2.Size = New System.Drawing.Size(17, 17)
        Me.Check2.TabIndex = 65
        Me.Check2.UseVisualStyleBackColor = False
        '
        'Command7
        '
        Me.Command7.BackColor = System.Drawing.SystemColors.Control
        Me.Command7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command7.Image = CType(resources.GetObject("Command7.Image"), System.Drawing.Image)
        Me.Command7.Location = New System.Drawing.Point(1155, 125)
        Me.Command7.Margin = New System.Windows.Forms.Padding(4)
        Me.Command7.Name = "Command7"
        Me.Command7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command7.Size = New System.Drawing.Size(100, 56)
        Me.Command7.TabIndex = 64
        Me.Command7.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command7.UseVisualStyleBackColor = False
        '
        'Command8
        '
        Me.Command8.BackColor = System.Drawing.SystemColors.Control
        Me.Command8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command8.Image = CType(resources.GetObject("Command8.Image"), System.Drawing.Image)
        Me.Command8.Location = New System.Drawing.Point(951, 125)
        Me.Command8.Margin = New System.Windows.Forms.Padding(4)
        Me.Command8.Name = "Command8"
        Me.Command8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command8.Size = New System.Drawing.Size(100, 57)
        Me.Command8.TabIndex = 63
        Me.Command8.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command8.UseVisualStyleBackColor = False
        '
        'DataFine
        '
        Me.DataFine.AcceptsReturn = True
        Me.DataFine.BackColor = System.Drawing.Color.White
        Me.DataFine.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataFine.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataFine.Location = New System.Drawing.Point(179, 20)
        Me.DataFine.Margin = New System.Windows.Forms.Padding(4)
        Me.DataFine.MaxLength = 0
        Me.DataFine.Name = "DataFine"
        Me.DataFine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataFine.Size = New System.Drawing.Size(96, 20)
        Me.DataFine.TabIndex = 62
        Me.DataFine.TabStop = False
        Me.DataFine.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DataInizio
        '
        Me.DataInizio.AcceptsReturn = True
        Me.DataInizio.BackColor = System.Drawing.Color.White
        Me.DataInizio.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataInizio.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataInizio.Location = New System.Drawing.Point(81, 20)
        Me.DataInizio.Margin = New System.Windows.Forms.Padding(4)
        Me.DataInizio.MaxLength = 0
        Me.DataInizio.Name = "DataInizio"
        Me.DataInizio.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataInizio.Size = New System.Drawing.Size(96, 20)
        Me.DataInizio.TabIndex = 61
        Me.DataInizio.TabStop = False
        Me.DataInizio.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Check1
        '
        Me.Check1.BackColor = System.Drawing.SystemColors.Control
        Me.Check1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check1.Location = New System.Drawing.Point(614, 60)
        Me.Check1.Margin = New System.Windows.Forms.Padding(4)
        Me.Check1.Name = "Check1"
        Me.Check1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check1.Size = New System.Drawing.Size(17, 17)
        Me.Check1.TabIndex = 60
        Me.Check1.UseVisualStyleBackColor = False
        '
        'Europrelievi
        '
        Me.Europrelievi.AcceptsReturn = True
        Me.Europrelievi.BackColor = System.Drawing.Color.White
        Me.Europrelievi.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Europrelievi.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Europrelievi.Location = New System.Drawing.Point(134, 125)
        Me.Europrelievi.Margin = New System.Windows.Forms.Padding(4)
        Me.Europrelievi.MaxLength = 0
        Me.Europrelievi.Name = "Europrelievi"
        Me.Europrelievi.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Europrelievi.Size = New System.Drawing.Size(128, 20)
        Me.Europrelievi.TabIndex = 57
        Me.Europrelievi.TabStop = False
        Me.Europrelievi.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Numero
        '
        Me.Numero.AcceptsReturn = True
        Me.Numero.BackColor = System.Drawing.Color.Red
        Me.Numero.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Numero.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Numero.Location = New System.Drawing.Point(1198, 37)
        Me.Numero.Margin = New System.Windows.Forms.Padding(4)
        Me.Numero.MaxLength = 0
        Me.Numero.Name = "Numero"
        Me.Numero.ReadOnly = True
        Me.Numero.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Numero.Size = New System.Drawing.Size(27, 20)
        Me.Numero.TabIndex = 56
        Me.Numero.TabStop = False
        Me.Numero.Visible = False
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
        Me.Command1.Location = New System.Drawing.Point(1053, 125)
        Me.Command1.Margin = New System.Windows.Forms.Padding(4)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(100, 57)
        Me.Command1.TabIndex = 47
        Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command1.UseVisualStyleBackColor = False
        '
        'Command18
        '
        Me.Command18.BackColor = System.Drawing.SystemColors.Control
        Me.Command18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command18.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command18.Image = CType(resources.GetObject("Command18.Image"), System.Drawing.Image)
        Me.Command18.Location = New System.Drawing.Point(1257, 126)
        Me.Command18.Margin = New System.Windows.Forms.Padding(4)
        Me.Command18.Name = "Command18"
        Me.Command18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command18.Size = New System.Drawing.Size(100, 56)
        Me.Command18.TabIndex = 46
        Me.Command18.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command18.UseVisualStyleBackColor = False
        '
        's_euro
        '
        Me.s_euro.AcceptsReturn = True
        Me.s_euro.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.s_euro.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.s_euro.ForeColor = System.Drawing.SystemColors.WindowText
        Me.s_euro.Location = New System.Drawing.Point(1108, 190)
        Me.s_euro.Margin = New System.Windows.Forms.Padding(4)
        Me.s_euro.MaxLength = 0
        Me.s_euro.Name = "s_euro"
        Me.s_euro.ReadOnly = True
        Me.s_euro.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.s_euro.Size = New System.Drawing.Size(127, 20)
        Me.s_euro.TabIndex = 45
        Me.s_euro.TabStop = False
        Me.s_euro.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        's_locale
        '
        Me.s_locale.AcceptsReturn = True
        Me.s_locale.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.s_locale.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.s_locale.ForeColor = System.Drawing.SystemColors.WindowText
        Me.s_locale.Location = New System.Drawing.Point(980, 190)
        Me.s_locale.Margin = New System.Windows.Forms.Padding(4)
        Me.s_locale.MaxLength = 0
        Me.s_locale.Name = "s_locale"
        Me.s_locale.ReadOnly = True
        Me.s_locale.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.s_locale.Size = New System.Drawing.Size(128, 20)
        Me.s_locale.TabIndex = 44
        Me.s_locale.TabStop = False
        Me.s_locale.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DataCombo1
        '
        Me.DataCombo1.FormattingEnabled = True
        Me.DataCombo1.Location = New System.Drawing.Point(134, 78)
        Me.DataCombo1.Margin = New System.Windows.Forms.Padding(4)
        Me.DataCombo1.Name = "DataCombo1"
        Me.DataCombo1.Size = New System.Drawing.Size(430, 21)
        Me.DataCombo1.TabIndex = 51
        '
        'DataCombo2
        '
        Me.DataCombo2.FormattingEnabled = True
        Me.DataCombo2.Location = New System.Drawing.Point(134, 102)
        Me.DataCombo2.Margin = New System.Windows.Forms.Padding(4)
        Me.DataCombo2.Name = "DataCombo2"
        Me.DataCombo2.Size = New System.Drawing.Size(185, 21)
        Me.DataCombo2.TabIndex = 52
        '
        'DataCombo3
        '
        Me.DataCombo3.FormattingEnabled = True
        Me.DataCombo3.Location = New System.Drawing.Point(134, 54)
        Me.DataCombo3.Margin = New System.Windows.Forms.Padding(4)
        Me.DataCombo3.Name = "DataCombo3"
        Me.DataCombo3.Size = New System.Drawing.Size(309, 21)
        Me.DataCombo3.TabIndex = 70
        '
        'DCValute
        '
        Me.DCValute.FormattingEnabled = True
        Me.DCValute.Location = New System.Drawing.Point(761, 126)
        Me.DCValute.Margin = New System.Windows.Forms.Padding(4)
        Me.DCValute.Name = "DCValute"
        Me.DCValute.Size = New System.Drawing.Size(65, 21)
        Me.DCValute.TabIndex = 72
        '
        'DataCombo4
        '
        Me.DataCombo4.FormattingEnabled = True
        Me.DataCombo4.Location = New System.Drawing.Point(379, 102)
        Me.DataCombo4.Margin = New System.Windows.Forms.Padding(4)
        Me.DataCombo4.Name = "DataCombo4"
        Me.DataCombo4.Size = New System.Drawing.Size(185, 21)
        Me.DataCombo4.TabIndex = 74
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(327, 104)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(55, 21)
        Me.Label10.TabIndex = 75
        Me.Label10.Text = "Field"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label12.Location = New System.Drawing.Point(692, 127)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(61, 21)
        Me.Label12.TabIndex = 73
        Me.Label12.Text = "Curr"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(11, 56)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(106, 21)
        Me.Label3.TabIndex = 71
        Me.Label3.Text = "BADGE"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(11, 8)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(106, 21)
        Me.Label2.TabIndex = 69
        Me.Label2.Text = "Account"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(289, 127)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(82, 21)
        Me.Label11.TabIndex = 68
        Me.Label11.Text = "String"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(392, 39)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(216, 21)
        Me.Label7.TabIndex = 66
        Me.Label7.Text = "Use Summary Date"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(392, 58)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(216, 21)
        Me.Label9.TabIndex = 59
        Me.Label9.Text = "BADGE Empty"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(11, 127)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(106, 21)
        Me.Label1.TabIndex = 55
        Me.Label1.Text = "Find amount"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(7, 21)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(87, 21)
        Me.Label6.TabIndex = 48
        Me.Label6.Text = "Date"
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.SystemColors.Control
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label15.Location = New System.Drawing.Point(11, 80)
        Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(106, 21)
        Me.Label15.TabIndex = 50
        Me.Label15.Text = "Project"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label22
        '
        Me.Label22.BackColor = System.Drawing.SystemColors.Control
        Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label22.Location = New System.Drawing.Point(11, 104)
        Me.Label22.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label22.Size = New System.Drawing.Size(106, 21)
        Me.Label22.TabIndex = 49
        Me.Label22.Text = "Branch"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(848, 190)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(124, 21)
        Me.Label5.TabIndex = 43
        Me.Label5.Text = "Balances"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CheckBox1
        '
        Me.CheckBox1.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.CheckBox1.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckBox1.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.CheckBox1.Location = New System.Drawing.Point(228, 95)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckBox1.Size = New System.Drawing.Size(17, 17)
        Me.CheckBox1.TabIndex = 80
        Me.CheckBox1.UseVisualStyleBackColor = False
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label4.Location = New System.Drawing.Point(7, 95)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(221, 17)
        Me.Label4.TabIndex = 81
        Me.Label4.Text = "Balances  B.Items and Projects"
        '
        'CheckBox2
        '
        Me.CheckBox2.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.CheckBox2.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckBox2.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.CheckBox2.Location = New System.Drawing.Point(228, 61)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckBox2.Size = New System.Drawing.Size(17, 17)
        Me.CheckBox2.TabIndex = 82
        Me.CheckBox2.UseVisualStyleBackColor = False
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label13.Location = New System.Drawing.Point(7, 61)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(221, 17)
        Me.Label13.TabIndex = 83
        Me.Label13.Text = "View BADGE Balances"
        '
        'CheckBox3
        '
        Me.CheckBox3.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.CheckBox3.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckBox3.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.CheckBox3.Location = New System.Drawing.Point(228, 79)
        Me.CheckBox3.Name = "CheckBox3"
        Me.CheckBox3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckBox3.Size = New System.Drawing.Size(17, 17)
        Me.CheckBox3.TabIndex = 84
        Me.CheckBox3.UseVisualStyleBackColor = False
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label14.Location = New System.Drawing.Point(7, 79)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(221, 17)
        Me.Label14.TabIndex = 85
        Me.Label14.Text = "Balances  BADGE and Type Anagr. "
        '
        'DCTipoAnagrafica
        '
        Me.DCTipoAnagrafica.FormattingEnabled = True
        Me.DCTipoAnagrafica.Location = New System.Drawing.Point(134, 30)
        Me.DCTipoAnagrafica.Name = "DCTipoAnagrafica"
        Me.DCTipoAnagrafica.Size = New System.Drawing.Size(177, 21)
        Me.DCTipoAnagrafica.TabIndex = 86
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label16.Location = New System.Drawing.Point(11, 34)
        Me.Label16.Name = "Label16"
        Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label16.Size = New System.Drawing.Size(106, 17)
        Me.Label16.TabIndex = 87
        Me.Label16.Text = "Kind Deb/Creditor"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DataGridSaldi
        '
        Me.DataGridSaldi.AllowUserToAddRows = False
        Me.DataGridSaldi.AllowUserToDeleteRows = False
        Me.DataGridSaldi.AllowUserToOrderColumns = True
        Me.DataGridSaldi.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGridSaldi.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DataGridSaldi.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridSaldi.Location = New System.Drawing.Point(4, 224)
        Me.DataGridSaldi.Margin = New System.Windows.Forms.Padding(4)
        Me.DataGridSaldi.Name = "DataGridSaldi"
        Me.DataGridSaldi.ReadOnly = True
        Me.DataGridSaldi.RowHeadersWidth = 20
        Me.DataGridSaldi.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGridSaldi.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.DataGridSaldi.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.LightGray
        Me.DataGridSaldi.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGridSaldi.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridSaldi.RowTemplate.Height = 16
        Me.DataGridSaldi.RowTemplate.ReadOnly = True
        Me.DataGridSaldi.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridSaldi.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridSaldi.ShowCellErrors = False
        Me.DataGridSaldi.ShowEditingIcon = False
        Me.DataGridSaldi.ShowRowErrors = False
        Me.DataGridSaldi.Size = New System.Drawing.Size(978, 576)
        Me.DataGridSaldi.StandardTab = True
        Me.DataGridSaldi.TabIndex = 89
        Me.DataGridSaldi.TabStop = False
        Me.DataGridSaldi.VirtualMode = True
        '
        'Label32
        '
        Me.Label32.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label32.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label32.ForeColor = System.Drawing.Color.White
        Me.Label32.Location = New System.Drawing.Point(245, 61)
        Me.Label32.Name = "Label32"
        Me.Label32.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label32.Size = New System.Drawing.Size(106, 17)
        Me.Label32.TabIndex = 91
        Me.Label32.Text = "Balance <> 0"
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Check9
        '
        Me.Check9.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Check9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check9.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Check9.Location = New System.Drawing.Point(351, 61)
        Me.Check9.Name = "Check9"
        Me.Check9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check9.Size = New System.Drawing.Size(17, 17)
        Me.Check9.TabIndex = 90
        Me.Check9.UseVisualStyleBackColor = False
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.SystemColors.Control
        Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label17.Location = New System.Drawing.Point(392, 22)
        Me.Label17.Name = "Label17"
        Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label17.Size = New System.Drawing.Size(216, 17)
        Me.Label17.TabIndex = 93
        Me.Label17.Text = "Exclude Closures"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CheckBox4
        '
        Me.CheckBox4.BackColor = System.Drawing.SystemColors.Control
        Me.CheckBox4.Checked = True
        Me.CheckBox4.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox4.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckBox4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckBox4.Location = New System.Drawing.Point(614, 22)
        Me.CheckBox4.Name = "CheckBox4"
        Me.CheckBox4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckBox4.Size = New System.Drawing.Size(17, 17)
        Me.CheckBox4.TabIndex = 92
        Me.CheckBox4.UseVisualStyleBackColor = False
        '
        'DataGridSaldiBiB
        '
        Me.DataGridSaldiBiB.AllowUserToAddRows = False
        Me.DataGridSaldiBiB.AllowUserToDeleteRows = False
        Me.DataGridSaldiBiB.AllowUserToOrderColumns = True
        Me.DataGridSaldiBiB.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGridSaldiBiB.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DataGridSaldiBiB.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridSaldiBiB.Location = New System.Drawing.Point(4, 224)
        Me.DataGridSaldiBiB.Name = "DataGridSaldiBiB"
        Me.DataGridSaldiBiB.ReadOnly = True
        Me.DataGridSaldiBiB.RowHeadersWidth = 20
        Me.DataGridSaldiBiB.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGridSaldiBiB.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.DataGridSaldiBiB.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.LightGray
        Me.DataGridSaldiBiB.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGridSaldiBiB.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridSaldiBiB.RowTemplate.Height = 16
        Me.DataGridSaldiBiB.RowTemplate.ReadOnly = True
        Me.DataGridSaldiBiB.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridSaldiBiB.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridSaldiBiB.ShowCellErrors = False
        Me.DataGridSaldiBiB.ShowEditingIcon = False
        Me.DataGridSaldiBiB.ShowRowErrors = False
        Me.DataGridSaldiBiB.Size = New System.Drawing.Size(858, 576)
        Me.DataGridSaldiBiB.StandardTab = True
        Me.DataGridSaldiBiB.TabIndex = 94
        Me.DataGridSaldiBiB.TabStop = False
        Me.DataGridSaldiBiB.VirtualMode = True
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label18.ForeColor = System.Drawing.Color.White
        Me.Label18.Location = New System.Drawing.Point(7, 112)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(221, 17)
        Me.Label18.TabIndex = 96
        Me.Label18.Text = "B.Items Balances"
        '
        'DataGridSaldiBiB1
        '
        Me.DataGridSaldiBiB1.AllowUserToAddRows = False
        Me.DataGridSaldiBiB1.AllowUserToDeleteRows = False
        Me.DataGridSaldiBiB1.AllowUserToOrderColumns = True
        Me.DataGridSaldiBiB1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGridSaldiBiB1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DataGridSaldiBiB1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridSaldiBiB1.Location = New System.Drawing.Point(4, 224)
        Me.DataGridSaldiBiB1.Name = "DataGridSaldiBiB1"
        Me.DataGridSaldiBiB1.ReadOnly = True
        Me.DataGridSaldiBiB1.RowHeadersWidth = 20
        Me.DataGridSaldiBiB1.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGridSaldiBiB1.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.DataGridSaldiBiB1.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.LightGray
        Me.DataGridSaldiBiB1.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGridSaldiBiB1.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridSaldiBiB1.RowTemplate.Height = 16
        Me.DataGridSaldiBiB1.RowTemplate.ReadOnly = True
        Me.DataGridSaldiBiB1.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridSaldiBiB1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridSaldiBiB1.ShowCellErrors = False
        Me.DataGridSaldiBiB1.ShowEditingIcon = False
        Me.DataGridSaldiBiB1.ShowRowErrors = False
        Me.DataGridSaldiBiB1.Size = New System.Drawing.Size(598, 576)
        Me.DataGridSaldiBiB1.StandardTab = True
        Me.DataGridSaldiBiB1.TabIndex = 97
        Me.DataGridSaldiBiB1.TabStop = False
        Me.DataGridSaldiBiB1.VirtualMode = True
        '
        'DataGridSaldiCB
        '
        Me.DataGridSaldiCB.AllowUserToAddRows = False
        Me.DataGridSaldiCB.AllowUserToDeleteRows = False
        Me.DataGridSaldiCB.AllowUserToOrderColumns = True
        Me.DataGridSaldiCB.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.DataGridSaldiCB.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DataGridSaldiCB.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridSaldiCB.Location = New System.Drawing.Point(4, 224)
        Me.DataGridSaldiCB.Margin = New System.Windows.Forms.Padding(4)
        Me.DataGridSaldiCB.Name = "DataGridSaldiCB"
        Me.DataGridSaldiCB.ReadOnly = True
        Me.DataGridSaldiCB.RowHeadersWidth = 20
        Me.DataGridSaldiCB.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.DataGridSaldiCB.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.DataGridSaldiCB.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.LightGray
        Me.DataGridSaldiCB.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGridSaldiCB.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridSaldiCB.RowTemplate.Height = 16
        Me.DataGridSaldiCB.RowTemplate.ReadOnly = True
        Me.DataGridSaldiCB.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridSaldiCB.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridSaldiCB.ShowCellErrors = False
        Me.DataGridSaldiCB.ShowEditingIcon = False
        Me.DataGridSaldiCB.ShowRowErrors = False
        Me.DataGridSaldiCB.Size = New System.Drawing.Size(978, 576)
        Me.DataGridSaldiCB.StandardTab = True
        Me.DataGridSaldiCB.TabIndex = 98
        Me.DataGridSaldiCB.TabStop = False
        Me.DataGridSaldiCB.VirtualMode = True
        '
        'Command24
        '
        Me.Command24.BackColor = System.Drawing.SystemColors.Control
        Me.Command24.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command24.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command24.Image = CType(resources.GetObject("Command24.Image"), System.Drawing.Image)
        Me.Command24.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command24.Location = New System.Drawing.Point(846, 59)
        Me.Command24.Margin = New System.Windows.Forms.Padding(4)
        Me.Command24.Name = "Command24"
        Me.Command24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command24.Size = New System.Drawing.Size(243, 57)
        Me.Command24.TabIndex = 99
        Me.Command24.Text = "Reconciles costs BADGE - Cost Effective"
        Me.Command24.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command24.UseVisualStyleBackColor = False
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.Filters)
        Me.TabControl1.Location = New System.Drawing.Point(4, 34)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(839, 183)
        Me.TabControl1.TabIndex = 100
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.CheckBiB)
        Me.TabPage1.Controls.Add(Me.Check3)
        Me.TabPage1.Controls.Add(Me.CheckBox1)
        Me.TabPage1.Controls.Add(Me.CheckBox2)
        Me.TabPage1.Controls.Add(Me.CheckBox3)
        Me.TabPage1.Controls.Add(Me.Label37)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.Label32)
        Me.TabPage1.Controls.Add(Me.Check9)
        Me.TabPage1.Controls.Add(Me.Label17)
        Me.TabPage1.Controls.Add(Me.CheckBox4)
        Me.TabPage1.Controls.Add(Me.Check2)
        Me.TabPage1.Controls.Add(Me.Check1)
        Me.TabPage1.Controls.Add(Me.Label18)
        Me.TabPage1.Controls.Add(Me.Label13)
        Me.TabPage1.Controls.Add(Me.Label14)
        Me.TabPage1.Controls.Add(Me.DataInizio)
        Me.TabPage1.Controls.Add(Me.Label6)
        Me.TabPage1.Controls.Add(Me.DataFine)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.Label9)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(831, 157)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Date and Flags"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'CheckBiB
        '
        Me.CheckBiB.BackColor = System.Drawing.SystemColors.ActiveCaption
        Me.CheckBiB.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckBiB.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.CheckBiB.Location = New System.Drawing.Point(228, 112)
        Me.CheckBiB.Name = "CheckBiB"
        Me.CheckBiB.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckBiB.Size = New System.Drawing.Size(17, 17)
        Me.CheckBiB.TabIndex = 97
        Me.CheckBiB.UseVisualStyleBackColor = False
        '
        'Filters
        '
        Me.Filters.Controls.Add(Me.DataContoBadge)
        Me.Filters.Controls.Add(Me.Label2)
        Me.Filters.Controls.Add(Me.DCTipoAnagrafica)
        Me.Filters.Controls.Add(Me.Label16)
        Me.Filters.Controls.Add(Me.Text1)
        Me.Filters.Controls.Add(Me.DataCombo3)
        Me.Filters.Controls.Add(Me.Label3)
        Me.Filters.Controls.Add(Me.DataCombo4)
        Me.Filters.Controls.Add(Me.Label22)
        Me.Filters.Controls.Add(Me.Europrelievi)
        Me.Filters.Controls.Add(Me.Label15)
        Me.Filters.Controls.Add(Me.Label1)
        Me.Filters.Controls.Add(Me.Label12)
        Me.Filters.Controls.Add(Me.Label10)
        Me.Filters.Controls.Add(Me.Label11)
        Me.Filters.Controls.Add(Me.DCValute)
        Me.Filters.Controls.Add(Me.DataCombo2)
        Me.Filters.Controls.Add(Me.DataCombo1)
        Me.Filters.ForeColor = System.Drawing.SystemColors.HotTrack
        Me.Filters.Location = New System.Drawing.Point(4, 22)
        Me.Filters.Name = "Filters"
        Me.Filters.Padding = New System.Windows.Forms.Padding(3)
        Me.Filters.Size = New System.Drawing.Size(831, 157)
        Me.Filters.TabIndex = 1
        Me.Filters.Text = "Filters"
        Me.Filters.UseVisualStyleBackColor = True
        '
        'MovimentiBadge_filtra
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1363, 806)
        Me.Controls.Add(Me.s_euro)
        Me.Controls.Add(Me.s_locale)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Command24)
        Me.Controls.Add(Me.Command2)
        Me.Controls.Add(Me.Command7)
        Me.Controls.Add(Me.Command8)
        Me.Controls.Add(Me.Numero)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.Command18)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.DataGridSaldiBiB1)
        Me.Controls.Add(Me.DataGridSaldiCB)
        Me.Controls.Add(Me.DataGrid1)
        Me.Controls.Add(Me.DataGridSaldiBiB)
        Me.Controls.Add(Me.DataGridSaldi)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "MovimentiBadge_filtra"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridSaldi, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridSaldiBiB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridSaldiBiB1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridSaldiCB, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.Filters.ResumeLayout(False)
        Me.Filters.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
