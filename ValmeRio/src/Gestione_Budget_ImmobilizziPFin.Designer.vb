<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Gestione_Budget_ImmobilizziPFin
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
    Public WithEvents Command3 As System.Windows.Forms.Button
    Public WithEvents PrezzoBudget As System.Windows.Forms.TextBox
    Public WithEvents DescrizioneAttività As System.Windows.Forms.TextBox
    Public WithEvents StartDate As System.Windows.Forms.TextBox
    Public WithEvents s_budgetItem As System.Windows.Forms.TextBox
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
    Public WithEvents s_budgetapproved As System.Windows.Forms.TextBox
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents QuantitaBudget As System.Windows.Forms.TextBox
    Public WithEvents TotaleBudget As System.Windows.Forms.TextBox
    Public WithEvents Tasso As System.Windows.Forms.TextBox
    Public WithEvents ToaleEuro As System.Windows.Forms.TextBox
    Public WithEvents DataCombo4 As System.Windows.Forms.ComboBox
    Public WithEvents DataGrid2 As System.Windows.Forms.DataGridView
    Public WithEvents DCSede As System.Windows.Forms.ComboBox
    Public WithEvents DCConto As System.Windows.Forms.ComboBox
    Public WithEvents DCPagamento As System.Windows.Forms.ComboBox
    Public WithEvents Label15 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label23 As System.Windows.Forms.Label
    Public WithEvents Label26 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label20 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label17 As System.Windows.Forms.Label
    Public WithEvents Label18 As System.Windows.Forms.Label
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Public WithEvents DAttività As New System.Data.DataTable
    Public WithEvents DcProcAcq As System.Windows.Forms.ComboBox
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label25 As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Gestione_Budget_ImmobilizziPFin))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Command3 = New System.Windows.Forms.Button()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.PrezzoBudget = New System.Windows.Forms.TextBox()
        Me.DescrizioneAttività = New System.Windows.Forms.TextBox()
        Me.StartDate = New System.Windows.Forms.TextBox()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.s_budgetItem = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.s_budgetapproved = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.QuantitaBudget = New System.Windows.Forms.TextBox()
        Me.TotaleBudget = New System.Windows.Forms.TextBox()
        Me.Tasso = New System.Windows.Forms.TextBox()
        Me.ToaleEuro = New System.Windows.Forms.TextBox()
        Me.DataCombo4 = New System.Windows.Forms.ComboBox()
        Me.DataGrid2 = New System.Windows.Forms.DataGridView()
        Me.DCSede = New System.Windows.Forms.ComboBox()
        Me.DCConto = New System.Windows.Forms.ComboBox()
        Me.DCPagamento = New System.Windows.Forms.ComboBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.DcProcAcq = New System.Windows.Forms.ComboBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Frame2.SuspendLayout()
        Me.Frame3.SuspendLayout()
        Me.Frame1.SuspendLayout()
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Command3
        '
        Me.Command3.BackColor = System.Drawing.SystemColors.Control
        Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command3.Image = CType(resources.GetObject("Command3.Image"), System.Drawing.Image)
        Me.Command3.Location = New System.Drawing.Point(992, 729)
        Me.Command3.Margin = New System.Windows.Forms.Padding(4)
        Me.Command3.Name = "Command3"
        Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command3.Size = New System.Drawing.Size(161, 70)
        Me.Command3.TabIndex = 35
        Me.Command3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command3.UseVisualStyleBackColor = False
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.PrezzoBudget)
        Me.Frame2.Controls.Add(Me.DescrizioneAttività)
        Me.Frame2.Controls.Add(Me.StartDate)
        Me.Frame2.Controls.Add(Me.Frame3)
        Me.Frame2.Controls.Add(Me.Frame1)
        Me.Frame2.Controls.Add(Me.QuantitaBudget)
        Me.Frame2.Controls.Add(Me.TotaleBudget)
        Me.Frame2.Controls.Add(Me.Tasso)
        Me.Frame2.Controls.Add(Me.ToaleEuro)
        Me.Frame2.Controls.Add(Me.DataCombo4)
        Me.Frame2.Controls.Add(Me.DataGrid2)
        Me.Frame2.Controls.Add(Me.DCSede)
        Me.Frame2.Controls.Add(Me.DCConto)
        Me.Frame2.Controls.Add(Me.DCPagamento)
        Me.Frame2.Controls.Add(Me.Label15)
        Me.Frame2.Controls.Add(Me.Label4)
        Me.Frame2.Controls.Add(Me.Label23)
        Me.Frame2.Controls.Add(Me.Label26)
        Me.Frame2.Controls.Add(Me.Label3)
        Me.Frame2.Controls.Add(Me.Label20)
        Me.Frame2.Controls.Add(Me.Label9)
        Me.Frame2.Controls.Add(Me.Label2)
        Me.Frame2.Controls.Add(Me.Label14)
        Me.Frame2.Controls.Add(Me.Label17)
        Me.Frame2.Controls.Add(Me.Label18)
        Me.Frame2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Frame2.Location = New System.Drawing.Point(0, 39)
        Me.Frame2.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(1324, 681)
        Me.Frame2.TabIndex = 14
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Assets"
        '
        'PrezzoBudget
        '
        Me.PrezzoBudget.AcceptsReturn = True
        Me.PrezzoBudget.BackColor = System.Drawing.SystemColors.Window
        Me.PrezzoBudget.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.PrezzoBudget.ForeColor = System.Drawing.SystemColors.WindowText
        Me.PrezzoBudget.Location = New System.Drawing.Point(403, 129)
        Me.PrezzoBudget.Margin = New System.Windows.Forms.Padding(4)
        Me.PrezzoBudget.MaxLength = 0
        Me.PrezzoBudget.Name = "PrezzoBudget"
        Me.PrezzoBudget.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.PrezzoBudget.Size = New System.Drawing.Size(107, 20)
        Me.PrezzoBudget.TabIndex = 7
        Me.PrezzoBudget.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DescrizioneAttività
        '
        Me.DescrizioneAttività.AcceptsReturn = True
        Me.DescrizioneAttività.BackColor = System.Drawing.SystemColors.Window
        Me.DescrizioneAttività.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DescrizioneAttività.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DescrizioneAttività.Location = New System.Drawing.Point(107, 46)
        Me.DescrizioneAttività.Margin = New System.Windows.Forms.Padding(4)
        Me.DescrizioneAttività.MaxLength = 255
        Me.DescrizioneAttività.Multiline = True
        Me.DescrizioneAttività.Name = "DescrizioneAttività"
        Me.DescrizioneAttività.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DescrizioneAttività.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.DescrizioneAttività.Size = New System.Drawing.Size(949, 59)
        Me.DescrizioneAttività.TabIndex = 3
        '
        'StartDate
        '
        Me.StartDate.AcceptsReturn = True
        Me.StartDate.BackColor = System.Drawing.SystemColors.Window
        Me.StartDate.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.StartDate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.StartDate.Location = New System.Drawing.Point(107, 20)
        Me.StartDate.Margin = New System.Windows.Forms.Padding(4)
        Me.StartDate.MaxLength = 0
        Me.StartDate.Name = "StartDate"
        Me.StartDate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartDate.Size = New System.Drawing.Size(107, 20)
        Me.StartDate.TabIndex = 0
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.s_budgetItem)
        Me.Frame3.Controls.Add(Me.Label10)
        Me.Frame3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Frame3.Location = New System.Drawing.Point(1067, 59)
        Me.Frame3.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(225, 50)
        Me.Frame3.TabIndex = 30
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "Global Budget per Item"
        '
        's_budgetItem
        '
        Me.s_budgetItem.AcceptsReturn = True
        Me.s_budgetItem.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.s_budgetItem.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.s_budgetItem.ForeColor = System.Drawing.SystemColors.WindowText
        Me.s_budgetItem.Location = New System.Drawing.Point(75, 20)
        Me.s_budgetItem.Margin = New System.Windows.Forms.Padding(4)
        Me.s_budgetItem.MaxLength = 0
        Me.s_budgetItem.Name = "s_budgetItem"
        Me.s_budgetItem.ReadOnly = True
        Me.s_budgetItem.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.s_budgetItem.Size = New System.Drawing.Size(128, 20)
        Me.s_budgetItem.TabIndex = 31
        Me.s_budgetItem.TabStop = False
        Me.s_budgetItem.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(11, 20)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(65, 21)
        Me.Label10.TabIndex = 32
        Me.Label10.Text = "Total"
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.s_budgetapproved)
        Me.Frame1.Controls.Add(Me.Label6)
        Me.Frame1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Frame1.Location = New System.Drawing.Point(1067, 10)
        Me.Frame1.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(225, 50)
        Me.Frame1.TabIndex = 27
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Global Budget"
        '
        's_budgetapproved
        '
        Me.s_budgetapproved.AcceptsReturn = True
        Me.s_budgetapproved.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.s_budgetapproved.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.s_budgetapproved.ForeColor = System.Drawing.SystemColors.WindowText
        Me.s_budgetapproved.Location = New System.Drawing.Point(75, 20)
        Me.s_budgetapproved.Margin = New System.Windows.Forms.Padding(4)
        Me.s_budgetapproved.MaxLength = 0
        Me.s_budgetapproved.Name = "s_budgetapproved"
        Me.s_budgetapproved.ReadOnly = True
        Me.s_budgetapproved.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.s_budgetapproved.Size = New System.Drawing.Size(128, 20)
        Me.s_budgetapproved.TabIndex = 28
        Me.s_budgetapproved.TabStop = False
        Me.s_budgetapproved.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(11, 20)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(65, 21)
        Me.Label6.TabIndex = 29
        Me.Label6.Text = "Total"
        '
        'QuantitaBudget
        '
        Me.QuantitaBudget.AcceptsReturn = True
        Me.QuantitaBudget.BackColor = System.Drawing.SystemColors.Window
        Me.QuantitaBudget.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.QuantitaBudget.ForeColor = System.Drawing.SystemColors.WindowText
        Me.QuantitaBudget.Location = New System.Drawing.Point(283, 129)
        Me.QuantitaBudget.Margin = New System.Windows.Forms.Padding(4)
        Me.QuantitaBudget.MaxLength = 0
        Me.QuantitaBudget.Name = "QuantitaBudget"
        Me.QuantitaBudget.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.QuantitaBudget.Size = New System.Drawing.Size(107, 20)
        Me.QuantitaBudget.TabIndex = 6
        Me.QuantitaBudget.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TotaleBudget
        '
        Me.TotaleBudget.AcceptsReturn = True
        Me.TotaleBudget.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TotaleBudget.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TotaleBudget.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TotaleBudget.Location = New System.Drawing.Point(523, 129)
        Me.TotaleBudget.Margin = New System.Windows.Forms.Padding(4)
        Me.TotaleBudget.MaxLength = 0
        Me.TotaleBudget.Name = "TotaleBudget"
        Me.TotaleBudget.ReadOnly = True
        Me.TotaleBudget.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TotaleBudget.Size = New System.Drawing.Size(107, 20)
        Me.TotaleBudget.TabIndex = 8
        Me.TotaleBudget.TabStop = False
        Me.TotaleBudget.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Tasso
        '
        Me.Tasso.AcceptsReturn = True
        Me.Tasso.BackColor = System.Drawing.SystemColors.Window
        Me.Tasso.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Tasso.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Tasso.Location = New System.Drawing.Point(163, 129)
        Me.Tasso.Margin = New System.Windows.Forms.Padding(4)
        Me.Tasso.MaxLength = 0
        Me.Tasso.Name = "Tasso"
        Me.Tasso.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Tasso.Size = New System.Drawing.Size(107, 20)
        Me.Tasso.TabIndex = 5
        Me.Tasso.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ToaleEuro
        '
        Me.ToaleEuro.AcceptsReturn = True
        Me.ToaleEuro.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ToaleEuro.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ToaleEuro.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ToaleEuro.Location = New System.Drawing.Point(631, 129)
        Me.ToaleEuro.Margin = New System.Windows.Forms.Padding(4)
        Me.ToaleEuro.MaxLength = 0
        Me.ToaleEuro.Name = "ToaleEuro"
        Me.ToaleEuro.ReadOnly = True
        Me.ToaleEuro.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ToaleEuro.Size = New System.Drawing.Size(107, 20)
        Me.ToaleEuro.TabIndex = 9
        Me.ToaleEuro.TabStop = False
        Me.ToaleEuro.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DataCombo4
        '
        Me.DataCombo4.FormattingEnabled = True
        Me.DataCombo4.Location = New System.Drawing.Point(14, 127)
        Me.DataCombo4.Margin = New System.Windows.Forms.Padding(4)
        Me.DataCombo4.Name = "DataCombo4"
        Me.DataCombo4.Size = New System.Drawing.Size(105, 21)
        Me.DataCombo4.TabIndex = 4
        '
        'DataGrid2
        '
        Me.DataGrid2.AllowUserToAddRows = False
        Me.DataGrid2.AllowUserToDeleteRows = False
        Me.DataGrid2.AllowUserToOrderColumns = True
        Me.DataGrid2.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGrid2.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DataGrid2.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGrid2.Location = New System.Drawing.Point(11, 158)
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
        Me.DataGrid2.Size = New System.Drawing.Size(1303, 513)
        Me.DataGrid2.StandardTab = True
        Me.DataGrid2.TabIndex = 26
        Me.DataGrid2.TabStop = False
        Me.DataGrid2.VirtualMode = True
        '
        'DCSede
        '
        Me.DCSede.FormattingEnabled = True
        Me.DCSede.Location = New System.Drawing.Point(832, 19)
        Me.DCSede.Margin = New System.Windows.Forms.Padding(4)
        Me.DCSede.Name = "DCSede"
        Me.DCSede.Size = New System.Drawing.Size(169, 21)
        Me.DCSede.TabIndex = 2
        '
        'DCConto
        '
        Me.DCConto.FormattingEnabled = True
        Me.DCConto.Location = New System.Drawing.Point(310, 19)
        Me.DCConto.Margin = New System.Windows.Forms.Padding(4)
        Me.DCConto.Name = "DCConto"
        Me.DCConto.Size = New System.Drawing.Size(321, 21)
        Me.DCConto.TabIndex = 1
        '
        'DCPagamento
        '
        Me.DCPagamento.FormattingEnabled = True
        Me.DCPagamento.Location = New System.Drawing.Point(746, 128)
        Me.DCPagamento.Margin = New System.Windows.Forms.Padding(4)
        Me.DCPagamento.Name = "DCPagamento"
        Me.DCPagamento.Size = New System.Drawing.Size(321, 21)
        Me.DCPagamento.TabIndex = 10
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.SystemColors.Control
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label15.Location = New System.Drawing.Point(746, 112)
        Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(161, 15)
        Me.Label15.TabIndex = 37
        Me.Label15.Text = "Payment"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(769, 21)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(55, 21)
        Me.Label4.TabIndex = 36
        Me.Label4.Text = "Where"
        '
        'Label23
        '
        Me.Label23.BackColor = System.Drawing.SystemColors.Control
        Me.Label23.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label23.Location = New System.Drawing.Point(224, 21)
        Me.Label23.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label23.Name = "Label23"
        Me.Label23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label23.Size = New System.Drawing.Size(97, 21)
        Me.Label23.TabIndex = 34
        Me.Label23.Text = "Budget Item"
        '
        'Label26
        '
        Me.Label26.BackColor = System.Drawing.SystemColors.Control
        Me.Label26.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label26.Location = New System.Drawing.Point(11, 21)
        Me.Label26.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label26.Name = "Label26"
        Me.Label26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label26.Size = New System.Drawing.Size(97, 21)
        Me.Label26.TabIndex = 33
        Me.Label26.Text = "Date"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(11, 59)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(97, 21)
        Me.Label3.TabIndex = 25
        Me.Label3.Text = "Description"
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.SystemColors.Control
        Me.Label20.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label20.Location = New System.Drawing.Point(283, 112)
        Me.Label20.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label20.Size = New System.Drawing.Size(108, 15)
        Me.Label20.TabIndex = 24
        Me.Label20.Text = "Quantity"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(403, 112)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(108, 15)
        Me.Label9.TabIndex = 23
        Me.Label9.Text = "Unit Price"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(523, 112)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(108, 15)
        Me.Label2.TabIndex = 22
        Me.Label2.Text = "Total amount"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.SystemColors.Control
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label14.Location = New System.Drawing.Point(163, 112)
        Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(107, 15)
        Me.Label14.TabIndex = 21
        Me.Label14.Text = "Exchange Rate"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.SystemColors.Control
        Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label17.Location = New System.Drawing.Point(11, 112)
        Me.Label17.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label17.Size = New System.Drawing.Size(108, 15)
        Me.Label17.TabIndex = 20
        Me.Label17.Text = "Currency"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.SystemColors.Control
        Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label18.Location = New System.Drawing.Point(631, 112)
        Me.Label18.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(108, 15)
        Me.Label18.TabIndex = 19
        Me.Label18.Text = "Total in  Euro"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
        Me.Command2.Location = New System.Drawing.Point(1161, 729)
        Me.Command2.Margin = New System.Windows.Forms.Padding(4)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(161, 70)
        Me.Command2.TabIndex = 12
        Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command2.UseVisualStyleBackColor = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(0, 640)
        Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(4)
        Me.ProgressBar1.Maximum = 10000
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(729, 9)
        Me.ProgressBar1.TabIndex = 13
        Me.ProgressBar1.Visible = False
        '
        'DcProcAcq
        '
        Me.DcProcAcq.FormattingEnabled = True
        Me.DcProcAcq.Location = New System.Drawing.Point(127, 736)
        Me.DcProcAcq.Margin = New System.Windows.Forms.Padding(4)
        Me.DcProcAcq.Name = "DcProcAcq"
        Me.DcProcAcq.Size = New System.Drawing.Size(353, 21)
        Me.DcProcAcq.TabIndex = 38
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(0, 736)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(119, 21)
        Me.Label5.TabIndex = 39
        Me.Label5.Text = "Purchase procedures"
        '
        'Label25
        '
        Me.Label25.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label25.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.ForeColor = System.Drawing.Color.White
        Me.Label25.Location = New System.Drawing.Point(-9, 0)
        Me.Label25.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label25.Name = "Label25"
        Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label25.Size = New System.Drawing.Size(1345, 31)
        Me.Label25.TabIndex = 11
        Me.Label25.Text = "Budget for Assets"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Gestione_Budget_ImmobilizziPFin
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1325, 801)
        Me.Controls.Add(Me.Command3)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Command2)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.DcProcAcq)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label25)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, -4)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "Gestione_Budget_ImmobilizziPFin"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        Me.Frame3.ResumeLayout(False)
        Me.Frame3.PerformLayout()
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
