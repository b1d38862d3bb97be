Partial Class GestioneBustePagaLoco_14
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GestioneBustePagaLoco_14))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.Option11 = New System.Windows.Forms.RadioButton()
        Me.Option10 = New System.Windows.Forms.RadioButton()
        Me.Eurodepositi = New System.Windows.Forms.TextBox()
        Me.Ref_Nr = New System.Windows.Forms.TextBox()
        Me.IrpefLorda = New System.Windows.Forms.TextBox()
        Me.Saldo1 = New System.Windows.Forms.TextBox()
        Me.S_budget = New System.Windows.Forms.TextBox()
        Me.Oneri0 = New System.Windows.Forms.TextBox()
        Me.Oneri1 = New System.Windows.Forms.TextBox()
        Me.Oneri2 = New System.Windows.Forms.TextBox()
        Me.Oneri3 = New System.Windows.Forms.TextBox()
        Me.Oneri4 = New System.Windows.Forms.TextBox()
        Me.OneriOng0 = New System.Windows.Forms.TextBox()
        Me.OneriOng1 = New System.Windows.Forms.TextBox()
        Me.OneriOng2 = New System.Windows.Forms.TextBox()
        Me.OneriOng3 = New System.Windows.Forms.TextBox()
        Me.OneriOng4 = New System.Windows.Forms.TextBox()
        Me.EmolumentoLordo = New System.Windows.Forms.TextBox()
        Me.Option12 = New System.Windows.Forms.RadioButton()
        Me.DataReport = New System.Windows.Forms.TextBox()
        Me.Command7 = New System.Windows.Forms.Button()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.Loan = New System.Windows.Forms.TextBox()
        Me.EmolumentoNetto = New System.Windows.Forms.TextBox()
        Me.Acconti = New System.Windows.Forms.TextBox()
        Me.Advance = New System.Windows.Forms.TextBox()
        Me.N_Advance = New System.Windows.Forms.TextBox()
        Me.Command3 = New System.Windows.Forms.Button()
        Me.N_Pagamento = New System.Windows.Forms.TextBox()
        Me.NumeroTransazione = New System.Windows.Forms.TextBox()
        Me.DcBanca = New System.Windows.Forms.ComboBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.Databusta = New System.Windows.Forms.TextBox()
        Me.Combo1 = New System.Windows.Forms.ComboBox()
        Me.DcContatti = New System.Windows.Forms.ComboBox()
        Me.DCBItem = New System.Windows.Forms.ComboBox()
        Me.DcValuta = New System.Windows.Forms.ComboBox()
        Me.CampoDes = New System.Windows.Forms.ComboBox()
        Me.DCSede = New System.Windows.Forms.ComboBox()
        Me.DCSedeAmm = New System.Windows.Forms.ComboBox()
        Me.DCProgetto = New System.Windows.Forms.ComboBox()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.LabelOneri0 = New System.Windows.Forms.Label()
        Me.LabelOneri1 = New System.Windows.Forms.Label()
        Me.LabelOneri2 = New System.Windows.Forms.Label()
        Me.LabelOneri3 = New System.Windows.Forms.Label()
        Me.LabelOneri4 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Command39 = New System.Windows.Forms.Button()
        Me.NrPr = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Frame2.SuspendLayout
        Me.SuspendLayout
        '
        'Option11
        '
        Me.Option11.BackColor = System.Drawing.SystemColors.Control
        Me.Option11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option11.Location = New System.Drawing.Point(413, 123)
        Me.Option11.Margin = New System.Windows.Forms.Padding(4)
        Me.Option11.Name = "Option11"
        Me.Option11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option11.Size = New System.Drawing.Size(15, 15)
        Me.Option11.TabIndex = 76
        Me.Option11.TabStop = true
        Me.Option11.UseVisualStyleBackColor = false
        '
        'Option10
        '
        Me.Option10.BackColor = System.Drawing.SystemColors.Control
        Me.Option10.Checked = true
        Me.Option10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option10.Location = New System.Drawing.Point(237, 123)
        Me.Option10.Margin = New System.Windows.Forms.Padding(4)
        Me.Option10.Name = "Option10"
        Me.Option10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option10.Size = New System.Drawing.Size(16, 15)
        Me.Option10.TabIndex = 75
        Me.Option10.TabStop = true
        Me.Option10.UseVisualStyleBackColor = false
        '
        'Eurodepositi
        '
        Me.Eurodepositi.AcceptsReturn = true
        Me.Eurodepositi.BackColor = System.Drawing.SystemColors.Window
        Me.Eurodepositi.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Eurodepositi.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Eurodepositi.Location = New System.Drawing.Point(348, 180)
        Me.Eurodepositi.Margin = New System.Windows.Forms.Padding(4)
        Me.Eurodepositi.MaxLength = 0
        Me.Eurodepositi.Name = "Eurodepositi"
        Me.Eurodepositi.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Eurodepositi.Size = New System.Drawing.Size(107, 20)
        Me.Eurodepositi.TabIndex = 12
        Me.Eurodepositi.TabStop = false
        Me.Eurodepositi.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Ref_Nr
        '
        Me.Ref_Nr.AcceptsReturn = true
        Me.Ref_Nr.BackColor = System.Drawing.SystemColors.Window
        Me.Ref_Nr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Ref_Nr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Ref_Nr.Location = New System.Drawing.Point(515, 159)
        Me.Ref_Nr.Margin = New System.Windows.Forms.Padding(4)
        Me.Ref_Nr.MaxLength = 50
        Me.Ref_Nr.Name = "Ref_Nr"
        Me.Ref_Nr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Ref_Nr.Size = New System.Drawing.Size(204, 20)
        Me.Ref_Nr.TabIndex = 9
        Me.Ref_Nr.TabStop = false
        '
        'IrpefLorda
        '
        Me.IrpefLorda.AcceptsReturn = true
        Me.IrpefLorda.BackColor = System.Drawing.SystemColors.Window
        Me.IrpefLorda.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.IrpefLorda.ForeColor = System.Drawing.SystemColors.WindowText
        Me.IrpefLorda.Location = New System.Drawing.Point(581, 180)
        Me.IrpefLorda.Margin = New System.Windows.Forms.Padding(4)
        Me.IrpefLorda.MaxLength = 0
        Me.IrpefLorda.Name = "IrpefLorda"
        Me.IrpefLorda.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.IrpefLorda.Size = New System.Drawing.Size(107, 20)
        Me.IrpefLorda.TabIndex = 13
        Me.IrpefLorda.TabStop = false
        Me.IrpefLorda.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Saldo1
        '
        Me.Saldo1.AcceptsReturn = true
        Me.Saldo1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192,Byte),Integer), CType(CType(255,Byte),Integer), CType(CType(255,Byte),Integer))
        Me.Saldo1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Saldo1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Saldo1.Location = New System.Drawing.Point(720, 98)
        Me.Saldo1.Margin = New System.Windows.Forms.Padding(4)
        Me.Saldo1.MaxLength = 0
        Me.Saldo1.Name = "Saldo1"
        Me.Saldo1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Saldo1.Size = New System.Drawing.Size(139, 20)
        Me.Saldo1.TabIndex = 52
        Me.Saldo1.TabStop = false
        Me.Saldo1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'S_budget
        '
        Me.S_budget.AcceptsReturn = true
        Me.S_budget.BackColor = System.Drawing.Color.FromArgb(CType(CType(192,Byte),Integer), CType(CType(255,Byte),Integer), CType(CType(255,Byte),Integer))
        Me.S_budget.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.S_budget.ForeColor = System.Drawing.SystemColors.WindowText
        Me.S_budget.Location = New System.Drawing.Point(580, 98)
        Me.S_budget.Margin = New System.Windows.Forms.Padding(4)
        Me.S_budget.MaxLength = 0
        Me.S_budget.Name = "S_budget"
        Me.S_budget.ReadOnly = true
        Me.S_budget.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.S_budget.Size = New System.Drawing.Size(139, 20)
        Me.S_budget.TabIndex = 51
        Me.S_budget.TabStop = false
        Me.S_budget.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Oneri0
        '
        Me.Oneri0.AcceptsReturn = true
        Me.Oneri0.BackColor = System.Drawing.SystemColors.Window
        Me.Oneri0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Oneri0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Oneri0.Location = New System.Drawing.Point(277, 239)
        Me.Oneri0.Margin = New System.Windows.Forms.Padding(4)
        Me.Oneri0.MaxLength = 0
        Me.Oneri0.Name = "Oneri0"
        Me.Oneri0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Oneri0.Size = New System.Drawing.Size(107, 20)
        Me.Oneri0.TabIndex = 14
        Me.Oneri0.TabStop = false
        Me.Oneri0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Oneri1
        '
        Me.Oneri1.AcceptsReturn = true
        Me.Oneri1.BackColor = System.Drawing.SystemColors.Window
        Me.Oneri1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Oneri1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Oneri1.Location = New System.Drawing.Point(684, 240)
        Me.Oneri1.Margin = New System.Windows.Forms.Padding(4)
        Me.Oneri1.MaxLength = 0
        Me.Oneri1.Name = "Oneri1"
        Me.Oneri1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Oneri1.Size = New System.Drawing.Size(107, 20)
        Me.Oneri1.TabIndex = 16
        Me.Oneri1.TabStop = false
        Me.Oneri1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Oneri2
        '
        Me.Oneri2.AcceptsReturn = true
        Me.Oneri2.BackColor = System.Drawing.SystemColors.Window
        Me.Oneri2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Oneri2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Oneri2.Location = New System.Drawing.Point(277, 259)
        Me.Oneri2.Margin = New System.Windows.Forms.Padding(4)
        Me.Oneri2.MaxLength = 0
        Me.Oneri2.Name = "Oneri2"
        Me.Oneri2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Oneri2.Size = New System.Drawing.Size(107, 20)
        Me.Oneri2.TabIndex = 18
        Me.Oneri2.TabStop = false
        Me.Oneri2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Oneri3
        '
        Me.Oneri3.AcceptsReturn = true
        Me.Oneri3.BackColor = System.Drawing.SystemColors.Window
        Me.Oneri3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Oneri3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Oneri3.Location = New System.Drawing.Point(684, 260)
        Me.Oneri3.Margin = New System.Windows.Forms.Padding(4)
        Me.Oneri3.MaxLength = 0
        Me.Oneri3.Name = "Oneri3"
        Me.Oneri3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Oneri3.Size = New System.Drawing.Size(107, 20)
        Me.Oneri3.TabIndex = 20
        Me.Oneri3.TabStop = false
        Me.Oneri3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Oneri4
        '
        Me.Oneri4.AcceptsReturn = true
        Me.Oneri4.BackColor = System.Drawing.SystemColors.Window
        Me.Oneri4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Oneri4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Oneri4.Location = New System.Drawing.Point(277, 279)
        Me.Oneri4.Margin = New System.Windows.Forms.Padding(4)
        Me.Oneri4.MaxLength = 0
        Me.Oneri4.Name = "Oneri4"
        Me.Oneri4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Oneri4.Size = New System.Drawing.Size(107, 20)
        Me.Oneri4.TabIndex = 22
        Me.Oneri4.TabStop = false
        Me.Oneri4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'OneriOng0
        '
        Me.OneriOng0.AcceptsReturn = true
        Me.OneriOng0.BackColor = System.Drawing.SystemColors.Window
        Me.OneriOng0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.OneriOng0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.OneriOng0.Location = New System.Drawing.Point(383, 239)
        Me.OneriOng0.Margin = New System.Windows.Forms.Padding(4)
        Me.OneriOng0.MaxLength = 0
        Me.OneriOng0.Name = "OneriOng0"
        Me.OneriOng0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OneriOng0.Size = New System.Drawing.Size(107, 20)
        Me.OneriOng0.TabIndex = 15
        Me.OneriOng0.TabStop = false
        Me.OneriOng0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'OneriOng1
        '
        Me.OneriOng1.AcceptsReturn = true
        Me.OneriOng1.BackColor = System.Drawing.SystemColors.Window
        Me.OneriOng1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.OneriOng1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.OneriOng1.Location = New System.Drawing.Point(790, 240)
        Me.OneriOng1.Margin = New System.Windows.Forms.Padding(4)
        Me.OneriOng1.MaxLength = 0
        Me.OneriOng1.Name = "OneriOng1"
        Me.OneriOng1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OneriOng1.Size = New System.Drawing.Size(107, 20)
        Me.OneriOng1.TabIndex = 17
        Me.OneriOng1.TabStop = false
        Me.OneriOng1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'OneriOng2
        '
        Me.OneriOng2.AcceptsReturn = true
        Me.OneriOng2.BackColor = System.Drawing.SystemColors.Window
        Me.OneriOng2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.OneriOng2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.OneriOng2.Location = New System.Drawing.Point(383, 259)
        Me.OneriOng2.Margin = New System.Windows.Forms.Padding(4)
        Me.OneriOng2.MaxLength = 0
        Me.OneriOng2.Name = "OneriOng2"
        Me.OneriOng2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OneriOng2.Size = New System.Drawing.Size(107, 20)
        Me.OneriOng2.TabIndex = 19
        Me.OneriOng2.TabStop = false
        Me.OneriOng2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'OneriOng3
        '
        Me.OneriOng3.AcceptsReturn = true
        Me.OneriOng3.BackColor = System.Drawing.SystemColors.Window
        Me.OneriOng3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.OneriOng3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.OneriOng3.Location = New System.Drawing.Point(790, 260)
        Me.OneriOng3.Margin = New System.Windows.Forms.Padding(4)
        Me.OneriOng3.MaxLength = 0
        Me.OneriOng3.Name = "OneriOng3"
        Me.OneriOng3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OneriOng3.Size = New System.Drawing.Size(107, 20)
        Me.OneriOng3.TabIndex = 21
        Me.OneriOng3.TabStop = false
        Me.OneriOng3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'OneriOng4
        '
        Me.OneriOng4.AcceptsReturn = true
        Me.OneriOng4.BackColor = System.Drawing.SystemColors.Window
        Me.OneriOng4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.OneriOng4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.OneriOng4.Location = New System.Drawing.Point(383, 279)
        Me.OneriOng4.Margin = New System.Windows.Forms.Padding(4)
        Me.OneriOng4.MaxLength = 0
        Me.OneriOng4.Name = "OneriOng4"
        Me.OneriOng4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OneriOng4.Size = New System.Drawing.Size(107, 20)
        Me.OneriOng4.TabIndex = 23
        Me.OneriOng4.TabStop = false
        Me.OneriOng4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'EmolumentoLordo
        '
        Me.EmolumentoLordo.AcceptsReturn = true
        Me.EmolumentoLordo.BackColor = System.Drawing.Color.FromArgb(CType(CType(204,Byte),Integer), CType(CType(255,Byte),Integer), CType(CType(255,Byte),Integer))
        Me.EmolumentoLordo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.EmolumentoLordo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.EmolumentoLordo.Location = New System.Drawing.Point(768, 299)
        Me.EmolumentoLordo.Margin = New System.Windows.Forms.Padding(4)
        Me.EmolumentoLordo.MaxLength = 0
        Me.EmolumentoLordo.Name = "EmolumentoLordo"
        Me.EmolumentoLordo.ReadOnly = true
        Me.EmolumentoLordo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EmolumentoLordo.Size = New System.Drawing.Size(128, 20)
        Me.EmolumentoLordo.TabIndex = 50
        Me.EmolumentoLordo.TabStop = false
        Me.EmolumentoLordo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Option12
        '
        Me.Option12.BackColor = System.Drawing.SystemColors.Control
        Me.Option12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option12.Location = New System.Drawing.Point(520, 123)
        Me.Option12.Margin = New System.Windows.Forms.Padding(4)
        Me.Option12.Name = "Option12"
        Me.Option12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option12.Size = New System.Drawing.Size(23, 15)
        Me.Option12.TabIndex = 48
        Me.Option12.TabStop = true
        Me.Option12.UseVisualStyleBackColor = false
        '
        'DataReport
        '
        Me.DataReport.AcceptsReturn = true
        Me.DataReport.BackColor = System.Drawing.Color.White
        Me.DataReport.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataReport.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataReport.Location = New System.Drawing.Point(544, 56)
        Me.DataReport.Margin = New System.Windows.Forms.Padding(4)
        Me.DataReport.MaxLength = 0
        Me.DataReport.Name = "DataReport"
        Me.DataReport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataReport.Size = New System.Drawing.Size(85, 20)
        Me.DataReport.TabIndex = 3
        Me.DataReport.TabStop = false
        '
        'Command7
        '
        Me.Command7.BackColor = System.Drawing.SystemColors.Control
        Me.Command7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command7.Image = CType(resources.GetObject("Command7.Image"),System.Drawing.Image)
        Me.Command7.Location = New System.Drawing.Point(714, 484)
        Me.Command7.Margin = New System.Windows.Forms.Padding(4)
        Me.Command7.Name = "Command7"
        Me.Command7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command7.Size = New System.Drawing.Size(183, 60)
        Me.Command7.TabIndex = 32
        Me.Command7.TabStop = false
        Me.Command7.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command7.UseVisualStyleBackColor = false
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.Loan)
        Me.Frame2.Controls.Add(Me.EmolumentoNetto)
        Me.Frame2.Controls.Add(Me.Acconti)
        Me.Frame2.Controls.Add(Me.Advance)
        Me.Frame2.Controls.Add(Me.N_Advance)
        Me.Frame2.Controls.Add(Me.Command3)
        Me.Frame2.Controls.Add(Me.N_Pagamento)
        Me.Frame2.Controls.Add(Me.NumeroTransazione)
        Me.Frame2.Controls.Add(Me.DcBanca)
        Me.Frame2.Controls.Add(Me.Label19)
        Me.Frame2.Controls.Add(Me.Label34)
        Me.Frame2.Controls.Add(Me.Label26)
        Me.Frame2.Controls.Add(Me.Label5)
        Me.Frame2.Controls.Add(Me.Label17)
        Me.Frame2.Controls.Add(Me.Label18)
        Me.Frame2.Controls.Add(Me.Label6)
        Me.Frame2.Controls.Add(Me.Label35)
        Me.Frame2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.Frame2.Location = New System.Drawing.Point(5, 327)
        Me.Frame2.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(892, 149)
        Me.Frame2.TabIndex = 30
        Me.Frame2.TabStop = false
        Me.Frame2.Text = "Payment"
        Me.Frame2.Visible = false
        '
        'Loan
        '
        Me.Loan.AcceptsReturn = true
        Me.Loan.BackColor = System.Drawing.Color.FromArgb(CType(CType(192,Byte),Integer), CType(CType(255,Byte),Integer), CType(CType(255,Byte),Integer))
        Me.Loan.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Loan.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Loan.Location = New System.Drawing.Point(128, 92)
        Me.Loan.Margin = New System.Windows.Forms.Padding(4)
        Me.Loan.MaxLength = 0
        Me.Loan.Name = "Loan"
        Me.Loan.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Loan.Size = New System.Drawing.Size(139, 20)
        Me.Loan.TabIndex = 25
        Me.Loan.TabStop = false
        Me.Loan.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'EmolumentoNetto
        '
        Me.EmolumentoNetto.AcceptsReturn = true
        Me.EmolumentoNetto.BackColor = System.Drawing.Color.FromArgb(CType(CType(204,Byte),Integer), CType(CType(255,Byte),Integer), CType(CType(255,Byte),Integer))
        Me.EmolumentoNetto.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.EmolumentoNetto.ForeColor = System.Drawing.SystemColors.WindowText
        Me.EmolumentoNetto.Location = New System.Drawing.Point(127, 18)
        Me.EmolumentoNetto.Margin = New System.Windows.Forms.Padding(4)
        Me.EmolumentoNetto.MaxLength = 0
        Me.EmolumentoNetto.Name = "EmolumentoNetto"
        Me.EmolumentoNetto.ReadOnly = true
        Me.EmolumentoNetto.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EmolumentoNetto.Size = New System.Drawing.Size(139, 20)
        Me.EmolumentoNetto.TabIndex = 42
        Me.EmolumentoNetto.TabStop = false
        Me.EmolumentoNetto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Acconti
        '
        Me.Acconti.AcceptsReturn = true
        Me.Acconti.BackColor = System.Drawing.SystemColors.Window
        Me.Acconti.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Acconti.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Acconti.Location = New System.Drawing.Point(128, 116)
        Me.Acconti.Margin = New System.Windows.Forms.Padding(4)
        Me.Acconti.MaxLength = 0
        Me.Acconti.Name = "Acconti"
        Me.Acconti.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Acconti.Size = New System.Drawing.Size(139, 20)
        Me.Acconti.TabIndex = 26
        Me.Acconti.TabStop = false
        Me.Acconti.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Advance
        '
        Me.Advance.AcceptsReturn = true
        Me.Advance.BackColor = System.Drawing.SystemColors.Window
        Me.Advance.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Advance.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Advance.Location = New System.Drawing.Point(128, 69)
        Me.Advance.Margin = New System.Windows.Forms.Padding(4)
        Me.Advance.MaxLength = 0
        Me.Advance.Name = "Advance"
        Me.Advance.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Advance.Size = New System.Drawing.Size(139, 20)
        Me.Advance.TabIndex = 24
        Me.Advance.TabStop = false
        Me.Advance.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'N_Advance
        '
        Me.N_Advance.AcceptsReturn = true
        Me.N_Advance.BackColor = System.Drawing.Color.FromArgb(CType(CType(255,Byte),Integer), CType(CType(255,Byte),Integer), CType(CType(192,Byte),Integer))
        Me.N_Advance.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.N_Advance.ForeColor = System.Drawing.SystemColors.WindowText
        Me.N_Advance.Location = New System.Drawing.Point(559, 69)
        Me.N_Advance.Margin = New System.Windows.Forms.Padding(4)
        Me.N_Advance.MaxLength = 0
        Me.N_Advance.Name = "N_Advance"
        Me.N_Advance.ReadOnly = true
        Me.N_Advance.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.N_Advance.Size = New System.Drawing.Size(107, 20)
        Me.N_Advance.TabIndex = 40
        Me.N_Advance.TabStop = false
        Me.N_Advance.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Command3
        '
        Me.Command3.BackColor = System.Drawing.SystemColors.Control
        Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command3.Image = CType(resources.GetObject("Command3.Image"),System.Drawing.Image)
        Me.Command3.Location = New System.Drawing.Point(709, 81)
        Me.Command3.Margin = New System.Windows.Forms.Padding(4)
        Me.Command3.Name = "Command3"
        Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command3.Size = New System.Drawing.Size(172, 60)
        Me.Command3.TabIndex = 39
        Me.Command3.TabStop = false
        Me.Command3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command3.UseVisualStyleBackColor = false
        '
        'N_Pagamento
        '
        Me.N_Pagamento.AcceptsReturn = true
        Me.N_Pagamento.BackColor = System.Drawing.Color.FromArgb(CType(CType(255,Byte),Integer), CType(CType(255,Byte),Integer), CType(CType(192,Byte),Integer))
        Me.N_Pagamento.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.N_Pagamento.ForeColor = System.Drawing.SystemColors.WindowText
        Me.N_Pagamento.Location = New System.Drawing.Point(559, 94)
        Me.N_Pagamento.Margin = New System.Windows.Forms.Padding(4)
        Me.N_Pagamento.MaxLength = 0
        Me.N_Pagamento.Name = "N_Pagamento"
        Me.N_Pagamento.ReadOnly = true
        Me.N_Pagamento.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.N_Pagamento.Size = New System.Drawing.Size(107, 20)
        Me.N_Pagamento.TabIndex = 37
        Me.N_Pagamento.TabStop = false
        Me.N_Pagamento.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'NumeroTransazione
        '
        Me.NumeroTransazione.AcceptsReturn = true
        Me.NumeroTransazione.BackColor = System.Drawing.Color.FromArgb(CType(CType(255,Byte),Integer), CType(CType(255,Byte),Integer), CType(CType(192,Byte),Integer))
        Me.NumeroTransazione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NumeroTransazione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NumeroTransazione.Location = New System.Drawing.Point(559, 119)
        Me.NumeroTransazione.Margin = New System.Windows.Forms.Padding(4)
        Me.NumeroTransazione.MaxLength = 0
        Me.NumeroTransazione.Name = "NumeroTransazione"
        Me.NumeroTransazione.ReadOnly = true
        Me.NumeroTransazione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NumeroTransazione.Size = New System.Drawing.Size(107, 20)
        Me.NumeroTransazione.TabIndex = 34
        Me.NumeroTransazione.TabStop = false
        Me.NumeroTransazione.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DcBanca
        '
        Me.DcBanca.FormattingEnabled = true
        Me.DcBanca.Location = New System.Drawing.Point(127, 44)
        Me.DcBanca.Margin = New System.Windows.Forms.Padding(4)
        Me.DcBanca.Name = "DcBanca"
        Me.DcBanca.Size = New System.Drawing.Size(376, 21)
        Me.DcBanca.TabIndex = 78
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.SystemColors.Control
        Me.Label19.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label19.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.Label19.Location = New System.Drawing.Point(11, 117)
        Me.Label19.Margin = New System.Windows.Forms.Padding(4,0,4,0)
        Me.Label19.Name = "Label19"
        Me.Label19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label19.Size = New System.Drawing.Size(119, 15)
        Me.Label19.TabIndex = 47
        Me.Label19.Text = "Payed Amount"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label34
        '
        Me.Label34.BackColor = System.Drawing.SystemColors.Control
        Me.Label34.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label34.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.Label34.Location = New System.Drawing.Point(11, 21)
        Me.Label34.Margin = New System.Windows.Forms.Padding(4,0,4,0)
        Me.Label34.Name = "Label34"
        Me.Label34.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label34.Size = New System.Drawing.Size(108, 15)
        Me.Label34.TabIndex = 46
        Me.Label34.Text = "Debit"
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label26
        '
        Me.Label26.BackColor = System.Drawing.SystemColors.Control
        Me.Label26.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.Label26.Location = New System.Drawing.Point(11, 94)
        Me.Label26.Margin = New System.Windows.Forms.Padding(4,0,4,0)
        Me.Label26.Name = "Label26"
        Me.Label26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label26.Size = New System.Drawing.Size(119, 15)
        Me.Label26.TabIndex = 45
        Me.Label26.Text = "Loan"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.Label5.Location = New System.Drawing.Point(11, 46)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4,0,4,0)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(96, 15)
        Me.Label5.TabIndex = 44
        Me.Label5.Text = "From"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.SystemColors.Control
        Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.Label17.Location = New System.Drawing.Point(11, 69)
        Me.Label17.Margin = New System.Windows.Forms.Padding(4,0,4,0)
        Me.Label17.Name = "Label17"
        Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label17.Size = New System.Drawing.Size(119, 15)
        Me.Label17.TabIndex = 43
        Me.Label17.Text = "Advance"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.SystemColors.Control
        Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.Label18.Location = New System.Drawing.Point(398, 70)
        Me.Label18.Margin = New System.Windows.Forms.Padding(4,0,4,0)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(161, 15)
        Me.Label18.TabIndex = 41
        Me.Label18.Text = "Advance Record Nr."
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.Label6.Location = New System.Drawing.Point(398, 95)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4,0,4,0)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(161, 15)
        Me.Label6.TabIndex = 38
        Me.Label6.Text = "Payment Record Nr."
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label35
        '
        Me.Label35.BackColor = System.Drawing.SystemColors.Control
        Me.Label35.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label35.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.Label35.Location = New System.Drawing.Point(398, 120)
        Me.Label35.Margin = New System.Windows.Forms.Padding(4,0,4,0)
        Me.Label35.Name = "Label35"
        Me.Label35.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label35.Size = New System.Drawing.Size(161, 15)
        Me.Label35.TabIndex = 36
        Me.Label35.Text = "Debit Record Nr."
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Image = CType(resources.GetObject("Command2.Image"),System.Drawing.Image)
        Me.Command2.Location = New System.Drawing.Point(534, 484)
        Me.Command2.Margin = New System.Windows.Forms.Padding(4)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(172, 60)
        Me.Command2.TabIndex = 35
        Me.Command2.TabStop = false
        Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command2.UseVisualStyleBackColor = false
        '
        'Databusta
        '
        Me.Databusta.AcceptsReturn = true
        Me.Databusta.BackColor = System.Drawing.Color.White
        Me.Databusta.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Databusta.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Databusta.Location = New System.Drawing.Point(362, 56)
        Me.Databusta.Margin = New System.Windows.Forms.Padding(4)
        Me.Databusta.MaxLength = 0
        Me.Databusta.Name = "Databusta"
        Me.Databusta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Databusta.Size = New System.Drawing.Size(85, 20)
        Me.Databusta.TabIndex = 2
        Me.Databusta.TabStop = false
        '
        'Combo1
        '
        Me.Combo1.BackColor = System.Drawing.SystemColors.Window
        Me.Combo1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Combo1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo1.Location = New System.Drawing.Point(128, 56)
        Me.Combo1.Margin = New System.Windows.Forms.Padding(4)
        Me.Combo1.Name = "Combo1"
        Me.Combo1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo1.Size = New System.Drawing.Size(160, 21)
        Me.Combo1.TabIndex = 1
        Me.Combo1.TabStop = false
        '
        'DcContatti
        '
        Me.DcContatti.FormattingEnabled = true
        Me.DcContatti.Location = New System.Drawing.Point(128, 35)
        Me.DcContatti.Margin = New System.Windows.Forms.Padding(4)
        Me.DcContatti.Name = "DcContatti"
        Me.DcContatti.Size = New System.Drawing.Size(257, 21)
        Me.DcContatti.TabIndex = 0
        '
        'DCBItem
        '
        Me.DCBItem.FormattingEnabled = true
        Me.DCBItem.Location = New System.Drawing.Point(131, 138)
        Me.DCBItem.Margin = New System.Windows.Forms.Padding(4)
        Me.DCBItem.Name = "DCBItem"
        Me.DCBItem.Size = New System.Drawing.Size(412, 21)
        Me.DCBItem.TabIndex = 7
        '
        'DcValuta
        '
        Me.DcValuta.FormattingEnabled = true
        Me.DcValuta.Location = New System.Drawing.Point(132, 180)
        Me.DcValuta.Margin = New System.Windows.Forms.Padding(4)
        Me.DcValuta.Name = "DcValuta"
        Me.DcValuta.Size = New System.Drawing.Size(81, 21)
        Me.DcValuta.TabIndex = 11
        '
        'CampoDes
        '
        Me.CampoDes.FormattingEnabled = true
        Me.CampoDes.Location = New System.Drawing.Point(131, 159)
        Me.CampoDes.Margin = New System.Windows.Forms.Padding(4)
        Me.CampoDes.Name = "CampoDes"
        Me.CampoDes.Size = New System.Drawing.Size(324, 21)
        Me.CampoDes.TabIndex = 8
        '
        'DCSede
        '
        Me.DCSede.FormattingEnabled = true
        Me.DCSede.Location = New System.Drawing.Point(128, 98)
        Me.DCSede.Margin = New System.Windows.Forms.Padding(4)
        Me.DCSede.Name = "DCSede"
        Me.DCSede.Size = New System.Drawing.Size(153, 21)
        Me.DCSede.TabIndex = 5
        '
        'DCSedeAmm
        '
        Me.DCSedeAmm.FormattingEnabled = true
        Me.DCSedeAmm.Location = New System.Drawing.Point(421, 98)
        Me.DCSedeAmm.Margin = New System.Windows.Forms.Padding(4)
        Me.DCSedeAmm.Name = "DCSedeAmm"
        Me.DCSedeAmm.Size = New System.Drawing.Size(153, 21)
        Me.DCSedeAmm.TabIndex = 6
        '
        'DCProgetto
        '
        Me.DCProgetto.FormattingEnabled = true
        Me.DCProgetto.Location = New System.Drawing.Point(128, 77)
        Me.DCProgetto.Margin = New System.Windows.Forms.Padding(4)
        Me.DCProgetto.Name = "DCProgetto"
        Me.DCProgetto.Size = New System.Drawing.Size(321, 21)
        Me.DCProgetto.TabIndex = 4
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.SystemColors.Control
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.Label21.Location = New System.Drawing.Point(253, 123)
        Me.Label21.Margin = New System.Windows.Forms.Padding(4,0,4,0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(160, 15)
        Me.Label21.TabIndex = 77
        Me.Label21.Text = "Solo B.Items Progetto  A---->Z"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.SystemColors.Control
        Me.Label20.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.Label20.Location = New System.Drawing.Point(128, 123)
        Me.Label20.Margin = New System.Windows.Forms.Padding(4,0,4,0)
        Me.Label20.Name = "Label20"
        Me.Label20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label20.Size = New System.Drawing.Size(109, 15)
        Me.Label20.TabIndex = 74
        Me.Label20.Text = "Visualizza: Digit B.Items"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.Label9.Location = New System.Drawing.Point(11, 141)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4,0,4,0)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(109, 15)
        Me.Label9.TabIndex = 73
        Me.Label9.Text = "Budget Item"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.Label11.Location = New System.Drawing.Point(221, 183)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4,0,4,0)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(119, 15)
        Me.Label11.TabIndex = 72
        Me.Label11.Text = "Gross Amount"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.Label12.Location = New System.Drawing.Point(10, 162)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4,0,4,0)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(109, 15)
        Me.Label12.TabIndex = 71
        Me.Label12.Text = "Description"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.Label13.Location = New System.Drawing.Point(464, 162)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4,0,4,0)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(51, 15)
        Me.Label13.TabIndex = 70
        Me.Label13.Text = "Ref. Nr."
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label38
        '
        Me.Label38.BackColor = System.Drawing.SystemColors.Control
        Me.Label38.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label38.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.Label38.Location = New System.Drawing.Point(11, 80)
        Me.Label38.Margin = New System.Windows.Forms.Padding(4,0,4,0)
        Me.Label38.Name = "Label38"
        Me.Label38.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label38.Size = New System.Drawing.Size(109, 15)
        Me.Label38.TabIndex = 69
        Me.Label38.Text = "Project"
        Me.Label38.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.Label2.Location = New System.Drawing.Point(11, 183)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4,0,4,0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(109, 15)
        Me.Label2.TabIndex = 68
        Me.Label2.Text = "Currency"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label22
        '
        Me.Label22.BackColor = System.Drawing.SystemColors.Control
        Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.Label22.Location = New System.Drawing.Point(11, 101)
        Me.Label22.Margin = New System.Windows.Forms.Padding(4,0,4,0)
        Me.Label22.Name = "Label22"
        Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label22.Size = New System.Drawing.Size(109, 15)
        Me.Label22.TabIndex = 67
        Me.Label22.Text = "Office Charged"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label24
        '
        Me.Label24.BackColor = System.Drawing.SystemColors.Control
        Me.Label24.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.Label24.Location = New System.Drawing.Point(461, 183)
        Me.Label24.Margin = New System.Windows.Forms.Padding(4,0,4,0)
        Me.Label24.Name = "Label24"
        Me.Label24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label24.Size = New System.Drawing.Size(119, 15)
        Me.Label24.TabIndex = 66
        Me.Label24.Text = "Local Charges"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.Label16.Location = New System.Drawing.Point(720, 83)
        Me.Label16.Margin = New System.Windows.Forms.Padding(4,0,4,0)
        Me.Label16.Name = "Label16"
        Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label16.Size = New System.Drawing.Size(140, 15)
        Me.Label16.TabIndex = 65
        Me.Label16.Text = "Balance until now"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.Label8.Location = New System.Drawing.Point(580, 83)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4,0,4,0)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(140, 15)
        Me.Label8.TabIndex = 64
        Me.Label8.Text = "Budget"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LabelOneri0
        '
        Me.LabelOneri0.BackColor = System.Drawing.SystemColors.Control
        Me.LabelOneri0.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelOneri0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.LabelOneri0.Location = New System.Drawing.Point(88, 242)
        Me.LabelOneri0.Margin = New System.Windows.Forms.Padding(4,0,4,0)
        Me.LabelOneri0.Name = "LabelOneri0"
        Me.LabelOneri0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelOneri0.Size = New System.Drawing.Size(184, 15)
        Me.LabelOneri0.TabIndex = 63
        Me.LabelOneri0.Text = "Oneri Locali"
        Me.LabelOneri0.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LabelOneri0.Visible = false
        '
        'LabelOneri1
        '
        Me.LabelOneri1.BackColor = System.Drawing.SystemColors.Control
        Me.LabelOneri1.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelOneri1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.LabelOneri1.Location = New System.Drawing.Point(492, 243)
        Me.LabelOneri1.Margin = New System.Windows.Forms.Padding(4,0,4,0)
        Me.LabelOneri1.Name = "LabelOneri1"
        Me.LabelOneri1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelOneri1.Size = New System.Drawing.Size(184, 15)
        Me.LabelOneri1.TabIndex = 62
        Me.LabelOneri1.Text = "Oneri Locali"
        Me.LabelOneri1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LabelOneri1.Visible = false
        '
        'LabelOneri2
        '
        Me.LabelOneri2.BackColor = System.Drawing.SystemColors.Control
        Me.LabelOneri2.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelOneri2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.LabelOneri2.Location = New System.Drawing.Point(88, 262)
        Me.LabelOneri2.Margin = New System.Windows.Forms.Padding(4,0,4,0)
        Me.LabelOneri2.Name = "LabelOneri2"
        Me.LabelOneri2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelOneri2.Size = New System.Drawing.Size(184, 15)
        Me.LabelOneri2.TabIndex = 61
        Me.LabelOneri2.Text = "Oneri Locali"
        Me.LabelOneri2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LabelOneri2.Visible = false
        '
        'LabelOneri3
        '
        Me.LabelOneri3.BackColor = System.Drawing.SystemColors.Control
        Me.LabelOneri3.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelOneri3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.LabelOneri3.Location = New System.Drawing.Point(492, 263)
        Me.LabelOneri3.Margin = New System.Windows.Forms.Padding(4,0,4,0)
        Me.LabelOneri3.Name = "LabelOneri3"
        Me.LabelOneri3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelOneri3.Size = New System.Drawing.Size(184, 15)
        Me.LabelOneri3.TabIndex = 60
        Me.LabelOneri3.Text = "Oneri Locali"
        Me.LabelOneri3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LabelOneri3.Visible = false
        '
        'LabelOneri4
        '
        Me.LabelOneri4.BackColor = System.Drawing.SystemColors.Control
        Me.LabelOneri4.Cursor = System.Windows.Forms.Cursors.Default
        Me.LabelOneri4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.LabelOneri4.Location = New System.Drawing.Point(85, 282)
        Me.LabelOneri4.Margin = New System.Windows.Forms.Padding(4,0,4,0)
        Me.LabelOneri4.Name = "LabelOneri4"
        Me.LabelOneri4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LabelOneri4.Size = New System.Drawing.Size(184, 15)
        Me.LabelOneri4.TabIndex = 59
        Me.LabelOneri4.Text = "01234567890123456789012345678901234567890123456789"
        Me.LabelOneri4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LabelOneri4.Visible = false
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.Label7.Location = New System.Drawing.Point(265, 203)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4,0,4,0)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(225, 21)
        Me.Label7.TabIndex = 58
        Me.Label7.Text = "Charge to"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Label7.Visible = false
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.Label10.Location = New System.Drawing.Point(274, 224)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4,0,4,0)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(108, 15)
        Me.Label10.TabIndex = 57
        Me.Label10.Text = "Staff"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.SystemColors.Control
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.Label14.Location = New System.Drawing.Point(380, 224)
        Me.Label14.Margin = New System.Windows.Forms.Padding(4,0,4,0)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(108, 15)
        Me.Label14.TabIndex = 56
        Me.Label14.Text = "NGO"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.SystemColors.Control
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.Label15.Location = New System.Drawing.Point(284, 101)
        Me.Label15.Margin = New System.Windows.Forms.Padding(4,0,4,0)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(129, 15)
        Me.Label15.TabIndex = 55
        Me.Label15.Text = "Field charged"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label25
        '
        Me.Label25.BackColor = System.Drawing.SystemColors.Control
        Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label25.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.Label25.Location = New System.Drawing.Point(646, 303)
        Me.Label25.Margin = New System.Windows.Forms.Padding(4,0,4,0)
        Me.Label25.Name = "Label25"
        Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label25.Size = New System.Drawing.Size(119, 15)
        Me.Label25.TabIndex = 53
        Me.Label25.Text = "Total expenses"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label23
        '
        Me.Label23.BackColor = System.Drawing.SystemColors.Control
        Me.Label23.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.Label23.Location = New System.Drawing.Point(428, 123)
        Me.Label23.Margin = New System.Windows.Forms.Padding(4,0,4,0)
        Me.Label23.Name = "Label23"
        Me.Label23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label23.Size = New System.Drawing.Size(92, 15)
        Me.Label23.TabIndex = 49
        Me.Label23.Text = "Elimina Filtri"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label37
        '
        Me.Label37.BackColor = System.Drawing.SystemColors.Control
        Me.Label37.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label37.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.Label37.Location = New System.Drawing.Point(447, 59)
        Me.Label37.Margin = New System.Windows.Forms.Padding(4,0,4,0)
        Me.Label37.Name = "Label37"
        Me.Label37.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label37.Size = New System.Drawing.Size(97, 15)
        Me.Label37.TabIndex = 33
        Me.Label37.Text = "Report Date"
        Me.Label37.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label36
        '
        Me.Label36.BackColor = System.Drawing.Color.FromArgb(CType(CType(128,Byte),Integer), CType(CType(128,Byte),Integer), CType(CType(255,Byte),Integer))
        Me.Label36.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label36.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0,Byte))
        Me.Label36.ForeColor = System.Drawing.Color.White
        Me.Label36.Location = New System.Drawing.Point(-212, 0)
        Me.Label36.Margin = New System.Windows.Forms.Padding(4,0,4,0)
        Me.Label36.Name = "Label36"
        Me.Label36.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label36.Size = New System.Drawing.Size(1324, 31)
        Me.Label36.TabIndex = 31
        Me.Label36.Text = "Local Staff"
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.Label4.Location = New System.Drawing.Point(290, 59)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4,0,4,0)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(70, 15)
        Me.Label4.TabIndex = 29
        Me.Label4.Text = "Date"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.Label3.Location = New System.Drawing.Point(11, 59)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4,0,4,0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(109, 15)
        Me.Label3.TabIndex = 28
        Me.Label3.Text = "Debit or Credit"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.Label1.Location = New System.Drawing.Point(11, 38)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4,0,4,0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(109, 15)
        Me.Label1.TabIndex = 27
        Me.Label1.Text = "Local Staff"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Command39
        '
        Me.Command39.BackColor = System.Drawing.SystemColors.Control
        Me.Command39.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command39.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command39.Image = CType(resources.GetObject("Command39.Image"),System.Drawing.Image)
        Me.Command39.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command39.Location = New System.Drawing.Point(354, 484)
        Me.Command39.Margin = New System.Windows.Forms.Padding(4)
        Me.Command39.Name = "Command39"
        Me.Command39.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command39.Size = New System.Drawing.Size(172, 60)
        Me.Command39.TabIndex = 78
        Me.Command39.Text = "Sitgen Local Staff Expenditures"
        Me.Command39.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command39.UseVisualStyleBackColor = false
        '
        'NrPr
        '
        Me.NrPr.AcceptsReturn = true
        Me.NrPr.BackColor = System.Drawing.SystemColors.Window
        Me.NrPr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NrPr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NrPr.Location = New System.Drawing.Point(768, 159)
        Me.NrPr.Margin = New System.Windows.Forms.Padding(4)
        Me.NrPr.MaxLength = 50
        Me.NrPr.Name = "NrPr"
        Me.NrPr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NrPr.Size = New System.Drawing.Size(128, 20)
        Me.NrPr.TabIndex = 10
        '
        'Label27
        '
        Me.Label27.BackColor = System.Drawing.SystemColors.Control
        Me.Label27.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label27.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.Label27.Location = New System.Drawing.Point(720, 162)
        Me.Label27.Margin = New System.Windows.Forms.Padding(4,0,4,0)
        Me.Label27.Name = "Label27"
        Me.Label27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label27.Size = New System.Drawing.Size(48, 15)
        Me.Label27.TabIndex = 80
        Me.Label27.Text = "PR. Nt."
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label28
        '
        Me.Label28.BackColor = System.Drawing.SystemColors.Control
        Me.Label28.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label28.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.Label28.Location = New System.Drawing.Point(789, 225)
        Me.Label28.Margin = New System.Windows.Forms.Padding(4,0,4,0)
        Me.Label28.Name = "Label28"
        Me.Label28.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label28.Size = New System.Drawing.Size(108, 15)
        Me.Label28.TabIndex = 81
        Me.Label28.Text = "NGO"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label29
        '
        Me.Label29.BackColor = System.Drawing.SystemColors.Control
        Me.Label29.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label29.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0,Byte),Integer), CType(CType(0,Byte),Integer), CType(CType(128,Byte),Integer))
        Me.Label29.Location = New System.Drawing.Point(683, 225)
        Me.Label29.Margin = New System.Windows.Forms.Padding(4,0,4,0)
        Me.Label29.Name = "Label29"
        Me.Label29.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label29.Size = New System.Drawing.Size(108, 15)
        Me.Label29.TabIndex = 82
        Me.Label29.Text = "Staff"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'GestioneBustePagaLoco_14
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(901, 548)
        Me.Controls.Add(Me.Label28)
        Me.Controls.Add(Me.Label29)
        Me.Controls.Add(Me.NrPr)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.Command39)
        Me.Controls.Add(Me.Option11)
        Me.Controls.Add(Me.Option10)
        Me.Controls.Add(Me.Eurodepositi)
        Me.Controls.Add(Me.Ref_Nr)
        Me.Controls.Add(Me.IrpefLorda)
        Me.Controls.Add(Me.Saldo1)
        Me.Controls.Add(Me.S_budget)
        Me.Controls.Add(Me.Command2)
        Me.Controls.Add(Me.Oneri0)
        Me.Controls.Add(Me.EmolumentoLordo)
        Me.Controls.Add(Me.Option12)
        Me.Controls.Add(Me.Oneri1)
        Me.Controls.Add(Me.DataReport)
        Me.Controls.Add(Me.Command7)
        Me.Controls.Add(Me.Oneri2)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Databusta)
        Me.Controls.Add(Me.Oneri3)
        Me.Controls.Add(Me.Combo1)
        Me.Controls.Add(Me.DcContatti)
        Me.Controls.Add(Me.Oneri4)
        Me.Controls.Add(Me.DCBItem)
        Me.Controls.Add(Me.DcValuta)
        Me.Controls.Add(Me.OneriOng0)
        Me.Controls.Add(Me.CampoDes)
        Me.Controls.Add(Me.DCSede)
        Me.Controls.Add(Me.OneriOng1)
        Me.Controls.Add(Me.DCSedeAmm)
        Me.Controls.Add(Me.DCProgetto)
        Me.Controls.Add(Me.OneriOng2)
        Me.Controls.Add(Me.Label21)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.OneriOng3)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.OneriOng4)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label38)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label22)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.LabelOneri0)
        Me.Controls.Add(Me.LabelOneri1)
        Me.Controls.Add(Me.LabelOneri2)
        Me.Controls.Add(Me.LabelOneri3)
        Me.Controls.Add(Me.LabelOneri4)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.Label37)
        Me.Controls.Add(Me.Label36)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = false
        Me.Name = "GestioneBustePagaLoco_14"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Frame2.ResumeLayout(false)
        Me.Frame2.PerformLayout
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub
#End Region
End Class
