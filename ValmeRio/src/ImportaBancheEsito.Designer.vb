<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ImportaBancheEsito
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ImportaBancheEsito))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.Command8 = New System.Windows.Forms.Button()
        Me.CommandClose = New System.Windows.Forms.Button()
        Me.CommonDialog1Open = New System.Windows.Forms.OpenFileDialog()
        Me.DataGrid3 = New System.Windows.Forms.DataGridView()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TFatt = New System.Windows.Forms.TextBox()
        Me.Option10 = New System.Windows.Forms.RadioButton()
        Me.Option11 = New System.Windows.Forms.RadioButton()
        Me.Option12 = New System.Windows.Forms.RadioButton()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.NomeFileImp = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.DataContab = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Segno64 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.SaldoContGG64 = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.SegnoSLiquido64 = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.SaldoLiquido64 = New System.Windows.Forms.TextBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Sia = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.IBAN = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.CheckIban = New System.Windows.Forms.TextBox()
        Me.DataDoc = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.NomeDoc = New System.Windows.Forms.TextBox()
        Me.AbiMittente = New System.Windows.Forms.TextBox()
        Me.Label12 = New System.Windows.Forms.Label()
        CType(Me.DataGrid3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Command8
        '
        Me.Command8.BackColor = System.Drawing.SystemColors.Control
        Me.Command8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command8.Image = CType(resources.GetObject("Command8.Image"), System.Drawing.Image)
        Me.Command8.Location = New System.Drawing.Point(1303, 12)
        Me.Command8.Margin = New System.Windows.Forms.Padding(2)
        Me.Command8.Name = "Command8"
        Me.Command8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command8.Size = New System.Drawing.Size(85, 55)
        Me.Command8.TabIndex = 16
        Me.Command8.UseVisualStyleBackColor = False
        '
        'CommandClose
        '
        Me.CommandClose.BackColor = System.Drawing.SystemColors.Control
        Me.CommandClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.CommandClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.CommandClose.Image = CType(resources.GetObject("CommandClose.Image"), System.Drawing.Image)
        Me.CommandClose.Location = New System.Drawing.Point(1390, 12)
        Me.CommandClose.Name = "CommandClose"
        Me.CommandClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CommandClose.Size = New System.Drawing.Size(85, 55)
        Me.CommandClose.TabIndex = 22
        Me.CommandClose.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.CommandClose.UseVisualStyleBackColor = False
        '
        'CommonDialog1Open
        '
        Me.CommonDialog1Open.FileName = "OpenFileDialog1"
        '
        'DataGrid3
        '
        Me.DataGrid3.AllowUserToAddRows = False
        Me.DataGrid3.AllowUserToDeleteRows = False
        Me.DataGrid3.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid3.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DataGrid3.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGrid3.DefaultCellStyle = DataGridViewCellStyle2
        Me.DataGrid3.Location = New System.Drawing.Point(2, 114)
        Me.DataGrid3.Name = "DataGrid3"
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.ControlText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid3.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
        Me.DataGrid3.RowTemplate.Height = 18
        Me.DataGrid3.Size = New System.Drawing.Size(1474, 580)
        Me.DataGrid3.TabIndex = 102
        Me.DataGrid3.TabStop = False
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
        Me.Label4.Location = New System.Drawing.Point(734, 66)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(110, 15)
        Me.Label4.TabIndex = 104
        Me.Label4.Text = "Total amounts"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TFatt
        '
        Me.TFatt.AcceptsReturn = True
        Me.TFatt.BackColor = System.Drawing.SystemColors.Info
        Me.TFatt.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TFatt.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TFatt.Location = New System.Drawing.Point(844, 63)
        Me.TFatt.Margin = New System.Windows.Forms.Padding(4)
        Me.TFatt.MaxLength = 0
        Me.TFatt.Name = "TFatt"
        Me.TFatt.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TFatt.Size = New System.Drawing.Size(124, 20)
        Me.TFatt.TabIndex = 103
        Me.TFatt.TabStop = False
        Me.TFatt.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Option10
        '
        Me.Option10.AutoSize = True
        Me.Option10.Checked = True
        Me.Option10.ForeColor = System.Drawing.Color.Navy
        Me.Option10.Location = New System.Drawing.Point(2, 91)
        Me.Option10.Name = "Option10"
        Me.Option10.Size = New System.Drawing.Size(136, 17)
        Me.Option10.TabIndex = 115
        Me.Option10.TabStop = True
        Me.Option10.Text = "View: Digit B.Items"
        Me.Option10.UseVisualStyleBackColor = True
        '
        'Option11
        '
        Me.Option11.AutoSize = True
        Me.Option11.ForeColor = System.Drawing.Color.Navy
        Me.Option11.Location = New System.Drawing.Point(159, 91)
        Me.Option11.Name = "Option11"
        Me.Option11.Size = New System.Drawing.Size(165, 17)
        Me.Option11.TabIndex = 116
        Me.Option11.Text = "Only B.Items Project A---->Z"
        Me.Option11.UseVisualStyleBackColor = True
        '
        'Option12
        '
        Me.Option12.AutoSize = True
        Me.Option12.ForeColor = System.Drawing.Color.Navy
        Me.Option12.Location = New System.Drawing.Point(345, 91)
        Me.Option12.Name = "Option12"
        Me.Option12.Size = New System.Drawing.Size(79, 17)
        Me.Option12.TabIndex = 117
        Me.Option12.Text = "Clear filters"
        Me.Option12.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.SystemColors.Control
        Me.Button2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.Location = New System.Drawing.Point(1216, 12)
        Me.Button2.Margin = New System.Windows.Forms.Padding(2)
        Me.Button2.Name = "Button2"
        Me.Button2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button2.Size = New System.Drawing.Size(85, 55)
        Me.Button2.TabIndex = 118
        Me.Button2.UseVisualStyleBackColor = False
        '
        'Label39
        '
        Me.Label39.BackColor = System.Drawing.SystemColors.Control
        Me.Label39.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label39.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
        Me.Label39.Location = New System.Drawing.Point(23, 15)
        Me.Label39.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label39.Name = "Label39"
        Me.Label39.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label39.Size = New System.Drawing.Size(85, 15)
        Me.Label39.TabIndex = 149
        Me.Label39.Text = "File Name"
        Me.Label39.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NomeFileImp
        '
        Me.NomeFileImp.AcceptsReturn = True
        Me.NomeFileImp.BackColor = System.Drawing.Color.NavajoWhite
        Me.NomeFileImp.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NomeFileImp.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NomeFileImp.Location = New System.Drawing.Point(108, 12)
        Me.NomeFileImp.Margin = New System.Windows.Forms.Padding(4)
        Me.NomeFileImp.MaxLength = 0
        Me.NomeFileImp.Name = "NomeFileImp"
        Me.NomeFileImp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NomeFileImp.Size = New System.Drawing.Size(486, 20)
        Me.NomeFileImp.TabIndex = 148
        Me.NomeFileImp.TabStop = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
        Me.Label1.Location = New System.Drawing.Point(968, 66)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(110, 15)
        Me.Label1.TabIndex = 151
        Me.Label1.Text = "Total Pending"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TextBox1
        '
        Me.TextBox1.AcceptsReturn = True
        Me.TextBox1.BackColor = System.Drawing.SystemColors.Info
        Me.TextBox1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TextBox1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TextBox1.Location = New System.Drawing.Point(1078, 63)
        Me.TextBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.TextBox1.MaxLength = 0
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TextBox1.Size = New System.Drawing.Size(124, 20)
        Me.TextBox1.TabIndex = 150
        Me.TextBox1.TabStop = False
        Me.TextBox1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DataContab
        '
        Me.DataContab.AcceptsReturn = True
        Me.DataContab.BackColor = System.Drawing.SystemColors.Info
        Me.DataContab.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataContab.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataContab.Location = New System.Drawing.Point(83, 67)
        Me.DataContab.Margin = New System.Windows.Forms.Padding(4)
        Me.DataContab.MaxLength = 0
        Me.DataContab.Name = "DataContab"
        Me.DataContab.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataContab.Size = New System.Drawing.Size(69, 20)
        Me.DataContab.TabIndex = 152
        Me.DataContab.TabStop = False
        Me.DataContab.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
        Me.Label2.Location = New System.Drawing.Point(5, 70)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(78, 15)
        Me.Label2.TabIndex = 153
        Me.Label2.Text = "Enter Date"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Segno64
        '
        Me.Segno64.AcceptsReturn = True
        Me.Segno64.BackColor = System.Drawing.SystemColors.Info
        Me.Segno64.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Segno64.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Segno64.Location = New System.Drawing.Point(202, 67)
        Me.Segno64.Margin = New System.Windows.Forms.Padding(4)
        Me.Segno64.MaxLength = 0
        Me.Segno64.Name = "Segno64"
        Me.Segno64.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Segno64.Size = New System.Drawing.Size(25, 20)
        Me.Segno64.TabIndex = 154
        Me.Segno64.TabStop = False
        Me.Segno64.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
        Me.Label3.Location = New System.Drawing.Point(152, 70)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(50, 15)
        Me.Label3.TabIndex = 155
        Me.Label3.Text = "+/-"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SaldoContGG64
        '
        Me.SaldoContGG64.AcceptsReturn = True
        Me.SaldoContGG64.BackColor = System.Drawing.SystemColors.Info
        Me.SaldoContGG64.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SaldoContGG64.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SaldoContGG64.Location = New System.Drawing.Point(319, 67)
        Me.SaldoContGG64.Margin = New System.Windows.Forms.Padding(4)
        Me.SaldoContGG64.MaxLength = 0
        Me.SaldoContGG64.Name = "SaldoContGG64"
        Me.SaldoContGG64.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SaldoContGG64.Size = New System.Drawing.Size(124, 20)
        Me.SaldoContGG64.TabIndex = 156
        Me.SaldoContGG64.TabStop = False
        Me.SaldoContGG64.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
        Me.Label5.Location = New System.Drawing.Point(227, 70)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(92, 15)
        Me.Label5.TabIndex = 157
        Me.Label5.Text = "Balance"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SegnoSLiquido64
        '
        Me.SegnoSLiquido64.AcceptsReturn = True
        Me.SegnoSLiquido64.BackColor = System.Drawing.SystemColors.Info
        Me.SegnoSLiquido64.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SegnoSLiquido64.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SegnoSLiquido64.Location = New System.Drawing.Point(493, 67)
        Me.SegnoSLiquido64.Margin = New System.Windows.Forms.Padding(4)
        Me.SegnoSLiquido64.MaxLength = 0
        Me.SegnoSLiquido64.Name = "SegnoSLiquido64"
        Me.SegnoSLiquido64.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SegnoSLiquido64.Size = New System.Drawing.Size(25, 20)
        Me.SegnoSLiquido64.TabIndex = 158
        Me.SegnoSLiquido64.TabStop = False
        Me.SegnoSLiquido64.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
        Me.Label6.Location = New System.Drawing.Point(443, 70)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(50, 15)
        Me.Label6.TabIndex = 159
        Me.Label6.Text = "+/-"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'SaldoLiquido64
        '
        Me.SaldoLiquido64.AcceptsReturn = True
        Me.SaldoLiquido64.BackColor = System.Drawing.SystemColors.Info
        Me.SaldoLiquido64.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SaldoLiquido64.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SaldoLiquido64.Location = New System.Drawing.Point(610, 65)
        Me.SaldoLiquido64.Margin = New System.Windows.Forms.Padding(4)
        Me.SaldoLiquido64.MaxLength = 0
        Me.SaldoLiquido64.Name = "SaldoLiquido64"
        Me.SaldoLiquido64.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SaldoLiquido64.Size = New System.Drawing.Size(124, 20)
        Me.SaldoLiquido64.TabIndex = 160
        Me.SaldoLiquido64.TabStop = False
        Me.SaldoLiquido64.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
        Me.Label7.Location = New System.Drawing.Point(518, 68)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(92, 15)
        Me.Label7.TabIndex = 161
        Me.Label7.Text = "Balance"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Sia
        '
        Me.Sia.AcceptsReturn = True
        Me.Sia.BackColor = System.Drawing.SystemColors.Info
        Me.Sia.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Sia.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Sia.Location = New System.Drawing.Point(664, 12)
        Me.Sia.Margin = New System.Windows.Forms.Padding(4)
        Me.Sia.MaxLength = 0
        Me.Sia.Name = "Sia"
        Me.Sia.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Sia.Size = New System.Drawing.Size(52, 20)
        Me.Sia.TabIndex = 162
        Me.Sia.TabStop = False
        Me.Sia.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
        Me.Label8.Location = New System.Drawing.Point(597, 15)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(67, 15)
        Me.Label8.TabIndex = 163
        Me.Label8.Text = "SIA"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'IBAN
        '
        Me.IBAN.AcceptsReturn = True
        Me.IBAN.BackColor = System.Drawing.SystemColors.Info
        Me.IBAN.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.IBAN.ForeColor = System.Drawing.SystemColors.WindowText
        Me.IBAN.Location = New System.Drawing.Point(797, 12)
        Me.IBAN.Margin = New System.Windows.Forms.Padding(4)
        Me.IBAN.MaxLength = 0
        Me.IBAN.Name = "IBAN"
        Me.IBAN.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.IBAN.Size = New System.Drawing.Size(171, 20)
        Me.IBAN.TabIndex = 164
        Me.IBAN.TabStop = False
        Me.IBAN.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
        Me.Label9.Location = New System.Drawing.Point(716, 15)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(56, 15)
        Me.Label9.TabIndex = 165
        Me.Label9.Text = "IBAN"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CheckIban
        '
        Me.CheckIban.AcceptsReturn = True
        Me.CheckIban.BackColor = System.Drawing.SystemColors.Info
        Me.CheckIban.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.CheckIban.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CheckIban.Location = New System.Drawing.Point(772, 12)
        Me.CheckIban.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckIban.MaxLength = 0
        Me.CheckIban.Name = "CheckIban"
        Me.CheckIban.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CheckIban.Size = New System.Drawing.Size(25, 20)
        Me.CheckIban.TabIndex = 166
        Me.CheckIban.TabStop = False
        Me.CheckIban.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DataDoc
        '
        Me.DataDoc.AcceptsReturn = True
        Me.DataDoc.BackColor = System.Drawing.SystemColors.Info
        Me.DataDoc.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataDoc.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataDoc.Location = New System.Drawing.Point(1047, 12)
        Me.DataDoc.Margin = New System.Windows.Forms.Padding(4)
        Me.DataDoc.MaxLength = 0
        Me.DataDoc.Name = "DataDoc"
        Me.DataDoc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataDoc.Size = New System.Drawing.Size(69, 20)
        Me.DataDoc.TabIndex = 167
        Me.DataDoc.TabStop = False
        Me.DataDoc.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
        Me.Label10.Location = New System.Drawing.Point(990, 15)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(57, 15)
        Me.Label10.TabIndex = 168
        Me.Label10.Text = "Date"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
        Me.Label11.Location = New System.Drawing.Point(23, 33)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(85, 15)
        Me.Label11.TabIndex = 170
        Me.Label11.Text = "Doc Name"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NomeDoc
        '
        Me.NomeDoc.AcceptsReturn = True
        Me.NomeDoc.BackColor = System.Drawing.Color.NavajoWhite
        Me.NomeDoc.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NomeDoc.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NomeDoc.Location = New System.Drawing.Point(108, 32)
        Me.NomeDoc.Margin = New System.Windows.Forms.Padding(4)
        Me.NomeDoc.MaxLength = 0
        Me.NomeDoc.Name = "NomeDoc"
        Me.NomeDoc.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NomeDoc.Size = New System.Drawing.Size(486, 20)
        Me.NomeDoc.TabIndex = 169
        Me.NomeDoc.TabStop = False
        '
        'AbiMittente
        '
        Me.AbiMittente.AcceptsReturn = True
        Me.AbiMittente.BackColor = System.Drawing.SystemColors.Info
        Me.AbiMittente.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.AbiMittente.ForeColor = System.Drawing.SystemColors.WindowText
        Me.AbiMittente.Location = New System.Drawing.Point(664, 32)
        Me.AbiMittente.Margin = New System.Windows.Forms.Padding(4)
        Me.AbiMittente.MaxLength = 0
        Me.AbiMittente.Name = "AbiMittente"
        Me.AbiMittente.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AbiMittente.Size = New System.Drawing.Size(52, 20)
        Me.AbiMittente.TabIndex = 171
        Me.AbiMittente.TabStop = False
        Me.AbiMittente.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
        Me.Label12.Location = New System.Drawing.Point(597, 35)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(67, 15)
        Me.Label12.TabIndex = 172
        Me.Label12.Text = "Bank Code"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ImportaBancheEsito
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1479, 706)
        Me.Controls.Add(Me.AbiMittente)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.NomeDoc)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.DataDoc)
        Me.Controls.Add(Me.CheckIban)
        Me.Controls.Add(Me.IBAN)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Sia)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.SaldoLiquido64)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.SegnoSLiquido64)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.SaldoContGG64)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Segno64)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.DataContab)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.DataGrid3)
        Me.Controls.Add(Me.Label39)
        Me.Controls.Add(Me.Command8)
        Me.Controls.Add(Me.NomeFileImp)
        Me.Controls.Add(Me.CommandClose)
        Me.Controls.Add(Me.Option10)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.TFatt)
        Me.Controls.Add(Me.Option12)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Option11)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "ImportaBancheRHA"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Import Electronic Invoice - Purchase"
        CType(Me.DataGrid3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Public WithEvents Command8 As Button
    Public WithEvents CommandClose As Button
    Friend WithEvents CommonDialog1Open As OpenFileDialog
    Friend WithEvents DataGrid3 As DataGridView
    Public WithEvents Label4 As Label
    Public WithEvents TFatt As TextBox

    Friend WithEvents Option10 As RadioButton
    Friend WithEvents Option11 As RadioButton
    Friend WithEvents Option12 As RadioButton
    Public WithEvents Button2 As Button
    Public WithEvents Label39 As Label
    Public WithEvents NomeFileImp As TextBox
    Public WithEvents Label1 As Label
    Public WithEvents TextBox1 As TextBox
    Public WithEvents DataContab As TextBox
    Public WithEvents Label2 As Label
    Public WithEvents Segno64 As TextBox
    Public WithEvents Label3 As Label
    Public WithEvents SaldoContGG64 As TextBox
    Public WithEvents Label5 As Label
    Public WithEvents SegnoSLiquido64 As TextBox
    Public WithEvents Label6 As Label
    Public WithEvents SaldoLiquido64 As TextBox
    Public WithEvents Label7 As Label
    Public WithEvents Sia As TextBox
    Public WithEvents Label8 As Label
    Public WithEvents IBAN As TextBox
    Public WithEvents Label9 As Label
    Public WithEvents CheckIban As TextBox
    Public WithEvents DataDoc As TextBox
    Public WithEvents Label10 As Label
    Public WithEvents Label11 As Label
    Public WithEvents NomeDoc As TextBox
    Public WithEvents AbiMittente As TextBox
    Public WithEvents Label12 As Label
End Class
