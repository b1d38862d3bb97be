<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ProventiPartnerPFin
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Anno As System.Windows.Forms.TextBox
    Public WithEvents Mese0 As System.Windows.Forms.TextBox
    Public WithEvents Mese1 As System.Windows.Forms.TextBox
    Public WithEvents Mese2 As System.Windows.Forms.TextBox
    Public WithEvents Mese3 As System.Windows.Forms.TextBox
    Public WithEvents Mese4 As System.Windows.Forms.TextBox
    Public WithEvents Mese5 As System.Windows.Forms.TextBox
    Public WithEvents Mese6 As System.Windows.Forms.TextBox
    Public WithEvents Mese7 As System.Windows.Forms.TextBox
    Public WithEvents Mese8 As System.Windows.Forms.TextBox
    Public WithEvents Mese9 As System.Windows.Forms.TextBox
    Public WithEvents Mese10 As System.Windows.Forms.TextBox
    Public WithEvents Mese11 As System.Windows.Forms.TextBox
    Public WithEvents Curr As System.Windows.Forms.TextBox
    Public WithEvents ContributoDonorInseriti As System.Windows.Forms.TextBox
    Public WithEvents ContributoDonor As System.Windows.Forms.TextBox
    Public WithEvents lblLabels4 As System.Windows.Forms.Label
    Public WithEvents lblLabels5 As System.Windows.Forms.Label
    Public WithEvents Frame4 As System.Windows.Forms.GroupBox
    Public WithEvents Command3 As System.Windows.Forms.Button
    Public WithEvents Descrizione As System.Windows.Forms.TextBox
    Public WithEvents Importo As System.Windows.Forms.TextBox
    Public WithEvents Command35 As System.Windows.Forms.Button
    Public WithEvents ProventiPartners As System.Data.DataTable = New System.Data.DataTable
    Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
    Public WithEvents ComboSede As System.Windows.Forms.ComboBox
    Public WithEvents DcValuta As System.Windows.Forms.ComboBox
    Public WithEvents DcProgetto As System.Windows.Forms.ComboBox
    Public WithEvents DcTipoContributo As System.Windows.Forms.ComboBox
    Public WithEvents Label33 As System.Windows.Forms.Label
    Public WithEvents lblLabels9 As System.Windows.Forms.Label
    Public WithEvents lblLabels10 As System.Windows.Forms.Label
    Public WithEvents lblLabels11 As System.Windows.Forms.Label
    Public WithEvents lblLabels12 As System.Windows.Forms.Label
    Public WithEvents lblLabels13 As System.Windows.Forms.Label
    Public WithEvents lblLabels14 As System.Windows.Forms.Label
    Public WithEvents lblLabels15 As System.Windows.Forms.Label
    Public WithEvents lblLabels16 As System.Windows.Forms.Label
    Public WithEvents lblLabels17 As System.Windows.Forms.Label
    Public WithEvents lblLabels18 As System.Windows.Forms.Label
    Public WithEvents lblLabels19 As System.Windows.Forms.Label
    Public WithEvents lblLabels20 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents lblLabels21 As System.Windows.Forms.Label
    Public WithEvents lblLabels22 As System.Windows.Forms.Label
    Public WithEvents Label21 As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ProventiPartnerPFin))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ComboLingua = New System.Windows.Forms.ComboBox()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Anno = New System.Windows.Forms.TextBox()
        Me.Mese0 = New System.Windows.Forms.TextBox()
        Me.Mese1 = New System.Windows.Forms.TextBox()
        Me.Mese2 = New System.Windows.Forms.TextBox()
        Me.Mese3 = New System.Windows.Forms.TextBox()
        Me.Mese4 = New System.Windows.Forms.TextBox()
        Me.Mese5 = New System.Windows.Forms.TextBox()
        Me.Mese6 = New System.Windows.Forms.TextBox()
        Me.Mese7 = New System.Windows.Forms.TextBox()
        Me.Mese8 = New System.Windows.Forms.TextBox()
        Me.Mese9 = New System.Windows.Forms.TextBox()
        Me.Mese10 = New System.Windows.Forms.TextBox()
        Me.Mese11 = New System.Windows.Forms.TextBox()
        Me.Curr = New System.Windows.Forms.TextBox()
        Me.Frame4 = New System.Windows.Forms.GroupBox()
        Me.ContributoDonorInseriti = New System.Windows.Forms.TextBox()
        Me.ContributoDonor = New System.Windows.Forms.TextBox()
        Me.lblLabels4 = New System.Windows.Forms.Label()
        Me.lblLabels5 = New System.Windows.Forms.Label()
        Me.Command3 = New System.Windows.Forms.Button()
        Me.Descrizione = New System.Windows.Forms.TextBox()
        Me.Importo = New System.Windows.Forms.TextBox()
        Me.Command35 = New System.Windows.Forms.Button()
        Me.ProventiPartners = New System.Data.DataTable()
        Me.DataGrid1 = New System.Windows.Forms.DataGridView()
        Me.ComboSede = New System.Windows.Forms.ComboBox()
        Me.DcValuta = New System.Windows.Forms.ComboBox()
        Me.DcProgetto = New System.Windows.Forms.ComboBox()
        Me.DcTipoContributo = New System.Windows.Forms.ComboBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.lblLabels9 = New System.Windows.Forms.Label()
        Me.lblLabels10 = New System.Windows.Forms.Label()
        Me.lblLabels11 = New System.Windows.Forms.Label()
        Me.lblLabels12 = New System.Windows.Forms.Label()
        Me.lblLabels13 = New System.Windows.Forms.Label()
        Me.lblLabels14 = New System.Windows.Forms.Label()
        Me.lblLabels15 = New System.Windows.Forms.Label()
        Me.lblLabels16 = New System.Windows.Forms.Label()
        Me.lblLabels17 = New System.Windows.Forms.Label()
        Me.lblLabels18 = New System.Windows.Forms.Label()
        Me.lblLabels19 = New System.Windows.Forms.Label()
        Me.lblLabels20 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblLabels21 = New System.Windows.Forms.Label()
        Me.lblLabels22 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.DcBitem2 = New System.Windows.Forms.ComboBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Precedente = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Frame4.SuspendLayout()
        CType(Me.ProventiPartners, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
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
        Me.ComboLingua.TabIndex = 69
        Me.ComboLingua.Text = "IT"
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
        Me.Command1.Location = New System.Drawing.Point(1251, 110)
        Me.Command1.Margin = New System.Windows.Forms.Padding(4)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(93, 59)
        Me.Command1.TabIndex = 68
        Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command1.UseVisualStyleBackColor = False
        '
        'Anno
        '
        Me.Anno.AcceptsReturn = True
        Me.Anno.BackColor = System.Drawing.SystemColors.Window
        Me.Anno.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Anno.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Anno.Location = New System.Drawing.Point(56, 36)
        Me.Anno.Margin = New System.Windows.Forms.Padding(4)
        Me.Anno.MaxLength = 0
        Me.Anno.Name = "Anno"
        Me.Anno.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Anno.Size = New System.Drawing.Size(64, 20)
        Me.Anno.TabIndex = 0
        '
        'Mese0
        '
        Me.Mese0.AcceptsReturn = True
        Me.Mese0.BackColor = System.Drawing.SystemColors.Window
        Me.Mese0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Mese0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Mese0.Location = New System.Drawing.Point(266, 147)
        Me.Mese0.Margin = New System.Windows.Forms.Padding(4)
        Me.Mese0.MaxLength = 0
        Me.Mese0.Name = "Mese0"
        Me.Mese0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Mese0.Size = New System.Drawing.Size(80, 20)
        Me.Mese0.TabIndex = 7
        Me.Mese0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Mese1
        '
        Me.Mese1.AcceptsReturn = True
        Me.Mese1.BackColor = System.Drawing.SystemColors.Window
        Me.Mese1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Mese1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Mese1.Location = New System.Drawing.Point(346, 147)
        Me.Mese1.Margin = New System.Windows.Forms.Padding(4)
        Me.Mese1.MaxLength = 0
        Me.Mese1.Name = "Mese1"
        Me.Mese1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Mese1.Size = New System.Drawing.Size(80, 20)
        Me.Mese1.TabIndex = 8
        Me.Mese1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Mese2
        '
        Me.Mese2.AcceptsReturn = True
        Me.Mese2.BackColor = System.Drawing.SystemColors.Window
        Me.Mese2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Mese2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Mese2.Location = New System.Drawing.Point(426, 147)
        Me.Mese2.Margin = New System.Windows.Forms.Padding(4)
        Me.Mese2.MaxLength = 0
        Me.Mese2.Name = "Mese2"
        Me.Mese2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Mese2.Size = New System.Drawing.Size(80, 20)
        Me.Mese2.TabIndex = 9
        Me.Mese2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Mese3
        '
        Me.Mese3.AcceptsReturn = True
        Me.Mese3.BackColor = System.Drawing.SystemColors.Window
        Me.Mese3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Mese3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Mese3.Location = New System.Drawing.Point(506, 147)
        Me.Mese3.Margin = New System.Windows.Forms.Padding(4)
        Me.Mese3.MaxLength = 0
        Me.Mese3.Name = "Mese3"
        Me.Mese3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Mese3.Size = New System.Drawing.Size(80, 20)
        Me.Mese3.TabIndex = 10
        Me.Mese3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Mese4
        '
        Me.Mese4.AcceptsReturn = True
        Me.Mese4.BackColor = System.Drawing.SystemColors.Window
        Me.Mese4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Mese4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Mese4.Location = New System.Drawing.Point(586, 147)
        Me.Mese4.Margin = New System.Windows.Forms.Padding(4)
        Me.Mese4.MaxLength = 0
        Me.Mese4.Name = "Mese4"
        Me.Mese4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Mese4.Size = New System.Drawing.Size(80, 20)
        Me.Mese4.TabIndex = 11
        Me.Mese4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Mese5
        '
        Me.Mese5.AcceptsReturn = True
        Me.Mese5.BackColor = System.Drawing.SystemColors.Window
        Me.Mese5.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Mese5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Mese5.Location = New System.Drawing.Point(666, 147)
        Me.Mese5.Margin = New System.Windows.Forms.Padding(4)
        Me.Mese5.MaxLength = 0
        Me.Mese5.Name = "Mese5"
        Me.Mese5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Mese5.Size = New System.Drawing.Size(80, 20)
        Me.Mese5.TabIndex = 12
        Me.Mese5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Mese6
        '
        Me.Mese6.AcceptsReturn = True
        Me.Mese6.BackColor = System.Drawing.SystemColors.Window
        Me.Mese6.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Mese6.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Mese6.Location = New System.Drawing.Point(746, 147)
        Me.Mese6.Margin = New System.Windows.Forms.Padding(4)
        Me.Mese6.MaxLength = 0
        Me.Mese6.Name = "Mese6"
        Me.Mese6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Mese6.Size = New System.Drawing.Size(80, 20)
        Me.Mese6.TabIndex = 13
        Me.Mese6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Mese7
        '
        Me.Mese7.AcceptsReturn = True
        Me.Mese7.BackColor = System.Drawing.SystemColors.Window
        Me.Mese7.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Mese7.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Mese7.Location = New System.Drawing.Point(826, 147)
        Me.Mese7.Margin = New System.Windows.Forms.Padding(4)
        Me.Mese7.MaxLength = 0
        Me.Mese7.Name = "Mese7"
        Me.Mese7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Mese7.Size = New System.Drawing.Size(80, 20)
        Me.Mese7.TabIndex = 14
        Me.Mese7.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Mese8
        '
        Me.Mese8.AcceptsReturn = True
        Me.Mese8.BackColor = System.Drawing.SystemColors.Window
        Me.Mese8.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Mese8.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Mese8.Location = New System.Drawing.Point(906, 147)
        Me.Mese8.Margin = New System.Windows.Forms.Padding(4)
        Me.Mese8.MaxLength = 0
        Me.Mese8.Name = "Mese8"
        Me.Mese8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Mese8.Size = New System.Drawing.Size(80, 20)
        Me.Mese8.TabIndex = 15
        Me.Mese8.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Mese9
        '
        Me.Mese9.AcceptsReturn = True
        Me.Mese9.BackColor = System.Drawing.SystemColors.Window
        Me.Mese9.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Mese9.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Mese9.Location = New System.Drawing.Point(986, 147)
        Me.Mese9.Margin = New System.Windows.Forms.Padding(4)
        Me.Mese9.MaxLength = 0
        Me.Mese9.Name = "Mese9"
        Me.Mese9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Mese9.Size = New System.Drawing.Size(80, 20)
        Me.Mese9.TabIndex = 16
        Me.Mese9.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Mese10
        '
        Me.Mese10.AcceptsReturn = True
        Me.Mese10.BackColor = System.Drawing.SystemColors.Window
        Me.Mese10.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Mese10.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Mese10.Location = New System.Drawing.Point(1066, 147)
        Me.Mese10.Margin = New System.Windows.Forms.Padding(4)
        Me.Mese10.MaxLength = 0
        Me.Mese10.Name = "Mese10"
        Me.Mese10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Mese10.Size = New System.Drawing.Size(80, 20)
        Me.Mese10.TabIndex = 17
        Me.Mese10.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Mese11
        '
        Me.Mese11.AcceptsReturn = True
        Me.Mese11.BackColor = System.Drawing.SystemColors.Window
        Me.Mese11.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Mese11.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Mese11.Location = New System.Drawing.Point(1146, 147)
        Me.Mese11.Margin = New System.Windows.Forms.Padding(4)
        Me.Mese11.MaxLength = 0
        Me.Mese11.Name = "Mese11"
        Me.Mese11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Mese11.Size = New System.Drawing.Size(80, 20)
        Me.Mese11.TabIndex = 18
        Me.Mese11.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Curr
        '
        Me.Curr.AcceptsReturn = True
        Me.Curr.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Curr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Curr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Curr.Location = New System.Drawing.Point(595, 36)
        Me.Curr.Margin = New System.Windows.Forms.Padding(4)
        Me.Curr.MaxLength = 0
        Me.Curr.Name = "Curr"
        Me.Curr.ReadOnly = True
        Me.Curr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Curr.Size = New System.Drawing.Size(51, 20)
        Me.Curr.TabIndex = 54
        Me.Curr.TabStop = False
        Me.Curr.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Frame4
        '
        Me.Frame4.BackColor = System.Drawing.SystemColors.Control
        Me.Frame4.Controls.Add(Me.ContributoDonorInseriti)
        Me.Frame4.Controls.Add(Me.ContributoDonor)
        Me.Frame4.Controls.Add(Me.lblLabels4)
        Me.Frame4.Controls.Add(Me.lblLabels5)
        Me.Frame4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Frame4.Location = New System.Drawing.Point(1101, 32)
        Me.Frame4.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame4.Size = New System.Drawing.Size(429, 49)
        Me.Frame4.TabIndex = 32
        Me.Frame4.TabStop = False
        Me.Frame4.Text = "Grants donor"
        '
        'ContributoDonorInseriti
        '
        Me.ContributoDonorInseriti.AcceptsReturn = True
        Me.ContributoDonorInseriti.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ContributoDonorInseriti.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ContributoDonorInseriti.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ContributoDonorInseriti.Location = New System.Drawing.Point(302, 20)
        Me.ContributoDonorInseriti.Margin = New System.Windows.Forms.Padding(4)
        Me.ContributoDonorInseriti.MaxLength = 0
        Me.ContributoDonorInseriti.Name = "ContributoDonorInseriti"
        Me.ContributoDonorInseriti.ReadOnly = True
        Me.ContributoDonorInseriti.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ContributoDonorInseriti.Size = New System.Drawing.Size(115, 20)
        Me.ContributoDonorInseriti.TabIndex = 35
        Me.ContributoDonorInseriti.TabStop = False
        Me.ContributoDonorInseriti.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ContributoDonor
        '
        Me.ContributoDonor.AcceptsReturn = True
        Me.ContributoDonor.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ContributoDonor.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ContributoDonor.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ContributoDonor.Location = New System.Drawing.Point(102, 20)
        Me.ContributoDonor.Margin = New System.Windows.Forms.Padding(4)
        Me.ContributoDonor.MaxLength = 0
        Me.ContributoDonor.Name = "ContributoDonor"
        Me.ContributoDonor.ReadOnly = True
        Me.ContributoDonor.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ContributoDonor.Size = New System.Drawing.Size(115, 20)
        Me.ContributoDonor.TabIndex = 33
        Me.ContributoDonor.TabStop = False
        Me.ContributoDonor.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'lblLabels4
        '
        Me.lblLabels4.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels4.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels4.Location = New System.Drawing.Point(219, 23)
        Me.lblLabels4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLabels4.Name = "lblLabels4"
        Me.lblLabels4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels4.Size = New System.Drawing.Size(81, 15)
        Me.lblLabels4.TabIndex = 36
        Me.lblLabels4.Text = "Entered"
        Me.lblLabels4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblLabels5
        '
        Me.lblLabels5.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels5.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels5.Location = New System.Drawing.Point(12, 23)
        Me.lblLabels5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLabels5.Name = "lblLabels5"
        Me.lblLabels5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels5.Size = New System.Drawing.Size(88, 15)
        Me.lblLabels5.TabIndex = 34
        Me.lblLabels5.Text = "To enter"
        Me.lblLabels5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Command3
        '
        Me.Command3.BackColor = System.Drawing.SystemColors.Control
        Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command3.Image = CType(resources.GetObject("Command3.Image"), System.Drawing.Image)
        Me.Command3.Location = New System.Drawing.Point(1344, 110)
        Me.Command3.Margin = New System.Windows.Forms.Padding(4)
        Me.Command3.Name = "Command3"
        Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command3.Size = New System.Drawing.Size(93, 59)
        Me.Command3.TabIndex = 23
        Me.Command3.TabStop = False
        Me.Command3.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command3.UseVisualStyleBackColor = False
        '
        'Descrizione
        '
        Me.Descrizione.AcceptsReturn = True
        Me.Descrizione.BackColor = System.Drawing.SystemColors.Window
        Me.Descrizione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Descrizione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Descrizione.Location = New System.Drawing.Point(580, 88)
        Me.Descrizione.Margin = New System.Windows.Forms.Padding(4)
        Me.Descrizione.MaxLength = 50
        Me.Descrizione.Name = "Descrizione"
        Me.Descrizione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Descrizione.Size = New System.Drawing.Size(544, 20)
        Me.Descrizione.TabIndex = 4
        '
        'Importo
        '
        Me.Importo.AcceptsReturn = True
        Me.Importo.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Importo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Importo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Importo.Location = New System.Drawing.Point(69, 147)
        Me.Importo.Margin = New System.Windows.Forms.Padding(4)
        Me.Importo.MaxLength = 0
        Me.Importo.Name = "Importo"
        Me.Importo.ReadOnly = True
        Me.Importo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Importo.Size = New System.Drawing.Size(117, 20)
        Me.Importo.TabIndex = 6
        Me.Importo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Command35
        '
        Me.Command35.BackColor = System.Drawing.SystemColors.Control
        Me.Command35.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command35.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command35.Image = CType(resources.GetObject("Command35.Image"), System.Drawing.Image)
        Me.Command35.Location = New System.Drawing.Point(1437, 110)
        Me.Command35.Margin = New System.Windows.Forms.Padding(4)
        Me.Command35.Name = "Command35"
        Me.Command35.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command35.Size = New System.Drawing.Size(93, 59)
        Me.Command35.TabIndex = 20
        Me.Command35.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command35.UseVisualStyleBackColor = False
        '
        'DataGrid1
        '
        Me.DataGrid1.AllowUserToAddRows = False
        Me.DataGrid1.AllowUserToDeleteRows = False
        Me.DataGrid1.AllowUserToOrderColumns = True
        Me.DataGrid1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGrid1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DataGrid1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGrid1.Location = New System.Drawing.Point(5, 176)
        Me.DataGrid1.Margin = New System.Windows.Forms.Padding(4)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.ReadOnly = True
        Me.DataGrid1.RowHeadersWidth = 20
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
        Me.DataGrid1.Size = New System.Drawing.Size(1527, 641)
        Me.DataGrid1.StandardTab = True
        Me.DataGrid1.TabIndex = 19
        Me.DataGrid1.TabStop = False
        Me.DataGrid1.VirtualMode = True
        '
        'ComboSede
        '
        Me.ComboSede.FormattingEnabled = True
        Me.ComboSede.Location = New System.Drawing.Point(346, 88)
        Me.ComboSede.Margin = New System.Windows.Forms.Padding(4)
        Me.ComboSede.Name = "ComboSede"
        Me.ComboSede.Size = New System.Drawing.Size(137, 21)
        Me.ComboSede.TabIndex = 3
        '
        'DcValuta
        '
        Me.DcValuta.FormattingEnabled = True
        Me.DcValuta.Location = New System.Drawing.Point(7, 145)
        Me.DcValuta.Margin = New System.Windows.Forms.Padding(4)
        Me.DcValuta.Name = "DcValuta"
        Me.DcValuta.Size = New System.Drawing.Size(62, 21)
        Me.DcValuta.TabIndex = 5
        '
        'DcProgetto
        '
        Me.DcProgetto.FormattingEnabled = True
        Me.DcProgetto.Location = New System.Drawing.Point(200, 36)
        Me.DcProgetto.Margin = New System.Windows.Forms.Padding(4)
        Me.DcProgetto.Name = "DcProgetto"
        Me.DcProgetto.Size = New System.Drawing.Size(379, 21)
        Me.DcProgetto.TabIndex = 1
        '
        'DcTipoContributo
        '
        Me.DcTipoContributo.FormattingEnabled = True
        Me.DcTipoContributo.Location = New System.Drawing.Point(115, 88)
        Me.DcTipoContributo.Margin = New System.Windows.Forms.Padding(4)
        Me.DcTipoContributo.Name = "DcTipoContributo"
        Me.DcTipoContributo.Size = New System.Drawing.Size(153, 21)
        Me.DcTipoContributo.TabIndex = 2
        '
        'Label33
        '
        Me.Label33.BackColor = System.Drawing.SystemColors.Control
        Me.Label33.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label33.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label33.Location = New System.Drawing.Point(9, 39)
        Me.Label33.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label33.Name = "Label33"
        Me.Label33.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label33.Size = New System.Drawing.Size(55, 15)
        Me.Label33.TabIndex = 67
        Me.Label33.Text = "Year"
        '
        'lblLabels9
        '
        Me.lblLabels9.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels9.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels9.Location = New System.Drawing.Point(266, 128)
        Me.lblLabels9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLabels9.Name = "lblLabels9"
        Me.lblLabels9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels9.Size = New System.Drawing.Size(80, 15)
        Me.lblLabels9.TabIndex = 66
        Me.lblLabels9.Text = "Jan"
        Me.lblLabels9.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblLabels10
        '
        Me.lblLabels10.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels10.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels10.Location = New System.Drawing.Point(346, 128)
        Me.lblLabels10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLabels10.Name = "lblLabels10"
        Me.lblLabels10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels10.Size = New System.Drawing.Size(80, 15)
        Me.lblLabels10.TabIndex = 65
        Me.lblLabels10.Text = "Feb"
        Me.lblLabels10.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblLabels11
        '
        Me.lblLabels11.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels11.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels11.Location = New System.Drawing.Point(426, 128)
        Me.lblLabels11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLabels11.Name = "lblLabels11"
        Me.lblLabels11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels11.Size = New System.Drawing.Size(80, 15)
        Me.lblLabels11.TabIndex = 64
        Me.lblLabels11.Text = "Mar"
        Me.lblLabels11.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblLabels12
        '
        Me.lblLabels12.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels12.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels12.Location = New System.Drawing.Point(506, 128)
        Me.lblLabels12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLabels12.Name = "lblLabels12"
        Me.lblLabels12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels12.Size = New System.Drawing.Size(80, 15)
        Me.lblLabels12.TabIndex = 63
        Me.lblLabels12.Text = "Apr"
        Me.lblLabels12.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblLabels13
        '
        Me.lblLabels13.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels13.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels13.Location = New System.Drawing.Point(586, 128)
        Me.lblLabels13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLabels13.Name = "lblLabels13"
        Me.lblLabels13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels13.Size = New System.Drawing.Size(80, 15)
        Me.lblLabels13.TabIndex = 62
        Me.lblLabels13.Text = "May"
        Me.lblLabels13.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblLabels14
        '
        Me.lblLabels14.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels14.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels14.Location = New System.Drawing.Point(666, 128)
        Me.lblLabels14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLabels14.Name = "lblLabels14"
        Me.lblLabels14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels14.Size = New System.Drawing.Size(80, 15)
        Me.lblLabels14.TabIndex = 61
        Me.lblLabels14.Text = "Jun"
        Me.lblLabels14.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblLabels15
        '
        Me.lblLabels15.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels15.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels15.Location = New System.Drawing.Point(746, 128)
        Me.lblLabels15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLabels15.Name = "lblLabels15"
        Me.lblLabels15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels15.Size = New System.Drawing.Size(80, 15)
        Me.lblLabels15.TabIndex = 60
        Me.lblLabels15.Text = "Jul"
        Me.lblLabels15.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblLabels16
        '
        Me.lblLabels16.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels16.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels16.Location = New System.Drawing.Point(826, 128)
        Me.lblLabels16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLabels16.Name = "lblLabels16"
        Me.lblLabels16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels16.Size = New System.Drawing.Size(80, 15)
        Me.lblLabels16.TabIndex = 59
        Me.lblLabels16.Text = "Aug"
        Me.lblLabels16.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblLabels17
        '
        Me.lblLabels17.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels17.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels17.Location = New System.Drawing.Point(906, 128)
        Me.lblLabels17.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLabels17.Name = "lblLabels17"
        Me.lblLabels17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels17.Size = New System.Drawing.Size(80, 15)
        Me.lblLabels17.TabIndex = 58
        Me.lblLabels17.Text = "Sep"
        Me.lblLabels17.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblLabels18
        '
        Me.lblLabels18.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels18.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels18.Location = New System.Drawing.Point(986, 128)
        Me.lblLabels18.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLabels18.Name = "lblLabels18"
        Me.lblLabels18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels18.Size = New System.Drawing.Size(80, 15)
        Me.lblLabels18.TabIndex = 57
        Me.lblLabels18.Text = "Oct"
        Me.lblLabels18.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblLabels19
        '
        Me.lblLabels19.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels19.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels19.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels19.Location = New System.Drawing.Point(1066, 128)
        Me.lblLabels19.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLabels19.Name = "lblLabels19"
        Me.lblLabels19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels19.Size = New System.Drawing.Size(80, 15)
        Me.lblLabels19.TabIndex = 56
        Me.lblLabels19.Text = "Nov"
        Me.lblLabels19.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lblLabels20
        '
        Me.lblLabels20.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels20.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels20.Location = New System.Drawing.Point(1146, 128)
        Me.lblLabels20.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLabels20.Name = "lblLabels20"
        Me.lblLabels20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels20.Size = New System.Drawing.Size(80, 15)
        Me.lblLabels20.TabIndex = 55
        Me.lblLabels20.Text = "Dec"
        Me.lblLabels20.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(4, 128)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(65, 15)
        Me.Label8.TabIndex = 46
        Me.Label8.Text = "Currency"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(270, 91)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(76, 15)
        Me.Label2.TabIndex = 45
        Me.Label2.Text = "Where"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(9, 91)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(119, 15)
        Me.Label6.TabIndex = 31
        Me.Label6.Text = "Kind of contribution"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(128, 39)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(108, 15)
        Me.Label1.TabIndex = 25
        Me.Label1.Text = "Project"
        '
        'lblLabels21
        '
        Me.lblLabels21.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels21.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels21.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels21.Location = New System.Drawing.Point(483, 91)
        Me.lblLabels21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLabels21.Name = "lblLabels21"
        Me.lblLabels21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels21.Size = New System.Drawing.Size(97, 15)
        Me.lblLabels21.TabIndex = 22
        Me.lblLabels21.Text = "Description"
        Me.lblLabels21.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblLabels22
        '
        Me.lblLabels22.BackColor = System.Drawing.SystemColors.Control
        Me.lblLabels22.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblLabels22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lblLabels22.Location = New System.Drawing.Point(69, 128)
        Me.lblLabels22.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblLabels22.Name = "lblLabels22"
        Me.lblLabels22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblLabels22.Size = New System.Drawing.Size(119, 15)
        Me.lblLabels22.TabIndex = 21
        Me.lblLabels22.Text = "Total"
        Me.lblLabels22.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(-23, -1)
        Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(1580, 31)
        Me.Label21.TabIndex = 24
        Me.Label21.Text = "Enter contributions to the projects"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DcBitem2
        '
        Me.DcBitem2.FormattingEnabled = True
        Me.DcBitem2.Location = New System.Drawing.Point(115, 62)
        Me.DcBitem2.Margin = New System.Windows.Forms.Padding(4)
        Me.DcBitem2.Name = "DcBitem2"
        Me.DcBitem2.Size = New System.Drawing.Size(464, 21)
        Me.DcBitem2.TabIndex = 75
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(9, 64)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(98, 15)
        Me.Label7.TabIndex = 76
        Me.Label7.Text = "Account"
        '
        'Precedente
        '
        Me.Precedente.AcceptsReturn = True
        Me.Precedente.BackColor = System.Drawing.SystemColors.Window
        Me.Precedente.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Precedente.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Precedente.Location = New System.Drawing.Point(186, 147)
        Me.Precedente.Margin = New System.Windows.Forms.Padding(4)
        Me.Precedente.MaxLength = 0
        Me.Precedente.Name = "Precedente"
        Me.Precedente.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Precedente.Size = New System.Drawing.Size(80, 20)
        Me.Precedente.TabIndex = 78
        Me.Precedente.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(186, 128)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(80, 15)
        Me.Label3.TabIndex = 79
        Me.Label3.Text = "Prev"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'ProventiPartnerPFin
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1535, 905)
        Me.Controls.Add(Me.Precedente)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.DcBitem2)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.ComboLingua)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.Anno)
        Me.Controls.Add(Me.Mese0)
        Me.Controls.Add(Me.Mese1)
        Me.Controls.Add(Me.Mese2)
        Me.Controls.Add(Me.Mese3)
        Me.Controls.Add(Me.Mese4)
        Me.Controls.Add(Me.Mese5)
        Me.Controls.Add(Me.Mese6)
        Me.Controls.Add(Me.Mese7)
        Me.Controls.Add(Me.Mese8)
        Me.Controls.Add(Me.Mese9)
        Me.Controls.Add(Me.Mese10)
        Me.Controls.Add(Me.Mese11)
        Me.Controls.Add(Me.Curr)
        Me.Controls.Add(Me.Frame4)
        Me.Controls.Add(Me.Command3)
        Me.Controls.Add(Me.Descrizione)
        Me.Controls.Add(Me.Importo)
        Me.Controls.Add(Me.Command35)
        Me.Controls.Add(Me.DataGrid1)
        Me.Controls.Add(Me.ComboSede)
        Me.Controls.Add(Me.DcValuta)
        Me.Controls.Add(Me.DcProgetto)
        Me.Controls.Add(Me.DcTipoContributo)
        Me.Controls.Add(Me.Label33)
        Me.Controls.Add(Me.lblLabels9)
        Me.Controls.Add(Me.lblLabels10)
        Me.Controls.Add(Me.lblLabels11)
        Me.Controls.Add(Me.lblLabels12)
        Me.Controls.Add(Me.lblLabels13)
        Me.Controls.Add(Me.lblLabels14)
        Me.Controls.Add(Me.lblLabels15)
        Me.Controls.Add(Me.lblLabels16)
        Me.Controls.Add(Me.lblLabels17)
        Me.Controls.Add(Me.lblLabels18)
        Me.Controls.Add(Me.lblLabels19)
        Me.Controls.Add(Me.lblLabels20)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblLabels21)
        Me.Controls.Add(Me.lblLabels22)
        Me.Controls.Add(Me.Label21)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "ProventiPartnerPFin"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Frame4.ResumeLayout(False)
        Me.Frame4.PerformLayout()
        CType(Me.ProventiPartners, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        InitializeDataGridView(Me.DataGrid1)
        Me.PerformLayout()

    End Sub
    Public WithEvents DcBitem2 As System.Windows.Forms.ComboBox
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Precedente As System.Windows.Forms.TextBox
    Public WithEvents Label3 As System.Windows.Forms.Label
End Class
