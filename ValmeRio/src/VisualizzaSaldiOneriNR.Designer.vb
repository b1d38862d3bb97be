<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class VisualizzaSaldiOneriNR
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
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents Check2 As System.Windows.Forms.CheckBox
	Public WithEvents Command8 As System.Windows.Forms.Button
	Public WithEvents Check1 As System.Windows.Forms.CheckBox
	Public WithEvents Datainizio As System.Windows.Forms.TextBox
	Public WithEvents Datafine As System.Windows.Forms.TextBox
	Public WithEvents Command18 As System.Windows.Forms.Button
	Public WithEvents Label20 As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents DatainiziotransEtichetta As System.Windows.Forms.Label
	Public WithEvents DatafinetransEtichetta As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
	Public WithEvents DataBItem As System.Windows.Forms.ComboBox
	Public CommonDialog1Open As OpenFileDialog
	Public WithEvents DcProgettoL As System.Windows.Forms.ComboBox
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label21 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(VisualizzaSaldiOneriNR))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.Frame1 = New System.Windows.Forms.GroupBox
		Me.Command1 = New System.Windows.Forms.Button
		Me.Check2 = New System.Windows.Forms.CheckBox
		Me.Command8 = New System.Windows.Forms.Button
		Me.Check1 = New System.Windows.Forms.CheckBox
		Me.Datainizio = New System.Windows.Forms.TextBox
		Me.Datafine = New System.Windows.Forms.TextBox
		Me.Command18 = New System.Windows.Forms.Button
		Me.Label20 = New System.Windows.Forms.Label
		Me.Label7 = New System.Windows.Forms.Label
		Me.DatainiziotransEtichetta = New System.Windows.Forms.Label
		Me.DatafinetransEtichetta = New System.Windows.Forms.Label
		Me.DataGrid1 = New System.Windows.Forms.DataGridView
		Me.DataBItem = New System.Windows.Forms.ComboBox
		Me.CommonDialog1Open = New System.Windows.Forms.OpenFileDialog
		Me.DcProgettoL = New System.Windows.Forms.ComboBox
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label21 = New System.Windows.Forms.Label
		Me.Frame1.SuspendLayout()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me.Command1)
		Me.Frame1.Controls.Add(Me.Check2)
		Me.Frame1.Controls.Add(Me.Command8)
		Me.Frame1.Controls.Add(Me.Check1)
		Me.Frame1.Controls.Add(Me.Datainizio)
		Me.Frame1.Controls.Add(Me.Datafine)
		Me.Frame1.Controls.Add(Me.Command18)
		Me.Frame1.Controls.Add(Me.Label20)
		Me.Frame1.Controls.Add(Me.Label7)
		Me.Frame1.Controls.Add(Me.DatainiziotransEtichetta)
		Me.Frame1.Controls.Add(Me.DatafinetransEtichetta)
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(5, 670)
		Me.Frame1.Margin = New System.Windows.Forms.Padding(4)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(1004, 100)
		Me.Frame1.TabIndex = 3
		Me.Frame1.TabStop = False
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
		Me.Command1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command1.Location = New System.Drawing.Point(512, 20)
		Me.Command1.Margin = New System.Windows.Forms.Padding(4)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(161, 70)
		Me.Command1.TabIndex = 17
		Me.Command1.Text = "All Records"
		Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command1.UseVisualStyleBackColor = False
		Me.Check2.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.Check2.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
		Me.Check2.Checked = True
		Me.Check2.CheckState = System.Windows.Forms.CheckState.Checked
		Me.Check2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Check2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Check2.Location = New System.Drawing.Point(439, 40)
		Me.Check2.Margin = New System.Windows.Forms.Padding(4)
		Me.Check2.Name = "Check2"
		Me.Check2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Check2.Size = New System.Drawing.Size(23, 21)
		Me.Check2.TabIndex = 15
		Me.Check2.UseVisualStyleBackColor = False
		Me.Command8.BackColor = System.Drawing.SystemColors.Control
		Me.Command8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command8.Image = CType(resources.GetObject("Command8.Image"), System.Drawing.Image)
		Me.Command8.Location = New System.Drawing.Point(673, 20)
		Me.Command8.Margin = New System.Windows.Forms.Padding(4)
		Me.Command8.Name = "Command8"
		Me.Command8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command8.Size = New System.Drawing.Size(161, 70)
		Me.Command8.TabIndex = 12
		Me.Command8.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command8.UseVisualStyleBackColor = False
		Me.Check1.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.Check1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Check1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Check1.Location = New System.Drawing.Point(321, 40)
		Me.Check1.Margin = New System.Windows.Forms.Padding(4)
		Me.Check1.Name = "Check1"
		Me.Check1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Check1.Size = New System.Drawing.Size(23, 21)
		Me.Check1.TabIndex = 9
		Me.Check1.UseVisualStyleBackColor = False
		Me.Datainizio.AcceptsReturn = True
		Me.Datainizio.BackColor = System.Drawing.Color.White
		Me.Datainizio.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Datainizio.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Datainizio.Location = New System.Drawing.Point(41, 39)
		Me.Datainizio.Margin = New System.Windows.Forms.Padding(4)
		Me.Datainizio.MaxLength = 0
		Me.Datainizio.Name = "Datainizio"
		Me.Datainizio.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Datainizio.Size = New System.Drawing.Size(85, 20)
		Me.Datainizio.TabIndex = 1
		Me.Datainizio.TabStop = False
		Me.Datainizio.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		Me.Datafine.AcceptsReturn = True
		Me.Datafine.BackColor = System.Drawing.Color.White
		Me.Datafine.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Datafine.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Datafine.Location = New System.Drawing.Point(151, 39)
		Me.Datafine.Margin = New System.Windows.Forms.Padding(4)
		Me.Datafine.MaxLength = 0
		Me.Datafine.Name = "Datafine"
		Me.Datafine.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Datafine.Size = New System.Drawing.Size(85, 20)
		Me.Datafine.TabIndex = 2
		Me.Datafine.TabStop = False
		Me.Datafine.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		Me.Command18.BackColor = System.Drawing.SystemColors.Control
		Me.Command18.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command18.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command18.Image = CType(resources.GetObject("Command18.Image"), System.Drawing.Image)
		Me.Command18.Location = New System.Drawing.Point(835, 20)
		Me.Command18.Margin = New System.Windows.Forms.Padding(4)
		Me.Command18.Name = "Command18"
		Me.Command18.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command18.Size = New System.Drawing.Size(161, 70)
		Me.Command18.TabIndex = 5
		Me.Command18.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command18.UseVisualStyleBackColor = False
		Me.Label20.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.Label20.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label20.ForeColor = System.Drawing.Color.White
		Me.Label20.Location = New System.Drawing.Point(341, 40)
		Me.Label20.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label20.Name = "Label20"
		Me.Label20.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label20.Size = New System.Drawing.Size(131, 21)
		Me.Label20.TabIndex = 16
		Me.Label20.Text = "Balance <> 0"
		Me.Label7.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label7.ForeColor = System.Drawing.Color.White
		Me.Label7.Location = New System.Drawing.Point(245, 40)
		Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label7.Name = "Label7"
		Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label7.Size = New System.Drawing.Size(76, 21)
		Me.Label7.TabIndex = 10
		Me.Label7.Text = "Group"
		Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopCenter
		Me.DatainiziotransEtichetta.AutoSize = True
		Me.DatainiziotransEtichetta.BackColor = System.Drawing.SystemColors.Control
		Me.DatainiziotransEtichetta.Cursor = System.Windows.Forms.Cursors.Default
		Me.DatainiziotransEtichetta.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.DatainiziotransEtichetta.Location = New System.Drawing.Point(11, 42)
		Me.DatainiziotransEtichetta.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.DatainiziotransEtichetta.Name = "DatainiziotransEtichetta"
		Me.DatainiziotransEtichetta.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DatainiziotransEtichetta.Size = New System.Drawing.Size(30, 13)
		Me.DatainiziotransEtichetta.TabIndex = 8
		Me.DatainiziotransEtichetta.Text = "From"
		Me.DatafinetransEtichetta.AutoSize = True
		Me.DatafinetransEtichetta.BackColor = System.Drawing.SystemColors.Control
		Me.DatafinetransEtichetta.Cursor = System.Windows.Forms.Cursors.Default
		Me.DatafinetransEtichetta.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.DatafinetransEtichetta.Location = New System.Drawing.Point(131, 42)
		Me.DatafinetransEtichetta.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.DatafinetransEtichetta.Name = "DatafinetransEtichetta"
		Me.DatafinetransEtichetta.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DatafinetransEtichetta.Size = New System.Drawing.Size(20, 13)
		Me.DatafinetransEtichetta.TabIndex = 7
		Me.DatafinetransEtichetta.Text = "To"
		Me.DataGrid1.AllowUserToAddRows = False
		Me.DataGrid1.AllowUserToDeleteRows = False
		Me.DataGrid1.AllowUserToOrderColumns = True
		Me.DataGrid1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.DataGrid1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
		Me.DataGrid1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
		Me.DataGrid1.Location = New System.Drawing.Point(5, 98)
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
		Me.DataGrid1.Size = New System.Drawing.Size(1004, 562)
		Me.DataGrid1.StandardTab = True
		Me.DataGrid1.TabIndex = 11
		Me.DataGrid1.TabStop = False
		Me.DataGrid1.VirtualMode = True
		Me.DataBItem.FormattingEnabled = True
		Me.DataBItem.Location = New System.Drawing.Point(115, 42)
		Me.DataBItem.Margin = New System.Windows.Forms.Padding(4)
		Me.DataBItem.Name = "DataBItem"
		Me.DataBItem.Size = New System.Drawing.Size(481, 21)
		Me.DataBItem.TabIndex = 0
		Me.DcProgettoL.FormattingEnabled = True
		Me.DcProgettoL.Location = New System.Drawing.Point(115, 68)
		Me.DcProgettoL.Margin = New System.Windows.Forms.Padding(4)
		Me.DcProgettoL.Name = "DcProgettoL"
		Me.DcProgettoL.Size = New System.Drawing.Size(321, 21)
		Me.DcProgettoL.TabIndex = 13
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label3.Location = New System.Drawing.Point(11, 68)
		Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(87, 21)
		Me.Label3.TabIndex = 14
		Me.Label3.Text = "Project"
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label1.Location = New System.Drawing.Point(11, 42)
		Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(87, 21)
		Me.Label1.TabIndex = 6
		Me.Label1.Text = "Account"
		Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label21.ForeColor = System.Drawing.Color.White
		Me.Label21.Location = New System.Drawing.Point(-112, 0)
		Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label21.Name = "Label21"
		Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label21.Size = New System.Drawing.Size(1239, 31)
		Me.Label21.TabIndex = 4
		Me.Label21.Text = "Display Charges not Reported to the Donor"
		Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(1013, 777)
		Me.Controls.Add(Me.Frame1)
		Me.Controls.Add(Me.DataGrid1)
		Me.Controls.Add(Me.DataBItem)
		Me.Controls.Add(Me.DcProgettoL)
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.Label21)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Location = New System.Drawing.Point(4, 23)
		Me.Margin = New System.Windows.Forms.Padding(4)
		Me.MaximizeBox = False
		Me.Name = "VisualizzaSaldiOneriNR"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Frame1.ResumeLayout(False)
		Me.Frame1.PerformLayout()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
