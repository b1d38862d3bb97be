<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ImportaDaFileXlsDaltalor
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents Valuta As System.Windows.Forms.ComboBox
    Public WithEvents Combo2 As System.Windows.Forms.ComboBox
    Public WithEvents DataCombo2 As System.Windows.Forms.ComboBox
    Public WithEvents DCBItem1 As System.Windows.Forms.ComboBox
    Public WithEvents DcBitem2 As System.Windows.Forms.ComboBox
    Public WithEvents DcBItem3 As System.Windows.Forms.ComboBox
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Frame4 As System.Windows.Forms.GroupBox
    Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Public WithEvents ComboSede As System.Windows.Forms.ComboBox
    Public WithEvents ComboSedeAmm As System.Windows.Forms.ComboBox
    Public WithEvents DcProgetto As System.Windows.Forms.ComboBox
    Public WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents txtFileZippato As System.Windows.Forms.TextBox
    Public WithEvents txtFileOrigine As System.Windows.Forms.TextBox
    Public WithEvents Campi_xls As New System.Data.DataTable
    Public WithEvents DataGrid2 As System.Windows.Forms.DataGridView
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ImportaDaFileXlsDaltalor))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.Frame4 = New System.Windows.Forms.GroupBox()
        Me.Valuta = New System.Windows.Forms.ComboBox()
        Me.Combo2 = New System.Windows.Forms.ComboBox()
        Me.DataCombo2 = New System.Windows.Forms.ComboBox()
        Me.DCBItem1 = New System.Windows.Forms.ComboBox()
        Me.DcBitem2 = New System.Windows.Forms.ComboBox()
        Me.DcBItem3 = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.ComboSede = New System.Windows.Forms.ComboBox()
        Me.ComboSedeAmm = New System.Windows.Forms.ComboBox()
        Me.DcProgetto = New System.Windows.Forms.ComboBox()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.txtFileZippato = New System.Windows.Forms.TextBox()
        Me.txtFileOrigine = New System.Windows.Forms.TextBox()
        Me.DataGrid2 = New System.Windows.Forms.DataGridView()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Frame2.SuspendLayout()
        Me.Frame4.SuspendLayout()
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.Command4)
        Me.Frame2.Controls.Add(Me.Command2)
        Me.Frame2.Controls.Add(Me.Frame4)
        Me.Frame2.Controls.Add(Me.ProgressBar1)
        Me.Frame2.Controls.Add(Me.ComboSede)
        Me.Frame2.Controls.Add(Me.ComboSedeAmm)
        Me.Frame2.Controls.Add(Me.DcProgetto)
        Me.Frame2.Controls.Add(Me.Label22)
        Me.Frame2.Controls.Add(Me.Label6)
        Me.Frame2.Controls.Add(Me.Label5)
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(4, 532)
        Me.Frame2.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(993, 236)
        Me.Frame2.TabIndex = 11
        Me.Frame2.TabStop = False
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
        Me.Command4.Location = New System.Drawing.Point(725, 149)
        Me.Command4.Margin = New System.Windows.Forms.Padding(4)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(247, 70)
        Me.Command4.TabIndex = 22
        Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command4.UseVisualStyleBackColor = False
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
        Me.Command2.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command2.Location = New System.Drawing.Point(725, 79)
        Me.Command2.Margin = New System.Windows.Forms.Padding(4)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(247, 70)
        Me.Command2.TabIndex = 19
        Me.Command2.Text = "Import"
        Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command2.UseVisualStyleBackColor = False
        '
        'Frame4
        '
        Me.Frame4.BackColor = System.Drawing.SystemColors.Control
        Me.Frame4.Controls.Add(Me.Valuta)
        Me.Frame4.Controls.Add(Me.Combo2)
        Me.Frame4.Controls.Add(Me.DataCombo2)
        Me.Frame4.Controls.Add(Me.DCBItem1)
        Me.Frame4.Controls.Add(Me.DcBitem2)
        Me.Frame4.Controls.Add(Me.DcBItem3)
        Me.Frame4.Controls.Add(Me.Label10)
        Me.Frame4.Controls.Add(Me.Label9)
        Me.Frame4.Controls.Add(Me.Label7)
        Me.Frame4.Controls.Add(Me.Label1)
        Me.Frame4.Controls.Add(Me.Label4)
        Me.Frame4.Controls.Add(Me.Label8)
        Me.Frame4.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
        Me.Frame4.Location = New System.Drawing.Point(11, 69)
        Me.Frame4.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame4.Name = "Frame4"
        Me.Frame4.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame4.Size = New System.Drawing.Size(695, 159)
        Me.Frame4.TabIndex = 12
        Me.Frame4.TabStop = False
        Me.Frame4.Text = "Budget Items"
        '
        'Valuta
        '
        Me.Valuta.BackColor = System.Drawing.SystemColors.Window
        Me.Valuta.Cursor = System.Windows.Forms.Cursors.Default
        Me.Valuta.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Valuta.Location = New System.Drawing.Point(171, 20)
        Me.Valuta.Margin = New System.Windows.Forms.Padding(4)
        Me.Valuta.Name = "Valuta"
        Me.Valuta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Valuta.Size = New System.Drawing.Size(96, 21)
        Me.Valuta.TabIndex = 17
        '
        'Combo2
        '
        Me.Combo2.BackColor = System.Drawing.SystemColors.Window
        Me.Combo2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Combo2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo2.Location = New System.Drawing.Point(412, 20)
        Me.Combo2.Margin = New System.Windows.Forms.Padding(4)
        Me.Combo2.Name = "Combo2"
        Me.Combo2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo2.Size = New System.Drawing.Size(96, 21)
        Me.Combo2.TabIndex = 15
        '
        'DataCombo2
        '
        Me.DataCombo2.FormattingEnabled = True
        Me.DataCombo2.Location = New System.Drawing.Point(171, 116)
        Me.DataCombo2.Margin = New System.Windows.Forms.Padding(4)
        Me.DataCombo2.Name = "DataCombo2"
        Me.DataCombo2.Size = New System.Drawing.Size(337, 21)
        Me.DataCombo2.TabIndex = 7
        '
        'DCBItem1
        '
        Me.DCBItem1.FormattingEnabled = True
        Me.DCBItem1.Location = New System.Drawing.Point(171, 44)
        Me.DCBItem1.Margin = New System.Windows.Forms.Padding(4)
        Me.DCBItem1.Name = "DCBItem1"
        Me.DCBItem1.Size = New System.Drawing.Size(337, 21)
        Me.DCBItem1.TabIndex = 4
        '
        'DcBitem2
        '
        Me.DcBitem2.FormattingEnabled = True
        Me.DcBitem2.Location = New System.Drawing.Point(171, 68)
        Me.DcBitem2.Margin = New System.Windows.Forms.Padding(4)
        Me.DcBitem2.Name = "DcBitem2"
        Me.DcBitem2.Size = New System.Drawing.Size(337, 21)
        Me.DcBitem2.TabIndex = 5
        '
        'DcBItem3
        '
        Me.DcBItem3.FormattingEnabled = True
        Me.DcBItem3.Location = New System.Drawing.Point(171, 92)
        Me.DcBItem3.Margin = New System.Windows.Forms.Padding(4)
        Me.DcBItem3.Name = "DcBItem3"
        Me.DcBItem3.Size = New System.Drawing.Size(337, 21)
        Me.DcBItem3.TabIndex = 6
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
        Me.Label10.Location = New System.Drawing.Point(11, 119)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(152, 15)
        Me.Label10.TabIndex = 26
        Me.Label10.Text = "Debitor/Creditor"
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
        Me.Label9.Location = New System.Drawing.Point(11, 71)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(215, 15)
        Me.Label9.TabIndex = 25
        Me.Label9.Text = "Bank Account"
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
        Me.Label7.Location = New System.Drawing.Point(11, 47)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(215, 15)
        Me.Label7.TabIndex = 24
        Me.Label7.Text = "SAFE Account"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
        Me.Label1.Location = New System.Drawing.Point(11, 23)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(161, 15)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "Curr received"
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
        Me.Label4.Location = New System.Drawing.Point(277, 23)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(127, 15)
        Me.Label4.TabIndex = 16
        Me.Label4.Text = "C/Account to load"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
        Me.Label8.Location = New System.Drawing.Point(11, 95)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(215, 15)
        Me.Label8.TabIndex = 13
        Me.Label8.Text = "Voucher/P. Contribution"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(8, 192)
        Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(4)
        Me.ProgressBar1.Maximum = 10000
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(721, 9)
        Me.ProgressBar1.TabIndex = 23
        '
        'ComboSede
        '
        Me.ComboSede.FormattingEnabled = True
        Me.ComboSede.Location = New System.Drawing.Point(404, 37)
        Me.ComboSede.Margin = New System.Windows.Forms.Padding(4)
        Me.ComboSede.Name = "ComboSede"
        Me.ComboSede.Size = New System.Drawing.Size(176, 21)
        Me.ComboSede.TabIndex = 1
        '
        'ComboSedeAmm
        '
        Me.ComboSedeAmm.FormattingEnabled = True
        Me.ComboSedeAmm.Location = New System.Drawing.Point(579, 37)
        Me.ComboSedeAmm.Margin = New System.Windows.Forms.Padding(4)
        Me.ComboSedeAmm.Name = "ComboSedeAmm"
        Me.ComboSedeAmm.Size = New System.Drawing.Size(153, 21)
        Me.ComboSedeAmm.TabIndex = 2
        '
        'DcProgetto
        '
        Me.DcProgetto.FormattingEnabled = True
        Me.DcProgetto.Location = New System.Drawing.Point(11, 37)
        Me.DcProgetto.Margin = New System.Windows.Forms.Padding(4)
        Me.DcProgetto.Name = "DcProgetto"
        Me.DcProgetto.Size = New System.Drawing.Size(393, 21)
        Me.DcProgetto.TabIndex = 0
        '
        'Label22
        '
        Me.Label22.BackColor = System.Drawing.SystemColors.Control
        Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label22.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
        Me.Label22.Location = New System.Drawing.Point(404, 20)
        Me.Label22.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label22.Size = New System.Drawing.Size(151, 15)
        Me.Label22.TabIndex = 21
        Me.Label22.Text = "Branch"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
        Me.Label6.Location = New System.Drawing.Point(579, 20)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(161, 15)
        Me.Label6.TabIndex = 20
        Me.Label6.Text = "Field"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
        Me.Label5.Location = New System.Drawing.Point(11, 20)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(151, 15)
        Me.Label5.TabIndex = 14
        Me.Label5.Text = "Project"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.BottomLeft
        '
        'txtFileZippato
        '
        Me.txtFileZippato.AcceptsReturn = True
        Me.txtFileZippato.BackColor = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.txtFileZippato.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFileZippato.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFileZippato.Location = New System.Drawing.Point(164, 43)
        Me.txtFileZippato.Margin = New System.Windows.Forms.Padding(4)
        Me.txtFileZippato.MaxLength = 0
        Me.txtFileZippato.Name = "txtFileZippato"
        Me.txtFileZippato.ReadOnly = True
        Me.txtFileZippato.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFileZippato.Size = New System.Drawing.Size(789, 20)
        Me.txtFileZippato.TabIndex = 10
        Me.txtFileZippato.TabStop = False
        '
        'txtFileOrigine
        '
        Me.txtFileOrigine.AcceptsReturn = True
        Me.txtFileOrigine.BackColor = System.Drawing.Color.Red
        Me.txtFileOrigine.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFileOrigine.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFileOrigine.Location = New System.Drawing.Point(117, 10)
        Me.txtFileOrigine.Margin = New System.Windows.Forms.Padding(4)
        Me.txtFileOrigine.MaxLength = 0
        Me.txtFileOrigine.Name = "txtFileOrigine"
        Me.txtFileOrigine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFileOrigine.Size = New System.Drawing.Size(213, 20)
        Me.txtFileOrigine.TabIndex = 8
        Me.txtFileOrigine.Visible = False
        '
        'DataGrid2
        '
        Me.DataGrid2.AllowUserToAddRows = False
        Me.DataGrid2.AllowUserToDeleteRows = False
        Me.DataGrid2.AllowUserToOrderColumns = True
        Me.DataGrid2.BackgroundColor = System.Drawing.Color.FromArgb(255, 255, 192)
        Me.DataGrid2.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.Single
        Me.DataGrid2.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGrid2.Location = New System.Drawing.Point(4, 79)
        Me.DataGrid2.Margin = New System.Windows.Forms.Padding(4)
        Me.DataGrid2.Name = "DataGrid2"
        Me.DataGrid2.ReadOnly = True
        Me.DataGrid2.RowHeadersWidth = 20
        Me.DataGrid2.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(255, 255, 192)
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
        Me.DataGrid2.Size = New System.Drawing.Size(993, 444)
        Me.DataGrid2.StandardTab = True
        Me.DataGrid2.TabIndex = 27
        Me.DataGrid2.TabStop = False
        Me.DataGrid2.VirtualMode = True
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
        Me.Label3.Location = New System.Drawing.Point(4, 46)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(108, 15)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "XLS files"
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(128, 128, 255)
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(-183, 0)
        Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(1367, 31)
        Me.Label21.TabIndex = 3
        Me.Label21.Text = "Import Bookkeeping from Excel"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'ImportaDaFileXlsDaltalor
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1000, 771)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.txtFileZippato)
        Me.Controls.Add(Me.txtFileOrigine)
        Me.Controls.Add(Me.DataGrid2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label21)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "ImportaDaFileXlsDaltalor"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Frame2.ResumeLayout(False)
        Me.Frame4.ResumeLayout(False)
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
