<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class I_Prelievo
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
	Public WithEvents Numerotransazione As System.Windows.Forms.TextBox
	Public WithEvents V_sede As System.Windows.Forms.TextBox
	Public WithEvents v_progetto As System.Windows.Forms.TextBox
	Public WithEvents v_Valuta As System.Windows.Forms.TextBox
	Public WithEvents Command1 As System.Windows.Forms.Button
	Public WithEvents grossbirr As System.Windows.Forms.TextBox
	Public WithEvents INC_Iddate As System.Windows.Forms.TextBox
	Public WithEvents DcValute As System.Windows.Forms.ComboBox
	Public WithEvents DcProgetto As System.Windows.Forms.ComboBox
	Public WithEvents ComboSedeAmm As System.Windows.Forms.ComboBox
	Public WithEvents ComboSede As System.Windows.Forms.ComboBox
	Public WithEvents DCBItem_0 As System.Windows.Forms.ComboBox
	Public WithEvents DCBItem_1 As System.Windows.Forms.ComboBox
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
	Public WithEvents Label11 As System.Windows.Forms.Label
	Public WithEvents Label21 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(I_Prelievo))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Numerotransazione = New System.Windows.Forms.TextBox()
        Me.V_sede = New System.Windows.Forms.TextBox()
        Me.v_progetto = New System.Windows.Forms.TextBox()
        Me.v_Valuta = New System.Windows.Forms.TextBox()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.grossbirr = New System.Windows.Forms.TextBox()
        Me.INC_Iddate = New System.Windows.Forms.TextBox()
        Me.DcValute = New System.Windows.Forms.ComboBox()
        Me.DcProgetto = New System.Windows.Forms.ComboBox()
        Me.ComboSedeAmm = New System.Windows.Forms.ComboBox()
        Me.ComboSede = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.DCBItem_0 = New System.Windows.Forms.ComboBox()
        Me.DCBItem_1 = New System.Windows.Forms.ComboBox()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Frame2.SuspendLayout()
        Me.SuspendLayout()
        '
        'Numerotransazione
        '
        Me.Numerotransazione.AcceptsReturn = True
        Me.Numerotransazione.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Numerotransazione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Numerotransazione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Numerotransazione.Location = New System.Drawing.Point(123, 258)
        Me.Numerotransazione.MaxLength = 0
        Me.Numerotransazione.Name = "Numerotransazione"
        Me.Numerotransazione.ReadOnly = True
        Me.Numerotransazione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Numerotransazione.Size = New System.Drawing.Size(99, 20)
        Me.Numerotransazione.TabIndex = 14
        Me.Numerotransazione.TabStop = False
        '
        'V_sede
        '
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
        Me.V_sede.TabIndex = 13
        Me.V_sede.TabStop = False
        Me.V_sede.Visible = False
        '
        'v_progetto
        '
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
        Me.v_progetto.TabIndex = 8
        Me.v_progetto.TabStop = False
        Me.v_progetto.Visible = False
        '
        'v_Valuta
        '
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
        Me.v_Valuta.TabIndex = 6
        Me.v_Valuta.TabStop = False
        Me.v_Valuta.Visible = False
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
        Me.Command1.Location = New System.Drawing.Point(250, 223)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(128, 57)
        Me.Command1.TabIndex = 3
        Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command1.UseVisualStyleBackColor = False
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.grossbirr)
        Me.Frame2.Controls.Add(Me.INC_Iddate)
        Me.Frame2.Controls.Add(Me.DcValute)
        Me.Frame2.Controls.Add(Me.DcProgetto)
        Me.Frame2.Controls.Add(Me.ComboSedeAmm)
        Me.Frame2.Controls.Add(Me.ComboSede)
        Me.Frame2.Controls.Add(Me.Label3)
        Me.Frame2.Controls.Add(Me.Label18)
        Me.Frame2.Controls.Add(Me.Label8)
        Me.Frame2.Controls.Add(Me.Label13)
        Me.Frame2.Controls.Add(Me.Label24)
        Me.Frame2.Controls.Add(Me.Label22)
        Me.Frame2.Controls.Add(Me.Label2)
        Me.Frame2.Controls.Add(Me.Label1)
        Me.Frame2.Controls.Add(Me.DCBItem_0)
        Me.Frame2.Controls.Add(Me.DCBItem_1)
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(1, 32)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(520, 185)
        Me.Frame2.TabIndex = 9
        Me.Frame2.TabStop = False
        '
        'grossbirr
        '
        Me.grossbirr.AcceptsReturn = True
        Me.grossbirr.BackColor = System.Drawing.SystemColors.Window
        Me.grossbirr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.grossbirr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.grossbirr.Location = New System.Drawing.Point(350, 145)
        Me.grossbirr.MaxLength = 0
        Me.grossbirr.Name = "grossbirr"
        Me.grossbirr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.grossbirr.Size = New System.Drawing.Size(159, 20)
        Me.grossbirr.TabIndex = 18
        Me.grossbirr.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'INC_Iddate
        '
        Me.INC_Iddate.AcceptsReturn = True
        Me.INC_Iddate.BackColor = System.Drawing.SystemColors.Window
        Me.INC_Iddate.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.INC_Iddate.ForeColor = System.Drawing.SystemColors.WindowText
        Me.INC_Iddate.Location = New System.Drawing.Point(120, 16)
        Me.INC_Iddate.MaxLength = 0
        Me.INC_Iddate.Name = "INC_Iddate"
        Me.INC_Iddate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.INC_Iddate.Size = New System.Drawing.Size(81, 20)
        Me.INC_Iddate.TabIndex = 0
        '
        'DcValute
        '
        Me.DcValute.FormattingEnabled = True
        Me.DcValute.Location = New System.Drawing.Point(120, 144)
        Me.DcValute.Name = "DcValute"
        Me.DcValute.Size = New System.Drawing.Size(89, 21)
        Me.DcValute.TabIndex = 19
        '
        'DcProgetto
        '
        Me.DcProgetto.FormattingEnabled = True
        Me.DcProgetto.Location = New System.Drawing.Point(120, 40)
        Me.DcProgetto.Name = "DcProgetto"
        Me.DcProgetto.Size = New System.Drawing.Size(393, 21)
        Me.DcProgetto.TabIndex = 1
        '
        'ComboSedeAmm
        '
        Me.ComboSedeAmm.FormattingEnabled = True
        Me.ComboSedeAmm.Location = New System.Drawing.Point(384, 66)
        Me.ComboSedeAmm.Name = "ComboSedeAmm"
        Me.ComboSedeAmm.Size = New System.Drawing.Size(129, 21)
        Me.ComboSedeAmm.TabIndex = 2
        '
        'ComboSede
        '
        Me.ComboSede.FormattingEnabled = True
        Me.ComboSede.Location = New System.Drawing.Point(120, 66)
        Me.ComboSede.Name = "ComboSede"
        Me.ComboSede.Size = New System.Drawing.Size(129, 21)
        Me.ComboSede.TabIndex = 23
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(8, 96)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(105, 17)
        Me.Label3.TabIndex = 22
        Me.Label3.Text = "Debit account"
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.SystemColors.Control
        Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label18.Location = New System.Drawing.Point(8, 148)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(49, 17)
        Me.Label18.TabIndex = 21
        Me.Label18.Text = "Currency"
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(233, 148)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(97, 17)
        Me.Label8.TabIndex = 20
        Me.Label8.Text = "Net received"
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(8, 122)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(105, 17)
        Me.Label13.TabIndex = 17
        Me.Label13.Text = "Cash account"
        '
        'Label24
        '
        Me.Label24.BackColor = System.Drawing.SystemColors.Control
        Me.Label24.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label24.Location = New System.Drawing.Point(256, 70)
        Me.Label24.Name = "Label24"
        Me.Label24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label24.Size = New System.Drawing.Size(121, 17)
        Me.Label24.TabIndex = 16
        Me.Label24.Text = "Field"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label22
        '
        Me.Label22.BackColor = System.Drawing.SystemColors.Control
        Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label22.Location = New System.Drawing.Point(8, 70)
        Me.Label22.Name = "Label22"
        Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label22.Size = New System.Drawing.Size(113, 17)
        Me.Label22.TabIndex = 12
        Me.Label22.Text = "Branch"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(8, 44)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(113, 17)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "Project"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(8, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(49, 17)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Date"
        '
        'DCBItem_0
        '
        Me.DCBItem_0.FormattingEnabled = True
        Me.DCBItem_0.Location = New System.Drawing.Point(120, 92)
        Me.DCBItem_0.Name = "DCBItem_0"
        Me.DCBItem_0.Size = New System.Drawing.Size(393, 21)
        Me.DCBItem_0.TabIndex = 4
        '
        'DCBItem_1
        '
        Me.DCBItem_1.FormattingEnabled = True
        Me.DCBItem_1.Location = New System.Drawing.Point(120, 118)
        Me.DCBItem_1.Name = "DCBItem_1"
        Me.DCBItem_1.Size = New System.Drawing.Size(393, 21)
        Me.DCBItem_1.TabIndex = 24
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
        Me.Command4.Location = New System.Drawing.Point(386, 223)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(128, 57)
        Me.Command4.TabIndex = 7
        Me.Command4.TabStop = False
        Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command4.UseVisualStyleBackColor = False
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(11, 259)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(113, 17)
        Me.Label11.TabIndex = 15
        Me.Label11.Text = "Transaction Nr."
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(-227, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(977, 28)
        Me.Label21.TabIndex = 5
        Me.Label21.Text = "Withdrawals from bank"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'I_Prelievo
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(522, 289)
        Me.Controls.Add(Me.Numerotransazione)
        Me.Controls.Add(Me.V_sede)
        Me.Controls.Add(Me.v_progetto)
        Me.Controls.Add(Me.v_Valuta)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Command4)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label21)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(105, 84)
        Me.MaximizeBox = False
        Me.Name = "I_Prelievo"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
