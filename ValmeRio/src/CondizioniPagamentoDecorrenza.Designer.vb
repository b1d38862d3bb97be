<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CondizioniPagamentoDecorrenza
#Region "Windows Form   Designer generated code "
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
    Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
    Public WithEvents Descrizione As System.Windows.Forms.TextBox
    Public WithEvents Chiudi As System.Windows.Forms.Button
    Public WithEvents GiornoScadenza1 As System.Windows.Forms.TextBox
    Public WithEvents GiornoScadenza As System.Windows.Forms.TextBox
    Public WithEvents GiornoScadenza3 As System.Windows.Forms.TextBox
    Public WithEvents GiornoScadenza2 As System.Windows.Forms.TextBox
    Public WithEvents Mese1 As System.Windows.Forms.TextBox
    Public WithEvents Mese2 As System.Windows.Forms.TextBox
    Public WithEvents Mese3 As System.Windows.Forms.TextBox
    Public WithEvents Decorrenza As New DataTable
    Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
    Public WithEvents Label21 As System.Windows.Forms.Label
    Public WithEvents DescrizioneEtichetta As System.Windows.Forms.Label
    Public WithEvents Etichetta4 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        components = New ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CondizioniPagamentoDecorrenza))
        Dim DataGridViewCellStyle1 As DataGridViewCellStyle = New DataGridViewCellStyle
        Dim DataGridViewCellStyle2 As DataGridViewCellStyle = New DataGridViewCellStyle
        Dim DataGridViewCellStyle3 As DataGridViewCellStyle = New DataGridViewCellStyle
        ToolTip1 = New System.Windows.Forms.ToolTip(components)
        ComboLingua = New System.Windows.Forms.ComboBox()
        Descrizione = New System.Windows.Forms.TextBox()
        Chiudi = New System.Windows.Forms.Button()
        GiornoScadenza1 = New System.Windows.Forms.TextBox()
        GiornoScadenza = New System.Windows.Forms.TextBox()
        GiornoScadenza3 = New System.Windows.Forms.TextBox()
        GiornoScadenza2 = New System.Windows.Forms.TextBox()
        Mese1 = New System.Windows.Forms.TextBox()
        Mese2 = New System.Windows.Forms.TextBox()
        Mese3 = New System.Windows.Forms.TextBox()
        Decorrenza = New DataTable()
        DataGrid1 = New System.Windows.Forms.DataGridView()
        Label21 = New System.Windows.Forms.Label()
        DescrizioneEtichetta = New System.Windows.Forms.Label()
        Etichetta4 = New System.Windows.Forms.Label()
        Label1 = New System.Windows.Forms.Label()
        CType(Decorrenza, ComponentModel.ISupportInitialize).BeginInit()
        CType(DataGrid1, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        '
        'ComboLingua
        '
        ComboLingua.BackColor = System.Drawing.SystemColors.Window
        ComboLingua.Cursor = System.Windows.Forms.Cursors.Default
        ComboLingua.ForeColor = System.Drawing.SystemColors.WindowText
        ComboLingua.Location = New System.Drawing.Point(0, 0)
        ComboLingua.Name = "ComboLingua"
        ComboLingua.RightToLeft = System.Windows.Forms.RightToLeft.No
        ComboLingua.Size = New System.Drawing.Size(41, 21)
        ComboLingua.TabIndex = 14
        ComboLingua.Text = "IT"
        '
        'Descrizione
        '
        Descrizione.AcceptsReturn = True
        Descrizione.BackColor = System.Drawing.SystemColors.Window
        Descrizione.Cursor = System.Windows.Forms.Cursors.IBeam
        Descrizione.ForeColor = System.Drawing.SystemColors.WindowText
        Descrizione.Location = New System.Drawing.Point(128, 76)
        Descrizione.MaxLength = 0
        Descrizione.Name = "Descrizione"
        Descrizione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Descrizione.Size = New System.Drawing.Size(481, 20)
        Descrizione.TabIndex = 7
        '
        'Chiudi
        '
        Chiudi.BackColor = System.Drawing.SystemColors.Control
        Chiudi.Cursor = System.Windows.Forms.Cursors.Default
        Chiudi.ForeColor = System.Drawing.SystemColors.ControlText
        Chiudi.Image = CType(resources.GetObject("Chiudi.Image"), System.Drawing.Image)
        Chiudi.Location = New System.Drawing.Point(672, 424)
        Chiudi.Name = "Chiudi"
        Chiudi.RightToLeft = System.Windows.Forms.RightToLeft.No
        Chiudi.Size = New System.Drawing.Size(121, 57)
        Chiudi.TabIndex = 8
        Chiudi.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Chiudi.UseVisualStyleBackColor = False
        '
        'GiornoScadenza1
        '
        GiornoScadenza1.AcceptsReturn = True
        GiornoScadenza1.BackColor = System.Drawing.SystemColors.Window
        GiornoScadenza1.Cursor = System.Windows.Forms.Cursors.IBeam
        GiornoScadenza1.ForeColor = System.Drawing.SystemColors.WindowText
        GiornoScadenza1.Location = New System.Drawing.Point(192, 32)
        GiornoScadenza1.MaxLength = 0
        GiornoScadenza1.Name = "GiornoScadenza1"
        GiornoScadenza1.RightToLeft = System.Windows.Forms.RightToLeft.No
        GiornoScadenza1.Size = New System.Drawing.Size(53, 20)
        GiornoScadenza1.TabIndex = 1
        '
        'GiornoScadenza
        '
        GiornoScadenza.AcceptsReturn = True
        GiornoScadenza.BackColor = System.Drawing.SystemColors.Window
        GiornoScadenza.Cursor = System.Windows.Forms.Cursors.IBeam
        GiornoScadenza.ForeColor = System.Drawing.SystemColors.WindowText
        GiornoScadenza.Location = New System.Drawing.Point(128, 32)
        GiornoScadenza.MaxLength = 0
        GiornoScadenza.Name = "GiornoScadenza"
        GiornoScadenza.RightToLeft = System.Windows.Forms.RightToLeft.No
        GiornoScadenza.Size = New System.Drawing.Size(53, 20)
        GiornoScadenza.TabIndex = 0
        '
        'GiornoScadenza3
        '
        GiornoScadenza3.AcceptsReturn = True
        GiornoScadenza3.BackColor = System.Drawing.SystemColors.Window
        GiornoScadenza3.Cursor = System.Windows.Forms.Cursors.IBeam
        GiornoScadenza3.ForeColor = System.Drawing.SystemColors.WindowText
        GiornoScadenza3.Location = New System.Drawing.Point(320, 32)
        GiornoScadenza3.MaxLength = 0
        GiornoScadenza3.Name = "GiornoScadenza3"
        GiornoScadenza3.RightToLeft = System.Windows.Forms.RightToLeft.No
        GiornoScadenza3.Size = New System.Drawing.Size(53, 20)
        GiornoScadenza3.TabIndex = 3
        '
        'GiornoScadenza2
        '
        GiornoScadenza2.AcceptsReturn = True
        GiornoScadenza2.BackColor = System.Drawing.SystemColors.Window
        GiornoScadenza2.Cursor = System.Windows.Forms.Cursors.IBeam
        GiornoScadenza2.ForeColor = System.Drawing.SystemColors.WindowText
        GiornoScadenza2.Location = New System.Drawing.Point(256, 32)
        GiornoScadenza2.MaxLength = 0
        GiornoScadenza2.Name = "GiornoScadenza2"
        GiornoScadenza2.RightToLeft = System.Windows.Forms.RightToLeft.No
        GiornoScadenza2.Size = New System.Drawing.Size(53, 20)
        GiornoScadenza2.TabIndex = 2
        '
        'Mese1
        '
        Mese1.AcceptsReturn = True
        Mese1.BackColor = System.Drawing.SystemColors.Window
        Mese1.Cursor = System.Windows.Forms.Cursors.IBeam
        Mese1.ForeColor = System.Drawing.SystemColors.WindowText
        Mese1.Location = New System.Drawing.Point(128, 54)
        Mese1.MaxLength = 0
        Mese1.Name = "Mese1"
        Mese1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Mese1.Size = New System.Drawing.Size(28, 20)
        Mese1.TabIndex = 4
        '
        'Mese2
        '
        Mese2.AcceptsReturn = True
        Mese2.BackColor = System.Drawing.SystemColors.Window
        Mese2.Cursor = System.Windows.Forms.Cursors.IBeam
        Mese2.ForeColor = System.Drawing.SystemColors.WindowText
        Mese2.Location = New System.Drawing.Point(192, 54)
        Mese2.MaxLength = 0
        Mese2.Name = "Mese2"
        Mese2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Mese2.Size = New System.Drawing.Size(28, 20)
        Mese2.TabIndex = 5
        '
        'Mese3
        '
        Mese3.AcceptsReturn = True
        Mese3.BackColor = System.Drawing.SystemColors.Window
        Mese3.Cursor = System.Windows.Forms.Cursors.IBeam
        Mese3.ForeColor = System.Drawing.SystemColors.WindowText
        Mese3.Location = New System.Drawing.Point(256, 54)
        Mese3.MaxLength = 0
        Mese3.Name = "Mese3"
        Mese3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Mese3.Size = New System.Drawing.Size(28, 20)
        Mese3.TabIndex = 6
        '
        'DataGrid1
        '
        DataGrid1.AllowUserToAddRows = False
        DataGrid1.AllowUserToDeleteRows = False
        DataGrid1.AllowUserToOrderColumns = True
        DataGrid1.BackgroundColor = System.Drawing.SystemColors.Info
        DataGrid1.ClipboardCopyMode = DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        DataGrid1.ColumnHeadersBorderStyle = DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.WrapMode = DataGridViewTriState.[True]
        DataGrid1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.WrapMode = DataGridViewTriState.[False]
        DataGrid1.DefaultCellStyle = DataGridViewCellStyle2
        DataGrid1.EditMode = DataGridViewEditMode.EditProgrammatically
        DataGrid1.Location = New System.Drawing.Point(0, 102)
        DataGrid1.Name = "DataGrid1"
        DataGrid1.ReadOnly = True
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.WrapMode = DataGridViewTriState.[True]
        DataGrid1.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        DataGrid1.RowHeadersWidth = 20
        DataGrid1.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.SystemColors.Info
        DataGrid1.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        DataGrid1.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.LightGray
        DataGrid1.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        DataGrid1.RowTemplate.DefaultCellStyle.WrapMode = DataGridViewTriState.[True]
        DataGrid1.RowTemplate.Height = 18
        DataGrid1.RowTemplate.ReadOnly = True
        DataGrid1.RowTemplate.Resizable = DataGridViewTriState.[True]
        DataGrid1.SelectionMode = DataGridViewSelectionMode.FullRowSelect
        DataGrid1.ShowCellErrors = False
        DataGrid1.ShowEditingIcon = False
        DataGrid1.ShowRowErrors = False
        DataGrid1.Size = New System.Drawing.Size(793, 315)
        DataGrid1.StandardTab = True
        DataGrid1.TabIndex = 9
        DataGrid1.TabStop = False
        DataGrid1.VirtualMode = True
        '
        'Label21
        '
        Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Label21.Cursor = System.Windows.Forms.Cursors.Default
        Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Label21.ForeColor = System.Drawing.Color.White
        Label21.Location = New System.Drawing.Point(-94, 0)
        Label21.Name = "Label21"
        Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label21.Size = New System.Drawing.Size(985, 28)
        Label21.TabIndex = 13
        Label21.Text = "Occurrences Payment Terms"
        Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DescrizioneEtichetta
        '
        DescrizioneEtichetta.AutoSize = True
        DescrizioneEtichetta.BackColor = System.Drawing.SystemColors.Control
        DescrizioneEtichetta.Cursor = System.Windows.Forms.Cursors.Default
        DescrizioneEtichetta.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        DescrizioneEtichetta.Location = New System.Drawing.Point(0, 79)
        DescrizioneEtichetta.Name = "DescrizioneEtichetta"
        DescrizioneEtichetta.RightToLeft = System.Windows.Forms.RightToLeft.No
        DescrizioneEtichetta.Size = New System.Drawing.Size(62, 13)
        DescrizioneEtichetta.TabIndex = 12
        DescrizioneEtichetta.Text = "Description"
        '
        'Etichetta4
        '
        Etichetta4.AutoSize = True
        Etichetta4.BackColor = System.Drawing.SystemColors.Control
        Etichetta4.Cursor = System.Windows.Forms.Cursors.Default
        Etichetta4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Etichetta4.Location = New System.Drawing.Point(0, 34)
        Etichetta4.Name = "Etichetta4"
        Etichetta4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Etichetta4.Size = New System.Drawing.Size(92, 13)
        Etichetta4.TabIndex = 11
        Etichetta4.Text = "Exp. Date:"
        '
        'Label1
        '
        Label1.AutoSize = True
        Label1.BackColor = System.Drawing.SystemColors.Control
        Label1.Cursor = System.Windows.Forms.Cursors.Default
        Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Label1.Location = New System.Drawing.Point(0, 57)
        Label1.Name = "Label1"
        Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Label1.Size = New System.Drawing.Size(64, 13)
        Label1.TabIndex = 10
        Label1.Text = "Months excluded"
        '
        'CondizioniPagamentoDecorrenza
        '
        BackColor = System.Drawing.SystemColors.Control
        ClientSize = New System.Drawing.Size(796, 487)
        Controls.Add(ComboLingua)
        Controls.Add(Descrizione)
        Controls.Add(Chiudi)
        Controls.Add(GiornoScadenza1)
        Controls.Add(GiornoScadenza)
        Controls.Add(GiornoScadenza3)
        Controls.Add(GiornoScadenza2)
        Controls.Add(Mese1)
        Controls.Add(Mese2)
        Controls.Add(Mese3)
        Controls.Add(DataGrid1)
        Controls.Add(Label21)
        Controls.Add(DescrizioneEtichetta)
        Controls.Add(Etichetta4)
        Controls.Add(Label1)
        Cursor = System.Windows.Forms.Cursors.Default
        Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Location = New System.Drawing.Point(4, 23)
        MaximizeBox = False
        Name = "CondizioniPagamentoDecorrenza"
        RightToLeft = System.Windows.Forms.RightToLeft.No
        StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Decorrenza, ComponentModel.ISupportInitialize).EndInit()
        CType(DataGrid1, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()

    End Sub
#End Region
End Class
