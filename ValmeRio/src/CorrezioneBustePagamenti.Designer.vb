<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CorrezioneBustePagamenti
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

    Public ToolTip1 As System.Windows.Forms.ToolTip
    Public WithEvents Combo1 As System.Windows.Forms.TextBox
    Public WithEvents DataReport As System.Windows.Forms.TextBox
    Public WithEvents TotaleAcconti As System.Windows.Forms.TextBox
    Public WithEvents EmolumentoNetto As System.Windows.Forms.TextBox
    Public WithEvents Command1 As System.Windows.Forms.Button
    Public WithEvents N_Pagamento As System.Windows.Forms.TextBox
    Public WithEvents DescrizionePagamento As System.Windows.Forms.TextBox
    Public WithEvents DataPagamento As System.Windows.Forms.TextBox
    Public WithEvents Acconti As System.Windows.Forms.TextBox
    Public WithEvents DataCombo3 As System.Windows.Forms.ComboBox
    Public WithEvents DCBItem As System.Windows.Forms.ComboBox
    Public WithEvents Label14 As System.Windows.Forms.Label
    Public WithEvents Label8 As System.Windows.Forms.Label
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents Label26 As System.Windows.Forms.Label
    Public WithEvents Frame3 As System.Windows.Forms.GroupBox
    Public WithEvents DataGrid2 As System.Windows.Forms.DataGridView
    Public WithEvents Campi_xls As New System.Data.DataTable()
    Public WithEvents Label10 As System.Windows.Forms.Label
    Public WithEvents Label34 As System.Windows.Forms.Label
    Public WithEvents Label6 As System.Windows.Forms.Label
    Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents DataCombo2 As System.Windows.Forms.TextBox
    Public WithEvents Combo5 As System.Windows.Forms.TextBox
    Public WithEvents ComboSedeAmm As System.Windows.Forms.TextBox
    Public WithEvents ComboSede As System.Windows.Forms.TextBox
    Public WithEvents Combo2 As System.Windows.Forms.TextBox
    Public WithEvents NumeroTransazione As System.Windows.Forms.TextBox
    Public WithEvents Ref_Nr As System.Windows.Forms.TextBox
    Public WithEvents DataCombo4 As System.Windows.Forms.ComboBox
    Public WithEvents Label11 As System.Windows.Forms.Label
    Public WithEvents Label35 As System.Windows.Forms.Label
    Public WithEvents Label22 As System.Windows.Forms.Label
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label38 As System.Windows.Forms.Label
    Public WithEvents Label13 As System.Windows.Forms.Label
    Public WithEvents Label12 As System.Windows.Forms.Label
    Public WithEvents Label9 As System.Windows.Forms.Label
    Public WithEvents Frame1 As System.Windows.Forms.GroupBox
    Public WithEvents Databusta As System.Windows.Forms.TextBox
    Public WithEvents DataCombo1 As System.Windows.Forms.ComboBox
    Public WithEvents Label37 As System.Windows.Forms.Label
    Public WithEvents Label36 As System.Windows.Forms.Label
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Public WithEvents Label1 As System.Windows.Forms.Label
    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form.
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(CorrezioneBustePagamenti))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Combo1 = New System.Windows.Forms.TextBox()
        Me.DataReport = New System.Windows.Forms.TextBox()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.Command7 = New System.Windows.Forms.Button()
        Me.TotaleAcconti = New System.Windows.Forms.TextBox()
        Me.EmolumentoNetto = New System.Windows.Forms.TextBox()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.DescrizionePagamento = New System.Windows.Forms.TextBox()
        Me.DataPagamento = New System.Windows.Forms.TextBox()
        Me.Acconti = New System.Windows.Forms.TextBox()
        Me.DataCombo3 = New System.Windows.Forms.ComboBox()
        Me.N_Pagamento = New System.Windows.Forms.TextBox()
        Me.DCBItem = New System.Windows.Forms.ComboBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.DataGrid2 = New System.Windows.Forms.DataGridView()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.DataCombo2 = New System.Windows.Forms.TextBox()
        Me.Combo5 = New System.Windows.Forms.TextBox()
        Me.ComboSedeAmm = New System.Windows.Forms.TextBox()
        Me.ComboSede = New System.Windows.Forms.TextBox()
        Me.Combo2 = New System.Windows.Forms.TextBox()
        Me.NumeroTransazione = New System.Windows.Forms.TextBox()
        Me.Ref_Nr = New System.Windows.Forms.TextBox()
        Me.DataCombo4 = New System.Windows.Forms.ComboBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Databusta = New System.Windows.Forms.TextBox()
        Me.DataCombo1 = New System.Windows.Forms.ComboBox()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Frame2.SuspendLayout()
        Me.Frame3.SuspendLayout()
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Frame1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Combo1
        '
        Me.Combo1.AcceptsReturn = True
        Me.Combo1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Combo1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Combo1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo1.Location = New System.Drawing.Point(139, 69)
        Me.Combo1.Margin = New System.Windows.Forms.Padding(4)
        Me.Combo1.MaxLength = 58
        Me.Combo1.Name = "Combo1"
        Me.Combo1.ReadOnly = True
        Me.Combo1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo1.Size = New System.Drawing.Size(160, 20)
        Me.Combo1.TabIndex = 46
        Me.Combo1.TabStop = False
        '
        'DataReport
        '
        Me.DataReport.AcceptsReturn = True
        Me.DataReport.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataReport.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataReport.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataReport.Location = New System.Drawing.Point(581, 69)
        Me.DataReport.Margin = New System.Windows.Forms.Padding(4)
        Me.DataReport.MaxLength = 0
        Me.DataReport.Name = "DataReport"
        Me.DataReport.ReadOnly = True
        Me.DataReport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataReport.Size = New System.Drawing.Size(85, 20)
        Me.DataReport.TabIndex = 7
        Me.DataReport.TabStop = False
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.Command7)
        Me.Frame2.Controls.Add(Me.TotaleAcconti)
        Me.Frame2.Controls.Add(Me.EmolumentoNetto)
        Me.Frame2.Controls.Add(Me.Command1)
        Me.Frame2.Controls.Add(Me.Frame3)
        Me.Frame2.Controls.Add(Me.DataGrid2)
        Me.Frame2.Controls.Add(Me.Label10)
        Me.Frame2.Controls.Add(Me.Label34)
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(5, 275)
        Me.Frame2.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(850, 287)
        Me.Frame2.TabIndex = 17
        Me.Frame2.TabStop = False
        Me.Frame2.Visible = False
        '
        'Command7
        '
        Me.Command7.BackColor = System.Drawing.SystemColors.Control
        Me.Command7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command7.Image = CType(resources.GetObject("Command7.Image"), System.Drawing.Image)
        Me.Command7.Location = New System.Drawing.Point(725, 79)
        Me.Command7.Margin = New System.Windows.Forms.Padding(4)
        Me.Command7.Name = "Command7"
        Me.Command7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command7.Size = New System.Drawing.Size(109, 60)
        Me.Command7.TabIndex = 41
        Me.Command7.TabStop = False
        Me.Command7.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command7.UseVisualStyleBackColor = False
        '
        'TotaleAcconti
        '
        Me.TotaleAcconti.AcceptsReturn = True
        Me.TotaleAcconti.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TotaleAcconti.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TotaleAcconti.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TotaleAcconti.Location = New System.Drawing.Point(604, 103)
        Me.TotaleAcconti.Margin = New System.Windows.Forms.Padding(4)
        Me.TotaleAcconti.MaxLength = 0
        Me.TotaleAcconti.Name = "TotaleAcconti"
        Me.TotaleAcconti.ReadOnly = True
        Me.TotaleAcconti.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TotaleAcconti.Size = New System.Drawing.Size(105, 20)
        Me.TotaleAcconti.TabIndex = 37
        Me.TotaleAcconti.TabStop = False
        Me.TotaleAcconti.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'EmolumentoNetto
        '
        Me.EmolumentoNetto.AcceptsReturn = True
        Me.EmolumentoNetto.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.EmolumentoNetto.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.EmolumentoNetto.ForeColor = System.Drawing.SystemColors.WindowText
        Me.EmolumentoNetto.Location = New System.Drawing.Point(604, 50)
        Me.EmolumentoNetto.Margin = New System.Windows.Forms.Padding(4)
        Me.EmolumentoNetto.MaxLength = 0
        Me.EmolumentoNetto.Name = "EmolumentoNetto"
        Me.EmolumentoNetto.ReadOnly = True
        Me.EmolumentoNetto.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EmolumentoNetto.Size = New System.Drawing.Size(105, 20)
        Me.EmolumentoNetto.TabIndex = 34
        Me.EmolumentoNetto.TabStop = False
        Me.EmolumentoNetto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
        Me.Command1.Location = New System.Drawing.Point(725, 17)
        Me.Command1.Margin = New System.Windows.Forms.Padding(4)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(109, 60)
        Me.Command1.TabIndex = 31
        Me.Command1.TabStop = False
        Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command1.UseVisualStyleBackColor = False
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.DescrizionePagamento)
        Me.Frame3.Controls.Add(Me.DataPagamento)
        Me.Frame3.Controls.Add(Me.Acconti)
        Me.Frame3.Controls.Add(Me.DataCombo3)
        Me.Frame3.Controls.Add(Me.N_Pagamento)
        Me.Frame3.Controls.Add(Me.DCBItem)
        Me.Frame3.Controls.Add(Me.Label14)
        Me.Frame3.Controls.Add(Me.Label8)
        Me.Frame3.Controls.Add(Me.Label7)
        Me.Frame3.Controls.Add(Me.Label5)
        Me.Frame3.Controls.Add(Me.Label6)
        Me.Frame3.Controls.Add(Me.Label26)
        Me.Frame3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Frame3.Location = New System.Drawing.Point(11, 10)
        Me.Frame3.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(579, 133)
        Me.Frame3.TabIndex = 21
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "Payment"
        Me.Frame3.Visible = False
        '
        'DescrizionePagamento
        '
        Me.DescrizionePagamento.AcceptsReturn = True
        Me.DescrizionePagamento.BackColor = System.Drawing.SystemColors.Window
        Me.DescrizionePagamento.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DescrizionePagamento.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DescrizionePagamento.Location = New System.Drawing.Point(96, 49)
        Me.DescrizionePagamento.Margin = New System.Windows.Forms.Padding(4)
        Me.DescrizionePagamento.MaxLength = 58
        Me.DescrizionePagamento.Name = "DescrizionePagamento"
        Me.DescrizionePagamento.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DescrizionePagamento.Size = New System.Drawing.Size(459, 20)
        Me.DescrizionePagamento.TabIndex = 1
        '
        'DataPagamento
        '
        Me.DataPagamento.AcceptsReturn = True
        Me.DataPagamento.BackColor = System.Drawing.Color.White
        Me.DataPagamento.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataPagamento.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataPagamento.Location = New System.Drawing.Point(448, 78)
        Me.DataPagamento.Margin = New System.Windows.Forms.Padding(4)
        Me.DataPagamento.MaxLength = 0
        Me.DataPagamento.Name = "DataPagamento"
        Me.DataPagamento.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataPagamento.Size = New System.Drawing.Size(107, 20)
        Me.DataPagamento.TabIndex = 4
        '
        'Acconti
        '
        Me.Acconti.AcceptsReturn = True
        Me.Acconti.BackColor = System.Drawing.SystemColors.Window
        Me.Acconti.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Acconti.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Acconti.Location = New System.Drawing.Point(263, 78)
        Me.Acconti.Margin = New System.Windows.Forms.Padding(4)
        Me.Acconti.MaxLength = 0
        Me.Acconti.Name = "Acconti"
        Me.Acconti.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Acconti.Size = New System.Drawing.Size(107, 20)
        Me.Acconti.TabIndex = 3
        Me.Acconti.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DataCombo3
        '
        Me.DataCombo3.FormattingEnabled = True
        Me.DataCombo3.Location = New System.Drawing.Point(96, 78)
        Me.DataCombo3.Margin = New System.Windows.Forms.Padding(4)
        Me.DataCombo3.Name = "DataCombo3"
        Me.DataCombo3.Size = New System.Drawing.Size(81, 21)
        Me.DataCombo3.TabIndex = 2
        '
        'N_Pagamento
        '
        Me.N_Pagamento.AcceptsReturn = True
        Me.N_Pagamento.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.N_Pagamento.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.N_Pagamento.ForeColor = System.Drawing.SystemColors.WindowText
        Me.N_Pagamento.Location = New System.Drawing.Point(152, 106)
        Me.N_Pagamento.Margin = New System.Windows.Forms.Padding(4)
        Me.N_Pagamento.MaxLength = 0
        Me.N_Pagamento.Name = "N_Pagamento"
        Me.N_Pagamento.ReadOnly = True
        Me.N_Pagamento.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.N_Pagamento.Size = New System.Drawing.Size(105, 20)
        Me.N_Pagamento.TabIndex = 27
        Me.N_Pagamento.TabStop = False
        Me.N_Pagamento.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DCBItem
        '
        Me.DCBItem.FormattingEnabled = True
        Me.DCBItem.Location = New System.Drawing.Point(96, 16)
        Me.DCBItem.Margin = New System.Windows.Forms.Padding(4)
        Me.DCBItem.Name = "DCBItem"
        Me.DCBItem.Size = New System.Drawing.Size(459, 21)
        Me.DCBItem.TabIndex = 0
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.SystemColors.Control
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label14.Location = New System.Drawing.Point(12, 81)
        Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(65, 15)
        Me.Label14.TabIndex = 39
        Me.Label14.Text = "Currency"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(12, 52)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(87, 15)
        Me.Label8.TabIndex = 36
        Me.Label8.Text = "Description"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(378, 81)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(62, 15)
        Me.Label7.TabIndex = 29
        Me.Label7.Text = "Date"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(12, 19)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(87, 15)
        Me.Label5.TabIndex = 26
        Me.Label5.Text = "Debit"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(12, 109)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(140, 15)
        Me.Label6.TabIndex = 28
        Me.Label6.Text = "Rcd.Nr. For Payment"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label26
        '
        Me.Label26.BackColor = System.Drawing.SystemColors.Control
        Me.Label26.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label26.Location = New System.Drawing.Point(188, 81)
        Me.Label26.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label26.Name = "Label26"
        Me.Label26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label26.Size = New System.Drawing.Size(65, 15)
        Me.Label26.TabIndex = 25
        Me.Label26.Text = "Amount"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DataGrid2
        '
        Me.DataGrid2.AllowUserToAddRows = False
        Me.DataGrid2.AllowUserToDeleteRows = False
        Me.DataGrid2.AllowUserToOrderColumns = True
        Me.DataGrid2.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGrid2.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        Me.DataGrid2.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGrid2.Location = New System.Drawing.Point(11, 149)
        Me.DataGrid2.Margin = New System.Windows.Forms.Padding(4)
        Me.DataGrid2.Name = "DataGrid2"
        Me.DataGrid2.ReadOnly = True
        Me.DataGrid2.RowHeadersWidth = 20
        Me.DataGrid2.RowTemplate.DefaultCellStyle.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGrid2.RowTemplate.DefaultCellStyle.ForeColor = System.Drawing.Color.Black
        Me.DataGrid2.RowTemplate.DefaultCellStyle.SelectionBackColor = System.Drawing.Color.LightGray
        Me.DataGrid2.RowTemplate.DefaultCellStyle.SelectionForeColor = System.Drawing.Color.Black
        Me.DataGrid2.RowTemplate.DefaultCellStyle.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid2.RowTemplate.Height = 16
        Me.DataGrid2.RowTemplate.ReadOnly = True
        Me.DataGrid2.RowTemplate.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid2.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGrid2.ShowCellErrors = False
        Me.DataGrid2.ShowEditingIcon = False
        Me.DataGrid2.ShowRowErrors = False
        Me.DataGrid2.Size = New System.Drawing.Size(823, 128)
        Me.DataGrid2.StandardTab = True
        Me.DataGrid2.TabIndex = 30
        Me.DataGrid2.TabStop = False
        Me.DataGrid2.VirtualMode = True
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(601, 82)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(105, 21)
        Me.Label10.TabIndex = 38
        Me.Label10.Text = "Payments"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label34
        '
        Me.Label34.BackColor = System.Drawing.SystemColors.Control
        Me.Label34.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label34.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label34.Location = New System.Drawing.Point(589, 30)
        Me.Label34.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label34.Name = "Label34"
        Me.Label34.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label34.Size = New System.Drawing.Size(128, 20)
        Me.Label34.TabIndex = 35
        Me.Label34.Text = "Net fee"
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.DataCombo2)
        Me.Frame1.Controls.Add(Me.Combo5)
        Me.Frame1.Controls.Add(Me.ComboSedeAmm)
        Me.Frame1.Controls.Add(Me.ComboSede)
        Me.Frame1.Controls.Add(Me.Combo2)
        Me.Frame1.Controls.Add(Me.NumeroTransazione)
        Me.Frame1.Controls.Add(Me.Ref_Nr)
        Me.Frame1.Controls.Add(Me.DataCombo4)
        Me.Frame1.Controls.Add(Me.Label11)
        Me.Frame1.Controls.Add(Me.Label35)
        Me.Frame1.Controls.Add(Me.Label22)
        Me.Frame1.Controls.Add(Me.Label2)
        Me.Frame1.Controls.Add(Me.Label38)
        Me.Frame1.Controls.Add(Me.Label13)
        Me.Frame1.Controls.Add(Me.Label12)
        Me.Frame1.Controls.Add(Me.Label9)
        Me.Frame1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Frame1.Location = New System.Drawing.Point(5, 98)
        Me.Frame1.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(850, 175)
        Me.Frame1.TabIndex = 13
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Fees"
        Me.Frame1.Visible = False
        '
        'DataCombo2
        '
        Me.DataCombo2.AcceptsReturn = True
        Me.DataCombo2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataCombo2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataCombo2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataCombo2.Location = New System.Drawing.Point(171, 89)
        Me.DataCombo2.Margin = New System.Windows.Forms.Padding(4)
        Me.DataCombo2.MaxLength = 58
        Me.DataCombo2.Name = "DataCombo2"
        Me.DataCombo2.ReadOnly = True
        Me.DataCombo2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataCombo2.Size = New System.Drawing.Size(384, 20)
        Me.DataCombo2.TabIndex = 45
        Me.DataCombo2.TabStop = False
        '
        'Combo5
        '
        Me.Combo5.AcceptsReturn = True
        Me.Combo5.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Combo5.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Combo5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo5.Location = New System.Drawing.Point(171, 66)
        Me.Combo5.Margin = New System.Windows.Forms.Padding(4)
        Me.Combo5.MaxLength = 58
        Me.Combo5.Name = "Combo5"
        Me.Combo5.ReadOnly = True
        Me.Combo5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo5.Size = New System.Drawing.Size(384, 20)
        Me.Combo5.TabIndex = 44
        Me.Combo5.TabStop = False
        '
        'ComboSedeAmm
        '
        Me.ComboSedeAmm.AcceptsReturn = True
        Me.ComboSedeAmm.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ComboSedeAmm.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ComboSedeAmm.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ComboSedeAmm.Location = New System.Drawing.Point(501, 43)
        Me.ComboSedeAmm.Margin = New System.Windows.Forms.Padding(4)
        Me.ComboSedeAmm.MaxLength = 58
        Me.ComboSedeAmm.Name = "ComboSedeAmm"
        Me.ComboSedeAmm.ReadOnly = True
        Me.ComboSedeAmm.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboSedeAmm.Size = New System.Drawing.Size(162, 20)
        Me.ComboSedeAmm.TabIndex = 43
        Me.ComboSedeAmm.TabStop = False
        '
        'ComboSede
        '
        Me.ComboSede.AcceptsReturn = True
        Me.ComboSede.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ComboSede.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ComboSede.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ComboSede.Location = New System.Drawing.Point(171, 43)
        Me.ComboSede.Margin = New System.Windows.Forms.Padding(4)
        Me.ComboSede.MaxLength = 58
        Me.ComboSede.Name = "ComboSede"
        Me.ComboSede.ReadOnly = True
        Me.ComboSede.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ComboSede.Size = New System.Drawing.Size(162, 20)
        Me.ComboSede.TabIndex = 42
        Me.ComboSede.TabStop = False
        '
        'Combo2
        '
        Me.Combo2.AcceptsReturn = True
        Me.Combo2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Combo2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Combo2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo2.Location = New System.Drawing.Point(171, 20)
        Me.Combo2.Margin = New System.Windows.Forms.Padding(4)
        Me.Combo2.MaxLength = 58
        Me.Combo2.Name = "Combo2"
        Me.Combo2.ReadOnly = True
        Me.Combo2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo2.Size = New System.Drawing.Size(490, 20)
        Me.Combo2.TabIndex = 41
        Me.Combo2.TabStop = False
        '
        'NumeroTransazione
        '
        Me.NumeroTransazione.AcceptsReturn = True
        Me.NumeroTransazione.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.NumeroTransazione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NumeroTransazione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NumeroTransazione.Location = New System.Drawing.Point(706, 135)
        Me.NumeroTransazione.Margin = New System.Windows.Forms.Padding(4)
        Me.NumeroTransazione.MaxLength = 0
        Me.NumeroTransazione.Name = "NumeroTransazione"
        Me.NumeroTransazione.ReadOnly = True
        Me.NumeroTransazione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NumeroTransazione.Size = New System.Drawing.Size(128, 20)
        Me.NumeroTransazione.TabIndex = 32
        Me.NumeroTransazione.TabStop = False
        Me.NumeroTransazione.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Ref_Nr
        '
        Me.Ref_Nr.AcceptsReturn = True
        Me.Ref_Nr.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Ref_Nr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Ref_Nr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Ref_Nr.Location = New System.Drawing.Point(171, 112)
        Me.Ref_Nr.Margin = New System.Windows.Forms.Padding(4)
        Me.Ref_Nr.MaxLength = 0
        Me.Ref_Nr.Name = "Ref_Nr"
        Me.Ref_Nr.ReadOnly = True
        Me.Ref_Nr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Ref_Nr.Size = New System.Drawing.Size(384, 20)
        Me.Ref_Nr.TabIndex = 8
        Me.Ref_Nr.TabStop = False
        '
        'DataCombo4
        '
        Me.DataCombo4.FormattingEnabled = True
        Me.DataCombo4.Location = New System.Drawing.Point(171, 135)
        Me.DataCombo4.Margin = New System.Windows.Forms.Padding(4)
        Me.DataCombo4.Name = "DataCombo4"
        Me.DataCombo4.Size = New System.Drawing.Size(81, 21)
        Me.DataCombo4.TabIndex = 9
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(341, 46)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(161, 15)
        Me.Label11.TabIndex = 40
        Me.Label11.Text = "Field"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label35
        '
        Me.Label35.BackColor = System.Drawing.SystemColors.Control
        Me.Label35.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label35.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label35.Location = New System.Drawing.Point(557, 138)
        Me.Label35.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label35.Name = "Label35"
        Me.Label35.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label35.Size = New System.Drawing.Size(140, 15)
        Me.Label35.TabIndex = 33
        Me.Label35.Text = "Rcd.Nr. debit"
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label22
        '
        Me.Label22.BackColor = System.Drawing.SystemColors.Control
        Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label22.Location = New System.Drawing.Point(11, 46)
        Me.Label22.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label22.Size = New System.Drawing.Size(161, 15)
        Me.Label22.TabIndex = 24
        Me.Label22.Text = "Branch"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(11, 138)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(65, 15)
        Me.Label2.TabIndex = 23
        Me.Label2.Text = "Currency"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label38
        '
        Me.Label38.BackColor = System.Drawing.SystemColors.Control
        Me.Label38.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label38.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label38.Location = New System.Drawing.Point(11, 23)
        Me.Label38.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label38.Name = "Label38"
        Me.Label38.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label38.Size = New System.Drawing.Size(76, 15)
        Me.Label38.TabIndex = 22
        Me.Label38.Text = "Project"
        Me.Label38.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(11, 115)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(108, 15)
        Me.Label13.TabIndex = 16
        Me.Label13.Text = "Ref nr"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label12.Location = New System.Drawing.Point(11, 92)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(119, 15)
        Me.Label12.TabIndex = 15
        Me.Label12.Text = "Description"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(11, 69)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(119, 15)
        Me.Label9.TabIndex = 14
        Me.Label9.Text = "Budget Item"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Databusta
        '
        Me.Databusta.AcceptsReturn = True
        Me.Databusta.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Databusta.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Databusta.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Databusta.Location = New System.Drawing.Point(397, 69)
        Me.Databusta.Margin = New System.Windows.Forms.Padding(4)
        Me.Databusta.MaxLength = 0
        Me.Databusta.Name = "Databusta"
        Me.Databusta.ReadOnly = True
        Me.Databusta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Databusta.Size = New System.Drawing.Size(85, 20)
        Me.Databusta.TabIndex = 6
        Me.Databusta.TabStop = False
        '
        'DataCombo1
        '
        Me.DataCombo1.FormattingEnabled = True
        Me.DataCombo1.Location = New System.Drawing.Point(139, 41)
        Me.DataCombo1.Margin = New System.Windows.Forms.Padding(4)
        Me.DataCombo1.Name = "DataCombo1"
        Me.DataCombo1.Size = New System.Drawing.Size(257, 21)
        Me.DataCombo1.TabIndex = 5
        '
        'Label37
        '
        Me.Label37.BackColor = System.Drawing.SystemColors.Control
        Me.Label37.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label37.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label37.Location = New System.Drawing.Point(491, 72)
        Me.Label37.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label37.Name = "Label37"
        Me.Label37.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label37.Size = New System.Drawing.Size(87, 15)
        Me.Label37.TabIndex = 20
        Me.Label37.Text = "Report Date"
        '
        'Label36
        '
        Me.Label36.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label36.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label36.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.ForeColor = System.Drawing.Color.White
        Me.Label36.Location = New System.Drawing.Point(-234, 0)
        Me.Label36.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label36.Name = "Label36"
        Me.Label36.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label36.Size = New System.Drawing.Size(1324, 29)
        Me.Label36.TabIndex = 18
        Me.Label36.Text = "Payslip Management - Amend Payments"
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(309, 72)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(87, 15)
        Me.Label4.TabIndex = 12
        Me.Label4.Text = "Payslip Date"
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(11, 72)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(129, 15)
        Me.Label3.TabIndex = 11
        Me.Label3.Text = "Debit or Credit"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(11, 44)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(129, 15)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "Rceiver"
        '
        'CorrezioneBustePagamenti
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(857, 568)
        Me.Controls.Add(Me.Combo1)
        Me.Controls.Add(Me.DataReport)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Databusta)
        Me.Controls.Add(Me.DataCombo1)
        Me.Controls.Add(Me.Label37)
        Me.Controls.Add(Me.Label36)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "CorrezioneBustePagamenti"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = """Prireno - Sample Ledger Suite"""
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        Me.Frame3.ResumeLayout(False)
        Me.Frame3.PerformLayout()
        CType(Me.DataGrid2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Public WithEvents Command7 As Button
End Class
