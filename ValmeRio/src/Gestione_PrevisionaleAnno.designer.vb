Partial Class Gestione_PrevisionaleAnno
    Inherits System.Windows.Forms.Form
#Region "Codice generato da Progettazione Windows Form "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()

        'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
        'Può essere modificata in Progettazione Windows Form.  
        'Non modificarla mediante l'editor del codice.
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Gestione_PrevisionaleAnno))
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Command63 = New System.Windows.Forms.Button()
        Me.Command37 = New System.Windows.Forms.Button()
        Me.Command17 = New System.Windows.Forms.Button()
        Me.Command1 = New System.Windows.Forms.Button()
        Me.Successivo = New System.Windows.Forms.TextBox()
        Me.Precedente = New System.Windows.Forms.TextBox()
        Me.TotaleAnno = New System.Windows.Forms.TextBox()
        Me.Mese11 = New System.Windows.Forms.TextBox()
        Me.Mese10 = New System.Windows.Forms.TextBox()
        Me.Mese9 = New System.Windows.Forms.TextBox()
        Me.Mese8 = New System.Windows.Forms.TextBox()
        Me.Mese7 = New System.Windows.Forms.TextBox()
        Me.Mese6 = New System.Windows.Forms.TextBox()
        Me.Mese5 = New System.Windows.Forms.TextBox()
        Me.Mese4 = New System.Windows.Forms.TextBox()
        Me.Mese3 = New System.Windows.Forms.TextBox()
        Me.Mese2 = New System.Windows.Forms.TextBox()
        Me.Mese1 = New System.Windows.Forms.TextBox()
        Me.Mese0 = New System.Windows.Forms.TextBox()
        Me.anno = New System.Windows.Forms.TextBox()
        Me.CommonDialog1Open = New System.Windows.Forms.OpenFileDialog()
        Me.Tasso = New System.Windows.Forms.TextBox()
        Me.Combo5 = New System.Windows.Forms.ComboBox()
        Me.TotaleBudget = New System.Windows.Forms.TextBox()
        Me.Command7 = New System.Windows.Forms.Button()
        Me.Command4 = New System.Windows.Forms.Button()
        Me.Command3 = New System.Windows.Forms.Button()
        Me.Command5 = New System.Windows.Forms.Button()
        Me.Frame1 = New System.Windows.Forms.GroupBox()
        Me.Command2 = New System.Windows.Forms.Button()
        Me.QuotaLoco0 = New System.Windows.Forms.TextBox()
        Me.QuotaLoco1 = New System.Windows.Forms.TextBox()
        Me.Command8 = New System.Windows.Forms.Button()
        Me.Quota6 = New System.Windows.Forms.TextBox()
        Me.Percen6 = New System.Windows.Forms.TextBox()
        Me.Percen5 = New System.Windows.Forms.TextBox()
        Me.Quota5 = New System.Windows.Forms.TextBox()
        Me.Percen4 = New System.Windows.Forms.TextBox()
        Me.Percen3 = New System.Windows.Forms.TextBox()
        Me.Percen2 = New System.Windows.Forms.TextBox()
        Me.Percen1 = New System.Windows.Forms.TextBox()
        Me.Percen0 = New System.Windows.Forms.TextBox()
        Me.Quota4 = New System.Windows.Forms.TextBox()
        Me.Quota3 = New System.Windows.Forms.TextBox()
        Me.Quota2 = New System.Windows.Forms.TextBox()
        Me.Quota1 = New System.Windows.Forms.TextBox()
        Me.Quota0 = New System.Windows.Forms.TextBox()
        Me.s_budget_attività = New System.Windows.Forms.TextBox()
        Me.s_budgetapproved = New System.Windows.Forms.TextBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.revisione = New System.Windows.Forms.TextBox()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.DCSede = New System.Windows.Forms.ComboBox()
        Me.DCAttivita = New System.Windows.Forms.ComboBox()
        Me.DCBItem = New System.Windows.Forms.ComboBox()
        Me.DCTipoContributo = New System.Windows.Forms.ComboBox()
        Me.DCValute = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Testo27 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.lbl12 = New System.Windows.Forms.Label()
        Me.lbl11 = New System.Windows.Forms.Label()
        Me.lbl10 = New System.Windows.Forms.Label()
        Me.lbl9 = New System.Windows.Forms.Label()
        Me.lbl8 = New System.Windows.Forms.Label()
        Me.lbl7 = New System.Windows.Forms.Label()
        Me.lbl6 = New System.Windows.Forms.Label()
        Me.lbl5 = New System.Windows.Forms.Label()
        Me.lbl4 = New System.Windows.Forms.Label()
        Me.lbl3 = New System.Windows.Forms.Label()
        Me.lbl2 = New System.Windows.Forms.Label()
        Me.lbl1 = New System.Windows.Forms.Label()
        Me.DcBitemOng = New System.Windows.Forms.ComboBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.DataGridAtt = New System.Windows.Forms.DataGridView()
        Me.Frame1.SuspendLayout()
        CType(Me.DataGridAtt, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Command63
        '
        Me.Command63.BackColor = System.Drawing.SystemColors.Control
        Me.Command63.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command63.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command63.Image = CType(resources.GetObject("Command63.Image"), System.Drawing.Image)
        Me.Command63.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command63.Location = New System.Drawing.Point(878, 171)
        Me.Command63.Margin = New System.Windows.Forms.Padding(4)
        Me.Command63.Name = "Command63"
        Me.Command63.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command63.Size = New System.Drawing.Size(118, 50)
        Me.Command63.TabIndex = 81
        Me.Command63.Text = "Sent Funds"
        Me.Command63.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.ToolTip1.SetToolTip(Me.Command63, "Prima di avviare questa procedura caricare i contratti dei collaboratori")
        Me.Command63.UseVisualStyleBackColor = False
        '
        'Command37
        '
        Me.Command37.BackColor = System.Drawing.SystemColors.Control
        Me.Command37.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command37.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command37.Image = CType(resources.GetObject("Command37.Image"), System.Drawing.Image)
        Me.Command37.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command37.Location = New System.Drawing.Point(760, 171)
        Me.Command37.Margin = New System.Windows.Forms.Padding(4)
        Me.Command37.Name = "Command37"
        Me.Command37.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command37.Size = New System.Drawing.Size(118, 50)
        Me.Command37.TabIndex = 79
        Me.Command37.Text = "Revenue/Solders"
        Me.Command37.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.ToolTip1.SetToolTip(Me.Command37, "Prima di avviare questa procedura caricare i contratti dei collaboratori")
        Me.Command37.UseVisualStyleBackColor = False
        '
        'Command17
        '
        Me.Command17.BackColor = System.Drawing.SystemColors.Control
        Me.Command17.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command17.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command17.Image = CType(resources.GetObject("Command17.Image"), System.Drawing.Image)
        Me.Command17.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command17.Location = New System.Drawing.Point(996, 171)
        Me.Command17.Margin = New System.Windows.Forms.Padding(4)
        Me.Command17.Name = "Command17"
        Me.Command17.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command17.Size = New System.Drawing.Size(118, 50)
        Me.Command17.TabIndex = 80
        Me.Command17.Text = "Recovery of exp."
        Me.Command17.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command17.UseVisualStyleBackColor = False
        '
        'Command1
        '
        Me.Command1.BackColor = System.Drawing.SystemColors.Control
        Me.Command1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command1.Image = CType(resources.GetObject("Command1.Image"), System.Drawing.Image)
        Me.Command1.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command1.Location = New System.Drawing.Point(1114, 171)
        Me.Command1.Margin = New System.Windows.Forms.Padding(4)
        Me.Command1.Name = "Command1"
        Me.Command1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command1.Size = New System.Drawing.Size(118, 50)
        Me.Command1.TabIndex = 78
        Me.Command1.Text = "Purchase procedures"
        Me.Command1.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command1.UseVisualStyleBackColor = False
        '
        'Successivo
        '
        Me.Successivo.AcceptsReturn = True
        Me.Successivo.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Successivo.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Successivo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Successivo.Location = New System.Drawing.Point(1197, 146)
        Me.Successivo.Margin = New System.Windows.Forms.Padding(4)
        Me.Successivo.MaxLength = 0
        Me.Successivo.Name = "Successivo"
        Me.Successivo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Successivo.Size = New System.Drawing.Size(85, 20)
        Me.Successivo.TabIndex = 34
        Me.Successivo.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Precedente
        '
        Me.Precedente.AcceptsReturn = True
        Me.Precedente.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Precedente.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Precedente.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Precedente.Location = New System.Drawing.Point(92, 146)
        Me.Precedente.Margin = New System.Windows.Forms.Padding(4)
        Me.Precedente.MaxLength = 0
        Me.Precedente.Name = "Precedente"
        Me.Precedente.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Precedente.Size = New System.Drawing.Size(85, 20)
        Me.Precedente.TabIndex = 74
        Me.Precedente.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TotaleAnno
        '
        Me.TotaleAnno.AcceptsReturn = True
        Me.TotaleAnno.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TotaleAnno.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TotaleAnno.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TotaleAnno.Location = New System.Drawing.Point(484, 39)
        Me.TotaleAnno.Margin = New System.Windows.Forms.Padding(4)
        Me.TotaleAnno.MaxLength = 0
        Me.TotaleAnno.Name = "TotaleAnno"
        Me.TotaleAnno.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TotaleAnno.Size = New System.Drawing.Size(100, 20)
        Me.TotaleAnno.TabIndex = 34
        Me.TotaleAnno.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Mese11
        '
        Me.Mese11.AcceptsReturn = True
        Me.Mese11.BackColor = System.Drawing.SystemColors.Window
        Me.Mese11.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Mese11.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Mese11.Location = New System.Drawing.Point(1112, 146)
        Me.Mese11.Margin = New System.Windows.Forms.Padding(4)
        Me.Mese11.MaxLength = 0
        Me.Mese11.Name = "Mese11"
        Me.Mese11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Mese11.Size = New System.Drawing.Size(85, 20)
        Me.Mese11.TabIndex = 18
        Me.Mese11.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Mese10
        '
        Me.Mese10.AcceptsReturn = True
        Me.Mese10.BackColor = System.Drawing.SystemColors.Window
        Me.Mese10.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Mese10.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Mese10.Location = New System.Drawing.Point(1027, 146)
        Me.Mese10.Margin = New System.Windows.Forms.Padding(4)
        Me.Mese10.MaxLength = 0
        Me.Mese10.Name = "Mese10"
        Me.Mese10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Mese10.Size = New System.Drawing.Size(85, 20)
        Me.Mese10.TabIndex = 17
        Me.Mese10.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Mese9
        '
        Me.Mese9.AcceptsReturn = True
        Me.Mese9.BackColor = System.Drawing.SystemColors.Window
        Me.Mese9.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Mese9.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Mese9.Location = New System.Drawing.Point(942, 146)
        Me.Mese9.Margin = New System.Windows.Forms.Padding(4)
        Me.Mese9.MaxLength = 0
        Me.Mese9.Name = "Mese9"
        Me.Mese9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Mese9.Size = New System.Drawing.Size(85, 20)
        Me.Mese9.TabIndex = 16
        Me.Mese9.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Mese8
        '
        Me.Mese8.AcceptsReturn = True
        Me.Mese8.BackColor = System.Drawing.SystemColors.Window
        Me.Mese8.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Mese8.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Mese8.Location = New System.Drawing.Point(857, 146)
        Me.Mese8.Margin = New System.Windows.Forms.Padding(4)
        Me.Mese8.MaxLength = 0
        Me.Mese8.Name = "Mese8"
        Me.Mese8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Mese8.Size = New System.Drawing.Size(85, 20)
        Me.Mese8.TabIndex = 15
        Me.Mese8.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Mese7
        '
        Me.Mese7.AcceptsReturn = True
        Me.Mese7.BackColor = System.Drawing.SystemColors.Window
        Me.Mese7.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Mese7.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Mese7.Location = New System.Drawing.Point(772, 146)
        Me.Mese7.Margin = New System.Windows.Forms.Padding(4)
        Me.Mese7.MaxLength = 0
        Me.Mese7.Name = "Mese7"
        Me.Mese7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Mese7.Size = New System.Drawing.Size(85, 20)
        Me.Mese7.TabIndex = 14
        Me.Mese7.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Mese6
        '
        Me.Mese6.AcceptsReturn = True
        Me.Mese6.BackColor = System.Drawing.SystemColors.Window
        Me.Mese6.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Mese6.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Mese6.Location = New System.Drawing.Point(687, 146)
        Me.Mese6.Margin = New System.Windows.Forms.Padding(4)
        Me.Mese6.MaxLength = 0
        Me.Mese6.Name = "Mese6"
        Me.Mese6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Mese6.Size = New System.Drawing.Size(85, 20)
        Me.Mese6.TabIndex = 13
        Me.Mese6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Mese5
        '
        Me.Mese5.AcceptsReturn = True
        Me.Mese5.BackColor = System.Drawing.SystemColors.Window
        Me.Mese5.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Mese5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Mese5.Location = New System.Drawing.Point(602, 146)
        Me.Mese5.Margin = New System.Windows.Forms.Padding(4)
        Me.Mese5.MaxLength = 0
        Me.Mese5.Name = "Mese5"
        Me.Mese5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Mese5.Size = New System.Drawing.Size(85, 20)
        Me.Mese5.TabIndex = 12
        Me.Mese5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Mese4
        '
        Me.Mese4.AcceptsReturn = True
        Me.Mese4.BackColor = System.Drawing.SystemColors.Window
        Me.Mese4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Mese4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Mese4.Location = New System.Drawing.Point(517, 146)
        Me.Mese4.Margin = New System.Windows.Forms.Padding(4)
        Me.Mese4.MaxLength = 0
        Me.Mese4.Name = "Mese4"
        Me.Mese4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Mese4.Size = New System.Drawing.Size(85, 20)
        Me.Mese4.TabIndex = 11
        Me.Mese4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Mese3
        '
        Me.Mese3.AcceptsReturn = True
        Me.Mese3.BackColor = System.Drawing.SystemColors.Window
        Me.Mese3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Mese3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Mese3.Location = New System.Drawing.Point(432, 146)
        Me.Mese3.Margin = New System.Windows.Forms.Padding(4)
        Me.Mese3.MaxLength = 0
        Me.Mese3.Name = "Mese3"
        Me.Mese3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Mese3.Size = New System.Drawing.Size(85, 20)
        Me.Mese3.TabIndex = 10
        Me.Mese3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Mese2
        '
        Me.Mese2.AcceptsReturn = True
        Me.Mese2.BackColor = System.Drawing.SystemColors.Window
        Me.Mese2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Mese2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Mese2.Location = New System.Drawing.Point(347, 146)
        Me.Mese2.Margin = New System.Windows.Forms.Padding(4)
        Me.Mese2.MaxLength = 0
        Me.Mese2.Name = "Mese2"
        Me.Mese2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Mese2.Size = New System.Drawing.Size(85, 20)
        Me.Mese2.TabIndex = 9
        Me.Mese2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Mese1
        '
        Me.Mese1.AcceptsReturn = True
        Me.Mese1.BackColor = System.Drawing.SystemColors.Window
        Me.Mese1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Mese1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Mese1.Location = New System.Drawing.Point(262, 146)
        Me.Mese1.Margin = New System.Windows.Forms.Padding(4)
        Me.Mese1.MaxLength = 0
        Me.Mese1.Name = "Mese1"
        Me.Mese1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Mese1.Size = New System.Drawing.Size(85, 20)
        Me.Mese1.TabIndex = 8
        Me.Mese1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Mese0
        '
        Me.Mese0.AcceptsReturn = True
        Me.Mese0.BackColor = System.Drawing.SystemColors.Window
        Me.Mese0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Mese0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Mese0.Location = New System.Drawing.Point(177, 146)
        Me.Mese0.Margin = New System.Windows.Forms.Padding(4)
        Me.Mese0.MaxLength = 0
        Me.Mese0.Name = "Mese0"
        Me.Mese0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Mese0.Size = New System.Drawing.Size(85, 20)
        Me.Mese0.TabIndex = 7
        Me.Mese0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'anno
        '
        Me.anno.AcceptsReturn = True
        Me.anno.BackColor = System.Drawing.SystemColors.Window
        Me.anno.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.anno.ForeColor = System.Drawing.SystemColors.WindowText
        Me.anno.Location = New System.Drawing.Point(73, 39)
        Me.anno.Margin = New System.Windows.Forms.Padding(4)
        Me.anno.MaxLength = 0
        Me.anno.Name = "anno"
        Me.anno.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.anno.Size = New System.Drawing.Size(64, 20)
        Me.anno.TabIndex = 0
        '
        'Tasso
        '
        Me.Tasso.AcceptsReturn = True
        Me.Tasso.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Tasso.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Tasso.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Tasso.Location = New System.Drawing.Point(947, 39)
        Me.Tasso.Margin = New System.Windows.Forms.Padding(4)
        Me.Tasso.MaxLength = 0
        Me.Tasso.Name = "Tasso"
        Me.Tasso.ReadOnly = True
        Me.Tasso.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Tasso.Size = New System.Drawing.Size(117, 20)
        Me.Tasso.TabIndex = 38
        Me.Tasso.TabStop = False
        Me.Tasso.Text = "1,0000"
        Me.Tasso.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Combo5
        '
        Me.Combo5.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Combo5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Combo5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Combo5.Location = New System.Drawing.Point(675, 39)
        Me.Combo5.Margin = New System.Windows.Forms.Padding(4)
        Me.Combo5.Name = "Combo5"
        Me.Combo5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Combo5.Size = New System.Drawing.Size(96, 21)
        Me.Combo5.TabIndex = 36
        '
        'TotaleBudget
        '
        Me.TotaleBudget.AcceptsReturn = True
        Me.TotaleBudget.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TotaleBudget.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.TotaleBudget.ForeColor = System.Drawing.SystemColors.WindowText
        Me.TotaleBudget.Location = New System.Drawing.Point(1243, 96)
        Me.TotaleBudget.Margin = New System.Windows.Forms.Padding(4)
        Me.TotaleBudget.MaxLength = 0
        Me.TotaleBudget.Name = "TotaleBudget"
        Me.TotaleBudget.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.TotaleBudget.Size = New System.Drawing.Size(100, 20)
        Me.TotaleBudget.TabIndex = 6
        Me.TotaleBudget.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Command7
        '
        Me.Command7.BackColor = System.Drawing.SystemColors.Control
        Me.Command7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command7.Image = CType(resources.GetObject("Command7.Image"), System.Drawing.Image)
        Me.Command7.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command7.Location = New System.Drawing.Point(524, 171)
        Me.Command7.Margin = New System.Windows.Forms.Padding(4)
        Me.Command7.Name = "Command7"
        Me.Command7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command7.Size = New System.Drawing.Size(118, 50)
        Me.Command7.TabIndex = 21
        Me.Command7.TabStop = False
        Me.Command7.Text = "Duplicate"
        Me.Command7.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command7.UseVisualStyleBackColor = False
        '
        'Command4
        '
        Me.Command4.BackColor = System.Drawing.SystemColors.Control
        Me.Command4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command4.Image = CType(resources.GetObject("Command4.Image"), System.Drawing.Image)
        Me.Command4.ImageAlign = System.Drawing.ContentAlignment.TopLeft
        Me.Command4.Location = New System.Drawing.Point(1232, 171)
        Me.Command4.Margin = New System.Windows.Forms.Padding(4)
        Me.Command4.Name = "Command4"
        Me.Command4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command4.Size = New System.Drawing.Size(118, 50)
        Me.Command4.TabIndex = 20
        Me.Command4.TabStop = False
        Me.Command4.Text = "Resume"
        Me.Command4.TextAlign = System.Drawing.ContentAlignment.BottomRight
        Me.Command4.UseVisualStyleBackColor = False
        '
        'Command3
        '
        Me.Command3.BackColor = System.Drawing.SystemColors.Control
        Me.Command3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command3.Image = CType(resources.GetObject("Command3.Image"), System.Drawing.Image)
        Me.Command3.Location = New System.Drawing.Point(642, 171)
        Me.Command3.Margin = New System.Windows.Forms.Padding(4)
        Me.Command3.Name = "Command3"
        Me.Command3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command3.Size = New System.Drawing.Size(118, 50)
        Me.Command3.TabIndex = 19
        Me.Command3.TabStop = False
        Me.Command3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command3.UseVisualStyleBackColor = False
        '
        'Command5
        '
        Me.Command5.BackColor = System.Drawing.SystemColors.Control
        Me.Command5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command5.Image = CType(resources.GetObject("Command5.Image"), System.Drawing.Image)
        Me.Command5.Location = New System.Drawing.Point(406, 171)
        Me.Command5.Margin = New System.Windows.Forms.Padding(4)
        Me.Command5.Name = "Command5"
        Me.Command5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command5.Size = New System.Drawing.Size(118, 50)
        Me.Command5.TabIndex = 19
        Me.Command5.TabStop = False
        Me.Command5.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command5.UseVisualStyleBackColor = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Control
        Me.Frame1.Controls.Add(Me.Command2)
        Me.Frame1.Controls.Add(Me.QuotaLoco0)
        Me.Frame1.Controls.Add(Me.QuotaLoco1)
        Me.Frame1.Controls.Add(Me.Command8)
        Me.Frame1.Controls.Add(Me.Quota6)
        Me.Frame1.Controls.Add(Me.Percen6)
        Me.Frame1.Controls.Add(Me.Percen5)
        Me.Frame1.Controls.Add(Me.Quota5)
        Me.Frame1.Controls.Add(Me.Percen4)
        Me.Frame1.Controls.Add(Me.Percen3)
        Me.Frame1.Controls.Add(Me.Percen2)
        Me.Frame1.Controls.Add(Me.Percen1)
        Me.Frame1.Controls.Add(Me.Percen0)
        Me.Frame1.Controls.Add(Me.Quota4)
        Me.Frame1.Controls.Add(Me.Quota3)
        Me.Frame1.Controls.Add(Me.Quota2)
        Me.Frame1.Controls.Add(Me.Quota1)
        Me.Frame1.Controls.Add(Me.Quota0)
        Me.Frame1.Controls.Add(Me.s_budget_attività)
        Me.Frame1.Controls.Add(Me.s_budgetapproved)
        Me.Frame1.Controls.Add(Me.Label30)
        Me.Frame1.Controls.Add(Me.Label9)
        Me.Frame1.Controls.Add(Me.Label29)
        Me.Frame1.Controls.Add(Me.Label28)
        Me.Frame1.Controls.Add(Me.Label23)
        Me.Frame1.Controls.Add(Me.Label22)
        Me.Frame1.Controls.Add(Me.Label21)
        Me.Frame1.Controls.Add(Me.Label19)
        Me.Frame1.Controls.Add(Me.Label18)
        Me.Frame1.Controls.Add(Me.Label7)
        Me.Frame1.Controls.Add(Me.Label6)
        Me.Frame1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Frame1.Location = New System.Drawing.Point(5, 709)
        Me.Frame1.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(1345, 100)
        Me.Frame1.TabIndex = 10
        Me.Frame1.TabStop = False
        Me.Frame1.Text = "Global Budget"
        '
        'Command2
        '
        Me.Command2.BackColor = System.Drawing.SystemColors.Control
        Me.Command2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command2.Image = CType(resources.GetObject("Command2.Image"), System.Drawing.Image)
        Me.Command2.Location = New System.Drawing.Point(1205, 20)
        Me.Command2.Margin = New System.Windows.Forms.Padding(4)
        Me.Command2.Name = "Command2"
        Me.Command2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command2.Size = New System.Drawing.Size(129, 70)
        Me.Command2.TabIndex = 72
        Me.Command2.TabStop = False
        Me.Command2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command2.UseVisualStyleBackColor = False
        '
        'QuotaLoco0
        '
        Me.QuotaLoco0.AcceptsReturn = True
        Me.QuotaLoco0.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.QuotaLoco0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.QuotaLoco0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.QuotaLoco0.Location = New System.Drawing.Point(864, 66)
        Me.QuotaLoco0.Margin = New System.Windows.Forms.Padding(4)
        Me.QuotaLoco0.MaxLength = 0
        Me.QuotaLoco0.Name = "QuotaLoco0"
        Me.QuotaLoco0.ReadOnly = True
        Me.QuotaLoco0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.QuotaLoco0.Size = New System.Drawing.Size(117, 20)
        Me.QuotaLoco0.TabIndex = 71
        Me.QuotaLoco0.TabStop = False
        Me.QuotaLoco0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'QuotaLoco1
        '
        Me.QuotaLoco1.AcceptsReturn = True
        Me.QuotaLoco1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.QuotaLoco1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.QuotaLoco1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.QuotaLoco1.Location = New System.Drawing.Point(981, 66)
        Me.QuotaLoco1.Margin = New System.Windows.Forms.Padding(4)
        Me.QuotaLoco1.MaxLength = 0
        Me.QuotaLoco1.Name = "QuotaLoco1"
        Me.QuotaLoco1.ReadOnly = True
        Me.QuotaLoco1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.QuotaLoco1.Size = New System.Drawing.Size(64, 20)
        Me.QuotaLoco1.TabIndex = 70
        Me.QuotaLoco1.TabStop = False
        Me.QuotaLoco1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Command8
        '
        Me.Command8.BackColor = System.Drawing.SystemColors.Control
        Me.Command8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Command8.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Command8.Image = CType(resources.GetObject("Command8.Image"), System.Drawing.Image)
        Me.Command8.Location = New System.Drawing.Point(1056, 20)
        Me.Command8.Margin = New System.Windows.Forms.Padding(4)
        Me.Command8.Name = "Command8"
        Me.Command8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Command8.Size = New System.Drawing.Size(129, 70)
        Me.Command8.TabIndex = 69
        Me.Command8.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Command8.UseVisualStyleBackColor = False
        '
        'Quota6
        '
        Me.Quota6.AcceptsReturn = True
        Me.Quota6.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Quota6.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Quota6.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Quota6.Location = New System.Drawing.Point(768, 43)
        Me.Quota6.Margin = New System.Windows.Forms.Padding(4)
        Me.Quota6.MaxLength = 0
        Me.Quota6.Name = "Quota6"
        Me.Quota6.ReadOnly = True
        Me.Quota6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Quota6.Size = New System.Drawing.Size(85, 20)
        Me.Quota6.TabIndex = 67
        Me.Quota6.TabStop = False
        Me.Quota6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Percen6
        '
        Me.Percen6.AcceptsReturn = True
        Me.Percen6.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Percen6.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Percen6.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Percen6.Location = New System.Drawing.Point(768, 66)
        Me.Percen6.Margin = New System.Windows.Forms.Padding(4)
        Me.Percen6.MaxLength = 0
        Me.Percen6.Name = "Percen6"
        Me.Percen6.ReadOnly = True
        Me.Percen6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Percen6.Size = New System.Drawing.Size(85, 20)
        Me.Percen6.TabIndex = 46
        Me.Percen6.TabStop = False
        Me.Percen6.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Percen5
        '
        Me.Percen5.AcceptsReturn = True
        Me.Percen5.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Percen5.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Percen5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Percen5.Location = New System.Drawing.Point(680, 66)
        Me.Percen5.Margin = New System.Windows.Forms.Padding(4)
        Me.Percen5.MaxLength = 0
        Me.Percen5.Name = "Percen5"
        Me.Percen5.ReadOnly = True
        Me.Percen5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Percen5.Size = New System.Drawing.Size(85, 20)
        Me.Percen5.TabIndex = 38
        Me.Percen5.TabStop = False
        Me.Percen5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Quota5
        '
        Me.Quota5.AcceptsReturn = True
        Me.Quota5.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Quota5.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Quota5.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Quota5.Location = New System.Drawing.Point(680, 43)
        Me.Quota5.Margin = New System.Windows.Forms.Padding(4)
        Me.Quota5.MaxLength = 0
        Me.Quota5.Name = "Quota5"
        Me.Quota5.ReadOnly = True
        Me.Quota5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Quota5.Size = New System.Drawing.Size(85, 20)
        Me.Quota5.TabIndex = 37
        Me.Quota5.TabStop = False
        Me.Quota5.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Percen4
        '
        Me.Percen4.AcceptsReturn = True
        Me.Percen4.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Percen4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Percen4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Percen4.Location = New System.Drawing.Point(593, 66)
        Me.Percen4.Margin = New System.Windows.Forms.Padding(4)
        Me.Percen4.MaxLength = 0
        Me.Percen4.Name = "Percen4"
        Me.Percen4.ReadOnly = True
        Me.Percen4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Percen4.Size = New System.Drawing.Size(85, 20)
        Me.Percen4.TabIndex = 36
        Me.Percen4.TabStop = False
        Me.Percen4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Percen3
        '
        Me.Percen3.AcceptsReturn = True
        Me.Percen3.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Percen3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Percen3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Percen3.Location = New System.Drawing.Point(507, 66)
        Me.Percen3.Margin = New System.Windows.Forms.Padding(4)
        Me.Percen3.MaxLength = 0
        Me.Percen3.Name = "Percen3"
        Me.Percen3.ReadOnly = True
        Me.Percen3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Percen3.Size = New System.Drawing.Size(85, 20)
        Me.Percen3.TabIndex = 35
        Me.Percen3.TabStop = False
        Me.Percen3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Percen2
        '
        Me.Percen2.AcceptsReturn = True
        Me.Percen2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Percen2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Percen2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Percen2.Location = New System.Drawing.Point(420, 66)
        Me.Percen2.Margin = New System.Windows.Forms.Padding(4)
        Me.Percen2.MaxLength = 0
        Me.Percen2.Name = "Percen2"
        Me.Percen2.ReadOnly = True
        Me.Percen2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Percen2.Size = New System.Drawing.Size(85, 20)
        Me.Percen2.TabIndex = 34
        Me.Percen2.TabStop = False
        Me.Percen2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Percen1
        '
        Me.Percen1.AcceptsReturn = True
        Me.Percen1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Percen1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Percen1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Percen1.Location = New System.Drawing.Point(333, 66)
        Me.Percen1.Margin = New System.Windows.Forms.Padding(4)
        Me.Percen1.MaxLength = 0
        Me.Percen1.Name = "Percen1"
        Me.Percen1.ReadOnly = True
        Me.Percen1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Percen1.Size = New System.Drawing.Size(85, 20)
        Me.Percen1.TabIndex = 33
        Me.Percen1.TabStop = False
        Me.Percen1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Percen0
        '
        Me.Percen0.AcceptsReturn = True
        Me.Percen0.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Percen0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Percen0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Percen0.Location = New System.Drawing.Point(247, 66)
        Me.Percen0.Margin = New System.Windows.Forms.Padding(4)
        Me.Percen0.MaxLength = 0
        Me.Percen0.Name = "Percen0"
        Me.Percen0.ReadOnly = True
        Me.Percen0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Percen0.Size = New System.Drawing.Size(85, 20)
        Me.Percen0.TabIndex = 32
        Me.Percen0.TabStop = False
        Me.Percen0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Quota4
        '
        Me.Quota4.AcceptsReturn = True
        Me.Quota4.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Quota4.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Quota4.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Quota4.Location = New System.Drawing.Point(593, 43)
        Me.Quota4.Margin = New System.Windows.Forms.Padding(4)
        Me.Quota4.MaxLength = 0
        Me.Quota4.Name = "Quota4"
        Me.Quota4.ReadOnly = True
        Me.Quota4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Quota4.Size = New System.Drawing.Size(85, 20)
        Me.Quota4.TabIndex = 31
        Me.Quota4.TabStop = False
        Me.Quota4.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Quota3
        '
        Me.Quota3.AcceptsReturn = True
        Me.Quota3.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Quota3.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Quota3.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Quota3.Location = New System.Drawing.Point(507, 43)
        Me.Quota3.Margin = New System.Windows.Forms.Padding(4)
        Me.Quota3.MaxLength = 0
        Me.Quota3.Name = "Quota3"
        Me.Quota3.ReadOnly = True
        Me.Quota3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Quota3.Size = New System.Drawing.Size(85, 20)
        Me.Quota3.TabIndex = 30
        Me.Quota3.TabStop = False
        Me.Quota3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Quota2
        '
        Me.Quota2.AcceptsReturn = True
        Me.Quota2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Quota2.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Quota2.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Quota2.Location = New System.Drawing.Point(420, 43)
        Me.Quota2.Margin = New System.Windows.Forms.Padding(4)
        Me.Quota2.MaxLength = 0
        Me.Quota2.Name = "Quota2"
        Me.Quota2.ReadOnly = True
        Me.Quota2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Quota2.Size = New System.Drawing.Size(85, 20)
        Me.Quota2.TabIndex = 29
        Me.Quota2.TabStop = False
        Me.Quota2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Quota1
        '
        Me.Quota1.AcceptsReturn = True
        Me.Quota1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Quota1.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Quota1.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Quota1.Location = New System.Drawing.Point(333, 43)
        Me.Quota1.Margin = New System.Windows.Forms.Padding(4)
        Me.Quota1.MaxLength = 0
        Me.Quota1.Name = "Quota1"
        Me.Quota1.ReadOnly = True
        Me.Quota1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Quota1.Size = New System.Drawing.Size(85, 20)
        Me.Quota1.TabIndex = 28
        Me.Quota1.TabStop = False
        Me.Quota1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Quota0
        '
        Me.Quota0.AcceptsReturn = True
        Me.Quota0.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Quota0.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.Quota0.ForeColor = System.Drawing.SystemColors.WindowText
        Me.Quota0.Location = New System.Drawing.Point(247, 43)
        Me.Quota0.Margin = New System.Windows.Forms.Padding(4)
        Me.Quota0.MaxLength = 0
        Me.Quota0.Name = "Quota0"
        Me.Quota0.ReadOnly = True
        Me.Quota0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Quota0.Size = New System.Drawing.Size(85, 20)
        Me.Quota0.TabIndex = 27
        Me.Quota0.TabStop = False
        Me.Quota0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        's_budget_attività
        '
        Me.s_budget_attività.AcceptsReturn = True
        Me.s_budget_attività.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.s_budget_attività.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.s_budget_attività.ForeColor = System.Drawing.SystemColors.WindowText
        Me.s_budget_attività.Location = New System.Drawing.Point(128, 43)
        Me.s_budget_attività.Margin = New System.Windows.Forms.Padding(4)
        Me.s_budget_attività.MaxLength = 0
        Me.s_budget_attività.Name = "s_budget_attività"
        Me.s_budget_attività.ReadOnly = True
        Me.s_budget_attività.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.s_budget_attività.Size = New System.Drawing.Size(117, 20)
        Me.s_budget_attività.TabIndex = 14
        Me.s_budget_attività.TabStop = False
        Me.s_budget_attività.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        's_budgetapproved
        '
        Me.s_budgetapproved.AcceptsReturn = True
        Me.s_budgetapproved.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.s_budgetapproved.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.s_budgetapproved.ForeColor = System.Drawing.SystemColors.WindowText
        Me.s_budgetapproved.Location = New System.Drawing.Point(128, 20)
        Me.s_budgetapproved.Margin = New System.Windows.Forms.Padding(4)
        Me.s_budgetapproved.MaxLength = 0
        Me.s_budgetapproved.Name = "s_budgetapproved"
        Me.s_budgetapproved.ReadOnly = True
        Me.s_budgetapproved.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.s_budgetapproved.Size = New System.Drawing.Size(117, 20)
        Me.s_budgetapproved.TabIndex = 11
        Me.s_budgetapproved.TabStop = False
        Me.s_budgetapproved.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label30
        '
        Me.Label30.BackColor = System.Drawing.SystemColors.Control
        Me.Label30.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label30.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label30.Location = New System.Drawing.Point(864, 49)
        Me.Label30.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label30.Name = "Label30"
        Me.Label30.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label30.Size = New System.Drawing.Size(183, 15)
        Me.Label30.TabIndex = 73
        Me.Label30.Text = "Local Expenditure"
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.SystemColors.Control
        Me.Label9.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label9.Location = New System.Drawing.Point(768, 23)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label9.Size = New System.Drawing.Size(87, 15)
        Me.Label9.TabIndex = 68
        Me.Label9.Text = "Recoveries"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label29
        '
        Me.Label29.BackColor = System.Drawing.SystemColors.Control
        Me.Label29.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label29.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label29.Location = New System.Drawing.Point(11, 69)
        Me.Label29.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label29.Name = "Label29"
        Me.Label29.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label29.Size = New System.Drawing.Size(236, 15)
        Me.Label29.TabIndex = 45
        Me.Label29.Text = "Total activity - Refunded in %"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label28
        '
        Me.Label28.BackColor = System.Drawing.SystemColors.Control
        Me.Label28.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label28.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label28.Location = New System.Drawing.Point(680, 23)
        Me.Label28.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label28.Name = "Label28"
        Me.Label28.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label28.Size = New System.Drawing.Size(87, 15)
        Me.Label28.TabIndex = 44
        Me.Label28.Text = "Other"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label23
        '
        Me.Label23.BackColor = System.Drawing.SystemColors.Control
        Me.Label23.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label23.Location = New System.Drawing.Point(593, 23)
        Me.Label23.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label23.Name = "Label23"
        Me.Label23.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label23.Size = New System.Drawing.Size(87, 15)
        Me.Label23.TabIndex = 43
        Me.Label23.Text = "Local P."
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label22
        '
        Me.Label22.BackColor = System.Drawing.SystemColors.Control
        Me.Label22.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label22.Location = New System.Drawing.Point(507, 23)
        Me.Label22.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label22.Name = "Label22"
        Me.Label22.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label22.Size = New System.Drawing.Size(87, 15)
        Me.Label22.TabIndex = 42
        Me.Label22.Text = "NGO Own Funds"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label21
        '
        Me.Label21.BackColor = System.Drawing.SystemColors.Control
        Me.Label21.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label21.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label21.Location = New System.Drawing.Point(420, 23)
        Me.Label21.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label21.Name = "Label21"
        Me.Label21.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label21.Size = New System.Drawing.Size(87, 15)
        Me.Label21.TabIndex = 41
        Me.Label21.Text = "NGO non financial"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label19
        '
        Me.Label19.BackColor = System.Drawing.SystemColors.Control
        Me.Label19.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label19.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label19.Location = New System.Drawing.Point(333, 23)
        Me.Label19.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label19.Size = New System.Drawing.Size(87, 15)
        Me.Label19.TabIndex = 40
        Me.Label19.Text = "Private"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label18
        '
        Me.Label18.BackColor = System.Drawing.SystemColors.Control
        Me.Label18.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label18.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label18.Location = New System.Drawing.Point(247, 23)
        Me.Label18.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label18.Name = "Label18"
        Me.Label18.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label18.Size = New System.Drawing.Size(87, 15)
        Me.Label18.TabIndex = 39
        Me.Label18.Text = "Donor"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label7
        '
        Me.Label7.BackColor = System.Drawing.SystemColors.Control
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(11, 46)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(108, 15)
        Me.Label7.TabIndex = 15
        Me.Label7.Text = "Total  activity"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(11, 23)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(65, 15)
        Me.Label6.TabIndex = 13
        Me.Label6.Text = "Total"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'revisione
        '
        Me.revisione.AcceptsReturn = True
        Me.revisione.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.revisione.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.revisione.Enabled = False
        Me.revisione.ForeColor = System.Drawing.SystemColors.WindowText
        Me.revisione.Location = New System.Drawing.Point(212, 39)
        Me.revisione.Margin = New System.Windows.Forms.Padding(4)
        Me.revisione.MaxLength = 0
        Me.revisione.Name = "revisione"
        Me.revisione.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.revisione.Size = New System.Drawing.Size(32, 20)
        Me.revisione.TabIndex = 30
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(5, 699)
        Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(4)
        Me.ProgressBar1.Maximum = 10000
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(1345, 10)
        Me.ProgressBar1.TabIndex = 12
        Me.ProgressBar1.Visible = False
        '
        'DCSede
        '
        Me.DCSede.FormattingEnabled = True
        Me.DCSede.Location = New System.Drawing.Point(303, 96)
        Me.DCSede.Margin = New System.Windows.Forms.Padding(4)
        Me.DCSede.Name = "DCSede"
        Me.DCSede.Size = New System.Drawing.Size(169, 21)
        Me.DCSede.TabIndex = 4
        '
        'DCAttivita
        '
        Me.DCAttivita.FormattingEnabled = True
        Me.DCAttivita.Location = New System.Drawing.Point(92, 68)
        Me.DCAttivita.Margin = New System.Windows.Forms.Padding(4)
        Me.DCAttivita.Name = "DCAttivita"
        Me.DCAttivita.Size = New System.Drawing.Size(521, 21)
        Me.DCAttivita.TabIndex = 1
        '
        'DCBItem
        '
        Me.DCBItem.FormattingEnabled = True
        Me.DCBItem.Location = New System.Drawing.Point(725, 68)
        Me.DCBItem.Margin = New System.Windows.Forms.Padding(4)
        Me.DCBItem.Name = "DCBItem"
        Me.DCBItem.Size = New System.Drawing.Size(391, 21)
        Me.DCBItem.TabIndex = 2
        '
        'DCTipoContributo
        '
        Me.DCTipoContributo.FormattingEnabled = True
        Me.DCTipoContributo.Location = New System.Drawing.Point(92, 96)
        Me.DCTipoContributo.Margin = New System.Windows.Forms.Padding(4)
        Me.DCTipoContributo.Name = "DCTipoContributo"
        Me.DCTipoContributo.Size = New System.Drawing.Size(145, 21)
        Me.DCTipoContributo.TabIndex = 3
        '
        'DCValute
        '
        Me.DCValute.FormattingEnabled = True
        Me.DCValute.Location = New System.Drawing.Point(11, 146)
        Me.DCValute.Margin = New System.Windows.Forms.Padding(4)
        Me.DCValute.Name = "DCValute"
        Me.DCValute.Size = New System.Drawing.Size(81, 21)
        Me.DCValute.TabIndex = 6
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(1197, 127)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(85, 15)
        Me.Label2.TabIndex = 77
        Me.Label2.Text = "Next"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(92, 127)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(85, 15)
        Me.Label3.TabIndex = 76
        Me.Label3.Text = "Previous"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(434, 42)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(48, 15)
        Me.Label1.TabIndex = 33
        Me.Label1.Text = "Year"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label33
        '
        Me.Label33.BackColor = System.Drawing.SystemColors.Control
        Me.Label33.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label33.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label33.Location = New System.Drawing.Point(16, 42)
        Me.Label33.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label33.Name = "Label33"
        Me.Label33.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label33.Size = New System.Drawing.Size(55, 15)
        Me.Label33.TabIndex = 52
        Me.Label33.Text = "Year"
        Me.Label33.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label32
        '
        Me.Label32.BackColor = System.Drawing.SystemColors.Control
        Me.Label32.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label32.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label32.Location = New System.Drawing.Point(773, 42)
        Me.Label32.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label32.Name = "Label32"
        Me.Label32.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label32.Size = New System.Drawing.Size(172, 15)
        Me.Label32.TabIndex = 37
        Me.Label32.Text = "Exchange Rate to  Euro"
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label8
        '
        Me.Label8.BackColor = System.Drawing.SystemColors.Control
        Me.Label8.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(586, 42)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label8.Size = New System.Drawing.Size(87, 15)
        Me.Label8.TabIndex = 35
        Me.Label8.Text = "Currency"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.SystemColors.Control
        Me.Label13.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label13.Location = New System.Drawing.Point(16, 71)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label13.Size = New System.Drawing.Size(78, 15)
        Me.Label13.TabIndex = 26
        Me.Label13.Text = "Activities"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(1124, 99)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(112, 15)
        Me.Label5.TabIndex = 25
        Me.Label5.Text = "Global Budget"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label20
        '
        Me.Label20.BackColor = System.Drawing.SystemColors.Control
        Me.Label20.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label20.Location = New System.Drawing.Point(16, 99)
        Me.Label20.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label20.Size = New System.Drawing.Size(97, 15)
        Me.Label20.TabIndex = 24
        Me.Label20.Text = "Paid by"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.SystemColors.Control
        Me.Label11.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label11.Location = New System.Drawing.Point(620, 71)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label11.Size = New System.Drawing.Size(97, 15)
        Me.Label11.TabIndex = 23
        Me.Label11.Text = "Budget Item"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label15
        '
        Me.Label15.BackColor = System.Drawing.SystemColors.Control
        Me.Label15.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label15.Location = New System.Drawing.Point(240, 99)
        Me.Label15.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label15.Name = "Label15"
        Me.Label15.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label15.Size = New System.Drawing.Size(55, 15)
        Me.Label15.TabIndex = 22
        Me.Label15.Text = "Where"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label26
        '
        Me.Label26.BackColor = System.Drawing.SystemColors.Control
        Me.Label26.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label26.Location = New System.Drawing.Point(246, 42)
        Me.Label26.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label26.Name = "Label26"
        Me.Label26.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label26.Size = New System.Drawing.Size(87, 15)
        Me.Label26.TabIndex = 31
        Me.Label26.Text = "Start Date"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Testo27
        '
        Me.Testo27.BackColor = System.Drawing.SystemColors.Control
        Me.Testo27.Cursor = System.Windows.Forms.Cursors.Default
        Me.Testo27.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Testo27.Location = New System.Drawing.Point(335, 42)
        Me.Testo27.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Testo27.Name = "Testo27"
        Me.Testo27.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Testo27.Size = New System.Drawing.Size(97, 15)
        Me.Testo27.TabIndex = 32
        Me.Testo27.Text = "Label3"
        Me.Testo27.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label25
        '
        Me.Label25.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Label25.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label25.Font = New System.Drawing.Font("Arial", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label25.ForeColor = System.Drawing.Color.White
        Me.Label25.Location = New System.Drawing.Point(-139, 0)
        Me.Label25.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label25.Name = "Label25"
        Me.Label25.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label25.Size = New System.Drawing.Size(1633, 25)
        Me.Label25.TabIndex = 9
        Me.Label25.Text = "Activities plan"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label4
        '
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(139, 42)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(71, 15)
        Me.Label4.TabIndex = 24
        Me.Label4.Text = "Amendement"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl12
        '
        Me.lbl12.BackColor = System.Drawing.SystemColors.Control
        Me.lbl12.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lbl12.Location = New System.Drawing.Point(1112, 127)
        Me.lbl12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl12.Name = "lbl12"
        Me.lbl12.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl12.Size = New System.Drawing.Size(85, 15)
        Me.lbl12.TabIndex = 101
        Me.lbl12.Text = "Dec"
        Me.lbl12.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lbl11
        '
        Me.lbl11.BackColor = System.Drawing.SystemColors.Control
        Me.lbl11.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lbl11.Location = New System.Drawing.Point(1027, 127)
        Me.lbl11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl11.Name = "lbl11"
        Me.lbl11.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl11.Size = New System.Drawing.Size(85, 15)
        Me.lbl11.TabIndex = 100
        Me.lbl11.Text = "Nov"
        Me.lbl11.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lbl10
        '
        Me.lbl10.BackColor = System.Drawing.SystemColors.Control
        Me.lbl10.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lbl10.Location = New System.Drawing.Point(942, 127)
        Me.lbl10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl10.Name = "lbl10"
        Me.lbl10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl10.Size = New System.Drawing.Size(85, 15)
        Me.lbl10.TabIndex = 99
        Me.lbl10.Text = "Oct"
        Me.lbl10.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lbl9
        '
        Me.lbl9.BackColor = System.Drawing.SystemColors.Control
        Me.lbl9.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl9.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lbl9.Location = New System.Drawing.Point(857, 127)
        Me.lbl9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl9.Name = "lbl9"
        Me.lbl9.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl9.Size = New System.Drawing.Size(85, 15)
        Me.lbl9.TabIndex = 98
        Me.lbl9.Text = "Sep"
        Me.lbl9.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lbl8
        '
        Me.lbl8.BackColor = System.Drawing.SystemColors.Control
        Me.lbl8.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lbl8.Location = New System.Drawing.Point(772, 127)
        Me.lbl8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl8.Name = "lbl8"
        Me.lbl8.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl8.Size = New System.Drawing.Size(85, 15)
        Me.lbl8.TabIndex = 97
        Me.lbl8.Text = "Aug"
        Me.lbl8.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lbl7
        '
        Me.lbl7.BackColor = System.Drawing.SystemColors.Control
        Me.lbl7.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lbl7.Location = New System.Drawing.Point(687, 127)
        Me.lbl7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl7.Name = "lbl7"
        Me.lbl7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl7.Size = New System.Drawing.Size(85, 15)
        Me.lbl7.TabIndex = 96
        Me.lbl7.Text = "Jul"
        Me.lbl7.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lbl6
        '
        Me.lbl6.BackColor = System.Drawing.SystemColors.Control
        Me.lbl6.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lbl6.Location = New System.Drawing.Point(602, 127)
        Me.lbl6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl6.Name = "lbl6"
        Me.lbl6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl6.Size = New System.Drawing.Size(85, 15)
        Me.lbl6.TabIndex = 95
        Me.lbl6.Text = "Jun"
        Me.lbl6.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lbl5
        '
        Me.lbl5.BackColor = System.Drawing.SystemColors.Control
        Me.lbl5.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lbl5.Location = New System.Drawing.Point(517, 127)
        Me.lbl5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl5.Name = "lbl5"
        Me.lbl5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl5.Size = New System.Drawing.Size(85, 15)
        Me.lbl5.TabIndex = 94
        Me.lbl5.Text = "May"
        Me.lbl5.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lbl4
        '
        Me.lbl4.BackColor = System.Drawing.SystemColors.Control
        Me.lbl4.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lbl4.Location = New System.Drawing.Point(432, 127)
        Me.lbl4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl4.Name = "lbl4"
        Me.lbl4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl4.Size = New System.Drawing.Size(85, 15)
        Me.lbl4.TabIndex = 93
        Me.lbl4.Text = "Apr"
        Me.lbl4.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lbl3
        '
        Me.lbl3.BackColor = System.Drawing.SystemColors.Control
        Me.lbl3.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lbl3.Location = New System.Drawing.Point(347, 127)
        Me.lbl3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl3.Name = "lbl3"
        Me.lbl3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl3.Size = New System.Drawing.Size(85, 15)
        Me.lbl3.TabIndex = 92
        Me.lbl3.Text = "Mar"
        Me.lbl3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lbl2
        '
        Me.lbl2.BackColor = System.Drawing.SystemColors.Control
        Me.lbl2.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lbl2.Location = New System.Drawing.Point(262, 127)
        Me.lbl2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl2.Name = "lbl2"
        Me.lbl2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl2.Size = New System.Drawing.Size(85, 15)
        Me.lbl2.TabIndex = 91
        Me.lbl2.Text = "Feb"
        Me.lbl2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'lbl1
        '
        Me.lbl1.BackColor = System.Drawing.SystemColors.Control
        Me.lbl1.Cursor = System.Windows.Forms.Cursors.Default
        Me.lbl1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.lbl1.Location = New System.Drawing.Point(177, 127)
        Me.lbl1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lbl1.Name = "lbl1"
        Me.lbl1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lbl1.Size = New System.Drawing.Size(85, 15)
        Me.lbl1.TabIndex = 90
        Me.lbl1.Text = "Jan"
        Me.lbl1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'DcBitemOng
        '
        Me.DcBitemOng.FormattingEnabled = True
        Me.DcBitemOng.Location = New System.Drawing.Point(584, 96)
        Me.DcBitemOng.Margin = New System.Windows.Forms.Padding(4)
        Me.DcBitemOng.Name = "DcBitemOng"
        Me.DcBitemOng.Size = New System.Drawing.Size(391, 21)
        Me.DcBitemOng.TabIndex = 5
        '
        'Label10
        '
        Me.Label10.BackColor = System.Drawing.SystemColors.Control
        Me.Label10.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label10.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.Label10.Location = New System.Drawing.Point(479, 99)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label10.Size = New System.Drawing.Size(104, 15)
        Me.Label10.TabIndex = 104
        Me.Label10.Text = "Budget item NGO"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'DataGridAtt
        '
        Me.DataGridAtt.AllowUserToAddRows = False
        Me.DataGridAtt.AllowUserToDeleteRows = False
        Me.DataGridAtt.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.DisplayedCells
        Me.DataGridAtt.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridAtt.Location = New System.Drawing.Point(5, 228)
        Me.DataGridAtt.Name = "DataGridAtt"
        Me.DataGridAtt.RowTemplate.Height = 24
        Me.DataGridAtt.Size = New System.Drawing.Size(1345, 373)
        Me.DataGridAtt.TabIndex = 105
        '
        'Gestione_PrevisionaleAnno
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(1355, 811)
        Me.Controls.Add(Me.DataGridAtt)
        Me.Controls.Add(Me.DcBitemOng)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.lbl12)
        Me.Controls.Add(Me.lbl11)
        Me.Controls.Add(Me.lbl10)
        Me.Controls.Add(Me.lbl9)
        Me.Controls.Add(Me.lbl8)
        Me.Controls.Add(Me.lbl7)
        Me.Controls.Add(Me.lbl6)
        Me.Controls.Add(Me.lbl5)
        Me.Controls.Add(Me.lbl4)
        Me.Controls.Add(Me.lbl3)
        Me.Controls.Add(Me.lbl2)
        Me.Controls.Add(Me.lbl1)
        Me.Controls.Add(Me.Command63)
        Me.Controls.Add(Me.Command17)
        Me.Controls.Add(Me.Command37)
        Me.Controls.Add(Me.Command1)
        Me.Controls.Add(Me.Successivo)
        Me.Controls.Add(Me.Precedente)
        Me.Controls.Add(Me.TotaleAnno)
        Me.Controls.Add(Me.Mese11)
        Me.Controls.Add(Me.Mese10)
        Me.Controls.Add(Me.Mese9)
        Me.Controls.Add(Me.Mese8)
        Me.Controls.Add(Me.Mese7)
        Me.Controls.Add(Me.Mese6)
        Me.Controls.Add(Me.Mese5)
        Me.Controls.Add(Me.Mese4)
        Me.Controls.Add(Me.Mese3)
        Me.Controls.Add(Me.Mese2)
        Me.Controls.Add(Me.Mese1)
        Me.Controls.Add(Me.Mese0)
        Me.Controls.Add(Me.anno)
        Me.Controls.Add(Me.Tasso)
        Me.Controls.Add(Me.Combo5)
        Me.Controls.Add(Me.TotaleBudget)
        Me.Controls.Add(Me.Command7)
        Me.Controls.Add(Me.Command4)
        Me.Controls.Add(Me.Command3)
        Me.Controls.Add(Me.Command5)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.revisione)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.DCSede)
        Me.Controls.Add(Me.DCAttivita)
        Me.Controls.Add(Me.DCBItem)
        Me.Controls.Add(Me.DCTipoContributo)
        Me.Controls.Add(Me.DCValute)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label33)
        Me.Controls.Add(Me.Label32)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label20)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label15)
        Me.Controls.Add(Me.Label26)
        Me.Controls.Add(Me.Testo27)
        Me.Controls.Add(Me.Label25)
        Me.Controls.Add(Me.Label4)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Location = New System.Drawing.Point(4, -4)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "Gestione_PrevisionaleAnno"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        CType(Me.DataGridAtt, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region
End Class
