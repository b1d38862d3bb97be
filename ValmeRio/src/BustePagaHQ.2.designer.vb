Partial Class BustePagaHQ
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BustePagaHQ))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.BPNFrame1 = New System.Windows.Forms.GroupBox()
        Me.DcStati = New System.Windows.Forms.ComboBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.CheckLoco = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.BPNCommand5 = New System.Windows.Forms.Button()
        Me.BPNCommand1 = New System.Windows.Forms.Button()
        Me.BPNCommand4 = New System.Windows.Forms.Button()
        Me.BPNDataBusta = New System.Windows.Forms.TextBox()
        Me.BPNData = New System.Windows.Forms.TextBox()
        Me.BPNDcProgetto = New System.Windows.Forms.ComboBox()
        Me.BPNComboSede = New System.Windows.Forms.ComboBox()
        Me.BPNField = New System.Windows.Forms.ComboBox()
        Me.BPNLabel29 = New System.Windows.Forms.Label()
        Me.BPNDcValuta = New System.Windows.Forms.ComboBox()
        Me.BPNLabel3 = New System.Windows.Forms.Label()
        Me.BPNLabel2 = New System.Windows.Forms.Label()
        Me.BPNLabel22 = New System.Windows.Forms.Label()
        Me.BPNLabel1 = New System.Windows.Forms.Label()
        Me.BPNLabel5 = New System.Windows.Forms.Label()
        Me.BPNDipendente = New System.Windows.Forms.ComboBox()
        Me.BPNLabel7 = New System.Windows.Forms.Label()
        Me.Nrmov = New System.Windows.Forms.TextBox()
        Me.BPNLabel9 = New System.Windows.Forms.Label()
        Me.BPNSaldo = New System.Windows.Forms.TextBox()
        Me.BPNAvere = New System.Windows.Forms.TextBox()
        Me.BPNDare = New System.Windows.Forms.TextBox()
        Me.BPNCheck1 = New System.Windows.Forms.CheckBox()
        Me.BPNS_budget = New System.Windows.Forms.TextBox()
        Me.BPNSaldo1 = New System.Windows.Forms.TextBox()
        Me.BPNLabel8 = New System.Windows.Forms.Label()
        Me.BPNLabel6 = New System.Windows.Forms.Label()
        Me.BPNLabel4 = New System.Windows.Forms.Label()
        Me.BPNLabel20 = New System.Windows.Forms.Label()
        Me.BPNLabel15 = New System.Windows.Forms.Label()
        Me.BPNLabel16 = New System.Windows.Forms.Label()
        Me.BPNFrame2 = New System.Windows.Forms.GroupBox()
        Me.DcCreditore = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Descrizione = New System.Windows.Forms.TextBox()
        Me.CheckFC = New System.Windows.Forms.CheckBox()
        Me.Label68 = New System.Windows.Forms.Label()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.BPNOption10 = New System.Windows.Forms.RadioButton()
        Me.BPNOption11 = New System.Windows.Forms.RadioButton()
        Me.BPNOption12 = New System.Windows.Forms.RadioButton()
        Me.BPNCommand3 = New System.Windows.Forms.Button()
        Me.BPNDCBItem = New System.Windows.Forms.ComboBox()
        Me.BPNLabel31 = New System.Windows.Forms.Label()
        Me.BPNLabel30 = New System.Windows.Forms.Label()
        Me.BPNLabel10 = New System.Windows.Forms.Label()
        Me.BPNButton8 = New System.Windows.Forms.Button()
        Me.Elenco = New System.Data.DataTable()
        Me.BPNLabel21 = New System.Windows.Forms.Label()
        Me.DGBustaPaga = New System.Windows.Forms.DataGridView()
        Me.BPNPanel1 = New System.Windows.Forms.Panel()
        Me.BPNFrame1.SuspendLayout
        Me.BPNFrame2.SuspendLayout
        CType(Me.Elenco,System.ComponentModel.ISupportInitialize).BeginInit
        CType(Me.DGBustaPaga,System.ComponentModel.ISupportInitialize).BeginInit
        Me.BPNPanel1.SuspendLayout
        Me.SuspendLayout
        '
        'BPNFrame1
        '
        Me.BPNFrame1.BackColor = System.Drawing.SystemColors.Control
        Me.BPNFrame1.Controls.Add(Me.DcStati)
        Me.BPNFrame1.Controls.Add(Me.Label6)
        Me.BPNFrame1.Controls.Add(Me.CheckLoco)
        Me.BPNFrame1.Controls.Add(Me.Label2)
        Me.BPNFrame1.Controls.Add(Me.Button3)
        Me.BPNFrame1.Controls.Add(Me.Button6)
        Me.BPNFrame1.Controls.Add(Me.Button1)
        Me.BPNFrame1.Controls.Add(Me.BPNCommand5)
        Me.BPNFrame1.Controls.Add(Me.BPNCommand1)
        Me.BPNFrame1.Controls.Add(Me.BPNCommand4)
        Me.BPNFrame1.Controls.Add(Me.BPNDataBusta)
        Me.BPNFrame1.Controls.Add(Me.BPNData)
        Me.BPNFrame1.Controls.Add(Me.BPNDcProgetto)
        Me.BPNFrame1.Controls.Add(Me.BPNComboSede)
        Me.BPNFrame1.Controls.Add(Me.BPNField)
        Me.BPNFrame1.Controls.Add(Me.BPNLabel29)
        Me.BPNFrame1.Controls.Add(Me.BPNDcValuta)
        Me.BPNFrame1.Controls.Add(Me.BPNLabel3)
        Me.BPNFrame1.Controls.Add(Me.BPNLabel2)
        Me.BPNFrame1.Controls.Add(Me.BPNLabel22)
        Me.BPNFrame1.Controls.Add(Me.BPNLabel1)
        Me.BPNFrame1.Controls.Add(Me.BPNLabel5)
        Me.BPNFrame1.Controls.Add(Me.BPNDipendente)
        Me.BPNFrame1.Controls.Add(Me.BPNLabel7)
        Me.BPNFrame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BPNFrame1.Location = New System.Drawing.Point(5, 35)
        Me.BPNFrame1.Margin = New System.Windows.Forms.Padding(4)
        Me.BPNFrame1.Name = "BPNFrame1"
        Me.BPNFrame1.Padding = New System.Windows.Forms.Padding(0)
        Me.BPNFrame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPNFrame1.Size = New System.Drawing.Size(1174, 96)
        Me.BPNFrame1.TabIndex = 0
        Me.BPNFrame1.TabStop = false
        '
        'DcStati
        '
        Me.DcStati.FormattingEnabled = true
        Me.DcStati.Location = New System.Drawing.Point(267, 74)
        Me.DcStati.Name = "DcStati"
        Me.DcStati.Size = New System.Drawing.Size(306, 21)
        Me.DcStati.TabIndex = 175
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.Label6.Location = New System.Drawing.Point(135, 77)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(122, 15)
        Me.Label6.TabIndex = 176
        Me.Label6.Text = "Country"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CheckLoco
        '
        Me.CheckLoco.BackColor = System.Drawing.SystemColors.Control
        Me.CheckLoco.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckLoco.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckLoco.Location = New System.Drawing.Point(443, 15)
        Me.CheckLoco.Name = "CheckLoco"
        Me.CheckLoco.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckLoco.Size = New System.Drawing.Size(14, 15)
        Me.CheckLoco.TabIndex = 173
        Me.CheckLoco.UseVisualStyleBackColor = false
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.Label2.Location = New System.Drawing.Point(315, 15)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(128, 15)
        Me.Label2.TabIndex = 174
        Me.Label2.Text = "Local Salary"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.SystemColors.Control
        Me.Button3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Button3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"),System.Drawing.Image)
        Me.Button3.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button3.Location = New System.Drawing.Point(812, 39)
        Me.Button3.Margin = New System.Windows.Forms.Padding(4)
        Me.Button3.Name = "Button3"
        Me.Button3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button3.Size = New System.Drawing.Size(86, 55)
        Me.Button3.TabIndex = 64
        Me.Button3.Text = "Divert"
        Me.Button3.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button3.UseVisualStyleBackColor = false
        '
        'Button6
        '
        Me.Button6.BackColor = System.Drawing.SystemColors.Control
        Me.Button6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Button6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"),System.Drawing.Image)
        Me.Button6.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button6.Location = New System.Drawing.Point(977, 39)
        Me.Button6.Margin = New System.Windows.Forms.Padding(4)
        Me.Button6.Name = "Button6"
        Me.Button6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button6.Size = New System.Drawing.Size(105, 55)
        Me.Button6.TabIndex = 63
        Me.Button6.Text = "Pay Slip Standard in HQ"
        Me.Button6.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button6.UseVisualStyleBackColor = false
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.SystemColors.Control
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"),System.Drawing.Image)
        Me.Button1.Location = New System.Drawing.Point(640, 39)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4)
        Me.Button1.Name = "Button1"
        Me.Button1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button1.Size = New System.Drawing.Size(86, 55)
        Me.Button1.TabIndex = 62
        Me.Button1.TabStop = false
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button1.UseVisualStyleBackColor = false
        '
        'BPNCommand5
        '
        Me.BPNCommand5.BackColor = System.Drawing.SystemColors.Control
        Me.BPNCommand5.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPNCommand5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BPNCommand5.Image = CType(resources.GetObject("BPNCommand5.Image"),System.Drawing.Image)
        Me.BPNCommand5.Location = New System.Drawing.Point(898, 39)
        Me.BPNCommand5.Margin = New System.Windows.Forms.Padding(4)
        Me.BPNCommand5.Name = "BPNCommand5"
        Me.BPNCommand5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPNCommand5.Size = New System.Drawing.Size(78, 55)
        Me.BPNCommand5.TabIndex = 28
        Me.BPNCommand5.TabStop = false
        Me.BPNCommand5.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BPNCommand5.UseVisualStyleBackColor = false
        '
        'BPNCommand1
        '
        Me.BPNCommand1.BackColor = System.Drawing.SystemColors.Control
        Me.BPNCommand1.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPNCommand1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BPNCommand1.Image = CType(resources.GetObject("BPNCommand1.Image"),System.Drawing.Image)
        Me.BPNCommand1.Location = New System.Drawing.Point(726, 39)
        Me.BPNCommand1.Margin = New System.Windows.Forms.Padding(4)
        Me.BPNCommand1.Name = "BPNCommand1"
        Me.BPNCommand1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPNCommand1.Size = New System.Drawing.Size(86, 55)
        Me.BPNCommand1.TabIndex = 1
        Me.BPNCommand1.TabStop = false
        Me.BPNCommand1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BPNCommand1.UseVisualStyleBackColor = false
        '
        'BPNCommand4
        '
        Me.BPNCommand4.BackColor = System.Drawing.SystemColors.Control
        Me.BPNCommand4.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPNCommand4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BPNCommand4.Image = CType(resources.GetObject("BPNCommand4.Image"),System.Drawing.Image)
        Me.BPNCommand4.Location = New System.Drawing.Point(1083, 39)
        Me.BPNCommand4.Margin = New System.Windows.Forms.Padding(4)
        Me.BPNCommand4.Name = "BPNCommand4"
        Me.BPNCommand4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPNCommand4.Size = New System.Drawing.Size(86, 55)
        Me.BPNCommand4.TabIndex = 27
        Me.BPNCommand4.TabStop = false
        Me.BPNCommand4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BPNCommand4.UseVisualStyleBackColor = false
        '
        'BPNDataBusta
        '
        Me.BPNDataBusta.AcceptsReturn = true
        Me.BPNDataBusta.BackColor = System.Drawing.SystemColors.Window
        Me.BPNDataBusta.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BPNDataBusta.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BPNDataBusta.Location = New System.Drawing.Point(236, 12)
        Me.BPNDataBusta.Margin = New System.Windows.Forms.Padding(4)
        Me.BPNDataBusta.MaxLength = 0
        Me.BPNDataBusta.Name = "BPNDataBusta"
        Me.BPNDataBusta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPNDataBusta.Size = New System.Drawing.Size(72, 20)
        Me.BPNDataBusta.TabIndex = 1
        Me.BPNDataBusta.TabStop = false
        '
        'BPNData
        '
        Me.BPNData.AcceptsReturn = true
        Me.BPNData.BackColor = System.Drawing.SystemColors.Window
        Me.BPNData.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BPNData.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BPNData.Location = New System.Drawing.Point(52, 12)
        Me.BPNData.Margin = New System.Windows.Forms.Padding(4)
        Me.BPNData.MaxLength = 0
        Me.BPNData.Name = "BPNData"
        Me.BPNData.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPNData.Size = New System.Drawing.Size(72, 20)
        Me.BPNData.TabIndex = 0
        Me.BPNData.TabStop = false
        '
        'BPNDcProgetto
        '
        Me.BPNDcProgetto.FormattingEnabled = true
        Me.BPNDcProgetto.Location = New System.Drawing.Point(14, 52)
        Me.BPNDcProgetto.Margin = New System.Windows.Forms.Padding(4)
        Me.BPNDcProgetto.Name = "BPNDcProgetto"
        Me.BPNDcProgetto.Size = New System.Drawing.Size(253, 21)
        Me.BPNDcProgetto.TabIndex = 3
        '
        'BPNComboSede
        '
        Me.BPNComboSede.FormattingEnabled = true
        Me.BPNComboSede.Location = New System.Drawing.Point(267, 52)
        Me.BPNComboSede.Margin = New System.Windows.Forms.Padding(4)
        Me.BPNComboSede.Name = "BPNComboSede"
        Me.BPNComboSede.Size = New System.Drawing.Size(153, 21)
        Me.BPNComboSede.TabIndex = 4
        '
        'BPNField
        '
        Me.BPNField.FormattingEnabled = true
        Me.BPNField.Location = New System.Drawing.Point(420, 52)
        Me.BPNField.Margin = New System.Windows.Forms.Padding(4)
        Me.BPNField.Name = "BPNField"
        Me.BPNField.Size = New System.Drawing.Size(153, 21)
        Me.BPNField.TabIndex = 5
        '
        'BPNLabel29
        '
        Me.BPNLabel29.BackColor = System.Drawing.SystemColors.Control
        Me.BPNLabel29.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPNLabel29.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.BPNLabel29.Location = New System.Drawing.Point(14, 37)
        Me.BPNLabel29.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPNLabel29.Name = "BPNLabel29"
        Me.BPNLabel29.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPNLabel29.Size = New System.Drawing.Size(253, 15)
        Me.BPNLabel29.TabIndex = 61
        Me.BPNLabel29.Text = "Project"
        Me.BPNLabel29.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BPNDcValuta
        '
        Me.BPNDcValuta.FormattingEnabled = true
        Me.BPNDcValuta.Location = New System.Drawing.Point(573, 52)
        Me.BPNDcValuta.Margin = New System.Windows.Forms.Padding(4)
        Me.BPNDcValuta.Name = "BPNDcValuta"
        Me.BPNDcValuta.Size = New System.Drawing.Size(64, 21)
        Me.BPNDcValuta.TabIndex = 9
        '
        'BPNLabel3
        '
        Me.BPNLabel3.BackColor = System.Drawing.SystemColors.Control
        Me.BPNLabel3.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPNLabel3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.BPNLabel3.Location = New System.Drawing.Point(132, 15)
        Me.BPNLabel3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPNLabel3.Name = "BPNLabel3"
        Me.BPNLabel3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPNLabel3.Size = New System.Drawing.Size(101, 15)
        Me.BPNLabel3.TabIndex = 59
        Me.BPNLabel3.Text = "Report and Pay Slip Date"
        Me.BPNLabel3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BPNLabel2
        '
        Me.BPNLabel2.BackColor = System.Drawing.SystemColors.Control
        Me.BPNLabel2.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPNLabel2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.BPNLabel2.Location = New System.Drawing.Point(8, 15)
        Me.BPNLabel2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPNLabel2.Name = "BPNLabel2"
        Me.BPNLabel2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPNLabel2.Size = New System.Drawing.Size(44, 15)
        Me.BPNLabel2.TabIndex = 58
        Me.BPNLabel2.Text = "Date"
        Me.BPNLabel2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BPNLabel22
        '
        Me.BPNLabel22.BackColor = System.Drawing.SystemColors.Control
        Me.BPNLabel22.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPNLabel22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.BPNLabel22.Location = New System.Drawing.Point(267, 37)
        Me.BPNLabel22.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPNLabel22.Name = "BPNLabel22"
        Me.BPNLabel22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPNLabel22.Size = New System.Drawing.Size(153, 15)
        Me.BPNLabel22.TabIndex = 57
        Me.BPNLabel22.Text = "Branch"
        Me.BPNLabel22.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BPNLabel1
        '
        Me.BPNLabel1.BackColor = System.Drawing.SystemColors.Control
        Me.BPNLabel1.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPNLabel1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.BPNLabel1.Location = New System.Drawing.Point(420, 37)
        Me.BPNLabel1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPNLabel1.Name = "BPNLabel1"
        Me.BPNLabel1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPNLabel1.Size = New System.Drawing.Size(153, 15)
        Me.BPNLabel1.TabIndex = 56
        Me.BPNLabel1.Text = "Field"
        Me.BPNLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BPNLabel5
        '
        Me.BPNLabel5.BackColor = System.Drawing.SystemColors.Control
        Me.BPNLabel5.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPNLabel5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.BPNLabel5.Location = New System.Drawing.Point(457, 15)
        Me.BPNLabel5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPNLabel5.Name = "BPNLabel5"
        Me.BPNLabel5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPNLabel5.Size = New System.Drawing.Size(153, 15)
        Me.BPNLabel5.TabIndex = 36
        Me.BPNLabel5.Text = "Staff (F7 - ALL)"
        Me.BPNLabel5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'BPNDipendente
        '
        Me.BPNDipendente.FormattingEnabled = true
        Me.BPNDipendente.Location = New System.Drawing.Point(618, 12)
        Me.BPNDipendente.Margin = New System.Windows.Forms.Padding(4)
        Me.BPNDipendente.Name = "BPNDipendente"
        Me.BPNDipendente.Size = New System.Drawing.Size(319, 21)
        Me.BPNDipendente.TabIndex = 2
        '
        'BPNLabel7
        '
        Me.BPNLabel7.BackColor = System.Drawing.SystemColors.Control
        Me.BPNLabel7.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPNLabel7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.BPNLabel7.Location = New System.Drawing.Point(573, 37)
        Me.BPNLabel7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPNLabel7.Name = "BPNLabel7"
        Me.BPNLabel7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPNLabel7.Size = New System.Drawing.Size(50, 15)
        Me.BPNLabel7.TabIndex = 18
        Me.BPNLabel7.Text = "Currency"
        Me.BPNLabel7.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Nrmov
        '
        Me.Nrmov.AcceptsReturn = true
        Me.Nrmov.BackColor = System.Drawing.Color.FromArgb(CType(CType(255,Byte),Integer), CType(CType(255,Byte),Integer), CType(CType(192,Byte),Integer))
        Me.Nrmov.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Nrmov.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Nrmov.Location = New System.Drawing.Point(646, 10)
        Me.Nrmov.Margin = New System.Windows.Forms.Padding(4)
        Me.Nrmov.MaxLength = 0
        Me.Nrmov.Name = "Nrmov"
        Me.Nrmov.ReadOnly = true
        Me.Nrmov.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Nrmov.Size = New System.Drawing.Size(85, 20)
        Me.Nrmov.TabIndex = 55
        Me.Nrmov.TabStop = false
        '
        'BPNLabel9
        '
        Me.BPNLabel9.BackColor = System.Drawing.SystemColors.Control
        Me.BPNLabel9.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPNLabel9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.BPNLabel9.Location = New System.Drawing.Point(517, 13)
        Me.BPNLabel9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPNLabel9.Name = "BPNLabel9"
        Me.BPNLabel9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPNLabel9.Size = New System.Drawing.Size(129, 15)
        Me.BPNLabel9.TabIndex = 60
        Me.BPNLabel9.Text = "Record Nr"
        Me.BPNLabel9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BPNSaldo
        '
        Me.BPNSaldo.AcceptsReturn = true
        Me.BPNSaldo.BackColor = System.Drawing.Color.FromArgb(CType(CType(255,Byte),Integer), CType(CType(255,Byte),Integer), CType(CType(192,Byte),Integer))
        Me.BPNSaldo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BPNSaldo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BPNSaldo.Location = New System.Drawing.Point(410, 10)
        Me.BPNSaldo.Margin = New System.Windows.Forms.Padding(4)
        Me.BPNSaldo.MaxLength = 0
        Me.BPNSaldo.Name = "BPNSaldo"
        Me.BPNSaldo.ReadOnly = true
        Me.BPNSaldo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPNSaldo.Size = New System.Drawing.Size(107, 20)
        Me.BPNSaldo.TabIndex = 43
        Me.BPNSaldo.TabStop = false
        Me.BPNSaldo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BPNAvere
        '
        Me.BPNAvere.AcceptsReturn = true
        Me.BPNAvere.BackColor = System.Drawing.Color.FromArgb(CType(CType(255,Byte),Integer), CType(CType(255,Byte),Integer), CType(CType(192,Byte),Integer))
        Me.BPNAvere.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BPNAvere.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BPNAvere.Location = New System.Drawing.Point(228, 10)
        Me.BPNAvere.Margin = New System.Windows.Forms.Padding(4)
        Me.BPNAvere.MaxLength = 0
        Me.BPNAvere.Name = "BPNAvere"
        Me.BPNAvere.ReadOnly = true
        Me.BPNAvere.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPNAvere.Size = New System.Drawing.Size(107, 20)
        Me.BPNAvere.TabIndex = 42
        Me.BPNAvere.TabStop = false
        Me.BPNAvere.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BPNDare
        '
        Me.BPNDare.AcceptsReturn = true
        Me.BPNDare.BackColor = System.Drawing.Color.FromArgb(CType(CType(255,Byte),Integer), CType(CType(255,Byte),Integer), CType(CType(192,Byte),Integer))
        Me.BPNDare.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BPNDare.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BPNDare.Location = New System.Drawing.Point(67, 10)
        Me.BPNDare.Margin = New System.Windows.Forms.Padding(4)
        Me.BPNDare.MaxLength = 0
        Me.BPNDare.Name = "BPNDare"
        Me.BPNDare.ReadOnly = true
        Me.BPNDare.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPNDare.Size = New System.Drawing.Size(96, 20)
        Me.BPNDare.TabIndex = 41
        Me.BPNDare.TabStop = false
        Me.BPNDare.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BPNCheck1
        '
        Me.BPNCheck1.BackColor = System.Drawing.SystemColors.Control
        Me.BPNCheck1.Checked = true
        Me.BPNCheck1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.BPNCheck1.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPNCheck1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BPNCheck1.Location = New System.Drawing.Point(1140, 11)
        Me.BPNCheck1.Margin = New System.Windows.Forms.Padding(4)
        Me.BPNCheck1.Name = "BPNCheck1"
        Me.BPNCheck1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPNCheck1.Size = New System.Drawing.Size(23, 21)
        Me.BPNCheck1.TabIndex = 34
        Me.BPNCheck1.UseVisualStyleBackColor = false
        Me.BPNCheck1.Visible = false
        '
        'BPNS_budget
        '
        Me.BPNS_budget.AcceptsReturn = true
        Me.BPNS_budget.BackColor = System.Drawing.Color.FromArgb(CType(CType(192,Byte),Integer), CType(CType(255,Byte),Integer), CType(CType(255,Byte),Integer))
        Me.BPNS_budget.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BPNS_budget.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BPNS_budget.Location = New System.Drawing.Point(762, 30)
        Me.BPNS_budget.Margin = New System.Windows.Forms.Padding(4)
        Me.BPNS_budget.MaxLength = 0
        Me.BPNS_budget.Name = "BPNS_budget"
        Me.BPNS_budget.ReadOnly = true
        Me.BPNS_budget.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPNS_budget.Size = New System.Drawing.Size(128, 20)
        Me.BPNS_budget.TabIndex = 30
        Me.BPNS_budget.TabStop = false
        Me.BPNS_budget.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BPNSaldo1
        '
        Me.BPNSaldo1.AcceptsReturn = true
        Me.BPNSaldo1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192,Byte),Integer), CType(CType(255,Byte),Integer), CType(CType(255,Byte),Integer))
        Me.BPNSaldo1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.BPNSaldo1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.BPNSaldo1.Location = New System.Drawing.Point(626, 30)
        Me.BPNSaldo1.Margin = New System.Windows.Forms.Padding(4)
        Me.BPNSaldo1.MaxLength = 0
        Me.BPNSaldo1.Name = "BPNSaldo1"
        Me.BPNSaldo1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPNSaldo1.Size = New System.Drawing.Size(128, 20)
        Me.BPNSaldo1.TabIndex = 24
        Me.BPNSaldo1.TabStop = false
        Me.BPNSaldo1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'BPNLabel8
        '
        Me.BPNLabel8.BackColor = System.Drawing.SystemColors.Control
        Me.BPNLabel8.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPNLabel8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.BPNLabel8.Location = New System.Drawing.Point(335, 13)
        Me.BPNLabel8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPNLabel8.Name = "BPNLabel8"
        Me.BPNLabel8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPNLabel8.Size = New System.Drawing.Size(75, 15)
        Me.BPNLabel8.TabIndex = 49
        Me.BPNLabel8.Text = "Balance"
        Me.BPNLabel8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BPNLabel6
        '
        Me.BPNLabel6.BackColor = System.Drawing.SystemColors.Control
        Me.BPNLabel6.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPNLabel6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.BPNLabel6.Location = New System.Drawing.Point(163, 13)
        Me.BPNLabel6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPNLabel6.Name = "BPNLabel6"
        Me.BPNLabel6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPNLabel6.Size = New System.Drawing.Size(65, 15)
        Me.BPNLabel6.TabIndex = 48
        Me.BPNLabel6.Text = "Credit"
        Me.BPNLabel6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BPNLabel4
        '
        Me.BPNLabel4.BackColor = System.Drawing.SystemColors.Control
        Me.BPNLabel4.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPNLabel4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.BPNLabel4.Location = New System.Drawing.Point(10, 13)
        Me.BPNLabel4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPNLabel4.Name = "BPNLabel4"
        Me.BPNLabel4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPNLabel4.Size = New System.Drawing.Size(57, 15)
        Me.BPNLabel4.TabIndex = 47
        Me.BPNLabel4.Text = "Debit"
        Me.BPNLabel4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BPNLabel20
        '
        Me.BPNLabel20.BackColor = System.Drawing.SystemColors.Control
        Me.BPNLabel20.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPNLabel20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.BPNLabel20.Location = New System.Drawing.Point(995, 13)
        Me.BPNLabel20.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPNLabel20.Name = "BPNLabel20"
        Me.BPNLabel20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPNLabel20.Size = New System.Drawing.Size(130, 16)
        Me.BPNLabel20.TabIndex = 35
        Me.BPNLabel20.Text = "Enter timetable automatically"
        Me.BPNLabel20.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.BPNLabel20.Visible = false
        '
        'BPNLabel15
        '
        Me.BPNLabel15.BackColor = System.Drawing.SystemColors.Control
        Me.BPNLabel15.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPNLabel15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.BPNLabel15.Location = New System.Drawing.Point(761, 11)
        Me.BPNLabel15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPNLabel15.Name = "BPNLabel15"
        Me.BPNLabel15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPNLabel15.Size = New System.Drawing.Size(128, 15)
        Me.BPNLabel15.TabIndex = 31
        Me.BPNLabel15.Text = "Budget"
        Me.BPNLabel15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BPNLabel16
        '
        Me.BPNLabel16.BackColor = System.Drawing.SystemColors.Control
        Me.BPNLabel16.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPNLabel16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.BPNLabel16.Location = New System.Drawing.Point(628, 11)
        Me.BPNLabel16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPNLabel16.Name = "BPNLabel16"
        Me.BPNLabel16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPNLabel16.Size = New System.Drawing.Size(128, 15)
        Me.BPNLabel16.TabIndex = 25
        Me.BPNLabel16.Text = "Balance"
        Me.BPNLabel16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BPNFrame2
        '
        Me.BPNFrame2.BackColor = System.Drawing.SystemColors.Control
        Me.BPNFrame2.Controls.Add(Me.DcCreditore)
        Me.BPNFrame2.Controls.Add(Me.Label5)
        Me.BPNFrame2.Controls.Add(Me.Label1)
        Me.BPNFrame2.Controls.Add(Me.Descrizione)
        Me.BPNFrame2.Controls.Add(Me.CheckFC)
        Me.BPNFrame2.Controls.Add(Me.Label68)
        Me.BPNFrame2.Controls.Add(Me.Button2)
        Me.BPNFrame2.Controls.Add(Me.BPNOption10)
        Me.BPNFrame2.Controls.Add(Me.BPNOption11)
        Me.BPNFrame2.Controls.Add(Me.BPNOption12)
        Me.BPNFrame2.Controls.Add(Me.BPNCommand3)
        Me.BPNFrame2.Controls.Add(Me.BPNS_budget)
        Me.BPNFrame2.Controls.Add(Me.BPNLabel16)
        Me.BPNFrame2.Controls.Add(Me.BPNSaldo1)
        Me.BPNFrame2.Controls.Add(Me.BPNLabel15)
        Me.BPNFrame2.Controls.Add(Me.BPNDCBItem)
        Me.BPNFrame2.Controls.Add(Me.BPNLabel31)
        Me.BPNFrame2.Controls.Add(Me.BPNLabel30)
        Me.BPNFrame2.Controls.Add(Me.BPNLabel10)
        Me.BPNFrame2.Controls.Add(Me.BPNButton8)
        Me.BPNFrame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BPNFrame2.Location = New System.Drawing.Point(6, 139)
        Me.BPNFrame2.Margin = New System.Windows.Forms.Padding(4)
        Me.BPNFrame2.Name = "BPNFrame2"
        Me.BPNFrame2.Padding = New System.Windows.Forms.Padding(0)
        Me.BPNFrame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPNFrame2.Size = New System.Drawing.Size(1174, 87)
        Me.BPNFrame2.TabIndex = 1
        Me.BPNFrame2.TabStop = false
        '
        'DcCreditore
        '
        Me.DcCreditore.FormattingEnabled = true
        Me.DcCreditore.Location = New System.Drawing.Point(123, 56)
        Me.DcCreditore.Margin = New System.Windows.Forms.Padding(4)
        Me.DcCreditore.Name = "DcCreditore"
        Me.DcCreditore.Size = New System.Drawing.Size(319, 21)
        Me.DcCreditore.TabIndex = 175
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.Label5.Location = New System.Drawing.Point(28, 59)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(87, 15)
        Me.Label5.TabIndex = 176
        Me.Label5.Text = "Receiver"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.Label1.Location = New System.Drawing.Point(445, 59)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(93, 15)
        Me.Label1.TabIndex = 174
        Me.Label1.Text = "Description"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Descrizione
        '
        Me.Descrizione.AcceptsReturn = true
        Me.Descrizione.BackColor = System.Drawing.SystemColors.Window
        Me.Descrizione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Descrizione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Descrizione.Location = New System.Drawing.Point(552, 56)
        Me.Descrizione.Margin = New System.Windows.Forms.Padding(4)
        Me.Descrizione.MaxLength = 0
        Me.Descrizione.Name = "Descrizione"
        Me.Descrizione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Descrizione.Size = New System.Drawing.Size(338, 20)
        Me.Descrizione.TabIndex = 173
        Me.Descrizione.TabStop = false
        '
        'CheckFC
        '
        Me.CheckFC.BackColor = System.Drawing.SystemColors.Control
        Me.CheckFC.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckFC.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckFC.Location = New System.Drawing.Point(60, 33)
        Me.CheckFC.Name = "CheckFC"
        Me.CheckFC.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckFC.Size = New System.Drawing.Size(14, 15)
        Me.CheckFC.TabIndex = 171
        Me.CheckFC.UseVisualStyleBackColor = false
        '
        'Label68
        '
        Me.Label68.BackColor = System.Drawing.SystemColors.Control
        Me.Label68.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label68.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.Label68.Location = New System.Drawing.Point(3, 11)
        Me.Label68.Name = "Label68"
        Me.Label68.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label68.Size = New System.Drawing.Size(129, 15)
        Me.Label68.TabIndex = 172
        Me.Label68.Text = "Add Single Row"
        Me.Label68.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.SystemColors.Control
        Me.Button2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"),System.Drawing.Image)
        Me.Button2.Location = New System.Drawing.Point(905, 31)
        Me.Button2.Margin = New System.Windows.Forms.Padding(4)
        Me.Button2.Name = "Button2"
        Me.Button2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button2.Size = New System.Drawing.Size(112, 46)
        Me.Button2.TabIndex = 69
        Me.Button2.TabStop = false
        Me.Button2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button2.UseVisualStyleBackColor = false
        '
        'BPNOption10
        '
        Me.BPNOption10.BackColor = System.Drawing.SystemColors.Control
        Me.BPNOption10.Checked = true
        Me.BPNOption10.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPNOption10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BPNOption10.Location = New System.Drawing.Point(283, 11)
        Me.BPNOption10.Margin = New System.Windows.Forms.Padding(4)
        Me.BPNOption10.Name = "BPNOption10"
        Me.BPNOption10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPNOption10.Size = New System.Drawing.Size(23, 15)
        Me.BPNOption10.TabIndex = 64
        Me.BPNOption10.TabStop = true
        Me.BPNOption10.UseVisualStyleBackColor = false
        '
        'BPNOption11
        '
        Me.BPNOption11.BackColor = System.Drawing.SystemColors.Control
        Me.BPNOption11.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPNOption11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BPNOption11.Location = New System.Drawing.Point(480, 11)
        Me.BPNOption11.Margin = New System.Windows.Forms.Padding(4)
        Me.BPNOption11.Name = "BPNOption11"
        Me.BPNOption11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPNOption11.Size = New System.Drawing.Size(23, 15)
        Me.BPNOption11.TabIndex = 63
        Me.BPNOption11.UseVisualStyleBackColor = false
        '
        'BPNOption12
        '
        Me.BPNOption12.BackColor = System.Drawing.SystemColors.Control
        Me.BPNOption12.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPNOption12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BPNOption12.Location = New System.Drawing.Point(599, 11)
        Me.BPNOption12.Margin = New System.Windows.Forms.Padding(4)
        Me.BPNOption12.Name = "BPNOption12"
        Me.BPNOption12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPNOption12.Size = New System.Drawing.Size(19, 15)
        Me.BPNOption12.TabIndex = 62
        Me.BPNOption12.UseVisualStyleBackColor = false
        '
        'BPNCommand3
        '
        Me.BPNCommand3.BackColor = System.Drawing.SystemColors.Control
        Me.BPNCommand3.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPNCommand3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BPNCommand3.Image = CType(resources.GetObject("BPNCommand3.Image"),System.Drawing.Image)
        Me.BPNCommand3.Location = New System.Drawing.Point(1055, 31)
        Me.BPNCommand3.Margin = New System.Windows.Forms.Padding(4)
        Me.BPNCommand3.Name = "BPNCommand3"
        Me.BPNCommand3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPNCommand3.Size = New System.Drawing.Size(106, 46)
        Me.BPNCommand3.TabIndex = 26
        Me.BPNCommand3.TabStop = false
        Me.BPNCommand3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BPNCommand3.UseVisualStyleBackColor = false
        '
        'BPNDCBItem
        '
        Me.BPNDCBItem.FormattingEnabled = true
        Me.BPNDCBItem.Location = New System.Drawing.Point(123, 30)
        Me.BPNDCBItem.Margin = New System.Windows.Forms.Padding(4)
        Me.BPNDCBItem.Name = "BPNDCBItem"
        Me.BPNDCBItem.Size = New System.Drawing.Size(495, 21)
        Me.BPNDCBItem.TabIndex = 0
        '
        'BPNLabel31
        '
        Me.BPNLabel31.BackColor = System.Drawing.SystemColors.Control
        Me.BPNLabel31.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPNLabel31.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.BPNLabel31.Location = New System.Drawing.Point(511, 11)
        Me.BPNLabel31.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPNLabel31.Name = "BPNLabel31"
        Me.BPNLabel31.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPNLabel31.Size = New System.Drawing.Size(89, 15)
        Me.BPNLabel31.TabIndex = 67
        Me.BPNLabel31.Text = "Clear filters"
        Me.BPNLabel31.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BPNLabel30
        '
        Me.BPNLabel30.BackColor = System.Drawing.SystemColors.Control
        Me.BPNLabel30.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPNLabel30.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.BPNLabel30.Location = New System.Drawing.Point(299, 11)
        Me.BPNLabel30.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPNLabel30.Name = "BPNLabel30"
        Me.BPNLabel30.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPNLabel30.Size = New System.Drawing.Size(204, 15)
        Me.BPNLabel30.TabIndex = 66
        Me.BPNLabel30.Text = "Only B.Items Project A---->Z"
        Me.BPNLabel30.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BPNLabel10
        '
        Me.BPNLabel10.BackColor = System.Drawing.SystemColors.Control
        Me.BPNLabel10.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPNLabel10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.BPNLabel10.Location = New System.Drawing.Point(126, 11)
        Me.BPNLabel10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPNLabel10.Name = "BPNLabel10"
        Me.BPNLabel10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPNLabel10.Size = New System.Drawing.Size(171, 15)
        Me.BPNLabel10.TabIndex = 65
        Me.BPNLabel10.Text = "View: Digit B.Items"
        Me.BPNLabel10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BPNButton8
        '
        Me.BPNButton8.BackColor = System.Drawing.SystemColors.Control
        Me.BPNButton8.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPNButton8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BPNButton8.Image = CType(resources.GetObject("BPNButton8.Image"),System.Drawing.Image)
        Me.BPNButton8.Location = New System.Drawing.Point(992, 9)
        Me.BPNButton8.Margin = New System.Windows.Forms.Padding(4)
        Me.BPNButton8.Name = "BPNButton8"
        Me.BPNButton8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPNButton8.Size = New System.Drawing.Size(86, 20)
        Me.BPNButton8.TabIndex = 68
        Me.BPNButton8.TabStop = false
        Me.BPNButton8.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BPNButton8.UseVisualStyleBackColor = false
        Me.BPNButton8.Visible = false
        '
        'BPNLabel21
        '
        Me.BPNLabel21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128,Byte),Integer), CType(CType(128,Byte),Integer), CType(CType(255,Byte),Integer))
        Me.BPNLabel21.Cursor = System.Windows.Forms.Cursors.Default
        Me.BPNLabel21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.BPNLabel21.ForeColor = System.Drawing.Color.White
        Me.BPNLabel21.Location = New System.Drawing.Point(-87, 0)
        Me.BPNLabel21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BPNLabel21.Name = "BPNLabel21"
        Me.BPNLabel21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.BPNLabel21.Size = New System.Drawing.Size(1356, 31)
        Me.BPNLabel21.TabIndex = 17
        Me.BPNLabel21.Text = "Pay Slip"
        Me.BPNLabel21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DGBustaPaga
        '
        Me.DGBustaPaga.AllowUserToAddRows = false
        Me.DGBustaPaga.AllowUserToDeleteRows = false
        Me.DGBustaPaga.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGBustaPaga.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DGBustaPaga.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DGBustaPaga.DefaultCellStyle = DataGridViewCellStyle2
        Me.DGBustaPaga.Location = New System.Drawing.Point(6, 244)
        Me.DGBustaPaga.Name = "DGBustaPaga"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGBustaPaga.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.DGBustaPaga.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.FromArgb(CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer), CType(CType(224,Byte),Integer))
        Me.DGBustaPaga.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.DGBustaPaga.RowTemplate.Height = 18
        Me.DGBustaPaga.Size = New System.Drawing.Size(1172, 320)
        Me.DGBustaPaga.TabIndex = 2
        '
        'BPNPanel1
        '
        Me.BPNPanel1.Controls.Add(Me.Nrmov)
        Me.BPNPanel1.Controls.Add(Me.BPNAvere)
        Me.BPNPanel1.Controls.Add(Me.BPNLabel9)
        Me.BPNPanel1.Controls.Add(Me.BPNLabel8)
        Me.BPNPanel1.Controls.Add(Me.BPNSaldo)
        Me.BPNPanel1.Controls.Add(Me.BPNLabel6)
        Me.BPNPanel1.Controls.Add(Me.BPNLabel4)
        Me.BPNPanel1.Controls.Add(Me.BPNDare)
        Me.BPNPanel1.Controls.Add(Me.BPNLabel20)
        Me.BPNPanel1.Controls.Add(Me.BPNCheck1)
        Me.BPNPanel1.Location = New System.Drawing.Point(0, 570)
        Me.BPNPanel1.Name = "BPNPanel1"
        Me.BPNPanel1.Size = New System.Drawing.Size(1174, 41)
        Me.BPNPanel1.TabIndex = 3
        '
        'BustePagaHQ
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1182, 614)
        Me.Controls.Add(Me.BPNPanel1)
        Me.Controls.Add(Me.DGBustaPaga)
        Me.Controls.Add(Me.BPNFrame1)
        Me.Controls.Add(Me.BPNFrame2)
        Me.Controls.Add(Me.BPNLabel21)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 84)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "BustePagaHQ"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Npw - Non Profit World"
        Me.BPNFrame1.ResumeLayout(false)
        Me.BPNFrame1.PerformLayout
        Me.BPNFrame2.ResumeLayout(false)
        Me.BPNFrame2.PerformLayout
        CType(Me.Elenco,System.ComponentModel.ISupportInitialize).EndInit
        CType(Me.DGBustaPaga,System.ComponentModel.ISupportInitialize).EndInit
        Me.BPNPanel1.ResumeLayout(false)
        Me.BPNPanel1.PerformLayout
        Me.ResumeLayout(false)

    End Sub
End Class
