<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> Partial Class GestioneBustePagaLocoPagOneriLocali
		Inherits System.Windows.Forms.Form

		'Form overrides dispose to clean up the component list.
		<System.Diagnostics.DebuggerNonUserCode()> Protected Overrides Sub Dispose(ByVal Disposing As Boolean)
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
	Public WithEvents ComboLingua As System.Windows.Forms.ComboBox
	Public WithEvents DataPagamento As System.Windows.Forms.TextBox
	Public WithEvents Acconti As System.Windows.Forms.TextBox
	Public WithEvents DescrizionePagamento As System.Windows.Forms.TextBox
	Public WithEvents N_Pagamento As System.Windows.Forms.TextBox
	Public WithEvents Command7 As System.Windows.Forms.Button
	Public WithEvents Command2 As System.Windows.Forms.Button
	Public WithEvents DataCombo3 As System.Windows.Forms.ComboBox
	Public WithEvents ComboSede As System.Windows.Forms.ComboBox
	Public WithEvents ComboSedeAmm As System.Windows.Forms.ComboBox
	Public WithEvents DcProgetto As System.Windows.Forms.ComboBox
	Public WithEvents DCIrpef As System.Windows.Forms.ComboBox
	Public WithEvents DCBanca As System.Windows.Forms.ComboBox
	Public WithEvents Label14 As System.Windows.Forms.Label
	Public WithEvents Label8 As System.Windows.Forms.Label
	Public WithEvents Label7 As System.Windows.Forms.Label
	Public WithEvents Label5 As System.Windows.Forms.Label
	Public WithEvents Label26 As System.Windows.Forms.Label
	Public WithEvents Label38 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents Label6 As System.Windows.Forms.Label
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
	Public WithEvents DataGrid1 As System.Windows.Forms.DataGridView
	Public WithEvents Elenco As System.Data.DataTable = New System.Data.DataTable
	Public WithEvents Label36 As System.Windows.Forms.Label

	'NOTE: The following procedure is required by the Windows Form Designer
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.components = New System.ComponentModel.Container()
		Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GestioneBustePagaLocoPagOneriLocali))
		Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
		Me.ComboLingua = New System.Windows.Forms.ComboBox()
		Me.Frame2 = New System.Windows.Forms.GroupBox()
		Me.DataPagamento = New System.Windows.Forms.TextBox()
		Me.Acconti = New System.Windows.Forms.TextBox()
		Me.DescrizionePagamento = New System.Windows.Forms.TextBox()
		Me.N_Pagamento = New System.Windows.Forms.TextBox()
		Me.Command7 = New System.Windows.Forms.Button()
		Me.Command2 = New System.Windows.Forms.Button()
		Me.DataCombo3 = New System.Windows.Forms.ComboBox()
		Me.ComboSede = New System.Windows.Forms.ComboBox()
		Me.ComboSedeAmm = New System.Windows.Forms.ComboBox()
		Me.DcProgetto = New System.Windows.Forms.ComboBox()
		Me.DCIrpef = New System.Windows.Forms.ComboBox()
		Me.DCBanca = New System.Windows.Forms.ComboBox()
		Me.Label14 = New System.Windows.Forms.Label()
		Me.Label8 = New System.Windows.Forms.Label()
		Me.Label7 = New System.Windows.Forms.Label()
		Me.Label5 = New System.Windows.Forms.Label()
		Me.Label26 = New System.Windows.Forms.Label()
		Me.Label38 = New System.Windows.Forms.Label()
		Me.Label1 = New System.Windows.Forms.Label()
		Me.Label2 = New System.Windows.Forms.Label()
		Me.Label3 = New System.Windows.Forms.Label()
		Me.Label6 = New System.Windows.Forms.Label()
		Me.DataGrid1 = New System.Windows.Forms.DataGridView()
		Me.Label36 = New System.Windows.Forms.Label()
		Me.Frame2.SuspendLayout()
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
		Me.SuspendLayout()
		'
		'ComboLingua
		'
		Me.ComboLingua.BackColor = System.Drawing.SystemColors.Window
		Me.ComboLingua.Cursor = System.Windows.Forms.Cursors.Default
		Me.ComboLingua.ForeColor = System.Drawing.SystemColors.WindowText
		Me.ComboLingua.Location = New System.Drawing.Point(0, 3)
		Me.ComboLingua.Name = "ComboLingua"
		Me.ComboLingua.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.ComboLingua.Size = New System.Drawing.Size(52, 24)
		Me.ComboLingua.TabIndex = 24
		Me.ComboLingua.Text = "IT"
		'
		'Frame2
		'
		Me.Frame2.BackColor = System.Drawing.SystemColors.Control
		Me.Frame2.Controls.Add(Me.DataPagamento)
		Me.Frame2.Controls.Add(Me.Acconti)
		Me.Frame2.Controls.Add(Me.DescrizionePagamento)
		Me.Frame2.Controls.Add(Me.N_Pagamento)
		Me.Frame2.Controls.Add(Me.Command7)
		Me.Frame2.Controls.Add(Me.Command2)
		Me.Frame2.Controls.Add(Me.DataCombo3)
		Me.Frame2.Controls.Add(Me.ComboSede)
		Me.Frame2.Controls.Add(Me.ComboSedeAmm)
		Me.Frame2.Controls.Add(Me.DcProgetto)
		Me.Frame2.Controls.Add(Me.DCIrpef)
		Me.Frame2.Controls.Add(Me.DCBanca)
		Me.Frame2.Controls.Add(Me.Label14)
		Me.Frame2.Controls.Add(Me.Label8)
		Me.Frame2.Controls.Add(Me.Label7)
		Me.Frame2.Controls.Add(Me.Label5)
		Me.Frame2.Controls.Add(Me.Label26)
		Me.Frame2.Controls.Add(Me.Label38)
		Me.Frame2.Controls.Add(Me.Label1)
		Me.Frame2.Controls.Add(Me.Label2)
		Me.Frame2.Controls.Add(Me.Label3)
		Me.Frame2.Controls.Add(Me.Label6)
		Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Frame2.Location = New System.Drawing.Point(5, 40)
		Me.Frame2.Name = "Frame2"
		Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
		Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Frame2.Size = New System.Drawing.Size(1060, 172)
		Me.Frame2.TabIndex = 8
		Me.Frame2.TabStop = False
		'
		'DataPagamento
		'
		Me.DataPagamento.AcceptsReturn = True
		Me.DataPagamento.BackColor = System.Drawing.Color.White
		Me.DataPagamento.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.DataPagamento.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DataPagamento.Location = New System.Drawing.Point(600, 32)
		Me.DataPagamento.MaxLength = 0
		Me.DataPagamento.Name = "DataPagamento"
		Me.DataPagamento.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DataPagamento.Size = New System.Drawing.Size(102, 24)
		Me.DataPagamento.TabIndex = 7
		'
		'Acconti
		'
		Me.Acconti.AcceptsReturn = True
		Me.Acconti.BackColor = System.Drawing.SystemColors.Window
		Me.Acconti.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.Acconti.ForeColor = System.Drawing.SystemColors.WindowText
		Me.Acconti.Location = New System.Drawing.Point(440, 134)
		Me.Acconti.MaxLength = 0
		Me.Acconti.Name = "Acconti"
		Me.Acconti.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Acconti.Size = New System.Drawing.Size(102, 24)
		Me.Acconti.TabIndex = 6
		Me.Acconti.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'DescrizionePagamento
		'
		Me.DescrizionePagamento.AcceptsReturn = True
		Me.DescrizionePagamento.BackColor = System.Drawing.SystemColors.Window
		Me.DescrizionePagamento.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.DescrizionePagamento.ForeColor = System.Drawing.SystemColors.WindowText
		Me.DescrizionePagamento.Location = New System.Drawing.Point(110, 110)
		Me.DescrizionePagamento.MaxLength = 58
		Me.DescrizionePagamento.Name = "DescrizionePagamento"
		Me.DescrizionePagamento.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.DescrizionePagamento.Size = New System.Drawing.Size(430, 24)
		Me.DescrizionePagamento.TabIndex = 4
		'
		'N_Pagamento
		'
		Me.N_Pagamento.AcceptsReturn = True
		Me.N_Pagamento.BackColor = System.Drawing.Color.FromArgb(255, 255, 192)
		Me.N_Pagamento.Cursor = System.Windows.Forms.Cursors.IBeam
		Me.N_Pagamento.ForeColor = System.Drawing.SystemColors.WindowText
		Me.N_Pagamento.Location = New System.Drawing.Point(570, 134)
		Me.N_Pagamento.MaxLength = 0
		Me.N_Pagamento.Name = "N_Pagamento"
		Me.N_Pagamento.ReadOnly = True
		Me.N_Pagamento.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.N_Pagamento.Size = New System.Drawing.Size(122, 24)
		Me.N_Pagamento.TabIndex = 13
		Me.N_Pagamento.TabStop = False
		Me.N_Pagamento.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
		'
		'Command7
		'
		Me.Command7.BackColor = System.Drawing.SystemColors.Control
		Me.Command7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command7.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command7.Image = CType(resources.GetObject("Command7.Image"), System.Drawing.Image)
		Me.Command7.Location = New System.Drawing.Point(870, 87)
		Me.Command7.Name = "Command7"
		Me.Command7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command7.Size = New System.Drawing.Size(162, 72)
		Me.Command7.TabIndex = 11
		Me.Command7.TabStop = False
		Me.Command7.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command7.UseVisualStyleBackColor = False
		'
		'Command2
		'
		Me.Command2.BackColor = System.Drawing.SystemColors.Control
		Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
		Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
		Me.Command2.Location = New System.Drawing.Point(700, 87)
		Me.Command2.Name = "Command2"
		Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Command2.Size = New System.Drawing.Size(162, 72)
		Me.Command2.TabIndex = 10
		Me.Command2.TabStop = False
		Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
		Me.Command2.UseVisualStyleBackColor = False
		'
		'DataCombo3
		'
		Me.DataCombo3.Location = New System.Drawing.Point(260, 133)
		Me.DataCombo3.Name = "DataCombo3"
		Me.DataCombo3.FormattingEnabled = True
		Me.DataCombo3.Size = New System.Drawing.Size(102, 24)
		Me.DataCombo3.TabIndex = 5
		'
		'ComboSede
		'
		Me.ComboSede.Location = New System.Drawing.Point(600, 57)
		Me.ComboSede.Name = "ComboSede"
		Me.ComboSede.FormattingEnabled = True
		Me.ComboSede.Size = New System.Drawing.Size(192, 24)
		Me.ComboSede.TabIndex = 2
		'
		'ComboSedeAmm
		'
		Me.ComboSedeAmm.Location = New System.Drawing.Point(840, 57)
		Me.ComboSedeAmm.Name = "ComboSedeAmm"
		Me.ComboSedeAmm.FormattingEnabled = True
		Me.ComboSedeAmm.Size = New System.Drawing.Size(192, 24)
		Me.ComboSedeAmm.TabIndex = 3
		'
		'DcProgetto
		'
		Me.DcProgetto.Location = New System.Drawing.Point(110, 30)
		Me.DcProgetto.Name = "DcProgetto"
		Me.DcProgetto.FormattingEnabled = True
		Me.DcProgetto.Size = New System.Drawing.Size(432, 24)
		Me.DcProgetto.TabIndex = 0
		'
		'DCIrpef
		'
		Me.DCIrpef.Location = New System.Drawing.Point(110, 57)
		Me.DCIrpef.Name = "DCIrpef"
		Me.DCIrpef.FormattingEnabled = True
		Me.DCIrpef.Size = New System.Drawing.Size(432, 24)
		Me.DCIrpef.TabIndex = 1
		'
		'DCBanca
		'
		Me.DCBanca.Location = New System.Drawing.Point(110, 83)
		Me.DCBanca.Name = "DCBanca"
		Me.DCBanca.FormattingEnabled = True
		Me.DCBanca.Size = New System.Drawing.Size(432, 24)
		Me.DCBanca.TabIndex = 25
		'
		'Label14
		'
		Me.Label14.BackColor = System.Drawing.SystemColors.Control
		Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label14.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
		Me.Label14.Location = New System.Drawing.Point(180, 135)
		Me.Label14.Name = "Label14"
		Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label14.Size = New System.Drawing.Size(72, 22)
		Me.Label14.TabIndex = 23
		Me.Label14.Text = "Currency"
		'
		'Label8
		'
		Me.Label8.BackColor = System.Drawing.SystemColors.Control
		Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label8.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
		Me.Label8.Location = New System.Drawing.Point(10, 112)
		Me.Label8.Name = "Label8"
		Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label8.Size = New System.Drawing.Size(92, 22)
		Me.Label8.TabIndex = 22
		Me.Label8.Text = "Description"
		'
		'Label7
		'
		Me.Label7.BackColor = System.Drawing.SystemColors.Control
		Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label7.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
		Me.Label7.Location = New System.Drawing.Point(550, 33)
		Me.Label7.Name = "Label7"
		Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label7.Size = New System.Drawing.Size(42, 22)
		Me.Label7.TabIndex = 21
		Me.Label7.Text = "Date"
		'
		'Label5
		'
		Me.Label5.BackColor = System.Drawing.SystemColors.Control
		Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label5.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
		Me.Label5.Location = New System.Drawing.Point(10, 85)
		Me.Label5.Name = "Label5"
		Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label5.Size = New System.Drawing.Size(92, 22)
		Me.Label5.TabIndex = 20
		Me.Label5.Text = "From"
		'
		'Label26
		'
		Me.Label26.BackColor = System.Drawing.SystemColors.Control
		Me.Label26.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label26.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
		Me.Label26.Location = New System.Drawing.Point(370, 135)
		Me.Label26.Name = "Label26"
		Me.Label26.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label26.Size = New System.Drawing.Size(62, 22)
		Me.Label26.TabIndex = 19
		Me.Label26.Text = "Amount"
		'
		'Label38
		'
		Me.Label38.BackColor = System.Drawing.SystemColors.Control
		Me.Label38.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label38.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
		Me.Label38.Location = New System.Drawing.Point(10, 33)
		Me.Label38.Name = "Label38"
		Me.Label38.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label38.Size = New System.Drawing.Size(92, 22)
		Me.Label38.TabIndex = 18
		Me.Label38.Text = "Project"
		'
		'Label1
		'
		Me.Label1.BackColor = System.Drawing.SystemColors.Control
		Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label1.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
		Me.Label1.Location = New System.Drawing.Point(10, 59)
		Me.Label1.Name = "Label1"
		Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label1.Size = New System.Drawing.Size(92, 22)
		Me.Label1.TabIndex = 17
		Me.Label1.Text = "Payed "
		'
		'Label2
		'
		Me.Label2.BackColor = System.Drawing.SystemColors.Control
		Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label2.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
		Me.Label2.Location = New System.Drawing.Point(800, 59)
		Me.Label2.Name = "Label2"
		Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label2.Size = New System.Drawing.Size(52, 22)
		Me.Label2.TabIndex = 16
		Me.Label2.Text = "Field"
		'
		'Label3
		'
		Me.Label3.BackColor = System.Drawing.SystemColors.Control
		Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label3.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
		Me.Label3.Location = New System.Drawing.Point(550, 59)
		Me.Label3.Name = "Label3"
		Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label3.Size = New System.Drawing.Size(52, 22)
		Me.Label3.TabIndex = 15
		Me.Label3.Text = "Office"
		'
		'Label6
		'
		Me.Label6.BackColor = System.Drawing.SystemColors.Control
		Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label6.ForeColor = System.Drawing.Color.FromArgb(0, 0, 128)
		Me.Label6.Location = New System.Drawing.Point(570, 100)
		Me.Label6.Name = "Label6"
		Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label6.Size = New System.Drawing.Size(112, 32)
		Me.Label6.TabIndex = 14
		Me.Label6.Text = "Payment Record Nr."
		Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'DataGrid1
		'
		Me.DataGrid1.AllowUserToAddRows = False
		Me.DataGrid1.AllowUserToDeleteRows = False
		Me.DataGrid1.AllowUserToOrderColumns = True
		Me.DataGrid1.BackgroundColor = System.Drawing.Color.FromArgb(255, 255, 192)
		Me.DataGrid1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.Single
		Me.DataGrid1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
		Me.DataGrid1.Location = New System.Drawing.Point(4, 220)
		Me.DataGrid1.Margin = New System.Windows.Forms.Padding(4)
		Me.DataGrid1.Name = "DataGrid1"
		Me.DataGrid1.ReadOnly = True
		Me.DataGrid1.RowHeadersWidth = 20
		Me.DataGrid1.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(255, 255, 192)
		Me.DataGrid1.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
		Me.DataGrid1.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.LightGray
		Me.DataGrid1.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
		Me.DataGrid1.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.True
		Me.DataGrid1.RowTemplate.Height = 16
		Me.DataGrid1.RowTemplate.ReadOnly = True
		Me.DataGrid1.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.True
		Me.DataGrid1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
		Me.DataGrid1.ShowCellErrors = False
		Me.DataGrid1.ShowEditingIcon = False
		Me.DataGrid1.ShowRowErrors = False
		Me.DataGrid1.Size = New System.Drawing.Size(1060, 462)
		Me.DataGrid1.StandardTab = True
		Me.DataGrid1.TabIndex = 51
		Me.DataGrid1.TabStop = False
		Me.DataGrid1.VirtualMode = True
		'
		'Label36
		'
		Me.Label36.BackColor = System.Drawing.Color.FromArgb(128, 128, 255)
		Me.Label36.Cursor = System.Windows.Forms.Cursors.Default
		Me.Label36.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
		Me.Label36.ForeColor = System.Drawing.Color.White
		Me.Label36.Location = New System.Drawing.Point(-211, 0)
		Me.Label36.Name = "Label36"
		Me.Label36.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.Label36.Size = New System.Drawing.Size(1492, 32)
		Me.Label36.TabIndex = 9
		Me.Label36.Text = "Local Charges"
		Me.Label36.TextAlign = System.Drawing.ContentAlignment.TopCenter
		'
		'GestioneBustePagaLocoPagOneriLocali
		'
		Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
		Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
		Me.BackColor = System.Drawing.SystemColors.Control
		Me.ClientSize = New System.Drawing.Size(1069, 690)
		Me.Controls.Add(Me.ComboLingua)
		Me.Controls.Add(Me.Frame2)
		Me.Controls.Add(Me.DataGrid1)
		Me.Controls.Add(Me.Label36)
		Me.Cursor = System.Windows.Forms.Cursors.Default
		Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
		Me.Location = New System.Drawing.Point(5, 29)
		Me.MaximizeBox = False
		Me.Name = "GestioneBustePagaLocoPagOneriLocali"
		Me.RightToLeft = System.Windows.Forms.RightToLeft.No
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = """Prireno - Example Suite"""
		Me.Frame2.ResumeLayout(False)
		CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
		Me.ResumeLayout(False)
		Globali.InitializeDataGridView(DataGrid1)
	End Sub
End Class
