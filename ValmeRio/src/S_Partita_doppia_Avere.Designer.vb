<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class S_Partita_doppia_Avere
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
	Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
	Public WithEvents Option12 As System.Windows.Forms.RadioButton
	Public WithEvents Option11 As System.Windows.Forms.RadioButton
	Public WithEvents Option10 As System.Windows.Forms.RadioButton
	Public WithEvents passaggio As System.Windows.Forms.TextBox
	Public WithEvents DataCombo3 As System.Windows.Forms.ComboBox
	Public WithEvents DCBItem As System.Windows.Forms.ComboBox
	Public WithEvents Label25 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label26 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Frame3 As System.Windows.Forms.GroupBox
	Public WithEvents Data As System.Windows.Forms.TextBox
	Public WithEvents Data_report As System.Windows.Forms.TextBox
	Public WithEvents Nr_record As System.Windows.Forms.TextBox
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Label9 As System.Windows.Forms.Label
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents Command4 As System.Windows.Forms.Button
	Public WithEvents ComboSedeAmm As System.Windows.Forms.ComboBox
	Public WithEvents ComboSede As System.Windows.Forms.ComboBox
	Public WithEvents DcProgetto As System.Windows.Forms.ComboBox
	Public WithEvents Label24 As System.Windows.Forms.Label
	Public WithEvents Label22 As System.Windows.Forms.Label
	Public WithEvents Label10 As System.Windows.Forms.Label
	Public WithEvents Label21 As System.Windows.Forms.Label

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(S_Partita_doppia_Avere))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.ComboLingua = New System.Windows.Forms.ComboBox()
		Me.Frame3 = New System.Windows.Forms.GroupBox()
		Me.Option12 = New System.Windows.Forms.RadioButton()
		Me.Option11 = New System.Windows.Forms.RadioButton()
		Me.Option10 = New System.Windows.Forms.RadioButton()
		Me.passaggio = New System.Windows.Forms.TextBox()
		Me.DataCombo3 = New System.Windows.Forms.ComboBox()
		Me.DCBItem = New System.Windows.Forms.ComboBox()
		Me.Label25 = New System.Windows.Forms.Label()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Label26 = New System.Windows.Forms.Label()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.Frame2 = New System.Windows.Forms.GroupBox()
		Me.Data = New System.Windows.Forms.TextBox()
		Me.Data_report = New System.Windows.Forms.TextBox()
		Me.Nr_record = New System.Windows.Forms.TextBox()
		Me.Label7 = New System.Windows.Forms.Label()
		Me.Label8 = New System.Windows.Forms.Label()
		Me.Label9 = New System.Windows.Forms.Label()
		Me.Command1 = New System.Windows.Forms.Button()
		Me.Command4 = New System.Windows.Forms.Button()
		Me.ComboSedeAmm = New System.Windows.Forms.ComboBox()
		Me.ComboSede = New System.Windows.Forms.ComboBox()
		Me.DcProgetto = New System.Windows.Forms.ComboBox()
		Me.Label24 = New System.Windows.Forms.Label()
		Me.Label22 = New System.Windows.Forms.Label()
		Me.Label10 = New System.Windows.Forms.Label()
		Me.Label21 = New System.Windows.Forms.Label()
		Me.Frame3.SuspendLayout()
		Me.Frame2.SuspendLayout()
		Me.SuspendLayout()
		'
		'ComboLingua
		'
		Me.ComboLingua.BackColor = System.Drawing.SystemColors.Window
		Me.ComboLingua.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboLingua.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboLingua.Location = New System.Drawing.Point(0, 2)
		Me.ComboLingua.Name = "ComboLingua"
		Me.ComboLingua.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboLingua.Size = New System.Drawing.Size(41, 21)
		Me.ComboLingua.TabIndex = 27
		Me.ComboLingua.Text = "IT"
		'
		'Frame3
		'
		Me.Frame3.BackColor = System.Drawing.SystemColors.Control
		Me.Frame3.Controls.Add(Me.Option12)
		Me.Frame3.Controls.Add(Me.Option11)
		Me.Frame3.Controls.Add(Me.Option10)
		Me.Frame3.Controls.Add(Me.passaggio)
		Me.Frame3.Controls.Add(Me.DataCombo3)
		Me.Frame3.Controls.Add(Me.DCBItem)
		Me.Frame3.Controls.Add(Me.Label25)
		Me.Frame3.Controls.Add(Me.Label1)
		Me.Frame3.Controls.Add(Me.Label26)
		Me.Frame3.Controls.Add(Me.Label2)
		Me.Frame3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Frame3.Location = New System.Drawing.Point(3, 128)
		Me.Frame3.Name = "Frame3"
		Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame3.Size = New System.Drawing.Size(577, 113)
		Me.Frame3.TabIndex = 13
		Me.Frame3.TabStop = False
		Me.Frame3.Text = "Account to be debited"
		'
		'Option12
		'
		Me.Option12.BackColor = System.Drawing.SystemColors.Control
		Me.Option12.Checked = True
		Me.Option12.Cursor = System.Windows.Forms.Cursors.Default
		Me.Option12.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Option12.Location = New System.Drawing.Point(464, 23)
		Me.Option12.Name = "Option12"
		Me.Option12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Option12.Size = New System.Drawing.Size(17, 17)
		Me.Option12.TabIndex = 23
		Me.Option12.TabStop = True
		Me.Option12.UseVisualStyleBackColor = False
		'
		'Option11
		'
		Me.Option11.BackColor = System.Drawing.SystemColors.Control
		Me.Option11.Cursor = System.Windows.Forms.Cursors.Default
		Me.Option11.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Option11.Location = New System.Drawing.Point(362, 23)
		Me.Option11.Name = "Option11"
		Me.Option11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Option11.Size = New System.Drawing.Size(17, 17)
		Me.Option11.TabIndex = 22
		Me.Option11.TabStop = True
		Me.Option11.UseVisualStyleBackColor = False
		'
		'Option10
		'
		Me.Option10.BackColor = System.Drawing.SystemColors.Control
		Me.Option10.Cursor = System.Windows.Forms.Cursors.Default
		Me.Option10.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Option10.Location = New System.Drawing.Point(160, 23)
		Me.Option10.Name = "Option10"
		Me.Option10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Option10.Size = New System.Drawing.Size(17, 17)
		Me.Option10.TabIndex = 21
		Me.Option10.TabStop = True
		Me.Option10.UseVisualStyleBackColor = False
		'
		'passaggio
		'
		Me.passaggio.AcceptsReturn = True
		Me.passaggio.BackColor = System.Drawing.Color.Red
		Me.passaggio.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.passaggio.ForeColor = System.Drawing.SystemColors.WindowText
		Me.passaggio.Location = New System.Drawing.Point(0, 0)
		Me.passaggio.MaxLength = 0
		Me.passaggio.Name = "passaggio"
		Me.passaggio.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.passaggio.Size = New System.Drawing.Size(17, 20)
		Me.passaggio.TabIndex = 14
		Me.passaggio.TabStop = False
		Me.passaggio.Visible = False
		'
		'DataCombo3
		'
		Me.DataCombo3.FormattingEnabled = True
		Me.DataCombo3.Location = New System.Drawing.Point(97, 72)
		Me.DataCombo3.Name = "DataCombo3"
		Me.DataCombo3.Size = New System.Drawing.Size(305, 21)
		Me.DataCombo3.TabIndex = 1
		'
		'DCBItem
		'
		Me.DCBItem.FormattingEnabled = True
		Me.DCBItem.Location = New System.Drawing.Point(25, 42)
		Me.DCBItem.Name = "DCBItem"
		Me.DCBItem.Size = New System.Drawing.Size(456, 21)
		Me.DCBItem.TabIndex = 0
		'
		'Label25
		'
		Me.Label25.BackColor = System.Drawing.SystemColors.Control
		Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label25.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label25.Location = New System.Drawing.Point(24, 24)
		Me.Label25.Name = "Label25"
		Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label25.Size = New System.Drawing.Size(136, 15)
		Me.Label25.TabIndex = 26
		Me.Label25.Text = "View: Digit B.Items"
		Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label1.Location = New System.Drawing.Point(177, 24)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(185, 15)
		Me.Label1.TabIndex = 25
		Me.Label1.Text = "Only B.Items Project A---->Z"
		Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label26
		'
		Me.Label26.BackColor = System.Drawing.SystemColors.Control
		Me.Label26.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label26.Location = New System.Drawing.Point(379, 24)
		Me.Label26.Name = "Label26"
		Me.Label26.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label26.Size = New System.Drawing.Size(80, 15)
		Me.Label26.TabIndex = 24
		Me.Label26.Text = "Clear filters"
		Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label2.Location = New System.Drawing.Point(24, 75)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(73, 15)
		Me.Label2.TabIndex = 18
		Me.Label2.Text = "Deb/Creditor"
		Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Frame2
		'
		Me.Frame2.BackColor = System.Drawing.SystemColors.Control
		Me.Frame2.Controls.Add(Me.Data)
		Me.Frame2.Controls.Add(Me.Data_report)
		Me.Frame2.Controls.Add(Me.Nr_record)
		Me.Frame2.Controls.Add(Me.Label7)
		Me.Frame2.Controls.Add(Me.Label8)
		Me.Frame2.Controls.Add(Me.Label9)
		Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame2.Location = New System.Drawing.Point(3, 80)
		Me.Frame2.Name = "Frame2"
		Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame2.Size = New System.Drawing.Size(577, 41)
		Me.Frame2.TabIndex = 8
		Me.Frame2.TabStop = False
		'
		'Data
		'
		Me.Data.AcceptsReturn = True
		Me.Data.BackColor = System.Drawing.SystemColors.Window
		Me.Data.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Data.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Data.Location = New System.Drawing.Point(50, 16)
		Me.Data.MaxLength = 0
		Me.Data.Name = "Data"
		Me.Data.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Data.Size = New System.Drawing.Size(81, 20)
		Me.Data.TabIndex = 0
		Me.Data.TabStop = False
		'
		'Data_report
		'
		Me.Data_report.AcceptsReturn = True
		Me.Data_report.BackColor = System.Drawing.SystemColors.Window
		Me.Data_report.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Data_report.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Data_report.Location = New System.Drawing.Point(211, 16)
		Me.Data_report.MaxLength = 0
		Me.Data_report.Name = "Data_report"
		Me.Data_report.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Data_report.Size = New System.Drawing.Size(81, 20)
		Me.Data_report.TabIndex = 1
		Me.Data_report.TabStop = False
		'
		'Nr_record
		'
		Me.Nr_record.AcceptsReturn = True
		Me.Nr_record.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.Nr_record.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Nr_record.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Nr_record.Location = New System.Drawing.Point(463, 16)
		Me.Nr_record.MaxLength = 0
		Me.Nr_record.Name = "Nr_record"
		Me.Nr_record.ReadOnly = True
		Me.Nr_record.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Nr_record.Size = New System.Drawing.Size(97, 20)
		Me.Nr_record.TabIndex = 9
		Me.Nr_record.TabStop = False
		'
		'Label7
		'
		Me.Label7.BackColor = System.Drawing.SystemColors.Control
		Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label7.Location = New System.Drawing.Point(8, 19)
		Me.Label7.Name = "Label7"
		Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label7.Size = New System.Drawing.Size(41, 15)
		Me.Label7.TabIndex = 12
		Me.Label7.Text = "Date"
		Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label8
		'
		Me.Label8.BackColor = System.Drawing.SystemColors.Control
		Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label8.Location = New System.Drawing.Point(132, 19)
		Me.Label8.Name = "Label8"
		Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label8.Size = New System.Drawing.Size(78, 15)
		Me.Label8.TabIndex = 11
		Me.Label8.Text = "Report Date"
		Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label9
		'
		Me.Label9.BackColor = System.Drawing.SystemColors.Control
		Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label9.Location = New System.Drawing.Point(293, 19)
		Me.Label9.Name = "Label9"
		Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label9.Size = New System.Drawing.Size(169, 15)
		Me.Label9.TabIndex = 10
		Me.Label9.Text = "Last Rcd. Number"
		Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Command1
		'
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
		Me.Command1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command1.Location = New System.Drawing.Point(312, 248)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(129, 57)
		Me.Command1.TabIndex = 3
		Me.Command1.TabStop = False
		Me.Command1.Text = "Enter C/Accounts"
		Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command1.UseVisualStyleBackColor = False
		'
		'Command4
		'
		Me.Command4.BackColor = System.Drawing.SystemColors.Control
		Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
		Me.Command4.Location = New System.Drawing.Point(448, 248)
		Me.Command4.Name = "Command4"
		Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command4.Size = New System.Drawing.Size(129, 57)
		Me.Command4.TabIndex = 7
		Me.Command4.TabStop = False
		Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command4.UseVisualStyleBackColor = False
		'
		'ComboSedeAmm
		'
		Me.ComboSedeAmm.FormattingEnabled = True
		Me.ComboSedeAmm.Location = New System.Drawing.Point(427, 56)
		Me.ComboSedeAmm.Name = "ComboSedeAmm"
		Me.ComboSedeAmm.Size = New System.Drawing.Size(153, 21)
		Me.ComboSedeAmm.TabIndex = 2
		'
		'ComboSede
		'
		Me.ComboSede.FormattingEnabled = True
		Me.ComboSede.Location = New System.Drawing.Point(123, 56)
		Me.ComboSede.Name = "ComboSede"
		Me.ComboSede.Size = New System.Drawing.Size(153, 21)
		Me.ComboSede.TabIndex = 1
		'
		'DcProgetto
		'
		Me.DcProgetto.FormattingEnabled = True
		Me.DcProgetto.Location = New System.Drawing.Point(123, 32)
		Me.DcProgetto.Name = "DcProgetto"
		Me.DcProgetto.Size = New System.Drawing.Size(457, 21)
		Me.DcProgetto.TabIndex = 0
		'
		'Label24
		'
		Me.Label24.BackColor = System.Drawing.SystemColors.Control
		Me.Label24.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label24.Location = New System.Drawing.Point(282, 59)
		Me.Label24.Name = "Label24"
		Me.Label24.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label24.Size = New System.Drawing.Size(136, 15)
		Me.Label24.TabIndex = 17
		Me.Label24.Text = "Field"
		Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Label22
		'
		Me.Label22.BackColor = System.Drawing.SystemColors.Control
		Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label22.Location = New System.Drawing.Point(3, 59)
		Me.Label22.Name = "Label22"
		Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label22.Size = New System.Drawing.Size(114, 15)
		Me.Label22.TabIndex = 16
		Me.Label22.Text = "Branch"
		Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label10
		'
		Me.Label10.BackColor = System.Drawing.SystemColors.Control
		Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label10.Location = New System.Drawing.Point(3, 35)
		Me.Label10.Name = "Label10"
		Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label10.Size = New System.Drawing.Size(81, 15)
		Me.Label10.TabIndex = 15
		Me.Label10.Text = "Project"
		Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
		'
		'Label21
		'
		Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label21.ForeColor = System.Drawing.Color.White
		Me.Label21.Location = New System.Drawing.Point(-141, 0)
		Me.Label21.Name = "Label21"
		Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label21.Size = New System.Drawing.Size(865, 25)
		Me.Label21.TabIndex = 6
		Me.Label21.Text = "Bookkeeping - Simple to Simple"
		Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'S_Partita_doppia_Avere
		'
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(583, 315)
		Me.Controls.Add(Me.ComboLingua)
		Me.Controls.Add(Me.Frame3)
		Me.Controls.Add(Me.Frame2)
		Me.Controls.Add(Me.Command1)
		Me.Controls.Add(Me.Command4)
		Me.Controls.Add(Me.ComboSedeAmm)
		Me.Controls.Add(Me.ComboSede)
		Me.Controls.Add(Me.DcProgetto)
		Me.Controls.Add(Me.Label24)
		Me.Controls.Add(Me.Label22)
		Me.Controls.Add(Me.Label10)
		Me.Controls.Add(Me.Label21)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(125, 124)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "S_Partita_doppia_Avere"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Frame3.ResumeLayout(False)
		Me.Frame3.PerformLayout()
		Me.Frame2.ResumeLayout(False)
		Me.Frame2.PerformLayout()
		Me.ResumeLayout(False)

	End Sub
#End Region 
End Class
