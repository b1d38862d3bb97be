<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmBrowserUn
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
    Public WithEvents BrwWebBrowser As System.Windows.Forms.WebBrowser
    Public WithEvents CboAddress As System.Windows.Forms.ComboBox
    Public WithEvents Label1 As System.Windows.Forms.Label
    Public WithEvents lblAddress As System.Windows.Forms.Label
    Public WithEvents picAddress As System.Windows.Forms.Panel
    Public WithEvents ImlIcons As System.Windows.Forms.PictureBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmBrowserUn))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
        Me.BrwWebBrowser = New System.Windows.Forms.WebBrowser()
        Me.picAddress = New System.Windows.Forms.Panel()
        Me.CboAddress = New System.Windows.Forms.ComboBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lblAddress = New System.Windows.Forms.Label()
        Me.ImlIcons = New System.Windows.Forms.PictureBox()
        Me.picAddress.SuspendLayout()
        CType(Me.ImlIcons, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'BrwWebBrowser
        '
        Me.BrwWebBrowser.Location = New System.Drawing.Point(4, 63)
        Me.BrwWebBrowser.Name = "BrwWebBrowser"
        Me.BrwWebBrowser.Size = New System.Drawing.Size(920, 457)
        Me.BrwWebBrowser.TabIndex = 5
        '
        'picAddress
        '
        Me.picAddress.BackColor = System.Drawing.SystemColors.Control
        Me.picAddress.Controls.Add(Me.CboAddress)
        Me.picAddress.Controls.Add(Me.Label1)
        Me.picAddress.Controls.Add(Me.lblAddress)
        Me.picAddress.Cursor = System.Windows.Forms.Cursors.Default
        Me.picAddress.Dock = System.Windows.Forms.DockStyle.Top
        Me.picAddress.ForeColor = System.Drawing.SystemColors.ControlText
        Me.picAddress.Location = New System.Drawing.Point(0, 0)
        Me.picAddress.Name = "picAddress"
        Me.picAddress.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.picAddress.Size = New System.Drawing.Size(936, 57)
        Me.picAddress.TabIndex = 3
        '
        'CboAddress
        '
        Me.CboAddress.BackColor = System.Drawing.SystemColors.Window
        Me.CboAddress.Cursor = System.Windows.Forms.Cursors.Default
        Me.CboAddress.ForeColor = System.Drawing.SystemColors.WindowText
        Me.CboAddress.Location = New System.Drawing.Point(4, 25)
        Me.CboAddress.Name = "CboAddress"
        Me.CboAddress.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.CboAddress.Size = New System.Drawing.Size(527, 21)
        Me.CboAddress.TabIndex = 2
        Me.CboAddress.Text = "https://treasury.un.org/operationalrates/OpRatesExport.php"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(550, 25)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(352, 27)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Select: All Operational Rate + All available OR Last 12 Month + XLS and GO"
        '
        'lblAddress
        '
        Me.lblAddress.BackColor = System.Drawing.SystemColors.Control
        Me.lblAddress.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblAddress.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblAddress.Location = New System.Drawing.Point(4, 5)
        Me.lblAddress.Name = "lblAddress"
        Me.lblAddress.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblAddress.Size = New System.Drawing.Size(257, 22)
        Me.lblAddress.TabIndex = 1
        Me.lblAddress.Tag = "&Indirizzo:"
        Me.lblAddress.Text = " Address"
        '
        'ImlIcons
        '
        Me.ImlIcons.BackColor = System.Drawing.SystemColors.Window
        Me.ImlIcons.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.ImlIcons.Cursor = System.Windows.Forms.Cursors.Default
        Me.ImlIcons.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ImlIcons.Location = New System.Drawing.Point(223, 194)
        Me.ImlIcons.Name = "ImlIcons"
        Me.ImlIcons.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ImlIcons.Size = New System.Drawing.Size(100, 40)
        Me.ImlIcons.TabIndex = 4
        Me.ImlIcons.TabStop = False
        '
        'FrmBrowserUn
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(936, 528)
        Me.Controls.Add(Me.BrwWebBrowser)
        Me.Controls.Add(Me.picAddress)
        Me.Controls.Add(Me.ImlIcons)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(255, 279)
        Me.Name = "FrmBrowserUn"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.picAddress.ResumeLayout(False)
        CType(Me.ImlIcons, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
#End Region 
End Class
