<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class I_TrattamentoIva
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
    Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents Descrizione As System.Windows.Forms.TextBox
    Public WithEvents DetrazioneIva As System.Windows.Forms.CheckBox
    Public WithEvents Sigla As System.Windows.Forms.TextBox
    Public WithEvents Aliquota As System.Windows.Forms.TextBox
    Public WithEvents Detrazione As System.Windows.Forms.TextBox
    Public WithEvents TrattamentoIva As New System.Data.DataTable
    Public WithEvents DataGrid2 As System.Windows.Forms.DataGridView
    Public WithEvents Frame4 As System.Windows.Forms.GroupBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents Label23 As System.Windows.Forms.Label
    Public WithEvents Label24 As System.Windows.Forms.Label
    Public WithEvents Label21 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(I_TrattamentoIva))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Descrizione = New System.Windows.Forms.TextBox()
        Me.DetrazioneIva = New System.Windows.Forms.CheckBox()
        Me.Sigla = New System.Windows.Forms.TextBox()
        Me.Aliquota = New System.Windows.Forms.TextBox()
        Me.Detrazione = New System.Windows.Forms.TextBox()
        Me.Frame4 = New System.Windows.Forms.GroupBox()
        Me.DataGrid2 = New System.Windows.Forms.DataGridView()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Combo4 = New System.Windows.Forms.ComboBox()
        Me.Frame4.SuspendLayout()
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
        Me.Command4.Location = New System.Drawing.Point(663, 372)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(121, 53)
        Me.Command4.TabIndex = 15
        Me.Command4.TabStop = False
        Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command4.UseVisualStyleBackColor = False
        '
        'Descrizione
        '
        Me.Descrizione.AcceptsReturn = True
        Me.Descrizione.BackColor = System.Drawing.Color.White
        Me.Descrizione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Descrizione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Descrizione.Location = New System.Drawing.Point(488, 82)
        Me.Descrizione.MaxLength = 25
        Me.Descrizione.Name = "Descrizione"
        Me.Descrizione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Descrizione.Size = New System.Drawing.Size(287, 20)
        Me.Descrizione.TabIndex = 5
        Me.Descrizione.TabStop = False
        '
        'DetrazioneIva
        '
        Me.DetrazioneIva.BackColor = System.Drawing.SystemColors.Control
        Me.DetrazioneIva.Cursor = System.Windows.Forms.Cursors.Default
        Me.DetrazioneIva.ForeColor = System.Drawing.SystemColors.Highlight
        Me.DetrazioneIva.Location = New System.Drawing.Point(368, 84)
        Me.DetrazioneIva.Name = "DetrazioneIva"
        Me.DetrazioneIva.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DetrazioneIva.Size = New System.Drawing.Size(17, 17)
        Me.DetrazioneIva.TabIndex = 3
        Me.DetrazioneIva.UseVisualStyleBackColor = False
        '
        'Sigla
        '
        Me.Sigla.AcceptsReturn = True
        Me.Sigla.BackColor = System.Drawing.Color.White
        Me.Sigla.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Sigla.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Sigla.Location = New System.Drawing.Point(280, 82)
        Me.Sigla.MaxLength = 5
        Me.Sigla.Name = "Sigla"
        Me.Sigla.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Sigla.Size = New System.Drawing.Size(39, 20)
        Me.Sigla.TabIndex = 2
        Me.Sigla.TabStop = False
        '
        'Aliquota
        '
        Me.Aliquota.AcceptsReturn = True
        Me.Aliquota.BackColor = System.Drawing.Color.White
        Me.Aliquota.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Aliquota.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Aliquota.Location = New System.Drawing.Point(195, 82)
        Me.Aliquota.MaxLength = 6
        Me.Aliquota.Name = "Aliquota"
        Me.Aliquota.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Aliquota.Size = New System.Drawing.Size(39, 20)
        Me.Aliquota.TabIndex = 1
        Me.Aliquota.TabStop = False
        Me.Aliquota.Text = "20,00"
        Me.Aliquota.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Detrazione
        '
        Me.Detrazione.AcceptsReturn = True
        Me.Detrazione.BackColor = System.Drawing.SystemColors.Window
        Me.Detrazione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Detrazione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Detrazione.Location = New System.Drawing.Point(423, 82)
        Me.Detrazione.MaxLength = 6
        Me.Detrazione.Name = "Detrazione"
        Me.Detrazione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Detrazione.Size = New System.Drawing.Size(59, 20)
        Me.Detrazione.TabIndex = 4
        Me.Detrazione.TabStop = False
        Me.Detrazione.Text = "100,00"
        Me.Detrazione.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Frame4
        '
        Me.Frame4.BackColor = System.Drawing.SystemColors.Control
        Me.Frame4.Controls.Add(Me.DataGrid2)
        Me.Frame4.ForeColor = System.Drawing.Color.Navy
        Me.Frame4.Location = New System.Drawing.Point(16, 112)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame4.Size = New System.Drawing.Size(641, 321)
        Me.Frame4.TabIndex = 6
        Me.Frame4.TabStop = False
        Me.Frame4.Text = "Tax treatment"
        '
        'DataGrid2
        '
        Me.DataGrid2.AllowUserToAddRows = False
        Me.DataGrid2.AllowUserToDeleteRows = False
        Me.DataGrid2.AllowUserToOrderColumns = True
        Me.DataGrid2.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGrid2.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DataGrid2.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGrid2.Location = New System.Drawing.Point(8, 16)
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
        Me.DataGrid2.Size = New System.Drawing.Size(625, 297)
        Me.DataGrid2.StandardTab = True
        Me.DataGrid2.TabIndex = 7
        Me.DataGrid2.TabStop = False
        Me.DataGrid2.VirtualMode = True
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(488, 60)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(160, 17)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "Description"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(340, 41)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(77, 36)
        Me.Label1.TabIndex = 13
        Me.Label1.Text = "VAT Not Deductible"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.SystemColors.Control
        Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label17.Location = New System.Drawing.Point(257, 48)
        Me.Label17.Name = "Label17"
        Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label17.Size = New System.Drawing.Size(86, 29)
        Me.Label17.TabIndex = 12
        Me.Label17.Text = "Tax treatment"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.SystemColors.Control
        Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label18.Location = New System.Drawing.Point(9, 60)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(160, 17)
        Me.Label18.TabIndex = 11
        Me.Label18.Text = "Type VAT Treatment"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label23
        '
        Me.Label23.BackColor = System.Drawing.SystemColors.Control
        Me.Label23.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label23.Location = New System.Drawing.Point(178, 48)
        Me.Label23.Name = "Label23"
        Me.Label23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label23.Size = New System.Drawing.Size(73, 29)
        Me.Label23.TabIndex = 10
        Me.Label23.Text = "Rate or Art.Exemption"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label24
        '
        Me.Label24.BackColor = System.Drawing.SystemColors.Control
        Me.Label24.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label24.Location = New System.Drawing.Point(416, 41)
        Me.Label24.Name = "Label24"
        Me.Label24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label24.Size = New System.Drawing.Size(73, 36)
        Me.Label24.TabIndex = 9
        Me.Label24.Text = "% DETR. / Package"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(-31, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(849, 32)
        Me.Label21.TabIndex = 8
        Me.Label21.Text = "Tax treatment"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Combo4
        '
        Me.Combo4.FormattingEnabled = True
        Me.Combo4.Location = New System.Drawing.Point(16, 82)
        Me.Combo4.Margin = New System.Windows.Forms.Padding(4)
        Me.Combo4.Name = "Combo4"
        Me.Combo4.Size = New System.Drawing.Size(161, 21)
        Me.Combo4.TabIndex = 16
        Me.Combo4.Text = "Select"
        '
        'I_TrattamentoIva
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(787, 440)
        Me.Controls.Add(Me.Combo4)
        Me.Controls.Add(Me.Command4)
        Me.Controls.Add(Me.Descrizione)
        Me.Controls.Add(Me.DetrazioneIva)
        Me.Controls.Add(Me.Sigla)
        Me.Controls.Add(Me.Aliquota)
        Me.Controls.Add(Me.Detrazione)
        Me.Controls.Add(Me.Frame4)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label17)
        Me.Controls.Add(Me.Label18)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.Label24)
        Me.Controls.Add(Me.Label21)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.MaximizeBox = False
        Me.Name = "I_TrattamentoIva"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Frame4.ResumeLayout(False)
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        InitializeDataGridView(Me.DataGrid2)
        Me.PerformLayout()

    End Sub
    Public WithEvents Combo4 As System.Windows.Forms.ComboBox
#End Region
End Class
