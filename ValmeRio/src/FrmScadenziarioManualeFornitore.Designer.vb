<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmScadenziarioManualeFornitore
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
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public WithEvents TotaleRegistrato As System.Windows.Forms.TextBox
	Public WithEvents ImportoPagatoPrecedente As System.Windows.Forms.TextBox
	Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents ResiduoPagato As System.Windows.Forms.TextBox
    Public WithEvents RataNr As System.Windows.Forms.TextBox
	Public WithEvents DataScadenza As System.Windows.Forms.TextBox
	Public WithEvents DataEmissione As System.Windows.Forms.TextBox
	Public WithEvents NrRate As System.Windows.Forms.TextBox
	Public WithEvents DataPagato As System.Windows.Forms.TextBox
	Public WithEvents Descrizione As System.Windows.Forms.TextBox
	Public WithEvents DataCombo1 As System.Windows.Forms.ComboBox
	Public WithEvents Label12 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Frame3 As System.Windows.Forms.GroupBox
	Public WithEvents TotalePagamento As System.Windows.Forms.TextBox
	Public WithEvents ImportoRata As System.Windows.Forms.TextBox
	Public WithEvents ImportoRataPagato As System.Windows.Forms.TextBox
    Public WithEvents DataGrid2 As System.Windows.Forms.DataGridView
    Public WithEvents Frame4 As System.Windows.Forms.GroupBox
	Public WithEvents Scadenze As System.Data.DataTable = New System.Data.DataTable
	Public WithEvents Label11 As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label10 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Label21 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmScadenziarioManualeFornitore))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Command2 = New System.Windows.Forms.Button()
        Me.TotaleRegistrato = New System.Windows.Forms.TextBox()
        Me.ImportoPagatoPrecedente = New System.Windows.Forms.TextBox()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.ResiduoPagato = New System.Windows.Forms.TextBox()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.RataNr = New System.Windows.Forms.TextBox()
        Me.DataScadenza = New System.Windows.Forms.TextBox()
        Me.DataEmissione = New System.Windows.Forms.TextBox()
        Me.NrRate = New System.Windows.Forms.TextBox()
        Me.DataPagato = New System.Windows.Forms.TextBox()
        Me.Descrizione = New System.Windows.Forms.TextBox()
        Me.DataCombo1 = New System.Windows.Forms.ComboBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TotalePagamento = New System.Windows.Forms.TextBox()
        Me.ImportoRata = New System.Windows.Forms.TextBox()
        Me.ImportoRataPagato = New System.Windows.Forms.TextBox()
        Me.Frame4 = New System.Windows.Forms.GroupBox()
        Me.DataGrid2 = New System.Windows.Forms.DataGridView()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Frame3.SuspendLayout()
        Me.Frame4.SuspendLayout()
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
        Me.Command2.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command2.Location = New System.Drawing.Point(704, 119)
        Me.Command2.Margin = New System.Windows.Forms.Padding(4)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(151, 80)
        Me.Command2.TabIndex = 14
        Me.Command2.Text = "Automatic"
        Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.ToolTip1.SetToolTip(Me.Command2, "Chiude le fatture in ordine di data di emissione e scadenza")
        Me.Command2.UseVisualStyleBackColor = False
        '
        'TotaleRegistrato
        '
        Me.TotaleRegistrato.AcceptsReturn = True
        Me.TotaleRegistrato.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TotaleRegistrato.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TotaleRegistrato.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TotaleRegistrato.Location = New System.Drawing.Point(1067, 63)
        Me.TotaleRegistrato.Margin = New System.Windows.Forms.Padding(4)
        Me.TotaleRegistrato.MaxLength = 0
        Me.TotaleRegistrato.Name = "TotaleRegistrato"
        Me.TotaleRegistrato.ReadOnly = True
        Me.TotaleRegistrato.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TotaleRegistrato.Size = New System.Drawing.Size(107, 20)
        Me.TotaleRegistrato.TabIndex = 27
        Me.TotaleRegistrato.TabStop = False
        Me.TotaleRegistrato.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ImportoPagatoPrecedente
        '
        Me.ImportoPagatoPrecedente.AcceptsReturn = True
        Me.ImportoPagatoPrecedente.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ImportoPagatoPrecedente.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ImportoPagatoPrecedente.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ImportoPagatoPrecedente.Location = New System.Drawing.Point(1067, 133)
        Me.ImportoPagatoPrecedente.Margin = New System.Windows.Forms.Padding(4)
        Me.ImportoPagatoPrecedente.MaxLength = 0
        Me.ImportoPagatoPrecedente.Name = "ImportoPagatoPrecedente"
        Me.ImportoPagatoPrecedente.ReadOnly = True
        Me.ImportoPagatoPrecedente.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ImportoPagatoPrecedente.Size = New System.Drawing.Size(107, 20)
        Me.ImportoPagatoPrecedente.TabIndex = 25
        Me.ImportoPagatoPrecedente.TabStop = False
        Me.ImportoPagatoPrecedente.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ImportoPagatoPrecedente.Visible = False
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
        Me.Command1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command1.Location = New System.Drawing.Point(704, 49)
        Me.Command1.Margin = New System.Windows.Forms.Padding(4)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(151, 70)
        Me.Command1.TabIndex = 13
        Me.Command1.Text = "Reset rate"
        Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command1.UseVisualStyleBackColor = False
        '
        'ResiduoPagato
        '
        Me.ResiduoPagato.AcceptsReturn = True
        Me.ResiduoPagato.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ResiduoPagato.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ResiduoPagato.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ResiduoPagato.Location = New System.Drawing.Point(1067, 86)
        Me.ResiduoPagato.Margin = New System.Windows.Forms.Padding(4)
        Me.ResiduoPagato.MaxLength = 0
        Me.ResiduoPagato.Name = "ResiduoPagato"
        Me.ResiduoPagato.ReadOnly = True
        Me.ResiduoPagato.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ResiduoPagato.Size = New System.Drawing.Size(107, 20)
        Me.ResiduoPagato.TabIndex = 11
        Me.ResiduoPagato.TabStop = False
        Me.ResiduoPagato.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.RataNr)
        Me.Frame3.Controls.Add(Me.DataScadenza)
        Me.Frame3.Controls.Add(Me.DataEmissione)
        Me.Frame3.Controls.Add(Me.NrRate)
        Me.Frame3.Controls.Add(Me.DataPagato)
        Me.Frame3.Controls.Add(Me.Descrizione)
        Me.Frame3.Controls.Add(Me.DataCombo1)
        Me.Frame3.Controls.Add(Me.Label12)
        Me.Frame3.Controls.Add(Me.Label6)
        Me.Frame3.Controls.Add(Me.Label5)
        Me.Frame3.Controls.Add(Me.Label2)
        Me.Frame3.Controls.Add(Me.Label9)
        Me.Frame3.Controls.Add(Me.Label1)
        Me.Frame3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Frame3.Location = New System.Drawing.Point(11, 39)
        Me.Frame3.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(684, 159)
        Me.Frame3.TabIndex = 9
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "Payment"
        '
        'RataNr
        '
        Me.RataNr.AcceptsReturn = True
        Me.RataNr.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.RataNr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RataNr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RataNr.Location = New System.Drawing.Point(139, 92)
        Me.RataNr.Margin = New System.Windows.Forms.Padding(4)
        Me.RataNr.MaxLength = 0
        Me.RataNr.Name = "RataNr"
        Me.RataNr.ReadOnly = True
        Me.RataNr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RataNr.Size = New System.Drawing.Size(43, 20)
        Me.RataNr.TabIndex = 20
        Me.RataNr.TabStop = False
        Me.RataNr.Text = "1"
        Me.RataNr.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DataScadenza
        '
        Me.DataScadenza.AcceptsReturn = True
        Me.DataScadenza.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataScadenza.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataScadenza.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataScadenza.Location = New System.Drawing.Point(478, 69)
        Me.DataScadenza.Margin = New System.Windows.Forms.Padding(4)
        Me.DataScadenza.MaxLength = 0
        Me.DataScadenza.Name = "DataScadenza"
        Me.DataScadenza.ReadOnly = True
        Me.DataScadenza.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataScadenza.Size = New System.Drawing.Size(85, 20)
        Me.DataScadenza.TabIndex = 19
        Me.DataScadenza.TabStop = False
        '
        'DataEmissione
        '
        Me.DataEmissione.AcceptsReturn = True
        Me.DataEmissione.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataEmissione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataEmissione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataEmissione.Location = New System.Drawing.Point(312, 69)
        Me.DataEmissione.Margin = New System.Windows.Forms.Padding(4)
        Me.DataEmissione.MaxLength = 0
        Me.DataEmissione.Name = "DataEmissione"
        Me.DataEmissione.ReadOnly = True
        Me.DataEmissione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataEmissione.Size = New System.Drawing.Size(85, 20)
        Me.DataEmissione.TabIndex = 18
        Me.DataEmissione.TabStop = False
        '
        'NrRate
        '
        Me.NrRate.AcceptsReturn = True
        Me.NrRate.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.NrRate.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NrRate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NrRate.Location = New System.Drawing.Point(213, 92)
        Me.NrRate.Margin = New System.Windows.Forms.Padding(4)
        Me.NrRate.MaxLength = 0
        Me.NrRate.Name = "NrRate"
        Me.NrRate.ReadOnly = True
        Me.NrRate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NrRate.Size = New System.Drawing.Size(43, 20)
        Me.NrRate.TabIndex = 17
        Me.NrRate.TabStop = False
        Me.NrRate.Text = "1"
        Me.NrRate.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DataPagato
        '
        Me.DataPagato.AcceptsReturn = True
        Me.DataPagato.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataPagato.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataPagato.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataPagato.Location = New System.Drawing.Point(139, 69)
        Me.DataPagato.Margin = New System.Windows.Forms.Padding(4)
        Me.DataPagato.MaxLength = 0
        Me.DataPagato.Name = "DataPagato"
        Me.DataPagato.ReadOnly = True
        Me.DataPagato.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataPagato.Size = New System.Drawing.Size(85, 20)
        Me.DataPagato.TabIndex = 16
        Me.DataPagato.TabStop = False
        '
        'Descrizione
        '
        Me.Descrizione.AcceptsReturn = True
        Me.Descrizione.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Descrizione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Descrizione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Descrizione.Location = New System.Drawing.Point(139, 46)
        Me.Descrizione.Margin = New System.Windows.Forms.Padding(4)
        Me.Descrizione.MaxLength = 0
        Me.Descrizione.Name = "Descrizione"
        Me.Descrizione.ReadOnly = True
        Me.Descrizione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Descrizione.Size = New System.Drawing.Size(427, 20)
        Me.Descrizione.TabIndex = 15
        Me.Descrizione.TabStop = False
        '
        'DataCombo1
        '
        Me.DataCombo1.FormattingEnabled = True
        Me.DataCombo1.Location = New System.Drawing.Point(139, 19)
        Me.DataCombo1.Margin = New System.Windows.Forms.Padding(4)
        Me.DataCombo1.Name = "DataCombo1"
        Me.DataCombo1.Size = New System.Drawing.Size(385, 21)
        Me.DataCombo1.TabIndex = 10
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label12.Location = New System.Drawing.Point(11, 70)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(129, 21)
        Me.Label12.TabIndex = 30
        Me.Label12.Text = "Payment Date"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(11, 92)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(65, 21)
        Me.Label6.TabIndex = 29
        Me.Label6.Text = "Inst. nr."
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(397, 69)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(81, 21)
        Me.Label5.TabIndex = 24
        Me.Label5.Text = "Due Date"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(224, 69)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(88, 21)
        Me.Label2.TabIndex = 23
        Me.Label2.Text = "Date of Issue"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(186, 92)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(23, 21)
        Me.Label9.TabIndex = 22
        Me.Label9.Text = "Of"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(11, 47)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(97, 21)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "Description"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TotalePagamento
        '
        Me.TotalePagamento.AcceptsReturn = True
        Me.TotalePagamento.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TotalePagamento.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TotalePagamento.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TotalePagamento.Location = New System.Drawing.Point(1067, 39)
        Me.TotalePagamento.Margin = New System.Windows.Forms.Padding(4)
        Me.TotalePagamento.MaxLength = 0
        Me.TotalePagamento.Name = "TotalePagamento"
        Me.TotalePagamento.ReadOnly = True
        Me.TotalePagamento.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TotalePagamento.Size = New System.Drawing.Size(107, 20)
        Me.TotalePagamento.TabIndex = 7
        Me.TotalePagamento.TabStop = False
        Me.TotalePagamento.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ImportoRata
        '
        Me.ImportoRata.AcceptsReturn = True
        Me.ImportoRata.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ImportoRata.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ImportoRata.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ImportoRata.Location = New System.Drawing.Point(1067, 110)
        Me.ImportoRata.Margin = New System.Windows.Forms.Padding(4)
        Me.ImportoRata.MaxLength = 0
        Me.ImportoRata.Name = "ImportoRata"
        Me.ImportoRata.ReadOnly = True
        Me.ImportoRata.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ImportoRata.Size = New System.Drawing.Size(107, 20)
        Me.ImportoRata.TabIndex = 4
        Me.ImportoRata.TabStop = False
        Me.ImportoRata.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ImportoRataPagato
        '
        Me.ImportoRataPagato.AcceptsReturn = True
        Me.ImportoRataPagato.BackColor = System.Drawing.Color.White
        Me.ImportoRataPagato.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ImportoRataPagato.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ImportoRataPagato.Location = New System.Drawing.Point(1045, 176)
        Me.ImportoRataPagato.Margin = New System.Windows.Forms.Padding(4)
        Me.ImportoRataPagato.MaxLength = 0
        Me.ImportoRataPagato.Name = "ImportoRataPagato"
        Me.ImportoRataPagato.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ImportoRataPagato.Size = New System.Drawing.Size(128, 20)
        Me.ImportoRataPagato.TabIndex = 3
        Me.ImportoRataPagato.TabStop = False
        Me.ImportoRataPagato.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Frame4
        '
        Me.Frame4.BackColor = System.Drawing.SystemColors.Control
        Me.Frame4.Controls.Add(Me.DataGrid2)
        Me.Frame4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame4.Location = New System.Drawing.Point(11, 207)
        Me.Frame4.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame4.Size = New System.Drawing.Size(1164, 494)
        Me.Frame4.TabIndex = 1
        Me.Frame4.TabStop = False
        '
        'DataGrid2
        '
        Me.DataGrid2.AllowUserToAddRows = False
        Me.DataGrid2.AllowUserToDeleteRows = False
        Me.DataGrid2.AllowUserToOrderColumns = True
        Me.DataGrid2.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGrid2.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DataGrid2.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGrid2.Location = New System.Drawing.Point(11, 20)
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
        Me.DataGrid2.Size = New System.Drawing.Size(1143, 464)
        Me.DataGrid2.StandardTab = True
        Me.DataGrid2.TabIndex = 2
        Me.DataGrid2.TabStop = False
        Me.DataGrid2.VirtualMode = True
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(875, 64)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(184, 21)
        Me.Label11.TabIndex = 28
        Me.Label11.Text = "Amount Entered"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(875, 134)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(184, 21)
        Me.Label7.TabIndex = 26
        Me.Label7.Text = "Previous Installments Amount"
        Me.Label7.Visible = False
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(875, 87)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(184, 21)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Residual payment"
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(875, 41)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(184, 21)
        Me.Label10.TabIndex = 8
        Me.Label10.Text = "Payed Amount"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(875, 111)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(184, 21)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "Amount for Installment"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(875, 177)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(161, 21)
        Me.Label8.TabIndex = 5
        Me.Label8.Text = "Installment  amount"
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(0, 0)
        Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(1185, 31)
        Me.Label21.TabIndex = 0
        Me.Label21.Text = "Timetable Deb/Credits"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FrmScadenziarioManualeFornitore
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1183, 713)
        Me.ControlBox = False
        Me.Controls.Add(Me.TotaleRegistrato)
        Me.Controls.Add(Me.ImportoPagatoPrecedente)
        Me.Controls.Add(Me.Command2)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.ResiduoPagato)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.TotalePagamento)
        Me.Controls.Add(Me.ImportoRata)
        Me.Controls.Add(Me.ImportoRataPagato)
        Me.Controls.Add(Me.Frame4)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label21)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 4)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "FrmScadenziarioManualeFornitore"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Frame3.ResumeLayout(False)
        Me.Frame3.PerformLayout()
        Me.Frame4.ResumeLayout(False)
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
