<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmClientiCreditiRate
	Inherits System.Windows.Forms.Form

	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> _
	Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents Command6 As System.Windows.Forms.Button
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents Command4 As System.Windows.Forms.Button
	Public WithEvents Command5 As System.Windows.Forms.Button
	Public WithEvents SaldoScadenziario As System.Windows.Forms.TextBox
	Public WithEvents Differenza As System.Windows.Forms.TextBox
	Public WithEvents Saldo As System.Windows.Forms.TextBox
	Public WithEvents Label19 As System.Windows.Forms.Label
	Public WithEvents Label16 As System.Windows.Forms.Label
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents Frame3 As System.Windows.Forms.GroupBox
	Public WithEvents DifFatt As System.Windows.Forms.TextBox
	Public WithEvents ImpScadenze As System.Windows.Forms.TextBox
	Public WithEvents TotaleFattura As System.Windows.Forms.TextBox
	Public WithEvents SaldoFattura As System.Windows.Forms.TextBox
	Public WithEvents TotPagamento As System.Windows.Forms.TextBox
	Public WithEvents TotDaReg As System.Windows.Forms.TextBox
	Public WithEvents FatturaNr As System.Windows.Forms.TextBox
	Public WithEvents Label18 As System.Windows.Forms.Label
	Public WithEvents Label17 As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Label11 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label12 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents ImportoRata As System.Windows.Forms.TextBox
	Public WithEvents TotScadenze As System.Windows.Forms.TextBox
	Public WithEvents TotErr As System.Windows.Forms.TextBox
	Public WithEvents TotFatture As System.Windows.Forms.TextBox
	Public WithEvents Label20 As System.Windows.Forms.Label
	Public WithEvents Label22 As System.Windows.Forms.Label
	Public WithEvents Label23 As System.Windows.Forms.Label
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents DataPagato As System.Windows.Forms.TextBox
	Public WithEvents DataEmissione As System.Windows.Forms.TextBox
	Public WithEvents ImportoPagato As System.Windows.Forms.TextBox
	Public WithEvents DataScadenza As System.Windows.Forms.TextBox
	Public WithEvents DataCombo1 As System.Windows.Forms.ComboBox
	Public WithEvents DcDebito As System.Windows.Forms.ComboBox
	Public WithEvents DataGrid2 As System.Windows.Forms.DataGridView
	Public WithEvents DcPn As System.Windows.Forms.ComboBox
	Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label15 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label14 As System.Windows.Forms.Label
	Public WithEvents Label13 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label21 As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmClientiCreditiRate))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Command6 = New System.Windows.Forms.Button()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Command5 = New System.Windows.Forms.Button()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.SaldoScadenziario = New System.Windows.Forms.TextBox()
        Me.Differenza = New System.Windows.Forms.TextBox()
        Me.Saldo = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.DifFatt = New System.Windows.Forms.TextBox()
        Me.ImpScadenze = New System.Windows.Forms.TextBox()
        Me.TotaleFattura = New System.Windows.Forms.TextBox()
        Me.SaldoFattura = New System.Windows.Forms.TextBox()
        Me.TotPagamento = New System.Windows.Forms.TextBox()
        Me.TotDaReg = New System.Windows.Forms.TextBox()
        Me.FatturaNr = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.ImportoRata = New System.Windows.Forms.TextBox()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.TotScadenze = New System.Windows.Forms.TextBox()
        Me.TotErr = New System.Windows.Forms.TextBox()
        Me.TotFatture = New System.Windows.Forms.TextBox()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.DataPagato = New System.Windows.Forms.TextBox()
        Me.DataEmissione = New System.Windows.Forms.TextBox()
        Me.ImportoPagato = New System.Windows.Forms.TextBox()
        Me.DataScadenza = New System.Windows.Forms.TextBox()
        Me.DataCombo1 = New System.Windows.Forms.ComboBox()
        Me.DcDebito = New System.Windows.Forms.ComboBox()
        Me.DataGrid2 = New System.Windows.Forms.DataGridView()
        Me.DcPn = New System.Windows.Forms.ComboBox()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Frame3.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.Frame2.SuspendLayout()
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Command6
        '
        Me.Command6.BackColor = System.Drawing.SystemColors.Control
        Me.Command6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command6.Image = CType(resources.GetObject("Command6.Image"), System.Drawing.Image)
        Me.Command6.Location = New System.Drawing.Point(267, 164)
        Me.Command6.Margin = New System.Windows.Forms.Padding(4)
        Me.Command6.Name = "Command6"
        Me.Command6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command6.Size = New System.Drawing.Size(129, 65)
        Me.Command6.TabIndex = 50
        Me.Command6.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.ToolTip1.SetToolTip(Me.Command6, "Ricalcola intero scadenziario")
        Me.Command6.UseVisualStyleBackColor = False
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
        Me.Command2.Location = New System.Drawing.Point(531, 164)
        Me.Command2.Margin = New System.Windows.Forms.Padding(4)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(129, 65)
        Me.Command2.TabIndex = 49
        Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command2.UseVisualStyleBackColor = False
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
        Me.Command4.Location = New System.Drawing.Point(661, 164)
        Me.Command4.Margin = New System.Windows.Forms.Padding(4)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(129, 65)
        Me.Command4.TabIndex = 48
        Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command4.UseVisualStyleBackColor = False
        '
        'Command5
        '
        Me.Command5.BackColor = System.Drawing.SystemColors.Control
        Me.Command5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command5.Image = CType(resources.GetObject("Command5.Image"), System.Drawing.Image)
        Me.Command5.Location = New System.Drawing.Point(399, 164)
        Me.Command5.Margin = New System.Windows.Forms.Padding(4)
        Me.Command5.Name = "Command5"
        Me.Command5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command5.Size = New System.Drawing.Size(129, 65)
        Me.Command5.TabIndex = 47
        Me.Command5.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command5.UseVisualStyleBackColor = False
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.SaldoScadenziario)
        Me.Frame3.Controls.Add(Me.Differenza)
        Me.Frame3.Controls.Add(Me.Saldo)
        Me.Frame3.Controls.Add(Me.Label19)
        Me.Frame3.Controls.Add(Me.Label16)
        Me.Frame3.Controls.Add(Me.Label9)
        Me.Frame3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Frame3.Location = New System.Drawing.Point(875, 35)
        Me.Frame3.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(268, 91)
        Me.Frame3.TabIndex = 40
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "Balances"
        '
        'SaldoScadenziario
        '
        Me.SaldoScadenziario.AcceptsReturn = True
        Me.SaldoScadenziario.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.SaldoScadenziario.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SaldoScadenziario.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SaldoScadenziario.Location = New System.Drawing.Point(139, 39)
        Me.SaldoScadenziario.Margin = New System.Windows.Forms.Padding(4)
        Me.SaldoScadenziario.MaxLength = 0
        Me.SaldoScadenziario.Name = "SaldoScadenziario"
        Me.SaldoScadenziario.ReadOnly = True
        Me.SaldoScadenziario.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SaldoScadenziario.Size = New System.Drawing.Size(116, 20)
        Me.SaldoScadenziario.TabIndex = 43
        Me.SaldoScadenziario.TabStop = False
        Me.SaldoScadenziario.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Differenza
        '
        Me.Differenza.AcceptsReturn = True
        Me.Differenza.BackColor = System.Drawing.Color.Red
        Me.Differenza.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Differenza.ForeColor = System.Drawing.Color.White
        Me.Differenza.Location = New System.Drawing.Point(139, 63)
        Me.Differenza.Margin = New System.Windows.Forms.Padding(4)
        Me.Differenza.MaxLength = 0
        Me.Differenza.Name = "Differenza"
        Me.Differenza.ReadOnly = True
        Me.Differenza.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Differenza.Size = New System.Drawing.Size(116, 20)
        Me.Differenza.TabIndex = 42
        Me.Differenza.TabStop = False
        Me.Differenza.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Saldo
        '
        Me.Saldo.AcceptsReturn = True
        Me.Saldo.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Saldo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Saldo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Saldo.Location = New System.Drawing.Point(139, 17)
        Me.Saldo.Margin = New System.Windows.Forms.Padding(4)
        Me.Saldo.MaxLength = 0
        Me.Saldo.Name = "Saldo"
        Me.Saldo.ReadOnly = True
        Me.Saldo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Saldo.Size = New System.Drawing.Size(116, 20)
        Me.Saldo.TabIndex = 41
        Me.Saldo.TabStop = False
        Me.Saldo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.SystemColors.Control
        Me.Label19.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label19.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label19.Location = New System.Drawing.Point(11, 41)
        Me.Label19.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label19.Size = New System.Drawing.Size(119, 15)
        Me.Label19.TabIndex = 46
        Me.Label19.Text = "Timetable Deb/Credits"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label16.Location = New System.Drawing.Point(11, 64)
        Me.Label16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label16.Size = New System.Drawing.Size(97, 15)
        Me.Label16.TabIndex = 45
        Me.Label16.Text = "Difference"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(11, 18)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(119, 15)
        Me.Label9.TabIndex = 44
        Me.Label9.Text = "Book K."
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.DifFatt)
        Me.Frame1.Controls.Add(Me.ImpScadenze)
        Me.Frame1.Controls.Add(Me.TotaleFattura)
        Me.Frame1.Controls.Add(Me.SaldoFattura)
        Me.Frame1.Controls.Add(Me.TotPagamento)
        Me.Frame1.Controls.Add(Me.TotDaReg)
        Me.Frame1.Controls.Add(Me.FatturaNr)
        Me.Frame1.Controls.Add(Me.Label18)
        Me.Frame1.Controls.Add(Me.Label17)
        Me.Frame1.Controls.Add(Me.Label8)
        Me.Frame1.Controls.Add(Me.Label11)
        Me.Frame1.Controls.Add(Me.Label6)
        Me.Frame1.Controls.Add(Me.Label7)
        Me.Frame1.Controls.Add(Me.Label12)
        Me.Frame1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Frame1.Location = New System.Drawing.Point(875, 125)
        Me.Frame1.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(545, 111)
        Me.Frame1.TabIndex = 25
        Me.Frame1.TabStop = False
        '
        'DifFatt
        '
        Me.DifFatt.AcceptsReturn = True
        Me.DifFatt.BackColor = System.Drawing.Color.Red
        Me.DifFatt.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DifFatt.ForeColor = System.Drawing.Color.White
        Me.DifFatt.Location = New System.Drawing.Point(129, 80)
        Me.DifFatt.Margin = New System.Windows.Forms.Padding(4)
        Me.DifFatt.MaxLength = 0
        Me.DifFatt.Name = "DifFatt"
        Me.DifFatt.ReadOnly = True
        Me.DifFatt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DifFatt.Size = New System.Drawing.Size(116, 20)
        Me.DifFatt.TabIndex = 32
        Me.DifFatt.TabStop = False
        Me.DifFatt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ImpScadenze
        '
        Me.ImpScadenze.AcceptsReturn = True
        Me.ImpScadenze.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ImpScadenze.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ImpScadenze.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ImpScadenze.Location = New System.Drawing.Point(129, 57)
        Me.ImpScadenze.Margin = New System.Windows.Forms.Padding(4)
        Me.ImpScadenze.MaxLength = 0
        Me.ImpScadenze.Name = "ImpScadenze"
        Me.ImpScadenze.ReadOnly = True
        Me.ImpScadenze.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ImpScadenze.Size = New System.Drawing.Size(116, 20)
        Me.ImpScadenze.TabIndex = 31
        Me.ImpScadenze.TabStop = False
        Me.ImpScadenze.Text = " "
        Me.ImpScadenze.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TotaleFattura
        '
        Me.TotaleFattura.AcceptsReturn = True
        Me.TotaleFattura.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TotaleFattura.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TotaleFattura.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TotaleFattura.Location = New System.Drawing.Point(129, 33)
        Me.TotaleFattura.Margin = New System.Windows.Forms.Padding(4)
        Me.TotaleFattura.MaxLength = 0
        Me.TotaleFattura.Name = "TotaleFattura"
        Me.TotaleFattura.ReadOnly = True
        Me.TotaleFattura.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TotaleFattura.Size = New System.Drawing.Size(116, 20)
        Me.TotaleFattura.TabIndex = 30
        Me.TotaleFattura.TabStop = False
        Me.TotaleFattura.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'SaldoFattura
        '
        Me.SaldoFattura.AcceptsReturn = True
        Me.SaldoFattura.BackColor = System.Drawing.Color.Red
        Me.SaldoFattura.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SaldoFattura.ForeColor = System.Drawing.Color.White
        Me.SaldoFattura.Location = New System.Drawing.Point(417, 80)
        Me.SaldoFattura.Margin = New System.Windows.Forms.Padding(4)
        Me.SaldoFattura.MaxLength = 0
        Me.SaldoFattura.Name = "SaldoFattura"
        Me.SaldoFattura.ReadOnly = True
        Me.SaldoFattura.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SaldoFattura.Size = New System.Drawing.Size(116, 20)
        Me.SaldoFattura.TabIndex = 29
        Me.SaldoFattura.TabStop = False
        Me.SaldoFattura.Text = " "
        Me.SaldoFattura.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TotPagamento
        '
        Me.TotPagamento.AcceptsReturn = True
        Me.TotPagamento.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TotPagamento.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TotPagamento.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TotPagamento.Location = New System.Drawing.Point(416, 33)
        Me.TotPagamento.Margin = New System.Windows.Forms.Padding(4)
        Me.TotPagamento.MaxLength = 0
        Me.TotPagamento.Name = "TotPagamento"
        Me.TotPagamento.ReadOnly = True
        Me.TotPagamento.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TotPagamento.Size = New System.Drawing.Size(116, 20)
        Me.TotPagamento.TabIndex = 28
        Me.TotPagamento.TabStop = False
        Me.TotPagamento.Text = " "
        Me.TotPagamento.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TotDaReg
        '
        Me.TotDaReg.AcceptsReturn = True
        Me.TotDaReg.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TotDaReg.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TotDaReg.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TotDaReg.Location = New System.Drawing.Point(416, 57)
        Me.TotDaReg.Margin = New System.Windows.Forms.Padding(4)
        Me.TotDaReg.MaxLength = 0
        Me.TotDaReg.Name = "TotDaReg"
        Me.TotDaReg.ReadOnly = True
        Me.TotDaReg.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TotDaReg.Size = New System.Drawing.Size(116, 20)
        Me.TotDaReg.TabIndex = 27
        Me.TotDaReg.TabStop = False
        Me.TotDaReg.Text = " "
        Me.TotDaReg.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'FatturaNr
        '
        Me.FatturaNr.AcceptsReturn = True
        Me.FatturaNr.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.FatturaNr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.FatturaNr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.FatturaNr.Location = New System.Drawing.Point(128, 10)
        Me.FatturaNr.Margin = New System.Windows.Forms.Padding(4)
        Me.FatturaNr.MaxLength = 0
        Me.FatturaNr.Name = "FatturaNr"
        Me.FatturaNr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.FatturaNr.Size = New System.Drawing.Size(405, 20)
        Me.FatturaNr.TabIndex = 26
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.SystemColors.Control
        Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label18.Location = New System.Drawing.Point(5, 81)
        Me.Label18.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(107, 15)
        Me.Label18.TabIndex = 39
        Me.Label18.Text = "Difference"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.SystemColors.Control
        Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label17.Location = New System.Drawing.Point(5, 58)
        Me.Label17.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label17.Size = New System.Drawing.Size(117, 15)
        Me.Label17.TabIndex = 38
        Me.Label17.Text = "Amount by date"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(5, 34)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(117, 15)
        Me.Label8.TabIndex = 37
        Me.Label8.Text = "Invoice Amount"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(248, 81)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(172, 15)
        Me.Label11.TabIndex = 36
        Me.Label11.Text = "Residual to be entered"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(248, 34)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(140, 15)
        Me.Label6.TabIndex = 35
        Me.Label6.Text = "Amounts Cashed"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(248, 58)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(151, 15)
        Me.Label7.TabIndex = 34
        Me.Label7.Text = "Entered Cash"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label12.Location = New System.Drawing.Point(5, 11)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(87, 21)
        Me.Label12.TabIndex = 33
        Me.Label12.Text = "Invoice Nr."
        '
        'ImportoRata
        '
        Me.ImportoRata.AcceptsReturn = True
        Me.ImportoRata.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ImportoRata.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ImportoRata.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ImportoRata.Location = New System.Drawing.Point(564, 128)
        Me.ImportoRata.Margin = New System.Windows.Forms.Padding(4)
        Me.ImportoRata.MaxLength = 0
        Me.ImportoRata.Name = "ImportoRata"
        Me.ImportoRata.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ImportoRata.Size = New System.Drawing.Size(124, 20)
        Me.ImportoRata.TabIndex = 23
        Me.ImportoRata.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.TotScadenze)
        Me.Frame2.Controls.Add(Me.TotErr)
        Me.Frame2.Controls.Add(Me.TotFatture)
        Me.Frame2.Controls.Add(Me.Label20)
        Me.Frame2.Controls.Add(Me.Label22)
        Me.Frame2.Controls.Add(Me.Label23)
        Me.Frame2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Frame2.Location = New System.Drawing.Point(1152, 35)
        Me.Frame2.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(268, 91)
        Me.Frame2.TabIndex = 15
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Balances"
        '
        'TotScadenze
        '
        Me.TotScadenze.AcceptsReturn = True
        Me.TotScadenze.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TotScadenze.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TotScadenze.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TotScadenze.Location = New System.Drawing.Point(139, 41)
        Me.TotScadenze.Margin = New System.Windows.Forms.Padding(4)
        Me.TotScadenze.MaxLength = 0
        Me.TotScadenze.Name = "TotScadenze"
        Me.TotScadenze.ReadOnly = True
        Me.TotScadenze.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TotScadenze.Size = New System.Drawing.Size(116, 20)
        Me.TotScadenze.TabIndex = 18
        Me.TotScadenze.TabStop = False
        Me.TotScadenze.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TotErr
        '
        Me.TotErr.AcceptsReturn = True
        Me.TotErr.BackColor = System.Drawing.Color.Red
        Me.TotErr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TotErr.ForeColor = System.Drawing.SystemColors.Window
        Me.TotErr.Location = New System.Drawing.Point(139, 64)
        Me.TotErr.Margin = New System.Windows.Forms.Padding(4)
        Me.TotErr.MaxLength = 0
        Me.TotErr.Name = "TotErr"
        Me.TotErr.ReadOnly = True
        Me.TotErr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TotErr.Size = New System.Drawing.Size(116, 20)
        Me.TotErr.TabIndex = 17
        Me.TotErr.TabStop = False
        Me.TotErr.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TotFatture
        '
        Me.TotFatture.AcceptsReturn = True
        Me.TotFatture.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TotFatture.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TotFatture.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TotFatture.Location = New System.Drawing.Point(139, 17)
        Me.TotFatture.Margin = New System.Windows.Forms.Padding(4)
        Me.TotFatture.MaxLength = 0
        Me.TotFatture.Name = "TotFatture"
        Me.TotFatture.ReadOnly = True
        Me.TotFatture.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TotFatture.Size = New System.Drawing.Size(116, 20)
        Me.TotFatture.TabIndex = 16
        Me.TotFatture.TabStop = False
        Me.TotFatture.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.SystemColors.Control
        Me.Label20.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label20.Location = New System.Drawing.Point(11, 42)
        Me.Label20.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label20.Size = New System.Drawing.Size(129, 15)
        Me.Label20.TabIndex = 21
        Me.Label20.Text = "Cashed EXP."
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label22
        '
        Me.Label22.BackColor = System.Drawing.SystemColors.Control
        Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label22.Location = New System.Drawing.Point(11, 65)
        Me.Label22.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label22.Size = New System.Drawing.Size(97, 15)
        Me.Label22.TabIndex = 20
        Me.Label22.Text = "Difference"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label23
        '
        Me.Label23.BackColor = System.Drawing.SystemColors.Control
        Me.Label23.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label23.Location = New System.Drawing.Point(11, 18)
        Me.Label23.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label23.Name = "Label23"
        Me.Label23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label23.Size = New System.Drawing.Size(119, 15)
        Me.Label23.TabIndex = 19
        Me.Label23.Text = "Cashed PN"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DataPagato
        '
        Me.DataPagato.AcceptsReturn = True
        Me.DataPagato.BackColor = System.Drawing.SystemColors.Window
        Me.DataPagato.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataPagato.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataPagato.Location = New System.Drawing.Point(128, 167)
        Me.DataPagato.Margin = New System.Windows.Forms.Padding(4)
        Me.DataPagato.MaxLength = 0
        Me.DataPagato.Name = "DataPagato"
        Me.DataPagato.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataPagato.Size = New System.Drawing.Size(85, 20)
        Me.DataPagato.TabIndex = 2
        Me.DataPagato.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'DataEmissione
        '
        Me.DataEmissione.AcceptsReturn = True
        Me.DataEmissione.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataEmissione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataEmissione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataEmissione.Location = New System.Drawing.Point(128, 128)
        Me.DataEmissione.Margin = New System.Windows.Forms.Padding(4)
        Me.DataEmissione.MaxLength = 0
        Me.DataEmissione.Name = "DataEmissione"
        Me.DataEmissione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataEmissione.Size = New System.Drawing.Size(85, 20)
        Me.DataEmissione.TabIndex = 4
        Me.DataEmissione.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ImportoPagato
        '
        Me.ImportoPagato.AcceptsReturn = True
        Me.ImportoPagato.BackColor = System.Drawing.SystemColors.Window
        Me.ImportoPagato.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ImportoPagato.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ImportoPagato.Location = New System.Drawing.Point(128, 207)
        Me.ImportoPagato.Margin = New System.Windows.Forms.Padding(4)
        Me.ImportoPagato.MaxLength = 0
        Me.ImportoPagato.Name = "ImportoPagato"
        Me.ImportoPagato.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ImportoPagato.Size = New System.Drawing.Size(117, 20)
        Me.ImportoPagato.TabIndex = 3
        Me.ImportoPagato.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DataScadenza
        '
        Me.DataScadenza.AcceptsReturn = True
        Me.DataScadenza.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataScadenza.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataScadenza.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataScadenza.Location = New System.Drawing.Point(362, 128)
        Me.DataScadenza.Margin = New System.Windows.Forms.Padding(4)
        Me.DataScadenza.MaxLength = 0
        Me.DataScadenza.Name = "DataScadenza"
        Me.DataScadenza.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataScadenza.Size = New System.Drawing.Size(85, 20)
        Me.DataScadenza.TabIndex = 5
        Me.DataScadenza.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'DataCombo1
        '
        Me.DataCombo1.FormattingEnabled = True
        Me.DataCombo1.Location = New System.Drawing.Point(80, 39)
        Me.DataCombo1.Margin = New System.Windows.Forms.Padding(4)
        Me.DataCombo1.Name = "DataCombo1"
        Me.DataCombo1.Size = New System.Drawing.Size(297, 21)
        Me.DataCombo1.TabIndex = 10
        '
        'DcDebito
        '
        Me.DcDebito.FormattingEnabled = True
        Me.DcDebito.Location = New System.Drawing.Point(80, 65)
        Me.DcDebito.Margin = New System.Windows.Forms.Padding(4)
        Me.DcDebito.Name = "DcDebito"
        Me.DcDebito.Size = New System.Drawing.Size(513, 21)
        Me.DcDebito.TabIndex = 0
        '
        'DataGrid2
        '
        Me.DataGrid2.AllowUserToAddRows = False
        Me.DataGrid2.AllowUserToDeleteRows = False
        Me.DataGrid2.AllowUserToOrderColumns = True
        Me.DataGrid2.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGrid2.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DataGrid2.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGrid2.Location = New System.Drawing.Point(-3, 257)
        Me.DataGrid2.Margin = New System.Windows.Forms.Padding(4)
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
        Me.DataGrid2.Size = New System.Drawing.Size(1427, 561)
        Me.DataGrid2.StandardTab = True
        Me.DataGrid2.TabIndex = 14
        Me.DataGrid2.TabStop = False
        Me.DataGrid2.VirtualMode = True
        '
        'DcPn
        '
        Me.DcPn.FormattingEnabled = True
        Me.DcPn.Location = New System.Drawing.Point(80, 95)
        Me.DcPn.Margin = New System.Windows.Forms.Padding(4)
        Me.DcPn.Name = "DcPn"
        Me.DcPn.Size = New System.Drawing.Size(513, 21)
        Me.DcPn.TabIndex = 1
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(0, 240)
        Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(4)
        Me.ProgressBar1.Maximum = 10000
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(1416, 9)
        Me.ProgressBar1.TabIndex = 51
        Me.ProgressBar1.Visible = False
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(447, 131)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(117, 15)
        Me.Label3.TabIndex = 24
        Me.Label3.Text = "Installment amount"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(0, 97)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(78, 15)
        Me.Label1.TabIndex = 22
        Me.Label1.Text = "B.Keeping"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.SystemColors.Control
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label15.Location = New System.Drawing.Point(0, 169)
        Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(108, 15)
        Me.Label15.TabIndex = 13
        Me.Label15.Text = "Date of Payment"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(0, 131)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(128, 15)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "Date of Issue"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(0, 42)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(78, 15)
        Me.Label4.TabIndex = 11
        Me.Label4.Text = "Debtor"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.SystemColors.Control
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label14.Location = New System.Drawing.Point(0, 68)
        Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(78, 15)
        Me.Label14.TabIndex = 9
        Me.Label14.Text = "Inst. EXP."
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(0, 207)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(128, 15)
        Me.Label13.TabIndex = 8
        Me.Label13.Text = "Amount received"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(213, 131)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(149, 15)
        Me.Label5.TabIndex = 7
        Me.Label5.Text = "Due Date"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(-22, 0)
        Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(1473, 31)
        Me.Label21.TabIndex = 6
        Me.Label21.Text = "Schedule Cash Receivables"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FrmClientiCreditiRate
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1429, 818)
        Me.Controls.Add(Me.Command6)
        Me.Controls.Add(Me.Command2)
        Me.Controls.Add(Me.Command4)
        Me.Controls.Add(Me.Command5)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.ImportoRata)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.DataPagato)
        Me.Controls.Add(Me.DataEmissione)
        Me.Controls.Add(Me.ImportoPagato)
        Me.Controls.Add(Me.DataScadenza)
        Me.Controls.Add(Me.DataCombo1)
        Me.Controls.Add(Me.DcDebito)
        Me.Controls.Add(Me.DataGrid2)
        Me.Controls.Add(Me.DcPn)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label21)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "FrmClientiCreditiRate"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Npw - Non Profit World"
        Me.Frame3.ResumeLayout(False)
        Me.Frame3.PerformLayout()
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
