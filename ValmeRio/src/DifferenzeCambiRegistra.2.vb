Partial Friend Class DifferenzeCambiRegistra
    Inherits System.Windows.Forms.Form
#Region " Codice generato da Progettazione Windows Form "

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DifferenzeCambiRegistra))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Descrizione = New System.Windows.Forms.TextBox()
        Me.Command3 = New System.Windows.Forms.Button()
        Me.VDiffCambio = New System.Windows.Forms.TextBox()
        Me.Text4 = New System.Windows.Forms.TextBox()
        Me.SCambioP = New System.Windows.Forms.TextBox()
        Me.SCambioA = New System.Windows.Forms.TextBox()
        Me.DCCommand2 = New System.Windows.Forms.Button()
        Me.VFdoRischiCambioP = New System.Windows.Forms.TextBox()
        Me.VFdoRischiCambioA = New System.Windows.Forms.TextBox()
        Me.DCCommand6 = New System.Windows.Forms.Button()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label111 = New System.Windows.Forms.Label()
        Me.DataTransazione = New System.Windows.Forms.TextBox()
        Me.DataInizio = New System.Windows.Forms.TextBox()
        Me.DataFine = New System.Windows.Forms.TextBox()
        Me.DataGrid1 = New System.Windows.Forms.DataGridView()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.DcProgettoL = New System.Windows.Forms.ComboBox()
        Me.DataValute = New System.Windows.Forms.ComboBox()
        Me.DataBItem = New System.Windows.Forms.ComboBox()
        Me.DCSede = New System.Windows.Forms.ComboBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label112 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label110 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.CommonDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.contoFdoRischiCambioP = New System.Windows.Forms.TextBox()
        Me.contoFdoRischiCambioA = New System.Windows.Forms.TextBox()
        Me.DCButton2 = New System.Windows.Forms.Button()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.DGADCBItem = New System.Windows.Forms.ComboBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.DGAButton1 = New System.Windows.Forms.Button()
        Me.DGADataGrid1 = New System.Windows.Forms.DataGridView()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.DGACheck4 = New System.Windows.Forms.CheckBox()
        Me.DGACommand9 = New System.Windows.Forms.Button()
        Me.DGACommand3 = New System.Windows.Forms.Button()
        Me.DGACommand8 = New System.Windows.Forms.Button()
        Me.DGADescrizione = New System.Windows.Forms.TextBox()
        Me.DGAsaldoProgetti = New System.Windows.Forms.TextBox()
        Me.DGANr_Record = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Option4 = New System.Windows.Forms.RadioButton()
        Me.DCCommand1 = New System.Windows.Forms.Button()
        Me.Option1 = New System.Windows.Forms.RadioButton()
        Me.DCDataGrid1 = New System.Windows.Forms.DataGridView()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.DGADataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DCDataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Descrizione
        '
        Me.Descrizione.AcceptsReturn = True
        Me.Descrizione.BackColor = System.Drawing.Color.White
        Me.Descrizione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Descrizione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Descrizione.Location = New System.Drawing.Point(547, 77)
        Me.Descrizione.Margin = New System.Windows.Forms.Padding(4)
        Me.Descrizione.MaxLength = 60
        Me.Descrizione.Name = "Descrizione"
        Me.Descrizione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Descrizione.Size = New System.Drawing.Size(345, 20)
        Me.Descrizione.TabIndex = 7
        Me.Descrizione.TabStop = False
        Me.Descrizione.Text = "Exchange Difference EOP"
        '
        'Command3
        '
        Me.Command3.BackColor = System.Drawing.SystemColors.Control
        Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command3.Image = CType(resources.GetObject("Command3.Image"), System.Drawing.Image)
        Me.Command3.Location = New System.Drawing.Point(1213, 36)
        Me.Command3.Margin = New System.Windows.Forms.Padding(4)
        Me.Command3.Name = "Command3"
        Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command3.Size = New System.Drawing.Size(108, 85)
        Me.Command3.TabIndex = 32
        Me.Command3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command3.UseVisualStyleBackColor = False
        '
        'VDiffCambio
        '
        Me.VDiffCambio.AcceptsReturn = True
        Me.VDiffCambio.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.VDiffCambio.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.VDiffCambio.ForeColor = System.Drawing.SystemColors.WindowText
        Me.VDiffCambio.Location = New System.Drawing.Point(500, 47)
        Me.VDiffCambio.Margin = New System.Windows.Forms.Padding(4)
        Me.VDiffCambio.MaxLength = 0
        Me.VDiffCambio.Name = "VDiffCambio"
        Me.VDiffCambio.ReadOnly = True
        Me.VDiffCambio.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.VDiffCambio.Size = New System.Drawing.Size(117, 20)
        Me.VDiffCambio.TabIndex = 29
        Me.VDiffCambio.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Text4
        '
        Me.Text4.AcceptsReturn = True
        Me.Text4.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Text4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Text4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Text4.Location = New System.Drawing.Point(202, 7)
        Me.Text4.Margin = New System.Windows.Forms.Padding(4)
        Me.Text4.MaxLength = 0
        Me.Text4.Name = "Text4"
        Me.Text4.ReadOnly = True
        Me.Text4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text4.Size = New System.Drawing.Size(117, 20)
        Me.Text4.TabIndex = 28
        Me.Text4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'SCambioP
        '
        Me.SCambioP.AcceptsReturn = True
        Me.SCambioP.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.SCambioP.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SCambioP.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SCambioP.Location = New System.Drawing.Point(500, 7)
        Me.SCambioP.Margin = New System.Windows.Forms.Padding(4)
        Me.SCambioP.MaxLength = 0
        Me.SCambioP.Name = "SCambioP"
        Me.SCambioP.ReadOnly = True
        Me.SCambioP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SCambioP.Size = New System.Drawing.Size(117, 20)
        Me.SCambioP.TabIndex = 25
        Me.SCambioP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'SCambioA
        '
        Me.SCambioA.AcceptsReturn = True
        Me.SCambioA.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.SCambioA.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.SCambioA.ForeColor = System.Drawing.SystemColors.WindowText
        Me.SCambioA.Location = New System.Drawing.Point(500, 27)
        Me.SCambioA.Margin = New System.Windows.Forms.Padding(4)
        Me.SCambioA.MaxLength = 0
        Me.SCambioA.Name = "SCambioA"
        Me.SCambioA.ReadOnly = True
        Me.SCambioA.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.SCambioA.Size = New System.Drawing.Size(117, 20)
        Me.SCambioA.TabIndex = 24
        Me.SCambioA.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DCCommand2
        '
        Me.DCCommand2.BackColor = System.Drawing.SystemColors.Control
        Me.DCCommand2.Cursor = System.Windows.Forms.Cursors.Default
        Me.DCCommand2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DCCommand2.Image = CType(resources.GetObject("DCCommand2.Image"), System.Drawing.Image)
        Me.DCCommand2.Location = New System.Drawing.Point(877, 4)
        Me.DCCommand2.Margin = New System.Windows.Forms.Padding(4)
        Me.DCCommand2.Name = "DCCommand2"
        Me.DCCommand2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DCCommand2.Size = New System.Drawing.Size(140, 62)
        Me.DCCommand2.TabIndex = 23
        Me.DCCommand2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.DCCommand2.UseVisualStyleBackColor = False
        '
        'VFdoRischiCambioP
        '
        Me.VFdoRischiCambioP.AcceptsReturn = True
        Me.VFdoRischiCambioP.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.VFdoRischiCambioP.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.VFdoRischiCambioP.ForeColor = System.Drawing.SystemColors.WindowText
        Me.VFdoRischiCambioP.Location = New System.Drawing.Point(202, 27)
        Me.VFdoRischiCambioP.Margin = New System.Windows.Forms.Padding(4)
        Me.VFdoRischiCambioP.MaxLength = 0
        Me.VFdoRischiCambioP.Name = "VFdoRischiCambioP"
        Me.VFdoRischiCambioP.ReadOnly = True
        Me.VFdoRischiCambioP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.VFdoRischiCambioP.Size = New System.Drawing.Size(117, 20)
        Me.VFdoRischiCambioP.TabIndex = 22
        Me.VFdoRischiCambioP.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'VFdoRischiCambioA
        '
        Me.VFdoRischiCambioA.AcceptsReturn = True
        Me.VFdoRischiCambioA.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.VFdoRischiCambioA.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.VFdoRischiCambioA.ForeColor = System.Drawing.SystemColors.WindowText
        Me.VFdoRischiCambioA.Location = New System.Drawing.Point(202, 47)
        Me.VFdoRischiCambioA.Margin = New System.Windows.Forms.Padding(4)
        Me.VFdoRischiCambioA.MaxLength = 0
        Me.VFdoRischiCambioA.Name = "VFdoRischiCambioA"
        Me.VFdoRischiCambioA.ReadOnly = True
        Me.VFdoRischiCambioA.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.VFdoRischiCambioA.Size = New System.Drawing.Size(117, 20)
        Me.VFdoRischiCambioA.TabIndex = 21
        Me.VFdoRischiCambioA.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DCCommand6
        '
        Me.DCCommand6.BackColor = System.Drawing.SystemColors.Control
        Me.DCCommand6.Cursor = System.Windows.Forms.Cursors.Default
        Me.DCCommand6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DCCommand6.Image = CType(resources.GetObject("DCCommand6.Image"), System.Drawing.Image)
        Me.DCCommand6.Location = New System.Drawing.Point(1024, 5)
        Me.DCCommand6.Margin = New System.Windows.Forms.Padding(4)
        Me.DCCommand6.Name = "DCCommand6"
        Me.DCCommand6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DCCommand6.Size = New System.Drawing.Size(140, 60)
        Me.DCCommand6.TabIndex = 18
        Me.DCCommand6.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.DCCommand6.UseVisualStyleBackColor = False
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(16, 10)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(181, 15)
        Me.Label3.TabIndex = 40
        Me.Label3.Text = "Total selected exchange diff."
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(319, 50)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(181, 15)
        Me.Label5.TabIndex = 39
        Me.Label5.Text = "Exch Diff. Entered"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(16, 30)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(181, 15)
        Me.Label6.TabIndex = 38
        Me.Label6.Text = "Fund For Change Diff Risk"
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(319, 10)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(181, 15)
        Me.Label9.TabIndex = 35
        Me.Label9.Text = "Entered losses from exchange diff."
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(319, 30)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(181, 15)
        Me.Label10.TabIndex = 34
        Me.Label10.Text = "Entered incomes from exchange diff."
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label111
        '
        Me.Label111.BackColor = System.Drawing.SystemColors.Control
        Me.Label111.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label111.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label111.Location = New System.Drawing.Point(16, 50)
        Me.Label111.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label111.Name = "Label111"
        Me.Label111.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label111.Size = New System.Drawing.Size(181, 15)
        Me.Label111.TabIndex = 33
        Me.Label111.Text = "Differences Not Realised"
        '
        'DataTransazione
        '
        Me.DataTransazione.AcceptsReturn = True
        Me.DataTransazione.BackColor = System.Drawing.Color.White
        Me.DataTransazione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataTransazione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataTransazione.Location = New System.Drawing.Point(547, 30)
        Me.DataTransazione.Margin = New System.Windows.Forms.Padding(4)
        Me.DataTransazione.MaxLength = 0
        Me.DataTransazione.Name = "DataTransazione"
        Me.DataTransazione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataTransazione.Size = New System.Drawing.Size(96, 20)
        Me.DataTransazione.TabIndex = 2
        Me.DataTransazione.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DataInizio
        '
        Me.DataInizio.AcceptsReturn = True
        Me.DataInizio.BackColor = System.Drawing.Color.White
        Me.DataInizio.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataInizio.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataInizio.Location = New System.Drawing.Point(117, 30)
        Me.DataInizio.Margin = New System.Windows.Forms.Padding(4)
        Me.DataInizio.MaxLength = 0
        Me.DataInizio.Name = "DataInizio"
        Me.DataInizio.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataInizio.Size = New System.Drawing.Size(80, 20)
        Me.DataInizio.TabIndex = 0
        Me.DataInizio.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'DataFine
        '
        Me.DataFine.AcceptsReturn = True
        Me.DataFine.BackColor = System.Drawing.Color.White
        Me.DataFine.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataFine.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataFine.Location = New System.Drawing.Point(309, 30)
        Me.DataFine.Margin = New System.Windows.Forms.Padding(4)
        Me.DataFine.MaxLength = 0
        Me.DataFine.Name = "DataFine"
        Me.DataFine.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataFine.Size = New System.Drawing.Size(80, 20)
        Me.DataFine.TabIndex = 1
        Me.DataFine.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'DataGrid1
        '
        Me.DataGrid1.AllowUserToAddRows = False
        Me.DataGrid1.AllowUserToDeleteRows = False
        Me.DataGrid1.AllowUserToOrderColumns = True
        Me.DataGrid1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGrid1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DataGrid1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGrid1.Location = New System.Drawing.Point(9, 73)
        Me.DataGrid1.Margin = New System.Windows.Forms.Padding(4)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.ReadOnly = True
        Me.DataGrid1.RowHeadersWidth = 20
        Me.DataGrid1.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGrid1.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.DataGrid1.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.LightGray
        Me.DataGrid1.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGrid1.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid1.RowTemplate.Height = 18
        Me.DataGrid1.RowTemplate.ReadOnly = True
        Me.DataGrid1.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGrid1.ShowCellErrors = False
        Me.DataGrid1.ShowEditingIcon = False
        Me.DataGrid1.ShowRowErrors = False
        Me.DataGrid1.Size = New System.Drawing.Size(1303, 381)
        Me.DataGrid1.StandardTab = True
        Me.DataGrid1.TabIndex = 7
        Me.DataGrid1.TabStop = False
        Me.DataGrid1.VirtualMode = True
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(-4, 129)
        Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(4)
        Me.ProgressBar1.Maximum = 10000
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(1329, 9)
        Me.ProgressBar1.TabIndex = 10
        '
        'DcProgettoL
        '
        Me.DcProgettoL.FormattingEnabled = True
        Me.DcProgettoL.Location = New System.Drawing.Point(117, 53)
        Me.DcProgettoL.Margin = New System.Windows.Forms.Padding(4)
        Me.DcProgettoL.Name = "DcProgettoL"
        Me.DcProgettoL.Size = New System.Drawing.Size(321, 21)
        Me.DcProgettoL.TabIndex = 3
        '
        'DataValute
        '
        Me.DataValute.FormattingEnabled = True
        Me.DataValute.Location = New System.Drawing.Point(795, 53)
        Me.DataValute.Margin = New System.Windows.Forms.Padding(4)
        Me.DataValute.Name = "DataValute"
        Me.DataValute.Size = New System.Drawing.Size(73, 21)
        Me.DataValute.TabIndex = 5
        '
        'DataBItem
        '
        Me.DataBItem.FormattingEnabled = True
        Me.DataBItem.Location = New System.Drawing.Point(117, 77)
        Me.DataBItem.Margin = New System.Windows.Forms.Padding(4)
        Me.DataBItem.Name = "DataBItem"
        Me.DataBItem.Size = New System.Drawing.Size(321, 21)
        Me.DataBItem.TabIndex = 6
        '
        'DCSede
        '
        Me.DCSede.FormattingEnabled = True
        Me.DCSede.Location = New System.Drawing.Point(547, 53)
        Me.DCSede.Margin = New System.Windows.Forms.Padding(4)
        Me.DCSede.Name = "DCSede"
        Me.DCSede.Size = New System.Drawing.Size(153, 21)
        Me.DCSede.TabIndex = 4
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label16.Location = New System.Drawing.Point(436, 80)
        Me.Label16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label16.Size = New System.Drawing.Size(108, 15)
        Me.Label16.TabIndex = 45
        Me.Label16.Text = "Description"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.SystemColors.Control
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label15.Location = New System.Drawing.Point(463, 56)
        Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(71, 15)
        Me.Label15.TabIndex = 43
        Me.Label15.Text = "Branch"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label112
        '
        Me.Label112.BackColor = System.Drawing.SystemColors.Control
        Me.Label112.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label112.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label112.Location = New System.Drawing.Point(6, 80)
        Me.Label112.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label112.Name = "Label112"
        Me.Label112.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label112.Size = New System.Drawing.Size(65, 15)
        Me.Label112.TabIndex = 16
        Me.Label112.Text = "Budget Item"
        Me.Label112.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.SystemColors.Control
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label14.Location = New System.Drawing.Point(708, 56)
        Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(55, 15)
        Me.Label14.TabIndex = 15
        Me.Label14.Text = "Currency"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(6, 56)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(87, 15)
        Me.Label13.TabIndex = 14
        Me.Label13.Text = "Project"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label12.Location = New System.Drawing.Point(436, 33)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(107, 15)
        Me.Label12.TabIndex = 13
        Me.Label12.Text = "Record Date"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label110
        '
        Me.Label110.BackColor = System.Drawing.SystemColors.Control
        Me.Label110.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label110.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label110.Location = New System.Drawing.Point(6, 33)
        Me.Label110.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label110.Name = "Label110"
        Me.Label110.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label110.Size = New System.Drawing.Size(97, 15)
        Me.Label110.TabIndex = 9
        Me.Label110.Text = "Start Date"
        Me.Label110.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(223, 33)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(87, 15)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "End date"
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.ForeColor = System.Drawing.Color.White
        Me.Label21.Location = New System.Drawing.Point(-29, 0)
        Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(1372, 26)
        Me.Label21.TabIndex = 6
        Me.Label21.Text = "Exchange differences"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'CommonDialog1
        '
        Me.CommonDialog1.FileName = "OpenFileDialog1"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Location = New System.Drawing.Point(-4, 145)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(1329, 469)
        Me.TabControl1.TabIndex = 11
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.contoFdoRischiCambioP)
        Me.TabPage2.Controls.Add(Me.contoFdoRischiCambioA)
        Me.TabPage2.Controls.Add(Me.DCButton2)
        Me.TabPage2.Controls.Add(Me.VDiffCambio)
        Me.TabPage2.Controls.Add(Me.Text4)
        Me.TabPage2.Controls.Add(Me.SCambioP)
        Me.TabPage2.Controls.Add(Me.Label111)
        Me.TabPage2.Controls.Add(Me.SCambioA)
        Me.TabPage2.Controls.Add(Me.Label10)
        Me.TabPage2.Controls.Add(Me.DCCommand2)
        Me.TabPage2.Controls.Add(Me.Label9)
        Me.TabPage2.Controls.Add(Me.VFdoRischiCambioP)
        Me.TabPage2.Controls.Add(Me.Label6)
        Me.TabPage2.Controls.Add(Me.VFdoRischiCambioA)
        Me.TabPage2.Controls.Add(Me.Label5)
        Me.TabPage2.Controls.Add(Me.DCCommand6)
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Controls.Add(Me.DataGrid1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(1321, 443)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Record Exchange Differences"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'contoFdoRischiCambioP
        '
        Me.contoFdoRischiCambioP.AcceptsReturn = True
        Me.contoFdoRischiCambioP.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.contoFdoRischiCambioP.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.contoFdoRischiCambioP.ForeColor = System.Drawing.SystemColors.WindowText
        Me.contoFdoRischiCambioP.Location = New System.Drawing.Point(625, 30)
        Me.contoFdoRischiCambioP.Margin = New System.Windows.Forms.Padding(4)
        Me.contoFdoRischiCambioP.MaxLength = 0
        Me.contoFdoRischiCambioP.Name = "contoFdoRischiCambioP"
        Me.contoFdoRischiCambioP.ReadOnly = True
        Me.contoFdoRischiCambioP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.contoFdoRischiCambioP.Size = New System.Drawing.Size(243, 20)
        Me.contoFdoRischiCambioP.TabIndex = 71
        '
        'contoFdoRischiCambioA
        '
        Me.contoFdoRischiCambioA.AcceptsReturn = True
        Me.contoFdoRischiCambioA.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.contoFdoRischiCambioA.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.contoFdoRischiCambioA.ForeColor = System.Drawing.SystemColors.WindowText
        Me.contoFdoRischiCambioA.Location = New System.Drawing.Point(625, 8)
        Me.contoFdoRischiCambioA.Margin = New System.Windows.Forms.Padding(4)
        Me.contoFdoRischiCambioA.MaxLength = 0
        Me.contoFdoRischiCambioA.Name = "contoFdoRischiCambioA"
        Me.contoFdoRischiCambioA.ReadOnly = True
        Me.contoFdoRischiCambioA.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.contoFdoRischiCambioA.Size = New System.Drawing.Size(243, 20)
        Me.contoFdoRischiCambioA.TabIndex = 70
        '
        'DCButton2
        '
        Me.DCButton2.BackColor = System.Drawing.SystemColors.Control
        Me.DCButton2.Cursor = System.Windows.Forms.Cursors.Default
        Me.DCButton2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DCButton2.Image = CType(resources.GetObject("DCButton2.Image"), System.Drawing.Image)
        Me.DCButton2.Location = New System.Drawing.Point(1171, 5)
        Me.DCButton2.Name = "DCButton2"
        Me.DCButton2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DCButton2.Size = New System.Drawing.Size(140, 60)
        Me.DCButton2.TabIndex = 69
        Me.DCButton2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.DCButton2.UseVisualStyleBackColor = False
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.DGADCBItem)
        Me.TabPage1.Controls.Add(Me.Label8)
        Me.TabPage1.Controls.Add(Me.DGAButton1)
        Me.TabPage1.Controls.Add(Me.DGADataGrid1)
        Me.TabPage1.Controls.Add(Me.Label27)
        Me.TabPage1.Controls.Add(Me.DGACheck4)
        Me.TabPage1.Controls.Add(Me.DGACommand9)
        Me.TabPage1.Controls.Add(Me.DGACommand3)
        Me.TabPage1.Controls.Add(Me.DGACommand8)
        Me.TabPage1.Controls.Add(Me.DGADescrizione)
        Me.TabPage1.Controls.Add(Me.DGAsaldoProgetti)
        Me.TabPage1.Controls.Add(Me.DGANr_Record)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(1321, 443)
        Me.TabPage1.TabIndex = 3
        Me.TabPage1.Text = "Roundings and small differences from exchange "
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'DGADCBItem
        '
        Me.DGADCBItem.FormattingEnabled = True
        Me.DGADCBItem.Location = New System.Drawing.Point(127, 10)
        Me.DGADCBItem.Name = "DGADCBItem"
        Me.DGADCBItem.Size = New System.Drawing.Size(417, 21)
        Me.DGADCBItem.TabIndex = 8
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(16, 13)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(105, 15)
        Me.Label8.TabIndex = 48
        Me.Label8.Text = "C/A Rounding"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DGAButton1
        '
        Me.DGAButton1.BackColor = System.Drawing.SystemColors.Control
        Me.DGAButton1.Cursor = System.Windows.Forms.Cursors.Default
        Me.DGAButton1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DGAButton1.Image = CType(resources.GetObject("DGAButton1.Image"), System.Drawing.Image)
        Me.DGAButton1.Location = New System.Drawing.Point(927, 8)
        Me.DGAButton1.Margin = New System.Windows.Forms.Padding(4)
        Me.DGAButton1.Name = "DGAButton1"
        Me.DGAButton1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DGAButton1.Size = New System.Drawing.Size(97, 49)
        Me.DGAButton1.TabIndex = 74
        Me.DGAButton1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.DGAButton1.UseVisualStyleBackColor = False
        '
        'DGADataGrid1
        '
        Me.DGADataGrid1.AllowUserToAddRows = False
        Me.DGADataGrid1.AllowUserToDeleteRows = False
        Me.DGADataGrid1.AllowUserToOrderColumns = True
        Me.DGADataGrid1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DGADataGrid1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DGADataGrid1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DGADataGrid1.Location = New System.Drawing.Point(9, 64)
        Me.DGADataGrid1.Name = "DGADataGrid1"
        Me.DGADataGrid1.ReadOnly = True
        Me.DGADataGrid1.RowHeadersWidth = 20
        Me.DGADataGrid1.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DGADataGrid1.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.DGADataGrid1.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.LightGray
        Me.DGADataGrid1.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.DGADataGrid1.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGADataGrid1.RowTemplate.Height = 18
        Me.DGADataGrid1.RowTemplate.ReadOnly = True
        Me.DGADataGrid1.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DGADataGrid1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DGADataGrid1.ShowCellErrors = False
        Me.DGADataGrid1.ShowEditingIcon = False
        Me.DGADataGrid1.ShowRowErrors = False
        Me.DGADataGrid1.Size = New System.Drawing.Size(1305, 391)
        Me.DGADataGrid1.StandardTab = True
        Me.DGADataGrid1.TabIndex = 73
        Me.DGADataGrid1.TabStop = False
        Me.DGADataGrid1.VirtualMode = True
        '
        'Label27
        '
        Me.Label27.BackColor = System.Drawing.SystemColors.Control
        Me.Label27.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label27.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label27.Location = New System.Drawing.Point(424, 40)
        Me.Label27.Name = "Label27"
        Me.Label27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label27.Size = New System.Drawing.Size(110, 15)
        Me.Label27.TabIndex = 72
        Me.Label27.Text = "Exchange differences"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DGACheck4
        '
        Me.DGACheck4.BackColor = System.Drawing.SystemColors.Control
        Me.DGACheck4.Cursor = System.Windows.Forms.Cursors.Default
        Me.DGACheck4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DGACheck4.Location = New System.Drawing.Point(535, 42)
        Me.DGACheck4.Name = "DGACheck4"
        Me.DGACheck4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DGACheck4.Size = New System.Drawing.Size(14, 15)
        Me.DGACheck4.TabIndex = 71
        Me.DGACheck4.UseVisualStyleBackColor = False
        '
        'DGACommand9
        '
        Me.DGACommand9.BackColor = System.Drawing.SystemColors.Control
        Me.DGACommand9.Cursor = System.Windows.Forms.Cursors.Default
        Me.DGACommand9.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DGACommand9.Image = CType(resources.GetObject("DGACommand9.Image"), System.Drawing.Image)
        Me.DGACommand9.Location = New System.Drawing.Point(1024, 8)
        Me.DGACommand9.Name = "DGACommand9"
        Me.DGACommand9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DGACommand9.Size = New System.Drawing.Size(97, 49)
        Me.DGACommand9.TabIndex = 70
        Me.DGACommand9.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.DGACommand9.UseVisualStyleBackColor = False
        '
        'DGACommand3
        '
        Me.DGACommand3.BackColor = System.Drawing.SystemColors.Control
        Me.DGACommand3.Cursor = System.Windows.Forms.Cursors.Default
        Me.DGACommand3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DGACommand3.Image = CType(resources.GetObject("DGACommand3.Image"), System.Drawing.Image)
        Me.DGACommand3.Location = New System.Drawing.Point(1121, 8)
        Me.DGACommand3.Name = "DGACommand3"
        Me.DGACommand3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DGACommand3.Size = New System.Drawing.Size(97, 49)
        Me.DGACommand3.TabIndex = 69
        Me.DGACommand3.TabStop = False
        Me.DGACommand3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.DGACommand3.UseVisualStyleBackColor = False
        '
        'DGACommand8
        '
        Me.DGACommand8.BackColor = System.Drawing.SystemColors.Control
        Me.DGACommand8.Cursor = System.Windows.Forms.Cursors.Default
        Me.DGACommand8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DGACommand8.Image = CType(resources.GetObject("DGACommand8.Image"), System.Drawing.Image)
        Me.DGACommand8.Location = New System.Drawing.Point(1218, 8)
        Me.DGACommand8.Name = "DGACommand8"
        Me.DGACommand8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DGACommand8.Size = New System.Drawing.Size(97, 49)
        Me.DGACommand8.TabIndex = 68
        Me.DGACommand8.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.DGACommand8.UseVisualStyleBackColor = False
        '
        'DGADescrizione
        '
        Me.DGADescrizione.AcceptsReturn = True
        Me.DGADescrizione.BackColor = System.Drawing.Color.White
        Me.DGADescrizione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DGADescrizione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DGADescrizione.Location = New System.Drawing.Point(101, 37)
        Me.DGADescrizione.MaxLength = 60
        Me.DGADescrizione.Name = "DGADescrizione"
        Me.DGADescrizione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DGADescrizione.Size = New System.Drawing.Size(323, 20)
        Me.DGADescrizione.TabIndex = 64
        Me.DGADescrizione.TabStop = False
        Me.DGADescrizione.Text = "Rounding"
        '
        'DGAsaldoProgetti
        '
        Me.DGAsaldoProgetti.AcceptsReturn = True
        Me.DGAsaldoProgetti.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DGAsaldoProgetti.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DGAsaldoProgetti.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DGAsaldoProgetti.Location = New System.Drawing.Point(628, 37)
        Me.DGAsaldoProgetti.MaxLength = 0
        Me.DGAsaldoProgetti.Name = "DGAsaldoProgetti"
        Me.DGAsaldoProgetti.ReadOnly = True
        Me.DGAsaldoProgetti.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DGAsaldoProgetti.Size = New System.Drawing.Size(97, 20)
        Me.DGAsaldoProgetti.TabIndex = 63
        Me.DGAsaldoProgetti.TabStop = False
        Me.DGAsaldoProgetti.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DGANr_Record
        '
        Me.DGANr_Record.AcceptsReturn = True
        Me.DGANr_Record.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DGANr_Record.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DGANr_Record.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DGANr_Record.Location = New System.Drawing.Point(831, 37)
        Me.DGANr_Record.MaxLength = 0
        Me.DGANr_Record.Name = "DGANr_Record"
        Me.DGANr_Record.ReadOnly = True
        Me.DGANr_Record.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DGANr_Record.Size = New System.Drawing.Size(73, 20)
        Me.DGANr_Record.TabIndex = 62
        Me.DGANr_Record.TabStop = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(725, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(106, 15)
        Me.Label1.TabIndex = 67
        Me.Label1.Text = "Last Rcd. Number"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(14, 40)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(89, 15)
        Me.Label4.TabIndex = 66
        Me.Label4.Text = "Description"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(548, 40)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(80, 15)
        Me.Label7.TabIndex = 65
        Me.Label7.Text = "Total"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Option4
        '
        Me.Option4.BackColor = System.Drawing.SystemColors.Control
        Me.Option4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Option4.Location = New System.Drawing.Point(722, 104)
        Me.Option4.Margin = New System.Windows.Forms.Padding(4)
        Me.Option4.Name = "Option4"
        Me.Option4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option4.Size = New System.Drawing.Size(171, 15)
        Me.Option4.TabIndex = 10
        Me.Option4.TabStop = True
        Me.Option4.Text = "Official Exchange Rate"
        Me.Option4.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.Option4.UseVisualStyleBackColor = False
        '
        'DCCommand1
        '
        Me.DCCommand1.BackColor = System.Drawing.SystemColors.Control
        Me.DCCommand1.Cursor = System.Windows.Forms.Cursors.Default
        Me.DCCommand1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.DCCommand1.Image = CType(resources.GetObject("DCCommand1.Image"), System.Drawing.Image)
        Me.DCCommand1.Location = New System.Drawing.Point(900, 36)
        Me.DCCommand1.Margin = New System.Windows.Forms.Padding(4)
        Me.DCCommand1.Name = "DCCommand1"
        Me.DCCommand1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DCCommand1.Size = New System.Drawing.Size(108, 85)
        Me.DCCommand1.TabIndex = 12
        Me.DCCommand1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.DCCommand1.UseVisualStyleBackColor = False
        '
        'Option1
        '
        Me.Option1.BackColor = System.Drawing.SystemColors.Control
        Me.Option1.Checked = True
        Me.Option1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Option1.Location = New System.Drawing.Point(567, 104)
        Me.Option1.Margin = New System.Windows.Forms.Padding(4)
        Me.Option1.Name = "Option1"
        Me.Option1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option1.Size = New System.Drawing.Size(117, 15)
        Me.Option1.TabIndex = 9
        Me.Option1.TabStop = True
        Me.Option1.Text = "InforEuro"
        Me.Option1.TextImageRelation = System.Windows.Forms.TextImageRelation.TextBeforeImage
        Me.Option1.UseVisualStyleBackColor = False
        '
        'DCDataGrid1
        '
        Me.DCDataGrid1.AllowUserToAddRows = False
        Me.DCDataGrid1.AllowUserToDeleteRows = False
        Me.DCDataGrid1.AllowUserToOrderColumns = True
        Me.DCDataGrid1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DCDataGrid1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DCDataGrid1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DCDataGrid1.Location = New System.Drawing.Point(1016, 36)
        Me.DCDataGrid1.Margin = New System.Windows.Forms.Padding(4)
        Me.DCDataGrid1.Name = "DCDataGrid1"
        Me.DCDataGrid1.ReadOnly = True
        Me.DCDataGrid1.RowHeadersWidth = 20
        Me.DCDataGrid1.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DCDataGrid1.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.DCDataGrid1.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.LightGray
        Me.DCDataGrid1.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.DCDataGrid1.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DCDataGrid1.RowTemplate.Height = 18
        Me.DCDataGrid1.RowTemplate.ReadOnly = True
        Me.DCDataGrid1.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DCDataGrid1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DCDataGrid1.ShowCellErrors = False
        Me.DCDataGrid1.ShowEditingIcon = False
        Me.DCDataGrid1.ShowRowErrors = False
        Me.DCDataGrid1.Size = New System.Drawing.Size(189, 85)
        Me.DCDataGrid1.StandardTab = True
        Me.DCDataGrid1.TabIndex = 13
        Me.DCDataGrid1.TabStop = False
        Me.DCDataGrid1.VirtualMode = True
        '
        'DifferenzeCambiRegistra
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1331, 616)
        Me.Controls.Add(Me.Option4)
        Me.Controls.Add(Me.Command3)
        Me.Controls.Add(Me.Option1)
        Me.Controls.Add(Me.DCCommand1)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Descrizione)
        Me.Controls.Add(Me.DCDataGrid1)
        Me.Controls.Add(Me.DataTransazione)
        Me.Controls.Add(Me.DataInizio)
        Me.Controls.Add(Me.DataFine)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.DcProgettoL)
        Me.Controls.Add(Me.DataValute)
        Me.Controls.Add(Me.DataBItem)
        Me.Controls.Add(Me.DCSede)
        Me.Controls.Add(Me.Label16)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label112)
        Me.Controls.Add(Me.Label14)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.Label110)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label21)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "DifferenzeCambiRegistra"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.DGADataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DCDataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

#End Region

End Class
