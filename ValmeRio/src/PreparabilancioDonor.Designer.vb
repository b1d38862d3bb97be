<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreparabilancioDonor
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
	Public WithEvents Command44 As System.Windows.Forms.Button
	Public WithEvents Command45 As System.Windows.Forms.Button
	Public WithEvents Frame13 As System.Windows.Forms.GroupBox
	Public WithEvents DataInizio0 As System.Windows.Forms.TextBox
	Public WithEvents DataFine As System.Windows.Forms.TextBox
	Public WithEvents DataInizio1 As System.Windows.Forms.TextBox
	Public WithEvents Command8 As System.Windows.Forms.Button
	Public WithEvents txtFileOrigine As System.Windows.Forms.TextBox
	Public WithEvents Command6 As System.Windows.Forms.Button
	Public WithEvents Command4 As System.Windows.Forms.Button
	Public WithEvents Command12 As System.Windows.Forms.Button
	Public CommonDialog1Open As System.Windows.Forms.OpenFileDialog
	Public WithEvents ComboSede As System.Windows.Forms.ComboBox
	Public WithEvents DcProgetto As System.Windows.Forms.ComboBox
	Public WithEvents DcStato As System.Windows.Forms.ComboBox
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents Command3 As System.Windows.Forms.Button
	Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	Public WithEvents Label21 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(PreparabilancioDonor))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.Frame13 = New System.Windows.Forms.GroupBox
		Me.Command44 = New System.Windows.Forms.Button
		Me.Command45 = New System.Windows.Forms.Button
		Me.Frame1 = New System.Windows.Forms.GroupBox
		Me.DataInizio0 = New System.Windows.Forms.TextBox
		Me.DataFine = New System.Windows.Forms.TextBox
		Me.DataInizio1 = New System.Windows.Forms.TextBox
		Me.Command8 = New System.Windows.Forms.Button
		Me.txtFileOrigine = New System.Windows.Forms.TextBox
		Me.Command6 = New System.Windows.Forms.Button
		Me.Command4 = New System.Windows.Forms.Button
		Me.Command12 = New System.Windows.Forms.Button
		Me.ComboSede = New System.Windows.Forms.ComboBox
		Me.DcProgetto = New System.Windows.Forms.ComboBox
		Me.DcStato = New System.Windows.Forms.ComboBox
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label5 = New System.Windows.Forms.Label
		Me.CommonDialog1Open = New System.Windows.Forms.OpenFileDialog
		Me.Command3 = New System.Windows.Forms.Button
		Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
		Me.Label21 = New System.Windows.Forms.Label
		Me.Frame13.SuspendLayout()
		Me.Frame1.SuspendLayout()
		Me.SuspendLayout()
		'
		'Frame13
		'
		Me.Frame13.BackColor = System.Drawing.SystemColors.Control
		Me.Frame13.Controls.Add(Me.Command44)
		Me.Frame13.Controls.Add(Me.Command45)
		Me.Frame13.ForeColor = System.Drawing.Color.Navy
		Me.Frame13.Location = New System.Drawing.Point(499, 44)
		Me.Frame13.Margin = New System.Windows.Forms.Padding(4)
		Me.Frame13.Name = "Frame13"
		Me.Frame13.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame13.Size = New System.Drawing.Size(212, 208)
		Me.Frame13.TabIndex = 19
		Me.Frame13.TabStop = False
		Me.Frame13.Text = "Projects"
		Me.Frame13.Visible = False
		'
		'Command44
		'
		Me.Command44.BackColor = System.Drawing.SystemColors.Control
		Me.Command44.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command44.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command44.Image = CType(resources.GetObject("Command44.Image"), System.Drawing.Image)
		Me.Command44.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command44.Location = New System.Drawing.Point(11, 108)
		Me.Command44.Margin = New System.Windows.Forms.Padding(4)
		Me.Command44.Name = "Command44"
		Me.Command44.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command44.Size = New System.Drawing.Size(193, 75)
		Me.Command44.TabIndex = 21
		Me.Command44.Text = "Balances Closed Projects"
		Me.Command44.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command44.UseVisualStyleBackColor = False
		'
		'Command45
		'
		Me.Command45.BackColor = System.Drawing.SystemColors.Control
		Me.Command45.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command45.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command45.Image = CType(resources.GetObject("Command45.Image"), System.Drawing.Image)
		Me.Command45.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command45.Location = New System.Drawing.Point(11, 20)
		Me.Command45.Margin = New System.Windows.Forms.Padding(4)
		Me.Command45.Name = "Command45"
		Me.Command45.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command45.Size = New System.Drawing.Size(193, 75)
		Me.Command45.TabIndex = 20
		Me.Command45.Text = "Booking"
		Me.Command45.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command45.UseVisualStyleBackColor = False
		'
		'Frame1
		'
		Me.Frame1.BackColor = System.Drawing.SystemColors.Control
		Me.Frame1.Controls.Add(Me.DataInizio0)
		Me.Frame1.Controls.Add(Me.DataFine)
		Me.Frame1.Controls.Add(Me.DataInizio1)
		Me.Frame1.Controls.Add(Me.Command8)
		Me.Frame1.Controls.Add(Me.txtFileOrigine)
		Me.Frame1.Controls.Add(Me.Command6)
		Me.Frame1.Controls.Add(Me.Command4)
		Me.Frame1.Controls.Add(Me.Command12)
		Me.Frame1.Controls.Add(Me.ComboSede)
		Me.Frame1.Controls.Add(Me.DcProgetto)
		Me.Frame1.Controls.Add(Me.DcStato)
		Me.Frame1.Controls.Add(Me.Label1)
		Me.Frame1.Controls.Add(Me.Label2)
		Me.Frame1.Controls.Add(Me.Label3)
		Me.Frame1.Controls.Add(Me.Label4)
		Me.Frame1.Controls.Add(Me.Label5)
		Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame1.Location = New System.Drawing.Point(7, 39)
		Me.Frame1.Margin = New System.Windows.Forms.Padding(4)
		Me.Frame1.Name = "Frame1"
		Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame1.Size = New System.Drawing.Size(484, 278)
		Me.Frame1.TabIndex = 6
		Me.Frame1.TabStop = False
		'
		'DataInizio0
		'
		Me.DataInizio0.AcceptsReturn = True
		Me.DataInizio0.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.DataInizio0.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.DataInizio0.Enabled = False
		Me.DataInizio0.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DataInizio0.Location = New System.Drawing.Point(327, 19)
		Me.DataInizio0.Margin = New System.Windows.Forms.Padding(4)
		Me.DataInizio0.MaxLength = 0
		Me.DataInizio0.Name = "DataInizio0"
		Me.DataInizio0.ReadOnly = True
		Me.DataInizio0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DataInizio0.Size = New System.Drawing.Size(139, 20)
		Me.DataInizio0.TabIndex = 11
		Me.DataInizio0.TabStop = False
		Me.DataInizio0.Visible = False
		'
		'DataFine
		'
		Me.DataFine.AcceptsReturn = True
		Me.DataFine.BackColor = System.Drawing.SystemColors.Window
		Me.DataFine.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.DataFine.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DataFine.Location = New System.Drawing.Point(227, 20)
		Me.DataFine.Margin = New System.Windows.Forms.Padding(4)
		Me.DataFine.MaxLength = 0
		Me.DataFine.Name = "DataFine"
		Me.DataFine.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DataFine.Size = New System.Drawing.Size(96, 20)
		Me.DataFine.TabIndex = 1
		Me.DataFine.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'DataInizio1
		'
		Me.DataInizio1.AcceptsReturn = True
		Me.DataInizio1.BackColor = System.Drawing.SystemColors.Window
		Me.DataInizio1.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.DataInizio1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DataInizio1.Location = New System.Drawing.Point(96, 20)
		Me.DataInizio1.Margin = New System.Windows.Forms.Padding(4)
		Me.DataInizio1.MaxLength = 0
		Me.DataInizio1.Name = "DataInizio1"
		Me.DataInizio1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DataInizio1.Size = New System.Drawing.Size(96, 20)
		Me.DataInizio1.TabIndex = 0
		Me.DataInizio1.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
		'
		'Command8
		'
		Me.Command8.BackColor = System.Drawing.SystemColors.Control
		Me.Command8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command8.Image = CType(resources.GetObject("Command8.Image"), System.Drawing.Image)
		Me.Command8.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command8.Location = New System.Drawing.Point(290, 191)
		Me.Command8.Margin = New System.Windows.Forms.Padding(4)
		Me.Command8.Name = "Command8"
		Me.Command8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command8.Size = New System.Drawing.Size(181, 75)
		Me.Command8.TabIndex = 10
		Me.Command8.Text = "Print Ledger Bookkeeping"
		Me.Command8.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command8.UseVisualStyleBackColor = False
		'
		'txtFileOrigine
		'
		Me.txtFileOrigine.AcceptsReturn = True
		Me.txtFileOrigine.BackColor = System.Drawing.Color.Red
		Me.txtFileOrigine.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.txtFileOrigine.ForeColor = System.Drawing.SystemColors.WindowText
		Me.txtFileOrigine.Location = New System.Drawing.Point(290, 220)
		Me.txtFileOrigine.Margin = New System.Windows.Forms.Padding(4)
		Me.txtFileOrigine.MaxLength = 0
		Me.txtFileOrigine.Name = "txtFileOrigine"
		Me.txtFileOrigine.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.txtFileOrigine.Size = New System.Drawing.Size(139, 20)
		Me.txtFileOrigine.TabIndex = 9
		Me.txtFileOrigine.Text = "Text1"
		Me.txtFileOrigine.Visible = False
		'
		'Command6
		'
		Me.Command6.BackColor = System.Drawing.SystemColors.Control
		Me.Command6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command6.Image = CType(resources.GetObject("Command6.Image"), System.Drawing.Image)
		Me.Command6.Location = New System.Drawing.Point(24, 191)
		Me.Command6.Margin = New System.Windows.Forms.Padding(4)
		Me.Command6.Name = "Command6"
		Me.Command6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command6.Size = New System.Drawing.Size(181, 75)
		Me.Command6.TabIndex = 8
		Me.Command6.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command6.UseVisualStyleBackColor = False
		'
		'Command4
		'
		Me.Command4.BackColor = System.Drawing.SystemColors.Control
		Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
		Me.Command4.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command4.Location = New System.Drawing.Point(290, 108)
		Me.Command4.Margin = New System.Windows.Forms.Padding(4)
		Me.Command4.Name = "Command4"
		Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command4.Size = New System.Drawing.Size(181, 75)
		Me.Command4.TabIndex = 7
		Me.Command4.Text = "Trial Balance"
		Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command4.UseVisualStyleBackColor = False
		'
		'Command12
		'
		Me.Command12.BackColor = System.Drawing.SystemColors.Control
		Me.Command12.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command12.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command12.Image = CType(resources.GetObject("Command12.Image"), System.Drawing.Image)
		Me.Command12.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command12.Location = New System.Drawing.Point(24, 108)
		Me.Command12.Margin = New System.Windows.Forms.Padding(4)
		Me.Command12.Name = "Command12"
		Me.Command12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command12.Size = New System.Drawing.Size(181, 75)
		Me.Command12.TabIndex = 4
		Me.Command12.Text = "Process Trial Bal."
		Me.Command12.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command12.UseVisualStyleBackColor = False
		'
		'ComboSede
		'
		Me.ComboSede.FormattingEnabled = True
		Me.ComboSede.Location = New System.Drawing.Point(94, 67)
		Me.ComboSede.Margin = New System.Windows.Forms.Padding(4)
		Me.ComboSede.Name = "ComboSede"
		Me.ComboSede.Size = New System.Drawing.Size(153, 21)
		Me.ComboSede.TabIndex = 3
		'
		'DcProgetto
		'
		Me.DcProgetto.FormattingEnabled = True
		Me.DcProgetto.Location = New System.Drawing.Point(94, 43)
		Me.DcProgetto.Margin = New System.Windows.Forms.Padding(4)
		Me.DcProgetto.Name = "DcProgetto"
		Me.DcProgetto.Size = New System.Drawing.Size(377, 21)
		Me.DcProgetto.TabIndex = 2
		'
		'DcStato
		'
		Me.DcStato.FormattingEnabled = True
		Me.DcStato.Location = New System.Drawing.Point(310, 67)
		Me.DcStato.Margin = New System.Windows.Forms.Padding(4)
		Me.DcStato.Name = "DcStato"
		Me.DcStato.Size = New System.Drawing.Size(161, 21)
		Me.DcStato.TabIndex = 22
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label1.Location = New System.Drawing.Point(21, 21)
		Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(55, 21)
		Me.Label1.TabIndex = 16
		Me.Label1.Text = "From"
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label2.Location = New System.Drawing.Point(196, 21)
		Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(27, 21)
		Me.Label2.TabIndex = 15
		Me.Label2.Text = "To"
		Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label3.Location = New System.Drawing.Point(21, 46)
		Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(87, 21)
		Me.Label3.TabIndex = 14
		Me.Label3.Text = "Project"
		'
		'Label4
		'
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label4.Location = New System.Drawing.Point(21, 69)
		Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(76, 21)
		Me.Label4.TabIndex = 13
		Me.Label4.Text = "Branch"
		'
		'Label5
		'
		Me.Label5.BackColor = System.Drawing.SystemColors.Control
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label5.Location = New System.Drawing.Point(255, 69)
		Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(76, 21)
		Me.Label5.TabIndex = 12
		Me.Label5.Text = "Country"
		'
		'Command3
		'
		Me.Command3.BackColor = System.Drawing.SystemColors.Control
		Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command3.Image = CType(resources.GetObject("Command3.Image"), System.Drawing.Image)
		Me.Command3.Location = New System.Drawing.Point(499, 254)
		Me.Command3.Margin = New System.Windows.Forms.Padding(4)
		Me.Command3.Name = "Command3"
		Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command3.Size = New System.Drawing.Size(204, 80)
		Me.Command3.TabIndex = 5
		Me.Command3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command3.UseVisualStyleBackColor = False
		'
		'ProgressBar1
		'
		Me.ProgressBar1.Location = New System.Drawing.Point(7, 325)
		Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(4)
		Me.ProgressBar1.Maximum = 10000
		Me.ProgressBar1.Name = "ProgressBar1"
		Me.ProgressBar1.Size = New System.Drawing.Size(484, 9)
		Me.ProgressBar1.TabIndex = 17
		'
		'Label21
		'
		Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label21.ForeColor = System.Drawing.Color.White
		Me.Label21.Location = New System.Drawing.Point(-256, 0)
		Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
		Me.Label21.Name = "Label21"
		Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label21.Size = New System.Drawing.Size(1228, 31)
		Me.Label21.TabIndex = 18
		Me.Label21.Text = "Trial Balance by Projects"
		Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'PreparabilancioDonor
		'
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(716, 342)
		Me.Controls.Add(Me.Frame13)
		Me.Controls.Add(Me.Frame1)
		Me.Controls.Add(Me.Command3)
		Me.Controls.Add(Me.ProgressBar1)
		Me.Controls.Add(Me.Label21)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(4, 23)
		Me.Margin = New System.Windows.Forms.Padding(4)
		Me.MaximizeBox = False
		Me.Name = "PreparabilancioDonor"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Frame13.ResumeLayout(False)
		Me.Frame1.ResumeLayout(False)
		Me.Frame1.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
