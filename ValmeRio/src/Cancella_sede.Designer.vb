<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Cancella_sede
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()> _
    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Cancella_sede))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.Inizio = New System.Windows.Forms.TextBox()
        Me.Fine = New System.Windows.Forms.TextBox()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.DCSede = New System.Windows.Forms.ComboBox()
        Me.DatainiziotransEtichetta = New System.Windows.Forms.Label()
        Me.DatafinetransEtichetta = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
        Me.Command4.Location = New System.Drawing.Point(317, 147)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(92, 58)
        Me.Command4.TabIndex = 6
        Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command4.UseVisualStyleBackColor = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.Inizio)
        Me.Frame1.Controls.Add(Me.Fine)
        Me.Frame1.Controls.Add(Me.Command1)
        Me.Frame1.Controls.Add(Me.DCSede)
        Me.Frame1.Controls.Add(Me.DatainiziotransEtichetta)
        Me.Frame1.Controls.Add(Me.DatafinetransEtichetta)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(5, 36)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(404, 105)
        Me.Frame1.TabIndex = 4
        Me.Frame1.TabStop = False
        '
        'Inizio
        '
        Me.Inizio.AcceptsReturn = True
        Me.Inizio.BackColor = System.Drawing.Color.White
        Me.Inizio.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Inizio.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Inizio.Location = New System.Drawing.Point(83, 72)
        Me.Inizio.MaxLength = 0
        Me.Inizio.Name = "Inizio"
        Me.Inizio.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Inizio.Size = New System.Drawing.Size(65, 20)
        Me.Inizio.TabIndex = 1
        Me.Inizio.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Fine
        '
        Me.Fine.AcceptsReturn = True
        Me.Fine.BackColor = System.Drawing.Color.White
        Me.Fine.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Fine.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Fine.Location = New System.Drawing.Point(228, 72)
        Me.Fine.MaxLength = 0
        Me.Fine.Name = "Fine"
        Me.Fine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Fine.Size = New System.Drawing.Size(65, 20)
        Me.Fine.TabIndex = 2
        Me.Fine.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
        Me.Command1.Location = New System.Drawing.Point(312, 44)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(83, 51)
        Me.Command1.TabIndex = 3
        Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command1.UseVisualStyleBackColor = False
        '
        'DCSede
        '
        Me.DCSede.FormattingEnabled = True
        Me.DCSede.Location = New System.Drawing.Point(11, 40)
        Me.DCSede.Name = "DCSede"
        Me.DCSede.Size = New System.Drawing.Size(289, 21)
        Me.DCSede.TabIndex = 0
        '
        'DatainiziotransEtichetta
        '
        Me.DatainiziotransEtichetta.AutoSize = True
        Me.DatainiziotransEtichetta.BackColor = System.Drawing.SystemColors.Control
        Me.DatainiziotransEtichetta.Cursor = System.Windows.Forms.Cursors.Default
        Me.DatainiziotransEtichetta.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.DatainiziotransEtichetta.Location = New System.Drawing.Point(8, 76)
        Me.DatainiziotransEtichetta.Name = "DatainiziotransEtichetta"
        Me.DatainiziotransEtichetta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DatainiziotransEtichetta.Size = New System.Drawing.Size(57, 13)
        Me.DatainiziotransEtichetta.TabIndex = 9
        Me.DatainiziotransEtichetta.Text = "Starting Nr"
        '
        'DatafinetransEtichetta
        '
        Me.DatafinetransEtichetta.AutoSize = True
        Me.DatafinetransEtichetta.BackColor = System.Drawing.SystemColors.Control
        Me.DatafinetransEtichetta.Cursor = System.Windows.Forms.Cursors.Default
        Me.DatafinetransEtichetta.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.DatafinetransEtichetta.Location = New System.Drawing.Point(160, 76)
        Me.DatafinetransEtichetta.Name = "DatafinetransEtichetta"
        Me.DatafinetransEtichetta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DatafinetransEtichetta.Size = New System.Drawing.Size(60, 13)
        Me.DatafinetransEtichetta.TabIndex = 8
        Me.DatafinetransEtichetta.Text = "To Number"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(8, 24)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(161, 17)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Entering Branch"
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(-90, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(593, 33)
        Me.Label21.TabIndex = 5
        Me.Label21.Text = "Delete records"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Cancella_sede
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(413, 210)
        Me.Controls.Add(Me.Command4)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Label21)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.MaximizeBox = False
        Me.Name = "Cancella_sede"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents Inizio As System.Windows.Forms.TextBox
    Public WithEvents Fine As System.Windows.Forms.TextBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents DCSede As System.Windows.Forms.ComboBox
    Public WithEvents DatainiziotransEtichetta As System.Windows.Forms.Label
    Public WithEvents DatafinetransEtichetta As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents Label21 As System.Windows.Forms.Label
End Class
