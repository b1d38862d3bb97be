<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Scegli_progetto
#Region "Codice generato da Progettazione Windows Form "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()
    End Sub
    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents Datainizio As System.Windows.Forms.TextBox
    Public WithEvents Datafine As System.Windows.Forms.TextBox
    Public WithEvents DcProgettoL As System.Windows.Forms.ComboBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents DatainiziotransEtichetta As System.Windows.Forms.Label
    Public WithEvents DatafinetransEtichetta As System.Windows.Forms.Label
    Public WithEvents Label21 As System.Windows.Forms.Label
    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  Non modificarla
    'nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Scegli_progetto))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.Command4 = New System.Windows.Forms.Button
        Me.Command1 = New System.Windows.Forms.Button
        Me.Datainizio = New System.Windows.Forms.TextBox
        Me.Datafine = New System.Windows.Forms.TextBox
        Me.DcProgettoL = New System.Windows.Forms.ComboBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.DatainiziotransEtichetta = New System.Windows.Forms.Label
        Me.DatafinetransEtichetta = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
        Me.Command4.Location = New System.Drawing.Point(242, 112)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(97, 49)
        Me.Command4.TabIndex = 8
        Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command4.UseVisualStyleBackColor = False
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
        Me.Command1.Location = New System.Drawing.Point(138, 112)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(97, 49)
        Me.Command1.TabIndex = 4
        Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command1.UseVisualStyleBackColor = False
        '
        'Datainizio
        '
        Me.Datainizio.AcceptsReturn = True
        Me.Datainizio.BackColor = System.Drawing.Color.White
        Me.Datainizio.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Datainizio.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Datainizio.Location = New System.Drawing.Point(34, 80)
        Me.Datainizio.MaxLength = 0
        Me.Datainizio.Name = "Datainizio"
        Me.Datainizio.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Datainizio.Size = New System.Drawing.Size(65, 19)
        Me.Datainizio.TabIndex = 3
        Me.Datainizio.TabStop = False
        Me.Datainizio.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Datafine
        '
        Me.Datafine.AcceptsReturn = True
        Me.Datafine.BackColor = System.Drawing.Color.White
        Me.Datafine.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Datafine.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Datafine.Location = New System.Drawing.Point(146, 80)
        Me.Datafine.MaxLength = 0
        Me.Datafine.Name = "Datafine"
        Me.Datafine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Datafine.Size = New System.Drawing.Size(65, 19)
        Me.Datafine.TabIndex = 2
        Me.Datafine.TabStop = False
        Me.Datafine.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'DcProgettoL
        '
        Me.DcProgettoL.Location = New System.Drawing.Point(2, 48)
        Me.DcProgettoL.Name = "DcProgettoL"
        Me.DcProgettoL.FormattingEnabled = True
        Me.DcProgettoL.Size = New System.Drawing.Size(337, 24)
        Me.DcProgettoL.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(2, 32)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(89, 17)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Project"
        '
        'DatainiziotransEtichetta
        '
        Me.DatainiziotransEtichetta.AutoSize = True
        Me.DatainiziotransEtichetta.BackColor = System.Drawing.SystemColors.Control
        Me.DatainiziotransEtichetta.Cursor = System.Windows.Forms.Cursors.Default
        Me.DatainiziotransEtichetta.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.DatainiziotransEtichetta.Location = New System.Drawing.Point(2, 83)
        Me.DatainiziotransEtichetta.Name = "DatainiziotransEtichetta"
        Me.DatainiziotransEtichetta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DatainiziotransEtichetta.Size = New System.Drawing.Size(29, 17)
        Me.DatainiziotransEtichetta.TabIndex = 6
        Me.DatainiziotransEtichetta.Text = "From"
        '
        'DatafinetransEtichetta
        '
        Me.DatafinetransEtichetta.AutoSize = True
        Me.DatafinetransEtichetta.BackColor = System.Drawing.SystemColors.Control
        Me.DatafinetransEtichetta.Cursor = System.Windows.Forms.Cursors.Default
        Me.DatafinetransEtichetta.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.DatafinetransEtichetta.Location = New System.Drawing.Point(114, 83)
        Me.DatafinetransEtichetta.Name = "DatafinetransEtichetta"
        Me.DatafinetransEtichetta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DatafinetransEtichetta.Size = New System.Drawing.Size(20, 17)
        Me.DatafinetransEtichetta.TabIndex = 5
        Me.DatafinetransEtichetta.Text = "To"
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(-122, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(585, 25)
        Me.Label21.TabIndex = 1
        Me.Label21.Text = "Select Project"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Scegli_progetto
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(340, 166)
        Me.Controls.Add(Me.Command4)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.Datainizio)
        Me.Controls.Add(Me.Datafine)
        Me.Controls.Add(Me.DcProgettoL)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.DatainiziotransEtichetta)
        Me.Controls.Add(Me.DatafinetransEtichetta)
        Me.Controls.Add(Me.Label21)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.MaximizeBox = False
        Me.Name = "Scegli_progetto"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
