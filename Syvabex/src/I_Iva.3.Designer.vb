Partial Class I_Iva
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(I_Iva))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.ComboBox1 = New System.Windows.Forms.ComboBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Data_report = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.NumeroFattura = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.DataFattura = New System.Windows.Forms.TextBox()
        Me.TassoCambio = New System.Windows.Forms.TextBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.DataCombo2 = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.TotaleContropartite = New System.Windows.Forms.TextBox()
        Me.IvaNonDed = New System.Windows.Forms.TextBox()
        Me.TotaleFattura = New System.Windows.Forms.TextBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.DcProgetto = New System.Windows.Forms.ComboBox()
        Me.ComboSede = New System.Windows.Forms.ComboBox()
        Me.ComboSedeAmm = New System.Windows.Forms.ComboBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Nrmov = New System.Windows.Forms.TextBox()
        Me.Data = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Eurodare = New System.Windows.Forms.TextBox()
        Me.Euroavere = New System.Windows.Forms.TextBox()
        Me.saldoeuro = New System.Windows.Forms.TextBox()
        Me.saldo = New System.Windows.Forms.TextBox()
        Me.avere = New System.Windows.Forms.TextBox()
        Me.Dare = New System.Windows.Forms.TextBox()
        Me.S_budget = New System.Windows.Forms.TextBox()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Command5 = New System.Windows.Forms.Button()
        Me.Saldo1 = New System.Windows.Forms.TextBox()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.DcBadge = New System.Windows.Forms.ComboBox()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.NrPr = New System.Windows.Forms.TextBox()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.DescrizioneRiga = New System.Windows.Forms.TextBox()
        Me.Check3 = New System.Windows.Forms.CheckBox()
        Me.TotaleCPartite = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.IvaDeducibile = New System.Windows.Forms.TextBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Option10 = New System.Windows.Forms.RadioButton()
        Me.TraIva = New System.Windows.Forms.TextBox()
        Me.Option11 = New System.Windows.Forms.RadioButton()
        Me.Detrazione = New System.Windows.Forms.TextBox()
        Me.Option12 = New System.Windows.Forms.RadioButton()
        Me.Aliquota = New System.Windows.Forms.TextBox()
        Me.DCBItem = New System.Windows.Forms.ComboBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.DCIvaTrattamento = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.ImportoPrelievi = New System.Windows.Forms.TextBox()
        Me.ImportoDepositi = New System.Windows.Forms.TextBox()
        Me.Command3 = New System.Windows.Forms.Button()
        Me.Ref_Nr = New System.Windows.Forms.TextBox()
        Me.Eurodepositi = New System.Windows.Forms.TextBox()
        Me.Europrelievi = New System.Windows.Forms.TextBox()
        Me.DataCombo3 = New System.Windows.Forms.ComboBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Elenco = New System.Data.DataTable()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Combo4 = New System.Windows.Forms.ComboBox()
        Me.DCSezionale = New System.Windows.Forms.ComboBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.DataGrid2 = New System.Windows.Forms.DataGridView()
        Me.Frame1.SuspendLayout()
        Me.Frame2.SuspendLayout()
        CType(Me.Elenco, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        'Frame1
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.CheckBox1)
        Me.Frame1.Controls.Add(Me.ComboBox1)
        Me.Frame1.Controls.Add(Me.Label37)
        Me.Frame1.Controls.Add(Me.Data_report)
        Me.Frame1.Controls.Add(Me.Label3)
        Me.Frame1.Controls.Add(Me.NumeroFattura)
        Me.Frame1.Controls.Add(Me.Label18)
        Me.Frame1.Controls.Add(Me.DataFattura)
        Me.Frame1.Controls.Add(Me.TassoCambio)
        Me.Frame1.Controls.Add(Me.Label35)
        Me.Frame1.Controls.Add(Me.DataCombo2)
        Me.Frame1.Controls.Add(Me.Label5)
        Me.Frame1.Controls.Add(Me.Label19)
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(0, 87)
        Me.Frame1.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(1177, 65)
        Me.Frame1.TabIndex = 6
        Me.Frame1.TabStop = False
        'CheckBox1
        Me.CheckBox1.BackColor = System.Drawing.SystemColors.Control
        Me.CheckBox1.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox1.ForeColor = System.Drawing.Color.Navy
        Me.CheckBox1.Location = New System.Drawing.Point(697, 43)
        Me.CheckBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckBox1.Size = New System.Drawing.Size(205, 15)
        Me.CheckBox1.TabIndex = 152
        Me.CheckBox1.Text = "Divert VAT to Governament"
        Me.CheckBox1.UseVisualStyleBackColor = False
        'ComboBox1
        Me.ComboBox1.FormattingEnabled = True
        Me.ComboBox1.Location = New System.Drawing.Point(685, 19)
        Me.ComboBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.ComboBox1.Name = "ComboBox1"
        Me.ComboBox1.Size = New System.Drawing.Size(289, 21)
        Me.ComboBox1.TabIndex = 126
        Me.ComboBox1.Text = "Select"
        'Label37
        Me.Label37.BackColor = System.Drawing.SystemColors.Control
        Me.Label37.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label37.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label37.Location = New System.Drawing.Point(507, 22)
        Me.Label37.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label37.Name = "Label37"
        Me.Label37.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label37.Size = New System.Drawing.Size(178, 15)
        Me.Label37.TabIndex = 127
        Me.Label37.Text = "Terms Of Payment"
        Me.Label37.TextAlign = System.Drawing.ContentAlignment.TopCenter
        'Data_report
        Me.Data_report.AcceptsReturn = True
        Me.Data_report.BackColor = System.Drawing.SystemColors.Window
        Me.Data_report.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Data_report.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Data_report.Location = New System.Drawing.Point(303, 40)
        Me.Data_report.Margin = New System.Windows.Forms.Padding(4)
        Me.Data_report.MaxLength = 0
        Me.Data_report.Name = "Data_report"
        Me.Data_report.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Data_report.Size = New System.Drawing.Size(85, 20)
        Me.Data_report.TabIndex = 2
        Me.Data_report.TabStop = False
        'Label3
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(200, 43)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(97, 15)
        Me.Label3.TabIndex = 59
        Me.Label3.Text = "Report Date"
        'NumeroFattura
        Me.NumeroFattura.AcceptsReturn = True
        Me.NumeroFattura.BackColor = System.Drawing.SystemColors.Window
        Me.NumeroFattura.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NumeroFattura.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NumeroFattura.Location = New System.Drawing.Point(497, 40)
        Me.NumeroFattura.Margin = New System.Windows.Forms.Padding(4)
        Me.NumeroFattura.MaxLength = 15
        Me.NumeroFattura.Name = "NumeroFattura"
        Me.NumeroFattura.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NumeroFattura.Size = New System.Drawing.Size(185, 20)
        Me.NumeroFattura.TabIndex = 3
        'Label18
        Me.Label18.BackColor = System.Drawing.SystemColors.Control
        Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label18.Location = New System.Drawing.Point(396, 43)
        Me.Label18.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(129, 15)
        Me.Label18.TabIndex = 32
        Me.Label18.Text = "Doc. Number"
        'DataFattura
        Me.DataFattura.AcceptsReturn = True
        Me.DataFattura.BackColor = System.Drawing.SystemColors.Window
        Me.DataFattura.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataFattura.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataFattura.Location = New System.Drawing.Point(90, 40)
        Me.DataFattura.Margin = New System.Windows.Forms.Padding(4)
        Me.DataFattura.MaxLength = 0
        Me.DataFattura.Name = "DataFattura"
        Me.DataFattura.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataFattura.Size = New System.Drawing.Size(85, 20)
        Me.DataFattura.TabIndex = 1
        'TassoCambio
        Me.TassoCambio.AcceptsReturn = True
        Me.TassoCambio.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TassoCambio.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TassoCambio.Enabled = False
        Me.TassoCambio.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TassoCambio.Location = New System.Drawing.Point(1079, 40)
        Me.TassoCambio.Margin = New System.Windows.Forms.Padding(4)
        Me.TassoCambio.MaxLength = 0
        Me.TassoCambio.Name = "TassoCambio"
        Me.TassoCambio.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TassoCambio.Size = New System.Drawing.Size(85, 20)
        Me.TassoCambio.TabIndex = 120
        Me.TassoCambio.TabStop = False
        Me.TassoCambio.Text = "1,00"
        Me.TassoCambio.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'Label35
        Me.Label35.BackColor = System.Drawing.SystemColors.Control
        Me.Label35.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label35.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label35.Location = New System.Drawing.Point(994, 43)
        Me.Label35.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label35.Name = "Label35"
        Me.Label35.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label35.Size = New System.Drawing.Size(87, 15)
        Me.Label35.TabIndex = 125
        Me.Label35.Text = "Exchange Rates"
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.TopCenter
        'DataCombo2
        Me.DataCombo2.FormattingEnabled = True
        Me.DataCombo2.Location = New System.Drawing.Point(90, 19)
        Me.DataCombo2.Margin = New System.Windows.Forms.Padding(4)
        Me.DataCombo2.Name = "DataCombo2"
        Me.DataCombo2.Size = New System.Drawing.Size(417, 21)
        Me.DataCombo2.TabIndex = 0
        'Label5
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(5, 21)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(87, 15)
        Me.Label5.TabIndex = 36
        Me.Label5.Text = "Supplier"
        'Label19
        Me.Label19.BackColor = System.Drawing.SystemColors.Control
        Me.Label19.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label19.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label19.Location = New System.Drawing.Point(7, 43)
        Me.Label19.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label19.Size = New System.Drawing.Size(85, 15)
        Me.Label19.TabIndex = 33
        Me.Label19.Text = "Doc. Date"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'TotaleContropartite
        Me.TotaleContropartite.AcceptsReturn = True
        Me.TotaleContropartite.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TotaleContropartite.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TotaleContropartite.Enabled = False
        Me.TotaleContropartite.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TotaleContropartite.Location = New System.Drawing.Point(1050, 48)
        Me.TotaleContropartite.Margin = New System.Windows.Forms.Padding(4)
        Me.TotaleContropartite.MaxLength = 0
        Me.TotaleContropartite.Name = "TotaleContropartite"
        Me.TotaleContropartite.ReadOnly = True
        Me.TotaleContropartite.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TotaleContropartite.Size = New System.Drawing.Size(117, 20)
        Me.TotaleContropartite.TabIndex = 143
        Me.TotaleContropartite.TabStop = False
        Me.TotaleContropartite.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'IvaNonDed
        Me.IvaNonDed.AcceptsReturn = True
        Me.IvaNonDed.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.IvaNonDed.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.IvaNonDed.Enabled = False
        Me.IvaNonDed.ForeColor = System.Drawing.SystemColors.WindowText
        Me.IvaNonDed.Location = New System.Drawing.Point(1050, 88)
        Me.IvaNonDed.Margin = New System.Windows.Forms.Padding(4)
        Me.IvaNonDed.MaxLength = 0
        Me.IvaNonDed.Name = "IvaNonDed"
        Me.IvaNonDed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.IvaNonDed.Size = New System.Drawing.Size(117, 20)
        Me.IvaNonDed.TabIndex = 142
        Me.IvaNonDed.TabStop = False
        Me.IvaNonDed.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'TotaleFattura
        Me.TotaleFattura.AcceptsReturn = True
        Me.TotaleFattura.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TotaleFattura.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TotaleFattura.Enabled = False
        Me.TotaleFattura.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TotaleFattura.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TotaleFattura.Location = New System.Drawing.Point(1050, 128)
        Me.TotaleFattura.Margin = New System.Windows.Forms.Padding(4)
        Me.TotaleFattura.MaxLength = 0
        Me.TotaleFattura.Name = "TotaleFattura"
        Me.TotaleFattura.ReadOnly = True
        Me.TotaleFattura.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TotaleFattura.Size = New System.Drawing.Size(117, 19)
        Me.TotaleFattura.TabIndex = 140
        Me.TotaleFattura.TabStop = False
        Me.TotaleFattura.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'Label38
        Me.Label38.BackColor = System.Drawing.SystemColors.Control
        Me.Label38.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label38.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label38.Location = New System.Drawing.Point(952, 91)
        Me.Label38.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label38.Name = "Label38"
        Me.Label38.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label38.Size = New System.Drawing.Size(99, 15)
        Me.Label38.TabIndex = 145
        Me.Label38.Text = "Non Ded. VAT"
        Me.Label38.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Label39
        Me.Label39.BackColor = System.Drawing.SystemColors.Control
        Me.Label39.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label39.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label39.Location = New System.Drawing.Point(952, 49)
        Me.Label39.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label39.Name = "Label39"
        Me.Label39.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label39.Size = New System.Drawing.Size(99, 15)
        Me.Label39.TabIndex = 144
        Me.Label39.Text = "Total C/Account"
        Me.Label39.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Label40
        Me.Label40.BackColor = System.Drawing.SystemColors.Control
        Me.Label40.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label40.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label40.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label40.Location = New System.Drawing.Point(932, 130)
        Me.Label40.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label40.Name = "Label40"
        Me.Label40.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label40.Size = New System.Drawing.Size(119, 15)
        Me.Label40.TabIndex = 141
        Me.Label40.Text = "Total Inv. In Euro"
        'DcProgetto
        Me.DcProgetto.FormattingEnabled = True
        Me.DcProgetto.Location = New System.Drawing.Point(90, 65)
        Me.DcProgetto.Margin = New System.Windows.Forms.Padding(4)
        Me.DcProgetto.Name = "DcProgetto"
        Me.DcProgetto.Size = New System.Drawing.Size(417, 21)
        Me.DcProgetto.TabIndex = 3
        'ComboSede
        Me.ComboSede.FormattingEnabled = True
        Me.ComboSede.Location = New System.Drawing.Point(650, 65)
        Me.ComboSede.Margin = New System.Windows.Forms.Padding(4)
        Me.ComboSede.Name = "ComboSede"
        Me.ComboSede.Size = New System.Drawing.Size(167, 21)
        Me.ComboSede.TabIndex = 4
        'ComboSedeAmm
        Me.ComboSedeAmm.FormattingEnabled = True
        Me.ComboSedeAmm.Location = New System.Drawing.Point(1012, 65)
        Me.ComboSedeAmm.Margin = New System.Windows.Forms.Padding(4)
        Me.ComboSedeAmm.Name = "ComboSedeAmm"
        Me.ComboSedeAmm.Size = New System.Drawing.Size(153, 21)
        Me.ComboSedeAmm.TabIndex = 5
        'Label29
        Me.Label29.BackColor = System.Drawing.SystemColors.Control
        Me.Label29.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label29.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label29.Location = New System.Drawing.Point(4, 68)
        Me.Label29.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label29.Name = "Label29"
        Me.Label29.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label29.Size = New System.Drawing.Size(76, 15)
        Me.Label29.TabIndex = 61
        Me.Label29.Text = "Project"
        'Label2
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(589, 47)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(139, 15)
        Me.Label2.TabIndex = 58
        Me.Label2.Text = "Record Date"
        'Label22
        Me.Label22.BackColor = System.Drawing.SystemColors.Control
        Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label22.Location = New System.Drawing.Point(512, 68)
        Me.Label22.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label22.Size = New System.Drawing.Size(140, 15)
        Me.Label22.TabIndex = 57
        Me.Label22.Text = "Branch"
        'Label1
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(846, 68)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(161, 15)
        Me.Label1.TabIndex = 56
        Me.Label1.Text = "Field"
        'Nrmov
        Me.Nrmov.AcceptsReturn = True
        Me.Nrmov.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Nrmov.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Nrmov.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Nrmov.Location = New System.Drawing.Point(1080, 44)
        Me.Nrmov.Margin = New System.Windows.Forms.Padding(4)
        Me.Nrmov.MaxLength = 0
        Me.Nrmov.Name = "Nrmov"
        Me.Nrmov.ReadOnly = True
        Me.Nrmov.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Nrmov.Size = New System.Drawing.Size(85, 20)
        Me.Nrmov.TabIndex = 55
        Me.Nrmov.TabStop = False
        'Data
        Me.Data.AcceptsReturn = True
        Me.Data.BackColor = System.Drawing.SystemColors.Window
        Me.Data.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Data.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Data.Location = New System.Drawing.Point(732, 44)
        Me.Data.Margin = New System.Windows.Forms.Padding(4)
        Me.Data.MaxLength = 0
        Me.Data.Name = "Data"
        Me.Data.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Data.Size = New System.Drawing.Size(85, 20)
        Me.Data.TabIndex = 2
        Me.Data.TabStop = False
        'Label9
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(952, 47)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(129, 15)
        Me.Label9.TabIndex = 60
        Me.Label9.Text = "Record Nr"
        'Command4
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
        Me.Command4.Location = New System.Drawing.Point(1064, 10)
        Me.Command4.Margin = New System.Windows.Forms.Padding(4)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(103, 60)
        Me.Command4.TabIndex = 27
        Me.Command4.TabStop = False
        Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command4.UseVisualStyleBackColor = False
        'Eurodare
        Me.Eurodare.AcceptsReturn = True
        Me.Eurodare.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Eurodare.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Eurodare.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Eurodare.Location = New System.Drawing.Point(56, 40)
        Me.Eurodare.Margin = New System.Windows.Forms.Padding(4)
        Me.Eurodare.MaxLength = 0
        Me.Eurodare.Name = "Eurodare"
        Me.Eurodare.ReadOnly = True
        Me.Eurodare.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Eurodare.Size = New System.Drawing.Size(96, 20)
        Me.Eurodare.TabIndex = 46
        Me.Eurodare.TabStop = False
        Me.Eurodare.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'Euroavere
        Me.Euroavere.AcceptsReturn = True
        Me.Euroavere.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Euroavere.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Euroavere.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Euroavere.Location = New System.Drawing.Point(227, 40)
        Me.Euroavere.Margin = New System.Windows.Forms.Padding(4)
        Me.Euroavere.MaxLength = 0
        Me.Euroavere.Name = "Euroavere"
        Me.Euroavere.ReadOnly = True
        Me.Euroavere.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Euroavere.Size = New System.Drawing.Size(107, 20)
        Me.Euroavere.TabIndex = 45
        Me.Euroavere.TabStop = False
        Me.Euroavere.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'saldoeuro
        Me.saldoeuro.AcceptsReturn = True
        Me.saldoeuro.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.saldoeuro.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.saldoeuro.ForeColor = System.Drawing.SystemColors.WindowText
        Me.saldoeuro.Location = New System.Drawing.Point(419, 40)
        Me.saldoeuro.Margin = New System.Windows.Forms.Padding(4)
        Me.saldoeuro.MaxLength = 0
        Me.saldoeuro.Name = "saldoeuro"
        Me.saldoeuro.ReadOnly = True
        Me.saldoeuro.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.saldoeuro.Size = New System.Drawing.Size(107, 20)
        Me.saldoeuro.TabIndex = 44
        Me.saldoeuro.TabStop = False
        Me.saldoeuro.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'saldo
        Me.saldo.AcceptsReturn = True
        Me.saldo.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.saldo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.saldo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.saldo.Location = New System.Drawing.Point(419, 20)
        Me.saldo.Margin = New System.Windows.Forms.Padding(4)
        Me.saldo.MaxLength = 0
        Me.saldo.Name = "saldo"
        Me.saldo.ReadOnly = True
        Me.saldo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.saldo.Size = New System.Drawing.Size(107, 20)
        Me.saldo.TabIndex = 43
        Me.saldo.TabStop = False
        Me.saldo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'avere
        Me.avere.AcceptsReturn = True
        Me.avere.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.avere.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.avere.ForeColor = System.Drawing.SystemColors.WindowText
        Me.avere.Location = New System.Drawing.Point(227, 20)
        Me.avere.Margin = New System.Windows.Forms.Padding(4)
        Me.avere.MaxLength = 0
        Me.avere.Name = "avere"
        Me.avere.ReadOnly = True
        Me.avere.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.avere.Size = New System.Drawing.Size(107, 20)
        Me.avere.TabIndex = 42
        Me.avere.TabStop = False
        Me.avere.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'Dare
        Me.Dare.AcceptsReturn = True
        Me.Dare.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Dare.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Dare.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Dare.Location = New System.Drawing.Point(56, 20)
        Me.Dare.Margin = New System.Windows.Forms.Padding(4)
        Me.Dare.MaxLength = 0
        Me.Dare.Name = "Dare"
        Me.Dare.ReadOnly = True
        Me.Dare.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Dare.Size = New System.Drawing.Size(96, 20)
        Me.Dare.TabIndex = 41
        Me.Dare.TabStop = False
        Me.Dare.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'S_budget
        Me.S_budget.AcceptsReturn = True
        Me.S_budget.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.S_budget.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.S_budget.ForeColor = System.Drawing.SystemColors.WindowText
        Me.S_budget.Location = New System.Drawing.Point(659, 40)
        Me.S_budget.Margin = New System.Windows.Forms.Padding(4)
        Me.S_budget.MaxLength = 0
        Me.S_budget.Name = "S_budget"
        Me.S_budget.ReadOnly = True
        Me.S_budget.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.S_budget.Size = New System.Drawing.Size(128, 20)
        Me.S_budget.TabIndex = 30
        Me.S_budget.TabStop = False
        Me.S_budget.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'Command1
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
        Me.Command1.Location = New System.Drawing.Point(824, 10)
        Me.Command1.Margin = New System.Windows.Forms.Padding(4)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(103, 60)
        Me.Command1.TabIndex = 29
        Me.Command1.TabStop = False
        Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command1.UseVisualStyleBackColor = False
        'Command5
        Me.Command5.BackColor = System.Drawing.SystemColors.Control
        Me.Command5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command5.Image = CType(resources.GetObject("Command5.Image"), System.Drawing.Image)
        Me.Command5.Location = New System.Drawing.Point(944, 10)
        Me.Command5.Margin = New System.Windows.Forms.Padding(4)
        Me.Command5.Name = "Command5"
        Me.Command5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command5.Size = New System.Drawing.Size(103, 60)
        Me.Command5.TabIndex = 28
        Me.Command5.TabStop = False
        Me.Command5.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command5.UseVisualStyleBackColor = False
        'Saldo1
        Me.Saldo1.AcceptsReturn = True
        Me.Saldo1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Saldo1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Saldo1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Saldo1.Location = New System.Drawing.Point(659, 20)
        Me.Saldo1.Margin = New System.Windows.Forms.Padding(4)
        Me.Saldo1.MaxLength = 0
        Me.Saldo1.Name = "Saldo1"
        Me.Saldo1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Saldo1.Size = New System.Drawing.Size(128, 20)
        Me.Saldo1.TabIndex = 24
        Me.Saldo1.TabStop = False
        Me.Saldo1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'Label28
        Me.Label28.BackColor = System.Drawing.SystemColors.Control
        Me.Label28.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label28.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label28.Location = New System.Drawing.Point(3, 43)
        Me.Label28.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label28.Name = "Label28"
        Me.Label28.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label28.Size = New System.Drawing.Size(108, 15)
        Me.Label28.TabIndex = 52
        Me.Label28.Text = "€  Dare"
        'Label27
        Me.Label27.BackColor = System.Drawing.SystemColors.Control
        Me.Label27.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label27.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label27.Location = New System.Drawing.Point(163, 43)
        Me.Label27.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label27.Name = "Label27"
        Me.Label27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label27.Size = New System.Drawing.Size(108, 15)
        Me.Label27.TabIndex = 51
        Me.Label27.Text = "€ Avere"
        'Label26
        Me.Label26.BackColor = System.Drawing.SystemColors.Control
        Me.Label26.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label26.Location = New System.Drawing.Point(355, 43)
        Me.Label26.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label26.Name = "Label26"
        Me.Label26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label26.Size = New System.Drawing.Size(66, 15)
        Me.Label26.TabIndex = 50
        Me.Label26.Text = "€ Balance"
        'Label8
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(365, 23)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(87, 15)
        Me.Label8.TabIndex = 49
        Me.Label8.Text = "Balance"
        'Label6
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(173, 23)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(108, 15)
        Me.Label6.TabIndex = 48
        Me.Label6.Text = "Credit"
        'Label4
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(3, 23)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(108, 15)
        Me.Label4.TabIndex = 47
        Me.Label4.Text = "Debit"
        'Label15
        Me.Label15.BackColor = System.Drawing.SystemColors.Control
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label15.Location = New System.Drawing.Point(576, 43)
        Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(75, 15)
        Me.Label15.TabIndex = 31
        Me.Label15.Text = "Budget"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Label16
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label16.Location = New System.Drawing.Point(532, 23)
        Me.Label16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label16.Size = New System.Drawing.Size(119, 15)
        Me.Label16.TabIndex = 25
        Me.Label16.Text = "Balance"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Frame2
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.DcBadge)
        Me.Frame2.Controls.Add(Me.Label43)
        Me.Frame2.Controls.Add(Me.NrPr)
        Me.Frame2.Controls.Add(Me.Label41)
        Me.Frame2.Controls.Add(Me.DescrizioneRiga)
        Me.Frame2.Controls.Add(Me.Check3)
        Me.Frame2.Controls.Add(Me.TotaleCPartite)
        Me.Frame2.Controls.Add(Me.Label25)
        Me.Frame2.Controls.Add(Me.IvaDeducibile)
        Me.Frame2.Controls.Add(Me.Label36)
        Me.Frame2.Controls.Add(Me.Label11)
        Me.Frame2.Controls.Add(Me.Option10)
        Me.Frame2.Controls.Add(Me.TraIva)
        Me.Frame2.Controls.Add(Me.TotaleContropartite)
        Me.Frame2.Controls.Add(Me.Option11)
        Me.Frame2.Controls.Add(Me.Detrazione)
        Me.Frame2.Controls.Add(Me.Label39)
        Me.Frame2.Controls.Add(Me.Option12)
        Me.Frame2.Controls.Add(Me.Aliquota)
        Me.Frame2.Controls.Add(Me.DCBItem)
        Me.Frame2.Controls.Add(Me.IvaNonDed)
        Me.Frame2.Controls.Add(Me.Label32)
        Me.Frame2.Controls.Add(Me.TotaleFattura)
        Me.Frame2.Controls.Add(Me.Label31)
        Me.Frame2.Controls.Add(Me.Label38)
        Me.Frame2.Controls.Add(Me.Label34)
        Me.Frame2.Controls.Add(Me.Label30)
        Me.Frame2.Controls.Add(Me.Label40)
        Me.Frame2.Controls.Add(Me.DCIvaTrattamento)
        Me.Frame2.Controls.Add(Me.Label10)
        Me.Frame2.Controls.Add(Me.Label33)
        Me.Frame2.Controls.Add(Me.ImportoPrelievi)
        Me.Frame2.Controls.Add(Me.ImportoDepositi)
        Me.Frame2.Controls.Add(Me.Command3)
        Me.Frame2.Controls.Add(Me.Ref_Nr)
        Me.Frame2.Controls.Add(Me.Eurodepositi)
        Me.Frame2.Controls.Add(Me.Europrelievi)
        Me.Frame2.Controls.Add(Me.DataCombo3)
        Me.Frame2.Controls.Add(Me.Label24)
        Me.Frame2.Controls.Add(Me.Label23)
        Me.Frame2.Controls.Add(Me.Label12)
        Me.Frame2.Controls.Add(Me.Label13)
        Me.Frame2.Controls.Add(Me.Label14)
        Me.Frame2.Controls.Add(Me.Label7)
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(3, 155)
        Me.Frame2.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(1177, 149)
        Me.Frame2.TabIndex = 7
        Me.Frame2.TabStop = False
        'DcBadge
        Me.DcBadge.FormattingEnabled = True
        Me.DcBadge.Location = New System.Drawing.Point(504, 65)
        Me.DcBadge.Margin = New System.Windows.Forms.Padding(4)
        Me.DcBadge.Name = "DcBadge"
        Me.DcBadge.Size = New System.Drawing.Size(319, 21)
        Me.DcBadge.TabIndex = 159
        'Label43
        Me.Label43.BackColor = System.Drawing.SystemColors.Control
        Me.Label43.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label43.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label43.Location = New System.Drawing.Point(506, 50)
        Me.Label43.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label43.Name = "Label43"
        Me.Label43.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label43.Size = New System.Drawing.Size(87, 15)
        Me.Label43.TabIndex = 160
        Me.Label43.Text = "BADGE"
        'NrPr
        Me.NrPr.AcceptsReturn = True
        Me.NrPr.BackColor = System.Drawing.SystemColors.Window
        Me.NrPr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NrPr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NrPr.Location = New System.Drawing.Point(410, 90)
        Me.NrPr.Margin = New System.Windows.Forms.Padding(4)
        Me.NrPr.MaxLength = 20
        Me.NrPr.Name = "NrPr"
        Me.NrPr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NrPr.Size = New System.Drawing.Size(128, 20)
        Me.NrPr.TabIndex = 3
        'Label41
        Me.Label41.BackColor = System.Drawing.SystemColors.Control
        Me.Label41.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label41.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label41.Location = New System.Drawing.Point(362, 93)
        Me.Label41.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label41.Name = "Label41"
        Me.Label41.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label41.Size = New System.Drawing.Size(48, 15)
        Me.Label41.TabIndex = 154
        Me.Label41.Text = "Pr.Nt."
        Me.Label41.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'DescrizioneRiga
        Me.DescrizioneRiga.AcceptsReturn = True
        Me.DescrizioneRiga.BackColor = System.Drawing.SystemColors.Window
        Me.DescrizioneRiga.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DescrizioneRiga.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DescrizioneRiga.Location = New System.Drawing.Point(13, 126)
        Me.DescrizioneRiga.Margin = New System.Windows.Forms.Padding(4)
        Me.DescrizioneRiga.MaxLength = 60
        Me.DescrizioneRiga.Name = "DescrizioneRiga"
        Me.DescrizioneRiga.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DescrizioneRiga.Size = New System.Drawing.Size(356, 20)
        Me.DescrizioneRiga.TabIndex = 4
        Me.DescrizioneRiga.TabStop = False
        'Check3
        Me.Check3.BackColor = System.Drawing.SystemColors.Control
        Me.Check3.Checked = True
        Me.Check3.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check3.Location = New System.Drawing.Point(589, 29)
        Me.Check3.Margin = New System.Windows.Forms.Padding(4)
        Me.Check3.Name = "Check3"
        Me.Check3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check3.Size = New System.Drawing.Size(139, 17)
        Me.Check3.TabIndex = 151
        Me.Check3.Text = "Fixed exchange"
        Me.Check3.UseVisualStyleBackColor = False
        Me.Check3.Visible = False
        'TotaleCPartite
        Me.TotaleCPartite.AcceptsReturn = True
        Me.TotaleCPartite.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TotaleCPartite.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TotaleCPartite.Enabled = False
        Me.TotaleCPartite.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TotaleCPartite.Location = New System.Drawing.Point(1050, 108)
        Me.TotaleCPartite.Margin = New System.Windows.Forms.Padding(4)
        Me.TotaleCPartite.MaxLength = 0
        Me.TotaleCPartite.Name = "TotaleCPartite"
        Me.TotaleCPartite.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TotaleCPartite.Size = New System.Drawing.Size(117, 20)
        Me.TotaleCPartite.TabIndex = 149
        Me.TotaleCPartite.TabStop = False
        Me.TotaleCPartite.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'Label25
        Me.Label25.BackColor = System.Drawing.SystemColors.Control
        Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label25.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label25.Location = New System.Drawing.Point(952, 111)
        Me.Label25.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label25.Name = "Label25"
        Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label25.Size = New System.Drawing.Size(99, 15)
        Me.Label25.TabIndex = 150
        Me.Label25.Text = "Total C/Account"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'IvaDeducibile
        Me.IvaDeducibile.AcceptsReturn = True
        Me.IvaDeducibile.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.IvaDeducibile.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.IvaDeducibile.Enabled = False
        Me.IvaDeducibile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.IvaDeducibile.Location = New System.Drawing.Point(1050, 68)
        Me.IvaDeducibile.Margin = New System.Windows.Forms.Padding(4)
        Me.IvaDeducibile.MaxLength = 0
        Me.IvaDeducibile.Name = "IvaDeducibile"
        Me.IvaDeducibile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.IvaDeducibile.Size = New System.Drawing.Size(117, 20)
        Me.IvaDeducibile.TabIndex = 146
        Me.IvaDeducibile.TabStop = False
        Me.IvaDeducibile.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'Label36
        Me.Label36.BackColor = System.Drawing.SystemColors.Control
        Me.Label36.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label36.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label36.Location = New System.Drawing.Point(952, 71)
        Me.Label36.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label36.Name = "Label36"
        Me.Label36.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label36.Size = New System.Drawing.Size(99, 15)
        Me.Label36.TabIndex = 148
        Me.Label36.Text = "Deductable VAT"
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        'Label11
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(13, 111)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(97, 15)
        Me.Label11.TabIndex = 22
        Me.Label11.Text = "Description"
        'Option10
        Me.Option10.BackColor = System.Drawing.SystemColors.Control
        Me.Option10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option10.Location = New System.Drawing.Point(144, 50)
        Me.Option10.Margin = New System.Windows.Forms.Padding(4)
        Me.Option10.Name = "Option10"
        Me.Option10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option10.Size = New System.Drawing.Size(23, 15)
        Me.Option10.TabIndex = 64
        Me.Option10.TabStop = True
        Me.Option10.UseVisualStyleBackColor = False
        'TraIva
        Me.TraIva.AcceptsReturn = True
        Me.TraIva.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TraIva.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TraIva.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TraIva.Location = New System.Drawing.Point(302, 29)
        Me.TraIva.Margin = New System.Windows.Forms.Padding(4)
        Me.TraIva.MaxLength = 0
        Me.TraIva.Name = "TraIva"
        Me.TraIva.ReadOnly = True
        Me.TraIva.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TraIva.Size = New System.Drawing.Size(93, 20)
        Me.TraIva.TabIndex = 117
        Me.TraIva.TabStop = False
        'Option11
        Me.Option11.BackColor = System.Drawing.SystemColors.Control
        Me.Option11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option11.Location = New System.Drawing.Point(368, 50)
        Me.Option11.Margin = New System.Windows.Forms.Padding(4)
        Me.Option11.Name = "Option11"
        Me.Option11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option11.Size = New System.Drawing.Size(23, 15)
        Me.Option11.TabIndex = 63
        Me.Option11.TabStop = True
        Me.Option11.UseVisualStyleBackColor = False
        'Detrazione
        Me.Detrazione.AcceptsReturn = True
        Me.Detrazione.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Detrazione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Detrazione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Detrazione.Location = New System.Drawing.Point(494, 29)
        Me.Detrazione.Margin = New System.Windows.Forms.Padding(4)
        Me.Detrazione.MaxLength = 0
        Me.Detrazione.Name = "Detrazione"
        Me.Detrazione.ReadOnly = True
        Me.Detrazione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Detrazione.Size = New System.Drawing.Size(79, 20)
        Me.Detrazione.TabIndex = 116
        Me.Detrazione.TabStop = False
        Me.Detrazione.Text = "100,00"
        Me.Detrazione.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'Option12
        Me.Option12.BackColor = System.Drawing.SystemColors.Control
        Me.Option12.Checked = True
        Me.Option12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option12.Location = New System.Drawing.Point(474, 50)
        Me.Option12.Margin = New System.Windows.Forms.Padding(4)
        Me.Option12.Name = "Option12"
        Me.Option12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option12.Size = New System.Drawing.Size(23, 15)
        Me.Option12.TabIndex = 62
        Me.Option12.TabStop = True
        Me.Option12.UseVisualStyleBackColor = False
        'Aliquota
        Me.Aliquota.AcceptsReturn = True
        Me.Aliquota.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Aliquota.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Aliquota.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Aliquota.Location = New System.Drawing.Point(398, 29)
        Me.Aliquota.Margin = New System.Windows.Forms.Padding(4)
        Me.Aliquota.MaxLength = 0
        Me.Aliquota.Name = "Aliquota"
        Me.Aliquota.ReadOnly = True
        Me.Aliquota.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Aliquota.Size = New System.Drawing.Size(95, 20)
        Me.Aliquota.TabIndex = 115
        Me.Aliquota.TabStop = False
        Me.Aliquota.Text = "20,00"
        Me.Aliquota.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'DCBItem
        Me.DCBItem.FormattingEnabled = True
        Me.DCBItem.Location = New System.Drawing.Point(13, 65)
        Me.DCBItem.Margin = New System.Windows.Forms.Padding(4)
        Me.DCBItem.Name = "DCBItem"
        Me.DCBItem.Size = New System.Drawing.Size(483, 21)
        Me.DCBItem.TabIndex = 1
        'Label32
        Me.Label32.BackColor = System.Drawing.SystemColors.Control
        Me.Label32.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label32.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label32.Location = New System.Drawing.Point(494, 14)
        Me.Label32.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label32.Name = "Label32"
        Me.Label32.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label32.Size = New System.Drawing.Size(87, 15)
        Me.Label32.TabIndex = 119
        Me.Label32.Text = "% Deduction"
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.TopCenter
        'Label31
        Me.Label31.BackColor = System.Drawing.SystemColors.Control
        Me.Label31.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label31.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label31.Location = New System.Drawing.Point(391, 50)
        Me.Label31.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label31.Name = "Label31"
        Me.Label31.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label31.Size = New System.Drawing.Size(83, 15)
        Me.Label31.TabIndex = 67
        Me.Label31.Text = "Clear filters"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'Label34
        Me.Label34.BackColor = System.Drawing.SystemColors.Control
        Me.Label34.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label34.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label34.Location = New System.Drawing.Point(302, 14)
        Me.Label34.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label34.Name = "Label34"
        Me.Label34.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label34.Size = New System.Drawing.Size(192, 15)
        Me.Label34.TabIndex = 118
        Me.Label34.Text = "Rate or Art.Exemption"
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.TopCenter
        'Label30
        Me.Label30.BackColor = System.Drawing.SystemColors.Control
        Me.Label30.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label30.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label30.Location = New System.Drawing.Point(167, 50)
        Me.Label30.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label30.Name = "Label30"
        Me.Label30.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label30.Size = New System.Drawing.Size(201, 15)
        Me.Label30.TabIndex = 66
        Me.Label30.Text = "Only B.Items Project A---->Z"
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'DCIvaTrattamento
        Me.DCIvaTrattamento.FormattingEnabled = True
        Me.DCIvaTrattamento.Location = New System.Drawing.Point(13, 29)
        Me.DCIvaTrattamento.Margin = New System.Windows.Forms.Padding(4)
        Me.DCIvaTrattamento.Name = "DCIvaTrattamento"
        Me.DCIvaTrattamento.Size = New System.Drawing.Size(288, 21)
        Me.DCIvaTrattamento.TabIndex = 0
        Me.DCIvaTrattamento.Text = "Select"
        'Label10
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(1, 50)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(143, 15)
        Me.Label10.TabIndex = 65
        Me.Label10.Text = "View: Digit B.Items"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'Label33
        Me.Label33.BackColor = System.Drawing.SystemColors.Control
        Me.Label33.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label33.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label33.Location = New System.Drawing.Point(13, 14)
        Me.Label33.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label33.Name = "Label33"
        Me.Label33.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label33.Size = New System.Drawing.Size(279, 15)
        Me.Label33.TabIndex = 114
        Me.Label33.Text = "Tax treatment"
        Me.Label33.TextAlign = System.Drawing.ContentAlignment.TopCenter
        'ImportoPrelievi
        Me.ImportoPrelievi.AcceptsReturn = True
        Me.ImportoPrelievi.BackColor = System.Drawing.SystemColors.Window
        Me.ImportoPrelievi.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ImportoPrelievi.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ImportoPrelievi.Location = New System.Drawing.Point(555, 126)
        Me.ImportoPrelievi.Margin = New System.Windows.Forms.Padding(4)
        Me.ImportoPrelievi.MaxLength = 0
        Me.ImportoPrelievi.Name = "ImportoPrelievi"
        Me.ImportoPrelievi.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ImportoPrelievi.Size = New System.Drawing.Size(107, 20)
        Me.ImportoPrelievi.TabIndex = 7
        Me.ImportoPrelievi.TabStop = False
        Me.ImportoPrelievi.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'ImportoDepositi
        Me.ImportoDepositi.AcceptsReturn = True
        Me.ImportoDepositi.BackColor = System.Drawing.SystemColors.Window
        Me.ImportoDepositi.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ImportoDepositi.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ImportoDepositi.Location = New System.Drawing.Point(447, 126)
        Me.ImportoDepositi.Margin = New System.Windows.Forms.Padding(4)
        Me.ImportoDepositi.MaxLength = 0
        Me.ImportoDepositi.Name = "ImportoDepositi"
        Me.ImportoDepositi.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ImportoDepositi.Size = New System.Drawing.Size(107, 20)
        Me.ImportoDepositi.TabIndex = 6
        Me.ImportoDepositi.TabStop = False
        Me.ImportoDepositi.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'Command3
        Me.Command3.BackColor = System.Drawing.SystemColors.Control
        Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command3.Image = CType(resources.GetObject("Command3.Image"), System.Drawing.Image)
        Me.Command3.Location = New System.Drawing.Point(864, 17)
        Me.Command3.Margin = New System.Windows.Forms.Padding(4)
        Me.Command3.Name = "Command3"
        Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command3.Size = New System.Drawing.Size(80, 40)
        Me.Command3.TabIndex = 26
        Me.Command3.TabStop = False
        Me.Command3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command3.UseVisualStyleBackColor = False
        'Ref_Nr
        Me.Ref_Nr.AcceptsReturn = True
        Me.Ref_Nr.BackColor = System.Drawing.SystemColors.Window
        Me.Ref_Nr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Ref_Nr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Ref_Nr.Location = New System.Drawing.Point(110, 90)
        Me.Ref_Nr.Margin = New System.Windows.Forms.Padding(4)
        Me.Ref_Nr.MaxLength = 50
        Me.Ref_Nr.Name = "Ref_Nr"
        Me.Ref_Nr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Ref_Nr.Size = New System.Drawing.Size(252, 20)
        Me.Ref_Nr.TabIndex = 2
        'Eurodepositi
        Me.Eurodepositi.AcceptsReturn = True
        Me.Eurodepositi.BackColor = System.Drawing.SystemColors.Window
        Me.Eurodepositi.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Eurodepositi.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Eurodepositi.Location = New System.Drawing.Point(663, 126)
        Me.Eurodepositi.Margin = New System.Windows.Forms.Padding(4)
        Me.Eurodepositi.MaxLength = 0
        Me.Eurodepositi.Name = "Eurodepositi"
        Me.Eurodepositi.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Eurodepositi.Size = New System.Drawing.Size(107, 20)
        Me.Eurodepositi.TabIndex = 8
        Me.Eurodepositi.TabStop = False
        Me.Eurodepositi.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'Europrelievi
        Me.Europrelievi.AcceptsReturn = True
        Me.Europrelievi.BackColor = System.Drawing.SystemColors.Window
        Me.Europrelievi.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Europrelievi.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Europrelievi.Location = New System.Drawing.Point(771, 126)
        Me.Europrelievi.Margin = New System.Windows.Forms.Padding(4)
        Me.Europrelievi.MaxLength = 0
        Me.Europrelievi.Name = "Europrelievi"
        Me.Europrelievi.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Europrelievi.Size = New System.Drawing.Size(107, 20)
        Me.Europrelievi.TabIndex = 9
        Me.Europrelievi.TabStop = False
        Me.Europrelievi.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        'DataCombo3
        Me.DataCombo3.FormattingEnabled = True
        Me.DataCombo3.Location = New System.Drawing.Point(371, 126)
        Me.DataCombo3.Margin = New System.Windows.Forms.Padding(4)
        Me.DataCombo3.Name = "DataCombo3"
        Me.DataCombo3.Size = New System.Drawing.Size(73, 21)
        Me.DataCombo3.TabIndex = 5
        'Label24
        Me.Label24.BackColor = System.Drawing.SystemColors.Control
        Me.Label24.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label24.Location = New System.Drawing.Point(569, 111)
        Me.Label24.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label24.Name = "Label24"
        Me.Label24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label24.Size = New System.Drawing.Size(97, 15)
        Me.Label24.TabIndex = 38
        Me.Label24.Text = "Credit"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.TopCenter
        'Label23
        Me.Label23.BackColor = System.Drawing.SystemColors.Control
        Me.Label23.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label23.Location = New System.Drawing.Point(484, 111)
        Me.Label23.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label23.Name = "Label23"
        Me.Label23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label23.Size = New System.Drawing.Size(55, 15)
        Me.Label23.TabIndex = 37
        Me.Label23.Text = "Debit"
        'Label12
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label12.Location = New System.Drawing.Point(13, 93)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(97, 15)
        Me.Label12.TabIndex = 21
        Me.Label12.Text = "Ref nr"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        'Label13
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(663, 111)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(107, 15)
        Me.Label13.TabIndex = 20
        Me.Label13.Text = "Debit Euro"
        'Label14
        Me.Label14.BackColor = System.Drawing.SystemColors.Control
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label14.Location = New System.Drawing.Point(776, 111)
        Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(97, 15)
        Me.Label14.TabIndex = 19
        Me.Label14.Text = "Credit Euro"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.TopCenter
        'Label7
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(371, 111)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(65, 15)
        Me.Label7.TabIndex = 18
        Me.Label7.Text = "Currency"
        'Label21
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(-87, 0)
        Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(1356, 31)
        Me.Label21.TabIndex = 17
        Me.Label21.Text = "VAT Register"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        'Combo4
        Me.Combo4.BackColor = System.Drawing.SystemColors.Window
        Me.Combo4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Combo4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo4.Location = New System.Drawing.Point(90, 44)
        Me.Combo4.Margin = New System.Windows.Forms.Padding(4)
        Me.Combo4.Name = "Combo4"
        Me.Combo4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo4.Size = New System.Drawing.Size(75, 21)
        Me.Combo4.TabIndex = 0
        'DCSezionale
        Me.DCSezionale.FormattingEnabled = True
        Me.DCSezionale.Location = New System.Drawing.Point(273, 44)
        Me.DCSezionale.Margin = New System.Windows.Forms.Padding(4)
        Me.DCSezionale.Name = "DCSezionale"
        Me.DCSezionale.Size = New System.Drawing.Size(313, 21)
        Me.DCSezionale.TabIndex = 1
        Me.DCSezionale.Text = "Select"
        'Label17
        Me.Label17.BackColor = System.Drawing.SystemColors.Control
        Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label17.Location = New System.Drawing.Point(173, 47)
        Me.Label17.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label17.Size = New System.Drawing.Size(92, 15)
        Me.Label17.TabIndex = 73
        Me.Label17.Text = "Sectional Iva"
        'Label20
        Me.Label20.BackColor = System.Drawing.SystemColors.Control
        Me.Label20.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label20.Location = New System.Drawing.Point(4, 47)
        Me.Label20.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label20.Size = New System.Drawing.Size(76, 15)
        Me.Label20.TabIndex = 72
        Me.Label20.Text = "Kind of Invoice"
        'Panel1
        Me.Panel1.Controls.Add(Me.Command4)
        Me.Panel1.Controls.Add(Me.Label16)
        Me.Panel1.Controls.Add(Me.Eurodare)
        Me.Panel1.Controls.Add(Me.Label15)
        Me.Panel1.Controls.Add(Me.Euroavere)
        Me.Panel1.Controls.Add(Me.saldoeuro)
        Me.Panel1.Controls.Add(Me.saldo)
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Controls.Add(Me.avere)
        Me.Panel1.Controls.Add(Me.Label26)
        Me.Panel1.Controls.Add(Me.Dare)
        Me.Panel1.Controls.Add(Me.Label27)
        Me.Panel1.Controls.Add(Me.S_budget)
        Me.Panel1.Controls.Add(Me.Label28)
        Me.Panel1.Controls.Add(Me.Command1)
        Me.Panel1.Controls.Add(Me.Saldo1)
        Me.Panel1.Controls.Add(Me.Command5)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Location = New System.Drawing.Point(3, 565)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1177, 80)
        Me.Panel1.TabIndex = 54
        'DataGrid2
        Me.DataGrid2.AllowUserToAddRows = False
        Me.DataGrid2.AllowUserToDeleteRows = False
        Me.DataGrid2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGrid2.Location = New System.Drawing.Point(3, 320)
        Me.DataGrid2.Name = "DataGrid2"
        Me.DataGrid2.RowTemplate.Height = 24
        Me.DataGrid2.Size = New System.Drawing.Size(1177, 239)
        Me.DataGrid2.TabIndex = 97
        'I_Iva
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1183, 662)
        Me.Controls.Add(Me.DataGrid2)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Nrmov)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.ComboSede)
        Me.Controls.Add(Me.DcProgetto)
        Me.Controls.Add(Me.ComboSedeAmm)
        Me.Controls.Add(Me.Combo4)
        Me.Controls.Add(Me.DCSezionale)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.Data)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label29)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Label21)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 84)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "I_Iva"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Npw - Non Profit World"
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        CType(Me.Elenco, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
