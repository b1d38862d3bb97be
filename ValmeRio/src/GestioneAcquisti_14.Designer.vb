Partial Class GestioneAcquisti_14

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.N_Pagamento1 = New System.Windows.Forms.TextBox()
        Me.DCBItemB = New System.Windows.Forms.ComboBox()
        Me.DCSede = New System.Windows.Forms.ComboBox()
        Me.DCSedeAmm = New System.Windows.Forms.ComboBox()
        Me.DataAcquisti = New System.Windows.Forms.TextBox()
        Me.Acconti2 = New System.Windows.Forms.TextBox()
        Me.CampoDes = New System.Windows.Forms.TextBox()
        Me.DCBItemBLine = New System.Windows.Forms.ComboBox()
        Me.DCBItemTax = New System.Windows.Forms.ComboBox()
        Me.DCBItemVat = New System.Windows.Forms.ComboBox()
        Me.Acconti1 = New System.Windows.Forms.TextBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ComboLingua = New System.Windows.Forms.ComboBox()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.NrPr = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.eurodepositi = New System.Windows.Forms.TextBox()
        Me.Ref_nr = New System.Windows.Forms.TextBox()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.NumeroTransazione = New System.Windows.Forms.TextBox()
        Me.Option12 = New System.Windows.Forms.RadioButton()
        Me.Option11 = New System.Windows.Forms.RadioButton()
        Me.Option10 = New System.Windows.Forms.RadioButton()
        Me.DataCombo4 = New System.Windows.Forms.ComboBox()
        Me.DcProgetto = New System.Windows.Forms.ComboBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.datareport = New System.Windows.Forms.TextBox()
        Me.Saldo1 = New System.Windows.Forms.TextBox()
        Me.S_budget = New System.Windows.Forms.TextBox()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.Acconti = New System.Windows.Forms.TextBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.EmolumentoNetto = New System.Windows.Forms.TextBox()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.N_Pagamento = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.DataCombo1 = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Command7 = New System.Windows.Forms.Button()
        Me.Frame1.SuspendLayout()
        Me.Frame3.SuspendLayout()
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
        Me.Frame1.Controls.Add(Me.Command2)
        Me.Frame1.Controls.Add(Me.NumeroTransazione)
        Me.Frame1.Controls.Add(Me.Option12)
        Me.Frame1.Controls.Add(Me.Option11)
        Me.Frame1.Controls.Add(Me.Option10)
        Me.Frame1.Controls.Add(Me.DataCombo4)
        Me.Frame1.Controls.Add(Me.DcProgetto)
        Me.Frame1.Controls.Add(Me.Label35)
        Me.Frame1.Controls.Add(Me.Label38)
        Me.Frame1.Controls.Add(Me.Label22)
        Me.Frame1.Controls.Add(Me.Label13)
        Me.Frame1.Controls.Add(Me.Label12)
        Me.Frame1.Controls.Add(Me.Label20)
        Me.Frame1.Controls.Add(Me.Label21)
        Me.Frame1.Controls.Add(Me.Label2)
        Me.Frame1.Controls.Add(Me.Label9)
        Me.Frame1.Controls.Add(Me.Label11)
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
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Location = New System.Drawing.Point(808, 203)
        Me.Command2.Name = "Command2"
        Me.Command2.Text = "Save"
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
        '
        'Oneri3
        '
        '
        'Oneri2
        '
        '
        'Oneri1
        '
        '
        'Oneri0
        '
        '
        'OneriOng1
        '
        '
        'OneriOng2
        '
        '
        'OneriOng3
        '
        '
        'OneriOng4
        '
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
        '
        'ComboSedeAmm
        '
        '
        'ComboSede
        '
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
        '
        'LabelOneri3
        '
        '
        'LabelOneri2
        '
        '
        'LabelOneri1
        '
        '
        'LabelOneri0
        '
        '
        'LabelSa
        '
        '
        'Label31
        '
        '
        'Label30
        '
        '
        'Label24
        '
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
        '
        'Label28
        '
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
        '
        'Label99
        '
        '
        'Combo1
        '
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
        Me.Controls.Add(Me.Saldo1)
        Me.Controls.Add(Me.S_budget)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.EmolumentoNetto)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.N_Pagamento)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label34)
        Me.Controls.Add(Me.Label6)
        '
        'Saldo1
        '
        Me.Saldo1.AcceptsReturn = True
        Me.Saldo1.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Saldo1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Saldo1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Saldo1.Location = New System.Drawing.Point(365, 364)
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
        Me.S_budget.Location = New System.Drawing.Point(139, 364)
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
        '
        'Command5
        '
        '
        'Balance
        '
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.Acconti)
        Me.Frame3.Controls.Add(Me.Label26)
        Me.Frame3.Controls.Add(Me.Label17)
        Me.Frame3.Controls.Add(Me.Label7)
        Me.Frame3.Controls.Add(Me.Label8)
        Me.Frame3.Controls.Add(Me.Label14)
        Me.Frame3.Controls.Add(Me.Label5)
        Me.Frame3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Frame3.Location = New System.Drawing.Point(9, 382)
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
        '
        'DescrizionePagamento
        '
        '
        'DataReportPag
        '
        '
        'DataCombo3
        '
        '
        'DcContoCp
        '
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
        '
        'TotaleAcconti
        '
        '
        'EmolumentoNetto
        '
        Me.EmolumentoNetto.AcceptsReturn = True
        Me.EmolumentoNetto.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.EmolumentoNetto.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.EmolumentoNetto.ForeColor = System.Drawing.SystemColors.WindowText
        Me.EmolumentoNetto.Location = New System.Drawing.Point(592, 389)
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
        Me.Command1.Location = New System.Drawing.Point(703, 445)
        Me.Command1.Name = "Command1"
        Me.Command1.Text = "Print"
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
        Me.N_Pagamento.Location = New System.Drawing.Point(614, 464)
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
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label16.Location = New System.Drawing.Point(260, 365)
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
        Me.Label15.Location = New System.Drawing.Point(75, 365)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(65, 15)
        Me.Label15.TabIndex = 40
        Me.Label15.Text = "Budget"
        '
        'Label25
        '
        '
        'Label18
        '
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(486, 417)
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
        Me.Label34.Location = New System.Drawing.Point(486, 392)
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
        Me.Label6.Location = New System.Drawing.Point(486, 467)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(105, 15)
        Me.Label6.TabIndex = 9
        Me.Label6.Text = "Payment Rec. Nr."
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'databusta
        '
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
        Me.Command7.Location = New System.Drawing.Point(786, 33)
        Me.Command7.Name = "Command7"
        Me.Command7.Text = "Exit"
        Me.Command7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command7.Size = New System.Drawing.Size(121, 49)
        Me.Command7.TabIndex = 6
        Me.Command7.TabStop = False
        Me.Command7.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command7.UseVisualStyleBackColor = False
        '
        'N_Pagamento1
        '
        Me.N_Pagamento1.Location = New System.Drawing.Point(359, 83)
        Me.N_Pagamento1.Name = "N_Pagamento1"
        Me.N_Pagamento1.Size = New System.Drawing.Size(73, 20)
        Me.Frame3.Controls.Add(Me.N_Pagamento1)
        '
        'DCBItemB
        '
        Me.DCBItemB.Location = New System.Drawing.Point(128, 84)
        Me.DCBItemB.Name = "DCBItemB"
        Me.DCBItemB.Size = New System.Drawing.Size(455, 21)
        Me.Frame1.Controls.Add(Me.DCBItemB)
        '
        'DCSede
        '
        Me.DCSede.Location = New System.Drawing.Point(128, 41)
        Me.DCSede.Name = "DCSede"
        Me.DCSede.Size = New System.Drawing.Size(153, 21)
        Me.Frame1.Controls.Add(Me.DCSede)
        '
        'DCSedeAmm
        '
        Me.DCSedeAmm.Location = New System.Drawing.Point(430, 41)
        Me.DCSedeAmm.Name = "DCSedeAmm"
        Me.DCSedeAmm.Size = New System.Drawing.Size(153, 21)
        Me.Frame1.Controls.Add(Me.DCSedeAmm)
        '
        'DataAcquisti
        '
        Me.DataAcquisti.Location = New System.Drawing.Point(300, 58)
        Me.DataAcquisti.Name = "DataAcquisti"
        Me.DataAcquisti.Size = New System.Drawing.Size(97, 20)
        Me.Controls.Add(Me.DataAcquisti)
        '
        'Acconti2
        '
        Me.Acconti2.Location = New System.Drawing.Point(592, 414)
        Me.Acconti2.Name = "Acconti2"
        Me.Acconti2.Size = New System.Drawing.Size(88, 20)
        Me.Controls.Add(Me.Acconti2)
        '
        'CampoDes
        '
        Me.CampoDes.Location = New System.Drawing.Point(128, 106)
        Me.CampoDes.Name = "CampoDes"
        Me.CampoDes.Size = New System.Drawing.Size(455, 21)
        Me.Frame1.Controls.Add(Me.CampoDes)
        '
        'DCBItemBLine
        '
        Me.DCBItemBLine.Location = New System.Drawing.Point(8, 601)
        Me.DCBItemBLine.Name = "DCBItemBLine"
        Me.DCBItemBLine.Size = New System.Drawing.Size(220, 24)
        Me.Controls.Add(Me.DCBItemBLine)
        '
        'DCBItemTax
        '
        Me.DCBItemTax.Location = New System.Drawing.Point(234, 601)
        Me.DCBItemTax.Name = "DCBItemTax"
        Me.DCBItemTax.Size = New System.Drawing.Size(220, 24)
        Me.Controls.Add(Me.DCBItemTax)
        '
        'DCBItemVat
        '
        Me.DCBItemVat.Location = New System.Drawing.Point(460, 601)
        Me.DCBItemVat.Name = "DCBItemVat"
        Me.DCBItemVat.Size = New System.Drawing.Size(220, 24)
        Me.Controls.Add(Me.DCBItemVat)
        '
        'Acconti1
        '
        Me.Acconti1.Location = New System.Drawing.Point(686, 601)
        Me.Acconti1.Name = "Acconti1"
        Me.Acconti1.Size = New System.Drawing.Size(120, 22)
        Me.Controls.Add(Me.Acconti1)
        '
        'GestioneAcquisti_14
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(910, 633)
        Me.Controls.Add(Me.ComboLingua)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.datareport)
        Me.Controls.Add(Me.Command7)
        Me.Controls.Add(Me.DataCombo1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label37)
        Me.Controls.Add(Me.Label36)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Location = New System.Drawing.Point(4, 23)
        Me.MaximizeBox = False
        Me.Name = "GestioneBustePagaLocoCorrezione"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = """Fabrikam Budget Suite"""
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.Frame3.ResumeLayout(False)
        Me.Frame3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
