<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Avvio_Azienda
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
	Public WithEvents Combo3 As System.Windows.Forms.ComboBox
	Public WithEvents newDatabase As System.Windows.Forms.TextBox
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents _lblStep3_0 As System.Windows.Forms.Label
	Public WithEvents Frame1 As System.Windows.Forms.GroupBox
	Public WithEvents picButtons As System.Windows.Forms.Panel
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Avvio_Azienda))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.Combo3 = New System.Windows.Forms.ComboBox()
        Me.newDatabase = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me._lblStep3_0 = New System.Windows.Forms.Label()
        Me.picButtons = New System.Windows.Forms.Panel()
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.Combo3)
        Me.Frame1.Controls.Add(Me.newDatabase)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.Controls.Add(Me._lblStep3_0)
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(8, 55)
        Me.Frame1.Margin = New System.Windows.Forms.Padding(2)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(402, 98)
        Me.Frame1.TabIndex = 3
        Me.Frame1.TabStop = False
        '
        'Combo3
        '
        Me.Combo3.BackColor = System.Drawing.SystemColors.Window
        Me.Combo3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Combo3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo3.Location = New System.Drawing.Point(90, 13)
        Me.Combo3.Margin = New System.Windows.Forms.Padding(2)
        Me.Combo3.Name = "Combo3"
        Me.Combo3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo3.Size = New System.Drawing.Size(296, 21)
        Me.Combo3.Sorted = True
        Me.Combo3.TabIndex = 0
        Me.Combo3.Text = "Seleziona"
        '
        'newDatabase
        '
        Me.newDatabase.AcceptsReturn = True
        Me.newDatabase.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.newDatabase.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.newDatabase.ForeColor = System.Drawing.SystemColors.WindowText
        Me.newDatabase.Location = New System.Drawing.Point(90, 55)
        Me.newDatabase.Margin = New System.Windows.Forms.Padding(2)
        Me.newDatabase.MaxLength = 0
        Me.newDatabase.Name = "newDatabase"
        Me.newDatabase.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.newDatabase.Size = New System.Drawing.Size(296, 20)
        Me.newDatabase.TabIndex = 1
        Me.newDatabase.Text = "BackUp"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(6, 15)
        Me.Label1.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(103, 14)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Fonte "
        '
        '_lblStep3_0
        '
        Me._lblStep3_0.AutoSize = True
        Me._lblStep3_0.BackColor = System.Drawing.SystemColors.Control
        Me._lblStep3_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._lblStep3_0.ForeColor = System.Drawing.Color.Navy
        Me._lblStep3_0.Location = New System.Drawing.Point(6, 59)
        Me._lblStep3_0.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me._lblStep3_0.Name = "_lblStep3_0"
        Me._lblStep3_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._lblStep3_0.Size = New System.Drawing.Size(85, 13)
        Me._lblStep3_0.TabIndex = 4
        Me._lblStep3_0.Text = "New DataBase :"
        '
        'picButtons
        '
        Me.picButtons.BackColor = System.Drawing.SystemColors.Control
        Me.picButtons.Cursor = System.Windows.Forms.Cursors.Default
        Me.picButtons.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.picButtons.ForeColor = System.Drawing.SystemColors.WindowText
        Me.picButtons.Location = New System.Drawing.Point(0, 198)
        Me.picButtons.Margin = New System.Windows.Forms.Padding(2)
        Me.picButtons.Name = "picButtons"
        Me.picButtons.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picButtons.Size = New System.Drawing.Size(418, 10)
        Me.picButtons.TabIndex = 2
        Me.picButtons.TabStop = True
        '
        'Avvio_Azienda
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(418, 208)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.picButtons)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(74, 23)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.Name = "Avvio_Azienda"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Gestione azienda"
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
#End Region
End Class
