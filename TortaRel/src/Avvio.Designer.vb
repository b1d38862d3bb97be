<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Avvio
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
    Public WithEvents Picture1 As System.Windows.Forms.PictureBox
	Public WithEvents ProgressBar1 As System.Windows.Forms.ProgressBar
	Public WithEvents Nome As System.Windows.Forms.Label
	Public WithEvents Please As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents lblCompanyProduct As System.Windows.Forms.Label
	Public WithEvents lblVersion As System.Windows.Forms.Label
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Avvio))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.Picture1 = New System.Windows.Forms.PictureBox()
		Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
		Me.Nome = New System.Windows.Forms.Label()
		Me.Please = New System.Windows.Forms.Label()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.lblCompanyProduct = New System.Windows.Forms.Label()
		Me.lblVersion = New System.Windows.Forms.Label()
		CType(Me.Picture1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'Picture1
		'
		Me.Picture1.BackColor = System.Drawing.SystemColors.Window
		Me.Picture1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Picture1.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Picture1.Image = CType(resources.GetObject("Picture1.Image"), System.Drawing.Image)
		Me.Picture1.Location = New System.Drawing.Point(0, 0)
		Me.Picture1.Name = "Picture1"
		Me.Picture1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Picture1.Size = New System.Drawing.Size(191, 103)
		Me.Picture1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
		Me.Picture1.TabIndex = 2
		'
		'ProgressBar1
		'
		Me.ProgressBar1.Location = New System.Drawing.Point(7, 260)
		Me.ProgressBar1.Maximum = 10000
		Me.ProgressBar1.Name = "ProgressBar1"
		Me.ProgressBar1.Size = New System.Drawing.Size(552, 9)
		Me.ProgressBar1.TabIndex = 5
		Me.ProgressBar1.Visible = False
		'
		'Nome
		'
		Me.Nome.AutoSize = True
		Me.Nome.BackColor = System.Drawing.SystemColors.HighlightText
		Me.Nome.Cursor = System.Windows.Forms.Cursors.Default
		Me.Nome.Font = New System.Drawing.Font("Arial Narrow", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Nome.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Nome.Location = New System.Drawing.Point(20, 200)
		Me.Nome.Name = "Nome"
		Me.Nome.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Nome.Size = New System.Drawing.Size(0, 25)
		Me.Nome.TabIndex = 7
		Me.Nome.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'Please
		'
		Me.Please.AutoSize = True
		Me.Please.BackColor = System.Drawing.SystemColors.HighlightText
		Me.Please.Cursor = System.Windows.Forms.Cursors.Default
		Me.Please.Font = New System.Drawing.Font("Arial Narrow", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Please.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Please.Location = New System.Drawing.Point(20, 233)
		Me.Please.Name = "Please"
		Me.Please.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Please.Size = New System.Drawing.Size(0, 15)
		Me.Please.TabIndex = 6
		Me.Please.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.BackColor = System.Drawing.SystemColors.HighlightText
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.Font = New System.Drawing.Font("Arial Narrow", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.ForeColor = System.Drawing.SystemColors.Highlight
		Me.Label2.Location = New System.Drawing.Point(120, 280)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(0, 16)
		Me.Label2.TabIndex = 4
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.BackColor = System.Drawing.SystemColors.HighlightText
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("Arial Narrow", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.ForeColor = System.Drawing.SystemColors.Highlight
		Me.Label1.Location = New System.Drawing.Point(8, 170)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(0, 25)
		Me.Label1.TabIndex = 3
		Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'lblCompanyProduct
		'
		Me.lblCompanyProduct.AutoSize = True
		Me.lblCompanyProduct.BackColor = System.Drawing.SystemColors.HighlightText
		Me.lblCompanyProduct.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblCompanyProduct.Font = New System.Drawing.Font("Arial Narrow", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblCompanyProduct.ForeColor = System.Drawing.Color.Navy
		Me.lblCompanyProduct.Location = New System.Drawing.Point(152, 140)
		Me.lblCompanyProduct.Name = "lblCompanyProduct"
		Me.lblCompanyProduct.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblCompanyProduct.Size = New System.Drawing.Size(265, 16)
		Me.lblCompanyProduct.TabIndex = 1
		Me.lblCompanyProduct.Text = "Just a moment please, I  restore your connection"
		'
		'lblVersion
		'
		Me.lblVersion.AutoSize = True
		Me.lblVersion.BackColor = System.Drawing.SystemColors.HighlightText
		Me.lblVersion.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblVersion.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblVersion.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
		Me.lblVersion.Location = New System.Drawing.Point(210, 320)
		Me.lblVersion.Name = "lblVersion"
		Me.lblVersion.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblVersion.Size = New System.Drawing.Size(115, 15)
		Me.lblVersion.TabIndex = 0
		Me.lblVersion.Text = "Versione 8.01.0001"
		Me.lblVersion.TextAlign = System.Drawing.ContentAlignment.TopRight
		'
		'Avvio
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.HighlightText
		Me.BackgroundImage = CType(resources.GetObject("$this.BackgroundImage"), System.Drawing.Image)
		Me.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
		Me.ClientSize = New System.Drawing.Size(568, 347)
		Me.ControlBox = False
		Me.Controls.Add(Me.Picture1)
		Me.Controls.Add(Me.ProgressBar1)
		Me.Controls.Add(Me.Nome)
		Me.Controls.Add(Me.Please)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.lblCompanyProduct)
		Me.Controls.Add(Me.lblVersion)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.KeyPreview = True
		Me.Location = New System.Drawing.Point(22, 118)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "Avvio"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		CType(Me.Picture1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region
End Class
