<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class Scegli_sedeGm

    Private components As System.ComponentModel.IContainer
    Public WithEvents Command4 As Button

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Datafine = New System.Windows.Forms.TextBox()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.DCSede = New System.Windows.Forms.ComboBox()
        Me.DatafinetransEtichetta = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Frame1
        '
        Me.Controls.Add(Me.Command4)
        Me.Controls.Add(Me.Datafine)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.DCSede)
        Me.Controls.Add(Me.DatafinetransEtichetta)
        Me.Controls.Add(Me.Label1)
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Location = New System.Drawing.Point(232, 119)
        Me.Command4.Margin = New System.Windows.Forms.Padding(4)
        Me.Command4.Name = "Command4"
        Me.Command4.Text = "Exit"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(172, 63)
        Me.Command4.TabIndex = 10
        Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command4.UseVisualStyleBackColor = False
        '
        'Datainizio
        '
        '
        'Datafine
        '
        Me.Datafine.AcceptsReturn = True
        Me.Datafine.BackColor = System.Drawing.Color.White
        Me.Datafine.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Datafine.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Datafine.Location = New System.Drawing.Point(211, 88)
        Me.Datafine.Margin = New System.Windows.Forms.Padding(4)
        Me.Datafine.MaxLength = 0
        Me.Datafine.Name = "Datafine"
        Me.Datafine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Datafine.Size = New System.Drawing.Size(85, 20)
        Me.Datafine.TabIndex = 6
        Me.Datafine.TabStop = False
        Me.Datafine.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command1.Location = New System.Drawing.Point(23, 119)
        Me.Command1.Margin = New System.Windows.Forms.Padding(4)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(172, 63)
        Me.Command1.TabIndex = 1
        Me.Command1.Text = "View Bookkeeping"
        Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command1.UseVisualStyleBackColor = False
        '
        'DCSede
        '
        Me.DCSede.FormattingEnabled = True
        Me.DCSede.Location = New System.Drawing.Point(61, 56)
        Me.DCSede.Margin = New System.Windows.Forms.Padding(4)
        Me.DCSede.Name = "DCSede"
        Me.DCSede.Size = New System.Drawing.Size(257, 21)
        Me.DCSede.TabIndex = 0
        '
        'DatainiziotransEtichetta
        '
        '
        'DatafinetransEtichetta
        '
        Me.DatafinetransEtichetta.AutoSize = True
        Me.DatafinetransEtichetta.BackColor = System.Drawing.SystemColors.Control
        Me.DatafinetransEtichetta.Cursor = System.Windows.Forms.Cursors.Default
        Me.DatafinetransEtichetta.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.DatafinetransEtichetta.Location = New System.Drawing.Point(168, 92)
        Me.DatafinetransEtichetta.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.DatafinetransEtichetta.Name = "DatafinetransEtichetta"
        Me.DatafinetransEtichetta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DatafinetransEtichetta.Size = New System.Drawing.Size(20, 13)
        Me.DatafinetransEtichetta.TabIndex = 8
        Me.DatafinetransEtichetta.Text = "To"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(19, 59)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(119, 21)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Branch"
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(-182, 0)
        Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(791, 31)
        Me.Label21.TabIndex = 3
        Me.Label21.Text = "Select Branch"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Scegli_sedeGm
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(427, 202)
        Me.Controls.Add(Me.Label21)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "Scegli_sedeGm"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)

    End Sub
End Class
