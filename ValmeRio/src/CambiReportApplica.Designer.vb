<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CambiReportApplica
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		Try
			If Disposing AndAlso components IsNot Nothing Then
				components.Dispose()
			End If
		Finally
			MyBase.Dispose(Disposing)
		End Try
	End Sub
	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer
    Public WithEvents Label45 As System.Windows.Forms.Label
	Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	Public WithEvents ProgressBar2 As System.Windows.Forms.ProgressBar
    Public WithEvents Option6 As System.Windows.Forms.RadioButton
    Public WithEvents Option4 As System.Windows.Forms.RadioButton
    Public WithEvents Option3 As System.Windows.Forms.RadioButton
    Public WithEvents Option2 As System.Windows.Forms.RadioButton
    Public WithEvents Option1 As System.Windows.Forms.RadioButton
    Public WithEvents Check2 As System.Windows.Forms.CheckBox
    Public WithEvents Option7 As System.Windows.Forms.RadioButton
    Public WithEvents Option8 As System.Windows.Forms.RadioButton
    Public WithEvents Option9 As System.Windows.Forms.RadioButton
    Public WithEvents DataInizio As System.Windows.Forms.TextBox
    Public WithEvents Check3 As System.Windows.Forms.CheckBox
    Public WithEvents DataFine As System.Windows.Forms.TextBox
    Public WithEvents DataGrid2 As System.Windows.Forms.DataGridView
    Public WithEvents Label26 As System.Windows.Forms.Label
    Public WithEvents CommandClose As System.Windows.Forms.Button
    Public WithEvents Label28 As System.Windows.Forms.Label
    Public WithEvents DCValute As System.Windows.Forms.ComboBox
    Public WithEvents Label31 As System.Windows.Forms.Label
    Public WithEvents Label29 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label36 As System.Windows.Forms.Label
    Public WithEvents DcProgettoL As System.Windows.Forms.ComboBox
    Public WithEvents Label51 As System.Windows.Forms.Label
    Public WithEvents Label50 As System.Windows.Forms.Label
    Public WithEvents Check51 As System.Windows.Forms.CheckBox
    Public WithEvents Check50 As System.Windows.Forms.CheckBox
    Friend WithEvents DataGridCambi As System.Windows.Forms.DataGridView
    Public WithEvents Button1 As System.Windows.Forms.Button
    Public WithEvents DcQuale As System.Windows.Forms.ComboBox
    Public WithEvents Label57 As System.Windows.Forms.Label

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim CellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim CellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CambiReportApplica))
        Dim CellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim CellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim CellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.ProgressBar2 = New System.Windows.Forms.ProgressBar()
        Me.Option6 = New System.Windows.Forms.RadioButton()
        Me.Option4 = New System.Windows.Forms.RadioButton()
        Me.Option3 = New System.Windows.Forms.RadioButton()
        Me.Option2 = New System.Windows.Forms.RadioButton()
        Me.Option1 = New System.Windows.Forms.RadioButton()
        Me.Check2 = New System.Windows.Forms.CheckBox()
        Me.Option7 = New System.Windows.Forms.RadioButton()
        Me.Option8 = New System.Windows.Forms.RadioButton()
        Me.Option9 = New System.Windows.Forms.RadioButton()
        Me.DataInizio = New System.Windows.Forms.TextBox()
        Me.Check3 = New System.Windows.Forms.CheckBox()
        Me.DataFine = New System.Windows.Forms.TextBox()
        Me.DataGrid2 = New System.Windows.Forms.DataGridView()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.CommandClose = New System.Windows.Forms.Button()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.DCValute = New System.Windows.Forms.ComboBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.DcProgettoL = New System.Windows.Forms.ComboBox()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.Label50 = New System.Windows.Forms.Label()
        Me.Check51 = New System.Windows.Forms.CheckBox()
        Me.Check50 = New System.Windows.Forms.CheckBox()
        Me.DataGridCambi = New System.Windows.Forms.DataGridView()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.DcQuale = New System.Windows.Forms.ComboBox()
        Me.Label57 = New System.Windows.Forms.Label()
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DataGridCambi, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label45
        '
        Me.Label45.BackColor = System.Drawing.SystemColors.Control
        Me.Label45.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Label45.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label45.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label45.Location = New System.Drawing.Point(424, 411)
        Me.Label45.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label45.Name = "Label45"
        Me.Label45.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label45.Size = New System.Drawing.Size(197, 16)
        Me.Label45.TabIndex = 119
        Me.Label45.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(2, 468)
        Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(4)
        Me.ProgressBar1.Maximum = 10000
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(617, 10)
        Me.ProgressBar1.TabIndex = 110
        '
        'ProgressBar2
        '
        Me.ProgressBar2.Location = New System.Drawing.Point(2, 458)
        Me.ProgressBar2.Margin = New System.Windows.Forms.Padding(4)
        Me.ProgressBar2.Maximum = 10000
        Me.ProgressBar2.Name = "ProgressBar2"
        Me.ProgressBar2.Size = New System.Drawing.Size(617, 10)
        Me.ProgressBar2.TabIndex = 111
        '
        'Option6
        '
        Me.Option6.BackColor = System.Drawing.SystemColors.Control
        Me.Option6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Option6.Location = New System.Drawing.Point(354, 366)
        Me.Option6.Margin = New System.Windows.Forms.Padding(4)
        Me.Option6.Name = "Option6"
        Me.Option6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option6.Size = New System.Drawing.Size(267, 20)
        Me.Option6.TabIndex = 7
        Me.Option6.Text = "Average Exch.Rate"
        Me.Option6.UseVisualStyleBackColor = False
        '
        'Option4
        '
        Me.Option4.BackColor = System.Drawing.SystemColors.Control
        Me.Option4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Option4.Location = New System.Drawing.Point(354, 344)
        Me.Option4.Margin = New System.Windows.Forms.Padding(4)
        Me.Option4.Name = "Option4"
        Me.Option4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option4.Size = New System.Drawing.Size(267, 20)
        Me.Option4.TabIndex = 6
        Me.Option4.Text = "OER"
        Me.Option4.UseVisualStyleBackColor = False
        '
        'Option3
        '
        Me.Option3.BackColor = System.Drawing.SystemColors.Control
        Me.Option3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Option3.Location = New System.Drawing.Point(410, 49)
        Me.Option3.Margin = New System.Windows.Forms.Padding(4)
        Me.Option3.Name = "Option3"
        Me.Option3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option3.Size = New System.Drawing.Size(160, 20)
        Me.Option3.TabIndex = 11
        Me.Option3.Text = "Fi.Fo.- Only Euro"
        Me.Option3.UseVisualStyleBackColor = False
        Me.Option3.Visible = False
        '
        'Option2
        '
        Me.Option2.BackColor = System.Drawing.SystemColors.Control
        Me.Option2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Option2.Location = New System.Drawing.Point(354, 322)
        Me.Option2.Margin = New System.Windows.Forms.Padding(4)
        Me.Option2.Name = "Option2"
        Me.Option2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option2.Size = New System.Drawing.Size(267, 20)
        Me.Option2.TabIndex = 5
        Me.Option2.Text = "Average InforEuro"
        Me.Option2.UseVisualStyleBackColor = False
        '
        'Option1
        '
        Me.Option1.BackColor = System.Drawing.SystemColors.Control
        Me.Option1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Option1.Location = New System.Drawing.Point(354, 300)
        Me.Option1.Margin = New System.Windows.Forms.Padding(4)
        Me.Option1.Name = "Option1"
        Me.Option1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option1.Size = New System.Drawing.Size(267, 20)
        Me.Option1.TabIndex = 4
        Me.Option1.Text = "InforEuro"
        Me.Option1.UseVisualStyleBackColor = False
        '
        'Check2
        '
        Me.Check2.BackColor = System.Drawing.SystemColors.Control
        Me.Check2.Checked = True
        Me.Check2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check2.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Check2.Location = New System.Drawing.Point(437, 97)
        Me.Check2.Margin = New System.Windows.Forms.Padding(4)
        Me.Check2.Name = "Check2"
        Me.Check2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check2.Size = New System.Drawing.Size(15, 16)
        Me.Check2.TabIndex = 114
        Me.Check2.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Check2.UseVisualStyleBackColor = False
        '
        'Option7
        '
        Me.Option7.BackColor = System.Drawing.SystemColors.Control
        Me.Option7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Option7.Location = New System.Drawing.Point(354, 409)
        Me.Option7.Margin = New System.Windows.Forms.Padding(4)
        Me.Option7.Name = "Option7"
        Me.Option7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option7.Size = New System.Drawing.Size(60, 20)
        Me.Option7.TabIndex = 9
        Me.Option7.Text = "UN"
        Me.Option7.UseVisualStyleBackColor = False
        '
        'Option8
        '
        Me.Option8.BackColor = System.Drawing.SystemColors.Control
        Me.Option8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Option8.Location = New System.Drawing.Point(354, 387)
        Me.Option8.Margin = New System.Windows.Forms.Padding(4)
        Me.Option8.Name = "Option8"
        Me.Option8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option8.Size = New System.Drawing.Size(267, 20)
        Me.Option8.TabIndex = 8
        Me.Option8.Text = "Fixed to Euro"
        Me.Option8.UseVisualStyleBackColor = False
        '
        'Option9
        '
        Me.Option9.BackColor = System.Drawing.SystemColors.Control
        Me.Option9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Option9.Location = New System.Drawing.Point(354, 431)
        Me.Option9.Margin = New System.Windows.Forms.Padding(4)
        Me.Option9.Name = "Option9"
        Me.Option9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option9.Size = New System.Drawing.Size(267, 20)
        Me.Option9.TabIndex = 10
        Me.Option9.Text = "Fixed Other Currencies"
        Me.Option9.UseVisualStyleBackColor = False
        '
        'DataInizio
        '
        Me.DataInizio.AcceptsReturn = True
        Me.DataInizio.BackColor = System.Drawing.Color.White
        Me.DataInizio.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataInizio.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataInizio.Location = New System.Drawing.Point(97, 71)
        Me.DataInizio.Margin = New System.Windows.Forms.Padding(4)
        Me.DataInizio.MaxLength = 0
        Me.DataInizio.Name = "DataInizio"
        Me.DataInizio.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataInizio.Size = New System.Drawing.Size(96, 20)
        Me.DataInizio.TabIndex = 2
        Me.DataInizio.TabStop = False
        Me.DataInizio.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Check3
        '
        Me.Check3.BackColor = System.Drawing.SystemColors.Control
        Me.Check3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check3.Location = New System.Drawing.Point(547, 33)
        Me.Check3.Margin = New System.Windows.Forms.Padding(4)
        Me.Check3.Name = "Check3"
        Me.Check3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check3.Size = New System.Drawing.Size(15, 15)
        Me.Check3.TabIndex = 100
        Me.Check3.UseVisualStyleBackColor = False
        Me.Check3.Visible = False
        '
        'DataFine
        '
        Me.DataFine.AcceptsReturn = True
        Me.DataFine.BackColor = System.Drawing.Color.White
        Me.DataFine.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataFine.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataFine.Location = New System.Drawing.Point(193, 71)
        Me.DataFine.Margin = New System.Windows.Forms.Padding(4)
        Me.DataFine.MaxLength = 0
        Me.DataFine.Name = "DataFine"
        Me.DataFine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataFine.Size = New System.Drawing.Size(96, 20)
        Me.DataFine.TabIndex = 3
        Me.DataFine.TabStop = False
        Me.DataFine.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'DataGrid2
        '
        Me.DataGrid2.AllowUserToAddRows = False
        Me.DataGrid2.AllowUserToDeleteRows = False
        Me.DataGrid2.AllowUserToOrderColumns = True
        Me.DataGrid2.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGrid2.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.DataGrid2.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        CellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        CellStyle1.BackColor = System.Drawing.SystemColors.Control
        CellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        CellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        CellStyle1.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        CellStyle1.SelectionForeColor = System.Drawing.SystemColors.ActiveCaptionText
        CellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid2.ColumnHeadersDefaultCellStyle = CellStyle1
        Me.DataGrid2.ColumnHeadersHeight = 29
        CellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        CellStyle2.BackColor = System.Drawing.SystemColors.Window
        CellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        CellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        CellStyle2.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        CellStyle2.SelectionForeColor = System.Drawing.SystemColors.ControlText
        CellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGrid2.DefaultCellStyle = CellStyle2
        Me.DataGrid2.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGrid2.Location = New System.Drawing.Point(2, 298)
        Me.DataGrid2.Margin = New System.Windows.Forms.Padding(4)
        Me.DataGrid2.Name = "DataGrid2"
        Me.DataGrid2.ReadOnly = True
        Me.DataGrid2.RowHeadersWidth = 20
        Me.DataGrid2.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGrid2.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.DataGrid2.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        Me.DataGrid2.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGrid2.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid2.RowTemplate.Height = 16
        Me.DataGrid2.RowTemplate.ReadOnly = True
        Me.DataGrid2.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid2.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGrid2.ShowCellErrors = False
        Me.DataGrid2.ShowEditingIcon = False
        Me.DataGrid2.ShowRowErrors = False
        Me.DataGrid2.Size = New System.Drawing.Size(338, 153)
        Me.DataGrid2.StandardTab = True
        Me.DataGrid2.TabIndex = 109
        Me.DataGrid2.TabStop = False
        Me.DataGrid2.VirtualMode = True
        '
        'Label26
        '
        Me.Label26.BackColor = System.Drawing.SystemColors.Control
        Me.Label26.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label26.Location = New System.Drawing.Point(408, 33)
        Me.Label26.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label26.Name = "Label26"
        Me.Label26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label26.Size = New System.Drawing.Size(129, 15)
        Me.Label26.TabIndex = 112
        Me.Label26.Text = "Ready for FiFo"
        Me.Label26.Visible = False
        '
        'CommandClose
        '
        Me.CommandClose.BackColor = System.Drawing.SystemColors.Control
        Me.CommandClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.CommandClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CommandClose.Image = CType(resources.GetObject("CommandClose.Image"), System.Drawing.Image)
        Me.CommandClose.Location = New System.Drawing.Point(493, 480)
        Me.CommandClose.Margin = New System.Windows.Forms.Padding(4)
        Me.CommandClose.Name = "CommandClose"
        Me.CommandClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CommandClose.Size = New System.Drawing.Size(128, 67)
        Me.CommandClose.TabIndex = 12
        Me.CommandClose.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CommandClose.UseVisualStyleBackColor = False
        '
        'Label28
        '
        Me.Label28.BackColor = System.Drawing.SystemColors.Control
        Me.Label28.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label28.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label28.Location = New System.Drawing.Point(300, 458)
        Me.Label28.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label28.Name = "Label28"
        Me.Label28.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label28.Size = New System.Drawing.Size(336, 20)
        Me.Label28.TabIndex = 113
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Label28.Visible = False
        '
        'DCValute
        '
        Me.DCValute.FormattingEnabled = True
        Me.DCValute.Location = New System.Drawing.Point(14, 71)
        Me.DCValute.Margin = New System.Windows.Forms.Padding(4)
        Me.DCValute.Name = "DCValute"
        Me.DCValute.Size = New System.Drawing.Size(73, 21)
        Me.DCValute.TabIndex = 1
        '
        'Label31
        '
        Me.Label31.BackColor = System.Drawing.SystemColors.Control
        Me.Label31.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label31.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label31.Location = New System.Drawing.Point(13, 58)
        Me.Label31.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label31.Name = "Label31"
        Me.Label31.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label31.Size = New System.Drawing.Size(73, 13)
        Me.Label31.TabIndex = 118
        Me.Label31.Text = "Currency"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label29
        '
        Me.Label29.BackColor = System.Drawing.SystemColors.Control
        Me.Label29.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label29.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label29.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Label29.Location = New System.Drawing.Point(302, 97)
        Me.Label29.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label29.Name = "Label29"
        Me.Label29.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label29.Size = New System.Drawing.Size(135, 16)
        Me.Label29.TabIndex = 117
        Me.Label29.Text = "Use Doc. Date"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(94, 55)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(204, 15)
        Me.Label6.TabIndex = 97
        Me.Label6.Text = "From                     until"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(10, 36)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(76, 15)
        Me.Label2.TabIndex = 99
        Me.Label2.Text = "Project"
        '
        'Label36
        '
        Me.Label36.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label36.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label36.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.ForeColor = System.Drawing.Color.White
        Me.Label36.Location = New System.Drawing.Point(-8, 1)
        Me.Label36.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label36.Name = "Label36"
        Me.Label36.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label36.Size = New System.Drawing.Size(655, 31)
        Me.Label36.TabIndex = 96
        Me.Label36.Text = "Apply Exchange Rates"
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DcProgettoL
        '
        Me.DcProgettoL.FormattingEnabled = True
        Me.DcProgettoL.Location = New System.Drawing.Point(86, 33)
        Me.DcProgettoL.Name = "DcProgettoL"
        Me.DcProgettoL.Size = New System.Drawing.Size(281, 21)
        Me.DcProgettoL.TabIndex = 0
        '
        'Label51
        '
        Me.Label51.BackColor = System.Drawing.SystemColors.Control
        Me.Label51.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label51.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label51.Location = New System.Drawing.Point(14, 98)
        Me.Label51.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label51.Name = "Label51"
        Me.Label51.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label51.Size = New System.Drawing.Size(129, 15)
        Me.Label51.TabIndex = 120
        Me.Label51.Text = "Use Report Date"
        Me.Label51.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label50
        '
        Me.Label50.BackColor = System.Drawing.SystemColors.Control
        Me.Label50.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label50.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label50.Location = New System.Drawing.Point(158, 98)
        Me.Label50.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label50.Name = "Label50"
        Me.Label50.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label50.Size = New System.Drawing.Size(129, 15)
        Me.Label50.TabIndex = 121
        Me.Label50.Text = "Use Summary Date"
        Me.Label50.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Check51
        '
        Me.Check51.BackColor = System.Drawing.SystemColors.Control
        Me.Check51.Checked = True
        Me.Check51.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check51.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check51.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check51.Location = New System.Drawing.Point(143, 98)
        Me.Check51.Margin = New System.Windows.Forms.Padding(4)
        Me.Check51.Name = "Check51"
        Me.Check51.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check51.Size = New System.Drawing.Size(15, 15)
        Me.Check51.TabIndex = 122
        Me.Check51.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Check51.UseVisualStyleBackColor = False
        '
        'Check50
        '
        Me.Check50.BackColor = System.Drawing.SystemColors.Control
        Me.Check50.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check50.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check50.Location = New System.Drawing.Point(287, 98)
        Me.Check50.Margin = New System.Windows.Forms.Padding(4)
        Me.Check50.Name = "Check50"
        Me.Check50.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check50.Size = New System.Drawing.Size(15, 15)
        Me.Check50.TabIndex = 123
        Me.Check50.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Check50.UseVisualStyleBackColor = False
        '
        'DataGridCambi
        '
        Me.DataGridCambi.AllowUserToAddRows = False
        Me.DataGridCambi.AllowUserToDeleteRows = False
        Me.DataGridCambi.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        CellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        CellStyle3.BackColor = System.Drawing.SystemColors.Info
        CellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        CellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        CellStyle3.SelectionBackColor = System.Drawing.SystemColors.Control
        CellStyle3.SelectionForeColor = System.Drawing.SystemColors.ControlText
        CellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridCambi.ColumnHeadersDefaultCellStyle = CellStyle3
        Me.DataGridCambi.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        CellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        CellStyle4.BackColor = System.Drawing.SystemColors.Info
        CellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        CellStyle4.ForeColor = System.Drawing.SystemColors.ControlText
        CellStyle4.SelectionBackColor = System.Drawing.SystemColors.Control
        CellStyle4.SelectionForeColor = System.Drawing.SystemColors.ControlText
        CellStyle4.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGridCambi.DefaultCellStyle = CellStyle4
        Me.DataGridCambi.Location = New System.Drawing.Point(2, 116)
        Me.DataGridCambi.Name = "DataGridCambi"
        CellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        CellStyle5.BackColor = System.Drawing.SystemColors.Info
        CellStyle5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        CellStyle5.ForeColor = System.Drawing.SystemColors.WindowText
        CellStyle5.SelectionBackColor = System.Drawing.SystemColors.Control
        CellStyle5.SelectionForeColor = System.Drawing.SystemColors.ControlText
        CellStyle5.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGridCambi.RowHeadersDefaultCellStyle = CellStyle5
        Me.DataGridCambi.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGridCambi.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.SystemColors.ControlLight
        Me.DataGridCambi.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.SystemColors.ControlText
        Me.DataGridCambi.RowTemplate.Height = 18
        Me.DataGridCambi.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridCambi.Size = New System.Drawing.Size(634, 175)
        Me.DataGridCambi.TabIndex = 136
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.SystemColors.Control
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button1.Location = New System.Drawing.Point(354, 480)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4)
        Me.Button1.Name = "Button1"
        Me.Button1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button1.Size = New System.Drawing.Size(128, 67)
        Me.Button1.TabIndex = 137
        Me.Button1.Text = "Unlock Reports"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button1.UseVisualStyleBackColor = False
        '
        'DcQuale
        '
        Me.DcQuale.FormattingEnabled = True
        Me.DcQuale.Location = New System.Drawing.Point(389, 71)
        Me.DcQuale.Margin = New System.Windows.Forms.Padding(4)
        Me.DcQuale.Name = "DcQuale"
        Me.DcQuale.Size = New System.Drawing.Size(236, 21)
        Me.DcQuale.TabIndex = 140
        '
        'Label57
        '
        Me.Label57.AutoSize = True
        Me.Label57.BackColor = System.Drawing.SystemColors.Control
        Me.Label57.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label57.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label57.Location = New System.Drawing.Point(294, 75)
        Me.Label57.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label57.Name = "Label57"
        Me.Label57.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label57.Size = New System.Drawing.Size(90, 13)
        Me.Label57.TabIndex = 141
        Me.Label57.Text = "Use Kind Of Rate"
        Me.Label57.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CambiReportApplica
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(639, 554)
        Me.Controls.Add(Me.DcQuale)
        Me.Controls.Add(Me.Label57)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.DataGridCambi)
        Me.Controls.Add(Me.Check50)
        Me.Controls.Add(Me.Check51)
        Me.Controls.Add(Me.Label50)
        Me.Controls.Add(Me.Label51)
        Me.Controls.Add(Me.DcProgettoL)
        Me.Controls.Add(Me.Label45)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.ProgressBar2)
        Me.Controls.Add(Me.Option6)
        Me.Controls.Add(Me.Option4)
        Me.Controls.Add(Me.Option3)
        Me.Controls.Add(Me.Option2)
        Me.Controls.Add(Me.Option1)
        Me.Controls.Add(Me.Check2)
        Me.Controls.Add(Me.Option7)
        Me.Controls.Add(Me.Option8)
        Me.Controls.Add(Me.Option9)
        Me.Controls.Add(Me.DataInizio)
        Me.Controls.Add(Me.Check3)
        Me.Controls.Add(Me.DataFine)
        Me.Controls.Add(Me.DataGrid2)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.CommandClose)
        Me.Controls.Add(Me.Label28)
        Me.Controls.Add(Me.DCValute)
        Me.Controls.Add(Me.Label31)
        Me.Controls.Add(Me.Label29)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label36)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "CambiReportApplica"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DataGridCambi, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
