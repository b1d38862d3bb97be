<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class CambiApplicaInforEuroStati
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
    Public WithEvents Command110 As System.Windows.Forms.Button
    Public WithEvents Command35 As System.Windows.Forms.Button
    Public WithEvents Check2 As System.Windows.Forms.CheckBox
    Public WithEvents Option51 As System.Windows.Forms.RadioButton
    Public WithEvents Option50 As System.Windows.Forms.RadioButton
    Public WithEvents Datafine As System.Windows.Forms.TextBox
    Public WithEvents Datainizio As System.Windows.Forms.TextBox
    Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
    Public WithEvents DCStato As System.Windows.Forms.ComboBox
    Public WithEvents Label23 As System.Windows.Forms.Label
    Public WithEvents DatafinetransEtichetta As System.Windows.Forms.Label
    Public WithEvents DatainiziotransEtichetta As System.Windows.Forms.Label
    Public WithEvents Etichetta8 As System.Windows.Forms.Label
    Public WithEvents Label25 As System.Windows.Forms.Label
    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata utilizzando Progettazione Windows Form.
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CambiApplicaInforEuroStati))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Command110 = New System.Windows.Forms.Button()
        Me.Command35 = New System.Windows.Forms.Button()
        Me.Check2 = New System.Windows.Forms.CheckBox()
        Me.Option51 = New System.Windows.Forms.RadioButton()
        Me.Option50 = New System.Windows.Forms.RadioButton()
        Me.Datafine = New System.Windows.Forms.TextBox()
        Me.Datainizio = New System.Windows.Forms.TextBox()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.DCStato = New System.Windows.Forms.ComboBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.DatafinetransEtichetta = New System.Windows.Forms.Label()
        Me.DatainiziotransEtichetta = New System.Windows.Forms.Label()
        Me.Etichetta8 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.SuspendLayout()
        '
        'Command110
        '
        Me.Command110.BackColor = System.Drawing.SystemColors.Control
        Me.Command110.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command110.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command110.Image = CType(resources.GetObject("Command110.Image"), System.Drawing.Image)
        Me.Command110.Location = New System.Drawing.Point(10, 158)
        Me.Command110.Name = "Command110"
        Me.Command110.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command110.Size = New System.Drawing.Size(155, 49)
        Me.Command110.TabIndex = 13
        Me.Command110.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command110.UseVisualStyleBackColor = False
        '
        'Command35
        '
        Me.Command35.BackColor = System.Drawing.SystemColors.Control
        Me.Command35.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command35.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command35.Image = CType(resources.GetObject("Command35.Image"), System.Drawing.Image)
        Me.Command35.Location = New System.Drawing.Point(192, 158)
        Me.Command35.Name = "Command35"
        Me.Command35.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command35.Size = New System.Drawing.Size(155, 49)
        Me.Command35.TabIndex = 12
        Me.Command35.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command35.UseVisualStyleBackColor = False
        '
        'Check2
        '
        Me.Check2.BackColor = System.Drawing.SystemColors.Control
        Me.Check2.Checked = True
        Me.Check2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.Check2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Check2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Check2.Location = New System.Drawing.Point(327, 96)
        Me.Check2.Name = "Check2"
        Me.Check2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Check2.Size = New System.Drawing.Size(17, 17)
        Me.Check2.TabIndex = 10
        Me.Check2.UseVisualStyleBackColor = False
        Me.Check2.Visible = False
        '
        'Option51
        '
        Me.Option51.BackColor = System.Drawing.SystemColors.Control
        Me.Option51.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Option51.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option51.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Option51.Location = New System.Drawing.Point(12, 124)
        Me.Option51.Name = "Option51"
        Me.Option51.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option51.Size = New System.Drawing.Size(163, 27)
        Me.Option51.TabIndex = 9
        Me.Option51.Text = "Use Report Date"
        Me.Option51.UseVisualStyleBackColor = False
        '
        'Option50
        '
        Me.Option50.BackColor = System.Drawing.SystemColors.Control
        Me.Option50.CheckAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Option50.Checked = True
        Me.Option50.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option50.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Option50.Location = New System.Drawing.Point(12, 91)
        Me.Option50.Name = "Option50"
        Me.Option50.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option50.Size = New System.Drawing.Size(163, 27)
        Me.Option50.TabIndex = 8
        Me.Option50.TabStop = True
        Me.Option50.Text = "Use Summary Date"
        Me.Option50.UseVisualStyleBackColor = False
        '
        'Datafine
        '
        Me.Datafine.AcceptsReturn = True
        Me.Datafine.BackColor = System.Drawing.Color.White
        Me.Datafine.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Datafine.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Datafine.Location = New System.Drawing.Point(194, 63)
        Me.Datafine.MaxLength = 0
        Me.Datafine.Name = "Datafine"
        Me.Datafine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Datafine.Size = New System.Drawing.Size(87, 20)
        Me.Datafine.TabIndex = 2
        Me.Datafine.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Datainizio
        '
        Me.Datainizio.AcceptsReturn = True
        Me.Datainizio.BackColor = System.Drawing.Color.White
        Me.Datainizio.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Datainizio.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Datainizio.Location = New System.Drawing.Point(57, 63)
        Me.Datainizio.MaxLength = 0
        Me.Datainizio.Name = "Datainizio"
        Me.Datainizio.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Datainizio.Size = New System.Drawing.Size(87, 20)
        Me.Datainizio.TabIndex = 1
        Me.Datainizio.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(9, 213)
        Me.ProgressBar1.Maximum = 10000
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(338, 10)
        Me.ProgressBar1.TabIndex = 4
        Me.ProgressBar1.Visible = False
        '
        'DCStato
        '
        Me.DCStato.FormattingEnabled = True
        Me.DCStato.Location = New System.Drawing.Point(58, 37)
        Me.DCStato.Name = "DCStato"
        Me.DCStato.Size = New System.Drawing.Size(177, 21)
        Me.DCStato.TabIndex = 0
        '
        'Label23
        '
        Me.Label23.BackColor = System.Drawing.SystemColors.Control
        Me.Label23.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label23.Location = New System.Drawing.Point(181, 97)
        Me.Label23.Name = "Label23"
        Me.Label23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label23.Size = New System.Drawing.Size(146, 14)
        Me.Label23.TabIndex = 11
        Me.Label23.Text = "Use Doc. Date"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Label23.Visible = False
        '
        'DatafinetransEtichetta
        '
        Me.DatafinetransEtichetta.AutoSize = True
        Me.DatafinetransEtichetta.BackColor = System.Drawing.SystemColors.Control
        Me.DatafinetransEtichetta.Cursor = System.Windows.Forms.Cursors.Default
        Me.DatafinetransEtichetta.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.DatafinetransEtichetta.Location = New System.Drawing.Point(161, 66)
        Me.DatafinetransEtichetta.Name = "DatafinetransEtichetta"
        Me.DatafinetransEtichetta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DatafinetransEtichetta.Size = New System.Drawing.Size(20, 13)
        Me.DatafinetransEtichetta.TabIndex = 7
        Me.DatafinetransEtichetta.Text = "To"
        '
        'DatainiziotransEtichetta
        '
        Me.DatainiziotransEtichetta.AutoSize = True
        Me.DatainiziotransEtichetta.BackColor = System.Drawing.SystemColors.Control
        Me.DatainiziotransEtichetta.Cursor = System.Windows.Forms.Cursors.Default
        Me.DatainiziotransEtichetta.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.DatainiziotransEtichetta.Location = New System.Drawing.Point(17, 66)
        Me.DatainiziotransEtichetta.Name = "DatainiziotransEtichetta"
        Me.DatainiziotransEtichetta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DatainiziotransEtichetta.Size = New System.Drawing.Size(30, 13)
        Me.DatainiziotransEtichetta.TabIndex = 6
        Me.DatainiziotransEtichetta.Text = "From"
        '
        'Etichetta8
        '
        Me.Etichetta8.AutoSize = True
        Me.Etichetta8.BackColor = System.Drawing.SystemColors.Control
        Me.Etichetta8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Etichetta8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Etichetta8.Location = New System.Drawing.Point(17, 41)
        Me.Etichetta8.Name = "Etichetta8"
        Me.Etichetta8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Etichetta8.Size = New System.Drawing.Size(43, 13)
        Me.Etichetta8.TabIndex = 5
        Me.Etichetta8.Text = "Country"
        '
        'Label25
        '
        Me.Label25.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label25.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.ForeColor = System.Drawing.Color.White
        Me.Label25.Location = New System.Drawing.Point(-82, 0)
        Me.Label25.Name = "Label25"
        Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label25.Size = New System.Drawing.Size(521, 28)
        Me.Label25.TabIndex = 3
        Me.Label25.Text = "Conversion InforEuro"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CambiApplicaInforEuroStati
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(357, 232)
        Me.Controls.Add(Me.Command110)
        Me.Controls.Add(Me.Command35)
        Me.Controls.Add(Me.Check2)
        Me.Controls.Add(Me.Option51)
        Me.Controls.Add(Me.Option50)
        Me.Controls.Add(Me.Datafine)
        Me.Controls.Add(Me.Datainizio)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.DCStato)
        Me.Controls.Add(Me.Label23)
        Me.Controls.Add(Me.DatafinetransEtichetta)
        Me.Controls.Add(Me.DatainiziotransEtichetta)
        Me.Controls.Add(Me.Etichetta8)
        Me.Controls.Add(Me.Label25)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.MaximizeBox = False
        Me.Name = "CambiApplicaInforEuroStati"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
