<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class stati
	Inherits System.Windows.Forms.Form
#Region "Codice generato da Progettazione Windows Form "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'Chiamata richiesta da Progettazione Windows Form.
		InitializeComponent()
	End Sub
	'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Richiesto da Progettazione Windows Form
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents DataIstituzioneStato As System.Windows.Forms.TextBox
	Public WithEvents DataSoppressioneStato As System.Windows.Forms.TextBox
    Public WithEvents IsoValuta As System.Windows.Forms.TextBox
    Public WithEvents DescStato As System.Windows.Forms.TextBox
    Public WithEvents DataCombo1 As System.Windows.Forms.ComboBox
    Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents elenco As System.Data.DataTable = New System.Data.DataTable
    Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents Label21 As System.Windows.Forms.Label
	'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
	'Può essere modificata in Progettazione Windows Form.
	'Non modificarla nell'editor del codice.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(stati))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.DataIstituzioneStato = New System.Windows.Forms.TextBox()
        Me.DataSoppressioneStato = New System.Windows.Forms.TextBox()
        Me.IsoValuta = New System.Windows.Forms.TextBox()
        Me.DescStato = New System.Windows.Forms.TextBox()
        Me.DataCombo1 = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.DataGrid1 = New System.Windows.Forms.DataGridView()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Frame1.SuspendLayout()
        Me.Frame2.SuspendLayout()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.DataIstituzioneStato)
        Me.Frame1.Controls.Add(Me.DataSoppressioneStato)
        Me.Frame1.Controls.Add(Me.IsoValuta)
        Me.Frame1.Controls.Add(Me.DescStato)
        Me.Frame1.Controls.Add(Me.DataCombo1)
        Me.Frame1.Controls.Add(Me.Label5)
        Me.Frame1.Controls.Add(Me.Label2)
        Me.Frame1.Controls.Add(Me.Label3)
        Me.Frame1.Controls.Add(Me.Label4)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(4, 32)
        Me.Frame1.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(841, 80)
        Me.Frame1.TabIndex = 5
        Me.Frame1.TabStop = False
        '
        'DataIstituzioneStato
        '
        Me.DataIstituzioneStato.AcceptsReturn = True
        Me.DataIstituzioneStato.BackColor = System.Drawing.SystemColors.Window
        Me.DataIstituzioneStato.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataIstituzioneStato.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataIstituzioneStato.Location = New System.Drawing.Point(555, 50)
        Me.DataIstituzioneStato.Margin = New System.Windows.Forms.Padding(4)
        Me.DataIstituzioneStato.MaxLength = 0
        Me.DataIstituzioneStato.Name = "DataIstituzioneStato"
        Me.DataIstituzioneStato.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataIstituzioneStato.Size = New System.Drawing.Size(96, 20)
        Me.DataIstituzioneStato.TabIndex = 9
        '
        'DataSoppressioneStato
        '
        Me.DataSoppressioneStato.AcceptsReturn = True
        Me.DataSoppressioneStato.BackColor = System.Drawing.SystemColors.Window
        Me.DataSoppressioneStato.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataSoppressioneStato.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataSoppressioneStato.Location = New System.Drawing.Point(652, 50)
        Me.DataSoppressioneStato.Margin = New System.Windows.Forms.Padding(4)
        Me.DataSoppressioneStato.MaxLength = 0
        Me.DataSoppressioneStato.Name = "DataSoppressioneStato"
        Me.DataSoppressioneStato.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataSoppressioneStato.Size = New System.Drawing.Size(96, 20)
        Me.DataSoppressioneStato.TabIndex = 8
        '
        'IsoValuta
        '
        Me.IsoValuta.AcceptsReturn = True
        Me.IsoValuta.BackColor = System.Drawing.SystemColors.Window
        Me.IsoValuta.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.IsoValuta.ForeColor = System.Drawing.SystemColors.WindowText
        Me.IsoValuta.Location = New System.Drawing.Point(756, 49)
        Me.IsoValuta.Margin = New System.Windows.Forms.Padding(4)
        Me.IsoValuta.MaxLength = 10
        Me.IsoValuta.Name = "IsoValuta"
        Me.IsoValuta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.IsoValuta.Size = New System.Drawing.Size(77, 20)
        Me.IsoValuta.TabIndex = 7
        '
        'DescStato
        '
        Me.DescStato.AcceptsReturn = True
        Me.DescStato.BackColor = System.Drawing.SystemColors.Window
        Me.DescStato.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DescStato.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DescStato.Location = New System.Drawing.Point(11, 49)
        Me.DescStato.Margin = New System.Windows.Forms.Padding(4)
        Me.DescStato.MaxLength = 56
        Me.DescStato.Name = "DescStato"
        Me.DescStato.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DescStato.Size = New System.Drawing.Size(341, 20)
        Me.DescStato.TabIndex = 6
        '
        'DataCombo1
        '
        Me.DataCombo1.FormattingEnabled = True
        Me.DataCombo1.Location = New System.Drawing.Point(360, 47)
        Me.DataCombo1.Margin = New System.Windows.Forms.Padding(4)
        Me.DataCombo1.Name = "DataCombo1"
        Me.DataCombo1.Size = New System.Drawing.Size(193, 21)
        Me.DataCombo1.TabIndex = 10
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(416, 26)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(129, 21)
        Me.Label5.TabIndex = 15
        Me.Label5.Text = "Area "
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(552, 17)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(100, 43)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "Data Costituzione"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(648, 17)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(108, 43)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "Data Soppressione"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(756, 26)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(77, 21)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Iso Valuta"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(11, 26)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(108, 21)
        Me.Label1.TabIndex = 11
        Me.Label1.Text = "Nome"
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
        Me.Command1.Location = New System.Drawing.Point(461, 555)
        Me.Command1.Margin = New System.Windows.Forms.Padding(4)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(192, 68)
        Me.Command1.TabIndex = 3
        Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command1.UseVisualStyleBackColor = False
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
        Me.Command4.Location = New System.Drawing.Point(653, 556)
        Me.Command4.Margin = New System.Windows.Forms.Padding(4)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(192, 68)
        Me.Command4.TabIndex = 2
        Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command4.UseVisualStyleBackColor = False
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.DataGrid1)
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(4, 112)
        Me.Frame2.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(841, 435)
        Me.Frame2.TabIndex = 0
        Me.Frame2.TabStop = False
        '
        'DataGrid1
        '
        Me.DataGrid1.AllowUserToAddRows = False
        Me.DataGrid1.AllowUserToDeleteRows = False
        Me.DataGrid1.AllowUserToOrderColumns = True
        Me.DataGrid1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGrid1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DataGrid1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGrid1.Location = New System.Drawing.Point(11, 20)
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
        Me.DataGrid1.Size = New System.Drawing.Size(822, 403)
        Me.DataGrid1.StandardTab = True
        Me.DataGrid1.TabIndex = 1
        Me.DataGrid1.TabStop = False
        Me.DataGrid1.VirtualMode = True
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(-93, 0)
        Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(1036, 31)
        Me.Label21.TabIndex = 4
        Me.Label21.Text = "Stati"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'stati
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(850, 630)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.Command4)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Label21)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "stati"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.Frame2.ResumeLayout(False)
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
