Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Data.SqlClient
Imports Microsoft.Win32
Imports System

Partial Friend Class NpwLogon
	Inherits System.Windows.Forms.Form
	Private components As System.ComponentModel.IContainer
	Public ToolTip1 As System.Windows.Forms.ToolTip
	Public CommonDialog1 As System.Windows.Forms.OpenFileDialog
	Public WithEvents Nome As System.Windows.Forms.TextBox
	Public WithEvents newDatabase As System.Windows.Forms.TextBox
	Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
	Public WithEvents DataGrid2 As System.Windows.Forms.DataGridView
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents nomeFileMdb As System.Windows.Forms.TextBox
	Public WithEvents nomeFileExe As System.Windows.Forms.TextBox
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents _lblStep3_1 As System.Windows.Forms.Label
	Public WithEvents _lblStep3_0 As System.Windows.Forms.Label
	Public WithEvents _lblStep3_6 As System.Windows.Forms.Label
	Public WithEvents lblVersion As System.Windows.Forms.Label
	Public WithEvents TXTServerLocale As System.Windows.Forms.TextBox
	Public WithEvents TxtUID As System.Windows.Forms.TextBox
	Public WithEvents TxtPWD As System.Windows.Forms.TextBox
	Public WithEvents _lblStep3_4 As System.Windows.Forms.Label
	Public WithEvents _lblStep3_2 As System.Windows.Forms.Label
	Public WithEvents _lblStep3_3 As System.Windows.Forms.Label
	Public WithEvents TXTServer As System.Windows.Forms.TextBox
	Public WithEvents lblStep3_5 As System.Windows.Forms.Label
	Public WithEvents Cbo_Drivers As System.Windows.Forms.TextBox
	Public WithEvents DcServer As System.Windows.Forms.ComboBox
	Public WithEvents Label3 As System.Windows.Forms.Label
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NpwLogon))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(components)
		Me.TXTServerLocale = New System.Windows.Forms.TextBox
		Me.TXTServer = New System.Windows.Forms.TextBox
		Me.nomeFileMdb = New System.Windows.Forms.TextBox
		Me.nomeFileExe = New System.Windows.Forms.TextBox
		Me.cmdCancel = New System.Windows.Forms.Button
		Me.cmdOK = New System.Windows.Forms.Button
		Me.Nome = New System.Windows.Forms.TextBox
		Me._lblStep3_1 = New System.Windows.Forms.Label
		Me._lblStep3_0 = New System.Windows.Forms.Label
		Me._lblStep3_6 = New System.Windows.Forms.Label
		Me.CommonDialog1 = New System.Windows.Forms.OpenFileDialog
		Me.lblVersion = New System.Windows.Forms.Label
		Me.newDatabase = New System.Windows.Forms.TextBox
		Me.DataGrid1 = New System.Windows.Forms.DataGridView
		Me.DataGrid2 = New System.Windows.Forms.DataGridView
		Me.Label1 = New System.Windows.Forms.Label
		Me.Label2 = New System.Windows.Forms.Label
		Me.TxtUID = New System.Windows.Forms.TextBox
		Me.TxtPWD = New System.Windows.Forms.TextBox
		Me._lblStep3_4 = New System.Windows.Forms.Label
		Me._lblStep3_2 = New System.Windows.Forms.Label
		Me._lblStep3_3 = New System.Windows.Forms.Label
		Me.lblStep3_5 = New System.Windows.Forms.Label
		Me.Cbo_Drivers = New System.Windows.Forms.TextBox
		Me.DcServer = New System.Windows.Forms.ComboBox
		Me.Label3 = New System.Windows.Forms.Label
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
		CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'TXTServerLocale
		'
		Me.TXTServerLocale.AcceptsReturn = True
		Me.TXTServerLocale.BackColor = System.Drawing.SystemColors.Info
		Me.TXTServerLocale.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TXTServerLocale.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TXTServerLocale.Location = New System.Drawing.Point(106, 70)
		Me.TXTServerLocale.MaxLength = 0
		Me.TXTServerLocale.Name = "TXTServerLocale"
		Me.TXTServerLocale.ReadOnly = True
		Me.TXTServerLocale.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TXTServerLocale.Size = New System.Drawing.Size(353, 20)
		Me.TXTServerLocale.TabIndex = 3
		Me.ToolTip1.SetToolTip(Me.TXTServerLocale, "Nome del Server - Consultare l'amministratore di rete e del Server SQL")
		'
		'TXTServer
		'
		Me.TXTServer.AcceptsReturn = True
		Me.TXTServer.BackColor = System.Drawing.SystemColors.Info
		Me.TXTServer.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TXTServer.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TXTServer.Location = New System.Drawing.Point(106, 24)
		Me.TXTServer.MaxLength = 0
		Me.TXTServer.Name = "TXTServer"
		Me.TXTServer.ReadOnly = True
		Me.TXTServer.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TXTServer.Size = New System.Drawing.Size(353, 20)
		Me.TXTServer.TabIndex = 0
		Me.ToolTip1.SetToolTip(Me.TXTServer, "Nome del Server - Consultare l'amministratore di rete e del Server SQL")
		'
		'nomeFileMdb
		'
		Me.nomeFileMdb.AcceptsReturn = True
		Me.nomeFileMdb.BackColor = System.Drawing.Color.Red
		Me.nomeFileMdb.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.nomeFileMdb.ForeColor = System.Drawing.SystemColors.WindowText
		Me.nomeFileMdb.Location = New System.Drawing.Point(448, 463)
		Me.nomeFileMdb.MaxLength = 0
		Me.nomeFileMdb.Name = "nomeFileMdb"
		Me.nomeFileMdb.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.nomeFileMdb.Size = New System.Drawing.Size(104, 20)
		Me.nomeFileMdb.TabIndex = 17
		Me.nomeFileMdb.Visible = False
		'
		'nomeFileExe
		'
		Me.nomeFileExe.AcceptsReturn = True
		Me.nomeFileExe.BackColor = System.Drawing.Color.Red
		Me.nomeFileExe.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.nomeFileExe.ForeColor = System.Drawing.SystemColors.WindowText
		Me.nomeFileExe.Location = New System.Drawing.Point(336, 464)
		Me.nomeFileExe.MaxLength = 0
		Me.nomeFileExe.Name = "nomeFileExe"
		Me.nomeFileExe.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.nomeFileExe.Size = New System.Drawing.Size(104, 20)
		Me.nomeFileExe.TabIndex = 14
		Me.nomeFileExe.Visible = False
		'
		'cmdCancel
		'
		Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
		Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdCancel.Image = CType(resources.GetObject("cmdCancel.Image"), System.Drawing.Image)
		Me.cmdCancel.Location = New System.Drawing.Point(484, 11)
		Me.cmdCancel.Name = "cmdCancel"
		Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdCancel.Size = New System.Drawing.Size(161, 57)
		Me.cmdCancel.TabIndex = 7
		Me.cmdCancel.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdCancel.UseVisualStyleBackColor = False
		'
		'cmdOK
		'
		Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
		Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
		Me.cmdOK.Enabled = False
		Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
		Me.cmdOK.Image = CType(resources.GetObject("cmdOK.Image"), System.Drawing.Image)
		Me.cmdOK.Location = New System.Drawing.Point(484, 77)
		Me.cmdOK.Name = "cmdOK"
		Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.cmdOK.Size = New System.Drawing.Size(161, 57)
		Me.cmdOK.TabIndex = 6
		Me.cmdOK.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.cmdOK.UseVisualStyleBackColor = False
		'
		'Nome
		'
		Me.Nome.AcceptsReturn = True
		Me.Nome.BackColor = System.Drawing.SystemColors.Window
		Me.Nome.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Nome.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Nome.Location = New System.Drawing.Point(106, 92)
		Me.Nome.MaxLength = 0
		Me.Nome.Name = "Nome"
		Me.Nome.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Nome.Size = New System.Drawing.Size(353, 20)
		Me.Nome.TabIndex = 4
		Me.Nome.Text = "Test"
		'
		'_lblStep3_1
		'
		Me._lblStep3_1.AutoSize = True
		Me._lblStep3_1.BackColor = System.Drawing.SystemColors.Control
		Me._lblStep3_1.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblStep3_1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblStep3_1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me._lblStep3_1.Location = New System.Drawing.Point(18, 94)
		Me._lblStep3_1.Name = "_lblStep3_1"
		Me._lblStep3_1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblStep3_1.Size = New System.Drawing.Size(88, 13)
		Me._lblStep3_1.TabIndex = 13
		Me._lblStep3_1.Text = "Nome Azienda"
		'
		'_lblStep3_0
		'
		Me._lblStep3_0.AutoSize = True
		Me._lblStep3_0.BackColor = System.Drawing.SystemColors.Control
		Me._lblStep3_0.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblStep3_0.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblStep3_0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me._lblStep3_0.Location = New System.Drawing.Point(18, 116)
		Me._lblStep3_0.Name = "_lblStep3_0"
		Me._lblStep3_0.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblStep3_0.Size = New System.Drawing.Size(99, 13)
		Me._lblStep3_0.TabIndex = 10
		Me._lblStep3_0.Text = "New DataBase :"
		'
		'_lblStep3_6
		'
		Me._lblStep3_6.AutoSize = True
		Me._lblStep3_6.BackColor = System.Drawing.SystemColors.Control
		Me._lblStep3_6.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblStep3_6.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblStep3_6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me._lblStep3_6.Location = New System.Drawing.Point(18, 28)
		Me._lblStep3_6.Name = "_lblStep3_6"
		Me._lblStep3_6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblStep3_6.Size = New System.Drawing.Size(48, 13)
		Me._lblStep3_6.TabIndex = 8
		Me._lblStep3_6.Text = "Server:"
		'
		'lblVersion
		'
		Me.lblVersion.AutoSize = True
		Me.lblVersion.BackColor = System.Drawing.SystemColors.Control
		Me.lblVersion.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblVersion.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblVersion.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblVersion.Location = New System.Drawing.Point(5, 468)
		Me.lblVersion.Name = "lblVersion"
		Me.lblVersion.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblVersion.Size = New System.Drawing.Size(115, 15)
		Me.lblVersion.TabIndex = 15
		Me.lblVersion.Text = "Versione 8.01.0001"
		'
		'newDatabase
		'
		Me.newDatabase.AcceptsReturn = True
		Me.newDatabase.BackColor = System.Drawing.SystemColors.Window
		Me.newDatabase.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.newDatabase.ForeColor = System.Drawing.SystemColors.WindowText
		Me.newDatabase.Location = New System.Drawing.Point(106, 114)
		Me.newDatabase.MaxLength = 0
		Me.newDatabase.Name = "newDatabase"
		Me.newDatabase.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.newDatabase.Size = New System.Drawing.Size(353, 20)
		Me.newDatabase.TabIndex = 5
		Me.newDatabase.Text = "Test"
		'
		'DataGrid1
		'
		Me.DataGrid1.AllowUserToAddRows = False
		Me.DataGrid1.AllowUserToDeleteRows = False
		Me.DataGrid1.AllowUserToOrderColumns = True
		Me.DataGrid1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.DataGrid1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.Single
		Me.DataGrid1.ColumnHeadersHeight = 29
		Me.DataGrid1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
		Me.DataGrid1.Location = New System.Drawing.Point(3, 155)
		Me.DataGrid1.Name = "DataGrid1"
		Me.DataGrid1.ReadOnly = True
		Me.DataGrid1.RowHeadersWidth = 51
		Me.DataGrid1.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.DataGrid1.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
		Me.DataGrid1.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.RoyalBlue
		Me.DataGrid1.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
		Me.DataGrid1.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DataGrid1.RowTemplate.Height = 18
		Me.DataGrid1.RowTemplate.ReadOnly = True
		Me.DataGrid1.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DataGrid1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
		Me.DataGrid1.ShowCellErrors = False
		Me.DataGrid1.ShowEditingIcon = False
		Me.DataGrid1.ShowRowErrors = False
		Me.DataGrid1.Size = New System.Drawing.Size(645, 153)
		Me.DataGrid1.StandardTab = True
		Me.DataGrid1.TabIndex = 19
		Me.DataGrid1.TabStop = False
		Me.DataGrid1.VirtualMode = True
		'
		'DataGrid2
		'
		Me.DataGrid2.AllowUserToAddRows = False
		Me.DataGrid2.AllowUserToDeleteRows = False
		Me.DataGrid2.AllowUserToOrderColumns = True
		Me.DataGrid2.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.DataGrid2.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.Single
		Me.DataGrid2.ColumnHeadersHeight = 29
		Me.DataGrid2.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
		Me.DataGrid2.Location = New System.Drawing.Point(3, 327)
		Me.DataGrid2.Name = "DataGrid2"
		Me.DataGrid2.ReadOnly = True
		Me.DataGrid2.RowHeadersWidth = 51
		Me.DataGrid2.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
		Me.DataGrid2.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
		Me.DataGrid2.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.RoyalBlue
		Me.DataGrid2.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
		Me.DataGrid2.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DataGrid2.RowTemplate.Height = 18
		Me.DataGrid2.RowTemplate.ReadOnly = True
		Me.DataGrid2.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
		Me.DataGrid2.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
		Me.DataGrid2.ShowCellErrors = False
		Me.DataGrid2.ShowEditingIcon = False
		Me.DataGrid2.ShowRowErrors = False
		Me.DataGrid2.Size = New System.Drawing.Size(645, 131)
		Me.DataGrid2.StandardTab = True
		Me.DataGrid2.TabIndex = 20
		Me.DataGrid2.TabStop = False
		Me.DataGrid2.VirtualMode = True
		'
		'Label1
		'
		Me.Label1.AutoSize = True
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label1.Location = New System.Drawing.Point(5, 139)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(44, 13)
		Me.Label1.TabIndex = 21
		Me.Label1.Text = "Server"
		'
		'Label2
		'
		Me.Label2.AutoSize = True
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label2.Location = New System.Drawing.Point(5, 311)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(39, 13)
		Me.Label2.TabIndex = 22
		Me.Label2.Text = "Client"
		'
		'TxtUID
		'
		Me.TxtUID.AcceptsReturn = True
		Me.TxtUID.BackColor = System.Drawing.SystemColors.Info
		Me.TxtUID.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TxtUID.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TxtUID.Location = New System.Drawing.Point(63, 486)
		Me.TxtUID.MaxLength = 0
		Me.TxtUID.Name = "TxtUID"
		Me.TxtUID.ReadOnly = True
		Me.TxtUID.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TxtUID.Size = New System.Drawing.Size(257, 20)
		Me.TxtUID.TabIndex = 24
		'
		'TxtPWD
		'
		Me.TxtPWD.AcceptsReturn = True
		Me.TxtPWD.BackColor = System.Drawing.SystemColors.Info
		Me.TxtPWD.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.TxtPWD.ForeColor = System.Drawing.SystemColors.WindowText
		Me.TxtPWD.Location = New System.Drawing.Point(384, 486)
		Me.TxtPWD.MaxLength = 0
		Me.TxtPWD.Name = "TxtPWD"
		Me.TxtPWD.ReadOnly = True
		Me.TxtPWD.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.TxtPWD.Size = New System.Drawing.Size(257, 20)
		Me.TxtPWD.TabIndex = 25
		'
		'_lblStep3_4
		'
		Me._lblStep3_4.AutoSize = True
		Me._lblStep3_4.BackColor = System.Drawing.SystemColors.Control
		Me._lblStep3_4.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblStep3_4.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me._lblStep3_4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me._lblStep3_4.Location = New System.Drawing.Point(18, 72)
		Me._lblStep3_4.Name = "_lblStep3_4"
		Me._lblStep3_4.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblStep3_4.Size = New System.Drawing.Size(90, 13)
		Me._lblStep3_4.TabIndex = 30
		Me._lblStep3_4.Text = "Istanza Locale"
		'
		'_lblStep3_2
		'
		Me._lblStep3_2.AutoSize = True
		Me._lblStep3_2.BackColor = System.Drawing.SystemColors.Control
		Me._lblStep3_2.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblStep3_2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me._lblStep3_2.Location = New System.Drawing.Point(5, 490)
		Me._lblStep3_2.Name = "_lblStep3_2"
		Me._lblStep3_2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblStep3_2.Size = New System.Drawing.Size(54, 13)
		Me._lblStep3_2.TabIndex = 26
		Me._lblStep3_2.Text = "ID utente:"
		'
		'_lblStep3_3
		'
		Me._lblStep3_3.AutoSize = True
		Me._lblStep3_3.BackColor = System.Drawing.SystemColors.Control
		Me._lblStep3_3.Cursor = System.Windows.Forms.Cursors.Default
		Me._lblStep3_3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me._lblStep3_3.Location = New System.Drawing.Point(324, 490)
		Me._lblStep3_3.Name = "_lblStep3_3"
		Me._lblStep3_3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me._lblStep3_3.Size = New System.Drawing.Size(56, 13)
		Me._lblStep3_3.TabIndex = 27
		Me._lblStep3_3.Text = "Password:"
		'
		'lblStep3_5
		'
		Me.lblStep3_5.AutoSize = True
		Me.lblStep3_5.BackColor = System.Drawing.SystemColors.Control
		Me.lblStep3_5.Cursor = System.Windows.Forms.Cursors.Default
		Me.lblStep3_5.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.lblStep3_5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.lblStep3_5.Location = New System.Drawing.Point(18, 6)
		Me.lblStep3_5.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
		Me.lblStep3_5.Name = "lblStep3_5"
		Me.lblStep3_5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.lblStep3_5.Size = New System.Drawing.Size(45, 13)
		Me.lblStep3_5.TabIndex = 32
		Me.lblStep3_5.Text = "Driver:"
		'
		'Cbo_Drivers
		'
		Me.Cbo_Drivers.AcceptsReturn = True
		Me.Cbo_Drivers.BackColor = System.Drawing.SystemColors.Info
		Me.Cbo_Drivers.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Cbo_Drivers.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Cbo_Drivers.Location = New System.Drawing.Point(106, 2)
		Me.Cbo_Drivers.MaxLength = 0
		Me.Cbo_Drivers.Name = "Cbo_Drivers"
		Me.Cbo_Drivers.ReadOnly = True
		Me.Cbo_Drivers.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Cbo_Drivers.Size = New System.Drawing.Size(257, 20)
		Me.Cbo_Drivers.TabIndex = 33
		Me.Cbo_Drivers.Text = "SQL Server"
		'
		'DcServer
		'
		Me.DcServer.BackColor = System.Drawing.SystemColors.Window
		Me.DcServer.Cursor = System.Windows.Forms.Cursors.Default
		Me.DcServer.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DcServer.Location = New System.Drawing.Point(106, 47)
		Me.DcServer.Name = "DcServer"
		Me.DcServer.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DcServer.Size = New System.Drawing.Size(353, 21)
		Me.DcServer.Sorted = True
		Me.DcServer.TabIndex = 34
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
		Me.Label3.Location = New System.Drawing.Point(210, 139)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(351, 13)
		Me.Label3.TabIndex = 35
		Me.Label3.Text = "In attesa che venga scelto il DB.................."
		'
		'NpwLogon
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.CancelButton = Me.cmdCancel
		Me.ClientSize = New System.Drawing.Size(655, 482)
		Me.ControlBox = False
		Me.Controls.Add(Me.Label3)
		Me.Controls.Add(Me.DcServer)
		Me.Controls.Add(Me.Cbo_Drivers)
		Me.Controls.Add(Me.lblStep3_5)
		Me.Controls.Add(Me.TXTServer)
		Me.Controls.Add(Me.TXTServerLocale)
		Me.Controls.Add(Me.TxtUID)
		Me.Controls.Add(Me.TxtPWD)
		Me.Controls.Add(Me._lblStep3_4)
		Me.Controls.Add(Me._lblStep3_2)
		Me.Controls.Add(Me._lblStep3_3)
		Me.Controls.Add(Me.Label2)
		Me.Controls.Add(Me.Label1)
		Me.Controls.Add(Me.DataGrid2)
		Me.Controls.Add(Me.DataGrid1)
		Me.Controls.Add(Me.newDatabase)
		Me.Controls.Add(Me.Nome)
		Me.Controls.Add(Me._lblStep3_0)
		Me.Controls.Add(Me.nomeFileMdb)
		Me.Controls.Add(Me._lblStep3_1)
		Me.Controls.Add(Me.nomeFileExe)
		Me.Controls.Add(Me.cmdCancel)
		Me.Controls.Add(Me.cmdOK)
		Me.Controls.Add(Me._lblStep3_6)
		Me.Controls.Add(Me.lblVersion)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(190, 114)
		Me.MaximizeBox = False
		Me.MinimizeBox = False
		Me.Name = "NpwLogon"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Creazione DataBase per NPW"
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
		CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Me.PerformLayout()

	End Sub
#End Region 
End Class
