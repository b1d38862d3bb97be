<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Gestione_AnalisiONG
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
    Public WithEvents Text2 As System.Windows.Forms.TextBox
    Public WithEvents DataInizio As System.Windows.Forms.TextBox
    Public WithEvents DataFine As System.Windows.Forms.TextBox
    Public WithEvents CommandClose As System.Windows.Forms.Button
    Public WithEvents Elenco As New System.Data.DataTable
    Public WithEvents Elenco3 As New System.Data.DataTable
    Public WithEvents RiepilogoProgetto As New System.Data.DataTable
    Public WithEvents Tassi As New System.Data.DataTable

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Gestione_AnalisiONG))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ComboLingua = New System.Windows.Forms.ComboBox()
        Me.Text2 = New System.Windows.Forms.TextBox()
        Me.DataInizio = New System.Windows.Forms.TextBox()
        Me.DataFine = New System.Windows.Forms.TextBox()
        Me.Elenco = New System.Data.DataTable()
        Me.RiepilogoProgetto = New System.Data.DataTable()
        Me.Tassi = New System.Data.DataTable()
        Me.CommonDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.CommonDialog1Save = New System.Windows.Forms.SaveFileDialog()
        Me.CommonDialog1Font = New System.Windows.Forms.FontDialog()
        Me.CommonDialog1Color = New System.Windows.Forms.ColorDialog()
        Me.CommonDialog1Print = New System.Windows.Forms.PrintDialog()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.DCSede = New System.Windows.Forms.ComboBox()
        Me._SSTab1_TabPage0 = New System.Windows.Forms.TabPage()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.Lable11 = New System.Windows.Forms.Label()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.Lable1 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Option4 = New System.Windows.Forms.RadioButton()
        Me.Option1 = New System.Windows.Forms.RadioButton()
        Me.Command39 = New System.Windows.Forms.Button()
        Me.CommandClose = New System.Windows.Forms.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.ProgressBar2 = New System.Windows.Forms.ProgressBar()
        Me.Check2 = New System.Windows.Forms.CheckBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.SSTab1 = New System.Windows.Forms.TabControl()
        Me.Button37 = New System.Windows.Forms.Button()
        CType(Me.Elenco, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RiepilogoProgetto, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Tassi, System.ComponentModel.ISupportInitialize).BeginInit()
        Me._SSTab1_TabPage0.SuspendLayout()
        Me.SSTab1.SuspendLayout()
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
        Me.ComboLingua.TabIndex = 51
        Me.ComboLingua.Text = "IT"
        '
        'Text2
        '
        Me.Text2.AcceptsReturn = True
        Me.Text2.BackColor = System.Drawing.Color.Red
        Me.Text2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text2.Location = New System.Drawing.Point(1291, 0)
        Me.Text2.Margin = New System.Windows.Forms.Padding(4)
        Me.Text2.MaxLength = 0
        Me.Text2.Name = "Text2"
        Me.Text2.ReadOnly = True
        Me.Text2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text2.Size = New System.Drawing.Size(139, 20)
        Me.Text2.TabIndex = 16
        Me.Text2.TabStop = False
        Me.Text2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.Text2.Visible = False
        '
        'DataInizio
        '
        Me.DataInizio.AcceptsReturn = True
        Me.DataInizio.BackColor = System.Drawing.Color.White
        Me.DataInizio.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataInizio.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataInizio.Location = New System.Drawing.Point(6, 60)
        Me.DataInizio.Margin = New System.Windows.Forms.Padding(4)
        Me.DataInizio.MaxLength = 0
        Me.DataInizio.Name = "DataInizio"
        Me.DataInizio.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataInizio.Size = New System.Drawing.Size(82, 20)
        Me.DataInizio.TabIndex = 0
        Me.DataInizio.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DataFine
        '
        Me.DataFine.AcceptsReturn = True
        Me.DataFine.BackColor = System.Drawing.Color.White
        Me.DataFine.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataFine.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataFine.Location = New System.Drawing.Point(102, 60)
        Me.DataFine.Margin = New System.Windows.Forms.Padding(4)
        Me.DataFine.MaxLength = 0
        Me.DataFine.Name = "DataFine"
        Me.DataFine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataFine.Size = New System.Drawing.Size(82, 20)
        Me.DataFine.TabIndex = 1
        Me.DataFine.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label32
        '
        Me.Label32.BackColor = System.Drawing.SystemColors.Control
        Me.Label32.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label32.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label32.Location = New System.Drawing.Point(3, 38)
        Me.Label32.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label32.Name = "Label32"
        Me.Label32.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label32.Size = New System.Drawing.Size(193, 21)
        Me.Label32.TabIndex = 82
        Me.Label32.Text = "Book-Keeping between"
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label36
        '
        Me.Label36.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label36.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label36.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.ForeColor = System.Drawing.Color.White
        Me.Label36.Location = New System.Drawing.Point(-765, 0)
        Me.Label36.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label36.Name = "Label36"
        Me.Label36.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label36.Size = New System.Drawing.Size(2092, 31)
        Me.Label36.TabIndex = 4
        Me.Label36.Text = "NGO Expenditures and Recoveries"
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label40
        '
        Me.Label40.BackColor = System.Drawing.SystemColors.Control
        Me.Label40.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label40.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label40.Location = New System.Drawing.Point(203, 63)
        Me.Label40.Name = "Label40"
        Me.Label40.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label40.Size = New System.Drawing.Size(57, 15)
        Me.Label40.TabIndex = 130
        Me.Label40.Text = "Branch"
        Me.Label40.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DCSede
        '
        Me.DCSede.FormattingEnabled = True
        Me.DCSede.Location = New System.Drawing.Point(266, 60)
        Me.DCSede.Name = "DCSede"
        Me.DCSede.Size = New System.Drawing.Size(217, 21)
        Me.DCSede.TabIndex = 2
        '
        '_SSTab1_TabPage0
        '
        Me._SSTab1_TabPage0.Controls.Add(Me.Button37)
        Me._SSTab1_TabPage0.Controls.Add(Me.CheckBox2)
        Me._SSTab1_TabPage0.Controls.Add(Me.Lable11)
        Me._SSTab1_TabPage0.Controls.Add(Me.CheckBox1)
        Me._SSTab1_TabPage0.Controls.Add(Me.Lable1)
        Me._SSTab1_TabPage0.Controls.Add(Me.Label28)
        Me._SSTab1_TabPage0.Controls.Add(Me.Option4)
        Me._SSTab1_TabPage0.Controls.Add(Me.Option1)
        Me._SSTab1_TabPage0.Controls.Add(Me.Command39)
        Me._SSTab1_TabPage0.Controls.Add(Me.CommandClose)
        Me._SSTab1_TabPage0.Controls.Add(Me.ProgressBar1)
        Me._SSTab1_TabPage0.Controls.Add(Me.ProgressBar2)
        Me._SSTab1_TabPage0.Controls.Add(Me.Check2)
        Me._SSTab1_TabPage0.Controls.Add(Me.Label29)
        Me._SSTab1_TabPage0.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage0.Margin = New System.Windows.Forms.Padding(4)
        Me._SSTab1_TabPage0.Name = "_SSTab1_TabPage0"
        Me._SSTab1_TabPage0.Size = New System.Drawing.Size(549, 188)
        Me._SSTab1_TabPage0.TabIndex = 0
        Me._SSTab1_TabPage0.Text = "Apply Exchange Rates"
        '
        'CheckBox2
        '
        Me.CheckBox2.BackColor = System.Drawing.SystemColors.Control
        Me.CheckBox2.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckBox2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckBox2.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CheckBox2.Location = New System.Drawing.Point(191, 10)
        Me.CheckBox2.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckBox2.Size = New System.Drawing.Size(15, 15)
        Me.CheckBox2.TabIndex = 90
        Me.CheckBox2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CheckBox2.UseVisualStyleBackColor = False
        '
        'Lable11
        '
        Me.Lable11.BackColor = System.Drawing.SystemColors.Control
        Me.Lable11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Lable11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Lable11.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Lable11.Location = New System.Drawing.Point(8, 8)
        Me.Lable11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Lable11.Name = "Lable11"
        Me.Lable11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Lable11.Size = New System.Drawing.Size(183, 19)
        Me.Lable11.TabIndex = 91
        Me.Lable11.Text = "Use Report Date"
        Me.Lable11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CheckBox1
        '
        Me.CheckBox1.BackColor = System.Drawing.SystemColors.Control
        Me.CheckBox1.Checked = True
        Me.CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox1.Cursor = System.Windows.Forms.Cursors.Default
        Me.CheckBox1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CheckBox1.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CheckBox1.Location = New System.Drawing.Point(191, 33)
        Me.CheckBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckBox1.Size = New System.Drawing.Size(15, 15)
        Me.CheckBox1.TabIndex = 88
        Me.CheckBox1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CheckBox1.UseVisualStyleBackColor = False
        '
        'Lable1
        '
        Me.Lable1.BackColor = System.Drawing.SystemColors.Control
        Me.Lable1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Lable1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Lable1.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Lable1.Location = New System.Drawing.Point(8, 31)
        Me.Lable1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Lable1.Name = "Lable1"
        Me.Lable1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Lable1.Size = New System.Drawing.Size(183, 19)
        Me.Lable1.TabIndex = 89
        Me.Lable1.Text = "Use Summary Date"
        Me.Lable1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label28
        '
        Me.Label28.BackColor = System.Drawing.SystemColors.Control
        Me.Label28.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label28.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label28.Location = New System.Drawing.Point(9, 75)
        Me.Label28.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label28.Name = "Label28"
        Me.Label28.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label28.Size = New System.Drawing.Size(530, 21)
        Me.Label28.TabIndex = 69
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Option4
        '
        Me.Option4.BackColor = System.Drawing.SystemColors.Control
        Me.Option4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Option4.Location = New System.Drawing.Point(250, 54)
        Me.Option4.Margin = New System.Windows.Forms.Padding(4)
        Me.Option4.Name = "Option4"
        Me.Option4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option4.Size = New System.Drawing.Size(107, 15)
        Me.Option4.TabIndex = 62
        Me.Option4.Text = "OER"
        Me.Option4.UseVisualStyleBackColor = False
        '
        'Option1
        '
        Me.Option1.BackColor = System.Drawing.SystemColors.Control
        Me.Option1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Option1.Location = New System.Drawing.Point(250, 31)
        Me.Option1.Margin = New System.Windows.Forms.Padding(4)
        Me.Option1.Name = "Option1"
        Me.Option1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option1.Size = New System.Drawing.Size(110, 15)
        Me.Option1.TabIndex = 59
        Me.Option1.Text = "InforEuro"
        Me.Option1.UseVisualStyleBackColor = False
        '
        'Command39
        '
        Me.Command39.BackColor = System.Drawing.SystemColors.Control
        Me.Command39.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command39.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command39.Image = CType(resources.GetObject("Command39.Image"), System.Drawing.Image)
        Me.Command39.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command39.Location = New System.Drawing.Point(250, 118)
        Me.Command39.Margin = New System.Windows.Forms.Padding(4)
        Me.Command39.Name = "Command39"
        Me.Command39.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command39.Size = New System.Drawing.Size(135, 59)
        Me.Command39.TabIndex = 0
        Me.Command39.Text = "Analysis"
        Me.Command39.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command39.UseVisualStyleBackColor = False
        '
        'CommandClose
        '
        Me.CommandClose.BackColor = System.Drawing.SystemColors.Control
        Me.CommandClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.CommandClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CommandClose.Image = CType(resources.GetObject("CommandClose.Image"), System.Drawing.Image)
        Me.CommandClose.Location = New System.Drawing.Point(404, 118)
        Me.CommandClose.Margin = New System.Windows.Forms.Padding(4)
        Me.CommandClose.Name = "CommandClose"
        Me.CommandClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CommandClose.Size = New System.Drawing.Size(135, 59)
        Me.CommandClose.TabIndex = 3
        Me.CommandClose.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CommandClose.UseVisualStyleBackColor = False
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(9, 105)
        Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(4)
        Me.ProgressBar1.Maximum = 10000
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(530, 10)
        Me.ProgressBar1.TabIndex = 66
        '
        'ProgressBar2
        '
        Me.ProgressBar2.Location = New System.Drawing.Point(9, 95)
        Me.ProgressBar2.Margin = New System.Windows.Forms.Padding(4)
        Me.ProgressBar2.Maximum = 10000
        Me.ProgressBar2.Name = "ProgressBar2"
        Me.ProgressBar2.Size = New System.Drawing.Size(530, 10)
        Me.ProgressBar2.TabIndex = 67
        '
        'Check2
        '
        Me.Check2.BackColor = System.Drawing.SystemColors.Control
        Me.Check2.Checked = True
        Me.Check2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check2.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Check2.Location = New System.Drawing.Point(191, 56)
        Me.Check2.Margin = New System.Windows.Forms.Padding(4)
        Me.Check2.Name = "Check2"
        Me.Check2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check2.Size = New System.Drawing.Size(15, 15)
        Me.Check2.TabIndex = 70
        Me.Check2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Check2.UseVisualStyleBackColor = False
        '
        'Label29
        '
        Me.Label29.BackColor = System.Drawing.SystemColors.Control
        Me.Label29.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label29.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label29.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Label29.Location = New System.Drawing.Point(8, 54)
        Me.Label29.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label29.Name = "Label29"
        Me.Label29.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label29.Size = New System.Drawing.Size(183, 19)
        Me.Label29.TabIndex = 76
        Me.Label29.Text = "Use Doc. Date"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'SSTab1
        '
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage0)
        Me.SSTab1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.SSTab1.ItemSize = New System.Drawing.Size(42, 18)
        Me.SSTab1.Location = New System.Drawing.Point(3, 96)
        Me.SSTab1.Margin = New System.Windows.Forms.Padding(4)
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SelectedIndex = 1
        Me.SSTab1.Size = New System.Drawing.Size(557, 214)
        Me.SSTab1.TabIndex = 3
        '
        'Button37
        '
        Me.Button37.BackColor = System.Drawing.SystemColors.Control
        Me.Button37.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button37.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button37.Image = CType(resources.GetObject("Button37.Image"), System.Drawing.Image)
        Me.Button37.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button37.Location = New System.Drawing.Point(9, 118)
        Me.Button37.Margin = New System.Windows.Forms.Padding(4)
        Me.Button37.Name = "Button37"
        Me.Button37.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button37.Size = New System.Drawing.Size(135, 59)
        Me.Button37.TabIndex = 123
        Me.Button37.Text = "OWN Expenditures"
        Me.Button37.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button37.UseVisualStyleBackColor = False
        '
        'Gestione_AnalisiONG
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(563, 318)
        Me.Controls.Add(Me.Label40)
        Me.Controls.Add(Me.DCSede)
        Me.Controls.Add(Me.ComboLingua)
        Me.Controls.Add(Me.Text2)
        Me.Controls.Add(Me.DataInizio)
        Me.Controls.Add(Me.DataFine)
        Me.Controls.Add(Me.SSTab1)
        Me.Controls.Add(Me.Label32)
        Me.Controls.Add(Me.Label36)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "Gestione_AnalisiONG"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.Elenco, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RiepilogoProgetto, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Tassi, System.ComponentModel.ISupportInitialize).EndInit()
        Me._SSTab1_TabPage0.ResumeLayout(False)
        Me.SSTab1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents Command39 As System.Windows.Forms.Button
    Public CommonDialog1 As System.Windows.Forms.OpenFileDialog
    Public CommonDialog1Save As System.Windows.Forms.SaveFileDialog
    Public CommonDialog1Font As System.Windows.Forms.FontDialog
    Public CommonDialog1Color As System.Windows.Forms.ColorDialog
    Public CommonDialog1Print As System.Windows.Forms.PrintDialog
    Public WithEvents Label32 As System.Windows.Forms.Label
    Public WithEvents Label36 As System.Windows.Forms.Label
    Public WithEvents Label40 As System.Windows.Forms.Label
    Public WithEvents DCSede As System.Windows.Forms.ComboBox
    Public WithEvents _SSTab1_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents Option4 As System.Windows.Forms.RadioButton
    Public WithEvents Option1 As System.Windows.Forms.RadioButton
    Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Public WithEvents ProgressBar2 As System.Windows.Forms.ProgressBar
    Public WithEvents Label28 As System.Windows.Forms.Label
    Public WithEvents Check2 As System.Windows.Forms.CheckBox
    Public WithEvents Label29 As System.Windows.Forms.Label
    Public WithEvents SSTab1 As System.Windows.Forms.TabControl
    Public WithEvents CheckBox1 As System.Windows.Forms.CheckBox
    Public WithEvents Lable1 As System.Windows.Forms.Label
    Public WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Public WithEvents Lable11 As System.Windows.Forms.Label
    Public WithEvents Button37 As System.Windows.Forms.Button

End Class
