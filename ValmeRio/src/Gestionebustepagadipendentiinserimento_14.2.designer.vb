Partial Class Gestionebustepagadipendentiinserimento_14
    Inherits System.Windows.Forms.Form

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata usando Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Gestionebustepagadipendentiinserimento_14))
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.TotaleAltriFondi = New System.Windows.Forms.TextBox()
        Me.AltriFondiDatore = New System.Windows.Forms.TextBox()
        Me.AltriFondiDipendente = New System.Windows.Forms.TextBox()
        Me.TotaleInps = New System.Windows.Forms.TextBox()
        Me.TotaleInail = New System.Windows.Forms.TextBox()
        Me.Emolumentolordo = New System.Windows.Forms.TextBox()
        Me.InailDipendente = New System.Windows.Forms.TextBox()
        Me.QuotaInail = New System.Windows.Forms.TextBox()
        Me.InailDatore = New System.Windows.Forms.TextBox()
        Me.InailTotale = New System.Windows.Forms.TextBox()
        Me.InpsTotale = New System.Windows.Forms.TextBox()
        Me.InpsDatore = New System.Windows.Forms.TextBox()
        Me.QuotaInps = New System.Windows.Forms.TextBox()
        Me.InpsDipendente = New System.Windows.Forms.TextBox()
        Me.ImponibileInps = New System.Windows.Forms.TextBox()
        Me.ImponibileInail = New System.Windows.Forms.TextBox()
        Me.AlInps = New System.Windows.Forms.TextBox()
        Me.AlInail = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.ImpIrpef7 = New System.Windows.Forms.TextBox()
        Me.ImpIrpef6 = New System.Windows.Forms.TextBox()
        Me.ImpIrpef5 = New System.Windows.Forms.TextBox()
        Me.ImpIrpef4 = New System.Windows.Forms.TextBox()
        Me.ImpIrpef3 = New System.Windows.Forms.TextBox()
        Me.ImpIrpef0 = New System.Windows.Forms.TextBox()
        Me.ImpIrpef1 = New System.Windows.Forms.TextBox()
        Me.ImpIrpef2 = New System.Windows.Forms.TextBox()
        Me.Databusta = New System.Windows.Forms.TextBox()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.Option12 = New System.Windows.Forms.RadioButton()
        Me.Option11 = New System.Windows.Forms.RadioButton()
        Me.Option10 = New System.Windows.Forms.RadioButton()
        Me.Eurodepositi = New System.Windows.Forms.TextBox()
        Me.Ref_Nr = New System.Windows.Forms.TextBox()
        Me.Command3 = New System.Windows.Forms.Button()
        Me.TotaleImponibile = New System.Windows.Forms.TextBox()
        Me.DataGrid1 = New System.Windows.Forms.DataGridView()
        Me.DataCombo2 = New System.Windows.Forms.ComboBox()
        Me.DCBItem = New System.Windows.Forms.ComboBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.NrPr = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Command7 = New System.Windows.Forms.Button()
        Me.DataReport = New System.Windows.Forms.TextBox()
        Me.Combo4 = New System.Windows.Forms.ComboBox()
        Me.Combo1 = New System.Windows.Forms.ComboBox()
        Me.ArrAttuale = New System.Windows.Forms.TextBox()
        Me.ArrPrecedente = New System.Windows.Forms.TextBox()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.EmolumentoNetto = New System.Windows.Forms.TextBox()
        Me.NumeroTransazione = New System.Windows.Forms.TextBox()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.NettoInBusta = New System.Windows.Forms.TextBox()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.AltreTrattenute = New System.Windows.Forms.TextBox()
        Me.Acconti = New System.Windows.Forms.TextBox()
        Me.IrpefNetta = New System.Windows.Forms.TextBox()
        Me.DataCombo1 = New System.Windows.Forms.ComboBox()
        Me.DcProgetto = New System.Windows.Forms.ComboBox()
        Me.ComboSedeAmm = New System.Windows.Forms.ComboBox()
        Me.ComboSede = New System.Windows.Forms.ComboBox()
        Me.DCIrpef0 = New System.Windows.Forms.ComboBox()
        Me.DCIrpef1 = New System.Windows.Forms.ComboBox()
        Me.DCIrpef2 = New System.Windows.Forms.ComboBox()
        Me.DCIrpef3 = New System.Windows.Forms.ComboBox()
        Me.DCIrpef4 = New System.Windows.Forms.ComboBox()
        Me.DCIrpef5 = New System.Windows.Forms.ComboBox()
        Me.DCIrpef6 = New System.Windows.Forms.ComboBox()
        Me.DCIrpef7 = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.Frame2.SuspendLayout()
        Me.Frame1.SuspendLayout()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Frame3.SuspendLayout()
        Me.SuspendLayout()
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.TotaleAltriFondi)
        Me.Frame2.Controls.Add(Me.AltriFondiDatore)
        Me.Frame2.Controls.Add(Me.AltriFondiDipendente)
        Me.Frame2.Controls.Add(Me.TotaleInps)
        Me.Frame2.Controls.Add(Me.TotaleInail)
        Me.Frame2.Controls.Add(Me.Emolumentolordo)
        Me.Frame2.Controls.Add(Me.InailDipendente)
        Me.Frame2.Controls.Add(Me.QuotaInail)
        Me.Frame2.Controls.Add(Me.InailDatore)
        Me.Frame2.Controls.Add(Me.InailTotale)
        Me.Frame2.Controls.Add(Me.InpsTotale)
        Me.Frame2.Controls.Add(Me.InpsDatore)
        Me.Frame2.Controls.Add(Me.QuotaInps)
        Me.Frame2.Controls.Add(Me.InpsDipendente)
        Me.Frame2.Controls.Add(Me.ImponibileInps)
        Me.Frame2.Controls.Add(Me.ImponibileInail)
        Me.Frame2.Controls.Add(Me.AlInps)
        Me.Frame2.Controls.Add(Me.AlInail)
        Me.Frame2.Controls.Add(Me.Label23)
        Me.Frame2.Controls.Add(Me.Label22)
        Me.Frame2.Controls.Add(Me.Label15)
        Me.Frame2.Controls.Add(Me.Label16)
        Me.Frame2.Controls.Add(Me.Label17)
        Me.Frame2.Controls.Add(Me.Label18)
        Me.Frame2.Controls.Add(Me.Label19)
        Me.Frame2.Controls.Add(Me.Label20)
        Me.Frame2.Controls.Add(Me.Label21)
        Me.Frame2.Controls.Add(Me.Label10)
        Me.Frame2.Controls.Add(Me.Label14)
        Me.Frame2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Frame2.Location = New System.Drawing.Point(1, 338)
        Me.Frame2.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(929, 103)
        Me.Frame2.TabIndex = 84
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Staff charges"
        Me.Frame2.Visible = False
        '
        'TotaleAltriFondi
        '
        Me.TotaleAltriFondi.AcceptsReturn = True
        Me.TotaleAltriFondi.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TotaleAltriFondi.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TotaleAltriFondi.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TotaleAltriFondi.Location = New System.Drawing.Point(805, 75)
        Me.TotaleAltriFondi.Margin = New System.Windows.Forms.Padding(4)
        Me.TotaleAltriFondi.MaxLength = 0
        Me.TotaleAltriFondi.Name = "TotaleAltriFondi"
        Me.TotaleAltriFondi.ReadOnly = True
        Me.TotaleAltriFondi.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TotaleAltriFondi.Size = New System.Drawing.Size(107, 20)
        Me.TotaleAltriFondi.TabIndex = 28
        Me.TotaleAltriFondi.TabStop = False
        Me.TotaleAltriFondi.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'AltriFondiDatore
        '
        Me.AltriFondiDatore.AcceptsReturn = True
        Me.AltriFondiDatore.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.AltriFondiDatore.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.AltriFondiDatore.ForeColor = System.Drawing.SystemColors.WindowText
        Me.AltriFondiDatore.Location = New System.Drawing.Point(697, 75)
        Me.AltriFondiDatore.Margin = New System.Windows.Forms.Padding(4)
        Me.AltriFondiDatore.MaxLength = 0
        Me.AltriFondiDatore.Name = "AltriFondiDatore"
        Me.AltriFondiDatore.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AltriFondiDatore.Size = New System.Drawing.Size(107, 20)
        Me.AltriFondiDatore.TabIndex = 27
        Me.AltriFondiDatore.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'AltriFondiDipendente
        '
        Me.AltriFondiDipendente.AcceptsReturn = True
        Me.AltriFondiDipendente.BackColor = System.Drawing.SystemColors.Window
        Me.AltriFondiDipendente.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.AltriFondiDipendente.ForeColor = System.Drawing.SystemColors.WindowText
        Me.AltriFondiDipendente.Location = New System.Drawing.Point(589, 75)
        Me.AltriFondiDipendente.Margin = New System.Windows.Forms.Padding(4)
        Me.AltriFondiDipendente.MaxLength = 0
        Me.AltriFondiDipendente.Name = "AltriFondiDipendente"
        Me.AltriFondiDipendente.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AltriFondiDipendente.Size = New System.Drawing.Size(107, 20)
        Me.AltriFondiDipendente.TabIndex = 8
        Me.AltriFondiDipendente.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TotaleInps
        '
        Me.TotaleInps.AcceptsReturn = True
        Me.TotaleInps.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TotaleInps.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TotaleInps.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TotaleInps.Location = New System.Drawing.Point(375, 35)
        Me.TotaleInps.Margin = New System.Windows.Forms.Padding(4)
        Me.TotaleInps.MaxLength = 0
        Me.TotaleInps.Name = "TotaleInps"
        Me.TotaleInps.ReadOnly = True
        Me.TotaleInps.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TotaleInps.Size = New System.Drawing.Size(107, 20)
        Me.TotaleInps.TabIndex = 95
        Me.TotaleInps.TabStop = False
        Me.TotaleInps.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TotaleInail
        '
        Me.TotaleInail.AcceptsReturn = True
        Me.TotaleInail.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TotaleInail.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TotaleInail.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TotaleInail.Location = New System.Drawing.Point(375, 55)
        Me.TotaleInail.Margin = New System.Windows.Forms.Padding(4)
        Me.TotaleInail.MaxLength = 0
        Me.TotaleInail.Name = "TotaleInail"
        Me.TotaleInail.ReadOnly = True
        Me.TotaleInail.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TotaleInail.Size = New System.Drawing.Size(107, 20)
        Me.TotaleInail.TabIndex = 94
        Me.TotaleInail.TabStop = False
        Me.TotaleInail.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Emolumentolordo
        '
        Me.Emolumentolordo.AcceptsReturn = True
        Me.Emolumentolordo.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Emolumentolordo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Emolumentolordo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Emolumentolordo.Location = New System.Drawing.Point(32, 35)
        Me.Emolumentolordo.Margin = New System.Windows.Forms.Padding(4)
        Me.Emolumentolordo.MaxLength = 0
        Me.Emolumentolordo.Name = "Emolumentolordo"
        Me.Emolumentolordo.ReadOnly = True
        Me.Emolumentolordo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Emolumentolordo.Size = New System.Drawing.Size(107, 20)
        Me.Emolumentolordo.TabIndex = 13
        Me.Emolumentolordo.TabStop = False
        Me.Emolumentolordo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'InailDipendente
        '
        Me.InailDipendente.AcceptsReturn = True
        Me.InailDipendente.BackColor = System.Drawing.SystemColors.Window
        Me.InailDipendente.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.InailDipendente.ForeColor = System.Drawing.SystemColors.WindowText
        Me.InailDipendente.Location = New System.Drawing.Point(589, 55)
        Me.InailDipendente.Margin = New System.Windows.Forms.Padding(4)
        Me.InailDipendente.MaxLength = 0
        Me.InailDipendente.Name = "InailDipendente"
        Me.InailDipendente.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.InailDipendente.Size = New System.Drawing.Size(107, 20)
        Me.InailDipendente.TabIndex = 7
        Me.InailDipendente.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'QuotaInail
        '
        Me.QuotaInail.AcceptsReturn = True
        Me.QuotaInail.BackColor = System.Drawing.SystemColors.Window
        Me.QuotaInail.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.QuotaInail.ForeColor = System.Drawing.SystemColors.WindowText
        Me.QuotaInail.Location = New System.Drawing.Point(481, 55)
        Me.QuotaInail.Margin = New System.Windows.Forms.Padding(4)
        Me.QuotaInail.MaxLength = 0
        Me.QuotaInail.Name = "QuotaInail"
        Me.QuotaInail.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.QuotaInail.Size = New System.Drawing.Size(107, 20)
        Me.QuotaInail.TabIndex = 6
        Me.QuotaInail.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'InailDatore
        '
        Me.InailDatore.AcceptsReturn = True
        Me.InailDatore.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.InailDatore.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.InailDatore.ForeColor = System.Drawing.SystemColors.WindowText
        Me.InailDatore.Location = New System.Drawing.Point(697, 55)
        Me.InailDatore.Margin = New System.Windows.Forms.Padding(4)
        Me.InailDatore.MaxLength = 0
        Me.InailDatore.Name = "InailDatore"
        Me.InailDatore.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.InailDatore.Size = New System.Drawing.Size(107, 20)
        Me.InailDatore.TabIndex = 24
        Me.InailDatore.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'InailTotale
        '
        Me.InailTotale.AcceptsReturn = True
        Me.InailTotale.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.InailTotale.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.InailTotale.ForeColor = System.Drawing.SystemColors.WindowText
        Me.InailTotale.Location = New System.Drawing.Point(805, 55)
        Me.InailTotale.Margin = New System.Windows.Forms.Padding(4)
        Me.InailTotale.MaxLength = 0
        Me.InailTotale.Name = "InailTotale"
        Me.InailTotale.ReadOnly = True
        Me.InailTotale.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.InailTotale.Size = New System.Drawing.Size(107, 20)
        Me.InailTotale.TabIndex = 25
        Me.InailTotale.TabStop = False
        Me.InailTotale.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'InpsTotale
        '
        Me.InpsTotale.AcceptsReturn = True
        Me.InpsTotale.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.InpsTotale.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.InpsTotale.ForeColor = System.Drawing.SystemColors.WindowText
        Me.InpsTotale.Location = New System.Drawing.Point(805, 35)
        Me.InpsTotale.Margin = New System.Windows.Forms.Padding(4)
        Me.InpsTotale.MaxLength = 0
        Me.InpsTotale.Name = "InpsTotale"
        Me.InpsTotale.ReadOnly = True
        Me.InpsTotale.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.InpsTotale.Size = New System.Drawing.Size(107, 20)
        Me.InpsTotale.TabIndex = 19
        Me.InpsTotale.TabStop = False
        Me.InpsTotale.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'InpsDatore
        '
        Me.InpsDatore.AcceptsReturn = True
        Me.InpsDatore.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.InpsDatore.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.InpsDatore.ForeColor = System.Drawing.SystemColors.WindowText
        Me.InpsDatore.Location = New System.Drawing.Point(697, 35)
        Me.InpsDatore.Margin = New System.Windows.Forms.Padding(4)
        Me.InpsDatore.MaxLength = 0
        Me.InpsDatore.Name = "InpsDatore"
        Me.InpsDatore.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.InpsDatore.Size = New System.Drawing.Size(107, 20)
        Me.InpsDatore.TabIndex = 18
        Me.InpsDatore.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'QuotaInps
        '
        Me.QuotaInps.AcceptsReturn = True
        Me.QuotaInps.BackColor = System.Drawing.SystemColors.Window
        Me.QuotaInps.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.QuotaInps.ForeColor = System.Drawing.SystemColors.WindowText
        Me.QuotaInps.Location = New System.Drawing.Point(481, 35)
        Me.QuotaInps.Margin = New System.Windows.Forms.Padding(4)
        Me.QuotaInps.MaxLength = 0
        Me.QuotaInps.Name = "QuotaInps"
        Me.QuotaInps.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.QuotaInps.Size = New System.Drawing.Size(107, 20)
        Me.QuotaInps.TabIndex = 2
        Me.QuotaInps.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'InpsDipendente
        '
        Me.InpsDipendente.AcceptsReturn = True
        Me.InpsDipendente.BackColor = System.Drawing.SystemColors.Window
        Me.InpsDipendente.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.InpsDipendente.ForeColor = System.Drawing.SystemColors.WindowText
        Me.InpsDipendente.Location = New System.Drawing.Point(589, 35)
        Me.InpsDipendente.Margin = New System.Windows.Forms.Padding(4)
        Me.InpsDipendente.MaxLength = 0
        Me.InpsDipendente.Name = "InpsDipendente"
        Me.InpsDipendente.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.InpsDipendente.Size = New System.Drawing.Size(107, 20)
        Me.InpsDipendente.TabIndex = 3
        Me.InpsDipendente.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ImponibileInps
        '
        Me.ImponibileInps.AcceptsReturn = True
        Me.ImponibileInps.BackColor = System.Drawing.SystemColors.Window
        Me.ImponibileInps.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ImponibileInps.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ImponibileInps.Location = New System.Drawing.Point(193, 35)
        Me.ImponibileInps.Margin = New System.Windows.Forms.Padding(4)
        Me.ImponibileInps.MaxLength = 0
        Me.ImponibileInps.Name = "ImponibileInps"
        Me.ImponibileInps.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ImponibileInps.Size = New System.Drawing.Size(107, 20)
        Me.ImponibileInps.TabIndex = 0
        Me.ImponibileInps.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ImponibileInail
        '
        Me.ImponibileInail.AcceptsReturn = True
        Me.ImponibileInail.BackColor = System.Drawing.SystemColors.Window
        Me.ImponibileInail.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ImponibileInail.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ImponibileInail.Location = New System.Drawing.Point(193, 55)
        Me.ImponibileInail.Margin = New System.Windows.Forms.Padding(4)
        Me.ImponibileInail.MaxLength = 0
        Me.ImponibileInail.Name = "ImponibileInail"
        Me.ImponibileInail.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ImponibileInail.Size = New System.Drawing.Size(107, 20)
        Me.ImponibileInail.TabIndex = 4
        Me.ImponibileInail.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'AlInps
        '
        Me.AlInps.AcceptsReturn = True
        Me.AlInps.BackColor = System.Drawing.SystemColors.Window
        Me.AlInps.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.AlInps.ForeColor = System.Drawing.SystemColors.WindowText
        Me.AlInps.Location = New System.Drawing.Point(300, 35)
        Me.AlInps.Margin = New System.Windows.Forms.Padding(4)
        Me.AlInps.MaxLength = 0
        Me.AlInps.Name = "AlInps"
        Me.AlInps.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AlInps.Size = New System.Drawing.Size(72, 20)
        Me.AlInps.TabIndex = 1
        Me.AlInps.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'AlInail
        '
        Me.AlInail.AcceptsReturn = True
        Me.AlInail.BackColor = System.Drawing.SystemColors.Window
        Me.AlInail.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.AlInail.ForeColor = System.Drawing.SystemColors.WindowText
        Me.AlInail.Location = New System.Drawing.Point(300, 55)
        Me.AlInail.Margin = New System.Windows.Forms.Padding(4)
        Me.AlInail.MaxLength = 0
        Me.AlInail.Name = "AlInail"
        Me.AlInail.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AlInail.Size = New System.Drawing.Size(72, 20)
        Me.AlInail.TabIndex = 5
        Me.AlInail.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label23
        '
        Me.Label23.BackColor = System.Drawing.SystemColors.Control
        Me.Label23.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label23.Location = New System.Drawing.Point(469, 78)
        Me.Label23.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label23.Name = "Label23"
        Me.Label23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label23.Size = New System.Drawing.Size(108, 15)
        Me.Label23.TabIndex = 97
        Me.Label23.Text = "Other Funds"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label22
        '
        Me.Label22.BackColor = System.Drawing.SystemColors.Control
        Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label22.Location = New System.Drawing.Point(373, 20)
        Me.Label22.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label22.Size = New System.Drawing.Size(108, 15)
        Me.Label22.TabIndex = 96
        Me.Label22.Text = "Amount"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.SystemColors.Control
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label15.Location = New System.Drawing.Point(32, 20)
        Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(107, 15)
        Me.Label15.TabIndex = 93
        Me.Label15.Text = "Total Amount"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label16
        '
        Me.Label16.BackColor = System.Drawing.SystemColors.Control
        Me.Label16.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label16.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label16.Location = New System.Drawing.Point(149, 38)
        Me.Label16.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label16.Name = "Label16"
        Me.Label16.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label16.Size = New System.Drawing.Size(55, 15)
        Me.Label16.TabIndex = 92
        Me.Label16.Text = "INPS"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label17
        '
        Me.Label17.BackColor = System.Drawing.SystemColors.Control
        Me.Label17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label17.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label17.Location = New System.Drawing.Point(149, 58)
        Me.Label17.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label17.Name = "Label17"
        Me.Label17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label17.Size = New System.Drawing.Size(55, 15)
        Me.Label17.TabIndex = 91
        Me.Label17.Text = "INAIL"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.SystemColors.Control
        Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label18.Location = New System.Drawing.Point(588, 20)
        Me.Label18.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(108, 15)
        Me.Label18.TabIndex = 90
        Me.Label18.Text = "Employee"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.SystemColors.Control
        Me.Label19.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label19.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label19.Location = New System.Drawing.Point(480, 20)
        Me.Label19.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label19.Size = New System.Drawing.Size(108, 15)
        Me.Label19.TabIndex = 89
        Me.Label19.Text = "Rate - Perc."
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.SystemColors.Control
        Me.Label20.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label20.Location = New System.Drawing.Point(696, 20)
        Me.Label20.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label20.Size = New System.Drawing.Size(108, 15)
        Me.Label20.TabIndex = 88
        Me.Label20.Text = "NGO"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.SystemColors.Control
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label21.Location = New System.Drawing.Point(804, 20)
        Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(108, 15)
        Me.Label21.TabIndex = 87
        Me.Label21.Text = "Total"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(192, 20)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(108, 15)
        Me.Label10.TabIndex = 86
        Me.Label10.Text = "Ratable"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label14
        '
        Me.Label14.BackColor = System.Drawing.SystemColors.Control
        Me.Label14.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label14.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label14.Location = New System.Drawing.Point(299, 20)
        Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label14.Size = New System.Drawing.Size(73, 15)
        Me.Label14.TabIndex = 85
        Me.Label14.Text = "Rate"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ImpIrpef7
        '
        Me.ImpIrpef7.AcceptsReturn = True
        Me.ImpIrpef7.BackColor = System.Drawing.SystemColors.Window
        Me.ImpIrpef7.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ImpIrpef7.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ImpIrpef7.Location = New System.Drawing.Point(557, 607)
        Me.ImpIrpef7.Margin = New System.Windows.Forms.Padding(4)
        Me.ImpIrpef7.MaxLength = 0
        Me.ImpIrpef7.Name = "ImpIrpef7"
        Me.ImpIrpef7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ImpIrpef7.Size = New System.Drawing.Size(96, 20)
        Me.ImpIrpef7.TabIndex = 44
        Me.ImpIrpef7.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ImpIrpef6
        '
        Me.ImpIrpef6.AcceptsReturn = True
        Me.ImpIrpef6.BackColor = System.Drawing.SystemColors.Window
        Me.ImpIrpef6.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ImpIrpef6.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ImpIrpef6.Location = New System.Drawing.Point(557, 586)
        Me.ImpIrpef6.Margin = New System.Windows.Forms.Padding(4)
        Me.ImpIrpef6.MaxLength = 0
        Me.ImpIrpef6.Name = "ImpIrpef6"
        Me.ImpIrpef6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ImpIrpef6.Size = New System.Drawing.Size(96, 20)
        Me.ImpIrpef6.TabIndex = 42
        Me.ImpIrpef6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ImpIrpef5
        '
        Me.ImpIrpef5.AcceptsReturn = True
        Me.ImpIrpef5.BackColor = System.Drawing.SystemColors.Window
        Me.ImpIrpef5.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ImpIrpef5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ImpIrpef5.Location = New System.Drawing.Point(557, 565)
        Me.ImpIrpef5.Margin = New System.Windows.Forms.Padding(4)
        Me.ImpIrpef5.MaxLength = 0
        Me.ImpIrpef5.Name = "ImpIrpef5"
        Me.ImpIrpef5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ImpIrpef5.Size = New System.Drawing.Size(96, 20)
        Me.ImpIrpef5.TabIndex = 40
        Me.ImpIrpef5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ImpIrpef4
        '
        Me.ImpIrpef4.AcceptsReturn = True
        Me.ImpIrpef4.BackColor = System.Drawing.SystemColors.Window
        Me.ImpIrpef4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ImpIrpef4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ImpIrpef4.Location = New System.Drawing.Point(557, 544)
        Me.ImpIrpef4.Margin = New System.Windows.Forms.Padding(4)
        Me.ImpIrpef4.MaxLength = 0
        Me.ImpIrpef4.Name = "ImpIrpef4"
        Me.ImpIrpef4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ImpIrpef4.Size = New System.Drawing.Size(96, 20)
        Me.ImpIrpef4.TabIndex = 38
        Me.ImpIrpef4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ImpIrpef3
        '
        Me.ImpIrpef3.AcceptsReturn = True
        Me.ImpIrpef3.BackColor = System.Drawing.SystemColors.Window
        Me.ImpIrpef3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ImpIrpef3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ImpIrpef3.Location = New System.Drawing.Point(557, 523)
        Me.ImpIrpef3.Margin = New System.Windows.Forms.Padding(4)
        Me.ImpIrpef3.MaxLength = 0
        Me.ImpIrpef3.Name = "ImpIrpef3"
        Me.ImpIrpef3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ImpIrpef3.Size = New System.Drawing.Size(96, 20)
        Me.ImpIrpef3.TabIndex = 36
        Me.ImpIrpef3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ImpIrpef0
        '
        Me.ImpIrpef0.AcceptsReturn = True
        Me.ImpIrpef0.BackColor = System.Drawing.SystemColors.Window
        Me.ImpIrpef0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ImpIrpef0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ImpIrpef0.Location = New System.Drawing.Point(557, 460)
        Me.ImpIrpef0.Margin = New System.Windows.Forms.Padding(4)
        Me.ImpIrpef0.MaxLength = 0
        Me.ImpIrpef0.Name = "ImpIrpef0"
        Me.ImpIrpef0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ImpIrpef0.Size = New System.Drawing.Size(96, 20)
        Me.ImpIrpef0.TabIndex = 30
        Me.ImpIrpef0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ImpIrpef1
        '
        Me.ImpIrpef1.AcceptsReturn = True
        Me.ImpIrpef1.BackColor = System.Drawing.SystemColors.Window
        Me.ImpIrpef1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ImpIrpef1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ImpIrpef1.Location = New System.Drawing.Point(557, 481)
        Me.ImpIrpef1.Margin = New System.Windows.Forms.Padding(4)
        Me.ImpIrpef1.MaxLength = 0
        Me.ImpIrpef1.Name = "ImpIrpef1"
        Me.ImpIrpef1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ImpIrpef1.Size = New System.Drawing.Size(96, 20)
        Me.ImpIrpef1.TabIndex = 32
        Me.ImpIrpef1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ImpIrpef2
        '
        Me.ImpIrpef2.AcceptsReturn = True
        Me.ImpIrpef2.BackColor = System.Drawing.SystemColors.Window
        Me.ImpIrpef2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ImpIrpef2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ImpIrpef2.Location = New System.Drawing.Point(557, 502)
        Me.ImpIrpef2.Margin = New System.Windows.Forms.Padding(4)
        Me.ImpIrpef2.MaxLength = 0
        Me.ImpIrpef2.Name = "ImpIrpef2"
        Me.ImpIrpef2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ImpIrpef2.Size = New System.Drawing.Size(96, 20)
        Me.ImpIrpef2.TabIndex = 34
        Me.ImpIrpef2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Databusta
        '
        Me.Databusta.AcceptsReturn = True
        Me.Databusta.BackColor = System.Drawing.Color.White
        Me.Databusta.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Databusta.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Databusta.Location = New System.Drawing.Point(796, 39)
        Me.Databusta.Margin = New System.Windows.Forms.Padding(4)
        Me.Databusta.MaxLength = 0
        Me.Databusta.Name = "Databusta"
        Me.Databusta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Databusta.Size = New System.Drawing.Size(85, 20)
        Me.Databusta.TabIndex = 2
        Me.Databusta.TabStop = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.Option12)
        Me.Frame1.Controls.Add(Me.Option11)
        Me.Frame1.Controls.Add(Me.Option10)
        Me.Frame1.Controls.Add(Me.Eurodepositi)
        Me.Frame1.Controls.Add(Me.Ref_Nr)
        Me.Frame1.Controls.Add(Me.Command3)
        Me.Frame1.Controls.Add(Me.TotaleImponibile)
        Me.Frame1.Controls.Add(Me.DataGrid1)
        Me.Frame1.Controls.Add(Me.DataCombo2)
        Me.Frame1.Controls.Add(Me.DCBItem)
        Me.Frame1.Controls.Add(Me.Label29)
        Me.Frame1.Controls.Add(Me.Label24)
        Me.Frame1.Controls.Add(Me.Label2)
        Me.Frame1.Controls.Add(Me.Label9)
        Me.Frame1.Controls.Add(Me.Label11)
        Me.Frame1.Controls.Add(Me.Label12)
        Me.Frame1.Controls.Add(Me.Label13)
        Me.Frame1.Controls.Add(Me.Label44)
        Me.Frame1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Frame1.Location = New System.Drawing.Point(1, 110)
        Me.Frame1.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(1303, 228)
        Me.Frame1.TabIndex = 59
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Fees"
        Me.Frame1.Visible = False
        '
        'Option12
        '
        Me.Option12.BackColor = System.Drawing.SystemColors.Control
        Me.Option12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option12.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option12.Location = New System.Drawing.Point(658, 23)
        Me.Option12.Margin = New System.Windows.Forms.Padding(4)
        Me.Option12.Name = "Option12"
        Me.Option12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option12.Size = New System.Drawing.Size(23, 15)
        Me.Option12.TabIndex = 100
        Me.Option12.TabStop = True
        Me.Option12.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Option12.UseVisualStyleBackColor = False
        '
        'Option11
        '
        Me.Option11.BackColor = System.Drawing.SystemColors.Control
        Me.Option11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option11.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option11.Location = New System.Drawing.Point(552, 23)
        Me.Option11.Margin = New System.Windows.Forms.Padding(4)
        Me.Option11.Name = "Option11"
        Me.Option11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option11.Size = New System.Drawing.Size(23, 15)
        Me.Option11.TabIndex = 99
        Me.Option11.TabStop = True
        Me.Option11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Option11.UseVisualStyleBackColor = False
        '
        'Option10
        '
        Me.Option10.BackColor = System.Drawing.SystemColors.Control
        Me.Option10.Checked = True
        Me.Option10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Option10.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Option10.Location = New System.Drawing.Point(424, 23)
        Me.Option10.Margin = New System.Windows.Forms.Padding(4)
        Me.Option10.Name = "Option10"
        Me.Option10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Option10.Size = New System.Drawing.Size(23, 15)
        Me.Option10.TabIndex = 98
        Me.Option10.TabStop = True
        Me.Option10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.Option10.UseVisualStyleBackColor = False
        '
        'Eurodepositi
        '
        Me.Eurodepositi.AcceptsReturn = True
        Me.Eurodepositi.BackColor = System.Drawing.SystemColors.Window
        Me.Eurodepositi.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Eurodepositi.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Eurodepositi.Location = New System.Drawing.Point(42, 61)
        Me.Eurodepositi.Margin = New System.Windows.Forms.Padding(4)
        Me.Eurodepositi.MaxLength = 0
        Me.Eurodepositi.Name = "Eurodepositi"
        Me.Eurodepositi.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Eurodepositi.Size = New System.Drawing.Size(100, 20)
        Me.Eurodepositi.TabIndex = 2
        Me.Eurodepositi.TabStop = False
        Me.Eurodepositi.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Ref_Nr
        '
        Me.Ref_Nr.AcceptsReturn = True
        Me.Ref_Nr.BackColor = System.Drawing.SystemColors.Window
        Me.Ref_Nr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Ref_Nr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Ref_Nr.Location = New System.Drawing.Point(768, 61)
        Me.Ref_Nr.Margin = New System.Windows.Forms.Padding(4)
        Me.Ref_Nr.MaxLength = 50
        Me.Ref_Nr.Name = "Ref_Nr"
        Me.Ref_Nr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Ref_Nr.Size = New System.Drawing.Size(335, 20)
        Me.Ref_Nr.TabIndex = 5
        Me.Ref_Nr.TabStop = False
        '
        'Command3
        '
        Me.Command3.BackColor = System.Drawing.SystemColors.Control
        Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command3.Image = CType(resources.GetObject("Command3.Image"), System.Drawing.Image)
        Me.Command3.Location = New System.Drawing.Point(1212, 33)
        Me.Command3.Margin = New System.Windows.Forms.Padding(4)
        Me.Command3.Name = "Command3"
        Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command3.Size = New System.Drawing.Size(81, 46)
        Me.Command3.TabIndex = 60
        Me.Command3.TabStop = False
        Me.Command3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command3.UseVisualStyleBackColor = False
        '
        'TotaleImponibile
        '
        Me.TotaleImponibile.AcceptsReturn = True
        Me.TotaleImponibile.BackColor = System.Drawing.SystemColors.Window
        Me.TotaleImponibile.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TotaleImponibile.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TotaleImponibile.Location = New System.Drawing.Point(120, 20)
        Me.TotaleImponibile.Margin = New System.Windows.Forms.Padding(4)
        Me.TotaleImponibile.MaxLength = 0
        Me.TotaleImponibile.Name = "TotaleImponibile"
        Me.TotaleImponibile.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TotaleImponibile.Size = New System.Drawing.Size(117, 20)
        Me.TotaleImponibile.TabIndex = 0
        Me.TotaleImponibile.TabStop = False
        Me.TotaleImponibile.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DataGrid1
        '
        Me.DataGrid1.AllowUserToAddRows = False
        Me.DataGrid1.AllowUserToDeleteRows = False
        Me.DataGrid1.AllowUserToOrderColumns = True
        Me.DataGrid1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataGrid1.ColumnHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid1.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Window
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[False]
        Me.DataGrid1.DefaultCellStyle = DataGridViewCellStyle2
        Me.DataGrid1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditProgrammatically
        Me.DataGrid1.Location = New System.Drawing.Point(12, 83)
        Me.DataGrid1.Margin = New System.Windows.Forms.Padding(4)
        Me.DataGrid1.Name = "DataGrid1"
        Me.DataGrid1.ReadOnly = True
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle3.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle3.SelectionBackColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle3.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataGrid1.RowHeadersDefaultCellStyle = DataGridViewCellStyle3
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
        Me.DataGrid1.Size = New System.Drawing.Size(1281, 139)
        Me.DataGrid1.StandardTab = True
        Me.DataGrid1.TabIndex = 61
        Me.DataGrid1.TabStop = False
        Me.DataGrid1.VirtualMode = True
        '
        'DataCombo2
        '
        Me.DataCombo2.FormattingEnabled = True
        Me.DataCombo2.Location = New System.Drawing.Point(240, 61)
        Me.DataCombo2.Margin = New System.Windows.Forms.Padding(4)
        Me.DataCombo2.Name = "DataCombo2"
        Me.DataCombo2.Size = New System.Drawing.Size(457, 21)
        Me.DataCombo2.TabIndex = 3
        '
        'DCBItem
        '
        Me.DCBItem.FormattingEnabled = True
        Me.DCBItem.Location = New System.Drawing.Point(120, 40)
        Me.DCBItem.Margin = New System.Windows.Forms.Padding(4)
        Me.DCBItem.Name = "DCBItem"
        Me.DCBItem.Size = New System.Drawing.Size(577, 21)
        Me.DCBItem.TabIndex = 1
        '
        'Label29
        '
        Me.Label29.BackColor = System.Drawing.SystemColors.Control
        Me.Label29.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label29.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label29.Location = New System.Drawing.Point(291, 23)
        Me.Label29.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label29.Name = "Label29"
        Me.Label29.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label29.Size = New System.Drawing.Size(133, 15)
        Me.Label29.TabIndex = 103
        Me.Label29.Text = "View: Digit B.Items"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label24
        '
        Me.Label24.BackColor = System.Drawing.SystemColors.Control
        Me.Label24.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label24.Location = New System.Drawing.Point(447, 23)
        Me.Label24.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label24.Name = "Label24"
        Me.Label24.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label24.Size = New System.Drawing.Size(105, 15)
        Me.Label24.TabIndex = 102
        Me.Label24.Text = "Project A ----> Z"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(575, 23)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(83, 15)
        Me.Label2.TabIndex = 101
        Me.Label2.Text = "Clear filters"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(11, 43)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(140, 15)
        Me.Label9.TabIndex = 68
        Me.Label9.Text = "Budget Item"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(11, 64)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(30, 15)
        Me.Label11.TabIndex = 67
        Me.Label11.Text = "Euro"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label12
        '
        Me.Label12.BackColor = System.Drawing.SystemColors.Control
        Me.Label12.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label12.Location = New System.Drawing.Point(144, 64)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label12.Size = New System.Drawing.Size(97, 15)
        Me.Label12.TabIndex = 66
        Me.Label12.Text = "Description"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(703, 64)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(65, 15)
        Me.Label13.TabIndex = 65
        Me.Label13.Text = "Ref nr"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label44
        '
        Me.Label44.BackColor = System.Drawing.SystemColors.Control
        Me.Label44.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label44.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label44.Location = New System.Drawing.Point(11, 23)
        Me.Label44.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label44.Name = "Label44"
        Me.Label44.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label44.Size = New System.Drawing.Size(140, 15)
        Me.Label44.TabIndex = 64
        Me.Label44.Text = "Total Taxable"
        Me.Label44.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'NrPr
        '
        Me.NrPr.AcceptsReturn = True
        Me.NrPr.BackColor = System.Drawing.SystemColors.Window
        Me.NrPr.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NrPr.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NrPr.Location = New System.Drawing.Point(663, 81)
        Me.NrPr.Margin = New System.Windows.Forms.Padding(4)
        Me.NrPr.MaxLength = 50
        Me.NrPr.Name = "NrPr"
        Me.NrPr.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NrPr.Size = New System.Drawing.Size(128, 20)
        Me.NrPr.TabIndex = 7
        '
        'Label30
        '
        Me.Label30.BackColor = System.Drawing.SystemColors.Control
        Me.Label30.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label30.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label30.Location = New System.Drawing.Point(615, 84)
        Me.Label30.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label30.Name = "Label30"
        Me.Label30.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label30.Size = New System.Drawing.Size(48, 15)
        Me.Label30.TabIndex = 105
        Me.Label30.Text = "Pr.Nt."
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Command7
        '
        Me.Command7.BackColor = System.Drawing.SystemColors.Control
        Me.Command7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command7.Image = CType(resources.GetObject("Command7.Image"), System.Drawing.Image)
        Me.Command7.Location = New System.Drawing.Point(1152, 568)
        Me.Command7.Margin = New System.Windows.Forms.Padding(4)
        Me.Command7.Name = "Command7"
        Me.Command7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command7.Size = New System.Drawing.Size(151, 60)
        Me.Command7.TabIndex = 58
        Me.Command7.TabStop = False
        Me.Command7.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command7.UseVisualStyleBackColor = False
        '
        'DataReport
        '
        Me.DataReport.AcceptsReturn = True
        Me.DataReport.BackColor = System.Drawing.Color.White
        Me.DataReport.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.DataReport.ForeColor = System.Drawing.SystemColors.WindowText
        Me.DataReport.Location = New System.Drawing.Point(980, 39)
        Me.DataReport.Margin = New System.Windows.Forms.Padding(4)
        Me.DataReport.MaxLength = 0
        Me.DataReport.Name = "DataReport"
        Me.DataReport.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.DataReport.Size = New System.Drawing.Size(85, 20)
        Me.DataReport.TabIndex = 3
        Me.DataReport.TabStop = False
        '
        'Combo4
        '
        Me.Combo4.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Combo4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Combo4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo4.Location = New System.Drawing.Point(885, 81)
        Me.Combo4.Margin = New System.Windows.Forms.Padding(4)
        Me.Combo4.Name = "Combo4"
        Me.Combo4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo4.Size = New System.Drawing.Size(85, 21)
        Me.Combo4.TabIndex = 8
        Me.Combo4.TabStop = False
        Me.Combo4.Text = "Euro"
        '
        'Combo1
        '
        Me.Combo1.BackColor = System.Drawing.SystemColors.Window
        Me.Combo1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Combo1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo1.Location = New System.Drawing.Point(538, 39)
        Me.Combo1.Margin = New System.Windows.Forms.Padding(4)
        Me.Combo1.Name = "Combo1"
        Me.Combo1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo1.Size = New System.Drawing.Size(160, 21)
        Me.Combo1.TabIndex = 1
        Me.Combo1.TabStop = False
        '
        'ArrAttuale
        '
        Me.ArrAttuale.AcceptsReturn = True
        Me.ArrAttuale.BackColor = System.Drawing.SystemColors.Window
        Me.ArrAttuale.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ArrAttuale.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ArrAttuale.Location = New System.Drawing.Point(1250, 481)
        Me.ArrAttuale.Margin = New System.Windows.Forms.Padding(4)
        Me.ArrAttuale.MaxLength = 0
        Me.ArrAttuale.Name = "ArrAttuale"
        Me.ArrAttuale.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ArrAttuale.Size = New System.Drawing.Size(53, 20)
        Me.ArrAttuale.TabIndex = 48
        Me.ArrAttuale.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'ArrPrecedente
        '
        Me.ArrPrecedente.AcceptsReturn = True
        Me.ArrPrecedente.BackColor = System.Drawing.SystemColors.Window
        Me.ArrPrecedente.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.ArrPrecedente.ForeColor = System.Drawing.SystemColors.WindowText
        Me.ArrPrecedente.Location = New System.Drawing.Point(1250, 460)
        Me.ArrPrecedente.Margin = New System.Windows.Forms.Padding(4)
        Me.ArrPrecedente.MaxLength = 0
        Me.ArrPrecedente.Name = "ArrPrecedente"
        Me.ArrPrecedente.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ArrPrecedente.Size = New System.Drawing.Size(53, 20)
        Me.ArrPrecedente.TabIndex = 47
        Me.ArrPrecedente.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.EmolumentoNetto)
        Me.Frame3.Controls.Add(Me.NumeroTransazione)
        Me.Frame3.Controls.Add(Me.Command2)
        Me.Frame3.Controls.Add(Me.NettoInBusta)
        Me.Frame3.Controls.Add(Me.Label34)
        Me.Frame3.Controls.Add(Me.Label35)
        Me.Frame3.Controls.Add(Me.Label28)
        Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3.Location = New System.Drawing.Point(770, 505)
        Me.Frame3.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(364, 123)
        Me.Frame3.TabIndex = 51
        Me.Frame3.TabStop = False
        Me.Frame3.Visible = False
        '
        'EmolumentoNetto
        '
        Me.EmolumentoNetto.AcceptsReturn = True
        Me.EmolumentoNetto.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.EmolumentoNetto.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.EmolumentoNetto.ForeColor = System.Drawing.SystemColors.WindowText
        Me.EmolumentoNetto.Location = New System.Drawing.Point(226, 29)
        Me.EmolumentoNetto.Margin = New System.Windows.Forms.Padding(4)
        Me.EmolumentoNetto.MaxLength = 0
        Me.EmolumentoNetto.Name = "EmolumentoNetto"
        Me.EmolumentoNetto.ReadOnly = True
        Me.EmolumentoNetto.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.EmolumentoNetto.Size = New System.Drawing.Size(128, 20)
        Me.EmolumentoNetto.TabIndex = 54
        Me.EmolumentoNetto.TabStop = False
        Me.EmolumentoNetto.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'NumeroTransazione
        '
        Me.NumeroTransazione.AcceptsReturn = True
        Me.NumeroTransazione.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.NumeroTransazione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NumeroTransazione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NumeroTransazione.Location = New System.Drawing.Point(21, 94)
        Me.NumeroTransazione.Margin = New System.Windows.Forms.Padding(4)
        Me.NumeroTransazione.MaxLength = 0
        Me.NumeroTransazione.Name = "NumeroTransazione"
        Me.NumeroTransazione.ReadOnly = True
        Me.NumeroTransazione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NumeroTransazione.Size = New System.Drawing.Size(128, 20)
        Me.NumeroTransazione.TabIndex = 53
        Me.NumeroTransazione.TabStop = False
        Me.NumeroTransazione.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
        Me.Command2.Location = New System.Drawing.Point(203, 57)
        Me.Command2.Margin = New System.Windows.Forms.Padding(4)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(151, 60)
        Me.Command2.TabIndex = 49
        Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command2.UseVisualStyleBackColor = False
        '
        'NettoInBusta
        '
        Me.NettoInBusta.AcceptsReturn = True
        Me.NettoInBusta.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.NettoInBusta.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.NettoInBusta.ForeColor = System.Drawing.SystemColors.WindowText
        Me.NettoInBusta.Location = New System.Drawing.Point(226, 9)
        Me.NettoInBusta.Margin = New System.Windows.Forms.Padding(4)
        Me.NettoInBusta.MaxLength = 0
        Me.NettoInBusta.Name = "NettoInBusta"
        Me.NettoInBusta.ReadOnly = True
        Me.NettoInBusta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.NettoInBusta.Size = New System.Drawing.Size(128, 20)
        Me.NettoInBusta.TabIndex = 52
        Me.NettoInBusta.TabStop = False
        Me.NettoInBusta.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label34
        '
        Me.Label34.BackColor = System.Drawing.SystemColors.Control
        Me.Label34.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label34.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label34.Location = New System.Drawing.Point(78, 32)
        Me.Label34.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label34.Name = "Label34"
        Me.Label34.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label34.Size = New System.Drawing.Size(140, 15)
        Me.Label34.TabIndex = 57
        Me.Label34.Text = "Net fee"
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label35
        '
        Me.Label35.BackColor = System.Drawing.SystemColors.Control
        Me.Label35.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label35.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label35.Location = New System.Drawing.Point(18, 76)
        Me.Label35.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label35.Name = "Label35"
        Me.Label35.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label35.Size = New System.Drawing.Size(128, 15)
        Me.Label35.TabIndex = 56
        Me.Label35.Text = "Transaction Nr."
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label28
        '
        Me.Label28.BackColor = System.Drawing.SystemColors.Control
        Me.Label28.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label28.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label28.Location = New System.Drawing.Point(78, 11)
        Me.Label28.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label28.Name = "Label28"
        Me.Label28.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label28.Size = New System.Drawing.Size(140, 15)
        Me.Label28.TabIndex = 55
        Me.Label28.Text = "Net salary"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'AltreTrattenute
        '
        Me.AltreTrattenute.AcceptsReturn = True
        Me.AltreTrattenute.BackColor = System.Drawing.SystemColors.Window
        Me.AltreTrattenute.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.AltreTrattenute.ForeColor = System.Drawing.SystemColors.WindowText
        Me.AltreTrattenute.Location = New System.Drawing.Point(952, 481)
        Me.AltreTrattenute.Margin = New System.Windows.Forms.Padding(4)
        Me.AltreTrattenute.MaxLength = 0
        Me.AltreTrattenute.Name = "AltreTrattenute"
        Me.AltreTrattenute.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.AltreTrattenute.Size = New System.Drawing.Size(75, 20)
        Me.AltreTrattenute.TabIndex = 46
        Me.AltreTrattenute.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Acconti
        '
        Me.Acconti.AcceptsReturn = True
        Me.Acconti.BackColor = System.Drawing.SystemColors.Window
        Me.Acconti.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Acconti.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Acconti.Location = New System.Drawing.Point(952, 460)
        Me.Acconti.Margin = New System.Windows.Forms.Padding(4)
        Me.Acconti.MaxLength = 0
        Me.Acconti.Name = "Acconti"
        Me.Acconti.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Acconti.Size = New System.Drawing.Size(75, 20)
        Me.Acconti.TabIndex = 45
        Me.Acconti.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'IrpefNetta
        '
        Me.IrpefNetta.AcceptsReturn = True
        Me.IrpefNetta.BackColor = System.Drawing.Color.FromArgb(CType(CType(204, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.IrpefNetta.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.IrpefNetta.ForeColor = System.Drawing.SystemColors.WindowText
        Me.IrpefNetta.Location = New System.Drawing.Point(664, 607)
        Me.IrpefNetta.Margin = New System.Windows.Forms.Padding(4)
        Me.IrpefNetta.MaxLength = 0
        Me.IrpefNetta.Name = "IrpefNetta"
        Me.IrpefNetta.ReadOnly = True
        Me.IrpefNetta.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.IrpefNetta.Size = New System.Drawing.Size(96, 20)
        Me.IrpefNetta.TabIndex = 50
        Me.IrpefNetta.TabStop = False
        Me.IrpefNetta.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'DataCombo1
        '
        Me.DataCombo1.FormattingEnabled = True
        Me.DataCombo1.Location = New System.Drawing.Point(153, 39)
        Me.DataCombo1.Margin = New System.Windows.Forms.Padding(4)
        Me.DataCombo1.Name = "DataCombo1"
        Me.DataCombo1.Size = New System.Drawing.Size(249, 21)
        Me.DataCombo1.TabIndex = 0
        '
        'DcProgetto
        '
        Me.DcProgetto.FormattingEnabled = True
        Me.DcProgetto.Location = New System.Drawing.Point(153, 60)
        Me.DcProgetto.Margin = New System.Windows.Forms.Padding(4)
        Me.DcProgetto.Name = "DcProgetto"
        Me.DcProgetto.Size = New System.Drawing.Size(449, 21)
        Me.DcProgetto.TabIndex = 4
        '
        'ComboSedeAmm
        '
        Me.ComboSedeAmm.FormattingEnabled = True
        Me.ComboSedeAmm.Location = New System.Drawing.Point(449, 81)
        Me.ComboSedeAmm.Margin = New System.Windows.Forms.Padding(4)
        Me.ComboSedeAmm.Name = "ComboSedeAmm"
        Me.ComboSedeAmm.Size = New System.Drawing.Size(153, 21)
        Me.ComboSedeAmm.TabIndex = 6
        '
        'ComboSede
        '
        Me.ComboSede.FormattingEnabled = True
        Me.ComboSede.Location = New System.Drawing.Point(153, 81)
        Me.ComboSede.Margin = New System.Windows.Forms.Padding(4)
        Me.ComboSede.Name = "ComboSede"
        Me.ComboSede.Size = New System.Drawing.Size(153, 21)
        Me.ComboSede.TabIndex = 5
        '
        'DCIrpef0
        '
        Me.DCIrpef0.FormattingEnabled = True
        Me.DCIrpef0.Location = New System.Drawing.Point(5, 460)
        Me.DCIrpef0.Margin = New System.Windows.Forms.Padding(4)
        Me.DCIrpef0.Name = "DCIrpef0"
        Me.DCIrpef0.Size = New System.Drawing.Size(544, 21)
        Me.DCIrpef0.TabIndex = 29
        '
        'DCIrpef1
        '
        Me.DCIrpef1.FormattingEnabled = True
        Me.DCIrpef1.Location = New System.Drawing.Point(5, 481)
        Me.DCIrpef1.Margin = New System.Windows.Forms.Padding(4)
        Me.DCIrpef1.Name = "DCIrpef1"
        Me.DCIrpef1.Size = New System.Drawing.Size(544, 21)
        Me.DCIrpef1.TabIndex = 31
        '
        'DCIrpef2
        '
        Me.DCIrpef2.FormattingEnabled = True
        Me.DCIrpef2.Location = New System.Drawing.Point(5, 502)
        Me.DCIrpef2.Margin = New System.Windows.Forms.Padding(4)
        Me.DCIrpef2.Name = "DCIrpef2"
        Me.DCIrpef2.Size = New System.Drawing.Size(544, 21)
        Me.DCIrpef2.TabIndex = 33
        '
        'DCIrpef3
        '
        Me.DCIrpef3.FormattingEnabled = True
        Me.DCIrpef3.Location = New System.Drawing.Point(5, 523)
        Me.DCIrpef3.Margin = New System.Windows.Forms.Padding(4)
        Me.DCIrpef3.Name = "DCIrpef3"
        Me.DCIrpef3.Size = New System.Drawing.Size(544, 21)
        Me.DCIrpef3.TabIndex = 35
        '
        'DCIrpef4
        '
        Me.DCIrpef4.FormattingEnabled = True
        Me.DCIrpef4.Location = New System.Drawing.Point(5, 544)
        Me.DCIrpef4.Margin = New System.Windows.Forms.Padding(4)
        Me.DCIrpef4.Name = "DCIrpef4"
        Me.DCIrpef4.Size = New System.Drawing.Size(544, 21)
        Me.DCIrpef4.TabIndex = 37
        '
        'DCIrpef5
        '
        Me.DCIrpef5.FormattingEnabled = True
        Me.DCIrpef5.Location = New System.Drawing.Point(5, 565)
        Me.DCIrpef5.Margin = New System.Windows.Forms.Padding(4)
        Me.DCIrpef5.Name = "DCIrpef5"
        Me.DCIrpef5.Size = New System.Drawing.Size(544, 21)
        Me.DCIrpef5.TabIndex = 39
        '
        'DCIrpef6
        '
        Me.DCIrpef6.FormattingEnabled = True
        Me.DCIrpef6.Location = New System.Drawing.Point(5, 586)
        Me.DCIrpef6.Margin = New System.Windows.Forms.Padding(4)
        Me.DCIrpef6.Name = "DCIrpef6"
        Me.DCIrpef6.Size = New System.Drawing.Size(544, 21)
        Me.DCIrpef6.TabIndex = 41
        '
        'DCIrpef7
        '
        Me.DCIrpef7.FormattingEnabled = True
        Me.DCIrpef7.Location = New System.Drawing.Point(5, 607)
        Me.DCIrpef7.Margin = New System.Windows.Forms.Padding(4)
        Me.DCIrpef7.Name = "DCIrpef7"
        Me.DCIrpef7.Size = New System.Drawing.Size(544, 21)
        Me.DCIrpef7.TabIndex = 43
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(410, 42)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(129, 15)
        Me.Label3.TabIndex = 83
        Me.Label3.Text = "Debit or Credit"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(708, 42)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(87, 15)
        Me.Label4.TabIndex = 82
        Me.Label4.Text = "Payslip Date"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label36
        '
        Me.Label36.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label36.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label36.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label36.ForeColor = System.Drawing.Color.White
        Me.Label36.Location = New System.Drawing.Point(-204, 0)
        Me.Label36.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label36.Name = "Label36"
        Me.Label36.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label36.Size = New System.Drawing.Size(1717, 31)
        Me.Label36.TabIndex = 81
        Me.Label36.Text = "Payslip Management"
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label37
        '
        Me.Label37.BackColor = System.Drawing.SystemColors.Control
        Me.Label37.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label37.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label37.Location = New System.Drawing.Point(890, 42)
        Me.Label37.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label37.Name = "Label37"
        Me.Label37.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label37.Size = New System.Drawing.Size(87, 15)
        Me.Label37.TabIndex = 80
        Me.Label37.Text = "Report Date"
        Me.Label37.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(12, 84)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(119, 15)
        Me.Label5.TabIndex = 79
        Me.Label5.Text = "Branch"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label38
        '
        Me.Label38.BackColor = System.Drawing.SystemColors.Control
        Me.Label38.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label38.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label38.Location = New System.Drawing.Point(12, 63)
        Me.Label38.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label38.Name = "Label38"
        Me.Label38.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label38.Size = New System.Drawing.Size(119, 15)
        Me.Label38.TabIndex = 78
        Me.Label38.Text = "Project"
        Me.Label38.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(821, 84)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(65, 15)
        Me.Label7.TabIndex = 77
        Me.Label7.Text = "Currency"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(12, 42)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(119, 15)
        Me.Label1.TabIndex = 76
        Me.Label1.Text = "Staff"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(314, 84)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(133, 15)
        Me.Label6.TabIndex = 75
        Me.Label6.Text = "Field"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label31
        '
        Me.Label31.BackColor = System.Drawing.SystemColors.Control
        Me.Label31.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label31.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label31.Location = New System.Drawing.Point(1037, 484)
        Me.Label31.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label31.Name = "Label31"
        Me.Label31.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label31.Size = New System.Drawing.Size(215, 15)
        Me.Label31.TabIndex = 74
        Me.Label31.Text = "Rounding Current"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(1037, 463)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(215, 15)
        Me.Label8.TabIndex = 73
        Me.Label8.Text = "Rounding previous"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label27
        '
        Me.Label27.BackColor = System.Drawing.SystemColors.Control
        Me.Label27.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label27.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label27.Location = New System.Drawing.Point(664, 484)
        Me.Label27.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label27.Name = "Label27"
        Me.Label27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label27.Size = New System.Drawing.Size(279, 15)
        Me.Label27.TabIndex = 72
        Me.Label27.Text = "Other deductions for prepaid expenses"
        Me.Label27.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label26
        '
        Me.Label26.BackColor = System.Drawing.SystemColors.Control
        Me.Label26.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label26.Location = New System.Drawing.Point(664, 463)
        Me.Label26.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label26.Name = "Label26"
        Me.Label26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label26.Size = New System.Drawing.Size(279, 15)
        Me.Label26.TabIndex = 71
        Me.Label26.Text = "Advance"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label25
        '
        Me.Label25.BackColor = System.Drawing.SystemColors.Control
        Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label25.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label25.Location = New System.Drawing.Point(664, 591)
        Me.Label25.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label25.Name = "Label25"
        Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label25.Size = New System.Drawing.Size(97, 15)
        Me.Label25.TabIndex = 70
        Me.Label25.Text = "Net income tax"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label40
        '
        Me.Label40.BackColor = System.Drawing.SystemColors.Control
        Me.Label40.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label40.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label40.Location = New System.Drawing.Point(2, 445)
        Me.Label40.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label40.Name = "Label40"
        Me.Label40.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label40.Size = New System.Drawing.Size(129, 15)
        Me.Label40.TabIndex = 69
        Me.Label40.Text = "Tax Deductions"
        Me.Label40.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Gestionebustepagadipendentiinserimento_14
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1305, 631)
        Me.Controls.Add(Me.NrPr)
        Me.Controls.Add(Me.Label30)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.ImpIrpef7)
        Me.Controls.Add(Me.ImpIrpef6)
        Me.Controls.Add(Me.ImpIrpef5)
        Me.Controls.Add(Me.ImpIrpef4)
        Me.Controls.Add(Me.ImpIrpef3)
        Me.Controls.Add(Me.ImpIrpef0)
        Me.Controls.Add(Me.ImpIrpef1)
        Me.Controls.Add(Me.ImpIrpef2)
        Me.Controls.Add(Me.Databusta)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Command7)
        Me.Controls.Add(Me.DataReport)
        Me.Controls.Add(Me.Combo4)
        Me.Controls.Add(Me.Combo1)
        Me.Controls.Add(Me.ArrAttuale)
        Me.Controls.Add(Me.ArrPrecedente)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.AltreTrattenute)
        Me.Controls.Add(Me.Acconti)
        Me.Controls.Add(Me.IrpefNetta)
        Me.Controls.Add(Me.DataCombo1)
        Me.Controls.Add(Me.DcProgetto)
        Me.Controls.Add(Me.ComboSedeAmm)
        Me.Controls.Add(Me.ComboSede)
        Me.Controls.Add(Me.DCIrpef0)
        Me.Controls.Add(Me.DCIrpef1)
        Me.Controls.Add(Me.DCIrpef2)
        Me.Controls.Add(Me.DCIrpef3)
        Me.Controls.Add(Me.DCIrpef4)
        Me.Controls.Add(Me.DCIrpef5)
        Me.Controls.Add(Me.DCIrpef6)
        Me.Controls.Add(Me.DCIrpef7)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label36)
        Me.Controls.Add(Me.Label37)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label38)
        Me.Controls.Add(Me.Label7)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label6)
        Me.Controls.Add(Me.Label31)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label27)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.Label40)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, 23)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.Name = "Gestionebustepagadipendentiinserimento_14"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = """Prireno - Civic Ledger Payroll Desk"""
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        CType(Me.DataGrid1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Frame3.ResumeLayout(False)
        Me.Frame3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
