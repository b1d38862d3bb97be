Partial Class CespitiCorrezione
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CespitiCorrezione))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ComboLingua = New System.Windows.Forms.ComboBox()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Command8 = New System.Windows.Forms.Button()
        Me.Command3 = New System.Windows.Forms.Button()
        Me.Option13 = New System.Windows.Forms.RadioButton()
        Me.Option14 = New System.Windows.Forms.RadioButton()
        Me.Option15 = New System.Windows.Forms.RadioButton()
        Me.DataAmm = New System.Windows.Forms.TextBox()
        Me.EuroAmm = New System.Windows.Forms.TextBox()
        Me.ImportoAmm = New System.Windows.Forms.TextBox()
        Me.Inizio = New System.Windows.Forms.TextBox()
        Me.Fine = New System.Windows.Forms.TextBox()
        Me.DataGrid1 = New System.Windows.Forms.DataGridView()
        Me.DcProgettoL1 = New System.Windows.Forms.ComboBox()
        Me.DcBItemFondo1 = New System.Windows.Forms.ComboBox()
        Me.DcBItemQuota1 = New System.Windows.Forms.ComboBox()
        Me.lblLabels0 = New System.Windows.Forms.Label()
        Me.lblLabels1 = New System.Windows.Forms.Label()
        Me.lblLabels2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.lblLabels3 = New System.Windows.Forms.Label()
        Me.lblLabels4 = New System.Windows.Forms.Label()
        Me.lblLabels5 = New System.Windows.Forms.Label()
        Me.lblLabels6 = New System.Windows.Forms.Label()
        Me.lblLabels7 = New System.Windows.Forms.Label()
        Me.NumeroFattura = New System.Windows.Forms.TextBox()
        Me.Option12 = New System.Windows.Forms.RadioButton()
        Me.Option11 = New System.Windows.Forms.RadioButton()
        Me.Option10 = New System.Windows.Forms.RadioButton()
        Me.DataTransazione = New System.Windows.Forms.TextBox()
        Me.Titolo = New System.Windows.Forms.TextBox()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.QuotaAmm = New System.Windows.Forms.TextBox()
        Me.Prezzo = New System.Windows.Forms.TextBox()
        Me.N_pn = New System.Windows.Forms.TextBox()
        Me.Euro = New System.Windows.Forms.TextBox()
        Me.Importo = New System.Windows.Forms.TextBox()
        Me.QuotaAmmAcc = New System.Windows.Forms.TextBox()
        Me.Quantita = New System.Windows.Forms.TextBox()
        Me.Descrizione = New System.Windows.Forms.TextBox()
        Me.Marca = New System.Windows.Forms.TextBox()
        Me.DataInstallazione = New System.Windows.Forms.TextBox()
        Me.DataAcquisto = New System.Windows.Forms.TextBox()
        Me.DataInProcedura = New System.Windows.Forms.TextBox()
        Me.N_Sede = New System.Windows.Forms.TextBox()
        Me.DCStato = New System.Windows.Forms.ComboBox()
        Me.DCContatti = New System.Windows.Forms.ComboBox()
        Me.DcProgettoL0 = New System.Windows.Forms.ComboBox()
        Me.DCSede = New System.Windows.Forms.ComboBox()
        Me.DCConservazione = New System.Windows.Forms.ComboBox()
        Me.DCBItem = New System.Windows.Forms.ComboBox()
        Me.DcBItemFondo0 = New System.Windows.Forms.ComboBox()
        Me.DcBItemQuota0 = New System.Windows.Forms.ComboBox()
        Me.DCValute = New System.Windows.Forms.ComboBox()
        Me.Elenco = New System.Data.DataTable()
        Me.CommonDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.CommonDialog1Save = New System.Windows.Forms.SaveFileDialog()
        Me.CommonDialog1Font = New System.Windows.Forms.FontDialog()
        Me.CommonDialog1Color = New System.Windows.Forms.ColorDialog()
        Me.CommonDialog1Print = New System.Windows.Forms.PrintDialog()
        Me.DcProcAcq = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.lblLabels8 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.lblLabels9 = New System.Windows.Forms.Label()
        Me.lblLabels10 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.lblLabels11 = New System.Windows.Forms.Label()
        Me.lblLabels12 = New System.Windows.Forms.Label()
        Me.lblLabels13 = New System.Windows.Forms.Label()
        Me.lblLabels14 = New System.Windows.Forms.Label()
        Me.lblLabels15 = New System.Windows.Forms.Label()
        Me.lblLabels16 = New System.Windows.Forms.Label()
        Me.lblLabels17 = New System.Windows.Forms.Label()
        Me.lblLabels18 = New System.Windows.Forms.Label()
        Me.lblLabels19 = New System.Windows.Forms.Label()
        Me.lblLabels20 = New System.Windows.Forms.Label()
        Me.lblLabels21 = New System.Windows.Forms.Label()
        Me.lblLabels22 = New System.Windows.Forms.Label()
        Me.lblLabels23 = New System.Windows.Forms.Label()
        Me.lblLabels24 = New System.Windows.Forms.Label()
        Me.lblLabels25 = New System.Windows.Forms.Label()
        Me.lblLabels26 = New System.Windows.Forms.Label()
        Me.lblLabels27 = New System.Windows.Forms.Label()
        Me.lblLabels28 = New System.Windows.Forms.Label()
        Me.lblLabels29 = New System.Windows.Forms.Label()
        Me.lblLabels30 = New System.Windows.Forms.Label()
        Me.lblLabels31 = New System.Windows.Forms.Label()
        Me.lblLabels32 = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Frame1.SuspendLayout()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Elenco, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ComboLingua
        '
        Me.ComboLingua.BackColor = System.Drawing.SystemColors.Window
        Me.ComboLingua.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComboLingua.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ComboLingua.Location = New System.Drawing.Point(0, 2)
        Me.ComboLingua.Margin = New System.Windows.Forms.Padding(2)
        Me.ComboLingua.Name = "ComboLingua"
        Me.ComboLingua.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboLingua.Size = New System.Drawing.Size(32, 21)
        Me.ComboLingua.TabIndex = 88
        Me.ComboLingua.Text = "IT"
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.Command4)
        Me.Frame1.Controls.Add(Me.Command1)
        Me.Frame1.Controls.Add(Me.Command8)
        Me.Frame1.Controls.Add(Me.Command3)
        Me.Frame1.Controls.Add(Me.Option13)
        Me.Frame1.Controls.Add(Me.Option14)
        Me.Frame1.Controls.Add(Me.Option15)
        Me.Frame1.Controls.Add(Me.DataAmm)
        Me.Frame1.Controls.Add(Me.EuroAmm)
        Me.Frame1.Controls.Add(Me.ImportoAmm)
        Me.Frame1.Controls.Add(Me.Inizio)
        Me.Frame1.Controls.Add(Me.Fine)
        Me.Frame1.Controls.Add(Me.DataGrid1)
        Me.Frame1.Controls.Add(Me.DcProgettoL1)
        Me.Frame1.Controls.Add(Me.DcBItemFondo1)
        Me.Frame1.Controls.Add(Me.DcBItemQuota1)
        Me.Frame1.Controls.Add(Me.lblLabels0)
        Me.Frame1.Controls.Add(Me.lblLabels1)
        Me.Frame1.Controls.Add(Me.lblLabels2)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.Controls.Add(Me.Label2)
        Me.Frame1.Controls.Add(Me.Label3)
        Me.Frame1.Controls.Add(Me.lblLabels3)
        Me.Frame1.Controls.Add(Me.lblLabels4)
        Me.Frame1.Controls.Add(Me.lblLabels5)
        Me.Frame1.Controls.Add(Me.lblLabels6)
        Me.Frame1.Controls.Add(Me.lblLabels7)
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(0, 428)
        Me.Frame1.Margin = New System.Windows.Forms.Padding(2)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(807, 212)
        Me.Frame1.TabIndex = 67
        Me.Frame1.TabStop = False
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
        Me.Command4.Location = New System.Drawing.Point(721, 159)
        Me.Command4.Margin = New System.Windows.Forms.Padding(2)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(73, 47)
        Me.Command4.TabIndex = 73
        Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command4.UseVisualStyleBackColor = False
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
        Me.Command1.Location = New System.Drawing.Point(721, 13)
        Me.Command1.Margin = New System.Windows.Forms.Padding(2)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(73, 47)
        Me.Command1.TabIndex = 72
        Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command1.UseVisualStyleBackColor = False
        '
        'Command8
        '
        Me.Command8.BackColor = System.Drawing.SystemColors.Control
        Me.Command8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command8.Image = CType(resources.GetObject("Command8.Image"), System.Drawing.Image)
        Me.Command8.Location = New System.Drawing.Point(644, 159)
        Me.Command8.Margin = New System.Windows.Forms.Padding(2)
        Me.Command8.Name = "Command8"
        Me.Command8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command8.Size = New System.Drawing.Size(73, 47)
        Me.Command8.TabIndex = 71
        Me.Command8.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command8.UseVisualStyleBackColor = False
        '
        'Command3
        '
        Me.Command3.BackColor = System.Drawing.SystemColors.Control
        Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command3.Image = CType(resources.GetObject("Command3.Image"), System.Drawing.Image)
        Me.Command3.Location = New System.Drawing.Point(565, 159)
        Me.Command3.Margin = New System.Windows.Forms.Padding(2)
        Me.Command3.Name = "Command3"
        Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command3.Size = New System.Drawing.Size(73, 47)
        Me.Command3.TabIndex = 30
        Me.Command3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command3.UseVisualStyleBackColor = False
        '
        'Option13
        '
        Me.Option13.BackColor = System.Drawing.SystemColors.Control
        Me.Option13.Checked = True
        Me.Option13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option13.Location = New System.Drawing.Point(452, 13)
        Me.Option13.Margin = New System.Windows.Forms.Padding(2)
        Me.Option13.Name = "Option13"
        Me.Option13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option13.Size = New System.Drawing.Size(13, 18)
        Me.Option13.TabIndex = 70
        Me.Option13.TabStop = True
        Me.Option13.UseVisualStyleBackColor = False
        Me.Option13.Visible = False
        '
        'Option14
        '
        Me.Option14.BackColor = System.Drawing.SystemColors.Control
        Me.Option14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option14.Location = New System.Drawing.Point(352, 13)
        Me.Option14.Margin = New System.Windows.Forms.Padding(2)
        Me.Option14.Name = "Option14"
        Me.Option14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option14.Size = New System.Drawing.Size(13, 18)
        Me.Option14.TabIndex = 69
        Me.Option14.TabStop = True
        Me.Option14.UseVisualStyleBackColor = False
        '
        'Option15
        '
        Me.Option15.BackColor = System.Drawing.SystemColors.Control
        Me.Option15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option15.Location = New System.Drawing.Point(208, 13)
        Me.Option15.Margin = New System.Windows.Forms.Padding(2)
        Me.Option15.Name = "Option15"
        Me.Option15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option15.Size = New System.Drawing.Size(13, 18)
        Me.Option15.TabIndex = 68
        Me.Option15.TabStop = True
        Me.Option15.UseVisualStyleBackColor = False
        '
        'DataAmm
        '
        Me.DataAmm.AcceptsReturn = True
        Me.DataAmm.BackColor = System.Drawing.SystemColors.Window
        Me.DataAmm.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataAmm.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataAmm.Location = New System.Drawing.Point(469, 80)
        Me.DataAmm.Margin = New System.Windows.Forms.Padding(2)
        Me.DataAmm.MaxLength = 0
        Me.DataAmm.Name = "DataAmm"
        Me.DataAmm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataAmm.Size = New System.Drawing.Size(73, 20)
        Me.DataAmm.TabIndex = 27
        '
        'EuroAmm
        '
        Me.EuroAmm.AcceptsReturn = True
        Me.EuroAmm.BackColor = System.Drawing.Color.White
        Me.EuroAmm.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.EuroAmm.ForeColor = System.Drawing.SystemColors.WindowText
        Me.EuroAmm.Location = New System.Drawing.Point(649, 80)
        Me.EuroAmm.Margin = New System.Windows.Forms.Padding(2)
        Me.EuroAmm.MaxLength = 0
        Me.EuroAmm.Name = "EuroAmm"
        Me.EuroAmm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EuroAmm.Size = New System.Drawing.Size(81, 20)
        Me.EuroAmm.TabIndex = 29
        Me.EuroAmm.TabStop = False
        Me.EuroAmm.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ImportoAmm
        '
        Me.ImportoAmm.AcceptsReturn = True
        Me.ImportoAmm.BackColor = System.Drawing.Color.White
        Me.ImportoAmm.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ImportoAmm.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ImportoAmm.Location = New System.Drawing.Point(546, 80)
        Me.ImportoAmm.Margin = New System.Windows.Forms.Padding(2)
        Me.ImportoAmm.MaxLength = 0
        Me.ImportoAmm.Name = "ImportoAmm"
        Me.ImportoAmm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ImportoAmm.Size = New System.Drawing.Size(99, 20)
        Me.ImportoAmm.TabIndex = 28
        Me.ImportoAmm.TabStop = False
        Me.ImportoAmm.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Inizio
        '
        Me.Inizio.AcceptsReturn = True
        Me.Inizio.BackColor = System.Drawing.SystemColors.Window
        Me.Inizio.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Inizio.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Inizio.Location = New System.Drawing.Point(469, 32)
        Me.Inizio.Margin = New System.Windows.Forms.Padding(2)
        Me.Inizio.MaxLength = 0
        Me.Inizio.Name = "Inizio"
        Me.Inizio.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Inizio.Size = New System.Drawing.Size(84, 20)
        Me.Inizio.TabIndex = 23
        '
        'Fine
        '
        Me.Fine.AcceptsReturn = True
        Me.Fine.BackColor = System.Drawing.SystemColors.Window
        Me.Fine.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Fine.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Fine.Location = New System.Drawing.Point(580, 32)
        Me.Fine.Margin = New System.Windows.Forms.Padding(2)
        Me.Fine.MaxLength = 0
        Me.Fine.Name = "Fine"
        Me.Fine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Fine.Size = New System.Drawing.Size(84, 20)
        Me.Fine.TabIndex = 24
        '
        'DataGrid1
        '
        Me.DataGrid1.AllowUserToAddRows = False
        Me.DataGrid1.AllowUserToDeleteRows = False
        Me.DataGrid1.AllowUserToOrderColumns = True
        Me.DataGrid1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGrid1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DataGrid1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGrid1.Location = New System.Drawing.Point(5, 110)
        Me.DataGrid1.Margin = New System.Windows.Forms.Padding(2)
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
        Me.DataGrid1.Size = New System.Drawing.Size(556, 96)
        Me.DataGrid1.StandardTab = True
        Me.DataGrid1.TabIndex = 74
        Me.DataGrid1.TabStop = False
        Me.DataGrid1.VirtualMode = True
        '
        'DcProgettoL1
        '
        Me.DcProgettoL1.FormattingEnabled = True
        Me.DcProgettoL1.Location = New System.Drawing.Point(110, 31)
        Me.DcProgettoL1.Margin = New System.Windows.Forms.Padding(2)
        Me.DcProgettoL1.Name = "DcProgettoL1"
        Me.DcProgettoL1.Size = New System.Drawing.Size(355, 21)
        Me.DcProgettoL1.TabIndex = 22
        '
        'DcBItemFondo1
        '
        Me.DcBItemFondo1.FormattingEnabled = True
        Me.DcBItemFondo1.Location = New System.Drawing.Point(110, 55)
        Me.DcBItemFondo1.Margin = New System.Windows.Forms.Padding(2)
        Me.DcBItemFondo1.Name = "DcBItemFondo1"
        Me.DcBItemFondo1.Size = New System.Drawing.Size(355, 21)
        Me.DcBItemFondo1.TabIndex = 25
        '
        'DcBItemQuota1
        '
        Me.DcBItemQuota1.FormattingEnabled = True
        Me.DcBItemQuota1.Location = New System.Drawing.Point(110, 79)
        Me.DcBItemQuota1.Margin = New System.Windows.Forms.Padding(2)
        Me.DcBItemQuota1.Name = "DcBItemQuota1"
        Me.DcBItemQuota1.Size = New System.Drawing.Size(355, 21)
        Me.DcBItemQuota1.TabIndex = 26
        '
        'lblLabels0
        '
        Me.lblLabels0.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels0.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels0.Location = New System.Drawing.Point(6, 84)
        Me.lblLabels0.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels0.Name = "lblLabels0"
        Me.lblLabels0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels0.Size = New System.Drawing.Size(105, 14)
        Me.lblLabels0.TabIndex = 85
        Me.lblLabels0.Text = "Depr. Rate"
        '
        'lblLabels1
        '
        Me.lblLabels1.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels1.Location = New System.Drawing.Point(6, 60)
        Me.lblLabels1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels1.Name = "lblLabels1"
        Me.lblLabels1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels1.Size = New System.Drawing.Size(105, 14)
        Me.lblLabels1.TabIndex = 84
        Me.lblLabels1.Text = "Depr. Fund"
        '
        'lblLabels2
        '
        Me.lblLabels2.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels2.Location = New System.Drawing.Point(6, 36)
        Me.lblLabels2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels2.Name = "lblLabels2"
        Me.lblLabels2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels2.Size = New System.Drawing.Size(105, 14)
        Me.lblLabels2.TabIndex = 83
        Me.lblLabels2.Text = "Project"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(114, 13)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(96, 18)
        Me.Label1.TabIndex = 82
        Me.Label1.Text = "Digits - B.Items"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(225, 13)
        Me.Label2.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(126, 18)
        Me.Label2.TabIndex = 81
        Me.Label2.Text = "Project A ----> Z"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(369, 11)
        Me.Label3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(93, 18)
        Me.Label3.TabIndex = 80
        Me.Label3.Text = "Clear filters"
        Me.Label3.Visible = False
        '
        'lblLabels3
        '
        Me.lblLabels3.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels3.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels3.Location = New System.Drawing.Point(469, 63)
        Me.lblLabels3.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels3.Name = "lblLabels3"
        Me.lblLabels3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels3.Size = New System.Drawing.Size(73, 14)
        Me.lblLabels3.TabIndex = 79
        Me.lblLabels3.Text = "Depr. Date"
        Me.lblLabels3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblLabels4
        '
        Me.lblLabels4.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels4.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels4.Location = New System.Drawing.Point(649, 63)
        Me.lblLabels4.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels4.Name = "lblLabels4"
        Me.lblLabels4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels4.Size = New System.Drawing.Size(81, 14)
        Me.lblLabels4.TabIndex = 78
        Me.lblLabels4.Text = "Euro"
        Me.lblLabels4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblLabels5
        '
        Me.lblLabels5.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels5.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels5.Location = New System.Drawing.Point(546, 63)
        Me.lblLabels5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels5.Name = "lblLabels5"
        Me.lblLabels5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels5.Size = New System.Drawing.Size(99, 14)
        Me.lblLabels5.TabIndex = 77
        Me.lblLabels5.Text = "Amount"
        Me.lblLabels5.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblLabels6
        '
        Me.lblLabels6.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels6.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels6.Location = New System.Drawing.Point(471, 13)
        Me.lblLabels6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels6.Name = "lblLabels6"
        Me.lblLabels6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels6.Size = New System.Drawing.Size(84, 14)
        Me.lblLabels6.TabIndex = 76
        Me.lblLabels6.Text = "Start Date"
        Me.lblLabels6.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblLabels7
        '
        Me.lblLabels7.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels7.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels7.Location = New System.Drawing.Point(582, 13)
        Me.lblLabels7.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels7.Name = "lblLabels7"
        Me.lblLabels7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels7.Size = New System.Drawing.Size(84, 14)
        Me.lblLabels7.TabIndex = 75
        Me.lblLabels7.Text = "End date"
        Me.lblLabels7.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'NumeroFattura
        '
        Me.NumeroFattura.AcceptsReturn = True
        Me.NumeroFattura.BackColor = System.Drawing.SystemColors.Window
        Me.NumeroFattura.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NumeroFattura.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NumeroFattura.Location = New System.Drawing.Point(355, 162)
        Me.NumeroFattura.Margin = New System.Windows.Forms.Padding(2)
        Me.NumeroFattura.MaxLength = 15
        Me.NumeroFattura.Name = "NumeroFattura"
        Me.NumeroFattura.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NumeroFattura.Size = New System.Drawing.Size(146, 20)
        Me.NumeroFattura.TabIndex = 7
        '
        'Option12
        '
        Me.Option12.BackColor = System.Drawing.SystemColors.Control
        Me.Option12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option12.Location = New System.Drawing.Point(548, 235)
        Me.Option12.Margin = New System.Windows.Forms.Padding(2)
        Me.Option12.Name = "Option12"
        Me.Option12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option12.Size = New System.Drawing.Size(13, 18)
        Me.Option12.TabIndex = 62
        Me.Option12.TabStop = True
        Me.Option12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Option12.UseVisualStyleBackColor = False
        '
        'Option11
        '
        Me.Option11.BackColor = System.Drawing.SystemColors.Control
        Me.Option11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option11.Location = New System.Drawing.Point(423, 236)
        Me.Option11.Margin = New System.Windows.Forms.Padding(2)
        Me.Option11.Name = "Option11"
        Me.Option11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option11.Size = New System.Drawing.Size(13, 18)
        Me.Option11.TabIndex = 61
        Me.Option11.TabStop = True
        Me.Option11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Option11.UseVisualStyleBackColor = False
        '
        'Option10
        '
        Me.Option10.BackColor = System.Drawing.SystemColors.Control
        Me.Option10.Checked = True
        Me.Option10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option10.Location = New System.Drawing.Point(269, 235)
        Me.Option10.Margin = New System.Windows.Forms.Padding(2)
        Me.Option10.Name = "Option10"
        Me.Option10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option10.Size = New System.Drawing.Size(13, 18)
        Me.Option10.TabIndex = 60
        Me.Option10.TabStop = True
        Me.Option10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Option10.UseVisualStyleBackColor = False
        '
        'DataTransazione
        '
        Me.DataTransazione.AcceptsReturn = True
        Me.DataTransazione.BackColor = System.Drawing.SystemColors.Window
        Me.DataTransazione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataTransazione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataTransazione.Location = New System.Drawing.Point(599, 185)
        Me.DataTransazione.Margin = New System.Windows.Forms.Padding(2)
        Me.DataTransazione.MaxLength = 0
        Me.DataTransazione.Name = "DataTransazione"
        Me.DataTransazione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataTransazione.Size = New System.Drawing.Size(73, 20)
        Me.DataTransazione.TabIndex = 10
        '
        'Titolo
        '
        Me.Titolo.AcceptsReturn = True
        Me.Titolo.BackColor = System.Drawing.SystemColors.Window
        Me.Titolo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Titolo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Titolo.Location = New System.Drawing.Point(158, 68)
        Me.Titolo.Margin = New System.Windows.Forms.Padding(2)
        Me.Titolo.MaxLength = 60
        Me.Titolo.Name = "Titolo"
        Me.Titolo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Titolo.Size = New System.Drawing.Size(278, 20)
        Me.Titolo.TabIndex = 1
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
        Me.Command2.Location = New System.Drawing.Point(734, 374)
        Me.Command2.Margin = New System.Windows.Forms.Padding(2)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(73, 50)
        Me.Command2.TabIndex = 56
        Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command2.UseVisualStyleBackColor = False
        '
        'QuotaAmm
        '
        Me.QuotaAmm.AcceptsReturn = True
        Me.QuotaAmm.BackColor = System.Drawing.SystemColors.Window
        Me.QuotaAmm.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.QuotaAmm.ForeColor = System.Drawing.SystemColors.WindowText
        Me.QuotaAmm.Location = New System.Drawing.Point(406, 402)
        Me.QuotaAmm.Margin = New System.Windows.Forms.Padding(2)
        Me.QuotaAmm.MaxLength = 0
        Me.QuotaAmm.Name = "QuotaAmm"
        Me.QuotaAmm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.QuotaAmm.Size = New System.Drawing.Size(71, 20)
        Me.QuotaAmm.TabIndex = 20
        Me.QuotaAmm.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Prezzo
        '
        Me.Prezzo.AcceptsReturn = True
        Me.Prezzo.BackColor = System.Drawing.SystemColors.Window
        Me.Prezzo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Prezzo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Prezzo.Location = New System.Drawing.Point(74, 402)
        Me.Prezzo.Margin = New System.Windows.Forms.Padding(2)
        Me.Prezzo.MaxLength = 0
        Me.Prezzo.Name = "Prezzo"
        Me.Prezzo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Prezzo.Size = New System.Drawing.Size(83, 20)
        Me.Prezzo.TabIndex = 17
        Me.Prezzo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'N_pn
        '
        Me.N_pn.AcceptsReturn = True
        Me.N_pn.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.N_pn.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.N_pn.ForeColor = System.Drawing.SystemColors.WindowText
        Me.N_pn.Location = New System.Drawing.Point(548, 402)
        Me.N_pn.Margin = New System.Windows.Forms.Padding(2)
        Me.N_pn.MaxLength = 0
        Me.N_pn.Name = "N_pn"
        Me.N_pn.ReadOnly = True
        Me.N_pn.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.N_pn.Size = New System.Drawing.Size(90, 20)
        Me.N_pn.TabIndex = 53
        Me.N_pn.TabStop = False
        '
        'Euro
        '
        Me.Euro.AcceptsReturn = True
        Me.Euro.BackColor = System.Drawing.Color.White
        Me.Euro.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Euro.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Euro.Location = New System.Drawing.Point(323, 402)
        Me.Euro.Margin = New System.Windows.Forms.Padding(2)
        Me.Euro.MaxLength = 0
        Me.Euro.Name = "Euro"
        Me.Euro.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Euro.Size = New System.Drawing.Size(83, 20)
        Me.Euro.TabIndex = 19
        Me.Euro.TabStop = False
        Me.Euro.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Importo
        '
        Me.Importo.AcceptsReturn = True
        Me.Importo.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Importo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Importo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Importo.Location = New System.Drawing.Point(240, 402)
        Me.Importo.Margin = New System.Windows.Forms.Padding(2)
        Me.Importo.MaxLength = 0
        Me.Importo.Name = "Importo"
        Me.Importo.ReadOnly = True
        Me.Importo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Importo.Size = New System.Drawing.Size(83, 20)
        Me.Importo.TabIndex = 47
        Me.Importo.TabStop = False
        Me.Importo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'QuotaAmmAcc
        '
        Me.QuotaAmmAcc.AcceptsReturn = True
        Me.QuotaAmmAcc.BackColor = System.Drawing.SystemColors.Window
        Me.QuotaAmmAcc.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.QuotaAmmAcc.ForeColor = System.Drawing.SystemColors.WindowText
        Me.QuotaAmmAcc.Location = New System.Drawing.Point(477, 402)
        Me.QuotaAmmAcc.Margin = New System.Windows.Forms.Padding(2)
        Me.QuotaAmmAcc.MaxLength = 0
        Me.QuotaAmmAcc.Name = "QuotaAmmAcc"
        Me.QuotaAmmAcc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.QuotaAmmAcc.Size = New System.Drawing.Size(71, 20)
        Me.QuotaAmmAcc.TabIndex = 21
        Me.QuotaAmmAcc.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Quantita
        '
        Me.Quantita.AcceptsReturn = True
        Me.Quantita.BackColor = System.Drawing.SystemColors.Window
        Me.Quantita.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Quantita.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Quantita.Location = New System.Drawing.Point(157, 402)
        Me.Quantita.Margin = New System.Windows.Forms.Padding(2)
        Me.Quantita.MaxLength = 0
        Me.Quantita.Name = "Quantita"
        Me.Quantita.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Quantita.Size = New System.Drawing.Size(83, 20)
        Me.Quantita.TabIndex = 18
        Me.Quantita.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Descrizione
        '
        Me.Descrizione.AcceptsReturn = True
        Me.Descrizione.BackColor = System.Drawing.SystemColors.Window
        Me.Descrizione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Descrizione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Descrizione.Location = New System.Drawing.Point(158, 27)
        Me.Descrizione.Margin = New System.Windows.Forms.Padding(2)
        Me.Descrizione.MaxLength = 255
        Me.Descrizione.Multiline = True
        Me.Descrizione.Name = "Descrizione"
        Me.Descrizione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Descrizione.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.Descrizione.Size = New System.Drawing.Size(649, 40)
        Me.Descrizione.TabIndex = 0
        '
        'Marca
        '
        Me.Marca.AcceptsReturn = True
        Me.Marca.BackColor = System.Drawing.SystemColors.Window
        Me.Marca.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Marca.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Marca.Location = New System.Drawing.Point(158, 91)
        Me.Marca.Margin = New System.Windows.Forms.Padding(2)
        Me.Marca.MaxLength = 60
        Me.Marca.Name = "Marca"
        Me.Marca.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Marca.Size = New System.Drawing.Size(278, 20)
        Me.Marca.TabIndex = 2
        '
        'DataInstallazione
        '
        Me.DataInstallazione.AcceptsReturn = True
        Me.DataInstallazione.BackColor = System.Drawing.SystemColors.Window
        Me.DataInstallazione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataInstallazione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataInstallazione.Location = New System.Drawing.Point(158, 162)
        Me.DataInstallazione.Margin = New System.Windows.Forms.Padding(2)
        Me.DataInstallazione.MaxLength = 0
        Me.DataInstallazione.Name = "DataInstallazione"
        Me.DataInstallazione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataInstallazione.Size = New System.Drawing.Size(73, 20)
        Me.DataInstallazione.TabIndex = 6
        '
        'DataAcquisto
        '
        Me.DataAcquisto.AcceptsReturn = True
        Me.DataAcquisto.BackColor = System.Drawing.SystemColors.Window
        Me.DataAcquisto.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataAcquisto.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataAcquisto.Location = New System.Drawing.Point(355, 185)
        Me.DataAcquisto.Margin = New System.Windows.Forms.Padding(2)
        Me.DataAcquisto.MaxLength = 0
        Me.DataAcquisto.Name = "DataAcquisto"
        Me.DataAcquisto.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataAcquisto.Size = New System.Drawing.Size(73, 20)
        Me.DataAcquisto.TabIndex = 9
        '
        'DataInProcedura
        '
        Me.DataInProcedura.AcceptsReturn = True
        Me.DataInProcedura.BackColor = System.Drawing.SystemColors.Window
        Me.DataInProcedura.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataInProcedura.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataInProcedura.Location = New System.Drawing.Point(158, 185)
        Me.DataInProcedura.Margin = New System.Windows.Forms.Padding(2)
        Me.DataInProcedura.MaxLength = 0
        Me.DataInProcedura.Name = "DataInProcedura"
        Me.DataInProcedura.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataInProcedura.Size = New System.Drawing.Size(73, 20)
        Me.DataInProcedura.TabIndex = 8
        '
        'N_Sede
        '
        Me.N_Sede.AcceptsReturn = True
        Me.N_Sede.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.N_Sede.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.N_Sede.ForeColor = System.Drawing.SystemColors.WindowText
        Me.N_Sede.Location = New System.Drawing.Point(638, 402)
        Me.N_Sede.Margin = New System.Windows.Forms.Padding(2)
        Me.N_Sede.MaxLength = 0
        Me.N_Sede.Name = "N_Sede"
        Me.N_Sede.ReadOnly = True
        Me.N_Sede.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.N_Sede.Size = New System.Drawing.Size(92, 20)
        Me.N_Sede.TabIndex = 32
        Me.N_Sede.TabStop = False
        '
        'DCStato
        '
        Me.DCStato.FormattingEnabled = True
        Me.DCStato.Location = New System.Drawing.Point(548, 90)
        Me.DCStato.Margin = New System.Windows.Forms.Padding(2)
        Me.DCStato.Name = "DCStato"
        Me.DCStato.Size = New System.Drawing.Size(169, 21)
        Me.DCStato.TabIndex = 3
        '
        'DCContatti
        '
        Me.DCContatti.FormattingEnabled = True
        Me.DCContatti.Location = New System.Drawing.Point(158, 114)
        Me.DCContatti.Margin = New System.Windows.Forms.Padding(2)
        Me.DCContatti.Name = "DCContatti"
        Me.DCContatti.Size = New System.Drawing.Size(369, 21)
        Me.DCContatti.TabIndex = 4
        '
        'DcProgettoL0
        '
        Me.DcProgettoL0.FormattingEnabled = True
        Me.DcProgettoL0.Location = New System.Drawing.Point(157, 208)
        Me.DcProgettoL0.Margin = New System.Windows.Forms.Padding(2)
        Me.DcProgettoL0.Name = "DcProgettoL0"
        Me.DcProgettoL0.Size = New System.Drawing.Size(410, 21)
        Me.DcProgettoL0.TabIndex = 11
        '
        'DCSede
        '
        Me.DCSede.FormattingEnabled = True
        Me.DCSede.Location = New System.Drawing.Point(664, 208)
        Me.DCSede.Margin = New System.Windows.Forms.Padding(2)
        Me.DCSede.Name = "DCSede"
        Me.DCSede.Size = New System.Drawing.Size(110, 21)
        Me.DCSede.TabIndex = 12
        '
        'DCConservazione
        '
        Me.DCConservazione.FormattingEnabled = True
        Me.DCConservazione.Location = New System.Drawing.Point(158, 137)
        Me.DCConservazione.Margin = New System.Windows.Forms.Padding(2)
        Me.DCConservazione.Name = "DCConservazione"
        Me.DCConservazione.Size = New System.Drawing.Size(369, 21)
        Me.DCConservazione.TabIndex = 5
        '
        'DCBItem
        '
        Me.DCBItem.FormattingEnabled = True
        Me.DCBItem.Location = New System.Drawing.Point(158, 255)
        Me.DCBItem.Margin = New System.Windows.Forms.Padding(2)
        Me.DCBItem.Name = "DCBItem"
        Me.DCBItem.Size = New System.Drawing.Size(409, 21)
        Me.DCBItem.TabIndex = 13
        '
        'DcBItemFondo0
        '
        Me.DcBItemFondo0.FormattingEnabled = True
        Me.DcBItemFondo0.Location = New System.Drawing.Point(158, 279)
        Me.DcBItemFondo0.Margin = New System.Windows.Forms.Padding(2)
        Me.DcBItemFondo0.Name = "DcBItemFondo0"
        Me.DcBItemFondo0.Size = New System.Drawing.Size(409, 21)
        Me.DcBItemFondo0.TabIndex = 14
        '
        'DcBItemQuota0
        '
        Me.DcBItemQuota0.FormattingEnabled = True
        Me.DcBItemQuota0.Location = New System.Drawing.Point(158, 303)
        Me.DcBItemQuota0.Margin = New System.Windows.Forms.Padding(2)
        Me.DcBItemQuota0.Name = "DcBItemQuota0"
        Me.DcBItemQuota0.Size = New System.Drawing.Size(409, 21)
        Me.DcBItemQuota0.TabIndex = 15
        '
        'DCValute
        '
        Me.DCValute.FormattingEnabled = True
        Me.DCValute.Location = New System.Drawing.Point(5, 401)
        Me.DCValute.Margin = New System.Windows.Forms.Padding(2)
        Me.DCValute.Name = "DCValute"
        Me.DCValute.Size = New System.Drawing.Size(67, 21)
        Me.DCValute.TabIndex = 16
        '
        'DcProcAcq
        '
        Me.DcProcAcq.FormattingEnabled = True
        Me.DcProcAcq.Location = New System.Drawing.Point(158, 327)
        Me.DcProcAcq.Margin = New System.Windows.Forms.Padding(2)
        Me.DcProcAcq.Name = "DcProcAcq"
        Me.DcProcAcq.Size = New System.Drawing.Size(409, 21)
        Me.DcProcAcq.TabIndex = 86
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(6, 332)
        Me.Label6.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(152, 14)
        Me.Label6.TabIndex = 87
        Me.Label6.Text = "Purchase procedures"
        '
        'lblLabels8
        '
        Me.lblLabels8.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels8.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels8.Location = New System.Drawing.Point(242, 165)
        Me.lblLabels8.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels8.Name = "lblLabels8"
        Me.lblLabels8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels8.Size = New System.Drawing.Size(95, 14)
        Me.lblLabels8.TabIndex = 66
        Me.lblLabels8.Text = "Invoice Nr."
        '
        'Label25
        '
        Me.Label25.BackColor = System.Drawing.SystemColors.Control
        Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label25.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label25.Location = New System.Drawing.Point(157, 235)
        Me.Label25.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label25.Name = "Label25"
        Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label25.Size = New System.Drawing.Size(100, 18)
        Me.Label25.TabIndex = 65
        Me.Label25.Text = "Digits - B.Items"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label24
        '
        Me.Label24.BackColor = System.Drawing.SystemColors.Control
        Me.Label24.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label24.Location = New System.Drawing.Point(295, 235)
        Me.Label24.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label24.Name = "Label24"
        Me.Label24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label24.Size = New System.Drawing.Size(138, 18)
        Me.Label24.TabIndex = 64
        Me.Label24.Text = "Project A ----> Z"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label26
        '
        Me.Label26.BackColor = System.Drawing.SystemColors.Control
        Me.Label26.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label26.Location = New System.Drawing.Point(439, 235)
        Me.Label26.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label26.Name = "Label26"
        Me.Label26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label26.Size = New System.Drawing.Size(107, 18)
        Me.Label26.TabIndex = 63
        Me.Label26.Text = "Clear filters"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblLabels9
        '
        Me.lblLabels9.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels9.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels9.Location = New System.Drawing.Point(500, 189)
        Me.lblLabels9.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels9.Name = "lblLabels9"
        Me.lblLabels9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels9.Size = New System.Drawing.Size(95, 14)
        Me.lblLabels9.TabIndex = 59
        Me.lblLabels9.Text = "BK Date"
        Me.lblLabels9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblLabels10
        '
        Me.lblLabels10.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels10.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels10.Location = New System.Drawing.Point(6, 72)
        Me.lblLabels10.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels10.Name = "lblLabels10"
        Me.lblLabels10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels10.Size = New System.Drawing.Size(152, 14)
        Me.lblLabels10.TabIndex = 58
        Me.lblLabels10.Text = "Short Name"
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(-65, 0)
        Me.Label21.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(943, 26)
        Me.Label21.TabIndex = 57
        Me.Label21.Text = "Fixed Assets - Amend"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblLabels11
        '
        Me.lblLabels11.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels11.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels11.Location = New System.Drawing.Point(406, 361)
        Me.lblLabels11.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels11.Name = "lblLabels11"
        Me.lblLabels11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels11.Size = New System.Drawing.Size(71, 40)
        Me.lblLabels11.TabIndex = 55
        Me.lblLabels11.Text = "Depr. Rate"
        Me.lblLabels11.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblLabels12
        '
        Me.lblLabels12.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels12.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels12.Location = New System.Drawing.Point(74, 386)
        Me.lblLabels12.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels12.Name = "lblLabels12"
        Me.lblLabels12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels12.Size = New System.Drawing.Size(83, 14)
        Me.lblLabels12.TabIndex = 54
        Me.lblLabels12.Text = "Unit Price"
        Me.lblLabels12.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblLabels13
        '
        Me.lblLabels13.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels13.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels13.Location = New System.Drawing.Point(548, 386)
        Me.lblLabels13.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels13.Name = "lblLabels13"
        Me.lblLabels13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels13.Size = New System.Drawing.Size(90, 14)
        Me.lblLabels13.TabIndex = 52
        Me.lblLabels13.Text = "BK Number"
        Me.lblLabels13.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblLabels14
        '
        Me.lblLabels14.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels14.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels14.Location = New System.Drawing.Point(6, 139)
        Me.lblLabels14.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels14.Name = "lblLabels14"
        Me.lblLabels14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels14.Size = New System.Drawing.Size(152, 17)
        Me.lblLabels14.TabIndex = 51
        Me.lblLabels14.Text = "Conservation"
        '
        'lblLabels15
        '
        Me.lblLabels15.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels15.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels15.Location = New System.Drawing.Point(6, 308)
        Me.lblLabels15.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels15.Name = "lblLabels15"
        Me.lblLabels15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels15.Size = New System.Drawing.Size(152, 14)
        Me.lblLabels15.TabIndex = 50
        Me.lblLabels15.Text = "Depreciation Rate"
        '
        'lblLabels16
        '
        Me.lblLabels16.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels16.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels16.Location = New System.Drawing.Point(5, 284)
        Me.lblLabels16.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels16.Name = "lblLabels16"
        Me.lblLabels16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels16.Size = New System.Drawing.Size(152, 14)
        Me.lblLabels16.TabIndex = 49
        Me.lblLabels16.Text = "Depreciation. Fund"
        '
        'lblLabels17
        '
        Me.lblLabels17.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels17.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels17.Location = New System.Drawing.Point(323, 387)
        Me.lblLabels17.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels17.Name = "lblLabels17"
        Me.lblLabels17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels17.Size = New System.Drawing.Size(83, 14)
        Me.lblLabels17.TabIndex = 48
        Me.lblLabels17.Text = "Euro"
        Me.lblLabels17.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblLabels18
        '
        Me.lblLabels18.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels18.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels18.Location = New System.Drawing.Point(240, 386)
        Me.lblLabels18.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels18.Name = "lblLabels18"
        Me.lblLabels18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels18.Size = New System.Drawing.Size(83, 14)
        Me.lblLabels18.TabIndex = 46
        Me.lblLabels18.Text = "Amount"
        Me.lblLabels18.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblLabels19
        '
        Me.lblLabels19.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels19.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels19.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels19.Location = New System.Drawing.Point(477, 374)
        Me.lblLabels19.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels19.Name = "lblLabels19"
        Me.lblLabels19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels19.Size = New System.Drawing.Size(71, 27)
        Me.lblLabels19.TabIndex = 45
        Me.lblLabels19.Text = "Depreciation Fund"
        Me.lblLabels19.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblLabels20
        '
        Me.lblLabels20.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels20.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels20.Location = New System.Drawing.Point(157, 386)
        Me.lblLabels20.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels20.Name = "lblLabels20"
        Me.lblLabels20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels20.Size = New System.Drawing.Size(83, 14)
        Me.lblLabels20.TabIndex = 44
        Me.lblLabels20.Text = "Quantity"
        Me.lblLabels20.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblLabels21
        '
        Me.lblLabels21.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels21.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels21.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels21.Location = New System.Drawing.Point(2, 387)
        Me.lblLabels21.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels21.Name = "lblLabels21"
        Me.lblLabels21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels21.Size = New System.Drawing.Size(67, 14)
        Me.lblLabels21.TabIndex = 43
        Me.lblLabels21.Text = "Currency"
        Me.lblLabels21.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblLabels22
        '
        Me.lblLabels22.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels22.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels22.Location = New System.Drawing.Point(6, 27)
        Me.lblLabels22.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels22.Name = "lblLabels22"
        Me.lblLabels22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels22.Size = New System.Drawing.Size(152, 16)
        Me.lblLabels22.TabIndex = 42
        Me.lblLabels22.Text = "Description:"
        '
        'lblLabels23
        '
        Me.lblLabels23.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels23.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels23.Location = New System.Drawing.Point(6, 95)
        Me.lblLabels23.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels23.Name = "lblLabels23"
        Me.lblLabels23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels23.Size = New System.Drawing.Size(152, 14)
        Me.lblLabels23.TabIndex = 41
        Me.lblLabels23.Text = "Model"
        '
        'lblLabels24
        '
        Me.lblLabels24.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels24.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels24.Location = New System.Drawing.Point(6, 117)
        Me.lblLabels24.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels24.Name = "lblLabels24"
        Me.lblLabels24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels24.Size = New System.Drawing.Size(152, 14)
        Me.lblLabels24.TabIndex = 40
        Me.lblLabels24.Text = "Supplier"
        '
        'lblLabels25
        '
        Me.lblLabels25.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels25.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels25.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels25.Location = New System.Drawing.Point(6, 260)
        Me.lblLabels25.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels25.Name = "lblLabels25"
        Me.lblLabels25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels25.Size = New System.Drawing.Size(152, 14)
        Me.lblLabels25.TabIndex = 39
        Me.lblLabels25.Text = "Account"
        '
        'lblLabels26
        '
        Me.lblLabels26.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels26.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels26.Location = New System.Drawing.Point(6, 213)
        Me.lblLabels26.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels26.Name = "lblLabels26"
        Me.lblLabels26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels26.Size = New System.Drawing.Size(152, 14)
        Me.lblLabels26.TabIndex = 38
        Me.lblLabels26.Text = "Project"
        '
        'lblLabels27
        '
        Me.lblLabels27.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels27.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels27.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels27.Location = New System.Drawing.Point(6, 165)
        Me.lblLabels27.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels27.Name = "lblLabels27"
        Me.lblLabels27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels27.Size = New System.Drawing.Size(152, 14)
        Me.lblLabels27.TabIndex = 37
        Me.lblLabels27.Text = "Inv. Date"
        '
        'lblLabels28
        '
        Me.lblLabels28.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels28.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels28.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels28.Location = New System.Drawing.Point(243, 189)
        Me.lblLabels28.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels28.Name = "lblLabels28"
        Me.lblLabels28.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels28.Size = New System.Drawing.Size(108, 14)
        Me.lblLabels28.TabIndex = 36
        Me.lblLabels28.Text = "Purchase Date"
        Me.lblLabels28.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblLabels29
        '
        Me.lblLabels29.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels29.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels29.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels29.Location = New System.Drawing.Point(6, 189)
        Me.lblLabels29.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels29.Name = "lblLabels29"
        Me.lblLabels29.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels29.Size = New System.Drawing.Size(152, 14)
        Me.lblLabels29.TabIndex = 35
        Me.lblLabels29.Text = "Start Procedure"
        '
        'lblLabels30
        '
        Me.lblLabels30.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels30.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels30.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels30.Location = New System.Drawing.Point(608, 211)
        Me.lblLabels30.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels30.Name = "lblLabels30"
        Me.lblLabels30.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels30.Size = New System.Drawing.Size(56, 14)
        Me.lblLabels30.TabIndex = 34
        Me.lblLabels30.Text = "Field"
        '
        'lblLabels31
        '
        Me.lblLabels31.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels31.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels31.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels31.Location = New System.Drawing.Point(456, 95)
        Me.lblLabels31.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels31.Name = "lblLabels31"
        Me.lblLabels31.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels31.Size = New System.Drawing.Size(57, 14)
        Me.lblLabels31.TabIndex = 33
        Me.lblLabels31.Text = "Origin"
        '
        'lblLabels32
        '
        Me.lblLabels32.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels32.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels32.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels32.Location = New System.Drawing.Point(624, 386)
        Me.lblLabels32.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLabels32.Name = "lblLabels32"
        Me.lblLabels32.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels32.Size = New System.Drawing.Size(91, 14)
        Me.lblLabels32.TabIndex = 31
        Me.lblLabels32.Text = "Branch"
        Me.lblLabels32.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.SystemColors.Control
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.Location = New System.Drawing.Point(734, 320)
        Me.Button1.Margin = New System.Windows.Forms.Padding(2)
        Me.Button1.Name = "Button1"
        Me.Button1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button1.Size = New System.Drawing.Size(73, 50)
        Me.Button1.TabIndex = 89
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button1.UseVisualStyleBackColor = False
        '
        'CespitiCorrezione
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(813, 647)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.ComboLingua)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.NumeroFattura)
        Me.Controls.Add(Me.Option12)
        Me.Controls.Add(Me.Option11)
        Me.Controls.Add(Me.Option10)
        Me.Controls.Add(Me.DataTransazione)
        Me.Controls.Add(Me.Titolo)
        Me.Controls.Add(Me.Command2)
        Me.Controls.Add(Me.QuotaAmm)
        Me.Controls.Add(Me.Prezzo)
        Me.Controls.Add(Me.N_pn)
        Me.Controls.Add(Me.Euro)
        Me.Controls.Add(Me.Importo)
        Me.Controls.Add(Me.QuotaAmmAcc)
        Me.Controls.Add(Me.Quantita)
        Me.Controls.Add(Me.Descrizione)
        Me.Controls.Add(Me.Marca)
        Me.Controls.Add(Me.DataInstallazione)
        Me.Controls.Add(Me.DataAcquisto)
        Me.Controls.Add(Me.DataInProcedura)
        Me.Controls.Add(Me.N_Sede)
        Me.Controls.Add(Me.DCStato)
        Me.Controls.Add(Me.DCContatti)
        Me.Controls.Add(Me.DcProgettoL0)
        Me.Controls.Add(Me.DCSede)
        Me.Controls.Add(Me.DCConservazione)
        Me.Controls.Add(Me.DCBItem)
        Me.Controls.Add(Me.DcBItemFondo0)
        Me.Controls.Add(Me.DcBItemQuota0)
        Me.Controls.Add(Me.DCValute)
        Me.Controls.Add(Me.DcProcAcq)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.lblLabels8)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.lblLabels9)
        Me.Controls.Add(Me.lblLabels10)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.lblLabels11)
        Me.Controls.Add(Me.lblLabels12)
        Me.Controls.Add(Me.lblLabels13)
        Me.Controls.Add(Me.lblLabels14)
        Me.Controls.Add(Me.lblLabels15)
        Me.Controls.Add(Me.lblLabels16)
        Me.Controls.Add(Me.lblLabels17)
        Me.Controls.Add(Me.lblLabels18)
        Me.Controls.Add(Me.lblLabels19)
        Me.Controls.Add(Me.lblLabels20)
        Me.Controls.Add(Me.lblLabels21)
        Me.Controls.Add(Me.lblLabels22)
        Me.Controls.Add(Me.lblLabels23)
        Me.Controls.Add(Me.lblLabels24)
        Me.Controls.Add(Me.lblLabels25)
        Me.Controls.Add(Me.lblLabels26)
        Me.Controls.Add(Me.lblLabels27)
        Me.Controls.Add(Me.lblLabels28)
        Me.Controls.Add(Me.lblLabels29)
        Me.Controls.Add(Me.lblLabels30)
        Me.Controls.Add(Me.lblLabels31)
        Me.Controls.Add(Me.lblLabels32)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(73, 22)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "CespitiCorrezione"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Assets"
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Elenco, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
