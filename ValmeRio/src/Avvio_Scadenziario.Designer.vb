<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class Avvio_Scadenziario
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Command9 As System.Windows.Forms.Button
    Public WithEvents Command16 As System.Windows.Forms.Button
    Public WithEvents Command14 As System.Windows.Forms.Button
    Public WithEvents Command15 As System.Windows.Forms.Button
    Public WithEvents Command13 As System.Windows.Forms.Button
    Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents Command12 As System.Windows.Forms.Button
    Public WithEvents Command39 As System.Windows.Forms.Button
    Public WithEvents Command10 As System.Windows.Forms.Button
	Public WithEvents _SSTab1_TabPage0 As System.Windows.Forms.TabPage
    Public WithEvents Command11 As System.Windows.Forms.Button
    Public WithEvents Command8 As System.Windows.Forms.Button
    Public WithEvents Command7 As System.Windows.Forms.Button
    Public WithEvents Command6 As System.Windows.Forms.Button
    Public WithEvents Command5 As System.Windows.Forms.Button
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents _SSTab1_TabPage1 As System.Windows.Forms.TabPage
	Public WithEvents SSTab1 As System.Windows.Forms.TabControl
	Public WithEvents Combo1 As System.Windows.Forms.ComboBox
    Public WithEvents Command27 As System.Windows.Forms.Button
    Public WithEvents Command3 As System.Windows.Forms.Button
	Public WithEvents Command44 As System.Windows.Forms.Button
	Public WithEvents Command42 As System.Windows.Forms.Button
	Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	Public WithEvents Label25 As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Avvio_Scadenziario))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.Command42 = New System.Windows.Forms.Button
		Me.Command9 = New System.Windows.Forms.Button
		Me.SSTab1 = New System.Windows.Forms.TabControl
		Me._SSTab1_TabPage0 = New System.Windows.Forms.TabPage
		Me.Button4 = New System.Windows.Forms.Button
		Me.Command13 = New System.Windows.Forms.Button
		Me.Command12 = New System.Windows.Forms.Button
		Me.Command10 = New System.Windows.Forms.Button
		Me.TabPage1 = New System.Windows.Forms.TabPage
		Me.Button7 = New System.Windows.Forms.Button
		Me.Button6 = New System.Windows.Forms.Button
		Me.Button2 = New System.Windows.Forms.Button
		Me.Command32 = New System.Windows.Forms.Button
		Me.Command16 = New System.Windows.Forms.Button
		Me.Command14 = New System.Windows.Forms.Button
		Me.Command4 = New System.Windows.Forms.Button
		Me._SSTab1_TabPage1 = New System.Windows.Forms.TabPage
		Me.Button1 = New System.Windows.Forms.Button
		Me.Command2 = New System.Windows.Forms.Button
		Me.TabPage2 = New System.Windows.Forms.TabPage
		Me.Button3 = New System.Windows.Forms.Button
		Me.Command5 = New System.Windows.Forms.Button
		Me.TabPage3 = New System.Windows.Forms.TabPage
		Me.Command11 = New System.Windows.Forms.Button
		Me.Command15 = New System.Windows.Forms.Button
		Me.Command1 = New System.Windows.Forms.Button
		Me.Command6 = New System.Windows.Forms.Button
		Me.Command8 = New System.Windows.Forms.Button
		Me.Command7 = New System.Windows.Forms.Button
		Me.Command39 = New System.Windows.Forms.Button
		Me.Button5 = New System.Windows.Forms.Button
		Me.Combo1 = New System.Windows.Forms.ComboBox
		Me.Command27 = New System.Windows.Forms.Button
		Me.Command3 = New System.Windows.Forms.Button
		Me.Command44 = New System.Windows.Forms.Button
		Me.ProgressBar1 = New System.Windows.Forms.ProgressBar
		Me.Label25 = New System.Windows.Forms.Label
		Me.SSTab1.SuspendLayout()
		Me._SSTab1_TabPage0.SuspendLayout()
		Me.TabPage1.SuspendLayout()
		Me._SSTab1_TabPage1.SuspendLayout()
		Me.TabPage2.SuspendLayout()
		Me.TabPage3.SuspendLayout()
		Me.SuspendLayout()
		'
		'Command42
		'
		Me.Command42.BackColor = System.Drawing.SystemColors.ActiveBorder
		Me.Command42.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command42.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command42.Image = CType(resources.GetObject("Command42.Image"), System.Drawing.Image)
		Me.Command42.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command42.Location = New System.Drawing.Point(359, 31)
		Me.Command42.Name = "Command42"
		Me.Command42.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command42.Size = New System.Drawing.Size(89, 57)
		Me.Command42.TabIndex = 2
		Me.Command42.Text = "Flows by week"
		Me.Command42.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.ToolTip1.SetToolTip(Me.Command42, "Prima di avviare questa procedura caricare i contratti dei collaboratori")
		Me.Command42.UseVisualStyleBackColor = False
		Me.Command42.Visible = False
		'
		'Command9
		'
		Me.Command9.BackColor = System.Drawing.SystemColors.Control
		Me.Command9.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command9.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command9.Image = CType(resources.GetObject("Command9.Image"), System.Drawing.Image)
		Me.Command9.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command9.Location = New System.Drawing.Point(131, 368)
		Me.Command9.Name = "Command9"
		Me.Command9.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command9.Size = New System.Drawing.Size(127, 57)
		Me.Command9.TabIndex = 22
		Me.Command9.Text = "Rebuild Everything"
		Me.Command9.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command9.UseVisualStyleBackColor = False
		'
		'SSTab1
		'
		Me.SSTab1.Controls.Add(Me._SSTab1_TabPage0)
		Me.SSTab1.Controls.Add(Me.TabPage1)
		Me.SSTab1.Controls.Add(Me._SSTab1_TabPage1)
		Me.SSTab1.Controls.Add(Me.TabPage2)
		Me.SSTab1.Controls.Add(Me.TabPage3)
		Me.SSTab1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.SSTab1.ItemSize = New System.Drawing.Size(42, 18)
		Me.SSTab1.Location = New System.Drawing.Point(8, 72)
		Me.SSTab1.Name = "SSTab1"
		Me.SSTab1.SelectedIndex = 0
		Me.SSTab1.Size = New System.Drawing.Size(504, 275)
		Me.SSTab1.TabIndex = 7
		'
		'_SSTab1_TabPage0
		'
		Me._SSTab1_TabPage0.Controls.Add(Me.Button4)
		Me._SSTab1_TabPage0.Controls.Add(Me.Command13)
		Me._SSTab1_TabPage0.Controls.Add(Me.Command12)
		Me._SSTab1_TabPage0.Controls.Add(Me.Command10)
		Me._SSTab1_TabPage0.Location = New System.Drawing.Point(4, 22)
		Me._SSTab1_TabPage0.Name = "_SSTab1_TabPage0"
		Me._SSTab1_TabPage0.Size = New System.Drawing.Size(496, 249)
		Me._SSTab1_TabPage0.TabIndex = 0
		Me._SSTab1_TabPage0.Text = "Debts"
		'
		'Button4
		'
		Me.Button4.BackColor = System.Drawing.SystemColors.Control
		Me.Button4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
		Me.Button4.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Button4.Location = New System.Drawing.Point(251, 129)
		Me.Button4.Name = "Button4"
		Me.Button4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button4.Size = New System.Drawing.Size(185, 57)
		Me.Button4.TabIndex = 23
		Me.Button4.Text = "Rebuild"
		Me.Button4.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Button4.UseVisualStyleBackColor = False
		'
		'Command13
		'
		Me.Command13.BackColor = System.Drawing.SystemColors.Control
		Me.Command13.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command13.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command13.Image = CType(resources.GetObject("Command13.Image"), System.Drawing.Image)
		Me.Command13.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command13.Location = New System.Drawing.Point(251, 66)
		Me.Command13.Name = "Command13"
		Me.Command13.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command13.Size = New System.Drawing.Size(185, 57)
		Me.Command13.TabIndex = 11
		Me.Command13.Text = "Ledger"
		Me.Command13.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command13.UseVisualStyleBackColor = False
		'
		'Command12
		'
		Me.Command12.BackColor = System.Drawing.SystemColors.Control
		Me.Command12.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command12.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command12.Image = CType(resources.GetObject("Command12.Image"), System.Drawing.Image)
		Me.Command12.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command12.Location = New System.Drawing.Point(60, 66)
		Me.Command12.Name = "Command12"
		Me.Command12.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command12.Size = New System.Drawing.Size(185, 57)
		Me.Command12.TabIndex = 13
		Me.Command12.Text = "Managing deadlines"
		Me.Command12.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command12.UseVisualStyleBackColor = False
		'
		'Command10
		'
		Me.Command10.BackColor = System.Drawing.SystemColors.Control
		Me.Command10.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command10.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command10.Image = CType(resources.GetObject("Command10.Image"), System.Drawing.Image)
		Me.Command10.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command10.Location = New System.Drawing.Point(60, 129)
		Me.Command10.Name = "Command10"
		Me.Command10.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command10.Size = New System.Drawing.Size(185, 57)
		Me.Command10.TabIndex = 23
		Me.Command10.Text = "Enter BK Payments"
		Me.Command10.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command10.UseVisualStyleBackColor = False
		'
		'TabPage1
		'
		Me.TabPage1.BackColor = System.Drawing.SystemColors.Control
		Me.TabPage1.Controls.Add(Me.Button7)
		Me.TabPage1.Controls.Add(Me.Button6)
		Me.TabPage1.Controls.Add(Me.Button2)
		Me.TabPage1.Controls.Add(Me.Command32)
		Me.TabPage1.Controls.Add(Me.Command16)
		Me.TabPage1.Controls.Add(Me.Command14)
		Me.TabPage1.Controls.Add(Me.Command4)
		Me.TabPage1.Location = New System.Drawing.Point(4, 22)
		Me.TabPage1.Name = "TabPage1"
		Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
		Me.TabPage1.Size = New System.Drawing.Size(496, 249)
		Me.TabPage1.TabIndex = 2
		Me.TabPage1.Text = "Payments"
		'
		'Button7
		'
		Me.Button7.BackColor = System.Drawing.SystemColors.Control
		Me.Button7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button7.Image = CType(resources.GetObject("Button7.Image"), System.Drawing.Image)
		Me.Button7.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Button7.Location = New System.Drawing.Point(60, 12)
		Me.Button7.Margin = New System.Windows.Forms.Padding(4)
		Me.Button7.Name = "Button7"
		Me.Button7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button7.Size = New System.Drawing.Size(185, 57)
		Me.Button7.TabIndex = 36
		Me.Button7.Text = "Country"
		Me.Button7.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Button7.UseVisualStyleBackColor = False
		'
		'Button6
		'
		Me.Button6.BackColor = System.Drawing.SystemColors.Control
		Me.Button6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
		Me.Button6.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Button6.Location = New System.Drawing.Point(252, 69)
		Me.Button6.Name = "Button6"
		Me.Button6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button6.Size = New System.Drawing.Size(185, 57)
		Me.Button6.TabIndex = 35
		Me.Button6.Text = "Sent Funds"
		Me.Button6.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Button6.UseVisualStyleBackColor = False
		'
		'Button2
		'
		Me.Button2.BackColor = System.Drawing.SystemColors.Control
		Me.Button2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
		Me.Button2.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Button2.Location = New System.Drawing.Point(250, 183)
		Me.Button2.Name = "Button2"
		Me.Button2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button2.Size = New System.Drawing.Size(185, 57)
		Me.Button2.TabIndex = 33
		Me.Button2.Text = "Payment outcome"
		Me.Button2.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Button2.UseVisualStyleBackColor = False
		'
		'Command32
		'
		Me.Command32.BackColor = System.Drawing.SystemColors.Control
		Me.Command32.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command32.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command32.Image = CType(resources.GetObject("Command32.Image"), System.Drawing.Image)
		Me.Command32.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command32.Location = New System.Drawing.Point(252, 12)
		Me.Command32.Margin = New System.Windows.Forms.Padding(4)
		Me.Command32.Name = "Command32"
		Me.Command32.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command32.Size = New System.Drawing.Size(185, 57)
		Me.Command32.TabIndex = 32
		Me.Command32.Text = "Manage Banks"
		Me.Command32.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command32.UseVisualStyleBackColor = False
		'
		'Command16
		'
		Me.Command16.BackColor = System.Drawing.SystemColors.Control
		Me.Command16.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command16.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command16.Image = CType(resources.GetObject("Command16.Image"), System.Drawing.Image)
		Me.Command16.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command16.Location = New System.Drawing.Point(60, 69)
		Me.Command16.Name = "Command16"
		Me.Command16.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command16.Size = New System.Drawing.Size(185, 57)
		Me.Command16.TabIndex = 8
		Me.Command16.Text = "Payment List"
		Me.Command16.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command16.UseVisualStyleBackColor = False
		'
		'Command14
		'
		Me.Command14.BackColor = System.Drawing.SystemColors.Control
		Me.Command14.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command14.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command14.Image = CType(resources.GetObject("Command14.Image"), System.Drawing.Image)
		Me.Command14.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command14.Location = New System.Drawing.Point(250, 126)
		Me.Command14.Name = "Command14"
		Me.Command14.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command14.Size = New System.Drawing.Size(185, 57)
		Me.Command14.TabIndex = 9
		Me.Command14.Text = "Submit Payments"
		Me.Command14.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command14.UseVisualStyleBackColor = False
		'
		'Command4
		'
		Me.Command4.BackColor = System.Drawing.SystemColors.Control
		Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
		Me.Command4.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command4.Location = New System.Drawing.Point(59, 126)
		Me.Command4.Name = "Command4"
		Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command4.Size = New System.Drawing.Size(185, 57)
		Me.Command4.TabIndex = 12
		Me.Command4.Text = "Compute Payments"
		Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command4.UseVisualStyleBackColor = False
		'
		'_SSTab1_TabPage1
		'
		Me._SSTab1_TabPage1.Controls.Add(Me.Button1)
		Me._SSTab1_TabPage1.Controls.Add(Me.Command2)
		Me._SSTab1_TabPage1.Location = New System.Drawing.Point(4, 22)
		Me._SSTab1_TabPage1.Name = "_SSTab1_TabPage1"
		Me._SSTab1_TabPage1.Size = New System.Drawing.Size(496, 249)
		Me._SSTab1_TabPage1.TabIndex = 1
		Me._SSTab1_TabPage1.Text = "Receivebles"
		'
		'Button1
		'
		Me.Button1.BackColor = System.Drawing.SystemColors.Control
		Me.Button1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
		Me.Button1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Button1.Location = New System.Drawing.Point(252, 98)
		Me.Button1.Name = "Button1"
		Me.Button1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button1.Size = New System.Drawing.Size(185, 57)
		Me.Button1.TabIndex = 23
		Me.Button1.Text = "Rebuild"
		Me.Button1.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Button1.UseVisualStyleBackColor = False
		'
		'Command2
		'
		Me.Command2.BackColor = System.Drawing.SystemColors.Control
		Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
		Me.Command2.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command2.Location = New System.Drawing.Point(60, 98)
		Me.Command2.Name = "Command2"
		Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command2.Size = New System.Drawing.Size(185, 57)
		Me.Command2.TabIndex = 21
		Me.Command2.Text = "Managing deadlines"
		Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command2.UseVisualStyleBackColor = False
		'
		'TabPage2
		'
		Me.TabPage2.BackColor = System.Drawing.SystemColors.Control
		Me.TabPage2.Controls.Add(Me.Button3)
		Me.TabPage2.Controls.Add(Me.Command5)
		Me.TabPage2.Location = New System.Drawing.Point(4, 22)
		Me.TabPage2.Name = "TabPage2"
		Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
		Me.TabPage2.Size = New System.Drawing.Size(496, 249)
		Me.TabPage2.TabIndex = 3
		Me.TabPage2.Text = "Receivables Submissions"
		'
		'Button3
		'
		Me.Button3.BackColor = System.Drawing.SystemColors.Control
		Me.Button3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
		Me.Button3.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Button3.Location = New System.Drawing.Point(251, 98)
		Me.Button3.Name = "Button3"
		Me.Button3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button3.Size = New System.Drawing.Size(185, 57)
		Me.Button3.TabIndex = 24
		Me.Button3.Text = "Submit RID"
		Me.Button3.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Button3.UseVisualStyleBackColor = False
		'
		'Command5
		'
		Me.Command5.BackColor = System.Drawing.SystemColors.Control
		Me.Command5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command5.Image = CType(resources.GetObject("Command5.Image"), System.Drawing.Image)
		Me.Command5.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command5.Location = New System.Drawing.Point(61, 98)
		Me.Command5.Name = "Command5"
		Me.Command5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command5.Size = New System.Drawing.Size(185, 57)
		Me.Command5.TabIndex = 19
		Me.Command5.Text = "Submit Ri.Ba."
		Me.Command5.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command5.UseVisualStyleBackColor = False
		'
		'TabPage3
		'
		Me.TabPage3.BackColor = System.Drawing.SystemColors.Control
		Me.TabPage3.Controls.Add(Me.Command11)
		Me.TabPage3.Controls.Add(Me.Command15)
		Me.TabPage3.Controls.Add(Me.Command1)
		Me.TabPage3.Controls.Add(Me.Command6)
		Me.TabPage3.Controls.Add(Me.Command8)
		Me.TabPage3.Controls.Add(Me.Command7)
		Me.TabPage3.Controls.Add(Me.Command39)
		Me.TabPage3.Location = New System.Drawing.Point(4, 22)
		Me.TabPage3.Name = "TabPage3"
		Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
		Me.TabPage3.Size = New System.Drawing.Size(496, 249)
		Me.TabPage3.TabIndex = 4
		Me.TabPage3.Text = "Prints"
		'
		'Command11
		'
		Me.Command11.BackColor = System.Drawing.SystemColors.Control
		Me.Command11.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command11.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command11.Image = CType(resources.GetObject("Command11.Image"), System.Drawing.Image)
		Me.Command11.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command11.Location = New System.Drawing.Point(60, 133)
		Me.Command11.Name = "Command11"
		Me.Command11.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command11.Size = New System.Drawing.Size(185, 57)
		Me.Command11.TabIndex = 15
		Me.Command11.Text = "Bookkeeping Receivables"
		Me.Command11.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command11.UseVisualStyleBackColor = False
		'
		'Command15
		'
		Me.Command15.BackColor = System.Drawing.SystemColors.Control
		Me.Command15.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command15.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command15.Image = CType(resources.GetObject("Command15.Image"), System.Drawing.Image)
		Me.Command15.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command15.Location = New System.Drawing.Point(61, 190)
		Me.Command15.Name = "Command15"
		Me.Command15.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command15.Size = New System.Drawing.Size(185, 57)
		Me.Command15.TabIndex = 10
		Me.Command15.Text = "Deb/Creditors"
		Me.Command15.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command15.UseVisualStyleBackColor = False
		'
		'Command1
		'
		Me.Command1.BackColor = System.Drawing.SystemColors.Control
		Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
		Me.Command1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command1.Location = New System.Drawing.Point(60, 19)
		Me.Command1.Name = "Command1"
		Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command1.Size = New System.Drawing.Size(185, 57)
		Me.Command1.TabIndex = 20
		Me.Command1.Text = "Credits by date"
		Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command1.UseVisualStyleBackColor = False
		'
		'Command6
		'
		Me.Command6.BackColor = System.Drawing.SystemColors.Control
		Me.Command6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command6.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command6.Image = CType(resources.GetObject("Command6.Image"), System.Drawing.Image)
		Me.Command6.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command6.Location = New System.Drawing.Point(252, 18)
		Me.Command6.Name = "Command6"
		Me.Command6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command6.Size = New System.Drawing.Size(185, 57)
		Me.Command6.TabIndex = 18
		Me.Command6.Text = "Debitors"
		Me.Command6.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command6.UseVisualStyleBackColor = False
		'
		'Command8
		'
		Me.Command8.BackColor = System.Drawing.SystemColors.Control
		Me.Command8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command8.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command8.Image = CType(resources.GetObject("Command8.Image"), System.Drawing.Image)
		Me.Command8.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command8.Location = New System.Drawing.Point(60, 76)
		Me.Command8.Name = "Command8"
		Me.Command8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command8.Size = New System.Drawing.Size(185, 57)
		Me.Command8.TabIndex = 16
		Me.Command8.Text = "Debitor Account Statement"
		Me.Command8.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command8.UseVisualStyleBackColor = False
		'
		'Command7
		'
		Me.Command7.BackColor = System.Drawing.SystemColors.Control
		Me.Command7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command7.Image = CType(resources.GetObject("Command7.Image"), System.Drawing.Image)
		Me.Command7.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command7.Location = New System.Drawing.Point(252, 75)
		Me.Command7.Name = "Command7"
		Me.Command7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command7.Size = New System.Drawing.Size(185, 57)
		Me.Command7.TabIndex = 17
		Me.Command7.Text = "Remind to debitors"
		Me.Command7.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command7.UseVisualStyleBackColor = False
		'
		'Command39
		'
		Me.Command39.BackColor = System.Drawing.SystemColors.Control
		Me.Command39.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command39.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command39.Image = CType(resources.GetObject("Command39.Image"), System.Drawing.Image)
		Me.Command39.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command39.Location = New System.Drawing.Point(252, 190)
		Me.Command39.Name = "Command39"
		Me.Command39.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command39.Size = New System.Drawing.Size(185, 57)
		Me.Command39.TabIndex = 14
		Me.Command39.Text = "Creditors"
		Me.Command39.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command39.UseVisualStyleBackColor = False
		'
		'Button5
		'
		Me.Button5.BackColor = System.Drawing.SystemColors.Control
		Me.Button5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Button5.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
		Me.Button5.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Button5.Location = New System.Drawing.Point(4, 368)
		Me.Button5.Margin = New System.Windows.Forms.Padding(4)
		Me.Button5.Name = "Button5"
		Me.Button5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Button5.Size = New System.Drawing.Size(127, 57)
		Me.Button5.TabIndex = 34
		Me.Button5.Text = "Company Management"
		Me.Button5.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Button5.UseVisualStyleBackColor = False
		'
		'Combo1
		'
		Me.Combo1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.Combo1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Combo1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Combo1.Location = New System.Drawing.Point(8, 48)
		Me.Combo1.Name = "Combo1"
		Me.Combo1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Combo1.Size = New System.Drawing.Size(273, 21)
		Me.Combo1.TabIndex = 6
		Me.Combo1.TabStop = False
		'
		'Command27
		'
		Me.Command27.BackColor = System.Drawing.SystemColors.Control
		Me.Command27.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command27.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command27.Image = CType(resources.GetObject("Command27.Image"), System.Drawing.Image)
		Me.Command27.Location = New System.Drawing.Point(385, 368)
		Me.Command27.Name = "Command27"
		Me.Command27.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command27.Size = New System.Drawing.Size(127, 57)
		Me.Command27.TabIndex = 5
		Me.Command27.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command27.UseVisualStyleBackColor = False
		'
		'Command3
		'
		Me.Command3.BackColor = System.Drawing.SystemColors.Control
		Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command3.Image = CType(resources.GetObject("Command3.Image"), System.Drawing.Image)
		Me.Command3.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command3.Location = New System.Drawing.Point(258, 368)
		Me.Command3.Name = "Command3"
		Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command3.Size = New System.Drawing.Size(127, 57)
		Me.Command3.TabIndex = 4
		Me.Command3.Text = "Lock Invoices"
		Me.Command3.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command3.UseVisualStyleBackColor = False
		'
		'Command44
		'
		Me.Command44.BackColor = System.Drawing.SystemColors.Control
		Me.Command44.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command44.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command44.Image = CType(resources.GetObject("Command44.Image"), System.Drawing.Image)
		Me.Command44.ImageAlign = System.Drawing.ContentAlignment.TopLeft
		Me.Command44.Location = New System.Drawing.Point(347, 31)
		Me.Command44.Name = "Command44"
		Me.Command44.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command44.Size = New System.Drawing.Size(105, 57)
		Me.Command44.TabIndex = 3
		Me.Command44.Text = "Monthly flows"
		Me.Command44.TextAlign = System.Drawing.ContentAlignment.BottomRight
		Me.Command44.UseVisualStyleBackColor = False
		Me.Command44.Visible = False
		'
		'ProgressBar1
		'
		Me.ProgressBar1.Location = New System.Drawing.Point(8, 353)
		Me.ProgressBar1.Maximum = 10000
		Me.ProgressBar1.Name = "ProgressBar1"
		Me.ProgressBar1.Size = New System.Drawing.Size(500, 10)
		Me.ProgressBar1.TabIndex = 1
		Me.ProgressBar1.Visible = False
		'
		'Label25
		'
		Me.Label25.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
		Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label25.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label25.ForeColor = System.Drawing.Color.White
		Me.Label25.Location = New System.Drawing.Point(-117, 0)
		Me.Label25.Name = "Label25"
		Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label25.Size = New System.Drawing.Size(750, 29)
		Me.Label25.TabIndex = 0
		Me.Label25.Text = "Managing schedules"
		Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
		'
		'Avvio_Scadenziario
		'
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(517, 434)
		Me.Controls.Add(Me.Command9)
		Me.Controls.Add(Me.Button5)
		Me.Controls.Add(Me.SSTab1)
		Me.Controls.Add(Me.Combo1)
		Me.Controls.Add(Me.Command44)
		Me.Controls.Add(Me.Command27)
		Me.Controls.Add(Me.Command3)
		Me.Controls.Add(Me.Command42)
		Me.Controls.Add(Me.ProgressBar1)
		Me.Controls.Add(Me.Label25)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.KeyPreview = True
		Me.Location = New System.Drawing.Point(18, 23)
		Me.MaximizeBox = False
		Me.Name = "Avvio_Scadenziario"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.SSTab1.ResumeLayout(False)
		Me._SSTab1_TabPage0.ResumeLayout(False)
		Me.TabPage1.ResumeLayout(False)
		Me._SSTab1_TabPage1.ResumeLayout(False)
		Me.TabPage2.ResumeLayout(False)
		Me.TabPage3.ResumeLayout(False)
		Me.ResumeLayout(False)

	End Sub
	Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
	Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
	Public WithEvents Button3 As System.Windows.Forms.Button
	Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
	Public WithEvents Button4 As System.Windows.Forms.Button
	Public WithEvents Button1 As System.Windows.Forms.Button
	Public WithEvents Command32 As System.Windows.Forms.Button
	Public WithEvents Button2 As System.Windows.Forms.Button
	Public WithEvents Button5 As System.Windows.Forms.Button
	Public WithEvents Button6 As System.Windows.Forms.Button
    Public WithEvents Button7 As System.Windows.Forms.Button
End Class
