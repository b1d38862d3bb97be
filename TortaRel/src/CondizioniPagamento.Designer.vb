<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class CondizioniPagamento
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()>
    Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()>
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
	Public WithEvents RataAnticipo As System.Windows.Forms.TextBox
	Public WithEvents Scadenza1 As System.Windows.Forms.TextBox
	Public WithEvents Scadenza12 As System.Windows.Forms.TextBox
	Public WithEvents Scadenza11 As System.Windows.Forms.TextBox
	Public WithEvents Scadenza10 As System.Windows.Forms.TextBox
	Public WithEvents Scadenza9 As System.Windows.Forms.TextBox
	Public WithEvents Scadenza8 As System.Windows.Forms.TextBox
	Public WithEvents Scadenza7 As System.Windows.Forms.TextBox
	Public WithEvents Scadenza6 As System.Windows.Forms.TextBox
	Public WithEvents Scadenza5 As System.Windows.Forms.TextBox
	Public WithEvents Scadenza4 As System.Windows.Forms.TextBox
	Public WithEvents Scadenza3 As System.Windows.Forms.TextBox
	Public WithEvents Scadenza2 As System.Windows.Forms.TextBox
	Public WithEvents Descrizione As System.Windows.Forms.TextBox
	Public WithEvents IDPagamento As System.Windows.Forms.TextBox
	Public WithEvents NRrate As System.Windows.Forms.TextBox
	Public WithEvents Chiudi As System.Windows.Forms.Button
    Public WithEvents CPAdo As New DataTable
    Public WithEvents IDDecorrenza As System.Windows.Forms.ComboBox
	Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
	Public WithEvents IdTipoRimessa As System.Windows.Forms.ComboBox
    Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label21 As System.Windows.Forms.Label
	Public WithEvents IDDecorrenzaEtichetta As System.Windows.Forms.Label
	Public WithEvents Scadenza1Etichetta As System.Windows.Forms.Label
	Public WithEvents NRrateEtichetta As System.Windows.Forms.Label
	Public WithEvents DescrizioneEtichetta As System.Windows.Forms.Label
	Public WithEvents Etichetta43 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CondizioniPagamento))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.RataAnticipo = New System.Windows.Forms.TextBox()
		Me.Scadenza1 = New System.Windows.Forms.TextBox()
		Me.Scadenza12 = New System.Windows.Forms.TextBox()
		Me.Scadenza11 = New System.Windows.Forms.TextBox()
		Me.Scadenza10 = New System.Windows.Forms.TextBox()
		Me.Scadenza9 = New System.Windows.Forms.TextBox()
		Me.Scadenza8 = New System.Windows.Forms.TextBox()
		Me.Scadenza7 = New System.Windows.Forms.TextBox()
		Me.Scadenza6 = New System.Windows.Forms.TextBox()
		Me.Scadenza5 = New System.Windows.Forms.TextBox()
		Me.Scadenza4 = New System.Windows.Forms.TextBox()
		Me.Scadenza3 = New System.Windows.Forms.TextBox()
		Me.Scadenza2 = New System.Windows.Forms.TextBox()
		Me.Descrizione = New System.Windows.Forms.TextBox()
		Me.IDPagamento = New System.Windows.Forms.TextBox()
		Me.NRrate = New System.Windows.Forms.TextBox()
		Me.Chiudi = New System.Windows.Forms.Button()
		Me.IDDecorrenza = New System.Windows.Forms.ComboBox()
		Me.DataGrid1 = New System.Windows.Forms.DataGridView()
		Me.IdTipoRimessa = New System.Windows.Forms.ComboBox()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Label21 = New System.Windows.Forms.Label()
		Me.IDDecorrenzaEtichetta = New System.Windows.Forms.Label()
		Me.Scadenza1Etichetta = New System.Windows.Forms.Label()
		Me.NRrateEtichetta = New System.Windows.Forms.Label()
		Me.DescrizioneEtichetta = New System.Windows.Forms.Label()
		Me.Etichetta43 = New System.Windows.Forms.Label()
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		Me.RataAnticipo.AcceptsReturn = True
		Me.RataAnticipo.BackColor = System.Drawing.SystemColors.Window
		Me.RataAnticipo.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.RataAnticipo.ForeColor = System.Drawing.SystemColors.WindowText
		Me.RataAnticipo.Location = New System.Drawing.Point(178, 67)
		Me.RataAnticipo.Margin = New System.Windows.Forms.Padding(4)
		Me.RataAnticipo.MaxLength = 0
		Me.RataAnticipo.Name = "RataAnticipo"
		Me.RataAnticipo.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.RataAnticipo.Size = New System.Drawing.Size(79, 20)
		Me.RataAnticipo.TabIndex = 16
		Me.RataAnticipo.TabStop = False
		Me.RataAnticipo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.Scadenza1.AcceptsReturn = True
		Me.Scadenza1.BackColor = System.Drawing.SystemColors.Window
		Me.Scadenza1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Scadenza1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Scadenza1.Location = New System.Drawing.Point(178, 93)
		Me.Scadenza1.Margin = New System.Windows.Forms.Padding(4)
		Me.Scadenza1.MaxLength = 3
		Me.Scadenza1.Name = "Scadenza1"
		Me.Scadenza1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Scadenza1.Size = New System.Drawing.Size(36, 20)
		Me.Scadenza1.TabIndex = 15
		Me.Scadenza1.TabStop = False
		Me.Scadenza12.AcceptsReturn = True
		Me.Scadenza12.BackColor = System.Drawing.SystemColors.Window
		Me.Scadenza12.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Scadenza12.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Scadenza12.Location = New System.Drawing.Point(586, 93)
		Me.Scadenza12.Margin = New System.Windows.Forms.Padding(4)
		Me.Scadenza12.MaxLength = 0
		Me.Scadenza12.Name = "Scadenza12"
		Me.Scadenza12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Scadenza12.Size = New System.Drawing.Size(36, 20)
		Me.Scadenza12.TabIndex = 14
		Me.Scadenza12.TabStop = False
		Me.Scadenza11.AcceptsReturn = True
		Me.Scadenza11.BackColor = System.Drawing.SystemColors.Window
		Me.Scadenza11.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Scadenza11.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Scadenza11.Location = New System.Drawing.Point(548, 93)
		Me.Scadenza11.Margin = New System.Windows.Forms.Padding(4)
		Me.Scadenza11.MaxLength = 0
		Me.Scadenza11.Name = "Scadenza11"
		Me.Scadenza11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Scadenza11.Size = New System.Drawing.Size(36, 20)
		Me.Scadenza11.TabIndex = 13
		Me.Scadenza11.TabStop = False
		Me.Scadenza10.AcceptsReturn = True
		Me.Scadenza10.BackColor = System.Drawing.SystemColors.Window
		Me.Scadenza10.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Scadenza10.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Scadenza10.Location = New System.Drawing.Point(511, 93)
		Me.Scadenza10.Margin = New System.Windows.Forms.Padding(4)
		Me.Scadenza10.MaxLength = 0
		Me.Scadenza10.Name = "Scadenza10"
		Me.Scadenza10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Scadenza10.Size = New System.Drawing.Size(36, 20)
		Me.Scadenza10.TabIndex = 12
		Me.Scadenza10.TabStop = False
		Me.Scadenza9.AcceptsReturn = True
		Me.Scadenza9.BackColor = System.Drawing.SystemColors.Window
		Me.Scadenza9.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Scadenza9.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Scadenza9.Location = New System.Drawing.Point(474, 93)
		Me.Scadenza9.Margin = New System.Windows.Forms.Padding(4)
		Me.Scadenza9.MaxLength = 0
		Me.Scadenza9.Name = "Scadenza9"
		Me.Scadenza9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Scadenza9.Size = New System.Drawing.Size(36, 20)
		Me.Scadenza9.TabIndex = 11
		Me.Scadenza9.TabStop = False
		Me.Scadenza8.AcceptsReturn = True
		Me.Scadenza8.BackColor = System.Drawing.SystemColors.Window
		Me.Scadenza8.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Scadenza8.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Scadenza8.Location = New System.Drawing.Point(437, 93)
		Me.Scadenza8.Margin = New System.Windows.Forms.Padding(4)
		Me.Scadenza8.MaxLength = 0
		Me.Scadenza8.Name = "Scadenza8"
		Me.Scadenza8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Scadenza8.Size = New System.Drawing.Size(36, 20)
		Me.Scadenza8.TabIndex = 10
		Me.Scadenza8.TabStop = False
		Me.Scadenza7.AcceptsReturn = True
		Me.Scadenza7.BackColor = System.Drawing.SystemColors.Window
		Me.Scadenza7.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Scadenza7.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Scadenza7.Location = New System.Drawing.Point(400, 93)
		Me.Scadenza7.Margin = New System.Windows.Forms.Padding(4)
		Me.Scadenza7.MaxLength = 0
		Me.Scadenza7.Name = "Scadenza7"
		Me.Scadenza7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Scadenza7.Size = New System.Drawing.Size(36, 20)
		Me.Scadenza7.TabIndex = 9
		Me.Scadenza7.TabStop = False
		Me.Scadenza6.AcceptsReturn = True
		Me.Scadenza6.BackColor = System.Drawing.SystemColors.Window
		Me.Scadenza6.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Scadenza6.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Scadenza6.Location = New System.Drawing.Point(363, 93)
		Me.Scadenza6.Margin = New System.Windows.Forms.Padding(4)
		Me.Scadenza6.MaxLength = 0
		Me.Scadenza6.Name = "Scadenza6"
		Me.Scadenza6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Scadenza6.Size = New System.Drawing.Size(36, 20)
		Me.Scadenza6.TabIndex = 8
		Me.Scadenza6.TabStop = False
		Me.Scadenza5.AcceptsReturn = True
		Me.Scadenza5.BackColor = System.Drawing.SystemColors.Window
		Me.Scadenza5.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Scadenza5.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Scadenza5.Location = New System.Drawing.Point(326, 93)
		Me.Scadenza5.Margin = New System.Windows.Forms.Padding(4)
		Me.Scadenza5.MaxLength = 0
		Me.Scadenza5.Name = "Scadenza5"
		Me.Scadenza5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Scadenza5.Size = New System.Drawing.Size(36, 20)
		Me.Scadenza5.TabIndex = 7
		Me.Scadenza5.TabStop = False
		Me.Scadenza4.AcceptsReturn = True
		Me.Scadenza4.BackColor = System.Drawing.SystemColors.Window
		Me.Scadenza4.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Scadenza4.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Scadenza4.Location = New System.Drawing.Point(289, 93)
		Me.Scadenza4.Margin = New System.Windows.Forms.Padding(4)
		Me.Scadenza4.MaxLength = 0
		Me.Scadenza4.Name = "Scadenza4"
		Me.Scadenza4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Scadenza4.Size = New System.Drawing.Size(36, 20)
		Me.Scadenza4.TabIndex = 6
		Me.Scadenza4.TabStop = False
		Me.Scadenza3.AcceptsReturn = True
		Me.Scadenza3.BackColor = System.Drawing.SystemColors.Window
		Me.Scadenza3.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Scadenza3.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Scadenza3.Location = New System.Drawing.Point(252, 93)
		Me.Scadenza3.Margin = New System.Windows.Forms.Padding(4)
		Me.Scadenza3.MaxLength = 0
		Me.Scadenza3.Name = "Scadenza3"
		Me.Scadenza3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Scadenza3.Size = New System.Drawing.Size(36, 20)
		Me.Scadenza3.TabIndex = 5
		Me.Scadenza3.TabStop = False
		Me.Scadenza2.AcceptsReturn = True
		Me.Scadenza2.BackColor = System.Drawing.SystemColors.Window
		Me.Scadenza2.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Scadenza2.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Scadenza2.Location = New System.Drawing.Point(215, 93)
		Me.Scadenza2.Margin = New System.Windows.Forms.Padding(4)
		Me.Scadenza2.MaxLength = 0
		Me.Scadenza2.Name = "Scadenza2"
		Me.Scadenza2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Scadenza2.Size = New System.Drawing.Size(36, 20)
		Me.Scadenza2.TabIndex = 4
		Me.Scadenza2.TabStop = False
		Me.Descrizione.AcceptsReturn = True
		Me.Descrizione.BackColor = System.Drawing.SystemColors.Window
		Me.Descrizione.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Descrizione.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Descrizione.Location = New System.Drawing.Point(7, 163)
		Me.Descrizione.Margin = New System.Windows.Forms.Padding(4)
		Me.Descrizione.MaxLength = 50
		Me.Descrizione.Name = "Descrizione"
		Me.Descrizione.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Descrizione.Size = New System.Drawing.Size(615, 20)
		Me.Descrizione.TabIndex = 3
		Me.Descrizione.TabStop = False
		Me.IDPagamento.AcceptsReturn = True
		Me.IDPagamento.BackColor = System.Drawing.Color.Red
		Me.IDPagamento.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.IDPagamento.ForeColor = System.Drawing.SystemColors.WindowText
		Me.IDPagamento.Location = New System.Drawing.Point(0, 0)
		Me.IDPagamento.Margin = New System.Windows.Forms.Padding(4)
		Me.IDPagamento.MaxLength = 0
		Me.IDPagamento.Name = "IDPagamento"
		Me.IDPagamento.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.IDPagamento.Size = New System.Drawing.Size(151, 20)
		Me.IDPagamento.TabIndex = 2
		Me.IDPagamento.TabStop = False
		Me.IDPagamento.Visible = False
		Me.NRrate.AcceptsReturn = True
		Me.NRrate.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.NRrate.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.NRrate.ForeColor = System.Drawing.SystemColors.WindowText
		Me.NRrate.Location = New System.Drawing.Point(258, 122)
		Me.NRrate.Margin = New System.Windows.Forms.Padding(4)
		Me.NRrate.MaxLength = 0
		Me.NRrate.Name = "NRrate"
		Me.NRrate.ReadOnly = True
		Me.NRrate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.NRrate.Size = New System.Drawing.Size(91, 20)
		Me.NRrate.TabIndex = 1
		Me.NRrate.TabStop = False
		Me.Chiudi.BackColor = System.Drawing.SystemColors.Control
		Me.Chiudi.Cursor = System.Windows.Forms.Cursors.Default
		Me.Chiudi.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Chiudi.Image = CType(resources.GetObject("Chiudi.Image"), System.Drawing.Image)
		Me.Chiudi.Location = New System.Drawing.Point(433, 521)
		Me.Chiudi.Margin = New System.Windows.Forms.Padding(4)
		Me.Chiudi.Name = "Chiudi"
		Me.Chiudi.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Chiudi.Size = New System.Drawing.Size(189, 71)
		Me.Chiudi.TabIndex = 0
		Me.Chiudi.TabStop = False
		Me.Chiudi.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Chiudi.UseVisualStyleBackColor = False
		Me.IDDecorrenza.FormattingEnabled = True
		Me.IDDecorrenza.Location = New System.Drawing.Point(258, 33)
		Me.IDDecorrenza.Margin = New System.Windows.Forms.Padding(4)
		Me.IDDecorrenza.Name = "IDDecorrenza"
		Me.IDDecorrenza.Size = New System.Drawing.Size(364, 21)
		Me.IDDecorrenza.TabIndex = 17
		Me.DataGrid1.AllowUserToAddRows = False
		Me.DataGrid1.AllowUserToDeleteRows = False
		Me.DataGrid1.AllowUserToOrderColumns = True
		Me.DataGrid1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.DataGrid1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
		Me.DataGrid1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
		Me.DataGrid1.Location = New System.Drawing.Point(7, 193)
		Me.DataGrid1.Margin = New System.Windows.Forms.Padding(4)
		Me.DataGrid1.Name = "DataGrid1"
		Me.DataGrid1.ReadOnly = True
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
		Me.DataGrid1.Size = New System.Drawing.Size(615, 320)
		Me.DataGrid1.StandardTab = True
		Me.DataGrid1.TabIndex = 18
		Me.DataGrid1.TabStop = False
		Me.DataGrid1.VirtualMode = True
		Me.IdTipoRimessa.FormattingEnabled = True
		Me.IdTipoRimessa.Location = New System.Drawing.Point(493, 121)
		Me.IdTipoRimessa.Margin = New System.Windows.Forms.Padding(4)
		Me.IdTipoRimessa.Name = "IdTipoRimessa"
		Me.IdTipoRimessa.Size = New System.Drawing.Size(129, 21)
		Me.IdTipoRimessa.TabIndex = 19
		Me.Label1.AutoSize = True
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label1.Location = New System.Drawing.Point(7, 67)
		Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(80, 13)
		Me.Label1.TabIndex = 27
		Me.Label1.Text = "Rata Anticipata"
		Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label21.ForeColor = System.Drawing.Color.White
		Me.Label21.Location = New System.Drawing.Point(-342, 0)
		Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label21.Name = "Label21"
		Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label21.Size = New System.Drawing.Size(1313, 28)
		Me.Label21.TabIndex = 26
		Me.Label21.Text = "Condizioni di pagamento"
		Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.IDDecorrenzaEtichetta.AutoSize = True
		Me.IDDecorrenzaEtichetta.BackColor = System.Drawing.SystemColors.Control
		Me.IDDecorrenzaEtichetta.Cursor = System.Windows.Forms.Cursors.Default
		Me.IDDecorrenzaEtichetta.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.IDDecorrenzaEtichetta.Location = New System.Drawing.Point(7, 35)
		Me.IDDecorrenzaEtichetta.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.IDDecorrenzaEtichetta.Name = "IDDecorrenzaEtichetta"
		Me.IDDecorrenzaEtichetta.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.IDDecorrenzaEtichetta.Size = New System.Drawing.Size(182, 13)
		Me.IDDecorrenzaEtichetta.TabIndex = 25
		Me.IDDecorrenzaEtichetta.Text = "Decorrenza - Dbl Click per modificare"
		Me.IDDecorrenzaEtichetta.TextAlign = System.Drawing.ContentAlignment.BottomLeft
		Me.Scadenza1Etichetta.AutoSize = True
		Me.Scadenza1Etichetta.BackColor = System.Drawing.SystemColors.Control
		Me.Scadenza1Etichetta.Cursor = System.Windows.Forms.Cursors.Default
		Me.Scadenza1Etichetta.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Scadenza1Etichetta.Location = New System.Drawing.Point(7, 96)
		Me.Scadenza1Etichetta.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Scadenza1Etichetta.Name = "Scadenza1Etichetta"
		Me.Scadenza1Etichetta.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Scadenza1Etichetta.Size = New System.Drawing.Size(55, 13)
		Me.Scadenza1Etichetta.TabIndex = 24
		Me.Scadenza1Etichetta.Text = "Scadenze"
		Me.Scadenza1Etichetta.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		Me.NRrateEtichetta.AutoSize = True
		Me.NRrateEtichetta.BackColor = System.Drawing.SystemColors.Control
		Me.NRrateEtichetta.Cursor = System.Windows.Forms.Cursors.Default
		Me.NRrateEtichetta.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.NRrateEtichetta.Location = New System.Drawing.Point(7, 125)
		Me.NRrateEtichetta.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.NRrateEtichetta.Name = "NRrateEtichetta"
		Me.NRrateEtichetta.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.NRrateEtichetta.Size = New System.Drawing.Size(65, 13)
		Me.NRrateEtichetta.TabIndex = 23
		Me.NRrateEtichetta.Text = "Numero rate"
		Me.DescrizioneEtichetta.AutoSize = True
		Me.DescrizioneEtichetta.BackColor = System.Drawing.SystemColors.Control
		Me.DescrizioneEtichetta.Cursor = System.Windows.Forms.Cursors.Default
		Me.DescrizioneEtichetta.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.DescrizioneEtichetta.Location = New System.Drawing.Point(7, 142)
		Me.DescrizioneEtichetta.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.DescrizioneEtichetta.Name = "DescrizioneEtichetta"
		Me.DescrizioneEtichetta.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DescrizioneEtichetta.Size = New System.Drawing.Size(62, 13)
		Me.DescrizioneEtichetta.TabIndex = 22
		Me.DescrizioneEtichetta.Text = "Descrizione"
		Me.Etichetta43.AutoSize = True
		Me.Etichetta43.BackColor = System.Drawing.SystemColors.Control
		Me.Etichetta43.Cursor = System.Windows.Forms.Cursors.Default
		Me.Etichetta43.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Etichetta43.Location = New System.Drawing.Point(396, 125)
		Me.Etichetta43.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Etichetta43.Name = "Etichetta43"
		Me.Etichetta43.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Etichetta43.Size = New System.Drawing.Size(66, 13)
		Me.Etichetta43.TabIndex = 21
		Me.Etichetta43.Text = "Tipo rimessa"
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(628, 597)
		Me.Controls.Add(Me.RataAnticipo)
		Me.Controls.Add(Me.Scadenza1)
		Me.Controls.Add(Me.Scadenza12)
		Me.Controls.Add(Me.Scadenza11)
		Me.Controls.Add(Me.Scadenza10)
		Me.Controls.Add(Me.Scadenza9)
		Me.Controls.Add(Me.Scadenza8)
		Me.Controls.Add(Me.Scadenza7)
		Me.Controls.Add(Me.Scadenza6)
		Me.Controls.Add(Me.Scadenza5)
		Me.Controls.Add(Me.Scadenza4)
		Me.Controls.Add(Me.Scadenza3)
		Me.Controls.Add(Me.Scadenza2)
		Me.Controls.Add(Me.Descrizione)
		Me.Controls.Add(Me.IDPagamento)
		Me.Controls.Add(Me.NRrate)
		Me.Controls.Add(Me.Chiudi)
		Me.Controls.Add(Me.IDDecorrenza)
		Me.Controls.Add(Me.DataGrid1)
		Me.Controls.Add(Me.IdTipoRimessa)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.Label21)
		Me.Controls.Add(Me.IDDecorrenzaEtichetta)
		Me.Controls.Add(Me.Scadenza1Etichetta)
		Me.Controls.Add(Me.NRrateEtichetta)
		Me.Controls.Add(Me.DescrizioneEtichetta)
		Me.Controls.Add(Me.Etichetta43)
		Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.KeyPreview = True
		Me.Location = New System.Drawing.Point(4, 23)
		Me.Margin = New System.Windows.Forms.Padding(4)
		Me.MaximizeBox = False
		Me.Name = "CondizioniPagamento"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

    End Sub
#End Region
End Class
