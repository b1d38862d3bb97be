<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class I_AnticipoExp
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
	Public WithEvents V_sede As System.Windows.Forms.TextBox
	Public WithEvents v_progetto As System.Windows.Forms.TextBox
	Public WithEvents v_Valuta As System.Windows.Forms.TextBox
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents Numerotransazione As System.Windows.Forms.TextBox
	Public WithEvents Description As System.Windows.Forms.TextBox
	Public WithEvents grossbirr As System.Windows.Forms.TextBox
	Public WithEvents Iddate As System.Windows.Forms.TextBox
	Public WithEvents DataCombo3 As System.Windows.Forms.ComboBox
	Public WithEvents DcProgettoL As System.Windows.Forms.ComboBox
	Public WithEvents DCSede As System.Windows.Forms.ComboBox
	Public WithEvents DCSedeAmm As System.Windows.Forms.ComboBox
	Public WithEvents DCBItem As System.Windows.Forms.ComboBox
	Public WithEvents Label11 As System.Windows.Forms.Label
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label18 As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Label13 As System.Windows.Forms.Label
	Public WithEvents Label24 As System.Windows.Forms.Label
	Public WithEvents Label22 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents Command4 As System.Windows.Forms.Button
	Public WithEvents Label21 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(I_AnticipoExp))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.Label4 = New System.Windows.Forms.Label
		Me.Label3 = New System.Windows.Forms.Label
		Me.Label13 = New System.Windows.Forms.Label
		Me.ComboLingua = New System.Windows.Forms.ComboBox
		Me.V_sede = New System.Windows.Forms.TextBox
		Me.v_progetto = New System.Windows.Forms.TextBox
		Me.v_Valuta = New System.Windows.Forms.TextBox
		Me.Command1 = New System.Windows.Forms.Button
		Me.Frame2 = New System.Windows.Forms.GroupBox
		Me.Combo3 = New System.Windows.Forms.TextBox
		Me.Description = New System.Windows.Forms.TextBox
		Me.grossbirr = New System.Windows.Forms.TextBox
		Me.Iddate = New System.Windows.Forms.TextBox
		Me.DataCombo3 = New System.Windows.Forms.ComboBox
		Me.DcProgettoL = New System.Windows.Forms.ComboBox
		Me.DCSede = New System.Windows.Forms.ComboBox
		Me.DCSedeAmm = New System.Windows.Forms.ComboBox
		Me.DCBItem = New System.Windows.Forms.ComboBox
		Me.Label18 = New System.Windows.Forms.Label
		Me.Label8 = New System.Windows.Forms.Label
		Me.Label24 = New System.Windows.Forms.Label
		Me.Label22 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.Label1 = New System.Windows.Forms.Label
		Me.Numerotransazione = New System.Windows.Forms.TextBox
		Me.Label11 = New System.Windows.Forms.Label
		Me.Command4 = New System.Windows.Forms.Button
		Me.Label21 = New System.Windows.Forms.Label
		Me.Frame2.SuspendLayout()
		Me.SuspendLayout()
		Me.Label4.BackColor = System.Drawing.SystemColors.Control
		Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label4.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
		Me.Label4.Location = New System.Drawing.Point(8, 156)
		Me.Label4.Name = "Label4"
		Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label4.Size = New System.Drawing.Size(106, 17)
		Me.Label4.TabIndex = 24
		Me.Label4.Text = "Description"
		Me.ToolTip1.SetToolTip(Me.Label4, "Debit = Dare")
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
		Me.Label3.Location = New System.Drawing.Point(8, 135)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(106, 17)
		Me.Label3.TabIndex = 23
		Me.Label3.Text = "To Account"
		Me.ToolTip1.SetToolTip(Me.Label3, "Debit = Dare")
		Me.Label13.BackColor = System.Drawing.SystemColors.Control
		Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label13.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
		Me.Label13.Location = New System.Drawing.Point(8, 111)
		Me.Label13.Name = "Label13"
		Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label13.Size = New System.Drawing.Size(106, 17)
		Me.Label13.TabIndex = 20
		Me.Label13.Text = "From Account"
		Me.ToolTip1.SetToolTip(Me.Label13, "Credit = Avere")
		Me.ComboLingua.BackColor = System.Drawing.SystemColors.Window
		Me.ComboLingua.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboLingua.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboLingua.Location = New System.Drawing.Point(0, 2)
		Me.ComboLingua.Name = "ComboLingua"
		Me.ComboLingua.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboLingua.Size = New System.Drawing.Size(41, 21)
		Me.ComboLingua.TabIndex = 25
		Me.ComboLingua.Text = "IT"
		Me.V_sede.AcceptsReturn = True
		Me.V_sede.BackColor = System.Drawing.Color.Red
		Me.V_sede.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.V_sede.Enabled = False
		Me.V_sede.ForeColor = System.Drawing.SystemColors.WindowText
		Me.V_sede.Location = New System.Drawing.Point(0, 0)
		Me.V_sede.MaxLength = 0
		Me.V_sede.Name = "V_sede"
		Me.V_sede.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.V_sede.Size = New System.Drawing.Size(73, 20)
		Me.V_sede.TabIndex = 18
		Me.V_sede.TabStop = False
		Me.V_sede.Visible = False
		Me.v_progetto.AcceptsReturn = True
		Me.v_progetto.BackColor = System.Drawing.Color.Red
		Me.v_progetto.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.v_progetto.Enabled = False
		Me.v_progetto.ForeColor = System.Drawing.SystemColors.WindowText
		Me.v_progetto.Location = New System.Drawing.Point(0, 0)
		Me.v_progetto.MaxLength = 0
		Me.v_progetto.Name = "v_progetto"
		Me.v_progetto.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.v_progetto.Size = New System.Drawing.Size(73, 20)
		Me.v_progetto.TabIndex = 13
		Me.v_progetto.TabStop = False
		Me.v_progetto.Visible = False
		Me.v_Valuta.AcceptsReturn = True
		Me.v_Valuta.BackColor = System.Drawing.Color.Red
		Me.v_Valuta.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.v_Valuta.Enabled = False
		Me.v_Valuta.ForeColor = System.Drawing.SystemColors.WindowText
		Me.v_Valuta.Location = New System.Drawing.Point(0, 0)
		Me.v_Valuta.MaxLength = 0
		Me.v_Valuta.Name = "v_Valuta"
		Me.v_Valuta.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.v_Valuta.Size = New System.Drawing.Size(73, 20)
		Me.v_Valuta.TabIndex = 11
		Me.v_Valuta.TabStop = False
		Me.v_Valuta.Visible = False
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
		Me.Command1.Location = New System.Drawing.Point(208, 266)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(121, 57)
		Me.Command1.TabIndex = 9
		Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command1.UseVisualStyleBackColor = False
		Me.Frame2.BackColor = System.Drawing.SystemColors.Control
		Me.Frame2.Controls.Add(Me.Combo3)
		Me.Frame2.Controls.Add(Me.Description)
		Me.Frame2.Controls.Add(Me.grossbirr)
		Me.Frame2.Controls.Add(Me.Iddate)
		Me.Frame2.Controls.Add(Me.DataCombo3)
		Me.Frame2.Controls.Add(Me.DcProgettoL)
		Me.Frame2.Controls.Add(Me.DCSede)
		Me.Frame2.Controls.Add(Me.DCSedeAmm)
		Me.Frame2.Controls.Add(Me.DCBItem)
		Me.Frame2.Controls.Add(Me.Label4)
		Me.Frame2.Controls.Add(Me.Label3)
		Me.Frame2.Controls.Add(Me.Label18)
		Me.Frame2.Controls.Add(Me.Label8)
		Me.Frame2.Controls.Add(Me.Label13)
		Me.Frame2.Controls.Add(Me.Label24)
		Me.Frame2.Controls.Add(Me.Label22)
		Me.Frame2.Controls.Add(Me.Label2)
		Me.Frame2.Controls.Add(Me.Label1)
		Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame2.Location = New System.Drawing.Point(9, 32)
		Me.Frame2.Name = "Frame2"
		Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame2.Size = New System.Drawing.Size(441, 228)
		Me.Frame2.TabIndex = 14
		Me.Frame2.TabStop = False
		Me.Combo3.AcceptsReturn = True
		Me.Combo3.BackColor = System.Drawing.SystemColors.Info
		Me.Combo3.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Combo3.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Combo3.Location = New System.Drawing.Point(120, 108)
		Me.Combo3.MaxLength = 0
		Me.Combo3.Name = "Combo3"
		Me.Combo3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Combo3.Size = New System.Drawing.Size(311, 20)
		Me.Combo3.TabIndex = 28
		Me.Description.AcceptsReturn = True
		Me.Description.BackColor = System.Drawing.SystemColors.Window
		Me.Description.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Description.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Description.Location = New System.Drawing.Point(120, 154)
		Me.Description.MaxLength = 60
		Me.Description.Name = "Description"
		Me.Description.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Description.Size = New System.Drawing.Size(313, 20)
		Me.Description.TabIndex = 6
		Me.grossbirr.AcceptsReturn = True
		Me.grossbirr.BackColor = System.Drawing.SystemColors.Window
		Me.grossbirr.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.grossbirr.ForeColor = System.Drawing.SystemColors.WindowText
		Me.grossbirr.Location = New System.Drawing.Point(120, 200)
		Me.grossbirr.MaxLength = 0
		Me.grossbirr.Name = "grossbirr"
		Me.grossbirr.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.grossbirr.Size = New System.Drawing.Size(137, 20)
		Me.grossbirr.TabIndex = 8
		Me.grossbirr.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		Me.Iddate.AcceptsReturn = True
		Me.Iddate.BackColor = System.Drawing.SystemColors.Window
		Me.Iddate.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Iddate.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Iddate.Location = New System.Drawing.Point(120, 14)
		Me.Iddate.MaxLength = 0
		Me.Iddate.Name = "Iddate"
		Me.Iddate.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Iddate.Size = New System.Drawing.Size(81, 20)
		Me.Iddate.TabIndex = 0
		Me.DataCombo3.FormattingEnabled = True
		Me.DataCombo3.Location = New System.Drawing.Point(120, 176)
		Me.DataCombo3.Name = "DataCombo3"
		Me.DataCombo3.Size = New System.Drawing.Size(89, 21)
		Me.DataCombo3.TabIndex = 7
		Me.DcProgettoL.FormattingEnabled = True
		Me.DcProgettoL.Location = New System.Drawing.Point(120, 36)
		Me.DcProgettoL.Name = "DcProgettoL"
		Me.DcProgettoL.Size = New System.Drawing.Size(313, 21)
		Me.DcProgettoL.TabIndex = 1
		Me.DCSede.FormattingEnabled = True
		Me.DCSede.Location = New System.Drawing.Point(120, 60)
		Me.DCSede.Name = "DCSede"
		Me.DCSede.Size = New System.Drawing.Size(153, 21)
		Me.DCSede.TabIndex = 2
		Me.DCSedeAmm.FormattingEnabled = True
		Me.DCSedeAmm.Location = New System.Drawing.Point(120, 84)
		Me.DCSedeAmm.Name = "DCSedeAmm"
		Me.DCSedeAmm.Size = New System.Drawing.Size(153, 21)
		Me.DCSedeAmm.TabIndex = 3
		Me.DCBItem.FormattingEnabled = True
		Me.DCBItem.Location = New System.Drawing.Point(120, 130)
		Me.DCBItem.Name = "DCBItem"
		Me.DCBItem.Size = New System.Drawing.Size(313, 21)
		Me.DCBItem.TabIndex = 5
		Me.Label18.BackColor = System.Drawing.SystemColors.Control
		Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label18.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
		Me.Label18.Location = New System.Drawing.Point(8, 181)
		Me.Label18.Name = "Label18"
		Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label18.Size = New System.Drawing.Size(106, 17)
		Me.Label18.TabIndex = 22
		Me.Label18.Text = "Currency"
		Me.Label8.BackColor = System.Drawing.SystemColors.Control
		Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label8.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
		Me.Label8.Location = New System.Drawing.Point(8, 204)
		Me.Label8.Name = "Label8"
		Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label8.Size = New System.Drawing.Size(106, 17)
		Me.Label8.TabIndex = 21
		Me.Label8.Text = "Amount"
		Me.Label24.BackColor = System.Drawing.SystemColors.Control
		Me.Label24.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label24.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
		Me.Label24.Location = New System.Drawing.Point(8, 87)
		Me.Label24.Name = "Label24"
		Me.Label24.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label24.Size = New System.Drawing.Size(106, 17)
		Me.Label24.TabIndex = 19
		Me.Label24.Text = "Field charged"
		Me.Label22.BackColor = System.Drawing.SystemColors.Control
		Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label22.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
		Me.Label22.Location = New System.Drawing.Point(8, 63)
		Me.Label22.Name = "Label22"
		Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label22.Size = New System.Drawing.Size(106, 17)
		Me.Label22.TabIndex = 17
		Me.Label22.Text = "Office"
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
		Me.Label2.Location = New System.Drawing.Point(8, 39)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(106, 17)
		Me.Label2.TabIndex = 16
		Me.Label2.Text = "Project"
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
		Me.Label1.Location = New System.Drawing.Point(8, 17)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(106, 17)
		Me.Label1.TabIndex = 15
		Me.Label1.Text = "Date"
		Me.Numerotransazione.AcceptsReturn = True
		Me.Numerotransazione.BackColor = System.Drawing.Color.FromArgb(255, 255, 192)
		Me.Numerotransazione.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Numerotransazione.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Numerotransazione.Location = New System.Drawing.Point(113, 295)
		Me.Numerotransazione.MaxLength = 0
		Me.Numerotransazione.Name = "Numerotransazione"
		Me.Numerotransazione.ReadOnly = True
		Me.Numerotransazione.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Numerotransazione.Size = New System.Drawing.Size(89, 20)
		Me.Numerotransazione.TabIndex = 26
		Me.Numerotransazione.TabStop = False
		Me.Label11.BackColor = System.Drawing.SystemColors.Control
		Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label11.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
		Me.Label11.Location = New System.Drawing.Point(9, 298)
		Me.Label11.Name = "Label11"
		Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label11.Size = New System.Drawing.Size(105, 17)
		Me.Label11.TabIndex = 27
		Me.Label11.Text = "Record Nr"
		Me.Label11.TextAlign = System.Drawing.ContentAlignment.TopRight
		Me.Command4.BackColor = System.Drawing.SystemColors.Control
		Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
		Me.Command4.Location = New System.Drawing.Point(329, 266)
		Me.Command4.Name = "Command4"
		Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command4.Size = New System.Drawing.Size(121, 57)
		Me.Command4.TabIndex = 12
		Me.Command4.TabStop = False
		Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command4.UseVisualStyleBackColor = False
		Me.Label21.BackColor = System.Drawing.Color.FromArgb(128, 128, 255)
		Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label21.ForeColor = System.Drawing.Color.White
		Me.Label21.Location = New System.Drawing.Point(-71, 0)
		Me.Label21.Name = "Label21"
		Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label21.Size = New System.Drawing.Size(600, 28)
		Me.Label21.TabIndex = 10
		Me.Label21.Text = "Advance to Staff"
		Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(458, 329)
		Me.Controls.Add(Me.ComboLingua)
		Me.Controls.Add(Me.Numerotransazione)
		Me.Controls.Add(Me.V_sede)
		Me.Controls.Add(Me.v_progetto)
		Me.Controls.Add(Me.v_Valuta)
		Me.Controls.Add(Me.Command1)
		Me.Controls.Add(Me.Frame2)
		Me.Controls.Add(Me.Command4)
		Me.Controls.Add(Me.Label21)
		Me.Controls.Add(Me.Label11)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(105, 84)
		Me.MaximizeBox = False
		Me.Name = "I_AnticipoExp"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Frame2.ResumeLayout(False)
		Me.Frame2.PerformLayout()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
	Public WithEvents Combo3 As System.Windows.Forms.TextBox
#End Region 
End Class
