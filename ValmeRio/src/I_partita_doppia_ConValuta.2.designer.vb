Partial Class I_partita_doppia_ConValuta
    Inherits System.Windows.Forms.Form

#Region "Codice generato da Progettazione Windows Form "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(I_partita_doppia_ConValuta))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Command55 = New System.Windows.Forms.Button
        Me.Command59 = New System.Windows.Forms.Button
        Me.Command28 = New System.Windows.Forms.Button
        Me.Command8 = New System.Windows.Forms.Button
        Me.Command30 = New System.Windows.Forms.Button
        Me.Command40 = New System.Windows.Forms.Button
        Me.Command41 = New System.Windows.Forms.Button
        Me.Command7 = New System.Windows.Forms.Button
        Me.Command6 = New System.Windows.Forms.Button
        Me.Command70 = New System.Windows.Forms.Button
        Me.Command27 = New System.Windows.Forms.Button
        Me.Command21 = New System.Windows.Forms.Button
        Me.Command16 = New System.Windows.Forms.Button
        Me.Command42 = New System.Windows.Forms.Button
        Me.Command2 = New System.Windows.Forms.Button
        Me.ComContab11 = New System.Windows.Forms.Button
        Me.ComContab5 = New System.Windows.Forms.Button
        Me.ComContab7 = New System.Windows.Forms.Button
        Me.ComContab14 = New System.Windows.Forms.Button
        Me.ComContab16 = New System.Windows.Forms.Button
        Me.ComboLingua = New System.Windows.Forms.ComboBox
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.Nrmov = New System.Windows.Forms.TextBox
        Me.Data_report = New System.Windows.Forms.TextBox
        Me.Data = New System.Windows.Forms.TextBox
        Me.DcProgetto = New System.Windows.Forms.ComboBox
        Me.ComboSede = New System.Windows.Forms.ComboBox
        Me.ComboSedeAmm = New System.Windows.Forms.ComboBox
        Me.Label29 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.Command4 = New System.Windows.Forms.Button
        Me.Eurodare = New System.Windows.Forms.TextBox
        Me.Euroavere = New System.Windows.Forms.TextBox
        Me.saldoeuro = New System.Windows.Forms.TextBox
        Me.saldo = New System.Windows.Forms.TextBox
        Me.avere = New System.Windows.Forms.TextBox
        Me.Dare = New System.Windows.Forms.TextBox
        Me.Check1 = New System.Windows.Forms.CheckBox
        Me.S_budget = New System.Windows.Forms.TextBox
        Me.Command1 = New System.Windows.Forms.Button
        Me.Command5 = New System.Windows.Forms.Button
        Me.Saldo1 = New System.Windows.Forms.TextBox
        Me.Label28 = New System.Windows.Forms.Label
        Me.Label27 = New System.Windows.Forms.Label
        Me.Label26 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Frame2 = New System.Windows.Forms.GroupBox
        Me.Quantita = New System.Windows.Forms.TextBox
        Me.Label33 = New System.Windows.Forms.Label
        Me.NrPr = New System.Windows.Forms.TextBox
        Me.Label32 = New System.Windows.Forms.Label
        Me.NrRes = New System.Windows.Forms.TextBox
        Me.Label17 = New System.Windows.Forms.Label
        Me.ComBudget14 = New System.Windows.Forms.Button
        Me.Button8 = New System.Windows.Forms.Button
        Me.Description = New System.Windows.Forms.TextBox
        Me.Option10 = New System.Windows.Forms.RadioButton
        Me.Option11 = New System.Windows.Forms.RadioButton
        Me.Option12 = New System.Windows.Forms.RadioButton
        Me.Check3 = New System.Windows.Forms.CheckBox
        Me.ImportoPrelievi = New System.Windows.Forms.TextBox
        Me.ImportoDepositi = New System.Windows.Forms.TextBox
        Me.DataFattura = New System.Windows.Forms.TextBox
        Me.NumeroFattura = New System.Windows.Forms.TextBox
        Me.Command3 = New System.Windows.Forms.Button
        Me.Ref_Nr = New System.Windows.Forms.TextBox
        Me.Eurodepositi = New System.Windows.Forms.TextBox
        Me.Europrelievi = New System.Windows.Forms.TextBox
        Me.DataCombo3 = New System.Windows.Forms.ComboBox
        Me.DataCombo2 = New System.Windows.Forms.ComboBox
        Me.DCBItem = New System.Windows.Forms.ComboBox
        Me.Label31 = New System.Windows.Forms.Label
        Me.Label30 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label25 = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Elenco = New System.Data.DataTable
        Me.Label21 = New System.Windows.Forms.Label
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.Button4 = New System.Windows.Forms.Button
        Me.Command23 = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.TabPage4 = New System.Windows.Forms.TabPage
        Me.DataGrid2 = New System.Windows.Forms.DataGridView
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Frame1.SuspendLayout()
        Me.Frame2.SuspendLayout()
        CType(Me.Elenco, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Command55
        '
        Me.Command55.BackColor = System.Drawing.SystemColors.Control
        Me.Command55.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command55.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command55.Image = CType(resources.GetObject("Command55.Image"), System.Drawing.Image)
        Me.Command55.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command55.Location = New System.Drawing.Point(327, 7)
        Me.Command55.Margin = New System.Windows.Forms.Padding(4)
        Me.Command55.Name = "Command55"
        Me.Command55.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command55.Size = New System.Drawing.Size(154, 60)
        Me.Command55.TabIndex = 88
        Me.Command55.Text = "Inserting perceiver"
        Me.Command55.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command55.UseVisualStyleBackColor = False
        '
        'Command59
        '
        Me.Command59.BackColor = System.Drawing.SystemColors.Control
        Me.Command59.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command59.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command59.Image = CType(resources.GetObject("Command59.Image"), System.Drawing.Image)
        Me.Command59.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command59.Location = New System.Drawing.Point(7, 7)
        Me.Command59.Margin = New System.Windows.Forms.Padding(4)
        Me.Command59.Name = "Command59"
        Me.Command59.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command59.Size = New System.Drawing.Size(154, 60)
        Me.Command59.TabIndex = 87
        Me.Command59.Text = "Pay Slipp HQ"
        Me.Command59.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command59.UseVisualStyleBackColor = False
        '
        'Command28
        '
        Me.Command28.BackColor = System.Drawing.SystemColors.Control
        Me.Command28.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command28.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command28.Image = CType(resources.GetObject("Command28.Image"), System.Drawing.Image)
        Me.Command28.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command28.Location = New System.Drawing.Point(152, 7)
        Me.Command28.Margin = New System.Windows.Forms.Padding(4)
        Me.Command28.Name = "Command28"
        Me.Command28.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command28.Size = New System.Drawing.Size(138, 60)
        Me.Command28.TabIndex = 86
        Me.Command28.Text = "Transfers from HQ"
        Me.Command28.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command28.UseVisualStyleBackColor = False
        '
        'Command8
        '
        Me.Command8.BackColor = System.Drawing.SystemColors.Control
        Me.Command8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command8.Image = CType(resources.GetObject("Command8.Image"), System.Drawing.Image)
        Me.Command8.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command8.Location = New System.Drawing.Point(6, 7)
        Me.Command8.Margin = New System.Windows.Forms.Padding(4)
        Me.Command8.Name = "Command8"
        Me.Command8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command8.Size = New System.Drawing.Size(138, 60)
        Me.Command8.TabIndex = 85
        Me.Command8.Text = "Purchase Currency in HQ"
        Me.Command8.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command8.UseVisualStyleBackColor = False
        '
        'Command30
        '
        Me.Command30.BackColor = System.Drawing.SystemColors.Control
        Me.Command30.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command30.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command30.Image = CType(resources.GetObject("Command30.Image"), System.Drawing.Image)
        Me.Command30.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command30.Location = New System.Drawing.Point(495, 7)
        Me.Command30.Margin = New System.Windows.Forms.Padding(4)
        Me.Command30.Name = "Command30"
        Me.Command30.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command30.Size = New System.Drawing.Size(138, 60)
        Me.Command30.TabIndex = 84
        Me.Command30.Text = "Account diversion"
        Me.Command30.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command30.UseVisualStyleBackColor = False
        '
        'Command40
        '
        Me.Command40.BackColor = System.Drawing.SystemColors.Control
        Me.Command40.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command40.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command40.Image = CType(resources.GetObject("Command40.Image"), System.Drawing.Image)
        Me.Command40.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command40.Location = New System.Drawing.Point(454, 7)
        Me.Command40.Margin = New System.Windows.Forms.Padding(4)
        Me.Command40.Name = "Command40"
        Me.Command40.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command40.Size = New System.Drawing.Size(143, 60)
        Me.Command40.TabIndex = 83
        Me.Command40.Text = "Loan Between Projects"
        Me.Command40.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command40.UseVisualStyleBackColor = False
        '
        'Command41
        '
        Me.Command41.BackColor = System.Drawing.SystemColors.Control
        Me.Command41.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command41.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command41.Image = CType(resources.GetObject("Command41.Image"), System.Drawing.Image)
        Me.Command41.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command41.Location = New System.Drawing.Point(298, 7)
        Me.Command41.Margin = New System.Windows.Forms.Padding(4)
        Me.Command41.Name = "Command41"
        Me.Command41.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command41.Size = New System.Drawing.Size(138, 60)
        Me.Command41.TabIndex = 82
        Me.Command41.Text = "Transfers Received"
        Me.Command41.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command41.UseVisualStyleBackColor = False
        '
        'Command7
        '
        Me.Command7.BackColor = System.Drawing.SystemColors.Control
        Me.Command7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command7.Image = CType(resources.GetObject("Command7.Image"), System.Drawing.Image)
        Me.Command7.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command7.Location = New System.Drawing.Point(444, 7)
        Me.Command7.Margin = New System.Windows.Forms.Padding(4)
        Me.Command7.Name = "Command7"
        Me.Command7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command7.Size = New System.Drawing.Size(138, 60)
        Me.Command7.TabIndex = 81
        Me.Command7.Text = "Change of currency"
        Me.Command7.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command7.UseVisualStyleBackColor = False
        '
        'Command6
        '
        Me.Command6.BackColor = System.Drawing.SystemColors.Control
        Me.Command6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command6.Image = CType(resources.GetObject("Command6.Image"), System.Drawing.Image)
        Me.Command6.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command6.Location = New System.Drawing.Point(589, 7)
        Me.Command6.Margin = New System.Windows.Forms.Padding(4)
        Me.Command6.Name = "Command6"
        Me.Command6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command6.Size = New System.Drawing.Size(138, 60)
        Me.Command6.TabIndex = 80
        Me.Command6.Text = "Transfer to Field"
        Me.Command6.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command6.UseVisualStyleBackColor = False
        '
        'Command70
        '
        Me.Command70.BackColor = System.Drawing.SystemColors.Control
        Me.Command70.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command70.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command70.Image = CType(resources.GetObject("Command70.Image"), System.Drawing.Image)
        Me.Command70.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command70.Location = New System.Drawing.Point(604, 7)
        Me.Command70.Margin = New System.Windows.Forms.Padding(4)
        Me.Command70.Name = "Command70"
        Me.Command70.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command70.Size = New System.Drawing.Size(143, 60)
        Me.Command70.TabIndex = 79
        Me.Command70.Text = "Refund to ONG"
        Me.Command70.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command70.UseVisualStyleBackColor = False
        '
        'Command27
        '
        Me.Command27.BackColor = System.Drawing.SystemColors.Control
        Me.Command27.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command27.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command27.Image = CType(resources.GetObject("Command27.Image"), System.Drawing.Image)
        Me.Command27.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command27.Location = New System.Drawing.Point(4, 7)
        Me.Command27.Margin = New System.Windows.Forms.Padding(4)
        Me.Command27.Name = "Command27"
        Me.Command27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command27.Size = New System.Drawing.Size(143, 60)
        Me.Command27.TabIndex = 78
        Me.Command27.Text = "Project Subscription"
        Me.Command27.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command27.UseVisualStyleBackColor = False
        '
        'Command21
        '
        Me.Command21.BackColor = System.Drawing.SystemColors.Control
        Me.Command21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command21.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command21.Image = CType(resources.GetObject("Command21.Image"), System.Drawing.Image)
        Me.Command21.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command21.Location = New System.Drawing.Point(754, 7)
        Me.Command21.Margin = New System.Windows.Forms.Padding(4)
        Me.Command21.Name = "Command21"
        Me.Command21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command21.Size = New System.Drawing.Size(143, 60)
        Me.Command21.TabIndex = 77
        Me.Command21.Text = "Send funds to HQ"
        Me.Command21.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command21.UseVisualStyleBackColor = False
        '
        'Command16
        '
        Me.Command16.BackColor = System.Drawing.SystemColors.Control
        Me.Command16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command16.Image = CType(resources.GetObject("Command16.Image"), System.Drawing.Image)
        Me.Command16.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command16.Location = New System.Drawing.Point(304, 7)
        Me.Command16.Margin = New System.Windows.Forms.Padding(4)
        Me.Command16.Name = "Command16"
        Me.Command16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command16.Size = New System.Drawing.Size(143, 60)
        Me.Command16.TabIndex = 76
        Me.Command16.Text = "Cash from Donor"
        Me.Command16.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command16.UseVisualStyleBackColor = False
        '
        'Command42
        '
        Me.Command42.BackColor = System.Drawing.SystemColors.Control
        Me.Command42.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command42.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command42.Image = CType(resources.GetObject("Command42.Image"), System.Drawing.Image)
        Me.Command42.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command42.Location = New System.Drawing.Point(880, 7)
        Me.Command42.Margin = New System.Windows.Forms.Padding(4)
        Me.Command42.Name = "Command42"
        Me.Command42.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command42.Size = New System.Drawing.Size(138, 60)
        Me.Command42.TabIndex = 75
        Me.Command42.Text = "Loans between Branches"
        Me.Command42.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command42.UseVisualStyleBackColor = False
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
        Me.Command2.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command2.Location = New System.Drawing.Point(734, 7)
        Me.Command2.Margin = New System.Windows.Forms.Padding(4)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(138, 60)
        Me.Command2.TabIndex = 74
        Me.Command2.Text = "Send funds to Branch"
        Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command2.UseVisualStyleBackColor = False
        '
        'ComContab11
        '
        Me.ComContab11.BackColor = System.Drawing.SystemColors.Control
        Me.ComContab11.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComContab11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ComContab11.Image = CType(resources.GetObject("ComContab11.Image"), System.Drawing.Image)
        Me.ComContab11.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ComContab11.Location = New System.Drawing.Point(355, 7)
        Me.ComContab11.Margin = New System.Windows.Forms.Padding(4)
        Me.ComContab11.Name = "ComContab11"
        Me.ComContab11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComContab11.Size = New System.Drawing.Size(138, 60)
        Me.ComContab11.TabIndex = 73
        Me.ComContab11.Text = "Advance for Staff"
        Me.ComContab11.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.ComContab11.UseVisualStyleBackColor = False
        '
        'ComContab5
        '
        Me.ComContab5.BackColor = System.Drawing.SystemColors.Control
        Me.ComContab5.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComContab5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ComContab5.Image = CType(resources.GetObject("ComContab5.Image"), System.Drawing.Image)
        Me.ComContab5.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ComContab5.Location = New System.Drawing.Point(167, 7)
        Me.ComContab5.Margin = New System.Windows.Forms.Padding(4)
        Me.ComContab5.Name = "ComContab5"
        Me.ComContab5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComContab5.Size = New System.Drawing.Size(154, 60)
        Me.ComContab5.TabIndex = 72
        Me.ComContab5.Text = "Local Staff"
        Me.ComContab5.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.ComContab5.UseVisualStyleBackColor = False
        '
        'ComContab7
        '
        Me.ComContab7.BackColor = System.Drawing.SystemColors.Control
        Me.ComContab7.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComContab7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ComContab7.Image = CType(resources.GetObject("ComContab7.Image"), System.Drawing.Image)
        Me.ComContab7.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ComContab7.Location = New System.Drawing.Point(487, 7)
        Me.ComContab7.Margin = New System.Windows.Forms.Padding(4)
        Me.ComContab7.Name = "ComContab7"
        Me.ComContab7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComContab7.Size = New System.Drawing.Size(154, 60)
        Me.ComContab7.TabIndex = 71
        Me.ComContab7.Text = "Purchases"
        Me.ComContab7.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.ComContab7.UseVisualStyleBackColor = False
        '
        'ComContab14
        '
        Me.ComContab14.BackColor = System.Drawing.SystemColors.Control
        Me.ComContab14.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComContab14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ComContab14.Image = CType(resources.GetObject("ComContab14.Image"), System.Drawing.Image)
        Me.ComContab14.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ComContab14.Location = New System.Drawing.Point(7, 7)
        Me.ComContab14.Margin = New System.Windows.Forms.Padding(4)
        Me.ComContab14.Name = "ComContab14"
        Me.ComContab14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComContab14.Size = New System.Drawing.Size(167, 60)
        Me.ComContab14.TabIndex = 70
        Me.ComContab14.Text = "Withdrawal from Bank"
        Me.ComContab14.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.ComContab14.UseVisualStyleBackColor = False
        '
        'ComContab16
        '
        Me.ComContab16.BackColor = System.Drawing.SystemColors.Control
        Me.ComContab16.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComContab16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ComContab16.Image = CType(resources.GetObject("ComContab16.Image"), System.Drawing.Image)
        Me.ComContab16.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.ComContab16.Location = New System.Drawing.Point(181, 7)
        Me.ComContab16.Margin = New System.Windows.Forms.Padding(4)
        Me.ComContab16.Name = "ComContab16"
        Me.ComContab16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComContab16.Size = New System.Drawing.Size(167, 60)
        Me.ComContab16.TabIndex = 69
        Me.ComContab16.Text = "Cash from private donor"
        Me.ComContab16.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.ComContab16.UseVisualStyleBackColor = False
        '
        'ComboLingua
        '
        Me.ComboLingua.BackColor = System.Drawing.SystemColors.Window
        Me.ComboLingua.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComboLingua.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ComboLingua.Location = New System.Drawing.Point(0, 2)
        Me.ComboLingua.Margin = New System.Windows.Forms.Padding(4)
        Me.ComboLingua.Name = "ComboLingua"
        Me.ComboLingua.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboLingua.Size = New System.Drawing.Size(53, 21)
        Me.ComboLingua.TabIndex = 68
        Me.ComboLingua.Text = "IT"
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.Nrmov)
        Me.Frame1.Controls.Add(Me.Data_report)
        Me.Frame1.Controls.Add(Me.Data)
        Me.Frame1.Controls.Add(Me.DcProgetto)
        Me.Frame1.Controls.Add(Me.ComboSede)
        Me.Frame1.Controls.Add(Me.ComboSedeAmm)
        Me.Frame1.Controls.Add(Me.Label29)
        Me.Frame1.Controls.Add(Me.Label9)
        Me.Frame1.Controls.Add(Me.Label3)
        Me.Frame1.Controls.Add(Me.Label2)
        Me.Frame1.Controls.Add(Me.Label22)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(5, 35)
        Me.Frame1.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(1174, 71)
        Me.Frame1.TabIndex = 54
        Me.Frame1.TabStop = False
        '
        'Nrmov
        '
        Me.Nrmov.AcceptsReturn = True
        Me.Nrmov.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Nrmov.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Nrmov.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Nrmov.Location = New System.Drawing.Point(139, 17)
        Me.Nrmov.Margin = New System.Windows.Forms.Padding(4)
        Me.Nrmov.MaxLength = 0
        Me.Nrmov.Name = "Nrmov"
        Me.Nrmov.ReadOnly = True
        Me.Nrmov.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Nrmov.Size = New System.Drawing.Size(85, 20)
        Me.Nrmov.TabIndex = 55
        Me.Nrmov.TabStop = False
        '
        'Data_report
        '
        Me.Data_report.AcceptsReturn = True
        Me.Data_report.BackColor = System.Drawing.SystemColors.Window
        Me.Data_report.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Data_report.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Data_report.Location = New System.Drawing.Point(240, 39)
        Me.Data_report.Margin = New System.Windows.Forms.Padding(4)
        Me.Data_report.MaxLength = 0
        Me.Data_report.Name = "Data_report"
        Me.Data_report.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Data_report.Size = New System.Drawing.Size(72, 20)
        Me.Data_report.TabIndex = 2
        Me.Data_report.TabStop = False
        '
        'Data
        '
        Me.Data.AcceptsReturn = True
        Me.Data.BackColor = System.Drawing.SystemColors.Window
        Me.Data.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Data.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Data.Location = New System.Drawing.Point(56, 39)
        Me.Data.Margin = New System.Windows.Forms.Padding(4)
        Me.Data.MaxLength = 0
        Me.Data.Name = "Data"
        Me.Data.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Data.Size = New System.Drawing.Size(72, 20)
        Me.Data.TabIndex = 1
        Me.Data.TabStop = False
        '
        'DcProgetto
        '
        Me.DcProgetto.FormattingEnabled = True
        Me.DcProgetto.Location = New System.Drawing.Point(349, 17)
        Me.DcProgetto.Margin = New System.Windows.Forms.Padding(4)
        Me.DcProgetto.Name = "DcProgetto"
        Me.DcProgetto.Size = New System.Drawing.Size(380, 21)
        Me.DcProgetto.TabIndex = 0
        '
        'ComboSede
        '
        Me.ComboSede.FormattingEnabled = True
        Me.ComboSede.Location = New System.Drawing.Point(470, 39)
        Me.ComboSede.Margin = New System.Windows.Forms.Padding(4)
        Me.ComboSede.Name = "ComboSede"
        Me.ComboSede.Size = New System.Drawing.Size(153, 21)
        Me.ComboSede.TabIndex = 3
        '
        'ComboSedeAmm
        '
        Me.ComboSedeAmm.FormattingEnabled = True
        Me.ComboSedeAmm.Location = New System.Drawing.Point(800, 39)
        Me.ComboSedeAmm.Margin = New System.Windows.Forms.Padding(4)
        Me.ComboSedeAmm.Name = "ComboSedeAmm"
        Me.ComboSedeAmm.Size = New System.Drawing.Size(153, 21)
        Me.ComboSedeAmm.TabIndex = 4
        '
        'Label29
        '
        Me.Label29.BackColor = System.Drawing.SystemColors.Control
        Me.Label29.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label29.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label29.Location = New System.Drawing.Point(245, 20)
        Me.Label29.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label29.Name = "Label29"
        Me.Label29.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label29.Size = New System.Drawing.Size(96, 15)
        Me.Label29.TabIndex = 61
        Me.Label29.Text = "Project"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(11, 20)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(129, 15)
        Me.Label9.TabIndex = 60
        Me.Label9.Text = "Record Nr"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(150, 42)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(87, 15)
        Me.Label3.TabIndex = 59
        Me.Label3.Text = "Report Date"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(12, 42)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(44, 15)
        Me.Label2.TabIndex = 58
        Me.Label2.Text = "Date"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label22
        '
        Me.Label22.BackColor = System.Drawing.SystemColors.Control
        Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label22.Location = New System.Drawing.Point(332, 42)
        Me.Label22.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label22.Size = New System.Drawing.Size(130, 15)
        Me.Label22.TabIndex = 57
        Me.Label22.Text = "Branch"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(631, 42)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(161, 15)
        Me.Label1.TabIndex = 56
        Me.Label1.Text = "Field"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
        Me.Command4.Location = New System.Drawing.Point(1051, 2)
        Me.Command4.Margin = New System.Windows.Forms.Padding(4)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(103, 46)
        Me.Command4.TabIndex = 27
        Me.Command4.TabStop = False
        Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command4.UseVisualStyleBackColor = False
        '
        'Eurodare
        '
        Me.Eurodare.AcceptsReturn = True
        Me.Eurodare.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Eurodare.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Eurodare.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Eurodare.Location = New System.Drawing.Point(75, 25)
        Me.Eurodare.Margin = New System.Windows.Forms.Padding(4)
        Me.Eurodare.MaxLength = 0
        Me.Eurodare.Name = "Eurodare"
        Me.Eurodare.ReadOnly = True
        Me.Eurodare.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Eurodare.Size = New System.Drawing.Size(96, 20)
        Me.Eurodare.TabIndex = 46
        Me.Eurodare.TabStop = False
        Me.Eurodare.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Euroavere
        '
        Me.Euroavere.AcceptsReturn = True
        Me.Euroavere.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Euroavere.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Euroavere.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Euroavere.Location = New System.Drawing.Point(246, 25)
        Me.Euroavere.Margin = New System.Windows.Forms.Padding(4)
        Me.Euroavere.MaxLength = 0
        Me.Euroavere.Name = "Euroavere"
        Me.Euroavere.ReadOnly = True
        Me.Euroavere.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Euroavere.Size = New System.Drawing.Size(107, 20)
        Me.Euroavere.TabIndex = 45
        Me.Euroavere.TabStop = False
        Me.Euroavere.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'saldoeuro
        '
        Me.saldoeuro.AcceptsReturn = True
        Me.saldoeuro.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.saldoeuro.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.saldoeuro.ForeColor = System.Drawing.SystemColors.WindowText
        Me.saldoeuro.Location = New System.Drawing.Point(438, 25)
        Me.saldoeuro.Margin = New System.Windows.Forms.Padding(4)
        Me.saldoeuro.MaxLength = 0
        Me.saldoeuro.Name = "saldoeuro"
        Me.saldoeuro.ReadOnly = True
        Me.saldoeuro.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.saldoeuro.Size = New System.Drawing.Size(107, 20)
        Me.saldoeuro.TabIndex = 44
        Me.saldoeuro.TabStop = False
        Me.saldoeuro.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'saldo
        '
        Me.saldo.AcceptsReturn = True
        Me.saldo.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.saldo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.saldo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.saldo.Location = New System.Drawing.Point(438, 5)
        Me.saldo.Margin = New System.Windows.Forms.Padding(4)
        Me.saldo.MaxLength = 0
        Me.saldo.Name = "saldo"
        Me.saldo.ReadOnly = True
        Me.saldo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.saldo.Size = New System.Drawing.Size(107, 20)
        Me.saldo.TabIndex = 43
        Me.saldo.TabStop = False
        Me.saldo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'avere
        '
        Me.avere.AcceptsReturn = True
        Me.avere.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.avere.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.avere.ForeColor = System.Drawing.SystemColors.WindowText
        Me.avere.Location = New System.Drawing.Point(246, 5)
        Me.avere.Margin = New System.Windows.Forms.Padding(4)
        Me.avere.MaxLength = 0
        Me.avere.Name = "avere"
        Me.avere.ReadOnly = True
        Me.avere.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.avere.Size = New System.Drawing.Size(107, 20)
        Me.avere.TabIndex = 42
        Me.avere.TabStop = False
        Me.avere.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Dare
        '
        Me.Dare.AcceptsReturn = True
        Me.Dare.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Dare.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Dare.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Dare.Location = New System.Drawing.Point(75, 5)
        Me.Dare.Margin = New System.Windows.Forms.Padding(4)
        Me.Dare.MaxLength = 0
        Me.Dare.Name = "Dare"
        Me.Dare.ReadOnly = True
        Me.Dare.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Dare.Size = New System.Drawing.Size(96, 20)
        Me.Dare.TabIndex = 41
        Me.Dare.TabStop = False
        Me.Dare.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Check1
        '
        Me.Check1.BackColor = System.Drawing.SystemColors.Control
        Me.Check1.Checked = True
        Me.Check1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check1.Location = New System.Drawing.Point(735, 16)
        Me.Check1.Margin = New System.Windows.Forms.Padding(4)
        Me.Check1.Name = "Check1"
        Me.Check1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check1.Size = New System.Drawing.Size(23, 21)
        Me.Check1.TabIndex = 34
        Me.Check1.UseVisualStyleBackColor = False
        Me.Check1.Visible = False
        '
        'S_budget
        '
        Me.S_budget.AcceptsReturn = True
        Me.S_budget.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.S_budget.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.S_budget.ForeColor = System.Drawing.SystemColors.WindowText
        Me.S_budget.Location = New System.Drawing.Point(960, 67)
        Me.S_budget.Margin = New System.Windows.Forms.Padding(4)
        Me.S_budget.MaxLength = 0
        Me.S_budget.Name = "S_budget"
        Me.S_budget.ReadOnly = True
        Me.S_budget.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.S_budget.Size = New System.Drawing.Size(128, 20)
        Me.S_budget.TabIndex = 30
        Me.S_budget.TabStop = False
        Me.S_budget.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
        Me.Command1.Location = New System.Drawing.Point(944, 3)
        Me.Command1.Margin = New System.Windows.Forms.Padding(4)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(103, 46)
        Me.Command1.TabIndex = 29
        Me.Command1.TabStop = False
        Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command1.UseVisualStyleBackColor = False
        '
        'Command5
        '
        Me.Command5.BackColor = System.Drawing.SystemColors.Control
        Me.Command5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command5.Image = CType(resources.GetObject("Command5.Image"), System.Drawing.Image)
        Me.Command5.Location = New System.Drawing.Point(827, 3)
        Me.Command5.Margin = New System.Windows.Forms.Padding(4)
        Me.Command5.Name = "Command5"
        Me.Command5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command5.Size = New System.Drawing.Size(103, 46)
        Me.Command5.TabIndex = 28
        Me.Command5.TabStop = False
        Me.Command5.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command5.UseVisualStyleBackColor = False
        '
        'Saldo1
        '
        Me.Saldo1.AcceptsReturn = True
        Me.Saldo1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Saldo1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Saldo1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Saldo1.Location = New System.Drawing.Point(757, 67)
        Me.Saldo1.Margin = New System.Windows.Forms.Padding(4)
        Me.Saldo1.MaxLength = 0
        Me.Saldo1.Name = "Saldo1"
        Me.Saldo1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Saldo1.Size = New System.Drawing.Size(128, 20)
        Me.Saldo1.TabIndex = 24
        Me.Saldo1.TabStop = False
        Me.Saldo1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label28
        '
        Me.Label28.BackColor = System.Drawing.SystemColors.Control
        Me.Label28.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label28.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label28.Location = New System.Drawing.Point(10, 28)
        Me.Label28.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label28.Name = "Label28"
        Me.Label28.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label28.Size = New System.Drawing.Size(57, 15)
        Me.Label28.TabIndex = 52
        Me.Label28.Text = "Euro Debit"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label27
        '
        Me.Label27.BackColor = System.Drawing.SystemColors.Control
        Me.Label27.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label27.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label27.Location = New System.Drawing.Point(182, 28)
        Me.Label27.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label27.Name = "Label27"
        Me.Label27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label27.Size = New System.Drawing.Size(65, 15)
        Me.Label27.TabIndex = 51
        Me.Label27.Text = "Euro Credit"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label26
        '
        Me.Label26.BackColor = System.Drawing.SystemColors.Control
        Me.Label26.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label26.Location = New System.Drawing.Point(355, 28)
        Me.Label26.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label26.Name = "Label26"
        Me.Label26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label26.Size = New System.Drawing.Size(75, 15)
        Me.Label26.TabIndex = 50
        Me.Label26.Text = "Euro Balance"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(355, 8)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(75, 15)
        Me.Label8.TabIndex = 49
        Me.Label8.Text = "Balance"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(182, 8)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(65, 15)
        Me.Label6.TabIndex = 48
        Me.Label6.Text = "Credit"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(10, 8)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(57, 15)
        Me.Label4.TabIndex = 47
        Me.Label4.Text = "Debit"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.SystemColors.Control
        Me.Label20.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label20.Location = New System.Drawing.Point(604, 10)
        Me.Label20.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label20.Size = New System.Drawing.Size(119, 33)
        Me.Label20.TabIndex = 35
        Me.Label20.Text = "Enter timetable automatically"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label20.Visible = False
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.SystemColors.Control
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label15.Location = New System.Drawing.Point(885, 70)
        Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(75, 15)
        Me.Label15.TabIndex = 31
        Me.Label15.Text = "Budget"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label16.Location = New System.Drawing.Point(638, 70)
        Me.Label16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label16.Size = New System.Drawing.Size(119, 15)
        Me.Label16.TabIndex = 25
        Me.Label16.Text = "Balance"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.Quantita)
        Me.Frame2.Controls.Add(Me.Label33)
        Me.Frame2.Controls.Add(Me.NrPr)
        Me.Frame2.Controls.Add(Me.Label32)
        Me.Frame2.Controls.Add(Me.NrRes)
        Me.Frame2.Controls.Add(Me.Label17)
        Me.Frame2.Controls.Add(Me.ComBudget14)
        Me.Frame2.Controls.Add(Me.Button8)
        Me.Frame2.Controls.Add(Me.Description)
        Me.Frame2.Controls.Add(Me.Option10)
        Me.Frame2.Controls.Add(Me.Option11)
        Me.Frame2.Controls.Add(Me.Option12)
        Me.Frame2.Controls.Add(Me.Check3)
        Me.Frame2.Controls.Add(Me.ImportoPrelievi)
        Me.Frame2.Controls.Add(Me.ImportoDepositi)
        Me.Frame2.Controls.Add(Me.DataFattura)
        Me.Frame2.Controls.Add(Me.NumeroFattura)
        Me.Frame2.Controls.Add(Me.Command3)
        Me.Frame2.Controls.Add(Me.Ref_Nr)
        Me.Frame2.Controls.Add(Me.S_budget)
        Me.Frame2.Controls.Add(Me.Eurodepositi)
        Me.Frame2.Controls.Add(Me.Label16)
        Me.Frame2.Controls.Add(Me.Europrelievi)
        Me.Frame2.Controls.Add(Me.DataCombo3)
        Me.Frame2.Controls.Add(Me.DataCombo2)
        Me.Frame2.Controls.Add(Me.Saldo1)
        Me.Frame2.Controls.Add(Me.Label15)
        Me.Frame2.Controls.Add(Me.DCBItem)
        Me.Frame2.Controls.Add(Me.Label31)
        Me.Frame2.Controls.Add(Me.Label30)
        Me.Frame2.Controls.Add(Me.Label10)
        Me.Frame2.Controls.Add(Me.Label25)
        Me.Frame2.Controls.Add(Me.Label24)
        Me.Frame2.Controls.Add(Me.Label23)
        Me.Frame2.Controls.Add(Me.Label5)
        Me.Frame2.Controls.Add(Me.Label19)
        Me.Frame2.Controls.Add(Me.Label18)
        Me.Frame2.Controls.Add(Me.Label11)
        Me.Frame2.Controls.Add(Me.Label12)
        Me.Frame2.Controls.Add(Me.Label13)
        Me.Frame2.Controls.Add(Me.Label14)
        Me.Frame2.Controls.Add(Me.Label7)
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(4, 106)
        Me.Frame2.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(1174, 176)
        Me.Frame2.TabIndex = 16
        Me.Frame2.TabStop = False
        '
        'Quantita
        '
        Me.Quantita.AcceptsReturn = True
        Me.Quantita.BackColor = System.Drawing.SystemColors.Window
        Me.Quantita.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Quantita.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Quantita.Location = New System.Drawing.Point(455, 144)
        Me.Quantita.Margin = New System.Windows.Forms.Padding(4)
        Me.Quantita.MaxLength = 0
        Me.Quantita.Name = "Quantita"
        Me.Quantita.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Quantita.Size = New System.Drawing.Size(90, 20)
        Me.Quantita.TabIndex = 8
        Me.Quantita.TabStop = False
        Me.Quantita.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label33
        '
        Me.Label33.BackColor = System.Drawing.SystemColors.Control
        Me.Label33.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label33.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label33.Location = New System.Drawing.Point(455, 128)
        Me.Label33.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label33.Name = "Label33"
        Me.Label33.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label33.Size = New System.Drawing.Size(90, 15)
        Me.Label33.TabIndex = 100
        Me.Label33.Text = "Quantity"
        Me.Label33.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'NrPr
        '
        Me.NrPr.AcceptsReturn = True
        Me.NrPr.BackColor = System.Drawing.SystemColors.Window
        Me.NrPr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NrPr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NrPr.Location = New System.Drawing.Point(542, 107)
        Me.NrPr.Margin = New System.Windows.Forms.Padding(4)
        Me.NrPr.MaxLength = 50
        Me.NrPr.Name = "NrPr"
        Me.NrPr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NrPr.Size = New System.Drawing.Size(128, 20)
        Me.NrPr.TabIndex = 6
        '
        'Label32
        '
        Me.Label32.BackColor = System.Drawing.SystemColors.Control
        Me.Label32.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label32.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label32.Location = New System.Drawing.Point(542, 92)
        Me.Label32.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label32.Name = "Label32"
        Me.Label32.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label32.Size = New System.Drawing.Size(48, 15)
        Me.Label32.TabIndex = 98
        Me.Label32.Text = "Pr.Nt."
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'NrRes
        '
        Me.NrRes.AcceptsReturn = True
        Me.NrRes.BackColor = System.Drawing.SystemColors.Window
        Me.NrRes.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NrRes.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NrRes.Location = New System.Drawing.Point(670, 107)
        Me.NrRes.Margin = New System.Windows.Forms.Padding(4)
        Me.NrRes.MaxLength = 0
        Me.NrRes.Name = "NrRes"
        Me.NrRes.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NrRes.Size = New System.Drawing.Size(72, 20)
        Me.NrRes.TabIndex = 7
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.SystemColors.Control
        Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label17.Location = New System.Drawing.Point(670, 92)
        Me.Label17.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label17.Size = New System.Drawing.Size(72, 15)
        Me.Label17.TabIndex = 70
        Me.Label17.Text = "Res. Nr."
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ComBudget14
        '
        Me.ComBudget14.BackColor = System.Drawing.SystemColors.Control
        Me.ComBudget14.Cursor = System.Windows.Forms.Cursors.Default
        Me.ComBudget14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ComBudget14.Image = CType(resources.GetObject("ComBudget14.Image"), System.Drawing.Image)
        Me.ComBudget14.Location = New System.Drawing.Point(932, 14)
        Me.ComBudget14.Margin = New System.Windows.Forms.Padding(2)
        Me.ComBudget14.Name = "ComBudget14"
        Me.ComBudget14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComBudget14.Size = New System.Drawing.Size(74, 46)
        Me.ComBudget14.TabIndex = 62
        Me.ComBudget14.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.ComBudget14.UseVisualStyleBackColor = False
        '
        'Button8
        '
        Me.Button8.BackColor = System.Drawing.SystemColors.Control
        Me.Button8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button8.Image = CType(resources.GetObject("Button8.Image"), System.Drawing.Image)
        Me.Button8.Location = New System.Drawing.Point(1006, 14)
        Me.Button8.Margin = New System.Windows.Forms.Padding(4)
        Me.Button8.Name = "Button8"
        Me.Button8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button8.Size = New System.Drawing.Size(74, 46)
        Me.Button8.TabIndex = 68
        Me.Button8.TabStop = False
        Me.Button8.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button8.UseVisualStyleBackColor = False
        '
        'Description
        '
        Me.Description.AcceptsReturn = True
        Me.Description.BackColor = System.Drawing.SystemColors.Window
        Me.Description.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Description.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Description.Location = New System.Drawing.Point(82, 69)
        Me.Description.Margin = New System.Windows.Forms.Padding(4)
        Me.Description.MaxLength = 60
        Me.Description.Name = "Description"
        Me.Description.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Description.Size = New System.Drawing.Size(543, 20)
        Me.Description.TabIndex = 2
        '
        'Option10
        '
        Me.Option10.BackColor = System.Drawing.SystemColors.Control
        Me.Option10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option10.Location = New System.Drawing.Point(168, 20)
        Me.Option10.Margin = New System.Windows.Forms.Padding(4)
        Me.Option10.Name = "Option10"
        Me.Option10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option10.Size = New System.Drawing.Size(23, 15)
        Me.Option10.TabIndex = 64
        Me.Option10.TabStop = True
        Me.Option10.UseVisualStyleBackColor = False
        '
        'Option11
        '
        Me.Option11.BackColor = System.Drawing.SystemColors.Control
        Me.Option11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option11.Location = New System.Drawing.Point(365, 20)
        Me.Option11.Margin = New System.Windows.Forms.Padding(4)
        Me.Option11.Name = "Option11"
        Me.Option11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option11.Size = New System.Drawing.Size(23, 15)
        Me.Option11.TabIndex = 63
        Me.Option11.TabStop = True
        Me.Option11.UseVisualStyleBackColor = False
        '
        'Option12
        '
        Me.Option12.BackColor = System.Drawing.SystemColors.Control
        Me.Option12.Checked = True
        Me.Option12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option12.Location = New System.Drawing.Point(484, 20)
        Me.Option12.Margin = New System.Windows.Forms.Padding(4)
        Me.Option12.Name = "Option12"
        Me.Option12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option12.Size = New System.Drawing.Size(19, 15)
        Me.Option12.TabIndex = 62
        Me.Option12.TabStop = True
        Me.Option12.UseVisualStyleBackColor = False
        '
        'Check3
        '
        Me.Check3.BackColor = System.Drawing.SystemColors.Control
        Me.Check3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check3.Location = New System.Drawing.Point(641, 149)
        Me.Check3.Margin = New System.Windows.Forms.Padding(4)
        Me.Check3.Name = "Check3"
        Me.Check3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check3.Size = New System.Drawing.Size(15, 15)
        Me.Check3.TabIndex = 39
        Me.Check3.UseVisualStyleBackColor = False
        '
        'ImportoPrelievi
        '
        Me.ImportoPrelievi.AcceptsReturn = True
        Me.ImportoPrelievi.BackColor = System.Drawing.SystemColors.Window
        Me.ImportoPrelievi.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ImportoPrelievi.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ImportoPrelievi.Location = New System.Drawing.Point(797, 144)
        Me.ImportoPrelievi.Margin = New System.Windows.Forms.Padding(4)
        Me.ImportoPrelievi.MaxLength = 0
        Me.ImportoPrelievi.Name = "ImportoPrelievi"
        Me.ImportoPrelievi.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ImportoPrelievi.Size = New System.Drawing.Size(107, 20)
        Me.ImportoPrelievi.TabIndex = 11
        Me.ImportoPrelievi.TabStop = False
        Me.ImportoPrelievi.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ImportoDepositi
        '
        Me.ImportoDepositi.AcceptsReturn = True
        Me.ImportoDepositi.BackColor = System.Drawing.SystemColors.Window
        Me.ImportoDepositi.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ImportoDepositi.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ImportoDepositi.Location = New System.Drawing.Point(690, 144)
        Me.ImportoDepositi.Margin = New System.Windows.Forms.Padding(4)
        Me.ImportoDepositi.MaxLength = 0
        Me.ImportoDepositi.Name = "ImportoDepositi"
        Me.ImportoDepositi.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ImportoDepositi.Size = New System.Drawing.Size(107, 20)
        Me.ImportoDepositi.TabIndex = 10
        Me.ImportoDepositi.TabStop = False
        Me.ImportoDepositi.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DataFattura
        '
        Me.DataFattura.AcceptsReturn = True
        Me.DataFattura.BackColor = System.Drawing.SystemColors.Window
        Me.DataFattura.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataFattura.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataFattura.Location = New System.Drawing.Point(165, 107)
        Me.DataFattura.Margin = New System.Windows.Forms.Padding(4)
        Me.DataFattura.MaxLength = 0
        Me.DataFattura.Name = "DataFattura"
        Me.DataFattura.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataFattura.Size = New System.Drawing.Size(72, 20)
        Me.DataFattura.TabIndex = 4
        '
        'NumeroFattura
        '
        Me.NumeroFattura.AcceptsReturn = True
        Me.NumeroFattura.BackColor = System.Drawing.SystemColors.Window
        Me.NumeroFattura.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NumeroFattura.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NumeroFattura.Location = New System.Drawing.Point(5, 107)
        Me.NumeroFattura.Margin = New System.Windows.Forms.Padding(4)
        Me.NumeroFattura.MaxLength = 15
        Me.NumeroFattura.Name = "NumeroFattura"
        Me.NumeroFattura.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NumeroFattura.Size = New System.Drawing.Size(160, 20)
        Me.NumeroFattura.TabIndex = 3
        '
        'Command3
        '
        Me.Command3.BackColor = System.Drawing.SystemColors.Control
        Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command3.Image = CType(resources.GetObject("Command3.Image"), System.Drawing.Image)
        Me.Command3.Location = New System.Drawing.Point(1080, 14)
        Me.Command3.Margin = New System.Windows.Forms.Padding(4)
        Me.Command3.Name = "Command3"
        Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command3.Size = New System.Drawing.Size(74, 46)
        Me.Command3.TabIndex = 26
        Me.Command3.TabStop = False
        Me.Command3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command3.UseVisualStyleBackColor = False
        '
        'Ref_Nr
        '
        Me.Ref_Nr.AcceptsReturn = True
        Me.Ref_Nr.BackColor = System.Drawing.SystemColors.Window
        Me.Ref_Nr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Ref_Nr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Ref_Nr.Location = New System.Drawing.Point(237, 107)
        Me.Ref_Nr.Margin = New System.Windows.Forms.Padding(4)
        Me.Ref_Nr.MaxLength = 50
        Me.Ref_Nr.Name = "Ref_Nr"
        Me.Ref_Nr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Ref_Nr.Size = New System.Drawing.Size(305, 20)
        Me.Ref_Nr.TabIndex = 5
        '
        'Eurodepositi
        '
        Me.Eurodepositi.AcceptsReturn = True
        Me.Eurodepositi.BackColor = System.Drawing.SystemColors.Window
        Me.Eurodepositi.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Eurodepositi.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Eurodepositi.Location = New System.Drawing.Point(904, 144)
        Me.Eurodepositi.Margin = New System.Windows.Forms.Padding(4)
        Me.Eurodepositi.MaxLength = 0
        Me.Eurodepositi.Name = "Eurodepositi"
        Me.Eurodepositi.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Eurodepositi.Size = New System.Drawing.Size(107, 20)
        Me.Eurodepositi.TabIndex = 12
        Me.Eurodepositi.TabStop = False
        Me.Eurodepositi.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Europrelievi
        '
        Me.Europrelievi.AcceptsReturn = True
        Me.Europrelievi.BackColor = System.Drawing.SystemColors.Window
        Me.Europrelievi.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Europrelievi.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Europrelievi.Location = New System.Drawing.Point(1011, 144)
        Me.Europrelievi.Margin = New System.Windows.Forms.Padding(4)
        Me.Europrelievi.MaxLength = 0
        Me.Europrelievi.Name = "Europrelievi"
        Me.Europrelievi.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Europrelievi.Size = New System.Drawing.Size(107, 20)
        Me.Europrelievi.TabIndex = 13
        Me.Europrelievi.TabStop = False
        Me.Europrelievi.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DataCombo3
        '
        Me.DataCombo3.FormattingEnabled = True
        Me.DataCombo3.Location = New System.Drawing.Point(545, 143)
        Me.DataCombo3.Margin = New System.Windows.Forms.Padding(4)
        Me.DataCombo3.Name = "DataCombo3"
        Me.DataCombo3.Size = New System.Drawing.Size(64, 21)
        Me.DataCombo3.TabIndex = 9
        '
        'DataCombo2
        '
        Me.DataCombo2.FormattingEnabled = True
        Me.DataCombo2.Location = New System.Drawing.Point(511, 39)
        Me.DataCombo2.Margin = New System.Windows.Forms.Padding(4)
        Me.DataCombo2.Name = "DataCombo2"
        Me.DataCombo2.Size = New System.Drawing.Size(319, 21)
        Me.DataCombo2.TabIndex = 1
        '
        'DCBItem
        '
        Me.DCBItem.FormattingEnabled = True
        Me.DCBItem.Location = New System.Drawing.Point(8, 39)
        Me.DCBItem.Margin = New System.Windows.Forms.Padding(4)
        Me.DCBItem.Name = "DCBItem"
        Me.DCBItem.Size = New System.Drawing.Size(495, 21)
        Me.DCBItem.TabIndex = 0
        '
        'Label31
        '
        Me.Label31.BackColor = System.Drawing.SystemColors.Control
        Me.Label31.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label31.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label31.Location = New System.Drawing.Point(396, 20)
        Me.Label31.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label31.Name = "Label31"
        Me.Label31.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label31.Size = New System.Drawing.Size(89, 15)
        Me.Label31.TabIndex = 67
        Me.Label31.Text = "Clear filters"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label30
        '
        Me.Label30.BackColor = System.Drawing.SystemColors.Control
        Me.Label30.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label30.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label30.Location = New System.Drawing.Point(184, 20)
        Me.Label30.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label30.Name = "Label30"
        Me.Label30.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label30.Size = New System.Drawing.Size(204, 15)
        Me.Label30.TabIndex = 66
        Me.Label30.Text = "Only B.Items Project A---->Z"
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(11, 20)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(171, 15)
        Me.Label10.TabIndex = 65
        Me.Label10.Text = "View: Digit B.Items"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label25
        '
        Me.Label25.BackColor = System.Drawing.SystemColors.Control
        Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label25.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label25.Location = New System.Drawing.Point(595, 128)
        Me.Label25.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label25.Name = "Label25"
        Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label25.Size = New System.Drawing.Size(108, 15)
        Me.Label25.TabIndex = 40
        Me.Label25.Text = "Fixed exchange"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label24
        '
        Me.Label24.BackColor = System.Drawing.SystemColors.Control
        Me.Label24.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label24.Location = New System.Drawing.Point(797, 128)
        Me.Label24.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label24.Name = "Label24"
        Me.Label24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label24.Size = New System.Drawing.Size(107, 15)
        Me.Label24.TabIndex = 38
        Me.Label24.Text = "Credit"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label23
        '
        Me.Label23.BackColor = System.Drawing.SystemColors.Control
        Me.Label23.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label23.Location = New System.Drawing.Point(690, 128)
        Me.Label23.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label23.Name = "Label23"
        Me.Label23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label23.Size = New System.Drawing.Size(107, 15)
        Me.Label23.TabIndex = 37
        Me.Label23.Text = "Debit"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(513, 20)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(87, 15)
        Me.Label5.TabIndex = 36
        Me.Label5.Text = "Supplier"
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.SystemColors.Control
        Me.Label19.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label19.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label19.Location = New System.Drawing.Point(165, 93)
        Me.Label19.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label19.Size = New System.Drawing.Size(72, 15)
        Me.Label19.TabIndex = 33
        Me.Label19.Text = "Doc. Date"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.SystemColors.Control
        Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label18.Location = New System.Drawing.Point(5, 93)
        Me.Label18.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(129, 15)
        Me.Label18.TabIndex = 32
        Me.Label18.Text = "Doc. Number"
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(8, 67)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(97, 21)
        Me.Label11.TabIndex = 22
        Me.Label11.Text = "Description"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label12.Location = New System.Drawing.Point(254, 92)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(97, 15)
        Me.Label12.TabIndex = 21
        Me.Label12.Text = "Ref nr"
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(904, 128)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(107, 15)
        Me.Label13.TabIndex = 20
        Me.Label13.Text = "Debit Euro"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.SystemColors.Control
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label14.Location = New System.Drawing.Point(1011, 128)
        Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(97, 15)
        Me.Label14.TabIndex = 19
        Me.Label14.Text = "Credit Euro"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(551, 128)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(50, 15)
        Me.Label7.TabIndex = 18
        Me.Label7.Text = "Currency"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label21
        '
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
        Me.Label21.Text = "Double entry"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Location = New System.Drawing.Point(5, 510)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1176, 103)
        Me.TabControl1.TabIndex = 91
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage1.Controls.Add(Me.Button4)
        Me.TabPage1.Controls.Add(Me.Command23)
        Me.TabPage1.Controls.Add(Me.Button1)
        Me.TabPage1.Controls.Add(Me.ComContab14)
        Me.TabPage1.Controls.Add(Me.ComContab16)
        Me.TabPage1.Controls.Add(Me.Command30)
        Me.TabPage1.Controls.Add(Me.ComContab11)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(1168, 77)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Main"
        '
        'Button4
        '
        Me.Button4.BackColor = System.Drawing.SystemColors.Control
        Me.Button4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button4.Location = New System.Drawing.Point(915, 6)
        Me.Button4.Name = "Button4"
        Me.Button4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button4.Size = New System.Drawing.Size(138, 60)
        Me.Button4.TabIndex = 87
        Me.Button4.Text = "Distribute"
        Me.Button4.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button4.UseVisualStyleBackColor = False
        '
        'Command23
        '
        Me.Command23.BackColor = System.Drawing.SystemColors.Control
        Me.Command23.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command23.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command23.Image = CType(resources.GetObject("Command23.Image"), System.Drawing.Image)
        Me.Command23.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command23.Location = New System.Drawing.Point(775, 6)
        Me.Command23.Name = "Command23"
        Me.Command23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command23.Size = New System.Drawing.Size(138, 60)
        Me.Command23.TabIndex = 85
        Me.Command23.Text = "Cashed"
        Me.Command23.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command23.UseVisualStyleBackColor = False
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.SystemColors.Control
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button1.Location = New System.Drawing.Point(635, 6)
        Me.Button1.Name = "Button1"
        Me.Button1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button1.Size = New System.Drawing.Size(138, 60)
        Me.Button1.TabIndex = 86
        Me.Button1.Text = "Payments"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button1.UseVisualStyleBackColor = False
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage2.Controls.Add(Me.Command59)
        Me.TabPage2.Controls.Add(Me.Command55)
        Me.TabPage2.Controls.Add(Me.ComContab5)
        Me.TabPage2.Controls.Add(Me.ComContab7)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(1168, 77)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Pay Slip and Suppliers"
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage3.Controls.Add(Me.Button3)
        Me.TabPage3.Controls.Add(Me.Button2)
        Me.TabPage3.Controls.Add(Me.Command27)
        Me.TabPage3.Controls.Add(Me.Command40)
        Me.TabPage3.Controls.Add(Me.Command16)
        Me.TabPage3.Controls.Add(Me.Command70)
        Me.TabPage3.Controls.Add(Me.Command21)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(1168, 77)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Projects"
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.SystemColors.Control
        Me.Button3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button3.Location = New System.Drawing.Point(904, 7)
        Me.Button3.Margin = New System.Windows.Forms.Padding(4)
        Me.Button3.Name = "Button3"
        Me.Button3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button3.Size = New System.Drawing.Size(143, 60)
        Me.Button3.TabIndex = 85
        Me.Button3.Text = "Compensation Between Projects"
        Me.Button3.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button3.UseVisualStyleBackColor = False
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.SystemColors.Control
        Me.Button2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button2.Location = New System.Drawing.Point(154, 7)
        Me.Button2.Margin = New System.Windows.Forms.Padding(4)
        Me.Button2.Name = "Button2"
        Me.Button2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button2.Size = New System.Drawing.Size(143, 60)
        Me.Button2.TabIndex = 84
        Me.Button2.Text = "Cash from Donor"
        Me.Button2.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button2.UseVisualStyleBackColor = False
        '
        'TabPage4
        '
        Me.TabPage4.BackColor = System.Drawing.SystemColors.Control
        Me.TabPage4.Controls.Add(Me.Command28)
        Me.TabPage4.Controls.Add(Me.Command6)
        Me.TabPage4.Controls.Add(Me.Command7)
        Me.TabPage4.Controls.Add(Me.Command42)
        Me.TabPage4.Controls.Add(Me.Command41)
        Me.TabPage4.Controls.Add(Me.Command2)
        Me.TabPage4.Controls.Add(Me.Command8)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage4.Size = New System.Drawing.Size(1168, 77)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Currencies"
        '
        'DataGrid2
        '
        Me.DataGrid2.AllowUserToAddRows = False
        Me.DataGrid2.AllowUserToDeleteRows = False
        Me.DataGrid2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGrid2.Location = New System.Drawing.Point(5, 289)
        Me.DataGrid2.Name = "DataGrid2"
        Me.DataGrid2.RowTemplate.Height = 18
        Me.DataGrid2.Size = New System.Drawing.Size(1172, 158)
        Me.DataGrid2.TabIndex = 96
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Command4)
        Me.Panel1.Controls.Add(Me.Command1)
        Me.Panel1.Controls.Add(Me.Eurodare)
        Me.Panel1.Controls.Add(Me.Command5)
        Me.Panel1.Controls.Add(Me.avere)
        Me.Panel1.Controls.Add(Me.Euroavere)
        Me.Panel1.Controls.Add(Me.Label26)
        Me.Panel1.Controls.Add(Me.saldoeuro)
        Me.Panel1.Controls.Add(Me.Label8)
        Me.Panel1.Controls.Add(Me.Label27)
        Me.Panel1.Controls.Add(Me.saldo)
        Me.Panel1.Controls.Add(Me.Label6)
        Me.Panel1.Controls.Add(Me.Label28)
        Me.Panel1.Controls.Add(Me.Label4)
        Me.Panel1.Controls.Add(Me.Dare)
        Me.Panel1.Controls.Add(Me.Label20)
        Me.Panel1.Controls.Add(Me.Check1)
        Me.Panel1.Location = New System.Drawing.Point(5, 453)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(1174, 51)
        Me.Panel1.TabIndex = 97
        '
        'I_partita_doppia_ConValuta
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1182, 614)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.DataGrid2)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.ComboLingua)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Label21)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 84)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "I_partita_doppia_ConValuta"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Npw - Non Profit World"
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        CType(Me.Elenco, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
