Partial Class GestioneBustePagaLocoCorrezione_14
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GestioneBustePagaLocoCorrezione_14))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ComboLingua = New System.Windows.Forms.ComboBox()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.NrPr = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.eurodepositi = New System.Windows.Forms.TextBox()
        Me.Ref_nr = New System.Windows.Forms.TextBox()
        Me.IrpefLorda = New System.Windows.Forms.TextBox()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.NumeroTransazione = New System.Windows.Forms.TextBox()
        Me.Oneri4 = New System.Windows.Forms.TextBox()
        Me.Oneri3 = New System.Windows.Forms.TextBox()
        Me.Oneri2 = New System.Windows.Forms.TextBox()
        Me.Oneri1 = New System.Windows.Forms.TextBox()
        Me.Oneri0 = New System.Windows.Forms.TextBox()
        Me.OneriOng1 = New System.Windows.Forms.TextBox()
        Me.OneriOng2 = New System.Windows.Forms.TextBox()
        Me.OneriOng3 = New System.Windows.Forms.TextBox()
        Me.OneriOng4 = New System.Windows.Forms.TextBox()
        Me.Option12 = New System.Windows.Forms.RadioButton()
        Me.Option11 = New System.Windows.Forms.RadioButton()
        Me.Option10 = New System.Windows.Forms.RadioButton()
        Me.DataCombo4 = New System.Windows.Forms.ComboBox()
        Me.CampoDes = New System.Windows.Forms.ComboBox()
        Me.ComboSedeAmm = New System.Windows.Forms.ComboBox()
        Me.ComboSede = New System.Windows.Forms.ComboBox()
        Me.DcProgetto = New System.Windows.Forms.ComboBox()
        Me.DCBItem = New System.Windows.Forms.ComboBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.LabelOneri4 = New System.Windows.Forms.Label()
        Me.LabelOneri3 = New System.Windows.Forms.Label()
        Me.LabelOneri2 = New System.Windows.Forms.Label()
        Me.LabelOneri1 = New System.Windows.Forms.Label()
        Me.LabelOneri0 = New System.Windows.Forms.Label()
        Me.LabelSa = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.OneriOng0 = New System.Windows.Forms.TextBox()
        Me.Label99 = New System.Windows.Forms.Label()
        Me.Combo1 = New System.Windows.Forms.ComboBox()
        Me.datareport = New System.Windows.Forms.TextBox()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.Saldo1 = New System.Windows.Forms.TextBox()
        Me.S_budget = New System.Windows.Forms.TextBox()
        Me.EmolumentoLordo = New System.Windows.Forms.TextBox()
        Me.Command5 = New System.Windows.Forms.Button()
        Me.Balance = New System.Windows.Forms.TextBox()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.Acconti = New System.Windows.Forms.TextBox()
        Me.DataPagamento = New System.Windows.Forms.TextBox()
        Me.DescrizionePagamento = New System.Windows.Forms.TextBox()
        Me.DataReportPag = New System.Windows.Forms.TextBox()
        Me.DataCombo3 = New System.Windows.Forms.ComboBox()
        Me.DcContoCp = New System.Windows.Forms.ComboBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Command3 = New System.Windows.Forms.Button()
        Me.TotaleAcconti = New System.Windows.Forms.TextBox()
        Me.EmolumentoNetto = New System.Windows.Forms.TextBox()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.N_Pagamento = New System.Windows.Forms.TextBox()
        Me.DataGrid2 = New System.Windows.Forms.DataGridView()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.campi_xls = New System.Data.DataTable()
        Me.databusta = New System.Windows.Forms.TextBox()
        Me.DataCombo1 = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Command7 = New System.Windows.Forms.Button()
        Me.Frame1.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.Frame3.SuspendLayout()
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.campi_xls, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ComboLingua
        '
        Me.ComboLingua.BackColor = System.Drawing.SystemColors.Window
        Me.ComboLingua.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComboLingua.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ComboLingua.Location = New System.Drawing.Point(0, 2)
        Me.ComboLingua.Name = "ComboLingua"
        Me.ComboLingua.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboLingua.Size = New System.Drawing.Size(41, 21)
        Me.ComboLingua.TabIndex = 89
        Me.ComboLingua.Text = "IT"
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.NrPr)
        Me.Frame1.Controls.Add(Me.Label23)
        Me.Frame1.Controls.Add(Me.eurodepositi)
        Me.Frame1.Controls.Add(Me.Ref_nr)
        Me.Frame1.Controls.Add(Me.IrpefLorda)
        Me.Frame1.Controls.Add(Me.Command2)
        Me.Frame1.Controls.Add(Me.NumeroTransazione)
        Me.Frame1.Controls.Add(Me.Oneri4)
        Me.Frame1.Controls.Add(Me.Oneri3)
        Me.Frame1.Controls.Add(Me.Oneri2)
        Me.Frame1.Controls.Add(Me.Oneri1)
        Me.Frame1.Controls.Add(Me.Oneri0)
        Me.Frame1.Controls.Add(Me.OneriOng1)
        Me.Frame1.Controls.Add(Me.OneriOng2)
        Me.Frame1.Controls.Add(Me.OneriOng3)
        Me.Frame1.Controls.Add(Me.OneriOng4)
        Me.Frame1.Controls.Add(Me.Option12)
        Me.Frame1.Controls.Add(Me.Option11)
        Me.Frame1.Controls.Add(Me.Option10)
        Me.Frame1.Controls.Add(Me.DataCombo4)
        Me.Frame1.Controls.Add(Me.CampoDes)
        Me.Frame1.Controls.Add(Me.ComboSedeAmm)
        Me.Frame1.Controls.Add(Me.ComboSede)
        Me.Frame1.Controls.Add(Me.DcProgetto)
        Me.Frame1.Controls.Add(Me.DCBItem)
        Me.Frame1.Controls.Add(Me.Label35)
        Me.Frame1.Controls.Add(Me.LabelOneri4)
        Me.Frame1.Controls.Add(Me.LabelOneri3)
        Me.Frame1.Controls.Add(Me.LabelOneri2)
        Me.Frame1.Controls.Add(Me.LabelOneri1)
        Me.Frame1.Controls.Add(Me.LabelOneri0)
        Me.Frame1.Controls.Add(Me.LabelSa)
        Me.Frame1.Controls.Add(Me.Label31)
        Me.Frame1.Controls.Add(Me.Label30)
        Me.Frame1.Controls.Add(Me.Label24)
        Me.Frame1.Controls.Add(Me.Label38)
        Me.Frame1.Controls.Add(Me.Label22)
        Me.Frame1.Controls.Add(Me.Label19)
        Me.Frame1.Controls.Add(Me.Label13)
        Me.Frame1.Controls.Add(Me.Label12)
        Me.Frame1.Controls.Add(Me.Label20)
        Me.Frame1.Controls.Add(Me.Label21)
        Me.Frame1.Controls.Add(Me.Label29)
        Me.Frame1.Controls.Add(Me.Label28)
        Me.Frame1.Controls.Add(Me.Label2)
        Me.Frame1.Controls.Add(Me.Label9)
        Me.Frame1.Controls.Add(Me.Label11)
        Me.Frame1.Controls.Add(Me.OneriOng0)
        Me.Frame1.Controls.Add(Me.Label99)
        Me.Frame1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Frame1.Location = New System.Drawing.Point(3, 84)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(906, 266)
        Me.Frame1.TabIndex = 42
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Amount"
        '
        'NrPr
        '
        Me.NrPr.AcceptsReturn = True
        Me.NrPr.BackColor = System.Drawing.SystemColors.Window
        Me.NrPr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NrPr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NrPr.Location = New System.Drawing.Point(465, 128)
        Me.NrPr.Margin = New System.Windows.Forms.Padding(4)
        Me.NrPr.MaxLength = 50
        Me.NrPr.Name = "NrPr"
        Me.NrPr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NrPr.Size = New System.Drawing.Size(128, 20)
        Me.NrPr.TabIndex = 6
        '
        'Label23
        '
        Me.Label23.BackColor = System.Drawing.SystemColors.Control
        Me.Label23.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label23.Location = New System.Drawing.Point(417, 131)
        Me.Label23.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label23.Name = "Label23"
        Me.Label23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label23.Size = New System.Drawing.Size(48, 15)
        Me.Label23.TabIndex = 98
        Me.Label23.Text = "Pr.Nt."
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'eurodepositi
        '
        Me.eurodepositi.AcceptsReturn = True
        Me.eurodepositi.BackColor = System.Drawing.SystemColors.Window
        Me.eurodepositi.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.eurodepositi.ForeColor = System.Drawing.SystemColors.WindowText
        Me.eurodepositi.Location = New System.Drawing.Point(331, 149)
        Me.eurodepositi.MaxLength = 0
        Me.eurodepositi.Name = "eurodepositi"
        Me.eurodepositi.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.eurodepositi.Size = New System.Drawing.Size(81, 20)
        Me.eurodepositi.TabIndex = 8
        Me.eurodepositi.TabStop = False
        Me.eurodepositi.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Ref_nr
        '
        Me.Ref_nr.AcceptsReturn = True
        Me.Ref_nr.BackColor = System.Drawing.SystemColors.Window
        Me.Ref_nr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Ref_nr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Ref_nr.Location = New System.Drawing.Point(128, 128)
        Me.Ref_nr.MaxLength = 50
        Me.Ref_nr.Name = "Ref_nr"
        Me.Ref_nr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Ref_nr.Size = New System.Drawing.Size(289, 20)
        Me.Ref_nr.TabIndex = 5
        Me.Ref_nr.TabStop = False
        '
        'IrpefLorda
        '
        Me.IrpefLorda.AcceptsReturn = True
        Me.IrpefLorda.BackColor = System.Drawing.SystemColors.Window
        Me.IrpefLorda.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.IrpefLorda.ForeColor = System.Drawing.SystemColors.WindowText
        Me.IrpefLorda.Location = New System.Drawing.Point(530, 149)
        Me.IrpefLorda.MaxLength = 0
        Me.IrpefLorda.Name = "IrpefLorda"
        Me.IrpefLorda.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.IrpefLorda.Size = New System.Drawing.Size(81, 20)
        Me.IrpefLorda.TabIndex = 9
        Me.IrpefLorda.TabStop = False
        Me.IrpefLorda.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
        Me.Command2.Location = New System.Drawing.Point(808, 203)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(81, 57)
        Me.Command2.TabIndex = 57
        Me.Command2.TabStop = False
        Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command2.UseVisualStyleBackColor = False
        '
        'NumeroTransazione
        '
        Me.NumeroTransazione.AcceptsReturn = True
        Me.NumeroTransazione.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.NumeroTransazione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NumeroTransazione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NumeroTransazione.Location = New System.Drawing.Point(800, 149)
        Me.NumeroTransazione.MaxLength = 0
        Me.NumeroTransazione.Name = "NumeroTransazione"
        Me.NumeroTransazione.ReadOnly = True
        Me.NumeroTransazione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NumeroTransazione.Size = New System.Drawing.Size(97, 20)
        Me.NumeroTransazione.TabIndex = 56
        Me.NumeroTransazione.TabStop = False
        Me.NumeroTransazione.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Oneri4
        '
        Me.Oneri4.AcceptsReturn = True
        Me.Oneri4.BackColor = System.Drawing.SystemColors.Window
        Me.Oneri4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Oneri4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Oneri4.Location = New System.Drawing.Point(199, 240)
        Me.Oneri4.MaxLength = 0
        Me.Oneri4.Name = "Oneri4"
        Me.Oneri4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Oneri4.Size = New System.Drawing.Size(81, 20)
        Me.Oneri4.TabIndex = 18
        Me.Oneri4.TabStop = False
        Me.Oneri4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Oneri3
        '
        Me.Oneri3.AcceptsReturn = True
        Me.Oneri3.BackColor = System.Drawing.SystemColors.Window
        Me.Oneri3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Oneri3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Oneri3.Location = New System.Drawing.Point(577, 220)
        Me.Oneri3.MaxLength = 0
        Me.Oneri3.Name = "Oneri3"
        Me.Oneri3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Oneri3.Size = New System.Drawing.Size(81, 20)
        Me.Oneri3.TabIndex = 16
        Me.Oneri3.TabStop = False
        Me.Oneri3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Oneri2
        '
        Me.Oneri2.AcceptsReturn = True
        Me.Oneri2.BackColor = System.Drawing.SystemColors.Window
        Me.Oneri2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Oneri2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Oneri2.Location = New System.Drawing.Point(199, 220)
        Me.Oneri2.MaxLength = 0
        Me.Oneri2.Name = "Oneri2"
        Me.Oneri2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Oneri2.Size = New System.Drawing.Size(81, 20)
        Me.Oneri2.TabIndex = 14
        Me.Oneri2.TabStop = False
        Me.Oneri2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Oneri1
        '
        Me.Oneri1.AcceptsReturn = True
        Me.Oneri1.BackColor = System.Drawing.SystemColors.Window
        Me.Oneri1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Oneri1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Oneri1.Location = New System.Drawing.Point(577, 200)
        Me.Oneri1.MaxLength = 0
        Me.Oneri1.Name = "Oneri1"
        Me.Oneri1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Oneri1.Size = New System.Drawing.Size(81, 20)
        Me.Oneri1.TabIndex = 12
        Me.Oneri1.TabStop = False
        Me.Oneri1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Oneri0
        '
        Me.Oneri0.AcceptsReturn = True
        Me.Oneri0.BackColor = System.Drawing.SystemColors.Window
        Me.Oneri0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Oneri0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Oneri0.Location = New System.Drawing.Point(199, 200)
        Me.Oneri0.MaxLength = 0
        Me.Oneri0.Name = "Oneri0"
        Me.Oneri0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Oneri0.Size = New System.Drawing.Size(81, 20)
        Me.Oneri0.TabIndex = 10
        Me.Oneri0.TabStop = False
        Me.Oneri0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'OneriOng1
        '
        Me.OneriOng1.AcceptsReturn = True
        Me.OneriOng1.BackColor = System.Drawing.SystemColors.Window
        Me.OneriOng1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.OneriOng1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.OneriOng1.Location = New System.Drawing.Point(657, 200)
        Me.OneriOng1.MaxLength = 0
        Me.OneriOng1.Name = "OneriOng1"
        Me.OneriOng1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OneriOng1.Size = New System.Drawing.Size(81, 20)
        Me.OneriOng1.TabIndex = 13
        Me.OneriOng1.TabStop = False
        Me.OneriOng1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'OneriOng2
        '
        Me.OneriOng2.AcceptsReturn = True
        Me.OneriOng2.BackColor = System.Drawing.SystemColors.Window
        Me.OneriOng2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.OneriOng2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.OneriOng2.Location = New System.Drawing.Point(279, 220)
        Me.OneriOng2.MaxLength = 0
        Me.OneriOng2.Name = "OneriOng2"
        Me.OneriOng2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OneriOng2.Size = New System.Drawing.Size(81, 20)
        Me.OneriOng2.TabIndex = 15
        Me.OneriOng2.TabStop = False
        Me.OneriOng2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'OneriOng3
        '
        Me.OneriOng3.AcceptsReturn = True
        Me.OneriOng3.BackColor = System.Drawing.SystemColors.Window
        Me.OneriOng3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.OneriOng3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.OneriOng3.Location = New System.Drawing.Point(657, 220)
        Me.OneriOng3.MaxLength = 0
        Me.OneriOng3.Name = "OneriOng3"
        Me.OneriOng3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OneriOng3.Size = New System.Drawing.Size(81, 20)
        Me.OneriOng3.TabIndex = 17
        Me.OneriOng3.TabStop = False
        Me.OneriOng3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'OneriOng4
        '
        Me.OneriOng4.AcceptsReturn = True
        Me.OneriOng4.BackColor = System.Drawing.SystemColors.Window
        Me.OneriOng4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.OneriOng4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.OneriOng4.Location = New System.Drawing.Point(279, 240)
        Me.OneriOng4.MaxLength = 0
        Me.OneriOng4.Name = "OneriOng4"
        Me.OneriOng4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OneriOng4.Size = New System.Drawing.Size(81, 20)
        Me.OneriOng4.TabIndex = 19
        Me.OneriOng4.TabStop = False
        Me.OneriOng4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Option12
        '
        Me.Option12.BackColor = System.Drawing.SystemColors.Control
        Me.Option12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option12.Location = New System.Drawing.Point(539, 66)
        Me.Option12.Name = "Option12"
        Me.Option12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option12.Size = New System.Drawing.Size(17, 17)
        Me.Option12.TabIndex = 45
        Me.Option12.TabStop = True
        Me.Option12.UseVisualStyleBackColor = False
        '
        'Option11
        '
        Me.Option11.BackColor = System.Drawing.SystemColors.Control
        Me.Option11.Checked = True
        Me.Option11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option11.Location = New System.Drawing.Point(430, 66)
        Me.Option11.Name = "Option11"
        Me.Option11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option11.Size = New System.Drawing.Size(17, 17)
        Me.Option11.TabIndex = 44
        Me.Option11.TabStop = True
        Me.Option11.UseVisualStyleBackColor = False
        '
        'Option10
        '
        Me.Option10.BackColor = System.Drawing.SystemColors.Control
        Me.Option10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option10.Location = New System.Drawing.Point(227, 66)
        Me.Option10.Name = "Option10"
        Me.Option10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option10.Size = New System.Drawing.Size(17, 17)
        Me.Option10.TabIndex = 43
        Me.Option10.TabStop = True
        Me.Option10.UseVisualStyleBackColor = False
        '
        'DataCombo4
        '
        Me.DataCombo4.FormattingEnabled = True
        Me.DataCombo4.Location = New System.Drawing.Point(128, 149)
        Me.DataCombo4.Name = "DataCombo4"
        Me.DataCombo4.Size = New System.Drawing.Size(81, 21)
        Me.DataCombo4.TabIndex = 7
        '
        'CampoDes
        '
        Me.CampoDes.FormattingEnabled = True
        Me.CampoDes.Location = New System.Drawing.Point(128, 106)
        Me.CampoDes.Name = "CampoDes"
        Me.CampoDes.Size = New System.Drawing.Size(455, 21)
        Me.CampoDes.TabIndex = 4
        '
        'ComboSedeAmm
        '
        Me.ComboSedeAmm.FormattingEnabled = True
        Me.ComboSedeAmm.Location = New System.Drawing.Point(430, 41)
        Me.ComboSedeAmm.Name = "ComboSedeAmm"
        Me.ComboSedeAmm.Size = New System.Drawing.Size(153, 21)
        Me.ComboSedeAmm.TabIndex = 2
        '
        'ComboSede
        '
        Me.ComboSede.FormattingEnabled = True
        Me.ComboSede.Location = New System.Drawing.Point(128, 41)
        Me.ComboSede.Name = "ComboSede"
        Me.ComboSede.Size = New System.Drawing.Size(153, 21)
        Me.ComboSede.TabIndex = 1
        '
        'DcProgetto
        '
        Me.DcProgetto.FormattingEnabled = True
        Me.DcProgetto.Location = New System.Drawing.Point(128, 16)
        Me.DcProgetto.Name = "DcProgetto"
        Me.DcProgetto.Size = New System.Drawing.Size(455, 21)
        Me.DcProgetto.TabIndex = 0
        '
        'DCBItem
        '
        Me.DCBItem.FormattingEnabled = True
        Me.DCBItem.Location = New System.Drawing.Point(128, 84)
        Me.DCBItem.Name = "DCBItem"
        Me.DCBItem.Size = New System.Drawing.Size(455, 21)
        Me.DCBItem.TabIndex = 3
        '
        'Label35
        '
        Me.Label35.BackColor = System.Drawing.SystemColors.Control
        Me.Label35.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label35.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label35.Location = New System.Drawing.Point(694, 152)
        Me.Label35.Name = "Label35"
        Me.Label35.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label35.Size = New System.Drawing.Size(93, 15)
        Me.Label35.TabIndex = 88
        Me.Label35.Text = "Record no."
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'LabelOneri4
        '
        Me.LabelOneri4.BackColor = System.Drawing.SystemColors.Control
        Me.LabelOneri4.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelOneri4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.LabelOneri4.Location = New System.Drawing.Point(8, 243)
        Me.LabelOneri4.Name = "LabelOneri4"
        Me.LabelOneri4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelOneri4.Size = New System.Drawing.Size(188, 15)
        Me.LabelOneri4.TabIndex = 87
        Me.LabelOneri4.Text = "01234567890123456789012345678901234567890123456789"
        Me.LabelOneri4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelOneri3
        '
        Me.LabelOneri3.BackColor = System.Drawing.SystemColors.Control
        Me.LabelOneri3.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelOneri3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.LabelOneri3.Location = New System.Drawing.Point(381, 223)
        Me.LabelOneri3.Name = "LabelOneri3"
        Me.LabelOneri3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelOneri3.Size = New System.Drawing.Size(188, 15)
        Me.LabelOneri3.TabIndex = 86
        Me.LabelOneri3.Text = "Local Charges"
        Me.LabelOneri3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelOneri2
        '
        Me.LabelOneri2.BackColor = System.Drawing.SystemColors.Control
        Me.LabelOneri2.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelOneri2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.LabelOneri2.Location = New System.Drawing.Point(8, 223)
        Me.LabelOneri2.Name = "LabelOneri2"
        Me.LabelOneri2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelOneri2.Size = New System.Drawing.Size(188, 15)
        Me.LabelOneri2.TabIndex = 85
        Me.LabelOneri2.Text = "Local Charges"
        Me.LabelOneri2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelOneri1
        '
        Me.LabelOneri1.BackColor = System.Drawing.SystemColors.Control
        Me.LabelOneri1.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelOneri1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.LabelOneri1.Location = New System.Drawing.Point(381, 203)
        Me.LabelOneri1.Name = "LabelOneri1"
        Me.LabelOneri1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelOneri1.Size = New System.Drawing.Size(188, 15)
        Me.LabelOneri1.TabIndex = 84
        Me.LabelOneri1.Text = "Local Charges"
        Me.LabelOneri1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelOneri0
        '
        Me.LabelOneri0.BackColor = System.Drawing.SystemColors.Control
        Me.LabelOneri0.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelOneri0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.LabelOneri0.Location = New System.Drawing.Point(8, 203)
        Me.LabelOneri0.Name = "LabelOneri0"
        Me.LabelOneri0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelOneri0.Size = New System.Drawing.Size(188, 15)
        Me.LabelOneri0.TabIndex = 83
        Me.LabelOneri0.Text = "Local Charges"
        Me.LabelOneri0.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LabelSa
        '
        Me.LabelSa.BackColor = System.Drawing.SystemColors.Control
        Me.LabelSa.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelSa.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.LabelSa.Location = New System.Drawing.Point(288, 43)
        Me.LabelSa.Name = "LabelSa"
        Me.LabelSa.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelSa.Size = New System.Drawing.Size(138, 17)
        Me.LabelSa.TabIndex = 82
        Me.LabelSa.Text = "Field"
        '
        'Label31
        '
        Me.Label31.BackColor = System.Drawing.SystemColors.Control
        Me.Label31.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label31.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label31.Location = New System.Drawing.Point(425, 152)
        Me.Label31.Name = "Label31"
        Me.Label31.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label31.Size = New System.Drawing.Size(99, 15)
        Me.Label31.TabIndex = 81
        Me.Label31.Text = "Local Charges"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label30
        '
        Me.Label30.BackColor = System.Drawing.SystemColors.Control
        Me.Label30.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label30.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label30.Location = New System.Drawing.Point(8, 43)
        Me.Label30.Name = "Label30"
        Me.Label30.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label30.Size = New System.Drawing.Size(121, 15)
        Me.Label30.TabIndex = 80
        Me.Label30.Text = "Branch"
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label24
        '
        Me.Label24.BackColor = System.Drawing.SystemColors.Control
        Me.Label24.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label24.Location = New System.Drawing.Point(8, 152)
        Me.Label24.Name = "Label24"
        Me.Label24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label24.Size = New System.Drawing.Size(49, 15)
        Me.Label24.TabIndex = 79
        Me.Label24.Text = "Currency"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label38
        '
        Me.Label38.BackColor = System.Drawing.SystemColors.Control
        Me.Label38.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label38.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label38.Location = New System.Drawing.Point(8, 18)
        Me.Label38.Name = "Label38"
        Me.Label38.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label38.Size = New System.Drawing.Size(105, 15)
        Me.Label38.TabIndex = 78
        Me.Label38.Text = "Project"
        Me.Label38.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label22
        '
        Me.Label22.BackColor = System.Drawing.SystemColors.Control
        Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label22.Location = New System.Drawing.Point(8, 130)
        Me.Label22.Name = "Label22"
        Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label22.Size = New System.Drawing.Size(81, 17)
        Me.Label22.TabIndex = 77
        Me.Label22.Text = "Ref nr"
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.SystemColors.Control
        Me.Label19.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label19.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label19.Location = New System.Drawing.Point(8, 108)
        Me.Label19.Name = "Label19"
        Me.Label19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label19.Size = New System.Drawing.Size(89, 15)
        Me.Label19.TabIndex = 76
        Me.Label19.Text = "Description"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(211, 152)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(121, 15)
        Me.Label13.TabIndex = 75
        Me.Label13.Text = "Amount"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label12.Location = New System.Drawing.Point(8, 88)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(89, 15)
        Me.Label12.TabIndex = 74
        Me.Label12.Text = "Budget Item"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.SystemColors.Control
        Me.Label20.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label20.Location = New System.Drawing.Point(199, 173)
        Me.Label20.Name = "Label20"
        Me.Label20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label20.Size = New System.Drawing.Size(161, 15)
        Me.Label20.TabIndex = 73
        Me.Label20.Text = "On charge to"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.SystemColors.Control
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label21.Location = New System.Drawing.Point(199, 188)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(81, 15)
        Me.Label21.TabIndex = 72
        Me.Label21.Text = "Staff"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label29
        '
        Me.Label29.BackColor = System.Drawing.SystemColors.Control
        Me.Label29.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label29.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label29.Location = New System.Drawing.Point(125, 68)
        Me.Label29.Name = "Label29"
        Me.Label29.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label29.Size = New System.Drawing.Size(126, 17)
        Me.Label29.TabIndex = 70
        Me.Label29.Text = "Digits - B.Items"
        '
        'Label28
        '
        Me.Label28.BackColor = System.Drawing.SystemColors.Control
        Me.Label28.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label28.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label28.Location = New System.Drawing.Point(268, 66)
        Me.Label28.Name = "Label28"
        Me.Label28.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label28.Size = New System.Drawing.Size(158, 17)
        Me.Label28.TabIndex = 69
        Me.Label28.Text = "Project A ----> Z"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(453, 66)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(87, 17)
        Me.Label2.TabIndex = 68
        Me.Label2.Text = "Clear filters"
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(657, 188)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(81, 15)
        Me.Label9.TabIndex = 92
        Me.Label9.Text = "NGO"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(577, 188)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(81, 15)
        Me.Label11.TabIndex = 91
        Me.Label11.Text = "Staff"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'OneriOng0
        '
        Me.OneriOng0.AcceptsReturn = True
        Me.OneriOng0.BackColor = System.Drawing.SystemColors.Window
        Me.OneriOng0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.OneriOng0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.OneriOng0.Location = New System.Drawing.Point(279, 200)
        Me.OneriOng0.MaxLength = 0
        Me.OneriOng0.Name = "OneriOng0"
        Me.OneriOng0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OneriOng0.Size = New System.Drawing.Size(81, 20)
        Me.OneriOng0.TabIndex = 11
        Me.OneriOng0.TabStop = False
        Me.OneriOng0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label99
        '
        Me.Label99.BackColor = System.Drawing.SystemColors.Control
        Me.Label99.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label99.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label99.Location = New System.Drawing.Point(279, 188)
        Me.Label99.Name = "Label99"
        Me.Label99.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label99.Size = New System.Drawing.Size(81, 15)
        Me.Label99.TabIndex = 90
        Me.Label99.Text = "NGO"
        Me.Label99.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Combo1
        '
        Me.Combo1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Combo1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Combo1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo1.Location = New System.Drawing.Point(116, 58)
        Me.Combo1.Name = "Combo1"
        Me.Combo1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo1.Size = New System.Drawing.Size(121, 21)
        Me.Combo1.TabIndex = 33
        Me.Combo1.TabStop = False
        Me.Combo1.Text = "Select"
        '
        'datareport
        '
        Me.datareport.AcceptsReturn = True
        Me.datareport.BackColor = System.Drawing.Color.White
        Me.datareport.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.datareport.ForeColor = System.Drawing.SystemColors.WindowText
        Me.datareport.Location = New System.Drawing.Point(510, 58)
        Me.datareport.MaxLength = 0
        Me.datareport.Name = "datareport"
        Me.datareport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.datareport.Size = New System.Drawing.Size(90, 20)
        Me.datareport.TabIndex = 1
        Me.datareport.TabStop = False
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.Saldo1)
        Me.Frame2.Controls.Add(Me.S_budget)
        Me.Frame2.Controls.Add(Me.EmolumentoLordo)
        Me.Frame2.Controls.Add(Me.Command5)
        Me.Frame2.Controls.Add(Me.Balance)
        Me.Frame2.Controls.Add(Me.Frame3)
        Me.Frame2.Controls.Add(Me.Command3)
        Me.Frame2.Controls.Add(Me.TotaleAcconti)
        Me.Frame2.Controls.Add(Me.EmolumentoNetto)
        Me.Frame2.Controls.Add(Me.Command1)
        Me.Frame2.Controls.Add(Me.N_Pagamento)
        Me.Frame2.Controls.Add(Me.DataGrid2)
        Me.Frame2.Controls.Add(Me.Label16)
        Me.Frame2.Controls.Add(Me.Label15)
        Me.Frame2.Controls.Add(Me.Label25)
        Me.Frame2.Controls.Add(Me.Label18)
        Me.Frame2.Controls.Add(Me.Label10)
        Me.Frame2.Controls.Add(Me.Label34)
        Me.Frame2.Controls.Add(Me.Label6)
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(3, 350)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(906, 241)
        Me.Frame2.TabIndex = 4
        Me.Frame2.TabStop = False
        Me.Frame2.Visible = False
        '
        'Saldo1
        '
        Me.Saldo1.AcceptsReturn = True
        Me.Saldo1.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Saldo1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Saldo1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Saldo1.Location = New System.Drawing.Point(362, 14)
        Me.Saldo1.MaxLength = 0
        Me.Saldo1.Name = "Saldo1"
        Me.Saldo1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Saldo1.Size = New System.Drawing.Size(105, 20)
        Me.Saldo1.TabIndex = 38
        Me.Saldo1.TabStop = False
        Me.Saldo1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'S_budget
        '
        Me.S_budget.AcceptsReturn = True
        Me.S_budget.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.S_budget.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.S_budget.ForeColor = System.Drawing.SystemColors.WindowText
        Me.S_budget.Location = New System.Drawing.Point(136, 14)
        Me.S_budget.MaxLength = 0
        Me.S_budget.Name = "S_budget"
        Me.S_budget.ReadOnly = True
        Me.S_budget.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.S_budget.Size = New System.Drawing.Size(105, 20)
        Me.S_budget.TabIndex = 37
        Me.S_budget.TabStop = False
        Me.S_budget.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'EmolumentoLordo
        '
        Me.EmolumentoLordo.AcceptsReturn = True
        Me.EmolumentoLordo.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.EmolumentoLordo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.EmolumentoLordo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.EmolumentoLordo.Location = New System.Drawing.Point(589, 14)
        Me.EmolumentoLordo.MaxLength = 0
        Me.EmolumentoLordo.Name = "EmolumentoLordo"
        Me.EmolumentoLordo.ReadOnly = True
        Me.EmolumentoLordo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EmolumentoLordo.Size = New System.Drawing.Size(88, 20)
        Me.EmolumentoLordo.TabIndex = 36
        Me.EmolumentoLordo.TabStop = False
        Me.EmolumentoLordo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Command5
        '
        Me.Command5.BackColor = System.Drawing.SystemColors.Control
        Me.Command5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command5.Image = CType(resources.GetObject("Command5.Image"), System.Drawing.Image)
        Me.Command5.Location = New System.Drawing.Point(808, 15)
        Me.Command5.Name = "Command5"
        Me.Command5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command5.Size = New System.Drawing.Size(89, 49)
        Me.Command5.TabIndex = 32
        Me.Command5.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command5.UseVisualStyleBackColor = False
        '
        'Balance
        '
        Me.Balance.AcceptsReturn = True
        Me.Balance.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Balance.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Balance.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Balance.Location = New System.Drawing.Point(589, 89)
        Me.Balance.MaxLength = 0
        Me.Balance.Name = "Balance"
        Me.Balance.ReadOnly = True
        Me.Balance.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Balance.Size = New System.Drawing.Size(88, 20)
        Me.Balance.TabIndex = 30
        Me.Balance.TabStop = False
        Me.Balance.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.Acconti)
        Me.Frame3.Controls.Add(Me.DataPagamento)
        Me.Frame3.Controls.Add(Me.DescrizionePagamento)
        Me.Frame3.Controls.Add(Me.DataReportPag)
        Me.Frame3.Controls.Add(Me.DataCombo3)
        Me.Frame3.Controls.Add(Me.DcContoCp)
        Me.Frame3.Controls.Add(Me.Label26)
        Me.Frame3.Controls.Add(Me.Label17)
        Me.Frame3.Controls.Add(Me.Label7)
        Me.Frame3.Controls.Add(Me.Label8)
        Me.Frame3.Controls.Add(Me.Label14)
        Me.Frame3.Controls.Add(Me.Label5)
        Me.Frame3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Frame3.Location = New System.Drawing.Point(6, 32)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(471, 112)
        Me.Frame3.TabIndex = 17
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "Payment"
        Me.Frame3.Visible = False
        '
        'Acconti
        '
        Me.Acconti.AcceptsReturn = True
        Me.Acconti.BackColor = System.Drawing.SystemColors.Window
        Me.Acconti.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Acconti.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Acconti.Location = New System.Drawing.Point(171, 83)
        Me.Acconti.MaxLength = 0
        Me.Acconti.Name = "Acconti"
        Me.Acconti.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Acconti.Size = New System.Drawing.Size(101, 20)
        Me.Acconti.TabIndex = 22
        Me.Acconti.TabStop = False
        Me.Acconti.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DataPagamento
        '
        Me.DataPagamento.AcceptsReturn = True
        Me.DataPagamento.BackColor = System.Drawing.Color.White
        Me.DataPagamento.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataPagamento.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataPagamento.Location = New System.Drawing.Point(359, 83)
        Me.DataPagamento.MaxLength = 0
        Me.DataPagamento.Name = "DataPagamento"
        Me.DataPagamento.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataPagamento.Size = New System.Drawing.Size(73, 20)
        Me.DataPagamento.TabIndex = 20
        Me.DataPagamento.TabStop = False
        '
        'DescrizionePagamento
        '
        Me.DescrizionePagamento.AcceptsReturn = True
        Me.DescrizionePagamento.BackColor = System.Drawing.SystemColors.Window
        Me.DescrizionePagamento.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DescrizionePagamento.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DescrizionePagamento.Location = New System.Drawing.Point(96, 38)
        Me.DescrizionePagamento.MaxLength = 58
        Me.DescrizionePagamento.Name = "DescrizionePagamento"
        Me.DescrizionePagamento.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DescrizionePagamento.Size = New System.Drawing.Size(345, 20)
        Me.DescrizionePagamento.TabIndex = 19
        Me.DescrizionePagamento.TabStop = False
        '
        'DataReportPag
        '
        Me.DataReportPag.AcceptsReturn = True
        Me.DataReportPag.BackColor = System.Drawing.Color.White
        Me.DataReportPag.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataReportPag.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataReportPag.Location = New System.Drawing.Point(281, 83)
        Me.DataReportPag.MaxLength = 0
        Me.DataReportPag.Name = "DataReportPag"
        Me.DataReportPag.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataReportPag.Size = New System.Drawing.Size(73, 20)
        Me.DataReportPag.TabIndex = 18
        Me.DataReportPag.TabStop = False
        '
        'DataCombo3
        '
        Me.DataCombo3.FormattingEnabled = True
        Me.DataCombo3.Location = New System.Drawing.Point(92, 82)
        Me.DataCombo3.Name = "DataCombo3"
        Me.DataCombo3.Size = New System.Drawing.Size(73, 21)
        Me.DataCombo3.TabIndex = 23
        '
        'DcContoCp
        '
        Me.DcContoCp.FormattingEnabled = True
        Me.DcContoCp.Location = New System.Drawing.Point(96, 14)
        Me.DcContoCp.Name = "DcContoCp"
        Me.DcContoCp.Size = New System.Drawing.Size(345, 21)
        Me.DcContoCp.TabIndex = 21
        '
        'Label26
        '
        Me.Label26.BackColor = System.Drawing.SystemColors.Control
        Me.Label26.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label26.Location = New System.Drawing.Point(171, 63)
        Me.Label26.Name = "Label26"
        Me.Label26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label26.Size = New System.Drawing.Size(101, 17)
        Me.Label26.TabIndex = 29
        Me.Label26.Text = "Amount"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.SystemColors.Control
        Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label17.Location = New System.Drawing.Point(8, 18)
        Me.Label17.Name = "Label17"
        Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label17.Size = New System.Drawing.Size(72, 15)
        Me.Label17.TabIndex = 28
        Me.Label17.Text = "From"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(367, 63)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(53, 17)
        Me.Label7.TabIndex = 27
        Me.Label7.Text = "Date"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(8, 41)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(113, 15)
        Me.Label8.TabIndex = 26
        Me.Label8.Text = "Description"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.SystemColors.Control
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label14.Location = New System.Drawing.Point(93, 63)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(66, 17)
        Me.Label14.TabIndex = 25
        Me.Label14.Text = "Currency"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(282, 63)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(74, 17)
        Me.Label5.TabIndex = 24
        Me.Label5.Text = "Report"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Command3
        '
        Me.Command3.BackColor = System.Drawing.SystemColors.Control
        Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command3.Image = CType(resources.GetObject("Command3.Image"), System.Drawing.Image)
        Me.Command3.Location = New System.Drawing.Point(808, 95)
        Me.Command3.Name = "Command3"
        Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command3.Size = New System.Drawing.Size(89, 49)
        Me.Command3.TabIndex = 16
        Me.Command3.TabStop = False
        Me.Command3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command3.UseVisualStyleBackColor = False
        '
        'TotaleAcconti
        '
        Me.TotaleAcconti.AcceptsReturn = True
        Me.TotaleAcconti.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TotaleAcconti.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TotaleAcconti.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TotaleAcconti.Location = New System.Drawing.Point(589, 64)
        Me.TotaleAcconti.MaxLength = 0
        Me.TotaleAcconti.Name = "TotaleAcconti"
        Me.TotaleAcconti.ReadOnly = True
        Me.TotaleAcconti.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TotaleAcconti.Size = New System.Drawing.Size(88, 20)
        Me.TotaleAcconti.TabIndex = 14
        Me.TotaleAcconti.TabStop = False
        Me.TotaleAcconti.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'EmolumentoNetto
        '
        Me.EmolumentoNetto.AcceptsReturn = True
        Me.EmolumentoNetto.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.EmolumentoNetto.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.EmolumentoNetto.ForeColor = System.Drawing.SystemColors.WindowText
        Me.EmolumentoNetto.Location = New System.Drawing.Point(589, 39)
        Me.EmolumentoNetto.MaxLength = 0
        Me.EmolumentoNetto.Name = "EmolumentoNetto"
        Me.EmolumentoNetto.ReadOnly = True
        Me.EmolumentoNetto.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EmolumentoNetto.Size = New System.Drawing.Size(88, 20)
        Me.EmolumentoNetto.TabIndex = 12
        Me.EmolumentoNetto.TabStop = False
        Me.EmolumentoNetto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
        Me.Command1.Location = New System.Drawing.Point(700, 95)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(89, 49)
        Me.Command1.TabIndex = 11
        Me.Command1.TabStop = False
        Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command1.UseVisualStyleBackColor = False
        '
        'N_Pagamento
        '
        Me.N_Pagamento.AcceptsReturn = True
        Me.N_Pagamento.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.N_Pagamento.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.N_Pagamento.ForeColor = System.Drawing.SystemColors.WindowText
        Me.N_Pagamento.Location = New System.Drawing.Point(611, 114)
        Me.N_Pagamento.MaxLength = 0
        Me.N_Pagamento.Name = "N_Pagamento"
        Me.N_Pagamento.ReadOnly = True
        Me.N_Pagamento.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.N_Pagamento.Size = New System.Drawing.Size(66, 20)
        Me.N_Pagamento.TabIndex = 8
        Me.N_Pagamento.TabStop = False
        Me.N_Pagamento.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DataGrid2
        '
        Me.DataGrid2.AllowUserToAddRows = False
        Me.DataGrid2.AllowUserToDeleteRows = False
        Me.DataGrid2.AllowUserToOrderColumns = True
        Me.DataGrid2.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGrid2.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DataGrid2.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGrid2.Location = New System.Drawing.Point(6, 150)
        Me.DataGrid2.Name = "DataGrid2"
        Me.DataGrid2.ReadOnly = True
        Me.DataGrid2.RowHeadersWidth = 20
        Me.DataGrid2.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGrid2.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.DataGrid2.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.LightGray
        Me.DataGrid2.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGrid2.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid2.RowTemplate.Height = 16
        Me.DataGrid2.RowTemplate.ReadOnly = True
        Me.DataGrid2.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid2.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGrid2.ShowCellErrors = False
        Me.DataGrid2.ShowEditingIcon = False
        Me.DataGrid2.ShowRowErrors = False
        Me.DataGrid2.Size = New System.Drawing.Size(891, 83)
        Me.DataGrid2.StandardTab = True
        Me.DataGrid2.TabIndex = 10
        Me.DataGrid2.TabStop = False
        Me.DataGrid2.VirtualMode = True
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label16.Location = New System.Drawing.Point(257, 15)
        Me.Label16.Name = "Label16"
        Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label16.Size = New System.Drawing.Size(105, 15)
        Me.Label16.TabIndex = 41
        Me.Label16.Text = "Balance until now"
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.SystemColors.Control
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label15.Location = New System.Drawing.Point(72, 15)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(65, 15)
        Me.Label15.TabIndex = 40
        Me.Label15.Text = "Budget"
        '
        'Label25
        '
        Me.Label25.BackColor = System.Drawing.SystemColors.Control
        Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label25.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label25.Location = New System.Drawing.Point(483, 17)
        Me.Label25.Name = "Label25"
        Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label25.Size = New System.Drawing.Size(97, 15)
        Me.Label25.TabIndex = 39
        Me.Label25.Text = "Total expenses"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.SystemColors.Control
        Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label18.Location = New System.Drawing.Point(483, 92)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(94, 15)
        Me.Label18.TabIndex = 31
        Me.Label18.Text = "Balance"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(483, 67)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(94, 15)
        Me.Label10.TabIndex = 15
        Me.Label10.Text = "Payments"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label34
        '
        Me.Label34.BackColor = System.Drawing.SystemColors.Control
        Me.Label34.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label34.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label34.Location = New System.Drawing.Point(483, 42)
        Me.Label34.Name = "Label34"
        Me.Label34.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label34.Size = New System.Drawing.Size(94, 15)
        Me.Label34.TabIndex = 13
        Me.Label34.Text = "Total debit"
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(483, 117)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(105, 15)
        Me.Label6.TabIndex = 9
        Me.Label6.Text = "Payment Rec. Nr."
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'databusta
        '
        Me.databusta.AcceptsReturn = True
        Me.databusta.BackColor = System.Drawing.Color.White
        Me.databusta.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.databusta.ForeColor = System.Drawing.SystemColors.WindowText
        Me.databusta.Location = New System.Drawing.Point(300, 58)
        Me.databusta.MaxLength = 0
        Me.databusta.Name = "databusta"
        Me.databusta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.databusta.Size = New System.Drawing.Size(97, 20)
        Me.databusta.TabIndex = 0
        Me.databusta.TabStop = False
        '
        'DataCombo1
        '
        Me.DataCombo1.FormattingEnabled = True
        Me.DataCombo1.Location = New System.Drawing.Point(116, 32)
        Me.DataCombo1.Name = "DataCombo1"
        Me.DataCombo1.Size = New System.Drawing.Size(393, 21)
        Me.DataCombo1.TabIndex = 34
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(6, 35)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(161, 15)
        Me.Label1.TabIndex = 35
        Me.Label1.Text = "Local Staff"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label37
        '
        Me.Label37.BackColor = System.Drawing.SystemColors.Control
        Me.Label37.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label37.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label37.Location = New System.Drawing.Point(422, 61)
        Me.Label37.Name = "Label37"
        Me.Label37.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label37.Size = New System.Drawing.Size(95, 15)
        Me.Label37.TabIndex = 7
        Me.Label37.Text = "Report Date"
        Me.Label37.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label36
        '
        Me.Label36.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label36.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label36.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.ForeColor = System.Drawing.Color.White
        Me.Label36.Location = New System.Drawing.Point(-190, 0)
        Me.Label36.Name = "Label36"
        Me.Label36.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label36.Size = New System.Drawing.Size(1292, 29)
        Me.Label36.TabIndex = 5
        Me.Label36.Text = "Local Staff"
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(244, 61)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(65, 15)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Date"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(6, 61)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(100, 15)
        Me.Label3.TabIndex = 2
        Me.Label3.Text = "Debit or Credit"
        '
        'Command7
        '
        Me.Command7.BackColor = System.Drawing.SystemColors.Control
        Me.Command7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command7.Image = CType(resources.GetObject("Command7.Image"), System.Drawing.Image)
        Me.Command7.Location = New System.Drawing.Point(786, 33)
        Me.Command7.Name = "Command7"
        Me.Command7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command7.Size = New System.Drawing.Size(121, 49)
        Me.Command7.TabIndex = 6
        Me.Command7.TabStop = False
        Me.Command7.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command7.UseVisualStyleBackColor = False
        '
        'GestioneBustePagaLocoCorrezione_14
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(910, 597)
        Me.Controls.Add(Me.ComboLingua)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Combo1)
        Me.Controls.Add(Me.datareport)
        Me.Controls.Add(Me.Command7)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.databusta)
        Me.Controls.Add(Me.DataCombo1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label37)
        Me.Controls.Add(Me.Label36)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.MaximizeBox = False
        Me.Name = "GestioneBustePagaLocoCorrezione"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = """Fabrikam Budget Suite"""
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        Me.Frame3.ResumeLayout(False)
        Me.Frame3.PerformLayout()
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.campi_xls, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Call Globali.InitializeDataGridView(Me.DataGrid2)
        Me.PerformLayout()

    End Sub

End Class
