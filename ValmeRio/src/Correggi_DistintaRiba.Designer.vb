<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Correggi_DistintaRiba
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As ToolTip
	Public WithEvents Command3 As System.Windows.Forms.Button
	Public WithEvents N_Pagamento As System.Windows.Forms.TextBox
	Public WithEvents ImportoDistinta As System.Windows.Forms.TextBox
	Public WithEvents DataTransazione As System.Windows.Forms.TextBox
	Public WithEvents DescrizionePagamento As System.Windows.Forms.TextBox
    Public WithEvents DataCombo3 As ComboBox
	Public WithEvents Label26 As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Frame3 As System.Windows.Forms.GroupBox
	Public WithEvents Command7 As System.Windows.Forms.Button
	Public WithEvents Fatture As System.Windows.Forms.TextBox
	Public WithEvents CCorrente As System.Windows.Forms.TextBox
	Public WithEvents Cab As System.Windows.Forms.TextBox
	Public WithEvents Command5 As System.Windows.Forms.Button
	Public WithEvents Abi As System.Windows.Forms.TextBox
	Public WithEvents ImportoRiba As System.Windows.Forms.TextBox
	Public WithEvents Datacombo2 As System.Windows.Forms.TextBox
    Public WithEvents DataScadenza As TextBox
    Public WithEvents Saldo1 As System.Windows.Forms.TextBox
	Public WithEvents Elenco As New DataTable
	Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents DataGrid2 As DataGridView
    Public WithEvents DataCombo1 As ComboBox
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label11 As System.Windows.Forms.Label
	Public WithEvents Label12 As System.Windows.Forms.Label
	Public WithEvents Label37 As System.Windows.Forms.Label
	Public WithEvents Label16 As System.Windows.Forms.Label
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label36 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Correggi_DistintaRiba))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Command3 = New System.Windows.Forms.Button()
        Me.N_Pagamento = New System.Windows.Forms.TextBox()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.ImportoDistinta = New System.Windows.Forms.TextBox()
        Me.DataTransazione = New System.Windows.Forms.TextBox()
        Me.DescrizionePagamento = New System.Windows.Forms.TextBox()
        Me.DataCombo3 = New System.Windows.Forms.ComboBox()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Command7 = New System.Windows.Forms.Button()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.Fatture = New System.Windows.Forms.TextBox()
        Me.CCorrente = New System.Windows.Forms.TextBox()
        Me.Cab = New System.Windows.Forms.TextBox()
        Me.Command5 = New System.Windows.Forms.Button()
        Me.Abi = New System.Windows.Forms.TextBox()
        Me.ImportoRiba = New System.Windows.Forms.TextBox()
        Me.Datacombo2 = New System.Windows.Forms.TextBox()
        Me.DataScadenza = New System.Windows.Forms.TextBox()
        Me.Saldo1 = New System.Windows.Forms.TextBox()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.DataGrid2 = New System.Windows.Forms.DataGridView()
        Me.DataCombo1 = New System.Windows.Forms.ComboBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.FolderBrowserDialog1 = New System.Windows.Forms.FolderBrowserDialog()
        Me.Frame3.SuspendLayout()
        Me.Frame2.SuspendLayout()
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Command3
        '
        Me.Command3.BackColor = System.Drawing.SystemColors.Control
        Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command3.Image = CType(resources.GetObject("Command3.Image"), System.Drawing.Image)
        Me.Command3.Location = New System.Drawing.Point(981, 748)
        Me.Command3.Margin = New System.Windows.Forms.Padding(4)
        Me.Command3.Name = "Command3"
        Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command3.Size = New System.Drawing.Size(172, 60)
        Me.Command3.TabIndex = 35
        Me.Command3.TabStop = False
        Me.Command3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command3.UseVisualStyleBackColor = False
        '
        'N_Pagamento
        '
        Me.N_Pagamento.AcceptsReturn = True
        Me.N_Pagamento.BackColor = System.Drawing.Color.Red
        Me.N_Pagamento.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.N_Pagamento.ForeColor = System.Drawing.SystemColors.WindowText
        Me.N_Pagamento.Location = New System.Drawing.Point(789, 49)
        Me.N_Pagamento.Margin = New System.Windows.Forms.Padding(4)
        Me.N_Pagamento.MaxLength = 0
        Me.N_Pagamento.Name = "N_Pagamento"
        Me.N_Pagamento.ReadOnly = True
        Me.N_Pagamento.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.N_Pagamento.Size = New System.Drawing.Size(128, 20)
        Me.N_Pagamento.TabIndex = 22
        Me.N_Pagamento.TabStop = False
        Me.N_Pagamento.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.N_Pagamento.Visible = False
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.ImportoDistinta)
        Me.Frame3.Controls.Add(Me.DataTransazione)
        Me.Frame3.Controls.Add(Me.DescrizionePagamento)
        Me.Frame3.Controls.Add(Me.DataCombo3)
        Me.Frame3.Controls.Add(Me.Label26)
        Me.Frame3.Controls.Add(Me.Label7)
        Me.Frame3.Controls.Add(Me.Label8)
        Me.Frame3.Controls.Add(Me.Label5)
        Me.Frame3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Frame3.Location = New System.Drawing.Point(0, 39)
        Me.Frame3.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(705, 129)
        Me.Frame3.TabIndex = 16
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "Bank"
        Me.Frame3.Visible = False
        '
        'ImportoDistinta
        '
        Me.ImportoDistinta.AcceptsReturn = True
        Me.ImportoDistinta.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ImportoDistinta.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ImportoDistinta.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ImportoDistinta.Location = New System.Drawing.Point(104, 43)
        Me.ImportoDistinta.Margin = New System.Windows.Forms.Padding(4)
        Me.ImportoDistinta.MaxLength = 0
        Me.ImportoDistinta.Name = "ImportoDistinta"
        Me.ImportoDistinta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ImportoDistinta.Size = New System.Drawing.Size(139, 20)
        Me.ImportoDistinta.TabIndex = 17
        Me.ImportoDistinta.TabStop = False
        Me.ImportoDistinta.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DataTransazione
        '
        Me.DataTransazione.AcceptsReturn = True
        Me.DataTransazione.BackColor = System.Drawing.Color.White
        Me.DataTransazione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataTransazione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataTransazione.Location = New System.Drawing.Point(104, 20)
        Me.DataTransazione.Margin = New System.Windows.Forms.Padding(4)
        Me.DataTransazione.MaxLength = 0
        Me.DataTransazione.Name = "DataTransazione"
        Me.DataTransazione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataTransazione.Size = New System.Drawing.Size(85, 20)
        Me.DataTransazione.TabIndex = 0
        '
        'DescrizionePagamento
        '
        Me.DescrizionePagamento.AcceptsReturn = True
        Me.DescrizionePagamento.BackColor = System.Drawing.SystemColors.Window
        Me.DescrizionePagamento.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DescrizionePagamento.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DescrizionePagamento.Location = New System.Drawing.Point(104, 93)
        Me.DescrizionePagamento.Margin = New System.Windows.Forms.Padding(4)
        Me.DescrizionePagamento.MaxLength = 60
        Me.DescrizionePagamento.Name = "DescrizionePagamento"
        Me.DescrizionePagamento.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DescrizionePagamento.Size = New System.Drawing.Size(576, 20)
        Me.DescrizionePagamento.TabIndex = 2
        '
        'DataCombo3
        '
        Me.DataCombo3.FormattingEnabled = True
        Me.DataCombo3.Location = New System.Drawing.Point(104, 66)
        Me.DataCombo3.Margin = New System.Windows.Forms.Padding(4)
        Me.DataCombo3.Name = "DataCombo3"
        Me.DataCombo3.Size = New System.Drawing.Size(433, 21)
        Me.DataCombo3.TabIndex = 1
        '
        'Label26
        '
        Me.Label26.BackColor = System.Drawing.SystemColors.Control
        Me.Label26.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label26.Location = New System.Drawing.Point(11, 45)
        Me.Label26.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label26.Name = "Label26"
        Me.Label26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label26.Size = New System.Drawing.Size(119, 16)
        Me.Label26.TabIndex = 21
        Me.Label26.Text = "Amount"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(11, 68)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(96, 16)
        Me.Label7.TabIndex = 20
        Me.Label7.Text = "Bank"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(11, 23)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(140, 16)
        Me.Label8.TabIndex = 19
        Me.Label8.Text = "Bill Date"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(11, 95)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(119, 16)
        Me.Label5.TabIndex = 18
        Me.Label5.Text = "Description"
        '
        'Command7
        '
        Me.Command7.BackColor = System.Drawing.SystemColors.Control
        Me.Command7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command7.Image = CType(resources.GetObject("Command7.Image"), System.Drawing.Image)
        Me.Command7.Location = New System.Drawing.Point(1168, 748)
        Me.Command7.Margin = New System.Windows.Forms.Padding(4)
        Me.Command7.Name = "Command7"
        Me.Command7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command7.Size = New System.Drawing.Size(172, 60)
        Me.Command7.TabIndex = 13
        Me.Command7.TabStop = False
        Me.Command7.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command7.UseVisualStyleBackColor = False
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.Fatture)
        Me.Frame2.Controls.Add(Me.CCorrente)
        Me.Frame2.Controls.Add(Me.Cab)
        Me.Frame2.Controls.Add(Me.Command5)
        Me.Frame2.Controls.Add(Me.Abi)
        Me.Frame2.Controls.Add(Me.ImportoRiba)
        Me.Frame2.Controls.Add(Me.Datacombo2)
        Me.Frame2.Controls.Add(Me.DataScadenza)
        Me.Frame2.Controls.Add(Me.Saldo1)
        Me.Frame2.Controls.Add(Me.Command1)
        Me.Frame2.Controls.Add(Me.DataGrid2)
        Me.Frame2.Controls.Add(Me.DataCombo1)
        Me.Frame2.Controls.Add(Me.Label9)
        Me.Frame2.Controls.Add(Me.Label4)
        Me.Frame2.Controls.Add(Me.Label3)
        Me.Frame2.Controls.Add(Me.Label2)
        Me.Frame2.Controls.Add(Me.Label1)
        Me.Frame2.Controls.Add(Me.Label11)
        Me.Frame2.Controls.Add(Me.Label12)
        Me.Frame2.Controls.Add(Me.Label37)
        Me.Frame2.Controls.Add(Me.Label16)
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(0, 177)
        Me.Frame2.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(1345, 562)
        Me.Frame2.TabIndex = 11
        Me.Frame2.TabStop = False
        Me.Frame2.Visible = False
        '
        'Fatture
        '
        Me.Fatture.AcceptsReturn = True
        Me.Fatture.BackColor = System.Drawing.Color.White
        Me.Fatture.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Fatture.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Fatture.Location = New System.Drawing.Point(284, 17)
        Me.Fatture.Margin = New System.Windows.Forms.Padding(4)
        Me.Fatture.MaxLength = 0
        Me.Fatture.Name = "Fatture"
        Me.Fatture.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Fatture.Size = New System.Drawing.Size(373, 20)
        Me.Fatture.TabIndex = 4
        '
        'CCorrente
        '
        Me.CCorrente.AcceptsReturn = True
        Me.CCorrente.BackColor = System.Drawing.SystemColors.Window
        Me.CCorrente.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.CCorrente.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CCorrente.Location = New System.Drawing.Point(772, 77)
        Me.CCorrente.Margin = New System.Windows.Forms.Padding(4)
        Me.CCorrente.MaxLength = 0
        Me.CCorrente.Name = "CCorrente"
        Me.CCorrente.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CCorrente.Size = New System.Drawing.Size(160, 20)
        Me.CCorrente.TabIndex = 9
        Me.CCorrente.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Cab
        '
        Me.Cab.AcceptsReturn = True
        Me.Cab.BackColor = System.Drawing.SystemColors.Window
        Me.Cab.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Cab.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Cab.Location = New System.Drawing.Point(707, 77)
        Me.Cab.Margin = New System.Windows.Forms.Padding(4)
        Me.Cab.MaxLength = 0
        Me.Cab.Name = "Cab"
        Me.Cab.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Cab.Size = New System.Drawing.Size(64, 20)
        Me.Cab.TabIndex = 8
        Me.Cab.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Command5
        '
        Me.Command5.BackColor = System.Drawing.SystemColors.Control
        Me.Command5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command5.Image = CType(resources.GetObject("Command5.Image"), System.Drawing.Image)
        Me.Command5.Location = New System.Drawing.Point(1227, 423)
        Me.Command5.Margin = New System.Windows.Forms.Padding(4)
        Me.Command5.Name = "Command5"
        Me.Command5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command5.Size = New System.Drawing.Size(108, 60)
        Me.Command5.TabIndex = 31
        Me.Command5.TabStop = False
        Me.Command5.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command5.UseVisualStyleBackColor = False
        Me.Command5.Visible = False
        '
        'Abi
        '
        Me.Abi.AcceptsReturn = True
        Me.Abi.BackColor = System.Drawing.SystemColors.Window
        Me.Abi.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Abi.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Abi.Location = New System.Drawing.Point(641, 77)
        Me.Abi.Margin = New System.Windows.Forms.Padding(4)
        Me.Abi.MaxLength = 0
        Me.Abi.Name = "Abi"
        Me.Abi.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Abi.Size = New System.Drawing.Size(64, 20)
        Me.Abi.TabIndex = 7
        Me.Abi.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ImportoRiba
        '
        Me.ImportoRiba.AcceptsReturn = True
        Me.ImportoRiba.BackColor = System.Drawing.SystemColors.Window
        Me.ImportoRiba.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ImportoRiba.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ImportoRiba.Location = New System.Drawing.Point(933, 77)
        Me.ImportoRiba.Margin = New System.Windows.Forms.Padding(4)
        Me.ImportoRiba.MaxLength = 0
        Me.ImportoRiba.Name = "ImportoRiba"
        Me.ImportoRiba.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ImportoRiba.Size = New System.Drawing.Size(117, 20)
        Me.ImportoRiba.TabIndex = 10
        Me.ImportoRiba.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Datacombo2
        '
        Me.Datacombo2.AcceptsReturn = True
        Me.Datacombo2.BackColor = System.Drawing.SystemColors.Window
        Me.Datacombo2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Datacombo2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Datacombo2.Location = New System.Drawing.Point(139, 77)
        Me.Datacombo2.Margin = New System.Windows.Forms.Padding(4)
        Me.Datacombo2.MaxLength = 60
        Me.Datacombo2.Name = "Datacombo2"
        Me.Datacombo2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Datacombo2.Size = New System.Drawing.Size(501, 20)
        Me.Datacombo2.TabIndex = 6
        '
        'DataScadenza
        '
        Me.DataScadenza.AcceptsReturn = True
        Me.DataScadenza.BackColor = System.Drawing.Color.White
        Me.DataScadenza.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataScadenza.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataScadenza.Location = New System.Drawing.Point(139, 17)
        Me.DataScadenza.Margin = New System.Windows.Forms.Padding(4)
        Me.DataScadenza.MaxLength = 0
        Me.DataScadenza.Name = "DataScadenza"
        Me.DataScadenza.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataScadenza.Size = New System.Drawing.Size(85, 20)
        Me.DataScadenza.TabIndex = 3
        '
        'Saldo1
        '
        Me.Saldo1.AcceptsReturn = True
        Me.Saldo1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Saldo1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Saldo1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Saldo1.Location = New System.Drawing.Point(1056, 77)
        Me.Saldo1.Margin = New System.Windows.Forms.Padding(4)
        Me.Saldo1.MaxLength = 0
        Me.Saldo1.Name = "Saldo1"
        Me.Saldo1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Saldo1.Size = New System.Drawing.Size(107, 20)
        Me.Saldo1.TabIndex = 24
        Me.Saldo1.TabStop = False
        Me.Saldo1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
        Me.Command1.Location = New System.Drawing.Point(1227, 492)
        Me.Command1.Margin = New System.Windows.Forms.Padding(4)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(108, 60)
        Me.Command1.TabIndex = 15
        Me.Command1.TabStop = False
        Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command1.UseVisualStyleBackColor = False
        '
        'DataGrid2
        '
        Me.DataGrid2.AllowUserToAddRows = False
        Me.DataGrid2.AllowUserToDeleteRows = False
        Me.DataGrid2.AllowUserToOrderColumns = True
        Me.DataGrid2.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGrid2.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DataGrid2.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGrid2.Location = New System.Drawing.Point(11, 108)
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
        Me.DataGrid2.Size = New System.Drawing.Size(1207, 444)
        Me.DataGrid2.StandardTab = True
        Me.DataGrid2.TabIndex = 14
        Me.DataGrid2.TabStop = False
        Me.DataGrid2.VirtualMode = True
        '
        'DataCombo1
        '
        Me.DataCombo1.FormattingEnabled = True
        Me.DataCombo1.Location = New System.Drawing.Point(139, 49)
        Me.DataCombo1.Margin = New System.Windows.Forms.Padding(4)
        Me.DataCombo1.Name = "DataCombo1"
        Me.DataCombo1.Size = New System.Drawing.Size(377, 21)
        Me.DataCombo1.TabIndex = 5
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(232, 20)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(44, 15)
        Me.Label9.TabIndex = 34
        Me.Label9.Text = "Invoice"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(772, 59)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(161, 15)
        Me.Label4.TabIndex = 33
        Me.Label4.Text = "Account Nr."
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(707, 59)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(65, 15)
        Me.Label3.TabIndex = 32
        Me.Label3.Text = "Cab"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(641, 59)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(65, 15)
        Me.Label2.TabIndex = 30
        Me.Label2.Text = "Bank Code"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(11, 52)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(74, 15)
        Me.Label1.TabIndex = 29
        Me.Label1.Text = "Debitor"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(933, 59)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(119, 15)
        Me.Label11.TabIndex = 28
        Me.Label11.Text = "Amount"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label12.Location = New System.Drawing.Point(11, 80)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(96, 15)
        Me.Label12.TabIndex = 27
        Me.Label12.Text = "Bank"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label37
        '
        Me.Label37.BackColor = System.Drawing.SystemColors.Control
        Me.Label37.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label37.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label37.Location = New System.Drawing.Point(11, 20)
        Me.Label37.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label37.Name = "Label37"
        Me.Label37.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label37.Size = New System.Drawing.Size(96, 15)
        Me.Label37.TabIndex = 26
        Me.Label37.Text = "Due Date"
        Me.Label37.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label16.Location = New System.Drawing.Point(1056, 59)
        Me.Label16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label16.Size = New System.Drawing.Size(108, 15)
        Me.Label16.TabIndex = 25
        Me.Label16.Text = "Balance until now"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(715, 49)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(76, 21)
        Me.Label6.TabIndex = 23
        Me.Label6.Text = "Record Nr"
        Me.Label6.Visible = False
        '
        'Label36
        '
        Me.Label36.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label36.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label36.Font = New System.Drawing.Font("Arial Narrow", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.ForeColor = System.Drawing.Color.White
        Me.Label36.Location = New System.Drawing.Point(-187, 0)
        Me.Label36.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label36.Name = "Label36"
        Me.Label36.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label36.Size = New System.Drawing.Size(1717, 26)
        Me.Label36.TabIndex = 12
        Me.Label36.Text = "Edit Bill of Riba"
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Correggi_DistintaRiba
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1344, 812)
        Me.ControlBox = False
        Me.Controls.Add(Me.Command3)
        Me.Controls.Add(Me.N_Pagamento)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.Command7)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label36)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "Correggi_DistintaRiba"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Prireno - Example Office Suite"
        Me.Frame3.ResumeLayout(False)
        Me.Frame3.PerformLayout()
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FolderBrowserDialog1 As FolderBrowserDialog
    Private WithEvents ShowAllLabel As New ToolStripStatusLabel("Show &All")
#End Region
End Class
