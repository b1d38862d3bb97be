<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CaricaSedeCentrale
#Region "Windows Form Designer generated code "
	<System.diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
	'Form overrides dispose to clean up the component list.
	<System.diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    Public WithEvents Command7 As System.Windows.Forms.Button
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents città As System.Windows.Forms.TextBox
    Public WithEvents CAP As System.Windows.Forms.TextBox
    Public WithEvents StatoOProvincia As System.Windows.Forms.TextBox
    Public WithEvents Indirizzo As System.Windows.Forms.TextBox
    Public WithEvents TelefonoUfficio As System.Windows.Forms.TextBox
    Public WithEvents NumeroFax As System.Windows.Forms.TextBox
    Public WithEvents IndirizzoPostaElettronica As System.Windows.Forms.TextBox
    Public WithEvents Note As System.Windows.Forms.TextBox
    Public WithEvents DCStato As System.Windows.Forms.ComboBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
    Public CommonDialog1 As System.Windows.Forms.OpenFileDialog
    Public CommonDialog1Save As System.Windows.Forms.SaveFileDialog
    Public CommonDialog1Font As System.Windows.Forms.FontDialog
    Public CommonDialog1Color As System.Windows.Forms.ColorDialog
    Public CommonDialog1Print As System.Windows.Forms.PrintDialog
    Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
    Public WithEvents elenco As System.Data.DataTable = New System.Data.DataTable
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CaricaSedeCentrale))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Command7 = New System.Windows.Forms.Button
        Me.Command1 = New System.Windows.Forms.Button
        Me.Frame3 = New System.Windows.Forms.GroupBox
        Me.città = New System.Windows.Forms.TextBox
        Me.CAP = New System.Windows.Forms.TextBox
        Me.StatoOProvincia = New System.Windows.Forms.TextBox
        Me.Indirizzo = New System.Windows.Forms.TextBox
        Me.TelefonoUfficio = New System.Windows.Forms.TextBox
        Me.NumeroFax = New System.Windows.Forms.TextBox
        Me.IndirizzoPostaElettronica = New System.Windows.Forms.TextBox
        Me.Note = New System.Windows.Forms.TextBox
        Me.DCStato = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.Frame1 = New System.Windows.Forms.GroupBox
        Me.DataGrid1 = New System.Windows.Forms.DataGridView
        Me.CommonDialog1 = New System.Windows.Forms.OpenFileDialog
        Me.CommonDialog1Save = New System.Windows.Forms.SaveFileDialog
        Me.CommonDialog1Font = New System.Windows.Forms.FontDialog
        Me.CommonDialog1Color = New System.Windows.Forms.ColorDialog
        Me.CommonDialog1Print = New System.Windows.Forms.PrintDialog
        Me.elenco = New System.Data.DataTable
        Me.Frame3.SuspendLayout()
        Me.Frame1.SuspendLayout()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.elenco, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Command7
        '
        Me.Command7.BackColor = System.Drawing.SystemColors.Control
        Me.Command7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command7.Image = CType(resources.GetObject("Command7.Image"), System.Drawing.Image)
        Me.Command7.Location = New System.Drawing.Point(440, 630)
        Me.Command7.Name = "Command7"
        Me.Command7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command7.Size = New System.Drawing.Size(482, 62)
        Me.Command7.TabIndex = 21
        Me.Command7.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command7.UseVisualStyleBackColor = False
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
        Me.Command1.Location = New System.Drawing.Point(0, 630)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(422, 62)
        Me.Command1.TabIndex = 20
        Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command1.UseVisualStyleBackColor = False
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.città)
        Me.Frame3.Controls.Add(Me.CAP)
        Me.Frame3.Controls.Add(Me.StatoOProvincia)
        Me.Frame3.Controls.Add(Me.Indirizzo)
        Me.Frame3.Controls.Add(Me.TelefonoUfficio)
        Me.Frame3.Controls.Add(Me.NumeroFax)
        Me.Frame3.Controls.Add(Me.IndirizzoPostaElettronica)
        Me.Frame3.Controls.Add(Me.Note)
        Me.Frame3.Controls.Add(Me.DCStato)
        Me.Frame3.Controls.Add(Me.Label1)
        Me.Frame3.Controls.Add(Me.Label2)
        Me.Frame3.Controls.Add(Me.Label3)
        Me.Frame3.Controls.Add(Me.Label4)
        Me.Frame3.Controls.Add(Me.Label5)
        Me.Frame3.Controls.Add(Me.Label6)
        Me.Frame3.Controls.Add(Me.Label7)
        Me.Frame3.Controls.Add(Me.Label8)
        Me.Frame3.Controls.Add(Me.Label9)
        Me.Frame3.Enabled = False
        Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3.Location = New System.Drawing.Point(0, 320)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(922, 302)
        Me.Frame3.TabIndex = 2
        Me.Frame3.TabStop = False
        '
        'città
        '
        Me.città.AcceptsReturn = True
        Me.città.BackColor = System.Drawing.SystemColors.Window
        Me.città.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.città.ForeColor = System.Drawing.SystemColors.WindowText
        Me.città.Location = New System.Drawing.Point(10, 40)
        Me.città.MaxLength = 0
        Me.città.Name = "città"
        Me.città.ReadOnly = True
        Me.città.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.città.Size = New System.Drawing.Size(612, 24)
        Me.città.TabIndex = 19
        Me.città.TabStop = False
        '
        'CAP
        '
        Me.CAP.AcceptsReturn = True
        Me.CAP.BackColor = System.Drawing.SystemColors.Window
        Me.CAP.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.CAP.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CAP.Location = New System.Drawing.Point(10, 90)
        Me.CAP.MaxLength = 0
        Me.CAP.Name = "CAP"
        Me.CAP.ReadOnly = True
        Me.CAP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CAP.Size = New System.Drawing.Size(82, 24)
        Me.CAP.TabIndex = 9
        Me.CAP.TabStop = False
        '
        'StatoOProvincia
        '
        Me.StatoOProvincia.AcceptsReturn = True
        Me.StatoOProvincia.BackColor = System.Drawing.SystemColors.Window
        Me.StatoOProvincia.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.StatoOProvincia.ForeColor = System.Drawing.SystemColors.WindowText
        Me.StatoOProvincia.Location = New System.Drawing.Point(100, 90)
        Me.StatoOProvincia.MaxLength = 0
        Me.StatoOProvincia.Name = "StatoOProvincia"
        Me.StatoOProvincia.ReadOnly = True
        Me.StatoOProvincia.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StatoOProvincia.Size = New System.Drawing.Size(102, 24)
        Me.StatoOProvincia.TabIndex = 8
        Me.StatoOProvincia.TabStop = False
        '
        'Indirizzo
        '
        Me.Indirizzo.AcceptsReturn = True
        Me.Indirizzo.BackColor = System.Drawing.SystemColors.Window
        Me.Indirizzo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Indirizzo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Indirizzo.Location = New System.Drawing.Point(210, 90)
        Me.Indirizzo.MaxLength = 0
        Me.Indirizzo.Name = "Indirizzo"
        Me.Indirizzo.ReadOnly = True
        Me.Indirizzo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Indirizzo.Size = New System.Drawing.Size(382, 24)
        Me.Indirizzo.TabIndex = 7
        Me.Indirizzo.TabStop = False
        '
        'TelefonoUfficio
        '
        Me.TelefonoUfficio.AcceptsReturn = True
        Me.TelefonoUfficio.BackColor = System.Drawing.SystemColors.Window
        Me.TelefonoUfficio.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TelefonoUfficio.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TelefonoUfficio.Location = New System.Drawing.Point(10, 140)
        Me.TelefonoUfficio.MaxLength = 0
        Me.TelefonoUfficio.Name = "TelefonoUfficio"
        Me.TelefonoUfficio.ReadOnly = True
        Me.TelefonoUfficio.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TelefonoUfficio.Size = New System.Drawing.Size(202, 24)
        Me.TelefonoUfficio.TabIndex = 6
        Me.TelefonoUfficio.TabStop = False
        '
        'NumeroFax
        '
        Me.NumeroFax.AcceptsReturn = True
        Me.NumeroFax.BackColor = System.Drawing.SystemColors.Window
        Me.NumeroFax.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NumeroFax.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NumeroFax.Location = New System.Drawing.Point(220, 140)
        Me.NumeroFax.MaxLength = 0
        Me.NumeroFax.Name = "NumeroFax"
        Me.NumeroFax.ReadOnly = True
        Me.NumeroFax.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NumeroFax.Size = New System.Drawing.Size(212, 24)
        Me.NumeroFax.TabIndex = 5
        Me.NumeroFax.TabStop = False
        '
        'IndirizzoPostaElettronica
        '
        Me.IndirizzoPostaElettronica.AcceptsReturn = True
        Me.IndirizzoPostaElettronica.BackColor = System.Drawing.SystemColors.Window
        Me.IndirizzoPostaElettronica.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.IndirizzoPostaElettronica.ForeColor = System.Drawing.SystemColors.WindowText
        Me.IndirizzoPostaElettronica.Location = New System.Drawing.Point(440, 140)
        Me.IndirizzoPostaElettronica.MaxLength = 0
        Me.IndirizzoPostaElettronica.Name = "IndirizzoPostaElettronica"
        Me.IndirizzoPostaElettronica.ReadOnly = True
        Me.IndirizzoPostaElettronica.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.IndirizzoPostaElettronica.Size = New System.Drawing.Size(402, 24)
        Me.IndirizzoPostaElettronica.TabIndex = 4
        Me.IndirizzoPostaElettronica.TabStop = False
        '
        'Note
        '
        Me.Note.AcceptsReturn = True
        Me.Note.BackColor = System.Drawing.SystemColors.Window
        Me.Note.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Note.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Note.Location = New System.Drawing.Point(10, 190)
        Me.Note.MaxLength = 0
        Me.Note.Multiline = True
        Me.Note.Name = "Note"
        Me.Note.ReadOnly = True
        Me.Note.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Note.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.Note.Size = New System.Drawing.Size(832, 102)
        Me.Note.TabIndex = 3
        Me.Note.TabStop = False
        '
        'DCStato
        '
        Me.DCStato.FormattingEnabled = True
        Me.DCStato.Location = New System.Drawing.Point(600, 90)
        Me.DCStato.Name = "DCStato"
        Me.DCStato.Size = New System.Drawing.Size(181, 21)
        Me.DCStato.TabIndex = 22
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(10, 20)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(102, 22)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "Città"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(10, 70)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(62, 22)
        Me.Label2.TabIndex = 17
        Me.Label2.Text = "CAP"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(100, 70)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(52, 22)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "Prov."
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(210, 70)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(92, 22)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "Via"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(128, Byte))
        Me.Label5.Location = New System.Drawing.Point(600, 70)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(82, 22)
        Me.Label5.TabIndex = 14
        Me.Label5.Text = "Stato"
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(128, Byte))
        Me.Label6.Location = New System.Drawing.Point(10, 120)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(142, 22)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "Tel. ufficio"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(128, Byte))
        Me.Label7.Location = New System.Drawing.Point(220, 120)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(112, 22)
        Me.Label7.TabIndex = 12
        Me.Label7.Text = "Numero fax"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(128, Byte))
        Me.Label8.Location = New System.Drawing.Point(440, 120)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(92, 22)
        Me.Label8.TabIndex = 11
        Me.Label8.Text = "E-mail"
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(0, Byte), CType(0, Byte), CType(128, Byte))
        Me.Label9.Location = New System.Drawing.Point(10, 170)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(82, 22)
        Me.Label9.TabIndex = 10
        Me.Label9.Text = "Note"
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.DataGrid1)
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(0, 0)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(922, 312)
        Me.Frame1.TabIndex = 0
        Me.Frame1.TabStop = False
        '
        'DataGrid1
        '
        Me.DataGrid1.AllowUserToAddRows = False
        Me.DataGrid1.AllowUserToDeleteRows = False
        Me.DataGrid1.AllowUserToOrderColumns = True
        Me.DataGrid1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGrid1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DataGrid1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGrid1.Location = New System.Drawing.Point(10, 20)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.ReadOnly = True
        Me.DataGrid1.RowHeadersWidth = 20
        Me.DataGrid1.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGrid1.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.DataGrid1.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.LightGray
        Me.DataGrid1.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGrid1.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid1.RowTemplate.Height = 16
        Me.DataGrid1.RowTemplate.ReadOnly = True
        Me.DataGrid1.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGrid1.ShowCellErrors = False
        Me.DataGrid1.ShowEditingIcon = False
        Me.DataGrid1.ShowRowErrors = False
        Me.DataGrid1.Size = New System.Drawing.Size(902, 282)
        Me.DataGrid1.StandardTab = True
        Me.DataGrid1.TabIndex = 1
        Me.DataGrid1.TabStop = False
        Me.DataGrid1.VirtualMode = True
        '
        'caricasedecentrale
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(922, 700)
        Me.Controls.Add(Me.Command7)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.Frame1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(81, 131)
        Me.MaximizeBox = False
        Me.Name = "caricasedecentrale"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Frame3.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.elenco, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
