<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Avvio_contabilita_Visualizzazioni
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    Public WithEvents Command30 As System.Windows.Forms.Button
    Public WithEvents Text2 As System.Windows.Forms.TextBox
    Public WithEvents Command29 As System.Windows.Forms.Button
    Public WithEvents Command28 As System.Windows.Forms.Button
    Public WithEvents Command27 As System.Windows.Forms.Button
    Public WithEvents Command14 As System.Windows.Forms.Button
    Public WithEvents Command8 As System.Windows.Forms.Button
    Public WithEvents Command11 As System.Windows.Forms.Button
    Public WithEvents Command26 As System.Windows.Forms.Button
    Public WithEvents Command18 As System.Windows.Forms.Button
    Public WithEvents Label21 As System.Windows.Forms.Label
    Public ToolTip1 As System.Windows.Forms.ToolTip
    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Avvio_contabilita_Visualizzazioni))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Command30 = New System.Windows.Forms.Button()
        Me.Text2 = New System.Windows.Forms.TextBox()
        Me.Command29 = New System.Windows.Forms.Button()
        Me.Command28 = New System.Windows.Forms.Button()
        Me.Command27 = New System.Windows.Forms.Button()
        Me.Command14 = New System.Windows.Forms.Button()
        Me.Command8 = New System.Windows.Forms.Button()
        Me.Command11 = New System.Windows.Forms.Button()
        Me.Command26 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Command18 = New System.Windows.Forms.Button()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Command30
        '
        Me.Command30.BackColor = System.Drawing.SystemColors.Control
        Me.Command30.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command30.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command30.Location = New System.Drawing.Point(206, 240)
        Me.Command30.Name = "Command30"
        Me.Command30.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command30.Size = New System.Drawing.Size(187, 72)
        Me.Command30.TabIndex = 4
        Me.Command30.Text = "Stored Procedures"
        Me.ToolTip1.SetToolTip(Me.Command30, "Aggiorna valori progetti")
        Me.Command30.UseVisualStyleBackColor = False
        '
        'Text2
        '
        Me.Text2.AcceptsReturn = True
        Me.Text2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Text2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text2.Location = New System.Drawing.Point(8, 32)
        Me.Text2.MaxLength = 0
        Me.Text2.Name = "Text2"
        Me.Text2.ReadOnly = True
        Me.Text2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text2.Size = New System.Drawing.Size(193, 22)
        Me.Text2.TabIndex = 3
        Me.Text2.TabStop = False
        Me.Text2.Text = "Text1"
        '
        'Command29
        '
        Me.Command29.BackColor = System.Drawing.SystemColors.Control
        Me.Command29.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command29.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command29.Image = CType(resources.GetObject("Command29.Image"), System.Drawing.Image)
        Me.Command29.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command29.Location = New System.Drawing.Point(206, 156)
        Me.Command29.Name = "Command29"
        Me.Command29.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command29.Size = New System.Drawing.Size(187, 72)
        Me.Command29.TabIndex = 1
        Me.Command29.Text = "Oneri Non Rendicontati"
        Me.Command29.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command29.UseVisualStyleBackColor = False
        '
        'Command28
        '
        Me.Command28.BackColor = System.Drawing.SystemColors.Control
        Me.Command28.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command28.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command28.Image = CType(resources.GetObject("Command28.Image"), System.Drawing.Image)
        Me.Command28.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command28.Location = New System.Drawing.Point(12, 229)
        Me.Command28.Name = "Command28"
        Me.Command28.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command28.Size = New System.Drawing.Size(187, 57)
        Me.Command28.TabIndex = 2
        Me.Command28.Text = "Acquisti Loco"
        Me.Command28.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command28.UseVisualStyleBackColor = False
        Me.Command28.Visible = False
        '
        'Command27
        '
        Me.Command27.BackColor = System.Drawing.SystemColors.Control
        Me.Command27.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command27.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command27.Image = CType(resources.GetObject("Command27.Image"), System.Drawing.Image)
        Me.Command27.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command27.Location = New System.Drawing.Point(9, 238)
        Me.Command27.Name = "Command27"
        Me.Command27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command27.Size = New System.Drawing.Size(187, 57)
        Me.Command27.TabIndex = 3
        Me.Command27.Text = "Buste Paga"
        Me.Command27.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command27.UseVisualStyleBackColor = False
        Me.Command27.Visible = False
        '
        'Command14
        '
        Me.Command14.BackColor = System.Drawing.SystemColors.Control
        Me.Command14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command14.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command14.Image = CType(resources.GetObject("Command14.Image"), System.Drawing.Image)
        Me.Command14.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command14.Location = New System.Drawing.Point(13, 78)
        Me.Command14.Name = "Command14"
        Me.Command14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command14.Size = New System.Drawing.Size(187, 72)
        Me.Command14.TabIndex = 0
        Me.Command14.Text = "Contabilità"
        Me.Command14.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command14.UseVisualStyleBackColor = False
        '
        'Command8
        '
        Me.Command8.BackColor = System.Drawing.SystemColors.Control
        Me.Command8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command8.Image = CType(resources.GetObject("Command8.Image"), System.Drawing.Image)
        Me.Command8.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command8.Location = New System.Drawing.Point(15, 156)
        Me.Command8.Name = "Command8"
        Me.Command8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command8.Size = New System.Drawing.Size(187, 72)
        Me.Command8.TabIndex = 5
        Me.Command8.Text = "Trasferimenti Valuta "
        Me.Command8.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command8.UseVisualStyleBackColor = False
        '
        'Command11
        '
        Me.Command11.BackColor = System.Drawing.SystemColors.Control
        Me.Command11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command11.Image = CType(resources.GetObject("Command11.Image"), System.Drawing.Image)
        Me.Command11.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command11.Location = New System.Drawing.Point(206, 78)
        Me.Command11.Name = "Command11"
        Me.Command11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command11.Size = New System.Drawing.Size(187, 72)
        Me.Command11.TabIndex = 7
        Me.Command11.Text = "Controllo Ripartizioni"
        Me.Command11.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command11.UseVisualStyleBackColor = False
        '
        'Command26
        '
        Me.Command26.BackColor = System.Drawing.SystemColors.Control
        Me.Command26.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command26.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command26.Image = CType(resources.GetObject("Command26.Image"), System.Drawing.Image)
        Me.Command26.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command26.Location = New System.Drawing.Point(399, 78)
        Me.Command26.Name = "Command26"
        Me.Command26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command26.Size = New System.Drawing.Size(187, 72)
        Me.Command26.TabIndex = 6
        Me.Command26.Text = "Tracciabilità Fondi"
        Me.Command26.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command26.UseVisualStyleBackColor = False
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.SystemColors.Control
        Me.Button1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Button1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Button1.Location = New System.Drawing.Point(13, 255)
        Me.Button1.Name = "Button1"
        Me.Button1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Button1.Size = New System.Drawing.Size(153, 57)
        Me.Button1.TabIndex = 20
        Me.Button1.Text = "Movimenti Badge"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Button1.UseVisualStyleBackColor = False
        Me.Button1.Visible = False
        '
        'Command18
        '
        Me.Command18.BackColor = System.Drawing.SystemColors.Control
        Me.Command18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command18.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command18.Image = CType(resources.GetObject("Command18.Image"), System.Drawing.Image)
        Me.Command18.Location = New System.Drawing.Point(399, 240)
        Me.Command18.Name = "Command18"
        Me.Command18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command18.Size = New System.Drawing.Size(187, 72)
        Me.Command18.TabIndex = 1
        Me.Command18.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command18.UseVisualStyleBackColor = False
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(-360, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(1315, 29)
        Me.Label21.TabIndex = 0
        Me.Label21.Text = "Visualizzazioni Contabilità"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Avvio_contabilita_Visualizzazioni
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(594, 321)
        Me.Controls.Add(Me.Command29)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.Command28)
        Me.Controls.Add(Me.Command30)
        Me.Controls.Add(Me.Command27)
        Me.Controls.Add(Me.Text2)
        Me.Controls.Add(Me.Command14)
        Me.Controls.Add(Me.Command8)
        Me.Controls.Add(Me.Command11)
        Me.Controls.Add(Me.Command18)
        Me.Controls.Add(Me.Command26)
        Me.Controls.Add(Me.Label21)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(18, 51)
        Me.MaximizeBox = False
        Me.Name = "Avvio_contabilita_Visualizzazioni"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents Button1 As System.Windows.Forms.Button
End Class
