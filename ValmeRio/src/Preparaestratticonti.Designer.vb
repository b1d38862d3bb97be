<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PreparaEstratticonti
#Region "Codice generato da Progettazione Windows Form "
    Inherits System.Windows.Forms.Form

    'Il metodo Dispose esegue la pulitura finale della maschera dopo il relativo annullamento.
    'Nelle applicazioni con Windows Form è necessario l'override del metodo Dispose, collocato nell'elenco dei metodi della maschera.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Command7 As System.Windows.Forms.Button
    Public WithEvents Command27 As System.Windows.Forms.Button
    Public WithEvents Command3 As System.Windows.Forms.Button
    Public WithEvents Command2 As System.Windows.Forms.Button
    Public WithEvents Command4 As System.Windows.Forms.Button
    Public WithEvents Frame13 As System.Windows.Forms.GroupBox
    Public WithEvents txtFileOrigine As System.Windows.Forms.TextBox
    Public CommonDialog1Open As System.Windows.Forms.OpenFileDialog
    Public WithEvents DataInizio1 As System.Windows.Forms.TextBox
    Public WithEvents DataFine As System.Windows.Forms.TextBox
    Public WithEvents DataInizio0 As System.Windows.Forms.TextBox
    Public WithEvents DataCombo5 As System.Windows.Forms.ComboBox
    Public WithEvents DataCombo6 As System.Windows.Forms.ComboBox
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents Label21 As System.Windows.Forms.Label
    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata esclusivamente tramite l'utilità di Progettazione Windows Form.
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ValmeRio.PreparaEstratticonti))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Frame13 = New System.Windows.Forms.GroupBox()
        Me.Command7 = New System.Windows.Forms.Button()
        Me.Command27 = New System.Windows.Forms.Button()
        Me.Command3 = New System.Windows.Forms.Button()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.txtFileOrigine = New System.Windows.Forms.TextBox()
        Me.DataInizio1 = New System.Windows.Forms.TextBox()
        Me.DataFine = New System.Windows.Forms.TextBox()
        Me.DataInizio0 = New System.Windows.Forms.TextBox()
        Me.DataCombo5 = New System.Windows.Forms.ComboBox()
        Me.DataCombo6 = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.CommonDialog1Open = New System.Windows.Forms.OpenFileDialog()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Frame13.SuspendLayout()
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Frame13
        '
        Me.Frame13.BackColor = System.Drawing.SystemColors.Control
        Me.Frame13.Controls.Add(Me.Command7)
        Me.Frame13.Controls.Add(Me.Command27)
        Me.Frame13.Controls.Add(Me.Command3)
        Me.Frame13.Controls.Add(Me.Command2)
        Me.Frame13.Controls.Add(Me.Command4)
        Me.Frame13.ForeColor = System.Drawing.SystemColors.Highlight
        Me.Frame13.Location = New System.Drawing.Point(0, 168)
        Me.Frame13.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame13.Name = "Frame13"
        Me.Frame13.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame13.Size = New System.Drawing.Size(447, 157)
        Me.Frame13.TabIndex = 12
        Me.Frame13.TabStop = False
        '
        'Command7
        '
        Me.Command7.BackColor = System.Drawing.SystemColors.Control
        Me.Command7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command7.Enabled = False
        Me.Command7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command7.Image = CType(resources.GetObject("Command7.Image"), System.Drawing.Image)
        Me.Command7.Location = New System.Drawing.Point(303, 19)
        Me.Command7.Margin = New System.Windows.Forms.Padding(4)
        Me.Command7.Name = "Command7"
        Me.Command7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command7.Size = New System.Drawing.Size(134, 60)
        Me.Command7.TabIndex = 17
        Me.Command7.Text = "Print Balances"
        Me.Command7.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command7.UseVisualStyleBackColor = False
        '
        'Command27
        '
        Me.Command27.BackColor = System.Drawing.SystemColors.Control
        Me.Command27.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command27.Enabled = False
        Me.Command27.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command27.Image = CType(resources.GetObject("Command27.Image"), System.Drawing.Image)
        Me.Command27.Location = New System.Drawing.Point(11, 19)
        Me.Command27.Margin = New System.Windows.Forms.Padding(4)
        Me.Command27.Name = "Command27"
        Me.Command27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command27.Size = New System.Drawing.Size(134, 60)
        Me.Command27.TabIndex = 16
        Me.Command27.Text = "Values"
        Me.Command27.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command27.UseVisualStyleBackColor = False
        '
        'Command3
        '
        Me.Command3.BackColor = System.Drawing.SystemColors.Control
        Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command3.Image = CType(resources.GetObject("Command3.Image"), System.Drawing.Image)
        Me.Command3.Location = New System.Drawing.Point(302, 87)
        Me.Command3.Margin = New System.Windows.Forms.Padding(4)
        Me.Command3.Name = "Command3"
        Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command3.Size = New System.Drawing.Size(134, 60)
        Me.Command3.TabIndex = 15
        Me.Command3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command3.UseVisualStyleBackColor = False
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.Enabled = False
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
        Me.Command2.Location = New System.Drawing.Point(157, 87)
        Me.Command2.Margin = New System.Windows.Forms.Padding(4)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(134, 60)
        Me.Command2.TabIndex = 14
        Me.Command2.Text = "Print Balances ....<>0"
        Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command2.UseVisualStyleBackColor = False
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.Enabled = False
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
        Me.Command4.Location = New System.Drawing.Point(157, 19)
        Me.Command4.Margin = New System.Windows.Forms.Padding(4)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(134, 60)
        Me.Command4.TabIndex = 13
        Me.Command4.Text = "Deb/Creditors<> 0"
        Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command4.UseVisualStyleBackColor = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.txtFileOrigine)
        Me.Frame1.Controls.Add(Me.DataInizio1)
        Me.Frame1.Controls.Add(Me.DataFine)
        Me.Frame1.Controls.Add(Me.DataInizio0)
        Me.Frame1.Controls.Add(Me.DataCombo5)
        Me.Frame1.Controls.Add(Me.DataCombo6)
        Me.Frame1.Controls.Add(Me.Label10)
        Me.Frame1.Controls.Add(Me.Label11)
        Me.Frame1.Controls.Add(Me.Label2)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(0, 35)
        Me.Frame1.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(447, 123)
        Me.Frame1.TabIndex = 2
        Me.Frame1.TabStop = False
        '
        'txtFileOrigine
        '
        Me.txtFileOrigine.AcceptsReturn = True
        Me.txtFileOrigine.BackColor = System.Drawing.Color.Red
        Me.txtFileOrigine.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFileOrigine.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFileOrigine.Location = New System.Drawing.Point(265, 10)
        Me.txtFileOrigine.Margin = New System.Windows.Forms.Padding(4)
        Me.txtFileOrigine.MaxLength = 0
        Me.txtFileOrigine.Name = "txtFileOrigine"
        Me.txtFileOrigine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFileOrigine.Size = New System.Drawing.Size(139, 20)
        Me.txtFileOrigine.TabIndex = 7
        Me.txtFileOrigine.Text = "Text1"
        Me.txtFileOrigine.Visible = False
        '
        'DataInizio1
        '
        Me.DataInizio1.AcceptsReturn = True
        Me.DataInizio1.BackColor = System.Drawing.SystemColors.Window
        Me.DataInizio1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataInizio1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataInizio1.Location = New System.Drawing.Point(107, 30)
        Me.DataInizio1.Margin = New System.Windows.Forms.Padding(4)
        Me.DataInizio1.MaxLength = 0
        Me.DataInizio1.Name = "DataInizio1"
        Me.DataInizio1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataInizio1.Size = New System.Drawing.Size(96, 20)
        Me.DataInizio1.TabIndex = 0
        Me.DataInizio1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DataFine
        '
        Me.DataFine.AcceptsReturn = True
        Me.DataFine.BackColor = System.Drawing.SystemColors.Window
        Me.DataFine.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataFine.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataFine.Location = New System.Drawing.Point(267, 30)
        Me.DataFine.Margin = New System.Windows.Forms.Padding(4)
        Me.DataFine.MaxLength = 0
        Me.DataFine.Name = "DataFine"
        Me.DataFine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataFine.Size = New System.Drawing.Size(96, 20)
        Me.DataFine.TabIndex = 1
        Me.DataFine.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DataInizio0
        '
        Me.DataInizio0.AcceptsReturn = True
        Me.DataInizio0.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataInizio0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataInizio0.Enabled = False
        Me.DataInizio0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataInizio0.Location = New System.Drawing.Point(107, 10)
        Me.DataInizio0.Margin = New System.Windows.Forms.Padding(4)
        Me.DataInizio0.MaxLength = 0
        Me.DataInizio0.Name = "DataInizio0"
        Me.DataInizio0.ReadOnly = True
        Me.DataInizio0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataInizio0.Size = New System.Drawing.Size(96, 20)
        Me.DataInizio0.TabIndex = 5
        Me.DataInizio0.TabStop = False
        Me.DataInizio0.Visible = False
        '
        'DataCombo5
        '
        Me.DataCombo5.FormattingEnabled = True
        Me.DataCombo5.Location = New System.Drawing.Point(107, 60)
        Me.DataCombo5.Margin = New System.Windows.Forms.Padding(4)
        Me.DataCombo5.Name = "DataCombo5"
        Me.DataCombo5.Size = New System.Drawing.Size(297, 21)
        Me.DataCombo5.TabIndex = 8
        '
        'DataCombo6
        '
        Me.DataCombo6.FormattingEnabled = True
        Me.DataCombo6.Location = New System.Drawing.Point(107, 92)
        Me.DataCombo6.Margin = New System.Windows.Forms.Padding(4)
        Me.DataCombo6.Name = "DataCombo6"
        Me.DataCombo6.Size = New System.Drawing.Size(297, 21)
        Me.DataCombo6.TabIndex = 9
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(11, 94)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(33, 21)
        Me.Label10.TabIndex = 11
        Me.Label10.Text = "To"
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(11, 62)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(33, 21)
        Me.Label11.TabIndex = 10
        Me.Label11.Text = "From"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(224, 31)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(23, 21)
        Me.Label2.TabIndex = 4
        Me.Label2.Text = "To"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(11, 31)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(33, 21)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "From"
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(-111, 0)
        Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(675, 31)
        Me.Label21.TabIndex = 6
        Me.Label21.Text = "Statements"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PreparaEstratticonti
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(447, 327)
        Me.Controls.Add(Me.Frame13)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Label21)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "PreparaEstratticonti"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Frame13.ResumeLayout(False)
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
