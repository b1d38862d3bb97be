<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Avvio_anagrafica
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    Public ToolTip1 As ToolTip

    Public WithEvents Text1 As TextBox
    Public WithEvents Command17 As Button
    Public WithEvents Command20 As Button
    Public WithEvents Command22 As Button
    Public WithEvents Command23 As Button
    Public WithEvents Command21 As Button
    Public WithEvents Command9 As Button
    Public WithEvents Command13 As Button
    Public WithEvents Command30 As Button
    Public WithEvents Command8 As Button
    Public WithEvents Command24 As Button
    Public WithEvents Command40 As Button
    Public WithEvents _SSTab1_TabPage0 As TabPage
    Public WithEvents Command26 As Button
    Public WithEvents Command16 As Button
    Public WithEvents Command14 As Button
    Public WithEvents Command12 As Button
    Public WithEvents Command2 As Button
    Public WithEvents Command1 As Button
    Public WithEvents _SSTab1_TabPage1 As TabPage
    Public WithEvents Command39 As Button
    Public WithEvents Command34 As Button
    Public WithEvents Command33 As Button
    Public WithEvents Command31 As Button
    Public WithEvents Command32 As Button
    Public WithEvents Command5 As Button
    Public WithEvents Command18 As Button
    Public WithEvents Command15 As Button
    Public WithEvents Command4 As Button
    Public WithEvents Command3 As Button
    Public WithEvents Command19 As Button
    Public WithEvents _SSTab1_TabPage2 As TabPage
    Public WithEvents Command6 As Button
    Public WithEvents Command7 As Button
    Public WithEvents Command11 As Button
    Public WithEvents _SSTab1_TabPage3 As TabPage
    Public WithEvents Command35 As Button
    Public WithEvents Command36 As Button
    Public WithEvents Command38 As Button
    Public WithEvents _SSTab1_TabPage4 As TabPage
    Public WithEvents SSTab1 As TabControl
    Public WithEvents Label21 As Label
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Avvio_anagrafica))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Text1 = New System.Windows.Forms.TextBox()
        Me.SSTab1 = New System.Windows.Forms.TabControl()
        Me._SSTab1_TabPage0 = New System.Windows.Forms.TabPage()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Command17 = New System.Windows.Forms.Button()
        Me.Command20 = New System.Windows.Forms.Button()
        Me.Command22 = New System.Windows.Forms.Button()
        Me.Command23 = New System.Windows.Forms.Button()
        Me.Command21 = New System.Windows.Forms.Button()
        Me.Command9 = New System.Windows.Forms.Button()
        Me.Command13 = New System.Windows.Forms.Button()
        Me.Command30 = New System.Windows.Forms.Button()
        Me.Command8 = New System.Windows.Forms.Button()
        Me.Command24 = New System.Windows.Forms.Button()
        Me.Command40 = New System.Windows.Forms.Button()
        Me._SSTab1_TabPage1 = New System.Windows.Forms.TabPage()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Command26 = New System.Windows.Forms.Button()
        Me.Command16 = New System.Windows.Forms.Button()
        Me.Command14 = New System.Windows.Forms.Button()
        Me.Command12 = New System.Windows.Forms.Button()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.Command1 = New System.Windows.Forms.Button()
        Me._SSTab1_TabPage2 = New System.Windows.Forms.TabPage()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Command39 = New System.Windows.Forms.Button()
        Me.Command34 = New System.Windows.Forms.Button()
        Me.Command33 = New System.Windows.Forms.Button()
        Me.Command31 = New System.Windows.Forms.Button()
        Me.Command32 = New System.Windows.Forms.Button()
        Me.Command5 = New System.Windows.Forms.Button()
        Me.Command18 = New System.Windows.Forms.Button()
        Me.Command15 = New System.Windows.Forms.Button()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Command3 = New System.Windows.Forms.Button()
        Me.Command19 = New System.Windows.Forms.Button()
        Me._SSTab1_TabPage3 = New System.Windows.Forms.TabPage()
        Me.Command6 = New System.Windows.Forms.Button()
        Me.Command7 = New System.Windows.Forms.Button()
        Me.Command11 = New System.Windows.Forms.Button()
        Me._SSTab1_TabPage4 = New System.Windows.Forms.TabPage()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Stampa5 = New System.Windows.Forms.Button()
        Me.Stampa6 = New System.Windows.Forms.Button()
        Me.Stampa3 = New System.Windows.Forms.Button()
        Me.Command35 = New System.Windows.Forms.Button()
        Me.Command36 = New System.Windows.Forms.Button()
        Me.Command38 = New System.Windows.Forms.Button()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Command10 = New System.Windows.Forms.Button()
        Me.CD = New System.Windows.Forms.OpenFileDialog()
        Me.SSTab1.SuspendLayout()
        Me._SSTab1_TabPage0.SuspendLayout()
        Me._SSTab1_TabPage1.SuspendLayout()
        Me._SSTab1_TabPage2.SuspendLayout()
        Me._SSTab1_TabPage3.SuspendLayout()
        Me._SSTab1_TabPage4.SuspendLayout()
        Me.SuspendLayout()
        '
        'Text1
        '
        Me.Text1.AcceptsReturn = True
        Me.Text1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Text1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text1.Location = New System.Drawing.Point(11, 39)
        Me.Text1.Margin = New System.Windows.Forms.Padding(4)
        Me.Text1.MaxLength = 0
        Me.Text1.Name = "Text1"
        Me.Text1.ReadOnly = True
        Me.Text1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text1.Size = New System.Drawing.Size(405, 20)
        Me.Text1.TabIndex = 36
        Me.Text1.TabStop = False
        Me.Text1.Text = "Text1"
        '
        'SSTab1
        '
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage0)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage1)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage2)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage3)
        Me.SSTab1.Controls.Add(Me._SSTab1_TabPage4)
        Me.SSTab1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.SSTab1.ItemSize = New System.Drawing.Size(42, 18)
        Me.SSTab1.Location = New System.Drawing.Point(9, 71)
        Me.SSTab1.Margin = New System.Windows.Forms.Padding(4)
        Me.SSTab1.Name = "SSTab1"
        Me.SSTab1.SelectedIndex = 0
        Me.SSTab1.Size = New System.Drawing.Size(734, 378)
        Me.SSTab1.TabIndex = 4
        '
        '_SSTab1_TabPage0
        '
        Me._SSTab1_TabPage0.Controls.Add(Me.Button5)
        Me._SSTab1_TabPage0.Controls.Add(Me.Button4)
        Me._SSTab1_TabPage0.Controls.Add(Me.Button3)
        Me._SSTab1_TabPage0.Controls.Add(Me.Command17)
        Me._SSTab1_TabPage0.Controls.Add(Me.Command20)
        Me._SSTab1_TabPage0.Controls.Add(Me.Command22)
        Me._SSTab1_TabPage0.Controls.Add(Me.Command23)
        Me._SSTab1_TabPage0.Controls.Add(Me.Command21)
        Me._SSTab1_TabPage0.Controls.Add(Me.Command9)
        Me._SSTab1_TabPage0.Controls.Add(Me.Command13)
        Me._SSTab1_TabPage0.Controls.Add(Me.Command30)
        Me._SSTab1_TabPage0.Controls.Add(Me.Command8)
        Me._SSTab1_TabPage0.Controls.Add(Me.Command24)
        Me._SSTab1_TabPage0.Controls.Add(Me.Command40)
        Me._SSTab1_TabPage0.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage0.Margin = New System.Windows.Forms.Padding(4)
        Me._SSTab1_TabPage0.Name = "_SSTab1_TabPage0"
        Me._SSTab1_TabPage0.Size = New System.Drawing.Size(726, 352)
        Me._SSTab1_TabPage0.TabIndex = 0
        Me._SSTab1_TabPage0.Text = "Deb/Creditor"
        '
        'Button5
        '
        Me.Button5.BackColor = System.Drawing.SystemColors.Control
        Me.Button5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button5.Location = New System.Drawing.Point(14, 146)
        Me.Button5.Margin = New System.Windows.Forms.Padding(4)
        Me.Button5.Name = "Button5"
        Me.Button5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button5.Size = New System.Drawing.Size(233, 65)
        Me.Button5.TabIndex = 46
        Me.Button5.Text = "Export Names"
        Me.Button5.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button5.UseVisualStyleBackColor = False
        '
        'Button4
        '
        Me.Button4.BackColor = System.Drawing.SystemColors.Control
        Me.Button4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button4.Location = New System.Drawing.Point(480, 146)
        Me.Button4.Margin = New System.Windows.Forms.Padding(4)
        Me.Button4.Name = "Button4"
        Me.Button4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button4.Size = New System.Drawing.Size(233, 65)
        Me.Button4.TabIndex = 45
        Me.Button4.Text = "Import names"
        Me.Button4.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button4.UseVisualStyleBackColor = False
        '
        'Button3
        '
        Me.Button3.BackColor = System.Drawing.SystemColors.Control
        Me.Button3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button3.Location = New System.Drawing.Point(247, 146)
        Me.Button3.Margin = New System.Windows.Forms.Padding(4)
        Me.Button3.Name = "Button3"
        Me.Button3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button3.Size = New System.Drawing.Size(233, 65)
        Me.Button3.TabIndex = 44
        Me.Button3.Text = "Export Doubled Names"
        Me.Button3.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button3.UseVisualStyleBackColor = False
        '
        'Command17
        '
        Me.Command17.BackColor = System.Drawing.SystemColors.Control
        Me.Command17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command17.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command17.Image = CType(resources.GetObject("Command17.Image"), System.Drawing.Image)
        Me.Command17.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command17.Location = New System.Drawing.Point(247, 278)
        Me.Command17.Margin = New System.Windows.Forms.Padding(4)
        Me.Command17.Name = "Command17"
        Me.Command17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command17.Size = New System.Drawing.Size(233, 65)
        Me.Command17.TabIndex = 5
        Me.Command17.Text = "Compact List"
        Me.Command17.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command17.UseVisualStyleBackColor = False
        '
        'Command20
        '
        Me.Command20.BackColor = System.Drawing.SystemColors.Control
        Me.Command20.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command20.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command20.Image = CType(resources.GetObject("Command20.Image"), System.Drawing.Image)
        Me.Command20.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command20.Location = New System.Drawing.Point(14, 212)
        Me.Command20.Margin = New System.Windows.Forms.Padding(4)
        Me.Command20.Name = "Command20"
        Me.Command20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command20.Size = New System.Drawing.Size(233, 65)
        Me.Command20.TabIndex = 6
        Me.Command20.Text = "Deb/Creditor"
        Me.Command20.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command20.UseVisualStyleBackColor = False
        '
        'Command22
        '
        Me.Command22.BackColor = System.Drawing.SystemColors.Control
        Me.Command22.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command22.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command22.Image = CType(resources.GetObject("Command22.Image"), System.Drawing.Image)
        Me.Command22.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command22.Location = New System.Drawing.Point(480, 212)
        Me.Command22.Margin = New System.Windows.Forms.Padding(4)
        Me.Command22.Name = "Command22"
        Me.Command22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command22.Size = New System.Drawing.Size(233, 65)
        Me.Command22.TabIndex = 7
        Me.Command22.Text = "Form Names by Country"
        Me.Command22.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command22.UseVisualStyleBackColor = False
        '
        'Command23
        '
        Me.Command23.BackColor = System.Drawing.SystemColors.Control
        Me.Command23.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command23.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command23.Image = CType(resources.GetObject("Command23.Image"), System.Drawing.Image)
        Me.Command23.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command23.Location = New System.Drawing.Point(14, 278)
        Me.Command23.Margin = New System.Windows.Forms.Padding(4)
        Me.Command23.Name = "Command23"
        Me.Command23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command23.Size = New System.Drawing.Size(233, 65)
        Me.Command23.TabIndex = 8
        Me.Command23.Text = "Form Names by Branch"
        Me.Command23.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command23.UseVisualStyleBackColor = False
        '
        'Command21
        '
        Me.Command21.BackColor = System.Drawing.SystemColors.Control
        Me.Command21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command21.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command21.Image = CType(resources.GetObject("Command21.Image"), System.Drawing.Image)
        Me.Command21.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command21.Location = New System.Drawing.Point(247, 212)
        Me.Command21.Margin = New System.Windows.Forms.Padding(4)
        Me.Command21.Name = "Command21"
        Me.Command21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command21.Size = New System.Drawing.Size(233, 65)
        Me.Command21.TabIndex = 9
        Me.Command21.Text = "Deb/Creditors by Kind"
        Me.Command21.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command21.UseVisualStyleBackColor = False
        '
        'Command9
        '
        Me.Command9.BackColor = System.Drawing.SystemColors.Control
        Me.Command9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command9.Image = CType(resources.GetObject("Command9.Image"), System.Drawing.Image)
        Me.Command9.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command9.Location = New System.Drawing.Point(247, 14)
        Me.Command9.Margin = New System.Windows.Forms.Padding(4)
        Me.Command9.Name = "Command9"
        Me.Command9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command9.Size = New System.Drawing.Size(233, 65)
        Me.Command9.TabIndex = 10
        Me.Command9.Text = "Edit Deb/Creditors"
        Me.Command9.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command9.UseVisualStyleBackColor = False
        '
        'Command13
        '
        Me.Command13.BackColor = System.Drawing.SystemColors.Control
        Me.Command13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command13.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command13.Image = CType(resources.GetObject("Command13.Image"), System.Drawing.Image)
        Me.Command13.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command13.Location = New System.Drawing.Point(480, 80)
        Me.Command13.Margin = New System.Windows.Forms.Padding(4)
        Me.Command13.Name = "Command13"
        Me.Command13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command13.Size = New System.Drawing.Size(233, 65)
        Me.Command13.TabIndex = 11
        Me.Command13.Text = "Functions Positions"
        Me.Command13.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command13.UseVisualStyleBackColor = False
        '
        'Command30
        '
        Me.Command30.BackColor = System.Drawing.SystemColors.Control
        Me.Command30.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command30.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command30.Image = CType(resources.GetObject("Command30.Image"), System.Drawing.Image)
        Me.Command30.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command30.Location = New System.Drawing.Point(247, 80)
        Me.Command30.Margin = New System.Windows.Forms.Padding(4)
        Me.Command30.Name = "Command30"
        Me.Command30.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command30.Size = New System.Drawing.Size(233, 65)
        Me.Command30.TabIndex = 12
        Me.Command30.Text = "Classification Deb/Creditor"
        Me.Command30.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command30.UseVisualStyleBackColor = False
        '
        'Command8
        '
        Me.Command8.BackColor = System.Drawing.SystemColors.Control
        Me.Command8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command8.Image = CType(resources.GetObject("Command8.Image"), System.Drawing.Image)
        Me.Command8.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command8.Location = New System.Drawing.Point(14, 14)
        Me.Command8.Margin = New System.Windows.Forms.Padding(4)
        Me.Command8.Name = "Command8"
        Me.Command8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command8.Size = New System.Drawing.Size(233, 65)
        Me.Command8.TabIndex = 13
        Me.Command8.Text = "Inserting Deb/Creditor"
        Me.Command8.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command8.UseVisualStyleBackColor = False
        '
        'Command24
        '
        Me.Command24.BackColor = System.Drawing.SystemColors.Control
        Me.Command24.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command24.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command24.Image = CType(resources.GetObject("Command24.Image"), System.Drawing.Image)
        Me.Command24.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command24.Location = New System.Drawing.Point(480, 14)
        Me.Command24.Margin = New System.Windows.Forms.Padding(4)
        Me.Command24.Name = "Command24"
        Me.Command24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command24.Size = New System.Drawing.Size(233, 65)
        Me.Command24.TabIndex = 34
        Me.Command24.Text = "Manage Deb/Creditor  by Branch"
        Me.Command24.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command24.UseVisualStyleBackColor = False
        '
        'Command40
        '
        Me.Command40.BackColor = System.Drawing.SystemColors.Control
        Me.Command40.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command40.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command40.Image = CType(resources.GetObject("Command40.Image"), System.Drawing.Image)
        Me.Command40.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command40.Location = New System.Drawing.Point(14, 80)
        Me.Command40.Margin = New System.Windows.Forms.Padding(4)
        Me.Command40.Name = "Command40"
        Me.Command40.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command40.Size = New System.Drawing.Size(233, 65)
        Me.Command40.TabIndex = 43
        Me.Command40.Text = "Group Contacts"
        Me.Command40.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command40.UseVisualStyleBackColor = False
        '
        '_SSTab1_TabPage1
        '
        Me._SSTab1_TabPage1.Controls.Add(Me.Button6)
        Me._SSTab1_TabPage1.Controls.Add(Me.Command26)
        Me._SSTab1_TabPage1.Controls.Add(Me.Command16)
        Me._SSTab1_TabPage1.Controls.Add(Me.Command14)
        Me._SSTab1_TabPage1.Controls.Add(Me.Command12)
        Me._SSTab1_TabPage1.Controls.Add(Me.Command2)
        Me._SSTab1_TabPage1.Controls.Add(Me.Command1)
        Me._SSTab1_TabPage1.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage1.Margin = New System.Windows.Forms.Padding(4)
        Me._SSTab1_TabPage1.Name = "_SSTab1_TabPage1"
        Me._SSTab1_TabPage1.Size = New System.Drawing.Size(726, 352)
        Me._SSTab1_TabPage1.TabIndex = 1
        Me._SSTab1_TabPage1.Text = "Basic Tables"
        '
        'Button6
        '
        Me.Button6.BackColor = System.Drawing.SystemColors.Control
        Me.Button6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button6.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Button6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button6.Image = CType(resources.GetObject("Button6.Image"), System.Drawing.Image)
        Me.Button6.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button6.Location = New System.Drawing.Point(281, 145)
        Me.Button6.Margin = New System.Windows.Forms.Padding(4)
        Me.Button6.Name = "Button6"
        Me.Button6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button6.Size = New System.Drawing.Size(164, 62)
        Me.Button6.TabIndex = 20
        Me.Button6.Text = "Pay Slip Standard in HQ"
        Me.Button6.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button6.UseVisualStyleBackColor = False
        '
        'Command26
        '
        Me.Command26.BackColor = System.Drawing.SystemColors.Control
        Me.Command26.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command26.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command26.Image = CType(resources.GetObject("Command26.Image"), System.Drawing.Image)
        Me.Command26.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command26.Location = New System.Drawing.Point(281, 224)
        Me.Command26.Margin = New System.Windows.Forms.Padding(4)
        Me.Command26.Name = "Command26"
        Me.Command26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command26.Size = New System.Drawing.Size(164, 62)
        Me.Command26.TabIndex = 14
        Me.Command26.Text = "Administrative Info"
        Me.Command26.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command26.UseVisualStyleBackColor = False
        '
        'Command16
        '
        Me.Command16.BackColor = System.Drawing.SystemColors.Control
        Me.Command16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command16.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command16.Image = CType(resources.GetObject("Command16.Image"), System.Drawing.Image)
        Me.Command16.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command16.Location = New System.Drawing.Point(117, 145)
        Me.Command16.Margin = New System.Windows.Forms.Padding(4)
        Me.Command16.Name = "Command16"
        Me.Command16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command16.Size = New System.Drawing.Size(164, 62)
        Me.Command16.TabIndex = 15
        Me.Command16.Text = "Geogr. Areas"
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
        Me.Command14.Location = New System.Drawing.Point(445, 224)
        Me.Command14.Margin = New System.Windows.Forms.Padding(4)
        Me.Command14.Name = "Command14"
        Me.Command14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command14.Size = New System.Drawing.Size(164, 62)
        Me.Command14.TabIndex = 16
        Me.Command14.Text = "Mail addresses"
        Me.Command14.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command14.UseVisualStyleBackColor = False
        '
        'Command12
        '
        Me.Command12.BackColor = System.Drawing.SystemColors.Control
        Me.Command12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command12.Image = CType(resources.GetObject("Command12.Image"), System.Drawing.Image)
        Me.Command12.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command12.Location = New System.Drawing.Point(117, 224)
        Me.Command12.Margin = New System.Windows.Forms.Padding(4)
        Me.Command12.Name = "Command12"
        Me.Command12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command12.Size = New System.Drawing.Size(164, 62)
        Me.Command12.TabIndex = 17
        Me.Command12.Text = "Terms of payment"
        Me.Command12.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command12.UseVisualStyleBackColor = False
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
        Me.Command2.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command2.Location = New System.Drawing.Point(281, 66)
        Me.Command2.Margin = New System.Windows.Forms.Padding(4)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(164, 62)
        Me.Command2.TabIndex = 18
        Me.Command2.Text = "Manage Towns"
        Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command2.UseVisualStyleBackColor = False
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
        Me.Command1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command1.Location = New System.Drawing.Point(117, 66)
        Me.Command1.Margin = New System.Windows.Forms.Padding(4)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(164, 62)
        Me.Command1.TabIndex = 19
        Me.Command1.Text = "Country"
        Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command1.UseVisualStyleBackColor = False
        '
        '_SSTab1_TabPage2
        '
        Me._SSTab1_TabPage2.Controls.Add(Me.Button1)
        Me._SSTab1_TabPage2.Controls.Add(Me.Command39)
        Me._SSTab1_TabPage2.Controls.Add(Me.Command34)
        Me._SSTab1_TabPage2.Controls.Add(Me.Command33)
        Me._SSTab1_TabPage2.Controls.Add(Me.Command31)
        Me._SSTab1_TabPage2.Controls.Add(Me.Command32)
        Me._SSTab1_TabPage2.Controls.Add(Me.Command5)
        Me._SSTab1_TabPage2.Controls.Add(Me.Command18)
        Me._SSTab1_TabPage2.Controls.Add(Me.Command15)
        Me._SSTab1_TabPage2.Controls.Add(Me.Command4)
        Me._SSTab1_TabPage2.Controls.Add(Me.Command3)
        Me._SSTab1_TabPage2.Controls.Add(Me.Command19)
        Me._SSTab1_TabPage2.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage2.Margin = New System.Windows.Forms.Padding(4)
        Me._SSTab1_TabPage2.Name = "_SSTab1_TabPage2"
        Me._SSTab1_TabPage2.Size = New System.Drawing.Size(726, 352)
        Me._SSTab1_TabPage2.TabIndex = 2
        Me._SSTab1_TabPage2.Text = "Branches"
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.SystemColors.Control
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button1.Location = New System.Drawing.Point(252, 246)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4)
        Me.Button1.Name = "Button1"
        Me.Button1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button1.Size = New System.Drawing.Size(222, 62)
        Me.Button1.TabIndex = 43
        Me.Button1.Text = "Management of Spent Accounts in Italy"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button1.UseVisualStyleBackColor = False
        '
        'Command39
        '
        Me.Command39.BackColor = System.Drawing.SystemColors.Control
        Me.Command39.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command39.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command39.Image = CType(resources.GetObject("Command39.Image"), System.Drawing.Image)
        Me.Command39.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command39.Location = New System.Drawing.Point(22, 178)
        Me.Command39.Margin = New System.Windows.Forms.Padding(4)
        Me.Command39.Name = "Command39"
        Me.Command39.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command39.Size = New System.Drawing.Size(222, 62)
        Me.Command39.TabIndex = 42
        Me.Command39.Text = "Locali Staff Charges - Tables"
        Me.Command39.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command39.UseVisualStyleBackColor = False
        '
        'Command34
        '
        Me.Command34.BackColor = System.Drawing.SystemColors.Control
        Me.Command34.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command34.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command34.Image = CType(resources.GetObject("Command34.Image"), System.Drawing.Image)
        Me.Command34.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command34.Location = New System.Drawing.Point(252, 178)
        Me.Command34.Margin = New System.Windows.Forms.Padding(4)
        Me.Command34.Name = "Command34"
        Me.Command34.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command34.Size = New System.Drawing.Size(222, 62)
        Me.Command34.TabIndex = 37
        Me.Command34.Text = "Manage Accounts Flags"
        Me.Command34.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command34.UseVisualStyleBackColor = False
        '
        'Command33
        '
        Me.Command33.BackColor = System.Drawing.SystemColors.Control
        Me.Command33.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command33.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command33.Image = CType(resources.GetObject("Command33.Image"), System.Drawing.Image)
        Me.Command33.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command33.Location = New System.Drawing.Point(482, 110)
        Me.Command33.Margin = New System.Windows.Forms.Padding(4)
        Me.Command33.Name = "Command33"
        Me.Command33.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command33.Size = New System.Drawing.Size(222, 62)
        Me.Command33.TabIndex = 33
        Me.Command33.Text = "Manage Project Branch"
        Me.Command33.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command33.UseVisualStyleBackColor = False
        '
        'Command31
        '
        Me.Command31.BackColor = System.Drawing.SystemColors.Control
        Me.Command31.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command31.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command31.Image = CType(resources.GetObject("Command31.Image"), System.Drawing.Image)
        Me.Command31.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command31.Location = New System.Drawing.Point(22, 246)
        Me.Command31.Margin = New System.Windows.Forms.Padding(4)
        Me.Command31.Name = "Command31"
        Me.Command31.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command31.Size = New System.Drawing.Size(222, 62)
        Me.Command31.TabIndex = 32
        Me.Command31.Text = "Manage Accounts BADGE"
        Me.Command31.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command31.UseVisualStyleBackColor = False
        '
        'Command32
        '
        Me.Command32.BackColor = System.Drawing.SystemColors.Control
        Me.Command32.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command32.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command32.Image = CType(resources.GetObject("Command32.Image"), System.Drawing.Image)
        Me.Command32.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command32.Location = New System.Drawing.Point(482, 178)
        Me.Command32.Margin = New System.Windows.Forms.Padding(4)
        Me.Command32.Name = "Command32"
        Me.Command32.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command32.Size = New System.Drawing.Size(222, 62)
        Me.Command32.TabIndex = 31
        Me.Command32.Text = "Manage Banks"
        Me.Command32.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command32.UseVisualStyleBackColor = False
        '
        'Command5
        '
        Me.Command5.BackColor = System.Drawing.SystemColors.Control
        Me.Command5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command5.Image = CType(resources.GetObject("Command5.Image"), System.Drawing.Image)
        Me.Command5.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command5.Location = New System.Drawing.Point(252, 110)
        Me.Command5.Margin = New System.Windows.Forms.Padding(4)
        Me.Command5.Name = "Command5"
        Me.Command5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command5.Size = New System.Drawing.Size(222, 62)
        Me.Command5.TabIndex = 30
        Me.Command5.Text = "Branch enter Currency"
        Me.Command5.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command5.UseVisualStyleBackColor = False
        '
        'Command18
        '
        Me.Command18.BackColor = System.Drawing.SystemColors.Control
        Me.Command18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command18.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command18.Image = CType(resources.GetObject("Command18.Image"), System.Drawing.Image)
        Me.Command18.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command18.Location = New System.Drawing.Point(22, 110)
        Me.Command18.Margin = New System.Windows.Forms.Padding(4)
        Me.Command18.Name = "Command18"
        Me.Command18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command18.Size = New System.Drawing.Size(222, 62)
        Me.Command18.TabIndex = 26
        Me.Command18.Text = "Manage Accounts for Branchs"
        Me.Command18.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command18.UseVisualStyleBackColor = False
        '
        'Command15
        '
        Me.Command15.BackColor = System.Drawing.SystemColors.Control
        Me.Command15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command15.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command15.Image = CType(resources.GetObject("Command15.Image"), System.Drawing.Image)
        Me.Command15.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command15.Location = New System.Drawing.Point(482, 42)
        Me.Command15.Margin = New System.Windows.Forms.Padding(4)
        Me.Command15.Name = "Command15"
        Me.Command15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command15.Size = New System.Drawing.Size(222, 62)
        Me.Command15.TabIndex = 25
        Me.Command15.Text = "Manage Coordination"
        Me.Command15.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command15.UseVisualStyleBackColor = False
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
        Me.Command4.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command4.Location = New System.Drawing.Point(252, 42)
        Me.Command4.Margin = New System.Windows.Forms.Padding(4)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(222, 62)
        Me.Command4.TabIndex = 24
        Me.Command4.Text = "Edit Branch"
        Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command4.UseVisualStyleBackColor = False
        '
        'Command3
        '
        Me.Command3.BackColor = System.Drawing.SystemColors.Control
        Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command3.Image = CType(resources.GetObject("Command3.Image"), System.Drawing.Image)
        Me.Command3.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command3.Location = New System.Drawing.Point(22, 42)
        Me.Command3.Margin = New System.Windows.Forms.Padding(4)
        Me.Command3.Name = "Command3"
        Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command3.Size = New System.Drawing.Size(222, 62)
        Me.Command3.TabIndex = 23
        Me.Command3.Text = "Enter branch"
        Me.Command3.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command3.UseVisualStyleBackColor = False
        '
        'Command19
        '
        Me.Command19.BackColor = System.Drawing.SystemColors.Control
        Me.Command19.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command19.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command19.Image = CType(resources.GetObject("Command19.Image"), System.Drawing.Image)
        Me.Command19.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command19.Location = New System.Drawing.Point(482, 248)
        Me.Command19.Margin = New System.Windows.Forms.Padding(4)
        Me.Command19.Name = "Command19"
        Me.Command19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command19.Size = New System.Drawing.Size(222, 62)
        Me.Command19.TabIndex = 22
        Me.Command19.Text = "Migrate Branch to Field"
        Me.Command19.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command19.UseVisualStyleBackColor = False
        Me.Command19.Visible = False
        '
        '_SSTab1_TabPage3
        '
        Me._SSTab1_TabPage3.Controls.Add(Me.Command6)
        Me._SSTab1_TabPage3.Controls.Add(Me.Command7)
        Me._SSTab1_TabPage3.Controls.Add(Me.Command11)
        Me._SSTab1_TabPage3.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage3.Margin = New System.Windows.Forms.Padding(4)
        Me._SSTab1_TabPage3.Name = "_SSTab1_TabPage3"
        Me._SSTab1_TabPage3.Size = New System.Drawing.Size(726, 352)
        Me._SSTab1_TabPage3.TabIndex = 3
        Me._SSTab1_TabPage3.Text = "Lines of credit"
        '
        'Command6
        '
        Me.Command6.BackColor = System.Drawing.SystemColors.Control
        Me.Command6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command6.Image = CType(resources.GetObject("Command6.Image"), System.Drawing.Image)
        Me.Command6.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command6.Location = New System.Drawing.Point(190, 148)
        Me.Command6.Margin = New System.Windows.Forms.Padding(4)
        Me.Command6.Name = "Command6"
        Me.Command6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command6.Size = New System.Drawing.Size(159, 57)
        Me.Command6.TabIndex = 27
        Me.Command6.Text = "Sectors"
        Me.Command6.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command6.UseVisualStyleBackColor = False
        '
        'Command7
        '
        Me.Command7.BackColor = System.Drawing.SystemColors.Control
        Me.Command7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command7.Image = CType(resources.GetObject("Command7.Image"), System.Drawing.Image)
        Me.Command7.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command7.Location = New System.Drawing.Point(362, 148)
        Me.Command7.Margin = New System.Windows.Forms.Padding(4)
        Me.Command7.Name = "Command7"
        Me.Command7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command7.Size = New System.Drawing.Size(159, 57)
        Me.Command7.TabIndex = 28
        Me.Command7.Text = "Donor"
        Me.Command7.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command7.UseVisualStyleBackColor = False
        '
        'Command11
        '
        Me.Command11.BackColor = System.Drawing.SystemColors.Control
        Me.Command11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command11.Image = CType(resources.GetObject("Command11.Image"), System.Drawing.Image)
        Me.Command11.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command11.Location = New System.Drawing.Point(362, 226)
        Me.Command11.Margin = New System.Windows.Forms.Padding(4)
        Me.Command11.Name = "Command11"
        Me.Command11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command11.Size = New System.Drawing.Size(159, 57)
        Me.Command11.TabIndex = 29
        Me.Command11.Text = "Lenders"
        Me.Command11.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command11.UseVisualStyleBackColor = False
        '
        '_SSTab1_TabPage4
        '
        Me._SSTab1_TabPage4.Controls.Add(Me.Button2)
        Me._SSTab1_TabPage4.Controls.Add(Me.Stampa5)
        Me._SSTab1_TabPage4.Controls.Add(Me.Stampa6)
        Me._SSTab1_TabPage4.Controls.Add(Me.Stampa3)
        Me._SSTab1_TabPage4.Controls.Add(Me.Command35)
        Me._SSTab1_TabPage4.Controls.Add(Me.Command36)
        Me._SSTab1_TabPage4.Controls.Add(Me.Command38)
        Me._SSTab1_TabPage4.Location = New System.Drawing.Point(4, 22)
        Me._SSTab1_TabPage4.Margin = New System.Windows.Forms.Padding(4)
        Me._SSTab1_TabPage4.Name = "_SSTab1_TabPage4"
        Me._SSTab1_TabPage4.Size = New System.Drawing.Size(726, 352)
        Me._SSTab1_TabPage4.TabIndex = 4
        Me._SSTab1_TabPage4.Text = "Assets"
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.SystemColors.Control
        Me.Button2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button2.Location = New System.Drawing.Point(363, 264)
        Me.Button2.Margin = New System.Windows.Forms.Padding(4)
        Me.Button2.Name = "Button2"
        Me.Button2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button2.Size = New System.Drawing.Size(108, 61)
        Me.Button2.TabIndex = 45
        Me.Button2.Text = "Form Asset Depreciacion"
        Me.Button2.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button2.UseVisualStyleBackColor = False
        Me.Button2.Visible = False
        '
        'Stampa5
        '
        Me.Stampa5.BackColor = System.Drawing.SystemColors.Control
        Me.Stampa5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Stampa5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Stampa5.Image = CType(resources.GetObject("Stampa5.Image"), System.Drawing.Image)
        Me.Stampa5.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Stampa5.Location = New System.Drawing.Point(147, 264)
        Me.Stampa5.Margin = New System.Windows.Forms.Padding(4)
        Me.Stampa5.Name = "Stampa5"
        Me.Stampa5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Stampa5.Size = New System.Drawing.Size(108, 61)
        Me.Stampa5.TabIndex = 42
        Me.Stampa5.Text = "Assets"
        Me.Stampa5.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Stampa5.UseVisualStyleBackColor = False
        Me.Stampa5.Visible = False
        '
        'Stampa6
        '
        Me.Stampa6.BackColor = System.Drawing.SystemColors.Control
        Me.Stampa6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Stampa6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Stampa6.Image = CType(resources.GetObject("Stampa6.Image"), System.Drawing.Image)
        Me.Stampa6.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Stampa6.Location = New System.Drawing.Point(471, 264)
        Me.Stampa6.Margin = New System.Windows.Forms.Padding(4)
        Me.Stampa6.Name = "Stampa6"
        Me.Stampa6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Stampa6.Size = New System.Drawing.Size(108, 61)
        Me.Stampa6.TabIndex = 43
        Me.Stampa6.Text = "Assets Journal"
        Me.Stampa6.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Stampa6.UseVisualStyleBackColor = False
        Me.Stampa6.Visible = False
        '
        'Stampa3
        '
        Me.Stampa3.BackColor = System.Drawing.SystemColors.Control
        Me.Stampa3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Stampa3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Stampa3.Image = CType(resources.GetObject("Stampa3.Image"), System.Drawing.Image)
        Me.Stampa3.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Stampa3.Location = New System.Drawing.Point(255, 264)
        Me.Stampa3.Margin = New System.Windows.Forms.Padding(4)
        Me.Stampa3.Name = "Stampa3"
        Me.Stampa3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Stampa3.Size = New System.Drawing.Size(108, 61)
        Me.Stampa3.TabIndex = 44
        Me.Stampa3.Text = "Form - Assets"
        Me.Stampa3.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Stampa3.UseVisualStyleBackColor = False
        Me.Stampa3.Visible = False
        '
        'Command35
        '
        Me.Command35.BackColor = System.Drawing.SystemColors.Control
        Me.Command35.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command35.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command35.Image = CType(resources.GetObject("Command35.Image"), System.Drawing.Image)
        Me.Command35.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command35.Location = New System.Drawing.Point(147, 142)
        Me.Command35.Margin = New System.Windows.Forms.Padding(4)
        Me.Command35.Name = "Command35"
        Me.Command35.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command35.Size = New System.Drawing.Size(142, 69)
        Me.Command35.TabIndex = 38
        Me.Command35.Text = "Operational cond."
        Me.Command35.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command35.UseVisualStyleBackColor = False
        '
        'Command36
        '
        Me.Command36.BackColor = System.Drawing.SystemColors.Control
        Me.Command36.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command36.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command36.Image = CType(resources.GetObject("Command36.Image"), System.Drawing.Image)
        Me.Command36.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command36.Location = New System.Drawing.Point(292, 142)
        Me.Command36.Margin = New System.Windows.Forms.Padding(4)
        Me.Command36.Name = "Command36"
        Me.Command36.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command36.Size = New System.Drawing.Size(142, 69)
        Me.Command36.TabIndex = 39
        Me.Command36.Text = "Purchase procedures"
        Me.Command36.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command36.UseVisualStyleBackColor = False
        '
        'Command38
        '
        Me.Command38.BackColor = System.Drawing.SystemColors.Control
        Me.Command38.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command38.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command38.Image = CType(resources.GetObject("Command38.Image"), System.Drawing.Image)
        Me.Command38.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command38.Location = New System.Drawing.Point(437, 142)
        Me.Command38.Margin = New System.Windows.Forms.Padding(4)
        Me.Command38.Name = "Command38"
        Me.Command38.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command38.Size = New System.Drawing.Size(142, 69)
        Me.Command38.TabIndex = 41
        Me.Command38.Text = "Fixed Assets - Management"
        Me.Command38.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command38.UseVisualStyleBackColor = False
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(-429, 0)
        Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(1611, 31)
        Me.Label21.TabIndex = 0
        Me.Label21.Text = "Basic Tables"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(424, 53)
        Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(4)
        Me.ProgressBar1.Maximum = 10000
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(319, 10)
        Me.ProgressBar1.TabIndex = 48
        Me.ProgressBar1.Visible = False
        '
        'Command10
        '
        Me.Command10.BackColor = System.Drawing.SystemColors.Control
        Me.Command10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command10.Image = CType(resources.GetObject("Command10.Image"), System.Drawing.Image)
        Me.Command10.Location = New System.Drawing.Point(528, 457)
        Me.Command10.Margin = New System.Windows.Forms.Padding(4)
        Me.Command10.Name = "Command10"
        Me.Command10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command10.Size = New System.Drawing.Size(215, 79)
        Me.Command10.TabIndex = 47
        Me.Command10.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command10.UseVisualStyleBackColor = False
        '
        'CD
        '
        Me.CD.FileName = "OpenFileDialog1"
        '
        'Avvio_anagrafica
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(752, 543)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.Command10)
        Me.Controls.Add(Me.Text1)
        Me.Controls.Add(Me.SSTab1)
        Me.Controls.Add(Me.Label21)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "Avvio_anagrafica"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.SSTab1.ResumeLayout(False)
        Me._SSTab1_TabPage0.ResumeLayout(False)
        Me._SSTab1_TabPage1.ResumeLayout(False)
        Me._SSTab1_TabPage2.ResumeLayout(False)
        Me._SSTab1_TabPage3.ResumeLayout(False)
        Me._SSTab1_TabPage4.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents Command10 As Button
    Public WithEvents ProgressBar1 As ProgressBar
    Public WithEvents Button1 As Button
    Public WithEvents Button2 As Button
    Public WithEvents Stampa5 As Button
    Public WithEvents Stampa6 As Button
    Public WithEvents Stampa3 As Button
    Public WithEvents Button3 As Button
    Public WithEvents Button4 As Button
    Friend WithEvents CD As OpenFileDialog
    Public WithEvents Button5 As Button
    Public WithEvents Button6 As Button
End Class
