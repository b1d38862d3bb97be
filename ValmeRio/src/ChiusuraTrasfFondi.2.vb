' Sets up the window for closing sent fund transfers. InitializeComponent builds the date and
' description boxes, the read-only totals, a progress bar, the combos and a read-only virtual-mode
' grid. On load, the form fills the branch and project combos from the database and resets
' C_Progetto and C_Sede to 0. It then drops and recreates a per-workstation work table and checks
' both transitory accounts, closing early if either is missing. Resize keeps the grid and title
' band fitted to the window, and closing calls Back_Form.
Partial Friend Class ChiusuraTrasfFondi
    Inherits System.Windows.Forms.Form

#Region "Codice generato da Progettazione Windows Form "
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ChiusuraTrasfFondi))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.Command7C_Trasf = New System.Windows.Forms.Button()
        Me.Nr_RecordC_Trasf = New System.Windows.Forms.TextBox()
        Me.DescrizioneC_Trasf = New System.Windows.Forms.TextBox()
        Me.ComboLingua = New System.Windows.Forms.ComboBox()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Command2C_Trasf = New System.Windows.Forms.Button()
        Me.BalanceC_Trasf = New System.Windows.Forms.TextBox()
        Me.TDareC_Trasf = New System.Windows.Forms.TextBox()
        Me.TAvereC_Trasf = New System.Windows.Forms.TextBox()
        Me.DataTransazione = New System.Windows.Forms.TextBox()
        Me.DataFine = New System.Windows.Forms.TextBox()
        Me.righe = New System.Data.DataTable()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.DcProgettoL = New System.Windows.Forms.ComboBox()
        Me.DataGridC_Trasf = New System.Windows.Forms.DataGridView()
        Me.DcSedi = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.CommonDialog1Print = New System.Windows.Forms.PrintDialog()
        Me.CommonDialog1Color = New System.Windows.Forms.ColorDialog()
        Me.CommonDialog1Font = New System.Windows.Forms.FontDialog()
        Me.CommonDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.PrintDgBotton = New System.Windows.Forms.Button()
        CType(Me.righe, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridC_Trasf, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Command7C_Trasf
        '
        Me.Command7C_Trasf.BackColor = System.Drawing.SystemColors.Control
        Me.Command7C_Trasf.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command7C_Trasf.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command7C_Trasf.Location = New System.Drawing.Point(487, 106)
        Me.Command7C_Trasf.Name = "Command7C_Trasf"
        Me.Command7C_Trasf.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command7C_Trasf.Size = New System.Drawing.Size(83, 49)
        Me.Command7C_Trasf.TabIndex = 15
        Me.Command7C_Trasf.TabStop = False
        Me.Command7C_Trasf.Text = "Close Funds Transf."
        Me.ToolTip1.SetToolTip(Me.Command7C_Trasf, "Giroconta  Valute disp. a  F.di assegnati")
        Me.Command7C_Trasf.UseVisualStyleBackColor = False
        '
        'Nr_RecordC_Trasf
        '
        Me.Nr_RecordC_Trasf.AcceptsReturn = True
        Me.Nr_RecordC_Trasf.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Nr_RecordC_Trasf.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Nr_RecordC_Trasf.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Nr_RecordC_Trasf.Location = New System.Drawing.Point(518, 58)
        Me.Nr_RecordC_Trasf.MaxLength = 0
        Me.Nr_RecordC_Trasf.Name = "Nr_RecordC_Trasf"
        Me.Nr_RecordC_Trasf.ReadOnly = True
        Me.Nr_RecordC_Trasf.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Nr_RecordC_Trasf.Size = New System.Drawing.Size(97, 20)
        Me.Nr_RecordC_Trasf.TabIndex = 20
        Me.Nr_RecordC_Trasf.TabStop = False
        '
        'DescrizioneC_Trasf
        '
        Me.DescrizioneC_Trasf.AcceptsReturn = True
        Me.DescrizioneC_Trasf.BackColor = System.Drawing.Color.White
        Me.DescrizioneC_Trasf.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DescrizioneC_Trasf.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DescrizioneC_Trasf.Location = New System.Drawing.Point(90, 55)
        Me.DescrizioneC_Trasf.MaxLength = 60
        Me.DescrizioneC_Trasf.Name = "DescrizioneC_Trasf"
        Me.DescrizioneC_Trasf.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DescrizioneC_Trasf.Size = New System.Drawing.Size(332, 20)
        Me.DescrizioneC_Trasf.TabIndex = 19
        Me.DescrizioneC_Trasf.Text = "Closing Project"
        '
        'ComboLingua
        '
        Me.ComboLingua.BackColor = System.Drawing.SystemColors.Window
        Me.ComboLingua.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComboLingua.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ComboLingua.Location = New System.Drawing.Point(0, 0)
        Me.ComboLingua.Name = "ComboLingua"
        Me.ComboLingua.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboLingua.Size = New System.Drawing.Size(41, 21)
        Me.ComboLingua.TabIndex = 18
        Me.ComboLingua.Text = "IT"
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
        Me.Command4.Location = New System.Drawing.Point(571, 106)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(83, 49)
        Me.Command4.TabIndex = 17
        Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command4.UseVisualStyleBackColor = False
        '
        'Command2C_Trasf
        '
        Me.Command2C_Trasf.BackColor = System.Drawing.SystemColors.Control
        Me.Command2C_Trasf.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2C_Trasf.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2C_Trasf.Image = CType(resources.GetObject("Command2C_Trasf.Image"), System.Drawing.Image)
        Me.Command2C_Trasf.Location = New System.Drawing.Point(403, 106)
        Me.Command2C_Trasf.Name = "Command2C_Trasf"
        Me.Command2C_Trasf.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2C_Trasf.Size = New System.Drawing.Size(83, 49)
        Me.Command2C_Trasf.TabIndex = 16
        Me.Command2C_Trasf.TabStop = False
        Me.Command2C_Trasf.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command2C_Trasf.UseVisualStyleBackColor = False
        '
        'BalanceC_Trasf
        '
        Me.BalanceC_Trasf.AcceptsReturn = True
        Me.BalanceC_Trasf.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BalanceC_Trasf.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BalanceC_Trasf.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BalanceC_Trasf.Location = New System.Drawing.Point(214, 135)
        Me.BalanceC_Trasf.MaxLength = 0
        Me.BalanceC_Trasf.Name = "BalanceC_Trasf"
        Me.BalanceC_Trasf.ReadOnly = True
        Me.BalanceC_Trasf.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BalanceC_Trasf.Size = New System.Drawing.Size(97, 20)
        Me.BalanceC_Trasf.TabIndex = 12
        Me.BalanceC_Trasf.TabStop = False
        Me.BalanceC_Trasf.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TDareC_Trasf
        '
        Me.TDareC_Trasf.AcceptsReturn = True
        Me.TDareC_Trasf.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TDareC_Trasf.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TDareC_Trasf.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TDareC_Trasf.Location = New System.Drawing.Point(6, 135)
        Me.TDareC_Trasf.MaxLength = 0
        Me.TDareC_Trasf.Name = "TDareC_Trasf"
        Me.TDareC_Trasf.ReadOnly = True
        Me.TDareC_Trasf.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TDareC_Trasf.Size = New System.Drawing.Size(97, 20)
        Me.TDareC_Trasf.TabIndex = 10
        Me.TDareC_Trasf.TabStop = False
        Me.TDareC_Trasf.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TAvereC_Trasf
        '
        Me.TAvereC_Trasf.AcceptsReturn = True
        Me.TAvereC_Trasf.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TAvereC_Trasf.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TAvereC_Trasf.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TAvereC_Trasf.Location = New System.Drawing.Point(112, 135)
        Me.TAvereC_Trasf.MaxLength = 0
        Me.TAvereC_Trasf.Name = "TAvereC_Trasf"
        Me.TAvereC_Trasf.ReadOnly = True
        Me.TAvereC_Trasf.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TAvereC_Trasf.Size = New System.Drawing.Size(97, 20)
        Me.TAvereC_Trasf.TabIndex = 8
        Me.TAvereC_Trasf.TabStop = False
        Me.TAvereC_Trasf.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DataTransazione
        '
        Me.DataTransazione.AcceptsReturn = True
        Me.DataTransazione.BackColor = System.Drawing.SystemColors.Window
        Me.DataTransazione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataTransazione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataTransazione.Location = New System.Drawing.Point(326, 33)
        Me.DataTransazione.MaxLength = 0
        Me.DataTransazione.Name = "DataTransazione"
        Me.DataTransazione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataTransazione.Size = New System.Drawing.Size(73, 20)
        Me.DataTransazione.TabIndex = 1
        Me.DataTransazione.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'DataFine
        '
        Me.DataFine.AcceptsReturn = True
        Me.DataFine.BackColor = System.Drawing.SystemColors.Window
        Me.DataFine.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataFine.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataFine.Location = New System.Drawing.Point(90, 33)
        Me.DataFine.MaxLength = 0
        Me.DataFine.Name = "DataFine"
        Me.DataFine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataFine.Size = New System.Drawing.Size(73, 20)
        Me.DataFine.TabIndex = 0
        Me.DataFine.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(7, 158)
        Me.ProgressBar1.Maximum = 10000
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(653, 9)
        Me.ProgressBar1.TabIndex = 6
        '
        'DcProgettoL
        '
        Me.DcProgettoL.FormattingEnabled = True
        Me.DcProgettoL.Location = New System.Drawing.Point(90, 77)
        Me.DcProgettoL.Name = "DcProgettoL"
        Me.DcProgettoL.Size = New System.Drawing.Size(332, 21)
        Me.DcProgettoL.TabIndex = 2
        '
        'DataGridC_Trasf
        '
        Me.DataGridC_Trasf.AllowUserToAddRows = False
        Me.DataGridC_Trasf.AllowUserToDeleteRows = False
        Me.DataGridC_Trasf.AllowUserToOrderColumns = True
        Me.DataGridC_Trasf.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGridC_Trasf.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DataGridC_Trasf.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGridC_Trasf.Location = New System.Drawing.Point(0, 173)
        Me.DataGridC_Trasf.Name = "DataGridC_Trasf"
        Me.DataGridC_Trasf.ReadOnly = True
        Me.DataGridC_Trasf.RowHeadersWidth = 20
        Me.DataGridC_Trasf.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGridC_Trasf.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.DataGridC_Trasf.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.LightGray
        Me.DataGridC_Trasf.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGridC_Trasf.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridC_Trasf.RowTemplate.Height = 18
        Me.DataGridC_Trasf.RowTemplate.ReadOnly = True
        Me.DataGridC_Trasf.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridC_Trasf.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridC_Trasf.ShowCellErrors = False
        Me.DataGridC_Trasf.ShowEditingIcon = False
        Me.DataGridC_Trasf.ShowRowErrors = False
        Me.DataGridC_Trasf.Size = New System.Drawing.Size(660, 364)
        Me.DataGridC_Trasf.StandardTab = True
        Me.DataGridC_Trasf.TabIndex = 14
        Me.DataGridC_Trasf.TabStop = False
        Me.DataGridC_Trasf.VirtualMode = True
        '
        'DcSedi
        '
        Me.DcSedi.FormattingEnabled = True
        Me.DcSedi.Location = New System.Drawing.Point(470, 80)
        Me.DcSedi.Name = "DcSedi"
        Me.DcSedi.Size = New System.Drawing.Size(185, 21)
        Me.DcSedi.TabIndex = 23
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(428, 84)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(57, 17)
        Me.Label5.TabIndex = 24
        Me.Label5.Text = "Branch"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(4, 36)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(41, 17)
        Me.Label7.TabIndex = 22
        Me.Label7.Text = "Date"
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(486, 36)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(169, 17)
        Me.Label9.TabIndex = 21
        Me.Label9.Text = "Last Rcd. Number"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(214, 118)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(97, 17)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "Balance"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(6, 118)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(97, 17)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "Sent"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(112, 118)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(97, 17)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "Received"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(3, 58)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(81, 17)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Description"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(196, 36)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(133, 17)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Record Date"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(3, 81)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(81, 17)
        Me.Label10.TabIndex = 4
        Me.Label10.Text = "Project"
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(-178, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(1017, 28)
        Me.Label21.TabIndex = 3
        Me.Label21.Text = "Closure Funds Sent"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PrintDgBotton
        '
        Me.PrintDgBotton.BackColor = System.Drawing.SystemColors.Control
        Me.PrintDgBotton.Cursor = System.Windows.Forms.Cursors.Default
        Me.PrintDgBotton.ForeColor = System.Drawing.SystemColors.ControlText
        Me.PrintDgBotton.Image = CType(resources.GetObject("PrintDgBotton.Image"), System.Drawing.Image)
        Me.PrintDgBotton.Location = New System.Drawing.Point(319, 106)
        Me.PrintDgBotton.Margin = New System.Windows.Forms.Padding(2)
        Me.PrintDgBotton.Name = "PrintDgBotton"
        Me.PrintDgBotton.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PrintDgBotton.Size = New System.Drawing.Size(83, 49)
        Me.PrintDgBotton.TabIndex = 93
        Me.PrintDgBotton.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.PrintDgBotton.UseVisualStyleBackColor = False
        '
        'ChiusuraTrasfFondi
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(661, 543)
        Me.Controls.Add(Me.PrintDgBotton)
        Me.Controls.Add(Me.Nr_RecordC_Trasf)
        Me.Controls.Add(Me.DescrizioneC_Trasf)
        Me.Controls.Add(Me.ComboLingua)
        Me.Controls.Add(Me.Command4)
        Me.Controls.Add(Me.Command2C_Trasf)
        Me.Controls.Add(Me.Command7C_Trasf)
        Me.Controls.Add(Me.BalanceC_Trasf)
        Me.Controls.Add(Me.TDareC_Trasf)
        Me.Controls.Add(Me.TAvereC_Trasf)
        Me.Controls.Add(Me.DataTransazione)
        Me.Controls.Add(Me.DataFine)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.DcProgettoL)
        Me.Controls.Add(Me.DataGridC_Trasf)
        Me.Controls.Add(Me.DcSedi)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label21)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 84)
        Me.MaximizeBox = False
        Me.Name = "ChiusuraTrasfFondi"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Npw - Non Profit World"
        CType(Me.righe, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridC_Trasf, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents CommonDialog1Print As System.Windows.Forms.PrintDialog
    Public WithEvents CommonDialog1Color As System.Windows.Forms.ColorDialog
    Public WithEvents CommonDialog1Font As System.Windows.Forms.FontDialog
    Public WithEvents CommonDialog1 As System.Windows.Forms.OpenFileDialog
    Public WithEvents PrintDgBotton As System.Windows.Forms.Button

#End Region

    'chiusura di inviati non ricevuti
    'Questa maschera effettua la scrittura delle partite doppie
    'a partire dalla data di fine ricorrente e dalla data della transazione'
    Private Sub ChiusuraTrasfFondi_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        TraduciFormChiusuraTrasfFondi()

        ' Both selections start at 0 on every load, before the user picks anything in the combos.
        C_Progetto = 0
        C_Sede = 0


        ' Branches are read as id/city pairs sorted by city; CaricaCB shows città and keeps idsede
        ' as each item's value.
        sql = "SELECT  "
        sql = sql & vbCrLf & " Idsede, "
        sql = sql & vbCrLf & " città "
        sql = sql & vbCrLf & " From elencosedi "
        sql = sql & vbCrLf & " ORDER BY città"

        CaricaValoriControlli.CaricaCB(Me.DcSedi, sql, "città", "idsede")

        ' From here on, any runtime error in this handler is skipped silently.
        On Error Resume Next
        ' A blank end date defaults to 31 December of the year of F_DataEsercizio.
        If IsNT(DataFine.Text) Then
            DataFine.Text = DateSerial(Year(F_DataEsercizio), 12, 31)
        End If

        ' Only projects with postings on the transfers or sent account are listed.
        sql = "SELECT ID, titolobreve From progetti "
        sql = sql & vbCrLf & " where exists (Select idprogettorendiconto from partitadoppia P where idprogettorendiconto= progetti.id"
        ' The account ids from F_ContoTransfers and F_ContoInvii are joined into the text as bare
        ' values, so each must yield a number for the query to parse.
        sql = sql & vbCrLf & " and  (p.idconto = " & F_ContoTransfers()
        sql = sql & vbCrLf & " or p.idconto = " & F_ContoInvii() & ")"
        sql = sql & vbCrLf & ")"
        sql = sql & vbCrLf & " ORDER BY Titolobreve"

        CaricaValoriControlli.CaricaCB(Me.DcProgettoL, sql, "titolobreve", "id")


        On Error Resume Next
        Me.ComboLingua.Visible = False
        ' The combo stays hidden and only carries the client language id, replacing the
        ' design-time text IT.
        Me.ComboLingua.Text = (Id_LinguaClient)

        ' One work table per workstation, so users on different PCs never share rows.
        NomeTabellaC_Trasf = "ChiusuraTrasf" & NomePc

        'CREO LA TABELLA PER IL RICONCILIA
        sql = "DROP TABLE [" & Replace(NomeTabellaC_Trasf, "]", "]]") & "] "
        ' If the table is absent the DROP fails; On Error Resume Next, still in force, lets
        ' loading go on, so CREATE always starts from a fresh table.
        EseguiSqlComm(sql)

        ' Doubling every ] keeps the name inside one bracketed identifier, so a PC name containing
        ' ] still names a single table.
        sql = "CREATE TABLE [" & Replace(NomeTabellaC_Trasf, "]", "]]") & "] ("

        ' ID counts rows from 1, and Spunta defaults to 0, so new rows start unchecked and the
        ' column never holds NULL.
        sql = sql & vbCrLf & "  [ID] [int] IDENTITY (1, 1) NOT NULL ,"
        sql = sql & vbCrLf & "  [Inviato] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [Ricevuto] [Decimal] (18,2)  NULL ,"
        sql = sql & vbCrLf & "  [IdProgetto] [int] NULL ,"
        sql = sql & vbCrLf & "  [Spunta] [Bit] not NULL default '0' "
        sql = sql & vbCrLf & ") "

        EseguiSqlComm(sql)

        ' These checks run after the table is created, so closing here still leaves an empty work
        ' table.
        If IsNT(F_IdContoTransitorioE()) Then
            ' The user sees the warning before the form closes, and Exit Sub keeps
            ' RidimensionaC_Trasf from running on a closing form.
            MsgBox(S_WarnTransitorioEco)
            Me.Close()
            Exit Sub
        End If

        If IsNT(F_IdContoTransitorio()) Then
            MsgBox(S_WarnTransitorioPatr)
            Me.Close()
            Exit Sub
        End If

        'Adatto la griglia allo schermo e carico lo
        'zoom della griglia e l'ordine delle colonne

        RidimensionaC_Trasf()

    End Sub

    Private Sub ChiusuraTrasfFondi_Resize(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Resize
        On Error Resume Next
        ' With a form width of 700, the grid is 671 wide.
        Me.DataGridC_Trasf.Width = Me.Width - 29
        ' The grid reaches to 49 pixels above the form's bottom edge. For example, with a form
        ' height of 600 and a grid top of 173, the grid height is 378.
        Me.DataGridC_Trasf.Height = Me.Height - Me.DataGridC_Trasf.Top - 49

        Label21.Width = Me.Width
        ' Height is not in BoundsSpecified, so the 0 leaves it unchanged.
        Label21.SetBounds(0, 0, Me.Width, 0, System.Windows.Forms.BoundsSpecified.X Or System.Windows.Forms.BoundsSpecified.Y Or System.Windows.Forms.BoundsSpecified.Width)

    End Sub

    Private Sub ChiusuraTrasfFondi_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Back_Form()

    End Sub

End Class
