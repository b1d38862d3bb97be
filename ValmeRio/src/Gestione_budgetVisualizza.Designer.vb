<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Gestione_budgetVisualizza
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
	Public WithEvents Combo4 As System.Windows.Forms.ComboBox
	Public WithEvents Totaleudget As System.Windows.Forms.TextBox
	Public WithEvents Label11 As System.Windows.Forms.Label
	Public WithEvents RateOfExchange As System.Windows.Forms.TextBox
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents revisione As System.Windows.Forms.TextBox
	Public WithEvents Id As System.Windows.Forms.TextBox
	Public WithEvents Elenco As DataTable = New DataTable
	Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
	Public WithEvents Label25 As System.Windows.Forms.Label
	Public WithEvents Etichetta14 As System.Windows.Forms.Label
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents t_spese As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Gestione_budgetVisualizza))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.RateOfExchange = New System.Windows.Forms.TextBox()
        Me.Combo4 = New System.Windows.Forms.ComboBox()
        Me.Totaleudget = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.revisione = New System.Windows.Forms.TextBox()
        Me.Id = New System.Windows.Forms.TextBox()
        Me.DataGrid1 = New System.Windows.Forms.DataGridView()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Etichetta14 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.t_spese = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Command4 = New System.Windows.Forms.Button()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RateOfExchange
        '
        Me.RateOfExchange.AcceptsReturn = True
        Me.RateOfExchange.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.RateOfExchange.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.RateOfExchange.ForeColor = System.Drawing.SystemColors.WindowText
        Me.RateOfExchange.Location = New System.Drawing.Point(363, 55)
        Me.RateOfExchange.Margin = New System.Windows.Forms.Padding(4)
        Me.RateOfExchange.MaxLength = 0
        Me.RateOfExchange.Name = "RateOfExchange"
        Me.RateOfExchange.ReadOnly = True
        Me.RateOfExchange.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.RateOfExchange.Size = New System.Drawing.Size(117, 20)
        Me.RateOfExchange.TabIndex = 17
        Me.RateOfExchange.TabStop = False
        Me.RateOfExchange.Text = "1,0000"
        Me.RateOfExchange.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.ToolTip1.SetToolTip(Me.RateOfExchange, "<F3> per aggiornare")
        '
        'Combo4
        '
        Me.Combo4.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Combo4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Combo4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo4.Location = New System.Drawing.Point(587, 54)
        Me.Combo4.Margin = New System.Windows.Forms.Padding(4)
        Me.Combo4.Name = "Combo4"
        Me.Combo4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo4.Size = New System.Drawing.Size(117, 21)
        Me.Combo4.Sorted = True
        Me.Combo4.TabIndex = 26
        Me.Combo4.TabStop = False
        '
        'Totaleudget
        '
        Me.Totaleudget.AcceptsReturn = True
        Me.Totaleudget.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Totaleudget.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Totaleudget.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Totaleudget.Location = New System.Drawing.Point(1121, 662)
        Me.Totaleudget.Margin = New System.Windows.Forms.Padding(4)
        Me.Totaleudget.MaxLength = 0
        Me.Totaleudget.Name = "Totaleudget"
        Me.Totaleudget.ReadOnly = True
        Me.Totaleudget.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Totaleudget.Size = New System.Drawing.Size(128, 20)
        Me.Totaleudget.TabIndex = 22
        Me.Totaleudget.TabStop = False
        Me.Totaleudget.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(984, 663)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(129, 21)
        Me.Label11.TabIndex = 24
        Me.Label11.Text = "Total Budget"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
        Me.Command2.Location = New System.Drawing.Point(1184, 788)
        Me.Command2.Margin = New System.Windows.Forms.Padding(4)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(161, 70)
        Me.Command2.TabIndex = 8
        Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command2.UseVisualStyleBackColor = False
        '
        'revisione
        '
        Me.revisione.AcceptsReturn = True
        Me.revisione.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.revisione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.revisione.Enabled = False
        Me.revisione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.revisione.Location = New System.Drawing.Point(107, 55)
        Me.revisione.Margin = New System.Windows.Forms.Padding(4)
        Me.revisione.MaxLength = 0
        Me.revisione.Name = "revisione"
        Me.revisione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.revisione.Size = New System.Drawing.Size(53, 20)
        Me.revisione.TabIndex = 4
        Me.revisione.TabStop = False
        '
        'Id
        '
        Me.Id.AcceptsReturn = True
        Me.Id.BackColor = System.Drawing.Color.Red
        Me.Id.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Id.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Id.Location = New System.Drawing.Point(49, -3)
        Me.Id.Margin = New System.Windows.Forms.Padding(4)
        Me.Id.MaxLength = 0
        Me.Id.Name = "Id"
        Me.Id.ReadOnly = True
        Me.Id.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Id.Size = New System.Drawing.Size(96, 20)
        Me.Id.TabIndex = 2
        Me.Id.TabStop = False
        Me.Id.Visible = False
        '
        'DataGrid1
        '
        Me.DataGrid1.AllowUserToAddRows = False
        Me.DataGrid1.AllowUserToDeleteRows = False
        Me.DataGrid1.AllowUserToOrderColumns = True
        Me.DataGrid1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGrid1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DataGrid1.ColumnHeadersHeight = 46
        Me.DataGrid1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGrid1.Location = New System.Drawing.Point(11, 106)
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
        Me.DataGrid1.Size = New System.Drawing.Size(1341, 545)
        Me.DataGrid1.StandardTab = True
        Me.DataGrid1.TabIndex = 0
        Me.DataGrid1.TabStop = False
        Me.DataGrid1.VirtualMode = True
        '
        'Label25
        '
        Me.Label25.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label25.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.ForeColor = System.Drawing.Color.White
        Me.Label25.Location = New System.Drawing.Point(-220, 0)
        Me.Label25.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label25.Name = "Label25"
        Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label25.Size = New System.Drawing.Size(1717, 31)
        Me.Label25.TabIndex = 28
        Me.Label25.Text = "Budget for the period"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Etichetta14
        '
        Me.Etichetta14.AutoSize = True
        Me.Etichetta14.BackColor = System.Drawing.SystemColors.Control
        Me.Etichetta14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Etichetta14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Etichetta14.Location = New System.Drawing.Point(501, 58)
        Me.Etichetta14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Etichetta14.Name = "Etichetta14"
        Me.Etichetta14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Etichetta14.Size = New System.Drawing.Size(49, 13)
        Me.Etichetta14.TabIndex = 27
        Me.Etichetta14.Text = "Currency"
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(192, 56)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(172, 21)
        Me.Label9.TabIndex = 16
        Me.Label9.Text = "Exchange Rate to Euro"
        '
        't_spese
        '
        Me.t_spese.BackColor = System.Drawing.SystemColors.Control
        Me.t_spese.Cursor = System.Windows.Forms.Cursors.Default
        Me.t_spese.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.t_spese.Location = New System.Drawing.Point(267, 0)
        Me.t_spese.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.t_spese.Name = "t_spese"
        Me.t_spese.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.t_spese.Size = New System.Drawing.Size(129, 21)
        Me.t_spese.TabIndex = 7
        Me.t_spese.Text = "Total expenses"
        Me.t_spese.Visible = False
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(21, 56)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(87, 21)
        Me.Label4.TabIndex = 3
        Me.Label4.Text = "Revision"
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
        Me.Command4.Location = New System.Drawing.Point(1223, 34)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(129, 65)
        Me.Command4.TabIndex = 29
        Me.Command4.TabStop = False
        Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command4.UseVisualStyleBackColor = False
        '
        'Gestione_budgetVisualizza
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1356, 697)
        Me.Controls.Add(Me.Command4)
        Me.Controls.Add(Me.Combo4)
        Me.Controls.Add(Me.RateOfExchange)
        Me.Controls.Add(Me.Command2)
        Me.Controls.Add(Me.revisione)
        Me.Controls.Add(Me.Totaleudget)
        Me.Controls.Add(Me.Id)
        Me.Controls.Add(Me.DataGrid1)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.Etichetta14)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.t_spese)
        Me.Controls.Add(Me.Label4)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(17, 23)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "Gestione_budgetVisualizza"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents Command4 As System.Windows.Forms.Button
#End Region
End Class
